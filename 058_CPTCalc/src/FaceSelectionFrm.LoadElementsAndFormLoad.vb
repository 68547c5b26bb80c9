' Loads the elements whose family-and-type matches the type selected in the type grid, flags those
' that already have computed faces, lets the user pick an element in the model, and draws Revit
' faces as colored entities in an EWdraw control. On load the type grid is filled and
' LoadElementsInfo collects the matching element ids into m_listElemId, which BindData then uses.
' IsFaceColored decides each combo-box label by comparing face keys stored in m_colTempCalcFace
' with keys built from the element's own solids. SelectElement picks an element, switches to a 3D
' view, checks its type and then runs DataPreparation and BindData. Closing the form clears the
' temporary collections and raises m_event with handler type 2.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitLib

Partial Public Class FaceSelectionFrm
    Inherits System.Windows.Forms.Form

#Region "全局变量"
    'func的全局变量

#End Region

#Region "函数"

    '面着色
    Private Sub ColorFace1(ByVal ewdraw As AxEWDRAWLib.AxEWdraw, ByVal f As Face, ByVal colorIndex As Integer)
        ' Rebuilds face f as a drawing entity: the first edge loop becomes the outer face, each
        ' later loop becomes a face of its own that is subtracted from it, and the result gets
        ' colorIndex.
        Dim i As Integer
        Dim intId As Integer
        Dim bufferSize As Integer
        ewdraw.ClearIDBuffer()
        ' Only the first loop is used as the outer boundary; an element with no loops draws
        ' nothing.
        Dim rInts As List(Of CurveLoop) = f.GetEdgesAsCurveLoops()
        If rInts.Count <> 0 Then
            intId = 0
            Dim rInt As CurveLoop = rInts(0)
            For Each crv As Curve In rInt


                Dim originPt As XYZ = crv.GetEndPoint(0)
                ' The point at normalized parameter 0.5 is the pass-through point for the
                ' three-point arc below.
                Dim middlePt As XYZ = crv.Evaluate(0.5, True)
                Dim endPt As XYZ = crv.GetEndPoint(1)


                ' Coordinates are multiplied by 304.8 to turn Revit's internal feet into
                ' millimetres; curve types other than Line, Arc and HermiteSpline add nothing to
                ' the buffer.
                If TypeOf crv Is Line Then
                    ewdraw.AddIDToBuffer(ewdraw.Line(New Object() {originPt.X * 304.8, originPt.Y * 304.8, originPt.Z * 304.8}, New Object() {endPt.X * 304.8, endPt.Y * 304.8, endPt.Z * 304.8}))
                ElseIf TypeOf crv Is Arc OrElse TypeOf crv Is HermiteSpline Then
                    ' A HermiteSpline is drawn as the arc through its start, middle and end
                    ' points, so it is only approximated.
                    ewdraw.AddIDToBuffer(ewdraw.Arc3P(New Object() {originPt.X * 304.8, originPt.Y * 304.8, originPt.Z * 304.8}, New Object() {middlePt.X * 304.8, middlePt.Y * 304.8, middlePt.Z * 304.8}, New Object() {endPt.X * 304.8, endPt.Y * 304.8, endPt.Z * 304.8}))
                End If

            Next

            '2008.11.27修改
            bufferSize = ewdraw.GetIDBufferSize()
            ' At least two buffered edges are needed to make a face; with fewer, nothing is
            ' colored.
            If bufferSize >= 2 Then
                If TypeOf f Is PlanarFace Then
                    ' The edges are chained pairwise into one wire, e.g. four edges give
                    ' Join(Join(Join(e0,e1),e2),e3), which EntToFace then turns into a face.
                    Dim wl As Integer = ewdraw.Join(ewdraw.GetIDBuffer(0), ewdraw.GetIDBuffer(1))
                    If bufferSize > 2 Then
                        For i = 2 To bufferSize - 1
                            wl = ewdraw.Join(wl, ewdraw.GetIDBuffer(i))
                        Next i
                    End If
                    intId = ewdraw.EntToFace(wl, False)
                ElseIf TypeOf f Is CylindricalFace Then
                    ' A cylindrical face is only built from exactly three or four edges; any other
                    ' count leaves intId at 0.
                    If bufferSize = 3 Then
                        intId = ewdraw.Edge3Surface(ewdraw.GetIDBuffer(0), ewdraw.GetIDBuffer(1), ewdraw.GetIDBuffer(2))
                    ElseIf bufferSize = 4 Then
                        intId = ewdraw.Edge4Surface(ewdraw.GetIDBuffer(0), ewdraw.GetIDBuffer(1), ewdraw.GetIDBuffer(2), ewdraw.GetIDBuffer(3))
                    End If
                End If
                ' The buffer must be emptied here, or the inner loops below would add their edges
                ' to the outer loop's ids.
                ewdraw.ClearIDBuffer()
                ' With a single loop there are no holes, so the outer face is colored directly.
                If rInts.Count < 2 Then
                    ewdraw.SetEntColor(intId, colorIndex)
                    Return
                End If
                '求差集的面
                Dim colId As New Collection
                ' Each inner loop is built the same way as the outer one and its face id stored
                ' for subtraction.
                For rN As Integer = 1 To rInts.Count - 1
                    Dim id As Integer
                    id = 0
                    For Each crv As Curve In rInts(rN)

                        Dim StartPoint As XYZ = crv.GetEndPoint(0)
                        Dim MiddlePoint As XYZ = crv.Evaluate(0.5, True)
                        Dim EndPoint As XYZ = crv.GetEndPoint(1)

                        If TypeOf crv Is Line Then
                            ewdraw.AddIDToBuffer(ewdraw.Line(New Object() {StartPoint.X * 304.8, StartPoint.Y * 304.8, StartPoint.Z * 304.8}, New Object() {EndPoint.X * 304.8, EndPoint.Y * 304.8, EndPoint.Z * 304.8}))
                        ElseIf TypeOf crv Is Arc OrElse TypeOf crv Is HermiteSpline Then
                            ewdraw.AddIDToBuffer(ewdraw.Arc3P(New Object() {StartPoint.X * 304.8, StartPoint.Y * 304.8, StartPoint.Z * 304.8}, New Object() {MiddlePoint.X * 304.8, MiddlePoint.Y * 304.8, MiddlePoint.Z * 304.8}, New Object() {EndPoint.X * 304.8, EndPoint.Y * 304.8, EndPoint.Z * 304.8}))
                        End If

                    Next

                    Dim bufferSize1 As Integer = ewdraw.GetIDBufferSize()
                    If bufferSize1 < 2 Then
                        Return
                    End If
                    If TypeOf f Is PlanarFace Then
                        Dim wl As Integer = ewdraw.Join(ewdraw.GetIDBuffer(0), ewdraw.GetIDBuffer(1))
                        If bufferSize1 > 2 Then
                            For i = 2 To bufferSize1 - 1
                                wl = ewdraw.Join(wl, ewdraw.GetIDBuffer(i))
                            Next i
                        End If
                        id = ewdraw.EntToFace(wl, False)
                    ElseIf TypeOf f Is CylindricalFace Then
                        If bufferSize1 = 3 Then
                            id = ewdraw.Edge3Surface(ewdraw.GetIDBuffer(0), ewdraw.GetIDBuffer(1), ewdraw.GetIDBuffer(2))
                        ElseIf bufferSize1 = 4 Then
                            id = ewdraw.Edge4Surface(ewdraw.GetIDBuffer(0), ewdraw.GetIDBuffer(1), ewdraw.GetIDBuffer(2), ewdraw.GetIDBuffer(3))
                        End If
                    End If
                    ewdraw.ClearIDBuffer()
                    ' A loop that produced no face stores id 0.
                    colId.Add(id)
                Next rN

                If colId.Count <> 0 Then
                    For l As Integer = 1 To colId.Count
                        ' Collection is 1-based, so indices run 1 to Count; each hole is
                        ' subtracted in turn from the running result.
                        intId = ewdraw.Subtract(intId, CInt(colId(l)))
                    Next
                    ewdraw.SetEntColor(intId, colorIndex)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds one row holding the count item, the face count, three action icons and the type name.
    ''' </summary>
    Private Sub BindDataGridView(ByVal dgv As DataGridView, _
                                 ByVal typename As String, ByVal countItem As String, ByVal faceCount As Integer)
        ' isDataRow is True only while the row is being added, so code that reads it during the
        ' add sees it set.
        isDataRow = True
        dgv.Rows.Add(countItem, faceCount, My.Resources.MenuTB_Arrow_Up, My.Resources.KeyboardTemp_Key2, My.Resources.Delete, typename)
        isDataRow = False
    End Sub

    Private Sub LoadElementsInfo()
        ' Gathers every non-type element in m_doc; the type filter is applied below by property
        ' value.
        Dim l_elemCol As List(Of Element) = New FilteredElementCollector(m_doc) _
            .WhereElementIsNotElementType _
            .ToElements

        m_listElemId.Clear()
        ' m_listElemId stays empty when no type row is current, leaving only the placeholder in
        ' the combo box.
        If dgvType.Rows.Count > 0 AndAlso Not dgvType.CurrentRow Is Nothing Then
            Dim typeName As String = CType(dgvType.CurrentRow.Cells(0).Value, String)

            For Each l_elem As Element In l_elemCol
                ' Matches on the element's "族与类型" value against column 0 of the current type row.
                If RevitDBOClass.GetProperValue(l_elem, m_doc, "族与类型") = typeName Then
                    m_listElemId.Add(l_elem.Id)
                    ' Matching elements have their geometry unjoined and cutting removed, so this
                    ' method changes the document as well as reading it.
                    RevitVersionClass.UnjoinGeometry(m_doc, l_elem, False)
                    UnJoinElems.RemoveElementCutting1(m_doc, l_elem)
                End If
            Next
        End If

        ' Item 0 is always the placeholder, so element entries start at index 1 in the order of
        ' m_listElemId.
        cboxElem.Items.Clear()
        cboxElem.Items.Add("请选择图元")
        If m_listElemId.Count > 0 Then
            For Each l_elemId As ElementId In m_listElemId
                ' Elements with at least one recorded face get the "【已计算完】" prefix.
                If IsFaceColored(m_doc, l_elemId) Then
                    cboxElem.Items.Add("【已计算完】" & m_doc.GetElement(l_elemId).Name & " (ID:" & l_elemId.IntegerValue.ToString())
                Else
                    cboxElem.Items.Add(m_doc.GetElement(l_elemId).Name & " (ID:" & l_elemId.IntegerValue.ToString())
                End If
            Next
        End If
        ' Resets the selection to the placeholder after every reload.
        cboxElem.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Returns True as soon as one face key recorded for the current type matches a face of the
    ''' element.
    ''' </summary>
    Private Function IsFaceColored(ByVal doc As Document, ByVal eId As ElementId) As Boolean
        Dim l_elem = doc.GetElement(eId)
        If l_elem Is Nothing Then
            Return False ' l_elems为空，这种情况极少
        End If

        ' Solids are taken at fine detail level so the face references match the ones used when
        ' faces were recorded.
        Dim solids = CalcGeometry3D.GetSolids(l_elem, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then
            Return False ' 没有任何三维体，不可能着色了
        End If


        If Not dgvType.CurrentRow Is Nothing Then
            Dim typeName As String = CType(dgvType.CurrentRow.Cells(0).Value, String)
            If m_colCountItem.Contains(typeName) Then
                Dim l_col As Collection = m_colCountItem.Item(typeName)
                For Each l_ci As CalcItem In l_col
                    ' Stored face lists are keyed by type name concatenated with the count item,
                    ' and hold keys separated by ';'.
                    If m_colTempCalcFace.Contains(typeName & l_ci.countitem) Then
                        Dim faces As String = CType(m_colTempCalcFace.Item(typeName & l_ci.countitem), ComputeFaceInfo).face
                        If Not faces Is Nothing Then
                            If faces.Length > 0 Then
                                Dim arr() = faces.Split(";")
                                For Each str As String In arr
                                    For Each s As Solid In solids
                                        For Each f2 As Face In s.Faces
                                            If Not f2.Reference Is Nothing Then
                                                Dim arrTemp() = f2.Reference.ConvertToStableRepresentation(doc).Split(":")
                                                ' The key is the element id plus the last two
                                                ' ':'-separated parts of the face's stable
                                                ' reference, e.g. element 456 with parts ending 12
                                                ' and 3 gives "456_E12_F3".
                                                Dim x = eId.IntegerValue.ToString() & "_E" & arrTemp(arrTemp.Length - 2) & "_F" & arrTemp(arrTemp.Length - 1)

                                                If str = x Then
                                                    Return True
                                                End If
                                            End If
                                        Next
                                    Next
                                Next
                            End If

                        End If
                    End If
                Next

                '实时着色-1
                If m_colTempAdd.Count > 0 Then
                    ' Pending additions are checked too, except count items that are also in
                    ' m_colTempDel.
                    For Each l_countItem As String In m_colTempAdd
                        If m_colTempDel.Contains(l_countItem) Then
                            Continue For
                        End If
                        If m_colTempCalcFace.Contains(typeName & l_countItem) Then
                            Dim faces As String = CType(m_colTempCalcFace.Item(typeName & l_countItem), ComputeFaceInfo).face
                            If Not faces Is Nothing Then
                                If faces.Length > 0 Then
                                    Dim arr() = faces.Split(";")
                                    For Each str As String In arr
                                        For Each s As Solid In solids
                                            For Each f2 As Face In s.Faces
                                                If Not f2.Reference Is Nothing Then
                                                    Dim arrTemp() = f2.Reference.ConvertToStableRepresentation(doc).Split(":")
                                                    Dim x = eId.IntegerValue.ToString() & "_E" & arrTemp(arrTemp.Length - 2) & "_F" & arrTemp(arrTemp.Length - 1)

                                                    If str = x Then
                                                        Return True
                                                    End If
                                                End If
                                            Next
                                        Next
                                    Next
                                End If

                            End If
                        End If
                    Next
                End If
            End If
        End If


        Return False
    End Function


    ''' <summary>
    ''' Asks for confirmation, lets the user pick one element, and only starts the calculation when
    ''' its type is in s_selClassnameArr.
    ''' </summary>
    Private Sub SelectElement()

        If MessageBox.Show("您将点击图面选择图元。当选中的图元不是同一类型时，属性栏信息将卡在第一个选中类别。如此时需要切换图元时，请在首次选中相同图元后，在图元上再点击相同图元一次，属性栏即切换到最后选中的类别。", "提示") = System.Windows.Forms.DialogResult.OK Then
            Try
#Region "选择图元"
                ' PickObject throws OperationCanceledException when the user cancels. The empty
                ' Catch for it below then ends the method quietly.
                Dim ref As Reference = m_uiApp.ActiveUIDocument.Selection.PickObject(ObjectType.Element)
                ' DeleteAll clears the previous drawing before the new element is shown.
                If Not ref Is Nothing Then
                    m_elem = m_doc.GetElement(ref.ElementId)
                    AxEWdraw1.DeleteAll()
                End If
#End Region

#Region "执行代码"

                If Not m_elem Is Nothing Then

                    SetActiveView3D()

                End If

                ' The handler gets the element even when the type check below rejects it.
                m_handler.m_elem = m_elem

                '【0915添加】验证选择图元的类别
                Dim selClass As String = RevitDBOClass.GetProperValue(m_elem, m_doc, "族与类型")
                Dim tmpStr As String = ""
                For Each s As String In s_selClassnameArr
                    tmpStr = tmpStr & s & " 或 "
                Next
                ' An empty type value or one outside s_selClassnameArr stops here without
                ' calculating.
                If String.IsNullOrWhiteSpace(selClass) OrElse Not s_selClassnameArr.Contains(selClass) Then
                    MessageBox.Show("此功能只适用于" + selClass + "，请重新选择" + tmpStr + "。", "提示")
                    Return
                End If


                '如果上面都通过了，开始计算
                DataPreparation()
                ' The single-element BindData overload is used here, unlike the id-list overload
                ' used on load.
                BindData(m_doc, m_elem)

#End Region
            Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
            Catch ex As Exception
                MessageBox.Show(ex.Message, "提示")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 切换Active视图到3D视图，因为在二维视图下无法选择三维图元
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetActiveView3D()

        ' Nothing changes if the active view is already 3D.
        If Not TypeOf m_doc.ActiveView Is View3D Then

            Dim l_3DViewCol As List(Of Element) = New FilteredElementCollector(m_doc) _
                .OfClass(GetType(View3D)) _
                .ToElements

            Dim firstView3D As View3D = Nothing
            ' Takes the first 3D view that is not a template; templates cannot be made active.
            For Each l_view As View3D In l_3DViewCol
                If Not l_view.IsTemplate Then
                    firstView3D = l_view
                    Exit For
                End If
            Next

            ' If the document has no usable 3D view the active view stays as it is.
            If Not firstView3D Is Nothing Then
                '如果当前视图不是三维视图，且文档存在三维视图，将三维设置成活动视图
                m_uiApp.ActiveUIDocument.ActiveView = firstView3D
            End If
        End If
    End Sub

    ''' <summary>
    ''' Discards uncommitted additions, face data and deletions before notifying the handler.
    ''' </summary>
    Private Sub FaceSelectionFrm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        m_colTempAdd.Clear()
        m_colTempCalcFace.Clear()
        m_colTempDel.Clear()
        ' m_type is set before Raise so the handler sees type 2 when the event runs.
        m_handler.m_type = 2
        m_event.Raise()

        ' Clearing s_frm lets a new form instance be created next time.
        s_frm = Nothing
    End Sub

    Public ReadOnly Property Headers As List(Of TopHeader)
        Get
            Return _headers
        End Get

    End Property
#End Region

    ''' <summary>
    ''' Fills the type grid from s_selClassnameArr; selecting row 0 requires at least one entry.
    ''' </summary>
    Private Sub FaceSelectionFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        For Each s As String In s_selClassnameArr
            dgvType.Rows.Add(s)
        Next
        dgvType.Rows(0).Selected = True

        ' Must run before BindData, which reads the m_listElemId filled here.
        LoadElementsInfo() ' 就是在选择类型的时候创建所有的图元信息和着色

        BindData(m_doc, m_listElemId)

        ' Three header images are registered for the info grid's column headers.
        _headers.Add(New TopHeader(0, 1, My.Resources.MenuTB_Arrow_Up))
        _headers.Add(New TopHeader(1, 1, My.Resources.KeyboardTemp_Key2))
        _headers.Add(New TopHeader(2, 3, My.Resources.tree_13))
        dgvInfo.ColumnHeadersHeight = 30

        cBoxView.SelectedIndex = 6

        ' Marks the first load as finished for code that checks m_FirstOpen.
        m_FirstOpen = False
    End Sub

End Class
