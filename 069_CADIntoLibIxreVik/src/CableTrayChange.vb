' Converts cable-tray geometry read from a CAD drawing, grouped by layer, into centre-line tray
' records that carry width, height and layer colour, then passes them to a preview form.
' CableTrayInit and Info must both run before ChangeCableTray, because GetData reads the shared
' fields they fill: the line groups, the arcs, the annotation texts and leader lines, the colour
' map and the settings. GetData runs a fixed pipeline: it pairs double lines or takes single
' lines, groups trays by layer and colour, merges collinear pieces, splits them at junctions,
' reads WxH annotations, spreads heights, extends and joins segments, filters out unusable trays
' and numbers the rest. Each step either replaces the per-group dictionary or edits its lists in
' place, and later steps depend on the merges, splits and deletions made by earlier ones. Widths
' parsed from annotations are appended to the DefaultWidth setting, which the width test reads
' through the Widths array.
Imports CadLib
Imports GraphicsMathLib
Imports FuncIxreVik
Imports Autodesk.Revit.DB
Imports RebarChange

''' <summary>
''' Holds the drawing data and settings for a whole run; GetData and every step it calls read these
''' fields, and SetWideAndHeight and IsMathBZ also append to DefaultWidth.
''' </summary>
Public Class CableTrayChange
    Inherits BaseComponet
    ''' <summary>
    ''' Annotation texts; GetLineGroupText normalises their TextStr in place, and GetCableTrayBZ
    ''' matches them to trays by angle and distance.
    ''' </summary>
    Dim bzTextCol As New Collection
    ''' <summary>
    ''' Annotation leader lines; GetLineGroupText joins connected ones into groups and links each
    ''' group to nearby WxH texts.
    ''' </summary>
    Dim bzLineCol As New Collection
    ''' <summary>
    ''' Layer name to a list of line groups, each a 1-based Collection of CableTrayLineShape items;
    ''' in Double mode, groups with exactly one member are not paired into trays but serve as
    ''' reference lines for pairing and for the isExtend test.
    ''' </summary>
    Dim LineDic As New Dictionary(Of String, Collection)
    ''' <summary>
    ''' Arcs that LineIsLengthen tests against tray sides; an arc touching a side marks that tray as
    ''' extendable.
    ''' </summary>
    Dim ArcList As New List(Of ArcBlock)
    ''' <summary>
    ''' Layer name to colour, taken from RevitDwgClass.ColorDic; every layer found in LineDic needs
    ''' an entry, otherwise building a tray record throws KeyNotFoundException.
    ''' </summary>
    Dim ColorDic As New Dictionary(Of String, Autodesk.Revit.DB.Color)
    Dim form As CableTrayChangeForm
    ''' <summary>
    ''' Only passed on to the preview form.
    ''' </summary>
    Dim Aligning As String
    ''' <summary>
    ''' Largest gap between collinear segments that ConnectLine, JudgeConnectByInters and
    ''' GetExtendLine will bridge.
    ''' </summary>
    Dim MaxLen As Double
    ''' <summary>
    ''' Height given to trays that still have none after annotation and height propagation.
    ''' </summary>
    Dim DefaultHeight As Double
    ''' <summary>
    ''' Comma-separated accepted widths; GetData splits it into Widths at its start, and it grows by
    ''' one entry for every width parsed from an annotation.
    ''' </summary>
    Dim DefaultWidth As String
    ''' <summary>
    ''' Only passed on to the preview form.
    ''' </summary>
    Dim IsRedClound As Boolean
    ''' <summary>
    ''' Either "Double", where trays are drawn as two side lines that must be paired, or "Single",
    ''' where each line is already a centre line; with any other value GetData builds no trays at
    ''' all.
    ''' </summary>
    Dim DrawWay As String
    '初始化
    Public Sub CableTrayInit(ByVal bzTextCol As Collection, ByVal bzLineCol As Collection, ByVal LineDic As Dictionary(Of String, Collection), ByVal ArcList As List(Of ArcBlock), ByVal form As CableTrayChangeForm)
        ' Keeps the collections handed in by the caller; they are reference types, so edits made
        ' here, such as the text normalisation in GetLineGroupText, are seen by the caller too.
        Me.form = form
        Me.bzTextCol = bzTextCol       '标注
        Me.bzLineCol = bzLineCol
        Me.LineDic = LineDic          '线
        Me.ArcList = ArcList
        ' The colour map is needed by AddCabletrayList and GetSingleLineCableTray to give each
        ' tray its layer colour.
        ColorDic = RevitDwgClass.ColorDic
    End Sub
    Public Sub Info(Aligning As String, MaxLen As Double, DefaultHeight As Double, DefaultWidth As String, IsRedClound As Boolean, DrawWay As String)
        ' These settings must be set before ChangeCableTray, since GetData reads DrawWay,
        ' DefaultWidth, MaxLen and DefaultHeight, and the preview reads MaxLen, Aligning and
        ' IsRedClound.
        Me.Aligning = Aligning
        Me.MaxLen = MaxLen
        Me.DefaultHeight = DefaultHeight
        Me.DefaultWidth = DefaultWidth
        Me.IsRedClound = IsRedClound
        Me.DrawWay = DrawWay

    End Sub
    Public Sub ChangeCableTray()
        ' Creates a tray type for every name in AZFMCommMethod.typeCableNamelsit before any
        ' geometry is processed.
        For Each id In AZFMCommMethod.typeCableNamelsit
            AZFMCommMethod.CreateNewCableTrayType(id)
        Next
        ' Stays empty unless one of the branches below recomputes the trays.
        Dim LinesDic As New Dictionary(Of Integer, List(Of CableTrayLineClass))
        Dim isReshow As Boolean = False
        ' A request for a new form closes and drops any existing preview, so the code below builds
        ' a fresh one.
        If form.isNewForm Then
            If form.changePreFrm IsNot Nothing Then
                form.changePreFrm.Close()
                form.changePreFrm = Nothing
            End If
        End If
        ' Equivalent to isPickBox OrElse isDataChange OrElse no preview: a new pick, changed data
        ' or a missing preview all force GetData to recompute the trays.
        If Not (Not form.isPickBox AndAlso Not form.isDataChange) OrElse form.changePreFrm Is Nothing Then
            isReshow = True
            ' After a new pick, isAlter is raised so that the next call without a new pick or data
            ' change still recomputes once through the ElseIf branch.
            If form.isPickBox Then
                form.isAlter = True
            End If
            LinesDic = GetData()
            ' A hidden preview has its grid emptied so rows from the previous data do not mix with
            ' the new ones.
            If form.changePreFrm IsNot Nothing AndAlso Not form.changePreFrm.Visible Then
                form.changePreFrm.ClearDataGridView()
            End If
        ElseIf form.isAlter Then
            isReshow = True
            form.isAlter = False
            LinesDic = GetData()
            If form.changePreFrm IsNot Nothing AndAlso Not form.changePreFrm.Visible Then
                form.changePreFrm.ClearDataGridView()
            End If
        End If
        ' A live preview is reused: it is re-initialised, its table and change data reloaded, and
        ' it is made visible again; b is True here and False for a new preview.
        If form.changePreFrm IsNot Nothing AndAlso Not form.changePreFrm.IsDisposed Then
            Dim b As Boolean = True
            form.changePreFrm.Init(LinesDic, form, MaxLen, Aligning, IsRedClound)
            form.changePreFrm.SetTableData(b)
            form.changePreFrm.GetChangeData()
            form.changePreFrm.Visible = True
        Else
            ' With no usable preview, a fresh change list and a new preview window are created,
            ' and the window is shown modeless before its table is filled.
            form.changeDataList = New List(Of PreviewDataClass)
            form.changePreFrm = New CableTrayChangPreviewFrm
            form.changePreFrm.Init(LinesDic, form, MaxLen, Aligning, IsRedClound)
            Dim processHandle = System.Diagnostics.Process.GetCurrentProcess().Handle
            form.changePreFrm.Show(System.Windows.Forms.Control.FromHandle(processHandle))
            form.changePreFrm.SetTableData(False)
        End If
    End Sub
    ''' <summary>
    ''' Accepted widths split from DefaultWidth at the start of GetData; IsWidthContais compares
    ''' against these, so widths appended to DefaultWidth during a run only count from the next
    ''' GetData call.
    ''' </summary>
    Public Widths() As String
    Private Function GetData() As Dictionary(Of Integer, List(Of CableTrayLineClass))
        ' Split on commas; each entry must convert with CInt, otherwise IsWidthContais throws when
        ' it reaches that entry.
        Widths = DefaultWidth.Split(",")
        Dim CableTrayClassList As New List(Of CableTrayLineClass)
        Dim lineList1 As New List(Of PolyLineBlock)
        ' First collects the single line of every one-line group across all layers; Double pairing
        ' (JudgeManyLineGroup) and the isExtend test (LineIsLengthen) compare against this list.
        For Each key In LineDic.Keys
            For Each CableTrayGrapCol As Collection In LineDic(key)
                If CableTrayGrapCol.Count <> 1 Then
                    Continue For
                End If
                lineList1.Add(DirectCast(CableTrayGrapCol(1), CableTrayLineShape).lineObj)
            Next
        Next
        Dim CadDic As New Dictionary(Of Integer, List(Of CableTrayLineClass))
        ' Double mode: each multi-line group is cleaned of overlapping duplicates and its side
        ' lines are paired into trays; one-line groups are skipped because they are only reference
        ' lines.
        If DrawWay.Equals("Double") Then
            For Each key In LineDic.Keys
                For Each CableTrayGrapCol As Collection In LineDic(key)
                    If CableTrayGrapCol.Count = 1 Then
                        Continue For
                    End If
                    DeleteOverLine(CableTrayGrapCol)
                    GetDoubleLineCableTray(CableTrayGrapCol, key, CableTrayClassList, lineList1)
                Next
            Next
        ElseIf DrawWay.Equals("Single") Then
            ' Single mode: every line, including those of one-line groups, becomes a tray of its
            ' own.
            For Each key In LineDic.Keys
                For Each CableTrayGrapCol As Collection In LineDic(key)
                    GetSingleLineCableTray(CableTrayGrapCol, key, CableTrayClassList, lineList1)
                Next

            Next
        End If
        ' Order matters from here: trays are grouped by layer and colour, collinear pieces are
        ' merged before junction splitting, annotations are read after splitting so each piece can
        ' get its own text, and heights spread only once annotations are set.
        CadDic = ToDic(CableTrayClassList)
        ConnectLine(CadDic)
        If DrawWay.Equals("Double") Then
            ' Double mode only: drops trays wider than they are long and cross pieces that just
            ' span another tray's width.
            DeleteLineByInter(CadDic)
        End If
        JudegeVirticalBySprayLine(CadDic)
        GetCableTrayBZ(CadDic)
        SetHeightByinters(CadDic)
        JudgeConnectByInters(CadDic)
        Dim newCadDic As New Dictionary(Of Integer, List(Of CableTrayLineClass))
        ' Single-line trays have no width from pairing; those still without one after annotation
        ' and propagation take the first accepted width and the default height.
        If DrawWay.Equals("Single") Then
            For Each key In CadDic.Keys
                Dim list = CadDic(key)
                For j = 0 To list.Count - 1
                    Dim linObj = list(j)
                    ' CInt rounds, so any width below 0.5 counts as unset; for example Width 0.3
                    ' gives k = 0 and the tray becomes Widths.First wide.
                    Dim k = CInt(linObj.Width)
                    If k = 0 Then
                        linObj.Width = Widths.First
                        linObj.Height = DefaultHeight
                    End If
                Next
                newCadDic.Add(key, list)
            Next
            CadDic = newCadDic
        End If
        ' Splits again because JudgeConnectByInters may have extended or merged trays into new
        ' junctions.
        JudegeVirticalBySprayLine(CadDic)
        newCadDic = New Dictionary(Of Integer, List(Of CableTrayLineClass))
        For Each key In CadDic.Keys
            Dim list = CadDic(key)
            ' Walks backwards so RemoveAt does not shift items still to be visited.
            For j = list.Count - 1 To 0 Step -1
                Dim k = CInt(list(j).Width)
                ' A tray is dropped only when its width is not within 10 of an accepted width and
                ' it also has no height; with widths 200,300, a tray 250 wide with height 0 is
                ' removed, while one 250 wide with height 100 is kept.
                If Not IsWidthContais(k) AndAlso list(j).Height = 0 Then
                    list.RemoveAt(j)
                    Continue For
                End If
                ' Remaining trays without a height take DefaultHeight.
                If list(j).Height = 0 Then
                    list(j).Height = DefaultHeight
                End If
                ' Drops fragments whose centre line is shorter than 60, such as short pieces left
                ' by junction splitting.
                If list(j).CableTrayLine.CalcLen < 60 Then
                    list.RemoveAt(j)
                    Continue For
                End If
            Next
            newCadDic.Add(key, list)
        Next
        CadDic = newCadDic
        ' Final geometry clean-up: collinear neighbours within MaxLen are brought to a shared
        ' midpoint, then overlapping duplicates are removed.
        GetExtendLine(CadDic)
        OverLineGraphy(CadDic)
        ' Numbers trays 1..n within each group only after all removals, so Ids are contiguous per
        ' group.
        For Each key In CadDic.Keys
            Dim list = CadDic(key)
            For i = 0 To list.Count - 1
                list(i).Id = i + 1
            Next
        Next
        Return CadDic
    End Function
    ''' <summary>
    ''' Removes overlapping duplicates from a 1-based side-line group: for each pair that
    ''' IsOverLineGraphy reports as overlapping with tolerance 2, the shorter line is removed, or
    ''' the first of the two when their lengths are equal.
    ''' </summary>
    Sub DeleteOverLine(ByRef CableTrayGrapCol As Collection)
        Dim flag As Integer = 1
        Dim k = 1
        ' Count is re-read on every test because items are removed inside the loop.
        While flag <= CableTrayGrapCol.Count
            Dim bDelete As Boolean = False
            Dim line1 As PolyLineBlock = DirectCast(CableTrayGrapCol(flag), CableTrayLineShape).lineObj
            k = flag + 1
            While k <= CableTrayGrapCol.Count
                If flag = k Then
                    k += 1
                    Continue While
                End If
                Dim line2 As PolyLineBlock = DirectCast(CableTrayGrapCol(k), CableTrayLineShape).lineObj
                If Not ComponentLib.CADComponentMath.IsOverLineGraphy(line1, line2, 2) Then
                    k += 1
                    Continue While
                End If
                bDelete = True
                If line1.CalcLen > line2.CalcLen Then
                    CableTrayGrapCol.Remove(k)
                Else
                    CableTrayGrapCol.Remove(flag)
                End If
                ' After a removal the scan restarts for the same flag: if flag was removed, the
                ' next line has moved into that position; if k was removed, flag is compared again
                ' with the rest.
                Exit While
            End While
            If bDelete Then Continue While
            flag += 1
        End While
    End Sub
    ''' <summary>
    ''' Keeps only annotation texts that parse as a WxH size, walking backwards through the 1-based
    ''' Collection so removals do not skip items; IsMathBZ also appends each accepted width to
    ''' DefaultWidth.
    ''' </summary>
    Private Sub GetBzWideAndHegith()
        Dim Count = bzTextCol.Count
        For i = Count To 1 Step -1
            Dim text As TextObjectBlock = bzTextCol(i)
            If Not IsMathBZ(text.TextStr) Then
                bzTextCol.Remove(i)
                Continue For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Accepts text holding a WxH pattern: '*', 'X' and '×' become 'x', up to five characters
    ''' before the first 'x' give the width and up to five after it the height, each stripped to
    ''' digits. For "200x100 (tray)" ind = 3, WStr = "200", HStr = "100 (" which becomes "100", so
    ''' it returns True and appends ",200" to DefaultWidth.
    ''' </summary>
    Private Function IsMathBZ(name As String) As Boolean
        name = name.Replace("*", "x")
        name = name.Replace("X", "x")
        name = name.Replace("×", "x")
        If Not name.Contains("x") Then
            Return False
        End If
        Dim ind = name.IndexOf("x")
        Dim WStr As String
        ' With more than five characters before the 'x' only the last five are taken, otherwise
        ' everything from the start; at ind = 5 the Else branch also yields five characters.
        If ind - 5 > 0 Then
            WStr = name.Substring(ind - 5, 5)
        Else
            WStr = name.Substring(0, ind)
        End If
        Dim HStr As String
        ' Five characters are taken after the 'x' only when more than five follow it; otherwise
        ' the whole remainder is used.
        If name.Length - 1 > ind + 5 Then
            HStr = name.Substring(ind + 1, 5)
        Else
            HStr = name.Substring(ind + 1)
        End If
        WStr = System.Text.RegularExpressions.Regex.Replace(WStr, "[^0-9]+", "")
        HStr = System.Text.RegularExpressions.Regex.Replace(HStr, "[^0-9]+", "")
        ' A side without digits rejects the text; for "x100" ind = 0, WStr is empty and the result
        ' is False.
        If String.IsNullOrEmpty(WStr) OrElse String.IsNullOrEmpty(HStr) Then
            Return False
        End If
        DefaultWidth = DefaultWidth & "," & WStr
        Return True
    End Function
    ''' <summary>
    ''' Builds trays from one multi-line group in Double mode. Exactly two lines are paired
    ''' directly; with more lines, pairs linked by a reference line are matched first, then the
    ''' remaining lines are paired by distance against the accepted widths. Groups with fewer than
    ''' two lines produce nothing.
    ''' </summary>
    Private Sub GetDoubleLineCableTray(CableTrayGrapCol As Collection, layerNmae As String, ByRef CableTrayClassList As List(Of CableTrayLineClass), CableLineList As List(Of PolyLineBlock))
        If CableTrayGrapCol.Count > 2 Then
            ' Works on an ArrayList of the side lines so matched lines can be removed without
            ' touching the group Collection.
            Dim lineList As New ArrayList
            For idx = 1 To CableTrayGrapCol.Count
                lineList.Add(DirectCast(CableTrayGrapCol(idx), CableTrayLineShape).lineObj)
            Next
            ' The lines are ordered through CabletrayLineSort before pairing; the first match
            ' wins, so the result can depend on this order.
            CabletrayLineSort(lineList)
            Dim line1 As PolyLineBlock = Nothing
            Dim line2 As PolyLineBlock = Nothing
            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim bCanAddCableTrayList As Boolean = False
            While i <= lineList.Count - 1
                line1 = lineList.Item(i)
                bCanAddCableTrayList = False
                j = i + 1
                While j <= lineList.Count - 1
                    line2 = lineList.Item(j)
                    ' Two side lines form a pair when a reference line crosses both and its length
                    ' is within 5 of the distance between them.
                    If JudgeManyLineGroup(line1, line2, CableLineList) Then
                        ' The shorter line keeps its shape and is paired with its projection onto
                        ' the longer one, so the tray covers only the overlap; the shorter line is
                        ' removed while the longer stays available for further short lines.
                        ' Example: longer (0,0)-(3000,0) and shorter (500,200)-(1500,200) give the
                        ' projection (500,0)-(1500,0) and a tray 200 wide.
                        If line1.CalcLen <= line2.CalcLen Then
                                Dim pt1 As New PointDouble, pt2 As New PointDouble, pt3 As New PointDouble, pt4 As New PointDouble
                                line2.GetBegEndPoint(pt1, pt2)
                                line1.GetBegEndPoint(pt3, pt4)
                                Dim insPt1 As PointDouble = ComponentMath.NormalLineInterSect(pt3, pt1, pt2)
                                Dim insPt2 As PointDouble = ComponentMath.NormalLineInterSect(pt4, pt1, pt2)
                                ComponentMath.OrderLine(insPt1, insPt2)
                                Dim lineObj As GraphicsBlock
                                lineObj = LayerObjectClass.ConstructGraphy(insPt1, insPt2)
                                ' AddCabletrayList returns False only when one of its lines is
                                ' Nothing.
                                If AddCabletrayList(line1, lineObj, CableLineList, layerNmae, CableTrayClassList) Then
                                    lineList.RemoveAt(i)
                                    bCanAddCableTrayList = True
                                End If

                            Else
                            ' Mirror case: line2 is the shorter one, so its endpoints are
                            ' projected onto line1 and line2 is removed at position j.
                            Dim pt1 As New PointDouble, pt2 As New PointDouble, pt3 As New PointDouble, pt4 As New PointDouble
                            line1.GetBegEndPoint(pt1, pt2)
                            line2.GetBegEndPoint(pt3, pt4)
                            Dim insPt1 As PointDouble = ComponentMath.NormalLineInterSect(pt3, pt1, pt2)
                            Dim insPt2 As PointDouble = ComponentMath.NormalLineInterSect(pt4, pt1, pt2)
                            ComponentMath.OrderLine(insPt1, insPt2)
                            Dim lineObj As GraphicsBlock
                            lineObj = LayerObjectClass.ConstructGraphy(insPt1, insPt2)
                            If AddCabletrayList(line2, lineObj, CableLineList, layerNmae, CableTrayClassList) Then
                                lineList.RemoveAt(j)
                                bCanAddCableTrayList = True
                            End If
                        End If
                    End If
                    ' After a pairing neither loop advances: removing i moves the next line into
                    ' i, and removing j means line1 is tried again against the lines that remain.
                    If bCanAddCableTrayList Then Exit While
                    j += 1
                End While
                If bCanAddCableTrayList Then Continue While
                i += 1
            End While
            '求多对线的
            line1 = Nothing
            line2 = Nothing
            ' Second pass for lines still unpaired: after SortlineList, lines near the end of the
            ' list are tried first against earlier ones, and any two whose rounded distance is
            ' within 10 of an accepted width become a tray. Each match removes only the earlier
            ' line and restarts with a fresh sort; the loop ends when a full scan finds no match.
            While True
                SortlineList(lineList)
                For i = lineList.Count - 1 To 0 Step -1
                    Dim LineObj1 As PolyLineBlock = lineList(i)
                    For j = i - 1 To 0 Step -1
                        Dim LineObj2 As PolyLineBlock = lineList(j)
                        ' CInt rounds the distance, so 204.6 becomes 205, which matches an
                        ' accepted width of 200.
                        Dim width = CInt(ComponentMath.GetTwoObjDist(LineObj1, LineObj2))
                        If IsWidthContais(width) Then
                            Dim pt1 As New PointDouble, pt2 As New PointDouble, pt3 As New PointDouble, pt4 As New PointDouble
                            LineObj1.GetBegEndPoint(pt1, pt2)
                            LineObj2.GetBegEndPoint(pt3, pt4)
                            ' LineObj2's endpoints are projected onto LineObj1, the projection is
                            ' passed as the first line with LineObj2 as the second, and LineObj1
                            ' itself stays in the list and may pair again.
                            Dim insPt1 As PointDouble = ComponentMath.NormalLineInterSect(pt3, pt1, pt2)
                            Dim insPt2 As PointDouble = ComponentMath.NormalLineInterSect(pt4, pt1, pt2)
                            ComponentMath.OrderLine(insPt1, insPt2)
                            Dim lineObj As GraphicsBlock
                            lineObj = LayerObjectClass.ConstructGraphy(insPt1, insPt2)
                            line1 = lineObj
                            line2 = LineObj2
                            AddCabletrayList(line1, line2, CableLineList, layerNmae, CableTrayClassList)
                            lineList.RemoveAt(j)
                            ' GoTo L5 lands on Continue While, which re-sorts and rescans the
                            ' shortened list; the Exit While below is reached only when no pair
                            ' matched.
                            GoTo L5
                        End If
                    Next
                Next
                Exit While
