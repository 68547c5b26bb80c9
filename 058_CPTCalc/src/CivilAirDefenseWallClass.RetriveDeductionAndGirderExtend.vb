' Works out how much of a girder's cross-section or side face other building elements take up,
' reading heights and geometry from a Revit document through shared helper libraries.
' RetriveDeduction classifies one girder crossing by comparing the two girders' heights and
' end/path flags, then adds to caller-owned length and area totals. The two GetGirderOverLine
' functions find the overlap of a girder line with a crossing girder's area, and
' GetExtendGirderLocation lengthens a girder's location line at its ends, using GetGirderExtendLen
' for the distance. GetGirderSideSubModule sorts the components beside a girder by height into
' per-kind area totals and returns a net area. All methods read the class's m_doc or PubModule
' state, and the ByRef totals are only ever added to.
Imports System.Collections.ObjectModel

Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB

Imports CommonLib
Imports ElevationLib
Imports Func.TaskControl
Imports Func.Remindor
Imports GraphicsMathLib
Imports CadLib
Imports ReportCommonLib.ExcelTableControl


Imports Autodesk.Revit.UI.Selection
Imports ReportCommonLib
Imports System.Windows.Controls
Imports System.Runtime.ExceptionServices
Imports System.Windows
Imports GraphicsMathLib.OverlayClass

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy
#Region "墙体外面梁占用面积"
    ''' <summary>
    ''' 获取外面梁截面同面积
    ''' </summary>
    ''' <param name="gcd"></param>
    ''' <returns></returns>
    Private Function RetriveDeduction(ByVal gcd As GirderCrossData, ByRef crossArea As Double, ByRef crossLen As Double, _
                                      ByRef bottomArea As Double, ByRef additionalBottomArea As Double, ByRef isExtend As Boolean) As Boolean
        ' Returns True only when a branch below added something. Any combination that reaches no
        ' assignment (for example a corner with calcBottom False) leaves every ByRef total
        ' unchanged and returns False.
        Dim isSuccess As Boolean = False
        ' All outputs are accumulated with += and never reset here, so the caller must zero them
        ' before the first call. isExtend is only ever set to False, so the caller has to start it
        ' as True for it to mean anything.
        If gcd.curHeight = gcd.crossGirderHeight Then
            If gcd.crossHeight >= gcd.curHeight Then
                ' With equal girder heights, a corner adds to bottomArea. In the unequal-height
                ' branches further down, the same corner formula adds to crossArea instead.
                If gcd.isCorner Then
                    If gcd.calcBottom AndAlso gcd.isBiggerAng Then
                        ' Half the current width times the crossing line length, less boardArea.
                        ' Example: CalcLen 300, curWidth 200, boardArea 10000 gives 300*100-10000
                        ' = 20000.
                        bottomArea += gcd.lineObj.CalcLen * (gcd.curWidth / 2) - gcd.boardArea
                        isSuccess = True
                    End If
                Else
                    ' Here neither girder ends at or runs on the other's path. Only the crossing
                    ' length is recorded, not an area.
                    If Not gcd.isEnd AndAlso Not gcd.isOnPath AndAlso Not gcd.curIsEnd AndAlso Not gcd.curIsOnPath Then
                        crossLen += gcd.lineObj.CalcLen
                        isExtend = False
                        ' Extra bottom area is summed from every overlap block, and only when
                        ' calcBottom holds and isBiggerAng does not.
                        If gcd.calcBottom AndAlso Not gcd.isBiggerAng AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each areaObj As CadLib.GraphicsBlock In gcd.girderOverAreaGraphys
                                additionalBottomArea += areaObj.CalcArea
                            Next
                        End If
                        isSuccess = True
                    Else
                        ' Checks the current girder's own end/path flags first. The crossing
                        ' girder's flags are only consulted when the current girder lies on the
                        ' path.
                        If gcd.curIsEnd AndAlso Not gcd.curIsOnPath Then
                            crossLen += gcd.lineObj.CalcLen
                            isExtend = False
                            isSuccess = True
                        ElseIf gcd.curIsOnPath Then
                            ' On the path, a crossing girder with the bigger angle contributes
                            ' length. Otherwise it, like an end crossing, contributes
                            ' CalcLen*crossHeight area, e.g. 300*500 = 150000.
                            If gcd.isLineCross Then
                                If gcd.isOnPath Then
                                    If gcd.isBiggerAng Then
                                        crossLen += gcd.lineObj.CalcLen
                                        isExtend = False
                                        isSuccess = True
                                    Else
                                        crossArea += gcd.lineObj.CalcLen * gcd.crossHeight
                                        isSuccess = True
                                    End If
                                ElseIf gcd.isEnd Then
                                    crossArea += gcd.lineObj.CalcLen * gcd.crossHeight
                                    isSuccess = True
                                Else
                                    crossLen += gcd.lineObj.CalcLen
                                    isExtend = False
                                    isSuccess = True
                                End If
                            End If
                        Else
                            ' Neither girder is an end nor on the path of the other, yet the lines
                            ' do not cross, so the full side area is deducted once.
                            If Not gcd.isLineCross Then
                                crossArea += gcd.lineObj.CalcLen * gcd.crossHeight
                                isSuccess = True
                            Else
                                If gcd.isOnPath OrElse gcd.isEnd Then
                                    crossArea += gcd.lineObj.CalcLen * gcd.crossHeight
                                    isSuccess = True
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' The crossing girder is lower than the current one. An end crossing deducts one
                ' face (CalcLen*crossHeight); a through crossing deducts both faces, e.g.
                ' 300*500*2 = 300000, and clears isExtend.
                If gcd.curDownHeight <= gcd.crossGirderDownHeight Then
                    If gcd.isEnd Then
                        crossArea += gcd.lineObj.CalcLen * gcd.crossHeight
                        isSuccess = True
                    Else
                        crossArea += gcd.lineObj.CalcLen * gcd.crossHeight * 2
                        isExtend = False
                        isSuccess = True
                    End If
                Else
                    ' When the current girder reaches lower than the crossing girder's bottom, the
                    ' overlap blocks' areas are also added into crossArea rather than into
                    ' additionalBottomArea.
                    If gcd.isEnd Then
                        crossArea += gcd.lineObj.CalcLen * gcd.crossHeight
                        If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each areaObj As CadLib.GraphicsBlock In gcd.girderOverAreaGraphys
                                crossArea += areaObj.CalcArea
                            Next
                        End If
                        isSuccess = True
                    Else
                        crossArea += gcd.lineObj.CalcLen * gcd.crossHeight * 2
                        isExtend = False
                        If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                            For Each areaObj As CadLib.GraphicsBlock In gcd.girderOverAreaGraphys
                                crossArea += areaObj.CalcArea
                            Next
                        End If
                        isSuccess = True
                    End If
                End If
            End If
        Else
            ' The current girder is shallower than the crossing girder. The inner tests repeat the
            ' equal-height logic, but corners add to crossArea.
            If gcd.curHeight < gcd.crossGirderHeight Then
                If gcd.crossHeight >= gcd.curHeight Then
                    ' A corner with calcBottom False matches no assignment, so the call returns
                    ' False.
                    If gcd.isCorner Then
                        If gcd.calcBottom Then
                            crossArea += (gcd.lineObj.CalcLen * (gcd.curWidth / 2) - gcd.boardArea)
                            isSuccess = True
                        End If
                    ElseIf gcd.isEnd Then
                        If gcd.isLineCross Then
                            crossLen += gcd.lineObj.CalcLen
                            isExtend = False
                            isSuccess = True
                        Else
                            crossArea += gcd.lineObj.CalcLen * gcd.crossHeight
                            isSuccess = True
                        End If
                    Else
                        ' A non-corner, non-end crossing only records length, whatever isLineCross
                        ' is.
                        crossLen += gcd.lineObj.CalcLen
                        isExtend = False
                        isSuccess = True
                    End If
                Else
                    ' This shallower-but-crossHeight-too-small case uses the same face and
                    ' overlap-block rules as the equal-height case at the matching branch above.
                    If gcd.curDownHeight <= gcd.crossGirderDownHeight Then
                        If gcd.isEnd Then
                            crossArea += gcd.lineObj.CalcLen * gcd.crossHeight
                            isSuccess = True
                        Else
                            crossArea += gcd.lineObj.CalcLen * gcd.crossHeight * 2
                            isExtend = False
                            isSuccess = True
                        End If
                    Else
                        If gcd.isEnd Then
                            crossArea += gcd.lineObj.CalcLen * gcd.crossHeight
                            If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                                For Each areaObj As CadLib.GraphicsBlock In gcd.girderOverAreaGraphys
                                    crossArea += areaObj.CalcArea
                                Next
                            End If
                            isSuccess = True
                        Else
                            crossArea += gcd.lineObj.CalcLen * gcd.crossHeight * 2
                            isExtend = False
                            If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                                For Each areaObj As CadLib.GraphicsBlock In gcd.girderOverAreaGraphys
                                    crossArea += areaObj.CalcArea
                                Next
                            End If
                            isSuccess = True
                        End If
                    End If
                End If
            Else
                ' The current girder is deeper than the crossing girder. Every area here subtracts
                ' boardArea once per face deducted.
                If gcd.curHeight > gcd.crossGirderHeight Then
                    ' Corners deduct a single face with boardArea removed. Non-end crossings
                    ' double the whole bracket, e.g. (300*500-10000)*2 = 280000.
                    If gcd.curDownHeight <= gcd.crossGirderDownHeight Then
                        If gcd.isCorner Then
                            crossArea += gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea
                            isSuccess = True
                        Else
                            If gcd.isEnd Then
                                crossArea += gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea
                                isSuccess = True
                            Else
                                crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea) * 2
                                isExtend = False
                                isSuccess = True
                            End If
                        End If
                    Else
                        ' Same as the branch above, plus the overlap blocks' areas when calcBottom
                        ' holds.
                        If gcd.isCorner Then
                            crossArea += gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea
                            isSuccess = True
                        Else
                            If gcd.isEnd Then
                                crossArea += gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea
                                If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                                    For Each areaObj As CadLib.GraphicsBlock In gcd.girderOverAreaGraphys
                                        crossArea += areaObj.CalcArea
                                    Next
                                End If
                                isSuccess = True
                            Else
                                crossArea += (gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea) * 2
                                isExtend = False
                                If gcd.calcBottom AndAlso gcd.girderOverAreaGraphys IsNot Nothing Then
                                    For Each areaObj As CadLib.GraphicsBlock In gcd.girderOverAreaGraphys
                                        crossArea += areaObj.CalcArea
                                    Next
                                End If
                                isSuccess = True
                            End If
                        End If
                    End If
                Else
                    ' Reached only when neither < nor > holds between curHeight and
                    ' crossGirderHeight, even though the outer test found them not equal.
                    If gcd.isCorner Then
                        If gcd.calcBottom Then
                            crossArea += (gcd.lineObj.CalcLen * (gcd.curWidth / 2) - gcd.boardArea)
                            isSuccess = True
                        End If
                    Else
                        If gcd.isEnd Then
                            If gcd.calcBottom Then
                                ' With calcBottom, an end crossing adds half the current width to
                                ' the crossing height before multiplying. Example: CalcLen 300,
                                ' crossHeight 500, curWidth 200, boardArea 10000 gives
                                ' 300*600-10000 = 170000.
                                crossArea += gcd.lineObj.CalcLen * (gcd.crossHeight + gcd.curWidth / 2) - gcd.boardArea
                                isSuccess = True
                            Else
                                crossArea += gcd.lineObj.CalcLen * gcd.crossHeight - gcd.boardArea
                                isSuccess = True
                            End If
                        Else
                            crossLen += gcd.lineObj.CalcLen
                            isExtend = False
                            isSuccess = True
                        End If
                    End If
                End If
            End If
        End If
        ' The ByRef totals hold the accumulated values whether or not this returns True.
        Return isSuccess
    End Function
    ''' <summary>
    ''' 获取梁与墙拆分部分绘制墙画图柱（无柱子部分画方柱）
    ''' </summary>
    ''' <param name="colGirderSideObj"></param>
    ''' <param name="curGirderLocation"></param>
    ''' <param name="curGirderAreaObj"></param>
    ''' <param name="crossGirderAreaObj"></param>
    ''' <param name="crossBpt"></param>
    ''' <param name="crossEpt"></param>
    ''' <returns></returns>
    Private Function GetGirderOverLineObjWithoutPole(ByVal colGirderSideObj As CadLib.GraphicsBlock(), ByVal curGirderLocation As CadLib.GraphicsBlock, _
                                                     ByVal curGirderAreaObj As CadLib.GraphicsBlock, ByVal crossGirderAreaObj As CadLib.GraphicsBlock, _
                                                     ByVal crossBpt As CadLib.PointDouble, ByVal crossEpt As CadLib.PointDouble)
        ' Stays Nothing unless GetOverObj1Graphy fills it. The first side line whose overlap with
        ' the crossing girder area comes back non-Nothing wins.
        Dim overGirderLocation() As CadLib.GraphicsBlock = Nothing
        If colGirderSideObj IsNot Nothing AndAlso colGirderSideObj.Length <> 0 Then
            For Each girderSideLineObj As CadLib.GraphicsBlock In colGirderSideObj
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderSideLineObj, crossGirderAreaObj, overGirderLocation)
                If overGirderLocation IsNot Nothing Then
                    Exit For
                End If
            Next
        End If
        ' Falls back to the girder's own location line when no side line (or no array) gave an
        ' overlap. It may still return Nothing.
        If overGirderLocation Is Nothing Then
            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, curGirderLocation, crossGirderAreaObj, overGirderLocation)
        End If
        Return overGirderLocation
    End Function
    ''' <summary>
    ''' 获取梁与墙拆分部分绘制墙画图柱（有柱子部分画柱）
    ''' </summary>
    ''' <param name="colGirderSideObj"></param>
    ''' <param name="notCrossLineObj"></param>
    ''' <param name="crossGirderAreaObj"></param>
    ''' <param name="curGirderAreaObj"></param>
    ''' <param name="crossBpt"></param>
    ''' <param name="crossEpt"></param>
    Private Function GetGirderOverLineObjWithPole(ByVal colGirderSideObj As CadLib.GraphicsBlock(), ByVal notCrossLineObj As CadLib.GraphicsBlock, _
                                                  ByVal crossGirderAreaObj As CadLib.GraphicsBlock, ByVal curGirderAreaObj As CadLib.GraphicsBlock, _
                                                  ByVal crossBpt As CadLib.PointDouble, ByVal crossEpt As CadLib.PointDouble)
        ' Same result shape as the variant without pole: the first overlap found against
        ' crossGirderAreaObj, else the overlap of notCrossLineObj.
        Dim overGirderLocation() As CadLib.GraphicsBlock = Nothing
        Dim isBptInner As Boolean = False
        Dim isEptInner As Boolean = False
        ' isBptInner is set when either crossing point lies on the current girder area's path.
        ' isEptInner is set when either point passes IsVisible against that area. The loop below
        ' only needs one of the two.
        If GraphicsMathLib.OverlayClass.IsOnObjPath(curGirderAreaObj, crossBpt) OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(curGirderAreaObj, crossEpt) Then
            isBptInner = True
        End If
        If GraphicsMathLib.LayerObjectClass.IsVisible(curGirderAreaObj, crossBpt) OrElse GraphicsMathLib.LayerObjectClass.IsVisible(curGirderAreaObj, crossEpt) Then
            isEptInner = True
        End If
        ' With no side lines this goes straight to the fallback to notCrossLineObj below.
        If (isBptInner OrElse isEptInner) AndAlso colGirderSideObj IsNot Nothing AndAlso colGirderSideObj.Length <> 0 Then
            Dim notCrossLineBpt As New CadLib.PointDouble
            Dim notCrossLineEpt As New CadLib.PointDouble
            notCrossLineObj.GetBegEndPoint(notCrossLineBpt, notCrossLineEpt)
            For Each girderLineObj As CadLib.GraphicsBlock In colGirderSideObj
                ' Only side lines at a positive distance from notCrossLineObj are tried. A zero
                ' distance skips the line without trying it.
                Dim dist As Double = GetTowObjDist(notCrossLineObj, girderLineObj)
                Dim movedGirderLineObj As CadLib.GraphicsBlock
                Dim crossGirderLineObj As CadLib.GraphicsBlock
                If dist > 0 Then
                    Dim bpt1 As New CadLib.PointDouble
                    Dim ept1 As New CadLib.PointDouble
                    girderLineObj.GetBegEndPoint(bpt1, ept1)

                    ' Moves notCrossLineObj by dist using the side line's begin point, then keeps
                    ' the part it shares with that side line. A Nothing at either step skips to
                    ' the next side line.
                    movedGirderLineObj = GraphicsMathLib.LayerObjectClass.GetMoveObj(notCrossLineObj, dist, bpt1)
                    If movedGirderLineObj Is Nothing Then
                        Continue For
                    End If

                    crossGirderLineObj = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(movedGirderLineObj, girderLineObj)
                    If crossGirderLineObj Is Nothing Then
                        Continue For
                    End If

                    ' The first shared part that overlaps the crossing girder area ends the
                    ' search.
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossGirderLineObj, crossGirderAreaObj, overGirderLocation)
                    If overGirderLocation IsNot Nothing Then
                        Exit For
                    End If
                End If
            Next
        End If
        If overGirderLocation Is Nothing Then
            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, notCrossLineObj, crossGirderAreaObj, overGirderLocation)
        End If
        Return overGirderLocation
    End Function
    ''' <summary>
    ''' 根据梁基线和墙基线延伸梁定位线（建筑过梁等与建筑墙体相连，两梁截面高度不同时，需要延长过梁定位线使得过梁截面完全绘制出来）
    ''' </summary>
    ''' <param name="curLocation"></param>
    ''' <param name="curGirder"></param>
    ''' <param name="poleObjs">穿梁基线</param>
    ''' <param name="girderinfo"></param>
    ''' <returns></returns>
    Private Function GetExtendGirderLocation(ByVal curLocation As CadLib.GraphicsBlock,
                                             ByVal curGirder As Autodesk.Revit.DB.Element, ByVal poleObjs As CadLib.GraphicsBlock(),
                                             ByVal girderinfo As GirderCalcInfo) As CadLib.GraphicsBlock

        ' Without crossing-girder info, or at any failed check below, the location comes back
        ' unchanged as the same object.
        If girderinfo Is Nothing Then
            Return curLocation
        End If
        Dim girderUpHeight As Double = 0
        Dim girderDownHeight As Double = 0
        ' The result flags of these height lookups are not checked, so a failed lookup leaves the
        ' heights at 0.
        Dim res As Boolean = ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, curGirder, girderUpHeight, girderDownHeight)
        Dim girderHeight As Double = 0
        Dim girderWidth As Double = 0
        res = ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, curGirder, girderHeight, girderWidth)

        Dim girderSpt As New CadLib.PointDouble
        Dim girderEpt As New CadLib.PointDouble
        curLocation.GetBegEndPoint(girderSpt, girderEpt)
        ' The current girder's footprint is needed to test overlap with the other girder and to
        ' choose the extension reference line.
        Dim curGirderAreaObj As CadLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(curGirder)
        If curGirderAreaObj Is Nothing Then
            Return curLocation
        End If

        Dim beganExtendLen As Double = 0
        Dim isBeganExtend As Boolean = True
        Dim endExtendLen As Double = 0
        Dim isEndExtend As Boolean = True

        Dim upHeight As Double = girderinfo.upHeight
        Dim downHeight As Double = girderinfo.downHeight
        ' Heights are narrowed to Integer (VB rounds to nearest, ties to even, e.g. 2999.5 to
        ' 3000) before the vertical overlap test. No extension happens unless the two girders'
        ' height ranges cross.
        Dim curupHeight As Integer = girderUpHeight
        Dim curdownHeight As Integer = girderDownHeight
        Dim otherUpHeight As Integer = upHeight
        Dim otherDownHeight As Integer = downHeight
        Dim crossVal As Integer = 0
        If Not BaseGraphy.IsCross(curdownHeight, curupHeight, otherUpHeight, otherDownHeight, crossVal) Then
            Return curLocation
        End If

        ' A plan overlap between the two girder areas is also required. girderLineObj's end points
        ' (bpt, ept) are used below to spot shared end points.
        Dim girderAreaObj As CadLib.GraphicsBlock = girderinfo.areaObj
        Dim girderLineObj As CadLib.GraphicsBlock = girderinfo.lineObj
        If girderAreaObj Is Nothing Then
            Return curLocation
        End If
        If Not GraphicsMathLib.OverlayClass.IsOverGraphy(curGirderAreaObj, girderAreaObj) Then
            Return curLocation
        End If
        Dim width As Double = girderinfo.width
        Dim height As Double = girderinfo.height
        Dim bpt As New CadLib.PointDouble
        Dim ept As New CadLib.PointDouble
        girderLineObj.GetBegEndPoint(bpt, ept)
        ' Extension lengths are only worked out when the current location line overlaps the other
        ' girder's area.
        If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(curLocation, girderAreaObj) Then
            ' A start point counts when it passes IsVisible against the other girder's area
            ' without lying on its outline, or when it coincides with an end of the other girder's
            ' line.
            If GraphicsMathLib.LayerObjectClass.IsVisible(girderAreaObj, girderSpt) _
                    AndAlso Not GraphicsMathLib.OverlayClass.IsOnObjPath(girderAreaObj, girderSpt) Then
                If isBeganExtend Then
                    ' When the other girder is at least as tall as this one, no extension is made
                    ' at this end. Otherwise the length comes from GetGirderExtendLen, which
                    ' replaces the width assigned just before.
                    If height >= girderHeight Then
                        isBeganExtend = False
                    Else
                        If beganExtendLen < width Then
                            beganExtendLen = width
                            beganExtendLen = GetGirderExtendLen(curGirderAreaObj, girderSpt, girderinfo)
                        End If
                    End If
                End If

            ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(girderSpt, bpt) _
                      OrElse GraphicsMathLib.ComponentMath.IsSamePoint(girderSpt, ept) Then
                If isBeganExtend Then
                    If height >= girderHeight Then
                        isBeganExtend = False
                    Else
                        If beganExtendLen < width Then
                            beganExtendLen = width
                            beganExtendLen = GetGirderExtendLen(curGirderAreaObj, girderSpt, girderinfo)
                        End If
                    End If
                End If
            End If
            ' The end point gets the same tests as the start point, setting endExtendLen and
            ' isEndExtend.
            If GraphicsMathLib.LayerObjectClass.IsVisible(girderAreaObj, girderEpt) _
                    AndAlso Not GraphicsMathLib.OverlayClass.IsOnObjPath(girderAreaObj, girderEpt) Then
                If isEndExtend Then
                    If height >= girderHeight Then
                        isEndExtend = False
                    Else
                        If endExtendLen < width Then
                            endExtendLen = width
                            endExtendLen = GetGirderExtendLen(curGirderAreaObj, girderEpt, girderinfo)
                        End If
                    End If
                End If
            ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(girderEpt, bpt) _
                      OrElse GraphicsMathLib.ComponentMath.IsSamePoint(girderEpt, ept) Then
                If isEndExtend Then
                    If height >= girderHeight Then
                        isEndExtend = False
                    Else
                        If endExtendLen < width Then
                            endExtendLen = width
                            endExtendLen = GetGirderExtendLen(curGirderAreaObj, girderEpt, girderinfo)
                        End If
                    End If
                End If
            End If
        End If
        ' Any end that touches or lies on a pole line is never extended, even if a length was
        ' computed above.
        If poleObjs IsNot Nothing Then
            For Each poleLineObj As CadLib.GraphicsBlock In poleObjs
                If GraphicsMathLib.LayerObjectClass.IsVisible(poleLineObj, girderSpt) _
                    OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(poleLineObj, girderSpt) Then
                    isBeganExtend = False
                End If
                If GraphicsMathLib.LayerObjectClass.IsVisible(poleLineObj, girderEpt) _
                   OrElse GraphicsMathLib.OverlayClass.IsOnObjPath(poleLineObj, girderEpt) Then
                    isEndExtend = False
                End If
            Next
        End If
        ' Without extension the points stay as the original end points, so a 0 length also leaves
        ' the line as it was.
        Dim right As CadLib.PointDouble = girderSpt
        Dim left As CadLib.PointDouble = girderEpt
        ' Each end moves by half its extension length, e.g. an extension length of 400 moves the
        ' start point 200 along the start-to-end angle.
        If isBeganExtend Then
            Dim angle As Double = GraphicsMathLib.ComponentMath.GetLineAngle(girderSpt, girderEpt)
            right = GraphicsMathLib.ComponentMath.GetExtendPt(girderSpt, angle, beganExtendLen / 2)
        End If
        If isEndExtend Then
            Dim angle As Double = GraphicsMathLib.ComponentMath.GetLineAngle(girderEpt, girderSpt)
            left = GraphicsMathLib.ComponentMath.GetExtendPt(girderEpt, angle, endExtendLen / 2)
        End If
        ' Polylines are rebuilt from the two possibly moved points as a straight graphy.
        If TypeOf curLocation Is CadLib.PolyLineBlock Then
            Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(right, left)
        ElseIf TypeOf curLocation Is CadLib.ArcBlock Then
            ' Arcs are rebuilt from the centre and radius of their bounding rectangle, with start
            ' and end angles swapped and each taken as 360 minus the old value. For example,
            ' StartAng 30 and EndAng 120 give 240 and 330. The moved end points are not used here.
            Dim horArcR As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(DirectCast(curLocation, CadLib.ArcBlock).DblMbr)
            Dim horArcCenter1 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(DirectCast(curLocation, CadLib.ArcBlock).DblMbr)
            Dim sAng As Double = 360 - DirectCast(curLocation, CadLib.ArcBlock).EndAng
            Dim eAng As Double = 360 - DirectCast(curLocation, CadLib.ArcBlock).StartAng
            Return GraphicsMathLib.LayerObjectClass.ConstructGraphy1(horArcCenter1, horArcR, sAng, eAng)
        End If
        ' Any other location type is returned unchanged.
        Return curLocation
    End Function
    ''' <summary>
    ''' Returns 0 when the crossing girder has no dtLine entries, or when every entry overlaps the
    ''' current girder's area.
    ''' </summary>
    Private Function GetGirderExtendLen(ByVal curGirderAreaGraphy As CadLib.GraphicsBlock, ByVal endPt As CadLib.PointDouble,
                                        ByVal girderinfo As GirderCalcInfo) As Double
        Dim dtLine() As CadLib.GraphicsBlock = girderinfo.dtLine
        If dtLine Is Nothing OrElse dtLine.Length = 0 Then
            Return 0
        End If
        Dim selLine As CadLib.GraphicsBlock = Nothing
        ' Takes the first dtLine entry that does not overlap the current girder area; later
        ' entries are ignored.
        For Each lineObj As CadLib.GraphicsBlock In dtLine
            If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(lineObj, curGirderAreaGraphy) Then
                Continue For
            End If
            selLine = lineObj
            Exit For
        Next
        If selLine Is Nothing Then
            Return 0
        End If
        Dim lineSpt As New CadLib.PointDouble
        Dim lineEpt As New CadLib.PointDouble
        selLine.GetBegEndPoint(lineSpt, lineEpt)

        ' The result is the GetPtToLine value between endPt and the selected line's two end
        ' points. The caller halves it to move the girder end.
        Return GraphicsMathLib.ComponentMath.GetPtToLine(lineSpt, lineEpt, endPt)
    End Function
    ''' <summary>
    ''' 计算梁侧面水平投影面积
    ''' </summary>
    ''' <param name="girderinfo"></param>
    ''' <param name="xs"></param>
    ''' <param name="girderSideLineObj"></param>
    ''' <param name="colCrossFloor"></param>
    ''' <param name="colParallelGirderParam"></param>
    ''' <param name="poleWallGirderParam"></param>
    ''' <param name="colTYTGParam"></param>
    ''' <param name="colYXParam"></param>
    ''' <param name="colCrossYP"></param>
    ''' <param name="girderArea"></param>
    ''' <param name="tytgArea"></param>
    ''' <param name="yxArea"></param>
    ''' <param name="ypArea"></param>
    ''' <returns></returns>
    Private Function GetGirderSideSubModule(ByVal girderinfo As GirderCalcInfo, ByVal girderSideLineObj As CadLib.GraphicsBlock,
                                            ByVal xs As Double, ByVal colCrossFloor As Microsoft.VisualBasic.Collection,
                                            ByVal colCrossStairs As Microsoft.VisualBasic.Collection,
                                            ByVal colParallelGirderParam As Microsoft.VisualBasic.Collection,
                                            ByVal poleWallGirderParam As Microsoft.VisualBasic.Collection,
                                            ByVal colTYTGParam As Microsoft.VisualBasic.Collection, ByVal colYXParam As Microsoft.VisualBasic.Collection,
                                            ByVal colLJYParam As Microsoft.VisualBasic.Collection, ByVal colCrossYP As Microsoft.VisualBasic.Collection, ByVal isLL As Boolean,
                                       ByRef girderArea As Double, ByRef stairsArea As Double, ByRef tytgArea As Double, ByRef yxArea As Double, ByRef ljyArea As Double, ByRef ypArea As Double, ByRef col3DCheckId As Collection) As Double
        ' Only the priority 4 level objects add to the returned total, and Floor objects outside
        ' the level subtract from it. All other matches go into the ByRef totals, which are only
        ' added to.
        Dim areaSum As Double = 0
        Dim girderDownHeight As Double = girderinfo.downHeight
        Dim girderUpHeight As Double = girderinfo.upHeight

        Dim colOutLevelLineObj As Collection = Nothing
        ' Fills colOutLevelLineObj as a second output. The out-of-level pass at the end depends on
        ' it.
        Dim colLevelObj As Collection = GetLevelLineGraphy(girderinfo, False, xs, girderSideLineObj,
                                                           colParallelGirderParam, poleWallGirderParam,
                                                           colCrossFloor, colCrossStairs,
                                                           colTYTGParam, colYXParam, colLJYParam, colCrossYP, colOutLevelLineObj, isLL)
        ' Each group from the elevation ordering is itself a Collection of area objects,
        ' deduplicated against the side line before being summed.
        Dim oneLevelOverObjs As Collection = OrderAreaGraphysByElevation1(colLevelObj)
        If oneLevelOverObjs IsNot Nothing Then
            For Each colAreaObj As Collection In oneLevelOverObjs
                If colAreaObj.Count = 0 Then
                    Continue For
                End If
                Dim colResObj As Collection = Nothing
                ' VB Collections are 1-based, so the loop runs i from 1 to Count. Every path
                ' through the body must increment i, or the While never ends.
                GetOrderObjParamWithoutRepeat(girderSideLineObj, colAreaObj, colResObj)
                If colResObj Is Nothing OrElse colResObj.Count <= 0 Then
                    Continue For
                End If
                Dim nCount As Integer = colResObj.Count
                Dim i As Integer = 1
                Dim overAreaGraphy As CptLib.OverObjClass
                Dim crossVal As Integer
                While i <= nCount
                    overAreaGraphy = colResObj.Item(i)
                    ' Entries with id 0 are skipped, as they have no document element to look up.
                    If overAreaGraphy.id = 0 Then
                        i += 1
                        Continue While
                    End If
                    crossVal = 0
                    ' crossVal is reset to 0 before each test and receives the vertical overlap of
                    ' the girder and the object. That overlap times the object's CalcLen gives the
                    ' area, e.g. length 2000 and overlap 300 gives 600000.
                    If BaseGraphy.IsCross(girderDownHeight, girderUpHeight, overAreaGraphy.upHeight, overAreaGraphy.downHeight, crossVal) Then
                        ' Stairs landings are detected from the element type before any priority
                        ' check and always go to stairsArea.
                        If TypeOf m_doc.GetElement(New ElementId(overAreaGraphy.id)) Is Autodesk.Revit.DB.Architecture.StairsLanding Then
                            stairsArea += overAreaGraphy.obj.CalcLen * crossVal
                            If Not col3DCheckId.Contains(overAreaGraphy.id.ToString) Then
                                col3DCheckId.Add(overAreaGraphy.id,
                                         overAreaGraphy.id.ToString)
                            End If
                        Else
                            ' Priority 6 adds to tytgArea, 8 to yxArea, 9 to ljyArea and 7 to
                            ' ypArea. Any other priority value adds no area but is still recorded
                            ' in col3DCheckId.
                            If overAreaGraphy.priority = 6 Then
                                tytgArea += overAreaGraphy.obj.CalcLen * crossVal
                            ElseIf overAreaGraphy.priority = 8 Then
                                yxArea += overAreaGraphy.obj.CalcLen * crossVal
                            ElseIf overAreaGraphy.priority = 3 Then
                                ' A priority 3 object counts only if its id string is a key in
                                ' colParallelGirderParam. Otherwise it is skipped and not recorded
                                ' in col3DCheckId.
                                If colParallelGirderParam Is Nothing OrElse Not colParallelGirderParam.Contains(CStr(overAreaGraphy.id)) Then
                                    i += 1
                                    Continue While
                                End If
                                girderArea += overAreaGraphy.obj.CalcLen * crossVal
                            ElseIf overAreaGraphy.priority = 4 Then
                                ' When the object's height range exceeds 1000, the overlap is
                                ' replaced by the value GetBoardPlyByType returns for its element
                                ' before multiplying.
                                If Math.Abs(overAreaGraphy.upHeight - overAreaGraphy.downHeight) > 1000 Then
                                    crossVal = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overAreaGraphy.id)))
                                End If
                                areaSum += overAreaGraphy.obj.CalcLen * crossVal
                            ElseIf overAreaGraphy.priority = 9 Then
                                ljyArea += overAreaGraphy.obj.CalcLen * crossVal
                            ElseIf overAreaGraphy.priority = 7 Then
                                ypArea += overAreaGraphy.obj.CalcLen * crossVal
                            End If
                            ' col3DCheckId must not be Nothing. Each id is added once, keyed by
                            ' its string form, so repeated matches don't raise a duplicate-key
                            ' error.
                            If Not col3DCheckId.Contains(overAreaGraphy.id.ToString) Then
                                col3DCheckId.Add(overAreaGraphy.id,
                                         overAreaGraphy.id.ToString)
                            End If
                        End If

                    End If
                    i += 1
                End While
            Next
        End If
        ' The second pass covers the out-of-level lines returned by GetLevelLineGraphy and only
        ' takes elements whose class name is "Floor".
        Dim outLevelGrouptObj As Collection = OrderLineGraphysByElevation(colOutLevelLineObj)
        If outLevelGrouptObj IsNot Nothing Then
            For Each colAreaObj As Collection In outLevelGrouptObj
                If colAreaObj.Count = 0 Then
                    Continue For
                End If
                Dim colResObj As Collection = Nothing
                GetOrderObjParamWithoutRepeat(girderSideLineObj, colAreaObj, colResObj)
                If colResObj Is Nothing OrElse colResObj.Count <= 0 Then
                    Continue For
                End If
                Dim nCount As Integer = colResObj.Count
                Dim i As Integer = 1
                Dim overAreaGraphy As CptLib.OverObjClass
                Dim crossVal As Integer
                While i <= nCount
                    overAreaGraphy = colResObj.Item(i)
                    If overAreaGraphy.id = 0 Then
                        i += 1
                        Continue While
                    End If
                    If Not ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overAreaGraphy.id)), m_doc) = "Floor" Then
                        i += 1
                        Continue While
                    End If
                    crossVal = 0
                    If BaseGraphy.IsCross(girderDownHeight, girderUpHeight, overAreaGraphy.upHeight, overAreaGraphy.downHeight, crossVal) Then
                        ' Uses the same height-range rule over 1000 as priority 4 above, so both
                        ' passes measure a floor the same way.
                        If Math.Abs(overAreaGraphy.upHeight - overAreaGraphy.downHeight) > 1000 Then
                            crossVal = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(overAreaGraphy.id)))
                        End If
                        ' Subtracts from areaSum, so the returned value can become negative when
                        ' these floor overlaps exceed the priority 4 total.
                        areaSum -= overAreaGraphy.obj.CalcLen * crossVal
                    End If
                    i += 1
                End While
            Next
        End If
        ' The net level-object area is returned. The per-kind totals and col3DCheckId are passed
        ' back through the ByRef parameters.
        Return areaSum
    End Function
#End Region
End Class
