' A dialog for editing the condition expression of one report character. Before showing it, the
' caller sets the public fields to pick a class, spec name and character name. On load, the form
' finds the first matching character and splits its stored expression, such as ">1,=0,<3", into
' three grid rows. Typing in the value column is limited to numeric text. On OK, the rows are
' joined back into one expression, stored on the matching character and passed to a new
' UserDefineReportSettingFrm.
Imports System.Text.RegularExpressions
Imports ReportCommonLib

Public Class ParameterSettingFrm

    ''' <summary>
    ''' Keyed by class name. Loading and saving both require an entry for m_classname.
    ''' </summary>
    Public m_dicCharacter As Dictionary(Of String, ArrayList)
    Public m_classname As String
    Public m_specName As String
    Public m_characterName As String

    Private Sub ParameterSettingFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '构造特征数据
        LoadParameterData(dgvParameterData)
    End Sub

    Private Sub LoadParameterData(ByVal dgvData As DataGridView)
        Dim arrCharacter As ArrayList
        Dim uCharacter As ReportCharacter

        ' Any missing input leaves the grid empty instead of raising an error.
        If m_dicCharacter Is Nothing OrElse m_dicCharacter.Count = 0 OrElse m_classname Is Nothing OrElse String.IsNullOrWhiteSpace(m_classname) Then
            Exit Sub
        End If

        If m_dicCharacter.ContainsKey(m_classname) = False Then
            Exit Sub
        End If

        If String.IsNullOrWhiteSpace(m_characterName) Then
            Exit Sub
        End If

        arrCharacter = CustomReportShare.GetDicCharacterAndCountItemByList(m_dicCharacter, m_classname,
                                                                         CalculationMode.ByElement, True, m_specName)

        For Each uCharacter In arrCharacter
            ' Both spec and character name must match. Exit For below means only the first match
            ' is loaded.
            If m_specName = uCharacter.specName AndAlso uCharacter.characterName = m_characterName Then
                Dim paramUnit As String = uCharacter.parameterUnit
                Dim paramVal As String = uCharacter.parameterValue

                '解析表达式
                ' An operator missing from the stored expression shows as 0. For example, "<3"
                ' loads as >0, =0, <3, and OK then saves ">0,=0,<3".
                Dim upperValue As Double = 0
                Dim equalValue As Double = 0
                Dim downValue As Double = 0

                ' An empty stored value still adds the three rows, each with 0.
                If String.IsNullOrWhiteSpace(paramVal) = False Then
                    Dim result() As String = paramVal.Split(","c)

                    For Each node As String In result
                        ' The checks run in this order, so a node containing ">" counts as the
                        ' upper bound even if it also has "=". For example, ">=2" yields "=2"
                        ' after Substring, TryParse fails and the upper value becomes 0. If an
                        ' operator repeats, its last node wins.
                        If node.Contains(">") Then
                            ' Everything after the first character is parsed, so each node must
                            ' start with its operator. A rest that is not numeric loads as 0.
                            Dim pValue As String = node.Substring(1)
                            Double.TryParse(pValue, upperValue)
                        ElseIf node.Contains("=") Then
                            Dim pValue As String = node.Substring(1)
                            Double.TryParse(pValue, equalValue)
                        ElseIf node.Contains("<") Then
                            Dim pValue As String = node.Substring(1)
                            Double.TryParse(pValue, downValue)
                        End If
                    Next
                End If

                ' The rows are added in the order >, =, <. Save reads them back in the same row
                ' order, using column 2 as the operator and column 3 as the value.
                dgvData.Rows.Add(uCharacter.characterName, paramUnit, ">", upperValue)
                dgvData.Rows.Add(uCharacter.characterName, paramUnit, "=", equalValue)
                dgvData.Rows.Add(uCharacter.characterName, paramUnit, "<", downValue)

                Exit For
            End If
        Next
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If m_dicCharacter Is Nothing OrElse m_dicCharacter.Count = 0 OrElse m_classname Is Nothing OrElse String.IsNullOrWhiteSpace(m_classname) Then
            Exit Sub
        End If

        '必须明确某个特征才能设置参数
        If String.IsNullOrWhiteSpace(m_characterName) Then
            Exit Sub
        End If

        Dim condVal As String = ""
        ModifyParameterValue(dgvParameterData, condVal)

        ' A new instance receives the edited expression along with the spec, class and character
        ' names.
        Dim urSettingFrm As New UserDefineReportSettingFrm
        urSettingFrm.ModifyParameterValue(m_specName, m_classname, m_characterName, condVal)

        ' Callers can test for DialogResult.Yes to know the value was saved. Cancel closes without
        ' setting it.
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    ''' <summary>
    ''' 更新表达式的值
    ''' </summary>
    ''' <param name="dgvSource"></param>
    ''' <param name="val"></param>
    ''' <remarks></remarks>
    Private Sub ModifyParameterValue(ByVal dgvSource As DataGridView, ByRef val As String)
        Dim arrCharacter As ArrayList

        If Me.m_classname IsNot Nothing AndAlso Me.m_classname.Length > 0 AndAlso Me.m_dicCharacter IsNot Nothing AndAlso Me.m_dicCharacter.ContainsKey(Me.m_classname) AndAlso Me.m_characterName.Length > 0 Then
            Dim express As String = ""

            For rn As Integer = 0 To dgvSource.RowCount - 1
                ' Each row adds its operator, its value and a comma. Rows >1, =0, <3 give
                ' ">1,=0,<3," before the trim below.
                express = express + dgvSource.Rows(rn).Cells(2).Value.ToString + dgvSource.Rows(rn).Cells(3).Value.ToString + ","
            Next

            ' Removes the trailing comma. With no rows, the expression stays empty.
            If express.Length > 0 AndAlso express.EndsWith(",") Then
                express = express.Substring(0, express.Length - 1)
            End If

            arrCharacter = ReportCommonLib.CustomReportShare.GetDicCharacterAndCountItemByList(Me.m_dicCharacter, Me.m_classname,
                                                                                           CalculationMode.ByElement, True, m_specName)
            ' This match uses only the character name, while the list itself was fetched for
            ' m_specName.
            For Each uCharacter As ReportCommonLib.ReportCharacter In arrCharacter
                If uCharacter.characterName = Me.m_characterName Then
                    uCharacter.parameterValue = express
                    ' The ByRef result is set only when a character matches. Otherwise the
                    ' caller's value is left unchanged.
                    val = express
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 判断用户是否输入的是数字和.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvParameterData_KeyPress(sender As Object, e As KeyPressEventArgs) Handles dgvParameterData.KeyPress
        ' Backspace, character code 8, is always allowed, because the shortened text is never
        ' checked against the pattern.
        If Asc(e.KeyChar) = 8 Then
            Exit Sub
        End If

        ' The candidate is the editor's current text with the new key in place of the selection,
        ' or, for the grid's own KeyPress, the cell's stored value with the key appended.
        Dim paramValue As String
        Dim editBox As TextBox = TryCast(sender, TextBox)
        If editBox IsNot Nothing Then
            paramValue = editBox.Text.Remove(editBox.SelectionStart, editBox.SelectionLength).Insert(editBox.SelectionStart, e.KeyChar)
        Else
            paramValue = Me.dgvParameterData.SelectedCells(0).Value.ToString() & e.KeyChar
        End If

        ' 正则表达式：只匹配数字或小数
        Dim pattern As String = ""

        ' Accepts an optional leading minus and at most one decimal point. Every part is optional,
        ' so "", "-", "." and "-.5" pass, while "1.2.3" and "1a" are rejected.
        pattern = "^-?([1-9]*\d*(\.)?\d*|0(\.)?\d*[1-9]*\d*|0?\.0+|0)$"

        ' Matching with regex and input string
        Dim ro = Regex.IsMatch(paramValue, pattern)

        ' Condition to Check
        If ro = True Then
            e.Handled = False ' 只允许数字、小数点
        Else
            ' Setting Handled to True drops the key, so the cell text stays as it was.
            e.Handled = True
        End If
    End Sub

    Private Sub dgvParameterData_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvParameterData.EditingControlShowing
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        Dim tb As DataGridViewTextBoxEditingControl = DirectCast(e.Control, DataGridViewTextBoxEditingControl)
        ' The grid reuses one editing control across cells, so the handler is removed first to
        ' avoid attaching it twice.
        RemoveHandler tb.KeyPress, AddressOf dgvParameterData_KeyPress

        ' Only the value column, index 3, gets the numeric filter. Other columns accept any key.
        If dgv.CurrentCell.ColumnIndex = 3 Then
            AddHandler tb.KeyPress, New KeyPressEventHandler(AddressOf dgvParameterData_KeyPress)
        End If
    End Sub
End Class
