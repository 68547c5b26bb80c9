' Collects one set of electrical properties, checks them and hands them to subscribers as an
' ElecModel through ConfirmEvent before the form closes. On load the speciality and wiring-type
' boxes are filled. Filling the speciality box selects items, which fires its change handler and
' refills the system-type box for that speciality. Confirm checks the fields in order and stops at
' the first failure, with a message and focus on that field. The edit-changed handlers run the
' same layer and pipe checks as you type and show the result as editor error text.
Imports RaldaZa.AzBase3D
Imports System.Text.RegularExpressions
Imports PeltaTia


''' <summary>
''' 批量修改电气属性
''' </summary>
Public Class BulkEditingElecFrm

    Public Delegate Sub ConfirmDelegateEvent(ByVal m As ElecModel)

    ''' <summary>
    ''' 修改属性值传递事件
    ''' </summary>
    Public Event ConfirmEvent As ConfirmDelegateEvent

    Private Sub BulkEditingElecFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim specials = ComponentMethod.GetSpecialitiesByCategory(RaldaZa.AzBase3D.AzSpecialityCategory.电气工程)
        Dim systems = EnumHelp.EnumToKeyValue(Of RaldaZa.AzBase3D.AzSystemType)()
        Dim wiringTypes = EnumHelp.EnumToKeyValueModelList(Of RaldaZa.AzBase3D.WiringType)(True)

        ' The speciality box must be filled first, because selecting its items fills the
        ' system-type box through the change handler.
        FillDataByCmbox(cmboxSpecialityType, specials)
        FillDataByCmbox(cmboxWiringType, wiringTypes)
    End Sub

    Private Sub cmboxSpecialityType_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmboxSpecialityType.SelectedValueChanged
        If cmboxSpecialityType.SelectedItem Is Nothing Then Return
        ' The selected item must convert to Byte before it is cast to the speciality enum.
        Dim systems = ComponentMethod.GetSystemTypes(CType(CByte(cmboxSpecialityType.SelectedItem), RaldaZa.AzBase3D.AzSpecialityType))
        FillDataByCmbox(cmboxSystemType, systems)
    End Sub

    ''' <summary>
    ''' SelectedIndex is set after each Add, so the last item ends up selected. An empty list clears
    ''' the box and leaves nothing selected.
    ''' </summary>
    Private Sub FillDataByCmbox(ByVal cmbox As DevExpress.XtraEditors.ComboBoxEdit, list As Object)
        Dim index As Integer = 0
        cmbox.Properties.Items.Clear()
        For Each Item In list
            cmbox.Properties.Items.Add(Item)
            cmbox.SelectedIndex = index
            index += 1
        Next


    End Sub

    Private Sub sbtnCancel_Click(sender As Object, e As EventArgs) Handles sbtnCancel.Click
        Me.Close()
    End Sub

    Private Sub sbtnConfirm_Click(sender As Object, e As EventArgs) Handles sbtnConfirm.Click

        Dim m As ElecModel = New ElecModel

        If String.IsNullOrEmpty(txtWiringCount1.Text) Then
            MsgBox("电缆根数1不可以为空！", , "温馨提示")
            txtWiringCount1.Focus()
            Return
        End If

        m.WiringCount1 = txtWiringCount1.Text

        ' The second count is optional and keeps the model's default when left blank.
        If Not String.IsNullOrEmpty(txtWiringCount2.Text) Then
            m.WiringCount2 = txtWiringCount2.Text
        End If

        m.WiringModel2 = txtWiringModel2.Text

        If String.IsNullOrEmpty(txtPipeModel.Text) Then
            MsgBox("管径规格不能为空！", , "温馨提示")
            txtPipeModel.Focus()
            Return
        End If

        If Not RexPipeModel(txtPipeModel.Text) Then
            MsgBox("管径规格格式不正确！", , "温馨提示")
            txtPipeModel.Focus()
            Return
        End If

        m.PipeModel = txtPipeModel.Text

        ' Drops every character outside the CJK range, '^' and ',', then trims commas. For
        ' example, "abc,," reduces to "" and is rejected.
        Dim layerName = Regex.Replace(txtLayType.Text, "[^\u4E00-\u9FA5^,]", "").Trim(",")

        If String.IsNullOrEmpty(layerName) Then
            MsgBox("图层名称不能为空！", , "温馨提示")
            txtLayType.Focus()
            Return
        End If

        ' The unfiltered text is stored; the filtered form only decides validity.
        m.LayType = txtLayType.Text
        m.SpecialityType = CType(cmboxSpecialityType.SelectedItem, RaldaZa.AzBase3D.AzSpecialityType)
        m.SystemType = CType(cmboxSystemType.SelectedItem, RaldaZa.AzBase3D.AzSystemType)
        ' Wiring-type items are KeyValueModelItem entries, so the enum comes from their Value.
        m.WiringType = CType(CType(cmboxWiringType.SelectedItem, KeyValueModelItem).Value, RaldaZa.AzBase3D.WiringType)

        RaiseEvent ConfirmEvent(m)

        Me.Close()
    End Sub

    Private Function RexPipeModel(val As String) As Boolean
        ' The match is unanchored, so any digit in the text passes. For example, "DN20" matches
        ' "20" and "abc" fails.
        Dim reg As Regex = New Regex("\d+X?\d*")
        Dim m = reg.Match(val)
        Return m.Success
    End Function

    Private Sub txtLayType_EditValueChanged(sender As Object, e As EventArgs) Handles txtLayType.EditValueChanged
        Dim layerName = Regex.Replace(txtLayType.Text, "[^\u4E00-\u9FA5^,]", "").Trim(",")

        If String.IsNullOrEmpty(layerName) Then
            txtLayType.ErrorText = "图层名称不能为空"
            Return
        End If

        txtLayType.ErrorText = String.Empty
    End Sub

    Private Sub txtPipeModel_EditValueChanged(sender As Object, e As EventArgs) Handles txtPipeModel.EditValueChanged
        If String.IsNullOrEmpty(txtPipeModel.Text) Then Return
        If Not RexPipeModel(txtPipeModel.Text) Then
            txtPipeModel.ErrorText = "管径规格格式不正确！"
            Return
        End If

        txtPipeModel.ErrorText = String.Empty
    End Sub
End Class
