Imports Autodesk.Revit.DB

Imports RevitTranCxSolid

Imports BaseCADLib.CPTCalc.CalcClassGlobal
Imports CADLib.Utils
Imports CPTCalc.EnumDuct
Imports CPTCalc.ModuleConst
Imports FuncLib
Imports GeoLib
Imports SqlDB.Point_operate
Imports SqlDB.Pub
Imports SqlDB.Pub_Class
Imports SqlDB.User_operate
Imports TPrjClass
Imports TPrj
Imports C2.AEECModeParam
Imports C4.ComponentParam

Imports C4
Imports C5.EnumComponent
Imports BaseControlLib.启动窗体
Imports SqlDB
Imports SqlDbOperating
Imports BaseControlLib.教学实训
Imports BaseControlLib.HandleModProcess
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports C5.EnumComponent.EnumEquType
Imports CptLib
Imports CADLib.Model
Imports CADLib
Imports FuncLib.DrawProManag
Imports FuncLib.Common
Imports Autodesk.Revit.DB.Electrical
Imports GraphicsMathLib
Imports Autodesk.Revit.UI.Selection
Imports FuncLib.ExcelWrite
Imports CPTCalc.Enum_PipeCalc
Imports CPTCalc.额定工况热力等级


Partial Public Class CalcClass


    '获取企业定额计算次数
    Private Sub GetEnterpriseCalcCount()
        Dim dataSet As DataSet = Nothing

        '从模型构件-企业工程量定额关联表(gui_model_jointequipquota_enterprise)获取数据
        Dim strSql As String = ""
        strSql = StrQuotaModelCont
        g_db.SqlParameters.Clear()
        Dim maxId As Integer = 0
        If g_db.QueryInterfacePara(strSql, dataSet) Then
            If dataSet Is Nothing OrElse dataSet.Tables(0).Rows.Count = 0 Then
                If dataSet IsNot Nothing Then dataSet.Dispose()
                dataSet = Nothing
            Else
                For Each row As DataRow In dataSet.Tables(0).Rows
                    Dim coll As Collection
                    If floorParam.enterpriseCalcCount.Contains(CStr(row("modelname"))) Then
                        coll = floorParam.enterpriseCalcCount.Item(CStr(row("modelname")))
                    Else
                        coll = New Collection()
                        floorParam.enterpriseCalcCount.Add(coll, CStr(row("modelname")))
                    End If
                    Dim calcCount As New CalcCount
                    calcCount.id = CInt(row("id"))
                    calcCount.pid = CInt(row("pid"))
                    If Not row("modelname") Is Nothing AndAlso Not IsDBNull(row("modelname")) Then
                        calcCount.className = CStr(row("modelname"))
                    End If
                    If Not row("code") Is Nothing AndAlso Not IsDBNull(row("code")) Then
                        calcCount.qdNo = CStr(row("code"))
                    End If
                    If Not row("name") Is Nothing AndAlso Not IsDBNull(row("name")) Then
                        calcCount.qdName = CStr(row("name"))
                    End If
                    If Not row("dw") Is Nothing AndAlso Not IsDBNull(row("dw")) Then
                        calcCount.unit = CStr(row("dw"))
                    End If
                    If Not row("countitem") Is Nothing AndAlso Not IsDBNull(row("countitem")) Then
                        calcCount.countItem = CStr(row("countitem"))
                    End If
                    If Not row("prop") Is Nothing AndAlso Not IsDBNull(row("prop")) Then
                        calcCount.prop = CStr(row("prop"))
                    End If
                    If Not row("addstr") Is Nothing AndAlso Not IsDBNull(row("addstr")) Then
                        calcCount.addStr = CStr(row("addstr"))
                    End If
                    If Not row("calcModel") Is Nothing AndAlso Not IsDBNull(row("calcModel")) Then
                        calcCount.calcModel = CStr(row("calcModel"))
                    End If
                    If Not coll.Contains(calcCount.countItem + calcCount.addStr) Then
                        maxId = Math.Max(calcCount.id, maxId)
                        coll.Add(calcCount, calcCount.countItem + calcCount.addStr)
                    End If
                Next
                dataSet.Dispose()
                dataSet = Nothing
            End If
        End If

        '从自定义构件 - 企业工程量定额 (gui_userdefine_jointequipquota_enterprise)获取数据
        strSql = StrUserdefineJointCont
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, dataSet) Then
            If dataSet Is Nothing OrElse dataSet.Tables(0).Rows.Count = 0 Then
                If dataSet IsNot Nothing Then dataSet.Dispose()
                dataSet = Nothing
            Else
                For Each row As DataRow In dataSet.Tables(0).Rows
                    Dim coll As Collection
                    If floorParam.enterpriseCalcCount.Contains(CStr(row("modelname"))) Then
                        coll = floorParam.enterpriseCalcCount.Item(CStr(row("modelname")))
                    Else
                        coll = New Collection()
                        floorParam.enterpriseCalcCount.Add(coll, CStr(row("modelname")))
                    End If
                    Dim calcCount As New CalcCount
                    calcCount.id = CInt(row("id"))
                    calcCount.pid = CInt(row("pid"))
                    If Not row("modelname") Is Nothing AndAlso Not IsDBNull(row("modelname")) Then
                        calcCount.className = CStr(row("modelname"))
                    End If
                    If Not row("code") Is Nothing AndAlso Not IsDBNull(row("code")) Then
                        calcCount.qdNo = CStr(row("code"))
                    End If
                    If Not row("name") Is Nothing AndAlso Not IsDBNull(row("name")) Then
                        calcCount.qdName = CStr(row("name"))
                    End If
                    If Not row("dw") Is Nothing AndAlso Not IsDBNull(row("dw")) Then
                        calcCount.unit = CStr(row("dw"))
                    End If
                    If Not row("countitem") Is Nothing AndAlso Not IsDBNull(row("countitem")) Then
                        calcCount.countItem = CStr(row("countitem"))
                    End If
                    calcCount.prop = "自定义"
                    If Not row("addstr") Is Nothing AndAlso Not IsDBNull(row("addstr")) Then
                        calcCount.addStr = CStr(row("addstr"))
                    End If

                    If Not row("calcModel") Is Nothing AndAlso Not IsDBNull(row("calcModel")) Then
                        calcCount.calcModel = CStr(row("calcModel"))
                    End If

                    If calcCount.addStr = "" AndAlso Not coll.Contains(calcCount.countItem + calcCount.addStr) Then
                        maxId += 1
                        calcCount.id = maxId
                        coll.Add(calcCount, calcCount.countItem + calcCount.addStr)
                    End If
                Next
            End If
        End If

        '插入到gui_enterprise_quota_calc_condition表中
        strSql = StrDeleteQuotaModelCont
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(strSql, True, "", CommandType.Text)

        For Each o In floorParam.enterpriseCalcCount
            For Each calcCount As CalcCount In o
                strSql = String.Format(StrInsertQuotaModelCont, calcCount.id, calcCount.pid, calcCount.qdNo, calcCount.qdName, calcCount.unit, _
                             calcCount.countItem, calcCount.addStr, "", calcCount.prop, calcCount.calcModel, "", _
                             calcCount.id, "")
                g_db.SqlParameters.Clear()
                g_db.ExecSQLPara(strSql, True, "", CommandType.Text)
            Next
        Next
    End Sub

    '获取计算规则构件
    Private Sub GetCalcRuleItem()
        Dim dataSet As DataSet = Nothing

        '从计算规则构件表(gui_model_calculation_rule_excel)获取数据
        Dim strSql As String = ""
        strSql = StrCalcRuleItem
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, dataSet) Then
            If dataSet Is Nothing OrElse dataSet.Tables(0).Rows.Count = 0 Then
                If dataSet IsNot Nothing Then dataSet.Dispose()
                dataSet = Nothing
                Exit Sub
            Else
                For Each row As DataRow In dataSet.Tables(0).Rows
                    Dim coll As Collection
                    If floorParam.modelRuleItem.Contains(CStr(row("modelname"))) Then
                        coll = floorParam.modelRuleItem.Item(CStr(row("modelname")))
                    Else
                        coll = New Collection()
                        floorParam.modelRuleItem.Add(coll, CStr(row("modelname")))
                    End If
                    Dim modelcalcrule As New ModelCalcRule
                    If Not row("id") Is Nothing AndAlso Not IsDBNull(row("id")) Then
                        modelcalcrule.id = CInt(row("id"))
                    End If
                    If Not row("pid") Is Nothing AndAlso Not IsDBNull(row("pid")) Then
                        modelcalcrule.pid = CInt(row("pid"))
                    End If
                    If Not row("formula") Is Nothing AndAlso Not IsDBNull(row("formula")) Then
                        modelcalcrule.formula = CStr(row("formula"))
                    End If
                    If Not row("part") Is Nothing AndAlso Not IsDBNull(row("part")) Then
                        modelcalcrule.model = CStr(row("part"))
                    End If
                    If Not row("description") Is Nothing AndAlso Not IsDBNull(row("description")) Then
                        modelcalcrule.description = CStr(row("description"))
                    End If
                    If Not row("modelname") Is Nothing AndAlso Not IsDBNull(row("modelname")) Then
                        modelcalcrule.typename = CStr(row("modelname"))
                    End If
                    If Not row("countitem") Is Nothing AndAlso Not IsDBNull(row("countitem")) Then
                        modelcalcrule.countItem = CStr(row("countitem"))
                    End If

                    coll.Add(modelcalcrule)
                Next
                dataSet.Dispose()
                dataSet = Nothing
            End If
        End If
    End Sub

    '获取自定义规则构件
    Private Sub GetUserDefineCalcRuleItem()
        Dim dataSet As DataSet = Nothing

        '从自定义构件 - 计算规则构件表(gui_userdefine_calculation_rule_excel)获取数据
        Dim strSql As String = ""
        strSql = StrUserdefineCalcRuleCont
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, dataSet) Then
            If dataSet Is Nothing OrElse dataSet.Tables(0).Rows.Count = 0 Then
                If dataSet IsNot Nothing Then dataSet.Dispose()
                dataSet = Nothing
                Exit Sub
            Else
                For Each row As DataRow In dataSet.Tables(0).Rows
                    If Not IsDBNull(row("modelname")) AndAlso Not row("modelname") = "" AndAlso Not IsDBNull(row("countitem")) _
                    AndAlso Not row("countitem") = "" AndAlso Not floorParam.userDefineRuleItem.Contains(CStr(row("modelname") + row("countitem"))) Then
                        Dim modelCalcRule As New ModelCalcRule
                        If Not row("id") Is Nothing AndAlso Not IsDBNull(row("id")) Then
                            modelCalcRule.id = CInt(row("id"))
                        End If
                        If Not row("pid") Is Nothing AndAlso Not IsDBNull(row("pid")) Then
                            modelCalcRule.pid = CInt(row("pid"))
                        End If
                        If Not row("formula") Is Nothing AndAlso Not IsDBNull(row("formula")) Then
                            modelCalcRule.formula = CStr(row("formula"))
                        End If

                        If Not row("description") Is Nothing AndAlso Not IsDBNull(row("description")) Then
                            modelCalcRule.description = CStr(row("description"))
                        End If
                        If Not row("modelname") Is Nothing AndAlso Not IsDBNull(row("modelname")) Then
                            modelCalcRule.typename = CStr(row("modelname"))
                        End If
                        If Not row("countitem") Is Nothing AndAlso Not IsDBNull(row("countitem")) Then
                            modelCalcRule.countItem = CStr(row("countitem"))
                        End If
                        If Not row("method") Is Nothing AndAlso Not IsDBNull(row("method")) Then
                            modelCalcRule.method = CStr(row("method"))
                        End If
                        floorParam.userDefineRuleItem.Add(modelCalcRule, CStr(row("modelname") + row("countitem")))

                    End If
                Next
                dataSet.Dispose()
                dataSet = Nothing
            End If
        End If
    End Sub


End Class
