Imports System.Windows.Forms
Public Class MarqueeProgressFrm
    ''' <summary>
    ''' зҷ»еҪ•ж—?
    ''' </summary>
    Private BeforDT As DateTime = DateTime.Now
    ''' <summary>
    ''' иҝҗиЎҢжҢҮзӨә
    ''' </summary>
    Public Property IsExec As Boolean = False

    ''' <summary>
    ''' ж ҮйўҳиөӢеҖ?
    ''' </summary>
    Public Sub SetFrmName(ByVal frmTxt As String)
        Me.Text = frmTxt
    End Sub

    ''' <summary>
    ''' дәәе·ҘиҝҗиҗҘж—¶й—ҙж ҮиҜҶ
    ''' </summary>
    Public Sub SetYunTime(ByVal timeVal As String)
        lbYunTime.Text = timeVal
    End Sub


    ''' <summary>
    ''' йҮҚж–°еЎ«е……дёҠеұӮиҝӣеәҰжқ?
    ''' </summary>
    Public Sub SetProgBarUp(ByVal progVal As Integer, Optional ByVal progTxt As String = "")
        ' The value must lie within the bar's Minimum and Maximum, which are 0 to 100 unless
        ' changed, or the assignment throws.
        progBarUp.Value = progVal
        lbUpTxt.Text = progTxt
        ' The percentage is shown as a whole number, for example "45%".
        lbPerCentUp.Text = progVal & "%"
    End Sub

    ''' <summary>
    ''' йҮҚж–°еЎ«е……дёӢеұӮиҝӣеәҰжқ?
    ''' </summary>
    Public Sub SetProgBarDown(ByVal progVal As Integer, Optional ByVal progTxt As String = "")
        progBarDown.Value = progVal
        lbDownTxt.Text = progTxt
        lbPerCentDown.Text = progVal & "%"
    End Sub


    ''' <summary>
    ''' д»ҺиҝӣеәҰжқЎејҖе§Ӣж—¶й—ҙеҲ°зӣ®ж ҮиҝӣеәҰж—¶й—ҙзҡ„еҲ°иҙ?
    ''' </summary>
    Public Sub ProgBarAfterTime()
        '' еҪ“еүҚж—¶й—ҙ
        Dim d2 As DateTime = DateTime.Now
        '' d2г?d1ж„Ҹе‘ізқҖд»Җд№Ҳдј д»Җд№Ҳ
        Dim t4 As TimeSpan = d2.Subtract(BeforDT)

        ' Hours are the whole hours of the span; minutes, seconds and milliseconds are the
        ' remainder. For 90 seconds this shows 0 hours, 1 minute, 30 seconds and 0 milliseconds.
        Dim h As Double = Math.Floor(t4.TotalHours) '' зӣёе·®зҡ„е°Ҹж—¶ж•°
        Dim m As Double = t4.Minutes '' зӣёе·®зҡ„еҲҶй’ҹж•?
        Dim s As Double = t4.Seconds '' зӣёе·®зҡ„з§’ж•?
        Dim ms As Double = t4.Milliseconds '' зӣёе·®зҡ„жҜ«з§’ж•°

        Dim infoTime As String = String.Format("жҖ»и®Ў: {0} е°Ҹж—¶, {1}еҲҶ, {2}з§? {3} жҜ«з§’", h, m, s, ms)

        lbYunTime.Text = infoTime
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' This only clears the flag. The running loop must poll IsExec to stop.
        Me.IsExec = False
    End Sub

    Private Sub MarqueeProgressFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Clears the designer's placeholder captions until the first progress update.
        lbUpTxt.Text = ""
        lbDownTxt.Text = ""
    End Sub
End Class
