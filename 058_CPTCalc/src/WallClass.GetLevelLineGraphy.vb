' Splits one wall's plan line, lineGraphy, into the pieces that lie over neighbouring elements,
' and tags each piece with that element's height range, element id and a fixed priority number.
' GetLevelLineGraphy handles the crossing lists one kind at a time. For each element it builds a
' bottom-face, footprint or band outline, checks its height range against the wall's with
' BaseGraphy.IsCross, clips lineGraphy against the outline with OverlayClass.GetOverObj1Graphy and
' wraps each clipped piece in an OverObjClass. Floor-hole pieces go only into the ByRef
' colFloorHoleLevelGraphy, and poleWallGirderLineParam records go into both that collection and
' the returned one. Besides its arguments, the method reads the class state m_doc, m_app,
' listOutWallLineData, upheight, downHeight, ply and curEle.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports ComponentLib
Imports CptLib
Imports ElevationLib
Imports Graphics2DLib
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.PubModule
Imports RevitGeometryLib
Imports RevitLib.RoomHoleModule
Imports RevitLib.Utility

Partial Public Class WallClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' Returns a Collection of OverObjClass records, appended in block order. The priorities are 2
    ''' for the YZZ, YZL, YZB and YZQ solids, 3 for MCD, 4 for colCrossPole, 5 for colCrossRFQPole,
    ''' 6 for HJD and 7 for crossing walls. Girders get 8 or 9, RFQ girders 10 or 11, floors 12 and
    ''' stair landings 13. The YX and LJY lines get 14 and 15, and poleWallGirderLineParam gets 1.
    ''' The four isDed flags decide which parallel and non-parallel girders count, and xs decides
    ''' which floors are looked at.
    ''' </summary>
    Private Function GetLevelLineGraphy(
                                           ByVal wall As Element,
                                           ByVal isDedParallel1 As Boolean,
                                           ByVal isDedParallel2 As Boolean,
                                           ByVal isDedParallel3 As Boolean,
                                           ByVal isDedUnparallel As Boolean,
                                           ByVal xs As Double,
                                           ByVal lineGraphy As GraphicsBlock,
                                           ByVal poleWallGirderLineParam As Collection,
                                           ByVal colCrossYZL As Collection,
                                           ByVal colCrossPole As Collection,
                                           ByVal colCrossMCD As Collection,
                                           ByVal colCrossRFQPole As List(Of PoleInfo),
                                           ByVal colCrossHJD As Collection,
                                           ByVal colCrossTWall As Collection,
                                           ByVal colCrossGirder As Collection,
                                           ByVal colCrossRFQGirder As List(Of GirderInfo),
                                           ByVal colCrossFloor As Collection,
                                           ByVal colCrossStairs As Collection,
                                           ByVal colYXParam As Collection,
                                           ByVal colLJYParam As Collection,
                                           ByRef colFloorHoleLevelGraphy As Collection,
                                           ByVal colCrossYZQ As Collection,
                                           ByVal colCrossYZB As Collection,
                                           ByVal colCrossYZZ As Collection
                                                   ) As Collection
        Dim functionReturnValue As Collection

        Dim collect As New Collection
        ' The early exit checks only these fourteen inputs. colCrossMCD and
        ' poleWallGirderLineParam are not tested. So if every listed input is Nothing or empty,
        ' the method returns an empty Collection without reading those two, and
        ' colFloorHoleLevelGraphy keeps whatever the caller passed in.
        If (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) _
        AndAlso (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) _
        AndAlso (colYXParam Is Nothing OrElse colYXParam.Count = 0) _
        AndAlso (colLJYParam Is Nothing OrElse colLJYParam.Count = 0) _
        AndAlso (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) _
        AndAlso (colCrossStairs Is Nothing OrElse colCrossStairs.Count = 0) _
        AndAlso (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) _
        AndAlso (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) _
        AndAlso (colCrossRFQPole Is Nothing OrElse colCrossRFQPole.Count = 0) _
        AndAlso (colCrossHJD Is Nothing OrElse colCrossHJD.Count = 0) _
        AndAlso (colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0) _
        AndAlso (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) _
        AndAlso (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) _
        AndAlso (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) _
        Then
            functionReturnValue = collect
            Return functionReturnValue
        End If

        ' From here on the caller's colFloorHoleLevelGraphy is replaced by a fresh Collection. It
        ' ends up holding only the floor-hole pieces and the priority-1 records added at the end
        ' of this method.
        colFloorHoleLevelGraphy = New Collection

        ' Wall thickness is used only later, truncated with CInt, as an argument to
        ' BaseGraphy.IsAnGirder when deciding whether a parallel girder is dropped.
        Dim wallPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wall) '墙厚PLY
        Dim wallUpHeight As Double = 0
        Dim wallDownHeight As Double = 0

        ' Fills wallUpHeight and wallDownHeight by reference. Most range tests below pass their
        ' CInt values, compared with element heights that this method computes in millimetres.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)

        Dim wallMidGraphy As GraphicsBlock = BaseGraphy.GetWallMidlineObj(wall)
        Dim lPoint As New PointDouble
        Dim rPoint As New PointDouble
        ' GetBegEndPoint fills rPoint from its first argument and lPoint from its second. These
        ' two midline ends are matched against crossing walls' ends and tested against their
        ' outlines in the crossing-wall block.
        wallMidGraphy.GetBegEndPoint(rPoint, lPoint)

        ' wallGraphy is this wall's plan outline. The HJD, crossing-wall, girder, floor and stair
        ' blocks test neighbours against it with IsFullContain, IsOverGraphy or IsOverGraphy1.
        Dim wallGraphy As GraphicsBlock = BaseGraphy.GetWallGraphy(wall)
        '**************************************** 墙截面线
        '**************************************************************************************************************
        '特殊处理：同轴连接的墙存在断面分配问题的处理
        Dim isExistLinkWall As Boolean = False

        ' isExistLinkWall can only become True for walls whose component class name is "GC_基坑截面".
        ' In that case, listOutWallLineData is scanned for curves whose HostElemId matches this
        ' wall. Each match is rebuilt as a plan graphic, and the scan stops at the first one that
        ' overlaps lineGraphy. The flag later lets girder pieces that lie on a girder's band
        ' outline be dropped.
        If MemoryProperDataClass.GetComponentClassName(wall, m_doc, "GC_墙") = "GC_基坑截面" Then
            For Each listLineData As CustomCurveData In listOutWallLineData
                If listLineData.HostElemId.IntegerValue = wall.Id.IntegerValue Then
                    Dim lineObj As GraphicsBlock = Nothing

                    If TypeOf listLineData.Curve Is Autodesk.Revit.DB.Line Then
                        Dim level As Autodesk.Revit.DB.Line = listLineData.Curve

                        ' Only X and Y are converted, so the Revit curve is flattened to plan.
                        ' Unit.CovertToMilliMeters turns Revit's internal feet into millimetres;
                        ' an end at X = 10 ft becomes 3048 mm, matching the units of lineGraphy.
                        Dim lpt(1) As PointDouble
                        lpt(0).X = Unit.CovertToMilliMeters(level.GetEndPoint(0).X)
                        lpt(0).Y = Unit.CovertToMilliMeters(level.GetEndPoint(0).Y)
                        lpt(1).X = Unit.CovertToMilliMeters(level.GetEndPoint(1).X)
                        lpt(1).Y = Unit.CovertToMilliMeters(level.GetEndPoint(1).Y)

                        lineObj = LayerObjectClass.ConstructGraphy(lpt(0), lpt(1))
                    ElseIf TypeOf listLineData.Curve Is Autodesk.Revit.DB.Arc Then
                        Dim Arch As Autodesk.Revit.DB.Arc = listLineData.Curve
                        Dim arco As New ArcBlock

                        Dim centerPt As PointDouble
                        centerPt.X = Unit.CovertToMilliMeters(Arch.Center.X)
                        centerPt.Y = Unit.CovertToMilliMeters(Arch.Center.Y)
                        Dim radius As Double = Unit.CovertToMilliMeters(Arch.Radius)
                        Dim BegAngle As Double = 0
                        Dim endAngle As Double = 0

                        ' TransAngle fills the begin and end angles by reference from the Revit
                        ' arc. Centre and radius are converted to millimetres, so the arc graphic
                        ' lives in the same space as lineGraphy.
                        CalcTransform.TransAngle(Arch, BegAngle, endAngle)

                        lineObj = LayerObjectClass.ConstructGraphy1(centerPt, radius, BegAngle, endAngle)
                    End If
                    ' A positive overlap length means the boundary curve runs along lineGraphy
                    ' over some distance, not just at a point. The first such curve is enough to
                    ' set the flag.
                    If LayerObjectClass.GetCrossPartLen(lineGraphy, lineObj) > 0 Then
                        isExistLinkWall = True
                        Exit For
                    End If
                End If
            Next
        End If

        ' YZZ solids come first. An element is skipped when it has no solid, when its height range
        ' misses the wall's, or when its solid gives no bottom face.
        If colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count > 0 Then
            For Each elem As Element In colCrossYZZ
                Dim elemSolid As Solid = GetYZZSolid(elem)
                If elemSolid Is Nothing Then Continue For

                Dim bound As BoundingBoxXYZ = elemSolid.GetBoundingBox

                ' The solid's bounding box, shifted by its transform origin Z, gives top and
                ' bottom. Multiplying by 304.8 turns feet into millimetres, so Max.Z = 10 with
                ' origin 0 gives 3048. CInt rounds to the nearest integer, half to even.
                Dim elemUpHeight As Integer = CInt((bound.Max.Z + bound.Transform.Origin.Z) * 304.8)
                Dim elemDownHeight As Integer = CInt((bound.Min.Z + bound.Transform.Origin.Z) * 304.8)

                If Not BaseGraphy.IsCross(CInt(wallUpHeight), CInt(wallDownHeight), elemUpHeight, elemDownHeight, 0) Then Continue For

                ' The lowest bottom face of the solid, as a plan area, is the outline lineGraphy
                ' is clipped against. GetOverObj1Graphy returns the parts of lineGraphy inside it
                ' in areaWallGraphy, which stays Nothing when they don't meet.
                Dim wallsolidGraphy As GraphicsBlock = RevitGeometryLib.CalcGeometry2D.GetSolidLowBottomFace(elemSolid)

                If wallsolidGraphy Is Nothing Then Continue For

                Dim areaWallGraphy As GraphicsBlock() = Nothing

                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                              lineGraphy, _
                                                              wallsolidGraphy, areaWallGraphy)
                If areaWallGraphy IsNot Nothing Then
                    ' Each clipped piece becomes its own record, so one element can contribute
                    ' several records that share the same id and heights.
                    For Each g As GraphicsBlock In areaWallGraphy
                        Dim pade As New OverObjClass
                        pade.obj = g

                        pade.upHeight = elemUpHeight
                        pade.downHeight = elemDownHeight
                        pade.id = elem.Id.IntegerValue
                        pade.priority = 2
                        collect.Add(pade)
                    Next
                End If
            Next
        End If

        ' No Count test is needed here, since For Each over an empty Collection does nothing. The
        ' location graphic depends on the element type: Wall, Opening or FamilyInstance. Any other
        ' type leaves itemElemGraphy as Nothing.
        If colCrossMCD IsNot Nothing Then
            For Each elem As Element In colCrossMCD
                Dim itemElemGraphy As GraphicsBlock = Nothing
                If TypeOf elem Is Wall Then
                    itemElemGraphy = Graphics2D.GetLocationGraphy(m_doc, m_app, elem)
                ElseIf TypeOf elem Is Opening Then
                    itemElemGraphy = BaseGraphy.ConstructHoleLocation(m_doc, elem)
                ElseIf TypeOf elem Is FamilyInstance Then
                    itemElemGraphy = BaseGraphy.ConstructDoorWindowLocation(m_doc, elem)
                End If

                ' Only elements whose location graphic crosses this wall's midline go on. The
                ' others are skipped before any height lookup.
                If LayerObjectClass.GetCrossPartObj(itemElemGraphy, wallMidGraphy) Is Nothing Then Continue For

                Dim itemWallgraphy As GraphicsBlock = Nothing
                ' Builds the plan area to clip against from the location graphic, passing the
                ' class field ply as the third argument.
                itemWallgraphy = BaseGraphy.GetWallGraphy(elem, itemElemGraphy, ply)

                Dim itemUpHeight As Integer = 0
                Dim itemDownHeight As Integer = 0

                ' Heights come from GetMCDRealUDHeight by reference. The range test that follows
                ' compares them with the class fields upheight and downHeight.
                MemoryProperDataClass.GetMCDRealUDHeight(m_doc, elem, itemUpHeight, itemDownHeight)

                Dim cross As Integer = 0
                If BaseGraphy.IsCross(upheight, downHeight, itemUpHeight, itemDownHeight, cross) Then
                    Dim areaWallGraphy As GraphicsBlock() = Nothing

                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                                  lineGraphy, _
                                                                  itemWallgraphy, areaWallGraphy)
                    If areaWallGraphy IsNot Nothing Then
                        For Each g As GraphicsBlock In areaWallGraphy
                            Dim pade As New OverObjClass
                            pade.obj = g
                            pade.id = elem.Id.IntegerValue

                            pade.upHeight = itemUpHeight
                            pade.downHeight = itemDownHeight
                            pade.priority = 3
                            collect.Add(pade)
                        Next
                    End If
                End If
            Next
        End If


        '几何运算
        If colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count > 0 Then
            ' YZL solids follow the same steps as the YZZ block: bounding-box heights in
            ' millimetres, a range test against the wall, the lowest bottom face as outline, and
            ' priority 2 for every clipped piece.
            For Each elem As Element In colCrossYZL
                Dim elemSolid As Solid = GetYZLSolid(elem)
                If elemSolid Is Nothing Then Continue For

                Dim bound As BoundingBoxXYZ = elemSolid.GetBoundingBox

                Dim elemUpHeight As Integer = CInt((bound.Max.Z + bound.Transform.Origin.Z) * 304.8)
                Dim elemDownHeight As Integer = CInt((bound.Min.Z + bound.Transform.Origin.Z) * 304.8)

                If Not BaseGraphy.IsCross(CInt(wallUpHeight), CInt(wallDownHeight), elemUpHeight, elemDownHeight, 0) Then Continue For

                Dim wallsolidGraphy As GraphicsBlock = RevitGeometryLib.CalcGeometry2D.GetSolidLowBottomFace(elemSolid)

                If wallsolidGraphy Is Nothing Then Continue For

                Dim areaWallGraphy As GraphicsBlock() = Nothing

                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                              lineGraphy, _
                                                              wallsolidGraphy, areaWallGraphy)
                If areaWallGraphy IsNot Nothing Then
                    For Each g As GraphicsBlock In areaWallGraphy
                        Dim pade As New OverObjClass
                        pade.obj = g

                        pade.upHeight = elemUpHeight
                        pade.downHeight = elemDownHeight
                        pade.id = elem.Id.IntegerValue
                        pade.priority = 2
                        collect.Add(pade)
                    Next
                End If
            Next
        End If
        ' YZB solids repeat the YZZ steps unchanged except for the solid getter, again with
        ' priority 2.
        If colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count > 0 Then
            For Each elem As Element In colCrossYZB
                Dim elemSolid As Solid = GetYZBSolid(elem)
                If elemSolid Is Nothing Then Continue For

                Dim bound As BoundingBoxXYZ = elemSolid.GetBoundingBox

                Dim elemUpHeight As Integer = CInt((bound.Max.Z + bound.Transform.Origin.Z) * 304.8)
                Dim elemDownHeight As Integer = CInt((bound.Min.Z + bound.Transform.Origin.Z) * 304.8)

                If Not BaseGraphy.IsCross(CInt(wallUpHeight), CInt(wallDownHeight), elemUpHeight, elemDownHeight, 0) Then Continue For

                Dim wallsolidGraphy As GraphicsBlock = RevitGeometryLib.CalcGeometry2D.GetSolidLowBottomFace(elemSolid)

                If wallsolidGraphy Is Nothing Then Continue For

                Dim areaWallGraphy As GraphicsBlock() = Nothing

                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                              lineGraphy, _
                                                              wallsolidGraphy, areaWallGraphy)
                If areaWallGraphy IsNot Nothing Then
                    For Each g As GraphicsBlock In areaWallGraphy
                        Dim pade As New OverObjClass
                        pade.obj = g

                        pade.upHeight = elemUpHeight
                        pade.downHeight = elemDownHeight
                        pade.id = elem.Id.IntegerValue
                        pade.priority = 2
                        collect.Add(pade)
                    Next
                End If
            Next
        End If
        ' YZQ solids repeat the YZZ steps unchanged except for the solid getter, again with
        ' priority 2.
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count > 0 Then
            For Each elem As Element In colCrossYZQ
                Dim elemSolid As Solid = GetYZQSolid(elem)
                If elemSolid Is Nothing Then Continue For

                Dim bound As BoundingBoxXYZ = elemSolid.GetBoundingBox

                Dim elemUpHeight As Integer = CInt((bound.Max.Z + bound.Transform.Origin.Z) * 304.8)
                Dim elemDownHeight As Integer = CInt((bound.Min.Z + bound.Transform.Origin.Z) * 304.8)

                If Not BaseGraphy.IsCross(CInt(wallUpHeight), CInt(wallDownHeight), elemUpHeight, elemDownHeight, 0) Then Continue For

                Dim wallsolidGraphy As GraphicsBlock = RevitGeometryLib.CalcGeometry2D.GetSolidLowBottomFace(elemSolid)

                If wallsolidGraphy Is Nothing Then Continue For

                Dim areaWallGraphy As GraphicsBlock() = Nothing

                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                              lineGraphy, _
                                                              wallsolidGraphy, areaWallGraphy)
                If areaWallGraphy IsNot Nothing Then
                    For Each g As GraphicsBlock In areaWallGraphy
                        Dim pade As New OverObjClass
                        pade.obj = g

                        pade.upHeight = elemUpHeight
                        pade.downHeight = elemDownHeight
                        pade.id = elem.Id.IntegerValue
                        pade.priority = 2
                        collect.Add(pade)
                    Next
                End If
            Next
        End If

        '柱:
        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count > 0 Then
            ' GetPoleAbsoluteUDHeight fills air and dx, which are recorded as top and bottom. The
            ' range test here receives the element range first and the wall range second. The area
            ' comes from GetComponentAreaGraphy by reference, and elements without one add
            ' nothing.
            For Each elem As Element In colCrossPole
                Dim poleAreaGraphy As GraphicsBlock = Nothing
                Dim air As Integer = 0
                Dim dx As Integer = 0

                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, elem, air, dx)
                Dim sc As Double = 0

                If BaseGraphy.IsCross(air, dx, CInt(wallUpHeight), CInt(wallDownHeight), sc) Then
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, elem, poleAreaGraphy)
                    If poleAreaGraphy IsNot Nothing Then
                        Dim areaWallGraphy As GraphicsBlock() = Nothing

                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                                      lineGraphy, _
                                                                      poleAreaGraphy, areaWallGraphy)
                        If areaWallGraphy IsNot Nothing Then
                            For Each g As GraphicsBlock In areaWallGraphy
                                Dim pade As New OverObjClass
                                pade.obj = g
                                pade.upHeight = air
                                pade.downHeight = dx
                                pade.id = elem.Id.IntegerValue
                                pade.priority = 4
                                collect.Add(pade)
                            Next
                        End If
                    End If
                End If
            Next
        End If

        '柱勒脚:
        If colCrossRFQPole IsNot Nothing Then
            ' RFQ poles arrive precomputed as PoleInfo with heights, area and id, so no Revit
            ' lookup is done. The range test uses the class fields upheight and downHeight, and
            ' items without areaObj are skipped. An empty list simply loops zero times.
            For Each item As PoleInfo In colCrossRFQPole
                Dim pairUpHeight As Integer = CInt(item.upHeight)
                Dim pairDowmHeight As Integer = CInt(item.downHeight)
                Dim crossCount As Integer = 0
                If BaseGraphy.IsCross(upheight, downHeight, pairUpHeight, pairDowmHeight, crossCount) Then
                    If item.areaObj IsNot Nothing Then
                        Dim areaWallGraphy As GraphicsBlock() = Nothing

                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                                      lineGraphy, _
                                                                      item.areaObj, areaWallGraphy)
                        If areaWallGraphy IsNot Nothing Then
                            For Each g As GraphicsBlock In areaWallGraphy
                                Dim pade As New OverObjClass
                                pade.obj = g
                                pade.upHeight = pairUpHeight
                                pade.downHeight = pairDowmHeight
                                pade.id = item.id
                                pade.priority = 5
                                collect.Add(pade)
                            Next
                        End If
                    End If
                End If
            Next
        End If

        '幻景墙
        If colCrossHJD IsNot Nothing AndAlso colCrossHJD.Count > 0 Then
            For Each elem As Element In colCrossHJD
                ' Only elements whose component class name, read with "GC_墙" as the third
                ' argument, equals "GC_房间" are used. A FilledRegion borrows the wall's own top and
                ' bottom. Other elements read theirs from GetComponentElevation.
                If MemoryProperDataClass.GetComponentClassName(elem, m_doc, "GC_墙") <> "GC_房间" Then Continue For
                Dim itemUpHeight As Double = 0
                Dim itemDownHeight As Double = 0
                If TypeOf elem Is FilledRegion Then
                    itemUpHeight = wallUpHeight
                    itemDownHeight = wallDownHeight
                Else
                    MemoryProperDataClass.GetComponentElevation(m_doc, elem, itemUpHeight, itemDownHeight)
                End If

                Dim cross As Integer = 0
                If BaseGraphy.IsCross(CInt(itemUpHeight), CInt(itemDownHeight), CInt(wallUpHeight), CInt(wallDownHeight), cross) Then
                    Dim areaWallGraphy As GraphicsBlock() = Nothing
                    Dim itemWallgraphy As GraphicsBlock = Nothing
                    itemWallgraphy = BaseGraphy.GetUpGraphy(m_doc, m_app, elem)

                    If itemWallgraphy IsNot Nothing Then

                        ' A FilledRegion outline is clipped as it is. Any other element's upper
                        ' outline must lie completely inside this wall's outline per
                        ' IsFullContain, otherwise it adds nothing.
                        If TypeOf elem Is FilledRegion OrElse LayerObjectClass.IsFullContain(wallGraphy, itemWallgraphy) Then


                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                                      lineGraphy, _
                                                                      itemWallgraphy, areaWallGraphy)
                            If areaWallGraphy IsNot Nothing Then
                                For Each g As GraphicsBlock In areaWallGraphy
                                    Dim pade As New OverObjClass
                                    pade.obj = g

                                    pade.upHeight = CInt(itemUpHeight)
                                    pade.downHeight = CInt(itemDownHeight)
                                    pade.id = elem.Id.IntegerValue
                                    pade.priority = 6
                                    collect.Add(pade)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If
        '墙
        If colCrossTWall IsNot Nothing AndAlso colCrossTWall.Count > 0 Then
            ' heightW1 and heightW2 are the neighbour's top and bottom, and every priority-7
            ' record carries them. After the range test, the neighbour's midline and outline are
            ' built, and a missing one skips the neighbour.
            For Each elem As Element In colCrossTWall

                Dim heightW1 As Double = 0
                Dim heightW2 As Double = 0
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, heightW1, heightW2)
                Dim sc As Double = 0

                If BaseGraphy.IsCross(CInt(wallUpHeight), CInt(wallDownHeight), CInt(heightW1), CInt(heightW2), sc) Then
                    Dim wallmidGrph As GraphicsBlock = BaseGraphy.GetWallMidlineObj(elem)
                    If wallmidGrph Is Nothing Then Continue For
                    Dim lPtcrs2 As New PointDouble
                    Dim rPtcrs2 As New PointDouble
                    wallmidGrph.GetBegEndPoint(rPtcrs2, lPtcrs2)

                    Dim itemCrossin As GraphicsBlock = Nothing
                    itemCrossin = BaseGraphy.GetWallGraphy(elem)
                    If itemCrossin Is Nothing Then Continue For

                    ' A wall that shares a midline end point with this wall, in any of the four
                    ' end pairings, adds nothing.
                    If IsSamePoint(rPoint, rPtcrs2) OrElse IsSamePoint(rPoint, lPtcrs2) OrElse
                    IsSamePoint(lPoint, rPtcrs2) OrElse IsSamePoint(lPoint, lPtcrs2) Then

                        Continue For

                    End If

                    Dim areaWallGraphy As GraphicsBlock() = Nothing

                    ' For a non-parallel neighbour there are three cases, based on this wall's
                    ' ends rPoint and lPoint against the neighbour outline itemCrossin: IsVisible
                    ' holds for an end, an end lies on the outline path, or neither. Records
                    ' either fall through to the shared loop at the end of the iteration, or are
                    ' added here followed by Continue For, so the shared loop never adds them a
                    ' second time.
                    If Not LayerObjectClass.IsParallelObj(wallMidGraphy, wallmidGrph) Then
                        '不是平行墙

                        If LayerObjectClass.IsVisible(itemCrossin, rPoint) OrElse _
                        LayerObjectClass.IsVisible(itemCrossin, lPoint) Then
                            ' Neither end lies on the neighbour's outline path. The line is
                            ' clipped and the shared loop at the bottom records every piece.
                            If Not OverlayClass.IsOnObjPath(itemCrossin, rPoint) AndAlso
                              Not OverlayClass.IsOnObjPath(itemCrossin, lPoint) Then
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                                           lineGraphy, _
                                                                           itemCrossin, areaWallGraphy)
                            ElseIf OverlayClass.IsOnObjPath(itemCrossin, rPoint) OrElse OverlayClass.IsOnObjPath(itemCrossin, lPoint) Then

                                ' An end sits on the neighbour's outline and this wall's midline
                                ' runs over the neighbour's area. IsBigger(wall, elem, False) then
                                ' chooses the outcome. When it holds, the pieces go through the
                                ' shared loop. Otherwise they are added here only when lineGraphy
                                ' is not on the neighbour's outline path.
                                If OverlayClass.IsLineOverAreaGraphy(wallMidGraphy, itemCrossin) Then
                                    If IsBigger(wall, elem, False) Then
                                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                                               lineGraphy, _
                                                                               itemCrossin, areaWallGraphy)
                                    Else
                                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                                               lineGraphy, _
                                                                               itemCrossin, areaWallGraphy)
                                        If areaWallGraphy IsNot Nothing Then
                                            For Each g As GraphicsBlock In areaWallGraphy
                                                ' The test uses lineGraphy rather than g, so its
                                                ' result is the same for every piece: either all
                                                ' pieces from this neighbour are added or none. The
                                                ' Continue For after the loop keeps the shared loop
                                                ' from adding them again.
                                                If Not OverlayClass.IsOnObjPath(itemCrossin, lineGraphy) Then
                                                    Dim pade As New OverObjClass
                                                    pade.obj = g
                                                    pade.upHeight = CInt(heightW1)
                                                    pade.downHeight = CInt(heightW2)
                                                    pade.id = elem.Id.IntegerValue
                                                    pade.priority = 7
                                                    collect.Add(pade)
                                                End If
                                            Next
                                        End If
                                        Continue For
                                    End If
                                Else
                                    ' The midline doesn't run over the neighbour's area, so every
                                    ' clipped piece goes through the shared loop.
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                                               lineGraphy, _
                                                                               itemCrossin, areaWallGraphy)
                                End If
                            Else
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                                          lineGraphy, _
                                                                          itemCrossin, areaWallGraphy)
                                If areaWallGraphy IsNot Nothing Then
                                    For Each g As GraphicsBlock In areaWallGraphy
                                        If Not OverlayClass.IsOverGraphy1(wallGraphy, itemCrossin) OrElse Not OverlayClass.IsOnObjPath(itemCrossin, lineGraphy) Then
                                            Dim pade As New OverObjClass
                                            pade.obj = g
                                            pade.upHeight = CInt(heightW1)
                                            pade.downHeight = CInt(heightW2)
                                            pade.id = elem.Id.IntegerValue
                                            pade.priority = 7
                                            collect.Add(pade)
                                        End If
                                    Next
                                End If
                                Continue For
                            End If
                        ElseIf OverlayClass.IsOnObjPath(itemCrossin, rPoint) OrElse OverlayClass.IsOnObjPath(itemCrossin, lPoint) Then
                            If OverlayClass.IsLineOverAreaGraphy(wallMidGraphy, itemCrossin) Then
                                If IsBigger(wall, elem, False) Then
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                                           lineGraphy, _
                                                                           itemCrossin, areaWallGraphy)
                                Else
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                                           lineGraphy, _
                                                                           itemCrossin, areaWallGraphy)
                                    If areaWallGraphy IsNot Nothing Then
                                        For Each g As GraphicsBlock In areaWallGraphy
                                            If Not OverlayClass.IsOnObjPath(itemCrossin, lineGraphy) Then
                                                Dim pade As New OverObjClass
                                                pade.obj = g
                                                pade.upHeight = CInt(heightW1)
                                                pade.downHeight = CInt(heightW2)
                                                pade.id = elem.Id.IntegerValue
                                                pade.priority = 7
                                                collect.Add(pade)
                                            End If
                                        Next
                                    End If
                                    Continue For
                                End If
                            Else
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                                           lineGraphy, _
                                                                           itemCrossin, areaWallGraphy)
                            End If
                        Else
                            ' No end is visible or on the path, so the neighbour only crosses the
                            ' line somewhere along it. Pieces are kept when IsOverGraphy1 does not
                            ' report the neighbour over wallGraphy, or when lineGraphy is not on
                            ' the neighbour's path. The test is again independent of g, and
                            ' Continue For prevents a second add.
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                                      lineGraphy, _
                                                                      itemCrossin, areaWallGraphy)
                            If areaWallGraphy IsNot Nothing Then
                                For Each g As GraphicsBlock In areaWallGraphy
                                    If Not OverlayClass.IsOverGraphy1(wallGraphy, itemCrossin) OrElse Not OverlayClass.IsOnObjPath(itemCrossin, lineGraphy) Then
                                        Dim pade As New OverObjClass
                                        pade.obj = g
                                        pade.upHeight = CInt(heightW1)
                                        pade.downHeight = CInt(heightW2)
                                        pade.id = elem.Id.IntegerValue
                                        pade.priority = 7
                                        collect.Add(pade)
                                    End If
                                Next
                            End If
                            Continue For
                        End If

                    Else
                        ' For a parallel neighbour that overlaps this wall's outline, pieces are
                        ' kept when lineGraphy is off the neighbour's path. When lineGraphy is on
                        ' that path, pieces are kept only if the neighbour's ElementId is lower
                        ' than curEle's, which gives a fixed order between the pair. Both tests
                        ' ignore g.
                        If OverlayClass.IsOverGraphy1(wallGraphy, itemCrossin) Then
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, itemCrossin, areaWallGraphy)
                            If areaWallGraphy Is Nothing Then Continue For
                            For Each g As GraphicsBlock In areaWallGraphy


                                If OverlayClass.IsOnObjPath(itemCrossin, lineGraphy) Then
                                    If elem.Id < curEle.Id Then
                                        Dim pade As New OverObjClass
                                        pade.obj = g
                                        pade.upHeight = CInt(heightW1)
                                        pade.downHeight = CInt(heightW2)
                                        pade.id = elem.Id.IntegerValue
                                        pade.priority = 7
                                        collect.Add(pade)
                                    End If
                                Else
                                    Dim pade As New OverObjClass
                                    pade.obj = g
                                    pade.upHeight = CInt(heightW1)
                                    pade.downHeight = CInt(heightW2)
                                    pade.id = elem.Id.IntegerValue
                                    pade.priority = 7
                                    collect.Add(pade)
                                End If
                            Next
                            Continue For
                        Else
                            ' A parallel neighbour that IsOverGraphy1 does not report over the
                            ' wall outline is clipped, and its pieces go through the shared loop.
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, itemCrossin, areaWallGraphy)
                        End If
                    End If

                    ' The shared loop is reached by every branch that didn't Continue. Each piece
                    ' gets the neighbour's heights and priority 7. areaWallGraphy stays Nothing
                    ' when no branch clipped, so nothing is added.
                    If areaWallGraphy IsNot Nothing Then
                        For Each g As GraphicsBlock In areaWallGraphy
                            Dim pade As New OverObjClass
                            pade.obj = g
                            pade.upHeight = CInt(heightW1)
                            pade.downHeight = CInt(heightW2)
                            pade.id = elem.Id.IntegerValue
                            pade.priority = 7
                            collect.Add(pade)
                        Next
                    End If

                End If
            Next
        End If

        ' One GriderClass instance serves both GetExtendGirderLocation in this block and
        ' GetHoleObj in the floor block.
        Dim girderItem As New GriderClass

        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each elem As Element In colCrossGirder
                Dim itemUpHeight As Integer = 0
                Dim itemDownHeight As Integer = 0

                Dim LineObj As GraphicsBlock = Nothing
                LineObj = GriderClass.GetGirderLine(elem)
                ' The girder line is extended with reference to the whole colCrossGirder
                ' collection, and a girder with no resulting line is skipped.
                LineObj = girderItem.GetExtendGirderLocation(LineObj, elem, colCrossGirder)

                If LineObj Is Nothing Then Continue For

                ' When GetGirderXS is within 0.0001 of 1, absolute heights come from
                ' GetQFAbsoluteUDHeight, which receives the bottom variable before the top one.
                ' Otherwise the height is derived from the girder's bounding box in its owner
                ' view.
                If Math.Abs(GriderClass.GetGirderXS(LineObj, elem) - 1) < 0.0001 Then
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, itemDownHeight, itemUpHeight)
                Else
                    Dim bound As BoundingBoxXYZ = elem.BoundingBox(m_doc.GetElement(elem.OwnerViewId))
                    Dim UpTop As Double = bound.Max.Z * 304.8
                    Dim downTop As Double = bound.Min.Z * 304.8
                    Dim mid As Double = (UpTop + downTop) / 2.0#

                    Dim height As Integer = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, elem, height, 0, m_app)

                    ' For example, a box from 2.5 ft to 3.5 ft gives downTop 762, UpTop 1066.8 and
                    ' mid 914.4. A height of 600 then gives 1214 and 614, and a wall top of 3000
                    ' gives space 1786, shifting the range to 3000 and 2400. The shift always puts
                    ' the top at CInt(wallUpHeight), so the box centre drops out and only the
                    ' girder height sets the bottom.
                    itemUpHeight = CInt(mid + height / 2)
                    itemDownHeight = CInt(mid - height / 2)
                    '考虑建筑高度限位
                    Dim space As Double = wallUpHeight - itemUpHeight

                    itemUpHeight = CInt(itemUpHeight + space)
                    itemDownHeight = CInt(itemDownHeight + space)
                End If

                Dim cross As Integer = 0
                If BaseGraphy.IsCross(CInt(wallUpHeight), CInt(wallDownHeight), itemUpHeight, itemDownHeight, cross) Then
                    Dim upH As Integer = 0
                    Dim downH As Integer = 0
                    ' GetGriderHeight is called again, this time keeping both outputs. downH takes
                    ' the argument position that filled height above, and upH takes the fourth.
                    ' upH is the width measure: half of it goes to GetAreaObj (300 gives 150), and
                    ' all of it goes to IsAnGirder.
                    MemoryProperDataClass.GetGriderHeight(m_doc, elem, downH, upH, m_app)

                    Dim areaWallGraphy As GraphicsBlock = BaseGraphy.GetAreaObj(LineObj, CInt(upH / 2))

                    If areaWallGraphy IsNot Nothing Then
                        ' A girder band is considered only when IsOverGraphy reports it over this
                        ' wall's outline.
                        If OverlayClass.IsOverGraphy(wallGraphy, areaWallGraphy) Then


                            Dim priority As Double = 8 '梁
                            ' A parallel girder gets priority 8. It is always kept with
                            ' isDedParallel1. Otherwise, with isDedParallel2 it is dropped when
                            ' IsAnGirder holds. Otherwise it is kept only if isDedParallel3 is
                            ' set. For example, flags False, False, True keep it, while False,
                            ' False, False drop it.
                            If LayerObjectClass.IsParallelObj(wallMidGraphy, LineObj) Then



                                If Not isDedParallel1 Then
                                    If isDedParallel2 Then
                                        If BaseGraphy.IsAnGirder(wallMidGraphy, CInt(wallPly), LineObj, CInt(upH)) Then
                                            Continue For
                                        End If
                                    ElseIf Not isDedParallel3 Then
                                        Continue For
                                    End If
                                End If
                            Else
                                ' A non-parallel girder is kept only when isDedUnparallel is set,
                                ' and it gets priority 9.
                                If Not isDedUnparallel Then
                                    Continue For
                                End If
                                priority = 9
                            End If

                            Dim areaGraphy As GraphicsBlock() = Nothing

                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, areaWallGraphy, areaGraphy)
                            If areaGraphy Is Nothing Then Continue For
                            ' When IsOverGraphy1 reports the band over the wall outline, pieces
                            ' lying on the band's outline path are filtered. Priority-8 pieces on
                            ' the path are always dropped. Priority-9 pieces on the path are
                            ' dropped only when isDedParallel1 and isDedParallel2 are False,
                            ' isDedParallel3 is True and isExistLinkWall is True. Pieces off the
                            ' path are always kept.
                            If OverlayClass.IsOverGraphy1(wallGraphy, areaWallGraphy) Then
                                For Each g As GraphicsBlock In areaGraphy
                                    If priority <> 8 OrElse Not GraphyMath.IsLineOnAreaGraphyPath(g, areaWallGraphy) Then
                                        If isDedParallel1 OrElse isDedParallel2 OrElse Not isDedParallel3 OrElse Not isExistLinkWall OrElse Not GraphyMath.IsLineOnAreaGraphyPath(g, areaWallGraphy) Then
                                            Dim pade As New OverObjClass
                                            pade.obj = g
                                            pade.upHeight = CInt(itemUpHeight)
                                            pade.downHeight = CInt(itemDownHeight)
                                            pade.id = elem.Id.IntegerValue
                                            pade.priority = CInt(priority)

                                            collect.Add(pade)
                                        End If
                                    End If
                                Next
                            Else
                                ' When IsOverGraphy1 does not report the band over the wall
                                ' outline, every clipped piece is recorded unfiltered.
                                For Each g As GraphicsBlock In areaGraphy
                                    Dim pade As New OverObjClass
                                    pade.obj = g
                                    pade.upHeight = CInt(itemUpHeight)
                                    pade.downHeight = CInt(itemDownHeight)
                                    pade.id = elem.Id.IntegerValue
                                    pade.priority = CInt(priority)

                                    collect.Add(pade)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' RFQ girders are used only when IsRect is set. Heights, line, band area and width all
        ' come ready in GirderInfo. The band must be over the wall outline per IsOverGraphy. The
        ' flag rules match the girder block, with item.width passed to IsAnGirder and priorities
        ' 10 for parallel and 11 for non-parallel.
        If colCrossRFQGirder IsNot Nothing AndAlso colCrossRFQGirder.Count > 0 Then
            '梁勒脚处理
            For Each item As GirderInfo In colCrossRFQGirder
                If Not item.IsRect Then Continue For
                Dim itemUpHeight1 As Integer = CInt(item.upHeight)
                Dim itemDownHeight1 As Integer = CInt(item.downHeight)

                Dim lineObj As GraphicsBlock = item.lineObj
                If lineObj Is Nothing Then Continue For

                Dim cross As Integer = 0
                If BaseGraphy.IsCross(CInt(wallUpHeight), CInt(wallDownHeight), itemUpHeight1, itemDownHeight1, cross) Then
                    Dim areaObj As GraphicsBlock = item.areaObj

                    If areaObj IsNot Nothing AndAlso OverlayClass.IsOverGraphy(wallGraphy, areaObj) Then

                        Dim pri As Integer = 10
                        If LayerObjectClass.IsParallelObj(wallMidGraphy, lineObj) Then
                            If Not isDedParallel1 Then
                                If isDedParallel2 Then
                                    If BaseGraphy.IsAnGirder(wallMidGraphy, CInt(wallPly), lineObj, CInt(item.width)) Then
                                        Continue For
                                    End If
                                ElseIf Not isDedParallel3 Then
                                    Continue For
                                End If
                            End If
                        Else
                            If Not isDedUnparallel Then Continue For
                            pri = 11
                        End If

                        Dim areaGraphy As GraphicsBlock() = Nothing
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, areaObj, areaGraphy)
                        If areaGraphy Is Nothing Then Continue For
                        If OverlayClass.IsOverGraphy1(wallGraphy, areaObj) Then
                            For Each g As GraphicsBlock In areaGraphy
                                ' There is no separate priority test here. Pieces on the band's
                                ' outline path are dropped only when isDedParallel1 and
                                ' isDedParallel2 are False, isDedParallel3 is True and
                                ' isExistLinkWall is True.
                                If isDedParallel1 OrElse isDedParallel2 OrElse Not isDedParallel3 OrElse Not isExistLinkWall OrElse Not GraphyMath.IsLineOnAreaGraphyPath(g, areaObj) Then
                                    Dim pade As New OverObjClass
                                    pade.obj = g
                                    pade.upHeight = CInt(itemUpHeight1)
                                    pade.downHeight = CInt(itemDownHeight1)
                                    pade.id = item.id
                                    pade.priority = pri
                                    collect.Add(pade)
                                End If
                            Next
                        Else
                            For Each g As GraphicsBlock In areaGraphy
                                Dim pade As New OverObjClass
                                pade.obj = g
                                pade.upHeight = CInt(itemUpHeight1)
                                pade.downHeight = CInt(itemDownHeight1)
                                pade.id = item.id
                                pade.priority = pri
                                collect.Add(pade)
                            Next
                        End If
                    End If
                End If
            Next
        End If

        '楼板
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            ' A FamilyInstance keeps xssec at 1, while other floors read it from GetBoardXS. When
            ' xs differs from 1 by more than 0.0001, floors whose xssec is 1 are skipped. So a
            ' call with xs = 1.2 sees only floors with a non-unit xssec, while xs = 1 lets every
            ' floor through.
            For Each elem As Element In colCrossFloor
                '如果是放坡板单独处理！！！
                Dim xssec As Double = 1
                If Not TypeOf elem Is FamilyInstance Then
                    xssec = BoardClass.GetBoardXS(elem.Document, m_app, elem, False)
                End If
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(xssec - 1) < 0.0001 Then Continue For

                Dim cross As Integer = 0
                Dim itemUpHeight As Integer = 0
                Dim itemDownHeight As Integer = 0
                ' When xssec is 1, absolute heights are used. Otherwise heights come from the box
                ' in the owner view. With zero thickness, that is the box top and bottom. With a
                ' thickness, it is a band of that thickness centred on the box: mid holds the sum
                ' and is halved below, so 3000, 2800 and 120 give a sum of 5800 and heights 2960
                ' and 2840.
                If Math.Abs(xssec - 1) < 0.0001 Then
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elem, itemUpHeight, itemDownHeight)
                Else
                    Dim plyHe As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, elem)

                    Dim bound As BoundingBoxXYZ = elem.BoundingBox(m_doc.GetElement(elem.OwnerViewId))
                    Dim UpTop As Double = bound.Max.Z * 304.8
                    Dim downTop As Double = bound.Min.Z * 304.8

                    If plyHe = 0 Then
                        itemUpHeight = CInt(UpTop)
                        itemDownHeight = CInt(downTop)
                    Else
                        Dim mid As Double = UpTop + downTop
                        itemUpHeight = CInt((mid + plyHe) / 2)
                        itemDownHeight = CInt((mid - plyHe) / 2)
                    End If
                End If
                If BaseGraphy.IsCross(CInt(wallUpHeight), CInt(wallDownHeight), itemUpHeight, itemDownHeight, cross) Then
                    ' The floor's bottom area is the outline to clip against. A floor without one
                    ' is skipped, and every clipped piece is recorded with priority 12.
                    Dim itemgraphy As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(elem)
                    If itemgraphy Is Nothing Then Continue For

                    Dim areaWallGraphy As GraphicsBlock() = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                              lineGraphy, _
                                                              itemgraphy, areaWallGraphy)
                    If areaWallGraphy Is Nothing Then Continue For
                    If OverlayClass.IsOverGraphy1(wallGraphy, itemgraphy) Then
                        For Each g As GraphicsBlock In areaWallGraphy
                            Dim pade As New OverObjClass
                            pade.obj = g
                            pade.upHeight = itemUpHeight
                            pade.downHeight = itemDownHeight
                            pade.id = elem.Id.IntegerValue
                            pade.priority = 12
                            collect.Add(pade)
                        Next
                    Else
                        For Each g As GraphicsBlock In areaWallGraphy
                            Dim pade As New OverObjClass
                            pade.obj = g
                            pade.upHeight = itemUpHeight
                            pade.downHeight = itemDownHeight
                            pade.id = elem.Id.IntegerValue
                            pade.priority = 12
                            collect.Add(pade)
                        Next
                    End If
                    ' Each hole outline from GetHoleObj is clipped against lineGraphy. A hole is
                    ' skipped unless IsOverGraphy1(hole, lineGraphy) holds, and pieces lying on
                    ' the hole outline are dropped. The remaining pieces go to
                    ' colFloorHoleLevelGraphy, not the returned collection, with the floor's
                    ' heights. areaWallGraphy is overwritten for each hole.
                    Dim holecoll As Collection = girderItem.GetHoleObj(m_doc, m_app, elem)
                    If holecoll IsNot Nothing AndAlso holecoll.Count > 0 Then
                        For Each item As GraphicsBlock In holecoll
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                             lineGraphy, _
                                                             item, areaWallGraphy)
                            If areaWallGraphy Is Nothing Then Continue For

                            If Not OverlayClass.IsOverGraphy1(item, lineGraphy) Then Continue For

                            For Each g As GraphicsBlock In areaWallGraphy

                                If GraphyMath.IsLineOnAreaGraphyPath(g, item) Then Continue For

                                Dim pade As New OverObjClass
                                pade.obj = g
                                pade.upHeight = itemUpHeight
                                pade.downHeight = itemDownHeight
                                pade.id = elem.Id.IntegerValue
                                pade.priority = 12
                                colFloorHoleLevelGraphy.Add(pade)
                            Next
                        Next
                    End If
                End If
            Next
        End If


        '楼梯休息板
        If colCrossStairs IsNot Nothing AndAlso colCrossStairs.Count <> 0 Then
            ' Every item in colCrossStairs is cast to StairsLanding, so the collection must hold
            ' only landings. Heights start from the bottom of the owning Stairs box in its owner
            ' view. Two landing parameters, read by BuiltInParameter id, are then converted from
            ' feet to millimetres and applied.
            For Each elem As StairsLanding In colCrossStairs
                Dim stair As Stairs = elem.GetStairs
                Dim bound As BoundingBoxXYZ = stair.BoundingBox(m_doc.GetElement(stair.OwnerViewId))

                Dim upTopHeights As Double = elem.Parameter(CType(-1151501, BuiltInParameter)).AsDouble * 304.8
                Dim upOffsetHeight As Double = elem.Parameter(CType(-1151507, BuiltInParameter)).AsDouble * 304.8
                ' For example, a box bottom at 0 and a first parameter of 5 ft give a top of 1524.
                ' A second parameter of 0.5 ft gives a bottom of 1371.6, which CInt turns into
                ' 1372 where it is used.
                Dim itemUpHeight As Double = bound.Min.Z * 304.8 + upTopHeights
                Dim itemDownHeight As Double = itemUpHeight - upOffsetHeight

                Dim cross As Integer = 0
                If BaseGraphy.IsCross(CInt(itemUpHeight), CInt(itemDownHeight), CInt(wallUpHeight), CInt(wallDownHeight), cross) Then
                    Dim itemgraphy As GraphicsBlock = Nothing
                    itemgraphy = StairClass.GetStairsLandingAreaGraphy(m_doc, m_app, elem)
                    If itemgraphy Is Nothing Then Continue For

                    Dim areaWallGraphy As GraphicsBlock() = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj,
                                                              lineGraphy, _
                                                              itemgraphy, areaWallGraphy)
                    If areaWallGraphy Is Nothing Then Continue For
                    ' When IsOverGraphy1 reports the landing area over the wall outline, pieces
                    ' running along the landing outline are dropped. Otherwise every piece is
                    ' kept. All records get priority 13.
                    If OverlayClass.IsOverGraphy1(wallGraphy, itemgraphy) Then
                        For Each g As GraphicsBlock In areaWallGraphy
                            If Not GraphyMath.IsLineOnAreaGraphyPath(g, itemgraphy) Then
                                Dim pade As New OverObjClass
                                pade.obj = g
                                pade.upHeight = CInt(itemUpHeight)
                                pade.downHeight = CInt(itemDownHeight)
                                pade.id = elem.Id.IntegerValue
                                pade.priority = 13
                                collect.Add(pade)
                            End If

                        Next
                    Else
                        For Each g As GraphicsBlock In areaWallGraphy
                            Dim pade As New OverObjClass
                            pade.obj = g
                            pade.upHeight = CInt(itemUpHeight)
                            pade.downHeight = CInt(itemDownHeight)
                            pade.id = elem.Id.IntegerValue
                            pade.priority = 13
                            collect.Add(pade)
                        Next
                    End If
                End If
            Next
        End If

        If colYXParam IsNot Nothing AndAlso colYXParam.Count > 0 Then
            ' YX items carry their own line, heights and element. GetCrossPartObj returns the
            ' shared part of the two lines as a single graphic, or Nothing. No height range test
            ' is applied here, and each match gets priority 14.
            For Each item As LevelLineGraphy In colYXParam
                Dim level As GraphicsBlock = LayerObjectClass.GetCrossPartObj(item.lineGraphy, lineGraphy)
                If level IsNot Nothing Then
                    Dim pade As New OverObjClass
                    pade.obj = level
                    pade.upHeight = CInt(item.upheight)
                    pade.downHeight = CInt(item.downheight)
                    pade.id = item.elem.Id.IntegerValue
                    pade.priority = 14
                    collect.Add(pade)
                End If
            Next
        End If
        If colLJYParam IsNot Nothing AndAlso colLJYParam.Count > 0 Then
            ' LJY items are handled exactly like the YX items above, with priority 15.
            For Each item As LevelLineGraphy In colLJYParam
                Dim level As GraphicsBlock = LayerObjectClass.GetCrossPartObj(item.lineGraphy, lineGraphy)
                If level IsNot Nothing Then
                    Dim pade As New OverObjClass
                    pade.obj = level
                    pade.upHeight = CInt(item.upheight)
                    pade.downHeight = CInt(item.downheight)
                    pade.id = item.elem.Id.IntegerValue
                    pade.priority = 15
                    collect.Add(pade)
                End If
            Next
        End If

        If poleWallGirderLineParam IsNot Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            ' Entries come in 1-based groups of four: graphic, top, bottom, id, read at i = 1, 5,
            ' 9 and so on. Count must be a multiple of four, because a partial last group makes
            ' Item(i + 3) raise. A group is skipped when its id is DBNull or 0, its graphic is
            ' Nothing, or its overlap with lineGraphy has no length. The graphic is stored whole,
            ' not clipped.
            For i As Integer = 1 To poleWallGirderLineParam.Count Step 4

                If Not IsDBNull(poleWallGirderLineParam.Item(i + 3)) AndAlso poleWallGirderLineParam.Item(i + 3) <> 0 AndAlso
                poleWallGirderLineParam.Item(i) IsNot Nothing AndAlso LayerObjectClass.GetCrossPartLen(lineGraphy, poleWallGirderLineParam.Item(i)) > 0 Then

                    Dim onlevel As New OverObjClass
                    onlevel.obj = CType(poleWallGirderLineParam.Item(i), GraphicsBlock)
                    onlevel.upHeight = CType(poleWallGirderLineParam.Item(i + 1), Integer)
                    onlevel.downHeight = CType(poleWallGirderLineParam.Item(i + 2), Integer)
                    onlevel.id = CType(poleWallGirderLineParam.Item(i + 3), Integer)
                    onlevel.priority = 1

                    collect.Add(onlevel)

                    ' The same OverObjClass instance goes into both collections, so a change made
                    ' through one is seen through the other.
                    colFloorHoleLevelGraphy.Add(onlevel)

                End If
            Next
        End If

        ' The records are grouped by element kind in processing order. Overlapping pieces from
        ' different elements are neither merged nor sorted here.
        functionReturnValue = collect
        Return functionReturnValue
    End Function
End Class
