' Written for the build from its callers (AddView and BatchNewFrm: ApplyToView.SetTreeList(tree, 1 or 2, the sheets being
' edited, the views the sheet held before); the form's own SetTreeList(tree) takes one argument): the view tree of the
' sheet windows.
Imports Autodesk.Revit.DB
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports FuncIxreVik

Partial Public Class ApplyToView
    ''' <summary>
    ''' Fills the tree as SetTreeList(Sheeted) does. With mode 2 (AddView's check box: only the views not yet placed)
    ''' the views that stand on a sheet of the model or on a sheet of listSheetP are left out, all but those in
    ''' beforeStr (the views the sheet in hand held already). Any other mode lists every view.
    ''' </summary>
    Public Shared Sub SetTreeList(Sheeted As TreeList, mode As Integer, listSheetP As List(Of CreateSheet.SheetProperty), beforeStr As List(Of ElementId))
        SetTreeList(Sheeted)
        If mode <> 2 Then Return
        Dim placed As New HashSet(Of ElementId)
        For Each sheet As ViewSheet In New FilteredElementCollector(PubModule.doc).OfClass(GetType(ViewSheet)).ToElements
            placed.UnionWith(sheet.GetAllPlacedViews)
        Next
        If listSheetP IsNot Nothing Then placed.UnionWith(GetAddViewName(listSheetP, Nothing))
        If beforeStr IsNot Nothing Then placed.ExceptWith(beforeStr)
        For Each category As TreeListNode In Sheeted.Nodes.Cast(Of TreeListNode)().SelectMany(Function(r) r.Nodes.Cast(Of TreeListNode)()).ToList()
            For Each viewNode As TreeListNode In category.Nodes.Cast(Of TreeListNode)().ToList()
                If TypeOf viewNode.Tag Is ElementId AndAlso placed.Contains(CType(viewNode.Tag, ElementId)) Then
                    Sheeted.DeleteNode(viewNode)
                End If
            Next
        Next
    End Sub
End Class
