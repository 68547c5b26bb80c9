' Dialog that collects batch-change settings for either walls or doors/windows, chosen by the
' PreviewChangeType given to Init before the form loads. Load fills the two combo boxes and the
' numeric text box with defaults for that mode. Picking a door or window category in the first box
' rebuilds the type list in the second box from the model. OK and Cancel only set DialogResult, so
' the caller reads the controls after the dialog returns.
Imports Autodesk.Revit.DB
Imports RebarChange

Public Class BatchModifideFrm
    ''' <summary>
    ''' Only Load reads this, so Init must run before the form is shown for the right mode to be
    ''' built.
    ''' </summary>
    Private type As PreviewChangeType

    Public Sub Init(ByVal type As PreviewChangeType)
        Me.type = type
    End Sub

    Private Sub BatchModifideFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any other enum value leaves both combo boxes empty and labels unchanged.
        Select Case (type)
            Case PreviewChangeType.wallChange
                Label1.Text = "墙类型："
                ComboBoxEdit1.Properties.Items.Add("不修改")
                ComboBoxEdit1.Properties.Items.Add("建筑墙")
                ComboBoxEdit1.Properties.Items.Add("结构墙")
                ComboBoxEdit1.Text = "建筑墙"

                ComboBoxEdit2.Properties.Items.Add("不修改")
                ' Wall type names are the dictionary keys; only the names reach the combo box.
                Dim wallTypedic As Dictionary(Of String, Element) = RevitCPUClass.GetWallType()
                For Each a As String In wallTypedic.Keys
                    ComboBoxEdit2.Properties.Items.Add(a)
                Next
                ' First needs at least one wall type; an empty dictionary makes it throw instead
                ' of leaving the box blank as the door/window handler does.
                ComboBoxEdit2.Text = wallTypedic.Keys.First
                TextBox1.Text = "50"
            Case PreviewChangeType.DoorOrWinDow
                Label1.Text = "类别"
                ' Only this mode renames Label3; wall mode keeps its designer text.
                Label3.Text = "门窗洞底高（mm）"

                ComboBoxEdit1.Properties.Items.Add("不修改")
                ComboBoxEdit1.Properties.Items.Add("门")
                ComboBoxEdit1.Properties.Items.Add("窗")
                ComboBoxEdit1.Text = "门"
                TextBox1.Text = "50"
        End Select
    End Sub

    Private Sub btn_cel_Click(sender As Object, e As EventArgs) Handles btn_cel.Click
        ' On a dialog opened with ShowDialog, setting DialogResult closes it and returns this
        ' value to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btn_ok_Click(sender As Object, e As EventArgs) Handles btn_ok.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ComboBoxEdit1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxEdit1.SelectedIndexChanged
        ' Created anew on each change, so only the types GetMCDTypeData adds for the chosen
        ' category are listed.
        Dim famToDic As New Dictionary(Of String, Element)
        If ComboBoxEdit1.Text = "门" Then
            ' Clearing first stops door and window types from piling up when the category is
            ' switched, and "不修改" is re-added so it stays first.
            ComboBoxEdit2.Properties.Items.Clear()
            ComboBoxEdit2.Properties.Items.Add("不修改")
            RevitCPUClass.GetMCDTypeData(famToDic, BuiltInCategory.OST_Doors)
            For Each a As String In famToDic.Keys
                ComboBoxEdit2.Properties.Items.Add(a)
            Next
            ' The type box is left blank when the category has no family types; choosing "不修改" leaves the
            ' current list untouched.
            ComboBoxEdit2.Text = famToDic.Keys.FirstOrDefault
        ElseIf ComboBoxEdit1.Text = "窗" Then
            ComboBoxEdit2.Properties.Items.Clear()
            ComboBoxEdit2.Properties.Items.Add("不修改")
            RevitCPUClass.GetMCDTypeData(famToDic, BuiltInCategory.OST_Windows)
            For Each a As String In famToDic.Keys
                ComboBoxEdit2.Properties.Items.Add(a)
            Next
            ComboBoxEdit2.Text = famToDic.Keys.FirstOrDefault
        End If
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Filters each keystroke through the shared input helper in number-only mode.
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.MustNumber)
    End Sub

    Private Sub TextBox1_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave
        ' Runs the number check again once focus leaves, with 999 as its limit argument.
        InputTextDecideClass.NumberMatch(TextBox1.Text, 999, True, False)
    End Sub
End Class
