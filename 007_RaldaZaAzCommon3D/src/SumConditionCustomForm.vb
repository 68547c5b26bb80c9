' Provides a dialog for building a custom condition expression from a supplied set of property
' names. On load, each name is wrapped in a row object and bound to the grid. Double-clicking a
' row, or pressing an operator button, inserts text at the caret of the edit box. OK runs
' IsMatchResult on the text; only if it passes is the text copied into the shared
' customleftOperand and the dialog result set to OK. Because that field is Shared, it keeps the
' last accepted expression across every instance, and a caller reads it after the dialog closes.
Imports DevExpress.XtraGrid.Views.Grid
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.NetExtension
Imports RaldaZa.NetExtension.DataEx

Public Class SumConditionCustomForm

    ''' <summary>
    ''' 可用到的基础属性条件
    ''' </summary>
    Private ReadOnly hashProperty As HashSet(Of String)

    ''' <summary>
    ''' 构件类型
    ''' </summary>
    Private ReadOnly compenentType As AzComponentType

    ''' <summary>
    ''' 自定义条件
    ''' </summary>
    Public Shared customleftOperand As String

    Public Sub New(hashProperty As HashSet(Of String), ByVal componentType As AzComponentType)
        ' A null set is rejected at once rather than failing later in Load's For Each.
        If hashProperty Is Nothing Then Throw New Exception("构造函数hashProperty值为空！")
        Me.hashProperty = hashProperty
        compenentType = componentType
        InitializeComponent()
    End Sub

    Private Sub SumConditionCustomForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The grid binds to object properties, so each raw string is wrapped in a row object
        ' exposing it as cg; row order follows the HashSet's enumeration order.
        Dim list = New List(Of SumComditionProPerty)
        For Each item In hashProperty
            Dim azSumProperty = New SumComditionProPerty
            azSumProperty.cg = item
            list.Add(azSumProperty)
        Next
        gcProperty.DataSource = list
    End Sub

    ''' <summary>
    ''' 定义实体类，用于绑定表格数据
    ''' </summary>
    Private Class SumComditionProPerty

        Public _sumComditionProPerty As String

        ''' <summary>
        '''  条件
        ''' </summary>
        Public Property cg() As String
            Get
                Return _sumComditionProPerty
            End Get
            Set(ByVal value As String)
                _sumComditionProPerty = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' 将属性插入到编辑区
    ''' </summary>
    Private Sub ribeProperty_DoubleClick(sender As Object, e As EventArgs) Handles ribeProperty.DoubleClick
        '获取编辑区原本的字符串
        Dim str As String = rtbCustomleftOperand.Text
        ' The focused row is cast back to the row type to read the property name that was
        ' double-clicked.
        Dim currentRow = gvwProperty.GetFocusedRow
        Dim azSumConditionProPerty = DirectCast(currentRow, SumComditionProPerty)
        '插入字符
        str = str.Insert(rtbCustomleftOperand.SelectionStart, azSumConditionProPerty.cg.ToString)
        ' The caret position is saved before Text is reassigned, because replacing Text moves the
        ' caret.
        Dim index As Integer = rtbCustomleftOperand.SelectionStart
        rtbCustomleftOperand.Text = str
        rtbCustomleftOperand.Focus()
        ' The caret is placed just after the inserted name; e.g. text "a+b" with the caret at 2
        ' and name "Len" gives "a+Lenb" with the caret at 5.
        rtbCustomleftOperand.SelectionStart = index + azSumConditionProPerty.cg.Length
    End Sub

    ''' <summary>
    ''' 点击确认，验证自定义条件，保存自定义条件
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' On failure the dialog stays open and customleftOperand keeps its earlier value.
        If Not IsMatchResult(rtbCustomleftOperand.Text) Then
            MessageBox.Show(Me, "运算符无法计算，请重新输入！", "自定义条件错误", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' On a modal form, setting DialogResult closes it after this handler returns, so the
        ' assignment below still runs first.
        Me.DialogResult = DialogResult.OK
        customleftOperand = rtbCustomleftOperand.Text
    End Sub

    Private Sub btnCannel_Click(sender As Object, e As EventArgs) Handles btnCannel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        '获取编辑区原本的字符串
        Dim currentRow = gvwProperty.GetFocusedRow
        Dim azSumConditionProPerty = DirectCast(currentRow, SumComditionProPerty)
        Dim str As String = rtbCustomleftOperand.Text
        '插入字符
        str = str.Insert(rtbCustomleftOperand.SelectionStart, "+")
        Dim index As Integer = rtbCustomleftOperand.SelectionStart
        rtbCustomleftOperand.Text = str
        rtbCustomleftOperand.Focus()
        ' Each single-character operator button advances the caret by one, past the inserted
        ' symbol.
        rtbCustomleftOperand.SelectionStart = index + 1
    End Sub

    Private Sub btnSub_Click(sender As Object, e As EventArgs) Handles btnSub.Click
        '获取编辑区原本的字符串
        Dim currentRow = gvwProperty.GetFocusedRow
        Dim azSumConditionProPerty = DirectCast(currentRow, SumComditionProPerty)
        Dim str As String = rtbCustomleftOperand.Text
        '插入字符
        str = str.Insert(rtbCustomleftOperand.SelectionStart, "-")
        Dim index As Integer = rtbCustomleftOperand.SelectionStart
        rtbCustomleftOperand.Text = str
        rtbCustomleftOperand.Focus()
        rtbCustomleftOperand.SelectionStart = index + 1
    End Sub

    Private Sub btnRide_Click(sender As Object, e As EventArgs) Handles btnRide.Click
        '获取编辑区原本的字符串
        Dim currentRow = gvwProperty.GetFocusedRow
        Dim azSumConditionProPerty = DirectCast(currentRow, SumComditionProPerty)
        Dim str As String = rtbCustomleftOperand.Text
        '插入字符
        str = str.Insert(rtbCustomleftOperand.SelectionStart, "*")
        Dim index As Integer = rtbCustomleftOperand.SelectionStart
        rtbCustomleftOperand.Text = str
        rtbCustomleftOperand.Focus()
        rtbCustomleftOperand.SelectionStart = index + 1
    End Sub

    Private Sub btnExcept_Click(sender As Object, e As EventArgs) Handles btnExcept.Click
        '获取编辑区原本的字符串
        Dim currentRow = gvwProperty.GetFocusedRow
        Dim azSumConditionProPerty = DirectCast(currentRow, SumComditionProPerty)
        Dim str As String = rtbCustomleftOperand.Text
        '插入字符
        str = str.Insert(rtbCustomleftOperand.SelectionStart, "/")
        Dim index As Integer = rtbCustomleftOperand.SelectionStart
        rtbCustomleftOperand.Text = str
        rtbCustomleftOperand.Focus()
        rtbCustomleftOperand.SelectionStart = index + 1
    End Sub

    Private Sub btnMax_Click(sender As Object, e As EventArgs) Handles btnMax.Click
        '获取编辑区原本的字符串
        Dim currentRow = gvwProperty.GetFocusedRow
        Dim azSumConditionProPerty = DirectCast(currentRow, SumComditionProPerty)
        Dim str As String = rtbCustomleftOperand.Text
        '插入字符
        str = str.Insert(rtbCustomleftOperand.SelectionStart, "max()")
        Dim index As Integer = rtbCustomleftOperand.SelectionStart
        rtbCustomleftOperand.Text = str
        rtbCustomleftOperand.Focus()
        ' Offset 4 lands between the parentheses; e.g. from caret 0, "max()" leaves the caret at
        ' 4, ready for the argument.
        rtbCustomleftOperand.SelectionStart = index + 4
    End Sub

    Private Sub btnMin_Click(sender As Object, e As EventArgs) Handles btnMin.Click
        '获取编辑区原本的字符串
        Dim currentRow = gvwProperty.GetFocusedRow
        Dim azSumConditionProPerty = DirectCast(currentRow, SumComditionProPerty)
        Dim str As String = rtbCustomleftOperand.Text
        '插入字符
        str = str.Insert(rtbCustomleftOperand.SelectionStart, "min()")
        Dim index As Integer = rtbCustomleftOperand.SelectionStart
        rtbCustomleftOperand.Text = str
        rtbCustomleftOperand.Focus()
        ' Same as max: the caret sits inside "min()" so the argument can be typed directly.
        rtbCustomleftOperand.SelectionStart = index + 4
    End Sub

    Private Sub btnLeftBracket_Click(sender As Object, e As EventArgs) Handles btnLeftBracket.Click
        '获取编辑区原本的字符串
        Dim currentRow = gvwProperty.GetFocusedRow
        Dim azSumConditionProPerty = DirectCast(currentRow, SumComditionProPerty)
        Dim str As String = rtbCustomleftOperand.Text
        '插入字符
        str = str.Insert(rtbCustomleftOperand.SelectionStart, "()")
        Dim index As Integer = rtbCustomleftOperand.SelectionStart
        rtbCustomleftOperand.Text = str
        rtbCustomleftOperand.Focus()
        ' The left-bracket button inserts a matched pair, and offset 1 puts the caret inside it.
        rtbCustomleftOperand.SelectionStart = index + 1
    End Sub

    Private Sub btnRightBracket_Click(sender As Object, e As EventArgs) Handles btnRightBracket.Click
        '获取编辑区原本的字符串
        Dim currentRow = gvwProperty.GetFocusedRow
        Dim azSumConditionProPerty = DirectCast(currentRow, SumComditionProPerty)
        Dim str As String = rtbCustomleftOperand.Text
        '插入字符
        str = str.Insert(rtbCustomleftOperand.SelectionStart, ")")
        Dim index As Integer = rtbCustomleftOperand.SelectionStart
        rtbCustomleftOperand.Text = str
        rtbCustomleftOperand.Focus()
        rtbCustomleftOperand.SelectionStart = index + 1
    End Sub


    Private Function IsMatchResult(verificationString As String) As Boolean
        ' Empty or whitespace-only input is rejected before any parsing.
        If verificationString.Trim = "" Then Return False
        ' 先计算合法性
        Dim str As String = verificationString
        ' Two copies are built: str swaps each property-name match for the number 2.5 for a trial
        ' numeric evaluation, while verificationString swaps each match for its abbreviation from
        ' BaseConfig. Replace substitutes every occurrence, so a repeated name is handled on its
        ' first match and later passes change nothing.
        Dim matchs = AzRegex.RgxPropertyName.Matches(verificationString)
        For i As Integer = 0 To matchs.Count - 1
            str = str.Replace(matchs(i).Value, "2.5")
            verificationString = verificationString.Replace(matchs(i).Value, BaseConfig.GetAbbreviationByPropertyName(matchs(i).Value))
        Next i
        Dim resultExpression As Boolean = True
        Try
            Dim dt As New DataTable
            ' The computed value is discarded; only whether Compute throws matters. For example,
            ' if both names in "长+宽*2" match the pattern, str becomes "2.5+2.5*2", which evaluates
            ' to 7.5 and passes.
            Dim obj As Object = dt.Compute(str, "")
        Catch ex As Exception
            resultExpression = False
        End Try
        If Not resultExpression Then
            '无法直接计算时，再由条件管理器验证
            Dim logicalExpression As New LogicExpression(verificationString, LogicOperatorType.Greater, "5")
            Dim sumConditionManager As New Document.SumConditionManager
            Try
                sumConditionManager.AddCondition(compenentType, logicalExpression)
            Catch ex As Exception
                Return False
            End Try
        End If
        Return True
    End Function

End Class
