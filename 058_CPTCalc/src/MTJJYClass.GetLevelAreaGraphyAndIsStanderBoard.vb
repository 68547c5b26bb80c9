' Finds the elements that lie over or under a host board in both plan and elevation, and sorts a
' board's solid faces into bottom, side and opening-side faces. GetLevelAreaGraphy filters the
' crossing elements by a coefficient, by their vertical position relative to the host and by plan
' overlap with the host's area graphics. It records each kept element's integer height range and
' any of its openings that also overlap, then appends the caller's precomputed pole, wall and
' girder areas. IsStanderBoard returns areas in square metres and volume in cubic metres through
' its ByRef arguments.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class MTJJYClass
    Inherits BaseGraphy

    '//楼板工况
    Function GetLevelAreaGraphy(host As Element, xs As Double, areaGraphy As GraphicsBlock, poleWallGirderAreaParam As Collection, colCrossFloor As Collection, ByRef colFloorHoleLevelGraphy As Collection) As Collection
        Dim colFloorLevelGraphy As New Collection
        '//没有与该构件相交的其他构件，返回
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            ' With no crossing elements the hole collection argument stays as the caller passed
            ' it, and the pole, wall and girder areas are not added either.
            Return colFloorLevelGraphy
        End If
        colFloorHoleLevelGraphy = New Collection
        Dim curEleAbsoluteUHeight As Double = 0
        Dim curEleAbsoluteDHeight As Double = 0
        ' The host's heights are later rounded with CInt so they can be compared against the cross
        ' elements' integer heights.
        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, host, curEleAbsoluteUHeight, curEleAbsoluteDHeight)
        Dim griderTool As New GriderClass
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each crossEle As Element In colCrossFloor
                Dim xs1 = 1.0
                ' Family instances keep coefficient 1 and go on only if their solid intersects the
                ' current element; other elements get their coefficient from BoardClass.
                If TypeOf crossEle Is FamilyInstance = False Then
                    xs1 = BoardClass.GetBoardXS(crossEle.Document, m_app, crossEle, False)
                Else
                    If Intersect.IsSolidIntersect(curEle, crossEle) = False Then Continue For
                End If
                ' Skips the element only when the host's coefficient differs from 1 while the
                ' cross element's equals 1, within 0.0001; every other pair goes on.
                If Not (Math.Abs(xs - 1.0) > 0.0001 AndAlso Math.Abs(xs1 - 1.0) < 0.0001) Then
                    Dim upheight As Integer = 0
                    Dim downheight As Integer = 0
                    If Math.Abs(xs1 - 1.0) < 0.0001 Then
                        If TypeOf crossEle Is Floor Then
                            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, crossEle, upheight, downheight)
                        ElseIf crossEle.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                            ' The arguments here are in the order down then up, the reverse of the
                            ' floor call.
                            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossEle, downheight, upheight)
                        End If
                    Else
                        If Intersect.IsSolidIntersect(curEle, crossEle) = False Then Continue For
                        Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, crossEle)
                        Dim bbx = crossEle.BoundingBox(m_doc.GetElement(crossEle.OwnerViewId))
                        ' Bounding box values are converted from feet to millimetres by 304.8.
                        Dim maxz As Double = bbx.Max.Z * 304.8
                        Dim minz As Double = bbx.Min.Z * 304.8
                        If ply = 0 Then
                            upheight = maxz
                            downheight = minz
                        Else
                            ' The range is centred on the box midpoint with the type thickness:
                            ' maxz 3300, minz 2900 and ply 200 give 3200 and 3000. Assigning to
                            ' Integer rounds any fraction.
                            upheight = (maxz + minz + ply) / 2.0
                            downheight = (maxz + minz - ply) / 2.0
                        End If
                    End If

                    Dim ply1 As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, crossEle)
                    ' Keeps the element only if its bottom lies below the host's bottom, or at the
                    ' same bottom with a larger element id. For two boards that share a bottom,
                    ' only the one with the smaller id collects the other.
                    If Not (downheight < CInt(curEleAbsoluteDHeight) OrElse (CInt(curEleAbsoluteDHeight) = downheight AndAlso crossEle.Id.IntegerValue > host.Id.IntegerValue)) Then
                        GoTo ee1
                    End If
                    Dim curUpHeight As Integer = CInt(curEleAbsoluteUHeight)
                    Dim curDownHeight As Integer = CInt(curEleAbsoluteDHeight)
                    Dim upHeight1 As Integer = upheight
                    Dim downHeight1 As Integer = downheight
                    Dim code4 As Integer = 0
                    ' An element whose range does not cross the host's range is still kept when
                    ' its top exactly meets the host's bottom, so a board directly underneath
                    ' counts.
                    If IsCross(curUpHeight, curDownHeight, upHeight1, downHeight1, code4) = False AndAlso Math.Abs(curEleAbsoluteDHeight - upheight) >= 0.00001 Then
                        GoTo ee1
                    End If

                    Dim boardAreaGraphy As GraphicsBlock = GetBoardBottomAreaObj(crossEle)
                    ' A null bottom area or one with no plan overlap with the host area drops the
                    ' element.
                    Dim b = boardAreaGraphy IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(areaGraphy, boardAreaGraphy)
                    If b = False Then GoTo ee1

                    Dim levelGraphy1 As New LevelAreaGraphy
                    levelGraphy1.areaGraphy = boardAreaGraphy
                    levelGraphy1.upheight = upheight
                    levelGraphy1.downheight = downheight
                    levelGraphy1.elem = crossEle
                    colFloorLevelGraphy.Add(levelGraphy1)
                    ' Openings take the heights of their board and are kept only where they
                    ' overlap the host area; they go to the ByRef hole list, not the result.
                    Dim collOpen As Collection = griderTool.GetHoleObj(m_doc, m_app, crossEle)
                    If collOpen IsNot Nothing AndAlso collOpen.Count > 0 Then
                        For Each ago As GraphicsBlock In collOpen
                            If OverlayClass.IsOverGraphy1(areaGraphy, ago) = True Then

                                Dim levelGraphy11 As New LevelAreaGraphy
                                levelGraphy11.areaGraphy = ago
                                levelGraphy11.upheight = upheight
                                levelGraphy11.downheight = downheight
                                levelGraphy11.elem = crossEle
                                colFloorHoleLevelGraphy.Add(levelGraphy11)
                            End If
                        Next

                    End If


                End If
