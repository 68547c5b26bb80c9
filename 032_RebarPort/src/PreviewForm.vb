' Shows a print preview of the document docPrint in the preview control ctlPrint, whose pages come
' from basePrint, and lets the user page through, zoom, change the layout, set up the page and
' print. The caller must set pages to the total page count, because every navigation handler
' clamps against it. Printing records the chosen page numbers, as text, in basePrint.allowPages
' before calling docPrint.Print. The exit button also sets a flag shared by all instances.
Imports System.Drawing.Printing
Imports BaseControlLib.MessageHelper
Imports DevExpress.XtraGrid


Public Class PreviewForm
    Public basePrint As ReportBaseClass
    Dim timer1 As System.Timers.Timer
    Public pages As Integer = 0
    Public Shared isExit As Boolean = False

    '工程名称
    Public ProjectName As String = ""
    Public gridC As GridControl = Nothing
    Public Sub New()
        InitializeComponent()
    End Sub
    Private Sub btbClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btbClose.Click
        timer1 = New System.Timers.Timer(1000)
        timer1.Start()
        timer1.Close()
        Dispose()
        Me.Close()
    End Sub
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim dialog As New PrintDialog()
        dialog.Document = docPrint
        dialog.AllowCurrentPage = True
        dialog.AllowSomePages = True
        dialog.PrinterSettings.MinimumPage = 1
        ' The dialog's highest page number is taken from basePrint.thisPage.
        dialog.PrinterSettings.MaximumPage = basePrint.thisPage
        dialog.PrinterSettings.FromPage = 1
        dialog.PrinterSettings.ToPage = 1
        If dialog.ShowDialog() = DialogResult.OK Then
            ' Cleared first so that pages chosen for an earlier print do not carry over into this
            ' one.
            basePrint.allowPages.Clear()
            If dialog.PrinterSettings.PrintRange = PrintRange.CurrentPage Then
                '当前页
                basePrint.allowPages.Add(CStr(ctlPrint.StartPage + 1), CStr(ctlPrint.StartPage + 1))
            ElseIf dialog.PrinterSettings.PrintRange = PrintRange.SomePages Then
                '某几页
                For i As Integer = dialog.PrinterSettings.FromPage To dialog.PrinterSettings.ToPage
                    basePrint.allowPages.Add(CStr(i), CStr(i))
                Next
            Else
                '全部
                For i As Integer = 1 To basePrint.thisPage
                    basePrint.allowPages.Add(CStr(i), CStr(i))
                Next
            End If

            docPrint.Print()
        End If
    End Sub

    Private Sub btnSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetting.Click
        Dim dlg As New PageSetupDialog()
        Dim margin As Margins = docPrint.DefaultPageSettings.Margins
        ' PaperSize takes hundredths of an inch, so 827 x 1169 is A4, and it is set each time the
        ' dialog opens.
        Dim ps As New System.Drawing.Printing.PaperSize("A4", 827, 1169)
        With dlg
            .Document = docPrint
            ' This is the document's own settings object, so the margin and paper changes below
            ' act on docPrint directly.
            .PageSettings = docPrint.DefaultPageSettings
            ' The margins are converted from display units (hundredths of an inch) to tenths of a
            ' millimetre before the dialog shows them.
            .PageSettings.Margins = PrinterUnitConvert.Convert(margin, PrinterUnit.Display, PrinterUnit.TenthsOfAMillimeter)
            .PageSettings.PaperSize = ps
        End With
        If dlg.ShowDialog() = DialogResult.OK Then
            docPrint.DefaultPageSettings = dlg.PageSettings
            ' Flags basePrint to recalculate heights for the new page settings, then redraws the
            ' preview.
            basePrint.needCalcHeight = True
            ctlPrint.InvalidatePreview()
        Else
            ' On cancel the unconverted margins saved earlier are put back.
            docPrint.DefaultPageSettings.Margins = margin
        End If
    End Sub

    Private Sub btnPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPre.Click
        ' The text box shows the one-based page number, while StartPage is zero-based.
        If ctlPrint.StartPage > 0 Then
            ctlPrint.StartPage -= 1
            TextPage.Text = ctlPrint.StartPage + 1
        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' The last page index is pages - 1, so this stops there.
        If ctlPrint.StartPage < pages - 1 Then
            ctlPrint.StartPage += 1
            TextPage.Text = ctlPrint.StartPage + 1
        End If
    End Sub
    ''' <summary>
    ''' Holds the zoom text from the time the combo box was clicked, and is used to skip unchanged
    ''' input and to restore invalid input.
    ''' </summary>
    Private preValue As String = ""
    Private Sub cmbZoom_Click(sender As Object, e As EventArgs) Handles cmbZoom.Click
        preValue = cmbZoom.Text
    End Sub
    ''' <summary>
    ''' For example, "150%" becomes "150", which sets a zoom of 1.5.
    ''' </summary>
    Private Sub cmbZoom_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbZoom.TextChanged
        Dim str As String = cmbZoom.Text.Replace("%", "").ToLower
        Dim strValue As String = preValue.Replace("%", "").ToLower
        ' Empty text is ignored, so the user can clear the box while typing.
        If String.IsNullOrWhiteSpace(str) Then '为空
            Return
        End If
        If strValue.Equals(str) Then
            Return
        End If
        If BoolZoomValue(str) Then '是数字

            Dim iValue As Integer
            iValue = CInt(str)
            ctlPrint.Zoom = iValue * 0.01
        Else
            ' Restoring the old text raises TextChanged again, which then returns at the equality
            ' check.
            cmbZoom.Text = preValue
        End If
    End Sub
    ''' <summary>
    ''' Shows a message and returns False for text that is not a positive whole number. CInt(value)
    ''' &lt;&gt; value also rejects numeric text without a dot, such as "1e-1", whose value 0.1
    ''' rounds to 0.
    ''' </summary>
    Private Function BoolZoomValue(ByVal value As String) As Boolean
        If Not IsNumeric(value) OrElse value.Contains(".") Then

            MessageBoxEx.ShowMessageBox("缩放值必须为正整数", "提示", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            Return False
        End If
        If CInt(value) <> value OrElse CInt(value) <= 0 Then

            MessageBoxEx.ShowMessageBox("缩放值必须为正整数", "提示", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            Return False

        End If
        Return True
    End Function

    Private Sub cmbDisplay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDisplay.SelectedIndexChanged
        ' Index 0 shows one page at 100%, index 1 two pages side by side at 50%, and index 2 a 2 x
        ' 2 grid at 50%.
        Select Case cmbDisplay.SelectedIndex
            Case 0
                ctlPrint.Columns = 1
                ctlPrint.Zoom = 1.0
                ctlPrint.Rows = 1
            Case 1
                ctlPrint.Columns = 2
                ctlPrint.Zoom = 0.5
                ctlPrint.Rows = 1
            Case 2
                ctlPrint.Columns = 2
                ctlPrint.Zoom = 0.5
                ctlPrint.Rows = 2
        End Select
        Me.Focus()
    End Sub
    Private Sub TextPage_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextPage.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                ' Numbers outside 1..pages jump to the last page. Text that is not a number makes
                ' CInt throw, and the catch shows the current page again.
                If 0 < CInt(TextPage.Text) And CInt(TextPage.Text) <= pages Then
                    ctlPrint.StartPage = CInt(TextPage.Text) - 1
                Else
                    TextPage.Text = pages
                    ctlPrint.StartPage = pages - 1
                End If
                Me.Focus()
            Catch ex As Exception
                TextPage.Text = ctlPrint.StartPage + 1
            End Try
        End If
    End Sub
    Private Sub TextPage_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextPage.Leave
        Try
            ' Applies the same checks as the Enter key when focus leaves the box.
            If 0 < CInt(TextPage.Text) And CInt(TextPage.Text) <= pages Then
                ctlPrint.StartPage = CInt(TextPage.Text) - 1
            Else
                TextPage.Text = pages
                ctlPrint.StartPage = pages - 1
            End If
        Catch ex As Exception
            TextPage.Text = ctlPrint.StartPage + 1
        End Try
    End Sub

    Private Sub BtnExit_Click(sender As Object, e As EventArgs) Handles BtnExit.Click
        ' isExit is Shared, so once set it stays True for every instance.
        isExit = True
        Me.Close()
    End Sub
End Class
