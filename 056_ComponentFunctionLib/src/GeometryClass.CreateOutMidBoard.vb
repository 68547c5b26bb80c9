' Builds a Revit floor or foundation slab from a closed outline of CAD points, where a point may
' refer to a CAD beam or wall block whose half width pushes the slab edge outward. For every
' corner the function rebuilds the entering and leaving edges as straight segments or arc spans.
' It asks GraphicsMathLib for the offset corner and edge pieces, and collects them as Revit lines
' and arcs on the plane of the level above. The joined loop is extruded into a test solid that
' finds existing elements of the same component type it overlaps; an overlap may cancel the call,
' prompt the user, or delete the old element. One Transaction object is started and committed
' separately for level creation, selection, each deletion and the final creation, so an early
' Return keeps steps already committed.
Imports System.Drawing.Drawing2D
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports CadLib
Imports GraphicsMathLib
Imports RevitCXConversionCad.ClassCore
Imports RevitLibIxreVik

Partial Public Class GeometryClass

    '''<summary>
    '''创建一个车库出口处的中梁
    ''' </summary>
    Public Shared Function CreateOutMidBoard(app As UIApplication, doc As Document, CadObj As GraphicsBlockDataClass, BoardPS As Collection, Indexs As Integer(), type As ElementType, level As Level, FloorTypeIndex As Integer, offset As Double, Optional bCover As Boolean = False, Optional bPick As Boolean = False, Optional ByRef cr As CheckResult = Nothing) As Element
        ' The transaction is first started only after the outline has closed, so a Return Nothing
        ' for a bad outline leaves the document untouched.
        Dim ts As New Transaction(doc, "Everything")
        Dim Path As New GraphicsPath
        Dim closeClass As New CloseClassNew
        ' bIsInt decides, at every corner, which of the two edges goes first to the
        ' GraphicsMathLib offset routines and which fallback point is kept. The loop below must
        ' keep the same order as the first corner computed here.
        Dim bIsInt As Boolean = closeClass.IsInt(BoardPS)
        Dim preWidth As Integer
        Dim nextWidth As Integer
        Dim outInfo As New BlockInfo
        Dim preBar As GraphicsBlock = Nothing
        Dim nextBar As GraphicsBlock = Nothing
        Dim interPt As New PointDouble
        Dim Index As Integer = 0
        Dim absIndex As Integer = 0
        Dim midBar As GraphicsBlock
        ' BoardPS is a 1-based Collection of UserPointNew, so the segment from Count-1 to Count is
        ' the edge entering the first corner. Tkey is a BlockInfoDic key for the CAD block behind
        ' that edge, and -1 makes the edge a bare segment with zero offset.
        With CType(BoardPS(BoardPS.Count), UserPointNew)
            Index = .Tkey
        End With
        With CType(BoardPS(BoardPS.Count), UserPointNew)
            absIndex = .index
        End With
        If Index = -1 Then
            preBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(CType(BoardPS(BoardPS.Count - 1), UserPointNew).pt, CType(BoardPS(BoardPS.Count), UserPointNew).pt)
            preWidth = 0
        Else
            'midBar or preBar
            preBar = CadObj.BlockInfoDic(Index).obj
            ' A polyline block is replaced by the straight segment between the two outline points,
            ' so only that piece is offset and not the whole polyline.
            If TypeOf preBar Is PolyLineBlock Then
                preBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(CType(BoardPS(BoardPS.Count - 1), UserPointNew).pt, CType(BoardPS(BoardPS.Count), UserPointNew).pt)
            Else
                ' Any other block is cast to ArcBlock. Its centre and radius come from the
                ' bounding rectangle DblMbr, and GetBegEndPtAngle fills the angles of the two
                ' outline points, so the rebuilt arc spans only the part between them.
                Dim originPt As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(preBar.DblMbr)
                Dim radius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(preBar.DblMbr)
                Dim BegAngle, EndAngle As Double
                BegAngle = 0
                EndAngle = 0
                GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(CType(BoardPS(BoardPS.Count - 1), UserPointNew).pt,
                                                                  CType(BoardPS(BoardPS.Count), UserPointNew).pt, CType(preBar, ArcBlock), BegAngle, EndAngle)
                preBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(originPt, radius, BegAngle, EndAngle)
            End If
            'Judge whether this line's endpoint is beam's ,not wall'point
            If IsContainfid(absIndex, Indexs) Then
                ' Only a point whose index is listed in Indexs gets an offset. CInt(type / 10)
                ' picks the width passed to GetElemWidth (type 35 gives 3.5, which rounds to 4),
                ' and half the width is stored in an Integer, so a width of 25 gives 12 because
                ' 12.5 rounds to even.
                outInfo = CadObj.BlockInfoDic(Index)
                preWidth = GetElemWidth(doc, CInt(outInfo.type / 10)) / 2
            Else
                preWidth = 0
            End If
        End If

        ' The edge leaving the first corner runs from point 1 to point 2 and takes its block key
        ' and index from point 1.
        With CType(BoardPS(1), UserPointNew)
            Index = .Tkey

        End With

        With CType(BoardPS(1), UserPointNew)
            absIndex = .index
        End With

        If Index = -1 Then
            nextBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(CType(BoardPS(1), UserPointNew).pt, CType(BoardPS(2), UserPointNew).pt)
            nextWidth = 0
        Else
            nextBar = CadObj.BlockInfoDic(Index).obj
            If TypeOf nextBar Is PolyLineBlock Then
                nextBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(CType(BoardPS(1), UserPointNew).pt, CType(BoardPS(2), UserPointNew).pt)
            Else

                Dim originPt As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(nextBar.DblMbr)
                Dim radius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(nextBar.DblMbr)
                Dim BegAngle, EndAngle As Double
                BegAngle = 0
                EndAngle = 0
                GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(CType(BoardPS(1), UserPointNew).pt,
                                                                  CType(BoardPS(2), UserPointNew).pt, CType(nextBar, ArcBlock), BegAngle, EndAngle)

                nextBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(originPt, radius, BegAngle, EndAngle)
            End If

            ' The width rule is the same as for the entering edge. When neither point is in
            ' Indexs, both widths are zero and the corner sits on the bare outline.
            If IsContainfid(absIndex, Indexs) Then
                outInfo = CadObj.BlockInfoDic(Index)
                nextWidth = GetElemWidth(doc, CInt(outInfo.type / 10)) / 2
            Else
                nextWidth = 0
            End If
        End If


        '得到预制梁、墙的交角

        midBar = Nothing
        ' The starting corner is where the two offset edges meet. When GetTowGraphyIntOutPt
        ' returns no point, GetPs supplies candidates: index 1 is kept when the entering edge goes
        ' first, and index 0 when the order is swapped.
        If Not bIsInt Then
            interPt = GraphicsMathLib.LayerObjectClass.GetTowGraphyIntOutPt(preBar, preWidth, nextBar, nextWidth, Nothing)
            If GraphicsMathLib.ComponentMath.IsPtDblNothing(interPt) Then
                Dim pt() As PointDouble = Nothing
                GraphicsMathLib.LayerObjectClass.GetPs(preBar, preWidth, nextBar, nextWidth, pt)
                interPt = pt(1)
            End If
        Else
            interPt = GraphicsMathLib.LayerObjectClass.GetTowGraphyIntOutPt(nextBar, nextWidth, preBar, preWidth, Nothing)
            If GraphicsMathLib.ComponentMath.IsPtDblNothing(interPt) Then
                Dim pt() As PointDouble = Nothing
                GraphicsMathLib.LayerObjectClass.GetPs(nextBar, nextWidth, preBar, preWidth, pt)
                interPt = pt(0)
            End If

        End If
        '确定平面，height为梁上表面高程
        Dim z As Double = 0
        ' z is the plane on which every outline curve is built: the elevation of the next level
        ' up, or this level plus a fixed 9.842519685 when there is none.
        Dim nextLevel As Level = RevitLibIxreVik.RevitFloorClass.GetNextFloorLevel(doc, level)
        If nextLevel Is Nothing Then
            z = level.Elevation + 9.842519685
        Else
            z = nextLevel.Elevation
        End If
        Dim curveArr As New CurveArray
        ' Each pass handles the corner at point i, for i from 2 to Count. Point 1 is not visited
        ' on its own because the Count pass closes the outline.
        For i As Integer = 2 To BoardPS.Count
            ' At the closing point there is no point Count+1, so the leaving edge wraps to the
            ' first segment, point 1 to point 2, keyed by point 1.
            If i = BoardPS.Count Then
                '最后一个点和第一个点重合
                With CType(BoardPS(i), UserPointNew)
                    Index = .Tkey
                End With
                With CType(BoardPS(i), UserPointNew)
                    absIndex = .index
                End With
                '存储的信息
                If Index = -1 Then
                    preBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(CType(BoardPS(BoardPS.Count - 1), UserPointNew).pt, CType(BoardPS(BoardPS.Count), UserPointNew).pt)
                    preWidth = 0
                Else
                    'midBar or preBar
                    preBar = CadObj.BlockInfoDic(Index).obj
                    If TypeOf preBar Is PolyLineBlock Then
                        preBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(CType(BoardPS(i - 1), UserPointNew).pt, CType(BoardPS(i), UserPointNew).pt)
                    Else
                        Dim originPt As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(preBar.DblMbr)
                        Dim radius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(preBar.DblMbr)
                        Dim BegAngle, EndAngle As Double
                        BegAngle = 0
                        EndAngle = 0
                        GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(CType(BoardPS(i - 1), UserPointNew).pt,
                                                                  CType(BoardPS(i), UserPointNew).pt, CType(preBar, ArcBlock), BegAngle, EndAngle)
                        preBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(originPt, radius, BegAngle, EndAngle)
                    End If
                    If IsContainfid(absIndex, Indexs) Then
                        outInfo = CadObj.BlockInfoDic(Index)
                        preWidth = GetElemWidth(doc, CInt(outInfo.type / 10)) / 2
                    Else
                        preWidth = 0
                    End If
                End If

                With CType(BoardPS(1), UserPointNew)
                    Index = .Tkey
                End With
                With CType(BoardPS(1), UserPointNew)
                    absIndex = .index
                End With
                If Index = -1 Then
                    nextBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(CType(BoardPS(1), UserPointNew).pt, CType(BoardPS(2), UserPointNew).pt)
                    nextWidth = 0
                Else
                    nextBar = CadObj.BlockInfoDic(Index).obj
                    If TypeOf nextBar Is PolyLineBlock Then
                        nextBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(CType(BoardPS(1), UserPointNew).pt, CType(BoardPS(2), UserPointNew).pt)
                    Else
                        Dim originPt As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(nextBar.DblMbr)
                        Dim radius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(nextBar.DblMbr)
                        Dim BegAngle, EndAngle As Double
                        BegAngle = 0
                        EndAngle = 0
                        GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(CType(BoardPS(1), UserPointNew).pt,
                                                                  CType(BoardPS(2), UserPointNew).pt, CType(nextBar, ArcBlock), BegAngle, EndAngle)

                        nextBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(originPt, radius, BegAngle, EndAngle)
                    End If
                    If IsContainfid(absIndex, Indexs) Then
                        outInfo = CadObj.BlockInfoDic(Index)
                        nextWidth = GetElemWidth(doc, CInt(outInfo.type / 10)) / 2
                    Else
                        nextWidth = 0
                    End If
                End If
            Else
                '中间点
                With CType(BoardPS(i), UserPointNew)
                    ' For an inner point the entering edge runs from i-1 to i and is keyed by
                    ' point i, the end of that edge.
                    Index = .Tkey
                End With
                With CType(BoardPS(i), UserPointNew)
                    absIndex = .index
                End With
                '存储的信息
                If Index = -1 Then
                    preBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(CType(BoardPS(i - 1), UserPointNew).pt, CType(BoardPS(i), UserPointNew).pt)
                    preWidth = 0
                Else
                    'midBar or preBar
                    preBar = CadObj.BlockInfoDic(Index).obj
                    If TypeOf preBar Is PolyLineBlock Then
                        preBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(CType(BoardPS(i - 1), UserPointNew).pt, CType(BoardPS(i), UserPointNew).pt)
                    Else
                        Dim originPt As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(preBar.DblMbr)
                        Dim radius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(preBar.DblMbr)
                        Dim BegAngle, EndAngle As Double
                        BegAngle = 0
                        EndAngle = 0
                        GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(CType(BoardPS(i - 1), UserPointNew).pt,
                                                                  CType(BoardPS(i), UserPointNew).pt, CType(preBar, ArcBlock), BegAngle, EndAngle)
                        preBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(originPt, radius, BegAngle, EndAngle)
                    End If
                    If IsContainfid(absIndex, Indexs) Then
                        outInfo = CadObj.BlockInfoDic(Index)
                        preWidth = GetElemWidth(doc, CInt(outInfo.type / 10)) / 2
                    Else
                        preWidth = 0
                    End If
                End If
                ' The leaving edge, i to i+1, is keyed by point i+1, the same way the entering
                ' edge is keyed by its end point.
                With CType(BoardPS(i + 1), UserPointNew)
                    Index = .Tkey
                End With
                With CType(BoardPS(i + 1), UserPointNew)
                    absIndex = .index
                End With
                If Index = -1 Then
                    nextBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(CType(BoardPS(i), UserPointNew).pt, CType(BoardPS(i + 1), UserPointNew).pt)
                    nextWidth = 0
                Else
                    'midBar or preBar
                    nextBar = CadObj.BlockInfoDic(Index).obj
                    If TypeOf nextBar Is PolyLineBlock Then
                        nextBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(CType(BoardPS(i), UserPointNew).pt, CType(BoardPS(i + 1), UserPointNew).pt)
                    Else
                        Dim originPt As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(nextBar.DblMbr)
                        Dim radius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(nextBar.DblMbr)
                        Dim ang2 As Double = GraphicsMathLib.ComponentMath.GetTowLinesAngle(
                            CType(BoardPS(i), UserPointNew).pt, CType(BoardPS(i + 1), UserPointNew).pt, originPt)
                        Dim BegAngle, EndAngle As Double
                        BegAngle = 0
                        EndAngle = 0
                        GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(CType(BoardPS(i), UserPointNew).pt,
                                                                  CType(BoardPS(i + 1), UserPointNew).pt, CType(nextBar, ArcBlock), BegAngle, EndAngle)
                        nextBar = GraphicsMathLib.LayerObjectClass.ConstructGraphy(originPt, radius, BegAngle, EndAngle)
                    End If
                    If IsContainfid(absIndex, Indexs) Then
                        outInfo = CadObj.BlockInfoDic(Index)
                        nextWidth = GetElemWidth(doc, CInt(outInfo.type / 10)) / 2
                    Else
                        nextWidth = 0
                    End If
                End If
            End If

            Dim pts() As PointDouble = Nothing
            Dim partArc As ArcShape = Nothing

            If Not bIsInt Then
                ' GetBoradPartGraphy takes interPt, first set for the opening corner before the
                ' loop, and the two offset edges. It returns straight pieces in pts and possibly
                ' an arc piece in partArc; the True/False flag follows the same bIsInt swap.
                GetBoradPartGraphy(interPt, preBar, preWidth, nextBar, nextWidth, pts, partArc, True)
            Else
                GetBoradPartGraphy(interPt, nextBar, nextWidth, preBar, preWidth, pts, partArc, False)
            End If
            ' pts holds either two points, giving one segment, or three or more, giving two
            ' segments through pts(1); only the first three are used. Pieces no longer than
            ' GeometryMath.Precision2 are skipped, so no zero-length line enters the loop.
            If Not pts Is Nothing Then
                If pts.Length > 2 Then
                    If PointDoubleToXYZ(pts(0), z).DistanceTo(PointDoubleToXYZ(pts(1), z)) > GeometryMath.Precision2 Then
                        curveArr.Append(CreateLine(PointDoubleToXYZ(pts(0), z), PointDoubleToXYZ(pts(1), z)))
                    End If
                    If PointDoubleToXYZ(pts(1), z).DistanceTo(PointDoubleToXYZ(pts(2), z)) > GeometryMath.Precision2 Then
                        curveArr.Append(CreateLine(PointDoubleToXYZ(pts(1), z), PointDoubleToXYZ(pts(2), z)))
                    End If
                Else
                    If PointDoubleToXYZ(pts(0), z).DistanceTo(PointDoubleToXYZ(pts(1), z)) > GeometryMath.Precision2 Then
                        curveArr.Append(CreateLine(PointDoubleToXYZ(pts(0), z), PointDoubleToXYZ(pts(1), z)))
                    End If
                End If
            End If
            ' An arc is added only when its origin is set and its start angle is smaller than its
            ' end angle by more than 0.01. Angles are converted from degrees to radians in the XY
            ' plane, and the radius is divided by 304.8, so 6096 becomes 20 feet.
            If Not GraphicsMathLib.ComponentMath.IsPtDblNothing(partArc.OriginPt) Then
                If partArc.StartAngle < partArc.EndAngle AndAlso Math.Abs(partArc.StartAngle - partArc.EndAngle) > 0.01 Then
                    Dim curve As Curve = Arc.Create(PointDoubleToXYZ(partArc.OriginPt, z), partArc.Radius / 304.8, partArc.StartAngle / 180 * Math.PI, partArc.EndAngle / 180 * Math.PI,
                             XYZ.BasisX, XYZ.BasisY)
                    curveArr.Append(curve)
                End If
            End If
        Next
        ' GetCloseCurveArr joins the loose pieces into closed loops and only the first loop is
        ' kept. A loop of fewer than three curves cannot bound a slab, so the call ends with
        ' Nothing before any transaction runs.
        Dim arr As CurveArrArray = GeometryMath.GetCloseCurveArr(curveArr, True)
        If arr.Size = 0 OrElse arr(0).Size < 3 Then
            Return Nothing
        Else
            curveArr = arr(0)
            ' h is the height of the clash-test solid: the storey height plus 10 when a level
            ' above exists, otherwise a fixed 32.80839895.
            Dim h As Double = 32.80839895
            If Not nextLevel Is Nothing Then
                h = nextLevel.Elevation - level.Elevation + 10
            Else
                ' With no level above, one is created at a fixed height over this level while
                ' m_bChangeLevelP is True, and the flag is reset after the commit. nextLevel is
                ' then set, so the floor below is hosted on the new level.
                ElementParameterUpdater.m_bChangeLevelP = True
                ts.Start()
                nextLevel = RevitVersionClass.NewLevel(doc, level.Elevation + 9.84251968)
                ' The new level's name is level.Name with its end number removed and GetEndNum's
                ' result plus one appended.
                Dim endNumber As Integer = OtherClass.GetEndNum(level.Name)
                Dim levelName As String = level.Name
                OtherClass.ReMoveEndNum(levelName)
                levelName &= CStr(endNumber + 1)
                nextLevel.Name = levelName
                ts.Commit()
                ElementParameterUpdater.m_bChangeLevelP = False
            End If
            Dim curveArrN As New CurveArray
            For Each lin As Curve In curveArr
                ' The outline was built at z, and shifting it by level.Elevation - z drops it onto
                ' this level, so the extrusion of height h covers the storey from the floor up.
                ' For example, a level at 0 and a next level at 10 give z = 10, a shift of -10 and
                ' h = 20.
                Dim linN As Curve = lin.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, level.Elevation - z)))
                curveArrN.Append(linN)
            Next
            Dim solidN As Solid = CreateSolidFormCurveArr(doc, curveArrN, h, New XYZ(0, 0, 1))
            If solidN IsNot Nothing Then
                ' Only elements whose class name matches the type's 构件类型 value and that lie in the
                ' level's box are tested, so other kinds of elements may overlap without effect.
                Dim str As String = RevitDBOClass.GetProperValue(type, doc, "构件类型")
                Dim idCol As ICollection(Of ElementId) = RevitLibIxreVik.GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, str, level)
                Dim eleArr As IList(Of Element) = Nothing
                RevitIntersectClass.GetElementByInteserct(doc, solidN, eleArr, idCol)
                If eleArr.Count <> 0 Then

                    For Each ele As Element In eleArr
                        ' Elements without a solid are skipped, and only the first solid of each
                        ' element is compared.
                        If GetSolidFromInstance(doc, ele) Is Nothing OrElse GetSolidFromInstance(doc, ele).Count = 0 Then

                        Else
                            Dim solid0 As Solid = GetSolidFromInstance(doc, ele)(0)
                            Dim oSolid As Solid = Nothing
                            ' A failed Boolean intersection skips that element and does not end
                            ' the call.
                            Try
                                oSolid = BooleanOperationsUtils.ExecuteBooleanOperation(solid0, solidN, BooleanOperationsType.Intersect)
                            Catch ex As Exception
                                Continue For
                            End Try
                            ' A foundation slab (FloorTypeIndex 2) is refused on any overlap with
                            ' nonzero volume.
                            If FloorTypeIndex = 2 AndAlso oSolid.Volume <> 0 Then
                                Return Nothing
                            End If
                            ' Otherwise an overlap counts only above one third of the existing
                            ' element's volume. With an existing solid of 9 cubic feet, an overlap
                            ' of 4 is a duplicate and an overlap of 2 is ignored.
                            If oSolid.Volume > solid0.Volume / 3 Then
                                ' In pick mode the clashing element is selected in its own
                                ' transaction and the user decides whether it is deleted.
                                ' Answering No cancels the whole creation.
                                If bPick Then
                                    ts.Start()
                                    RevitLibIxreVik.RevitVersionClass.SetSelectElemId(app.ActiveUIDocument, ele.Id)
                                    ts.Commit()
                                    Dim b As TaskDialogResult = TaskDialog.Show("提示：", "是否覆盖原有板？", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
                                    If b = TaskDialogResult.Yes Then
                                        Try
                                            ts.Start()
                                            ' A failed delete rolls the transaction back and ends
                                            ' the call with no new floor.
                                            doc.Delete(ele.Id)
                                        Catch ex As Exception
                                            If ts.GetStatus() = TransactionStatus.Started Then ts.RollBack()
                                            Return Nothing
                                        Finally
                                            If ts.GetStatus() = TransactionStatus.Started Then ts.Commit()
                                        End Try
                                    Else
                                        Return Nothing
                                    End If
                                Else
                                    ' Without picking, bCover deletes the clashing element with no
                                    ' prompt. Otherwise the clash is written to cr, when one is
                                    ' given, and nothing is created.
                                    If bCover Then
                                        Try
                                            ts.Start()
                                            doc.Delete(ele.Id)
                                        Catch ex As Exception
                                            If ts.GetStatus() = TransactionStatus.Started Then ts.RollBack()
                                            Return Nothing
                                        Finally
                                            If ts.GetStatus() = TransactionStatus.Started Then ts.Commit()
                                        End Try
                                    Else
                                        If cr IsNot Nothing Then
                                            cr.FailReason = "重复布置楼板"
                                            cr.ProcessingMode = "该位置已布置楼板，不在布置新楼板，请核查模型进行调整后重新布置。"
                                            cr.ElemID = ele.Id.ToString
                                        End If

                                        Return Nothing
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            ' The new element is created in its own transaction, after every deletion has been
            ' committed.
            Dim retFloor As Floor = Nothing
            Try
                ts.Start()
                ' FloorTypeIndex 1 makes an ordinary floor on the level above with its height
                ' offset set to 0, or to 9.842519685 when hosted on the current level. A nonzero
                ' offset then overrides that through SetValueString, which reads the text in the
                ' project's display units, and the floor is marked non-structural.
                If FloorTypeIndex = 1 Then
                    If Not nextLevel Is Nothing Then
                        retFloor = RevitLibIxreVik.RevitVersionClass.NewFloor(doc, curveArr, type, nextLevel, True)
                    Else
                        retFloor = RevitLibIxreVik.RevitVersionClass.NewFloor(doc, curveArr, type, level, True)
                    End If
                    If retFloor IsNot Nothing Then
                        retFloor.ChangeTypeId(type.Id)
                        Dim pModifyP As Parameter = retFloor.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM)
                        If pModifyP IsNot Nothing Then
                            If Not nextLevel Is Nothing Then
                                pModifyP.Set(0)
                            Else
                                pModifyP.Set(9.842519685)
                            End If

                            If offset <> 0 Then
                                pModifyP.SetValueString(offset.ToString)
                            End If
                        End If
                        Dim myp As Parameter
                        myp = retFloor.Parameter(BuiltInParameter.FLOOR_PARAM_IS_STRUCTURAL)
                        myp.Set(0)
                    End If
                ElseIf FloorTypeIndex = 2 Then
                    ' FloorTypeIndex 2 makes a foundation slab on the current level with a
                    ' downward normal. Any other value creates nothing, and the function returns
                    ' Nothing after an empty commit.
                    retFloor = RevitLibIxreVik.RevitVersionClass.NewFoundationSlab(doc, curveArr, type, level, True, New XYZ(0, 0, -1))
                End If
                If retFloor IsNot Nothing Then
                    ' The extensible-storage entity read from the element type is added to the new
                    ' element as a property.
                    Dim id As Entity = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(type)
                    RevitLibIxreVik.RevitDBOClass.AddProperty(retFloor, id)
                End If
            Catch ex As Exception
                ' Any creation error leaves retFloor as Nothing and passes the exception message
                ' to cr when one is given.
                If ts.GetStatus() = TransactionStatus.Started Then ts.RollBack()
                retFloor = Nothing
                If cr IsNot Nothing Then cr.FailReason = ex.Message
            Finally
                ' Creation errors roll back whatever was done. The caller gets Nothing when no
                ' floor was made.
                If ts.GetStatus() = TransactionStatus.Started Then ts.Commit()
            End Try
            Return retFloor
        End If
    End Function

End Class
