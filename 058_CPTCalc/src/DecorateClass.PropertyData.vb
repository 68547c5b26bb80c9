' Adds to DecorateClass a value-type record holding a GraphicsBlock, two Double values and a Revit
' Element.
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports BaseControlLib.Frameworks.Civil
Imports CadLib
Imports CadLib.Jigs
Imports CommonLib.Common
Imports ComponentLib
Imports CPTCalc.Model
Imports CptLib.Extensions
Imports CptLib.Models
Imports CptLib.Common
Imports Func
Imports GraphicsMathLib
Imports LockClass
Imports Autodesk.Revit.UI.Selection
Imports CptLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    Partial Private Class decSubAreaInfo
    End Class

    ''' <summary>
    ''' Assignment copies the structure, yet the copy still refers to the same Revit Element.
    ''' </summary>
    Public Structure PropertyData
        Public lineObj As GraphicsBlock
        Public upheight As Double
        Public downheight As Double
        Public elem As Element
    End Structure

End Class
