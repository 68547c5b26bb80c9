''' <summary>
''' Wraps a ProgressForm whose bar runs from 0 to 100. StartProgress must come first, because it
''' creates the form that SetProgress and EndProgress use. The bar starts at 1 while GetCurProgress
''' reports 0. SetProgress caps values above 100 and stores the uncut value for GetCurProgress. It
''' rounds the bar value with CInt, so 42.5 becomes 42 and 43.5 becomes 44. It then refreshes the
''' form so the change shows at once.
''' </summary>
Public Class ProgressFormClass
    ''' <summary>
    ''' 进度信息
    ''' </summary>
    Private tipInfo As String
    ''' <summary>
    ''' 进度值,不大于100
    ''' </summary>
    Private curVal As Double
    ''' <summary>
    ''' 进度条
    ''' </summary>
    Private frm As ProgressForm

    ''' <summary>
    ''' 开始显示进度条
    ''' </summary>
    Public Sub StartProgress(ByVal tipInfo As String)
        Me.tipInfo = tipInfo
        Me.curVal = 0
        frm = New ProgressForm
        frm.prgTip.Minimum = 0
        frm.prgTip.Maximum = 100
        frm.prgTip.Value = 1
        frm.Show()
    End Sub

    Public Sub EndProgress()
        frm.Close()
        frm.Dispose()
    End Sub

    Public Sub SetProgress(ByVal tipInfo As String, ByVal val As Double)
        Me.tipInfo = tipInfo
        If val > 100 Then val = 100

        Me.curVal = val
        Dim intVal As Integer = CInt(val)
        frm.prgTip.Value = intVal

        frm.labelTip.Text = tipInfo
        frm.Refresh()
    End Sub

    ''' <summary>
    ''' 获取当前进度值
    ''' </summary>
    Public Function GetCurProgress() As Double
        Return curVal
    End Function
End Class
