''' <summary>
''' Members of clsCommonUtility that only the product selector (005) uses: the refrigerant of a
''' catalogue row as the selector's refrigerant structure.
''' </summary>
Partial Public Class clsCommonUtility

#Region "Refrigerant"
    ''' <summary>
    ''' Refrigerant of a catalogue row (FC_Refrigerant: "404A", "R404A" or "R-404A") as the
    ''' selector's refrigerant, named in the "R-404A" form its search criteria use.
    ''' </summary>
    Public Shared Function GetRefrigerant(ByVal Refrigerant As String) As EngineeringLibrary.CommonUtility.StructRefrigerant
        Dim objRefrigerant As New EngineeringLibrary.CommonUtility.StructRefrigerant
        Dim strName As String = If(Refrigerant, "").Trim().ToUpper()
        If strName.StartsWith("R-") Then
            objRefrigerant.RefrigerantName = strName
        ElseIf strName.StartsWith("R") AndAlso strName.Length > 1 AndAlso Char.IsDigit(strName(1)) Then
            objRefrigerant.RefrigerantName = "R-" & strName.Substring(1)
        ElseIf strName = "" Then
            objRefrigerant.RefrigerantName = ""
        Else
            objRefrigerant.RefrigerantName = "R-" & strName
        End If
        Return objRefrigerant
    End Function
#End Region

End Class
