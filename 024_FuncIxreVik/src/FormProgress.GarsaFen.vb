<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("GarsaFen")>
' (015's windows set the bars and labels of this window themselves: its Friend fields are open to 015.)
' What 015 GarsaFen calls of the progress window, which the tree holds here without its code: showing it
' (StartProgress), the overall bar (SetProgress), the bar of the component in hand (SetProgressCPT, with its label)
' and closing it (EndProgress); LabelTime shows the time taken so far (Label2 is its caption).
Partial Class FormProgress
    Public prgTipCPt As New System.Windows.Forms.ProgressBar With {.Location = New System.Drawing.Point(8, 90), .Size = New System.Drawing.Size(358, 23)}
    Public labelTipCPT As New System.Windows.Forms.Label With {.Location = New System.Drawing.Point(8, 70), .Size = New System.Drawing.Size(358, 15), .TextAlign = System.Drawing.ContentAlignment.MiddleCenter}
    Public Label2 As New System.Windows.Forms.Label With {.Location = New System.Drawing.Point(100, 120), .AutoSize = True, .Text = "用时："}
    Public LabelTime As New System.Windows.Forms.Label With {.Location = New System.Drawing.Point(178, 120), .AutoSize = True}
    ''' <summary>The 015 progress object that drives this window (ProgressClass2).</summary>
    Public ProClass As Object
    Private m_start As Date

    Public Sub New()
        InitializeComponent()
        Me.Controls.AddRange(New System.Windows.Forms.Control() {prgTipCPt, labelTipCPT, Label2, LabelTime})
        Me.ClientSize = New System.Drawing.Size(376, 145)
    End Sub

    Public Sub StartProgress(ByVal tipInfo As String)
        m_start = Now
        labelTip.Text = tipInfo
        prgTip.Value = 0
        prgTipCPt.Value = 0
        Me.Show()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Public Sub SetProgress(ByVal tipInfo As String, ByVal val As Double)
        labelTip.Text = tipInfo
        prgTip.Value = CInt(Math.Max(prgTip.Minimum, Math.Min(prgTip.Maximum, val)))
        ShowTime()
    End Sub

    Public Sub SetProgressCPT(ByVal tipInfo As String, ByVal val As Double)
        labelTipCPT.Text = tipInfo
        prgTipCPt.Value = CInt(Math.Max(prgTipCPt.Minimum, Math.Min(prgTipCPt.Maximum, val)))
        ShowTime()
    End Sub

    Public Sub EndProgress()
        ShowTime()
        Me.Close()
    End Sub

    Private Sub ShowTime()
        LabelTime.Text = (Now - m_start).ToString("hh\:mm\:ss")
        System.Windows.Forms.Application.DoEvents()
    End Sub
End Class
