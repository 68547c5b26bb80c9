' Dialog that edits a list of name/value pairs in gridremak and saves them as one delimited string
' through SqlRebarData.UpdateCalcSetProper. The caller fills the public fields before showing it:
' they identify the record to update and supply the validation rules. Edits to the value column
' are checked when the edit ends. Empty or invalid input is reverted to the value captured when
' the edit began.
Imports RebarEngine
Imports RegexLib

Public Class remarkdlg

    '调用模板的构件构件名
    Public ClassName As String = ""
    Public _Pid As Integer = 0
    '所属主体（图层/门架/风帆板），其它模块则为Nothing
    Public PropertyType As EPropertyType
    Public layid As Integer = 0 '图层Id
    ''' <summary>
    ''' Passed as the first argument of UpdateCalcSetProper to say which property string is written.
    ''' </summary>
    Public KeyVlaue As String = ""
    ''' <summary>
    ''' verifyHint, verifyMethod, flag and columnName are passed to RegexClass.VerifyInput; an empty
    ''' verifyHint turns validation off; explain is the message shown when validation fails.
    ''' </summary>
    Public verifyHint As String = ""
    Public verifyMethod As String = ""
    Public flag As String = ""
    Public columnName As String = ""
    Public explain As String = ""
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Dim sArr As String = Nothing
        ' Each row adds ";name:value". For example, rows (a,1) and (b,2) give ";a:1;b:2", and the
        ' leading ';' is trimmed below to "a:1;b:2".
        For i = 0 To Me.gridremak.RowCount - 1
            sArr += ";"
            If Not IsDBNull(Me.gridremak.Rows(i).Cells(0).Value) Then
                sArr &= Me.gridremak.Rows(i).Cells(0).Value.ToString & ":"
            Else
                sArr &= ""
            End If
            If Not IsDBNull(Me.gridremak.Rows(i).Cells(1).Value) Then
                sArr &= Me.gridremak.Rows(i).Cells(1).Value.ToString
            Else
                sArr &= ""
            End If
        Next
        ' With zero rows sArr stays Nothing, and Nothing is what gets saved.
        If sArr IsNot Nothing Then
            sArr = sArr.TrimStart(";"c)
        End If
        If sArr IsNot Nothing Then
            ' Strips a trailing ':' left by a last row with a name but an empty value.
            sArr = sArr.TrimEnd(":"c)
        End If
        Call SqlRebarData.UpdateCalcSetProper(KeyVlaue, sArr, ClassName, _Pid, layid, PropertyType)
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Dim defaultValue As String = ""
    Private Sub gridremak_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles gridremak.CellBeginEdit
        ' Keeps the value-column text from before the edit so CellEndEdit can restore it on
        ' rejection and can skip checks when nothing changed.
        defaultValue = Me.gridremak.CurrentRow.Cells(1).Value.ToString
    End Sub
    Private Sub gridremak_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gridremak.CellEndEdit
        If verifyHint.Length = 0 Then
            Exit Sub
        End If
        If Me.gridremak.CurrentRow.Cells(1).Value Is Nothing OrElse Me.gridremak.CurrentRow.Cells(1).Value.ToString.Length = 0 Then
            MsgBox("输入值不允许为空！", , "提示")
            Me.gridremak.CurrentRow.Cells(1).Value = defaultValue
            Exit Sub
        End If
        Dim cellValue As String = gridremak.CurrentRow.Cells(1).Value.ToString
        Dim strValue As String = cellValue.ToLower
        ' strValue is the lower-cased text after CnAndEn; it is compared, validated and written
        ' back in this form.
        ExpressValueUtility.CnAndEn(strValue)
        '不允许参数使用全角
        If strValue.Equals(defaultValue.ToLower) Then
            Exit Sub
        End If
        '检查输入变量关键字
        Dim result As Boolean = RegexClass.VerifyInput(strValue, Me.verifyHint, Me.verifyMethod, Me.flag, Me.ClassName, columnName)
        ' On failure the explain text is shown and the pre-edit value is restored.
        If result = False Then
            MsgBox(Me.explain, , "提示")
            Me.gridremak.CurrentRow.Cells(1).Value = defaultValue
            Exit Sub
        End If
        ' Writes the normalised text back only when it differs from what was typed.
        If Not strValue.Equals(cellValue) Then
            Me.gridremak.CurrentRow.Cells(1).Value = strValue
        End If
    End Sub
End Class
