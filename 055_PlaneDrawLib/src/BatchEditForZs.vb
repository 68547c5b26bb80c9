''' <summary>
''' Dialog that lets the user pick a line pattern name from a filterable dropdown, plus a pattern
''' color and a major, starting from the values in listo. The caller fills ListLineHatchName and
''' listo before showing it, and the OK button sets DialogResult only after JudgeStr accepts the
''' chosen name.
''' </summary>
Public Class BatchEditForZs
    Public doc As Autodesk.Revit.DB.Document
    Public isZs As Boolean '是专属图层批量修改，还是，建筑族、房间、轴网、标记等批量修改的标志
    Public ListLineHatchName As New List(Of String)
    Public ListFillPatch As New List(Of String)
    Public listo As New DefinitionClass
    Private Sub BatchEditForZs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Current values come from listo before the dropdown items are filled.
        linePatchName.EditValue = listo.LineHatchName
        PatchColor.EditValue = listo.PatchColor
        major.EditValue = listo.Major
        linePatchName.Properties.Items.Clear()
        For Each item In ListLineHatchName
            If item Is Nothing Then
                Continue For
            Else
                linePatchName.Properties.Items.Add(item)
            End If
        Next
        Dim l As New List(Of String) From {"建筑", "结构", "无"}
        For Each item In l
            major.Properties.Items.Add(item)
        Next
    End Sub
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        ' A rejected name keeps the dialog open.
        If Not ModifyExportSet.JudgeStr(CStr(linePatchName.EditValue)) Then Exit Sub
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Replace_Edit_Click(sender As Object, e As EventArgs) Handles Replace_Edit.Click
        ' Closes without setting DialogResult to OK.
        Me.Close()

    End Sub

    Private Sub lineHatchName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles linePatchName.TextChanged
        ' Each edit rebuilds the items from entries containing the typed text, case-sensitively,
        ' so "ab" keeps "xaby" and empty text keeps every entry.
        linePatchName.Properties.Items.Clear()
        Dim str As String = linePatchName.Text
        For Each item In ListLineHatchName
            If item Is Nothing Then
                Continue For
            Else
                If Not item.Contains(str) Then Continue For
                linePatchName.Properties.Items.Add(item)
            End If
        Next
        linePatchName.ShowPopup()
    End Sub


End Class
