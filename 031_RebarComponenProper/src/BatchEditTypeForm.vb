''' <summary>
''' Dialog for choosing one type for a class name: Init fills the read-only class box and the type
''' list from categoryDic, choosing a selection handler keeps reType matching the list, and OK or
''' Cancel sets DialogResult and closes.
''' </summary>
Public Class BatchEditTypeForm
    Dim className As String = ""
    Dim selectTypes() As String = Nothing
    Public reType As String = ""

    Public Sub Init(ByVal className As String, ByVal IsExitYX As Boolean, ByVal categoryDic As Dictionary(Of String, Dictionary(Of String(), String)))
        Me.className = className
        Dim value As String = className
        ' Class names listed in FilterClassName share the YeXian entry of categoryDic.
        If PublicParaDefineCl.FilterClassName.Contains(value) Then
            value = PublicParaDefineCl.YeXian
        End If
        Select Case value
            Case PublicParaDefineCl.YeXian
                If IsExitYX Then
                    ' Each key is a string array, so the chosen key itself supplies the type list:
                    ' the second key when IsExitYX is set, else the first.
                    selectTypes = categoryDic(value).Keys(1)
                Else
                    selectTypes = categoryDic(value).Keys(0)
                End If
            Case Else
                ' Throws KeyNotFoundException when categoryDic has no entry for value.
                selectTypes = categoryDic(value).Keys().FirstOrDefault()
        End Select

        ClassNameBox.Text = className
        ClassNameBox.ReadOnly = True
        For Each item As String In selectTypes
            TypeBox.Items.Add(item)
        Next
        ' Preselects whatever reType holds when Init runs.
        TypeBox.SelectedItem = reType
    End Sub

    Private Sub BatchEditTypeForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub OkBtn_Click(sender As Object, e As EventArgs) Handles OkBtn.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub TypeBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TypeBox.SelectedIndexChanged
        ' reType keeps the last selection even when Cancel closes the dialog.
        reType = TypeBox.Text
    End Sub
End Class
