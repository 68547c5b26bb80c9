' A dialog for choosing a line pattern name, a color and a fill pattern name for a batch edit,
' seeded from the DefinitionClass in listo and from two name lists the caller must fill before
' Load runs. Typing in either name box narrows its dropdown to matching names, and OK is set only
' when both names pass ModifyExportSet.JudgeStr.
Imports Autodesk.Revit.DB
Public Class BatchEdit
    Public doc As Document
    Public ListLineHatchName As New List(Of String)
    Public ListFillPatch As New List(Of String)
    Public listo As New DefinitionClass
    Private Sub BatchEdit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        linePatchName.EditValue = listo.LineHatchName
        PatchColor.EditValue = listo.PatchColor
        linePatchName.Properties.Items.Clear()
        For Each i In ListLineHatchName
            ' Nothing entries in the name lists are skipped rather than added as blank items.
            If i Is Nothing Then Continue For
            linePatchName.Properties.Items.Add(i)
        Next

        FillName.EditValue = listo.FillHatch
        FillName.Properties.Items.Clear()
        For Each i In ListFillPatch
            If i Is Nothing Then Continue For
            FillName.Properties.Items.Add(i)
        Next
    End Sub
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        ' If either name fails JudgeStr, the dialog stays open and DialogResult is left unset.
        If Not ModifyExportSet.JudgeStr(CStr(linePatchName.EditValue)) Then Exit Sub
        If Not ModifyExportSet.JudgeStr(CStr(FillName.EditValue)) Then Exit Sub
        Me.DialogResult = DialogResult.OK
    End Sub
    Private Sub Replace_Edit_Click(sender As Object, e As EventArgs) Handles Replace_Edit.Click
        ' Closing without setting DialogResult makes a modal caller see Cancel.
        Me.Close()
    End Sub
    Private Sub FillName_TextChanged(sender As Object, e As EventArgs) Handles FillName.TextChanged
        FillName.Properties.Items.Clear()
        Dim TextStr As String = FillName.Text
        For Each i In ListFillPatch
            If i Is Nothing Then Continue For
            ' Contains is a case-sensitive substring test, and empty text matches every name, so
            ' clearing the box restores the full list.
            If Not i.Contains(TextStr) Then Continue For
            FillName.Properties.Items.Add(i)
        Next
        ' The popup is reopened after each edit so the filtered items stay visible while typing.
        FillName.ShowPopup()
    End Sub
    Private Sub linePatchName_TextChanged(sender As Object, e As EventArgs) Handles linePatchName.TextChanged
        linePatchName.Properties.Items.Clear()
        Dim TextStr As String = linePatchName.Text
        For Each i In ListLineHatchName
            If i Is Nothing Then Continue For
            If Not i.Contains(TextStr) Then Continue For
            linePatchName.Properties.Items.Add(i)
        Next
        linePatchName.ShowPopup()
    End Sub
End Class
