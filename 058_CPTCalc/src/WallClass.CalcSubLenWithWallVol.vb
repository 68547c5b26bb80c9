' Computes how much of the current wall, curEle, is overlapped by the walls in colCrossWall.
' CalcSubLen first filters those walls by wall kind and by how much their level ranges overlap
' curEle's. It then takes one of two paths. When IsLineOverAreaGraphy returns False for some side
' line of curEle, it intersects the two outlines and adds overlap area times overlap height to
' wallVol. Otherwise it cuts CurGraphy by the crossing wall's outline and adds each pole-trimmed
' piece to the returned length (full-height overlap) or, times the overlap height, to wallVol.
' Rules on kind, thickness, height and element id decide whether each overlap is counted, and each
' counted wall is recorded in colWallAreaObj. The method reads class state (curEle, m_doc, m_app,
' upheight, downHeight, CadObj, CurGraphy) that must already describe the current wall.
Imports System.Data.SqlServerCe
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports CADLib
Imports CptLib
Imports CptTools
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports EwDrawLib
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.LayerObjectClass
Imports RevitLib
Imports RevitGeometryLib
Imports System.Collections.ObjectModel
Imports Func
Imports RevitEwTranslateLib
Imports LockClass
Imports Func.PubFuncModule
Imports EwDrawLib.RevitTranClass
Imports TableStyleManager
Imports EwDrawLib.EwDrawClass
Imports SqlDbOperating
Imports CptTools.CptToolClass
Imports System.Management
Imports Microsoft.VisualBasic.FileIO
Imports CPTCalc.PubModule
Partial Public Class WallClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' Returns the summed full-height overlap length, rounded with CInt, and adds partial-height
    ''' and area-based overlaps into wallVol. wallVol is only ever added to, so its start value is
    ''' the caller's. Poleobjs is passed ByVal: regions appended inside this call are seen by later
    ''' crossing walls of this call, while the caller's variable keeps its own array. colWallAreaObj
    ''' is created when Nothing and receives an OverObjClass each time an overlap is counted.
    ''' </summary>
    Private Function CalcSubLen(ByVal colCrossWall As Collection, ByVal cutObj As GraphicsBlock, ByVal Poleobjs() As GraphicsBlock, ByRef wallVol As Double,
                                ByRef colWallAreaObj As Collection) As Integer
        Dim objWall As Element
        Dim p1, p2 As PointDouble
        Dim Len As Double
        Dim LineTemp As GraphicsBlock
        Dim SideGraphy() As GraphicsBlock
        ' Holds the value GetWallHeight returns for curEle; CurHeight is compared with it to tell
        ' a full-height overlap (equal) from a partial one.
        Dim plyNum As Integer
        Dim CurHeight As Integer
        ' Area-path total for one crossing wall: the sum over its overlap regions of (region area
        ' minus pole area) times the overlap height, added to wallVol only if the wall passes the
        ' rules below.
        Dim DirtyVol As Double
        ' With no crossing elements the method returns 0 and leaves wallVol and colWallAreaObj
        ' untouched, since this check runs before colWallAreaObj is created.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            Return 0
        End If
        If colWallAreaObj Is Nothing Then
            colWallAreaObj = New Collection
        End If
        Len = 0
        Dim CrossLen As Double = 0
        Dim WcutObjP1 As New PointDouble
        Dim WCutObjP2 As New PointDouble
        Dim WallGraphy As GraphicsBlock
        ' The cut line's two end points are compared below with the end points of each crossing
        ' wall's line to find walls that meet the cut line exactly at an end.
        cutObj.GetBegEndPoint(WcutObjP1, WCutObjP2)
        Dim oCheckGraphy As GraphicsBlock = Nothing
        ' The current wall's class name picks how its outline is built: ConstructWallAreaObj for
        ' the class tied to eEleTypeName, the general wall graphic otherwise. oCheckGraphy then
        ' serves the inside and on-path tests on crossing walls' line ends.
        Dim oCurWallType As String = GetComponentClassName(curEle, m_doc, ConvertToDbEnum(Of DataBaseField)())
        If oCurWallType = ConvertToDbEnum(Of eEleTypeName)() Then
            oCheckGraphy = ConstructWallAreaObj(curEle)
        Else
            oCheckGraphy = BaseGraphy.GetWallGraphy(curEle)
        End If

        ' Side lines of curEle parallel to its mid line; every crossing wall is tested against all
        ' of them to choose between the segment path and the area path.
        SideGraphy = GetWallSideParallelMidLine(curEle, False)

        Dim WallUpHeight, wallDowmHeight As Integer
        plyNum = GetWallHeight(m_doc, curEle)
        ' One Judgement instance serves every same-type and T-wall test made through
        ' m_sameTypewall in the loop.
        Dim m_sameTypewall As New Judgement
        ' Each crossing element is handled on its own; Continue For moves on to the next element
        ' (or, in the segment path, the next piece), and any contribution is added before it.
        For Each objWall In colCrossWall
            ' Elements that are not Wall instances are passed over without any effect.
            If TypeOf objWall Is Wall Then
                Dim oWallClsType As String = GetComponentClassName(objWall, m_doc, ConvertToDbEnum(Of DataBaseField)())
                ' A crossing wall takes part only if it is a T wall, a Q wall, or of the class
                ' tied to eEleTypeName or eWallNames.
                If {IsTWall(objWall), IsQWall(objWall), oWallClsType = ConvertToDbEnum(Of eEleTypeName)(), oWallClsType = ConvertToDbEnum(Of eWallNames)()}.Any(Function(x) x = True) = False Then Continue For
                ' A T current wall is cut only by other T walls. For current walls of the
                ' eComponentTypeName or eEleTypeName class, crossing walls of the eEleTypeName
                ' class are ignored.
                If IsTWall(curEle) Then
                    If IsTWall(objWall) = False Then Continue For
                Else
                    If ({oCurWallType = ConvertToDbEnum(Of eComponentTypeName)(), oCurWallType = ConvertToDbEnum(Of eEleTypeName)()}).Any(Function(x) x = True) AndAlso oWallClsType = ConvertToDbEnum(Of eEleTypeName)() Then
                        Continue For
                    End If
                End If
                WallUpHeight = 0
                wallDowmHeight = 0

                ' Both levels are reset to 0 first, so values from the previous wall are not
                ' reused if this call leaves them unset.
                GetWallAbsoluteUDHeight(m_doc, objWall, WallUpHeight, wallDowmHeight)

                CurHeight = 0
                ' IsCross compares curEle's level range (upheight, downHeight) with the crossing
                ' wall's range and fills CurHeight, which serves as the overlap height from here
                ' on.
                If BaseGraphy.IsCross(upheight, downHeight, WallUpHeight, wallDowmHeight, CurHeight) = True Then
                    ' Walls overlapping less than half of plyNum are ignored. The / operator
                    ' divides as Double, so with plyNum = 3000 the limit is 1500: CurHeight 1499
                    ' is skipped and 1500 is kept.
                    If CurHeight < plyNum / 2 Then Continue For
                    ' Height of the crossing wall itself. It is compared with plyNum only to break
                    ' ties between same-type walls of equal thickness whose line end lies inside
                    ' curEle's outline.
                    Dim wallHegit As Integer = GetWallHeight(m_doc, objWall)
                    ' Line graphic of the crossing wall. Its end points p1 and p2 drive the joint
                    ' tests, and a wall without one contributes nothing.
                    Dim CurWall As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, objWall)
                    If CurWall IsNot Nothing Then
                        WallGraphy = Nothing
                        ' The crossing wall's outline is built the same way as curEle's:
                        ' ConstructWallAreaObj for the eEleTypeName class, the general wall
                        ' graphic otherwise.
                        If oWallClsType = ConvertToDbEnum(Of eEleTypeName)() Then
                            WallGraphy = ConstructWallAreaObj(objWall)
                        Else
                            WallGraphy = BaseGraphy.GetWallGraphy(objWall)
                        End If
                        ' A wall whose outline cannot be built is skipped before any geometry
                        ' test.
                        If WallGraphy Is Nothing Then Continue For
                        ' IsOve becomes True as soon as IsLineOverAreaGraphy returns False for one
                        ' side line. It stays False only when every side line returns True, which
                        ' also holds when SideGraphy has no elements.
                        Dim IsOve As Boolean = False
                        For Each LineTemp In SideGraphy
                            If IsLineOverAreaGraphy(LineTemp, WallGraphy) = False Then
                                IsOve = True
                                Exit For
                            End If
                        Next

                        ' Segment path: GetOverObj1Graphy fills CurColl from CurGraphy and the
                        ' crossing wall's outline, and each returned piece is measured by length
                        ' and decided on by itself.
                        If IsOve = False Then
                            Dim CurColl As GraphicsBlock() = Nothing
                            GetOverObj1Graphy(CadObj, CurGraphy, WallGraphy, CurColl)
                            If CurColl IsNot Nothing Then
                                For Each LineTemp1 In CurColl
                                    CrossLen = LineTemp1.CalcLen
                                    Dim j As Integer
                                    Dim PoleAreaTemp As Double = 0
                                    j = 0
                                    Dim col1 As Collection
                                    ' Pole trimming: each region in Poleobjs cuts some length from
                                    ' the piece. If a region fully contains the piece, the loop
                                    ' exits with j below Poleobjs.Length and the piece is dropped.
                                    If Poleobjs IsNot Nothing Then
                                        For j = 0 To Poleobjs.Length - 1
                                            If IsFullContain(Poleobjs(j), LineTemp1) = True Then Exit For
                                            col1 = New Collection
                                            ' When LineArea succeeds it fills col1 with four
                                            ' values whose distance is the length inside that
                                            ' pole. For a piece of 1200 crossing poles that cover
                                            ' 240 and 300, CrossLen becomes 660.
                                            If ComponentMath.LineArea(LineTemp1, Poleobjs(j), col1) Then
                                                PoleAreaTemp += MathClass.CalcDistance(col1.Item(1), col1.Item(2), col1.Item(3), col1.Item(4))
                                            End If
                                        Next
                                        If j < Poleobjs.Length Then Continue For
                                    End If
                                    ' A piece fully used up by poles adds nothing. The remainder
                                    ' is rounded with CInt, which rounds halves to even: 960.5
                                    ' becomes 960 and 961.5 becomes 962.
                                    If CrossLen - PoleAreaTemp <= 0 Then Continue For
                                    CrossLen = CrossLen - PoleAreaTemp
                                    CrossLen = CInt(CrossLen)
                                    CurWall.GetBegEndPoint(p1, p2)
                                    Dim P3T, P4T As New PointDouble
                                    LineTemp1.GetBegEndPoint(P3T, P4T)
                                    ' End joint: an end of objWall's line coincides with an end of
                                    ' the cut line. A same-type pair or a T current wall gives
                                    ' nothing here, and a T crossing wall is counted without being
                                    ' recorded; every other wall falls through to the general
                                    ' rules.
                                    If ComponentMath.IsSamePoint(p1, WcutObjP1) OrElse ComponentMath.IsSamePoint(p2, WcutObjP1) OrElse ComponentMath.IsSamePoint(p1, WCutObjP2) OrElse ComponentMath.IsSamePoint(p2, WCutObjP2) Then
                                        If m_sameTypewall.IsSameTypeWall(m_doc, curEle, objWall) Then
                                            '同类型墙 且有一端被连接 则取较大的那一个
                                            Continue For
                                        End If
                                        If IsTWall(curEle) Then
                                            '基础 基础梁
                                            Continue For
                                        End If
                                        '连接到同类型墙的 T型墙及其他墙 
                                        If IsTWall(objWall) Then
                                            'T型墙暂时不打断
                                            If CurHeight = plyNum Then
                                                ' A full-height overlap adds length, while a partial
                                                ' one adds length times overlap height to wallVol,
                                                ' for example 240 × 2000 = 480000. A T wall joined
                                                ' at an end is not recorded in colWallAreaObj.
                                                Len = Len + CrossLen
                                            Else
                                                wallVol += CrossLen * CurHeight
                                            End If
                                            Continue For
                                        End If
                                    End If
                                    ' Record of the crossing wall (outline, id, level range). The
                                    ' branch that counts this piece adds the same object to
                                    ' colWallAreaObj.
                                    Dim coverobj As New OverObjClass
                                    coverobj.obj = WallGraphy
                                    coverobj.id = objWall.Id.IntegerValue
                                    coverobj.upHeight = WallUpHeight
                                    coverobj.downHeight = wallDowmHeight
                                    ' Current walls of the eWallComponentName or eEleTypeName
                                    ' class take every remaining piece without further tests.
                                    If oCurWallType = ConvertToDbEnum(Of eWallComponentName)() OrElse oCurWallType = ConvertToDbEnum(Of eEleTypeName)() Then
                                        If CurHeight = plyNum Then
                                            Len = Len + CrossLen
                                        Else
                                            wallVol += CrossLen * CurHeight
                                        End If
                                        colWallAreaObj.Add(coverobj)
                                        ' The crossing wall's outline is appended to Poleobjs.
                                        ' Later pieces in this call, including later pieces of
                                        ' this same wall, are then trimmed by it or dropped when
                                        ' fully inside it, so the order of colCrossWall decides
                                        ' which wall gets a shared stretch.
                                        If Poleobjs Is Nothing Then
                                            ReDim Poleobjs(0)
                                        Else
                                            ReDim Preserve Poleobjs(Poleobjs.Length)
                                        End If
                                        Poleobjs(Poleobjs.Length - 1) = WallGraphy
                                    ElseIf {LayerObjectClass.IsVisible(WallGraphy, WcutObjP1), LayerObjectClass.IsVisible(WallGraphy, WCutObjP2), OverlayClass.IsOnObjPath(WallGraphy, WcutObjP1),
                                    OverlayClass.IsOnObjPath(WallGraphy, WCutObjP2)}.Any(Function(x) x = True) Then
                                        ''墙中心点在A上
                                        If {OverlayClass.IsOnObjPath(WallGraphy, WcutObjP1), OverlayClass.IsOnObjPath(WallGraphy, WCutObjP2)}.Any(Function(x) x = True) Then
                                            ''p1 |p2不能为角点
                                            If OverlayClass.IsOnObjPath(oCheckGraphy, p1) OrElse OverlayClass.IsOnObjPath(oCheckGraphy, p2) Then
                                                ' Reached when a cut end lies on the crossing wall's
                                                ' outline path and an end of its line lies on
                                                ' curEle's outline path. A same-type pair counts
                                                ' only when IsBigger(curEle, objWall, False) is
                                                ' True, and a T current wall gives nothing. A T
                                                ' crossing wall counts; any other wall gives
                                                ' nothing.
                                                If m_sameTypewall.IsSameTypeWall(m_doc, curEle, objWall) Then
                                                    If IsBigger(curEle, objWall, False) = False Then Continue For

                                                    If CurHeight = plyNum Then
                                                        Len = Len + CrossLen
                                                    Else
                                                        wallVol += CrossLen * CurHeight
                                                    End If
                                                    colWallAreaObj.Add(coverobj)
                                                    Continue For
                                                End If
                                                If m_sameTypewall.IsTWall(m_doc, curEle) Then
                                                    '自身T 则不打断
                                                    Continue For
                                                End If
                                                '非S 非自身T型 其他墙都打断
                                                If m_sameTypewall.IsTWall(m_doc, objWall) Then
                                                    If CurHeight = plyNum Then
                                                        Len = Len + CrossLen
                                                    Else
                                                        wallVol += CrossLen * CurHeight
                                                    End If
                                                    colWallAreaObj.Add(coverobj)
                                                    Continue For
                                                End If
                                                Continue For
                                            End If
                                        End If
                                        ' Applies when the piece is not on the outline path and
                                        ' the pair is T–T, Q–Q, Q with T, or of one class. A
                                        ' non-parallel wall counts, needing IsBigger if a line end
                                        ' is inside curEle's outline. A parallel same-type wall
                                        ' counts when thicker, or equally thick with a lower
                                        ' element id. A parallel wall of another type always
                                        ' counts.
                                        If OverlayClass.IsOnObjPath(WallGraphy, LineTemp1) = False Then
                                            If {IsTWall(curEle) AndAlso IsTWall(objWall),
                                            IsQWall(curEle) AndAlso IsQWall(objWall),
                                            IsQWall(curEle) AndAlso IsTWall(objWall), oCurWallType = oWallClsType}.Any(Function(x) x = True) Then
                                                If IsParallelObj(cutObj, CurWall) = False Then
                                                    If {LayerObjectClass.IsVisible(oCheckGraphy, p1), LayerObjectClass.IsVisible(oCheckGraphy, p2)}.Any(Function(x) x = True) Then
                                                        If IsBigger(curEle, objWall, False) = False Then Continue For
                                                    End If

                                                    If CurHeight = plyNum Then
                                                        Len = Len + CrossLen
                                                    Else
                                                        wallVol += CrossLen * CurHeight
                                                    End If
                                                    colWallAreaObj.Add(coverobj)
                                                Else
                                                    If m_sameTypewall.IsSameTypeWall(m_doc, objWall, curEle) Then
                                                        ' Thickness comes from GetWallPlyByType; a thinner
                                                        ' parallel same-type crossing wall gives nothing.
                                                        If GetWallPlyByType(m_doc, objWall) > GetWallPlyByType(m_doc, curEle) Then
                                                            If CurHeight = plyNum Then
                                                                Len = Len + CrossLen
                                                            Else
                                                                wallVol += CrossLen * CurHeight
                                                            End If
                                                            colWallAreaObj.Add(coverobj)
                                                        Else
                                                            If GetWallPlyByType(m_doc, objWall) = GetWallPlyByType(m_doc, curEle) Then
                                                                ' ElementId comparison breaks the tie between
                                                                ' equally thick walls. Of the pair, only the wall
                                                                ' with the lower id is counted while the other is
                                                                ' the current wall.
                                                                If objWall.Id < curEle.Id Then
                                                                    If CurHeight = plyNum Then
                                                                        Len = Len + CrossLen
                                                                    Else
                                                                        wallVol += CrossLen * CurHeight
                                                                    End If
                                                                    colWallAreaObj.Add(coverobj)
                                                                End If
                                                            End If
                                                        End If
                                                    Else
                                                        If CurHeight = plyNum Then
                                                            Len = Len + CrossLen
                                                        Else
                                                            wallVol += CrossLen * CurHeight
                                                        End If
                                                        colWallAreaObj.Add(coverobj)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Else
                                        ''墙中心点不在A上
                                        If {LayerObjectClass.IsVisible(oCheckGraphy, p1), LayerObjectClass.IsVisible(oCheckGraphy, p2)}.Any(Function(x) x = True) Then
                                            ' An end of the crossing wall's line is strictly
                                            ' inside curEle's outline, not on its path. Only walls
                                            ' parallel to the cut line count. A same-type wall
                                            ' counts when thicker, or when equally thick and
                                            ' either taller than plyNum or lower in element id.
                                            ' Another type always counts, and the piece ends here.
                                            If OverlayClass.IsOnObjPath(oCheckGraphy, p1) = False AndAlso OverlayClass.IsOnObjPath(oCheckGraphy, p2) = False Then
                                                If IsParallelObj(cutObj, CurWall) = False Then Continue For
                                                If m_sameTypewall.IsSameTypeWall(m_doc, objWall, curEle) Then
                                                    '目标墙比自身厚
                                                    If GetWallPlyByType(m_doc, objWall) > GetWallPlyByType(m_doc, curEle) Then
                                                        If CurHeight = plyNum Then
                                                            Len = Len + CrossLen
                                                        Else
                                                            wallVol += CrossLen * CurHeight
                                                        End If
                                                        colWallAreaObj.Add(coverobj)
                                                    Else
                                                        ''目标墙与自身墙厚度相同时 则需要判断墙顶标高是否相等
                                                        If GetWallPlyByType(m_doc, objWall) = GetWallPlyByType(m_doc, curEle) Then
                                                            If wallHegit > plyNum Then
                                                                If CurHeight = plyNum Then
                                                                    Len = Len + CrossLen
                                                                Else
                                                                    wallVol += CrossLen * CurHeight
                                                                End If
                                                                colWallAreaObj.Add(coverobj)
                                                                Continue For
                                                            Else
                                                                If objWall.Id < curEle.Id Then
                                                                    If CurHeight = plyNum Then
                                                                        Len = Len + CrossLen
                                                                    Else
                                                                        wallVol += CrossLen * CurHeight
                                                                    End If
                                                                    colWallAreaObj.Add(coverobj)
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    If CurHeight = plyNum Then
                                                        Len = Len + CrossLen
                                                    Else
                                                        wallVol += CrossLen * CurHeight
                                                    End If
                                                    colWallAreaObj.Add(coverobj)

                                                End If
                                                Continue For
                                            End If
                                        End If

                                        ' Remaining pieces: T–T, Q–Q or same-class pairs are
                                        ' counted only when IsBigger(curEle, objWall, False) is
                                        ' True, and any other pair is counted unconditionally.
                                        If {IsTWall(curEle) AndAlso IsTWall(objWall),
                                            IsQWall(curEle) AndAlso IsQWall(objWall),
                                            oCurWallType = oWallClsType}.Any(Function(x) x = True) Then
                                            If IsBigger(curEle, objWall, False) = False Then Continue For

                                            If CurHeight = plyNum Then
                                                Len = Len + CrossLen
                                            Else
                                                wallVol += CrossLen * CurHeight
                                            End If
                                            colWallAreaObj.Add(coverobj)
                                        Else
                                            If CurHeight = plyNum Then
                                                Len = Len + CrossLen
                                            Else
                                                wallVol += CrossLen * CurHeight
                                            End If
                                            colWallAreaObj.Add(coverobj)
                                        End If
                                    End If

                                Next
                            End If
                        Else
                            ' Area path: GetOverGraphy intersects curEle's outline with the
                            ' crossing wall's outline, and the returned regions become volume.
                            ' Everything here goes to wallVol and never to the returned length.
                            Dim CurColl As GraphicsBlock() = Nothing
                            GetOverGraphy(CadObj, oCheckGraphy, WallGraphy, CurColl)
                            If CurColl IsNot Nothing Then
                                Dim PoleAreaTemp As Double = 0
                                ' DirtyVol is reset for each crossing wall, and one decision below
                                ' applies to all of its regions together.
                                DirtyVol = 0
                                For Each overGraphy As GraphicsBlock In CurColl
                                    PoleAreaTemp = 0
                                    Dim i As Integer = 0
                                    If Poleobjs IsNot Nothing Then
                                        ' Each pole's overlap with the region is found with
                                        ' GetOverGraphy and its area is summed. A pole fully
                                        ' containing the region ends the scan early, and that
                                        ' region is skipped.
                                        For i = 0 To Poleobjs.Length - 1
                                            If IsFullContain(Poleobjs(i), overGraphy) = True Then Exit For
                                            Dim CurColl1() As GraphicsBlock = Nothing
                                            GetOverGraphy(CadObj, Poleobjs(i), overGraphy, CurColl1)
                                            If CurColl1 IsNot Nothing Then
                                                For j As Integer = 0 To CurColl1.Length - 1
                                                    PoleAreaTemp += CurColl1(j).CalcArea
                                                Next
                                            End If
                                        Next
                                        If i < Poleobjs.Length Then Continue For
                                    End If
                                    ' A region adds (area minus pole area) times the overlap
                                    ' height. A 240 by 240 region (57600) with 7600 under poles
                                    ' and CurHeight 3000 adds 150,000,000. A region with more pole
                                    ' area than its own area adds nothing.
                                    If PoleAreaTemp <= overGraphy.CalcArea Then
                                        DirtyVol += (overGraphy.CalcArea - PoleAreaTemp) * CurHeight
                                    End If
                                Next
                                ' The joint rules below follow the segment path, with DirtyVol in
                                ' place of a length and CurHeight already applied. Nothing is
                                ' appended to Poleobjs on this path.
                                CurWall.GetBegEndPoint(p1, p2)
                                Dim P3T, P4T As New PointDouble
                                CurGraphy.GetBegEndPoint(P3T, P4T)
                                ' End joint with the cut line: same-type pairs and T current walls
                                ' add nothing, and a T crossing wall adds DirtyVol without being
                                ' recorded.
                                If ComponentMath.IsSamePoint(p1, WcutObjP1) OrElse ComponentMath.IsSamePoint(p2, WcutObjP1) OrElse ComponentMath.IsSamePoint(p1, WCutObjP2) OrElse ComponentMath.IsSamePoint(p2, WCutObjP2) Then
                                    If m_sameTypewall.IsSameTypeWall(m_doc, curEle, objWall) Then
                                        '同类型墙 且有一端被连接 则取较大的那一个
                                        Continue For
                                    End If
                                    If IsTWall(curEle) Then
                                        '基础 基础梁
                                        Continue For
                                    End If
                                    '连接到同类型墙的 T型墙及其他墙 
                                    If IsTWall(objWall) Then
                                        'T型墙暂时不打断
                                        wallVol += DirtyVol
                                        Continue For
                                    End If
                                End If
                                Dim coverobj As New OverObjClass
                                coverobj.obj = WallGraphy
                                coverobj.id = objWall.Id.IntegerValue
                                coverobj.upHeight = WallUpHeight
                                coverobj.downHeight = wallDowmHeight

                                ' Current walls of the eWallComponentName or eEleTypeName class
                                ' take the whole DirtyVol and record the crossing wall.
                                If oCurWallType = ConvertToDbEnum(Of eWallComponentName)() OrElse oCurWallType = ConvertToDbEnum(Of eEleTypeName)() Then
                                    wallVol += DirtyVol

                                    colWallAreaObj.Add(coverobj)

                                ElseIf {LayerObjectClass.IsVisible(WallGraphy, WcutObjP1), LayerObjectClass.IsVisible(WallGraphy, WCutObjP2), OverlayClass.IsOnObjPath(WallGraphy, WcutObjP1),
                                    OverlayClass.IsOnObjPath(WallGraphy, WCutObjP2)}.Any(Function(x) x = True) Then
                                    ''墙中心点在A上
                                    If {OverlayClass.IsOnObjPath(WallGraphy, WcutObjP1), OverlayClass.IsOnObjPath(WallGraphy, WCutObjP2)}.Any(Function(x) x = True) Then
                                        ''p1 |p2不能为角点
                                        If OverlayClass.IsOnObjPath(oCheckGraphy, p1) OrElse OverlayClass.IsOnObjPath(oCheckGraphy, p2) Then
                                            ' A cut end is on the crossing wall's outline path and
                                            ' a line end is on curEle's outline path. A same-type
                                            ' pair needs IsBigger, a T current wall adds nothing,
                                            ' and a T crossing wall adds DirtyVol; other walls add
                                            ' nothing.
                                            If m_sameTypewall.IsSameTypeWall(m_doc, curEle, objWall) Then
                                                If IsBigger(curEle, objWall, False) = False Then Continue For
                                                wallVol += DirtyVol
                                                colWallAreaObj.Add(coverobj)
                                                Continue For
                                            End If
                                            If m_sameTypewall.IsTWall(m_doc, curEle) Then
                                                '自身T 则不打断
                                                Continue For
                                            End If
                                            '非S 非自身T型 其他墙都打断
                                            If m_sameTypewall.IsTWall(m_doc, objWall) Then
                                                wallVol += DirtyVol
                                                colWallAreaObj.Add(coverobj)
                                                Continue For
                                            End If
                                            Continue For
                                        End If
                                    End If
                                    ' Here the path test uses the whole CurGraphy graphic instead
                                    ' of a single piece. A non-parallel wall with a line end
                                    ' inside curEle's outline needs IsBigger. A parallel same-type
                                    ' wall needs greater thickness, or equal thickness with a
                                    ' lower element id.
                                    If OverlayClass.IsOnObjPath(WallGraphy, CurGraphy) = False Then
                                        If {IsTWall(curEle) AndAlso IsTWall(objWall),
                                            IsQWall(curEle) AndAlso IsQWall(objWall),
                                            IsQWall(curEle) AndAlso IsTWall(objWall), oCurWallType = oWallClsType}.Any(Function(x) x = True) Then
                                            If IsParallelObj(cutObj, CurWall) = False Then
                                                If {LayerObjectClass.IsVisible(oCheckGraphy, p1), LayerObjectClass.IsVisible(oCheckGraphy, p2)}.Any(Function(x) x = True) Then
                                                    If IsBigger(curEle, objWall, False) Then
                                                        wallVol += DirtyVol
                                                        colWallAreaObj.Add(coverobj)
                                                    End If
                                                Else
                                                    wallVol += DirtyVol
                                                    colWallAreaObj.Add(coverobj)
                                                End If
                                            Else
                                                If m_sameTypewall.IsSameTypeWall(m_doc, objWall, curEle) Then
                                                    If GetWallPlyByType(m_doc, objWall) > GetWallPlyByType(m_doc, curEle) Then
                                                        wallVol += DirtyVol
                                                        colWallAreaObj.Add(coverobj)
                                                    Else
                                                        If GetWallPlyByType(m_doc, objWall) = GetWallPlyByType(m_doc, curEle) Then
                                                            If objWall.Id < curEle.Id Then
                                                                wallVol += DirtyVol
                                                                colWallAreaObj.Add(coverobj)
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    wallVol += DirtyVol
                                                    colWallAreaObj.Add(coverobj)
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    ''墙中心点不在A上
                                    If {LayerObjectClass.IsVisible(oCheckGraphy, p1), LayerObjectClass.IsVisible(oCheckGraphy, p2)}.Any(Function(x) x = True) Then
                                        ' Inside-but-not-on-path case: as in the segment path,
                                        ' non-parallel walls are skipped. Equally thick same-type
                                        ' walls count when wallHegit exceeds plyNum or their
                                        ' element id is lower.
                                        If OverlayClass.IsOnObjPath(oCheckGraphy, p1) = False AndAlso OverlayClass.IsOnObjPath(oCheckGraphy, p2) = False Then
                                            If IsParallelObj(cutObj, CurWall) = False Then Continue For
                                            If m_sameTypewall.IsSameTypeWall(m_doc, objWall, curEle) Then
                                                '目标墙比自身厚
                                                If GetWallPlyByType(m_doc, objWall) > GetWallPlyByType(m_doc, curEle) Then
                                                    wallVol += DirtyVol
                                                    colWallAreaObj.Add(coverobj)
                                                Else
                                                    ''目标墙与自身墙厚度相同时 则需要判断墙顶标高是否相等
                                                    If GetWallPlyByType(m_doc, objWall) = GetWallPlyByType(m_doc, curEle) Then
                                                        If wallHegit > plyNum Then
                                                            wallVol += DirtyVol
                                                            colWallAreaObj.Add(coverobj)
                                                            Continue For
                                                        Else
                                                            If objWall.Id < curEle.Id Then
                                                                wallVol += DirtyVol
                                                                colWallAreaObj.Add(coverobj)
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                wallVol += DirtyVol
                                                colWallAreaObj.Add(coverobj)

                                            End If
                                            Continue For
                                        End If
                                    End If

                                    ' Last rule: T–T, Q–Q or same-class pairs add DirtyVol only
                                    ' when IsBigger is True, and any other pair always adds it.
                                    If {IsTWall(curEle) AndAlso IsTWall(objWall),
                                            IsQWall(curEle) AndAlso IsQWall(objWall),
                                            oCurWallType = oWallClsType}.Any(Function(x) x = True) Then
                                        If IsBigger(curEle, objWall, False) = False Then Continue For
                                        wallVol += DirtyVol
                                        colWallAreaObj.Add(coverobj)
                                    Else

                                        wallVol += DirtyVol
                                        colWallAreaObj.Add(coverobj)
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If
            End If
        Next
        ' Len only sums CInt-rounded lengths, so this conversion changes nothing unless the total
        ' exceeds the Integer range, where CInt throws an OverflowException.
        Return CInt(Len)
    End Function

End Class
