' Turns groups of parallel CAD lines, keyed by layer, into duct records (DuctLineClass) holding a
' centre line, width, height, layer, colour and the two side lines, and hands them to a
' DuctChangePreviewFrm. DuctInit supplies the text, line-group and arc collections and the owning
' form, and Info supplies the settings. Both must run before ChangeDuct, because GetData splits
' DefaultWidth and reads MaxLen and DefaultHeight. GetData pairs lines into ducts and reads sizes
' from nearby 'WxH' texts. It then runs a fixed chain of passes that merge, split, extend, assign
' heights, filter by width and drop overlaps, each rewriting the same list in place.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CADIntoLibIxreVik.CADIntoLibForm
Imports CableTray
Imports System.Text.RegularExpressions
Imports GraphicsMathLib

Public Class DuctChange
    Inherits BaseComponet

    ''' <summary>
    ''' Annotation texts that GetDuctBZ searches for size labels; every item is read as a
    ''' TextObjectBlock.
    ''' </summary>
    Dim bzTextCol As New Collection
    Dim bzLineCol As New Collection
    Dim bzList As New ArrayList
    ''' <summary>
    ''' Per layer name, a collection of line groups, each holding DuctLineShape items. A group of
    ''' one line is treated as a loose line and a group of two or more as duct sides. Every layer
    ''' name must also be a key of DuctColorDic, or AddDuctList throws.
    ''' </summary>
    Dim DuctLineDic As New Dictionary(Of String, Collection)
    ''' <summary>
    ''' Arcs examined by JudgeLineIsLengthen; each arc whose chord reaches two or more ducts makes
    ''' those ducts be extended to meet.
    ''' </summary>
    Dim DuctArcList As New List(Of ArcBlock)
    ''' <summary>
    ''' Layer colour lookup; DuctInit replaces this empty dictionary with RevitDwgClass.ColorDic.
    ''' </summary>
    Dim DuctColorDic As New Dictionary(Of String, Color)

    ''' <summary>
    ''' Owning form. Its flags isNewForm, isPickBox, isDataChange and isAlter steer ChangeDuct, and
    ''' it holds the preview form and changeDataList.
    ''' </summary>
    Dim form As DuctChangeForm
    ''' <summary>
    ''' Stores the caller's collections by reference, not as copies, so GetData sees their contents
    ''' at the time it runs; must be called before ChangeDuct.
    ''' </summary>
    Sub DuctInit(ByVal bzTextCol As Collection, ByVal bzLineCol As Collection, ByVal DuctLineDic As Dictionary(Of String, Collection), ByVal DuctArcList As List(Of ArcBlock), ByVal form As DuctChangeForm)
        Me.form = form
        Me.bzTextCol = bzTextCol
        Me.bzLineCol = bzLineCol
        Me.DuctLineDic = DuctLineDic
        Me.DuctArcList = DuctArcList
        DuctColorDic = FuncIxreVik.RevitDwgClass.ColorDic
    End Sub

    ''' <summary>
    ''' Aligning and IsRedClound are only passed on to the preview form's Init.
    ''' </summary>
    Dim Aligning As String
    ''' <summary>
    ''' Largest gap between two collinear ducts that ConnectLine still merges into one.
    ''' </summary>
    Dim MaxLen As Double
    ''' <summary>
    ''' Height that DeleteNoneWidh gives to ducts that have no height yet but have an allowed width.
    ''' </summary>
    Dim DefaultHeight As Double
    ''' <summary>
    ''' Comma-separated allowed widths. It must not be Nothing when GetData runs, since GetData
    ''' splits it at once.
    ''' </summary>
    Dim DefaultWidth As String
    Dim IsRedClound As Boolean
    Sub Info(ByVal Aligning As String, ByVal MaxLen As Double, ByVal DefaultHeight As Double, ByVal DefaultWidth As String, ByVal IsRedClound As Boolean)
        Me.Aligning = Aligning
        Me.MaxLen = MaxLen
        Me.DefaultHeight = DefaultHeight
        Me.DefaultWidth = DefaultWidth
        Me.IsRedClound = IsRedClound

    End Sub
    ''' <summary>
    ''' Decides whether the duct list must be rebuilt, then reuses or creates the preview form. A
    ''' rebuild happens when a box was picked, the data changed, or no preview exists. With an
    ''' existing preview and neither flag set, it happens only once per isAlter, which is cleared
    ''' here. Without a rebuild, DataList stays empty and the existing preview is simply shown
    ''' again.
    ''' </summary>
    Sub ChangeDuct()
        '创建风管类型
        For Each typeStr As String In AZFMCommMethod.typeDuctNamelsit
            AZFMCommMethod.CreateNewDuctType(typeStr)
        Next

        '获取设置的数据
        Dim DataList As New List(Of DuctLineClass)
        Dim IsChange As Boolean = False
        ' A new form discards any old preview, so the test below falls to the Else branch, the
        ' data is rebuilt and a fresh preview is created further down.
        If form.isNewForm = True Then
            If form.changePreFrm IsNot Nothing Then
                form.changePreFrm.Close()
                form.changePreFrm = Nothing

            End If
        End If
        ' Reuse path: nothing was picked and no settings changed, yet an earlier preview still
        ' exists.
        If form.isPickBox = False AndAlso form.isDataChange = False AndAlso form.changePreFrm IsNot Nothing Then
            If form.isAlter = True Then
                IsChange = True
                ' Clearing isAlter makes the next call with the same flags skip the rebuild.
                form.isAlter = False
                DataList = GetData()
                If form.changePreFrm IsNot Nothing AndAlso form.changePreFrm.Visible = False Then
                    form.changePreFrm.ClearDataGridView()
                End If
            End If
        Else
            IsChange = True
            If form.isPickBox = True Then
                ' After a pick box, isAlter is set, so a later call on the reuse path (isPickBox
                ' and isDataChange both False) rebuilds once more.
                form.isAlter = True
            End If
            DataList = GetData()
            If form.changePreFrm IsNot Nothing AndAlso form.changePreFrm.Visible = False Then
                form.changePreFrm.ClearDataGridView()
            End If

        End If
        ' A disposed preview is not reused; it is replaced in the Else branch.
        If form.changePreFrm IsNot Nothing AndAlso form.changePreFrm.IsDisposed = False Then
            If IsChange Then
                form.changePreFrm.Init(DataList, form, MaxLen, Aligning, IsRedClound)
                ' SetTableData receives True when an existing preview is refilled and False for a
                ' newly created one.
                form.changePreFrm.SetTableData(True)
                form.changePreFrm.GetChangeData()
            End If
            form.changePreFrm.Visible = True
        Else

            ' A new preview starts with a fresh changeDataList on the owning form.
            form.changeDataList = New List(Of PreviewDataClass)
            form.changePreFrm = New DuctChangePreviewFrm
            form.changePreFrm.Init(DataList, form, MaxLen, Aligning, IsRedClound)    '初始化
            form.changePreFrm.SetTableData(False)   '将数据放入表格中
            Dim AcadHwnd As IntPtr = Process.GetCurrentProcess.Handle
            form.changePreFrm.Show(Control.FromHandle(AcadHwnd))
        End If

    End Sub
    ''' <summary>
    ''' Distinct allowed widths as strings. GetData fills it first, and IsWidthContais reads it; it
    ''' stays Nothing until GetData has run.
    ''' </summary>
    Public Widths As String()
    ''' <summary>
    ''' Builds the duct list from scratch on each call, and the order of the passes matters.
    ''' ConnectLine joins collinear pieces before crossings are judged. DeleteLineByInter runs twice
    ''' because splitting and lengthening can create new crossings. Heights are spread before
    ''' DeleteNoneWidh, so a duct that inherits a height is not dropped for its width. The vertical
    ''' split runs again after the width filter. Ids are renumbered from 1 at the end, replacing the
    ''' ids that AddLineClass copies while splitting.
    ''' </summary>
    Private Function GetData() As List(Of DuctLineClass)
        Dim DuctList As New List(Of DuctLineClass)
        Dim LineList As New List(Of PolyLineBlock)  '所有直线
        ' Entries are not trimmed: with '500, 630' the second entry is ' 630', which CInt in
        ' IsWidthContais reads as 630 but which never matches the text comparison in
        ' DeleteNoneWidh.
        Widths = DefaultWidth.Split(",").Distinct.ToArray

        ' The first pass collects every single-line group into LineList, so the pairing below can
        ' test candidate pairs against all loose lines, including those of other layers.
        For Each ductname As String In DuctLineDic.Keys
            For Each DuctGrapCol As Collection In DuctLineDic(ductname)
                If DuctGrapCol.Count = 1 Then
                    LineList.Add(DirectCast(DuctGrapCol(1), DuctLineShape).lineObj)
                Else
                End If
            Next
        Next
        '[1] 先找到所有的线
        For Each ductname As String In DuctLineDic.Keys
            For Each DuctGrapCol As Collection In DuctLineDic(ductname)
                If DuctGrapCol.Count = 1 Then
                Else
                    '这里会创建相应的管线集合
                    GetLineDuct(DuctGrapCol, ductname, DuctList, LineList)
                End If
            Next
        Next

        '[2] 将管线中间近距离无交叉的线连接起来
        ConnectLine(DuctList)
        '[2.1]通过是否相交，删除线
        DeleteLineByInter(DuctList)
        '[3] 先处理有垂线相交的线的情况
        JudegeVirticalBySprayLine(DuctList)
        '[4] 处理一边短一边长的情况
        JudgeLineIsLengthen(DuctList, LineList)
        '[5] 处理交叉情况
        DeleteLineByInter(DuctList)
        '[6] 处理高度
        SetHeigthByinters(DuctList)
        '[7] 处理不符合宽度的情况
        DeleteNoneWidh(DuctList)
        '[3-1] 先处理有垂线相交的线的情况（在处理了有工程线的情况下出现的bug）
        JudegeVirticalBySprayLine(DuctList)

        '[7] 处理上下相同的情况
        OverLineGraphy(DuctList)
        For i As Integer = 0 To DuctList.Count - 1
            DuctList(i).Id = i + 1
        Next
        Return DuctList
    End Function

    Private Sub DeleteLineSame(ByRef beaCol As Collection)
        Dim count As Integer = beaCol.Count
        For i As Integer = 1 To count
            Dim lineObj1 As DuctLineShape = beaCol.Item(i)
            If i > beaCol.Count Then Exit Sub
            Dim lineObj As PolyLineBlock = TryCast(lineObj1.lineObj, PolyLineBlock)
            If lineObj Is Nothing Then
                Continue For
            End If
            Dim count1 As Integer = beaCol.Count
            For j As Integer = 1 To count1
                If i = j Then
                    Continue For
                End If
                Dim lineObj2 As DuctLineShape = beaCol.Item(j)
                Dim lineObj3 As PolyLineBlock = TryCast(lineObj2.lineObj, PolyLineBlock)
                If lineObj3 Is Nothing Then
                    Continue For
                End If
                If ComponentLib.CADComponentMath.IsLineOnLine(lineObj.ps(0), lineObj.ps(1), lineObj3.ps(0), lineObj3.ps(1), 2) Then
                    beaCol.Remove(j)
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Applies the width filter only to ducts whose Height is 0, which means unknown. Such a duct
    ''' is removed if its width, as Integer text, is not among the DefaultWidth entries; otherwise
    ''' it gets DefaultHeight. Ducts with a height are kept whatever their width. With '500,630':
    ''' 400 wide with height 0 is removed, 500 wide with height 0 gets DefaultHeight, and 400 wide
    ''' with height 320 stays.
    ''' </summary>
    Private Sub DeleteNoneWidh(ByRef DuctClassList As List(Of DuctLineClass))
        Dim widths As String() = DefaultWidth.Split(",")
        ' Walks backwards so that RemoveAt does not shift the ducts still to be visited.
        For i As Integer = DuctClassList.Count - 1 To 0 Step -1
            Dim width As Integer = DuctClassList(i).Width
            If widths.Contains(width.ToString) = False AndAlso DuctClassList(i).Height = 0 Then
                DuctClassList.RemoveAt(i)
            ElseIf DuctClassList(i).Height = 0 Then
                DuctClassList(i).Height = DefaultHeight
            End If
        Next
    End Sub
    Dim DuctColor As Color
    ''' <summary>
    ''' Pairs the side lines of one group into ducts appended to DuctClassList. A group of exactly
    ''' two lines is paired directly. Larger groups go through two rounds. The first pairs lines
    ''' that are linked by a loose cross line matching their spacing; the shorter line of each pair
    ''' leaves the list and the longer stays, so one long side can pair with several shorter
    ''' opposite sides. The second pairs the remaining lines whose spacing is an allowed width.
    ''' </summary>
    Private Sub GetLineDuct(ByVal DuctGrapCol As Collection, ByVal layerNmae As String, ByRef DuctClassList As List(Of DuctLineClass), ByVal ductLineList As List(Of PolyLineBlock))
        '相同线的数量大于2
        If DuctGrapCol.Count > 2 Then
            Dim list = New ArrayList
            For m As Integer = 1 To DuctGrapCol.Count
                list.Add(DirectCast(DuctGrapCol.Item(m), DuctLineShape).lineObj)  '循环将线放入list中
            Next
            DuctLineSort(list)   '给线排序
            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim bool As Boolean = False
            Dim lineObj As PolyLineBlock = Nothing
            Dim lineObj1 As PolyLineBlock = Nothing
            ' The scan restarts with the same i after every successful pairing, because RemoveAt
            ' shifts the later lines down; i only advances when line i pairs with nothing.
            While i <= list.Count - 1
                lineObj = list(i)
                bool = False
                j = i + 1
                While j <= list.Count - 1
                    lineObj1 = list(j)
                    ' Only pairs closed by a loose cross line of matching length qualify in this
                    ' round.
                    If JudgeManyLineGroup(lineObj, lineObj1, ductLineList) Then
                        '线是水管线
                        If lineObj.CalcLen <= lineObj1.CalcLen Then   '线段1是否小于等于 线段2长度
                            Dim beg As New PointDouble  '计算线段1等比例延长的点
                            Dim fin As New PointDouble  '
                            Dim beg1 As New PointDouble
                            Dim fin1 As New PointDouble
                            lineObj1.GetBegEndPoint(beg, fin)   '获得线1 的起始点和终止点
                            lineObj.GetBegEndPoint(beg1, fin1)  '获得线2 的起始点和终止点
                            Dim ptt = ComponentMath.NormalLineInterSect(beg1, beg, fin)  '等比例求出线段1起始点   etne为线1延长到与线2 的垂足点
                            Dim ptt1 = ComponentMath.NormalLineInterSect(fin1, beg, fin)    '等比例求出线段1的结束点
                            ComponentMath.OrderLine(ptt, ptt1)  ' 排序点
                            Dim ductLine = LayerObjectClass.ConstructGraphy(ptt, ptt1)  '得到一个新的线
                            If AddDuctList(lineObj, ductLine, ductLineList, layerNmae, DuctClassList, Nothing) Then   '添加新的线至管线集合中，并删除旧的线，如果交叉后会重新创建新的线集合
                                ' Only the shorter line is dropped, so the longer side stays
                                ' available for another opposite line.
                                list.RemoveAt(i)
                                bool = True
                            End If
                        Else
                            ' Mirror case: lineObj is the longer line, so lineObj1 is projected
                            ' onto it and then removed at j.
                            Dim beg As New PointDouble  '计算线段2等比例延长的点
                            Dim fin As New PointDouble  '
                            Dim beg1 As New PointDouble
                            Dim fin1 As New PointDouble
                            lineObj.GetBegEndPoint(beg, fin)
                            lineObj1.GetBegEndPoint(beg1, fin1)
                            Dim ptt = ComponentMath.NormalLineInterSect(beg1, beg, fin)
                            Dim ptt1 = ComponentMath.NormalLineInterSect(fin1, beg, fin)
                            ComponentMath.OrderLine(ptt, ptt1)
                            Dim ductLine = LayerObjectClass.ConstructGraphy(ptt, ptt1)
                            If AddDuctList(lineObj1, ductLine, ductLineList, layerNmae, DuctClassList, Nothing) Then
                                list.RemoveAt(j)
                                bool = True
                            End If
                        End If
                    End If
                    If bool = True Then
                        Exit While
                    End If
                    j += 1
                End While
                If bool = True Then
                    Continue While
                End If
                i += 1
            End While
            lineObj = Nothing
            lineObj1 = Nothing

