' Classifies the faces of an irregular girder's solid into formwork faces, top faces and a bottom
' face, and sums the formwork area in square millimetres by multiplying Revit's square-foot areas
' by 304.8². The two face-collecting routines fill mouldFace and mouldArea by reference.
' GetPolygonGirderIntersectMouldArea takes arguments of that same shape and subtracts the area
' that crossing members cover. The two intersect routines sort each crossing element into
' colCrossGirder1 or colCrossGirder2, using end points, height ranges, outline overlap and solid
' intersection. Several routines read instance state such as curEle, leftPf, rightPf, IsRect,
' width, height and GriderMidLine rather than their parameters.
Imports Autodesk.Revit.DB
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class GriderClass
    Inherits BaseGraphy


    ''' <summary>
    ''' 计算异形梁侧模长度 3
    ''' 2018年11月12日 新增加 主要侧模长度 等求异形板的侧模长度
    ''' </summary>
    ''' <param name="s"></param>
    ''' <remarks> </remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub GetPolygonGirderMBLength3(elem As Element, s As Solid,
                                                               ByRef mouldArea As Double _
                                                             , ByRef mouldFace As Collection _
                                                             , ByRef lowestFace As Face,
                                                               ByRef lowestArea As Double,
                                                               ByRef listSideFace As List(Of Face),
                                                               ByRef listTopFace As List(Of Face))

        ' mouldFace is replaced before the Nothing check, so the caller gets a new, possibly
        ' empty, collection even when s is Nothing. mouldArea is only ever increased with +=, so
        ' it adds to whatever value the caller passes in.
        mouldFace = New Collection
        If s Is Nothing Then
            Return
        End If

        ' Starting at Integer.MinValue means the first upward face always has a greater Z, so it
        ' always opens a new top list.
        Dim topZ As Double = Integer.MinValue
        For Each face As Autodesk.Revit.DB.Face In s.Faces
            If TypeOf face Is PlanarFace Then

                Dim pf As PlanarFace = face
                ' The normal and the point are sampled at UV (0.5, 0.5). For a planar face the
                ' normal is the same everywhere, so this only picks a representative point.
                Dim dir As Autodesk.Revit.DB.XYZ = face.ComputeNormal(New UV(0.5, 0.5))

                ' A normal with Z within PRECISION of 1 faces straight up. Such top faces never
                ' count as formwork.
                If Math.Abs(dir.Z - 1) < PRECISION Then
                    Dim porg As XYZ = face.Evaluate(New UV(0.5, 0.5))
                    ' Faces whose sample point lies at the current top height within PRECISION
                    ' join the list. For example, with upward faces at Z = 2, 3, 3 the list ends
                    ' as the two faces at 3, whatever order they arrive in.
                    If Math.Abs(porg.Z - topZ) < PRECISION Then
                        listTopFace.Add(face)
                        Continue For
                    Else
                        ' An upward face lower than topZ falls through both tests and is recorded
                        ' nowhere, neither as a top face nor as formwork.
                        If porg.Z > topZ Then
                            topZ = porg.Z
                            ' The ByRef list is replaced rather than cleared, so the caller's
                            ' original list object stops receiving faces once a higher face is
                            ' found.
                            listTopFace = New List(Of Face) '重新收集，仅收集比最高点大的面
                            listTopFace.Add(face)
                        End If

                    End If
                ElseIf Math.Abs(dir.Z + 1) < PRECISION Then
                    ' A normal with Z near −1 faces down, so the face is a bottom face and counts
                    ' as formwork. When several exist, lowestFace and lowestArea keep only the
                    ' last one visited.
                    Dim porg As XYZ = face.Evaluate(New UV(0.5, 0.5))
                    mouldFace.Add(face)
                    mouldArea += face.Area * 304.8 * 304.8
                    lowestFace = face
                    lowestArea = face.Area * 304.8 * 304.8
                Else
                    ' Sloped and vertical planar faces count as side formwork. listSideFace must
                    ' already be a list when the method is called, because it is only added to and
                    ' never created here.
                    listSideFace.Add(face)
                    mouldFace.Add(face)
                    mouldArea += face.Area * 304.8 * 304.8
                End If
            Else
                ' Every non-planar face, for example a cylindrical one, is treated as a side face
                ' and counted as formwork.
                listSideFace.Add(face)
                mouldFace.Add(face)
                mouldArea += face.Area * 304.8 * 304.8
            End If
        Next
    End Sub

    ''' <summary>
    ''' 计算异形板侧模长度
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="elem"></param>
    ''' <remarks>
    ''' 2019年4月13日0 写进来 灰色 面
    ''' </remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub GetPolygonGirderMBLength2(app As Autodesk.Revit.ApplicationServices.Application,
                                          elem As Element,
                                                               ByRef mouldLen As Double,
                                                               ByRef brushuLen As Double _
                                                             , ByRef mouldArea As Double _
                                                             , ByRef mouldFace As Collection _
                                                             , ByRef lowestFace As Face,
                                                               ByRef lowestLen As Double,
                                                               ByRef lowestArea As Double,
                                                             ByRef colInsFace As Collection)

        '主要做取出构件及所有面上的每个边线
        '取出最长边值（它不一定是刚才计算的长度

        mouldFace = New Collection
        Dim s1 As Solid = Nothing
        ' The solid is built from the instance's curEle, and all later face work uses this solid.
        s1 = CreationClass.CreateGirderSolid(curEle)
        If s1 Is Nothing Then
            Return
        End If
        ' leftPf and rightPf, when set, are the reference faces passed to both
        ' GetEqualAppointSizeFace and GetNotEqualAppointSizeFace.
        Dim pfs As New Collection
        If Not leftPf Is Nothing Then
            pfs.Add(leftPf)
        End If
        If Not rightPf Is Nothing Then
            pfs.Add(rightPf)
        End If

        ' The first item of the returned collection becomes the marker face that drives the length
        ' calculation below.
        colInsFace = CalcGeometry3D.GetEqualAppointSizeFace(s1, pfs)

        Dim markFace As Face = Nothing '标记面
        ' Fallback when no marker face is returned: the planar face with the smallest area is
        ' used. Because the test is a strict greater-than, ties keep the earlier face; with areas
        ' 2.0, 0.5, 0.5 the first 0.5 face wins.
        If colInsFace Is Nothing OrElse colInsFace.Count = 0 Then
            '当前模式 标记面 优先级：优先取面小的
            For Each face As Autodesk.Revit.DB.Face In s1.Faces
                If TypeOf face Is PlanarFace Then
                    If markFace Is Nothing Then
                        markFace = face
                    Else
                        If markFace.Area > face.Area Then
                            markFace = face
                        End If
                    End If
                End If
            Next

            If Not markFace Is Nothing Then
                ' The chosen face becomes item 1 of colInsFace for the length step that follows.
                colInsFace.Add(markFace)
            End If
        End If

        '2016年11月17日 引出来 处理标记面没有的情况
        Dim mouldCur As Autodesk.Revit.DB.Curve = Nothing '计算模板长度的第一条边线
        Dim midCur As Autodesk.Revit.DB.Curve = Nothing '当前面上的两个边相当的边

        If Not colInsFace Is Nothing Then
            If colInsFace.Count <> 0 Then
                '先找模板宽 模板宽是标记面 的边的长度

                Dim outCur As Collection = Nothing


                ' VB Collection indexing is 1-based, so colInsFace(1) is the marker face. The call
                ' fills mouldLen, brushuLen, mouldCur, midCur and outCur. midCur must come back
                ' set, because its length is converted to millimetres on the next line.
                GetGirderMouldLengthCurve(m_doc, colInsFace(1), mouldLen, brushuLen, mouldCur, midCur, outCur)
                lowestLen = midCur.Length * 304.8

                ' Only faces in this second collection are checked against the edge curves in
                ' outCur. When it is empty, mouldFace stays empty and mouldArea is unchanged.
                Dim colNotEqual As Collection = CalcGeometry3D.GetNotEqualAppointSizeFace(app, s1, pfs)
                If colNotEqual Is Nothing OrElse colNotEqual.Count = 0 Then '这种情况一般是：球体和圆柱体的相切 2018年6月19日 注意这种情况
                Else
                    '计算出它的模板长度
                    If Not outCur Is Nothing AndAlso outCur.Count > 0 Then

                        ' A face counts as formwork when any curve in outCur lies on its path.
                        For Each face As Autodesk.Revit.DB.Face In colNotEqual
                            ' The marker face picked in the fallback branch is skipped, so it is
                            ' not counted as formwork.
                            If CType(face, GeometryObject) = CType(markFace, GeometryObject) Then
                                Continue For
                            End If
                            For Each cur As Autodesk.Revit.DB.Curve In outCur
                                If UnregularGirder.IsCurveOnFacePath(cur, face) Then
                                    mouldFace.Add(face)
                                    mouldArea += face.Area * 304.8 * 304.8

                                    ' The face that carries midCur is recorded as the lowest face,
                                    ' together with its area in mm².
                                    If cur.Equals(midCur) Then
                                        lowestArea = face.Area * 304.8 * 304.8
                                        lowestFace = face
                                    End If


                                    ' Leaving after the first matching curve keeps a face from
                                    ' being added and summed again when several outCur curves
                                    ' touch it.
                                    Exit For
                                End If
                            Next
                        Next
                    End If
                    ' For a rectangular section the geometric result is overridden: the length
                    ' becomes the bottom plus two sides. For example, width 300 and height 600
                    ' give mouldLen 1500 and lowestLen 300, in whatever units those fields hold.
                    If IsRect Then
                        mouldLen = width + Me.height * 2
                        lowestLen = width
                    End If
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' 取出异形板与构件和剩余的面
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="colPoleSolid"></param>
    ''' <param name="mouldFace"></param>
    ''' <param name="mouldArea"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 2019年3月18日 重新处理 通过取出差集同 模板面积
    ''' 然后计算每个面的关系
    ''' 这个函数很暴力 会不会还有缺陷
    ''' </remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function GetPolygonGirderIntersectMouldArea(elem As Element,
                                      colPoleSolid As Collection _
                                    , mouldFace As Collection _
                                    , mouldArea As Double) As Double

        ' With no crossing solids the function returns 0, not mouldArea, so callers must treat a 0
        ' result accordingly.
        If colPoleSolid Is Nothing OrElse colPoleSolid.Count = 0 Then
            Return 0
        End If
        Dim intersectArea As Double = 0
        '相交的面积
        Dim insSolid As Solid = Intersect.GetDifferenceSolid(elem, colPoleSolid)
        ' When the difference solid is missing or smaller than 0.01 in volume (Revit internal
        ' cubic feet), the full mouldArea is returned unchanged.
        If insSolid Is Nothing OrElse insSolid.Volume < 0.01 Then
            Return mouldArea
        End If

        '分拆柱面 2019年11月21日 看能不能处理这种情况 Girder on elem
        For Each pf As Face In mouldFace
            ' For planar formwork faces, a face of the difference solid is subtracted when it is
            ' parallel or antiparallel to the formwork face and lies less than 5 away from it.
            If TypeOf pf Is PlanarFace Then

                Dim dir As XYZ = pf.ComputeNormal(New UV(0.5, 0.5))
                For Each insFace As Autodesk.Revit.DB.Face In insSolid.Faces
                    ' Faces of 0.01 square feet or less are skipped, in both the planar pass and
                    ' the cylindrical pass.
                    If insFace Is Nothing OrElse insFace.Area <= 0.01 Then
                        Continue For
                    End If
                    If TypeOf insFace Is PlanarFace Then
                        Dim insDir As XYZ = insFace.ComputeNormal(New UV(0.5, 0.5))
                        ' AngleTo gives an angle between 0 and π. Values within 0.01 rad of 0 mean
                        ' same direction, and values within 0.01 rad of π mean opposite direction.
                        If Math.Abs(dir.AngleTo(insDir)) < 0.01 _
                            OrElse Math.Abs(dir.AngleTo(insDir) - Math.PI) < 0.01 Then
                            '方向相同 or 相反
                            If CalcGeometry3D.CalcFaceToFaceDistance(pf, insFace) < 5 Then
                                ' The area is converted from square feet to mm² to match
                                ' mouldArea.
                                intersectArea += insFace.Area * 304.8 * 304.8
                            End If
                        End If

                    End If

                Next
            End If
            ' Cylindrical faces are matched by comparing the absolute components of their first
            ' radius vector, Radius(0), with those of cylindrical faces in the difference solid.
            If TypeOf pf Is CylindricalFace Then
                '可选方向 这个命名的不准确，2019年12月15日 注意
                Dim rx As Double, ry As Double, rz As Double
                Dim dir As XYZ = CType(pf, CylindricalFace).Radius(0)
                rx = Math.Abs(dir.X)
                ry = Math.Abs(dir.Y)
                rz = Math.Abs(dir.Z)
                For Each insFace As Autodesk.Revit.DB.Face In insSolid.Faces
                    If insFace Is Nothing OrElse insFace.Area <= 0.01 Then
                        Continue For
                    End If
                    If TypeOf insFace Is CylindricalFace Then
                        Dim insDir As XYZ = CType(insFace, CylindricalFace).Radius(0)
                        Dim insRx As Double, insRy As Double, insRz As Double
                        insRx = Math.Abs(insDir.X)
                        insRy = Math.Abs(insDir.Y)
                        insRz = Math.Abs(insDir.Z)
                        ' The x test and the y test are separate. For example, rx = ry = 0.3
                        ' against insRx = 0.3 passes both tests, so that face's area is added
                        ' twice.
                        If Math.Abs(rx) > 0.01 Then
                            If Math.Abs(insRx) > 0.01 Or Math.Abs(insRy) > 0.01 Then
                                If Math.Abs(rx - insRx) < 0.01 OrElse Math.Abs(rx - insRy) < 0.01 Then
                                    intersectArea += insFace.Area * 304.8 * 304.8
                                End If
                            End If
                        End If

                        If Math.Abs(ry) > 0.01 Then
                            If Math.Abs(insRx) > 0.01 Or Math.Abs(insRy) > 0.01 Then
                                If Math.Abs(ry - insRx) < 0.01 OrElse Math.Abs(ry - insRy) < 0.01 Then
                                    intersectArea += insFace.Area * 304.8 * 304.8
                                End If
                            End If
                        End If

                        If Math.Abs(rz) > 0.01 Then
                            If Math.Abs(insRz) > 0.01 Then

                            End If
                        End If

                    End If

                Next
            End If

        Next

        ' The result is the formwork area less every matched area, all in mm².
        Return mouldArea - intersectArea
    End Function


    ''' <summary>
    ''' 取出与梁相交的柱构件
    ''' 2019年3月19日 以前的做法是矩形的梁 用点相交
    ''' 异形的梁 梁自已的体计算它的模
    ''' 用重叠面处理
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="colCrossGirder">梁相交的柱构件</param>
    ''' <param name="colCrossGirder1">梁相交的柱构件钢筋算在梁上</param>
    ''' <param name="colCrossGirder2">梁相交的柱构件钢筋不算在梁上</param>
    ''' <remarks>
    ''' 2019年4月11日 处理bug1819 看 
    ''' 除了 异形梁 圆梁等所有点比它低的情况下 B4C-BOX-1427 七区地下室底板上翻梁
    ''' 
    ''' 需要判断梁和柱的 宽度和厚度 宽度大于柱的宽度 柱的钢筋可能不是在一边
    ''' 2019 年5月23日 处理bug1937
    ''' 
    ''' 2019年8月2日 处理 bug2553
    ''' </remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub GetYXMouldIntersect(elem As Element, colCrossGirder As Collection,
                                    colCrossGirder1 As Collection,
                                    colCrossGirder2 As Collection)

        ' beamGraphy is only consulted when a crossing element has no line graphy of its own.
        Dim beamGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
        ' An XS value within 0.0001 of 1 is the state compared below for the current girder and
        ' for each crossing element.
        Dim girderXS As Double = GetGirderXS(CurGraphy, curEle)

        '压过它的过梁 不考虑 有bug 2017年4月24日 注释
        If colCrossGirder Is Nothing Then
            Return
        End If

        Dim lp As New Judgement
        ' Each crossing element's IsLL result is combined with this one. When the current girder
        ' is LL and the crossing element is not, the element goes to colCrossGirder2 and nothing
        ' else is checked.
        Dim isEleLL As Boolean = lp.IsLL(m_doc, curEle)

        For Each subElem As Element In colCrossGirder
            Dim isSubEleLL As Boolean = lp.IsLL(m_doc, subElem)

            If isEleLL Then
                If isSubEleLL Then

                Else
                    colCrossGirder2.Add(subElem)
                    Continue For
                End If
            Else
                If isSubEleLL Then
                    ' A non-LL girder with an LL crossing element adds it to colCrossGirder1
                    ' without Continue, so the tests below may add the same element again.
                    colCrossGirder1.Add(subElem)
                End If
            End If

            Dim subGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, subElem)
            If Not subGraphy Is Nothing Then '第一步先判断水平线 竖线可以单独判断
                Dim subXS As Double = GetGirderXS(subGraphy, subElem)

                ' Four cases on the XS values: both equal 1 or neither does leads to a size
                ' comparison; only the girder at 1 gives colCrossGirder2; only the crossing
                ' element at 1 gives colCrossGirder1.
                If Math.Abs(girderXS - 1) < 0.0001 _
                AndAlso Math.Abs(subXS - 1) < 0.0001 Then
                    Dim isParentBigger As Boolean = False
                    ' IsBigger true gives colCrossGirder1. Otherwise its out flag plus a higher
                    ' girder Id also gives colCrossGirder1; for example, girder Id 500 against
                    ' crossing Id 320 with the flag set. Everything else goes to colCrossGirder2.
                    If IsBigger(elem, subElem, isParentBigger) OrElse (isParentBigger AndAlso elem.Id.IntegerValue > subElem.Id.IntegerValue) Then
                        colCrossGirder1.Add(subElem)
                    Else
                        colCrossGirder2.Add(subElem)
                    End If
                ElseIf Math.Abs(girderXS - 1) < 0.0001 Then
                    colCrossGirder2.Add(subElem)

                ElseIf Math.Abs(subXS - 1) < 0.0001 Then
                    colCrossGirder1.Add(subElem)

                Else
                    Dim isParentBigger As Boolean = False
                    If IsBigger(elem, subElem, isParentBigger) OrElse (isParentBigger AndAlso elem.Id.IntegerValue > subElem.Id.IntegerValue) Then
                        colCrossGirder1.Add(subElem)
                    Else
                        colCrossGirder2.Add(subElem)
                    End If
                End If


            Else
                ' Without the crossing element's graphy, the Id comparison decides only when the
                ' girder's graphy is also missing. Otherwise the element goes to colCrossGirder2.
                If beamGraphy Is Nothing Then
                    If elem.Id.IntegerValue > subElem.Id.IntegerValue Then
                        colCrossGirder1.Add(subElem)
                    Else
                        colCrossGirder2.Add(subElem)
                    End If
                Else
                    colCrossGirder2.Add(subElem)
                End If

            End If
        Next
    End Sub


    ''' <summary>
    ''' 帮助函数
    ''' 取出与梁相交的柱构件
    ''' 2019年3月19日 以前的做法是矩形的梁 用点相交
    ''' 异形的梁 梁自已的体计算它的模
    ''' 用重叠面处理
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="colCrossGirder">梁相交的柱构件</param>
    ''' <param name="colCrossGirder1">梁相交的柱构件钢筋算在梁上</param>
    ''' <param name="colCrossGirder2">梁相交的柱构件钢筋不算在梁上</param>
    ''' <remarks>
    ''' 2019年4月11日 处理bug1819 看 
    ''' 除了 异形梁 圆梁等所有点比它低的情况下 B4C-BOX-1427 七区地下室底板上翻梁
    ''' 
    ''' 需要判断梁和柱的 宽度和厚度 宽度大于柱的宽度 柱的钢筋可能不是在一边
    ''' 2019 年5月23日 处理bug1937
    ''' 
    ''' 2019年8月2日 处理 bug2553
    ''' 不考虑整墙体
    ''' </remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub GetMouldIntersect(elem As Element, colCrossGirder As Collection,
                                    colCrossGirder1 As Collection,
                                    colCrossGirder2 As Collection)
        ' Nothing is sorted when the input is Nothing or empty, and both output collections are
        ' left as they are.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
            Return
        End If
        Dim colGirder As New Collection
        CopyCollection(colCrossGirder, colGirder)

        colGirder.Add(curEle)
        Dim absoluteZUp As Double = 0
        Dim absoluteZDown As Double = 0
        ' The girder's absolute bottom and top heights are compared below with each crossing
        ' element's heights.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curEle, absoluteZDown, absoluteZUp)

        Dim subAngle As Double
        ' The midline gives the girder end points and the direction for the parallel test, while
        ' the area outline is used for visibility and path tests.
        Dim angleObj As GraphicsBlock = Me.GriderMidLine
        Dim girderObj As GraphicsBlock = ConstructGirderAreaObj(curEle)

        Dim eleBeginPoint As PointDouble = Nothing
        Dim eleEndPoint As PointDouble = Nothing

        angleObj.GetBegEndPoint(eleBeginPoint, eleEndPoint)

        ' The wall side objects serve as alternative overlap sources when the midline does not
        ' overlap a crossing element's outline.
        Dim colWallSide As Collection = GetWallSideObj(curEle)
        Dim YHeight As Double = 0
        Dim XHeight As Double = 0
        ' The relation between YHeight and XHeight picks one of the three sorting branches further
        ' down.
        MemoryProperDataClass.GetGriderHeight(m_doc, curEle, YHeight, XHeight, m_app)


        Dim lp As New Judgement
        Dim isEleLL As Boolean = lp.IsLL(m_doc, curEle)

        For Each subElem As Element In colCrossGirder
            Dim elemAbsoluteZUp As Double = 0
            Dim elemAbsoluteZDown As Double = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, subElem, elemAbsoluteZDown, elemAbsoluteZUp)

            Dim subcross As Double = 0
            ' A crossing element is kept when its height range crosses the girder's, which also
            ' sets subcross, or when it sits wholly above the girder. For example, a girder from
            ' 3000 to 3600 keeps an element starting at 3600 and skips one spanning 0 to 2000.
            If IsCross(absoluteZDown, absoluteZUp, elemAbsoluteZDown, elemAbsoluteZUp, subcross) OrElse absoluteZUp <= elemAbsoluteZDown Then
            Else
                Continue For
            End If

            Dim subBeamGraphy As GraphicsBlock = GirderBase.ConstructGirderLocationGraphy(m_doc, m_app, subElem)
            ' Elements without a location graphy are skipped and are added to neither output
            ' collection.
            If subBeamGraphy Is Nothing Then '取出过梁
                Continue For
            End If
            Dim bsBeamBegPoint As PointDouble = Nothing
            Dim bsBeamEndPoint As PointDouble = Nothing
            subBeamGraphy.GetBegEndPoint(bsBeamBegPoint, bsBeamEndPoint)

            Dim isSubElemLL As Boolean = lp.IsLL(m_doc, subElem)
            ' Same LL rule as GetYXMouldIntersect. A non-LL girder with an LL element adds it to
            ' colCrossGirder1 and keeps testing.
            If isEleLL Then
                If isSubElemLL Then

                Else
                    colCrossGirder2.Add(subElem)
                    Continue For
                End If
            Else
                If isSubElemLL Then
                    colCrossGirder1.Add(subElem)
                End If
            End If


            '拿到相交构件梁置中线的端点
            'Girder_E.D_Series01-Model
            If ComponentMath.IsSamePoint(bsBeamBegPoint, eleBeginPoint) OrElse
               ComponentMath.IsSamePoint(bsBeamEndPoint, eleBeginPoint) OrElse
               ComponentMath.IsSamePoint(bsBeamBegPoint, eleEndPoint) OrElse
               ComponentMath.IsSamePoint(bsBeamEndPoint, eleEndPoint) Then

                ' The outer condition guarantees that at least one of these two inner tests holds,
                ' so an element sharing an end point with the girder always lands in
                ' colCrossGirder2. One touching both girder ends is added twice.
                If ComponentMath.IsSamePoint(eleBeginPoint, bsBeamBegPoint) OrElse
                    ComponentMath.IsSamePoint(eleBeginPoint, bsBeamEndPoint) Then
                    colCrossGirder2.Add(subElem)

                    '不考虑和它平行的面  暂时先不考虑水平的情况 是否考虑  包括暗梁   
                    'Girder_E.D_Series01-Model  12785
                End If
                If ComponentMath.IsSamePoint(eleEndPoint, bsBeamBegPoint) OrElse
                          ComponentMath.IsSamePoint(eleEndPoint, bsBeamEndPoint) Then
                    colCrossGirder2.Add(subElem)
                End If

                Continue For

            End If

            Dim isParentViewOn As Boolean = True
            ' Bottoms differing by 5 or more switch how subAngle is derived: subcross directly, or
            ' its distance from height.
            If Math.Abs(absoluteZDown - elemAbsoluteZDown) >= 5 Then
                isParentViewOn = False
            End If


            '梁体重叠面
            Dim parentOverlayGraphy As GraphicsBlock = Nothing
            parentOverlayGraphy = BaseGraphy.ConstructGirderAreaObj(subElem)

            Dim isParrallel As Boolean = False
            ' Parallelism is used later only as a tie-breaker together with element Ids.
            If LayerObjectClass.IsParallelObj(angleObj, subBeamGraphy) Then
                isParrallel = True
            End If

            '获取所有与face 重叠的归属面    
            Dim outObjArr As CadLib.GraphicsBlock()
            outObjArr = Nothing
            ' outObjArr stays Nothing when no overlap is found. In that case the wall side objects
            ' are tried, and after that the 3D solid test.
            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, angleObj, parentOverlayGraphy, outObjArr)

            If outObjArr Is Nothing Then
                For Each childGraphy As Object In colWallSide
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, childGraphy, parentOverlayGraphy, outObjArr)
                Next
            End If

            '2020年2月5日 看柱相交的体和梁是否相交 不相交的话 柱钢筋不给到梁上
            If outObjArr Is Nothing Then
                ' With no 2D overlap, the girder's and the element's unioned solids are
                ' intersected. If either has no solids, the element is skipped unsorted.
                Dim subcolSolid As Solid() = CalcGeometry3D.GetSolids(subElem, False)
                If subcolSolid Is Nothing OrElse subcolSolid.Length = 0 Then Continue For
                Dim colUnionSolid As Solid = Intersect.GetUnionSolid(subcolSolid)


                Dim girderSolid As Solid() = CalcGeometry3D.GetSolids(elem, False)
                If girderSolid Is Nothing OrElse girderSolid.Length = 0 Then Continue For
                Dim girderUnionSolid As Solid = Intersect.GetUnionSolid(girderSolid)

                Dim outSolid As Solid = Nothing
                Try

                    ' Any exception from the intersection is swallowed and leaves outSolid as
                    ' Nothing, which then counts as no intersection.
                    outSolid = Intersect.GetIntersectSolidNotTry(girderUnionSolid, colUnionSolid)
                Catch ex As Exception

                End Try

                ' No shared volume sends the element to colCrossGirder2.
                If outSolid Is Nothing OrElse outSolid.Volume = 0 Then
                    '没有相交部分 不再处理
                    colCrossGirder2.Add(subElem)
                    Continue For
                End If
            End If

            Dim yGirderHeightLevel As Integer = 0
            Dim xGirderHeightLevel As Integer = 0
            MemoryProperDataClass.GetGriderHeight(m_doc, subElem, yGirderHeightLevel, xGirderHeightLevel, m_app)

            '因为只拿到一个点，所以只能返回在这一边，有可能是另一边，比如说梁头或按柱边起算，再画上梁，

            Dim colObjGirder As New Collection
            ' These seven items are packed in a fixed order for IsHaveBiggerGirder: element, begin
            ' point, end point, subcross, top height, girder YHeight, outline. Changes on either
            ' side must keep this order.
            colObjGirder.Add(subElem)
            colObjGirder.Add(bsBeamBegPoint)
            colObjGirder.Add(bsBeamEndPoint)
            colObjGirder.Add(subcross)
            colObjGirder.Add(elemAbsoluteZUp)
            colObjGirder.Add(YHeight)
            colObjGirder.Add(parentOverlayGraphy)

            Dim girderCol As Element = Nothing
            Dim isSubBigger As Boolean = False
            ' Only when the element's end points pass IsPointCoinCoinPoint is the bigger-girder
            ' check run. A true result sends it to colCrossGirder2.
            If IsPointCoinCoinPoint(bsBeamBegPoint, bsBeamEndPoint) Then
                If IsHaveBiggerGirder(colObjGirder, girderObj, curEle, girderCol, isSubBigger) Then
                    colCrossGirder2.Add(subElem)
                    Continue For
                End If
            End If

            ' Three branches on the girder's heights: equal heights run the visibility and size
            ' tests, YHeight greater sends the element to colCrossGirder2, and the smaller case
            ' asks IsHaveBiggerGirder using the midline.
            If YHeight = XHeight Then
                ' This branch applies when either girder end point lies inside the element's
                ' outline or on its path.
                If LayerObjectClass.IsVisible(parentOverlayGraphy, eleBeginPoint) _
                    OrElse LayerObjectClass.IsVisible(parentOverlayGraphy, eleEndPoint) _
                    OrElse OverlayClass.IsOnObjPath(parentOverlayGraphy, eleBeginPoint) _
                    OrElse OverlayClass.IsOnObjPath(parentOverlayGraphy, eleEndPoint) Then
                    ' An element end point visible inside the girder outline but not on its path
                    ' is enough for colCrossGirder1. Or evaluates all four calls.
                    If LayerObjectClass.SubIsVisible(girderObj, bsBeamBegPoint) Or LayerObjectClass.SubIsVisible(girderObj, bsBeamEndPoint) Then
                        '对于已经大于了curEle 已认第一个为准 已经返回，bug614 2017年9月20日

                        If OverlayClass.IsOnObjPath(girderObj, bsBeamBegPoint) Or OverlayClass.IsOnObjPath(girderObj, bsBeamEndPoint) Then
                        Else
                            colCrossGirder1.Add(subElem)
                            Continue For
                        End If

                    End If


                    ' Otherwise IsBigger, or parallel lines where the element has the lower Id,
                    ' gives colCrossGirder1. Whatever fails every test reaches colCrossGirder2.
                    If IsBigger(elem, subElem, isSubBigger) Then
                        colCrossGirder1.Add(subElem)
                        Continue For
                    ElseIf isParrallel Then
                        If subElem.Id.IntegerValue < elem.Id.IntegerValue Then
                            colCrossGirder1.Add(subElem)
                            Continue For
                        End If
                    End If

                Else
                    If LayerObjectClass.SubIsVisible(girderObj, bsBeamBegPoint) Or LayerObjectClass.SubIsVisible(girderObj, bsBeamEndPoint) Then
                        '对于已经大于了curEle 已认第一个为准 已经返回，bug614 2017年9月20日
                        If OverlayClass.IsOnObjPath(girderObj, bsBeamBegPoint) Or OverlayClass.IsOnObjPath(girderObj, bsBeamEndPoint) Then

                        Else
                            colCrossGirder1.Add(subElem)
                            Continue For
                        End If
                    End If

                    Dim isSubElemBigger As Boolean = False
                    If IsBigger(elem, subElem, isSubElemBigger) Then
                        colCrossGirder1.Add(subElem)
                        Continue For
                    ElseIf isParrallel Then
                        If subElem.Id.IntegerValue < elem.Id.IntegerValue Then
                            colCrossGirder1.Add(subElem)
                            Continue For
                        End If
                    End If
                End If


                colCrossGirder2.Add(subElem)
                Continue For
            ElseIf (YHeight > XHeight) Then
                colCrossGirder2.Add(subElem)
                Continue For
            Else


                Dim xScale As Double = 1
                '截面 不再判断第二层
                If IsHaveBiggerGirder(colObjGirder, GriderMidLine, curEle, girderCol, isSubBigger, xScale) Then
                    ' A bigger crossing element goes to colCrossGirder1. subAngle is either
                    ' subcross, or |height − subcross| when the bottoms align; for example, height
                    ' 600 and subcross 200 give 400.
                    If isSubBigger Then

                        If Not isParentViewOn Then
                            subAngle = subcross
                        Else
                            subAngle = Math.Abs(height - subcross)
                        End If

                        colCrossGirder1.Add(subElem)
                        Continue For ' 2018年1月14日 梁足后计算梁头的 按梁足的处理0003.rvt id16990
                    Else
                        '下翻梁 2019年1月26日 bug1542 下面这个地方 处理柱为地面 它包含上下两个梁的问题 参考bug1527
                        '2019年5月25日 bug1937 看 帖模到梁头 512mm

                        If girderCol.Id = elem.Id Then '2019年5月25日 hb03.rvt
                            ' When the bigger girder found is the current element itself, the
                            ' crossing element goes to colCrossGirder1; any other girder sends it
                            ' to colCrossGirder2.
                            If Not isParentViewOn Then
                                subAngle = subcross
                            Else
                                subAngle = Math.Abs(height - subcross)
                            End If
                            colCrossGirder1.Add(subElem)
                            Continue For
                        Else
                            colCrossGirder2.Add(subElem)
                            Continue For
                        End If
                    End If

                    '往下走得到的subAngle 有可能小于  -500 / 304.8 / 304.8，
                    '这个值应该被忽略掉（意味着错误）bug638、640 2017年9月26日

                Else
                    If YHeight > XHeight Then
                        colCrossGirder2.Add(subElem)
                        Continue For
                    Else

                        ' Without a bigger girder, the element goes to colCrossGirder1, with
                        ' subAngle derived the same way as above.
                        If Not isParentViewOn Then
                            subAngle = subcross
                        Else
                            '2019年9月19日
                            subAngle = Math.Abs(height - subcross)
                        End If

                        colCrossGirder1.Add(subElem)
                        Continue For
                    End If
                End If
            End If


            colCrossGirder2.Add(subElem)
        Next

    End Sub

    ''' <summary>
    ''' Returns True when the line graphy is Nothing or is a UnionBlock, and False for any other
    ''' graphy.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function IsGirderBaseOnFace(lineGraphy As GraphicsBlock) As Boolean
        If lineGraphy Is Nothing OrElse TypeOf lineGraphy Is UnionBlock Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
