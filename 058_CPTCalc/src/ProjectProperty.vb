' Reads project-level settings: four rule-scored values, and threshold values stored in a settings
' database chosen by the current rule type. GetCGZJCCondition calls
' GetProjectSettingDefaultCondition. That call reads the rule type from the main database's
' CPT_JLConditions table, writes it back through its ByRef argument, and opens the matching
' settings file beside the executing assembly. The returned rows are then sorted by Type into the
' ByRef thresholds and some outer fields. GetArrayResult splits list-shaped threshold text into
' numbers, and GetMTJZJCProvinceIndex maps a rule name to an adjustment index.
Imports Autodesk.Revit.DB
Imports SqlDB
Imports SqlDbOperating
Imports SqlDbOperating.DBOperationClass
Imports System.IO

Public Class ProjectProperty
    ''' <summary>
    ''' The four rule-name constants that GetLTTJParam hands on; the same four names are also the
    ''' keys of the Collection built by GetProjectPropertyVales.
    ''' </summary>
    Public Shared s_Name() As String = New String() {GN_RULE_NAME_Luhan_2014, GN_RULE_NAME_Hunan_2015, GN_RULE_NAME_Guangdong_2015, GN_RULE_NAME_Beijing_2020}

    ''' <summary>
    ''' 获取绿建评价信息，该信息起为辅助指标
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLTTJParam(ByVal doc As Autodesk.Revit.DB.Document) As Microsoft.VisualBasic.Collection
        Dim result As New Microsoft.VisualBasic.Collection
        Dim arrts As New ArrayList
        arrts.AddRange(s_Name)
        Return GetProjectPropertyVales(doc, arrts)
    End Function

    ''' <summary>
    ''' 获取传入参数相对应的属性
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="arrName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetProjectPropertyVales(ByVal doc As Autodesk.Revit.DB.Document, ByVal arrName As ArrayList) As Microsoft.VisualBasic.Collection
        Dim result As New Microsoft.VisualBasic.Collection 'key:属性名称， value：属性值
        Dim strCondition1 As String = GN_RULE_NAME_Luhan_2014
        Dim strCondition2 As String = GN_RULE_NAME_Hunan_2015
        Dim strCondition3 As String = GN_RULE_NAME_Guangdong_2015
        Dim strCondition4 As String = GN_RULE_NAME_Beijing_2020

        ' Each value is looked up by name and stored as a Double under that same name; null, empty
        ' or non-numeric text is stored as 0, so callers find all four keys. Because the names are
        ' Collection keys, two equal names would make Add raise an error.
        Dim strValue1 As String = GetPrj_Information(strCondition1)
        Dim strValue2 As String = GetPrj_Information(strCondition2)
        Dim strValue3 As String = GetPrj_Information(strCondition3)
        Dim strValue4 As String = GetPrj_Information(strCondition4)

        ' For example, a stored "12.5" gives 12.5, while an empty string or "n/a" gives 0.
        If Not strValue1 Is Nothing AndAlso strValue1.Length > 0 AndAlso IsNumeric(strValue1) Then
            result.Add(CDbl(strValue1), strCondition1)
        Else
            result.Add(0, strCondition1)
        End If

        If Not strValue2 Is Nothing AndAlso strValue2.Length > 0 AndAlso IsNumeric(strValue2) Then
            result.Add(CDbl(strValue2), strCondition2)
        Else
            result.Add(0, strCondition2)
        End If

        If Not strValue3 Is Nothing AndAlso strValue3.Length > 0 AndAlso IsNumeric(strValue3) Then
            result.Add(CDbl(strValue3), strCondition3)
        Else
            result.Add(0, strCondition3)
        End If

        If Not strValue4 Is Nothing AndAlso strValue4.Length > 0 AndAlso IsNumeric(strValue4) Then
            result.Add(CDbl(strValue4), strCondition4)
        Else
            result.Add(0, strCondition4)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Fills the threshold outputs from the settings rows. Only CGCondition, GDCGCondition and
    ''' ZJCCondition get defaults (3600, 8000, 1000). The other ByRef outputs keep the caller's
    ''' values unless a matching row sets them. curCalcRuleName is passed ByRef, so the lookup also
    ''' updates it to the rule type read from the database.
    ''' </summary>
    Public Shared Sub GetCGZJCCondition(ByVal doc As Autodesk.Revit.DB.Document, ByRef CGCondition As Double, ByRef GDCGCondition As Double, ByRef ZJCCondition As Double, _
    ByRef MTJCondition As Double, ByRef MTJZJCCondition As Double, ByRef QTCGCondition As Double, ByRef QTCGZJCCondition As Double)

        Dim tempDS As DataSet = Nothing

        ' Any failure in the lookup is treated like missing settings, falling back to the defaults
        ' below.
        Try
            tempDS = GetProjectSettingDefaultCondition(g_db, doc, curCalcRuleName)
        Catch ex As Exception
            tempDS = Nothing
        End Try

        If tempDS Is Nothing OrElse tempDS.Tables.Count = 0 Then
            CGCondition = 3600
            GDCGCondition = 8000
            ZJCCondition = 1000
            Return
        End If
        ' No row type sets GDCGCondition, so a nonzero value from the caller is kept and only zero
        ' becomes 8000.
        If GDCGCondition = 0 Then
            GDCGCondition = 8000
        End If

        ' Rows are applied in order, so when several rows share a Type the last one wins; a Type
        ' matching none of the four options is ignored.
        For Each dr As DataRow In tempDS.Tables(0).Rows
            Dim strType As String = If(IsDBNull(dr("Type")), Nothing, CStr(dr("Type")))
            Dim strJLCondtion As String = If(IsDBNull(dr("CPT_JLCG")), Nothing, CStr(dr("CPT_JLCG")))
            Dim strJLZJCCondition As String = If(IsDBNull(dr("CPT_JLZJC")), Nothing, CStr(dr("CPT_JLZJC")))

            Select Case strType
                Case JL_XMSZ_OPTION
                    ' Numeric text goes to the Double output by implicit conversion. Other text,
                    ' such as a list like "0:200;2500:1000;", is kept whole in JLCGCondition, in
                    ' the form GetArrayResult splits.
                    If Not strJLCondtion Is Nothing AndAlso Not IsDBNull(strJLCondtion) Then
                        If IsNumeric(strJLCondtion) Then
                            CGCondition = strJLCondtion
                        Else
                            JLCGCondition = strJLCondtion
                        End If
                    End If

                    If Not strJLZJCCondition Is Nothing AndAlso Not IsDBNull(strJLZJCCondition) Then
                        If IsNumeric(strJLZJCCondition) Then
                            ZJCCondition = strJLZJCCondition
                        Else
                            JLZJCCondition = strJLZJCCondition
                        End If
                    End If
                ' For this and the following types, the text is assigned with no numeric check,
                ' relying on implicit string-to-Double conversion.
                Case QT_XMSZ_OPTION
                    If Not strJLCondtion Is Nothing AndAlso Not IsDBNull(strJLCondtion) Then
                        QTCGCondition = strJLCondtion
                    End If

                    If Not strJLZJCCondition Is Nothing AndAlso Not IsDBNull(strJLZJCCondition) Then
                        QTCGZJCCondition = strJLZJCCondition
                    End If
                Case ML_XMSZ_OPTION
                    If Not strJLCondtion Is Nothing AndAlso Not IsDBNull(strJLCondtion) Then
                        MTJCondition = strJLCondtion
                    End If

                    If Not strJLZJCCondition Is Nothing AndAlso Not IsDBNull(strJLZJCCondition) Then
                        MTJZJCCondition = strJLZJCCondition
                    End If
                Case ZHJS_XMSZ_OPTION
                    If Not strJLCondtion Is Nothing AndAlso Not IsDBNull(strJLCondtion) Then
                        ZHJSJCGCondition = strJLCondtion
                    End If

                    If Not strJLZJCCondition Is Nothing AndAlso Not IsDBNull(strJLZJCCondition) Then
                        ZHJSJZJCCondition = strJLZJCCondition
                    End If
            End Select
        Next

        ' Applied after the loop so that a missing or zero value still leaves a usable threshold;
        ' for example, a JL row whose CPT_JLCG is "0" ends as 3600.
        If CGCondition = 0 Then
            CGCondition = 3600
        End If

        If ZJCCondition = 0 Then
            ZJCCondition = 1000
        End If
    End Sub

    ''' <summary>
    ''' 获取工程设置通风与空调板块设置参数
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns>返回值：Nothing。函数运行中出现异常; 非Nothing获取到所需的信息</returns>
    ''' <remarks></remarks>
    Public Shared Function GetProjectSettingDefaultCondition(ByVal dbConn As SqlDB.DbClass, ByVal doc As Autodesk.Revit.DB.Document, ByRef curProvince As String) As DataSet
        ' The first step reads the main database; only the first row's CPT_RULETYPE is used from
        ' it.
        Dim strSQL As String = "select * from CPT_JLConditions"
        Dim tempDS As New DataSet()

        dbConn.QueryInterfacePara(strSQL, tempDS, "")

        If tempDS Is Nothing OrElse tempDS.Tables.Count = 0 OrElse tempDS.Tables(0).Rows.Count = 0 Then Return Nothing
        Dim curProvinceValue As String = ""

        If Not Convert.IsDBNull(tempDS.Tables(0).Rows(0)("CPT_RULETYPE")) Then curProvinceValue = tempDS.Tables(0).Rows(0)("CPT_RULETYPE").ToString

        ' The rule type is written back to the caller before the file check, so it is updated even
        ' when the method then returns Nothing.
        curProvince = curProvinceValue

        ' The path is the assembly folder, then the sub-folder constant, then the rule type, then
        ' the file name, so each rule type has its own settings file.
        Dim strDbPath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & GN_JL_SETTING_FILE_SUB_FOLDER & curProvinceValue & GN_JL_SETTING_FILE_NAME

        If Not System.IO.File.Exists(strDbPath) Then
            Return Nothing
        End If

        ' A separate connection opens the per-rule file. Its query fills the same DataSet the
        ' first query used, and that DataSet is what the caller reads.
        Dim dbConnFile As New DbClass()

        dbConnFile.DbLogin(strDbPath, "DB_PASSWORD_PLACEHOLDER")

        strSQL = "select * from Setting_General_JL"

        dbConnFile.SqlParameters.Clear()
        dbConnFile.QueryInterfacePara(strSQL, tempDS, "")

        Return tempDS
    End Function

    ''' <summary>
    ''' 集成采光和照明的三个限值的条件
    ''' </summary>
    ''' <param name="strJLCondtion"></param>
    ''' <param name="strJLZJCCondition"></param>
    ''' <param name="jccgs"></param>
    ''' <param name="jlzjcs"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetJLCGZJCCondition(ByVal strJLCondtion As String, ByVal strJLZJCCondition As String, ByRef jccgs() As Double, ByRef jlzjcs() As Double)
        '获取采光系数
        jccgs = GetArrayResult(strJLCondtion)

        '获取投入无量纲光量
        jlzjcs = GetArrayResult(strJLZJCCondition)
    End Sub

    ''' <summary>
    ''' 0:200;2500:1000;
    ''' 解析的值：0,200,2500,1000
    ''' </summary>
    ''' <param name="strValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetArrayResult(ByVal strValue As String) As Double()
        ' Each character is tested on its own: digits and decimal points build up the current number
        ' and any other character closes it; adjacent separators add nothing. "0:200;2500:1000;"
        ' gives 0, 200, 2500, 1000. A number with no
        ' character after it is never stored, so the list must end with a separator. Empty or
        ' Nothing input returns Nothing, not an empty array.
        Dim result() As Double = Nothing

        If strValue Is Nothing OrElse strValue.Length = 0 Then Return result

        Dim strTemp As String = String.Empty

        For i As Integer = 0 To strValue.Length - 1
            ' Only one character is tested at a time, so a sign such as "-" ends the current
            ' number instead of joining it.
            If IsNumeric(strValue(i)) OrElse strValue(i) = "."c Then
                strTemp = strTemp + strValue(i)
            ElseIf strTemp.Length > 0 Then
                If result Is Nothing Then
                    ReDim result(0)
                Else
                    ' The new upper bound equals the old length, which grows the array by one: a
                    ' length of 2 becomes 3, and both earlier values are kept.
                    ReDim Preserve result(result.Length)
                End If

                ' The collected text becomes a Double through implicit conversion on assignment.
                result(result.Length - 1) = strTemp
                strTemp = String.Empty
            End If
        Next

        Return result
    End Function


    ''' <summary>
    ''' 获取目体积修正调整的索引
    ''' 北京2020规则 返回1
    ''' 湖南2015规则 返回2
    ''' 广东2015规则 返回4
    ''' 其他规则 返回1
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>后期如果新增了省份的规则，可以在添加到Select case中</remarks>
    Public Shared Function GetMTJZJCProvinceIndex(ByVal curProvinceCalcRuleName As String) As Integer
        ' Names shorter than two characters cannot supply a two-character prefix, so they take the
        ' default 1 before Substring runs.
        If curProvinceCalcRuleName Is Nothing OrElse curProvinceCalcRuleName.Length = 0 OrElse curProvinceCalcRuleName.Length = 1 Then
            Return 1
        Else
            Dim curProvinceCalcRuleNameStr As String = curProvinceCalcRuleName.Substring(0, 2)

            ' Matching uses only the first two characters. For example, "Hunan 2015" gives "Hu"
            ' and returns 2, and "广东2015" gives "广东" and returns 4. Any unmatched prefix returns
            ' 1.
            Select Case curProvinceCalcRuleNameStr
                Case "北京", "Be", "Bj", "Beijing", "北", "B"
                    Return 1
                Case "湖南", "Hu", "Hn", "Hunan", "湖", "H"
                    Return 2
                Case "广东", "Gu", "Gd", "GuangDong", "广", "G"
                    Return 4
                Case "江西", "Jx", "Ji", "jiangxi", "江", "J"
                    Return 5
                Case Else
                    Return 1
            End Select
        End If
    End Function
End Class
