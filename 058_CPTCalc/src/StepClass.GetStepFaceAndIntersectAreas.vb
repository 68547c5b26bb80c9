' Measures stair and landing surfaces from Revit geometry, and the parts of them that overlap
' walls, columns and ramps. GetRisersArea, GetTemplateArea, GetOpenArea and GetSideArea each pick
' faces from an element's fine-detail solids by face type, by normal direction and by position
' against the location line. They sum the chosen areas, convert square feet to mm² by 304.8², and
' hand the faces back through colFace. GetIntersectPoleArea and GetStepIntersectArea take such a
' face collection and intersect the element's solid with column or ramp solids. They project
' parallel faces into a 2D frame and sum the overlapping regions. GetPoleWallOverArea works in
' plan instead, scaling overlap lengths along the run's side edges by sideArea / tdLen.
Option Strict Off
Option Explicit On

Imports System.Runtime.CompilerServices
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports BaseControlLib
Imports CadLib
Imports CptLib
Imports GraphicsMathLib
Imports Graphics2DLib
Imports ElevationLib
Imports ComponentLib
Imports RevitGeometryLib
Imports RevitEWDrawConversionLib
Imports CommonLib

Partial Public Class StepClass
    Inherits CPTCalc.BaseGraphy

    ''' <summary>获取墙体和柱子切面的外包面积，不考虑复杂情况，柱子和墙都与梯段垂直，不考虑斜的情况，
    ''' 不应该考虑一般情况，梯段在踏步处支座用的少，用搂板支撑更常用
    ''' 且idwg导图导柱子和墙体垂直梯段还无法应对，复杂的意义不大，一般工程都会选出与柱子，墙垂直的标准梯段，
    ''' 多余的部分用扣减面积调整</summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub GetPoleWallOverArea(colCrossWall As Collection, colCrossPole As Collection, _
                                    stair As Element, sideArea As Double, tdLen As Double, _
                                    ByRef wallOverArea As Double, ByRef poleOverArea As Double)
        ' Both outputs are reset on entry, so they stay 0 when the element is not a Stairs or has
        ' no runs, no path or no footprint boundary.
        wallOverArea = 0
        poleOverArea = 0
        Dim lowerID As Double
        Dim upID As Double
        lowerID = 0
        upID = 0
        Dim colBoun As New Collection   '边界线，左右边缘与墙或柱重叠的部分才计算
        If TypeOf stair Is Autodesk.Revit.DB.Architecture.Stairs Then
            Dim theStair As Stairs
            theStair = stair
            Dim lstStairsRun As List(Of ElementId)
            lstStairsRun = theStair.GetStairsRuns
            If Not lstStairsRun Is Nothing AndAlso lstStairsRun.Count > 0 Then
                Dim theStepRun As StairsRun
                ' Only the first run of the stair is measured; any further runs are ignored.
                theStepRun = m_doc.GetElement(lstStairsRun(0))
                Dim theCls As CurveLoop
                ' The run's stairs path gives its walking direction, which is the reference for
                ' picking the side edges of the footprint.
                theCls = theStepRun.GetStairsPath
                If Not theCls Is Nothing Then
                    Dim theCLIter As CurveLoopIterator
                    theCLIter = theCls.GetCurveLoopIterator
                    Dim theframeGraphy As GraphicsBlock = Nothing
                    ' Walks the path segments until a Line or Arc converts into a 2D graphic; the
                    ' first convertible segment becomes theframeGraphy and ends the loop, so a
                    ' path made only of other curve types leaves it Nothing.
                    Do While theCLIter.MoveNext
                        ' Endpoint heights are converted from feet to millimetres (1 ft = 304.8
                        ' mm) and then ordered so lowerID ≤ upID; e.g. Z values 10 and 0 ft give 0
                        ' and 3048.
                        lowerID = theCLIter.Current.GetEndPoint(0).Z * 304.8
                        upID = theCLIter.Current.GetEndPoint(1).Z * 304.8
                        If lowerID > upID Then
                            Dim nTem As Double
                            nTem = lowerID
                            lowerID = upID
                            upID = nTem
                        End If
                        If TypeOf theCLIter.Current Is Line Then
                            Call Graphics2D.GetGraphyByObjCol(New Collection From {CType(theCLIter.Current, Line)}, theframeGraphy)
                        ElseIf TypeOf theCLIter.Current Is Arc Then
                            Call Graphics2D.GetGraphyByObjCol(New Collection From {CType(theCLIter.Current, Arc)}, theframeGraphy)
                        End If
                        If Not theframeGraphy Is Nothing Then
                            Exit Do
                        End If
                    Loop
                    Dim theboudary As CurveLoop
                    ' The run's footprint outline in plan; only its edges parallel to the path
                    ' (the run's left and right edges) are places where wall or column overlap is
                    ' counted.
                    theboudary = theStepRun.GetFootprintBoundary
                    If Not theboudary Is Nothing Then
                        Dim theBounIter As CurveLoopIterator
                        theBounIter = theboudary.GetCurveLoopIterator
                        ' Each Line or Arc edge is converted to 2D and kept only if it is parallel
                        ' to the path segment, so edges across the run drop out; with no path
                        ' graphic nothing is kept and both outputs stay 0.
                        Do While theBounIter.MoveNext
                            If TypeOf theBounIter.Current Is Line Then
                                Dim colCurve As New Collection
                                colCurve.Add(CType(theBounIter.Current, Line))
                                Dim cur2dGraphy As GraphicsBlock = Nothing
                                Call Graphics2D.GetGraphyByObjCol(colCurve, cur2dGraphy)
                                If Not theframeGraphy Is Nothing Then
                                    If LayerObjectClass.IsParallelObj(theframeGraphy, cur2dGraphy) Then
                                        colBoun.Add(cur2dGraphy)
                                    End If
                                End If
                            ElseIf TypeOf theBounIter.Current Is Arc Then
                                Dim colCurve As New Collection
                                colCurve.Add(CType(theBounIter.Current, Arc))
                                Dim cur2dGraphy As GraphicsBlock = Nothing
                                Call Graphics2D.GetGraphyByObjCol(colCurve, cur2dGraphy)
                                If Not theframeGraphy Is Nothing Then
                                    If LayerObjectClass.IsParallelObj(theframeGraphy, cur2dGraphy) Then
                                        colBoun.Add(cur2dGraphy)
                                    End If
                                End If
                            End If
                        Loop
                        If Not colBoun Is Nothing Then      '存在与梯段平行的边界线
                            ' Walls: only those passing IsTWall or IsQWall are compared, and only
                            ' against side edges parallel to the wall midline.
                            If Not colCrossWall Is Nothing AndAlso colCrossWall.Count > 0 Then
                                Dim theElem As Element
                                For Each theElem In colCrossWall
                                    If IsTWall(theElem) OrElse IsQWall(theElem) Then    '电梯井外周的墙或与梯段相交的外侧墙
                                        Dim thickness As Double
                                        thickness = MemoryProperDataClass.GetWallPlyByType(m_doc, theElem)    '墙厚
                                        Dim theCline As GraphicsBlock = GetWallMidlineObj(theElem)  '墙中心线
                                        Dim begPt As New PointDouble
                                        Dim endPt As New PointDouble
                                        theCline.GetBegEndPoint(begPt, endPt)
                                        If Not colBoun Is Nothing AndAlso colBoun.Count > 0 Then
                                            Dim theBoun As GraphicsBlock
                                            For Each theBoun In colBoun
                                                If LayerObjectClass.IsParallelObj(theBoun, theCline) Then    '如果上下边界线和中线平行
                                                    Dim begPt1 As New PointDouble
                                                    Dim endPt1 As New PointDouble
                                                    theBoun.GetBegEndPoint(begPt1, endPt1)
                                                    ' linePtLen, compared below with half the wall
                                                    ' thickness, is the distance found between the wall
                                                    ' midline's start point and the side edge.
                                                    Dim linePtLen As Double
                                                    '将起点和桩点确定一条过边界线起点的直线
                                                    linePtLen = GraphicsMathLib.ComponentMath.GetPtToLine(begPt1, endPt1, begPt)
                                                    ' A wall counts only when one of its faces lies on
                                                    ' the side edge, i.e. half its thickness matches
                                                    ' that distance within 10; e.g. thickness 200 with
                                                    ' distance 104 passes (|100 − 104| = 4), distance
                                                    ' 150 does not.
                                                    If Math.Abs(thickness / 2 - linePtLen) < 10 Then    '边界的起点到线的距离小于墙厚的一半，说明边界线是角线
                                                        '不应该用中点移动，墙中心线在边缘还有重叠
                                                        Dim tem1LineObj As GraphicsBlock
                                                        ' The edge is moved by linePtLen + thickness / 2
                                                        ' toward the midline start point, and
                                                        ' GetCrossPartLen then measures how much of the
                                                        ' moved edge and the wall midline coincide; that
                                                        ' length is the overlap along the run.
                                                        tem1LineObj = LayerObjectClass.GetMoveObj(theBoun, linePtLen + thickness / 2, begPt)
                                                        Dim overPartLen As Double
                                                        overPartLen = LayerObjectClass.GetCrossPartLen(tem1LineObj, theCline)
                                                        ' Overlap length becomes area through the side area
                                                        ' per unit run length; e.g. sideArea 3,000,000 with
                                                        ' tdLen 3000 gives 1000 per unit, so an overlap of
                                                        ' 600 adds 600,000. tdLen must be non-zero, or the
                                                        ' Double division gives Infinity or NaN.
                                                        wallOverArea = wallOverArea + sideArea / tdLen * overPartLen

                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                            ' Columns: each column's plan outline is overlaid on every kept side
                            ' edge, and the lengths of the overlapping pieces are summed over all
                            ' columns and edges before a single scaling step.
                            If Not colCrossPole Is Nothing AndAlso colCrossPole.Count > 0 Then
                                Dim overPoleArea As Double = 0
                                Dim theElem As Element
                                For Each theElem In colCrossPole
                                    Dim crossPoleGraphy As GraphicsBlock = Nothing
                                    Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, theElem, crossPoleGraphy)
                                    If Not crossPoleGraphy Is Nothing Then
                                        Dim theBoun As GraphicsBlock
                                        If Not colBoun Is Nothing AndAlso colBoun.Count > 0 Then
                                            For Each theBoun In colBoun
                                                Dim tempOver As GraphicsBlock() = Nothing
                                                ' tempOver stays Nothing when no overlap is
                                                ' returned; otherwise the CalcLen of each returned
                                                ' piece is added.
                                                Call OverlayClass.GetOverObj1Graphy(CadObj, theBoun, crossPoleGraphy, tempOver)
                                                If Not tempOver Is Nothing Then
                                                    Dim overObj As GraphicsBlock
                                                    For Each overObj In tempOver
                                                        overPoleArea = overPoleArea + overObj.CalcLen
                                                    Next
                                                End If

                                            Next
                                        End If
                                    End If
                                Next
                                ' Applied once after the loop; e.g. two columns overlapping an
                                ' edge by 400 each, with sideArea / tdLen = 1000, give 800,000.
                                poleOverArea = poleOverArea + sideArea / tdLen * overPoleArea
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>获取圆柱面的面积（不含最大的面），单位为mm*mm</summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function GetRisersArea(ByVal elem As Element, ByRef colFace As Collection) As Double
        ' colFace is created only when Nothing; otherwise faces are appended, so entries from
        ' earlier calls stay in the caller's collection.
        If colFace Is Nothing Then colFace = New Collection
        GetRisersArea = 0

        ' Geometry is read at fine detail, and face areas come from the API in square feet.
        Dim solids As SolidArray = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        Dim faces As FaceArray = CalcGeometry3D.GetSolidsFaces(solids)
        Dim TmpFace As Face = Nothing    '记录最大的面
        For Each tmpface2 As Face In faces
            ' Only cylindrical faces count. TmpFace holds the largest face seen so far and every
            ' other face is added; when a larger face arrives, the previous holder is added and
            ' replaced. E.g. areas 2, 5, 3 give 2 + 3 = 5, with 5 left out; with equal areas the
            ' first one stays out.
            If TypeOf tmpface2 Is CylindricalFace Then '是圆柱面
                If TmpFace Is Nothing Then
                    TmpFace = tmpface2
                ElseIf TmpFace.Area < tmpface2.Area Then
                    colFace.Add(TmpFace)
                    GetRisersArea = GetRisersArea + TmpFace.Area
                    TmpFace = tmpface2
                Else
                    GetRisersArea = GetRisersArea + tmpface2.Area
                    colFace.Add(tmpface2)
                End If
            End If
        Next

        ' Square feet to mm²: 304.8 × 304.8 = 92903.04, so 5 ft² becomes 464,515.2 mm². With zero
        ' or one cylindrical face the result is 0.
        GetRisersArea = GetRisersArea * 304.8 * 304.8
    End Function
    ''' <summary>获取非坡道楼梯的踢面，就是侧视图的阶高累加前的三角面的或长方形的面积</summary>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Private Function GetTemplateArea(ByVal elem As Element, ByRef colFace As Collection) As Double
        ' Uses the same largest-face-excluded accumulation as GetRisersArea, but it filters on the
        ' face normal instead of on the face type.
        If colFace Is Nothing Then colFace = New Collection
        GetTemplateArea = 0
        Dim solids As SolidArray = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        Dim faces As FaceArray = CalcGeometry3D.GetSolidsFaces(solids)
        Dim TmpFace As Face = Nothing    '记录最大的面
        For Each tmpface2 As Face In faces
            ' The normal is sampled at face parameters (0.5, 0.5); for a planar face it is the
            ' same everywhere.
            Dim TmpXYZ As XYZ = tmpface2.ComputeNormal(New UV(0.5, 0.5)) '返回的面上的法向量
            ' Faces whose normal is within PRECISION of straight up or straight down count as
            ' horizontal and are skipped; every other face enters the sum, minus the largest one.
            If TmpXYZ.AngleTo(XYZ.BasisZ) >= PRECISION AndAlso
               Math.Abs(TmpXYZ.AngleTo(XYZ.BasisZ) - Math.PI) >= PRECISION Then
                If TmpFace Is Nothing Then
                    TmpFace = tmpface2
                ElseIf TmpFace.Area < tmpface2.Area Then
                    colFace.Add(TmpFace)
                    GetTemplateArea = GetTemplateArea + TmpFace.Area
                    TmpFace = tmpface2
                Else
                    GetTemplateArea = GetTemplateArea + tmpface2.Area
                    colFace.Add(tmpface2)
                End If
            End If

        Next

        GetTemplateArea = GetTemplateArea * 304.8 * 304.8
    End Function
    ''' <summary>获取开放面的面积，单位为mm*mm</summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function GetOpenArea(ByVal elem As Element, ByRef colFace As Collection) As Double
        If colFace Is Nothing Then colFace = New Collection
        ' Needs a location curve; any other element returns 0 with colFace only created. baseLine
        ' is later cast to Line, so the location curve is expected to be straight.
        If Not TypeOf elem.Location Is LocationCurve Then
            Return 0
        End If

        Dim baseLine As Curve = CType(elem.Location, LocationCurve).Curve
        Dim pt1 As XYZ = baseLine.GetEndPoint(0)    '直线的两个端点
        Dim pt2 As XYZ = baseLine.GetEndPoint(1)
        GetOpenArea = 0
        Dim solids As SolidArray = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        Dim faces As FaceArray = CalcGeometry3D.GetSolidsFaces(solids)
        Dim TmpFace As Face = Nothing    '记录最大的面
        For Each tmpface2 As Face In faces
            ' Each face is cast to PlanarFace, so the element's solids are expected to have planar
            ' faces only.
            Dim TmpXYZ As XYZ = CType(tmpface2, PlanarFace).ComputeNormal(New UV(0.5, 0.5)) '返回的面上的法向量
            If TmpXYZ.AngleTo(XYZ.BasisZ) < PRECISION Then  '和z轴平行，是脚下的面
                ' Upward faces are returned in colFace but add nothing to the area.
                colFace.Add(tmpface2)
            ElseIf Math.Abs(TmpXYZ.AngleTo(XYZ.BasisZ) - Math.PI) >= PRECISION Then  '不和z轴反向平行
                ' AndAlso binds tighter than OrElse, so a face qualifies when it is clear of the
                ' line (no crossing, and both endpoints at least 2 away) or when its normal is not
                ' along the line. Only faces that touch the line and face along it are excluded.
                If Not CalcGeometry3D.IsCurveFaceIntersect(baseLine, tmpface2) AndAlso
                        CalcGeometry3D.CalcPointToFaceDistance(tmpface2, pt1) >= 2 AndAlso
                        CalcGeometry3D.CalcPointToFaceDistance(tmpface2, pt2) >= 2 OrElse
                   (Math.Abs(TmpXYZ.AngleTo(CType(baseLine, Line).Direction)) >= PRECISION AndAlso
                    Math.Abs(TmpXYZ.AngleTo(CType(baseLine, Line).Direction) - Math.PI) >= PRECISION) Then  '不和直线相交，或法向量和直线方向不平行
                    ' The largest qualifying face is held back; all other qualifying faces are
                    ' summed and returned in colFace.
                    If TmpFace Is Nothing Then
                        TmpFace = tmpface2
                    ElseIf TmpFace.Area < tmpface2.Area Then    '取面积大的面，因为侧面在立面上的投影比踏步面的投影大
                        colFace.Add(TmpFace)
                        GetOpenArea = GetOpenArea + TmpFace.Area
                        TmpFace = tmpface2
                    Else
                        GetOpenArea = GetOpenArea + tmpface2.Area
                        colFace.Add(tmpface2)
                    End If

                End If
            End If
        Next
        ' Converts ft² to mm²; the largest qualifying face is not included.
        GetOpenArea = GetOpenArea * 304.8 * 304.8

    End Function
    ''' <summary>获取休息平台的侧面的面积，一般工程，所选择的做法不分上下跑的面积，即太简洁，也不分层
    '''将梯段和显示平台的所有面给出，这些面和wallarea比都非共面垂直，和地面面积不垂直，但是要取在两个端点上高度0-2的面</summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function GetSideArea(ByVal elem As Element, ByRef colFace As Collection) As Double
        If colFace Is Nothing Then colFace = New Collection
        If Not TypeOf elem.Location Is LocationCurve Then
            Return 0
        End If
        ' baseLine is cast to Line in the face test, so a straight location line is required here
        ' too.
        Dim baseLine As Curve = CType(elem.Location, LocationCurve).Curve
        Dim pt1 As XYZ = baseLine.GetEndPoint(0)
        Dim pt2 As XYZ = baseLine.GetEndPoint(1)
        GetSideArea = 0
        '如果是有倾斜度的平台，实际上不准确，最高的面可能在底面的背面，但是结果是能消除背面的面，但出现问题的概率很低，因为很少有角度非常大的
        Dim solids As SolidArray = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        Dim faces As FaceArray = CalcGeometry3D.GetSolidsFaces(solids)
        ' No face is held back here: every face passing all three tests is summed. It must not be
        ' horizontal, must touch the location line (crossing it, or with either endpoint within 2
        ' of the face), and must have its normal along the line. These are the non-horizontal
        ' faces that GetOpenArea's test rejects.
        For Each tmpface2 As Face In faces
            Dim TmpXYZ As XYZ = CType(tmpface2, PlanarFace).ComputeNormal(New UV(0.5, 0.5)) '返回的面上的法向量
            If (TmpXYZ.AngleTo(XYZ.BasisZ) >= PRECISION AndAlso Math.Abs(TmpXYZ.AngleTo(XYZ.BasisZ) - Math.PI) >= PRECISION) AndAlso           '不和z轴平行
               (CalcGeometry3D.IsCurveFaceIntersect(baseLine, tmpface2) OrElse       '面和直线相交,
               CalcGeometry3D.CalcPointToFaceDistance(tmpface2, pt1) < 2 OrElse      '或平台的两个端点在面上
               CalcGeometry3D.CalcPointToFaceDistance(tmpface2, pt2) < 2) AndAlso
            (Math.Abs(TmpXYZ.AngleTo(CType(baseLine, Line).Direction)) < PRECISION OrElse
            Math.Abs(TmpXYZ.AngleTo(CType(baseLine, Line).Direction) - Math.PI) < PRECISION) Then  '直线和面的法向量平行
                GetSideArea = GetSideArea + tmpface2.Area
                colFace.Add(tmpface2)
            End If
        Next
        GetSideArea = GetSideArea * 304.8 * 304.8

    End Function

    ''' <summary>计算指定面和柱子的扣减加回面积</summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Function GetIntersectPoleArea(curEle As Element, colFace As Collection, colPole As Collection) As Double
        ' With no columns there is nothing to add back, and 0 is returned at once.
        If colPole Is Nothing OrElse colPole.Count = 0 Then
            GetIntersectPoleArea = 0
            Exit Function
        End If

        ' The element's fine-detail solids are merged into one; if that gives Nothing, a single
        ' medium-detail solid is used instead. Each column gets the same fallback.
        Dim curSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        If curSolid Is Nothing Then
            curSolid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
        End If
        ' Two slots per column: the even index holds the element–column intersection and the next
        ' odd index holds the column solid. E.g. with 3 columns the array has 6 slots, and column
        ' 2 fills slots 2 and 3.
        Dim singleSolid(colPole.Count * 2 - 1) As Solid
        For i = 1 To colPole.Count
            Dim poleSoild As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(colPole(i), False, ViewDetailLevel.Fine))

            If poleSoild Is Nothing Then
                poleSoild = CalcGeometry3D.GetSolid(colPole(i), ViewDetailLevel.Medium)
            End If

            Dim interSolid As Solid = Intersect.GetIntersectSolid(curSolid, poleSoild)
            singleSolid((i - 1) * 2) = interSolid
            singleSolid((i - 1) * 2 + 1) = poleSoild
        Next
        ' Faces of all intersection and column solids together form the candidate add-back faces.
        Dim colFace2 As FaceArray = CalcGeometry3D.GetSolidsFaces(singleSolid)

        GetIntersectPoleArea = 0
        ' For each given face, the candidates kept are planar faces parallel to it (normal angle 0
        ' or π within PRECISION) and less than 1 away from it, i.e. lying in or beside its plane.
        For Each theFace As Face In colFace
            Dim nTemNormal As XYZ = theFace.ComputeNormal(New UV(0.5, 0.5))
            Dim colPlusFace As New Collection
            For Each theFace2 As Face In colFace2
                If TypeOf theFace2 Is PlanarFace Then
                    Dim nNm As XYZ = theFace2.ComputeNormal(New UV(0.5, 0.5))
                    '两面的外法线平行，则两个面平行
                    Dim ntem As Double = nTemNormal.AngleTo(nNm)
                    If Math.Abs(ntem) < PRECISION OrElse Math.Abs(ntem - (System.Math.PI)) < PRECISION Then '平行 0度或180
                        If CalcGeometry3D.CalcFaceToFaceDistance(theFace, theFace2) < 1 Then
                            colPlusFace.Add(theFace2)
                        End If
                    End If
                End If
            Next
            If colPlusFace.Count > 0 Then


                '转换图形
                Dim newAxisX As Line = Nothing
                Dim newAxisY As Line = Nothing
                Dim newxRef As Double = 0
                Dim newyRef As Double = 0
                Dim newXYZRef As String = "XYZ"
                ' A local 2D frame is built on the given face. The face and all its candidates are
                ' projected with the same axes and references, so their outlines are comparable.
                Call CalcGeometry3D.GetRelativeCoordinate(theFace, newAxisX, newAxisY, _
                        newxRef, newyRef, newXYZRef)

                Dim colFaceGraphy As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(theFace, newAxisX, newAxisY, newXYZRef, newyRef, newxRef)
                If Not colFaceGraphy Is Nothing Then
                    '将柱子的面都能转到踢面的平面上，所以不用根据法向量设置转换
                    Dim CrossObj As New Collection
                    For Each theFace2 As Face In colPlusFace
                        Dim curPlusGraphy As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(theface2, newAxisX, newAxisY, newXYZRef, newyRef, newxRef)
                        If Not curPlusGraphy Is Nothing Then
                            ' Candidates with zero projected area, or not overlaying the face
                            ' outline, are dropped. The rest become overlay objects with id 0 and
                            ' a 0–1 height band, while the face itself carries the element id.
                            If curPlusGraphy.CalcArea <> 0 AndAlso
                                  GraphicsMathLib.OverlayClass.IsOverGraphy1(curPlusGraphy, colFaceGraphy) Then
                                Dim theTemOverObj As New OverObjClass
                                theTemOverObj.obj = curPlusGraphy
                                theTemOverObj.id = 0
                                theTemOverObj.upHeight = 1
                                theTemOverObj.downHeight = 0
                                CrossObj.Add(theTemOverObj)
                            End If
                        End If
                    Next
                    If CrossObj.Count <> 0 Then
                        Dim curPlusObj As New OverObjClass  '相交面的信息
                        curPlusObj.obj = colFaceGraphy
                        curPlusObj.id = curEle.Id.IntegerValue
                        curPlusObj.upHeight = 1
                        curPlusObj.downHeight = 0
                        Dim returnColObj As Collection = Nothing
                        ' GetOverObjs resolves the overlap between the face outline and the
                        ' candidates. The areas of the returned pieces are summed in the units of
                        ' the projected graphics, with no mm² conversion here.
                        Call GetOverObjs(curPlusObj, CrossObj, returnColObj)
                        If Not returnColObj Is Nothing AndAlso returnColObj.Count > 0 Then
                            Dim i As Integer
                            For i = 1 To returnColObj.Count
                                Dim theOverObj As OverObjClass = returnColObj(i)
                                GetIntersectPoleArea = GetIntersectPoleArea + theOverObj.obj.CalcArea
                            Next

                        End If
                    End If
                End If
            End If
        Next

    End Function
    ''' <summary>获取面与柱子和坡道的相交面积</summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub GetStepIntersectArea(curEle As Element, colFace As Collection, _
                            colInterPole As Collection, ByRef colInterRampway As Collection, _
                            ByRef poleArea As Double, ByRef rampwayArea As Double, calcItem As String, ByRef col3DCheckId As Collection)
        ' Runs only when there is at least one column or ramp; otherwise poleArea and rampwayArea
        ' keep the values the caller passed. They are only ever added to here, never reset.
        If (Not colInterPole Is Nothing AndAlso colInterPole.Count <> 0) OrElse
            (Not colInterRampway Is Nothing AndAlso colInterRampway.Count <> 0) Then
            Dim curSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
            If curSolid Is Nothing Then
                curSolid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
            End If
            '获取与柱子相交的实体和分离后的实体
            Dim unionSolidInfo As Solid = curSolid
            Dim colUnionSolid As New Collection '所有的立体实体（柱子和自身的分离后的实体）
            Dim colColumnInterSolid As New List(Of SolidInfo)
            Dim colInterSolidDiff As New List(Of SolidInfo)
            Dim colInterSolid As New List(Of SolidInfo)
            ' Splits the element's solid against the columns into intersecting and difference
            ' parts. colUnionSolid is shared by this call and the ramp call below, and is later
            ' passed to AddErrorInfo.
            Call GetInterAndDiffSolid(unionSolidInfo, colInterPole, colColumnInterSolid, colInterSolidDiff, colUnionSolid, False)

            Dim colInterSolidDiff1 As New List(Of SolidInfo)
            Dim colInterSolid1 As New List(Of SolidInfo)
            Dim colColumnInterSolid1 As New List(Of SolidInfo) '与坡道相交的实体
            Call GetInterAndDiffSolid(unionSolidInfo, colInterRampway, colColumnInterSolid1, colInterSolidDiff1, colUnionSolid, False)

            '分别计算面积与坡道和柱子的相交面积

            Dim theLine1 As Line = Nothing
            Dim theLine2 As Line = Nothing
            Dim theXYZ1 As XYZ = Nothing
            Dim theXYZ2 As XYZ = Nothing
            Dim theXYZ3 As XYZ = Nothing
            Dim RefX As Double = 0
            Dim RefY As Double = 0
            Dim RefXYZ As String = "XYZ"
            Dim newACI As New MTJClass.AxisInformation
            ' Makes the intersection solids for non-planar faces get built only once, on the first
            ' such face, and reused after that.
            Dim bIsInterColumnSolid = True
            Dim theTmpFace As Face = Nothing

            For Each theTmpFace In colFace
                If TypeOf theTmpFace Is PlanarFace Then
                    ' A planar face counts as horizontal when its normal's Z is within PRECISION
                    ' of +1 or −1; horizontal faces are projected without the local frame.
                    Dim bIsHerizonFace As Boolean = False
                    '坡道分段面：法向量为z
                    If Math.Abs(theTmpFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                        Math.Abs(theTmpFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then '向上或向下都算水平面，常扣减的平台都向下
                        bIsHerizonFace = True
                    End If
                    ' The face's local frame is stored in newACI. A face for which
                    ' GetRelativeCoordinate returns False is skipped entirely.
                    If CalcGeometry3D.GetRelativeCoordinate(theTmpFace, theLine1, theLine2, theXYZ1, theXYZ2, theXYZ3, RefXYZ) Then
                        newACI.axisX = theLine1
                        newACI.axisY = theLine2
                        newACI.originPt = theXYZ1
                        newACI.vectorX = theXYZ2
                        newACI.vectorY = theXYZ3
                        newACI.yRef = RefY
                        newACI.xRef = RefX
                        newACI.xyzRef = RefXYZ
                        Dim colFaceGraphy() As GraphicsWithHole = Nothing
                        If bIsHerizonFace Then
                            Call CalcTransform.TransformFaceToAreaGraphy(theTmpFace, colFaceGraphy)
                        Else
                            Call CalcTransform.TransformFaceToAreaGraphy(theTmpFace, newACI, colFaceGraphy)
                        End If
                        If Not colFaceGraphy Is Nothing Then
                            '梯段的面已转成边界法线方向的面， 后面转换的PLUS面的区域要算通过theFaceOrigin的面
                            '法线方向转换的面
                            For Each theGraphyWithHole As GraphicsWithHole In colFaceGraphy
                                ' Both calls below receive colPlusFace1, with priority 1 for
                                ' column faces and 2 for ramp faces, so a single overlay pass
                                ' covers both.
                                Dim colPlusFace1 As List(Of BasicOverObjClass1) = Nothing
                                '默认法向量不记录，区分面时记录法向量
                                Call GetAreaGraphyParam(theGraphyWithHole, theTmpFace, bIsHerizonFace, _
                                           colInterSolidDiff, colColumnInterSolid, newACI, 1, colPlusFace1)
                                '获取与坡道相交的实体面
                                Call GetAreaGraphyParam(theGraphyWithHole, theTmpFace, bIsHerizonFace, _
                                           colInterSolidDiff1, colColumnInterSolid1, newACI, 2, colPlusFace1)
                                '获取切面和立面相交的信息
                                If Not colPlusFace1 Is Nothing AndAlso colPlusFace1.Count <> 0 Then
                                    ' The face region itself gets priority 0, so it never lands in
                                    ' either total below.
                                    Dim theGraphyPlusOverObj As New BasicOverObjClass1
                                    theGraphyPlusOverObj.priority = 0
                                    theGraphyPlusOverObj.obj = theGraphyWithHole


                                    Dim colCrossObj As List(Of BasicOverObjClass) = Nothing
                                    Call GetModuleOverObj(theGraphyPlusOverObj, colPlusFace1, colCrossObj)


                                    If Not colCrossObj Is Nothing AndAlso colCrossObj.Count <> 0 Then

                                        For Each theboj As BasicOverObjClass In colCrossObj
                                            ' Areas are divided by 1000 twice, e.g. 2,500,000
                                            ' becomes 2.5, which is mm² to m² when the graphics
                                            ' are in mm.
                                            Dim temArea As Double = theboj.obj.CalcArea / 1000 / 1000
                                            ' Pieces are routed by priority: 1 to poleArea, 2 to
                                            ' rampwayArea. Any other priority is ignored.
                                            Select Case theboj.priority
                                                Case 1  '柱子
                                                    poleArea = poleArea + temArea
                                                Case 2  '坡道
                                                    rampwayArea = rampwayArea + temArea
                                            End Select
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If
                Else        '斜的面不只和柱子和坡道处相交，所以底面的面积去掉所有的跟柱子坡道相交的面积
                    ' Non-planar faces are measured against the whole column and ramp intersection
                    ' solids, which are built on the first such face and reused for the rest.
                    If bIsInterColumnSolid Then
                        colInterSolid = GetInterSolid(colInterPole, unionSolidInfo, colUnionSolid, False)
                        colInterSolid1 = GetInterSolid(colInterRampway, unionSolidInfo, colUnionSolid, False)
                        '柱子在坡道边，所以不用分坡道，如果是需要扣减柱子和楼陶的面积，则需要区分，否则合起来算就行了
                        bIsInterColumnSolid = False
                    End If

                    ' GetNeedSubArea gives the part of this face to subtract for the given
                    ' intersection solids, added directly to each total.
                    poleArea = poleArea + GetNeedSubArea(theTmpFace, colInterSolid, True)
                    rampwayArea = rampwayArea + GetNeedSubArea(theTmpFace, colInterSolid1, True)

                End If



            Next
            ' After all faces are processed, the solids collected in colUnionSolid are passed with
            ' calcItem to AddErrorInfo for this element.
            Call AddErrorInfo(curEle, colUnionSolid, calcItem)

        End If
    End Sub
    
End Class
