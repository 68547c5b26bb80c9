' Holds the name of a parameter and the Revit parameter group to assign to it.
Imports Autodesk.Revit.DB

Public Class ParameterGroupModel

    Public Property ParameterName As String

    ''' <summary>
    ''' 要改成的参数组
    ''' </summary>
    Public Property ParameterGroup As BuiltInParameterGroup

End Class
