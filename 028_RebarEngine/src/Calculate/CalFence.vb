' Builds the rebar-calculation model of one fence panel from its solids, the neighbouring
' components found around it and the rebar settings read by name. Init must run first: it sets the
' side directions, picks the largest solid as the base body, builds its footprint outline and
' sorts nearby components into up, down and level neighbours by comparing heights. InitRebarInfo
' then parses the rebar specs and uses the up and down neighbours to set the clear heights Hn and
' ljHn. The Curve property lazily moves the location curve to the middle of the solid's largest
' face. The down-neighbour properties share interDownSolid and HnArea, which reading mMin can
' overwrite.
Imports CadLib
Imports CadLib.CadCore

Imports CxGeometryLib

Imports CXSolidClass
Imports GraphicsMathLib
Imports RegexLib

Namespace Calculate
    ''' <summary>
    ''' Fence panel calculation object; most fields are public so other calculators can read the
    ''' parsed rebar data and neighbour lists once Init and InitRebarInfo have run.
    ''' </summary>
    Public Class CalFence
        Inherits CalCurveBase

        ''' <summary>
        ''' Cache for Curve; filled on first read and never recomputed, so later changes to the
        ''' solid or location curve are not reflected.
        ''' </summary>
        Private _curve As CxCurve
        Public Overrides ReadOnly Property Curve As CxCurve
            Get
                ' The first read happens inside Init, which needs the curve direction for
                ' outSideDir, so CalSolid must be available before Init.
                If _curve Is Nothing Then _curve = GetCurve(Me.CalSolid.Solid)
                Return _curve
            End Get
        End Property

        Public sideGraphicsBlock As GraphicsBlock = Nothing

        Public LBCZGJ As String = ""
        Public LBSPGJ As String = ""
        Public LBLJJ As String = ""
        Public LBFSJ As String = ""
        Public ljjLB As String = ""
        Public ljjZJ As Integer = 0
        Public ljjXJJ As Integer = 0
        Public ljjYJJ As Integer = 0
        Public FSJGS As Integer = 0
        Public FSJLB As String = ""
        Public FSJZJ As Integer = 0

        Public Precision_SPJ As String = "" '栏板设置界面设置的水平筋降精度
        Public Precision_CZJ As String = "" '栏板设置界面设置的垂直筋降精度
        Public Precision_LJ As String = "" '栏板设置界面设置的拉筋降精度

        ''' <summary>
        ''' Unit vector from the curve direction turned 90 degrees about Z; inSideDir is always its
        ''' exact opposite.
        ''' </summary>
        Public inSideDir As CxXYZ = Nothing
        Public outSideDir As CxXYZ = Nothing

        ''' <summary>
        ''' Set to the whole fence solid by GetHighestFounction, then replaced by mMin with the
        ''' overlap with the down element when that overlap starts above the fence bottom.
        ''' </summary>
        Public interDownSolid As CxSolid
        Public baseSolid As CxSolid = Nothing

        ''' <summary>
        ''' Every solid except the largest one, or the single solid itself when there is only one;
        ''' Init makes one FSJClass entry from each.
        ''' </summary>
        Public listOtherSolid As New List(Of CxSolid)
        Public listFSJClass As New List(Of FSJClass)

        ''' <summary>
        ''' Pairs a secondary solid with the height z, which is that solid's top Z lowered by Bhc.
        ''' </summary>
        Public Class FSJClass
            Public mSolid As CxSolid = Nothing
            Public z As Double = 0
        End Class

        Public linkFences As New List(Of CalBase)
        Public linkPoles As New List(Of CalBase)
        Public linkWalls As New List(Of CalCurveBase)
        Public linkFrameBeams As New List(Of CalCurveBase)
        Public linkQBeams As New List(Of CalCurveBase)
        Public linkLBeams As New List(Of CalCurveBase)
        Public linkABeams As New List(Of CalCurveBase)
        Public linkOtherBeams As New List(Of CalCurveBase)
        Public linkBoards As New List(Of CalBase)
        Public linkCaps As New List(Of CalBase)
        ''' <summary>
        ''' Filled by Init with boards, caps, frame beams, Q beams and other beams whose top and
        ''' bottom are not lower than this fence's by 1 or more.
        ''' </summary>
        Public listLinkUp As New List(Of CalBase)
        Public listLinkDown As New List(Of CalBase)
        Public listLinkLevel As New List(Of CalBase)
        ''' <summary>
        ''' listLinkLevel plus linked fences whose outline holds one of this fence's curve end
        ''' points.
        ''' </summary>
        Public listLinkLevelAddSameType As New List(Of CalBase)

        ''' <summary>
        ''' The next four fields are accumulated by InitRebarInfo from LBCZGJ; the four after them
        ''' come from LBSPGJ.
        ''' </summary>
        Public maxVerticalInfoZj As Integer
        Public firstVerticalInfoJj As Integer
        Public verticalInfoRowCount As Integer
        Public listVerticalInfoInfo As New List(Of String)

        Public maxLevelRebarInfoZj As Integer
        Public firstLevelRebarInfoJj As Integer
        Public levelRebarInfoRowCount As Integer
        Public listLevelRebarInfoInfo As New List(Of String)

        ''' <summary>
        ''' Takes Height when the object is built; InitRebarInfo replaces Hn and ljHn with heights
        ''' net of the neighbour overlaps.
        ''' </summary>
        Public Hn As Double = Height
        Public ljHn As Double = Height
        Public HnArea As Double = 0

        ''' <summary>
        ''' The ByRef parameters let Init pass the fields directly; with no solids nothing changes,
        ''' and with several the first solid of largest volume wins a tie because the comparison is
        ''' strict.
        ''' </summary>
        Public Sub GetSolidFromInstance(ByRef baseSolid As CxSolid, ByRef listOtherSolid As List(Of CxSolid))
            Dim arrSolid = CalSolids
            If arrSolid Is Nothing OrElse arrSolid.Count = 0 Then Return

            If arrSolid.Count = 1 Then
                baseSolid = arrSolid(0).Solid
                listOtherSolid.Add(arrSolid(0).Solid)
                Return
            End If
            Dim maxVolume As Double = Double.MinValue
            Dim maxVolumeIndex As Integer = 0
            For i As Integer = 0 To arrSolid.Count - 1
                Dim fenceSolid As CalSolid = arrSolid(i)
                If fenceSolid.Solid.Volume > maxVolume Then
                    maxVolume = fenceSolid.Solid.Volume
                    maxVolumeIndex = i
                    baseSolid = fenceSolid.Solid
                End If
            Next

            For i As Integer = 0 To arrSolid.Count - 1
                If i = maxVolumeIndex Then Continue For
                listOtherSolid.Add(arrSolid(i).Solid)
            Next
        End Sub

        ''' <summary>
        ''' Returns the 2D outline of the planar face whose first loop starts lowest, that is the
        ''' bottom face, built from its lines and arcs; Nothing when GetGraphyByObjCol fails.
        ''' </summary>
        Public Function GetInstanceObj(baseSolid As CxSolid) As GraphicsBlock
            Dim baseZ As Double = Double.MaxValue
            Dim baseFace As CxFace = Nothing
            For Each face In baseSolid.Faces
                Dim pPlanarFace As CxPlanarFace = TryCast(face, CxPlanarFace)
                If pPlanarFace IsNot Nothing Then
                    Dim baseCurve = face.LoopList(0)
                    If baseCurve.Starxyz.Z < baseZ Then
                        baseZ = baseCurve.Starxyz.Z
                        baseFace = face
                    End If
                End If
            Next
            Dim areaObj As New Microsoft.VisualBasic.Collection
            For Each loopcol In baseFace.CurveLoops
                For Each curve In loopcol
                    Dim pCurve = curve
                    If TypeOf pCurve Is CxLine Then
                        areaObj.Add(DirectCast(pCurve, CxLine))
                    ElseIf TypeOf pCurve Is CxArc Then
                        areaObj.Add(DirectCast(pCurve, CxArc))
                    End If
                Next
            Next

            Dim graphy As GraphicsBlock = Nothing
            If areaObj IsNot Nothing AndAlso areaObj.Count > 0 Then
                If Not Cx2DGeometry.GetGraphyByObjCol(areaObj, graphy) Then Return Nothing
                ' A four-edge outline is kept as built; outlines with more pieces, such as arcs or
                ' extra loops, go through UionObjToUnion.
                If (areaObj IsNot Nothing AndAlso areaObj.Count > 4) Then
                    LayerObjectClass.UionObjToUnion(graphy, graphy)
                End If
            End If
            Return graphy
        End Function

        ''' <summary>
        ''' Shifts the location curve to the middle of the solid's largest face outline, keeping its
        ''' height and direction, or returns it unchanged when no edge of that outline crosses it.
        ''' </summary>
        Private Function GetCurve(baseSolid As CxSolid) As CxCurve
            '获取中心栅点,并形成切割平面
            Dim baseCurve As CxCurve = DirectCast(CalLocation, CalCurveLocation).Curve
            Dim newPlane As CxPlane
            If TypeOf baseCurve Is CxLine Then
                Dim lineDir As CxXYZ = DirectCast(baseCurve, CxLine).Direction
                ' For a line, (d × Z) × d is perpendicular to d within the vertical plane through
                ' d; for a horizontal line along X it gives (0,0,1), so the plane is horizontal at
                ' the line's height.
                Dim zDir = lineDir.CrossProduct(CxXYZ.BasisZ).CrossProduct(lineDir)
                newPlane = New CxPlane(baseCurve.Starxyz, zDir)
            Else
                newPlane = DirectCast(baseCurve, CxArc).Plane
            End If
            Dim areaObj As New Microsoft.VisualBasic.Collection
            For Each face In baseSolid.Faces
                For Each IObj In TransformCx2DAnd3D.CxFaceToGraphicsBlocks(face)
                    areaObj.Add(IObj)
                Next
            Next
            ' All faces are flattened to 2D and the largest-area outline is kept as the footprint
            ' of the solid.
            Dim areaGraphy = LayerObjectClass.GetMaxAreaGraphy(Nothing, areaObj)

            Dim parallelGraphyList As List(Of GraphicsBlock) = GetParallelGraphics(areaGraphy, TransformCx2DAnd3D.CxCurveToGraphicsBlock(baseCurve))
            If parallelGraphyList.Count = 0 Then Return baseCurve

            ' Midpoint of the first edge not parallel to the curve; for a rectangular footprint
            ' this is the middle of an end edge, so it lies halfway across the thickness.
            Dim p = Cx2DGeometry.GetLineCenterPt(parallelGraphyList(0))

            ' A vertical line spanning 2000 above and below the plane origin is cut with the plane
            ' to lift the 2D midpoint onto the curve's height.
            Dim lineZ As New CxLine(New CxXYZ(p.X, p.Y, newPlane.Origin.Z - 2000),
                                    New CxXYZ(p.X, p.Y, newPlane.Origin.Z + 2000))
            Dim intPt As CxXYZ = newPlane.Intersect(lineZ)(0)
            Dim projectPt = baseCurve.GetProjectPt(intPt)
            If TypeOf baseCurve Is CxLine Then
                ' Line case: e.g. a curve on y=0 and an end edge from (0,0) to (0,200) give
                ' midpoint (0,100), projection (0,0), so the line is moved by (0,100).
                Dim transform = CxTransform.TranslateTranform(intPt - projectPt)
                Return baseCurve.CreateTransformed(transform)
            Else
                ' Arc case: same start and end angles and plane, but the radius becomes the
                ' distance from the arc centre to the midpoint.
                Dim radius = DirectCast(baseCurve, CxArc).Orig.CalcDistance(intPt)
                Return New CxArc(radius, DirectCast(baseCurve, CxArc).StarAngle, DirectCast(baseCurve, CxArc).EndAngle, newPlane)
            End If

        End Function

        ''' <summary>
        ''' Returns the edges of the outline that are not parallel to midObj; outline types other
        ''' than PolyLineBlock and UnionBlock give an empty list.
        ''' </summary>
        Private Function GetParallelGraphics(areaObj As GraphicsBlock, midObj As GraphicsBlock) As List(Of GraphicsBlock)
            Dim retGraphy As New List(Of GraphicsBlock)
            If TypeOf areaObj Is PolyLineBlock Then
                Dim polyObj As PolyLineBlock = DirectCast(areaObj, PolyLineBlock)
                Dim graphy As GraphicsBlock = Nothing
                ' The last pass closes the outline from ps(Length-2) back to ps(0), so the point
                ' ps(Length-1) is never used.
                For i As Integer = 0 To polyObj.ps.Length - 2
                    If i < polyObj.ps.Length - 2 Then
                        graphy = LayerObjectClass.ConstructGraphy(polyObj.ps(i), polyObj.ps(i + 1))
                    Else
                        graphy = LayerObjectClass.ConstructGraphy(polyObj.ps(i), polyObj.ps(0))
                    End If
                    If LayerObjectClass.IsParallelObj(graphy, midObj) Then Continue For
                    retGraphy.Add(graphy)
                Next
            ElseIf TypeOf areaObj Is UnionBlock Then
                Dim graphy As UnionBlock = DirectCast(areaObj, UnionBlock)
                For Each iObj As GraphicsBlock In graphy.data
                    If LayerObjectClass.IsParallelObj(iObj, midObj) Then Continue For
                    retGraphy.Add(iObj)
                Next
            End If
            Return retGraphy

        End Function

        ''' <summary>
        ''' Must run before InitRebarInfo: it fills the spec strings, solids, outline and the
        ''' neighbour lists that the height calculations read.
        ''' </summary>
        Public Sub Init()
            If outSideDir Is Nothing Then
                Dim inverse = CxTransform.RotateTranform(CxXYZ.BasisZ, 90)
                outSideDir = inverse.TransformPt(Curve.Endxyz - Curve.Starxyz).Normalize
                inSideDir = -outSideDir
            End If
            LBCZGJ = GetProItemValueByName("CZGJ")
            LBSPGJ = GetProItemValueByName("SPGJ")
            LBLJJ = GetProItemValueByName("LBLJJ")
            LBFSJ = GetProItemValueByName("LBFSJ")

            Precision_SPJ = GetProItemValueByName("lbspj")
            Precision_CZJ = GetProItemValueByName("lbczj")
            Precision_LJ = GetProItemValueByName("lblj")

            ' Has to precede GetInstanceObj, which reads the chosen baseSolid.
            GetSolidFromInstance(baseSolid, listOtherSolid)
            InstanceObj = GetInstanceObj(baseSolid)

            For Each other In listOtherSolid
                Dim minZ As Double = Double.MaxValue
                Dim maxZ As Double = Double.MinValue
                GetMaxAndMin(other, minZ, maxZ)
                Dim fsjClass As New FSJClass
                fsjClass.z = maxZ - Bhc
                fsjClass.mSolid = other
                listFSJClass.Add(fsjClass)
            Next

            ' Each query uses a tolerance of 10 and a comma-separated list of component type
            ' names; the local lists shadow the fields of the same name.
            Dim linkFences As List(Of CalBase) = PubModule.CalDoc.OfCross(Me, "栏板", 10)
            Dim linkWalls As List(Of CalBase) = PubModule.CalDoc.OfCross(Me, "砼内墙,砼外墙", 10)
            Dim linkFrameBeams As List(Of CalBase) = PubModule.CalDoc.OfCross(Me, "框架梁", 10)
            Dim linkQBeams As List(Of CalBase) = PubModule.CalDoc.OfCross(Me, "圈梁", 10)
            Dim linkLBeams As List(Of CalBase) = PubModule.CalDoc.OfCross(Me, "连梁", 10)
            Dim linkABeams As List(Of CalBase) = PubModule.CalDoc.OfCross(Me, "暗梁", 10)
            Dim linkOtherBeams As List(Of CalBase) = PubModule.CalDoc.OfCross(Me, "次梁,独立梁", 10)

            ' Each result is cast to CalCurveBase as it is added, so these queries must return
            ' curve-based components.
            For Each wall As CalCurveBase In linkWalls
                Me.linkWalls.Add(wall)
            Next
            For Each beam As CalCurveBase In linkFrameBeams
                Me.linkFrameBeams.Add(beam)
            Next
            For Each qBeam As CalCurveBase In linkQBeams
                Me.linkQBeams.Add(qBeam)
            Next
            For Each lBeam As CalCurveBase In linkLBeams
                Me.linkLBeams.Add(lBeam)
            Next
            For Each aBeam As CalCurveBase In linkABeams
                Me.linkABeams.Add(aBeam)
            Next
            For Each oBeam As CalCurveBase In linkOtherBeams
                Me.linkOtherBeams.Add(oBeam)
            Next

            ' These three fields are replaced by the query results rather than appended to.
            linkPoles = PubModule.CalDoc.OfCross(Me, "框架柱,墙柱,构造柱", 10)
            linkBoards = PubModule.CalDoc.OfCross(Me, "现浇板", 10)
            linkCaps = PubModule.CalDoc.OfCross(Me, "压顶", 10)

            '2.栏板上面相邻构件:所有碰到矩形内Z方向碰到的构件
            Me.linkFences = linkFences

            For Each cal In linkBoards
                ' Up test with a 1 unit tolerance: fence 2000..3000 and board 3000..3120 give 120
                ' > -1 and 1000 > -1, so the board is up.
                If (cal.TopHeight - TopHeight > -1) AndAlso (cal.BottomHeight - BottomHeight > -1) Then
                    listLinkUp.Add(cal)
                End If
            Next
            For Each cal In linkCaps
                If (cal.TopHeight - TopHeight > -1) AndAlso (cal.BottomHeight - BottomHeight > -1) Then
                    listLinkUp.Add(cal)
                End If
            Next

            For Each cal In Me.linkFrameBeams
                If (cal.TopHeight - TopHeight > -1) AndAlso (cal.BottomHeight - BottomHeight > -1) Then
                    listLinkUp.Add(cal)
                End If
            Next
            For Each cal In Me.linkQBeams
                If (cal.TopHeight - TopHeight > -1) AndAlso (cal.BottomHeight - BottomHeight > -1) Then
                    listLinkUp.Add(cal)
                End If
            Next
            For Each cal In Me.linkOtherBeams
                If (cal.TopHeight - TopHeight > -1) AndAlso (cal.BottomHeight - BottomHeight > -1) Then
                    listLinkUp.Add(cal)
                End If
            Next

            '3.栏板下面相邻构件：梁、板、墙。
            For Each cal In Me.linkFrameBeams
                ' Mirror of the up test; a beam or board with exactly the same top and bottom as
                ' the fence passes both tests and lands in both lists.
                If (TopHeight - cal.TopHeight > -1) AndAlso (BottomHeight - cal.BottomHeight > -1) Then
                    listLinkDown.Add(cal)
                End If
            Next
            For Each cal In Me.linkOtherBeams
                If (TopHeight - cal.TopHeight > -1) AndAlso (BottomHeight - cal.BottomHeight > -1) Then
                    listLinkDown.Add(cal)
                End If
            Next
            For Each cal In Me.linkLBeams
                If (TopHeight - cal.TopHeight > -1) AndAlso (BottomHeight - cal.BottomHeight > -1) Then
                    listLinkDown.Add(cal)
                End If
            Next
            For Each cal As CalBase In linkBoards
                If (TopHeight - cal.TopHeight > -1) AndAlso (BottomHeight - cal.BottomHeight > -1) Then
                    listLinkDown.Add(cal)
                End If
            Next
            For Each cal In Me.linkWalls
                If (TopHeight - cal.TopHeight > -1) AndAlso (BottomHeight - cal.BottomHeight > -1) Then
                    listLinkDown.Add(cal)
                End If
            Next

            '4.栏板水平方向相邻构件：柱、墙
            For Each elePole In Me.linkPoles
                ' Heights are converted to Integer, and the ranges must overlap strictly, so a
                ' column that only touches the fence top or bottom is not level.
                If (CType(elePole.TopHeight, Integer) > CType(BottomHeight, Integer)) AndAlso
            (CType(elePole.BottomHeight, Integer) < CType(TopHeight, Integer)) Then
                    listLinkLevel.Add(elePole)
                End If
            Next

            For Each eleWall As CalCurveBase In Me.linkWalls
                ' A wall counts as level only when it spans the fence's whole height range.
                If (CType(eleWall.TopHeight, Integer) >= CType(TopHeight, Integer)) AndAlso (CType(eleWall.BottomHeight, Integer) <= CType(BottomHeight, Integer)) Then
                    listLinkLevel.Add(eleWall)
                End If
            Next

            ' Copied before the same-type fences are added, so listLinkLevel keeps only columns
            ' and walls.
            listLinkLevelAddSameType.AddRange(listLinkLevel)

            Dim pt1 As New PointDouble, pt2 As New PointDouble
            GraphicsCurve.GetBegEndPoint(pt1, pt2)

            ' A linked fence is dropped when a width-long segment across the shared end point
            ' along outSideDir hits its outline.
            For Each fence As CalFence In linkFences
                If OverlayClass.IsPointInGraphy(fence.GetBottomGraph, pt1) OrElse OverlayClass.IsPointInGraphy(fence.GetBottomGraph, pt2) Then
                    If JudgeIsInterBySide(fence.InstanceObj, Me.outSideDir, pt1, GetWidth) OrElse JudgeIsInterBySide(fence.InstanceObj, Me.outSideDir, pt2, GetWidth) Then
                        Continue For
                    End If
                    listLinkLevelAddSameType.Add(fence)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Builds a segment of length width centred on basePt along outSideDir (width 200 gives 100
        ''' each way, and 201 gives 100.5 since / divides as Double) and reports whether it overlaps
        ''' objGraphy.
        ''' </summary>
        Public Function JudgeIsInterBySide(objGraphy As GraphicsBlock, outSideDir As CxXYZ, basePt As PointDouble, width As Integer) As Boolean
            Dim xyOrigin As PointDouble = Nothing
            Dim outSide2D As PointDouble = New PointDouble(outSideDir.X, outSideDir.Y)
            ' The two angles point in opposite directions because the same two points are passed
            ' in reverse order.
            Dim angle1 As Double = ComponentMath.GetLineAngle(outSide2D, xyOrigin)
            Dim angle2 As Double = ComponentMath.GetLineAngle(xyOrigin, outSide2D)

            Dim firstPt As PointDouble = ComponentMath.GetExtendPt(basePt, angle1, width / 2)
            Dim secondPt As PointDouble = ComponentMath.GetExtendPt(basePt, angle2, width / 2)
            Dim lineFirst As GraphicsBlock = LayerObjectClass.ConstructGraphy(firstPt, secondPt)
            Dim ret() As GraphicsBlock = Nothing
            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineFirst, objGraphy, ret)
            If ret IsNot Nothing AndAlso ret.Count > 0 Then Return True
            Return False

        End Function

        ''' <summary>
        ''' Order matters: GetHighestGirder sets upCrossHeight and GetHighestFounction sets
        ''' downElementBaseInfo, both read by the Hn lines; e.g. Height 1200, downCrossHeight 100,
        ''' upCrossHeight 150 give Hn 950 and ljHn 1100.
        ''' </summary>
        Public Sub InitRebarInfo()
            InitRebarInfo(LBCZGJ, maxVerticalInfoZj, firstVerticalInfoJj, verticalInfoRowCount, listVerticalInfoInfo)
            InitRebarInfo(LBSPGJ, maxLevelRebarInfoZj, firstLevelRebarInfoJj, levelRebarInfoRowCount, listLevelRebarInfoInfo)
            GetHighestGirder()
            GetHighestFounction()
            Hn = Height - downCrossHeight - upCrossHeight
            ljHn = Height - downCrossHeight
            GetLJInfo()
        End Sub

        ''' <summary>
        ''' Splits the spec on '+' and adds into the ByRef totals without resetting them, so calling
        ''' it twice for the same spec doubles rowCount and listInfo; an empty spec changes nothing.
        ''' </summary>
        Public Sub InitRebarInfo(info As String, ByRef maxZj As Integer, ByRef firstJj As Integer, ByRef rowCount As Integer, ByRef listInfo As List(Of String))
            If info = "" Then Return
            Dim infos = info.Split("+"c).ToList
            For Each oneInfo In infos
                info = oneInfo
                Dim col As Microsoft.VisualBasic.Collection = ExpressValueUtility.NewGetRegexCol(info)
                Dim ps As Integer = 0
                Dim zj As Integer = 0
                ' A parsed part either holds PS, ZJ and JM at the top level or inside its first
                ' nested collection.
                If col.Contains("PS") Then                                           '//成组的栏板竖筋的排数及钢筋直径
                    ps = col.Item("PS")
                    zj = col.Item("ZJ")
                    ' firstJj is taken only while it is still 0, so the first part with a non-zero
                    ' JM sets it.
                    If col.Contains("JM") AndAlso firstJj = 0 Then
                        firstJj = col.Item("JM")
                    End If
                Else
                    ps = DirectCast(col(1), Microsoft.VisualBasic.Collection).Item("PS")
                    zj = DirectCast(col(1), Microsoft.VisualBasic.Collection).Item("ZJ")
                    If DirectCast(col(1), Microsoft.VisualBasic.Collection).Contains("JM") AndAlso firstJj = 0 Then
                        firstJj = DirectCast(col(1), Microsoft.VisualBasic.Collection).Item("JM")
                    End If
                End If
                ' Parts with PS 2, ZJ 12 and PS 1, ZJ 10 give rowCount 3, maxZj 12 and listInfo
                ' holding the first part twice and then the second part once.
                rowCount += ps
                If zj > maxZj Then
                    maxZj = zj
                End If

                If ps > 0 Then
                    For i As Integer = 1 To ps
                        listInfo.Add(info)
                    Next
                End If
            Next

        End Sub

        ''' <summary>
        ''' ZJ and LB must be present; JM and FJM are optional and leave ljjXJJ or ljjYJJ at their
        ''' previous values when missing.
        ''' </summary>
        Public Sub GetLJInfo()
            If LBLJJ = "" Then Return
            Dim col = RegexClass.QLJJRebarParam(Me.LBLJJ)
            ljjZJ = col.Item("ZJ")
            ljjLB = col.Item("LB")
            If col.Contains("JM") Then ljjXJJ = col.Item("JM")
            If col.Contains("FJM") Then ljjYJJ = col.Item("FJM")

        End Sub

        ''' <summary>
        ''' Returns ljjLB and ljjZJ alone when both spacings are 0; otherwise ZJ 6 with spacings 600
        ''' and 600 gives ljjLB followed by 6@600*600.
        ''' </summary>
        Public ReadOnly Property LJGJXX As String
            Get
                If ljjXJJ = 0 AndAlso ljjYJJ = 0 Then
                    Return ljjLB & ljjZJ
                Else
                    Return ljjLB & ljjZJ & "@" & ljjXJJ & "*" & ljjYJJ
                End If
            End Get
        End Property
        ''' <summary>
        ''' Requires GS, LB and ZJ in the parsed spec; InitRebarInfo does not call it.
        ''' </summary>
        Public Sub GetFSJInfo()
            If LBFSJ = "" Then Return
            Dim col = ExpressValueUtility.NewGetRegexCol(LBFSJ)
            FSJGS = col.Item("GS")
            FSJLB = col.Item("LB")
            FSJZJ = col.Item("ZJ")
        End Sub
        ''' <summary>
        ''' Reading this property has side effects: when the overlap with the down element starts
        ''' above the fence bottom it sets HnArea and interDownSolid and returns the overlap's
        ''' lowest Z, otherwise BottomHeight.
        ''' </summary>
        Public ReadOnly Property mMin As Integer
            Get
                If downElementBaseInfo IsNot Nothing Then
                    Dim interSolid = Me.CalSolid.Solid.IntersectDif(downElementBaseInfo.solid)
                    If interSolid IsNot Nothing AndAlso interSolid.Volume <> 0 Then '默认情况下圈梁压顶和地梁下部压顶是相等的不需要考虑求交
                        GetHnArea(interSolid)
                        Dim minZ As Double = Double.MaxValue
                        Dim maxZ As Double = Double.MinValue
                        GetMaxAndMin(interSolid, minZ, maxZ)
                        If minZ > BottomHeight Then
                            interDownSolid = interSolid
                            Return minZ
                        End If
                    End If
                End If
                Return BottomHeight
            End Get
        End Property

        ''' <summary>
        ''' HnArea becomes the largest face area of pSolid, or 0 when it has no face with positive
        ''' area.
        ''' </summary>
        Public Sub GetHnArea(pSolid As CxSolid)
            Dim maxArea As Double = 0
            For Each face In pSolid.Faces
                If face.Area > maxArea Then
                    maxArea = face.Area
                End If
            Next
            HnArea = maxArea
        End Sub

        Public upElementBaseInfo As ElementBaseInfo = Nothing
        Public upHeight As Integer = 0
        Public upCrossHeight As Integer = 0
        ''' <summary>
        ''' Takes the up neighbour with the highest top, the first on ties; e.g. fence top 3000 and
        ''' beam 2400..3000 give upHeight 600 and upCrossHeight 600. With no up neighbour the
        ''' earlier values stay.
        ''' </summary>
        Public Sub GetHighestGirder()
            Dim maxTopHeight As Double = Double.MinValue
            For Each element In listLinkUp
                If element.TopHeight > maxTopHeight Then
                    maxTopHeight = element.TopHeight
                    upElementBaseInfo = New ElementBaseInfo(element)
                End If
            Next
            If upElementBaseInfo IsNot Nothing Then
                upHeight = upElementBaseInfo.TopHeight - upElementBaseInfo.BottomHeight
                upCrossHeight = TopHeight - upElementBaseInfo.BottomHeight
            End If
        End Sub

        Public downElementBaseInfo As ElementBaseInfo = Nothing
        Public downMax As Integer = 0
        ''' <summary>
        ''' Resets interDownSolid, HnArea and downMax, then picks the down element reaching highest
        ''' into or under the fence; overlapping elements compare their overlap's top strictly,
        ''' others compare their own top with &gt;=, so a later tie wins.
        ''' </summary>
        Public Sub GetHighestFounction()
            interDownSolid = Me.CalSolid.Solid
            GetHnArea(interDownSolid)
            downMax = BottomHeight
            For Each element In listLinkDown
                ' Elements rising above the fence top or starting above its bottom are skipped
                ' even though they passed the looser test in Init.
                If element.TopHeight > TopHeight Then Continue For
                If element.BottomHeight > BottomHeight Then Continue For
                Dim pSolid = Me.CalSolid.Solid.Intersect(element.CalSolid.Solid)
                Dim isInter As Boolean = False
                If pSolid IsNot Nothing AndAlso pSolid.Volume <> 0 Then '默认情况下圈梁压顶和地梁下部压顶是相等的不需要考虑求交
                    isInter = True
                    Dim minZ As Double = Double.MaxValue
                    Dim maxZ As Double = Double.MinValue
                    GetMaxAndMin(pSolid, minZ, maxZ)
                    If maxZ > downMax Then
                        downElementBaseInfo = New ElementBaseInfo(element)
                        downMax = maxZ
                    End If
                End If
                If Not isInter Then
                    If element.TopHeight >= downMax Then
                        downElementBaseInfo = New ElementBaseInfo(element)
                        downMax = downElementBaseInfo.TopHeight
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Moves a copy of the fence solid so its bottom meets the down element's bottom (fence
        ''' bottom 3000 and beam bottom 2400 give a move of -600) and returns the lowest Z of their
        ''' overlap, or the element bottom when they do not overlap.
        ''' </summary>
        Public ReadOnly Property downMin As Integer
            Get
                Dim min As Integer = BottomHeight
                If downElementBaseInfo IsNot Nothing Then
                    min = downElementBaseInfo.BottomHeight
                    Dim transform = CxTransform.TranslateTranform(CxXYZ.BasisZ * (downElementBaseInfo.BottomHeight - BottomHeight))
                    Dim testSolid = Me.CalSolid.Solid.CreateTransformed(transform)
                    Dim solid = testSolid.Intersect(downElementBaseInfo.solid)
                    If solid IsNot Nothing AndAlso solid.Volume <> 0 Then '默认情况下圈梁压顶和地梁下部压顶是相等的不需要考虑求交      
                        Dim minZ As Double = Double.MaxValue
                        Dim maxZ As Double = Double.MinValue
                        GetMaxAndMin(solid, minZ, maxZ)
                        min = minZ
                    End If
                End If
                Return min
            End Get
        End Property

        ''' <summary>
        ''' Depth from the fence bottom to mMin; 0 when there is no down element or when mMin falls
        ''' back to BottomHeight, and reading it triggers mMin's side effects.
        ''' </summary>
        Public ReadOnly Property downCrossHeight As Integer
            Get
                If downElementBaseInfo IsNot Nothing Then
                    Return CType(mMin - BottomHeight, Integer)
                End If
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Only widens the bounds passed in, so callers seed minZ with Double.MaxValue and maxZ
        ''' with Double.MinValue; only edge end points count, so an arc bulging beyond its ends is
        ''' not measured.
        ''' </summary>
        Public Sub GetMaxAndMin(mSolid As CxSolid, ByRef minZ As Double, ByRef maxZ As Double)
            For Each face In mSolid.Faces
                For Each loop1 In face.CurveLoops
                    For Each baseEdge As CxCurve In loop1
                        Dim edge As CxCurve = TryCast(baseEdge, CxCurve)
                        If edge.Starxyz.Z < minZ Then minZ = edge.Starxyz.Z
                        If edge.Endxyz.Z < minZ Then minZ = edge.Endxyz.Z
                        If edge.Starxyz.Z > maxZ Then maxZ = edge.Starxyz.Z
                        If edge.Endxyz.Z > maxZ Then maxZ = edge.Endxyz.Z
                    Next
                Next
            Next
        End Sub
    End Class
End Namespace
