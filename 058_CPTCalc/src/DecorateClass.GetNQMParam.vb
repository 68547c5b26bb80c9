' Computes wall-finish quantities for the finish element curEle along its path nqmGraphy: finish
' length, board thickness, door, window and opening deductions, skirting and trim-line areas, and
' girder areas. For each host wall in wlist it finds where the path lies against the wall's
' nearest parallel side line. It then calls the class's area helpers in a fixed order and appends
' a 17-item result block to IntOutParam; with no walls, one block is built from the path alone.
' Formula strings, DD_DoorWindowArea and dicMCDSideSubLen are ByRef and grow across walls and
' calls, while QM3DCheckIdClass gathers ids of the skirting and trim elements used.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports CADLib
Imports System.Windows.Forms
Imports BaseControlLib.BaseControlClass
Imports ReportCommonLib
Imports TJReportData
Imports ElevationLib
Imports ComponentProper
Imports GraphicsMathLib
Imports RevitLib
Imports System.Collections.ObjectModel
Imports System.Data.SQLite
Imports System.Runtime.CompilerServices

' <summary>
'壁装修
' </summary>
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Every block has the same 17 slots: full length, NQM length, wall height, board thickness,
    ''' door/window area, total area, window params, window count, trim width, window number, door
    ''' params, MCD params, girder area, window area, skirting params, trim params, and an extra
    ''' length.
    ''' </summary>
    Private Sub GetNQMParam(wlist As List(Of Wall), nqmGraphy As GraphicsBlock, ByRef IntOutParam As Collection,
                            ByRef wallSkirtHeight As Double, ByRef DoorAreaFormula As String, ByRef DD_DoorWindowFormula As String, ByRef DD_DoorWindowArea As Double, ByRef girderOutFormula As String, ByRef MLClenFormula As String, ByRef MLClen As Double, ByRef mlcParam As Collection, ByRef isHaveGirder As Boolean, ByRef dicMCDSideSubLen As Dictionary(Of Integer, Double), ByRef QM3DCheckIdClass As QM3DCheckIdClass, isQDorDE As Boolean)
        ' A fresh collection drops results from any earlier call; block k then starts at 1-based
        ' index 17*(k-1)+1.
        IntOutParam = New Collection
        ' Declared Integer, so each CalcLen assigned here is rounded to a whole number.
        Dim outFulllineLen As Integer = 0 '整段长
        Dim outNQMLineLen As Double = 0
        Dim outWallHeight As Double
        Dim otlen As Double
        Dim outMCDParam As Collection = Nothing
        Dim outWindowParam As New Collection
        Dim OutDoorArea As Double = 0
        Dim outWindowCount As Integer = 0
        Dim outWindowNum As Integer = 0
        Dim outWidowArea As Double = 0
        Dim outDoorParam As Collection = Nothing
        Dim outTJXParam As Collection = Nothing
        Dim outGirderArea As Double = 0
        Dim outTotalArea As Double = 0
        Dim outAreaLenParam As Collection = Nothing
        Dim outAreaLenParamTotalLen As Double = 0
        Dim tjxw As Double
        girderOutFormula = ""
        ' This height fills slot 3 of every block and is the fallback ceiling height further down.
        outWallHeight = GetWallHeight(PubModule.m_doc, curEle)
        Dim spolure As New Collection
        Dim zfwtype As Integer = 0
        Dim maxheight As Integer = 0
        MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, curEle, zfwtype, maxheight)
        '内墙面有吊顶，但是墙身没有提取到结构，需要用如下方法判断

        If wlist Is Nothing OrElse wlist.Count = 0 Then
            ' With no host walls, the whole path length is taken as the finish length and no
            ' openings are deducted.
            outFulllineLen = nqmGraphy.CalcLen
            otlen = GetNQMBoardPly(curEle, Nothing, nqmGraphy, 0, colFloor, Nothing, Nothing, False, False, 0, Nothing, QM3DCheckIdClass)
            '奇墙顶 全部扣减 不做处理 2016.08.25

            '墙面踢脚
            MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, curEle, lineDecoUpHeight, lineDecoDownHeight)
            ' If no skirting element is found, wallSkirtHeight keeps the value the caller passed
            ' in.
            Dim qimpw = GetQQbyNWQ(colLineDecorate, PubModule.m_doc, curEle)
            If qimpw IsNot Nothing Then
                RevitDBOClass.GetPropertyValue(qimpw, "sys_top_level", PubModule.m_doc)
                RevitDBOClass.GetPropertyValue(qimpw, "sys_base_level", PubModule.m_doc)
                Dim temlineDecoDownHeight = 0R, temlineDecoUpHeight = 0R
                MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, qimpw, temlineDecoUpHeight, temlineDecoDownHeight)
                wallSkirtHeight = temlineDecoUpHeight - temlineDecoDownHeight
                ' VB Collection.Add throws on a duplicate key, so the id string is checked before
                ' it is added.
                If Not QM3DCheckIdClass.colQQ.Contains(qimpw.Id.IntegerValue.ToString) Then
                    QM3DCheckIdClass.colQQ.Add(qimpw.Id.IntegerValue, qimpw.Id.IntegerValue.ToString)
                End If
            End If


            ' Skirting params are [full length, NQM length, deducted area, skirt height], the same
            ' layout the per-wall path builds.
            outAreaLenParam = New Collection
            outAreaLenParam.Add(outFulllineLen)
            outAreaLenParam.Add(outNQMLineLen)
            ' For example, a 3000 length with a skirt height of 100 adds 300000 to the total area.
            outTotalArea += ((outFulllineLen + outNQMLineLen) * wallSkirtHeight)
            outAreaLenParam.Add(0)
            outAreaLenParam.Add(wallSkirtHeight)

            '梯架线
            Dim tjixw = GetTJXbyNWQ(colLineDecorate, PubModule.m_doc, curEle)
            If tjixw IsNot Nothing Then
                Dim temlineDecoDownHeight0 = 0R, temlineDecoUpHeight0 = 0R
                MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, tjixw, temlineDecoUpHeight0, temlineDecoDownHeight0)
                If Not QM3DCheckIdClass.colTJX.Contains(tjixw.Id.IntegerValue.ToString) Then
                    QM3DCheckIdClass.colTJX.Add(tjixw.Id.IntegerValue, tjixw.Id.IntegerValue.ToString)
                End If
                ' Without a trim element, tjxw keeps its default of 0.
                tjxw = temlineDecoUpHeight0 - temlineDecoDownHeight0
            End If

            outTJXParam = New Collection
            outTJXParam.Add(outFulllineLen)
            outTJXParam.Add(outNQMLineLen)
            outTJXParam.Add(0)
            outTJXParam.Add(tjxw)

            ' Slot order here must match the two per-wall blocks below, because callers read items
            ' by position.
            IntOutParam.Add(outFulllineLen)
            IntOutParam.Add(outNQMLineLen)
            IntOutParam.Add(outWallHeight)
            IntOutParam.Add(otlen)
            IntOutParam.Add(OutDoorArea)
            IntOutParam.Add(outTotalArea)

            IntOutParam.Add(outWindowParam)
            IntOutParam.Add(outWindowCount)
            IntOutParam.Add(tjxw) '奇墙顶扣减
            IntOutParam.Add(outWindowNum)
            IntOutParam.Add(outDoorParam)
            IntOutParam.Add(outMCDParam)
            IntOutParam.Add(outGirderArea)
            IntOutParam.Add(outWidowArea)

            IntOutParam.Add(outAreaLenParam)
            IntOutParam.Add(outTJXParam)
            ' The extra length is always 0 when there are no walls.
            IntOutParam.Add(0)
            Return
        End If

        ' A wall skipped by Continue For adds no block, and the non-parallel fallback returns,
        ' which ends the loop.
        For i As Integer = 0 To wlist.Count - 1
            Dim qwall = wlist(i)
            '增加上下标高
            GetLineDecorateUpDownheight(PubModule.m_doc, qwall, curEle, lineDecoUpHeight, lineDecoDownHeight)

            Dim nqmDecorateWallMidLiney As GraphicsBlock = Nothing
            Dim nqmDecorateWallFullLiney As GraphicsBlock = Nothing
            Dim nqmDecorateWallMoveCrossLine As GraphicsBlock = Nothing
            Dim nqmDecorateWallMoveLine As GraphicsBlock = Nothing
            Dim wallGraphy = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, qwall)
            Dim nqmDecorateWallSideLiney As GraphicsBlock = Nothing
            Dim lastWallSideLiney As GraphicsBlock = Nothing
            ' Starting at Integer.MaxValue lets the first side line win; dis ends as the smallest
            ' absolute distance and is then reused as the move distance.
            Dim dis As Double = Integer.MaxValue
            Dim WallSideLiney = GetWallSideParallelMidLine(qwall, True)
            If WallSideLiney IsNot Nothing Then
                For Each nqmDecorateWallSideLiney1 In WallSideLiney
                    Dim gwidth = Math.Abs(GetTwoObjDist(nqmGraphy, nqmDecorateWallSideLiney1))
                    If gwidth < dis Then
                        lastWallSideLiney = nqmDecorateWallSideLiney1
                        dis = gwidth
                    End If
                Next
            End If

            ' Only walls parallel to the path get an overlap line; for any other wall
            ' nqmDecorateWallMoveCrossLine stays Nothing and the fallback below is taken.
            If LayerObjectClass.IsParallelObj(nqmGraphy, wallGraphy) Then
                nqmDecorateWallSideLiney = lastWallSideLiney
                If nqmDecorateWallSideLiney Is Nothing Then Continue For
                '获取墙体的延长线 '增加奇墙阳角包封线的处理
                If TypeOf (nqmGraphy) Is PolyLineBlock Then  '直线不处理
                    ' Only polyline paths get the extended side line; straight paths use the
                    ' nearest side line as found.
                    nqmDecorateWallSideLiney = GetWallExtensionSideLine(qwall, nqmDecorateWallSideLiney, colWallLB)
                End If
                Dim begPoint As New PointDouble, endPoint As New PointDouble
                nqmDecorateWallSideLiney.GetBegEndPoint(begPoint, endPoint)
                ' CurGraphy is moved by dis with the side line's start point as reference, and its
                ' overlap with the side line is the finish length on this wall; with no overlap
                ' the wall is skipped.
                nqmDecorateWallMoveLine = LayerObjectClass.GetMoveObj(CurGraphy, dis, begPoint)
                nqmDecorateWallMoveCrossLine = LayerObjectClass.GetCrossPartObj(nqmDecorateWallSideLiney, nqmDecorateWallMoveLine)
                If nqmDecorateWallMoveCrossLine Is Nothing Then Continue For
            End If
            nqmDecorateWallFullLiney = GetDecorateMoveToWallLocationLine(qwall, curEle)

            nqmDecorateWallMidLiney = LayerObjectClass.GetCrossPartObj(wallGraphy, nqmDecorateWallFullLiney)

            ' Revit widths are in feet, so × 304.8 gives millimetres, halved and rounded: a 200 mm
            ' wall (0.65617 ft) gives 100.
            Dim extendLen As Integer = qwall.Width * 304.8 / 2

            ' This strip, widened by half the wall width, is the region GetNQMBoardPly1 uses for
            ' board thickness.
            Dim wallFullExtenxionLin = GetAreaObj(nqmDecorateWallMidLiney, extendLen)
            ' Fallback block for a non-parallel wall: path length, zero wall length, wall height
            ' and board thickness, then zeros and empty collections in the same 17 slots. Return
            ' stops processing later walls, but blocks already added remain.
            If nqmDecorateWallMoveCrossLine Is Nothing Then
                IntOutParam.Add(nqmGraphy.CalcLen)
                Dim walllen As Double = 0
                LayerObjectClass.IsParallelObj(nqmGraphy, wallGraphy)
                IntOutParam.Add(walllen)
                IntOutParam.Add(outWallHeight)


                otlen = GetNQMBoardPly(curEle, Nothing, nqmGraphy, 0, colFloor, Nothing, Nothing, False, False, 0, Nothing, QM3DCheckIdClass)

                outWidowArea = 0

                IntOutParam.Add(otlen)
                '临时处理楼板和墙洞
                IntOutParam.Add(0)
                IntOutParam.Add(0)

                IntOutParam.Add(New Collection)
                IntOutParam.Add(0)
                IntOutParam.Add(0)

                IntOutParam.Add(0)
                IntOutParam.Add(New Collection)
                IntOutParam.Add(New Collection)
                IntOutParam.Add(0)
                IntOutParam.Add(outWidowArea)

                IntOutParam.Add(New Collection)
                IntOutParam.Add(New Collection)

                IntOutParam.Add(0)

                Return
            End If
            ' From here on, the overlap length replaces the full path length for this wall.
            outFulllineLen = nqmDecorateWallMoveCrossLine.CalcLen

            '处理房间装修
            otlen = GetNQMBoardPly1(curEle, wallFullExtenxionLin, nqmGraphy, 0, colFloor, Nothing, Nothing, False, False, 0, Nothing, QM3DCheckIdClass)


            outWidowArea = 0
            outMCDParam = New Collection
            outDoorParam = New Collection
            outWindowParam = New Collection
            Dim DoorAreaFormula1 As String = ""
            Dim outWinParam As Double() = Nothing, DoorWinDowParam As Double() = Nothing
            Dim winArea2 As Double
            ' isQDorDE True selects linearDecoHoleCondition; False selects
            ' linearDecoHoleConditionQD.
            If isQDorDE = True Then
                winArea2 = CalcWindowArea(colMCD, nqmDecorateWallFullLiney, qwall, outMCDParam, DoorAreaFormula1, outWinParam, DoorWinDowParam, linearDecoHoleCondition, QM3DCheckIdClass, False)
            Else
                winArea2 = CalcWindowArea(colMCD, nqmDecorateWallFullLiney, qwall, outMCDParam, DoorAreaFormula1, outWinParam, DoorWinDowParam, linearDecoHoleConditionQD, QM3DCheckIdClass, False)
            End If

            Dim formula1 As String = ReturnFormula(outWinParam, DoorWinDowParam)
            ' The formula's final character is dropped before it is wrapped as "+...:"; per wall
            ' DoorAreaFormula gains window, door, then MLC segments in that order.
            If formula1 IsNot Nothing AndAlso formula1.Length > 0 Then formula1 = formula1.Substring(0, formula1.Length - 1)
            If DoorAreaFormula = "" Then
                DoorAreaFormula = "+" & formula1 & ":"
            Else
                DoorAreaFormula &= "+" & formula1 & ":"
            End If

            DoorAreaFormula1 = ""
            Dim doorFormula As String = ""
            Dim outDoorParam1 As Double() = Nothing, doorDoorWinDowParam1 As Double() = Nothing
            Dim winArea1 As Double = CalcDoorArea(colMCD, nqmDecorateWallFullLiney, outWindowCount, qwall, outDoorParam, DoorAreaFormula1, outDoorParam1, doorDoorWinDowParam1, QM3DCheckIdClass, False)
            OutDoorArea = winArea1
            doorFormula = ReturnFormula(outDoorParam1, doorDoorWinDowParam1)
            If doorFormula IsNot Nothing AndAlso doorFormula.Length > 0 Then doorFormula = doorFormula.Substring(0, doorFormula.Length - 1)
            If DoorAreaFormula = "" Then
                DoorAreaFormula = "+" & doorFormula & ":"
            Else
                DoorAreaFormula &= "+" & doorFormula & ":"
            End If
            OutDoorArea += winArea2

            Dim MCLLen As String = String.Empty
            Dim mlcFormula As String = String.Empty
            ' MLClen and mlcParam are the caller's ByRef variables, so this helper's results are
            ' passed straight back out.
            Dim winArea3 As Double = CalcMLCArea(colMCD, nqmDecorateWallFullLiney, curEle, qwall, MCLLen, MLClen, mlcFormula, mlcParam, QM3DCheckIdClass, False)
            OutDoorArea += winArea3

            If DoorAreaFormula = "" Then
                DoorAreaFormula = "+" & MCLLen & ":"
            Else
                DoorAreaFormula &= "+" & MCLLen & ":"
            End If

            ' The entries are read late-bound below through 下标高, 高度, 临边总展开, BZ and ID.
            GetWindowParam(colMCD, qwall, nqmDecorateWallFullLiney, outWindowParam)

            Dim DecorateDownHeight As Double = 0
            '增加天棚线
            Dim tpHeight As String = RevitDBOClass.GetProperValue(curEle, PubModule.m_doc, "目标面层标高")
            ' Text containing 顶面标高 uses GetNQMDDHeight, a numeric string is parsed, and anything
            ' else leaves 0; a result with absolute value below 0.0001 falls back to the wall
            ' height, so "2800" gives 2800 and "" gives the wall height.
            If tpHeight.Contains("顶面标高") Then
                DecorateDownHeight = GetNQMDDHeight(colTp, curEle, False)
            ElseIf IsNumeric(tpHeight) Then
                DecorateDownHeight = CDbl(tpHeight)
            End If
            If Math.Abs(DecorateDownHeight) < 0.0001 Then
                DecorateDownHeight = outWallHeight
            End If

            Dim outDDWindowDoorArea As Double = 0
            ' DecorateDownHeight bounds this area, and the helper also receives
            ' DD_DoorWindowFormula.
            outDDWindowDoorArea += CalcDDWindowDoorArea(colMCD, qwall, nqmDecorateWallMidLiney, Nothing, DecorateDownHeight, DD_DoorWindowFormula)

            ' This total never resets, so it sums over walls on top of the caller's starting
            ' value.
            DD_DoorWindowArea += (winArea3 + outDDWindowDoorArea)
            If DD_DoorWindowFormula = "" Then
                DD_DoorWindowFormula = "+" & MCLLen & ":"
            Else
                DD_DoorWindowFormula &= "+" & MCLLen & ":"
            End If
            ' Only when the formula is exactly "+:" (it was empty and MCLLen was empty) is it
            ' replaced by the area ÷ 1000 ÷ 1000; for example, 1500000 becomes 1.5.
            If DD_DoorWindowFormula = "+:" Then DD_DoorWindowFormula = "+" & CTDbl(outDDWindowDoorArea / 1000 / 1000) & ":"


            Dim componentName As String = MemoryProperDataClass.GetComponentClassName(qwall, PubModule.m_doc, "族名")
            Dim QMPJQQObj As Element = Nothing
            outAreaLenParam = New Collection()
            ' Walls of family 竖墙砖 skip skirting, so their skirting params stay an empty
            ' collection.
            If componentName <> "竖墙砖" Then
                QMPJQQObj = GetQQbyNWQ(colLineDecorate, PubModule.m_doc, curEle)
                '墙面踢脚
                If QMPJQQObj IsNot Nothing Then
                    RevitDBOClass.GetPropertyValue(QMPJQQObj, "sys_top_level", PubModule.m_doc)
                    RevitDBOClass.GetPropertyValue(QMPJQQObj, "sys_base_level", PubModule.m_doc)
                    Dim temlineDecoDownHeight1 = 0R, temlineDecoUpHeight1 = 0R
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, QMPJQQObj, temlineDecoUpHeight1, temlineDecoDownHeight1)
                    wallSkirtHeight = temlineDecoUpHeight1 - temlineDecoDownHeight1
                    If Not QM3DCheckIdClass.colQQ.Contains(QMPJQQObj.Id.IntegerValue.ToString) Then
                        QM3DCheckIdClass.colQQ.Add(QMPJQQObj.Id.IntegerValue, QMPJQQObj.Id.IntegerValue.ToString)
                    End If
                    outAreaLenParam.Add(outFulllineLen)
                    outAreaLenParam.Add(outNQMLineLen)
                    ' outTotalArea is not reset for each wall, so each block carries the running
                    ' total of all walls so far.
                    outTotalArea += ((outFulllineLen + outNQMLineLen) * wallSkirtHeight)


                    outAreaLenParamTotalLen = 0
                    Dim outAreaLenParamTotalAreaBJ As Double = 0
                    ' VB Collection indices are 1-based.
                    For j As Integer = 1 To outWindowParam.Count
                        Dim DecorateWidth As Integer = 0
                        intOutDownHeight = 0
                        Dim flagEditHeight As Integer = 0
                        ' Openings whose BZ is one of the three floor-standing kinds are left out;
                        ' for any other opening IsCross accepts, flagEditHeight × 临边总展开 is
                        ' deducted, e.g. 50 × 3000 = 150000.
                        If IsCross(CInt(intOutDownHeight + wallSkirtHeight), intOutDownHeight, CInt(outWindowParam.Item(j).下标高) + CInt(outWindowParam.Item(j).高度), CInt(outWindowParam.Item(j).下标高), flagEditHeight) AndAlso Not outWindowParam.Item(j).BZ = "坐地窗" AndAlso Not outWindowParam.Item(j).BZ = "坐地洞" AndAlso Not outWindowParam.Item(j).BZ = "坐地墙体矩形洞口" Then
                            outTotalArea -= (flagEditHeight * CInt(outWindowParam.Item(j).临边总展开))
                            outAreaLenParamTotalAreaBJ += (flagEditHeight * CInt(outWindowParam.Item(j).临边总展开))
                            ' When the skirt top is above the opening top, the opening's full
                            ' 临边总展开 is counted as its side length.
                            If intOutDownHeight + wallSkirtHeight > CInt(outWindowParam.Item(j).下标高) + CInt(outWindowParam.Item(j).高度) Then
                                '有踢脚线的时候无坐地窗高度
                                DecorateWidth += CInt(outWindowParam.Item(j).临边总展开)
                            End If
                            '坐地窗高度，无论踢脚线，还是面层，都要扣减
                            If outWindowParam.Item(j).BZ = "坐地窗" Then
                                DecorateWidth += flagEditHeight * 2
                            ElseIf outWindowParam.Item(j).BZ = "坐地洞" Then
                                DecorateWidth += flagEditHeight * 2 + CInt(outWindowParam.Item(j).临边总展开)
                            End If
                            ' Lengths are summed into one entry per opening id: an existing 200
                            ' plus a new 300 is stored as 500. The ByRef dictionary carries these
                            ' entries across walls and calls.
                            Dim mcdid As Integer = outWindowParam.Item(j).ID
                            If dicMCDSideSubLen.ContainsKey(mcdid) Then
                                DecorateWidth += dicMCDSideSubLen.Item(mcdid)
                                dicMCDSideSubLen.Remove(mcdid)
                            End If
                            dicMCDSideSubLen.Add(mcdid, DecorateWidth)
                        End If
                    Next
                    '计算门洞增加的踢脚门槛展开长以及面积
                    Dim DoorAreaLenTotalArea As Double = 0
                    ' The side lengths gathered above go in through dicMCDSideSubLen; a new
                    ' QM3DCheckIdClass is passed, so ids this call records are not added to the
                    ' caller's tracker.
                    Dim outAreaLenBJ As Double = CalcTJXQQMLCArea(colMCD, QMPJQQObj, qwall, "", DoorAreaLenTotalArea, "", dicMCDSideSubLen, New QM3DCheckIdClass())
                    outTotalArea -= outAreaLenBJ
                    outAreaLenParamTotalAreaBJ += outAreaLenBJ
                    outAreaLenParamTotalLen += DoorAreaLenTotalArea
                    ' These two additions complete the four-item skirting layout described for the
                    ' no-wall path.
                    outAreaLenParam.Add(outAreaLenParamTotalAreaBJ)
                    outAreaLenParam.Add(wallSkirtHeight)
                End If

            End If
            '查询是否安装柱子
            Dim outPoleParam As GraphicsBlock() = Nothing

            CalcPoleLen(colPole, qwall, False, outPoleParam)

            '增加梁
            Dim GTAreaFormula As String = ""

            ' spolure is created once before the loop and shared by every wall; outGirderArea is a
            ' running total across walls.
            outGirderArea += getGirderArea(colGirder, nqmDecorateWallMoveCrossLine, qwall, GTAreaFormula, spolure)
            If GTAreaFormula IsNot Nothing AndAlso GTAreaFormula.Length > 0 Then
                If girderOutFormula = "" Then
                    girderOutFormula = "+" & GTAreaFormula.Substring(0, GTAreaFormula.Length - 1) & ":"
                Else
                    girderOutFormula &= "+" & GTAreaFormula.Substring(0, GTAreaFormula.Length - 1) & ":"
                End If

            End If

            Dim TJXFoot As Element = Nothing
            tjxw = 0
            '如果竖墙砖，无梯架线顶
            If MemoryProperDataClass.GetComponentClassName(qwall, PubModule.m_doc, "族名") <> "竖墙砖" Then
                TJXFoot = GetTJXbyNWQ(colLineDecorate, PubModule.m_doc, curEle)
                '墙面踢脚
                If TJXFoot IsNot Nothing Then
                    Dim temlineDecoDownHeight0 = 0R, temlineDecoUpHeight0 = 0R
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, TJXFoot, temlineDecoUpHeight0, temlineDecoDownHeight0)
                    ' tjxw is reset for each wall, so a wall with no trim line uses a width
                    ' of 0.
                    tjxw = temlineDecoUpHeight0 - temlineDecoDownHeight0
                    If Not QM3DCheckIdClass.colTJX.Contains(TJXFoot.Id.IntegerValue.ToString) Then
                        QM3DCheckIdClass.colTJX.Add(TJXFoot.Id.IntegerValue, TJXFoot.Id.IntegerValue.ToString)
                    End If
                End If
            End If

            ' Trim params are [full length, NQM length, deducted trim area, trim width].
            outTJXParam = New Collection
            Dim outTotalTJXArea As Double = 0
            outTJXParam.Add(outFulllineLen)
            outTJXParam.Add(outNQMLineLen)
            For j As Integer = 1 To outWindowParam.Count
                intOutDownHeight = 0
                Dim flagEditHeight As Integer = 0
                ' For overlapping floor-standing openings, the helper's area is added per opening
                ' only if a trim element exists; every other overlapping opening adds
                ' flagEditHeight × 临边总展开.
                If IsCross(CInt(intOutDownHeight + tjxw), intOutDownHeight, CInt(outWindowParam.Item(j).下标高) + CInt(outWindowParam.Item(j).高度), CInt(outWindowParam.Item(j).下标高), flagEditHeight) Then
                    If outWindowParam.Item(j).BZ = "坐地窗" OrElse outWindowParam.Item(j).BZ = "坐地洞" OrElse outWindowParam.Item(j).BZ = "坐地墙体矩形洞口" Then
                        If TJXFoot IsNot Nothing Then
                            outTotalTJXArea += CalcTJXQQMLCArea(colMCD, TJXFoot, qwall, "", New QM3DCheckIdClass())
                        End If
                    Else
                        outTotalTJXArea += (flagEditHeight * CInt(outWindowParam.Item(j).临边总展开))

                    End If
                End If
            Next
            outTJXParam.Add(outTotalTJXArea)
            outTJXParam.Add(tjxw)
            ' The per-wall block is appended in the same slot order. outAreaLenParamTotalLen is
            ' set to 0 only inside the skirting branch, so otherwise it keeps its last value.
            IntOutParam.Add(outFulllineLen)
            IntOutParam.Add(outNQMLineLen)
            IntOutParam.Add(outWallHeight)
            IntOutParam.Add(otlen)
            IntOutParam.Add(OutDoorArea)
            IntOutParam.Add(outTotalArea)

            IntOutParam.Add(outWindowParam)
            IntOutParam.Add(outWindowCount)
            IntOutParam.Add(tjxw) '奇墙顶扣减
            IntOutParam.Add(outWindowNum)
            IntOutParam.Add(outDoorParam)
            IntOutParam.Add(outMCDParam)
            IntOutParam.Add(outGirderArea)
            IntOutParam.Add(outWidowArea)
            IntOutParam.Add(outAreaLenParam)
            IntOutParam.Add(outTJXParam)
            IntOutParam.Add(outAreaLenParamTotalLen)
        Next
    End Sub

End Class