L5:         Continue While
            End While

        ElseIf CableTrayGrapCol.Count = 2 Then
            Dim lineObj1 As PolyLineBlock = DirectCast(CableTrayGrapCol(1), CableTrayLineShape).lineObj
            Dim lineObj2 As PolyLineBlock = DirectCast(CableTrayGrapCol(2), CableTrayLineShape).lineObj
            AddCabletrayList(lineObj1, lineObj2, CableLineList, layerNmae, CableTrayClassList)
        End If
    End Sub
    ''' <summary>
    ''' 判断该宽度是否在设定类型的宽度中
    ''' </summary>
    Public Function IsWidthContais(len As Integer) As Boolean
        ' True when len is within 10 of any accepted width; with Widths 200 and 300, 205 and 295
        ' pass but 211 does not, and an empty Widths gives False.
        For Each width In Widths
            If Math.Abs(CInt(width) - len) < 10 Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Exchange pass on CalcLen: each later element that is shorter than the element first read at
    ''' position i is swapped into position i.
    ''' </summary>
    Shared Sub SortlineList(ByRef lineList As ArrayList)
        Dim temp
        For i = 0 To lineList.Count - 2
            Dim line1 As PolyLineBlock = lineList(i)
            For j = i + 1 To lineList.Count - 1
                Dim line2 As PolyLineBlock = lineList(j)
                If line2.CalcLen < line1.CalcLen Then
                    temp = lineList(i)
                    lineList(i) = lineList(j)
                    lineList(j) = temp
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' 将Revit参看List集合对象转变为管线链表
    ''' </summary>
    Public Function ToDic(ByRef CableTrayClassList As List(Of CableTrayLineClass)) As Dictionary(Of Integer, List(Of CableTrayLineClass))
        ' Groups trays into lists keyed 1, 2, 3... in order of first appearance; a tray joins a
        ' list when its layer name and RGB colour both equal those of that list's first tray.
        Dim LineList As New Dictionary(Of Integer, List(Of CableTrayLineClass))
        Dim j As Integer = -1

        For Each linObj As CableTrayLineClass In CableTrayClassList
            If IsContainSameLine(LineList, linObj, j) Then
                Dim CadList As List(Of CableTrayLineClass) = LineList(j)
                CadList.Add(linObj)
            Else
                Dim CadLines As New List(Of CableTrayLineClass)
                CadLines.Add(linObj)
                ' Keys are Count + 1, so they stay consecutive from 1 because no group is ever
                ' removed here.
                LineList.Add(LineList.Count + 1, CadLines)
            End If
        Next
        Return LineList
    End Function
    Public Function IsContainSameLine(LineList As Dictionary(Of Integer, List(Of CableTrayLineClass)), pLineClass As CableTrayLineClass, ByRef index As Integer) As Boolean
        ' Scans groups in key order and reports the first whose first tray matches on layer name
        ' and all three colour channels; index is left unchanged when nothing matches.
        Dim bContainSameLine As Boolean = False
        For Each id In LineList.Keys
            Dim linObj As CableTrayLineClass = LineList(id).FirstOrDefault
            ' Empty groups are skipped since they have no tray to compare against.
            If linObj Is Nothing Then
                Continue For
            End If
            If pLineClass.LayerName = linObj.LayerName AndAlso pLineClass.LayerColor.Red = linObj.LayerColor.Red AndAlso
                pLineClass.LayerColor.Green = linObj.LayerColor.Green AndAlso pLineClass.LayerColor.Blue = linObj.LayerColor.Blue Then
                bContainSameLine = True
                index = id
                Exit For
            End If
        Next
        Return bContainSameLine
    End Function
    ''' <summary>
    ''' Pulls tray centre lines near each arc together. For every arc, the chord between its ends is
    ''' lengthened by 100 at both ends, trays whose centre line, lengthened by 300 and widened by
    ''' half the tray width on each side, overlaps that chord are collected, and each pair of them
    ''' is then stretched to meet.
    ''' </summary>
    Private Sub JudgeLineIsLengthen(ByRef CableTrayList As List(Of CableTrayLineClass), LineList As List(Of PolyLineBlock))
        '拆分桥架
        'ArcList
        For i = 0 To ArcList.Count - 1
            Dim ArcObj As ArcBlock = ArcList(i)
            Dim OtherCableTrayList As New List(Of CableTrayLineClass)
            Dim insPt As PointDouble, endPt As PointDouble
            ArcObj.GetBegEndPoint(insPt, endPt)
            ' Both chord ends move outward by 100; the second call uses the already moved insPt,
            ' which only fixes the direction.
            insPt = ComponentMath.GetExtendPt(endPt, insPt, 100)
            endPt = ComponentMath.GetExtendPt(insPt, endPt, 100)
            Dim insertLine = LayerObjectClass.ConstructGraphy(insPt, endPt)
            For j = 0 To CableTrayList.Count - 1
                Dim OverGirderArea As GraphicsBlock = Nothing
                Dim ExtendLine As PolyLineBlock = LayerObjectClass.GetExtendLineArc(CableTrayList(j).CableTrayLine, 300)
                ConstructArea(ExtendLine, CInt(CableTrayList(j).Width / 2), OverGirderArea)
                Dim IsOver() As GraphicsBlock = Nothing
                OverlayClass.GetOverObj1Graphy(Nothing, insertLine, OverGirderArea, IsOver)
                ' Trays whose band does not overlap the chord are left out.
                If IsOver Is Nothing OrElse IsOver.Length = 0 Then Continue For
                OtherCableTrayList.Add(CableTrayList(j))
            Next
            For j = 0 To OtherCableTrayList.Count - 1
                Dim line1 As GraphicsBlock = OtherCableTrayList(j).CableTrayLine
                Dim sp1 As New PointDouble, ep1 As New PointDouble
                line1.GetBegEndPoint(sp1, ep1)
                For k = j + 1 To OtherCableTrayList.Count - 1
                    Dim line2 As GraphicsBlock = OtherCableTrayList(k).CableTrayLine
                    Dim sp2 As New PointDouble, ep2 As New PointDouble
                    line2.GetBegEndPoint(sp2, ep2)
                    ' Pairs that already intersect need no change.
                    If LayerObjectClass.IsIntersection(line1, line2) Then
                        Continue For
                    End If
                    ' Non-parallel pair: each segment is stretched to the crossing of the
                    ' far-extended lines, but only when that crossing lies within 1500 of one of
                    ' its ends, rebuilding it from the end farther from the crossing. Example:
                    ' (0,0)-(1000,0) with a crossing at (1800,0) gives len1 1800 and len2 800, so
                    ' the segment becomes (0,0)-(1800,0).
                    If Not LayerObjectClass.IsParallelObj(line1, line2) Then
                        Dim l1 = LayerObjectClass.GetExtendLineArc(line1, 100000)
                        Dim l2 = LayerObjectClass.GetExtendLineArc(line2, 100000)
                        Dim ptInter = LayerObjectClass.GetTowGraphyPt(l1, l2)
                        If Not ComponentMath.IsOnSect(ptInter, sp1, ep1) Then
                            Dim len1 = ComponentMath.CalcDistance(ptInter, sp1)
                            Dim len2 = ComponentMath.CalcDistance(ptInter, ep1)
                            If len1 <= 1500 OrElse len2 <= 1500 Then
                                If len1 > len2 Then
                                    Dim g = LayerObjectClass.ConstructGraphy(sp1, ptInter)
                                    line1 = g
                                    ' sp1 and ep1 are refreshed so later pairs in the inner loop
                                    ' use the stretched segment.
                                    line1.GetBegEndPoint(sp1, ep1)
                                    OtherCableTrayList(j).CableTrayLine = line1
                                Else
                                    Dim g = LayerObjectClass.ConstructGraphy(ep1, ptInter)
                                    line1 = g
                                    line1.GetBegEndPoint(sp1, ep1)
                                    OtherCableTrayList(j).CableTrayLine = line1
                                End If
                            End If
                        End If
                        If Not ComponentMath.IsOnSect(ptInter, sp2, ep2) Then
                            Dim len1 = ComponentMath.CalcDistance(ptInter, sp2)
                            Dim len2 = ComponentMath.CalcDistance(ptInter, ep2)
                            If len1 <= 1500 OrElse len2 <= 1500 Then
                                If len1 > len2 Then
                                    Dim g = LayerObjectClass.ConstructGraphy(sp2, ptInter)
                                    line2 = g
                                    ' sp2 and ep2 are refreshed the same way for tray k.
                                    line2.GetBegEndPoint(sp2, ep2)
                                    OtherCableTrayList(k).CableTrayLine = line2
                                Else
                                    Dim g = LayerObjectClass.ConstructGraphy(ep2, ptInter)
                                    line2 = g
                                    line2.GetBegEndPoint(sp2, ep2)
                                    OtherCableTrayList(k).CableTrayLine = line2
                                End If
                            End If
                        End If
                    Else
                        ' Parallel pair: skipped when the lines are closer sideways than half of
                        ' either tray's width, or when their nearest ends are more than 2000
                        ' apart.
                        Dim ptInter = ComponentMath.NormalLineInterSect(sp2, sp1, ep1)
                        Dim dist As Double = ComponentMath.CalcDistance(ptInter, sp2)
                        If dist < OtherCableTrayList(j).Width / 2 OrElse dist < OtherCableTrayList(k).Width / 2 Then
                            Continue For
                        End If
                        Dim dis = ComponentMath.GetSectToSectMinLen(sp1, ep1, sp2, ep2)
                        If dis > 2000 Then
                            Continue For
                        End If
                        ' Endpoint pairs keyed by distance; the ContainsKey checks keep the first
                        ' pair when two distances are equal, which would otherwise make Add throw,
                        ' and the smallest key gives the facing ends.
                        Dim dic As New Dictionary(Of Double, PointDouble())
                        If Not dic.ContainsKey(ComponentMath.CalcDistance(ep1, sp2)) Then
                            dic.Add(ComponentMath.CalcDistance(ep1, sp2), {ep1, sp2})
                        End If
                        If Not dic.ContainsKey(ComponentMath.CalcDistance(ep1, ep2)) Then
                            dic.Add(ComponentMath.CalcDistance(ep1, ep2), {ep1, ep2})
                        End If
                        If Not dic.ContainsKey(ComponentMath.CalcDistance(sp1, sp2)) Then
                            dic.Add(ComponentMath.CalcDistance(sp1, sp2), {sp1, sp2})
                        End If
                        If Not dic.ContainsKey(ComponentMath.CalcDistance(sp1, ep2)) Then
                            dic.Add(ComponentMath.CalcDistance(sp1, ep2), {sp1, ep2})
                        End If
                        Dim Minlen = dic.Keys.Min
                        Dim points = dic(Minlen)
                        ' point3 and point4 are midpoints between each facing end and the other
                        ' facing end's projection; line1 becomes sp1 to point3 when sp1 is farther
                        ' from point3, otherwise ep1 to point4, and line2 becomes sp2 or ep2 to
                        ' point4.
                        Dim point1 = ComponentMath.NormalLineInterSect(points(0), sp2, ep2)
                        Dim point2 = ComponentMath.NormalLineInterSect(points(1), sp1, ep1)
                        Dim point3 As PointDouble = ComponentMath.GetLineArcMiddlePoint(LayerObjectClass.ConstructGraphy(point1, points(1)))
                        Dim point4 As PointDouble = ComponentMath.GetLineArcMiddlePoint(LayerObjectClass.ConstructGraphy(point2, points(0)))
                        If ComponentMath.CalcDistance(sp1, point3) > ComponentMath.CalcDistance(ep1, point3) Then
                            Dim lineObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(sp1, point3)
                            line1 = lineObj
                            line1.GetBegEndPoint(sp1, ep1)
                            OtherCableTrayList(j).CableTrayLine = line1
                        Else
                            Dim lineObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(ep1, point4)
                            line1 = lineObj
                            line1.GetBegEndPoint(sp1, ep1)
                            OtherCableTrayList(j).CableTrayLine = line1
                        End If
                        If ComponentMath.CalcDistance(sp2, point4) > ComponentMath.CalcDistance(ep2, point4) Then
                            Dim lineObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(sp2, point4)
                            line2 = lineObj
                            line2.GetBegEndPoint(sp2, ep2)
                            OtherCableTrayList(k).CableTrayLine = line2
                        Else
                            Dim lineObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(ep2, point4)
                            line2 = lineObj
                            line2.GetBegEndPoint(sp2, ep2)
                            OtherCableTrayList(k).CableTrayLine = line2

                        End If
                    End If
                Next
            Next
        Next
        For i = 0 To LineList.Count - 1
            Dim line = LineList(i)
            Dim sp As New PointDouble, ep As New PointDouble
            line.GetBegEndPoint(sp, ep)
            Dim newline As PolyLineBlock
            newline = LayerObjectClass.GetExtendLineArc(line, 100)
            ComponentMath.OrderLine(sp, ep)
            Dim CurrentAngle = ComponentMath.GetLineAngle(sp, ep)
            Dim OtherCableTrayList As New List(Of CableTrayLineClass)
            For j = 0 To CableTrayList.Count - 1
                Dim OverGirderArea As GraphicsBlock = Nothing
                Dim ExtendLine As PolyLineBlock = LayerObjectClass.GetExtendLineArc(CableTrayList(j).CableTrayLine, 200)
                ConstructArea(ExtendLine, CInt(CableTrayList(j).Width / 2), OverGirderArea)
                Dim IsOver() As GraphicsBlock = Nothing
                OverlayClass.GetOverObj1Graphy(Nothing, newline, OverGirderArea, IsOver)
            Next
            For j = 0 To OtherCableTrayList.Count - 1
                Dim line1 As GraphicsBlock = OtherCableTrayList(j).CableTrayLine
                Dim sp1 As New PointDouble, ep1 As New PointDouble
                line1.GetBegEndPoint(sp1, ep1)
                For k = j + 1 To OtherCableTrayList.Count - 1
                    Dim line2 As GraphicsBlock = OtherCableTrayList(k).CableTrayLine
                    Dim sp2 As New PointDouble, ep2 As New PointDouble
                    line2.GetBegEndPoint(sp2, ep2)
                    If LayerObjectClass.IsIntersection(line1, line2) Then
                        Continue For
                    End If
                    If Not LayerObjectClass.IsParallelObj(line1, line2) Then
                        Dim l1 = LayerObjectClass.GetExtendLineArc(line1, 100000)
                        Dim l2 = LayerObjectClass.GetExtendLineArc(line2, 100000)
                        Dim ptInter = LayerObjectClass.GetTowGraphyPt(l1, l2)
                        If Not ComponentMath.IsOnSect(ptInter, sp1, ep1) Then
                            Dim len1 = ComponentMath.CalcDistance(ptInter, sp1)
                            Dim len2 = ComponentMath.CalcDistance(ptInter, ep1)
                            If len1 <= 1500 OrElse len2 <= 1500 Then
                                If len1 > len2 Then
                                    Dim g = LayerObjectClass.ConstructGraphy(sp1, ptInter)
                                    line1 = g
                                    line1.GetBegEndPoint(sp1, ep1)
                                    OtherCableTrayList(j).CableTrayLine = line1
                                Else
                                    Dim g = LayerObjectClass.ConstructGraphy(ep1, ptInter)
                                    line1 = g
                                    line1.GetBegEndPoint(sp1, ep1)
                                    OtherCableTrayList(j).CableTrayLine = line1
                                End If
                            End If
                        End If
                        If Not ComponentMath.IsOnSect(ptInter, sp2, ep2) Then
                            Dim len1 = ComponentMath.CalcDistance(ptInter, sp2)
                            Dim len2 = ComponentMath.CalcDistance(ptInter, ep2)
                            If len1 <= 1500 OrElse len2 <= 1500 Then
                                If len1 > len2 Then
                                    Dim g = LayerObjectClass.ConstructGraphy(sp2, ptInter)
                                    line2 = g
                                    line2.GetBegEndPoint(sp2, ep2)
                                    OtherCableTrayList(k).CableTrayLine = line2
                                Else
                                    Dim g = LayerObjectClass.ConstructGraphy(ep2, ptInter)
                                    line2 = g
                                    line2.GetBegEndPoint(sp2, ep2)
                                    OtherCableTrayList(k).CableTrayLine = line2
                                End If
                            End If
                        End If
                    Else
                        Dim ptInter = ComponentMath.NormalLineInterSect(sp2, sp1, ep1)
                        Dim dist As Double = ComponentMath.CalcDistance(ptInter, sp2)
                        If dist < OtherCableTrayList(j).Width / 2 OrElse dist < OtherCableTrayList(k).Width / 2 Then
                            Continue For
                        End If
                        Dim dis = ComponentMath.GetSectToSectMinLen(sp1, ep1, sp2, ep2)
                        If dis > 2000 Then
                            Continue For
                        End If
                        Dim dic As New Dictionary(Of Double, PointDouble())
                        If Not dic.ContainsKey(ComponentMath.CalcDistance(ep1, sp2)) Then
                            dic.Add(ComponentMath.CalcDistance(ep1, sp2), {ep1, sp2})
                        End If
                        If Not dic.ContainsKey(ComponentMath.CalcDistance(ep1, ep2)) Then
                            dic.Add(ComponentMath.CalcDistance(ep1, ep2), {ep1, ep2})
                        End If
                        If Not dic.ContainsKey(ComponentMath.CalcDistance(sp1, sp2)) Then
                            dic.Add(ComponentMath.CalcDistance(sp1, sp2), {sp1, sp2})
                        End If
                        If Not dic.ContainsKey(ComponentMath.CalcDistance(sp1, ep2)) Then
                            dic.Add(ComponentMath.CalcDistance(sp1, ep2), {sp1, ep2})
                        End If
                        Dim Minlen = dic.Keys.Min
                        Dim points = dic(Minlen)
                        Dim point1 = ComponentMath.NormalLineInterSect(points(0), sp2, ep2)
                        Dim point2 = ComponentMath.NormalLineInterSect(points(1), sp1, ep1)
                        Dim point3 As PointDouble = ComponentMath.GetLineArcMiddlePoint(LayerObjectClass.ConstructGraphy(point1, points(1)))
                        Dim point4 As PointDouble = ComponentMath.GetLineArcMiddlePoint(LayerObjectClass.ConstructGraphy(point2, points(0)))
                        If ComponentMath.CalcDistance(sp1, point3) > ComponentMath.CalcDistance(ep1, point3) Then
                            Dim lineObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(sp1, point3)
                            line1 = lineObj
                            line1.GetBegEndPoint(sp1, ep1)
                            OtherCableTrayList(j).CableTrayLine = line1
                        Else
                            Dim lineObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(ep1, point4)
                            line1 = lineObj
                            line1.GetBegEndPoint(sp1, ep1)
                            OtherCableTrayList(j).CableTrayLine = line1
                        End If
                        If ComponentMath.CalcDistance(sp2, point4) > ComponentMath.CalcDistance(ep2, point4) Then
                            Dim lineObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(sp2, point4)
                            line2 = lineObj
                            line2.GetBegEndPoint(sp2, ep2)
                            OtherCableTrayList(k).CableTrayLine = line2
                        Else
                            Dim lineObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(ep2, point4)
                            line2 = lineObj
                            line2.GetBegEndPoint(sp2, ep2)
                            OtherCableTrayList(k).CableTrayLine = line2

                        End If
                    End If

                Next
            Next
        Next
    End Sub
    '线排序
    Private Sub CabletrayLineSort(ByRef linelist As ArrayList)
        ' Nothing or a single line needs no ordering; otherwise line j is swapped into position i
        ' whenever OrderClass.Compare returns False for the first two vertices of the line first
        ' read at i and those of line j.
        If linelist Is Nothing OrElse linelist.Count = 1 Then Exit Sub
        Dim tmp
        For i = 0 To linelist.Count - 2
            Dim line1 As PolyLineBlock = linelist(i)
            Dim p1 As PointDouble = line1.ps(0)
            Dim p2 As PointDouble = line1.ps(1)

            For j = i + 1 To linelist.Count - 1
                Dim line2 As PolyLineBlock = linelist(j)
                Dim p3 As PointDouble = line2.ps(0)
                Dim p4 As PointDouble = line2.ps(1)
                If Not OrderClass.Compare(p1, p2, p3, p4) Then
                    tmp = linelist(i)
                    linelist(i) = linelist(j)
                    linelist(j) = tmp
                End If
            Next
        Next
    End Sub
    Private Function AddCabletrayList(lineObj1 As PolyLineBlock, LineObj2 As PolyLineBlock, LineList As List(Of PolyLineBlock), layerNmae As String, ByRef CableTrayClassList As List(Of CableTrayLineClass)) As Boolean
        ' Turns two side lines into one tray record; returns False only when either line is
        ' Nothing, and True after adding the record to CableTrayClassList.
        If lineObj1 Is Nothing OrElse LineObj2 Is Nothing Then
            Return False
        End If
        Dim CableTrayClass As CableTrayLineClass = Nothing
        Dim pt1 As New PointDouble, pt2 As New PointDouble, pt3 As New PointDouble, pt4 As New PointDouble
        lineObj1.GetBegEndPoint(pt1, pt2)
        LineObj2.GetBegEndPoint(pt3, pt4)
        ComponentMath.OrderLine(pt1, pt2)
        ComponentMath.OrderLine(pt3, pt4)
        ' The tray width is the distance between the two lines, rounded by CInt.
        Dim width As Integer = CInt(ComponentMath.GetTwoObjDist(lineObj1, LineObj2))
        Dim insp1 As New PointDouble, insp2 As New PointDouble
        ' The centre line joins the midpoint of the two first vertices to the midpoint of the two
        ' second vertices, so it lies midway only when both lines run the same way. Example:
        ' (0,0)-(1000,0) with (0,200)-(1000,200) gives centre (0,100)-(1000,100) and width 200.
        insp1.X = (LineObj2.ps(0).X + lineObj1.ps(0).X) / 2
        insp1.Y = (LineObj2.ps(0).Y + lineObj1.ps(0).Y) / 2
        insp2.X = (LineObj2.ps(1).X + lineObj1.ps(1).X) / 2
        insp2.Y = (LineObj2.ps(1).Y + lineObj1.ps(1).Y) / 2
        Dim MiddleObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(insp1, insp2)
        ' isExtend records whether a reference line or an arc touches either side near its ends;
        ' JudgeConnectByInters only stretches and joins trays with this flag.
        Dim isLengthen = LineIsLengthen(lineObj1, LineObj2, width, LineList)
        CableTrayClass = New CableTrayLineClass With {
                                                  .Width = width,
                                                  .isExtend = isLengthen,
                                                  .LayerName = layerNmae,
                                                  .CableTrayLine = MiddleObj,
                                                  .LeftLine = lineObj1,
                                                  .RightLine = LineObj2,
                                                  .LayerColor = ColorDic(layerNmae)
                                              }
        CableTrayClassList.Add(CableTrayClass)
        Return True
    End Function
    Private Function JudgeManyLineGroup(lineObj1 As PolyLineBlock, LineObj2 As PolyLineBlock, LineList As List(Of PolyLineBlock)) As Boolean
        For i = 0 To LineList.Count - 1
            Dim LineObj As PolyLineBlock = LineList(i)
            If Not LayerObjectClass.IsIntersection(LineObj, lineObj1) OrElse Not LayerObjectClass.IsIntersection(LineObj, LineObj2) Then
                Continue For
            End If
            Dim dist = ComponentMath.GetTwoObjDist(lineObj1, LineObj2)
            If Math.Abs(LineObj.CalcLen - dist) > 5 Then
                Continue For
            End If
            Return True

        Next
        Return False
    End Function
    Private Sub DeleteLineByInter(ByRef CadDic As Dictionary(Of Integer, List(Of CableTrayLineClass)))
        ' Cleans Double-mode trays group by group, editing each list in place.
        Dim newCadDic As New Dictionary(Of Integer, List(Of CableTrayLineClass))
        For Each key In CadDic.Keys
            Dim CadList As List(Of CableTrayLineClass) = CadDic(key)
            For i = CadList.Count - 1 To 0 Step -1
                Dim v = CadList(i)
                ' A tray wider than its centre line is long, for example 300 wide over a length of
                ' 250, is dropped.
                If v.Width > v.CableTrayLine.CalcLen Then
                    CadList.RemoveAt(i)
                End If
            Next
            ' Then, among trays that intersect at right angles, one whose centre length equals the
            ' other's width within 1 is treated as spanning that tray and removed; after a removal
            ' the inner scan restarts for the same i1.
            Dim i1 = 0
            Dim i2 = 0
            Dim bDeletedLine As Boolean = False
            While i1 <= CadList.Count - 1
                bDeletedLine = False
                Dim CadLine1 As GraphicsBlock = CadList(i1).CableTrayLine
                Dim sp1 As New PointDouble, ep1 As New PointDouble
                CadLine1.GetBegEndPoint(sp1, ep1)
                i2 = i1 + 1
                While i2 <= CadList.Count - 1
                    Dim CadLine2 As GraphicsBlock = CadList(i2).CableTrayLine
                    Dim sp2 As New PointDouble, ep2 As New PointDouble
                    CadLine2.GetBegEndPoint(sp2, ep2)
                    If LayerObjectClass.IsIntersection(CadLine1, CadLine2) AndAlso LayerObjectClass.IsVirticalObj(CadLine1, CadLine2) Then
                        If Math.Abs(CadList(i1).Width - CadLine2.CalcLen) < 1 Then
                            CadList.RemoveAt(i2)
                            bDeletedLine = True
                        ElseIf Math.Abs(CadList(i2).Width - CadLine1.CalcLen) < 1 Then
                            CadList.RemoveAt(i1)
                            bDeletedLine = True
                        End If
                    End If
                    If bDeletedLine Then Exit While
                    i2 += 1
                End While
                If bDeletedLine Then Continue While
                i1 += 1
            End While
            newCadDic.Add(key, CadList)
        Next
        CadDic = newCadDic
    End Sub
    Private Function LineIsLengthen(lineObj1 As PolyLineBlock, LineObj2 As PolyLineBlock, width As Double, LineList As List(Of PolyLineBlock)) As Boolean
        ' Decides the isExtend flag: True when a reference line not running at the sides' angle,
        ' or an arc, touches either side lengthened by 160. In Single mode LineObj2 is Nothing and
        ' width is 0, so only lineObj1 is tested.
        Dim Angle1 = ComponentMath.GetLineAngle(lineObj1.ps(0), lineObj1.ps(1))
        Dim Angle2 As Double = 0
        If LineObj2 IsNot Nothing Then
            Angle2 = ComponentMath.GetLineAngle(LineObj2.ps(0), LineObj2.ps(1))
        End If
        For i = 0 To LineList.Count - 1
            Dim LineObj As PolyLineBlock = LineList(i)
            Dim ps1 As New PointDouble, ps2 As New PointDouble
            LineObj.GetBegEndPoint(ps1, ps2)
            ' In Double mode, reference lines as long as the tray is wide, within 1, are ignored.
            If DrawWay.Equals("Double") Then
                If Math.Abs(width - LineObj.CalcLen) < 1 Then
                    Continue For
                End If
            End If
            ' The reference line is lengthened by 300 for the intersection test, while its angle
            ' still comes from the original endpoints ps1 and ps2.
            LineObj = LayerObjectClass.GetExtendLineArc(LineObj, 300)
            Dim ObjAngle = ComponentMath.GetLineAngle(ps1, ps2)
            ' Lines at the same angle as the sides are skipped: as both sides in Double mode, or
            ' as lineObj1 alone in Single mode.
            If (LineObj2 IsNot Nothing AndAlso (ComponentMath.IsSameAngle(ObjAngle, Angle1) AndAlso ComponentMath.IsSameAngle(ObjAngle, Angle2))) OrElse
           (LineObj2 Is Nothing AndAlso ComponentMath.IsSameAngle(ObjAngle, Angle1)) Then
                Continue For
            End If
            Dim Line1 As PolyLineBlock = LayerObjectClass.GetExtendLineArc(lineObj1, 160)
            Dim Line2 As PolyLineBlock = Nothing
            If LineObj2 IsNot Nothing Then
                Line2 = LayerObjectClass.GetExtendLineArc(LineObj2, 160)
            End If
            If LayerObjectClass.IsIntersection(Line1, LineObj) OrElse
           LayerObjectClass.IsIntersection(Line2, LineObj) Then
                Return True
            End If
        Next
        ' Arcs count too, each lengthened by 60 before testing against the sides lengthened by
        ' 160.
        For i = 0 To ArcList.Count - 1
            Dim ArcObj As ArcBlock = ArcList(i)
            ArcObj = LayerObjectClass.GetExtendLineArc(ArcObj, 60)
            Dim Line1 As PolyLineBlock = LayerObjectClass.GetExtendLineArc(lineObj1, 160)
            Dim Line2 As PolyLineBlock = Nothing
            If LineObj2 IsNot Nothing Then
                Line2 = LayerObjectClass.GetExtendLineArc(LineObj2, 160)
            End If
            If LayerObjectClass.IsIntersection(Line1, ArcObj) OrElse
            LayerObjectClass.IsIntersection(Line2, ArcObj) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' 工具依据交点生成桥架
    ''' </summary>
    ''' <param name="CadDic"></param>
    Private Sub JudgeConnectByInters(ByRef CadDic As Dictionary(Of Integer, List(Of CableTrayLineClass)))
        ' Stretches and joins trays flagged isExtend, group by group; trays without the flag are
        ' never changed. The first pass extends pairs to their intersection point, the second
        ' merges collinear pairs at most MaxLen apart into one tray.
        Dim newCadDic As New Dictionary(Of Integer, List(Of CableTrayLineClass))
        For Each key In CadDic.Keys
            Dim CadList As List(Of CableTrayLineClass) = CadDic(key)
            For i = 0 To CadList.Count - 1
                If Not CadList(i).isExtend Then
                    Continue For
                End If
                Dim lineObj1 As PolyLineBlock = CadList(i).CableTrayLine
                Dim p1 As New PointDouble, p2 As New PointDouble
                lineObj1.GetBegEndPoint(p1, p2)
                Dim ang1 = ComponentMath.GetLineAngle(p1, p2)
                For j = i + 1 To CadList.Count - 1
                    If Not CadList(j).isExtend Then
                        Continue For
                    End If
                    Dim lineobj2 As PolyLineBlock = DirectCast(CadList(j).CableTrayLine, PolyLineBlock)
                    Dim p3 As New PointDouble, p4 As New PointDouble
                    lineobj2.GetBegEndPoint(p3, p4)
                    Dim ang2 = ComponentMath.GetLineAngle(p3, p4)

                    If LayerObjectClass.IsIntersection(lineObj1, lineobj2) Then
                        Continue For
                    End If

                    ' Accepts pairs perpendicular within 8 degrees or whose angles differ by less
                    ' than 90; the point returned by GetTowGraphyPt must lie within 1060 of both
                    ' segments.
                    If ComponentLib.CADComponentMath.IsVerticalAngle(ang1, ang2, 8) OrElse Math.Abs(ang1 - ang2) < 90 Then
                        Dim ip = LayerObjectClass.GetTowGraphyPt(lineObj1, lineobj2)
                        Dim len1 = ComponentMath.GetMinPtToLine(ip, p1, p2)
                        Dim len2 = ComponentMath.GetMinPtToLine(ip, p3, p4)
                        If len1 > 1060 OrElse len2 > 1060 Then
                            Continue For
                        End If
                        ' LengthenLine writes back lineObj1, p1 and p2 through ByRef, so later
                        ' pairs for the same i use the stretched line; Nothing means the point is
                        ' already on the segment or too far from both ends.
                        Dim l2 = LengthenLine(ip, p1, p2, lineObj1)
                        If l2 IsNot Nothing Then
                            CadList(i).CableTrayLine = l2
                        End If
                        Dim l1 = LengthenLine(ip, p3, p4, lineobj2)
                        If l1 IsNot Nothing Then
                            CadList(j).CableTrayLine = l1
                        End If
                    End If
                Next
            Next
            For i = 0 To CadList.Count - 1
                ' For evaluates its upper bound once, and each merge below shrinks the list by
                ' one, so this guard stops i from running past the end.
                If i > CadList.Count - 1 Then
                    Exit For
                End If
                If Not CadList(i).isExtend Then
                    Continue For
                End If
                Dim line As PolyLineBlock = DirectCast(CadList(i).CableTrayLine, PolyLineBlock)
                Dim sp As New PointDouble, ep As New PointDouble
                line.GetBegEndPoint(sp, ep)
                For j = i + 1 To CadList.Count - 1
                    If Not CadList(j).isExtend Then
                        Continue For
                    End If
                    Dim line2 As PolyLineBlock = DirectCast(CadList(j).CableTrayLine, PolyLineBlock)
                    Dim sp2 As New PointDouble, ep2 As New PointDouble
                    line2.GetBegEndPoint(sp2, ep2)
                    If LayerObjectClass.IsIntersection(line, line2) Then
                        Continue For
                    End If
                    ' Collinear pairs that do not touch and whose gap is at most MaxLen are
                    ' replaced by one tray spanning their two farthest ends.
                    If ComponentMath.IsOnSameLine(sp, ep, sp2, ep2) Then
                        Dim len = ComponentMath.GetSectToSectMinLen(sp, ep, sp2, ep2)
                        If len > MaxLen Then
                            Continue For
                        End If
                        Dim dic As New Dictionary(Of Double, PointDouble())
                        If Not dic.ContainsKey(ComponentMath.CalcDistance(ep, sp2)) Then
                            dic.Add(ComponentMath.CalcDistance(ep, sp2), {ep, sp2})
                        End If
                        If Not dic.ContainsKey(ComponentMath.CalcDistance(ep, ep2)) Then
                            dic.Add(ComponentMath.CalcDistance(ep, ep2), {ep, ep2})
                        End If
                        If Not dic.ContainsKey(ComponentMath.CalcDistance(sp, sp2)) Then
                            dic.Add(ComponentMath.CalcDistance(sp, sp2), {sp, sp2})
                        End If
                        If Not dic.ContainsKey(ComponentMath.CalcDistance(sp, ep2)) Then
                            dic.Add(ComponentMath.CalcDistance(sp, ep2), {sp, ep2})
                        End If
                        ' Minlen holds the largest endpoint distance; if it is shorter than either
                        ' segment, one lies inside the other and they are not merged. Example:
                        ' (0,0)-(1000,0) and (1200,0)-(2000,0) with MaxLen 500 give 2000, so the
                        ' merged tray runs (0,0)-(2000,0).
                        Dim Minlen = dic.Keys.Max
                        If Minlen < line.CalcLen OrElse Minlen < line2.CalcLen Then
                            Continue For
                        End If
                        Dim points = dic(Minlen)
                        Dim sp3 = New PointDouble((points(0).X + points(1).X) / 2, (points(0).Y + points(1).Y) / 2)
                        Dim pipe As New CableTrayLineClass
                        ' Both inputs passed the isExtend filter, so the merged tray is always
                        ' flagged isExtend; width, layer and colour come from tray i, and height
                        ' is not carried over.
                        If CadList(j).isExtend Then
                            pipe.isExtend = True
                        Else
                            If CadList(i).isExtend Then
                                pipe.isExtend = True
                            End If
                        End If
                        pipe.CableTrayLine = LayerObjectClass.ConstructGraphy(points(0), points(1))
                        pipe.Width = CadList(i).Width
                        pipe.LayerName = CadList(i).LayerName
                        pipe.LayerColor = CadList(i).LayerColor
                        CadList.Add(pipe)
                        ' j is removed before i because j > i, so index i still points at the
                        ' right tray.
                        CadList.RemoveAt(j)
                        CadList.RemoveAt(i)
                        ' GoTo L5 reaches Continue For, which advances i, so the tray that shifted
                        ' into position i is not compared again in this pass.
                        GoTo L5
                    End If
                Next
