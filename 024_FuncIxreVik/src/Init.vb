' Stores the given path and Revit document in SysPath and doc, which PiPeiClass reads through doc.
Imports Autodesk.Revit.DB

''' <summary>
''' 初始化项目所需个属性信息
''' </summary>
Public Class Init
    Public Sub Init(ByVal Path As String, ByVal docu As Document)
        SysPath = Path
        doc = docu
    End Sub

    Public Sub InitProperData(ByVal IsSingle As Boolean)
    End Sub
    Public Sub ClearProperData()
    End Sub

End Class
