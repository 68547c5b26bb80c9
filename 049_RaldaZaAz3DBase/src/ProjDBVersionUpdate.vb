' Brings a project database's schema forward one version at a time. CheckUpdate reads the stored
' version from Proj_DataBase, runs each registered upgrade function whose version is newer, and
' writes the new version after every step that succeeds. Each UpdateTable function builds a list
' of SQL statements and hands it to SqlCEClass.TransactionSql against the project database; many
' statements are guarded by IsTableName or IsColumnName so only missing pieces are created. A few
' steps copy reference rows from a second, main database, using the SQLCreate and SQLInsert
' helpers to build the CREATE and INSERT text. Every query shares mDb.SQLParameters, so each
' helper clears it before adding its own positional values.
Imports RaldaZa.Az3D.Utility
Imports Az3D.EmBed.Res
Imports RaldaZa.Az3D

Public Class ProjDBVersionUpdate

    ''' <summary>
    ''' Project database that every upgrade step reads and alters. GetVersion and UpdateVersion also
    ''' read and write the version row here.
    ''' </summary>
    Private mDb As SdfDB
    Private mMainDB As SdfDB

    ''' <summary>
    ''' With this constructor, CheckUpdate stops at the first pending step that needs mMainDB. The
    ''' stored version stays just before that step, so a later run with both databases can continue
    ''' from there.
    ''' </summary>
    Public Sub New(projectDb As SdfDB)
        mDb = projectDb
    End Sub
    Public Sub New(projectDb As SdfDB, maiDb As SdfDB)
        mDb = projectDb
        mMainDB = maiDb
    End Sub
    ''' <summary>
    ''' Runs only when Proj_DataBase exists, because that table holds the version that decides which
    ''' steps are pending. Steps run in ascending order, and the version is saved after each
    ''' success.
    ''' </summary>
    Public Sub CheckUpdate()
        ' Without Proj_DataBase, neither GetVersion nor UpdateVersion has a row to work on, so the
        ' database is left untouched.
        If Not IsTableName("Proj_DataBase") Then '项目数据库 没有Proj_DataBase表 
            Return
        End If
        Dim veryAndDlgDic As New Dictionary(Of Version, UpdateDelegate)
        veryAndDlgDic.Add(New Version("1.0.0.1"), Function() UpdateTableAz_Calc_SingleCpt())
        veryAndDlgDic.Add(New Version("1.0.1.0"), Function() UpdateTable_1010())
        veryAndDlgDic.Add(New Version("2.0.0.0"), Function() UpdateTableCompuationRules())
        veryAndDlgDic.Add(New Version("2.1.0.0"), Function() UpdateTable_2100())

        veryAndDlgDic.Add(New Version("2.1.1.1"), Function() UpdateTable_2111())
        veryAndDlgDic.Add(New Version("2.1.2.0"), Function() UpdateTable_2120())
        veryAndDlgDic.Add(New Version("2.1.3.0"), Function() UpdateTable_2130())
        veryAndDlgDic.Add(New Version("2.1.3.2"), Function() UpdateTable_2132())
        ' These functions have no As clause, so they return Object and match UpdateDelegate
        ' directly through AddressOf. The lambdas above wrap their calls in the same way.
        veryAndDlgDic.Add(New Version("2.1.4.0"), AddressOf UpdateTable_2140)
        veryAndDlgDic.Add(New Version("2.1.4.1"), AddressOf UpdateTable_2141)
        veryAndDlgDic.Add(New Version("2.1.5.0"), AddressOf UpdateTable_2150)
        veryAndDlgDic.Add(New Version("2.1.5.1"), AddressOf UpdateTable_2151)
        veryAndDlgDic.Add(New Version("2.1.5.2"), AddressOf UpdateTable_2152)
        veryAndDlgDic.Add(New Version("2.1.5.3"), AddressOf UpdateTable_2153)
        veryAndDlgDic.Add(New Version("2.1.5.4"), AddressOf UpdateTable_2154)
        veryAndDlgDic.Add(New Version("2.1.5.5"), AddressOf UpdateTable_2155)
        veryAndDlgDic.Add(New Version("2.1.5.6"), AddressOf UpdateTable_2156)
        veryAndDlgDic.Add(New Version("2.1.5.7"), AddressOf UpdateTable_2157)
        veryAndDlgDic.Add(New Version("2.1.5.9"), AddressOf UpdateTable_2159)
        veryAndDlgDic.Add(New Version("2.1.6.1"), AddressOf UpdateTable_2161)
        veryAndDlgDic.Add(New Version("2.1.6.2"), AddressOf UpdateTable_2162)
        veryAndDlgDic.Add(New Version("2.1.6.3"), AddressOf UpdateTable_2163)

        Dim curVerstion As Version = GetVersion()
        For Each item In veryAndDlgDic
            If curVerstion < item.Key Then
                Dim del As UpdateDelegate = item.Value
                If Not del.Invoke Then
                    Exit For
                End If
                curVerstion = item.Key
                ' The version is saved after each step rather than once at the end, so a failure
                ' further along never causes steps that already succeeded to run again.
                UpdateVersion(curVerstion)
            End If
        Next
    End Sub
    ''' <summary>
    '''  属性优化升级SQL语言
    ''' </summary>
    ''' <returns></returns>
    Private Function UpdateTable_2170()
        ' Creates four property-storage tables, each only when it is missing, so running this step
        ' again adds nothing.
        Dim cmdList As New List(Of String)
        If Not IsTableName("Proj_PropertyName") Then
            cmdList.Add("CREATE TABLE [Proj_PropertyName]
(
   [cptTypeId] INT,
   [proId] INT,
   [proName] NVARCHAR(200)
);")
        End If
        If Not IsTableName("Proj_CptTypePropertyValue") Then
            cmdList.Add("CREATE TABLE [Proj_CptTypePropertyValue]
(
   [cptTypeId] INT,
   [hasdId] INT,
   [proValue] NTEXT
);
")

        End If
        If Not IsTableName("Proj_CptInstancePropertyValue") Then
            cmdList.Add("CREATE TABLE [Proj_CptInstancePropertyValue]
(
   [cptTypeId] INT,
   [hasdId] INT,
   [proValue] NTEXT
);
")

        End If
        If Not IsTableName("Proj_PropertyHash") Then
            cmdList.Add("CREATE TABLE [Proj_PropertyHash]
(
   [cptTypeId] INT,
   [PropertyHashId] INT,
   [CptTypeHasdId] INT,
   [cptInstanceHasdId]INT
);
")
        End If
        ' The whole list is sent to TransactionSql as one call. On False the user sees a message
        ' carrying this step's code, and False is returned for the caller to stop on.
        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("升级优化属性存储失败[code:2170]", vbOKOnly, "提示")
            Return False
        End If
    End Function

    Private Function UpdateTable_2163()
        Dim cmdList As New List(Of String)
        ' The column is added before its default constraint is declared, because the constraint
        ' refers to IsRevit. Both statements are queued only when the column is absent.
        If Not IsColumnName("ins_userdefine_report_character", "IsRevit") Then '表升级修改字段 
            cmdList.Add("ALTER TABLE ins_userdefine_report_character  add COLUMN  IsRevit bit; ")
            cmdList.Add("alter table ins_userdefine_report_character  add constraint IsRevit_DEf  default 0 for IsRevit;")
        End If

        ' Queued only when the column exists, so the ALTER never targets a missing column.
        If IsColumnName("Proj_PropertyStr", "ValueStr") Then '表升级修改字段 
            cmdList.Add("ALTER TABLE Proj_PropertyStr alter COLUMN ValueStr NTEXT; ")
        End If

        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("升级报表特征字段失败[code:2163]", vbOKOnly, "提示")
            Return False
        End If
    End Function
    Private Function UpdateTable_2162()
        Dim cmdList As New List(Of String)
        If IsColumnName("sys_qdk", "qd_na") Then '表升级修改字段 
            cmdList.Add("ALTER TABLE sys_qdk ALTER COLUMN qd_na NVARCHAR(100); ")
        End If

        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("升级系统清单表字段失败[code:2162]", vbOKOnly, "提示")
            Return False
        End If
    End Function

    Private Function UpdateTable_2159()
        Dim cmdList As New List(Of String)
        ' Both branches end with isOrder and vision present. An existing table gets only the
        ' columns it lacks, and a missing table is created with all five columns at once.
        If IsTableName("ins_report_characterState") Then '表升级修改字段 
            If Not IsColumnName("ins_report_characterState", "isOrder") Then
                'ins_report_characterState 增加字段
                cmdList.Add("alter table ins_report_characterState ADD isOrder  INT; ")
            End If
            If Not IsColumnName("ins_report_characterState", "vision") Then
                'ins_report_characterState 增加字段
                cmdList.Add("alter table ins_report_characterState ADD vision  INT; ")
            End If
        Else
            cmdList.Add("CREATE TABLE [ins_report_characterState]
(
   [orderIndex] INT,
   [characterName] NVARCHAR(500),
   [state] INT,
   [isOrder] INT,
   [vision] INT
);")
        End If

        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("升级报表表字段失败[code:2159]", vbOKOnly, "提示")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Adds IndividualName to the three result tables and isCheck to sys_qd_xmtz2_az. Each column
    ''' is queued only when IsColumnName does not find it, so a partly upgraded database gets just
    ''' the missing ones.
    ''' </summary>
    Private Function UpdateTable_2157()
        Dim cmdList As New List(Of String)

        If Not IsColumnName("Proj_AllCalc_Bill_Result", "IndividualName") Then '表升级修改字段 
            'Proj_AllCalc_Bill_Result增加字段
            cmdList.Add("alter table Proj_AllCalc_Bill_Result ADD IndividualName  nvarchar(500); ")
        End If

        If Not IsColumnName("Proj_AllCalc_Quota_Result", "IndividualName") Then '表升级修改字段 
            'Proj_AllCalc_Quota_Result增加字段
            cmdList.Add("alter table Proj_AllCalc_Quota_Result ADD IndividualName  nvarchar(500); ")
        End If

        If Not IsColumnName("ins_compute_result_auto", "IndividualName") Then '表升级修改字段 
            'ins_compute_result_auto增加字段
            cmdList.Add("alter table ins_compute_result_auto ADD IndividualName  nvarchar(500); ")
        End If

        If Not IsColumnName("sys_qd_xmtz2_az", "isCheck") Then '表升级修改字段 
            'sys_qd_xmtz2_az增加字段
            cmdList.Add("alter table sys_qd_xmtz2_az ADD isCheck  INT; ")
        End If


        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("升级单构件计算表字段失败[code:2157]", vbOKOnly, "提示")
            Return False
        End If
    End Function
    ''' <summary>
    ''' Inserts three rows under pid 615 without checking whether they already exist, so each call
    ''' adds another copy of them.
    ''' </summary>
    Private Function UpdateTable_2160()
        Dim cmdList As New List(Of String)
        cmdList.Add("insert into pub_cpt_count_Az values('615','177','阻火圈','0');")
        cmdList.Add("insert into pub_cpt_count_Az values('615','178','套管','0');")
        cmdList.Add("insert into pub_cpt_count_Az values('615','179','防水套管','0');")

        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("升级数据库失败[code:2160]", vbOKOnly, "提示")
            Return False
        End If
    End Function
    Private Function UpdateTable_2161()
        Dim cmdList As New List(Of String)
        cmdList.Add("insert into pub_cpt_count_Az values('615','180','挖沟槽土石方','0');")
        cmdList.Add("insert into pub_cpt_count_Az values('615','181','回填土石方','0');")
        cmdList.Add("insert into pub_cpt_count_Az values('615','182','余方弃置','0');")
        cmdList.Add("insert ins_userdefine_report_countitem values('146','给排水','管道','阻火圈','6','1');")
        cmdList.Add("insert ins_userdefine_report_countitem values('147','给排水','管道','套管','7','1');")
        cmdList.Add("insert ins_userdefine_report_countitem values('148','给排水','管道','防水套管','8','1');")
        cmdList.Add("insert ins_userdefine_report_countitem values('149','给排水','管道','挖沟槽土石方','9','1');")
        cmdList.Add("insert ins_userdefine_report_countitem values('150','给排水','管道','回填土石方','10','1');")
        cmdList.Add("insert ins_userdefine_report_countitem values('151','给排水','管道','余方弃置','11','1');")

        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("升级数据库失败[code:2161]", vbOKOnly, "提示")
            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes the given version in its four-part ToString form, passed as the single positional
    ''' parameter.
    ''' </summary>
    Public Function UpdateVersion(ver As Version) As Boolean
        ' There is no WHERE clause, so every row in Proj_DataBase gets the version. GetVersion
        ' reads only the first row.
        Dim sql As String = "update Proj_DataBase Set Version=?"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(ver.ToString)
        Return mDb.ExecuteSQLCommand(sql, True, "修改工程数据库版版本号失败")
    End Function

    ''' <summary>
    ''' Creates the calculation-template tables and the two tables for automatic single-component
    ''' matching, each only if missing. This step leaves existing tables unchanged.
    ''' </summary>
    Private Function UpdateTable_1010() As Boolean
        Dim cmdList As New List(Of String)
        If Not IsTableName("Proj_Calc_Template") Then
            cmdList.Add("create table Proj_Calc_Template(
ID int primary key,
PID int,
SpecialtyName nvarchar(10),
Name nvarchar(500),
RuleValue ntext,
orderId int default(1)); ")
        End If

        If Not IsTableName("Proj_Template_Detail") Then
            cmdList.Add("create table Proj_Template_Detail(
calc_template_Id int,
Classid int,
ID int primary key,
PID nvarchar(50),
qd_no nvarchar(50),
qd_name nvarchar(500),
qd_dw nvarchar(50),
countitem nvarchar(50),
property nvarchar(10),
addstr nvarchar(100),
calcrule nvarchar(100),
express nvarchar(50),
fbName nvarchar(200)); ")
        End If


        If Not IsTableName("Proj_Calc_QD_XMT") Then
            cmdList.Add("create table Proj_Calc_QD_XMT(
ID int primary key identity,
PID int,
fx_No nvarchar(50),
tz_Na nvarchar(100),
tz_Nr nvarchar(300),
orderId int,
islook int default(0));")
        End If

        If Not IsTableName("Proj_Calc_QD_CalcDescription") Then
            cmdList.Add("create table Proj_Calc_QD_CalcDescription(
ID int primary key,
PID int,
fx_No nvarchar(50),
Nr nvarchar(300),
orderId int);")
        End If
        'pub_cpt_item_detail_auto 单构件清单自动套表过程中的 列表数据
        If Not IsTableName("pub_cpt_item_detail_auto") Then
            cmdList.Add("create table pub_cpt_item_detail_auto(
id int primary key,
PID int, 
parent_id nvarchar(50), 
qd_no nvarchar(50),
qd_name nvarchar(500),
qd_dw nvarchar(50),
countitem nvarchar(50),
property nvarchar(10),
addstr nvarchar(100),
calcrule nvarchar(100),
express nvarchar(50),
orderId int,
fbName nvarchar(200));")
        End If
        '单构件自动套表  计算结果
        If Not IsTableName("ins_compute_result_auto") Then
            cmdList.Add("create  table ins_compute_result_auto(
id int,
pid  int,
floorfrom int,
floorto int,
papername nvarchar(200),
cptclass nvarchar(30),
fno int,
fid int,
name nvarchar(500),
position nvarchar(200),
formula ntext,
result nvarchar(20),
pfid int,
orderid int,
remark nvarchar(500),
TQD nvarchar(50));")
        End If

        ' Shares the commit-or-report pattern of the other steps, but its message carries no
        ' version code.
        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("添加特征表失败", vbOKOnly, "提示")
            Return False
        End If
    End Function

    Public Function GetVersion() As Version
        Dim sql As String = "select top(1) Version from Proj_DataBase"
        mDb.SQLParameters.Clear()
        Dim ds As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(sql, ds, "获取工程数据库版本出错")
        Dim ver As New Version("0.0.0.0")
        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            dt = ds.Tables(0)
            Dim row As DataRow = dt.Rows(0)
            ' The stored text is parsed by System.Version. A value it cannot parse makes the
            ' constructor throw, and that exception is not caught here.
            ver = New Version(row("Version").ToString)
        End If
        Return ver
    End Function

    ''' <summary>
    ''' Builds the CREATE statement for a calculation-parameter table under the given name. Its
    ''' columns must stay in step with the column list in SQLInsertCalculPareamete, which fills the
    ''' table.
    ''' </summary>
    Private Function SQLCreatCalculPareameteTable(tableName As String) As String
        Dim sql = String.Format("CREATE TABLE [{0}]
(
   [SpecialtyName] NVARCHAR(20) NOT NULL,
   [CptName] NVARCHAR(20) NOT NULL,
   [RulesClassificationName] NVARCHAR(20) NOT NULL,
   [RulesAttributeName] NVARCHAR(100),
   [RulesAttributeValue] NVARCHAR(100),
   [AttributeName] NVARCHAR(100),
   [AttributeValue] NVARCHAR(100),
   [AliasAttributeValue] NVARCHAR(100),
   [Size] NVARCHAR(100),
   [RuleName] NVARCHAR(100),
   [IncreaseAndDecreaseValue] NVARCHAR(100),
   [Value] NVARCHAR(100),
   [Description] NVARCHAR(100),
   [ProvinceName] NVARCHAR(10) NOT NULL,
   [Year] INT NOT NULL,
   [Remark] NVARCHAR(100)
);", tableName)
        Return sql
    End Function

    ''' <summary>
    ''' Builds the CREATE statement for a computation-rules table. Its nine columns match the INSERT
    ''' built by SQLInsertCalculRules.
    ''' </summary>
    Private Function SQLCreatCalculRulesTable(tableName As String) As String
        Dim sql = String.Format("CREATE TABLE [{0}]
(
   [SpecialtyName] NVARCHAR(20) NOT NULL,
   [CptName] NVARCHAR(20) NOT NULL,
   [CalcuItem] NVARCHAR(100) NOT NULL,
   [IncreaseAndDecrease] NVARCHAR(200),
   [Value] NVARCHAR(100),
   [Description] NVARCHAR(100),
   [ProvinceName] NVARCHAR(10) NOT NULL,
   [Year] INT NOT NULL,
   [Remark] NVARCHAR(100)
);", tableName)
        Return sql
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal. Example: O'Brien
    ''' becomes O''Brien, which the database reads back as O'Brien.
    ''' </summary>
    Private Shared Function SqlText(value As Object) As String
        Return value.ToString.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Copies every row of the same-named table in the main database as one INSERT per row. It
    ''' returns an empty list when the main database lacks that table or the table has no rows.
    ''' </summary>
    Private Function SQLInsertCalculPareamete(tableName As String) As List(Of String)

        Dim sqlList As New List(Of String)
        If mMainDB.IsTableName(tableName) Then
            Dim dt As DataTable = mMainDB.ExecuteQuerySQL(String.Format("select * from {0}", tableName))
            For Each row As DataRow In dt.Rows
                ' {0} is the table name and {1} to {16} follow the sixteen listed columns in
                ' order. Every value, Year included, passes through SqlText and is wrapped in
                ' quotes.
                sqlList.Add(String.Format("INSERT INTO [{0}] ([SpecialtyName],[CptName],[RulesClassificationName],[RulesAttributeName],[RulesAttributeValue],[AttributeName],[AttributeValue],[AliasAttributeValue],[Size],[RuleName],[IncreaseAndDecreaseValue],[Value],[Description],[ProvinceName],[Year],[Remark])
VALUES('{1}','{2}','{3}','{4}','{5}','{6}','{7}','{8}','{9}','{10}','{11}','{12}','{13}','{14}','{15}','{16}');", tableName, SqlText(row("SpecialtyName")), SqlText(row("CptName")), SqlText(row("RulesClassificationName")), SqlText(row("RulesAttributeName")), SqlText(row("RulesAttributeValue")), SqlText(row("AttributeName")), SqlText(row("AttributeValue")), SqlText(row("AliasAttributeValue")), SqlText(row("Size")), SqlText(row("RuleName")), SqlText(row("IncreaseAndDecreaseValue")), SqlText(row("Value")), SqlText(row("Description")), SqlText(row("ProvinceName")), SqlText(row("Year")), SqlText(row("Remark"))))
            Next
        End If

        Return sqlList
    End Function

    ''' <summary>
    ''' Works the same way as SQLInsertCalculPareamete, but for the nine-column rules tables. {1} to
    ''' {9} map to the listed columns in order.
    ''' </summary>
    Private Function SQLInsertCalculRules(tableName As String) As List(Of String)
        Dim sqlList As New List(Of String)
        If mMainDB.IsTableName(tableName) Then
            Dim dt As DataTable = mMainDB.ExecuteQuerySQL(String.Format("select *  from {0}", tableName))
            For Each row As DataRow In dt.Rows
                sqlList.Add(String.Format("INSERT INTO [{0}] ([SpecialtyName],[CptName],[CalcuItem],[IncreaseAndDecrease],[Value],[Description],[ProvinceName],[Year],[Remark])
            VALUES('{1}','{2}','{3}','{4}','{5}','{6}','{7}','{8}','{9}');", tableName, SqlText(row("SpecialtyName")), SqlText(row("CptName")), SqlText(row("CalcuItem")), SqlText(row("IncreaseAndDecrease")), SqlText(row("Value")), SqlText(row("Description")), SqlText(row("ProvinceName")), SqlText(row("Year")), SqlText(row("Remark"))))
            Next
        End If
        Return sqlList
    End Function
    ''' <summary>
    ''' 规则升级
    ''' </summary>
    ''' <returns></returns>
    Private Function UpdateTableCompuationRules() As Boolean
        ' This step copies rows from the main database, so without it the step fails and
        ' CheckUpdate stops at 2.0.0.0.
        If mMainDB Is Nothing Then
            Return False
        End If
        Dim cmdLists As New List(Of String)
        '创建计算参数列表
        '1.清空表 计算参数表 quota bill   然后插入载入数据
        '2.创建计算规则表 quota bill 
        If mDb.IsTableName("Az_CalculationParameters_Bill") Then
            cmdLists.Add("DELETE FROM Az_CalculationParameters_Bill;")
        Else
            cmdLists.Add(SQLCreatCalculPareameteTable("Az_CalculationParameters_Bill"))
        End If

        If mDb.IsTableName("Az_CalculationParameters_Quota") Then
            cmdLists.Add("DELETE FROM Az_CalculationParameters_Quota;")
        Else
            cmdLists.Add(SQLCreatCalculPareameteTable("Az_CalculationParameters_Quota"))
        End If

        If mDb.IsTableName("Az_ComputationRules_Bill") Then
            cmdLists.Add("DELETE FROM Az_ComputationRules_Bill;")
        Else
            cmdLists.Add(SQLCreatCalculRulesTable("Az_ComputationRules_Bill"))
        End If

        If mDb.IsTableName("Az_ComputationRules_Quota") Then
            cmdLists.Add("DELETE FROM Az_ComputationRules_Quota;")
        Else
            cmdLists.Add(SQLCreatCalculRulesTable("Az_ComputationRules_Quota"))
        End If

        ' The inserts come after all four clear-or-create statements, so every target table is
        ' ready before the first row arrives.
        cmdLists.AddRange(SQLInsertCalculPareamete("Az_CalculationParameters_Bill"))
        cmdLists.AddRange(SQLInsertCalculPareamete("Az_CalculationParameters_Quota"))
        cmdLists.AddRange(SQLInsertCalculRules("Az_ComputationRules_Bill"))
        cmdLists.AddRange(SQLInsertCalculRules("Az_ComputationRules_Quota"))
        If SqlCEClass.TransactionSql(mDb, cmdLists) Then
            Return True
        Else
            MsgBox("升级计算规则参数表失败", vbOKOnly, "提示")
            Return False
        End If
    End Function

    ''' <summary>
    ''' The two column widenings are queued every time this step runs. Only the new CptTypeName
    ''' column is checked for first.
    ''' </summary>
    Private Function UpdateTableAz_Calc_SingleCpt() As Boolean
        Dim cmdList As New List(Of String)

        ' Widens CptName to nvarchar(500) and Formula to nvarchar(4000) on the existing
        ' single-component calculation table.
        cmdList.Add("alter table Az_Calc_SingleCpt ALTER COLUMN  CptName nvarchar(500); ")
        cmdList.Add("alter table Az_Calc_SingleCpt ALTER COLUMN  Formula nvarchar(4000); ")

        If Not IsColumnName("Az_Calc_SingleCpt", "CptTypeName") Then '表升级修改字段 
            'Az_Calc_SingleCpt增加字段
            cmdList.Add("alter table Az_Calc_SingleCpt ADD CptTypeName  nvarchar(500); ")
        End If

        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("升级单构件计算表失败", vbOKOnly, "提示")
            Return False
        End If
    End Function

    ''' <summary>
    ''' 新增清单定额表
    ''' </summary>
    ''' <returns></returns>
    Private Function UpdateTable_2100() As Boolean
        ' Creates the five bill and quota catalogue tables, each only when missing. The step
        ' inserts no data.
        Dim cmdList As New List(Of String)
        If Not IsTableName("QD_ML") Then
            cmdList.Add("CREATE TABLE [QD_ML](
   [ID] BIGINT,
   [PID] BIGINT,
   [BH] NVARCHAR(50),
   [MC] NVARCHAR(100),
   [LevelID] NVARCHAR(500),
   [TZNR] NVARCHAR(500)); ")
        End If
        If Not IsTableName("QD_XM") Then
            cmdList.Add("CREATE TABLE [QD_XM](
   [ID] BIGINT,
   [ZJID] BIGINT,
   [XMBH] NVARCHAR(50),
   [XMMC] NVARCHAR(150),
   [GZNR] NVARCHAR(700),
   [DW] NVARCHAR(10),
   [LevelID] NVARCHAR(500),
   [TZNR] NVARCHAR(500));")
        End If
        If Not IsTableName("QD_XMTZ") Then
            cmdList.Add("CREATE TABLE [QD_XMTZ](
   [ID] BIGINT,
   [XH] BIGINT,
   [XMTZ] NVARCHAR(200),
   [DICT_ID] BIGINT,
   [TZNR] NVARCHAR(500));")
        End If
        If Not IsTableName("DE_ML") Then
            cmdList.Add("CREATE TABLE [DE_ML](
   [ID] INT,
   [PID] INT,
   [MC] NVARCHAR(200),
   [LevelID] NVARCHAR(500));")
        End If

        If Not IsTableName("DE_XM") Then
            cmdList.Add("CREATE TABLE [DE_XM](
   [ID] INT,
   [BH] NVARCHAR(50),
   [MC] NVARCHAR(200),
   [DW] NVARCHAR(10),
   [LevelID] NVARCHAR(500),
   [ReplaceFormat] NVARCHAR(40),
   [RgxID] INT);")
        End If

        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("添加清单定额失败", vbOKOnly, "提示")
            Return False
        End If
    End Function

    Private Function UpdateTable_2111() As Boolean
        If mMainDB Is Nothing Then
            Return False
        End If
        Dim cmdList As New List(Of String)
        ' A missing table is created, and an existing one is emptied, so the INSERTs that follow
        ' replace any earlier copy.
        If Not IsTableName("Az_CalculationProjectOutput_Bill") Then
            cmdList.Add(SQLCreateCalculProjectOutputTable("Az_CalculationProjectOutput_Bill"))
        Else
            cmdList.Add("DELETE FROM Az_CalculationProjectOutput_Bill;")
        End If
        If Not IsTableName("Az_CalculationProjectOutput_Quota") Then
            cmdList.Add(SQLCreateCalculProjectOutputTable("Az_CalculationProjectOutput_Quota"))
        Else
            cmdList.Add("DELETE FROM Az_CalculationProjectOutput_Quota;")
        End If

        cmdList.AddRange(SQLInsertCalculProjectOutput("Az_CalculationProjectOutput_Bill"))
        cmdList.AddRange(SQLInsertCalculProjectOutput("Az_CalculationProjectOutput_Quota"))
        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("升级数据库 项目输出失败", vbOKOnly, "提示")
            Return False
        End If
    End Function

    ''' <summary>
    ''' One INSERT per main-database row, with {1} to {12} following the listed columns. Reading the
    ''' value with row("Fjcc") finds the fjcc column because DataRow name lookups ignore case when
    ''' the name is unambiguous.
    ''' </summary>
    Private Function SQLInsertCalculProjectOutput(tableName As String) As List(Of String)

        Dim sqlList As New List(Of String)
        If mMainDB.IsTableName(tableName) Then
            Dim dt As DataTable = mMainDB.ExecuteQuerySQL(String.Format("select *  from {0}", tableName))
            For Each row As DataRow In dt.Rows
                sqlList.Add(String.Format("INSERT INTO [{0}] ([SpecialtyName],[CptName],[ProjectCode],[ProjectName],[Dw],[CalcuItem],[Description],[fjcc],[ProvinceName],[Year],[Remark],[orderId])
            VALUES('{1}','{2}','{3}','{4}','{5}','{6}','{7}','{8}','{9}','{10}','{11}','{12}');", tableName, SqlText(row("SpecialtyName")), SqlText(row("CptName")), SqlText(row("ProjectCode")), SqlText(row("ProjectName")), SqlText(row("Dw")), SqlText(row("CalcuItem")), SqlText(row("Description")), SqlText(row("Fjcc")), SqlText(row("ProvinceName")), SqlText(row("Year")), SqlText(row("Remark")), SqlText(row("orderId"))))
            Next
        End If
        Return sqlList
    End Function
    ''' <summary>
    ''' Builds the CREATE statement for a project-output table. Its column list matches
    ''' SQLInsertCalculProjectOutput and the Proj_CalculationProjectOutput tables created in
    ''' 2.1.4.0.
    ''' </summary>
    Private Function SQLCreateCalculProjectOutputTable(tableName As String) As String
        Dim sql = String.Format("CREATE TABLE [{0}]
(
   [SpecialtyName] NVARCHAR(20) NOT NULL,
   [CptName] NVARCHAR(20) NOT NULL,
   [ProjectCode] NVARCHAR(20),
   [ProjectName] NVARCHAR(200),
   [Dw] NVARCHAR(10),
   [CalcuItem] NVARCHAR(100),
   [Description] NVARCHAR(100),
   [fjcc] NVARCHAR(200),
   [ProvinceName] NVARCHAR(10) NOT NULL,
   [Year] INT NOT NULL,
   [Remark] NVARCHAR(100),
   [orderId] INT DEFAULT (1)   
);  ", tableName)
        Return sql
    End Function

    Private Function UpdateTable_2120() As Boolean
        If mMainDB Is Nothing Then
            Return False
        End If
        Dim cmdList As New List(Of String)
        If Not IsTableName("ins_userdefine_report_character") Then
            cmdList.Add(SQLCreateReport_character("ins_userdefine_report_character"))
        End If
        If Not IsTableName("sys_userdefine_report_character") Then
            cmdList.Add(SQLCreateReport_character("sys_userdefine_report_character"))
        End If
        If Not IsTableName("ins_userdefine_report_countitem") Then
            cmdList.Add(SQLCreateReport_countitem("ins_userdefine_report_countitem"))
        End If
        If Not IsTableName("sys_userdefine_report_countitem") Then
            cmdList.Add(SQLCreateReport_countitem("sys_userdefine_report_countitem"))
        End If
        If Not IsTableName("ins_compute_zdy_result") Then
            cmdList.Add(SQLCreate_compute_zdy_result("ins_compute_zdy_result"))
        End If
        If Not IsTableName("ins_compute_zdy_qd_result") Then
            cmdList.Add(SQLCreate_compute_zdy_result("ins_compute_zdy_qd_result"))
        End If
        ' Rows are queued for the ins_ and sys_ variants alike. Each copy reads the same-named
        ' table in the main database and yields nothing when that table is absent there.
        cmdList.AddRange(SQLInsertReport_countitem_Data("ins_userdefine_report_countitem"))
        cmdList.AddRange(SQLInsertReport_countitem_Data("sys_userdefine_report_countitem"))
        cmdList.AddRange(SQLInsertUserdefine_report_character("ins_userdefine_report_character"))
        cmdList.AddRange(SQLInsertUserdefine_report_character("sys_userdefine_report_character"))
        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("升级数据库 新增自定义报表失败", vbOKOnly, "提示")
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds the CREATE statement for a custom result table. The layout is shared by
    ''' ins_compute_zdy_result and ins_compute_zdy_qd_result.
    ''' </summary>
    Private Function SQLCreate_compute_zdy_result(tableName As String) As String
        Dim sql = String.Format("CREATE TABLE [{0}]
(
   [id] INT,
   [pid] INT,
   [floorfrom] INT,
   [floorto] INT,
   [papername] NVARCHAR(200),
   [specName] NVARCHAR(200),
   [cptclass] NVARCHAR(30),
   [fno] INT,
   [fid] INT,
   [name] NVARCHAR(500),
   [position] NVARCHAR(200),
   [formula] NTEXT,
   [result] NVARCHAR(20),
   [pfid] INT,
   [orderid] INT,
   [remark] NVARCHAR(500),
   [TQD] NVARCHAR(50),
   [characteristics] NTEXT
);  ", tableName)
        Return sql
    End Function


    ''' <summary>
    ''' Copies report-character rows from the main database. Numeric columns go into the VALUES list
    ''' without quotes and text columns inside quotes.
    ''' </summary>
    Private Function SQLInsertUserdefine_report_character(tableName As String) As List(Of String)

        Dim sqlList As New List(Of String)
        If mMainDB.IsTableName(tableName) Then
            Dim dt As DataTable = mMainDB.ExecuteQuerySQL(String.Format("select * from {0}", tableName))
            For Each row As DataRow In dt.Rows
                ' Placeholders 1, 5 to 10, 13, 16 and 17 are unquoted numbers, and 2 to 4, 11, 12,
                ' 14 and 15 are quoted text. Moving a column between these groups means changing
                ' its quotes too.
                Dim sql = String.Format("insert into {0}([id],[specName] ,[typename],[characterName],[orderIndex],[state],[isTotal],[totalIndex],[ascending]
,[isFilter],[filterSymbol],[filterValue],[isParameter],[parameterValue],[parameterUnit],[isUnion],[totalMode])
values({1},'{2}','{3}','{4}',{5},{6},{7},{8},{9}
,{10},'{11}','{12}',{13},'{14}','{15}',{16},{17});", tableName, SqlText(row("id")), SqlText(row("specName")), SqlText(row("typename")), SqlText(row("characterName")), SqlText(row("orderIndex")), SqlText(row("state")), SqlText(row("isTotal")), SqlText(row("totalIndex")), SqlText(row("ascending")), SqlText(row("isFilter")), SqlText(row("filterSymbol")), SqlText(row("filterValue")), SqlText(row("isParameter")), SqlText(row("parameterValue")), SqlText(row("parameterUnit")), SqlText(row("isUnion")), SqlText(row("totalMode")))
                sqlList.Add(sql)
            Next
        End If

        Return sqlList
    End Function
    ''' <summary>
    ''' Copies count-item rows from the main database. id, orderIndex and state go in unquoted,
    ''' while specName, typename and countItem are quoted.
    ''' </summary>
    Private Function SQLInsertReport_countitem_Data(tableName As String) As List(Of String)
        Dim sqlList As New List(Of String)
        If mMainDB.IsTableName(tableName) Then
            Dim dt As DataTable = mMainDB.ExecuteQuerySQL(String.Format("select * from {0}", tableName))
            For Each row As DataRow In dt.Rows
                sqlList.Add(String.Format("INSERT INTO [{0}] ([id],[specName],[typename],[countItem],[orderIndex],[state])
VALUES({1},'{2}','{3}','{4}',{5},{6});", tableName, SqlText(row("id")), SqlText(row("specName")), SqlText(row("typename")), SqlText(row("countItem")), SqlText(row("orderIndex")), SqlText(row("state"))))
            Next
        End If

        Return sqlList
    End Function
    ''' <summary>
    ''' Builds the CREATE statement for a report-character table. Its seventeen columns are the ones
    ''' SQLInsertUserdefine_report_character fills.
    ''' </summary>
    Private Function SQLCreateReport_character(tableName As String) As String
        Dim sql = String.Format("CREATE TABLE [{0}]
(
   [id] INT,
   [specName] NVARCHAR(200),
   [typename] NVARCHAR(200),
   [characterName] NVARCHAR(500),
   [orderIndex] INT,
   [state] INT,
   [isTotal] INT,
   [totalIndex] INT,
   [ascending] INT,
   [isFilter] INT,
   [filterSymbol] NVARCHAR(100),
   [filterValue] NVARCHAR(300),
   [isParameter] INT,
   [parameterValue] NVARCHAR(100),
   [parameterUnit] NVARCHAR(100),
   [isUnion] INT,
   [totalMode] INT
);  ", tableName)
        Return sql
    End Function
    ''' <summary>
    ''' Builds the CREATE statement for a count-item table. Its six columns are the ones
    ''' SQLInsertReport_countitem_Data fills.
    ''' </summary>
    Private Function SQLCreateReport_countitem(tableName As String) As String
        Dim sql = String.Format("CREATE TABLE [{0}]
(
   [id] INT,
   [specName] NVARCHAR(200),
   [typename] NVARCHAR(200),
   [countItem] NVARCHAR(200),
   [orderIndex] INT,
   [state] INT
);  ", tableName)
        Return sql
    End Function

    ''' <summary>
    ''' Creates the bill unit-price table when it is missing. If the table already exists, the list
    ''' stays empty.
    ''' </summary>
    Private Function UpdateTable_2130() As Boolean
        Dim cmdList As New List(Of String)
        If Not IsTableName("Proj_Calc_QD_UnitPrice") Then
            cmdList.Add("CREATE TABLE [Proj_Calc_QD_UnitPrice]
(
   [fx_No] NVARCHAR(50),
   [unitPrice] float,
   [excelName] NVARCHAR(300),
   [orderId] INT
); ")
        End If

        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("添加清单单价表失败", vbOKOnly, "提示")
            Return False
        End If
    End Function

    Private Function UpdateTable_2140()
        Dim cmdList As New List(Of String)


        If Not IsTableName("Proj_CalculationProjectOutput_Bill") Then
            cmdList.Add(
            "CREATE TABLE [Proj_CalculationProjectOutput_Bill]
(
   [SpecialtyName] NVARCHAR(20) NOT NULL,
   [CptName] NVARCHAR(20) NOT NULL,
   [ProjectCode] NVARCHAR(20),
   [ProjectName] NVARCHAR(200),
   [Dw] NVARCHAR(10),
   [CalcuItem] NVARCHAR(100),
   [Description] NVARCHAR(100),
   [fjcc] NVARCHAR(200),
   [ProvinceName] NVARCHAR(10) NOT NULL,
   [Year] INT NOT NULL,
   [Remark] NVARCHAR(100),
   [orderId] INT DEFAULT (1)     
);")
        End If

        If Not IsTableName("Proj_CalculationProjectOutput_Quota") Then
            cmdList.Add(
                "CREATE TABLE [Proj_CalculationProjectOutput_Quota]
(
   [SpecialtyName] NVARCHAR(20) NOT NULL,
   [CptName] NVARCHAR(20) NOT NULL,
   [ProjectCode] NVARCHAR(20),
   [ProjectName] NVARCHAR(200),
   [Dw] NVARCHAR(10),
   [CalcuItem] NVARCHAR(100),
   [Description] NVARCHAR(100),
   [fjcc] NVARCHAR(200),
   [ProvinceName] NVARCHAR(10) NOT NULL,
   [Year] INT NOT NULL,
   [Remark] NVARCHAR(100),
   [orderId] INT DEFAULT (1)     
);"
            )
        End If

        If Not IsTableName("Proj_AllCalc_Bill_Result") Then
            cmdList.Add(
"CREATE TABLE [Proj_AllCalc_Bill_Result]
(   
   [Id] INT,
   [Floorfrom] INT,
   [Floorto] INT,
   [SpecialtyName] NVARCHAR(10),
   [CptClass] NVARCHAR(30),
   [Fid] INT,--构件ID   
   [ProjectName]  NVARCHAR(200),
   [CalcuItem]   NVARCHAR(100),
   [CptName] NVARCHAR(500),
   [Position] NVARCHAR(200),
   [Formula] NTEXT,
   [Result] NVARCHAR(20),
   [PropertyHashId] INT,
   [Orderid] INT,
   [IsHandAdd] bit,
   [Remark] NTEXT
);"
                )
        End If

        If Not IsTableName("Proj_AllCalc_Quota_Result") Then
            cmdList.Add(
"CREATE TABLE [Proj_AllCalc_Quota_Result]
(
   [Id] INT,
   [Floorfrom] INT,
   [Floorto] INT,
   [SpecialtyName] NVARCHAR(10),
   [CptClass] NVARCHAR(30),
   [Fid] INT,--构件ID   
   [ProjectName]  NVARCHAR(200),
   [CalcuItem]   NVARCHAR(100),
   [CptName] NVARCHAR(500),
   [Position] NVARCHAR(200),
   [Formula] NTEXT,
   [Result] NVARCHAR(20),
   [PropertyHashId] INT,
   [Orderid] INT,
   [IsHandAdd] bit,
   [Remark] NTEXT
);"
                )
        End If
        If Not IsTableName("Proj_Property") Then
            cmdList.Add("Create table Proj_Property
(
	hasdId int,
	proName NVARCHAR(200),
	proValue NVARCHAR(200)
);")
        End If

        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("升级特征表失败", vbOKOnly, "提示")
            Return False
        End If
    End Function

    Private Function UpdateTable_2141()
        Dim cmdList As New List(Of String)

        If Not IsTableName("Proj_PropertyStr") Then
            cmdList.Add("Create table Proj_PropertyStr
(
	hasdId int,	
	ValueStr NVARCHAR(2000)
);")
        End If
        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("升级特征属性表失败", vbOKOnly, "提示")
            Return False
        End If
    End Function

    ''' <summary>
    ''' 添加 清单定额表
    ''' </summary>
    ''' <returns></returns>
    Private Function UpdateTable_2150()
        ' Creates the bill and quota library tables and the automatic matching tables, then fills
        ' them through ProjDBOperation once the tables exist.
        Dim cmdList As New List(Of String)
        If Not IsTableName("sys_dek") Then
            cmdList.Add("CREATE TABLE [sys_dek]
(
   [chapter_no] INT,
   [chapter] NVARCHAR(50),
   [sector_no] INT,
   [sector] NVARCHAR(50),
   [item_no] INT,
   [item] NVARCHAR(50),
   [item_id] INT,
   [de_id] NVARCHAR(20),
   [de_no] NVARCHAR(50),
   [de_na] NVARCHAR(100),
   [de_dw] NVARCHAR(50),
   [de_sx] NVARCHAR(100),
   [isLock] INT
);
")
        End If
        If Not IsTableName("sys_deml") Then
            cmdList.Add("CREATE TABLE [sys_deml]
(
   [id] INT,
   [pid] INT,
   [mc] NVARCHAR(50),
   [pidstr] NVARCHAR(100)
);
")

        End If
        If Not IsTableName("sys_qdk") Then
            cmdList.Add("CREATE TABLE [sys_qdk]
(
   [qd_id] INT,
   [zy_no] NVARCHAR(10),
   [zy_na] NVARCHAR(50),
   [fb_no] NVARCHAR(10),
   [fb_na] NVARCHAR(50),
   [qd_no] NVARCHAR(50),
   [qd_na] NVARCHAR(50),
   [dw] NVARCHAR(50),
   [qd_sx] NVARCHAR(50),
   [IsLock] INT
);
")

        End If
        If Not IsTableName("sys_qdml") Then
            cmdList.Add("CREATE TABLE [sys_qdml]
(
   [id] INT,
   [pid] INT,
   [mc] NVARCHAR(50),
   [pidstr] NVARCHAR(30)
);")

        End If
        If Not IsTableName("sys_qd_xmtz") Then
            cmdList.Add("CREATE TABLE [sys_qd_xmtz]
(
   [fx_no] NVARCHAR(50),
   [tz_bm] INT,
   [tz_na] NVARCHAR(100),
   [nr_bm] INT,
   [tz_nr] NVARCHAR(1000),
   [tz_id] INT
);
")

        End If
        If Not IsTableName("pub_calc_template_Az") Then
            cmdList.Add("create table pub_calc_template_Az(id int,pid int,name nvarchar(500),ruleValue ntext,orderid int);")
        End If
        ' Seed rows are queued only together with the CREATE, so an existing pub_fb_Az keeps its
        ' own rows.
        If Not IsTableName("pub_fb_Az") Then
            cmdList.Add("create table pub_fb_Az(id int,name nvarchar(200),orderid int);")
            cmdList.Add(" insert into pub_fb_Az values(1,'电气',1);")
            cmdList.Add(" insert into pub_fb_Az values(2,'水暖',2);")
            cmdList.Add(" insert into pub_fb_Az values(3,'通风空调',3);")

        End If
        If Not IsTableName("pub_qdk_Az") Then
            cmdList.Add("create table pub_qdk_Az(pid int,qd_id int,is_cs int,zy_no nvarchar(10),zy_na nvarchar(50),fb_no nvarchar(10),fb_na nvarchar(50),qd_no nvarchar(100),qd_na nvarchar(200),dw nvarchar(10),qd_sx nvarchar(50),orderid int);")
        End If
        If Not IsTableName("pub_dek_Az") Then
            cmdList.Add("create table pub_dek_Az(fx_no nvarchar(50),chapter_no int,chapter nvarchar(50),sector_no int,sector nvarchar(50),item_no int,item nvarchar(500),item_id int,de_id nvarchar(100),de_no nvarchar(100),de_na nvarchar(200),de_dw nvarchar(50),de_sx nvarchar(100),orderid int);")
        End If
        If Not IsTableName("sys_calc_template_Az") Then
            cmdList.Add("create table sys_calc_template_Az(id int,pid int,name nvarchar(500),ruleValue ntext,orderid int);")
        End If
        If Not IsTableName("sys_zdy_template_detail_Az") Then
            cmdList.Add("create table sys_zdy_template_detail_Az(pid int,classid int,id int,parent_id nvarchar(50),qd_no nvarchar(200),qd_name nvarchar(500),qd_dw nvarchar(100),countitem nvarchar(100),property nvarchar(100),addstr nvarchar(200),calcrule nvarchar(100),express nvarchar(100));")
        End If
        If Not IsTableName("sys_qd_xmtz2_Az") Then
            cmdList.Add("create table sys_qd_xmtz2_Az(fx_no nvarchar(100),tz_id int,tz_na nvarchar(200),tz_nr nvarchar(1000),orderid int,islook int);")
        End If

        If Not IsTableName("sys_zdy_template_detail_add_AZ") Then
            cmdList.Add("create table sys_zdy_template_detail_add_AZ(pid int,id int,name nvarchar(50),value nvarchar(50));")
        End If
        If Not IsTableName("pub_cpt_count_Az") Then
            cmdList.Add("create table pub_cpt_count_Az(pid int,id int,name nvarchar(500),condition int);")

        End If
        If Not IsTableName("pub_cpt_count_proper_Az") Then
            cmdList.Add("CREATE TABLE pub_cpt_count_proper_Az(id int ,pid int,Unit nvarchar(100),isAddfloor int,keyWord nvarchar(100));")
        End If
        If Not IsTableName("pub_qd_rule_Az") Then
            cmdList.Add("create table pub_qd_rule_Az (qd_no nvarchar(100),ruleValue ntext);")
        End If
        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            ' The imports run only after the transaction has succeeded, because they need the new
            ' tables. The step reports True once the calls return, and their outcome does not
            ' change that result.
            Dim dbOperation As New ProjDBOperation(mDb)
            dbOperation.ImportCurrentQDData()
            dbOperation.ImportCurrentDEData()
            dbOperation.AddInitData_pub_cpt_count_Az()
            Return True
        Else
            MsgBox("升级清单定额自动套表失败", vbOKOnly, "提示")
            Return False
        End If
    End Function
    ''' <summary>
    ''' Creates the component calculation-result table and the component item-detail table when
    ''' missing.
    ''' </summary>
    Private Function UpdateTable_2152()
        Dim cmdList As New List(Of String)

        If Not IsTableName("ins_compute_result") Then
            cmdList.Add("CREATE TABLE [ins_compute_result]
(
   [id] INT,
   [pid] INT,
   [floorfrom] INT,
   [floorto] INT,
   [papername] NVARCHAR(200),
   [cptclass] NVARCHAR(30),
   [fno] INT,
   [fid] INT,
   [name] NVARCHAR(500),
   [position] NVARCHAR(200),
   [formula] NTEXT,
   [result] NVARCHAR(20),
   [pfid] INT,
   [orderid] INT,
   [remark] NTEXT,
   [TQD] NVARCHAR(50)
);")
        End If

        If Not IsTableName("pub_cpt_item_detail") Then
            cmdList.Add("CREATE TABLE [pub_cpt_item_detail]
(
   [id] INT,
   [pid] INT,
   [parent_id] NVARCHAR(50),
   [qd_no] NVARCHAR(50),
   [qd_name] NVARCHAR(100),
   [qd_dw] NVARCHAR(50),
   [countitem] NVARCHAR(50),
   [property] NVARCHAR(10),
   [addstr] NVARCHAR(100),
   [calcrule] NVARCHAR(100),
   [express] NVARCHAR(50),
   [orderId] INT
);")
        End If
        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("升级清单定额自动套表失败", vbOKOnly, "提示")
            Return False
        End If
    End Function

    Private Function UpdateTable_2153()
        Dim cmdList As New List(Of String)
        ' Creates the clear-height report table when it is missing.
        If Not IsTableName("Proj_ClearHeightReport") Then
            cmdList.Add("create table Proj_ClearHeightReport(Name NVARCHAR(50),ID NVARCHAR(50) ,ElementFrom NVARCHAR(50),ClearHeight NVARCHAR(50) ,ClearHeightExpectation NVARCHAR(50),AdjusemengtValue NVARCHAR(50),ReginName NVARCHAR(50),ComponentType NVARCHAR(50),ComponentType1 NVARCHAR(50),ComponentType2 NVARCHAR(50),ComponentType3 NVARCHAR(50),ComponentType4 NVARCHAR(50))")
        End If
        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("升级净高分析报表失败", vbOKOnly, "提示")
            Return False
        End If
    End Function

    ''' <summary>
    ''' 添加 计算计价方式表
    ''' </summary>
    ''' <returns></returns>
    Private Function UpdateTable_2154()
        ' Creates the bill calculation and pricing-mode table when it is missing.
        Dim cmdList As New List(Of String)
        If Not IsTableName("Proj_Calc_QD_CalcMode") Then
            cmdList.Add("CREATE TABLE [Proj_Calc_QD_CalcMode]
(
   [ID] int,
   [fx_No] NVARCHAR(50),
   [calcmode] NVARCHAR(100),
   [jjmode] NVARCHAR(100),
   [orderId] int
);
")

        End If
        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("计算计价方式表失败", vbOKOnly, "提示")
            Return False
        End If
    End Function


    ''' <summary>
    ''' Creates two parameter tables if missing, then adds three columns to each result table that
    ''' exists.
    ''' </summary>
    Private Function UpdateTable_2155()
        Dim cmdList As New List(Of String)

        If Not IsTableName("sys_zdy_template_detail_add_AZ") Then
            cmdList.Add("create table sys_zdy_template_detail_add_AZ(pid int,id int ,name nvarchar(200),value nvarchar(200));")

        End If
        If Not IsTableName("pub_cpt_addparam_AZ") Then
            cmdList.Add("create table pub_cpt_addparam_AZ(pid int,id int,name nvarchar(200),value nvarchar(200),typedictid int,checkneed int);")

        End If

        ' These ADD COLUMN statements depend only on the table existing; there is no column check.
        ' Each new column gets a default: an empty string for the two text columns and 'False' for
        ' the bit column.
        If IsTableName("Proj_AllCalc_Bill_Result") Then
            cmdList.Add("alter table Proj_AllCalc_Bill_Result add UniqueId nvarchar(50) default '';")
            cmdList.Add("alter table Proj_AllCalc_Bill_Result add RevitDocName nvarchar(500) default '';")
            cmdList.Add("alter table Proj_AllCalc_Bill_Result add IsRevitLineDoc bit default 'False';")
        End If
        If IsTableName("Proj_AllCalc_Quota_Result") Then
            cmdList.Add("alter table Proj_AllCalc_Quota_Result add UniqueId nvarchar(50) default '';")
            cmdList.Add("alter table Proj_AllCalc_Quota_Result add RevitDocName nvarchar(500) default '';")
            cmdList.Add("alter table Proj_AllCalc_Quota_Result add IsRevitLineDoc bit default 'False';")
        End If
        If IsTableName("ins_compute_result_auto") Then
            cmdList.Add("alter table ins_compute_result_auto add UniqueId nvarchar(50) default '';")
            cmdList.Add("alter table ins_compute_result_auto add RevitDocName nvarchar(500) default '';")
            cmdList.Add("alter table ins_compute_result_auto add IsRevitLineDoc bit default 'False';")
        End If
        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("计算结果表升级字段失败", vbOKOnly, "提示")
            Return False
        End If
    End Function
    ''' <summary>
    ''' Repeats the pub_cpt_addparam_AZ creation from 2.1.5.5. The existence check makes it a no-op
    ''' when that step already created the table.
    ''' </summary>
    Private Function UpdateTable_2156()
        Dim cmdList As New List(Of String)
        If Not IsTableName("pub_cpt_addparam_AZ") Then
            cmdList.Add("create table pub_cpt_addparam_AZ(pid int,id int,name nvarchar(200),value nvarchar(200),typedictid int,checkneed int);")
        End If
        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("计算结果表升级字段失败", vbOKOnly, "提示")
            Return False
        End If
    End Function
    Private Function UpdateTable_2151()
        Dim cmdList As New List(Of String)
        ' The seed rows are queued only together with the CREATE, so colour settings already
        ' stored in an existing table are left alone.
        If Not IsTableName("Proj_ClearColorSeting") Then
            cmdList.Add("create table Proj_ClearColorSeting(heightmin float,heightmax float ,Fillcolor int,Fillstyle nvarchar(100))")
            ' Rows cover consecutive height bands from 0 to 6000, each starting where the previous
            ' one ends (0–2000, 2000–2200, …, 5500–6000), with an integer fill value and a style
            ' per band.
            cmdList.Add(" insert into Proj_ClearColorSeting values(0,2000,-2949120,'实体填充')")
            cmdList.Add(" insert into Proj_ClearColorSeting values(2000,2200,-564224,'实体填充')")
            cmdList.Add(" insert into Proj_ClearColorSeting values(2200,2400,-4622868,'实体填充')")
            cmdList.Add(" insert into Proj_ClearColorSeting values(2400,2800,-10062343,'实体填充')")
            cmdList.Add(" insert into Proj_ClearColorSeting values(2800,3000,-14164238,'实体填充')")
            cmdList.Add(" insert into Proj_ClearColorSeting values(3000,3500,-8983552,'实体填充')")
            cmdList.Add(" insert into Proj_ClearColorSeting values(3500,4000,-79514,'实体填充')")
            cmdList.Add(" insert into Proj_ClearColorSeting values(4000,4500,-351254,'实体填充')")
            cmdList.Add(" insert into Proj_ClearColorSeting values(4500,5000,-11575000,'实体填充')")
            cmdList.Add(" insert into Proj_ClearColorSeting values(5000,5500,-13213550,'实体填充')")
            cmdList.Add(" insert into Proj_ClearColorSeting values(5500,6000,-3745296,'实体填充')")
        End If
        If SqlCEClass.TransactionSql(mDb, cmdList) Then
            Return True
        Else
            MsgBox("升级净高分析构件类型颜色表失败", vbOKOnly, "提示")
            Return False
        End If
    End Function
    ''' <summary>
    ''' Changes the remark column of ins_compute_result_auto to ntext, so longer remarks fit. The
    ''' statement is queued only when that table exists.
    ''' </summary>
    Private Function UpdateTable_2132() As Boolean
        Dim cmdList As New List(Of String)
        If IsTableName("ins_compute_result_auto") Then
            cmdList.Add("alter table ins_compute_result_auto alter column remark ntext")
            If SqlCEClass.TransactionSql(mDb, cmdList) Then
                Return True
            Else
                MsgBox("修改自动套表升级remark最大值失败", vbOKOnly, "提示")
                Return False
            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' Looks the name up in INFORMATION_SCHEMA.TABLES. A failed query also returns False, so
    ''' callers treat it the same as a missing table.
    ''' </summary>
    Public Function IsTableName(tableName As String) As Boolean
        Dim ds As New DataSet
        Dim sql As String = "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = ?"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(tableName)
        If Not mDb.QueryInterfacePara(sql, ds, "查询数据库表名失败") Then
            Return False
        End If
        ' Any matching row counts as present.
        Return ds.Tables(0).Rows.Count > 0
    End Function

    ''' <summary>
    ''' Looks the table and column up in INFORMATION_SCHEMA.COLUMNS. The two positional parameters
    ''' must be added in the same order as the two placeholders, table first and then column.
    ''' </summary>
    Public Function IsColumnName(tableName As String, columnName As String) As Boolean
        Dim ds As New DataSet
        Dim sql As String = "select * from information_schema.columns where table_name=? and column_name =?  "
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(tableName)
        mDb.SQLParameters.Add(columnName)
        ' A failed query returns False, which callers read as a missing column.
        If Not mDb.QueryInterfacePara(sql, ds, "查询数据库字段失败") Then
            Return False
        End If
        Return ds.Tables(0).Rows.Count > 0
    End Function
    ''' <summary>
    ''' Steps return Object so that both the lambdas and the AddressOf-bound functions without an As
    ''' clause fit. CheckUpdate reads the result as a Boolean.
    ''' </summary>
    Private Delegate Function UpdateDelegate() As Object

End Class
