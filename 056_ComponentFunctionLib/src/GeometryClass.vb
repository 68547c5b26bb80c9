' Turns Revit beams, walls and girders into 2D outline shapes and beam outlines, and finds or
' loads families. ConstructGirder gets a thickness, takes the element's location line or arc,
' moves or widens its ends by the given value, and passes it to GetAreaObj, which builds a closed
' band of that thickness. GetFamily first searches the document's families by name and otherwise
' loads an .rfa file from a version-specific RFA folder beside the running assembly. The edge
' helpers collect the edges of an element's top or bottom faces. GetPmCurveArrFromBeam combines
' the beam's location curve, its solid, the Z range of those faces and the beam width into a
' closed four-curve outline.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports RevitCXConversionLib.ConversionToOldStruct
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Attributes
Imports CadLib
Imports System.Runtime.InteropServices
Imports RevitLibIxreVik
Imports System.IO
Imports System.Reflection
Imports RevitGeometryLib
Imports RevitGeometryLib.GeometryGraphy
Imports System.Data.OleDb
Imports RevitDevHelper
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.Exceptions
Imports FuncIxreVik.CommonFuncClass
Imports RevitLibIxreVik.CreateElement
Imports GraphicsMathLib
Imports Graphics2DLib
Imports ElevationLib

