' Works out which side lines of a Revit girder need a finish, and how much area that finish
' covers, using plan geometry of the girder's outline lines. GetNeedCalcDTLines takes the girder's
' side lines and walks the crossing girders that overlap it in height and plan. For each end of
' the girder, it decides whether a crossing girder cuts that side off or whether the side is kept,
' and it gathers girders that only partly meet it into endCrossGirder. GetGirderDTAreaByEntity
' then takes the kept lines and that collection. For each line it adds the line length times the
' girder's first GetGriderHeight output, and it subtracts the pieces covered by the members passed
' in as crossing collections. Both methods read m_doc, m_app and CurGraphy from the surrounding
' class, so those must be set before either is called.
Imports System.Xml.Serialization
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CadLib
Imports CPTCalc.Pub_ClassModule
Imports CPTCalc.PubModule
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib
Imports CadGraphy = CadLib.GraphicsBlock
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports ComponentLib
Imports ComponentProper
Imports BaseControlLib

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 根据系统参数内两个数值比较来得到要计算的线
    ''' </summary>
    ''' <param name="girder"></param>
    ''' <param name="colCrossGirder"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetNeedCalcDTLines(ByVal girder As Element, ByVal colCrossGirder As Collection, ByRef endCrossGirder As Collection) As GraphicsBlock()
        ' The girder's side lines come first, and the early exit below hands them back unchanged.
        ' So a girder with fewer than two lines, no crossing girders or no current outline keeps
        ' all of its sides.
        Dim vReturn() As GraphicsBlock = GetWallSideNotParallelMidLine(girder, False)
        Dim girderline = Me.CurGraphy
        If vReturn Is Nothing OrElse vReturn.Count <= 1 OrElse colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 OrElse girderline Is Nothing Then
            Return vReturn
        End If
        ' beg and fin are created before the call so that GetBegEndPoint can fill them with the
        ' girder line's two end points.
        Dim beg = New PointDouble
        Dim fin = New PointDouble
        girderline.GetBegEndPoint(beg, fin)
        Dim l1 As GraphicsBlock = vReturn(0)
        Dim beg1, fin1 As PointDouble
        l1.GetBegEndPoint(beg1, fin1)
        Dim l2 As GraphicsBlock = vReturn(1)
        Dim beg2, fin2 As PointDouble
        l2.GetBegEndPoint(beg2, fin2)

        ' Only the first two lines are tested. Whichever contains the girder's start point becomes
        ' begLine, and whichever contains its end point becomes endLine; both can be the same
        ' line.
        Dim begLine, endLine As GraphicsBlock
        begLine = Nothing
        endLine = Nothing
        If IsOnSect(beg, beg1, fin1) Then
            begLine = l1
        ElseIf IsOnSect(beg, beg2, fin2) Then
            begLine = l2
        End If
        If IsOnSect(fin, beg1, fin1) Then
            endLine = l1
        ElseIf IsOnSect(fin, beg2, fin2) Then
            endLine = l2
        End If
        ' If either end point lies on neither line, returnLine stays Nothing and endCrossGirder is
        ' not replaced, so the caller gets no lines at all.
        Dim returnLine As GraphicsBlock() = Nothing
        If begLine IsNot Nothing AndAlso endLine IsNot Nothing Then
            ' endCrossGirder is replaced by a new collection only on this path, which drops
            ' whatever the caller passed in.
            endCrossGirder = New Collection

            ' The two outputs of GetQFAbsoluteUDHeight go to IsCross second-first, the same as
            ' each crossing element's pair (dbeg, endUpUpper), so both height ranges are compared
            ' in one order.
            Dim startHeight = 0.0
            Dim endHeight = 0.0
            GetQFAbsoluteUDHeight(m_doc, m_app, girder, endHeight, startHeight)
            ' curHeight is the first output of GetGriderHeight for this girder. It is compared
            ' with each crossing girder's value to pick a branch below, and with the height
            ' overlap to decide whether an end is broken.
            Dim curHeight As Double = 0
            Dim curDownHeight As Double = 0
            GetGriderHeight(m_doc, girder, curHeight, curDownHeight, m_app)
            ' needCheck is this girder's plan area, and crossing girders whose area does not
            ' overlap it are ignored.
            Dim needCheck = ConstructGirderAreaObj(girder)
            ' These flags record that the side at the start or at the end has been cut by a
            ' crossing girder. Once a flag is set, that end is not checked again for later
            ' elements.
            Dim isBreakBeg, isBreakEnd As Boolean
            isBreakBeg = False
            isBreakEnd = False
            For Each elem As Element In colCrossGirder
                Dim dbeg As Double = 0
                Dim endUpUpper As Double = 0
                GetQFAbsoluteUDHeight(m_doc, m_app, elem, endUpUpper, dbeg)
                Dim interUpHeight As Double = 0
                ' Elements that do not overlap this girder in height are skipped entirely;
                ' interUpHeight receives the overlap value that IsCross reports.
                Dim startOk As Boolean = IsCross(startHeight, endHeight, dbeg, endUpUpper, interUpHeight)
                If startOk Then
                    Dim dHeight As Double = 0
                    '添加计算底标高
                    Dim elemDownHeight As Double = 0
                    GetGriderHeight(m_doc, elem, dHeight, elemDownHeight, m_app)
                    ' Crossing elements with no component line or no area object are skipped
                    ' without affecting either end.
                    Dim elemLine = GetComponentLineGraphy(m_doc, Me.m_app, elem)
                    If elemLine IsNot Nothing Then
                        Dim begE, endE As PointDouble
                        begE = New PointDouble
                        endE = New PointDouble
                        elemLine.GetBegEndPoint(begE, endE)
                        Dim rect = ConstructGirderAreaObj(elem)
                        If rect IsNot Nothing Then
                            If IsOverGraphy(rect, needCheck) Then
                                ' Start end. Every qualifying case below ends the same way. If the
                                ' overlap equals curHeight within PRECISION, the crossing girder
                                ' covers the whole side and the start is marked broken. Otherwise
                                ' the element is recorded in endCrossGirder so its partial cover
                                ' can be deducted later.
                                If Not isBreakBeg Then
                                    ' This uses exact Double equality, so values that differ by
                                    ' any amount fall into the Else branch.
                                    If curHeight = dHeight Then
                                        ' A crossing girder whose own line begins or ends exactly
                                        ' at the start point meets this girder end to end.
                                        If IsSamePoint(beg, begE) OrElse IsSamePoint(beg, endE) Then
                                            If Math.Abs(curHeight - interUpHeight) < PRECISION Then
                                                isBreakBeg = True
                                            Else
                                                endCrossGirder.Add(elem)
                                            End If
                                        Else
                                            ' When the start point lies on the crossing girder's
                                            ' area, the outcome depends on whether this girder's
                                            ' line runs over that area.
                                            If IsOnObjPath(rect, beg) Then
                                                If Not IsLineOverAreaGraphy(girderline, rect) Then
                                                    If Math.Abs(curHeight - interUpHeight) < PRECISION Then
                                                        isBreakBeg = True
                                                    Else
                                                        endCrossGirder.Add(elem)
                                                    End If
                                                Else
                                                    ' If this girder's line does run over the crossing
                                                    ' area and an end of the crossing girder sits on
                                                    ' this girder's area, IsBigger decides. The crossing
                                                    ' girder cuts or is recorded only when IsBigger
                                                    ' returns True.
                                                    If IsOnObjPath(needCheck, begE) OrElse IsOnObjPath(needCheck, endE) Then
                                                        Dim bigFlag As Boolean = False
                                                        If IsBigger(girder, elem, bigFlag) Then

                                                            If Math.Abs(curHeight - interUpHeight) < PRECISION Then
                                                                isBreakBeg = True
                                                            Else
                                                                endCrossGirder.Add(elem)
                                                            End If
                                                        End If
                                                    Else
                                                        ' Otherwise the crossing girder counts only when
                                                        ' neither of its end points is inside this girder's
                                                        ' area.
                                                        If Not IsVisible(needCheck, begE) AndAlso Not IsVisible(needCheck, endE) Then
                                                            If Math.Abs(curHeight - interUpHeight) < PRECISION Then
                                                                isBreakBeg = True
                                                            Else
                                                                endCrossGirder.Add(elem)
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                ' The start point is not on the crossing area's
                                                ' path. A start point inside the area still counts.
                                                ' Otherwise the element is only recorded, never
                                                ' breaking the start, when the start side line runs
                                                ' over the area and the girder line does not.
                                                If IsVisible(rect, beg) Then
                                                    If Math.Abs(curHeight - interUpHeight) < PRECISION Then
                                                        isBreakBeg = True
                                                    Else
                                                        endCrossGirder.Add(elem)
                                                    End If
                                                Else
                                                    If Not IsLineOverAreaGraphy(girderline, rect) Then
                                                        If IsLineOverAreaGraphy(begLine, rect) Then
                                                            endCrossGirder.Add(elem)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' A crossing girder with a smaller value never breaks the
                                        ' start. It is only recorded when the start point lies on
                                        ' its area and the girder line does not run over that
                                        ' area.
                                        If curHeight > dHeight Then
                                            If Not IsLineOverAreaGraphy(girderline, rect) Then
                                                If IsOnObjPath(rect, beg) Then
                                                    endCrossGirder.Add(elem)
                                                End If
                                            End If
                                        Else
                                            ' A crossing girder with a larger value counts when
                                            ' the start point is inside its area or on its path.
                                            If IsVisible(rect, beg) OrElse IsOnObjPath(rect, beg) Then
                                                If Math.Abs(curHeight - interUpHeight) < PRECISION Then
                                                    isBreakBeg = True
                                                Else
                                                    endCrossGirder.Add(elem)
                                                End If
                                            End If
                                        End If
                                    End If

                                End If

                                ' The end point follows the same rules as the start, using fin and
                                ' endLine instead of beg and begLine. endCrossGirder has no keys,
                                ' so an element that qualifies at both ends is added twice.
                                If Not isBreakEnd Then
                                    If curHeight = dHeight Then
                                        If IsSamePoint(fin, begE) OrElse IsSamePoint(fin, endE) Then
                                            If Math.Abs(curHeight - interUpHeight) < PRECISION Then
                                                isBreakEnd = True
                                            Else
                                                endCrossGirder.Add(elem)
                                            End If
                                        Else
                                            If IsOnObjPath(rect, fin) Then
                                                If Not IsLineOverAreaGraphy(girderline, rect) Then
                                                    If Math.Abs(curHeight - interUpHeight) < PRECISION Then
                                                        isBreakEnd = True
                                                    Else
                                                        endCrossGirder.Add(elem)
                                                    End If
                                                Else
                                                    If IsOnObjPath(needCheck, begE) OrElse IsOnObjPath(needCheck, endE) Then
                                                        Dim bigFlag As Boolean = False
                                                        If IsBigger(girder, elem, bigFlag) Then
                                                            If Math.Abs(curHeight - interUpHeight) < PRECISION Then
                                                                isBreakEnd = True
                                                            Else
                                                                endCrossGirder.Add(elem)
                                                            End If
                                                        End If
                                                    Else
                                                        If Not IsVisible(needCheck, begE) AndAlso Not IsVisible(needCheck, endE) Then
                                                            If Math.Abs(curHeight - interUpHeight) < PRECISION Then
                                                                isBreakEnd = True
                                                            Else
                                                                endCrossGirder.Add(elem)
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                If IsVisible(rect, fin) Then
                                                    If Math.Abs(curHeight - interUpHeight) < PRECISION Then
                                                        isBreakEnd = True
                                                    Else
                                                        endCrossGirder.Add(elem)
                                                    End If
                                                Else
                                                    If Not IsLineOverAreaGraphy(girderline, rect) Then
                                                        If IsLineOverAreaGraphy(endLine, rect) Then
                                                            endCrossGirder.Add(elem)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Else
                                        If curHeight > dHeight Then
                                            If Not IsLineOverAreaGraphy(girderline, rect) Then
                                                If IsOnObjPath(rect, fin) Then
                                                    endCrossGirder.Add(elem)
                                                End If
                                            End If
                                        Else
                                            If IsVisible(rect, fin) OrElse IsOnObjPath(rect, fin) Then
                                                If Math.Abs(curHeight - interUpHeight) < PRECISION Then
                                                    isBreakEnd = True
                                                Else
                                                    endCrossGirder.Add(elem)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                ' Once both ends are broken, no later crossing girder can change
                                ' the result, so the loop stops.
                                If isBreakBeg Then
                                    If isBreakEnd Then
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Next

            ' Kept lines are appended start side first, and ReDim grows the array by one each
            ' time: Nothing becomes length 1, and length 1 becomes length 2. If both ends are kept
            ' on the same line, that line appears twice; if both ends are broken, the result is
            ' Nothing.
            If Not isBreakBeg Then
                If returnLine Is Nothing Then
                    ReDim returnLine(0)
                Else
                    ReDim Preserve returnLine(returnLine.Length)
                End If
                returnLine(returnLine.Length - 1) = begLine
            End If

            If Not isBreakEnd Then
                If returnLine Is Nothing Then
                    ReDim returnLine(0)
                Else
                    ReDim Preserve returnLine(returnLine.Length)
                End If
                returnLine(returnLine.Length - 1) = endLine
            End If
        End If
        Return returnLine
    End Function

    ''' <summary>
    ''' 根据梁的实体来计算梁侧面做法 
    ''' </summary>
    ''' <param name="girder"></param>
    ''' <param name="isSubBoard"></param>
    ''' <param name="colCrossFloor"></param>
    ''' <param name="xs"></param>
    ''' <param name="colCrossPole"></param>
    ''' <param name="colCrossTwall"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetGirderDTAreaByEntity(ByVal girder As Element, ByVal isSubBoard As Boolean, ByVal colCrossFloor As Collection, ByVal xs As Double, ByVal colCrossPole As Collection, ByVal colCrossTwall As Collection, ByVal dtLines As GraphicsBlock(), ByVal endCrossGirder As Collection, ByRef col3DCheckId As Collection, ByVal colCrossYZL As Collection, ByVal colCrossYZQ As Collection, ByVal colCrossYZB As Collection, ByVal colCrossYZZ As Collection) As Double
        ' No side lines means there is nothing to finish, so the area is 0 before any Revit
        ' lookup.
        If dtLines Is Nothing OrElse dtLines.Count = 0 Then Return 0

        Dim curArea As Double = 0
        Dim girderWidth As Double = 0
        Dim girderHeight As Double = 0
        ' girderWidth is the first output of GetGriderHeight and is the factor each side line's
        ' length is multiplied by. Nothing is passed for the application argument here.
        GetGriderHeight(m_doc, girder, girderWidth, girderHeight, Nothing)
        Dim beamheight = 0.0
        Dim beambottom = 0.0
        ' beamheight and beambottom go to IsCross second-first, matching the order used in
        ' GetNeedCalcDTLines.
        GetQFAbsoluteUDHeight(m_doc, m_app, girder, beamheight, beambottom)
        '获取检查梁的包围盒
        Dim rect = ConstructGirderAreaObj(girder)
        '生成跟梁相交的墙柱的包围盒集合

        Dim colGirderJoin = GetGirderDTPoleWallGirderAreaParam(girder, colCrossPole, endCrossGirder, colCrossTwall, colCrossYZL, colCrossYZQ, colCrossYZB, colCrossYZZ)
        ' Layer names are keyed by the name itself, except the first, which uses a fixed key.
        ' Collection.Add throws ArgumentException on a duplicate key, so these returned names must
        ' differ from each other and from that fixed key.
        Dim colBeamLayer As New Collection
        colBeamLayer.Add(ReturnGirderSideLayerName, "tj_梁边标注")
        colBeamLayer.Add(ReturnLayerSwitchGraphy, ReturnLayerSwitchGraphy)
        colBeamLayer.Add(ReturnGirderContentLayerName, ReturnGirderContentLayerName)
        colBeamLayer.Add(ReturnGirderAxisLayerName, ReturnGirderAxisLayerName)
        colBeamLayer.Add(ReturnGirderBorderLayerName, ReturnGirderBorderLayerName)
        colBeamLayer.Add(ReturnGirderDashLayerName, ReturnGirderDashLayerName)
        colBeamLayer.Add(ReturnDoorWindowPerspective, ReturnDoorWindowPerspective)
        colBeamLayer.Add(ReturnBeamDashLayer, ReturnBeamDashLayer)
        colBeamLayer.Add(ReturnDoorHoleLayer, ReturnDoorHoleLayer)
        colBeamLayer.Add(ReturnSysBalconyReplace, ReturnSysBalconyReplace)
        colBeamLayer.Add(ReturnBalconyReplace, ReturnBalconyReplace)
        colBeamLayer.Add(ReturnBalconyHole, ReturnBalconyHole)
        colBeamLayer.Add(ReturnBuildingCode, ReturnBuildingCode)
        ' colBeamLayer2 holds the same layer name twice, once under "0" and once under its own
        ' name; Add would throw if that name were "0".
        Dim colBeamLayer2 As New Collection
        colBeamLayer2.Add(ReturnDaoHanDuanLayerName, "0")
        colBeamLayer2.Add(ReturnDaoHanDuanLayerName, ReturnDaoHanDuanLayerName)



        ' Each line first adds its full length times girderWidth, and the deductions below
        ' subtract the covered pieces. For example, a line of length 5000 with girderWidth 600
        ' adds 3,000,000.
        For Each dtLine As CadGraphy In dtLines
            curArea += dtLine.CalcLen * girderWidth

            Dim collevelline As Collection = Nothing
            ' GetLevelLineGraphy gathers level lines of the joining and crossing members along
            ' this side line, and OrderLineGraphysByElevation groups them into collections. A
            ' Nothing result skips the deductions but keeps the line's full area.
            Dim combinList = GetLevelLineGraphy(girder, True, xs, dtLine, colGirderJoin, colCrossFloor, collevelline, False)
            Dim returnList = OrderLineGraphysByElevation(combinList)
            If returnList Is Nothing Then Continue For


            For Each col As Collection In returnList
                If col.Count = 0 Then Continue For
                Dim doorwindowCollection As New Collection

                ' Each LevelLineGraphy is flattened into four consecutive entries: line, upheight,
                ' downheight and element id. This is the layout GetOrderObjParamWithoutRepeat
                ' reads.
                For Each item In col
                    Dim info = CType(item, LevelLineGraphy)
                    doorwindowCollection.Add(info.lineGraphy)
                    doorwindowCollection.Add(info.upheight)
                    doorwindowCollection.Add(info.downheight)
                    doorwindowCollection.Add(info.elem.Id.IntegerValue)
                Next

                Dim colResult As Collection = Nothing
                ' colResult comes back as the same four-entry records, walked below with 1-based
                ' indexes i to i+3.
                GetOrderObjParamWithoutRepeat(dtLine, colBeamLayer, colBeamLayer2, doorwindowCollection, colResult)
                If colResult Is Nothing OrElse colResult.Count <= 0 Then Continue For

                For i As Integer = 1 To colResult.Count Step 4
                    ' Records with id 0, or whose element has no component class name, are skipped
                    ' without any deduction.
                    If colResult(i + 3) = 0 Then Continue For
                    Dim strCategoryName As String = GetComponentClassName(m_doc.GetElement(New ElementId(CInt(colResult(i + 3)))), m_doc)
                    If strCategoryName = "" Then Continue For
                    Dim interSectHeight As Integer = 0
                    ' Only members that overlap the girder's height range are deducted.
                    ' interSectHeight is an Integer, so the overlap is held as a whole number.
                    If IsCross(beambottom, beamheight, CInt(colResult(i + 1)), CInt(colResult(i + 2)), interSectHeight) Then
                        Dim layernumer As Integer = interSectHeight
                        ' For a board whose two heights differ by more than 1000, the ply from its
                        ' type replaces the overlap as the multiplier.
                        If strCategoryName = ReturnComponentName(ComponentNames.Board) AndAlso System.Math.Abs(colResult(i + 1) - colResult(i + 2)) > 1000 Then
                            layernumer = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(CInt(colResult(i + 3)))))
                        End If
                        ' For example, a covered piece of length 1200 with overlap 300 removes
                        ' 360,000, leaving 2,640,000 of the 3,000,000 added above.
                        curArea -= CType(colResult(i), GraphicsBlock).CalcLen * layernumer
                        ' Each deducting element is recorded once in col3DCheckId, keyed by its id
                        ' string. The caller must pass a collection, because Contains is called on
                        ' it directly.
                        If Not col3DCheckId.Contains(colResult(i + 3).ToString) Then
                            col3DCheckId.Add(colResult(i + 3), colResult(i + 3).ToString)

                        End If

                    End If
                Next
            Next

        Next
        ' Deductions can exceed the added area, so a negative total is clamped to 0.
        If curArea < 0 Then curArea = 0
        Return curArea
    End Function


End Class
