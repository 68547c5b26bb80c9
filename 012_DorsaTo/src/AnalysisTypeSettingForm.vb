' Lets the user choose which element categories and keyword rules to use, reading from and writing
' back to a shared ClearHightSetting object. On load, a fixed two-level category tree is built and
' each child is checked if its name is already in the type set. A grid is bound to a list of
' keyword rules taken from either the region list or the room list, depending on the flag passed
' to the constructor. On OK, the tree's check states are written back to the type set. Duplicate
' keywords are then rejected, and the chosen keyword list is rebuilt from the non-blank grid rows.
Imports DevExpress.XtraTreeList.Nodes

Public Class AnalysisTypeSettingForm
    ''' <summary>
    ''' One grid row: a rule setting and a keyword. A new instance keeps the blank backing value
    ''' without going through the setter, which is how empty rows from Add exist.
    ''' </summary>
    Class KeyWordRule
        Private _keyWord As String = ""
        Public Property RuleSetting As String = "族名称包含"

        Public Property KeyWord As String
            Get
                Return _keyWord
            End Get
            Set(ByVal value As String)
                ' Every assignment goes through this check, so a rule loaded from the settings or
                ' typed into the grid can never be set to a blank value.
                If String.IsNullOrWhiteSpace(value) Then
                    Throw New Exception("关键字名不能为空")
                End If
                _keyWord = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Each key becomes a top-level tree node and each set member becomes a checkable child. The
    ''' child text is also stored as its Tag and saved into the type setting.
    ''' </summary>
    Private ReadOnly dicAnalysicType As New Dictionary(Of String, HashSet(Of String)) From {
        {"建筑结构", New HashSet(Of String) From {"结构框架", "楼板", "天花板"}},
        {"给排水", New HashSet(Of String) From {"管道", "管道附件", "管件", "管道隔热层", "软管", "喷头"}},
        {"电气", New HashSet(Of String) From {"电缆桥架", "电缆桥架配件", "线管", "线管配件"}},
        {"暖通", New HashSet(Of String) From {"风管", "风管内衬", "风管管件", "风管附件", "风管隔热层", "风道末端", "软风管"}},
        {"其他", New HashSet(Of String) From {"机械设备"}}
    }
    Public ClearHightData As ClearHightSetting
    Public Property IsRegionAnalysis As Boolean
    Dim lisKeyWordRule As New List(Of KeyWordRule)
    ''' <summary>
    ''' The settings object is kept and edited in place. Load reads it straight away, so it must not
    ''' be Nothing.
    ''' </summary>
    Public Sub New(ByVal _prodoc As ClearHightSetting, ByVal _isRegionAnalysis As Boolean)
        ClearHightData = _prodoc
        IsRegionAnalysis = _isRegionAnalysis
        InitializeComponent()

    End Sub
    Private Sub AnalysisTypeSettingForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        For Each kvp As KeyValuePair(Of String, HashSet(Of String)) In dicAnalysicType
            Dim nodeFirst As TreeListNode = Me.tvwCompontype.Nodes.Add(New Object() {kvp.Key})
            For Each nodeType In kvp.Value
                Dim childNode As TreeListNode = nodeFirst.Nodes.Add(New Object() {nodeType})
                childNode.Tag = nodeType
                If ClearHightData.ClearHightTypeSetting.Contains(nodeType) Then
                    childNode.Checked = True
                Else
                    childNode.Checked = False
                End If
            Next
        Next

        ' The same flag chooses the list that btnOk later clears and refills.
        If IsRegionAnalysis Then
            For Each kvp In ClearHightData.lisRegionKeyWordRule
                Dim keyWordRule As New KeyWordRule
                keyWordRule.RuleSetting = kvp.Key
                keyWordRule.KeyWord = kvp.Value
                lisKeyWordRule.Add(keyWordRule)
            Next
        Else
            For Each kvp In ClearHightData.lisRoomKeyWordRule
                Dim keyWordRule As New KeyWordRule
                keyWordRule.RuleSetting = kvp.Key
                keyWordRule.KeyWord = kvp.Value
                lisKeyWordRule.Add(keyWordRule)
            Next
        End If

        ' A parent is checked only when every one of its children is checked. If some children are
        ' checked and some are not, the parent is left unchecked.
        For Each tn As TreeListNode In Me.tvwCompontype.Nodes
            Dim isAllChecked As Boolean = True
            For Each childTn As TreeListNode In tn.Nodes
                If childTn.Checked = True Then
                Else
                    isAllChecked = False
                    Exit For
                End If
            Next
            If isAllChecked Then
                tn.Checked = True
            End If
        Next

        ' The grid is bound directly to lisKeyWordRule, so grid deletions and additions change
        ' this list, and btnOk reads it back through DataSource.
        Me.gcAnalysisType.DataSource = lisKeyWordRule
        Me.tvwCompontype.ExpandAll()
    End Sub

    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs) Handles btnSelectAll.Click
        Me.tvwCompontype.CheckAll()
    End Sub

    Private Sub btnUnselectAll_Click(sender As Object, e As EventArgs) Handles btnUnselectAll.Click
        Me.tvwCompontype.UncheckAll()
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        ' Removes the first row whose keyword is blank, one per click, so repeated Add clicks do
        ' not pile up empty rows.
        For i As Integer = 0 To Me.gvwAnalysisType.RowCount - 1
            Dim rule As KeyWordRule = Me.gvwAnalysisType.GetRow(i)
            If String.IsNullOrWhiteSpace(rule.KeyWord) Then
                Me.gvwAnalysisType.DeleteRow(i)
                Exit For
            End If
        Next

        lisKeyWordRule.Add(New KeyWordRule())
        gcAnalysisType.RefreshDataSource()
        ' The last list index is used as the row handle, so the new blank row gets focus and its
        ' keyword editor opens.
        Me.gvwAnalysisType.FocusedRowHandle = lisKeyWordRule.Count() - 1
        Me.gvwAnalysisType.FocusedColumn = gdcKeyWord
        gvwAnalysisType.ShowEditor()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Me.gvwAnalysisType.DeleteSelectedRows()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click

        '处理类别分析
        For Each tn As TreeListNode In Me.tvwCompontype.Nodes
            For Each childTn As TreeListNode In tn.Nodes
                Dim childNodeType = childTn.Tag
                If childTn.Checked = True Then
                    If Not ClearHightData.ClearHightTypeSetting.Contains(childNodeType) Then
                        ClearHightData.ClearHightTypeSetting.Add(childNodeType)
                    End If
                Else
                    If ClearHightData.ClearHightTypeSetting.Contains(childNodeType) Then
                        ClearHightData.ClearHightTypeSetting.Remove(childNodeType)
                    End If
                End If
            Next
        Next

        '处理关键字
        Dim keyWordSet As New HashSet(Of String)
        ' Every row is compared, including blank ones, so two blank rows count as a duplicate. The
        ' message then stops the save, but the category changes above have already been written.
        For Each keyWord As KeyWordRule In CType(Me.gcAnalysisType.DataSource, List(Of KeyWordRule))
            If keyWordSet.Contains(keyWord.KeyWord) Then
                MessageBox.Show(Me, "当前关键字名称重复", "类别设置", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            Else
                keyWordSet.Add(keyWord.KeyWord)
            End If
        Next


        ' The target list is cleared and refilled in grid order, and rows with a blank keyword are
        ' skipped.
        If IsRegionAnalysis Then
            ClearHightData.lisRegionKeyWordRule.Clear()
            For Each keyWord As KeyWordRule In CType(Me.gcAnalysisType.DataSource, List(Of KeyWordRule))
                If String.IsNullOrWhiteSpace(keyWord.KeyWord) Then
                Else
                    Dim kvp As New KeyValuePair(Of String, String)(keyWord.RuleSetting, keyWord.KeyWord)
                    ClearHightData.lisRegionKeyWordRule.Add(kvp)
                End If
            Next
        Else
            ClearHightData.lisRoomKeyWordRule.Clear()
            For Each keyWord As KeyWordRule In CType(Me.gcAnalysisType.DataSource, List(Of KeyWordRule))
                If String.IsNullOrWhiteSpace(keyWord.KeyWord) Then     '处理两个情况会成为空字符串，1添加时会自动加一个，点击确定时，点了编辑，没输入文字
                Else
                    Dim kvp As New KeyValuePair(Of String, String)(keyWord.RuleSetting, keyWord.KeyWord)
                    ClearHightData.lisRoomKeyWordRule.Add(kvp)
                End If
            Next
        End If


        ' The form closes without setting DialogResult, so the caller sees the changes only
        ' through the shared settings object.
        Me.Close()
    End Sub

    Private Sub gvwAnalysisType_CustomDrawRowIndicator(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowIndicatorCustomDrawEventArgs) Handles gvwAnalysisType.CustomDrawRowIndicator
        ' Rows are shown with 1-based numbers, for example handle 0 shows as 1. Negative handles
        ' keep their default text.
        If e.RowHandle >= 0 Then
            e.Info.DisplayText = (e.RowHandle + 1).ToString()
        End If
    End Sub

    ''' <summary>
    ''' Compares the edited value with every other row's keyword, skipping the data-source row of
    ''' the focused row. For example, with rows A and B, editing the second row to A matches at
    ''' index 0, so the edit is marked invalid with an error text.
    ''' </summary>
    Private Sub gvwAnalysisType_ValidatingEditor(sender As Object, e As DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs) Handles gvwAnalysisType.ValidatingEditor
        Me.gvwAnalysisType.CloseEditor()
        Dim lisKeyWord As New HashSet(Of String)
        Dim lis As List(Of KeyWordRule) = Me.gvwAnalysisType.DataSource
        For i As Integer = 0 To lis.Count - 1
            If i = Me.gvwAnalysisType.GetDataSourceRowIndex(Me.gvwAnalysisType.FocusedRowHandle) Then
                Continue For
            End If

            If lis(i).KeyWord.Equals(e.Value) Then
                e.ErrorText = "当前关键字名称重复"
                e.Valid = False
                Exit For
            End If
        Next
    End Sub

    Private Sub tvwCompontype_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles tvwCompontype.AfterCheckNode
        ' Checking or unchecking a top-level node copies its state to all of its children.
        ' Changing a child does not update its parent here.
        If e.Node.Level = 0 Then
            For Each tn As TreeListNode In e.Node.Nodes
                tn.CheckState = e.Node.CheckState
            Next
        End If
    End Sub
End Class
