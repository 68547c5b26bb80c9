' Reads and writes the node hand-computation tables for specialities, component properties and
' single computation units, and adds generic helpers that select a table, list its IDs, delete by
' a filter or turn its rows into INSERT statements. Single-row work goes through mDb: each method
' clears its shared positional parameter list, adds values in the order of the "?" marks, then
' runs the statement. That list is shared between calls, so every method clears it first even when
' it binds nothing. Batch writes instead build named-parameter SqlParamModel entries and pass them
' together to SqlCEClass.TransactionSql. Optional where texts are appended after " where 1=1 and
' ", so callers pass only the condition itself.
Imports NPOI.SS.Formula.Functions
Imports System.Data.Common

Partial Public Class ProjDBOperation


#Region "手算计算节点专业"


    ''' <summary>
    ''' 添加手算专业
    ''' </summary>
    Public Function AddCptNameAz_Node_HandComputation_Speciality(m As Model.HandComputation_Speciality) As Model.HandComputation_Speciality
        Dim dataInfo As New DataTable
        Dim ds As New DataSet
        Dim bFlag As Boolean = False
        ' Positional parameters: the five Add calls below must stay in the same order as this
        ' column list.
        Dim strSql = "insert into Az_Node_HandComputation_Speciality(ParentId,Speciality,TypeName,CptName,HashID)values(?,?,?,?,?)"

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(m.ParentId)
        mDb.SQLParameters.Add(m.Speciality)
        mDb.SQLParameters.Add(m.TypeName)
        mDb.SQLParameters.Add(m.CptName)
        mDb.SQLParameters.Add(m.HashID)
        ' If the insert reports failure, m comes back unchanged with its ID not filled in.
        bFlag = mDb.ExecuteSQLCommand(strSql, True, "查询节点手算专业失败")

        If bFlag Then
            ' The new row's ID is found again by Speciality, TypeName and CptName, newest first, so
            ' an older row of the same names (under another parent) is not taken for it.
            strSql = String.Format("select top(1) * from Az_Node_HandComputation_Speciality where Speciality=? and TypeName=? and CptName=? order by ID desc")

            mDb.SQLParameters.Clear()
            mDb.SQLParameters.Add(m.Speciality)
            mDb.SQLParameters.Add(m.TypeName)
            mDb.SQLParameters.Add(m.CptName)

            ' If the query fails or finds no row, m is returned without an ID, so callers cannot
            ' tell this case from an insert failure by the return value alone.
            If mDb.QueryInterfacePara(strSql, ds, "查询节点手算专业失败") = True Then
                If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
                    Return m
                End If
                dataInfo = ds.Tables(0)
                ' ParentId is replaced with the stored value of the row that was found, which is
                ' normally the value that was just inserted.
                m.ID = dataInfo.Rows(0)("ID")
                m.ParentId = dataInfo.Rows(0)("ParentId")
            End If
        End If
        Return m
    End Function

    ''' <summary>
    ''' 删除手算专业
    ''' </summary>
    Public Function DeleteAz_Node_HandComputation_Speciality(ByVal id As String) As Boolean
        ' The id is bound as a parameter, so it is passed as a String and not concatenated into
        ' the SQL.
        Dim strSql As String = "delete from Az_Node_HandComputation_Speciality  where id=?"

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(id)

        Return mDb.ExecuteSQLCommand(strSql, True, "删除计算单构件失败")
    End Function

    ''' <summary>
    ''' 删除手算专业
    ''' </summary>
    Public Function DeleteListAz_Node_HandComputation_Speciality(ByVal idArry As ArrayList) As Boolean

        Dim idStr As String = ""

        ' The early return also keeps the trim below from running on an empty string, where
        ' Substring(0, -1) would throw.
        If idArry.Count = 0 Then Return False

        mDb.SQLParameters.Clear()
        For Each id In idArry
            ' One "?" is added per id, in the same order as the parameters: for three ids idStr
            ' grows to "?,?,?," and the trim leaves "?,?,?".
            idStr = String.Format("{0}?,", idStr)
            mDb.SQLParameters.Add(id)
        Next
        idStr = idStr.Substring(0, idStr.Length - 1)

        Dim strSql As String = String.Format("delete from Az_Node_HandComputation_Speciality  where id in ({0})", idStr)

        Return mDb.ExecuteSQLCommand(strSql, True, "删除计算单构件失败")
    End Function

    ''' <summary>
    ''' 获取所有手算专业构件
    ''' </summary>
    Public Function GetAllAz_Node_HandComputation_Speciality(Optional ByVal where As String = "") As List(Of Model.HandComputation_Speciality)
        Dim list As New List(Of Model.HandComputation_Speciality)
        ' The caller passes only the condition, for example "ParentId=3", and it becomes " where
        ' 1=1 and  ParentId=3".
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " + where
        End If

        Dim strSql As String = String.Format("select * from Az_Node_HandComputation_Speciality {0}", where)

        mDb.SQLParameters.Clear()
        Dim ds As New DataSet
        Dim dt As New DataTable
        ' The Boolean result is not checked; with no table returned, the loop is skipped and an
        ' empty list comes back.
        mDb.QueryInterfacePara(strSql, ds, "获取所有手算专业构件")
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            For Each rw As DataRow In dt.Rows
                Dim item As New Model.HandComputation_Speciality
                item.ID = rw("ID")
                item.ParentId = rw("ParentId")
                item.Speciality = rw("Speciality")
                item.TypeName = rw("TypeName")
                item.CptName = rw("CptName")
                item.HashID = rw("HashID")
                ' IsData is set True on every item built from a stored row.
                item.IsData = True
                list.Add(item)
            Next
        End If

        Return list
    End Function