ee1:
            Next
        End If
        If poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            ' These entries are added without the height or overlap tests, and their element is
            ' looked up again from the stored id.
            For Each crossObj As OverObjClass In poleWallGirderAreaParam
                Dim levelGraphy As New LevelAreaGraphy
                levelGraphy.areaGraphy = crossObj.obj
                levelGraphy.upheight = crossObj.upHeight
                levelGraphy.downheight = crossObj.downHeight
                levelGraphy.elem = m_doc.GetElement(New ElementId(crossObj.id))
                colFloorLevelGraphy.Add(levelGraphy)
            Next
        End If
        Return colFloorLevelGraphy
    End Function

    ''' <summary>
    ''' Accumulates into bottonArea without first resetting it, while sideArea and holeSideArea are
    ''' reset on the board path. The caller must supply non-null face lists because faces are added
    ''' to them.
    ''' </summary>
    Private Function IsStanderBoard(elem As Element, ByRef bottonArea As Double,
                              ByRef listBottomFace As List(Of Face),
                              ByRef sideArea As Double,
                              ByRef listSideFace As List(Of Face),
                              ByRef holeSideArea As Double,
                              ByRef listHoleSideFace As List(Of Face),
                              ByRef volume As Double) As Boolean

        If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling _
            OrElse TypeOf elem Is FootPrintRoof Then
            listBottomFace = CalcGeometry3D.GetHostObjectBottomListFace(elem)
            Dim solidArr As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
            '///把构件的多个solid合并
            If solidArr Is Nothing OrElse solidArr.Length = 0 Then Return True
            Dim solid As Solid = Intersect.GetUnionSolid(solidArr)
            ' Cubic feet are converted to cubic metres through three factors of 0.3048.
            volume = solid.Volume * 0.3048 * 0.3048 * 0.3048
            ' Only the first edge loop of each bottom face is stored, keyed by edge hash code, so
            ' edges of openings in the bottom are not stored.
            Dim dic As New Dictionary(Of Integer, Edge)
            For Each f As Face In listBottomFace
                bottonArea += f.Area * 0.3048 * 0.3048
                If f.EdgeLoops.Size > 0 Then
                    For Each en As Edge In f.EdgeLoops(0)
                        If dic.ContainsKey(en.GetHashCode) = False Then
                            dic.Add(en.GetHashCode, en)
                        End If
                    Next
                End If
            Next
            Dim listTopFace As List(Of Face) = CalcGeometry3D.GetHostObjectTopListFace(elem)
            sideArea = 0
            holeSideArea = 0
            ' Each face that is neither a bottom nor a top face becomes a side or an opening-side
            ' face.
            For Each f As Face In solid.Faces
                Dim isbottom As Boolean = False
                For Each f1 As Face In listBottomFace
                    If f.Equals(f1) Then
                        isbottom = True
                        Exit For
                    End If
                Next
                If isbottom = True Then
                    Continue For
                Else
                    For Each f1 As Face In listTopFace
                        If f.Equals(f1) Then
                            isbottom = True
                            Exit For
                        End If
                    Next
                End If
                If isbottom = True Then Continue For

                ' A face that shares an edge hash code with the stored bottom edges touches the
                ' board's outer edge and counts as a side face. All remaining faces are opening
                ' walls.
                Dim isSide As Boolean = False
                For Each el As EdgeArray In f.EdgeLoops
                    For Each en As Edge In el
                        If dic.ContainsKey(en.GetHashCode) Then
                            isSide = True
                            Exit For
                        End If
                    Next
                    If isSide = True Then Exit For
                Next
                If isSide = True Then
                    sideArea += f.Area * 0.3048 * 0.3048
                    listSideFace.Add(f)
                Else
                    holeSideArea += f.Area * 0.3048 * 0.3048
                    listHoleSideFace.Add(f)
                End If
            Next

            ' A board counts as standard only when it has exactly one bottom face and that face is
            ' planar.
            If listBottomFace.Count > 1 OrElse TypeOf listBottomFace(0) IsNot PlanarFace Then
                Return False
            Else
                Return True
            End If
        Else
            Dim solid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))
            volume = solid.Volume * 0.3048 * 0.3048 * 0.3048
            For Each f As Face In solid.Faces
                ' Faces are sorted by their normal at UV (0.5, 0.5): a Z of about -1 means bottom,
                ' a Z of about +1 means a top face, which is ignored, and anything else is a side.
                ' Opening faces are never collected here.
                If Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    listBottomFace.Add(f)
                    bottonArea += f.Area * 0.3048 * 0.3048
                ElseIf Math.Abs(f.ComputeNormal(New UV(0.5, 0.5)).Z - 1) >= PRECISION Then
                    sideArea += f.Area * 0.3048 * 0.3048
                    listSideFace.Add(f)
                End If
            Next
            ' Elements other than floors, ceilings and footprint roofs are never reported as
            ' standard boards.
            Return False
        End If

    End Function

End Class
