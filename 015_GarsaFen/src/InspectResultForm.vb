' Shows, for each inspection item, the elements a check flagged, and lets the user choose how each
' one is handled. Init must run first: it stores the active document, builds an empty handling
' collection per item name, and wraps a ConvertEventHandler (which keeps a reference back to the
' form) in an ExternalEvent. Selecting a tree node refills the grid from the id list stored under
' that item's name. Grid actions never change the model here; they set ids and an EnumResultEvent
' value on the handler and call Raise, so Revit runs the handler later in a valid API context.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class InspectResultForm

    Dim doc As Document
    Dim m_rtDataCol As Collection
    Dim m_CLFS As Collection 'key:检查项名称，item：检查项对应的构件处理方式（collection，key：ID，item：处理方式）
    Dim m_Handler As ConvertEventHandler
    Dim m_ExEvent As ExternalEvent
    ''' <summary>
    ''' The combo box editing control that currently has the SelectedIndexChanged handler attached,
    ''' so it can be detached when editing moves on.
    ''' </summary>
    Private m_OldComboBox As System.Windows.Forms.ComboBox

    Public Sub Init(ByVal commandData As ExternalCommandData, ByVal m_InspectItems As List(Of String), ByVal rtDataCol As Collection)
        doc = commandData.Application.ActiveUIDocument.Document
        m_rtDataCol = rtDataCol
        m_CLFS = New Collection

        m_Handler = New ConvertEventHandler
        m_ExEvent = ExternalEvent.Create(m_Handler)
        m_Handler.m_Form = Me
        m_Handler.m_uidoc = commandData.Application.ActiveUIDocument
        For Each Item As String In m_InspectItems
            TreeView1.Nodes.Add(Item)
            Dim CLCol As New Collection
            m_CLFS.Add(CLCol, Item)
        Next

        ' Setting SelectedNode fires AfterSelect, which fills the grid. This needs at least one
        ' item, and m_rtDataCol must hold a key for every item name, or the Collection lookup
        ' throws.
        TreeView1.SelectedNode = TreeView1.Nodes.Item(0)

        AddHandler ElemGrid.EditingControlShowing, AddressOf EditingControlShow

    End Sub
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        For Each tree_node As TreeNode In TreeView1.Nodes
            tree_node.BackColor = System.Drawing.Color.White
        Next
        e.Node.BackColor = System.Drawing.Color.Gray
        UpdateGrid(CType(m_rtDataCol(e.Node.Text), List(Of ElementId)), CType(m_CLFS(e.Node.Text), Collection))
    End Sub
    Private Sub UpdateGrid(ByVal ElemIds As List(Of ElementId), ByVal CLFS As Collection)

        ' Elements missing from the document are skipped, so they get no row.
        ElemGrid.Rows.Clear()
        For i As Integer = 0 To ElemIds.Count - 1
            Dim id As ElementId = ElemIds(i)
            Dim elem As Element = doc.GetElement(id)
            If elem Is Nothing Then Continue For
            ElemGrid.Rows.Add()
            ' The integer id shown here is what the button handlers turn back into an ElementId.
            ElemGrid.Rows(ElemGrid.Rows.Count - 1).Cells(0).Value = elem.Id.IntegerValue
            ElemGrid.Rows(ElemGrid.Rows.Count - 1).Cells(1).Value = RevitLibIxreVik.RevitDBOClass.GetProperValue(elem, doc, "构件类型")
            ElemGrid.Rows(ElemGrid.Rows.Count - 1).Cells(2).Value = elem.Name
            ElemGrid.Rows(ElemGrid.Rows.Count - 1).Cells(3).Value = "异常"
            Dim clfsValue As String = "不处理"
            ' Collection.Add throws on a duplicate key, hence the Contains check. For example, id
            ' 1234 seen for the first time stores "不处理" under key "1234"; when the node is
            ' revisited, the stored value is read back instead.
            If CLFS.Contains(id.ToString) = False Then
                CLFS.Add("不处理", id.ToString)
            Else
                clfsValue = CStr(CLFS(id.ToString))
            End If
            ElemGrid.Rows(ElemGrid.Rows.Count - 1).Cells(4).Value = clfsValue

        Next

    End Sub
    Private Sub BtOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtOk.Click
        Dim listRow2Del As New List(Of DataGridViewRow)
        ' Rows are gathered first and removed after the loop, because removing rows while
        ' enumerating ElemGrid.Rows would break the enumeration.
        For Each row As DataGridViewRow In ElemGrid.Rows
            If CStr(row.Cells(4).Value) = "删除" Then
                Dim id As Integer = CInt(row.Cells(0).Value)
                ' m_DeleteIds keeps accumulating across calls; the form never clears it.
                m_Handler.m_DeleteIds.Add(New Autodesk.Revit.DB.ElementId(id))
                listRow2Del.Add(row)
            End If
        Next
        For Each row2del As DataGridViewRow In listRow2Del
            ElemGrid.Rows.Remove(row2del)
        Next
        m_Handler.m_Event = EnumResultEvent.Delete
        m_ExEvent.Raise()
    End Sub
    Private Sub BtClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtClose.Click
        Dim listRow2Del As New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In ElemGrid.Rows
            If CStr(row.Cells(4).Value) = "删除" Then
                Dim id As Integer = CInt(row.Cells(0).Value)
                m_Handler.m_DeleteIds.Add(New Autodesk.Revit.DB.ElementId(id))
                listRow2Del.Add(row)
            End If
        Next

        m_Handler.m_Event = EnumResultEvent.Delete
        m_ExEvent.Raise()
        Me.Close()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub
    Private Sub ElemGrid_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ElemGrid.CellMouseDoubleClick

        ' A double-click on the column header gives RowIndex -1.
        If e.RowIndex < 0 Then Exit Sub
        Dim id As Integer = CInt(ElemGrid.Rows(e.RowIndex).Cells(0).Value)
        m_Handler.m_SelectId = New ElementId(id)
        m_Handler.m_Event = EnumResultEvent.Find
        m_ExEvent.Raise()

    End Sub
    Private Sub InspectResultForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Raises the event again with whatever m_Event and ids the handler currently holds.
        m_ExEvent.Raise()

    End Sub
    Private Sub EditingControlShow(ByVal sender As Object, ByVal args As DataGridViewEditingControlShowingEventArgs)
        ' DataGridView reuses one combo box editing control, so the handler is detached before
        ' being attached again, which stops it from subscribing more than once. The new delegate
        ' still matches the old one because both have the same target and method.
        If m_OldComboBox IsNot Nothing Then
            RemoveHandler m_OldComboBox.SelectedIndexChanged, New EventHandler(AddressOf SelectedIndexChanged)
        End If
        m_OldComboBox = TryCast(args.Control, System.Windows.Forms.ComboBox)
        If m_OldComboBox IsNot Nothing Then
            AddHandler m_OldComboBox.SelectedIndexChanged, New EventHandler(AddressOf SelectedIndexChanged)
        End If
    End Sub

    Private Sub SelectedIndexChanged(ByVal sender As Object, ByVal args As EventArgs)
        Dim targetID As ElementId = Nothing

    End Sub
End Class
