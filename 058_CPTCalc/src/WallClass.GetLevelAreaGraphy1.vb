' Collects the horizontal bands that cross a wall's area graphic at a given plan point: crossing
' beams, crossing floor or ceiling boards, and caller-supplied parameter areas. For each beam or
' board it finds the top and bottom elevations in millimetres by passing a vertical line through
' the point and intersecting the element's top and bottom faces. An element is kept only if its
' outline overlaps areaGraphy, and it is then stored as a LevelAreaGraphy holding the outline, the
' heights and the element. Results are in this order: beams, then boards, then the parameter
' entries unchanged.
Imports Autodesk.Revit.DB
Imports CadLib
Imports ComponentLib.GeometryClass
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
  
    ''' <summary>
    ''' pt is in millimetres (it is divided by 304.8 to get Revit feet). The result is a Collection
    ''' of LevelAreaGraphy in which upheight and downheight are whole millimetres.
    ''' </summary>
    Private Function GetLevelAreaGraphy1(ByVal wall As Element,
                                         ByVal isContainVerticalGirder As Boolean,
                                         ByVal pt As PointDouble,
                                         ByVal areaGraphy As GraphicsBlock,
                                         ByVal colCrossGirder As Collection,
                                         ByVal colCrossFloor As Collection,
                                         colParam As Microsoft.VisualBasic.Collection) As Collection
        Dim col As New Collection
        ' An early empty result happens only when all three input collections are missing or
        ' empty.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
                If colParam Is Nothing OrElse colParam.Count = 0 Then
                    Return col
                End If
            End If
        End If
        Dim wallDownH As Double = 0
        Dim wallUpH As Double = 0
        ' Both heights are filled by reference. Only wallUpH is read later, in the T-wall beam
        ' test.
        GetWallAbsoluteUDHeight(wall.Document, wall, wallDownH, wallUpH)
        Dim middleObj As GraphicsBlock = GetWallMidlineObj(wall)
        Dim wallObj As GraphicsBlock = GetWallGraphy(wall)
        Dim wallPly As Double = GetWallPlyByType(m_doc, wall)
        ' If the type gives no thickness, the wall's Width in feet is converted to millimetres.
        ' For example, 0.5 ft gives 152.4.
        If wallPly = 0 Then wallPly = CType(wall, Wall).Width * 304.8
        ' This returns empty even when colParam has entries, because the parameter loop is never
        ' reached.
        If middleObj Is Nothing OrElse wallObj Is Nothing Then
            Return col
        End If
        Dim tWall = IsTWall(wall) '是否为T型墙
        Dim gClass As New GriderClass
        
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each elem As Element In colCrossGirder
                Dim num1 As Integer = 0, num2 As Integer = 0
                Dim retObj As GraphicsBlock = GriderClass.GetGirderLine(elem)
                '确定垂直梁的相交线位置
                retObj = gClass.GetExtendGirderLocation(retObj, elem, colCrossGirder)
                If retObj Is Nothing Then Continue For
                ' A beam is treated as unscaled when its factor is within 1e-7 of 1. Its absolute
                ' top and bottom are read first; the probe below then replaces them.
                If Math.Abs(GriderClass.GetGirderXS(retObj, elem) - 1) < 0.0000001 Then
                    GetQFAbsoluteUDHeight(m_doc, m_app, elem, num2, num1)
                    Dim beamW As Double = 0
                    GetGriderHeight(m_doc, elem, beamW, 0, Nothing)

                    ' An unscaled beam whose top minus bottom matches its depth within PRECISION
                    ' is skipped entirely. For example, top 3000, bottom 2400 and depth 600 gives
                    ' no entry. Only scaled beams, or beams that fail this check, go on to the
                    ' probe.
                    If Math.Abs(num1 - num2 - beamW) < PRECISION Then
                        Continue For
                    End If
                End If
                Dim bottomFace As Face = CalcGeometry3D.GetBottomFace(elem, True)
                Dim topFace As Face = CalcGeometry3D.GetTopFace(elem, True)
                If bottomFace IsNot Nothing AndAlso topFace IsNot Nothing Then
                    ' The plan point is converted from millimetres to feet, so 3048 becomes 10.
                    Dim x As Double = pt.X / 304.8, y = pt.Y / 304.8
                    ' The probe is centred on the bottom face's elevation at surface parameter
                    ' (0.5, 0.5).
                    Dim z As Double = bottomFace.Evaluate(New UV(0.5, 0.5)).Z
                    ' The probe runs 40 ft above and 40 ft below that elevation, so it reaches
                    ' both faces unless they lie farther away.
                    Dim p1 As New XYZ(x, y, z + 40), p2 As New XYZ(x, y, z - 40)
                    Dim ln As Line = CreateLine(p1, p2)

                    ' Planar faces go through the helper. Other faces use Face.Intersect and take
                    ' the first hit.
                    If TypeOf bottomFace Is PlanarFace Then
                        Dim ppp = CalcGeometry3D.GetLineIntersectionPlanarFace(ln, CType(bottomFace, PlanarFace))
                        If ppp IsNot Nothing Then
                            ' CInt rounds to the nearest integer, with ties going to even. For
                            ' example, Z 9.5 ft is 2895.6 mm, which becomes 2896. If there is no
                            ' hit, num2 keeps its earlier value, which is either the absolute
                            ' height or 0.
                            num2 = CInt(ppp.Z * 304.8)
                        End If
                    Else
                        Dim res As IntersectionResultArray = Nothing
                        bottomFace.Intersect(ln, res)
                        If res IsNot Nothing AndAlso res.Size > 0 Then
                            num2 = CInt(res(0).XYZPoint.Z * 304.8)
                        End If
                    End If
                    '求定点上表面标高
                    If TypeOf topFace Is PlanarFace Then
                        Dim pp = CalcGeometry3D.GetLineIntersectionPlanarFace(ln, CType(topFace, PlanarFace))
                        If pp IsNot Nothing Then
                            num1 = CInt(pp.Z * 304.8)
                        End If
                    Else
                        Dim res As IntersectionResultArray = Nothing
                        topFace.Intersect(ln, res)
                        If res IsNot Nothing AndAlso res.Size > 0 Then
                            num1 = CInt(res(0).XYZPoint.Z * 304.8)
                        End If
                    End If
                End If

                ' For a T-wall, only polyline beams parallel to the midline are considered. Those
                ' that IsAnGirder accepts for this wall thickness and beam width are also dropped
                ' when their bottom lies above the wall top.
                If tWall Then
                    If TypeOf retObj Is PolyLineBlock Then
                        '矩形梁去掉平行两侧的
                        If Not LayerObjectClass.IsParallelObj(middleObj, retObj) Then Continue For
                        Dim girder_w As Double = 0
                        GetGriderHeight(m_doc, elem, 0, girder_w, Nothing)
                        If IsAnGirder(middleObj, CInt(wallPly), retObj, CInt(girder_w)) AndAlso wallUpH < num2 Then Continue For
                    End If
                ElseIf TypeOf retObj Is PolyLineBlock AndAlso Not isContainVerticalGirder AndAlso Not LayerObjectClass.IsParallelObj(middleObj, retObj) Then '不是T型墙
                    '矩形梁去掉平行两侧的
                    Continue For
                End If

                Dim h1 = 0 '记录梁的宽
                Dim h2 = 0
                ' The beam width is returned through the second output, h1. The first output, h2,
                ' is not used.
                GetGriderHeight(m_doc, elem, h2, h1, m_app)


                ' The outline is the beam line widened by half the width on each side. For
                ' example, h1 = 300 gives 150.
                Dim areaObj As GraphicsBlock = BaseGraphy.GetAreaObj(retObj, CInt(h1 / 2))
                If areaObj IsNot Nothing Then
                    ' Only bands whose outline overlaps the wall's area graphic are kept.
                    If OverlayClass.IsOverGraphy1(areaGraphy, areaObj) Then
                        Dim modWallArea As New LevelAreaGraphy
                        modWallArea.areaGraphy = areaObj
                        modWallArea.upheight = num1
                        modWallArea.downheight = num2
                        modWallArea.elem = elem
                        col.Add(modWallArea)
                    End If
                End If
            Next
        End If

        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then '天花板
            For Each elem As Element In colCrossFloor
                Dim scale As Double = 1
                ' Custom ceiling family instances keep scale 1, so they always take the
                ' exact-thickness check below.
                If TypeOf elem Is FamilyInstance Then '自定义天花板
                Else
                    scale = BoardClass.GetBoardXS(elem.Document, m_app, elem, False)
                End If
                Dim num1 As Integer = 0, num2 As Integer = 0
                If Math.Abs(scale - 1) < 0.0000001 Then
                    GetBoardAbsoluteUDHeight(m_doc, elem, num1, num2)
                    ' This check works the opposite way to the beam check. An unscaled board is
                    ' skipped unless num1 − num2 equals its type thickness exactly, with no
                    ' tolerance. Scaled boards always go on to the probe.
                    If Math.Abs(num1 - num2 - GetBoardPlyByType(m_doc, elem)) <> 0 Then
                        Continue For
                    End If
                End If

                ' These are the host object's faces. They are probed the same way as the beam
                ' faces above.
                Dim bottomFace As Face = CalcGeometry3D.GetHostObjectBottomFace(elem)
                Dim topFace As Face = CalcGeometry3D.GetHostObjectTopFace(elem)

                Dim x As Double = pt.X / 304.8, y = pt.Y / 304.8
                Dim z As Double = bottomFace.Evaluate(New UV(0.5, 0.5)).Z
                Dim p1 As New XYZ(x, y, z + 40), p2 As New XYZ(x, y, z - 40)
                Dim ln As Line = CreateLine(p1, p2)

                If TypeOf bottomFace Is PlanarFace Then
                    Dim ppp = CalcGeometry3D.GetLineIntersectionPlanarFace(ln, CType(bottomFace, PlanarFace))
                    If ppp IsNot Nothing Then
                        num2 = CInt(ppp.Z * 304.8)
                    End If
                Else
                    Dim res As IntersectionResultArray = Nothing
                    bottomFace.Intersect(ln, res)
                    If res IsNot Nothing AndAlso res.Size > 0 Then
                        num2 = CInt(res(0).XYZPoint.Z * 304.8)
                    End If
                End If
                '求定点上表面标高
                If TypeOf topFace Is PlanarFace Then
                    Dim pp = CalcGeometry3D.GetLineIntersectionPlanarFace(ln, CType(topFace, PlanarFace))
                    If pp IsNot Nothing Then
                        num1 = CInt(pp.Z * 304.8)
                    End If
                Else
                    Dim res As IntersectionResultArray = Nothing
                    topFace.Intersect(ln, res)
                    If res IsNot Nothing AndAlso res.Size > 0 Then
                        num1 = CInt(res(0).XYZPoint.Z * 304.8)
                    End If
                End If

                ' The board outline comes from its bottom face and is not offset.
                Dim areaObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(elem)
                If areaObj IsNot Nothing Then
                    If OverlayClass.IsOverGraphy1(areaGraphy, areaObj) Then
                        Dim modWallArea As New LevelAreaGraphy
                        modWallArea.areaGraphy = areaObj
                        modWallArea.upheight = num1
                        modWallArea.downheight = num2
                        modWallArea.elem = elem
                        col.Add(modWallArea)
                        Dim ls = gClass.GetHoleObj(m_doc, m_app, elem)
                        If ls IsNot Nothing AndAlso ls.Count > 0 Then
                            For Each obj As GraphicsBlock In ls
                                If OverlayClass.IsOverGraphy1(areaGraphy, obj) Then
                                    Dim modWallArea1 As New LevelAreaGraphy
                                    modWallArea1.areaGraphy = obj
                                    modWallArea1.upheight = num1
                                    modWallArea1.downheight = num2
                                    modWallArea1.elem = elem
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If

        ' Parameter entries are appended as given, with no overlap test or height probe. Each item
        ' is converted to LevelAreaGraphy on assignment, so an item of any other type fails at run
        ' time.
        If colParam IsNot Nothing AndAlso colParam.Count > 0 Then '参数区域
            For Each objs In colParam
                Dim modWallArea As LevelAreaGraphy = objs
                col.Add(modWallArea)
            Next
        End If
        Return col
    End Function

End Class
