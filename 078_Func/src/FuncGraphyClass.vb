' Draws outline diagrams of building components onto a bitmap sized to a display panel, and
' overlays borderless text boxes that hold their dimension values. Drawgraphy is the single entry
' point. It picks a length-to-width ratio for the component id, calls compare to fit a drawing box
' of that ratio into the panel, then hands the box to a per-shape routine. The routines read class
' fields set earlier in the same call: the center point, the box size, the margin a and the open
' Graphics g. So they only work when reached through Drawgraphy in that order. The shown shape
' routines clear the panel's controls, then add new text boxes to both the panel and the caller's
' collection.
Imports System.Data.SqlServerCe
Imports CadLib
Partial Public Class FuncGraphyClass
    ''' <summary>
    ''' Margin left around the drawing box, set by compare from the panel size. Shape routines
    ''' derive the dimension-line offset b = a / 5 and the tick half-length c = b / 2 from it,
    ''' overwriting b and c on each call.
    ''' </summary>
    Dim a As Single = 0
    Dim b As Single = 0
    Dim c As Single = 0
    ''' <summary>
    ''' Panel center in pixels, reset on every Drawgraphy call; each shape is laid out around it.
    ''' </summary>
    Dim CenterPt As New PointDouble
    ''' <summary>
    ''' Drawing-box length (horizontal) and width (vertical) in pixels, computed by compare and then
    ''' passed by value into the shape routines.
    ''' </summary>
    Dim length As Double = 0
    Dim width As Double = 0
    ''' <summary>
    ''' Target length-to-width ratio of the drawing box. Each Drawgraphy case sets it before compare
    ''' reads it; swapping that order would make compare use the ratio of the previous id.
    ''' </summary>
    Dim Rate As Double = 1

    ''' <summary>
    ''' Graphics on the current bitmap. It is created and disposed inside Drawgraphy, so the shape
    ''' routines can only draw while that call is running.
    ''' </summary>
    Dim g As Graphics
    ''' <summary>
    ''' A fifth of the panel width and height, assigned only in the branch for custom ids above
    ''' 1000.
    ''' </summary>
    Dim xdist As Integer = 0
    Dim ydist As Integer = 0
    Dim insertPt As Point
    Dim PictruePt As New Point
    Dim Xsmall As Integer = 0
    Dim Xbig As Integer = 0
    Dim Ysmall As Integer = 0
    Dim Ybig As Integer = 0
    Dim ZDYlength As Integer
    Dim ZDYwidth As Integer
    ''' <summary>
    ''' Font for the dimension text boxes created by the shape routines.
    ''' </summary>
    Dim font As New Font("宋体", 9)
    Public IsMap As Boolean = False
    Dim isdl As Boolean = False
    Dim maxid As Integer = 0
    ''' <summary>
    ''' 绘制图元
    ''' </summary>
    ''' <param name="graphyid">图元编号</param>
    ''' <param name="pnlshow">绘图的容器</param>
    ''' <param name="bmp">Bitmap对象</param>
    ''' <param name="sizes">图元的长宽高，传参用</param>
    ''' <param name="pid">输送线的ID</param>
    Public Sub Drawgraphy(ByVal graphyid As Integer, ByRef pnlshow As Panel, ByRef bmp As Bitmap, ByVal sizes() As Integer, ByVal pid As Integer, ByRef textCol As Collection, ByRef index As Collection)
        ' Center, bitmap and Graphics are rebuilt on every call, so a resized panel is picked up.
        ' The bitmap reaches the caller through the ByRef bmp with whatever the chosen routine
        ' drew.
        CenterPt.X = pnlshow.Width / 2
        CenterPt.Y = pnlshow.Height / 2
        ' A new bitmap replaces the caller's reference each time; the previous bitmap is not
        ' disposed here.
        bmp = New Bitmap(pnlshow.Width, pnlshow.Height)
        g = Graphics.FromImage(bmp)
        ' Each id maps to a box ratio and a shape routine, and several ids share one routine (1,
        ' 6, 16 and 42 all use juxing1 with ratio 2/3). Ids that match no case, such as 71, 76 to
        ' 78, 86 or 125 to 1000, draw nothing, keep the panel's existing controls and return a
        ' blank bitmap.
        Select Case graphyid
            Case 1, 79
                ' A ratio of 2/3 makes the box taller than wide. compare uses it to derive length
                ' from width, or width from length.
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call juxing1(pnlshow, graphyid, length, width, sizes, textCol)
            Case 2, 72, 80, 93
                Rate = 1
                Call compare(pnlshow, graphyid)
                Call yuanxing(pnlshow, graphyid, length, width, sizes, textCol)
            Case 3, 73, 81, 94
                Rate = 1.25
                Call compare(pnlshow, graphyid)
                Call Tzixing(pnlshow, graphyid, length, width, sizes, textCol)
            Case 4, 74, 82, 95
                Rate = 1
                Call compare(pnlshow, graphyid)
                Call shizixing(pnlshow, graphyid, length, width, sizes, textCol)
            Case 5, 75, 83, 96
                Rate = 0.8
                Call compare(pnlshow, graphyid)
                Call Lzixing(pnlshow, graphyid, length, width, sizes, textCol)
            Case 6, 92
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call juxing1(pnlshow, graphyid, length, width, sizes, textCol)
            Case 7
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call zhuanqiang(pnlshow, graphyid, length, width, sizes, textCol)
            Case 8
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call zhuanqiang(pnlshow, graphyid, length, width, sizes, textCol)
            Case 9
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call hunningtu(pnlshow, graphyid, length, width, sizes, textCol)
            Case 10
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call hunningtu(pnlshow, graphyid, length, width, sizes, textCol)
            ' Ids 11, 37 and 38 draw no shape. They only remove the panel's controls, leaving the
            ' new bitmap blank.
            Case 11
                ClearPanelBoxes(pnlshow)
                pnlshow.Controls.Clear()
            Case 12
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call jianbiqiang(pnlshow, graphyid, length, width, sizes, textCol)
            Case 13
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call zhuanqiang(pnlshow, graphyid, length, width, sizes, textCol)
            Case 14
                Rate = 0.3333333333333333 '153 /459
                Call compare(pnlshow, graphyid)
                Call lanban(pnlshow, graphyid, length, width, sizes, textCol)
            Case 15
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call langan(pnlshow, graphyid, length, width, sizes, textCol)
            Case 16, 91
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call juxing1(pnlshow, graphyid, length, width, sizes, textCol)
            Case 17
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call juxing1(pnlshow, graphyid, length, width, sizes, textCol)
            Case 18
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call juxing2(pnlshow, graphyid, length, width, sizes, textCol)
            Case 19, 100
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call juxing2(pnlshow, graphyid, length, width, sizes, textCol)
            Case 20
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call juxing2(pnlshow, graphyid, length, width, sizes, textCol)
            Case 21
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call ban(pnlshow, graphyid, length, width, sizes, textCol)
            Case 23
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call menchuang1(pnlshow, graphyid, length, width, sizes, textCol)
            Case 24
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call menchuang2(pnlshow, graphyid, length, width, sizes, textCol)
            Case 25
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call menchuang3(pnlshow, graphyid, length, width, sizes, textCol)
            Case 26
                Rate = 1
                Call compare(pnlshow, graphyid)
                Call menchuang4(pnlshow, graphyid, length, width, sizes, textCol)
            Case 27
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call menchuang5(pnlshow, graphyid, length, width, sizes, textCol)
            Case 28
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call menchuang6(pnlshow, graphyid, length, width, sizes, textCol)
            Case 29
                Rate = 1
                Call compare(pnlshow, graphyid)
                Call menchuang4(pnlshow, graphyid, length, width, sizes, textCol)
            Case 30
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call fangjian1(pnlshow, graphyid, length, width, sizes, textCol)
            Case 31
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call fangjian2(pnlshow, graphyid, length, width, sizes, textCol)
            Case 32
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call qiang(pnlshow, graphyid, length, width, sizes, textCol)
            Case 33
                Rate = 1
                Call compare(pnlshow, graphyid)
                Call tianpeng(pnlshow, graphyid, length, width, sizes, textCol)
            Case 34
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call zhu(pnlshow, graphyid, length, width, sizes, textCol)
            Case 35
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call qiang(pnlshow, graphyid, length, width, sizes, textCol)
            Case 36
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call wumian(pnlshow, graphyid, length, width, sizes, textCol)
            Case 37
                ClearPanelBoxes(pnlshow)
                pnlshow.Controls.Clear()
            Case 38
                ClearPanelBoxes(pnlshow)
                pnlshow.Controls.Clear()
            Case 39
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call tiaoxing(pnlshow, graphyid, length, width, sizes, textCol)
            Case 40
                Rate = 1
                Call compare(pnlshow, graphyid)
                Call duli(pnlshow, graphyid, length, width, sizes, textCol)
            Case 41
                Rate = 1
                Call compare(pnlshow, graphyid)
                Call mantang(pnlshow, graphyid, length, width, sizes, textCol)
            Case 42
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call juxing1(pnlshow, graphyid, length, width, sizes, textCol)
            Case 43
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call liubianxing(pnlshow, graphyid, length, width, sizes, textCol)
            Case 44
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call zhijiao(pnlshow, graphyid, length, width, sizes, textCol)
            Case 45
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call zhuixing(pnlshow, graphyid, length, width, sizes, textCol)
            Case 46
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call piaochuang(pnlshow, graphyid, length, width, sizes, textCol)
            Case 47
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call shuangceban(pnlshow, graphyid, length, width, sizes, textCol)
            Case 48
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call waiqiangjiaoshoujia(pnlshow, graphyid, length, width, sizes, textCol)
            Case 49
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call juxing1(pnlshow, graphyid, length, width, sizes, textCol)
            Case 50
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call jianzhuArea(pnlshow, graphyid, length, width, sizes, textCol)
            Case 51
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call pinzhengchangdi(pnlshow, graphyid, length, width, sizes, textCol)
            Case 52
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call liangcezhuangshi(pnlshow, graphyid, length, width, sizes, textCol)
            Case 53
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call juxing1(pnlshow, graphyid, length, width, sizes, textCol)
            Case 54
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call muqiang(pnlshow, graphyid, length, width, sizes, textCol)
            Case 55
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call juxing1(pnlshow, graphyid, length, width, sizes, textCol)
            Case 56
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call qiang(pnlshow, graphyid, length, width, sizes, textCol)
            Case 57
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call baowenceng(pnlshow, graphyid, length, width, sizes, textCol)
            Case 58
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call zuoceban(pnlshow, graphyid, length, width, sizes, textCol)
            Case 59
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call youceban(pnlshow, graphyid, length, width, sizes, textCol)
            Case 60
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call tixingpiaochuang(pnlshow, graphyid, length, width, sizes, textCol)
            Case 61
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call tixingzuoce(pnlshow, graphyid, length, width, sizes, textCol)
            Case 62
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call tixingyouce(pnlshow, graphyid, length, width, sizes, textCol)
            Case 63
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call tixingshuangce(pnlshow, graphyid, length, width, sizes, textCol)
            Case 64
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call jiaopiaochuang(pnlshow, graphyid, length, width, sizes, textCol)
            Case 65
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call zhuanjiaozuoce(pnlshow, graphyid, length, width, sizes, textCol)
            Case 66
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call zhuanjiaoyouce(pnlshow, graphyid, length, width, sizes, textCol)
            Case 67
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call zhuanjiaoshuangce(pnlshow, graphyid, length, width, sizes, textCol)
            Case 68
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call liangbaowen(pnlshow, graphyid, length, width, sizes, textCol)
            Case 69
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call zhubaowen(pnlshow, graphyid, length, width, sizes, textCol)
            Case 70
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call baowenceng(pnlshow, graphyid, length, width, sizes, textCol)
            Case 84
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call shuangcenchuang(pnlshow, graphyid, length, width, sizes, textCol)
            Case 85
                Rate = 0.3333333333333333
                Call compare(pnlshow, graphyid)
                Call zhixinglanban(pnlshow, graphyid, length, width, sizes, textCol)
            Case 87, 88
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call houjiaodai(pnlshow, graphyid, length, width, sizes, textCol)
            Case 89
                ' Largest ratio in the table: the box is three times longer than it is high.
                Rate = 3
                Call compare(pnlshow, graphyid)
                Call DanJingFangPo(pnlshow, graphyid, length, width, sizes, textCol)
            Case 90
                Rate = 3
                Call compare(pnlshow, graphyid)
                Call DanJingNoFangPo(pnlshow, graphyid, length, width, sizes, textCol)
            Case 97
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call KongTiaoBan(pnlshow, graphyid, length, width, sizes, textCol)
            Case 98
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call JiKengKaiWa(pnlshow, graphyid, length, width, sizes, textCol)
            Case 99
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call MGSS(pnlshow, graphyid, length, width, sizes, textCol)
            Case 101
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call juxing1(pnlshow, graphyid, length, width, sizes, textCol)
            ' Case order has no effect here, because each id appears in exactly one case.
            Case 22
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti22(pnlshow, graphyid, length, width, sizes, textCol)
            Case 102
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti102(pnlshow, graphyid, length, width, sizes, textCol)
            Case 103
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti103(pnlshow, graphyid, length, width, sizes, textCol)
            Case 104
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti104(pnlshow, graphyid, length, width, sizes, textCol)
            Case 105
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti105(pnlshow, graphyid, length, width, sizes, textCol)
            Case 106
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti106(pnlshow, graphyid, length, width, sizes, textCol)
            Case 107
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti107(pnlshow, graphyid, length, width, sizes, textCol)
            Case 108
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti108(pnlshow, graphyid, length, width, sizes, textCol)
            Case 109
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti109(pnlshow, graphyid, length, width, sizes, textCol)
            Case 110
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti110(pnlshow, graphyid, length, width, sizes, textCol)
            Case 111
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti111(pnlshow, graphyid, length, width, sizes, textCol)
            Case 112
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti112(pnlshow, graphyid, length, width, sizes, textCol)
            Case 113
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti113(pnlshow, graphyid, length, width, sizes, textCol)
            Case 114
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti114(pnlshow, graphyid, length, width, sizes, textCol)
            Case 115
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti115(pnlshow, graphyid, length, width, sizes, textCol)
            Case 116
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti116(pnlshow, graphyid, length, width, sizes, textCol)
            Case 117
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti117(pnlshow, graphyid, length, width, sizes, textCol)
            Case 118
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti118(pnlshow, graphyid, length, width, sizes, textCol)
            Case 119
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti119(pnlshow, graphyid, length, width, sizes, textCol)
            Case 120
                Rate = 1.5
                Call compare(pnlshow, graphyid)
                Call louti120(pnlshow, graphyid, length, width, sizes, textCol)
            Case 121
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call juxing1(pnlshow, graphyid, length, width, sizes, textCol)
            Case 122
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call juxing1(pnlshow, graphyid, length, width, sizes, textCol)
            Case 123
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call MLC123(pnlshow, graphyid, length, width, sizes, textCol)
            Case 124
                Rate = 0.6666666666666666
                Call compare(pnlshow, graphyid)
                Call MLC124(pnlshow, graphyid, length, width, sizes, textCol)
            ' Custom ids above 1000 skip Rate and compare. The panel is cleared and xdist and
            ' ydist are set before GetPictrueSize and ZDY run, so those fields are current for
            ' both calls. This is the only branch that passes pid and index on.
            Case Is > 1000
                xdist = pnlshow.Width / 5
                ydist = pnlshow.Height / 5
                ClearPanelBoxes(pnlshow)
                pnlshow.Controls.Clear()
                Call GetPictrueSize(graphyid, sizes, pnlshow, pid)
                Call ZDY(graphyid, pnlshow, sizes, pid, textCol, index)
        End Select

        ' Releases only the Graphics; the bitmap stays alive for the caller. The field is
        ' reassigned on the next call.
        g.Dispose()
    End Sub
    ''' <summary>
    ''' 比较容器大小和图元之间的关系
    ''' </summary>
    Private Sub compare(ByVal pnlshow As Panel, ByVal graphyid As Integer)
        ' Panel aspect ratio. VB's "/" on integers yields a Double, so 600 / 400 gives 1.5 with no
        ' truncation. Comparing it with Rate decides which panel side limits the box.
        Dim aimRate As Double = pnlshow.Size.Width / pnlshow.Size.Height
        ' The panel is relatively wider than the box, so height is the limit. Example: a 600x300
        ' panel with Rate 2/3 gives aimRate 2, a = 150, width = 150 and length = 100.
        If aimRate > Rate Then
            Select Case graphyid
                ' These ids keep a third of the side as margin instead of half, which gives a
                ' larger box. For a 600x300 panel and id 22 (Rate 1.5): a = 100, width = 200,
                ' length = 300.
                Case 22, 45, 46, 47, 58, 59, 60, 61, 62, 63, 64, 65, 66, 67, 89, 90, 102, 103, 104, 105, 106, 107, 108, 109, 110, 111, 112, 113, 114, 115, 116, 117, 118, 119, 120, 121, 122, 123, 124
                    a = pnlshow.Size.Height / 3
                Case Else
                    a = pnlshow.Size.Height / 2
            End Select
            width = pnlshow.Height - a
            length = width * Rate
        Else
            Select Case graphyid
                Case 22, 45, 46, 47, 58, 59, 60, 61, 62, 63, 64, 65, 66, 67, 89, 90, 102, 103, 104, 105, 106, 107, 108, 109, 110, 111, 112, 113, 114, 115, 116, 117, 118, 119, 120, 121, 122, 123, 124
                    a = pnlshow.Size.Width / 3
                Case Else
                    a = pnlshow.Size.Width / 2
            End Select
            length = pnlshow.Size.Width - a
            width = length / Rate
        End If
    End Sub
    ''' <summary>
    ''' 矩形
    ''' </summary>
    Private Sub juxing1(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        ' b is the gap between the shape and its dimension lines, and c is half the length of each
        ' end tick. With a = 150, b = 30 and c = 15.
        b = a / 5
        c = b / 2
        ' The rectangle is two thirds of the box, so starting a third of the box left of and above
        ' the center centers it. Length 150 puts x at center - 50, and the rectangle spans 100 px.
        Dim x As Single = CenterPt.X - Length / 3
        Dim y As Single = CenterPt.Y - Width / 3
        ' Old text boxes are removed from the panel before new ones are added. textCol is not
        ' cleared here, so entries from earlier calls remain in the caller's collection.
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim txtpoint As Point
        ' Text box i shows sizes(i - 1) and is named "1" or "2" by implicit conversion. sizes must
        ' hold at least two values, or the indexing throws IndexOutOfRangeException.
        For i As Integer = 1 To 2
            Dim txt As New TextBox
            txt.Name = i
            txt.Font = font
            txt.Text = sizes(i - 1)
            ' Width is six pixels per character plus one spare slot, so "3000" gives 30 px.
            txt.Width = (txt.Text.Length + 1) * 6
            txt.BackColor = Color.Black
            txt.BorderStyle = BorderStyle.None
            txt.ForeColor = Color.LawnGreen
            Select Case i
                Case 1
                    ' Sits just below the bottom dimension line, near the rectangle's horizontal
                    ' middle. The Double coordinates are rounded to Integer when the Point is
                    ' built.
                    txtpoint = New Point(x + Length / 3 - 13, y + Width * 2 / 3 + b + 2)
                Case 2
                    ' Sits just right of the right dimension line, near the top of the rectangle.
                    txtpoint = New Point(x + Length * 2 / 3 + b + 2, y + Width / 3 - 4)
            End Select
            txt.Location = txtpoint
            pnlshow.Controls.Add(txt)
            textCol.Add(txt)
        Next
        ' CInt rounds the rectangle's size to whole pixels, while x and y stay Single.
        g.DrawRectangle(Pens.Yellow, x, y, CInt(Length * 2 / 3), CInt(Width * 2 / 3)) '主线矩形
        ' Horizontal dimension line b below the rectangle's bottom edge, followed by vertical end
        ' ticks of total length 2c at both ends.
        g.DrawLine(Pens.White, x, y + CSng(Width * 2 / 3 + b), x + CSng(Length * 2 / 3), y + CSng(Width * 2 / 3 + b))
        g.DrawLine(Pens.White, x, y + CSng(Width * 2 / 3 + b - c), x, y + CSng(Width * 2 / 3 + b + c))
        g.DrawLine(Pens.White, x + CSng(Length * 2 / 3), y + CSng(Width * 2 / 3 + b - c), x + CSng(Length * 2 / 3), y + CSng(Width * 2 / 3 + b + c))
        ' Vertical dimension line b right of the rectangle, followed by horizontal ticks of total
        ' length 2c at its top and bottom ends.
        g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + b), y, x + CSng(Length * 2 / 3 + b), y + CSng(Width * 2 / 3))
        g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + b - c), y, x + CSng(Length * 2 / 3 + b + c), y)
        g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + b - c), y + CSng(Width * 2 / 3), x + CSng(Length * 2 / 3 + b + c), y + CSng(Width * 2 / 3))
    End Sub
    ''' <summary>
    ''' 园形
    ''' </summary>
    Private Sub yuanxing(ByVal pnlshow As Panel, ByVal graphyid As Integer, ByVal Length As Double, ByVal Width As Double, ByVal sizes() As Integer, ByRef textCol As Collection)
        ' Margin derivation is the same as in juxing1. The diameter uses Length while the vertical
        ' offset uses Width. With Rate 1 set by Drawgraphy, compare makes the two equal, which
        ' keeps the circle centered.
        b = a / 5
        c = b / 2
        Dim x As Single = CenterPt.X - Length / 3
        Dim y As Single = CenterPt.Y - Width / 3
        ClearPanelBoxes(pnlshow)
        pnlshow.Controls.Clear()
        Dim txtpoint As Point
        ' Only sizes(0) is shown. It labels the single vertical dimension line, which spans the
        ' circle's full height.
        Dim txt As New TextBox
        txt.Name = "1"
        txt.Font = font
        txt.Text = sizes(0)
        txt.Width = (txt.Text.Length + 1) * 6
        txt.BackColor = Color.Black
        txt.BorderStyle = BorderStyle.None
        txt.ForeColor = Color.LawnGreen

        ' Length / 3 puts the text at the circle's vertical middle relative to y, since the circle
        ' is 2/3 Length high.
        txtpoint = New Point(x + Length * 2 / 3 + b + 2, y + Length / 3 - 4)
        txt.Location = txtpoint
        pnlshow.Controls.Add(txt)
        textCol.Add(txt)
        ' The bounding square has side 2/3 Length, so the ellipse comes out as a circle.
        g.DrawEllipse(Pens.Yellow, x, y, CInt(Length * 2 / 3), CInt(Length * 2 / 3))
        ' One vertical dimension line b to the right of the circle, with ticks at its top and
        ' bottom; no horizontal dimension is drawn.
        g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + b), y, x + CSng(Length * 2 / 3 + b), y + CSng(Length * 2 / 3))
        g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + b - c), y, x + CSng(Length * 2 / 3 + b + c), y)
        g.DrawLine(Pens.White, x + CSng(Length * 2 / 3 + b - c), y + CSng(Length * 2 / 3), x + CSng(Length * 2 / 3 + b + c), y + CSng(Length * 2 / 3))
    End Sub
End Class
