' Computes girder face areas around the current element curEle. Each girder whose solid touches
' curEle is reduced to chosen faces, and the pieces of those faces that fall in a solid built from
' curEle and zcdheight are measured. Getgirderface picks the faces, either through
' GetPolygonGirderMBLength or through the midline-based GetPolygonGirderMBLength2 or
' GetPolygonGirderMBLength3. getGirderArea measures side faces after setting aside parts shared
' with piles, walls, floors and other girders. getGirderlowestArea measures the downward face and
' moves a length-weighted share into nowallgirderArea where parallel walls overlap the girder.
' Both read class fields (curEle, colGirder, colWall, CurGraphy, m_doc, m_app), record ids in
' col3DCheckId, and add to ByRef totals rather than resetting them.
Imports System.Collections.ObjectModel
Imports System.Windows.Documents
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports CADLib
Imports CADLib.GraphicsBlock
Imports CPTCalc.[Structure]
Imports CptLib
Imports GraphicsMathLib
Imports GraphicsMathLib.MathGraphy

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Fills listSideFace and lowestFace for one girder by handing off to one of three face-sorting
    ''' routines. Faces are appended, not cleared, so each caller passes a fresh list. If no solid
    ''' can be extracted, the method returns and leaves both outputs untouched.
    ''' </summary>
    Public Sub Getgirderface(ByVal elem As Element, ByRef listSideFace As List(Of Face), ByRef lowestFace As Face)
        Dim s As Solid = CalcGeometry3D.ExtraSolid(elem)
        If s Is Nothing Then Return
        Dim planef As PlanarFace = Nothing
        Dim planef2 As PlanarFace = Nothing
        ' islanf starts False, so a curve-based element that lacks the parameter read below still
        ' takes the GetPolygonGirderMBLength path.
        Dim islanf As Boolean
        If Not elem.Location Is Nothing AndAlso TypeOf elem.Location Is LocationCurve Then
            Dim flag As Boolean = False
            Dim flag1 As Boolean = False
            UnregularGirder.IsRectGirder(m_doc, elem, flag, flag1, planef, planef2)
            If TypeOf elem Is FamilyInstance Then
                ' The built-in parameter is looked up by its numeric id. Values 1 or 2 keep islanf
                ' False, and any other value sets it True.
                Dim mirrorParam As Parameter = elem.Parameter(CType(-1152362, BuiltInParameter))
                If Not mirrorParam Is Nothing Then
                    If mirrorParam.AsInteger = 1 OrElse mirrorParam.AsInteger = 2 Then
                        islanf = False
                    Else
                        islanf = True
                    End If
                End If
            End If
        End If
        Dim llistSideFace1 As New List(Of Curve)
        Dim mbLine As New List(Of Curve)
        ' Family instances placed along a curve with islanf False are handled entirely by
        ' GetPolygonGirderMBLength. It receives m_app instead of the extracted solid, and the
        ' midline routines below are skipped.
        If TypeOf elem Is FamilyInstance AndAlso Not elem.Location Is Nothing AndAlso TypeOf elem.Location Is LocationCurve AndAlso islanf = False Then
            GetPolygonGirderMBLength(m_app, elem, listSideFace, lowestFace)
            Return
        End If
        ' Every other element gets its midline curves. When GetMidLine1 finds some, faces are
        ' tested against them; otherwise GetPolygonGirderMBLength3 works from the solid alone.
        GetMidLine1(elem, mbLine)
        If mbLine.Count > 0 Then
            GetPolygonGirderMBLength2(elem, s, mbLine, listSideFace, lowestFace)
        Else
            GetPolygonGirderMBLength3(elem, s, listSideFace, lowestFace)
        End If
    End Sub
    '获取梁截面面积
    Public Sub getGirderArea(colGirder1 As Collection, ByRef girderArea As Double, ByVal zcdheight As Double, col3DCheckId As Collection)
        ' Tpsolid is built once from curEle and zcdheight and shared by every girder in the loop.
        ' girderArea is only added to, so whatever value the caller passes in is kept.
        Dim Tpsolid = GetTPSolid(curEle, zcdheight)
        Dim colerrorEleId = New Collection
        ' Girders whose solid does not intersect curEle are skipped and leave both girderArea and
        ' col3DCheckId unchanged.
        For Each eGirder As Element In colGirder1
            '获取桩与实体交集
            If IsSolidIntersect(curEle, eGirder, True) Then
                '获取与桩相交柱体
                Dim girderids = New Collection
                ' girderids holds every girder from the field colGirder except the one being
                ' measured, so that girder is not matched against itself in GetInterAndDiffSolid.
                For Each prevwall As Element In colGirder
                    If Not (prevwall.Id = eGirder.Id) Then
                        girderids.Add(prevwall)
                    End If
                Next
                ' Solids are taken at fine detail and merged into one union, so the boolean
                ' operations below act on the whole girder. A girder with no solids adds nothing.
                Dim solids() As Solid = CalcGeometry3D.GetSolids(eGirder, False, ViewDetailLevel.Fine)
                If solids IsNot Nothing AndAlso solids.Length <> 0 Then
                    '取这一堆墙体的并集
                    Dim havepilesolid As Solid = Intersect.GetUnionSolid(solids)
                    Dim listsolidinfo1 = New List(Of SolidInfo)
                    Dim partsolid As Solid = Nothing
                    ' If this throws, the error is logged against curEle and partsolid stays
                    ' Nothing. It then takes the same path as having no overlap.
                    Try
                        partsolid = Intersect.GetIntersectSolidNotTry(havepilesolid, Tpsolid)
                    Catch ex As Exception
                        CalcLogClass.CptSubErrorlog(curEle, colerrorEleId)
                    End Try
                    ' With no overlap, the whole Tpsolid, tagged with curEle's id, becomes the
                    ' region whose face pieces are counted as priority 5.
                    If partsolid Is Nothing Then
                        listsolidinfo1.Add(New SolidInfo(curEle.Id.IntegerValue, Tpsolid))
                    Else
                        '再求车位切掉柱子剩余的实体
                        Dim havepilesubpartsolid As Solid
                        Try
                            ' The first choice is Tpsolid minus the whole girder. If that throws,
                            ' Tpsolid minus only the overlap partsolid is tried. If that also
                            ' throws, the error is logged. When both fail or return Nothing,
                            ' listsolidinfo1 stays empty and nothing is counted as priority 5 for
                            ' this girder.
                            havepilesubpartsolid = Intersect.GetDifferenceSolidNotTry(Tpsolid, havepilesolid)
                            If havepilesubpartsolid IsNot Nothing Then listsolidinfo1.Add(New SolidInfo(curEle.Id.IntegerValue, havepilesubpartsolid))
                        Catch ex As Exception
                            Try
                                Dim subpartsolid As Solid = Intersect.GetDifferenceSolidNotTry(Tpsolid, partsolid)
                                If subpartsolid IsNot Nothing Then listsolidinfo1.Add(New SolidInfo(curEle.Id.IntegerValue, subpartsolid)) '汽车位与柱子相减后剩下的部分
                            Catch ex1 As Exception
                                CalcLogClass.CptSubErrorlog(curEle, colerrorEleId)
                            End Try
                        End Try
                        Dim solidinfoListPile As New List(Of SolidInfo) '车位实体与桩交集
                        Dim solidinfoListPile1 As New List(Of SolidInfo) '车位实体与桩不相交的部分
                        ' Each call splits the girder union against one group of elements: piles,
                        ' walls, floors, then the other girders. Only the second list of each pair
                        ' goes on to GetAreaGraphyParam below, and every error is logged into the
                        ' same colerrorEleId.
                        GetInterAndDiffSolid(havepilesolid, colPole, solidinfoListPile, solidinfoListPile1, colerrorEleId, False)
                        Dim solidinfoListWall As New List(Of SolidInfo) '车位实体与墙交集
                        Dim solidinfoListWall1 As New List(Of SolidInfo) '车位实体与墙不相交的部分
                        GetInterAndDiffSolid(havepilesolid, colWall, solidinfoListWall, solidinfoListWall1, colerrorEleId, False)
                        Dim solidinfoListFloor As New List(Of SolidInfo) '车位实体与楼板交集
                        Dim solidinfoListFloor1 As New List(Of SolidInfo) '车位实体与楼板不相交的部分
                        GetInterAndDiffSolid(havepilesolid, colFloor, solidinfoListFloor, solidinfoListFloor1, colerrorEleId, False)
                        Dim solidinfoListGirder As New List(Of SolidInfo) '车位实体与梁交集
                        Dim solidinfoListGirder1 As New List(Of SolidInfo) '车位实体与梁不相交的部分
                        GetInterAndDiffSolid(havepilesolid, girderids, solidinfoListGirder, solidinfoListGirder1, colerrorEleId, False) '求交集和不相交部分
                        '取桩截面面积
                        Dim girderfac = New List(Of Autodesk.Revit.DB.Face)
                        Dim lowestFaceoth As Autodesk.Revit.DB.Face = Nothing
                        ' Only the side faces are measured here. The downward face returned in
                        ' lowestFaceoth is the one getGirderlowestArea uses instead.
                        Getgirderface(eGirder, girderfac, lowestFaceoth)
                        For Each facecd In girderfac
                            Dim k As Line = Nothing
                            Dim lowestk As Line = Nothing
                            Dim lowestptz As XYZ = Nothing
                            Dim lowestptx As XYZ = Nothing
                            Dim lowestpty As XYZ = Nothing
                            Dim kangle As Double = 0
                            Dim jangle As Double = 0
                            Dim xyzref As String = "第一点"
                            Dim axis1 As New MTJClass.AxisInformation
                            ' Non-planar faces are skipped, so curved faces collected by
                            ' Getgirderface add no area here.
                            If TypeOf facecd Is PlanarFace Then
                                Dim bl As Boolean = False
                                ' The normal is sampled at UV (0.5, 0.5). A Z component within
                                ' PRECISION of +1 or -1 marks a horizontal face, which is
                                ' flattened directly. Any other face is first mapped into the
                                ' local axes from GetRelativeCoordinate.
                                If Math.Abs(facecd.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(facecd.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                                    bl = True
                                End If
                                '最低面
                                If CalcGeometry3D.GetRelativeCoordinate(facecd, k, lowestk, lowestptz, lowestptx, lowestpty, xyzref) Then
                                    axis1.axisX = k
                                    axis1.axisY = lowestk
                                    axis1.originPt = lowestptz
                                    axis1.vectorX = lowestptx
                                    axis1.vectorY = lowestpty
                                    axis1.yRef = jangle
                                    axis1.xRef = kangle
                                    axis1.xyzRef = xyzref
                                    Dim areaGraphy() As GraphicsWithHole = Nothing
                                    If bl = True Then
                                        CalcTransform.TransformFaceToAreaGraphy(facecd, areaGraphy)
                                    Else
                                        CalcTransform.TransformFaceToAreaGraphy(facecd, axis1, areaGraphy)
                                    End If
                                    If Not areaGraphy Is Nothing AndAlso areaGraphy.Length > 0 Then
                                        For Each graphy In areaGraphy
                                            Dim amLst As List(Of BasicOverObjClass1) = Nothing
                                            ' Each call adds the 2D footprints of one solid group
                                            ' on this face into amLst, tagged 1 for piles, 2 for
                                            ' walls, 3 for floors, 4 for other girders and 5 for
                                            ' the Tpsolid region.
                                            GetAreaGraphyParam(graphy, facecd, bl, solidinfoListPile1, axis1, 1, amLst) '桩
                                            GetAreaGraphyParam(graphy, facecd, bl, solidinfoListWall1, axis1, 2, amLst) '墙
                                            GetAreaGraphyParam(graphy, facecd, bl, solidinfoListFloor1, axis1, 3, amLst) '楼板
                                            GetAreaGraphyParam(graphy, facecd, bl, solidinfoListGirder1, axis1, 4, amLst) '梁
                                            GetAreaGraphyParam(graphy, facecd, bl, listsolidinfo1, axis1, 5, amLst) '基坑
                                            '取剩余的图形
                                            If Not amLst Is Nothing AndAlso amLst.Count > 0 Then
                                                Dim biobj As New BasicOverObjClass1
                                                biobj.priority = 0
                                                biobj.obj = graphy
                                                Dim t As List(Of BasicOverObjClass) = Nothing
                                                ' GetModuleOverObj resolves the face outline, tagged
                                                ' priority 0, against the tagged pieces. Only pieces
                                                ' that come back with priority 5 add to girderArea,
                                                ' but every returned piece's id is recorded.
                                                GetModuleOverObj(biobj, amLst, t)
                                                If Not t Is Nothing AndAlso t.Count > 0 Then
                                                    For Each wall1 In t
                                                        ' CalcArea is divided by 1000 twice, so a piece
                                                        ' measuring 2,500,000 adds 2.5.
                                                        Dim wallarea = wall1.obj.CalcArea / 1000 / 1000
                                                        Select Case wall1.priority
                                                            Case 5
                                                                girderArea += wallarea
                                                        End Select
                                                        ' A VB Collection throws when Add is given a key it
                                                        ' already holds, so the id's string is checked
                                                        ' first. Each id is recorded once, even when several
                                                        ' faces or girders produce it.
                                                        If Not col3DCheckId.Contains(wall1.id.ToString) Then
                                                            col3DCheckId.Add(wall1.id, wall1.id.ToString)
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Sub
    '获取梁截面面积
    Public Sub getGirderlowestArea(colGirder1 As Collection, ByRef wallgirderArea As Double, ByRef nowallgirderArea As Double, ByVal zcdheight As Double, ByVal col3DCheckId As Collection)
        ' Uses the same Tpsolid and intersection steps as getGirderArea, but only other girders
        ' are split off, and the measured face is the girder's downward face rather than its
        ' sides.
        Dim Tpsolid = GetTPSolid(curEle, zcdheight)
        Dim colerrorEleId = New Collection
        For Each eGirder As Element In colGirder1
            ' lowestgirder sums overlap lengths with parallel walls, and lowestgirder1 sums the
            ' girder's own overlay length. Both restart at 0 for each girder.
            Dim lowestgirder As Double = 0
            Dim lowestgirder1 As Double = 0
            ' Holds the running total as it stood before this girder, so the share computed after
            ' the face loop uses only this girder's contribution.
            Dim girderStartArea As Double = wallgirderArea
            '获取桩与实体交集
            If IsSolidIntersect(curEle, eGirder, True) Then
                '获取与桩相交柱体
                Dim girderids = New Collection
                For Each prevwall As Element In colGirder
                    If Not (prevwall.Id = eGirder.Id) Then
                        girderids.Add(prevwall)
                    End If
                Next
                Dim solids() As Solid = CalcGeometry3D.GetSolids(eGirder, False, ViewDetailLevel.Fine)
                If solids IsNot Nothing AndAlso solids.Length <> 0 Then
                    '取这一堆墙体的并集
                    Dim havepilesolid As Solid = Intersect.GetUnionSolid(solids)
                    Dim listsolidinfo1 = New List(Of SolidInfo)
                    Dim partsolid As Solid = Nothing
                    Try
                        partsolid = Intersect.GetIntersectSolidNotTry(havepilesolid, Tpsolid)
                    Catch ex As Exception
                        CalcLogClass.CptSubErrorlog(curEle, colerrorEleId)
                    End Try
                    If partsolid Is Nothing Then
                        listsolidinfo1.Add(New SolidInfo(curEle.Id.IntegerValue, Tpsolid))
                    Else
                        '再求车位切掉柱子剩余的实体
                        Dim havepilesubpartsolid As Solid
                        Try
                            havepilesubpartsolid = Intersect.GetDifferenceSolidNotTry(Tpsolid, havepilesolid)
                            If havepilesubpartsolid IsNot Nothing Then listsolidinfo1.Add(New SolidInfo(curEle.Id.IntegerValue, havepilesubpartsolid))
                        Catch ex As Exception
                            Try
                                Dim subpartsolid As Solid = Intersect.GetDifferenceSolidNotTry(Tpsolid, partsolid)
                                If subpartsolid IsNot Nothing Then listsolidinfo1.Add(New SolidInfo(curEle.Id.IntegerValue, subpartsolid)) '汽车位与柱子相减后剩下的部分
                            Catch ex1 As Exception
                                CalcLogClass.CptSubErrorlog(curEle, colerrorEleId)
                            End Try
                        End Try
                        Dim solidinfoListGirder As New List(Of SolidInfo) '车位实体与梁交集
                        Dim solidinfoListGirder1 As New List(Of SolidInfo) '车位实体与梁不相交的部分
                        GetInterAndDiffSolid(havepilesolid, girderids, solidinfoListGirder, solidinfoListGirder1, colerrorEleId, False) '求交集和不相交部分
                        '取桩截面面积
                        Dim girderfac = New List(Of Autodesk.Revit.DB.Face)
                        Dim lowestFaceoth As Autodesk.Revit.DB.Face = Nothing
                        Getgirderface(eGirder, girderfac, lowestFaceoth)
                        Dim j As Line = Nothing
                        Dim lowestj As Line = Nothing
                        Dim lowestpt1 As XYZ = Nothing
                        Dim lowestpt2 As XYZ = Nothing
                        Dim lowestptz As XYZ = Nothing
                        Dim kangle As Double = 0
                        Dim jangle As Double = 0
                        Dim xyzref As String = "第一点"
                        Dim axis1 As New MTJClass.AxisInformation
                        '最低面
                        If TypeOf lowestFaceoth Is PlanarFace Then
                            Dim bl As Boolean = False
                            If Math.Abs(lowestFaceoth.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(lowestFaceoth.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                                bl = True
                            End If
                            If CalcGeometry3D.GetRelativeCoordinate(lowestFaceoth, j, lowestj, lowestpt1, lowestpt2, lowestptz, xyzref) Then
                                axis1.axisX = j
                                axis1.axisY = lowestj
                                axis1.originPt = lowestpt1
                                axis1.vectorX = lowestpt2
                                axis1.vectorY = lowestptz
                                axis1.yRef = jangle
                                axis1.xRef = kangle
                                axis1.xyzRef = xyzref
                                Dim areaGraphy() As GraphicsWithHole = Nothing
                                If bl = True Then
                                    CalcTransform.TransformFaceToAreaGraphy(lowestFaceoth, areaGraphy)
                                Else
                                    CalcTransform.TransformFaceToAreaGraphy(lowestFaceoth, axis1, areaGraphy)
                                End If
                                If Not areaGraphy Is Nothing Then
                                    Dim wallobjs() As GraphicsBlock = Nothing
                                    Dim girderobjs() As GraphicsBlock = Nothing
                                    ' cadobj0 is built from the girder's area and componentobj0 is
                                    ' its line graphy. girderobjs receives the result of
                                    ' overlaying componentobj0 with CurGraphy.
                                    Dim cadobj0 = BaseGraphy.ConstructGirderAreaObj(eGirder)
                                    Dim componentobj0 = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, eGirder)
                                    Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, componentobj0, CurGraphy, girderobjs)
                                    ' Only walls whose line graphy IsParallelObj reports as
                                    ' parallel to the girder's are used. Each piece from
                                    ' overlaying with CurGraphy is overlaid again with cadobj0,
                                    ' and the lengths of the results are summed into lowestgirder.
                                    For Each wall As Element In colWall
                                        Dim componentobj = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)
                                        If LayerObjectClass.IsParallelObj(componentobj, componentobj0) Then
                                            Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, componentobj, CurGraphy, wallobjs)
                                            If wallobjs IsNot Nothing Then
                                                For Each g In wallobjs
                                                    Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, g, cadobj0, wallobjs)
                                                    If wallobjs IsNot Nothing Then
                                                        For Each gr In wallobjs
                                                            lowestgirder += gr.CalcLen
                                                        Next
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                    '梁与墙相交取梁与墙的长宽
                                    If girderobjs IsNot Nothing Then
                                        ' lowestgirder1, the total length of the girder overlay
                                        ' pieces, is the denominator of the share below.
                                        For Each gr In girderobjs
                                            lowestgirder1 += gr.CalcLen
                                        Next
                                    End If
                                    For Each itemgraphy In areaGraphy
                                        Dim amLst As List(Of BasicOverObjClass1) = Nothing
                                        ' Here priority 1 marks the other-girder pieces and 2
                                        ' marks the Tpsolid region, so only pieces resolved as
                                        ' priority 2 add to wallgirderArea.
                                        GetAreaGraphyParam(itemgraphy, lowestFaceoth, bl, solidinfoListGirder1, axis1, 1, amLst) '梁
                                        GetAreaGraphyParam(itemgraphy, lowestFaceoth, bl, listsolidinfo1, axis1, 2, amLst) '基坑
                                        '取剩余的图形
                                        If Not amLst Is Nothing AndAlso amLst.Count > 0 Then
                                            Dim biobj As New BasicOverObjClass1
                                            biobj.priority = 0
                                            biobj.obj = itemgraphy
                                            Dim t As List(Of BasicOverObjClass) = Nothing
                                            GetModuleOverObj(biobj, amLst, t)
                                            If Not t Is Nothing AndAlso t.Count > 0 Then
                                                For Each wall1 In t
                                                    ' Uses the same division by 1000 twice as
                                                    ' getGirderArea, so 6,000,000 becomes 6.0.
                                                    Dim wallarea = wall1.obj.CalcArea / 1000 / 1000
                                                    Select Case wall1.priority
                                                        Case 2
                                                            wallgirderArea += wallarea
                                                    End Select
                                                    ' Applies the same once-per-id guard as
                                                    ' getGirderArea, since the same col3DCheckId may be
                                                    ' shared across calls.
                                                    If Not col3DCheckId.Contains(wall1.id.ToString) Then
                                                        col3DCheckId.Add(wall1.id, wall1.id.ToString)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                    ' A girder with no parallel-wall overlap, or with zero overlay
                                    ' length of its own, keeps all of its area in wallgirderArea
                                    ' and adds nothing to nowallgirderArea.
                                    If lowestgirder1 > 0 AndAlso lowestgirder > 0 Then
                                        ' Example: with this girder's area at 6.0, 3000 of wall
                                        ' overlap and a 12000 girder length, this adds 6.0 × 3000
                                        ' / 12000 = 1.5. Only the area this girder added to
                                        ' wallgirderArea is used.
                                        nowallgirderArea += (wallgirderArea - girderStartArea) * (lowestgirder / lowestgirder1)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' The whole of nowallgirderArea is subtracted, including any value it held on entry. For
        ' example, a total of 6.0 with a share of 1.5 leaves 4.5.
        wallgirderArea = wallgirderArea - nowallgirderArea
    End Sub
    '水平方向梁与墙的长宽
    Public Sub GetPolygonGirderMBLength2(elem As Element, s As Solid, listCurve As List(Of Curve), ByRef listSideFace As List(Of Face), ByRef lowestFace As Face)
        ' Sorts the solid's faces for the midline path. The downward planar face goes to
        ' lowestFace, upward-facing planar faces and planar faces lying on the midline are
        ' dropped, and all other faces are appended to listSideFace.
        If s Is Nothing Then Exit Sub
        ' Each midline curve is reduced to its two end points in a LineInfo. Only spt and ept are
        ' used in the test below, so a curved segment is judged by its ends alone.
        Dim collineinfo = New Collection
        For Each el In listCurve
            Dim linex As New LineInfo
            Dim pt1 As XYZ = el.GetEndPoint(0)
            Dim pt2 As XYZ = el.GetEndPoint(1)
            linex.spt = pt1
            linex.ept = pt2
            linex.orgin = (pt1 + pt2) / 2
            linex.direction = (pt1 - pt2)
            collineinfo.Add(linex)
        Next
        '获取桩面的最低高程
        Dim lowestz As Double = Integer.MinValue
        '获取桩实体的所有侧面面集合
        For Each fac As Face In s.Faces
            If TypeOf fac Is PlanarFace Then
                Dim pfac = CType(fac, PlanarFace)
                Dim InverseNorVec As XYZ = CType(fac, PlanarFace).ComputeNormal(New UV(0.5, 0.5))
                ' Faces whose normal is within 45 degrees of +Z count as top faces and never
                ' become side faces.
                If InverseNorVec.AngleTo(XYZ.BasisZ).ToDeg < 45 Then
                    Dim pt12 = fac.Evaluate(New UV(0.5, 0.5))
                    If Not (Math.Abs(pt12.Z - lowestz) < PRECISION) AndAlso pt12.Z > lowestz Then
                        lowestz = pt12.Z
                    End If
                ElseIf Math.Abs(InverseNorVec.Z + 1) < PRECISION Then
                    Dim pt1 = fac.Evaluate(New UV(0.5, 0.5))
                    lowestFace = fac
                Else
                    Dim flag As Boolean = False
                    For Each lin1 In collineinfo
                        '点到面的距离
                        Dim dist As Double = CalcGeometry3D.CalcPointToFaceDistance(pfac, CType(lin1, LineInfo).orgin + XYZ.BasisZ * pfac.Origin.Z)
                        '如果梁中线段两个端点到fac的距离差最大值小于0.0001，则认为fac平行于梁轴
                        If CalcGeometry3D.GetPointToPlanarFace(CType(lin1, LineInfo).spt, pfac) < 0.0001 AndAlso CalcGeometry3D.GetPointToPlanarFace(CType(lin1, LineInfo).ept, pfac) < 0.0001 Then
                            flag = True
                            Exit For
                        End If
                    Next
                    '侧面不经过梁中线时加入侧面集合
                    If flag = False Then
                        listSideFace.Add(fac)
                    End If
                End If
            Else
                ' Non-planar faces, such as curved sides, are always kept, without the top-face or
                ' midline tests.
                listSideFace.Add(fac)
            End If
        Next
    End Sub
End Class
