' Measures the doors, windows and openings that cut into a wall within its calculated height band,
' and collects widths, heights or areas for them into growable arrays and running totals; a second
' routine adds up a width figure for openings that sit close to the ceiling. Both loop over a
' Collection of crossing elements. Each one gets a 2D location outline, which is clipped against a
' reference outline with LayerObjectClass.GetCrossPartObj, and the clipped length is used from
' there. CalcCGDoorWidthHeight reads the class fields isRectWall and zcDownHeight, and
' CalcDDDoorWindowArea1 reads upheight. Openings that are not rectangular are measured by moving
' their section loops onto the host wall face and overlapping them in 2D.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports Microsoft.VisualBasic
Imports Autodesk.Revit
Imports System.Math
Imports CadLib
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass
Imports Graphics2DLib
Imports ElevationLib.MemoryProperDataClass
Imports RevitLib.RevitDBOClass

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    '墙的GraphicSystem大的一部分

    '-------------------------------方法一:挨个墙的算法----------------------------------------

    Private Sub CalcCGDoorWidthHeight(ByVal elem As Element, ByVal colCrossMCD As Collection, ByVal CGCondition As Double,
                                        ByRef CGwidthDoors() As Double, ByRef CGheightDoors() As Double, ByRef CGwidthWindows() As Double,
                                        ByRef CGheightWindows() As Double, ByRef CGwidthHoles() As Double, ByRef CGheightHoles() As Double,
                                        ByRef CGyxDoors() As Double, ByRef CGyxWindows() As Double, ByRef CGyxHoles() As Double, ByRef Area As Double,
                                        Optional ByRef windowArea As Double = 0, Optional ByRef doorArea As Double = 0)
        '计算长高门窗及窗洞
        If IsNothing(colCrossMCD) Then Return
        If colCrossMCD.Count = 0 Then Return
        If isRectWall = False Then Return
        Dim crossLocation As GraphicsBlock = Nothing
        Dim crossElem As Element = Nothing

        Dim elemLocation As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, elem)
        Dim elemDownH As Double = 0
        Dim elemUpH As Double = 0
        GetWallAbsoluteUDHeight(m_doc, elem, elemUpH, elemDownH)
        ' The bottom from GetWallAbsoluteUDHeight is replaced by the field zcDownHeight, so the
        ' band starts at that field while elemUpH keeps the wall's own top.
        elemDownH = zcDownHeight

        For m As Integer = 1 To colCrossMCD.Count
            Dim cumEle As Element = Nothing

            ' Family instances and openings give their host here; for a Wall, or any other type,
            ' cumEle stays Nothing.
            If TypeOf colCrossMCD.Item(m) Is FamilyInstance Then
                cumEle = CType(colCrossMCD.Item(m), FamilyInstance).Host
            ElseIf TypeOf colCrossMCD.Item(m) Is Opening Then
                cumEle = CType(colCrossMCD.Item(m), Opening).Host
            End If

            Dim compUpH As Double = 0
            Dim compDownH As Double = 0
            GetMCDRealUDHeight(m_doc, CType(colCrossMCD.Item(m), Element), compUpH, compDownH)
            ' Skips items whose top does not rise above the band bottom; with elemDownH 0,
            ' CGCondition 300 and compUpH 300, the test gives 0 <= 0 and the item is skipped.
            If (compUpH - elemDownH - CGCondition <= 0) Then Continue For

            Dim junHeight As Integer = 0
            ' IsCross compares the band from elemDownH + CGCondition to elemUpH with the item's
            ' own range and writes junHeight, which is used below as the item's height inside the
            ' band.
            If IsCross(elemUpH, elemDownH + CGCondition, compUpH, compDownH, junHeight) = True Then
                ' Only hosted family instances or openings, or walls, are measured; any other item
                ' is passed over without being recorded.
                If Not IsNothing(cumEle) OrElse TypeOf colCrossMCD.Item(m) Is Wall Then
                    '获取不规则截面的长度 20161231新方法

                    crossLocation = Nothing
                    ' A wall uses its location outline, an opening gets a hole outline, and
                    ' anything else gets a door or window outline; all three must share the wall's
                    ' 2D space for the clip below to work.
                    If TypeOf colCrossMCD.Item(m) Is Wall Then
                        crossLocation = Graphics2D.GetLocationGraphy(m_doc, m_app, colCrossMCD.Item(m))
                    ElseIf TypeOf colCrossMCD.Item(m) Is Opening Then
                        crossLocation = ConstructHoleLocation(m_doc, colCrossMCD.Item(m))
                    Else
                        crossLocation = ConstructDoorWindowLocation(m_doc, CType(colCrossMCD.Item(m), Element))
                    End If

                    If IsNothing(crossLocation) = True Then Continue For

                    crossElem = CType(colCrossMCD.Item(m), Element)
                    Dim relateGraphy As GraphicsBlock = Nothing
                    ' The part of the item's outline that lies inside the wall's outline; its
                    ' length becomes the recorded width actLen.
                    relateGraphy = LayerObjectClass.GetCrossPartObj(crossLocation, elemLocation)
                    If IsNothing(relateGraphy) = True Then Continue For

                    Dim crw As Integer = 0
                    Dim crh As Integer = 0
                    GetMCDRealUDHeight(m_doc, crossElem, crw, crh)

                    Dim actLen As Double = 0
                    actLen = relateGraphy.CalcLen

                    Dim relaArea As Double = 0
                    ' Worked example: actLen 900 and junHeight 2100 give relaArea 1,890,000;
                    ' rectangular items keep this value.
                    relaArea = actLen * junHeight

                    '20170428 厚度不统一的墙,高度边定为计算墙面的高度
                    Dim wd As Double = 0, wh As Double = 0
                    Dim crossMCD As CurveArrArray = Nothing
                    ' MCDisRect decides the shape; when the result is False, its crossMCD output
                    ' holds the section loops that are measured below.
                    Dim isRect As Boolean = MCDisRect(crossElem, elem, wd, wh, crossMCD)
                    If isRect = False Then
                        ' For a non-rectangular item the area is rebuilt from nothing, as the
                        ' covered part of the host wall face (cumEle).
                        relaArea = 0

                        Dim wallface As CurveArray = getWallCGface(cumEle)
                        Dim rightStart3D As Line = Nothing
                        Dim rightEnd3D As Line = Nothing
                        Dim rightEndDis As Double = 0
                        Dim rightStartDis As Double = 0
                        Dim horiMark As String = "H"
                        ' A horizontal ("H") reference frame is taken from the face; the same
                        ' start, end and distance values are passed to every later
                        ' Transform3DTo2DGraphy call, so all 2D shapes share one coordinate system
                        ' with crossLoc2.
                        CalcGeometry3D.GetRelativeCoordinate(wallface, rightStart3D, rightEnd3D, rightStartDis, rightEndDis, horiMark)
                        Dim crossLoc2 As GraphicsBlock = CalcGeometry3D.Transform3DTo2DGraphy(wallface, rightStart3D, rightEnd3D, horiMark, rightEndDis, rightStartDis)

                        Dim diectxyz As XYZ = Nothing

                        ' The face normal is the first edge's direction crossed with the first
                        ' later edge that is neither parallel nor antiparallel within PRECISION;
                        ' if every edge is parallel, diectxyz stays Nothing.
                        Dim wFaceCv As Curve = wallface.Item(0)
                        Dim staPt As XYZ = wFaceCv.GetEndPoint(0)
                        Dim endPt As XYZ = wFaceCv.GetEndPoint(1)
                        Dim baseLine As Line = Line.CreateBound(staPt, endPt)
                        For sk As Integer = 1 To wallface.Size - 1
                            Dim wacv As Curve = wallface.Item(sk)
                            Dim wacvStaPt As XYZ = wacv.GetEndPoint(0)
                            Dim wacvEndPt As XYZ = wacv.GetEndPoint(1)
                            Dim wacvLine As Line = Line.CreateBound(wacvStaPt, wacvEndPt)
                            If Abs(baseLine.Direction.AngleTo(wacvLine.Direction) - PI) < PRECISION _
                                OrElse Abs(baseLine.Direction.AngleTo(wacvLine.Direction)) < PRECISION Then
                                Continue For
                            Else
                                diectxyz = baseLine.Direction.CrossProduct(wacvLine.Direction)
                                Exit For
                            End If
                        Next
                        For Each CurvArr As CurveArray In crossMCD
                            ' Each loop is offset from the face by the distance of its first
                            ' point; it is moved both ways along the normal because the side it
                            ' lies on is not known.
                            Dim arrDis As Double = DecorateClass.CalcPointToFaceDistance(CurvArr.Item(0).GetEndPoint(0), wallface)
                            Dim arrVector As XYZ = diectxyz * arrDis
                            Dim arrOppVector As XYZ = arrVector.Negate
                            Dim arrTsm As Transform = Transform.CreateTranslation(arrVector)
                            Dim arrOppTsm As Transform = Transform.CreateTranslation(arrOppVector)
                            Dim transArr As New CurveArray
                            Dim oppTransArr As New CurveArray
                            For ii As Integer = 0 To CurvArr.Size - 1
                                transArr.Append(CurvArr.Item(ii).CreateTransformed(arrTsm))
                                oppTransArr.Append(CurvArr.Item(ii).CreateTransformed(arrOppTsm))
                            Next
                            Dim newCrossLoc2 As GraphicsBlock = Nothing
                            ' Whichever moved copy lands on the face, within PRECISION, is the one
                            ' flattened into 2D.
                            If DecorateClass.CalcPointToFaceDistance(transArr.Item(0).GetEndPoint(0), wallface) < PRECISION Then
                                newCrossLoc2 = CalcGeometry3D.Transform3DTo2DGraphy(transArr, rightStart3D, rightEnd3D, horiMark, rightEndDis, rightStartDis)
                            Else
                                newCrossLoc2 = CalcGeometry3D.Transform3DTo2DGraphy(oppTransArr, rightStart3D, rightEnd3D, horiMark, rightEndDis, rightStartDis)
                            End If
                            If IsNothing(newCrossLoc2) = False Then
                                Dim resObj As UnionBlock() = Nothing
                                ' Overlaps the flattened face with the flattened loop; the area of
                                ' each piece found is added to relaArea, and a loop with no
                                ' overlap adds nothing.
                                GetOverGraphy(GraphicsMathLib.PubModule.CadObj, crossLoc2, newCrossLoc2, resObj)
                                If resObj Is Nothing Then Continue For
                                For Each obj As GraphicsBlock In resObj
                                    relaArea += obj.CalcArea
                                Next
                            End If
                        Next
                    End If


                    Dim cCCategoryName As String
                    ' The value of the "族与类型" property decides which arrays and totals receive
                    ' this item.
                    cCCategoryName = GetProperValue(crossElem, m_doc, "族与类型")
                    If cCCategoryName = "门" Then
                        If isRect = True Then
                            ' Each array grows by one slot: Nothing becomes a single element, and
                            ' otherwise ReDim Preserve to (0 To Length) adds a slot, so length 2
                            ' becomes 3 and index 2 is written; the width and height arrays stay
                            ' paired only if they come in with equal lengths.
                            If IsNothing(CGwidthDoors) Then
                                ReDim CGwidthDoors(0 To 0)
                                ReDim CGheightDoors(0 To 0)
                            Else
                                ReDim Preserve CGwidthDoors(0 To CGwidthDoors.Length)
                                ReDim Preserve CGheightDoors(0 To CGheightDoors.Length)
                            End If
                            CGwidthDoors(CGwidthDoors.Length - 1) = actLen
                            CGheightDoors(CGheightDoors.Length - 1) = junHeight
                            ' Door area is added to both doorArea and the overall Area.
                            doorArea = doorArea + relaArea
                            Area = Area + relaArea
                        Else
                            ' Non-rectangular doors record only their face-overlap area, with no
                            ' width or height.
                            If IsNothing(CGyxDoors) Then
                                ReDim CGyxDoors(0 To 0)
                            Else
                                ReDim Preserve CGyxDoors(0 To CGyxDoors.Length)
                            End If
                            CGyxDoors(CGyxDoors.Length - 1) = relaArea
                            doorArea = doorArea + relaArea
                            Area = Area + relaArea
                        End If

                    ElseIf cCCategoryName = "窗" OrElse cCCategoryName = "推拉窗" _
                        OrElse cCCategoryName = "幕墙窗" OrElse cCCategoryName = "组合窗" Then
                        ' The four window category names follow the same pattern as doors, but
                        ' their totals go to windowArea and Area.
                        If isRect = True Then
                            If IsNothing(CGwidthWindows) Then
                                ReDim CGwidthWindows(0 To 0)
                                ReDim CGheightWindows(0 To 0)
                            Else
                                ReDim Preserve CGwidthWindows(0 To CGwidthWindows.Length)
                                ReDim Preserve CGheightWindows(0 To CGheightWindows.Length)
                            End If
                            CGwidthWindows(CGwidthWindows.Length - 1) = actLen
                            CGheightWindows(CGheightWindows.Length - 1) = junHeight
                            windowArea = windowArea + relaArea
                            Area = Area + relaArea
                        Else
                            If IsNothing(CGyxWindows) Then
                                ReDim CGyxWindows(0 To 0)
                            Else
                                ReDim Preserve CGyxWindows(0 To CGyxWindows.Length)
                            End If
                            CGyxWindows(CGyxWindows.Length - 1) = relaArea
                            windowArea = windowArea + relaArea
                            Area = Area + relaArea
                        End If
                    Else
                        ' Every other category, walls and openings included, goes to the hole
                        ' arrays; its area is added to windowArea and never to Area.
                        If isRect = True Then
                            If IsNothing(CGwidthHoles) Then
                                ReDim CGwidthHoles(0 To 0)
                                ReDim CGheightHoles(0 To 0)
                            Else
                                ReDim Preserve CGwidthHoles(0 To CGwidthHoles.Length)
                                ReDim Preserve CGheightHoles(0 To CGheightHoles.Length)
                            End If
                            CGwidthHoles(CGwidthHoles.Length - 1) = actLen
                            CGheightHoles(CGheightHoles.Length - 1) = junHeight
                            windowArea = windowArea + relaArea
                        Else
                            If IsNothing(CGyxHoles) Then
                                ReDim CGyxHoles(0 To 0)
                            Else
                                ReDim Preserve CGyxHoles(0 To CGyxHoles.Length)
                            End If
                            CGyxHoles(CGyxHoles.Length - 1) = relaArea
                            windowArea = windowArea + relaArea
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 计算顶棚面积
    ''' </summary>
    ''' <param name="colCrossMCD">和顶棚相关的构建材料集合</param>
    ''' <param name="cutObj">和制图区域相交的部分</param>
    ''' <param name="griderHeight">顶棚的高度</param>
    ''' <remarks></remarks>
    Private Sub CalcDDDoorWindowArea1(ByVal colCrossMCD As Collection, ByVal cutObj As GraphicsBlock, ByVal griderHeight As Integer, ByRef ddDoorwidth As Double)
        '根据距离，分辨窗户距离顶棚墙少于200的窗户
        If IsNothing(colCrossMCD) Then Exit Sub
        If colCrossMCD.Count = 0 Then Exit Sub

        ' Items are read by 1-based index, as Collection requires.
        For m As Integer = 1 To colCrossMCD.Count
            ' Skips entries whose Element cast gives Nothing.
            If IsNothing(CType(colCrossMCD.Item(m), Element)) Then Continue For
            Dim cumEle As Element = Nothing
            Dim crossLocation As GraphicsBlock = Nothing
            If TypeOf colCrossMCD.Item(m) Is FamilyInstance Then
                cumEle = CType(colCrossMCD.Item(m), FamilyInstance).Host
            ElseIf TypeOf colCrossMCD.Item(m) Is Opening Then
                cumEle = CType(colCrossMCD.Item(m), Opening).Host
            End If
            If Not IsNothing(cumEle) OrElse TypeOf colCrossMCD.Item(m) Is Wall Then
                If TypeOf colCrossMCD.Item(m) Is Wall Then
                    crossLocation = Graphics2D.GetLocationGraphy(m_doc, m_app, colCrossMCD.Item(m))
                ElseIf TypeOf colCrossMCD.Item(m) Is Opening Then
                    crossLocation = ConstructHoleLocation(m_doc, colCrossMCD.Item(m))
                Else
                    crossLocation = ConstructDoorWindowLocation(m_doc, CType(colCrossMCD.Item(m), Element))
                End If

                If IsNothing(crossLocation) = True Then Continue For
                ' The category here comes from GetComponentClassName, not GetProperValue as in the
                ' routine above, and it only chooses how width is counted.
                Dim caccategoryName As String = GetComponentClassName(CType(colCrossMCD.Item(m), Element), m_doc, "族与类型")
                Dim relateGraphy As GraphicsBlock = Nothing
                ' The outline is clipped against cutObj, the part that lies inside the drawing
                ' area, rather than against a wall outline.
                relateGraphy = LayerObjectClass.GetCrossPartObj(crossLocation, cutObj)

                If IsNothing(relateGraphy) = True Then Continue For
                Dim crw As Integer = 0
                Dim crh As Integer = 0
                ' Only crw, the first height output, is used below, as the item's top.
                GetMCDRealUDHeight(m_doc, CType(colCrossMCD.Item(m), Element), crw, crh)

                ' Keeps only items whose top is less than 200 below upheight minus griderHeight;
                ' with upheight 3000 and griderHeight 600, crw 2300 gives 100 and is kept, while
                ' crw 2100 gives 300 and is skipped.
                If upheight - crw - griderHeight >= 200 Then
                    Continue For
                End If

                '=============判断用这个窗还是那个窗 ===================
                If caccategoryName <> "幕墙窗" AndAlso caccategoryName <> "推拉窗" Then
                    ' tH is scaled by the fraction of the outline inside cutObj: tH 1500, clipped
                    ' length 600 and full length 1200 add 750.
                    Dim relatePLLen As Double = 0
                    relatePLLen = relateGraphy.CalcLen
                    Dim crossPLLen As Double = 0
                    crossPLLen = crossLocation.CalcLen
                    Dim tH As Integer = 0
                    ' GetMCDWH writes the value used as tH into its first output.
                    GetMCDWH(m_doc, CType(colCrossMCD.Item(m), Element), tH, 0)
                    ddDoorwidth += (tH * relatePLLen / crossPLLen)
                Else
                    ' Curtain-wall and sliding windows add the clipped outline length as it is,
                    ' with no scaling.
                    ddDoorwidth += relateGraphy.CalcLen
                End If
            End If
        Next
    End Sub

End Class
