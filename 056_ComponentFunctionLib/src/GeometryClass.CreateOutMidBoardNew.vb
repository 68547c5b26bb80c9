' Builds a closed slab outline from an ordered ring of block records, tests it against existing
' cast-in-place slabs on the same level, and then places a floor or foundation slab. Each entry of
' BoardPS is looked up in girderBreakNew.BlockInfoDic by its Tkey. Its block is offset by half its
' width only when its index is listed in Indexs. One Transaction object is started and committed
' several times: for a new upper level, for selecting or deleting an overlapping slab, and for the
' final creation. The outline height, level pair and thickness found early feed both the overlap
' test and the creation step.
Option Strict Off
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports System.Math
Imports Autodesk.Revit.UI
Imports System.Drawing
Imports CADLib.Element
Imports GraphicsMathLib
Imports CADLib.Implement
Imports GeometryLib
Imports Autodesk.Revit.DB.Analysis
Imports System.Windows.Forms
Imports FuncIxreVik
Imports RevitLibIxreVik
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports CXCommonLib

Partial Public Class GeometryClass


    ''' <summary>
    ''' Builds a slab from the ring of beam or wall blocks in BoardPS, checks for existing slabs it
    ''' overlaps, and returns the new element, or Nothing when no closed outline forms or placement
    ''' stops. When bPick and bCover are both False, a duplicate is written into cr when one is
    ''' supplied.
    ''' </summary>
    Public Shared Function CreateOutMidBoard_New(ByVal app As UIApplication, ByVal doc As Document, ByVal girderBreakNew As GraphicsBlockDataClass, ByVal BoardPS As Collection, ByVal Indexs() As Integer, ByVal type As ElementType, ByVal level As Level, ByVal FloorTypeIndex As Integer, ByVal offset As Double, Optional ByVal bCover As Boolean = False, Optional ByVal bPick As Boolean = False, Optional ByRef cr As CheckResult = Nothing) As Element
        Dim t As New Transaction(doc, "Everything")
        Dim cl As New CloseClassNew
        ' bInt decides which block of each pair is passed first to the geometry helpers, and which
        ' fallback point is taken. The loop below keeps the same order.
        Dim bInt As Boolean = cl.IsInt(BoardPS)
        Dim HalfB0, HalfB1 As Integer

        Dim rec As New GraphyRec
        Dim obj0 As GraphicsBlock = Nothing
        Dim obj1 As GraphicsBlock = Nothing

        ' Collection is 1-based, so Item(Count) is the last entry. The first corner point comes
        ' from the last and first blocks, which closes the ring.
        Dim up As UserPointNew = BoardPS.Item(BoardPS.Count)
        Dim binfo As BlockInfo = girderBreakNew.BlockInfoDic(up.Tkey)
        obj0 = binfo.obj
        Dim index As Integer = 0
        index = up.index


        ' A block contributes half its width only when its index is in Indexs; otherwise it is
        ' used at zero offset. HalfB0 is an Integer, so a width of 250 gives 125, and fractional
        ' halves are rounded.
        If IsContainfid(index, Indexs) Then
            HalfB0 = binfo.width / 2
        Else
            HalfB0 = 0
        End If

        up = BoardPS.Item(1)
        binfo = girderBreakNew.BlockInfoDic(up.Tkey)
        obj1 = binfo.obj
        index = up.index

        If IsContainfid(index, Indexs) Then
            HalfB1 = binfo.width / 2
        Else
            HalfB1 = 0
        End If
        Dim pt As New PointDouble
        Dim curvdir As Integer = 0
        Dim then4Curve As GraphicsBlock = Nothing

        If bInt = False Then
            pt = LayerObjectClass.GetTowGraphyIntOutPt(obj0, HalfB0, obj1, HalfB1, New PointDouble)
            ' When the two offset blocks give no intersection point, GetPs supplies candidate
            ' points instead. Element 1 is taken in this argument order, and element 0 in the
            ' swapped order below.
            If ComponentMath.IsPtDblNothing(pt) Then
                Dim pts As PointDouble()
                pts = Nothing
                LayerObjectClass.GetPs(obj0, HalfB0, obj1, HalfB1, pts)
                pt = pts(1)
            End If
        Else
            pt = LayerObjectClass.GetTowGraphyIntOutPt(obj1, HalfB1, obj0, HalfB0, New PointDouble)
            If ComponentMath.IsPtDblNothing(pt) Then
                Dim pts As PointDouble()
                pts = Nothing
                LayerObjectClass.GetPs(obj1, HalfB1, obj0, HalfB0, pts)
                pt = pts(0)
            End If
        End If
        Dim bh As Double = 0
        ' bh is the height at which every outline curve is drawn. It is the elevation of the next
        ' level up, or a fixed distance above this level when there is none.
        Dim levelUpper As Level = RevitLibIxreVik.RevitFloorClass.GetNextFloorLevel(doc, level)
        If levelUpper Is Nothing Then
            bh = level.Elevation + 9.842519685
        Else
            bh = levelUpper.Elevation
        End If


        Dim cla As New CurveArray
        Dim hss As Integer = BoardPS.Count
        ' Walks consecutive pairs from the second entry onward. When i reaches Count, the pair
        ' wraps to the last and first entries, so with four entries the pairs are 2-3, 3-4 and
        ' 4-1.
        For i As Integer = 2 To hss
            If i = BoardPS.Count Then
                index = CType(BoardPS.Item(i), UserPointNew).index
                up = BoardPS.Item(i)
                binfo = girderBreakNew.BlockInfoDic(up.Tkey)
                obj0 = binfo.obj
                If IsContainfid(index, Indexs) Then
                    HalfB0 = binfo.width / 2
                Else
                    HalfB0 = 0
                End If

                index = CType(BoardPS.Item(1), UserPointNew).index
                up = BoardPS.Item(1)
                binfo = girderBreakNew.BlockInfoDic(up.Tkey)
                obj1 = binfo.obj
                If IsContainfid(index, Indexs) Then
                    HalfB1 = binfo.width / 2
                Else
                    HalfB1 = 0
                End If
            Else
                index = CType(BoardPS.Item(i), UserPointNew).index
                up = BoardPS.Item(i)
                binfo = girderBreakNew.BlockInfoDic(up.Tkey)
                obj0 = binfo.obj
                If IsContainfid(index, Indexs) Then
                    HalfB0 = binfo.width / 2
                Else
                    HalfB0 = 0
                End If

                index = CType(BoardPS.Item(i + 1), UserPointNew).index
                up = BoardPS.Item(i + 1)
                binfo = girderBreakNew.BlockInfoDic(up.Tkey)
                obj1 = binfo.obj
                If IsContainfid(index, Indexs) Then
                    HalfB1 = binfo.width / 2
                Else
                    HalfB1 = 0
                End If
            End If
            Dim tempPs As PointDouble()
            tempPs = Nothing
            Dim arcShp As New ArcShape
            ' pt is passed with every pair. The final flag records which argument order was used,
            ' matching bInt.
            If bInt = False Then
                GetBoradPartGraphy(pt, obj0, HalfB0, obj1, HalfB1, tempPs, arcShp, True)
            Else
                GetBoradPartGraphy(pt, obj1, HalfB1, obj0, HalfB0, tempPs, arcShp, False)
            End If
            ' Pieces shorter than GeometryMath.Precision2 are skipped, so no zero-length line
            ' enters the outline. Three points give two joined lines; otherwise one line is made
            ' from the first two points.
            If tempPs IsNot Nothing Then
                If tempPs.Length > 2 Then
                    If PointDoubleToXYZ(tempPs(0), bh).DistanceTo(PointDoubleToXYZ(tempPs(1), bh)) > GeometryMath.Precision2 Then

                        cla.Append(CreateLine(PointDoubleToXYZ(tempPs(0), bh), PointDoubleToXYZ(tempPs(1), bh)))
                    End If
                    If PointDoubleToXYZ(tempPs(1), bh).DistanceTo(PointDoubleToXYZ(tempPs(2), bh)) > GeometryMath.Precision2 Then

                        cla.Append(CreateLine(PointDoubleToXYZ(tempPs(1), bh), PointDoubleToXYZ(tempPs(2), bh)))
                    End If
                Else

                    If PointDoubleToXYZ(tempPs(0), bh).DistanceTo(PointDoubleToXYZ(tempPs(1), bh)) > GeometryMath.Precision2 Then

                        cla.Append(CreateLine(PointDoubleToXYZ(tempPs(0), bh), PointDoubleToXYZ(tempPs(1), bh)))
                    End If
                End If
            End If
            ' An arc is added only when the helper filled its origin and the angles rise by more
            ' than 0.01 degrees. For example, 0 to 90 becomes 0 to π/2 radians, while a reversed
            ' pair such as 90 to 0 is dropped.
            If ComponentMath.IsPtDblNothing(arcShp.OriginPt) = False Then
                If arcShp.StartAngle < arcShp.EndAngle Then
                    If Abs(arcShp.StartAngle - arcShp.EndAngle) > 0.01 Then
                        ' The radius is divided by 304.8 and the angles are converted from degrees
                        ' to radians. The arc lies in the XY plane at height bh.
                        Dim newArc As Arc = Arc.Create(PointDoubleToXYZ(arcShp.OriginPt, bh), arcShp.Radius / 304.8, arcShp.StartAngle / 180 * Math.PI, arcShp.EndAngle / 180 * Math.PI, XYZ.BasisX, XYZ.BasisY)

                        cla.Append(newArc)
                    End If
                End If
            End If
        Next
        ' The loose curves are joined into loops. Only the first loop is used, and fewer than
        ' three curves in it means no slab is made.
        Dim ClArr As CurveArrArray = GeometryMath.GetCloseCurveArr(cla, True)
        If ClArr.Size = 0 Then Return Nothing
        If ClArr(0).Size < 3 Then Return Nothing

        cla = ClArr(0)

        ''步骤2 生成实体并且删除相交实体
        Dim thickness As Double
        ' Default thickness for the overlap test. With an upper level it becomes the level gap
        ' plus 10; for example, levels at 0 and 12 give 22.
        thickness = 32.80839895
        If levelUpper Is Nothing = False Then
            thickness = levelUpper.Elevation - level.Elevation + 10
        Else
            ' With no upper level, a new one is created above this level inside its own
            ' transaction. m_bChangeLevelP is raised only for that span.
            ElementParameterUpdater.m_bChangeLevelP = True
            t.Start()
            levelUpper = RevitVersionClass.NewLevel(doc, level.Elevation + 9.84251968)

            Dim num As Integer = OtherClass.GetEndNum(level.Name)
            Dim strr As String = level.Name
            OtherClass.ReMoveEndNum(strr)
            ' + binds tighter than &, so num + 1 is added before joining: a num of 3 appends 4,
            ' not 31.
            strr = strr & num + 1
            levelUpper.Name = strr

            t.Commit()
            ElementParameterUpdater.m_bChangeLevelP = False
        End If

        '移动线到基础顶
        Dim Thickss As New CurveArray
        For Each cui As Curve In cla
            ' The outline sits at bh. This copy is shifted by level.Elevation - bh down to the
            ' level's elevation, so the test solid starts at the level and rises by thickness. The
            ' slab itself is still made from cla.
            Dim cuk As Curve = cui.CreateTransformed(Autodesk.Revit.DB.Transform.CreateTranslation(New XYZ(0, 0, level.Elevation - bh)))
            Thickss.Append(cuk)
        Next

        Dim BoardSolid As Solid = CreateSolidFormCurveArr(doc, Thickss, thickness, New XYZ(0, 0, 1))

        If BoardSolid Is Nothing = False Then
            ' Only elements found under the class name 现浇板 on this level are candidates for the
            ' overlap test.
            Dim ids As ICollection(Of ElementId) = GetRevitElementClass.GetElementIdByClassName(doc, "现浇板", level)
            Dim Els As IList(Of Element) = Nothing
            RevitIntersectClass.GetElementByInteserct(doc, BoardSolid, Els, ids)
            If Els.Count <> 0 Then
                For Each foun As Element In Els
                    ' Elements without a solid are skipped. A failed Boolean intersection skips
                    ' that element rather than stopping the run.
                    If GetSolidFromInstance(doc, foun) Is Nothing Then Continue For
                    If GetSolidFromInstance(doc, foun).Count = 0 Then Continue For
                    Dim foSolid As Solid = GetSolidFromInstance(doc, foun)(0)
                    Dim tempSolid As Solid = Nothing
                    Try
                        tempSolid = BooleanOperationsUtils.ExecuteBooleanOperation(foSolid, BoardSolid, BooleanOperationsType.Intersect)
                    Catch ex As Exception
                        Continue For
                    End Try
                    ' For a foundation slab (FloorTypeIndex 2), any overlap at all ends the call
                    ' with Nothing and no change to the model.
                    If FloorTypeIndex = 2 Then
                        If tempSolid.Volume <> 0 Then
                            Return Nothing
                        End If

                    End If
                    ' Otherwise, an overlap counts as a duplicate only above one third of the
                    ' existing slab's volume. With an existing volume of 30, an overlap of 12 is a
                    ' duplicate, but 8 is ignored and the new slab is still placed.
                    If tempSolid.Volume > foSolid.Volume / 3 Then
                        If bPick Then

                            ' The existing slab is selected in the active UI document before the
                            ' Yes/No prompt asks whether to cover it, so the user sees which one
                            ' would be replaced. Answering No ends the call with Nothing.
                            t.Start()
                            RevitVersionClass.SetSelectElemId(app.ActiveUIDocument, foun.Id)
                            t.Commit()

                            If MsgBox("该位置已布置楼板，是否覆盖已布置楼板？", MsgBoxStyle.YesNo, "提示") = vbYes Then
                                Try
                                    t.Start()
                                    ' A failed delete rolls the transaction back and ends the call
                                    ' with no new slab.
                                    doc.Delete(foun.Id)
                                Catch ex As Exception
                                    If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
                                    Return Nothing
                                Finally
                                    ' Finally commits the deletion when nothing failed. After a
                                    ' rollback the status is no longer Started, so it does
                                    ' nothing. The loop then moves on to the next overlapping
                                    ' element.
                                    If t.GetStatus() = TransactionStatus.Started Then t.Commit()
                                End Try
                            Else
                                Return Nothing
                            End If
                        Else

                            ' Without picking, bCover deletes the overlapping slab with no prompt.
                            ' With neither flag set, the call stops and records the duplicate in
                            ' cr when one was passed in.
                            If bCover Then
                                Try
                                    t.Start()
                                    doc.Delete(foun.Id)
                                Catch ex As Exception
                                    If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
                                    Return Nothing
                                Finally
                                    If t.GetStatus() = TransactionStatus.Started Then t.Commit()
                                End Try

                            Else
                                If cr IsNot Nothing Then
                                    cr.FailReason = "重复布置楼板"
                                    cr.ProcessingMode = "该位置已布置楼板，不在布置新楼板，请核查模型进行调整后重新布置。"
                                    cr.ElemID = foun.Id.ToString
                                End If
                                Return Nothing
                            End If
                        End If
                    End If
                Next
            End If
        End If


        ''生成楼板
        Dim oFloor As Floor = Nothing

        Try

            t.Start()
            ' FloorTypeIndex 1 makes an ordinary floor from the outline at height bh, on the upper
            ' level.
            If FloorTypeIndex = 1 Then

                If levelUpper Is Nothing = False Then

                    oFloor = RevitVersionClass.NewFloor(doc, cla, type, levelUpper, True)
                Else

                    oFloor = RevitVersionClass.NewFloor(doc, cla, type, level, True)
                End If

                If oFloor Is Nothing = False Then
                    ' After creation the type is set again and the height-above-level parameter is
                    ' reset. A nonzero offset is then applied through SetValueString, which reads
                    ' the number in the document's display units rather than internal units.
                    oFloor.ChangeTypeId(type.Id)
                    Dim tempPara As Parameter = oFloor.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM)
                    If tempPara Is Nothing = False Then
                        If levelUpper Is Nothing = False Then
                            tempPara.Set(0)
                        Else

                            tempPara.Set(9.842519685)
                        End If
                        If offset <> 0 Then
                            tempPara.SetValueString(offset.ToString)
                        End If
                    End If

                    oFloor.Parameter(BuiltInParameter.WALL_KEY_REF_PARAM).Set(0)
                End If
            ElseIf FloorTypeIndex = 2 Then
                ' FloorTypeIndex 2 makes a foundation slab on the given level, passing a downward
                ' direction.
                oFloor = RevitVersionClass.NewFoundationSlab(doc, cla, type, level, True, New XYZ(0, 0, -1))
            End If

            If oFloor Is Nothing = False Then
                ' The entity obtained from the type is added to the new element, whichever kind
                ' was made.
                Dim pEntity As Entity = RevitDBOClass.GetPropertyEntity(type)
                RevitDBOClass.AddProperty(oFloor, pEntity)
            End If

        Catch ex As Exception
            ' Any failure during creation rolls back and clears the result. The exception text
            ' goes into cr.FailReason when cr was supplied.
            If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
            oFloor = Nothing
            If cr IsNot Nothing Then cr.FailReason = ex.Message
        Finally
            ' An exception rolls the transaction back, so the result is Nothing if creation
            ' failed. It is also Nothing when FloorTypeIndex is neither 1 nor 2.
            If t.GetStatus() = TransactionStatus.Started Then t.Commit()

        End Try

        ' Callers get the placed element, or Nothing from any of the exits above.
        Return oFloor


    End Function

End Class
