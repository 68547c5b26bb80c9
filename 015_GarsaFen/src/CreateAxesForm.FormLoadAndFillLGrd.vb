' Loading the form prepares a per-document data store inside a Revit transaction, then sets up the
' grids, a black preview bitmap and an AxesOrder helper that fills the left/right, down/up, angle
' and length grids before GeneralPic draws. FillLGrd writes one row's number and two values. Each
' RowsAdded handler sets column 2 of the row before the last to 1 and renumbers the rows from 1.
Imports Autodesk.Revit.DB
Imports FuncIxreVik
Imports RevitLibIxreVik

Partial Public Class CreateAxesForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets the RowsAdded handlers below attach to these grids through their Handles
    ''' clauses.
    ''' </summary>
    Public WithEvents grdDown As System.Windows.Forms.DataGridView
    Public WithEvents grdLeft As System.Windows.Forms.DataGridView
    Public WithEvents grdRight As System.Windows.Forms.DataGridView
    Public WithEvents RadioZX As System.Windows.Forms.RadioButton
    Public WithEvents grdUp As System.Windows.Forms.DataGridView

    Private Sub AxesForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Revit allows document changes only inside a started transaction. If creating the store
        ' fails, the transaction is rolled back while still started, the stack trace and message
        ' are shown, and loading goes on.
        Dim tr As New Transaction(PubModule.doc, "生成数据集")
        Try
            tr.Start()
            m_data = New RevitLibIxreVik.DataSaveInDataStorage(PubModule.doc)
            tr.Commit()
        Catch ex As Exception
            If tr.GetStatus() = TransactionStatus.Started Then tr.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
        Me.Initgrd()
        bmp = New Bitmap(Me.pnlShow.Width, Me.pnlShow.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(System.Drawing.Color.Black)
        End Using
        AxesOrder = New AxesOrderClass()
        AxesOrder.Af = Me
        ' Left/right grids start their labels from "A", and down/up grids start from "1".
        Me.AxesOrder.LRInitValue = "A"
        Me.AxesOrder.UDInitValue = "1"
        Me.AxesOrder.LR_AxesOrder(Me.grdLeft, Me.grdRight)
        Me.AxesOrder.UD_AxesOrder(Me.grdDown, Me.grdUp)
        Me.AxesOrder.AngleAxesOrder(Me.grdAngle)
        Me.AxesOrder.LengthAxesOrder(Me.grdLength)
        GeneralPic()
    End Sub
    ''' <summary>
    ''' 自动生成表格
    ''' </summary>
    ''' <param name="grd"></param>
    ''' <param name="RowIndex"></param>
    ''' <param name="Value1"></param>
    ''' <param name="Value2"></param>
    Public Sub FillLGrd(grd As DataGridView, RowIndex As Integer, Value1 As String, Value2 As String)
        ' Column 0 gets the 1-based row number, so RowIndex 0 shows 1. Columns 3 and 4 take the
        ' two values.
        grd.Rows.Item(RowIndex).Cells.Item(0).Value = RowIndex + 1
        grd.Rows(RowIndex).Cells.Item(3).Value = Value1
        grd.Rows(RowIndex).Cells.Item(4).Value = Value2
    End Sub

    Private Sub grdDown_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles grdDown.RowsAdded
        ' While the grid has no current row, the handler changes nothing.
        If grdDown.CurrentRow Is Nothing Then Exit Sub
        ' Count - 2 skips the final row. With 4 rows, row index 2 gets 1 in column 2, and rows 0
        ' to 2 are numbered 1 to 3.
        Me.grdDown.Rows.Item(Me.grdDown.Rows.Count - 2).Cells.Item(2).Value = 1
        For i = 0 To Me.grdDown.Rows.Count - 2
            Me.grdDown.Rows.Item(i).Cells.Item(0).Value = i + 1
        Next
    End Sub

    Private Sub grdRight_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles grdRight.RowsAdded
        If grdRight.CurrentRow Is Nothing Then Exit Sub
        Me.grdRight.Rows.Item(Me.grdRight.Rows.Count - 2).Cells.Item(2).Value = 1
        For i = 0 To Me.grdRight.Rows.Count - 2
            Me.grdRight.Rows.Item(i).Cells.Item(0).Value = i + 1
        Next
    End Sub

    Private Sub grdLeft_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles grdLeft.RowsAdded
        If grdLeft.CurrentRow Is Nothing Then Exit Sub
        Me.grdLeft.Rows.Item(Me.grdLeft.Rows.Count - 2).Cells.Item(2).Value = 1
        For i = 0 To Me.grdLeft.Rows.Count - 2
            Me.grdLeft.Rows.Item(i).Cells.Item(0).Value = i + 1
        Next
    End Sub

    Private Sub grdUp_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles grdUp.RowsAdded
        If grdUp.CurrentRow Is Nothing Then Exit Sub
        ' Same rule as grdDown: the row before the last gets 1 in column 2, and every earlier row
        ' is renumbered.
        Me.grdUp.Rows.Item(Me.grdUp.Rows.Count - 2).Cells.Item(2).Value = 1
        For i = 0 To Me.grdUp.Rows.Count - 2
            Me.grdUp.Rows.Item(i).Cells.Item(0).Value = i + 1
        Next
    End Sub

End Class
