' Collects CAD geometry from chosen drawing layers, reads wall settings from the form's controls,
' and turns both into Revit walls. Init stores the layer-name collections and the
' layer-to-elements table that the Get* methods read. ChangZD covers the whole drawing and
' PickBoxChange covers only a picked box; both gather edge lines, name texts with their leader
' graphics, and MCD-layer graphics. They group texts with graphics, load everything into a
' wallChangleClass, and pass it to ChangeWall, which runs the Revit transactions and reports
' results. Settings go through one '/'-separated string: InitializeData reads it on load,
' CacheUIDataToSql rebuilds it in strs on close, and ChangeModel(3) writes strs back.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports GraphicsMathLib
Imports FuncIxreVik
Imports RebarChange
Imports CadLib
Imports RevitLibIxreVik
Imports BaseControlLib.Progress

Public Class WallSetForm
    Implements BaseFormInterFace
    Implements IModelChangeUpdata

    ''' <summary>
    ''' Layer names whose texts become wall-name candidates and whose polylines become name leader
    ''' graphics; set only by Init.
    ''' </summary>
    Private ZFCol As Collection
    ''' <summary>
    ''' Layer names whose geometry becomes wall edge lines and arcs. ChangZD and PickBoxChange read
    ''' its Count with no null check, so Init must run before either of them.
    ''' </summary>
    Private ZLCol As Collection
    ''' <summary>
    ''' Filled from Init's MCDCol argument. GetMCDLines passes its layers' graphics on with no type
    ''' filter.
    ''' </summary>
    Private GJCol As Collection
    ''' <summary>
    ''' Keyed by layer name; each item is a Collection of drawing elements that
    ''' CADConvertClass.GetGraphyByElem turns into GraphicsBlock objects.
    ''' </summary>
    Private AllLayerCol As Collection
    ''' <summary>
    ''' Set only by PickBoxChange, before it calls the Get* methods with bn True; those read its Min
    ''' and Max corners.
    ''' </summary>
    Private PickedBox As Selection.PickedBox
    Private TagList As New List(Of IndependentTag)
    ''' <summary>
    ''' Replaced with a new empty list at the start of each conversion, filled through SetProper,
    ''' and shown in an InspectForm after ChangeWall if it is not empty.
    ''' </summary>
    Private mReFailList As New List(Of InspectClass)
    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "墙"
        End Get
    End Property
    ''' <summary>
    ''' Stores references to the caller's collections without copying them, so later changes the
    ''' caller makes to them are seen by the Get* methods.
    ''' </summary>
    Public Sub Init(ZFCol As Collection, ZLCol As Collection, MCDCol As Collection, AllLayerCol As Collection)
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.GJCol = MCDCol
        Me.AllLayerCol = AllLayerCol
    End Sub

    ''' <summary>
    ''' Fills the wall-name list box from RevitDwgClass.ZFCol, not from the ZFCol field. The box
    ''' stays empty when that collection is Nothing.
    ''' </summary>
    Private Sub Load_listzf()
        Me.ListWallName.Items.Clear()
        Dim strs As String
        If Not RevitDwgClass.ZFCol Is Nothing Then
            For Each strs In RevitDwgClass.ZFCol
                Me.ListWallName.Items.Add(strs)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same refill as Load_listzf, for the wall edge layer list from RevitDwgClass.ZLCol.
    ''' </summary>
    Private Sub Load_listWallLine()
        Me.ListWallLine.Items.Clear()
        Dim strs As String
        If Not RevitDwgClass.ZLCol Is Nothing Then
            For Each strs In RevitDwgClass.ZLCol
                Me.ListWallLine.Items.Add(strs)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same refill for the MCD layer list from RevitDwgClass.GJCol.
    ''' </summary>
    Private Sub Load_listmcd()
        Me.ListMCD.Items.Clear()
        Dim strs As String
        If Not RevitDwgClass.GJCol Is Nothing Then
            For Each strs In RevitDwgClass.GJCol
                Me.ListMCD.Items.Add(strs)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Holds the settings string under the key "墙转化设置". InitializeData reads it and ChangeModel(3)
    ''' writes it.
    ''' </summary>
    Public DataSaveClass As DataSaveInDataStorage

    ''' <summary>
    ''' The last settings string built by CacheUIDataToSql. ChangeModel(3) stores it, so it must be
    ''' rebuilt before that branch runs.
    ''' </summary>
    Public strs As String = ""
    ''' <summary>
    ''' Each id here is deleted at the start of ChangeWall's first transaction, and the list is then
    ''' cleared. A failed delete of one id is swallowed, so the others are still tried.
    ''' </summary>
    Public DelList As New List(Of ElementId)
    ''' <summary>
    ''' Registers this form as the handler's current wall form. It sets a WallType index before
    ''' InitializeData so the combo has a selection even if no stored setting exists. The lists and
    ''' layer display are refreshed before the saved values are applied.
    ''' </summary>
    Private Sub WallSetForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_Handler.m_FormType = FormType.Wall
        m_Handler.m_Form = Me
        WallType.SelectedIndex = 0
        FormReLoad()
        InitializeData()
        m_Handler.SetingClick(Me, Me.spt1)
    End Sub
    ''' <summary>
    ''' Restores the eight controls from the stored string, in the same field order CacheUIDataToSql
    ''' writes. Example: "100,120/1/abc/Q/1/500/50/5" gives widths "100,120", WallType index 1,
    ''' prefix "abc", identifier "Q", cbShow checked, then 500, 50 and 5.
    ''' </summary>
    Private Sub InitializeData()
        Dim FloorType As String
        FloorType = DataSaveClass.GetProperValue("墙转化设置")
        ' An empty stored value means nothing was saved yet, so the hard-coded defaults are used.
        If FloorType = "" Then
            txtQH.Text = "100,120,180,200,240,300,370"
            WallType.SelectedIndex = 0
            txtqz.Text = ""
            txbSBF.Text = "Q"
            cbShow.Checked = True
            txtQLT.Text = 500
            txtQMCLT.Text = 50
            txtQHWC.Text = 5
        Else
            ' A stored string with fewer than eight fields makes one of the list(n) reads below
            ' throw. A non-numeric field 1 or 4 makes CInt throw.
            Dim list As List(Of String) = FloorType.Split("/").ToList
            txtQH.Text = list(0)
            WallType.SelectedIndex = CInt(list(1))
            txtqz.Text = list(2)
            txbSBF.Text = list(3)
            If CInt(list(4)) = 0 Then
                cbShow.Checked = False
            Else
                cbShow.Checked = True
            End If
            txtQLT.Text = list(5)
            txtQMCLT.Text = list(6)
            txtQHWC.Text = list(7)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds strs first, so whatever reads it later sees the values on screen at close time.
    ''' </summary>
    Private Sub WallForm_FormClosed(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        CacheUIDataToSql()
        ' While the handler reports a running event, closing is cancelled. The user must close
        ' again after it finishes.
        If m_Handler.IsEventRun Then
            e.Cancel = True
            Exit Sub
        End If
        ' The handler is pointed at this form and then raised with 3, the same value ChangeModel
        ' treats as "save strs".
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(3)

        m_Handler.EventRaise(EnumButtonType.UpDateDataState)
    End Sub

    ''' <summary>
    ''' Builds the settings string. Its field order must stay in step with the indexes
    ''' InitializeData reads. With defaults and an empty prefix the result is
    ''' "100,120,180,200,240,300,370/0//Q/1/500/50/5"; the empty prefix still takes its own slot.
    ''' </summary>
    Private Sub CacheUIDataToSql()
        strs = txtQH.Text
        strs = strs & "/" & WallType.SelectedIndex
        ' Slashes are removed from the free-text prefix because a '/' here would add a field and
        ' shift every later index on reload.
        strs = strs & "/" & txtqz.Text.Replace("/", "")
        ' An empty identifier is stored as "Q", the same fallback GetWallNames uses, so a reload
        ' never restores an empty identifier box.
        If Not String.IsNullOrEmpty(txbSBF.Text) Then
            strs = strs & "/" & txbSBF.Text
        Else
            strs = strs & "/" & "Q"
        End If
        ' The checkbox is stored as "1" or "0" because InitializeData compares CInt of this field
        ' with 0.
        If cbShow.Checked Then
            strs = strs & "/" & "1"
        Else
            strs = strs & "/" & "0"
        End If
        strs = strs & "/" & txtQLT.Text
        strs = strs & "/" & txtQMCLT.Text
        strs = strs & "/" & txtQHWC.Text
    End Sub
    Private Sub BtnGet_Click(sender As Object, e As EventArgs) Handles BtnGet.Click
        m_Handler.EventRaise(EnumButtonType.GetWallLine)
    End Sub

    ''' <summary>
    ''' SetOk runs before the selection check, so it runs even when nothing is selected and no
    ''' delete happens.
    ''' </summary>
    Private Sub BtnDelZF_Click(sender As Object, e As EventArgs) Handles BtnDelZF.Click
        AnalogButton.AnalogButton.SetOk()
        If ListWallLine.SelectedIndex < 0 Then Return
        ' The wall edge layer list is deleted through the same DelZFCol button type that the other
        ' two single-item deletes use.
        m_Handler.deleteListBox(ListWallLine, RevitDwgClass.ZLCol, EnumButtonType.DelZFCol)
    End Sub
    Private Sub BtnGetQ_Click(sender As Object, e As EventArgs) Handles BtnGetQ.Click
        m_Handler.EventRaise(EnumButtonType.GetMCD)
    End Sub

    Private Sub BtnDelQ_Click(sender As Object, e As EventArgs) Handles BtnDelQ.Click
        AnalogButton.AnalogButton.SetOk()
        If ListMCD.SelectedIndex < 0 Then Return
        m_Handler.deleteListBox(ListMCD, RevitDwgClass.GJCol, EnumButtonType.DelZFCol)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        m_Handler.SetingClick(Me, Me.spt1)
    End Sub

    Private Sub BtnChange_Click(sender As Object, e As EventArgs) Handles BtnChange.Click
        m_Handler.EventRaise(EnumButtonType.ClickButtonChangZD)
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btnCX.Click
        m_Handler.EventRaise(EnumButtonType.PickBoxWall)
    End Sub
    Private Sub btnDelZFAll_Click(sender As Object, e As EventArgs) Handles btnDelZFAll.Click
        m_Handler.deleteListBox(ListWallLine, RevitDwgClass.ZLCol, EnumButtonType.DelALLZFCol)
    End Sub
    ''' <summary>
    ''' Copies the list box, its backing collection and the button type onto the handler's DelBtn
    ''' and m_ButtonType before raising m_ExEvent, so they are in place when the event is handled.
    ''' </summary>
    Private Sub deleteListBox(ByVal ListBox As System.Windows.Forms.ListBox, ByVal objCol As Collection, btnType As EnumButtonType)

        m_Handler.DelBtn.ListBox = ListBox
        m_Handler.DelBtn.objCol = objCol
        m_Handler.m_ButtonType = btnType
        m_ExEvent.Raise()

    End Sub
    Private Sub btnDelMCDAll_Click(sender As Object, e As EventArgs) Handles btnDelMCDAll.Click
        m_Handler.deleteListBox(ListMCD, RevitDwgClass.GJCol, EnumButtonType.DelALLZFCol)
    End Sub
    Private Sub TextBox1_Leave(sender As Object, e As EventArgs)
        If Not IsNumeric(txtQLT.Text) Then
            MsgBox("输入的数据不是数字，设置为默认值", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "错误信息")
            txtQLT.Text = 200
            Return
        End If
    End Sub
    ''' <summary>
    ''' Fills WallNames with texts that contain any identifier from txbSBF, and WallNameLiensCol
    ''' with every polyline, from the layers in ZFCol. With bn True only graphics whose bounding
    ''' rectangle IsMbrOver reports against the picked box are kept. Other graphic types are
    ''' ignored.
    ''' </summary>
    Friend Sub GetWallNames(ByRef WallNames As Collection, ByRef WallNameLiensCol As Collection, ByVal bn As Boolean)
        ' Nothing is added when there are no name layers; both output collections stay as the
        ' caller passed them.
        If ZFCol Is Nothing OrElse ZFCol.Count = 0 Then Return
        Dim sbfArr(), GJName As String
        ' Identifiers are split on commas with empty entries dropped, so "Q,,JQ" gives two
        ' identifiers, Q and JQ.
        If Not String.IsNullOrEmpty(txbSBF.Text) Then
            sbfArr = txbSBF.Text.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
        Else
            ReDim sbfArr(0)
            sbfArr(0) = "Q"
        End If

        ' The two branches differ only in the bounding-rectangle test against PickedBox.
        If bn = False Then
            Dim Num As Integer = ZFCol.Count
            For index As Integer = 1 To Num
                GJName = ZFCol.Item(index)
                ' Layers absent from AllLayerCol, or mapped to Nothing, are skipped instead of
                ' raising on Item.
                If Not AllLayerCol.Contains(GJName) OrElse AllLayerCol.Item(GJName) Is Nothing Then Continue For
                Dim col As Collection = AllLayerCol.Item(GJName)
                If col Is Nothing OrElse col.Count = 0 Then Continue For
                Dim countnum As Integer = col.Count
                For index2 As Integer = 1 To countnum
                    Dim graph As GraphicsBlock = CADConvertClass.GetGraphyByElem(col.Item(index2))
                    If graph Is Nothing Then Continue For
                    If TypeOf graph Is TextObjectBlock Then
                        Dim txt As String = CType(graph, TextObjectBlock).TextStr
                        ' Exit For stops after the first identifier match, so each text is added
                        ' once. With identifiers Q and JQ, the text "JQ2" matches Q first and is
                        ' added a single time.
                        For Each s In sbfArr
                            If txt.Contains(s) Then
                                WallNames.Add(graph)
                                Exit For
                            End If
                        Next

                    ElseIf TypeOf graph Is PolyLineBlock Then
                        ' Polylines are kept whatever their position relative to any text; pairing
                        ' them with names is left to UnionGraphyClass in the callers.
                        WallNameLiensCol.Add(graph)
                    End If
                Next
            Next
        Else

            ' The box diagonal from Min to Max is turned into a line so the converter can give its
            ' bounding rectangle. PickBoxChange rejects boxes whose diagonal is under 1 before
            ' PickedBox is set.
            Dim line1 As Line = Line.CreateBound(PickedBox.Min, PickedBox.Max)

            Dim pickBoxmbr As MBRDoubleVar = CADConvertClass.GetGraphyByElem(line1).DblMbr

            Dim Num As Integer = ZFCol.Count
            For index As Integer = 1 To Num
                GJName = ZFCol.Item(index)
                If Not AllLayerCol.Contains(GJName) OrElse AllLayerCol.Item(GJName) Is Nothing Then Continue For
                Dim col As Collection = AllLayerCol.Item(GJName)
                If col Is Nothing OrElse col.Count = 0 Then Continue For
                Dim countnum As Integer = col.Count
                For index2 As Integer = 1 To countnum
                    Dim graph As GraphicsBlock = CADConvertClass.GetGraphyByElem(col.Item(index2))
                    If graph Is Nothing Then Continue For

                    Dim mbr = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(graph)
                    If GraphicsMathLib.OverlayClass.IsMbrOver(mbr, pickBoxmbr) Then
                        If TypeOf graph Is TextObjectBlock Then
                            Dim txt As String = CType(graph, TextObjectBlock).TextStr
                            For Each s In sbfArr
                                If txt.Contains(s) Then
                                    WallNames.Add(graph)
                                    Exit For
                                End If
                            Next
                        ElseIf TypeOf graph Is PolyLineBlock Then
                            WallNameLiensCol.Add(graph)
                        End If
                    End If

                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' Turns every graphic on the ZLCol layers into line segments (lines) and arcs (arcs) through
    ''' GraphicsAdd. With bn True it keeps only graphics whose bounding rectangle IsMbrOver reports
    ''' against PickedBox.
    ''' </summary>
    Friend Sub GetWallLines(ByRef lines As List(Of LineShape), ByRef arcs As Collection, ByVal bn As Boolean)
        If ZLCol Is Nothing OrElse ZLCol.Count = 0 Then Return
        Dim GJName As String

        If bn = False Then
            Dim Num As Integer = ZLCol.Count
            For index As Integer = 1 To Num
                GJName = ZLCol.Item(index)
                ' Each name in ZLCol must be a key of AllLayerCol: there is no Contains check
                ' here, and Collection.Item with an absent key throws.
                Dim col As Collection = AllLayerCol.Item(GJName)

                If col Is Nothing OrElse col.Count = 0 Then Continue For
                Dim countnum As Integer = col.Count
                For index2 As Integer = 1 To countnum
                    Dim graph As GraphicsBlock = CADConvertClass.GetGraphyByElem(col.Item(index2))
                    If graph Is Nothing Then Continue For
                    GraphicsAdd(graph, lines, arcs)
                Next
            Next
        Else

            Dim lin As Line = Line.CreateBound(PickedBox.Min, PickedBox.Max)

            Dim pickBoxmbr As MBRDoubleVar = CADConvertClass.GetGraphyByElem(lin).DblMbr

            Dim Num As Integer = ZLCol.Count
            For index As Integer = 1 To Num
                GJName = ZLCol.Item(index)
                Dim col As Collection = AllLayerCol.Item(GJName)

                If col Is Nothing OrElse col.Count = 0 Then Continue For
                Dim countnum As Integer = col.Count
                For index2 As Integer = 1 To countnum
                    Dim graph As GraphicsBlock = CADConvertClass.GetGraphyByElem(col.Item(index2))
                    If graph Is Nothing Then Continue For

                    Dim mbr = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(graph)
                    If GraphicsMathLib.OverlayClass.IsMbrOver(mbr, pickBoxmbr) Then
                        GraphicsAdd(graph, lines, arcs)
                    End If

                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Breaks one graphic into primitives and appends them to the caller's lists. Types other than
    ''' polyline, arc and union add nothing.
    ''' </summary>
    Private Sub GraphicsAdd(obj As GraphicsBlock, ByRef lines As List(Of LineShape), ByRef arcs As Collection)

        If TypeOf obj Is PolyLineBlock Then
            ' Each pair of consecutive vertices of the polyline becomes a line.
            Dim pl As PolyLineBlock = CType(obj, PolyLineBlock)
            ' A polyline with n vertices gives n-1 segments; with one vertex or none the loop
            ' bound is below zero and nothing is added.
            For i As Integer = 0 To pl.ps.Count - 2
                Dim l As New LineShape
                l.Pt1 = pl.ps(i)
                l.pt2 = pl.ps(i + 1)
                lines.Add(l)
            Next
        ElseIf TypeOf obj Is ArcBlock Then
            Dim c As New ArcShape
            ' Centre and radius are both taken from the arc's bounding rectangle through
            ' ComponentMath.
            c.OriginPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            c.Radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            ' The angles are negated modulo 360 and swapped. An arc from 30 to 90 becomes 270 to
            ' 330: the same sweep mirrored about the horizontal axis, with start still below end.
            c.StartAngle = 360 - CType(obj, ArcBlock).EndAng
            c.EndAngle = 360 - CType(obj, ArcBlock).StartAng
            arcs.Add(c)
        ElseIf TypeOf obj Is UnionBlock Then
            ' Union members are walked from 1 by Collection indexing and fed back into
            ' GraphicsAdd, so nested unions are flattened to any depth.
            Dim Num As Integer = CType(obj, UnionBlock).data.Count
            For index As Integer = 1 To Num
                GraphicsAdd(CType(obj, UnionBlock).data.Item(index), lines, arcs)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds every graphic on the GJCol layers to mcdCol, optionally limited to those whose bounding
    ''' rectangle IsMbrOver reports against PickedBox. As in GetWallLines, every layer name must be
    ''' a key of AllLayerCol.
    ''' </summary>
    Friend Sub GetMCDLines(ByRef mcdCol As Collection, ByVal bn As Boolean)
        If GJCol Is Nothing OrElse GJCol.Count = 0 Then Return
        Dim GJName As String
        Dim cols As New Collection

        If bn = False Then
            Dim Num As Integer = GJCol.Count

            For index As Integer = 1 To Num
                GJName = GJCol.Item(index)
                Dim col As Collection = AllLayerCol.Item(GJName)

                If col Is Nothing OrElse col.Count = 0 Then Continue For
                Dim countnum As Integer = col.Count
                For index2 As Integer = 1 To countnum

                    Dim graph As GraphicsBlock = CADConvertClass.GetGraphyByElem(col.Item(index2))

                    If graph Is Nothing Then Continue For

                    mcdCol.Add(graph)
                Next
            Next

        Else

            Dim line1 As Line = Line.CreateBound(PickedBox.Min, PickedBox.Max)

            Dim pickBoxmbr As MBRDoubleVar = CADConvertClass.GetGraphyByElem(line1).DblMbr

            Dim Num As Integer = GJCol.Count

            For index As Integer = 1 To Num
                GJName = GJCol.Item(index)
                Dim col As Collection = AllLayerCol.Item(GJName)

                If col Is Nothing OrElse col.Count = 0 Then Continue For
                Dim countnum As Integer = col.Count

                For index2 As Integer = 1 To countnum

                    Dim graph As GraphicsBlock = CADConvertClass.GetGraphyByElem(col.Item(index2))

                    If graph Is Nothing Then Continue For

                    Dim mbr = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(graph)

                    If GraphicsMathLib.OverlayClass.IsMbrOver(mbr, pickBoxmbr) Then
                        mcdCol.Add(graph)
                    End If

                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Adds each comma-separated width from txtQH as a string, using the same string as the key.
    ''' The Contains check skips repeats, so "200,240,200" adds "200" and "240" only. A second call
    ''' on the same collection, as ChangeWall makes, adds only widths typed in since the first call.
    ''' </summary>
    Friend Sub GetWallWideCol(ByRef wallWideCol As Collection)
        Dim strs() As String = txtQH.Text.Split(",")
        Dim Num As Integer = strs.Length - 1
        For index As Integer = 0 To Num
            If wallWideCol.Contains(strs(index)) Then Continue For
            wallWideCol.Add(strs(index), strs(index))
        Next
    End Sub

    ''' <summary>
    ''' Inserts value into an ascending numeric list box. It returns False when value equals an
    ''' existing item. Example: with 100 and 200 in the box, 150 goes to index 1, 50 to the front,
    ''' 300 to the end, and 200 returns False. Items must convert with CDbl.
    ''' </summary>
    Private Function InsertListBox(ByRef listBox As System.Windows.Forms.ListBox, value As Double) As Boolean
        If listBox.Items.Count = 0 Then
            listBox.Items.Add(value)
            Return True
        Else
            If value < CDbl(listBox.Items.Item(0)) Then
                listBox.Items.Insert(0, value)
                Return True
            End If
            If value > CDbl(listBox.Items.Item(listBox.Items.Count - 1)) Then
                listBox.Items.Add(value)
                Return True
            End If
            Dim Num As Integer = listBox.Items.Count - 2
            For index As Integer = 0 To Num
                Dim itemValue1 As Double = CDbl(listBox.Items.Item(index))
                Dim itemValue2 As Double = CDbl(listBox.Items.Item(index + 1))

                If value > itemValue1 And value < itemValue2 Then
                    listBox.Items.Insert(index + 1, value)
                    Return True
                End If
            Next
            Return False
        End If
    End Function

    ''' <summary>
    ''' Converts the whole drawing. It returns False without changes when no edge layers exist or
    ''' the next level is at the current level's elevation. Past those checks it always calls
    ''' ChangeWall and returns True.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        If Me.ZLCol.Count = 0 Then
            MsgBox("请先提取边线图层。", vbInformation + vbOKOnly, "提示")
            Return False
        End If
        ' The level is resolved from the active view's level. If no level above exists, upLevel is
        ' Nothing and the height check is skipped.
        Dim levelNow As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)

        Dim upLevel As Level = wallChangleClass.GetNextFloorLevel(m_doc, levelNow)

        If Not upLevel Is Nothing AndAlso upLevel.Elevation - levelNow.Elevation = 0 Then
            MsgBox("层高有误，请先设置层高。", vbInformation + vbOKOnly, "提示")
            Return False
        End If

        Dim lines As New List(Of LineShape)

        Dim ZLCols As New Collection
        Dim GJCols As New Collection
        Dim wallWideCol As New Collection
        Dim wallNames As New Collection
        Dim wallNameLiensCol As New Collection

        mReFailList = New List(Of InspectClass)

        MarqueeProgress.Start()
        MarqueeProgress.SetTipInfo("正在分析墙线")
        Dim wallChangle As New wallChangleClass
        Try
            ' The edge-layer arcs go into ZLCols, which is later passed to SetProper beside the
            ' line list.
            GetWallLines(lines, ZLCols, False)

            GetWallWideCol(wallWideCol)

            GetWallNames(wallNames, wallNameLiensCol, False)

            ' The name texts pass through CADCommTextClass.DeleteTextBySamePoint before grouping.
            CADCommTextClass.DeleteTextBySamePoint(wallNames)

            GetMCDLines(GJCols, False)

            Dim textList As New List(Of TextObjectBlock)

            ' Casting to TextObjectBlock holds because GetWallNames only adds text blocks to
            ' wallNames.
            For Each text As TextObjectBlock In wallNames
                textList.Add(text)
            Next

            Dim graphList As New List(Of GraphicsBlock)

            For Each graph As GraphicsBlock In wallNameLiensCol
                graphList.Add(graph)
            Next

            ' UnionGraphyClass is loaded with the texts and leader graphics, and its grouped
            ' output and text list are read right after.
            UnionGraphyClass.Init(textList, graphList)


            Dim unionGraphys As List(Of UnionGraphyClass.GraphicsGroupClass) = UnionGraphyClass.UnionTextAndGraphy(400, False, False, False, False, False, True)

            ' wallNames is rebuilt from UnionGraphyClass.GetAllTexts and filtered again by the
            ' same identifiers, so only grouped texts that still match are passed on.
            wallNames.Clear()
            Dim sbfArr() As String

            If Not String.IsNullOrEmpty(txbSBF.Text) Then
                sbfArr = txbSBF.Text.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Else
                ReDim sbfArr(0)
                sbfArr(0) = "Q"
            End If
            For Each txt As TextObjectBlock In UnionGraphyClass.GetAllTexts
                Dim txtStr As String = txt.TextStr
                For Each s In sbfArr
                    If txtStr.Contains(s) Then
                        wallNames.Add(txt)
                        Exit For
                    End If
                Next

            Next


            ' The numeric settings are passed as raw text box strings; wallChangleClass receives
            ' them unparsed.
            wallChangle.SetProper(Me.WallType.Text, txtqz.Text, "", txtQHWC.Text, txtQLT.Text, txtQMCLT.Text, wallWideCol, wallNames, lines, ZLCols, GJCols, unionGraphys, mReFailList)
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
        End Try
        ' ChangeWall runs after the Try block whether or not analysis threw, with whatever state
        ' wallChangle reached.
        MarqueeProgress.close()
        ChangeWall(wallChangle, wallWideCol, False)
        Return True
    End Function

    ''' <summary>
    ''' Runs the conversion in one transaction, then clean-up in a second one only when Wchangle
    ''' reports success. It then shows a count and time, and opens an InspectForm for recorded
    ''' failures. The bn flag passes through to DeleteInstanceByIntersects. It returns True in every
    ''' path.
    ''' </summary>
    Function ChangeWall(changle As wallChangleClass, ByRef wallWideCol As Collection, bn As Boolean) As Boolean
        Dim tStarChange As DateTime = DateTime.Now
        Dim ComponentNum As Integer = 0

        ' Widths are read again here because PickBoxChange and ChangZD may have received a
        ' wall-width collection before the text box changed. The refreshed set is given to
        ' UpdateWidthcol.
        GetWallWideCol(wallWideCol)

        changle.UpdateWidthcol(wallWideCol)

        Dim trans As New Transaction(m_doc, "Import CAD")
        AZFMRevit.FMPublicBLL.NoShowErrorOrWarning(trans, m_doc)
        Dim flag As Boolean = False
        Dim tEndCreate As DateTime = DateTime.Now
        Try
            trans.Start()

            ' Each delete has its own Try, so one id that fails does not keep the later ids from
            ' being deleted.
            If DelList IsNot Nothing AndAlso DelList.Count > 0 Then
                For Each id As ElementId In DelList
                    Try
                        m_doc.Delete(id)
                    Catch ex As Exception

                    End Try
                Next
                DelList.Clear()
            End If

            flag = changle.Wchangle(tEndCreate)

            ComponentNum = changle.GetComponentNum
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
        Finally
            ' Commit sits in Finally, so work done before an exception in Wchangle is still
            ' committed.
            trans.Commit()
        End Try

        ' Overlap removal, wall-to-column processing and tagging run only when Wchangle returned
        ' True.
        If flag Then
            Dim V3D As View3D = RevitClass.Create3DView(m_doc, "临时三维视图")
            Try
                trans.Start()
                RevitCPUClass.SetModelAnalysis(wallChangleClass.succeedElemList)

                ' 50 / 304.8 converts 50 mm into feet, the Revit internal length unit; 304.8 mm
                ' make one foot.
                RevitCPUClass.DeleteInstanceByIntersects(m_doc, wallChangleClass.succeedElemList, V3D, 50 / 304.8, bn) '删重叠构建

                ' WallToColumn opens a SubTransaction, so it has to be called while trans is
                ' started, as here.
                WallToColumn(V3D, wallChangleClass.succeedElemList)
                If V3D IsNot Nothing Then m_doc.Delete(V3D.Id)
            Catch ex As Exception
                ' On failure the partial clean-up is rolled back. The transaction is restarted
                ' only to delete the temporary 3D view, and Finally commits that deletion.
                If trans.GetStatus() = TransactionStatus.Started Then trans.RollBack()
                trans.Start()
                If V3D IsNot Nothing Then m_doc.Delete(V3D.Id)
                Me.Focus()
                TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
            Finally
                trans.Commit()
            End Try


            ' Display value 3 is used for tagging the succeeded elements, with cbShow deciding
            ' visibility.
            LayerVisibleAndTagCreate(3, cbShow.Checked, False, New String() {"墙"}.ToList, wallChangleClass.succeedElemList)

            Dim tMarkEnd As DateTime = DateTime.Now
            Dim tpsube As TimeSpan = tEndCreate.Subtract(tStarChange)
            ' The reported time runs from tEndCreate to tMarkEnd; tpsube is computed but not
            ' shown. A 75-second span prints as 0时1分15秒.
            Dim tpsubeMark As TimeSpan = tMarkEnd.Subtract(tEndCreate)
            Me.Focus()

            TaskDialog.Show("提示", "成功识别" & ComponentNum.ToString & "个墙" & vbCrLf & "生成时间：" & tpsubeMark.Hours.ToString & "时" & tpsubeMark.Minutes.ToString & "分" & tpsubeMark.Seconds.ToString & "秒")

            If mReFailList Is Nothing OrElse mReFailList.Count = 0 Then
                Return True
            End If

            ' OpenForms is looked up by form name, so an already open InspectForm is brought
            ' forward and normalised instead of opening a second one.
            Dim form As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms.Item("InspectForm")
            If form Is Nothing OrElse form.IsDisposed Then
                Dim type As String = Nothing
                ' Only WallType indexes 0 and 1 map to a type label; any other index leaves type
                ' as Nothing.
                If WallType.SelectedIndex = 0 Then
                    type = "建筑墙"
                ElseIf WallType.SelectedIndex = 1 Then
                    type = "结构墙"
                End If
                Dim locForm As New InspectForm
                locForm.Init(mReFailList, type)
                ' The new form is shown only if Init found errors in mReFailList.
                If locForm.IsExistErr Then
                    m_RevitHandler.mIObj = locForm
                    Dim ptr As System.IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
                    ' The form is shown modeless, owned by the host process's main window handle.
                    locForm.Show(System.Windows.Forms.Control.FromHandle(ptr))
                End If
            Else
                form.Activate()
                form.WindowState = System.Windows.Forms.FormWindowState.Normal

            End If

        End If
        AnalogButton.AnalogButton.SetOk()
        Return True
    End Function

    Public Sub New()


        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    ''' <summary>
    ''' Refills the three layer lists from RevitDwgClass, then raises the display event 2 with this
    ''' form as the target, the same call cbShow_CheckedChanged makes.
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_listzf()
        Load_listWallLine()
        Load_listmcd()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub

    ''' <summary>
    ''' Merges parallel, overlapping segments into one. For each l1 it scans the later segments.
    ''' When one of l1's ends lies on l2 and the other does not, it moves that end to l2's far
    ''' endpoint and removes l2. Example: l1 (0,0)-(10,0) and l2 (8,0)-(15,0) become l1
    ''' (0,0)-(15,0).
    ''' </summary>
    Friend Sub MergerTwoLine(ByRef lines As List(Of LineShape), Optional Precision As Double = 1)
        For index1 As Integer = 0 To lines.Count - 1
            Dim index2 As Integer = index1 + 1
            Dim l1 As LineShape = lines.Item(index1)
            ' A While loop is used because RemoveAt shifts the next segment into index2, which
            ' must then be checked again without advancing.
            While (index2 < lines.Count)
                Dim l2 As LineShape = lines.Item(index2)
                If ComponentMath.IsParallel(l1.Pt1, l1.pt2, l2.Pt1, l2.pt2) Then
                    ' Only l2.Pt1's distance from l1's line is checked against Precision; a larger
                    ' offset means separate parallel lines, so l2 is skipped.
                    If ComponentMath.GetPtToLine(l1.Pt1, l1.pt2, l2.Pt1) > Precision Then
                        index2 += 1
                        Continue While
                    End If
                    If ComponentMath.IsOnSect(l1.pt2, l2.Pt1, l2.pt2) AndAlso Not ComponentMath.IsOnSect(l1.Pt1, l2.Pt1, l2.pt2) Then
                        ' When both of l2's endpoints lie on l1, l2 does not extend l1 here, so it
                        ' is kept and the scan moves on.
                        If ComponentMath.IsOnSect(l2.pt2, l1.Pt1, l1.pt2) AndAlso ComponentMath.IsOnSect(l2.Pt1, l1.Pt1, l1.pt2) Then
                            index2 += 1
                            Continue While
                        End If
                        If ComponentMath.IsOnSect(l2.pt2, l1.Pt1, l1.pt2) Then
                            l1.pt2 = l2.Pt1
                            ' The changed l1 is written back into the list so later comparisons
                            ' and the caller see the extended segment.
                            lines.Item(index1) = l1
                            lines.RemoveAt(index2)

                        ElseIf ComponentMath.IsOnSect(l2.Pt1, l1.Pt1, l1.pt2) Then
                            l1.pt2 = l2.pt2
                            lines.Item(index1) = l1
                            lines.RemoveAt(index2)
                        End If
                        Continue While
                    ElseIf ComponentMath.IsOnSect(l1.Pt1, l2.Pt1, l2.pt2) AndAlso Not ComponentMath.IsOnSect(l1.pt2, l2.Pt1, l2.pt2) Then
                        ' Mirror case of the branch above: l1.Pt1 lies on l2 while l1.pt2 does
                        ' not, so Pt1 is moved outward to l2's endpoint off l1.
                        If ComponentMath.IsOnSect(l2.pt2, l1.Pt1, l1.pt2) AndAlso ComponentMath.IsOnSect(l2.Pt1, l1.Pt1, l1.pt2) Then
                            index2 += 1
                            Continue While
                        End If
                        If ComponentMath.IsOnSect(l2.pt2, l1.Pt1, l1.pt2) Then
                            l1.Pt1 = l2.Pt1
                            lines.Item(index1) = l1
                            lines.RemoveAt(index2)

                        ElseIf ComponentMath.IsOnSect(l2.Pt1, l1.Pt1, l1.pt2) Then
                            l1.Pt1 = l2.pt2
                            lines.Item(index1) = l1
                            lines.RemoveAt(index2)
                        End If
                        Continue While

                    End If
                End If
                index2 += 1
            End While
        Next

    End Sub
    ''' <summary>
    ''' Converts only what lies in a picked box, with the same level checks as ChangZD. It returns
    ''' silently for a box whose diagonal is under 1, before PickedBox is replaced, so the stored
    ''' box never gets that small.
    ''' </summary>
    Public Sub PickBoxChange(pickBox As Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
        If Me.ZLCol.Count = 0 Then
            MsgBox("请先提取边线图层。", vbInformation + vbOKOnly, "提示")
            Return
        End If
        Dim levelNow As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim upLevel As Level = wallChangleClass.GetNextFloorLevel(m_doc, levelNow)
        If Not upLevel Is Nothing AndAlso upLevel.Elevation - levelNow.Elevation = 0 Then
            MsgBox("层高有误，请先设置层高。", vbInformation + vbOKOnly, "提示")
            Return
        End If
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then Return
        ' PickedBox must be set before the Get* calls below, since their bn True branches read it.
        Me.PickedBox = pickBox
        Dim lines As New List(Of LineShape)
        Dim ZLCols As New Collection
        Dim GJCols As New Collection
        Dim wallWideCol As New Collection
        Dim wallNames As New Collection
        Dim wallNameLiensCol As New Collection

        mReFailList = New List(Of InspectClass)
        Dim Count As Integer = 0
        MarqueeProgress.Start()
        Dim trans As New Transaction(m_doc, "Import CAD")
        MarqueeProgress.SetTipInfo("正在分析墙线")
        Dim wallChangle As New wallChangleClass
        Try
            GetWallLines(lines, ZLCols, True)
            GetWallWideCol(wallWideCol)
            GetWallNames(wallNames, wallNameLiensCol, True)
            CADCommTextClass.DeleteTextBySamePoint(wallNames)
            GetMCDLines(GJCols, True)

            Dim textList As New List(Of TextObjectBlock)

            For Each text As TextObjectBlock In wallNames
                textList.Add(text)
            Next

            Dim graphList As New List(Of GraphicsBlock)

            For Each graph As GraphicsBlock In wallNameLiensCol
                graphList.Add(graph)
            Next

            UnionGraphyClass.Init(textList, graphList)

            Dim unionGraphys As List(Of UnionGraphyClass.GraphicsGroupClass) = UnionGraphyClass.UnionTextAndGraphy(400, False, False, False, False, False, True)

            wallNames.Clear()
            Dim sbfArr() As String

            If Not String.IsNullOrEmpty(txbSBF.Text) Then
                sbfArr = txbSBF.Text.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Else
                ReDim sbfArr(0)
                sbfArr(0) = "Q"
            End If

            For Each txt As TextObjectBlock In UnionGraphyClass.GetAllTexts
                Dim txtStr As String = txt.TextStr
                For Each s In sbfArr
                    If txtStr.Contains(s) Then
                        wallNames.Add(txt)
                        Exit For
                    End If
                Next
            Next

            wallChangle.SetProper(Me.WallType.Text, txtqz.Text, "", txtQHWC.Text, txtQLT.Text, txtQMCLT.Text, wallWideCol, wallNames, lines, ZLCols, GJCols, unionGraphys, mReFailList)
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString & ex.StackTrace)
        End Try
        MarqueeProgress.close()
        ' Passes True so the overlap clean-up in ChangeWall runs with the pick-box setting.
        ChangeWall(wallChangle, wallWideCol, True)
    End Sub

    ''' <summary>
    ''' Collects the column and structural column instances in the active view, then for each one
    ''' finds walls from ElemList through GetBeamsOrWall and hands them to BeamOrWallToColumn. It
    ''' does nothing without a 3D view.
    ''' </summary>
    Public Sub WallToColumn(V3D As View3D, ElemList As List(Of Element))
        If V3D Is Nothing Then Return
        Dim calptop As SubTransaction = New SubTransaction(m_doc)
        calptop.Start()
        ' Reveal-hidden mode is switched on inside a SubTransaction only while the collectors run.
        ' The rollback undoes the view change and keeps the collected element lists.
        m_doc.ActiveView.EnableRevealHiddenMode()

        Dim FamEc As List(Of Element) = (New FilteredElementCollector(m_doc, m_doc.ActiveView.Id)).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_Columns).ToList
        Dim StructuresColEc As List(Of Element) = (New FilteredElementCollector(m_doc, m_doc.ActiveView.Id)).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns).ToList
        FamEc.AddRange(StructuresColEc)


        calptop.RollBack()

        For Each elem As Element In FamEc
            ' 0.5 / 304.8 is 0.5 mm in feet, the distance passed both to the wall search and to
            ' BeamOrWallToColumn.
            Dim BeamOrWallList As List(Of IList(Of Element)) = newRebarClass.GetBeamsOrWall(m_doc, elem, ElemList, V3D, 0.5 / 304.8, "Wall")
            newRebarClass.BeamOrWallToColumn(m_doc, BeamOrWallList, elem, 0.5 / 304.8)
        Next
    End Sub

    ''' <summary>
    ''' Point picks have no effect on this form; the body is empty.
    ''' </summary>
    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
    End Sub

    ''' <summary>
    ''' Asks the handler to pick wall-name layers; the names reach the list box through
    ''' RevitDwgClass.ZFCol on reload.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles BtnWallNameGet.Click
        m_Handler.EventRaise(EnumButtonType.GetWallName)

    End Sub

    Private Sub BtnWallNameDel_Click(sender As Object, e As EventArgs) Handles BtnWallNameDel.Click
        AnalogButton.AnalogButton.SetOk()
        If ListWallName.SelectedIndex < 0 Then Return
        m_Handler.deleteListBox(ListWallName, RevitDwgClass.ZFCol, EnumButtonType.DelZFCol)
    End Sub

    Private Sub BtnWallNameClear_Click(sender As Object, e As EventArgs) Handles BtnWallNameClear.Click
        m_Handler.deleteListBox(ListWallName, RevitDwgClass.ZFCol, EnumButtonType.DelALLZFCol)
    End Sub

    ''' <summary>
    ''' Value 3 saves strs under the settings key in its own transaction. It rolls back and shows
    ''' the error if saving fails. Any other value is passed as the display mode to
    ''' LayerVisibleAndTagCreate for the succeeded walls.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        If CType(obj, Integer) = 3 Then
            Dim trans As New Transaction(m_doc, "保存数据")
            Try
                trans.Start()
                DataSaveClass.SetPropertyValue("墙转化设置", strs)
                trans.Commit()
            Catch ex As Exception
                trans.RollBack()
                MsgBox(ex.StackTrace & ex.Message)
            End Try
        Else
            LayerVisibleAndTagCreate(CType(obj, Integer), cbShow.Checked, False, New String() {"墙"}.ToList, wallChangleClass.succeedElemList)
        End If

    End Sub


    ''' <summary>
    ''' Enter is turned into Tab so focus moves on and txtQH_Leave validates the list.
    ''' </summary>
    Private Sub txtQH_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtQH.KeyPress
        If e.KeyChar = vbCr Then SendKeys.SendWait(vbTab)
    End Sub

    ''' <summary>
    ''' Normalises and checks the width list. Empty or "0" is replaced by the default. Full-width
    ''' commas become ',', and trailing spaces and commas are trimmed, so "200，240," becomes
    ''' "200,240". Any item that is not a plain whole number, such as "24.5", "-5" or "+5", resets
    ''' the whole list to the default.
    ''' </summary>
    Private Sub txtQH_Leave(sender As Object, e As EventArgs) Handles txtQH.Leave
        If String.IsNullOrEmpty(txtQH.Text) OrElse txtQH.Text = "0" Then
            MsgBox("请输入大于0的整数，设置为默认值", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "错误信息")
            txtQH.Text = "100,120,180,200,240,300,370,490"
            txtQH.Focus()
        End If
        txtQH.Text = txtQH.Text.Replace("，", ",").TrimEnd()
        ' TrimEnd with ',' drops every trailing comma, not just one.
        If txtQH.Text.Last = "," Then
            txtQH.Text = txtQH.Text.TrimEnd(CType(",", Char))

        End If
        Dim sbfArr() As String = txtQH.Text.Split(",")

        For i As Integer = 0 To sbfArr.Length - 1
            '如果当前字符不是数字，或是'.',或是'-',或是'+'    则说明输入的不是全是整数,则提示并恢复默认值
            If (Not (IsNumeric(sbfArr(i)) AndAlso
                        (Not sbfArr(i).Contains(".")) AndAlso
                        (Not sbfArr(i).Contains("-"))) OrElse
                        sbfArr(i).Contains("+")) Then
                MsgBox("输入的数据不是整数，设置为默认值", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "错误信息")
                txtQH.Text = "100,120,180,200,240,300,370,490"
                txtQH.Focus()
                Exit For
            End If
        Next
    End Sub


    ''' <summary>
    ''' Re-raises display event 2 so the layer display is refreshed with the new checkbox state.
    ''' </summary>
    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub

    ''' <summary>
    ''' Assigning Text raises TextChanged again, but the second pass finds no full-width comma and
    ''' changes nothing.
    ''' </summary>
    Private Sub txbSBF_TextChanged(sender As Object, e As EventArgs) Handles txbSBF.TextChanged


        If Not String.IsNullOrEmpty(txbSBF.Text) Then
            '将中文逗号替换成英文逗号
            txbSBF.Text = txbSBF.Text.Replace("，", ",")
        End If
    End Sub

    ''' <summary>
    ''' Each numeric box is checked twice when it loses focus: TestData on LostFocus and
    ''' FloatNumberMatch on Leave. Both reset to the same default.
    ''' </summary>
    Private Sub txtQLT_LostFocus(sender As Object, e As EventArgs) Handles txtQLT.LostFocus
        TestData(txtQLT.Text, txtQLT, "500")
    End Sub

    Private Sub txtQMCLT_LostFocus(sender As Object, e As EventArgs) Handles txtQMCLT.LostFocus
        TestData(txtQMCLT.Text, txtQMCLT, "50")


    End Sub

    ''' <summary>
    ''' Passes True for IsInteger, so values such as 2.5 are rejected here, while the other two
    ''' boxes accept decimals.
    ''' </summary>
    Private Sub txtQHWC_LostFocus(sender As Object, e As EventArgs) Handles txtQHWC.LostFocus
        TestData(txtQHWC.Text, txtQHWC, "5", True)
    End Sub

    ''' <summary>
    ''' Returns False after resetting TxtBox to DefaultValue and focusing it. This happens for text
    ''' that is empty, non-numeric, zero or less, or contains '-' or '+', and for any '.' when
    ''' IsInteger is True. Example: "2.5" passes the first test and fails the second only when
    ''' IsInteger is set. Callers pass the box's own text as txt.
    ''' </summary>
    Public Function TestData(txt As String, ByRef TxtBox As System.Windows.Forms.TextBox, DefaultValue As String, Optional IsInteger As Boolean = False) As Boolean
        '如果文本框的文本不是数字，或小于等于0,或包含负号则为不符合正数条件
        If (String.IsNullOrEmpty(txt) OrElse
            Not IsNumeric(txt) OrElse CDbl(txt) <= 0 OrElse
            Not IsNumeric(txt) OrElse txt.Contains("-")) OrElse txt.Contains("+") Then
            '如果要求整数，则显示“正整数”，不是整数也为错误
            If IsInteger Then
                MsgBox("请输入大于0的整数，设置为默认值", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "错误信息")
                TxtBox.Text = DefaultValue
            Else
                '只要求正数
                MsgBox("请输入大于0的数，设置为默认值", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "错误信息")
                TxtBox.Text = DefaultValue
            End If
            TxtBox.Focus()
            Return False
        End If
        '如果是要求整数的，而输入的文本包含了“.”则不符合整数的要求
        If IsInteger AndAlso txt.Contains(".") Then
            MsgBox("请输入大于0的整数，设置为默认值", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "错误信息")
            TxtBox.Text = DefaultValue
            TxtBox.Focus()
            Return False
        End If
        ' Reached only when every check passed; the text box is left unchanged.
        Return True
    End Function


    ''' <summary>
    ''' The key filter allows only keys accepted by the Number input type, before any focus-loss
    ''' check runs.
    ''' </summary>
    Private Sub txtQLT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtQLT.KeyPress
        RebarChange.InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.Number)
    End Sub

    Private Sub txtQHWC_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtQHWC.KeyPress
        RebarChange.InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.Number)
    End Sub

    Private Sub txtQMCLT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtQMCLT.KeyPress
        RebarChange.InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.Number)
    End Sub

    ''' <summary>
    ''' If InputTextDecideClass.FloatNumberMatch rejects the text with the arguments 999, False and
    ''' True, the box goes back to 500. The integer is converted to text on assignment.
    ''' </summary>
    Private Sub txtQLT_Leave(sender As Object, e As EventArgs) Handles txtQLT.Leave
        If Not RebarChange.InputTextDecideClass.FloatNumberMatch(txtQLT.Text, 999, False, True) Then
            txtQLT.Text = 500
        End If
    End Sub

    Private Sub txtQHWC_Leave(sender As Object, e As EventArgs) Handles txtQHWC.Leave
        If Not RebarChange.InputTextDecideClass.FloatNumberMatch(txtQHWC.Text, 999, False, True) Then
            txtQHWC.Text = 5
        End If
    End Sub

    Private Sub txtQMCLT_Leave(sender As Object, e As EventArgs) Handles txtQMCLT.Leave
        If Not RebarChange.InputTextDecideClass.FloatNumberMatch(txtQMCLT.Text, 999, False, True) Then
            txtQMCLT.Text = 50
        End If
    End Sub
    ''' <summary>
    ''' Characters removed from the name prefix on leaving txtqz; the warning lists the same set.
    ''' '/' is not here, but CacheUIDataToSql strips it when saving.
    ''' </summary>
    Dim StrList As New List(Of String)({"\", ":", "{", "}", "[", "]", "|", ";", "<", ">", "?", "`", "~"})

    Private Sub txtqz_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtqz.KeyPress
        RebarChange.InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.NameString)
    End Sub

    ''' <summary>
    ''' Removes every occurrence of each listed character, then warns once if anything was removed.
    ''' "A:B|C" becomes "ABC" with a single message.
    ''' </summary>
    Private Sub txtqz_Leave(sender As Object, e As EventArgs) Handles txtqz.Leave
        Dim flag As Boolean = False
        For Each s In StrList
            If txtqz.Text.Contains(s) Then
                txtqz.Text = txtqz.Text.Replace(s, "")
                flag = True
            End If
        Next
        If flag Then
            TaskDialog.Show("提示", "名称不能包含:" & vbLf & "\ : { } [ ] | ; < > ? ` ~")
        End If
    End Sub
End Class
