' Computes wall-face quantities for the current wall element and writes each one as both formula
' text and a number into a CalcResult. Each method first reads the rule tokens in arrRule to
' decide which neighbouring element groups take part: constructional columns, fill and curtain
' walls, parapets, doors and windows, beams and floors. It merges the chosen groups pairwise with
' AddTwoCollection. Non-rectangular walls (isRectWall False) are handed whole to GetMQArea.
' Rectangular walls are priced as length × net height minus deductions. Lengths are divided by
' 1000 and areas by 1000×1000. The class members curEle, CurGraphy, height and the floor heights
' supply the element and its vertical limits.
Imports System.Math
Imports Autodesk.Revit.DB
Imports CptLib.Extensions
Imports CadLib
Imports CptLib
Imports ElevationLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 计算立面填充层面积
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcLgArea(ByVal thisLen As Double, ByVal height As Double, ByVal arrRule As ArrayList,
                               ByRef calcResult As CptLib.CalcResult, _
                               ByVal countItem As String)
        '构造扣减集合，不考虑柱子
        Dim colKPoleResult As Collection = Nothing '考虑空间范围的构造柱
        ' Each pole group stays Nothing unless its rule token is present, so a missing token
        ' simply leaves that group out of the merge.
        Dim colGPoleResult As Collection = Nothing '考虑空间范围的构造柱
        Dim colQPoleResult As Collection = Nothing '考虑空间范围的构造柱
        ' Holds the intermediate merge of the K and Q pole groups; the G group is merged onto it
        ' next to give colAllPole.
        Dim colKQPoleResult As Collection = Nothing
        Dim colAllPole As Collection = Nothing
        Dim colTwallResult As Collection = Nothing '考虑空间范围的填充墙
        Dim colQwallResult As Collection = Nothing '考虑空间范围的幕墙
        Dim colAllWall As Collection = Nothing

        ' Shared deduction log that both length calculations below append to; it is passed
        ' afterwards to GetDedectionsCheckContent.
        Dim colListDeductInfo As New Collection

        ' With a Nothing or empty rule list, every group stays Nothing and no deductions are
        ' selected.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ModelText_Kb) Then '判断是否计算立面总包含构造柱
                colKPoleResult = colKPole
            End If
            If arrRule.Contains(ModelText_Qb) Then '判断是否计算立面总包含构造柱
                colQPoleResult = colQPole
            End If
            If arrRule.Contains(ModelText_Gb) Then '判断是否计算立面总包含构造柱
                colGPoleResult = colGPole
            End If

            ' The merge is done in two steps because AddTwoCollection joins two sources into the
            ' third argument; order K+Q, then +G.
            AddTwoCollection(colKPoleResult, colQPoleResult, colKQPoleResult)
            AddTwoCollection(colKQPoleResult, colGPoleResult, colAllPole)

            If arrRule.Contains(ModelText_TB) Then
                colTwallResult = colTwall
            End If
            If arrRule.Contains(ModelText_QB) Then
                colQwallResult = colQwall
            End If

            ' Wall deductions are kept in a separate set from poles because they go to a different
            ' length routine below.
            AddTwoCollection(colTwallResult, colQwallResult, colAllWall)    '将QB和TB合并
        End If

        Dim dblLgPoleLength As Double
        Dim dblLgWallLength As Double

        ' The pole routine runs first and receives this array; the same array is then handed to
        ' the wall routine, so the two calls must stay in this order.
        Dim girdBoardAreaName() As GraphicsBlock = Nothing '拿到构造柱碰撞的板的信息
        dblLgPoleLength = CalcLGPoleLen(colAllPole, False, girdBoardAreaName, colListDeductInfo)
        dblLgWallLength = CalcLGWallLen(colAllWall, girdBoardAreaName, colListDeductInfo)

        ' Height appears in the formula text only; the numeric result below is a net length, not
        ' an area.
        calcResult.formula = "L=" & CTDbl(thisLen / 1000) & "-" & CTDbl(dblLgWallLength / 1000) & "-" & CTDbl(dblLgPoleLength / 1000) & "×" & CTDbl(height)

        '碰撞的墙面积扣减
        calcResult.result = (thisLen - dblLgWallLength - dblLgPoleLength) / 1000

        '履历书信息
        GetDedectionsCheckContent(curEle, colListDeductInfo, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算梁、板上墙面各面
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcMqArea(ByVal wallLen As Double, ByVal arrRule As ArrayList, _
                           ByVal girderHeight As Double, colGirderBoard3DCheckId As Collection, ByVal onlyGirderHeight As Double, colGirder3DCheckId As Collection, _
                           ByVal boardPly As Double, ByVal isHaveGirder As Boolean, _
                            ByRef calcResult As CptLib.CalcResult, _
                           ByVal countItem As String)
        '构造扣减集合，不考虑柱子
        Dim girderBoardAvgHeight As Double = 0
        ' Stays empty when neither beams nor floors are selected, so the formula then shows no
        ' height deduction.
        Dim formularHeight As String = ""
        Dim colKPoleResult As Collection = Nothing  '考虑空间范围的构造柱
        Dim colGPoleResult As Collection = Nothing  '考虑空间范围的构造柱
        Dim colQPoleResult As Collection = Nothing  '考虑空间范围的构造柱
        Dim colKQPoleResult As Collection = Nothing
        Dim colAllPole As Collection = Nothing
        Dim colTwallResult As Collection = Nothing  '考虑空间范围的填充墙
        Dim colQwallResult As Collection = Nothing  '考虑空间范围的幕墙
        Dim colAllWall As Collection = Nothing
        Dim colQlResult As Collection = Nothing     '考虑空间范围的栏板
        Dim colFlResult As Collection = Nothing     '考虑空间范围的女儿墙
        ' Merged parapet set (QL + FL); it is used only by CalcSubLTJ to find strips deducted
        ' later.
        Dim colAllWallLy As Collection = Nothing
        Dim colMcdResult As Collection = Nothing    '没有空间范围的门窗-待计算的-未扣减了居外、飘窗的
        Dim colGirderResult As Collection = Nothing
        Dim colFloorResult As Collection = Nothing
        ' These flags record whether the LT and BB tokens were present; they choose which height
        ' is subtracted in the rectangular branch.
        Dim blnHasGirder As Boolean = False
        Dim blnHasFloor As Boolean = False
        ' Keyed by id string, so each beam or board id enters only once; it is passed to the area
        ' and door routines so they can take those ids into account.
        Dim allGirderMCD As Collection = New Collection

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ModelText_Kb) Then      '判断是否计算立面总包含构造柱
                colKPoleResult = colKPole
            End If
            If arrRule.Contains(ModelText_Qb) Then
                colQPoleResult = colQPole
            End If
            If arrRule.Contains(ModelText_Gb) Then
                colGPoleResult = colGPole
            End If

            AddTwoCollection(colKPoleResult, colQPoleResult, colKQPoleResult)
            AddTwoCollection(colKQPoleResult, colGPoleResult, colAllPole)

            If arrRule.Contains(ModelText_TB) Then
                colTwallResult = colTwall
            End If
            If arrRule.Contains(ModelText_QB) Then
                colQwallResult = colQwall
            End If

            AddTwoCollection(colTwallResult, colQwallResult, colAllWall)    '将QB和TB合并

            If arrRule.Contains(ModelText_LB) Then
                colQlResult = colQL
            End If
            If arrRule.Contains(ModelText_nEQ) Then
                colFlResult = colFL
            End If
            AddTwoCollection(colQlResult, colFlResult, colAllWallLy)

            If arrRule.Contains(ModelText_MCD) Then
                colMcdResult = colMCD
            End If
            If arrRule.Contains(ModelText_LT) Then
                colGirderResult = colGirder
                blnHasGirder = True
            End If
            If arrRule.Contains(ModelText_BB) Then
                colFloorResult = colFloor
                blnHasFloor = True
            End If
        End If

        ' Non-rectangular walls delegate the whole calculation to GetMQArea and return;
        ' allGirderMCD is still empty at this point.
        If isRectWall = False Then
            GetMQArea(curEle, colAllPole, colAllWall, colGirderResult, colFloorResult, colAllWallLy, colMcdResult, calcResult, allGirderMCD)
            Exit Sub
        Else
            ' Example: girderHeight 700 and onlyGirderHeight 500 subtract 700, and the formula
            ' shows a beam of 0.5 plus a board of 0.2.
            If blnHasGirder AndAlso blnHasFloor = True Then
                '当他既有梁板又有梁时，取梁高加上梁板厚度
                girderBoardAvgHeight = girderHeight
                formularHeight = "(梁高" & CTDbl(onlyGirderHeight / 1000) & "+梁板厚" & CTDbl((girderHeight - onlyGirderHeight) / 1000)
                '将数据存入总集合
                For Each id As Integer In colGirderBoard3DCheckId
                    ' Collection.Contains checks by key; the key is id.ToString, so repeated ids
                    ' from the check list are skipped rather than raising a duplicate-key error.
                    If Not allGirderMCD.Contains(id) Then
                        allGirderMCD.Add(id, id.ToString, Nothing, Nothing)
                    End If
                Next
                isHaveGirder = True
            ElseIf blnHasGirder Then
                girderBoardAvgHeight = onlyGirderHeight
                formularHeight = "(梁高" & CTDbl(onlyGirderHeight / 1000)
                '将数据存入总集合
                For Each id As Integer In colGirder3DCheckId
                    If Not allGirderMCD.Contains(id) Then
                        allGirderMCD.Add(id, id.ToString, Nothing, Nothing)
                    End If
                Next
                isHaveGirder = True
            ElseIf blnHasFloor Then
                girderBoardAvgHeight = boardPly
                formularHeight = "+梁板厚" & CTDbl(girderBoardAvgHeight / 1000)
                isHaveGirder = False
            End If

            ' Declared only to receive CalcSubLTJ's output and not read afterwards.
            Dim colLtj As Collection = Nothing
            ' Receives the overlapped area from the call below; it is subtracted in full at the
            ' end of the result.
            Dim dblAreaNumDouble As Double
            '''' 计算立墙面积
            '返回叠合的面积区域
            GetWQMAreaBoardAreaByEntity(Me.curEle, Me.CurGraphy, 1, colAllPole, Nothing, Nothing, Nothing, Nothing, Nothing, 0,
                                        dblAreaNumDouble, 0, 0, 0, allGirderMCD, New Collection)

            ' Never changed from 0 in this method, so the length term in the formula and result
            ' equals wallLen.
            Dim DLength As Double = 0

            Dim lenLTJ() As Integer = Nothing
            Dim lenJQK() As Integer = Nothing
            Dim lenPSG() As Integer = Nothing
            Dim lenQT() As Integer = Nothing
            Dim numLTJ() As Integer = Nothing
            Dim numJQK() As Integer = Nothing
            Dim numPSG() As Integer = Nothing
            Dim numQT() As Integer = Nothing
            Dim widthLTJ() As Integer = Nothing
            Dim widthJQK() As Integer = Nothing
            Dim widthPSG() As Integer = Nothing
            Dim widthQT() As Integer = Nothing
            Dim dblLTJ() As Double = Nothing
            Dim dblJQK() As Double = Nothing
            Dim dblPSG() As Double = Nothing
            Dim dblQT() As Double = Nothing
            Dim dblLTJTotal() As Double = Nothing
            '排水沟 局部调平 加气
            CalcSubLTJ(colAllWallLy, colMcdResult, colGirderResult, lenLTJ, numLTJ, widthLTJ, dblLTJ, lenJQK, numJQK, widthJQK, dblJQK,
                       lenPSG, numPSG, widthPSG, dblPSG, lenQT, numQT, widthQT, dblQT, dblLTJTotal, colLtj, False)

            Dim dblMcdArea As Double = 0
            Dim strDoorReason As String = ""
            Dim strWindowReason As String = ""
            Dim doorReasonUp As String = ""
            Dim doorOpeningWidth() As Double = Nothing
            Dim doorOpeningHeight() As Double = Nothing
            Dim windOpeningWidth() As Double = Nothing
            Dim windOpeningHeight() As Double = Nothing
            Dim holeOpeningWidth() As Double = Nothing
            Dim holeOpeningHeight() As Double = Nothing
            Dim doorBottom() As Double = Nothing
            Dim windBottom() As Double = Nothing
            Dim holeBottom() As Double = Nothing
            '得到门洞宽,高
            CalcDoorWidthHeight(colMcdResult, curEle, doorOpeningWidth, doorOpeningHeight, windOpeningWidth, windOpeningHeight,
                                holeOpeningWidth, holeOpeningHeight, dblMcdArea, "", doorBottom, windBottom, holeBottom,
                                allGirderMCD, Nothing, Nothing, Nothing, 0, 0, doorReasonUp)

            ' A door term is built when either width or bottom data came back. The final character
            ' of the returned text is dropped before it is joined with '-' separators.
            If doorOpeningWidth IsNot Nothing OrElse doorBottom IsNot Nothing Then
                strDoorReason = ReturnDoorWindowFormula(doorOpeningWidth, doorOpeningHeight, doorBottom)
                strDoorReason = strDoorReason.Substring(0, strDoorReason.Length - 1)
            Else
                strDoorReason = ""
            End If
            If windOpeningWidth IsNot Nothing OrElse windBottom IsNot Nothing Then
                strWindowReason = ReturnDoorWindowFormula(windOpeningWidth, windOpeningHeight, windBottom)
                strWindowReason = strWindowReason.Substring(0, strWindowReason.Length - 1)
            Else
                strWindowReason = ""
            End If


            ' The formula text is assembled in the same order as the terms subtracted on the next
            ' line.
            calcResult.formula = "L=" & CTDbl(wallLen / 1000) & "-" & CTDbl(DLength / 1000) & "×H=" & CTDbl(height / 1000) & formularHeight &
                                     "-" & doorReasonUp & "-" & strDoorReason &
                                     "-" & strWindowReason & "-" & CTDbl(dblAreaNumDouble / 1000 / 1000)

            ' Example: wallLen 6000, height 3000, girderBoardAvgHeight 500, dblMcdArea 2,000,000,
            ' dblAreaNumDouble 1,000,000 gives (6000×2500 − 2,000,000)/1e6 − 1 = 12. CLng rounds
            ' each factor to a whole number before the Long multiply. The += adds to whatever
            ' result already held.
            calcResult.result += (CLng(wallLen - DLength) * CLng(height - girderBoardAvgHeight) - dblMcdArea) / 1000 / 1000 - dblAreaNumDouble / 1000 / 1000

            Dim n As Integer
            '局部调平
            If lenLTJ IsNot Nothing AndAlso lenLTJ.Length > 0 Then
                calcResult.formula += "-局部调平"
                For i As Integer = 0 To lenLTJ.Length - 1
                    calcResult.formula += "(" & CTDbl(lenLTJ(i) / 1000) & "×" & CTDbl(widthLTJ(i) / 1000) & ")"
                    calcResult.result -= lenLTJ(i) * widthLTJ(i) / 1000 / 1000
                Next
                ' Removes the last character, here the ')' that closes the final strip term.
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                calcResult.formula += ""
            End If
            '加气块
            If lenJQK IsNot Nothing AndAlso lenJQK.Length > 0 Then
                calcResult.formula += "-加气块"
                For n = 0 To lenJQK.Length - 1
                    calcResult.formula += "(" & CTDbl(lenJQK(n) / 1000) & "×" & CTDbl(widthJQK(n) / 1000) & ")"
                    calcResult.result -= lenJQK(n) * widthJQK(n) / 1000 / 1000
                Next
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                calcResult.formula += ""
            End If

        End If
    End Sub

    '按净的长度去算，高为（外墙高 - 梁高 （没有梁板 最小为3600） - 天沟气窗高）
    Private Sub CalcMqJsj1(ByVal wallLen As Double, ByVal arrRule As ArrayList, _
                           ByVal girderHeight As Double, colGirderBoard3DCheckId As Collection, ByVal onlyGirderHeight As Double, colGirder3DCheckId As Collection, _
                           ByVal boardPly As Double, ByVal isHaveGirder As Boolean, _
                           ByRef calcResult As CptLib.CalcResult, _
                           ByVal countItem As String)
        '构造扣减集合，不考虑柱子
        Dim covHeight As Integer = upheight - downHeight - zcDownHeight  '获取本层高度-屋面找平层厚度-保温层厚度
        ' Passed to the area routine and the thickness routine, and each receives the same
        ' collection.
        Dim colAllGirderMCD As New Collection
        ' Still 0 when the band check below runs, so that check tests covHeight alone.
        Dim girderBoardAvgHeight As Double = 0
        Dim formularHeight As String = ""
        Dim colKPoleResult As Collection = Nothing  '考虑空间范围的构造柱
        Dim colGPoleResult As Collection = Nothing  '考虑空间范围的构造柱
        Dim colQPoleResult As Collection = Nothing  '考虑空间范围的构造柱
        Dim colKQPoleResult As Collection = Nothing
        ' MQ faces are merged with the fill and curtain walls into colAllMQAer; that merged set is
        ' what gets deducted here, in place of colAllWall.
        Dim colMQResult As Collection = Nothing
        Dim colAllPole As Collection = Nothing
        Dim colTwallResult As Collection = Nothing  '考虑空间范围的填充墙
        Dim colQwallResult As Collection = Nothing  '考虑空间范围的幕墙
        Dim colAllWall As Collection = Nothing
        Dim colQlResult As Collection = Nothing
        Dim colFlResult As Collection = Nothing
        Dim colAllWallLy As Collection = Nothing
        Dim colMcdResult As Collection = Nothing   '没有空间范围的门窗-待计算的-未扣减了居外、飘窗的
        Dim colGirderResult As Collection = Nothing
        Dim colFloorResult As Collection = Nothing
        Dim colAllMQAer As Collection = Nothing '所有墙面集合


        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ModelText_Kb) Then '判断是否计算立面总包含构造柱
                colKPoleResult = colKPole
            End If
            If arrRule.Contains(ModelText_Qb) Then '判断是否计算立面总包含构造柱
                colQPoleResult = colQPole
            End If
            If arrRule.Contains(ModelText_Gb) Then '判断是否计算立面总包含构造柱
                colGPoleResult = colGPole
            End If
            If arrRule.Contains(ModelText_mb) Then '判断是否计算立面
                colMQResult = colMQ
            End If
            AddTwoCollection(colKPoleResult, colQPoleResult, colKQPoleResult)
            AddTwoCollection(colKQPoleResult, colGPoleResult, colAllPole)

            If arrRule.Contains(ModelText_TB) Then
                colTwallResult = colTwall
            End If
            If arrRule.Contains(ModelText_QB) Then
                colQwallResult = colQwall
            End If

            AddTwoCollection(colTwallResult, colQwallResult, colAllWall)    '将QB和TB合并
            AddTwoCollection(colMQResult, colAllWall, colAllMQAer)

            If arrRule.Contains(ModelText_LB) Then
                colQlResult = colQL
            End If
            If arrRule.Contains(ModelText_nEQ) Then
                colFlResult = colFL
            End If
            AddTwoCollection(colQlResult, colFlResult, colAllWallLy)

            If arrRule.Contains(ModelText_MCD) Then
                colMcdResult = colMCD
            End If
            If arrRule.Contains(ModelText_LT) Then
                colGirderResult = colGirder
            End If
            If arrRule.Contains(ModelText_BB) Then
                colFloorResult = colFloor
            End If

        End If
        ' Because girderBoardAvgHeight is 0 here, this method contributes only when 1200 <
        ' covHeight ≤ 3600. For example, 3000 qualifies and 4000 adds nothing to calcResult.
        If covHeight - girderBoardAvgHeight > 1200 AndAlso covHeight - girderBoardAvgHeight <= 3600 Then
            If isRectWall = False Then '不是矩形墙
                GetMQArea(Me.curEle, colAllPole, colAllMQAer, colGirderResult, colFloorResult, colAllWallLy, colMcdResult,
                      calcResult, colAllGirderMCD)
                Exit Sub
            Else
                Dim colGirderBoardMcd As Collection = Nothing
                Dim dblGirderHeight As Double = 0
                Dim dblTotalKJmJ As Double
                Dim dblMqArea As Double
                Dim dblMqAreaL As Double

                ' Fills dblTotalKJmJ and dblMqArea; both are subtracted from the rectangle area
                ' below.
                GetWQMAreaBoardAreaByEntity(curEle, CurGraphy, 1, colAllPole, colAllMQAer, Nothing,
                                            colFloorResult, Nothing, Nothing, dblTotalKJmJ, dblMqArea, 0, dblMqAreaL, 0,
                                            colAllGirderMCD, New Collection)
                ' Returns the average beam-plus-board thickness and puts the beam-only part in
                ' dblGirderHeight. The formula shows the board part as their difference.
                girderBoardAvgHeight = GetWallAverGirderBoardPlyByEntity(curEle, False, 1, False, colGirderResult, Nothing, 0,
                                                                         colFloorResult, colGirderBoardMcd, colAllGirderMCD, dblGirderHeight, Nothing)
                formularHeight = "(梁高" & CTDbl(dblGirderHeight / 1000) & "+梁板厚" & CTDbl((girderBoardAvgHeight - dblGirderHeight) / 1000)

                ' The formula is appended with a trailing space, and that space is removed two
                ' lines later. Existing formula text is kept.
                calcResult.formula += "L=" & CTDbl(wallLen / 1000) & "×H=" & CTDbl(height / 1000) & formularHeight & "-" & CTDbl(dblMqArea / 1000 / 1000) & "-" & CTDbl(dblTotalKJmJ / 1000 / 1000) & " "
                ' Example: wallLen 5000, height 3000, average thickness 400 gives 5000 × 2600 /
                ' 1e6 = 13, before the two deduction areas are taken off.
                calcResult.result += CLng(wallLen) * CLng(height - girderBoardAvgHeight) / 1000 / 1000 - dblMqArea / 1000 / 1000 - dblTotalKJmJ / 1000 / 1000
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
            End If '结束矩形墙的判断

        End If
    End Sub

    '按净的长度去算，高为（外墙高 - 梁高（不含板）- 天沟气窗高）
    Private Sub CalcMqJsj2(ByVal wallLen As Double, ByVal arrRule As ArrayList, _
                           ByVal girderHeight As Double, colGirderBoard3DCheckId As Collection, ByVal onlyGirderHeight As Double, colGirder3DCheckId As Collection, _
                           ByVal boardPly As Double, ByVal isHaveGirder As Boolean, _
                           ByRef calcResult As CptLib.CalcResult, _
                           ByVal countItem As String)
        '构造扣减集合，不考虑柱子
        Dim covHeight As Integer = upheight - downHeight - zcDownHeight  '获取本层高度-屋面找平层厚度-保温层厚度
        Dim colAllGirderMCD As New Collection
        Dim girderBoardAvgHeight As Double = 0
        Dim formularHeight As String = ""
        Dim colKPoleResult As Collection = Nothing '考虑空间范围的构造柱
        Dim colGPoleResult As Collection = Nothing '考虑空间范围的构造柱
        Dim colQPoleResult As Collection = Nothing '考虑空间范围的构造柱
        Dim colKQPoleResult As Collection = Nothing
        Dim colMQResult As Collection = Nothing
        Dim colAllPole As Collection = Nothing
        Dim colTwallResult As Collection = Nothing '考虑空间范围的填充墙
        Dim colQwallResult As Collection = Nothing '考虑空间范围的幕墙
        Dim colAllWall As Collection = Nothing
        Dim colQlResult As Collection = Nothing
        Dim colFlResult As Collection = Nothing
        Dim colAllWallLy As Collection = Nothing
        Dim colMcdResult As Collection = Nothing   '没有空间范围的门窗-待计算的-未扣减了居外、飘窗的
        Dim colGirderResult As Collection = Nothing
        Dim colFloorResult As Collection = Nothing
        Dim colAllMQAer As Collection = Nothing '所有墙面集合


        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ModelText_Kb) Then '判断是否计算立面总包含构造柱
                colKPoleResult = colKPole
            End If
            If arrRule.Contains(ModelText_Qb) Then '判断是否计算立面总包含构造柱
                colQPoleResult = colQPole
            End If
            If arrRule.Contains(ModelText_Gb) Then '判断是否计算立面总包含构造柱
                colGPoleResult = colGPole
            End If
            If arrRule.Contains(ModelText_mb) Then '判断是否计算立面
                colMQResult = colMQ
            End If

            AddTwoCollection(colKPoleResult, colQPoleResult, colKQPoleResult)
            AddTwoCollection(colKQPoleResult, colGPoleResult, colAllPole)

            If arrRule.Contains(ModelText_TB) Then
                colTwallResult = colTwall
            End If
            If arrRule.Contains(ModelText_QB) Then
                colQwallResult = colQwall
            End If

            AddTwoCollection(colTwallResult, colQwallResult, colAllWall)    '将QB和TB合并
            AddTwoCollection(colMQResult, colAllWall, colAllMQAer)

            If arrRule.Contains(ModelText_LB) Then
                colQlResult = colQL
            End If
            If arrRule.Contains(ModelText_nEQ) Then
                colFlResult = colFL
            End If
            AddTwoCollection(colQlResult, colFlResult, colAllWallLy)

            If arrRule.Contains(ModelText_MCD) Then
                colMcdResult = colMCD
            End If
            If arrRule.Contains(ModelText_LT) Then
                colGirderResult = colGirder
            End If
            If arrRule.Contains(ModelText_BB) Then
                colFloorResult = colFloor
            End If

        End If
        ' Reset so the first gate below depends only on the girderHeight argument, not on a
        ' measured thickness.
        girderBoardAvgHeight = 0
        ' First gate uses the passed girderHeight. For example, covHeight 4500 minus 600 = 3900
        ' passes, while 4000 minus 600 = 3400 skips the method.
        If covHeight - girderHeight > 3600 Then
            If isRectWall = False Then '不是矩形墙
                GetMQArea(Me.curEle, colAllPole, colAllMQAer, colGirderResult, colFloorResult, colAllWallLy, colMcdResult,
                          calcResult, colAllGirderMCD)
                Exit Sub
            Else
                Dim colGirderBoardMcd As Collection = Nothing
                Dim dblGirderHeight As Double = 0
                Dim dblTotalKJmJ As Double
                Dim dblMqArea As Double
                Dim dblMqAreaL As Double

                GetWQMAreaBoardAreaByEntity(curEle, CurGraphy, 1, colAllPole, colAllMQAer, Nothing,
                                            colFloorResult, Nothing, Nothing, dblTotalKJmJ, dblMqArea, 0, dblMqAreaL, 0,
                                            colAllGirderMCD, New Collection)
                ' Replaces the reset value with the measured average beam-plus-board thickness;
                ' the second gate below re-tests against it.
                girderBoardAvgHeight = GetWallAverGirderBoardPlyByEntity(curEle, False, 1, False, colGirderResult, Nothing, 0,
                                                                         colFloorResult, colGirderBoardMcd, colAllGirderMCD, dblGirderHeight, Nothing)
                formularHeight = "(梁高" & CTDbl(dblGirderHeight / 1000) & "+梁板厚" & CTDbl((girderBoardAvgHeight - dblGirderHeight) / 1000)

                ' Second gate with the measured thickness. For example, covHeight 4500 with an
                ' average of 1000 gives 3500, so nothing is added even though the first gate
                ' passed.
                If covHeight - girderBoardAvgHeight > 3600 Then
                    calcResult.formula += "L=" & CTDbl(wallLen / 1000) & "×H=" & CTDbl(height / 1000) & formularHeight & "-" & CTDbl(dblMqArea / 1000 / 1000) & "-" & CTDbl(dblTotalKJmJ / 1000 / 1000) & " "
                    ' Same rectangle-minus-deductions formula as CalcMqJsj1, reached only when
                    ' both height gates pass.
                    calcResult.result += CLng(wallLen) * CLng(height - girderBoardAvgHeight) / 1000 / 1000 - dblMqArea / 1000 / 1000 - dblTotalKJmJ / 1000 / 1000
                    calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
                End If
            End If

        End If
    End Sub
End Class
