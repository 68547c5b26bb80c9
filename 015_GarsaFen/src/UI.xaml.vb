' Code-behind for a view whose button clicks raise one of two argument-less events. The two main
' buttons raise mainHintEvent, while each numbered button first writes its own number (1 to 6)
' into GuidWin.num and then raises optionHintEvent, so subscribers read GuidWin.num to learn which
' option was clicked.
Imports System.Windows.Controls
Imports System.Windows.Threading

''' <summary>
''' UI.xaml 的交互逻辑
''' </summary>
Public Class UI
    Public ImgNum As Integer    '新手指引图片标号
    Public Event mainHintEvent As MainHintDelegate
    ''' <summary>
    ''' Carries no data; the chosen option number travels through GuidWin.num instead.
    ''' </summary>
    Public Event optionHintEvent As OptionHintDelegate

    Private Sub button_Click(sender As Object, e As Windows.RoutedEventArgs)
        RaiseEvent mainHintEvent()
    End Sub

    Private Sub button_Main_Click(sender As Object, e As Windows.RoutedEventArgs)
        RaiseEvent mainHintEvent()
    End Sub

    Public Delegate Sub MainHintDelegate()

    Public Delegate Sub OptionHintDelegate()

    ''' <summary>
    ''' The assignment must come before RaiseEvent so handlers, which run synchronously, already see
    ''' the new number; buttons 2 to 6 follow the same order.
    ''' </summary>
    Private Sub btnclick1_Click(sender As Object, e As Windows.RoutedEventArgs)
        GuidWin.num = 1
        RaiseEvent optionHintEvent()
    End Sub

    Private Sub btnclick2_Click(sender As Object, e As Windows.RoutedEventArgs)
        GuidWin.num = 2
        RaiseEvent optionHintEvent()
    End Sub

    Private Sub btnclick3_Click(sender As Object, e As Windows.RoutedEventArgs)
        GuidWin.num = 3
        RaiseEvent optionHintEvent()
    End Sub

    Private Sub btnclick4_Click(sender As Object, e As Windows.RoutedEventArgs)
        GuidWin.num = 4
        RaiseEvent optionHintEvent()
    End Sub

    Private Sub btnclick5_Click(sender As Object, e As Windows.RoutedEventArgs)
        GuidWin.num = 5
        RaiseEvent optionHintEvent()
    End Sub

    Private Sub btnclick6_Click(sender As Object, e As Windows.RoutedEventArgs)
        GuidWin.num = 6
        RaiseEvent optionHintEvent()
    End Sub
End Class
