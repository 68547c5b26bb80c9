' Reads and writes project database tables through the shared mDb object: calculation results
' split between a bill table and a quota table, stored files kept as byte arrays keyed by file
' name, custom report characteristic and count-item rows in ins_ and sys_ tables, bill unit
' prices, and calculation rule templates. Single-row methods bind values to ? placeholders through
' mDb.SQLParameters, which every such method clears first because the list is shared by the whole
' class. Batch methods instead build literal SQL strings, escape text with EscapeSqlText, and pass
' the whole list to SqlCEClass.TransactionSql in one call. Several delete and query methods accept
' a where fragment that is appended after a fixed " where 1=1 And " prefix. The overloads of
' DeleteAllProj_AllCalc_Result each build such a fragment and end in the overload that picks the
' table.
Imports RaldaZa.Az3D.CommonInterface
Imports RaldaZa.Az3D.CommonInterface.DB
Imports RaldaZa.Az3D.CommonInterface.Interface

Partial Public Class ProjDBOperation

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a '...' SQL literal built by
    ''' String.Format: "it's" becomes "it''s". Nothing passes through as Nothing, and String.Format
    ''' renders it as empty text, so a missing value is stored as '' rather than NULL. Only values
    ''' placed inside quotes need it; numbers are formatted straight in.
    ''' </summary>
    Private Shared Function EscapeSqlText(ByVal value As String) As String
        If value Is Nothing Then Return Nothing
        Return value.Replace("'", "''")
    End Function

