' These two BaoWenClass methods compute a wall-girder quantity. The area method sums a product of
' two lengths per wall segment, and the volume method builds the same sum and multiplies it by a
' thickness. Each method reads rule names from arrRule to set deduction flags and to record the
' affected element ids in a keyed Collection. It then calls Getgirder once per selected wall that
' has a linked graphics block, to split that wall into segments and supply per-segment arrays. A
' second pass appends one formula term and one numeric term per segment to calcResult, and the
' recorded ids go to GetDedectionsCheckContent at the end.
Imports System.Math
Imports System.Runtime.InteropServices
Imports CADLib.FileOperate
Imports CADLib.Model
Imports CptCalcPerssionCls
Imports ELEVATIONLIB
Imports ELEVATIONLIB.MemoryProperDataClass
Imports Func.Calc
Imports Microsoft.VisualBasic.FileIO
Imports RevitLib.Class
Imports Func.FSys
Imports Func.MData
Imports Func.Str
Imports Func.Sys
Imports RevitLib.Model
Imports CadLib.CadJig
Imports GraphicsMath
Imports CptLib.Units.UnitCalc
Imports Func.FOP

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

    '''<summary>
    '''墙梁包文的面积
    '''</summary>
    ''' qm3DCheckIdClass:用于记录某些构件,Key:构件id
    ''' 数据结构如下：
    '''qm3DCheckIdClass.colPole.Key 为支撑柱的构件id
    '''qm3DCheckIdClass.colWall.key  为墙构件id
    '''qm3DCheckIdClass.colBoard.Key 为板构件id
    '''qm3DCheckIdClass.colMCD.Key 为马凳ID
    Private Sub CalcQWallGirderBaoWenArea(wallList As List(Of Autodesk.Revit.DB.Wall), colWallParam As Collection, isRect As Boolean, arrRule As ArrayList, boardPly As Double(), qm3DCheckIdClass As QM3DCheckIdClass, ByRef calcResult As CptLib.CalcResult, countItem As String)
        '是否扣柱子
        Dim bPole As Boolean = False
        ' The method runs in three stages that must stay in this order: rules become flags and
        ' recorded ids, Getgirder fills per-wall segment arrays, and the flags then decide which
        ' array values are subtracted in the sum. colDeductSub stays Nothing unless the pole rule
        ' is present, and it is passed to every Getgirder call either way.
        Dim colDeductSub As Collection = Nothing
        '是否扣减多段墙
        Dim bTwall As Boolean = False
        '是否扣减板
        Dim bBoard As Boolean = False
        '是否扣减梁
        Dim bGirder As Boolean = False
        '是否扣减墙
        Dim bWall As Boolean = False

        '记录做了扣减的构件
        Dim colCheck As New Collection

        '组装规则
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            '扣柱
            If arrRule.Contains(strPole) Then
                ' The flags only act in the calculation stage. The id recording below happens
                ' whether or not Getgirder later finds anything to deduct on a given wall.
                bPole = True
                ' colDeductSub takes the class-level colPole collection, so Getgirder receives a
                ' pole source only when pole deduction is requested.
                colDeductSub = colPole
                '记录哪个做了扣减
                For Each plId As Integer In qm3DCheckIdClass.colPole
                    ' Collection.Add raises an error on a duplicate key. The Contains check lets
                    ' an id that appears in several lists (pole, wall, board, MCD, girder) be
                    ' stored once, keyed by its decimal string.
                    If Not colCheck.Contains(CStr(plId)) Then
                        colCheck.Add(plId, plId.ToString)
                    End If
                Next
            End If

            '扣多段墙
            If arrRule.Contains(strTWall) Then
                ' The strTWall rule sets bWall, and bWall controls subtraction of dblBdTWallWidth.
                ' bTwall is a separate flag set by other rules further down.
                bWall = True
                '记录哪个做了扣减
                For Each wallId As Integer In qm3DCheckIdClass.colWall
                    If Not colCheck.Contains(CStr(wallId)) Then
                        colCheck.Add(wallId, wallId.ToString)
                    End If
                Next
            End If

            '扣板
            If arrRule.Contains(strBoardTBoard) OrElse arrRule.Contains(strBoardCpBoard) Then
                ' Either board rule turns on subtraction of boardPly(k), one thickness per wall
                ' that applies to every segment of that wall.
                bBoard = True
                '记录哪个做了扣减
                For Each boardId As Integer In qm3DCheckIdClass.colBoard
                    If Not colCheck.Contains(CStr(boardId)) Then
                        colCheck.Add(boardId, boardId.ToString)
                    End If
                Next
            End If

            '扣马蹬筋
            If arrRule.Contains(strDW_MCDrib) Then
                '记录哪个做了扣减
                For Each itemId As Integer In qm3DCheckIdClass.colMCD
                    ' This rule only records MCD ids for the deduction listing and sets no flag.
                    ' The values shown as m1 and m2 are switched by bTwall, not by this rule.
                    If Not colCheck.Contains(CStr(itemId)) Then
                        colCheck.Add(itemId, itemId.ToString)
                    End If
                Next
            End If

            '扣墙,包柱时端头叠加墙
            If arrRule.Contains(strG_wall_Girder) OrElse arrRule.Contains(strGWallDeduct) Then
                ' bTwall makes the loop subtract dblBdMcD from the segment height and show m2 in
                ' the formula. This rule records no ids in colCheck.
                bTwall = True
            End If
            '扣梁  
            If arrRule.Contains(strG_Girder_Wall) OrElse arrRule.Contains(strQDeductGirder) Then
                ' bGirder chooses the calculation branch that adds the segment length dblBdLen to
                ' the count term. Without it, only the count term is used.
                bGirder = True
                '记录哪个做了扣减
                For Each itemId As Integer In qm3DCheckIdClass.colgirder
                    If Not colCheck.Contains(CStr(itemId)) Then
                        colCheck.Add(itemId, itemId.ToString)
                    End If
                Next
            End If
        End If

        ' Each jagged array has one inner array per wall, indexed by the same k as wallList. An
        ' inner array stays Nothing until Getgirder supplies it, and all inner arrays for a wall
        ' are read in parallel by segment index i.
        Dim intBdCnt As Integer()() = New Integer(wallList.Count)() {}
        Dim intBdCntPly As Integer()() = New Integer(wallList.Count)() {}
        Dim dblBdLen As Double()() = New Double(wallList.Count)() {}
        Dim intBdTopLen As Integer()() = New Integer(wallList.Count)() {}
        Dim dblBdPoleWidth As Double()() = New Double(wallList.Count)() {}
        '扣墙 
        Dim dblBdTWallWidth As Double()() = New Double(wallList.Count)() {}
        Dim dblBdMcD As Double()() = New Double(wallList.Count)() {}
        Dim dblBdMcArea As Double()() = New Double(wallList.Count)() {}
        Dim dblBdBandRibWid As Double()() = New Double(wallList.Count)() {}

        ' One newValues reference is passed to every Getgirder call, so any value Getgirder leaves
        ' in it carries over to the next wall.
        Dim newValues As Collection = Nothing
        '需要分段多线 
        If wallList IsNot Nothing AndAlso wallList.Count > 0 Then
            For k As Integer = 0 To wallList.Count - 1
                Dim wall As Autodesk.Revit.DB.Wall = wallList.Item(k)
                ' A Nothing wall is skipped, so its slots in every array stay Nothing and it adds
                ' no term later.
                If wall Is Nothing Then
                    Continue For
                End If
                Dim gBlk As CadLib.GraphicsBlock = Nothing
                '当是选中构件计算的时候,根据选中的墙,获取对应的回筋线,directionObject是回筋线
                If colWallParam IsNot Nothing AndAlso colWallParam.Count > 0 Then
                    ' When colWallParam has entries it also acts as a filter. A wall whose id
                    ' string is not a key is skipped entirely and contributes nothing.
                    If Not colWallParam.Contains(CStr(wall.Id.IntegerValue)) Then
                        Continue For
                    End If
                    ' Entries are keyed by the wall id as a string, the same way colCheck keys its
                    ' ids.
                    Dim curColPlJig As Collection = colWallParam.Item(CStr(wall.Id.IntegerValue))
                    If Not curColPlJig Is Nothing Then
                        If curColPlJig.Count > 0 Then
                            '取出关联的回筋线
                            gBlk = curColPlJig.Item(2)
                        End If
                    End If

                End If
                ' gBlk is only assigned inside the colWallParam branch. With an empty or Nothing
                ' colWallParam, Getgirder is never called, every inner array stays Nothing, and
                ' the result stays 0.
                If Not gBlk Is Nothing Then
                    '取值,获取线上符合条件的柱,然后根据柱的数量，返回需要把线分为几段,例如返回是1,需要分为2段
                    Getgirder(
                        colGirder, colDeductSub, colTwall, gBlk,
                        wall, intBdCnt(k), intBdCntPly(k), dblBdLen(k), intBdTopLen(k),
                        dblBdPoleWidth(k),
                        dblBdTWallWidth(k), dblBdMcD(k), dblBdMcArea(k),
                        dblBdBandRibWid(k),
                        newValues, colCheck, countItem)
                End If
            Next

        End If

        '计算
        If wallList IsNot Nothing AndAlso wallList.Count > 0 Then
            ' This pass runs only after all walls are segmented. It reads the filled arrays and
            ' does not call Getgirder again.
            For k As Integer = 0 To wallList.Count - 1
                If bGirder Then

                    If dblBdLen IsNot Nothing AndAlso dblBdLen.Length > 0 Then
                        ' A wall that was skipped, or that Getgirder left without lengths, adds
                        ' nothing here.
                        If dblBdLen(k) IsNot Nothing Then
                            For i As Integer = 0 To dblBdLen(k).Length - 1
                                ' The count term is the count value minus its ply value, for
                                ' example 3000 - 200 = 2800. Every parallel array for wall k must
                                ' have at least as many entries as dblBdLen(k), or the index i
                                ' fails.
                                Dim intCnt As Integer = intBdCnt(k)(i) - intBdCntPly(k)(i)
                                Dim dblBoardPly As Double = 0
                                If bBoard Then
                                    ' boardPly must hold an entry for every wall index k when a
                                    ' board rule is active. The value is the same for all segments
                                    ' of that wall.
                                    dblBoardPly = boardPly(k)
                                End If
                                '支撑柱
                                Dim dbBdTPlw As Double = 0
                                If bPole Then
                                    ' The pole width is taken per segment, so each segment can
                                    ' subtract a different width.
                                    dbBdTPlw = dblBdPoleWidth(k)(i)
                                End If
                                '墙
                                Dim dblBdBelongWVol As Double = 0
                                If bWall Then
                                    dblBdBelongWVol = dblBdTWallWidth(k)(i)
                                End If
                                ' Worked example for this branch with len 500, intCnt 2800, board
                                ' 120, top 600 and no other deductions: (500 + 2800 - 120) * 600 /
                                ' 1000 / 1000 = 1.908.
                                Dim m1 As Double = 0
                                Dim m2 As Double = 0
                                If bTwall Then
                                    m1 = dblBdMcD(k)(i)
                                    ' In this branch m2 also includes dblBdBandRibWid, while the
                                    ' two other branches use dblBdMcArea alone.
                                    m2 = dblBdMcArea(k)(i) + dblBdBandRibWid(k)(i)
                                End If
                                ' Each segment appends " + " and then its terms, each divided by
                                ' 1000 for display. m2 is divided by 1000 twice, matching an
                                ' area-like value.
                                calcResult.formula = calcResult.formula + " + " + strBD + CTDbl(dblBdLen(k)(i) / 1000) + strField +
                                                     strMinus + CTDbl(intCnt / 1000) +
                                                     strField + strMinus + CTDbl(dblBoardPly / 1000) + strField + strMinus +
                                                     CTDbl(intBdTopLen(k)(i) / 1000) +
                                                     strMinus + CTDbl(dbBdTPlw / 1000) + strMinus + CTDbl(dblBdBelongWVol / 1000) +
                                                     strMinus + CTDbl(m1 / 1000) + strMinus + CTDbl(m2 / 1000 / 1000)

                                '进行计算过程，
                                calcResult.result +=
                                    (dblBdLen(k)(i) + intCnt -
                                     dblBoardPly) *
                                    (intBdTopLen(k)(i) - dbBdTPlw -
                                     dblBdBelongWVol - m1) / 1000 / 1000
                            Next
                        End If
                    ElseIf intBdCnt IsNot Nothing AndAlso intBdCnt.Length > 0 Then
                        If intBdCnt(k) IsNot Nothing Then
                            For i As Integer = 0 To intBdCnt(k).Length - 1
                                ' This branch has no length term, so a segment contributes (intCnt
                                ' - board) times the reduced top length.
                                Dim intCnt As Integer = intBdCnt(k)(i) - intBdCntPly(k)(i)
                                Dim dblBoardPly As Double = 0
                                If bBoard Then
                                    dblBoardPly = boardPly(k)
                                End If
                                '支撑柱
                                Dim dbBdTPlw As Double = 0
                                If bPole Then
                                    dbBdTPlw = dblBdPoleWidth(k)(i)
                                End If
                                '墙
                                Dim dblBdBelongWVol As Double = 0
                                If bWall Then
                                    dblBdBelongWVol = dblBdTWallWidth(k)(i)
                                End If
                                Dim m1 As Double = 0
                                Dim m2 As Double = 0
                                If bTwall Then
                                    m1 = dblBdMcD(k)(i)
                                    ' Here m2 is dblBdMcArea alone, without dblBdBandRibWid.
                                    m2 = dblBdMcArea(k)(i)
                                End If
                                ' The formula text in this branch starts with strField directly
                                ' after strBD, because no length value is printed.
                                calcResult.formula = calcResult.formula + " + " + strBD +
                                                     strField + CTDbl(intCnt / 1000) +
                                                     strField + strMinus + CTDbl(dblBoardPly / 1000) + strField + strMinus +
                                                     CTDbl(intBdTopLen(k)(i) / 1000) +
                                                     strMinus + CTDbl(dbBdTPlw / 1000) + strMinus +
                                                     CTDbl(dblBdBelongWVol / 1000) +
                                                     strMinus + CTDbl(m1 / 1000) + strMinus + CTDbl(m2 / 1000 / 1000)

                                '进行计算过程，(m)
                                calcResult.result +=
                                    (intCnt - dblBoardPly) *
                                    (intBdTopLen(k)(i) - dbBdTPlw - dblBdBelongWVol - m1) / 1000 / 1000
                            Next
                        End If
                    End If
                Else
                    ' This branch runs for each wall when no girder rule is present. Worked
                    ' example: intCnt 2800, board 120, top 600, pole 100, m1 0 gives (2800 - 120)
                    ' * (600 - 100) / 1000 / 1000 = 1.34.
                    If intBdCnt IsNot Nothing AndAlso intBdCnt.Length > 0 Then
                        If intBdCnt(k) IsNot Nothing Then
                            For i As Integer = 0 To intBdCnt(k).Length - 1
                                ' intBdCntPly(k) must have at least as many entries as
                                ' intBdCnt(k), because both are read with the same index i.
                                Dim intCnt As Integer = intBdCnt(k)(i) - intBdCntPly(k)(i)
                                Dim dblBoardPly As Double = 0
                                If bBoard Then
                                    dblBoardPly = boardPly(k)
                                End If
                                '支撑柱
                                Dim dbBdTPlw As Double = 0
                                If bPole Then
                                    dbBdTPlw = dblBdPoleWidth(k)(i)
                                End If
                                '墙
                                Dim dblBdBelongWVol As Double = 0
                                If bWall Then
                                    dblBdBelongWVol = dblBdTWallWidth(k)(i)
                                End If
                                Dim m1 As Double = 0
                                Dim m2 As Double = 0
                                ' Only bTwall brings m1 into the height term. When bTwall is off,
                                ' m1 and m2 stay 0 and still print as zero terms.
                                If bTwall Then
                                    m1 = dblBdMcD(k)(i)
                                    m2 = dblBdMcArea(k)(i)
                                End If
                                calcResult.formula = calcResult.formula + " + " + strBD +
                                                     strField + CTDbl(intCnt / 1000) +
                                                     strField + strMinus + CTDbl(dblBoardPly / 1000) + strField + strMinus +
                                                     CTDbl(intBdTopLen(k)(i) / 1000) +
                                                     strMinus + CTDbl(dbBdTPlw / 1000) + strMinus +
                                                     CTDbl(dblBdBelongWVol / 1000) +
                                                     strMinus + CTDbl(m1 / 1000) + strMinus + CTDbl(m2 / 1000 / 1000)

                                '进行计算过程，(m)
                                calcResult.result +=
                                    (intCnt - dblBoardPly) *
                                    (intBdTopLen(k)(i) - dbBdTPlw - dblBdBelongWVol - m1) / 1000 / 1000
                            Next
                        End If
                    End If
                End If
            Next
        End If

        '格式化输出
        If Not calcResult.formula.Length = 0 Then
            ' Each segment starts with " + ", so dropping the first three characters removes the
            ' whole leading separator.
            calcResult.formula = calcResult.formula.Substring(3, calcResult.formula.Length - 3)
        End If


        ' The non-rectangular case discards the text and the value only after both are built. The
        ' deduction listing below still runs with colCheck, so the recorded ids are reported even
        ' when the result is 0.
        If Not isRect Then
            calcResult.formula = ""
            calcResult.result = 0
        End If
        '扣减项的设置内容显示在计算表达式的下一行
        GetDedectionsCheckContent(curEle, colCheck, CurType, countItem, calcResult)
    End Sub

    '''<summary>
    '''墙梁包文的体积
    '''</summary>
    '''<remarks></remarks>
    Private Sub CalcQWallGirderBaoWenVol(wallList As List(Of Autodesk.Revit.DB.Wall), colWallParam As Collection, isRect As Boolean, ply As Double, arrRule As ArrayList, boardPly As Double(), qm3DCheckIdClass As QM3DCheckIdClass, ByRef calcResult As CptLib.CalcResult, countItem As String)
        '是否扣柱子
        Dim bPole As Boolean = False
        ' The flow is the same as the area method: rules, then segmentation, then per-segment sum.
        ' The sum is wrapped and scaled by ply at the end. colDeductSub is again Nothing unless
        ' the pole rule is present.
        Dim colDeductSub As Collection = Nothing
        '是否扣减多段墙
        Dim bTwall As Boolean = False
        '是否扣减板
        Dim bBoard As Boolean = False
        '是否扣减梁
        Dim bGirder As Boolean = False
        '是否扣减墙
        Dim bWall As Boolean = False

        '记录做了扣减的构件
        Dim colCheck As New Collection

        '组装规则
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            '扣柱
            If arrRule.Contains(strPole) Then
                bPole = True
                ' colPole is the class-level pole set that Getgirder receives as its deduction
                ' source.
                colDeductSub = colPole
                '记录哪个做了扣减
                For Each plId As Integer In qm3DCheckIdClass.colPole
                    If Not colCheck.Contains(CStr(plId)) Then
                        ' The string key lets an id shared by several rule lists be stored once
                        ' and avoids a duplicate-key error from Collection.Add.
                        colCheck.Add(plId, plId.ToString)
                    End If
                Next
            End If

            '扣多段墙
            If arrRule.Contains(strTWall) Then
                ' bWall enables subtraction of dblBdTWallWidth from the height term for every
                ' segment.
                bWall = True
                '记录哪个做了扣减
                For Each wallId As Integer In qm3DCheckIdClass.colWall
                    If Not colCheck.Contains(CStr(wallId)) Then
                        colCheck.Add(wallId, wallId.ToString)
                    End If
                Next
            End If

            '扣板
            If arrRule.Contains(strBoardTBoard) OrElse arrRule.Contains(strBoardCpBoard) Then
                ' With a board rule active, boardPly(k) is subtracted from the count term of each
                ' segment of wall k.
                bBoard = True
                '记录哪个做了扣减
                For Each boardId As Integer In qm3DCheckIdClass.colBoard
                    If Not colCheck.Contains(CStr(boardId)) Then
                        colCheck.Add(boardId, boardId.ToString)
                    End If
                Next
            End If

            '扣马蹬筋
            If arrRule.Contains(strDW_MCDrib) Then
                '记录哪个做了扣减
                For Each itemId As Integer In qm3DCheckIdClass.colMCD
                    ' MCD ids are listed for the deduction listing only. No flag changes the sum
                    ' here.
                    If Not colCheck.Contains(CStr(itemId)) Then
                        colCheck.Add(itemId, itemId.ToString)
                    End If
                Next
            End If

            '扣墙,包柱时端头叠加墙
            If arrRule.Contains(strG_wall_Girder) OrElse arrRule.Contains(strGWallDeduct) Then
                ' bTwall turns on the m1 subtraction and the m2 display.
                bTwall = True
            End If
            '扣梁  
            If arrRule.Contains(strG_Girder_Wall) OrElse arrRule.Contains(strQDeductGirder) Then
                ' The girder rule switches the loop to the branch whose sum includes dblBdLen.
                bGirder = True
                '记录哪个做了扣减
                For Each itemId As Integer In qm3DCheckIdClass.colgirder
                    If Not colCheck.Contains(CStr(itemId)) Then
                        colCheck.Add(itemId, itemId.ToString)
                    End If
                Next
            End If
        End If

        ' These arrays have the same per-wall, per-segment layout as in the area method, indexed
        ' by k and i.
        Dim intBdCnt As Integer()() = New Integer(wallList.Count)() {}
        Dim intBdCntPly As Integer()() = New Integer(wallList.Count)() {}
        Dim dblBdLen As Double()() = New Double(wallList.Count)() {}
        Dim intBdTopLen As Integer()() = New Integer(wallList.Count)() {}
        Dim dblBdPoleWidth As Double()() = New Double(wallList.Count)() {}
        '扣墙 
        Dim dblBdTWallWidth As Double()() = New Double(wallList.Count)() {}
        Dim dblBdMcD As Double()() = New Double(wallList.Count)() {}
        Dim dblBdMcArea As Double()() = New Double(wallList.Count)() {}
        Dim dblBdBandRibWid As Double()() = New Double(wallList.Count)() {}

        ' A single newValues reference is shared across all Getgirder calls in this method.
        Dim newValues As Collection = Nothing
        '需要分段多线 
        If wallList IsNot Nothing AndAlso wallList.Count > 0 Then
            For k As Integer = 0 To wallList.Count - 1
                Dim wall As Autodesk.Revit.DB.Wall = wallList.Item(k)
                ' A Nothing wall leaves its array slots as Nothing and is skipped in the sum.
                If wall Is Nothing Then
                    Continue For
                End If
                Dim gBlk As CadLib.GraphicsBlock = Nothing
                '当是选中构件计算的时候,根据选中的墙,获取对应的回筋线,directionObject是回筋线
                If colWallParam IsNot Nothing AndAlso colWallParam.Count > 0 Then
                    ' Only walls keyed in colWallParam are processed when it has entries.
                    If Not colWallParam.Contains(CStr(wall.Id.IntegerValue)) Then
                        Continue For
                    End If
                    ' The linked block is looked up by the wall id string.
                    Dim curColPlJig As Collection = colWallParam.Item(CStr(wall.Id.IntegerValue))
                    If Not curColPlJig Is Nothing Then
                        If curColPlJig.Count > 0 Then
                            '取出关联的回筋线
                            gBlk = curColPlJig.Item(2)
                        End If
                    End If

                End If
                ' Without a linked block this wall gets no segments and adds no term.
                If Not gBlk Is Nothing Then
                    '取值,获取线上符合条件的柱,然后根据柱的数量，返回需要把线分为几段,例如返回是1,需要分为2段
                    Getgirder(
                        colGirder, colDeductSub, colTwall, gBlk,
                        wall, intBdCnt(k), intBdCntPly(k), dblBdLen(k), intBdTopLen(k),
                        dblBdPoleWidth(k),
                        dblBdTWallWidth(k), dblBdMcD(k), dblBdMcArea(k),
                        dblBdBandRibWid(k),
                        newValues, colCheck, countItem)
                End If
            Next

        End If

        '计算
        If wallList IsNot Nothing AndAlso wallList.Count > 0 Then
            ' The sum here is the same as in the area method and is scaled by ply only after the
            ' loop.
            For k As Integer = 0 To wallList.Count - 1
                If bGirder Then

                    If dblBdLen IsNot Nothing AndAlso dblBdLen.Length > 0 Then
                        If dblBdLen(k) IsNot Nothing Then
                            For i As Integer = 0 To dblBdLen(k).Length - 1
                                ' Example: intBdCnt 3000 and intBdCntPly 200 give intCnt 2800.
                                Dim intCnt As Integer = intBdCnt(k)(i) - intBdCntPly(k)(i)
                                Dim dblBoardPly As Double = 0
                                If bBoard Then
                                    dblBoardPly = boardPly(k)
                                End If
                                '支撑柱
                                Dim dbBdTPlw As Double = 0
                                If bPole Then
                                    dbBdTPlw = dblBdPoleWidth(k)(i)
                                End If
                                '墙
                                Dim dblBdBelongWVol As Double = 0
                                If bWall Then
                                    dblBdBelongWVol = dblBdTWallWidth(k)(i)
                                End If
                                Dim m1 As Double = 0
                                Dim m2 As Double = 0
                                ' In this branch m2 includes the band rib width and is shown only
                                ' in the formula.
                                If bTwall Then
                                    m1 = dblBdMcD(k)(i)
                                    m2 = dblBdMcArea(k)(i) + dblBdBandRibWid(k)(i)
                                End If
                                ' This text becomes the inside of the bracket that the ply
                                ' multiplication wraps later.
                                calcResult.formula = calcResult.formula + " + " + strBD + CTDbl(dblBdLen(k)(i) / 1000) +
                                                     strField +
                                                     strMinus + CTDbl(intCnt / 1000) +
                                                     strField + strMinus + CTDbl(dblBoardPly / 1000) + strField + strMinus +
                                                     CTDbl(intBdTopLen(k)(i) / 1000) +
                                                     strMinus + CTDbl(dbBdTPlw / 1000) + strMinus + CTDbl(dblBdBelongWVol / 1000) +
                                                     strMinus + CTDbl(m1 / 1000) + strMinus + CTDbl(m2 / 1000 / 1000)

                                '进行计算过程，
                                calcResult.result +=
                                    (dblBdLen(k)(i) + intCnt -
                                     dblBoardPly) *
                                    (intBdTopLen(k)(i) - dbBdTPlw -
                                     dblBdBelongWVol - m1) / 1000 / 1000
                            Next
                        End If
                    ElseIf intBdCnt IsNot Nothing AndAlso intBdCnt.Length > 0 Then
                        ' Segments are counted from intBdCnt(k) in this branch, so the other
                        ' arrays for wall k need at least as many entries.
                        If intBdCnt(k) IsNot Nothing Then
                            For i As Integer = 0 To intBdCnt(k).Length - 1
                                Dim intCnt As Integer = intBdCnt(k)(i) - intBdCntPly(k)(i)
                                Dim dblBoardPly As Double = 0
                                If bBoard Then
                                    dblBoardPly = boardPly(k)
                                End If
                                '支撑柱
                                Dim dbBdTPlw As Double = 0
                                If bPole Then
                                    dbBdTPlw = dblBdPoleWidth(k)(i)
                                End If
                                '墙
                                Dim dblBdBelongWVol As Double = 0
                                If bWall Then
                                    dblBdBelongWVol = dblBdTWallWidth(k)(i)
                                End If
                                Dim m1 As Double = 0
                                Dim m2 As Double = 0
                                If bTwall Then
                                    m1 = dblBdMcD(k)(i)
                                    ' m2 here excludes dblBdBandRibWid.
                                    m2 = dblBdMcArea(k)(i)
                                End If
                                calcResult.formula = calcResult.formula + " + " + strBD +
                                                     strField +
                                                     CTDbl(intCnt / 1000) +
                                                     strField + strMinus + CTDbl(dblBoardPly / 1000) + strField + strMinus +
                                                     CTDbl(intBdTopLen(k)(i) / 1000) +
                                                     strMinus + CTDbl(dbBdTPlw / 1000) + strMinus +
                                                     CTDbl(dblBdBelongWVol / 1000) +
                                                     strMinus + CTDbl(m1 / 1000) + strMinus + CTDbl(m2 / 1000 / 1000)

                                '进行计算过程，(m)
                                calcResult.result +=
                                    (intCnt - dblBoardPly) *
                                    (intBdTopLen(k)(i) - dbBdTPlw - dblBdBelongWVol - m1) / 1000 / 1000
                            Next
                        End If
                    End If
                Else
                    ' Without a girder rule, each segment adds (intCnt - board) * (top - pole -
                    ' wall - m1) / 1000 / 1000 before the ply scaling.
                    If intBdCnt IsNot Nothing AndAlso intBdCnt.Length > 0 Then
                        If intBdCnt(k) IsNot Nothing Then
                            For i As Integer = 0 To intBdCnt(k).Length - 1
                                ' The count term is reduced by its ply value before any board
                                ' thickness is subtracted.
                                Dim intCnt As Integer = intBdCnt(k)(i) - intBdCntPly(k)(i)
                                Dim dblBoardPly As Double = 0
                                If bBoard Then
                                    dblBoardPly = boardPly(k)
                                End If
                                '支撑柱
                                Dim dbBdTPlw As Double = 0
                                If bPole Then
                                    dbBdTPlw = dblBdPoleWidth(k)(i)
                                End If
                                '墙
                                Dim dblBdBelongWVol As Double = 0
                                If bWall Then
                                    dblBdBelongWVol = dblBdTWallWidth(k)(i)
                                End If
                                Dim m1 As Double = 0
                                Dim m2 As Double = 0
                                If bTwall Then
                                    m1 = dblBdMcD(k)(i)
                                    m2 = dblBdMcArea(k)(i)
                                End If
                                calcResult.formula = calcResult.formula + " + " + strBD +
                                                     strField +
                                                     CTDbl(intCnt / 1000) +
                                                     strField + strMinus + CTDbl(dblBoardPly / 1000) + strField + strMinus +
                                                     CTDbl(intBdTopLen(k)(i) / 1000) +
                                                     strMinus + CTDbl(dbBdTPlw / 1000) + strMinus +
                                                     CTDbl(dblBdBelongWVol / 1000) +
                                                     strMinus + CTDbl(m1 / 1000) + strMinus + CTDbl(m2 / 1000 / 1000)

                                '进行计算过程，(m)
                                calcResult.result +=
                                    (intCnt - dblBoardPly) *
                                    (intBdTopLen(k)(i) - dbBdTPlw - dblBdBelongWVol - m1) / 1000 / 1000
                            Next
                        End If
                    End If
                End If
            Next
        End If

        '格式化输出
        If Not calcResult.formula.Length = 0 Then
            ' This strip must run before the wrap below. Otherwise it would cut the start of
            ' strPolyLine instead of the leading " + " separator.
            calcResult.formula = calcResult.formula.Substring(3, calcResult.formula.Length - 3)
        End If

        '格式化输出
        calcResult.formula = strPolyLine + "[" + calcResult.formula + "]" + strMulty + CTDbl(ply / 1000)
        '乘以厚度
        calcResult.result = calcResult.result * ply / 1000

        ' At this point the result has already been multiplied by ply / 1000. For example, a
        ' summed value of 1.608 with ply 200 gives 0.3216. Non-rectangular input still clears both
        ' the text and the value, and the deduction listing is still produced.
        If Not isRect Then
            calcResult.formula = ""
            calcResult.result = 0
        End If
        '扣减项的设置内容显示在计算表达式的下一行
        GetDedectionsCheckContent(curEle, colCheck, CurType, countItem, calcResult)
    End Sub

End Class
