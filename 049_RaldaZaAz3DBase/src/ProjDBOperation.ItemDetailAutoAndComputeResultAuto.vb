' Maps rows of the auto-template list table and the report result table to entities, and adds,
' edits and deletes those rows through the shared mDb helper. Before each command,
' mDb.SQLParameters is cleared and refilled by position, so the order of Add calls must match the
' order of the '?' placeholders. It also reads list feature rows, grouping them into one text per
' list code. ClearQDAndDEData empties the standard list and quota tables in one transaction, and
' ImportProvinceQDData copies the same kinds of tables from a source SdfDB, reporting which tables
' failed.
Imports System.Runtime.InteropServices
Imports RaldaZa.CodeDom
Imports RaldaZa.NetExtension
Imports RaldaZa.AzBaseInterface3D
Imports System.Data.SqlServerCe
Imports RaldaZa.SqlServerCE40.Class
Imports System.Data.SQLite
Imports RaldaZa.CPack
Imports RaldaZa.SystemInfo

Partial Public Class ProjDBOperation



#Region "pub_cpt_item_detail_auto"
	''' <summary>
	''' Each column is read with CType, so a DBNull in any column throws instead of giving a
	''' default; the result is typed Object, so callers cast it back to pub_cpt_item_detail_auto.
	''' </summary>
	Public Function DataRowTopub_cpt_item_detail_auto(dr As DataRow) As Object '将DataRow转换为实体
		Dim info As New pub_cpt_item_detail_auto
		info.parent_id = CType(dr("parent_id"), String)
		info.Classid = CType(dr("Classid"), Integer)
		info.id = CType(dr("ID"), Integer)
		info.PID = CType(dr("PID"), Integer)
		info.countitem = CType(dr("countitem"), String)
		info.qd_no = CType(dr("qd_no"), String)
		info.qd_name = CType(dr("qd_name"), String)
		info.qd_dw = CType(dr("qd_dw"), String)
		info.property = CType(dr("property"), String)
		info.addstr = CType(dr("addstr"), String)
		info.calcrule = CType(dr("calcrule"), String)
		info.express = CType(dr("express"), String)
		info.fbName = CType(dr("fbName"), String)
		Return info
	End Function


	''' <summary>
	''' 获取某个自动套模板的清单ID字符串
	''' </summary>
	''' <param name="calcTemplateId"></param>
	''' <returns></returns>
	Public Function Getpub_cpt_item_detail_autoToIdsString(calcTemplateId As Integer) As String
		' The template id is an Integer written straight into the filter, so only rows whose
		' parent_id equals that id are passed to GetTableToIdsString.
		Return GetTableToIdsString("pub_cpt_item_detail_auto", $"parent_id={calcTemplateId}")
	End Function


	''' <summary>
	''' 编辑分部分项名称
	''' </summary>
	''' <param name="m"></param>
	''' <returns></returns>
	Public Function Editpub_cpt_item_detail_auto(m As pub_cpt_item_detail_auto) As Boolean
		' Only fbName is changed, and parameters go in as fbName then id to match the two
		' placeholders.
		Dim sql As String = "update pub_cpt_item_detail_auto set fbName=? where id=?"

		mDb.SQLParameters.Clear()
		mDb.SQLParameters.Add(m.fbName)
		mDb.SQLParameters.Add(m.id)
		Return mDb.ExecuteSQLCommand(sql, True, "添加规则清单表自动套失败")
	End Function


	''' <summary>
	''' 添加某个自动套模板的清单
	''' </summary>
	''' <param name="m"></param>
	''' <returns></returns>
	Public Function Addpub_cpt_item_detail_auto(m As pub_cpt_item_detail_auto) As Boolean
		Dim sql As String = "insert into pub_cpt_item_detail_auto([parent_id],[Classid],[ID],[PID],[countitem],[qd_no],[qd_name],[qd_dw],[property],[addstr],[calcrule],[express],[fbName])values(?,?,?,?,?,?,?,?,?,?,?,?,?)"

		mDb.SQLParameters.Clear()
		' An id of 0 means no id yet, so the next id is taken from the table and written back into
		' m before it is bound; the caller can read the new id from m afterwards.
		If m.id = 0 Then m.id = GetTableNextID("pub_cpt_item_detail_auto")
		' The thirteen values are bound in the same order as the column list in the insert
		' statement.
		mDb.SQLParameters.Add(m.parent_id)
		mDb.SQLParameters.Add(m.Classid)
		mDb.SQLParameters.Add(m.id)
		mDb.SQLParameters.Add(m.PID)
		mDb.SQLParameters.Add(m.countitem)
		mDb.SQLParameters.Add(m.qd_no)
		mDb.SQLParameters.Add(m.qd_name)
		mDb.SQLParameters.Add(m.qd_dw)
		mDb.SQLParameters.Add(m.property)
		mDb.SQLParameters.Add(m.addstr)
		mDb.SQLParameters.Add(m.calcrule)
		mDb.SQLParameters.Add(m.express)
		mDb.SQLParameters.Add(m.fbName)
		Return mDb.ExecuteSQLCommand(sql, True, "添加规则清单表自动套失败")
	End Function

	''' <summary>
	''' 删除所有自动套清单
	''' </summary>
	Public Function DeleteAllpub_cpt_item_detail_auto(Optional where As String = "") As Boolean
		' The filter is raw SQL text, not a parameter; for example, "parent_id=5" becomes "delete
		' from pub_cpt_item_detail_auto  where 1=1 and  parent_id=5", while an empty filter
		' deletes every row.
		If String.IsNullOrEmpty(where) = False Then
			where = " where 1=1 and  " + where
		End If
		Dim sql As String = $"delete from pub_cpt_item_detail_auto {where}"
		' Clearing leaves no values from an earlier call to bind against this statement, which has
		' no placeholders.
		mDb.SQLParameters.Clear()
		Return mDb.ExecuteSQLCommand(sql, True, "删除规则清单表自动套失败")
	End Function

