' Imports an external quota database into the system database as two new tables, one for the
' catalog and one for the items, named from the province abbreviation plus the chosen year. The
' user picks a file, a province and a year. The input button checks these, opens a transaction on
' the system database, and on approval drops any existing tables with the same names. It then
' starts a BackgroundWorker that builds the catalog path map, writes both tables, and reports each
' stage to the UI through WorkProgress values. The worker commits the shared transaction or rolls
' it back, and the completion handler rolls back when the worker throws.
Imports System.IO
Imports RaldaZa.AzBase3D
Imports RaldaZa.NetExtension
Imports RaldaZa.NetExtension.Interface

Public Class QuotaImportForm
    Private Enum SortDB
        晨曦计价定额库
    End Enum
    Private Enum WorkProgress
        ProgressShow
        ProgressTipTextChanged1
        ProgressTipTextChanged2
        ProgressInit
        ProgressMove
        Successful
    End Enum
    ''' <summary>
    ''' Factory that opens the chosen file as an ISqlDB; DoWork calls it once with the selected
    ''' path.
    ''' </summary>
    Private ReadOnly funcCreateDB As Func(Of String, ISqlDB)
    ''' <summary>
    ''' System database that receives the new tables; one transaction on it spans the input click
    ''' through the worker's commit or rollback.
    ''' </summary>
    Private ReadOnly sysDB As ISqlDB
    Public Sub New(sysDB As ISqlDB, funcCreateDB As Func(Of String, ISqlDB))
        If sysDB Is Nothing Then
            Throw New Exception("")
        End If

        InitializeComponent()
        Me.sysDB = sysDB
        Me.funcCreateDB = funcCreateDB

    End Sub
    ''' <summary>
    ''' Fills in the province and year boxes when the file path contains one of their items as text;
    ''' the first item found in list order is used.
    ''' </summary>
    Private Sub beOpenFile_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles beOpenFile.ButtonClick

        If ofdBrwserDBPath.ShowDialog(owner:=Me) = DialogResult.OK Then
            beOpenFile.Text = ofdBrwserDBPath.FileName
            For Each provinceName As Object In cboProvince.Properties.Items
                If ofdBrwserDBPath.FileName.Contains(provinceName.ToString) Then
                    cboProvince.Text = provinceName.ToString
                    Exit For
                End If
            Next
            For Each timeYear As Object In cboYear.Properties.Items
                If ofdBrwserDBPath.FileName.Contains(timeYear.ToString) Then
                    cboYear.Text = timeYear.ToString
                    Exit For
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' While the import runs, this only requests cancellation and leaves the form open; the worker
    ''' notices the request, rolls back, and the completion handler closes the form.
    ''' </summary>
    Private Sub btnConcel_Click(sender As Object, e As EventArgs) Handles btnConcel.Click
        If bwCreatedTable.IsBusy Then
            bwCreatedTable.CancelAsync()
            Return
        End If
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub btnInput_Click(sender As Object, e As EventArgs) Handles btnInput.Click
        If bwCreatedTable.IsBusy Then
            Return
        End If
        If String.IsNullOrEmpty(beOpenFile.Text) Then
            MessageBox.Show(owner:=Me, text:="文件路径不可为空!", caption:="导入失败", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Exclamation)
            Return
        End If

        If Not File.Exists(beOpenFile.Text) Then
            MessageBox.Show(owner:=Me, text:="文件路径不存在!", caption:="提示", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Exclamation)
            Return
        End If

        If String.IsNullOrEmpty(cboProvince.Text) OrElse String.IsNullOrEmpty(cboYear.Text) Then
            MessageBox.Show(owner:=Me, text:="新建表属性未选择，新建失败!", caption:="建表失败", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Exclamation)
            Return
        End If

        ' The table suffix is the province abbreviation followed by the year; Rows(0) requires a
        ' Province_List row whose Name matches the selected province.
        Dim provinceName As String = sysDB.ExecuteQuerySQL($"SELECT Abbreviation from Province_List where Name = '{cboProvince.Text.Replace("'", "''")}'").Rows(0).ItemArray(0).ToString + cboYear.Text
        Dim resTable As DataTable = sysDB.ExecuteQuerySQL($"SELECT COUNT(*) FROM sqlite_master Where Name='DE_{provinceName}_ML'; ")
        ' The transaction starts here so the DROP statements below are undone if the user declines
        ' or the import later fails or is cancelled.
        sysDB.BeginTransaction()
        If CInt(resTable.Rows(0).ItemArray(0)) <> 0 Then
            If MessageBox.Show(owner:=Me, text:="数据库已存在相同表名，是否覆盖?", caption:="命名冲突", buttons:=MessageBoxButtons.YesNo, icon:=MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                sysDB.ExecuteNonQuerySQL($"DROP table DE_{provinceName}_ML ", False)
                sysDB.ExecuteNonQuerySQL($"DROP table DE_{provinceName}_XM ", False)
            Else
                sysDB.RollbackTransaction()
                Return
            End If
        End If
        ' The path, province and year are passed as a string array, so the worker reads these
        ' values from the array and not from the controls.
        bwCreatedTable.RunWorkerAsync(New String() {beOpenFile.Text, cboProvince.Text, cboYear.Text})
    End Sub

    Private Sub bwCreatedTable_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwCreatedTable.DoWork

        Dim args As String() = CType(e.Argument, String())
        ' The same abbreviation lookup as in the click handler, rebuilt from the argument array.
        Dim newDB As ISqlDB = funcCreateDB.Invoke(args(0))
        Dim provinceName As String = sysDB.ExecuteQuerySQL($"SELECT Abbreviation from Province_List where Name = '{args(1).Replace("'", "''")}'").Rows(0).ItemArray(0).ToString + args(2)
        bwCreatedTable.ReportProgress(0, WorkProgress.ProgressShow)
        ' The catalog map must be complete before either table is written, because both writers
        ' look up LevelID paths in it.
        Dim dicLevelID As Dictionary(Of Integer, Tuple(Of String, Integer, Integer)) = ReadCatalog(newDB)
        bwCreatedTable.ReportProgress(0, WorkProgress.ProgressTipTextChanged1)
        WritedCatalogTable(provinceName, newDB, dicLevelID)
        bwCreatedTable.ReportProgress(0, WorkProgress.ProgressTipTextChanged2)
        bwCreatedTable.ReportProgress(0, WorkProgress.ProgressInit)
        WritedProjectTable(provinceName, newDB, dicLevelID)
        ' Quota_Year stores each province's years as one comma-separated string, and Rows(0)
        ' requires a row for the province. A new year is appended after a comma; for example, a
        ' stored "A,B" with new year C becomes "A,B,C". A year already in the list is left alone.
        Dim resOldYear As String = sysDB.ExecuteQuerySQL($"select Year from Quota_Year where ProvinceName = '{args(1).Replace("'", "''")}'").Rows(0).ItemArray(0).ToString
        If Not resOldYear.Split(","c).Contains(args(2)) Then
            sysDB.ExecuteNonQuerySQL($"update Quota_Year set Year = '{resOldYear.Replace("'", "''")},{args(2).Replace("'", "''")}' WHERE ProvinceName = '{args(1).Replace("'", "''")}'", False)
        End If

        ' Cancellation is checked only here, after both loops have exited early, so a cancelled
        ' run rolls back every table and year change made in the transaction.
        If bwCreatedTable.CancellationPending Then
            e.Cancel = True
            sysDB.RollbackTransaction()
        Else
            sysDB.CommitTransaction()
            bwCreatedTable.ReportProgress(0, WorkProgress.Successful)
        End If

    End Sub

    ''' <summary>
    ''' Runs on the UI thread, so this is where the worker's stage markers reach the progress bar
    ''' and label; Successful also closes the form.
    ''' </summary>
    Private Sub bwCreatedTable_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bwCreatedTable.ProgressChanged
        Select Case CType(e.UserState, WorkProgress)
            Case WorkProgress.ProgressShow
                prgCreatedTable.Show()
            Case WorkProgress.ProgressTipTextChanged1
                lblTips.Text = "正在加载定额目录表..."
            Case WorkProgress.ProgressTipTextChanged2
                lblTips.Text = "正在加载定额项目表..."
            Case WorkProgress.ProgressInit
                prgCreatedTable.Position = 0
            Case WorkProgress.ProgressMove
                prgCreatedTable.Position = e.ProgressPercentage
            Case WorkProgress.Successful
                prgCreatedTable.Hide()
                lblTips.Text = ""
                MessageBox.Show(owner:=Me, text:="新建数据表成功,请根据相应路径查看!", caption:="新建成功", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
                Close()
        End Select
    End Sub

    ''' <summary>
    ''' An exception in DoWork skips its commit and rollback, so the transaction is rolled back here
    ''' before the error is shown.
    ''' </summary>
    Private Sub bwCreatedTable_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwCreatedTable.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            sysDB.RollbackTransaction()
            MessageBox.Show(e.Error.ToString)
            Return
        End If

        If e.Cancelled Then
            MessageBox.Show(owner:=Me, text:="已取消导入", caption:="导入失败", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Exclamation)
            Close()
        End If

    End Sub
    Private Sub QuotaImportForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The year list holds the current year and the 30 before it, 31 entries in descending
        ' order.
        Dim nowYear As Integer = Convert.ToInt32(Now.Year.ToString())
        For i As Integer = 0 To 30
            cboYear.Properties.Items.Add(nowYear - i)
        Next
        For Each provinceName As Province In EnumExtension.GetEnums(Of Province)()
            cboProvince.Properties.Items.Add(provinceName)
        Next
        cboProvince.Text = Province.全国.ToString
        cboYear.Text = Now.Year.ToString
        lblTips.Text = ""
        prgCreatedTable.Hide()
        prgCreatedTable.Position = 0
        prgCreatedTable.Properties.Maximum = 100

        For Each nameSorType As SortDB In EnumExtension.GetEnums(Of SortDB)()
            cboSort.Properties.Items.Add(nameSorType)
        Next
        cboSort.Text = SortDB.晨曦计价定额库.ToString


    End Sub
    ''' <summary>
    ''' 读取目录表
    ''' </summary>
    ''' <param name="otherDB">定额数据库</param>
    ''' <returns>返回字典</returns>
    Private Function ReadCatalog(ByVal otherDB As ISqlDB) As Dictionary(Of Integer, Tuple(Of String, Integer, Integer))
        ' Maps each catalog ID to its LevelID path, a comma-wrapped chain of ancestor IDs, along
        ' with the start and end codes of its Condition range. A parent must already be in the map
        ' when its child is read. The query orders rows by ID, so a parent with a larger ID than
        ' its child raises KeyNotFoundException, and a duplicate ID raises ArgumentException from
        ' Add.
        Dim dicLevelID As New Dictionary(Of Integer, Tuple(Of String, Integer, Integer))
        Dim resCatalog As DataTable = otherDB.ExecuteQuerySQL("SELECT * FROM RationCatalog order by ID")
        For Each drCatalog As DataRow In resCatalog.Rows
            Dim levelID As Integer = CType(drCatalog("ID"), Integer)
            Dim parentID As Integer = CType(drCatalog("ParentID"), Integer)
            ' Condition is expected as "start~end"; for example, "100~199" gives 100 and 199. A
            ' value without "~" fails on rangeID(1).
            Dim rangeID As String() = drCatalog("Condition").ToString.Split("~"c)
            Dim rangeStartID As Integer = CType(rangeID(0), Integer)
            Dim rangeEndID As Integer = CType(rangeID(1), Integer)
            ' Trace: ID 1 with parent 0 gives ",1,"; ID 5 with parent 1 gives ",1,5,"; ID 9 with
            ' parent 5 gives ",1,5,9,". A row whose ID equals its ParentID gets ",ID," and starts
            ' a new root.
            If Not levelID.Equals(parentID) Then
                If levelID.Equals(1) Then
                    dicLevelID.Add(levelID, New Tuple(Of String, Integer, Integer)($",{levelID},", rangeStartID, rangeEndID))
                Else
                    dicLevelID.Add(levelID, New Tuple(Of String, Integer, Integer)(dicLevelID(parentID).Item1.ToString() + drCatalog("ID").ToString() + ",", rangeStartID, rangeEndID))
                End If
            Else
                dicLevelID.Add(levelID, New Tuple(Of String, Integer, Integer)($",{parentID},", rangeStartID, rangeEndID))
            End If
        Next
        Return dicLevelID

    End Function
    ''' <summary>
    ''' 写入目录数据表
    ''' </summary>
    ''' <param name="provinceName">指定省名+年份</param>
    ''' <param name="otherDB">选定数据库</param>
    ''' <param name="dicLevelID">层序字典，键值为ID，值为层序ID,信息段起始码，信息段终止码</param>
    Private Sub WritedCatalogTable(ByVal provinceName As String, otherDB As ISqlDB, dicLevelID As Dictionary(Of Integer, Tuple(Of String, Integer, Integer)))
        ' Reads the same RationCatalog rows again and copies ID, ParentID and name, adding the
        ' LevelID path built by ReadCatalog.
        Dim resCatalog As DataTable = otherDB.ExecuteQuerySQL("SELECT * FROM RationCatalog order by ID")
        Dim tableName As String = $"DE_{provinceName}_ML"
        sysDB.ExecuteNonQuerySQL($"create table {tableName}( ID   INT, PID   INT, MC      VARCHAR (200), LevelID VARCHAR (40) );", False)

        For Each drType As DataRow In resCatalog.Rows
            If bwCreatedTable.CancellationPending Then
                Exit For
            End If
            ' Text values have single quotes doubled before they are placed in the SQL literal;
            ' numeric values go in through CInt.
            sysDB.ExecuteNonQuerySQL($"INSERT INTO {tableName} VALUES({CInt(drType("ID"))},{CInt(drType("ParentID"))},'{drType("name").ToString.Replace("'", "''")}','{dicLevelID(CInt(drType("ID"))).Item1}');", False)
            WritedTableProgress(CType(drType("id"), Integer), resCatalog.Rows.Count)

        Next
    End Sub
    ''' <summary>
    ''' Copies Ration rows into the item table. Each row is tied to a catalog path by checking which
    ''' catalog ranges contain its integer BhBm code. ReplaceFormat and RgxID are created but not
    ''' filled by the insert.
    ''' </summary>
    Private Sub WritedProjectTable(ByVal provinceName As String, otherDB As ISqlDB, dicLevelID As Dictionary(Of Integer, Tuple(Of String, Integer, Integer)))
        Dim resProject As DataTable = otherDB.ExecuteQuerySQL("Select * FROM Ration order by ID")
        Dim tableName As String = $"DE_{provinceName}_XM"
        sysDB.ExecuteNonQuerySQL($"create table {tableName}( ID   INT,BH   VARCHAR (20), MC  VARCHAR (200),DW  VARCHAR (10),LevelID    VARCHAR (40),ReplaceFormat VARCHAR (40),RgxID  INT (2) );", False)
        For Each drProject As DataRow In resProject.Rows
            Dim localBhBm As Integer
            If bwCreatedTable.CancellationPending Then
                Exit For
            End If
            Dim tryBhBm As Integer = 0
            ' Rows whose BhBm does not parse as an integer are skipped with no insert and no
            ' progress report.
            If Not Integer.TryParse(drProject("BhBm").ToString, tryBhBm) Then
                Continue For
            End If
            localBhBm = CType(drProject("BhBm"), Integer)
            ' Every catalog entry whose inclusive range contains the code matches. With entry 1
            ' (100~999) followed by entry 5 (100~199), code 150 matches both and gets ",1,5,".
            Dim resKeyLevel = From keyLevel As KeyValuePair(Of Integer, Tuple(Of String, Integer, Integer)) In dicLevelID
                              Where keyLevel.Value.Item2 <= localBhBm AndAlso keyLevel.Value.Item3 >= localBhBm

            ' LastOrDefault takes the last match in the dictionary's enumeration order. With no
            ' match, the default pair's Value is Nothing, so ?. yields Nothing and the LevelID
            ' literal is written as ''.
            sysDB.ExecuteNonQuerySQL($"INSERT INTO {tableName}(ID,BH,MC,DW,LevelID) VALUES({CInt(drProject("ID"))},'{drProject("BH").ToString.Replace("'", "''")}','{drProject("MC").ToString.Replace("'", "''")}','{drProject("DW").ToString.Replace("'", "''")}','{resKeyLevel.LastOrDefault.Value?.Item1}');", False)
            WritedTableProgress(CType(drProject("id"), Integer), resProject.Rows.Count)
        Next
    End Sub
    ''' <summary>
    ''' The percentage comes from the row's ID divided by the total row count, not from the loop
    ''' position. For example, ID 50 out of 200 rows gives 25. The value is reported as
    ''' ProgressMove, which sets the bar position.
    ''' </summary>
    Private Sub WritedTableProgress(ByVal localId As Integer, totalId As Integer)

        Dim progress As Double = (localId / totalId) * 100
        bwCreatedTable.ReportProgress(CInt(progress), WorkProgress.ProgressMove)
    End Sub

End Class
