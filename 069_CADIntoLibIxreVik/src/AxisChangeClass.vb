' Turns recognised CAD axis lines and arcs into Revit grids, then adds dimensions between the
' straight ones. InitInfo stores the grouped and ungrouped lines and arcs, and DrawAxes draws all
' grids in one transaction and the dimensions in a second. DrawLine picks a grid type ("None",
' "All", "TopNone" or "BottomNone") from the number of signs a line carries, trims the line to
' those signs, names the grid from the first sign's text and records it in mGridCol. DrawGridDim
' empties mGridCol into groups of parallel grids. DrawGridX splits each group by type and finds
' neighbours that line up at one or both ends before calling the dimension helper. Every created
' grid and dimension is gathered in the shared succeedElemList.
Imports RevitLibIxreVik
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik.CreateDetailElement
Imports CadLib
Imports RebarChange
Imports GraphicsMathLib
' the helpers this file calls without their class: 078's line geometry, 074's sorters, 030's floors and grids
Imports GraphicsMathLib.ComponentMath
Imports ComponentLib.OrderClass
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.RevitVersionClass

Public Class AxisChangeClass
    Inherits BaseComponet

    '注意item绘制不能重叠同一段 （没有打标高）

    Private Class GridData
        Public grid As Grid
        Public curve As Curve
        ''' <summary>
        ''' Set by IsAxitProjectTop when an "All" grid joins a top group; IsAxitProjectButton then
        ''' drops that grid from the "All" list, so DrawGridX's last pass no longer pairs it.
        ''' </summary>
        Public bn As Boolean = False
    End Class
    ''' <summary>
    ''' Shared by every instance of the class; InitInfo replaces it with a new list, so it holds
    ''' only the grids and dimensions of the latest import.
    ''' </summary>
    Public Shared succeedElemList As New List(Of Element)

    Public zfsigncol As New Collection
    Public zfLinecol As New Collection
    Public zfArcCol As New Collection
    Public ZfTextcol As New Collection
    Public deletezfsigncol As New Collection

    Public zlLineCol As New Collection
    Public zlArcCol As New Collection

    ''' <summary>
    ''' Collection of ArrayLists of ComponentLib.line, read 1-based in drawAllLine; InitInfo
    ''' overwrites this and the three lists below.
    ''' </summary>
    Dim zlLineGroupCol As New Collection
    Dim noGroupLeList As New ArrayList
    Dim zlArcGroupcol As New Collection
    Dim noGroupArcList As New ArrayList
    ''' <summary>
    ''' Suffix counter for ReName; never reset, so suffixes keep rising over every grid this
    ''' instance names.
    ''' </summary>
    Dim m_ReNameId As Double = 0

    ''' <summary>
    ''' 构件成功导入数目
    ''' </summary>
    Dim mConponentSucNum As Integer

    ''' <summary>
    ''' GridData of each straight grid DrawLine created. DrawGridDim removes entries as it groups
    ''' them. Arcs are never added, so they get no dimensions.
    ''' </summary>
    Dim mGridCol As New Collection


    Public Overrides Sub Init()

    End Sub

    ' 导入特殊控件中间转换特有
    Public Sub InitInfo(ByVal zlLineGroupCol As Collection, ByVal noGroupLeList As ArrayList,
                        ByVal zlArcGroupcol As Collection, ByVal noGroupArcList As ArrayList)
        ' Must run before DrawAxes. The lists are stored as references and are drawn as they are,
        ' in drawAllLine's order.
        Me.zlLineGroupCol = zlLineGroupCol
        Me.noGroupLeList = noGroupLeList
        Me.zlArcGroupcol = zlArcGroupcol
        Me.noGroupArcList = noGroupArcList

        succeedElemList = New List(Of Element)
    End Sub
    'zfsigncol （ArrayList）对齐符号的group
    'zlLineCol （ArrayList）所有轴线的Group
    '   包括：符号count=0,符号count=1，存在符号count=2
    'zfLinecol  标识符号
    'ZfTextCol  文字
    'zlArcCol 弧线
    'deletezfsigncol: 由于没有符号的，不用移动，所以，不参与Revit中移动
    ''' <summary>
    ''' 绘制轴网
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DrawAxes()
        ' Grids are committed before the dimension pass. DrawGridDim reads mGridCol, which
        ' DrawLine fills, so the two passes cannot swap.
        Dim tran As New Transaction(m_doc, "Import CAD")
        Try
            tran.Start()
            ' 加载轴网类型到Revit里面
            TypeGird.InitGrid(m_doc)
            drawAllLine()
            tran.Commit()
            tran.Start()
            DrawGridDim()
            tran.Commit()
        Catch ex As Exception
            TaskDialog.Show("提示", ex.Message & ex.StackTrace.ToString)
            tran.Commit()
        End Try
    End Sub

    Private Sub DrawLine(ByVal le As ComponentLib.line)

        Dim ty As GridType = Nothing

        Dim startpt As PointDouble = New PointDouble
        Dim endPt As PointDouble = New PointDouble

        Dim templinept() As PointDouble = {le.linept0, le.linept1}
        ' Sorts the two end points with PtOrder and writes them back into le, so the start/end
        ' choices below, and any later reader of le, see the same order.
        PtOrder(templinept, 2)
        le.linept0 = templinept(0)
        le.linept1 = templinept(1)

        '一条线，有几个号的情况分析
        '一个号
        '两个号
        '软件调整：只要人工参与的，最后只能是一个号或者两个号，方便
        '算法调整：只要算法计算的，因为算法去合并符号，最多两个号。
        'le.zfsign.Length =0 ,不做符号修改
        'le.zfsign.Length=1,修改Line，但是只能通过距离符号远近，判断修改首尾点

        If le.zfsign Is Nothing Then
            ' No sign: the grid keeps the full CAD length and the "None" type, which DrawGridX
            ' never collects, so it gets no dimension.
            ty = TypeGird.NewGirdInstance(m_doc, "None")
            startpt = le.linept0
            endPt = le.linept1

        ElseIf le.zfsign.Length >= 2 Then
            '当符号都有的时候就是正常情况，所以最少是两个符号时，跟两个符号组成的不是Line.frompt，totpt
            '是符号的顺序垂足点组成的线（符号位置最外面）在画线
            '因为：靠近最 外面得符号组的点的= frmpt,totpt(A轴，第一个符号组位置，可能在组的中间，但下一个轴线，可能在A轴外面
            'A轴（不动）符号在A轴中间，但是端点不是frompt，stopt
            ty = TypeGird.NewGirdInstance(m_doc, "All")
            ' Only the first two signs are used. Their origins are sorted, then each is dropped as
            ' a foot onto the line, so the grid runs between the sign positions, not the drawn end
            ' points.
            Dim leCalPt() As PointDouble = {le.zfsign(0).origpt, le.zfsign(1).origpt}
            PtOrder(leCalPt, 2)
            startpt = NormalLineInterSect(leCalPt(0), le.linept0, le.linept1)
            endPt = NormalLineInterSect(leCalPt(1), le.linept0, le.linept1)


        ElseIf le.zfsign.Length = 1 Then
            '找到符号比较近的那个点
            If ComponentMath.CalcDistance(le.zfsign(0).origpt, le.linept0) > _
                ComponentMath.CalcDistance(le.zfsign(0).origpt, le.linept1) Then
                ' Sign nearer linept1: keep linept0 as start and end at the sign's foot. For
                ' example, a sign 100 from linept1 and 5000 from linept0 gives "TopNone".
                ty = TypeGird.NewGirdInstance(m_doc, "TopNone")
                startpt = le.linept0
                endPt = NormalLineInterSect(le.zfsign(0).origpt, le.linept0, le.linept1)
            Else
                ' Sign nearer linept0, or equally far from both: the start moves to the sign's
                ' foot, linept1 stays, and the type is "BottomNone".
                ty = TypeGird.NewGirdInstance(m_doc, "BottomNone")
                startpt = NormalLineInterSect(le.zfsign(0).origpt, le.linept0, le.linept1)
                endPt = le.linept1
            End If
        End If

        ' The elevation comes from the first entry GetRevitFloor returns.
        Dim floorList As List(Of FloorDefinition) = GetRevitFloor(m_doc)
        Dim floor As Level = m_doc.GetElement(floorList.Item(0).mElementId)

        Dim elvation As Double = floor.Elevation


        ' Divides by 304.8, the millimetres in a foot, turning CAD millimetres into Revit's
        ' internal feet.
        Dim startXYZ As New XYZ(startpt.X / 304.8, startpt.Y / 304.8, elvation)
        Dim endXYZ As New XYZ(endPt.X / 304.8, endPt.Y / 304.8, elvation)
        Dim grid As Grid
        Dim gridLine As Autodesk.Revit.DB.Line

        Try
            ' Skips lines shorter than one foot after conversion, about 304.8 mm in the drawing.
            ' Such a line creates no grid, count or GridData.
            If CalcDistance(startXYZ, endXYZ) < 1 Then
                Return
            End If


            ' The bound line runs from endXYZ to startXYZ, so the grid points against the sorted
            ' CAD order. A CreateBound error is shown and the line is skipped.
            gridLine = Autodesk.Revit.DB.Line.CreateBound(endXYZ, startXYZ)
        Catch ex As Exception
            MsgBox(ex.Message.ToString & "方法DrawLine()失败")
            Return
        End Try


        grid = NewGrid(m_doc, gridLine, True, 0, 0)
        grid.ChangeTypeId(ty.Id)


        If grid IsNot Nothing Then
            succeedElemList.Add(grid)
            mConponentSucNum += 1
            '成功之后才能加入生成
            Dim sbAxisData As New GridData
            sbAxisData.curve = gridLine
            sbAxisData.grid = grid
            mGridCol.Add(sbAxisData)
            ' A grid without signs keeps the name Revit gives it. Otherwise the first sign's text
            ' is the wanted name, and ReName adds a suffix on a clash.
            If le.zfsign Is Nothing Then
                Return
            End If
            ReName(grid, le.zfsign(0).zftext.zfstr)
        End If

    End Sub

    ''' <summary>
    ''' 画所有的直线
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub drawAllLine()

        ' Collections are 1-based and ArrayLists 0-based, hence the two loop ranges. Grouped lines
        ' come before ungrouped ones and lines before arcs; this also sets the order of mGridCol.
        Dim count As Integer = zlLineGroupCol.Count
        For i As Integer = 1 To count
            Dim lineGroupList As ArrayList = zlLineGroupCol.Item(i)
            For j As Integer = 0 To lineGroupList.Count - 1
                Dim lineGroup As ComponentLib.line = lineGroupList.Item(j)
                DrawLine(lineGroup)
            Next
        Next


        '画独直线
        For i As Integer = 0 To noGroupLeList.Count - 1
            Dim le As ComponentLib.line = noGroupLeList.Item(i)
            DrawLine(le)
        Next

        Dim count1 As Integer = zlArcGroupcol.Count
        For i As Integer = 1 To count1
            Dim lineGroupList As ArrayList = zlArcGroupcol.Item(i)
            For j As Integer = 0 To lineGroupList.Count - 1
                Dim lineGroup As Arcline = lineGroupList.Item(j)
                drawArc(lineGroup)
            Next
        Next

        '画独立弧线
        For i As Integer = 0 To noGroupArcList.Count - 1
            Dim lineGroup As Arcline = noGroupArcList.Item(i)
            drawArc(lineGroup)
        Next
    End Sub

    ''' <summary>
    ''' Groups parallel grids. n never advances: each pass takes the first entry, moves every later
    ''' parallel grid into its group, removes them, then removes the seed, so mGridCol ends empty.
    ''' For example, entries A,1,B,2,C, with A, B and C vertical, give groups [B,C,A] and [2,1]. A
    ''' grid with no parallel partner forms no group and is never dimensioned.
    ''' </summary>
    Private Sub DrawGridDim()
        Dim groupCol As New List(Of ArrayList)
        '分成外包，和内部小轴网和其他为一类
        Dim n As Integer = 1
        While n <= mGridCol.Count
            Dim listCompose As New ArrayList
            Dim sbAxisData As GridData = mGridCol.Item(n)
            ' An entry without a curve is dropped, and the same index is read again because Remove
            ' shifts later items down.
            If sbAxisData.curve Is Nothing Then
                mGridCol.Remove(n)
                Continue While
            End If
            Dim axisLine1 As LineType = TransLine(sbAxisData.curve)
            axisLine1.Tag = sbAxisData
            Dim m As Integer = n + 1
            While m <= mGridCol.Count
                Dim sbAxisData2 As GridData = mGridCol.Item(m)
                If sbAxisData2.curve Is Nothing Then
                    mGridCol.Remove(m)
                    Continue While
                End If
                Dim axisLine2 As LineType = TransLine(sbAxisData2.curve)
                axisLine2.Tag = sbAxisData2
                If IsParallel(axisLine1.Pt1, axisLine1.Pt2, axisLine2.Pt1, axisLine2.Pt2) Then
                    PtOrder(axisLine2.Pt1, axisLine2.Pt2)
                    listCompose.Add(axisLine2)
                    ' m stays put because Remove moved the next entry into this slot.
                    mGridCol.Remove(m)
                Else
                    m += 1
                End If
            End While
            If listCompose.Count <> 0 Then
                PtOrder(axisLine1.Pt1, axisLine1.Pt2)
                ' The seed joins after its partners; its place in the list matters only as a seed
                ' candidate in DrawGridX, since DrawGridDim(arr, ...) sorts each group.
                listCompose.Add(axisLine1)
                groupCol.Add(listCompose)
            End If
            mGridCol.Remove(n)
        End While

        '绘制相交的线的轴网标注
        For Each compose As ArrayList In groupCol
            Dim tempLine As LineType = CType(compose.Item(0), LineType)
            Dim angle As Double = GetLineAngle(tempLine.Pt1, tempLine.Pt2)
            If IsSameAngle(angle, 90) Then
                DrawGridX(compose)
            Else
                DrawGridX(compose)
            End If

        Next
    End Sub


    ''' <summary>
    ''' Needs two or more lines. After ParallelLineSort, each neighbouring pair gets a dimension at
    ''' offset 7. With more than two lines, one more dimension spans first to last at the given
    ''' offset. For example, four grids give three pair dimensions and one overall. With exactly
    ''' two, the overall one would repeat the pair. point is passed as both end choices.
    ''' </summary>
    Private Sub DrawGridDim(arr As ArrayList, ByVal point As Integer, Optional ByVal offset As Integer = 5)
        If arr.Count = 0 OrElse arr.Count = 1 Then
            Return
        End If
        ParallelLineSort(arr)
        '绘制内部轴网标注
        For n As Integer = 0 To arr.Count - 2
            Dim tempLine As LineType = CType(arr.Item(n), LineType)
            Dim tempLine1 As LineType = CType(arr.Item(n + 1), LineType)
            Dim outLineGrid As GridData = tempLine.Tag
            Dim outLineGrid1 As GridData = tempLine1.Tag
            NewGridDim(CType(outLineGrid.grid, Grid), CType(outLineGrid1.grid, Grid), point, point, 7)
        Next
        '绘制外轮廓标注
        If (arr.Count > 2) Then
            Dim tempLine As LineType = CType(arr.Item(0), LineType)
            Dim outLineGrid As GridData = tempLine.Tag
            Dim tempLine1 As LineType = CType(arr.Item(arr.Count - 1), LineType)
            Dim outLineGrid1 As GridData = tempLine1.Tag
            NewGridDim(CType(outLineGrid.grid, Grid), CType(outLineGrid1.grid, Grid), point, point, offset)
        End If
    End Sub


    '底部轴线的对齐
    Private Function IsAxitProjectButton(ByRef arrButtonNone As ArrayList, ByRef arrAll As ArrayList) As List(Of List(Of LineType))
        Dim groupCol As New List(Of List(Of LineType))
        Dim tempLine As New LineType
        Dim offsetLine As New LineType
        Dim i As Integer = 0
        i = 0
        While i < arrButtonNone.Count
            '获取延长线
            tempLine = CType(arrButtonNone.Item(i), LineType)
            offsetLine = CreateOffenLine(tempLine.Pt2, tempLine.Pt1, 800)
            Dim m As Integer = i + 1
            Dim listCompose As New ArrayList
            While m < arrButtonNone.Count
                Dim tempCOlumn As LineType = CType(arrButtonNone.Item(m), LineType)
                ' Collinear lines are skipped; IsLineChLine below also rejects them and needs the
                ' crossing to lie on the neighbour at right angles.
                If IsSameLine(tempLine.Pt1, tempLine.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2) Then
                    m += 1
                    Continue While
                End If
                If Not IsLineChLine(offsetLine.Pt1, offsetLine.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2) Then
                    m += 1
                    Continue While
                End If
                Dim pttrs As PointDouble = GetTowLineIntersecPt(offsetLine.Pt1, offsetLine.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2)
                If ComponentMath.CalcDistance(pttrs, tempCOlumn.Pt1) > 3000 Then
                    m += 1
                    Continue While
                End If
                listCompose.Add(tempCOlumn)
                ' A matched BottomNone grid is taken out so it joins only one group; m stays put
                ' because RemoveAt shifts the rest down.
                arrButtonNone.RemoveAt(m)

            End While

            ' All-type grids are scanned from the start because they sit in a separate list.
            m = 0
            While m < arrAll.Count
                Dim tempCOlumn As LineType = CType(arrAll.Item(m), LineType)
                If IsSameLine(tempLine.Pt1, tempLine.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2) Then
                    m += 1
                    Continue While
                End If
                If Not IsLineChLine(offsetLine.Pt1, offsetLine.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2) Then
                    m += 1
                    Continue While
                End If
                Dim pttrs As PointDouble = GetTowLineIntersecPt(offsetLine.Pt1, offsetLine.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2)
                If ComponentMath.CalcDistance(pttrs, tempCOlumn.Pt1) > 3000 Then
                    m += 1
                    Continue While
                End If
                listCompose.Add(tempCOlumn)
                ' An All grid already used by a top group (bn set) is removed now, since it has
                ' groups at both ends. Otherwise it stays in arrAll for DrawGridX's final pairing.
                If CType(tempCOlumn.Tag, GridData).bn Then
                    arrAll.RemoveAt(m)
                Else
                    m += 1
                End If
            End While

            If Not listCompose.Count = 0 Then
                ' The seed is added last. A seed without partners forms no group, but it is still
                ' removed below.
                listCompose.Add(arrButtonNone.Item(i))
                groupCol.Add(listCompose.ToArray.Select(Function(x) CType(x, LineType)).ToList)
            End If
            arrButtonNone.RemoveAt(i)
        End While
        Return groupCol
    End Function

    ''' <summary>
    ''' Mirror of IsAxitProjectButton for "TopNone" grids. The segment is built from the seed in
    ''' Pt1→Pt2 order, and the crossing must lie within 3000 of the neighbour's Pt2. Matched All
    ''' grids stay in arrAll and are only flagged, so this must run before the bottom pass.
    ''' </summary>
    Private Function IsAxitProjectTop(ByRef arrTopNone As ArrayList, ByRef arrAll As ArrayList) As List(Of List(Of LineType))
        Dim groupCol As New List(Of List(Of LineType))
        Dim tempLine As New LineType
        Dim offsetLine As New LineType
        Dim i As Integer = 0
        While i < arrTopNone.Count
            '获取延长线
            tempLine = CType(arrTopNone.Item(i), LineType)
            offsetLine = CreateOffenLine(tempLine.Pt1, tempLine.Pt2, 800)
            Dim m As Integer = i + 1
            Dim listCompose As New ArrayList
            While m < arrTopNone.Count
                Dim tempCOlumn As LineType = CType(arrTopNone.Item(m), LineType)
                If IsSameLine(tempLine.Pt1, tempLine.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2) Then
                    m += 1
                    Continue While
                End If
                If Not IsLineChLine(offsetLine.Pt1, offsetLine.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2) Then
                    m += 1
                    Continue While
                End If
                Dim pttrs As PointDouble = GetTowLineIntersecPt(offsetLine.Pt1, offsetLine.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2)
                If ComponentMath.CalcDistance(pttrs, tempCOlumn.Pt2) > 3000 Then
                    m += 1
                    Continue While
                End If
                listCompose.Add(tempCOlumn)
                arrTopNone.RemoveAt(m)

            End While

            m = 0
            While m < arrAll.Count
                Dim tempCOlumn As LineType = CType(arrAll.Item(m), LineType)
                If IsSameLine(tempLine.Pt1, tempLine.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2) Then
                    m += 1
                    Continue While
                End If
                If Not IsLineChLine(offsetLine.Pt1, offsetLine.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2) Then
                    m += 1
                    Continue While
                End If
                Dim pttrs As PointDouble = GetTowLineIntersecPt(offsetLine.Pt1, offsetLine.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2)
                If ComponentMath.CalcDistance(pttrs, tempCOlumn.Pt2) > 3000 Then
                    m += 1
                    Continue While
                End If
                listCompose.Add(tempCOlumn)
                ' Marks the All grid as used at its top end; IsAxitProjectButton reads this flag
                ' to remove it.
                CType(CType(arrAll.Item(m), LineType).Tag, GridData).bn = True
                m += 1
            End While

            If Not listCompose.Count = 0 Then
                listCompose.Add(arrTopNone.Item(i))
                groupCol.Add(listCompose.ToArray.Select(Function(x) CType(x, LineType)).ToList)
            End If
            arrTopNone.RemoveAt(i)
        End While
        Return groupCol
    End Function


    ''' <summary>
    ''' 画轴网标注
    ''' </summary>
    ''' <param name="arr"></param>
    ''' <returns></returns> 
    ''' <remarks></remarks>
    Private Function DrawGridX(arr As ArrayList) As Collection
        Dim zfTagHT As New Collection
        Dim arrall As New ArrayList
        Dim arrTopNone As New ArrayList
        Dim arrButtonNone As New ArrayList
        For Each compose As LineType In arr
            Dim outLineGrid As GridData = compose.Tag
            Dim grid As Grid = outLineGrid.grid
            Select Case m_doc.GetElement(grid.GetTypeId).Name
                Case "All"
                    arrall.Add(compose)
                Case "BottomNone"
                    arrButtonNone.Add(compose)
                Case "TopNone"
                    arrTopNone.Add(compose)
            End Select
        Next

        ' Top must come first: it sets bn, which the bottom pass needs to drop All grids already
        ' grouped at both ends.
        Dim groupTopNone As List(Of List(Of LineType)) = IsAxitProjectTop(arrTopNone, arrall)
        Dim groupButtonNone As List(Of List(Of LineType)) = IsAxitProjectButton(arrButtonNone, arrall)
        For Each group As List(Of LineType) In groupTopNone
            Dim listCompose As New ArrayList
            listCompose.AddRange(group)
            Dim ofset As Integer = 5
            If arrall.Count > 2 Then
                ofset = 3
            End If
            DrawGridDim(listCompose, 0, ofset)
        Next
        For Each group As List(Of LineType) In groupButtonNone
            Dim listCompose As New ArrayList
            listCompose.AddRange(group)
            Dim ofset As Integer = 5
            If arrall.Count > 2 Then
                ofset = 3
            End If
            DrawGridDim(listCompose, 1, ofset)
        Next
        Dim i As Integer = 0
        ' Here i advances only when a seed finds no partner. A seed with partners is removed with
        ' them, so index i then holds the next unread seed.
        While i < arrall.Count
            Dim templine As LineType = CType(arrall.Item(i), LineType)
            Dim tempLineTop As LineType = CreateOffenLine(templine.Pt1, templine.Pt2, 800)
            Dim tempLineButtom As LineType = CreateOffenLine(templine.Pt2, templine.Pt1, 800)
            Dim m As Integer = i + 1
            Dim listCompose As New ArrayList
            While m < arrall.Count
                Dim tempCOlumn As LineType = CType(arrall.Item(m), LineType)
                If IsSameLine(templine.Pt1, templine.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2) Then
                    m += 1
                    Continue While
                End If
                ' A neighbour must be cut by both the Pt1→Pt2 and the Pt2→Pt1 segments, so it has
                ' to line up with the seed at both ends.
                If Not (IsLineChLine(tempLineTop.Pt1, tempLineTop.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2) AndAlso _
                    IsLineChLine(tempLineButtom.Pt1, tempLineButtom.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2)) Then
                    m += 1
                    Continue While
                End If
                Dim pttrs As PointDouble = GetTowLineIntersecPt(tempLineTop.Pt1, tempLineTop.Pt2, tempCOlumn.Pt1, tempCOlumn.Pt2)
                ' Only the top segment's crossing is measured, against the neighbour's Pt2, with
                ' the same 3000 limit as the one-sided passes.
                If ComponentMath.CalcDistance(pttrs, tempCOlumn.Pt2) > 3000 Then
                    m += 1
                    Continue While
                End If
                listCompose.Add(tempCOlumn)
                arrall.RemoveAt(m)
            End While
            If listCompose.Count <> 0 Then
                listCompose.Add(arrall.Item(i))
                DrawGridDim(listCompose, 1, 5)
                DrawGridDim(listCompose, 0, 5)
                arrall.RemoveAt(i)
            Else
                i += 1
            End If

        End While
        Return zfTagHT
    End Function

    '创建延长线
    Private Function CreateOffenLine(pt1 As PointDouble, pt2 As PointDouble, Optional ByVal offer As Integer = 0) As LineType
        Dim tempLine As New LineType

        Dim pttrs As PointDouble = GetExtendPt(pt1, pt2, 0 - offer)

        Dim angle As Double = GetLineAngle(pt1, pt2)

        Dim pttrstwo As PointDouble = GetExtendPt(pttrs, angle - 90, offer)
        tempLine.Pt1 = pttrs
        tempLine.Pt2 = pttrstwo
        tempLine.Angle = GetLineAngle(pttrs, pttrstwo)
        Return tempLine
    End Function

    ''' <summary>
    ''' Creates one dimension between two grids through GeometryClass.NewGridDim. A created
    ''' dimension joins succeedElemList. Any exception is swallowed, so the remaining pairs are
    ''' still tried.
    ''' </summary>
    Private Sub NewGridDim(ByVal grid1 As Grid, ByVal grid2 As Grid,
                                    ByVal startOrEnd1 As Integer, _
                                   ByVal startOrEnd2 As Integer, Optional ByVal offset As Integer = 5)
        Dim zfElemid As ElementId = Nothing
        Try
            zfElemid = ComponentFunctionLib.GeometryClass.NewGridDim(m_doc, grid1, grid2, startOrEnd1, _
                                    startOrEnd2, offset)
            If Not zfElemid Is Nothing Then
                succeedElemList.Add(m_doc.GetElement(zfElemid))
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Counts grids made by DrawLine and drawArc, not dimensions; InitInfo does not reset it.
    ''' </summary>
    Function GetComponentNum() As Integer
        Return mConponentSucNum
    End Function

    '画弧线轴网
    Sub drawArc(arc As Arcline)
        '标高应从新控件中获取，目前只能用revit的标高
        Dim level As Double = m_doc.ActiveView.GenLevel.Elevation
        Dim basept As PointDouble = arc.OriginPt
        Dim radius As Double = arc.Radius
        ' Degrees to radians, for example 90 gives π/2. Arc.Create sweeps from stAngle to endAngle
        ' in the plane spanned by BasisX and BasisY.
        Dim stAngle As Double = arc.StartAngle * (Math.PI / 180)
        Dim endAngle As Double = arc.EndAngle * (Math.PI / 180)

        ' Centre and radius go from millimetres to feet like the straight grids.
        Dim orig As New XYZ((basept.X / 304.8), (basept.Y / 304.8), level)

        Dim arcRevit As Autodesk.Revit.DB.Arc = Autodesk.Revit.DB.Arc.Create(orig, radius / 304.8, stAngle, endAngle, XYZ.BasisX, XYZ.BasisY)
        Dim grid As Grid = Nothing
        Try
            ' Creation errors are swallowed; a grid left as Nothing is neither named nor counted.
            grid = NewGrid(m_doc, arcRevit, True, 0, 0)
        Catch ex As Exception

        End Try

        If Not grid Is Nothing Then
            If Not arc.zfsign Is Nothing Then

                ' With a sign, the arc grid takes the first sign's text as its name and keeps the
                ' type NewGrid gave it.
                ReName(grid, arc.zfsign(0).zftext.zfstr)

            Else
                '如果是独立弧线，没有符号，在轴网里面找轴网名称为none的轴网类型
                Dim ty As GridType = TypeGird.NewGirdInstance(m_doc, "None")
                If Not ty Is Nothing Then
                    grid.ChangeTypeId(ty.Id)
                End If
            End If
            succeedElemList.Add(grid)
            mConponentSucNum += 1
        End If


    End Sub

    ' 修改reneme ，当出现相同轴线编号的时候，
    Protected Sub ReName(ByVal grid As Grid, ByVal OldName As String, Optional ByVal NewName As String = Nothing)
        ' Assigning a grid name can throw, for example on a name already used. Each retry builds
        ' OldName_<counter>, replaces characters in it, and recurses until a name is accepted or
        ' the cleaned name is itself not a valid name, in which case the grid keeps its own name.
        Try
            ' The first attempt uses the raw text; only retries are cleaned. For example, a second
            ' grid "1" fails and becomes "1_1", and a third "1" then becomes "1_2" because the
            ' counter has moved on.
            If NewName Is Nothing Then
                grid.Name = OldName
            Else
                '由于图纸识别是字符串，可能含有非法字符（比如\号），导致匹配不成功问题，所以全部替换
                NewName = NewName.Replace("\", "/")
                NewName = NewName.Replace("：", "-")
                NewName = NewName.Replace(";", "-")
                NewName = NewName.Replace("{", "(")
                NewName = NewName.Replace("}", ")")
                NewName = NewName.Replace("[", "(")
                NewName = NewName.Replace("]", ")")
                NewName = NewName.Replace("|", "-")
                NewName = NewName.Replace("<", "(")
                NewName = NewName.Replace(">", ")")
                NewName = NewName.Replace("?", "-")
                grid.Name = NewName
            End If
        Catch ex As Exception
            ' Ends the retries when the cleaned candidate is still an invalid name, leaving the
            ' grid's existing name.
            If NewName IsNot Nothing AndAlso Not NamingUtils.IsValidName(NewName) Then
                Return
            End If
            ' Counter shared by all grids of this instance, so suffixes are unique across the
            ' import, not per name.
            m_ReNameId += 1
            NewName = OldName & "_" & CStr(m_ReNameId)
            ReName(grid, OldName, NewName)
        End Try

    End Sub


    ''' <summary>
    ''' Callers use this to test whether an offset segment cuts across a grid. The angle test allows
    ''' 2 of tolerance around a right angle, and IsBreakLine limits the crossing to the
    ''' linept1–linept2 segment.
    ''' </summary>
    Private Function IsLineChLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble) As Boolean
        '如果是共线，返回假，交点在断线上，且两线垂直，返回真
        If IsSameLine(pt1, pt2, linept1, linept2) Then
            Return False
        End If
        Dim pttrs As PointDouble = GetTowLineIntersecPt(pt1, pt2, linept1, linept2)
        If Not IsBreakLine(linept1, linept2, pttrs) Then
            Return False
        End If
        Dim angle1 As Double = GetLineAngle(pt1, pt2)
        Dim angle2 As Double = GetLineAngle(linept1, linept2)
        If Not CADComponentMath.IsVerticalAngle(angle1, angle2, 2) Then
            Return False
        End If
        Return True
    End Function

End Class
