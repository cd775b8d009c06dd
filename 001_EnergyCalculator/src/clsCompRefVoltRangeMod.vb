' Loads the data for one compressor rating and works out its capacity, power, mass flow and an
' economizer subcooling figure at a given evaporating and condensing temperature. The main path
' runs from a Calc method to GetCapacity_Power_EER. That method first calls FillResultBoxData,
' which reads the rating row, builds pipe-delimited coefficient strings and picks a template and
' envelope strings. It then calls GetInputParamters for suction and subcooling settings.
' Everything goes into the InputSystem field before one call on clsCommonUtility.objPerfDll, and
' the method returns one field of the pipe-split result. When that result compares equal to 0,
' CalcCapacity, CalcPower and CalcMassFlowRate instead evaluate a ten-term cubic in Te and Tc,
' using coefficients reloaded by GetCoefficients. All working state lives in instance fields, so
' InputSystem, CC and CI carry values from one call into the next.
Imports CommonUtility


Public Class clsCompRefVoltRangeMod


    ''' <summary>
    ''' Set by Upload and returned unchanged by Modulation(); it stays 0 until Upload has run.
    ''' </summary>
    Private varModulation As Single

#Region "Public Variables"

    ''' <summary>
    ''' Upload fills these from one DataTable row. Within this class, the only reads of these copies
    ''' are the C, W and M sets used by the fallback polynomials, and GetCoefficients reloads those
    ''' sets from the database before each fallback.
    ''' </summary>
    Private RecordDate As String
    Private Model As String
    Private Refrigerant As String
    Private ApplicationType As String
    Private RatingRefNo As String
    Private TestDate As String
    Private PubCode As String
    Private PubPerfNo As String
    Private ProdType As String
    Private Application As String

    Private VoltCode As String
    Private TestedVolts As Double
    Private Frequency As Double
    Private Phase As Double

    Private Subcool As Double
    Private Superheat As Double
    Private ConstSuperHeat As String
    Private ApprovedVoltageCode As String

    Private ReturnGasTemp As Double
    Private ConstRG As String

    Private MinCond As Double
    Private MaxCond As Double
    Private MinEvap As Double
    Private MaxEvap As Double
    Private Ambient As Double

    Private DemCool As String
    Private Booster As String
    Private TwoStg As String
    Private TwoStgwSC As String

    ''' <summary>
    ''' Ten polynomial terms per quantity: C for capacity, W for power and M for mass flow in the
    ''' Calc fallbacks. If GetCoefficients finds no row or fails, whatever Upload stored stays in
    ''' use.
    ''' </summary>
    Private C0 As Double
    Private C1 As Double
    Private C2 As Double
    Private C3 As Double
    Private C4 As Double
    Private C5 As Double
    Private C6 As Double
    Private C7 As Double
    Private C8 As Double
    Private C9 As Double
    Private CapAdj As Double

    Private W0 As Double
    Private W1 As Double
    Private W2 As Double
    Private W3 As Double
    Private W4 As Double
    Private W5 As Double
    Private W6 As Double
    Private W7 As Double
    Private W8 As Double
    Private W9 As Double
    Private PowAdj As Double

    Private A0 As Double
    Private A1 As Double
    Private A2 As Double
    Private A3 As Double
    Private A4 As Double
    Private A5 As Double
    Private A6 As Double
    Private A7 As Double
    Private A8 As Double
    Private A9 As Double
    Private CurAdj As Double

    Private M0 As Double
    Private M1 As Double
    Private M2 As Double
    Private M3 As Double
    Private M4 As Double
    Private M5 As Double
    Private M6 As Double
    Private M7 As Double
    Private M8 As Double
    Private M9 As Double

    Private Comment As String
    Private MsfAdj As Double

    Private CapOff As Double
    Private PowOff As Double
    Private CurOff As Double
    Private MsfOff As Double

    Private Green_Factor_Amps As Double
    Private Green_Factor_Capacity As Double
    Private Green_Factor_Watts As Double

#End Region

    Private MidDew As String
    Private Accuracy As Double

    ''' <summary>
    ''' One instance lives for the object's lifetime. Each GetCapacity_Power_EER call overwrites
    ''' most of its members, but any member a given call does not set keeps what an earlier call
    ''' left there.
    ''' </summary>
    Private InputSystem As New InputsSystemReport
    Dim TableEnvTe(50) As Decimal
    Dim TableEnvTc(50) As Decimal
    ''' <summary>
    ''' Set to the text of EvapTemp and CondTemp at the start of each GetCapacity_Power_EER call.
    ''' </summary>
    Private TeString As String
    Private TcString As String
    ''' <summary>
    ''' Holds the second pipe field of the template string chosen in FillResultBoxData. It is the
    ''' key used to look up envelope rows.
    ''' </summary>
    Private UseTemplate As String
    ''' <summary>
    ''' Each array has upper bound 10, so it has 11 slots. GetVaporInjectionCoefficients fills the
    ''' slots in column order, and GetCapacity_Power_EER joins only CC(0) to CC(9) into CoeFList.
    ''' </summary>
    Dim CC(10) As String
    Dim CI(10) As String


    ''' <summary>
    ''' Sets strings to empty and numbers to 0. The exceptions are PowAdj, CurAdj and MsfAdj, which
    ''' start at 1, while CapAdj starts at 0.
    ''' </summary>
    Public Sub New()
        RecordDate = ""
        TestDate = ""
        PubCode = ""
        PubPerfNo = ""
        ProdType = ""
        Application = ""

        TestedVolts = 0
        Frequency = 0
        Phase = 0
        Subcool = 0
        Superheat = 0
        ConstSuperHeat = ""
        ReturnGasTemp = 0
        ConstRG = ""

        MinCond = 0
        MaxCond = 0
        MinEvap = 0
        MaxEvap = 0
        Ambient = 0

        DemCool = ""
        Booster = ""
        TwoStg = ""
        TwoStgwSC = ""

        C0 = 0
        C1 = 0
        C2 = 0
        C3 = 0
        C4 = 0
        C5 = 0
        C6 = 0
        C7 = 0
        C8 = 0
        C9 = 0
        CapAdj = 0

        W0 = 0
        W1 = 0
        W2 = 0
        W3 = 0
        W4 = 0
        W5 = 0
        W6 = 0
        W7 = 0
        W8 = 0
        W9 = 0
        PowAdj = 1

        A0 = 0
        A1 = 0
        A2 = 0
        A3 = 0
        A4 = 0
        A5 = 0
        A6 = 0
        A7 = 0
        A8 = 0
        A9 = 0
        CurAdj = 1

        M0 = 0
        M1 = 0
        M2 = 0
        M3 = 0
        M4 = 0
        M5 = 0
        M6 = 0
        M7 = 0
        M8 = 0
        M9 = 0

        Comment = ""
        MsfAdj = 1


        CapOff = 0
        PowOff = 0
        CurOff = 0
        MsfOff = 0

        Green_Factor_Amps = 0
        Green_Factor_Capacity = 0
        Green_Factor_Watts = 0

        MidDew = ""

        Accuracy = 0

    End Sub


    ''' <summary>
    ''' Copies row intCurrentComp (default 0) of UnitSimData into the fields and stores Modulation
    ''' for later reads through Modulation().
    ''' </summary>
    Public Sub Upload(ByRef UnitSimData As DataTable, ByVal Modulation As Single, Optional ByVal intCurrentComp As Integer = 0)
        ' Under On Error Resume Next, any statement that fails is skipped and the field keeps its
        ' previous value (the constructor default on first load). Such failures include a missing
        ' column, a row index out of range, or CDbl of an empty string from a DBNull cell. The
        ' method then continues.
        On Error Resume Next
        varModulation = Modulation

        ' Lets pending Windows Forms messages run before the load starts and again after it ends.
        System.Windows.Forms.Application.DoEvents()

        ' The match is case-insensitive because of ToLower, so any manufacturer text containing
        ' "user" (for example "User Defined") takes the rt_ column set.
        If clsCommonUtility.CompManufacture.ToLower.Contains("user") Then

            Refrigerant = UnitSimData.Rows(intCurrentComp).Item("rt_Refrigerant").ToString
            ApplicationType = UnitSimData.Rows(intCurrentComp).Item("rt_Application").ToString
            Model = UnitSimData.Rows(intCurrentComp).Item("rt_Model").ToString
            RatingRefNo = UnitSimData.Rows(intCurrentComp).Item("rt_RatingRefno").ToString
            ProdType = UnitSimData.Rows(intCurrentComp).Item("RT_ProdType").ToString
            TestedVolts = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_TestedVolts").ToString)
            Frequency = CDbl(UnitSimData.Rows(intCurrentComp).Item("rt_Frequency").ToString)
            Phase = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_Phase").ToString)

            Subcool = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_Subcool").ToString)
            Superheat = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_Superheat").ToString)
            ConstSuperHeat = UnitSimData.Rows(intCurrentComp).Item("RT_ConstSuperHeat").ToString
            ReturnGasTemp = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_ReturnGasTemp").ToString)
            ConstRG = UnitSimData.Rows(intCurrentComp).Item("RT_ConstRG").ToString

            ApprovedVoltageCode = UnitSimData.Rows(intCurrentComp).Item("RT_ApprVoltageCodes").ToString
            PubPerfNo = UnitSimData.Rows(intCurrentComp).Item("RT_PubPerfNo").ToString

            ' A String is assigned to a Double here, so the conversion is implicit. For example
            ' "95" becomes 95.0, while an empty cell throws and is skipped.
            Ambient = UnitSimData.Rows(intCurrentComp).Item("RT_Ambient").ToString


            DemCool = UnitSimData.Rows(intCurrentComp).Item("RT_DemCool").ToString
            Booster = UnitSimData.Rows(intCurrentComp).Item("RT_Booster").ToString
            TwoStg = UnitSimData.Rows(intCurrentComp).Item("RT_TwoStg").ToString
            TwoStgwSC = UnitSimData.Rows(intCurrentComp).Item("RT_TwoStgwSC").ToString

            C0 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C0").ToString)
            C1 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C1").ToString)
            C2 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C2").ToString)
            C3 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C3").ToString)
            C4 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C4").ToString)
            C5 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C5").ToString)
            C6 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C6").ToString)
            C7 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C7").ToString)
            C8 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C8").ToString)
            C9 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C9").ToString)
            W0 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W0").ToString)
            W1 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W1").ToString)
            W2 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W2").ToString)
            W3 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W3").ToString)
            W4 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W4").ToString)
            W5 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W5").ToString)
            W6 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W6").ToString)
            W7 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W7").ToString)
            W8 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W8").ToString)
            W9 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W9").ToString)
            A0 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A0").ToString)
            A1 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A1").ToString)
            A2 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A2").ToString)
            A3 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A3").ToString)
            A4 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A4").ToString)
            A5 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A5").ToString)
            A6 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A6").ToString)
            A7 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A7").ToString)
            A8 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A8").ToString)
            A9 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A9").ToString)
            M0 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M0").ToString)
            M1 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M1").ToString)
            M2 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M2").ToString)
            M3 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M3").ToString)
            M4 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M4").ToString)
            M5 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M5").ToString)
            M6 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M6").ToString)
            M7 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M7").ToString)
            M8 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M8").ToString)
            M9 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M9").ToString)

            ' User-entered rows get no MidDew or Accuracy columns; they are fixed here instead.
            ' The text "5" converts to 5.0.
            MidDew = "M"

            Accuracy = "5"
        Else

            ' Only refrigerant, application, model, rating number and frequency come from fc_
            ' columns in this branch. Every other value comes from the same RT_ columns as the
            ' user branch.
            Refrigerant = UnitSimData.Rows(intCurrentComp).Item("fc_Refrigerant").ToString
            ApplicationType = UnitSimData.Rows(intCurrentComp).Item("fc_Application").ToString
            Model = UnitSimData.Rows(intCurrentComp).Item("fc_Model").ToString
            RatingRefNo = UnitSimData.Rows(intCurrentComp).Item("fc_RatingRefno").ToString
            ProdType = UnitSimData.Rows(intCurrentComp).Item("RT_ProdType").ToString
            TestedVolts = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_TestedVolts").ToString)
            Frequency = CDbl(UnitSimData.Rows(intCurrentComp).Item("fc_Frequency").ToString)
            Phase = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_Phase").ToString)

            Subcool = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_Subcool").ToString)
            Superheat = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_Superheat").ToString)
            ConstSuperHeat = UnitSimData.Rows(intCurrentComp).Item("RT_ConstSuperHeat").ToString
            ReturnGasTemp = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_ReturnGasTemp").ToString)
            ConstRG = UnitSimData.Rows(intCurrentComp).Item("RT_ConstRG").ToString

            ApprovedVoltageCode = UnitSimData.Rows(intCurrentComp).Item("RT_ApprVoltageCodes").ToString
            PubPerfNo = UnitSimData.Rows(intCurrentComp).Item("RT_PubPerfNo").ToString

            Ambient = UnitSimData.Rows(intCurrentComp).Item("RT_Ambient").ToString


            DemCool = UnitSimData.Rows(intCurrentComp).Item("RT_DemCool").ToString
            Booster = UnitSimData.Rows(intCurrentComp).Item("RT_Booster").ToString
            TwoStg = UnitSimData.Rows(intCurrentComp).Item("RT_TwoStg").ToString
            TwoStgwSC = UnitSimData.Rows(intCurrentComp).Item("RT_TwoStgwSC").ToString

            C0 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C0").ToString)
            C1 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C1").ToString)
            C2 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C2").ToString)
            C3 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C3").ToString)
            C4 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C4").ToString)
            C5 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C5").ToString)
            C6 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C6").ToString)
            C7 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C7").ToString)
            C8 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C8").ToString)
            C9 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_C9").ToString)
            W0 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W0").ToString)
            W1 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W1").ToString)
            W2 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W2").ToString)
            W3 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W3").ToString)
            W4 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W4").ToString)
            W5 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W5").ToString)
            W6 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W6").ToString)
            W7 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W7").ToString)
            W8 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W8").ToString)
            W9 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_W9").ToString)
            A0 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A0").ToString)
            A1 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A1").ToString)
            A2 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A2").ToString)
            A3 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A3").ToString)
            A4 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A4").ToString)
            A5 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A5").ToString)
            A6 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A6").ToString)
            A7 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A7").ToString)
            A8 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A8").ToString)
            A9 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_A9").ToString)
            M0 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M0").ToString)
            M1 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M1").ToString)
            M2 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M2").ToString)
            M3 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M3").ToString)
            M4 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M4").ToString)
            M5 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M5").ToString)
            M6 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M6").ToString)
            M7 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M7").ToString)
            M8 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M8").ToString)
            M9 = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_M9").ToString)

            ' Unlike the user branch, MidDew and Accuracy are taken from the row.
            MidDew = UnitSimData.Rows(intCurrentComp).Item("RT_MidDew").ToString

            Accuracy = CDbl(UnitSimData.Rows(intCurrentComp).Item("RT_Accuracy").ToString)
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Reloads the C, W and M coefficient sets for one rating from dbo_rating, so the Calc
    ''' fallbacks use database values rather than what Upload copied. Any exception is swallowed.
    ''' Fields assigned before the failure keep their new values and the rest keep their old ones.
    ''' </summary>
    Private Sub GetCoefficients(ByVal RatingRefNo_Temp As String)
        Try

            Dim DtCoefficients As New DataTable
            Dim str As String

            ' Single quotes in the rating number are doubled before they go into the SQL literal,
            ' so AB'1 is sent as 'AB''1'.
            str = "SELECT RT_C0,RT_C1,RT_C2,RT_C3,RT_C4,RT_C5,RT_C6,RT_C7,RT_C8,RT_C9,RT_W0,RT_W1,RT_W2,RT_W3,RT_W4,RT_W5,RT_W6,RT_W7,RT_W8,RT_W9,RT_A0,RT_A1,RT_A2,RT_A3,RT_A4," _
                  & "RT_A5,RT_A6,RT_A7,RT_A8,RT_A9,RT_M0,RT_M1,RT_M2,RT_M3,RT_M4,RT_M5,RT_M6,RT_M7,RT_M8,RT_M9 FROM dbo_rating where rt_RatingRefNo = '" & Replace(RatingRefNo_Temp, "'", "''") & "' "

            DtCoefficients = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text, str)
            ' Only the first returned row is used. With no row, every coefficient field is left as
            ' it was.
            If DtCoefficients.Rows.Count > 0 Then
                ' DataRow column lookup by name ignores case when there is no exact-case match, so
                ' "rt_c1" finds the RT_C1 column.
                C0 = DtCoefficients.Rows(0).Item("rt_C0")
                C1 = DtCoefficients.Rows(0).Item("rt_c1")
                C2 = DtCoefficients.Rows(0).Item("rt_c2")
                C3 = DtCoefficients.Rows(0).Item("rt_c3")
                C4 = DtCoefficients.Rows(0).Item("rt_c4")
                C5 = DtCoefficients.Rows(0).Item("rt_c5")
                C6 = DtCoefficients.Rows(0).Item("rt_c6")
                C7 = DtCoefficients.Rows(0).Item("rt_c7")
                C8 = DtCoefficients.Rows(0).Item("rt_c8")
                C9 = DtCoefficients.Rows(0).Item("rt_c9")

                W0 = DtCoefficients.Rows(0).Item("rt_w0")
                W1 = DtCoefficients.Rows(0).Item("rt_w1")
                W2 = DtCoefficients.Rows(0).Item("rt_w2")
                W3 = DtCoefficients.Rows(0).Item("rt_w3")
                W4 = DtCoefficients.Rows(0).Item("rt_w4")
                W5 = DtCoefficients.Rows(0).Item("rt_w5")
                W6 = DtCoefficients.Rows(0).Item("rt_w6")
                W7 = DtCoefficients.Rows(0).Item("rt_w7")
                W8 = DtCoefficients.Rows(0).Item("rt_w8")
                W9 = DtCoefficients.Rows(0).Item("rt_w9")

                M0 = DtCoefficients.Rows(0).Item("rt_M0")
                M1 = DtCoefficients.Rows(0).Item("rt_M1")
                M2 = DtCoefficients.Rows(0).Item("rt_M2")
                M3 = DtCoefficients.Rows(0).Item("rt_M3")
                M4 = DtCoefficients.Rows(0).Item("rt_M4")
                M5 = DtCoefficients.Rows(0).Item("rt_M5")
                M6 = DtCoefficients.Rows(0).Item("rt_M6")
                M7 = DtCoefficients.Rows(0).Item("rt_M7")
                M8 = DtCoefficients.Rows(0).Item("rt_M8")
                M9 = DtCoefficients.Rows(0).Item("rt_M9")

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Tries the performance library first through GetCapacity_Power_EER with "c". The returned
    ''' Object is compared late-bound, so "0", "0.0" and Nothing (returned after an exception) all
    ''' equal 0 and trigger the polynomial.
    ''' </summary>
    Public Function CalcCapacity(ByVal EvapTemp As Double, _
                               ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, ByVal dtModulation As DataTable, ByVal _dtNormalEnvelope_AEER As DataTable, ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, ByVal _dtEnvelopeRestriction_AEER As DataTable) As Object
        Dim CalculateCapFromEnvMap As Object
        CalculateCapFromEnvMap = GetCapacity_Power_EER(EvapTemp, CondTemp, RatingRefNo, ApplicationType, "c", dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
        If CalculateCapFromEnvMap = 0 Then
            GetCoefficients(RatingRefNo)
            ' Computes C0 + C1·Te + C2·Tc + C3·Te² + C4·Te·Tc + C5·Tc² + C6·Te³ + C7·Tc·Te² +
            ' C8·Te·Tc² + C9·Tc³. For example, with C0=100, C1=2, C2=-1, all other terms 0, Te=20
            ' and Tc=100, the result is 100 + 40 - 100 = 40.
            CalculateCapFromEnvMap = (C0 + C1 * EvapTemp + C2 * CondTemp + C3 * (EvapTemp ^ 2) + C4 * EvapTemp * CondTemp + C5 * (CondTemp ^ 2) + C6 * (EvapTemp ^ 3) + C7 * CondTemp * (EvapTemp ^ 2) + C8 * EvapTemp * (CondTemp ^ 2) + C9 * (CondTemp ^ 3))
        End If
        Return CalculateCapFromEnvMap
    End Function

    ''' <summary>
    ''' Follows the same pattern as CalcCapacity, asking for field "p" and falling back to the W
    ''' polynomial with the same ten-term layout.
    ''' </summary>
    Public Function CalcPower(ByVal EvapTemp As Double, _
                                 ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, ByVal dtModulation As DataTable, ByVal _dtNormalEnvelope_AEER As DataTable, ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, ByVal _dtEnvelopeRestriction_AEER As DataTable) As Object
        Dim CalculatePower As Object
        CalculatePower = GetCapacity_Power_EER(EvapTemp, CondTemp, RatingRefNo, ApplicationType, "p", dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
        If CalculatePower = 0 Then
            GetCoefficients(RatingRefNo)
            CalculatePower = (W0 + W1 * EvapTemp + W2 * CondTemp + W3 * (EvapTemp ^ 2) + W4 * EvapTemp * CondTemp + W5 * (CondTemp ^ 2) + W6 * (EvapTemp ^ 3) + W7 * CondTemp * (EvapTemp ^ 2) + W8 * EvapTemp * (CondTemp ^ 2) + W9 * (CondTemp ^ 3))
        End If
        Return CalculatePower

    End Function

    ''' <summary>
    ''' Follows the same pattern as CalcCapacity, asking for field "m" and falling back to the M
    ''' polynomial.
    ''' </summary>
    Public Function CalcMassFlowRate(ByVal EvapTemp As Double, _
                                ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, ByVal dtModulation As DataTable, ByVal _dtNormalEnvelope_AEER As DataTable, ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, ByVal _dtEnvelopeRestriction_AEER As DataTable) As Object
        Dim CalculateMassFlow As Object
        CalculateMassFlow = GetCapacity_Power_EER(EvapTemp, CondTemp, RatingRefNo, ApplicationType, "m", dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
        If CalculateMassFlow = 0 Then
            GetCoefficients(RatingRefNo)
            CalculateMassFlow = (M0 + M1 * EvapTemp + M2 * CondTemp + M3 * (EvapTemp ^ 2) + M4 * EvapTemp * CondTemp + M5 * (CondTemp ^ 2) + M6 * (EvapTemp ^ 3) + M7 * CondTemp * (EvapTemp ^ 2) + M8 * EvapTemp * (CondTemp ^ 2) + M9 * (CondTemp ^ 3))
        End If
        Return CalculateMassFlow

    End Function

    ''' <summary>
    ''' Has no polynomial fallback. The caller receives whatever GetCapacity_Power_EER returns for
    ''' "e": the liquid-temperature difference, 0, or Nothing after an exception.
    ''' </summary>
    Public Function CalcEconoSubcooling(ByVal EvapTemp As Double, _
                                    ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, ByVal dtModulation As DataTable, ByVal _dtNormalEnvelope_AEER As DataTable, ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, ByVal _dtEnvelopeRestriction_AEER As DataTable) As Object

        Return GetCapacity_Power_EER(EvapTemp, CondTemp, RatingRefNo, ApplicationType, "e", dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)

    End Function


    ''' <summary>
    ''' ModIndex counts from 1, so ModIndex 1 reads list entry 0. The same ten-term Te/Tc form as
    ''' CalcCapacity is evaluated with that entry's cc(0) to cc(9), and neither the performance
    ''' library nor the database is used.
    ''' </summary>
    Public Function CalcCapacity_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Object
        Return NonValrerixCompList(ModIndex - 1).cc(0) + NonValrerixCompList(ModIndex - 1).cc(1) * EvapTemp + NonValrerixCompList(ModIndex - 1).cc(2) * CondTemp + NonValrerixCompList(ModIndex - 1).cc(3) * (EvapTemp ^ 2) + NonValrerixCompList(ModIndex - 1).cc(4) * EvapTemp * CondTemp + NonValrerixCompList(ModIndex - 1).cc(5) * (CondTemp ^ 2) + NonValrerixCompList(ModIndex - 1).cc(6) * (EvapTemp ^ 3) + NonValrerixCompList(ModIndex - 1).cc(7) * CondTemp * (EvapTemp ^ 2) + NonValrerixCompList(ModIndex - 1).cc(8) * EvapTemp * (CondTemp ^ 2) + NonValrerixCompList(ModIndex - 1).cc(9) * (CondTemp ^ 3)
    End Function

    ''' <summary>
    ''' Uses the same term layout as CalcCapacity_NonValrerix, taking its ten multipliers from aa of
    ''' list entry ModIndex - 1.
    ''' </summary>
    Public Function CalcPower_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Object
        Return NonValrerixCompList(ModIndex - 1).aa(0) + NonValrerixCompList(ModIndex - 1).aa(1) * EvapTemp + NonValrerixCompList(ModIndex - 1).aa(2) * CondTemp + NonValrerixCompList(ModIndex - 1).aa(3) * (EvapTemp ^ 2) + NonValrerixCompList(ModIndex - 1).aa(4) * EvapTemp * CondTemp + NonValrerixCompList(ModIndex - 1).aa(5) * (CondTemp ^ 2) + NonValrerixCompList(ModIndex - 1).aa(6) * (EvapTemp ^ 3) + NonValrerixCompList(ModIndex - 1).aa(7) * CondTemp * (EvapTemp ^ 2) + NonValrerixCompList(ModIndex - 1).aa(8) * EvapTemp * (CondTemp ^ 2) + NonValrerixCompList(ModIndex - 1).aa(9) * (CondTemp ^ 3)
    End Function

    ''' <summary>
    ''' Uses the same term layout again, taking its ten multipliers from mm of list entry ModIndex -
    ''' 1.
    ''' </summary>
    Public Function CalcMassFlowRate_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Object
        Return NonValrerixCompList(ModIndex - 1).mm(0) + NonValrerixCompList(ModIndex - 1).mm(1) * EvapTemp + NonValrerixCompList(ModIndex - 1).mm(2) * CondTemp + NonValrerixCompList(ModIndex - 1).mm(3) * (EvapTemp ^ 2) + NonValrerixCompList(ModIndex - 1).mm(4) * EvapTemp * CondTemp + NonValrerixCompList(ModIndex - 1).mm(5) * (CondTemp ^ 2) + NonValrerixCompList(ModIndex - 1).mm(6) * (EvapTemp ^ 3) + NonValrerixCompList(ModIndex - 1).mm(7) * CondTemp * (EvapTemp ^ 2) + NonValrerixCompList(ModIndex - 1).mm(8) * EvapTemp * (CondTemp ^ 2) + NonValrerixCompList(ModIndex - 1).mm(9) * (CondTemp ^ 3)
    End Function

    ''' <summary>
    ''' Returns the string "0" whatever the inputs are. A late-bound comparison of that result with
    ''' 0 is True.
    ''' </summary>
    Public Function CalcEconoSubcooling_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Object
        Return "0"

    End Function

    Public Function Modulation() As Single
        Return varModulation
    End Function


    ''' <summary>
    ''' Sets return gas, compressor and evaporator superheat and subcooling on InputSystem from the
    ''' global performance conditions. Both IsCompressor branches run the same statements, so only
    ''' SuctionCondition changes the result. Exceptions are swallowed, which can leave InputSystem
    ''' partly updated.
    ''' </summary>
    Private Sub GetInputParamters()
        Try
            If PerformanceData.GlobalPerfConditions.IsCompressor Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp
                    Dim Te As Double = PerformanceData.GlobalPerfConditions.Te
                    ' For constant return gas, superheat is return gas minus Te, rounded to one
                    ' decimal. Return gas 65 and Te 20 give "45.0".
                    InputSystem.CompSuperheat = Format(Val(InputSystem.ReturnGasTemp) - PerformanceData.GlobalPerfConditions.Te, "0.0")
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = clsRack.SubcoolingTempModulation
                Else
                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp
                    ' Otherwise the two values are added. Te -10 and ReturnGasTemp 20 give "10.0".
                    InputSystem.CompSuperheat = Format(Val(PerformanceData.GlobalPerfConditions.Te) + InputSystem.ReturnGasTemp, "0.0")
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = clsRack.SubcoolingTempModulation
                End If

            ElseIf Not PerformanceData.GlobalPerfConditions.IsCompressor Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp
                    Dim Te As Double = PerformanceData.GlobalPerfConditions.Te
                    InputSystem.CompSuperheat = Format(Val(InputSystem.ReturnGasTemp) - PerformanceData.GlobalPerfConditions.Te, "0.0")
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = clsRack.SubcoolingTempModulation
                Else
                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp
                    InputSystem.CompSuperheat = Format(Val(PerformanceData.GlobalPerfConditions.Te) + InputSystem.ReturnGasTemp, "0.0")
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = clsRack.SubcoolingTempModulation
                End If
            End If

            ' IIf evaluates both arms, so UnitConvert runs even for English units and only the
            ' chosen value is kept. The English defaults are 0 for condenser subcool and 10 for
            ' economizer superheat and TD.
            InputSystem.CondenserSubcool = IIf(clsCommonUtility.Unit = EnumUnit.English, 0, UnitConversion.UnitConvert(0, UConversion.Temperature, 0))
            InputSystem.EconomizerSuperheat = IIf(clsCommonUtility.Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.Temperature, 1))
            InputSystem.EconomizerTD = IIf(clsCommonUtility.Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.Temperature, 1))
            InputSystem.EconomizerSettings = "Auto"
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works out one performance value at (EvapTemp, CondTemp) for one rating. FillResultBoxData
    ''' must run first because it loads the model, frequency, refrigerant, coefficients and
    ''' envelopes that GetUseVoltCode and the library calls read. Type_C_P selects the result: "c"
    ''' capacity, "p" field 3, "m" field 5, "e" economizer subcooling. Any other value returns the
    ''' whole split array.
    ''' </summary>
    Public Function GetCapacity_Power_EER(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, Optional ByVal Type_C_P As String = "", Optional ByVal dtModulation As DataTable = Nothing, Optional ByVal _dtNormalEnvelope_AEER As DataTable = Nothing, Optional ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable = Nothing, Optional ByVal _dtEnvelopeRestriction_AEER As DataTable = Nothing) As Object
        Try
            Dim SuctionCondition As String = ""


            FillResultBoxData(RatingRefNo, ApplicationType, dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
            GetInputParamters()

            TeString = CStr(EvapTemp)
            TcString = CStr(CondTemp)
            ' "RG" is passed for constant return gas and "SH" for any other suction condition.
            ' IsCompressor does not change which one is chosen.
            If PerformanceData.GlobalPerfConditions.IsCompressor Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                    SuctionCondition = "RG"
                Else
                    SuctionCondition = "SH"
                End If
            ElseIf Not PerformanceData.GlobalPerfConditions.IsCompressor Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                    SuctionCondition = "RG"
                Else
                    SuctionCondition = "SH"
                End If
            End If
            ' A failed lookup returns Nothing and the stored code becomes "A". The library calls
            ' below still receive FreqVolCodeTemp itself, not InputSystem.UseVoltCode.
            Dim FreqVolCodeTemp As String = GetUseVoltCode()
            If FreqVolCodeTemp Is Nothing Then InputSystem.UseVoltCode = "A" Else InputSystem.UseVoltCode = FreqVolCodeTemp
            ' Any code containing "TA5" is replaced by this fixed text, whatever else it held.
            If InputSystem.UseVoltCode.Contains("TA5") Then
                InputSystem.UseVoltCode = "TA5    230-3-60"
            End If

            ' CC is a field. GetVaporInjectionCoefficients empties it and refills it only when it
            ' finds a row. With CC(0) to CC(9) holding 1 to 10 this
            ' builds "|1|2|3|4|5|6|7|8|9|10|". Empty or Nothing entries add just "|".
            Dim CoeFList As String = "|"
            For I As Integer = 0 To 9
                CoeFList += CC(I) + "|"
            Next

            Dim IsFlag As Boolean = False


            ' Uses a substring test, so "R407C" and "R-407C" both set the flag.
            If InputSystem.Refrigerant.Contains("407C") Then
                IsFlag = True
            Else
                IsFlag = False
            End If


            Dim outputCapacity() As String
            Dim outputResults As String
            Dim EVIStr As String

            ' These nine application codes use the economizer/vapor-injection setup below. HG then
            ' goes to PerfValsG, and the other eight go to PerfVals_Vapor1. All remaining codes go
            ' to plain PerfVals.
            If (InputSystem.Application = "LV" Or InputSystem.Application = "MV" Or InputSystem.Application = "HE" Or InputSystem.Application = "HV" Or InputSystem.Application = "MM" Or InputSystem.Application = "LM" Or InputSystem.Application = "HI" Or InputSystem.Application = "AE" Or InputSystem.Application = "HG") Then
                ' Economized projects take subcooling, superheat, TD and mode from EconConditions,
                ' where "0" means Auto, "1" means Const SC and anything else means Const Liq.
                ' Other projects map the project setting 1 or 2 the same way and otherwise use
                ' Auto, with the unit defaults.
                If clsCommonUtility.IsEconomized Then
                    InputSystem.CondenserSubcool = PerformanceData.EconConditions.EconSubcooling
                    InputSystem.EconomizerSuperheat = PerformanceData.EconConditions.EconSuperheat
                    InputSystem.EconomizerTD = PerformanceData.EconConditions.EconDeltaT
                    If PerformanceData.EconConditions.EconSettings = "0" Then
                        InputSystem.EconomizerSettings = "Auto"
                    ElseIf PerformanceData.EconConditions.EconSettings = "1" Then
                        InputSystem.EconomizerSettings = "Const SC"
                    Else
                        InputSystem.EconomizerSettings = "Const Liq"
                    End If
                    InputSystem.Subcool = clsCommonUtility.SetCondSubool
                Else
                    If clsCommonUtility.ProjectVICompressorEconoSettings = 1 Then
                        InputSystem.EconomizerSettings = "Const SC"
                    ElseIf clsCommonUtility.ProjectVICompressorEconoSettings = 2 Then
                        InputSystem.EconomizerSettings = "Const Liq"
                    Else
                        InputSystem.EconomizerSettings = "Auto"
                    End If
                    InputSystem.Subcool = clsCommonUtility.SetCondSubool
                    InputSystem.CondenserSubcool = IIf(clsCommonUtility.Unit = EnumUnit.English, 0, UnitConversion.UnitConvert(0, UConversion.Temperature, 0))
                    InputSystem.EconomizerSuperheat = IIf(clsCommonUtility.Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.Temperature, 1))
                    InputSystem.EconomizerTD = IIf(clsCommonUtility.Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.Temperature, 1))
                End If

                ' Normalizes the flag: any text starting with n or N becomes "N", and everything
                ' else, including empty text, becomes "Y".
                If InputSystem.ConstSuperHeat.ToLower.StartsWith("n") Then InputSystem.ConstSuperHeat = "N" Else InputSystem.ConstSuperHeat = "Y"

                EVIStr = "|"
                ' This runs after FillResultBoxData, so it replaces any EconBaseRRNo that
                ' GetVaporInjectionCoefficients stored. The value passed to PerfVals_Vapor1 below
                ' is "NA".
                InputSystem.EconBaseRRNo = "NA"
                If InputSystem.Application = "HG" Then
                    InputSystem.Subcool = clsRack.SubcoolingTempModulation
                    ' HG uses the rack modulation subcooling as Subcool and calls PerfValsG. Its
                    ' result is split into fields the same way as the other paths.
                    outputResults = clsCommonUtility.objPerfDll.PerfValsG(EvapTemp, CondTemp, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.Subcool, SuctionCondition, IsFlag, InputSystem.MidDew, FreqVolCodeTemp, InputSystem.Frequency, InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff, InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, InputSystem.TestedVolts, InputSystem.Phase, InputSystem.ProdType, InputSystem.CFH, InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.EnvRestrictNotes, clsCommonUtility.UseMetric, InputSystem.EvapSuperHeat, clsCommonUtility.UUnitCapacity, clsCommonUtility.UUnitMassFlow, 2)
                    outputCapacity = outputResults.Split("|")
                Else
                    ' Overrides the CondenserSubcool set in the economizer block just above.
                    ' Subcool keeps the SetCondSubool value.
                    InputSystem.CondenserSubcool = clsRack.SubcoolingTempModulation
                    ' Wrapping both sides in commas makes this a whole-entry match. With the list
                    ' "A1,B2,", the text ",A1,B2," contains ",A1," but a search for "A" finds no
                    ' ",A,". The last entry needs a trailing comma to match. The flag is set on
                    ' the shared objPerfDll and stays set for later calls.
                    If ("," & clsCommonUtility.NewSITRatingRefNumbers).Contains("," & InputSystem.RatingRefNo & ",") Then
                        clsCommonUtility.objPerfDll.UseNewSITEquation = True
                    Else
                        clsCommonUtility.objPerfDll.UseNewSITEquation = False
                    End If

                    ' The eleven pipes are the leading one plus one per entry, so this is the case
                    ' where CC(0) to CC(9) are all empty or Nothing. A fixed coefficient list is
                    ' then passed in their place. Apart from that, both calls are identical.
                    If CoeFList = "|||||||||||" Then
                        CoeFList = "|129.4159195|1.617544326|-3.216978152|0.011476326|-0.012565001|0.031184344|-1.08035E-05|-0.000135449|3.84099E-05|-8.67616E-05|"
                        outputResults = clsCommonUtility.objPerfDll.PerfVals_Vapor1(EvapTemp, CondTemp, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.CondenserSubcool, SuctionCondition, IsFlag, _
                                                               InputSystem.MidDew, FreqVolCodeTemp, InputSystem.Frequency, InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, _
                                                               InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff, InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, CoeFList, InputSystem.TestedVolts, _
                                                               InputSystem.Phase, InputSystem.ProdType, InputSystem.CFH, InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.Subcool, _
                                                               InputSystem.EconomizerTD, InputSystem.EconomizerSuperheat, InputSystem.EconomizerSettings, _
                                                               True, InputSystem.EconBaseRRNo, clsCommonUtility.UseMetric, InputSystem.EvapSuperHeat, clsCommonUtility.UUnitCapacity, clsCommonUtility.UUnitMassFlow, InputSystem.RoundingMethod, InputSystem.Model)
                    Else
                        outputResults = clsCommonUtility.objPerfDll.PerfVals_Vapor1(EvapTemp, CondTemp, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.CondenserSubcool, SuctionCondition, IsFlag, _
                                                              InputSystem.MidDew, FreqVolCodeTemp, InputSystem.Frequency, InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, _
                                                              InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff, InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, CoeFList, InputSystem.TestedVolts, _
                                                              InputSystem.Phase, InputSystem.ProdType, InputSystem.CFH, InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.Subcool, _
                                                              InputSystem.EconomizerTD, InputSystem.EconomizerSuperheat, InputSystem.EconomizerSettings, _
                                                              True, InputSystem.EconBaseRRNo, clsCommonUtility.UseMetric, InputSystem.EvapSuperHeat, clsCommonUtility.UUnitCapacity, clsCommonUtility.UUnitMassFlow, InputSystem.RoundingMethod, InputSystem.Model)

                    End If
                    outputCapacity = outputResults.Split("|")
                End If
            Else
                ' Non-EVI applications use the rack modulation subcooling. When Discus correction
                ' is on, an L application with ProdType "D" is sent as "D_Correction". That change
                ' stays on InputSystem until FillResultBoxData rereads rt_ProdType on the next
                ' call.
                InputSystem.Subcool = clsRack.SubcoolingTempModulation
                Dim ProdType As String = InputSystem.ProdType
                If clsCommonUtility.IsDiscusCorrection And InputSystem.Application.StartsWith("L") And InputSystem.ProdType = "D" Then
                    InputSystem.ProdType = "D_Correction"
                End If
                ' The model is set on the shared library object before PerfVals runs.
                clsCommonUtility.objPerfDll.Model = InputSystem.Model

                outputResults = clsCommonUtility.objPerfDll.PerfVals(EvapTemp, CondTemp, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.Subcool, SuctionCondition, IsFlag, InputSystem.MidDew, FreqVolCodeTemp, InputSystem.Frequency, InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff, InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, InputSystem.TestedVolts, InputSystem.Phase, InputSystem.ProdType, InputSystem.CFH, InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.EnvRestrictNotes, clsCommonUtility.UseMetric, InputSystem.EvapSuperHeat, clsCommonUtility.UUnitCapacity, clsCommonUtility.UUnitMassFlow, InputSystem.RoundingMethod, "")
                outputCapacity = outputResults.Split("|")

            End If

            Dim OutputEceSubCool As String = ""
            If (InputSystem.Application = "LV" Or InputSystem.Application = "MV" Or InputSystem.Application = "HE" Or InputSystem.Application = "HV" Or InputSystem.Application = "MM" Or InputSystem.Application = "LM" Or InputSystem.Application = "HI" Or InputSystem.Application = "AE" Or InputSystem.Application = "HG") Then
                ' LiquidTemp leaves its result in objPerfDll.BPT, which is rounded to one decimal
                ' here. Field 7 of the library output is subtracted from it. For example, BPT 95.0
                ' and field 7 "80.5" give 14.5, and a field 7 of 0 gives 0.
                clsCommonUtility.objPerfDll.LiquidTemp(CondTemp, EvapTemp, InputSystem.Subcool, InputSystem.Refrigerant.Replace("-", ""))
                Dim OuputLiquidTemp As Double = Format(clsCommonUtility.objPerfDll.BPT, "0.0")

                If Not CDbl(outputCapacity(7)) = 0.0 Then
                    OutputEceSubCool = OuputLiquidTemp - CDbl(outputCapacity(7))
                Else
                    OutputEceSubCool = 0
                End If
            Else
                OutputEceSubCool = 0
            End If
            ' Capacity comes from a different field depending on the mode. In compressor mode it
            ' is field 2. Otherwise HG and the non-EVI applications use field 11, and the other
            ' eight EVI codes use field 18. A result with fewer fields throws IndexOutOfRange,
            ' which the handler turns into Nothing.
            If (Type_C_P = "c") Then
                If Not PerformanceData.GlobalPerfConditions.IsCompressor Then
                    If (InputSystem.Application = "LV" Or InputSystem.Application = "MV" Or InputSystem.Application = "HE" Or InputSystem.Application = "HV" Or InputSystem.Application = "MM" Or InputSystem.Application = "LM" Or InputSystem.Application = "HI" Or InputSystem.Application = "AE" Or InputSystem.Application = "HG") Then
                        If InputSystem.Application = "HG" Then
                            Return outputCapacity(11)
                        Else
                            Return outputCapacity(18)
                        End If
                    Else
                        Return outputCapacity(11)
                    End If

                Else
                    Return outputCapacity(2)
                End If
            ElseIf (Type_C_P = "p") Then
                Return outputCapacity(3)
            ElseIf (Type_C_P = "m") Then
                Return outputCapacity(5)
            ElseIf (Type_C_P = "e") Then
                Return OutputEceSubCool
            Else
                Return outputCapacity
            End If
        Catch ex As Exception
            ' Any failure returns Nothing, including the exception FillResultBoxData rethrows.
            ' CalcCapacity, CalcPower and CalcMassFlowRate treat Nothing as 0 and use their
            ' polynomials.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Copies the rating row for RatingRefNoTemp from dtModulation into InputSystem and builds the
    ''' coefficient strings. It then picks a publication template and loads the envelope strings for
    ''' that template. Unlike the other helpers, it rethrows every exception.
    ''' </summary>
    Public Sub FillResultBoxData(ByVal RatingRefNoTemp As String, ByVal Applicationtemp As String, ByVal dtModulation As DataTable, ByVal _dtNormalEnvelope_AEER As DataTable, ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, ByVal _dtEnvelopeRestriction_AEER As DataTable)
        Try
            Dim Template As String
            Dim TempRow As DataRow
            Dim ColumnName As String
            Dim strOutput As String
            Dim dtTemp As DataTable
            Dim dtTempRestrict As DataTable
            dtTemp = New DataTable
            dtTempRestrict = New DataTable

            InputSystem.Application = Applicationtemp
            ' If no row matches, indexing (0) throws and the handler below passes it on to the
            ' caller.
            TempRow = dtModulation.Select("FC_RatingRefNo = '" & RatingRefNoTemp & "'")(0)
            InputSystem.Model = TempRow("fc_Model")

            InputSystem.CapacityCoeff = "|"
            InputSystem.PowerCoeff = "|"
            InputSystem.CurrentCoeff = "|"
            InputSystem.MFCoeff = "|"

            ' Only column names exactly five characters long that contain "RT_" are used, such as
            ' RT_C3. The letter after the underscore chooses the target string, and values are
            ' appended in column order. For example, RT_C0=1.5 and RT_C1=2 give "|1.5|2|".
            ' RT_ProdType and six-character names are skipped.
            For Each fld As DataColumn In TempRow.Table.Columns

                ColumnName = fld.ColumnName
                If ColumnName.Length = 5 And ColumnName.IndexOf("RT_") >= 0 Then
                    strOutput = ColumnName.Substring(ColumnName.IndexOf("_") + 1, 1)
                    Select Case strOutput
                        Case "C"
                            InputSystem.CapacityCoeff += TempRow(ColumnName).ToString() + "|"
                        Case "W"
                            InputSystem.PowerCoeff += TempRow(ColumnName).ToString() + "|"
                        Case "A"
                            InputSystem.CurrentCoeff += TempRow(ColumnName).ToString() + "|"
                        Case "M"
                            InputSystem.MFCoeff += TempRow(ColumnName).ToString() + "|"
                    End Select
                End If
            Next

            InputSystem.RatingRefNo = TempRow("fc_RatingRefNo")
            ' DBNull becomes 0. The IIf here evaluates both arms, and both are safe to evaluate on
            ' DBNull.
            InputSystem.Accuracy = IIf(IsDBNull(TempRow("RT_Accuracy")), 0, TempRow("RT_Accuracy"))
            InputSystem.ConstSuperHeat = TempRow("RT_ConstSuperHeat")
            InputSystem.ConstRG = TempRow("rt_ConstRG")
            ' CDec of a DBNull subcool throws, and the handler below rethrows it.
            InputSystem.SC_File = CDec(TempRow("rt_Subcool"))
            InputSystem.SH_File = TempRow("rt_SuperHeat")
            ' A return gas that is DBNull or empty defaults to 65. ToString on DBNull gives an
            ' empty string, so evaluating both IIf arms does not throw.
            InputSystem.RG_File = IIf(IsDBNull(TempRow("rt_ReturnGasTemp")), 65, (IIf(TempRow("rt_ReturnGasTemp").ToString() = "", 65, TempRow("rt_ReturnGasTemp").ToString())))
            InputSystem.ApprVoltageCodes = TempRow("rt_ApprVoltageCodes")
            InputSystem.RoundingMethod = CInt(TempRow("RT_RoundingMethod"))
            ' Marks eight of the nine economizer codes (HG is not one of them) as EVI and loads
            ' their vapor coefficients into CC and CI. For every other application, CC keeps
            ' whatever it held before.
            If InputSystem.Application = "LV" Or InputSystem.Application = "MV" Or InputSystem.Application = "HE" Or InputSystem.Application = "HV" Or InputSystem.Application = "MM" Or InputSystem.Application = "LM" Or InputSystem.Application = "HI" Or InputSystem.Application = "AE" Then
                InputSystem.EVIFlag = True
                GetVaporInjectionCoefficients(InputSystem.RatingRefNo)
            Else
                InputSystem.EVIFlag = False

            End If

            InputSystem.Refrigerant = TempRow.Item("fc_Refrigerant")
            InputSystem.Frequency = TempRow("fc_Frequency")
            InputSystem.PubCodeFile = TempRow("fc_PubCode")
            InputSystem.PubCode = TempRow("fc_PubCode")
            InputSystem.Booster = TempRow("rt_Booster")
            InputSystem.DemCool = TempRow("rt_DemCool")
            InputSystem.TwoStg = TempRow("rt_TwoStg")
            InputSystem.TwoStgwSC = TempRow("rt_TwoStgwSC")
            ' An ambient that is DBNull or empty defaults to 95, and a missing tested voltage
            ' defaults to 460.
            InputSystem.Ambient = IIf(IsDBNull(TempRow("rt_Ambient")), 95, (IIf(TempRow("rt_Ambient").ToString() = "", 95, TempRow("rt_Ambient").ToString())))
            InputSystem.Phase = TempRow("rt_Phase")
            ' The stored mid/dew flag is passed through
            ' PerformanceData.ConvertMixRefrigerant_MidToDewPoint together with the refrigerant
            ' before use.
            InputSystem.MidDew = PerformanceData.ConvertMixRefrigerant_MidToDewPoint(InputSystem.Refrigerant, TempRow.Item("rt_MidDew"))
            InputSystem.PubPerfNo = IIf(IsDBNull(TempRow("RT_PubPerfNo")), "0", TempRow("RT_PubPerfNo"))
            InputSystem.TestedVolts = IIf(IsDBNull(TempRow("rt_TestedVolts")), 460, TempRow("rt_TestedVolts"))
            InputSystem.ProdType = TempRow("rt_ProdType")
            InputSystem.Template = TempRow.Item("RT_Template")

            ' The database lookup is tried first with the row's own template. The last three
            ' characters of the model are passed separately, so a model shorter than three
            ' characters makes Substring throw.
            Template = clsCommonUtility.objPerfDll.SelectTemplateFromDB(InputSystem.Application,
                                                                           InputSystem.ProdType,
                                                                           InputSystem.Refrigerant,
                                                                           InputSystem.Model,
                                                                           InputSystem.Booster,
                                                                           InputSystem.DemCool,
                                                                           InputSystem.TwoStgwSC,
                                                                           InputSystem.TwoStg,
                                                                           InputSystem.ApprVoltageCodes,
                                                                           InputSystem.Phase,
                                                                           InputSystem.TestedVolts,
                                                                           InputSystem.Frequency,
                                                                           InputSystem.Model.Substring(InputSystem.Model.Length - 3),
                                                                           InputSystem.Template)
            ' "|0|0|0|0|" is the no-match result. SelectTemplate is then tried with an empty
            ' template argument.
            If Template = "|0|0|0|0|" Then
                Template = clsCommonUtility.objPerfDll.SelectTemplate(InputSystem.Application,
                                                                            InputSystem.ProdType,
                                                                            InputSystem.Refrigerant,
                                                                            InputSystem.Model,
                                                                            InputSystem.Booster,
                                                                            InputSystem.DemCool,
                                                                            InputSystem.TwoStgwSC,
                                                                            InputSystem.TwoStg,
                                                                            InputSystem.ApprVoltageCodes,
                                                                            InputSystem.Phase,
                                                                            InputSystem.TestedVolts,
                                                                            InputSystem.Frequency,
                                                                            InputSystem.Model.Substring(InputSystem.Model.Length - 3),
                                                                            "")

            End If

            ' The template must split into at least four fields. "|T1|R|S|" gives "", "T1", "R",
            ' "S" and "", so field 1 is the template, field 2 the refrigerant attribute and field
            ' 3 the scroll attribute.
            Dim PubPerfInfo As String() = Template.Split("|")
            UseTemplate = PubPerfInfo(1)
            InputSystem.Template = UseTemplate
            InputSystem.ReportAtrributeScroll = PubPerfInfo(3)
            InputSystem.ReportAttributeRefirgerant = PubPerfInfo(2)

            ' The model suffix is the text after its last "-", or the whole model if there is no
            ' "-". A field containing that suffix and a "-" sets the volt code attribute to the
            ' suffix, three spaces, and the field's first word, and a later match replaces an
            ' earlier one. For example, suffix ABC and field "460-3-60 ABC" give "ABC   460-3-60".
            For Each LineItem As String In PubPerfInfo
                If LineItem.Contains(InputSystem.Model.Substring(InputSystem.Model.LastIndexOf("-") + 1)) And LineItem.Contains("-") Then InputSystem.ReportAttributeVoltCode = InputSystem.Model.Substring(InputSystem.Model.LastIndexOf("-") + 1) + "   " + LineItem.Split(" ").GetValue(0).ToString()
            Next

            ' Caller-supplied envelope tables are filtered in memory, otherwise the envelope
            ' database is queried. GetEnvData builds the whole dictionary on each of these calls,
            ' and only one key is read from each. In the database path, notes change only when
            ' GetEnvRestrictionNotes finds a row.
            If Not IsNothing(_dtNormalEnvelope_AEER) Then
                InputSystem.EnvString = GetEnvData(UseTemplate, clsCommonUtility.UseMetric, _dtNormalEnvelope_AEER, _dtEnvelopeRestriction_AEER, _dtEnvelopeRestrictionNotes_AEER)("EnvData")
                InputSystem.RestrictEnvString = GetEnvData(UseTemplate, clsCommonUtility.UseMetric, _dtNormalEnvelope_AEER, _dtEnvelopeRestriction_AEER, _dtEnvelopeRestrictionNotes_AEER)("RestrictEnvData")
                InputSystem.EnvRestrictNotes = GetEnvData(UseTemplate, clsCommonUtility.UseMetric, _dtNormalEnvelope_AEER, _dtEnvelopeRestriction_AEER, _dtEnvelopeRestrictionNotes_AEER)("EnvRestrictNotes")
            Else
                InputSystem.EnvString = GetEnvData(UseTemplate, clsCommonUtility.UseMetric)("EnvData")
                InputSystem.RestrictEnvString = GetEnvData(UseTemplate, clsCommonUtility.UseMetric)("RestrictEnvData")
                GetEnvRestrictionNotes(UseTemplate)
            End If

            ' "|" is what GetEnvData returns when no restriction rows match.
            If InputSystem.RestrictEnvString = "|" Then
                InputSystem.EnvRestrictFlag = False
            Else
                InputSystem.EnvRestrictFlag = True
            End If
            ' LV with ProdType B returns here, so NominalVoltage and CFH keep the values from any
            ' earlier rating.
            If InputSystem.Application = "LV" And InputSystem.ProdType = "B" Then Exit Sub

            InputSystem.NominalVoltage = TempRow("FC_NominalVoltage")
            InputSystem.CFH = TempRow("FC_CFH")

        Catch ex As Exception
            ' Rethrows with the original stack. GetCapacity_Power_EER catches it and returns
            ' Nothing.
            Throw
        End Try
    End Sub

    Private Sub GetVaporInjectionCoefficients(ByVal RatingRefNo As String)
        Try
            Dim odt As DataTable
            Dim ci_count As Integer
            Dim cc_count As Integer
            Dim dataChk As String
            Dim Pval As String
            odt = New DataTable
            ci_count = 0
            cc_count = 0
            odt = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text, "Select * from dbo_RatingVapor where RV_RatingRefNo='" & Replace(RatingRefNo, "'", "''") & "'")
            ' With no row, CC is left empty, and CI and EconBaseRRNo keep their values from an
            ' earlier rating.
            Array.Clear(CC, 0, CC.Length)
            If odt.Rows.Count > 0 Then
                For Each vdata As DataColumn In odt.Columns
                    dataChk = vdata.ColumnName
                    Pval = dataChk.Substring(dataChk.IndexOf("_") + 1)
                    If Pval.StartsWith("C") Then
                        CC(cc_count) = (odt.Rows(0).Item(dataChk).ToString())
                        cc_count += 1
                    ElseIf (Pval.StartsWith("I")) Then
                        CI(ci_count) = CStr(IIf(IsDBNull(odt.Rows(0).Item(dataChk)), "-1", odt.Rows(0).Item(dataChk).ToString()))
                        ci_count += 1
                    End If
                Next
                ' A DBNull base rating number is stored as "NA".
                InputSystem.EconBaseRRNo = CStr(IIf(IsDBNull(odt.Rows(0).Item("RV_EconBaseRRNo")), "NA", odt.Rows(0).Item("RV_EconBaseRRNo")))
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns three keys: EnvData, RestrictEnvData and EnvRestrictNotes. Each envelope row becomes
    ''' "n;Te;Tc;EnvType|" after a leading "|", so rows (10,100,A) and (20,110,A) give
    ''' "|1;10;100;A|2;20;110;A|". With no rows the result is "|", and the notes are "".
    ''' </summary>
    Private Function GetEnvData(ByVal Template As String, _
                                 ByVal Metric As Boolean, Optional ByVal _dtEnvelope As DataTable = Nothing, Optional ByVal _dtEnvelopeRestriction As DataTable = Nothing, Optional ByVal _dtEnvelopeRestrictionNotes As DataTable = Nothing) As Dictionary(Of String, String)
        Dim DictNormalEnvelope As New Dictionary(Of String, String)

        Dim dt As New DataTable
        Dim strEnvData As String = "|"
        Dim LineNumber As Integer = 1

        ' With no envelope table, all three sets come from the envelope database, with Metric sent
        ' as 1 or 0. Otherwise all three passed tables are filtered in memory, so the restriction
        ' and notes tables must be supplied together with the envelope table.
        If IsNothing(_dtEnvelope) Then
            dt = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from Envelopes Where Template='" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString() = "True", 1, 0).ToString() + " order by DataOrder")

            If dt.Rows.Count > 0 Then


                For Each trow As DataRow In dt.Rows
                    strEnvData += LineNumber.ToString() + ";" + trow.Item("Te").ToString() + ";" + trow.Item("Tc").ToString() + ";" + trow.Item("EnvType").ToString() + "|"

                    LineNumber += 1
                Next

            End If
            DictNormalEnvelope.Add("EnvData", strEnvData)

            '**********************************************************************************
            Dim dt1 As New DataTable
            Dim strEnvRestrictData As String = "|"
            Dim LineNumber1 As Integer = 1
            dt1 = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictions Where Template='" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString() = "True", 1, 0).ToString() + "  order by DataOrder")

            If dt1.Rows.Count > 0 Then


                For Each trow1 As DataRow In dt1.Rows
                    strEnvRestrictData += LineNumber1.ToString() + ";" + trow1.Item("Te").ToString() + ";" + trow1.Item("Tc").ToString() + ";" + trow1.Item("EnvType").ToString() + "|"

                    LineNumber1 += 1
                Next

            End If
            DictNormalEnvelope.Add("RestrictEnvData", strEnvRestrictData)

            '**********************************************************************************

            Dim dt2 As New DataTable
            Dim strEnvRestrictNotes As String = ""
            Dim LineNumber2 As Integer = 1
            dt2 = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictionsNotes Where Template='" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString() = "True", 1, 0).ToString())
            ' The database path keeps the notes of the first row only.
            If dt2.Rows.Count > 0 Then strEnvRestrictNotes = dt2.Rows(0)("Notes").ToString()


            DictNormalEnvelope.Add("EnvRestrictNotes", strEnvRestrictNotes)


        Else

            Dim drNormalEnvelope As DataRow()
            ' Here rows are sorted by DataOrder through the sort argument of Select. The
            ' restriction filter below passes no sort argument.
            drNormalEnvelope = _dtEnvelope.Select("Template LIKE '" & Template & "' AND Metric = " & IIf(Metric.ToString() = "True", 1, 0).ToString(), "DataOrder")

            For Each dr As DataRow In drNormalEnvelope
                strEnvData += LineNumber.ToString() + ";" + dr.Item("Te").ToString() + ";" + dr.Item("Tc").ToString() + ";" + dr.Item("EnvType").ToString() + "|"
                LineNumber += 1
            Next
            DictNormalEnvelope.Add("EnvData", strEnvData)

            Dim dt1 As New DataTable
            Dim strEnvRestrictData As String = "|"
            Dim LineNumber1 As Integer = 1
            Dim drNormalEnvelopeRestrict As DataRow()
            drNormalEnvelopeRestrict = _dtEnvelopeRestriction.Select("Template LIKE '" & Template & "' and Metric=" & IIf(Metric.ToString() = "True", 1, 0).ToString())

            For Each dr As DataRow In drNormalEnvelopeRestrict
                strEnvRestrictData += LineNumber1.ToString() + ";" + dr.Item("Te").ToString() + ";" + dr.Item("Tc").ToString() + ";" + dr.Item("EnvType").ToString() + "|"
                LineNumber1 += 1
            Next
            DictNormalEnvelope.Add("RestrictEnvData", strEnvRestrictData)

            Dim dt2 As New DataTable
            Dim strEnvRestrictNotes As String = ""
            Dim LineNumber2 As Integer = 1
            Dim drNormalEnvelopeRestrictNotes As DataRow()
            drNormalEnvelopeRestrictNotes = _dtEnvelopeRestrictionNotes.Select("Template LIKE '" & Template & "' and Metric=" & IIf(Metric.ToString() = "True", 1, 0).ToString())

            ' When several notes rows match, the last one wins.
            For Each dr As DataRow In drNormalEnvelopeRestrictNotes
                strEnvRestrictNotes = dr.Item("Notes").ToString()
            Next
            DictNormalEnvelope.Add("EnvRestrictNotes", strEnvRestrictNotes)

        End If
        Return DictNormalEnvelope
    End Function

    ''' <summary>
    ''' Reads fc_CFH for one rating from Compressorlist. DBNull and empty text both become "0", and
    ''' any exception returns Nothing.
    ''' </summary>
    Private Function GetCFH(ByVal RatingrefnoTemp As String)
        Try
            Dim cmd1 As String
            Dim objCFH As Object
            cmd1 = "Select fc_CFH From Compressorlist Where fc_Ratingrefno='" & Replace(RatingrefnoTemp, "'", "''") & "'"
            objCFH = DataAccessLayer.clsDataAccessLayer.ExecuteScalar(clsCommonUtility.ConnectionStringRatings, CommandType.Text, cmd1)
            If IsDBNull(objCFH) Then objCFH = "0" Else If objCFH.ToString() = "" Then objCFH = "0"
            Return objCFH
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sets InputSystem.EnvRestrictNotes from the first matching notes row, using the global
    ''' UseMetric setting. With no row, or on error, the notes from an earlier rating stay in place.
    ''' </summary>
    Private Sub GetEnvRestrictionNotes(ByVal Template As String)
        Try

            Dim DataTable As New DataTable
            DataTable = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictionsNotes Where Template='" & Replace(Template, "'", "''") & "' And Metric=" & IIf(clsCommonUtility.UseMetric, 1, 0).ToString() & "")
            If DataTable.Rows.Count > 0 Then InputSystem.EnvRestrictNotes = DataTable.Rows(0)("Notes")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the voltage code text from the last character of the model: K or N give 460-3-60 or
    ''' 400-3-50, 8 gives 380-3-60 or 200-3-50, and L gives 380/420-3-50. Any frequency other than
    ''' 60 takes the 50 Hz text. For example, model "AB-XYK" at 60 Hz gives "XYK    460-3-60".
    ''' </summary>
    Private Function GetUseVoltCode()
        Try
            Dim Temp As String = ""


            If Right(Right(InputSystem.Model, 3), 1) = "K" Or Right(Right(InputSystem.Model, 3), 1) = "N" Then
                If InputSystem.Frequency = 60 Then
                    Temp = Right(InputSystem.Model, 3) + "    460-3-60"
                Else
                    Temp = Right(InputSystem.Model, 3) + "    400-3-50"
                End If
            ElseIf (Right(Right(InputSystem.Model, 3), 1) = "8") Then
                If InputSystem.Frequency = 60 Then
                    Temp = Right(InputSystem.Model, 3) + "    380-3-60"
                Else
                    Temp = Right(InputSystem.Model, 3) + "    200-3-50"
                End If
            ElseIf (Right(Right(InputSystem.Model, 3), 1) = "L") Then
                Temp = Right(InputSystem.Model, 3) + "    380/420-3-50"

            ElseIf (Right(Right(InputSystem.Model, 3), 1) = "X") Then
                If InputSystem.Frequency = 60 Then
                    ' For models ending in X, the three-character prefix comes from the last three
                    ' characters of ApprVoltageCodes instead of the model.
                    Temp = Right(InputSystem.ApprVoltageCodes, 3) + "    380-3-60"
                Else
                    Temp = Right(InputSystem.ApprVoltageCodes, 3) + "    200-3-50"
                End If
            Else
                ' For any other ending, the library's DetermineVoltageValue supplies the voltage
                ' text, and the joined string is cut to its first 20 characters.
                Temp = Left(Right(InputSystem.Model, 3) + "    " + clsCommonUtility.objPerfDll.DetermineVoltageValue(Right(InputSystem.Model, 3), CStr(InputSystem.Frequency), CStr(InputSystem.Phase), InputSystem.ProdType), 20)

            End If
            Return Temp

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
