''' <summary>
''' Helpers shared by the component dialogs of this library.
''' </summary>
Public Module PulibComponentProject
    ''' <summary>
    ''' ColumnChanging handler of the tables the dialogs edit in a grid: an empty value is refused with a message and
    ''' the cell keeps its old value.
    ''' </summary>
    Public Sub DataTableColumnChanging(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Dim proposed As String = If(e.ProposedValue Is Nothing, "", e.ProposedValue.ToString())
        If proposed.Trim().Length = 0 Then
            MsgBox("输入的值应不为空值！", MsgBoxStyle.Information, "提示")
            e.ProposedValue = e.Row(e.Column)
        End If
    End Sub
End Module
