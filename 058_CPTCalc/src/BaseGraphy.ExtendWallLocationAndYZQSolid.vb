' Works out how far a beam's location line should be extended into walls that cross its host wall,
' and picks the solid used for calculation from wall and column elements. GetExtendWallLocation
' tests each crossing wall in order: vertical overlap, plan overlap, not parallel, and the beam
' passing over it. It then asks GetWallExtendLen1 for the distance from a beam end to the far edge
' of that wall and moves the end point by it. The solid getters first switch to a matching
' subcomponent of a family instance, then prefer the solid whose graphics style is the concrete
' style and otherwise take the largest solid by volume. The ByRef variants also hand back bw and
' wyb solids, and GetYZQBWSolid returns one of those.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports CADLib
Imports CPTCalc.TableClass
Imports ProjectXmlAndImge
Imports ElevationLib
Imports System.Math
Imports GraphicsMathLib
Imports CommonLib

Partial Public Class BaseGraphy

#Region "梁在墙中锚固的计算"
    '添加梁板的计算,2019.05.19
    Public Function GetExtendWallLocation(curLocation As GraphicsBlock, wall As Element,
                                          colCrossWall As Collection) As GraphicsBlock
        ' Each end of the beam location moves by the largest length found for that end among all
        ' qualifying crossing walls. With no candidate walls, the same block object passed in is
        ' returned.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            Return curLocation
        End If
        Dim retLine As GraphicsBlock = Nothing
        Dim bottomValue As Double = 0.0
        Dim topValue As Double = 0.0
        ' bottomValue and topValue receive the host wall's two height values through ByRef; each
        ' crossing wall's heights are compared against them below.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, bottomValue, topValue)
        Dim begPt = New PointDouble
        Dim endPt = New PointDouble
        curLocation.GetBegEndPoint(begPt, endPt)
        ' Without a plan area for the host wall no overlap test can run, so the location is
        ' returned unchanged.
        Dim wallArea = ConstructWallAreaObj(wall)
        If wallArea Is Nothing Then
            Return curLocation
        End If
        Dim beamWall2LeftLen As Double = 0
        Dim leftFlag As Boolean = True
        Dim beamWall2RightLen As Double = 0
        Dim rightFlage As Boolean = True
        ' Only walls other than the host wall, taken from the filtered candidates, are measured.
        For Each ele1 As Element In FilterIntersectElement1(wall, colCrossWall)
            If TypeOf ele1 Is Wall AndAlso wall.Id.IntegerValue <> ele1.Id.IntegerValue Then
                Dim wallBottom As Double = 0.0
                Dim wallTop As Double = 0.0
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, ele1, wallBottom, wallTop)
                ' CInt rounds to the nearest integer, with ties going to even, so 2999.6 and
                ' 3000.4 both become 3000 before IsCross compares the two vertical ranges. The rel
                ' output is not read here.
                Dim value11 = CInt(bottomValue)
                Dim value12 = CInt(topValue)
                Dim value21 = CInt(wallBottom)
                Dim value22 = CInt(wallTop)
                Dim rel As Integer = 0
                If Not IsCross(value11, value12, value21, value22, rel) Then
                    Continue For
                End If
                Dim crossWallArea = ConstructWallAreaObj(ele1)
                ' The cross wall's line is fetched before its area is checked for Nothing. Its end
                ' points feed both the parallel test and the shared end point test.
                Dim crossWallumline = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele1)
                If crossWallArea Is Nothing Then Continue For
                If Not OverlayClass.IsOverGraphy(wallArea, crossWallArea) Then Continue For
                Dim crossBeg = New PointDouble
                Dim crossEnd = New PointDouble
                crossWallumline.GetBegEndPoint(crossBeg, crossEnd)
                ' Parallel cross walls are skipped, because GetWallExtendLen1 intersects the beam
                ' line with the cross wall's edge lines.
                Dim isPar = ComponentMath.IsParallel(begPt, endPt, crossBeg, crossEnd)
                If isPar = True Then Continue For
                ' Only cross walls whose area the beam location passes over are measured.
                If OverlayClass.IsLineOverAreaGraphy(curLocation, crossWallArea) Then
                    '2 查找梁的左边在墙中
                    If LayerObjectClass.IsVisible(crossWallArea, begPt) AndAlso Not OverlayClass.IsOnObjPath(crossWallArea, begPt) Then
                        ' Reached when begPt is reported inside the cross wall area and not on its
                        ' outline. leftFlag is never cleared in this overload, so the length is
                        ' always taken, and only a larger value replaces the current one.
                        If leftFlag = True Then
                            Dim tmpLen As Double = GetWallExtendLen1(begPt, endPt, ele1)
                            If beamWall2LeftLen < tmpLen Then
                                beamWall2LeftLen = tmpLen
                            End If
                        End If
                    ElseIf ComponentMath.IsSamePoint(begPt, crossBeg) OrElse ComponentMath.IsSamePoint(begPt, crossEnd) Then
                        ' Second way for the begin end to qualify: begPt coincides with one end
                        ' point of the cross wall's line.
                        If leftFlag = True Then
                            Dim tmpLen As Double = GetWallExtendLen1(begPt, endPt, ele1)
                            If beamWall2LeftLen < tmpLen Then
                                beamWall2LeftLen = tmpLen
                            End If
                        End If
                    End If

                    '3 查找梁右边在墙中
                    If LayerObjectClass.IsVisible(crossWallArea, endPt) AndAlso Not OverlayClass.IsOnObjPath(crossWallArea, endPt) Then
                        If rightFlage = True Then
                            ' For the far end the arguments are swapped, so the length is measured
                            ' from endPt to the edge farthest from begPt.
                            Dim tmpLen As Double = GetWallExtendLen1(endPt, begPt, ele1)
                            If beamWall2RightLen < tmpLen Then
                                beamWall2RightLen = tmpLen
                            End If
                        End If
                    ElseIf ComponentMath.IsSamePoint(endPt, crossBeg) OrElse ComponentMath.IsSamePoint(endPt, crossEnd) Then
                        If rightFlage = True Then
                            Dim tmpLen As Double = GetWallExtendLen1(endPt, begPt, ele1)
                            If beamWall2RightLen < tmpLen Then
                                beamWall2RightLen = tmpLen
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' Both lengths start at 0, so an end with no qualifying cross wall is handed to
        ' GetExtendPt with distance 0.
        Dim newBeg As PointDouble = begPt
        Dim newEnd As PointDouble = endPt
        If leftFlag = True Then
            Dim dirAng As Double = ComponentMath.GetLineAngle(begPt, endPt)
            ' The begin point moves by beamWall2LeftLen along the angle GetLineAngle gives from
            ' begPt to endPt. The far end uses the angle from endPt to begPt.
            newBeg = ComponentMath.GetExtendPt(begPt, dirAng, beamWall2LeftLen)
        End If
        If rightFlage = True Then
            Dim dirAng As Double = ComponentMath.GetLineAngle(endPt, begPt)
            newEnd = ComponentMath.GetExtendPt(endPt, dirAng, beamWall2RightLen)
        End If
        ' Straight locations are rebuilt from the moved points. Arcs are rebuilt from their
        ' bounding rectangle's center and radius with mirrored angles, so the moved points are not
        ' used for them: StartAng 30 and EndAng 90 give 270 to 330. Any other block type leaves
        ' retLine as Nothing.
        If TypeOf curLocation Is PolyLineBlock Then
            retLine = LayerObjectClass.ConstructGraphy(newBeg, newEnd)
        ElseIf TypeOf curLocation Is ArcBlock Then
            Dim tmpRadius = ComponentMath.GetRadiusByMbr(DirectCast(curLocation, ArcBlock).DblMbr)
            Dim tmpCenterPt = ComponentMath.GetOriginPtByMbr(DirectCast(curLocation, ArcBlock).DblMbr)
            Dim begAng = 360 - DirectCast(curLocation, ArcBlock).EndAng
            Dim endAng = 360 - DirectCast(curLocation, ArcBlock).StartAng
            retLine = LayerObjectClass.ConstructGraphy1(tmpCenterPt, tmpRadius, begAng, endAng)
        End If
        Return retLine
    End Function

    ''' <summary>
    ''' Single cross wall variant of the collection overload. Every failed test returns curLocation
    ''' at once, and an end is left unmoved when the cross wall's height value reaches the host
    ''' wall's.
    ''' </summary>
    Public Function GetExtendWallLocation(curLocation As GraphicsBlock, wall As Element,
                                          crosswall As Wall) As GraphicsBlock
        Dim bottomValue As Double = 0.0
        Dim topValue As Double = 0.0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, bottomValue, topValue)
        ' Both heights are taken as bottom minus top and are only compared with each other, in the
        ' flag checks below.
        Dim wallHeight = bottomValue - topValue
        Dim begPt = New PointDouble
        Dim endPt = New PointDouble
        curLocation.GetBegEndPoint(begPt, endPt)
        Dim wallArea = ConstructWallAreaObj(wall)
        If wallArea Is Nothing Then
            Return curLocation
        End If
        Dim beamWall2LeftLen As Double = 0
        Dim leftFlag As Boolean = True
        Dim beamWall2RightLen As Double = 0
        Dim rightFlage As Boolean = True
        Dim wallBottom As Double = 0.0
        Dim wallTop As Double = 0.0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, crosswall, wallBottom, wallTop)
        Dim crosswallheight As Double = wallBottom - wallTop
        Dim value11 = CInt(bottomValue)
        Dim value12 = CInt(topValue)
        Dim value21 = CInt(wallBottom)
        Dim value22 = CInt(wallTop)
        Dim rel As Integer = 0
        ' Heights are rounded with CInt as in the collection overload; when the vertical ranges do
        ' not cross, the location is returned unchanged.
        If Not IsCross(value11, value12, value21, value22, rel) Then
            Return curLocation
        End If
        Dim crossWallArea = ConstructWallAreaObj(crosswall)
        Dim crossWallumline = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crosswall)
        If crossWallArea Is Nothing Then
            Return curLocation
        End If
        If Not OverlayClass.IsOverGraphy(wallArea, crossWallArea) Then
            Return curLocation
        End If
        Dim crossBeg = New PointDouble
        Dim crossEnd = New PointDouble
        crossWallumline.GetBegEndPoint(crossBeg, crossEnd)
        Dim isPar = ComponentMath.IsParallel(begPt, endPt, crossBeg, crossEnd)
        If isPar = True Then
            Return curLocation
        End If
        If OverlayClass.IsLineOverAreaGraphy(curLocation, crossWallArea) Then
            '2 查找梁的左边在墙中
            If LayerObjectClass.IsVisible(crossWallArea, begPt) AndAlso Not OverlayClass.IsOnObjPath(crossWallArea, begPt) Then
                ' For an end inside the cross wall, equal heights already block the extension
                ' (>=). For an end on the cross wall line's end point, only a strictly larger
                ' cross wall height blocks it (>). With both at 3000, the inside end stays put
                ' while the shared end point end still extends.
                If crosswallheight >= wallHeight Then leftFlag = False
                If leftFlag = True Then
                    Dim tmpLen As Double = GetWallExtendLen1(begPt, endPt, crosswall)
                    If beamWall2LeftLen < tmpLen Then
                        beamWall2LeftLen = tmpLen
                    End If
                End If
            ElseIf ComponentMath.IsSamePoint(begPt, crossBeg) OrElse ComponentMath.IsSamePoint(begPt, crossEnd) Then
                If crosswallheight > wallHeight Then leftFlag = False
                If leftFlag = True Then
                    Dim tmpLen As Double = GetWallExtendLen1(begPt, endPt, crosswall)
                    If beamWall2LeftLen < tmpLen Then
                        beamWall2LeftLen = tmpLen
                    End If
                End If
            End If
            '3 查找梁右边在墙中
            If LayerObjectClass.IsVisible(crossWallArea, endPt) AndAlso Not OverlayClass.IsOnObjPath(crossWallArea, endPt) Then
                If crosswallheight >= wallHeight Then rightFlage = False
                If rightFlage = True Then
                    Dim tmpLen As Double = GetWallExtendLen1(endPt, begPt, crosswall)
                    If beamWall2RightLen < tmpLen Then
                        beamWall2RightLen = tmpLen
                    End If
                End If
            ElseIf ComponentMath.IsSamePoint(endPt, crossBeg) OrElse ComponentMath.IsSamePoint(endPt, crossEnd) Then
                If crosswallheight > wallHeight Then rightFlage = False
                If rightFlage = True Then
                    Dim tmpLen As Double = GetWallExtendLen1(endPt, begPt, crosswall)
                    If beamWall2RightLen < tmpLen Then
                        beamWall2RightLen = tmpLen
                    End If
                End If
            End If
        End If
        ' A cleared flag keeps that end at its original point. Otherwise the end moves by its
        ' measured length, which stays 0 when no branch matched.
        Dim newBeg As PointDouble = begPt
        Dim newEnd As PointDouble = endPt
        If leftFlag = True Then
            Dim dirAng As Double = ComponentMath.GetLineAngle(begPt, endPt)
            newBeg = ComponentMath.GetExtendPt(begPt, dirAng, beamWall2LeftLen)
        End If
        If rightFlage = True Then
            Dim dirAng As Double = ComponentMath.GetLineAngle(endPt, begPt)
            newEnd = ComponentMath.GetExtendPt(endPt, dirAng, beamWall2RightLen)
        End If
        ' Unlike the collection overload, an unrecognised block type returns curLocation rather
        ' than Nothing.
        If TypeOf curLocation Is PolyLineBlock Then
            Return LayerObjectClass.ConstructGraphy(newBeg, newEnd)
        ElseIf TypeOf curLocation Is ArcBlock Then
            Dim tmpRadius = ComponentMath.GetRadiusByMbr(DirectCast(curLocation, ArcBlock).DblMbr)
            Dim tmpCenterPt = ComponentMath.GetOriginPtByMbr(DirectCast(curLocation, ArcBlock).DblMbr)
            Dim begAng = 360 - DirectCast(curLocation, ArcBlock).EndAng
            Dim endAng = 360 - DirectCast(curLocation, ArcBlock).StartAng
            Return LayerObjectClass.ConstructGraphy1(tmpCenterPt, tmpRadius, begAng, endAng)
        End If
        Return curLocation
    End Function

    '求出梁与梁关联下的墙的延长长度
    Public Function GetWallExtendLen1(beginPt As PointDouble, endPt As PointDouble, crossGirder As Element) As Double
        ' Measures from beginPt along the beam line to where it meets the crossGirder edge segment
        ' farthest from endPt. Returns 0 when no edge segments come back.
        Dim edgeSegLines = GetWallSideParallelMidLine(crossGirder, False)
        If edgeSegLines Is Nothing OrElse edgeSegLines.Length = 0 Then
            Return 0
        End If
        ' The beam line is written as A*x + B*y + C = 0 through beginPt and endPt. Each edge
        ' segment gets a1, b1, c1 the same way, and the intersection follows from Cramer's rule
        ' with determinant D.
        Dim A As Double = endPt.Y - beginPt.Y
        Dim B As Double = beginPt.X - endPt.X
        Dim C As Double = endPt.X * beginPt.Y - beginPt.X * endPt.Y
        Dim retPt = New PointDouble
        Dim maxDist As Double = 0
        For Each linegrap In edgeSegLines
            Dim s_pt = New PointDouble
            Dim e_pt = New PointDouble
            linegrap.GetBegEndPoint(s_pt, e_pt)
            Dim a1 As Double = e_pt.Y - s_pt.Y
            Dim b1 As Double = s_pt.X - e_pt.X
            Dim c1 As Double = e_pt.X * s_pt.Y - s_pt.X * e_pt.Y
            Dim D As Double = A * b1 - a1 * B
            Dim tmpPt = New PointDouble
            tmpPt.X = (B * c1 - b1 * C) / D
            tmpPt.Y = (C * a1 - c1 * A) / D
            ' Example: a beam from (0,0) to (10,0) with edges at x = 1 and x = -1 meets them at
            ' (1,0) and (-1,0), which lie 9 and 11 from endPt. (-1,0) is kept, so the result is 1,
            ' the distance from beginPt to the far edge.
            Dim dist = Math.Sqrt((Math.Pow((tmpPt.X - endPt.X), 2) + Math.Pow((tmpPt.Y - endPt.Y), 2)))
            If dist > maxDist Then
                retPt = tmpPt
                maxDist = dist
            End If
        Next
        ' If no intersection lies farther than 0 from endPt, retPt is still the freshly
        ' constructed PointDouble and the distance is measured to it.
        Return Math.Sqrt((Math.Pow((retPt.X - beginPt.X), 2) + Math.Pow((retPt.Y - beginPt.Y), 2)))

    End Function


    '集成YZZSolid求法,2011.12.7
    Protected Function GetYZZSolid(elem As Element) As Solid
        '1 求混凝土实体
        Dim concreteSolid As Solid = Nothing
        ' The first subcomponent whose family name equals the literal replaces elem. Then the
        ' first solid whose graphics style name equals the literal is returned, and otherwise the
        ' largest solid by volume.
        Dim maxSolid As Solid = Nothing
        If TypeOf elem Is FamilyInstance Then
            For Each subCompId In DirectCast(elem, FamilyInstance).GetSubComponentIds
                ' Every subcomponent is cast with DirectCast to FamilyInstance, and the first name
                ' match ends the search.
                Dim tmpFamInst = DirectCast(m_doc.GetElement(subCompId), FamilyInstance)
                If tmpFamInst.Symbol.FamilyName = "GBZX001混凝土" Then
                    elem = tmpFamInst
                    Exit For
                End If
            Next
        End If
        Dim solidList = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        ' When GetSolids gives Nothing the result is Nothing; an empty list also leaves maxSolid
        ' as Nothing.
        If solidList Is Nothing Then Return Nothing
        For Each tmpSolid In solidList
            ' maxSolid is updated before the style check, so it covers only the solids seen before
            ' an exit. That is enough, because an exit returns the style match instead.
            If maxSolid Is Nothing OrElse maxSolid.Volume < tmpSolid.Volume Then
                maxSolid = tmpSolid
            End If
            Dim matId = tmpSolid.GraphicsStyleId
            Dim gs = DirectCast(m_doc.GetElement(matId), GraphicsStyle)
            ' Solids whose style id resolves to no GraphicsStyle still count toward maxSolid but
            ' can never be the concrete solid.
            If gs Is Nothing Then Continue For
            If gs.Name = "1-混凝土" Then
                concreteSolid = tmpSolid
                Exit For
            End If
        Next
        If concreteSolid Is Nothing Then
            Return maxSolid
        Else
            Return concreteSolid
        End If
    End Function

    '集成GetYZQSolid求法,2011.12.7
    Protected Function GetYZQSolid(elem As Element) As Solid
        '1 求混凝土实体
        Dim concreteSolid As Solid = Nothing
        ' Same selection as GetYZZSolid, except the subcomponent match uses Contains on the
        ' GBZQ001 literal and the style name is compared with the gsConcrete field.
        Dim maxSolid As Solid = Nothing
        If TypeOf elem Is FamilyInstance Then
            For Each subCompId In DirectCast(elem, FamilyInstance).GetSubComponentIds
                Dim tmpFamInst = DirectCast(m_doc.GetElement(subCompId), FamilyInstance)
                If tmpFamInst.Symbol.FamilyName.Contains("GBZQ001混凝土") Then
                    elem = tmpFamInst
                    Exit For
                End If
            Next
        End If
        Dim solidList = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If solidList Is Nothing Then Return Nothing
        For Each tmpSolid In solidList
            If maxSolid Is Nothing OrElse maxSolid.Volume < tmpSolid.Volume Then
                maxSolid = tmpSolid
            End If
            Dim matId = tmpSolid.GraphicsStyleId
            Dim gs = DirectCast(m_doc.GetElement(matId), GraphicsStyle)
            If gs Is Nothing Then Continue For
            If gs.Name = gsConcrete Then
                concreteSolid = tmpSolid
                Exit For
            End If
        Next
        If concreteSolid Is Nothing Then
            Return maxSolid
        Else
            Return concreteSolid
        End If
    End Function

    '本函数供表格计算及图形计算使用,2012.2.8 add
    '添加保温墙和外饰面层的实体获取,2012.6.28 add
    Protected Function GetYZQSolid(elem As Element, ByRef bwSolid As Solid,
                                   ByRef wybSolid As Solid) As Solid
        ' The four exact family names go to GetYZQSolid1, and any other family instance goes to
        ' GetYZQSolid2. Both fill bwSolid and wybSolid through ByRef.
        Dim retSolid As Solid = Nothing
        If TypeOf elem Is FamilyInstance Then
            Dim famInst = DirectCast(elem, FamilyInstance)
            If famInst.Symbol.FamilyName = "GBZQ001混凝土-混凝土柱" OrElse
               famInst.Symbol.FamilyName = "GBZQ001混凝土-混凝土柱(2)" OrElse
               famInst.Symbol.FamilyName = "GBZQ001混凝土-混凝土柱(L型)" OrElse
               famInst.Symbol.FamilyName = "GBZQ001混凝土-混凝土柱(带入墙)" Then
                retSolid = GetYZQSolid1(elem, bwSolid, wybSolid)
            Else
                retSolid = GetYZQSolid2(elem, bwSolid, wybSolid)
            End If
        Else
            ' For non-family elements bwSolid is not touched. When no solid matches the style,
            ' wybSolid ends up holding the maximum that was replaced last: volumes 2, 5, 3 leave
            ' wybSolid as the 2 solid and return the 5 solid.
            Dim maxSolid As Solid = Nothing
            Dim solidList = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
            If solidList Is Nothing Then Return Nothing
            For Each tmpSolid In solidList
                If maxSolid Is Nothing OrElse maxSolid.Volume < tmpSolid.Volume Then
                    wybSolid = maxSolid
                    maxSolid = tmpSolid
                End If

                Dim matId = tmpSolid.GraphicsStyleId
                Dim gs = DirectCast(m_doc.GetElement(matId), GraphicsStyle)
                If gs Is Nothing Then Continue For
                If gs.Name = gsConcrete Then
                    retSolid = tmpSolid
                    Exit For
                End If
            Next
            If retSolid Is Nothing Then
                retSolid = maxSolid
            End If
        End If
        Return retSolid
    End Function

    '添加保温墙和外饰面层的实体获取,2012.6.28
    Protected Function GetYZQBWSolid(elem As Element) As Solid
        ' retSolid is passed in the bwSolid position, so the helper's bwSolid output becomes the
        ' return value, while its own return value and its wybSolid output are dropped. Elements
        ' that are not family instances give Nothing.
        Dim retSolid As Solid = Nothing
        If TypeOf elem Is FamilyInstance Then
            Dim famInst = DirectCast(elem, FamilyInstance)
            Dim bwSolid As Solid
            If famInst.Symbol.FamilyName = "GBZQ001混凝土-混凝土柱" OrElse
               famInst.Symbol.FamilyName = "GBZQ001混凝土-混凝土柱(2)" OrElse
               famInst.Symbol.FamilyName = "GBZQ001混凝土-混凝土柱(L型)" OrElse
               famInst.Symbol.FamilyName = "GBZQ001混凝土-混凝土柱(带入墙)" Then
                bwSolid = Nothing
                GetYZQSolid1(elem, retSolid, bwSolid)
            Else
                bwSolid = Nothing
                GetYZQSolid2(elem, retSolid, bwSolid)
            End If
        End If
        Return retSolid
    End Function

    '本函数供表格计算及图形计算使用,2012.2.8 add
    Protected Function GetYZQSolid1(elem As Element, ByRef bwSolid As Solid,
                                    ByRef wybSolid As Solid) As Solid
        ' The subcomponent loop does not exit early, so the last name containing the GBZQ001
        ' literal becomes elem and the last one containing the other literal becomes bwElem. When
        ' nothing matches, the solids come from elem itself.
        Dim retSolid As Solid
        Dim findSolid As Solid = Nothing
        Dim maxSolid As Solid = Nothing
        Dim bwElem As Element = Nothing
        If TypeOf elem Is FamilyInstance Then
            For Each subCompId In DirectCast(elem, FamilyInstance).GetSubComponentIds
                Dim tmpFamInst = DirectCast(m_doc.GetElement(subCompId), FamilyInstance)
                If tmpFamInst.Symbol.FamilyName.Contains("GBZQ001混凝土") Then
                    elem = tmpFamInst
                ElseIf tmpFamInst.Symbol.FamilyName.Contains("外饰面层") Then
                    bwElem = tmpFamInst
                End If
            Next
        End If

        Dim solidList = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If solidList IsNot Nothing Then
            For Each tmpSolid In solidList
                If maxSolid Is Nothing OrElse maxSolid.Volume < tmpSolid.Volume Then
                    ' The first solid writes Nothing into wybSolid, and after that each larger
                    ' solid pushes the previous maximum into it.
                    wybSolid = maxSolid
                    maxSolid = tmpSolid
                End If

                Dim matId = tmpSolid.GraphicsStyleId
                Dim gs = DirectCast(m_doc.GetElement(matId), GraphicsStyle)
                If gs Is Nothing Then Continue For
                If gs.Name = gsConcrete Then
                    findSolid = tmpSolid
                    Exit For
                End If
            Next
        End If
        If bwElem IsNot Nothing Then
            ' This reads bwSolid at Medium detail, while GetYZQSolid2 uses Fine. With no matching
            ' subcomponent, bwSolid keeps whatever the caller passed in.
            bwSolid = CalcGeometry3D.GetSolid(bwElem, ViewDetailLevel.Medium)
        End If

        If findSolid Is Nothing Then
            retSolid = maxSolid
        Else
            retSolid = findSolid
        End If
        Return retSolid
    End Function

    '本函数供表格计算及图形计算使用,2012.2.8 add
    Protected Function GetYZQSolid2(elem As Element, ByRef bwSolid As Solid,
                                    ByRef wybSolid As Solid) As Solid
        Dim retSolid As Solid
        Dim findSolid As Solid = Nothing
        Dim maxSolid As Solid = Nothing
        Dim bwElem As Element = Nothing
        Dim wybElem As Element = Nothing
        If TypeOf elem Is FamilyInstance Then
            ' The ElseIf order sets priority: a name containing the first literal goes to wybElem
            ' before the bwElem and GBZQ001 tests are tried, and the last match of each kind is
            ' kept.
            For Each subCompId In DirectCast(elem, FamilyInstance).GetSubComponentIds
                Dim tmpFamInst = DirectCast(m_doc.GetElement(subCompId), FamilyInstance)
                If tmpFamInst.Symbol.FamilyName.Contains("保温墙") Then
                    wybElem = tmpFamInst
                ElseIf tmpFamInst.Symbol.FamilyName.Contains("外饰面层") Then
                    bwElem = tmpFamInst
                ElseIf tmpFamInst.Symbol.FamilyName.Contains("GBZQ001混凝土") Then
                    elem = tmpFamInst
                End If
            Next
        End If

        Dim solidList = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If solidList IsNot Nothing Then '圈梁在加入墙连接时,这里有问题
            For Each tmpSolid In solidList
                If maxSolid Is Nothing OrElse maxSolid.Volume < tmpSolid.Volume Then
                    ' The previous maximum written here is overwritten further down whenever a
                    ' wybElem subcomponent was found.
                    wybSolid = maxSolid
                    maxSolid = tmpSolid
                End If

                Dim matId = tmpSolid.GraphicsStyleId
                Dim gs = DirectCast(m_doc.GetElement(matId), GraphicsStyle)
                If gs Is Nothing Then Continue For
                If gs.Name = gsConcrete Then
                    findSolid = tmpSolid
                    Exit For
                End If
            Next
        End If

        If bwElem IsNot Nothing Then
            bwSolid = CalcGeometry3D.GetSolid(bwElem, ViewDetailLevel.Fine)
        End If
        If wybElem IsNot Nothing Then
            ' A found wybElem replaces whatever the volume loop left in wybSolid, so wybSolid then
            ' comes from that subcomponent rather than from elem's solids.
            wybSolid = CalcGeometry3D.GetSolid(wybElem, ViewDetailLevel.Fine)
        End If
        If findSolid Is Nothing Then
            retSolid = maxSolid
        Else
            retSolid = findSolid
        End If
        Return retSolid
    End Function
#End Region

End Class
