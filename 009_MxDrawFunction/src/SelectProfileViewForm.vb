' Lets the user pick two arrangement ranges on the active cut view and turns them into assist
' views. ShowForm sets up the shared document and CAD control, opens the dialog modally and, on OK
' with two differently named choices, reuses a matching assist view or creates a new range view
' for each. On Load the cut line, the recognised ranges and the stored ranges whose names contain
' "S" are drawn and bound to the two combo boxes. Clicking a box re-reads the ranges from CAD
' layer "2", so ranges that the drawing and delete commands added or removed show up. The
' selection handlers keep the two boxes on different names, and the skew box is held to a positive
' whole number, 300 by default, which the skew command reads.
Imports RaldaZa.MxBase
Imports RaldaZa.MxBase.Command
Imports CadLib
Imports CXSolidClass
Imports DevExpress.Utils.DPI
Imports DevExpress.XtraVerticalGrid.Rows
Imports GraphicsMathLib
Imports MxDrawFunction.CxEntityEx
Imports MxDrawXLib
Imports RebarEngine.CxTool

Public Class SelectProfileViewForm
    ''' <summary>
    ''' Last non-empty skew text, saved when the box is clicked and when Load sets its default.
    ''' </summary>
    Dim skewValueOld As String = ""
    ''' <summary>
    ''' Shared, so every instance of the form and the Shared GetRangeLines see the document from the
    ''' latest Init call.
    ''' </summary>
    Shared m_Tdoc As CxToolDocument
    Shared CadObj As CxToolCadObj

    ''' <summary>
    ''' Holds one dimension to draw: its two end points plus the map data that tells the CAD layer
    ''' how to style it.
    ''' </summary>
    Public Class MyDim
        Public Property DrawMapData As DrawMapData = New DrawMapData()
        Public Property Spt As MxDrawPoint
        Public Property Ept As MxDrawPoint
        ReadOnly Property Dist As Double
            Get
                ' Assigning to an Integer rounds the distance to a whole number, ties going to
                ' even, so 12.5 gives 12 and 13.5 gives 14.
                Dim n As Integer = Spt.DistanceTo(Ept)
                Return n
            End Get
        End Property
        Public Property distance As Double
    End Class
    ''' <summary>
    ''' 用于存储,表头信息
    ''' </summary>
    Public Class Data
        Public Property Name As String
        Public Property Line As PolyLineBlock
        Public Sub New(pName As String, pl As PolyLineBlock)
            Name = pName
            Line = pl
        End Sub
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class
    '''' <summary>
    '''' 设置范围垂直视图
    '''' </summary>
    '''' <param name="handle">图形偏移的</param>
    '''' <returns></returns>
    Public Function ShowForm(handle As CxToolDocument, ByRef RangeView1 As AssistView, ByRef RangeView2 As AssistView) As Boolean
        ' Init must run before ShowDialog because Load reads m_Tdoc and CadObj.
        Call Init(handle)
        profileInfo = handle
        Dim pAc = handle.ActivityView.GetActivityToolRebar
        Dim fd As String = pAc.RangeView.ToString
        ' Both names are remembered only when both views are given; otherwise aa1 and aa2 stay
        ' Nothing and Load falls back to the first and last range.
        If RangeView1 IsNot Nothing And RangeView2 IsNot Nothing Then
            aa1 = RangeView1.Name
            aa2 = RangeView2.Name
        End If

        If ShowDialog() <> DialogResult.OK Then Return False
        Dim pData1 = CType(ComboBox1.SelectedItem, Data)
        Dim pData2 = CType(ComboBox2.SelectedItem, Data)
        ' Picking the same range in both boxes counts as no selection, and the ByRef views stay
        ' unchanged.
        If pData1.Name = pData2.Name Then Return False
        RangeView1 = CreateAssistView(pData1)
        RangeView2 = CreateAssistView(pData2)
        Return True
    End Function
    Dim aa1 As String, aa2 As String
    Dim c1First As String
    Dim c2First As String
    ''' <summary>
    ''' Returns an existing assist view with the same name and both end points matching the range
    ''' line; only when none matches is a new range view created on the active view.
    ''' </summary>
    Private Function CreateAssistView(pData1 As Data) As AssistView
        Dim oAssistViews As List(Of AssistView) = m_Tdoc.Views.GetAssistViews
        Dim viewName As String = pData1.Name
        Dim l1 = pData1.Line
        Dim pt1 As PointDouble = l1.ps(0)
        Dim pt2 As PointDouble = l1.ps(1)
        For i = 0 To oAssistViews.Count - 1
            Dim o = oAssistViews(i)
            Dim AssistView = o
            If AssistView.Name <> viewName Then Continue For
            If ComponentMath.IsSamePoint(AssistView.Pt1, pt1) AndAlso ComponentMath.IsSamePoint(AssistView.Pt2, pt2) Then Return o
        Next
        Return m_Tdoc.CreateRangeView(profileInfo.ActivityView.Id, viewName, pt1, pt2)
    End Function
    '存储剖面视图信息
    Dim maxPoint As PointDouble
    Dim minPoint As PointDouble
    Dim profileInfo As CxToolDocument = Nothing

    Dim pCEle As RebarEngine.Calculate.CalBase

    Private Sub Init(handle As CxToolDocument)
        m_Tdoc = handle
        CadObj = New CxToolCadObj
        ' Called directly rather than from an event, so the CAD control is parented and the top
        ' view drawn before the form loads.
        MxDraw_TopView_InitComplete(Nothing, Nothing)
    End Sub

    Private Sub MxDraw_TopView_InitComplete(sender As Object, e As EventArgs)

        CadObj.SetParentControl(SplitContainerControl1.Panel1)
        Call CxCustomEntityEvent.CreateCpt(CadObj)
        CadObj.DrawRebarTool_TopView(m_Tdoc.pSymbol.lineObjfs, m_Tdoc.pSymbol.MbrObjGrapghy, False)
        CadObj.SetViewZoom(2)
    End Sub
    Dim tapButton As Button = Nothing
    Private Sub SelectProfileViewForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Only a CutView can be shown; otherwise the form opens with empty boxes.
        If m_Tdoc.ActivityView Is Nothing Then Exit Sub
        If TypeOf m_Tdoc.ActivityView.View IsNot CutView Then
            Exit Sub
        End If
        Dim cv As CutView = m_Tdoc.ActivityView.View
        Dim p0 = cv.Pt1
        Dim p1 = cv.Pt2
        ' Orders the cut line's end points so the profile line is drawn in a consistent direction.
        Call ComponentMath.OrderLine(p0, p1)

        Dim dic As DrawMapData = New DrawMapData({
            "Name",
            "Color",
            "Lx",
            "Info",
            "TextHeight",
            "RebarTypeId"},
            {"通用工具",
            "yellow",
            "剖线",
            cv.Name,
            m_Tdoc.pSymbol.ProfileTextSize,
            cv.Id})
        Dim t1 As MxDrawPoint = TransfromCxAndMxCad.TransPointDoubleToMxPoint(p0)
        Dim t2 As MxDrawPoint = TransfromCxAndMxCad.TransPointDoubleToMxPoint(p1)

        '绘制剖面线
        CadObj.DrawRebarToolProfileLine(t1, t2, dic)
        Dim RangeLineDic As DrawMapData = New DrawMapData({
            "Name",
            "Color",
            "Lx",
            "Info",
            "TextHeight",
            "RebarTypeId"},
            {"通用工具",
            "yellow",
            "剖线",
            cv.Name,
            m_Tdoc.pSymbol.ProfileTextSize,
            cv.Id})
        ' Every range line is drawn with pmlx "2", the same layer name GetRangeLines reads back.
        RangeLineDic.Add("pmlx", "2")
        Dim ListLe = m_Tdoc.GetRecognizeCutViewLine(cv)
        Dim Listfs As New List(Of Data)

        '布置范围数量一般不超过10个，一般为2个，跨的多的墙会有很多，超高楼层最短的墙也会有很多布置范围
        '目前还没见过布置范围大于10个的
        For i = 0 To ListLe.Count - 1
            Dim l = ListLe(i)
            Dim t11 As MxDrawPoint = TransfromCxAndMxCad.TransPointDoubleToMxPoint(l.ps(0))
            Dim t21 As MxDrawPoint = TransfromCxAndMxCad.TransPointDoubleToMxPoint(l.ps(1))
            Call RaldaZa.MxBase.MxMath.GeometryMath.PtOrder(t11, t21, CadObj.MxDraw.DocLongToViewCoord(2))
            RangeLineDic.Add("num", i + 1)
            ' Labels switch to the "small" style once there are more than five ranges, for example
            ' six ranges give "small" and five give "big".
            If ListLe.Count > 5 Then
                RangeLineDic.Add("allNum", "small")
            Else
                RangeLineDic.Add("allNum", "big")
            End If
            CadObj.DrawRebarToolProAreaLine(t11, t21, RangeLineDic)
            ' The Integer i + 1 becomes the range name, so the recognised ranges are named "1",
            ' "2" and so on.
            Listfs.Add(New Data(i + 1, l))
            ' minPoint keeps the first range's start and maxPoint the last one's; with a single
            ' range only minPoint is set.
            If i = 0 Then
                minPoint = New PointDouble(t11.x, t11.y)
            ElseIf i = ListLe.Count - 1 Then
                maxPoint = New PointDouble(t11.x, t11.y)
            End If
        Next
        ' Adds the manually drawn ranges after the numbered ones, so they appear at the end of
        ' both boxes.
        Call DrawRangeLine(Listfs, cv, RangeLineDic)  '绘制初始化墙之外的范围线(手动绘制的范围线)


        CadObj.SetViewZoom(2)
        Call DrawCommon.DrawLineDimession(CadObj, DrawCommon.GetLineAngle())
        ComboBox1.DataSource = Listfs
        ' ToList gives ComboBox2 its own list; two boxes bound to the same list share one
        ' CurrencyManager, and choosing in one would move the other.
        ComboBox2.DataSource = Listfs.ToList()
        If aa1 Is Nothing And aa2 Is Nothing Then
            '初始化下拉列表取值
            IsFrist = True
            ' Defaults to the last range in box 2 and the first in box 1; with no ranges the index
            ' is -1 and nothing is selected.
            ComboBox2.SelectedIndex = Listfs.Count - 1
            c2First = ComboBox2.Text
            If Listfs.Count > 0 Then ComboBox1.SelectedItem = Listfs(0)
            c1First = ComboBox1.Text
            IsFrist = False
        Else
            ComboBox1.Text = aa1
            ComboBox2.Text = aa2
        End If
        SkewValueText.Text = "300"
        skewValueOld = SkewValueText.Text.ToString

    End Sub
    ''' <summary>
    ''' Reads the stored ranges for the active view and keeps only the rows whose name contains "S";
    ''' each row gives a line from (x1, y1) to (x2, y2) that is listed and drawn under its own name
    ''' as num.
    ''' </summary>
    Private Sub DrawRangeLine(ByRef dataList As List(Of Data), pCutView As CutView, dic As DrawMapData)
        Dim dt = RebarEngine.CxToolDBClass.Get_CxTool_PX_RangeForPXId(profileInfo.ActivityView.Id)
        If dt Is Nothing Then
            Exit Sub
        End If
        For Each pr As DataRow In dt.Rows
            If pr("name").ToString.Contains("S") = False Then
                Continue For
            Else
                Dim p0 As New PointDouble(pr("x1"), pr("y1"))
                Dim p1 As New PointDouble(pr("x2"), pr("y2"))

                Dim pp0 As MxDrawPoint = TransfromCxAndMxCad.TransPointDoubleToMxPoint(p0)
                Dim pp1 As MxDrawPoint = TransfromCxAndMxCad.TransPointDoubleToMxPoint(p1)
                dataList.Add(New Data(pr("name"), GraphicsMathLib.LayerObjectClass.ConstructGraphy(p0, p1)))
                dic.Add("num", pr("name"))
                dic.Add("pmlx", "2")
                CadObj.DrawRebarToolProAreaLine(pp0, pp1, dic)
            End If

        Next
    End Sub
    ''' <summary>
    ''' 基于剖面线的，绘制布置范围的描述
    ''' </summary>
    Private Sub DrawLineDimession(ByVal ListLe As List(Of PolyLineBlock))
        ' At least two lines are needed because each dimension spans a line and the next one.
        If ListLe.Count < 2 Then Exit Sub

        Dim maxs As Double = Double.MinValue
        '1、获取总长度
        For i As Integer = 0 To ListLe.Count - 1
            Dim l = ListLe.Item(i)
            Dim t = l.CalcLen
            If t > maxs Then maxs = t
        Next

        '2、获取每条线的长度，
        '3、判断每条线相邻之间相邻加延伸的距离，是否小于90
        '4、使用已知点区分
        '5、画标注

        Dim d7 As Double = 15
        ' 15 view units become document units, so the offset looks the same at any zoom.
        d7 = CadObj.MxDraw.ViewLongToDocCoord(d7)
        Dim DimLine As List(Of MyDim) = New List(Of MyDim)
        Dim count As Integer = 0
        For i = 0 To ListLe.Count - 2
            Dim sDimMap As DrawMapData = New DrawMapData()
            Dim L1 As PolyLineBlock = ListLe.Item(i)
            Dim L2 As PolyLineBlock = ListLe.Item(i + 1)
            ' Derives a point from L1's end points and d7, then drops a perpendicular from it onto
            ' L2; the two points bound the spacing dimension between adjacent ranges.
            Dim L1t As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(L1.ps(0), L1.ps(1), d7)
            Dim L1L2Pt As PointDouble = ComponentMath.NormalLineInterSect(L1t, L2.ps(0), L2.ps(1))
            Dim p0 As MxDrawPoint = TransfromCxAndMxCad.TransPointDoubleToMxPoint(L1t)
            Dim p1 As MxDrawPoint = TransfromCxAndMxCad.TransPointDoubleToMxPoint(L1L2Pt)
            Dim Dist = CInt(p0.DistanceTo(p1))
            If ListLe.Count > 5 Then
                sDimMap.Add("num", "small")
            Else
                sDimMap.Add("num", "big")
            End If

            ' Spacings under 90 are flagged with bj = 1 and numbered in order through uod, so 40,
            ' 120 and 60 give uod 1 and 2 on the first and third; wider ones get bj = 0.
            If Dist < 90 Then
                count += 1
                sDimMap.Add("bj", 1)
                sDimMap.Add("uod", count)
            Else
                sDimMap.Add("bj", 0)
            End If
            Dim lineDim = New MyDim
            lineDim.DrawMapData = sDimMap
            lineDim.Spt = p0
            lineDim.Ept = p1
            DimLine.Add(lineDim)
        Next

        For Each pLine In DimLine
            CadObj.DrawLineDimession(pLine.Spt, pLine.Ept, "标注图层", Color.White, pLine.DrawMapData)
        Next


        Dim Size1W = CadObj.MxDraw.ViewLongToDocCoord(100)
        Dim Size1H = CadObj.MxDraw.ViewLongToDocCoord(100)
        Dim pMaxPt As CXSolidClass.CxXYZ
        Dim pMinPt As CXSolidClass.CxXYZ
        ' When the first and last ranges start at different X values the overall span runs along X
        ' and the symbol box supplies Y and Z; otherwise it runs along Y and the box supplies X.
        If ListLe(ListLe.Count - 1).ps(0).X <> ListLe(0).ps(0).X Then
            pMaxPt = New CXSolidClass.CxXYZ(ListLe(ListLe.Count - 1).ps(0).X, m_Tdoc.pSymbol.Box.Max.Y, m_Tdoc.pSymbol.Box.Max.Z)
            pMinPt = New CXSolidClass.CxXYZ(ListLe(0).ps(0).X, m_Tdoc.pSymbol.Box.Min.Y, m_Tdoc.pSymbol.Box.Min.Z)
        Else
            pMaxPt = New CXSolidClass.CxXYZ(m_Tdoc.pSymbol.Box.Max.X, ListLe(ListLe.Count - 1).ps(0).Y, m_Tdoc.pSymbol.Box.Max.Z)
            pMinPt = New CXSolidClass.CxXYZ(m_Tdoc.pSymbol.Box.Min.X, ListLe(0).ps(0).Y, m_Tdoc.pSymbol.Box.Min.Z)
        End If

        ' Overall dimensions sit 100 view units outside the span: with min (0, 0), max (5000,
        ' 3000) and an offset of 200, the lower one runs from (0, -200) to (5000, -200) and the
        ' side one from (5200, 3000) to (5200, 0).
        Dim mp0 = RaldaZa.MxBase.MxGraphic.GraphicConstruct.ConstructPoint(pMaxPt.X + Size1W, pMaxPt.Y, 0)
        Dim mp1 = RaldaZa.MxBase.MxGraphic.GraphicConstruct.ConstructPoint(pMaxPt.X + Size1W, pMinPt.Y, 0)
        Dim mp2 = RaldaZa.MxBase.MxGraphic.GraphicConstruct.ConstructPoint(pMinPt.X, pMinPt.Y - Size1H, 0)
        Dim mp3 = RaldaZa.MxBase.MxGraphic.GraphicConstruct.ConstructPoint(pMaxPt.X, pMinPt.Y - Size1H, 0)
        Dim dics = New DrawMapData()

        CadObj.DrawLineDimession(mp2, mp3, "标注图层", Color.White, dics)
        CadObj.DrawLineDimession(mp0, mp1, "标注图层", Color.White, dics)
    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        DialogResult = DialogResult.Cancel
    End Sub


    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' OK is allowed only when both boxes show text; setting DialogResult closes the modal
        ' dialog and returns control to ShowForm.
        If String.IsNullOrEmpty(ComboBox1.Text) OrElse String.IsNullOrEmpty(ComboBox2.Text) Then
            MsgBox("选择的布置范围不完整，请重新选择。", , "提示")
            Exit Sub
        End If
        DialogResult = DialogResult.OK
    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles GroupBox1.Enter

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub SkewValueText_MouseClick(sender As Object, e As MouseEventArgs) Handles SkewValueText.MouseClick
        If SkewValueText.Text.ToString <> "" And SkewValueText.Text.ToString IsNot Nothing Then
            skewValueOld = SkewValueText.Text.ToString
        End If
    End Sub

    Private Sub SkewBtn_Click(sender As Object, e As EventArgs) Handles SkewBtn.Click

        pCEle = m_Tdoc.pSymbol.CBase
        ' The command receives the text box itself rather than its value, so it reads whatever
        ' skew is entered when it runs.
        Dim cmd1 As New Draw_ProfileView_Command(pCEle.Id, m_Tdoc, Nothing, SkewValueText, profileInfo)
        SetButtonBackClor(cmd1, sender)
        ' The button and Label4 are handed to the command run together with the command.
        CadObj.Excute(cmd1, {SkewBtn, Label4})
    End Sub

    ''' <summary>
    ''' 将命令按钮的背景色设置为蓝色
    ''' </summary>
    ''' <param name="pExcute">要执行的命令</param>
    ''' <param name="btn">点击的按钮</param>
    Private Sub SetButtonBackClor(ByVal pExcute As IExcuteCommand, ByVal btn As Object)
        pCEle = m_Tdoc.pSymbol.CBase
        ' Stores the pressed button in the command's parameters, then marks it blue.
        pExcute.Param.Button = btn
        Dim blueColor As Color = Color.FromArgb(255, 51, 153, 255)
        CType(btn, Button).BackColor = blueColor
    End Sub

    ''' <summary>
    ''' 两点绘制
    ''' </summary>
    Private Sub TwoPointsBtn_Click(sender As Object, e As EventArgs) Handles TwoPointsBtn.Click
        pCEle = m_Tdoc.pSymbol.CBase
        Dim cmd1 As New Draw_ProfileView_LDHZ_Command(m_Tdoc, profileInfo)
        SetButtonBackClor(cmd1, sender)
        CadObj.Excute(cmd1, {TwoPointsBtn, Label4})
    End Sub
    Dim IsFrist As Boolean = False
    Private Sub ComboBox1_Click(sender As Object, e As EventArgs) Handles ComboBox1.Click

        ' Rebinds from the CAD entities on every click, so ranges added or deleted since Load
        ' appear, then restores the last committed choice, or the incoming name when none was
        ' committed.
        ComboBox1.DataSource = GetRangeLines()
        If c1First IsNot Nothing Then
            ComboBox1.Text = c1First
        Else
            ComboBox1.Text = aa1
        End If
    End Sub

    Private Sub ComboBox2_Click(sender As Object, e As EventArgs) Handles ComboBox2.Click

        ComboBox2.DataSource = GetRangeLines()
        If c2First IsNot Nothing Then
            ComboBox2.Text = c2First
        Else
            ComboBox2.Text = aa2
        End If

    End Sub

    Private Sub DelDrawLineBtn_Click(sender As Object, e As EventArgs) Handles DelDrawLineBtn.Click
        '删除绘制的范围线
        Dim cmd1 As New Delete_Range_Command(profileInfo)
        SetButtonBackClor(cmd1, sender)
        CadObj.Excute(cmd1, {DelDrawLineBtn, Label4})
    End Sub

    Private Sub SelectProfileViewForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If CadObj.CanCloseMainForm(e) = False Then Exit Sub
    End Sub


    Private Sub SkewValueText_KeyPress(sender As Object, e As KeyPressEventArgs) Handles SkewValueText.KeyPress
        ' With text present any digit or backspace is accepted; an empty box takes only 1 to 9, so
        ' a leading 0 is refused. A 0 typed in front of existing digits still gets through, and
        ' TextChanged then resets "03" to "300".
        If SkewValueText.Text.Length >= 1 AndAlso e.KeyChar >= "0" AndAlso e.KeyChar <= "9" Then
            '输入框内输入包含一个数字以上，为非零开头，且输入为数字键，则设置
            e.Handled = False
        ElseIf SkewValueText.Text.Length < 1 AndAlso e.KeyChar > "0" AndAlso e.KeyChar <= "9" Then
            '输入框无任何内容，且输入的值不小于0时，可以输入
            e.Handled = False
        ElseIf SkewValueText.Text.Length >= 1 AndAlso e.KeyChar = vbBack Then
            '输入框还有值，且输入的为回退键
            e.Handled = False
        Else
            e.Handled = True

        End If
    End Sub
    '获取当前构件的所有布置范围
    Public Shared Function GetRangeLines() As List(Of Data)
        ' Range lines are read back from layer "2", matching the pmlx value they were drawn with.
        Dim layName = "2"
        Const attName = "num"
        Dim ds1 = New List(Of Data)
        Dim ds = New Dictionary(Of String, PolyLineBlock)
        Dim entities = DrawCommon.GetPxLayerEntity(layName)
        For Each i In entities
            Dim en = TryCast(i, MxDrawCustomEntity)
            Dim b As GraphicsBlock = TransfromCxAndMxCad.TransMxEntityToUnionBlock(en)
            ' The block's first four values are taken as x1, y1, x2, y2 of the range line.
            Dim t = b.GetValues
            Dim l0 As New PointDouble(t(0), t(1))
            Dim l1 As New PointDouble(t(2), t(3))
            Dim s = en.GetString(attName)
            ' Keyed by the num attribute, so two entities with the same num make Dictionary.Add
            ' throw.
            ds.Add(s, GraphicsMathLib.LayerObjectClass.ConstructGraphy(l0, l1))
        Next
        For Each kv In ds
            ds1.Add(New Data(kv.Key, kv.Value))
        Next
        Return ds1
    End Function


    Private Sub SkewValueText_MouseUp(sender As Object, e As MouseEventArgs) Handles SkewValueText.MouseUp

    End Sub

    Private Sub SkewValueText_TextChanged(sender As Object, e As EventArgs) Handles SkewValueText.TextChanged
        If SkewValueText.Text.Length = 0 Then
            ' Emptying the box, for example by backspacing the last digit, or any text starting
            ' with 0, puts 300 back.
            SkewValueText.Text = "300"
        End If
        If SkewValueText.Text.Trim.ToString.StartsWith("0") Then
            SkewValueText.Text = "300"
        End If

    End Sub

    ''' <summary>
    ''' If both boxes now match, the other box jumps to an item with a different name, searched from
    ''' a random index; it stays if no item differs.
    ''' </summary>
    Private Sub ComboBox1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBox1.SelectionChangeCommitted
        ' c1First records the committed choice that ComboBox1_Click restores after rebinding.
        If IsFrist Then Exit Sub
        Dim ClassRan As Random = New Random
        If ComboBox1.Text = ComboBox2.Text Then
            If SelectOtherItem(ComboBox2, ComboBox1.Text, ClassRan) Then c2First = ComboBox2.Text
        End If
        c1First = ComboBox1.Text
    End Sub

    Private Sub ComboBox2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBox2.SelectionChangeCommitted
        If IsFrist Then Exit Sub
        Dim ClassRan As Random = New Random
        If ComboBox1.Text = ComboBox2.Text Then
            If SelectOtherItem(ComboBox1, ComboBox2.Text, ClassRan) Then c1First = ComboBox1.Text
        End If
        c2First = ComboBox2.Text
    End Sub

    ''' <summary>
    ''' Selects in box an item whose name differs from otherText, searched from a random index; returns
    ''' False and leaves box as it is when no item differs.
    ''' </summary>
    Private Function SelectOtherItem(box As ComboBox, otherText As String, rnd As Random) As Boolean
        ' Scans every index once, wrapping from the random start: with four items and start 2 it
        ' checks 2, 3, 0, 1. With no items, Next(0, 0) returns 0, the loop never runs and False is
        ' returned.
        Dim start As Integer = rnd.Next(0, box.Items.Count)
        For k As Integer = 0 To box.Items.Count - 1
            Dim idx As Integer = (start + k) Mod box.Items.Count
            If box.GetItemText(box.Items(idx)) <> otherText Then
                box.SelectedIndex = idx
                Return True
            End If
        Next
        Return False
    End Function

End Class