#Region "项目施工设置信息计算结果信息"
    ''' <summary>
    ''' 添加计算结果
    ''' </summary>
    ''' <param name="isQd">True  清单      false定额</param>
    Public Function AddProj_AllCalc_Result(ByVal isQd As Boolean, m As Proj_AllCalc_Result) _
        As Boolean
        ' isQd picks the bill table (True) or the quota table (False). The same two-way choice is
        ' repeated in the id lookup, the batch insert and the delete below, so a change of table
        ' name must be made in all of them.
        Dim tableName = String.Empty
        If isQd Then
            tableName = "Proj_AllCalc_Bill_Result"
        Else
            tableName = "Proj_AllCalc_Quota_Result"
        End If


        ' Only the table name is formatted into the text; every column value is bound through the
        ' nineteen ? placeholders, so quotes in the values need no escaping here.
        Dim strSql As String =
                String.Format(
                    "insert into [{0}]([Id], [Floorfrom], [Floorto], [SpecialtyName], [CptClass], [Fid], [ProjectName], [CalcuItem], [CptName], [Position], [Formula], [Result], [PropertyHashId], [OrderId], [IsHandAdd], [Remark],[UniqueId],[RevitDocName],[IsRevitLineDoc])values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)",
                    tableName)

        ' mDb's parameter list is shared by every method in the class, so it is emptied first;
        ' values left over from an earlier call would otherwise shift the bindings.
        mDb.SQLParameters.Clear()
        ' An Id of 0 means not yet assigned: the next id for the chosen table is fetched and
        ' written back into m, so the caller can read the stored id after the call. A non-zero Id
        ' is inserted as given.
        If m.Id = 0 Then
            Dim id As Integer = GetTableNextID(tableName)
            m.Id = id
        End If
        ' The placeholders carry no names, so the Add calls must follow the column list exactly,
        ' Id first and IsRevitLineDoc last.
        mDb.SQLParameters.Add(m.Id)
        mDb.SQLParameters.Add(m.FloorFrom)
        mDb.SQLParameters.Add(m.FloorTo)
        mDb.SQLParameters.Add(m.SpecialtyName)
        mDb.SQLParameters.Add(m.CptClass)
        mDb.SQLParameters.Add(m.Fid)
        mDb.SQLParameters.Add(m.ProjectName)
        mDb.SQLParameters.Add(m.CalcuItem)
        mDb.SQLParameters.Add(m.CptName)
        mDb.SQLParameters.Add(m.Position)
        mDb.SQLParameters.Add(m.Formula)
        mDb.SQLParameters.Add(m.Result)
        mDb.SQLParameters.Add(m.PropertyHashId)
        mDb.SQLParameters.Add(m.OrderId)
        mDb.SQLParameters.Add(m.IsHandAdd)
        mDb.SQLParameters.Add(m.Remark)
        mDb.SQLParameters.Add(m.UniqueId)
        mDb.SQLParameters.Add(m.RevitDocName)
        mDb.SQLParameters.Add(m.IsRevitLineDoc)
        Return mDb.ExecuteSQLCommand(strSql, True, "添加计算结果失败")
    End Function

    ''' <summary>
    ''' 清单计算结果
    ''' </summary>
    Public Function AddProj_AllCalc_Result_Qd(m As Proj_AllCalc_Result) As Boolean
        ' Unlike AddProj_AllCalc_Result, this always targets the bill table and inserts m.Id as it
        ' stands, with no lookup when it is 0. Id, floors, Fid, PropertyHashId and OrderId are
        ' written unquoted as numbers, while Result and the two Boolean fields are quoted, so
        ' IsHandAdd is stored as the text True or False.
        Dim strSql As String =
                String.Format(
                    "insert into [Proj_AllCalc_Bill_Result]([Id], [Floorfrom], [Floorto], [SpecialtyName], [CptClass], [Fid], [ProjectName], [CalcuItem], [CptName], [Position], [Formula], [Result], [PropertyHashId], [OrderId], [IsHandAdd], [Remark],[UniqueId],[RevitDocName],[IsRevitLineDoc])
                                        values({0},{1},{2},'{3}','{4}',{5},'{6}','{7}','{8}','{9}','{10}','{11}',{12},{13},'{14}','{15}','{16}','{17}','{18}')",
                    m.Id, m.FloorFrom, m.FloorTo, EscapeSqlText(m.SpecialtyName), EscapeSqlText(m.CptClass), m.Fid, EscapeSqlText(m.ProjectName), EscapeSqlText(m.CalcuItem), EscapeSqlText(m.CptName),
                    EscapeSqlText(m.Position), EscapeSqlText(m.Formula), m.Result, m.PropertyHashId, m.OrderId, m.IsHandAdd, EscapeSqlText(m.Remark), EscapeSqlText(m.UniqueId), EscapeSqlText(m.RevitDocName), m.IsRevitLineDoc)
        Return mDb.ExecuteSQLCommand(strSql, True, "添加计算结果失败")
    End Function

    ''' <summary>
    ''' Uses the same table choice as AddProj_AllCalc_Result so a caller can take ids itself before
    ''' calling the batch inserts below, which fetch none.
    ''' </summary>
    Public Function GetTableNextIDProj_AllCalc_Result(ByVal isQd As Boolean) As Integer
        Dim tableName = String.Empty
        If isQd Then
            tableName = "Proj_AllCalc_Bill_Result"
        Else
            tableName = "Proj_AllCalc_Quota_Result"
        End If
        Return GetTableNextID(tableName)
    End Function

    ''' <summary>
    ''' 添加清单计算结果
    ''' </summary>
    Public Function AddProj_AllCalc_ResultList_Qd(ByVal list As List(Of Proj_AllCalc_Result)) As Boolean
        ' Builds one insert statement per row and hands the whole set to SqlCEClass.TransactionSql
        ' in a single call; the returned Boolean covers the batch, not single rows.
        Dim sqlList = New List(Of String)
        For Each d In list
            ' These batch inserts also fill IndividualName, which the single-row inserts and
            ' AddProj_AllCalc_ResultList leave out. Each d.Id is used exactly as supplied.
            Dim strSql As String =
                    String.Format(
                        "insert into [Proj_AllCalc_Bill_Result]([Id], [Floorfrom], [Floorto], [SpecialtyName], [CptClass], [Fid], [ProjectName], [CalcuItem], [CptName], [Position], [Formula], [Result], [PropertyHashId], [OrderId], [IsHandAdd], [Remark],[UniqueId],[RevitDocName],[IsRevitLineDoc],IndividualName)
                                        values({0},{1},{2},'{3}','{4}',{5},'{6}','{7}','{8}','{9}','{10}','{11}',{12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                        d.Id, d.FloorFrom, d.FloorTo, EscapeSqlText(d.SpecialtyName), EscapeSqlText(d.CptClass), d.Fid, EscapeSqlText(d.ProjectName), EscapeSqlText(d.CalcuItem),
                        EscapeSqlText(d.CptName),
                        EscapeSqlText(d.Position), EscapeSqlText(d.Formula), d.Result, d.PropertyHashId, d.OrderId, d.IsHandAdd,
                        EscapeSqlText(d.Remark), EscapeSqlText(d.UniqueId), EscapeSqlText(d.RevitDocName), d.IsRevitLineDoc, EscapeSqlText(d.IndividualName))
            sqlList.Add(strSql)
        Next

        Return SqlCEClass.TransactionSql(mDb, sqlList)
    End Function

    ''' <summary>
    ''' 添加定额计算结果
    ''' </summary>
    Public Function AddProj_AllCalc_ResultList_De(ByVal list As List(Of Proj_AllCalc_Result)) As Boolean
        Dim sqlList = New List(Of String)
        For Each d In list
            ' Same statement as the bill batch above, aimed at the quota table; the two column
            ' lists must be kept in step when a column is added.
            Dim strSql As String =
                    String.Format(
                        "insert into [Proj_AllCalc_Quota_Result]([Id], [Floorfrom], [Floorto], [SpecialtyName], [CptClass], [Fid], [ProjectName], [CalcuItem], [CptName], [Position], [Formula], [Result], [PropertyHashId], [OrderId], [IsHandAdd], [Remark],[UniqueId],[RevitDocName],[IsRevitLineDoc],IndividualName)
                                        values({0},{1},{2},'{3}','{4}',{5},'{6}','{7}','{8}','{9}','{10}','{11}',{12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                        d.Id, d.FloorFrom, d.FloorTo, EscapeSqlText(d.SpecialtyName), EscapeSqlText(d.CptClass), d.Fid, EscapeSqlText(d.ProjectName), EscapeSqlText(d.CalcuItem),
                        EscapeSqlText(d.CptName),
                        EscapeSqlText(d.Position), EscapeSqlText(d.Formula), d.Result, d.PropertyHashId, d.OrderId, d.IsHandAdd,
                        EscapeSqlText(d.Remark), EscapeSqlText(d.UniqueId), EscapeSqlText(d.RevitDocName), d.IsRevitLineDoc, EscapeSqlText(d.IndividualName))
            sqlList.Add(strSql)
        Next

        Return SqlCEClass.TransactionSql(mDb, sqlList)
    End Function


    ''' <summary>
    ''' 添加计算结果
    ''' </summary>
    Public Function AddProj_AllCalc_ResultList(ByVal list As List(Of Proj_AllCalc_Result)) As Boolean
        Dim tableName = String.Empty
        Dim sqlList = New List(Of String)
        ' nextIds holds, per table, the next id to hand out within this call. Example: rows bill,
        ' quota, bill all with Id 0, and the lookups return 40 for bill and 7 for quota; the rows
        ' get 40, 7 and 41, leaving nextIds at bill 42 and quota 8.
        Dim nextIds = New Dictionary(Of String, Integer)
        For Each d In list
            ' Each row chooses its own table through d.IsQd, so one list may mix bill and quota
            ' results in a single batch.
            If d.IsQd Then
                tableName = "Proj_AllCalc_Bill_Result"
            Else
                tableName = "Proj_AllCalc_Quota_Result"
            End If
            ' The id is fetched here, but the batch's inserts all run together only at the end. A
            ' row added earlier in this same list is therefore not yet in the table, so later rows
            ' continue counting from the first id taken for their table.
            If d.Id = 0 Then
                Dim id As Integer
                ' GetTableNextID is called at most once per table per call; after that the value
                ' kept in the dictionary is used.
                If Not nextIds.TryGetValue(tableName, id) Then
                    id = GetTableNextID(tableName)
                End If
                ' Rows that already carry a non-zero Id keep it and leave the counter untouched.
                ' The assigned id is written back into the row object, which the caller still
                ' holds.
                d.Id = id
                nextIds(tableName) = id + 1
            End If
            Dim strSql As String =
                    String.Format(
                        "insert into [{0}]([Id], [Floorfrom], [Floorto], [SpecialtyName], [CptClass], [Fid], [ProjectName], [CalcuItem], [CptName], [Position], [Formula], [Result], [PropertyHashId], [OrderId], [IsHandAdd], [Remark],[UniqueId],[RevitDocName],[IsRevitLineDoc])
                                        values({1},{2},{3},'{4}','{5}',{6},'{7}','{8}','{9}','{10}','{11}','{12}',{13},{14},'{15}','{16}','{17}','{18}','{19}')",
                        tableName, d.Id, d.FloorFrom, d.FloorTo, EscapeSqlText(d.SpecialtyName), EscapeSqlText(d.CptClass), d.Fid, EscapeSqlText(d.ProjectName),
                        EscapeSqlText(d.CalcuItem), EscapeSqlText(d.CptName),
                        EscapeSqlText(d.Position), EscapeSqlText(d.Formula), d.Result, d.PropertyHashId, d.OrderId, d.IsHandAdd,
                        EscapeSqlText(d.Remark), EscapeSqlText(d.UniqueId), EscapeSqlText(d.RevitDocName), d.IsRevitLineDoc)
            sqlList.Add(strSql)
        Next

        Return SqlCEClass.TransactionSql(mDb, sqlList)
    End Function

    ''' <summary>
    ''' IsHandAdd is compared as text: a Boolean formatted into the string becomes True or False,
    ''' the same form the inserts store.
    ''' </summary>
    Public Function DeleteAllProj_AllCalc_Result(ByVal isQd As Boolean, ByVal specName As String, ByVal cptClass As String,
                                                 ByVal floorfrom As Integer, ByVal isHand As Boolean) As Boolean
        ' Example: floorfrom 3 and isHand False give a fragment ending in Floorfrom=3 and
        ' IsHandAdd='False', which the last overload prefixes with " where 1=1 And ".
        Dim where As String =
                String.Format("SpecialtyName='{0}' and CptClass='{1}' and Floorfrom={2} and IsHandAdd='{3}'", EscapeSqlText(specName),
                              EscapeSqlText(cptClass), floorfrom, isHand)
        Return DeleteAllProj_AllCalc_Result(isQd, where)
    End Function

    Public Function DeleteAllProj_AllCalc_Result(ByVal isQd As Boolean, ByVal specName As String, ByVal cptClass As String,
                                                 ByVal floorfromList As List(Of Integer), ByVal isHand As Boolean, ByVal docName As String, ByVal isRevitLineType As Boolean) _
        As Boolean
        ' A null or empty floor list returns False straight away, so nothing is deleted rather
        ' than the rows of every floor.
        Dim floorfromStr = String.Empty
        If floorfromList Is Nothing OrElse floorfromList.Count = 0 Then
            Return False
        Else

            ' The floor numbers are joined with a trailing comma that is then cut off: 3, 5, 7
            ' becomes "3,5,7," and then "3,5,7", used as Floorfrom in (3,5,7).
            For Each floorfrom As Integer In floorfromList
                floorfromStr = String.Format("{0}{1},", floorfromStr, floorfrom
                                             )
            Next
        End If

        If Not String.IsNullOrEmpty(floorfromStr) Then
            floorfromStr = floorfromStr.Substring(0, floorfromStr.Length - 1)
        End If

        Dim where As String = String.Empty
        ' When isRevitLineType is True the RevitDocName test is dropped, so matching rows of every
        ' document with IsRevitLineDoc='True' are removed and docName plays no part; otherwise
        ' only rows of docName with IsRevitLineDoc='False' are deleted.
        If isRevitLineType Then
            where =
                    String.Format(
                        "SpecialtyName='{0}' and CptClass='{1}' and Floorfrom in ({2}) and IsHandAdd='{3}'  and IsRevitLineDoc='{4}'",
                        EscapeSqlText(specName),
                        EscapeSqlText(cptClass), floorfromStr, isHand, isRevitLineType)
        Else
            where =
                    String.Format(
                        "SpecialtyName='{0}' and CptClass='{1}' and Floorfrom in ({2}) and IsHandAdd='{3}' and RevitDocName='{4}' and IsRevitLineDoc='{5}' ",
                        EscapeSqlText(specName),
                        EscapeSqlText(cptClass), floorfromStr, isHand, EscapeSqlText(docName), isRevitLineType)
        End If

        Return DeleteAllProj_AllCalc_Result(isQd, where)
    End Function

    Public Function DeleteAllProj_AllCalc_Result(ByVal isQd As Boolean, ByVal specName As String, ByVal cptClass As String,
                                                 ByVal floorfromList As List(Of Integer), ByVal isHand As Boolean) _
        As Boolean
        ' Same floor list handling as the overload above, but without the document filters, so
        ' rows of any RevitDocName and IsRevitLineDoc value match.
        Dim floorfromStr = String.Empty
        If floorfromList Is Nothing OrElse floorfromList.Count = 0 Then
            Return False
        Else

            For Each floorfrom As Integer In floorfromList
                floorfromStr = String.Format("{0}{1},", floorfromStr, floorfrom
                                             )
            Next
        End If

        If Not String.IsNullOrEmpty(floorfromStr) Then
            floorfromStr = floorfromStr.Substring(0, floorfromStr.Length - 1)
        End If

        Dim where As String = String.Empty
        where =
            String.Format("SpecialtyName='{0}' and CptClass='{1}' and Floorfrom in ({2}) and IsHandAdd='{3}' ",
                          EscapeSqlText(specName),
                          EscapeSqlText(cptClass), floorfromStr, isHand)

        Return DeleteAllProj_AllCalc_Result(isQd, where)
    End Function

    ''' <summary>
    ''' The where text is inserted verbatim after " where 1=1 And ", so any values in it must
    ''' already be escaped by the caller; an empty where deletes every row of the chosen table.
    ''' </summary>
    Public Function DeleteAllProj_AllCalc_Result(ByVal isQd As Boolean, Optional ByVal where As String = "") _
        As Boolean
        Dim tableName = String.Empty
        If isQd Then
            tableName = "Proj_AllCalc_Bill_Result"
        Else
            tableName = "Proj_AllCalc_Quota_Result"
        End If
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 And  " & where
        End If
        ' The placeholders are swapped: {1} is the table name and {0} the optional where clause.
        Dim strSql As String = String.Format("delete from [{1}] {0}", where, tableName)
        mDb.SQLParameters.Clear()
        Return mDb.ExecuteSQLCommand(strSql, True, "删除规则清单计算规则描述失败")
    End Function

#End Region

#Region "工程文件存储"

    ''' <summary>
    ''' Returns the query's first table, or an empty DataTable when the query produced none; the
    ''' file name is bound as a parameter.
    ''' </summary>
    Public Function GetProj_FileStorage(ByVal fileName As String) As DataTable
        Dim strSql As String = "Select ID,FileName,FileByte,FileType,FileVersion from Proj_FileStorage where fileName=?"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(fileName)
        Dim ds As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(strSql, ds, "获取工程文件存储")
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Only the first matching row is mapped; further rows with the same name are ignored. Returns
    ''' Nothing when no row matches, so callers must test for it.
    ''' </summary>
    Public Function GetProj_FileStorageModel(ByVal fileName As String) As ProjFileStorage
        Dim strSql As String = "Select ID,FileName,FileByte,FileType,FileVersion from Proj_FileStorage where fileName=?"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(fileName)
        Dim ds As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(strSql, ds, "获取工程文件存储")
        Dim proj_FileStorage As ProjFileStorage = Nothing
        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            dt = ds.Tables(0)
            Dim r As DataRow
            r = dt.Rows(0)
            proj_FileStorage = New ProjFileStorage
            proj_FileStorage.Id = r("ID")
            proj_FileStorage.FileName = r("FileName")
            proj_FileStorage.FileType = r("FileType")
            proj_FileStorage.FileVersion = r("FileVersion")
            proj_FileStorage.FileByte = r("FileByte")
        End If

        Return proj_FileStorage
    End Function
    ''' <summary>
    ''' where is raw SQL text appended after " where 1=1 And "; an empty string returns every stored
    ''' file. Each row becomes one ProjFileStorage that includes the full FileByte contents.
    ''' </summary>
    Public Function GetAllProj_FileStorage(ByVal where As String) As List(Of ProjFileStorage)
        Dim list As New List(Of ProjFileStorage)
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 And  " & where
        End If
        Dim strSql As String = String.Format("Select ID,FileName,FileByte,FileType,FileVersion from Proj_FileStorage {0}", where)

        mDb.SQLParameters.Clear()
        Dim ds As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(strSql, ds, "获取所有工程文件存储")
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            Dim r As DataRow
            Dim proj_FileStorage As ProjFileStorage
            For Each r In dt.Rows
                proj_FileStorage = New ProjFileStorage
                proj_FileStorage.Id = r("ID")
                proj_FileStorage.FileName = r("FileName")
                proj_FileStorage.FileType = r("FileType")
                proj_FileStorage.FileVersion = r("FileVersion")
                proj_FileStorage.FileByte = r("FileByte")
                list.Add(proj_FileStorage)
            Next
        End If

        Return list
    End Function

    ''' <summary>
    ''' Chooses between insert and update by looking the name up first. The update matches on
    ''' FileName, not Id, so m.Id plays no part and every row with that name is overwritten.
    ''' </summary>
    Public Function AddOrEditProj_FileStorage(ByVal m As ProjFileStorage) As Boolean
        Dim list = GetAllProj_FileStorage(String.Format("FileName='{0}'", EscapeSqlText(m.FileName)))
        If list.Count = 0 Then
            Return AddProj_FileStorage(m)
        Else
            Return EditProj_FileStorage(m)
        End If
    End Function

    Public Function EditProj_FileStorage(ByVal m As ProjFileStorage) As Boolean
        ' Id and FileName are left unchanged; FileName serves only as the key.
        Dim strSql As String = "update Proj_FileStorage Set FileByte=?,FileType=?,FileVersion=? where FileName=?"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(m.FileByte)
        mDb.SQLParameters.Add(m.FileType)
        mDb.SQLParameters.Add(m.FileVersion)
        mDb.SQLParameters.Add(m.FileName)
        Return mDb.ExecuteSQLCommand(strSql, True, "修改工程文件存储失败")
    End Function

    Public Function AddProj_FileStorage(ByVal m As ProjFileStorage) As Boolean
        ' ID is not in the column list, so the table supplies it and m.Id is ignored.
        Dim strSql As String = "insert into Proj_FileStorage(FileName,FileByte,FileType,FileVersion)values(?,?,?,?)"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(m.FileName)
        mDb.SQLParameters.Add(m.FileByte)
        mDb.SQLParameters.Add(m.FileType)
        mDb.SQLParameters.Add(m.FileVersion)
        Return mDb.ExecuteSQLCommand(strSql, True, "添加工程文件存储失败")
    End Function

    Public Function AddProj_FileStorage(ByVal fileName As String, ByVal fileByte As Byte(), ByVal fileType As String, ByVal FileVersion As String) As Boolean
        Dim strSql As String = "insert into Proj_FileStorage(FileName,FileByte,FileType,FileVersion)values(?,?,?,?)"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(fileName)
        mDb.SQLParameters.Add(fileByte)
        mDb.SQLParameters.Add(fileType)
        mDb.SQLParameters.Add(FileVersion)
        Return mDb.ExecuteSQLCommand(strSql, True, "添加工程文件存储失败")
    End Function

    Public Function EditProj_FileStorage(ByVal wherefileName As String, ByVal fileByte As Byte(), ByVal fileType As String, ByVal FileVersion As String) As Boolean
        Dim strSql As String = "update Proj_FileStorage Set FileByte=?,FileType=?,FileVersion=? where FileName=?"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(fileByte)
        mDb.SQLParameters.Add(fileType)
        mDb.SQLParameters.Add(FileVersion)
        mDb.SQLParameters.Add(wherefileName)
        Return mDb.ExecuteSQLCommand(strSql, True, "修改工程文件存储失败")
    End Function

    ''' <summary>
    ''' Deletes by numeric id formatted straight into the statement; the outcome of
    ''' ExecuteSQLCommand is not passed back to the caller.
    ''' </summary>
    Public Sub DeleteProj_FileStorage(ByVal fileId As Integer)
        Dim strSql As String = String.Format("delete from Proj_FileStorage where id={0}", fileId)
        mDb.SQLParameters.Clear()
        If Not mDb.ExecuteSQLCommand(strSql, True, "删除工程文件存储失败") Then
        End If
    End Sub

    ''' <summary>
    ''' Removes every row whose FileName matches, with the name escaped for its quoted literal.
    ''' </summary>
    Public Sub DeleteProj_FileStorage(ByVal fileName As String)
        Dim strSql As String = String.Format("delete from Proj_FileStorage where FileName='{0}'", EscapeSqlText(fileName))
        mDb.SQLParameters.Clear()
        If Not mDb.ExecuteSQLCommand(strSql, True, "删除工程文件存储失败") Then
        End If
    End Sub
#End Region

#Region "自定义报表"

    ''' <summary>
    ''' Every statement of the list goes to SqlCEClass.TransactionSql together, and each row keeps
    ''' its own d.id. IsRevit is written as quoted text, which Deleteins_userdefine_report_character
    ''' compares against isRevit.ToString.
    ''' </summary>
    Public Function Addins_userdefine_report_character(ByVal list As List(Of userdefine_report_character)) As Boolean
        Dim sqlList = New List(Of String)
        Dim id As Integer = GetTableNextID("ins_userdefine_report_character")
        For Each d In list
            Dim strSql As String =
                    String.Format(
                        "insert into ins_userdefine_report_character([id],[specName] ,[typename],[characterName],[orderIndex],[state],[isTotal],[totalIndex],[ascending]
,[isFilter],[filterSymbol],[filterValue],[isParameter],[parameterValue],[parameterUnit],[isUnion],[totalMode],[IsRevit])values
({0},'{1}','{2}','{3}',{4},{5},{6},{7},{8},{9},'{10}','{11}',{12},'{13}','{14}',{15},{16},'{17}')",
                        d.id, EscapeSqlText(d.specName), EscapeSqlText(d.typename), EscapeSqlText(d.characterName), d.orderIndex, d.state, d.isTotal, d.totalIndex,
                        d.ascending, d.isFilter, EscapeSqlText(d.filterSymbol), EscapeSqlText(d.filterValue), d.isParameter, EscapeSqlText(d.parameterValue),
                        EscapeSqlText(d.parameterUnit), d.isUnion, d.totalMode, d.IsRevit)
            sqlList.Add(strSql)
        Next

        Return SqlCEClass.TransactionSql(mDb, sqlList)
    End Function
    Public Function GetTableNextID_ins_userdefine_report_character() As Integer
        Return GetTableNextID("ins_userdefine_report_character")
    End Function
    ''' <summary>
    ''' Asks GetTableFieldNextID for the next orderIndex, limited to rows with this specName and
    ''' typename, so numbering is kept per specialty and type pair.
    ''' </summary>
    Public Function Getins_userdefine_report_character_orderIndex(specName As String, typeName As String) As Integer
        Return GetTableFieldNextID("ins_userdefine_report_character", "orderIndex", String.Format(" specName='{0}' and  typename='{1}' ", EscapeSqlText(specName), EscapeSqlText(typeName)))
    End Function
    ''' <summary>
    ''' Parameterised single-row counterpart of the list insert: eighteen placeholders, added in
    ''' column order and ending with IsRevit.
    ''' </summary>
    Public Function Addins_userdefine_report_character(ByVal m As userdefine_report_character) As Boolean
        Dim strSql As String =
            "insert into ins_userdefine_report_character([id],[specName] ,[typename],[characterName],[orderIndex],[state],[isTotal],[totalIndex],[ascending]
,[isFilter],[filterSymbol],[filterValue],[isParameter],[parameterValue],[parameterUnit],[isUnion],[totalMode],[IsRevit])values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(m.id)
        mDb.SQLParameters.Add(m.specName)
        mDb.SQLParameters.Add(m.typename)
        mDb.SQLParameters.Add(m.characterName)
        mDb.SQLParameters.Add(m.orderIndex)
        mDb.SQLParameters.Add(m.state)
        mDb.SQLParameters.Add(m.isTotal)
        mDb.SQLParameters.Add(m.totalIndex)
        mDb.SQLParameters.Add(m.ascending)
        mDb.SQLParameters.Add(m.isFilter)
        mDb.SQLParameters.Add(m.filterSymbol)
        mDb.SQLParameters.Add(m.filterValue)
        mDb.SQLParameters.Add(m.isParameter)
        mDb.SQLParameters.Add(m.parameterValue)
        mDb.SQLParameters.Add(m.parameterUnit)
        mDb.SQLParameters.Add(m.isUnion)
        mDb.SQLParameters.Add(m.totalMode)
        mDb.SQLParameters.Add(m.IsRevit)
        Return mDb.ExecuteSQLCommand(strSql, True, "添加 自定义报表特征 失败")
    End Function
    ''' <summary>
    ''' IsRevit is compared as the text True or False, the form in which the list insert writes it.
    ''' </summary>
    Public Sub Deleteins_userdefine_report_character(ByVal specName As String, ByVal typeName As String, ByVal isRevit As Boolean)
        Dim strSql As String = String.Format("delete from ins_userdefine_report_character where specName='{0}' and  typename='{1}' and IsRevit='{2}'", EscapeSqlText(specName), EscapeSqlText(typeName), isRevit.ToString)
        mDb.SQLParameters.Clear()
        If Not mDb.ExecuteSQLCommand(strSql, True, "删除自定义报表特征失败") Then
        End If
    End Sub

    ''' <summary>
    ''' Writes to the sys_ table, which has no IsRevit column, so only seventeen values are bound;
    ''' the order otherwise matches the ins_ insert.
    ''' </summary>
    Public Function Addsys_userdefine_report_character(ByVal m As userdefine_report_character) As Boolean
        Dim strSql As String =
            "insert into sys_userdefine_report_character([id],[specName] ,[typename],[characterName],[orderIndex],[state],[isTotal],[totalIndex],[ascending]
,[isFilter],[filterSymbol],[filterValue],[isParameter],[parameterValue],[parameterUnit],[isUnion],[totalMode])values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(m.id)
        mDb.SQLParameters.Add(m.specName)
        mDb.SQLParameters.Add(m.typename)
        mDb.SQLParameters.Add(m.characterName)
        mDb.SQLParameters.Add(m.orderIndex)
        mDb.SQLParameters.Add(m.state)
        mDb.SQLParameters.Add(m.isTotal)
        mDb.SQLParameters.Add(m.totalIndex)
        mDb.SQLParameters.Add(m.ascending)
        mDb.SQLParameters.Add(m.isFilter)
        mDb.SQLParameters.Add(m.filterSymbol)
        mDb.SQLParameters.Add(m.filterValue)
        mDb.SQLParameters.Add(m.isParameter)
        mDb.SQLParameters.Add(m.parameterValue)
        mDb.SQLParameters.Add(m.parameterUnit)
        mDb.SQLParameters.Add(m.isUnion)
        mDb.SQLParameters.Add(m.totalMode)
        Return mDb.ExecuteSQLCommand(strSql, True, "添加 自定义报表特征 系统默认 失败")
    End Function

    ''' <summary>
    ''' The signature lists state before orderId, but orderId is added first because the column list
    ''' puts orderIndex before state. Omitting orderId stores 1.
    ''' </summary>
    Public Function Addins_userdefine_report_countitem(id As Integer, ByVal specName As String, ByVal typename As String, ByVal countItem As String, ByVal state As Integer, Optional ByVal orderId As Integer = 1) As Boolean
        Dim strSql As String = "insert into ins_userdefine_report_countitem([id],[specName] ,[typename],[countItem],[orderIndex],[state])values(?,?,?,?,?,?)"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(id)
        mDb.SQLParameters.Add(specName)
        mDb.SQLParameters.Add(typename)
        mDb.SQLParameters.Add(countItem)
        mDb.SQLParameters.Add(orderId)
        mDb.SQLParameters.Add(state)
        Return mDb.ExecuteSQLCommand(strSql, True, "添加 自定义报表计算项目 失败")
    End Function
    '系统默认计算项目
    Public Function Addsys_userdefine_report_countitem(id As Integer, ByVal specName As String, ByVal typename As String, ByVal countItem As String, ByVal state As Integer, Optional ByVal orderId As Integer = 1) As Boolean
        Dim strSql As String = "insert into sys_userdefine_report_countitem([id],[specName] ,[typename],[countItem],[orderIndex],[state])values(?,?,?,?,?,?)"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(id)
        mDb.SQLParameters.Add(specName)
        mDb.SQLParameters.Add(typename)
        mDb.SQLParameters.Add(countItem)
        mDb.SQLParameters.Add(orderId)
        mDb.SQLParameters.Add(state)
        Return mDb.ExecuteSQLCommand(strSql, True, "添加 自定义报表计算项目_系统默认 失败")
    End Function
    ''' <summary>
    ''' Reads the table's next id instead of counting rows: a result above 1 is taken to mean rows
    ''' are already present.
    ''' </summary>
    Public Function IsData_sys_userdefine_report_countitem() As Boolean
        Return GetTableNextID("sys_userdefine_report_countitem") > 1
    End Function

#End Region

#Region "工程清单存储单价"
    ''' <summary>
    ''' No id column is inserted. On success the same object m is returned unchanged; on failure
    ''' Nothing, so callers test for Nothing rather than a Boolean.
    ''' </summary>
    Public Function AddProj_Calc_QD_UnitPrice(ByVal m As Proj_Calc_QD_UnitPrice) As Proj_Calc_QD_UnitPrice
        Dim sql As String = "insert into Proj_Calc_QD_UnitPrice(fx_No,unitPrice,excelName,orderId)values(?,?,?,?)"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(m.fx_No)
        mDb.SQLParameters.Add(m.unitPrice)
        mDb.SQLParameters.Add(m.excelName)
        mDb.SQLParameters.Add(m.orderId)

        If mDb.ExecuteSQLCommand(sql, True, "添加清单单价") Then
            Return m
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Removes all unit prices recorded under one excelName, escaped for its quoted literal.
    ''' </summary>
    Public Function DeleteAllProj_Calc_QD_UnitPriceByExcelName(excelName As String) As Boolean
        Return DeleteAllProj_Calc_QD_UnitPrice(String.Format("excelName='{0}'", EscapeSqlText(excelName)))
    End Function

    ''' <summary>
    ''' An empty where removes every unit price; otherwise where is appended as raw SQL after "
    ''' where 1=1 and ".
    ''' </summary>
    Public Function DeleteAllProj_Calc_QD_UnitPrice(Optional ByVal where As String = "") As Boolean
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " & where
        End If
        Dim strSql As String = String.Format("delete from Proj_Calc_QD_UnitPrice {0}", where)
        mDb.SQLParameters.Clear()
        Return mDb.ExecuteSQLCommand(strSql, True, "删除清单单价失败")
    End Function
