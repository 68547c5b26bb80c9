' Loads rule and condition rows from four database tables into keyed collections on floorParam,
' for later calculation to look up: user-defined items into userDefineRuleItemQD, conditions into
' calcCondition and calcConditionQD, and methods into colCalcMethod. Each loader clears g_db's
' shared parameter list, runs a fixed select ordered by id through QueryInterfacePara, and returns
' early when there are no rows. For each row it copies the non-null columns into a new CptLib
' object, then adds that object under a string key built from some of its columns. Because a key
' that is already present is skipped, the row with the lowest id wins, and rows already in the
' collection from an earlier load are kept.
Imports System.Data.SqlClient
Imports CptLib
Imports Func
Imports CommonLib.DB
Imports SqlDbOperating.SqlPublicModule
Imports GraphicsMathLib
Imports Graphics2DLib
Imports CommonData
Imports Func.CptFunc

Partial Public Class CalcClass

    ''' <summary>
    ''' 获取自定义端部筋
    ''' </summary>
    Private Sub GetUserDefineCalcRuleItemQD()
        Dim ds As DataSet = Nothing
        Dim condi As String = ""
        ' The where clause removes rows whose 信息类别 is empty or NULL in the database; the loop
        ' below also requires 条目名称.
        condi = "select * from Slab_CalcRuleCode_qd where 信息类别<>'' order by id ASC"
        ' Clearing the parameters keeps any left on the shared g_db by an earlier call from being
        ' sent with this query, which has no parameters.
        g_db.SqlParameters.Clear()
        ' If the query call returns False, nothing is loaded and PubModule.isQDDERule is left
        ' unchanged.
        If g_db.QueryInterfacePara(condi, ds) Then
            ' Only Tables(0) is read, so the query result is assumed to have at least one table.
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                If ds IsNot Nothing Then ds.Dispose()
                ds = Nothing
                Return
            End If

            For Each dr As DataRow In ds.Tables(0).Rows
                ' A row missing either part of the key is skipped, because without both parts it
                ' has no usable key.
                If IsDBNull(dr("信息类别")) = False _
                    AndAlso dr("信息类别").ToString <> "" _
                    AndAlso IsDBNull(dr("条目名称")) = False _
                    AndAlso dr("条目名称").ToString <> "" Then
                    ' The key is 信息类别 joined directly to 条目名称, with no separator. For example,
                    ' "AB"+"C" and "A"+"BC" both give "ABC", so only the first of those rows by id
                    ' is kept.
                    If floorParam.userDefineRuleItemQD.Contains(dr("信息类别") + dr("条目名称")) = True Then
                        Continue For
                    End If
                    ' Each column below is copied only when it is not DBNull. A NULL column leaves
                    ' that field of the ModelCalcRule at its default.
                    Dim cr As New CptLib.ModelCalcRule
                    If dr("id") IsNot Nothing AndAlso Not IsDBNull(dr("id")) Then
                        cr.id = dr("id")
                    End If

                    If dr("pid") IsNot Nothing AndAlso Not IsDBNull(dr("pid")) Then
                        cr.pid = dr("pid")
                    End If

                    If dr("formula") IsNot Nothing AndAlso Not IsDBNull(dr("formula")) Then
                        cr.formula = dr("formula")
                    End If

                    If dr("description") IsNot Nothing AndAlso Not IsDBNull(dr("description")) Then
                        cr.description = dr("description")
                    End If

                    If dr("信息类别") IsNot Nothing AndAlso Not IsDBNull(dr("信息类别")) Then
                        cr.typename = dr("信息类别")
                    End If

                    If dr("条目名称") IsNot Nothing AndAlso Not IsDBNull(dr("条目名称")) Then
                        cr.countItem = dr("条目名称")
                    End If


                    If dr("method") IsNot Nothing AndAlso Not IsDBNull(dr("method")) Then
                        cr.method = dr("method")
                    End If

                    ' The key is rebuilt here the same way as in the check above, so Contains and
                    ' Add always use the same key.
                    floorParam.userDefineRuleItemQD.Add(cr, dr("信息类别") + dr("条目名称"), Nothing, Nothing)

                End If
            Next
            ' The flag is set whenever the query returned at least one row, even if every row was
            ' skipped as incomplete or duplicate.
            PubModule.isQDDERule = True
            ds.Dispose()
            ds = Nothing
        End If
    End Sub


    ''' <summary>
    ''' 获取计算条件
    ''' <para>Note:楼板或条形基础保留一份，数据结构相同</para>
    ''' </summary>
    Private Sub GetCalcCondition()
        Dim ds As DataSet = Nothing
        Dim condi As String = ""
        condi = "select * from Slab_CalcCondition order by id Asc "
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(condi, ds) Then
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                If ds IsNot Nothing Then ds.Dispose()
                ds = Nothing
                Return
            End If
            For Each dr As DataRow In ds.Tables(0).Rows
                ' tmp stays empty unless conditionDesc is present, so a row with no description is
                ' keyed by name and itemName alone.
                Dim cc As New CptLib.CalcCondition
                Dim tmp As String = String.Empty
                If dr("id") IsNot Nothing AndAlso Not IsDBNull(dr("id")) Then
                    ' CType needs id to convert to Integer; any other value raises an exception
                    ' here instead of being skipped.
                    cc.id = CType(dr("id"), Integer)
                End If
                If dr("name") IsNot Nothing AndAlso Not IsDBNull(dr("name")) Then
                    cc.name = dr("name")
                End If
                If dr("itemName") IsNot Nothing AndAlso Not IsDBNull(dr("itemName")) Then
                    cc.itemName = dr("itemName")
                End If
                If dr("conditionDesc") IsNot Nothing AndAlso Not IsDBNull(dr("conditionDesc")) Then
                    cc.conditionDesc = dr("conditionDesc")
                    Dim replaceString As String = ""
                    ' The full-width bar and "==" both act as the separator. For "A｜B" or
                    ' "A==B", tmp becomes "A". A description with neither is used whole.
                    replaceString = dr("conditionDesc").ToString.Replace("｜", "==")
                    tmp = replaceString.Substring(0, If(replaceString.IndexOf("==") >= 0, replaceString.IndexOf("=="), replaceString.Length))
                End If
                If dr("value") IsNot Nothing AndAlso Not IsDBNull(dr("value")) Then
                    cc.value = dr("value")
                End If

                If dr("valueDesc") IsNot Nothing AndAlso Not IsDBNull(dr("valueDesc")) Then
                    cc.valueDesc = dr("valueDesc")
                End If

                If dr("belong") IsNot Nothing AndAlso Not IsDBNull(dr("belong")) Then
                    cc.belong = dr("belong")
                End If

                '一样的话添加key会报错导致整个计算终止，导致部分构件丢失
                If floorParam.calcCondition.Contains(dr("name") & dr("itemName") & tmp) Then Continue For
                floorParam.calcCondition.Add(cc, dr("name") & dr("itemName") & tmp, Nothing, Nothing)
            Next

            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Does the same work as GetCalcCondition, but reads Slab_CalcCondition_qd and fills
    ''' calcConditionQD. Both the key and the rule that the first row wins are the same.
    ''' </summary>
    Private Sub GetCalcConditionQD()
        Dim ds As DataSet = Nothing
        Dim condi As String = ""
        condi = "select * from Slab_CalcCondition_qd order by id Asc "
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(condi, ds) Then
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                If ds IsNot Nothing Then ds.Dispose()
                ds = Nothing
                Return
            End If
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim cc As New CptLib.CalcCondition
                Dim tmp As String = String.Empty
                If dr("id") IsNot Nothing AndAlso Not IsDBNull(dr("id")) Then
                    cc.id = CType(dr("id"), Integer)
                End If
                If dr("name") IsNot Nothing AndAlso Not IsDBNull(dr("name")) Then
                    cc.name = dr("name")
                End If
                If dr("itemName") IsNot Nothing AndAlso Not IsDBNull(dr("itemName")) Then
                    cc.itemName = dr("itemName")
                End If
                If dr("conditionDesc") IsNot Nothing AndAlso Not IsDBNull(dr("conditionDesc")) Then
                    cc.conditionDesc = dr("conditionDesc")
                    Dim replaceString As String = ""
                    ' The same separator rule as in GetCalcCondition: the full-width bar becomes
                    ' "==", and only the text before the first "==" goes into the key.
                    replaceString = dr("conditionDesc").ToString.Replace("｜", "==")
                    tmp = replaceString.Substring(0, If(replaceString.IndexOf("==") >= 0, replaceString.IndexOf("=="), replaceString.Length))
                End If
                If dr("value") IsNot Nothing AndAlso Not IsDBNull(dr("value")) Then
                    cc.value = dr("value")
                End If

                If dr("valueDesc") IsNot Nothing AndAlso Not IsDBNull(dr("valueDesc")) Then
                    cc.valueDesc = dr("valueDesc")
                End If

                If dr("belong") IsNot Nothing AndAlso Not IsDBNull(dr("belong")) Then
                    cc.belong = dr("belong")
                End If

                ' Checking first avoids the duplicate-key failure described in GetCalcCondition;
                ' if two rows share a key, the row with the lower id is kept.
                If Not floorParam.calcConditionQD.Contains(dr("name") & dr("itemName") & tmp) Then                  '需要判断唯一性
                    floorParam.calcConditionQD.Add(cc, dr("name") & dr("itemName") & tmp, Nothing, Nothing)
                End If
            Next

            ds.Dispose()
            ds = Nothing
        End If
    End Sub


    ''' <summary>
    ''' 获取计算方法
    ''' </summary>
    Private Sub GetCalcMethod()
        Dim ds As DataSet = Nothing
        Dim condi As String = ""
        condi = "select * from Slab_calcmethod order by id Asc "
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(condi, ds) Then
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                If ds IsNot Nothing Then ds.Dispose()
                ds = Nothing
                Return
            End If
            For Each dr As DataRow In ds.Tables(0).Rows
                ' Unlike the condition loaders, this loader puts no part of any description into
                ' the key, so rows are told apart only by typename and rulename.
                Dim cm As New CptLib.CalcMethod
                If dr("id") IsNot Nothing AndAlso Not IsDBNull(dr("id")) Then
                    cm.id = CType(dr("id"), Integer)
                End If

                If dr("typename") IsNot Nothing AndAlso Not IsDBNull(dr("typename")) Then
                    cm.typename = dr("typename")
                End If
                If dr("rulename") IsNot Nothing AndAlso Not IsDBNull(dr("rulename")) Then
                    cm.rulename = dr("rulename")
                End If
                If dr("ruleContent") IsNot Nothing AndAlso Not IsDBNull(dr("ruleContent")) Then
                    cm.ruleContent = dr("ruleContent")
                End If
                If dr("mode") IsNot Nothing AndAlso Not IsDBNull(dr("mode")) Then
                    cm.mode = dr("mode")
                End If
                If dr("desp") IsNot Nothing AndAlso Not IsDBNull(dr("desp")) Then
                    cm.desp = dr("desp")
                End If
                If dr("remark") IsNot Nothing AndAlso Not IsDBNull(dr("remark")) Then
                    cm.remark = dr("remark")
                End If

                ' The key is typename joined to rulename with no separator. For example, a second
                ' row with the same "T" and "R" gives "TR" again and is dropped, even if its
                ' ruleContent or mode is different.
                If Not floorParam.colCalcMethod.Contains(dr("typename") & dr("rulename")) Then
                    floorParam.colCalcMethod.Add(cm, dr("typename") & dr("rulename"), Nothing, Nothing)
                End If
            Next

            ' The DataSet is disposed only on this path and on the empty-result path. When the
            ' query call returns False, no DataSet is disposed here.
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

End Class
