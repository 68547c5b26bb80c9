' Windows form that turns duct linework and size labels from linked CAD layers into input for
' DuctChange, either for the whole drawing or for one or more picked boxes. Change drives a run:
' GetBZ collects label texts, ChangeBz joins labels split around a lone x, GetBzWideAndHegith
' keeps only size labels and appends their first numbers to DefaultWidth, and SortLine with GetZL2
' groups lines on the line layers into LineDic by parallel spacing that matches a width. DuctChane
' then hands labels, label lines, line groups and arcs to DuctChange together with the form's
' options. The collections are shared fields, so ColClear runs before a fresh collection, while
' ChangeModel's box loop accumulates over several boxes and then calls Change in continuous mode.
' Options live in DuctRuleSettingClass and are written to and read from document data storage as
' one comma-joined string.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports FuncIxreVik
Imports GraphicsMathLib
Imports RebarChange

Public Class DuctChangeForm
    Implements BaseFormInterFace
    Implements IModelChangeUpdata
    ''' <summary>
    ''' Names of label-text layers; GetBZ looks each name up in AllLayerCol to reach that layer's
    ''' elements.
    ''' </summary>
    Private ZFCol As Collection
    ''' <summary>
    ''' Names of duct line layers walked by SortLine and GetZL; PickBoxChange and ChangZD refuse to
    ''' convert while this list or ListZL is empty.
    ''' </summary>
    Private ZLCol As Collection
    ''' <summary>
    ''' Keyed by layer name; each entry is a Collection of drawing elements that
    ''' CADConvertClass.GetGraphyByElem turns into GraphicsBlock objects.
    ''' </summary>
    Private AllLayerCol As Collection
    Private CADGroupCol As Collection
    ''' <summary>
    ''' Set by PickBoxChange and by the ChangeModel box loop; in box mode SortLine, GetZL and GetBZ
    ''' keep only graphics that overlap the rectangle spanned by its Min and Max corners.
    ''' </summary>
    Private PickedBox As Autodesk.Revit.UI.Selection.PickedBox
    ''' <summary>
    ''' Maps a line layer name to a Collection of groups, each group itself a Collection of
    ''' DuctLineShape; AnalyseZL puts a line into an existing group only when it projects onto a
    ''' member at a listed width.
    ''' </summary>
    Private LineDic As New Dictionary(Of String, Collection)
    Private ArcDic As New Dictionary(Of String, Collection)
    ''' <summary>
    ''' Arc graphics gathered by AnalyseZL; DuctChane passes the list on unchanged.
    ''' </summary>
    Private ArcList As New List(Of ArcBlock)
    ''' <summary>
    ''' Label texts keyed by their rounded insertion point (see AnalyseZF), later thinned by
    ''' ChangeBz and GetBzWideAndHegith.
    ''' </summary>
    Private bzTextCol As New Collection
    ''' <summary>
    ''' Polylines found on the label layers, passed to DuctChange alongside the texts.
    ''' </summary>
    Private bzLineCol As New Collection
    ''' <summary>
    ''' Largest width entry; raised to any width entry that is not smaller than it.
    ''' </summary>
    Private maxLen As Double
    ''' <summary>
    ''' Label layer names seen by the last Load_listzf call, compared with the current list through
    ''' PublicMethod.EqualList.
    ''' </summary>
    Private zfList As New List(Of String)
    Private zLList As New List(Of String)
    ''' <summary>
    ''' Width list text copied from txtDefaultWidth, with ",n" appended by IsMathBZ for every
    ''' accepted size label; DuctChane hands the full string to DuctChange.
    ''' </summary>
    Private DefaultWidth As String
    ''' <summary>
    ''' Distinct entries split from DefaultWidth; AnalyseZL and the merge loop in Change test line
    ''' spacing against them, and while Nothing AnalyseZL accepts any spacing.
    ''' </summary>
    Private Widths As List(Of String)
    Public isNewForm As Boolean = False
    ''' <summary>
    ''' Cleared at the start of Change and set by JudegeTextChange when one of the option text boxes
    ''' was edited.
    ''' </summary>
    Public isDataChange As Boolean = False
    Public changeDataList As New List(Of PreviewDataClass)
    Public isPickBox As Boolean = False
    Public isAlter As Boolean = False

    ''' <summary>
    ''' Cleared by Change; once it is True, the form closes itself on its next visibility change.
    ''' </summary>
    Public isClose As Boolean = False
    Public changePreFrm As DuctChangePreviewFrm
    Public DataSaveClass As RevitLibIxreVik.DataSaveInDataStorage

    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            ' Also the key under which Change saves the layer collections through
            ' Cache.SaveCacheData.
            Return "风管"
        End Get
    End Property
    ''' <summary>
    ''' Refills both layer list boxes, then raises code 4 with this form as target; ChangeModel
    ''' treats 4 like 3 and refreshes layer visibility.
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_listzf()
        Load_listzl()
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(4)
    End Sub
    ''' <summary>
    ''' Entry point for converting one picked box; the box is stored in PickedBox before Change runs
    ''' in box mode.
    ''' </summary>
    Public Sub PickBoxChange(pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
        If ListZL.Items.Count = 0 OrElse ZLCol.Count = 0 Then
            MsgBox("请先提取风管图层", vbInformation, "提示")
            Exit Sub
        End If
        ' A box whose corners lie less than 1 apart is ignored, so a click without a drag converts
        ' nothing.
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then
            Exit Sub
        End If
        PickedBox = pickBox
        isPickBox = True
        Change(True)
    End Sub
    Public Sub PickPointChange(pickPoint As Autodesk.Revit.DB.XYZ) Implements BaseFormInterFace.PickPointChange

    End Sub
    ''' <summary>
    ''' Converts the whole drawing; returns False when no line layer has been extracted, otherwise
    ''' runs Change and returns True.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        If ListZL.Items.Count = 0 OrElse ZLCol.Count = 0 Then
            MsgBox("请先提取图层", vbInformation, "提示")
            Return False
        End If
        Change(False)
        isPickBox = False
        Focus()
        Return True

    End Function
    ''' <summary>
    ''' Runs one conversion. bn selects box mode (only graphics inside PickedBox); IsContinuous
    ''' skips collection because ChangeModel has already gathered labels and lines from several
    ''' boxes into the shared fields.
    ''' </summary>
    Private Sub Change(bn As Boolean, Optional IsContinuous As Boolean = False)
        ' These checks sit outside the Try, so nothing is collected unless the view passes
        ' m_Handler's check, has a floor level and there is a next level above it.
        If Not FuncIxreVik.PubModule.m_Handler.IsViewChange(PubModule.m_doc.ActiveView) Then Exit Sub
        Dim floor As Level = RevitCPUClass.GetFloorLevel(PubModule.m_doc, PubModule.m_doc.ActiveView.GenLevel)
        If floor Is Nothing Then
            Exit Sub
        End If
        Dim LevelOp As Level = RevitCPUClass.GetNextFloorLevel(PubModule.m_doc, floor)
        If LevelOp Is Nothing Then
            TaskDialog.Show("提示", "请添加相应的楼层")
            Exit Sub
        End If
        ' Takes the largest positive entry of the width box, splitting on a comma, a full-width
        ' comma or an enumeration comma; "120，250、160" gives 250. Every entry must parse as a
        ' number and at least one must be positive.
        maxLen = CDbl(txtDefaultWidth.Text.Split(","c, "，"c, "、"c).Where(Function(x) CDbl(x) > 0).Max)
        Dim frmMarquee As New MarqueeProgressClass
        Dim i As Integer = 0
        isClose = False
        isDataChange = False
        Try
            ' Created here but started only around the storage write further down, so the
            ' collection steps run without an open transaction.
            Dim tran As Transaction = New Transaction(PubModule.m_doc, "保存数据")
            If IsContinuous = False Then
                DefaultWidth = txtDefaultWidth.Text
                ' Collection restarts from empty, so data from an earlier run cannot leak into
                ' this one.
                ColClear()
                GetBZ(bn)
                ' ChangeBz must run before GetBzWideAndHegith: a lone x label becomes a size label
                ' only after its two numbers are joined into it.
                ChangeBz()
                GetBzWideAndHegith()
                If DefaultWidth IsNot Nothing Then
                    ' Split after GetBzWideAndHegith so widths read from labels take part;
                    ' "120,160" plus a label 500x320 gives DefaultWidth "120,160,500" and Widths
                    ' 120, 160, 500. Distinct drops repeats.
                    Widths = DefaultWidth.Split(","c, "，"c, "、"c).Distinct.ToList
                    For Each Item In Widths
                        If maxLen > Item Then
                            Continue For
                        Else
                            maxLen = CDbl(Item)
                        End If
                    Next
                Else
                    For Each Item In txtDefaultWidth.Text.Split(","c, "，"c, "、"c).ToList
                        If maxLen > Item Then
                            Continue For
                        Else
                            maxLen = CDbl(Item)
                        End If
                    Next
                End If
                ' SortLine gathers and orders line graphics per layer, and GetZL2 cleans them and
                ' builds the groups in LineDic.
                Dim sortedLineDic As Dictionary(Of String, List(Of GraphicsBlock)) = SortLine(bn)
                GetZL2(sortedLineDic)
                '处理线找矩形
                '处理同一方向
                Try
                    ' Second pass over each layer: every group still holding one line is moved
                    ' into another group of the same layer when it overlaps one of that group's
                    ' lines at a listed width, using looser tolerances than AnalyseZL.
                    For Each Item In LineDic
                        Dim groupIndex As Integer = 1
                        Dim otherIndex As Integer = 1
                        ''同方向线遍历
                        While groupIndex <= Item.Value.Count
                            Dim zfLinecol As Collection = Item.Value(groupIndex)
                            ''找到一个线
                            If zfLinecol.Count = 1 Then
                                Dim ductLine As DuctLineShape = zfLinecol(1)
                                ComponentMath.OrderLine(ductLine.pt1, ductLine.pt2)
                                Dim isOver As Boolean = False
                                otherIndex = 1
                                While otherIndex <= Item.Value.Count
                                    Dim zfLinecol2 As Collection = Item.Value(otherIndex)
                                    If otherIndex = groupIndex Then
                                        otherIndex += 1
                                    Else
                                        For kk As Integer = 1 To zfLinecol2.Count
                                            Dim pt1 As New PointDouble
                                            Dim pt2 As New PointDouble
                                            pt1 = CType(zfLinecol2(kk), DuctLineShape).pt1
                                            pt2 = CType(zfLinecol2(kk), DuctLineShape).pt2
                                            ComponentMath.OrderLine(pt1, pt2)
                                            ' Tolerances 0.5 and 10 are wider than the 0.02 and 5
                                            ' AnalyseZL uses, so pairs missed when the groups were
                                            ' built can still join here.
                                            Dim isOnLine As Boolean = CADComponentMath.CalcProjectTwoLine(ductLine.pt1, ductLine.pt2,
                                                                                      pt1, pt2, 0.5, 10)
                                            If isOnLine Then
                                                Dim radius As Double = ComponentMath.CalcTwoLineNearestDistance(CType(zfLinecol2(kk), DuctLineShape).lineObj, ductLine.lineObj)
                                                If Widths IsNot Nothing Then
                                                    For Each wd In Widths
                                                        If Math.Abs(CDbl(wd) - radius) < 30 Then
                                                            isOver = True
                                                            Exit For
                                                        End If
                                                    Next
                                                    If isOver = True Then
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        Next
                                        If isOver = True Then
                                            CType(Item.Value(otherIndex), Collection).Add(ductLine, Nothing, Nothing, Nothing)
                                            ' Removing the group at groupIndex shifts the later groups down, so
                                            ' the outer loop goes on at the same groupIndex without
                                            ' incrementing.
                                            Item.Value.Remove(groupIndex)
                                            Exit While
                                        Else
                                            ''不是同一方向，遍历下一个
                                            otherIndex += 1
                                        End If
                                    End If
                                End While
                                ' The group at groupIndex was removed, so the loop re-reads the
                                ' same index instead of advancing.
                                If isOver = True Then Continue While
                            End If
                            groupIndex += 1
                        End While
                    Next
                Catch ex As Exception
                    MsgBox(ex.StackTrace & ex.Message)
                End Try
            End If
            ' In box mode an empty result stops here with a prompt: the first message when nothing
            ' was found at all, the second when labels were found but no duct lines.
            If bn = True Then
                If LineDic.Count = 0 AndAlso bzTextCol.Count = 0 Then
                    MsgBox("请窗选已提取图层", vbInformation, "提示")
                    Exit Sub
                End If
                If LineDic.Count = 0 AndAlso bzTextCol.Count > 0 Then
                    MsgBox("请窗选已提取的风管图层", vbInformation, "提示")
                    Exit Sub
                End If
            End If
            ' Flags and settings are copied from the controls before the storage write, so the
            ' stored string matches the values this run uses.
            JudegeTextChange()
            CacheUIData()
            Try
                ' A storage failure is rolled back and shown, but conversion still goes ahead.
                tran.Start()
                CacheUIDataInDataStorage()
                tran.Commit()
            Catch ex As Exception
                tran.RollBack()
                MsgBox(ex.StackTrace & ex.Message)
            End Try
            ' The form stays hidden while DuctChange works; the outer Catch makes it visible again
            ' and shows Reminder.
            Hide()
            i = DuctChane()

            ' Saves the shared RevitDwgClass layer collections under ClassName after each
            ' successful run.
            Cache.SaveCacheData(ClassName, RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.GJCol, RevitDwgClass.AllLayerCol, RevitDwgClass.CADGroupCol)

        Catch ex As Exception
            Focus()
            Visible = True
            Reminder(ex.Message.ToString() & ex.StackTrace)
        Finally
        End Try
        Focus()
    End Sub

    ''' <summary>
    ''' Builds a per-layer list of polylines and arcs from the line layers, filtered to PickedBox
    ''' when bn is True. Returns Nothing when ZLCol is empty, which GetZL2 treats as nothing to do.
    ''' </summary>
    Private Function SortLine(bn As Boolean) As Dictionary(Of String, List(Of GraphicsBlock))

        If ZLCol Is Nothing OrElse ZLCol.Count = 0 Then Return Nothing
        Dim lineList As New List(Of GraphicsBlock)
        Dim layerLineDic As New Dictionary(Of String, List(Of GraphicsBlock))
        For i As Integer = 1 To ZLCol.Count
            Dim layerName As String = ZLCol.Item(i)
            ' Layers with no entry or an empty entry in AllLayerCol are skipped.
            If Not (AllLayerCol.Contains(layerName) AndAlso (AllLayerCol.Item(layerName) IsNot Nothing)) Then Continue For
            If Not bn Then
                Dim layerColAll As Collection = Nothing
                If AllLayerCol.Count <> 0 Then
                    layerColAll = AllLayerCol(layerName)
                End If
                If layerColAll Is Nothing OrElse layerColAll.Count = 0 Then
                    Continue For
                Else
                    For j As Integer = 1 To layerColAll.Count
                        Dim obj As GraphicsBlock = CADConvertClass.GetGraphyByElem(layerColAll(j))
                        If layerLineDic.ContainsKey(layerName) Then
                            lineList = layerLineDic(layerName)
                        Else
                            lineList = New List(Of GraphicsBlock)
                            layerLineDic.Add(layerName, lineList)
                        End If
                        GetLine(obj, lineList)
                    Next
                End If
            Else
                Dim LayerCol As Collection = AllLayerCol.Item(layerName)
                If LayerCol Is Nothing OrElse LayerCol.Count = 0 Then
                    Continue For
                Else
                    For j As Integer = 1 To LayerCol.Count
                        Dim obj As GraphicsBlock = CADConvertClass.GetGraphyByElem(LayerCol.Item(j))
                        ' A bound line from the box's Min to Max corner is its diagonal, so its
                        ' rectangle is the box itself; overlap is tested against that rectangle.
                        Dim line = Autodesk.Revit.DB.Line.CreateBound(PickedBox.Min, PickedBox.Max)
                        Dim dblmbr = CADConvertClass.GetGraphyByElem(line).DblMbr
                        If GraphicsMathLib.OverlayClass.IsGraphyOverMbr(obj, dblmbr) Then
                            If layerLineDic.ContainsKey(layerName) Then
                                lineList = layerLineDic(layerName)
                            Else
                                lineList = New List(Of GraphicsBlock)
                                layerLineDic.Add(layerName, lineList)
                            End If
                            GetLine(obj, lineList)
                        End If
                    Next
                End If
            End If
        Next
        ' Each layer's list is put through OrderClass.LineSort before GetZL2 uses it.
        For Each item In layerLineDic.Values
            OrderClass.LineSort(item)
        Next
        Return layerLineDic
    End Function

    ''' <summary>
    ''' Merges polylines in place: of two overlapping segments within distance 5 one is dropped, and
    ''' two segments on one straight line sharing an end point are joined into one. Other graphic
    ''' types are left untouched.
    ''' </summary>
    Public Sub ChangeLineList(ByRef NoUseLines As List(Of GraphicsBlock))
        Dim i = 0
        While i <= NoUseLines.Count - 1
            Dim obj0 As GraphicsBlock = NoUseLines(i)
            If TypeOf obj0 IsNot PolyLineBlock Then
                i += 1
                Continue While
            End If
            Dim pt1 As PointDouble, pt2 As PointDouble
            obj0.GetBegEndPoint(pt1, pt2)
            Dim isFind As Boolean = False
            Dim j = i + 1
            While j <= NoUseLines.Count - 1
                Dim obj1 As GraphicsBlock = NoUseLines(j)
                If TypeOf obj1 IsNot PolyLineBlock Then
                    j += 1
                    Continue While
                End If
                ' Only pairs no more than 5 apart are compared further.
                If ComponentMath.GetTwoObjDist(obj0, obj1) > 5 Then
                    j += 1
                    Continue While
                End If
                Dim pt11 As PointDouble, pt21 As PointDouble
                obj1.GetBegEndPoint(pt11, pt21)
                ' When the first test holds the later entry j is removed; when the reversed test
                ' holds entry i is removed and the entry that slides into slot i is checked next.
                If CADComponentMath.IsLineOnLine(pt1, pt2, pt11, pt21, 2) Then
                    NoUseLines.RemoveAt(j)
                    isFind = True
                    Exit While
                End If
                If CADComponentMath.IsLineOnLine(pt11, pt21, pt1, pt2, 2) Then
                    NoUseLines.RemoveAt(i)
                    isFind = True
                    Exit While
                End If
                ' Example: (0,0)-(100,0) and (100,0)-(250,0) share the point (100,0) within 1, so
                ' after ordering the four points the span (0,0)-(250,0) replaces entry i and entry
                ' j is removed.
                If CADComponentMath.IsOnTheSameLine(pt1, pt2, pt11, pt21, 1, CADComponentMath.OnTheSameLineType.ZhiXian) AndAlso
                    (ComponentMath.IsSamePoint(pt1, pt11, 1) OrElse ComponentMath.IsSamePoint(pt1, pt21, 1) OrElse ComponentMath.IsSamePoint(pt2, pt11, 1) OrElse ComponentMath.IsSamePoint(pt2, pt21, 1)) Then
                    Dim tmpLine = New PointDouble() {pt1, pt2, pt11, pt21}
                    OrderClass.PtOrder(tmpLine, 2)
                    Dim newLine = LayerObjectClass.ConstructGraphy(tmpLine(0), tmpLine(3))
                    NoUseLines.RemoveAt(j)
                    NoUseLines(i) = newLine
                    isFind = True
                    Exit While
                End If
                j += 1
            End While
            ' After any change the same index is checked again because the list has shifted or
            ' entry i is new.
            If isFind = True Then Continue While
            i += 1
        End While
    End Sub

    ''' <summary>
    ''' Flattens a graphic into lineList: polylines and arcs are added, UnionBlock members (1-based)
    ''' are walked recursively, and any other type is dropped.
    ''' </summary>
    Private Sub GetLine(obj As GraphicsBlock, ByRef lineList As List(Of GraphicsBlock))
        If TypeOf obj Is PolyLineBlock Then
            lineList.Add(obj)
        ElseIf TypeOf obj Is ArcBlock Then
            lineList.Add(obj)
        ElseIf TypeOf obj Is UnionBlock Then
            Dim listNum As Integer = CType(obj, UnionBlock).data.Count
            For j As Integer = 1 To listNum
                GetLine(CType(CType(obj, UnionBlock).data(j), GraphicsBlock), lineList)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Joins a size label drawn as three texts, a lone x between two numbers, into the x text, and
    ''' removes the two number texts from bzTextCol.
    ''' </summary>
    Public Sub ChangeBz()
StartCheck:
        For i = 1 To bzTextCol.Count
            Dim bzText As TextObjectBlock = bzTextCol.Item(i)
            Dim bzName As String = bzText.TextStr
            ' Spaces and tabs are removed and *, X and × are mapped to x; only a text that is then
            ' exactly "x" is a candidate.
            bzName = bzName.Replace(" ", "").Replace(vbTab, "")
            bzName = bzName.Replace("*", "x")
            bzName = bzName.Replace("X", "x")
            bzName = bzName.Replace("×", "x")
            If bzName = "x" Then
                Dim dblMbr As MBRDoubleVar = CType(bzText, GraphicsBlock).DblMbr
                Dim pt1 = New PointDouble(dblMbr.XMin, dblMbr.YMin)
                Dim pt2 = New PointDouble(dblMbr.XMax, dblMbr.YMax)
                Dim mbr1 As New MBRDoubleVar
                Dim mbr2 As New MBRDoubleVar
                ' Two search boxes are built from the label's rectangle, reaching 1000 units back
                ' and forward along the text angle; the corner pairs used depend on whether the
                ' angle falls in [0,45), [45,225) or outside both.
                If bzText.Angle < 45 AndAlso bzText.Angle >= 0 Then
                    Dim pt11 = ComponentMath.GetExtendPt(pt1, bzText.Angle + 180, 1000)
                    Dim pt22 = ComponentMath.GetExtendPt(pt2, bzText.Angle, 1000)
                    mbr1.XMax = pt1.X
                    mbr1.YMax = pt2.Y
                    mbr1.XMin = pt11.X
                    mbr1.YMin = pt11.Y
                    mbr2.XMin = pt2.X
                    mbr2.YMin = pt1.Y
                    mbr2.XMax = pt22.X
                    mbr2.YMax = pt22.Y
                ElseIf bzText.Angle < 225 AndAlso bzText.Angle >= 45 Then
                    Dim pt33 = ComponentMath.GetExtendPt(pt2, bzText.Angle, 1000)
                    Dim pt44 = ComponentMath.GetExtendPt(pt1, bzText.Angle - 180, 1000)
                    mbr1.XMax = pt2.X
                    mbr1.YMax = pt1.Y
                    mbr1.XMin = pt44.X
                    mbr1.YMin = pt44.Y
                    mbr2.XMin = pt1.X
                    mbr2.YMin = pt2.Y
                    mbr2.XMax = pt33.X
                    mbr2.YMax = pt33.Y
                Else
                    Dim pt11 = ComponentMath.GetExtendPt(pt1, bzText.Angle - 180, 1000)
                    Dim pt22 = ComponentMath.GetExtendPt(pt2, bzText.Angle, 1000)
                    mbr1.XMax = pt1.X
                    mbr1.YMax = pt2.Y
                    mbr1.XMin = pt11.X
                    mbr1.YMin = pt11.Y
                    mbr2.XMin = pt2.X
                    mbr2.YMin = pt1.Y
                    mbr2.XMax = pt22.X
                    mbr2.YMax = pt22.Y
                End If
                ' Number texts at exactly the same angle whose rectangles overlap the search box
                ' on one side are collected with their 1-based positions.
                Dim idList As New List(Of Integer)
                Dim bzList As New List(Of TextObjectBlock)
                For j = 1 To bzTextCol.Count
                    Dim textTmp As TextObjectBlock = bzTextCol.Item(j)
                    If GraphicsMathLib.OverlayClass.IsMbrOver(mbr1, CType(textTmp, GraphicsBlock).DblMbr) AndAlso textTmp.Angle = bzText.Angle AndAlso IsNumeric(textTmp.TextStr) Then
                        bzList.Add(textTmp)
                        idList.Add(j)
                    End If
                Next
                Dim idList2 As New List(Of Integer)
                Dim bzList2 As New List(Of TextObjectBlock)
                For j = 1 To bzTextCol.Count
                    Dim textTmp As TextObjectBlock = bzTextCol.Item(j)
                    If GraphicsMathLib.OverlayClass.IsMbrOver(mbr2, CType(textTmp, GraphicsBlock).DblMbr) AndAlso textTmp.Angle = bzText.Angle AndAlso IsNumeric(textTmp.TextStr) Then
                        bzList2.Add(textTmp)
                        idList2.Add(j)
                    End If
                Next
                ' Only an unambiguous match, one number on each side, is joined; "500", "x", "320"
                ' becomes "500x320" on the x text.
                If bzList2.Count = 1 AndAlso bzList.Count = 1 Then
                    bzText.TextStr = bzList.First.TextStr & bzText.TextStr & bzList2.First.TextStr
                    idList.AddRange(idList2)
                    idList = idList.OrderBy(Function(x) x).ToList
                    ' Positions are removed in ascending order minus the count already removed:
                    ' positions 3 and 7 are removed as 3 and then 6.
                    For k As Integer = 0 To idList.Count - 1
                        bzTextCol.Remove(idList.Item(k) - k)
                    Next
                    ' The collection changed, so the scan starts again from the first entry; each
                    ' join removes two entries, so the restarts come to an end.
                    GoTo StartCheck
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Drops every label that IsMathBZ rejects; walking from the end keeps the positions not yet
    ''' visited valid after each Remove.
    ''' </summary>
    Private Sub GetBzWideAndHegith()
        For i As Integer = bzTextCol.Count To 1 Step -1
            Dim bzText As TextObjectBlock = bzTextCol.Item(i)
            If IsMathBZ(bzText.TextStr) Then
            Else : bzTextCol.Remove(i)
                Continue For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Accepts text holding an x whose up to five characters before it and up to five after it each
    ''' contain digits, with the first number at least 20; for each accepted label it appends that
    ''' first number to DefaultWidth.
    ''' </summary>
    Private Function IsMathBZ(name As String) As Boolean
        Dim n As String = name
        n = n.Replace("*", "x")
        n = n.Replace("X", "x")
        n = n.Replace("×", "x")
        If n.Contains("x") Then
            Dim xIndex As Integer = n.IndexOf("x")
            Dim a As String
            ' Example "DN500x320": x sits at index 5, so the text before it is "DN500" and becomes
            ' "500"; the text after it is "320".
            If xIndex - 5 > 0 Then
                a = n.Substring(xIndex - 5, 5)
            Else
                a = n.Substring(0, xIndex)
            End If
            Dim b As String
            If n.Length - 1 > xIndex + 5 Then
                b = n.Substring(xIndex + 1, 5)
            Else
                b = n.Substring(xIndex + 1)
            End If
            a = System.Text.RegularExpressions.Regex.Replace(a, "[^0-9]+", "")
            b = System.Text.RegularExpressions.Regex.Replace(b, "[^0-9]+", "")
            ' "x320" has no digits before the x and "15x15" has a first number below 20, so both
            ' are rejected.
            If String.IsNullOrEmpty(a) OrElse String.IsNullOrEmpty(b) Then
                Return False
            ElseIf CDbl(a) < 20 Then
                Return False
            Else
                ' DefaultWidth is seeded from the width box when still Nothing, so label widths
                ' add to the user's list instead of replacing it.
                If DefaultWidth Is Nothing Then
                    DefaultWidth = txtDefaultWidth.Text & "," & a
                Else
                    DefaultWidth += "," & a
                End If
                Return True
            End If
        End If
        ' Text without an x is not a size label.
        n = System.Text.RegularExpressions.Regex.Replace(n, "[^0-9]+", "")
        Return False
    End Function
    ''' <summary>
    ''' Shows the error with advice on re-saving the drawing; choosing the command link opens a
    ''' video tutorial in the default browser.
    ''' </summary>
    Private Sub Reminder(ByVal message As String)
        Dim taskDialog = New TaskDialog("提示 ")
        taskDialog.MainContent = message + vbNewLine + "当前图纸可能导致构件无法识别 " + vbNewLine + "建议处理方式：" + vbNewLine + "1、用天正软件打开图纸→命令栏输入快捷键""txdc""→保存并重新链接CAD" + vbNewLine + "2、用CAD软件打开图纸→新建dwg图形→将原CAD图纸复制到新建dwg图形中→保存并重新链接CAD" + vbNewLine + "3、用CAD软件打开图纸→选择""另存为""2007及以下dwg格式→保存并重新链接CAD。"
        taskDialog.AddCommandLink(TaskDialogCommandLinkId.CommandLink1, " 视频教程")
        Dim tResult = taskDialog.Show()
        If tResult = TaskDialogResult.CommandLink1 Then
            Process.Start("https://course.example/duct-tutorial")
        End If
    End Sub
    ''' <summary>
    ''' Passes labels, label lines, line groups, arcs and this form to DuctChange, then alignment,
    ''' maximum length, maximum height, DefaultWidth and the red flag, and runs the conversion; the
    ''' return value is 0 in every case.
    ''' </summary>
    Private Function DuctChane() As Integer

        Dim ductChg As New DuctChange
        ductChg.DuctInit(bzTextCol, bzLineCol, LineDic, ArcList, Me)
        ductChg.Info(cmbAligning.Text, CDbl(txtMaxLen.Text), CDbl(txtMaxHeight.Text), DefaultWidth, cbRed.Checked)
        ductChg.ChangeDuct()
        Return 0
    End Function
    ''' <summary>
    ''' Option values with their defaults; the whole object is stored as one comma-joined string,
    ''' and since defaultWidth holds commas itself it must stay the last field.
    ''' </summary>
    Public Class DuctRuleSetting
        Public maxHeight As Double = 300
        Public maxLength As Double = 1000
        Public aligning As String = "底部对齐"
        Public isRed As Boolean = True
        Public defaultWidth As String = "120, 160, 200, 250, 320, 400, 500, 600, 800, 1000"
    End Class
    ''' <summary>
    ''' Empties the per-run collections; the layer collections and layer lists are kept.
    ''' </summary>
    Private Sub ColClear()
        bzLineCol.Clear()
        bzTextCol.Clear()
        LineDic.Clear()
        ArcDic.Clear()
        ArcList.Clear()
    End Sub

    ''' <summary>
    ''' Collects graphics from the line layers, whole or inside PickedBox, and feeds them to
    ''' AnalyseZL longest first, without the overlap removal and joining that GetZL2 applies.
    ''' </summary>
    Private Sub GetZL(bn As Boolean)
        If ZLCol Is Nothing OrElse ZLCol.Count = 0 Then Exit Sub
        For i As Integer = 1 To ZLCol.Count
            Dim layerName As String = ZLCol.Item(i)
            Dim graphic As GraphicsBlock
            If Not bn Then
                Dim layerCol As Collection = Nothing
                If AllLayerCol.Count <> 0 Then
                    layerCol = AllLayerCol(layerName)
                End If
                If layerCol Is Nothing OrElse layerCol.Count = 0 Then
                    Continue For
                End If
                Dim lineList = New List(Of GraphicsBlock)
                For j As Integer = 1 To layerCol.Count
                    graphic = CADConvertClass.GetGraphyByElem(layerCol.Item(j))
                    If graphic Is Nothing Then
                        Continue For
                    Else
                        lineList.Add(graphic)
                    End If
                Next
                For Each Item In lineList.OrderByDescending(Function(x) x.CalcLen).ToList
                    graphic = Item
                    AnalyseZL(graphic, layerName)
                Next
            Else
                Dim layerCol As Collection = AllLayerCol.Item(layerName)
                If layerCol Is Nothing OrElse layerCol.Count = 0 Then
                    Continue For
                End If
                Dim lineList = New List(Of GraphicsBlock)
                For j As Integer = 1 To layerCol.Count
                    graphic = CADConvertClass.GetGraphyByElem(layerCol.Item(j))
                    Dim line = Autodesk.Revit.DB.Line.CreateBound(PickedBox.Min, PickedBox.Max)
                    Dim dblmbr = CADConvertClass.GetGraphyByElem(line).DblMbr
                    If GraphicsMathLib.OverlayClass.IsGraphyOverMbr(graphic, dblmbr) Then
                        lineList.Add(graphic)
                    End If
                Next
                For Each Item In lineList.OrderByDescending(Function(x) x.CalcLen).ToList
                    graphic = Item
                    AnalyseZL(graphic, layerName)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Per layer: removes overlapping lines with CADCommGraphyClass.DeleteOverLine, merges segments
    ''' with ChangeLineList, then analyses the lines longest first.
    ''' </summary>
    Private Sub GetZL2(ByVal layerLineDic As Dictionary(Of String, List(Of GraphicsBlock)))
        If layerLineDic Is Nothing OrElse layerLineDic.Count = 0 Then
            Exit Sub
        End If
        For Each itemList In layerLineDic.Values
            CADCommGraphyClass.DeleteOverLine(itemList)
        Next
        For Each layName In layerLineDic.Keys
            Dim itemList As List(Of GraphicsBlock) = layerLineDic.Item(layName)
            ChangeLineList(itemList)
            ' Longest first means each group is started by a longer line and shorter pieces are
            ' tested against it.
            itemList = itemList.OrderByDescending(Function(x) x.CalcLen).ToList
            For i = 0 To itemList.Count - 1
                Dim obj As GraphicsBlock = itemList.Item(i)
                AnalyseZL(obj, layName)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sorts one graphic into LineDic or ArcList. A polyline shorter than 45 is dropped; a longer
    ''' one joins the first group on its layer holding a line it projects onto at a listed width, or
    ''' starts a new group.
    ''' </summary>
    Private Sub AnalyseZL(obj As GraphicsBlock, layerName As String)
        If TypeOf obj Is PolyLineBlock Then
            '第一步，过滤短线
            If obj.CalcLen < 45 Then Exit Sub
            '第二步，生成线对象
            Dim ductLine As New DuctLineShape
            ductLine.id += 1
            ' Only the first two vertices are used, so a polyline with more points is treated as
            ' its first segment.
            ductLine.pt1 = CType(obj, PolyLineBlock).ps(0)
            ductLine.pt2 = CType(obj, PolyLineBlock).ps(1)
            ductLine.Angle = ComponentMath.GetLineAngle(CType(obj, PolyLineBlock).ps(0), CType(obj, PolyLineBlock).ps(1))
            ductLine.lineObj = obj
            ComponentMath.OrderLine(ductLine.pt1, ductLine.pt2)
            '第三步分析，这个线是否是风管
            Dim lineCol0 As Collection = Nothing
            Dim minDist As Double = Double.MaxValue
            Dim ductId As Integer = 0
            Dim lineCol As Collection = Nothing
            ' Only groups on the graphic's own layer are searched.
            For Each lineTypeC As String In LineDic.Keys
                If layerName <> lineTypeC Then Continue For
                Dim lineColC = LineDic(lineTypeC)
                For j As Integer = 1 To lineColC.Count
                    lineCol0 = lineColC(j)
                    Dim jk As Integer = lineCol0.Count
                    For ductId = 1 To jk
                        Dim LineTmp As PolyLineBlock = CType(lineCol0(ductId), DuctLineShape).lineObj
                        Dim pt1 As New PointDouble
                        Dim pt2 As New PointDouble
                        pt1 = CType(lineCol0(ductId), DuctLineShape).pt1
                        pt2 = CType(lineCol0(ductId), DuctLineShape).pt2
                        ComponentMath.OrderLine(pt1, pt2)
                        ' Strict projection test (0.02, 5) before the spacing check.
                        Dim isOnLine As Boolean = CADComponentMath.CalcProjectTwoLine(ductLine.pt1, ductLine.pt2,
                                                                                      pt1, pt2, 0.02, 5)
                        If isOnLine = True Then
                            Dim radius As Double = ComponentMath.GetTwoObjDist(CType(lineCol0(ductId), DuctLineShape).lineObj, ductLine.lineObj)
                            Dim widthMatched As Boolean = False
                            If Widths IsNot Nothing Then
                                For Each wd In Widths
                                    ' Tolerance grows with the width as the square root of width
                                    ' divided by 50: width 800 allows less than 4, so spacing must
                                    ' lie strictly between 796 and 804.
                                    If Math.Abs(CDbl(wd) - radius) < Math.Sqrt(CInt(wd) / 50) Then
                                        widthMatched = True
                                        Exit For
                                    End If
                                Next
                                If widthMatched = False Then
                                    ' A spacing that matches no width moves on to the next line of
                                    ' the same group.
                                    Continue For
                                End If
                            End If
                            lineCol0.Add(ductLine)
                            Exit Sub
                        End If
                    Next
                Next
            Next
            ' No matching group on this layer: the line starts a group of its own, creating the
            ' layer's entry on first use.
            lineCol = New Collection
            lineCol.Add(ductLine)
            lineCol0 = Nothing
            If Not LineDic.ContainsKey(layerName) Then
                lineCol0 = New Collection
                LineDic.Add(layerName, lineCol0)
            Else
                lineCol0 = LineDic(layerName)
            End If
            lineCol0.Add(lineCol)
        ElseIf TypeOf obj Is ArcBlock Then
            ' Arcs are appended to ArcList as received.
            Dim ductArc As New DuctArcShape
            ductArc.id += 1
            ductArc.OriginPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            ductArc.Radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            ductArc.StartAngle = 360.0 - CType(obj, ArcBlock).EndAng
            ductArc.EndAngle = 360.0 - CType(obj, ArcBlock).StartAng
            ductArc.arcObj = obj
            ArcList.Add(obj)
        ElseIf TypeOf obj Is UnionBlock Then
            ' Union members are analysed longest first, each on the same layer.
            Dim lineList = New List(Of GraphicsBlock)
            Dim listNum As Integer = CType(obj, UnionBlock).data.Count
            For j As Integer = 1 To listNum
                lineList.Add(CType(CType(obj, UnionBlock).data(j), GraphicsBlock))
            Next
            For Each item In lineList.OrderByDescending(Function(x) x.CalcLen).ToList
                obj = item
                AnalyseZL(obj, layerName)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Label layers supply texts and polylines; a text whose rounded position is already a key in
    ''' bzTextCol is skipped.
    ''' </summary>
    Private Sub AnalyseZF(obj As GraphicsBlock)
        If TypeOf obj Is TextObjectBlock Then
            Dim textObj = CType(obj, TextObjectBlock)
            ' The key comes from the position before CreatTextBlock moves it; a text at (1234.6,
            ' 50.2) gets key "1235x50".
            Dim name As String = CInt(textObj.X) & "x" & CInt(textObj.Y)
            If bzTextCol.Contains(name) Then Exit Sub
            CreatTextBlock(textObj)
            CADChangeBase.Replaced(textObj)
            bzTextCol.Add(textObj, name)
        ElseIf TypeOf obj Is PolyLineBlock Then
            bzLineCol.Add(obj)
        End If

    End Sub
    ''' <summary>
    ''' Rewrites the text string through Replaced, measures its width as an italic Arial path at
    ''' size 200, moves the text point to the middle of a segment of that width along the text
    ''' angle, and gives the text that segment's rectangle.
    ''' </summary>
    Private Sub CreatTextBlock(ByRef textobj As TextObjectBlock)
        Dim si As New SizeF
        Dim rect As RectangleF
        Using path1 As New System.Drawing.Drawing2D.GraphicsPath
            Replaced(textobj.TextStr)
            Using family As New System.Drawing.FontFamily("arial")
                path1.AddString(textobj.TextStr, family, 2, 200,
                        New PointF(0, 0), StringFormat.GenericDefault)
            End Using
            rect = path1.GetBounds()
        End Using
        Dim pt1 As New PointDouble(textobj.X, textobj.Y)
        ' The segment starts at the original insertion point and runs along the text angle for the
        ' measured width.
        Dim pt2 As PointDouble = ComponentMath.GetExtendPt(pt1, textobj.Angle, rect.Width)
        Dim originPt As PointDouble = CADComponentMath.GetCenterPtByLine(pt1, pt2)
        textobj.X = originPt.X
        textobj.Y = originPt.Y
        Dim bzCB = LayerObjectClass.ConstructGraphy(pt1, pt2)
        CType(textobj, GraphicsBlock).DblMbr = bzCB.DblMbr
    End Sub
    ''' <summary>
    ''' Rewrites the literal sequence "\U+0084" and a fixed set of single characters into "%%"
    ''' codes, trimming the result at the later steps.
    ''' </summary>
    Private Shared Sub Replaced(ByRef str As String)
        str = str.Replace("\U+0084", "%%132")
        str = str.Replace(ChrW(&HE532), "%%132")
        str = str.Replace(ChrW(&HE533), "%%133")
        str = str.Replace(ChrW(&HE530), "%%132")
        str = str.Replace(ChrW(132), "%%132")
        str = str.Replace(ChrW(153), "%%132").Trim
        str = str.Replace(ChrW(130), "%%130").Trim
        str = str.Replace(ChrW(133), "%%133").Trim
    End Sub
    ''' <summary>
    ''' Collects label texts and polylines from the label layers, whole or, in box mode, only
    ''' elements whose rectangle from OverlayClass.GetMbrByAreaObj overlaps PickedBox.
    ''' </summary>
    Private Sub GetBZ(bn As Boolean)
        For i As Integer = 1 To ZFCol.Count
            Dim layerName As String = ZFCol.Item(i)
            If Not (AllLayerCol.Contains(layerName) AndAlso (AllLayerCol.Item(layerName) IsNot Nothing)) Then Continue For
            If Not bn Then
                Dim layerCol As Collection = Nothing
                If AllLayerCol.Count <> 0 AndAlso AllLayerCol.Contains(layerName) Then
                    layerCol = AllLayerCol.Item(layerName)
                End If
                If layerCol Is Nothing OrElse layerCol.Count = 0 Then
                    Continue For
                Else
                    For j As Integer = 1 To layerCol.Count
                        Dim graphic As GraphicsBlock = CADConvertClass.GetGraphyByElem(layerCol.Item(j))
                        If graphic Is Nothing Then
                            Continue For
                        Else
                            AnalyseZF(graphic)
                        End If
                    Next
                End If
            Else
                Dim layerCol As Collection = AllLayerCol.Item(layerName)
                If layerCol Is Nothing OrElse layerCol.Count = 0 Then
                    Continue For
                Else
                    For j As Integer = 1 To layerCol.Count
                        Dim obj As GraphicsBlock = CADConvertClass.GetGraphyByElem(layerCol.Item(j))
                        If obj Is Nothing Then Continue For
                        Dim dblMbr = OverlayClass.GetMbrByAreaObj(obj)
                        ' Elements that convert to nothing or have no rectangle are skipped.
                        If dblMbr Is Nothing Then Continue For
                        Dim line = Autodesk.Revit.DB.Line.CreateBound(PickedBox.Min, PickedBox.Max)
                        Dim dblmbr0 = CADConvertClass.GetGraphyByElem(line).DblMbr
                        If GraphicsMathLib.OverlayClass.IsMbrOver(dblMbr, dblmbr0) Then
                            AnalyseZF(obj)
                        Else
                            Continue For
                        End If
                    Next
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Must be called before the form loads or reloads: Load_listzf, Load_listzl and Change read
    ''' these collections.
    ''' </summary>
    Public Sub Init(ZFCol As Collection, ZLCol As Collection, AllLayerCol As Collection, CADGroupCol As Collection)
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
        Me.CADGroupCol = CADGroupCol
    End Sub
    ''' <summary>
    ''' Fills the label layer list box from ZFCol, which may be Nothing. When PublicMethod.EqualList
    ''' returns True for the new and stored lists, isNewForm is set and the stored list replaced.
    ''' </summary>
    Private Sub Load_listzf()
        ListZF.Items.Clear()
        Dim zfList0 As New List(Of String)
        If ZFCol IsNot Nothing Then
            For Each item As String In ZFCol
                ListZF.Items.Add(item)
                zfList0.Add(item)
            Next
        End If
        If PublicMethod.EqualList(zfList0, zfList) Then
            isNewForm = True
            zfList = zfList0
        End If
        ' With cbShow checked, raises code 3 so ChangeModel refreshes layer visibility.
        If cbShow.Checked = True Then
            FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
            FuncIxreVik.PubModule.m_RevitHandler.EventRaise(3)
        End If
    End Sub
    ''' <summary>
    ''' Same as Load_listzf for the line layers, using ZLCol and zLList.
    ''' </summary>
    Private Sub Load_listzl()
        ListZL.Items.Clear()
        Dim zlList0 As New List(Of String)
        If ZLCol IsNot Nothing Then
            For Each item As String In ZLCol
                ListZL.Items.Add(item)
                zlList0.Add(item)
            Next
        End If
        If PublicMethod.EqualList(zlList0, zLList) Then
            isNewForm = True
            zLList = zlList0
        End If
        If cbShow.Checked = True Then
            FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
            FuncIxreVik.PubModule.m_RevitHandler.EventRaise(3)
        End If
    End Sub
    ''' <summary>
    ''' Layer picking runs through m_Handler's events.
    ''' </summary>
    Private Sub BtnGetZF_Click(sender As Object, e As EventArgs) Handles BtnGetZF.Click
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.getZF)
    End Sub
    Private Sub BtnGetZL_Click(sender As Object, e As EventArgs) Handles BtnGetZL.Click
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.getZL)
    End Sub
    ''' <summary>
    ''' Deletes the selected layer from the list box and from the shared RevitDwgClass.ZFCol;
    ''' nothing happens without a selection.
    ''' </summary>
    Private Sub BtnDelZF_Click(sender As Object, e As EventArgs) Handles BtnDelZF.Click
        AnalogButton.AnalogButton.SetOk()
        If ListZF.SelectedIndex < 0 Then Exit Sub
        FuncIxreVik.PubModule.m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.delSelectItem)
        isNewForm = True
    End Sub
    Private Sub BtnDelZL_Click(sender As Object, e As EventArgs) Handles BtnDelZL.Click
        AnalogButton.AnalogButton.SetOk()
        If ListZL.SelectedIndex < 0 Then Exit Sub
        FuncIxreVik.PubModule.m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.delSelectItem)
        isNewForm = True
    End Sub
    ''' <summary>
    ''' Deletes all label layers from the list box and from RevitDwgClass.ZFCol.
    ''' </summary>
    Private Sub BtnDelZfAll_Click(sender As Object, e As EventArgs) Handles BtnDelZfAll.Click
        FuncIxreVik.PubModule.m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.delAllItem)
        isNewForm = True
    End Sub
    Private Sub BtnDelZLAll_Click(sender As Object, e As EventArgs) Handles BtnDelZLAll.Click
        FuncIxreVik.PubModule.m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.delAllItem)
        isNewForm = True
    End Sub
    ''' <summary>
    ''' Conversion is started through m_Handler's ductChange event.
    ''' </summary>
    Private Sub BtnChange_Click(sender As Object, e As EventArgs) Handles BtnChange.Click
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.ductChange)
    End Sub
    ''' <summary>
    ''' Raises code 2, which ChangeModel handles with its box-picking loop.
    ''' </summary>
    Private Sub BtnSelect_Click(sender As Object, e As EventArgs) Handles BtnSelect.Click
        AnalogButton.AnalogButton.SetOk()
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(2)
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        FuncIxreVik.PubModule.m_Handler.SetingClick(Me, SplitZong)
    End Sub

    ''' <summary>
    ''' Closing is cancelled while m_Handler reports an event running; otherwise the preview form
    ''' closes, settings are copied and code 5 stores them before formClose is raised.
    ''' </summary>
    Private Sub DuctChangeForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        AnalogButton.AnalogButton.SetOk()
        If FuncIxreVik.PubModule.m_Handler.IsEventRun() = True Then
            e.Cancel = True
            Exit Sub
        End If
        If Not changePreFrm Is Nothing Then
            If changePreFrm.IsDisposed = False Then
                changePreFrm.Close()
            End If
        End If
        CacheUIData()
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(5)
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.formClose)
    End Sub

    ''' <summary>
    ''' CreatDatabase must run before InitializeData, which reads stored settings through
    ''' DataSaveClass; InitializeData runs after the control defaults so stored values overwrite
    ''' them.
    ''' </summary>
    Private Sub DuctChangeForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CreatDatabase()
        FormReLoad()
        cbRed.Checked = True
        cmbAligning.Items.Add("底部对齐")
        cmbAligning.Items.Add("顶部对齐")
        cmbAligning.Items.Add("中心对齐")
        cmbAligning.SelectedIndex = 0
        InitializeData()
        FuncIxreVik.PubModule.m_Handler.SetingClick(Me, SplitZong)
    End Sub
    Private Sub txtMaxLen_Leave(sender As Object, e As EventArgs) Handles txtMaxLen.Leave
        ' A value rejected by NumberMatch is reset to 1000 and focus returns to the box.
        If Not RebarChange.InputTextDecideClass.NumberMatch(txtMaxLen.Text, 4, False, False) Then
            txtMaxLen.Text = 1000
            txtMaxLen.Focus()
        End If
    End Sub

    Private Sub txtMaxHeight_Leave(sender As Object, e As EventArgs) Handles txtMaxHeight.Leave
        ' A value rejected by NumberMatch is reset to 300.
        If Not RebarChange.InputTextDecideClass.NumberMatch(txtMaxHeight.Text, 4, False, False) Then
            txtMaxHeight.Text = 300
            txtMaxHeight.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Empty text or "0" resets to the default list; otherwise each entry split on the three
    ''' separators must be numeric without ".", "-" or "+", so "120,16.5" resets to the default.
    ''' </summary>
    Private Sub txtDefaultWidth_Leave(sender As Object, e As EventArgs) Handles txtDefaultWidth.Leave
        If String.IsNullOrEmpty(txtDefaultWidth.Text) OrElse txtDefaultWidth.Text = "0" Then
            MsgBox("请输入大于0的整数，设置为默认值", vbInformation, "错误信息")
            txtDefaultWidth.Text = "120,160,200,250,320,400,500,600,800,1000"
            txtDefaultWidth.Focus()
        End If
        txtDefaultWidth.Text = txtDefaultWidth.Text
        Dim strArr() = txtDefaultWidth.Text.Split(","c, "，"c, "、"c)
        For i = 0 To strArr.Length - 1
            If IsNumeric(strArr(i)) AndAlso Not strArr(i).Contains(".") AndAlso Not strArr(i).Contains("-") AndAlso Not strArr(i).Contains("+") Then
            Else
                MsgBox("输入的数据不是整数，设置为默认值", vbInformation, "错误信息")
                txtDefaultWidth.Text = "120,160,200,250,320,400,500,600,800,1000"
                txtDefaultWidth.Focus()
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Key presses are filtered by InputTextlimited with the PositiveInteger rule.
    ''' </summary>
    Private Sub txtMaxLen_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMaxLen.KeyPress
        RebarChange.InputTextDecideClass.InputTextlimited(e, RebarChange.InputTextDecideClass.InputType.PositiveInteger)
    End Sub
    Private Sub txtMaxHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMaxHeight.KeyPress
        RebarChange.InputTextDecideClass.InputTextlimited(e, RebarChange.InputTextDecideClass.InputType.PositiveInteger)
    End Sub
    Private Sub Panel2_Paint(sender As Object, e As PaintEventArgs) Handles Panel2.Paint
        ' Draws a gray frame inset by 2 pixels.
        e.Graphics.DrawRectangle(Pens.Gray, New System.Drawing.Rectangle(2, 2, Panel2.Width - 4, Panel2.Height - 4))
    End Sub

    Private Sub Panel2_MouseClick(sender As Object, e As MouseEventArgs) Handles Panel2.MouseClick
        ' Moving focus to BtnChange raises Leave on a focused text box, so its validation runs on
        ' a click on empty space.
        BtnChange.Select()
    End Sub
    Private Sub SplitZong_Panel1_MouseClick(sender As Object, e As MouseEventArgs) Handles SplitZong.Panel1.MouseClick
        BtnChange.Select()
    End Sub
    Private Sub TabControl1_MouseClick(sender As Object, e As MouseEventArgs) Handles TabControl1.MouseClick
        BtnChange.Select()
    End Sub

    Private Sub txtDefaultWidth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDefaultWidth.KeyPress
        RebarChange.InputTextDecideClass.InputTextlimited(e, RebarChange.InputTextDecideClass.InputType.PositiveIntegerSplit)
    End Sub

    Private Sub DuctChangeForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Change clears isClose, so this closes the form only after isClose has been set to True.
        If isClose = True Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Marks isDataChange when any of the three option text boxes reports Modified.
    ''' </summary>
    Private Sub JudegeTextChange()
        If txtDefaultWidth.Modified Then
            isDataChange = True
        End If
        If txtMaxHeight.Modified Then
            isDataChange = True
        End If
        If txtMaxLen.Modified Then
            isDataChange = True
        End If
    End Sub

    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        ' Toggling cbShow raises code 3 so ChangeModel refreshes layer visibility.
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(3)
    End Sub
    Public Shared ductCacheList As New List(Of Object)
    ''' <summary>
    ''' Handles the codes raised from this form: 2 runs the box-picking loop, 3 and 4 refresh layer
    ''' visibility, 5 writes settings to data storage; 1 does nothing.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel

        If CInt(obj) = 1 Then
        ElseIf CInt(obj) = 2 Then
            If Not FuncIxreVik.PubModule.m_Handler.IsViewChange(PubModule.m_doc.ActiveView) Then Exit Sub
            Dim isFirst As Boolean = True
            Dim Tag As Boolean = False
            ' DefaultWidth restarts from the width box, and each box appends more label widths to
            ' it.
            DefaultWidth = txtDefaultWidth.Text
            ' Boxes are picked until PickBox throws, for example when the user cancels. Any
            ' other exception is reported and nothing is converted.
            While True
                Dim isPicked As Boolean = False
                Try
                    Dim pickBox = RevitDwgClass.PickBox("")
                    isPicked = True
                    If Not pickBox Is Nothing Then
                        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then Continue While
                        PickedBox = pickBox
                        If ListZL.Items.Count = 0 Then
                            MsgBox("请先提取管线图层", vbInformation, "提示")
                            Continue While
                        Else
                            isPickBox = True
                            ' The collections are cleared for the first valid box only, so labels
                            ' and lines build up across all boxes.
                            If isFirst Then
                                ColClear()
                                isFirst = False
                            End If
                            GetBZ(True)
                            ChangeBz()
                            GetBzWideAndHegith()
                            If DefaultWidth IsNot Nothing Then
                                ' GetBzWideAndHegith re-checks every label kept from earlier boxes
                                ' and appends their widths again; Distinct drops those repeats.
                                Widths = DefaultWidth.Split(","c, "，"c, "、"c).Distinct.ToList
                                For Each Item In Widths
                                    If maxLen > Item Then
                                        Continue For
                                    Else
                                        maxLen = CDbl(Item)
                                    End If
                                Next
                            Else
                                For Each Item In txtDefaultWidth.Text.Split(","c, "，"c, "、"c).ToList
                                    If maxLen > Item Then
                                        Continue For
                                    Else
                                        maxLen = CDbl(Item)
                                    End If
                                Next
                            End If
                            Dim sortedLineDic As Dictionary(Of String, List(Of GraphicsBlock)) = SortLine(True)
                            GetZL2(sortedLineDic)
                            Tag = True
                        End If
                    End If
                Catch ex As Exception
                    If Not isPicked Then Exit While
                    Reminder(ex.Message.ToString() & ex.StackTrace())
                    Exit Sub
                End Try
            End While
            ' Only when at least one box was processed does Change run, in continuous mode, so the
            ' accumulated data is converted without being collected again.
            If Tag Then
                Change(True, True)

            End If

        ElseIf CInt(obj) = 3 OrElse CInt(obj) = 4 Then
            PublicMethod.LayerVisibleAndTagCreate(2, cbShow.Checked, False, Nothing, Nothing)
        ElseIf CInt(obj) = 5 Then
            ' Stores the settings CacheUIData copied while the form was closing; Revit requires an
            ' open transaction for the write.
            Dim tran = New Transaction(PubModule.m_doc, "保存数据")
            Try
                tran.Start()
                CacheUIDataInDataStorage()
                tran.Commit()
            Catch ex As Exception
                tran.RollBack()
                MsgBox(ex.StackTrace & ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Writes maxHeight, maxLength, aligning, isRed and then the width list, comma-joined; callers
    ''' start a transaction first.
    ''' </summary>
    Private Sub CacheUIDataInDataStorage()
        Dim cacheStr As String = DuctRuleSettingClass.maxHeight & "," & DuctRuleSettingClass.maxLength & "," & DuctRuleSettingClass.aligning & "," & DuctRuleSettingClass.isRed & "," & DuctRuleSettingClass.defaultWidth
        DataSaveClass.SetPropertyValue("风管转化设置", cacheStr)
    End Sub

    Public DuctRuleSettingClass As DuctRuleSetting

    ''' <summary>
    ''' Copies the five option controls into DuctRuleSettingClass; the text boxes must hold numbers
    ''' for CDbl.
    ''' </summary>
    Private Sub CacheUIData()
        DuctRuleSettingClass.maxHeight = CDbl(txtMaxHeight.Text)
        DuctRuleSettingClass.maxLength = CDbl(txtMaxLen.Text)
        DuctRuleSettingClass.aligning = cmbAligning.Text
        DuctRuleSettingClass.isRed = cbRed.Checked
        DuctRuleSettingClass.defaultWidth = txtDefaultWidth.Text
    End Sub

    ''' <summary>
    ''' Creates the storage object inside its own transaction; on failure it is rolled back,
    ''' DataSaveClass can stay Nothing and InitializeData then falls back to defaults.
    ''' </summary>
    Public Sub CreatDatabase()
        Dim tran = New Transaction(PubModule.m_doc, "生成数据集")
        Try
            tran.Start()
            DataSaveClass = New RevitLibIxreVik.DataSaveInDataStorage(PubModule.m_doc)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' With no stored string a default DuctRuleSetting is used and the controls keep their values;
    ''' otherwise the stored values are parsed and written into the controls.
    ''' </summary>
    Private Sub InitializeData()
        Dim cacheStr = If(DataSaveClass Is Nothing, "", DataSaveClass.GetProperValue("风管转化设置"))
        If cacheStr = "" Then
            DuctRuleSettingClass = New DuctRuleSetting
            Exit Sub
        Else
            ' The first four fields are fixed and everything from index 4 on is the width list:
            ' "300,1000,A,True,120,160" gives height 300, length 1000, alignment A, red True and
            ' widths "120,160". The string needs at least four fields before the widths.
            Dim lst = cacheStr.Split(","c).ToList
            Dim tempLst = lst.GetRange(4, lst.Count - 4)

            DuctRuleSettingClass = New DuctRuleSetting With {
                .maxHeight = CDbl(lst(0)),
                .maxLength = CDbl(lst(1)),
                .aligning = lst(2),
                .isRed = CBool(lst(3)),
                .defaultWidth = String.Join(",", tempLst)
                }
            If DuctRuleSettingClass.isRed Then
                cbRed.Checked = True
            Else
                cbRed.Checked = False
            End If
            txtMaxHeight.Text = DuctRuleSettingClass.maxHeight.ToString
            txtDefaultWidth.Text = DuctRuleSettingClass.defaultWidth.ToString
            txtMaxLen.Text = DuctRuleSettingClass.maxLength.ToString
            cmbAligning.Text = DuctRuleSettingClass.aligning.ToString
        End If
    End Sub
End Class
