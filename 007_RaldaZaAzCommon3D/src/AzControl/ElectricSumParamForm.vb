' Shows an electric project kind's summation settings in a dialog and saves them back only when OK
' is clicked. The settings are the sum-formula display options, the cable tray and pipe hanger
' factor tables, and summing by condition. The constructor deep-clones the hanger managers and the
' condition manager, then binds each grid by the manager's FormatType. Format "B" binds an
' editable list; format "C" builds one row per summed tray item, or per summed open-laid pipe. Add
' and Delete act only on the "B" clones. OK writes the options, copies or rebuilds the managers
' and saves conditions; Cancel closes without any of these writes.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzBase3D.CalcParameter
Imports RaldaZa.AzCommon3D.Utility
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.AzBase3D.Component

Namespace AzControl
Friend Class ElectricSumParamForm

#Region "字段、属性对象"
    ''' <summary>
    ''' Working clone of the project's pipe hanger manager, or Nothing when the project has none.
    ''' For format "B" it is the grid's data source and the target of Add and Delete, and OK copies
    ''' it back.
    ''' </summary>
    Private ReadOnly pipeHangerManager As IConvertParam
    ''' <summary>
    ''' Working clone of the project's cable tray hanger manager, handled the same way as the pipe
    ''' hanger clone.
    ''' </summary>
    Private ReadOnly cableTrayHangerManager As IConvertParam
    ''' <summary>
    ''' Project kind being edited; the constructor rejects Nothing, so later handlers can use it
    ''' without checking.
    ''' </summary>
    Private ReadOnly kindProject As ElectricKindProject

    Private dicSumCondition As New Dictionary(Of AzComponentType, Dictionary(Of Integer, SumConditionnData()))
#End Region

#Region "公公方法"
    ''' <summary>
    ''' Checks the argument before building the controls. Then it loads the options, binds the
    ''' hanger tabs, sets the button visibility and finally hands a cloned condition manager to the
    ''' condition editor.
    ''' </summary>
    Public Sub New(ByVal elecKindProject As ElectricKindProject)
        If elecKindProject Is Nothing Then
            Throw New Exception("构造函数参数""elecKindProject""不能为空！")
        End If

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.kindProject = elecKindProject
        ' Appends the speciality category to the caption, so the title reads
        ' "<caption>-[<category>]".
        Me.Text &= "-[" & kindProject.SpecialityCategory.ToString & "]"

        ' 选项控制设置
        Dim optionsShow As OptionsShowSumFormula = elecKindProject.SingleProject.ProjectDocument.OptionsShowSumFormula
        ' These checkboxes reflect document-wide options; their values are written back only in
        ' btnOK_Click.
        chkPhysicalFormula.Checked = optionsShow.ShowElecPhysicalSumFormula
        chkCableTrayHanger.Checked = optionsShow.ShowCableTrayHangerFormula
        chkPipeHanger.Checked = optionsShow.ShowElecPipeHangerFormula
        chkPipePaint.Checked = optionsShow.ShowElecPipePaintFormula

        chkSumCondition.Checked = kindProject.SumConditionManager.IsSumByCondition

        ' 梯架支架设置
        If kindProject.CableTrayHanger Is Nothing Then
            tacParam.TabPages.Remove(tapCableTrayHanger)
        Else
            ' Cloned so that grid edits leave the project's manager unchanged until OK copies them
            ' back.
            Me.cableTrayHangerManager = CType(kindProject.CableTrayHanger, ICalcParam).DeepClone()
            Dim strFormatType As String = CType(cableTrayHangerManager, ICalcParam).FormatType
            Select Case strFormatType
                Case "B"
                    ' Binding directly to the clone's Item collection lets rows added or removed
                    ' through the manager appear after RefreshData.
                    Me.gcCableTrayHanger.DataSource = CType(cableTrayHangerManager, CableTrayHangerManagerB).Item
                Case "C"
                    Dim cableTrayHangerManagerC As CableTrayHangerManagerC = CType(kindProject.CableTrayHanger, CableTrayHangerManagerC).DeepClone
                    Dim lstData As New List(Of CableTrayHangerDataC)
                    ' Every summed tray item gets a row: its stored data when GetData finds it,
                    ' otherwise a new default row built from the item's name and ID.
                    For Each propertyData In kindProject.SumQuantityItem.Item
                        If propertyData.ComponentType = AzComponentType.桥架 Then
                            Dim dataManager As CableTrayHangerDataC = cableTrayHangerManagerC.GetData(propertyData.ID)
                            If dataManager Is Nothing Then
                                dataManager = New CableTrayHangerDataC(propertyData.Name, propertyData.ID)
                            End If
                            lstData.Add(dataManager)
                        End If
                    Next
                    Me.gcCableTrayHanger.DataSource = lstData
                Case Else
                    ' An unrecognised format type removes the tab, so no grid is shown for it.
                    tacParam.TabPages.Remove(tapCableTrayHanger)
            End Select
        End If
        ' 配管支架
        If kindProject.PipeHanger Is Nothing Then
            tacParam.TabPages.Remove(tapPipeHanger)
        Else
            Me.pipeHangerManager = CType(kindProject.PipeHanger, ICalcParam).DeepClone()
            Dim strFormatType As String = CType(kindProject.PipeHanger, ICalcParam).FormatType
            Select Case strFormatType
                Case "B"
                    Me.gcPipeHanger.DataSource = CType(pipeHangerManager, PipeHangerManagerB).Item
                Case "C"
                    Dim lstData As New List(Of PipeHangerDataC)
                    ' The rows come from this second clone, so edits made in the grid never touch
                    ' pipeHangerManager or the project until OK.
                    Dim pipeHangerManagerC As PipeHangerManagerC = CType(pipeHangerManager, PipeHangerManagerC).DeepClone()
                    For Each propertyData In kindProject.SumQuantityItem.Item
                        If propertyData.ComponentType = AzComponentType.配管 Then
                            ' The component is looked up by the summed item's ID to read its lay
                            ' category.
                            Dim pipe As ElectricPipe = kindProject.GetComponentById(propertyData.ID)

                            ' Only pipes with LayCategory.明配 get a hanger row. Other
                            ' pipes are skipped and never listed.
                            If pipe.LayCategory <> LayCategory.明配 Then
                                Continue For
                            End If
                            Dim dataManager As PipeHangerDataC = pipeHangerManagerC.GetData(propertyData.ID)
                            If dataManager Is Nothing Then
                                dataManager = New PipeHangerDataC(propertyData.ID, propertyData.Name)
                            End If
                            lstData.Add(dataManager)
                        End If
                    Next

                    Me.gcPipeHanger.DataSource = lstData

                Case Else
                    tacParam.TabPages.Remove(tapPipeHanger)
            End Select
        End If

        ' 初始化按条件汇总设置
        Me.tacParam_SelectedIndexChanged(tacParam, New EventArgs)
        Me.cheSumCondition.KindProject = kindProject
        ' The condition editor works on a clone; SaveConditonData in btnOK_Click is where its
        ' edits are committed.
        Dim sumConditionManagers As SumConditionManager = kindProject.SumConditionManager.DeepClone
        Me.cheSumCondition.SumConditionManager = sumConditionManagers
    End Sub

