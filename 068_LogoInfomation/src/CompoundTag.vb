Imports Autodesk.Revit.DB

''' <summary>
''' 批量组合标注: the categories whose members are tagged together. After the window closes the caller reads
''' typeIdList, the category numbers ticked (none when cancelled). Written from its caller (TagBathCompoundClass),
''' which hands the list on to PublicClass.BathLogo as the other batch tag commands do.
''' </summary>
Public Class CompoundTag
    Inherits System.Windows.Forms.Form

    Public typeIdList As New List(Of Integer)
    Private ReadOnly _categories As New List(Of KeyValuePair(Of BuiltInCategory, String)) From {
        New KeyValuePair(Of BuiltInCategory, String)(BuiltInCategory.OST_StructuralColumns, "柱"),
        New KeyValuePair(Of BuiltInCategory, String)(BuiltInCategory.OST_StructuralFraming, "梁"),
        New KeyValuePair(Of BuiltInCategory, String)(BuiltInCategory.OST_Walls, "墙"),
        New KeyValuePair(Of BuiltInCategory, String)(BuiltInCategory.OST_Floors, "板"),
        New KeyValuePair(Of BuiltInCategory, String)(BuiltInCategory.OST_StructuralFoundation, "基础"),
        New KeyValuePair(Of BuiltInCategory, String)(BuiltInCategory.OST_GenericModel, "常规模型")}
    Public CheckedListBox1 As New System.Windows.Forms.CheckedListBox With {.Dock = System.Windows.Forms.DockStyle.Fill, .CheckOnClick = True}
    Private WithEvents BtnOk As New System.Windows.Forms.Button With {.Text = "确定", .DialogResult = System.Windows.Forms.DialogResult.OK}
    Private WithEvents BtnCancel As New System.Windows.Forms.Button With {.Text = "取消", .DialogResult = System.Windows.Forms.DialogResult.Cancel}

    Public Sub New()
        Text = "组合标注"
        Size = New System.Drawing.Size(260, 300)
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        For Each c In _categories
            CheckedListBox1.Items.Add(c.Value)
        Next
        Dim bottom As New System.Windows.Forms.FlowLayoutPanel With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 34, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft}
        bottom.Controls.Add(BtnCancel)
        bottom.Controls.Add(BtnOk)
        Controls.Add(CheckedListBox1)
        Controls.Add(bottom)
        AcceptButton = BtnOk
        CancelButton = BtnCancel
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        typeIdList = New List(Of Integer)
        For Each i As Integer In CheckedListBox1.CheckedIndices
            typeIdList.Add(CInt(_categories(i).Key))
        Next
    End Sub
End Class
