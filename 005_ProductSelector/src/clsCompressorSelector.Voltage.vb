' Works out compressor voltage labels and modulation type from model codes for the partial
' clsCompressorSelector class. GetUseVoltCode reads the last character of the model and builds a
' label from the model's last three characters plus a voltage-phase-frequency string, handing
' unknown codes to an external performance library. ConvertVoltageRange shortens a voltage
' description to a compact range label. GetModulationType matches the model against prefix
' patterns and then lets the unloader count decide for models starting with 3, 4, 6 or 8. The
' methods share no state.
#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

#Region " Imports "

Imports System
Imports DataAccessLayer
Imports CommonUtility
Imports ProductSelector.Melremex.ApplicationException
Imports ProductSelector.Melremex.Utility
Imports ProjectInfo.BAL

#End Region

Partial Public Class clsCompressorSelector

#Region "Private Method"
    ''' <summary>
    ''' The result is a String returned as Object. For example, a model ending "K" at 60 Hz gives
    ''' its last three characters followed by "    460-3-60". Phase and product type are used only
    ''' in the fallback branch.
    ''' </summary>
    Private Function GetUseVoltCode(ByVal mstrModel As String, ByVal mintFrequency As Integer, ByVal mintPhase As Integer, ByVal mstrProdType As String) As Object
        Dim mstrVoltCode As String = ""
        If (Right(Right(mstrModel, 3), 1) = "K" Or Right(Right(mstrModel, 3), 1) = "N") Then
            If mintFrequency = 60 Then
                mstrVoltCode = Right(mstrModel, 3) & "    460-3-60"
            Else
                mstrVoltCode = Right(mstrModel, 3) & "    400-3-50"
            End If
        ElseIf Right(Right(mstrModel, 3), 1) = "8" Then
            If mintFrequency = 60 Then
                mstrVoltCode = Right(mstrModel, 3) & "    380-3-60"
            Else
                mstrVoltCode = Right(mstrModel, 3) & "    200-3-50"
            End If
        ElseIf Right(Right(mstrModel, 3), 1) = "L" Then
            mstrVoltCode = Right(mstrModel, 3) & "    380/420-3-50"
        Else
            ' Only this branch cuts the label to 20 characters.
            mstrVoltCode = Left(Right(mstrModel, 3) & "    " & clsCommonUtility.objPerfDll.DetermineVoltageValue(Right(mstrModel, 3), CStr(mintFrequency), CStr(mintPhase), mstrProdType), 20)
        End If
        Return mstrVoltCode
    End Function

#End Region

#Region "Public Method"

    Public Function ConvertVoltageRange(ByVal strVoltageRange As String) As String
        Try
            ' This test must come before the split, because splitting on "-" would turn
            ' "200/220-380" into "200/220" and return "200-220".
            If strVoltageRange.IndexOf("200/220-380") >= 0 Or strVoltageRange.IndexOf("200/220/380") >= 0 Then Return "200-220/380"
            ' Keeps the text before the first hyphen, so "208/230-1-60" becomes "208/230".
            strVoltageRange = strVoltageRange.Split(Convert.ToChar("-"))(0)
            If strVoltageRange.IndexOf("200/220") >= 0 Then Return "200-220"
            If strVoltageRange.IndexOf("200/230") >= 0 Then Return "200-230"
            If strVoltageRange.IndexOf("200/240") >= 0 Then Return "200-240"
            If strVoltageRange.IndexOf("200/346") >= 0 Then Return "200/346"
            If strVoltageRange.IndexOf("200/380/400") >= 0 Then Return "200/380-400"
            If strVoltageRange.IndexOf("200/400") >= 0 Then Return "200/400"
            ' The longer pattern is tested first because "208/230" also occurs inside
            ' "208/230/460".
            If strVoltageRange.IndexOf("208/230/460") >= 0 Then Return "208-230/460"
            If strVoltageRange.IndexOf("208/230") >= 0 Then Return "208-230"
            If strVoltageRange.IndexOf("210/240/380") >= 0 Then Return "210-240/380"
            If strVoltageRange.IndexOf("220/240") >= 0 Then Return "220-240"
            If strVoltageRange.IndexOf("230/460") >= 0 Then Return "230/460"
            If strVoltageRange.IndexOf("380/420") >= 0 Then Return "380-420"
            ' Text containing "Error" becomes empty. Any other unmatched text is returned as its
            ' part before the hyphen.
            If strVoltageRange.IndexOf("Error") >= 0 Then
                Return ""
            End If
            Return strVoltageRange

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function GetModulationType(ByVal pModel As String, ByVal pUnloader As Integer) As String
        Dim objModel() As String
        Dim strModel As String
        Dim mstrMdlType As String = String.Empty
        Try
            objModel = New String() {"Z_D%", "Z_DT%", "Z_DU%", "Z_U%", "Z_T%", "ZZ%", "3DE%", "3DJ%", "3DG%", "3DR%", "3DT%", "3DH%", "3DD%", "4DN%", _
            "4DW%", "6DS%", "6DM%", "9RT%", "4DC%", "4DP%", "4DY%", "6DE%", "6DF%", "9RP%", "3DJ%", "3DR%", "4DS%", "4DR%", "4DR%", "6DC%", _
                "6DD%", "6DK%", "6DW%", "8D%", "6DP%", "3DK%", "4DM%", "4DK%", "SCH%", "4DE%", "4DD%", "4DF%", "6DN%", "6DY%", "SCA%", "3__D%", "Z_S%", "CT%"}
            For Each strModel In objModel
                ' For "3__D%", only the first and fourth characters are compared, so any model
                ' shaped like "3xxD" matches. A model shorter than four characters throws here.
                ' The empty Catch swallows it, and the method returns an empty string.
                If strModel.Contains("__") Then
                    If pModel.Substring(0, 1) = strModel.Substring(0, 1) And pModel.Substring(3, 1) = strModel.Substring(3, 1) Then
                        mstrMdlType = "Modulated"
                        Exit For
                    End If
                ElseIf strModel.Contains("_") Then
                    ' Single-underscore patterns compare only the first and third characters. For
                    ' example, "Z_T%" matches any model shaped like "ZxT".
                    If (pModel.Substring(0, 1) = strModel.Substring(0, 1) And pModel.Substring(2, 1) = strModel.Substring(2, 1)) Then
                        mstrMdlType = "Modulated"
                        Exit For
                    End If
                ElseIf strModel.EndsWith("%") Then
                    If pModel.StartsWith(strModel.Replace("%", "")) Then
                        mstrMdlType = "Modulated"
                        Exit For
                    End If
                End If
            Next strModel

            ' This runs after the pattern loop and overrides it. A "3DE" model with unloader 0
            ' ends as "Non Modulated" even though it matched a pattern.
            Select Case Left(pModel, 1)
                Case "3", "4", "6", "8"
                    If pUnloader = 1 Or pUnloader = 2 Then
                        mstrMdlType = "Modulated"
                    Else
                        mstrMdlType = "Non Modulated"
                    End If
            End Select
            ' Models that no pattern and no leading digit case caught default to "Non Modulated".
            If (String.IsNullOrEmpty(mstrMdlType)) Then
                mstrMdlType = "Non Modulated"
            End If
        Catch ex As Exception
        End Try
        Return mstrMdlType
    End Function
#End Region

End Class
