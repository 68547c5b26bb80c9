''' <summary>
''' Tree node item that also carries one free-form parameter string.
''' </summary>
Public Class ParamReplaceItem
    Inherits ComponentFunctionLib.TreeNodeItem

    Property ParamsStr As String
End Class
