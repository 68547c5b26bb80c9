' Works out how the girders that cross one girder cut into its length, side area and bottom area,
' and records a footprint for each crossing girder so later overlap checks can use it. Each Revit
' element in the cross collection is filtered by its height range against this girder and turned
' into a plan line and an area. The code then tests where that element's ends sit inside this
' girder's area, and where this girder's ends sit inside the element's area. The heights and flags
' go into a GirderCrossData, which RetriveDeduction receives once per deduction line together with
' the ByRef totals. When poles are given, the girder line is first cut into the parts that poles
' do not cover, and each part is checked against every cross girder. Every crossing that yields
' deduction lines adds an OverObjClass to crossGirderParam, and ids of elements that produced a
' deduction are stored once in col3DCheckId.
Imports System.Windows.Forms

Imports Microsoft.VisualBasic

Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.Exceptions
Imports CptLib
Imports CadLib
Imports ComponentLib
Imports GraphicsMathLib
Imports ElevationLib

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy


    ''' <summary>
    ''' crossLen, crossArea, bottomArea and additionalBottomArea are never reset here, so whatever
    ''' RetriveDeduction does to them builds up over every cross girder and deduction line, and also
    ''' over repeated calls by the caller. col3DCheckId must be non-null once any deduction
    ''' succeeds, because Contains is called on it directly.
    ''' </summary>
    Private Sub GetCrossGirderLengthArea2017_New(ByVal girderinfo As GirderCalcInfo, ByVal calcBottom As Boolean, ByVal poleObjs() As GraphicsBlock, ByVal colCrossGirder As Collection,
                                                         ByRef crossLen As Double, ByRef crossArea As Double, ByRef bottomArea As Double,
                                                          ByRef crossGirderParam As Collection, ByRef additionalBottomArea As Double, ByRef col3DCheckId As Collection)
        ' Returning here leaves crossGirderParam exactly as passed, possibly Nothing, because it
        ' is only created further down.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
            Exit Sub
        End If

        ' upHeight and downHeight are this girder's vertical range. IsCross and the calcBottom
        ' test compare them with each cross girder's range, while height and downHeight feed the
        ' trimming rules and GirderCrossData.
        Dim girderUp As Double = girderinfo.upHeight
        Dim girderDown As Double = girderinfo.downHeight

        Dim girderWidth As Double = girderinfo.width
        Dim girderHeight As Double = girderinfo.height
        Dim girderLine As GraphicsBlock = girderinfo.lineObj
        Dim girderLinBeg As New PointDouble
        Dim girderLinEnd As New PointDouble
        ' The collection is created before the line and area checks, so exits from here on still
        ' hand back a non-null, possibly empty collection.
        If crossGirderParam Is Nothing Then
            crossGirderParam = New Collection
        End If

        girderLine = girderinfo.lineObj
        If girderLine Is Nothing Then
            Exit Sub
        End If
        ' These two endpoints drive the corner test and the curIsEnd and curIsOnPath checks for
        ' every cross girder in both branches.
        girderLine.GetBegEndPoint(girderLinBeg, girderLinEnd)

        Dim girderAreaObj As GraphicsBlock = girderinfo.areaObj
        ' The area from girderinfo is replaced by one built from the line with half the width,
        ' rounded using VB's banker's rounding. A width of 250 gives 125, and a width of 25 gives
        ' 12.5, which rounds to 12.
        girderAreaObj = GetAreaObj(girderLine, Math.Round(girderWidth / 2))
        If girderAreaObj Is Nothing Then
            Exit Sub
        End If

        ' The side lines are used only as input to the helpers that find the deduction lines for
        ' each crossing.
        Dim girderSideLine() As GraphicsBlock = girderinfo.sideLine

        ' With no poles, each cross girder is compared with the whole girder line. With poles,
        ' only the pole-free parts of the line are compared, as handled in the Else branch.
        If poleObjs Is Nothing Then
            ' Elements whose Location is not a LocationCurve, such as point-placed ones, have no
            ' line to test and are skipped.
            For Each elem As Element In colCrossGirder
                If elem.Location Is Nothing OrElse Not TypeOf elem.Location Is LocationCurve Then
                    Continue For
                End If

                Dim extendUpHt As Double = 0
                Dim extendDownHt As Double = 0
                ' The down height is passed before the up height. Keep this order if the call is
                ' changed, or the two values swap.
                Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, extendDownHt, extendUpHt)

                Dim girderCrossHeight As Double = 0
                '圖面上有交叉, 或要計算底面時, 搜尋在下方交叉的梁
                If IsCross(girderUp, girderDown, extendUpHt, extendDownHt, girderCrossHeight) OrElse (calcBottom AndAlso (girderDown <= extendUpHt)) Then
                    Dim elemUpHeight As Double = 0
                    Dim elemDownHeight As Double = 0
                    Call MemoryProperDataClass.GetGriderHeight(m_doc, elem, elemUpHeight, elemDownHeight, Nothing)
                    ' The cross height is clamped only when it exceeds both depths, and then it
                    ' becomes the smaller one. For example, crossHeight 800 with elemUpHeight 600
                    ' and girderHeight 700 becomes 600. This clamp exists only in the no-pole
                    ' branch.
                    If girderCrossHeight > elemUpHeight AndAlso girderCrossHeight > girderHeight Then
                        girderCrossHeight = Math.Min(elemUpHeight, girderHeight)
                    End If
                    Dim girderAreaObj1 As GraphicsBlock = ConstructGirderAreaObj(elem)

                    If girderAreaObj1 Is Nothing Then
                        Continue For
                    End If

                    Dim girderLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)

                    ' poleObjs is Nothing on this path, so the element line is extended or placed
                    ' without any pole input.
                    girderLineObj = GetExtendGirderLocation(girderLineObj, elem, poleObjs, girderinfo)
                    If girderLineObj Is Nothing Then
                        Continue For
                    End If

                    Dim beg1 As New PointDouble
                    Dim end1 As New PointDouble
                    girderLineObj.GetBegEndPoint(beg1, end1)
                    Dim isCorner As Boolean = False
                    ' The girders form a corner when any endpoint of this girder coincides, as
                    ' IsSamePoint judges, with any endpoint of the crossing girder.
                    If IsSamePoint(girderLinBeg, beg1) OrElse IsSamePoint(girderLinBeg, end1) OrElse
                                IsSamePoint(girderLinEnd, beg1) OrElse IsSamePoint(girderLinEnd, end1) Then
                        isCorner = True
                        ' Both this Continue and the one below skip corner joints, so in the
                        ' no-pole branch a corner never reaches the deduction step, whatever the
                        ' heights are.
                        If girderHeight < elemUpHeight Then
                            Continue For
                        End If
                    End If

                    If isCorner Then
                        Continue For
                    End If

                    ' isBiggerAng only feeds GirderCrossData and the skip tests that decide
                    ' whether an end of the crossing girder is trimmed.
                    Dim isBiggerAng As Boolean = IsBigger(girderinfo, elem, False)
                    '判斷另一支梁, 是否穿過這支梁
                    Dim isEnd1 As Boolean = False
                    Dim isOnPath1 As Boolean = False

                    ' isEnd1 marks that an end of the crossing girder lies in or on this girder's
                    ' area. isOnPath1 narrows that to an end lying on the area's outline.
                    If LayerObjectClass.IsVisible(girderAreaObj, beg1) OrElse LayerObjectClass.IsVisible(girderAreaObj, end1) OrElse
                            OverlayClass.IsOnObjPath(girderAreaObj, beg1) OrElse OverlayClass.IsOnObjPath(girderAreaObj, end1) Then
                        isEnd1 = True
                        If OverlayClass.IsOnObjPath(girderAreaObj, beg1) OrElse OverlayClass.IsOnObjPath(girderAreaObj, end1) Then
                            isOnPath1 = True
                        End If
                    End If

                    Dim curIsEnd As Boolean = False
                    ' These are the reverse checks: whether an end of this girder lies in, or on
                    ' the outline of, the crossing girder's area.
                    If LayerObjectClass.IsVisible(girderAreaObj1, girderLinBeg) OrElse LayerObjectClass.IsVisible(girderAreaObj1, girderLinEnd) Then
                        curIsEnd = True
                    End If
                    Dim curIsOnPath As Boolean = False
                    If OverlayClass.IsOnObjPath(girderAreaObj1, girderLinBeg) OrElse OverlayClass.IsOnObjPath(girderAreaObj1, girderLinEnd) Then
                        curIsOnPath = True
                    End If

                    ' Parallel girders never produce deduction lines here, so a girder running
                    ' alongside this one is ignored.
                    If Not LayerObjectClass.IsParallelObj(girderLine, girderLineObj) Then
                        ' If no deduction lines come back, nothing is recorded for this element,
                        ' not even its footprint in crossGirderParam.
                        Dim deductLineObjs() As GraphicsBlock = GetGirderOverLineObjWithoutPole(girderSideLine, girderLine, girderAreaObj, girderAreaObj1, beg1, end1)

                        If deductLineObjs IsNot Nothing Then

                            Dim crossData As New GirderCrossData
                            ' Heights are rounded with banker's rounding, so 599.5 and 600.5 both
                            ' become 600. curWidth keeps its unrounded value.
                            crossData.crossHeight = Math.Round(girderCrossHeight)
                            crossData.curHeight = Math.Round(girderHeight)
                            crossData.curDownHeight = Math.Round(girderDown)
                            crossData.crossGirderHeight = Math.Round(elemUpHeight)
                            crossData.crossGirderDownHeight = Math.Round(extendDownHt)
                            crossData.calcBottom = calcBottom
                            crossData.isBiggerAng = isBiggerAng
                            crossData.isEnd = isEnd1
                            crossData.isOnPath = isOnPath1
                            crossData.curIsEnd = curIsEnd
                            crossData.curIsOnPath = curIsOnPath
                            crossData.isCorner = isCorner
                            crossData.curWidth = girderWidth
                            Dim girderOverAreaGraphys() As GraphicsBlock = Nothing
                            If crossData.calcBottom Then
                                ' The overlap of the two girder areas is needed only for the
                                ' bottom calculation. Otherwise girderOverAreaGraphys stays
                                ' Nothing.
                                Call OverlayClass.GetOverGraphy(CadObj, girderAreaObj, girderAreaObj1, girderOverAreaGraphys)
                            End If

                            crossData.girderOverAreaGraphys = girderOverAreaGraphys

                            ' isLineCross records whether this girder's centre line passes over
                            ' the crossing girder's area.
                            If OverlayClass.IsLineOverAreaGraphy(girderLine, girderAreaObj1) Then
                                crossData.isLineCross = True
                            Else
                                crossData.isLineCross = False
                            End If
                            ' canDeduction starts True and goes to RetriveDeduction for every
                            ' line. Its value after the loop decides whether the crossing girder's
                            ' ends are trimmed below.
                            Dim canDeduction As Boolean = True
                            For Each lineObj As GraphicsBlock In deductLineObjs
                                Dim boardArea As Double = 0
                                ' The same crossData is reused for each line, so boardArea is
                                ' reset to 0 and lineObj is replaced before every call.
                                crossData.boardArea = boardArea
                                crossData.lineObj = lineObj
                                If RetriveDeduction(crossData, crossArea, crossLen, bottomArea, additionalBottomArea, canDeduction) Then
                                    ' The id's string is the key, and Collection.Add throws on a
                                    ' duplicate key. The Contains check lets several lines or
                                    ' parts of one element succeed without failing.
                                    If Not col3DCheckId.Contains(elem.Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                    End If
                                End If
                            Next
                            '需要處理末端仍在內部的部分
                            '判斷是否在自己梁的內部
                            Dim isBegOverPath As Boolean = False
                            Dim isEndOverPath As Boolean = False
                            Dim begDeductLen As Double = 0
                            ' The start of the crossing girder is trimmed only when it lies inside
                            ' or on this girder's area and the crossing line actually passes over
                            ' that area.
                            If canDeduction Then
                                If OverlayClass.IsOnObjPath(girderAreaObj, beg1) OrElse LayerObjectClass.IsVisible(girderAreaObj, beg1) Then
                                    If OverlayClass.IsLineOverAreaGraphy(girderLineObj, girderAreaObj) Then
                                        If (curIsEnd OrElse curIsOnPath) AndAlso OverlayClass.IsLineOverAreaGraphy(girderLine, girderAreaObj1) Then
                                            ' The start is left untrimmed when this girder ends in
                                            ' the crossing one, both lines cross, and this girder
                                            ' is neither deeper nor lower-bottomed. isBiggerAng
                                            ' must also hold, and equal depths with different
                                            ' bottoms must not occur. For example, girderHeight
                                            ' 600 against elemUpHeight 700, with equal bottoms and
                                            ' isBiggerAng True, skips the start.
                                            If Not (girderHeight > elemUpHeight OrElse girderDown > extendDownHt) Then
                                                If isBiggerAng Then
                                                    If Not (girderHeight = elemUpHeight AndAlso girderDown <> extendDownHt) Then
                                                        GoTo isEndPt
                                                    End If
                                                End If
                                            End If
                                            Dim girderOverLines() As GraphicsBlock = Nothing
                                            ' Every piece of the crossing line that falls inside
                                            ' this girder's area is summed, not only the piece at
                                            ' the start. The total is the length removed from that
                                            ' end.
                                            OverlayClass.GetOverObj1Graphy(CadObj, girderLineObj, girderAreaObj, girderOverLines)
                                            If girderOverLines Is Nothing Then
                                                GoTo isEndPt
                                            End If
                                            isBegOverPath = True
                                            For Each girderOverLine As GraphicsBlock In girderOverLines
                                                begDeductLen += girderOverLine.CalcLen
                                            Next
                                            '求梁與梁相交端在樑內的長度
                                        Else
                                            ' When this girder does not end in the crossing one,
                                            ' or its line does not cross it, there is no skip rule
                                            ' and any overlap found trims the start.
                                            Dim girderOverLines() As GraphicsBlock = Nothing
                                            OverlayClass.GetOverObj1Graphy(CadObj, girderLineObj, girderAreaObj, girderOverLines)
                                            If Not girderOverLines Is Nothing Then
                                                isBegOverPath = True
                                                For Each girderOverLine As GraphicsBlock In girderOverLines
                                                    begDeductLen += girderOverLine.CalcLen
                                                Next
                                            End If
                                        End If
                                    End If
                                End If
                            End If

' The end is tried only if the start was not trimmed. At most one end is therefore shortened, and
' begDeductLen holds the length for whichever end that is.
isEndPt:
                            If canDeduction AndAlso Not isBegOverPath Then
                                If OverlayClass.IsOnObjPath(girderAreaObj, end1) OrElse LayerObjectClass.IsVisible(girderAreaObj, end1) Then
                                    '末端在內部

                                    If OverlayClass.IsLineOverAreaGraphy(girderLineObj, girderAreaObj) Then
                                        ' The same skip rule as for the start applies, with the
                                        ' end point tested instead of the start point.
                                        If (curIsEnd OrElse curIsOnPath) AndAlso OverlayClass.IsLineOverAreaGraphy(girderLine, girderAreaObj1) Then
                                            If Not (girderHeight > elemUpHeight OrElse girderDown > extendDownHt) Then
                                                If isBiggerAng Then
                                                    If Not (girderHeight = elemUpHeight AndAlso girderDown <> extendDownHt) Then
                                                        GoTo LineLenCalced
                                                    End If
                                                End If
                                            End If
                                            Dim girderOverLines() As GraphicsBlock = Nothing
                                            OverlayClass.GetOverObj1Graphy(CadObj, girderLineObj, girderAreaObj, girderOverLines)
                                            If girderOverLines Is Nothing Then
                                                GoTo LineLenCalced
                                            End If
                                            isEndOverPath = True
                                            For Each girderOverLine As GraphicsBlock In girderOverLines
                                                begDeductLen += girderOverLine.CalcLen
                                            Next
                                            '求梁與梁相交端在梁內的長度
                                        Else
                                            ' As for the start, when this girder does not end in
                                            ' the crossing one, any overlap found trims the end.
                                            Dim girderOverLines() As GraphicsBlock = Nothing
                                            OverlayClass.GetOverObj1Graphy(CadObj, girderLineObj, girderAreaObj, girderOverLines)
                                            If Not girderOverLines Is Nothing Then
                                                isEndOverPath = True
                                                For Each girderOverLine As GraphicsBlock In girderOverLines
                                                    begDeductLen += girderOverLine.CalcLen
                                                Next
                                            End If
                                        End If
                                    End If
                                End If
                            End If

' beg11 and end11 begin as the untrimmed endpoints and change only on the side whose flag was set
' above.
LineLenCalced:
                            Dim beg11 As New PointDouble
                            Dim end11 As New PointDouble
                            beg11 = beg1
                            end11 = end1

                            If isBegOverPath Then
                                ' The angle runs from beg1 toward end1, and the distance passed is
                                ' the negated overlap length, so only the start point moves.
                                Dim angle As Double = ComponentMath.GetLineAngle(beg1, end1)
                                beg11 = ComponentMath.GetExtendPt(beg1, angle, -begDeductLen)
                            End If
                            If isEndOverPath Then
                                ' The angle is reversed to run from end1 toward beg1, so the same
                                ' negated length is applied at the end point.
                                Dim angle As Double = ComponentMath.GetLineAngle(end1, beg1)
                                end11 = ComponentMath.GetExtendPt(end1, angle, -begDeductLen)
                            End If

                            Dim cloneLineObj1 As GraphicsBlock = Nothing

                            ' Only a polyline is rebuilt from the trimmed points. An arc is
                            ' rebuilt from its own bounding box and angles, so beg11 and end11 are
                            ' not used for it.
                            If TypeOf girderLineObj Is PolyLineBlock Then
                                cloneLineObj1 = LayerObjectClass.ConstructGraphy(beg11, end11)
                            ElseIf TypeOf girderLineObj Is ArcBlock Then
                                Dim radius As Double = GetRadiusByMbr(girderLineObj.DblMbr)
                                Dim center As PointDouble = ComponentMath.GetOriginPtByMbr(girderLineObj.DblMbr)
                                ' The start angle becomes 360 minus the end angle and the end
                                ' becomes 360 minus the start. An arc from 30 to 120 is rebuilt
                                ' from 240 to 330.
                                Dim ang2_1 As Double = 360 - CType(girderLineObj, ArcBlock).EndAng
                                Dim ang3_1 As Double = 360 - CType(girderLineObj, ArcBlock).StartAng

                                cloneLineObj1 = LayerObjectClass.ConstructGraphy1(center, radius, ang2_1, ang3_1)
                            End If

                            ' elemDownHeight is converted by CInt before halving, and both steps
                            ' use banker's rounding. For 300.6, CInt gives 301, half is 150.5, and
                            ' Math.Round gives 150.
                            Dim girderGroundAreaObj1 As GraphicsBlock = GetAreaObj(cloneLineObj1, Math.Round(CInt(elemDownHeight) / 2))
                            ' When no area comes back, including when cloneLineObj1 stayed Nothing
                            ' for other line types, the area from ConstructGirderAreaObj is kept.
                            If Not girderGroundAreaObj1 Is Nothing Then
                                girderAreaObj1 = girderGroundAreaObj1
                            End If

                            Dim overObj As OverObjClass = New OverObjClass
                            overObj.obj = girderAreaObj1
                            ' The footprint carries the crossing girder's own vertical range, so
                            ' later overlap checks can compare heights as well as plan shapes.
                            overObj.upHeight = Math.Round(extendUpHt)
                            overObj.downHeight = Math.Round(extendDownHt)
                            overObj.id = elem.Id.IntegerValue
                            overObj.priority = 3

                            ' crossGirderParam has no duplicate check, so each call adds one entry
                            ' per qualifying crossing.
                            crossGirderParam.Add(overObj)
                        End If
                    End If
                End If

            Next
        Else
            ' This collects the pieces of the girder line that overlap any pole. The array grows
            ' by one slot per piece and stays Nothing when no pole overlaps the line.
            Dim girderPoleObjs() As GraphicsBlock = Nothing
            For Each poleObj As GraphicsBlock In poleObjs
                Dim graphys() As GraphicsBlock = Nothing
                OverlayClass.GetOverObj1Graphy(CadObj, girderLine, poleObj, graphys)
                If Not graphys Is Nothing Then
                    For Each graphy As GraphicsBlock In graphys
                        If girderPoleObjs Is Nothing Then
                            ' ReDim Preserve with upper bound 0 makes the first slot. Later calls
                            ' use the old Length as the new upper bound, which adds exactly one
                            ' slot.
                            ReDim Preserve girderPoleObjs(0)
                        Else
                            ReDim Preserve girderPoleObjs(girderPoleObjs.Length)
                        End If
                        girderPoleObjs(girderPoleObjs.Length - 1) = graphy
                    Next
                End If
            Next

            Dim notOverParts() As GraphicsBlock = Nothing
            ' The girder line minus the pole pieces leaves the spans between poles. If poles cover
            ' it entirely, nothing is deducted and crossGirderParam stays empty.
            GetNotOverPart(girderLine, girderPoleObjs, notOverParts)
            If notOverParts Is Nothing OrElse notOverParts.Length = 0 Then
                Exit Sub
            End If
            ' Every cross girder is checked against every pole-free part, so one element can add
            ' deductions and a crossGirderParam entry once for each part it meets.
            For Each notOverPart As GraphicsBlock In notOverParts

                For Each elem As Element In colCrossGirder
                    If elem.Location Is Nothing OrElse Not TypeOf elem.Location Is LocationCurve Then
                        Continue For
                    End If

                    Dim extendUpHt As Double = 0
                    Dim extendDownHt As Double = 0
                    Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, extendDownHt, extendUpHt)

                    Dim girderCrossHeight As Double = 0

                    '圖面上有交叉時, 搜尋交叉的梁
                    If IsCross(girderUp, girderDown, extendUpHt, extendDownHt, girderCrossHeight) Then
                        Dim elemUpHeight As Double = 0
                        Dim elemDownHeight As Double = 0
                        Call MemoryProperDataClass.GetGriderHeight(m_doc, elem, elemUpHeight, elemDownHeight, Nothing)
                        Dim girderAreaObj1 As GraphicsBlock = ConstructGirderAreaObj(elem)

                        If girderAreaObj1 Is Nothing Then
                            Continue For
                        End If

                        Dim girderLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)

                        ' Here the real pole outlines go in, so the crossing girder's line is
                        ' placed with the poles taken into account.
                        girderLineObj = GetExtendGirderLocation(girderLineObj, elem, poleObjs, girderinfo)
                        If girderLineObj Is Nothing Then
                            Continue For
                        End If

                        Dim beg1 As New PointDouble
                        Dim end1 As New PointDouble
                        girderLineObj.GetBegEndPoint(beg1, end1)
                        Dim isCorner As Boolean = False
                        If IsSamePoint(girderLinBeg, beg1) OrElse IsSamePoint(girderLinBeg, end1) OrElse
                                    IsSamePoint(girderLinEnd, beg1) OrElse IsSamePoint(girderLinEnd, end1) Then
                            ' Corners are only flagged here, not skipped, so RetriveDeduction sees
                            ' isCorner True in this branch.
                            isCorner = True
                        End If
                        Dim isBiggerAng As Boolean = IsBigger(girderinfo, elem, False)

                        '判斷另一支梁, 是否穿過這支梁
                        Dim isEnd1 As Boolean = False
                        Dim isOnPath1 As Boolean = False

                        If LayerObjectClass.IsVisible(girderAreaObj, beg1) OrElse LayerObjectClass.IsVisible(girderAreaObj, end1) OrElse
                            OverlayClass.IsOnObjPath(girderAreaObj, beg1) OrElse OverlayClass.IsOnObjPath(girderAreaObj, end1) Then
                            isEnd1 = True
                            If OverlayClass.IsOnObjPath(girderAreaObj, beg1) OrElse OverlayClass.IsOnObjPath(girderAreaObj, end1) Then
                                isOnPath1 = True
                            End If
                        End If

                        Dim curIsEnd As Boolean = False
                        If LayerObjectClass.IsVisible(girderAreaObj1, girderLinBeg) OrElse LayerObjectClass.IsVisible(girderAreaObj1, girderLinEnd) Then
                            curIsEnd = True
                        End If
                        Dim curIsOnPath As Boolean = False
                        If OverlayClass.IsOnObjPath(girderAreaObj1, girderLinBeg) OrElse OverlayClass.IsOnObjPath(girderAreaObj1, girderLinEnd) Then
                            curIsOnPath = True
                        End If

                        ' Parallel girders are skipped as in the no-pole branch, but only after
                        ' the end flags have been computed.
                        If LayerObjectClass.IsParallelObj(girderLine, girderLineObj) Then
                            Continue For
                        End If

                        ' This part of the girder line replaces the full line. The crossing
                        ' girder's area comes before this girder's area, the reverse of the
                        ' no-pole helper call.
                        Dim deductLineObjs() As GraphicsBlock = GetGirderOverLineObjWithPole(girderSideLine, notOverPart, girderAreaObj1, girderAreaObj, beg1, end1)

                        ' A part that gives no deduction lines adds nothing for this element, but
                        ' the same element is checked again against the next part.
                        If deductLineObjs Is Nothing Then
                            Continue For
                        End If


                        Dim crossData As New GirderCrossData
                        crossData.crossHeight = Math.Round(girderCrossHeight)
                        crossData.curHeight = Math.Round(girderHeight)
                        crossData.curDownHeight = Math.Round(girderDown)
                        crossData.crossGirderHeight = Math.Round(elemUpHeight)
                        crossData.crossGirderDownHeight = Math.Round(extendDownHt)
                        crossData.calcBottom = calcBottom
                        crossData.isBiggerAng = isBiggerAng
                        crossData.isEnd = isEnd1
                        crossData.isOnPath = isOnPath1
                        crossData.curIsEnd = curIsEnd
                        crossData.curIsOnPath = curIsOnPath
                        crossData.isCorner = isCorner
                        crossData.curWidth = girderWidth
                        Dim girderOverAreaGraphys() As GraphicsBlock = Nothing
                        If crossData.calcBottom Then
                            Dim overAreaGraphys() As GraphicsBlock = Nothing
                            ' The bottom overlap of the two girder areas is computed first. Any
                            ' share of it that lies under poles is removed below.
                            Call OverlayClass.GetOverGraphy(CadObj, girderAreaObj, girderAreaObj1, overAreaGraphys)
                            If Not overAreaGraphys Is Nothing Then
                                For Each overAreaGraphy As GraphicsBlock In overAreaGraphys
                                    Dim girderOverObjs() As GraphicsBlock = Nothing
                                    For Each poleObj As GraphicsBlock In poleObjs
                                        ' Only poles that overlap this piece are gathered, so the
                                        ' subtraction works on a short list for each overlap
                                        ' piece.
                                        If OverlayClass.IsOverGraphy1(overAreaGraphy, poleObj) Then
                                            If girderOverObjs Is Nothing Then
                                                ReDim Preserve girderOverObjs(0)
                                            Else
                                                ReDim Preserve girderOverObjs(girderOverObjs.Length)
                                            End If
                                            girderOverObjs(girderOverObjs.Length - 1) = poleObj
                                        End If
                                    Next
                                    Dim graphys() As GraphicsBlock = Nothing
                                    ' The poles are subtracted from the overlap piece. A piece
                                    ' wholly covered by poles returns nothing and adds no bottom
                                    ' area.
                                    GraphyMath.GetNotOverGraphy(CadObj, overAreaGraphy, girderOverObjs, graphys)
                                    If graphys Is Nothing Then
                                        Continue For
                                    End If
                                    For Each graphy As GraphicsBlock In graphys
                                        If girderOverAreaGraphys Is Nothing Then
                                            ReDim Preserve girderOverAreaGraphys(0)
                                        Else
                                            ReDim Preserve girderOverAreaGraphys(girderOverAreaGraphys.Length)
                                        End If
                                        girderOverAreaGraphys(girderOverAreaGraphys.Length - 1) = graphy
                                    Next
                                Next
                            End If
                        End If

                        crossData.girderOverAreaGraphys = girderOverAreaGraphys

                        If OverlayClass.IsLineOverAreaGraphy(girderLine, girderAreaObj1) Then
                            crossData.isLineCross = True
                        Else
                            crossData.isLineCross = False
                        End If
                        ' As in the no-pole branch, the value left after all lines decides whether
                        ' an end of the crossing girder is trimmed.
                        Dim canDeduction As Boolean = True
                        For Each lineObj As GraphicsBlock In deductLineObjs
                            Dim boardArea As Double = 0
                            crossData.boardArea = boardArea
                            crossData.lineObj = lineObj
                            If RetriveDeduction(crossData, crossArea, crossLen, bottomArea, additionalBottomArea, canDeduction) Then
                                ' Repeating this for each part needs the key check, because the
                                ' same element id can succeed on more than one pole-free part.
                                If Not col3DCheckId.Contains(elem.Id.IntegerValue.ToString) Then
                                    col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
                                End If
                            End If
                        Next
                        '需要處理末端仍在內部的部分
                        '判斷是否在自己梁的內部
                        Dim isBegOverPath As Boolean = False
                        Dim isEndOverPath As Boolean = False
                        Dim begDeductLen As Double = 0
                        ' Trimming follows the same start rules as the no-pole branch, with
                        ' poleIsEndPt as the skip target.
                        If canDeduction Then
                            If OverlayClass.IsOnObjPath(girderAreaObj, beg1) OrElse LayerObjectClass.IsVisible(girderAreaObj, beg1) Then
                                If OverlayClass.IsLineOverAreaGraphy(girderLineObj, girderAreaObj) Then
                                    If (curIsEnd OrElse curIsOnPath) AndAlso OverlayClass.IsLineOverAreaGraphy(girderLine, girderAreaObj1) Then
                                        If Not (girderHeight > elemUpHeight OrElse girderDown > extendDownHt) Then
                                            If isBiggerAng Then
                                                If Not (girderHeight = elemUpHeight AndAlso girderDown <> extendDownHt) Then
                                                    ' The jump leaves isBegOverPath False, so the end
                                                    ' check below still runs.
                                                    GoTo poleIsEndPt
                                                End If
                                            End If
                                        End If
                                        Dim girderOverLines() As GraphicsBlock = Nothing
                                        OverlayClass.GetOverObj1Graphy(CadObj, girderLineObj, girderAreaObj, girderOverLines)
                                        If girderOverLines Is Nothing Then
                                            GoTo poleIsEndPt
                                        End If
                                        isBegOverPath = True
                                        For Each girderOverLine As GraphicsBlock In girderOverLines
                                            begDeductLen += girderOverLine.CalcLen
                                        Next
                                        '求梁與梁相交端在樑內的長度
                                    Else
                                        Dim girderOverLines() As GraphicsBlock = Nothing
                                        OverlayClass.GetOverObj1Graphy(CadObj, girderLineObj, girderAreaObj, girderOverLines)
                                        If Not girderOverLines Is Nothing Then
                                            isBegOverPath = True
                                            For Each girderOverLine As GraphicsBlock In girderOverLines
                                                begDeductLen += girderOverLine.CalcLen
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        End If

