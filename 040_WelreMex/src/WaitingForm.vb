''' <summary>
''' A progress window that repaints itself by pumping messages while the caller keeps the UI thread
''' busy. Call AutoProgressSet once with the loop count and the share of the bar to use, then call
''' AutoProgress once per iteration. The bar advances from its current value in whole-percent steps.
''' </summary>
Public Class WaitingForm

    Public ReadOnly Property CurrentValue As Integer
        Get
            Return ProgressBar1.Value
        End Get
    End Property

    Public SetProgress As Action(Of Integer) = New Action(Of Integer)(AddressOf UpdateProgress)

    Private Sub UpdateProgress(ByVal value As Integer)
        Me.ProgressBar1.Value = value
        ' DoEvents lets the bar repaint while the calling loop blocks the UI thread.
        Application.DoEvents()
    End Sub


    Public Overridable Shadows Sub Show(Optional ByVal parentForm As Form = Nothing)
        If parentForm IsNot Nothing Then
            MyBase.Show(parentForm)
        Else
            MyBase.Show()
        End If
        Application.DoEvents()
    End Sub

    Private _totalPercent As Integer = 0
    Private _currentIndex As Integer = 0
    Private _beginPercent As Integer = 0
    Private _percentCount As Double = 0

    '点击开始，自动计算进度条设置
    Public Sub AutoProgressSet(ByVal loopCount As Integer, ByVal totalPercent As Integer)
        _beginPercent = CurrentValue
        ' The slice is capped so that the bar never passes 100. With the bar at 80 and 30
        ' requested, the slice becomes 20.
        _totalPercent = IIf(totalPercent + _beginPercent > 100, 100 - _beginPercent, totalPercent)
        ' This is iterations per percent. For example, 200 loops over 20 percent gives 10.
        _percentCount = loopCount / _totalPercent
    End Sub

    '循环到的时候，更新进度条百分比值
    Public Sub AutoProgress()
        ' The bar moves only once the index passes the iterations already covered. With 10 per
        ' percent and the bar 2 above the start, index 21 sets start+Ceiling(2.1), which is
        ' start+3.
        If (CurrentValue - _beginPercent) * _percentCount < _currentIndex Then
            SetProgress.Invoke(_beginPercent + Math.Ceiling(_currentIndex / _percentCount))
        End If
        _currentIndex += 1
    End Sub

End Class
