' BaseControlLib.Progress: the progress windows that the program shows while a long piece of work runs.
' Written from their callers (the library is absent from the first commit). Every one is used the same way:
' Start() opens the window, SetTipInfo/SetProgress report while the caller works, Close() takes it away.
' The caller does its work on its own (Revit's) thread and calls in only now and then, so each window runs
' on a thread of its own with its own message loop, and keeps painting and counting while the caller is busy.
'   MarqueeProgress      a running bar and a line of text
'   MarqueeTimeProgress  the same with the time spent so far, and a Cancel button
'   SingleProgress       one bar with its percentage and text, and a Cancel button
'   DoubleProgress       a bar for the whole job and one for the component in hand (CPT), and a Cancel button
' Cancel marks the job as cancelled; the caller's next report (SetTipInfo, SetProgress, SetProgressCPT) then
' throws Exceptions.ProgressException, which the callers catch as "cancelled by the user".
' GetNumTime gives the time from Start to Close (or to now while the window is up) as text, "" before any Start.
Imports System.Threading

Namespace Progress

    Friend Enum ProgressKind
        Marquee
        MarqueeTime
        [Single]
        [Double]
    End Enum

    ''' <summary>
    ''' Holds one progress window of a kind: opens it on its own thread, passes the caller's reports on to it and
    ''' closes it. The shared classes below each keep one of these.
    ''' </summary>
    Friend NotInheritable Class ProgressHost
        Private ReadOnly kind As ProgressKind
        Private ReadOnly gate As New Object()
        Private window As ProgressWindow
        Private uiThread As Thread
        Private watch As Stopwatch
        Private spent As TimeSpan
        Private cancelled As Integer
        Private tip As String = ""
        Private mainValue As Double
        Private cptTip As String = ""
        Private cptValue As Double

        Public Sub New(ByVal kind As ProgressKind)
            Me.kind = kind
        End Sub

        Public ReadOnly Property CanCancel As Boolean
            Get
                Return kind <> ProgressKind.Marquee
            End Get
        End Property

        Public Sub Start()
            ' A window left open by an earlier run is closed first, so only one shows.
            Close()
            SyncLock gate
                Interlocked.Exchange(cancelled, 0)
                tip = "" : mainValue = 0 : cptTip = "" : cptValue = 0
                spent = TimeSpan.Zero
                watch = Stopwatch.StartNew()
                Dim ready As New ManualResetEvent(False)
                uiThread = New Thread(Sub() RunWindow(ready))
                uiThread.SetApartmentState(ApartmentState.STA)
                uiThread.IsBackground = True
                uiThread.Start()
                ' The caller goes on only once the window is up (or has failed to open).
                ready.WaitOne(10000)
            End SyncLock
        End Sub

        Private Sub RunWindow(ByVal ready As ManualResetEvent)
            Try
                Dim w As New ProgressWindow(kind, Me)
                AddHandler w.Shown, Sub() ready.Set()
                window = w
                Application.Run(w)
            Catch ex As Exception
                ' No screen to show it on: the work goes on without a window.
            Finally
                window = Nothing
                ready.Set()
            End Try
        End Sub

        Public Sub Close()
            Dim w As ProgressWindow
            Dim t As Thread
            SyncLock gate
                w = window
                t = uiThread
                uiThread = Nothing
                If watch IsNot Nothing AndAlso watch.IsRunning Then
                    watch.Stop()
                    spent = watch.Elapsed
                End If
            End SyncLock
            If w IsNot Nothing Then
                Try
                    w.BeginInvoke(New MethodInvoker(AddressOf w.CloseByOwner))
                Catch ex As InvalidOperationException
                    ' The window has already gone.
                End Try
            End If
            If t IsNot Nothing Then t.Join(10000)
        End Sub

        ''' <summary>Throws ProgressException once the user has cancelled this run.</summary>
        Public Sub ThrowIfCancelled()
            If Interlocked.CompareExchange(cancelled, 0, 0) = 1 Then Throw New Exceptions.ProgressException()
        End Sub

        Friend Sub MarkCancelled()
            Interlocked.Exchange(cancelled, 1)
        End Sub

        Public Sub SetTip(ByVal text As String)
            ThrowIfCancelled()
            tip = If(text, "")
            Refresh()
        End Sub

        Public Sub SetMain(ByVal text As String, ByVal value As Double)
            ThrowIfCancelled()
            If text IsNot Nothing Then tip = text
            mainValue = value
            Refresh()
        End Sub

        Public Sub SetCpt(ByVal text As String, ByVal value As Double)
            ThrowIfCancelled()
            If text IsNot Nothing Then cptTip = text
            cptValue = value
            Refresh()
        End Sub

        Public ReadOnly Property MainProgress As Double
            Get
                Return mainValue
            End Get
        End Property

        Public ReadOnly Property CptProgress As Double
            Get
                Return cptValue
            End Get
        End Property

        Friend ReadOnly Property Elapsed As TimeSpan
            Get
                Dim w = watch
                If w Is Nothing Then Return TimeSpan.Zero
                Return If(w.IsRunning, w.Elapsed, spent)
            End Get
        End Property

        Public Function GetNumTime() As String
            If watch Is Nothing Then Return ""
            Return FormatTime(Elapsed)
        End Function

        ''' <summary>The time as the messages show it: 5秒, 2分5秒, 1小时0分5秒.</summary>
        Friend Shared Function FormatTime(ByVal span As TimeSpan) As String
            Dim seconds As Long = CLng(Math.Floor(span.TotalSeconds))
            Dim h As Long = seconds \ 3600
            Dim m As Long = (seconds Mod 3600) \ 60
            Dim s As Long = seconds Mod 60
            If h > 0 Then Return String.Format("{0}小时{1}分{2}秒", h, m, s)
            If m > 0 Then Return String.Format("{0}分{1}秒", m, s)
            Return String.Format("{0}秒", s)
        End Function

        ' The reports are handed to the window's own thread; the caller does not wait for the repaint.
        Private Sub Refresh()
            Dim w = window
            If w Is Nothing Then Return
            Try
                w.BeginInvoke(New Action(Of String, Double, String, Double)(AddressOf w.ShowState), tip, mainValue, cptTip, cptValue)
            Catch ex As InvalidOperationException
                ' The window is closing.
            End Try
        End Sub
    End Class

    ''' <summary>The window itself; every member runs on the window's own thread.</summary>
    Friend NotInheritable Class ProgressWindow
        Inherits Form

        Private ReadOnly host As ProgressHost
        Private ReadOnly kind As ProgressKind
        Private ReadOnly lblTip As New Label()
        Private ReadOnly barMain As New ProgressBar()
        Private ReadOnly lblCpt As New Label()
        Private ReadOnly barCpt As New ProgressBar()
        Private ReadOnly lblTime As New Label()
        Private ReadOnly btnCancel As New Button()
        Private WithEvents clock As New System.Windows.Forms.Timer() With {.Interval = 500}
        Private closingByOwner As Boolean

        Public Sub New(ByVal kind As ProgressKind, ByVal host As ProgressHost)
            Me.kind = kind
            Me.host = host
            Text = "请稍候"
            FormBorderStyle = FormBorderStyle.FixedDialog
            ControlBox = False
            ShowInTaskbar = False
            TopMost = True
            StartPosition = FormStartPosition.CenterScreen
            Font = New Font("宋体", 9.0!)
            ClientSize = New Size(420, If(kind = ProgressKind.Double, 150, 100))

            lblTip.SetBounds(12, 10, 396, 20)
            lblTip.AutoEllipsis = True
            barMain.SetBounds(12, 34, 396, 20)
            barMain.Minimum = 0
            barMain.Maximum = 100
            Controls.Add(lblTip)
            Controls.Add(barMain)
            Dim bottom As Integer = 62
            If kind = ProgressKind.Marquee OrElse kind = ProgressKind.MarqueeTime Then
                barMain.Style = ProgressBarStyle.Marquee
                barMain.MarqueeAnimationSpeed = 30
            End If
            If kind = ProgressKind.Double Then
                lblCpt.SetBounds(12, 62, 396, 20)
                lblCpt.AutoEllipsis = True
                barCpt.SetBounds(12, 86, 396, 20)
                barCpt.Minimum = 0
                barCpt.Maximum = 100
                Controls.Add(lblCpt)
                Controls.Add(barCpt)
                bottom = 114
            End If
            If kind <> ProgressKind.Marquee Then
                lblTime.SetBounds(12, bottom + 6, 300, 20)
                Controls.Add(lblTime)
                btnCancel.Text = "取消"
                btnCancel.SetBounds(333, bottom + 2, 75, 25)
                AddHandler btnCancel.Click, AddressOf CancelClicked
                Controls.Add(btnCancel)
            End If
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            If kind <> ProgressKind.Marquee Then clock.Start()
            ShowTime()
        End Sub

        Friend Sub ShowState(ByVal tip As String, ByVal mainValue As Double, ByVal cptTip As String, ByVal cptValue As Double)
            lblTip.Text = tip
            If barMain.Style <> ProgressBarStyle.Marquee Then
                barMain.Value = ToPercent(mainValue)
                If kind = ProgressKind.Single Then lblTip.Text = String.Format("{0}  {1}%", tip, ToPercent(mainValue))
            End If
            If kind = ProgressKind.Double Then
                lblCpt.Text = cptTip
                barCpt.Value = ToPercent(cptValue)
            End If
        End Sub

        Private Shared Function ToPercent(ByVal value As Double) As Integer
            If Double.IsNaN(value) OrElse value < 0 Then Return 0
            If value > 100 Then Return 100
            Return CInt(Math.Floor(value))
        End Function

        Private Sub ShowTime()
            If kind <> ProgressKind.Marquee Then lblTime.Text = "已用时：" & ProgressHost.FormatTime(host.Elapsed)
        End Sub

        Private Sub clock_Tick(sender As Object, e As EventArgs) Handles clock.Tick
            ShowTime()
        End Sub

        Private Sub CancelClicked(sender As Object, e As EventArgs)
            host.MarkCancelled()
            btnCancel.Enabled = False
            lblTip.Text = "正在取消..."
        End Sub

        Friend Sub CloseByOwner()
            closingByOwner = True
            clock.Stop()
            Close()
        End Sub

        ' Only the caller's Close() takes the window away; the user closing it (Alt+F4) counts as Cancel where
        ' there is one.
        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            If Not closingByOwner AndAlso e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                If host.CanCancel AndAlso btnCancel.Enabled Then CancelClicked(Me, EventArgs.Empty)
            End If
            MyBase.OnFormClosing(e)
        End Sub
    End Class

    ''' <summary>A running bar with a line of text, for work whose length is not known.</summary>
    Public NotInheritable Class MarqueeProgress
        Private Shared ReadOnly host As New ProgressHost(ProgressKind.Marquee)

        Private Sub New()
        End Sub

        Public Shared Sub Start()
            host.Start()
        End Sub

        Public Shared Sub SetTipInfo(ByVal tipInfo As String)
            host.SetTip(tipInfo)
        End Sub

        Public Shared Sub Close()
            host.Close()
        End Sub
    End Class

    ''' <summary>A running bar with a line of text and the time spent so far; it can be cancelled.</summary>
    Public NotInheritable Class MarqueeTimeProgress
        Private Shared ReadOnly host As New ProgressHost(ProgressKind.MarqueeTime)

        Private Sub New()
        End Sub

        Public Shared Sub Start()
            host.Start()
        End Sub

        Public Shared Sub SetTipInfo(ByVal tipInfo As String)
            host.SetTip(tipInfo)
        End Sub

        Public Shared Sub Close()
            host.Close()
        End Sub

        Public Shared Function GetNumTime() As String
            Return host.GetNumTime()
        End Function
    End Class

    ''' <summary>One bar that the caller fills in percent (0 to 100), with its text; it can be cancelled.</summary>
    Public NotInheritable Class SingleProgress
        Private Shared ReadOnly host As New ProgressHost(ProgressKind.Single)

        Private Sub New()
        End Sub

        Public Shared Sub Start()
            host.Start()
        End Sub

        Public Shared Sub SetProgress(ByVal tipInfo As String, ByVal value As Double)
            host.SetMain(tipInfo, value)
        End Sub

        Public Shared Sub SetProgressTipInfo(ByVal tipInfo As String)
            host.SetTip(tipInfo)
        End Sub

        Public Shared Sub Close()
            host.Close()
        End Sub

        Public Shared Function GetNumTime() As String
            Return host.GetNumTime()
        End Function
    End Class

    ''' <summary>
    ''' Two bars in percent: the whole job (SetProgress) and the component in hand (SetProgressCPT); it can be
    ''' cancelled.
    ''' </summary>
    Public NotInheritable Class DoubleProgress
        Private Shared ReadOnly host As New ProgressHost(ProgressKind.Double)

        Private Sub New()
        End Sub

        Public Shared Sub Start()
            host.Start()
        End Sub

        Public Shared Sub SetProgress(ByVal value As Double)
            host.SetMain(Nothing, value)
        End Sub

        Public Shared Sub SetProgress(ByVal tipInfo As String, ByVal value As Double)
            host.SetMain(tipInfo, value)
        End Sub

        Public Shared Sub SetProgressCPT(ByVal tipInfo As String, ByVal value As Double)
            host.SetCpt(tipInfo, value)
        End Sub

        Public Shared Function GetCurProgress() As Double
            Return host.MainProgress
        End Function

        Public Shared Function GetCurProgressCPT() As Double
            Return host.CptProgress
        End Function

        Public Shared Sub Close()
            host.Close()
        End Sub

        Public Shared Function GetNumTime() As String
            Return host.GetNumTime()
        End Function
    End Class

End Namespace
