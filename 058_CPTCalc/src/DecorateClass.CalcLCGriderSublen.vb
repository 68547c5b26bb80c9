' Measures how each crossing beam meets one girder. It splits the shared length into full-depth
' contact and partial-depth contact. The girder's area shape, center line and top/bottom heights
' are read once. Each crossing element whose class name is accepted is then intersected with the
' girder using ComponentMath.LineArea. Contacts that sit inside a pole, or that end on the
' crossing element's own end point, are dropped. Full-depth contacts add length to the ByRef
' counters and to five-item records in colLen. Partial contacts add length times the height above
' boardPly to CrossArea and to records in colArea. The ids of contributing elements are gathered
' in col3DCheckId.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices

Imports CadLib
Imports CadLib.CADCommonLib
Imports CadLib.NorviRenDataFactory

Imports CPTCalc.ModTempDataModule
Imports GraphicsMathLib
Imports ElevationLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Outputs come back through the ByRef arguments, so the caller reads the counters and
    ''' collections after the call.
    ''' </summary>
    Private Sub CalcLCGriderSublen(ByVal colCrossGirder As Collection, ByVal griderCal As GraphicsBlock, ByVal girderElem As Element,
                         ByVal width As Integer, ByVal height As Integer, ByVal boardPly As Integer,
                         ByRef Length As Integer, ByRef bigger As Integer, ByRef relater As Integer, ByRef CrossArea As Double,
                         ByVal Poleobjs() As GraphicsBlock, ByRef colLen As Collection, ByRef colArea As Collection,
                         ByRef col3DCheckId As Collection, Optional ByRef subGirder As Integer = 0, Optional ByRef subRelater As Integer = 0)

        ' colLen and colArea are replaced with new collections, and bigger and relater restart at
        ' zero. CrossArea, subGirder, subRelater and col3DCheckId keep the caller's values and are
        ' only added to.
        colLen = New Collection
        colArea = New Collection
        bigger = 0
        relater = 0

        Dim butInfoLen As New Collection

        Dim newGriderAreaObj As GraphicsBlock = Nothing
        Dim tBoardTop As Integer = 0
        Dim tBoardBottom As Integer = 0
        ' This area shape of the girder is the one tested against each crossing element with
        ' OverlayClass.IsOverGraphy.
        newGriderAreaObj = ConstructGirderAreaObj(girderElem)
        ' tBoardTop minus tBoardBottom gives this girder's depth, which is compared with each
        ' crossing element's depth further down.
        MemoryProperDataClass.GetGirderUDHeight(m_doc, girderElem, tBoardTop, tBoardBottom)
        Dim gridePt1 As New PointDouble
        Dim gridePt2 As New PointDouble
        ' gridePt1 and gridePt2 define the reference line for the GetPtToLine distances of each
        ' crossing element's end points.
        Dim copyCenterLine As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girderElem)
        copyCenterLine.GetBegEndPoint(gridePt1, gridePt2)


        ' A Nothing or empty collection leaves every output at its reset or incoming value.
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count <> 0 Then
            '然后从Id里找梁
            For Each elemCrossGirder As Element In colCrossGirder
                ' The girder itself may appear among the crossing elements and is skipped.
                If elemCrossGirder.Id = girderElem.Id Then Continue For

                Dim classname As String = MemoryProperDataClass.GetComponentClassName(elemCrossGirder, m_doc, "")
                ' Elements with any other class name are ignored.
                If classname = "框架梁" OrElse classname = "连系梁" OrElse classname = "LEFTLineCode" OrElse classname = "LEFTArcCode" Then
                    '连系梁
                    Dim copyCenterLine1 As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemCrossGirder)
                    Dim gridePt3 As New PointDouble
                    Dim gridePt4 As New PointDouble
                    ' gridePt3 and gridePt4 are the crossing element's end points, used later for
                    ' the GetPtToLine test.
                    copyCenterLine1.GetBegEndPoint(gridePt3, gridePt4)

                    Dim grider1 As GraphicsBlock = ConstructGirderAreaObj(elemCrossGirder)

                    ' Cleared so that items from a previous element cannot remain when LineArea
                    ' fills it again.
                    butInfoLen.Clear()
                    ' LineArea fills butInfoLen so that items 1 to 4 (1-based) hold x1, y1, x2, y2
                    ' of the contact segment. A result of zero or less skips the element.
                    If ComponentMath.LineArea(griderCal, grider1, butInfoLen) > 0 Then

                    Else
                        Continue For
                    End If

                    '获取一个线对象
                    Dim butinfoLine As GraphicsBlock = Nothing
                    ' A polyline girder gets a straight contact segment and an arc girder gets an
                    ' arc on its own circle. Any other type leaves butinfoLine as Nothing.
                    If TypeOf griderCal Is PolyLineBlock Then
                        butinfoLine = LayerObjectClass.ConstructGraphy(New PointDouble(butInfoLen(1), butInfoLen(2)), New PointDouble(butInfoLen(3), butInfoLen(4)))
                    ElseIf TypeOf griderCal Is ArcBlock Then
                        ' The center and radius come from the girder's bounding rectangle. The
                        ' angles of the two contact points, after CInt rounding, give the arc's
                        ' span.
                        Dim centerPt As PointDouble = ComponentMath.GetOriginPtByMbr(griderCal.DblMbr)
                        Dim radiu As Double = ComponentMath.GetRadiusByMbr(griderCal.DblMbr)
                        Dim ag1 As Double = ComponentMath.GetLineAngle(New PointDouble(CInt(butInfoLen(1)), CInt(butInfoLen(2))), centerPt)
                        Dim ag2 As Double = ComponentMath.GetLineAngle(New PointDouble(CInt(butInfoLen(3)), CInt(butInfoLen(4))), centerPt)
                        butinfoLine = LayerObjectClass.ConstructGraphy1(centerPt, radiu, ag1, ag2)

                    End If


                    If OverlayClass.IsOverGraphy(newGriderAreaObj, grider1) Then
                        If Poleobjs IsNot Nothing Then
                            Dim i As Integer = 0
                            ' If the loop ends without Exit For, i equals Poleobjs.Length. With 3
                            ' poles and a match at index 1, i stays 1 and the element is skipped.
                            ' With no match, i becomes 3 and processing goes on.
                            For i = 0 To Poleobjs.Length - 1
                                If LayerObjectClass.IsFullContain(Poleobjs(i), butinfoLine) Then
                                    Exit For
                                End If
                            Next
                            If i < Poleobjs.Length Then
                                Continue For
                            End If
                        End If


                        Dim copyCenterLine2 As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elemCrossGirder)
                        Dim gridePt11 As New PointDouble
                        Dim gridePt22 As New PointDouble
                        copyCenterLine2.GetBegEndPoint(gridePt11, gridePt22)

                        ' The second contact point is compared with both ends of the crossing
                        ' element's center line, and a match skips the element.
                        Dim checkPt As New PointDouble(butInfoLen(3), butInfoLen(4))
                        If ComponentMath.IsSamePoint(gridePt11, checkPt) OrElse ComponentMath.IsSamePoint(gridePt22, checkPt) Then
                            Continue For
                        End If

                        Dim tiWuTop As Integer = 0
                        Dim tiWuBot As Integer = 0

                        MemoryProperDataClass.GetGirderUDHeight(m_doc, elemCrossGirder, tiWuTop, tiWuBot)

                        ' Each depth is top minus bottom height. For example, 1200 minus 600 gives
                        ' 600.
                        Dim disUD As Double = tiWuTop - tiWuBot
                        Dim disUD1 As Double = tBoardTop - tBoardBottom

                        ' Both values are compared with width / 2. With a width of 300, both must
                        ' exceed 150 to take the GiZoLeftToRight branch.
                        Dim startPtod As Double = ComponentMath.GetPtToLine(gridePt1, gridePt2, gridePt3)
                        Dim endPtod As Double = ComponentMath.GetPtToLine(gridePt1, gridePt2, gridePt4)

                        Dim girderXS As Double = GriderClass.GetGirderXS(copyCenterLine2, elemCrossGirder)

                        Dim name As String = elemCrossGirder.Name
                        ' Depths equal within 0.01 count as the same girder height, so the whole
                        ' contact length is counted.
                        If Math.Abs(disUD - disUD1) < 0.01 Then '同梁编号

                            ' CalcDistance gives the length of the contact segment, stored as an
                            ' Integer.
                            Dim tmpLen As Integer = ComponentMath.CalcDistance(butInfoLen(1), butInfoLen(2), butInfoLen(3), butInfoLen(4))
                            relater = relater + tmpLen
                            CrossArea = CrossArea + 0

                            ' IsBigger sends each tmpLen to exactly one of bigger or subRelater.
                            If IsBigger(girderElem, elemCrossGirder) Then
                                bigger = bigger + tmpLen
                            End If
                            If Not IsBigger(girderElem, elemCrossGirder) Then
                                subRelater = subRelater + tmpLen
                            End If
                            '过左、中右。同距.过右、中左。同距
                            If startPtod > width / 2 And endPtod > width / 2 Then  '过左、中右。同距
                                ' Each colLen record is five items: position tag, length,
                                ' girderXS, name and decorated length. Readers must therefore step
                                ' through colLen in fives. Here the decorated length is tmpLen
                                ' only when IsHavaGirderDecorate(girderElem, curEle) holds;
                                ' otherwise it is 0.
                                colLen.Add(GiZoLeftToRight)
                                colLen.Add(tmpLen)
                                colLen.Add(girderXS)
                                colLen.Add(name)
                                If IsHavaGirderDecorate(girderElem, curEle) Then
                                    colLen.Add(tmpLen)
                                Else
                                    colLen.Add(0)
                                End If
                            Else
                                ' The CentToRight record always carries the full tmpLen as its
                                ' decorated length.
                                colLen.Add(CentToRight)
                                colLen.Add(tmpLen)
                                colLen.Add(girderXS)
                                colLen.Add(name)
                                colLen.Add(tmpLen)
                            End If
                            ' The key is the id as text, so an element already present from this
                            ' or an earlier call is not added again.
                            If col3DCheckId.Contains(elemCrossGirder.Id.IntegerValue.ToString) = False Then
                                col3DCheckId.Add(Item:=elemCrossGirder.Id.IntegerValue, Key:=elemCrossGirder.Id.IntegerValue.ToString)
                            End If


                        Else
                            '不同梁编号
                            Dim crossY As Integer = 0

                            '先求出跨立的长度
                            Dim isCrossed As Boolean = IsCross(tBoardTop, tBoardBottom, tiWuTop, tiWuBot, crossY)
                            ' If IsCross reports no overlap of the two height ranges, nothing is
                            ' recorded for this element.
                            If isCrossed Then
                                ' An overlap crossY equal to this girder's depth within 0.1 counts
                                ' as full containment. For example, a 500-deep girder with crossY
                                ' 500 takes this branch.
                                If Math.Abs(crossY - (tBoardTop - tBoardBottom)) < 0.1 Then  '包含
                                    Dim tmpLen As Integer = ComponentMath.CalcDistance(butInfoLen(1), butInfoLen(2), butInfoLen(3), butInfoLen(4))
                                    relater = relater + tmpLen

                                    CrossArea = CrossArea + 0

                                    ' Unlike the equal-depth branch, the length is added to
                                    ' bigger, subGirder and subRelater without an IsBigger test.
                                    bigger = bigger + tmpLen

                                    subGirder = subGirder + tmpLen '分层同编号
                                    subRelater = subRelater + tmpLen

                                    If startPtod > width / 2 And endPtod > width / 2 Then  '过左、中右。同距
                                        colLen.Add(GiZoLeftToRight)
                                        colLen.Add(tmpLen)
                                        colLen.Add(girderXS)
                                        colLen.Add(name)
                                        If IsHavaGirderDecorate(girderElem, curEle) Then
                                            colLen.Add(tmpLen)
                                        Else
                                            colLen.Add(0)
                                        End If
                                    Else
                                        colLen.Add(CentToRight)
                                        colLen.Add(tmpLen)
                                        colLen.Add(girderXS)
                                        colLen.Add(name)
                                        colLen.Add(tmpLen)
                                    End If
                                    If col3DCheckId.Contains(elemCrossGirder.Id.IntegerValue.ToString) = False Then
                                        col3DCheckId.Add(Item:=elemCrossGirder.Id.IntegerValue, Key:=elemCrossGirder.Id.IntegerValue.ToString)
                                    End If
                                Else              '部分跨立
                                    ' For a partial overlap the length is not added to relater; it
                                    ' counts only as area.
                                    Dim tmpLen As Integer = ComponentMath.CalcDistance(butInfoLen(1), butInfoLen(2), butInfoLen(3), butInfoLen(4))

                                    relater = relater + 0
                                    ' Only the part of crossY above boardPly counts. When crossY
                                    ' is at or below boardPly, nothing is added, recorded or added
                                    ' to col3DCheckId.
                                    If crossY <= boardPly Then
                                        CrossArea = CrossArea + tmpLen * 0
                                    Else
                                        ' Example: tmpLen 2400, crossY 500 and boardPly 120 give
                                        ' 2400 × 380 = 912000, which is added to CrossArea.
                                        CrossArea = CrossArea + tmpLen * (crossY - boardPly)
                                        Dim strName As String = ""

                                        If startPtod > width / 2 And endPtod > width / 2 Then  '过左、中右。同距
                                            colArea.Add(GiZoLeftToRight)
                                            colArea.Add(tmpLen * (crossY - boardPly))
                                            colArea.Add(girderXS)
                                            colArea.Add(name)
                                            '100*5+50*5
                                            If boardPly = 0 Then
                                                ' This is the text formula in thousandths. With the
                                                ' example numbers it is built from 2.4, 0.5 and 0.12
                                                ' as CTDbl renders them. The bracketed subtraction
                                                ' is left out when boardPly is 0.
                                                strName = CTDbl(tmpLen / 1000) & "x" & CTDbl(crossY / 1000)
                                            Else
                                                strName = CTDbl(tmpLen / 1000) & "x(" & CTDbl(crossY / 1000) & "-" & CTDbl(boardPly / 1000) & ")"
                                            End If
                                            colArea.Add(strName)

                                        Else
                                            ' Same five-item area record as above, but tagged
                                            ' CentToRight.
                                            colArea.Add(CentToRight)
                                            colArea.Add(tmpLen * (crossY - boardPly))
                                            colArea.Add(girderXS)
                                            colArea.Add(name)
                                            If boardPly = 0 Then
                                                strName = CTDbl(tmpLen / 1000) & "x" & CTDbl(crossY / 1000)
                                            Else
                                                strName = CTDbl(tmpLen / 1000) & "x(" & CTDbl(crossY / 1000) & "-" & CTDbl(boardPly / 1000) & ")"
                                            End If
                                            colArea.Add(strName)
                                        End If

                                        ' Only partial contacts with a positive counted height
                                        ' reach this point.
                                        If col3DCheckId.Contains(elemCrossGirder.Id.IntegerValue.ToString) = False Then
                                            col3DCheckId.Add(Item:=elemCrossGirder.Id.IntegerValue, Key:=elemCrossGirder.Id.IntegerValue.ToString)
                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

    End Sub

End Class
