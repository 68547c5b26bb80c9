' Fills a two-option combo box when the form loads and copies the chosen option into
' BoardStyleClass.CreateStyle as 1 or 2.
Imports DorneLin.Common.BaseFrm

Public Class AutoGenBoardForm
    Private Sub AutoGenBoardForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        LoadComboBase()
    End Sub

    Private Sub ComboComType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboComType.SelectedIndexChanged
        ' Only index 0, beams and concrete walls, gives 1; any other index gives 2.
        If Me.ComboComType.SelectedIndex = 0 Then
            BoardStyleClass.CreateStyle = 1
        Else
            BoardStyleClass.CreateStyle = 2
        End If
    End Sub
    Private Sub LoadComboBase()
        Me.ComboComType.Items.Clear()
        Me.ComboComType.Items.Add("按梁和砼墙生成(内按中、外按边)")
        Me.ComboComType.Items.Add("按梁生成(内按中、外按边)")
        ' Selecting index 0 here raises SelectedIndexChanged, so CreateStyle becomes 1 as soon as
        ' the form loads.
        Me.ComboComType.SelectedIndex = 0
    End Sub
End Class
