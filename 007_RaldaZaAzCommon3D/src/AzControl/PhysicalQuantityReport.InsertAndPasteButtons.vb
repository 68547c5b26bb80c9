' Toolbar handlers that add rows to the physical-quantity tree and paste clipboard rows into it,
' all working through the shared _physicalQuantityItem (also read as PhysicalQuantityItem) and the
' tlPhysicalQuantity tree. Each insert handler returns early when no item is loaded or its button
' is hidden or disabled. It then builds one new component, passes it with the focused row to
' InsertPhysicalQuantity, and on success calls RefreshData(False), finds the new node by ID, and
' opens the name editor on it. The paste handlers choose the cut or the copy path that
' PhysicalQuantityItem reports for its clipboard, refresh the data and the view, select the
' created rows, and tell the user how many clipboard entries were skipped. In every handler the
' refresh must come before any node lookup, because a new row has no tree node until the view is
' rebuilt.
Imports RaldaZa.AzBase3D.Component

Imports DevExpress.Data
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraBars



Namespace AzControl
Partial Public Class PhysicalQuantityReport
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Builds the terminal differently depending on the focused row's component. For a
    ''' GeneralWiring it copies the system type, names the terminal after Wiring1, inserts with
    ''' False as the second argument and sets the formula to the row's wiring count. For any other
    ''' component it inserts with True and uses the formula "1". Example: a wiring row with
    ''' WiringCount 3 gives Formula "3".
    ''' </summary>
    Private Sub barBtnInsertTerminal_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnInsertTerminal.ItemClick
        If PhysicalQuantityItem Is Nothing Then
            Return
        End If

        ' Repeats the button state check, so the handler does nothing while the button is hidden
        ' or disabled, however it is invoked.
        If barBtnInsertTerminal.Visibility = BarItemVisibility.Never OrElse Not barBtnInsertTerminal.Enabled Then
            Return
        End If

        ' Precondition: the focused row must be an ElectricPhysicalQuantity, because its
        ' PropertyId, System and WiringCount are read below.
        Dim eleItem As AzData.ElectricPhysicalQuantity = tlPhysicalQuantity.GetFocusedRow()

        ' The component found by PropertyId only decides the branch below; the new terminal is
        ' never attached to it here.
        Dim comp As AzComponent = _physicalQuantityItem.KindProject.GetComponent(eleItem.PropertyId)

        Dim newTerminal As New Terminal
        Dim item As AzData.PhysicalQuantity = Nothing
        If TypeOf comp Is GeneralWiring Then
            Dim wiringComp As GeneralWiring = CType(comp, GeneralWiring)

            newTerminal.SystemType = eleItem.System.SystemType
            newTerminal.Name = "接线端子 " + wiringComp.Wiring1.Name

            ' The formula is written only when the insert returned a row, so a failed insert
            ' leaves nothing half set.
            item = _physicalQuantityItem.InsertPhysicalQuantity(eleItem, False, newTerminal)
            If item IsNot Nothing Then item.Formula = eleItem.WiringCount.ToString()
        Else
            item = _physicalQuantityItem.InsertPhysicalQuantity(eleItem, True, newTerminal)
            If item IsNot Nothing Then item.Formula = "1"
        End If
        ' On failure the tree is neither refreshed nor refocused; the user gets the warning and
        ' the view stays as it was.
        If item Is Nothing Then
            MessageBox.Show(Me, "插入接线端子失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ' Rebuilds the tree so that FindNodeByKeyID can find the node of the row just inserted.
        RefreshData(False)

        Dim insertNode As TreeListNode = tlPhysicalQuantity.FindNodeByKeyID(item.ID)
        tlPhysicalQuantity.FocusedNode = insertNode
        tlPhysicalQuantity.FocusedColumn = tlcComponentName
        ' Puts the focused new node into edit mode on the component name column, so the user can
        ' type the name straight away.
        tlPhysicalQuantity.ShowEditor()
    End Sub

    ''' <summary>
    ''' Uses the same branching as the terminal insert, a GeneralWiring-based name and the False
    ''' flag for wiring rows and True otherwise. The formula, however, is set once after the null
    ''' check and is the same in both branches.
    ''' </summary>
    Private Sub barBtnInsertCableHeader_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnInsertCableHeader.ItemClick
        If PhysicalQuantityItem Is Nothing Then
            Return
        End If

        If barBtnInsertCableHeader.Visibility = BarItemVisibility.Never OrElse Not barBtnInsertCableHeader.Enabled Then
            Return
        End If

        Dim eleItem As AzData.ElectricPhysicalQuantity = tlPhysicalQuantity.GetFocusedRow()

        Dim comp As AzComponent = _physicalQuantityItem.KindProject.GetComponent(eleItem.PropertyId)

        Dim newCableHead As New CableHead
        Dim item As AzData.PhysicalQuantity = Nothing
        If TypeOf comp Is GeneralWiring Then
            Dim wiringComp As GeneralWiring = CType(comp, GeneralWiring)

            newCableHead.SystemType = eleItem.System.SystemType
            newCableHead.Name = "电缆头 " + wiringComp.Wiring1.Name

            item = _physicalQuantityItem.InsertPhysicalQuantity(eleItem, False, newCableHead)
        Else
            item = _physicalQuantityItem.InsertPhysicalQuantity(eleItem, True, newCableHead)
        End If
        If item Is Nothing Then
            MessageBox.Show(Me, "插入电缆头失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        item.Formula = "1*2"  ' 默认有2个头
        RefreshData(False)

        Dim insertNode As TreeListNode = tlPhysicalQuantity.FindNodeByKeyID(item.ID)
        tlPhysicalQuantity.FocusedNode = insertNode
        tlPhysicalQuantity.FocusedColumn = tlcComponentName
        tlPhysicalQuantity.ShowEditor()
    End Sub

    ''' <summary>
    ''' Inserts a WiringPipe under the focused row without looking up its component; the flag is
    ''' always True and the formula is left as InsertPhysicalQuantity set it.
    ''' </summary>
    Private Sub barBtnInsertWiringPipe_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnInsertWiringPipe.ItemClick
        If PhysicalQuantityItem Is Nothing Then
            Return
        End If

        If barBtnInsertWiringPipe.Visibility = BarItemVisibility.Never OrElse Not barBtnInsertWiringPipe.Enabled Then
            Return
        End If

        ' eleItem is only passed on here, so its electric-specific members are not read.
        Dim eleItem As AzData.ElectricPhysicalQuantity = tlPhysicalQuantity.GetFocusedRow()

        Dim newWiringPipe As New WiringPipe()
        Dim item As AzData.PhysicalQuantity = _physicalQuantityItem.InsertPhysicalQuantity(eleItem, True, newWiringPipe)
        If item Is Nothing Then
            MessageBox.Show(Me, "插入配线配管失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        RefreshData(False)

        Dim insertNode As TreeListNode = tlPhysicalQuantity.FindNodeByKeyID(item.ID)

        tlPhysicalQuantity.FocusedNode = insertNode


        tlPhysicalQuantity.FocusedColumn = tlcComponentName
        tlPhysicalQuantity.ShowEditor()
    End Sub

    ''' <summary>
    ''' Inserts a GeneralWiring whose LayType is set before insertion, so the row is created with
    ''' that lay type already on the component.
    ''' </summary>
    Private Sub barBtnInsertGeneralWiring_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnInsertGeneralWiring.ItemClick
        If PhysicalQuantityItem Is Nothing Then
            Return
        End If

        If barBtnInsertGeneralWiring.Visibility = BarItemVisibility.Never OrElse Not barBtnInsertGeneralWiring.Enabled Then
            Return
        End If

        Dim eleItem As AzData.ElectricPhysicalQuantity = tlPhysicalQuantity.GetFocusedRow()

        Dim interwiring As New GeneralWiring()
        interwiring.LayType = AzBase3D.WiringLayType.UnderGround  '暗管敷设

        Dim item As AzData.PhysicalQuantity = _physicalQuantityItem.InsertPhysicalQuantity(eleItem, True, interwiring)
        If item Is Nothing Then
            MessageBox.Show(Me, "插入桥架配线失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        RefreshData(False)

        Dim insertNode As TreeListNode = tlPhysicalQuantity.FindNodeByKeyID(item.ID)

        tlPhysicalQuantity.FocusedNode = insertNode
        tlPhysicalQuantity.FocusedColumn = tlcComponentName
        tlPhysicalQuantity.ShowEditor()
    End Sub

    ''' <summary>
    ''' From here on the focused row is typed as a plain PhysicalQuantity, so these inserts do not
    ''' require an electric row. Each follows the same insert, refresh, refocus and edit sequence
    ''' with the flag True.
    ''' </summary>
    Private Sub barBtnInsertAirDuct_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnInsertAirDuct.ItemClick
        If PhysicalQuantityItem Is Nothing Then
            Return
        End If

        If barBtnInsertAirDuct.Visibility = BarItemVisibility.Never OrElse Not barBtnInsertAirDuct.Enabled Then
            Return
        End If

        Dim eleItem As AzData.PhysicalQuantity = tlPhysicalQuantity.GetFocusedRow()

        ' A fresh AirDuct is created on every click, so each insert hands over its own component
        ' object.
        Dim newAirDuct As New AirDuct()
        Dim item As AzData.PhysicalQuantity = _physicalQuantityItem.InsertPhysicalQuantity(eleItem, True, newAirDuct)
        If item Is Nothing Then
            MessageBox.Show(Me, "插入风管失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        RefreshData(False)

        Dim insertNode As TreeListNode = tlPhysicalQuantity.FindNodeByKeyID(item.ID)

        tlPhysicalQuantity.FocusedNode = insertNode
        tlPhysicalQuantity.FocusedColumn = tlcComponentName
        tlPhysicalQuantity.ShowEditor()

    End Sub

    ''' <summary>
    ''' Same sequence as the air duct insert, with a new Pipe component.
    ''' </summary>
    Private Sub barBtnInsertGeneralPipe_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnInsertGeneralPipe.ItemClick
        If PhysicalQuantityItem Is Nothing Then
            Return
        End If

        If barBtnInsertGeneralPipe.Visibility = BarItemVisibility.Never OrElse Not barBtnInsertGeneralPipe.Enabled Then
            Return
        End If

        Dim eleItem As AzData.PhysicalQuantity = tlPhysicalQuantity.GetFocusedRow()

        Dim newPipe As New Pipe()
        Dim item As AzData.PhysicalQuantity = _physicalQuantityItem.InsertPhysicalQuantity(eleItem, True, newPipe)
        If item Is Nothing Then
            MessageBox.Show(Me, "插入管道失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        RefreshData(False)


        Dim insertNode As TreeListNode = tlPhysicalQuantity.FindNodeByKeyID(item.ID)

        tlPhysicalQuantity.FocusedNode = insertNode
        tlPhysicalQuantity.FocusedColumn = tlcComponentName
        tlPhysicalQuantity.ShowEditor()
    End Sub

    ''' <summary>
    ''' Same sequence, with a new PipeValve component.
    ''' </summary>
    Private Sub barBtnInsertPipeValve_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnInsertPipeValve.ItemClick
        If PhysicalQuantityItem Is Nothing Then
            Return
        End If

        If barBtnInsertPipeValve.Visibility = BarItemVisibility.Never OrElse Not barBtnInsertPipeValve.Enabled Then
            Return
        End If

        Dim eleItem As AzData.PhysicalQuantity = tlPhysicalQuantity.GetFocusedRow()

        Dim newPipeValve As New PipeValve()
        Dim item As AzData.PhysicalQuantity = _physicalQuantityItem.InsertPhysicalQuantity(eleItem, True, newPipeValve)
        If item Is Nothing Then
            MessageBox.Show(Me, "插入管道阀门失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        RefreshData(False)


        Dim insertNode As TreeListNode = tlPhysicalQuantity.FindNodeByKeyID(item.ID)

        tlPhysicalQuantity.FocusedNode = insertNode
        tlPhysicalQuantity.FocusedColumn = tlcComponentName
        tlPhysicalQuantity.ShowEditor()
    End Sub

    ''' <summary>
    ''' Same sequence, with a new AirConditionPipe component.
    ''' </summary>
    Private Sub barBtnInsertAirPipe_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnInsertAirPipe.ItemClick
        If PhysicalQuantityItem Is Nothing Then
            Return
        End If

        If barBtnInsertAirPipe.Visibility = BarItemVisibility.Never OrElse Not barBtnInsertAirPipe.Enabled Then
            Return
        End If

        Dim eleItem As AzData.PhysicalQuantity = tlPhysicalQuantity.GetFocusedRow()

        Dim airPipe As New AirConditionPipe()
        Dim item As AzData.PhysicalQuantity = _physicalQuantityItem.InsertPhysicalQuantity(eleItem, True, airPipe)
        If item Is Nothing Then
            MessageBox.Show(Me, "插入冷媒管失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        RefreshData(False)


        Dim insertNode As TreeListNode = tlPhysicalQuantity.FindNodeByKeyID(item.ID)

        tlPhysicalQuantity.FocusedNode = insertNode
        tlPhysicalQuantity.FocusedColumn = tlcComponentName
        tlPhysicalQuantity.ShowEditor()
    End Sub

    ''' <summary>
    ''' Same sequence, with a new AirDuctValve component.
    ''' </summary>
    Private Sub barBtnInsertAirValve_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnInsertAirValve.ItemClick
        If PhysicalQuantityItem Is Nothing Then
            Return
        End If

        If barBtnInsertAirValve.Visibility = BarItemVisibility.Never OrElse Not barBtnInsertAirValve.Enabled Then
            Return
        End If

        Dim eleItem As AzData.PhysicalQuantity = tlPhysicalQuantity.GetFocusedRow()

        Dim newAirDuctValve As New AirDuctValve()
        Dim item As AzData.PhysicalQuantity = _physicalQuantityItem.InsertPhysicalQuantity(eleItem, True, newAirDuctValve)
        If item Is Nothing Then
            MessageBox.Show(Me, "插入风管阀门失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        RefreshData(False)


        Dim insertNode As TreeListNode = tlPhysicalQuantity.FindNodeByKeyID(item.ID)

        tlPhysicalQuantity.FocusedNode = insertNode
        tlPhysicalQuantity.FocusedColumn = tlcComponentName
        tlPhysicalQuantity.ShowEditor()
    End Sub

    ''' <summary>
    ''' Same sequence, with a new VentilationFan component.
    ''' </summary>
    Private Sub barBtnInsertVentilationFan_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnInsertVentilationFan.ItemClick
        If PhysicalQuantityItem Is Nothing Then
            Return
        End If

        If barBtnInsertVentilationFan.Visibility = BarItemVisibility.Never OrElse Not barBtnInsertVentilationFan.Enabled Then
            Return
        End If

        Dim eleItem As AzData.PhysicalQuantity = tlPhysicalQuantity.GetFocusedRow()

        Dim vetilationFan As New VentilationFan()
        Dim item As AzData.PhysicalQuantity = _physicalQuantityItem.InsertPhysicalQuantity(eleItem, True, vetilationFan)
        If item Is Nothing Then
            MessageBox.Show(Me, "插入风机失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        RefreshData(False)


        Dim insertNode As TreeListNode = tlPhysicalQuantity.FindNodeByKeyID(item.ID)

        tlPhysicalQuantity.FocusedNode = insertNode
        tlPhysicalQuantity.FocusedColumn = tlcComponentName
        tlPhysicalQuantity.ShowEditor()
    End Sub

    ''' <summary>
    ''' Same sequence, with a new AirVent component.
    ''' </summary>
    Private Sub barBtnInsertAirVent_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnInsertAirVent.ItemClick
        If PhysicalQuantityItem Is Nothing Then
            Return
        End If

        If barBtnInsertAirVent.Visibility = BarItemVisibility.Never OrElse Not barBtnInsertAirVent.Enabled Then
            Return
        End If

        Dim eleItem As AzData.PhysicalQuantity = tlPhysicalQuantity.GetFocusedRow()

        Dim newAirVent As New AirVent()
        Dim item As AzData.PhysicalQuantity = _physicalQuantityItem.InsertPhysicalQuantity(eleItem, True, newAirVent)
        If item Is Nothing Then
            MessageBox.Show(Me, "插入风口失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        RefreshData(False)


        Dim insertNode As TreeListNode = tlPhysicalQuantity.FindNodeByKeyID(item.ID)

        tlPhysicalQuantity.FocusedNode = insertNode
        tlPhysicalQuantity.FocusedColumn = tlcComponentName
        tlPhysicalQuantity.ShowEditor()
    End Sub

    ''' <summary>
    ''' Has two modes. When the tree has no editing value, it pastes the rows held in
    ''' PhysicalQuantityItem's clipboard at the focused row. Otherwise, if the system clipboard
    ''' holds text, it replaces the editor's value with that text.
    ''' </summary>
    Private Sub barBtnPaste_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnPaste.ItemClick
        If barBtnPaste.Visibility = BarItemVisibility.Never OrElse Not barBtnPaste.Enabled Then
            Return
        End If

        ' An EditingValue of Nothing routes to the row paste; any editing value leads to the text
        ' paste branch below.
        If tlPhysicalQuantity.EditingValue Is Nothing Then
            ' 剪切板复制

            If PhysicalQuantityItem Is Nothing OrElse Not PhysicalQuantityItem.CanPaste() Then
                Return
            End If

            Dim focusItem As AzData.PhysicalQuantity = tlPhysicalQuantity.GetFocusedRow()
            ' The paste target must be a component data row; other rows, or no focus at all, end
            ' the paste silently.
            If focusItem Is Nothing OrElse Not focusItem.IsComponentData Then
                Return
            End If

            ' Stays Nothing unless one of the paste calls below returns an array, which is what
            ' the success test further down checks.
            Dim newItems As AzData.PhysicalQuantity() = Nothing

            '弹出确认对话框
            Dim clipboardDataCount As Integer = PhysicalQuantityItem.ClipboardDataCount

            ' Cut data is pasted directly without asking; copied data first opens
            ' PasteConditionForm to choose whether graphics and systems go with it.
            If PhysicalQuantityItem.ClipboardDataIsCut() Then
                ' 剪切粘贴
                newItems = PhysicalQuantityItem.PasteClipboardDataByCut(focusItem)
            Else
                Dim bPasteWithGraph As Boolean = False
                Dim bPasteWithSystem As Boolean = False

                ' Cancelling the condition dialog ends the paste before anything is changed; the
                ' third argument to PasteClipboardDataByCopy is always False on this path.
                Dim pasteform As New PasteConditionForm(PhysicalQuantityItem.KindProject)
                If pasteform.ShowDialog() = DialogResult.OK Then
                    bPasteWithGraph = pasteform.chkPasteWithGraph.Checked
                    bPasteWithSystem = pasteform.chkPasteWithSystem.Checked
                Else
                    Return
                End If

                newItems = PhysicalQuantityItem.PasteClipboardDataByCopy(focusItem, bPasteWithGraph, False, bPasteWithSystem)
            End If

            ' This list of causes is shown both when some entries were skipped and when the paste
            ' failed entirely.
            Dim reason As String = "1、粘贴位置处系统已存在构件属性相同的手工数据行，可直接修改对应构件的计算式。" + vbCrLf _
                + "2、复制行所属的系统与粘贴位置处的系统相同。" + vbCrLf _
                + "3、当前分项不支持该类型的构件。" + vbCrLf _
                + "4、原复制的的实物量已被删除。" + vbCrLf _
                + "5、如果仅复制第二种配线规格，就无法单独带图形粘贴。"

            If newItems IsNot Nothing Then
                ' Refreshes the data item first and then the tree, so SelectPhysicalNodes works on
                ' nodes built from the updated data.
                PhysicalQuantityItem.RefreshData(False, -1)
                RefreshData(False)

                SelectPhysicalNodes(newItems)

                '修正成功提示
                If clipboardDataCount > newItems.Length Then
                    ' Reached only when fewer rows were created than the clipboard held. Example:
                    ' 5 clipboard entries and 3 new rows give a message of 5 total, 3 pasted and 2
                    ' ignored. When every entry is pasted, no message is shown.
                    MessageBox.Show(Me, Space(7) + "剪切板上数据共" + clipboardDataCount.ToString() + "项，成功粘贴" + newItems.Length.ToString() + "项，忽略" + (clipboardDataCount - newItems.Length).ToString() + "项，忽略原因为：" + vbCrLf + reason, "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                ' Only a Nothing result comes here; an empty array takes the success branch and
                ' reports every clipboard entry as ignored.
                MessageBox.Show(Me, "粘贴失败，原因如下：" + vbCrLf + reason, "粘贴", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        ElseIf Clipboard.ContainsText() Then
            ' 本地剪切板
            tlPhysicalQuantity.EditingValue = Clipboard.GetText()
        End If

    End Sub

    ''' <summary>
    ''' Pastes the clipboard into every system chosen in SystemSelectForm instead of at the focused
    ''' row. Results from all systems are collected into one list, and closing the dialog without OK
    ''' pastes nothing.
    ''' </summary>
    Private Sub barBtnPasteTo_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnPasteTo.ItemClick
        If PhysicalQuantityItem Is Nothing OrElse Not PhysicalQuantityItem.CanPaste() Then
            Return
        End If
        If barBtnPasteTo.Visibility = BarItemVisibility.Never OrElse Not barBtnPasteTo.Enabled Then
            Return
        End If

        Dim selectForm As New SystemSelectForm(PhysicalQuantityItem.KindProject.SystemManager)
        If selectForm.ShowDialog(Me) <> DialogResult.OK Then Return

        Dim newItems As New List(Of AzData.PhysicalQuantity)

        ' Read before pasting so it can be multiplied by the number of target systems in the
        ' report.
        Dim clipboardDataCount As Integer = PhysicalQuantityItem.ClipboardDataCount

        ' 粘贴到
        If PhysicalQuantityItem.ClipboardDataIsCut() Then
            ' On the cut path each selected system gets a copy paste with the flags True, True,
            ' False. RemovePhysicalData then runs once with the same system list, whatever the
            ' copies returned.
            Dim systems As New List(Of AzBase3D.BaseData.AzSystemBase)
            For Each sys As AzBase3D.BaseData.AzSystemBase In selectForm.SelectedSystems
                systems.Add(sys)
            Next

            ' An empty selection only skips the loop; RemovePhysicalData is still called with the
            ' empty list.
            If systems.Count > 0 Then
                For Each sys As AzBase3D.BaseData.AzSystemBase In systems
                    Dim items As AzData.PhysicalQuantity() = PhysicalQuantityItem.PasteClipboardDataByCopy(sys, True, True, False)
                    If items IsNot Nothing Then
                        newItems.AddRange(items)
                    End If
                Next
            End If

            PhysicalQuantityItem.RemovePhysicalData(systems)
        Else
            ' On the copy path the user is asked about CAD graphics only when the clipboard
            ' carries component graphics; otherwise the paste runs without them.
            Dim pasteWithGraphic As Boolean = False
            If PhysicalQuantityItem.ClipboardWithComponentGraphic() Then
                Dim answer As DialogResult = MessageBox.Show(Me, "是否同步复制对应的CAD图形？", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                If answer = System.Windows.Forms.DialogResult.Yes Then
                    pasteWithGraphic = True
                End If
            End If

            ' Systems whose paste returns Nothing add nothing, and later systems are still tried.
            For Each sys As AzBase3D.BaseData.AzSystemBase In selectForm.SelectedSystems
                Dim items As AzData.PhysicalQuantity() = PhysicalQuantityItem.PasteClipboardDataByCopy(sys, pasteWithGraphic, False, False)
                If items IsNot Nothing Then
                    newItems.AddRange(items)
                End If
            Next
        End If

        Dim reason As String = "1、粘贴位置处系统已存在构件属性相同的手工数据行，可直接修改对应构件的计算式。" + vbCrLf _
                + "2、复制行所属的系统与粘贴位置处的系统相同。" + vbCrLf _
                + "3、当前分项不支持该类型的构件。" + vbCrLf _
                + "4、原复制的的实物量已被删除。" + vbCrLf _
                + "5、如果仅复制第二种配线规格，就无法单独带图形粘贴。"
        If newItems.Count > 0 Then
            PhysicalQuantityItem.RefreshData(False, -1)
            RefreshData(False)

            SelectPhysicalNodes(newItems.ToArray())

            ' Expected total is entries times systems. Example: 4 entries into 3 systems expect 12
            ' rows, and 9 created rows report 3 ignored.
            Dim targetSystemsCount As Integer = clipboardDataCount * selectForm.SelectedSystems.Count

            '修正成功提示
            If targetSystemsCount > newItems.Count Then
                MessageBox.Show(Me, Space(7) + "剪切板上数据共" + clipboardDataCount.ToString() + "*" + selectForm.SelectedSystems.Count.ToString() + "(系统数)项，成功粘贴" + newItems.Count.ToString() + "项，忽略" + (targetSystemsCount - newItems.Count).ToString() + "项，忽略原因如下：" + vbCrLf + reason, "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Else
            ' Reached when no selected system produced any row.
            MessageBox.Show(Me, Space(7) + "粘贴失败，原因如下：" + vbCrLf + reason, "粘贴", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' Pastes components that GetComponentFromClipboard reads from the clipboard as component and
    ''' XML pairs. Each pair is inserted under the focused component row and then loaded from its
    ''' XML.
    ''' </summary>
    Private Sub barBtnPasteOtherProjectData_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnPasteOtherProjectData.ItemClick
        If barBtnPasteOtherProjectData.Visibility = BarItemVisibility.Never OrElse Not barBtnPasteOtherProjectData.Enabled Then
            Return
        End If
        Dim focusItem As AzData.PhysicalQuantity = tlPhysicalQuantity.GetFocusedRow()
        If focusItem Is Nothing OrElse Not focusItem.IsComponentData Then
            Return
        End If

        ' Starts at 0 and is compared later with the number of inserted rows, so the
        ' partial-success message depends on GetComponentFromClipboard filling it in.
        Dim componentCount As Integer = 0

        Dim components As KeyValuePair(Of AzComponent, XElement)() = GetComponentFromClipboard(componentCount)
        If components Is Nothing Then
            Return
        End If

        Dim newItems As New List(Of AzData.PhysicalQuantity)

        For Each comp As KeyValuePair(Of AzComponent, XElement) In components
            ' A Nothing result is skipped without counting as an error; it shows up only in the
            ' ignored total.
            Dim newItem As AzData.PhysicalQuantity = _physicalQuantityItem.InsertPhysicalQuantity(focusItem, True, comp.Key)
            If newItem Is Nothing Then Continue For

            '限制粘贴的实物量必须为空的，否则可能会有自定义的构件
            If Not String.IsNullOrEmpty(newItem.Formula) OrElse Not String.IsNullOrEmpty(newItem.Multiple) Then
                ' Rows that already have a formula or a multiple are left out of newItems and are
                ' not overwritten by the XML, so they are counted as ignored.
                Continue For
            End If

            ' Loads the copied row data from the pair's XML element into the row just created for
            ' its component.
            newItem.DeserializeFromXmlNode(comp.Value)

            newItems.Add(newItem)
        Next

        ' When every pair was skipped, the tree is not refreshed and only the explanation is
        ' shown.
        If newItems.Count = 0 Then
            MessageBox.Show(Me, "无法粘贴构件，因为当前系统已存在属性一样的相同构件，可直接修改对应构件的计算式；或者当前分项工程不支持所复制的构件！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        RefreshData(False)

        '选中
        tlPhysicalQuantity.FocusedNode = tlPhysicalQuantity.FindNodeByKeyID(newItems(0).ID)
        ' After focusing the first new row, marks every new row that has a node as selected; rows
        ' without a node are skipped without error.
        For Each item As AzData.PhysicalQuantity In newItems
            Dim node As TreeListNode = tlPhysicalQuantity.FindNodeByKeyID(item.ID)
            If node IsNot Nothing Then
                node.Selected = True
            End If
        Next

        '修正成功提示
        If componentCount > newItems.Count Then
            ' Example: 6 components read and 4 rows pasted give a message of 6 total, 4 pasted and
            ' 2 ignored.
            MessageBox.Show(Me, Space(7) + "剪切板上数据共" + componentCount.ToString() + "项，成功粘贴" + newItems.Count.ToString() + "项，忽略" + (componentCount - newItems.Count).ToString() + "项，忽略原因为当前系统已存在属性一样的相同构件，可直接修改对应构件的计算式；或当前分项不支持该类型的构件！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If
    End Sub

End Class
End Namespace
