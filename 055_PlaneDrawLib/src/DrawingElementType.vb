' Lists structural element kinds, each prefixed by its drawing type.
Imports Autodesk.Revit.Attributes

''' <summary>
''' Values number from zero in declaration order, ignoring blank lines.
''' </summary>
Public Enum DrawingElementType
    柱墙图框架柱
    柱墙图墙柱
    柱墙图砼墙

    梁板图框架柱
    梁板图墙柱
    梁板图砼墙

    梁板图框架梁
    梁板图次梁
    梁板图连梁
    梁板图独立梁

End Enum