#End Region

#Region "报表公用数据[ins_compute_result_auto]"
	Public Function GetAllins_compute_result_auto(Optional where As String = "") As DataTable
		If String.IsNullOrEmpty(where) = False Then
			where = " where 1=1 and  " + where
		End If
		' The optional filter is joined the same way as in the delete methods, and rows come back
		' sorted by orderid, which sets the order in GetAllins_compute_result_autoList.
		Dim sql As String = $"SELECT [id],[pid],[floorfrom],[floorto],[papername],[cptclass],[fno],[fid],[name],[position],[formula],[result],[pfid],[orderid],[remark],[TQD] FROM [ins_compute_result_auto] {where} order by orderid" '构建SQL语句
		mDb.SQLParameters.Clear()
		Dim ds As New DataSet
		Dim dt As New DataTable
		mDb.QueryInterfacePara(sql, ds, "获取报表公用数据表")
		' When the query gives no table, a new empty DataTable is returned instead of Nothing, so
		' callers can loop over Rows without a null check.
		If ds.Tables.Count > 0 Then dt = ds.Tables(0)
		Return dt
	End Function
	Public Function GetAllins_compute_result_autoList() As List(Of ins_compute_result_auto)
		Dim infoList As New List(Of ins_compute_result_auto)
		' No filter is passed, so every row is loaded and then converted one by one in orderid
		' order.
		Dim dt As DataTable = GetAllins_compute_result_auto("")
		For Each dr As DataRow In dt.Rows
			infoList.Add(CType(DataRowToins_compute_result_auto(dr), ins_compute_result_auto))
		Next
		Return infoList
	End Function


	''' <summary>
	''' 将DataRow转换为实体
	''' </summary>
	''' <param name="dr"></param>
	''' <returns></returns>
	Public Function DataRowToins_compute_result_auto(dr As DataRow) As Object
		' Eight columns are cast to Integer and eight to String; a DBNull in any of them throws.
		Dim info As New ins_compute_result_auto
		info.id = CType(dr("id"), Integer)
		info.pid = CType(dr("pid"), Integer)
		info.floorfrom = CType(dr("floorfrom"), Integer)
		info.floorto = CType(dr("floorto"), Integer)
		info.papername = CType(dr("papername"), String)
		info.cptclass = CType(dr("cptclass"), String)
		info.fno = CType(dr("fno"), Integer)
		info.fid = CType(dr("fid"), Integer)
		info.name = CType(dr("name"), String)
		info.position = CType(dr("position"), String)
		info.formula = CType(dr("formula"), String)
		info.result = CType(dr("result"), String)
		info.pfid = CType(dr("pfid"), Integer)
		info.orderid = CType(dr("orderid"), Integer)
		info.remark = CType(dr("remark"), String)
		info.TQD = CType(dr("TQD"), String)
		Return info
	End Function

	''' <summary>
	''' 添加报表公用数据
	''' </summary>
	''' <param name="m"></param>
	''' <returns></returns>
	Public Function Addins_compute_result_auto(m As ins_compute_result_auto) As Integer
		Dim sql As String = "insert into ins_compute_result_auto([id],[pid],[floorfrom],[floorto],[papername],[cptclass],[fno],[fid],[name],[position],[formula],[result],[pfid],[orderid],[remark],[TQD])values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
		mDb.SQLParameters.Clear()
		' As with the list table, an id of 0 is replaced by the next table id and stored back into
		' m before binding.
		If m.id = 0 Then m.id = GetTableNextID("ins_compute_result_auto")
		mDb.SQLParameters.Add(m.id)
		mDb.SQLParameters.Add(m.pid)
		mDb.SQLParameters.Add(m.floorfrom)
		mDb.SQLParameters.Add(m.floorto)
		mDb.SQLParameters.Add(m.papername)
		mDb.SQLParameters.Add(m.cptclass)
		mDb.SQLParameters.Add(m.fno)
		mDb.SQLParameters.Add(m.fid)
		mDb.SQLParameters.Add(m.name)
		mDb.SQLParameters.Add(m.position)
		mDb.SQLParameters.Add(m.formula)
		mDb.SQLParameters.Add(m.result)
		mDb.SQLParameters.Add(m.pfid)
		mDb.SQLParameters.Add(m.orderid)
		mDb.SQLParameters.Add(m.remark)
		mDb.SQLParameters.Add(m.TQD)
		' If ExecuteSQLCommand yields a Boolean, CInt turns True into -1 and False into 0, so
		' callers should test for non-zero rather than 1.
		Return CInt(mDb.ExecuteSQLCommand(sql, True, "添加报表公用数据失败"))
	End Function

	''' <summary>
	''' 编辑报表公用数据
	''' </summary>
	''' <param name="m"></param>
	''' <returns></returns>
	Public Function Editins_compute_result_auto(m As ins_compute_result_auto) As Integer
		Dim sql As String = "update ins_compute_result_auto set [pid]=?,[floorfrom]=?,[floorto]=?,[papername]=?,[cptclass]=?,[fno]=?,[fid]=?,[name]=?,[position]=?,[formula]=?,[result]=?,[pfid]=?,[orderid]=?,[remark]=?,[TQD]=? where id=?"
		mDb.SQLParameters.Clear()
		mDb.SQLParameters.Add(m.pid)
		mDb.SQLParameters.Add(m.floorfrom)
		mDb.SQLParameters.Add(m.floorto)
		mDb.SQLParameters.Add(m.papername)
		mDb.SQLParameters.Add(m.cptclass)
		mDb.SQLParameters.Add(m.fno)
		mDb.SQLParameters.Add(m.fid)
		mDb.SQLParameters.Add(m.name)
		mDb.SQLParameters.Add(m.position)
		mDb.SQLParameters.Add(m.formula)
		mDb.SQLParameters.Add(m.result)
		mDb.SQLParameters.Add(m.pfid)
		mDb.SQLParameters.Add(m.orderid)
		mDb.SQLParameters.Add(m.remark)
		mDb.SQLParameters.Add(m.TQD)

		' id is added last because it fills the final placeholder in "where id=?", after the
		' fifteen set columns.
		mDb.SQLParameters.Add(m.id)
		Return CInt(mDb.ExecuteSQLCommand(sql, True, "编辑报表公用数据失败"))
	End Function
	''' <summary>
	''' 删除所有报表公用数据
	''' </summary>
	Public Function DeleteAllins_compute_result_auto(Optional where As String = "") As Boolean
		If String.IsNullOrEmpty(where) = False Then
			' The filter is appended unparameterised, as in DeleteAllpub_cpt_item_detail_auto; an
			' empty filter clears the whole table.
			where = " where 1=1 and  " + where
		End If
		Dim sql As String = $"delete from ins_compute_result_auto {where}"
		mDb.SQLParameters.Clear()
		Return mDb.ExecuteSQLCommand(sql, True, "删除报表公用数据失败")
	End Function
