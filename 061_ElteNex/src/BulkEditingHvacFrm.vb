' Lets the user choose HVAC bulk-edit values and hands them back to the caller as one HvacModel
' through ConfirmEvent. On load, the speciality combo is filled with the specialities of the 通风空调
' category. Each selection change there refills the system-type combo and the material list.
' Confirm checks the inputs, builds the model and raises the event before the form closes.
Imports RaldaZa

Public Class BulkEditingHvacFrm
    Public Delegate Sub ConfirmDelegateEvent(m As HvacModel)
    ''' <summary>
    ''' Subscribers get the model before Close runs, so they must be attached before the user
    ''' confirms.
    ''' </summary>
    Public Event ConfirmEvent As ConfirmDelegateEvent
    Private Sub sbtnConfirm_Click(sender As Object, e As EventArgs) Handles sbtnConfirm.Click
        Dim m As HvacModel = New HvacModel
        ' The material is read from the editor's Text, so a typed value is accepted as well as a
        ' listed one.
        If String.IsNullOrEmpty(cmboxMaterial.Text) Then
            MsgBox("材质不能为空！", , "提示")
            cmboxMaterial.Focus()
            Exit Sub
        End If
        ' The hanger diameter is optional; if it is blank, HangerDiameter keeps the model's
        ' default.
        If String.IsNullOrEmpty(txtHangerDiameter.Text) = False Then
            Dim hangerSize As UInt16
            ' UInt16.TryParse rejects negatives, decimals and values above 65535, such as "70000".
            If UInt16.TryParse(txtHangerDiameter.Text, hangerSize) = False Then
                MsgBox("吊架尺寸必须为0到65535之间的整数！", , "提示")
                txtHangerDiameter.Focus()
                Exit Sub
            End If
            m.HangerDiameter = hangerSize
        End If
        m.SpecialityType = CType(Me.cmboxSpecialityType.SelectedItem, AzBase3D.AzSpecialityType)
        m.SystemType = CType(Me.cmboxSystemType.SelectedItem, AzBase3D.AzSystemType)
        m.Material = cmboxMaterial.Text
        RaiseEvent ConfirmEvent(m)

        Me.Close()
    End Sub

    Private Sub sbtnCancel_Click(sender As Object, e As EventArgs) Handles sbtnCancel.Click
        Me.Close()
    End Sub

    Private Sub cmboxSpecialityType_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmboxSpecialityType.SelectedValueChanged
        ' Clearing the items or leaving the list empty fires this event with no selection, so it
        ' returns early.
        If Me.cmboxSpecialityType.SelectedItem Is Nothing Then
            Return
        End If
        Dim val As AzBase3D.AzSpecialityType = CType(Me.cmboxSpecialityType.SelectedItem, AzBase3D.AzSpecialityType)
        Dim s As AzBase3D.AzSystemType() = AzBase3D.ComponentMethod.GetSystemTypes(val)
        FillDataByCmbox(Me.cmboxSystemType, s)
        '+ 28525 - 20170419 - 获取专业属性对应的材质
        MaterialBingData(val)
    End Sub
    Private Sub FillDataByCmbox(cmbox As DevExpress.XtraEditors.ComboBoxEdit, list As Object)
        Dim i As Integer = 0
        ' Clearing drops the old selection, so an empty list leaves the combo with nothing
        ' selected.
        cmbox.Properties.Items.Clear()
        For Each item As Object In list
            cmbox.Properties.Items.Add(item)
            ' SelectedIndex moves with every add, so the last item ends up selected. For three
            ' items it goes 0, 1, 2. On the speciality combo, each move can run the system-type
            ' and material refill.
            cmbox.SelectedIndex = i
            i += 1
        Next
    End Sub
    '+ 28525 - 20170913 - 一开始需要默认显示选择的几个属性
    Private Sub BulkEditingHvacFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim tmp As AzBase3D.AzSpecialityType() = AzBase3D.ComponentMethod.GetSpecialitiesByCategory(AzBase3D.AzSpecialityCategory.通风空调)
        FillDataByCmbox(Me.cmboxSpecialityType, tmp)
    End Sub

    '+ 28525 - 20170419 - 获取专业属性对应的材质
    Private Sub MaterialBingData(val As AzBase3D.AzSpecialityType)
        '+ 28525 - 20170717 - 水路的材料参考巡检勾选项
        If val = AzBase3D.AzSpecialityType.空调水 Then
            Me.cmboxMaterial.Properties.Items.Clear()
            Me.cmboxMaterial.Properties.Items.Add("未定义")
            Me.cmboxMaterial.Properties.Items.Add("铁|镀锌钢")
            Me.cmboxMaterial.Properties.Items.Add("不锈钢|黑色不锈钢")
            Me.cmboxMaterial.Properties.Items.Add("铁|焊接钢管")
            Me.cmboxMaterial.Properties.Items.Add("铁|无缝钢管")
            Me.cmboxMaterial.Properties.Items.Add("铜|紫铜管")
            Me.cmboxMaterial.Properties.Items.Add("铜")
            Me.cmboxMaterial.Properties.Items.Add("钢|球墨铸铁管")
            Me.cmboxMaterial.Properties.Items.Add("铁|U-PVC")
            Me.cmboxMaterial.Properties.Items.Add("铁|PP-R")
        ElseIf val = AzBase3D.AzSpecialityType.空调风 Then
            Me.cmboxMaterial.Properties.Items.Clear()
            Me.cmboxMaterial.Properties.Items.Add("未定义")
            Me.cmboxMaterial.Properties.Items.Add("铸铁")
            Me.cmboxMaterial.Properties.Items.Add("碳钢")
            Me.cmboxMaterial.Properties.Items.Add("不锈钢")
            Me.cmboxMaterial.Properties.Items.Add("铜")
            Me.cmboxMaterial.Properties.Items.Add("塑料")
            Me.cmboxMaterial.Properties.Items.Add("铝")
        End If
    End Sub

End Class
