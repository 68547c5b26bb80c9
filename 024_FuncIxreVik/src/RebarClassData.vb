' Holds one rebar's element id, classification label and number string.
Imports Autodesk.Revit.DB
''' <summary>
''' 钢筋信息类
''' </summary>
Public Class RebarClassData
    Public RebarNumber As String
    Public ClassName As String
    Public RebarId As ElementId = Nothing
End Class
