' Extension methods give DevExpress tree list nodes and controls Items, SubItems and Text calls
' for reaching children, columns and cell text, with Text turning a missing string into an empty
' one.
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList

Public Module TreeExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function Items(ByVal Item As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal i As Integer) As DevExpress.XtraTreeList.Nodes.TreeListNode
        Items = Item.Nodes(i)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Items(ByVal Item As DevExpress.XtraTreeList.Nodes.TreeListNode) As DevExpress.XtraTreeList.Nodes.TreeListNodes
        Items = Item.Nodes
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function SubItems(ByVal Item As DevExpress.XtraTreeList.Nodes.TreeListNode) As DevExpress.XtraTreeList.Columns.TreeListColumnCollection
        SubItems = Item.TreeList.Columns
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function SubItems(ByVal Item As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal i As Integer) As String
        SubItems = CStr(Item(CObj(i)))
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Items(ByVal Item As DevExpress.XtraTreeList.TreeList, ByVal i As Integer) As DevExpress.XtraTreeList.Nodes.TreeListNode
        Items = Item.Nodes(i)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Text(ByVal Item As String) As String
        If Item Is Nothing Then
            Text = ""
        Else
            Text = Item.ToString
        End If
    End Function
End Module
