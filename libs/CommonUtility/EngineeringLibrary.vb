''' <summary>
''' Types of the maker's engineering library that the product selector (005) imports as
''' EngineeringLibrary.CommonUtility.
''' </summary>
Namespace Global.EngineeringLibrary.CommonUtility

    ''' <summary>A refrigerant as the selector carries it: its name in the "R-404A" form.</summary>
    Public Structure StructRefrigerant
        Public RefrigerantName As String
    End Structure

    ''' <summary>
    ''' Temperature range (application) of a compressor. The selector names only the type (it copies the
    ''' value from one result row to the next), so only its default member is declared.
    ''' </summary>
    Public Enum EnumCompressorTempRange
        All
    End Enum

End Namespace