#End Region


#Region "手算计算单构件属性表"

    ''' <summary>
    ''' 获取构件属性HashIdList
    ''' </summary>
    Public Function GetHashCodeListAz_Node_HandComputation_Property() As List(Of Integer)
        Dim list As New List(Of Integer)

        Dim ds As New DataSet
        ' Distinct means each pid appears once, however many property rows share it.
        Dim strSql As String = "select Distinct pid from Az_Node_HandComputation_Property"

        mDb.SQLParameters.Clear()
        ' A failed query gives an empty list rather than an error.
        If Not mDb.QueryInterfacePara(strSql, ds, "查询构件属性Hash集合失败") Then
            Return list
        End If

        For Each dr As DataRow In ds.Tables(0).Rows
            ' The pid value is converted implicitly to Integer when it is added.
            list.Add(dr("pid"))
        Next

        Return list
    End Function
    ''' <summary>
    ''' 删除构件属性
    ''' </summary>
    Public Function DeleteAllAz_Node_HandComputation_Property(Optional ByVal where As String = "") As Boolean
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " + where
        End If

        ' With an empty where this deletes every row of the property table.
        Dim strSql As String = String.Format("delete from Az_Node_HandComputation_Property {0}", where)

        mDb.SQLParameters.Clear()

        Return mDb.ExecuteSQLCommand(strSql, True, "删除构件属性失败")
    End Function
    ''' <summary>
    ''' 获取构件属性表
    ''' </summary>
    Public Function GetHashIDPropertyList(hashId As Integer) As List(Of Model.HandComputation_Property)
        Dim list As New List(Of Model.HandComputation_Property)

        Dim dt As New DataTable
        Dim ds As New DataSet
        Dim bFlg = False
        ' hashId is an Integer written straight into the SQL text, so the parameter list below is
        ' cleared and left empty.
        Dim strSql = "select Pid,Name,Value from Az_Node_HandComputation_Property where Pid=" & hashId
        mDb.SQLParameters.Clear()
        bFlg = mDb.QueryInterfacePara(strSql, ds, "查询构件属性Hash集合失败")
        If Not bFlg Then
            Return list
        End If

        ' No table or no rows both give an empty list.
        If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return list
        End If

        dt = ds.Tables(0)

        Dim item As New Model.HandComputation_Property
        For Each dr In ds.Tables(0).Rows
            ' A new instance per row keeps each list entry a distinct object; reusing the one made
            ' above would fill the list with the same item.
            item = New Model.HandComputation_Property
            item.Pid = dr("Pid")
            item.Name = dr("Name")
            item.Value = dr("Value")
            list.Add(item)
        Next

        Return list
    End Function

    ''' <summary>
    ''' 获取所有节点手算属性
    ''' </summary>
    Public Function GetAllAz_Node_HandPropertyDic(Optional ByVal where As String = "") As Dictionary(Of Integer, List(Of Model.HandComputation_Property))
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " + where
        End If

        ' Rows are grouped by Pid: rows with Pid 5, 5 and 7 give key 5 with two properties and key
        ' 7 with one, each list in row order.
        Dim propertyDic As New Dictionary(Of Integer, List(Of Model.HandComputation_Property))
        Dim dt As New DataTable
        Dim ds As New DataSet
        Dim bFlg = False
        Dim strSql = String.Format("select Pid,Name,Value from Az_Node_HandComputation_Property {0}", where)
        mDb.SQLParameters.Clear()
        bFlg = mDb.QueryInterfacePara(strSql, ds, "查询构件属性Hash集合失败")
        If Not bFlg Then
            Return propertyDic
        End If

        If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return propertyDic
        End If

        dt = ds.Tables(0)

        Dim item As Model.HandComputation_Property
        Dim subPropertyList As List(Of Model.HandComputation_Property)
        For Each dr In ds.Tables(0).Rows
            ' The first row for a Pid creates and registers its list; later rows with that Pid
            ' append to the same list.
            If propertyDic.ContainsKey(dr("Pid")) Then
                subPropertyList = propertyDic(dr("Pid"))
            Else
                subPropertyList = New List(Of Model.HandComputation_Property)
                propertyDic.Add(dr("Pid"), subPropertyList)
            End If
            item = New Model.HandComputation_Property
            item.Pid = dr("Pid")
            item.Name = dr("Name")
            item.Value = dr("Value")
            item.IsData = True
            subPropertyList.Add(item)
        Next

        Return propertyDic
    End Function
    ''' <summary>
    ''' 获取所有节点手算属性
    ''' </summary>
    Public Function GetAllAz_Node_HandProperty(Optional ByVal where As String = "") As List(Of Model.HandComputation_Property)
        ' Same query and mapping as the dictionary version, but the items come back in one flat
        ' list in row order.
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " + where
        End If

        Dim dt As New DataTable
        Dim ds As New DataSet
        Dim list As New List(Of Model.HandComputation_Property)
        Dim bFlg = False
        Dim strSql = String.Format("select Pid,Name,Value from Az_Node_HandComputation_Property {0}", where)
        mDb.SQLParameters.Clear()
        bFlg = mDb.QueryInterfacePara(strSql, ds, "查询构件属性Hash集合失败")
        If Not bFlg Then
            Return list
        End If

        If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return list
        End If

        dt = ds.Tables(0)

        Dim item As Model.HandComputation_Property
        For Each dr In ds.Tables(0).Rows
            item = New Model.HandComputation_Property
            item.Pid = dr("Pid")
            item.Name = dr("Name")
            item.Value = dr("Value")
            item.IsData = True
            list.Add(item)
        Next

        Return list
    End Function

    ''' <summary>
    ''' 获取构件属性表
    ''' </summary>
    Public Function GetAz_Node_HandPropertyByHashIDList(idArry As List(Of Integer)) As List(Of Model.HandComputation_Property)
        Dim strId = ""
        Dim list As New List(Of Model.HandComputation_Property)
        ' Returning early on an empty list avoids both an "in ()" clause and trimming an empty
        ' string.
        If idArry.Count = 0 Then
            Return list
        End If

        For Each id In idArry
            ' The ids are written into the text as numbers: [3, 8, 12] builds "3,8,12," and the
            ' trim leaves "3,8,12".
            strId = String.Format("{0}{1},", strId, id)
        Next
        strId = strId.Substring(0, strId.Length - 1)

        ' The condition "Pid in (3,8,12)" is passed on, and GetAllAz_Node_HandProperty adds the
        ' where prefix.
        list = GetAllAz_Node_HandProperty(String.Format("Pid in ({0})", strId))
        Return list
    End Function

    ''' <summary>
    ''' 添加构件属性表
    ''' </summary>
    Public Sub AddAz_Node_HandComputation_Property(pid As Integer, list As List(Of Model.HandComputation_Property))
        ' Every property is stored under the pid argument, not under item.Pid, so the whole list
        ' lands under one Pid.
        Dim SqlModelInfo As SqlParamModel

        Dim sqlParamList As New List(Of SqlParamModel)
        For Each item In list
            SqlModelInfo = New SqlParamModel
            ' This path uses named "@" parameters because it goes through SqlCEClass rather than
            ' mDb's positional list.
            SqlModelInfo.SqlStr = "insert into Az_Node_HandComputation_Property(Pid,Name,Value)values(@Pid,@Name,@Value)"
            SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@Pid", pid))
            SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@Name", item.Name))
            SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@Value", item.Value))
            sqlParamList.Add(SqlModelInfo)
        Next
        ' All inserts are handed over as one list; this Sub reports no result to its caller.
        SqlCEClass.TransactionSql(sqlParamList)
    End Sub

#End Region

#Region "手算计算单构件单元"


    ''' <summary>
    ''' 修改手算专业构件
    ''' </summary>
    Public Function UpdateAz_Node_HandComputation_Single(m As Model.HandComputation_Single) As Boolean
        ' Only ParentId, FloorNumber, Formula, Result and IsCanle change here; PhysicalName and
        ' OrderID keep their stored values.
        Dim strSql = "Update Az_Node_HandComputation_Single set ParentId=?,FloorNumber=? , Formula=?,Result=? , IsCanle=? where id=?"

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(m.ParentId)
        mDb.SQLParameters.Add(m.FloorNumber)
        mDb.SQLParameters.Add(m.Formula)
        mDb.SQLParameters.Add(m.CalcResult)
        mDb.SQLParameters.Add(m.IsCanle)
        mDb.SQLParameters.Add(m.Id)
        Return mDb.ExecuteSQLCommand(strSql, True, "修改节点手算专业失败")
    End Function


    ''' <summary>
    ''' 添加手算专业构件
    ''' </summary>
    Public Function AddAz_Node_HandComputation_Single(m As Model.HandComputation_Single) As Boolean
        Dim dataInfo As New DataTable
        Dim ds As New DataSet
        Dim bFlag As Boolean = False
        ' CptName is stored in the PhysicalName column and CalcResult in Result; the new row's ID
        ' is not read back.
        Dim strSql = "insert into Az_Node_HandComputation_Single(ParentId,FloorNumber,Formula,Result,IsCanle,PhysicalName,OrderID)values(?,?,?,?,?,?,?)"

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(m.ParentId)
        mDb.SQLParameters.Add(m.FloorNumber)
        mDb.SQLParameters.Add(m.Formula)
        mDb.SQLParameters.Add(m.CalcResult)
        mDb.SQLParameters.Add(m.IsCanle)
        mDb.SQLParameters.Add(m.CptName)
        mDb.SQLParameters.Add(m.OrderID)
        Return mDb.ExecuteSQLCommand(strSql, True, "添加节点手算专业失败")
    End Function


    ''' <summary>
    ''' 添加插入手算专业构件
    ''' </summary>
    ''' <param name="list"></param>
    Public Function AddUpdateAz_Node_HandComputation_Single(list As List(Of Model.HandComputation_Single)) As Boolean
        Dim SqlModelInfo As SqlParamModel
        Dim sqlParamList As New List(Of SqlParamModel)
        For Each item In list
            SqlModelInfo = New SqlParamModel
            ' A nonzero Id updates that row in all seven columns, and Id 0 inserts a new row: a
            ' list with Ids 0 and 14 gives one insert and one update of row 14, in one batch.
            If item.Id <> 0 Then
                SqlModelInfo.SqlStr = "Update Az_Node_HandComputation_Single set ParentId=@ParentId,FloorNumber=@FloorNumber,Formula=@Formula,Result=@Result,IsCanle=@IsCanle,PhysicalName=@PhysicalName,OrderID=@OrderID Where id=@Id"
                SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@ParentId", item.ParentId))
                SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@FloorNumber", item.FloorNumber))
                SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@Formula", item.Formula))
                SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@Result", item.CalcResult))
                SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@IsCanle", item.IsCanle))
                SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@PhysicalName", item.CptName))
                SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@OrderID", item.OrderID))
                SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@Id", item.Id))
                sqlParamList.Add(SqlModelInfo)
            Else
                SqlModelInfo.SqlStr = "insert into Az_Node_HandComputation_Single(ParentId,FloorNumber,Formula,Result,IsCanle,PhysicalName,OrderID)values(@ParentId,@FloorNumber,@Formula,@Result,@IsCanle,@PhysicalName,@OrderID)"
                SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@ParentId", item.ParentId))
                SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@FloorNumber", item.FloorNumber))
                SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@Formula", item.Formula))
                SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@Result", item.CalcResult))
                SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@IsCanle", item.IsCanle))
                SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@PhysicalName", item.CptName))
                SqlModelInfo.SqlParamList.Add(New SqlKeyValueModel("@OrderID", item.OrderID))
                sqlParamList.Add(SqlModelInfo)
            End If
        Next
        SqlCEClass.TransactionSql(sqlParamList)
        ' True is returned whenever TransactionSql returns without throwing; its outcome is not
        ' checked here.
        Return True
    End Function


    ''' <summary>
    ''' 删除手算专业构件
    ''' </summary>
    Public Function DeleteAz_Node_HandComputation_Single(ByVal id As String) As Boolean
        ' Same pattern as the speciality delete, against the single-unit table.
        Dim strSql As String = "delete from Az_Node_HandComputation_Single  where id=?"

        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(id)

        Return mDb.ExecuteSQLCommand(strSql, True, "删除计算单构件失败")
    End Function
    ''' <summary>
    ''' 删除手算专业构件
    ''' </summary>
    Public Function DeleteListAz_Node_HandComputation_Single(ByVal idArry As ArrayList) As Boolean

        Dim idStr As String = ""

        ' The early return also keeps the trim below from running on an empty string.
        If idArry.Count = 0 Then Return False

        mDb.SQLParameters.Clear()
        For Each id In idArry
            idStr = String.Format("{0}?,", idStr)
            mDb.SQLParameters.Add(id)
        Next
        idStr = idStr.Substring(0, idStr.Length - 1)

        Dim strSql As String = String.Format("delete from Az_Node_HandComputation_Single  where id in ({0})", idStr)

        Return mDb.ExecuteSQLCommand(strSql, True, "删除计算单构件失败")
    End Function
    ''' <summary>
    ''' 删除手算专业构件
    ''' </summary>
    Public Function DeleteParentIdListAz_Node_HandComputation_Single(ByVal idArry As ArrayList) As Boolean

        Dim idStr As String = ""

        ' Matching is on ParentId, so every unit under each listed parent is removed, not rows
        ' with these IDs.
        If idArry.Count = 0 Then Return False

        mDb.SQLParameters.Clear()
        For Each id In idArry
            idStr = String.Format("{0}?,", idStr)
            mDb.SQLParameters.Add(id)
        Next
        idStr = idStr.Substring(0, idStr.Length - 1)

        Dim strSql As String = String.Format("delete from Az_Node_HandComputation_Single  where ParentId in ({0})", idStr)

        Return mDb.ExecuteSQLCommand(strSql, True, "删除计算单构件失败")
    End Function
    ''' <summary>
    ''' 获取所有手算专业构件
    ''' </summary>
    Public Function GetAllAz_Node_HandComputation_Single(Optional ByVal where As String = "") As List(Of Model.HandComputation_Single)
        Dim list As New List(Of Model.HandComputation_Single)
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " + where
        End If

        ' Column mapping below: Result fills CalcResult and PhysicalName fills CptName, the
        ' reverse of the insert and update above.
        Dim strSql As String = String.Format("select * from Az_Node_HandComputation_Single {0}", where)

        mDb.SQLParameters.Clear()
        Dim ds As New DataSet
        Dim dt As New DataTable
        ' As in the speciality reader, the query result is not checked; no table means an empty
        ' list.
        mDb.QueryInterfacePara(strSql, ds, "获取所有手算专业构件")
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
            For Each rw As DataRow In dt.Rows
                Dim item As New Model.HandComputation_Single
                item.Id = rw("ID")
                item.ParentId = rw("ParentId")
                item.FloorNumber = rw("FloorNumber")
                item.Formula = rw("Formula")
                item.CalcResult = rw("Result")
                item.CptName = rw("PhysicalName")
                item.IsCanle = rw("IsCanle")
                item.IsData = True
                item.OrderID = rw("OrderID")
                list.Add(item)
            Next
        End If

        Return list

    End Function


#End Region

#Region "获取所有表格"

    ''' <summary>
    ''' 获取表格insertSql数组
    ''' </summary>
    ''' <param name="showColumnNames">展示列名称 逗号分割</param>
    Public Function GetTableToSqlInsertList(tableName As String, showColumnNames As String, Optional where As String = "") As List(Of String)

        ' GetDataTable applies the where prefix; if the query yields no table, an empty DataTable
        ' with no columns comes back and the list stays empty.
        Dim dt As DataTable = GetDataTable(tableName, where)
        Dim list As New List(Of String)

        Dim fieldName = ""
        Dim fielvlues = ""

        Dim dc As New Dictionary(Of String, String)
        ' An empty showColumnNames takes every column, otherwise only columns whose names exactly
        ' match an entry after splitting on commas; entries are not trimmed, so in "ID, Name" the
        ' entry " Name" matches nothing.
        If String.IsNullOrEmpty(showColumnNames) Then
            For Each dr As DataColumn In dt.Columns
                If Not dc.ContainsKey(dr.ColumnName) Then
                    dc.Add(dr.ColumnName, dr.DataType.Name)
                End If
            Next
        Else
            Dim showColumnArry = showColumnNames.Split(",")
            For Each dr As DataColumn In dt.Columns
                If showColumnArry.Contains(dr.ColumnName) Then
                    If Not dc.ContainsKey(dr.ColumnName) Then
                        dc.Add(dr.ColumnName, dr.DataType.Name)
                    End If
                End If
            Next
        End If
        ' The field list and each row's values both iterate dc in the same insertion order, which
        ' follows the table's column order, not the order given in showColumnNames.
        fieldName = String.Join(",", dc.Keys)

        For Each rw As DataRow In dt.Rows
            fielvlues = ""
            For Each kv As KeyValuePair(Of String, String) In dc
                ' String columns are quoted with single quotes doubled, so it's becomes 'it''s';
                ' other types are written unquoted with ToString.
                If kv.Value = "String" Then
                    fielvlues = String.Format("{0}'{1}',", fielvlues, rw(kv.Key).ToString.Replace("'", "''"))
                Else
                    fielvlues = String.Format("{0}{1},", fielvlues, rw(kv.Key).ToString)
                End If
            Next
            ' The guard matters when no column was selected, leaving the value text empty.
            If Not String.IsNullOrEmpty(fielvlues) Then
                fielvlues = fielvlues.Substring(0, fielvlues.Length - 1)
            End If

            ' The table name is wrapped in brackets: table T, columns ID,Name and a row (1, a)
            ' give "insert into [T](ID,Name)values(1,'a');".
            list.Add(String.Format("insert into [{0}]({1})values({2});", tableName, fieldName, fielvlues))
        Next

        Return list
    End Function

    ''' <summary>
    ''' 获取表格deleteSql语句
    ''' </summary>
    Public Function GetTableToSQLDeleteString(tableName As String, Optional where As String = "") As String

        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " + where
        End If

        ' Only builds the statement text; nothing is executed here.
        Dim strSql As String = String.Format("delete from {0}  {1} ", tableName, where)
        Return strSql
    End Function
    ''' <summary>
    ''' 获取表格IdsString
    ''' </summary>
    Public Function GetTableToIdsString(tableName As String, Optional where As String = "") As String

        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " + where
        End If

        ' The result is the IDs joined by commas, ready for an "in (...)" list: rows 4, 9 and 15
        ' give "4,9,15".
        Dim strSql As String = String.Format("select [ID]  from {0} {1} ", tableName, where)
        mDb.SQLParameters.Clear()

        Dim ds As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(strSql, ds, "获取规则清单表")
        ' Without a returned table, dt stays the new empty DataTable, so the loop runs zero times
        ' and an empty string is returned.
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)

        End If
        Dim idSql = ""
        For Each rw As DataRow In dt.Rows
            idSql = String.Format("{0}{1},", idSql, rw("id"))
        Next

        If Not String.IsNullOrEmpty(idSql) Then
            idSql = idSql.Substring(0, idSql.Length - 1)
        End If

        Return idSql
    End Function
    ''' <summary>
    ''' 获取表格数组
    ''' </summary>
    Public Function GetDataTable(tableName As String, Optional where As String = "") As DataTable

        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " + where
        End If

        ' Unlike the INSERT builder, the table name is used here without brackets; the error text
        ' includes it.
        Dim strSql As String = String.Format("select *  from {0} {1} ", tableName, where)
        mDb.SQLParameters.Clear()

        Dim ds As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(strSql, ds, String.Format("获取{0}表", tableName))
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
        End If
        ' With no result table, an empty DataTable is returned rather than Nothing.
        Return dt
    End Function
    ''' <summary>
    ''' 删除表格全部数据
    ''' </summary>
    Public Function DeleteAllData(tableName As String, Optional where As String = "") As Boolean

        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " + where
        End If

        ' With an empty where every row of the named table is deleted.
        Dim strSql As String = String.Format("delete from {0}  {1} ", tableName, where)

        mDb.SQLParameters.Clear()

        Return mDb.ExecuteSQLCommand(strSql, True, String.Format("删除{0}数据失败", tableName))
    End Function


#End Region

End Class
