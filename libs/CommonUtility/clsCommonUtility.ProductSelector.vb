''' <summary>
''' Members of clsCommonUtility that only the product selector (005) uses: the refrigerant of a
''' catalogue row as the selector's refrigerant structure.
''' </summary>
Partial Public Class clsCommonUtility

#Region "Refrigerant"
    ''' <summary>
    ''' Refrigerant of a catalogue row (FC_Refrigerant, e.g. "404A") as the selector's refrigerant,
    ''' named in the "R-404A" form its search criteria use.
    ''' </summary>
    Public Shared Function GetRefrigerant(ByVal Refrigerant As String) As EngineeringLibrary.CommonUtility.StructRefrigerant
        Dim objRefrigerant As New EngineeringLibrary.CommonUtility.StructRefrigerant
        objRefrigerant.RefrigerantName = "R-" & Refrigerant
        Return objRefrigerant
    End Function
#End Region

End Class
