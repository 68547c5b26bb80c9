' Collects the row numbers to move and a target row from two text boxes, then hands them to the
' move callback given to the constructor. The move field takes numbers separated by ASCII or
' full-width commas, and ranges written with - or ~. The parsed set and the target are stored in
' MoveRowNums and TargetRowNum before the callback runs, so the callback can read them. The form
' stays open after a move; only the close button sets DialogResult and closes it.
Imports System.Collections.ObjectModel
Imports System.Text.RegularExpressions
Imports DevExpress.XtraEditors
''' <summary>
''' 区域移动窗体
''' </summary>
''' <remarks></remarks>
Friend Class MoveMatchConditionForm

    Private _targetRowNum As Integer = -1 '目标行号
    Private _moveRowNums As ReadOnlyCollection(Of Integer) '要移动的行号
    Private ReadOnly moveAction As Action(Of IEnumerable(Of Integer), Integer) '移动动作

    ''' <summary>
    ''' 获取要移动的行集合
    ''' </summary>
    Public ReadOnly Property MoveRowNums As ReadOnlyCollection(Of Integer)
        Get
            Return _moveRowNums
        End Get
    End Property

    ''' <summary>
    ''' 获取目标行标号
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property TargetRowNum As Integer
        Get
            Return _targetRowNum
        End Get
    End Property

    ''' <summary>
    ''' 快速移动构件
    ''' </summary>
    ''' <param name="moveAction">当前区域移动动作</param>
    Public Sub New(moveAction As Action(Of IEnumerable(Of Integer), Integer))
        ' The callback is checked before InitializeComponent, so a missing one stops construction
        ' before any controls are built.
        If moveAction Is Nothing Then Throw New Exception("构造函数参数""moveAction""不能为Nothing！")
        InitializeComponent()
        Me.moveAction = moveAction
    End Sub

    ''' <summary>
    ''' 执行区域移动
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub sbtnMove_Click(sender As Object, e As EventArgs) Handles sbtnMove.Click
        If String.IsNullOrWhiteSpace(txtMoveSerialNum.Text) Then
            MessageBox.Show(Me, "移动行序号不能为空！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        If String.IsNullOrWhiteSpace(txtTargetSerialNum.Text) Then
            MessageBox.Show(Me, "目标行序号不能为空！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        ' Allowing at most nine digits keeps the later CInt within Integer range.
        If Not Regex.IsMatch(txtTargetSerialNum.Text.Trim, "^\d{1,9}$") Then
            MessageBox.Show(Me, "目标行序号必须为数值！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        ' A SortedSet drops duplicates and orders the rows, so "5,3-4,4" gives 3, 4, 5. Blank
        ' pieces from doubled commas are skipped, and pieces matching neither pattern are ignored
        ' without a message.
        Dim moveRowSet As New SortedSet(Of Integer)
        For Each collectionItem In txtMoveSerialNum.Text.Trim.Split(","c, "，"c)
            If String.IsNullOrWhiteSpace(collectionItem) Then
                Continue For
            ElseIf Regex.IsMatch(collectionItem.Trim, "^\d+$") Then
                Dim rowNum As Integer
                ' A digit string too long for Integer fails TryParse and is skipped instead of
                ' throwing.
                If Integer.TryParse(collectionItem.Trim, rowNum) Then moveRowSet.Add(rowNum)
            ElseIf Regex.IsMatch(collectionItem.Trim, "^\d{1,9}[-~]\d{1,9}$") Then
                Dim arr = collectionItem.Trim.Split("-"c, "~"c)
                ' A range may be written either way round, so "7-3" adds 3 through 7.
                Dim startIndex = Math.Max(CInt(arr(0)), CInt(arr(1)))
                Dim len = Math.Min(CInt(arr(0)), CInt(arr(1)))
                For i As Integer = len To startIndex
                    moveRowSet.Add(i)
                Next
            End If
        Next
        ' An empty set means no piece was valid, as with "a,b" or "12x".
        If moveRowSet.Count = 0 Then
            MessageBox.Show(Me, $"移动行序号""{txtMoveSerialNum.Text}""不合法！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        ' The properties are filled before the callback is invoked; the callback itself receives
        ' the sorted set.
        _moveRowNums = New ReadOnlyCollection(Of Integer)(moveRowSet.ToArray)
        _targetRowNum = CInt(txtTargetSerialNum.Text)
        moveAction.Invoke(moveRowSet, TargetRowNum)
    End Sub

    Private Sub sbtnClose_Click(sender As Object, e As EventArgs) Handles sbtnClose.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' 只允许输入数值
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtTargetSerialNum_Properties_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles txtTargetSerialNum.Properties.KeyPress
        ' Backspace (code 8) is left to the editor. Every other key is marked handled so the
        ' editor doesn't insert it, and a typed digit is inserted through SelectedText instead, so
        ' other typed characters are dropped.
        If Asc(e.KeyChar) = 8 Then Return
        Dim currentControl As TextEdit = sender
        For Each intChar In {"1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "0"c}
            If e.KeyChar = intChar Then
                currentControl.SelectedText = intChar
                e.Handled = True
            Else
                e.Handled = True
            End If
        Next
    End Sub

End Class
