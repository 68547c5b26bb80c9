Imports Autodesk.Revit.DB

''' <summary>
''' Position, angle and bounding box of a text label. TopLeftPt with Width and Height gives the box.
''' Defaults are zero and an empty string.
''' </summary>
Public Class TextData
    ''' <summary>
    ''' 文字定位点
    ''' </summary>
    Public Point As XYZ = XYZ.Zero
    ''' <summary>
    ''' 文字的角度
    ''' </summary>
    Public Angle As Double = 0
    ''' <summary>
    ''' 文字标注的文本
    ''' </summary>
    Public Text As String = ""
    ''' <summary>
    ''' 文字标注的边界点
    ''' </summary>
    Public TopLeftPt As XYZ = XYZ.Zero
    ''' <summary>
    ''' 文字标注的边界宽度
    ''' </summary>
    Public Width As Double = 0
    ''' <summary>
    ''' 文字标注的边界高度
    ''' </summary>
    Public Height As Double = 0
    ''' <summary>
    ''' 原CAD文字
    ''' </summary>
    Public CADText As CADImport.CADText
End Class
