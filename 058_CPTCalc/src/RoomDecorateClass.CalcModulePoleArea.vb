' Works out how much of a girder's calculation lines and area is taken up by columns and walls,
' and turns the result into a deduction record for each girder. GetGriderParam1 chooses up to two
' calculation lines for the girder. It calls CalcModulePoleArea to total the column and wall areas
' met along those lines and at the lower elevation limit, and adds the pole lengths found by
' CalcPoleLen. It then stores length, height, deduction area and a readable formula in a
' griderParam1 appended to the caller's list. CalcModulePoleArea adds into its ByRef totals
' without resetting them, so the caller decides their starting value. GetTPOverGirderWidth
' measures the offset between a parallel edge of an overlapping shape and the calculation line.
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CADLib
Imports CPTCalc.RoomSubfaceClass
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib
Imports LockClass
Imports RevitLib

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase
    Private Sub CalcModulePoleArea(curEle As Autodesk.Revit.DB.Element, elem As Autodesk.Revit.DB.Element, girderSideLine1 As CADLib.GraphicsBlock, girderSideLine2 As CADLib.GraphicsBlock, isAddBottom As Boolean, isAddTop As Boolean, colCrossKQZ As Collection, ByRef poleArea As Double, ByRef BottompoleArea As Double)
        ' A missing or empty pole collection returns at once and leaves both ByRef totals exactly
        ' as passed in.
        If colCrossKQZ Is Nothing OrElse colCrossKQZ.Count = 0 Then Exit Sub
        Dim curGripDownH As Integer = 0
        Dim curGripUpH As Integer = 0
        ' The first value returned lands in curGripDownH and the second in curGripUpH; together
        ' they bound the elevation band that poles are tested against.
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, curGripDownH, curGripUpH)
        Dim girderH As Double = 0.0#
        Dim girderdH As Double = 0.0#
        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, elem, girderH, girderdH, m_app)
        Dim boardUpH As Double = 0.0#
        Dim boardDownH As Double = 0.0#
        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, boardUpH, boardDownH)
        ' The upper band limit is replaced by the midpoint of the two board heights. The midpoint
        ' does not depend on which out argument received which height. Assigning to an Integer
        ' rounds it, so 100 and 251 give 175.5, which rounds to 176.
        curGripUpH = (boardDownH + boardUpH) / 2
        ' The girder's area shape becomes the host shape in the duplicate-free overlap at the end
        ' of this method.
        Dim GirderSetOffArea As CADLib.GraphicsBlock = ConstructGirderAreaObj(elem)
        Dim newColHostObj As New Collection
        ' The same array receives the result of both side overlays below, so each call's result
        ' must be consumed before the next call.
        Dim newColCrossObj As CADLib.GraphicsBlock() = Nothing

        Dim listOverObj As New Collection
        Dim girderSideLines As New Collection
        Dim GirderSetoFF As New Collection

        If colCrossKQZ IsNot Nothing AndAlso colCrossKQZ.Count > 0 Then
            For Each crossKQZ As Autodesk.Revit.DB.Element In colCrossKQZ
                Dim poleDownH As Integer = 0
                Dim poleUpH As Integer = 0
                ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, crossKQZ, poleUpH, poleDownH)
                Dim crossH As Double = 0.0#
                ' Only poles whose height range crosses the band contribute anything. IsCross
                ' fills crossH, which is then capped at the girder height.
                If BaseGraphy.IsCross(poleUpH, poleDownH, curGripUpH, curGripDownH, crossH) Then
                    If crossH > girderH Then
                        crossH = girderH
                    End If
                    Dim poleAreaGraphy As CADLib.GraphicsBlock = Nothing
                    ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, crossKQZ, poleAreaGraphy)
                    If poleAreaGraphy IsNot Nothing Then
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderSideLine1, poleAreaGraphy, newColCrossObj)
                        If newColCrossObj IsNot Nothing Then
                            For Each sideLine As CADLib.GraphicsBlock In newColCrossObj
                                Dim sideLevelGry As New LevelLineGraphy
                                sideLevelGry.lineGraphy = sideLine
                                sideLevelGry.upheight = poleUpH
                                sideLevelGry.downheight = poleDownH
                                sideLevelGry.elem = crossKQZ
                                GirderSetoFF.Add(sideLevelGry)
                            Next
                        End If
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderSideLine2, poleAreaGraphy, newColCrossObj)
                        If newColCrossObj IsNot Nothing Then
                            For Each sideLine As CADLib.GraphicsBlock In newColCrossObj
                                Dim sideLevelGry As New LevelLineGraphy
                                sideLevelGry.lineGraphy = sideLine
                                sideLevelGry.upheight = poleUpH
                                sideLevelGry.downheight = poleDownH
                                sideLevelGry.elem = crossKQZ
                                girderSideLines.Add(sideLevelGry)
                            Next
                        End If
                        ' The footprint is queued only when the pole's range covers curGripDownH,
                        ' with 0.00001 tolerance. For example, with curGripDownH 2800, a pole from
                        ' 0 to 3000 is queued and a pole from 2900 to 6000 is not.
                        If Not (poleDownH - curGripDownH > 0.00001) AndAlso Not (curGripDownH - poleUpH > 0.00001) Then
                            Dim poleOverObj As New OverObjClass
                            poleOverObj.obj = poleAreaGraphy
                            poleOverObj.id = crossKQZ.Id.IntegerValue
                            poleOverObj.upHeight = poleUpH
                            poleOverObj.downHeight = poleDownH
                            poleOverObj.priority = 5
                            listOverObj.Add(poleOverObj)
                        End If
                    End If
                End If
            Next
        End If

        ' Each group returned is itself a Collection of LevelLineGraphy.
        Dim LevellinSetOff As Collection = OrderLineGraphysByElevation(GirderSetoFF)

        If LevellinSetOff IsNot Nothing Then

            For Each ilineGraphys As Collection In LevellinSetOff
                If ilineGraphys.Count = 0 Then Continue For
                Dim setOfflineGraphys As New Collection
                ' Each piece is flattened into four consecutive slots: line, upper height, lower
                ' height, element id. GetOrderObjParamByPole takes this layout, minPars comes back
                ' in it, and the stride-4 indexing below depends on it.
                For Each ilineGraphy As Object In ilineGraphys
                    Dim ilevellinGry As LevelLineGraphy = CType(ilineGraphy, LevelLineGraphy)
                    setOfflineGraphys.Add(ilevellinGry.lineGraphy)
                    setOfflineGraphys.Add(ilevellinGry.upheight)
                    setOfflineGraphys.Add(ilevellinGry.downheight)
                    setOfflineGraphys.Add(ilevellinGry.elem.Id.IntegerValue)

                Next
                Dim minPars As Collection = Nothing
                GetOrderObjParamByPole(girderSideLine1, setOfflineGraphys, minPars)
                If minPars IsNot Nothing AndAlso minPars.Count > 0 Then
                    ' Slot i5 is the line, i5+1 the upper height, i5+2 the lower height and i5+3
                    ' the element id. Records with a DBNull or zero id are skipped because no
                    ' element can be looked up for them.
                    For i5 As Integer = 1 To minPars.Count Step 4
                        If IsDBNull(minPars.Item(i5 + 3)) OrElse minPars.Item(i5 + 3) = 0 Then Continue For

                        ' The CPT_Class_TAG parameter decides whether the piece counts at all.
                        Dim className1 As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(minPars.Item(i5 + 3)))), m_doc, "CPT_Class_TAG")
                        Dim ncross As Integer = 0
                        ' The area is the piece length times the integer vertical overlap with the
                        ' band. For example, a 400-long piece with 300 of overlap adds 120000 to
                        ' poleArea. Only the six column and wall class names listed below are
                        ' counted.
                        If BaseGraphy.IsCross(curGripUpH, curGripDownH, minPars.Item(i5 + 1), minPars.Item(i5 + 2), ncross) Then
                            Dim area = CType(minPars.Item(i5), GraphicsBlock).CalcLen() * ncross
                            If className1 = "矩形柱" OrElse className1 = "圆形柱" OrElse className1 = "异形柱" OrElse className1 = "剪力墙" OrElse className1 = "矩形墙垛" OrElse className1 = "圆弧形墙垛" Then
                                poleArea += area
                            End If
                        End If
                    Next
                End If
            Next
        End If
        LevellinSetOff = OrderLineGraphysByElevation(girderSideLines)
        If LevellinSetOff IsNot Nothing Then

            For Each LevelJinGryHigh As Collection In LevellinSetOff
                If LevelJinGryHigh.Count = 0 Then Continue For
                Dim LevelLine As New Collection
                For Each HighLineGry_ As Object In LevelJinGryHigh
                    Dim highLevellinGry As LevelLineGraphy = CType(HighLineGry_, LevelLineGraphy)
                    LevelLine.Add(highLevellinGry.lineGraphy)
                    LevelLine.Add(highLevellinGry.upheight)
                    LevelLine.Add(highLevellinGry.downheight)
                    LevelLine.Add(highLevellinGry.elem.Id.IntegerValue)

                Next
                Dim minPars As Collection = Nothing
                GetOrderObjParamByPole(girderSideLine2, LevelLine, minPars)
                If minPars IsNot Nothing AndAlso minPars.Count > 0 Then
                    For i5 As Integer = 1 To minPars.Count Step 4
                        If IsDBNull(minPars.Item(i5 + 3)) OrElse minPars.Item(i5 + 3) = 0 Then Continue For

                        Dim className1 As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(minPars.Item(i5 + 3)))), m_doc, "CPT_Class_TAG")
                        Dim ncross As Integer = 0
                        If BaseGraphy.IsCross(curGripUpH, curGripDownH, minPars.Item(i5 + 1), minPars.Item(i5 + 2), ncross) Then
                            Dim area = CType(minPars.Item(i5), GraphicsBlock).CalcLen() * ncross
                            If className1 = "矩形柱" OrElse className1 = "圆形柱" OrElse className1 = "异形柱" OrElse className1 = "剪力墙" OrElse className1 = "矩形墙垛" OrElse className1 = "圆弧形墙垛" Then
                                poleArea += area
                            End If
                        End If
                    Next
                End If
            Next
        End If

        ' The girder area is overlapped with the queued footprints so each column or wall area is
        ' taken once.
        If listOverObj.Count > 0 Then
            Dim gbClass As New OverObjClass
            gbClass.obj = GirderSetOffArea
            ' The host record carries curEle's id and the band limits.
            gbClass.id = curEle.Id.IntegerValue
            gbClass.upHeight = curGripUpH
            gbClass.downHeight = curGripDownH
            Dim GetNewColCross As Collection = Nothing
            GetOverObjWithoutRepeat(gbClass, listOverObj, GetNewColCross)
            If GetNewColCross IsNot Nothing AndAlso GetNewColCross.Count > 0 Then
                For i1 As Integer = 1 To GetNewColCross.Count
                    Dim cls As OverObjClass = CType(GetNewColCross.Item(i1), OverObjClass)
                    Dim className1 As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(cls.id)), m_doc, "CPT_Class_TAG")
                    If isAddBottom Then
                        ' AndAlso binds tighter than OrElse, so the test passes when curGripDownH
                        ' is strictly inside the pole range or equal, within 0.00001, to either
                        ' end. For example, with a band lower limit of 2800, a pole from 2800 to
                        ' 5800 counts by the equality test.
                        If curGripDownH > cls.downHeight AndAlso curGripDownH < cls.upHeight OrElse Math.Abs(curGripDownH - cls.downHeight) < 0.00001 OrElse Math.Abs(curGripDownH - cls.upHeight) < 0.00001 Then
                            If className1 = "矩形柱" OrElse className1 = "圆形柱" OrElse className1 = "异形柱" OrElse className1 = "剪力墙" OrElse className1 = "矩形墙垛" OrElse className1 = "圆弧形墙垛" Then
                                BottompoleArea += cls.obj.CalcArea
                            End If
                        End If

                    End If

                    ' The same containment test is applied to the upper band limit, feeding
                    ' poleArea. With both flags set, one footprint can count in both totals.
                    If isAddTop Then
                        If curGripUpH > cls.downHeight AndAlso curGripUpH < cls.upHeight OrElse Math.Abs(curGripUpH - cls.downHeight) < 0.00001 OrElse Math.Abs(curGripUpH - cls.upHeight) < 0.00001 Then

                            If className1 = "矩形柱" OrElse className1 = "圆形柱" OrElse className1 = "异形柱" OrElse className1 = "剪力墙" OrElse className1 = "矩形墙垛" OrElse className1 = "圆弧形墙垛" Then
                                poleArea += cls.obj.CalcArea
                            End If
                        End If
                    End If

                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' A girder gets a record in listGriderParam only when its net length and height pass the
    ''' checks further down; otherwise the list is left untouched.
    ''' </summary>
    Private Sub GetGriderParam1(colCrossPole As Collection,
                               colCrossGirder As Collection, boardElem As Autodesk.Revit.DB.Element, girderSideLineGraphys As CADLib.GraphicsBlock(), girderElem As Autodesk.Revit.DB.Element, calcAreaObj As CADLib.GraphicsBlock, griderCalcObj As CADLib.GraphicsBlock, toWallPLy As Double, ByRef listGriderParam As List(Of griderParam1))
        Dim curgriderParam As New griderParam1
        Dim newColCrossObj As CADLib.GraphicsBlock() = Nothing
        ' 梁
        Dim areaPoleSum As Double = 0
        '根据梁的几何关系 确定需要的审查边

        ' 根据梁的边 求出梁跟梁的交截面

        Dim girderSet As Collection = GetWallSideObj(girderElem, False)

        Dim firstLine As CADLib.GraphicsBlock = griderCalcObj
        Dim descendLine As CADLib.GraphicsBlock = Nothing

        Dim areaPoleLen As Integer = 0
        ' A second calculation line is made only when exactly two side lines exist. The side
        ' farther from griderCalcObj by absolute distance is chosen, and the calculation line is
        ' moved by that distance using that side's start point. Otherwise, or if every distance is
        ' 0, descendLine stays Nothing and only firstLine is measured.
        If girderSet IsNot Nothing AndAlso girderSet.Count = 2 Then
            Dim maxlen As Double = 0
            Dim maxGraphy As CADLib.GraphicsBlock = Nothing
            For Each girderlin1 As CADLib.GraphicsBlock In girderSet
                Dim dist As Double = Math.Abs(GetTwoObjDist(griderCalcObj, girderlin1))
                If dist > maxlen Then
                    maxGraphy = girderlin1
                    maxlen = dist
                End If
            Next
            If maxGraphy IsNot Nothing Then
                Dim beg As CADLib.PointDouble = Nothing
                Dim [end] As CADLib.PointDouble = Nothing
                maxGraphy.GetBegEndPoint(beg, [end])
                descendLine = GraphicsMathLib.LayerObjectClass.GetMoveObj(griderCalcObj, maxlen, beg)
            End If
        End If

        Dim BottomArea As Double = 0.0#

        ' With isAddBottom True and isAddTop False, the face overlap feeds only BottomArea, while
        ' side pieces feed areaPoleSum. Both totals start at 0 here.
        CalcModulePoleArea(curEle, girderElem, firstLine, descendLine, True, False, colCrossPole, areaPoleSum, BottomArea)

        If firstLine IsNot Nothing Then
            ' Pole lengths along each available line are summed into an Integer.
            areaPoleLen += CalcPoleLen(colCrossPole, girderElem, firstLine, calcAreaObj, newColCrossObj)
        End If
        If descendLine IsNot Nothing Then
            areaPoleLen += CalcPoleLen(colCrossPole, girderElem, descendLine, calcAreaObj, newColCrossObj)
        End If
        curgriderParam.poleArea = areaPoleSum
        curgriderParam.BottompoleArea = BottomArea
        Dim DArea As Double = 0

        Dim upheight As Integer = 0
        Dim downheight As Integer = 0
        Dim griderName As String = girderElem.Name.ToString
        griderName = ReplaceName(griderName)
        MemoryProperDataClass.GetGriderHeight(m_doc, girderElem, downheight, upheight, Nothing)


        ' The calculation line length is rounded to a whole number, so later differences and the
        ' formula use the rounded value.
        Dim len As Integer = CInt(griderCalcObj.CalcLen)
        Dim girderLocalXS As Double = 0
        Dim relaterDim As Integer = 0
        Dim areaCrossTW As Double = 0
        Dim griderArea As Double = 0
        Dim getTPOverGriderWidth As Double = 0
        Dim girderCrossLen As Double = 0
        CalcGriderSubParam1(colCrossGirder, griderCalcObj, girderElem,
                           girderSideLineGraphys,
                           girderLocalXS, griderArea, getTPOverGriderWidth, girderCrossLen, areaCrossTW, newColCrossObj)

        Dim myliftHeight As Double = GriderClass.GetGirderXS(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girderElem), girderElem)
        If Math.Abs(myliftHeight - 1.0#) < 0.00001 Then
            Dim qfabsudHeight As Double = 0.0#
            Dim qfH As Double = 0.0#
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, qfH, qfabsudHeight)
            Dim boardabsUHeight As Double = 0.0#
            Dim boardH As Double = 0.0#
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, boardH, boardabsUHeight)
            ' The height is the first board value minus the first QF value, rounded into an
            ' Integer. For example, 3000 minus 2700 gives 300.
            downheight = boardH - qfH
            girderLocalXS = 0
        Else


            Dim qfabsudHeight As Double = 0.0#
            Dim qfH As Double = 0.0#
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, qfH, qfabsudHeight)
            Dim boardabsUHeight As Double = 0.0#
            Dim boardH As Double = 0.0#
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, boardH, boardabsUHeight)
            downheight = boardH - qfH
            girderLocalXS = 0

        End If

        '增加龙骨高度大于0判断
        If Math.Abs(len - areaPoleLen) >= 0.1 AndAlso downheight >= 0 Then
            ' The record is built only when the rounded length differs from the pole length by at
            ' least 0.1 and the height is not negative.
            curgriderParam.len = len
            curgriderParam.poleLen = areaPoleLen
            curgriderParam.bigger = 0
            curgriderParam.relater = relaterDim
            curgriderParam.height = downheight

            ' The bottom area uses CurGraphy and the pole and girder collections, with 0 as the
            ' fifth argument.
            curgriderParam.bottomArea = GetGirderBottomArea(girderElem, griderCalcObj, CurGraphy, colCrossPole, colCrossGirder, 0, curgriderParam.girderArea)
            ' The deduction is the length left after poles, the overlap width and girder
            ' crossings, times the wall thickness. For example, (6000-800-200-300)*20 = 94000.
            DArea = ((len - areaPoleLen) - getTPOverGriderWidth - girderCrossLen) * toWallPLy
            curgriderParam.Ply = toWallPLy
            curgriderParam.DArea = DArea
            curgriderParam.griderxs = myliftHeight
            curgriderParam.boardPly = girderLocalXS
            curgriderParam.name = griderName
            curgriderParam.crossArea = areaCrossTW

            Dim formula As String = ""

            ' One of four formula shapes is chosen by whether pole length and overlap width are
            ' zero or positive. Negative values match none, and the formula stays empty. Values
            ' are divided by 1000, so the first case prints 6-0.8-0.3-0.2*0.02 for the example
            ' above.
            If areaPoleLen > 0 And getTPOverGriderWidth > 0.0# Then
                formula = "扣龙骨长度" & CTDbl(len / 1000) & "-" & CTDbl(areaPoleLen / 1000) & "-" & CTDbl(girderCrossLen / 1000) & "-" & CTDbl(getTPOverGriderWidth / 1000) & "*" & CTDbl(toWallPLy / 1000)
            ElseIf areaPoleLen > 0 And getTPOverGriderWidth = 0.0# Then
                formula = "扣龙骨长度" & CTDbl(len / 1000) & "-" & CTDbl(areaPoleLen / 1000) & "-" & CTDbl(girderCrossLen / 1000) & "*" & CTDbl(toWallPLy / 1000)
            ElseIf areaPoleLen = 0 And getTPOverGriderWidth > 0.0# Then
                formula = "扣龙骨长度" & CTDbl(len / 1000) & "-" & CTDbl(getTPOverGriderWidth / 1000) & "-" & CTDbl(girderCrossLen / 1000) & "*" & CTDbl(toWallPLy / 1000)
            ElseIf areaPoleLen = 0 And getTPOverGriderWidth = 0.0# Then
                formula = "扣龙骨长度" & CTDbl(len / 1000) & "-" & CTDbl(girderCrossLen / 1000) & "*" & CTDbl(toWallPLy / 1000)
            End If

            curgriderParam.strFormula = formula
            curgriderParam.griderCalcObj = griderCalcObj
            curgriderParam.id = girderElem.Id.IntegerValue
            listGriderParam.Add(curgriderParam)

        End If

    End Sub

    ''' <summary>
    ''' 获取与梁区域相交的几何中 平行于梁计算线的边到梁计算线的距离
    ''' </summary>
    Private Function GetTPOverGirderWidth(girderAreaGraphy As CADLib.GraphicsBlock, TPGraphy As CADLib.GraphicsBlock, girderCalcLine As CADLib.GraphicsBlock) As Double
        ' Any missing input gives a width of 0 rather than an exception.
        If girderAreaGraphy Is Nothing OrElse TPGraphy Is Nothing OrElse girderCalcLine Is Nothing Then Return 0.0#

        Dim TPOverGirderSideList As CADLib.GraphicsBlock() = Nothing
        ' TPGraphy is overlaid with the girder area, and only the resulting pieces are examined.
        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, TPGraphy, girderAreaGraphy, TPOverGirderSideList)
        If TPOverGirderSideList Is Nothing Then Return 0.0#
        For Each TPGraphy_ As CADLib.GraphicsBlock In TPOverGirderSideList
            If LayerObjectClass.IsParallelObj(TPGraphy_, girderCalcLine) Then
                Dim minElem As Double = BaseGraphy.GetTowObjDist(TPGraphy_, girderCalcLine)
                ' Parallel pieces closer than 10 to the calculation line are skipped. The first
                ' parallel piece at 10 or more decides the result, so pieces at 0 and 250 give
                ' 250. When several qualify, the overlay's ordering picks the one returned.
                If minElem < 10.0# Then Continue For
                Return minElem
            End If
        Next
        ' No parallel piece at 10 or more means a width of 0.
        Return 0.0#
    End Function
End Class
