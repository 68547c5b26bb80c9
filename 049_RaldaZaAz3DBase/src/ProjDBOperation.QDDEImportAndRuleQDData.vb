' Seeds and refreshes project database tables by building lists of SQL statements and passing each
' list to SqlCEClass.TransactionSql, whose Boolean result is taken as the success flag. The three
' Import methods read chapter (ML) and item (XM) rows from source tables. For QD data they also
' read item-feature (XMTZ) rows. Each row becomes an INSERT through the private Sql* builders
' chosen by the isQD flag, and the names of failed steps are gathered into a message.
' AddInitData_pub_cpt_count_Az inserts a fixed set of rows, ClearRuleQDData empties rule tables,
' and ImputCalcRuleQDData1 empties rule tables and refills them from another database. Statements
' are built by string formatting: text values have single quotes doubled and numeric columns are
' written bare.
Imports System.Data.SqlServerCe
Imports RaldaZa.NetExtension
Imports RaldaZa.NetExtension.[Interface]

Partial Public Class ProjDBOperation

    ''' <summary>
    ''' Queues 123 fixed INSERTs into pub_cpt_count_Az and submits them as one list. id runs from 1
    ''' to 123 in insertion order and condition is always 0. name is 长度 (length), 个数 (count) or a
    ''' length or area label. Several pid values appear more than once with different names, for
    ''' example 315 with ids 52, 53 and 54, so pid alone does not identify a row. Nothing is deleted
    ''' first, so a repeated call queues the same ids again.
    ''' </summary>
    Public Function AddInitData_pub_cpt_count_Az()
        Dim sqls As New List(Of String)

        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid],[id],[name],[condition])VALUES(11,1,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(12,2,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(13,3,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(14,4,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(15,5,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(16,6,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(17,7,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(18,8,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(19,9,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(110,10,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(111,11,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(116,12,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(117,13,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(118,14,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(119,15,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(120,16,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(121,17,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(122,18,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(126,19,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(127,20,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(129,21,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(130,22,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(131,23,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(132,24,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(1100,25,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(1108,26,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(1109,27,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(1110,28,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(190,29,'个数',0);  ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(1126,30,'个数',0); ")
        '材料 (个数)    1029
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(21,31,'长度',0);   ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(22,32,'长度',0);   ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(23,33,'长度',0);   ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(24,34,'长度',0);   ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(25,35,'长度',0);   ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(26,36,'长度',0);   ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(217,37,'个数',0);  ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(218,38,'个数',0);  ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(219,39,'个数',0);  ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(220,40,'个数',0);  ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(221,41,'个数',0);  ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(222,42,'个数',0);  ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(224,43,'个数',0);  ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(2100,44,'长度',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(2108,45,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(225,46,'个数',0);  ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(290,47,'个数',0);  ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(2126,48,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(352,49,'个数',0);  ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(390,50,'个数',0);  ")
        'openpipe.DAT 中 ==  5 Then '油漆刷油
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(3153,51,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(315,52,'长度',0);  ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(315,53,'管道保温材料长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(315,54,'管道表面积',0);")

        'openpipe.DAT 中 lType == 6 Then '卷材防腐
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(433,55,'个数',0);")
        'openpipe.DAT 中 lType == 7 Then '涂料防腐
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(452,56,'个数',0);")

        'openpipe.DAT 中 lType == 8 Then '绷带防腐
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(490,57,'个数',0);")

        'openpipe.DAT 中 lType == 9 Then '聚氨酯板块
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(415,58,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(415,59,'管道保温材料长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(415,60,'管道表面积',0);")


        'openpipe.DAT 中 lType == 10 Then '聚氨酯瓦块
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(515,61,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(515,62,'管道保温材料长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(515,63,'管道表面积',0);")


        '6.79聚氨酯 大拱壳
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(539,64,'个数',0);")
        '762微孔硅酸钙 大拱壳
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(540,65,'个数',0);")
        '氯丁橡胶发泡
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(541,66,'个数',0);")
        '橡塑板管壳
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(542,67,'个数',0);")
        '聚氨酯管壳
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(543,68,'个数',0);")
        '珍珠岩管壳
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(544,69,'个数',0);")
        '岩棉管壳
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(546,70,'个数',0);")
        '玻璃棉（玻璃 纤维）管壳
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(549,71,'个数',0);")
        '硬质聚氯乙烯塑料板
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(550,72,'个数',0);")
        '硬质聚氯乙烯型材
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(551,73,'个数',0);")
        '硬质聚氯乙烯管
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(552,74,'个数',0);")
        '聚苯乙烯泡沫板（PS板）其他板状保温材料（聚酯纤维类保温板）
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(554,75,'个数',0);")
        '金属垫板
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(590,76,'个数',0);")
        '6.15弹性橡胶板
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(615,77,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(615,78,'管道保温材料长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(615,79,'管道表面积',0);")

        '1.0D3钢板卷制弯管 1.0D5钢板卷制弯管
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(634,80,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(635,81,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(636,82,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(637,83,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(639,84,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(640,85,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(644,86,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(645,87,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(646,88,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(647,89,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(648,90,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(649,91,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(650,92,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(651,93,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(652,94,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(654,95,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(6115,96,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(690,97,'个数',0); ")

        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(712,98,'长度',0); ")
        ' pid 712 carries a different triple from pids 315, 415, 515, 615 and 815. Instead of the
        ' pipe insulation length and pipe surface labels, its rows pair 长度 with 风管表面积 (duct
        ' surface area) and 风管保护层面积 (duct protective-layer area).
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(712,99,'风管表面积',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(712,100,'风管保护层面积',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(714,101,'个数',0);")

        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(755,102,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(756,103,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(757,104,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(758,105,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(759,106,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(760,107,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(761,108,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(762,109,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(763,110,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(764,111,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(765,112,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(790,113,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(7138,114,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(814,115,'个数',0);")

        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(815,116,'长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(815,117,'管道保温材料长度',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(815,118,'管道表面积',0);")

        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(850,119,'个数',0);")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(854,120,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(855,121,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(862,122,'个数',0); ")
        sqls.Add("INSERT INTO [pub_cpt_count_Az]([pid], [id], [name], [condition])VALUES(890,123,'个数',0); ")

        ' Every row goes in this single TransactionSql call against ProjDB, so success or failure
        ' is reported for the whole set rather than per row.
        If SqlCEClass.TransactionSql(ProjDB, sqls) = False Then
            Return False
        End If
        ' The function has no As clause, so this True or False reaches callers as an Object
        ' holding a Boolean.
        Return True
    End Function

    ''' <summary>
    ''' 导入清单通用规则库数据
    ''' </summary>
    ''' <returns>返回：空 表示成功。其它错误的表</returns>
    Public Function ImportCurrentQDData() As String
        ' ret gathers the failing source table names with no separator between them. It becomes a
        ' message only at the end, so callers test for an empty string to detect success.
        Dim ret As String = String.Empty
        ' Both the source tables (QD_ML, QD_XM, QD_XMTZ) and the target sys_ tables are reached
        ' through ProjDB, so this copies within the project database rather than from another
        ' file.
        Dim pdb As SdfDB = ProjDB
        Dim isQD = True
        '导入清单章节表数据
        Dim dt_ml As DataTable = pdb.ExecuteQuerySQL("select * from QD_ML")

        ' Each step is submitted on its own, and a failure here does not stop the later steps. The
        ' chapter step's outcome stands even if the item or feature steps fail afterwards.
        If SqlCEClass.TransactionSql(ProjDB, SqlML(dt_ml, isQD)) = False Then
            ret = "QD_ML"
        End If

        '导入清单项目表数据
        Dim dt_xm As DataTable = pdb.ExecuteQuerySQL("select * from QD_XM")

        ' The name is appended right after any earlier one, so if ML and XM both fail ret holds
        ' "QD_MLQD_XM".
        If SqlCEClass.TransactionSql(ProjDB, SqlXM(dt_xm, isQD)) = False Then
            ret += "QD_XM"
        End If


        '导入清单项目特征数据
        Dim dt_xmtz As DataTable = pdb.ExecuteQuerySQL("select [XMBH],[XH],[XMTZ],[DICT_ID],a.[TZNR] from QD_XMTZ a, [QD_XM] b where a.ID=b.ID")

        ' The query is an inner join on ID, so feature rows whose ID has no QD_XM row are left
        ' out. The join supplies XMBH, the item code that SqlXMTZQD writes into fx_no.
        If SqlCEClass.TransactionSql(ProjDB, SqlXMTZQD(dt_xmtz, isQD)) = False Then
            ret += "QD_XMTZ"
        End If

        ' Worked example: if only QD_XM and QD_XMTZ fail, ret is "QD_XMQD_XMTZ" and becomes
        ' "QD_XMQD_XMTZ 导入数据失败". If all three steps succeed, ret stays empty and is returned
        ' unchanged.
        If Not String.IsNullOrEmpty(ret) Then
            ret = String.Format("{0} 导入数据失败", ret)
        End If

        Return ret
    End Function


    ''' <summary>
    ''' 导入省定额数据
    ''' </summary>
    ''' <returns>返回：空 表示成功。其它错误的表</returns>
    Public Function ImportProvinceDEData(deDb As SdfDB) As String
        ' Reads DE_ML and DE_XM from the passed deDb but writes into ProjDB, unlike
        ' ImportCurrentDEData, which reads from ProjDB. There is no feature (XMTZ) step for DE
        ' data. deDb must not be Nothing, because ExecuteQuerySQL is called on it directly.
        Dim ret As String = String.Empty
        Dim isQD = False
        '导入定额章节表数据
        Dim dt_ml As DataTable = deDb.ExecuteQuerySQL("select * from DE_ML")

        ' isQD False sends chapter rows to sys_deml here and item rows to sys_dek in the next
        ' step.
        If SqlCEClass.TransactionSql(ProjDB, SqlML(dt_ml, isQD)) = False Then
            ret = "DE_ML"
        End If

        '导入定额项目表数据
        Dim dt_xm As DataTable = deDb.ExecuteQuerySQL("select * from DE_XM")

        If SqlCEClass.TransactionSql(ProjDB, SqlXM(dt_xm, isQD)) = False Then
            ret += "DE_XM"
        End If

        If Not String.IsNullOrEmpty(ret) Then
            ret = String.Format("{0} 导入数据失败", ret)
        End If

        Return ret
    End Function


    ''' <summary>
    ''' 导入当前定额数据
    ''' </summary>
    ''' <returns>返回：空 表示成功。其它错误的表</returns>
    Public Function ImportCurrentDEData() As String
        ' Same two steps and message format as ImportProvinceDEData, with ProjDB as both source
        ' and target.
        Dim ret As String = String.Empty
        Dim pdb As SdfDB = ProjDB
        Dim isQD = False
        '导入定额章节表数据
        Dim dt_ml As DataTable = pdb.ExecuteQuerySQL("select * from DE_ML")

        If SqlCEClass.TransactionSql(ProjDB, SqlML(dt_ml, isQD)) = False Then
            ret = "DE_ML"
        End If

        '导入定额项目表数据
        Dim dt_xm As DataTable = pdb.ExecuteQuerySQL("select * from DE_XM")

        If SqlCEClass.TransactionSql(ProjDB, SqlXM(dt_xm, isQD)) = False Then
            ret += "DE_XM"
        End If

        If Not String.IsNullOrEmpty(ret) Then
            ret = String.Format("{0} 导入数据失败", ret)
        End If

        Return ret
    End Function
    ''' <summary>
    ''' Builds one INSERT per row of dt, so an empty table gives an empty list. For QD rows the
    ''' stored MC is BH and MC joined by a space inside an N'' literal: BH "A1" and MC "Pipe" give
    ''' N'A1 Pipe'. DE rows store MC alone. LevelID goes to pidstr in both cases. ID and PID are
    ''' written bare, so they must be numeric and non-null for the statement to parse. Text values
    ''' have each ' doubled, so O'Neil is written as O''Neil.
    ''' </summary>
    Private Function SqlML(dt As DataTable, isQD As Boolean) As List(Of String)
        Dim ret As New List(Of String)
        For Each dr As DataRow In dt.Rows
            If isQD Then
                ret.Add(String.Format("INSERT INTO [sys_qdml]([ID],[PID],[MC],[pidstr])VALUES({0},{1},N'{2} {3}','{4}');",
                                dr("ID").ToString, dr("PID").ToString, dr("BH").ToString.Replace("'", "''"), dr("MC").ToString.Replace("'", "''"), dr("LevelID").ToString.Replace("'", "''")))
            Else
                ret.Add(String.Format("INSERT INTO [sys_deml]([ID],[PID],[MC],[pidstr])VALUES({0},{1},N'{2}','{3}');",
                                dr("ID").ToString, dr("PID").ToString, dr("MC").ToString.Replace("'", "''"), dr("LevelID").ToString.Replace("'", "''")))
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' QD rows fill sys_qdk: qd_no from XMBH, qd_na from XMMC, qd_sx from LevelID, with empty zy
    ''' and fb columns. DE rows fill sys_dek: de_no from BH, de_na from MC, de_sx from LevelID, with
    ''' zero or empty chapter, sector and item columns. The lock flag is always 0. The QD ID is
    ''' written bare, while the DE ID is quoted as text into de_id.
    ''' </summary>
    Private Function SqlXM(dt As DataTable, isQD As Boolean) As List(Of String)
        Dim ret As New List(Of String)
        For Each dr As DataRow In dt.Rows
            If isQD Then '清单
                ' The string literal spans two source lines, so the generated SQL holds a line
                ' break and spaces inside the VALUES list, which SQL reads as whitespace.
                ret.Add(String.Format("INSERT INTO [sys_qdk]([qd_id],[zy_no],[zy_na],[fb_no],[fb_na],[qd_no],[qd_na],[DW],[qd_sx],[IsLock])VALUES(
                                                {0},'','','','',N'{1}',N'{2}','{3}','{4}',0);",
                                dr("ID").ToString, dr("XMBH").ToString.Replace("'", "''"), dr("XMMC").ToString.Replace("'", "''"), dr("DW").ToString.Replace("'", "''"), dr("LevelID").ToString.Replace("'", "''")))

            Else
                ret.Add(String.Format("INSERT INTO [sys_dek]([chapter_no],[chapter],[sector_no],[sector],[item_no],[item],[item_id],[de_id],[de_no],[de_na],[de_dw],[de_sx],[isLock])VALUES(
                                                     0,'',0,'',0,'' ,0, '{0}',N'{1}',N'{2}','{3}','{4}',0);",
                               dr("ID").ToString.Replace("'", "''"), dr("BH").ToString.Replace("'", "''"), dr("MC").ToString.Replace("'", "''"), dr("DW").ToString.Replace("'", "''"), dr("LevelID").ToString.Replace("'", "''")))
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Emits rows only when isQD is True; with False the result is empty whatever dt holds. XH
    ''' fills both tz_bm and tz_id and is written bare, so it must be numeric. XMBH becomes fx_no,
    ''' XMTZ becomes tz_na, DICT_ID becomes nr_bm and TZNR becomes tz_nr.
    ''' </summary>
    Private Function SqlXMTZQD(dt As DataTable, Optional isQD As Boolean = True) As List(Of String)
        Dim ret As New List(Of String)
        For Each dr As DataRow In dt.Rows
            If isQD Then
                '定额的项目特征表 还没有 'XMBH 字段
                ret.Add(String.Format("INSERT INTO [sys_qd_xmtz]([fx_no],[tz_bm],[tz_na],[nr_bm],[tz_nr],[tz_id])VALUES(
                      '{0}',{1},'{2}','{3}','{4}',{5});",
                               dr("XMBH").ToString.Replace("'", "''"), dr("XH").ToString, dr("XMTZ").ToString.Replace("'", "''"), dr("DICT_ID").ToString.Replace("'", "''"), dr("TZNR").ToString.Replace("'", "''"), dr("XH").ToString))
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Same per-row pattern for Proj_Calc_QD_CalcDescription. ID, PID and orderId are written bare,
    ''' and fx_No and Nr are quoted with ' doubled. With isQD False it returns an empty list.
    ''' </summary>
    Private Function SqlCalc_QD_CalcDescription(dt As DataTable, Optional isQD As Boolean = True) As List(Of String)
        Dim ret As New List(Of String)
        For Each dr As DataRow In dt.Rows
            If isQD Then
                ret.Add(String.Format("INSERT INTO [Proj_Calc_QD_CalcDescription](ID,PID,fx_No,Nr,orderId)VALUES({0},{1},'{2}','{3}',{4});",
                               dr("ID").ToString, dr("PID").ToString, dr("fx_No").ToString.Replace("'", "''"), dr("Nr").ToString.Replace("'", "''"), dr("orderId").ToString))

            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' For Proj_Calc_QD_CalcMode, ID and orderId are written bare, while fx_No, calcmode and jjmode
    ''' are quoted with ' doubled. With isQD False it returns an empty list.
    ''' </summary>
    Private Function SqlProj_Calc_QD_CalcMode(dt As DataTable, Optional isQD As Boolean = True) As List(Of String)
        Dim ret As New List(Of String)
        For Each dr As DataRow In dt.Rows
            If isQD Then
                ret.Add(String.Format("INSERT INTO [Proj_Calc_QD_CalcMode] (ID,fx_No,calcmode,jjmode,orderId)VALUES({0},'{1}','{2}','{3}',{4});",
                               dr("ID").ToString, dr("fx_No").ToString.Replace("'", "''"), dr("calcmode").ToString.Replace("'", "''"), dr("jjmode").ToString.Replace("'", "''"), dr("orderId").ToString))
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' 清除规则中的清单库数据
    ''' </summary>
    ''' <returns></returns>
    Public Function ClearRuleQDData() As Boolean
        ' Each DELETE is queued only if IsTableName reports that the table exists, so a missing
        ' table produces no statement. The batch runs against mDb, not ProjDB as the import
        ' methods use. If none of the four tables exist, the list is empty and the result is
        ' whatever TransactionSql returns for an empty list.
        Dim sqls As New List(Of String)

        If IsTableName("Proj_Calc_QD_CalcDescription") Then sqls.Add("delete from Proj_Calc_QD_CalcDescription")
        If IsTableName("Proj_Calc_QD_XMT") Then sqls.Add("delete from Proj_Calc_QD_XMT")

        If IsTableName("Proj_Template_Detail") Then sqls.Add("delete from Proj_Template_Detail")
        If IsTableName("Proj_Calc_Template") Then sqls.Add("delete from Proj_Calc_Template")


        Return SqlCEClass.TransactionSql(mDb, sqls)
    End Function

    ''' <summary>
    ''' 导入规则数据 
    ''' </summary>
    ''' <returns></returns>
    Public Function ImputCalcRuleQDData1(db As ISqlDB) As Boolean
        ' ret matters only when an exception is caught. On the normal path the method returns
        ' TransactionSql's result from inside the Try.
        Dim ret As Boolean = True
        Try
            ' db is the source. A second ProjDBOperation is built over it so that its IsTableName
            ' and GetTableToSqlInsertList can be used, while the target is this instance's mDb.
            Dim dbold As New ProjDBOperation(db)

            Dim sqls As New List(Of String)

            ' Deletes for the seven tables are checked against the target and queued ahead of
            ' every insert. The old rows are therefore cleared before the copied rows go in,
            ' instead of the copies being added alongside them.
            If IsTableName("pub_calc_template_Az") Then sqls.Add("delete from pub_calc_template_Az")
            If IsTableName("pub_dek_Az") Then sqls.Add("delete from pub_dek_Az")
            If IsTableName("pub_qdk_Az") Then sqls.Add("delete from pub_qdk_Az")
            If IsTableName("pub_fb_Az") Then sqls.Add("delete from pub_fb_Az")
            If IsTableName("sys_qd_xmtz2_Az") Then sqls.Add("delete from sys_qd_xmtz2_Az")
            If IsTableName("sys_zdy_template_detail_Az") Then sqls.Add("delete from sys_zdy_template_detail_Az")
            If IsTableName("sys_zdy_template_detail_add_AZ") Then sqls.Add("delete from sys_zdy_template_detail_add_AZ")

            ' Inserts are generated only for tables the source has. A table present in the source
            ' but absent from the target still gets its INSERTs queued, with no DELETE before
            ' them. The insert order (template, fb, qdk, dek, then the xmtz2 and template detail
            ' tables) differs from the delete order above.
            If dbold.IsTableName("pub_calc_template_Az") Then sqls.AddRange(dbold.GetTableToSqlInsertList("pub_calc_template_Az", "", ""))
            If dbold.IsTableName("pub_fb_Az") Then sqls.AddRange(dbold.GetTableToSqlInsertList("pub_fb_Az", "", ""))
            If dbold.IsTableName("pub_qdk_Az") Then sqls.AddRange(dbold.GetTableToSqlInsertList("pub_qdk_Az", "", ""))
            If dbold.IsTableName("pub_dek_Az") Then sqls.AddRange(dbold.GetTableToSqlInsertList("pub_dek_Az", "", ""))
            If dbold.IsTableName("sys_qd_xmtz2_Az") Then sqls.AddRange(dbold.GetTableToSqlInsertList("sys_qd_xmtz2_Az", "", ""))
            If dbold.IsTableName("sys_zdy_template_detail_Az") Then sqls.AddRange(dbold.GetTableToSqlInsertList("sys_zdy_template_detail_Az", "", ""))
            If dbold.IsTableName("sys_zdy_template_detail_add_AZ") Then sqls.AddRange(dbold.GetTableToSqlInsertList("sys_zdy_template_detail_add_AZ", "", ""))

            ' The deletes and the copied inserts go in one TransactionSql call, so the Boolean
            ' reflects the combined list.
            Return SqlCEClass.TransactionSql(mDb, sqls)
        Catch ex As Exception
            ' Any exception in the Try, such as one from building dbold or reading the source
            ' tables, becomes False; the exception object itself is not kept.
            ret = False
        End Try
        Return ret
    End Function


End Class
