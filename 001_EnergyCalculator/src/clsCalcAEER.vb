' Computes an annual EER figure for a compressor by bin analysis over 36 ambient temperature bins,
' from -55 to 120 in steps of 5. Calculate drives one run. It loads project details and weather
' bin hours once per file, fills rating data from either a user-defined source or the ratings, and
' derives a condensing temperature for each bin, holding it to a minimum. It then works out bin
' hours, time at each temperature, published EER, weighted capacity and finally the AEER. Per-bin
' values sit in parallel arrays indexed like BinAmbientTemp, and TotalAEER is zeroed at the start
' of each run.
Partial Public Class clsCalcAEER

#Region "CONSTRUCTOR"
    ''' <summary>
    ''' Sets the culture of the whole current thread, not just this object, to en-US so numbers and
    ''' dates are parsed and formatted the same way on any machine locale; if setting it fails, the
    ''' exception is discarded.
    ''' </summary>
    Public Sub New()
        Try
            'Describes how numbers and dates are represented for each language and locality.
            System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            Dim error1 As String = ""
        End Try
    End Sub
#End Region

#Region "CONSTANTS"

    ''' <summary>
    ''' Shared by all instances; inside Calculate, the ProjectFilePath parameter hides this field.
    ''' </summary>
    Public Shared ProjectFilePath As String

    Private objProjectInfo As New ProjectInfo.clsProjectInfo
    Private strConnectionStringWeather As String = CommonUtility.clsCommonUtility.ConnectionStringWeather


    Private strCompressormodel As String
    Private intValidatingCondTemp As String
    Private TotalBinHours As Integer
    Private TotalTimeSpentAtAllTemp As Double
    Private TotalWghHrCapacity As Integer
    Private dblTotalAEER As Double
    ''' <summary>
    ''' Index i stands for temperature -55 + 5*i, so index 0 is -55, index 27 is 80 and index 35 is
    ''' 120.
    ''' </summary>
    Private BinAmbientTemp() As Integer = {-55, -50, -45, -40, -35, -30, -25, -20, -15, -10, -5, _
                        0, 5, 10, 15, 20, 25, 30, 35, 40, 45, 50, 55, 60, _
                        65, 70, 75, 80, 85, 90, 95, 100, 105, 110, 115, 120}
    ''' <summary>
    ''' These arrays have 41 slots (0 to 40), more than the 36 bins; the clamping loop in Calculate
    ''' only touches indexes 0 to 35.
    ''' </summary>
    Private CalcCondensingTemp(40) As Integer
    Private TimeSpentAtTemp(40) As Double
    Private BinEfficieny(40) As Double
    Private PublishedEER(40) As Double
    Private PublishedCapacity(40) As Integer
    Private PublishedPower(40) As Integer
    Private WeightedHourlyCapacity(40) As Integer
    ''' <summary>
    ''' Exactly 36 entries, one per ambient bin.
    ''' </summary>
    Private AEER(35) As Double
    Private TotalEnergy(40) As Double
    Private ActualPower(40) As Double
    Private dblAnnualOperatingCost As Double
    Private CapacityCoefficient(9) As Double
    Private PowerCoefficient(9) As Double
    Private VISubcooling As String
    Private intMinCondTempInsideEnvelope As Integer
    Private strRefrigerantVal As String
    'Saturated liquid
    Private dblSaturatedPressure As Double
    Private dblSaturatedTemperature As Double
    Private dblSaturatedEnthalpy As Double
    Private dblsaturatedEntropy As Double
    Private dblsaturateddensity As Double
    'Superheated vapor
    Private dblSuperheatedVolume As Double
    Private dblSuperHeatedEnthalpy As Double
    Private dblSuperheatedEntropy As Double
    Private strpressuretype As String
    Private units As String = ""
    Private dblEvaporatorPoint() As Double
    Private dblCondensingPoint() As Double
    Private dblCondensingPointMax As Double
    Private dblCondensingPointMin As Double
    Public Outputs As clsSeldalixSystemReport.TmyOutputs

    ''' <summary>
    ''' Shared fields, so a Calculate call on any instance replaces these for every instance.
    ''' </summary>
    Public Shared SubcoolerPower(40) As Integer
    Public Shared SubcoolerCapacity(40) As Integer
    Public Shared TableEnvTe(50) As Decimal
    Public Shared TableEnvTc(50) As Decimal
    Public Shared TeString, TcString As String
    Public Shared CC(10), CI(10) As String
    Public InputSystem As New InputsSystemReport
    Public UseTemplate As String
    Private dtRatings As New DataTable
    Private RatingRefNo As String = ""
#End Region

#Region "PROPERTIES"

    Public Property TotalAEER() As Double
        Get
            Return dblTotalAEER
        End Get
        Set(ByVal value As Double)
            dblTotalAEER = value
        End Set
    End Property

    Public Property MinCondTempInsideEnvelope() As Integer
        Get
            Return intMinCondTempInsideEnvelope
        End Get
        Set(ByVal value As Integer)
            intMinCondTempInsideEnvelope = value
        End Set
    End Property

