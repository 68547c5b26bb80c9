' Works out formwork quantities for wall faces in two ways: beam-side areas per wall, and pole
' faces as an area or as a volume using a thickness. Each routine reads the selected rule names to
' decide which deductions apply. It fills per-segment measurements through Getgirder, GetPole1 or
' GetPole, using the class's shared element collections. It then adds one term per segment to a
' result in m² (or m³) and to a readable formula string. Last, it passes the collected check ids
' to GetDedectionsCheckContent so the deduction check content is attached to calcResult.
Imports Autodesk.Revit.DB
Imports CADLib
Imports CptLib
Imports CptLib.Model
Imports CPTCalc.CalcBase
Imports ComponentLib
Imports GraphicsMathLib
Imports Visibility
Imports CPTCalc.ConfigDataIniFunc
Imports Func
Imports LockClass
Imports TJReportData
Imports CPTCalc.BrisaRixDecorateClass
Imports CPTCalc.ElevationCalcClass
Imports CPTCalc.GirderClass
Imports ProjectXmlAndImge
Imports System.Windows.Forms


Partial Public Class BrisaRixClass
    Inherits BrisaRixDecorateBase

    ''' <summary>
    ''' Handed unchanged to Getgirder for every wall processed by the beam-area calculation.
    ''' </summary>
    Private colTwall As Collection
    Private colWall As Collection
    ''' <summary>
    ''' Given to GetPole1/GetPole as the floor list only when an outer-wall rule is selected;
    ''' otherwise Nothing is passed in its place.
    ''' </summary>
    Private colFloor As Collection
    ''' <summary>
    ''' Passed straight to the pole routines, but to Getgirder only when the wall-pole rule is
    ''' selected.
    ''' </summary>
    Private colPole As Collection
    Private colMCD As Collection
    ''' <summary>
    ''' Passed as the girder list to the pole routines only under the ring-beam-top rule, and always
    ''' passed to Getgirder.
    ''' </summary>
    Private colGirder As Collection


#Region "设计阻燃铝塑复合模板 工程量计算"

    ''' <summary>
    ''' 计算墙梁面积
    ''' </summary>
    ''' <param name="wallList"></param>
    ''' <param name="colWallParam"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="boardPly"></param>
    ''' <param name="qm3DCheckIdClass"></param>
    ''' <param name="result"></param>
    ''' <param name="formula"></param>
    Private Sub CalcQWallGirderBrisaRixVol(
       wallList As List(Of Autodesk.Revit.DB.Wall), colWallParam As Collection,
        isRect As Boolean, arrRule As ArrayList,
        boardPly() As Double, qm3DCheckIdClass As QM3DCheckIdClass,
        ByRef calcResult As CalcResult,
       ByRef result As Double, ByRef formula As String, ByVal countItem As String)
        ' Each flag below is set from one or more rule names and later decides whether its
        ' measurement array feeds a term; a cleared flag makes that deduction zero rather than
        ' skipping the segment.
        Dim PoleCount As Boolean = False
        Dim colPoleEntry As Collection = Nothing
        Dim InGirderCount As Boolean = False
        Dim girderCount As Boolean = False
        Dim CFcount As Boolean = False
        Dim isCalcTwall As Boolean = False
        ' Keyed by the id's string so an id that appears in several source lists is stored once;
        ' Getgirder also receives this collection, and it ends up in GetDedectionsCheckContent.
        Dim checkTempColl As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("墙户内柱立面") Then
                PoleCount = True
                ' colPoleEntry stays Nothing unless this rule is present, so Getgirder sees pole
                ' data only when pole deductions are wanted.
                colPoleEntry = colPole
                ''先获取当前层的柱子 墙高处理使用
                For Each iPt As Integer In qm3DCheckIdClass.colPole
                    If Not checkTempColl.Contains(iPt.ToString) Then
                        checkTempColl.Add(iPt, iPt.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("墙内梁立面") Then
                InGirderCount = True
                For Each iPt As Integer In qm3DCheckIdClass.colWall
                    If Not checkTempColl.Contains(iPt.ToString) Then
                        checkTempColl.Add(iPt, iPt.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("墙面外立面") OrElse arrRule.Contains("其他墙面外立面") Then
                isCalcTwall = True
                For Each iPt As Integer In qm3DCheckIdClass.colBoard
                    If Not checkTempColl.Contains(iPt.ToString) Then
                        checkTempColl.Add(iPt, iPt.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("墙面管槽下立面") Then
                For Each iPt As Integer In qm3DCheckIdClass.colMCD
                    If Not checkTempColl.Contains(iPt.ToString) Then
                        checkTempColl.Add(iPt, iPt.ToString)
                    End If
                Next
            End If
            ' Ring-beam rules add no ids to the check list; they only switch on the gddy and
            ' qtgdzy deductions below.
            If arrRule.Contains("圈梁上立面") OrElse arrRule.Contains("圈梁下立面") Then
                CFcount = True
            End If
            If arrRule.Contains("梁侧立模面积") OrElse arrRule.Contains("梁跨过面积") Then
                girderCount = True
                For Each iPt As Integer In qm3DCheckIdClass.colgirder
                    If Not checkTempColl.Contains(iPt.ToString) Then
                        checkTempColl.Add(iPt, iPt.ToString)
                    End If
                Next
            End If
        End If
        ' Indexed by wall position, each slot holding a per-segment inner array filled by
        ' Getgirder; with 0 To Count there is one spare slot, and skipped walls leave their slot
        ' Nothing, which the summing loop tests for.
        Dim heightTop(0 To wallList.Count)() As Integer
        Dim heightBottom(0 To wallList.Count)() As Integer
        Dim girderWidth(0 To wallList.Count)() As Double
        Dim L(0 To wallList.Count)() As Integer
        Dim Lc(0 To wallList.Count)() As Double
        Dim gdzy(0 To wallList.Count)() As Double
        Dim gddy(0 To wallList.Count)() As Double
        Dim qtgdzy(0 To wallList.Count)() As Double
        Dim hah5(0 To wallList.Count)() As Double
        ' Starts as Nothing, and the same reference is handed to Getgirder for every wall.
        Dim dkstLevel As Collection = Nothing
        If wallList IsNot Nothing AndAlso wallList.Count > 0 Then
            For j As Integer = 0 To wallList.Count - 1
                Dim curWall As Wall = wallList.Item(j)
                If curWall IsNot Nothing Then
                    Dim wallbaowen As CadLib.GraphicsBlock = Nothing
                    If colWallParam IsNot Nothing AndAlso colWallParam.Count > 0 Then
                        ' When colWallParam has entries, walls missing from it are skipped; when
                        ' it is Nothing or empty, wallbaowen stays Nothing and Getgirder is never
                        ' called, so the result gets no terms.
                        If Not colWallParam.Contains(curWall.Id.IntegerValue) Then Continue For
                        Dim matchWall As Collection = colWallParam(CStr(curWall.Id.IntegerValue))
                        If matchWall IsNot Nothing AndAlso matchWall.Count > 0 Then
                            ' Collection is one-based, so this reads the second stored item, which
                            ' is cast to the wall's GraphicsBlock.
                            wallbaowen = matchWall(2)
                        End If
                    End If
                    If wallbaowen IsNot Nothing Then
                        Getgirder(colGirder, colPoleEntry, colTwall,
                              wallbaowen, curWall, heightTop(j), heightBottom(j), girderWidth(j),
                              L(j), Lc(j), gdzy(j), gddy(j), qtgdzy(j), hah5(j),
                              dkstLevel, checkTempColl, countItem)
                    End If
                End If
            Next
        End If
        If wallList IsNot Nothing AndAlso wallList.Count > 0 Then
            For i As Integer = 0 To wallList.Count - 1
                ' Under a beam rule the beam width is added to the height factor, and segments are
                ' counted from girderWidth(i) rather than heightTop(i).
                If girderCount Then ''前提梁中
                    If girderWidth IsNot Nothing AndAlso girderWidth.Length > 0 Then
                        If girderWidth(i) IsNot Nothing Then
                            For j As Integer = 0 To girderWidth(i).Length - 1
                                ' Heights are in millimetres, and the difference is taken per
                                ' segment j, so heightTop(i) and heightBottom(i) must have at
                                ' least as many entries as the array that drives the loop.
                                Dim girderRoomBK As Integer = heightTop(i)(j) - heightBottom(i)(j)
                                Dim girderBoardBK As Double = 0.0
                                If isCalcTwall Then '当前楼需要外立面
                                    ' boardPly is indexed by wall position, so it needs an entry
                                    ' for every wall index that reaches this line.
                                    girderBoardBK = boardPly(i)
                                    '墙面外立面应该直接减掉楼板
                                End If
                                Dim hah5Coll As Double = 0
                                If PoleCount Then
                                    hah5Coll = Lc(i)(j)
                                End If
                                Dim hah7 As Double = 0.0
                                If InGirderCount Then
                                    hah7 = gdzy(i)(j)
                                End If
                                Dim dadsk1 As Double = 0.0
                                Dim dadsk2 As Double = 0.0
                                If CFcount Then
                                    dadsk1 = gddy(i)(j)
                                    ' Only in the beam branch does the area deduction also include
                                    ' hah5; the other branches use qtgdzy alone.
                                    dadsk2 = qtgdzy(i)(j) + hah5(i)(j)
                                End If
                                ' The formula shows lengths in metres and the area deduction
                                ' divided by 1000 twice, so it reads as m² like the result.
                                formula = formula & " + " & "(" & CTDbl(girderWidth(i)(j) / 1000) &
                                "+" & CTDbl(girderRoomBK / 1000) &
                                "-" & CTDbl(girderBoardBK / 1000) & ")" ''因为梁闭环多加最下层
                                formula = formula & "×" & "(" & CTDbl(L(i)(j) / 1000) &
                                "-(" & CTDbl(hah5Coll / 1000) & ")" &
                                "-(" & CTDbl(hah7 / 1000) & ")" &
                                "-(" & CTDbl(dadsk1 / 1000) & ")" &
                                ")-(" & CTDbl(dadsk2 / 1000 / 1000) & ")"
                                ' Example: width 200, height span 3000, board 120, L 6000, Lc 400
                                ' and the rest 0 give 3080×5600/1e6 = 17.248; a dadsk2 of 500000
                                ' mm² then takes off 0.5, leaving 16.748 m².
                                result += (girderWidth(i)(j) + girderRoomBK - girderBoardBK) *
                                          (L(i)(j) - hah5Coll - hah7 - dadsk1) / 1000 / 1000 - dadsk2 / 1000 / 1000
                            Next
                        End If
                    ElseIf heightTop IsNot Nothing AndAlso heightTop.Length > 0 AndAlso heightTop(i) IsNot Nothing Then
                        For j As Integer = 0 To heightTop(i).Length - 1
                            Dim girderRoomBK As Integer = heightTop(i)(j) - heightBottom(i)(j)
                            Dim girderBoardBK As Double = 0.0
                            If isCalcTwall Then '当前楼需要外立面
                                girderBoardBK = boardPly(i)
                                '墙面外立面应该直接减掉楼板
                            End If
                            Dim hah5Coll As Double = 0
                            If PoleCount Then
                                hah5Coll = Lc(i)(j)
                            End If
                            Dim hah7 As Double = 0.0
                            If InGirderCount Then
                                hah7 = gdzy(i)(j)
                            End If
                            Dim dadsk1 As Double = 0.0
                            Dim dadsk2 As Double = 0.0
                            If CFcount Then
                                dadsk1 = gddy(i)(j)
                                dadsk2 = qtgdzy(i)(j)
                            End If
                            formula = formula & " +" &
                            "(" & CTDbl(girderRoomBK / 1000) &
                            "-" & CTDbl(girderBoardBK / 1000) & ")"
                            formula = formula & "×" & "(" & CTDbl(L(i)(j) / 1000) &
                            "-(" & CTDbl(hah5Coll / 1000) & ")" &
                            "-(" & CTDbl(hah7 / 1000) & ")" &
                            "-(" & CTDbl(dadsk1 / 1000) & ")" &
                            ")-(" & CTDbl(dadsk2 / 1000 / 1000) & ")"
                            ' Same term without the beam width: (span − board) × (length after
                            ' deductions) in m², less the area deduction.
                            result += (girderRoomBK - girderBoardBK) *
                                      (L(i)(j) - hah5Coll - hah7 - dadsk1) / 1000 / 1000 - dadsk2 / 1000 / 1000
                        Next
                    End If
                Else '不加梁面积
                    ' With no beam rule every wall still contributes its height-span terms
                    ' whenever Getgirder filled heightTop(i).
                    If heightTop IsNot Nothing AndAlso heightTop.Length > 0 AndAlso heightTop(i) IsNot Nothing Then
                        For j As Integer = 0 To heightTop(i).Length - 1
                            Dim girderRoomBK As Integer = heightTop(i)(j) - heightBottom(i)(j)
                            Dim girderBoardBK As Double = 0.0
                            If isCalcTwall Then '当前楼需要外立面
                                girderBoardBK = boardPly(i)
                                '墙面外立面应该直接减掉楼板
                            End If
                            Dim hah5Coll As Double = 0
                            If PoleCount Then
                                hah5Coll = Lc(i)(j)
                            End If
                            Dim hah7 As Double = 0.0
                            If InGirderCount Then
                                hah7 = gdzy(i)(j)
                            End If
                            Dim dadsk1 As Double = 0.0
                            Dim dadsk2 As Double = 0.0
                            If CFcount Then
                                dadsk1 = gddy(i)(j)
                                dadsk2 = qtgdzy(i)(j)
                            End If
                            formula = formula & " +" &
                            "(" & CTDbl(girderRoomBK / 1000) &
                            "-" & CTDbl(girderBoardBK / 1000) & ")"
                            formula = formula & "×" & "(" & CTDbl(L(i)(j) / 1000) &
                            "-(" & CTDbl(hah5Coll / 1000) & ")" &
                            "-(" & CTDbl(hah7 / 1000) & ")" &
                            "-(" & CTDbl(dadsk1 / 1000) & ")" &
                            ")-(" & CTDbl(dadsk2 / 1000 / 1000) & ")"
                            ' The length deductions reduce only the length factor, and the
                            ' area dadsk2 is taken off the product. A deduction larger than L
                            ' makes the term negative.
                            result += (girderRoomBK - girderBoardBK) *
                                      (L(i)(j) - hah5Coll - hah7 - dadsk1) / 1000 / 1000 - dadsk2 / 1000 / 1000
                        Next
                    End If
                End If
            Next
        End If
        ' Drops only the first character of the accumulated text, which is the leading space of
        ' the first separator.
        If formula.Length > 0 Then
            formula = formula.Substring(1, formula.Length - 1)
        End If
        ''表示不在计算范围内
        If Not isRect Then
            formula = ""
            result = 0
        End If
        ' Runs whatever the result, so the deduction check content is attached to calcResult even
        ' when the quantity was zeroed.
        GetDedectionsCheckContent(curEle, checkTempColl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''为保证原来逻辑不变，调用新算法重写方法
    ''' <summary>
    ''' 计算柱面积
    ''' </summary>
    ''' <param name="wallList"></param>
    ''' <param name="colWallParam"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="qm3DCheckIdClass"></param>
    Private Sub CalcQWallPoleBrisaRixArea(brisarixObj As CadLib.GraphicsBlock, wallList As List(Of Autodesk.Revit.DB.Wall), colWallParam As Collection,
            isRect As Boolean,
            arrRule As ArrayList,
            poleLen() As Double,
            qm3DCheckIdClass As QM3DCheckIdClass,
            girderCondition As Double,
            DedMcmPRECISION As Double,
            ByRef calcResult As CalcResult,
            ByVal countItem As String)
        ' flist and protate stay Nothing unless their rules are selected, which switches off the
        ' floor and ring-beam handling inside GetPole1.
        Dim flist As Collection = Nothing
        Dim protate As Collection = Nothing
        Dim checkTempColl As New Collection
        If arrRule.Contains("其他墙面外立面") OrElse arrRule.Contains("墙面外立面") Then
            flist = colFloor
        End If
        If arrRule.Contains("圈梁上立面") Then
            protate = colGirder
        End If

        Dim nfaceLen As Double() = Nothing
        Dim nfacePtID1 As Integer() = Nothing
        Dim nfacePtID2 As Integer() = Nothing
        Dim nfaceArea As Double() = Nothing
        Dim nfaceSetinFloor As Boolean
        Dim nfaceFilterWall As Integer() = Nothing
        ' GetPole1 handles all walls at once and fills flat parallel arrays, one entry per pole
        ' face; brisarixObj is passed in two argument positions.
        GetPole1(colPole, wallList, DedMcmPRECISION, flist, protate, girderCondition, brisarixObj, curEle, brisarixObj, nfaceLen, nfacePtID1, nfacePtID2, nfaceArea, nfaceSetinFloor, nfaceFilterWall, checkTempColl)
        ' Leaving here skips GetDedectionsCheckContent as well, so calcResult gets neither a term
        ' nor check content when no faces come back.
        If nfaceLen Is Nothing OrElse nfaceLen.Length = 0 Then Exit Sub

        For i As Integer = 0 To nfaceLen.Length - 1
            Dim girth As Double = nfaceLen(i)
            Dim ptID1 As Double = nfacePtID1(i)
            Dim ptID2 As Double = nfacePtID2(i)
            Dim area As Double = nfaceArea(i)
            ' Appends to whatever calcResult already holds rather than replacing it.
            calcResult.formula += " + " & CTDbl(girth / 1000) &
             "×" & "(" & CTDbl(ptID1 / 1000) & "-" & CTDbl(ptID2 / 1000) & ")" &
             "-(" & CTDbl(area / 1000 / 1000)
            ' Example: girth 1600, ptID1 3000, ptID2 100 and area 200000 give 1.6×2.9 − 0.2 = 4.44
            ' m²; the integer ids are widened to Double before subtracting.
            calcResult.result += girth * (ptID1 - ptID2) / 1000 / 1000 - area / 1000 / 1000
        Next

        ' Removes the leading space of the first " + " separator only.
        If calcResult.formula.Length > 0 Then
            calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
        End If

        ' Applied after the terms are built, so a non-rectangular case returns zero while still
        ' getting check content.
        If Not isRect Then
            calcResult.formula = ""
            calcResult.result = 0
        End If

        GetDedectionsCheckContent(curEle, checkTempColl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算柱体积
    ''' </summary>
    ''' <param name="wallList"></param>
    ''' <param name="colWallParam"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="qm3DCheckIdClass"></param>
    Private Sub CalcQWallPoleBrisaRixVol(brisarixObj As CadLib.GraphicsBlock, wallList As List(Of Autodesk.Revit.DB.Wall), colWallParam As Collection,
            isRect As Boolean, ply As Double,
            arrRule As ArrayList,
            poleLen() As Double,
            qm3DCheckIdClass As QM3DCheckIdClass,
            girderCondition As Double,
            DedMcmPRECISION As Double,
            ByRef calcResult As CalcResult,
            ByVal countItem As String)
        ' Same face collection and terms as the area routine; the sum is then scaled by the
        ' thickness ply.
        Dim flist As Collection = Nothing
        Dim protate As Collection = Nothing
        Dim checkTempColl As New Collection
        If arrRule.Contains("其他墙面外立面") OrElse arrRule.Contains("墙面外立面") Then
            flist = colFloor
        End If
        If arrRule.Contains("圈梁上立面") Then
            protate = colGirder
        End If

        Dim nfaceLen As Double() = Nothing
        Dim nfacePtID1 As Integer() = Nothing
        Dim nfacePtID2 As Integer() = Nothing
        Dim nfaceArea As Double() = Nothing
        Dim nfaceSetinFloor As Boolean
        Dim nfaceFilterWall As Integer() = Nothing
        GetPole1(colPole, wallList, DedMcmPRECISION, flist, protate, girderCondition, brisarixObj, curEle, brisarixObj, nfaceLen, nfacePtID1, nfacePtID2, nfaceArea, nfaceSetinFloor, nfaceFilterWall, checkTempColl)
        If nfaceLen Is Nothing OrElse nfaceLen.Length = 0 Then Exit Sub

        For i As Integer = 0 To nfaceLen.Length - 1
            Dim girth As Double = nfaceLen(i)
            Dim ptID1 As Double = nfacePtID1(i)
            Dim ptID2 As Double = nfacePtID2(i)
            Dim area As Double = nfaceArea(i)
            calcResult.formula += " + " & CTDbl(girth / 1000) &
             "×" & "(" & CTDbl(ptID1 / 1000) & "-" & CTDbl(ptID2 / 1000) & ")" &
             "-(" & CTDbl(area / 1000 / 1000)
            calcResult.result += girth * (ptID1 - ptID2) / 1000 / 1000 - area / 1000 / 1000
        Next

        If calcResult.formula.Length > 0 Then
            calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
        End If
        ' The whole sum is wrapped and multiplied by ply in metres; for example 4.44 m² with ply
        ' 15 gives 0.0666 m³.
        calcResult.formula = "(" & calcResult.formula & ")" & "×" & CTDbl(ply / 1000)
        calcResult.result = calcResult.result * ply / 1000

        ' Zeroing comes after the thickness scaling, so the scaling has no effect in this case.
        If Not isRect Then
            calcResult.formula = ""
            calcResult.result = 0
        End If

        GetDedectionsCheckContent(curEle, checkTempColl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


    ''' <summary>
    ''' Overload that works wall by wall through GetPole and writes the quantity into the ByRef
    ''' result and formula; calcResult receives only the check content.
    ''' </summary>
    Private Sub CalcQWallPoleBrisaRixVol(wallList As List(Of Autodesk.Revit.DB.Wall), colWallParam As Collection,
           isRect As Boolean,
           arrRule As ArrayList,
           poleLen() As Double, qm3DCheckIdClass As QM3DCheckIdClass,
           girderCondition As Double, ByRef calcResult As CalcResult,
           ByRef result As Double, ByRef formula As String, ByVal countItem As String)
        Dim flist As Collection = Nothing
        Dim protate As Collection = Nothing
        Dim checkTempColl As New Collection
        If arrRule.Contains("其他墙面外立面") OrElse arrRule.Contains("墙面外立面") Then
            flist = colFloor
        End If
        If arrRule.Contains("圈梁上立面") Then
            protate = colGirder
        End If
        ' One slot per wall position plus a spare one; walls that are skipped leave Nothing or
        ' False, and the summing loop ignores them.
        Dim nfaceLen(0 To wallList.Count)() As Double
        Dim nfacePtID1(0 To wallList.Count)() As Integer
        Dim nfacePtID2(0 To wallList.Count)() As Integer
        Dim nfaceArea(0 To wallList.Count)() As Double
        Dim nfaceSetinFloor(0 To wallList.Count) As Boolean
        ' Unlike the other arrays, the whole of nfaceFilterWall is passed on each GetPole call, so
        ' its contents are shared across all walls.
        Dim nfaceFilterWall(0 To wallList.Count) As Integer
        If wallList IsNot Nothing AndAlso wallList.Count > 0 Then
            For j As Integer = 0 To wallList.Count - 1
                Dim curWall As Wall = wallList.Item(j)
                If curWall IsNot Nothing Then
                    Dim wallbaowen As CadLib.GraphicsBlock = Nothing
                    If colWallParam IsNot Nothing AndAlso colWallParam.Count > 0 Then
                        ' As in the beam routine, an empty or missing colWallParam means no wall
                        ' gets a block and GetPole is never called.
                        If Not colWallParam.Contains(curWall.Id.IntegerValue) Then Continue For
                        Dim matchWall As Collection = colWallParam(CStr(curWall.Id.IntegerValue))
                        If matchWall IsNot Nothing AndAlso matchWall.Count > 0 Then
                            wallbaowen = matchWall(2)
                        End If
                    End If
                    If wallbaowen IsNot Nothing Then
                        ' Takes its block and graphics from curEle and CurGraphy, and its
                        ' wall-specific outputs land in slot j.
                        GetPole(colPole, flist, protate, girderCondition, wallbaowen, curEle, CurGraphy, curWall, nfaceLen(j), nfacePtID1(j), nfacePtID2(j), nfaceArea(j), nfaceSetinFloor(j), nfaceFilterWall, checkTempColl)
                    End If
                End If
            Next
        End If

        If wallList IsNot Nothing AndAlso wallList.Count > 0 Then
            For j As Integer = 0 To wallList.Count - 1
                ' Only walls that GetPole flagged through nfaceSetinFloor contribute terms; the
                ' rest are left out even if they have face data.
                If nfaceSetinFloor(j) Then
                    If nfaceLen(j) IsNot Nothing AndAlso nfaceLen(j).Length > 0 Then
                        For i As Integer = 0 To nfaceLen(j).Length - 1
                            Dim girth As Double = nfaceLen(j)(i)
                            Dim ptID1 As Double = nfacePtID1(j)(i)
                            Dim ptID2 As Double = nfacePtID2(j)(i)
                            Dim area As Double = nfaceArea(j)(i)
                            formula += " + " & CTDbl(girth / 1000) &
                                "×" & "(" & CTDbl(ptID1 / 1000) & "-" & CTDbl(ptID2 / 1000) & ")" &
                                "-(" & CTDbl(area / 1000 / 1000)
                            ' Same per-face term as the area routine: girth × (ptID1 − ptID2) in
                            ' m², less the face's deducted area.
                            result += girth * (ptID1 - ptID2) / 1000 / 1000 - area / 1000 / 1000
                        Next
                    End If
                End If
            Next
        End If

        ' Removes only the first character, the space before the first "+".
        If formula.Length > 0 Then
            formula = formula.Substring(1, formula.Length - 1)
        End If

        ' Clears the quantity after the loop but still lets the check content below run.
        If Not isRect Then
            formula = ""
            result = 0
        End If

        ' Attaches the ids gathered by GetPole to calcResult, separate from the quantity returned
        ' through result and formula.
        GetDedectionsCheckContent(curEle, checkTempColl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
#End Region

End Class
