''' <summary>
''' Explicit values; renumbering changes what stored integers map to.
''' </summary>
Public Enum ProjectType
    产品 = 0

    愿景 = 1

    dalletix = 2

    galvitor = 3

    ' The two custom project kinds that 052's property reading compares ValueMode texts with (by name); the first
    ' commit's enum lacks them.
    自定义户型 = 4

    自定义厂房 = 5
End Enum