#End Region

#Region "计算规则"
    ''' <summary>
    ''' 获取规则表
    ''' </summary>
    Public Function GetProj_Calc_Template(specialtyName As String, cptId As Integer) As DataTable
        ' PID is matched against cptId, and rows come back sorted by orderId, the value that
        ' EditProj_Calc_TemplateSort and EditProj_Calc_Template write.
        Dim strSql As String =
                "select ID ,PID ,SpecialtyName,Name,RuleValue,orderId from  Proj_Calc_Template where SpecialtyName=? and PID=?  order by orderId"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(specialtyName)
        mDb.SQLParameters.Add(cptId)
        Dim ds As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(strSql, ds, "获取规则表")
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
        End If
        Return dt
    End Function
    Public Function GetAllProj_Calc_Template() As DataTable
        ' Returns every rule, ordered by Id rather than by orderId.
        Dim strSql As String =
                "select ID ,PID ,SpecialtyName,Name,RuleValue,orderId from  Proj_Calc_Template  order by Id"
        mDb.SQLParameters.Clear()
        Dim ds As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(strSql, ds, "获取规则表")
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
        End If
        Return dt
    End Function
    Public Function GetAllProj_Calc_TemplateList() As List(Of Proj_Calc_Template)
        Dim list As New List(Of Proj_Calc_Template)

        Dim dt As DataTable = GetAllProj_Calc_Template()

        For Each dr As DataRow In dt.Rows
            list.Add(DataRowToProj_Calc_Template(dr))
        Next
        Return list
    End Function

    ''' <summary>
    ''' cptId is a Short here and widens to Integer when passed to GetProj_Calc_Template.
    ''' </summary>
    Public Function GetProj_Calc_TemplateList(specialtyName As String, cptId As Short) As List(Of Proj_Calc_Template)
        Dim list As New List(Of Proj_Calc_Template)

        Dim dt As DataTable = GetProj_Calc_Template(specialtyName, cptId)

        For Each dr As DataRow In dt.Rows
            list.Add(DataRowToProj_Calc_Template(dr))
        Next
        Return list
    End Function

    ''' <summary>
    ''' Maps one row's six columns into a new Proj_Calc_Template; the row must contain all six,
    ''' which both queries above select.
    ''' </summary>
    Public Function DataRowToProj_Calc_Template(dr As DataRow)
        Dim t As Proj_Calc_Template = New Proj_Calc_Template
        t.ID = dr("ID")
        t.PID = dr("PID")
        t.SpecialtyName = dr("SpecialtyName")
        t.Name = dr("Name")
        t.RuleValue = dr("RuleValue")
        t.orderId = dr("orderId")
        Return t
    End Function

    ''' <summary>
    ''' Keys are rule ids and values their new orderId: {12:1, 15:2} gives two update statements run
    ''' through one TransactionSql call. A null or empty dictionary returns False without touching
    ''' the database.
    ''' </summary>
    Public Function EditProj_Calc_TemplateSort(iddic As Dictionary(Of Integer, Integer)) As Boolean
        If iddic Is Nothing OrElse iddic.Count = 0 Then Return False
        Dim sqlList = New List(Of String)
        For Each iddicKey In iddic
            Dim strSql As String = String.Format("update Proj_Calc_Template set orderId={0} where id={1}",
                                                 iddicKey.Value,
                                                 iddicKey.Key)
            sqlList.Add(strSql)
        Next

        Return SqlCEClass.TransactionSql(mDb, sqlList)
    End Function

    ''' <summary>
    ''' orderId defaults to 1, so a call that omits it also resets the rule's position to 1.
    ''' </summary>
    Public Function EditProj_Calc_Template(ByVal id As Integer, ByVal name As String, ByVal RuleValue As String,
                                           Optional ByVal orderId As Integer = 1) _
        As Boolean
        Dim strSql As String = "update Proj_Calc_Template set name=?, RuleValue=? ,orderId=? where id=?"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(name)
        mDb.SQLParameters.Add(RuleValue)
        mDb.SQLParameters.Add(orderId)
        mDb.SQLParameters.Add(id)

        Return mDb.ExecuteSQLCommand(strSql, True, "编辑规则失败")
    End Function
#End Region

End Class
