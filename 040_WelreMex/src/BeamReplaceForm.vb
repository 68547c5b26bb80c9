' Lets the user collect groups of beam-name annotation elements in the active Revit view, analyse
' them through BeamReplaceBLL and then run the replacement. Picking runs inside an external event.
' Each pick records every view element that shares the picked element's type, symbol or line style
' in _dicSelectedTag, then hides them so the next pick reaches a different group. Picking repeats
' until the user cancels, and then everything hidden is shown again. The list box shows one entry
' per recorded key, analysis results are bound to the grid, and replacement can only run after an
' analysis has created the BLL.
Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitDevHelper

Public Class BeamReplaceForm
    ''' <summary>
    ''' Both document handles are read from App.RvtData once, when the form is constructed.
    ''' </summary>
    Private doc As Document = App.RvtData.Doc
    Private uiDoc As UIDocument = App.RvtData.UIDoc
    ''' <summary>
    ''' The key is the integer id of the shared type, annotation symbol or line style; the value is
    ''' a snapshot list of matching element ids in the active view at pick time. The same dictionary
    ''' is handed to BeamReplaceBLL, and its keys are turned back into elements for the list box.
    ''' </summary>
    Private _dicSelectedTag As Dictionary(Of Integer, IEnumerable(Of ElementId)) = New Dictionary(Of Integer, IEnumerable(Of ElementId))
    Private _listMark As List(Of Element) = New List(Of Element)
    Private _beamReplaceBll As BeamReplaceBLL
    Private _dgvBingList As BindingList(Of BeamReplaceItem) = New BindingList(Of BeamReplaceItem)

    Public Sub BeamReplaceForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        dgvNameResult.DataSource = _dgvBingList
    End Sub

    Private Sub btnPick_Click(sender As Object, e As EventArgs) Handles btnPick.Click
        ' Picking and transactions run through the external event so they execute in a Revit API
        ' context; the form is hidden so the user can click in the view.
        ExterEventHandler.Raise(Function(uiapp As UIApplication)
                                    Me.Hide()
                                    PickSingleObject()
                                    Me.Show()
                                End Function)
    End Sub

    Private Sub PickSingleObject()
        Dim tTypeList As New List(Of Type)
        tTypeList.Add(GetType(DetailLine))
        tTypeList.Add(GetType(IndependentTag))
        tTypeList.Add(GetType(Autodesk.Revit.DB.AnnotationSymbol))
        tTypeList.Add(GetType(Autodesk.Revit.DB.TextNote))
        ' The hide transaction is committed per pick, so hidden groups stay hidden while the next
        ' pick is made.
        Using tTrans As Transaction = New Transaction(doc)
            tTrans.Start("hide pick")
            Try
                Dim tRef As Reference = uiDoc.Selection.PickObject(
                    ObjectType.Element,
                    New SelectFilter(tTypeList),
                    "选择梁名称标注文字及引线")
                Dim ele As Element = doc.GetElement(tRef)
                ' The return value is not used; the call matters for recording the picked group in
                ' _dicSelectedTag.
                Dim tids As IEnumerable(Of ElementId) = GetSameTypeElementIds(ele)
                ' Hides every recorded group, not just the new one, inside the open transaction.
                RefreshListBox(True)
            Catch ex As Exception
                ' Pressing Esc raises OperationCanceledException and lands here, which is the
                ' normal end of the pick loop. Only the current transaction is rolled back, so
                ' groups hidden by earlier committed picks are unhidden below.
                tTrans.RollBack()
                Dim listId As List(Of ElementId) = New List(Of ElementId)
                _listMark.Clear()
                For Each item As KeyValuePair(Of Integer, IEnumerable(Of ElementId)) In _dicSelectedTag
                    listId.AddRange(item.Value)
                    _listMark.Add(doc.GetElement(New ElementId(item.Key)))
                Next
                If listId.Count > 0 Then
                    Using tTrans2 As Transaction = New Transaction(doc)
                        tTrans2.Start("unhide pick")
                        doc.ActiveView.UnhideElements(listId)
                        tTrans2.Commit()
                    End Using
                End If
                If Not TypeOf ex Is Autodesk.Revit.Exceptions.OperationCanceledException Then
                    TaskDialog.Show("错误", ex.Message)
                End If
                ' Leaving here skips the recursive call, so the chain of nested pick calls
                ' unwinds.
                Exit Sub
            End Try
            ' Each successful pick recurses; picking three groups leaves three nested calls open
            ' until the user cancels.
            tTrans.Commit()
        End Using
        '再次提取多个，直到取消选择
        PickSingleObject()
    End Sub

    Private Sub RefreshListBox(Optional needHide As Boolean = False)
        Dim listId As List(Of ElementId) = New List(Of ElementId)
        _listMark.Clear()
        For Each item As KeyValuePair(Of Integer, IEnumerable(Of ElementId)) In _dicSelectedTag
            listId.AddRange(item.Value)
            _listMark.Add(doc.GetElement(New ElementId(item.Key)))
        Next
        If needHide AndAlso listId.Count > 0 Then
            doc.ActiveView.HideElements(listId)
        End If
        ' Clearing the source first makes the list box rebind the same _listMark instance so new
        ' entries appear.
        ListBoxMark.DataSource = Nothing
        ' Entries are the type, symbol or line-style elements behind the dictionary keys, shown by
        ' Name with Id as value.
        ListBoxMark.DataSource = _listMark
        ListBoxMark.DisplayMember = "Name"
        ListBoxMark.ValueMember = "Id"
    End Sub

    ''' <summary>
    ''' 获取相同Type的ElementIds
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Private Function GetSameTypeElementIds(elem As Element) As IEnumerable(Of ElementId)
        Dim tIds As IEnumerable(Of ElementId)
        If TypeOf elem Is Autodesk.Revit.DB.AnnotationSymbol Then
            Dim tSym As AnnotationSymbol = elem
            ' Matches generic annotation instances in the active view whose family symbol equals
            ' the picked one's; the lambda parameter type casts each instance to AnnotationSymbol.
            Dim tSymFunc = New FilteredElementCollector(doc, doc.ActiveView.Id) _
                .OfClass(GetType(FamilyInstance)) _
                .OfCategory(BuiltInCategory.OST_GenericAnnotation) _
                .Where(Function(e As AnnotationSymbol) e.Symbol.Id = tSym.Symbol.Id) _
                .Select(Function(el) el.Id)
            tIds = tSymFunc
            '缓存记录
            If tIds IsNot Nothing AndAlso tIds.Count > 0 Then
                If Not _dicSelectedTag.ContainsKey(tSym.Symbol.Id.IntegerValue) Then
                    _dicSelectedTag.Add(tSym.Symbol.Id.IntegerValue, tIds.ToList())
                End If
            End If
        ElseIf TypeOf (elem) Is DetailLine Then
            Dim tDetLn As DetailLine = elem
            ' Groups every curve element in the view drawn with the same line style as the picked
            ' detail line.
            Dim tDetLnFunc = New FilteredElementCollector(doc, doc.ActiveView.Id) _
                .OfClass(GetType(CurveElement)) _
                .Where(Function(e As CurveElement) e.LineStyle.Id = tDetLn.LineStyle.Id) _
                .Select(Function(el) el.Id)
            tIds = tDetLnFunc
            '缓存记录
            If tIds IsNot Nothing AndAlso tIds.Count > 0 Then
                If Not _dicSelectedTag.ContainsKey(tDetLn.LineStyle.Id.IntegerValue) Then
                    _dicSelectedTag.Add(tDetLn.LineStyle.Id.IntegerValue, tIds.ToList())
                End If
            End If
        Else
            ' Any other pick is a tag or text note; both classes are searched and matched by
            ' element type id.
            Dim filterCategory As LogicalOrFilter = New LogicalOrFilter(New ElementClassFilter(GetType(IndependentTag)), New ElementClassFilter(GetType(TextNote)))
            Dim tTagFunc = New FilteredElementCollector(doc, doc.ActiveView.Id) _
                .WherePasses(filterCategory) _
                .Where(Function(el) el.GetTypeId().IntegerValue = elem.GetTypeId().IntegerValue) _
                .Select(Function(el) el.Id)
            tIds = tTagFunc
            '缓存记录
            If tIds IsNot Nothing AndAlso tIds.Count > 0 Then
                If Not _dicSelectedTag.ContainsKey(elem.GetTypeId().IntegerValue) Then
                    _dicSelectedTag.Add(elem.GetTypeId().IntegerValue, tIds.ToList())
                End If
            End If
        End If
        ' The returned query is lazy and would re-query the document if enumerated again.
        Return tIds
    End Function

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If ListBoxMark.Items.Count > 0 Then
            Dim tElement As Element = ListBoxMark.SelectedItem
            ' The selected entry is the type element itself, so its Id equals the dictionary key.
            If _dicSelectedTag.ContainsKey(tElement.Id.IntegerValue) Then
                _dicSelectedTag.Remove(tElement.Id.IntegerValue)
            End If
            ' No hiding here; the removed group's elements keep their current visibility.
            RefreshListBox()
        End If
    End Sub

    Private Sub btnExecuteAnly_Click(sender As Object, e As EventArgs) Handles btnExecuteAnly.Click
        ' Clears the Revit selection before analysis.
        uiDoc.Selection.SetElementIds(New List(Of ElementId))
        _beamReplaceBll = New BeamReplaceBLL(doc, _dicSelectedTag)
        Dim listItem As List(Of BeamReplaceItem) = _beamReplaceBll.Analyse()
        ' The grid is rebound after every analysis, even when it returns no rows.
        _dgvBingList = New BindingList(Of BeamReplaceItem)(If(listItem, New List(Of BeamReplaceItem)))
        dgvNameResult.DataSource = _dgvBingList
    End Sub

    Private Sub dgvNameResult_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvNameResult.CellClick
        If dgvNameResult.DataSource IsNot Nothing AndAlso dgvNameResult.CurrentRow IsNot Nothing Then
            ' Selects and zooms to the row's beams together with the item's own element.
            Dim tItem As BeamReplaceItem = dgvNameResult.CurrentRow.DataBoundItem
            Dim tElementIds As List(Of ElementId) = New List(Of ElementId)
            tElementIds.AddRange(tItem.ListBeam)
            tElementIds.Add(tItem.Id)
            uiDoc.Selection.SetElementIds(tElementIds)
            uiDoc.ShowElements(tElementIds)
        End If
    End Sub

    Private Sub btnDeleteRow_Click(sender As Object, e As EventArgs) Handles btnDeleteRow.Click
        If dgvNameResult.DataSource IsNot Nothing AndAlso dgvNameResult.CurrentRow IsNot Nothing Then
            Dim tItem As BeamReplaceItem = dgvNameResult.CurrentRow.DataBoundItem
            ' Removes the row only from the grid's binding list.
            _dgvBingList.Remove(tItem)
        End If
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        _dgvBingList.Clear()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' _beamReplaceBll is assigned only by the analysis button.
        If _beamReplaceBll Is Nothing Then
            MessageBox.Show("请先执行分析")
            Return
        End If
        ExterEventHandler.Raise(Function(uiapp As UIApplication)
                                    ' The form closes before the replacement runs, and the report
                                    ' form receives the same BLL that did the replacement.
                                    Me.Close()
                                    _beamReplaceBll.ExecuteReplace()
                                    Dim tBeamNameForm As BeamReplaceReportForm = New BeamReplaceReportForm(_beamReplaceBll)
                                    tBeamNameForm.Show()
                                End Function)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
