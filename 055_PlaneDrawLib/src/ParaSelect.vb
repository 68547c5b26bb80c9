' Dialog that lists an element's string parameters, except 类型标记, and lets the user pick one.
' ElePara must be set before load, and TabName with its matching name object before OK. Load
' checks the item equal to selectedStyle. ItemCheck keeps at most one item checked. OK stores the
' choice in GetName, copies familyName, clears whetherAll when CheckBox1 is unchecked and returns
' DialogResult.OK. The cancel button only closes.
Imports Autodesk.Revit.DB

Public Class ParaSelect
    Public ElePara As Element
    Public modify As String = ""
    Public GetName As String = ""
    Public TabName As String = ""
    Public nameClass As PlotSettingFrm.NameClass
    Public nameClass1 As PlotSettingFrm.BanNameClass
    Public familyName As String
    Public whetherAll As Boolean = True
    Public selectedStyle As String

    Private Sub ParaSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' An empty or unset style falls back to the type-name parameter.
        If selectedStyle = "" Then
            selectedStyle = "类型名称"
        End If
        For Each Para As Parameter In ElePara.Parameters
            ' Only text-valued parameters are offered as names.
            If Para.StorageType.ToString <> "String" Then
                Continue For
            End If
            If Para.Definition.Name = "类型标记" Then
                Continue For
            End If
            CheckedListBox1.Items.Add(Para.Definition.Name)
        Next
        For index As Integer = 0 To CheckedListBox1.Items.Count - 1
            If CheckedListBox1.Items.Item(index).ToString = selectedStyle Then
                CheckedListBox1.SetItemCheckState(index, CheckState.Checked)
                GetName = selectedStyle
            End If
        Next
    End Sub
    Private Sub ParaNo_Click(sender As Object, e As EventArgs) Handles ParaNo.Click
        Me.Close()
    End Sub

    Private Sub CheckedListBox1_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles CheckedListBox1.ItemCheck
        ' ItemCheck fires before the clicked item changes state, so every other checked item is
        ' cleared here.
        For index As Integer = 0 To CheckedListBox1.CheckedIndices.Count - 1
            If CheckedListBox1.CheckedIndices.Item(index) <> e.Index Then
                CheckedListBox1.SetItemChecked(CheckedListBox1.CheckedIndices.Item(index), False)
            End If
        Next
    End Sub

    Private Sub ParaOK_Click(sender As Object, e As EventArgs) Handles ParaOK.Click
        ' If nothing is checked, GetName keeps the value preset during load.
        For index As Integer = 0 To CheckedListBox1.Items.Count - 1
            If CheckedListBox1.GetItemChecked(index) Then
                Dim paraText As String = CheckedListBox1.Items.Item(index).ToString
                GetName = paraText
            End If
        Next
        ' TabName decides which name object supplies familyName; only that one is read.
        If TabName = "tabBan" Then
            familyName = nameClass1.familyName
        Else
            familyName = nameClass.familyName
        End If
        ' whetherAll starts True and is only ever cleared here, never set back.
        If Not CheckBox1.Checked Then
            whetherAll = False
        End If
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
