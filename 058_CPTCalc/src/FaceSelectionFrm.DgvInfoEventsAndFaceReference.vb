' Handles the face-picking grid of the form. Clicking column 2 of a row replaces that row's picked
' faces, column 3 adds to them, column 4 clears them, and selecting a row redraws its stored
' faces. Each picked Revit reference becomes a text key: the element id, "Î", then the last two
' colon-separated parts of its stable representation. A row's keys are joined with ";" into one
' string, stored in m_colTempCalcFace under the row key, and drawn into AxEWdraw1 by DrawFace,
' whose resulting value is written to cell 1. m_singlePick chooses between keeping only the picked
' faces and widening each pick to the matching face of every other instance of the same type.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Partial Public Class FaceSelectionFrm
    Inherits System.Windows.Forms.Form

#Region "变量"

    '修改dgv绘图表头相关
    '关于具体某一列的左和上  

#End Region

#Region "Dgv点击事件"
    ''' <summary>
    ''' Which action runs depends on the column of the clicked cell. Any exception, including the
    ''' one Revit throws when the user cancels a pick, is caught at the end, so the row and drawing
    ''' keep whatever state they had reached.
    ''' </summary>
    Private Sub dgvInfo_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvInfo.CellClick
        If dgvInfo.CurrentCell IsNot Nothing Then
            Try
                Dim curRow As DataGridViewRow = dgvInfo.CurrentRow
                If curRow Is Nothing Then
                    Exit Sub
                End If
                ' The row key is the type name in cell 5 followed by the count item in cell 0. For
                ' example, "Wall" and "A1" give "WallA1". The same key is used in
                ' m_colTempCalcFace and m_colCalcFace.
                Dim typeName As String = CStr(curRow.Cells(5).Value)
                Dim countItem As String = CStr(curRow.Cells(0).Value)
                If dgvInfo.CurrentCell.ColumnIndex = 0 Then
                    ' Records the count name as it stands before the user edits the cell.
                    m_formerCountName = CStr(dgvInfo.CurrentCell.Value)
                ElseIf dgvInfo.CurrentCell.ColumnIndex = 2 Then
                    '拾取面
                    Dim strFaceRef As String = String.Empty
                    ' PickObjects blocks until the user finishes picking faces in the Revit view.
                    ' On cancel it throws, which skips everything below.
                    Dim listRef As List(Of Reference) = m_uiApp.ActiveUIDocument.Selection.PickObjects(ObjectType.Face) 'Reference给出的面不规范，不使用
                    If m_singlePick Then '单一拾取
                        For Each ref As Reference In listRef
                            ' Each picked face becomes exactly one key followed by ";". Picking
                            ' the same face twice is not filtered here.
                            strFaceRef &= GetFaceReference(m_doc, ref) & ";"
                        Next
                        If strFaceRef.Length > 0 Then
                            ' Drops the trailing separator, so "12Îa:b;13Îa:c;" becomes
                            ' "12Îa:b;13Îa:c". The change flag is raised only when at least one
                            ' key was produced.
                            strFaceRef = strFaceRef.Substring(0, strFaceRef.Length - 1)
                            m_isChange = True
                        End If
                    Else
                        ' The list overload adds the matching faces of all same-type instances,
                        ' and its result also ends with ";".
                        strFaceRef = GetFaceReference(m_doc, listRef)
                        If strFaceRef.Length > 0 Then
                            strFaceRef = strFaceRef.Substring(0, strFaceRef.Length - 1)
                            m_isChange = True
                        End If
                    End If
                    ' Column 2 always overwrites the row's record, so a pick that produced no keys
                    ' stores an empty face string.
                    Dim faceInfo As New ComputeFaceInfo
                    faceInfo.id = 0
                    faceInfo.typename = typeName
                    faceInfo.countitem = countItem
                    faceInfo.face = strFaceRef

                    ' Collection.Add throws on a duplicate key, so an existing record is removed
                    ' before the new one is added.
                    If m_colTempCalcFace.Contains(typeName & countItem) Then
                        m_colTempCalcFace.Remove(typeName & countItem)
                        m_colTempCalcFace.Add(faceInfo, typeName & countItem)
                    Else
                        m_colTempCalcFace.Add(faceInfo, typeName & countItem)
                    End If
                    AxEWdraw1.DeleteAll()
                    ' ave is handed to DrawFace for every element drawn. The value it holds
                    ' afterwards is shown in cell 1 and drives the combo-box prefix below.
                    Dim ave As Integer = 0
                    ' The "全选" (select all) item draws every element in m_listElemId. Any other
                    ' item names a single element.
                    If cboxElem.Text = "全选" Then
                        '所有
                        For Each elemId As ElementId In m_listElemId
                            Dim elem As Element = m_doc.GetElement(elemId)
                            If elem IsNot Nothing Then
                                Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
                                DrawFace(m_doc, solids, strFaceRef, elem, ave)
                            End If
                        Next
                    Else
                        Dim temp As String = cboxElem.Text
                        If temp.Length > 0 Then
                            ' The combo text ends with ":" and an element id. For example,
                            ' "族类型:Door:4711" yields id 4711. Text whose tail is not an integer
                            ' makes CInt throw, which ends the handler.
                            m_elem = m_doc.GetElement(New ElementId(CInt(temp.Substring(temp.LastIndexOf(":") + 1))))
                        End If
                        If m_elem IsNot Nothing Then
                            Dim solids() As Solid = CalcGeometry3D.GetSolids(m_elem, False, ViewDetailLevel.Fine)
                            DrawFace(m_doc, solids, strFaceRef, m_elem, ave)
                        End If
                    End If

                    dgvInfo.Rows(dgvInfo.CurrentCell.RowIndex).Cells(1).Value = ave
                    If ave > 0 Then
                        Dim elemText As String = cboxElem.Text
                        ' Once the row has drawn faces, the combo item gets the "族类型:" prefix.
                        ' ResetComboBoxText swaps the item text in place, keeping the selection.
                        If elemText <> "全选" AndAlso elemText.Substring(0, 4).Contains("族类型") = False Then
                            elemText = "族类型:" & elemText
                            ResetComboBoxText(cboxElem, cboxElem.Text, elemText)
                        End If
                    End If
                    ' Zooms to the new geometry first, then reapplies the view direction chosen in
                    ' cBoxView.
                    AxEWdraw1.ZoomALL()
                    SetViewDirection(cBoxView.SelectedIndex)
                ElseIf dgvInfo.CurrentCell.ColumnIndex = 3 Then
                    ' Column 3 merges new picks into the row's existing faces. The pick happens
                    ' first, but nothing is stored unless the row already has a non-empty record.
                    Dim listRef As List(Of Reference) = m_uiApp.ActiveUIDocument.Selection.PickObjects(ObjectType.Face) 'Reference给出的面不规范，不使用
                    If m_colTempCalcFace.Contains(typeName & countItem) Then
                        Dim strFaceRef As String = DirectCast(m_colTempCalcFace.Item(typeName & countItem), ComputeFaceInfo).face
                        If strFaceRef IsNot Nothing AndAlso strFaceRef.Length > 0 Then
                            ' The existing keys are loaded into a Collection keyed by themselves,
                            ' so new picks that repeat an existing face are ignored.
                            Dim arr() As String = strFaceRef.Split(";")
                            Dim edit As New Collection
                            For Each item1 As String In arr
                                If edit.Contains(item1) = False Then
                                    edit.Add(item1, item1)
                                End If
                            Next
                            If m_singlePick Then '单一拾取
                                For Each ref As Reference In listRef
                                    Dim itemstr As String = GetFaceReference(m_doc, ref)
                                    If edit.Contains(itemstr) = False Then
                                        edit.Add(itemstr, itemstr)
                                    End If
                                Next
                            Else
                                GetFaceReference(m_doc, listRef, edit)
                            End If
                            ' Rebuilds the string in insertion order. For example, existing
                            ' "1Îa:b" plus a pick "2Îa:b" gives "1Îa:b;2Îa:b".
                            strFaceRef = ""
                            If edit.Count > 0 Then
                                For Each itemstr As String In edit
                                    strFaceRef &= itemstr & ";"
                                Next
                                If strFaceRef.Length > 0 Then
                                    strFaceRef = strFaceRef.Substring(0, strFaceRef.Length - 1)
                                    m_isChange = True
                                    Dim faceInfo As New ComputeFaceInfo
                                    faceInfo.id = 0
                                    faceInfo.typename = typeName
                                    faceInfo.countitem = countItem
                                    faceInfo.face = strFaceRef
                                    ' Remove-then-add is needed because Collection keys cannot be
                                    ' overwritten.
                                    m_colTempCalcFace.Remove(typeName & countItem)
                                    m_colTempCalcFace.Add(faceInfo, typeName & countItem)
                                End If
                            End If
                            ' Redraws with the merged string, using the same element choice and
                            ' ave handling as column 2.
                            Dim ave As Integer = 0
                            AxEWdraw1.DeleteAll()
                            If cboxElem.Text = "全选" Then
                                '所有
                                For Each elemId As ElementId In m_listElemId
                                    Dim elem As Element = m_doc.GetElement(elemId)
                                    If elem IsNot Nothing Then
                                        Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
                                        DrawFace(m_doc, solids, strFaceRef, elem, ave)
                                    End If
                                Next
                            Else
                                Dim temp As String = cboxElem.Text '族名
                                If temp.Length > 0 Then
                                    m_elem = m_doc.GetElement(New ElementId(CInt(temp.Substring(temp.LastIndexOf(":") + 1))))
                                End If
                                If m_elem IsNot Nothing Then
                                    Dim solids() As Solid = CalcGeometry3D.GetSolids(m_elem, False, ViewDetailLevel.Fine)
                                    DrawFace(m_doc, solids, strFaceRef, m_elem, ave)
                                End If
                            End If

                            dgvInfo.Rows(dgvInfo.CurrentCell.RowIndex).Cells(1).Value = ave
                            If ave > 0 Then
                                Dim elemText As String = cboxElem.Text
                                ' Adds the "族类型:" prefix when the merged faces produced a non-zero
                                ' ave.
                                If elemText <> "全选" AndAlso elemText.Substring(0, 3).Contains("族类型") = False Then
                                    elemText = "族类型:" & elemText
                                    ResetComboBoxText(cboxElem, cboxElem.Text, elemText)
                                End If
                            End If

                        End If
                    End If
                    AxEWdraw1.ZoomALL()
                    SetViewDirection(cBoxView.SelectedIndex)
                ElseIf dgvInfo.CurrentCell.ColumnIndex = 4 Then
                    '清除
                    If m_colTempCalcFace.Contains(typeName & countItem) Then
                        ' Clearing only acts when the row has a record with a non-empty face
                        ' string. Otherwise it only rezooms the view.
                        Dim strFaceRef As String = DirectCast(m_colTempCalcFace.Item(typeName & countItem), ComputeFaceInfo).face
                        If strFaceRef IsNot Nothing AndAlso strFaceRef.Length > 0 Then
                            m_isChange = True
                            strFaceRef = ""

                            Dim faceInfo As New ComputeFaceInfo
                            faceInfo.id = 0
                            faceInfo.typename = typeName
                            faceInfo.countitem = countItem
                            ' The record is kept with an empty face instead of being removed.
                            ' dgvInfo_SelectionChanged checks m_colTempCalcFace first, so the
                            ' cleared row does not fall back to its entry in m_colCalcFace.
                            faceInfo.face = ""
                            m_colTempCalcFace.Remove(typeName & countItem)
                            m_colTempCalcFace.Add(faceInfo, typeName & countItem)


                            Dim ave As Integer = 0
                            AxEWdraw1.DeleteAll()
                            If cboxElem.Text = "全选" Then
                                '所有
                                For Each elemId As ElementId In m_listElemId
                                    Dim elem As Element = m_doc.GetElement(elemId)
                                    If elem IsNot Nothing Then
                                        Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
                                        ' Drawing with an empty face string is what leaves ave at
                                        ' the value DrawFace gives for no faces.
                                        DrawFace(m_doc, solids, strFaceRef, elem, ave)
                                    End If
                                Next
                            Else
                                Dim temp As String = cboxElem.Text '族名
                                If temp.Length > 0 Then
                                    m_elem = m_doc.GetElement(New ElementId(CInt(temp.Substring(temp.LastIndexOf(":") + 1))))
                                End If
                                If m_elem IsNot Nothing Then
                                    Dim solids() As Solid = CalcGeometry3D.GetSolids(m_elem, False, ViewDetailLevel.Fine)
                                    DrawFace(m_doc, solids, strFaceRef, m_elem, ave)
                                End If
                            End If
                            dgvInfo.Rows(dgvInfo.CurrentCell.RowIndex).Cells(1).Value = ave
                            ' When nothing is drawn, the prefix is removed. Substring(4) strips
                            ' "族类型:" (three characters plus the colon), so "族类型:Door:4711" becomes
                            ' "Door:4711".
                            If ave = 0 Then
                                Dim elemText As String = cboxElem.Text
                                If elemText <> "全选" AndAlso elemText.Substring(0, 3).Contains("族类型") Then
                                    elemText = elemText.Substring(4)
                                    ResetComboBoxText(cboxElem, cboxElem.Text, elemText)
                                End If
                            End If
                        End If
                    End If
                    ' Zoom and view direction are reapplied even when nothing was cleared.
                    AxEWdraw1.ZoomALL()
                    SetViewDirection(cBoxView.SelectedIndex)
                End If

            Catch ex As Exception
            End Try
        End If
    End Sub

    '重置cbox.Text   修改了相应值，如果有字段改变则刷新改变字段值
    Private Sub ResetComboBoxText(cbox As System.Windows.Forms.ComboBox, sourceText As String, destText As String)
        ' Copies the item texts, replaces sourceText with destText at the selected index, reloads
        ' the items and restores the selection. Callers pass the current combo text as sourceText,
        ' which is the selected item, so the replacement lands where the old text was. If
        ' sourceText is not an item, the list is reloaded unchanged.
        Dim arr As New ArrayList
        Dim index As Integer = cbox.SelectedIndex
        For i As Integer = 0 To cbox.Items.Count - 1
            arr.Add(cbox.GetItemText(cbox.Items.Item(i)))
        Next
        If arr.Contains(sourceText) Then
            arr.Remove(sourceText)
            arr.Insert(index, destText)
        End If
        cbox.Items.Clear()
        For Each itemStr As String In arr
            cbox.Items.Add(itemStr)
        Next
        ' Setting SelectedIndex after Items.Clear raises the combo's selection-change event again.
        cbox.SelectedIndex = index
    End Sub
#End Region

#Region "Dgv绘图修改表头相关"

    ''' <summary>
    ''' Paints merged header cells. Each TopHeader covers the columns Index through Index + Span -
    ''' 1, and one block with centred text is drawn across all of them.
    ''' </summary>
    Private Sub dgvInfo_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvInfo.CellPainting
        Dim dgv As DataGridView = TryCast(sender, DataGridView)
        ' Row index -1 is the column-header row. Data cells are left to default painting.
        If e.RowIndex = -1 Then
            For Each header As TopHeader In Headers
                If e.ColumnIndex >= header.Index AndAlso e.ColumnIndex < header.Index + header.Span Then
                    If e.ColumnIndex = header.Index Then
                        ' Top, left and height are captured only while painting the first column
                        ' of a span. Later columns of the same span reuse these fields, so they
                        ' depend on the first column having been painted earlier.
                        cellTop = e.CellBounds.Top
                        cellLeft = e.CellBounds.Left
                        cellHeight = e.CellBounds.Height
                    End If

                    Dim spanWidth As Integer = 0
                    ' For example, Index 1 and Span 2 with column widths 80 and 60 give a
                    ' spanWidth of 140.
                    For i As Integer = header.Index To header.Span + header.Index - 1
                        spanWidth += dgv.Columns(i).Width
                    Next

                    ' The whole span is filled from the first column's left edge, so each column
                    ' of the span repaints the full merged block.
                    Dim userClipRect As New RectangleF(cellLeft, cellTop, spanWidth, e.CellBounds.Height)

                    Using cellBackground As New SolidBrush(e.CellStyle.BackColor)
                        e.Graphics.FillRectangle(cellBackground, userClipRect)
                    End Using

                    Using gridPen As New Pen(System.Drawing.Color.Black)
                        e.Graphics.DrawLine(gridPen, cellLeft, cellTop, cellLeft + spanWidth, cellTop)
                        e.Graphics.DrawLine(gridPen, cellLeft, cellTop + cellHeight - 1, cellLeft + spanWidth, cellTop + cellHeight - 1)
                        width1 = 0
                        '边框
                        e.Graphics.DrawLine(gridPen, cellLeft - 1, cellTop, cellLeft - 1, cellTop + cellHeight)

                        For i As Integer = header.Index To header.Span + header.Index - 1
                            If i = 1 OrElse i = 2 Then
                                width1 += (dgv.Columns(i).Width - 1)
                            Else
                                width1 += dgv.Columns(i).Width
                            End If
                        Next

                        '文本显示策略
                        Dim cellTextSize As SizeF = e.Graphics.MeasureString(header.Text, e.CellStyle.Font)
                        ' Centres the text. For the 140-wide span and text 60 wide, dx = (140 -
                        ' 60) / 2 = 40.
                        Dim dx As Single = (spanWidth - cellTextSize.Width) / 2
                        Dim dy As Single = (cellHeight - cellTextSize.Height) / 2

                        If header.Text <> "" Then
                            '文本
                            Using textBrush As New SolidBrush(e.CellStyle.ForeColor)
                                e.Graphics.DrawString(header.Text, e.CellStyle.Font, textBrush, cellLeft + dx, cellTop + dy, StringFormat.GenericDefault)
                            End Using
                        End If

                        spanWidth = 0
                        width1 = 0
                    End Using
                    ' Marks the cell as painted so the grid does not draw its own header text over
                    ' the merged block. Columns outside every header keep default painting.
                    e.Handled = True
                End If
            Next
        End If
    End Sub
#End Region

#Region "面表格选择变化事件"
    ''' <summary>
    ''' Redraws the faces stored for the newly current row. While isDataRow is set, the handler
    ''' returns at once, so filling the grid does not trigger drawing.
    ''' </summary>
    Private Sub dgvInfo_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvInfo.SelectionChanged
        '选择相应的面
        If isDataRow Then Return
        If dgvInfo.Rows.Count = 0 OrElse dgvInfo.SelectedCells Is Nothing OrElse dgvInfo.SelectedCells.Count = 0 Then
            Exit Sub
        End If
        Dim curRow As DataGridViewRow = dgvInfo.CurrentRow
        If curRow Is Nothing Then
            Return
        End If
        Dim typeName As String = CStr(curRow.Cells(5).Value)
        Dim countItem As String = CStr(curRow.Cells(0).Value)
        Dim faceInfo As ComputeFaceInfo = Nothing
        ' Faces edited in this session take precedence over the saved set in m_colCalcFace.
        If m_colTempCalcFace.Contains(typeName & countItem) Then
            faceInfo = DirectCast(m_colTempCalcFace.Item(typeName & countItem), ComputeFaceInfo)
        ElseIf m_colCalcFace.Contains(typeName & countItem) Then
            faceInfo = DirectCast(m_colCalcFace.Item(typeName & countItem), ComputeFaceInfo)
        End If
        Dim strFaceRef As String = ""
        If faceInfo IsNot Nothing Then
            strFaceRef = faceInfo.face
            ' The view is cleared whenever a record exists. It is redrawn only when the face
            ' string is non-empty, so an empty record leaves the view blank and cell 1 unchanged.
            AxEWdraw1.DeleteAll()
            If strFaceRef <> "" Then
                '精细绘图//参照绘图有问题
                Dim density As Integer = 0
                ' Draws only m_elem when one is set, ignoring the combo text. Otherwise every
                ' element in m_listElemId is drawn.
                If m_elem IsNot Nothing Then
                    Dim solids() As Solid = CalcGeometry3D.GetSolids(m_elem, False, ViewDetailLevel.Fine)
                    DrawFace(m_doc, solids, strFaceRef, m_elem, density)
                ElseIf m_listElemId.Count > 0 Then
                    For Each elemId As ElementId In m_listElemId
                        Dim elem As Element = m_doc.GetElement(elemId)
                        If elem IsNot Nothing Then
                            Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
                            DrawFace(m_doc, solids, strFaceRef, elem, density)
                        End If
                    Next
                End If
                ' Stores DrawFace's resulting value in the row's cell 1, as the click handler
                ' does.
                dgvInfo.CurrentRow.Cells(1).Value = density '选择行密度 
                AxEWdraw1.ZoomALL()
                SetViewDirection(cBoxView.SelectedIndex)
            End If
        End If
    End Sub
#End Region

#Region "获取面名称"
    '根据引用获取面
    Private Function GetFaceByReference(ByVal doc As Document, ByVal ref As Reference, ByVal elem As Element) As Face
        ' Finds the face of elem whose stable representation matches the reference. It returns
        ' Nothing when the reference has no representation, elem has no solids, or no face
        ' matches.
        Dim strRef As String = ref.ConvertToStableRepresentation(doc)
        If strRef Is Nothing OrElse strRef.Length = 0 Then Return Nothing
        Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then Return Nothing
        Dim findFace As Face = Nothing
        For Each solidItem As Solid In solids
            For Each face1 As Face In solidItem.Faces
                ' For a family instance whose representation contains "Î", the text is split on
                ' the capital letter "I". The part after the first colon of the last piece is then
                ' compared against each face's own representation.
                If TypeOf elem Is FamilyInstance AndAlso strRef.Contains("Î") Then
                    Dim arr() As String = strRef.Split("I"c)
                    Dim rrr As String = arr(arr.Length - 1)
                    rrr = rrr.Substring(rrr.IndexOf(":") + 1, rrr.Length - rrr.IndexOf(":") - 1)
                    If face1.Reference.ConvertToStableRepresentation(doc) = rrr Then
                        findFace = face1
                        Exit For
                    End If
                Else
                    ' Other elements compare the full representation strings directly.
                    If face1.Reference.ConvertToStableRepresentation(doc) = strRef Then
                        findFace = face1
                        Exit For
                    End If
                End If
            Next
        Next
        Return findFace
    End Function

    '获取一个面的引用
    Private Function GetFaceReference(ByVal doc As Document, ByVal ref As Reference) As String
        ' Builds one face key from the element id and the last two colon-separated parts of the
        ' stable representation. For example, element 123 with "a:b:c:d" gives "123Îc:d". An empty
        ' representation or a missing element gives "".
        Dim strRef As String = ref.ConvertToStableRepresentation(doc)
        If strRef Is Nothing OrElse strRef.Length = 0 Then Return ""
        Dim faceName As String = String.Empty
        Dim elem As Element = doc.GetElement(ref.ElementId)
        If elem Is Nothing Then Return ""
        ' A representation with fewer than two colon-separated parts makes the index negative and
        ' throws.
        Dim rrr() As String = strRef.Split(":")
        faceName = elem.Id.IntegerValue.ToString & "Î" & rrr(rrr.Length - 2) & ":" & rrr(rrr.Length - 1)
        Return faceName
    End Function

    '获取多个引用中的相同类型相同面的引用
    Private Function GetFaceReference(ByVal doc As Document, ByVal listRef As List(Of Reference)) As String
        ' Returns the keys of every picked face plus, for each pick, the same face on every other
        ' instance of the same type in the same category. Keys are joined by ";" with a trailing
        ' separator that the caller trims. An empty or Nothing list returns "".
        If listRef Is Nothing OrElse listRef.Count = 0 Then
            Return ""
        End If
        Dim faceRef As String = "" '面名称集合
        Dim colTemp As New Collection '用于记录面名称的集合
        Dim filterCollector As New FilteredElementCollector(doc)
        For Each ref As Reference In listRef
            Dim elem As Element = doc.GetElement(ref.ElementId)
            If elem Is Nothing Then
                Continue For
            End If
            Dim strRef As String = ref.ConvertToStableRepresentation(doc)
            If strRef Is Nothing OrElse strRef.Length = 0 Then
                Continue For
            End If
            Dim arr() As String = strRef.Split(":")
            Dim refName As String = elem.Id.IntegerValue.ToString & "Î" & arr(arr.Length - 2) & ":" & arr(arr.Length - 1)
            ' colTemp keeps each key once across all picks, so picking two instances of one type
            ' does not repeat the shared faces.
            If colTemp.Contains(refName) = False Then
                colTemp.Add(refName, refName)
                faceRef &= refName & ";"
            End If

            ' The element's category id is cast to BuiltInCategory to collect all non-type
            ' elements of that category.
            Dim catagory As BuiltInCategory = CType(elem.Category.Id.IntegerValue, BuiltInCategory)
            filterCollector = New FilteredElementCollector(doc)

            Dim listTemp As List(Of Element) = filterCollector.OfCategory(catagory).WhereElementIsNotElementType().ToElements()

            ' Count is used as a condition, so any non-zero count passes.
            If listTemp IsNot Nothing AndAlso listTemp.Count Then
                For Each elem1 As Element In listTemp
                    If elem1.Id.IntegerValue <> elem.Id.IntegerValue Then
                        ' Only other instances sharing the picked element's type id are searched,
                        ' and the picked element itself is skipped.
                        If elem1.GetTypeId.IntegerValue = elem.GetTypeId.IntegerValue Then
                            Dim solids() As Solid = CalcGeometry3D.GetSolids(elem1, False, ViewDetailLevel.Fine)
                            For Each solidItem As Solid In solids

                                For Each faceItem As Face In solidItem.Faces
                                    If faceItem.Reference IsNot Nothing Then
                                        Dim rrr2 As String = faceItem.Reference.ConvertToStableRepresentation(doc)
                                        If rrr2 Is Nothing OrElse rrr2.Length = 0 Then
                                            Continue For
                                        End If
                                        Dim arrItem2() As String = rrr2.Split(":")
                                        ' Faces match when the last two representation parts are
                                        ' equal, which pairs the same face of the type's geometry
                                        ' on different instances. For example, "123Îc:d" on the
                                        ' pick adds "456Îc:d" for a same-type instance 456.
                                        If arr(arr.Length - 2) & ":" & arr(arr.Length - 1) = arrItem2(arrItem2.Length - 2) & ":" & arrItem2(arrItem2.Length - 1) Then
                                            '面一致
                                            refName = elem1.Id.IntegerValue.ToString & "Î" & arrItem2(arrItem2.Length - 2) & ":" & arrItem2(arrItem2.Length - 1)
                                            If colTemp.Contains(refName) = False Then
                                                colTemp.Add(refName, refName)
                                                faceRef &= refName & ";"
                                            End If
                                        End If
                                    End If
                                Next

                            Next
                        End If
                    End If
                Next
            End If

        Next
        ' An empty result means no pick yielded a usable key. Otherwise the string ends with ";".
        Return faceRef
    End Function

#End Region

End Class
