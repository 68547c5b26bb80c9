''' <summary>
''' A print-preview window that lets the user page through, zoom, set up and print a report built
''' from basePrint, using docPrint as the document and ctlPrint as the preview. Navigation works on
''' ctlPrint.StartPage, which counts from zero, while TextPage shows it counting from one and pages
''' sets the upper bound. Printing fills basePrint.allowPages with the chosen page numbers before
''' calling docPrint.Print. Page setup flags basePrint.needCalcHeight before the preview is redrawn.
''' basePrint must be assigned before printing or page setup, and while pages stays 0 the Next
''' button does nothing.
''' </summary>
Public Class PreviewForm
    ''' <summary>
    ''' 打印基础类
    ''' </summary>
    Public basePrint As ReportBaseClass
    ''' <summary>
    ''' 总页数
    ''' </summary>
    Public pages As Integer = 0

    Private Sub btbClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btbClose.Click
        Me.Close()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim pd As New PrintDialog
        pd.Document = docPrint
        pd.AllowCurrentPage = True
        pd.AllowSomePages = True
        pd.PrinterSettings.MinimumPage = 1
        ' The highest page the dialog allows comes from basePrint.thisPage, not pages, and the
        ' page range starts at 1 to 1, so SomePages defaults to the first page only.
        pd.PrinterSettings.MaximumPage = basePrint.thisPage
        pd.PrinterSettings.FromPage = 1
        pd.PrinterSettings.ToPage = 1
        If pd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Cleared on each confirmed print, so a job holds only the pages added below, each
            ' page number string used as both key and value.
            basePrint.allowPages.Clear()
            If pd.PrinterSettings.PrintRange = Printing.PrintRange.CurrentPage Then
                ' StartPage counts from zero, so with StartPage 2 the page added is "3".
                basePrint.allowPages.Add(CStr(ctlPrint.StartPage + 1), CStr(ctlPrint.StartPage + 1))
            Else
                Dim p As Integer
                If pd.PrinterSettings.PrintRange = Printing.PrintRange.SomePages Then
                    Dim pStart As Integer = pd.PrinterSettings.FromPage
                    Dim pTo As Integer = pd.PrinterSettings.ToPage
                    For p = pStart To pTo
                        ' With FromPage 2 and ToPage 4, the keys "2", "3" and "4" are added.
                        basePrint.allowPages.Add(CStr(p), CStr(p))
                    Next
                Else
                    ' Any other range, such as all pages, adds every page from 1 to thisPage.
                    For p = 1 To basePrint.thisPage
                        basePrint.allowPages.Add(CStr(p), CStr(p))
                    Next
                End If
            End If
            docPrint.Print()
        End If
    End Sub

    Private Sub btnSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetting.Click
        Dim PageSetupDlg1 As New PageSetupDialog
        Dim centimeters As Printing.Margins
        Dim a4Size As Printing.PaperSize
        ' The current margins are kept so they can be written back if the dialog is cancelled.
        centimeters = docPrint.DefaultPageSettings.Margins
        ' PaperSize takes hundredths of an inch, so this is 8.27 by 11.69 inches.
        a4Size = New Printing.PaperSize("A4", 827, 1169)
        With PageSetupDlg1
            .Document = docPrint
            .PageSettings = docPrint.DefaultPageSettings
            ' Display units are hundredths of an inch, so a margin of 100 becomes 254 tenths of a
            ' millimetre.
            .PageSettings.Margins = Printing.PrinterUnitConvert.Convert(centimeters, Drawing.Printing.PrinterUnit.Display, Drawing.Printing.PrinterUnit.TenthsOfAMillimeter)
            .PageSettings.PaperSize = a4Size
        End With

        If (PageSetupDlg1.ShowDialog() = DialogResult.OK) Then
            docPrint.DefaultPageSettings = PageSetupDlg1.PageSettings
            basePrint.needCalcHeight = True
            ctlPrint.InvalidatePreview()
        Else
            docPrint.DefaultPageSettings.Margins = centimeters
        End If
    End Sub

    Private Sub btnPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPre.Click
        ' Stops at the first page, where StartPage is 0.
        If ctlPrint.StartPage > 0 Then
            ctlPrint.StartPage -= 1
            TextPage.Text = ctlPrint.StartPage + 1
        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' With pages 5, the last StartPage reachable is 4.
        If ctlPrint.StartPage < pages - 1 Then
            ctlPrint.StartPage += 1
            TextPage.Text = ctlPrint.StartPage + 1
        End If
    End Sub

    Private Sub cmbDisplay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDisplay.SelectedIndexChanged
        ' Index 0 shows one page at full size, 1 two pages side by side at half size, 2 a
        ' two-by-two grid at half size; any other index changes nothing.
        Select Case cmbDisplay.SelectedIndex
            Case 0
                ctlPrint.Columns = 1
                ctlPrint.Zoom = 1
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

    Private Sub TextPage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextPage.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                ' A number from 1 to pages moves to that page, and any other number jumps to the
                ' last page.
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

    ''' <summary>
    ''' Runs the same check as Enter when the box loses focus, so an edit is applied without
    ''' pressing Enter.
    ''' </summary>
    Private Sub TextPage_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextPage.Leave
        Try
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

    Private Sub cmbZoom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbZoom.TextChanged
        Dim scaleValue As String = ""
        ' The percent sign is optional, so "75%" and "75" both set Zoom to 0.75.
        If cmbZoom.Text.Contains("%") Then
            scaleValue = cmbZoom.Text.Replace("%", "")
        Else
            scaleValue = cmbZoom.Text
        End If
        ' Text that is not numeric leaves the zoom unchanged.
        If (IsNumeric(scaleValue)) Then
            ctlPrint.Zoom = CDbl(scaleValue) * 0.01
        End If

    End Sub
End Class
