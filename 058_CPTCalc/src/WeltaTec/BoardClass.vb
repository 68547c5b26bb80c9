' Builds the plan-area outlines that are set against a slab, each tagged with a top and bottom
' height in millimetres. GetLevelAreaGraphy screens candidate slabs, framing and column, wall and
' beam entries against the slab's area, height and holes, and returns LevelAreaGraphy items; the
' candidates' own holes go to a separate ByRef collection. GetZcUpHeight and GetZcUpHeightQD
' choose a height according to a calculation-method setting. GetJSJParam turns sump-pit solids
' into outer outlines and hole outlines. GetDGParam slices a building-floor solid into stacked
' height bands. Besides the inherited m_doc, m_app and curEle, the methods read the fields Ply,
' UpHeight and DownHeight, so those must be set before GetZcUpHeight, GetZcUpHeightQD or
' GetJSJParam is called.
Option Explicit On
Imports CPTCalc
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports CadLib.CadCore
Imports GraphicsMathLib
Imports RevitCXConversionLib.CalcGeometry3D
Imports RevitCXConversionLib.CalcTransform
Imports CadLib.Geometry
Imports ComponentLib
Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Imports Graphics2DLib.Graphics2D
Imports VB = Microsoft.VisualBasic

Namespace Global.WeltaTec
Partial Public Class BoardClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Slab thickness. GetZcUpHeight and GetZcUpHeightQD divide it by the slope coefficient and
    ''' halve it to offset from the slab's mid-height.
    ''' </summary>
    Dim Ply As Double
    ''' <summary>
    ''' Top height of the current slab. It is used as the upper bound in the height-range choices
    ''' and in the sump-pit overlap test.
    ''' </summary>
    Dim UpHeight As Integer
    ''' <summary>
    ''' Bottom height of the current slab, paired with UpHeight.
    ''' </summary>
    Dim DownHeight As Integer

    ''' <summary>
    ''' 获取层面积图元
    ''' </summary>
    ''' <param name="host">本层顶的板</param>
    ''' <param name="xs">当前面积系数</param>
    ''' <param name="areaGraphy">扣除属性面积之后的面积图元</param>
    ''' <param name="poleWallGirderAreaParam">柱墙梁面积图元属性集合</param>
    ''' <param name="colCrossFloor">本顶板可能存在开洞的板集合</param>
    ''' <param name="colFloorHoleLevelGraphy">板开洞在本层结果集合</param>
    ''' <returns></returns>
    Public Function GetLevelAreaGraphy(ByVal host As Element, ByVal xs As Double, ByVal areaGraphy As GraphicsBlock,
    ByVal poleWallGirderAreaParam As VB.Collection, ByVal colCrossFloor As VB.Collection,
    ByRef colFloorHoleLevelGraphy As VB.Collection) As VB.Collection

        ' The result starts empty. When there are no candidate slabs, the method returns before
        ' colFloorHoleLevelGraphy is reset. The column, wall and beam entries are then not added
        ' either.
        GetLevelAreaGraphy = New VB.Collection
        If IsNothing(colCrossFloor) OrElse colCrossFloor.Count = 0 Then
            Return GetLevelAreaGraphy
        End If

        colFloorHoleLevelGraphy = New VB.Collection
        Dim hostUpHeight As Double = 0
        Dim hostDownHeight As Double = 0
        ' These absolute heights of host are the reference for the bottom-height filter and the
        ' crossing test further down.
        GetBoardAbsoluteUDHeight(m_doc, host, hostUpHeight, hostDownHeight)
        ' These are the holes of curEle, not of host. Any candidate, candidate hole or column,
        ' wall or beam entry for which IsFullContain(hole, item) is true is dropped.
        Dim arrHoleObjs() As GraphicsBlock = GetBoardHoleObjs(m_doc, m_app, curEle)
        Dim isCrossHole As Boolean = False
        Dim temp As New GriderClass
        '循环层顶板可能存在开洞的板，并判断板是否与当前板扣除面积图元有交集
        If Not IsNothing(colCrossFloor) AndAlso colCrossFloor.Count > 0 Then
            For Each floorElem As Element In colCrossFloor
                ' A coefficient of 1 marks a flat or one-way slab. Family instances keep 1 and
                ' pass only if their solids intersect curEle. Other elements take their
                ' coefficient from GetBoardXS.
                Dim floorPly As Double = 1
                If Not TypeOf floorElem Is FamilyInstance Then
                    floorPly = GetBoardXS(floorElem.Document, m_app, floorElem, False)
                Else
                    If Not Intersect.IsSolidIntersect(curEle, floorElem) Then Continue For
                End If

                ' When the current coefficient xs is not 1 (a sloped slab), flat candidates are
                ' skipped, so a sloped slab is compared only with sloped candidates.
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(floorPly - 1) < 0.0001 Then
                    Continue For
                End If
                Dim floorUpHeight As Integer = 0
                Dim floorDownHeight As Integer = 0
                ' Flat candidates take their heights from the floor or framing routines. Any other
                ' category leaves both heights at 0.
                If Math.Abs(floorPly - 1) < 0.0001 Then  '全板、单向板范围
                    If TypeOf floorElem Is Floor Then
                        GetBoardAbsoluteUDHeight(m_doc, floorElem, floorUpHeight, floorDownHeight)
                    ElseIf floorElem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                        ' This routine takes the bottom height before the top height, which is the
                        ' reverse of the argument order used for GetBoardAbsoluteUDHeight.
                        GetQFAbsoluteUDHeight(m_doc, m_app, floorElem, floorDownHeight, floorUpHeight)
                    End If
                Else    '倾斜板范围
                    If Intersect.IsSolidIntersect(curEle, floorElem) Then   '判断扣除板与倾斜板相交
                        Dim hph As Double = GetBoardPlyByType(m_doc, floorElem)
                        ' The bounding box is taken in the element's owner view. For a model
                        ' element with no owner view, this gives the model extents. The values are
                        ' then converted from feet to millimetres.
                        Dim l As BoundingBoxXYZ = floorElem.BoundingBox(m_doc.GetElement(floorElem.OwnerViewId))
                        Dim paraUH As Double = l.Max.Z * 304.8
                        Dim paraDH As Double = l.Min.Z * 304.8
                        If hph = 0 Then
                            floorUpHeight = CInt((paraUH)) : floorDownHeight = CInt((paraDH))
                        Else
                            ' This builds a band of thickness hph centred on the box's mid-height.
                            ' Example: box from 2700 to 3300 with hph 200 gives top (6000+200)/2 =
                            ' 3100 and bottom (6000-200)/2 = 2900.
                            floorUpHeight = CInt((paraUH + paraDH + hph) / 2) : floorDownHeight = CInt((paraUH + paraDH - hph) / 2)
                        End If
                    Else
                        Continue For
                    End If
                End If
                Dim z As Double = GetBoardPlyByType(m_doc, floorElem)
                ' Candidates whose bottom is at or above the host's rounded bottom are skipped.
                ' With equal bottoms, only a candidate whose Id is greater than host's goes on.
                ' Example: both bottoms at 3000, host Id 400. A candidate with Id 500 proceeds;
                ' one with Id 300 is skipped.
                If floorDownHeight >= Math.Round(hostDownHeight) AndAlso (Math.Round(hostDownHeight) <> floorDownHeight OrElse
                    floorElem.Id.IntegerValue <= host.Id.IntegerValue) Then
                    Continue For
                End If
                ' A candidate is kept if its height range crosses the host's, or if its top
                ' touches the host bottom within 0.00001.
                If IsCross(CInt(hostUpHeight), CInt(hostDownHeight), floorUpHeight, floorDownHeight, 0) OrElse Math.Abs(hostDownHeight - floorUpHeight) < 0.00001 Then    '如果被扣板的底高比将加开洞的板顶高低不是item参数范围，则跳过
                    Dim areaBoardGbc As GraphicsBlock = GetBoardBottomAreaObj(floorElem)    '获取板的面积图元
                    If Not IsNothing(areaBoardGbc) Then
                        ' The candidate's bottom outline must overlap the supplied area outline.
                        ' Otherwise it adds nothing.
                        If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, areaBoardGbc) Then    '被扣板面积图元与当前板扣除面积相交、与item参数范围交集
                            Dim lag As New LevelAreaGraphy
                            ' isCrossHole is set when any hole of curEle fully contains the
                            ' candidate outline. It is reset before each skip, so every test
                            ' starts from False.
                            If Not IsNothing(arrHoleObjs) AndAlso arrHoleObjs.Length > 0 Then
                                For Each obj As GraphicsBlock In arrHoleObjs
                                    If GraphicsMathLib.LayerObjectClass.IsFullContain(obj, areaBoardGbc) Then
                                        isCrossHole = True
                                    End If
                                Next
                            End If
                            If isCrossHole Then
                                isCrossHole = False
                                Continue For
                            End If
                            lag.areaGraphy = areaBoardGbc
                            lag.upheight = floorUpHeight
                            lag.downheight = floorDownHeight
                            lag.elem = floorElem
                            ' The candidate's own holes are stored on its entry. Each one is also
                            ' checked below for the separate hole collection.
                            Dim arrFloorHoleObjs() As GraphicsBlock = GetBoardHoleObjs(m_doc, m_app, floorElem) '获取扣除物体中的板自身的开洞
                            lag.holes = arrFloorHoleObjs
                            '板开洞图元添加到返回值中
                            GetLevelAreaGraphy.Add(lag)
                            If Not IsNothing(arrFloorHoleObjs) AndAlso arrFloorHoleObjs.Length > 0 Then
                                '循环各项开洞是否和当前板开洞相交，如相交，则将加开洞的图元添加到板开洞集合
                                For Each gb As GraphicsBlock In arrFloorHoleObjs
                                    ' Each candidate hole that overlaps the area outline becomes
                                    ' its own entry with the candidate's heights. Holes contained
                                    ' in a hole of curEle are skipped, and the Continue moves on
                                    ' to the next hole.
                                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, gb) Then
                                        Dim lahag As New LevelAreaGraphy
                                        If Not IsNothing(arrHoleObjs) AndAlso arrHoleObjs.Length > 0 Then
                                            For Each obj As GraphicsBlock In arrHoleObjs
                                                If GraphicsMathLib.LayerObjectClass.IsFullContain(obj, gb) Then
                                                    isCrossHole = True
                                                End If
                                            Next
                                        End If
                                        If isCrossHole Then
                                            isCrossHole = False
                                            Continue For
                                        End If
                                        lahag.areaGraphy = gb
                                        lahag.upheight = floorUpHeight
                                        lahag.downheight = floorDownHeight
                                        lahag.elem = floorElem
                                        colFloorHoleLevelGraphy.Add(lahag)
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If
        '如果有柱墙梁条形基础集合，也将面积图元添加到返回值中
        If Not IsNothing(poleWallGirderAreaParam) AndAlso poleWallGirderAreaParam.Count > 0 Then
            ' Column, wall and beam entries keep their own heights. They are filtered only by the
            ' hole test against curEle, not by overlap with the area outline or by height.
            For Each op As OverObjClass In poleWallGirderAreaParam
                Dim la As New LevelAreaGraphy
                If Not IsNothing(arrHoleObjs) AndAlso arrHoleObjs.Length > 0 Then
                    For Each obj As GraphicsBlock In arrHoleObjs
                        If GraphicsMathLib.LayerObjectClass.IsFullContain(obj, op.obj) Then
                            isCrossHole = True
                        End If
                    Next
                End If
                If isCrossHole Then
                    isCrossHole = False
                    Continue For
                End If
                la.areaGraphy = op.obj
                la.upheight = op.upHeight
                la.downheight = op.downHeight
                ' The element is looked up again from the integer id stored on the entry.
                la.elem = m_doc.GetElement(New ElementId(op.id))

                GetLevelAreaGraphy.Add(la)
            Next
        End If
    End Function


    ''' <summary>
    ''' 按照计算方法获取高度
    ''' </summary>
    ''' <param name="elem">当前板</param>
    ''' <returns></returns>
    Private Function GetZcUpHeight(ByVal elem As Element, ByVal listLevels As List(Of Element)) As Integer
        ' The method mode comes from the calculation-method setting for hook height. Any
        ' unrecognised mode returns 0.
        Dim method As CalcMethod = GetMethodValue(CalcMethod2PubParamName.弯钩高度.ToString)
        ' The coefficient is taken from curEle, not from elem. The height fields used below
        ' therefore need to describe curEle.
        Dim BoardXS As Double = CDbl(GetBoardXS(m_doc, m_app, curEle, False))
        Select Case method.mode
            Case CalcMethod2ParamMode.上平.ToString    '上平
                If Math.Abs(BoardXS - 1) < 0.00001 Then '不是单向板
                    Return DownHeight
                Else
                    ' For sloped slabs, the result is the mid-height minus half the thickness
                    ' divided by the coefficient. Example: UpHeight 3200, DownHeight 3000, Ply
                    ' 120, coefficient 1.2 gives 3100 - 50 = 3050.
                    Return CInt((DownHeight + UpHeight) / 2 - (Ply / BoardXS / 2))
                End If
            Case CalcMethod2ParamMode.下平.ToString    '下平
                If Math.Abs(BoardXS - 1) < 0.00001 Then '不是单向板
                    Return UpHeight
                Else
                    ' This is the same mid-height with the offset added. With the numbers above it
                    ' gives 3150.
                    Return CInt((DownHeight + UpHeight) / 2 + (Ply / BoardXS / 2))
                End If
            Case CalcMethod2ParamMode.板厚中线.ToString    '板中线
                ' Reads the built-in parameter with this id from the element returned by
                ' Elevation.GetElementElevation, converted from feet to millimetres.
                Return CInt(Elevation.GetElementElevation(m_doc, elem, listLevels).
                            get_Parameter(CType(-1007102, BuiltInParameter)).AsDouble() * 304.8)
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Identical to GetZcUpHeight except that the mode comes from GetMethodQDValue. A change to one
    ''' of the two should be matched in the other.
    ''' </summary>
    Private Function GetZcUpHeightQD(ByVal elem As Element, ByVal listLevels As List(Of Element)) As Integer
        Dim method As CalcMethod = GetMethodQDValue(CalcMethod2PubParamName.弯钩高度.ToString)
        Dim BoardXS As Double = CDbl(GetBoardXS(m_doc, m_app, curEle, False))
        Select Case method.mode
            Case CalcMethod2ParamMode.上平.ToString    '上平
                If Math.Abs(BoardXS - 1) < 0.00001 Then '不是单向板
                    Return DownHeight
                Else
                    Return CInt((DownHeight + UpHeight) / 2 - (Ply / BoardXS / 2))
                End If
            Case CalcMethod2ParamMode.下平.ToString    '下平
                If Math.Abs(BoardXS - 1) < 0.00001 Then '不是单向板
                    Return UpHeight
                Else
                    Return CInt((DownHeight + UpHeight) / 2 + (Ply / BoardXS / 2))
                End If
            Case CalcMethod2ParamMode.板厚中线.ToString    '板中线
                Return CInt(Elevation.GetElementElevation(m_doc, elem, listLevels).
                            get_Parameter(CType(-1007102, BuiltInParameter)).AsDouble() * 304.8)
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' 获取板扣除的集水井相关参数，集水井扣除参数要水平的图元 准备计算净面积
    ''' </summary>
    ''' <param name="elem">当前板</param>
    ''' <param name="colCrossJSJ">层面积中相交的集水井集合</param>
    ''' <param name="colJSJHoleParam">扣除集水井的开洞信息</param>
    ''' <returns></returns>
    Private Function GetJSJParam(ByVal elem As Element, ByVal colCrossJSJ As VB.Collection,
                                 ByRef colJSJHoleParam As VB.Collection) As VB.Collection
        ' Returns Nothing, not an empty collection, when there are no pits. In that case
        ' colJSJHoleParam is left unchanged.
        If IsNothing(colCrossJSJ) OrElse colCrossJSJ.Count = 0 Then Return Nothing

        GetJSJParam = New VB.Collection
        colJSJHoleParam = New VB.Collection
        For Each JSJ As Element In colCrossJSJ
            Dim Solids() As Solid = CalcGeometry3D.GetSolids(JSJ, False, ViewDetailLevel.Fine)
            If IsNothing(Solids) Then Continue For
            Dim unionSolid As Solid = Intersect.GetUnionSolid(Solids) : Dim info As New OtherInfo
            Dim unionBox As BoundingBoxXYZ = unionSolid.GetBoundingBox()
            ' The solid's bounding box is relative to its Transform. Adding the origin's Z gives
            ' model heights, which are then converted to millimetres.
            Dim jsjUpHeight As Double = (unionBox.Max.Z + unionBox.Transform.Origin.Z) * 304.8
            Dim jsjDownHeight As Double = (unionBox.Min.Z + unionBox.Transform.Origin.Z) * 304.8
            ' Pits whose height range does not cross the current slab's UpHeight to DownHeight are
            ' skipped.
            If Not IsCross(CInt(UpHeight), CInt(DownHeight), CInt((jsjUpHeight)), CInt((jsjDownHeight)), 0) Then Continue For     '判断与集水井的高度是否有交集
            Dim faces As FaceArray = unionSolid.Faces
            Dim EA As EdgeArrayArray = Nothing  '循环面得到所有边集
            ' Takes the first face that has at least two edge loops, meaning an outer loop plus at
            ' least one inner loop. If no face has that many, EA keeps the loops of the last face
            ' visited.
            For Each fc As Face In faces
                EA = fc.EdgeLoops
                If Not IsNothing(EA) AndAlso EA.Size >= 2 Then Exit For
            Next
            If IsNothing(EA) Then Continue For
            ' The first pass only finds the largest loop area. The second pass uses it to tell the
            ' outer outline apart from the holes.
            Dim holePolylineAreaMax As Double = 0   '获取开洞的面积最大图元
            For Each edgeArr As EdgeArray In EA
                Dim colCurve As New VB.Collection
                Dim c As Curve = Nothing
                For Each e As Edge In edgeArr
                    c = e.AsCurve
                    ' Only line and arc edges are kept. Other curve types are left out of the
                    ' outline.
                    If TypeOf c Is Line Then
                        colCurve.Add(CType(c, Line))
                    ElseIf TypeOf c Is Arc Then
                        colCurve.Add(CType(c, Arc))
                    End If
                Next
                Dim sumgb As GraphicsBlock = Nothing
                GetGraphyByObjCol(colCurve, sumgb)
                If IsNothing(sumgb) Then Continue For
                If sumgb.CalcArea > holePolylineAreaMax Then
                    holePolylineAreaMax = sumgb.CalcArea
                End If
            Next
            For Each edgeArr As EdgeArray In EA    '循环边集

                ' The coordinate transform is applied to the edge array before the second pass
                ' builds the outlines that are kept.
                CalcTransform.TransformEdgeArrayToCurveArray(edgeArr) '把边集转化成曲线集，进行坐标转化处理
                Dim colCurve As New VB.Collection
                Dim c As Curve = Nothing
                For Each e As Edge In edgeArr
                    c = e.AsCurve
                    If TypeOf c Is Line Then
                        colCurve.Add(CType(c, Line))
                    ElseIf TypeOf c Is Arc Then
                        colCurve.Add(CType(c, Arc))
                    End If
                Next
                Dim sumgb As GraphicsBlock = Nothing    '计算图元
                GetGraphyByObjCol(colCurve, sumgb)
                If IsNothing(sumgb) Then Continue For
                '添加到结果集中
                If Math.Abs(holePolylineAreaMax - sumgb.CalcArea) < 5.0 Then
                    Dim jsjInfo As New OverObjClass
                    jsjInfo.obj = sumgb : jsjInfo.upHeight = CInt((jsjUpHeight)) : jsjInfo.downHeight = CInt((jsjDownHeight)) : jsjInfo.id = JSJ.Id.IntegerValue
                    GetJSJParam.Add(jsjInfo)
                Else
                    Dim jsjHolePara As New OverObjClass
                    jsjHolePara.obj = sumgb : jsjHolePara.upHeight = CInt((jsjUpHeight)) : jsjHolePara.downHeight = CInt((jsjDownHeight))
                    jsjHolePara.id = JSJ.Id.IntegerValue
                    colJSJHoleParam.Add(jsjHolePara)
                End If
            Next
        Next
    End Function

    ''' <summary>
    ''' 获取栋号楼层面积图元，即，按照高度循环生成新的图元一并参与计算
    ''' </summary>
    ''' <param name="elem">当前板</param>
    ''' <param name="colCrossDG">与当前板相交的栋号楼层的集合</param>
    ''' <returns></returns>
    Private Function GetDGParam(ByVal elem As Element, ByVal colCrossDG As VB.Collection) As VB.Collection
        ' Returns Nothing, not an empty collection, when there are no building-floor elements.
        If IsNothing(colCrossDG) OrElse colCrossDG.Count = 0 Then Return Nothing
        GetDGParam = New VB.Collection
        ' Top and bottom of curEle's bounding box in millimetres. They define which height bands
        ' are emitted.
        Dim boxUpHeight As Double = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId)).Max.Z * 304.8   '板顶的标高
        Dim boxDownHeight As Double = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId)).Min.Z * 304.8 '板底的标高
        '循环与当前板相交的栋号楼层
        For Each dg As Element In colCrossDG
            Dim dgSolid As Solid = GetDGSolid(dg)
            If IsNothing(dgSolid) Then Continue For
            Dim listOtherInfo As New List(Of BaseGraphy.OtherInfo)  ' 每个高度生成的图元的集合
            Dim faces As FaceArray = dgSolid.Faces
            For Each item As Face In faces
                If TypeOf item Is PlanarFace Then
                    ' A face counts as horizontal when its normal at UV (0.5, 0.5) has Z within
                    ' 0.1 of +1 or -1, so both top and bottom faces qualify.
                    If Math.Abs(CType(item, PlanarFace).ComputeNormal(New UV(0.5, 0.5)).Z - 1) < 0.1 OrElse
                      Math.Abs(CType(item, PlanarFace).ComputeNormal(New UV(0.5, 0.5)).Z + 1) < 0.1 Then

                        Dim areaGraphy() As GraphicsBlock = Nothing
                        ' Each outline of a horizontal face is recorded with the face origin's
                        ' height in downHeight. AddOtherInfoList gathers these into OtherInfo
                        ' entries, each with a height and a listObj.
                        CalcTransform.TransformFaceToAreaGraphy(item, areaGraphy)
                        If areaGraphy IsNot Nothing Then
                            For Each gb As GraphicsBlock In areaGraphy

                                Dim info As New OverObjClass
                                info.id = dg.Id.IntegerValue : info.obj = gb : info.upHeight = 0 : info.downHeight = CInt(CType(item, PlanarFace).Origin.Z * 304.8)
                                '添加到集合生成的集合中
                                AddOtherInfoList(listOtherInfo, info)
                            Next
                        End If
                    End If
                End If
            Next
            '将集合按照高度从小到大排序
            listOtherInfo.Sort(New OtherInfoCmp())
            ' Walks consecutive pairs of levels. The pair (i, i+1) defines a band from level i's
            ' height up to level i+1's height, so the top level only ever serves as an upper
            ' bound.
            For i As Integer = 0 To listOtherInfo.Count - 2
                Dim oinfo As OtherInfo = listOtherInfo(i)
                Dim oinfo2 As OtherInfo = listOtherInfo(i + 1)
                '被扣除的和被开洞的图元与板相交，则将其作为结果
                For Each info As OverObjClass In oinfo.listObj
                    ' Every outline at the lower level is emitted with this band when the band
                    ' crosses the slab's box range. Example: levels at 0 and 3000 with the slab
                    ' box from 2900 to 3100 give entries from 0 to 3000.
                    If IsCross(CInt((boxUpHeight)), CInt(boxDownHeight), CInt(oinfo2.height), CInt(oinfo.height), 0) Then
                        Dim yskInfo As New OverObjClass
                        yskInfo.downHeight = CInt(oinfo.height) : yskInfo.upHeight = CInt(oinfo2.height) : yskInfo.id = info.id : yskInfo.obj = info.obj
                        GetDGParam.Add(yskInfo)
                    End If
                Next
                ' The next level's list is rebuilt from two sources. One is its own outlines that
                ' no lower outline fully contains. The other is the lower outlines with any
                ' overlapping upper outlines cut away.
                Dim listObj As New List(Of OverObjClass) '高度排序集合中，第二个集合中的物体，在第一个集合中不存在的，在集合二中排测出来，生成集合
                '循环集合二，判断与集合一中的图元是否完全相等，不相等的则添加
                For Each info2 As OverObjClass In oinfo2.listObj
                    Dim isContain As Boolean = False
                    For Each info1 As OverObjClass In oinfo.listObj
                        If GraphicsMathLib.LayerObjectClass.IsFullContain(info1.obj, info2.obj) Then
                            isContain = True : Exit For
                        End If
                    Next
                    If isContain Then Continue For
                    listObj.Add(info2)
                Next
                For Each info As OverObjClass In oinfo.listObj
                    Dim objs() As GraphicsBlock = {info.obj}
                    '求出第一个物体与第二个物体不相交的图元，并生成新的结果集合，参加集合下一次循环
                    For Each info2 As OverObjClass In oinfo2.listObj
                        If GraphicsMathLib.OverlayClass.IsOverGraphy1(info.obj, info2.obj) Then
                            Dim newGbs() As GraphicsBlock = Nothing
                            For Each gb As GraphicsBlock In objs
                                Dim noOverGbs() As GraphicsBlock = Nothing
                                ' Each piece of the lower outline is cut by the overlapping upper
                                ' outline. If the cut returns no pieces, the piece is carried
                                ' forward unchanged.
                                GraphicsMathLib.OverlayClass.GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, gb, info2.obj, noOverGbs)
                                If IsNothing(noOverGbs) OrElse noOverGbs.Length = 0 Then
                                    If IsNothing(newGbs) Then
                                        ReDim newGbs(0)
                                    Else
                                        ReDim Preserve newGbs(newGbs.Length)
                                    End If
                                    newGbs(newGbs.Length - 1) = gb
                                Else
                                    For Each newGb As GraphicsBlock In noOverGbs
                                        If IsNothing(newGbs) Then
                                            ReDim newGbs(0)
                                        Else
                                            ReDim Preserve newGbs(newGbs.Length)
                                        End If
                                        newGbs(newGbs.Length - 1) = newGb
                                    Next
                                End If
                            Next
                            If Not IsNothing(newGbs) OrElse newGbs.Length > 0 Then
                                objs = newGbs
                            End If
                        End If
                    Next
                    For Each obj As GraphicsBlock In objs
                        Dim objInfo As New OverObjClass
                        ' Carried pieces take the upper level's height as their bottom, so a lower
                        ' footprint continues into the next band.
                        objInfo.downHeight = CInt(oinfo2.height) : objInfo.upHeight = 0 : objInfo.id = info.id : objInfo.obj = obj
                        listObj.Add(objInfo)
                    Next
                Next
                ' Replacing the upper level's list makes the next pair of levels use the merged
                ' outlines instead of the raw face outlines.
                oinfo2.listObj = listObj
            Next
        Next
    End Function

End Class
End Namespace
