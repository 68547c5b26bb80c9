''' <summary>
''' Modal dialog with two linked combo boxes: the first picks one of two start-point kinds, and its
''' SelectedIndexChanged handler refills the second with the options that belong to that kind. On OK
''' the two current texts are copied into SelectText and SelectValue and the dialog returns OK, so
''' callers read those properties after it closes.
''' </summary>
Public Class UpdateConnectFrm

#Region "属性"
    ''' <summary>
    ''' Stays empty unless OK is clicked; then holds the option combo's text, such as 终点偏移.
    ''' </summary>
    Public Property SelectText As String = String.Empty
    Public Property SelectValue As String = String.Empty
#End Region

    Private Sub UpdateConnectFrm1_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.cmbEditName.Properties.Items.Add("表面起点")
        Me.cmbEditName.Properties.Items.Add("中心起点")
        Me.cmbEditName.SelectedIndex = 0

        ' Cleared first because assigning SelectedIndex above may already have run the change
        ' handler and filled this list; without it the items could appear twice.
        Me.cmbEditUpdate.Properties.Items.Clear()
        Me.cmbEditUpdate.Properties.Items.Add("表面终点")
        Me.cmbEditUpdate.Properties.Items.Add("中心终点")

        Me.cmbEditUpdate.Properties.Items.Add("排水管平面长度")
        Me.cmbEditUpdate.Properties.Items.Add("排水管平面偏移")
        Me.cmbEditUpdate.Properties.Items.Add("排水管偏移")

        Me.cmbEditUpdate.Properties.Items.Add("起点偏移")
        Me.cmbEditUpdate.Properties.Items.Add("终点偏移")

        Me.cmbEditUpdate.SelectedIndex = 0
    End Sub

    Private Sub sbtnOk_Click(sender As Object, e As EventArgs) Handles sbtnOk.Click
        ' The names cross over: SelectText takes the option combo and SelectValue takes the
        ' start-point combo.
        Me.SelectText = Me.cmbEditUpdate.Text
        Me.SelectValue = Me.cmbEditName.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmbEditName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbEditName.SelectedIndexChanged
        ' Branches on the displayed text, so these strings must match the ones added in Load
        ' exactly; any other text leaves the option list as it was.
        If Me.cmbEditName.Text = "表面起点" Then
            Me.cmbEditUpdate.Properties.Items.Clear()
            Me.cmbEditUpdate.Properties.Items.Add("表面终点")
            Me.cmbEditUpdate.Properties.Items.Add("中心终点")

            Me.cmbEditUpdate.Properties.Items.Add("排水管平面长度")
            Me.cmbEditUpdate.Properties.Items.Add("排水管平面偏移")
            Me.cmbEditUpdate.Properties.Items.Add("排水管偏移")

            Me.cmbEditUpdate.Properties.Items.Add("起点偏移")
            Me.cmbEditUpdate.Properties.Items.Add("终点偏移")

            Me.cmbEditUpdate.SelectedIndex = 0
        ElseIf Me.cmbEditName.Text = "中心起点" Then
            Me.cmbEditUpdate.Properties.Items.Clear()
            Me.cmbEditUpdate.Properties.Items.Add("切换至DA")
            Me.cmbEditUpdate.Properties.Items.Add("切换至DA-FLEX-CU")
            Me.cmbEditUpdate.Properties.Items.Add("切换至DE")
            Me.cmbEditUpdate.Properties.Items.Add("切换至DE-FLEX-CU")
            Me.cmbEditUpdate.Properties.Items.Add("切换至DN")
            Me.cmbEditUpdate.Properties.Items.Add("切换至DN-FLEX-CU")
            Me.cmbEditUpdate.Properties.Items.Add("切换至SC")
            Me.cmbEditUpdate.Properties.Items.Add("切换至PC")
            Me.cmbEditUpdate.Properties.Items.Add("切换至RC")
            Me.cmbEditUpdate.SelectedIndex = 0
        End If
    End Sub
End Class