' Second round. REPEAT is re-entered after every pairing, so the list is sorted again and both
' loops restart on the shortened list. The loop ends because each pairing removes one line.
REPEAT:
            CableTrayChange.SortlineList(list)   '从大到小排序

            For i = list.Count - 1 To 0 Step -1
                Dim li As PolyLineBlock = list(i)
                For j = i - 1 To 0 Step -1
                    Dim li1 As PolyLineBlock = list(j)
                    ' The distance is converted to Integer before the width test, so 499.6 counts
                    ' as 500.
                    Dim len As Integer = ComponentMath.GetTwoObjDist(li, li1)
                    If IsWidthContais(len) Then
                        Dim beg As New PointDouble  '计算线段2等比例延长的点
                        Dim fin As New PointDouble  '
                        Dim beg1 As New PointDouble
                        Dim fin1 As New PointDouble
                        li.GetBegEndPoint(beg, fin)
                        li1.GetBegEndPoint(beg1, fin1)
                        Dim ptt = ComponentMath.NormalLineInterSect(beg1, beg, fin)
                        Dim ptt1 = ComponentMath.NormalLineInterSect(fin1, beg, fin)
                        ComponentMath.OrderLine(ptt, ptt1)
                        Dim ductLine = LayerObjectClass.ConstructGraphy(ptt, ptt1)

                        ' The projection of li1 onto li serves as one side and li1 as the other;
                        ' li itself stays in the list for further pairings.
                        lineObj = ductLine
                        lineObj1 = li1
                        If AddDuctList(lineObj, lineObj1, ductLineList, layerNmae, DuctClassList, Nothing) Then
                            list.RemoveAt(j)
                            GoTo REPEAT
                        End If
                    End If
                Next
            Next
        Else
            ' Two-line group: both lines are taken as the duct's sides without any spacing or
            ' cross-line check.
            Dim lineObj As PolyLineBlock = DirectCast(DuctGrapCol.Item(1), DuctLineShape).lineObj
            Dim lineObj1 As PolyLineBlock = DirectCast(DuctGrapCol.Item(2), DuctLineShape).lineObj
            AddDuctList(lineObj, lineObj1, ductLineList, layerNmae, DuctClassList, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Tests whether a spacing matches any allowed width within a tolerance of the square root of
    ''' width/50, so the tolerance grows with the width. Width 500 gives about 3.16 and accepts 497
    ''' to 503. Width 1250 gives exactly 5 and, because the test is strict, accepts 1246 to 1254.
    ''' Each entry goes through CInt, so a non-numeric entry throws; Widths must already be set by
    ''' GetData.
    ''' </summary>
    Function IsWidthContais(ByVal len As Integer) As Boolean
        For Each width As String In Widths
            If Math.Abs(CInt(width) - len) < Math.Sqrt(CInt(width) / 50) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Exchange sort in place over PolyLineBlock items. For each position i, every later line j for
    ''' which OrderClass.Compare on the two lines' first two points returns False is swapped into
    ''' position i, so the resulting order is whatever Compare defines. Nothing, empty and
    ''' single-item lists are left unchanged.
    ''' </summary>
    Private Sub DuctLineSort(ByRef linelist As ArrayList)
        If linelist Is Nothing Then Exit Sub   '如果是空就退出
        If linelist.Count = 1 Then Exit Sub   '如果只有一条 退出

        '根据线的顺序 点 排序
        Dim beg As PointDouble
        Dim fin As PointDouble
        Dim beg1 As PointDouble
        Dim fin1 As PointDouble
        For i As Integer = 0 To linelist.Count - 2   ' 从第一条线开始与其他所有的线比较点的顺序，符合下面的点的排列，最终结果就是side1_1 各个线起始点都在一起的rangelist
            beg = DirectCast(linelist.Item(i), PolyLineBlock).ps(0)
            fin = DirectCast(linelist.Item(i), PolyLineBlock).ps(1)
            For j As Integer = i + 1 To linelist.Count - 1
                beg1 = DirectCast(linelist.Item(j), PolyLineBlock).ps(0)
                fin1 = DirectCast(linelist.Item(j), PolyLineBlock).ps(1)
                If ComponentLib.OrderClass.Compare(beg, fin, beg1, fin1) = False Then
                    Dim tempLine As Object = linelist.Item(i)
                    linelist.Item(i) = linelist.Item(j)
                    linelist.Item(j) = tempLine
                End If
            Next
        Next
    End Sub

    '判断一组平行线是否为一个管道符号,也就是判断 lineObj1 与 lineObj2之间是否有其他线
    Private Function JudgeManyLineGroup(ByVal lineObj1 As PolyLineBlock, ByVal lineObj2 As PolyLineBlock, ByVal ductLineList As List(Of PolyLineBlock)) As Boolean
        For i As Integer = 0 To ductLineList.Count - 1 '循环所有线
            Dim graphy = ductLineList(i)
            If LayerObjectClass.IsIntersection(graphy, lineObj1) = True AndAlso LayerObjectClass.IsIntersection(graphy, lineObj2) = True Then  '循环的线是否与lineObj1 及lineObj2 相交
                Dim len As Double = ComponentMath.GetTwoObjDist(lineObj1, lineObj2)  '找到相交的情况下，获取线1与线2之间的距离
                If Math.Abs(graphy.CalcLen - len) > 5 Then  '如果两个的长度与循环线的长度约等于5
                    Continue For
                End If
                Return True   '返回bool
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds one duct from two side lines and appends it. The sides are first lengthened by
    ''' touching parallel loose lines. The centre line joins the midpoint of the two start points to
    ''' the midpoint of the two end points. Size comes from a 'WxH' label near the centre line, then
    ''' near either side. Without a label, the width is the minimum spacing between the sides and
    ''' Height stays 0. E.g. sides (0,0)-(1000,0) and (0,500)-(1000,500) with no label give centre
    ''' (0,250)-(1000,250) and width 500.
    ''' </summary>
    Private Function AddDuctList(ByVal lineObj1 As PolyLineBlock, ByVal lineObj2 As PolyLineBlock, ByVal ductLineList As List(Of PolyLineBlock), ByVal layerNmae As String, ByRef DuctClassList As List(Of DuctLineClass), Optional type As String = Nothing) As Boolean

        ' False is returned only here or, when type is given, when the width filter rejects the
        ' duct.
        If lineObj1 Is Nothing OrElse lineObj2 Is Nothing Then Return False   '如果线1 或 线2 为空（就多事先做一下处理,如果是空就结束）

        ' lineObj1 and lineObj2 are ByVal here, so the lengthened sides replace only the local
        ' variables used below, not the caller's lines.
        CombinationLine(lineObj1, lineObj2, ductLineList)

        Dim beg As New PointDouble   '创建开始点
        Dim fin As New PointDouble  '创建结束点
        Dim beg1 As New PointDouble
        Dim fin1 As New PointDouble
        lineObj1.GetBegEndPoint(beg, fin)    '获取线1的开始点和结束点
        lineObj2.GetBegEndPoint(beg1, fin1)  '获取线2的开始点和结束点
        ' Orienting both sides the same way is what pairs start with start and end with end. A
        ' reversed side would pair a start with an end: (0,0)-(1000,0) with (1000,500)-(0,500)
        ' would collapse the centre line to the single point (500,250).
        ComponentMath.OrderLine(beg, fin)   '对线1  点进行排序
        ComponentMath.OrderLine(beg1, fin1)  '对线2  点进行排序

        Dim insPt As New PointDouble  ' 创建线1线2 的中点
        Dim insPt1 As New PointDouble
        insPt.X = (beg1.X + beg.X) / 2   '计算中点
        insPt.Y = (beg1.Y + beg.Y) / 2
        insPt1.X = (fin1.X + fin.X) / 2
        insPt1.Y = (fin1.Y + fin.Y) / 2


        Dim lineNowObj = LayerObjectClass.ConstructGraphy(insPt, insPt1)  '构建线的对象

        Dim graphy As PolyLineBlock = lineNowObj   '两条线中点构建的新的中线

        Dim bzStr As String = GetDuctBZ(graphy)  '获取标注数字信息 通过新的中线获取标注数字信息

        If bzStr Is Nothing Then bzStr = GetDuctBZ(lineObj1) '获取到边线的比注信息
        If bzStr Is Nothing Then bzStr = GetDuctBZ(lineObj2)

        Dim width As Integer '宽度
        Dim height As Integer '高度
        If bzStr IsNot Nothing Then
            ' The first number of the label becomes the width and the second the height, e.g.
            ' '1250x400' gives 1250 and 400.
            Dim values As String() = bzStr.Split("x")
            width = CInt(values(0))
            height = CInt(values(1))
        Else
            width = ComponentMath.GetSectToSectMinLen(beg, fin, beg1, fin1)  '获取两根线中最小的距离
        End If

        Dim bz = lineNowObj  '获取两个边线之间的中间线，中间线是个计算出来的线，所以不需要圈选风口等
        Dim DuctLClass As New DuctLineClass  '创建一个风管类，用来保存当前两根线组成的风管
        DuctLClass.Width = width  '设置风管的宽度
        DuctLClass.Height = height
        DuctLClass.LayerName = layerNmae  '设置图层名称
        DuctLClass.DuctLine = bz    '设置类的中线
        ' Throws KeyNotFoundException if the layer has no entry in the colour dictionary.
        DuctLClass.LayerColor = DuctColorDic(layerNmae)  '设置类的颜色
        DuctLClass.LeftLine = lineObj1  '设置左侧边线
        DuctLClass.RightLine = lineObj2  '设置右侧边线
        ' With a type given, the duct first passes through DeleteNoneWidh on its own. An
        ' unlabelled duct of a width not in the list is rejected, and one of a listed width also
        ' receives DefaultHeight here.
        If type IsNot Nothing Then
            Dim TypeClass As New List(Of DuctLineClass)
            TypeClass.Add(DuctLClass)
            DeleteNoneWidh(TypeClass)
            If TypeClass.Count = 0 Then
                Return False
            End If
        End If

        DuctClassList.Add(DuctLClass)  '添加至风管列表
        Return True '添加成功
    End Function

    '有些时候中间会断开 
    Private Sub CombinationLine(ByRef lineObj1 As PolyLineBlock, ByRef lineObj2 As PolyLineBlock, ByVal ductLineList As List(Of PolyLineBlock))

        For i As Integer = 0 To ductLineList.Count - 1
            Dim graphy = ductLineList(i)
            If LayerObjectClass.IsIntersection(graphy, lineObj1) = True AndAlso LayerObjectClass.IsParallelObj(graphy, lineObj1) = True Then
                Dim lineObj As PolyLineBlock = AZFMCommMethod.UnionLine(graphy, lineObj1)
                If lineObj IsNot Nothing Then
                    lineObj1 = lineObj
                End If
            ElseIf LayerObjectClass.IsIntersection(graphy, lineObj2) = True AndAlso LayerObjectClass.IsParallelObj(graphy, lineObj2) = True Then
                Dim lineObj As PolyLineBlock = AZFMCommMethod.UnionLine(graphy, lineObj2)
                If lineObj IsNot Nothing Then
                    lineObj2 = lineObj
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Splits duct centre lines where they meet. If both lines meet at one of their ends, nothing
    ''' changes. If one line ends on the body of the other, the other line is split at the meeting
    ''' point. If they cross mid-length at right angles, both are split. SplitLine appends the
    ''' pieces and the original is removed; scanning then restarts at the same i. Pairs crossing at
    ''' other angles without a shared end are left as they are.
    ''' </summary>
    Private Sub JudegeVirticalBySprayLine(ByRef DuctList As List(Of DuctLineClass))
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim bool As Boolean = False

        Do While i <= DuctList.Count - 1
            Dim DuctClass As DuctLineClass = DuctList(i)
            Dim graphy As GraphicsBlock = DuctClass.DuctLine
            Dim beg As New PointDouble
            Dim fin As New PointDouble
            graphy.GetBegEndPoint(beg, fin)
            Dim Angle As Double = ComponentMath.GetLineAngle(beg, fin)

            bool = False
            j = i + 1
            Do While j <= DuctList.Count - 1
                Dim DuctClass1 As DuctLineClass = DuctList(j)
                Dim graphy1 = DuctClass1.DuctLine
                Dim beg1 As New PointDouble
                Dim fin1 As New PointDouble
                graphy1.GetBegEndPoint(beg1, fin1)
                Dim Angle1 As Double = ComponentMath.GetLineAngle(beg1, fin1)
                If LayerObjectClass.IsIntersection(graphy, graphy1) Then
                    '求交点
                    Dim ptt As PointDouble = LayerObjectClass.GetTowGraphyPt(graphy, graphy1)
                    ' Line i ends on line j, so j is cut at the meeting point, with i's angle and
                    ' width deciding which stubs are kept.
                    If ComponentMath.IsSamePoint(ptt, beg) OrElse ComponentMath.IsSamePoint(ptt, fin) Then
                        If ComponentMath.IsSamePoint(ptt, beg1) OrElse ComponentMath.IsSamePoint(ptt, fin1) Then  '两个点相同的时候
                            j += 1
                            Continue Do
                        End If
                        Dim ptt1 As New PointDouble
                        ptt1 = ptt
                        bool = True   '断开的线中有垂直线
                        SplitLine(DuctClass1, DuctList, ptt1, beg1, fin1, Angle, DuctClass.Width)
                        ' j is greater than i, so removing j leaves DuctClass at index i; the new
                        ' pieces sit at the end of the list and are visited later.
                        DuctList.RemoveAt(j)
                    ElseIf ComponentMath.IsSamePoint(ptt, beg1) OrElse ComponentMath.IsSamePoint(ptt, fin1) Then
                        bool = True
                        Dim ptt1 As New PointDouble
                        ptt1 = ptt
                        SplitLine(DuctClass, DuctList, ptt1, beg, fin, Angle1, DuctClass1.Width)
                        ' Here i is removed; the scan restarts at the same index, which now holds
                        ' the next duct.
                        DuctList.RemoveAt(i)
                    ElseIf LayerObjectClass.IsVirticalObj(graphy, graphy1) Then  '判断两直线是否垂直，垂直的话 将线断开，检查线断开后的长度
                        bool = True
                        Dim ptt1 As New PointDouble
                        ptt1 = ptt
                        SplitLine(DuctClass, DuctList, ptt1, beg, fin, Angle1, DuctClass1.Width)
                        SplitLine(DuctClass1, DuctList, ptt1, beg1, fin1, Angle, DuctClass.Width)
                        ' j is removed before i because j is greater than i; the other order would
                        ' shift j down by one and remove the wrong duct.
                        DuctList.RemoveAt(j)
                        DuctList.RemoveAt(i)
                    End If
                End If
                If bool = True Then
                    Exit Do
                End If
                j += 1
            Loop
            If bool = True Then
                Continue Do
            End If
            i += 1
        Loop
    End Sub
    ''' <summary>
    ''' Cuts a duct at pt into up to two pieces, pt-pt1 and pt-pt2, each appended to DuctList as a
    ''' new duct. A span as long as the crossing duct's width is laid through pt, at right angles to
    ''' the crossing duct's direction Angle. A piece is dropped when IsLineOnLine (tolerance 2)
    ''' finds it on that span. E.g. a crossing duct 400 wide gives 200 on each side of pt: a 150
    ''' stub fits inside that span, a 1000 piece cannot.
    ''' </summary>
    Private Sub SplitLine(ByVal DuctLClass As DuctLineClass, ByRef DuctList As List(Of DuctLineClass), ByVal pt As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Angle As Double, ByVal width As Double)
        '切割的线中是否包含宽度的数  
        Dim angle1 As Double = Angle + 90 '求角度+90
        ' Angles are expected to lie in 0 to 360. Adding 90 and subtracting 360 once keeps the
        ' result in that range, e.g. 300 becomes 30.
        If angle1 >= 360 Then angle1 -= 360
        Dim Extendpt As PointDouble = ComponentMath.GetExtendPt(pt, angle1, width / 2)   '求新延长点
        Dim angle2 As Double = Angle + 270   '求角度+270，跟上面+90刚好相反的角度
        If angle2 >= 360 Then angle2 -= 360
        Dim Extendpt1 As PointDouble = ComponentMath.GetExtendPt(pt, angle2, width / 2)  '求新的延长点，与上面点对称
        If ComponentLib.CADComponentMath.IsLineOnLine(Extendpt, Extendpt1, pt, pt1, 2) = False Then
            Dim DuctClass1 As DuctLineClass = Nothing
            AddLineClass(DuctLClass, pt, pt1, DuctClass1)
            DuctList.Add(DuctClass1)
        End If

        If ComponentLib.CADComponentMath.IsLineOnLine(Extendpt, Extendpt1, pt, pt2, 2) = False Then
            Dim DuctClass1 As DuctLineClass = Nothing
            AddLineClass(DuctLClass, pt, pt2, DuctClass1)
            DuctList.Add(DuctClass1)
        End If

    End Sub

    ''' <summary>
    ''' Creates a copy of a duct whose centre line runs from pt to insPt. Every other field, Id and
    ''' the side lines included, is taken from the source, so the pieces of a split duct share the
    ''' same full-length LeftLine and RightLine objects.
    ''' </summary>
    Private Sub AddLineClass(ByVal pipeClass As DuctLineClass, ByVal insPt As PointDouble, ByVal pt As PointDouble, ByRef NewPipeClass As DuctLineClass)
        NewPipeClass = New DuctLineClass
        NewPipeClass.Id = pipeClass.Id   '获取id
        NewPipeClass.LayerColor = pipeClass.LayerColor  '获取颜色
        NewPipeClass.LayerName = pipeClass.LayerName  '获取图层
        NewPipeClass.IsLengthen = pipeClass.IsLengthen  '获取是否延长
        NewPipeClass.Width = pipeClass.Width  '获取宽度
        NewPipeClass.Height = pipeClass.Height  '获取高度
        NewPipeClass.LeftLine = pipeClass.LeftLine  '获取左边线
        NewPipeClass.RightLine = pipeClass.RightLine  '获取又边线
        NewPipeClass.DuctLine = LayerObjectClass.ConstructGraphy(pt, insPt)  '得到中线
    End Sub

    ''' <summary>
    ''' Finds groups of ducts that are to be stretched to meet and hands each group to
    ''' SetLineBylength. Each arc's chord, pushed out by 100 at both ends, collects every duct whose
    ''' band of half its width around its centre line (lengthened by 100) the chord overlaps. Each
    ''' loose line that is neither parallel nor perpendicular to both sides of a duct collects that
    ''' duct when a side, lengthened by 200, crosses the line lengthened by 100. Groups of fewer
    ''' than two ducts are ignored.
    ''' </summary>
    Private Sub JudgeLineIsLengthen(ByRef DuctList As List(Of DuctLineClass), ByVal LineList As List(Of PolyLineBlock))

        For i As Integer = 0 To DuctArcList.Count - 1
            Dim arc As ArcBlock = DuctArcList(i)
            Dim DuctClasslist As New List(Of DuctLineClass)  '用于存放添加到管道集合中的数据
            Dim beg As New PointDouble
            Dim fin As New PointDouble
            arc.GetBegEndPoint(beg, fin)
            beg = ComponentMath.GetExtendPt(fin, beg, 100)
            fin = ComponentMath.GetExtendPt(beg, fin, 100)
            Dim graphy As GraphicsBlock = LayerObjectClass.ConstructGraphy(beg, fin)
            For j As Integer = 0 To DuctList.Count - 1   '循环管道集合
                Dim graphy1 As GraphicsBlock = Nothing
                Dim bean11 As PolyLineBlock = LayerObjectClass.GetExtendLineArc(DuctList(j).DuctLine, 100)
                graphy1 = RebarChange.CADCommGraphyClass.GetAreaObj(bean11, CInt(DuctList(j).Width / 2))  '通过管道中线，获取相应的翻后管道相交的区域
                Dim graphy2() As GraphicsBlock = Nothing
                ' graphy2 receives the overlay result; a non-empty array means the chord enters
                ' the duct's band.
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(Nothing, graphy, graphy1, graphy2)  '将与管道集合相交的区域求交点集合获取相应的交点数组
                If graphy2 IsNot Nothing AndAlso graphy2.Length <> 0 Then
                    DuctClasslist.Add(DuctList(j))  '存在交点数组，则存在相交的情况，将管道加入到列表中
                    Continue For
                End If
            Next
            If DuctClasslist.Count >= 2 Then
                SetLineBylength(DuctClasslist)
            End If
        Next

        For i As Integer = 0 To LineList.Count - 1
            Dim lineO As PolyLineBlock = LineList(i)
            Dim beg As New PointDouble
            Dim fin As New PointDouble
            lineO.GetBegEndPoint(beg, fin)  '获取线的起始点和终止点
            ComponentMath.OrderLine(beg, fin)   '给两个点排序
            Dim angle As Double = ComponentMath.GetLineAngle(beg, fin)  '获取两点之间的角度
            Dim DuctClasslist As New List(Of DuctLineClass)   ' 创建一个存放管道集合
            For j As Integer = 0 To DuctList.Count - 1
                ' Ducts marked IsLengthen are skipped only in this loose-line pass, not in the arc
                ' pass above.
                If DuctList(j).IsLengthen = True Then
                    Continue For
                End If '延长了的话，不用考虑
                Dim lineOL As PolyLineBlock = DuctList(j).LeftLine  '创建一个左边线
                Dim lineOR As PolyLineBlock = DuctList(j).RightLine  '创建一个右边线
                '获取左右边线的角度，左右边线线的角度应该一样
                Dim angleL As Double = ComponentMath.GetLineAngle(lineOL.ps(0), lineOL.ps(1))
                Dim angleR As Double = ComponentMath.GetLineAngle(lineOR.ps(0), lineOR.ps(1))
                '将左右边线朝着两边各延长200
                Dim bean11 As PolyLineBlock = LayerObjectClass.GetExtendLineArc(lineOL, 200)
                Dim bean22 As PolyLineBlock = LayerObjectClass.GetExtendLineArc(lineOR, 200)


                ' Only loose lines lying at neither 0 nor 90 degrees to both sides can add this
                ' duct to the group; parallel and perpendicular lines are skipped.
                If ComponentMath.IsSameAngle(angle, angleL) AndAlso ComponentMath.IsSameAngle(angle, angleR) Then
                    Continue For
                End If
                If ComponentMath.IsCh(angle, angleL) AndAlso ComponentMath.IsCh(angle, angleR) Then '边线与线角度相差90度
                    Continue For
                End If
                '得到当前线延长100的线
                Dim bean111 = LayerObjectClass.GetExtendLineArc(lineO, 100)  '两根线朝着两边各延长100
                If LayerObjectClass.IsIntersection(bean11, bean111) Then
                    DuctClasslist.Add(DuctList(j))
                ElseIf LayerObjectClass.IsIntersection(bean22, bean111) Then
                    DuctClasslist.Add(DuctList(j))
                End If
            Next
            If DuctClasslist.Count >= 2 Then
                SetLineBylength(DuctClasslist)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Makes two passes over one group of ducts. The first takes each non-parallel pair whose
    ''' centre lines do not yet touch, intersects the two lines extended by 100000, and moves the
    ''' nearer end of each line to that point through LengthenByArc. The second takes parallel,
    ''' non-touching pairs that are almost collinear and brings their facing ends together through
    ''' LengthenByLine. Changes are written back into DuctLine, so the second pass works on the
    ''' results of the first.
    ''' </summary>
    Private Sub SetLineBylength(ByRef lengList As List(Of DuctLineClass))
        For i As Integer = 0 To lengList.Count - 1
            Dim gr As GraphicsBlock = lengList(i).DuctLine
            Dim beg As New PointDouble   '创建起点
            Dim fin As New PointDouble   '创建终点
            gr.GetBegEndPoint(beg, fin)  '获取起点终点放入其中
            For j As Integer = i + 1 To lengList.Count - 1   '循环比自己大的数量
                Dim gr1 As GraphicsBlock = lengList(j).DuctLine  '获取第二条线
                Dim beg1 As New PointDouble   '获取第二条线的起点与终点
                Dim fin1 As New PointDouble
                gr1.GetBegEndPoint(beg1, fin1)
                If LayerObjectClass.IsIntersection(gr, gr1) = True Then
                    Continue For
                End If '两条相交的情况，不再处理
                If LayerObjectClass.IsParallelObj(gr, gr1) = False Then  '如果两条线没有不平行的情况
                    Dim bean1 As GraphicsBlock = LayerObjectClass.GetExtendLineArc(gr, 100000)  '把线延长100000
                    Dim bean2 As GraphicsBlock = LayerObjectClass.GetExtendLineArc(gr1, 100000)  '把线延长100000
                    Dim ptt As PointDouble = LayerObjectClass.GetTowGraphyPt(bean1, bean2) '求bean1与bean2的交点
                    ' beg and fin are passed ByRef and refreshed to the new ends, so the later j
                    ' of this row use the lengthened end points.
                    Dim line As PolyLineBlock = LengthenByArc(ptt, beg, fin, DirectCast(gr, PolyLineBlock))  '判断点是否在线上，然后重新构建线图形
                    If line IsNot Nothing Then
                        lengList(i).DuctLine = line
                    End If
                    line = LengthenByArc(ptt, beg1, fin1, DirectCast(gr1, PolyLineBlock))
                    If line IsNot Nothing Then
                        lengList(j).DuctLine = line
                    End If
                End If
            Next
        Next

        For i As Integer = 0 To lengList.Count - 1
            Dim gr As GraphicsBlock = lengList(i).DuctLine
            Dim beg As New PointDouble
            Dim fin As New PointDouble
            gr.GetBegEndPoint(beg, fin)
            For j As Integer = i + 1 To lengList.Count - 1
                Dim gr1 As GraphicsBlock = lengList(j).DuctLine
                Dim beg1 As New PointDouble
                Dim fin1 As New PointDouble
                gr1.GetBegEndPoint(beg1, fin1)
                If LayerObjectClass.IsIntersection(gr, gr1) = True Then Continue For
                If LayerObjectClass.IsParallelObj(gr, gr1) = True Then
                    Dim ptt As PointDouble = ComponentMath.NormalLineInterSect(beg1, beg, fin) '求法线相交的点
                    Dim length As Double = ComponentMath.CalcDistance(ptt, beg1)    '求两点之间的距离
                    ' Processing continues only when the sideways offset between the lines is
                    ' below half of both widths. With widths 500 and 630, an offset of 200 passes,
                    ' while an offset of 300 fails against 250.
                    If length >= lengList(i).Width / 2 OrElse length >= lengList(j).Width / 2 Then   '根据法线相交的点获取第二个点的点
                        Continue For
                    End If
                    ' Pairs where PintProjectionline (tolerance 5) places an end of line i on line
                    ' j are skipped, as are pairs more than 2000 apart.
                    If ComponentLib.CADComponentMath.PintProjectionline(beg, beg1, fin1, 5) OrElse ComponentLib.CADComponentMath.PintProjectionline(fin, beg1, fin1, 5) Then
                        Continue For
                    End If
                    Dim lenss As Double = ComponentMath.GetSectToSectMinLen(beg, fin, beg1, fin1)
                    If lenss > 2000 Then Continue For
                    LengthenByLine(lengList(i).DuctLine, lengList(j).DuctLine)
                    ' End points are refreshed so that the remaining j of this row compare against
                    ' the joined line i.
                    lengList(i).DuctLine.GetBegEndPoint(beg, fin)
                    lengList(j).DuctLine.GetBegEndPoint(beg1, fin1)
                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' Stretches a segment to pt by keeping its end farther from pt and replacing the nearer end
    ''' with pt. Returns Nothing when pt already lies on the segment or when both ends are more than
    ''' 2500 from it. E.g. (0,0)-(1000,0) with pt (1800,0) gives distances 1800 and 800 and the
    ''' result (0,0)-(1800,0); with pt (4000,0) both distances exceed 2500 and Nothing is returned.
    ''' pt1 and pt2 are rewritten with the new ends.
    ''' </summary>
    Private Function LengthenByArc(ByVal pt As PointDouble, ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByRef lineObj As PolyLineBlock) As PolyLineBlock
        If ComponentMath.IsOnSect(pt, pt1, pt2) Then Return Nothing
        Dim length As Double = ComponentMath.CalcDistance(pt, pt1)
        Dim length1 As Double = ComponentMath.CalcDistance(pt, pt2)
        If length > 2500 AndAlso length1 > 2500 Then Return Nothing
        If length > length1 Then
            lineObj = LayerObjectClass.ConstructGraphy(pt1, pt)
            lineObj.GetBegEndPoint(pt1, pt2)
            Return lineObj
        Else
            lineObj = LayerObjectClass.ConstructGraphy(pt2, pt)
            lineObj.GetBegEndPoint(pt1, pt2)
            Return lineObj
        End If
    End Function

    ''' <summary>
    ''' Joins two nearly collinear lines at a shared midpoint. The closest pair of end points is
    ''' found, and each end of that pair is projected onto the other line. Each line is then rebuilt
    ''' from its far end to the midpoint between the other line's end and that projection. E.g.
    ''' (0,0)-(1000,0) and (1200,10)-(2000,10): closest ends (1000,0) and (1200,10), results
    ''' (0,0)-(1100,0) and (2000,10)-(1100,10), keeping the offset of 10.
    ''' </summary>
    Private Sub LengthenByLine(ByRef lineObj1 As GraphicsBlock, ByRef lineObj2 As GraphicsBlock)
        Dim beg As New PointDouble   '获取第一条线的起点与终点
        Dim fin As New PointDouble
        lineObj1.GetBegEndPoint(beg, fin)
        Dim beg1 As New PointDouble  '获取第二条线的起点与终点
        Dim fin1 As New PointDouble
        lineObj2.GetBegEndPoint(beg1, fin1)
        Dim dic As New Dictionary(Of Double, PointDouble())   '创建一个两点之间距离和点的字典
        ' Keys are distances, so on a tie the first pair added wins; ContainsKey avoids the
        ' exception that Add throws on a duplicate key.
        If dic.ContainsKey(ComponentMath.CalcDistance(fin, beg1)) = False Then dic.Add(ComponentMath.CalcDistance(fin, beg1), {fin, beg1})  '计算两点的距离，并放入字典中
        If dic.ContainsKey(ComponentMath.CalcDistance(fin, fin1)) = False Then dic.Add(ComponentMath.CalcDistance(fin, fin1), {fin, fin1})
        If dic.ContainsKey(ComponentMath.CalcDistance(beg, beg1)) = False Then dic.Add(ComponentMath.CalcDistance(beg, beg1), {beg, beg1})
        If dic.ContainsKey(ComponentMath.CalcDistance(beg, fin1)) = False Then dic.Add(ComponentMath.CalcDistance(beg, fin1), {beg, fin1})

        Dim length As Double = dic.Keys.Min   '获取到字典中距离的最小点
        Dim pts() As PointDouble = dic(length)  ' 获取两点的距离取最小的一对点
        Dim ptt As PointDouble = ComponentMath.NormalLineInterSect(pts(0), beg1, fin1)  '求法线相交的点
        Dim ptt1 As PointDouble = ComponentMath.NormalLineInterSect(pts(1), beg, fin)
        Dim ptt_ As PointDouble = ComponentMath.GetLineArcMiddlePoint(LayerObjectClass.ConstructGraphy(ptt, pts(1)))  '中点
        Dim ptt1_ As PointDouble = ComponentMath.GetLineArcMiddlePoint(LayerObjectClass.ConstructGraphy(ptt1, pts(0)))
        If ComponentMath.CalcDistance(beg, ptt1_) > ComponentMath.CalcDistance(fin, ptt1_) Then    '判断到线1的距离
            lineObj1 = LayerObjectClass.ConstructGraphy(beg, ptt1_)
        Else
            lineObj1 = LayerObjectClass.ConstructGraphy(fin, ptt1_)
        End If
        If ComponentMath.CalcDistance(beg1, ptt_) > ComponentMath.CalcDistance(fin1, ptt_) Then     '判断到线2的距离，中线
            lineObj2 = LayerObjectClass.ConstructGraphy(beg1, ptt_)
        Else
            lineObj2 = LayerObjectClass.ConstructGraphy(fin1, ptt_)
        End If
    End Sub

    ''' <summary>
    ''' Merges pairs of ducts that lie on one straight line. A pair is merged when the gap is at
    ''' most MaxLen, the widths are within 5, and the heights, where both are known, are equal. The
    ''' merged duct runs between the two end points farthest apart, its sides are unions of the old
    ''' sides, and width, layer and colour come from duct i. A centre line lying within the other's
    ''' length is not merged: 0-1000 with 200-500 gives a farthest pair of 800, which is below 1000.
    ''' </summary>
    Sub ConnectLine(ByRef DuctClassList As List(Of DuctLineClass))
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim bool As Boolean = False
        Dim pipi As PipeLineClass = Nothing
        Do While i <= DuctClassList.Count - 1
            Dim pLine As PolyLineBlock = DuctClassList(i).DuctLine
            Dim beg As New PointDouble
            Dim fin As New PointDouble
            pLine.GetBegEndPoint(beg, fin)
            bool = False

            j = i + 1
            Do While j <= DuctClassList.Count - 1
                Dim pLine1 As PolyLineBlock = DuctClassList(j).DuctLine
                Dim beg1 As New PointDouble
                Dim fin1 As New PointDouble
                pLine1.GetBegEndPoint(beg1, fin1)
                If ComponentMath.IsOnSameLine(beg, fin, beg1, fin1) Then
                    Dim len1 = ComponentMath.GetSectToSectMinLen(beg, fin, beg1, fin1)
                    If len1 > MaxLen Then j += 1 : Continue Do
                    If Math.Abs(DuctClassList(i).Width - DuctClassList(j).Width) < 5 Then
                        ' Height 0 counts as unknown and never blocks a merge.
                        If DuctClassList(i).Height <> Nothing AndAlso DuctClassList(j).Height <> Nothing Then
                            If DuctClassList(i).Height <> DuctClassList(j).Height Then
                                j += 1 : Continue Do
                            End If
                        End If
                        Dim dic As New Dictionary(Of Double, PointDouble())
                        If dic.ContainsKey(ComponentMath.CalcDistance(fin, beg1)) = False Then dic.Add(ComponentMath.CalcDistance(fin, beg1), {fin, beg1})
                        If dic.ContainsKey(ComponentMath.CalcDistance(fin, fin1)) = False Then dic.Add(ComponentMath.CalcDistance(fin, fin1), {fin, fin1})
                        If dic.ContainsKey(ComponentMath.CalcDistance(beg, beg1)) = False Then dic.Add(ComponentMath.CalcDistance(beg, beg1), {beg, beg1})
                        If dic.ContainsKey(ComponentMath.CalcDistance(beg, fin1)) = False Then dic.Add(ComponentMath.CalcDistance(beg, fin1), {beg, fin1})
                        ' The farthest pair of ends spans both pieces, e.g. 0-1000 and 1200-2000
                        ' give 0-2000.
                        Dim len As Double = dic.Keys.Max
                        If len < pLine.CalcLen OrElse len < pLine1.CalcLen Then j += 1 : Continue Do
                        Dim pts As PointDouble() = dic(len)

                        Dim DuctClass As New DuctLineClass

                        If DuctClassList(i).IsLengthen = True OrElse DuctClassList(j).IsLengthen = True Then DuctClass.IsLengthen = True
                        DuctClass.DuctLine = LayerObjectClass.ConstructGraphy(pts(0), pts(1))
                        DuctClass.LeftLine = UnionLine(DuctClassList(i).LeftLine, DuctClassList(j).LeftLine)
                        DuctClass.RightLine = UnionLine(DuctClassList(i).RightLine, DuctClassList(j).RightLine)

                        DuctClass.Width = DuctClassList(i).Width   '获取宽度
                        If DuctClassList(i).Height <> Nothing Then    '获取高度
                            DuctClass.Height = DuctClassList(i).Height
                        ElseIf DuctClassList(j).Height <> Nothing Then
                            DuctClass.Height = DuctClassList(j).Height
                        End If
                        DuctClass.LayerName = DuctClassList(i).LayerName  '获取图层名称
                        DuctClass.LayerColor = DuctClassList(i).LayerColor  '获取图层颜色
                        ' The merged duct is appended, and j is removed before i because j is
                        ' greater than i, which keeps index i valid. Scanning restarts at the same
                        ' i, so merges can chain.
                        DuctClassList.Add(DuctClass)   '添加到风管集合中
                        DuctClassList.RemoveAt(j)  '移除掉合并前已有的风管
                        DuctClassList.RemoveAt(i)
                        bool = True
                    End If
                End If
                If bool = True Then
                    Exit Do
                End If
                j += 1
            Loop
            If bool = True Then
                Continue Do
            End If
            i += 1

        Loop
    End Sub

    ''' <summary>
    ''' Returns a line through the two end points, one from each line, that lie farthest apart, e.g.
    ''' (0,0)-(100,0) and (150,0)-(300,0) give (0,0)-(300,0). On equal distances the first pair
    ''' added wins. ConnectLine passes the matching sides of two collinear ducts.
    ''' </summary>
    Private Function UnionLine(ByVal lineObj1 As PolyLineBlock, ByVal lineObj2 As PolyLineBlock) As PolyLineBlock
        Dim beg As New PointDouble   '获取第一条线的起点与终点
        Dim fin As New PointDouble
        lineObj1.GetBegEndPoint(beg, fin)
        Dim beg1 As New PointDouble  '获取第二条线的起点与终点
        Dim fin1 As New PointDouble
        lineObj2.GetBegEndPoint(beg1, fin1)
        Dim dic As New Dictionary(Of Double, PointDouble())   '创建一个两点之间距离和点的字典

        If dic.ContainsKey(ComponentMath.CalcDistance(fin, beg1)) = False Then dic.Add(ComponentMath.CalcDistance(fin, beg1), {fin, beg1})
        If dic.ContainsKey(ComponentMath.CalcDistance(fin, fin1)) = False Then dic.Add(ComponentMath.CalcDistance(fin, fin1), {fin, fin1})
        If dic.ContainsKey(ComponentMath.CalcDistance(beg, beg1)) = False Then dic.Add(ComponentMath.CalcDistance(beg, beg1), {beg, beg1})
        If dic.ContainsKey(ComponentMath.CalcDistance(beg, fin1)) = False Then dic.Add(ComponentMath.CalcDistance(beg, fin1), {beg, fin1})
        Dim length As Double = dic.Keys.Max   '获取到字典中距离的最大点
        Dim pts() As PointDouble = dic(length)  ' 获取两点的距离最大的一对点
        Return LayerObjectClass.ConstructGraphy(pts(0), pts(1))
    End Function
    ''' <summary>
    ''' Spreads known, non-zero heights to ducts whose height is 0. The first pass grows a chain
    ''' from each duct with a height through ducts on the same straight line and within 5 of a chain
    ''' member. The second pass does the same through ducts that cross a chain member at right
    ''' angles. Seeds are taken in list order, so a duct reachable from two seeds gets the first
    ''' seed's height, and ducts filled earlier act as seeds later.
    ''' </summary>
    Private Sub SetHeigthByinters(ByVal ductClassList As List(Of DuctLineClass))
        Dim lineClassList As List(Of DuctLineClass) = Nothing
        For i As Integer = 0 To ductClassList.Count - 1
            If ductClassList(i).Height = Nothing Then Continue For
            lineClassList = New List(Of DuctLineClass)
            lineClassList.Add(ductClassList(i))
            Dim j As Integer = 0
            ' lineClassList grows while it is walked, which lets the height travel along a chain.
            ' Each duct joins at most once, because its height is no longer 0 after joining.
            Do While j <= lineClassList.Count - 1
                Dim Lgrap As GraphicsBlock = lineClassList(j).DuctLine
                Dim beg As New PointDouble
                Dim fin As New PointDouble
                Lgrap.GetBegEndPoint(beg, fin)
                For k As Integer = 0 To ductClassList.Count - 1
                    If ductClassList(k).Height <> Nothing Then Continue For
                    Dim grap As GraphicsBlock = ductClassList(k).DuctLine
                    Dim beg1 As New PointDouble
                    Dim fin1 As New PointDouble
                    grap.GetBegEndPoint(beg1, fin1)

                    If ComponentMath.GetSectToSectMinLen(beg, fin, beg1, fin1) < 5 AndAlso ComponentMath.IsOnSameLine(beg, fin, beg1, fin1) Then
                        ductClassList(k).Height = lineClassList(j).Height
                        lineClassList.Add(ductClassList(k))
                    End If
                Next
                j += 1
            Loop
        Next

        '求垂线交点

        For i As Integer = 0 To ductClassList.Count - 1
            If ductClassList(i).Height = Nothing Then
                Continue For
            End If
            lineClassList = New List(Of DuctLineClass)
            lineClassList.Add(ductClassList(i))
            Dim j As Integer = 0
            Do While j <= lineClassList.Count - 1
                Dim Lgrap As GraphicsBlock = lineClassList(j).DuctLine
                Dim beg As New PointDouble
                Dim fin As New PointDouble
                Lgrap.GetBegEndPoint(beg, fin)
                For k As Integer = 0 To ductClassList.Count - 1
                    If ductClassList(k).Height <> Nothing Then Continue For
                    Dim grap As GraphicsBlock = ductClassList(k).DuctLine
                    Dim beg1 As New PointDouble
                    Dim fin1 As New PointDouble
                    grap.GetBegEndPoint(beg1, fin1)  '两条线垂直时候相同的高度
                    If ComponentMath.IsLineChLine(beg, fin, beg1, fin1) AndAlso LayerObjectClass.IsIntersection(Lgrap, grap) Then
                        ' Unlike the first pass, only positive heights spread here.
                        If lineClassList(j).Height > 0 AndAlso ductClassList(k).Height = Nothing Then
                            ductClassList(k).Height = lineClassList(j).Height
                            lineClassList.Add(ductClassList(k))
                        End If
                    End If
                Next
                j += 1
            Loop
        Next
    End Sub
    ''' <summary>
    ''' Removes a duct that crosses another at right angles but stays within the other's width. For
    ''' duct i, a span of i's width is laid through i's start along j's direction. If both ends of j
    ''' project inside that span (IsBreakLine) and i is at least as long, j is dropped; the mirror
    ''' test can drop i. E.g. i from (0,0) to (3000,0) with width 500, and j from (1000,-200) to
    ''' (1000,200): j's ends project to -200 and 200, inside -250 to 250, so j is dropped.
    ''' </summary>
    Private Sub DeleteLineByInter(ByRef DuctList As List(Of DuctLineClass))
        '删除交叉的线
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim bool As Boolean = False
        Do While i <= DuctList.Count - 1
            bool = False
            Dim graphy As GraphicsBlock = DuctList(i).DuctLine
            Dim beg As New PointDouble
            Dim fin As New PointDouble
            graphy.GetBegEndPoint(beg, fin)
            Dim Angle As Double = ComponentMath.GetLineAngle(beg, fin)
            j = i + 1
            Do While j <= DuctList.Count - 1
                Dim graphy1 As GraphicsBlock = DuctList(j).DuctLine
                Dim beg1 As New PointDouble
                Dim fin1 As New PointDouble
                graphy1.GetBegEndPoint(beg1, fin1)

                Dim Angle1 As Double = ComponentMath.GetLineAngle(beg1, fin1)
                If LayerObjectClass.IsIntersection(graphy, graphy1) = True AndAlso LayerObjectClass.IsVirticalObj(graphy, graphy1) = True Then
                    Dim Extendpt As New PointDouble
                    Dim Extendpt1 As New PointDouble
                    Extendpt = ComponentMath.GetExtendPt(beg, Angle1, DuctList(i).Width / 2)
                    ' Turning by 180 gives the opposite end of the span; the wrap keeps the angle
                    ' below 360.
                    Angle1 += 180
                    If Angle1 >= 360 Then Angle1 -= 360
                    Extendpt1 = ComponentMath.GetExtendPt(beg, Angle1, DuctList(i).Width / 2)
                    Dim pt As PointDouble = ComponentMath.NormalLineInterSect(beg1, Extendpt, Extendpt1)
                    Dim pt1 As PointDouble = ComponentMath.NormalLineInterSect(fin1, Extendpt, Extendpt1)

                    Dim Extendpt_1 As New PointDouble
                    Dim Extendpt1_1 As New PointDouble
                    Extendpt_1 = ComponentMath.GetExtendPt(beg1, Angle, DuctList(j).Width / 2)
                    Angle += 180
                    If Angle >= 360 Then Angle -= 360
                    Extendpt1_1 = ComponentMath.GetExtendPt(beg1, Angle, DuctList(j).Width / 2)
                    Dim pt_1 As PointDouble = ComponentMath.NormalLineInterSect(beg, Extendpt_1, Extendpt1_1)
                    Dim pt1_1 As PointDouble = ComponentMath.NormalLineInterSect(fin, Extendpt_1, Extendpt1_1)

                    If ComponentMath.IsBreakLine(Extendpt, Extendpt1, pt) AndAlso ComponentMath.IsBreakLine(Extendpt, Extendpt1, pt1) AndAlso graphy.CalcLen >= graphy1.CalcLen Then
                        DuctList.RemoveAt(j)
                        bool = True
                    ElseIf ComponentMath.IsBreakLine(Extendpt_1, Extendpt1_1, pt_1) AndAlso ComponentMath.IsBreakLine(Extendpt_1, Extendpt1_1, pt1_1) AndAlso graphy.CalcLen <= graphy1.CalcLen Then
                        DuctList.RemoveAt(i)
                        bool = True
                    End If
                End If
                If bool = True Then Exit Do
                j += 1
            Loop
            If bool = True Then Continue Do
            i += 1
        Loop
    End Sub
    ''' <summary>
    ''' Finds a size label for a line. A text is recorded, with the smaller of two distances, when
    ''' its estimated centre projects onto the line, its angle matches the line's, and it lies
    ''' within 800 of the line at that centre or at a point one text-width further along. The
    ''' nearest recorded text is parsed first; if that fails, the others within 800 are tried, and
    ''' digit-only texts are collected. Two or more collected texts are joined as 'AxB'. Otherwise
    ''' Nothing is returned.
    ''' </summary>
    Private Function GetDuctBZ(ByRef DuctLine As PolyLineBlock) As String
        Dim bzName As String = Nothing
        Dim beg As New PointDouble
        Dim fin As New PointDouble
        DuctLine.GetBegEndPoint(beg, fin)
        Dim Angle As Double = ComponentMath.GetLineAngle(beg, fin)   '获取线的角度
        Dim minlen As Double = Double.MaxValue   '创建一个最大double的数值
        Dim dic As New Dictionary(Of TextObjectBlock, Double)
        For i As Integer = 1 To bzTextCol.Count   '循环文字数量集合
            minlen = Double.MaxValue
            Dim txtobj As TextObjectBlock = bzTextCol(i)
            Dim pt As New PointDouble(txtobj.X, txtobj.Y)  '获取文本的坐标
            Dim jiaodu As Double = txtobj.Angle + 90  '求文本角度+90的角度
            If jiaodu >= 360 Then jiaodu -= 360
            ' fPt is the insertion point moved half of MBR.YMax at right angles to the text and
            ' half of MBR.XMax along it; inspt1 lies one further MBR.XMax along the text.
            Dim ptt As PointDouble = ComponentMath.GetExtendPt(pt, jiaodu, txtobj.MBR.YMax / 2)
            jiaodu = txtobj.Angle
            If jiaodu >= 360 Then jiaodu -= 360
            Dim ptt1 As PointDouble = ComponentMath.GetExtendPt(ptt, jiaodu, txtobj.MBR.XMax / 2)
            Dim fPt As New PointDouble(ptt1.X, ptt1.Y)

            Dim inspt1 = ComponentMath.GetExtendPt(fPt, txtobj.Angle, txtobj.MBR.XMax)
            Dim insPt = ComponentMath.NormalLineInterSect(fPt, beg, fin)
            ' Texts whose foot point falls outside the line's extent are ignored.
            If ComponentMath.IsBreakLine(beg, fin, insPt) Then
                Dim len0 As Double = ComponentMath.CalcDistance(insPt, fPt)
                Dim len1 As Double = ComponentMath.CalcDistance(insPt, inspt1)
                If len0 > 800 AndAlso len1 > 800 Then Continue For

                If ComponentMath.IsSameAngle(Angle, txtobj.Angle) = False Then Continue For
                If len0 < len1 Then
                    minlen = len0
                Else
                    minlen = len1
                End If
                dic.Add(txtobj, minlen)
            End If
        Next

        If dic.Count = 0 Then Return Nothing
        Dim list As New List(Of TextObjectBlock)   '获取所有小于800的文本  获取到距离边线的距离
        minlen = dic.Values.Min   '获取最小的距离
        Dim txtobj0 As TextObjectBlock = dic.FirstOrDefault(Function(x) x.Value = minlen).Key  '获取最小最近的距离的文本对象
        ' list is Nothing here, so a digit-only nearest text is not collected yet; the loop below
        ' visits it again with the list.
        If SetDuctWidthAndHeight(txtobj0, bzName, Nothing) = True Then
            Return bzName
        End If
        For Each txt As TextObjectBlock In dic.Keys
            Dim l As Double = dic(txt)
            If txt IsNot Nothing AndAlso l < 800 Then  '获取到小于800的文本
                If SetDuctWidthAndHeight(txt, bzName, list) = True Then
                    Return bzName
                End If
            End If

        Next
        ' Two digit-only texts, e.g. '500' and '320' beside one side, are combined. Which one
        ' becomes the width depends on the order MinPointToX or MinPointToY leaves in inds_1: by X
        ' for texts at 0 or 180 degrees or any mixed angles, by Y for 90 or 270. The angles are
        ' compared after conversion to Integer.
        If list.Count > 1 Then
            '如果边线都有平行的文字，但是包含3个字符串，这种算法
            Dim pst As New PointDouble
            pst.X = list(0).X
            pst.Y = list(0).Y
            Dim pst1 As New PointDouble
            pst1.X = list(1).X
            pst1.Y = list(1).Y

            Dim pst_1 As PointDouble() = {pst, pst1}
            Dim inds_1 As Integer() = {0, 1}
            Dim angle0 As Integer = list(0).Angle
            Dim angle1 As Integer = list(1).Angle
            If (angle0 = 180 AndAlso angle1 = 180) OrElse (angle0 = 0 AndAlso angle1 = 0) Then
                GraphicsMathLib.ComponentMath.MinPointToX(pst_1, inds_1)
            ElseIf (angle0 = 90 AndAlso angle1 = 90) OrElse (angle0 = 270 AndAlso angle1 = 270) Then
                GraphicsMathLib.ComponentMath.MinPointToY(pst_1, inds_1)
            Else
                GraphicsMathLib.ComponentMath.MinPointToX(pst_1, inds_1)
            End If

            '警告===没有用小于800的那个字符串
            Dim str As String = Regex.Replace(list(inds_1(0)).TextStr, "[^0-9]+", "")
            Dim str1 As String = Regex.Replace(list(inds_1(1)).TextStr, "[^0-9]+", "")
            bzName = str & "x" & str1
            Return bzName
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Parses a 'WxH' size from a text. First '*', 'X' and '×' are turned into 'x'. Without an 'x',
    ''' a text containing any digit is added to txtlist, when one is given, and False is returned.
    ''' Otherwise up to five characters on each side of the first 'x' are kept and stripped to
    ''' digits, and both sides must keep a digit. E.g. 'D 1250X400 H' has its x at index 6, leaving
    ''' ' 1250' before and '400 H' after, giving '1250x400'.
    ''' </summary>
    Private Function SetDuctWidthAndHeight(ByVal textObj As TextObjectBlock, ByRef strname As String, ByRef txtlist As List(Of TextObjectBlock)) As Boolean
        Dim bzStr As String = textObj.TextStr.Replace("*", "x")
        bzStr = bzStr.Replace("X", "x")
        bzStr = bzStr.Replace("×", "x")
        If bzStr.Contains("x") = False Then
            Dim str2 As String = System.Text.RegularExpressions.Regex.Replace(bzStr, "[^0-9]+", "")
            If String.IsNullOrEmpty(str2) = False Then
                If txtlist IsNot Nothing Then
                    txtlist.Add(textObj)
                End If
            End If
            Return False
        End If
        Dim ind As Integer = bzStr.IndexOf("x")
        Dim str0 As String
        Dim str1 As String
        ' When ind - 5 is exactly 0, the Else branch takes the same five characters. Digits more
        ' than five characters before the 'x' are lost: '123456x1' gives '23456x1'.
        If ind - 5 > 0 Then
            str0 = bzStr.Substring(ind - 5, 5)
        Else
            str0 = bzStr.Substring(0, ind)
        End If
        ' More than five characters after the 'x' are cut to five; otherwise the rest of the text
        ' is taken.
        If bzStr.Length - 1 > ind + 5 Then
            str1 = bzStr.Substring(ind + 1, 5)
        Else
            str1 = bzStr.Substring(ind + 1)
        End If

        Dim str_0 As String = Regex.Replace(str0, "[^0-9]+", "")
        Dim str_1 As String = Regex.Replace(str1, "[^0-9]+", "")
        If String.IsNullOrEmpty(str_0) OrElse String.IsNullOrEmpty(str_1) Then
            Return False
        End If
        strname = str_0 & "x" & str_1
        Return True
    End Function
    ''' <summary>
    ''' Removes a duct whose centre line IsLineCantionLine reports as lying within another's,
    ''' checking in both directions. The longer line stays; on equal length duct i is removed. After
    ''' each removal scanning restarts at the same i, so one duct can absorb several shorter ones in
    ''' turn.
    ''' </summary>
    Private Sub OverLineGraphy(ByRef DuctClassList As List(Of DuctLineClass))
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim bool As Boolean = False
        Dim line As PolyLineBlock
        ' These point variables are shared across iterations and refilled by GetBegEndPoint before
        ' each use.
        Dim beg As New PointDouble
        Dim fin As New PointDouble
        Dim line1 As PolyLineBlock
        Dim beg1 As New PointDouble
        Dim fin1 As New PointDouble
        Do While i <= DuctClassList.Count - 1
            bool = False
            line = DuctClassList(i).DuctLine
            line.GetBegEndPoint(beg, fin)
            j = i + 1
            Do While j <= DuctClassList.Count - 1
                line1 = DuctClassList(j).DuctLine
                line1.GetBegEndPoint(beg1, fin1)
                If ComponentMath.IsLineCantionLine(beg, fin, beg1, fin1, False) = True OrElse ComponentMath.IsLineCantionLine(beg1, fin1, beg, fin, False) = True Then
                    bool = True
                    If line.CalcLen > line1.CalcLen Then
                        DuctClassList.RemoveAt(j)
                    Else
                        DuctClassList.RemoveAt(i)
                    End If
                    Exit Do
                Else
                    j += 1
                End If
            Loop
            If bool = True Then Continue Do
            i += 1
        Loop
    End Sub


End Class