Partial Public Class GeometryClass
    ''' <summary>
    ''' Shared arrays of component category names, one array per family of components (columns,
    ''' walls, railings, beams, openings, foundations, finishes, reinforcement and others).
    ''' </summary>
    Public Shared m_ColumnClassNames As String() = {"框架柱", "墙柱", "构造柱", "柱帽"}
    Public Shared m_WallClassNames As String() = {"砌体内墙", "砌体外墙", "砼内墙", "砼外墙", "砖基础", "幕墙", "间壁墙"}
    Public Shared m_RailingClassNames As String() = {"栏板", "栏杆"}
    Public Shared m_BeamClassNames As String() = {"框架梁", "独立梁", "次梁", "连梁", "暗梁", "楼梯梁"}
    Public Shared m_BeamClassNames2 As String() = {"过梁", "圈梁", "反梁", "窗台"}
    Public Shared m_OpeningClassNames As String() = {"门", "窗", "洞", "飘窗", "转角飘窗", "门联窗"}
    Public Shared m_BaseClassNames As String() = {"独立基础(桩承台)", "条形基础(桩承台)", "基础梁", "集水井", "设备基础", "筏板基础", "桩基"}
    Public Shared m_OtherClassNames As String() = {"泛水", "空调板", "坡道", "台阶", "散水", "地沟", "腰线", "挑檐天沟"}

    Public Shared m_DecorateClassNames As String() = {"踢脚线", "内墙面", "墙裙", "外墙面", "独立柱面", "梁侧装饰", "电梯井壁", "屋面起卷",
                                                       "砼墙保温", "砖墙保温", "柱保温", "梁保温", "外墙脚手架", "外墙防水",
                                                       "天棚", "楼地面", "屋面装饰", "楼地面起卷"}
    Public Shared m_BaseOtherClassNames As String() = {"垫层", "砖模", "土方", "侧壁防水", "底板防水", "上口防水"}
    Public Shared m_GJSYTClassNames As String() = {"板受力筋", "板负筋", "板分布筋", "板温度筋", "板马凳筋", "板面筋", "板底筋", "放射筋", "跨板面筋", "柱上板带", "跨中板带"}
    Shared m_XAxis As XYZ = New XYZ(1, 0, 0)
    Shared m_AutoFloor_RangeValue As Double = 0.82

    ''' <summary>
    ''' The thickness TH comes from the family instance height or the wall ply. When TH is 0, the
    ''' element's full 2D graphic is returned unchanged if one exists, so value is not applied in
    ''' that case. Otherwise TH falls back to 50 before the location graphic is used.
    ''' </summary>
    Public Shared Function ConstructGirder(doc As Document, app As Application, girder As Element, Optional value As Double = 0) As GraphicsBlock
        Dim TH As Double = 0
        If TypeOf girder Is FamilyInstance Then
            Call MemoryProperDataClass.GetGriderHeight(doc, girder, Nothing, TH)
        ElseIf TypeOf girder Is Wall Then
            TH = MemoryProperDataClass.GetWallPlyByType(doc, girder)
        End If

        Dim girderObj As GraphicsBlock = Nothing

        If TH = 0 Then '空值
            Call Graphics2D.GetGraphy(doc, app, girder, girderObj)
            If girderObj IsNot Nothing Then
                Return girderObj
            Else
                TH = 50
            End If
        End If
        ' Both the normal path and the fallback path need a location line or arc. Without one,
        ' Nothing is returned.
        girderObj = Graphics2D.GetLocationGraphy(doc, app, girder)
        If girderObj Is Nothing Then
            Return Nothing
        End If
        Dim pt1 As PointDouble = New PointDouble, pt2 As New PointDouble
        girderObj.GetBegEndPoint(pt1, pt2)
        If TypeOf girderObj Is PolyLineBlock Then
            Dim stPt As New PointDouble
            Dim endPt As New PointDouble
            ' The endpoints are put in a fixed order first, so the shift below does not depend on
            ' the direction the element was drawn in.
            Call GetLocationLeftAndRight(pt1, pt2, stPt, endPt)
            Dim Angle = ComponentMath.GetLineAngle(stPt, endPt)
            ' The start is moved by value and the end by -value, both along the start-to-end
            ' angle. The two ends therefore move in opposite directions along the line.
            pt1 = ComponentMath.GetExtendPt(stPt, Angle, value)
            pt2 = ComponentMath.GetExtendPt(endPt, Angle, -value)
            girderObj = LayerObjectClass.ConstructGraphy(pt1, pt2)

        ElseIf TypeOf girderObj Is ArcBlock Then
            Dim OriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(girderObj.DblMbr)
            Dim Radius As Double = ComponentMath.GetRadiusByMbr(girderObj.DblMbr)
            ' The arc angles are mirrored as 360 minus the stored angles, which also swaps start
            ' and end. GetAreaObj uses the same convention.
            Dim Ang As Double = (360 - CType(girderObj, ArcBlock).EndAng)
            Dim Ang1 As Double = (360 - CType(girderObj, ArcBlock).StartAng)
            Dim llen = 2 * Math.PI * Radius
            ' The extension is capped so the arc never closes into a full circle. Example: with
            ' radius 1000 the circumference is about 6283.2. With length 6000 and value 300, 6600
            ' exceeds 6283.2, so value becomes (6283.2 - 6000 - 17.45) / 2 ≈ 132.9. This leaves
            ' one degree of arc length uncovered.
            If value * 2 + girderObj.CalcLen > llen Then

                value = (llen - girderObj.CalcLen - llen / 360) / 2
            End If

            ' The length is converted to degrees of sweep. For the example above, 132.9 / 6283.2 *
            ' 360 ≈ 7.6°, which is added at each end.
            Dim deltaAng As Double = value / (2 * Math.PI * Radius) * 360
            ' Adding 360 to the end angle keeps the sweep positive when the arc crosses 0°. For
            ' example, 350 to 20 becomes 350 to 380.
            If Ang > Ang1 Then
                Ang1 += 360
            End If
            Ang -= deltaAng
            Ang1 += deltaAng

            girderObj = LayerObjectClass.ConstructGraphy(OriginPt, Radius, Ang, Ang1)
            Dim tmpArc As Arc = Arc.Create(New XYZ(OriginPt.X / 304.8, OriginPt.Y / 304.8, 0), Radius / 304.8, Ang * Math.PI / 180, Ang1 * Math.PI / 180, New XYZ(1, 0, 0), New XYZ(0, 1, 0))

            Dim tmpPt As XYZ = tmpArc.GetEndPoint(0)
            Dim tmpPt2 As XYZ = tmpArc.GetEndPoint(1)
        End If
        ' Half of TH is rounded to an Integer and used as the offset on each side. For example,
        ' the fallback TH of 50 gives 25 on each side, so the band is 50 wide.
        Dim areaobj As GraphicsBlock = GeometryClass.GetAreaObj(girderObj, CInt(TH / 2))
        Return areaobj
    End Function
    ''' <summary>
    ''' The pair is ordered along whichever axis has the larger extent, using the matching
    ''' ComponentMath helper. When |dx| equals |dy|, the X ordering is used.
    ''' </summary>
    Public Shared Sub GetLocationLeftAndRight(bpt As PointDouble, ept As PointDouble, ByRef LeftCurve As PointDouble, ByRef RightCurve As PointDouble)
        Dim ptarr() As PointDouble = Nothing
        ReDim ptarr(1)
        ptarr(0) = bpt : ptarr(1) = ept

        If Math.Abs(ptarr(0).X - ptarr(1).X) < Math.Abs(ptarr(0).Y - ptarr(1).Y) Then
            Call ComponentMath.MinPointToY(ptarr)
        Else
            Call ComponentMath.MinPointToX(ptarr)
        End If
        LeftCurve = ptarr(0)
        RightCurve = ptarr(1)

    End Sub

    ''' <summary>
    ''' Widens a line or an arc into a closed shape that extends ply on each side. Any other block
    ''' type, or Nothing, gives Nothing.
    ''' </summary>
    Public Shared Function GetAreaObj(LineObj As GraphicsBlock, ply As Integer) As GraphicsBlock
        If LineObj Is Nothing Then
            Return Nothing
        End If
        If TypeOf LineObj Is PolyLineBlock Then
            Dim pt1 As New PointDouble
            Dim pt2 As New PointDouble
            LineObj.GetBegEndPoint(pt1, pt2)

            Dim pt5() As PointDouble = New PointDouble() {pt1, pt2}
            Dim pt6() As PointDouble = {pt1, pt2}
            ComponentMath.MoveByCross(pt5(0), pt5(1), ply)
            ComponentMath.MoveByCross(pt6(0), pt6(1), -ply)

            ' Five points are used: the first point is repeated at the end to close the rectangle.
            ' The order (one side's start, the other side's start, that side's end, the first
            ' side's end) walks around the rectangle without crossing.
            Dim pts As PointDouble() = New PointDouble(4) {pt5(0), pt6(0), pt6(1), pt5(1), pt5(0)}
            Return LayerObjectClass.ConstructGraphy(pts)
        ElseIf TypeOf LineObj Is ArcBlock Then
            Dim plyArc As PolyLineBlock() = New PolyLineBlock(1) {}
            Dim plyArcArc As ArcBlock() = New ArcBlock(1) {}
            '得到两个线部分
            Dim OriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(LineObj.DblMbr)
            Dim Radius As Double = ComponentMath.GetRadiusByMbr(LineObj.DblMbr)
            Dim Ang As Double = (360 - CType(LineObj, ArcBlock).EndAng)
            Dim Ang1 As Double = (360 - CType(LineObj, ArcBlock).StartAng)
            ' At each end angle, a radial segment runs from radius+ply to radius-ply. These two
            ' segments close the band between the two concentric arcs built below.
            Dim pt As PointDouble = ComponentMath.GetExtendPt(OriginPt, Ang, Radius + ply)
            Dim ept As PointDouble = ComponentMath.GetExtendPt(OriginPt, Ang, Radius - ply)
            plyArc(0) = LayerObjectClass.ConstructGraphy(pt, ept)
            pt = ComponentMath.GetExtendPt(OriginPt, Ang1, Radius + ply)
            ept = ComponentMath.GetExtendPt(OriginPt, Ang1, Radius - ply)
            plyArc(1) = LayerObjectClass.ConstructGraphy(pt, ept)
            '得到两个弧
            plyArcArc(0) = LayerObjectClass.ConstructGraphy(OriginPt, Radius + ply, Ang, Ang1)
            plyArcArc(1) = LayerObjectClass.ConstructGraphy(OriginPt, Radius - ply, Ang, Ang1)
            ' The two radial segments and the two arcs are combined into one graphic block.
            Dim cc As GraphicsBlock = LayerObjectClass.ConstructGraphy(plyArc, plyArcArc)
            Return cc
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Takes the first family whose name matches exactly. If none is found, the file &lt;assembly
    ''' folder&gt;\RFA\&lt;Revit version number&gt;\&lt;name&gt;.rfa is loaded.
    ''' </summary>
    Public Shared Function GetFamily(doc As Document, familyName As String) As Family
        Dim mFamily As Family = Nothing
        Dim mFilteredElementCollector As New FilteredElementCollector(doc)
        mFilteredElementCollector.OfClass(GetType(Family))
        Dim mIList As IList(Of Element) = mFilteredElementCollector.ToElements

        If mIList IsNot Nothing AndAlso mIList.Count <> 0 Then
            For Each fam As Family In mIList
                If fam.Name = familyName Then
                    mFamily = fam
                    Exit For
                End If
            Next
        End If

        If mFamily Is Nothing Then '如果没加载过族，则加载
            Dim rfaPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) + "\RFA\" + doc.Application.VersionNumber + "\" + familyName + ".rfa"
            ' Dir returns an empty string when the file does not exist. In that case the user is
            ' told and Nothing is returned.
            If Dir(rfaPath) = "" Then
                TaskDialog.Show("提示", "无法找到 " + familyName + ".rfa")
                Return Nothing
            End If
            ' LoadFamily changes the document, so a transaction must already be open. The loaded
            ' family is returned through the ByRef argument. If the load fails, mFamily stays
            ' Nothing.
            doc.LoadFamily(rfaPath, mFamily)
        End If

        Return mFamily
    End Function
    ''' <summary>
    ''' Works like the other overload, but FileName names a subfolder under the version folder. An
    ''' empty FileName gives the same path as the two-argument overload.
    ''' </summary>
    Public Shared Function GetFamily(doc As Document, FileName As String, familyName As String) As Family
        Dim mFamily As Family = Nothing
        Dim mFilteredElementCollector As New FilteredElementCollector(doc)
        mFilteredElementCollector.OfClass(GetType(Family))
        Dim mIList As IList(Of Element) = mFilteredElementCollector.ToElements

        If mIList IsNot Nothing AndAlso mIList.Count <> 0 Then
            For Each fam As Family In mIList
                If fam.Name = familyName Then
                    mFamily = fam
                    Exit For
                End If
            Next
        End If

        If mFamily Is Nothing Then '如果没加载过族，则加载
            Dim rfaPath As String = ""
            If FileName = "" Then
                rfaPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) + "\RFA\" + doc.Application.VersionNumber + "\" + familyName + ".rfa"
            Else
                rfaPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) + "\RFA\" + doc.Application.VersionNumber + "\" + FileName + "\" + familyName + ".rfa"
            End If

            If Dir(rfaPath) = "" Then
                TaskDialog.Show("提示", "无法找到 " + familyName + ".rfa")
                Return Nothing
            End If
            doc.LoadFamily(rfaPath, mFamily)
        End If

        Return mFamily
    End Function

    '获取上表面或下表面Face的全部Edge(一个一个的添加到一个EdgeArray)
    Public Shared Function GetPmEdgeArrFromInstance(doc As Document, app As Application, elm As Element, Optional UpOrDown As Integer = -1) As EdgeArray
        Dim lstPf As List(Of Face) = Nothing

        If UpOrDown = -1 Then '获取下表面
            lstPf = GetDFaceFromInstance1(doc, app, elm)
        ElseIf UpOrDown = 1 Then '获取上表面
            lstPf = GetUFaceFromInstance1(doc, app, elm)
        End If

        Dim pmEdgeArray As New EdgeArray
        If lstPf Is Nothing OrElse lstPf.Count = 0 Then
            Return Nothing
        Else
            For Each pf As Face In lstPf
                For Each pfEdgeArray As EdgeArray In pf.EdgeLoops
                    For Each pmEdge As Edge In pfEdgeArray
                        pmEdgeArray.Append(pmEdge)
                    Next
                Next
            Next
            Return pmEdgeArray
        End If
    End Function

    ''' <summary>
    ''' Unlike GetPmEdgeArrFromInstance, each edge loop of the planar top or bottom faces is kept as
    ''' its own EdgeArray.
    ''' </summary>
    Public Shared Function GetPmEdgeArrArrFromInstance(doc As Document, app As Application, elm As Element, Optional UpOrDown As Integer = -1) As EdgeArrayArray
        Dim lstPf As List(Of PlanarFace) = Nothing

        If UpOrDown = -1 Then '获取下表面
            lstPf = GetDFaceFromInstance(doc, app, elm)
        ElseIf UpOrDown = 1 Then '获取上表面
            lstPf = GetUFaceFromInstance(doc, app, elm)
        End If

        Dim pmEdgeArray As EdgeArrayArray
        If lstPf Is Nothing OrElse lstPf.Count = 0 Then
            Return Nothing
        Else
            pmEdgeArray = New EdgeArrayArray
            For Each pf As PlanarFace In lstPf
                For Each pfEdgeArray As EdgeArray In pf.EdgeLoops
                    pmEdgeArray.Append(pfEdgeArray)
                Next
            Next
            Return pmEdgeArray
        End If
    End Function


    '获取上表面或下表面Edge----全部
    Public Shared Function GetPmEdgeArrFromInstanceEx(doc As Document, app As Application, elem As Element, Optional UpOrDown As Integer = -1) As EdgeArray
        ' Keeps the element's own edges that lie on any loop of the chosen faces, so the returned
        ' edges come from the element's edge list.
        Dim pmEdgeArrArr As EdgeArrayArray = GeometryClass.GetPmEdgeArrArrFromInstance(doc, app, elem, UpOrDown)
        Dim lstEdge As List(Of Edge) = GeometryClass.GetEdgesFromInstance(doc, app, elem)
        Dim pmEdgeArr As New EdgeArray
        ' When no faces are found, an empty array is returned instead of Nothing, unlike the two
        ' functions above.
        If pmEdgeArrArr Is Nothing Then Return pmEdgeArr
        For Each edgeItem As Edge In lstEdge
            For Each pmEdgeArr2 As EdgeArray In pmEdgeArrArr
                If GeometryMath.EdgeOnEdgeArray(edgeItem, pmEdgeArr2) = True Then
                    pmEdgeArr.Append(edgeItem)
                    ' Stopping after the first matching loop keeps an edge from being appended
                    ' more than once.
                    Exit For
                End If
            Next
        Next
        Return pmEdgeArr
    End Function


    Public Shared Function GetPmCurveArrFromBeam(doc As Document, app As Application, elem As Element, UpOrDown As Integer) As CurveArray
        '''''1''''' 获取梁三维几何边界 、 宽度、高度
        '(通过下表面的Edge可获取梁的长度方向的Curve，及最大最小Z值 )
        '(通过上表面的edge可获取梁顶部Z值)
        '''''''''''''''''''''''''''''''''''''''''''''''''
        '2--如果获取的是顶部则增加高度了,把下表面移到上表面，并得出顶部的矩形数据...
        '3--得出顶面的矩形数据..
        ''''4--偏移梁宽度/2,得出中心钱的Edge的cirrculeArray.

        Dim crrArr As New CurveArray
        ' Width and height default to 1 in case GetBeamDimensionSize leaves them unset.
        Dim beamW As Double = 1 : Dim beamH As Double = 1
        GetBeamDimensionSize(doc, elem, beamW, beamH)

        Dim lcCo As Curve = GetLocationCurve(elem)
        lcCo = GeometryMath.ExtendCurve(lcCo, 3.3, 2, -9999)
        Dim beamSolid As Solid = GeometryClass.GetSolidFromInstance(doc, elem)(0)

        ' The extended location curve is intersected with the element's first solid. The curve is
        ' then rebuilt from the intersection segments, so its extent comes from the solid.
        Dim scc As SolidCurveIntersection = beamSolid.IntersectWithCurve(lcCo, Nothing)
        Dim llCo As Curve = lcCo
        ' No intersection means the data cannot be used. The element id is shown and an empty
        ' array is returned.
        If scc.SegmentCount = 0 Then

            TaskDialog.Show("提示：", "构件：" & elem.Id.IntegerValue.ToString & " 数据获取异常！")
            Return crrArr
        ElseIf scc.SegmentCount = 1 Then
            llCo = scc.ElementAt(0)
        Else
            ' With several segments, one curve is built from the first segment's start to the last
            ' segment's end. For an arc, the first segment's end serves as the point on the arc.
            Dim pt = scc.ElementAt(0).GetEndPoint(0)
            Dim pt1 = scc.ElementAt(scc.SegmentCount - 1).GetEndPoint(1)
            Dim pt2 = scc.ElementAt(0).GetEndPoint(1)
            If TypeOf lcCo Is Line Then
                llCo = CreateLine(pt, pt1)
            ElseIf TypeOf lcCo Is Arc Then
                llCo = Arc.Create(pt, pt1, pt2)
            End If

        End If

        ' If the curve is neither a line nor an arc, llCo is still the extended location curve. It
        ' becomes Nothing only if ExtendCurve returns Nothing.
        If llCo Is Nothing Then
            Return crrArr
        End If

        Dim pmEdgeArrArr As EdgeArrayArray = GeometryClass.GetPmEdgeArrArrFromInstance(doc, app, elem, UpOrDown)
        If pmEdgeArrArr Is Nothing Then
            Return crrArr
        End If
        ' The ±9999 sentinels are replaced by the real minimum and maximum Z over every endpoint
        ' in the face loops.
        Dim zMin As Double = 9999
        Dim zMAX As Double = -9999

        For Each pmEdgeArr As EdgeArray In pmEdgeArrArr
            For Each pmEdge As Edge In pmEdgeArr
                zMin = Math.Min(zMin, pmEdge.AsCurve.GetEndPoint(0).Z)
                zMin = Math.Min(zMin, pmEdge.AsCurve.GetEndPoint(1).Z)
                zMAX = Math.Max(zMAX, pmEdge.AsCurve.GetEndPoint(0).Z)
                zMAX = Math.Max(zMAX, pmEdge.AsCurve.GetEndPoint(1).Z)
            Next
        Next

        Dim z As Double = 0
        ' The top outline uses the highest Z and the bottom outline uses the lowest Z.
        If UpOrDown = 1 Then
            z = zMAX
        Else
            z = zMin
        End If

        '平移得出新的curve
        If TypeOf llCo Is Line Then
            ' The curve is flattened onto that Z. An arc is rebuilt through its two ends and the
            ' point returned by GetCenterPtForCurve.
            llCo = CreateLine(New XYZ((llCo.GetEndPoint(0).X), (llCo.GetEndPoint(0).Y), z), New XYZ((llCo.GetEndPoint(1).X), (llCo.GetEndPoint(1).Y), z))

        ElseIf TypeOf llCo Is Arc Then
            Dim pt As New XYZ((llCo.GetEndPoint(0).X), (llCo.GetEndPoint(0).Y), z)
            Dim pt1 As New XYZ((llCo.GetEndPoint(1).X), (llCo.GetEndPoint(1).Y), z)
            Dim pt3 As New XYZ(GeometryGraphy.GetCenterPtForCurve(llCo).X, GeometryGraphy.GetCenterPtForCurve(llCo).Y, z)
            llCo = Arc.Create(pt, pt1, pt3)

        End If

        '移动获取到的curve...
        Dim Xas As XYZ = llCo.GetEndPoint(1) - llCo.GetEndPoint(0)
        ' The chord direction is rotated 90° about Z and normalized, giving the horizontal offset
        ' direction used for a line.
        Xas = MeMatrix.MatrixRotationOnZ(Xas, Math.PI / 2)
        Xas = Xas.Normalize
        If TypeOf llCo Is Line Then

            ' The sides are offset by half the width on each side. Co runs forward and Co1 runs
            ' backward, so Co, ot1, Co1, ot2 connect end to start into one closed loop. Example:
            ' (0,0)-(10,0) with width 1 gives sides at ±0.5 joined by two 1-long end segments.
            Dim Xasn As XYZ = Xas * beamW / 2
            Dim Co As Curve = CreateLine((llCo.GetEndPoint(0) + Xasn), (llCo.GetEndPoint(1) + Xasn))
            Dim Co1 As Curve = CreateLine((llCo.GetEndPoint(1) - Xasn), (llCo.GetEndPoint(0) - Xasn))

            '其他线段..
            Dim ot1 As Curve = CreateLine(Co.GetEndPoint(1), Co1.GetEndPoint(0))
            Dim ot2 As Curve = CreateLine(Co1.GetEndPoint(1), Co.GetEndPoint(0))
            If Co IsNot Nothing Then
                crrArr.Append(Co)
            End If
            If ot1 IsNot Nothing Then
                crrArr.Append(ot1)
            End If
            If Co1 IsNot Nothing Then
                crrArr.Append(Co1)
            End If
            If ot2 IsNot Nothing Then
                crrArr.Append(ot2)
            End If

        ElseIf TypeOf llCo Is Arc Then
            Dim ac As Arc = CType(llCo, Arc)
            ' The inner arc keeps the original parameters at radius minus half the width.
            Dim ac1 As Curve = Arc.Create(ac.Center, ac.Radius - beamW / 2, ac.GetEndParameter(0), ac.GetEndParameter(1), ac.XDirection, ac.YDirection)
            ' The outer arc uses a negated X direction and the parameters π - end to π - start. It
            ' covers the same angles but runs from the original end back to the start, so ot1 and
            ' ot2 join the inner and outer arcs into one closed loop.
            Dim ac2 As Curve = Arc.Create(ac.Center, ac.Radius + beamW / 2, Math.PI - ac.GetEndParameter(1), Math.PI - ac.GetEndParameter(0), -ac.XDirection, ac.YDirection)
            '其他线段..
            Dim ot1 As Curve = CreateLine(ac1.GetEndPoint(1), ac2.GetEndPoint(0))
            Dim ot2 As Curve = CreateLine(ac2.GetEndPoint(1), ac1.GetEndPoint(0))
            If ac1 IsNot Nothing Then
                crrArr.Append(ac1)
            End If
            If ot1 IsNot Nothing Then
                crrArr.Append(ot1)
            End If
            If ac2 IsNot Nothing Then
                crrArr.Append(ac2)
            End If
            If ot2 IsNot Nothing Then
                crrArr.Append(ot2)
            End If
        End If

        Return crrArr


    End Function
End Class
