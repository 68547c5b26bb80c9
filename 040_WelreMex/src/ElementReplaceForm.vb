' Lets the user collect annotation marks and CAD layers from the active Revit view, then renames
' the chosen kind of element (set by the radio buttons) to match them, for the whole model or for
' a picked subset. Picking builds two shared stores: _dicSelectedTag, holding groups of same-type
' Revit annotations, and RevitDwgClass.ZFCol, holding CAD layer names. RefreshListBox turns both
' into the list box and hides the collected items while the user picks. ExecuteAnly passes the
' dictionary to ElementReplaceBLL, whose Analyse runs before ExecuteReplace. Any step that changes
' the model runs inside an ExterEventHandler callback.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports FuncIxreVik
Imports RevitDevHelper
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices
Imports ComponentFunctionLib
Public Class ElementReplaceForm
    Implements BaseFormInterFace
    ''' <summary>
    ''' Captured once when the form is built, so the form works on the document that was active when
    ''' it opened.
    ''' </summary>
    Dim doc As Document = App.RvtData.Doc
    Dim uiDoc As UIDocument = App.RvtData.UIDoc
    ''' <summary>
    ''' Keys are the integer id of a family symbol, a line style or an element type. Values are the
    ''' ids of every element in the active view sharing that key.
    ''' </summary>
    Dim _dicSelectedTag As New Dictionary(Of Integer, IEnumerable(Of ElementId))
    Dim _listMark As New List(Of Element)
    ''' <summary>
    ''' Rows bound to ListBoxMark. Revit groups carry their dictionary key as ID. CAD layer rows
    ''' carry -1.
    ''' </summary>
    Dim _listBoxMarks As New List(Of TreeNodeItem)
    Dim _ReplaceBll As ElementReplaceBLL
    Dim _targetType As TargetType = TargetType.柱
    ''' <summary>
    ''' 0 when the add-prefix option is checked, otherwise 1; set by RefreshCheck.
    ''' </summary>
    Dim _nameReplaceType As Byte = 0
    Dim _sonFrm As ElementReplaceReportForm

    Public ReadOnly Property ClassName As String Implements FuncIxreVik.BaseFormInterFace.ClassName
        Get
            ' Returns Nothing, so the interface member gives no class name.
            Return Nothing
        End Get
    End Property
    Public Sub BeamReplaceForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    Private Sub btnPick_Click(sender As Object, e As EventArgs) Handles btnPickRvt.Click
        ' Sends Escape to Revit first so any active command ends before the pick starts in the
        ' external event.
        RevitData.SendEscToRevit()
        ExterEventHandler.Raise(
            Sub(uiapp)
                ' The form is hidden so the user can click in the Revit view, then shown again
                ' once the pick loop ends.
                Me.Hide()
                PickSingleObject()
                Me.Show()
            End Sub
        )
    End Sub
    Private Sub btnPickCad_Click(sender As Object, e As EventArgs) Handles btnPickCad.Click
        RevitData.SendEscToRevit()
        ExterEventHandler.Raise(
            Sub(uiapp)
                Me.Hide()
                PickSingleObject(False)
                ' The CAD path can close the form when reading the import fails, so Show runs only
                ' if the form still exists.
                If Not Me.IsDisposed Then Me.Show()
            End Sub
        )
    End Sub

    ''' <summary>
    ''' Repeats one pick per call until a pick throws, for example when the user presses Escape.
    ''' Each successful pick stores its group and hides that group in its own committed transaction,
    ''' then the method calls itself for the next pick. When a pick throws, the catch unhides
    ''' everything collected and ends the loop.
    ''' </summary>
    Private Sub PickSingleObject(Optional isPickRvt As Boolean = True)
        ' Only these element classes can be picked; SelectFilter applies the list in both modes.
        Dim listfilter As New List(Of Type)
        listfilter.Add(GetType(DetailLine))
        listfilter.Add(GetType(ModelLine))
        listfilter.Add(GetType(IndependentTag))
        listfilter.Add(GetType(AnnotationSymbol))
        listfilter.Add(GetType(TextNote))
        listfilter.Add(GetType(TextElement))
        listfilter.Add(GetType(ImportInstance))
        Using tran As New Transaction(doc)
            tran.Start("hide pick")
            Try
TryAgain:
                Dim ref As Reference
                Dim ele As Element
                If isPickRvt Then
                    ref = uiDoc.Selection.PickObject(ObjectType.Element, New SelectFilter(listfilter), "选择Rvt名称标注文字及引线")
                Else
                    ' CAD mode picks a point on the element, so the Reference points at one
                    ' geometry object inside the import, which GetSameTypeElementIds needs in
                    ' order to find the layer.
                    ref = uiDoc.Selection.PickObject(ObjectType.PointOnElement, New SelectFilter(listfilter), "选择Cad名称标注文字及引线")
                End If
                ele = doc.GetElement(ref)
                ' In Revit mode a click on an imported CAD drawing is ignored and the pick is
                ' asked for again.
                If TypeOf ele Is ImportInstance AndAlso isPickRvt = True Then
                    GoTo TryAgain
                End If

                Dim selectedLines As IEnumerable(Of ElementId) = GetSameTypeElementIds(ele, ref)

                ' Passing True hides every collected group and turns off the collected CAD layers,
                ' so marks already taken no longer get in the way.
                RefreshListBox(True)

            Catch ex As Exception
                tran.RollBack()
                Using tran2 As New Transaction(doc)
                    tran.Start("unhide pick")
                    ' False unhides the collected elements and shows the collected layers again
                    ' before the form comes back.
                    RefreshListBox(False)
                    tran.Commit()
                End Using
                Exit Sub
            End Try
            tran.Commit()
        End Using
        PickSingleObject(isPickRvt)
    End Sub

    ''' <summary>
    ''' Older refresh that binds elements directly by Name and Id; it does not show CAD layers and
    ''' never unhides.
    ''' </summary>
    Private Sub RefreshListBox_bak(Optional needHide As Boolean = False)
        Dim tmpListId As New List(Of ElementId)
        _listMark.Clear()
        For Each kv In _dicSelectedTag
            tmpListId.AddRange(kv.Value)
            _listMark.Add(doc.GetElement(New ElementId(kv.Key)))
        Next
        If needHide AndAlso tmpListId.Count > 0 Then
            doc.ActiveView.HideElements(tmpListId)
        End If
        ListBoxMark.DataSource = Nothing
        ListBoxMark.DataSource = _listMark
        ListBoxMark.DisplayMember = "Name"
        ListBoxMark.ValueMember = "Id"
    End Sub

    ''' <summary>
    ''' Changes view visibility, so callers must run it inside an open transaction.
    ''' </summary>
    Private Sub RefreshListBox(Optional needHide As Boolean = False)
        Dim tmpListId As New List(Of ElementId)
        _listBoxMarks.Clear()
        For Each kv In _dicSelectedTag
            tmpListId.AddRange(kv.Value)
            Dim item As New TreeNodeItem()
            item.ID = kv.Key
            item.Text = doc.GetElement(New ElementId(kv.Key)).Name
            _listBoxMarks.Add(item)
        Next
        If needHide AndAlso tmpListId.Count > 0 Then
            doc.ActiveView.HideElements(tmpListId)
        ElseIf needHide = False AndAlso tmpListId.Count > 0 Then

            ' The same ids are unhidden when needHide is False, which restores the view after
            ' picking or deletion.
            doc.ActiveView.UnhideElements(tmpListId)
        End If
        ' CAD layer names are listed after the Revit groups with ID -1, which is how btnDelete
        ' tells them apart.
        For Each kv In RevitDwgClass.ZFCol

            Dim item As New TreeNodeItem()
            item.ID = -1
            item.Text = kv
            _listBoxMarks.Add(item)
        Next
        PubModule.doc = doc
        CADConvertEventHandler.SetSelectedLayerVisible(RevitDwgClass.ZFCol, Not needHide)
        ' The DataSource is cleared first so the list rebinds even when the same list object is
        ' set again.
        ListBoxMark.DataSource = Nothing
        ListBoxMark.DataSource = _listBoxMarks
        ListBoxMark.DisplayMember = "Text"
        ListBoxMark.ValueMember = "Id"
    End Sub

    ''' <summary>
    ''' Finds every element in the active view that matches the picked one and records the group in
    ''' _dicSelectedTag when the key is new. A repeated pick of the same key keeps the first stored
    ''' list. Returns Nothing for CAD imports and for unsupported classes.
    ''' </summary>
    Private Function GetSameTypeElementIds(elem As Element, Optional reference As Reference = Nothing) As IEnumerable(Of ElementId)
        If TypeOf elem Is AnnotationSymbol Then
            Dim ann As AnnotationSymbol = CType(elem, AnnotationSymbol)
            ' Generic annotations are grouped by family symbol, so every instance of the same
            ' symbol in the view is collected.
            Dim fis = From el As Element In New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_GenericAnnotation) Where DirectCast(el, FamilyInstance).Symbol.Id = DirectCast(ann, FamilyInstance).Symbol.Id
            Dim eleIds = (From el As Element In fis Select el.Id)
            If Not eleIds Is Nothing AndAlso eleIds.Count > 0 Then
                If Not _dicSelectedTag.ContainsKey(DirectCast(ann, FamilyInstance).Symbol.Id.IntegerValue) Then
                    _dicSelectedTag.Add(DirectCast(ann, FamilyInstance).Symbol.Id.IntegerValue, eleIds.ToList())
                End If
            End If
            Return eleIds
        ElseIf TypeOf elem Is CurveElement Then
            Dim curv As CurveElement = CType(elem, CurveElement)
            ' Lines are grouped by line style, so picking one thin line collects every curve
            ' element in the view drawn with that style.
            Dim fis = From el As Element In New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(GetType(CurveElement)) Where DirectCast(el, CurveElement).LineStyle.Id = curv.LineStyle.Id
            Dim eleIds = (From el As Element In fis Select el.Id)
            If Not eleIds Is Nothing AndAlso eleIds.Count > 0 Then
                If Not _dicSelectedTag.ContainsKey(curv.LineStyle.Id.IntegerValue) Then
                    _dicSelectedTag.Add(curv.LineStyle.Id.IntegerValue, eleIds.ToList())
                End If
            End If
            Return eleIds
        ElseIf TypeOf elem Is ImportInstance Then

            Try
                RevitDwgClass.ImportElem = elem

                ' The reference from the point pick gives the single geometry object that was
                ' clicked inside the import.
                Dim geoObj As GeometryObject = RevitDwgClass.ImportElem.GetGeometryObjectFromReference(reference)
                If TypeOf geoObj Is Autodesk.Revit.DB.Mesh Then
                    ' A mesh means the layer has thickness. The warning is shown, but processing
                    ' goes on.
                    MsgBox("该图层的线条样式厚度不为0，请将厚度设置为0。", MsgBoxStyle.OkOnly, "提示：")
                End If

                Dim style As GraphicsStyle = TryCast(doc.GetElement(geoObj.GraphicsStyleId), GraphicsStyle)

                ' The key joins the import's id and the layer name, for example import 3021 with
                ' layer WALL gives "3021-WALL", so equal layer names in different imports stay
                ' apart.
                RevitDwgClass.m_selectLayerName = String.Concat(RevitDwgClass.ImportElem.Id.ToString(), "-", style.GraphicsStyleCategory.Name)

                If (Not RevitDwgClass.ZFCol.Contains(RevitDwgClass.m_selectLayerName)) Then

                    RevitDwgClass.ZFCol.Add(RevitDwgClass.m_selectLayerName, RevitDwgClass.m_selectLayerName, Nothing, Nothing)

                End If
                ' Reads the geometry of the whole import so its layers can be used later.
                RevitDwgClass.TiquAll(RevitDwgClass.ImportElem, True, True, True, True)
            Catch ex As Exception
                Autodesk.Revit.UI.TaskDialog.Show("提示", "CAD信息读取失败！请重新载入CAD图纸并保存后重试功能")
                ' On failure the form closes and the exception is rethrown, so the pick loop's
                ' catch rolls back its transaction.
                Me.Close()
                Throw

            End Try

            Return Nothing
        ElseIf TypeOf elem Is IndependentTag Or TypeOf elem Is TextNote Then
            Dim ftr = New LogicalOrFilter(New ElementClassFilter(GetType(IndependentTag)), New ElementClassFilter(GetType(TextNote)))
            Dim noteFec = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(ftr)
            Dim fis As IEnumerable(Of Element) = From el As Element In noteFec Where el.GetTypeId().IntegerValue = elem.GetTypeId().IntegerValue
            Dim eleIds = (From el As Element In fis Select el.Id)
            If Not eleIds Is Nothing AndAlso eleIds.Count > 0 Then
                If Not _dicSelectedTag.ContainsKey(elem.GetTypeId().IntegerValue) Then
                    _dicSelectedTag.Add(elem.GetTypeId().IntegerValue, eleIds.ToList())
                End If
            End If
            Return eleIds
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Removes the selected row from the store it came from, then rebuilds the list inside a
    ''' transaction, because the refresh changes view visibility.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If ListBoxMark.Items.Count > 0 AndAlso Not ListBoxMark.SelectedItem Is Nothing Then
            Dim selVal As TreeNodeItem = CType(ListBoxMark.SelectedItem, TreeNodeItem)
            If _dicSelectedTag.ContainsKey(selVal.ID) Then
                _dicSelectedTag.Remove(selVal.ID)
            End If
            If (selVal.ID = -1) Then
                RevitDwgClass.ZFCol.Remove(selVal.Text)
            End If
            ExterEventHandler.Raise(
                Sub(uiapp)
                    Using tran As New Transaction(doc)
                        tran.Start("refresh marks")
                        RefreshListBox()
                        tran.Commit()
                    End Using
                End Sub
            )
        End If
    End Sub

    ''' <summary>
    ''' When no target radio is checked, _targetType keeps its previous value.
    ''' </summary>
    Private Sub RefreshCheck()
        If rdoPole.Checked Then
            _targetType = TargetType.柱
        ElseIf rdoWall.Checked Then
            _targetType = TargetType.墙
        ElseIf rdoBeam.Checked Then
            _targetType = TargetType.梁
        ElseIf rdoDoor.Checked Then
            _targetType = TargetType.门窗
        End If

        If rdoAddPreName.Checked Then
            _nameReplaceType = 0
        Else
            _nameReplaceType = 1
        End If
    End Sub


    Private Sub btnExecuteAnly_Click(sender As Object, e As EventArgs) Handles btnExecuteAnly.Click
        ' Nothing is done until at least one mark or layer has been collected.
        If _listBoxMarks.Count = 0 Then
            Exit Sub
        End If
        ' The Revit selection is cleared first so earlier selected elements do not carry into the
        ' replacement.
        uiDoc.Selection.SetElementIds(New List(Of ElementId)())
        RefreshCheck()
        ExecuteAnly()
    End Sub

    ''' <summary>
    ''' Same as full analysis, except the user first picks which elements to process. The pick
    ''' filter depends on the target type.
    ''' </summary>
    Private Sub btnExecutePart_Click(sender As Object, e As EventArgs) Handles btnExecutePart.Click
        If _listBoxMarks.Count = 0 Then
            Exit Sub
        End If
        uiDoc.Selection.SetElementIds(New List(Of ElementId)())
        RefreshCheck()

        Dim sf As New SelectFilter()
        ' Columns accept both architectural and structural column categories.
        If _targetType = TargetType.柱 Then
            Dim cateList As New List(Of Category)

            cateList.Add(Category.GetCategory(doc, BuiltInCategory.OST_Columns))
            cateList.Add(Category.GetCategory(doc, BuiltInCategory.OST_StructuralColumns))
            sf = New SelectFilter(GetType(FamilyInstance), cateList)


        ElseIf _targetType = TargetType.墙 Then
            sf = New SelectFilter()
            sf.AddType(GetType(Wall), Nothing)

        ElseIf _targetType = TargetType.梁 Then
            Dim cateList As New List(Of Category)
            cateList.Add(Category.GetCategory(doc, BuiltInCategory.OST_StructuralFraming))
            sf = New SelectFilter(GetType(FamilyInstance), cateList)
        ElseIf _targetType = TargetType.门窗 Then
            sf = New SelectFilter()
            Dim cateList As New List(Of Category)
            cateList.Add(Category.GetCategory(doc, BuiltInCategory.OST_Doors))
            cateList.Add(Category.GetCategory(doc, BuiltInCategory.OST_Windows))
            sf.AddType(GetType(FamilyInstance), cateList)
        End If
        ExterEventHandler.Raise(
            Sub(uiapp)
        Try


            ' A cancelled pick throws, and the empty catch below turns that into doing nothing.
            Dim refs As IList(Of Reference) = uiDoc.Selection.PickObjects(ObjectType.Element, sf, "选择构件")
            Dim listSelectedIds As New List(Of ElementId)
            For Each ref As Reference In refs
                listSelectedIds.Add(ref.ElementId)
            Next
            If listSelectedIds.Count > 0 Then
                ExecuteAnly(listSelectedIds)
            End If
        Catch ex As Exception
        End Try
            End Sub
        )
    End Sub

    ''' <summary>
    ''' With no ids the replacement covers all matching elements. With ids, ListSelectedIds narrows
    ''' it to those elements.
    ''' </summary>
    Private Sub ExecuteAnly(Optional listSelectedIds As List(Of ElementId) = Nothing)
        _ReplaceBll = New ElementReplaceBLL(doc, _dicSelectedTag, _targetType, _nameReplaceType)
        If Not listSelectedIds Is Nothing AndAlso listSelectedIds.Count > 0 Then
            _ReplaceBll.ListSelectedIds.AddRange(listSelectedIds)
        End If
        ' Analyse runs straight away on the calling side. Only ExecuteReplace, which changes the
        ' model, runs in the external event.
        Dim itemsForBind As List(Of ElementReplaceItem) = _ReplaceBll.Analyse()
        ExterEventHandler.Raise(
            Sub(uiapp)
                Try
                    Me.Hide()
                    _ReplaceBll.ExecuteReplace()
                    _sonFrm = New ElementReplaceReportForm(_ReplaceBll)
                    Dim proc As Process = Process.GetCurrentProcess()
                    Dim hWnd As IntPtr = proc.MainWindowHandle
                    ' The report form is owned by Revit's main window, so it stays in front of
                    ' Revit after this form closes.
                    _sonFrm.Show(Control.FromHandle(hWnd))

                Catch ex As Exception
                    MessageBox.Show("替换过程出错！" & vbLf & ex.Message, "异常")
                Finally
                    ' The form closes whether the replacement succeeded or failed.
                    Me.Close()
                End Try

            End Sub
        )


    End Sub
    Private Sub rdoPole_CheckedChanged(sender As Object, e As EventArgs) Handles rdoPole.CheckedChanged
        RefreshCheck()
    End Sub

    Private Sub rdoWall_CheckedChanged(sender As Object, e As EventArgs) Handles rdoWall.CheckedChanged
        RefreshCheck()
    End Sub

    Private Sub rdoBeam_CheckedChanged(sender As Object, e As EventArgs) Handles rdoBeam.CheckedChanged
        RefreshCheck()
    End Sub

    Private Sub rdoDoor_CheckedChanged(sender As Object, e As EventArgs) Handles rdoDoor.CheckedChanged
        RefreshCheck()
    End Sub

    Private Sub rdoAddPreName_CheckedChanged(sender As Object, e As EventArgs) Handles rdoAddPreName.CheckedChanged
        ' Updates the sample text so the user sees how a name looks with the prefix kept, as in
        ' "KL1(1) 300x400".
        lblTipTitle.Text = "添加前缀示例："
        lblTip3.Text = "则新名称为：""KL1(1) 300x400"""
    End Sub

    Private Sub rdoReplaceName_CheckedChanged(sender As Object, e As EventArgs) Handles rdoReplaceName.CheckedChanged
        ' Sample for the replace option, where only the mark text remains.
        lblTipTitle.Text = "替换原名称示例："
        lblTip3.Text = "则新名称为：""KL1(1)"""
    End Sub

    ''' <summary>
    ''' Reopens the last report from the document's data storage under key "0". If no storage or no
    ''' saved rows exist, the click does nothing.
    ''' </summary>
    Private Sub btnCheckReport_Click(sender As Object, e As EventArgs) Handles btnCheckReport.Click
        Dim storageBll As New DataStorageBLL(doc)
        Dim ds As DataStorage = storageBll.GetDataStorage(CStr(0))
        If Not ds Is Nothing Then
            Dim result As List(Of TreeNodeItem) = ds.Get(Of List(Of TreeNodeItem))()

            If Not result Is Nothing AndAlso result.Count > 0 Then
                ' Hidden before the event is raised, then closed inside it once the report form is
                ' shown.
                Me.Hide()
                ExterEventHandler.Raise(
                    Sub(uiapp)
                        _sonFrm = New ElementReplaceReportForm(result)

                        Dim proc As Process = Process.GetCurrentProcess()
                        Dim hWnd As IntPtr = proc.MainWindowHandle
                        _sonFrm.Show(Control.FromHandle(hWnd))
                        Me.Close()
                    End Sub)


            End If

        End If


    End Sub
#Region "BaseFormInterFace"
    ''' <summary>
    ''' The interface members below are empty stubs. ChangZD always returns False.
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
    End Sub
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        Return False
    End Function


    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
    End Sub

    Public Sub PickBoxChange(pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange
    End Sub
#End Region

End Class
