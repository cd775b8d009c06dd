' Copies the model, coefficients and settings from a late-bound non-Valrerix object into the
' shared InputSystem record, then uses them to ask the performance library for a report template.
' The template result and environment data are stored in InputSystem and
' PerformanceData.InputData, which are shared with the rest of clsCalcAEER. Option Strict Off lets
' members of the plain Object parameter be read by name at run time. GetUserSession separately
' reads the first line of a per-user isolated-storage file.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports EnergyCalculator.CommonUtility
Imports ProjectInfo.clsSharedMembers
Imports System.IO
Imports System.IO.IsolatedStorage

Partial Public Class clsCalcAEER


    ''' <summary>
    ''' Any exception, such as a missing member or a short array, is logged and not rethrown.
    ''' InputSystem then keeps whatever was set before the failure.
    ''' </summary>
    Public Sub FillResultBoxData_NonValrerix(ByVal _objNonValrerix As Object)

        Try

            Dim dtTemplate As New DataTable
            Dim strTemplateArray() As String
            Dim response As String
            Dim strReturn As String
            '----------------------------------Add New code to FIll Intial Input System Report Values
            InputSystem.Model = _objNonValrerix.Model
            InputSystem.CapacityCoeff = "|"
            InputSystem.PowerCoeff = "|"
            InputSystem.CurrentCoeff = "|"
            InputSystem.MFCoeff = "|"

            ' Each coefficient string joins indexes 0 to 9, with every value enclosed by pipes, so
            ' values a through j give "|a|b|c|d|e|f|g|h|i|j|". Each array needs at least ten
            ' elements.
            InputSystem.CapacityCoeff = "|" + _objNonValrerix.cc(0) + "|" + _objNonValrerix.cc(1) + "|" + _objNonValrerix.cc(2) + "|" + _objNonValrerix.cc(3) + "|" + _objNonValrerix.cc(4) + "|" + _objNonValrerix.cc(5) + "|" + _objNonValrerix.cc(6) + "|" + _objNonValrerix.cc(7) + "|" + _objNonValrerix.cc(8) + "|" + _objNonValrerix.cc(9) + "|"

            InputSystem.PowerCoeff = "|" + _objNonValrerix.ww(0) + "|" + _objNonValrerix.ww(1) + "|" + _objNonValrerix.ww(2) + "|" + _objNonValrerix.ww(3) + "|" + _objNonValrerix.ww(4) + "|" + _objNonValrerix.ww(5) + "|" + _objNonValrerix.ww(6) + "|" + _objNonValrerix.ww(7) + "|" + _objNonValrerix.ww(8) + "|" + _objNonValrerix.ww(9) + "|"

            InputSystem.CurrentCoeff = "|" + _objNonValrerix.aa(0) + "|" + _objNonValrerix.aa(1) + "|" + _objNonValrerix.aa(2) + "|" + _objNonValrerix.aa(3) + "|" + _objNonValrerix.aa(4) + "|" + _objNonValrerix.aa(5) + "|" + _objNonValrerix.aa(6) + "|" + _objNonValrerix.aa(7) + "|" + _objNonValrerix.aa(8) + "|" + _objNonValrerix.aa(9) + "|"


            InputSystem.MFCoeff = "|" + _objNonValrerix.mm(0) + "|" + _objNonValrerix.mm(1) + "|" + _objNonValrerix.mm(2) + "|" + _objNonValrerix.mm(3) + "|" + _objNonValrerix.mm(4) + "|" + _objNonValrerix.mm(5) + "|" + _objNonValrerix.mm(6) + "|" + _objNonValrerix.mm(7) + "|" + _objNonValrerix.mm(8) + "|" + _objNonValrerix.mm(9) + "|"

            InputSystem.RatingRefNo = _objNonValrerix.RatingRefNo
            InputSystem.Accuracy = _objNonValrerix.Accuracy
            InputSystem.ConstSuperHeat = _objNonValrerix.ConstSuperHeat
            InputSystem.ConstRG = _objNonValrerix.ConstRG
            InputSystem.SC_File = _objNonValrerix.Subcool
            InputSystem.SH_File = _objNonValrerix.CompSuperheat
            InputSystem.RG_File = _objNonValrerix.ReturnGasTemp
            InputSystem.ApprVoltageCodes = _objNonValrerix.ApprVoltageCodes
            InputSystem.RoundingMethod = _objNonValrerix.RoundingMethod
            InputSystem.EVIFlag = False
            InputSystem.Refrigerant = _objNonValrerix.Refrigerant
            InputSystem.Frequency = _objNonValrerix.Frequency
            InputSystem.PubCodeFile = _objNonValrerix.PubCode
            InputSystem.PubCode = _objNonValrerix.PubCode
            InputSystem.Booster = _objNonValrerix.Booster
            InputSystem.DemCool = _objNonValrerix.DemCool
            InputSystem.TwoStg = _objNonValrerix.TwoStg
            InputSystem.TwoStgwSC = _objNonValrerix.TwoStgwSC
            InputSystem.Ambient = _objNonValrerix.Ambient
            InputSystem.Phase = _objNonValrerix.Phase
            InputSystem.MidDew = "M"
            InputSystem.PubPerfNo = "1.43ML50-03-14"
            InputSystem.TestedVolts = _objNonValrerix.TestedVolts
            InputSystem.ProdType = _objNonValrerix.ProdType
            ' The application type comes from the first AnnualOperatingCost entry, so that
            ' collection must hold an entry before this runs.
            InputSystem.Application = AnnualOperatingCost(0).ApplicationType
            ' SelectTemplate returns a pipe-delimited string. Field 1 is the template, field 2 the
            ' refrigerant attribute and field 3 the scroll attribute, so at least four fields are
            ' needed.
            strTemplateArray = CommonUtility.clsCommonUtility.objPerfDll.SelectTemplate(InputSystem.Application, InputSystem.ProdType, InputSystem.Refrigerant, InputSystem.Model, InputSystem.Booster, InputSystem.DemCool, InputSystem.TwoStgwSC, InputSystem.TwoStg, InputSystem.ApprVoltageCodes, InputSystem.Phase, InputSystem.TestedVolts, InputSystem.Frequency, _objNonValrerix.ApprVoltageCodes, "").Split("|")

            UseTemplate = strTemplateArray(1)
            InputSystem.Template = UseTemplate
            PerformanceData.InputData.Template = InputSystem.Template
            PerformanceData.InputData.ReportAtrributeScroll = strTemplateArray(3)
            PerformanceData.InputData.Model = InputSystem.Model
            PerformanceData.InputData.ReportAttributeRefirgerant = strTemplateArray(2)
            InputSystem.ReportAtrributeScroll = strTemplateArray(3)
            InputSystem.ReportAttributeRefirgerant = strTemplateArray(2)

            ' The model's suffix is the text after its last hyphen, or the whole model if it has
            ' no hyphen, since LastIndexOf gives -1 and adding 1 gives 0. For each field that
            ' contains the suffix and a hyphen, the attribute becomes the suffix, three spaces and
            ' the field's first space-separated word. The last matching field wins. For example,
            ' model "X-TF5" and field "460-3-60 TF5" give "TF5   460-3-60".
            For Each item1 As String In strTemplateArray
                If item1.Contains(InputSystem.Model.Substring(InputSystem.Model.LastIndexOf("-") + 1)) And item1.Contains("-") Then
                    InputSystem.ReportAttributeVoltCode = InputSystem.Model.Substring(InputSystem.Model.LastIndexOf("-") + 1) & "   " & item1.Split(CChar(" ")).GetValue(0).ToString()
                End If
            Next
            ' GetEnvData is called with the chosen template and metric setting, and its "EnvData"
            ' entry becomes the environment string.
            InputSystem.EnvString = GetEnvData(UseTemplate, CommonUtility.clsCommonUtility.UseMetric)("EnvData")

            InputSystem.RestrictEnvString = "|"
            ' RestrictEnvString is set to "|" just above, so this test takes the first branch and
            ' EnvRestrictFlag ends False.
            If InputSystem.RestrictEnvString = "|" Then
                InputSystem.EnvRestrictFlag = False

            Else
                InputSystem.EnvRestrictFlag = True
            End If
            ' For LV applications with product type B, the method returns before CFH is copied, so
            ' InputSystem.CFH keeps its earlier value.
            If InputSystem.Application = "LV" And InputSystem.ProdType = "B" Then

                Exit Sub

            End If

            InputSystem.CFH = _objNonValrerix.CFH


        Catch ex As Exception

            ErrorManager.clsErrorHandler.LogError(ex)
        End Try


    End Sub

    Private Function GetUserSession() As String
        Dim strUser As String = String.Empty
        Try

            ' The store is scoped to both the current user and the assembly, so each user sees
            ' only their own User.txt.
            Using isf As IsolatedStorageFile = IsolatedStorageFile.GetStore(IsolatedStorageScope.User _
                Or IsolatedStorageScope.Assembly, Nothing, Nothing)
            ' GetFileNames with the exact file name works as an existence check, and an empty
            ' array skips the read.
            Dim names As String() = isf.GetFileNames("User.txt")
            If names.Length > 0 Then

                Using isfs As New IsolatedStorageFileStream("User.txt", FileMode.Open, isf)
                Using sr As New StreamReader(isfs)
                strUser = sr.ReadLine()
                sr.Close()
                isfs.Dispose()
                isfs.Close()
                End Using
                End Using
            End If
            End Using
        Catch ex As Exception
        End Try

        ' Returns an empty string when the file is absent or when any error occurs, because the
        ' Catch block discards exceptions.
        Return (strUser)
    End Function


End Class
