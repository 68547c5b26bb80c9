' Handles the face-selection form's 3D viewer controls and its list of counted items.
' GetFaceReference turns picked face references into "elementId$token;token" keys and extends each
' one to the matching face on other instances of the same category and type. The button handlers
' drive the AxEWdraw1 viewer (pan, orbit, zoom all, preset views) and edit dgvInfo rows, whose
' column 0 holds the item name, column 1 a face count and column 5 the type name. Edits are staged
' in m_colTempAdd, m_colTempDel and m_colTempCalcFace, apart from the committed m_colCountItem and
' m_colCalcFace, and several handlers set m_isChange.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports RevitLib

Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing


Partial Public Class FaceSelectionFrm
    Inherits System.Windows.Forms.Form

#Region "右键操作类"

    ''' <summary>
    ''' Fills colFace with one string key per face, stored as both value and key so that Contains
    ''' can reject duplicates. colFace is ByRef because it is created here when the caller passes
    ''' Nothing, but an empty or Nothing listRef returns before that, leaving it Nothing.
    ''' </summary>
    Private Sub GetFaceReference(ByVal doc As Document, ByVal listRef As List(Of Reference), ByRef colFace As Collection)
        If listRef Is Nothing OrElse listRef.Count = 0 Then
            Return
        End If
        If colFace Is Nothing Then
            colFace = New Collection
        End If
        Dim str As String = ""
        For Each refer As Reference In listRef
            Dim elem As Element = doc.GetElement(refer.ElementId)
            If elem Is Nothing Then
                Continue For
            End If
            ' Only the last two colon-separated tokens of the stable representation are kept, so
            ' keys for the same face on different elements differ only in the id before "$"; for
            ' example, tokens ending "A" and "B" on element 1234 give "1234$A;B".
            Dim geFaceStr As String = refer.ConvertToStableRepresentation(doc)
            If geFaceStr Is Nothing OrElse geFaceStr.Length = 0 Then
                Continue For
            End If
            Dim resArr As String() = geFaceStr.Split(CChar(":"))
            str = elem.Id.IntegerValue.ToString & "$" & resArr(resArr.Length - 2) & ";" & resArr(resArr.Length - 1)
            If Not colFace.Contains(str) Then
                colFace.Add(str, str)
            End If
#Region "查找类似构件"
            Dim categoryID As BuiltInCategory = CType(elem.Category.Id.IntegerValue, BuiltInCategory)
            ' Searches every non-type element in the picked element's category; the loop below
            ' keeps only other elements that share its type id.
            Dim listElem As List(Of Element) = CType(New FilteredElementCollector(doc).OfCategory(categoryID).WhereElementIsNotElementType().ToElements(), List(Of Element))
            If listElem Is Nothing OrElse listElem.Count = 0 Then
                Continue For
            End If
            For Each elementData As Element In listElem
                If elementData.Id.IntegerValue = elem.Id.IntegerValue Then
                    Continue For
                End If
                If elementData.GetTypeId().IntegerValue <> elem.GetTypeId().IntegerValue Then
                    Continue For
                End If
                ' Solids are taken at Fine detail; each face of each solid is compared with the
                ' picked face by its last two stable-representation tokens.
                Dim geomElementData As Solid() = CalcGeometry3D.GetSolids(elementData, False, ViewDetailLevel.Fine)
                For i As Integer = 0 To geomElementData.Length - 1
                    Dim solid As Solid = geomElementData(i)
                    For Each face1 As Autodesk.Revit.DB.Face In solid.Faces
                        Dim faceStr As String = face1.Reference.ConvertToStableRepresentation(doc)
                        If faceStr Is Nothing OrElse faceStr.Length = 0 Then
                            Continue For
                        End If
                        Dim resArr1 As String() = faceStr.Split(CChar(":"))
                        Dim faceData As String = resArr1(resArr1.Length - 2) + ";" + resArr1(resArr1.Length - 1)
                        ' Rebuilt from the picked reference on each pass, so a face matches when
                        ' its token pair equals the picked one, e.g. "A;B" = "A;B", and is then
                        ' keyed under the other element's id.
                        Dim faceDatastr As String = resArr(resArr.Length - 2) + ";" + resArr(resArr.Length - 1)
                        If faceDatastr <> faceData Then
                            Continue For
                        End If
                        str = elementData.Id.IntegerValue.ToString & "$" & resArr1(resArr1.Length - 2) & ";" & resArr1(resArr1.Length - 1)
                        If Not colFace.Contains(str) Then
                            colFace.Add(str, str)
                        End If
                    Next
                Next
            Next
#End Region
        Next
    End Sub
#End Region

#Region "按钮事件"


    ''' <summary>
    ''' 平移
    ''' </summary>
    Private Sub btnTranslate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTranslate.Click
        ' Switches the viewer into its pan command.
        Me.AxEWdraw1.ToDrawPan()
    End Sub

    ''' <summary>
    ''' 旋转
    ''' </summary>
    Private Sub btnRotate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRotate.Click
        ' The active viewer command is cancelled before orbit starts.
        Me.AxEWdraw1.CancelCommand()
        Me.AxEWdraw1.ToDrawOrbit()
    End Sub


    ''' <summary>
    ''' 居中
    ''' </summary>
    Private Sub btnCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCenter.Click
        ' Zooms the viewer so all drawn content fits.
        Me.AxEWdraw1.ToDrawZoomAll()
    End Sub

    ''' <summary>
    ''' Forwards the combo box index to SetViewDirection.
    ''' </summary>
    Private Sub cBoxView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cBoxView.SelectedIndexChanged
        SetViewDirection(cBoxView.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Maps list index 0–9 to viewer condition 1–10, so index 3 gives SetViewCondition(4); any
    ''' other index, such as -1 when nothing is selected, changes nothing.
    ''' </summary>
    Private Sub SetViewDirection(ByVal index As Integer)
        Select Case index
            Case 0
                Me.AxEWdraw1.SetViewCondition(1)
            Case 1
                Me.AxEWdraw1.SetViewCondition(2)
            Case 2
                Me.AxEWdraw1.SetViewCondition(3)
            Case 3
                Me.AxEWdraw1.SetViewCondition(4)
            Case 4
                Me.AxEWdraw1.SetViewCondition(5)
            Case 5
                Me.AxEWdraw1.SetViewCondition(6)
            Case 6
                Me.AxEWdraw1.SetViewCondition(7)
            Case 7
                Me.AxEWdraw1.SetViewCondition(8)
            Case 8
                Me.AxEWdraw1.SetViewCondition(9)
            Case 9
                Me.AxEWdraw1.SetViewCondition(10)
        End Select
    End Sub
#End Region

#Region "控件右键按钮"
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' With no temporary hide/isolate active, the user picks a new element; otherwise the
            ' else branch hands the work to the external event.
            If Not m_doc.ActiveView.IsTemporaryHideIsolateActive() Then
                Dim pick As Reference = m_uiApp.ActiveUIDocument.Selection.PickObject(Autodesk.Revit.UI.Selection.ObjectType.Element)
                ' Starts as the current element, so the checks below also run when no reference
                ' comes back.
                Dim pickElem As Element = m_elem
                If pick IsNot Nothing Then
                    pickElem = m_doc.GetElement(pick.ElementId)
                End If

                ' The element's "族与类型" parameter value must be one of s_selClassnameArr; the
                ' message lists every allowed name joined with commas, including a trailing one.
                Dim strName As String = RevitDBOClass.GetProperValue(pickElem, m_doc, "族与类型")
                Dim strMessageDlg As String = ""
                For Each classnameData As String In s_selClassnameArr
                    strMessageDlg = strMessageDlg + classnameData + ","
                Next
                If String.IsNullOrWhiteSpace(strName) OrElse Not s_selClassnameArr.Contains(strName) Then
                    MessageBox.Show("[" + strName + "]构件不符合规则,只能选择[" + strMessageDlg + "]构件", "提示")
                    Return
                End If
                ' The stored element changes and the viewer is cleared only for a new pick that
                ' passed the check.
                If pick IsNot Nothing Then
                    m_elem = pickElem
                    Me.AxEWdraw1.DeleteAll()
                End If
                ' The handler gets the element first, then the 3D view is set, data is prepared
                ' and the form is bound, in that order.
                m_handler.m_elem = m_elem
                SetActiveView3D()
                DataPreparation()
                BindData(m_doc, m_elem)
            Else
                ' Type 2 is set on the handler before Raise so the external event runs that mode;
                ' m_elem is then cleared.
                m_handler.m_type = 2
                m_event.Raise()
                m_elem = Nothing
            End If
        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
        Catch ex As Exception
            MessageBox.Show(ex.Message, "提示")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a new empty item under the type selected in dgvType.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        If Me.dgvType.CurrentRow Is Nothing Then
            Return
        End If
        Dim strName As String = CStr(Me.dgvType.CurrentRow.Cells(0).Value)
        If strName Is Nothing OrElse strName.Length = 0 Then
            Return
        End If
        Dim nIndex As Integer = 1
        Dim strCountItem As String = ""
        Dim isContain As Boolean = False
        ' Finds the lowest n for which "实体n" is neither committed for this type in m_colCountItem
        ' nor pending in m_colTempAdd; with 实体1 and 实体2 taken, it yields 实体3. m_colTempAdd is
        ' keyed by item name only, so a pending item under any type also blocks the name.
        Do
            strCountItem = "实体" & nIndex.ToString
            If m_colCountItem.Contains(strName) AndAlso (CType(m_colCountItem(strName), Collection)).Contains(strCountItem) Then
                isContain = True
            End If
            If m_colTempAdd.Contains(strCountItem) Then
                isContain = True
            End If
            If Not isContain Then
                Exit Do
            Else
                nIndex = nIndex + 1
                isContain = False
            End If
        Loop
        ' The pending face entry is keyed by type name followed by item name, starts with an empty
        ' face and id 0, and is added only if that key is not already present.
        If Not m_colTempCalcFace.Contains(strName & strCountItem) Then
            Dim info As New ComputeFaceInfo
            info.typename = strName
            info.countitem = strCountItem
            info.face = ""
            info.id = 0
            m_colTempCalcFace.Add(info, strName & strCountItem)
        End If

        Dim ncount As Integer = 0
        ' New row: item name, a count of 0, three empty cells and the type name in column 5.
        Me.dgvInfo.Rows.Add(strCountItem, ncount, "", "", "", strName)
        m_colTempAdd.Add(strCountItem, strCountItem)

        ' After sorting by item name, the new row's first cell is selected so it becomes visible.
        Me.dgvInfo.Sort(Me.dgvInfo.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        For Each row As DataGridViewRow In Me.dgvInfo.Rows
            If row.Cells(0).Value = strCountItem Then
                row.Cells(0).Selected = True
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Duplicates the current row's item with the same face string under a new "副本" name.
    ''' </summary>
    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        If Me.dgvInfo.CurrentRow Is Nothing Then
            Return
        End If
        Dim row As DataGridViewRow = Me.dgvInfo.CurrentRow
        Dim strName As String = CStr(row.Cells(5).Value)
        Dim strCountItem As String = CStr(row.Cells(0).Value)
        If strName Is Nothing OrElse strCountItem Is Nothing Then
            Return
        End If
        Dim strFace As String = ""
        ' The committed face is read first and then replaced by any pending one, so staged edits
        ' win.
        If m_colCalcFace.Contains(strName & strCountItem) Then
            strFace = (CType(m_colCalcFace(strName & strCountItem), ComputeFaceInfo)).face
        End If
        If m_colTempCalcFace.Contains(strName & strCountItem) Then
            strFace = (CType(m_colTempCalcFace(strName & strCountItem), ComputeFaceInfo)).face
        End If

        Dim nIndex As Integer = 1
        Dim strCountItemnew As String = strCountItem & "副本" & nIndex.ToString
        ' Picks the lowest free suffix: copying 实体1 gives 实体1副本1, or 实体1副本2 if that name is
        ' already committed for this type or pending.
        While True
            If m_colCountItem.Contains(strName) AndAlso (CType(m_colCountItem(strName), Collection)).Contains(strCountItemnew) Then
                nIndex = nIndex + 1
                strCountItemnew = strCountItem & "副本" & nIndex.ToString
                Continue While
            End If
            If m_colTempAdd.Contains(strCountItemnew) Then
                nIndex = nIndex + 1
                strCountItemnew = strCountItem & "副本" & nIndex.ToString
                Continue While
            End If
            Exit While
        End While
        Dim info As New ComputeFaceInfo
        info.id = 0
        info.typename = strName
        info.countitem = strCountItemnew
        info.face = strFace

        m_colTempAdd.Add(strCountItemnew, strCountItemnew)
        ' Any stale pending entry under the new key is replaced, since Collection.Add rejects a
        ' duplicate key.
        If m_colTempCalcFace.Contains(strName & strCountItemnew) Then
            m_colTempCalcFace.Remove(strName & strCountItemnew)
            m_colTempCalcFace.Add(info, strName & strCountItemnew)
        Else
            m_colTempCalcFace.Add(info, strName & strCountItemnew)
        End If

        Dim ncount As Integer = 0
        ' The count shown is the number of ";"-separated entries after one trailing ";" is
        ' dropped, so "a;b;c;" gives 3; an empty face leaves 0.
        If strFace IsNot Nothing AndAlso strFace.Length > 0 Then
            If strFace.EndsWith(";") Then
                strFace = strFace.Substring(0, strFace.Length - 1)
            End If
            Dim resArr As String() = strFace.Split(";"c)
            If resArr IsNot Nothing AndAlso resArr.Length > 0 Then
                ncount = resArr.Length
            End If
        End If
        Me.dgvInfo.Rows.Add(strCountItemnew, ncount, "", "", "", strName)
    End Sub

    ''' <summary>
    ''' Copies the current row's face string and column 1 count onto the other rows chosen in
    ''' AddFrm.
    ''' </summary>
    Private Sub btnSame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSame.Click
        If Me.dgvInfo.CurrentRow Is Nothing Then
            Return
        End If
        Dim addfrmdata As New AddFrm()
        ' The dialog is offered every row name except the current one, each used as its own key.
        If Me.dgvInfo.Rows.Count > 0 Then
            For Each row As DataGridViewRow In Me.dgvInfo.Rows
                If Not row.Cells(0).Value = Me.dgvInfo.CurrentRow.Cells(0).Value Then
                    addfrmdata.m_colAllItem.Add(row.Cells(0).Value, CStr(row.Cells(0).Value))
                End If
            Next
        End If
        Dim dlgResult As DialogResult = addfrmdata.ShowDialog()
        addfrmdata.Dispose()
        If dlgResult <> Windows.Forms.DialogResult.OK Then
            Return
        End If
        Dim rowdata As DataGridViewRow = Me.dgvInfo.CurrentRow
        Dim strName As String = CStr(rowdata.Cells(5).Value)
        Dim strCountItem As String = CStr(rowdata.Cells(0).Value)
        ' Column 1 holds the face count, and it is copied unchanged to each target row below.
        Dim nID As Integer = CInt(rowdata.Cells(1).Value)
        If strName Is Nothing OrElse strCountItem Is Nothing Then
            Return
        End If

        ' Same precedence as in btnCopy_Click: the pending face overrides the committed one.
        Dim strFace As String = ""
        If m_colCalcFace.Contains(strName & strCountItem) Then
            strFace = (CType(m_colCalcFace(strName & strCountItem), ComputeFaceInfo)).face
        End If
        If m_colTempCalcFace.Contains(strName & strCountItem) Then
            strFace = (CType(m_colTempCalcFace(strName & strCountItem), ComputeFaceInfo)).face
        End If

        For Each row As DataGridViewRow In Me.dgvInfo.Rows
            If row.Cells(0).Value = strCountItem Then
                Continue For
            End If
            ' A chosen row is updated only if it has a pending entry under this row's type name;
            ' rows without one are skipped.
            If addfrmdata.m_colSelectedItem.Contains(CStr(row.Cells(0).Value)) AndAlso Me.m_colTempCalcFace.Contains(strName + row.Cells(0).Value) Then
                m_isChange = True
                ' Remove and re-add because a Collection key cannot be reassigned in place.
                m_colTempCalcFace.Remove(strName + row.Cells(0).Value)
                Dim info As New ComputeFaceInfo
                info.id = 0
                info.typename = strName
                info.countitem = CStr(row.Cells(0).Value)
                info.face = strFace
                Me.m_colTempCalcFace.Add(info, strName + row.Cells(0).Value)
                row.Cells(1).Value = nID
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes the current row and stages its deletion.
    ''' </summary>
    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        If Me.dgvInfo.CurrentRow Is Nothing Then
            Return
        End If
        m_isChange = True
        Dim row As DataGridViewRow = Me.dgvInfo.CurrentRow
        Dim n As Integer = row.Index
        Dim strName As String = CStr(row.Cells(5).Value)
        Dim strCountItem As String = CStr(row.Cells(0).Value)
        If strName Is Nothing OrElse strCountItem Is Nothing Then
            Return
        End If
        ' An item is marked in m_colTempDel and its row removed only once; a second delete of the
        ' same name leaves the grid alone.
        If Not m_colTempDel.Contains(strCountItem) Then
            m_colTempDel.Add(strCountItem, strCountItem)
            Me.dgvInfo.Rows.RemoveAt(n)
        End If

        ' An item added in this session and not yet committed leaves no delete mark: it is dropped
        ' from both m_colTempAdd and m_colTempDel.
        If m_colTempAdd.Contains(strCountItem) Then
            m_colTempAdd.Remove(strCountItem)
            If m_colTempDel.Contains(strCountItem) Then
                m_colTempDel.Remove(strCountItem)
            End If
        End If
        ' Any pending face data for the item is discarded.
        If m_colTempCalcFace.Contains(strName & strCountItem) Then
            m_colTempCalcFace.Remove(strName & strCountItem)
        End If
    End Sub

    ''' <summary>
    ''' Marks every row's item as deleted and blanks its pending face string, then empties the grid
    ''' and the viewer.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        For Each row As DataGridViewRow In Me.dgvInfo.Rows
            Dim strName As String = CStr(row.Cells(5).Value)
            Dim strCountItem As String = CStr(row.Cells(0).Value)
            If strName Is Nothing OrElse strCountItem Is Nothing Then
                Continue For
            End If
            ' Unlike btnDel_Click, items pending in m_colTempAdd are not removed, and their
            ' pending entries are kept with an empty face.
            If Not m_colTempDel.Contains(strCountItem) Then
                m_colTempDel.Add(strCountItem, strCountItem)
            End If
            If m_colTempCalcFace.Contains(strName & strCountItem) Then
                ' The face is blanked and the entry is stored back under the same key.
                Dim info As ComputeFaceInfo = CType(m_colTempCalcFace(strName & strCountItem), ComputeFaceInfo)
                info.face = ""
                m_colTempCalcFace.Remove(strName & strCountItem)
                m_colTempCalcFace.Add(info, strName & strCountItem)
            End If
        Next
        ' m_isChange is set, and the grid and drawing are cleared, only when at least one row
        ' existed.
        If Me.dgvInfo.Rows.Count > 0 Then
            m_isChange = True
            Me.dgvInfo.Rows.Clear()
            Me.AxEWdraw1.DeleteAll()
        End If

    End Sub
#End Region

End Class