poleIsEndPt:
                        ' As before, the end is tried only when the start was not trimmed, so
                        ' begDeductLen again serves whichever single end is shortened.
                        If canDeduction AndAlso Not isBegOverPath Then
                            If OverlayClass.IsOnObjPath(girderAreaObj, end1) OrElse LayerObjectClass.IsVisible(girderAreaObj, end1) Then
                                '末端在內部

                                If OverlayClass.IsLineOverAreaGraphy(girderLineObj, girderAreaObj) Then
                                    If (curIsEnd OrElse curIsOnPath) AndAlso OverlayClass.IsLineOverAreaGraphy(girderLine, girderAreaObj1) Then
                                        If Not (girderHeight > elemUpHeight OrElse girderDown > extendDownHt) Then
                                            If isBiggerAng Then
                                                If Not (girderHeight = elemUpHeight AndAlso girderDown <> extendDownHt) Then
                                                    GoTo PoleLineLenCalced
                                                End If
                                            End If
                                        End If
                                        Dim girderOverLines() As GraphicsBlock = Nothing
                                        OverlayClass.GetOverObj1Graphy(CadObj, girderLineObj, girderAreaObj, girderOverLines)
                                        If girderOverLines Is Nothing Then
                                            GoTo PoleLineLenCalced
                                        End If
                                        isEndOverPath = True
                                        For Each girderOverLine As GraphicsBlock In girderOverLines
                                            begDeductLen += girderOverLine.CalcLen
                                        Next
                                        '求梁與梁相交端在梁內的長度
                                    Else
                                        Dim girderOverLines() As GraphicsBlock = Nothing
                                        OverlayClass.GetOverObj1Graphy(CadObj, girderLineObj, girderAreaObj, girderOverLines)
                                        If Not girderOverLines Is Nothing Then
                                            isEndOverPath = True
                                            For Each girderOverLine As GraphicsBlock In girderOverLines
                                                begDeductLen += girderOverLine.CalcLen
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        End If

