' Edits the wiring-layout rows stored with a Revit document and applies them to model elements.
' The rows live in _listViewItems, which is also the grid's data source. They are loaded from the
' document's data storage, or from a JSON config file when storage is empty, and edits, imports
' and deletes write them back. Model changes run in lambdas or methods handed to
' ExterEventHandler.Raise, so they execute later in the Revit API context, not in the click
' handler, each in its own transaction. Layout buttons set the target element class, then
' ExecuteLayout repeatedly lets the user pick elements and passes them, with the checked rows, to
' LayoutLinesBLL.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports AZCommInit.CommInit
Imports Newtonsoft.Json
Imports RevitDevHelper
Imports WelreMex

Public Class ConduitLinesForm
    Private _doc As Document
    Private _dsBll As DataStorageBLL
    ''' <summary>
    ''' One list is shared by the grid, as its DataSource, and by every handler. Handlers change it
    ''' in place and call RefreshDataSource, so it must not be swapped for a new list after load.
    ''' </summary>
    Private _listViewItems As List(Of ConduitLineItem)
    Private _layoutBll As LayoutLinesBLL
    ''' <summary>
    ''' Class label passed to LinesLayoutElementFilter. Each layout button sets it before raising
    ''' ExecuteLayout, so the pick filter matches the button pressed.
    ''' </summary>
    Private _targetElemClass As String = "桥架"
    ''' <summary>
    ''' Row name before a Name edit. CellValueChanging captures it and CellValueChanged consumes it.
    ''' </summary>
    Private _OriginName As String = String.Empty
    ''' <summary>
    ''' Shared, so the cover option survives closing and reopening the form within the running
    ''' process. Load copies it into the checkbox and CheckedChanged writes it back.
    ''' </summary>
    Private Shared _IsCover As Boolean = False
    Public Sub New(doc As Document)
        InitializeComponent()
        _doc = doc
        _dsBll = New DataStorageBLL(doc)
        _layoutBll = New LayoutLinesBLL(doc)
    End Sub


    Private Sub ConduitLinesForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        gdcLinesLayout.DataSource = GetLinesLayoutData(_dsBll)
        chkIsCover.Checked = _IsCover
    End Sub

    Private Function GetLinesLayoutData(dsbll As DataStorageBLL)
        Using ts As New Transaction(_doc)
            ts.Start("get data")
            ' The storage read runs inside its own transaction, which is committed before the
            ' fallback check.
            _listViewItems = RvtDB.GetDataFromDataStorage(Of List(Of ConduitLineItem))(dsbll, DataStorageType.ConduitLinesLayout)
            ts.Commit()

            ' Absent or empty stored data falls back to the JSON config file, and SaveData queues
            ' a write so the document holds those defaults afterwards. If the file is missing too,
            ' the grid starts empty.
            If _listViewItems Is Nothing OrElse _listViewItems.Count = 0 Then
                _listViewItems = GetDataFromFile()

                SaveData()
            End If

            For Each item In _listViewItems
                ' Rows without a LinesLength get one from ResetLinesLength(True). This covers both
                ' stored and file-loaded rows.
                If String.IsNullOrEmpty(item.LinesLength) Then item.ResetLinesLength(True)
            Next

            Return _listViewItems
        End Using
    End Function

    Private Function GetDataFromFile() As List(Of ConduitLineItem)
        'get data from file
        Dim configPath = Path.Combine(App.RootPath, "PropertyConfig\\" + "LayoutConfig.json")
        If File.Exists(configPath) Then
            Dim conduitConfigJson As String = File.ReadAllText(configPath)
            Dim conduitItems = JsonConvert.DeserializeObject(Of List(Of ConduitLineItem))(conduitConfigJson)
            If conduitItems IsNot Nothing AndAlso conduitItems.Count > 0 Then
                Return conduitItems
            Else
                Return New List(Of ConduitLineItem)
            End If
        Else
            Return New List(Of ConduitLineItem)
        End If
    End Function


    ''' <summary>
    ''' 判断列表中是否已存在
    ''' </summary>
    ''' <param name="item"></param>
    ''' <returns></returns>
    Private Function IsItemExists(item As ConduitLineItem)
        ' The comparison is exact and case-sensitive, the same rule the grid's Name validator
        ' applies.
        Return _listViewItems.Exists(Function(i) i.Name.Equals(item.Name))
    End Function
    ''' <summary>
    ''' 点击“新增”按钮，在DataGridView控件中新增一条记录
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' New names continue the DLn series, and only names that are exactly DL plus digits count.
        ' For example, DL1, DL3 and Cable5 give a maximum of 3 and a new row DL4; with no match
        ' the first row is DL1.
        Dim pattern = "^DL\d+$" '正则表达式，判断名字格式，DL加数字
        Dim regex = New Regex(pattern)
        Dim names = From i In _listViewItems Where regex.IsMatch(i.Name) Select i.Name.Replace("DL", "")
        Dim maxIndex = 0
        If names IsNot Nothing AndAlso names.Count > 0 Then
            maxIndex = names.Max(Function(s) Integer.Parse(s))
        End If

        ' Defaults are one line, scale 1.0, section area 2.5, and 自动匹配 for both LinesLength and
        ' WeakStrongElec.
        Dim item = New ConduitLineItem() With {.Name = "DL" + (maxIndex + 1).ToString,
                                                    .LineCount = 1,
                                                    .LinesLength = "自动匹配",
                                                    .Scale = 1.0,
                                                    .WeakStrongElec = "自动匹配",
                                                    .SectionArea = 2.5}
        Dim isExists = IsItemExists(item)
        If CBool(isExists) Then
            MessageBox.Show("已存在名称为【" + item.Name + "】的项")
            Return
        End If
        ' The row is only added to the list. The document is written when a later cell edit,
        ' another saving action, or closing the form calls for it.
        _listViewItems.Add(item)
        gdcLinesLayout.RefreshDataSource()
    End Sub

    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        Dim selectRow As ConduitLineItem = gvLinesLayout.GetFocusedRow()
        If selectRow Is Nothing Then Return
        Dim parsedIndex As Integer
        ' Copies are numbered as suffixes of the focused row's name. For DL2 with existing DL2_1,
        ' DL2_3 and DL2_x, TryParse drops x, the maximum is 3, and the copy is DL2_4.
        Dim names = From i In _listViewItems Where i.Name.StartsWith(selectRow.Name + "_") Select i.Name.Replace(selectRow.Name + "_", "")
        Dim selectIndex = 0
        If names IsNot Nothing AndAlso names.Count > 0 Then
            Dim newNames = names.Where(Function(s) Int32.TryParse(s, parsedIndex))
            If newNames.Any() Then
                selectIndex = newNames.Max(Function(s) Integer.Parse(s))
            End If
        End If

        ' Every field except the name is taken from the focused row, including LinesLength, so the
        ' copy's length is not recomputed.
        Dim item = New ConduitLineItem() With {.Name = selectRow.Name + "_" & (selectIndex + 1),
                                                    .LineCount = selectRow.LineCount,
                                                    .Scale = selectRow.Scale,
                                                    .WeakStrongElec = selectRow.WeakStrongElec,
                                                    .Specification = selectRow.Specification,
                                                    .LinesLength = selectRow.LinesLength,
                                                    .ClassType = selectRow.ClassType,
                                                    .SectionArea = selectRow.SectionArea}

        Dim isExists = IsItemExists(item)
        If CBool(isExists) Then
            MessageBox.Show("已存在名称为【" + item.Name + "】的项")
            Return
        End If

        _listViewItems.Add(item)
        gdcLinesLayout.RefreshDataSource()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' Row handles are captured now, but they are resolved to items with GetRow only when the
        ' external event runs.
        Dim selectedRows As Integer() = gvLinesLayout.GetSelectedRows()
        If selectedRows.Count > 0 Then
            RevitData.SendEscToRevit()
            ExterEventHandler.Raise(
                Sub(uiapp As UIApplication)
                    ' The button is disabled only while the queued deletion itself runs.
                    btnDelete.Enabled = False

                    Using ts As New Transaction(_doc)
                        ts.Start("delete layout info")
                        Dim items = New List(Of ConduitLineItem)
                        For Each row In selectedRows
                            Dim item As ConduitLineItem = gvLinesLayout.GetRow(row)
                            items.Add(item)
                        Next

                        ' Layout data is removed from the model first. The same item instances are
                        ' then dropped from the list by reference and the trimmed list is stored.
                        ' All of this happens in one transaction, so model and storage commit
                        ' together.
                        _layoutBll.DeleteLayoutInfo(items)

                        _listViewItems.RemoveAll(Function(v) items.Contains(v))
                        RvtDB.SetDataToDataStorage(_dsBll, DataStorageType.ConduitLinesLayout, _listViewItems)

                        Dim status = ts.Commit()
                    End Using
                    btnDelete.Enabled = True
                    gdcLinesLayout.RefreshDataSource()
                End Sub)

        End If
    End Sub

    Private Sub ConduitLinesForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing queues a final save, which is skipped, with a message, when any row lacks
        ' WeakStrongElec.
        SaveData()
    End Sub

    Private Sub SaveData()
        ' The completeness check runs here on the UI thread; the write happens later inside the
        ' external event.
        If IsDataNull() Then Return
        RevitData.SendEscToRevit()
        ExterEventHandler.Raise(Sub(uiapp As UIApplication)
                                    If _listViewItems IsNot Nothing Then
                                        Using ts As New Transaction(_doc)
                                            ts.Start("save data")
                                            RvtDB.SetDataToDataStorage(_dsBll, DataStorageType.ConduitLinesLayout, _listViewItems)
                                            ts.Commit()
                                        End Using
                                    End If
                                End Sub)
    End Sub

    ''' <summary>
    ''' 执行回路配线
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnLoopExecute_Click(sender As Object, e As EventArgs) Handles btnLoopExecute.Click
        ' Loop layout needs checked rows and complete data before LoopLayoutForm is shown. The
        ' dialog's HashLoopIds then choose which loops receive the rows.
        Dim selectedRows As Integer() = gvLinesLayout.GetSelectedRows()
        If selectedRows.Count = 0 Then
            MessageBox.Show("未勾选任何配线！")
        Else
            If IsDataNull() Then Return

            Dim loopFm = New LoopLayoutForm()
            If loopFm.ShowDialog(Me) = DialogResult.OK Then

                RevitData.SendEscToRevit()
                ExterEventHandler.Raise(Sub(uiapp As UIApplication)
                                            Using ts As New Transaction(_doc)
                                                ts.Start("loop layout")
                                                Dim items1 = New List(Of ConduitLineItem)
                                                For Each row In selectedRows
                                                    Dim item1 As ConduitLineItem = gvLinesLayout.GetRow(row)
                                                    items1.Add(item1)
                                                Next

                                                ' chkIsCover.Checked is read when the event runs,
                                                ' not when the button was clicked.
                                                _layoutBll.SetLayoutListByLoops(loopFm.HashLoopIds, items1, chkIsCover.Checked)
                                                ts.Commit()
                                            End Using
                                            ' The status label appears after commit, and the
                                            ' Timer's next tick hides it again.
                                            lblStatus.Visible = True
                                            Timer.Enabled = True
                                        End Sub)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 桥架配线
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnExecuteLayout_Click(sender As Object, e As EventArgs) Handles btnExecuteLayout.Click
        ' The cable-tray, conduit and cable-trench buttons differ only in the class label set here
        ' and, for trenches, an extra warning. All three share ExecuteLayout.
        _targetElemClass = "桥架"
        Dim selectedRows As Integer() = gvLinesLayout.GetSelectedRows()
        If selectedRows.Count = 0 Then
            MessageBox.Show("未勾选任何配线！")
        Else
            RevitData.SendEscToRevit()
            ExterEventHandler.Raise(AddressOf ExecuteLayout)
        End If
    End Sub

    ''' <summary>
    ''' 配管配线
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnConduitExecute_Click(sender As Object, e As EventArgs) Handles btnConduitExecute.Click
        _targetElemClass = "配管"
        Dim selectedRows As Integer() = gvLinesLayout.GetSelectedRows()
        If selectedRows.Count = 0 Then
            MessageBox.Show("未勾选任何配线！")
        Else
            RevitData.SendEscToRevit()
            ExterEventHandler.Raise(AddressOf ExecuteLayout)
        End If
    End Sub

    ''' <summary>
    ''' 电缆沟配线
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnCableChannel_Click(sender As Object, e As EventArgs) Handles btnCableChannel.Click
        _targetElemClass = "电缆沟"
        Dim selectedRows As Integer() = gvLinesLayout.GetSelectedRows()
        If selectedRows.Count = 0 Then
            MessageBox.Show("未勾选任何配线！")
        Else
            Dim list = New List(Of ConduitLineItem)
            For Each row In selectedRows
                Dim item As ConduitLineItem = gvLinesLayout.GetRow(row)
                list.Add(item)
            Next
            ' Any checked row whose WeakStrongElec is still 自动匹配 triggers a Yes/No prompt, and No
            ' cancels the layout.
            Dim targetConduitLine As ConduitLineItem = list.FirstOrDefault(Function(i) i.WeakStrongElec.Equals("自动匹配"))
            If targetConduitLine IsNot Nothing Then
                Dim warningResult = MessageBox.Show("电缆沟配线专业设置为【自动匹配】时，将无法出量，是否继续配线？", "提示", MessageBoxButtons.YesNo)
                If warningResult = DialogResult.No Then Return
            End If
            RevitData.SendEscToRevit()
            ExterEventHandler.Raise(AddressOf ExecuteLayout)
        End If
    End Sub

    ''' <summary>
    ''' Picks elements filtered by _targetElemClass and applies the checked rows to each one. It
    ''' then calls itself so the user can wire batch after batch. Each batch commits its own
    ''' transaction before the next pick, and cancelling the pick ends the chain.
    ''' </summary>
    Private Sub ExecuteLayout(uiapp As UIApplication)
        ' Runs on every pass, so incomplete data also stops the chain.
        If IsDataNull() Then Return
        Dim references As IList(Of Reference)
        ' PickObjects throws when the user cancels the selection, and the catch turns that into
        ' the end of the loop. Finally hides the status label and stops the timer on every pass,
        ' including the last.
        Try
            references = uiapp.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New LinesLayoutElementFilter(_targetElemClass), "框选需要配线的构件")
        Catch ex As Exception
            Return
        Finally
            lblStatus.Visible = False
            Timer.Enabled = False
        End Try

        ' Checked rows are re-read after each pick, so the current checks apply to each new batch.
        Dim selectedRows As Integer() = gvLinesLayout.GetSelectedRows()
        Dim items = New List(Of ConduitLineItem)
        For Each row In selectedRows
            Dim item As ConduitLineItem = gvLinesLayout.GetRow(row)
            items.Add(item)
        Next

        ' An empty pick skips the transaction, but the method still loops back for another pick.
        If references IsNot Nothing AndAlso references.Count > 0 Then
            Using t As New Transaction(_doc)
                t.Start("conduit layout")
                For Each re As Reference In references
                    Dim e As Element = _doc.GetElement(re)
                    Dim conduitColl = PropertyOperate.GetPropertyValueToDictionary(e)
                    ' Each picked element receives every checked item, and the cover flag is read
                    ' again on each pass.
                    _layoutBll.SetLayoutList(e, items, chkIsCover.Checked)
                Next
                t.Commit()
            End Using
            lblStatus.Visible = True
            Timer.Enabled = True
        End If

        'recursion operation
        ExecuteLayout(uiapp)

    End Sub

    ''' <summary>
    ''' DataGridView在编辑验证完成时触发，主要用于验证名称是否唯一
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub gvLinesLayout_ValidatingEditor(sender As Object, e As BaseContainerValidateEditorEventArgs) Handles gvLinesLayout.ValidatingEditor
        ' A Name must be non-empty and unique, while WeakStrongElec only has to be non-empty.
        ' Other columns pass without checks.
        If gvLinesLayout.FocusedColumn.FieldName.Equals("Name") Then
            If String.IsNullOrEmpty(e.Value) Then
                e.Valid = False
                e.ErrorText = "名称不能为空"
            Else
                ' Keeping the current value is accepted so a row does not collide with itself. For
                ' example, re-entering DL2 on the DL2 row is valid, but typing DL3 while another
                ' row is DL3 is rejected.
                If gvLinesLayout.FocusedValue().Equals(e.Value) Then
                    e.Valid = True
                Else
                    Dim isExists = _listViewItems.Exists(Function(i) i.Name.Equals(e.Value))
                    If isExists Then
                        e.Valid = False
                        e.ErrorText = "重复名称【" + e.Value + "】"
                    Else
                        e.Valid = True
                    End If
                End If
            End If
        ElseIf gvLinesLayout.FocusedColumn.FieldName.Equals("WeakStrongElec") Then
            If String.IsNullOrEmpty(e.Value) Then
                e.Valid = False
                e.ErrorText = "专业不能为空"
            Else
                e.Valid = True
            End If
        End If

    End Sub

    Private Sub gvLinesLayout_CellValueChanging(sender As Object, e As CellValueChangedEventArgs) Handles gvLinesLayout.CellValueChanging
        If e.Column.FieldName.Equals("Name") Then
            ' This fires before the new value is committed, so the focused row still holds the old
            ' name needed for the rename below.
            Dim [select] As ConduitLineItem = gvLinesLayout.GetFocusedRow()
            _OriginName = [select].Name
        End If
    End Sub

    ''' <summary>
    ''' Every committed cell edit rewrites the whole list to storage. A rename also passes
    ''' UpdateLayoutInfo the old name captured in CellValueChanging, along with the renamed item.
    ''' </summary>
    Private Sub gvLinesLayout_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles gvLinesLayout.CellValueChanged
        Dim select1 As ConduitLineItem = gvLinesLayout.GetFocusedRow()
        ' Changing LineCount recomputes LinesLength with ResetLinesLength(True) before the grid
        ' refreshes.
        If e.Column.FieldName.Equals("LineCount") Then
            select1.ResetLinesLength(True)
            gdcLinesLayout.RefreshDataSource()
        End If

        RevitData.SendEscToRevit()
        ExterEventHandler.Raise(Sub(uiapp As UIApplication)
                                    Using ts As New Transaction(_doc)
                                        ts.Start("update layout")
                                        If e.Column.FieldName.Equals("Name") Then
                                            _layoutBll.UpdateLayoutInfo(select1, _OriginName)
                                        End If

                                        RvtDB.SetDataToDataStorage(_dsBll, DataStorageType.ConduitLinesLayout, _listViewItems)
                                        Dim status = ts.Commit()
                                    End Using
                                End Sub)
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        If Not String.IsNullOrEmpty(txtSearchKeyWord.Text) Then
            ' Single quotes are doubled so the keyword stays inside the filter's string literal,
            ' and the % wildcards make it a substring match on Name. An empty keyword leaves the
            ' current filter in place.
            gvLinesLayout.Columns("Name").FilterInfo = (New DevExpress.XtraGrid.Columns.ColumnFilterInfo("(Name) Like '%" + txtSearchKeyWord.Text.Replace("'", "''") + "%'"))
        End If
    End Sub

    Private Sub btnResetSearch_Click(sender As Object, e As EventArgs) Handles btnResetSearch.Click
        ' Removes only the Name filter that the search sets.
        gvLinesLayout.Columns("Name").ClearFilter()
    End Sub

    Private Sub btnMultiEdit_Click(sender As Object, e As EventArgs) Handles btnMultiEdit.Click
        Dim selectedRows As Integer() = gvLinesLayout.GetSelectedRows()
        If selectedRows.Count = 0 Then
            MessageBox.Show("未勾选需要批量修改的行")
        Else
            ' LayoutMultiEditForm receives MultiEdit as a callback. On OK, the dialog's
            ' ConduitItem is applied once more through the same method.
            Dim layoutmltFm As New LayoutMultiEditForm(AddressOf MultiEdit)
            If layoutmltFm.ShowDialog(Me) = DialogResult.OK Then
                MultiEdit(layoutmltFm.ConduitItem)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Template fields act as optional overrides: a zero or negative number, or an empty string,
    ''' leaves the row's value. For example, LineCount 0 with Scale 2 changes only Scale.
    ''' LinesLength is never copied; it is recomputed with ResetLinesLength(False) for each checked
    ''' row, and the list is then saved.
    ''' </summary>
    Public Sub MultiEdit(tempItem As ConduitLineItem)
        Dim selectedRows As Integer() = gvLinesLayout.GetSelectedRows()
        For Each row As Integer In selectedRows
            Dim item As ConduitLineItem = gvLinesLayout.GetRow(row)

            If tempItem.LineCount > 0 Then item.LineCount = tempItem.LineCount
            If tempItem.Scale > 0 Then item.Scale = tempItem.Scale
            If Not String.IsNullOrEmpty(tempItem.WeakStrongElec) Then item.WeakStrongElec = tempItem.WeakStrongElec
            If Not String.IsNullOrEmpty(tempItem.Specification) Then item.Specification = tempItem.Specification
            If Not String.IsNullOrEmpty(tempItem.ClassType) Then item.ClassType = tempItem.ClassType
            If tempItem.SectionArea > 0 Then item.SectionArea = tempItem.SectionArea

            item.ResetLinesLength(False)
        Next

        gdcLinesLayout.RefreshDataSource()
        SaveData()
    End Sub

    Private Sub btnInput_Click(sender As Object, e As EventArgs) Handles btnInput.Click
        Dim impFolder = New OpenFileDialog()
        impFolder.Title = "导入配置"
        impFolder.Filter = "*.json|*.JSON"
        If impFolder.ShowDialog = DialogResult.OK Then
            Dim conduitConfigPath = impFolder.FileName.ToString()
            Dim conduitItems As List(Of ConduitLineItem)
            Try
                ' An unreadable file or invalid JSON ends the import silently and leaves the rows
                ' untouched.
                Dim conduitConfigBuffer = File.ReadAllText(conduitConfigPath)
                conduitItems = JsonConvert.DeserializeObject(Of List(Of ConduitLineItem))(conduitConfigBuffer)
            Catch ex As Exception
                Return
            End Try

            ' A null or empty result keeps the current rows. Otherwise the list is refilled in
            ' place so the grid's DataSource reference stays valid, and the new rows are saved.
            If conduitItems IsNot Nothing AndAlso conduitItems.Count > 0 Then
                _listViewItems.Clear()
                _listViewItems.AddRange(conduitItems)

                SaveData()
                gdcLinesLayout.RefreshDataSource()
            End If
        End If
    End Sub

    Private Sub btnOutPut_Click(sender As Object, e As EventArgs) Handles btnOutPut.Click
        ' Export is refused while any row lacks WeakStrongElec, and nothing is written when the
        ' list is empty.
        If IsDataNull() Then Return

        Dim exportFile = New SaveFileDialog
        exportFile.Title = "导出数据"
        exportFile.Filter = "*.json|*.JSON"
        exportFile.FileName = "配线配置"
        If exportFile.ShowDialog() = DialogResult.OK Then
            Dim outputFilePath = exportFile.FileName.ToString()
            If _listViewItems IsNot Nothing AndAlso _listViewItems.Count > 0 Then
                ' Uses default Json.NET settings, the same settings the import and config loading
                ' use to read it back.
                Dim layoutJson As String = JsonConvert.SerializeObject(_listViewItems)
                File.WriteAllText(outputFilePath, layoutJson)
            End If
        End If
    End Sub

    Private Function IsDataNull() As Boolean
        ' True when at least one row has an empty WeakStrongElec, and an empty list gives False.
        ' The message is shown here, so callers only need to return.
        Dim isEmpty = _listViewItems.Exists(Function(i) String.IsNullOrEmpty(i.WeakStrongElec))
        If isEmpty Then
            MessageBox.Show("专业不能为空")
        End If
        Return isEmpty
    End Function

    Private Sub Timer_Tick(sender As Object, e As EventArgs) Handles Timer.Tick
        lblStatus.Visible = False
        ' Stopping the timer here makes it fire once after each layout that showed the label.
        Timer.Enabled = False
    End Sub

    Private Sub btnLinesLength_Click(sender As Object, e As EventArgs) Handles btnLinesLength.Click
        ' Works on the focused row, not the checked rows, and the grid refreshes only when the
        ' dialog returns OK.
        Dim select1 As ConduitLineItem = gvLinesLayout.GetFocusedRow()
        Dim length1 = New LinesLengthSettingForm(select1)
        If length1.ShowDialog(Me) = DialogResult.OK Then gdcLinesLayout.RefreshDataSource()
    End Sub

    Private Sub chkIsCover_CheckedChanged(sender As Object, e As EventArgs) Handles chkIsCover.CheckedChanged
        _IsCover = chkIsCover.Checked
    End Sub

    Private Sub btnRevertSelect_Click(sender As Object, e As EventArgs) Handles btnRevertSelect.Click
        Dim focusRow As ConduitLineItem = gvLinesLayout.GetFocusedRow()
        ' Uses the focused row rather than the checked rows, as the tooltip below tells the user.
        _layoutBll.SelectLayoutElements(focusRow)
    End Sub

    Private Sub btnRevertSelect_MouseHover(sender As Object, e As EventArgs) Handles btnRevertSelect.MouseHover
        ToolTip1.SetToolTip(btnRevertSelect, "反查当前选择项（焦点所在行，非勾选项）")
    End Sub
End Class