L5:         Continue For
            Next
            newCadDic.Add(key, CadList)
        Next
        CadDic = newCadDic
    End Sub
    ''' <summary>
    ''' 工具层所求点延长线是否与桥架实体相交，相交就延长至交点
    ''' </summary>
    Private Function LengthenLine(pt As PointDouble, ByRef pt1 As PointDouble, ByRef pt2 As PointDouble, ByRef lineObj As PolyLineBlock) As PolyLineBlock
        ' Stretches a segment to reach pt: returns Nothing when pt is already on it or more than
        ' 1060 from both ends, otherwise rebuilds it from the end farther from pt to pt and writes
        ' the new line and endpoints back through the ByRef parameters. Example: (0,0)-(1000,0)
        ' with pt (1500,0) gives len1 1500, len2 500 and the new line (0,0)-(1500,0).
        If ComponentMath.IsOnSect(pt, pt1, pt2) Then
            Return Nothing
        End If
        Dim len1 As Double = ComponentMath.CalcDistance(pt, pt1)
        Dim len2 As Double = ComponentMath.CalcDistance(pt, pt2)
        If len1 > 1060 AndAlso len2 > 1060 Then
            Return Nothing
        End If
        If len1 > len2 Then
            Dim newLineO = LayerObjectClass.ConstructGraphy(pt1, pt)
            lineObj = newLineO
            lineObj.GetBegEndPoint(pt1, pt2)
            Return lineObj
        Else
            Dim newLine = LayerObjectClass.ConstructGraphy(pt2, pt)
            lineObj = newLine
            lineObj.GetBegEndPoint(pt1, pt2)
            Return lineObj
        End If
    End Function
    ''' <summary>
    ''' 判断是为一排桥架延伸出 根据距离判断是否需要进行断开
    ''' </summary>
    Private Sub GetExtendLine(ByRef CadDic As Dictionary(Of Integer, List(Of CableTrayLineClass)))
        ' Closes small gaps between collinear trays without merging them: two trays within MaxLen
        ' of each other that neither intersect nor overlap are each rebuilt to end at the midpoint
        ' between their nearest ends.
        Dim newCadDic As New Dictionary(Of Integer, List(Of CableTrayLineClass))
        For Each key In CadDic.Keys
            Dim CadList As List(Of CableTrayLineClass) = CadDic(key)
            Dim i1 = 0
            Dim i2 = 0
            Dim bDeletedLine As Boolean = False
            While i1 <= CadList.Count - 1
                bDeletedLine = False
                Dim CadLine1 As GraphicsBlock = CadList(i1).CableTrayLine
                Dim sp1 As New PointDouble, ep1 As New PointDouble
                CadLine1.GetBegEndPoint(sp1, ep1)
                i2 = i1 + 1
                While i2 <= CadList.Count - 1
                    Dim CadLine2 As GraphicsBlock = CadList(i2).CableTrayLine
                    Dim sp2 As New PointDouble, ep2 As New PointDouble
                    CadLine2.GetBegEndPoint(sp2, ep2)
                    ' Collinearity here uses CADComponentMath.IsOnTheSameLine with tolerances 1
                    ' and 3.
                    If MaxLen >= ComponentMath.GetSectToSectMinLen(sp1, ep1, sp2, ep2) AndAlso ComponentLib.CADComponentMath.IsOnTheSameLine(sp1, ep1, sp2, ep2, 1, 3) Then
                        If Not LayerObjectClass.IsIntersection(CadLine1, CadLine2) AndAlso Not OverlayClass.IsOverLineGraphy(CadLine1, CadLine2) Then
                            Dim di As New Dictionary(Of Double, PointDouble())
                            If Not di.ContainsKey(ComponentMath.CalcDistance(ep1, sp2)) Then
                                di.Add(ComponentMath.CalcDistance(ep1, sp2), {ep1, sp2})
                            End If
                            If Not di.ContainsKey(ComponentMath.CalcDistance(ep1, ep2)) Then
                                di.Add(ComponentMath.CalcDistance(ep1, ep2), {ep1, ep2})
                            End If
                            If Not di.ContainsKey(ComponentMath.CalcDistance(sp1, sp2)) Then
                                di.Add(ComponentMath.CalcDistance(sp1, sp2), {sp1, sp2})
                            End If
                            If Not di.ContainsKey(ComponentMath.CalcDistance(sp1, ep2)) Then
                                di.Add(ComponentMath.CalcDistance(sp1, ep2), {sp1, ep2})
                            End If
                            Dim Minlen = di.Keys.Min
                            Dim points = di(Minlen)
                            ' Example: (0,0)-(1000,0) and (1200,0)-(2000,0) with MaxLen 500: the
                            ' nearest ends (1000,0) and (1200,0) give midP (1100,0), so the first
                            ' becomes (0,0)-(1100,0) and the second (2000,0)-(1100,0).
                            Dim midP As New PointDouble((points(0).X + points(1).X) / 2, (points(0).Y + points(1).Y) / 2)
                            ' Each segment keeps its end farther from midP; when both ends are
                            ' equally far from it, the segment is left unchanged.
                            If ComponentMath.CalcDistance(sp1, midP) < ComponentMath.CalcDistance(ep1, midP) Then
                                CadList(i1).CableTrayLine = LayerObjectClass.ConstructGraphy(ep1, midP)
                            ElseIf ComponentMath.CalcDistance(sp1, midP) > ComponentMath.CalcDistance(ep1, midP) Then
                                CadList(i1).CableTrayLine = LayerObjectClass.ConstructGraphy(sp1, midP)
                            End If
                            If ComponentMath.CalcDistance(sp2, midP) < ComponentMath.CalcDistance(ep2, midP) Then
                                CadList(i2).CableTrayLine = LayerObjectClass.ConstructGraphy(ep2, midP)
                            ElseIf ComponentMath.CalcDistance(sp2, midP) > ComponentMath.CalcDistance(ep2, midP) Then
                                CadList(i2).CableTrayLine = LayerObjectClass.ConstructGraphy(sp2, midP)
                            End If
                        End If
                    End If
                    If bDeletedLine Then Exit While
                    i2 += 1
                End While
                If bDeletedLine Then Continue While
                i1 += 1
            End While
            newCadDic.Add(key, CadList)
        Next
        CadDic = newCadDic
    End Sub

    Private Sub GetSingleLineCableTray(CableTrayGrapCol As Collection, layerNmae As String, ByRef CableTrayClassList As List(Of CableTrayLineClass), lineList As List(Of PolyLineBlock))
        ' Single mode: each line of the group becomes a tray whose centre line is the line itself,
        ' with no width or height yet; these come later from annotations, propagation or the
        ' defaults in GetData.
        Dim CableTrayClass As CableTrayLineClass = Nothing
        For i = 1 To CableTrayGrapCol.Count
            ' Passing Nothing and width 0 makes LineIsLengthen test this line alone.
            Dim isLengthen As Boolean = LineIsLengthen(DirectCast(CableTrayGrapCol(i), CableTrayLineShape).lineObj, Nothing, 0, lineList)
            CableTrayClass = New CableTrayLineClass()
            CableTrayClass.LayerName = layerNmae
            CableTrayClass.isExtend = isLengthen
            CableTrayClass.CableTrayLine = DirectCast(CableTrayGrapCol(i), CableTrayLineShape).lineObj
            CableTrayClass.LayerColor = ColorDic(layerNmae)
            CableTrayClassList.Add(CableTrayClass)
        Next
    End Sub
    ''' <summary>
    ''' 将连在一起同方向的线段连在一起，提取文字标注信息
    ''' </summary>
    Private Sub ConnectLine(ByRef CadDic As Dictionary(Of Integer, List(Of CableTrayLineClass)))
        ' Merges collinear trays in each group whose gap is at most MaxLen into one tray spanning
        ' their farthest ends, if they have equal width (any width in Single mode) and neither
        ' lies inside the other. The merged tray is appended, both inputs are removed and the scan
        ' restarts at the same i1, so chains of pieces merge one pair at a time.
        Dim newCadDic As New Dictionary(Of Integer, List(Of CableTrayLineClass))
        For Each key In CadDic.Keys
            Dim CadList As List(Of CableTrayLineClass) = CadDic(key)
            Dim i1 = 0
            Dim i2 = 0
            Dim bAdd As Boolean = False
            Dim newLineClass As PipeLineClass = Nothing
            While i1 <= CadList.Count - 1
                Dim lineObj1 As PolyLineBlock = CadList(i1).CableTrayLine
                Dim sp1 As New PointDouble, ep1 As New PointDouble
                lineObj1.GetBegEndPoint(sp1, ep1)
                bAdd = False
                i2 = i1 + 1
                While i2 <= CadList.Count - 1
                    Dim lineObj2 As PolyLineBlock = CadList(i2).CableTrayLine
                    Dim sp2 As New PointDouble, ep2 As New PointDouble
                    lineObj2.GetBegEndPoint(sp2, ep2)
                    If ComponentMath.IsOnSameLine(sp1, ep1, sp2, ep2) Then
                        Dim Len = ComponentMath.GetSectToSectMinLen(sp1, ep1, sp2, ep2)
                        If Len > MaxLen Then
                            i2 += 1
                            Continue While
                        End If
                        If CadList(i1).Width = CadList(i2).Width OrElse DrawWay.Equals("Single") Then
                            Dim di As New Dictionary(Of Double, PointDouble())
                            If Not di.ContainsKey(ComponentMath.CalcDistance(ep1, sp2)) Then
                                di.Add(ComponentMath.CalcDistance(ep1, sp2), {ep1, sp2})
                            End If
                            If Not di.ContainsKey(ComponentMath.CalcDistance(ep1, ep2)) Then
                                di.Add(ComponentMath.CalcDistance(ep1, ep2), {ep1, ep2})
                            End If
                            If Not di.ContainsKey(ComponentMath.CalcDistance(sp1, sp2)) Then
                                di.Add(ComponentMath.CalcDistance(sp1, sp2), {sp1, sp2})
                            End If
                            If Not di.ContainsKey(ComponentMath.CalcDistance(sp1, ep2)) Then
                                di.Add(ComponentMath.CalcDistance(sp1, ep2), {sp1, ep2})
                            End If
                            Dim maxDist = di.Keys.Max
                            ' If the farthest endpoint distance is shorter than either segment,
                            ' one contains the other; for (0,0)-(1000,0) and (200,0)-(800,0) the
                            ' largest distance is 800, so they stay apart.
                            If maxDist < lineObj1.CalcLen OrElse maxDist < lineObj2.CalcLen Then
                                i2 += 1
                                Continue While
                            End If
                            Dim points = di(maxDist)
                            Dim pipe As New CableTrayLineClass
                            ' The merged tray is isExtend when either input is; width, layer and
                            ' colour come from i1, while Height and Id keep their defaults.
                            If CadList(i2).isExtend Then
                                pipe.isExtend = True
                            Else
                                If CadList(i1).isExtend Then
                                    pipe.isExtend = True
                                End If
                            End If
                            pipe.CableTrayLine = LayerObjectClass.ConstructGraphy(points(0), points(1))
                            pipe.Width = CadList(i1).Width
                            pipe.LayerName = CadList(i1).LayerName
                            pipe.LayerColor = CadList(i1).LayerColor
                            CadList.Add(pipe)
                            ' i2 is removed first because it is the higher index.
                            CadList.RemoveAt(i2)
                            CadList.RemoveAt(i1)
                            bAdd = True
                        End If
                    End If
                    If bAdd Then Exit While
                    i2 += 1
                End While
                If bAdd Then Continue While
                i1 += 1
            End While
            newCadDic.Add(key, CadList)
        Next
        CadDic = newCadDic
    End Sub
    ''' <summary>
    ''' 获取桥架标注信息
    ''' </summary>
    Private Sub GetCableTrayBZ(ByRef CadDic As Dictionary(Of Integer, List(Of CableTrayLineClass)))
        ' Reads each tray's width and height from annotation text: first from the nearest text
        ' running alongside the tray, then from texts reached through leader lines, which run
        ' afterwards and can overwrite that first result.
        Dim bzTextDic As New Dictionary(Of GraphicsBlock, List(Of String))
        ' Links leader-line groups to their WxH texts before any tray is examined.
        GetLineGroupText(bzTextDic)
        Dim newCadDic As New Dictionary(Of Integer, List(Of CableTrayLineClass))
        For Each key In CadDic.Keys
            Dim CadList As List(Of CableTrayLineClass) = CadDic(key)
            For i = 0 To CadList.Count - 1
                Dim lineObj As GraphicsBlock = CadList(i).CableTrayLine
                Dim p1 As New PointDouble, p2 As New PointDouble
                lineObj.GetBegEndPoint(p1, p2)
                Dim text As TextObjectBlock = Nothing
                Dim ang = ComponentMath.GetLineAngle(p1, p2)
                Dim minlen As Double = Double.MaxValue
                For j = 1 To bzTextCol.Count
                    Dim t As TextObjectBlock = bzTextCol(j)
                    Dim ptL As New PointDouble(t.X, t.Y)
                    ' Approximates the text's centre: from the insertion point, move half of
                    ' MBR.YMax at right angles to the text, then half of MBR.XMax along it; ptR
                    ' lies a further half of MBR.XMax along the text.
                    Dim Ang1 = t.Angle + 90
                    ' Keeps the rotated angle below 360; for example 300 + 90 = 390 becomes 30.
                    If Ang1 >= 360 Then
                        Ang1 -= 360
                    End If
                    Dim p_1 = ComponentMath.GetExtendPt(ptL, Ang1, t.MBR.YMax / 2)
                    Ang1 = t.Angle
                    If Ang1 >= 360 Then
                        Ang1 -= 360
                    End If
                    Dim p_2 = ComponentMath.GetExtendPt(p_1, Ang1, t.MBR.XMax / 2)
                    Dim ptm As New PointDouble(p_2.X, p_2.Y)
                    Dim ptR = ComponentMath.GetExtendPt(ptm, t.Angle, t.MBR.XMax / 2)
                    Dim CabletrayClass As New CableTrayLineClass
                    Dim inp1 = ComponentMath.NormalLineInterSect(ptm, p1, p2)
                    Dim inp2 = ComponentMath.NormalLineInterSect(ptL, p1, p2)
                    ' A text qualifies when IsBreakLine accepts the projection of its centre or
                    ' insertion point onto the tray, it runs at the tray's angle, and its centre
                    ' or ptR is within 800 of the centre's projection; the closest such text wins.
                    If ComponentMath.IsBreakLine(p1, p2, inp1) OrElse ComponentMath.IsBreakLine(p1, p2, inp2) Then
                        If ComponentMath.IsSameAngle(ang, t.Angle) Then
                            Dim dist1 As Double = ComponentMath.CalcDistance(inp1, ptm)
                            Dim dist2 As Double = ComponentMath.CalcDistance(inp1, ptR)
                            If dist1 <= 800 OrElse dist2 <= 800 Then
                                ' When dist1 and dist2 are equal neither branch records the text.
                                If dist1 < dist2 Then
                                    If dist1 < minlen Then
                                        minlen = dist1
                                        text = t
                                    End If
                                ElseIf dist2 < dist1 Then
                                    If dist2 < minlen Then
                                        minlen = dist2
                                        text = t
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                ' minlen must be below 800, so a text found at exactly 800 is not used.
                If text IsNot Nothing AndAlso minlen < 800 Then
                    Dim bzText As String = text.TextStr
                    SetWideAndHeight(bzText, CadList(i))
                End If
            Next
            ' Leader-line annotations override the nearest-text result; entries the double pass
            ' resolves through branch intersections are removed, so the single pass only sees the
            ' rest.
            GetLineBzByDoubleInter(bzTextDic, CadList)
            GetLineBzBySingleInter(bzTextDic, CadList)
            newCadDic.Add(key, CadList)
        Next
        CadDic = newCadDic
    End Sub
    ''' <summary>
    ''' Applies leader-line annotations to trays, with one branch for single leader lines and one
    ''' for branched leaders.
    ''' </summary>
    Private Sub GetLineBzByDoubleInter(bzTextDic As Dictionary(Of GraphicsBlock, List(Of String)), ByRef CableTrayClassList As List(Of CableTrayLineClass))
        Dim regx As New System.Text.RegularExpressions.Regex("(90|270|0|180)")
        ' Entries are visited from the last key down, and Keys.ToList is rebuilt each time, so
        ' removing the current key does not shift the keys still to come.
        For i = bzTextDic.Count - 1 To 0 Step -1
            Dim LineObj As GraphicsBlock = bzTextDic.Keys.ToList(i)
            Dim CableTrayLists As New List(Of CableTrayLineClass)
            Dim ip As New Dictionary(Of PointDouble, Integer)
            ' Single leader line: the first tray from the end of the list that it touches gets the
            ' first text, in Double mode when either leader end lies inside the tray's outline, in
            ' Single mode when the leader crosses the centre line; such entries stay in bzTextDic.
            If TypeOf LineObj Is PolyLineBlock Then
                For j = CableTrayClassList.Count - 1 To 0 Step -1
                    Dim cable = CableTrayClassList(j)
                    Dim cb As GraphicsBlock = cable.CableTrayLine
                    Dim CablepS As New PointDouble, CablepE As New PointDouble
                    cb.GetBegEndPoint(CablepS, CablepE)
                    Dim lineobj1 As PolyLineBlock = LineObj
                    Dim newps As New PointDouble, newpe As New PointDouble
                    lineobj1.GetBegEndPoint(newps, newpe)
                    lineobj1 = LayerObjectClass.ConstructGraphy(newps, newpe)
                    Dim TextEslist = bzTextDic(LineObj)
                    Dim textEs = TextEslist(0)
                    If DrawWay.Equals("Double") Then
                        Dim GirderArea As GraphicsBlock = Nothing
                        ConstructArea(cb, CInt(cable.Width / 2), GirderArea)
                        If Not OverlayClass.IsPointInGraphy(GirderArea, newps) AndAlso Not OverlayClass.IsPointInGraphy(GirderArea, newpe) Then
                            Continue For
                        End If
                    Else
                        If Not LayerObjectClass.IsIntersection(lineobj1, cb) Then
                            Continue For
                        End If
                    End If
                    Call SetWideAndHeight(textEs, cable)
                    Exit For
                Next
            ElseIf TypeOf LineObj Is UnionBlock Then
                Dim unObj As UnionBlock = LineObj
                For j = CableTrayClassList.Count - 1 To 0 Step -1
                    Dim cable = CableTrayClassList(j)
                    Dim cb As GraphicsBlock = cable.CableTrayLine
                    Dim CablepS As New PointDouble, CablepE As New PointDouble
                    cb.GetBegEndPoint(CablepS, CablepE)
                    Dim isInter As Boolean = False
                    Dim interNum As Integer = 0
                    Dim Points() As PointDouble = Nothing
                    For iNum = 1 To unObj.data.Count
                        Dim LineObj1 As GraphicsBlock = unObj.data(iNum)
                        Dim newps As New PointDouble, newpe As New PointDouble
                        LineObj1.GetBegEndPoint(newps, newpe)
                        Dim ang = ComponentMath.GetLineAngle(newps, newpe)
                        Dim lineObjNew = LayerObjectClass.ConstructGraphy(newps, newpe)
                        If DrawWay.Equals("Double") Then
                            Dim GirderArea As GraphicsBlock = Nothing
                            ConstructArea(cb, CInt(cable.Width / 2), GirderArea)
                            If Not OverlayClass.IsPointInGraphy(GirderArea, newps) AndAlso Not OverlayClass.IsPointInGraphy(GirderArea, newpe) Then
                                Continue For
                            End If
                        Else
                            If Not LayerObjectClass.IsIntersection(LineObj1, cb) Then
                                Continue For
                            End If
                        End If
                        Dim ptInt As PointDouble = LayerObjectClass.GetTowGraphyPt(lineObjNew, cb)
                        If IsNothing(Points) Then
                            ReDim Preserve Points(0)
                            Points(Points.Length - 1) = ptInt
                            interNum += 1
                        Else
                            ReDim Preserve Points(Points.Length)
                            For Each pt In Points
                                If Not ComponentMath.IsSamePoint(pt, ptInt) Then
                                    Continue For
                                End If
                                Points(Points.Length - 1) = ptInt
                                If Not ip.ContainsKey(ptInt) Then
                                    ip.Add(ptInt, j)
                                Else
                                    Exit For
                                End If

                                interNum += 1
                            Next
                            If interNum = 2 Then Exit For
                        End If
                    Next
                Next
            End If

            ' Matched trays are reordered together with their points by MinPointToX and
            ' MinPointToY; a single text then applies to all of them, while several texts are
            ' handed out in that order until texts or trays run out.
            If ip.Count > 0 Then
                Dim pts() As PointDouble = Nothing
                Dim Inds() As Integer = Nothing
                pts = ip.Keys.ToArray
                Inds = ip.Values.ToArray
                ComponentMath.MinPointToX(pts, Inds)
                ComponentMath.MinPointToY(pts, Inds)
                For Each Ind In Inds
                    CableTrayLists.Add(CableTrayClassList(Ind))
                Next
                Dim TextES = bzTextDic(LineObj)
                If TextES.Count = 1 Then
                    Dim textE = TextES(0)
                    For j = 0 To CableTrayLists.Count - 1
                        Call SetWideAndHeight(textE, CableTrayLists(j))
                    Next
                Else
                    For j = 0 To TextES.Count - 1
                        If j > CableTrayLists.Count - 1 Then
                            Exit For
                        End If
                        Dim TextE = TextES(j)
                        Call SetWideAndHeight(TextE, CableTrayLists(j))
                    Next
                End If
                ' Removing the entry keeps GetLineBzBySingleInter from applying it again.
                bzTextDic.Remove(LineObj)
            End If
        Next
    End Sub
    ''' <summary>
    '''根据生成的线图元及宽度创建密封区
    ''' </summary>
    Private Sub ConstructArea(polyObj As PolyLineBlock, Width As Integer, ByRef GirderArea As GraphicsBlock)
        ' Builds a closed outline around a centre line for point-in-area tests: both endpoints are
        ' offset by +Width and -Width through MoveByCross and joined as a five-point polyline
        ' whose last point repeats the first. Callers pass half the tray width, so a tray 300 wide
        ' gives 150 on each side.
        Dim ptS As New PointDouble, ptE As New PointDouble
        polyObj.GetBegEndPoint(ptS, ptE)
        Dim ptS1 = {ptS, ptE}
        Dim ptS2 = {ptS, ptE}
        ComponentMath.MoveByCross(ptS1(0), ptS1(1), Width)
        ComponentMath.MoveByCross(ptS2(0), ptS2(1), -Width)
        Dim ptS3(4) As PointDouble
        ptS3(0) = ptS1(0)
        ptS3(1) = ptS1(1)
        ptS3(2) = ptS2(1)
        ptS3(3) = ptS2(0)
        ptS3(4) = ptS3(0)
        GirderArea = LayerObjectClass.ConstructGraphy(ptS3)
    End Sub
    ''' <summary>
    ''' 将传入的标注集合按在相交的线的垂直方向进行赋值
    ''' </summary>
    ''' <param name="bzTextDic">垂直线段与标注集合</param>
    Private Sub GetLineBzBySingleInter(bzTextDic As Dictionary(Of GraphicsBlock, List(Of String)), ByRef CableTrayClassList As List(Of CableTrayLineClass))
        ' Second leader pass over the entries left in bzTextDic; trays are tried from the start of
        ' the list, and a single leader is lengthened before the test so it can reach a tray it
        ' stops just short of.
        Dim Angles() As String = {"90", "180", "270", "0"}
        For i = bzTextDic.Count - 1 To 0 Step -1
            Dim LineObj As GraphicsBlock = bzTextDic.Keys.ToList(i)
            Dim cableTrayList As New List(Of CableTrayLineClass)
            Dim intersPts As New Dictionary(Of PointDouble, Integer)
            For j = 0 To CableTrayClassList.Count - 1
                Dim CabletrayInfo As CableTrayLineClass = CableTrayClassList(j)
                Dim dist As Double = 0
                ' The reach is half the tray width, or 50 while the tray has no width yet.
                If CabletrayInfo.Width <> 0 Then
                    dist = CabletrayInfo.Width / 2
                Else
                    dist = 50
                End If
                Dim cb As GraphicsBlock = CabletrayInfo.CableTrayLine
                Dim CabPs As New PointDouble, CabPe As New PointDouble
                cb.GetBegEndPoint(CabPs, CabPe)
                If TypeOf LineObj Is PolyLineBlock Then
                    Dim p1 As PolyLineBlock = LineObj
                    Dim ptS As New PointDouble, ptE As New PointDouble
                    p1.GetBegEndPoint(ptS, ptE)
                    Dim ang = ComponentMath.GetLineAngle(ptS, ptE)
                    ' The strings in Angles are converted to numbers for the comparison; a leader
                    ' not within 2 degrees of 0, 90, 180 or 270 gets 100 more, so for a tray 200
                    ' wide an axis-aligned leader moves out 100 at each end and a slanted one 200.
                    If (From x As String In Angles Where Math.Abs(ang - x) < 2).Count = 0 Then dist = dist + 100
                    ptS = ComponentMath.GetExtendPt(ptE, ptS, dist)
                    ptE = ComponentMath.GetExtendPt(ptS, ptE, dist)
                    p1 = LayerObjectClass.ConstructGraphy(ptS, ptE)
                    Dim TextEslist = bzTextDic(LineObj)
                    Dim textEs = TextEslist(0)
                    ' Same acceptance test as the double pass: either lengthened end inside the
                    ' outline in Double mode, or crossing the centre line in Single mode; the
                    ' first accepted tray takes the first text and the tray loop ends.
                    If DrawWay.Equals("Double") Then
                        Dim GirderArea As GraphicsBlock = Nothing
                        ConstructArea(cb, CInt(CabletrayInfo.Width / 2), GirderArea)
                        If Not OverlayClass.IsPointInGraphy(GirderArea, ptS) AndAlso Not OverlayClass.IsPointInGraphy(GirderArea, ptE) Then
                            Continue For
                        End If
                    Else
                        If Not LayerObjectClass.IsIntersection(p1, cb) Then
                            Continue For
                        End If
                    End If
                    Call SetWideAndHeight(textEs, CabletrayInfo)
                    Exit For

                ElseIf TypeOf LineObj Is UnionBlock Then
                    ' Branched leader: each tray records the intersection with its first accepted
                    ' branch, keyed by point, so two trays meeting the leader at the same point
                    ' count only once.
                    Dim unObj As UnionBlock = LineObj
                    Dim inters As Boolean = False
                    Dim interNum As Integer = 0
                    Dim interPoints() As PointDouble = Nothing
                    For iNum = 1 To unObj.data.Count
                        Dim p1 As GraphicsBlock = unObj.data(iNum)
                        Dim ptS As New PointDouble, ptE As New PointDouble
                        p1.GetBegEndPoint(ptS, ptE)
                        Dim Ang = ComponentMath.GetLineAngle(ptS, ptE)
                        If DrawWay.Equals("Double") Then
                            Dim GirderArea As GraphicsBlock = Nothing
                            ConstructArea(cb, CInt(CabletrayInfo.Width / 2), GirderArea)
                            If Not OverlayClass.IsPointInGraphy(GirderArea, ptS) AndAlso Not OverlayClass.IsPointInGraphy(GirderArea, ptE) Then
                                Continue For
                            End If
                        Else
                            If Not LayerObjectClass.IsIntersection(p1, cb) Then
                                Continue For
                            End If
                        End If
                        Dim ptInt As PointDouble = LayerObjectClass.GetTowGraphyPt(p1, cb)

                        If Not intersPts.ContainsKey(ptInt) Then
                            intersPts.Add(ptInt, j)
                        End If
                        Exit For
                    Next
                End If
            Next
            ' As in the double pass, trays are ordered by their points and one text goes to all of
            ' them or several texts go out in order.
            If intersPts.Count > 0 Then
                Dim pts() As PointDouble = Nothing
                Dim Inds() As Integer = Nothing
                pts = intersPts.Keys.ToArray
                Inds = intersPts.Values.ToArray
                ComponentMath.MinPointToX(pts, Inds)
                ComponentMath.MinPointToY(pts, Inds)
                For Each Ind In Inds
                    cableTrayList.Add(CableTrayClassList(Ind))
                Next
                Dim TextESlist = bzTextDic(LineObj)
                If TextESlist.Count = 1 Then
                    Dim TextE = TextESlist(0)
                    For j = 0 To cableTrayList.Count - 1
                        Call SetWideAndHeight(TextE, cableTrayList(j))
                    Next
                Else
                    For j = 0 To TextESlist.Count - 1
                        If j > cableTrayList.Count - 1 Then
                            Exit For
                        End If
                        Dim TextE = TextESlist(j)
                        Call SetWideAndHeight(TextE, cableTrayList(j))
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Splits trays at junctions within each group. After each split the scan restarts at the same
    ''' i1; new pieces are appended and meet the other tray only at their ends, so later checks
    ''' treat them as end-to-end and leave them. Crossings away from both ends are split only when
    ''' the trays are perpendicular.
    ''' </summary>
    Private Sub JudegeVirticalBySprayLine(ByRef CadDic As Dictionary(Of Integer, List(Of CableTrayLineClass)))
        Dim newCadDic As New Dictionary(Of Integer, List(Of CableTrayLineClass))
        For Each key In CadDic.Keys
            Dim CadList As List(Of CableTrayLineClass) = CadDic(key)
            Dim i1 = 0
            Dim i2 = 0
            Dim bAdd As Boolean = False
            While i1 <= CadList.Count - 1
                Dim pipeClass As CableTrayLineClass = CadList(i1)
                Dim lineObj1 As GraphicsBlock = pipeClass.CableTrayLine
                Dim sp1 As New PointDouble, ep1 As New PointDouble
                lineObj1.GetBegEndPoint(sp1, ep1)
                bAdd = False
                i2 = i1 + 1
                While i2 <= CadList.Count - 1
                    Dim linePipe2 As CableTrayLineClass = CadList(i2)
                    Dim lineObj2 As GraphicsBlock = linePipe2.CableTrayLine
                    Dim sp2 As New PointDouble, ep2 As New PointDouble
                    lineObj2.GetBegEndPoint(sp2, ep2)
                    If LayerObjectClass.IsIntersection(lineObj1, lineObj2) Then
                        Dim p = LayerObjectClass.GetTowGraphyPt(lineObj1, lineObj2)
                        ' Two trays meeting end to end, as at a corner, are left alone.
                        If (ComponentMath.IsSamePoint(p, sp1) OrElse ComponentMath.IsSamePoint(p, ep1)) AndAlso (ComponentMath.IsSamePoint(p, sp2) OrElse ComponentMath.IsSamePoint(p, ep2)) Then
                            '水平交交的排除
                            i2 += 1
                            Continue While
                        ElseIf ComponentMath.IsSamePoint(p, sp1) OrElse ComponentMath.IsSamePoint(p, ep1) Then
                            bAdd = True
                            Dim NewCableTrayClass As CableTrayLineClass = Nothing
                            ' AddSprayLineClass assigns a new object to NewCableTrayClass on each
                            ' call, so the two Adds store distinct pieces.
                            AddSprayLineClass(linePipe2, p, sp2, NewCableTrayClass)
                            CadList.Add(NewCableTrayClass)
                            AddSprayLineClass(linePipe2, p, ep2, NewCableTrayClass)
                            CadList.Add(NewCableTrayClass)
                            CadList.RemoveAt(i2)
                        ElseIf ComponentMath.IsSamePoint(p, sp2) OrElse ComponentMath.IsSamePoint(p, ep2) Then
                            bAdd = True
                            Dim NewCableTrayClass As CableTrayLineClass = Nothing
                            AddSprayLineClass(pipeClass, p, sp1, NewCableTrayClass)
                            CadList.Add(NewCableTrayClass)
                            AddSprayLineClass(pipeClass, p, ep1, NewCableTrayClass)
                            CadList.Add(NewCableTrayClass)
                            CadList.RemoveAt(i1)
                        ElseIf LayerObjectClass.IsVirticalObj(lineObj1, lineObj2) Then
                            bAdd = True
                            Dim NewCableTrayClass As CableTrayLineClass = Nothing
                            AddSprayLineClass(pipeClass, p, sp1, NewCableTrayClass)
                            CadList.Add(NewCableTrayClass)
                            AddSprayLineClass(pipeClass, p, ep1, NewCableTrayClass)
                            CadList.Add(NewCableTrayClass)
                            AddSprayLineClass(linePipe2, p, sp2, NewCableTrayClass)
                            CadList.Add(NewCableTrayClass)
                            AddSprayLineClass(linePipe2, p, ep2, NewCableTrayClass)
                            CadList.Add(NewCableTrayClass)
                            CadList.RemoveAt(i2)
                            CadList.RemoveAt(i1)
                        End If

                    End If
                    If bAdd Then Exit While
                    i2 += 1
                End While
                If bAdd Then Continue While
                i1 += 1
            End While
            newCadDic.Add(key, CadList)
        Next
        CadDic = newCadDic
    End Sub
    ''' <summary>
    ''' Creates a piece of pipeClass running from pt to insPt, copying its Id, colour, layer,
    ''' isExtend, width and height; the new object is returned through NewPipeClass.
    ''' </summary>
    Private Sub AddSprayLineClass(pipeClass As CableTrayLineClass, insPt As PointDouble, ByVal pt As PointDouble, ByRef NewPipeClass As CableTrayLineClass)
        NewPipeClass = New CableTrayLineClass
        NewPipeClass.Id = pipeClass.Id
        NewPipeClass.LayerColor = pipeClass.LayerColor
        NewPipeClass.LayerName = pipeClass.LayerName
        NewPipeClass.isExtend = pipeClass.isExtend
        NewPipeClass.Width = pipeClass.Width
        NewPipeClass.Height = pipeClass.Height
        NewPipeClass.CableTrayLine = LayerObjectClass.ConstructGraphy(pt, insPt)
    End Sub
    ''' <summary>
    ''' Parses a WxH annotation the same way as IsMathBZ and writes it to the tray; for "300x150"
    ''' the tray gets Width 300 and Height 150 and DefaultWidth gains ",300". Returns False without
    ''' touching the tray when there is no 'x' or either side has no digits.
    ''' </summary>
    Private Function SetWideAndHeight(name As String, ByRef CableTrayInfo As CableTrayLineClass) As Boolean
        name = name.Replace("*", "x")
        name = name.Replace("X", "x")
        name = name.Replace("×", "x")
        If Not name.Contains("x") Then
            Return False
        End If
        Dim ind = name.IndexOf("x")
        Dim WStr As String
        If ind - 5 > 0 Then
            WStr = name.Substring(ind - 5, 5)
        Else
            WStr = name.Substring(0, ind)
        End If
        Dim HStr As String
        If name.Length - 1 > ind + 5 Then
            HStr = name.Substring(ind + 1, 5)
        Else
            HStr = name.Substring(ind + 1)
        End If
        WStr = System.Text.RegularExpressions.Regex.Replace(WStr, "[^0-9]+", "")
        HStr = System.Text.RegularExpressions.Regex.Replace(HStr, "[^0-9]+", "")
        If String.IsNullOrEmpty(WStr) OrElse String.IsNullOrEmpty(HStr) Then
            Return False
        End If
        CableTrayInfo.Width = CDbl(WStr)
        ' Every parsed width is appended, duplicates included, and counts in IsWidthContais from
        ' the next GetData call.
        DefaultWidth = DefaultWidth & "," & WStr
        CableTrayInfo.Height = CDbl(HStr)
        Return True
    End Function

    Private Sub SetNoneBZLineByInter(ByRef CableTrayClassList As List(Of CableTrayLineClass))
        ' Spreads width and height from trays that have both to connected trays missing one of
        ' them; lineObjList starts with the centre lines of fully annotated trays and grows as
        ' trays are filled.
        Dim lineObjList As New List(Of PolyLineBlock)
        For i = 0 To CableTrayClassList.Count - 1
            Dim value = CableTrayClassList(i)
            If value.Width.Equals(0) OrElse value.Height.Equals(0) Then
                Continue For
            End If
            lineObjList.Add(value.CableTrayLine)
        Next
        Dim IsDeletedLine As New List(Of Integer)
        For i = 0 To CableTrayClassList.Count - 1
            Dim value = CableTrayClassList(i)
            If value.Width.Equals(0) OrElse value.Height.Equals(0) Then
                Continue For
            End If
            Dim point1 As New PointDouble, point2 As New PointDouble
            value.CableTrayLine.GetBegEndPoint(point1, point2)

            Dim line1 As PolyLineBlock = value.CableTrayLine
            Dim linkDic As New Dictionary(Of Integer, PolyLineBlock)
            linkDic.Add(i, value.CableTrayLine)
            Dim ind = 0
            ' Breadth-first walk: linkDic holds the chain grown from tray i, and each member's
            ' neighbours are examined in turn.
            While ind <= linkDic.Count - 1
                Dim lineobj = linkDic.ElementAt(ind).Value
                Dim ps1 As New PointDouble, ps2 As New PointDouble
                lineobj.GetBegEndPoint(ps1, ps2)
                Dim ang1 = ComponentMath.GetLineAngle(ps1, ps2)
                For j = 0 To CableTrayClassList.Count - 1
                    If linkDic.ContainsKey(j) OrElse i = j OrElse IsDeletedLine.Contains(j) Then
                        Continue For
                    End If
                    Dim CableTrayClass = CableTrayClassList(j)
                    ' Only trays missing width or height are candidates.
                    If CableTrayClass.Width > 0 AndAlso CableTrayClass.Height > 0 Then
                        Continue For
                    End If
                    Dim ptCable As New PointDouble, cablept2 As New PointDouble
                    CableTrayClass.CableTrayLine.GetBegEndPoint(ptCable, cablept2)
                    Dim ang2 = ComponentMath.GetLineAngle(ptCable, cablept2)
                    ' Candidates no longer than the source width plus 10 are skipped; with width
                    ' 300, a candidate 305 long is skipped.
                    If value.Width + 10 >= CableTrayClass.CableTrayLine.CalcLen Then
                        Continue For
                    End If
                    ' AndAlso binds tighter than OrElse: a candidate is skipped when it is neither
                    ' parallel nor at the same angle as the chain member, or when their angles
                    ' differ by less than 3.
                    If Not LayerObjectClass.IsParallelObj(lineobj, CableTrayClass.CableTrayLine) AndAlso Not ComponentMath.IsSameAngle(ang2, ang1) OrElse
                    Math.Abs(ang2 - ang1) < 3 Then
                        Continue For
                    End If
                    ' A candidate must have an end within 101 of an end of the chain member.
                    If ComponentMath.IsSamePoint(ps1, ptCable, 101) OrElse ComponentMath.IsSamePoint(ps1, cablept2, 101) OrElse
                        ComponentMath.IsSamePoint(ps2, ptCable, 101) OrElse ComponentMath.IsSamePoint(ps2, cablept2, 101) Then
                        Dim isLegth As Boolean = False
                        ' A candidate running within 150 of a reference line at a matching angle,
                        ' whose projection overlaps that line, is marked in IsDeletedLine instead
                        ' of being filled, and the candidate scan for this chain member stops.
                        For Each inserLine In lineObjList
                            Dim p1 As New PointDouble, p2 As New PointDouble
                            inserLine.GetBegEndPoint(p1, p2)
                            Dim ang3 = ComponentMath.GetLineAngle(p1, p2)

                            If Not LayerObjectClass.IsParallelObj(inserLine, CableTrayClass.CableTrayLine) AndAlso Not ComponentMath.IsSameAngle(ang2, ang3) OrElse
                         Math.Abs(ang2 - ang3) < 3 Then
                                If ComponentMath.GetTwoObjDist(inserLine, CableTrayClass.CableTrayLine) < 150 Then
                                    If CableTrayClass.CableTrayLine.CalcLen <= inserLine.CalcLen Then
                                        Dim ip1 As PointDouble = ComponentMath.NormalLineInterSect(ptCable, p1, p2)
                                        Dim ip2 As PointDouble = ComponentMath.NormalLineInterSect(cablept2, p1, p2)
                                        If ComponentMath.IsOnSect(ip1, p1, p2) OrElse ComponentMath.IsOnSect(ip2, p1, p2) Then
                                            isLegth = True
                                            IsDeletedLine.Add(j)
                                            Exit For
                                        End If
                                    ElseIf CableTrayClass.CableTrayLine.CalcLen >= inserLine.CalcLen Then
                                        Dim ip1 As PointDouble = ComponentMath.NormalLineInterSect(p1, ptCable, cablept2)
                                        Dim ip2 As PointDouble = ComponentMath.NormalLineInterSect(p2, ptCable, cablept2)
                                        If ComponentMath.IsOnSect(ip1, ptCable, cablept2) OrElse ComponentMath.IsOnSect(ip2, ptCable, cablept2) Then
                                            isLegth = True
                                            IsDeletedLine.Add(j)
                                            Exit For
                                        End If
                                    End If

                                End If

                            End If

                        Next
                        If isLegth Then Exit For
                        ' Otherwise the candidate joins the chain, becomes a reference line itself
                        ' and takes the source tray's width and height.
                        linkDic.Add(j, CableTrayClass.CableTrayLine)
                        lineObjList.Add(CableTrayClass.CableTrayLine)
                        CableTrayClass.Width = value.Width
                        CableTrayClass.Height = value.Height
                    End If
                Next
                ind += 1
            End While
        Next
    End Sub
    Private Sub SetHeightByinters(CadDic As Dictionary(Of Integer, List(Of CableTrayLineClass)))
        ' Spreads heights from trays that have one to trays that have none, in two flood passes
        ' per group; for a numeric Height, = Nothing tests for 0. CadDic is passed ByVal, so only
        ' the in-place changes to the trays reach the caller.
        Dim newCadDic As New Dictionary(Of Integer, List(Of CableTrayLineClass))
        For Each key In CadDic.Keys
            Dim CableTrayClassList As List(Of CableTrayLineClass) = CadDic(key)
            Dim tmpClassList As List(Of CableTrayLineClass) = Nothing
            Dim lineDeleted As New List(Of Integer)
            ' Pass 1 follows collinear neighbours only: a tray with height 0 less than 10 from the
            ' current tray and accepted by IsOnSameLine takes its height, and its width too in
            ' Single mode, then joins the queue. Example: A (0,0)-(1000,0) with height 100 passes
            ' it to B (1005,0)-(2000,0), gap 5.
            For isetBZ = 0 To CableTrayClassList.Count - 1
                If CableTrayClassList(isetBZ).Height = Nothing Then
                    Continue For
                End If
                tmpClassList = New List(Of CableTrayLineClass)
                tmpClassList.Add(CableTrayClassList(isetBZ))
                Dim index = 0
                While index <= tmpClassList.Count - 1
                    Dim lineObj1 As GraphicsBlock = tmpClassList(index).CableTrayLine
                    Dim ptstart As New PointDouble, ptend As New PointDouble
                    lineObj1.GetBegEndPoint(ptstart, ptend)
                    For isetH = 0 To CableTrayClassList.Count - 1
                        If CableTrayClassList(isetH).Height <> Nothing Then
                            Continue For
                        End If
                        Dim lineObj2 As GraphicsBlock = CableTrayClassList(isetH).CableTrayLine
                        Dim pS1 As New PointDouble, pE1 As New PointDouble
                        lineObj2.GetBegEndPoint(pS1, pE1)
                        If ComponentMath.GetSectToSectMinLen(ptstart, ptend, pS1, pE1) < 10 AndAlso ComponentMath.IsOnSameLine(ptstart, ptend, pS1, pE1) Then
                            If DrawWay.Equals("Single") Then
                                CableTrayClassList(isetH).Width = tmpClassList(index).Width
                            End If
                            CableTrayClassList(isetH).Height = tmpClassList(index).Height
                            ' A filled tray now has a non-zero height, so it is not picked up
                            ' again and each flood ends.
                            tmpClassList.Add(CableTrayClassList(isetH))
                        End If
                    Next
                    index += 1
                End While

            Next
            ' Pass 2 drops the collinearity test, so heights also cross corners and T junctions;
            ' continuing the example, C (2000,0)-(2000,800) touches B with gap 0 and gets height
            ' 100. Only positive heights spread in this pass.
            For j = 0 To CableTrayClassList.Count - 1
                If CableTrayClassList(j).Height = Nothing Then
                    Continue For
                End If
                tmpClassList = New List(Of CableTrayLineClass)
                tmpClassList.Add(CableTrayClassList(j))
                Dim index = 0
                While index <= tmpClassList.Count - 1
                    Dim pipeLine As GraphicsBlock = tmpClassList(index).CableTrayLine
                    Dim pShard As New PointDouble, pEhard As New PointDouble
                    pipeLine.GetBegEndPoint(pShard, pEhard)
                    For k = 0 To CableTrayClassList.Count - 1
                        If CableTrayClassList(k).Height <> Nothing Then
                            Continue For
                        End If
                        Dim SectionLine As GraphicsBlock = CableTrayClassList(k).CableTrayLine
                        Dim pS1 As New PointDouble, pE1 As New PointDouble
                        SectionLine.GetBegEndPoint(pS1, pE1)
                        If ComponentMath.GetSectToSectMinLen(pShard, pEhard, pS1, pE1) < 10 Then
                            If tmpClassList(index).Height > 0 AndAlso CableTrayClassList(k).Height = Nothing Then
                                If DrawWay.Equals("Single") Then
                                    CableTrayClassList(k).Width = tmpClassList(index).Width
                                End If
                                CableTrayClassList(k).Height = tmpClassList(index).Height
                                tmpClassList.Add(CableTrayClassList(k))
                            End If
                        End If
                    Next
                    index += 1
                End While
            Next
            newCadDic.Add(key, CableTrayClassList)
        Next
        CadDic = newCadDic
    End Sub
    ''' <summary>
    ''' Links leader-line groups to WxH texts: leader lines are loaded into a quadtree,
    ''' UnionGraphyClass groups the connected ones, and each group becomes one block; a single-line
    ''' block gets its nearest matching text, a branched block one text per branch, stored in
    ''' bzTextDic under the block.
    ''' </summary>
    Private Sub GetLineGroupText(ByRef bzTextDic As Dictionary(Of GraphicsBlock, List(Of String)))
        Dim UnionTextList As New List(Of GraphicsBlock)
        Dim unionTextDic As New Dictionary(Of Integer, List(Of GraphicsBlock))
        Dim quadTreeObj = New QuadTreeClass
        For Each line In bzLineCol
            quadTreeObj.InsertObj(line)
        Next
        ' UnionGraphys reads the quadtree through the shared UnionGraphyClass.graphyQuadTree, so
        ' it must be set first.
        UnionGraphyClass.graphyQuadTree = quadTreeObj
        unionTextDic = UnionGraphyClass.UnionGraphys(False)
        For Each graphyList In unionTextDic.Values
            Dim textlist = graphyList.ToArray
            Dim unionObj As UnionBlock = LayerObjectClass.ConstructGraphy(textlist)
            UnionTextList.Add(unionObj)
        Next
        For i = 0 To UnionTextList.Count - 1
            Dim lineObj As GraphicsBlock = Nothing
            Dim MinLen As Double = Double.MaxValue
            Dim diText As TextObjectBlock = Nothing
            If TypeOf UnionTextList(i) Is PolyLineBlock Then
                lineObj = UnionTextList(i)
                Dim ps As New PointDouble, pe As New PointDouble
                lineObj.GetBegEndPoint(ps, pe)
                Dim ang1 = ComponentMath.GetLineAngle(ps, pe)
                For j = 1 To bzTextCol.Count
                    Dim text As TextObjectBlock = bzTextCol(j)
                    Dim ptLoc As New PointDouble(text.X, text.Y)
                    ' For a single leader, distances run from the projection of the text's
                    ' insertion point to that point and to a point one MBR.XMax further along the
                    ' text.
                    Dim ptEnd = ComponentMath.GetExtendPt(ptLoc, text.Angle, text.MBR.XMax)
                    Dim ipT = ComponentMath.NormalLineInterSect(ptLoc, ps, pe)
                    If ComponentMath.IsBreakLine(ps, pe, ipT) Then
                        Dim lenStart = ComponentMath.CalcDistance(ipT, ptLoc)
                        Dim lenEnd = ComponentMath.CalcDistance(ipT, ptEnd)
                        ' A text qualifies within 600 of the leader, at the leader's angle and
                        ' with a WxH pattern parsed as in SetWideAndHeight; the closest one wins.
                        If lenStart <= 600 OrElse lenEnd <= 600 Then
                            If ComponentMath.IsSameAngle(ang1, text.Angle) Then
                                ' TextStr is normalised in place, so the shared text object keeps
                                ' the 'x' form for later steps.
                                text.TextStr = text.TextStr.Replace("*", "x")
                                text.TextStr = text.TextStr.Replace("X", "x")
                                text.TextStr = text.TextStr.Replace("×", "x")
                                If Not text.TextStr.Contains("x") Then
                                    Continue For
                                End If
                                Dim ind = text.TextStr.IndexOf("x")
                                Dim WStr As String
                                If ind - 5 > 0 Then
                                    WStr = text.TextStr.Substring(ind - 5, 5)
                                Else
                                    WStr = text.TextStr.Substring(0, ind)
                                End If
                                Dim HStr As String
                                If text.TextStr.Length - 1 > ind + 5 Then
                                    HStr = text.TextStr.Substring(ind + 1, 5)
                                Else
                                    HStr = text.TextStr.Substring(ind + 1)
                                End If
                                WStr = System.Text.RegularExpressions.Regex.Replace(WStr, "[^0-9]+", "")
                                HStr = System.Text.RegularExpressions.Regex.Replace(HStr, "[^0-9]+", "")
                                If String.IsNullOrEmpty(WStr) OrElse String.IsNullOrEmpty(HStr) Then
                                    Continue For
                                End If
                                If lenStart < lenEnd AndAlso lenStart < MinLen Then
                                    MinLen = lenStart
                                    diText = text
                                ElseIf lenEnd < lenStart AndAlso lenEnd < MinLen Then
                                    MinLen = lenEnd
                                    diText = text
                                End If
                            End If
                        End If

                    End If
                Next
                ' Stored as a one-item list so single and branched leaders share the same value
                ' type.
                If diText IsNot Nothing AndAlso MinLen < 600 Then
                    bzTextDic.Add(lineObj, New List(Of String) From {diText.TextStr})
                End If
            ElseIf TypeOf UnionTextList(i) Is UnionBlock Then
                Dim un As UnionBlock = UnionTextList(i)
                lineObj = un
                Dim ListText As New List(Of TextObjectBlock)
                For i1 = 1 To un.data.Count
                    Dim Line As PolyLineBlock = un.data(i1)
                    Dim ps As New PointDouble, pe As New PointDouble
                    Line.GetBegEndPoint(ps, pe)
                    Dim ang1 = ComponentMath.GetLineAngle(ps, pe)
                    diText = Nothing
                    MinLen = Double.MaxValue
                    ' Per branch, the text's approximate centre is computed as in GetCableTrayBZ,
                    ' with a limit of 650.
                    For j = 1 To bzTextCol.Count
                        Dim text As TextObjectBlock = bzTextCol(j)
                        Dim ptLoc As New PointDouble(text.X, text.Y)
                        Dim Ang1_ = text.Angle + 90
                        If Ang1_ >= 360 Then
                            Ang1_ -= 360
                        End If
                        Dim p_1 = ComponentMath.GetExtendPt(ptLoc, Ang1_, text.MBR.YMax / 2)
                        Ang1_ = text.Angle
                        If Ang1_ >= 360 Then
                            Ang1_ -= 360
                        End If
                        Dim p_2 = ComponentMath.GetExtendPt(p_1, Ang1_, text.MBR.XMax / 2)
                        Dim ptm As New PointDouble(p_2.X, p_2.Y)
                        Dim ptR = ComponentMath.GetExtendPt(ptm, text.Angle, text.MBR.XMax / 2)
                        Dim ipT = ComponentMath.NormalLineInterSect(ptm, ps, pe)
                        If ComponentMath.IsBreakLine(ps, pe, ipT) Then
                            Dim lenStart = ComponentMath.CalcDistance(ipT, ptm)
                            Dim lenEnd = ComponentMath.CalcDistance(ipT, ptR)
                            If lenStart <= 650 OrElse lenEnd <= 650 Then
                                If ComponentMath.IsSameAngle(ang1, text.Angle) Then
                                    text.TextStr = text.TextStr.Replace("*", "x")
                                    text.TextStr = text.TextStr.Replace("X", "x")
                                    text.TextStr = text.TextStr.Replace("×", "x")
                                    If Not text.TextStr.Contains("x") Then
                                        Continue For
                                    End If
                                    Dim ind = text.TextStr.IndexOf("x")
                                    Dim WStr As String
                                    If ind - 5 > 0 Then
                                        WStr = text.TextStr.Substring(ind - 5, 5)
                                    Else
                                        WStr = text.TextStr.Substring(0, ind)
                                    End If
                                    Dim HStr As String
                                    If text.TextStr.Length - 1 > ind + 5 Then
                                        HStr = text.TextStr.Substring(ind + 1, 5)
                                    Else
                                        HStr = text.TextStr.Substring(ind + 1)
                                    End If
                                    WStr = System.Text.RegularExpressions.Regex.Replace(WStr, "[^0-9]+", "")
                                    HStr = System.Text.RegularExpressions.Regex.Replace(HStr, "[^0-9]+", "")
                                    If String.IsNullOrEmpty(WStr) OrElse String.IsNullOrEmpty(HStr) Then
                                        Continue For
                                    End If
                                    If lenStart < lenEnd AndAlso lenStart < MinLen Then
                                        MinLen = lenStart
                                        diText = text
                                    ElseIf lenEnd < lenStart AndAlso lenEnd < MinLen Then
                                        MinLen = lenEnd
                                        diText = text
                                    End If
                                End If
                            End If

                        End If
                    Next
                    If diText IsNot Nothing AndAlso MinLen < 650 Then
                        ListText.Add(diText)
                    End If
                Next
                If ListText.Count > 0 Then
                    Dim pts() As PointDouble = Nothing
                    Dim Inds() As Integer = Nothing
                    ' pts and Inds grow together, Inds starting as 0..n-1 into ListText; both go
                    ' to MinPointToX and MinPointToY, and the texts are then read back in the
                    ' resulting Inds order.
                    For j = 0 To ListText.Count - 1
                        Dim Text = ListText(j)
                        If pts Is Nothing Then
                            ReDim pts(0)
                        Else
                            ReDim Preserve pts(pts.Length)
                        End If
                        If Inds Is Nothing Then
                            ReDim Inds(0)
                        Else
                            ReDim Preserve Inds(Inds.Length)
                        End If
                        Dim pt As New PointDouble(Text.X, Text.Y)
                        pts(pts.Length - 1) = pt
                        Inds(Inds.Length - 1) = j
                    Next
                    ComponentMath.MinPointToX(pts, Inds)
                    ComponentMath.MinPointToY(pts, Inds)
                    Dim TextStrS As New List(Of String)
                    If Inds IsNot Nothing Then
                        For Each Ind In Inds
                            TextStrS.Add(ListText(Ind).TextStr)
                        Next
                    End If
                    If TextStrS IsNot Nothing AndAlso TextStrS.Count > 0 Then
                        bzTextDic.Add(lineObj, TextStrS)
                    Else
                        Continue For
                    End If
                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes overlapping trays in each group: for each pair that OverlayClass.IsOverLineGraphy
    ''' reports, the shorter centre line is removed, or the first when they are equal, and the scan
    ''' resumes at the same i1.
    ''' </summary>
    Private Sub OverLineGraphy(ByRef CadDic As Dictionary(Of Integer, List(Of CableTrayLineClass)))
        Dim newCadDic As New Dictionary(Of Integer, List(Of CableTrayLineClass))
        For Each key In CadDic.Keys
            Dim CadList As List(Of CableTrayLineClass) = CadDic(key)
            Dim i1 = 0
            Dim i2 = 0
            Dim bDeleted As Boolean = False
            While i1 <= CadList.Count - 1
                bDeleted = False
                Dim CadLine1 As PolyLineBlock = CadList(i1).CableTrayLine
                i2 = i1 + 1
                While i2 <= CadList.Count - 1
                    Dim CadLine2 As PolyLineBlock = CadList(i2).CableTrayLine
                    If Not OverlayClass.IsOverLineGraphy(CadLine1, CadLine2) Then
                        i2 += 1
                        Continue While
                    End If
                    bDeleted = True
                    If CadLine1.CalcLen > CadLine2.CalcLen Then
                        CadList.RemoveAt(i2)
                    Else
                        CadList.RemoveAt(i1)
                    End If
                    Exit While
                End While
                If bDeleted Then Continue While
                i1 += 1
            End While
            newCadDic.Add(key, CadList)
        Next
        CadDic = newCadDic
    End Sub
End Class
