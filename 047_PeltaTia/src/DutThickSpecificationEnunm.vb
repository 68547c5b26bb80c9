''' <summary>
''' Selects the GB50243 edition for duct wall thickness; underscores stand in for hyphens, which
''' identifiers can't hold.
''' </summary>
Public Enum DutThickSpecificationEnunm
    ''' <summary>
    ''' GB50243-2002
    ''' </summary>
    GB50243_2002

    ''' <summary>
    ''' GB50243-2016
    ''' </summary>
    GB50243_2016

End Enum
