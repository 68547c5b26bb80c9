' Finds the pieces of a level line that fall on components crossing a host element, and tags each
' piece with its component and that component's top and bottom heights. The host's plan outline
' and vertical range are read first. Walls, several solid-based component groups, and doors,
' windows and openings are then each checked for vertical overlap with the host, turned into a
' plan outline and intersected with the line. Every kept piece goes into the returned list, and
' wall and solid-based pieces are also added to the caller's twallLineParam list. Segments
' supplied in poleWallGirderLineParam are added last, with no intersection work.
Imports System.Windows
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib
Imports Autodesk.Revit.DB
Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Returns one LevelLineGraphy for each kept line piece. twallLineParam is passed ByRef and is
    ''' created here when it is Nothing, so the caller gets a usable list back on every exit.
    ''' Entries already in it are kept and new ones are added after them. Heights are in
    ''' millimetres, converted from Revit's internal feet with the factor 304.8.
    ''' </summary>
    Public Function GetGZZMYCLevelLineGraphyWithWall(ByVal host As Element, ByVal xs As Double _
                                                                                      , ByVal lineGraphy As CadLib.GraphicsBlock _
                                                                                      , ByVal poleWallGirderLineParam As List(Of OverObjClass) _
                                                                                      , ByVal colCrossYZZ As Collection _
                                                                                      , ByVal colCrossYZL As Collection _
                                                                                      , ByVal colCrossWall As Collection _
                                                                                      , ByVal colCrossMCD As Collection _
                                                                                      , ByVal isCalcEdgeOverlay As Boolean _
                                                                                      , ByRef twallLineParam As List(Of OverObjClass) _
                                                                                      , ByVal colCrossYZQ As Collection _
                                                                                      , ByVal colCrossYZB As Collection) As List(Of LevelLineGraphy)

        Dim lstYDPTKLevelLineGraphy As New List(Of LevelLineGraphy)
        ' Created before any return so that every exit, including the early ones, passes a
        ' non-Nothing list back through the ByRef parameter.
        If twallLineParam Is Nothing Then twallLineParam = New List(Of OverObjClass)
        ' The nested checks exit only when all six crossing collections are Nothing or empty; one
        ' collection with items lets the work go on. poleWallGirderLineParam is not part of this
        ' test, so its segments are not returned on this path.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
                If colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0 Then
                    If colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0 Then
                        If colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0 Then
                            If colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0 Then
                                Return lstYDPTKLevelLineGraphy
                            End If

                        End If
                    End If
                End If
            End If
        End If

        ' hostGraphy is filled by reference. Without a host outline there is nothing to compare
        ' overlap against, so the empty list is returned.
        Dim hostGraphy As CadLib.GraphicsBlock = Nothing
        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, host, hostGraphy)
        If hostGraphy Is Nothing Then Return lstYDPTKLevelLineGraphy
        ' The host's absolute top and bottom stay 0 when its class is neither pole nor wall, so
        ' every later IsCross test then uses a range from 0 to 0.
        Dim polehostUPheight As Double = 0, polehostDownHeight As Double = 0
        Dim hostClassName As String = MemoryProperDataClass.GetComponentClassName(host, m_doc, ClassNameStr)
        Dim judge As New Judgement
        If judge.IsPole(hostClassName) Then
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, host, polehostUPheight, polehostDownHeight)
        ElseIf judge.IsWall(hostClassName) Then
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, host, polehostUPheight, polehostDownHeight)
        End If

        ' className is shared by the wall loop and the door, window and opening loop; each sets it
        ' for the current element before reading it.
        Dim className As String = String.Empty
        If Not colCrossWall Is Nothing AndAlso colCrossWall.Count <> 0 Then
            For Each elem As Element In colCrossWall
                If TypeOf elem Is Wall Then
                    Dim obj As Element = elem
                    ' xsNum is fixed at 1, so the next test skips every wall whenever xs differs
                    ' from 1 by more than 0.0001. When xs equals 1, the wall's heights come from
                    ' GetWallAbsoluteUDHeight.
                    Dim xsNum As Double = 1
                    If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(xsNum - 1) < 0.0001 Then Continue For
                    ' These heights are Integer, so each wall's top and bottom are held as whole
                    ' millimetres.
                    Dim elemUpheight As Integer = 0, elemDownheight As Integer = 0

                    If Math.Abs(xsNum - 1) < 0.0001 Then
                        MemoryProperDataClass.GetWallAbsoluteUDHeight(obj.Document, obj, elemUpheight, elemDownheight)
                    Else
                        Dim curBox As BoundingBoxXYZ = obj.BoundingBox(m_doc.GetElement(obj.OwnerViewId))
                        Dim uZ As Double = curBox.Max.Z * 304.8
                        Dim dZ As Double = curBox.Min.Z * 304.8
                        elemUpheight = uZ
                        elemDownheight = dZ
                    End If

                    Dim isCross As Integer = 0
                    ' Only walls whose vertical range IsCross accepts against the host's range go
                    ' on to plan intersection. isCross receives an extra result that this method
                    ' does not read.
                    If BaseGraphy.IsCross(polehostUPheight, polehostDownHeight _
                                                , elemUpheight, elemDownheight, isCross) Then
                        className = MemoryProperDataClass.GetComponentClassName(obj, m_doc, ClassNameStr)
                        ' A wall for which no outline graphic can be built adds nothing.
                        Dim wallGraphy As CadLib.GraphicsBlock = BaseGraphy.GetWallGraphy(obj)
                        If Not wallGraphy Is Nothing Then
                            Dim cross_1 As GraphicsBlock() = Nothing
                            ' cross_1 receives the pieces that GetOverObj1Graphy reports for
                            ' lineGraphy against the wall outline. When it is Nothing the wall
                            ' adds nothing.
                            Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, wallGraphy, cross_1)
                            If Not cross_1 Is Nothing Then
                                ' When the host's area overlaps the wall's, pieces lying on the
                                ' wall outline's path are filtered. Without edge overlay, all such
                                ' pieces are dropped. With edge overlay, they are dropped only for
                                ' door or window class names, so walls keep their edge pieces.
                                If OverlayClass.IsOverGraphy1(hostGraphy, wallGraphy) Then
                                    For Each lineObj In cross_1
                                        If Not isCalcEdgeOverlay Then
                                            If OverlayClass.IsOnObjPath(wallGraphy, lineObj) Then Continue For
                                        Else
                                            If (className = DoorClassName OrElse className = WindowClassName) _
                                            AndAlso OverlayClass.IsOnObjPath(wallGraphy, lineObj) Then
                                                Continue For
                                            End If
                                        End If

                                        ' A new param is built for each piece, so each list entry
                                        ' carries its own line along with the wall's heights and
                                        ' element.
                                        Dim param As LevelLineGraphy = Nothing
                                        param.lineGraphy = lineObj
                                        param.upheight = elemUpheight
                                        param.downheight = elemDownheight
                                        param.elem = obj
                                        lstYDPTKLevelLineGraphy.Add(param)

                                        ' Only plain and facade wall class names feed
                                        ' twallLineParam, with the element id stored as an
                                        ' Integer. Other class names reaching this loop appear
                                        ' only in the returned list.
                                        If className = WallClassName OrElse className = FacadeWallClassName Then
                                            Dim ovParam As New OverObjClass
                                            ovParam.obj = lineObj
                                            ovParam.upHeight = elemUpheight
                                            ovParam.downHeight = elemDownheight
                                            ovParam.id = obj.Id.IntegerValue
                                            twallLineParam.Add(ovParam)
                                        End If
                                    Next
                                Else
                                    ' When the host and wall areas do not overlap, every piece is
                                    ' kept with no path filtering.
                                    For Each lineObj In cross_1
                                        Dim param As LevelLineGraphy = Nothing
                                        param.lineGraphy = lineObj
                                        param.upheight = elemUpheight
                                        param.downheight = elemDownheight
                                        param.elem = obj
                                        lstYDPTKLevelLineGraphy.Add(param)

                                        If className = WallClassName OrElse className = FacadeWallClassName Then
                                            Dim ovParam As New OverObjClass
                                            ovParam.obj = lineObj
                                            ovParam.upHeight = elemUpheight
                                            ovParam.downHeight = elemDownheight
                                            ovParam.id = obj.Id.IntegerValue
                                            twallLineParam.Add(ovParam)
                                        End If
                                    Next
                                End If

                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' Each solid-based group below (YZZ, YZB, YZQ twice, YZL) follows the same steps. Each
        ' gets the element's solid, takes its vertical range, tests it against the host, uses the
        ' solid's lowest bottom face as a plan outline, and intersects the line with it. An
        ' element is skipped at the first step that yields Nothing or fails the test.
        If Not colCrossYZZ Is Nothing AndAlso colCrossYZZ.Count <> 0 Then
            For Each elem As Element In colCrossYZZ
                Dim yzzSolid As Solid = GetYZZSolid(elem)
                If yzzSolid Is Nothing Then Continue For
                Dim yzzbox As BoundingBoxXYZ = yzzSolid.GetBoundingBox
                ' BoundingBoxXYZ Min and Max are in the box's own coordinates, so the transform
                ' origin's Z is added to get model heights before converting feet to millimetres.
                ' For example, Max.Z 3 and origin Z 1 give (3 + 1) × 304.8 = 1219.2, which the
                ' Integer stores as 1219.
                Dim elemUpheight As Integer = (yzzbox.Max.Z + yzzbox.Transform.Origin.Z) * 304.8
                Dim elemDownheight As Integer = (yzzbox.Min.Z + yzzbox.Transform.Origin.Z) * 304.8
                Dim isCross As Integer = 0
                If BaseGraphy.IsCross(polehostUPheight, polehostDownHeight _
                                            , elemUpheight, elemDownheight _
                                                , isCross) = False Then Continue For

                ' The plan outline used for intersection is the bottom face from
                ' GetSolidLowBottomFace. A solid without one is skipped.
                Dim YZZFTGraphy As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzzSolid)
                If YZZFTGraphy Is Nothing Then Continue For
                Dim cross_1 As GraphicsBlock() = Nothing
                Call OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, YZZFTGraphy, cross_1)

                ' No pieces means this element adds nothing to either list.
                If cross_1 Is Nothing Then Continue For
                For Each lineObj In cross_1
                    Dim param As LevelLineGraphy = Nothing
                    param.lineGraphy = lineObj
                    param.upheight = elemUpheight
                    param.downheight = elemDownheight
                    param.elem = elem
                    lstYDPTKLevelLineGraphy.Add(param)
                    ' Unlike the wall loop, every piece from these solids goes into twallLineParam
                    ' whatever the element's class name.
                    Dim ovObjPar As New OverObjClass
                    ovObjPar.obj = lineObj
                    ovObjPar.upHeight = elemUpheight
                    ovObjPar.downHeight = elemDownheight
                    ovObjPar.id = elem.Id.IntegerValue
                    twallLineParam.Add(ovObjPar)
                Next
            Next
        End If

        ' YZB elements go through the same steps as YZZ, using the solid from GetYZBSolid.
        If Not colCrossYZB Is Nothing AndAlso colCrossYZB.Count <> 0 Then
            For Each elem As Element In colCrossYZB
                Dim YZBSolid As Solid = GetYZBSolid(elem)
                If YZBSolid Is Nothing Then Continue For
                Dim YZBbox As BoundingBoxXYZ = YZBSolid.GetBoundingBox
                Dim elemUpheight As Integer = (YZBbox.Max.Z + YZBbox.Transform.Origin.Z) * 304.8
                Dim elemDownheight As Integer = (YZBbox.Min.Z + YZBbox.Transform.Origin.Z) * 304.8
                Dim isCross As Integer = 0
                If BaseGraphy.IsCross(polehostUPheight, polehostDownHeight _
                                            , elemUpheight, elemDownheight _
                                                , isCross) = False Then Continue For

                Dim YZBFTGraphy As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(YZBSolid)
                If YZBFTGraphy Is Nothing Then Continue For
                Dim cross_1 As GraphicsBlock() = Nothing
                Call OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, YZBFTGraphy, cross_1)

                If cross_1 Is Nothing Then Continue For
                For Each lineObj In cross_1
                    Dim param As LevelLineGraphy = Nothing
                    param.lineGraphy = lineObj
                    param.upheight = elemUpheight
                    param.downheight = elemDownheight
                    param.elem = elem
                    lstYDPTKLevelLineGraphy.Add(param)

                    Dim ovParam As New OverObjClass
                    ovParam.obj = lineObj
                    ovParam.upHeight = elemUpheight
                    ovParam.downHeight = elemDownheight
                    ovParam.id = elem.Id.IntegerValue
                    twallLineParam.Add(ovParam)
                Next
            Next
        End If

        ' First pass over the YZQ elements, using the solid from GetYZQSolid.
        If Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count <> 0 Then
            For Each elem As Element In colCrossYZQ
                Dim YZQSolid As Solid = GetYZQSolid(elem)
                If YZQSolid Is Nothing Then Continue For
                Dim YZQbox As BoundingBoxXYZ = YZQSolid.GetBoundingBox
                Dim elemUpheight As Integer = (YZQbox.Max.Z + YZQbox.Transform.Origin.Z) * 304.8
                Dim elemDownheight As Integer = (YZQbox.Min.Z + YZQbox.Transform.Origin.Z) * 304.8
                Dim isCross As Integer = 0
                If BaseGraphy.IsCross(polehostUPheight, polehostDownHeight _
                                            , elemUpheight, elemDownheight _
                                                , isCross) = False Then Continue For

                Dim YZQFTGraphy As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(YZQSolid)
                If YZQFTGraphy Is Nothing Then Continue For
                Dim cross_1 As GraphicsBlock() = Nothing
                Call OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, YZQFTGraphy, cross_1)

                If cross_1 Is Nothing Then Continue For
                For Each lineObj In cross_1
                    Dim param As LevelLineGraphy = Nothing
                    param.lineGraphy = lineObj
                    param.upheight = elemUpheight
                    param.downheight = elemDownheight
                    param.elem = elem
                    lstYDPTKLevelLineGraphy.Add(param)

                    Dim ovParam As New OverObjClass
                    ovParam.obj = lineObj
                    ovParam.upHeight = elemUpheight
                    ovParam.downHeight = elemDownheight
                    ovParam.id = elem.Id.IntegerValue
                    twallLineParam.Add(ovParam)
                Next
            Next
        End If


        ' Second pass over the same YZQ elements, using GetYZQBWSolid. One element can therefore
        ' add pieces from both solids, each piece carrying the heights of the solid it came from.
        If Not colCrossYZQ Is Nothing AndAlso colCrossYZQ.Count <> 0 Then
            For Each elem As Element In colCrossYZQ
                Dim YZQSolid As Solid = GetYZQBWSolid(elem)
                If YZQSolid Is Nothing Then Continue For
                Dim YZQbox As BoundingBoxXYZ = YZQSolid.GetBoundingBox
                Dim elemUpheight As Integer = (YZQbox.Max.Z + YZQbox.Transform.Origin.Z) * 304.8
                Dim elemDownheight As Integer = (YZQbox.Min.Z + YZQbox.Transform.Origin.Z) * 304.8
                Dim isCross As Integer = 0
                If BaseGraphy.IsCross(polehostUPheight, polehostDownHeight _
                                            , elemUpheight, elemDownheight _
                                                , isCross) = False Then Continue For

                Dim YZQFTGraphy As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(YZQSolid)
                If YZQFTGraphy Is Nothing Then Continue For
                Dim cross_1 As GraphicsBlock() = Nothing
                Call OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, YZQFTGraphy, cross_1)

                If cross_1 Is Nothing Then Continue For
                For Each lineObj In cross_1
                    Dim param As LevelLineGraphy = Nothing
                    param.lineGraphy = lineObj
                    param.upheight = elemUpheight
                    param.downheight = elemDownheight
                    param.elem = elem
                    lstYDPTKLevelLineGraphy.Add(param)

                    Dim ovParam As New OverObjClass
                    ovParam.obj = lineObj
                    ovParam.upHeight = elemUpheight
                    ovParam.downHeight = elemDownheight
                    ovParam.id = elem.Id.IntegerValue
                    twallLineParam.Add(ovParam)
                Next
            Next
        End If

        ' YZL elements are gated by Count > 0 rather than <> 0, which is the same test for a
        ' Collection.
        If Not colCrossYZL Is Nothing AndAlso colCrossYZL.Count > 0 Then
            For Each elem As Element In colCrossYZL
                Dim YZLSolid As Solid = GetYZLSolid(elem)
                If YZLSolid Is Nothing Then Continue For
                Dim YZLbox As BoundingBoxXYZ = YZLSolid.GetBoundingBox
                Dim elemUpheight As Integer = (YZLbox.Max.Z + YZLbox.Transform.Origin.Z) * 304.8
                Dim elemDownheight As Integer = (YZLbox.Min.Z + YZLbox.Transform.Origin.Z) * 304.8
                Dim isCross As Integer = 0
                If BaseGraphy.IsCross(polehostUPheight, polehostDownHeight _
                                            , elemUpheight, elemDownheight _
                                                , isCross) = False Then Continue For

                Dim YZLFTGraphy As CadLib.GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(YZLSolid)
                If YZLFTGraphy Is Nothing Then Continue For
                Dim cross_1 As GraphicsBlock() = Nothing
                Call OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, YZLFTGraphy, cross_1)

                If cross_1 Is Nothing Then Continue For
                ' The OverObjClass entry is built before the LevelLineGraphy but added after it,
                ' so the two lists still grow together for each piece.
                For Each lineObj In cross_1
                    Dim ovObjPar As New OverObjClass
                    ovObjPar.obj = lineObj
                    ovObjPar.upHeight = elemUpheight
                    ovObjPar.downHeight = elemDownheight
                    ovObjPar.id = elem.Id.IntegerValue
                    Dim param As LevelLineGraphy = Nothing
                    param.lineGraphy = lineObj
                    param.upheight = elemUpheight
                    param.downheight = elemDownheight
                    param.elem = elem
                    lstYDPTKLevelLineGraphy.Add(param)
                    twallLineParam.Add(ovObjPar)
                Next
            Next
        End If

        ' Doors, windows and openings are handled here. Their location is turned into an area
        ' using the host wall's ply value, and their pieces go only into the returned list, never
        ' into twallLineParam.
        If Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count <> 0 Then
            For Each elem As Element In colCrossMCD
                Dim wallply As Integer = 0
                Dim wallelem As Element = Nothing
                ' Only family instances and openings have their host read here. Any other element
                ' type, or one whose host is Nothing, is skipped.
                If TypeOf elem Is FamilyInstance Then
                    wallelem = CType(elem, FamilyInstance).Host
                ElseIf TypeOf elem Is Opening Then
                    wallelem = CType(elem, Opening).Host
                End If
                If Not wallelem Is Nothing Then
                    ' wallply is read from the host wall's type and sets the area width used
                    ' below.
                    wallply = MemoryProperDataClass.GetWallPlyByType(m_doc, wallelem)
                Else
                    Continue For
                End If

                ' uh and dh are filled by reference with the element's real top and bottom as
                ' Doubles, and this is the range IsCross tests against the host.
                Dim uh As Double = 0, dh As Double = 0
                MemoryProperDataClass.GetMCDRealUDHeight(m_doc, elem, uh, dh)
                Dim isCross As Integer = 0
                If BaseGraphy.IsCross(polehostUPheight, polehostDownHeight _
                                            , uh, dh, isCross) = False Then Continue For
                className = MemoryProperDataClass.GetComponentClassName(elem, m_doc, ClassNameStr)
                ' An element whose class name equals PassHoleName can give several location lines,
                ' each carrying its own heights.
                If className = PassHoleName Then
                    Dim locLineGraphys As Collection = BaseGraphy.ConstructMLCLocation(m_doc, elem)
                    For Each vPlLineGraphy As LevelLineGraphy In locLineGraphys
                        ' Each location line becomes an area using half of wallply. The / operator
                        ' gives a Double, so wallply 250 gives 125 rather than a rounded whole
                        ' number.
                        Dim areagraphy As CadLib.GraphicsBlock = BaseGraphy.GetAreaObj(vPlLineGraphy.lineGraphy _
                                        , wallply / 2)
                        If areagraphy Is Nothing Then Continue For
                        Dim cross_1 As GraphicsBlock() = Nothing
                        Call OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, areagraphy, cross_1)

                        If cross_1 Is Nothing Then Continue For
                        For Each lineObj In cross_1
                            Dim param As LevelLineGraphy = Nothing
                            param.lineGraphy = lineObj
                            ' Heights come from the location line, not from the uh and dh used in
                            ' the crossing test.
                            param.upheight = vPlLineGraphy.upheight
                            param.downheight = vPlLineGraphy.downheight
                            param.elem = elem
                            lstYDPTKLevelLineGraphy.Add(param)
                        Next
                    Next
                Else
                    ' Openings get their location from ConstructHoleLocation, and doors and
                    ' windows from ConstructDoorWindowLocation. Either one returning Nothing skips
                    ' the element.
                    Dim locLineGraphy As CadLib.GraphicsBlock = Nothing
                    If TypeOf elem Is Opening Then
                        locLineGraphy = BaseGraphy.ConstructHoleLocation(m_doc, elem)
                    Else
                        locLineGraphy = BaseGraphy.ConstructDoorWindowLocation(m_doc, elem)
                    End If

                    If locLineGraphy Is Nothing Then Continue For
                    Dim areagraphy As CadLib.GraphicsBlock = BaseGraphy.GetAreaObj(locLineGraphy _
                                            , wallply / 2)

                    If areagraphy Is Nothing Then Continue For
                    Dim cross_1 As GraphicsBlock() = Nothing
                    Call OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, areagraphy, cross_1)
                    If cross_1 Is Nothing Then Continue For
                    For Each lineObj In cross_1
                        Dim param As LevelLineGraphy = Nothing
                        param.lineGraphy = lineObj
                        ' Here the heights are the same uh and dh that passed the crossing test.
                        param.upheight = uh
                        param.downheight = dh
                        param.elem = elem
                        lstYDPTKLevelLineGraphy.Add(param)
                    Next
                End If
            Next
        End If

        '附加集
        If Not poleWallGirderLineParam Is Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            ' Supplied segments are copied in with no height or plan test against the host, so
            ' they appear even when nothing else crossed.
            For Each lineObj In poleWallGirderLineParam
                ' Entries that are Nothing or carry id 0 are skipped.
                If lineObj Is Nothing OrElse lineObj.id = 0 Then Continue For
                Dim param As LevelLineGraphy = Nothing
                param.lineGraphy = lineObj.obj
                param.upheight = lineObj.upHeight
                param.downheight = lineObj.downHeight
                ' The element is looked up from the stored Integer id. If that id no longer
                ' resolves, GetElement returns Nothing and the entry is still added with elem set
                ' to Nothing.
                param.elem = m_doc.GetElement(New ElementId(lineObj.id))
                lstYDPTKLevelLineGraphy.Add(param)
            Next
        End If
        ' Entries are in processing order: walls, YZZ, YZB, both YZQ passes, YZL, doors, windows
        ' and openings, then the supplied segments.
        Return lstYDPTKLevelLineGraphy
    End Function

End Class
