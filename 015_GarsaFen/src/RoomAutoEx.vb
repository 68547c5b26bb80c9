' Runs, inside Revit's API context, the room and room-finish operations that AutoRoomForm asks
' for. The form fills the public fields (funName, the changed grid cells, SelectRoomName) and
' raises the event, and Execute then dispatches on funName. Room types and their finish settings
' live in Decorate.m_roomDataCol, keyed by room name, and in the RoomForm.m_roomTypes list.
' Import, rename and delete keep those two stores in step, and CreatePick, CreateByFloor, Exp and
' CloseForm save the collection into the document with SettingClass.SaveRoomSet before doing
' anything else. Finish placement goes through CreateZs, which first runs NewRoomsDecoration
' inside one transaction. If that commit leaves no valid element, it runs NewRoomsDecoration1
' instead, which commits after every single step.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports ComponentFunctionLib
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports System.Collections.ObjectModel

''' <summary>
''' Revit calls Execute once each time the form raises the external event. The fields below carry
''' the request in, so they must be set before the event is raised.
''' </summary>
Public Class RoomAutoEx
    Implements IExternalEventHandler
    ''' <summary>
    ''' Nearly every branch reads or updates this form, so it must be assigned before the first
    ''' Execute.
    ''' </summary>
    Public RoomForm As AutoRoomForm
    ''' <summary>
    ''' doc, m_app and m_uiapp are overwritten at the start of every Execute, so they describe the
    ''' document that was active when the current request ran.
    ''' </summary>
    Public doc As Document
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_uiapp As UIApplication
    ''' <summary>
    ''' TypeGridValueChange reads this cell's row and column to find the type id and the edited
    ''' value.
    ''' </summary>
    Public changeCell As DataGridViewCellEventArgs
    ''' <summary>
    ''' PropertyGridValueChange reads this cell; its row gives the property name from column 0.
    ''' </summary>
    Public PropertyChangeCell As DataGridViewCellEventArgs
    ''' <summary>
    ''' Selects the operation in Execute. The empty default matches no Case.
    ''' </summary>
    Public funName As String = ""
    ''' <summary>
    ''' CreateRoom writes this name into ROOM_NAME for every room it picks or creates.
    ''' </summary>
    Public SelectRoomName As String = ""
    ''' <summary>
    ''' GetFurnishResult passes this list to the ErrorReport window.
    ''' </summary>
    Public imperfectRooms As New List(Of RoomAuto.UnZs)
    Public unType As New List(Of Element)

    ''' <summary>
    ''' The document and application fields are refreshed before the dispatch, so every operation
    ''' works on the active document at run time. A funName that is not listed does nothing beyond
    ''' that refresh.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        doc = app.ActiveUIDocument.Document
        m_app = app.Application
        m_uiapp = app

        Select Case funName
            Case "AddType"
                AddType()
            Case "CopyType"
                CopyType()
            Case "DeleteType"
                DeleteType()
            Case "TypeGridValueChange"
                TypeGridValueChange()
            Case "PropertyGridValueChange"
                PropertyGridValueChange()
            Case "CreateByFloor"
                CreateByFloor()
            Case "CreatePick"
                CreatePick()
            Case "Import"
                Import()
            Case "Exp"
                Exp()
            Case "zsTypeDelete"
                zsTypeDelete()
            Case "CopyRoomSet"
                CopyRoomSet()
            Case "CloseForm"
                CloseForm()
            Case "CreateRoom"
                CreateRoom()
            Case "CopyLevel"
                CopyLevel()
            Case "DeleteRoomType"
                DeleteRoomType()
            Case "ReNameRoom"
                ReNameRoom()
            Case "ImportByCad"
                ImportByCad()
        End Select

    End Sub
    ''' <summary>
    ''' PickedBox points are in Revit's internal feet, and multiplying by 304.8 gives millimetres.
    ''' For example, a diagonal of 0.01 ft returns 3.048.
    ''' </summary>
    Public Function CalcDistance(pt1 As XYZ, pt2 As XYZ) As Double
        Return pt1.DistanceTo(pt2) * 304.8
    End Function
    ''' <summary>
    ''' Turns a finish table drawn in a DWG import into room settings. The user box-selects the
    ''' table, its lines and texts are rebuilt into cells and shown in an editable grid for column
    ''' mapping, and then one floor or wall type is made per finish cell inside one transaction.
    ''' Each row's RoomSettingData is stored under its room name, and the distinct counts are
    ''' reported at the end.
    ''' </summary>
    Public Sub ImportByCad()
        ' Nothing happens unless Decorate.CheckViewPlan accepts the active view.
        If Decorate.CheckViewPlan(m_uiapp, doc) = False Then
            Return
        End If
        doc.Save()
        ' The form is minimised so the view can be box-selected. Every exit path below sets it
        ' back to Normal.
        RoomForm.WindowState = FormWindowState.Minimized
        Dim pickRes As Autodesk.Revit.UI.Selection.PickedBox = Nothing

        ' The pick repeats until the box diagonal is over 1 mm by CalcDistance, so a plain click
        ' with no drag just asks again. Cancelling makes PickBox throw, and the Catch ends the
        ' command.
        Dim goPick As Boolean = True
        While goPick
            Try
                pickRes = m_uiapp.ActiveUIDocument.Selection.PickBox(Autodesk.Revit.UI.Selection.PickBoxStyle.Crossing, "请框选装饰表")
                If pickRes IsNot Nothing AndAlso CalcDistance(pickRes.Max, pickRes.Min) > 1 Then
                    goPick = False
                End If

            Catch ex As Exception
                RoomForm.WindowState = FormWindowState.Normal
                Return
            End Try

        End While

        ' PickedBox Min and Max keep the drag order, not coordinate order, so the true corners are
        ' rebuilt axis by axis. For example, picks (10,0,0) and (0,5,0) give MaxPt (10,5,0) and
        ' MinPt (0,0,0).
        Dim MaxPt As XYZ = New XYZ(Math.Max(pickRes.Max.X, pickRes.Min.X), Math.Max(pickRes.Max.Y, pickRes.Min.Y), Math.Max(pickRes.Max.Z, pickRes.Min.Z))
        Dim MinPt As XYZ = New XYZ(Math.Min(pickRes.Max.X, pickRes.Min.X), Math.Min(pickRes.Max.Y, pickRes.Min.Y), Math.Min(pickRes.Max.Z, pickRes.Min.Z))

        ' Only import instances owned by or visible in the active view are scanned; with none, the
        ' user is told to link a drawing first.
        Dim allDwg As IList(Of Element) = New FilteredElementCollector(doc, doc.ActiveView.Id).OfClass(
                GetType(ImportInstance)).ToElements()

        If allDwg.Count = 0 Then
            TaskDialog.Show("提示", "请先链接需要转化的图纸")
            RoomForm.WindowState = FormWindowState.Normal
            Return
        End If

        ' The document is stored on RevitDwgClass before extraction. Every DWG is then clipped to
        ' the box, and the loop below reads the results back from the shared AllLayerCol.
        FuncIxreVik.RevitDwgClass.m_doc = doc
        For i As Integer = 0 To allDwg.Count - 1
            FuncIxreVik.RevitDwgClass.TiquAllByBoundbox(allDwg(i), MaxPt, MinPt, True, True)
        Next


        ' The picked diagonal is made into a line only so that its bounding rectangle (DblMbr) can
        ' act as the filter window for CAD items.
        Dim DwgLine = Line.CreateBound(pickRes.Min, pickRes.Max)

        Dim graph As CadLib.MBRDoubleVar = FuncIxreVik.CADConvertClass.GetGraphyByElem(DwgLine).DblMbr

        Dim tes As New List(Of CadLib.TextObjectBlock)
        Dim poly As New List(Of CadLib.PolyLineBlock)
        For Each layercol As Collection In FuncIxreVik.RevitDwgClass.AllLayerCol
            For Each dwg In layercol
                ' Items that GetGraphyByGJElem cannot convert come back as Nothing and are
                ' ignored.
                Dim linegraphy As CadLib.GraphicsBlock = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(dwg)
                If linegraphy Is Nothing Then

                Else
                    ' Items whose bounding rectangle does not overlap the pick window are dropped,
                    ' even if they came out of the clipped layers.
                    If GraphicsMathLib.OverlayClass.IsMbrOver(linegraphy.DblMbr, graph) = False Then

                    Else
                        If TypeOf (linegraphy) Is CadLib.PolyLineBlock Then
                            poly.Add(linegraphy)

                        ElseIf TypeOf (linegraphy) Is CadLib.TextObjectBlock Then
                            ' Text is re-anchored to its centre and its string normalised before
                            ' the duplicate test, so two copies of one label compare by centre and
                            ' by cleaned text.
                            Dim tb As CadLib.TextObjectBlock = linegraphy
                            Call RebarChange.CADCommTextClass.ChangeTextPtToCenter(tb)
                            Call RebarChange.RegexFM.Replaced(tb)
                            ' A text is treated as a duplicate when an already kept text has the
                            ' same string and a centre within 2 units on both X and Y. For
                            ' example, "卧室" at (100,50) and again at (101.5,49) keeps only the
                            ' first; at (103,50) both are kept.
                            Dim bIn As Boolean = False
                            For Each t In tes
                                If t.TextStr = tb.TextStr Then
                                    If Math.Abs(t.X - tb.X) < 2 Then
                                        If Math.Abs(t.Y - tb.Y) < 2 Then
                                            bIn = True
                                        End If
                                    End If

                                End If
                            Next

                            If bIn = False Then
                                tes.Add(tb)
                            End If

                        End If
                    End If
                End If
            Next
        Next
        Dim CellData As Collection = Nothing
        Dim CellDataT As Collection = Nothing
        ' Returned cells use 1-based RowIndex and ColumnIndex, so every grid access below
        ' subtracts 1 from the column and 2 from the row. Row 1 holds the table headers, which
        ' become the column headers and no grid row.
        Dim ChangeCol As List(Of RebarChange.Cell) = RebarChange.TableChange.GetTableChangeData(poly, tes, False, CellData, CellDataT)
        Dim RowCt As Integer = ChangeCol.Count
        Dim titCol As List(Of RebarChange.Cell) = New List(Of RebarChange.Cell)
        ' Finds the largest 1-based row and column index, which size the grid, and collects row 1
        ' cells as the header cells.
        Dim rowIndexM As Integer = 0, columnIndexM As Integer = 0
        For Each cell In ChangeCol
            If cell.RowIndex > rowIndexM Then
                rowIndexM = cell.RowIndex
            End If
            If cell.ColumnIndex > columnIndexM Then
                columnIndexM = cell.ColumnIndex
            End If
            If cell.RowIndex = 1 Then
                titCol.Add(cell)
            End If
        Next

        Dim ZsTable As New ImportByCadForm()
        ' The grid is sized to the largest row and column indices found, so the largest 1-based
        ' index fits after the shift. The row left over at the end stays empty and is removed below.
        ZsTable.DataGridView1.RowCount = rowIndexM
        ' Column count equals the largest column index, so column 0 is the leftmost table column
        ' and is later overwritten with row numbers.
        ZsTable.DataGridView1.ColumnCount = columnIndexM
        ' Each header is mapped to a finish category by keyword, and the order of the tests
        ' decides ties. For example, "房间名称" becomes 房间 before any other test, and "墙裙" is caught
        ' as 墙裙 before the 内/墙 test could make it 内墙面. A header matching nothing gets the
        ' placeholder "下拉选择", which the user picks from in the dialog.
        For Each cell In titCol
            Dim ZsName As String = cell.Text

            Dim NameZs As String = "下拉选择"
            If ZsName.Contains("房") OrElse ZsName.Contains("名") Then
                NameZs = "房间"
            ElseIf ZsName.Contains("顶") OrElse ZsName.Contains("天") OrElse ZsName.Contains("棚") Then
                NameZs = "天棚"
            ElseIf ZsName.Contains("楼") OrElse ZsName.Contains("地") Then
                NameZs = "楼地面"
            ElseIf ZsName.Contains("踢") Then
                NameZs = "踢脚线"
            ElseIf ZsName.Contains("墙裙") Then
                NameZs = "墙裙"
            ElseIf ZsName.Contains("内") OrElse ZsName.Contains("墙") Then
                NameZs = "内墙面"
            End If
            ZsTable.DataGridView1.Columns.Item(cell.ColumnIndex - 1).HeaderText = NameZs
        Next

        ' Data columns stretch to fill and cannot be sorted, which keeps the row order the table
        ' had. Column 0 receives a 1-based row number in every row.
        If ZsTable.DataGridView1.ColumnCount > 1 Then
            For colIndex As Integer = 1 To ZsTable.DataGridView1.ColumnCount - 1
                ZsTable.DataGridView1.Columns(colIndex).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                ZsTable.DataGridView1.Columns(colIndex).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            For RowIndex As Integer = 0 To ZsTable.DataGridView1.RowCount - 1
                ZsTable.DataGridView1.Rows(RowIndex).Cells(0).Value = (RowIndex + 1).ToString()
            Next
        End If

        ' Header cells are skipped, and tabs are stripped from the text. An exception ends the
        ' whole loop, so every cell after the failing one stays blank.
        Try
            For Each cell In ChangeCol
                If cell.RowIndex = 1 Then Continue For
                Dim strValue As String = Replace(cell.Text, vbTab, "")
                ZsTable.DataGridView1.Rows(cell.RowIndex - 2).Cells(cell.ColumnIndex - 1).Value = strValue
            Next
        Catch ex As Exception

        End Try

        ' A row counts as empty when every column from 1 onward is Nothing or "", so the row
        ' number in column 0 alone does not keep it. Rows are collected first and removed
        ' afterwards, because removing inside the index loop would shift later rows.
        Dim removeL As New List(Of DataGridViewRow)
        For i As Integer = 0 To ZsTable.DataGridView1.Rows.Count - 1
            Dim tp As DataGridViewRow = ZsTable.DataGridView1.Rows(i)
            Dim bAllNull As Boolean = True
            For j As Integer = 1 To ZsTable.DataGridView1.Columns.Count - 1
                If ZsTable.DataGridView1.Rows(i).Cells(j).Value IsNot Nothing Then
                    If ZsTable.DataGridView1.Rows(i).Cells(j).Value.ToString() <> "" Then
                        bAllNull = False
                        Exit For
                    End If
                End If
            Next
            If bAllNull Then

                removeL.Add(tp)
            End If
        Next
        For Each item As DataGridViewRow In removeL
            ZsTable.DataGridView1.Rows.Remove(item)
        Next

        ' Columns blank in every row are collected, but one is removed only while more than 6
        ' columns remain, so this step never takes the grid below 6 columns.
        Dim rH As New List(Of DataGridViewColumn)
        For i As Integer = 0 To ZsTable.DataGridView1.Columns.Count - 1
            Dim tp As DataGridViewColumn = ZsTable.DataGridView1.Columns(i)
            Dim bAllNull As Boolean = True
            For j As Integer = 0 To ZsTable.DataGridView1.Rows.Count - 1
                If ZsTable.DataGridView1.Rows(j).Cells(i).Value IsNot Nothing Then
                    If ZsTable.DataGridView1.Rows(j).Cells(i).Value.ToString() <> "" Then
                        bAllNull = False
                        Exit For
                    End If
                End If
            Next
            If bAllNull Then
                rH.Add(tp)
            End If
        Next
        For Each item As DataGridViewColumn In rH
            If ZsTable.DataGridView1.Columns.Count > 6 Then
                ZsTable.DataGridView1.Columns.Remove(item)
            End If
        Next

        ' Pads the grid to exactly 7 columns, the row-number column plus one per mapping choice.
        ' The loop bound is fixed on entry while Count grows, so from 4 columns i runs 0 to 2 and
        ' adds "col4", "col6" and "col8".
        If ZsTable.DataGridView1.Columns.Count < 7 Then
            For i As Integer = 0 To 6 - ZsTable.DataGridView1.Columns.Count
                ZsTable.DataGridView1.Columns.Add("col" & (ZsTable.DataGridView1.Columns.Count + i).ToString(), "下拉选择")
            Next
            ZsTable.DataGridView1.Columns(0).HeaderText = "序号"
        End If

        ' Anything but OK, or a grid with no rows left, restores the form and changes nothing.
        If ZsTable.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            RoomForm.WindowState = FormWindowState.Normal
            Return
        End If

        If ZsTable.DataGridView1.RowCount <= 0 Then
            RoomForm.WindowState = FormWindowState.Normal
            Return
        End If

        ' The first column after column 0 whose header reads 房间 supplies room names. Without such
        ' a column the import stops before any type is made.
        Dim hRoom As Boolean = False
        Dim colIndexRoom As Integer = 0
        For i As Integer = 1 To ZsTable.DataGridView1.ColumnCount - 1
            If ZsTable.DataGridView1.Columns(i).HeaderText = "房间" Then
                hRoom = True
                colIndexRoom = i
                Exit For
            End If
        Next
        If hRoom = False Then
            RoomForm.WindowState = FormWindowState.Normal
            Return
        End If
        ' Only columns with these five headers create types; columns still reading "下拉选择" are
        ' ignored.
        Dim zsName_T() As String = {"天棚", "楼地面", "墙裙", "内墙面", "踢脚线"}
        ' The template floor type is the first FloorType whose type name is "楼板". It stays Nothing
        ' when none exists and is still passed to NewFloorTypeByName.
        Dim flist As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(FloorType))
        Dim baseFloorType As FloorType = Nothing
        For Each floorItem As FloorType In flist.ToElements()
            If floorItem.Parameter(BuiltInParameter.ALL_MODEL_TYPE_NAME).AsString() = "楼板" Then
                baseFloorType = floorItem
                Exit For
            End If
        Next

        ' The template wall type is likewise the first WallType named "基本墙".
        Dim wlist As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(WallType))
        Dim baseWallType As WallType = Nothing
        For Each wallItem As WallType In wlist.ToElements()
            If wallItem.Parameter(BuiltInParameter.ALL_MODEL_TYPE_NAME).AsString() = "基本墙" Then
                baseWallType = wallItem
                Exit For
            End If
        Next

        ' One transaction covers type creation for every row, and it is committed once after the
        ' last row.
        Dim tRoom As New Transaction(doc, "CreateZs")
        tRoom.Start()
        Dim roomErrors As New List(Of AutoRoomForm.errorZs)

        ' These lists hold distinct values only, so the summary counts each room name or finish
        ' name once however many rows repeat it.
        Dim RoomNames As New List(Of String)
        Dim TJXNames As New List(Of String)
        Dim NQMNames As New List(Of String)
        Dim QQNames As New List(Of String)
        Dim TPNames As New List(Of String)
        Dim LDMNames As New List(Of String)
        ' Rows whose room cell is Nothing or "" are skipped entirely.
        For RowIndex As Integer = 0 To ZsTable.DataGridView1.RowCount - 1
            If ZsTable.DataGridView1.Rows(RowIndex).Cells(colIndexRoom).Value Is Nothing Then
                Continue For
            End If
            Dim strRoomName As String = ZsTable.DataGridView1.Rows(RowIndex).Cells(colIndexRoom).Value.ToString()
            If strRoomName = "" Then
                Continue For
            End If

            ' New room names are appended once to the form's room type list.
            If RoomForm.m_roomTypes.Contains(strRoomName) = False Then
                RoomForm.m_roomTypes.Add(strRoomName)
            End If
            If RoomNames.Contains(strRoomName) = False Then
                RoomNames.Add(strRoomName)
            End If
            ' Each row builds a fresh RoomSettingData. If two rows share a room name, the later
            ' row replaces the earlier one below.
            Dim ZsData As New RoomSettingData()
            ZsData.bCreate = "1"
            ZsData.Name = strRoomName

            ' For every finish column, a non-empty value must pass RoomForm.isRightName, which
            ' also receives roomErrors, before a type is made. Ceiling, floor and skirting keep
            ' one id each, so a later column of the same category overwrites the earlier id. 内墙面
            ' and 墙裙 ids are appended to lists, so two 内墙面 columns give two ids.
            For index As Integer = 1 To ZsTable.DataGridView1.ColumnCount - 1
                If zsName_T.Contains(ZsTable.DataGridView1.Columns(index).HeaderText) Then
                    If ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value IsNot Nothing Then
                        If ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString() <> "" Then
                            Dim Zs_T As String = ZsTable.DataGridView1.Columns(index).HeaderText

                            Select Case Zs_T
                                Case "天棚"
                                    If RoomForm.isRightName(ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString(), "天棚", roomErrors) = True Then
                                        ZsData.TpId = ComponentFunctionLib.GeometryClass.NewFloorTypeByName(doc, 0.0131233, ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString(), baseFloorType, "天棚").Id
                                        If TPNames.Contains(ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString()) = False Then
                                            TPNames.Add(ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString())
                                        End If
                                    End If

                                Case "楼地面"
                                    If RoomForm.isRightName(ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString(), "楼地面", roomErrors) = True Then
                                        ZsData.LdmId = ComponentFunctionLib.GeometryClass.NewFloorTypeByName(doc, 0.0131233, ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString(), baseFloorType, "楼地面").Id
                                        If LDMNames.Contains(ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString()) = False Then
                                            LDMNames.Add(ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString())
                                        End If
                                    End If

                                Case "内墙面"
                                    If RoomForm.isRightName(ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString(), "内墙面", roomErrors) = True Then
                                        ZsData.NqmIds.Add(ComponentFunctionLib.GeometryClass.NewWallTypeByName(doc, 0.13123359580052493, ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString(), baseWallType, "内墙面").Id)
                                        If NQMNames.Contains(ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString()) = False Then
                                            NQMNames.Add(ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString())
                                        End If
                                    End If

                                Case "墙裙"
                                    If RoomForm.isRightName(ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString(), "墙裙", roomErrors) = True Then
                                        ZsData.QqIds.Add(ComponentFunctionLib.GeometryClass.NewWallTypeByName(doc, 0.13123359580052493, ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString(), baseWallType, "墙裙").Id)
                                        If QQNames.Contains(ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString()) = False Then
                                            QQNames.Add(ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString())
                                        End If
                                    End If

                                Case "踢脚线"
                                    If RoomForm.isRightName(ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString(), "踢脚线", roomErrors) = True Then
                                        ZsData.TjxId = ComponentFunctionLib.GeometryClass.NewWallTypeByName(doc, 0.13123359580052493, ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString(), baseWallType, "踢脚线").Id
                                        If TJXNames.Contains(ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString()) = False Then
                                            TJXNames.Add(ZsTable.DataGridView1.Rows(RowIndex).Cells(index).Value.ToString())
                                        End If

                                    End If
                            End Select

                        End If
                    End If
                End If
            Next

            ' A VB Collection throws on Add with an existing key, so an old entry under the same
            ' room name is removed first.
            If Decorate.m_roomDataCol.Contains(strRoomName) Then
                Decorate.m_roomDataCol.Remove(strRoomName)
                Decorate.m_roomDataCol.Add(ZsData, strRoomName)
            Else
                Decorate.m_roomDataCol.Add(ZsData, strRoomName)
            End If

        Next
        tRoom.Commit()
        Dim fr As New CadRoomResultForm
        ' The distinct counts are appended to each label. For example, three rows all naming the
        ' same ceiling finish add "（1个）" to lbTp.
        fr.lbRoom.Text &= "（" & RoomNames.Count.ToString() & "个）"
        fr.lbTj.Text &= "（" & TJXNames.Count.ToString() & "个）"
        fr.lbQq.Text &= "（" & QQNames.Count.ToString() & "个）"
        fr.lbTp.Text &= "（" & TPNames.Count.ToString() & "个）"
        fr.lbLdm.Text &= "（" & LDMNames.Count.ToString() & "个）"
        fr.lbNqm.Text &= "（" & NQMNames.Count.ToString() & "个）"
        fr.ShowDialog()

        ' Clearing SelectedItem sets the index to -1, so re-selecting index 0 always raises a
        ' selection change, even when 0 was already selected.
        RoomForm.LevelComboBox.SelectedItem = Nothing
        If RoomForm.LevelComboBox.Items.Count > 0 Then
            RoomForm.LevelComboBox.SelectedIndex = 0
        End If

        RoomForm.WindowState = FormWindowState.Normal

    End Sub
    ''' <summary>
    ''' Renames the selected room type in three places: the m_roomTypes list, the key of its data in
    ''' m_roomDataCol, and ROOM_NAME on every placed room that still carries the old name.
    ''' </summary>
    Public Sub ReNameRoom()
        Dim ReNameF As New ChangeRoomFrm()
        ReNameF.names = RoomForm.m_roomTypes
        ReNameF.oldName = RoomForm.TreeViewRoom.SelectedNode.Text
        ReNameF.TextBox1.Text = RoomForm.TreeViewRoom.SelectedNode.Text

        If ReNameF.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Confirming the unchanged text does nothing.
            If RoomForm.TreeViewRoom.SelectedNode.Text = ReNameF.TextBox1.Text Then
                Return
            End If

            ' Every matching entry is renamed, not only the first.
            For i As Integer = 0 To RoomForm.m_roomTypes.Count - 1
                If RoomForm.m_roomTypes(i) = RoomForm.TreeViewRoom.SelectedNode.Text Then
                    RoomForm.m_roomTypes(i) = ReNameF.TextBox1.Text
                End If
            Next

            Dim ZsData As RoomSettingData = Decorate.m_roomDataCol(RoomForm.TreeViewRoom.SelectedNode.Text)
            ' The data is re-keyed. It is removed under the old name, its Name set, and any entry
            ' already under the new name removed, so the Add under the new key cannot hit a
            ' duplicate.
            If Decorate.m_roomDataCol.Contains(RoomForm.TreeViewRoom.SelectedNode.Text) AndAlso ReNameF.TextBox1.Text <> "" Then
                Decorate.m_roomDataCol.Remove(RoomForm.TreeViewRoom.SelectedNode.Text)
                ZsData.Name = ReNameF.TextBox1.Text
                If Decorate.m_roomDataCol.Contains(ReNameF.TextBox1.Text) AndAlso ReNameF.TextBox1.Text <> "" Then
                    Decorate.m_roomDataCol.Remove(ReNameF.TextBox1.Text)
                End If
                Decorate.m_roomDataCol.Add(ZsData, ReNameF.TextBox1.Text)
            Else
                MsgBox("房间名不允许为空", vbOKOnly, "提示")
                ZsData.Name = RoomForm.TreeViewRoom.SelectedNode.Text
                Decorate.m_roomDataCol.Remove(ReNameF.TextBox1.Text)
                ReNameF.TextBox1.Text = RoomForm.TreeViewRoom.SelectedNode.Text
                Decorate.m_roomDataCol.Add(ZsData, ReNameF.TextBox1.Text)
            End If


            ' The tree node still shows the old name here, so this finds the rooms to rename. The
            ' transaction is opened only when at least one room exists.
            Dim rooms As List(Of ElementId) = ComponentFunctionLib.GeometryClass.GetRoomsByName(doc, RoomForm.TreeViewRoom.SelectedNode.Text)
            If rooms.Count > 0 Then
                Dim troom As Transaction = New Transaction(doc, "ReNameRoom")
                troom.Start()
                For Each Id As ElementId In rooms
                    Dim roomElem As Element = doc.GetElement(Id)
                    roomElem.Parameter(BuiltInParameter.ROOM_NAME).Set(ReNameF.TextBox1.Text)
                Next
                troom.Commit()
            End If
            ' Re-selecting the same index after clearing raises the level change again, so the
            ' form lists rooms by their new name.
            Dim cIndex As Integer = RoomForm.LevelComboBox.SelectedIndex
            RoomForm.LevelComboBox.SelectedItem = Nothing
            RoomForm.LevelComboBox.SelectedIndex = cIndex
        Else
            Return
        End If
    End Sub
    ''' <summary>
    ''' Removes the selected room type. When rooms with that name are placed, the user must confirm;
    ''' Yes deletes those rooms along with the type, and No leaves everything unchanged. With no
    ''' placed rooms the type is removed without asking.
    ''' </summary>
    Public Sub DeleteRoomType()

        Dim rooms As List(Of ElementId) = ComponentFunctionLib.GeometryClass.GetRoomsByName(doc, RoomForm.TreeViewRoom.SelectedNode.Text)
        If rooms.Count > 0 Then
            Dim result = MsgBox("是否删除已布置房间", vbYesNo, "提示")
            If result = vbYes Then
                Dim troom As Transaction = New Transaction(doc, "DeleteRoom")
                troom.Start()
                doc.Delete(rooms)
                troom.Commit()
                ' Contains is checked first because Remove on a VB Collection throws for a missing
                ' key.
                If Decorate.m_roomDataCol.Contains(RoomForm.TreeViewRoom.SelectedNode.Text) Then
                    Decorate.m_roomDataCol.Remove(RoomForm.TreeViewRoom.SelectedNode.Text)
                End If
                If RoomForm.m_roomTypes.Contains(RoomForm.TreeViewRoom.SelectedNode.Text) Then
                    RoomForm.m_roomTypes.Remove(RoomForm.TreeViewRoom.SelectedNode.Text)
                End If
                Dim cIndex As Integer = RoomForm.LevelComboBox.SelectedIndex
                RoomForm.LevelComboBox.SelectedItem = Nothing
                RoomForm.LevelComboBox.SelectedIndex = cIndex
            End If
        Else
            If Decorate.m_roomDataCol.Contains(RoomForm.TreeViewRoom.SelectedNode.Text) Then
                Decorate.m_roomDataCol.Remove(RoomForm.TreeViewRoom.SelectedNode.Text)
            End If
            If RoomForm.m_roomTypes.Contains(RoomForm.TreeViewRoom.SelectedNode.Text) Then
                RoomForm.m_roomTypes.Remove(RoomForm.TreeViewRoom.SelectedNode.Text)
            End If
            Dim cIndex As Integer = RoomForm.LevelComboBox.SelectedIndex
            RoomForm.LevelComboBox.SelectedItem = Nothing
            RoomForm.LevelComboBox.SelectedIndex = cIndex
        End If
    End Sub
    ''' <summary>
    ''' Lets the user click in the plan repeatedly to name rooms. A click inside an existing room on
    ''' the view's level renames that room to SelectRoomName; otherwise a new room and tag are
    ''' placed at the click and given that name. Cancelling the pick ends the loop.
    ''' </summary>
    Public Sub CreateRoom()


        If Decorate.CheckViewPlan(m_uiapp, doc) = False Then
            Return
        End If
        ' The form is narrowed while picking and widened again at the end.
        RoomForm.Size = New System.Drawing.Size(177, 487)
        ' The room level is the level that the active view was generated from, after CheckViewPlan
        ' has passed.
        Dim curLevel As Autodesk.Revit.DB.Level = doc.ActiveView.GenLevel
        ' SetVisibility runs in its own committed transaction, so rooms and their lines are
        ' visible before the first click.
        Dim tRoom As New Transaction(doc, "CreateRoom")
        tRoom.Start()
        SetVisibility()
        tRoom.Commit()
        While True
            Dim pt1 As XYZ = XYZ.Zero
            Try
                ' The same Transaction object is restarted for every click, so each rename or
                ' placement is its own undo step.
                tRoom.Start()
                pt1 = m_uiapp.ActiveUIDocument.Selection.PickPoint("选择一个房间来修改其名称。单击处若不存在房间，将会新建一个房间。")
                ' The clicked point is moved to the level's elevation, so IsPointInRoom tests at
                ' the height where the level's rooms lie.
                pt1 = New XYZ(pt1.X, pt1.Y, curLevel.Elevation)
                Dim roomlist As List(Of Room) = ComponentFunctionLib.GeometryClass.GetRooms(doc, curLevel)
                Dim isSet As Boolean = False
                ' Only the first room containing the point is renamed.
                For Each roomItem As Room In roomlist

                    If roomItem.IsPointInRoom(pt1) Then
                        roomItem.Parameter(BuiltInParameter.ROOM_NAME).Set(SelectRoomName)
                        isSet = True
                        Exit For
                    End If
                Next
                If isSet = False Then
                    Dim newRoom = doc.Create.NewRoom(curLevel, New UV(pt1.X, pt1.Y))

                    ' A tag is added in the active view only when NewRoom returned a room.
                    If newRoom IsNot Nothing Then
                        Dim link As New LinkElementId(newRoom.Id)
                        doc.Create.NewRoomTag(link, New UV(pt1.X, pt1.Y), doc.ActiveView.Id)
                        newRoom.Parameter(BuiltInParameter.ROOM_NAME).Set(SelectRoomName)
                    End If
                End If

            Catch ex As Exception
                If tRoom.HasStarted() Then
                    tRoom.Commit()
                End If
                Exit While
            End Try
            tRoom.Commit()
        End While
        RoomForm.Size = New System.Drawing.Size(760 - 18, 487)
    End Sub
    ''' <summary>
    ''' Prepares the active view for placing rooms. It unhides every element in five room
    ''' categories, resets a plan view's range to its own level, and turns on visibility of the
    ''' listed categories. It must run inside an open transaction, as CreateRoom arranges.
    ''' </summary>
    Private Sub SetVisibility()
        Dim ids As New List(Of ElementId)
        ids.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_RoomTags).ToElementIds())
        ids.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Rooms).ToElementIds())
        ids.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_RoomInteriorFill).ToElementIds())
        ids.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_RoomReferenceLines).ToElementIds())
        ids.AddRange(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_RoomSeparationLines).ToElementIds())
        RevitLibIxreVik.RevitClass.UnhideElements(doc, doc.ActiveView, ids)

        ' Only plan views get the range change. The top clip and cut plane share one fixed offset
        ' above the view's level, while view depth and bottom clip sit on the level at offset 0.
        Dim VPlan = TryCast(doc.ActiveView, ViewPlan)
        If (VPlan IsNot Nothing) Then
            Dim curLevel = TryCast(doc.GetElement(VPlan.GenLevel.Id), Level)
            Dim planeH As Double = RevitLibIxreVik.RevitFloorClass.GetFloorLevelHeight(doc, curLevel)
            'Get the existing view range
            Dim vrange As PlanViewRange = VPlan.GetViewRange()
            vrange.SetLevelId(PlanViewPlane.TopClipPlane, VPlan.GenLevel.Id)
            vrange.SetOffset(PlanViewPlane.TopClipPlane, 6.889763779527558)
            vrange.SetLevelId(PlanViewPlane.CutPlane, VPlan.GenLevel.Id)
            vrange.SetOffset(PlanViewPlane.CutPlane, 6.889763779527558)
            vrange.SetLevelId(PlanViewPlane.ViewDepthPlane, VPlan.GenLevel.Id)
            vrange.SetOffset(PlanViewPlane.ViewDepthPlane, 0)
            vrange.SetLevelId(PlanViewPlane.BottomClipPlane, VPlan.GenLevel.Id)
            vrange.SetOffset(PlanViewPlane.BottomClipPlane, 0)
            VPlan.SetViewRange(vrange)
        End If

        ' The category ids are turned on one by one, and each has its own Try, so a failure on one
        ' category does not stop the rest.
        Dim CatIDList() As Integer = {-2000480, -2000160, -2000161, -2000162, -2000066}
        For Each catID In CatIDList
            Dim cat As Category = Category.GetCategory(doc, New ElementId(catID))
            Try
                RevitLibIxreVik.RevitVersionClass.SetVisibility(doc.ActiveView, cat, True)
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' Copies the rooms and the room separation lines of one level onto other chosen levels. New
    ''' rooms go at each source room's location point, and the lines are moved to each target's
    ''' elevation, all in one transaction.
    ''' </summary>
    Public Sub CopyLevel()

        Dim LevelList As List(Of Level) = RevitLibIxreVik.RevitFloorClass.GetFloorLevels(doc)


        ' Nothing is shown when GetFloorLevels returns Nothing.
        If LevelList Is Nothing Then
            Return
        End If
        Dim frm As New CopyLevelRoomFrm
        For Each ele As Element In LevelList

            frm.ComboBox1.Items.Add(ele.Name)
            frm.CheckedListBox1.Items.Add(ele.Name)
        Next

        ' When the active view's type name contains "Plan", the combo box preselects that view's
        ' level as the source.
        If doc.ActiveView.GetType().ToString().Contains("Plan") Then
            Dim tLevel As Level = doc.ActiveView.GenLevel
            For i = 0 To frm.ComboBox1.Items.Count - 1
                If frm.ComboBox1.Items(i).ToString() = tLevel.Name Then
                    frm.ComboBox1.SelectedIndex = i
                    Exit For
                End If
            Next
        End If
        If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            ' Levels are matched by name, which is enough because level names are unique in a
            ' Revit document.
            Dim srcLevel As Level = Nothing
            For Each le As Element In LevelList
                If le.Name = frm.ComboBox1.Text Then
                    srcLevel = le
                    Exit For
                End If
            Next
            Dim rooms As List(Of Room) = ComponentFunctionLib.GeometryClass.GetRooms(doc, srcLevel)

            ' The collector scans the whole document, and the LevelId filter keeps only separation
            ' lines on the source level.
            Dim copyLevelCurve As IList(Of Element) = New FilteredElementCollector(doc).WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_RoomSeparationLines)).ToElements()
            Dim allcurvelist As New List(Of Curve)
            If copyLevelCurve IsNot Nothing AndAlso copyLevelCurve.Count > 0 Then
                For Each cu As Element In copyLevelCurve
                    If cu.LevelId.IntegerValue = srcLevel.Id.IntegerValue Then
                        Dim crv As Curve = DirectCast((cu.Location), LocationCurve).Curve
                        allcurvelist.Add(crv)
                    End If
                Next
            End If

            Dim t As New Transaction(doc, "CopyRoom")
            t.Start()
            Dim levelNames As New List(Of String)
            For i As Integer = 0 To frm.CheckedListBox1.Items.Count - 1
                If frm.CheckedListBox1.GetItemChecked(i) Then
                    ' A checked level equal to the source is skipped, so rooms are never
                    ' duplicated in place.
                    If frm.CheckedListBox1.Items.Item(i).ToString() <> frm.ComboBox1.Text Then
                        For Each item As Element In LevelList
                            If item.Name = frm.CheckedListBox1.Items.Item(i).ToString() Then
                                Dim targetLevel As Level = item
                                For Each roomItem As Room In rooms
                                    Dim levelLocation As XYZ = DirectCast(DirectCast(roomItem, SpatialElement).Location, LocationPoint).Point
                                    Dim newRooms = doc.Create.NewRoom(targetLevel, New UV(levelLocation.X, levelLocation.Y))
                                    ' A tag, and the copied ROOM_NAME, are added only when the
                                    ' target level has a plan view, and the first one returned is
                                    ' used. Without a view the new room stays unnamed.
                                    If newRooms IsNot Nothing Then
                                        Dim viewPs As List(Of ViewPlan) = RevitLibIxreVik.RevitFloorClass.GetFloorViewPs(doc, targetLevel)
                                        If viewPs IsNot Nothing AndAlso viewPs.Count > 0 Then
                                            Dim link As New LinkElementId(newRooms.Id)
                                            doc.Create.NewRoomTag(link, New UV(levelLocation.X, levelLocation.Y), viewPs(0).Id)
                                            newRooms.Parameter(BuiltInParameter.ROOM_NAME).Set(DirectCast(roomItem, Room).Parameter(BuiltInParameter.ROOM_NAME).AsString())
                                        End If
                                    End If
                                Next

                                ' Copied lines are drawn once per target level on a new sketch
                                ' plane at that level, with the curves first moved to its
                                ' elevation. They are only drawn when a plan view exists for it.
                                If allcurvelist.Count > 0 Then
                                    Dim newSketch As SketchPlane = SketchPlane.Create(doc, RevitLibIxreVik.RevitVersionClass.GetLevelPlaneReference(targetLevel))
                                    Dim crvArray As Autodesk.Revit.DB.CurveArray = ComponentFunctionLib.GeometryMath.CurveListVerticalToZ(allcurvelist, targetLevel.Elevation)
                                    Dim viewPs1 As List(Of ViewPlan) = RevitLibIxreVik.RevitFloorClass.GetFloorViewPs(doc, targetLevel)
                                    If viewPs1 IsNot Nothing AndAlso viewPs1.Count > 0 Then
                                        doc.Create.NewRoomBoundaryLines(newSketch, crvArray, viewPs1(0))
                                    End If
                                End If
                            End If
                        Next
                    End If

                End If
            Next
            t.Commit()
        End If

    End Sub
    ''' <summary>
    ''' Saves the room settings into the document inside its own transaction.
    ''' </summary>
    Public Sub CloseForm()
        Dim t As New Transaction(doc, "Other")
        t.Start()
        SettingClass.SaveRoomSet(doc, Decorate.m_roomDataCol)
        t.Commit()
    End Sub
    ''' <summary>
    ''' Collects the checked room-type nodes into m_selectRoomName, saves the settings, and runs
    ''' CreateZs in pick mode. Both fields must be set before CreateZs, which reads them.
    ''' </summary>
    Public Sub CreatePick()
        RoomForm.m_selectRoomName.Clear()
        For Each node As TreeNode In RoomForm.TreeViewRoom.Nodes(0).Nodes
            If node.Checked Then
                RoomForm.m_selectRoomName.Add(node.Text)
            End If
        Next
        Dim t As New Transaction(doc, "Other")
        t.Start()
        SettingClass.SaveRoomSet(doc, Decorate.m_roomDataCol)
        t.Commit()
        RoomForm.m_bPickObject = True
        CreateZs()
    End Sub
    ''' <summary>
    ''' Same preparation as CreatePick, but the user chooses levels, and CreateZs then decorates
    ''' every matching room on them.
    ''' </summary>
    Public Sub CreateByFloor()
        RoomForm.m_selectRoomName.Clear()
        RoomForm.m_selectLevels.Clear()
        For Each node As TreeNode In RoomForm.TreeViewRoom.Nodes(0).Nodes
            If node.Checked Then
                RoomForm.m_selectRoomName.Add(node.Text)
            End If
        Next
        Dim t As New Transaction(doc, "Other")
        t.Start()
        SettingClass.SaveRoomSet(doc, Decorate.m_roomDataCol)
        t.Commit()
        ' With no room settings at all, nothing is decorated.
        If Decorate.m_roomDataCol.Count = 0 Then
            Return
        End If

        RoomForm.m_levels = RevitLibIxreVik.RevitFloorClass.GetFloorLevels(doc)

        Dim FL As New SelectLevelForm()
        FL.Init(RoomForm.m_levels, doc)
        Dim isOKClick As DialogResult = FL.ShowDialog()
        If isOKClick = DialogResult.OK Then

            ' A level is chosen when its "楼层编号" property equals a checked item's text cut at "层"
            ' with "第" removed. For example, "第3层" becomes "3". Each matching checked item adds
            ' the level again.
            For Each lev As Level In RoomForm.m_levels
                Dim code As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(lev, "楼层编号", doc)
                For Index As Integer = 0 To FL.FloorList.CheckedItems.Count - 1
                    Dim levStrs() As String = Split(FL.FloorList.CheckedItems.Item(Index).ToString(), "层")
                    Dim levchecked As String = levStrs(0).Replace("第", "")
                    If levchecked = code Then
                        RoomForm.m_selectLevels.Add(lev)
                    Else

                    End If
                Next
            Next

            RoomForm.m_bPickObject = False

            CreateZs()


        ElseIf isOKClick = DialogResult.Cancel Then
            RoomForm.m_selectLevels.Clear()

        End If
    End Sub
    ''' <summary>
    ''' Lets the user copy finish settings between room types through CopyRoomSetting. After OK the
    ''' finish tree is redrawn for the selected room.
    ''' </summary>
    Public Sub CopyRoomSet()
        Dim RoomSettingForm As New CopyRoomSetting
        Dim nodeName As String = Nothing
        If RoomForm.TreeViewRoom.SelectedNode IsNot Nothing Then
            nodeName = RoomForm.TreeViewRoom.SelectedNode.Text
        End If
        RoomSettingForm.Init(doc, RoomForm.m_roomTypes, Decorate.m_roomDataCol, nodeName)
        If Not RoomSettingForm.ShowDialog() = DialogResult.OK Then
            Return
        End If
        RoomForm.UpdateRoomZsTree(RoomForm.TreeViewRoom.SelectedNode.Text)
    End Sub
    ''' <summary>
    ''' Removes one finish from the selected room type. The parent of the selected finish node names
    ''' the category by its index in m_roomZsArray: 0 is the ceiling (TpId), 1 the floor (LdmId), 2
    ''' the skirting (TjxId), 3 NqmIds and 4 QqIds. The tree node is removed in every case.
    ''' </summary>
    Public Sub zsTypeDelete()
        Dim roomZs As RoomSettingData = Decorate.m_roomDataCol(RoomForm.TreeViewRoom.SelectedNode.Text)
        Dim nodeZs As TreeNode = RoomForm.TreeViewRoomZS.SelectedNode
        Dim nodeText As String = nodeZs.Parent.Text
        Dim bZs As Boolean = nodeText = RoomForm.m_roomZsArray(0)
        If bZs Then
            RoomForm.DeleteSelectZs(roomZs, roomZs.TpId)
            roomZs.TpId = Nothing
        Else
            bZs = nodeText = RoomForm.m_roomZsArray(1)
            If bZs Then
                RoomForm.DeleteSelectZs(roomZs, roomZs.LdmId)
                roomZs.LdmId = Nothing
            Else
                bZs = nodeText = RoomForm.m_roomZsArray(2)
                If bZs Then
                    RoomForm.DeleteSelectZs(roomZs, roomZs.TjxId)
                    roomZs.TjxId = Nothing
                Else
                    bZs = nodeText = RoomForm.m_roomZsArray(3)
                    '墙面


                    If bZs Then
                        ' In the list categories, the first id whose element's Name equals the
                        ' node text is removed. An id whose element no longer exists compares as
                        ' "". Exit For right after Remove is required, because changing a List
                        ' while For Each enumerates it throws.
                        For Each zsId As ElementId In roomZs.NqmIds
                            Dim zs As Element = doc.GetElement(zsId)
                            Dim zsText As String = ""
                            If zs IsNot Nothing Then
                                zsText = zs.Name
                            End If
                            If zsText = nodeZs.Text Then
                                RoomForm.DeleteSelectZs(roomZs, zsId)
                                roomZs.NqmIds.Remove(zsId)
                                Exit For
                            End If
                        Next
                    Else
                        bZs = nodeText = RoomForm.m_roomZsArray(4)
                        If bZs Then
                            For Each zsId As ElementId In roomZs.QqIds
                                Dim zs As Element = doc.GetElement(zsId)
                                Dim zsText As String = ""
                                If zs IsNot Nothing Then
                                    zsText = zs.Name
                                End If
                                If zsText = nodeZs.Text Then
                                    RoomForm.DeleteSelectZs(roomZs, zsId)
                                    roomZs.QqIds.Remove(zsId)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        End If
        RoomForm.TreeViewRoomZS.SelectedNode.Remove()
    End Sub
    ''' <summary>
    ''' Saves the settings first, so the export sees the current data, and then calls the form's
    ''' export handler with empty sender and arguments.
    ''' </summary>
    Public Sub Exp()
        Dim t As New Transaction(doc, "update")
        t.Start()
        SettingClass.SaveRoomSet(doc, Decorate.m_roomDataCol)
        t.Commit()
        RoomForm.ExpExcel(Nothing, Nothing)
    End Sub
    Public Sub Import()
        ' The rule dialog appears unless the shared AutoRoomForm.lookRule flag is True.
        If AutoRoomForm.lookRule = False Then
            Dim frm As New ImportRuleFrm()
            frm.ShowDialog()
        End If
        RoomForm.ImportExcel(Nothing, Nothing)
        ' The level is re-selected to refresh the room list. Then the first room node, and its
        ' first finish node when one exists, are selected so the grids show imported data.
        Dim cIndex As Integer = RoomForm.LevelComboBox.SelectedIndex
        RoomForm.LevelComboBox.SelectedItem = Nothing
        RoomForm.LevelComboBox.SelectedIndex = cIndex

        If RoomForm.TreeViewRoom.Nodes(0).Nodes.Count > 0 Then

            RoomForm.TreeViewRoom.SelectedNode = RoomForm.TreeViewRoom.Nodes(0).FirstNode
            RoomForm.UpdateRoomZsTree(RoomForm.TreeViewRoom.SelectedNode.Text)
            If RoomForm.TreeViewRoomZS.Nodes.Count > 0 Then
                RoomForm.TreeViewRoomZS.SelectedNode = RoomForm.TreeViewRoomZS.Nodes(0).FirstNode
            End If
        End If
    End Sub
    ''' <summary>
    ''' Installs RevitDevHelper.FailureProcessor as the failures preprocessor on the given
    ''' transaction and forces modal failure handling.
    ''' </summary>
    Public Sub NoShowErrorOrWarning(Transaction As Transaction, doc As Document)
        '实例化错误或警告处理类，并实现IFailuresPrerocessor接口
        Dim handlingOptions As FailureHandlingOptions = Transaction.GetFailureHandlingOptions()
        Dim failureProcessor As New RevitDevHelper.FailureProcessor(doc)
        '应用这个处理类
        handlingOptions.SetFailuresPreprocessor(failureProcessor)
        handlingOptions.SetForcedModalHandling(True)
        Transaction.SetFailureHandlingOptions(handlingOptions)
    End Sub

    ''' <summary>
    ''' Places finish floors and walls for the checked room types, either on rooms the user picks
    ''' (m_bPickObject True) or on every matching room of the chosen levels. Failure reasons
    ''' gathered in crs open a modeless MisplacementForm at the end. RoomUpdater.m_bNewDreateForRoom
    ''' is set True here and reset at the end.
    ''' </summary>
    Public Sub CreateZs()

        Dim crs As New List(Of CheckResult)
        Dim decorateItems As List(Of Element) = Nothing
        Dim selectRooms As List(Of String) = RoomForm.m_selectRoomName

        RoomUpdater.m_bNewDreateForRoom = True

        If RoomForm.m_bPickObject Then
            If Decorate.CheckViewPlan(m_uiapp, m_uiapp.ActiveUIDocument.Document) = False Then
                Return
            End If
            Dim curViewPlan As ViewPlan = doc.ActiveView
            ' The view property "门窗范围", when set, must hold at least four values separated by ";"
            ' (top, cut, depth, bottom) in millimetres, divided by 304.8 into feet. For example,
            ' "2300;1200;0;0" puts the top clip about 7.546 ft above the view level.
            Dim vpv = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(curViewPlan, "门窗范围", doc)
            If vpv <> "" Then

                Dim tsetView As Transaction = New Transaction(doc, "setView")
                tsetView.Start()
                Dim topOffset = vpv.Split(";"c)(0)
                Dim cutOffset = vpv.Split(";"c)(1)
                Dim depthOffset = vpv.Split(";"c)(2)
                Dim bottomOffset = vpv.Split(";"c)(3)

                Dim VRangeView As PlanViewRange = curViewPlan.GetViewRange()
                VRangeView.SetLevelId(PlanViewPlane.TopClipPlane, curViewPlan.GenLevel.Id)
                VRangeView.SetOffset(PlanViewPlane.TopClipPlane, topOffset / 304.8)
                VRangeView.SetLevelId(PlanViewPlane.CutPlane, curViewPlan.GenLevel.Id)
                VRangeView.SetOffset(PlanViewPlane.CutPlane, cutOffset / 304.8)
                VRangeView.SetLevelId(PlanViewPlane.ViewDepthPlane, curViewPlan.GenLevel.Id)
                VRangeView.SetOffset(PlanViewPlane.ViewDepthPlane, depthOffset / 304.8)
                VRangeView.SetLevelId(PlanViewPlane.BottomClipPlane, curViewPlan.GenLevel.Id)
                VRangeView.SetOffset(PlanViewPlane.BottomClipPlane, bottomOffset / 304.8)
                curViewPlan.SetViewRange(VRangeView)
                tsetView.Commit()
            End If


            Decorate.m_drawType = DrawType.PickRoom
            Dim selectRoom As New List(Of Room)
            Dim rs As IList(Of Reference) = Nothing
            RoomForm.WindowState = FormWindowState.Minimized
            Try
                ' RoomSelectFilter limits the pick. Cancelling throws, which restores the form and
                ' ends the command.
                rs = m_uiapp.ActiveUIDocument.Selection.PickObjects(Autodesk.Revit.UI.Selection.ObjectType.Element, New RoomSelectFilter, "选择房间")
            Catch ex As Exception
                RoomForm.WindowState = FormWindowState.Normal
                Return
            End Try

            RoomForm.WindowState = FormWindowState.Normal

            ' Only picked rooms whose name is one of the checked types are decorated.
            For Each r As Reference In rs
                Dim re As Element = doc.GetElement(r.ElementId)
                If re.Category.Id.IntegerValue = BuiltInCategory.OST_Rooms Then
                    If selectRooms.Contains(re.Parameter(BuiltInParameter.ROOM_NAME).AsString()) Then
                        selectRoom.Add(re)
                    End If
                End If
            Next

            Dim allCurve As New List(Of CustomCurveData)
            Dim PBar As New FormProgress()
            PBar.StartProgress("开始布置，请稍等...")
            Dim ZS As Transaction = New Transaction(doc, "New Decorate")
            ZS.Start()

            ' First attempt: every selected room in one transaction.
            decorateItems = NewRoomsDecoration(doc.ActiveView, selectRoom, Decorate.m_roomDataCol, crs, PBar, allCurve)
            ZS.Commit()

            ' When no returned element is valid after the commit, the rooms are redone with
            ' NewRoomsDecoration1. An empty result also satisfies this test, since 0 equals 0. The
            ' retry installs the failure processor and restarts the same transaction step by step.
            If decorateItems.Where(Function(x) Not x.IsValidObject).Count = decorateItems.Count Then

                Try
                    RevitDevHelper.FailureProcessor.NoShowErrorOrWarning(ZS, doc)
                    decorateItems.Clear()
                Catch ex As Exception

                End Try
                decorateItems = NewRoomsDecoration1(ZS, doc.ActiveView, selectRoom, Decorate.m_roomDataCol, crs, PBar, allCurve)
            End If

            ' Post pass in one more transaction. InspectDWallLocation receives the curve records
            ' collected while walls were made, and every opening queued in
            ' Decorate.m_OpeningFloorDatas is cut into its floor. The queue is then cleared so the
            ' next run starts empty. Exceptions are swallowed.
            Try
                ZS.Start()
                Decorate.InspectDWallLocation(allCurve)
                If Decorate.m_OpeningFloorDatas IsNot Nothing AndAlso Decorate.m_OpeningFloorDatas.Count > 0 Then
                    For Each openD As OpeningFloorData In Decorate.m_OpeningFloorDatas
                        For Each openc As CurveArray In openD.OCurveArrArr
                            doc.Create.NewOpening(openD.Floor, openc, True)
                        Next
                    Next
                    Decorate.m_OpeningFloorDatas.Clear()
                End If
            Catch ex As Exception

            End Try
            ZS.Commit()

            If PBar IsNot Nothing Then
                PBar.EndProgress()
            End If

            ' The 3D preview is offered only when something was created; mode 2 is passed for pick
            ' mode.
            If decorateItems.Count <> 0 Then

                Dim result As TaskDialogResult = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
                If result = TaskDialogResult.Yes Then
                    Call Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, decorateItems, 2)
                End If

            End If

        Else
            Decorate.m_drawType = DrawType.ForLevels
            Dim decoItem As New List(Of Element)
            Dim PBar As New FormProgress()
            ' The progress form is enlarged and its second tip shown, so per-level and per-room
            ' progress appear together.
            PBar.Size = New Drawing.Size(351, 217)
            PBar.prgTipCPt.Location = New System.Drawing.Point(5, 109)
            PBar.prgTip.Visible = True
            PBar.labelTipCPT.Location = New System.Drawing.Point(10, 75)
            PBar.Label2.Location = New System.Drawing.Point(102, 148)
            PBar.LabelTime.Location = New System.Drawing.Point(178, 149)
            PBar.labelTip.Visible = True
            PBar.StartProgress("开始布置，请稍等...")
            Dim LL As Integer = 0

            Dim allCurve As New List(Of CustomCurveData)
            decorateItems = New List(Of Element)
            Dim viewPlan As ViewPlan = Nothing
            Dim viewPList As List(Of ViewPlan) = RevitLibIxreVik.RevitFloorClass.GetFloorViewPs(doc)
            Dim ZS As Transaction = New Transaction(doc, "New Decorate")

            ' Each level gets its own transaction. Progress is (LL+1)/count×100, so the second of
            ' four levels shows 50.
            For Each floorLevel As Level In RoomForm.m_selectLevels
                ZS.Start()
                PBar.SetProgress("正在布置楼层：" & RoomForm.m_selectLevels(LL).Name, ((LL + 1) / RoomForm.m_selectLevels.Count) * 100)
                LL = 1 + LL
                ' The loop does not stop at the first match, so the last plan view generated from
                ' this level is used.
                For Each vp As ViewPlan In viewPList
                    If vp.GenLevel.Id = floorLevel.Id Then
                        viewPlan = vp
                    End If
                Next
                Dim rooms As List(Of Room) = ComponentFunctionLib.GeometryClass.GetRooms(doc, floorLevel)
                Dim fliterRooms As New List(Of Room)

                For Each roomItem As Room In rooms
                    Dim name As String = roomItem.Parameter(BuiltInParameter.ROOM_NAME).AsString()
                    If selectRooms.Contains(name) Then
                        fliterRooms.Add(roomItem)
                    End If
                Next

                Dim newserItem As List(Of Element) = Nothing
                ' Finally resets the updater flag even if placement throws.
                Try
                    RoomUpdater.m_bNewDreateForRoom = True
                    newserItem = NewRoomsDecoration(viewPlan, fliterRooms, Decorate.m_roomDataCol, crs, PBar, allCurve, True)
                    decorateItems.AddRange(newserItem)
                Finally
                    RoomUpdater.m_bNewDreateForRoom = False
                End Try

                ZS.Commit()
                ' As in pick mode, a level whose commit leaves no valid element, including one
                ' that produced none, is redone with NewRoomsDecoration1. Any failure of that
                ' retry is swallowed.
                If newserItem.Where(Function(x) Not x.IsValidObject).Count = newserItem.Count Then

                    Try
                        RevitDevHelper.FailureProcessor.NoShowErrorOrWarning(ZS, doc)

                        newserItem.Clear()
                        newserItem = NewRoomsDecoration1(ZS, doc.ActiveView, fliterRooms, Decorate.m_roomDataCol, crs, PBar, allCurve)
                        decorateItems.AddRange(newserItem)

                    Catch ex As Exception

                    End Try
                End If

            Next
            Try
                ZS.Start()
                Decorate.InspectDWallLocation(allCurve)
                If Decorate.m_OpeningFloorDatas IsNot Nothing AndAlso Decorate.m_OpeningFloorDatas.Count > 0 Then
                    For Each openD As OpeningFloorData In Decorate.m_OpeningFloorDatas
                        For Each openc As CurveArray In openD.OCurveArrArr
                            doc.Create.NewOpening(openD.Floor, openc, True)
                        Next
                    Next
                    Decorate.m_OpeningFloorDatas.Clear()
                End If
            Catch ex As Exception

            End Try
            ZS.Commit()

            If PBar IsNot Nothing Then
                PBar.EndProgress()
            End If

            ' Elements from every level are filtered again, since those lost in a failed commit
            ' are no longer valid objects.
            Dim okItems As New List(Of Element)
            For Each num As Element In decorateItems
                If num.IsValidObject Then
                    okItems.Add(num)
                End If
            Next

            If okItems.Count <> 0 Then

                Dim result As TaskDialogResult = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
                If result = TaskDialogResult.Yes Then
                    Call Decorate.Part3DView(Decorate.m_uidoc, Decorate.m_activeDoc, okItems, 1)
                End If

            End If

        End If
        RoomUpdater.m_bNewDreateForRoom = False
        ' The report window is shown modeless and owned by Revit's main window, so it stays open
        ' while the user works.
        If crs.Count <> 0 Then
            Dim fr As New MisplacementForm()
            fr.InitTreeView(m_uiapp.ActiveUIDocument, crs)
            Dim main = Process.GetCurrentProcess().MainWindowHandle
            fr.Show(System.Windows.Forms.Control.FromHandle(main))
        End If

    End Sub
    ''' <summary>
    ''' Writes the edited PropertyGrid cell onto the selected type: column 0 of the edited row is
    ''' the property name. An error shows a message, and the transaction is committed in Finally
    ''' either way.
    ''' </summary>
    Public Sub PropertyGridValueChange()
        Dim select_Element As Element = doc.GetElement(RoomForm.m_SelectTypeId)
        Dim para As String = CType(RoomForm.PropertyGrid.Rows(PropertyChangeCell.RowIndex).Cells(0).Value, String)
        Dim paraValue As String = CType(RoomForm.PropertyGrid.Rows(PropertyChangeCell.RowIndex).Cells(PropertyChangeCell.ColumnIndex).Value, String)

        Dim t1 As New Transaction(doc, "Extend Property")
        t1.Start()
        Try
            Call RevitLibIxreVik.RevitDBOClass.SetPropertyValue(select_Element, para, paraValue, doc)
        Catch ex As Exception
            MsgBox("修改属性出错", vbOKOnly, "提示")
        Finally
            t1.Commit()
        End Try
    End Sub
    ''' <summary>
    ''' Handles an edit in the type grid, where column 0 holds the type's integer ElementId. Column
    ''' 1 renames the type; other columns set the property that the column header maps to.
    ''' </summary>
    Public Sub TypeGridValueChange()
        Dim TypeId As ElementId = New ElementId(CInt(RoomForm.TypeGrid.Rows(changeCell.RowIndex).Cells(0).Value))
        Dim select_Element As Element = doc.GetElement(TypeId)
        Dim changeName As String = ""
        ' Static, so its value survives between calls. It is set when a duplicate name is rejected
        ' and the old name written back, and it makes the next column-1 call return without
        ' renaming, clearing itself on the way.
        Static bChanging As Boolean = False

        If changeCell.ColumnIndex = 1 Then
            If bChanging Then
                bChanging = False
                Exit Sub

            End If
            changeName = CType(RoomForm.TypeGrid.Rows(changeCell.RowIndex).Cells(1).Value, String)

            Dim para_Name As Parameter = Nothing
            para_Name = select_Element.Parameter(BuiltInParameter.SYMBOL_NAME_PARAM)
            If para_Name IsNot Nothing Then
                Dim tRename As New Transaction(doc, "Type ReName")
                tRename.Start()
                Try
                    ' A new name that differs from m_oldValue but already appears in m_TypeIdColl
                    ' is rejected, and the cell is set back to the old value.
                    If changeName <> RoomForm.m_oldValue AndAlso RoomForm.m_TypeIdColl.Contains(changeName) Then
                        bChanging = True
                        MsgBox("类型名重复", MsgBoxStyle.Critical)
                        RoomForm.TypeGrid.Rows(changeCell.RowIndex).Cells(1).Value = RoomForm.m_oldValue
                    Else
                        select_Element.Name = changeName
                    End If

                Catch ex As Exception
                    MsgBox("不允许命名包含（\ , : , { , } , [ , ] , | , ; , < , > , ? , ` , ~）", vbOKOnly, "提示")
                    RoomForm.TypeGrid.Rows(changeCell.RowIndex).Cells(1).Value = RoomForm.m_oldValue
                Finally
                    tRename.Commit()
                End Try

            End If
            RoomForm.UpdateRoomZsTree(RoomForm.TreeViewRoom.SelectedNode.Text)
        Else
            Dim tchangeProperty As New Transaction(doc, "Extend Property")
            tchangeProperty.Start()
            Try
                Dim changePara As String = ""
                Dim hName As String = RoomForm.TypeGrid.Columns(changeCell.ColumnIndex).HeaderText
                ' Grid headers are translated to property names. Any other header leaves
                ' changePara empty, which SetPropertyValue then receives.
                Select Case hName
                    Case "描述"
                        changePara = "描述"
                    Case "依附材质"
                        changePara = "依附墙体材质"
                    Case "依附基层"
                        changePara = "保温基层"
                End Select
                Dim paraValue As String = CType(RoomForm.TypeGrid.Rows(changeCell.RowIndex).Cells(changeCell.ColumnIndex).Value, String)
                Call RevitLibIxreVik.RevitDBOClass.SetPropertyValue(select_Element, changePara, paraValue, doc)
            Catch ex As Exception
                MsgBox("修改属性出错", vbOKOnly, "提示")
            Finally
                tchangeProperty.Commit()
            End Try
        End If


    End Sub
    ''' <summary>
    ''' Deletes the selected type. When instances of it exist the user is asked first, and No
    ''' cancels.
    ''' </summary>
    Public Sub DeleteType()
        Dim TypeId As ElementId = New ElementId(CInt(RoomForm.TypeGrid.SelectedRows.Item(0).Cells(0).Value.ToString()))
        Dim elements As IList(Of Element) = RevitLibIxreVik.GetRevitElementClass.GetElementByTypeId(doc, TypeId)
        Dim rult As TaskDialogResult = Nothing
        If elements IsNot Nothing AndAlso elements.ToList().Count() <> 0 Then
            rult = TaskDialog.Show("提示", "是否删除构件实例", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
            If rult = TaskDialogResult.Yes Then
            End If
        End If

        ' With no instances, no dialog appears and rult keeps its default value, which is not No,
        ' so deletion goes ahead.
        If rult = TaskDialogResult.No Then
            Return
        End If

        Call ComponentFunctionLib.GeometryClass.DeleteElement(doc, CInt(RoomForm.TypeGrid.SelectedRows.Item(0).Cells(0).Value), False)
        ' The selection is cleared before the grid and tree are rebuilt, as the deleted id no
        ' longer exists.
        RoomForm.m_SelectTypeId = Nothing
        RoomForm.UpdateTypeGrid(RoomForm.m_selectZsClassName, "")
        RoomForm.UpdateRoomZsTree(RoomForm.TreeViewRoom.SelectedNode.Text)
        Return
    End Sub
    ''' <summary>
    ''' Duplicates the selected type with Decorate.CopyZsType and makes the copy the current
    ''' selection, so the grid reloads with the copy's name selected.
    ''' </summary>
    Public Sub CopyType()
        If RoomForm.TypeGrid.SelectedRows.Count = 0 Then
            MsgBox("请选择一个构件类型", vbOKOnly, "提示")
            Return
        End If
        Dim select_Type As Element = doc.GetElement(New ElementId(CInt(RoomForm.TypeGrid.SelectedRows.Item(0).Cells(0).Value)))
        If select_Type Is Nothing Then
            MsgBox("所选类型存在异常", vbOKOnly, "提示")
            Return
        End If

        RoomForm.m_SelectTypeId = Decorate.CopyZsType(doc, select_Type)
        Dim select_TypeCopy As Element = doc.GetElement(RoomForm.m_SelectTypeId)

        RoomForm.UpdateTypeGrid(RoomForm.m_selectZsClassName, select_TypeCopy.Name)
        RoomForm.ReadOtherProperty()

        Return
    End Sub
    ''' <summary>
    ''' Creates a new type for the finish category shown in the type grid, chosen by its index in
    ''' m_roomZsArray with the same order as zsTypeDelete. If no category matches, m_SelectTypeId
    ''' keeps its previous value and that type is reloaded.
    ''' </summary>
    Public Sub AddType()

        Dim select_Zs As String = RoomForm.m_selectZsClassName
        If (select_Zs = (RoomForm.m_roomZsArray(0))) Then
            RoomForm.m_SelectTypeId = Decorate.AddZsType(doc, Decorate.tpClassid)
        ElseIf (select_Zs = (RoomForm.m_roomZsArray(1))) Then
            RoomForm.m_SelectTypeId = Decorate.AddZsType(doc, Decorate.ldmClassid)

        ElseIf (select_Zs = (RoomForm.m_roomZsArray(2))) Then
            RoomForm.m_SelectTypeId = Decorate.AddZsType(doc, Decorate.tjxClassid)

        ElseIf (select_Zs = (RoomForm.m_roomZsArray(3))) Then
            RoomForm.m_SelectTypeId = Decorate.AddZsType(doc, Decorate.nqmClassid)

        ElseIf (select_Zs = (RoomForm.m_roomZsArray(4))) Then
            RoomForm.m_SelectTypeId = Decorate.AddZsType(doc, Decorate.qqClassid)
        End If


        Dim select_Type As Element = doc.GetElement(RoomForm.m_SelectTypeId)

        ' New 内墙面 and 墙裙 types get "依附墙体材质" set to "所有墙体通用" in a separate transaction.
        If (RoomForm.m_selectZsClassName = "内墙面" OrElse RoomForm.m_selectZsClassName = "墙裙") Then '墙体材质全通
            Dim tset As New Transaction(doc, "addCZ")
            tset.Start()
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(select_Type, "依附墙体材质", "所有墙体通用", doc)
            tset.Commit()
        End If
        RoomForm.UpdateTypeGrid(RoomForm.m_selectZsClassName, select_Type.Name)
        RoomForm.ReadOtherProperty()
    End Sub
    ''' <summary>
    ''' Creates finish floors and walls for each room that has settings, inside a transaction the
    ''' caller has already started. It returns only the elements that are still valid. Each new
    ''' element is recorded per room, its wall curve data is appended to curveDatas for the later
    ''' location check, and failure reasons go into crs. A Nothing view returns an empty list.
    ''' </summary>
    Private Function NewRoomsDecoration(view As Autodesk.Revit.DB.View, rooms As List(Of Room), roomDataColl As Microsoft.VisualBasic.Collection,
        ByRef crs As List(Of CheckResult), Pro As FormProgress, ByRef curveDatas As List(Of CustomCurveData), Optional bLevel As Boolean = False) As List(Of Element)
        Dim newElems As New List(Of Element)
        Dim arcUpToDecorateHeight As Double = 2 - 2 * 0.707 + 0.6
        If view Is Nothing Then
            Return newElems
        End If

        Dim bCreate As Integer = 1
        Dim RoomTagIdZSIdListColl As New Collection
        Dim link As LinkElementId = Nothing
        Dim roomIndex As Integer = 0

        ' Joining is disallowed at both ends of every wall in the document before any finish is
        ' placed, and this change stays in the model.
        Dim allwall As List(Of Element) = (New FilteredElementCollector(doc).OfClass(GetType(Wall)).ToElements()).ToList()
        For Each wallT As Element In allwall
            Dim hostWall As Wall = wallT
            WallUtils.DisallowWallJoinAtEnd(hostWall, 0)
            WallUtils.DisallowWallJoinAtEnd(hostWall, 1)
        Next

        For Each roomItem As Autodesk.Revit.DB.Architecture.Room In rooms

            Pro.SetProgressCPT("正在布置房间名称:" & roomItem.Name & " 房间ID:" & roomItem.Id.ToString(), ((roomIndex + 1) / rooms.Count) * 100)
            roomIndex = 1 + roomIndex

            Dim zsIDList As New List(Of ElementId)

            ' The room's earlier finishes are cleared before new ones are made.
            Call DecorateData.ClearRoomDecorateData(doc, roomItem, "房间")

            Dim bRoomSet As RoomSettingData = Nothing
            Dim name As String = RevitLibIxreVik.RevitVersionClass.GetElemParameter(roomItem, "名称").AsString()
            Dim levelP As Parameter = roomItem.Parameter(BuiltInParameter.ROOM_LEVEL_ID)
            If levelP Is Nothing Then

            Else
                Dim roomLevel As Level = Nothing
                roomLevel = RevitLibIxreVik.RevitFloorClass.GetFloorLevel(doc, doc.GetElement(levelP.AsElementId()))
                ' Settings are found by the room's "名称" value. A room without settings is skipped
                ' and gets no entry in RoomTagIdZSIdListColl.
                If roomDataColl.Contains(name) Then
                    bRoomSet = roomDataColl(name)
                Else
                    Continue For
                End If
                Dim avs As AreaVolumeSettings = AreaVolumeSettings.GetAreaVolumeSettings(doc)
                ' Boundaries follow the document's own room boundary location setting, with free
                ' boundary faces stored.
                Dim o As New SpatialElementBoundaryOptions
                o.StoreFreeBoundaryFaces = True
                o.SpatialElementBoundaryLocation = avs.GetSpatialElementBoundaryLocation(SpatialElementType.Room)

                Dim lstsegs As IList(Of IList(Of BoundarySegment)) = Nothing
                lstsegs = roomItem.GetBoundarySegments(o)
                If lstsegs Is Nothing OrElse lstsegs.Count = 0 Then
                    Continue For
                End If
                Dim MyBoundarySegments As List(Of BoundarySegmentEx) = Nothing
                ' MergeBoundarySegments returns Nothing when the boundary cannot be merged, which
                ' is reported as walls not closed.
                MyBoundarySegments = Decorate.MergeBoundarySegments(lstsegs)

                If MyBoundarySegments Is Nothing Then
                    MsgBox("房间: " & roomItem.Name & " 墙体未闭合！")
                    Continue For
                End If

                Dim crvList As New List(Of Curve)

                For Each seg As BoundarySegmentEx In MyBoundarySegments
                    crvList.Add(seg.Curve)
                Next

                ' Ceiling and floor finishes each get one NewDecorateFloor from the full boundary.
                ' A non-empty FailReason on the CheckResult is kept for the report even when an
                ' element was made.
                If bRoomSet.TpId IsNot Nothing Then
                    Dim newElemType As Element = doc.GetElement(bRoomSet.TpId)
                    If newElemType IsNot Nothing Then
                        Dim tp As New CheckResult
                        Dim decO As Element = Decorate.NewDecorateFloor(crvList, roomLevel, bRoomSet.TpId, roomItem, tp)
                        If decO IsNot Nothing Then
                            bCreate = 2

                            newElems.Add(decO)
                            zsIDList.Add(decO.Id)
                        End If

                        If tp.FailReason <> "" Then
                            crs.Add(tp)
                        End If

                    End If

                End If

                If bRoomSet.LdmId IsNot Nothing Then
                    Dim newElemType As Element = doc.GetElement(bRoomSet.LdmId)
                    If newElemType IsNot Nothing Then
                        Dim tp As New CheckResult
                        Dim decO As Element = Decorate.NewDecorateFloor(crvList, roomLevel, bRoomSet.LdmId, roomItem, tp)
                        If decO IsNot Nothing Then
                            bCreate = 2
                            newElems.Add(decO)
                            zsIDList.Add(decO.Id)
                        End If

                        If tp.FailReason <> "" Then
                            crs.Add(tp)
                        End If

                    End If
                End If


                Dim bIndex As Integer = 0

                If bRoomSet.TjxId IsNot Nothing OrElse bRoomSet.NqmIds.Count <> 0 OrElse bRoomSet.QqIds.Count <> 0 Then
                    For Each item As BoundarySegmentEx In MyBoundarySegments
                        Dim havewall As Boolean = False
                        Dim InspectCurve As Curve = Nothing
                        Dim pre As BoundarySegmentEx
                        Dim last As BoundarySegmentEx
                        ' Neighbours wrap around the loop. With 4 segments, index 0 has pre 3 and
                        ' next 1, and index 3 has pre 2 and next 0.
                        If bIndex = 0 Then
                            pre = MyBoundarySegments(MyBoundarySegments.Count - 1)
                            last = MyBoundarySegments(bIndex + 1)

                        ElseIf bIndex = MyBoundarySegments.Count - 1 Then
                            pre = MyBoundarySegments(bIndex - 1)
                            last = MyBoundarySegments(0)

                        Else
                            pre = MyBoundarySegments(bIndex - 1)
                            last = MyBoundarySegments(bIndex + 1)

                        End If
                        ' A segment formed by a room separation line is reported as an ignorable
                        ' note; it still goes on to the Nothing check below.
                        If TypeOf (item.Element) Is ModelCurve Then
                            Dim tp As New CheckResult
                            tp.FunctionName = "布置内墙面"
                            tp.FailReason = "边界为分隔线"
                            tp.ProcessingMode = "房间中存在房间分隔线不布置装饰面，可忽略。"
                            tp.ElemID = item.Element.Id.ToString()
                            crs.Add(tp)
                        End If

                        ' When a neighbouring segment is a separation line parallel or
                        ' anti-parallel to this one (angle 0 or π by GeometryMath.double_equals),
                        ' its curve is stored as InspectCurve with bInspectEx set. If both
                        ' neighbours qualify, the next one wins, because it is tested last.
                        If TypeOf (pre.Element) Is ModelCurve Then
                            Dim itemVector As XYZ = item.Curve.GetEndPoint(1) - item.Curve.GetEndPoint(0)
                            Dim preVector As XYZ = pre.Curve.GetEndPoint(1) - pre.Curve.GetEndPoint(0)
                            If GeometryMath.double_equals(itemVector.AngleTo(preVector), 0) OrElse
                                GeometryMath.double_equals(itemVector.AngleTo(preVector), Math.PI) Then
                                InspectCurve = pre.Curve
                                havewall = True
                            End If
                        End If
                        If TypeOf (last.Element) Is ModelCurve Then
                            Dim itemVector As XYZ = item.Curve.GetEndPoint(1) - item.Curve.GetEndPoint(0)
                            Dim lastVector As XYZ = last.Curve.GetEndPoint(1) - last.Curve.GetEndPoint(0)
                            If GeometryMath.double_equals(itemVector.AngleTo(lastVector), 0) OrElse
                                GeometryMath.double_equals(itemVector.AngleTo(lastVector), Math.PI) Then
                                InspectCurve = last.Curve
                                havewall = True
                            End If
                        End If

                        ' Segments with no bounding element get no finish walls.
                        If item.Element Is Nothing Then
                            bIndex = bIndex + 1
                            Continue For
                        End If

                        If bRoomSet.TjxId IsNot Nothing Then
                            bRoomSet.bTjxCreate = False
                        End If

                        If bRoomSet.QqIds.Count <> 0 Then
                            bRoomSet.bQqCreate = False
                        End If

                        If bRoomSet.NqmIds.Count <> 0 Then
                            bRoomSet.bNqmCreate = False
                        End If

                        ' Skirting uses the single TjxId. Each created wall is recorded with its
                        ' curve, host wall id and inspection data.
                        If bRoomSet.TjxId IsNot Nothing Then
                            Dim DecWall As Element = Decorate.NewDecorateWall(item.Curve, bRoomSet.TjxId, roomItem, item.Element, Nothing)
                            If DecWall IsNot Nothing Then
                                Dim cur As New CustomCurveData
                                cur.Curve = item.Curve
                                cur.DecorateWallId = DecWall.Id
                                cur.bInspectEx = havewall
                                cur.InspectCurve = InspectCurve
                                curveDatas.Add(cur)

                                cur.HostElemId = item.Element.Id
                                newElems.Add(DecWall)
                                zsIDList.Add(DecWall.Id)
                            Else
                                bRoomSet.bTjxCreate = False
                            End If

                        End If
                        ' Only the first id in NqmIds whose type still exists is used. The flag is
                        ' True only when such a type was found and a wall was made from it.
                        If bRoomSet.NqmIds.Count <> 0 Then
                            Dim newWallID As ElementId = Nothing
                            bRoomSet.bNqmCreate = False
                            For Each id As ElementId In bRoomSet.NqmIds
                                Dim nwall As Element = doc.GetElement(id)
                                If nwall Is Nothing Then

                                Else
                                    newWallID = id
                                    bRoomSet.bNqmCreate = True
                                    Exit For
                                End If
                            Next
                            If newWallID IsNot Nothing Then
                                Dim DecWall As Element = Decorate.NewDecorateWall(item.Curve, newWallID, roomItem, item.Element, Nothing)
                                If DecWall IsNot Nothing Then
                                    Dim cur As New CustomCurveData
                                    cur.Curve = item.Curve
                                    cur.DecorateWallId = DecWall.Id
                                    cur.bInspectEx = havewall
                                    cur.HostElemId = item.Element.Id
                                    cur.InspectCurve = InspectCurve
                                    curveDatas.Add(cur)
                                    newElems.Add(DecWall)
                                    zsIDList.Add(DecWall.Id)
                                Else
                                    bRoomSet.bNqmCreate = False
                                End If
                            End If

                        End If

                        ' Dado walls follow the same rule as interior wall finishes, using the
                        ' first existing id in QqIds.
                        If bRoomSet.QqIds.Count <> 0 Then
                            Dim newWallID As ElementId = Nothing

                            bRoomSet.bQqCreate = False
                            For Each id As ElementId In bRoomSet.QqIds
                                Dim nwall As Element = doc.GetElement(id)
                                If nwall Is Nothing Then

                                Else
                                    newWallID = id
                                    bRoomSet.bQqCreate = True
                                    Exit For
                                End If
                            Next
                            If newWallID IsNot Nothing Then
                                Dim DecWall As Element = Decorate.NewDecorateWall(item.Curve, newWallID, roomItem, item.Element, Nothing)
                                If DecWall IsNot Nothing Then
                                    Dim cur As New CustomCurveData
                                    cur.Curve = item.Curve
                                    cur.DecorateWallId = DecWall.Id
                                    cur.bInspectEx = havewall
                                    cur.HostElemId = item.Element.Id
                                    cur.InspectCurve = InspectCurve
                                    curveDatas.Add(cur)
                                    newElems.Add(DecWall)
                                    zsIDList.Add(DecWall.Id)
                                Else
                                    bRoomSet.bQqCreate = False
                                End If
                            End If

                        End If
                        bIndex = bIndex + 1
                    Next

                End If
                RoomTagIdZSIdListColl.Add(zsIDList, roomItem.Id.ToString())
            End If
        Next

        ' Second pass over all rooms, including skipped ones. The "房间" entity is attached, the
        ' document regenerated, and the finish ids written as one string. For example, ids 101,
        ' 102 and 103 give "101;102;103", and a room with no list gets "". "面积" receives Room.Area
        ' in internal square feet.
        For Each roomItem As Autodesk.Revit.DB.Architecture.Room In rooms

            Dim zsIDList As List(Of ElementId) = Nothing
            If RoomTagIdZSIdListColl.Contains(roomItem.Id.ToString()) Then
                zsIDList = RoomTagIdZSIdListColl(roomItem.Id.ToString())
            End If

            Dim roomIDStr As String = ""
            If zsIDList IsNot Nothing Then
                For i = 0 To zsIDList.Count - 1
                    roomIDStr &= zsIDList(i).ToString()
                    If i <> (zsIDList.Count - 1) Then
                        roomIDStr = roomIDStr & ";"
                    End If
                Next
            Else
                bCreate = 1
            End If

            Call RevitLibIxreVik.RevitDBOClass.AddProperty(roomItem, RevitLibIxreVik.RevitDBOClass.GetEntity("房间", doc, Nothing, ""))
            doc.Regenerate()
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(roomItem, "装饰ID集合", roomIDStr, doc)
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(roomItem, "面积", roomItem.Area.ToString(), doc)

        Next
        Dim viewList As New List(Of Element)
        For Each elm As Element In newElems
            If elm.IsValidObject Then
                viewList.Add(elm)
            End If
        Next
        Return viewList
    End Function
    ''' <summary>
    ''' Does the same work as NewRoomsDecoration, but starts and commits the passed transaction
    ''' around each step: the wall-join pass, the clearing of each room, each floor, each finish
    ''' wall and the final property pass. The transaction must not be started on entry. Exceptions
    ''' inside a step are swallowed and Finally commits, so a failure loses only that one element.
    ''' </summary>
    Private Function NewRoomsDecoration1(t As Transaction, view As Autodesk.Revit.DB.View, rooms As List(Of Room), roomDataColl As Microsoft.VisualBasic.Collection,
        ByRef crs As List(Of CheckResult), Pro As FormProgress, ByRef curveDatas As List(Of CustomCurveData), Optional bLevel As Boolean = False) As List(Of Element)
        Dim newElems As New List(Of Element)
        Dim arcUpToDecorateHeight As Double = 2 - 2 * 0.707 + 0.6
        If view Is Nothing Then
            Return newElems
        End If
        t.Start()
        Dim allwall As List(Of Element) = (New FilteredElementCollector(doc).OfClass(GetType(Wall)).ToElements()).ToList()
        For Each wallT As Element In allwall
            Dim hostWall As Wall = wallT
            WallUtils.DisallowWallJoinAtEnd(hostWall, 0)
            WallUtils.DisallowWallJoinAtEnd(hostWall, 1)
        Next
        t.Commit()
        Dim bCreate As Integer = 1
        Dim RoomTagIdZSIdListColl As New Collection
        Dim link As LinkElementId = Nothing
        Dim roomIndex As Integer = 0
        For Each roomItem As Autodesk.Revit.DB.Architecture.Room In rooms

            Pro.SetProgressCPT("正在布置房间名称:" & roomItem.Name & " 房间ID:" & roomItem.Id.ToString(), ((roomIndex + 1) / rooms.Count) * 100)
            roomIndex = 1 + roomIndex

            ' Clearing a room's old finishes is committed on its own, before any new finish of
            ' that room.
            t.Start()
            Dim zsIDList As New List(Of ElementId)

            Call DecorateData.ClearRoomDecorateData(doc, roomItem, "房间")
            t.Commit()
            Dim bRoomSet As RoomSettingData = Nothing
            Dim name As String = RevitLibIxreVik.RevitVersionClass.GetElemParameter(roomItem, "名称").AsString()
            Dim levelP As Parameter = roomItem.Parameter(BuiltInParameter.ROOM_LEVEL_ID)
            If levelP Is Nothing Then

            Else
                Dim roomLevel As Level = Nothing
                roomLevel = RevitLibIxreVik.RevitFloorClass.GetFloorLevel(doc, doc.GetElement(levelP.AsElementId()))
                If roomDataColl.Contains(name) Then
                    bRoomSet = roomDataColl(name)
                Else
                    Continue For
                End If
                Dim avs As AreaVolumeSettings = AreaVolumeSettings.GetAreaVolumeSettings(doc)
                Dim o As New SpatialElementBoundaryOptions
                o.StoreFreeBoundaryFaces = True
                o.SpatialElementBoundaryLocation = avs.GetSpatialElementBoundaryLocation(SpatialElementType.Room)

                Dim lstsegs As IList(Of IList(Of BoundarySegment)) = Nothing
                lstsegs = roomItem.GetBoundarySegments(o)
                If lstsegs Is Nothing OrElse lstsegs.Count = 0 Then
                    Continue For
                End If

                Dim MyBoundarySegments As List(Of BoundarySegmentEx) = Nothing
                MyBoundarySegments = Decorate.MergeBoundarySegments(lstsegs)

                If MyBoundarySegments Is Nothing Then
                    MsgBox("房间: " & roomItem.Name & " 墙体未闭合！")
                    Continue For
                End If

                Dim crvList As New List(Of Curve)

                For Each seg As BoundarySegmentEx In MyBoundarySegments
                    crvList.Add(seg.Curve)
                Next

                If bRoomSet.TpId IsNot Nothing Then
                    Dim newElemType As Element = doc.GetElement(bRoomSet.TpId)
                    If newElemType IsNot Nothing Then
                        ' Each floor type gets its own start and commit, so one failing floor
                        ' leaves the others in place.
                        Try
                            t.Start()
                            Dim tp As New CheckResult
                            Dim decO As Element = Decorate.NewDecorateFloor(crvList, roomLevel, bRoomSet.TpId, roomItem, tp)
                            If decO IsNot Nothing Then
                                bCreate = 2
                                newElems.Add(decO)
                                zsIDList.Add(decO.Id)
                            End If

                            If tp.FailReason <> "" Then
                                crs.Add(tp)
                            End If
                        Catch ex As Exception

                        Finally
                            t.Commit()
                        End Try

                    End If

                End If

                If bRoomSet.LdmId IsNot Nothing Then
                    Dim newElemType As Element = doc.GetElement(bRoomSet.LdmId)
                    If newElemType IsNot Nothing Then
                        Try
                            t.Start()
                            Dim tp As New CheckResult
                            Dim decO As Element = Decorate.NewDecorateFloor(crvList, roomLevel, bRoomSet.LdmId, roomItem, tp)
                            If decO IsNot Nothing Then
                                bCreate = 2

                                newElems.Add(decO)
                                zsIDList.Add(decO.Id)
                            End If

                            If tp.FailReason <> "" Then
                                crs.Add(tp)
                            End If
                        Catch ex As Exception

                        Finally
                            t.Commit()
                        End Try

                    End If
                End If

                Dim bIndex As Integer = 0
                If bRoomSet.TjxId IsNot Nothing OrElse bRoomSet.NqmIds.Count <> 0 OrElse bRoomSet.QqIds.Count <> 0 Then
                    For Each item As BoundarySegmentEx In MyBoundarySegments
                        Dim havewall As Boolean = False
                        Dim InspectCurve As Curve = Nothing
                        Dim pre As BoundarySegmentEx
                        Dim last As BoundarySegmentEx
                        If bIndex = 0 Then
                            pre = MyBoundarySegments(MyBoundarySegments.Count - 1)
                            last = MyBoundarySegments(bIndex + 1)

                        ElseIf bIndex = MyBoundarySegments.Count - 1 Then
                            pre = MyBoundarySegments(bIndex - 1)
                            last = MyBoundarySegments(0)

                        Else
                            pre = MyBoundarySegments(bIndex - 1)
                            last = MyBoundarySegments(bIndex + 1)

                        End If
                        If TypeOf (item.Element) Is ModelCurve Then
                            Dim tp As New CheckResult
                            tp.FunctionName = "布置内墙面"
                            tp.FailReason = "边界为分隔线"
                            tp.ProcessingMode = "房间中存在房间分隔线不布置装饰面，可忽略。"
                            tp.ElemID = item.Element.Id.ToString()
                            crs.Add(tp)
                        End If

                        If TypeOf (pre.Element) Is ModelCurve Then
                            Dim itemVector As XYZ = item.Curve.GetEndPoint(1) - item.Curve.GetEndPoint(0)
                            Dim preVector As XYZ = pre.Curve.GetEndPoint(1) - pre.Curve.GetEndPoint(0)
                            If GeometryMath.double_equals(itemVector.AngleTo(preVector), 0) OrElse
                                GeometryMath.double_equals(itemVector.AngleTo(preVector), Math.PI) Then
                                InspectCurve = pre.Curve
                                havewall = True
                            End If
                        End If
                        If TypeOf (last.Element) Is ModelCurve Then
                            Dim itemVector As XYZ = item.Curve.GetEndPoint(1) - item.Curve.GetEndPoint(0)
                            Dim lastVector As XYZ = last.Curve.GetEndPoint(1) - last.Curve.GetEndPoint(0)
                            If GeometryMath.double_equals(itemVector.AngleTo(lastVector), 0) OrElse
                                GeometryMath.double_equals(itemVector.AngleTo(lastVector), Math.PI) Then
                                InspectCurve = last.Curve
                                havewall = True
                            End If
                        End If
                        If item.Element Is Nothing Then
                            bIndex = bIndex + 1
                            Continue For
                        End If

                        If bRoomSet.TjxId IsNot Nothing Then
                            bRoomSet.bTjxCreate = False
                        End If

                        If bRoomSet.QqIds.Count <> 0 Then
                            bRoomSet.bQqCreate = False
                        End If

                        If bRoomSet.NqmIds.Count <> 0 Then
                            bRoomSet.bNqmCreate = False
                        End If

                        ' Each wall category of each segment is committed separately, so a failing
                        ' wall leaves the earlier segments and the other categories untouched.
                        If bRoomSet.TjxId IsNot Nothing Then
                            Try
                                t.Start()
                                Dim DecWall As Element = Decorate.NewDecorateWall(item.Curve, bRoomSet.TjxId, roomItem, item.Element, Nothing)
                                If DecWall IsNot Nothing Then
                                    Dim cur As New CustomCurveData
                                    cur.Curve = item.Curve
                                    cur.DecorateWallId = DecWall.Id
                                    cur.bInspectEx = havewall
                                    cur.InspectCurve = InspectCurve
                                    curveDatas.Add(cur)
                                    cur.HostElemId = item.Element.Id
                                    newElems.Add(DecWall)
                                    zsIDList.Add(DecWall.Id)
                                Else
                                    bRoomSet.bTjxCreate = False
                                End If
                            Catch ex As Exception

                            Finally
                                t.Commit()
                            End Try

                        End If
                        If bRoomSet.NqmIds.Count <> 0 Then
                            Try
                                t.Start()
                                Dim newWallID As ElementId = Nothing
                                bRoomSet.bNqmCreate = False
                                For Each id As ElementId In bRoomSet.NqmIds
                                    Dim nwall As Element = doc.GetElement(id)
                                    If nwall Is Nothing Then

                                    Else
                                        newWallID = id
                                        bRoomSet.bNqmCreate = True
                                        Exit For
                                    End If
                                Next
                                If newWallID IsNot Nothing Then
                                    Dim DecWall As Element = Decorate.NewDecorateWall(item.Curve, newWallID, roomItem, item.Element, Nothing)
                                    If DecWall IsNot Nothing Then
                                        Dim cur As New CustomCurveData
                                        cur.Curve = item.Curve
                                        cur.DecorateWallId = DecWall.Id
                                        cur.bInspectEx = havewall
                                        cur.HostElemId = item.Element.Id
                                        cur.InspectCurve = InspectCurve
                                        curveDatas.Add(cur)
                                        newElems.Add(DecWall)
                                        zsIDList.Add(DecWall.Id)
                                    Else
                                        bRoomSet.bNqmCreate = False
                                    End If
                                End If
                            Catch ex As Exception

                            Finally
                                t.Commit()
                            End Try

                        End If

                        If bRoomSet.QqIds.Count <> 0 Then
                            Try
                                t.Start()
                                bRoomSet.bQqCreate = False


                                Dim newWallID As ElementId = Nothing

                                bRoomSet.bQqCreate = False
                                For Each id As ElementId In bRoomSet.QqIds
                                    Dim nwall As Element = doc.GetElement(id)
                                    If nwall Is Nothing Then

                                    Else
                                        newWallID = id
                                        bRoomSet.bQqCreate = True
                                        Exit For
                                    End If
                                Next
                                If newWallID IsNot Nothing Then
                                    Dim DecWall As Element = Decorate.NewDecorateWall(item.Curve, newWallID, roomItem, item.Element, Nothing)
                                    If DecWall IsNot Nothing Then
                                        Dim cur As New CustomCurveData
                                        cur.Curve = item.Curve
                                        cur.DecorateWallId = DecWall.Id
                                        cur.bInspectEx = havewall
                                        cur.HostElemId = item.Element.Id
                                        cur.InspectCurve = InspectCurve
                                        curveDatas.Add(cur)
                                        newElems.Add(DecWall)
                                        zsIDList.Add(DecWall.Id)
                                    Else
                                        bRoomSet.bQqCreate = False
                                    End If
                                End If

                            Catch ex As Exception

                            Finally
                                t.Commit()
                            End Try

                        End If
                        bIndex = bIndex + 1
                    Next

                End If
                RoomTagIdZSIdListColl.Add(zsIDList, roomItem.Id.ToString())
            End If
        Next

        ' The property pass and the validity filter share one final transaction.
        t.Start()
        For Each roomItem As Autodesk.Revit.DB.Architecture.Room In rooms

            Dim zsIDList As List(Of ElementId) = Nothing
            If RoomTagIdZSIdListColl.Contains(roomItem.Id.ToString()) Then
                zsIDList = RoomTagIdZSIdListColl(roomItem.Id.ToString())
            End If

            Dim roomIDStr As String = ""
            If zsIDList IsNot Nothing Then
                For i = 0 To zsIDList.Count - 1
                    roomIDStr &= zsIDList(i).ToString()
                    If i <> (zsIDList.Count - 1) Then
                        roomIDStr = roomIDStr & ";"
                    End If
                Next
            Else
                bCreate = 1

            End If

            Call RevitLibIxreVik.RevitDBOClass.AddProperty(roomItem, RevitLibIxreVik.RevitDBOClass.GetEntity("房间", doc, Nothing, ""))
            doc.Regenerate()
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(roomItem, "装饰ID集合", roomIDStr, doc)
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(roomItem, "面积", roomItem.Area.ToString(), doc)
        Next
        Dim viewList As New List(Of Element)
        For Each elm As Element In newElems
            If elm.IsValidObject Then
                viewList.Add(elm)
            End If
        Next
        t.Commit()
        Return viewList
    End Function
    ''' <summary>
    ''' Shows a modeless ErrorReport filled from imperfectRooms with the current application and
    ''' document.
    ''' </summary>
    Public Sub GetFurnishResult(ByVal RoomList As List(Of RoomAuto.UnZs))
        Dim showResult As New ErrorReport
        showResult.init(imperfectRooms, m_uiapp, doc)
        showResult.Show()
    End Sub
    ''' <summary>
    ''' Shows the classification dialog modally for the given elements.
    ''' </summary>
    Public Sub Classify(ByVal UnTypeElem As List(Of Element))
        Dim ClassForm As New ClassificationForm
        ClassForm.init(UnTypeElem, m_uiapp)
        ClassForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Builds an UnZs entry for a room that is not closed and has no data. It has one "房间" item
    ''' with its reason, plus the room's name, id and level.
    ''' </summary>
    Public Function NoRoomCurveOrData(ByRef roomData As RoomSettingData, ByRef roomName As String, ByRef id As ElementId, ByRef level As Level) As RoomAuto.UnZs
        Dim zsSet As New RoomAuto.UnZs
        zsSet.ZsName.Add("房间")
        zsSet.Reason.Add("房间未闭合，且获取不到房间数据。")
        zsSet.RoomName = roomName
        zsSet.Id = id
        zsSet.level = level
        Return zsSet

    End Function
    ''' <summary>
    ''' Collects every edge loop of every planar face of the room's solid geometry as CurveArrays.
    ''' Non-solid objects and non-planar faces are skipped. A box-shaped room yields six loops of
    ''' four curves each, since top, bottom and sides are all included.
    ''' </summary>
    Public Function GetRoomEdgeArray(doc As Document, app As Autodesk.Revit.ApplicationServices.Application,
        room As Autodesk.Revit.DB.Architecture.Room) As Autodesk.Revit.DB.CurveArrArray
        Dim ea_array As New EdgeArrayArray
        Dim caf As New CurveArrArray

        Dim opt As Options
        opt = app.Create.NewGeometryOptions
        ' References are computed on the geometry, which the edge loop curves carry.
        opt.ComputeReferences = True

        Dim geo_elem As GeometryElement
        geo_elem = room.get_Geometry(opt)

        Dim enurator As IEnumerator
        enurator = geo_elem.GetEnumerator

        Dim sol As Solid
        Dim face_loc As FaceArrayIterator
        Dim pln_face As PlanarFace
        Dim ea_locp As EdgeArrayArrayIterator
        Dim ea As EdgeArray

        Do While enurator.MoveNext

            sol = TryCast(enurator.Current, Solid)
            If sol Is Nothing Then
                Continue Do
            End If

            face_loc = sol.Faces.ForwardIterator

            Do While face_loc.MoveNext

                pln_face = TryCast(face_loc.Current, PlanarFace)
                If pln_face Is Nothing Then
                    Continue Do
                End If

                ea_locp = pln_face.EdgeLoops.ForwardIterator

                Do While ea_locp.MoveNext

                    ea = TryCast(ea_locp.Current, EdgeArray)

                    If ea Is Nothing Then
                        Continue Do
                    End If

                    ea_array.Append(ea)
                Loop
            Loop
        Loop


        For Each item As EdgeArray In ea_array


            Dim caa As New CurveArray

            For Each edgeItem As Edge In item
                caa.Append(edgeItem.AsCurve())
            Next

            caf.Append(caa)
        Next


        Return caf
    End Function

    ''' <summary>
    ''' Revit shows this name when it reports on this handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "rm"
    End Function

End Class
