' Reads and writes hand-computation records for nodes in a database opened through the connection
' and transaction helpers inherited from CreateDBOperationClass. InitCreateDb creates the file and
' its four tables, and InitLoginDB opens an existing one; the readers then load each table into
' model objects, and the Add methods turn model lists into parameterized insert statements sent to
' TransactionSql as one batch. Property rows are grouped by Pid, and
' GetAllNodeHandCalculaModelList attaches them to rows of the newer single table whose HashID
' equals that Pid. Each reader clears the shared parameter collection of CurreDB before it
' queries.
Imports System.Data.SQLite
Imports RaldaZa.Az3D.Base.Model
Imports NetExtension
Public Class AZNodeHandComputationDBOperation
    Inherits CreateDBOperationClass
    Public Sub New()

    End Sub
    Public Sub InitCreateDb(ByVal path As String, ByVal pwd As String)
        ' The database is created first so that the following CreateTable calls build their tables
        ' inside it; the readers below select from these four tables, so they must exist before
        ' any Get method runs.
        Me.CreateDB(path, pwd)
        ' This table has no key of its own; Pid is the value that the readers group by and that
        ' GetAllNodeHandCalculaModelList compares with HashID on single rows.
        Me.CreateTable("CREATE TABLE [Az_Node_HandComputation_Property](   [Pid] INT NOT NULL,   [Name] NVARCHAR(100) NOT NULL,   [Value] NVARCHAR(50))")
        Me.CreateTable("CREATE TABLE [Az_Node_HandComputation_Speciality]
(
   [ID] INT NOT NULL DEFAULT 1,
   [ParentId] INT NOT NULL,
   [Speciality] NVARCHAR(50) NOT NULL,
   [TypeName] NVARCHAR(50) NOT NULL,
   [CptName] NVARCHAR(50) NOT NULL,
   [HashID] INT NOT NULL DEFAULT ('')
);")
        ' The older single table holds only floor, formula and result data, with no speciality,
        ' type, component name or hash columns.
        Me.CreateTable("CREATE TABLE [Az_Node_HandComputation_Single]
(
   [ID] INT NOT NULL IDENTITY (1,1),
   [ParentId] INT NOT NULL,
   [FloorNumber] INT NOT NULL DEFAULT 1,
   [Formula] NVARCHAR(150) NOT NULL,
   [Result] REAL NOT NULL,
   [IsCanle] BIT NOT NULL,
   [PhysicalName] NVARCHAR(100) DEFAULT '',
   [OrderID] INT NOT NULL DEFAULT 0
);")
        ' The newer single table carries Speciality, TypeName, CptName and HashID on each row, so
        ' a row can be classified and linked to its properties without the speciality table.
        Me.CreateTable("CREATE TABLE [Az_New_Node_HandComputation_Single]
(
   [ID] INT NOT NULL IDENTITY (1,1),
   [ParentId] INT NOT NULL DEFAULT(0),
   [Speciality] NVARCHAR(50) NOT NULL,
   [TypeName] NVARCHAR(50) NOT NULL,
   [CptName] NVARCHAR(50) NOT NULL,
   [HashID] INT NOT NULL DEFAULT (''),
   [FloorNumber] INT NOT NULL DEFAULT 1,
   [Formula] NVARCHAR(150) NOT NULL,
   [Result] REAL NOT NULL,
   [IsCanle] BIT NOT NULL,
   [PhysicalName] NVARCHAR(100) DEFAULT '',
   [OrderID] INT NOT NULL DEFAULT 0
);")
    End Sub
    Public Sub InitLoginDB(ByVal path As String, ByVal pwd As String)
        ' Opens an existing database file instead of creating one; use it in place of InitCreateDb
        ' when the tables are already there.
        Me.DBLogin(path, pwd)
    End Sub
    '获取所有内容
    Public Function GetAllAz_New_Node_HandComputation_Single(Optional ByVal where As String = "") As List(Of HandComputation_Single)
        Dim re As New List(Of HandComputation_Single)()
        ' An empty or Nothing filter leaves the query without a where clause, so every row is
        ' returned. The caller passes a bare condition: "ParentId = 3" becomes "where 1=1 and
        ' ParentId = 3".
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " & where
        End If
        Dim strSql As String = String.Format("select * from Az_New_Node_HandComputation_Single {0}", where)
        ' CurreDB keeps one parameter collection across calls, so it is cleared to keep parameters
        ' left by an earlier call from being bound to this query, which has none.
        Me.CurreDB.SQLParameters.Clear()
        Dim ds As New DataSet()
        Dim dr As New DataTable()
        ' The Boolean result of the query is not checked here; the Tables.Count test below is the
        ' only guard, so a failed query yields an empty list.
        Me.CurreDB.QueryInterfacePara(strSql, ds, "获取所有工程文件存储")
        If ds.Tables.Count > 0 Then
            dr = ds.Tables(0)

            ' A table with no rows also yields an empty list; each row becomes a new
            ' HandComputation_Single in the order the query returned them.
            For Each row As DataRow In dr.Rows
                Dim hand As New HandComputation_Single()
                hand.ParentId = row("ParentId")
                hand.Speciality = row("Speciality")
                hand.TypeName = row("TypeName")
                hand.CptName = row("CptName")
                hand.HashID = row("HashID")
                hand.FloorNumber = row("FloorNumber")
                hand.Formula = row("Formula")
                hand.CalcResult = row("Result")
                hand.CptName = row("PhysicalName")
                hand.IsCanle = row("IsCanle")
                hand.OrderID = row("OrderID")

                re.Add(hand)
            Next
        End If
        Return re
    End Function
    Public Function AddAz_New_Node_HandComputation_Single(ByVal list As List(Of HandComputation_Single)) As Boolean
        Dim sqlList As List(Of SqlParamModel) = New List(Of SqlParamModel)()
        For Each model As HandComputation_Single In list
            Dim model2 As New SqlParamModel()
            ' ID is not listed, so its value comes from the table definition rather than from the
            ' model.
            model2.SqlStr = "insert into Az_New_Node_HandComputation_Single(ParentId,Speciality,TypeName,CptName,HashID,FloorNumber,Formula,Result,IsCanle,PhysicalName,OrderID)values(@ParentId,@Speciality,@TypeName,@CptName,@HashID,@FloorNumber,@Formula,@Result,@IsCanle,@PhysicalName,@OrderID)"
            model2.SqlParamList.Add(New SqlKeyValueModel("@ParentId", model.ParentId))
            model2.SqlParamList.Add(New SqlKeyValueModel("@Speciality", model.Speciality))
            model2.SqlParamList.Add(New SqlKeyValueModel("@TypeName", model.TypeName))
            model2.SqlParamList.Add(New SqlKeyValueModel("@CptName", model.CptName))
            model2.SqlParamList.Add(New SqlKeyValueModel("@HashID", model.HashID))
            model2.SqlParamList.Add(New SqlKeyValueModel("@FloorNumber", model.FloorNumber))
            model2.SqlParamList.Add(New SqlKeyValueModel("@Formula", model.Formula))
            model2.SqlParamList.Add(New SqlKeyValueModel("@Result", model.CalcResult))
            model2.SqlParamList.Add(New SqlKeyValueModel("@IsCanle", model.IsCanle))
            model2.SqlParamList.Add(New SqlKeyValueModel("@PhysicalName", model.CptName))
            model2.SqlParamList.Add(New SqlKeyValueModel("@OrderID", model.OrderID))
            sqlList.Add(model2)
        Next

        ' All inserts go to TransactionSql together as one list; an empty input list still reaches
        ' it, with no statements.
        Return Me.TransactionSql(sqlList)
    End Function
    '获取所有内容
    Public Function GetAllAz_Node_HandComputation_Single(Optional ByVal where As String = "") As List(Of HandComputation_Single)
        Dim re As New List(Of HandComputation_Single)()
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " & where
        End If
        Dim strSql As String = String.Format("select * from Az_Node_HandComputation_Single {0}", where)
        Me.CurreDB.SQLParameters.Clear()
        Dim ds As New DataSet()
        Dim dr As New DataTable()
        Me.CurreDB.QueryInterfacePara(strSql, ds, "获取所有工程文件存储")
        If ds.Tables.Count > 0 Then
            dr = ds.Tables(0)

            For Each row As DataRow In dr.Rows
                Dim hand As New HandComputation_Single()
                hand.ParentId = row("ParentId")
                hand.FloorNumber = row("FloorNumber")
                hand.Formula = row("Formula")
                hand.CalcResult = row("Result")
                ' In the older table the model's CptName is stored in the PhysicalName column;
                ' AddAz_Node_HandComputation_Single writes it back the same way. Speciality,
                ' TypeName and HashID keep their model defaults because this table has no such
                ' columns.
                hand.CptName = row("PhysicalName")
                hand.IsCanle = row("IsCanle")
                hand.OrderID = row("OrderID")

                re.Add(hand)
            Next
        End If
        Return re
    End Function

    Public Function AddAz_Node_HandComputation_Single(ByVal list As List(Of HandComputation_Single)) As Boolean
        Dim sqlList As List(Of SqlParamModel) = New List(Of SqlParamModel)()
        For Each model As HandComputation_Single In list
            Dim model2 As New SqlParamModel()
            ' Only the seven columns of the older table are written; the model's other fields are
            ' not stored.
            model2.SqlStr = "insert into Az_Node_HandComputation_Single(ParentId,FloorNumber,Formula,Result,IsCanle,PhysicalName,OrderID)values(@ParentId,@FloorNumber,@Formula,@Result,@IsCanle,@PhysicalName,@OrderID)"
            model2.SqlParamList.Add(New SqlKeyValueModel("@ParentId", model.ParentId))
            model2.SqlParamList.Add(New SqlKeyValueModel("@FloorNumber", model.FloorNumber))
            model2.SqlParamList.Add(New SqlKeyValueModel("@Formula", model.Formula))
            model2.SqlParamList.Add(New SqlKeyValueModel("@Result", model.CalcResult))
            model2.SqlParamList.Add(New SqlKeyValueModel("@IsCanle", model.IsCanle))
            model2.SqlParamList.Add(New SqlKeyValueModel("@PhysicalName", model.CptName))
            model2.SqlParamList.Add(New SqlKeyValueModel("@OrderID", model.OrderID))
            sqlList.Add(model2)
        Next

        Return Me.TransactionSql(sqlList)
    End Function
    '获取所有内容
    Public Function GetAllAz_Node_HandPropertyDic(Optional ByVal where As String = "") As Dictionary(Of Integer, List(Of HandComputation_Property))
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " & where
        End If
        Dim re As New Dictionary(Of Integer, List(Of HandComputation_Property))
        Dim dr As New DataTable()
        Dim ds As New DataSet()
        Dim strSql As String = String.Format("select Pid,Name,Value from Az_Node_HandComputation_Property {0}", where)
        Me.CurreDB.SQLParameters.Clear()
        ' Unlike the list readers, this one checks the query result and returns the empty
        ' dictionary on failure, on no table and on zero rows.
        Dim isSuccess As Boolean = Me.CurreDB.QueryInterfacePara(strSql, ds, "查询构件属性Hash集合失败")
        If Not isSuccess Then
            Return re
        End If
        If ds.Tables.Count = 0 Then
            Return re
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return re
        End If
        dr = ds.Tables(0)
        Dim hashCpt As List(Of HandComputation_Property)
        For Each row In ds.Tables(0).Rows
            ' Rows are grouped by Pid, each list keeping query order. For rows (5,A,1), (5,B,2),
            ' (7,A,3) the result is {5: [A, B], 7: [A]}.
            If re.ContainsKey(row("Pid")) Then
                hashCpt = re(row("Pid"))
            Else
                hashCpt = New List(Of HandComputation_Property)()
                re.Add(row("Pid"), hashCpt)
            End If
            Dim model As New HandComputation_Property()
            model.Pid = row("Pid")
            model.Name = row("Name")
            model.Value = row("Value")
            hashCpt.Add(model)
        Next
        Return re
    End Function
    ''' <summary>
    ''' Every inserted row is stamped with the pid argument; any Pid already set on the models is
    ''' not used.
    ''' </summary>
    Public Function AddAz_Node_HandComputation_Property(pid As Integer, ByVal list As List(Of HandComputation_Property)) As Boolean
        Dim sqlList As List(Of SqlParamModel) = New List(Of SqlParamModel)()
        For Each model As HandComputation_Property In list
            Dim model2 As New SqlParamModel()
            model2.SqlStr = "insert into Az_Node_HandComputation_Property(Pid,Name,Value)values(@Pid,@Name,@Value)"
            model2.SqlParamList.Add(New SqlKeyValueModel("@Pid", pid))
            model2.SqlParamList.Add(New SqlKeyValueModel("@Name", model.Name))
            model2.SqlParamList.Add(New SqlKeyValueModel("@Value", model.Value))
            sqlList.Add(model2)
        Next

        Return Me.TransactionSql(sqlList)
    End Function
    ''' <summary>
    ''' This overload keeps each model's own Pid, so one call can write properties for several
    ''' owners.
    ''' </summary>
    Public Function AddAz_Node_HandComputation_Property(ByVal list As List(Of HandComputation_Property)) As Boolean
        Dim sqlList As List(Of SqlParamModel) = New List(Of SqlParamModel)()
        For Each model As HandComputation_Property In list
            Dim model2 As New SqlParamModel()
            model2.SqlStr = "insert into Az_Node_HandComputation_Property(Pid,Name,Value)values(@Pid,@Name,@Value)"
            model2.SqlParamList.Add(New SqlKeyValueModel("@Pid", model.Pid))
            model2.SqlParamList.Add(New SqlKeyValueModel("@Name", model.Name))
            model2.SqlParamList.Add(New SqlKeyValueModel("@Value", model.Value))
            sqlList.Add(model2)
        Next

        Return Me.TransactionSql(sqlList)
    End Function

    ''' <summary>
    ''' 获取所有的专业名称和构件名称
    ''' </summary>
    ''' <param name="where"></param>
    ''' <returns></returns>
    Public Function GetAllAz_Node_HandComputation_Speciality(Optional ByVal where As String = "") As List(Of HandComputation_Speciality)
        Dim re As New List(Of HandComputation_Speciality)()
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " & where
        End If
        Dim strSql As String = String.Format("select * from Az_Node_HandComputation_Speciality {0}", where)
        Me.CurreDB.SQLParameters.Clear()
        Dim ds As New DataSet()
        Dim dr As New DataTable()
        ' As in the other list readers, only Tables.Count is checked, so a failed query returns an
        ' empty list.
        Me.CurreDB.QueryInterfacePara(strSql, ds, "获取所有工程文件存储")
        If ds.Tables.Count > 0 Then
            dr = ds.Tables(0)

            For Each row As DataRow In dr.Rows
                Dim hand As New HandComputation_Speciality()
                ' ID is read from the table as stored; it is not generated, since the column only
                ' has a default of 1.
                hand.ID = row("ID")
                hand.ParentId = row("ParentId")
                hand.Speciality = row("Speciality")
                hand.TypeName = row("TypeName")
                hand.CptName = row("CptName")
                hand.HashID = row("HashID")
                re.Add(hand)
            Next
        End If
        Return re
    End Function

    Public Function AddCptNameAz_Node_HandComputation_Speciality(ByVal list As List(Of HandComputation_Speciality)) As Boolean
        Dim sqlList As List(Of SqlParamModel) = New List(Of SqlParamModel)()
        For Each model As HandComputation_Speciality In list
            Dim model2 As New SqlParamModel()
            ' ID is supplied from the model because this table has no identity column; without it
            ' every row would get the default value 1.
            model2.SqlStr = "insert into Az_Node_HandComputation_Speciality(ID,ParentId,Speciality,TypeName,CptName,HashID)values(@Id,@ParentId,@Speciality,@TypeName,@CptName,@HashID)"
            model2.SqlParamList.Add(New SqlKeyValueModel("@ID", model.ID))
            model2.SqlParamList.Add(New SqlKeyValueModel("@ParentId", model.ParentId))
            model2.SqlParamList.Add(New SqlKeyValueModel("@Speciality", model.Speciality))
            model2.SqlParamList.Add(New SqlKeyValueModel("@TypeName", model.TypeName))
            model2.SqlParamList.Add(New SqlKeyValueModel("@CptName", model.CptName))
            model2.SqlParamList.Add(New SqlKeyValueModel("@HashID", model.HashID))
            sqlList.Add(model2)
        Next

        Return Me.TransactionSql(sqlList)
    End Function

    ''' <summary>
    ''' Builds the grouped models from the newer single table and the property table; properties are
    ''' reached through each single row's HashID.
    ''' </summary>
    Public Function GetAllNodeHandCalculaModelList() As List(Of NodeHandCalculaModel)
        Dim result As New List(Of NodeHandCalculaModel)
        Dim cptList As List(Of HandComputation_Speciality) = Me.GetAllAz_Node_HandComputation_Speciality()
        Dim propertyList As Dictionary(Of Integer, List(Of HandComputation_Property)) = Me.GetAllAz_Node_HandPropertyDic()
        Dim singleList As List(Of HandComputation_Single) = Me.GetAllAz_New_Node_HandComputation_Single()
        For Each [single] In singleList
            ' An existing group is looked up by Speciality and TypeName; when none matches, a new
            ' NodeHandCalculaModel is created and appended to the result.
            Dim spe As NodeHandCalculaModel = result.FirstOrDefault(Function(x) x.Speciality = [single].Speciality AndAlso x.TypeName = [single].TypeName)
            If spe Is Nothing Then
                spe = New NodeHandCalculaModel()
                result.Add(spe)
            End If
            ' A single row picks up the properties whose Pid equals its HashID. With HashID 5 and
            ' the grouping example above, its PropertyDic receives A and B with their values; a
            ' HashID with no property rows leaves PropertyDic as it was.
            If propertyList.ContainsKey([single].HashID) Then
                For Each propertyModel In propertyList([single].HashID)
                    [single].PropertyDic.Add(propertyModel.Name, propertyModel.Value)
                Next
            End If
            ' The single row is added to its group's SingleCPT whether or not it had any
            ' properties.
            spe.SingleCPT.Add([single])
        Next
        Return result
    End Function

End Class
