''' <summary>
''' Shows a list of result messages in a list box, with a blank row before each one, and closes when
''' the button is clicked.
''' </summary>
Public Class ResultFrm


    ''' <summary>
    ''' Nothing until InitData runs, so the form must not load before then.
    ''' </summary>
    Dim listMsg As List(Of String) = Nothing
    Public Sub InitData(listMsg As List(Of String))
        Me.listMsg = listMsg
    End Sub

    ''' <summary>
    ''' Builds three lines: a fixed completion message, the given time text and a count label.
    ''' </summary>
    Public Sub InitData(timeStr As String, numCount As Integer)
        Dim listStr As New List(Of String)
        listStr.Add("计算完成")
        listStr.Add(timeStr)
        listStr.Add("计算个数:" & numCount)
        InitData(listStr)
    End Sub

    Private Sub ResultFrm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.ListBoxLog.Items.Clear()
        For Each str As String In listMsg
            Me.ListBoxLog.Items.Add("")
            Me.ListBoxLog.Items.Add(str)
        Next
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
