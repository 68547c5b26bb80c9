' Imports component instances from an external .sdf database into the current project database.
' Choosing a file logs g_dbOut into it, fills the paper-type combo, and clears pub_cpt_contrast in
' the current database. Each change to the paper-type, component-type or class combo reloads the
' checklist and two parallel lists. OutTypeCptId comes from the external database and matches the
' checklist row for row; TempTypeCptId comes from the current database. On copy, the checked rows
' pick entries from OutTypeCptId by index. Missing pub_fb categories are copied first, then each
' chosen id goes to Func.CPTInduct. Status text goes through MesgCueStr and the MyMessage event.
Imports SqlDB

Public Class DataCopyFrom
    ''' <summary>
    ''' Components loaded from the current database (flag True). They are never shown in
    ''' CheckedAimCpt, and each combo handler clears this list together with OutTypeCptId.
    ''' </summary>
    Dim TempTypeCptId As New ArrayList
    ''' <summary>
    ''' Read from the current connection's DataSource when the form is constructed, so it holds the
    ''' path of the database that g_db points to at that moment.
    ''' </summary>
    Public Temppath As String = g_db.m_cn.DataSource

    ''' <summary>
    ''' Components loaded from the external file, added in the same order as the CheckedAimCpt
    ''' items. ButtonCopy_Click reads it by checklist index, so rows must never be added to one
    ''' without the other.
    ''' </summary>
    Dim OutTypeCptId As New ArrayList
    Public OutPath As String = Nothing

    ''' <summary>
    ''' Pending status text. Callers set it and then raise MyMessage, whose handler copies it into
    ''' TextBoxMesg.
    ''' </summary>
    Dim MesgCueStr As String = Nothing

    Private Delegate Sub MyMessageEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Private Event MyMessage As MyMessageEventHandler
    '此句程序员不可动 

    Private Sub MessageStr(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MyMessage
        TextBoxMesg.Text = MesgCueStr
    End Sub


    ''' <summary>
    ''' Shows the fixed import-rule hint and asks for a file. No combo is filled until a file has
    ''' been chosen.
    ''' </summary>
    Private Sub CalcCopyWin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim ep As String = "只添加不同名称的构件"

        TextBoxTemMesg.Text = ep
        MesgCueStr = "请选择导入文件!"

        RaiseEvent MyMessage(Me, New System.EventArgs)

    End Sub
    ''' <summary>
    ''' Reads paper types from the current project database (g_dbCur), not from the imported file.
    ''' Rows with a null name are skipped. On a failed or empty query the method returns before
    ''' clearing, so the combo keeps its old items.
    ''' </summary>
    Private Sub LoadPaperType()
        Dim sqlCmd As String = Nothing
        Dim DataTable As DataSet
        sqlCmd = "select name from prj_paper_type where id>0 "
        DataTable = New DataSet
        g_dbCur.SqlParameters.Clear()
        If Not g_dbCur.QueryInterfacePara(sqlCmd, DataTable, "查询图纸类型出错！") Then
            Exit Sub
        End If
        If DataTable.Tables(0).Rows.Count = 0 Then Exit Sub
        ComboProType.Items.Clear()
        ComboProType.Items.Add("所有目标构件")
        Dim rowIndex As Integer

        For rowIndex = 0 To DataTable.Tables(0).Rows.Count - 1
            If Convert.IsDBNull(DataTable.Tables(0).Rows(rowIndex)("name")) Then Continue For
            ComboProType.Items.Add(CStr(DataTable.Tables(0).Rows(rowIndex)("name")))
        Next

        ' Items.Clear leaves no selection, so selecting index 0 raises
        ' ComboProType_SelectedIndexChanged. The prepended "所有目标构件" item then loads every
        ' component from both databases.
        ComboProType.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Lists the component types mapped to the given paper type through prj_papertype_classname.
    ''' Selecting the prepended "全部" item raises ComboCptType_SelectedIndexChanged, which loads all
    ''' components of that paper type.
    ''' </summary>
    Private Sub LoadCptType(ByVal paperType As String)
        If paperType Is Nothing Then Exit Sub


        Dim sqlCmd As String
        Dim DataTable As DataSet
        DataTable = New DataSet

        sqlCmd = "select b.classtypename from  prj_paper_type as a, prj_papertype_classname as b  where a.name=? and b.pid=a.id"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(paperType)
        If Not g_dbCur.QueryInterfacePara(sqlCmd, DataTable, "查询图纸类型对照构件大类型出错！") Then
            Exit Sub
        End If
        If DataTable.Tables(0).Rows.Count = 0 Then Exit Sub
        ComboCptType.Items.Clear()


        ComboCptType.Items.Add("全部")
        Dim rowIndex As Integer
        For rowIndex = 0 To DataTable.Tables(0).Rows.Count - 1
            If Convert.IsDBNull(DataTable.Tables(0).Rows(rowIndex)("classtypename")) Then Continue For
            ComboCptType.Items.Add(CStr(DataTable.Tables(0).Rows(rowIndex)("classtypename")))
        Next
        ComboCptType.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Two steps: find the pub_cpt_type id for the type name, using only the first match, then list
    ''' the class names under that id. Selecting index 0 ("全部") raises
    ''' ComboCptClass_SelectedIndexChanged.
    ''' </summary>
    Private Sub LoadCptClass(ByVal cptStr As String)


        Dim sqlCmd As String
        Dim DataTable As DataSet
        DataTable = New DataSet

        sqlCmd = "select id from pub_cpt_type where cpttype=?"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(cptStr)
        If Not g_dbCur.QueryInterfacePara(sqlCmd, DataTable, "查询构件类型出错！") Then
            Exit Sub
        End If
        If DataTable.Tables(0).Rows.Count = 0 Then Exit Sub

        sqlCmd = "select typename from pub_cpt_class where pid=?"
        g_dbCur.SqlParameters.Clear()
        g_dbCur.SqlParameters.Add(CInt(DataTable.Tables(0).Rows(0)("id")))
        ' Empties the rows of the first query before the same DataSet receives the class names.
        DataTable.Clear()
        If Not g_dbCur.QueryInterfacePara(sqlCmd, DataTable, "查询构件类型出错！") Then
            Exit Sub
        End If
        If DataTable.Tables(0).Rows.Count = 0 Then Exit Sub

        ComboCptClass.Items.Clear()


        ComboCptClass.Items.Add("全部")
        Dim rowIndex As Integer
        For rowIndex = 0 To DataTable.Tables(0).Rows.Count - 1
            ComboCptClass.Items.Add(CStr(DataTable.Tables(0).Rows(rowIndex)("typename")))
        Next
        ComboCptClass.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Loads the instances of one type/class pair from the given database, ordered by orderid. The
    ''' class id comes from GetCptClassID, which returns 0 when nothing matches. When flag is False,
    ''' rows go to both CheckedAimCpt (pre-checked) and OutTypeCptId. When flag is True, rows go
    ''' only to TempTypeCptId and the checklist is untouched.
    ''' </summary>
    Private Sub LoadPubCptIns(ByVal g_dbtem As DbClass, ByVal cptType As String, ByVal cptClass As String, Optional ByVal flag As Boolean = False)
        Dim sqlCmd As String
        Dim DataTable As DataSet


        sqlCmd = "select id,name,descript from pub_cpt_item where pid=? order by orderid asc"
        DataTable = New DataSet

        g_dbtem.SqlParameters.Clear()
        g_dbtem.SqlParameters.Add(GetCptClassID(g_dbtem, cptType, cptClass))
        If Not g_dbtem.QueryInterfacePara(sqlCmd, DataTable, "查询构件实例不成功！") Then
            Exit Sub
        End If
        If DataTable.Tables(0).Rows.Count = 0 Then Exit Sub

        ' The early exits come before BeginUpdate, so every BeginUpdate here reaches its
        ' EndUpdate.
        If Not flag Then CheckedAimCpt.BeginUpdate()
        Dim rowIndex As Integer
        For rowIndex = 0 To DataTable.Tables(0).Rows.Count - 1
            ' Rows with a null name are skipped in both branches, so the checklist and
            ' OutTypeCptId stay aligned.
            If Convert.IsDBNull(DataTable.Tables(0).Rows(rowIndex)("name")) Then Continue For
            Dim tempstr As String = Nothing
            ' Label rule: the name alone when descript is null or blank after trimming, otherwise
            ' the trimmed name followed by the untrimmed descript in parentheses. For example,
            ' name " Beam1 " with descript "Main" gives "Beam1(Main)".
            If Convert.IsDBNull(DataTable.Tables(0).Rows(rowIndex)("descript")) Then
                tempstr = CStr(DataTable.Tables(0).Rows(rowIndex)("name"))
            Else
                Dim tempName As String = Trim(CStr(DataTable.Tables(0).Rows(rowIndex)("descript")))
                If tempName.Length = 0 Then
                    tempstr = CStr(DataTable.Tables(0).Rows(rowIndex)("name"))
                Else
                    tempstr = Trim(CStr(DataTable.Tables(0).Rows(rowIndex)("name"))) + "(" + CStr(DataTable.Tables(0).Rows(rowIndex)("descript")) + ")"
                End If
            End If

            If Not flag Then CheckedAimCpt.Items.Add(tempstr, True)

            Dim componentcla As New CptDataIns
            componentcla.id = CInt(DataTable.Tables(0).Rows(rowIndex)("id"))
            componentcla.name = tempstr
            If flag Then
                TempTypeCptId.Add(componentcla)
            Else
                OutTypeCptId.Add(componentcla)
            End If

        Next
        If Not flag Then CheckedAimCpt.EndUpdate()
    End Sub
    ''' <summary>
    ''' Walks every component type, and within each type every class in descending id order, loading
    ''' the instances of each pair. A failed or empty class query skips only that type.
    ''' </summary>
    Private Sub LoadPubAllCptIns(ByVal g_dbtem As DbClass, Optional ByVal flag As Boolean = False)
        Dim sqlCmd As String
        Dim DataTable As DataSet
        Dim DataTableclass As DataSet


        sqlCmd = "select id,cpttype from pub_cpt_type "


        DataTable = New DataSet
        g_dbtem.SqlParameters.Clear()

        If Not g_dbtem.QueryInterfacePara(sqlCmd, DataTable, "查询构件类型出错！") Then Exit Sub
        If DataTable.Tables(0).Rows.Count = 0 Then Exit Sub


        Dim rowIndex As Integer
        For rowIndex = 0 To DataTable.Tables(0).Rows.Count - 1
            DataTableclass = New DataSet
            sqlCmd = "select typename from pub_cpt_class where pid=?  order by id desc "
            g_dbtem.SqlParameters.Clear()
            g_dbtem.SqlParameters.Add(CInt(DataTable.Tables(0).Rows(rowIndex)("id")))
            If Not g_dbtem.QueryInterfacePara(sqlCmd, DataTableclass, "查询构件类型出错！") Then Continue For
            If DataTableclass.Tables(0).Rows.Count = 0 Then Continue For

            Dim categoryIndex As Integer
            For categoryIndex = 0 To DataTableclass.Tables(0).Rows.Count - 1
                LoadPubCptIns(g_dbtem, CStr(DataTable.Tables(0).Rows(rowIndex)("cpttype")), CStr(DataTableclass.Tables(0).Rows(categoryIndex)("typename")), flag)
            Next
            DataTableclass.Dispose()
            DataTableclass = Nothing

        Next
        DataTable.Dispose()
        DataTable = Nothing

    End Sub
    ''' <summary>
    ''' Same walk as LoadPubAllCptIns, limited to the component types mapped to the paper type
    ''' currently shown in ComboProType.
    ''' </summary>
    Private Sub LoadPaperPubCptIns(ByVal g_dbtem As DbClass, Optional ByVal flag As Boolean = False)
        Dim sqlCmd As String
        Dim DataTable As DataSet = Nothing
        Dim DataTableclass As DataSet

        sqlCmd = "select a.id ,a.cpttype from pub_cpt_type a,prj_papertype_classname b, prj_paper_type c where a.cpttype=b.classtypename and b.pid=c.id  and c.name=?"


        g_dbtem.SqlParameters.Clear()
        g_dbtem.SqlParameters.Add(ComboProType.Text)
        If Not g_dbtem.QueryInterfacePara(sqlCmd, DataTable, "查询构件类型出错！") Then Exit Sub
        If DataTable.Tables(0).Rows.Count = 0 Then Exit Sub

        Dim rowIndex As Integer
        For rowIndex = 0 To DataTable.Tables(0).Rows.Count - 1
            DataTableclass = New DataSet
            sqlCmd = "select typename from pub_cpt_class where pid=? order by id desc "
            g_dbtem.SqlParameters.Clear()
            g_dbtem.SqlParameters.Add(CInt(DataTable.Tables(0).Rows(rowIndex)("id")))
            If Not g_dbtem.QueryInterfacePara(sqlCmd, DataTableclass, "查询构件类型出错！") Then Continue For
            If DataTableclass.Tables(0).Rows.Count = 0 Then Continue For

            Dim categoryIndex As Integer
            For categoryIndex = 0 To DataTableclass.Tables(0).Rows.Count - 1
                LoadPubCptIns(g_dbtem, CStr(DataTable.Tables(0).Rows(rowIndex)("cpttype")), CStr(DataTableclass.Tables(0).Rows(categoryIndex)("typename")), flag)
            Next
            DataTableclass.Dispose()
            DataTableclass = Nothing

        Next
        DataTable.Dispose()
        DataTable = Nothing

    End Sub
    ''' <summary>
    ''' Loads every class under the component type shown in ComboCptType, in descending class id
    ''' order.
    ''' </summary>
    Private Sub LoadClassPubCptIns(ByVal g_dbTem As DbClass, Optional ByVal flag As Boolean = False)
        Dim sqlCmd As String
        Dim DataTableclass As DataSet = Nothing

        sqlCmd = "select typename from pub_cpt_class a,pub_cpt_type b where a.pid=b.id and b.cpttype=? order by a.id desc"

        g_dbTem.SqlParameters.Clear()
        g_dbTem.SqlParameters.Add(ComboCptType.Text)
        If Not g_dbTem.QueryInterfacePara(sqlCmd, DataTableclass, "查询构件类型出错！") Then Exit Sub
        If DataTableclass.Tables(0).Rows.Count = 0 Then Exit Sub


        Dim categoryIndex As Integer
        For categoryIndex = 0 To DataTableclass.Tables(0).Rows.Count - 1
            LoadPubCptIns(g_dbTem, ComboCptType.Text, CStr(DataTableclass.Tables(0).Rows(categoryIndex)("typename")), flag)
        Next
        DataTableclass.Dispose()
        DataTableclass = Nothing

    End Sub
    Private Sub ButtonUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks every checklist row. ButtonCopy_Click reads the checked state by index.
    ''' </summary>
    Private Sub ButtonIsAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIsAll.Click
        Dim i As Integer
        For i = 0 To CheckedAimCpt.Items.Count - 1
            CheckedAimCpt.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub ButtonIsNot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonIsNot.Click
        Dim i As Integer
        For i = 0 To CheckedAimCpt.Items.Count - 1
            CheckedAimCpt.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' Clears the dependent combos and the checklist. With the all-components item, both id lists
    ''' are rebuilt: the external database first (flag False, filling the checklist), then the
    ''' current database (flag True). Otherwise only the component-type combo is refilled, and its
    ''' own selection event reloads the lists.
    ''' </summary>
    Private Sub ComboProType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboProType.SelectedIndexChanged
        ComboCptType.Items.Clear()
        ComboCptClass.Items.Clear()
        CheckedAimCpt.Items.Clear()
        If ComboProType.Text = "所有目标构件" Then
            TempTypeCptId.Clear()
            OutTypeCptId.Clear()

            LoadPubAllCptIns(g_dbOut)
            LoadPubAllCptIns(g_dbCur, True)

        Else
            LoadCptType(ComboProType.Text)
        End If
    End Sub

    ''' <summary>
    ''' "全部" loads all components of the chosen paper type from both databases. Any other type fills
    ''' the class combo, whose selection event then loads the instances.
    ''' </summary>
    Private Sub ComboCptType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCptType.SelectedIndexChanged
        ComboCptClass.Items.Clear()
        CheckedAimCpt.Items.Clear()
        If ComboCptType.Text = "全部" Then
            TempTypeCptId.Clear()
            OutTypeCptId.Clear()

            LoadPaperPubCptIns(g_dbOut)
            LoadPaperPubCptIns(g_dbCur, True)

        Else
            LoadCptClass(ComboCptType.Text)
        End If
    End Sub

    ''' <summary>
    ''' Both id lists are cleared unconditionally here, before either branch reloads them, so old
    ''' entries never mix with the new checklist.
    ''' </summary>
    Private Sub ComboCptClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCptClass.SelectedIndexChanged
        CheckedAimCpt.Items.Clear()
        OutTypeCptId.Clear()
        TempTypeCptId.Clear()

        If ComboCptClass.Text = "全部" Then
            LoadClassPubCptIns(g_dbOut)
            LoadClassPubCptIns(g_dbCur, True)

        Else
            LoadPubCptIns(g_dbOut, ComboCptType.Text, ComboCptClass.Text)
            LoadPubCptIns(g_dbCur, ComboCptType.Text, ComboCptClass.Text, True)

        End If
      
    End Sub

    ''' <summary>
    ''' Connection to the imported file. DbLogin in ButtonFile_Click opens it; every external query
    ''' in this class goes through it.
    ''' </summary>
    Dim g_dbOut As New DbClass
    ''' <summary>
    ''' Set from g_db when the form is constructed. All "current database" reads and writes here use
    ''' it, except Deletepub_cpt_contrast, which uses g_db directly.
    ''' </summary>
    Dim g_dbCur As DbClass = g_db
    Dim path As String
    Public index As Integer = 2
    Public isonly As Boolean = False

    Private Const CumQdId As String = "10000"
    Private Const CumDeId As String = "10000"
    Private Const CumQdNo As String = "AB001"
    Private Const CumDeNo As String = "B001"

    ''' <summary>
    ''' Lets the user pick an .sdf file and logs g_dbOut into it. Cancel returns before anything
    ''' changes. Any other result also clears pub_cpt_contrast in the current database.
    ''' </summary>
    Private Sub ButtonFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFile.Click

        Dim openFileDialog1 As New OpenFileDialog() '创建对话框

        openFileDialog1.Filter = "导入文件(*.sdf)|*.sdf"  '设置对话框文件类型
        openFileDialog1.DefaultExt = "sdf" '默认的文件类型
        openFileDialog1.Title = "导入构件"

        If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then

            Exit Sub

        End If
        OutPath = openFileDialog1.FileName
        If OutPath Is Nothing Then
            MesgCueStr = "请选择导入文件！"

        Else
            ' Keeps the directory including its trailing backslash. For example, "D:\a\b.sdf"
            ' gives "D:\a\".
            path = OutPath.Substring(0, OutPath.LastIndexOf("\") + 1)
            g_dbOut.DbLogin(OutPath, "<database-password>")
            LoadPaperType()
            MesgCueStr = "连接成功！" & Chr(13) & Chr(10) & "请选择构件类型！"
        End If
        '删除对照表
        Deletepub_cpt_contrast()

        RaiseEvent MyMessage(Me, New System.EventArgs)
    End Sub
    ''' <summary>
    ''' Deletes every row of pub_cpt_contrast through g_db, without a filter.
    ''' </summary>
    Private Sub Deletepub_cpt_contrast()
        Dim cmdstr As String = "delete from pub_cpt_contrast"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(cmdstr, True, "装饰对照表出错", CommandType.Text)
    End Sub

    ''' <summary>
    ''' On a right-button press, assigns an empty ContextMenu, which replaces the text box's default
    ''' edit menu.
    ''' </summary>
    Private Sub TextCountRule_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Right Then
            TextBoxTemMesg.ContextMenu = New ContextMenu()
        End If
    End Sub

    Private Sub TextBoxMesg_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Right Then
            TextBoxMesg.ContextMenu = New ContextMenu()
        End If
    End Sub
    ''' <summary>
    ''' Refuses when nothing was loaded or nothing is checked. Otherwise it maps each checked row to
    ''' OutTypeCptId by position. For example, with rows A, B, C and A and C checked, it passes
    ''' OutTypeCptId(0) and OutTypeCptId(2) to IntDataFile.
    ''' </summary>
    Private Sub ButtonCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCopy.Click
        If OutTypeCptId.Count = 0 Then
            MesgCueStr = "导入不成功！" & Chr(13) & Chr(10) & "当前构件为空！"
            RaiseEvent MyMessage(Me, New System.EventArgs)

            Exit Sub
        ElseIf CheckedAimCpt.CheckedItems.Count = 0 Then
            MesgCueStr = "导入不成功！" & Chr(13) & Chr(10) & "请选择要导入的构件！"
            RaiseEvent MyMessage(Me, New System.EventArgs)

            Exit Sub
        End If
        Dim carcl As New ArrayList
        Dim i As Integer
        For i = 0 To CheckedAimCpt.Items.Count - 1
            If CheckedAimCpt.GetItemChecked(i) Then
                carcl.Add(OutTypeCptId(i))
            End If
        Next
        If Not IntDataFile(carcl, True) Then
            MesgCueStr = "导入不成功！"
            RaiseEvent MyMessage(Me, New System.EventArgs)

            Exit Sub
        End If
        MesgCueStr = "导入成功！"
        RaiseEvent MyMessage(Me, New System.EventArgs)

        MsgBox("导入成功！")
    End Sub
    ''' <summary>
    ''' Counts pub_cpt_item rows in the current database. It returns True only when the count is
    ''' above zero; a failed query, no result row, or a zero count all give False.
    ''' </summary>
    Private Function PubCptItemIsNull() As Boolean
        Dim sqlCmd As String
        Dim DataTable As DataSet
        sqlCmd = "select count(*) from pub_cpt_item "
        DataTable = New DataSet
        g_dbCur.SqlParameters.Clear()


        If Not g_dbCur.QueryInterfacePara(sqlCmd, DataTable, "查询公共构件记录出错！") Then
            Return False
        End If
        If DataTable.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        If CInt(DataTable.Tables(0).Rows(0)(0)) = 0 Then Return False
        Return True

    End Function

    ''' <summary>
    ''' Returns False when there is no list or copying the missing categories fails; the
    ''' components are then not imported.
    ''' </summary>
    Private Function IntDataFile(ByVal TemOutCptid As ArrayList, Optional ByVal flag As Boolean = False) As Boolean
        If TemOutCptid Is Nothing Then Return False
        ' pub_fb categories are copied before any component, so the categories exist in the
        ' current database before InductPubCPT runs.
        If Not Insertpub_fb() Then Return False

        ' The source is the imported file and the destination is the current project database.
        Dim cptInduct As New Func.CPTInduct
        cptInduct.srcDb = g_dbOut
        cptInduct.destDb = g_dbCur
        Dim temp As CptDataIns
        For Each temp In TemOutCptid
            ' GetOutMode queries the external project mode again for each component. The result of
            ' InductPubCPT is not checked, so once pub_fb succeeds the function returns True.
            cptInduct.InductPubCPT(temp.id, GetOutMode())
        Next
        Return True
    End Function

    ''' <summary>
    ''' Resolves a class id from its type name and class name in the given database, taking the
    ''' first match. It returns 0 when the query fails or nothing matches.
    ''' </summary>
    Public Function GetCptClassID(ByVal g_dbtem As DbClass, ByVal cpttype As String, ByVal typename As String) As Integer
        Dim sqlCmd As String = Nothing
        Dim DataTable As DataSet = Nothing

        sqlCmd = "select a.id from pub_cpt_class a, pub_cpt_type b where  b.cpttype=? and  b.id=a.pid and a.typename=?"
        g_dbtem.SqlParameters.Clear()
        g_dbtem.SqlParameters.Add(cpttype)
        g_dbtem.SqlParameters.Add(typename)
        If Not g_dbtem.QueryInterfacePara(sqlCmd, DataTable, "查询构件类型表不成功！") Then
            Return 0
        End If
        If DataTable.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        Return CInt(DataTable.Tables(0).Rows(0)("id"))

    End Function

    ''' <summary>
    ''' Mode of the current project, read from the first prj_project row; -1 when the query fails or
    ''' the table is empty.
    ''' </summary>
    Private Function GetProInfoCaleMode() As Integer
        Dim DataTable As DataSet
        Dim sqlCmd As String = "select mode from prj_project"
        DataTable = New DataSet
        g_dbCur.SqlParameters.Clear()
        If Not g_dbCur.QueryInterfacePara(sqlCmd, DataTable, "查询当前工程算量模式出错！") Then
            Return -1
        End If
        If DataTable.Tables(0).Rows.Count = 0 Then
            Return -1
        End If
        Return CInt(DataTable.Tables(0).Rows(0)(0))
    End Function
    ''' <summary>
    ''' Same lookup as GetProInfoCaleMode, run against the imported file. This value is passed to
    ''' InductPubCPT.
    ''' </summary>
    Private Function GetOutMode() As Integer
        Dim DataTable As DataSet
        Dim sqlCmd As String = "select mode from prj_project"
        DataTable = New DataSet
        g_dbOut.SqlParameters.Clear()
        If Not g_dbOut.QueryInterfacePara(sqlCmd, DataTable, "查询当前工程算量模式出错！") Then
            Return -1
        End If
        If DataTable.Tables(0).Rows.Count = 0 Then
            Return -1
        End If
        Return CInt(DataTable.Tables(0).Rows(0)(0))
    End Function

    ''' <summary>
    ''' Adds each external pub_fb name that the current database lacks, matching by name. An empty
    ''' external table counts as success. The first failed query or insert returns False at once,
    ''' and rows already inserted stay in place.
    ''' </summary>
    Private Function Insertpub_fb() As Boolean
        Dim sqlCmd As String

        Dim OutDataTable As DataSet = Nothing
        Dim CurDataTable As DataSet = Nothing

        sqlCmd = "select * from pub_fb "
        g_dbOut.SqlParameters.Clear()
        If Not g_dbOut.QueryInterfacePara(sqlCmd, OutDataTable, "导出文件出错！") Then
            Return False
        End If
        If OutDataTable.Tables(0).Rows.Count = 0 Then
            Return True
        End If
        Dim id As Integer = 0
        Dim orderid As Integer = 0
        Dim rowIndex As Integer
        For rowIndex = 0 To OutDataTable.Tables(0).Rows.Count - 1

            sqlCmd = "select * from pub_fb where name =? "

            g_dbCur.SqlParameters.Clear()
            g_dbCur.SqlParameters.Add(OutDataTable.Tables(0).Rows(rowIndex)("name"))
            If Not g_dbCur.QueryInterfacePara(sqlCmd, CurDataTable, "导出文件出错！") Then
                Return False
            End If
            ' New rows take max+1 for both id and orderid, recomputed after each insert. For
            ' example, with a current max id of 7 and max orderid of 12, the first missing name
            ' gets 8 and 13, and the next gets 9 and 14.
            If CurDataTable Is Nothing OrElse CurDataTable.Tables(0).Rows.Count = 0 Then
                id = GetNextPub_fbid()
                orderid = GetNextPub_fb_orderid()
                ' The positional VALUES list needs pub_fb to have exactly three columns, in the
                ' order id, name, orderid.
                sqlCmd = "insert into pub_fb values(?,?,?)"
                g_dbCur.SqlParameters.Clear()
                g_dbCur.SqlParameters.Add(id)
                g_dbCur.SqlParameters.Add(OutDataTable.Tables(0).Rows(rowIndex)("name"))
                g_dbCur.SqlParameters.Add(orderid)

                If Not g_dbCur.ExecSQLPara(sqlCmd, True, "导入文件出错！", CommandType.Text) Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns max(orderid)+1 from the current pub_fb. It returns 1 when the table is empty (a null
    ''' max) or the query fails.
    ''' </summary>
    Private Function GetNextPub_fb_orderid() As Integer
        Dim sqlCmd As String = Nothing

        Dim DataTable As DataSet = Nothing
        sqlCmd = "select max(orderid) from pub_fb  "
        g_dbCur.SqlParameters.Clear()
        If Not g_dbCur.QueryInterfacePara(sqlCmd, DataTable, "查询公共构件表出错!") Then
            Return 1
        End If
        If Convert.IsDBNull(DataTable.Tables(0).Rows(0)(0)) Then Return 1
        Return CInt(DataTable.Tables(0).Rows(0)(0)) + 1

    End Function
    ''' <summary>
    ''' Returns max(id)+1 from the current pub_fb, with the same fallback of 1 as
    ''' GetNextPub_fb_orderid.
    ''' </summary>
    Private Function GetNextPub_fbid() As Integer
        Dim sqlCmd As String = Nothing

        Dim DataTable As DataSet = Nothing
        sqlCmd = "select max(id) from pub_fb  "
        g_dbCur.SqlParameters.Clear()
        If Not g_dbCur.QueryInterfacePara(sqlCmd, DataTable, "查询公共构件表出错!") Then
            Return 1
        End If
        If Convert.IsDBNull(DataTable.Tables(0).Rows(0)(0)) Then Return 1
        Return CInt(DataTable.Tables(0).Rows(0)(0)) + 1

    End Function


End Class
