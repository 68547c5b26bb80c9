' Builds a new name for each chosen column, wall, beam or door/window from an ordered list of its
' parameter values, then hands the results to ElementReplaceBLL and shows a ParamsReportForm. The
' radio buttons set _targetType and reload that type's saved parameter list into the tree. The
' parameter dialog and the move buttons change the tree, and after each change RefreshParamsOrder
' copies the tree order into _listOrderParams and a shared per-type dictionary. Elements come
' either from chosen levels or from picking in the model, and in both cases the work runs inside
' an ExterEventHandler.Raise callback. ReplaceElements then names each element through
' ConstructName.
Imports DevExpress.XtraTreeList.Nodes
Imports RevitDevHelper
Imports System.Text
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports ComponentFunctionLib
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Text.RegularExpressions
Public Class ElementReplaceByParamsForm

    ''' <summary>
    ''' Both values are read from App.RvtData once, when the form instance is created, so they stay
    ''' fixed for the form's lifetime.
    ''' </summary>
    Private doc As Document = App.RvtData.Doc
    Private uiDoc As UIDocument = App.RvtData.UIDoc
    ''' <summary>
    ''' Starts at 柱, so the column categories are used until another radio button raises its
    ''' CheckedChanged event.
    ''' </summary>
    Private _targetType As TargetType = TargetType.柱
    ''' <summary>
    ''' Serves as the tree's data source, bound in the Load handler, and is refilled in place rather
    ''' than replaced so the binding stays on this same list.
    ''' </summary>
    Public ReadOnly ListParams As New List(Of TreeNodeItem)
    ''' <summary>
    ''' Holds the parameters in the order the tree currently shows them, and this is the order
    ''' ConstructName joins values in; picking is refused while it is empty.
    ''' </summary>
    Private ReadOnly _listOrderParams As New List(Of TreeNodeItem)
    ''' <summary>
    ''' Shared across every instance of the form, so each target type's last parameter order is
    ''' still there when the form is opened again in the same session.
    ''' </summary>
    Private Shared _dicTypeParams As New Dictionary(Of TargetType, List(Of TreeNodeItem))

    Private Sub ElementReplaceByParamsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.treeParams.DataSource = ListParams
        Me.ToolTip1.SetToolTip(btnSelectParam, "参数选择")
        Me.ToolTip1.SetToolTip(btnUp, "上移")
        Me.ToolTip1.SetToolTip(btnDown, "下移")
        Me.ToolTip1.SetToolTip(btnMoveTop, "置顶")
        Me.ToolTip1.SetToolTip(btnMoveBottom, "置底")
    End Sub

    ''' <summary>
    ''' Gathers every element of the current target type and passes them to ParametersSelectForm,
    ''' with the current list pre-checked; on OK the checked nodes replace the list and the new
    ''' order is stored.
    ''' </summary>
    Private Sub btnSelectParam_Click(sender As Object, e As EventArgs) Handles btnSelectParam.Click
        Dim elemtens As List(Of Element) = Nothing
        ' If no branch matches, elemtens stays Nothing and is passed to the dialog as is.
        If _targetType = TargetType.柱 Then
            Dim listCt1 As New List(Of BuiltInCategory)
            listCt1.Add(BuiltInCategory.OST_Columns)
            listCt1.Add(BuiltInCategory.OST_StructuralColumns)
            Dim cateType1 As ElementMulticategoryFilter = New ElementMulticategoryFilter(listCt1)
            Dim collector As FilteredElementCollector = (New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance))).WherePasses(cateType1)
            elemtens = collector.ToElements
        ElseIf _targetType = TargetType.墙 Then
            Dim collector As FilteredElementCollector = (New FilteredElementCollector(doc).OfClass(GetType(Wall)))
            elemtens = collector.ToElements
        ElseIf _targetType = TargetType.梁 Then
            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc) _
                .OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming)
            elemtens = collector.ToElements
        ElseIf _targetType = TargetType.门窗 Then
            Dim listCategoryValue3 As New List(Of BuiltInCategory)
            listCategoryValue3.Add(BuiltInCategory.OST_Doors)
            listCategoryValue3.Add(BuiltInCategory.OST_Windows)
            Dim cateType3 As ElementMulticategoryFilter = New ElementMulticategoryFilter(listCategoryValue3)
            Dim collector As FilteredElementCollector = (New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance))).WherePasses(cateType3)
            elemtens = collector.ToElements
        End If
        Dim dialog As ParametersSelectForm = New ParametersSelectForm(doc, elemtens)
        dialog.Owner = Me
        dialog.ListCheckNode.AddRange(ListParams)
        If dialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The list is cleared and refilled instead of being reassigned, because the field is
            ' ReadOnly and is the tree's bound data source.
            ListParams.Clear()
            ListParams.AddRange(dialog.ListCheckNode)
            Me.treeParams.RefreshDataSource()
            RefreshParamsOrder()
        End If
    End Sub

    ''' <summary>
    ''' Maps whichever radio button is checked to _targetType; if none is checked, the previous
    ''' value is kept.
    ''' </summary>
    Private Sub RefreshCheck()
        If Me.rdoPole.Checked Then
            Me._targetType = TargetType.柱
        ElseIf Me.rdoWall.Checked Then
            Me._targetType = TargetType.墙
        ElseIf Me.rdoBeam.Checked Then
            Me._targetType = TargetType.梁
        ElseIf Me.rdoDoor.Checked Then
            Me._targetType = TargetType.门窗
        End If
    End Sub

    ''' <summary>
    ''' Reads the order from the tree rather than from ListParams, because MoveNode reorders tree
    ''' nodes without touching the bound list.
    ''' </summary>
    Private Sub RefreshParamsOrder()
        _listOrderParams.Clear()
        If Me.treeParams.DataSource Is Nothing Then
            _listOrderParams.AddRange(ListParams)
        Else
            ' GetNodeList walks the nodes in display order, so _listOrderParams matches what the
            ' user sees, including moves.
            For Each node As TreeListNode In Me.treeParams.GetNodeList
                Dim item = Me.treeParams.GetDataRecordByNode(node)
                _listOrderParams.Add(item)
            Next
        End If
        ' A copy is stored rather than _listOrderParams itself, so the next Clear of that field
        ' does not empty the saved entry.
        If _dicTypeParams.ContainsKey(_targetType) Then
            _dicTypeParams.Item(_targetType).Clear()
            _dicTypeParams.Item(_targetType).AddRange(_listOrderParams)
        Else
            Dim listTemp As New List(Of TreeNodeItem)
            listTemp.AddRange(_listOrderParams)
            _dicTypeParams.Add(_targetType, listTemp)
        End If
    End Sub

    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        MoveNode(True)
        RefreshParamsOrder()
    End Sub

    Private Sub btnDown_Click(sender As Object, e As EventArgs) Handles btnDown.Click
        MoveNode(False)
        RefreshParamsOrder()
    End Sub

    Private Sub btnMoveTop_Click(sender As Object, e As EventArgs) Handles btnMoveTop.Click
        MoveNode(True, True)
        RefreshParamsOrder()
    End Sub

    Private Sub btnMoveBottom_Click(sender As Object, e As EventArgs) Handles btnMoveBottom.Click
        MoveNode(False, True)
        RefreshParamsOrder()
    End Sub

    ''' <summary>
    ''' isUp picks the direction, and isMax jumps to the first or last position instead of moving by
    ''' one step.
    ''' </summary>
    Private Sub MoveNode(ByVal isUp As Boolean, Optional ByVal isMax As Boolean = False)
        Dim node As TreeListNode = Me.treeParams.FocusedNode
        If node IsNot Nothing Then
            If isUp Then
                If isMax Then
                    Me.treeParams.SetNodeIndex(node, 0)
                Else
                    If node.PrevNode IsNot Nothing Then
                        ' Taking the previous node's index swaps the two nodes. For example, with
                        ' A, B, C and C focused, C takes index 1, giving A, C, B.
                        Me.treeParams.SetNodeIndex(node, Me.treeParams.GetNodeIndex(node.PrevNode))
                    End If
                End If
            Else
                If isMax Then
                    ' AllNodesCount - 1 is the last index; with three nodes the focused node goes
                    ' to index 2.
                    Me.treeParams.SetNodeIndex(node, Me.treeParams.AllNodesCount - 1)
                Else
                    If node.NextNode IsNot Nothing Then
                        Me.treeParams.SetNodeIndex(node, Me.treeParams.GetNodeIndex(node.NextNode))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rejects a link text that contains characters outside the allowed set. The same pattern is
    ''' applied to the finished names in ReplaceElements.
    ''' </summary>
    Private Sub txtLinkChar_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtLinkChar.Validating
        If Not String.IsNullOrEmpty(txtLinkChar.Text) Then
            ' The allowed set is ASCII letters and digits, the listed ASCII and full-width
            ' punctuation, whitespace and the CJK unified ideograph range.
            If Not System.Text.RegularExpressions.Regex.IsMatch(txtLinkChar.Text, "^[A-Za-z0-9-+*_：()（）【】"""".，。《》= &^%$#@!\/\ue002\s\u4E00-\u9FA5]+$") Then
                ' Cancelling keeps focus in the text box, and the text is then reset to "-" so the
                ' user is not left with the rejected value.
                e.Cancel = True
                MessageBox.Show("无效字符！", "提示")
                txtLinkChar.Text = "-"
            End If
        End If
    End Sub

    ''' <summary>
    ''' LevelSelectForm is given an empty list, and the check below treats that list still being
    ''' empty after the dialog as no level chosen.
    ''' </summary>
    Private Sub btnMulti_Click(sender As Object, e As EventArgs) Handles btnMulti.Click
        Dim listLevels As New List(Of Element)
        Dim levelDialog As New LevelSelectForm(listLevels)
        levelDialog.ShowDialog()
        If listLevels.Count = 0 Then
            MessageBox.Show("标高不能为空！", "提示")
            Exit Sub
        End If
        ' The Revit work runs inside the callback passed to ExterEventHandler.Raise, not directly
        ' in the button handler.
        ExterEventHandler.Raise(
            Sub(uiapp)
                Dim listOrderElemIds = Me.GetElementIdsByLevels(listLevels)
                If listOrderElemIds IsNot Nothing AndAlso listOrderElemIds.Count > 0 Then
                    Me.ReplaceElements(listOrderElemIds)
                Else
                    MessageBox.Show("所选标高未找到相关构件", "提示")
                End If
            End Sub
            )
    End Sub

    Private Sub btnPickObjects_Click(sender As Object, e As EventArgs) Handles btnPickObjects.Click
        ' Nothing happens unless a parameter order exists, so the user is never asked to pick
        ' elements that could not be named.
        If Me._listOrderParams.Count > 0 Then
            ExterEventHandler.Raise(AddressOf PickObjects)
        End If
    End Sub

    ''' <summary>
    ''' Shows a report for a parameter list stored in the document rather than the one currently in
    ''' the form.
    ''' </summary>
    Private Sub btnCheckReport_Click(sender As Object, e As EventArgs) Handles btnCheckReport.Click
        Dim storageBll As New DataStorageBLL(doc)
        ' The storage is looked up with the key "1"; if it is missing, or its stored list is
        ' empty, the click does nothing.
        Dim storage As DataStorage = storageBll.GetDataStorage(CStr(1))
        If storage IsNot Nothing Then
            Dim listStoredParams As List(Of TreeNodeItem) = storage.Get(Of List(Of TreeNodeItem))()
            If listStoredParams IsNot Nothing AndAlso listStoredParams.Count > 0 Then
                ' The form is hidden first and only closed inside the callback, after the report
                ' form has been shown.
                Me.Hide()
                ExterEventHandler.Raise(
                    Sub(uiapp)
                        Dim replaceBll As New ElementReplaceBLL(doc, _targetType)
                        Dim rpForm As New ParamsReportForm(listStoredParams, replaceBll)
                        ' The report is owned by the main window of the running process, so it
                        ' does not depend on this form, which is closed next.
                        Dim hProc = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
                        rpForm.Show(Control.FromHandle(hProc))
                        Me.Close()
                    End Sub
                )
            End If
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Restricts picking to the current target type's classes and categories, then renames whatever
    ''' the user picked.
    ''' </summary>
    Private Sub PickObjects(ByVal uiapp As UIApplication)
        ' The current selection is cleared before picking starts.
        uiDoc.Selection.SetElementIds(New ElementId() {})
        Dim filter As SelectFilter = New SelectFilter
        If _targetType = TargetType.柱 Then
            Dim listCategoryValue0 As New List(Of [Category])
            listCategoryValue0.Add([Category].GetCategory(doc, BuiltInCategory.OST_Columns))
            listCategoryValue0.Add([Category].GetCategory(doc, BuiltInCategory.OST_StructuralColumns))
            filter = New SelectFilter(GetType(FamilyInstance), listCategoryValue0)
        ElseIf _targetType = TargetType.墙 Then
            filter = New SelectFilter
            filter.AddType(GetType(Wall), Nothing)
        ElseIf _targetType = TargetType.梁 Then
            Dim listCategoryValue0 As New List(Of [Category])
            listCategoryValue0.Add([Category].GetCategory(doc, BuiltInCategory.OST_StructuralFraming))
            filter = New SelectFilter(GetType(FamilyInstance), listCategoryValue0)
        ElseIf _targetType = TargetType.门窗 Then
            filter = New SelectFilter
            Dim listCategoryValue2 As New List(Of [Category])
            listCategoryValue2.Add([Category].GetCategory(doc, BuiltInCategory.OST_Doors))
            listCategoryValue2.Add([Category].GetCategory(doc, BuiltInCategory.OST_Windows))
            filter.AddType(GetType(FamilyInstance), listCategoryValue2)
        End If
        Try
            ' Each Reference is reduced to its ElementId, since ReplaceElements works with ids.
            Dim refs As IList(Of Reference) = uiDoc.Selection.PickObjects(ObjectType.Element, filter, "选择构件")
            Dim listElmeId As New List(Of ElementId)
            For Each ref In refs
                listElmeId.Add(ref.ElementId)
            Next
            If listElmeId.Count > 0 Then
                Me.ReplaceElements(listElmeId)
            Else
                MessageBox.Show("所选构件为空", "提示")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns the ids of elements of the current target type whose level parameter points at one
    ''' of the chosen levels; an unmatched type gives Nothing.
    ''' </summary>
    Private Function GetElementIdsByLevels(ByVal listLevels As List(Of Element)) As List(Of ElementId)
        Dim listOrderElemIds As List(Of ElementId) = Nothing
        If _targetType = TargetType.柱 Then
            Dim listCategoryValue0 As New List(Of BuiltInCategory)
            listCategoryValue0.Add(BuiltInCategory.OST_Columns)
            listCategoryValue0.Add(BuiltInCategory.OST_StructuralColumns)
            Dim filter0 As ElementMulticategoryFilter = New ElementMulticategoryFilter(listCategoryValue0)
            Dim listElems = (New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance))).
                WherePasses(filter0).Where(Function(e)
                                               ' Each type reads its level from a differently named
                                               ' instance parameter, looked up by its display name.
                                               Dim p As Parameter = e.LookupParameter("底部标高")
                                               Dim levelId As ElementId = p?.AsElementId
                                               ' An element is kept when the parameter is missing
                                               ' or yields no id, or when the id matches a chosen
                                               ' level's Id.
                                               Return Not (p IsNot Nothing AndAlso levelId IsNot Nothing) OrElse listLevels.Exists(Function(l) l.Id = levelId)
                                           End Function).Select(Function(elem) elem.Id).ToList
            listOrderElemIds = listElems
        ElseIf _targetType = TargetType.墙 Then
            Dim listElems = (New FilteredElementCollector(doc).OfClass(GetType(Wall))).
                OfCategory(BuiltInCategory.OST_Walls).Where(Function(e)
                                                                Dim p As Parameter = e.LookupParameter("底部约束")
                                                                Dim levelId As ElementId = p?.AsElementId
                                                                Return Not (p IsNot Nothing AndAlso levelId IsNot Nothing) OrElse listLevels.Exists(Function(l) l.Id = levelId)
                                                            End Function).
                Select(Function(elem) elem.Id).ToList
            listOrderElemIds = listElems
        ElseIf _targetType = TargetType.梁 Then
            Dim listElems = (New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance))).
                OfCategory(BuiltInCategory.OST_StructuralFraming).Where(Function(e)
                                                                            Dim p As Parameter = e.LookupParameter("参照标高")
                                                                            Dim levelId As ElementId = p?.AsElementId
                                                                            Return Not (p IsNot Nothing AndAlso levelId IsNot Nothing) OrElse listLevels.Exists(Function(l) l.Id = levelId)
                                                                        End Function).
                Select(Function(elem) elem.Id).ToList
            listOrderElemIds = listElems
        ElseIf _targetType = TargetType.门窗 Then
            Dim listCategoryValue2 As New List(Of BuiltInCategory)
            listCategoryValue2.Add(BuiltInCategory.OST_Doors)
            listCategoryValue2.Add(BuiltInCategory.OST_Windows)
            Dim filter2 As ElementMulticategoryFilter = New ElementMulticategoryFilter(listCategoryValue2)
            Dim listElems = (New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance))).
                WherePasses(filter2).Where(Function(e)
                                               Dim p As Parameter = e.LookupParameter("标高")
                                               Dim levelId As ElementId = p?.AsElementId
                                               Return Not (p IsNot Nothing AndAlso levelId IsNot Nothing) OrElse listLevels.Exists(Function(l) l.Id = levelId)
                                           End Function).
                Select(Function(elem) elem.Id).ToList
            listOrderElemIds = listElems
        End If
        Return listOrderElemIds
    End Function

    ''' <summary>
    ''' Builds one ElementReplaceItem per element whose new name is non-empty and matches the
    ''' allowed-character pattern, runs the replace, then closes this form and opens the report.
    ''' </summary>
    Private Sub ReplaceElements(ByVal listElemIds As List(Of ElementId))
        Dim childParam As String = txtLinkChar.Text
        ' Repeats the empty-order check here because the level path reaches this method without
        ' the check in btnPickObjects_Click.
        If _listOrderParams.Count = 0 Then
            TaskDialog.Show("提示", "请先进行参数选择！")
            Exit Sub
        End If
        Dim listReplaceItems As New List(Of ElementReplaceItem)
        For Each elemId As ElementId In listElemIds
            Dim elem As Element = doc.GetElement(elemId)
            Dim newName = Me.ConstructName(elem, _listOrderParams, childParam)
            If Not String.IsNullOrEmpty(newName) Then
                If System.Text.RegularExpressions.Regex.IsMatch(newName, "^[A-Za-z0-9-+*_：()（）【】"""".，。《》= &^%$#@!\/\ue002\s\u4E00-\u9FA5]+$") Then
                    Dim elemType As Element = doc.GetElement(elem.GetTypeId)
                    ' The element id is passed twice, together with the new name and the element's
                    ' current type name.
                    Dim replaceItem = New ElementReplaceItem(elemId, newName, elemType.Name, elemId)
                    listReplaceItems.Add(replaceItem)
                End If
            End If
        Next
        Dim replaceBll As New ElementReplaceBLL(doc, _targetType, listReplaceItems)
        ' All selected ids are passed on, including those skipped above for an empty or rejected
        ' name.
        replaceBll.ListSelectedIds.AddRange(listElemIds)
        replaceBll.ExecuteReplace()
        ' The form is closed before the report is created, which is why the report is given the
        ' process main window as its owner.
        Me.Close()
        Dim rpForm As New ParamsReportForm(replaceBll, _listOrderParams)
        Dim hProc = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        rpForm.Show(Control.FromHandle(hProc))
    End Sub

    ''' <summary>
    ''' Joins the non-empty string values of the listed parameters in list order, putting linkChar
    ''' after each one and then trimming it from the end.
    ''' </summary>
    Private Function ConstructName(ByVal elem As Element, ByVal listParamItems As List(Of TreeNodeItem), ByVal linkChar As String) As String
        Dim nameBuild As New StringBuilder
        Dim elemType As Element = doc.GetElement(elem.GetTypeId)
        For Each item In listParamItems
            Dim p1 As Parameter = Nothing
            ' A Tag1 of "0" reads the parameter from the element's type; any other value reads it
            ' from the instance. In both cases ID is cast to a BuiltInParameter.
            If item.Tag1.Equals("0") Then
                p1 = elemType.Parameter(CType(item.ID, BuiltInParameter))
            Else
                p1 = elem.Parameter(CType(item.ID, BuiltInParameter))
            End If
            ' Only AsString is used, so parameters with no string value (null or empty) are
            ' skipped without leaving a separator behind.
            If p1 IsNot Nothing AndAlso Not String.IsNullOrEmpty(p1.AsString) Then
                nameBuild.Append(p1.AsString)
                If Not String.IsNullOrEmpty(linkChar) Then
                    nameBuild.Append(linkChar)
                End If
            End If
        Next
        Dim name = nameBuild.ToString
        If String.IsNullOrEmpty(linkChar) Then Return name
        ' Removes the link text left after the last value. With values A and B and link "-", the
        ' builder holds "A-B-" and "A-B" is returned.
        Return name.TrimEnd(linkChar)
    End Function

    ''' <summary>
    ''' One handler serves all four radio buttons, and CheckedChanged fires on both the button being
    ''' checked and the one being unchecked.
    ''' </summary>
    Private Sub rdoPole_CheckedChanged(sender As Object, e As EventArgs) Handles rdoPole.CheckedChanged, rdoBeam.CheckedChanged, rdoWall.CheckedChanged, rdoDoor.CheckedChanged
        Me.ListParams.Clear()
        Me.RefreshCheck()
        ' A type seen for the first time gets an empty list, and RefreshParamsOrder then stores
        ' that empty list for it.
        If _dicTypeParams.ContainsKey(_targetType) Then
            Me.ListParams.AddRange(_dicTypeParams.Item(_targetType))
        End If
        Me.treeParams.RefreshDataSource()
        Me.RefreshParamsOrder()
    End Sub
End Class
