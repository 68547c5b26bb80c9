' Merges several Revit floors into one new floor. Execute loops on user picks and gathers floors
' through GetFloor. It rejects a set when the floors differ in name, top-face normal, level
' offset, thickness or surface, or when their outlines do not all overlap. Otherwise it builds a
' FloorHoleInfo per floor through GetFloorHoleInfo. Outlines and holes are unioned as 2D graphics
' blocks in millimetres, turned back into Revit curves in feet by TurnCurveArray and
' GetXYZChangeZ, and a new floor with openings replaces the originals inside one transaction. The
' floor list carries over between loop passes and is cleared each time a set is rejected or
' merged.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Structure
Imports System.Windows.Forms

Imports CXSolidClass
Imports CadLib
Imports FuncIxreVik
Imports Graphics2DLib
Imports GraphicsMathLib
Imports RevitTranCxSolid
Imports ComponentFunctionLib
Imports RevitDevHelper
Imports RevitLibIxreVik
Imports System.Drawing
Imports WelreMex.AllFunctionClass


''' <summary>
''' The caller must fill the public fields before Execute: m_uiapp supplies the picking UI, m_uidoc
''' the pre-selection, and m_activeDoc and m_app are used for geometry reads and edits.
''' </summary>
Public Class MergeFloor
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_activeDoc As Document
    Public m_uidoc As Autodesk.Revit.UI.UIDocument
    Public m_uiapp As Autodesk.Revit.UI.UIApplication = Nothing

    Public Function Execute() As Autodesk.Revit.UI.Result
        ' Pre-selected elements are kept only when their runtime type is exactly Floor, because
        ' the Is comparison excludes derived types. They seed the list that later picks are added
        ' to.
        Dim coll As List(Of Element) = RevitVersionClass.GetSelectElems(m_uidoc)
        Dim SelectFloor As List(Of Floor) = New List(Of Floor)
        For Each elm As Element In coll
            If elm.GetType Is GetType(Autodesk.Revit.DB.Floor) Then
                SelectFloor.Add(TryCast(elm, Floor))
            End If
        Next
        ' Each pass is one merge attempt. A rejected or completed merge clears SelectFloor and
        ' loops back to picking, and the loop ends only through a cancelled pick or a "No" answer.
        While True
            Dim FloorRef As IList(Of Reference) = Nothing
            Try
                ' Cancelling the pick throws, and the catch ends the command with Succeeded and no
                ' change to the model.
                FloorRef = m_uiapp.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New FloorSelectFilter, "选板")
            Catch ex As Exception
                Return Result.Succeeded
            End Try
            ' Picked floors are appended without duplicates, so a floor that was both pre-selected
            ' and picked counts once toward the minimum of two.
            GetFloor(FloorRef, SelectFloor)
            If SelectFloor.Count <= 1 Then
                MsgBox("请选择多个相交的板构件！", MsgBoxStyle.Information, "提示：")
                SelectFloor.Clear()
            Else
                ' Every floor must share one name. The first floor's type is used later for the
                ' merged floor.
                Dim FloorName As IEnumerable(Of String) = SelectFloor.Select(Function(x) x.Name).Distinct
                If FloorName.Count > 1 Then
                    MsgBox("板使用的名称不一致，不支持合并，请重新选择楼板进行合并。", MsgBoxStyle.Information, "提示")
                    SelectFloor.Clear()
                    Continue While
                End If
                '模型线倾斜方向
                Dim pAngList As List(Of XYZ) = New List(Of XYZ)

                Dim CxFaceList As List(Of CxFace) = New List(Of CxFace)
                '判断模型线倾斜方向是否是一个方向
                If DetermineAngle(SelectFloor, pAngList, CxFaceList) Then
                    MsgBox("存在曲面板，不支持合并，请重新选择楼板进行合并。", MsgBoxStyle.Information, "提示")
                    SelectFloor.Clear()
                    Continue While
                End If
                ' More than one distinct normal means the slabs slope in different directions, so
                ' a single flat merged outline could not represent them.
                If pAngList.Count > 1 Then
                    Dim mess = "板的倾斜方向不一致，不支持合并，请重新选择楼板进行合并。"
                    MsgBox(mess, MsgBoxStyle.Information, "提示")
                    SelectFloor.Clear()
                    Continue While
                End If
                ' Offsets are compared as exact doubles through Distinct, so values that differ by
                ' any amount count as inconsistent.
                Dim FloorOffsetValues As IEnumerable(Of Double) = SelectFloor.Select(Function(x) _
                                     x.get_Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble()).Distinct
                If FloorOffsetValues.Count > 1 Then
                    MsgBox("板偏移值不一致，不支持合并，请重新选择楼板进行合并。", MsgBoxStyle.Information, "提示")
                    SelectFloor.Clear()
                    Continue While
                End If
                '厚度
                Dim FloorThickness As IEnumerable(Of Double) = SelectFloor.Select(Function(x) _
                                                                                    x.get_Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble()).Distinct
                '判断板厚度是否一致
                If FloorThickness.Count > 1 Then
                    Dim mess = "板厚度不一致，不支持合并，请重新选择楼板进行合并。"
                    MsgBox(mess, MsgBoxStyle.Information, "提示")
                    SelectFloor.Clear()
                    Continue While
                End If
                Dim IsPlanar As Boolean = True
                '确定多个面是否在同一个平面上
                For i As Integer = 0 To CxFaceList.Count - 1
                    Dim surface As CxSurface = CxFaceList(i).SurFace
                    For j As Integer = i + 1 To CxFaceList.Count - 1
                        Dim surface1 As CxSurface = CxFaceList(j).SurFace
                        If Not surface.IsSame(surface1, False) Then
                            IsPlanar = False
                            Exit For
                        End If
                    Next
                Next
                If Not IsPlanar Then
                    MsgBox("板不在同一平面上，不支持合并，请重新选择楼板进行合并。", MsgBoxStyle.Information, "提示")
                    SelectFloor.Clear()
                    Continue While
                End If
                ' SetInfoList is a deferred LINQ query. Each Count, ElementAtOrDefault or For Each
                ' below runs the lambda again for every floor and builds fresh FloorHoleInfo
                ' objects.
                Dim SetInfoList As IEnumerable(Of FloorHoleInfo) = SelectFloor.Select(Function(x)
                                                                                          Dim Fbeam As GraphicsBlock = Nothing
                                                                                          Graphics2D.GetBoardGraphy(m_activeDoc, m_app, x, Fbeam)
                                                                                          Dim IFace As List(Of Face) = ComponentFunctionLib.GeometryClass.GetUFaceFromInstance1(m_activeDoc, m_app, x)
                                                                                          Dim cad As CadLib.GraphicsBlock
                                                                                          ' Only the curve loops of the first returned face
                                                                                          ' are used. GetFloorHoleInfo makes the largest loop
                                                                                          ' the outline and the remaining loops holes.
                                                                                          Dim floorinfo = GetFloorHoleInfo(IFace(0).GetEdgesAsCurveLoops)
                                                                                          floorinfo.floorGraphy = Fbeam
                                                                                          floorinfo.id = x.Id
                                                                                          If floorinfo.hole.Size > 0 Then

                                                                                              For j As Integer = 0 To floorinfo.hole.Size - 1
                                                                                                  Dim curveloop() As CadLib.GraphicsBlock = Nothing

                                                                                                  ' Each hole's Revit curves are converted one by one
                                                                                                  ' into CAD lines or arcs. The array grows by one
                                                                                                  ' slot per curve, and the finished array is joined
                                                                                                  ' into one closed graphic per hole.
                                                                                                  For i As Integer = 0 To floorinfo.hole.Item(j).Size - 1
                                                                                                      Dim curve As Autodesk.Revit.DB.Curve = floorinfo.hole.Item(j).Item(i)
                                                                                                      cad = CADIntoLibIxreVik.RevitTransCadGraphy.GetLineOrArc_Curev(curve)

                                                                                                      If curveloop Is Nothing Then
                                                                                                          ReDim Preserve curveloop(0)

                                                                                                      Else
                                                                                                          ReDim Preserve curveloop(curveloop.Length)
                                                                                                      End If
                                                                                                      curveloop(curveloop.Length - 1) = cad
                                                                                                  Next
                                                                                                  cad = LayerObjectClass.ConstructGraphy(curveloop)
                                                                                                  floorinfo.holeGraphy.Add(cad)
                                                                                              Next
                                                                                          End If
                                                                                          Return floorinfo
                                                                                      End Function)
                Dim IsOver As Boolean = True
                ' Every pair must overlap, not just a chain. With floors A, B and C where A and C
                ' do not touch, the A–C test fails and the set is rejected even though B joins
                ' them.
                For i As Integer = 0 To SetInfoList.Count - 1
                    For j As Integer = i + 1 To SetInfoList.Count - 1
                        If Not OverlayClass.IsOverGraphy(SetInfoList.ElementAtOrDefault(i).floorGraphy, SetInfoList.ElementAtOrDefault(j).floorGraphy) Then
                            IsOver = False
                            Exit For
                        End If
                    Next
                    If Not IsOver Then Exit For
                Next
                If Not IsOver Then
                    MsgBox("请选择相交或相切的楼板进行合并。", MsgBoxStyle.Information, "提示")
                    SelectFloor.Clear()
                    Continue While
                End If
                ' The merged floor takes the type of the first selected floor, which the name
                ' check has made consistent with the others.
                Dim dbFloorType = SelectFloor.Item(0).FloorType()
                Dim fAlignLayercol As Collection = New Collection
                For Each it In SetInfoList
                    fAlignLayercol.Add(it.floorGraphy)
                Next
                Dim MaxAreas As List(Of CadLib.GraphicsBlock) = New List(Of CadLib.GraphicsBlock)
                '求最大面积外轮廓
                CADIntoLibIxreVik.LaneChange.GetAllMaxArea(fAlignLayercol, MaxAreas)

                ' When the element carries no level, the closest level is used. Its elevation
                ' becomes the Z of the boundary curves.
                Dim CurLevel As Level = ComponentFunctionLib.RevitElemParamClass.GetElemLevel(m_activeDoc, SelectFloor.Item(0))
                If CurLevel Is Nothing Then
                    CurLevel = PickFaceEx.GetClosestLevel(m_activeDoc, SelectFloor.Item(0))
                End If
                Dim MaxCurveArray As CurveArray
                Try
                    ' An empty MaxAreas list or a failed curve creation throws, and the catch
                    ' turns that into a rejection message instead of ending the command.
                    MaxCurveArray = TurnCurveArray(MaxAreas.OrderByDescending(Function(x) x.CalcArea).ToList()(0), CurLevel)
                Catch ex As Exception
                    MsgBox("无法生成合并后的板轮廓，请重新选择楼板进行合并。", MsgBoxStyle.Information, "提示")
                    SelectFloor.Clear()
                    Continue While
                End Try

                ' All hole graphics from all floors are pooled and unioned like the outlines, so
                ' overlapping holes from different floors merge into one opening.
                Dim FIndexList As Collection = New Collection
                For Each it In SetInfoList
                    For Each hole In it.holeGraphy
                        FIndexList.Add(hole)
                    Next
                Next
                Dim holeMaxAreas As List(Of CadLib.GraphicsBlock) = New List(Of CadLib.GraphicsBlock)
                '求最大面积外轮廓
                CADIntoLibIxreVik.LaneChange.GetAllMaxArea(FIndexList, holeMaxAreas)

                Dim newfloor As Floor
                Using trans As Transaction = New Transaction(m_activeDoc, "CreateFloor")
                trans.Start()
                ' The boundary is flat at the level elevation. Slab shape points below restore the
                ' heights of the original floors.
                newfloor = RevitVersionClass.NewFloor(m_activeDoc, MaxCurveArray, dbFloorType, CurLevel, False)

                If newfloor IsNot Nothing AndAlso newfloor.IsValidObject Then
                    ' Regenerating first lets SlabShapeEditor work on the geometry of the newly
                    ' created floor.
                    newfloor.Document.Regenerate()
                    If newfloor.SlabShapeEditor IsNot Nothing Then
                        For i As Integer = 0 To MaxCurveArray.Size - 1
                            Dim curve As Autodesk.Revit.DB.Curve = MaxCurveArray.Item(i)
                            Dim pt As XYZ = curve.GetEndPoint(0)

                            ' Looks for an original boundary vertex within 1/304.8 ft (1 mm) in
                            ' plan of this boundary start point. When one is found, its real 3D
                            ' position is reused as the shape point.
                            Dim findose = (From it In SetInfoList
                                           Let shape = it.floor
                                           From j As Autodesk.Revit.DB.Curve In shape
                                           Let boundEndPt = j.GetEndPoint(0)
                                           Where New XYZ(boundEndPt.X, boundEndPt.Y, 0).DistanceTo(New XYZ(pt.X, pt.Y, 0)) <= 1.0 / 304.8
                                           Select boundEndPt).FirstOrDefault
                            ' A boundary point with no nearby original vertex keeps the level
                            ' height raised by the common offset. For example, an offset of 0.5 ft
                            ' at level elevation 10 ft gives a point at Z 10.5.
                            Dim pt2 As XYZ = If(findose Is Nothing, pt, findose)
                            If findose Is Nothing Then
                                Dim vertex As SlabShapeVertex = newfloor.SlabShapeEditor.DrawPoint(pt2 + New XYZ(0, 0, FloorOffsetValues.First))
                                newfloor.SlabShapeEditor.DrawPoint(vertex.Position)
                            Else
                                Dim vertex As SlabShapeVertex = newfloor.SlabShapeEditor.DrawPoint(pt2)
                                newfloor.SlabShapeEditor.DrawPoint(vertex.Position)
                            End If


                        Next
                    End If
                    '创建板洞口

                    Dim CurList As List(Of CurveArray) = New List(Of CurveArray)

                    If holeMaxAreas IsNot Nothing AndAlso holeMaxAreas.Count > 0 Then
                        '存储所有的板之间的洞口
                        Dim points As List(Of XYZ) = SetInfoList.SelectMany(Function(x)
                                                                                Dim ptList As List(Of XYZ) = New List(Of XYZ)
                                                                                For i As Integer = 0 To x.hole.Size - 1
                                                                                    For j As Integer = 0 To x.hole.Item(i).Size - 1
                                                                                        ptList.Add(x.hole.Item(i).Item(j).GetEndPoint(0))
                                                                                        ptList.Add(x.hole.Item(i).Item(j).Evaluate(0.5, True))
                                                                                    Next
                                                                                Next
                                                                                Return ptList
                                                                            End Function).ToList
                        For Each grs In holeMaxAreas
                            ' Passing the new floor's thickness as h makes each hole vertex that
                            ' matches a collected point sit at that point's Z plus half the
                            ' thickness.
                            Dim curve As CurveArray = TurnCurveArray(grs, CurLevel, newfloor.get_Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble, points)

                            CurList.Add(curve)
                        Next
                        If CurList.Count > 0 Then
                            For Each findcurve In CurList
                                ' One opening is cut through the new floor for each merged hole
                                ' loop, using curves in project coordinates.
                                FuncIxreVik.PubModule.doc.Create.NewOpening(newfloor, findcurve, True)
                            Next
                        End If
                    End If
                    ' The original floors are deleted in the same transaction, and only when the
                    ' new floor is valid, so a failed creation leaves them in place.
                    For Each elemid In SetInfoList
                        m_activeDoc.Delete(elemid.id)
                    Next
                End If
                trans.Commit()
                End Using

                ' After a successful merge the user may start another one. An invalid floor ends
                ' the loop.
                If newfloor IsNot Nothing AndAlso newfloor.IsValidObject Then
                    If MsgBoxResult.Yes = MsgBox("合并板成功是否继续？", MsgBoxStyle.YesNo, "提示") Then
                        SelectFloor.Clear()
                        Continue While
                    Else
                        Exit While
                    End If
                Else
                    Exit While
                End If

            End If
        End While
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Adds each picked Floor to m_Floor unless a floor with the same integer id is already there.
    ''' Non-floor references and a Nothing list are ignored.
    ''' </summary>
    Private Sub GetFloor(ByVal obj As IList(Of Reference), ByVal m_Floor As List(Of Floor))
        If obj IsNot Nothing Then
            For Each Element In obj
                Dim cadInstance As Autodesk.Revit.DB.Element = m_activeDoc.GetElement(Element)
                If TypeOf (cadInstance) Is Floor Then
                    Dim Addinto As Boolean = False
                    For Each flor In m_Floor
                        If flor.Id.IntegerValue = cadInstance.Id.IntegerValue Then
                            Addinto = True
                            Exit For
                        End If
                    Next
                    If Addinto = False Then
                        m_Floor.Add(TryCast(cadInstance, Floor))
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Reads the faces of each floor from the geometry helper. It returns True as soon as one face
    ''' is not a PlanarFace, which leaves both output lists only partly filled. Otherwise it records
    ''' distinct unit normals and converted faces, then returns False.
    ''' </summary>
    Private Function DetermineAngle(ByVal m_Floor As List(Of Floor), ByVal pAngList As List(Of XYZ), ByVal CxFaceList As List(Of CxFace)) As Boolean
        For Each CurFloor As Floor In m_Floor
            Dim uFaceList As List(Of Face) = ComponentFunctionLib.GeometryClass.GetUFaceFromInstance1(m_activeDoc, m_app, CurFloor)
            For Each uface As Face In uFaceList
                If TypeOf uface Is PlanarFace Then
                    Dim planeFace As PlanarFace = uface
                    Dim norm As XYZ = planeFace.ComputeNormal(New UV(0.5, 0.5))
                    norm = norm.Normalize()
                    Dim IsExist As Boolean = False
                    If pAngList.Count > 0 Then
                        For Each ang As XYZ In pAngList
                            ' Normals are unit vectors, so the 1/304.8 tolerance is a small angle.
                            ' Normals (0,0,1) and (0,0.01,0.99995) lie about 0.01 apart, which is
                            ' larger than the tolerance of about 0.00328, so they count as two
                            ' directions.
                            If ang.DistanceTo(norm) <= 1 / 304.8 Then IsExist = True
                        Next
                        If Not IsExist Then
                            pAngList.Add(norm)
                        End If
                    Else
                        pAngList.Add(norm)
                    End If
                    Dim CxFaceList1 As List(Of CxFace) = TransformCxAndRvt.RvtFaceToCxOutlines(uface)
                    ' Only the first converted outline of each face is kept. It is used for the
                    ' pairwise same-surface test in Execute.
                    CxFaceList.Add(CxFaceList1.FirstOrDefault)
                Else
                    ' Any curved face ends the check for every floor at once.
                    Return True
                End If
            Next
        Next
        Return False
    End Function


    ''' <summary>
    ''' Splits a face's curve loops into an outer boundary and holes. A Nothing input returns an
    ''' info whose floor and hole are Nothing and whose holeGraphy list is empty.
    ''' </summary>
    Public Shared Function GetFloorHoleInfo(ByVal CurveLoops As IList(Of CurveLoop)) As FloorHoleInfo
        Dim loopls As Collection = New Collection
        Dim info As FloorHoleInfo = New FloorHoleInfo
        If CurveLoops Is Nothing Then
            Return info
        End If
        Dim LineArcCollection As Collection = Nothing
        Dim CArry As New CurveArrArray
        For Each CurveLoop As CurveLoop In CurveLoops
            Dim Carr As New CurveArray
            For Each Curve As Autodesk.Revit.DB.Curve In CurveLoop
                Carr.Append(Curve.Clone)
            Next
            CArry.Append(Carr)
        Next
        ' A single loop is taken as the outline with an empty hole array, and no area comparison
        ' is done.
        If CArry.Size = 1 Then
            info.floor = CArry.Item(0)
            Dim ArrArray1 As CurveArrArray = New CurveArrArray
            info.hole = ArrArray1
            Return info
        End If

        Dim compareArae As Double = 0
        If CArry IsNot Nothing AndAlso CArry.Size > 0 Then
            Dim graphicsBlock As GraphicsBlock = Nothing
            Dim allLayerList As Dictionary(Of Integer, GraphicsBlock) = New Dictionary(Of Integer, GraphicsBlock)
            For i As Integer = 0 To CArry.Size - 1
                Dim Carr1 As CurveArray = CArry.Item(i)
                LineArcCollection = GeometryClass.TransformCurveArrayToLineArcCollection(Carr1)
                ' A loop that cannot be converted to a graphic is skipped completely, so it
                ' appears as neither the outline nor a hole.
                If LineArcCollection Is Nothing OrElse LineArcCollection.Count = 0 Then Continue For
                Graphics2D.GetGraphyByObjCol(LineArcCollection, graphicsBlock)
                If graphicsBlock Is Nothing Then Continue For
                allLayerList.Add(i, graphicsBlock)
            Next

            Dim curveArray3 As CurveArrArray = New CurveArrArray
            info.hole = curveArray3
            Dim Index As Integer = 0
            ' Loops are ranked by graphic area. With areas 100, 4 and 9, the loop of area 100
            ' becomes the floor and the loops of 9 and 4 are added as holes, in that order.
            For Each item In allLayerList.OrderByDescending(Function(x) x.Value.CalcArea)
                If Index = 0 Then
                    info.floor = CArry.Item(item.Key)
                Else
                    info.hole.Append(CArry.Item(item.Key))
                End If
                Index += 1
            Next
        End If

        Return info
    End Function

    ''' <summary>
    ''' Keeps only the ids whose element is a Floor and whose "构件类型" property value equals "现浇板".
    ''' Missing elements and other values are skipped.
    ''' </summary>
    Private Function SelectFloors(ByVal SelectElemIds As List(Of ElementId)) As List(Of ElementId)
        Dim ElemIdList As List(Of ElementId) = New List(Of ElementId)
        Dim BeamElem As Element = Nothing
        Dim BeamType As String = String.Empty
        For Each elemid As ElementId In SelectElemIds
            BeamElem = m_activeDoc.GetElement(elemid)
            If BeamElem Is Nothing OrElse Not (TypeOf BeamElem Is Floor) Then
                Continue For
            Else
                BeamType = RevitLibIxreVik.RevitDBOClass.GetProperValue(BeamElem, m_activeDoc, "构件类型")
                If BeamType Is Nothing OrElse BeamType <> "现浇板" Then
                    Continue For
                Else
                    ElemIdList.Add(elemid)
                End If
            End If
        Next
        Return ElemIdList
    End Function
    ''' <summary>
    ''' Converts a unioned CAD graphic in millimetres into Revit lines and arcs in feet. Only a
    ''' UnionBlock is read, so any other block type yields an empty CurveArray. Z starts at the
    ''' level elevation and may be replaced through GetXYZChangeZ when pts is given.
    ''' </summary>
    Public Shared Function TurnCurveArray(ByVal obj As CadLib.GraphicsBlock, ByVal Level As Level, Optional ByVal h As Double = 0, Optional ByVal pts As List(Of XYZ) = Nothing) As Autodesk.Revit.DB.CurveArray
        Dim carr As CurveArray = New CurveArray
        Dim lastor As Double = Level.Elevation
        If TypeOf obj Is CadLib.UnionBlock Then
            For Each othob As CadLib.GraphicsBlock In CType(obj, CadLib.UnionBlock).data
                If TypeOf othob Is CadLib.PolyLineBlock Then
                    Dim polyline As CadLib.PolyLineBlock = CType(othob, CadLib.PolyLineBlock)
                    Dim pst As CadLib.PointDouble, pend As CadLib.PointDouble
                    polyline.GetBegEndPoint(pst, pend)
                    ' Dividing by 304.8 converts millimetres to Revit's internal feet. For
                    ' example, X 3048 mm becomes 10 ft.
                    Dim pbeg As XYZ = New XYZ(pst.X / 304.8, pst.Y / 304.8, lastor)
                    pbeg = GetXYZChangeZ(pbeg, pts, h)
                    Dim pend1 As XYZ = New XYZ(pend.X / 304.8, pend.Y / 304.8, lastor)
                    pend1 = GetXYZChangeZ(pend1, pts, h)
                    '起点与终点重合时跳过

                    If pbeg.DistanceTo(pend1) < 0.001 Then Continue For
                    ' Only segments whose ends lie at least 0.001 ft apart reach this point. This
                    ' keeps near-zero segments out of Line.CreateBound.
                    Dim newline As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(pbeg, pend1)
                    carr.Append(newline)
                ElseIf TypeOf othob Is CadLib.ArcBlock Then
                    Dim arc As CadLib.ArcBlock = CType(othob, CadLib.ArcBlock)
                    Dim arcMbr As CadLib.MBRDoubleVar = OverlayClass.GetMbrByAreaObj(arc)
                    ' The arc's midpoint at parameter 0.5 is the third point that fixes the arc's
                    ' bulge direction for Arc.Create.
                    Dim midePoint As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetPointOnLineArc(othob, 0.5)
                    Dim startPoint As CadLib.PointDouble, endPoint As CadLib.PointDouble
                    arc.GetBegEndPoint(startPoint, endPoint)
                    Dim StartXYZ As XYZ = New XYZ(startPoint.X / 304.8, startPoint.Y / 304.8, lastor)
                    StartXYZ = GetXYZChangeZ(StartXYZ, pts, h)
                    Dim EndXYZ As XYZ = New XYZ(endPoint.X / 304.8, endPoint.Y / 304.8, lastor)
                    EndXYZ = GetXYZChangeZ(EndXYZ, pts, h)
                    ' The midpoint takes the average Z of the two ends, so the three points stay
                    ' consistent when only one end was snapped to a raised height.
                    Dim midPoint1 As XYZ = New XYZ(midePoint.X / 304.8, midePoint.Y / 304.8, (StartXYZ.Z + EndXYZ.Z) / 2)
                    Dim RevitArc As Autodesk.Revit.DB.Arc = Autodesk.Revit.DB.Arc.Create(StartXYZ, EndXYZ, midPoint1)
                    carr.Append(RevitArc)
                End If
            Next
        End If
        Return carr
    End Function
    ''' <summary>
    ''' Snaps a point to the first entry of pts that lies within 1/304.8 ft in plan, taking that
    ''' entry's X and Y and its Z plus h/2. For example, h = 0.656 ft raises the Z by 0.328. Without
    ''' a match, or with pts Nothing, the point is returned unchanged.
    ''' </summary>
    Public Shared Function GetXYZChangeZ(ByVal tempxyz As XYZ, ByVal pts As List(Of XYZ), ByVal h As Double) As XYZ
        If pts IsNot Nothing Then
            For Each pt In pts
                If New XYZ(tempxyz.X, tempxyz.Y, 0).DistanceTo(New XYZ(pt.X, pt.Y, 0)) <= 1.0 / 304.8 Then
                    tempxyz = New XYZ(pt.X, pt.Y, pt.Z + h / 2)
                    Return tempxyz
                End If
            Next
        End If

        Return tempxyz
    End Function
    ''' <summary>
    ''' Holds the per-floor data for a merge: the source element id, the outer boundary curves, the
    ''' hole loops, and the CAD graphics of the outline and holes used for the overlap tests and
    ''' unions.
    ''' </summary>
    Public Class FloorHoleInfo
        Public id As ElementId
        Public floor As CurveArray
        Public hole As CurveArrArray
        Public floorGraphy As GraphicsBlock
        Public holeGraphy As List(Of GraphicsBlock) = New List(Of GraphicsBlock)
    End Class
End Class
