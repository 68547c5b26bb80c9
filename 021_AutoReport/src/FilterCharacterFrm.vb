' Lets the user split classify categories between a displayed list (POSITION 1) and a candidate
' list (POSITION 0), then save that split and order back to AR_CLASSIFY_CATEGORY. On load,
' comma-separated characters from a dictionary row are first inserted as new categories, then each
' tree is bound to its own list. Add and Delete move selected names between the two lists, and Up
' and Down reorder the displayed tree. The database is written only when OK is pressed, and node
' order at that moment becomes the stored sort order.
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports SqlDbOperating

Public Class FilterCharacterFrm

    ''' <summary>
    ''' Backs tlShowCharacter; entries carry the name in SelectItem and come from the POSITION 1
    ''' query or from btnAdd.
    ''' </summary>
    Dim lisShowCharacter As New List(Of CharacterData)
    ''' <summary>
    ''' Backs tlCharacter; entries carry the name in UnSelectItem and come from the POSITION 0 query
    ''' or from btnDelete.
    ''' </summary>
    Dim lisUnSelectChara As New List(Of CharacterData)

    Private Sub FilterCharacterFrm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Runs before binding so that newly inserted default characters already appear in the
        ' candidate query.
        Call UpdateNewCharacter()

        BindTreeNode(True, tlShowCharacter)
        BindTreeNode(False, tlCharacter)

    End Sub


    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        ' Copies each selected name into the displayed list, then deletes the nodes from the
        ' candidate tree; the refresh makes tlShowCharacter pick up the appended items.
        For Each tln As TreeListNode In tlCharacter.Selection
            Dim da As New CharacterData
            da.SelectItem = tln.GetValue(0)
            lisShowCharacter.Add(da)
        Next

        tlCharacter.DeleteSelectedNodes()

        tlShowCharacter.RefreshDataSource()


    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        ' Mirror of btnAdd, moving selected names from the displayed tree back to the candidate
        ' list.
        For Each tln As TreeListNode In tlShowCharacter.Selection
            Dim da As New CharacterData
            da.UnSelectItem = tln.GetValue(0)
            lisUnSelectChara.Add(da)
        Next

        tlShowCharacter.DeleteSelectedNodes()

        tlCharacter.RefreshDataSource()


    End Sub

    Private Sub btnDown_Click(sender As Object, e As EventArgs) Handles btnDown.Click

        Dim lis As TreeListMultiSelection
        lis = tlShowCharacter.Selection

        If lis Is Nothing OrElse lis.Count = 0 Then Exit Sub

        ' Moves happen only with exactly one selected node; multi-selection is ignored.
        If lis.Count <> 1 Then Exit Sub

        Dim cn As TreeListNode
        cn = lis(0)

        Dim index As Integer
        index = tlShowCharacter.GetNodeIndex(cn)

        ' The last node cannot move further down; for example, with three nodes, index 2 stays
        ' put.
        If index < tlShowCharacter.Nodes.Count - 1 Then

            tlShowCharacter.SetNodeIndex(cn, index + 1)

        End If

    End Sub

    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click

        Dim lis As TreeListMultiSelection
        lis = tlShowCharacter.Selection

        If lis Is Nothing OrElse lis.Count = 0 Then Exit Sub

        If lis.Count <> 1 Then Exit Sub

        Dim cn As TreeListNode
        cn = lis(0)

        Dim index As Integer
        index = tlShowCharacter.GetNodeIndex(cn)

        ' The first node cannot move further up.
        If index > 0 Then

            tlShowCharacter.SetNodeIndex(cn, index - 1)

        End If

    End Sub

    '确定
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' Saves before closing; Cancel closes without this step, though any inserts made on load
        ' remain.
        Call UpdateData()

        Me.DialogResult = DialogResult.Yes
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub tlCharacter_CustomDrawNodeCell(sender As Object, e As CustomDrawNodeCellEventArgs) Handles tlCharacter.CustomDrawNodeCell

        SetSelectionNodeColor(e, tlCharacter)

    End Sub

    Private Sub tlShowCharacter_CustomDrawNodeCell(sender As Object, e As CustomDrawNodeCellEventArgs) Handles tlShowCharacter.CustomDrawNodeCell

        SetSelectionNodeColor(e, tlShowCharacter)

    End Sub

    Private Sub BindTreeNode(ByVal isShow As Boolean, ByRef tl As TreeList)

        Dim strSql As String = ""
        Dim ds As DataSet = Nothing
        ' The two queries differ only in POSITION, and both return rows by sort code then display
        ' number, which sets the initial node order.
        If isShow Then
            strSql = "SELECT [NAME] ,[AUTOID] FROM AR_CLASSIFY_CATEGORY  WHERE [POSITION] = 1 ORDER BY [DISPLAY_SORT_CODE] ASC,[DISPLAY_NUMBER] ASC"
        Else
            strSql = "SELECT [NAME] ,[AUTOID] FROM AR_CLASSIFY_CATEGORY  WHERE [POSITION] = 0 ORDER BY [DISPLAY_SORT_CODE] ASC,[DISPLAY_NUMBER] ASC"
        End If

        g_db.SqlParameters.Clear()
        ' On a failed query or an empty result, the tree is left without a data source.
        If Not g_db.QueryInterfacePara(strSql, ds, "") Then Exit Sub
        If ds.Tables.Count = 0 Then Exit Sub

        For Each row In ds.Tables(0).Rows
            Dim classifyCategory As New CharacterData
            If Not row Is Nothing Then

                If isShow = True Then
                    ' Only column 0 (NAME) is read; AUTOID is fetched but not used.
                    classifyCategory.SelectItem = row(0).ToString()
                    lisShowCharacter.Add(classifyCategory)
                Else
                    classifyCategory.UnSelectItem = row(0).ToString()
                    lisUnSelectChara.Add(classifyCategory)
                End If

            End If
        Next

        If isShow Then
            tl.DataSource = lisShowCharacter
        Else
            tl.DataSource = lisUnSelectChara
        End If

    End Sub

    Private Sub UpdateData()

        Dim strSql As String = ""
        Dim ds As DataSet = Nothing
        Dim num As Integer = 0

        '更新非自己的数据
        strSql = "UPDATE AR_CLASSIFY_CATEGORY SET [DISPLAY_SORT_CODE] = null, [DISPLAY_NUMBER] = 0, POSITION = 2 WHERE [POSITION] NOT IN (0,1) "

        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSql, ds, "")

        '更新已选择项
        For Each row As TreeListNode In tlShowCharacter.Nodes
            ' Node order is taken from the tree rather than the list, so moves made with Up and
            ' Down are stored. Displayed rows get DISPLAY_NUMBER 1 and candidates get 0.
            strSql = String.Format("UPDATE AR_CLASSIFY_CATEGORY SET [DISPLAY_SORT_CODE] = {0}, [DISPLAY_NUMBER] = {1},POSITION = 1 WHERE [NAME] = '{2}'", num, 1, Convert.ToString(row.GetValue(0)).Replace("'", "''"))

            g_db.ExecSQLPara(strSql, True, MESSAGEBOX_CAPTION, CommandType.Text)
            num += 1
        Next

        '更新未选择项
        For Each row As TreeListNode In tlCharacter.Nodes
            strSql = String.Format("UPDATE AR_CLASSIFY_CATEGORY SET [DISPLAY_SORT_CODE] = {0}, [DISPLAY_NUMBER] = {1},POSITION = 0 WHERE [NAME] = '{2}'", num, 0, Convert.ToString(row.GetValue(0)).Replace("'", "''"))

            g_db.ExecSQLPara(strSql, True, MESSAGEBOX_CAPTION, CommandType.Text)
            num += 1
        Next

    End Sub

    ''' <summary>
    ''' 将系统默认的字符加入到字符管理表中，使字符的管理比较容易
    ''' </summary>
    Private Sub UpdateNewCharacter()

        Dim strSql As String = ""
        Dim lisSys As DataSet

        strSql = "SELECT Character_AListString FROM [AR_Report_Params_Dictionary] WHERE [AutoId] = 2"
        lisSys = Nothing
        g_db.SqlParameters.Clear()
        ' Reads the comma-separated default characters from the dictionary row with AutoId 2, and
        ' stops if the read fails or returns no table.
        If Not g_db.QueryInterfacePara(strSql, lisSys, "") OrElse lisSys.Tables.Count = 0 Then Exit Sub

        strSql = "SELECT [ClassifyCategoryName] FROM [AR_CLASSIFY_CATEGORY]"
        g_db.SqlParameters.Clear()
        Dim lisCharacter As DataSet = Nothing
        If Not g_db.QueryInterfacePara(strSql, lisCharacter, "") OrElse lisCharacter.Tables.Count = 0 Then Exit Sub
        Dim lisNewCharacter As New List(Of String)

        '先将所有新增加的系统默认的特殊字符添加到临时集合变量
        For Each row As DataRow In lisSys.Tables(0).Rows
            ' Empty or null dictionary values are skipped before splitting.
            If row(0) Is Nothing OrElse IsDBNull(row(0)) OrElse String.IsNullOrEmpty(row(0)) Then Continue For

            Dim tmpRowChara() As String = row(0).ToString.Split(CType(",", Char))
            For Each s As String In tmpRowChara
                If String.IsNullOrEmpty(s) Then Continue For
                '判断是否存在表中
                Dim blnIsExist As Boolean = False
                ' A linear scan of the existing category names decides whether a piece is new.
                For Each rowSub As DataRow In lisCharacter.Tables(0).Rows
                    If s.Equals(rowSub(0)) Then
                        blnIsExist = True
                        Exit For
                    End If
                Next
                ' The Contains check keeps repeats out. For "a,b,,a" with "b" already stored, only
                ' "a" is queued, once.
                If Not blnIsExist AndAlso Not lisNewCharacter.Contains(s) Then lisNewCharacter.Add(s)
            Next
        Next

        ' Every inserted row gets the same DisplaySortCode, equal to the number of existing rows,
        ' with Position 0 and IsStrict 1.
        Dim maxNum As Integer = lisCharacter.Tables(0).Rows.Count
        For Each s As String In lisNewCharacter
            strSql = String.Format("INSERT INTO [AR_CLASSIFY_CATEGORY]([DisplaySortCode],[ClassifyCategoryName],[DisplayNumber],[IsStrict],[Position])" &
                                   "VALUES({0},'{1}',{2},{3},{4})", maxNum, s.Replace("'", "''"), 0, 1, 0)
            g_db.ExecSQLPara(strSql, True, MESSAGEBOX_CAPTION, CommandType.Text)
        Next
    End Sub

    Private Sub SetSelectionNodeColor(ByVal e As CustomDrawNodeCellEventArgs, ByVal tl As TreeList)

        Dim lis As TreeListMultiSelection
        lis = tl.Selection
        ' Paints a sky-blue background behind cells of any selected node in either tree.
        If Not lis Is Nothing AndAlso lis.Count > 0 Then

            For Each cn As TreeListNode In lis

                If e.Node.Equals(cn) Then

                    e.Appearance.BackColor = Color.SkyBlue

                End If
            Next

        End If
    End Sub

End Class