' From here the rebuild, the footprint area and the crossGirderParam entry repeat the no-pole
' steps, including keeping the ConstructGirderAreaObj area when rebuilding yields nothing.
PoleLineLenCalced:
                        Dim beg11 As New PointDouble
                        Dim end11 As New PointDouble
                        beg11 = beg1
                        end11 = end1

                        If isBegOverPath Then
                            Dim angle As Double = ComponentMath.GetLineAngle(beg1, end1)
                            beg11 = ComponentMath.GetExtendPt(beg1, angle, -begDeductLen)
                        End If
                        If isEndOverPath Then
                            Dim angle As Double = ComponentMath.GetLineAngle(end1, beg1)
                            end11 = ComponentMath.GetExtendPt(end1, angle, -begDeductLen)
                        End If

                        Dim cloneLineObj1 As GraphicsBlock = Nothing

                        If TypeOf girderLineObj Is PolyLineBlock Then
                            cloneLineObj1 = LayerObjectClass.ConstructGraphy(beg11, end11)
                        ElseIf TypeOf girderLineObj Is ArcBlock Then
                            Dim radius As Double = GetRadiusByMbr(girderLineObj.DblMbr)
                            Dim center As PointDouble = ComponentMath.GetOriginPtByMbr(girderLineObj.DblMbr)
                            Dim ang2_1 As Double = 360 - CType(girderLineObj, ArcBlock).EndAng
                            Dim ang3_1 As Double = 360 - CType(girderLineObj, ArcBlock).StartAng

                            cloneLineObj1 = LayerObjectClass.ConstructGraphy1(center, radius, ang2_1, ang3_1)
                        End If

                        ' This uses the same CInt-then-halve rounding as the no-pole branch, so
                        ' 300.6 again gives an offset of 150.
                        Dim girderGroundAreaObj1 As GraphicsBlock = GetAreaObj(cloneLineObj1, Math.Round(CInt(elemDownHeight) / 2))
                        If Not girderGroundAreaObj1 Is Nothing Then
                            girderAreaObj1 = girderGroundAreaObj1
                        End If

                        Dim overObj As OverObjClass = New OverObjClass
                        overObj.obj = girderAreaObj1
                        overObj.upHeight = Math.Round(extendUpHt)
                        overObj.downHeight = Math.Round(extendDownHt)
                        overObj.id = elem.Id.IntegerValue
                        overObj.priority = 3

                        ' Entries are added per part, so an element that crosses two pole-free
                        ' parts with deduction lines appears twice in crossGirderParam.
                        crossGirderParam.Add(overObj)
                    End If
                Next
            Next
        End If
    End Sub

End Class
