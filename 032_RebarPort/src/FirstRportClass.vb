' Builds the print preview and the Excel export for the report's opening page. Init creates a
' fresh preview form, binds it to the caller's PrintDocument and attaches this class's print and
' export handlers, which Clear later detaches. During printing, BeginPrint fixes the margins and
' paper size, and PrintPage then passes the page graphics to FirstPrint. The export button runs
' ExpExcel1, which asks for a path, builds a new workbook with the 首页 sheet and writes it to disk.
Imports System.Drawing.Printing
Imports System.IO
Imports BaseControlLib.MessageHelper.MessageBoxEx
Partial Public Class FirstRportClass
    Inherits ReportBaseClass

    ''' <summary>
    ''' Holds the sheet created by the most recent ExpExcel or ExpExcel1 call, and each call
    ''' replaces it.
    ''' </summary>
    Dim curSheet1 As NPOI.HSSF.UserModel.HSSFSheet

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Disposes any earlier preview form before making a new one bound to docPrint and attaching
    ''' the handlers, and it returns True every time.
    ''' </summary>
    Public Overloads Function Init(ByRef docPrint As PrintDocument) As Boolean
        If print IsNot Nothing Then print.Dispose()
        print = New PreviewForm()
        With print
            .basePrint = Me
            .docPrint = docPrint
            .ctlPrint.Document = docPrint
            AddHandler print.docPrint.BeginPrint, AddressOf BeginPrint
            AddHandler print.docPrint.EndPrint, AddressOf EndPrint
            AddHandler print.docPrint.PrintPage, AddressOf PrintPage
            AddHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
            AddHandler print.btnExpExcel.Click, AddressOf ExpExcel1
        End With
        Return True
    End Function
    ''' <summary>
    ''' Detaches the same five handlers Init attached, so print must still be the form Init created.
    ''' </summary>
    Public Shadows Sub Clear()
        RemoveHandler print.docPrint.BeginPrint, AddressOf BeginPrint
        RemoveHandler print.docPrint.EndPrint, AddressOf EndPrint
        RemoveHandler print.docPrint.PrintPage, AddressOf PrintPage
        RemoveHandler print.docPrint.QueryPageSettings, AddressOf QueryPageSettings
        RemoveHandler print.btnExpExcel.Click, AddressOf ExpExcel1
    End Sub

    Protected Shadows Sub BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)

        boldPen = New Pen(Color.Black, 1.0!)

        ' These values are in hundredths of an inch: the side margins are 0.8 inch, the top and
        ' bottom margins are 1 inch, and the paper is 8.27 by 11.69 inches; PrintPage's
        ' MarginBounds reflects them.
        print.docPrint.DefaultPageSettings.Margins.Right = 80
        print.docPrint.DefaultPageSettings.Margins.Left = 80
        print.docPrint.DefaultPageSettings.Margins.Top = 100
        print.docPrint.DefaultPageSettings.Margins.Bottom = 100
        print.docPrint.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("自定义", 827, 1169)

        needCalcHeight = True
    End Sub

    Protected Shadows Sub EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)

    End Sub

    ''' <summary>
    ''' HasMorePages is never set and stays False, so each print run produces one page.
    ''' </summary>
    Protected Shadows Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        Dim g As Graphics = e.Graphics

        ' For example, with this paper and margins the width is 827 − 160 = 667 hundredths of an
        ' inch.
        margin = e.MarginBounds '默认可用边界

        print.pages = 0
        FirstPrint(g)


    End Sub

    Protected Shadows Sub QueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs)


    End Sub

    Public Sub ExpExcel(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Returns before any dialog or file work when isStudy is True.
        If isStudy() Then Exit Sub
        Dim filename As String = ""
        ' When Isfisrt is False, no dialog opens and no workbook is created; the sheet is added to
        ' the workbook already held, and nothing is saved.
        If Isfisrt Then
            Dim sfd As New System.Windows.Forms.SaveFileDialog()
            sfd.Filter = Me.ProjectName & "钢筋工程量计算书(*.xls)|*.xls"
            sfd.DefaultExt = "xls"
            sfd.Title = "导出地址"
            sfd.FileName = Me.ProjectName
            If sfd.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            filename = sfd.FileName
            workbook = New NPOI.HSSF.UserModel.HSSFWorkbook()
        End If
        '第一个Sheet
        If workbook.GetSheet("首页") IsNot Nothing Then
            workbook.Remove(workbook.GetSheet("首页"))
        End If
        curSheet1 = workbook.CreateSheet("首页")
        Dim rowStrings As Integer = 2
        FirstExcelHeadM(workbook, curSheet1, "首页")
        Dim index As Integer = 0
        Dim flag As Boolean = False
        ' If SetStyle fails, the method returns without saving.
        If Not SetStyle(workbook) Then Exit Sub
        Dim pa As Integer = 0
        Dim row = 3
        Dim flag1 As Boolean = False
        Dim rows As Integer = 0
        If Isfisrt Then
            Try
                ' FileMode.Create overwrites an existing file; only IOException is caught, so
                ' other errors reach the caller.
                Using fs As New FileStream(filename, FileMode.Create)
                    workbook.Write(fs)
                End Using
                ShowMessageBox("计算书另存为文件完成！", "保存成功", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            Catch ex As System.IO.IOException
                ShowMessageBox("保存文件失败！" & vbCrLf & "可能是文件正在使用中，如果有，请关闭它再重试.", "保存错误", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Unlike ExpExcel, this always prompts for a path and starts from a new workbook, so each
    ''' click writes a separate file.
    ''' </summary>
    Public Sub ExpExcel1(ByVal sender As Object, ByVal e As System.EventArgs)
        If isStudy() Then Exit Sub
        Dim filename As String = ""
        Dim sfd As New System.Windows.Forms.SaveFileDialog()
        sfd.Filter = Me.ProjectName & "钢筋工程量计算书(*.xls)|*.xls"
        sfd.DefaultExt = "xls"
        sfd.Title = "导出地址"
        sfd.FileName = Me.ProjectName
        If sfd.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        filename = sfd.FileName
        workbook = New NPOI.HSSF.UserModel.HSSFWorkbook()
        '第一个Sheet
        If workbook.GetSheet("首页") IsNot Nothing Then
            workbook.Remove(workbook.GetSheet("首页"))
        End If
        curSheet1 = workbook.CreateSheet("首页")
        Dim rowStrings As Integer = 2
        FirstExcelHeadM(workbook, curSheet1, "首页")
        Dim index As Integer = 0
        Dim flag As Boolean = False
        If Not SetStyle(workbook) Then Exit Sub
        Dim pa As Integer = 0
        Dim row = 3
        Dim flag1 As Boolean = False
        Dim rows As Integer = 0

        Try
            Using fs As New FileStream(filename, FileMode.Create)
                workbook.Write(fs)
            End Using
            ShowMessageBox("计算书另存为文件完成！", "保存成功", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
        Catch ex As System.IO.IOException
            ShowMessageBox("保存文件失败！" & vbCrLf & "可能是文件正在使用中，如果有，请关闭它再重试.", "保存错误", "", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            ' On failure the user sees two messages, the styled box followed by a standard MsgBox.
            MsgBox("导出失败！请检查文件是否占用！", MsgBoxStyle.Information, "保存错误")
        End Try
    End Sub

End Class
