' Loads the 36 temperature-bin weather hours for a location, derives a condensing temperature for
' each bin from the heat-sink settings, and raises those temperatures to a minimum set by the
' compressor operating envelope. The bin arrays BinHours and CalcCondensingTemp, indexed 0 to 35,
' are shared class state. GetBinHours fills the hours and CalculatedCondensingTemp fills the
' temperatures. ValidateCondTempFromDatabase then only raises values already there, so it needs
' the temperatures filled first. GetEnvTemeplate resolves an envelope template from a rating
' record and fills InputSystem, and GetMinCondensingFromEnvelope reads that template's condensing
' limits. The remaining functions compute subcooling loads from refrigerant liquid enthalpies and
' a mass flow, with objPerfDll supplying pressures, enthalpies and bubble points.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports EnergyCalculator.mdlCommon
Imports System.Math
Imports CommonUtility
Imports CommonUtility.clsCommonUtility
Imports ErrorManager
Imports DataAccessLayer
Imports PerfdllNet
Imports EnergyCalculator.PerformanceData
Imports System.Runtime


Partial Public Class clsCalcAEER


    ''' <summary>
    ''' Joins the three parts as month/day/year and parses them strictly as M/d/yyyy with US
    ''' culture; any part that does not fit, such as a month of 13, lands in the catch and yields a
    ''' fixed fallback date instead of an exception.
    ''' </summary>
    Private Function GetDateInfo(ByVal Input1 As String, ByVal Input2 As String, ByVal Input3 As String) As DateTime

        Try

            Return DateTime.ParseExact((Input1 & "/" & Input2 & "/" & Input3), "M/d/yyyy", System.Globalization.CultureInfo.CreateSpecificCulture("en-US"))

        Catch ex As Exception
            Return DateTime.Parse("1/1/2009")
        End Try


    End Function

    ''' <summary>
    ''' Reads one weather row for the location, copies its 36 bin-hour values into BinHours, then
    ''' sets the annual hours to their sum. Apostrophes in city, state and country are doubled so
    ''' they stay inside the SQL string literals. When no row matches, BinHours keeps whatever it
    ''' held before, so ClearArrayData is the way to start from zero. Any failure is logged, and the
    ''' arrays keep whatever was filled up to that point.
    ''' </summary>
    Public Sub GetBinHours(ByVal strCity As String, ByVal strcountry As String, ByVal strState As String)
        Try

            Dim dt As New DataTable
            Dim I As Integer
            Dim j As Integer = 36
            Dim strEnv As String = "Non Adiabatic"

            Dim strSQL As String
            Dim strSQL1 As String
            Dim ConnectionString As String
            ' Standard weather data comes from qryWeatherData restricted to the Non Adiabatic
            ' type; a blank state drops the state filter so locations without one can still match.
            If Not IsWeather_Custom Then
                If strState = "" Then
                    strSQL = "select * from qryWeatherData where"
                    strSQL1 = strSQL & " city = '" & Replace(strCity, "'", "''") & "'" & " and Country = '" & Replace(strcountry, "'", "''") & "'" + " AND Type='" + strEnv + "'"

                Else
                    strSQL = "select * from qryWeatherData where State = '" & Replace(strState, "'", "''") & "'"
                    strSQL1 = strSQL & " and city = '" & Replace(strCity, "'", "''") & "'" & " and Country = '" & Replace(strcountry, "'", "''") & "'" + " AND Type='" + strEnv + "'"
                End If
            Else
                If strState = "" Then
                    strSQL = "SELECT [Custom Data].[-55F Bin], [Custom Data].[-50F Bin], [Custom Data].[-45F Bin], [Custom Data].[-40F Bin], [Custom Data].[-35F Bin], [Custom Data].[-30F Bin], [Custom Data].[-25F Bin], [Custom Data].[-20F Bin], [Custom Data].[-15F Bin], [Custom Data].[-10F Bin], [Custom Data].[-5F Bin], [Custom Data].[0F Bin], [Custom Data].[5F Bin], [Custom Data].[10F Bin], [Custom Data].[15F Bin], [Custom Data].[20F Bin], [Custom Data].[25F Bin], [Custom Data].[30F Bin], [Custom Data].[35F Bin], [Custom Data].[40F Bin], [Custom Data].[45F Bin], [Custom Data].[50F Bin], [Custom Data].[55F Bin], [Custom Data].[60F Bin], [Custom Data].[65F Bin], [Custom Data].[70F Bin], [Custom Data].[75F Bin], [Custom Data].[80F Bin], [Custom Data].[85F Bin], [Custom Data].[90F Bin], [Custom Data].[95F Bin], [Custom Data].[100F Bin], [Custom Data].[105F Bin], [Custom Data].[110F Bin], [Custom Data].[115F Bin], [Custom Data].[120F Bin] FROM [Custom Data] where"
                    strSQL1 = strSQL & " city = '" & Replace(strCity, "'", "''") & "'"
                Else
                    strSQL = "SELECT [Custom Data].[-55F Bin], [Custom Data].[-50F Bin], [Custom Data].[-45F Bin], [Custom Data].[-40F Bin], [Custom Data].[-35F Bin], [Custom Data].[-30F Bin], [Custom Data].[-25F Bin], [Custom Data].[-20F Bin], [Custom Data].[-15F Bin], [Custom Data].[-10F Bin], [Custom Data].[-5F Bin], [Custom Data].[0F Bin], [Custom Data].[5F Bin], [Custom Data].[10F Bin], [Custom Data].[15F Bin], [Custom Data].[20F Bin], [Custom Data].[25F Bin], [Custom Data].[30F Bin], [Custom Data].[35F Bin], [Custom Data].[40F Bin], [Custom Data].[45F Bin], [Custom Data].[50F Bin], [Custom Data].[55F Bin], [Custom Data].[60F Bin], [Custom Data].[65F Bin], [Custom Data].[70F Bin], [Custom Data].[75F Bin], [Custom Data].[80F Bin], [Custom Data].[85F Bin], [Custom Data].[90F Bin], [Custom Data].[95F Bin], [Custom Data].[100F Bin], [Custom Data].[105F Bin], [Custom Data].[110F Bin], [Custom Data].[115F Bin], [Custom Data].[120F Bin] FROM [Custom Data] where" + " State = '" & Replace(strState, "'", "''") & "'"
                    strSQL1 = strSQL & " and city = '" & Replace(strCity, "'", "''") & "'"
                End If
            End If

            ConnectionString = clsCommonUtility.ConnectionStringWeather
            dt = clsDataAccessLayer.GetDatatable(ConnectionString, CommandType.Text, strSQL1)
            ' In the standard query the bin columns start at position 10 of the row, hence the
            ' offset; the custom query returns only bin columns, so it needs no offset. Only the
            ' first matching row is used.
            If Not IsWeather_Custom Then
                If dt.Rows.Count > 0 Then
                    For I = 0 To 35
                        BinHours(I) = dt.Rows(0).Item(I + 10)
                    Next I
                End If
            Else
                If dt.Rows.Count > 0 Then
                    For I = 0 To 35
                        BinHours(I) = dt.Rows(0).Item(I)
                    Next I
                End If
            End If
            ' The hours of the loaded bins are the hours of the analysis period.
            clsCommonUtility.TotalAnnualHours = BinHours.Sum()
        Catch ex As Exception
            clsErrorHandler.LogError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Fills CalcCondensingTemp for all 36 bins from the heat-sink design. If neither heat-sink
    ''' option is set the array is left as it was, and any exception is silently ignored.
    ''' </summary>
    Public Sub CalculatedCondensingTemperature()
        Try
            ' CondenserAmbientTemp is an Integer, so a fractional design value is rounded when it
            ' is read.
            Dim CondenserAmbientTemp, i, j As Integer
            With objProjectDetails
                If .Design.HeatSink.VariableHeatSink Then
                    CondenserAmbientTemp = .Design.HeatSink.CondenserAmbientTemp
                    For i = 0 To 35

                        ' Variable heat sink: condensing temperature is bin ambient plus the
                        ' condenser temperature difference. Example: 95 + 10 = 105. When the unit
                        ' system is not IP, each bin temperature is converted from F to C first.
                        CalcCondensingTemp(i) = IIf(clsCommonUtility.Unit = EnumUnit.IP, BinAmbientTemp(i), UnitConversion.UnitConvert(BinAmbientTemp(i), UConversion.Temperature, EnumUnit.IP)) + CondenserAmbientTemp
                    Next i
                ' Constant heat sink: every bin gets the same value, fluid temperature plus
                ' condenser difference, whatever the ambient; for example 85 + 10 = 95 in all 36
                ' bins.
                ElseIf .Design.HeatSink.ConstantHeatSink Then
                    CondenserAmbientTemp = .Design.HeatSink.CondenserAmbientTemp
                    Dim CirculatingFluidTemp As Integer = .Design.HeatSink.CirculatingFluidTemp
                    For i = 0 To 35
                        CalcCondensingTemp(i) = CirculatingFluidTemp + CondenserAmbientTemp
                    Next i
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Finds the lowest condensing temperature to allow and raises any bin in CalcCondensingTemp
    ''' that is below it. The starting value comes from GetMinCondTempSpecified using the design
    ''' minimum and UserDefinedCondensingTemp. Exceptions are swallowed, which leaves the bins
    ''' unclamped.
    ''' </summary>
    Public Sub ValidateCondTempFromDatabase(ByVal strRatingRefNo As String, ByVal ISFromGrid As Boolean)
        Try
            Dim dtMinCondTemp As New DataTable
            Dim i As Integer
            MinCondTempInsideEnvelope = 0
            intValidatingCondTemp = objProjectDetails.Design.Conditions.MinCondTemp
            intValidatingCondTemp = GetMinCondTempSpecified(objProjectDetails.Design.Conditions.MinCondTemp, UserDefinedCondensingTemp)
            MinCondTempInsideEnvelope = intValidatingCondTemp
            Dim count As Integer = 0

            ' Steps the candidate up 1 degree while the library reports the point at the current
            ' evaporating temperature as outside the envelope (a result of 1). Example: a start of
            ' 70 that is outside at 70 to 74 and inside at 75 gives 75. The counter stops the
            ' search after 201 steps if the envelope is never reached.
            While (objPerfDll.outsideEnv(GlobalPerfConditions.Te, MinCondTempInsideEnvelope, 0, InputSystem.EnvString) = 1)
                MinCondTempInsideEnvelope += 1
                count += 1
                If count > 200 Then
                    Exit While
                End If

            End While
            ' Outside the mechanical tab the envelope result is discarded and the specified
            ' minimum is used again, so in the example above the floor would be 70, not 75.
            If ISMechanicalTab = False Then
                MinCondTempInsideEnvelope = GetMinCondTempSpecified(objProjectDetails.Design.Conditions.MinCondTemp, UserDefinedCondensingTemp)
            End If
            ' Each bin is clamped up to the floor and bins at or above it are unchanged; with a
            ' floor of 75, 65 becomes 75 and 80 stays 80.
            For i = 0 To 35
                If CalcCondensingTemp(i) < MinCondTempInsideEnvelope Then
                    CalcCondensingTemp(i) = MinCondTempInsideEnvelope
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Resolves the envelope template for the rating, which also refills InputSystem, then loads
    ''' that template's condensing-side (Tc) points in DataOrder, picking metric or non-metric rows
    ''' by UseMetric. It then records the smallest and largest point in dblCondensingPointMin and
    ''' dblCondensingPointMax; for example, points 50, 130 and 90 give 50 and 130.
    ''' </summary>
    Public Sub GetMinCondensingFromEnvelope(ByVal strRatingRefNo As String)
        Try
            Dim i As Int32
            Dim dblArrIndex As Byte
            Dim dtMinCondTemp As New DataTable

            Dim dr As DataRow
            Dim strTemplate As String

            strTemplate = GetEnvTemeplate(strRatingRefNo)
            dtMinCondTemp = clsDataAccessLayer.GetDatatable(ConnectionStringEnvelopes, CommandType.Text, " Select Temp from Envelope_Table Where Template='" & Replace(strTemplate, "'", "''") & "' and Metric=" & IIf(UseMetric, 1, 0).ToString & " and Te_Tc='Tc' order by DataOrder")

            For Each dr In dtMinCondTemp.Rows

                ' Both point arrays grow by one slot per row and keep their earlier values, but
                ' only the condensing array is written here. The index is a Byte, so after 256
                ' rows the increment overflows and the catch ends the method before min and max
                ' are set.
                ReDim Preserve dblCondensingPoint(dblArrIndex), dblEvaporatorPoint(dblArrIndex)

                dblCondensingPoint(dblArrIndex) = Convert.ToSingle(dr("Temp"))
                dblArrIndex = Convert.ToByte(dblArrIndex + 1)

            Next
            ' Min and max both start from the first point rounded to Int16, then every point is
            ' compared against them.
            dblCondensingPointMin = Convert.ToInt16(dblCondensingPoint(0))
            dblCondensingPointMax = Convert.ToInt16(dblCondensingPoint(0))
            For i = 0 To dblCondensingPoint.Length - 1
                If dblCondensingPoint(i) < dblCondensingPointMin Then
                    dblCondensingPointMin = dblCondensingPoint(i)
                End If
                If dblCondensingPoint(i) > dblCondensingPointMax Then
                    dblCondensingPointMax = dblCondensingPoint(i)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Computes the load to subcool liquid from (bubble point - CondPlusNaturalSC) down to LiqTemp
    ''' at the given mass flow. It returns a string with thousands separators, "0" when the load is
    ''' negative, or "--" on any error. When DoesBubblePtNeedToBeCalculated is set, the passed BPT
    ''' is handed to LiquidTemp and then replaced by the library's bubble point, rounded to one
    ''' decimal.
    ''' </summary>
    Public Function GetAdditionalLTRackSubcoolingLoad(ByVal Refrigerant As String, ByVal LiqTemp As Double, ByVal BPT As Double, ByVal MassflowRate As Double, ByVal CondPlusNaturalSC As Double, ByVal dblEvapTemp As Double, ByVal dblEvapSuperheat As Double, ByVal LoadBasisIsCompressor As Boolean, ByVal DoesBubblePtNeedToBeCalculated As Boolean) As Object
        Try

            Dim TotalSuctionSidePower1 As Double
            Dim TotalSuctionSidePower2 As Double
            Dim enthalpyH1_T1 As Double
            Dim enthalpyH1_T3_SC As Double
            Dim HRFromT1ToT3_SC As Double
            Dim derivedBPT As Double
            Dim DifferenceBetweenSC As Double
            Dim enthalpyH2_T4 As Double
            Dim dblPSuction As Double


            If DoesBubblePtNeedToBeCalculated Then
                derivedBPT = objPerfDll.LiquidTemp(BPT, dblEvapTemp, CondPlusNaturalSC, Refrigerant)
                BPT = Math.Round(objPerfDll.BPT, 1)
            End If


            ' Pressures and enthalpies are rounded through Format to 3 decimals (5 for E_tp) and
            ' converted back to Double, so every result carries that rounding.
            dblPSuction = Format(objPerfDll.P_Dew_(Refrigerant, dblEvapTemp), "0.000")

            ' This holds a temperature, not an enthalpy: the liquid temperature after condenser
            ' and natural subcooling, e.g. 100 - 10 = 90.
            enthalpyH1_T3_SC = (BPT - (CondPlusNaturalSC))

            enthalpyH1_T1 = Format(ComputeEnthpalyH1(Refrigerant, enthalpyH1_T3_SC), "0.000")

            enthalpyH2_T4 = Format(ComputeEnthpalyH1(Refrigerant, LiqTemp), "0.000")

            ' first part of equation 34
            DifferenceBetweenSC = MassflowRate * (enthalpyH1_T1 - enthalpyH2_T4)



            ' E_tp at the superheated suction temperature and the suction pressure gives the
            ' suction-side value that both heat terms below are measured from.
            TotalSuctionSidePower1 = Format(objPerfDll.E_tp((dblEvapTemp + dblEvapSuperheat), dblPSuction, Refrigerant), "0.00000")

            TotalSuctionSidePower2 = MassflowRate * (TotalSuctionSidePower1 - enthalpyH1_T1)

            HRFromT1ToT3_SC = MassflowRate * (TotalSuctionSidePower1 - enthalpyH2_T4)

            ' second part of equation 34 
            Dim ResultsToSC As Double
            ' The compressor branch returns m*(h1 - h2) directly. The other branch takes (hs - h2)
            ' - (hs - h1), which reduces to the same m*(h1 - h2) apart from the rounding. Example:
            ' m = 100, h1 = 40, h2 = 30 gives 1,000 either way.
            ResultsToSC = HRFromT1ToT3_SC - TotalSuctionSidePower2


            ' A negative load, which arises when LiqTemp is above the subcooled temperature, is
            ' reported as 0.
            If LoadBasisIsCompressor Then
                If DifferenceBetweenSC < 0 Then
                    Return "0"
                Else
                    Return Format(DifferenceBetweenSC, "#,###")
                End If
            Else
                If ResultsToSC < 0 Then
                    Return "0"
                Else
                    Return Format(ResultsToSC, "#,###")
                End If
            End If
        Catch ex As Exception
            Return "--"
        End Try
    End Function

    ''' <summary>
    ''' Computes the mechanical subcooling load, taking liquid already cooled by CondSC in the
    ''' condenser and by NatSC naturally down to LiqTemp. It uses the same optional bubble-point
    ''' derivation and the same return strings as GetAdditionalLTRackSubcoolingLoad.
    ''' </summary>
    Public Function GetMechSCCapacity(ByVal Refrigerant As String, ByVal LiqTemp As Double, ByVal BPT As Double, ByVal MassflowRate As Double, ByVal CondSC As Double, ByVal NatSC As Double, ByVal dblEvapTemp As Double, ByVal dblEvapSuperheat As Double, ByVal LoadBasisIsCompressor As Boolean, ByVal DoesBubblePtNeedToBeCalculated As Boolean) As Object
        Try


            Dim TotalLiquidSidePower As Double
            Dim enthalpyH1_T1 As Double
            Dim enthalpyH1_T2_CondSC As Double
            Dim CondSCNatSCHR As Double
            Dim enthalpyH2_T4_LiqTemp As Double
            Dim NatSCLoadHR As Double
            Dim enthalpyH2_T4_LiqTemp_SC_Only As Double
            Dim CondSCNatSCLoad As Double
            Dim derivedBPT As Double
            Dim SubcoolingCondTemp As Double
            Dim TotalSuctionSidePower1 As Double
            Dim HRFromT1ToT3_SC As Double
            Dim HRFromT1ToT4 As Double
            Dim TotalSuctionSidePower3 As Double
            Dim dblPSuction As Double

            If DoesBubblePtNeedToBeCalculated Then
                derivedBPT = objPerfDll.LiquidTemp(BPT, dblEvapTemp, CondSC, Refrigerant)
                BPT = Math.Round(objPerfDll.BPT, 1)
            End If


            dblPSuction = Format(objPerfDll.P_Dew_(Refrigerant, dblEvapTemp), "0.000")

            ' If LiqTemp is already above the condenser-subcooled temperature, condenser
            ' subcooling is dropped and the bubble point is used; BPT 100 and CondSC 5 give 95,
            ' but with LiqTemp 97 the value becomes 100.
            SubcoolingCondTemp = BPT - CondSC
            If LiqTemp > SubcoolingCondTemp Then
                SubcoolingCondTemp = BPT
            End If

            enthalpyH1_T1 = Format(ComputeEnthpalyH1(Refrigerant, SubcoolingCondTemp), "0.000")
            enthalpyH1_T2_CondSC = Format(ComputeEnthpalyH1(Refrigerant, BPT), "0.000")

            ' first part of equation 32
            CondSCNatSCHR = MassflowRate * (enthalpyH1_T2_CondSC - enthalpyH1_T1)


            Dim SubcoolingCondNatTemp As Double

            ' Natural subcooling is applied below that, falling back to BPT - CondSC if LiqTemp is
            ' above the result. Example: BPT 100, CondSC 5, NatSC 5 and LiqTemp 50 give 90.
            SubcoolingCondNatTemp = SubcoolingCondTemp - NatSC
            If LiqTemp > SubcoolingCondNatTemp Then
                SubcoolingCondNatTemp = BPT - CondSC
            End If

            enthalpyH2_T4_LiqTemp_SC_Only = Format(ComputeEnthpalyH1(Refrigerant, SubcoolingCondNatTemp), "0.000")

            'CondSCNatSCLoad
            CondSCNatSCLoad = MassflowRate * (enthalpyH1_T1 - enthalpyH2_T4_LiqTemp_SC_Only)

            enthalpyH2_T4_LiqTemp = Format(ComputeEnthpalyH1(Refrigerant, LiqTemp), "0.000")

            ' first part of equation 32
            NatSCLoadHR = MassflowRate * (enthalpyH2_T4_LiqTemp_SC_Only - enthalpyH2_T4_LiqTemp)

            TotalSuctionSidePower1 = Format(objPerfDll.E_tp((dblEvapTemp + dblEvapSuperheat), dblPSuction, Refrigerant), "0.00000")

            HRFromT1ToT3_SC = MassflowRate * (TotalSuctionSidePower1 - enthalpyH1_T2_CondSC)
            HRFromT1ToT4 = MassflowRate * (TotalSuctionSidePower1 - enthalpyH2_T4_LiqTemp_SC_Only)
            TotalLiquidSidePower = MassflowRate * (TotalSuctionSidePower1 - enthalpyH2_T4_LiqTemp)


            ' This is (hs - hLiq) - (hs - hNat) times the flow, which reduces to the same m*(hNat
            ' - hLiq) as NatSCLoadHR. Both load bases therefore return the load from the
            ' natural-subcooling temperature down to LiqTemp, in the example m*(h(90) - h(50)).
            TotalSuctionSidePower3 = TotalLiquidSidePower - HRFromT1ToT4


            If LoadBasisIsCompressor Then

                If NatSCLoadHR < 0 Then
                    Return "0"
                Else
                    Return Format(NatSCLoadHR, "#,###")
                End If
            Else
                If TotalSuctionSidePower3 < 0 Then
                    Return "0"
                Else
                    Return Format(TotalSuctionSidePower3, "#,###")
                End If
            End If

        Catch ex As Exception
            Return "--"
        End Try
    End Function
    ''' <summary>
    ''' Works out a low-temperature rack's mass flow from its design load, then the extra subcooling
    ''' load on that flow, using refrigerant strRefgri. Besides the formatted load, it returns the
    ''' derived bubble point through AddSCBPT and the mass flow through AdditionalLTRackMFRate.
    ''' Errors return "0", and the ByRef outputs keep whatever was set before the failure.
    ''' </summary>
    Public Function GetLTAdditionalSCLoad(ByVal strRefgri As String, ByVal strProjectDetailsRefrigerant As String, ByVal dblEvapTemp As Double, ByVal dblCondTemp As Double, ByVal dblReturnGasTemp As Double, ByVal LiqTemp As Double, ByVal CondSCPlusNaturalSC As Double, ByVal intDesignLoad As Int32, ByRef AddSCBPT As Double, ByVal dblEvapSuperheat As Double, ByVal LoadBasisIsCompressor As Boolean, ByRef AdditionalLTRackMFRate As Double) As Object
        Try



            Dim Ttp6_Tc As Double
            Dim Ttp6_Te As Double

            Dim enthalpyH2_T4_LiqTemp As Double
            Dim enthalpyH1_T1 As Double

            Dim enthalpyH1_T1_SC As Double
            Dim LoadHR As Double
            Dim HR2 As Double
            Dim enthalpyH1_T2_CondSC As Double
            Dim enthalpyH1_T3_NatSC As Double
            Dim enthalpyH2_T4_ExtraSC As Double

            Dim AdditionalSCLoad As Double


            Dim MassflowRate As Double
            Dim dblLiqTemp As Double

            Dim Units As String


            Units = IIf(Unit = EnumUnit.IP, "E", "E")
            ' The performance library is switched to non-metric units and to the rack refrigerant
            ' for the calculation. Both are restored before returning, and by the Finally after an
            ' exception.
            If (Unit = EnumUnit.SI) Then
                objPerfDll.MetricUnits = False
            End If
            objPerfDll.SetRefrigerant(strRefgri)

            Ttp6_Te = Format(objPerfDll.P_Dew_(strRefgri, dblEvapTemp), "0.000")

            '---------------CALCULATE CONDENSING BUBBLE POINT--------------------------------------
            Dim BUBBLE_PT_CALC As Double
            Dim derived_BPT As Double, Derived_LiquidTemp As Double
            ' The bubble point is read from the library's BPT after LiquidTemp runs with the
            ' condensing temperature, rounded to one decimal, and handed back through AddSCBPT.
            derived_BPT = objPerfDll.LiquidTemp(dblCondTemp, dblEvapTemp, Derived_LiquidTemp, strRefgri)
            BUBBLE_PT_CALC = Math.Round(objPerfDll.BPT, 1)
            AddSCBPT = BUBBLE_PT_CALC

            ' first part of equation 36
            Ttp6_Tc = Format(objPerfDll.E_tp(dblReturnGasTemp, Ttp6_Te, strRefgri), "0.00000")
            enthalpyH2_T4_LiqTemp = Format(ComputeEnthpalyH2(strRefgri, LiqTemp), "0.000")

            ' Mass flow is the design load divided by the enthalpy rise from LiqTemp liquid to
            ' return gas, e.g. 10000 / (110 - 30) = 125.000.
            MassflowRate = Format(intDesignLoad / (Ttp6_Tc - enthalpyH2_T4_LiqTemp), "0.000")
            AdditionalLTRackMFRate = MassflowRate


            ' T1 is the liquid temperature after condenser plus natural subcooling, and
            ' AdditionalSCLoad is the heat removed between the bubble point and T1.
            enthalpyH1_T1_SC = BUBBLE_PT_CALC - CondSCPlusNaturalSC
            enthalpyH1_T1 = Format(ComputeEnthpalyH1(strRefgri, enthalpyH1_T1_SC), "0.000")
            enthalpyH1_T2_CondSC = Format(ComputeEnthpalyH1(strRefgri, BUBBLE_PT_CALC), "0.000")
            AdditionalSCLoad = MassflowRate * (enthalpyH1_T2_CondSC - enthalpyH1_T1)

            '----Part 2----------
            dblLiqTemp = BUBBLE_PT_CALC - (LiqTemp + CondSCPlusNaturalSC)

            ' dblLiqTemp is the remaining drop from T1 to LiqTemp, so T3 works out to LiqTemp
            ' itself: BPT 100, subcooling 10 and LiqTemp 40 give T1 90, a drop of 50 and T3 40.
            enthalpyH1_T3_NatSC = enthalpyH1_T1_SC - dblLiqTemp

            enthalpyH2_T4_ExtraSC = Format(ComputeEnthpalyH1(strRefgri, enthalpyH1_T3_NatSC), "0.000")
            ' HR2, the compressor-basis result, is the heat removed from T1 down to T3.
            HR2 = MassflowRate * (enthalpyH1_T1 - enthalpyH2_T4_ExtraSC)

            LoadHR = MassflowRate * (Ttp6_Tc - enthalpyH1_T2_CondSC)

            ' Ttp6_Tc is reused and now holds E_tp at evaporating temperature plus superheat
            ' rather than at return gas. PowerSuctionSide3 - PowerSuctionSide2 then reduces to the
            ' same m*(h1 - h(T3)) as HR2.
            Ttp6_Tc = Format(objPerfDll.E_tp(dblEvapTemp + dblEvapSuperheat, Ttp6_Te, strRefgri), "0.00000")

            Dim PowerSuctionSide1 As Double, PowerSuctionSide2 As Double, PowerSuctionSide3 As Double, CalculateSCLoad As Double

            PowerSuctionSide1 = MassflowRate * (Ttp6_Tc - enthalpyH1_T2_CondSC)
            PowerSuctionSide2 = MassflowRate * (Ttp6_Tc - enthalpyH1_T1)
            PowerSuctionSide3 = MassflowRate * (Ttp6_Tc - enthalpyH2_T4_ExtraSC)

            CalculateSCLoad = PowerSuctionSide3 - PowerSuctionSide2

            objPerfDll.SetRefrigerant(strProjectDetailsRefrigerant)
            If (Unit = EnumUnit.SI) Then
                objPerfDll.MetricUnits = True
            End If

            If LoadBasisIsCompressor Then
                If HR2 < 0 Then
                    Return "0"
                Else
                    Return Format(HR2, "#,###")
                End If
            Else
                If CalculateSCLoad < 0 Then
                    Return "0"
                Else
                    Return Format(CalculateSCLoad, "#,###")
                End If
            End If

        Catch ex As Exception
            Return "0"
        Finally
            objPerfDll.SetRefrigerant(strProjectDetailsRefrigerant)
            If (Unit = EnumUnit.SI) Then objPerfDll.MetricUnits = True
        End Try
    End Function
    ''' <summary>
    ''' Returns the library's liquid enthalpy for the refrigerant at the given temperature; on an
    ''' exception the function returns 0.
    ''' </summary>
    Public Function ComputeEnthpalyH1(ByVal Refgri As String, ByVal IntLTemp As Double) As Double
        Try

            ComputeEnthpalyH1 = objPerfDll.Enthalpy_L_(Refgri, IntLTemp)
            Return ComputeEnthpalyH1

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Same liquid-enthalpy lookup as ComputeEnthpalyH1, used here for the mass-flow denominator,
    ''' and it also returns 0 on an exception.
    ''' </summary>
    Public Function ComputeEnthpalyH2(ByVal Refgri As String, ByVal IntLTemp As Double) As Double
        Try


            ComputeEnthpalyH2 = objPerfDll.Enthalpy_L_(Refgri, IntLTemp)
            Return ComputeEnthpalyH2


        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Loads the rating record into dtRatings, copies its fields into InputSystem, and asks the
    ''' library for a template string. The second pipe-separated field becomes UseTemplate and is
    ''' returned, so "|ABC|..." yields "ABC". A missing rating row or any other error returns
    ''' Nothing.
    ''' </summary>
    Public Function GetEnvTemeplate(ByVal RatingRefNo As String)

        Dim Template As String

        Dim TempAr() As String

        Try

            dtRatings = clsDataAccessLayer.GetDatatable(ConnectionStringRatings, CommandType.Text, "Select * from  dbo_rating where rt_RatingRefNo='" & Replace(RatingRefNo, "'", "''") & "'")
            InputSystem.ProdType = dtRatings.Rows(0)("rt_ProdType")

            InputSystem.Refrigerant = dtRatings.Rows(0)("rt_Refrigerant")

            InputSystem.Model = dtRatings.Rows(0)("rt_Model")

            InputSystem.Booster = dtRatings.Rows(0)("rt_Booster")

            InputSystem.DemCool = dtRatings.Rows(0)("rt_DemCool")
            InputSystem.TwoStg = dtRatings.Rows(0)("rt_TwoStg")
            InputSystem.TwoStgwSC = dtRatings.Rows(0)("rt_TwoStgwSC")
            InputSystem.ApprVoltageCodes = dtRatings.Rows(0)("rt_ApprVoltageCodes")
            InputSystem.Phase = dtRatings.Rows(0)("rt_Phase")
            ' A null tested voltage defaults to 460.
            InputSystem.TestedVolts = IIf(IsDBNull(dtRatings.Rows(0)("rt_TestedVolts")), 460, dtRatings.Rows(0)("rt_TestedVolts"))
            InputSystem.Frequency = dtRatings.Rows(0)("rt_Frequency")
            InputSystem.Application = dtRatings.Rows(0)("rt_Application")
            InputSystem.RT_Template = dtRatings.Rows(0)("RT_Template")

            ' The last three characters of the model are passed as a separate argument, so a model
            ' shorter than three characters throws and the function returns Nothing.
            Template = objPerfDll.SelectTemplateFromDB(InputSystem.Application, InputSystem.ProdType, InputSystem.Refrigerant, InputSystem.Model, InputSystem.Booster, InputSystem.DemCool, InputSystem.TwoStgwSC, InputSystem.TwoStg, InputSystem.ApprVoltageCodes, InputSystem.Phase, InputSystem.TestedVolts, InputSystem.Frequency, InputSystem.Model.Substring(InputSystem.Model.Length - 3), InputSystem.RT_Template)

            ' When the database lookup returns the literal |0|0|0|0|, the template is selected
            ' again with SelectTemplate, passing an empty final argument instead of RT_Template.
            If (Template = "|0|0|0|0|") Then
                Template = objPerfDll.SelectTemplate(InputSystem.Application, InputSystem.ProdType, InputSystem.Refrigerant, InputSystem.Model, InputSystem.Booster, InputSystem.DemCool, InputSystem.TwoStgwSC, InputSystem.TwoStg, InputSystem.ApprVoltageCodes, InputSystem.Phase, InputSystem.TestedVolts, InputSystem.Frequency, InputSystem.Model.Substring(InputSystem.Model.Length - 3), "")

            End If
            TempAr = Template.Split("|"c)

            UseTemplate = TempAr(1)

            Return UseTemplate
        Catch ex As Exception

            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Sums the 36 bins into TotalBinHours; GetBinHours puts the same sum into
    ''' clsCommonUtility.TotalAnnualHours, so the two agree only if BinHours has not changed in
    ''' between.
    ''' </summary>
    Public Sub CalcTotalBinHours()
        Try
            Dim I As Integer
            TotalBinHours = 0
            For I = 0 To 35
                TotalBinHours = TotalBinHours + BinHours(I)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reallocates BinHours as 36 zeroed elements and discards the old hours. Call it before
    ''' GetBinHours when the result must be zero for a location with no weather row, since
    ''' GetBinHours leaves the array unchanged then.
    ''' </summary>
    Public Sub ClearArrayData()
        Try
            ReDim BinHours(35)
        Catch ex As Exception
        End Try
    End Sub
End Class
