' Shows a Revit preview of a given view next to a DevExpress vertical grid that holds two fixed
' "位置" categories. The constructor stores the document and view, and the load handler later reads
' the view to build the preview. Each tab change moves one shared picture list onto the selected
' tab and removes its first two items once. Closing the form sends a lambda to
' ExterEventHandler.Raise that opens and commits a transaction on the stored document.
Imports Autodesk
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik
Imports RevitDevHelper
Public Class LayoutElemSupportForm_old
    Private doc As Document
    Private targetView As Autodesk.Revit.DB.View
    Private picturesTrimmed As Boolean
    Public Sub New(doc As Document, preview As Autodesk.Revit.DB.View)

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.doc = doc
        targetView = preview
    End Sub

    Private Sub LayoutElemSupportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The preview uses RevitData.Revit.Doc rather than the doc field, so targetView's id must
        ' name a view in that document.
        Dim control As New Autodesk.Revit.UI.PreviewControl(RevitData.Revit.Doc, targetView.Id)
        ElementHost1.Child = control
        Dim mm As New Dictionary(Of String, String)
        mm.Add("aa", "123")
        mm.Add("bb", "456")
        Dim dt As New System.Data.DataTable
        dt.Columns.Add(New System.Data.DataColumn("c1", GetType(Integer)) With {.Caption = "你的"})
        dt.Columns.Add(New System.Data.DataColumn("c2", GetType(String)) With {.Caption = "h看"})
        Dim nr = dt.NewRow
        nr("c1") = 5
        nr("c2") = "gkkajkg等看"
        dt.Rows.Add(nr)
        ' The two categories share a caption, and both editor rows share the name "py" and the
        ' field "kk". The second row differs only by its explicit text-edit repository item.
        Dim cat As New DevExpress.XtraVerticalGrid.Rows.CategoryRow("位置")
        Dim row As New DevExpress.XtraVerticalGrid.Rows.EditorRow("py")
        row.Properties.Caption = "偏移"
        row.Properties.FieldName = "kk"
        row.Properties.Value = 10
        cat.ChildRows.Add(row)
        Dim cat1 As New DevExpress.XtraVerticalGrid.Rows.CategoryRow("位置")
        Dim row1 As New DevExpress.XtraVerticalGrid.Rows.EditorRow("py")
        row1.Properties.Caption = "偏移"
        row1.Properties.FieldName = "kk"
        row1.Properties.RowEdit = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
        row1.Properties.Value = 10
        cat1.ChildRows.Add(row1)
        VGridControl1.Rows.AddRange(New List(Of DevExpress.XtraVerticalGrid.Rows.BaseRow) From {cat, cat1}.ToArray)
    End Sub
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' A control has only one parent, so this moves the single list view into the selected page
        ' rather than copying it.
        ListViewPictures.Parent = TabControl1.TabPages(TabControl1.SelectedIndex)
        ' The first two items are removed once, the higher index first so the lower one does not shift.
        If Not picturesTrimmed AndAlso ListViewPictures.Items.Count >= 2 Then
            ' If the list holds fewer than two items, the flag stays False and trimming is tried
            ' again on the next tab change.
            picturesTrimmed = True
            ListViewPictures.Items.RemoveAt(1)
            ListViewPictures.Items.RemoveAt(0)
        End If
    End Sub
    Private Sub LayoutElemSupportForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Revit does not allow a transaction from a modeless form's event, so the work is handed
        ' to ExterEventHandler.Raise as a lambda.
        ExterEventHandler.Raise(Function(uiapp)
                                    Using trans As New Transaction(doc)
                                        trans.Start("remove preview")
                                        trans.Commit()
                                    End Using
                                End Function)
    End Sub

    Private Sub ListViewPictures_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListViewPictures.MouseDoubleClick
        Dim item = Me.ListViewPictures.FocusedItem
    End Sub

    Private Sub VGridControl1_ValidatingEditor(sender As Object, e As DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs) Handles VGridControl1.ValidatingEditor

    End Sub
End Class