#End Region

#Region "内部函数"

    ''' <summary>
    ''' Adds a row to the "B" cable tray or pipe table of the current tab, with a key one step above
    ''' the current maximum. The type check is made on the project's manager, and the clone has the
    ''' same type.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        If tacParam.SelectedTab Is Nothing Then
            Return
        End If

        If tacParam.SelectedTab.Equals(tapCableTrayHanger) AndAlso TypeOf kindProject.CableTrayHanger Is CableTrayHangerManagerB Then
            Dim manager As CableTrayHangerManagerB = cableTrayHangerManager
            Dim data As New CableTrayHangerDataB()
            ' The width starts 50 above the largest one and keeps rising by 50 until no row uses
            ' it. For example, with widths 100, 150 and 200 the new row gets 250.
            data.Width = manager.GetMaxWidth + 50
            Do While manager.Contains(data.Width)
                data.Width += 50
            Loop
            ' The factor starts at 0. The last row is then focused and its editor opened so the
            ' user can enter the real value.
            data.Factor = 0
            manager.Add(data)
            gvwCableTrayHanger.RefreshData()
            gvwCableTrayHanger.FocusedRowHandle = gvwCableTrayHanger.RowCount - 1
            gvwCableTrayHanger.ShowEditor()

        ElseIf tacParam.SelectedTab.Equals(tapPipeHanger) AndAlso TypeOf kindProject.PipeHanger Is PipeHangerManagerB Then
            Dim manager As PipeHangerManagerB = pipeHangerManager
            Dim pipeHanger As New PipeHangerDataB
            ' Same scheme in steps of 5. For example, with a largest diameter of 32 the new row
            ' gets 37.
            pipeHanger.Diameter = manager.GetMaxDiameter + 5
            Do While manager.Contains(pipeHanger.Diameter)
                pipeHanger.Diameter += 5
            Loop
            pipeHanger.Factor = 0
            manager.Add(pipeHanger)
            gvwPipeHanger.RefreshData()
            gvwPipeHanger.FocusedRowHandle = gvwPipeHanger.RowCount - 1
            gvwPipeHanger.ShowEditor()

        End If

    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' Resetting DialogResult to None keeps the modal dialog open after this click.
        Me.DialogResult = Windows.Forms.DialogResult.None
        If tacParam.SelectedTab Is Nothing Then
            Return
        End If

        If tacParam.SelectedTab.Equals(tapCableTrayHanger) AndAlso TypeOf kindProject.CableTrayHanger Is CableTrayHangerManagerB Then
            Dim manager As CableTrayHangerManagerB = cableTrayHangerManager
            ' The focused grid row is removed from the clone, and the grid is then refreshed to
            ' drop it.
            Dim data As CableTrayHangerDataB = gvwCableTrayHanger.GetFocusedRow()
            manager.Remove(data)
            gvwCableTrayHanger.RefreshData()
        ElseIf tacParam.SelectedTab.Equals(tapPipeHanger) AndAlso TypeOf kindProject.PipeHanger Is PipeHangerManagerB Then
            Dim manager As PipeHangerManagerB = pipeHangerManager
            Dim data As PipeHangerDataB = gvwPipeHanger.GetFocusedRow()
            manager.Remove(data)
            gvwPipeHanger.RefreshData()
        End If
    End Sub

    ''' <summary>
    ''' Saves in order: the display options, then the hanger managers, then the conditions. It then
    ''' closes with DialogResult.OK.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' 保存选项参数
        Dim optionsShow As OptionsShowSumFormula = kindProject.SingleProject.ProjectDocument.OptionsShowSumFormula
        optionsShow.ShowElecPhysicalSumFormula = chkPhysicalFormula.Checked
        optionsShow.ShowCableTrayHangerFormula = chkCableTrayHanger.Checked
        optionsShow.ShowElecPipeHangerFormula = chkPipeHanger.Checked
        optionsShow.ShowElecPipePaintFormula = chkPipePaint.Checked

        ' 梯架支架保存
        If kindProject.CableTrayHanger IsNot Nothing Then
            If TypeOf kindProject.CableTrayHanger Is CableTrayHangerManagerB Then
                ' For "B", the clone's contents are copied into the project's own manager object,
                ' so references to that manager stay valid.
                Call CType(kindProject.CableTrayHanger, ICalcParam).CopyFrom(cableTrayHangerManager)
            ElseIf TypeOf kindProject.CableTrayHanger Is CableTrayHangerManagerC Then
                Dim ctManager As CableTrayHangerManagerC = CType(kindProject.CableTrayHanger, CableTrayHangerManagerC)
                Dim lstData As List(Of CableTrayHangerDataC) = gcCableTrayHanger.DataSource
                ' For "C", the manager is emptied and refilled from the grid rows. Rows still
                ' marked IsDefault are not stored, and the constructor recreates them the next
                ' time the dialog opens.
                ctManager.Clear()
                For Each data As CableTrayHangerDataC In lstData
                    If data.IsDefault Then
                        Continue For
                    Else
                        ctManager.Add(data)
                    End If
                Next
            End If
        End If

        ' 配管支架保存
        If kindProject.PipeHanger IsNot Nothing Then
            If TypeOf kindProject.PipeHanger Is PipeHangerManagerB Then
                Call CType(kindProject.PipeHanger, ICalcParam).CopyFrom(pipeHangerManager)
            ElseIf TypeOf kindProject.PipeHanger Is PipeHangerManagerC Then
                Dim phManager As PipeHangerManagerC = CType(kindProject.PipeHanger, PipeHangerManagerC)
                Dim lstData As List(Of PipeHangerDataC) = gcPipeHanger.DataSource
                phManager.Clear()
                ' Same rebuild for pipe hangers. Only open-laid pipes were listed, so the manager
                ' keeps entries for those pipes only.
                For Each data As PipeHangerDataC In lstData
                    If data.IsDefault Then
                        Continue For
                    Else
                        phManager.Add(data)
                    End If
                Next
            End If
        End If

        ' 按条件汇总保存
        Me.cheSumCondition.SaveConditonData()
        kindProject.SumConditionManager.IsSumByCondition = Me.chkSumCondition.Checked

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Cancel skips every save, so the clones are simply discarded.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Add and Delete are shown only on a hanger tab whose project manager is format "B". On every
    ''' other tab, including the condition tab, they are hidden.
    ''' </summary>
    Private Sub tacParam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tacParam.SelectedIndexChanged
        If tacParam.SelectedTab Is Nothing Then
            Return
        End If
        If tacParam.SelectedTab.Equals(tapCableTrayHanger) Then
            If kindProject.CableTrayHanger IsNot Nothing AndAlso TypeOf kindProject.CableTrayHanger Is CableTrayHangerManagerB Then
                btnAdd.Visible = True
                btnDelete.Visible = True
            Else
                btnAdd.Visible = False
                btnDelete.Visible = False
            End If
        ElseIf tacParam.SelectedTab.Equals(tapPipeHanger) Then
            If kindProject.PipeHanger IsNot Nothing AndAlso TypeOf kindProject.PipeHanger Is PipeHangerManagerB Then
                btnAdd.Visible = True
                btnDelete.Visible = True
            Else
                btnAdd.Visible = False
                btnDelete.Visible = False
            End If
        Else
            btnAdd.Visible = False
            btnDelete.Visible = False
        End If

        ' The condition tab is checked again separately and always ends with both buttons hidden.
        If tacParam.SelectedTab.Equals(tapSumCondition) Then
            btnAdd.Visible = False
            btnDelete.Visible = False
        End If
    End Sub
#End Region

End Class
End Namespace
