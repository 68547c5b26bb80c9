' Turns a collection of imported drawing primitives (polylines and arcs) into center lines for
' doors, paired wall edges and windows, and reports any primitive it cannot classify. The
' constructor runs the whole analysis in a fixed order. First it drops short segments. It then
' turns door groups of an arc plus touching lines into door lines in mDoorCol and pairs
' equal-length overlapping lines crossed by other lines into union blocks. Finally it groups the
' remaining parallel lines into collinear rows and then into window blocks in mMcdObjCol. The door
' and wall-pair steps queue consumed indices in mIndexList, and the constructor removes them
' afterwards from the highest index down. Callers read results through GetMcdCenterLineCol,
' GetWindowWall and GetArcCenterLineCol; GetWindowWall removes the blocks it processes, which
' changes what GetMcdCenterLineCol returns after it.
Imports System.Math
Imports RebarChange
Imports CadLib
Imports GraphicsMathLib
Imports SqlDbOperating
Imports AzRevitDataClass

Public Class MCDLogicServe
    ''' <summary>
    ''' Largest perpendicular gap, in drawing units, allowed between two parallel equal-length lines
    ''' in the polyline overload of GroupLine for the second one to be filed as a window partner.
    ''' </summary>
    Const MAX_WINDOWS_LENGTH As Double = 300
    ''' <summary>
    ''' Minimum length passed to FilterMcdLine by the constructor; the test is inclusive, so a line
    ''' of 500 or 450 units is dropped and reported while one of 501 is kept.
    ''' </summary>
    Const MIN_LINE_LENTH As Integer = 500
    ''' <summary>
    ''' Largest distance from a same-length partner's first point to the crossed seed line in
    ''' GetTLMCenterLine; partners farther away than this are not paired with the seed.
    ''' </summary>
    Const WALL_MAX_HD As Integer = 500
    ''' <summary>
    ''' Working set of candidate primitives, addressed by 1-based position. The constructor points
    ''' it at the filtered input, each later step shrinks it, and whatever is still in it when the
    ''' constructor ends is reported as unanalysed.
    ''' </summary>
    Dim mcdCol As New Collection
    ''' <summary>
    ''' Arcs of type ArcType that GetArcCenterLineCol groups by center point; that method removes
    ''' the arcs it groups from this collection.
    ''' </summary>
    Dim mArcCol As New Collection
    ''' <summary>
    ''' Output of GetOrderCol: one ArrayList per parallel group, each holding ordered ArrayLists of
    ''' collinear LineType rows; read by GetWindowCol.
    ''' </summary>
    Dim mParallelCol As New Collection
    ''' <summary>
    ''' Union blocks produced by GetTLMCenterLine and GetMcdGraphicBlock; read by GetObjCenterLines
    ''' and consumed by GetWindowWall.
    ''' </summary>
    Dim mMcdObjCol As New Collection
    ''' <summary>
    ''' Door center lines as LineType values tagged "M", filled by GetDoorCenterLineCol and returned
    ''' by GetMcdCenterLineCol.
    ''' </summary>
    Dim mDoorCol As New Collection
    ''' <summary>
    ''' Blocks read by GetMLCCenterLines, which turns the bounding box of each into a horizontal
    ''' line.
    ''' </summary>
    Dim MLCCenterLines As New Collection
    ''' <summary>
    ''' Indices into mcdCol waiting to be removed. InsertIndexList keeps them unique and in
    ''' descending order, so removing them one by one never shifts an index that is still waiting.
    ''' </summary>
    Dim mIndexList As New List(Of Integer)
    ''' <summary>
    ''' Optional sink for primitives that could not be classified; every site that reports to it
    ''' first checks it for Nothing, so passing Nothing simply turns reporting off.
    ''' </summary>
    Dim mReFailList As New List(Of InspectClass)
    ''' <param name="mcdLineCol">导入时获取的数据，主要是易错处处理</param>
    Sub New(mcdLineCol As Collection, textCol As Collection, Optional mReFailList As List(Of InspectClass) = Nothing)
        ' The parameter has the same name as the field, so in this constructor mReFailList means
        ' the parameter; after this assignment both refer to the same list.
        Me.mReFailList = mReFailList
        '第一步：筛选 小于隔号比例、金属、非用到的图层、德区、图框线 保留可能是墙线的线
        FilterMcdLineData(mcdLineCol)
        ' Collection is a reference type, so mcdCol now refers to the caller's collection itself
        ' and every later removal also shrinks the collection the caller passed in.
        mcdCol = mcdLineCol
        '第二步：获取疑似梁线，洞口线，造型线
        GetDoorCenterLineCol(mDoorCol)
        ' mIndexList is in descending order, so removing for example 9, then 6, then 4 leaves the
        ' positions of 6 and 4 unchanged when 9 is removed.
        For Each index In mIndexList
            mcdCol.Remove(index)
        Next
        ' Cleared so that the wall-pair step below queues only its own indices.
        mIndexList.Clear()
        '第二步：获取疑似中心线，已排除造型线，洞口线
        FilterMcdLine(mcdCol, MIN_LINE_LENTH)    '进行长度小于500的筛选
        GetTLMCenterLine(mcdCol)   '不考虑疑似梁
        For Each index In mIndexList
            mcdCol.Remove(index)
        Next
        mIndexList.Clear()
        '第三步：初始化分析 
        InitSplitData(mcdCol)
        '第五步：获得窗的块
        GetMcdGraphicBlock(mMcdObjCol)
        '返回段码表中分析不成功的线段
        If mReFailList IsNot Nothing Then
            ' Whatever no step consumed is still in mcdCol here and is reported as unanalysed.
            For Each obj As GraphicsBlock In mcdCol
                mReFailList.Add(InspectClass.AddNonData(obj))
            Next
        End If
    End Sub
    '' <summary>
    ' 过滤错误的数据
    ''' </summary>
    ''' <param name="mcdLineCol"></param>
    Private Sub FilterMcdLineData(ByRef mcdLineCol As Collection)
        ' A manual index is used because removing item i shifts the next item into position i; i
        ' only advances when the current item is kept.
        Dim i As Integer = 1
        While i <= mcdLineCol.Count
            Dim obj As Object = mcdLineCol(i)
            If TypeOf obj Is PolyLineBlock Then '进行图元类型是否为直线判断
                Dim line As PolyLineBlock = obj
                '过滤小于200的线段
                If ComponentMath.CalcDistance(line.ps(0), line.ps(1)) <= 200 Then
                    If mReFailList IsNot Nothing Then mReFailList.Add(InspectClass.AddNonData(obj))
                    mcdLineCol.Remove(i)
                Else
                    i += 1
                End If
            Else
                i += 1
            End If
        End While
    End Sub
    '' <summary>
    ' 将小于最小长度的线段过滤出去
    ''' </summary>
    ''' <param name="mcdLineCol"></param>
    Private Sub FilterMcdLine(ByRef mcdLineCol As Collection, minlen As Double)
        ' Same removal pattern as FilterMcdLineData, except that an item that is not a
        ' PolyLineBlock is also removed and reported here.
        Dim i As Integer = 1
        While i <= mcdLineCol.Count
            Dim obj As Object = mcdLineCol(i)
            If TypeOf obj Is PolyLineBlock Then '进行图元类型是否为直线判断
                Dim line As PolyLineBlock = obj
                '过滤小于最小长度的线段
                If ComponentMath.CalcDistance(line.ps(0), line.ps(1)) <= minlen Then
                    If mReFailList IsNot Nothing Then mReFailList.Add(InspectClass.AddNonData(obj))
                    mcdLineCol.Remove(i)
                Else
                    i += 1
                End If
            Else
                If mReFailList IsNot Nothing Then mReFailList.Add(InspectClass.AddNonData(obj))
                mcdLineCol.Remove(i)
            End If
        End While
    End Sub
    '' <summary>
    ' 两分法寻找一个中心线的墙的两边线，一类在另一类的内部再进行处理
    ''' </summary>
    ''' <param name="mcdCol"></param>
    Private Sub GetTLMCenterLine(ByRef mcdCol As Collection)
        ' For each seed line, collects the indices of every other line that intersects it. Only a
        ' seed crossed by at least two lines, which gives a group of three or more indices, goes
        ' on to look for partners. A partner is a line of the same length that overlaps the seed
        ' in projection and lies within WALL_MAX_HD of it. Groups are then deduplicated, the seed
        ' and its last partner are joined into a union block in mMcdObjCol, and all indices of
        ' kept groups are queued for removal.
        Dim i As Integer = 1
        Dim findLineCol As New Collection
        ' The last line is never taken as a seed, but it can still join a group as a crossing line
        ' or as a partner.
        While i <= mcdCol.Count - 1
            Dim twoFindCol As New Collection
            Dim tlm As PolyLineBlock = mcdCol(i)
            Dim j As Integer = 1
            While j <= mcdCol.Count
                ' Skipping j = i keeps a line from counting as its own crossing line.
                If i = j Then
                    j += 1
                Else
                    Dim cline As PolyLineBlock = mcdCol(j)
                    Dim interpt As PointDouble = ComponentMath.GetTowLineIntersecPt(tlm.ps(0), tlm.ps(1), cline.ps(0), cline.ps(1))
                    If CADCommGraphyClass.TowGrapsIsIntersect(tlm, cline) = False Then
                        j += 1
                    Else
                        Dim angle As Double = ComponentMath.GetTowLinesAngle(tlm.ps(0), cline.ps(0), interpt)
                        ' Entries are keyed by their index strings so that Contains(j.ToString)
                        ' can test membership later; the seed i goes in first, so findLine(1) is
                        ' always the seed.
                        If twoFindCol.Count = 0 Then
                            twoFindCol.Add(i, i.ToString)
                            twoFindCol.Add(j, j.ToString)
                        Else
                            twoFindCol.Add(j, j.ToString)
                        End If
                        j += 1
                    End If
                End If
            End While
            If twoFindCol Is Nothing OrElse twoFindCol.Count < 3 Then
                i += 1
            Else
                '搜索第二墙数据
                '当几个属于同一组时，将转换为同一组处理，不会再进行多次
                For j = 1 To mcdCol.Count
                    If i = j Then
                        Continue For
                    Else
                        Dim jline As PolyLineBlock = mcdCol(j)
                        ' A partner must overlap the seed in projection (tolerance 1) and differ
                        ' from it in length by at most 1 unit; 3000 against 3000.6 passes, 3000
                        ' against 3002 does not.
                        If CADComponentMath.LineProjectionline(tlm.ps(0), tlm.ps(1), jline.ps(0), jline.ps(1), 1) = False Then
                            Continue For
                        Else
                            If Abs(ComponentMath.CalcDistance(tlm.ps(0), tlm.ps(1)) - ComponentMath.CalcDistance(jline.ps(0), jline.ps(1))) > 1 Then
                                Continue For
                            Else
                                '原本是将内外线的中心线进行过滤，但是该做法有待验证（所有验证）：因为有些内外线是不平行的（也是一类线解决这个问题）
                                '判断线与线之间
                                If ComponentMath.GetPtToLine(tlm.ps(0), tlm.ps(1), jline.ps(0)) > WALL_MAX_HD Then  '如果该点到中心线上的垂线长度大于WALL_MAX_HD的话不计算
                                    Continue For
                                Else
                                    If twoFindCol.Contains(j.ToString) = False Then
                                        twoFindCol.Add(j, j.ToString)
                                        ' The same group object is appended once for every partner
                                        ' found, and different seeds can produce groups with the
                                        ' same indices; the merge pass below removes both kinds of
                                        ' repeat.
                                        findLineCol.Add(twoFindCol)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                i += 1
            End If
        End While
        '合并完全一样的搜索组
        i = 1
        ' j only advances when col2 is kept, because Remove(j) moves the next group into position
        ' j.
        While i <= findLineCol.Count
            Dim col1 As Collection = findLineCol(i)
            Dim j As Integer = i + 1
            While j <= findLineCol.Count
                Dim col2 As Collection = findLineCol(j)
                If IsSameCol(col1, col2) Then
                    findLineCol.Remove(j)
                Else
                    j += 1
                End If
            End While
            i += 1
        End While
        '获取需要的墙段中心线
        i = 1
        While i <= findLineCol.Count
            Dim findLine As Collection = findLineCol(i)
            ' findLine(1) is the seed and the last entry is the last partner added, so the block
            ' joins the two parallel edge lines; the crossing lines are not part of it.
            Dim startLine As PolyLineBlock = CType(mcdCol(findLine(1)), CadLib.PolyLineBlock)
            Dim endLine As PolyLineBlock = CType(mcdCol(findLine(findLine.Count)), CadLib.PolyLineBlock)
            Dim grph As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(New GraphicsBlock() {startLine, endLine})
            ' A group whose block cannot be built is dropped before the removal loop below, so its
            ' lines stay in mcdCol for the parallel-line step.
            If grph Is Nothing Then
                findLineCol.Remove(i)
            Else
                mMcdObjCol.Add(grph)
                i += 1
            End If
        End While
        ' The index of every line in a kept group, crossing lines included, is queued for removal
        ' from mcdCol.
        For Each findLine As Collection In findLineCol
            For Each index As Integer In findLine
                InsertIndexList(index)
            Next
        Next
    End Sub
    '' <summary>
    ' 获取中心线
    ''' </summary>
    ''' <param name="mcdZxcol"></param>
    Public Sub GetDoorCenterLineCol(ByRef mcdZxcol As Collection)
        ' Returns at once when mcdCol is empty. Otherwise it takes the LineShape center lines from
        ' McdCenterLineCol and appends each one as a LineType tagged "M"; this is how mDoorCol
        ' gets its entries when the constructor passes it in.
        If mcdCol Is Nothing OrElse mcdCol.Count = 0 Then Exit Sub
        Dim zxcol As New Collection
        McdCenterLineCol(zxcol)
        For Each obj In zxcol
            Dim item = CType(obj, LineShape)
            Dim line As RebarChange.LineType
            line.Pt1 = item.Pt1
            line.Pt2 = item.pt2
            line.Tag = "M"
            mcdZxcol.Add(line)
        Next
    End Sub
    ''' <summary>
    ''' Builds door center lines from the index groups that contain an arc. It then keeps merging
    ''' center lines that have the same angle and share an endpoint until no such pair remains.
    ''' </summary>
    Private Sub McdCenterLineCol(ByRef mcdZxcol As Collection)
        '获取门墙的底线数组
        Dim doors As New Collection
        Dim windows As New Collection
        GetMcdIndexCol(doors, windows)
        If doors.Count <> 0 Then
            ' The For bound is fixed on entry, so after a group is removed the i > doors.Count
            ' guard ends the loop, and i -= 1 makes the loop revisit the slot that the next group
            ' moved into.
            For i = 1 To doors.Count '获取门墙的中心线
                If i > doors.Count Then Exit For
                Dim pCol As Collection = doors(i)
                For j = 1 To pCol.Count
                    Dim index As Integer = pCol(j)
                    Dim element As GraphicsBlock = mcdCol(index)
                    ' Only groups holding at least one arc become door lines; a group without an
                    ' arc is left in doors and not used.
                    If TypeOf element Is CadLib.ArcBlock Then
                        GetDoorCenterLine(pCol, mcdZxcol)
                        doors.Remove(i)
                        i -= 1
                        Exit For
                    End If
                Next
            Next
        End If
        ' Two lines with the same angle that share any endpoint, such as (0,0)-(900,0) and
        ' (900,0)-(1800,0), are replaced by one line through the two points that
        ' GetMaxLen2PointByPs picks from all four endpoints.
        For i = 1 To mcdZxcol.Count - 1
            If i > mcdZxcol.Count Then Exit Sub
            Dim line1 As LineShape = mcdZxcol(i)
            For j = i + 1 To mcdZxcol.Count
                Dim line2 As LineShape = mcdZxcol(j)
                If ComponentMath.IsSameAngle(ComponentMath.GetLineAngle(line1.Pt1, line1.pt2), ComponentMath.GetLineAngle(line2.Pt1, line2.pt2)) Then
                    If ComponentMath.IsSamePoint(line1.Pt1, line2.pt2) = True Or ComponentMath.IsSamePoint(line1.Pt1, line2.Pt1) = True Or ComponentMath.IsSamePoint(line1.pt2, line2.pt2) = True Or ComponentMath.IsSamePoint(line1.pt2, line2.Pt1) = True Then
                        Dim pts = CADCommGraphyClass.GetMaxLen2PointByPs(New PointDouble() {line1.Pt1, line1.pt2, line2.Pt1, line2.pt2})
                        line1.Pt1 = pts(0)
                        line1.pt2 = pts(1)
                        ' j is greater than i, so removing j first keeps position i pointing at
                        ' line1's entry for the second removal.
                        mcdZxcol.Remove(j)
                        mcdZxcol.Remove(i)
                        mcdZxcol.Add(line1)
                        ' Setting i to 0 restarts the scan at 1 after the loop step, because the
                        ' merged line was appended at the end and may now match an earlier line;
                        ' the guard above ends the loop once the shrunken collection is passed.
                        i = 0
                        Exit For
                    End If
                Else
                    Continue For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Among all pairs of lines in the group, keeps the pair with the greatest perpendicular
    ''' distance from the first line's start point to the other line. It then builds their center
    ''' line from the midpoints of matching endpoints and appends it as a LineShape.
    ''' </summary>
    Private Sub GetWindowCenterLine(col As Collection, ByRef mcdZxcol As Collection)
        Dim lineArray(1) As PolyLineBlock
        ' Starts at 0.01 so that only pairs farther apart than that count; the same value also
        ' marks that no pair was found.
        Dim maxWidthDistance As Double = 0.01
        Try
            For i = 1 To col.Count
                Dim pIndex As Integer = col(i)
                Dim line As PolyLineBlock = mcdCol(pIndex)
                For j = i + 1 To col.Count
                    Dim close_line As PolyLineBlock = mcdCol(CInt(col(j)))
                    Dim width = ComponentMath.GetPtToLine(close_line.ps(0), close_line.ps(1), line.ps(0))
                    If width > maxWidthDistance Then
                        maxWidthDistance = width
                        lineArray(0) = line
                        lineArray(1) = close_line
                    Else
                        Continue For
                    End If
                Next
            Next
        Catch ex As Exception
            ' An exception, for example from an index whose item is not a PolyLineBlock, is shown
            ' in a message box, and the method carries on with whatever pair it had found before
            ' the failure.
            MsgBox(ex.Message.ToString)
        End Try
        If maxWidthDistance = 0.01 Then '没有得到任何一个数据的情况直接放回
            Exit Sub
        Else
            Dim cLine As New LineShape
            Dim distance As Double
            ' If both lines point the same way, start pairs with start and end with end; otherwise
            ' the second line runs the other way, so its ends are swapped to pair the ends that
            ' face each other.
            If ComponentMath.IsSameAngle1(ComponentMath.GetLineAngle(lineArray(0).ps(0), lineArray(0).ps(1)), ComponentMath.GetLineAngle(lineArray(1).ps(0), lineArray(1).ps(1))) = True Then
                '最终情况下获得了两个数据lineArray(0)和lineArray(1)，通过长度获得了最后中心线 
                distance = ComponentMath.CalcDistance(lineArray(0).ps(0), lineArray(1).ps(0))
                ' GroupLine uses the same call with +10 to push a point past the second argument;
                ' a negative extension of half the gap between two matching endpoints lands on
                ' their midpoint.
                cLine.Pt1 = ComponentMath.GetExtendPt(lineArray(0).ps(0), lineArray(1).ps(0), -distance / 2)
                cLine.pt2 = ComponentMath.GetExtendPt(lineArray(0).ps(1), lineArray(1).ps(1), -distance / 2)
            Else
                distance = ComponentMath.CalcDistance(lineArray(0).ps(0), lineArray(1).ps(1))
                cLine.Pt1 = ComponentMath.GetExtendPt(lineArray(0).ps(0), lineArray(1).ps(1), -distance / 2)
                cLine.pt2 = ComponentMath.GetExtendPt(lineArray(0).ps(1), lineArray(1).ps(0), -distance / 2)
            End If
            '完成直线的中心转换
            mcdZxcol.Add(cLine)
        End If
    End Sub
    ''' <summary>
    ''' For each arc in the group, finds a line whose end meets one end of the arc, with the
    ''' intersection within 40 units of both. It turns the arc's free end and the line's far end
    ''' into a door center line. The line used is removed so that another arc cannot reuse it. If
    ''' any line was produced, every index of the group is queued for removal.
    ''' </summary>
    Private Sub GetDoorCenterLine(col As Collection, ByRef mcdZxcol As Collection)
        Dim hasgen As Boolean = False
        Dim arcCol As New List(Of CadLib.ArcBlock)
        Dim lineCol As New List(Of LineShape)
        '分离数据
        For i = 1 To col.Count
            Dim indexId As Integer = col(i)
            Dim grap As CadLib.GraphicsBlock = mcdCol(indexId)
            If TypeOf grap Is CadLib.ArcBlock Then
                arcCol.Add(grap)
            ElseIf TypeOf grap Is PolyLineBlock Then
                Dim pt1, pt2 As PointDouble
                grap.GetBegEndPoint(pt1, pt2)
                ' Lines shorter than 100 units take no part in matching against the arcs.
                If ComponentMath.CalcDistance(pt1, pt2) < 100 Then Continue For
                Dim lineS As New LineShape
                lineS.Pt1 = pt1
                lineS.pt2 = pt2
                lineCol.Add(lineS)
            Else

            End If
        Next
        '组合数据
        For Each arc In arcCol
            Dim pt1, pt2, originPt As PointDouble
            arc.GetBegEndPoint(pt1, pt2)
            originPt = ComponentMath.GetOriginPtByMbr(CType(arc, CadLib.GraphicsBlock).DblMbr)
            Dim radius As Double = ComponentMath.GetRadiusByMbr(CType(arc, CadLib.GraphicsBlock).DblMbr)
            '取得了线段与中心点半径的位置
            Dim arcLine1 As New LineShape, arcLine2 As New LineShape
            For Each line In lineCol
                Dim TempintersectPt() As PointDouble = Nothing
                ComponentMath.GetArcLineIntersectPt(line.Pt1, line.pt2, originPt, radius, arc.StartAng, arc.EndAng, TempintersectPt)
                '取到了具有点位的点
                If TempintersectPt Is Nothing Then Continue For
                '具有交点
                '延伸得到线段
                Dim ptile As Double = 10
                Dim extpt As PointDouble = ComponentMath.GetExtendPt(line.pt2, line.Pt1, ptile)
                Dim extpt1 As PointDouble = ComponentMath.GetExtendPt(line.Pt1, line.pt2, ptile)
                ' Either of the two arc-line intersection points may be the one on the segment;
                ' the first one found on it is used.
                If (ComponentMath.IsBreakLine(extpt, extpt1, TempintersectPt(0)) = True) Or (ComponentMath.IsBreakLine(extpt, extpt1, TempintersectPt(1)) = True) Then
                    Dim Temp_intersect_Pt As PointDouble
                    If ComponentMath.IsBreakLine(extpt, extpt1, TempintersectPt(0)) Then
                        Temp_intersect_Pt = TempintersectPt(0)
                    Else
                        Temp_intersect_Pt = TempintersectPt(1)
                    End If
                    '找到了点在线段上
                    If ComponentMath.CalcDistance(pt1, Temp_intersect_Pt) <= 40 Or ComponentMath.CalcDistance(pt2, Temp_intersect_Pt) <= 40 Then
                        '具有足够的长度，在自己的线上
                        If ComponentMath.CalcDistance(line.Pt1, Temp_intersect_Pt) <= 40 Or ComponentMath.CalcDistance(line.pt2, Temp_intersect_Pt) <= 40 Then
                            '点就在线段的上面
                            Dim endpt1, endpt2 As PointDouble
                            '一个点在无限远处，另外的一个点在自己的线段上
                            If ComponentMath.GetPtToLine(line.Pt1, line.pt2, pt1) > ComponentMath.GetPtToLine(line.Pt1, line.pt2, pt2) Then
                                ' The arc end farther from the line is the free end (endpt1), and
                                ' the line end farther from the other arc end is the far end
                                ' (endpt2). Example: leaf (0,0)-(0,900) with arc ends (0,900) and
                                ' (900,0). (900,0) is 900 from the line and (0,900) is 0, so
                                ' endpt1 = (900,0). (0,0) is 900 from (0,900) while (0,900) is 0
                                ' from it, so endpt2 = (0,0), giving (900,0)-(0,0).
                                endpt1 = pt1
                                '比较自己点到集合器内的线间的距离
                                If ComponentMath.CalcDistance(line.Pt1, pt2) > ComponentMath.CalcDistance(line.pt2, pt2) Then endpt2 = line.Pt1 Else endpt2 = line.pt2
                            Else
                                endpt1 = pt2
                                If ComponentMath.CalcDistance(line.Pt1, pt1) > ComponentMath.CalcDistance(line.pt2, pt1) Then endpt2 = line.Pt1 Else endpt2 = line.pt2
                            End If
                            ' A zero-length arcLine1 means there is no candidate yet; after that,
                            ' a new candidate replaces it only when it is not longer, so the
                            ' shortest span wins when several lines meet the arc.
                            If ComponentMath.CalcDistance(arcLine1.Pt1, arcLine1.pt2) = 0 Then
                                arcLine1.Pt1 = endpt1
                                arcLine1.pt2 = endpt2
                                arcLine2 = line
                            Else
                                If ComponentMath.CalcDistance(arcLine1.Pt1, arcLine1.pt2) < ComponentMath.CalcDistance(endpt1, endpt2) Then
                                    Continue For
                                Else
                                    arcLine1.Pt1 = endpt1
                                    arcLine1.pt2 = endpt2
                                    arcLine2 = line
                                End If
                            End If
                        Else
                            Continue For
                        End If
                    Else

                    End If
                Else
                    '线段与弧形无交线
                    Continue For
                End If
            Next
            ' An arc with no matching line adds nothing; otherwise the chosen line leaves lineCol
            ' so the next arc in this group cannot use it.
            If ComponentMath.CalcDistance(arcLine1.Pt1, arcLine1.pt2) = 0 Then
                Continue For
            Else
                mcdZxcol.Add(arcLine1)
                lineCol.Remove(arcLine2)
                hasgen = True
            End If
        Next
        ' Every index of the group, not only the arc and line actually used, is queued for removal
        ' once any door line came from it.
        If hasgen Then '如果有获取的线时将集合内的所有线移除
            For Each obj In col
                InsertIndexList(obj)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Keeps mIndexList unique and in descending order. For example, [9,4] with 6 inserted becomes
    ''' [9,6,4]; 12 goes to the front and 2 to the end, and a value already present is ignored.
    ''' </summary>
    Private Sub InsertIndexList(v As Integer)
        If mIndexList.Contains(v) Then Exit Sub
        If mIndexList.Count = 0 Then
            mIndexList.Add(v)
        Else
            If v > mIndexList(0) Then
                mIndexList.Insert(0, v)
                Exit Sub
            End If
            If v < mIndexList(mIndexList.Count - 1) Then
                mIndexList.Insert(mIndexList.Count, v)
                Exit Sub
            End If
            '中间排序
            For i = 0 To mIndexList.Count - 2
                If v < mIndexList(i) AndAlso v > mIndexList(i + 1) Then
                    mIndexList.Insert(i + 1, v)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' 获取门墙窗的边界线
    ''' </summary>
    ''' <param name="doors">门墙序列数据</param>
    ''' <param name="windows">窗数据</param>
    Private Sub GetMcdIndexCol(ByRef doors As Collection, ByRef windows As Collection)
        '1,得到门的points(同一组内的里面已经包含了指向的自己，几何算法简单处理可能出现错误)
        Dim tempdoors As New Collection
        ' OneGroupLine returns one door group per arc, holding the arc's index plus the elements
        ' touching it, and the window groups. Door groups that share any index are merged
        ' transitively, and duplicate window groups are removed.
        Dim tempwindows As New Collection
        OneGroupLine(tempdoors, tempwindows)
        '合并组
        If tempdoors.Count <> 0 Then
            For i = 1 To tempdoors.Count
                If i > tempdoors.Count Then Exit For
                Dim pCol As Collection = tempdoors(i)
                Dim temp_col As Collection = Nothing
                For j = i + 1 To tempdoors.Count
                    If j > tempdoors.Count Then Exit For
                    Dim jCol As Collection = tempdoors(j)
                    ' twoGroup returns Nothing when the groups share no index; otherwise it adds
                    ' pCol's indices into jCol and returns jCol, which becomes pCol while its old
                    ' slot is removed.
                    temp_col = twoGroup(pCol, jCol)
                    If temp_col IsNot Nothing Then
                        pCol = temp_col
                        tempdoors.Remove(j)
                        ' Setting j back to i restarts the inner scan at i+1, because the enlarged
                        ' group may now share an index with a group that was passed earlier.
                        j = i
                    End If
                Next
                If pCol.Count <= 1 Then Continue For
                doors.Add(pCol)
            Next
        End If
        If tempwindows.Count <> 0 Then
            For i = 1 To tempwindows.Count
                If i > tempwindows.Count Then Exit For
                Dim pCol As Collection = tempwindows(i)
                Dim temp_col As Collection = Nothing
                For j = i + 1 To tempwindows.Count
                    If j > tempwindows.Count Then Exit For
                    Dim jCol As Collection = tempwindows(j)
                    If IsSameCol(pCol, jCol) Then
                        tempwindows.Remove(j)
                        j = i
                    Else

                    End If
                Next
            Next
        End If
        ' windows receives the deduplicated collection object itself.
        windows = tempwindows
    End Sub
    ''' <summary>
    ''' Items are integer indices and keys are their strings, so converting each item to a string
    ''' lets Contains find it by key. Equal counts plus every key found means the same index set,
    ''' e.g. {3,7} and {7,3}.
    ''' </summary>
    Private Function IsSameCol(col1 As Collection, col2 As Collection) As Boolean
        If col1.Count <> col2.Count Then Return False
        For i = 1 To col1.Count
            Dim id As String = col1(i)
            If col2.Contains(id) = False Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Changes col2 in place. The first pass only checks for a shared key; the second adds col1's
    ''' missing indices under their string keys, so col1 {2,5} and col2 {5,9} give col2 {5,9,2}.
    ''' </summary>
    Private Function twoGroup(col1 As Collection, col2 As Collection) As Collection
        Dim hasSameId As Boolean = False
        For i = 1 To col1.Count
            Dim sign1 As String = col1(i)
            If col2.Contains(sign1) Then
                hasSameId = True
                Exit For
            End If
        Next
        If hasSameId = False Then Return Nothing
        For i = 1 To col1.Count
            Dim sign As String = col1(i)
            If col2.Contains(sign) Then
                Continue For
            Else
                col2.Add(CInt(sign), sign)
            End If
        Next
        Return col2
    End Function
    ''' <summary>
    ''' Each arc gets a group made of the arc plus every element GroupLine finds touching it. Adding
    ''' i is guarded because Collection.Add throws on a key that is already present, which happens
    ''' when GroupLine matched the arc with itself.
    ''' </summary>
    Private Sub OneGroupLine(ByRef doors As Collection, ByRef windows As Collection)
        '循环所有的group
        Dim doorCol As New Collection
        Dim windowCol As New Collection
        For i = 1 To mcdCol.Count
            Dim ob As GraphicsBlock = mcdCol(i)
            Dim doorLine As New Collection
            Dim windowLine As New Collection
            If TypeOf ob Is CadLib.ArcBlock Then
                Dim arc As CadLib.ArcBlock = ob
                GroupLine(CType(ob, CadLib.ArcBlock), doorLine)
            End If
            If doorLine.Contains(i.ToString) = False Then doorLine.Add(i, i.ToString)
            If windowLine.Contains(i.ToString) = False Then windowLine.Add(i, i.ToString)
            ' A door group needs the element and at least one neighbour; non-arcs only ever hold
            ' their own index, so only arcs can reach two entries.
            If doorLine.Count >= 2 Then doorCol.Add(doorLine)
            If windowLine.Count >= 3 Then windowCol.Add(windowLine)
        Next
        doors = doorCol
        windows = windowCol
    End Sub
    ''' <summary>
    ''' The arc's chord, extended 10 units past each end, stands in for the arc when polylines are
    ''' tested; other arcs are tested against the true arc geometry.
    ''' </summary>
    Private Sub GroupLine(arc As CadLib.ArcBlock, ByRef col As Collection)
        Dim ptile As Double = 10
        Dim pt1, pt2 As PointDouble
        arc.GetBegEndPoint(pt1, pt2)
        pt1 = ComponentMath.GetExtendPt(pt2, pt1, ptile)
        pt2 = ComponentMath.GetExtendPt(pt1, pt2, ptile)
        Dim originPt As PointDouble = ComponentMath.GetOriginPtByMbr(CType(arc, CadLib.GraphicsBlock).DblMbr)
        Dim radius As Double = ComponentMath.GetRadiusByMbr(CType(arc, CadLib.GraphicsBlock).DblMbr)
        For i = 1 To mcdCol.Count
            Dim ob As CadLib.GraphicsBlock = mcdCol(i)
            If TypeOf ob Is ArcBlock Then
                '两个圆弧
                Dim sArc As ArcBlock = ob
                Dim originPt2 As PointDouble = ComponentMath.GetOriginPtByMbr(CType(sArc, CadLib.GraphicsBlock).DblMbr)
                Dim radius2 As Double = ComponentMath.GetRadiusByMbr(CType(sArc, CadLib.GraphicsBlock).DblMbr)
                Dim TempIntersect_Pt() As PointDouble = Nothing
                ComponentMath.GetTowArcIntersectPt(originPt, radius, arc.StartAng, arc.EndAng, originPt2, radius2, sArc.StartAng, sArc.EndAng, TempIntersect_Pt)
                If TempIntersect_Pt Is Nothing Then '点位在线端上，点位在限延伸的线上，两圆之间进行移动
                    Continue For
                Else
                    ' Only arcs that meet this one in exactly one point join the group.
                    If TempIntersect_Pt.Length = 1 Then col.Add(i, i.ToString)
                End If
            ElseIf TypeOf ob Is PolyLineBlock Then
                '线段与圆弧
                Dim pt21, pt22 As PointDouble
                ob.GetBegEndPoint(pt21, pt22)
                pt21 = ComponentMath.GetExtendPt(pt22, pt21, ptile)
                pt22 = ComponentMath.GetExtendPt(pt21, pt22, ptile)
                Dim inter_pt As PointDouble = ComponentMath.GetTowLineIntersecPt(pt1, pt2, pt21, pt22)
                ' The intersection of the two infinite lines must lie within 100 units of one
                ' chord end, and then on both extended segments, so a line counts only where it
                ' meets the arc near an arc end.
                If ComponentMath.CalcDistance(inter_pt, pt1) > 100 And ComponentMath.CalcDistance(inter_pt, pt2) > 100 Then
                    Continue For
                Else
                    If ComponentMath.IsBreakLine(pt21, pt22, inter_pt) AndAlso ComponentMath.IsBreakLine(pt1, pt2, inter_pt) Then
                        col.Add(i, i.ToString)
                    Else

                    End If
                End If
            Else

            End If
        Next
    End Sub
    ''' <summary>
    ''' Arcs whose extended chord crosses this extended line go to doorCol. Polylines go to
    ''' windowCol when they are parallel to it, their lengths differ by less than 2 units and they
    ''' lie within MAX_WINDOWS_LENGTH. The foot of the perpendicular from this line's start must
    ''' also fall on them.
    ''' </summary>
    Private Sub GroupLine(line As CadLib.PolyLineBlock, ByRef doorCol As Collection, ByRef windowCol As Collection)
        Dim pt1, pt2 As PointDouble
        line.GetBegEndPoint(pt1, pt2)
        Dim ptile As Double = 10
        pt1 = ComponentMath.GetExtendPt(pt2, pt1, ptile)
        pt2 = ComponentMath.GetExtendPt(pt1, pt2, ptile)
        For i = 1 To mcdCol.Count
            Dim ob As CadLib.GraphicsBlock = mcdCol(i)
            If TypeOf ob Is CadLib.ArcBlock Then
                Dim arc As CadLib.ArcBlock = ob
                Dim sPt1, sPt2 As PointDouble
                arc.GetBegEndPoint(sPt1, sPt2)
                sPt1 = ComponentMath.GetExtendPt(sPt2, sPt1, ptile)
                sPt2 = ComponentMath.GetExtendPt(sPt1, sPt2, ptile)
                '其中spt1,spt2,构成一条线，pt1,pt2构成了另外的一条线
                Dim interptLine As PointDouble = ComponentMath.GetTowLineIntersecPt(sPt1, sPt2, pt1, pt2)
                If ComponentMath.IsBreakLine(pt1, pt2, interptLine) AndAlso ComponentMath.IsBreakLine(sPt1, sPt2, interptLine) Then
                    doorCol.Add(i, i.ToString)
                End If
            ElseIf TypeOf ob Is CadLib.PolyLineBlock Then
                Dim t3, t4 As PointDouble
                ob.GetBegEndPoint(t3, t4)
                If ComponentMath.IsParallel(pt1, pt2, t3, t4) = True And Abs(ComponentMath.CalcDistance(pt1, pt2) - ComponentMath.CalcDistance(t3, t4)) < 2 Then
                    If ComponentMath.GetPtToLine(t3, t4, pt1) > MAX_WINDOWS_LENGTH Then
                        Continue For
                    Else
                        '得到的是平行线
                        Dim interPt As PointDouble = ComponentMath.NormalLineInterSect(pt1, t3, t4)
                        If ComponentMath.IsBreakLine(t3, t4, interPt) Then
                            windowCol.Add(i, i.ToString)
                        End If
                    End If
                Else
                    Continue For
                End If
            End If
        Next
    End Sub
    '' <summary>
    ' 找到所有的线一将平行的放在一起
    ''' </summary>
    ''' <param name="mcdCol"></param>
    Private Sub InitSplitData(ByRef mcdCol As Collection)
        ' Every polyline branch removes item i, and only polylines reach this step, so i stays at
        ' 1 and the loop always seeds with the first remaining line; j starting at 2 therefore
        ' covers every other line.
        Dim parallelCol As New Collection
        Dim i As Integer = 1
        While i <= mcdCol.Count
            Dim obj As Object = mcdCol(i)
            If TypeOf obj Is PolyLineBlock = False Then
                i += 1
            Else
                '依次寻找平行的线
                Dim line As PolyLineBlock = Nothing
                line = mcdCol(i)
                Dim pColl As New Collection
                Dim j As Integer = 2
                While j <= mcdCol.Count
                    If TypeOf mcdCol(j) Is PolyLineBlock = False Then
                        j += 1
                    Else
                        Dim jline As PolyLineBlock = mcdCol(j)
                        ' Each parallel line is stored as a LineType with endpoints ordered by
                        ' PtOrder and its angle, then removed from mcdCol so that it belongs to
                        ' this group only.
                        If ComponentMath.IsParallel(line.ps(0), line.ps(1), jline.ps(0), jline.ps(1)) Then
                            Dim pLine1 As LineType
                            pLine1 = New LineType
                            pLine1.Pt1 = jline.ps(0)
                            pLine1.Pt2 = jline.ps(1)
                            OrderClass.PtOrder(pLine1.Pt1, pLine1.Pt2)
                            pLine1.Angle = ComponentMath.GetLineAngle(pLine1.Pt1, pLine1.Pt2)
                            pColl.Add(pLine1)
                            '获取了一个平行的
                            mcdCol.Remove(j)   '移除掉
                        Else
                            j += 1 '没有获取到就接续下坐标指向的线段
                        End If
                    End If
                End While
                ' The seed is added last. A seed with no parallel partner is reported and removed,
                ' so every group holds at least two lines.
                If pColl.Count <> 0 Then
                    Dim pLine As New LineType
                    pLine.Pt1 = line.ps(0)
                    pLine.Pt2 = line.ps(1)
                    OrderClass.PtOrder(pLine.Pt1, pLine.Pt2)
                    pLine.Angle = ComponentMath.GetLineAngle(pLine.Pt1, pLine.Pt2)
                    pColl.Add(pLine)
                    parallelCol.Add(pColl) '结束一个线段的平行寻找
                    mcdCol.Remove(i)
                Else
                    '没有发现平行的就剔除
                    If mReFailList IsNot Nothing Then mReFailList.Add(InspectClass.AddNonData(obj))
                    mcdCol.Remove(i)
                End If
            End If
        End While
        GetOrderCol(parallelCol)
    End Sub
    '' <summary>
    ' 将计算过的列表内的平行的数据进行排序组合
    ''' </summary>
    ''' <param name="parallelCol"></param>
    Private Sub GetOrderCol(parallelCol As Collection)
        If parallelCol.Count = 0 Then Exit Sub
        ' For each parallel group, splits the lines into collinear rows using IsOnTheSameLine with
        ' tolerances 2 and 5 and sorts each row with LineSort. It then orders the rows by
        ' comparing their first lines and appends the result to mParallelCol.
        For i = 1 To parallelCol.Count
            Dim pCol As Collection = parallelCol(i)
            Dim j As Integer = 1
            Dim orderCol As ArrayList = New ArrayList
            ' j stays at 1 because the row's first line is removed at the end of each pass, so the
            ' loop ends when pCol is empty; the groups inside parallelCol are emptied by this.
            While j <= pCol.Count
                '先确定一个点然后搜索里面所有相近的点
                Dim pLine As LineType = pCol(j)
                Dim lineCol As New ArrayList
                lineCol.Add(pLine)
                Dim k As Integer = 2
                While k <= pCol.Count
                    Dim nline As LineType = pCol.Item(k)
                    Dim dve As Double = ComponentMath.GetPtToLine(nline.Pt1, nline.Pt2, pLine.Pt1)
                    If CADComponentMath.IsOnTheSameLine(pLine.Pt1, pLine.Pt2, nline.Pt1, nline.Pt2, 2, 5) Then
                        lineCol.Add(nline)
                        pCol.Remove(k)
                    Else
                        k += 1 '没有排序就接续下一个
                    End If
                End While
                pCol.Remove(j) '移除已经计算过的（获取了一组）
                OrderClass.LineSort(lineCol)
                orderCol.Add(lineCol)
            End While
            '从第一组开始进行排序
            j = 0
            ' Exchange sort over the rows: whenever OrderClass.Compare returns True for the first
            ' lines of rows j and k, the two rows swap places, and position j is settled before j
            ' moves on.
            While j <= orderCol.Count - 2
                Dim k As Integer = j + 1
                While k <= orderCol.Count - 1
                    '当进行行比较时如果上面的包含下面的就进行插
                    Dim line1 As LineType = CType(orderCol(j), System.Collections.ArrayList)(0)
                    Dim line2 As LineType = CType(orderCol(k), System.Collections.ArrayList)(0)
                    If OrderClass.Compare(line1.Pt1, line1.Pt2, line2.Pt1, line2.Pt2) = True Then
                        Dim temp As ArrayList = orderCol(j)
                        orderCol(j) = orderCol(k)
                        orderCol(k) = temp
                        '如果上面的线段包含括了下面的线段
                    End If
                    k += 1
                End While
                j += 1
            End While
            '最终获取了一组的线段
            mParallelCol.Add(orderCol)
        Next
    End Sub
    ''' <summary>
    ''' Walks each ordered row list and groups consecutive rows whose first lines lie within 200
    ''' units of each other; each run of two or more rows becomes one ArrayList in the result. For
    ''' example, rows at offsets 0, 120, 240 and 900 give one run of the first three, since the step
    ''' from 240 to 900 exceeds 200.
    ''' </summary>
    Private Function GetWindowCol(mParallelCol As Collection) As Collection
        Dim cMax_width As Double = 200
        Dim normCol As Collection = New Collection
        If mParallelCol.Count = 0 Then Return normCol
        For i = 1 To mParallelCol.Count
            '从每次1开始找一根线
            Dim pCol As ArrayList = mParallelCol(i)
            Dim tempCol As Collection = New Collection
            Dim tempList As New List(Of Integer)
            Dim j As Integer = 0
            While j <= pCol.Count - 2
                Dim line1 As LineType = CType(pCol.Item(j), ArrayList)(0)
                j += 1
                Dim line2 As LineType = CType(pCol.Item(j), ArrayList)(0)
                ' The distance is measured from the next row's first line start to the infinite
                ' line through the current row's first line.
                If ComponentMath.GetPtToLine(line1.Pt1, line1.Pt2, line2.Pt1) <= cMax_width Then
                    If tempCol.Count = 0 Then
                        tempCol.Add(pCol.Item(j - 1))
                        tempCol.Add(pCol.Item(j))
                        tempList.Add(j - 1)
                        tempList.Add(j)
                    Else
                        tempCol.Add(pCol.Item(j))
                        tempList.Add(j)
                    End If
                Else
                    If tempCol.Count <> 0 Then
                        ' The run is copied into a new ArrayList because tempCol is cleared and
                        ' reused for the next run.
                        Dim col As System.Collections.ArrayList = New ArrayList
                        For Each obj In tempCol
                            col.Add(obj)
                        Next
                        normCol.Add(col)
                        tempCol.Clear()
                    Else

                    End If
                End If
            End While
            ' After the loop, j equals pCol.Count - 1 for any non-empty list, so the last open run
            ' is flushed here. Rows whose positions never entered tempList are reported, each
            ' through the first line of the row.
            If j = pCol.Count - 1 Then
                If tempCol.Count <> 0 Then
                    Dim col As System.Collections.ArrayList = New ArrayList
                    For Each obj In tempCol
                        col.Add(obj)
                    Next
                    normCol.Add(col)
                    If mReFailList IsNot Nothing Then
                        For k = 0 To pCol.Count - 1
                            If tempList.Contains(k) = True Then Continue For
                            Dim line1 As LineType = CType(pCol(k), ArrayList)(0)
                            Dim tempgraphy As GraphicsBlock = LayerObjectClass.ConstructGraphy(line1.Pt1, line1.Pt2)
                            mReFailList.Add(InspectClass.AddNonData(tempgraphy))
                        Next
                    End If
                Else
                    If mReFailList IsNot Nothing Then
                        '只有两根窗户线未被添加进去
                        For k = 0 To pCol.Count - 1
                            If tempList.Contains(k) = True Then Continue For
                            Dim line1 As LineType = CType(pCol(k), ArrayList)(0)
                            Dim tempgraphy As GraphicsBlock = LayerObjectClass.ConstructGraphy(line1.Pt1, line1.Pt2)
                            mReFailList.Add(InspectClass.AddNonData(tempgraphy))
                        Next
                    End If
                End If
            End If
        Next
        Return normCol
    End Function
    '' <summary> 
    ' 生成门窗的块
    ''' </summary>
    ''' <param name="mcdObjCol"></param>
    Private Sub GetMcdGraphicBlock(ByRef mcdObjCol As Collection)
        ' Each run is flattened into one list of lines. Then, taking the list's first line again
        ' and again, every later line that overlaps it in projection (tolerance 1) is gathered
        ' with it into one union block and removed. Blocks of two or more lines go to mcdObjCol,
        ' and single lines are reported.
        Dim winCol As Collection = GetWindowCol(mParallelCol)
        '将第三层转为第二层的集合
        Dim tempCol As Collection = New Collection
        For Each item As ArrayList In winCol
            Dim col As ArrayList = New ArrayList
            For Each pCol As ArrayList In item
                For Each pLine As LineType In pCol
                    col.Add(pLine)
                Next
            Next
            tempCol.Add(col)
        Next
        winCol = tempCol
        '将集合按照点排序，成块,联合成块
        Dim tempGraphy As New Collection
        For i = 1 To winCol.Count
            Dim pCol As ArrayList = winCol(i)
            Dim pColl As New Collection
            Dim keyIndex As New List(Of Integer)
            Dim j As Integer = 0
            ' j stays at 0 because the first line is removed at the end of each pass.
            While j <= pCol.Count - 2
                Dim retGraphy As PolyLineBlock() = Nothing
                Dim pLine1 As LineType = pCol(j)
                Dim k As Integer = j + 1
                While k <= pCol.Count - 1
                    Dim pLine2 As LineType = pCol(k)
                    If CADComponentMath.LineProjectionline(pLine1.Pt1, pLine1.Pt2, pLine2.Pt1, pLine2.Pt2, 1) Then
                        If retGraphy Is Nothing Then
                            ReDim retGraphy(1)
                            retGraphy(0) = LayerObjectClass.ConstructGraphy(pLine1.Pt1, pLine1.Pt2)
                            retGraphy(1) = LayerObjectClass.ConstructGraphy(pLine2.Pt1, pLine2.Pt2)
                        Else
                            ' ReDim Preserve with the current length as the new upper bound grows
                            ' the array by exactly one slot for the new line.
                            ReDim Preserve retGraphy(retGraphy.Length)
                            retGraphy(retGraphy.Length - 1) = LayerObjectClass.ConstructGraphy(pLine2.Pt1, pLine2.Pt2)
                        End If
                        pCol.RemoveAt(k)
                    Else
                        k += 1
                    End If
                End While
                ' A line with no overlapping partner is reported here, and ConstructGraphy then
                ' receives Nothing for it.
                If retGraphy Is Nothing Then
                    If mReFailList IsNot Nothing Then
                        Dim failGraphy As GraphicsBlock = LayerObjectClass.ConstructGraphy(pLine1.Pt1, pLine1.Pt2)
                        mReFailList.Add(InspectClass.AddNonData(failGraphy))
                    End If
                End If
                pCol.RemoveAt(j)
                Dim grap As GraphicsBlock = LayerObjectClass.ConstructGraphy(retGraphy)
                pColl.Add(grap)
            End While
            tempGraphy.Add(pColl)
        Next
        For i = 1 To tempGraphy.Count
            Dim col As Collection = tempGraphy(i)
            For j = 1 To col.Count
                Dim sUnion As UnionBlock = col(j)
                If sUnion.data.Count >= 2 Then
                    mcdObjCol.Add(sUnion)
                Else
                    If sUnion.data.Count = 1 Then
                        If mReFailList IsNot Nothing Then mReFailList.Add(InspectClass.AddNonData(sUnion.data(1)))
                    End If
                End If
            Next
        Next
    End Sub
    Private Sub GetObjCenterLines(ByRef col As Collection, sign As String)
        ' For each union block, the first and last lines after LineSort define an axis through the
        ' midpoints of their start points and of their end points. Every endpoint is projected
        ' onto that axis, and the outermost projections after PtOrder give the center line. For
        ' example, edges (0,0)-(1000,0) and (0,200)-(1000,200) give midpoints (0,100) and
        ' (1000,100).
        For Each obj As UnionBlock In mMcdObjCol
            '获取四个点
            Dim pLineArray As System.Collections.ArrayList = New ArrayList
            For Each line As PolyLineBlock In obj.data
                Dim linet As New RebarChange.LineType
                linet.Pt1 = line.ps(0)
                linet.Pt2 = line.ps(1)
                pLineArray.Add(linet)
            Next
            OrderClass.LineSort(pLineArray)
            Dim pointArray(3) As PointDouble
            pointArray(0) = CType(pLineArray(0), RebarChange.LineType).Pt1
            pointArray(1) = CType(pLineArray(0), RebarChange.LineType).Pt2
            pointArray(2) = CType(pLineArray(pLineArray.Count - 1), RebarChange.LineType).Pt1
            pointArray(3) = CType(pLineArray(pLineArray.Count - 1), RebarChange.LineType).Pt2
            OrderClass.PtOrder(pointArray(0), pointArray(1))
            OrderClass.PtOrder(pointArray(2), pointArray(3))
            Dim pt1 As PointDouble = GetLineCenterPoint(pointArray(0), pointArray(2))
            Dim pt2 As PointDouble = GetLineCenterPoint(pointArray(1), pointArray(3))
            pointArray = Nothing
            '投影到中心线上
            For Each item In pLineArray
                Dim templine As RebarChange.LineType = item
                If pointArray Is Nothing Then
                    ReDim pointArray(1)
                    pointArray(0) = ComponentMath.NormalLineInterSect(templine.Pt1, pt1, pt2)
                    pointArray(1) = ComponentMath.NormalLineInterSect(templine.Pt2, pt1, pt2)
                Else
                    ' Each line contributes two projected points, so the array grows by two slots.
                    ReDim Preserve pointArray(pointArray.Length + 1)
                    pointArray(pointArray.Length - 2) = ComponentMath.NormalLineInterSect(templine.Pt1, pt1, pt2)
                    pointArray(pointArray.Length - 1) = ComponentMath.NormalLineInterSect(templine.Pt2, pt1, pt2)
                End If
            Next
            OrderClass.PtOrder(pointArray, 2) '按长度进行排序
            Dim cline As New RebarChange.LineType
            cline.Pt1 = pointArray(0)
            cline.Pt2 = pointArray(pointArray.Length - 1)
            cline.Tag = sign  '标记名称
            col.Add(cline)
        Next
    End Sub
    ''' <summary>
    ''' Uses the same axis construction as GetObjCenterLines, but only for blocks of three or more
    ''' lines. It also takes the width as the perpendicular distance from the first line's start to
    ''' the last line. Each processed block is removed from mMcdObjCol whether or not its width
    ''' matched, so a later GetMcdCenterLineCol no longer sees it.
    ''' </summary>
    Sub GetWindowWall(widthCol As Collection, ByRef wallCol As Collection)
        '下面是获取的中心线  现在讲平行线变成多义线再变成中心线（会平行线的内外边线与中心线的角度）
        Dim windowLineCol As New Collection
        Dim jdex As Integer = 1
        While jdex <= mMcdObjCol.Count
            Dim obj As UnionBlock = mMcdObjCol(jdex)
            ' Blocks with fewer than three lines stay in mMcdObjCol; jdex advances only for them,
            ' because removing a block moves the next one into position jdex.
            If obj.data.Count < 3 Then
                jdex += 1
                Continue While
            End If
            '获取四个点
            Dim pLineArray As System.Collections.ArrayList = New ArrayList
            For Each _line As PolyLineBlock In obj.data
                Dim linet As New RebarChange.LineType
                linet.Pt1 = _line.ps(0)
                linet.Pt2 = _line.ps(1)
                pLineArray.Add(linet)
            Next
            OrderClass.LineSort(pLineArray)
            Dim pointArray(3) As PointDouble
            pointArray(0) = CType(pLineArray(0), RebarChange.LineType).Pt1
            pointArray(1) = CType(pLineArray(0), RebarChange.LineType).Pt2
            pointArray(2) = CType(pLineArray(pLineArray.Count - 1), RebarChange.LineType).Pt1
            pointArray(3) = CType(pLineArray(pLineArray.Count - 1), RebarChange.LineType).Pt2
            OrderClass.PtOrder(pointArray(0), pointArray(1))
            OrderClass.PtOrder(pointArray(2), pointArray(3))
            Dim pt1 As PointDouble = GetLineCenterPoint(pointArray(0), pointArray(2))
            Dim pt2 As PointDouble = GetLineCenterPoint(pointArray(1), pointArray(3))
            Dim width As Double = ComponentMath.CalcDistance(pointArray(0), ComponentMath.NormalLineInterSect(pointArray(0), pointArray(2), pointArray(3)))
            pointArray = Nothing
            '投影到中心线上
            For Each item In pLineArray
                Dim templine As RebarChange.LineType = item
                If pointArray Is Nothing Then
                    ReDim pointArray(1)
                    pointArray(0) = ComponentMath.NormalLineInterSect(templine.Pt1, pt1, pt2)
                    pointArray(1) = ComponentMath.NormalLineInterSect(templine.Pt2, pt1, pt2)
                Else
                    ReDim Preserve pointArray(pointArray.Length + 1)
                    pointArray(pointArray.Length - 2) = ComponentMath.NormalLineInterSect(templine.Pt1, pt1, pt2)
                    pointArray(pointArray.Length - 1) = ComponentMath.NormalLineInterSect(templine.Pt2, pt1, pt2)
                End If
            Next
            OrderClass.PtOrder(pointArray, 2) '按长度进行排序
            Dim pWall As New Wall
            pWall.pt0 = pointArray(0)
            pWall.pt1 = pointArray(pointArray.Length - 1)
            Dim flag As Boolean = False
            For Each curWidth As Integer In widthCol
                ' CInt rounds to the nearest integer, with halves going to the even number, so a
                ' measured 199.6 matches an entry of 200 while 199.4 does not; a block matching no
                ' entry produces no wall.
                If CInt(width) = curWidth Then
                    flag = True
                    pWall.width = curWidth
                End If
            Next
            If flag = True Then wallCol.Add(pWall)
            mMcdObjCol.Remove(jdex)
            Continue While
        End While
        Exit Sub
    End Sub
    '' <summary>
    ' 获取中心点
    ''' </summary>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    Private Function GetLineCenterPoint(pt1 As PointDouble, pt2 As PointDouble) As PointDouble
        ' Midpoint by averaging the coordinates, e.g. (0,0) and (0,200) give (0,100).
        Dim retPoint As PointDouble
        Dim x1 = (pt1.X + pt2.X) / 2
        Dim y1 = (pt1.Y + pt2.Y) / 2
        retPoint = New PointDouble(x1, y1)
        Return retPoint
    End Function
    Private Function GetMLCCenterLines() As Collection
        Dim retCol As New Collection
        ' Each block becomes a horizontal line across its bounding box at half height, tagged
        ' "MLC"; a box with X from 0 to 1200 and Y from 100 to 300 gives (0,200)-(1200,200).
        For Each ualk As UnionBlock In MLCCenterLines
            Dim mln As RebarChange.LineType
            mln.Pt1 = New PointDouble(CType(ualk, GraphicsBlock).DblMbr.XMin, (CType(ualk, GraphicsBlock).DblMbr.YMax + CType(ualk, GraphicsBlock).DblMbr.YMin) / 2)
            mln.Pt2 = New PointDouble(CType(ualk, GraphicsBlock).DblMbr.XMax, (CType(ualk, GraphicsBlock).DblMbr.YMax + CType(ualk, GraphicsBlock).DblMbr.YMin) / 2)
            mln.Tag = "MLC"
            retCol.Add(mln)
        Next
        Return retCol
    End Function
    Public Function GetMcdCenterLineCol() As Collection
        ' Returns block center lines tagged "C" first, then the door lines from mDoorCol, then the
        ' MLC lines; blocks already removed by GetWindowWall are missing from the first part.
        Dim retCol As New Collection
        GetObjCenterLines(retCol, "C")
        '加入门的线
        For Each doorKy In mDoorCol
            Dim tp As RebarChange.LineType = doorKy
            retCol.Add(tp)
        Next
        For Each obj In GetMLCCenterLines()
            retCol.Add(obj)
        Next
        Return retCol
    End Function
    Public Function GetArcCenterLineCol() As Collection
        Dim retColl As New Collection
        '先将圆弧归类（同一个原点）
        Dim i As Integer = 1
        ' Groups arcs that share a center point; the bound is i < Count because the last arc has
        ' nothing after it to pair with. Arcs with no same-center partner stay in mArcCol and are
        ' not returned.
        While i < mArcCol.Count
            Dim pArc As RebarChange.ArcType = mArcCol(i)
            Dim tempCol As ArrayList = New ArrayList
            Dim j As Integer = i + 1
            While j <= mArcCol.Count
                Dim jarc As RebarChange.ArcType = mArcCol(j)
                If ComponentMath.IsSamePoint(pArc.OriginPt, jarc.OriginPt) Then
                    If tempCol.Count = 0 Then
                        tempCol.Add(pArc)
                        tempCol.Add(jarc)
                    Else
                        tempCol.Add(jarc)
                    End If
                    ' Matched arcs are removed from mArcCol, so a second call sees only arcs that
                    ' were never grouped.
                    mArcCol.Remove(j)
                Else
                    j += 1
                End If
            End While
            If tempCol.Count = 0 Then
                i += 1
                Continue While
            End If
            mArcCol.Remove(i)
            OrderClass.ArcSort(tempCol)
            '开始寻找第一个并且调整第一个范围
            Dim fArc As RebarChange.ArcType = tempCol(0)
            ' The first sorted arc's angle range is widened by GetMaxARC against each other arc in
            ' turn.
            For k = 1 To tempCol.Count - 1
                Dim tArc As RebarChange.ArcType = tempCol(k)
                Dim mstart As Double
                Dim mend As Double
                CADComponentMath.GetMaxARC(fArc.StartAngle, fArc.EndAngle, tArc.StartAngle, tArc.EndAngle, mstart, mend)
                fArc.StartAngle = mstart
                fArc.EndAngle = mend
            Next
            ' The radius is the mean of the first and last sorted arcs, so radii 900 and 1100 give
            ' 1000.
            fArc.Radius = (CType(tempCol(0), RebarChange.ArcType).Radius + CType(tempCol(tempCol.Count - 1), RebarChange.ArcType).Radius) / 2
            retColl.Add(fArc)
        End While
        Return retColl
    End Function
    ''' <summary>
    ''' For each arc, chains together lines that share endpoints within 1 unit. The first line must
    ''' touch an arc end, and later ones must touch a line already in the chain. The arc and its
    ''' chain are combined through ConstructGraphy and the arc is removed; an arc with no touching
    ''' line is left in place and skipped.
    ''' </summary>
    Private Sub UnionDoorData(objCol As Collection)
        '数据时已经以前分拣的弧线和直线,将数据进行获取组合出所有的数据块
        Dim ArcCol As Collection = New Collection
        Dim LineCol As Collection = New Collection
        ArcLineSplit(objCol, ArcCol, LineCol)
        Dim unionCol As Collection = New Collection
        Dim i As Integer = 1
        While i <= ArcCol.Count
            '一根线开始组合
            Dim firstArc As CadLib.ArcBlock = ArcCol(i)
            Dim mpt1, mpt2 As PointDouble
            firstArc.GetBegEndPoint(mpt1, mpt2)
            Dim firstResuny As CadLib.GraphicsBlock() = Nothing
            '开始寻找线段
            Dim tempColl As Collection = New Collection
            Dim j As Integer = 1
            Dim hasAdd As Boolean = False '该限是否被添加到列表内
            While j <= LineCol.Count
                Dim line As CadLib.PolyLineBlock = LineCol(j)
                ' Only the first attached line is matched against the arc ends; hasAdd stays True
                ' afterwards, so further lines attach only through the chain.
                If hasAdd = False Then
                    If IsTowSectHaveSamePoint(mpt1, mpt2, line.ps(0), line.ps(1)) Then
                        tempColl.Add(line)
                        LineCol.Remove(j)
                        hasAdd = True
                        ' Continue While skips j += 1 because Remove(j) has moved the next line
                        ' into position j.
                        Continue While
                    End If
                End If
                For Each pLine As CadLib.PolyLineBlock In tempColl
                    If IsTowSectHaveSamePoint(pLine.ps(0), pLine.ps(1), line.ps(0), line.ps(1)) = True Then
                        tempColl.Add(line)
                        LineCol.Remove(j)
                        ' j = 0 plus the j += 1 below restarts the scan at 1, since a line passed
                        ' earlier may touch the line just added.
                        j = 0
                        Exit For
                    Else

                    End If
                Next
                j += 1
            End While
            If tempColl.Count = 0 Then
                i += 1
            Else
                '有可以的界线，将一个一个联合的数据块添加到col内
                tempColl.Add(firstArc)
                Dim grap As GraphicsBlock = ConstructGraphy(tempColl)
                If grap IsNot Nothing Then
                    unionCol.Add(grap)
                End If
                '将已经组合的圆弧从圆弧集合中移除
                ArcCol.Remove(i)
            End If
        End While
    End Sub
    Private Function ConstructGraphy(tempCol As Collection) As GraphicsBlock
        ' Copies the 1-based Collection into a 0-based array for LayerObjectClass.ConstructGraphy;
        ' an empty collection gives an empty array.
        Dim blocks(tempCol.Count - 1) As CadLib.GraphicsBlock
        For i = 1 To tempCol.Count
            Dim grap As CadLib.GraphicsBlock
            grap = tempCol(i)
            blocks(i - 1) = grap
        Next
        Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(blocks)
    End Function
    '' <summary>
    ' 判断组内分离 两条线的两个点是否有共享点的向量 有返回True
    ''' </summary>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <param name="lept1"></param>
    ''' <param name="lept2"></param>
    ''' <returns></returns>
    Private Function IsTowSectHaveSamePoint(pt1 As PointDouble, pt2 As PointDouble, lept1 As PointDouble, lept2 As PointDouble) As Boolean
        ' Returns True as soon as any endpoint of the first segment lies within tolerance 1 of any
        ' endpoint of the second, checking the four pairs in order and stopping at the first
        ' match.
        If GraphicsMathLib.ComponentMath.IsSamePoint(pt1, lept1, 1) Then
            Return True
        ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(pt1, lept2, 1) Then
            Return True
        ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(pt2, lept1, 1) Then
            Return True
        ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(pt2, lept2, 1) Then
            Return True
        Else

        End If
        Return False
    End Function
    '' <summary>
    ' 将选择集内的线段和圆弧分离出来
    ''' </summary>
    ''' <param name="objCol"></param>
    ''' <param name="arcCol"></param>
    ''' <param name="LineCol"></param>
    Private Sub ArcLineSplit(objCol As Collection, ByRef arcCol As Collection, ByRef LineCol As Collection)
        ' Both outputs are replaced by new collections, so anything the caller passed in is
        ' discarded. Items other than polylines and arcs are ignored, and every item must be a
        ' GraphicsBlock for the loop's cast to succeed.
        arcCol = New Collection
        LineCol = New Collection
        For Each obj As CadLib.GraphicsBlock In objCol
            If TypeOf obj Is CadLib.PolyLineBlock Then
                LineCol.Add(obj)
            ElseIf TypeOf obj Is CadLib.ArcBlock Then
                arcCol.Add(obj)
            Else
                Continue For
            End If
        Next
    End Sub
End Class
