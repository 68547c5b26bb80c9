' Written for the build from its caller (FloorTilesDeleteClass: New FloorTIleDel, datasource, ShowDialog, DialogResult):
' the window that lists the tile types of the picked region, each with its count, for the user to tick those to delete.
Imports System.Windows.Forms

Public Class FloorTIleDel
    Inherits Form

    ''' <summary>the rows; the user's ticks are written back into them</summary>
    Public datasource As List(Of DeleTileClass)
    Private WithEvents TileGrid As New DataGridView
    Private WithEvents BtnOk As New Button
    Private WithEvents BtnCancel As New Button

    Public Sub New()
        Text = "地砖删除"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Drawing.Size(320, 240)
        TileGrid.Name = "TileGrid"
        TileGrid.SetBounds(12, 12, 296, 181)
        TileGrid.AllowUserToAddRows = False
        TileGrid.AllowUserToDeleteRows = False
        TileGrid.RowHeadersVisible = False
        TileGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        BtnOk.Name = "BtnOk"
        BtnOk.Text = "确定"
        BtnOk.SetBounds(152, 203, 75, 25)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Text = "取消"
        BtnCancel.SetBounds(233, 203, 75, 25)
        Controls.AddRange(New Control() {TileGrid, BtnOk, BtnCancel})
        AcceptButton = BtnOk
        CancelButton = BtnCancel
    End Sub

    Private Sub FloorTIleDel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TileGrid.DataSource = New System.ComponentModel.BindingList(Of DeleTileClass)(datasource)
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        TileGrid.EndEdit()
        DialogResult = DialogResult.OK
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub
End Class