#End Region

#Region "Functions"

#Region "Public Functions"

#Region "public calculate"

    ''' <summary>
    ''' blnIsNewFile forces a reload of project data; blnIsFromCapacitySetup only matters for rated
    ''' manufacturers when not on the mechanical tab; _objNonValrerix feeds the user-defined
    ''' manufacturer path and the published EER step.
    ''' </summary>
    Public Sub Calculate(ByVal blnIsNewFile As Boolean, ByVal ProjectFilePath As String, Optional ByVal strVISubcooling As String = "", Optional ByVal strRatingRefNo As String = "", Optional ByVal blnIsFromCapacitySetup As Boolean = False, Optional ByVal _objNonValrerix As Object = Nothing)
        ' Any exception is passed on to the caller. Because TotalAEER is reset to 0 first, a failure before
        ' CalculateAEER leaves it at 0.
        Try
            Dim PublishedEERArray(2) As String
            dtRatings = Nothing
            'Manufacturer data can be set default 0
            TotalAEER = 0
            ' Fresh zero-filled arrays of 38 elements (0 to 37), so values from an earlier run on
            ' any instance are cleared before this one.
            SubcoolerCapacity = New Integer(38 - 1) {}
            SubcoolerPower = New Integer(38 - 1) {}
            VISubcooling = strVISubcooling

            Dim i As Integer
            ' Project details and bin hours load on a new file and are reused by later calls
            ' that pass blnIsNewFile = False.
            If blnIsNewFile Then mdlCommon.IsFirstRecSet = False
            ' IsFirstRecSet lives in mdlCommon, so once it is set the load is skipped for every
            ' instance until some call passes blnIsNewFile = True.
            If mdlCommon.IsFirstRecSet = False Then

                InitializeProjectDetails(ProjectFilePath)

                With mdlCommon.objProjectDetails
                    With .Weather.WeatherCity
                        GetBinHours(.City, .Country, .State)
                    End With
                End With
                mdlCommon.IsFirstRecSet = True
            End If
            ' The match ignores letter case, so any manufacturer name containing "user" takes the
            ' user-defined path; the same test picks the clamping branch below.
            If mdlCommon.objProjectDetails.Design.Conditions.CompressorManufacture.ToLower().Contains("user") Then
                FillResultBoxData_NonValrerix(_objNonValrerix)
            Else

                ' True reaches FillResultBoxData only when not on the mechanical tab and the call
                ' comes from capacity setup; on the mechanical tab it is always False.
                If CommonUtility.clsCommonUtility.ISMechanicalTab = True Then
                    FillResultBoxData(strRatingRefNo, False)
                Else
                    If blnIsFromCapacitySetup = False Then
                        FillResultBoxData(strRatingRefNo, False)
                    Else
                        FillResultBoxData(strRatingRefNo, True)
                    End If
                End If
            End If
            Me.CalculatedCondensingTemperature()
            'For non Valrerix manufacturers the min condensing temperature must
            'be the same as the one specified in the "PROJECT DETAILS" tab.
            If mdlCommon.objProjectDetails.Design.Conditions.CompressorManufacture.ToLower().Contains("user") Then
                ' CInt rounds any fractional value to the nearest integer with halves to even, so
                ' 62.5 would become 62.
                MinCondTempInsideEnvelope = CInt(CommonUtility.clsCommonUtility.GetMinCondTempSpecified(mdlCommon.objProjectDetails.Design.Conditions.MinCondTemp, CommonUtility.clsCommonUtility.UserDefinedCondensingTemp))
                ' Raises each bin's condensing temperature to at least the minimum; with a minimum
                ' of 70, a bin at 65 becomes 70 while one at 85 is unchanged.
                For i = 0 To 35
                    If (CalcCondensingTemp(i) < MinCondTempInsideEnvelope) Then
                        CalcCondensingTemp(i) = MinCondTempInsideEnvelope
                    End If
                Next
            Else

                ' This branch passes the RatingRefNo field and the module-level AEERIsFromGrid
                ' flag, not the strRatingRefNo argument.
                Me.ValidateCondTempFromDatabase(RatingRefNo, mdlCommon.AEERIsFromGrid)
            End If

            'calculation of total time
            Me.CalcTotalBinHours()
            'calculation of time at each temp
            Me.CalcTimeSpentAtEachTemp()
            Me.CalculatePublishEERAtTemp(_objNonValrerix, strRatingRefNo)


            Me.CalculateWeightHourCapacity()

            ' Off the mechanical tab, the subcooler arrays keep the zeros set at the start of this
            ' call.
            If CommonUtility.clsCommonUtility.ISMechanicalTab = True Then
                Me.GetSubcoolerCapacityData()
                Me.GetSubcoolerPowerData()
            End If

            ' Runs last, after bin hours, time at each temperature, published EER and weighted
            ' capacity have been set for this call.
            Me.CalculateAEER()

        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#End Region

#Region "Private Functions"

#End Region

#End Region

End Class
