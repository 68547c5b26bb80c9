' Copies calculation-rule template data in two directions. One direction goes from a source
' database or the province rule tables of a system database into this instance's project database
' mDb. The other goes from the project tables back into those rule tables. It also reads and
' updates the project's HVAC, plumbing, electrical, single-component and hand-computation records.
' Each import queues its delete statements before its insert statements in one list and hands the
' whole list to SqlCEClass.TransactionSql. In the data-maintenance region, every method clears
' mDb.SQLParameters before it queries or executes, so positional "?" values never carry over from
' an earlier call.
Imports System.Data
Imports RaldaZa.NetExtension.Interface

Partial Public Class ProjDBOperation

    ''' <summary>
    ''' The project database connection. Every query in the data-maintenance region runs on it, and
    ''' the first three import methods use it as the target of their transaction.
    ''' </summary>
    Private mDb As SdfDB

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a single-quoted SQL literal, so "a'b"
    ''' becomes "a''b". Nothing becomes an empty string, so a missing text field is written as ''.
    ''' </summary>
    Private Shared Function SqlText(value As Object) As String
        If value Is Nothing Then Return String.Empty
        Return value.ToString().Replace("'", "''")
    End Function

#Region "AzSysDataDB-修改节点可选规则库数据写入工程库工程的数据"
    ''' <summary>
    ''' 写入工程库本身的计算规则模板（不改变工程库原有的计算规则）
    ''' </summary>
    ''' <param name="db">Az3D-Base-DB-工程库</param>
    ''' <returns></returns>
    Public Function ImputCalcRuleQDData(ByVal db As ISqlDB) As Boolean
        Try

            ' dp wraps the source database, so the dp.IsTableName and dp.GetAll... calls read from
            ' db. The unqualified IsTableName calls above run on this instance instead.
            Dim dp As New ProjDBOperation(db)
            Dim sqlList As New List(Of String)
            ' A clearing delete is queued only for a table that exists. The deletes go into the
            ' list ahead of every insert, so the copied rows replace the table contents instead of
            ' being added to them.
            If IsTableName("Proj_Calc_QD_CalcDescription") Then
                sqlList.Add($"delete from Proj_Calc_QD_CalcDescription")
            End If
            If IsTableName("Proj_Calc_QD_XMT") Then
                sqlList.Add($"delete from Proj_Calc_QD_XMT")
            End If
            If IsTableName("Proj_Template_Detail") Then
                sqlList.Add($"delete from Proj_Template_Detail")
            End If
            If IsTableName("Proj_Calc_Template") Then
                sqlList.Add($"delete from Proj_Calc_Template")
            End If

            If dp.IsTableName("Proj_Calc_QD_CalcDescription") Then '表已转移数据
                ' Each insert loop depends on an IsTableName check against the source database.
                ' Rows keep their source ID and PID values, so links between the copied tables
                ' stay as they were in db.
                For Each dr As Proj_Calc_Template In dp.GetAllProj_Calc_TemplateList
                    sqlList.Add($"insert into Proj_Calc_Template(id,PID ,SpecialtyName,Name,RuleValue,orderId)values({dr.ID},{dr.PID},'{SqlText(dr.SpecialtyName)}','{SqlText(dr.Name)}','{SqlText(dr.RuleValue)}',{dr.orderId})")
                Next
            End If
            If dp.IsTableName("Proj_Calc_QD_XMT") Then
                For Each dr As Proj_Template_Detail In dp.GetAllProj_Template_DetailList
                    sqlList.Add($"insert into Proj_Template_Detail([calc_template_Id],[Classid],[ID],[PID],[qd_no],[qd_name],[qd_dw],[countitem],[property],[addstr],[calcrule],[express],[fbName])
                              values({dr.calc_template_Id},{dr.Classid},{dr.ID},'{SqlText(dr.PID)}','{SqlText(dr.qd_no)}','{SqlText(dr.qd_name)}','{SqlText(dr.qd_dw)}','{SqlText(dr.countitem)}','{SqlText(dr.property)}','{SqlText(dr.addstr)}','{SqlText(dr.calcrule)}','{SqlText(dr.express)}','{SqlText(dr.fbName)}')")
                Next
            End If
            If dp.IsTableName("Proj_Template_Detail") Then
                For Each dr As Proj_Calc_QD_XMT In dp.GetAllProj_Calc_QD_XMTList
                    sqlList.Add($"insert into [Proj_Calc_QD_XMT]([PID],[fx_No],[tz_Na],[tz_Nr],[orderId])values({dr.PID},'{SqlText(dr.fx_No)}','{SqlText(dr.tz_Na)}','{SqlText(dr.tz_Nr)}','{SqlText(dr.orderId)}')")
                Next

            End If
            If dp.IsTableName("Proj_Calc_Template") Then
                For Each dr As Proj_Calc_QD_CalcDescription In dp.GetAllProj_Calc_QD_CalcDescriptionList
                    sqlList.Add($"insert into [Proj_Calc_QD_CalcDescription]([ID],[PID],[fx_No],[Nr],[orderId])values({dr.ID},{dr.PID},'{SqlText(dr.fx_No)}','{SqlText(dr.Nr)}',{dr.orderId})")
                Next
            End If

            ' The whole delete-then-insert list runs against mDb, and its result is the method's
            ' return value. Any exception while building the list returns False, and no statement
            ' is executed in that case.
            Return SqlCEClass.TransactionSql(mDb, sqlList)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 写入工程库指定专业的计算规则模板（不替换，不改变已有的的数据存在的计算规则）
    ''' </summary>
    ''' <param name="sysdb">Az3D-Base-DB-系统参数库</param>
    ''' <returns></returns>
    Public Function ImputCalcRuleSysDbByDb(ByVal sysdb As ISqlDB, ByVal provinceName As String) As Boolean
        Try
            Dim azSysDbDbop As New AzSysDataDBOperationClass(sysdb)
            ' The province abbreviation becomes part of every rule table name. If provinceName is
            ' unknown, the user sees a message box and the method returns False before any SQL is
            ' built.
            Dim perCode = azSysDbDbop.GetProvinceAbbreviation(provinceName)
            If String.IsNullOrEmpty(perCode) Then
                MsgBox($"查无'{provinceName}' 省份", MsgBoxStyle.OkOnly, "错误提示")
                Return False
            End If
            ' For an abbreviation "X", these names become Rule_X_Proj_Calc_QD_CalcDescription,
            ' Rule_X_Proj_Calc_QD_XMT, Rule_X_Proj_Template_Detail and Rule_X_Proj_Calc_Template
            ' in the system database.
            Dim ttable = $"Rule_{perCode}_Proj_Calc_QD_CalcDescription"
            Dim ttable2 = $"Rule_{perCode}_Proj_Calc_QD_XMT"
            Dim ttable3 = $"Rule_{perCode}_Proj_Template_Detail"
            Dim ttable4 = $"Rule_{perCode}_Proj_Calc_Template"

            Dim nitStr As String = String.Empty
            ' All four checks run and each missing name is appended with a trailing comma. A
            ' non-empty nitStr means at least one rule table is absent.
            If azSysDbDbop.IsTableName(ttable) = False Then
                nitStr += ttable + ","
            End If
            If azSysDbDbop.IsTableName(ttable2) = False Then
                nitStr += ttable2 + ","
            End If
            If azSysDbDbop.IsTableName(ttable3) = False Then
                nitStr += ttable3 + ","
            End If
            If azSysDbDbop.IsTableName(ttable4) = False Then
                nitStr += ttable4 + ","
            End If
            If String.IsNullOrEmpty(nitStr) = False Then
                ' Unlike the province check, this failure returns False silently; the collected
                ' names are not shown.
                Return False
            End If
            Dim rtnlst As New List(Of String)

            ' All four project tables are emptied unconditionally, whatever specialty they belong
            ' to, before the full province rule set is copied in with its original IDs.
            rtnlst.Add($"delete from Proj_Calc_QD_CalcDescription")
            rtnlst.Add($"delete from Proj_Calc_QD_XMT")
            rtnlst.Add($"delete from Proj_Template_Detail")
            rtnlst.Add($"delete from Proj_Calc_Template")
            '写入计算规则模板
            For Each dt As Proj_Calc_Template In azSysDbDbop.GetAllProj_Calc_TemplateList(ttable4, "")
                rtnlst.Add($"insert into Proj_Calc_Template(id,PID ,SpecialtyName,Name,RuleValue,orderId)values({dt.ID},{dt.PID},'{SqlText(dt.SpecialtyName)}','{SqlText(dt.Name)}','{SqlText(dt.RuleValue)}',{dt.orderId})")
            Next
            '写入清单内容
            For Each dt As Proj_Template_Detail In azSysDbDbop.GetAllProj_Template_DetailList(ttable3, "")
                rtnlst.Add($"insert into Proj_Template_Detail([calc_template_Id],[Classid],[ID],[PID],[qd_no],[qd_name],[qd_dw],[countitem],[property],[addstr],[calcrule],[express],[fbName])
                              values({dt.calc_template_Id},{dt.Classid},{dt.ID},'{SqlText(dt.PID)}','{SqlText(dt.qd_no)}','{SqlText(dt.qd_name)}','{SqlText(dt.qd_dw)}','{SqlText(dt.countitem)}','{SqlText(dt.property)}','{SqlText(dt.addstr)}','{SqlText(dt.calcrule)}','{SqlText(dt.express)}','{SqlText(dt.fbName)}')")

            Next
            '写入清单内容
            For Each dt As Proj_Calc_QD_XMT In azSysDbDbop.GetAllProj_Calc_QD_XMTList(ttable2, "")
                rtnlst.Add($"insert into [Proj_Calc_QD_XMT]([PID],[fx_No],[tz_Na],[tz_Nr],[orderId])values({dt.PID},'{SqlText(dt.fx_No)}','{SqlText(dt.tz_Na)}','{SqlText(dt.tz_Nr)}','{SqlText(dt.orderId)}')")

            Next
            '写入清单描述
            For Each dt As Proj_Calc_QD_CalcDescription In azSysDbDbop.GetAllProj_Calc_QD_CalcDescriptionList(ttable, "")
                rtnlst.Add($"insert into [Proj_Calc_QD_CalcDescription]([ID],[PID],[fx_No],[Nr],[orderId])values({dt.ID},{dt.PID},'{SqlText(dt.fx_No)}','{SqlText(dt.Nr)}',{dt.orderId})")
            Next

            ' Every row of the four rule tables ends up in mDb with unchanged IDs and PIDs. That
            ' keeps template, detail, XMT and description rows linked as they are in the system
            ' database.
            Return SqlCEClass.TransactionSql(mDb, rtnlst)

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    '''  写入工程库指定专业的计算规则模板（不替换，不改变已有的的数据存在的计算规则）
    ''' </summary>
    ''' <param name="sysdb">Az3D-Base-DB-系统参数库</param>
    ''' <param name="specName">专业名称</param>
    ''' <param name="cptId">当前工程关联构件项的ID值</param>
    ''' <returns></returns>
    Public Function ImputCalcRuleSysDbByDb(ByVal sysdb As ISqlDB, ByVal provinceName As String, specName As String, cptId As String) As Boolean
        Try
            Dim azSysDbDbop As New AzSysDataDBOperationClass(sysdb)
            ' The lookup and table-existence checks are the same as in the two-argument overload.
            ' Only the rows for one specialty and one component item are replaced here.
            Dim perCode = azSysDbDbop.GetProvinceAbbreviation(provinceName)
            If String.IsNullOrEmpty(perCode) Then
                MsgBox($"查无'{provinceName}' 省份", MsgBoxStyle.OkOnly, "错误提示")
                Return False
            End If
            Dim ttable = $"Rule_{perCode}_Proj_Calc_QD_CalcDescription"
            Dim ttable2 = $"Rule_{perCode}_Proj_Calc_QD_XMT"
            Dim ttable3 = $"Rule_{perCode}_Proj_Template_Detail"
            Dim ttable4 = $"Rule_{perCode}_Proj_Calc_Template"

            Dim nitStr As String = String.Empty
            If azSysDbDbop.IsTableName(ttable) = False Then
                nitStr += ttable + ","
            End If
            If azSysDbDbop.IsTableName(ttable2) = False Then
                nitStr += ttable2 + ","
            End If
            If azSysDbDbop.IsTableName(ttable3) = False Then
                nitStr += ttable3 + ","
            End If
            If azSysDbDbop.IsTableName(ttable4) = False Then
                nitStr += ttable4 + ","
            End If
            If String.IsNullOrEmpty(nitStr) = False Then
                Return False
            End If

            Dim rtnlst As New List(Of String)

            ' Queues deletes for the project's existing templates of specName and cptId, with
            ' their details, XMT rows (pid = detail ID) and descriptions (fx_No = detail qd_no).
            ' cptId must be numeric text, because CShort throws otherwise and the Catch turns that
            ' into False.
            For Each provodel In GetProj_Calc_TemplateList(specName, CShort(cptId))
                For Each prodetailit In GetProj_Template_DetailList(provodel.ID)
                    rtnlst.Add($"delete from Proj_Calc_QD_CalcDescription  where fx_No='{SqlText(prodetailit.qd_no)}'")
                    rtnlst.Add($"delete from Proj_Calc_QD_XMT  where pid={prodetailit.ID}")
                    rtnlst.Add($"delete from Proj_Template_Detail where id={prodetailit.ID}")

                Next
                rtnlst.Add($"delete from Proj_Calc_Template where id={provodel.ID}")

            Next
            ' The next IDs are read now, while the deletes are only queued, so they reflect the
            ' tables before anything is removed. New rows get fresh IDs instead of the source IDs.
            Dim templateId = GetTableNextID("Proj_Calc_Template")
            Dim templateDetailId = GetTableNextID("Proj_Template_Detail")
            Dim mlg = GetTableNextID("Proj_Calc_QD_CalcDescription")
            '写入计算规则模板
            For Each dt As Proj_Calc_Template In azSysDbDbop.GetAllProj_Calc_TemplateList(ttable4, $"SpecialtyName='{specName?.Replace("'", "''")}' and pid={cptId} ")

                ' The template gets templateId instead of dt.ID. The details below are then linked
                ' to this new ID rather than to the source one.
                rtnlst.Add($"insert into Proj_Calc_Template(id,PID ,SpecialtyName,Name,RuleValue,orderId)values({templateId},{dt.PID},'{SqlText(dt.SpecialtyName)}','{SqlText(dt.Name)}','{SqlText(dt.RuleValue)}',{dt.orderId})")

                ' Details are found by the source template ID but written with the new templateId
                ' and templateDetailId, so the parent link is rebuilt in the project database.
                For Each dt2 As Proj_Template_Detail In azSysDbDbop.GetAllProj_Template_DetailList(ttable3, $"calc_template_Id={dt.ID}")
                    rtnlst.Add($"insert into Proj_Template_Detail([calc_template_Id],[Classid],[ID],[PID],[qd_no],[qd_name],[qd_dw],[countitem],[property],[addstr],[calcrule],[express],[fbName])
                              values({templateId},{dt2.Classid},{templateDetailId},'{SqlText(dt2.PID)}','{SqlText(dt2.qd_no)}','{SqlText(dt2.qd_name)}','{SqlText(dt2.qd_dw)}','{SqlText(dt2.countitem)}','{SqlText(dt2.property)}','{SqlText(dt2.addstr)}','{SqlText(dt2.calcrule)}','{SqlText(dt2.express)}','{SqlText(dt2.fbName)}')")


                    ' XMT rows belong to a detail through pid = source detail ID. Each copy gets
                    ' PID = templateDetailId, pointing at the detail just inserted.
                    For Each xmt As Proj_Calc_QD_XMT In azSysDbDbop.GetAllProj_Calc_QD_XMTList(ttable2, $"pid={dt2.ID}")
                        rtnlst.Add($"insert into [Proj_Calc_QD_XMT]([PID],[fx_No],[tz_Na],[tz_Nr],[orderId])values({templateDetailId},'{SqlText(xmt.fx_No)}','{SqlText(xmt.tz_Na)}','{SqlText(xmt.tz_Nr)}','{SqlText(xmt.orderId)}')")
                    Next

                    ' Descriptions are matched to a detail by fx_No = qd_no. Each copy keeps its
                    ' PID but takes the next mlg value as its ID.
                    For Each dt3 As Proj_Calc_QD_CalcDescription In azSysDbDbop.GetAllProj_Calc_QD_CalcDescriptionList(ttable, $"fx_No='{SqlText(dt2.qd_no)}'")
                        rtnlst.Add($"insert into [Proj_Calc_QD_CalcDescription]([ID],[PID],[fx_No],[Nr],[orderId])values({mlg},{dt3.PID},'{SqlText(dt3.fx_No)}','{SqlText(dt3.Nr)}',{dt3.orderId})")
                        ' Worked example: with next IDs 10, 50 and 200, one template whose two
                        ' details each have one description yields template 10, details 50 and 51,
                        ' and descriptions 200 and 201.
                        mlg += 1
                    Next
                    ' The detail counter advances only after its XMT and description rows are
                    ' queued, so they all use this detail's ID.
                    templateDetailId += 1
                Next
                templateId += 1
            Next

            Return SqlCEClass.TransactionSql(mDb, rtnlst)

        Catch ex As Exception
            Return False
        End Try
    End Function


#End Region



#Region "修改节点可选规则库数据写入工程库工程的数据"
    ''' <summary>
    ''' 写入工程库本身的计算规则模板（不改变工程库原有的计算规则）
    ''' </summary>
    ''' <param name="sysdb">Az3D-Base-DB-系统参数库</param>
    ''' <returns></returns>
    Public Function ImputCalcRuleQDDataBySysDB(ByVal sysdb As ISqlDB, ByVal provinceName As String) As Boolean
        Try
            ' The direction is reversed here. The project tables read through this instance are
            ' written into the province rule tables of sysdb.
            Dim azSysDbDbop As New AzSysDataDBOperationClass(sysdb)
            Dim rtnlst As New List(Of String)
            Dim perCode = azSysDbDbop.GetProvinceAbbreviation(provinceName)
            If String.IsNullOrEmpty(perCode) Then
                MsgBox($"查无'{provinceName}' 省份", MsgBoxStyle.OkOnly, "错误提示")
                Return False
            End If
            Dim ttable = $"Rule_{perCode}_Proj_Calc_QD_CalcDescription"
            Dim ttable2 = $"Rule_{perCode}_Proj_Calc_QD_XMT"
            Dim ttable3 = $"Rule_{perCode}_Proj_Template_Detail"
            Dim ttable4 = $"Rule_{perCode}_Proj_Calc_Template"

            Dim nitStr As String = String.Empty
            ' The ElseIf chain stops at the first missing table. The error message therefore names
            ' only one table even when several are absent.
            If azSysDbDbop.IsTableName(ttable) = False Then
                nitStr += ttable + ","
            ElseIf azSysDbDbop.IsTableName(ttable2) = False Then
                nitStr += ttable2 + ","
            ElseIf azSysDbDbop.IsTableName(ttable3) = False Then
                nitStr += ttable3 + ","
            ElseIf azSysDbDbop.IsTableName(ttable4) = False Then
                nitStr += ttable4 + ","
            End If
            If String.IsNullOrEmpty(nitStr) = False Then
                MsgBox($"查无'{nitStr}' 表名", MsgBoxStyle.OkOnly, "错误提示")
                Return False
            End If
            ' The province rule tables in sysdb are emptied first, so after the transaction they
            ' hold exactly the project's current rows.
            rtnlst.Add($"delete from {ttable}")
            rtnlst.Add($"delete from {ttable2}")
            rtnlst.Add($"delete from {ttable3}")
            rtnlst.Add($"delete from {ttable4}")
            '写入计算规则模板
            For Each dt As Proj_Calc_Template In GetAllProj_Calc_TemplateList()


                rtnlst.Add($"insert into {ttable4}(id,PID ,SpecialtyName,Name,RuleValue,orderId)values({dt.ID},{dt.PID},'{SqlText(dt.SpecialtyName)}','{SqlText(dt.Name)}','{SqlText(dt.RuleValue)}',{dt.orderId})")

            Next
            '写入清单内容
            For Each dt As Proj_Template_Detail In GetAllProj_Template_DetailList()
                rtnlst.Add($"insert into {ttable3}([calc_template_Id],[Classid],[ID],[PID],[qd_no],[qd_name],[qd_dw],[countitem],[property],[addstr],[calcrule],[express],[fbName])
                              values({dt.calc_template_Id},{dt.Classid},{dt.ID},'{SqlText(dt.PID)}','{SqlText(dt.qd_no)}','{SqlText(dt.qd_name)}','{SqlText(dt.qd_dw)}','{SqlText(dt.countitem)}','{SqlText(dt.property)}','{SqlText(dt.addstr)}','{SqlText(dt.calcrule)}','{SqlText(dt.express)}','{SqlText(dt.fbName)}')")

            Next
            '写入相同名称
            For Each dt As Proj_Calc_QD_XMT In GetAllProj_Calc_QD_XMTList()
                rtnlst.Add($"insert into [{ttable2}]([PID],[fx_No],[tz_Na],[tz_Nr],[orderId])values({dt.PID},'{SqlText(dt.fx_No)}','{SqlText(dt.tz_Na)}','{SqlText(dt.tz_Nr)}','{SqlText(dt.orderId)}')")

            Next
            '写入清单描述
            For Each dt As Proj_Calc_QD_CalcDescription In GetAllProj_Calc_QD_CalcDescriptionList()
                rtnlst.Add($"insert into [{ttable}]([ID],[PID],[fx_No],[Nr],[orderId])values({dt.ID},{dt.PID},'{SqlText(dt.fx_No)}','{SqlText(dt.Nr)}',{dt.orderId})")
            Next


            ' The transaction runs on sysdb, not mDb, because the target tables live in the system
            ' database.
            Return SqlCEClass.TransactionSql(sysdb, rtnlst)

        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "风系统、供暖系统、管道系统-数据维护"
    ''' <summary>
    ''' A literal 'False' selects the rows that are not soft-deleted. The first result table is
    ''' returned, or an empty DataTable if the query produced none.
    ''' </summary>
    Public Function GetAllNotDeletedAz_Elec_Circuit() As DataTable
        '获取所有
        Dim sql As String = $"select * from Az_Elec_Circuit where IsDelete='False'"
        mDb.SQLParameters.Clear()
        Dim dss As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(sql, dss, "获取所有没有删除的通风系统失败")
        ' Querying into a fresh DataSet and falling back to the pre-made dt means callers always
        ' get a DataTable, never Nothing.
        If dss.Tables.Count > 0 Then
            dt = dss.Tables(0)
        End If
        Return dt
    End Function
    Public Function GetAllNotDeletedAz_Elec_PowerBox() As DataTable
        '获取所有
        Dim sql As String = $"select * from Az_Elec_PowerBox where IsDelete='False'"
        mDb.SQLParameters.Clear()
        Dim dss As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(sql, dss, "获取所有没有删除的通风系统失败")
        If dss.Tables.Count > 0 Then
            dt = dss.Tables(0)
        End If
        Return dt
    End Function
    Public Function GetAllNotDeletedHVAC_SystemDic() As Dictionary(Of String, List(Of String))
        ' Groups system types under their specialty name. Rows ("A","S1"), ("A","S2") and
        ' ("B","S3") produce A → [S1, S2] and B → [S3].
        Dim rtnDic As New Dictionary(Of String, List(Of String))
        '获取所有
        Dim sql As String = $"SELECT DISTINCT [SpecialityName],[SystemType] FROM [Az_HVAC_System] Where IsDelete='False'"
        mDb.SQLParameters.Clear()
        Dim dss As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(sql, dss, "获取所有没有删除的水暖系统失败")
        If dss.Tables.Count > 0 Then
            dt = dss.Tables(0)
            For Each row As DataRow In dt.Rows
                ' Row values are Objects used directly as keys and list items, which relies on
                ' implicit conversion to String.
                If rtnDic.ContainsKey(row("SpecialityName")) Then
                    Dim templist = rtnDic(row("SpecialityName"))
                    templist.Add(row("SystemType"))
                Else
                    Dim templist As New List(Of String)
                    templist.Add(row("SystemType"))
                    rtnDic(row("SpecialityName")) = templist
                End If
            Next
        End If
        Return rtnDic
    End Function
    Public Function GetAllNotDeletedAz_HVAC_System() As DataTable
        '获取所有
        Dim sql As String = $"select ID,SystemCode,SpecialityName,SystemType,Material,Category,IsHanger,HangerDiameter,IsPaint,IsInsulation,IsDelete,KindProjId from Az_HVAC_System where IsDelete='False'"
        mDb.SQLParameters.Clear()
        Dim dss As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(sql, dss, "获取所有没有删除的通风系统失败")
        If dss.Tables.Count > 0 Then
            dt = dss.Tables(0)
        End If
        Return dt
    End Function
    ''' <summary>
    ''' ids is a comma-separated list of numeric IDs, such as "1,2,3", placed inside IN(...). The
    ''' flag is bound to the single "?" placeholder, and passing False restores soft-deleted
    ''' systems.
    ''' </summary>
    Public Function EditDeleteAz_HVAC_System(ids As String, Optional isDelete As Boolean = True) As Boolean
        '修改删除
        Dim sqlstr = $"update Az_HVAC_System Set IsDelete=? where ID In({ids})"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(isDelete)
        Return mDb.ExecuteSQLCommand(sqlstr, True, "修改通风系统失败")
    End Function
    Public Function GetAllNotDeletedPlumbing_SystemDic() As Dictionary(Of String, List(Of String))
        ' Same grouping as the HVAC dictionary, but keyed on the Speciality column of
        ' Az_Plumbing_System.
        Dim rtnDic As New Dictionary(Of String, List(Of String))


        '获取所有
        Dim sql As String = $"SELECT DISTINCT [Speciality],[SystemType] FROM [Az_Plumbing_System] Where IsDelete='False'"
        mDb.SQLParameters.Clear()
        Dim dss As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(sql, dss, "获取所有没有删除的水暖系统失败")
        If dss.Tables.Count > 0 Then
            dt = dss.Tables(0)
            For Each row As DataRow In dt.Rows
                If rtnDic.ContainsKey(row("Speciality")) Then
                    Dim templist = rtnDic(row("Speciality"))
                    templist.Add(row("SystemType"))
                Else
                    Dim templist As New List(Of String)
                    templist.Add(row("SystemType"))
                    rtnDic(row("Speciality")) = templist
                End If
            Next
        End If

        Return rtnDic
    End Function
    Public Function GetAllNotDeletedAz_Plumbing_System() As DataTable
        '获取所有
        Dim sql As String = $"Select ID,Code,Speciality,SystemType,Material,JunctionType,IsDelete,KindProjId from Az_Plumbing_System Where IsDelete='False'"
        mDb.SQLParameters.Clear()
        Dim dss As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(sql, dss, "获取所有没有删除的水暖系统失败")
        If dss.Tables.Count > 0 Then
            dt = dss.Tables(0)
        End If
        Return dt
    End Function
    ''' <summary>
    ''' An empty condition deletes every row. Otherwise the condition is appended after " where 1=1
    ''' and ", so "a=1" becomes "delete from Az_Cpt_Property  where 1=1 and  a=1".
    ''' </summary>
    Public Function DeleteAllAz_Cpt_Property(Optional where As String = "") As Boolean
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " & where
        End If
        '删除所有
        Dim sql As String = $"delete from Az_Cpt_Property {where}"
        mDb.SQLParameters.Clear()
        Return mDb.ExecuteSQLCommand(sql, True, "删除构件属性失败")
    End Function
    Public Function GetAllAz_Calc_SingleCpt(Optional where As String = "") As DataTable
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " & where
        End If
        '获取所有
        Dim sql As String = "select * from Az_Calc_SingleCpt"
        mDb.SQLParameters.Clear()
        Dim dss As New DataSet
        Dim dt As New DataTable
        mDb.QueryInterfacePara(sql, dss, "获取所有单构件集合")
        If dss.Tables.Count > 0 Then
            dt = dss.Tables(0)
        End If
        Return dt
    End Function
    ''' <summary>
    ''' The condition is built the same way as in DeleteAllAz_Cpt_Property. An empty where removes
    ''' all single-component calculation rows.
    ''' </summary>
    Public Function DeleteAllAz_Calc_SingleCpt(Optional where As String = "") As Boolean
        If Not String.IsNullOrEmpty(where) Then
            where = " where 1=1 and  " & where
        End If
        '删除所有
        Dim sql As String = $"delete from Az_Calc_SingleCpt {where}"
        mDb.SQLParameters.Clear()
        Return mDb.ExecuteSQLCommand(sql, True, "删除计算单构件失败")

    End Function
    Public Function DeleteFloorAndTypeNameAndSpecialityByAz_Calc_SingleCpt(floorNumber As Integer, typeName As String, speciality As String) As Boolean
        ' Builds a condition such as " FloorNumber=3 and speciality='S' and typeName='T' ", with
        ' quotes doubled in both text values, and lets DeleteAllAz_Calc_SingleCpt add the where
        ' prefix.
        Dim sql As String = $" FloorNumber={floorNumber} and speciality='{speciality?.Replace("'", "''")}' and typeName='{typeName?.Replace("'", "''")}' "

        Return DeleteAllAz_Calc_SingleCpt(sql)

    End Function
    Public Function IsCptNameAz_Node_HandComputation_Speciality(specialityName As String, typeName As String, cptName As String) As Boolean
        Dim dt As New DataTable
        Dim dss As New DataSet
        Dim rtnbo As Boolean = False
        ' The three values are bound in the same order as the three "?" placeholders, which is why
        ' they are added in that order below.
        Dim sql As String = $"select * from Az_Node_HandComputation_Speciality where Speciality=? and TypeName=? and CptName=?"
        mDb.SQLParameters.Clear()
        mDb.SQLParameters.Add(specialityName)
        mDb.SQLParameters.Add(typeName)
        mDb.SQLParameters.Add(cptName)
        ' True comes back only when the query succeeds and returns at least one row. A failed
        ' query also yields False, so it looks the same as "not found".
        If mDb.QueryInterfacePara(sql, dss, "查询节点手算专业失败") Then
            If dss.Tables.Count = 0 OrElse dss.Tables(0).Rows.Count = 0 Then Return rtnbo
            rtnbo = True
        End If
        Return rtnbo
    End Function
    Public Function UpdateCptNameAz_Node_HandComputation_Speciality(id As String, specialityName As String, typeName As String, cptName As String, hasdID As Integer) As Boolean
        Dim idNum As Long
        ' A non-numeric id returns False without touching the database. The parsed Long is then
        ' embedded as a number, while hasdID is embedded directly as an Integer.
        If Not Long.TryParse(id, idNum) Then Return False
        Dim sql As String = $"Update Az_Node_HandComputation_Speciality set Speciality=?,TypeName=? , CptName=?,HashID={hasdID} where id={idNum}"
        mDb.SQLParameters.Clear()
        ' The parameter order must match the Speciality, TypeName and CptName placeholders in the
        ' SET clause.
        mDb.SQLParameters.Add(specialityName)
        mDb.SQLParameters.Add(typeName)
        mDb.SQLParameters.Add(cptName)
        Return mDb.ExecuteSQLCommand(sql, True, "修改节点手算专业失败")

    End Function

#End Region

End Class
