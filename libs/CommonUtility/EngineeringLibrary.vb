''' <summary>
''' Types of the maker's engineering library that the product selector (005) imports as
''' EngineeringLibrary.CommonUtility.
''' </summary>
Namespace Global.EngineeringLibrary.CommonUtility

    ''' <summary>A refrigerant as the selector carries it: its name in the "R-404A" form.</summary>
    Public Structure StructRefrigerant
        Public RefrigerantName As String
    End Structure

    ''' <summary>Temperature range (application) of a compressor, as the selector's criteria name them.</summary>
    Public Enum EnumCompressorTempRange
        All
        Low
        Medium
        High
        Extended
    End Enum

End Namespace