#End Region


	'''<summary>
	'''获取自动套清单对应的清单特征
	'''</summary>
	Public Function Getsys_qd_xmtz2_Az(qdNO As String) As DataTable
		Dim sql As String = "select [fx_No],[tz_id],[tz_Na],[tz_Nr],[orderId],[islook] from  [sys_qd_xmtz2_Az] where fx_No=? order by orderId"
		mDb.SQLParameters.Clear()
		' The list code is bound as the only parameter, and features come back in orderId order.
		mDb.SQLParameters.Add(qdNO)
		Dim ds As New DataSet
		Dim dt As New DataTable
		mDb.QueryInterfacePara(sql, ds, "获取自动套清单特征表清单特征")
		If ds.Tables.Count > 0 Then dt = ds.Tables(0)
		Return dt
	End Function


	''' <summary>
	''' 获取自动套清单特征表数据
	''' </summary>
	''' <returns></returns>
	Public Function GetAllsys_qd_xmtz2_Az() As DataTable
		' Sorting by tz_id, then orderid, decides the order in which lines are joined in
		' GetAllsys_qd_xmtz2_AzDictionary.
		Dim sql As String = "select [fx_No],[tz_id],[tz_Na],[tz_Nr],[orderId],[islook] from  [sys_qd_xmtz2_Az] order by [tz_id],[orderid]"
		mDb.SQLParameters.Clear()
		Dim ds As New DataSet
		Dim dt As New DataTable
		mDb.QueryInterfacePara(sql, ds, "获取自动套清单特征表")
		If ds.Tables.Count > 0 Then dt = ds.Tables(0)
		Return dt
	End Function


	''' <summary>
	''' 获取自动套清单特征表数据
	''' </summary>
	''' <returns></returns>
	Public Function GetAllsys_qd_xmtz2_AzDictionary() As Dictionary(Of String, String)
		' Rows are grouped by fx_No, and each row adds one line "［orderId］tz_Na：tz_Nr" with CRLF
		' to that key's text. For example, two rows for code A with orderId 1 and 2 give
		' "［1］n1：t1" CRLF "［2］n2：t2" CRLF. A DBNull in the three text parts prints as empty, but a
		' DBNull fx_No throws.
		Dim dic As New Dictionary(Of String, String)
		Dim dt As DataTable = GetAllsys_qd_xmtz2_Az()
		Dim s As String = String.Empty
		Dim skey As String = String.Empty
		For Each drx As DataRow In dt.Rows
			s = String.Empty
			skey = CType(drx("fx_No"), String)
			If dic.ContainsKey(skey) Then
				s = dic(skey)
				s = $"{s}［{drx("orderId")}］{drx("tz_Na")}：{drx("tz_Nr")}{vbCrLf}"
				dic(skey) = s
			Else
				s = $"［{drx("orderId")}］{drx("tz_Na")}：{drx("tz_Nr")}{vbCrLf}"
				dic.Add(skey, s)
			End If
		Next
		Return dic
	End Function
	''' <summary>
	''' 清空清单规则数据
	''' </summary>
	Public Function ClearQDAndDEData() As Boolean
		' Only tables that exist in the project database get a delete statement, so a missing
		' table is skipped rather than failing the batch. The statements run in one call to
		' TransactionSql on ProjDB, whose result is returned.
		Dim sqlList As New List(Of String)
		If IsTableName("QD_ML") Then sqlList.Add("delete from QD_ML;")
		If IsTableName("QD_XM") Then sqlList.Add("delete from QD_XM;")
		If IsTableName("QD_XMTZ") Then sqlList.Add("delete from QD_XMTZ;")
		If IsTableName("Proj_Calc_QD_CalcDescription") Then sqlList.Add("delete from Proj_Calc_QD_CalcDescription;")

		If IsTableName("DE_ML") Then sqlList.Add("delete from DE_ML;")
		If IsTableName("DE_XM") Then sqlList.Add("delete from DE_XM;")

		If IsTableName("sys_qdml") Then sqlList.Add("delete from sys_qdml;")
		If IsTableName("sys_qdk") Then sqlList.Add("delete from sys_qdk;")
		If IsTableName("sys_qd_xmtz") Then sqlList.Add("delete from sys_qd_xmtz;")
		If IsTableName("sys_deml") Then sqlList.Add("delete from sys_deml;")
		If IsTableName("sys_dek") Then sqlList.Add("delete from sys_dek;")
		If IsTableName("Proj_Calc_QD_CalcMode") Then sqlList.Add("delete from Proj_Calc_QD_CalcMode;")

		'执行事务
		Return SqlCEClass.TransactionSql(ProjDB, sqlList)
	End Function


	''' <summary>
	'''导入省市标准数据到当前项目中
	''' </summary>
	''' <param name="qdDb">清单数据库</param>
	''' <returns>返回导入失败的表名称</returns>
	Public Function ImportProvinceQDData(qdDb As SdfDB) As String
		' Each table is copied in its own transaction, so a failure in one does not stop the ones
		' after it. Failed names build up separated by commas; for example, if QD_XM and QD_XMTZ
		' fail, the result is "QD_XM,QD_XMTZ 导入数据失败".
		Dim sFailTables As String = String.Empty
		Dim bIsClearData As Boolean = True
		'导入清单目录信息
		Dim qdmlData As DataTable = qdDb.ExecuteQuerySQL("select * from QD_ML")
		' bIsClearData is always True here and is passed to every Sql* builder that makes the
		' statement list for the target table.
		If SqlCEClass.TransactionSql(Me.ProjDB, SqlML(qdmlData, bIsClearData)) = False Then
			sFailTables = "QD_ML"
		End If

		'导入清单项目信息
		Dim qdxmData As DataTable = qdDb.ExecuteQuerySQL("select * from QD_XM")
		If SqlCEClass.TransactionSql(Me.ProjDB, SqlXM(qdxmData, bIsClearData)) = False Then
			sFailTables += If(String.IsNullOrEmpty(sFailTables), "", ",") & "QD_XM"
		End If

		'导入清单项目特征信息
		Dim xmtzData As DataTable = qdDb.ExecuteQuerySQL("select [XMBH],[XH],[XMTZ],[DICT_ID],a.[TZNR] from QD_XMTZ a, [QD_XM] b where a.ID=b.ID")
		If SqlCEClass.TransactionSql(Me.ProjDB, SqlXMTZQD(xmtzData, bIsClearData)) = False Then
			sFailTables += If(String.IsNullOrEmpty(sFailTables), "", ",") & "QD_XMTZ"
		End If

		'导入计算的标准说明数据 ---团标才有
		If qdDb.IsTableName("Proj_Calc_QD_CalcDescription") Then
			Dim calcDescriptionData As DataTable = qdDb.ExecuteQuerySQL("select * from Proj_Calc_QD_CalcDescription")
			If SqlCEClass.TransactionSql(Me.ProjDB, SqlCalc_QD_CalcDescription(calcDescriptionData, bIsClearData)) = False Then
				sFailTables += If(String.IsNullOrEmpty(sFailTables), "", ",") & "Proj_Calc_QD_CalcDescription"
			End If
		End If

		'用户自定义计算项 ---团标才有
		If qdDb.IsTableName("Proj_Calc_QD_CalcMode") Then
			Dim Proj_Calc_QD_CalcModeData As DataTable = qdDb.ExecuteQuerySQL("select * from Proj_Calc_QD_CalcMode")
			If SqlCEClass.TransactionSql(Me.ProjDB, SqlProj_Calc_QD_CalcMode(Proj_Calc_QD_CalcModeData, bIsClearData)) = False Then
				sFailTables += If(String.IsNullOrEmpty(sFailTables), "", ",") & "Proj_Calc_QD_CalcMode"
			End If
		End If


		If String.IsNullOrEmpty(sFailTables) = False Then
			sFailTables = $"{sFailTables} 导入数据失败"
		End If

		'释放内存及其它资源
		qdDb.Dispose()
		' An empty string means every attempted table was imported.
		Return sFailTables
	End Function
End Class
