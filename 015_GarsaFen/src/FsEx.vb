' Runs foundation-waterproofing commands as a Revit external event handler. A caller sets funName,
' plus changeCell for grid edits, and raises the event. Execute then runs inside Revit's API
' context, stores the document and application, and dispatches to one handler by that name. The
' type handlers create, copy, delete or rename a type through BaseDraw and FsForm's grid, then
' refresh the grid so that FsForm.m_SelectTypeId follows the active row. CreateZs picks one of
' three layout routines by FsForm.m_classId, and PickCreateFs builds boards inside closed regions
' found around clicked points. Every handler relies on doc, m_app and m_uiapp having been set by
' Execute first.
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports RevitLibIxreVik
Imports FuncIxreVik
Imports CadLib
Imports ComponentFunctionLib
Imports GraphicsMathLib
Imports RevitCXConversionLib

''' <summary>
''' The handler object lives alongside its form, and each public field is shared state between the
''' form side that raises the event and the handler bodies that run later on Revit's thread.
''' </summary>
Public Class FsEx
    Implements IExternalEventHandler

    ''' <summary>
    ''' One form is created per handler instance, and the type handlers read its grid, selected row,
    ''' class id and name collection directly.
    ''' </summary>
    Public FsForm As BaseFSForm = New BaseFSForm()
    Public doc As Autodesk.Revit.DB.Document
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_uiapp As UIApplication
    ''' <summary>
    ''' Only TypeGridValueChange reads this, so it must hold the edited cell's row and column before
    ''' the event is raised for that name.
    ''' </summary>
    Public changeCell As DataGridViewCellEventArgs
    Public PropertyChangeCell As DataGridViewCellEventArgs
    ''' <summary>
    ''' An empty or unrecognised name matches no Case, so Execute then only refreshes the stored
    ''' document and application references.
    ''' </summary>
    Public funName As String = ""
    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements IExternalEventHandler.Execute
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
            Case "CreateZS"
                CreateZs()
            Case "PickCreateFs"
                PickCreateFs()
        End Select
    End Sub


    ''' <summary>
    ''' Repeatedly lets the user click in a plan view. For each click it finds the raft under the
    ''' point, draws the nearby wall outlines, room separation lines and raft edges into a 2D line
    ''' set, finds the closed region around the click and creates boards of the chosen floor type
    ''' there.
    ''' </summary>
    Public Sub PickCreateFs()
        If Not Decorate.CheckViewPlan(m_uiapp, doc) Then
            Exit Sub
        End If
        Dim lev As Level = doc.ActiveView.GenLevel


        ' The board type comes from BaseDraw.m_TypeId and is Nothing when that id is not a
        ' FloorType; it is passed on unchecked to the creation call.
        Dim boardType As FloorType = TryCast(doc.GetElement(BaseDraw.m_TypeId), FloorType)
        Dim collect As New Collection
        ' Candidate rafts are gathered once by class name, and only these ids are tested against
        ' each click's probe solid.
        Dim bases = GetRevitElementClass.GetElementIdByClassName(doc, "筏板基础")
        ' This loop only ends through the Catch below: cancelling PickPoint leaves the method
        ' silently, and any other exception is shown before leaving.
        While True
            Dim pt3d As XYZ = XYZ.Zero
            Try
                pt3d = m_uiapp.ActiveUIDocument.Selection.PickPoint
                ' The picked point is moved onto the active view level's elevation, so later
                ' geometry sits at that height whatever depth the click reported.
                pt3d = New XYZ(pt3d.X, pt3d.Y, doc.ActiveView.GenLevel.Elevation)
                ' Revit stores lengths in feet, and 304.8 converts them to millimetres, so X = 10
                ' ft becomes 3048 mm. This millimetre point is the centre for the later region
                ' search.
                Dim pt As New PointDouble(pt3d.X * 304.8, pt3d.Y * 304.8)
                collect.Add(pt3d)

                ' The probe is built from a 3 m line starting at the click and running along +X,
                ' with 0.2 m and 5 m sizes and a downward direction; only the first raft it
                ' intersects is used.
                Dim hlCurve = Line.CreateBound(pt3d, New XYZ(pt3d.X + ComponentFunctionLib.CSUnitChange.mtoFt(3), pt3d.Y, pt3d.Z))
                Dim cutSolid = GeometryClass.CreateSolidFormCurve(doc, hlCurve, ComponentFunctionLib.CSUnitChange.mtoFt(0.2), ComponentFunctionLib.CSUnitChange.mtoFt(5), New XYZ(0, 0, -1))
                Dim isL As IList(Of Element) = Nothing
                RevitIntersectClass.GetElementByInteserct(doc, cutSolid, isL, bases)
                If Not isL Is Nothing AndAlso isL.Count > 0 Then
                    Dim baseEle = isL(0)
                    If baseEle.IsValidObject Then
                        Dim eles As IList(Of Element) = Nothing
                        ' Walls are searched inside the raft's bounding box as seen in the raft's
                        ' owner view.
                        eles = RevitIntersectClass.GetElementByBoxAndType(doc, GetType(Wall), baseEle.BoundingBox(CType(doc.GetElement(baseEle.OwnerViewId), DB.View)))
                        Dim wallids As New List(Of ElementId)
                        For Each ee In eles
                            Dim wazLb = RevitDBOClass.GetProperValue(ee, doc, "构件类型")
                            ' Only walls whose 构件类型 value is one of these seven entries become
                            ' boundaries; the same seven values filter walls in SKFS.
                            If wazLb = "砌体内墙" OrElse wazLb = "砌体外墙" OrElse wazLb = "砼外墙" OrElse wazLb = "砼内墙" OrElse wazLb = "砖基础" OrElse wazLb = "间壁墙" OrElse wazLb = "虚墙" Then
                                wallids.Add(ee.Id)
                            End If
                        Next
                        Dim outWallCurves As New List(Of CustomCurveData)
                        GeometryClass.GetOutWallCurves(doc, wallids, False, outWallCurves, 0)
                        Dim cadPath = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\Data\Default\"
                        Dim cad = New CadLib.CadCore
                        Dim calfno = cad.GetRealFno(1, 99)
                        ' The line set collects 2D segments in millimetres, each tagged with a
                        ' source id: -1 for wall outlines, the element id for room separation
                        ' lines and the raft id for raft edges.
                        Dim draw = New GraphicsMathLib.GraphicsBlockDataClass
                        Dim zz As Double = 0
                        For Each curv In outWallCurves
                            If TypeOf curv.Curve Is Line Then
                                Dim curv1 = curv.Curve
                                Dim p3 = New PointDouble(curv1.GetEndPoint(0).X * 304.8, curv1.GetEndPoint(0).Y * 304.8)
                                Dim p4 = New PointDouble(curv1.GetEndPoint(1).X * 304.8, curv1.GetEndPoint(1).Y * 304.8)

                                draw.DrawLine(p3, p4, -1)
                            ElseIf TypeOf curv.Curve Is Arc Then
                                Dim curv1 = curv.Curve
                                Dim ac = TryCast(curv1, Arc)
                                Dim cp = New PointDouble(ac.Center.X * 304.8, ac.Center.Y * 304.8)
                                Dim sa As Double = 0
                                Dim ea As Double = 90
                                ' TransAngle overwrites the placeholder 0 and 90 start and end
                                ' angles with values derived from the arc before it is drawn.
                                TransformGraphy.TransAngle(ac, sa, ea)
                                draw.DrawArc(cp, ac.Radius * 304.8, sa, ea, -1)

                            End If
                        Next

                        ' Room separation lines are collected across the document, and the level
                        ' test below keeps only those on the active view's level.
                        Dim floors = (New FilteredElementCollector(doc)).OfCategory(BuiltInCategory.OST_RoomSeparationLines).ToElements
                        If floors IsNot Nothing OrElse floors.Count > 0 Then
                            For Each fl In floors
                                If fl.LevelId.IntegerValue = lev.Id.IntegerValue Then
                                    Dim c = TryCast(fl.Location, LocationCurve).Curve
                                    If TypeOf c Is Line Then
                                        Dim p3 = New PointDouble(c.GetEndPoint(0).X * 304.8, c.GetEndPoint(0).Y * 304.8)
                                        Dim p4 = New PointDouble(c.GetEndPoint(1).X * 304.8, c.GetEndPoint(1).Y * 304.8)

                                        draw.DrawLine(p3, p4, fl.Id.IntegerValue)
                                    ElseIf TypeOf c Is Arc Then
                                        Dim ac = TryCast(c, Arc)
                                        Dim cp = New PointDouble(ac.Center.X * 304.8, ac.Center.Y * 304.8)
                                        Dim sa As Double = 0
                                        Dim ea As Double = 90
                                        TransformGraphy.TransAngle(ac, sa, ea)
                                        draw.DrawArc(cp, ac.Radius * 304.8, sa, ea, fl.Id.IntegerValue)

                                    End If
                                End If
                            Next
                        End If
                        ' Only the first face returned for the raft is traced. zz ends up as the Z
                        ' of the last traced edge's start point and becomes the board elevation.
                        Dim faces = GeometryClass.GetUFaceFromInstance(doc, m_app, baseEle)
                        Dim faceone = faces.Item(0)
                        For Each c As EdgeArray In faceone.EdgeLoops
                            Dim curveary = GeometryClass.EdgeArrToCurveArr(c)
                            For Each c1 As Curve In curveary
                                If TypeOf c1 Is Line Then
                                    zz = c1.GetEndPoint(0).Z
                                    Dim p3 = New PointDouble(c1.GetEndPoint(0).X * 304.8, c1.GetEndPoint(0).Y * 304.8)
                                    Dim p4 = New PointDouble(c1.GetEndPoint(1).X * 304.8, c1.GetEndPoint(1).Y * 304.8)
                                    draw.DrawLine(p3, p4, baseEle.Id.IntegerValue)
                                ElseIf TypeOf c1 Is Arc Then
                                    Dim c2 = TryCast(c1, Arc)
                                    zz = c1.GetEndPoint(0).Z
                                    Dim cp = New PointDouble(c2.Center.X * 304.8, c2.Center.Y * 304.8)
                                    Dim sa As Double = 0
                                    Dim ea As Double = 90
                                    TransformGraphy.TransAngle(c2, sa, ea)
                                    draw.DrawArc(cp, c2.Radius * 304.8, sa, ea, baseEle.Id.IntegerValue)
                                End If
                            Next
                        Next
                        Dim clocNew = New GraphicsMathLib.CloseClassNew
                        Dim closeL As Collection = Nothing
                        Dim closeIds As Collection = Nothing
                        Dim rr As Double = 0
                        Dim closeArray() As Collection = Nothing
                        ' The closed-region finder is loaded with the line set's keys and block
                        ' data, and GetAllClose lists every closed loop; with none found, no board
                        ' is attempted.
                        clocNew.SetData(draw.Tkeylist, draw.BlockInfoDic)
                        clocNew.GetAllClose(closeArray)
                        If closeArray IsNot Nothing AndAlso closeArray.Count > 0 Then
                            ' The search window around pt grows by 3000 mm per pass (3000, 6000 …
                            ' 30000). The first pass yielding a closed area creates the boards and
                            ' exits, and if all ten passes fail, the click creates nothing.
                            For i As Integer = 1 To 10
                                Dim mbr As New MBRVar
                                GeometryClass.GetMbr(pt, 3000 * i, mbr)
                                Dim lid As Integer() = Nothing
                                Dim rr1 = draw.GetLayerObj(mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, lid)
                                If Not rr1 Then Continue For
                                If lid Is Nothing OrElse lid.Length = 0 Then Continue For
                                Dim minlineid As Integer = 0
                                ' GetOrderLine picks from the window's line ids the one used as
                                ' the start line, and GetCloseAreaByPt then traces the closed area
                                ' containing pt from that line.
                                GeometryClass.GetOrderLine(draw, pt, lid, rr, minlineid)
                                clocNew.GetCloseAreaByPt(minlineid, pt, closeL, closeIds)
                                If closeL Is Nothing OrElse closeL.Count = 0 Then Continue For
                                Dim outfid As Integer() = Nothing
                                GeometryClass.GetOutfid(closeArray, outfid)

                                ' The outer loop ids from GetOutfid are passed with the found
                                ' area, so board creation can separate the outer boundary from the
                                ' rest.
                                GeometryClass.CreateOutMidBoardFsOut(m_uiapp, doc, draw, closeL, outfid, boardType, lev, zz)
                                Exit For
                            Next
                            cad.Cancel()
                        End If

                    End If
                End If
                ' collect is emptied after each click, so each pick is handled on its own.
                collect.Clear()
            Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
                Exit Sub
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示")
                Exit Sub
            End Try

        End While
    End Sub
    ''' <summary>
    ''' The new type's id becomes the selected type before the grid refresh, so the refreshed grid
    ''' can show the new row as current.
    ''' </summary>
    Public Sub AddType()
        FsForm.m_SelectTypeId = BaseDraw.AddBaseFsType(doc, FsForm.m_classId).IntegerValue
        FsForm.UpdateTypeGrid(FsForm.m_classId)
    End Sub

    Public Sub CopyType()

        ' Cell 0 of the first selected row holds the type's element id as an integer, so a row
        ' must be selected before this runs.
        Dim newEleType As Element = doc.GetElement(New ElementId(CInt(FsForm.TypeGrid.SelectedRows(0).Cells(0).Value)))
        If newEleType Is Nothing Then
            MsgBox("所选类型存在异常", vbOKOnly, "提示")
            Exit Sub
        End If
        FsForm.m_SelectTypeId = BaseDraw.CopyBaseFsType(doc, newEleType).IntegerValue
        FsForm.UpdateTypeGrid(FsForm.m_classId)

    End Sub

    ''' <summary>
    ''' Instances are matched by Name against cell 1 of the selected row: walls for the side-wall
    ''' class and structural foundation floors for the other two. If instances exist, the user is
    ''' asked; No leaves both instances and type untouched. When no instance exists, tdr stays
    ''' Nothing, no prompt appears and the type alone is deleted.
    ''' </summary>
    Public Sub DeleteType()
        Dim fec As FilteredElementCollector
        Dim eles As IEnumerable(Of Element) = Nothing
        If FsForm.m_classId = BaseDraw.cbfsClassid Then
            fec = (New FilteredElementCollector(doc)).OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls)
            eles = fec.ToElements.Where(Function(el) el.Name = CStr(FsForm.TypeGrid.SelectedRows(0).Cells(1).Value)).Select(Function(el) el)
        ElseIf FsForm.m_classId = BaseDraw.dbfsClassid OrElse FsForm.m_classId = BaseDraw.skfsClassid Then
            fec = (New FilteredElementCollector(doc)).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_StructuralFoundation)
            eles = fec.ToElements.Where(Function(el) el.Name = CStr(FsForm.TypeGrid.SelectedRows(0).Cells(1).Value)).Select(Function(el) el)
        End If
        ' The row position is saved before the refresh so that a neighbouring row can be
        ' reselected afterwards.
        Dim rowIndex = FsForm.TypeGrid.SelectedRows(0).Index
        Dim tdr As TaskDialogResult = Nothing
        If Not eles Is Nothing AndAlso eles.ToList.Count <> 0 Then
            tdr = TaskDialog.Show("提示", "是否删除构件实例", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
            If tdr = TaskDialogResult.Yes Then
                For Each ele In eles
                    GeometryClass.DeleteElement(doc, ele.Id, False)
                Next
            End If
        End If
        If tdr = TaskDialogResult.No Then
            Exit Sub
        Else
            GeometryClass.DeleteElement(doc, CInt(FsForm.TypeGrid.SelectedRows(0).Cells(0).Value), False)
            FsForm.UpdateTypeGrid(FsForm.m_classId)
            FsForm.TypeGrid.ClearSelection()
            If FsForm.TypeGrid.Rows.Count > 0 Then
                ' With five rows, deleting row index 2 leaves four rows, so index 2 now selects
                ' the next type. Deleting index 4 leaves a RowCount of 4, which is not greater
                ' than 4, so the last row (index 3) is selected.
                If FsForm.TypeGrid.RowCount > rowIndex Then
                    FsForm.m_SelectTypeId = CInt(FsForm.TypeGrid.Rows(rowIndex).Cells(0).Value)
                    FsForm.TypeGrid.Rows(rowIndex).Selected = True
                Else
                    FsForm.m_SelectTypeId = CInt(FsForm.TypeGrid.Rows(FsForm.TypeGrid.RowCount - 1).Cells(0).Value)
                    FsForm.TypeGrid.Rows(FsForm.TypeGrid.RowCount - 1).Selected = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Column 1 edits rename the type and column 2 edits write the 做法描述 property; edits in other
    ''' columns are ignored.
    ''' </summary>
    Public Sub TypeGridValueChange()
        Dim typeid = New ElementId(CInt(FsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(0).Value))
        Dim newEleType As Element = doc.GetElement(typeid)
        Dim newValue As String = ""
        ' The Static flag survives between calls. After a duplicate-name rejection writes the old
        ' name back, the next column-1 call clears the flag and returns without acting.
        Static cannell As Boolean = False
        If changeCell.ColumnIndex = 1 Then

            If cannell Then
                cannell = False
                Exit Sub
            End If

            newValue = CStr(FsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(1).Value)
            Dim para As Parameter = Nothing
            para = newEleType.Parameter(BuiltInParameter.SYMBOL_NAME_PARAM)
            If Not para Is Nothing Then
                Dim t As New Transaction(doc, "Type ReName")
                t.Start()
                Try
                    ' An empty name is refused and the cell is reset to the type's current name.
                    If newValue Is Nothing OrElse newValue = "" Then
                        MsgBox("输入格式有误", MsgBoxStyle.Critical)
                        FsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(1).Value = newEleType.Name
                    ElseIf newValue <> FsForm.m_oldValue AndAlso FsForm.m_TypeIdColl.Contains(newValue) Then
                        cannell = True
                        MsgBox("类型名重复", MsgBoxStyle.Critical)
                        FsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(1).Value = newEleType.Name
                    Else
                        ' After the rename, the old-name entry is removed and the id is re-added
                        ' under the new name, keeping the duplicate check current.
                        newEleType.Name = newValue
                        FsForm.m_TypeIdColl.Remove(FsForm.m_oldValue)
                        FsForm.m_TypeIdColl.Add(newEleType.Id, newEleType.Name)
                    End If
                Catch ex As Exception
                    MsgBox("重命名出现异常", MsgBoxStyle.OkOnly, "提示")
                Finally
                    ' The transaction is committed in Finally even when the edit was refused or
                    ' failed, in which case it holds no rename.
                    t.Commit()
                End Try
            End If
        ElseIf changeCell.ColumnIndex = 2 Then ' 做法描述的修改
            Dim t As New Transaction(doc, "Extend Property")
            t.Start()
            Try
                RevitDBOClass.SetPropertyValue(newEleType, "做法描述", CStr(FsForm.TypeGrid.Rows(changeCell.RowIndex).Cells(2).Value), doc)
            Catch ex As Exception
                MsgBox("修改属性出错", MsgBoxStyle.OkOnly, "提示")
            Finally
                t.Commit()
            End Try
        Else
        End If
    End Sub

    ''' <summary>
    ''' The active class id selects the routine; any other id does nothing.
    ''' </summary>
    Public Sub CreateZs()
        Select Case FsForm.m_classId
            Case BaseDraw.cbfsClassid
                CBFS()
                Exit Sub
            Case BaseDraw.dbfsClassid
                DBFS()
                Exit Sub
            Case BaseDraw.skfsClassid
                SKFS()
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Manual mode hands off to BaseDraw.NewLines. Otherwise rafts are picked or gathered
    ''' automatically, a top-opening floor is created for each raft with mode argument 1, and
    ''' openings are then cut in each new floor over the walls it meets.
    ''' </summary>
    Public Sub SKFS()
        Dim fails As New List(Of CheckResult)
        Dim bases As List(Of Element) = Nothing
        If BaseDraw.m_drawType = DrawType.Manual Then
            BaseDraw.NewLines(False)
            Exit Sub
        End If
        '如果删除路径，就注释掉下面代码
        Dim failSuf As New List(Of Floor)
        Dim failids As New List(Of Element)
        If BaseDraw.m_drawType = DrawType.PickFbBase Then
            bases = BaseDraw.GetPickBases1(m_uiapp, doc, fails, "上口防水")
        ElseIf BaseDraw.m_drawType = DrawType.Auto Then
            bases = BaseDraw.GetBases1(doc)
        End If
        If bases Is Nothing OrElse bases.Count = 0 Then
            Exit Sub
        End If
        Dim pixfsids As New List(Of Element)
        For Each base In bases
            ' The type is looked up on every iteration, and Nothing is passed on if m_TypeId is
            ' not a FloorType.
            Dim boardType As FloorType = TryCast(doc.GetElement(BaseDraw.m_TypeId), FloorType)
            Dim fsid = BaseDraw.NewDBFS_ForBase(m_app, doc, base, boardType, pixfsids, failids, 1)
            If Not fsid Is Nothing Then
                failSuf.Add(doc.GetElement(fsid))
            End If
        Next
        For Each fs In failSuf
            If Not fs.IsValidObject Then
                Continue For
            End If
            Dim walls As IList(Of Element) = Nothing
            ' Walls intersecting each created floor are filtered by 构件类型, and their outline curves
            ' become the opening profile; a floor with no such curves gets no opening.
            RevitClass.GetElementByInteserct(doc, GetType(Wall), fs, walls)
            If Not walls Is Nothing AndAlso walls.Count > 0 Then
                Dim wallids As New List(Of ElementId)
                For Each w In walls
                    Dim wazl = RevitDBOClass.GetProperValue(w, doc, "构件类型")
                    If wazl = "砌体内墙" OrElse wazl = "砌体外墙" OrElse wazl = "砼外墙" OrElse wazl = "砼内墙" OrElse wazl = "砖基础" OrElse wazl = "间壁墙" OrElse wazl = "虚墙" Then
                        wallids.Add(w.Id)
                    End If
                Next
                Dim outWallCurves As New List(Of CustomCurveData)
                GeometryClass.GetOutWallCurves(doc, wallids, False, outWallCurves, 0)
                Dim curvarry As New CurveArray
                For Each cd In outWallCurves
                    curvarry.Append(cd.Curve)
                Next
                If curvarry.Size = 0 Then
                    Continue For
                End If
                ' Each opening has its own transaction. A failure rolls back only that opening,
                ' shows the message and continues with the next floor.
                Dim t As New Transaction(doc, "Everything")
                t.Start()
                Try
                    doc.Create.NewOpening(fs, curvarry, True)
                    t.Commit()
                Catch ex As Exception
                    If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
                    MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示")
                End Try
            End If
        Next

        ' failids is filled by the creation calls, and the 3D review is offered only when it holds
        ' elements.
        If failids IsNot Nothing AndAlso failids.Count <> 0 Then
            Dim tdr As TaskDialogResult = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
            If tdr = TaskDialogResult.Yes Then
                Decorate.Part3DView(m_uiapp.ActiveUIDocument, doc, failids, 1)
            End If
        End If

        ' Pick problems gathered in fails are shown in a modeless MisplacementForm owned by
        ' Revit's main window.
        If fails.Count <> 0 Then
            Dim mp As New MisplacementForm
            mp.InitTreeView(m_uiapp.ActiveUIDocument, fails)
            Dim mHandle As IntPtr = Process.GetCurrentProcess().MainWindowHandle
            mp.Show(Control.FromHandle(mHandle))

        End If

    End Sub

    ''' <summary>
    ''' Follows the same flow as SKFS, but calls NewDBFS_ForBase with mode argument -1, keeps no
    ''' returned ids and cuts no openings.
    ''' </summary>
    Public Sub DBFS()
        Dim fails As New List(Of CheckResult)
        Dim bases As List(Of Element) = Nothing
        If BaseDraw.m_drawType = DrawType.Manual Then
            BaseDraw.NewLines(False)
            Exit Sub
        End If
        Dim failids As New List(Of Element), pixfsids As New List(Of Element)
        If BaseDraw.m_drawType = DrawType.PickFbBase Then
            bases = BaseDraw.GetPickBases1(m_uiapp, doc, fails, "底板防水")
        ElseIf BaseDraw.m_drawType = DrawType.Auto Then
            bases = BaseDraw.GetBases1(doc)
        End If
        If bases Is Nothing OrElse bases.Count = 0 Then
            Exit Sub
        End If
        For Each base In bases
            Dim boardType As FloorType = TryCast(doc.GetElement(BaseDraw.m_TypeId), FloorType)
            BaseDraw.NewDBFS_ForBase(m_app, doc, base, boardType, pixfsids, failids, -1)
        Next
        '如果删除路径，就注释掉下面代码
        If failids IsNot Nothing AndAlso failids.Count <> 0 Then
            Dim tdr As TaskDialogResult = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
            If tdr = TaskDialogResult.Yes Then
                Decorate.Part3DView(m_uiapp.ActiveUIDocument, doc, failids, 1)
            End If
        End If

        If fails.Count <> 0 Then
            Dim mp As New MisplacementForm
            mp.InitTreeView(m_uiapp.ActiveUIDocument, fails)
            Dim mHandle As IntPtr = Process.GetCurrentProcess().MainWindowHandle
            mp.Show(Control.FromHandle(mHandle))

        End If
    End Sub

    ''' <summary>
    ''' Side-wall waterproofing uses a WallType from m_TypeId and runs NewCBFS_ForBase for every
    ''' raft inside one shared transaction.
    ''' </summary>
    Public Sub CBFS()
        Dim fails As New List(Of CheckResult)
        Dim bases As List(Of Element) = Nothing
        If BaseDraw.m_drawType = DrawType.Manual Then
            BaseDraw.NewLines(False)
            Exit Sub
        End If
        Dim failids As New List(Of Element), pixfsids As New List(Of Element)
        If BaseDraw.m_drawType = DrawType.PickFbBase Then
            bases = BaseDraw.GetPickBases1(m_uiapp, doc, fails, "布置侧壁防水")
        ElseIf BaseDraw.m_drawType = DrawType.Auto Then
            bases = BaseDraw.GetBases1(doc)
        End If
        If bases Is Nothing OrElse bases.Count = 0 Then
            Exit Sub
        End If
        ' One transaction covers all rafts; an exception stops the loop, is shown, and rolls back
        ' the rafts already processed.
        Dim t As New Transaction(doc, "Everything")
        Try
            t.Start()
            Dim fsWallType As WallType = TryCast(doc.GetElement(BaseDraw.m_TypeId), WallType)
            For Each base In bases
                BaseDraw.NewCBFS_ForBase(m_app, doc, base, fsWallType, "侧壁防水", pixfsids, failids)
            Next

        Catch ex As Exception
            ' On error every raft's work is rolled back, and failids is cleared so the 3D review
            ' is not offered for discarded elements.
            If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
            failids.Clear()
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示")
        Finally
            ' Commit happens only when no exception occurred, since a rollback leaves the
            ' transaction no longer Started.
            If t.GetStatus() = TransactionStatus.Started Then t.Commit()
        End Try

        '如果删除路径，就注释掉下面代码
        If failids IsNot Nothing AndAlso failids.Count <> 0 Then
            Dim tdr As TaskDialogResult = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
            If tdr = TaskDialogResult.Yes Then
                Decorate.Part3DView(m_uiapp.ActiveUIDocument, doc, failids, 1)
            End If
        End If

        If fails.Count <> 0 Then
            Dim mp As New MisplacementForm
            mp.InitTreeView(m_uiapp.ActiveUIDocument, fails)
            Dim mHandle As IntPtr = Process.GetCurrentProcess().MainWindowHandle
            mp.Show(Control.FromHandle(mHandle))

        End If
    End Sub

    ''' <summary>
    ''' Revit uses this fixed name to identify the handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "fs"
    End Function
End Class
