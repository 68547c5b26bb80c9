' Works out, for one board element, how much of its volume is taken by each kind of crossing
' component, so the board's own volume can be reduced by those amounts. The method gathers
' plan-view footprints from many inputs into one collection, each paired with an element id and a
' top and bottom height: solid-based elements, poles, HJD items, walls, girders, ready-made JSJ
' and DG items, and LJY elements. Every footprint is dropped if one of the board's holes fully
' contains it. The gathered pieces then go through GetOverObjWithoutRepeatNew, and each returned
' piece adds plan area times its capped vertical overlap to the volume for its class name. A last
' pass subtracts "刺木" pieces that lie inside "接瞬间" pieces from JSJVol.
Imports System.Windows.Forms
Imports System.Collections.ObjectModel
Imports Microsoft.VisualBasic.FileIO
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports CADFactory
Imports ElevationLib
Imports RevitGeometryLib
Imports GraphicsMathLib
Imports CptLib
Imports CadLib
Imports ComponentLib
Imports ComponentProper
Imports Autodesk.Revit.DB.Architecture
Partial Public Class BoardClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Reads the board from the class members curEle, CurGraphy, Ply, m_doc, m_app and colGirder,
    ''' and returns results only through the ByRef arguments. GirderAndTWallObjParam is created when
    ''' it is Nothing and is otherwise appended to. col3DCheckId is never created here, so it must
    ''' already exist whenever any piece reaches the summing loop. Heights are compared in
    ''' millimetres, and every volume is a plan area multiplied by a thickness.
    ''' </summary>
    Public Sub CalcGirderAndTWallVol(ByVal colCrossYZL As Collection, ByVal colCrossPole As Collection, ByVal colCrossHjD As Collection, ByVal colCrossGirder As Collection, ByVal colCrossTWall As Collection, ByVal colCrossLJY As Collection, ByVal colJSJParam As Collection, ByVal colDGParam As Collection, ByVal isDedGirder As Boolean, ByVal objPoleParam As Collection, ByVal xs As Double, ByVal colEndCrossGirder As Collection, ByVal condition As Double, ByRef yzlVol As Double, ByRef poleVol As Double, ByRef hjdVol As Double, ByRef GirderVol As Double, _
        ByRef TWallVol As Double, ByRef LJYVol As Double, ByRef JSJVol As Double, ByRef DGVol As Double, ByRef GirderAndTWallObjParam As Collection, ByRef col3DCheckId As Collection, ByRef yzqVol As Double, ByVal colCrossYZQ As Collection, ByRef yzbVol As Double, ByVal colCrossYZB As Collection, ByRef yzneqVol As Double, ByRef yzzVol As Double, ByVal colCrossYZZ As Collection)

        ' Only these eight outputs are set to zero; yzqVol, yzbVol, yzneqVol and yzzVol are only
        ' ever added to below, so they start from whatever the caller passes in.
        yzlVol = 0
        poleVol = 0
        hjdVol = 0
        GirderVol = 0
        TWallVol = 0
        LJYVol = 0
        JSJVol = 0
        DGVol = 0
        ' When every input collection is Nothing or empty, nothing past this point runs and the
        ' eight zeroed outputs are returned as they are.
        If (Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count <> 0) OrElse (Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0) OrElse (Not colCrossLJY Is Nothing AndAlso colCrossLJY.Count <> 0) OrElse (Not colJSJParam Is Nothing AndAlso colJSJParam.Count <> 0) OrElse (Not colDGParam Is Nothing AndAlso colDGParam.Count <> 0) OrElse (Not colCrossYZL Is Nothing AndAlso colCrossYZL.Count <> 0) OrElse (Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0) OrElse (Not colCrossHjD Is Nothing AndAlso colCrossHjD.Count <> 0) OrElse (Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count <> 0) OrElse (Not colCrossYZB Is Nothing AndAlso colCrossYZB.Count <> 0) OrElse (Not colCrossYZZ Is Nothing AndAlso colCrossYZZ.Count <> 0) Then
            ' A caller-supplied collection keeps its existing items, and the pieces found here are
            ' appended after them.
            If GirderAndTWallObjParam Is Nothing Then
                GirderAndTWallObjParam = New Collection
            End If
            ' Each of these name sets uses the name as both item and key, so a name added twice
            ' would raise a duplicate-key error. The sets are used only as arguments to
            ' GetOverObjWithoutRepeatNew further down.
            Dim col_DDDTgideType As New Collection
            col_DDDTgideType.Add("排水层", "排水层", Nothing, Nothing)
            col_DDDTgideType.Add("一次浇筑到拱顶线", "一次浇筑到拱顶线", Nothing, Nothing)
            col_DDDTgideType.Add("护拱", "护拱", Nothing, Nothing)
            col_DDDTgideType.Add("枕后注浆", "枕后注浆", Nothing, Nothing)
            col_DDDTgideType.Add("填土", "填土", Nothing, Nothing)
            col_DDDTgideType.Add("枕后注浆（内侧）", "枕后注浆（内侧）", Nothing, Nothing)
            col_DDDTgideType.Add("刺木", "刺木", Nothing, Nothing)

            ' Holds the class names that the summing loop charges to poleVol.
            Dim col_girderType3 As New Collection
            col_girderType3.Add("钢轨", "钢轨", Nothing, Nothing)
            col_girderType3.Add("钢轨护墩", "钢轨护墩", Nothing, Nothing)
            col_girderType3.Add("混凝土枕", "混凝土枕", Nothing, Nothing)
            col_girderType3.Add("木枕", "木枕", Nothing, Nothing)

            ' Holds the single name that the summing loop charges to hjdVol.
            Dim col_girderType2 As New Collection
            col_girderType2.Add("回填土", "回填土", Nothing, Nothing)

            ' Holds the two wall names that the summing loop charges to TWallVol.
            Dim col_girderType4 As New Collection
            col_girderType4.Add("墙", "墙", Nothing, Nothing)
            col_girderType4.Add("副壁墙", "副壁墙", Nothing, Nothing)

            ' Holds names that the summing loop mostly charges to GirderVol; "电缆" and "信号机" are
            ' among them.
            Dim col_DedTWall As New Collection
            col_DedTWall.Add("信号机", "信号机", Nothing, Nothing)
            col_DedTWall.Add("UNREADABLE_1", "UNREADABLE_1", Nothing, Nothing)
            col_DedTWall.Add("UNREADABLE_2", "UNREADABLE_2", Nothing, Nothing)
            col_DedTWall.Add("电缆", "电缆", Nothing, Nothing)
            col_DedTWall.Add("UNREADABLE_3", "UNREADABLE_3", Nothing, Nothing)
            ' The box is taken in the board's owner view. Revit returns Z in feet, and multiplying
            ' by 304.8 gives millimetres, so Max.Z = 1.0 gives upHeight = 304.8. Every vertical
            ' test below compares against this range.
            Dim eleBox As BoundingBoxXYZ = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId))
            Dim upHeight As Double = eleBox.Max.Z * 304.8
            Dim downHeight As Double = eleBox.Min.Z * 304.8
            ' Packs the board's own footprint, id and height range, and passes it as the first
            ' argument of GetOverObjWithoutRepeatNew.
            Dim radarObj As New CptLib.OverObjClass
            radarObj.obj = CurGraphy
            radarObj.id = curEle.Id.IntegerValue
            radarObj.upHeight = upHeight
            radarObj.downHeight = downHeight
            ' Gets the board's hole outlines. A candidate footprint that any of these holes fully
            ' contains is skipped by every category below.
            Dim hyArr() As CadLib.GraphicsBlock = GetBoardHoleObjs(m_doc, m_app, curEle)
            ' One flag serves every hole check. Each branch that finds it True resets it right
            ' away, so the result of one piece never carries over to the next.
            Dim isContainHoly As Boolean = False
            ' Receives every candidate piece, including LJY pieces and objPoleParam items that
            ' never go into GirderAndTWallObjParam.
            Dim BJTGraphyParam As New Collection
            Dim i As Integer = 0
            ' Walls kept in the wall step are stored under the same running index i in both the
            ' dictionary and the quadtree. The girder step uses them to find nearby walls by
            ' bounding rectangle instead of testing every wall.
            Dim QuadTree As New QuadTreeClass
            Dim dicWallLine As New Dictionary(Of Integer, WallLineAndArea)
            ' Solid-based elements: a piece is kept when the solid's height range meets the
            ' board's and no hole contains the solid's lowest face. Only the height range is
            ' checked here, with no plan overlap test against the board.
            If Not colCrossYZZ Is Nothing AndAlso colCrossYZZ.Count > 0 Then
                For Each yzeleZZ As Element In colCrossYZZ
                    Dim yzSoldZZ As Solid = GetYZZSolid(yzeleZZ)
                    If Not yzSoldZZ Is Nothing Then
                        Dim boxYZZ As BoundingBoxXYZ = yzSoldZZ.GetBoundingBox
                        ' The box Z values are local, so the transform origin's Z is added before
                        ' converting to millimetres. Storing the result in an Integer rounds it,
                        ' so 1.0 ft becomes 305, not 304.8.
                        Dim upZZ As Integer = (boxYZZ.Max.Z + boxYZZ.Transform.Origin.Z) * 304.8
                        Dim downZZ As Integer = (boxYZZ.Min.Z + boxYZZ.Transform.Origin.Z) * 304.8
                        ' Passes a literal 0 as the fifth argument, so only the True/False result
                        ' of the overlap test is used here.
                        If BaseGraphy.IsCross(upHeight, downHeight, upZZ, downZZ, 0) Then
                            ' The lowest bottom face of the solid is stored whole as the
                            ' footprint, without being clipped to the board.
                            Dim lowFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzSoldZZ)
                            If Not lowFace Is Nothing Then
                                Dim jsjOverParam As New OverObjClass
                                If Not hyArr Is Nothing AndAlso hyArr.Length > 0 Then
                                    For Each holeObj As CadLib.GraphicsBlock In hyArr
                                        If LayerObjectClass.IsFullContain(holeObj, lowFace) Then
                                            isContainHoly = True
                                        End If
                                    Next
                                End If
                                If isContainHoly Then
                                    isContainHoly = False
                                Else
                                    jsjOverParam.obj = lowFace
                                    jsjOverParam.upHeight = upZZ
                                    jsjOverParam.downHeight = downZZ
                                    jsjOverParam.id = yzeleZZ.Id.IntegerValue
                                    ' Only the solid-based categories (this loop and the four
                                    ' after it) set priority to 1; the pieces from the other
                                    ' categories leave it unset.
                                    jsjOverParam.priority = 1
                                    GirderAndTWallObjParam.Add(jsjOverParam)
                                    BJTGraphyParam.Add(jsjOverParam)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' Follows the same steps as the loop above, but for the elements whose solid comes
            ' from GetYZLSolid.
            If Not colCrossYZL Is Nothing AndAlso colCrossYZL.Count > 0 Then
                For Each yzele As Element In colCrossYZL
                    Dim yzSold As Solid = GetYZLSolid(yzele)
                    If Not yzSold Is Nothing Then
                        Dim box As BoundingBoxXYZ = yzSold.GetBoundingBox
                        Dim up As Integer = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                        Dim down As Integer = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                        If BaseGraphy.IsCross(upHeight, downHeight, up, down, 0) Then
                            Dim lowFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzSold)
                            If Not lowFace Is Nothing Then
                                If Not hyArr Is Nothing AndAlso hyArr.Length > 0 Then
                                    For Each holeObj As CadLib.GraphicsBlock In hyArr
                                        If LayerObjectClass.IsFullContain(holeObj, lowFace) Then
                                            isContainHoly = True
                                        End If
                                    Next
                                End If
                                If isContainHoly Then
                                    isContainHoly = False
                                Else
                                    Dim jsjOverParam As New OverObjClass
                                    jsjOverParam.obj = lowFace
                                    jsjOverParam.upHeight = up
                                    jsjOverParam.downHeight = down
                                    jsjOverParam.id = yzele.Id.IntegerValue
                                    jsjOverParam.priority = 1
                                    GirderAndTWallObjParam.Add(jsjOverParam)
                                    BJTGraphyParam.Add(jsjOverParam)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' Follows the same steps, for solids from GetYZBSolid.
            If Not colCrossYZB Is Nothing AndAlso colCrossYZB.Count > 0 Then
                For Each yzele As Element In colCrossYZB
                    Dim yzSold As Solid = GetYZBSolid(yzele)
                    If Not yzSold Is Nothing Then
                        Dim box As BoundingBoxXYZ = yzSold.GetBoundingBox
                        Dim up As Integer = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                        Dim down As Integer = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                        If BaseGraphy.IsCross(upHeight, downHeight, up, down, 0) Then
                            Dim lowFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzSold)
                            If Not lowFace Is Nothing Then
                                If Not hyArr Is Nothing AndAlso hyArr.Length > 0 Then
                                    For Each holeObj As CadLib.GraphicsBlock In hyArr
                                        If LayerObjectClass.IsFullContain(holeObj, lowFace) Then
                                            isContainHoly = True
                                        End If
                                    Next
                                End If
                                If isContainHoly Then
                                    isContainHoly = False
                                Else
                                    Dim jsjOverParam As New CptLib.OverObjClass
                                    jsjOverParam.obj = lowFace
                                    jsjOverParam.upHeight = up
                                    jsjOverParam.downHeight = down
                                    jsjOverParam.id = yzele.Id.IntegerValue
                                    jsjOverParam.priority = 1
                                    GirderAndTWallObjParam.Add(jsjOverParam)
                                    BJTGraphyParam.Add(jsjOverParam)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' First of two passes over colCrossYZQ; this one uses GetYZQSolid.
            If Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count > 0 Then
                For Each yzele As Element In colCrossYZQ
                    Dim yzSold As Solid = GetYZQSolid(yzele)
                    If Not yzSold Is Nothing Then
                        Dim box As BoundingBoxXYZ = yzSold.GetBoundingBox
                        Dim up As Integer = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                        Dim down As Integer = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                        If BaseGraphy.IsCross(upHeight, downHeight, up, down, 0) Then
                            Dim lowFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzSold)
                            If Not lowFace Is Nothing Then
                                If Not hyArr Is Nothing AndAlso hyArr.Length > 0 Then
                                    For Each holeObj As CadLib.GraphicsBlock In hyArr
                                        If LayerObjectClass.IsFullContain(holeObj, lowFace) Then
                                            isContainHoly = True
                                        End If
                                    Next
                                End If
                                If isContainHoly Then
                                    isContainHoly = False
                                Else
                                    Dim jsjOverParam As New CptLib.OverObjClass
                                    jsjOverParam.obj = lowFace
                                    jsjOverParam.upHeight = up
                                    jsjOverParam.downHeight = down
                                    jsjOverParam.id = yzele.Id.IntegerValue
                                    jsjOverParam.priority = 1
                                    GirderAndTWallObjParam.Add(jsjOverParam)
                                    BJTGraphyParam.Add(jsjOverParam)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' Second pass over the same elements, this time with GetYZQBWSolid, so one element can
            ' add two footprints under the same id.
            If Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count > 0 Then
                For Each yzele As Element In colCrossYZQ
                    Dim yzSold As Solid = GetYZQBWSolid(yzele)
                    If Not yzSold Is Nothing Then
                        Dim box As BoundingBoxXYZ = yzSold.GetBoundingBox
                        Dim up As Integer = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                        Dim down As Integer = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                        If BaseGraphy.IsCross(upHeight, downHeight, up, down, 0) Then
                            Dim lowFace As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzSold)
                            If Not lowFace Is Nothing Then
                                If Not hyArr Is Nothing AndAlso hyArr.Length > 0 Then
                                    For Each holeObj As CadLib.GraphicsBlock In hyArr
                                        If LayerObjectClass.IsFullContain(holeObj, lowFace) Then
                                            isContainHoly = True
                                        End If
                                    Next
                                End If
                                If isContainHoly Then
                                    isContainHoly = False
                                Else
                                    Dim jsjOverParam As New CptLib.OverObjClass
                                    jsjOverParam.obj = lowFace
                                    jsjOverParam.upHeight = up
                                    jsjOverParam.downHeight = down
                                    jsjOverParam.id = yzele.Id.IntegerValue
                                    jsjOverParam.priority = 1
                                    GirderAndTWallObjParam.Add(jsjOverParam)
                                    BJTGraphyParam.Add(jsjOverParam)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' Poles: a pole is kept when its height range meets the board's, its footprint
            ' overlaps the board in plan, and its area is larger than condition.
            If Not colCrossPole Is Nothing AndAlso colCrossPole.Count Then
                For Each pole As Element In colCrossPole
                    Dim up As Integer = 0
                    Dim down As Integer = 0
                    ' The pole's absolute top and bottom are returned through up and down, which
                    ' are Integers here, so the millimetre values are whole numbers.
                    MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, up, down)
                    If BaseGraphy.IsCross(upHeight, downHeight, up, down, 0) Then
                        Dim gen As CadLib.GraphicsBlock = Nothing
                        ' Uses the component's stored area graphic first, and falls back to its
                        ' upper outline only when that gives Nothing.
                        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, gen)
                        If gen Is Nothing Then
                            gen = BaseGraphy.GetUpGraphy(m_doc, m_app, pole)
                        End If
                        If Not gen Is Nothing Then
                            ' condition is an area threshold: with condition = 100, a footprint of
                            ' area 80 is ignored even when it overlaps the board.
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(CurGraphy, gen) AndAlso gen.CalcArea() > condition Then
                                If Not hyArr Is Nothing AndAlso hyArr.Length > 0 Then
                                    For Each holeObj As CadLib.GraphicsBlock In hyArr
                                        If LayerObjectClass.IsFullContain(holeObj, gen) Then
                                            isContainHoly = True
                                        End If
                                    Next
                                End If
                                If isContainHoly Then
                                    isContainHoly = False
                                Else
                                    ' Unlike walls and girders, the whole pole footprint is stored
                                    ' rather than only the part over the board.
                                    Dim gir As New OverObjClass
                                    gir.obj = gen
                                    gir.id = pole.Id.IntegerValue
                                    gir.upHeight = up
                                    gir.downHeight = down
                                    GirderAndTWallObjParam.Add(gir)
                                    BJTGraphyParam.Add(gir)

                                End If
                            End If
                        End If

                    End If
                Next
            End If
            ' HJD items: DirectShapes can give several area pieces, and each one is tested on its
            ' own; other element types give one area.
            If Not colCrossHjD Is Nothing AndAlso colCrossHjD.Count Then
                For Each hjd As Element In colCrossHjD
                    If TypeOf (hjd) Is DirectShape Then
                        Dim colobj As Collection = GetDirectShapeHJDAreaObj(hjd)
                        For Each eveobj As CadLib.GraphicsBlock In colobj
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(CurGraphy, eveobj) Then
                                Dim up As Double = 0
                                Dim down As Double = 0
                                ' Here the heights are Doubles, so they are not rounded. They are
                                ' read again for each area piece of the same element.
                                MemoryProperDataClass.GetComponentElevation(m_doc, hjd, up, down)
                                Dim gir As New OverObjClass
                                If Not hyArr Is Nothing AndAlso hyArr.Length > 0 Then
                                    For Each holeObj As CadLib.GraphicsBlock In hyArr
                                        If LayerObjectClass.IsFullContain(holeObj, eveobj) Then
                                            isContainHoly = True
                                        End If
                                    Next
                                End If
                                If isContainHoly Then
                                    isContainHoly = False
                                Else
                                    gir.obj = eveobj
                                    gir.id = hjd.Id.IntegerValue
                                    gir.upHeight = up
                                    gir.downHeight = down
                                    GirderAndTWallObjParam.Add(gir)
                                    BJTGraphyParam.Add(gir)
                                End If
                            End If
                        Next
                    Else
                        Dim gen As CadLib.GraphicsBlock = Nothing
                        GetHjdAreaGraphy(m_doc, m_app, hjd, gen)
                        If Not gen Is Nothing Then
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(CurGraphy, gen) Then
                                Dim up As Double = 0
                                Dim down As Double = 0
                                ' A FilledRegion is given the board's own height range, so
                                ' whatever it covers later overlaps the board by the full range,
                                ' capped at Ply.
                                If TypeOf (hjd) Is FilledRegion Then
                                    up = upHeight
                                    down = downHeight
                                Else
                                    MemoryProperDataClass.GetComponentElevation(m_doc, hjd, up, down)
                                End If
                                Dim gir As New OverObjClass
                                If Not hyArr Is Nothing AndAlso hyArr.Length > 0 Then
                                    For Each holeObj As CadLib.GraphicsBlock In hyArr
                                        If LayerObjectClass.IsFullContain(holeObj, gen) Then
                                            isContainHoly = True
                                        End If
                                    Next
                                End If
                                If isContainHoly Then
                                    isContainHoly = False
                                Else
                                    gir.obj = gen
                                    gir.id = hjd.Id.IntegerValue
                                    gir.upHeight = up
                                    gir.downHeight = down
                                    GirderAndTWallObjParam.Add(gir)
                                    BJTGraphyParam.Add(gir)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' Walls are turned into a band around their extended midline and clipped to the board.
            ' Elements of other types in this collection are treated like poles, but their
            ' footprints are also clipped.
            If Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count Then
                For Each TWall As Element In colCrossTWall
                    If TypeOf (TWall) Is Wall Then
                        Dim up As Integer = 0
                        Dim down As Integer = 0
                        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, TWall, up, down)
                        If BaseGraphy.IsCross(upHeight, downHeight, up, down, 0) Then
                            Dim gen As CadLib.GraphicsBlock = BaseGraphy.GetWallGraphy(TWall)
                            ' The first graphic in gen is replaced two lines down by a band built
                            ' from the extended midline with half the wall thickness as the
                            ' offset, so a wall 240 thick uses an offset of 120.
                            Dim wallLine As CadLib.GraphicsBlock = BaseGraphy.GetWallMidlineObj(TWall)
                            Dim wallPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, TWall)
                            ' Extends the midline against the other crossing walls. The extended
                            ' line is both stored for the girder test and used for the band.
                            wallLine = Me.GetExtendWallLocation(wallLine, TWall, colCrossTWall)
                            gen = BaseGraphy.GetAreaObj(wallLine, wallPly / 2)
                            If Not gen Is Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(CurGraphy, gen) Then
                                Dim wallBJTParam As New WallLineAndArea
                                wallBJTParam.AreaObj = gen
                                wallBJTParam.lineObj = wallLine
                                wallBJTParam.ply = wallPly
                                ' A wall is indexed only when its band overlaps the board, and i
                                ' goes up only then, so the keys stay consecutive from 0.
                                dicWallLine.Add(i, wallBJTParam)
                                QuadTree.InsertObj(i, gen)
                                i = i + 1
                                Dim bj As CadLib.UnionBlock() = Nothing
                                ' The intersection with the board can split into several pieces.
                                ' Each piece is hole-checked and stored separately under the
                                ' wall's id.
                                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, gen, bj)
                                If Not bj Is Nothing AndAlso bj.Length Then
                                    For Each bjObj As CadLib.GraphicsBlock In bj
                                        Dim jd As New CptLib.OverObjClass
                                        If Not hyArr Is Nothing AndAlso hyArr.Length > 0 Then
                                            For Each holeObj As CadLib.GraphicsBlock In hyArr
                                                If LayerObjectClass.IsFullContain(holeObj, bjObj) Then
                                                    isContainHoly = True
                                                End If
                                            Next
                                        End If
                                        If isContainHoly Then
                                            isContainHoly = False
                                        Else
                                            jd.obj = bjObj
                                            jd.id = TWall.Id.IntegerValue
                                            jd.upHeight = up
                                            jd.downHeight = down
                                            BJTGraphyParam.Add(jd)
                                            GirderAndTWallObjParam.Add(jd)
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Else
                        ' Non-wall elements get their height range from the pole routine, and
                        ' their footprint from the area graphic or the upper outline.
                        Dim up As Integer = 0
                        Dim down As Integer = 0
                        MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, TWall, up, down)
                        If BaseGraphy.IsCross(upHeight, downHeight, up, down, 0) Then
                            Dim gen As CadLib.GraphicsBlock = Nothing
                            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, TWall, gen)
                            If gen Is Nothing Then
                                gen = BaseGraphy.GetUpGraphy(m_doc, m_app, TWall)
                            End If
                            If Not gen Is Nothing Then
                                Dim bj As CadLib.UnionBlock() = Nothing
                                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, gen, bj)
                                If Not bj Is Nothing AndAlso bj.Length Then
                                    For Each eveObj As CadLib.GraphicsBlock In bj
                                        Dim jd As New OverObjClass
                                        If Not hyArr Is Nothing AndAlso hyArr.Length > 0 Then
                                            For Each holeObj As CadLib.GraphicsBlock In hyArr
                                                If LayerObjectClass.IsFullContain(holeObj, eveObj) Then
                                                    isContainHoly = True
                                                End If
                                            Next
                                        End If
                                        If isContainHoly Then
                                            isContainHoly = False
                                        Else
                                            jd.obj = eveObj
                                            jd.id = TWall.Id.IntegerValue
                                            jd.upHeight = up
                                            jd.downHeight = down
                                            BJTGraphyParam.Add(jd)
                                            GirderAndTWallObjParam.Add(jd)
                                        End If
                                    Next
                                End If
                            End If
                        End If

                    End If
                Next
            End If
            ' Girders: each girder's extended area is clipped to the board. How a piece is tagged
            ' depends on whether a nearby wall makes it count as an "an" girder.
            If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count Then
                For Each girEle As Element In colCrossGirder
                    Dim up As Integer = 0
                    Dim down As Integer = 0
                    ' This routine returns the bottom before the top, so down is passed first and
                    ' up second.
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girEle, down, up)
                    ' A girder must also pass IsSlantedBoardSubstractGirder for this board and xs,
                    ' in addition to the height overlap.
                    If BaseGraphy.IsCross(upHeight, downHeight, up, down, 0) AndAlso Me.IsSlantedBoardSubstractGirder(curEle, xs, girEle) Then
                        Dim tmp As CadLib.GraphicsBlock = Nothing
                        Dim gname = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girEle)
                        ' Builds the girder's area from its line graphic, extended with the class
                        ' collection colGirder.
                        tmp = BaseGraphy.ConstructExtensionGirderAreaObj(girEle, gname, colGirder, Nothing)
                        If Not tmp Is Nothing Then
                            Dim isAnGirder As Boolean = False
                            ' With no walls recorded, isAnGirder stays False and every girder
                            ' takes the Else branch.
                            If dicWallLine.Count <> 0 Then
                                Dim girderH As Double = 0
                                Dim girderB As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girEle)
                                MemoryProperDataClass.GetGriderHeight(m_doc, girEle, 0, girderH, m_app)
                                ' The quadtree returns only the walls whose bounding rectangles
                                ' meet the girder area's MBR. The first wall that overlaps it and
                                ' passes IsAnGirder (given the wall line and thickness, plus the
                                ' girder line and height) ends the search.
                                For Each id In QuadTree.GetIdListByMBR(tmp.DblMbr)
                                    Dim wallLineArea As WallLineAndArea = dicWallLine(id)
                                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(wallLineArea.AreaObj, tmp) Then
                                        If BaseGraphy.IsAnGirder(wallLineArea.lineObj, wallLineArea.ply, girderB, girderH) Then
                                            isAnGirder = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(CurGraphy, tmp) Then
                                ' Pieces of an "an" girder go into BJTGraphyParam with id 0. The
                                ' summing loop charges id 0 straight to GirderVol without looking
                                ' up a class name.
                                If isAnGirder Then
                                    Dim bj As CadLib.UnionBlock() = Nothing
                                    GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, tmp, bj)
                                    If Not bj Is Nothing AndAlso bj.Length Then

                                        For Each bjObj As CadLib.GraphicsBlock In bj
                                            Dim jd As New CptLib.OverObjClass
                                            If Not hyArr Is Nothing AndAlso hyArr.Length > 0 Then
                                                For Each holeObj As CadLib.GraphicsBlock In hyArr
                                                    If LayerObjectClass.IsFullContain(holeObj, bjObj) Then
                                                        isContainHoly = True
                                                    End If
                                                Next
                                            End If
                                            If isContainHoly Then
                                                isContainHoly = False
                                            Else
                                                jd.obj = bjObj
                                                jd.id = 0
                                                jd.upHeight = up
                                                jd.downHeight = down
                                                BJTGraphyParam.Add(jd)
                                                ' When isDedGirder is True, a second object holding
                                                ' the same piece but the girder's real id is put
                                                ' into GirderAndTWallObjParam. The id-0 copy stays
                                                ' only in BJTGraphyParam.
                                                If isDedGirder Then
                                                    Dim girderParam As New CptLib.OverObjClass
                                                    If Not hyArr Is Nothing AndAlso hyArr.Length > 0 Then
                                                        For Each holeObj As CadLib.GraphicsBlock In hyArr
                                                            If LayerObjectClass.IsFullContain(holeObj, bjObj) Then
                                                                isContainHoly = True
                                                            End If
                                                        Next
                                                    End If
                                                    If isContainHoly Then
                                                        isContainHoly = False
                                                    Else
                                                        girderParam.obj = bjObj
                                                        girderParam.id = girEle.Id.IntegerValue
                                                        girderParam.upHeight = up
                                                        girderParam.downHeight = down
                                                        GirderAndTWallObjParam.Add(girderParam)
                                                    End If

                                                End If
                                            End If
                                        Next
                                    End If
                                Else
                                    ' Otherwise each piece keeps the girder's real id, so its
                                    ' class name decides which volume it adds to. It joins
                                    ' GirderAndTWallObjParam only when isDedGirder is True.
                                    Dim bj As CadLib.UnionBlock() = Nothing
                                    GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, tmp, bj)
                                    If Not bj Is Nothing AndAlso bj.Length Then
                                        For Each girderPart As CadLib.GraphicsBlock In bj
                                            Dim jd As New CptLib.OverObjClass
                                            If Not hyArr Is Nothing AndAlso hyArr.Length > 0 Then
                                                For Each holeObj As CadLib.GraphicsBlock In hyArr
                                                    If LayerObjectClass.IsFullContain(holeObj, girderPart) Then
                                                        isContainHoly = True
                                                    End If
                                                Next
                                            End If
                                            If isContainHoly Then
                                                isContainHoly = False
                                            Else
                                                jd.obj = girderPart
                                                jd.id = girEle.Id.IntegerValue
                                                jd.upHeight = up
                                                jd.downHeight = down
                                                BJTGraphyParam.Add(jd)
                                                If isDedGirder Then
                                                    GirderAndTWallObjParam.Add(jd)
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' JSJ items come ready-built as OverObjClass and are added to both collections without
            ' any height, overlap or hole check.
            If Not colJSJParam Is Nothing AndAlso colJSJParam.Count Then
                For Each jd As CptLib.OverObjClass In colJSJParam
                    BJTGraphyParam.Add(jd)
                    GirderAndTWallObjParam.Add(jd)
                Next
            End If
            ' DG items are passed through the same way as the JSJ items.
            If Not colDGParam Is Nothing AndAlso colDGParam.Count Then
                For Each jd As CptLib.OverObjClass In colDGParam
                    BJTGraphyParam.Add(jd)
                    GirderAndTWallObjParam.Add(jd)
                Next
            End If
            ' LJY heights are widened by 10 on each side before the test and when stored: a range
            ' of 300 to 500 is treated as 290 to 510.
            If Not colCrossLJY Is Nothing AndAlso colCrossLJY.Count <> 0 Then
                For Each LJYParam As Element In colCrossLJY
                    Dim up As Double
                    Dim down As Double
                    LJYClass.GetLJYAbsoluteUDHeight(m_doc, LJYParam, up, down)
                    If BaseGraphy.IsCross(upHeight, downHeight, up + 10, down - 10, 0) Then
                        Dim gen As CadLib.GraphicsBlock = Nothing
                        LJYClass.GetLJYAreaGraphy(m_doc, LJYParam, gen)
                        If Not gen Is Nothing Then
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(CurGraphy, gen) Then
                                Dim jd As New CptLib.OverObjClass
                                If Not hyArr Is Nothing AndAlso hyArr.Length > 0 Then
                                    For Each holeObj As CadLib.GraphicsBlock In hyArr
                                        If LayerObjectClass.IsFullContain(holeObj, gen) Then
                                            isContainHoly = True
                                        End If
                                    Next
                                End If
                                If isContainHoly Then
                                    isContainHoly = False
                                Else
                                    jd.obj = gen
                                    jd.id = LJYParam.Id.IntegerValue
                                    jd.upHeight = up + 10
                                    jd.downHeight = down - 10
                                    ' LJY pieces go only into BJTGraphyParam, never into
                                    ' GirderAndTWallObjParam.
                                    BJTGraphyParam.Add(jd)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' Nothing is summed unless at least one piece was collected above. objPoleParam alone
            ' is never enough, because its items are added only inside this block.
            If BJTGraphyParam.Count Then
                If Not objPoleParam Is Nothing AndAlso objPoleParam.Count > 0 Then
                    For Each gir As CptLib.OverObjClass In objPoleParam
                        BJTGraphyParam.Add(gir)
                    Next
                End If
                If Not BJTGraphyParam Is Nothing AndAlso BJTGraphyParam.Count > 0 Then
                    Dim JSJTemp As Collection = Nothing
                    ' Hands the board, the five name sets and every collected piece to
                    ' GetOverObjWithoutRepeatNew. Only the pieces it returns in JSJTemp are
                    ' charged to a volume.
                    Me.GetOverObjWithoutRepeatNew(radarObj, col_DDDTgideType, col_girderType2, col_girderType3, col_girderType4, col_DedTWall, BJTGraphyParam, JSJTemp)
                    If Not JSJTemp Is Nothing AndAlso JSJTemp.Count > 0 Then
                        Dim lowJsjColl As New Collection
                        Dim tWallColl As New Collection
                        ' The VB Collection is 1-based, so the loop runs from 1 to Count.
                        For i1 As Integer = 1 To JSJTemp.Count
                            Dim overObj As OverObjClass = JSJTemp.Item(i1)
                            Dim crossPly As Integer = 0
                            ' The value IsCross leaves in crossPly is used as the thickness. A
                            ' piece whose height range does not meet the board's adds nothing.
                            If BaseGraphy.IsCross(upHeight, downHeight, overObj.upHeight, overObj.downHeight, crossPly) Then
                                ' The thickness is capped at the board's Ply: with Ply = 120 and
                                ' an overlap of 150, a piece of area 2.0 adds 2.0 × 120 = 240.
                                If crossPly > Me.Ply Then
                                    crossPly = Me.Ply
                                End If
                                If Not IsDBNull(overObj.id) Then
                                    ' Id 0 comes only from "an" girder pieces, so these go to
                                    ' GirderVol and are not recorded in col3DCheckId.
                                    If overObj.id = 0 Then
                                        GirderVol = GirderVol + overObj.obj.CalcArea * crossPly
                                    Else
                                        ' The target volume is chosen by the class name of the
                                        ' element with that id. A name that matches no Case adds
                                        ' nothing, but its id is still recorded below.
                                        Select Case MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overObj.id)), m_doc, "UNREADABLE_4")
                                            Case "钢轨"
                                                poleVol = poleVol + overObj.obj.CalcArea * crossPly
                                            Case "钢轨护墩"
                                                poleVol = poleVol + overObj.obj.CalcArea * crossPly
                                            Case "混凝土枕"
                                                poleVol = poleVol + overObj.obj.CalcArea * crossPly
                                            Case "木枕"
                                                poleVol = poleVol + overObj.obj.CalcArea * crossPly
                                            Case "电缆"
                                                GirderVol = GirderVol + overObj.obj.CalcArea * crossPly
                                            Case "信号机"
                                                GirderVol = GirderVol + overObj.obj.CalcArea * crossPly
                                            Case "UNREADABLE_1"
                                                GirderVol = GirderVol + overObj.obj.CalcArea * crossPly
                                            Case "UNREADABLE_2"
                                                GirderVol = GirderVol + overObj.obj.CalcArea * crossPly
                                            Case "墙"
                                                TWallVol = TWallVol + overObj.obj.CalcArea * crossPly
                                            Case "副壁墙"
                                                TWallVol = TWallVol + overObj.obj.CalcArea * crossPly
                                            Case "回填土"
                                                hjdVol = hjdVol + overObj.obj.CalcArea * crossPly
                                            Case "路基渣"
                                                LJYVol = LJYVol + overObj.obj.CalcArea * crossPly
                                            ' "接瞬间" pieces are added to JSJVol and also kept, so
                                            ' that contained "刺木" pieces can be taken back out
                                            ' after the loop.
                                            Case "接瞬间"
                                                JSJVol = JSJVol + overObj.obj.CalcArea * crossPly
                                                lowJsjColl.Add(overObj)
                                            ' "刺木" pieces are not added to any volume; they are
                                            ' kept only for the subtraction pass after this loop.
                                            Case "刺木"
                                                tWallColl.Add(overObj)
                                            Case "垫高"
                                                DGVol = DGVol + overObj.obj.CalcArea * crossPly
                                            Case "一次浇筑到拱顶线"
                                                yzlVol = yzlVol + overObj.obj.CalcArea * crossPly
                                            ' Both names are charged to yzqVol.
                                            Case "护拱", "枕后注浆"
                                                yzqVol = yzqVol + overObj.obj.CalcArea * crossPly
                                            Case "枕后注浆（内侧）"
                                                yzneqVol = yzneqVol + overObj.obj.CalcArea * crossPly
                                            Case "填土"
                                                yzbVol = yzbVol + overObj.obj.CalcArea * crossPly
                                            Case "排水层"
                                                yzzVol = yzzVol + overObj.obj.CalcArea * crossPly

                                        End Select
                                        ' Records each element id once, using the id's text as the
                                        ' key; checking Contains first avoids a duplicate-key
                                        ' error when an element gives several pieces.
                                        If Not col3DCheckId.Contains(overObj.id.ToString) Then
                                            col3DCheckId.Add(overObj.id, overObj.id.ToString)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' Each "刺木" piece is compared with every "接瞬间" piece. If it is fully
                        ' inside several of them, it is subtracted once for each.
                        For Each comv As CptLib.OverObjClass In tWallColl
                            For Each jsjv As CptLib.OverObjClass In lowJsjColl
                                If LayerObjectClass.IsFullContain(jsjv.obj, comv.obj) Then
                                    Dim jsjdJc As Double = 0
                                    ' Here the crossing thickness is capped at Ply, as in the
                                    ' summing loop.
                                    BaseGraphy.IsCross(upHeight, downHeight, comv.upHeight, comv.downHeight, jsjdJc)
                                    If jsjdJc > Me.Ply Then
                                        jsjdJc = Me.Ply
                                    End If
                                    ' For example, a "刺木" piece of area 0.5 with a capped overlap
                                    ' of 100 lowers JSJVol by 50.
                                    JSJVol = JSJVol - comv.obj.CalcArea * jsjdJc
                                End If
                            Next
                        Next
                    End If
                End If
            End If

        End If
    End Sub
End Class
