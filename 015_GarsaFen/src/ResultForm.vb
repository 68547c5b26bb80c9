' Checks each opening result's generated element against old elements, other beams and its host
' wall, then lists them in a grid with a status and a proposed action. `Init` must run first: it
' creates the shared handler and its `ExternalEvent`, fills the action column, classifies every
' result row and deletes the temporary 3D view. The buttons and double-clicks then write delete
' ids, a select id or an event kind onto that handler and raise the event so Revit does the work.
' Column 0 holds the new element id, column 1 the opening id and column 5 the chosen action text.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB


Public Class ResultForm

    ''' <summary>
    ''' Shared with every handler below, which set `m_DeleteIds`, `m_SelectId` or `m_Event` on it
    ''' before each `Raise`.
    ''' </summary>
    Dim m_Handler As ConvertEventHandler


    Dim m_ExEvent As ExternalEvent

    Public Sub Init(uidoc As UIDocument, OldElemIds As List(Of ElementId), ClassName As String, list As List(Of GLResult))
        '获取屏幕大小，设置窗体显示位置
        Dim rect As System.Drawing.Rectangle
        rect = System.Windows.Forms.SystemInformation.WorkingArea
        ' Puts the form at the right edge with a 5 px margin, centred vertically: a 1920x1040
        ' working area and a 400x600 form give (1515, 220).
        Me.Location = New System.Drawing.Point(rect.Size.Width - Me.Size.Width - 5, (rect.Size.Height - Me.Size.Height) / 2)

        m_Handler = New ConvertEventHandler
        ' The form only queues work through this event, and `Raise` runs the handler in Revit's
        ' API context.
        m_ExEvent = ExternalEvent.Create(m_Handler)
        m_Handler.m_Form = Me
        m_Handler.m_uidoc = uidoc

        Dim doc = uidoc.Document
        ' 提交处理状态
        Dim str1 = "正确"
        Dim strMsg1 = "与其它梁相交"
        Dim strMsg2 = "超出墙体构件"
        Dim strMsg3 As String = "重复布置"

        ' Button handlers compare column 5 against these exact strings, and the batch editor
        ' writes the same strings, so all of them must stay identical.
        Dim sArray = {"正常(不处理)", "删除", "检查后再布置"}
        For i = 0 To sArray.Length - 1
            Column3.Items.Add(sArray(i))
        Next

        ' If the temporary 3D view can't be created, `Init` returns with the grid empty.
        Dim acview3d = Part3DViewClass.Create3DView(doc, "临时三维视图", True)
        If acview3d Is Nothing Then Exit Sub

        ' Gathers every beam id from the first class list, and from the second list except the
        ' current `ClassName`. Same-class overlaps are found by the outline test below instead.
        Dim BeamIds = New List(Of ElementId)
        For Each item As String In ComponentFunctionLib.GeometryClass.m_BeamClassNames
            Dim beamid = RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, item)
            BeamIds.AddRange(beamid)
        Next
        For Each item In ComponentFunctionLib.GeometryClass.m_BeamClassNames2
            If item = ClassName Then Continue For
            Dim beamid = RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, item)
            BeamIds.AddRange(beamid)
        Next



        ' Row i mirrors `list(i)`. The checks run in priority order: duplicate, beam intersection,
        ' wall height. The first hit sets status and action and moves on to the next result.
        For i = 0 To list.Count - 1
            If list(i).GLNewElems IsNot Nothing Then
                Dim elem = list(i).GLNewElems
                ElemGrid.Rows.Insert(i)
                ElemGrid.Rows.Item(i).Cells(0).Value = elem.Id.IntegerValue
                ElemGrid.Rows.Item(i).Cells(1).Value = list(i).GLOpening.Id.IntegerValue
                ElemGrid.Rows.Item(i).Cells(2).Value = list(i).GLOpening.Name
                ElemGrid.Rows.Item(i).Cells(3).Value = elem.Name


                Dim l = RevitGeometryLib.GeometryGraphy.GetLocationCurve(elem)
                ' Builds a solid from the location curve, adjusted by minus a third of its length
                ' (-2 for a 6-unit curve), extruded along -Z. Old elements are searched inside
                ' that solid.
                Dim newL = ComponentFunctionLib.GeometryMath.ExtendCurve(l, -l.Length / 3, 2, -9999)
                Dim Outline = ComponentFunctionLib.GeometryClass.CreateSolidFormCurve(doc, newL, 0.5, 2.5, New XYZ(0, 0, -1))

                Dim olds As IList(Of Element) = Nothing
                ' `olds` is filled by reference, and the `Count` check below expects a list back.
                RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(doc, Outline, olds, OldElemIds)

                If olds.Count <> 0 Then
                    Dim break = False
                    For Each old In olds
                        ' An old element whose "构件类型" property equals `ClassName` means a repeated
                        ' placement, so the new element is marked for deletion.
                        Dim oldclassname = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(old, "构件类型", doc)
                        If oldclassname = ClassName Then
                            ElemGrid.Rows.Item(i).Cells(4).Value = strMsg3
                            ElemGrid.Rows.Item(i).Cells(5).Value = "删除"
                            break = True
                            Exit For
                        End If
                    Next
                    If break = True Then Continue For
                End If


                Dim eles As IList(Of Element) = Nothing
                ' This second test intersects the new element's own geometry. `eles` may come back
                ' as `Nothing`, hence the guard.
                RevitLibIxreVik.RevitClass.GetElementByInteserct(doc, elem, eles)
                If Not eles Is Nothing Then
                    If eles.Count > 0 Then
                        Dim break = False
                        For Each ele In eles
                            If BeamIds.Contains(ele.Id) = True Then
                                ElemGrid.Rows.Item(i).Cells(4).Value = strMsg1
                                ElemGrid.Rows.Item(i).Cells(5).Value = "删除"
                                break = True
                                Exit For
                            End If
                        Next
                        If break = True Then Continue For
                    End If
                End If

                Dim hostWall As Wall = list(i).GLNewElemHostWalls
                ' The wall base equals its base level's elevation plus the base offset: a level at
                ' 3.0 with offset 0.5 gives 3.5.
                Dim hostLevel As Level = doc.GetElement(hostWall.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId())
                Dim nBaseOffset = hostWall.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble()
                Dim wallbase = hostLevel.Elevation + nBaseOffset


                Dim l1 = RevitGeometryLib.GeometryGraphy.GetLocationCurve(elem)
                ' Only the two endpoints are compared. An endpoint at Z 3.6 against a base of 3.5
                ' marks the row "超出墙体构件" and proposes deletion.
                If l1.GetEndPoint(0).Z > wallbase OrElse l1.GetEndPoint(1).Z > wallbase Then
                    ElemGrid.Rows.Item(i).Cells(4).Value = strMsg2
                    ElemGrid.Rows.Item(i).Cells(5).Value = "删除"
                Else
                    ElemGrid.Rows.Item(i).Cells(4).Value = str1
                    ElemGrid.Rows.Item(i).Cells(5).Value = "正常(不处理)"

                End If


            Else
                ' A result with no generated element shows its own reason and "检查后再布置". Its empty
                ' column 0 makes both buttons skip the row and double-clicks on column 3 ignore
                ' it.
                ElemGrid.Rows.Insert(i)
                ElemGrid.Rows.Item(i).Cells(0).Value = Nothing
                ElemGrid.Rows.Item(i).Cells(1).Value = list(i).GLOpening.Id.IntegerValue
                ElemGrid.Rows.Item(i).Cells(2).Value = list(i).GLOpening.Name
                ElemGrid.Rows.Item(i).Cells(3).Value = Nothing

                ElemGrid.Rows.Item(i).Cells(4).Value = list(i).GLReason
                ElemGrid.Rows.Item(i).Cells(5).Value = "检查后再布置"
            End If

        Next
        '删除生成的视图
        Dim tr = New Transaction(doc, "Other")
        ' Deleting the temporary view needs its own transaction, committed before `Init` returns.
        tr.Start()
        doc.Delete(acview3d.Id)
        tr.Commit()

    End Sub
    ''' <summary>
    ''' Closing raises the event again with whatever `m_Event` was last set.
    ''' </summary>
    Private Sub ResultForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Appends the ids of rows marked "删除" to the handler's list, which this method does not clear.
    ''' It then queues a Delete and closes the form.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles BtClose.Click
        Dim sRows = New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In ElemGrid.Rows
            If row.Cells(0).Value Is Nothing Then Continue For
            If CStr(row.Cells(5).Value) = "删除" Then
                Dim Gid = CInt(row.Cells(0).Value)
                m_Handler.m_DeleteIds.Add(New ElementId(Gid))
                sRows.Add(row)
            End If
        Next
        m_Handler.m_Event = EnumResultEvent.Delete
        m_ExEvent.Raise()
        Me.Close()
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Queues the same deletions but keeps the form open. It removes those rows so they can't be
    ''' queued again from the grid.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles BtOk.Click
        Dim sRows = New List(Of DataGridViewRow)
        For Each row As DataGridViewRow In ElemGrid.Rows
            If row.Cells(0).Value Is Nothing Then Continue For
            If CStr(row.Cells(5).Value) = "删除" Then
                Dim Gid = CInt(row.Cells(0).Value)
                m_Handler.m_DeleteIds.Add(New ElementId(Gid))
                sRows.Add(row)
            End If
        Next
        '删除
        For Each row In sRows
            ElemGrid.Rows.Remove(row)
        Next
        m_Handler.m_Event = EnumResultEvent.Delete
        m_ExEvent.Raise()

    End Sub

    ''' <summary>
    ''' A double-click on column 2 selects the opening (id from column 1). On column 3 it selects
    ''' the new element (column 0) if there is one. The header row and all other columns are
    ''' ignored.
    ''' </summary>
    Private Sub ElemGrid_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ElemGrid.CellMouseDoubleClick
        If e.RowIndex = -1 Then Exit Sub
        Dim idint As Integer = CInt(ElemGrid.Rows.Item(e.RowIndex).Cells(1).Value)
        If e.ColumnIndex = 2 Then
            idint = CInt(ElemGrid.Rows.Item(e.RowIndex).Cells(1).Value)
        ElseIf e.ColumnIndex = 3 Then
            If ElemGrid.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Then
                Exit Sub
            Else
                idint = CInt(ElemGrid.Rows.Item(e.RowIndex).Cells(0).Value)
            End If
        Else
            Exit Sub
        End If
        m_Handler.m_SelectId = New ElementId(idint)
        m_Handler.m_Event = EnumResultEvent.Find
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Batch edit of column 5 for the selected rows. The dialog's OK sets "正常(不处理)", Yes sets "删除"
    ''' and No sets "检查后再布置"; any other result changes nothing.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        Dim Lcdg = New ComponentFunctionLib.LotCheckDG
        Dim sArray = {"正常(不处理)", "删除", "检查后再布置"}
        For i = 0 To sArray.Length - 1
            Lcdg.ComboBox1.Items.Add(sArray(i))
        Next

        Dim rowCount = ElemGrid.RowCount
        ' Fewer than two selected rows only shows a prompt and returns before the dialog opens.
        If ElemGrid.SelectedRows.Count <= 1 Then
            MsgBox("请选择多个构件", MsgBoxStyle.OkOnly, "提示：")
            Exit Sub
        End If


        Lcdg.ShowDialog()
        If Lcdg.DialogResult = DialogResult.OK Then
            For i = 0 To rowCount - 1
                If ElemGrid.Rows(i).Selected = True Then
                    ElemGrid.Rows.Item(i).Cells(5).Value = "正常(不处理)"
                End If
            Next
        ElseIf Lcdg.DialogResult = DialogResult.Yes Then
            For i = 0 To rowCount - 1
                If ElemGrid.Rows(i).Selected = True Then
                    ElemGrid.Rows.Item(i).Cells(5).Value = "删除"
                End If
            Next
        ElseIf Lcdg.DialogResult = DialogResult.No Then
            For i = 0 To rowCount - 1
                If ElemGrid.Rows(i).Selected = True Then
                    ElemGrid.Rows.Item(i).Cells(5).Value = "检查后再布置"
                End If
            Next
        End If

    End Sub
End Class
