' Covers the working area with a topmost window and draws a list of GuidVo steps one at a time.
' Each showMask call adds a UI instance in the bottom-right corner and a HintUC next to the step's
' automation element. It also sets gw.Clip to a geometry that covers the window except the
' element's bounding rectangle. A left click on gw moves to the next step or closes the window,
' depending on the current step's Gj1. abreak and btnYN are Shared flags set by the UI instance's
' events.
Imports System.Windows.Automation
Imports System.ComponentModel
Imports GarsaFen.HintUC
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class GuidWin
    ''' <summary>
    ''' Kept across steps; each showMask first unions it with the full window rectangle, which fills
    ''' the previous cut-out, before excluding the new rectangle.
    ''' </summary>
    Private borGeometry As New PathGeometry
    ''' <summary>
    ''' Holds the same list object the caller passed in, so clearing it here clears the caller's
    ''' list.
    ''' </summary>
    Dim list As List(Of GuidVo)
    ''' <summary>
    ''' Next list position to draw; showMask advances it only after a step is drawn without an
    ''' exception, so index - 1 is the step on screen.
    ''' </summary>
    Dim index As Integer = 0
    Public Shared num As Integer
    ''' <summary>
    ''' Step number shown in the label; only the ste = 1 branch of showMask advances it.
    ''' </summary>
    Public the As Integer = 1
    Public Shared abreak As Boolean = False
    Public point As Rect
    Public Shared btnYN As Boolean = False
    Public ste As Integer
    ''' <summary>
    ''' Gj1 values for which a click on gw moves on to the next step.
    ''' </summary>
    Dim strs As String() = {"caid", "ksfw", "info", "xxl", "htqy", "xm", "shux", "stkz", "bb", "gj", "lt", "q", "b", "l"}

    ''' <summary>
    ''' When Yn is True, gl must hold at least one step, because step one is drawn here and a
    ''' missing or empty list throws. The num parameter hides the Shared field num, so the = num
    ''' sets only the instance counter.
    ''' </summary>
    Public Sub New(bs As Integer, Optional gl As List(Of GuidVo) = Nothing, Optional num As Integer = 0, Optional Yn As Boolean = True)

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Topmost = True
        ''窗口高度 = 系统桌面高度
        Me.Height = SystemInformation.WorkingArea.Height
        ''窗口宽度 = 系统桌面宽度
        Me.Width = SystemInformation.WorkingArea.Width
        ''计算窗口顶部 = 0
        ''计算窗口左边 = 0
        Me.Left = 0
        Me.Top = 0
        list = gl
        '赋值步数
        the = num
        '赋值场布或施工阶段
        ste = bs
        can.Children.Clear()
        If Yn Then
            showMask(index + 1, list.Item(index).Uc1, list.Item(index).Content1, list.Item(index).Jd1)
        End If
    End Sub

    Public Sub showMask(xh As Integer, ae As AutomationElement, con As String, jd As String, Optional gj As String = Nothing)
        ''自定义控件 实例化
        Dim uiPanel As UI = New UI
        AddHandler uiPanel.mainHintEvent, AddressOf ui_mainHintEvent
        AddHandler uiPanel.optionHintEvent, AddressOf ui_optionHintEvent

        ' ste chooses the label: 1 shows an n/13 count and advances the counter; 2 and 3 show n/6
        ' and make xml visible from the second step on; any other value leaves the label unset.
        If ste = 1 Then
            ''控件显示步数
            uiPanel.lab.Content = the.ToString + "/13步"
            uiPanel.xml.Visibility = Visibility.Hidden
            the += 1
        ElseIf ste = 2 Then
            If the < 2 Then
                uiPanel.xml.Visibility = Visibility.Hidden
            Else
                uiPanel.xml.Visibility = Visibility.Visible
            End If
            uiPanel.lab.Content = the.ToString + "/6步"
        ElseIf ste = 3 Then
            If the < 2 Then
                uiPanel.xml.Visibility = Visibility.Hidden
            Else
                uiPanel.xml.Visibility = Visibility.Visible
            End If
            uiPanel.btnclick4.Content = "信息定义"
            uiPanel.lab.Content = the.ToString + "/6步"
        End If

        uiPanel.jd.Content = list.Item(index).Jd1

        '向画布添加自定义控件
        Canvas.SetRight(uiPanel, 0)
        Canvas.SetBottom(uiPanel, 0)
        can.Children.Add(uiPanel)

        ''实例化自定义引导控件
        Dim hu As HintUC = New HintUC(xh.ToString, con)
        ''实例化矩形
        Dim rect1 As New RectangleGeometry()
        Dim rect2 As New RectangleGeometry()
        ''给控件Ui寻找附着点
        Try
            point = ae.Current.BoundingRectangle
            ''矩形设置属性reit控制Gw窗口大小
            rect1.Rect = New Rect(0, 0, Me.Width, Me.Height)
            ''合并Geometry
            borGeometry = Geometry.Combine(borGeometry, rect1, (GeometryCombineMode.Union), Nothing)
            gw.Clip = borGeometry
            ''矩形第二次设置属性避免Ui挡住引导控件，并从Geometry中排除
            rect2.Rect = New Rect(point.Left, point.Top, point.Width, point.Height)
            borGeometry = Geometry.Combine(borGeometry, rect2, (GeometryCombineMode.Exclude), Nothing)
            gw.Clip = borGeometry
            ' These two tags redo the clip. For "view" the hole is four element widths wide and
            ' the hint sits above and to the right; for "ztl" the hole is the element itself with
            ' the hint above it.
            If list.Item(index).Gj1 = "view" Or list.Item(index).Gj1 = "ztl" Then
                point = ae.Current.BoundingRectangle
                rect1.Rect = New Rect(0, 0, Me.Width, Me.Height)
                borGeometry = Geometry.Combine(borGeometry, rect1, (GeometryCombineMode.Union), Nothing)
                gw.Clip = borGeometry
                If list.Item(index).Gj1 = "view" Then
                    rect2.Rect = New Rect(point.Left, point.Top, point.Width * 4, point.Height)
                    borGeometry = Geometry.Combine(borGeometry, rect2, (GeometryCombineMode.Exclude), Nothing)
                    gw.Clip = borGeometry
                    Canvas.SetLeft(hu, point.Left + point.Width + 30)
                    Canvas.SetTop(hu, point.Top - hu.Height - 30)
                Else
                    rect2.Rect = New Rect(point.Left, point.Top, point.Width, point.Height)
                    borGeometry = Geometry.Combine(borGeometry, rect2, (GeometryCombineMode.Exclude), Nothing)
                    gw.Clip = borGeometry
                    Canvas.SetLeft(hu, point.Left + 30)
                    Canvas.SetTop(hu, point.Top - hu.Height - 30)
                End If
                hu.bottom.Visibility = Visibility.Visible
            ElseIf point.Left + point.Width + hu.Width < Me.Width Then
                Canvas.SetLeft(hu, point.Left + point.Width + 30)
                Canvas.SetTop(hu, point.Top)
                hu.left.Visibility = Visibility.Visible
            ElseIf point.Left + point.Width + hu.Width > Me.Width AndAlso point.Left - hu.Width - 15 > 0 Then
                Canvas.SetLeft(hu, point.Left - hu.Width - 30)
                Canvas.SetTop(hu, point.Top)
                hu.right.Visibility = Visibility.Visible
            ElseIf point.Left + point.Width + hu.Width > Me.Width AndAlso point.Left - hu.Width - 15 < 0 AndAlso point.Top + point.Height + hu.Height < Me.Height Then
                Canvas.SetLeft(hu, point.Left + hu.Width + 30)
                Canvas.SetTop(hu, point.Top + point.Height + 30)
                hu.top.Visibility = Visibility.Visible
            ElseIf point.Left + point.Width + hu.Width > Me.Width AndAlso point.Left - hu.Width - 15 < 0 AndAlso point.Top + point.Height + hu.Height > Me.Height Then
                Canvas.SetLeft(hu, point.Left + hu.Width + 30)
                Canvas.SetTop(hu, point.Top - hu.Height - 30)
                hu.bottom.Visibility = Visibility.Visible
            End If

            ''Canvas向画布添加引导控件
            can.Children.Add(hu)
            index += 1
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sets the Shared abreak flag, empties the shared step list and closes the window.
    ''' </summary>
    Private Sub ui_mainHintEvent()
        abreak = True
        list.Clear()
        Close()
    End Sub

    ''' <summary>
    ''' Only sets the Shared btnYN flag; the window stays open.
    ''' </summary>
    Private Sub ui_optionHintEvent()
        btnYN = True
    End Sub

    Private Sub gw_MouseLeftButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        Try
            ' index - 1 is the step now shown. Tags in strs advance on a click, "statusbar"
            ' closes the window, and other tags ignore the click. Before the first step the
            ' lookup throws, and on the last step the click does nothing.
            If strs.Contains(list.Item(index - 1).Gj1) AndAlso index < list.Count Then
                ' Removes the previous step's UI instance and hint first, since showMask adds a
                ' new pair each time.
                can.Children.Clear()
                showMask(index + 1, list.Item(index).Uc1, list.Item(index).Content1, list.Item(index).Jd1)
            ElseIf list.Item(index - 1).Gj1 = "statusbar" Then
                Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub gw_Closing(sender As Object, e As CancelEventArgs)

    End Sub

    Private Sub gw_Closed(sender As Object, e As EventArgs)

    End Sub
End Class
