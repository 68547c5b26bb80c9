''' <summary>
''' Explicit values; renumbering changes what stored integers map to.
''' </summary>
Public Enum ProjectType
    产品 = 0

    愿景 = 1

    dalletix = 2

    galvitor = 3
End Enum
