' Works out how much of the current wall element (curEle) is overlapped by the walls in
' colCrossWall, within the cut line cutObj's elevation band. For each crossing wall it builds a
' midline and a footprint area, intersects them with the current wall's outline, and uses a
' tie-break on type, thickness, height and Id to decide whether that overlap is counted. A counted
' overlap adds either a length to the return value or an area times height to the ByRef reVol. The
' ByRef collections and the class field colSubVolPole record which walls were used, and pole-class
' areas are appended to wallObjs so later iterations and callers see them.
Imports System.Math
Imports Wall.CalcSquare
Imports BaseElevation
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports CadLib.ConstDefine
Imports ElevationLib
Imports CadLib.ObjectType
Imports Autodesk.Revit.ApplicationServices
Imports CPTCalc.Wall
Imports ElevationLib.MemoryProperDataClass
Imports ProjectXmlAndImge
Imports Device_Db
Imports Common
Imports ProjectXmlAndImge.ProjectProperty
Imports ProjectXmlAndImge.ProjectXmlData
Imports Autodesk.Revit.DB.Architecture
Imports Level_Db
Imports CadLib
Imports CadLib.ElevationObj
Imports CStruLib
Imports CadLib.CadCommand
Imports CadLib.Layer
Imports Autodesk.Revit.DB.Structure
Imports CadLib.ArcPolygonCalculationHandle
Imports CptLib
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports DataReport
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.PubModule
Imports ProjectXmlAndImge.WSConfigManager
Imports ProjectXmlAndImge.XmlProjectSetting
Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Callers must pass a col3DCheckId collection, since it is used without a Nothing check;
    ''' colWallAreaObj is created here when Nothing, and wallObjs grows as pole-class walls are met.
    ''' </summary>
    Private Function CalcSubLen(colCrossWall As Collection, cutObj As GraphicsBlock, isUltra As Boolean, Poleobjs() As GraphicsBlock, _
        ByRef colWallAreaObj As Collection, ByRef wallObjs() As GraphicsBlock, ByRef reVol As Double,
                                ByRef col3DCheckId As Collection) As Integer
        Dim re As Double = 0
        ' An empty or missing crossing list means nothing can overlap, so the method returns 0
        ' before any geometry is built.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then Return 0
        If colWallAreaObj Is Nothing Then colWallAreaObj = New Collection()
        Dim lineLen As Double = 0
        Dim up As Integer = upheight
        Dim down As Integer = downHeight
        ' In ultra mode the bottom of the band is raised by CGCondition. For example, with up
        ' 3000, down 2800 and CGCondition 300, 3000 <= 3100 and the method returns 0. With down 0
        ' the band becomes 300 to 3000.
        If isUltra Then
            If up <= down + CGCondition Then
                Return 0
            Else
                down += CGCondition
            End If
        End If
        Dim beg, [end] As New PointDouble

        cutObj.GetBegEndPoint(beg, [end])
        Dim eleWallPly As Double = GetWallPlyByType(m_doc, curEle)
        Dim wallGraphy As GraphicsBlock = Nothing

        ' Area-formwork walls get their outline from ConstructWallAreaObj, and other walls from
        ' the current graphic. The same split is applied to each crossing wall further down.
        Dim compClassName As String = GetComponentClassName(curEle, m_doc, EnumText.RevitCategory)
        If (compClassName = WallCgyAreaFormwork) Then
            wallGraphy = BaseGraphy.ConstructWallAreaObj(curEle)
        Else
            wallGraphy = BaseGraphy.GetWallGraphy(curEle, CurGraphy)
        End If
        Dim comphg As Integer = GetWallHeight(m_doc, curEle)
        Dim judge As New Judgement()
        For Each wall As Element In colCrossWall
            If Not TypeOf wall Is Autodesk.Revit.DB.Wall Then Continue For
            Dim className As String = GetComponentClassName(wall, m_doc, EnumText.RevitCategory)
            ' Only T, Q, area-formwork, Tr and wall-cap classes take part. A T current wall is
            ' checked only against other T walls, and a door or window current wall ignores
            ' area-formwork walls.
            If (IsTWall(wall) OrElse IsQWall(wall) OrElse className = WallCgyAreaFormwork OrElse _
                        (className = WallCgyTr) OrElse (className = WallCgyWallCap)) = False Then Continue For
            If IsTWall(curEle) Then
                If IsTWall(wall) = False Then Continue For
            Else
                If (compClassName = WallCgyWindow OrElse compClassName = WallCgyDoor) AndAlso className = WallCgyAreaFormwork Then
                    Continue For
                End If
            End If
            Dim wallUpHeight As Integer = 0
            Dim wallDownHeight As Integer = 0
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, wall, wallUpHeight, wallDownHeight)
            Dim wallPly As Double = GetWallPlyByType(m_doc, wall)
            Dim isStand As Integer = 0
            ' IsCross fails when the two elevation bands do not meet. Otherwise isStand receives
            ' the value later multiplied by an area to give volume.
            If BaseGraphy.IsCross(up, down, wallUpHeight, wallDownHeight, isStand) = False Then Continue For

            Dim wallHeight As Integer = GetWallHeight(m_doc, wall)
            Dim curMidline As GraphicsBlock = Nothing
            Dim midAreaObj As GraphicsBlock = Nothing
            If (className = WallCgyAreaFormwork) Then
                curMidline = GetComponentLineGraphy(m_doc, m_app, wall)
                midAreaObj = BaseGraphy.ConstructWallAreaObj(wall)
            Else
                ' For ordinary walls the midline is extended toward curEle and widened by half the
                ' wall thickness into a footprint. A wall whose extended midline is Nothing is
                ' skipped.
                Dim collectTemp As New Collection()
                collectTemp.Add(curEle)
                curMidline = BaseGraphy.GetWallMidlineObj(wall)
                curMidline = GetExtendWallLocation(curMidline, wall, curEle)
                If curMidline Is Nothing Then
                    Continue For
                End If
                Dim distance As Double = GetWallPlyByType(m_doc, wall)
                midAreaObj = BaseGraphy.GetAreaObj(curMidline, distance / 2)
            End If
            ' If the midline does not touch the current outline, whichever of the two side lines
            ' does is used instead. This happens only when GetWallSideObj returns exactly two
            ' lines.
            If OverlayClass.IsOverGraphy1(curMidline, wallGraphy) = False Then
                Dim collectSide As Collection = GetWallSideObj(wall, False)
                If collectSide IsNot Nothing AndAlso collectSide.Count = 2 Then
                    Dim line1 As GraphicsBlock = collectSide(1)
                    Dim line2 As GraphicsBlock = collectSide(2)
                    If OverlayClass.IsOverGraphy1(line1, wallGraphy) Then
                        curMidline = line1
                    ElseIf OverlayClass.IsOverGraphy1(line2, wallGraphy) Then
                        curMidline = line2
                    End If
                End If
            End If
            If curMidline Is Nothing Then Continue For
            Dim p1, p2 As PointDouble
            curMidline.GetBegEndPoint(p1, p2)
            If midAreaObj Is Nothing Then Continue For
            Dim newLine() As GraphicsBlock = Nothing
            ' newLine holds the pieces of the midline that lie inside the crossing wall's
            ' footprint. Each piece becomes one overlap entry below.
            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, curMidline, midAreaObj, newLine)
            If newLine Is Nothing Then Continue For

            ' flag is set when an end of the cut line coincides with an end of the crossing
            ' midline. Such end-to-end joins never contribute, because of the check before the
            ' accumulation step.
            Dim flag As Boolean = False
            If IsSamePoint(beg, p1) OrElse IsSamePoint(beg, p2) OrElse _
                    IsSamePoint([end], p1) OrElse IsSamePoint([end], p2) Then
                flag = True
            End If
            Dim isSame As Boolean = False
            Dim bigger As Boolean = IsBigger(curEle, wall, isSame)
            Dim flag1 As Boolean = False
            Dim flag2 As Boolean = False
            ' A midline end lying on the current outline sets both flag1 and flag2, while one that
            ' is only inside sets flag1 alone. flag3 and flag4 apply the same test to the cut
            ' line's ends against the crossing footprint.
            If OverlayClass.IsOnObjPath(wallGraphy, p1) OrElse OverlayClass.IsOnObjPath(wallGraphy, p2) Then
                flag2 = True
                flag1 = True
            ElseIf IsVisible(wallGraphy, p1) OrElse IsVisible(wallGraphy, p2) Then
                flag1 = True
            End If

            Dim flag3 As Boolean = False
            Dim flag4 As Boolean = False
            If OverlayClass.IsOnObjPath(midAreaObj, beg) OrElse OverlayClass.IsOnObjPath(midAreaObj, [end]) Then
                flag4 = True
                flag3 = True
            ElseIf IsVisible(midAreaObj, beg) OrElse IsVisible(midAreaObj, [end]) Then
                flag3 = True
            End If
            Dim isHigher As Boolean = judge.IsSameTypeWall(m_doc, wall, curEle)
            ' in1 stays True only if every side line of the current wall lies over the crossing
            ' footprint, meaning the current wall is covered across its width.
            Dim Lines() As CadLib.GraphicsBlock = GetWallSideParallelMidLine(curEle, False)
            Dim in1 As Boolean = True
            For Each line As GraphicsBlock In Lines
                If OverlayClass.IsLineOverAreaGraphy(line, midAreaObj) = False Then
                    in1 = False
                    Exit For
                End If
            Next
            Dim overGraphys() As GraphicsBlock = Nothing
            ' With no area shared between the current outline and the crossing footprint, the wall
            ' is skipped even when midline pieces were found.
            OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, wallGraphy, midAreaObj, overGraphys)
            If overGraphys Is Nothing OrElse overGraphys.Length = 0 Then Continue For
            Dim colOverObj As New Collection()
            ' Each midline piece is paired with the first overlap area only, because of the Exit
            ' For after the inner loop. The edges of that area that run parallel to the cut and
            ' lie on the current outline are collected as overSideLine.
            For Each blob As GraphicsBlock In newLine
                Dim overclassobj As New WallOverClass
                overclassobj.overLine = blob
                For Each ov As GraphicsBlock In overGraphys
                    overclassobj.overArea = ov
                    For Each hg As GraphicsBlock In CType(ov, UnionBlock).data
                        If IsParallelObj(hg, cutObj) AndAlso OverlayClass.IsOnObjPath(wallGraphy, hg) Then
                            If overclassobj.overSideLine Is Nothing Then
                                ReDim overclassobj.overSideLine(0)
                            Else
                                ReDim Preserve overclassobj.overSideLine(overclassobj.overSideLine.Length)
                            End If
                            overclassobj.overSideLine(overclassobj.overSideLine.Length - 1) = hg
                        End If
                    Next
                    Exit For
                Next
                colOverObj.Add(overclassobj)
            Next
            If colOverObj.Count = 0 Then Continue For
            For Each overItem As WallOverClass In colOverObj
                Dim overLine As GraphicsBlock = overItem.overLine
                Dim overArea As GraphicsBlock = overItem.overArea
                Dim isOverPole As Boolean = False
                ' isOverPole is set when the overlap area touches any pole given by the caller, or
                ' any pole-class area already gathered into wallObjs.
                If Poleobjs IsNot Nothing Then
                    For Ti = 0 To Poleobjs.Length - 1
                        If OverlayClass.IsOverGraphy(Poleobjs(Ti), overArea) Then
                            isOverPole = True
                            Exit For
                        End If
                    Next
                End If
                If wallObjs IsNot Nothing Then
                    For Ti = 0 To wallObjs.Length - 1
                        If OverlayClass.IsOverGraphy(wallObjs(Ti), overArea) Then
                            isOverPole = True
                            Exit For
                        End If
                    Next
                End If
                lineLen = overLine.CalcLen()

                Dim wallAreaObj As New OverObjClass
                wallAreaObj.obj = midAreaObj
                wallAreaObj.id = wall.Id.IntegerValue
                wallAreaObj.upHeight = wallUpHeight
                wallAreaObj.downHeight = wallDownHeight
                ' flag22 decides whether this overlap is counted against the current wall. When
                ' isHigher is false it is always set, except for end-to-end joins. When isHigher
                ' is true, the thinner wall yields first, then the lower one, then the rule chosen
                ' by the flags. For example, thickness 200 against 240 sets it, and equal
                ' thickness and height fall back to the lower Id or to IsBigger.
                Dim flag22 As Boolean = False
                If flag Then
                    If isHigher Then
                        If wallHeight > comphg Then flag22 = True
                    Else
                        flag22 = True
                    End If
                Else
                    If IsParallelObj(cutObj, curMidline) Then
                        If isHigher Then
                            If eleWallPly < wallPly Then
                                flag22 = True
                            ElseIf Abs(eleWallPly - wallPly) < 0.00001 Then
                                If comphg < wallHeight Then
                                    flag22 = True
                                ElseIf Abs(comphg - wallHeight) < 0.00001 AndAlso curEle.Id.IntegerValue < wall.Id.IntegerValue Then
                                    flag22 = True
                                End If
                            End If
                        Else
                            flag22 = True
                        End If
                    Else
                        ' The four cases split on whether the cut ends are in the crossing
                        ' footprint (flag3) and whether the crossing midline ends are in the
                        ' current outline (flag1). Only when both hold do flag2 and flag4 refine
                        ' the decision.
                        If flag3 = False AndAlso flag1 = False Then
                            If isHigher Then
                                If eleWallPly < wallPly Then
                                    flag22 = True
                                ElseIf Abs(eleWallPly - wallPly) < 0.00001 Then
                                    If comphg < wallHeight Then
                                        flag22 = True
                                    ElseIf Abs(comphg - wallHeight) < 0.00001 Then
                                        If bigger Then
                                            flag22 = True
                                        End If
                                    End If
                                End If
                            Else
                                flag22 = True
                            End If
                        ElseIf flag3 AndAlso flag1 = False Then
                            If isHigher Then
                                If comphg <= wallHeight Then
                                    flag22 = True
                                End If
                            Else
                                flag22 = True
                            End If
                        ElseIf flag1 AndAlso flag3 = False Then
                            If isHigher Then
                                If comphg < wallHeight Then
                                    flag22 = True
                                End If
                            Else
                                flag22 = True
                            End If
                        Else
                            If flag4 = False AndAlso flag2 Then
                                If isHigher Then
                                    If comphg <= wallHeight Then
                                        flag22 = True
                                    End If
                                Else
                                    flag22 = True
                                End If
                            ElseIf flag4 Then
                                If flag2 Then
                                    If isHigher Then
                                        If eleWallPly < wallPly Then
                                            flag22 = True
                                        ElseIf Abs(eleWallPly - wallPly) < 0.00001 Then
                                            If comphg < wallHeight Then
                                                flag22 = True
                                            ElseIf Abs(comphg - wallHeight) < 0.00001 Then
                                                If bigger Then
                                                    flag22 = True
                                                End If
                                            End If
                                        End If
                                    Else
                                        flag22 = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' A pole-touching overlap adds its area times isStand to reVol. It then subtracts
                ' stored areas from colWallAreaObj that overlap it, by elevation group, weighted
                ' by their shared height band. Entries with Id 0 are skipped.
                If flag22 AndAlso flag = False Then
                    If isOverPole Then
                        Dim volArea As Double = 0
                        If overArea IsNot Nothing Then volArea = overArea.CalcArea()
                        reVol += volArea * isStand
                        Dim SubColWalls As Collection = OrderAreaGraphysByElevation1(colWallAreaObj)
                        If SubColWalls IsNot Nothing AndAlso SubColWalls.Count > 0 Then
                            Dim polwallobj As New OverObjClass
                            polwallobj.obj = overArea
                            ' The band used for subtraction is the intersection of the current
                            ' band and the crossing wall's band. For example, 0–3000 against
                            ' 500–2800 gives 500–2800.
                            polwallobj.upHeight = Min(up, wallUpHeight)
                            polwallobj.downHeight = Max(down, wallDownHeight)
                            polwallobj.id = wall.Id.IntegerValue

                            For Each cols As Collection In SubColWalls
                                Dim wallobjs1 As Collection = Nothing
                                GetOverObjWithoutRepeat(polwallobj, cols, wallobjs1)
                                If wallobjs1 IsNot Nothing AndAlso wallobjs1.Count > 0 Then
                                    For Each wallobj As OverObjClass In wallobjs1
                                        If IsDBNull(wallobj.id) OrElse wallobj.id = 0 Then Continue For
                                        Dim reValue As Integer = 0
                                        If BaseGraphy.IsCross(polwallobj.upHeight, polwallobj.downHeight, wallobj.upHeight, wallobj.downHeight, reValue) Then
                                            reVol -= wallobj.obj.CalcArea() * reValue
                                        End If
                                    Next
                                End If
                            Next
                        End If

                        ' colSubVolPole is keyed by the element Id, so each wall is recorded once
                        ' however many overlap pieces it produces.
                        If colSubVolPole.Contains(wall.Id.IntegerValue) = False Then
                            colSubVolPole.Add(wall.Id.IntegerValue, wall.Id.IntegerValue)
                        End If
                    Else
                        Dim areaValue As Double = 0
                        If overArea IsNot Nothing Then areaValue = overArea.CalcArea()
                        ' If the shared height does not exceed the current wall's height, the
                        ' overlap is taken as volume. Otherwise, a fully covered current wall, or
                        ' any case except an inside-only midline end, adds the piece length to the
                        ' returned sum.
                        If isStand <= comphg Then
                            reVol += areaValue * isStand
                            If colSubVolPole.Contains(wall.Id.IntegerValue) = False Then
                                colSubVolPole.Add(wall.Id.IntegerValue, wall.Id.IntegerValue)
                            End If
                        Else
                            If in1 Then
                                re += lineLen
                            Else
                                If flag2 = False AndAlso flag1 Then
                                    reVol += areaValue * isStand
                                Else
                                    re += lineLen
                                End If
                            End If
                        End If
                    End If
                    ' col3DCheckId is keyed by the Id text, so the Contains check stops a
                    ' duplicate-key error when a wall yields several counted pieces.
                    If col3DCheckId.Contains(wall.Id.IntegerValue.ToString) = False Then
                        col3DCheckId.Add(wall.Id.IntegerValue, wall.Id.IntegerValue.ToString)
                    End If
                    ' The crossing wall's footprint is stored only after its own subtraction pass.
                    ' Because of this order, a pole overlap is never reduced by the wall it came
                    ' from.
                    colWallAreaObj.Add(wallAreaObj)
                End If
            Next
            ' Pole-class walls are appended to wallObjs after their own checks, so only later
            ' crossing walls, and the caller through ByRef, test against them. ReDim Preserve
            ' grows the array by one each time.
            If className = WallCgyAreaPole OrElse className = WallCgyAreaFormworkPole Then
                If wallObjs Is Nothing Then
                    ReDim wallObjs(0)
                Else
                    ReDim Preserve wallObjs(wallObjs.Length)
                End If
                wallObjs(wallObjs.Length - 1) = midAreaObj
            End If
        Next
        ' re holds only the summed lengths; volumes go out through reVol.
        Return re
    End Function
End Class
