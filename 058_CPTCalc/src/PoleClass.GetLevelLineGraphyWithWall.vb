' Collects the plan regions where a host pole or wall overlaps the other elements that cross its
' height band, each tagged with the crossing element and its top and bottom elevation. The host's
' own footprint and absolute height range are read first. Then each crossing collection is handled
' in turn: walls, five solid-based groups, and hosted openings or family instances. For each
' element that passes IsCross, its plan outline is intersected with lineGraphy through
' OverlayClass.GetOverObj1Graphy. Each resulting piece becomes a LevelLineGraphy, and most pieces
' are also added to the ByRef twallLineParam list. The caller's earlier overlap records are
' appended last.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms
Imports CadLib
Imports GraphicsMathLib
Imports ElevationLib
Imports CptLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 获取梁所在层与其他层叠加的区域（Wall导墙) 
    ''' </summary>
    Public Function GetLevelLineGraphyWithWall(ByVal host As Element, ByVal xs As Double, ByVal lineGraphy As GraphicsBlock,
                                           ByVal poleWallGirderLineParam As List(Of OverObjClass),
                                           ByVal colCrossYZZ As Collection, ByVal colCrossYZL As Collection, ByVal colCrossYZQ As Collection, ByVal colCrossWall As Collection,
                                           ByVal isCalcEdgeOverlay As Boolean, ByRef twallLineParam As List(Of OverObjClass), ByVal colCrossYZB As Collection, ByVal colCrossMCD As Collection) As List(Of LevelLineGraphy)
        ' Entries are appended in a fixed order: walls, the YZZ, YZB, YZQ, YZQ+B+W and YZL solids,
        ' MCD openings, and finally the caller's poleWallGirderLineParam records.
        Dim temColLevelLine As List(Of LevelLineGraphy) = New List(Of LevelLineGraphy) '仅用于楼层表
        ' twallLineParam is ByRef, so a caller that passes Nothing gets a fresh list back. Entries
        ' the caller already supplied are kept, and new ones are appended after them.
        If twallLineParam Is Nothing Then
            twallLineParam = New List(Of OverObjClass)
        End If

        ' When all six crossing collections are Nothing or empty, an empty list comes back at
        ' once. In that case poleWallGirderLineParam is not copied either, even if it has entries.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            If colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0 Then
                If colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0 Then
                    If colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0 Then
                        If colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0 Then
                            If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then Return temColLevelLine
                        End If
                    End If
                End If
            End If
        End If

        Dim lineGraphy1 As GraphicsBlock = Nothing

        ' The host's own plan outline is filled in here. It is used only in the wall loop, to pick
        ' between edge-filtered and unfiltered handling. Without it nothing is computed.
        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, host, lineGraphy1)
        If lineGraphy1 Is Nothing Then Return temColLevelLine

        ' These stay 0 unless Judgement classes the host as a pole or a wall. Otherwise every
        ' IsCross test below runs against a range of 0 to 0.
        Dim pHeight As Double = 0
        Dim pDHeight As Double = 0
        Dim hostType As String = MemoryProperDataClass.GetComponentClassName(host, m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
        Dim cjudge As New Judgement
        If cjudge.IsPole(hostType) Then
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, host, pHeight, pDHeight)
        ElseIf cjudge.IsWall(hostType) Then
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, host, pHeight, pDHeight)
        End If
        ' cType is shared by the wall loop and the MCD loop. Each element that passes the height
        ' test overwrites it before it is compared.
        Dim [cType] As String = String.Empty

        If Not (colCrossWall Is Nothing OrElse colCrossWall.Count = 0) Then
            For Each elem As Element In colCrossWall
                ' Only Revit Wall instances are handled here. Any other element in colCrossWall is
                ' silently ignored.
                If TypeOf (elem) Is Wall Then
                    Dim hostFactor As Double = 1
                    ' hostFactor is fixed at 1, so this test reduces to whether xs is within
                    ' 0.0001 of 1. For example, xs = 1.5 skips every wall, while xs = 1.00005
                    ' processes them.
                    If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(hostFactor - 1) < 0.0001 Then
                        Continue For
                    End If
                    Dim topHostHeight As Integer = 0
                    Dim bottomHostHeight As Integer = 0
                    If Math.Abs(hostFactor - 1) < 0.0001 Then
                        MemoryProperDataClass.GetWallAbsoluteUDHeight(elem.Document, elem, topHostHeight, bottomHostHeight)
                    Else
                        Dim box As BoundingBoxXYZ = elem.BoundingBox(m_doc.GetElement(elem.OwnerViewId))
                        Dim zMax As Double = box.Max.Z * 304.8
                        Dim zMin As Double = box.Min.Z * 304.8
                        topHostHeight = zMax
                        bottomHostHeight = zMin
                    End If
                    ' CInt rounds half to even, so a height of 2500.5 becomes 2500 and 2501.5
                    ' becomes 2502 before IsCross compares the ranges.
                    Dim ipHeight As Integer = CInt(pHeight)
                    Dim ipDHeight As Integer = CInt(pDHeight)
                    If IsCross(ipHeight, ipDHeight, topHostHeight, bottomHostHeight, 0) Then
                        [cType] = MemoryProperDataClass.GetComponentClassName(elem, m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))

                        Dim tHost As GraphicsBlock = BaseGraphy.GetWallGraphy(elem)

                        If Not tHost Is Nothing Then
                            Dim colGraphy_result As GraphicsBlock() = Nothing
                            ' colGraphy_result receives the pieces of lineGraphy that fall inside
                            ' the wall outline. If it stays Nothing, the wall contributes no
                            ' entries.
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, tHost, colGraphy_result)
                            If Not colGraphy_result Is Nothing Then
                                ' When the host footprint itself overlaps the wall outline, pieces
                                ' lying on the wall's outline path may be discarded. Otherwise
                                ' every overlap piece is kept.
                                If OverlayClass.IsOverGraphy1(lineGraphy1, tHost) Then
                                    For Each g1 As GraphicsBlock In colGraphy_result
                                        ' With edge overlay off, any piece on the wall path is
                                        ' dropped. With it on, only walls of the two class names
                                        ' tested below lose such pieces.
                                        If Not isCalcEdgeOverlay Then
                                            If OverlayClass.IsOnObjPath(tHost, g1) Then
                                                Continue For
                                            End If
                                        Else
                                            If ([cType] = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4488) OrElse [cType] = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4500)) AndAlso OverlayClass.IsOnObjPath(tHost, g1) Then
                                                Continue For
                                            End If
                                        End If

                                        Dim levelLine As New LevelLineGraphy
                                        levelLine.lineGraphy = g1
                                        levelLine.upheight = topHostHeight
                                        levelLine.downheight = bottomHostHeight
                                        levelLine.elem = elem
                                        temColLevelLine.Add(levelLine)
                                        ' Only walls whose class name matches one of these two
                                        ' values are also recorded in twallLineParam. Every other
                                        ' crossing wall appears only in the returned list.
                                        If [cType] = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4468) OrElse [cType] = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4478) Then
                                            Dim overObj As New OverObjClass
                                            overObj.obj = g1
                                            overObj.upHeight = topHostHeight
                                            overObj.downHeight = bottomHostHeight
                                            overObj.id = elem.Id.IntegerValue
                                            twallLineParam.Add(overObj)
                                        End If
                                    Next
                                Else
                                    ' No path filtering is applied here. Each overlap piece is
                                    ' recorded with the wall's heights, and it goes into
                                    ' twallLineParam under the same two class names as above.
                                    For Each g As GraphicsBlock In colGraphy_result
                                        Dim levelLine As New LevelLineGraphy
                                        levelLine.lineGraphy = g
                                        levelLine.upheight = topHostHeight
                                        levelLine.downheight = bottomHostHeight
                                        levelLine.elem = elem
                                        temColLevelLine.Add(levelLine)
                                        If [cType] = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4468) OrElse [cType] = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4478) Then
                                            Dim overObj As New OverObjClass
                                            overObj.obj = g
                                            overObj.upHeight = topHostHeight
                                            overObj.downHeight = bottomHostHeight
                                            overObj.id = elem.Id.IntegerValue
                                            twallLineParam.Add(overObj)
                                        End If

                                    Next
                                End If

                            End If
                        End If
                    End If
                End If
            Next
        End If

        '查找楼板穿过的部件
        If Not (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) Then
            ' This loop and the four after it share one pattern: extract a solid, read its
            ' vertical extent, test it against the host range, take its lowest bottom face as the
            ' plan outline, and intersect that outline with lineGraphy.
            For Each elem As Element In colCrossYZZ
                Dim sld As Solid = PoleClass.GetYZZSolid(elem)
                ' Elements without a usable solid are skipped without any error.
                If sld Is Nothing Then Continue For
                Dim box As BoundingBoxXYZ = sld.GetBoundingBox
                ' The box corners are local to the box transform, so the origin Z is added to get
                ' the model elevation, and feet are converted to millimetres. For example, Max.Z 2
                ' with origin Z 8 gives 10 ft, which is 3048 mm.
                Dim topHostHeight As Integer = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                Dim bottomHostHeight As Integer = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                If IsCross(CInt(pHeight), CInt(pDHeight), topHostHeight, bottomHostHeight, 0) Then
                    ' The lowest bottom face serves as the element's plan outline. If it is
                    ' Nothing, the element adds no entries even though its heights cross.
                    Dim tHost As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(sld)
                    If Not tHost Is Nothing Then
                        Dim colGraphy_result As GraphicsBlock()
                        colGraphy_result = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, tHost, colGraphy_result)
                        If Not colGraphy_result Is Nothing Then
                            For Each g As GraphicsBlock In colGraphy_result
                                Dim levelLine As New LevelLineGraphy
                                levelLine.lineGraphy = g
                                levelLine.upheight = topHostHeight
                                levelLine.downheight = bottomHostHeight
                                levelLine.elem = elem
                                temColLevelLine.Add(levelLine)

                                ' Unlike walls, every overlap piece from these solid-based
                                ' elements is also pushed into twallLineParam, keyed by the
                                ' element's integer Id.
                                Dim overObj As New OverObjClass
                                overObj.obj = g
                                overObj.upHeight = topHostHeight
                                overObj.downHeight = bottomHostHeight
                                overObj.id = elem.Id.IntegerValue
                                twallLineParam.Add(overObj)

                            Next
                        End If
                    End If
                End If
            Next
        End If

        '查找CLDB穿过的部件
        If Not (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) Then
            ' Same handling as the YZZ loop, but the solid comes from GetYZBSolid.
            For Each elem As Element In colCrossYZB
                Dim sld As Solid = PoleClass.GetYZBSolid(elem)
                If sld Is Nothing Then Continue For
                Dim box As BoundingBoxXYZ = sld.GetBoundingBox
                Dim topHostHeight As Integer = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                Dim bottomHostHeight As Integer = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                If IsCross(CInt(pHeight), CInt(pDHeight), topHostHeight, bottomHostHeight, 0) Then
                    Dim tHost As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(sld)
                    If Not tHost Is Nothing Then
                        Dim colGraphy_result As GraphicsBlock()
                        colGraphy_result = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, tHost, colGraphy_result)
                        If Not colGraphy_result Is Nothing Then
                            For Each g As GraphicsBlock In colGraphy_result
                                Dim levelLine As New LevelLineGraphy
                                levelLine.lineGraphy = g
                                levelLine.upheight = topHostHeight
                                levelLine.downheight = bottomHostHeight
                                levelLine.elem = elem
                                temColLevelLine.Add(levelLine)

                                Dim overObj As New OverObjClass
                                overObj.obj = g
                                overObj.upHeight = topHostHeight
                                overObj.downHeight = bottomHostHeight
                                overObj.id = elem.Id.IntegerValue
                                twallLineParam.Add(overObj)

                            Next
                        End If
                    End If
                End If
            Next
        End If


        '查找C-TJQ穿过的部件，自动取坐标最大高度
        If Not (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) Then
            ' colCrossYZQ is walked here with GetYZQSolid and again in the next loop with
            ' GetYZQBWSolid. An element that yields both solids can therefore contribute two sets
            ' of entries.
            For Each elem As Element In colCrossYZQ
                Dim sld As Solid = PoleClass.GetYZQSolid(elem)
                If sld Is Nothing Then Continue For
                Dim box As BoundingBoxXYZ = sld.GetBoundingBox
                Dim topHostHeight As Integer = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                Dim bottomHostHeight As Integer = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                If IsCross(CInt(pHeight), CInt(pDHeight), topHostHeight, bottomHostHeight, 0) Then
                    Dim tHost As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(sld)
                    If Not tHost Is Nothing Then
                        Dim colGraphy_result As GraphicsBlock()
                        colGraphy_result = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, tHost, colGraphy_result)
                        If Not colGraphy_result Is Nothing Then
                            For Each g As GraphicsBlock In colGraphy_result
                                Dim levelLine As New LevelLineGraphy
                                levelLine.lineGraphy = g
                                levelLine.upheight = topHostHeight
                                levelLine.downheight = bottomHostHeight
                                levelLine.elem = elem
                                temColLevelLine.Add(levelLine)

                                Dim overObj As New OverObjClass
                                overObj.obj = g
                                overObj.upHeight = topHostHeight
                                overObj.downHeight = bottomHostHeight
                                overObj.id = elem.Id.IntegerValue
                                twallLineParam.Add(overObj)

                            Next
                        End If
                    End If
                End If
            Next
        End If

        '查找C-TJQ+B+W穿过的部件，自动取坐标最大高度
        If Not (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) Then
            ' This second pass over colCrossYZQ differs from the previous one only in the solid
            ' extractor. Its heights come from that solid's own bounding box.
            For Each elem As Element In colCrossYZQ
                Dim sld As Solid = PoleClass.GetYZQBWSolid(elem)
                If sld Is Nothing Then Continue For
                Dim box As BoundingBoxXYZ = sld.GetBoundingBox
                Dim topHostHeight As Integer = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                Dim bottomHostHeight As Integer = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                If IsCross(CInt(pHeight), CInt(pDHeight), topHostHeight, bottomHostHeight, 0) Then
                    Dim tHost As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(sld)
                    If Not tHost Is Nothing Then
                        Dim colGraphy_result As GraphicsBlock()
                        colGraphy_result = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, tHost, colGraphy_result)
                        If Not colGraphy_result Is Nothing Then
                            For Each g As GraphicsBlock In colGraphy_result
                                Dim levelLine As New LevelLineGraphy
                                levelLine.lineGraphy = g
                                levelLine.upheight = topHostHeight
                                levelLine.downheight = bottomHostHeight
                                levelLine.elem = elem
                                temColLevelLine.Add(levelLine)

                                Dim overObj As New OverObjClass
                                overObj.obj = g
                                overObj.upHeight = topHostHeight
                                overObj.downHeight = bottomHostHeight
                                overObj.id = elem.Id.IntegerValue
                                twallLineParam.Add(overObj)

                            Next
                        End If
                    End If
                End If
            Next
        End If

        '查找CDZ穿过的部件
        If Not colCrossYZL Is Nothing AndAlso colCrossYZL.Count > 0 Then
            ' This is the last solid-based group. Its guard is written as a positive check, but it
            ' behaves the same way as the guards above.
            For Each elem As Element In colCrossYZL

                Dim sld As Solid = PoleClass.GetYZLSolid(elem)
                If sld Is Nothing Then Continue For
                Dim box As BoundingBoxXYZ = sld.GetBoundingBox
                Dim topHostHeight As Integer = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                Dim bottomHostHeight As Integer = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                If IsCross(CInt(pHeight), CInt(pDHeight), topHostHeight, bottomHostHeight, 0) Then
                    Dim tHost As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(sld)
                    If Not tHost Is Nothing Then
                        Dim colGraphy_result As GraphicsBlock()
                        colGraphy_result = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, tHost, colGraphy_result)
                        If Not colGraphy_result Is Nothing Then
                            For Each g As GraphicsBlock In colGraphy_result
                                Dim levelLine As New LevelLineGraphy
                                levelLine.lineGraphy = g
                                levelLine.upheight = topHostHeight
                                levelLine.downheight = bottomHostHeight
                                levelLine.elem = elem
                                temColLevelLine.Add(levelLine)

                                Dim overObj As New OverObjClass
                                overObj.obj = g
                                overObj.upHeight = topHostHeight
                                overObj.downHeight = bottomHostHeight
                                overObj.id = elem.Id.IntegerValue
                                twallLineParam.Add(overObj)

                            Next
                        End If
                    End If
                End If
            Next
        End If

        'MCD查找 2017.03.15
        '计算套管的标高范围
        If Not (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) Then
            For Each elem As Element In colCrossMCD
                '查找套管的高度范围
                Dim hostArea As Integer = 0
                '套管的主体
                Dim mcdhostElem As Element = Nothing
                ' Only FamilyInstance and Opening elements have their host read. Any other element
                ' type leaves mcdhostElem as Nothing and is skipped entirely.
                If TypeOf elem Is FamilyInstance Then
                    mcdhostElem = CType(elem, FamilyInstance).Host
                ElseIf TypeOf elem Is Autodesk.Revit.DB.Opening Then
                    mcdhostElem = CType(elem, Autodesk.Revit.DB.Opening).Host
                End If
                '计算主体的标准范围
                If mcdhostElem IsNot Nothing Then
                    ' The host's ply thickness sets how wide the opening's centre line is widened.
                    ' Half of it is applied on each side further down.
                    Dim wplynum As Integer = MemoryProperDataClass.GetWallPlyByType(m_doc, mcdhostElem) '包络层厚度
                    hostArea = CInt(wplynum)

                    ' 检查构件的是否与套管的绝对高程相交
                    Dim mcdTopHeight As Double = 0
                    Dim mcdBottomHeight As Double = 0
                    ' The height test here uses the element's own real top and bottom, not those
                    ' of its host. For Opening elements, these same values become the stored
                    ' heights in the else branch.
                    MemoryProperDataClass.GetMCDRealUDHeight(m_doc, elem, mcdTopHeight, mcdBottomHeight)
                    If IsCross(CInt(pHeight), CInt(pDHeight), CInt(mcdTopHeight), CInt(mcdBottomHeight), 0) Then
                        [cType] = MemoryProperDataClass.GetComponentClassName(elem, m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                        ' This is a plain string comparison against a literal. Any other class
                        ' name falls through to the hole or door-window path.
                        If [cType] = "C－mlc" Then
                            '读取管线布置的主体范围
                            Dim mcdLoc As Collection = BaseGraphy.ConstructMLCLocation(m_doc, elem) '原来的中心线的方位
                            For Each line_comp As LevelLineGraphy In mcdLoc
                                '管线布置中心线放大（向左向右各放大mcd主体包络板厚度/2之和）
                                Dim graphyObj As GraphicsBlock = BaseGraphy.GetAreaObj(line_comp.lineGraphy, CInt(hostArea / 2))
                                If graphyObj IsNot Nothing Then
                                    '求重叠区域
                                    Dim rAreaObjs As GraphicsBlock() = Nothing
                                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, graphyObj, rAreaObjs)
                                    ' This Continue For moves on to the next centre line of the
                                    ' same element, not to the next element.
                                    If rAreaObjs Is Nothing Then Continue For
                                    For Each t As GraphicsBlock In rAreaObjs
                                        Dim cLevelLineGraphy As New LevelLineGraphy
                                        cLevelLineGraphy.lineGraphy = t
                                        ' Heights here come from each centre-line record returned
                                        ' by ConstructMLCLocation, not from mcdTopHeight and
                                        ' mcdBottomHeight.
                                        cLevelLineGraphy.upheight = line_comp.upheight
                                        cLevelLineGraphy.downheight = line_comp.downheight
                                        cLevelLineGraphy.elem = elem
                                        temColLevelLine.Add(cLevelLineGraphy)
                                    Next
                                End If
                            Next
                        Else
                            '得到管线布置的范围图形
                            Dim mcdLoc As GraphicsBlock = Nothing
                            ' Openings, including polygonal ones, use the hole location. Every
                            ' other FamilyInstance is treated as a door or window.
                            If TypeOf elem Is Autodesk.Revit.DB.Opening Then
                                '洞的中心线的方位
                                mcdLoc = BaseGraphy.ConstructHoleLocation(m_doc, elem) '（包含多边形洞口）
                            Else
                                '门窗的中心线的方位
                                mcdLoc = BaseGraphy.ConstructDoorWindowLocation(m_doc, elem)
                            End If
                            '放大
                            If mcdLoc IsNot Nothing Then
                                '管线布置中心线放大（向左向右各放大mcd主体包络板厚度/2之和）
                                Dim graphyObj As GraphicsBlock = BaseGraphy.GetAreaObj(mcdLoc, CInt(hostArea / 2))
                                If graphyObj IsNot Nothing Then
                                    '求重叠区域
                                    Dim rAreaObjs As GraphicsBlock() = Nothing
                                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, graphyObj, rAreaObjs)
                                    ' Here Continue For belongs to the element loop, so an empty
                                    ' overlap ends the work for this element.
                                    If rAreaObjs Is Nothing Then Continue For
                                    For Each t As GraphicsBlock In rAreaObjs
                                        Dim cLevelLineGraphy As New LevelLineGraphy
                                        cLevelLineGraphy.lineGraphy = t
                                        ' MCD pieces are added only to the returned list. They are
                                        ' never written into twallLineParam.
                                        cLevelLineGraphy.upheight = mcdTopHeight
                                        cLevelLineGraphy.downheight = mcdBottomHeight
                                        cLevelLineGraphy.elem = elem
                                        temColLevelLine.Add(cLevelLineGraphy)
                                    Next

                                End If
                            End If

                        End If
                    End If

                End If

            Next
        End If

        '有墙梁柱板洞重叠区域
        If Not poleWallGirderLineParam Is Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            ' The caller's earlier overlap records are turned into LevelLineGraphy entries
            ' unchanged, after all newly computed pieces.
            For Each ne As OverObjClass In poleWallGirderLineParam
                ' Records that are Nothing or have an id of 0 are skipped, so only records tied to
                ' an element id are copied.
                If ne Is Nothing OrElse ne.id = 0 Then Continue For
                Dim cLevelLineGraphy As New LevelLineGraphy
                cLevelLineGraphy.lineGraphy = ne.obj
                cLevelLineGraphy.upheight = ne.upHeight
                cLevelLineGraphy.downheight = ne.downHeight
                ' The element is resolved through PubModule.m_doc rather than the m_doc member
                ' used above, so the id must belong to that document.
                cLevelLineGraphy.elem = PubModule.m_doc.GetElement(New ElementId(ne.id))
                temColLevelLine.Add(cLevelLineGraphy)
            Next

        End If
        ' The list may be empty but is never Nothing. Pieces computed from the same element may
        ' appear more than once.
        Return temColLevelLine
    End Function

End Class
