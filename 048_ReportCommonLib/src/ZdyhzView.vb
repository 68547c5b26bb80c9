' Turns per-component quantity results into a pivoted custom summary and shows it in a DevExpress
' TreeList; the results come either from a database query or from a table the caller supplies.
' Entry is BindZdyhzbData, given a selected TreeNode or a class name. It builds the column list
' from the class's active characters and count items, then calls
' BindZdyhzDataByCharacterAndCountItem, which fetches rows with GetZdyhzDatatable, filters and
' rewrites them, may merge identical rows, sorts, binds, and adds subtotal and 总计 nodes. Every
' GetZdyhzDatatable variant splits the 特征 string into name∈value pairs, makes one column per
' feature and per 计算项目, and ends in CopyDatatable. CopyDatatable cuts the table down to the header
' columns and drops rows whose count items are all zero or blank. The subtotal helpers work on the
' bound TreeList's nodes, so they must run after the data source is set.
Imports System.Data.SqlClient
Imports System.Text
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports SqlDbOperating
Imports System.Xml
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports System.Linq

''' <summary>
''' The class keeps no fields of its own. Apart from the database handles g_db and g_Azdb, it works
''' only on what it is passed. That includes the ReportCharacter lists stored under each class name
''' in dicCharacter, whose first entry carries the class-wide union flag and total mode.
''' </summary>
Public Class ZdyhzView

#Region "--------------------显示自定义汇总表数据-------------------"
    ''' <summary>
    ''' 显示自定义汇总表数据
    ''' </summary>
    ''' <param name="node">树控件中选中的构件类型节点</param>
    ''' <param name="isQDRule">是否清单匹配 true：是 false：否</param>
    ''' <param name="tvZdyData">自定义数据显示树控件</param>
    ''' <param name="isReArrangeTitle">是否重新排列列标题</param>
    ''' <param name="configurationName">配置文件名称</param>
    ''' <param name="dicCharacter">特征字典集</param>
    ''' <param name="dicCountItem">计算项目字典集</param>
    ''' <param name="calcMode">计算模式</param>
    ''' <param name="isContainSumNode">是否包含合计节点</param>
    ''' <param name="tlZdyhzbData">展示自定义汇总表数据控件</param>
    Public Sub BindZdyhzbData(ByVal node As TreeNode, ByVal isQDRule As Boolean, ByVal tvZdyData As System.Windows.Forms.TreeView,
                              ByVal isReArrangeTitle As Boolean, ByVal configurationName As String,
                              ByVal dicCharacter As Dictionary(Of String, ArrayList), ByVal dicCountItem As Dictionary(Of String, ArrayList),
                              ByVal calcMode As CalculationMode, ByVal isContainSumNode As Boolean, ByRef tlZdyhzbData As TreeList)
        ' Root nodes are not component classes. The parent node's text is read further down, so a
        ' root node would have nothing to supply there.
        If node.Level = 0 Then
            Exit Sub
        End If

        ' Both dictionaries must exist and both must hold the node's text as a key. Otherwise the
        ' method returns without changing the highlight or the grid.
        If dicCharacter Is Nothing OrElse dicCountItem Is Nothing Then
            Exit Sub
        End If

        If Not dicCharacter.ContainsKey(node.Text) OrElse Not dicCountItem.ContainsKey(node.Text) Then
            Exit Sub
        End If

        Dim tn As TreeNode
        ' Clears the previous highlight across the whole tree. Top-level nodes are set white here,
        ' and SetColor recurses through every level below them, so only the clicked node stays
        ' blue afterwards.
        For i As Integer = 0 To tvZdyData.Nodes.Count - 1
            tn = tvZdyData.Nodes(i)
            tn.BackColor = Color.White
            If tn.Nodes.Count <> 0 Then
                SetColor(tn)
            End If
        Next

        tn = node
        tn.BackColor = Color.SkyBlue

        Dim classname As String = node.Text
        ' The parent node's label becomes specName. Only the non-TJ row source (dtAddRows) reads
        ' it, where it must match the 专业名称 column of the caller's table.
        Dim specialName As String = node.Parent.Text

        ' Nothing is passed as the data table. Only the non-TJ branch of the row fetch reads that
        ' table, so this overload has a row source only where rows come from the database.
        BindZdyhzbData(classname, isQDRule, isReArrangeTitle, configurationName, dicCharacter, dicCountItem, calcMode, isContainSumNode, tlZdyhzbData, Nothing, specialName, "")

        Exit Sub
    End Sub


    ''' <summary>
    ''' 显示自定义汇总表数据
    ''' </summary>
    ''' <param name="node">树控件中选中的构件类型节点</param>
    ''' <param name="isQDRule">是否清单匹配 true：是 false：否</param>
    ''' <param name="tvZdyData">自定义数据显示树控件</param>
    ''' <param name="isReArrangeTitle">是否重新排列列标题</param>
    ''' <param name="configurationName">配置文件名称</param>
    ''' <param name="dicCharacter">特征字典集</param>
    ''' <param name="dicCountItem">计算项目字典集</param>
    ''' <param name="calcMode">计算模式</param>
    ''' <param name="isContainSumNode">是否包含合计节点</param>
    ''' <param name="dtData"></param>
    ''' <param name="tlZdyhzbData">展示自定义汇总表数据控件</param>
    Public Sub BindZdyhzbData(ByVal node As TreeNode, ByVal isQDRule As Boolean, ByVal tvZdyData As System.Windows.Forms.TreeView,
                              ByVal isReArrangeTitle As Boolean, ByVal configurationName As String,
                              ByVal dicCharacter As Dictionary(Of String, ArrayList), ByVal dicCountItem As Dictionary(Of String, ArrayList),
                              ByVal calcMode As CalculationMode, ByVal isContainSumNode As Boolean, ByVal dtData As DataTable,
                              ByRef tlZdyhzbData As TreeList)
        ' Same checks and highlighting as the overload above. The difference is that the caller's
        ' dtData is forwarded, so modes that read rows from a table instead of the database can be
        ' served.
        If node.Level = 0 Then
            Exit Sub
        End If

        If dicCharacter Is Nothing OrElse dicCountItem Is Nothing Then
            Exit Sub
        End If

        If Not dicCharacter.ContainsKey(node.Text) OrElse Not dicCountItem.ContainsKey(node.Text) Then
            Exit Sub
        End If

        Dim tn As TreeNode
        For i As Integer = 0 To tvZdyData.Nodes.Count - 1
            tn = tvZdyData.Nodes(i)
            tn.BackColor = Color.White
            If tn.Nodes.Count <> 0 Then
                SetColor(tn)
            End If
        Next

        tn = node
        tn.BackColor = Color.SkyBlue

        Dim classname As String = node.Text
        Dim specialName As String = node.Parent.Text

        ' Both node-based overloads end up here with the class name and parent label; highlighting
        ' is finished before any data work starts.
        BindZdyhzbData(classname, isQDRule, isReArrangeTitle, configurationName, dicCharacter, dicCountItem, calcMode, isContainSumNode, tlZdyhzbData, dtData, specialName, "")

        Exit Sub
    End Sub
#End Region

#Region "--------------------根据构件类型绑定自定义汇总表中的数据-------------------"
    ''' <summary>
    ''' 根据构件类型绑定自定义汇总表中的数据
    ''' </summary>
    ''' <param name="classname">构件类型</param>
    ''' <param name="isQDRule">是否清单匹配 true：是 false：否</param>
    ''' <param name="isReArrangeTitle">是否重新排列列标题 string 配置文件名称</param>
    ''' <param name="dicCharacter">特征字典集</param>
    ''' <param name="dicCountItem">计算项目字典集</param>
    ''' <param name="calcMode">计算模式</param>
    ''' <param name="isContainSumNode">是否包含合计节点</param>
    ''' <param name="tlZdyhzbData">展示自定义汇总表数据控件</param>
    ''' <param name="dtData">算量数据表</param>
    ''' <param name="specName"></param>
    ''' <param name="priceMonth"></param>
    Public Sub BindZdyhzbData(ByVal classname As String, ByVal isQDRule As Boolean, ByVal isReArrangeTitle As Boolean, ByVal configurationName As String,
                              ByVal dicCharacter As Dictionary(Of String, ArrayList), ByVal dicCountItem As Dictionary(Of String, ArrayList),
                              ByVal calcMode As CalculationMode, ByVal isContainSumNode As Boolean, ByRef tlZdyhzbData As TreeList, dtData As DataTable,
                              Optional ByVal specName As String = "", Optional ByVal priceMonth As String = "")
        ' A blank class name means nothing can be looked up. The grid is left untouched rather
        ' than cleared.
        If String.IsNullOrWhiteSpace(classname) Then
            Exit Sub
        End If

        If dicCharacter.ContainsKey(classname) Then
            ' Characters are sorted with CharacterOrder before conversion.
            ' TransformCharacterArraylistToCollection keeps list order, so this sort decides the
            ' left-to-right order of the feature columns.
            Dim arrCharacter As ArrayList = GetDicCharacterAndCountItemByList(dicCharacter, classname, calcMode, True, specName)
            arrCharacter.Sort(New CharacterOrder)
            Dim arrCountItem As ArrayList = GetDicCharacterAndCountItemByList(dicCountItem, classname, calcMode, False, specName)


            ' Disabled entries (state 0) are dropped by both conversions. The header then holds
            ' feature names first and count items after them. Example: features {楼层归属, 材质} and
            ' count items {体积, 材质} give the header 楼层归属, 材质, 体积, because a count item already
            ' present as a feature is not added twice.
            Dim colColumnHeader As Microsoft.VisualBasic.Collection = TransformCharacterArraylistToCollection(arrCharacter)
            Dim colCountItem As Microsoft.VisualBasic.Collection = TransformCountItemArraylistToCollection(arrCountItem)


            If colColumnHeader IsNot Nothing Then
                For Each counterItem As String In colCountItem
                    If Not colColumnHeader.Contains(counterItem) Then
                        colColumnHeader.Add(counterItem, counterItem)
                    End If
                Next
            End If


            ' 图形定位id is added to every header. The binding step hides that column by name, and
            ' CopyDatatable fills it from 构件id, so removing this line would make the later column
            ' lookup fail.
            colColumnHeader.Add("图形定位id", "图形定位id")
            ' The 数量 column is added only when the class is set to merge identical rows.
            ' UnionSameFormula sums that column, and both places test IsUnion, so they stay in
            ' step.
            If IsUnion(colCountItem, classname, dicCharacter) Then
                colColumnHeader.Add("数量", "数量")
            End If

            ' EndProgress sits in Finally so the progress display closes even when the query or
            ' the binding throws.
            Dim lpClass As New LoadingProgressClass
            lpClass.StartProgress("正在取数据 - " & classname)

            Try

                BindZdyhzDataByCharacterAndCountItem(isQDRule, colColumnHeader, colCountItem, classname, dicCharacter, calcMode, isContainSumNode, tlZdyhzbData, dtData, specName, priceMonth)
            Finally
                lpClass.EndProgress()
            End Try


            ' Column order is reset after binding, because the TreeList columns exist only once
            ' the data source has been assigned.
            If isReArrangeTitle Then
                ResetTreelistColumnsIndex(configurationName, tlZdyhzbData)
            End If
        End If

    End Sub
#End Region

#Region "--------------------根据特性、计算项目绑定数据-------------------"
    ''' <summary>
    ''' 根据特性、计算项目绑定数据
    ''' </summary>
    ''' <param name="isQDRule">是否清单匹配 true：是 false：否</param>
    ''' <param name="colColumnHeader">列标题集</param>
    ''' <param name="colCountItem">计算项目集</param>
    ''' <param name="classname">构件类型</param>
    ''' <param name="dicCharacter">特征字典集</param>
    ''' <param name="calcMode">计算模式</param>
    ''' <param name="isContainSumNode">是否包含合计节点 true：是 false：否</param>
    ''' <param name="tl">展示控件</param>
    ''' <param name="dtData">算量数据表</param>
    ''' <param name="specName"></param>
    ''' <param name="priceMonth"></param>
    Private Sub BindZdyhzDataByCharacterAndCountItem(ByVal isQDRule As Boolean, ByVal colColumnHeader As Microsoft.VisualBasic.Collection, ByVal colCountItem As Microsoft.VisualBasic.Collection,
                         ByVal classname As String, dicCharacter As Dictionary(Of String, ArrayList), ByVal calcMode As CalculationMode, ByVal isContainSumNode As Boolean, ByRef tl As TreeList, dtData As DataTable,
                         Optional ByVal specName As String = "", Optional ByVal priceMonth As String = "")

        '获取dataTable
        Dim dataT As DataTable = GetZdyhzDatatable(dicCharacter, colColumnHeader, colCountItem, classname, isQDRule, calcMode, dtData, specName, priceMonth)
        ' dtOut and dataT refer to the same table. The rows removed by ApplyFilter and the values
        ' rewritten by ReplaceParameter are therefore also seen by UnionSameFormula, which is
        ' handed dataT. Filtering runs before parameter replacement, so filters compare raw
        ' numbers rather than replaced labels such as ">10".
        Dim dtOut As DataTable = dataT
        '过滤数据、替换参数
        ApplyFilter(colCountItem, classname, dicCharacter, dtOut)
        ' ReplaceParameter turns numeric feature values into the matching range text. Rows that
        ' fall in the same range then compare equal when UnionSameFormula or the subtotal grouping
        ' looks at them.
        ReplaceParameter(colCountItem, classname, dicCharacter, dtOut)

        ' When merging is on, rows that agree on every non-count column are collapsed into one,
        ' with their count items and 数量 summed. Otherwise the filtered table is used as it is.
        If IsUnion(colCountItem, classname, dicCharacter) Then
            dtOut = UnionSameFormula(colColumnHeader, colCountItem, dataT)
        Else
            dtOut = dataT
        End If
        '排序
        OrderDatatable(colColumnHeader, colCountItem, classname, dicCharacter, dtOut)

        ' OrderDatatable, just above, only sets the table's DefaultView.Sort, and that view is
        ' what the TreeList binds to. The "(Revit)" tag is removed from column captions only;
        ' column names stay unchanged, so later lookups by name still see the tagged names.
        WipeOutDtColumnsFlag(dtOut, "(Revit)")

        ' Nodes and columns are cleared before the new source is set, so the columns are
        ' regenerated from dtOut instead of keeping those of the previous class.
        tl.Nodes.Clear()
        tl.Columns.Clear()
        tl.DataSource = dtOut

        ' The column is looked up by name, which works because BindZdyhzbData always puts 图形定位id
        ' into the header and CopyDatatable creates every header column.
        tl.Columns("图形定位id").Visible = False

        ' The total mode is the first character's totalMode, compared against zdyhzTotalMode.
        ' 关闭合计选项 goes to the five-argument overload, which inserts subtotal rows in place. The
        ' other two modes rebuild the node list, with the single- or multi-parameter subtotal
        ' layout.
        If tl.Nodes.Count > 0 Then
            Select Case GetTotalMode(colCountItem, classname, dicCharacter)
                Case zdyhzTotalMode.关闭合计选项
                    AddSumNodeByCharacter(tl, colColumnHeader, colCountItem, dicCharacter, classname)
                Case zdyhzTotalMode.单参数汇总
                    AddSumNodeByCharacter(tl, colColumnHeader, colCountItem, dicCharacter, classname, True)
                Case zdyhzTotalMode.多参数汇总
                    AddSumNodeByCharacter(tl, colColumnHeader, colCountItem, dicCharacter, classname, False)
            End Select
        End If
        '添加合计节点

        If isContainSumNode = True Then
            ' The grand total is added after the subtotals. AddSumNode skips rows whose first cell
            ' contains 小计 or 总计, so subtotals are not counted twice.
            AddSumNode(tl, colCountItem, classname, dicCharacter)
        End If
        '设置property
        SetTreelistProperty(tl)
        ' Widths are set last so they are based on the final captions and column set.
        ResetTreelistColumnsWidth(tl)
    End Sub
#End Region

#Region "--------------------获取数据集-------------------"
    ''' <summary>
    ''' 获取自定义汇总表数据集
    ''' </summary>
    ''' <param name="dicCharacter">特征字典集</param>
    ''' <param name="colColumnHeader">列标题集</param>
    ''' <param name="colCountItem">计算项目集</param>
    ''' <param name="classname">构件类型</param>
    ''' <param name="isQDRule">是否清单匹配 true：是 false：否</param>
    ''' <param name="calcMode">计算模式</param>
    ''' <returns></returns>
    Public Function GetZdyhzDatatable(ByVal dicCharacter As Dictionary(Of String, ArrayList), ByVal colColumnHeader As Microsoft.VisualBasic.Collection, ByVal colCountItem As Microsoft.VisualBasic.Collection,
                                      ByVal classname As String, isQDRule As Boolean, calcMode As CalculationMode, Optional ByVal specName As String = "", Optional ByVal priceMonth As String = "") As DataTable
        ' Builds the pivoted table straight from the database rows. There is one output row per
        ' source row with features spread into columns, and rows are later merged by 构件id in
        ' UnionSameidCountItem. Only the TJ and AZ modes set a source here. A failed query returns
        ' Nothing.
        Dim ds As DataSet = Nothing
        Dim dtSource As DataTable = Nothing
        Dim strSql As String = ""
        ' The aliases are wrapped in double quotes so the non-ASCII column labels reach the result
        ' set as quoted identifiers.
        Dim quote As String = """"


        Select Case calcMode
            Case CalculationMode.TJ
                If isQDRule = True Then
                    ' Every apostrophe in the class name is doubled before it is placed inside the
                    ' quoted literal. The isQDRule flag only switches between the result and
                    ' detail table pair joined on pid = id.
                    strSql = "select b.countitem as " & quote & "计算项目" & quote & ",a.floorfrom as " & quote & "楼层归属" & quote & ",a.name as " & quote & "构件名称" & quote & ",a.TQD as " & quote & "砼强度" & quote & ",a.characteristics as " & quote & "特征" & quote & ",a.result as " & quote & "计算结果" & quote & ",a.fid as " & quote & "构件id" & quote & " from ins_compute_zdy_qd_result As a , sys_cpt_zdy_detail_qd As b Where a.pid = b.id and a.cptclass = '" & Replace(classname, "'", "''") & "'"
                Else
                    strSql = "select b.countitem as " & quote & "计算项目" & quote & ",a.floorfrom as " & quote & "楼层归属" & quote & ",a.name as " & quote & "构件名称" & quote & ",a.TQD as " & quote & "砼强度" & quote & ",a.characteristics as " & quote & "特征" & quote & ",a.result as " & quote & "计算结果" & quote & ",a.fid as " & quote & "构件id" & quote & " from ins_compute_zdy_result As a , sys_cpt_zdy_detail As b Where a.pid = b.id and a.cptclass = '" & Replace(classname, "'", "''") & "'"
                End If

                ' The query object is reused across calls, so leftover parameters from an earlier
                ' query are cleared before this plain-text query runs.
                g_db.SqlParameters.Clear()
                If g_db.QueryInterfacePara(strSql, ds, "") = False Then
                    Return Nothing
                End If
                dtSource = ds.Tables(0)
            Case CalculationMode.AZ
                '利用查询语句，查找该 classname 的所有数据
                Dim strDORLETOR_excel_RevitQdResult As String = "ins_compute_zdy_qd_result"
                If Not isQDRule Then
                    strDORLETOR_excel_RevitQdResult = "ins_compute_zdy_result"
                End If
                ' In AZ mode the 计算项目 label is produced by the CASE expression from pid, with '未知'
                ' for any pid not listed. Rows are limited to the given class and specName, both
                ' with apostrophes doubled. The table name is chosen from isQDRule the same way as
                ' in TJ mode.
                strSql = String.Format("select (case when  pid= 1 then '长度'
     when  pid=2 then '管道保温材料长度' 
    when  pid =3 then '管道表面积'
    when  pid =4 then '风管表面积'
    when  pid =5  then '风管保护层面积'
    when  pid =6  then '个数'
    Else '未知'  end) as 计算项目, floorfrom  as 楼层归属, TQD as 砼强度 ,characteristics as 特征 ,result as 计算结果, fid as  构件id  
                    From [{0}] where cptclass='{1}'  and specName='{2}'", strDORLETOR_excel_RevitQdResult, Replace(classname, "'", "''"), Replace(specName, "'", "''"))

                g_Azdb.SqlParameters.Clear()
                If g_Azdb.QueryInterfacePara(strSql, ds, "") = False Then
                    Return Nothing
                End If
                dtSource = ds.Tables(0)
        End Select


        ' Every column is copied as String except 特征. 特征 is not shown itself; its pairs become
        ' separate columns below.
        Dim dt As New DataTable
        '初始化dt 的列
        For i As Integer = 0 To dtSource.Columns.Count - 1
            If dtSource.Columns(i).ColumnName = "特征" Then
                Continue For
            End If
            dt.Columns.Add(dtSource.Columns(i).ColumnName, GetType(String))
        Next

        ' coltemp records every column whose value must be derived rather than copied: feature
        ' names, 计算项目 names, 砼强度等级, 砼类型 and the marker 砼强度. Its keys are the column names.
        Dim coltemp As New Microsoft.VisualBasic.Collection
        '添加特征列、计算项目列及砼强度列的列标题
        For Each dr As DataRow In dtSource.Rows
            If dr("特征") IsNot Nothing AndAlso Not IsDBNull(dr("特征")) Then
                Dim tz As String = dr("特征")
                If Not IsDBNull(tz) AndAlso Not String.IsNullOrWhiteSpace(tz) Then
                    ' 特征 holds pairs separated by "∑", each as name∈value. Example:
                    ' "材质∈C30∑坡度∈0.5" adds columns 材质 and 坡度. A piece without "∈" adds no column.
                    Dim tzArray As String() = tz.Split("∑")
                    If tzArray.Length <> 0 Then
                        For Each tzInstance As String In tzArray
                            If IsDBNull(tzInstance) OrElse String.IsNullOrWhiteSpace(tzInstance) Then
                                Continue For
                            End If
                            If tzInstance.Contains("∈") Then
                                Dim strColumnName As String = tzInstance.Substring(0, tzInstance.IndexOf("∈"))
                                If Not coltemp.Contains(strColumnName) Then
                                    dt.Columns.Add(strColumnName, GetType(String))
                                    coltemp.Add(strColumnName, strColumnName)
                                End If
                            End If
                        Next
                    End If
                End If
            End If

            '添加计算项的 列标题
            Dim ggg As String = dr("计算项目")
            ' Each distinct 计算项目 value becomes a column of its own, so a component's several
            ' results can sit side by side once rows are merged by id.
            If IsDBNull(ggg) OrElse String.IsNullOrWhiteSpace(ggg) Then
            Else
                If Not coltemp.Contains(ggg) Then
                    dt.Columns.Add(ggg, GetType(String))
                    coltemp.Add(ggg, ggg)
                End If
            End If
            '获取砼类型和砼强度的内容

            '添加砼强度的列标题
            Dim strTQD As String = dr("砼强度").ToString()
            If IsDBNull(strTQD) OrElse String.IsNullOrWhiteSpace(strTQD) Then
            Else
                ' A 砼强度 value splits on ";" and is used only when it gives exactly three parts.
                ' The first part feeds 砼强度等级 and the third feeds 砼类型. Example: "C30;x;商品" gives
                ' 砼强度等级 C30 and 砼类型 商品, while "C30" alone adds neither column.
                Dim tqdArray As String() = strTQD.Split(";")
                If tqdArray IsNot Nothing AndAlso tqdArray.Length = 3 Then
                    Dim strTqdLevel As String = tqdArray(0)
                    Dim strTqdType As String = tqdArray(2)
                    If IsDBNull(strTqdLevel) OrElse String.IsNullOrWhiteSpace(strTqdLevel) Then
                    Else
                        If Not coltemp.Contains("砼强度等级") Then
                            dt.Columns.Add("砼强度等级", GetType(String))
                            coltemp.Add("砼强度等级", "砼强度等级")
                        End If
                    End If

                    If IsDBNull(strTqdType) OrElse String.IsNullOrWhiteSpace(strTqdType) Then
                    Else
                        If Not coltemp.Contains("砼类型") Then
                            dt.Columns.Add("砼类型", GetType(String))
                            coltemp.Add("砼类型", "砼类型")
                        End If
                    End If
                    ' Putting 砼强度 into coltemp stops its raw text from being copied. No branch
                    ' below writes it, and it is not a count item, so once any row has a
                    ' three-part value, that column ends up "" in every row.
                    If Not coltemp.Contains("砼强度") Then
                        coltemp.Add("砼强度", "砼强度")
                    End If
                End If
            End If
        Next
        '添加行内容
        For Each dr As DataRow In dtSource.Rows
            ' Each source row produces one output row. Columns not in coltemp (楼层归属, 构件名称, 构件id
            ' and the like) are copied directly from the source row of the same name.
            Dim dtrow As DataRow = dt.NewRow
            For i As Integer = 0 To dt.Columns.Count - 1
                Dim strcolumnName As String = dt.Columns(i).ColumnName
                If Not coltemp.Contains(strcolumnName) Then
                    '如果枚举中不包含,直接赋值内容,跳出这次循环
                    dtrow(strcolumnName) = dr(strcolumnName)
                    Continue For
                End If
                Dim flag As Boolean = False

                If dr("特征") IsNot Nothing AndAlso Not IsDBNull(dr("特征")) Then
                    Dim tz As String = dr("特征")
                    If Not IsDBNull(tz) AndAlso Not String.IsNullOrWhiteSpace(tz) Then
                        Dim tzArray As String() = tz.Split("∑")
                        If tzArray.Length <> 0 Then
                            For Each tzInstance As String In tzArray
                                ' The value is everything after the first "∈". Example: "坡度∈0.5"
                                ' writes 0.5 into 坡度. If a name repeats in one 特征 string, the last
                                ' occurrence wins.
                                If tzInstance.Contains("∈") AndAlso tzInstance.Substring(0, tzInstance.IndexOf("∈")) = strcolumnName Then
                                    flag = True
                                    dtrow(strcolumnName) = tzInstance.Substring(tzInstance.IndexOf("∈") + 1)
                                End If
                            Next
                        End If
                    End If
                End If

                Dim strGgg As String = dr("计算项目")
                If Not IsDBNull(strGgg) AndAlso Not String.IsNullOrWhiteSpace(strGgg) Then
                    ' Names are compared after trimming. The row's 计算结果 goes only into the column
                    ' of its own 计算项目; a blank or null result becomes 0.
                    If strGgg.Trim = (strcolumnName.Trim) Then
                        flag = True
                        If Not IsDBNull(dr("计算结果")) Then
                            If Not String.IsNullOrWhiteSpace(dr("计算结果")) Then
                                dtrow(strcolumnName) = dr("计算结果")
                            Else
                                dtrow(strcolumnName) = 0
                            End If
                        Else
                            dtrow(strcolumnName) = 0
                        End If
                    End If
                End If

                '添加砼强度的列标题
                Dim strTQD As String = dr("砼强度").ToString()
                If IsDBNull(strTQD) OrElse String.IsNullOrWhiteSpace(strTQD) Then
                Else
                    Dim tqdArray As String() = strTQD.Split(";")
                    If tqdArray IsNot Nothing AndAlso tqdArray.Length = 3 Then
                        Dim strTqdLevel As String = tqdArray(0)
                        Dim strTqdType As String = tqdArray(2)
                        If IsDBNull(strTqdLevel) OrElse String.IsNullOrWhiteSpace(strTqdLevel) Then
                        Else
                            If strcolumnName = "砼强度等级" Then
                                flag = True
                                dtrow(strcolumnName) = strTqdLevel
                            End If
                        End If

                        If IsDBNull(strTqdType) OrElse String.IsNullOrWhiteSpace(strTqdType) Then
                        Else
                            If strcolumnName = "砼类型" Then
                                flag = True
                                dtrow(strcolumnName) = strTqdType
                            End If
                        End If
                    End If
                End If


                ' A derived column that nothing filled gets 0 if it is a count item and ""
                ' otherwise. Cells for other items on this row are 0, and summing by id later
                ' leaves the real values intact.
                If Not flag Then
                    If colCountItem.Contains(strcolumnName) Then
                        dtrow(strcolumnName) = 0
                    Else
                        dtrow(strcolumnName) = ""
                    End If

                End If
            Next
            dt.Rows.Add(dtrow)
        Next

        '特征+坡度
        Dim dtU = UnionSameidCountItem(dt, dicCharacter, colCountItem, classname)

        Dim dtDest As New DataTable
        ' UnionSameidCountItem merges rows by id first. CopyDatatable then keeps only the header
        ' columns and drops rows whose count items are all zero.
        CopyDatatable(dtU, colColumnHeader, colCountItem, dtDest, priceMonth)
        Return dtDest
    End Function

    ''' <summary>
    ''' 创建datatable
    ''' </summary>
    ''' <returns></returns>
    Private Function CreateDataTable() As DataTable
        ' The seven column names are the ones dtAddRows copies from the caller's table. The
        ' caller's table must contain every one of them, or the per-column copy throws.
        Dim dtData As New DataTable("自定义查询结果")
        Dim arrColumnHead As String() = New String() {"计算项目", "楼层归属", "砼强度", "特征", "计算式", "计算结果", "构件id"}

        For Each s As String In arrColumnHead
            dtData.Columns.Add(s)
        Next


        Return dtData
    End Function

    ''' <summary>
    ''' dataTable添加行
    ''' </summary>
    ''' <param name="dtData"></param>
    ''' <param name="specName"></param>
    ''' <param name="classname"></param>
    ''' <returns></returns>
    Private Function dtAddRows(ByVal dtData As DataTable, ByVal specName As String, ByVal classname As String) As DataTable
        Dim dtGj As DataTable = CreateDataTable()
        Dim drGj As DataRow

        ' Rows are picked with a DataTable.Select filter on 构件类型 and 专业名称, with apostrophes
        ' doubled in both values. No match gives an empty array, and only the extra row below is
        ' returned.
        Dim aryFj As DataRow() = dtData.Select(String.Format(" 构件类型='{0}'  and 专业名称='{1}'", Replace(classname, "'", "''"), Replace(specName, "'", "''")))

        For Each dr As DataRow In aryFj
            drGj = dtGj.NewRow
            For Each col As DataColumn In dtGj.Columns
                drGj(col.ColumnName) = dr(col.ColumnName)
            Next
            dtGj.Rows.Add(drGj)
        Next

        ' Rows.Add with a single value fills the first column, 计算项目, with "数量" and leaves every
        ' other column null. Loops that skip rows with an empty 构件id do not turn that row into
        ' output; only its name is seen while collecting 计算项目 names.
        dtGj.Rows.Add("数量")

        Return dtGj
    End Function

    ''' <summary>
    ''' 获取自定义汇总表数据集
    ''' </summary>
    ''' <param name="dicCharacter">特征字典集</param>
    ''' <param name="colColumnHeader">列标题集</param>
    ''' <param name="colCountItem">计算项目集</param>
    ''' <param name="classname">构件类型</param>
    ''' <param name="isQDRule">是否清单匹配 true：是 false：否</param>
    ''' <param name="calcMode">计算模式</param>
    ''' <param name="dtData">构件算量数据表</param>
    ''' <param name="priceMonth">价格期</param>
    ''' <param name="specName">专业名称</param>
    ''' <returns></returns>
    Public Function GetZdyhzDatatable(ByVal dicCharacter As Dictionary(Of String, ArrayList), ByVal colColumnHeader As Microsoft.VisualBasic.Collection, ByVal colCountItem As Microsoft.VisualBasic.Collection,
                                      ByVal classname As String, isQDRule As Boolean, calcMode As CalculationMode, dtData As DataTable, Optional ByVal specName As String = "", Optional ByVal priceMonth As String = "") As DataTable
        ' This is the overload the binding path calls. It merges all rows of one 构件id into a
        ' single output row while reading. Features gathered from any row of the component are
        ' shared by all of them, and results are rounded to three decimals.
        Dim ds As DataSet = Nothing
        Dim dtSource As DataTable = Nothing
        Dim strSql As String = ""
        Dim quote As String = """"


        Select Case calcMode
            Case CalculationMode.TJ
                If isQDRule = True Then
                    strSql = "select b.countitem as " & quote & "计算项目" & quote & ",a.floorfrom as " & quote & "楼层归属" & quote & ",a.name as " & quote & "构件名称" & quote & ",a.TQD as " & quote & "砼强度" & quote & ",a.characteristics as " & quote & "特征" & quote & ",a.result as " & quote & "计算结果" & quote & ",a.fid as " & quote & "构件id" & quote & " from ins_compute_zdy_qd_result As a , sys_cpt_zdy_detail_qd As b Where a.pid = b.id and a.cptclass = '" & Replace(classname, "'", "''") & "'"
                Else
                    strSql = "select b.countitem as " & quote & "计算项目" & quote & ",a.floorfrom as " & quote & "楼层归属" & quote & ",a.name as " & quote & "构件名称" & quote & ",a.TQD as " & quote & "砼强度" & quote & ",a.characteristics as " & quote & "特征" & quote & ",a.result as " & quote & "计算结果" & quote & ",a.fid as " & quote & "构件id" & quote & " from ins_compute_zdy_result As a , sys_cpt_zdy_detail As b Where a.pid = b.id and a.cptclass = '" & Replace(classname, "'", "''") & "'"
                End If

                g_db.SqlParameters.Clear()
                If g_db.QueryInterfacePara(strSql, ds, "") = False Then
                    Return Nothing
                End If
                dtSource = ds.Tables(0)
            Case Else
                ' In AZ mode, and the kinds of summary that the installation windows name, the rows come from the caller's table instead of the database.
                dtSource = dtAddRows(dtData, specName, classname)
        End Select


        '需要与sql server不同，在导入导出插件中，通过txt导入的表中含有 “ ”  ” 不是过滤掉的；而在导出文后的sql server 数据库中，“” 被过滤掉了。
        '导致 insfromrules 表导入到sdf时，出现不相等的情况。所以在插件时，读取的txt导入到   insfromrules表再导入到sql中时，将 “ ”认为已经过滤掉了。
        '在ardg中，只要分组了，“ ” 是算不同组的。
        Dim arrExceptColumn As String() = New String() {"特征", "计算项目", "计算式"}
        ' 特征, 计算项目 and 计算式 are left out of the base columns, because after merging rows by id a
        ' single value for them would be meaningless.
        Dim dTable As New DataTable
        '初始化dt 的列
        For i As Integer = 0 To dtSource.Columns.Count - 1
            '如果不去除这三列，则汇总后，这三列的值无意义。
            If arrExceptColumn.Contains(dtSource.Columns(i).ColumnName) Then
                Continue For
            End If
            dTable.Columns.Add(dtSource.Columns(i).ColumnName, GetType(String))
        Next

        Dim coltemp As New Microsoft.VisualBasic.Collection
        ' dicPdCountItem holds every 计算项目 name, so that a feature with the same name can be
        ' detected. dicPdTitle maps a renamed feature column such as 长度[特征] back to its feature
        ' name 长度.
        Dim dicPdTitle As New Dictionary(Of String, String)
        Dim dicPdCountItem As New Dictionary(Of String, String)
        '收集计算项目名称
        For Each dr As DataRow In dtSource.Rows
            ' This pass runs over all rows before any columns are built, so a clash between a
            ' feature name and a 计算项目 name is detected no matter which appears first.
            Dim gclxm As String = dr("计算项目")
            If dicPdCountItem.ContainsKey(gclxm) = False Then
                dicPdCountItem.Add(gclxm, gclxm)
            End If

        Next

        '需要按照构件id的正序排序
        Dim dicTemp As New Dictionary(Of Integer, Dictionary(Of String, String))
        ' The sort is set on DefaultView. The loops below walk dtSource.Rows, which keeps the
        ' table's own row order.
        dtSource.DefaultView.Sort = "构件id ASC"
        For Each dr As DataRow In dtSource.Rows
            ' Rows without a 构件id cannot be grouped and are skipped. This includes the extra 数量
            ' row appended by dtAddRows.
            If IsDBNull(dr("构件id")) OrElse String.IsNullOrWhiteSpace(dr("构件id")) Then
                Continue For
            End If

            Dim iid As Integer = dr("构件id")
            Dim dicTitleAndValue As Dictionary(Of String, String)
            If dicTemp.ContainsKey(iid) Then  '如果存在iid
                dicTitleAndValue = dicTemp(iid)
            Else  '如果不存在iid
                dicTitleAndValue = New Dictionary(Of String, String)
                dicTemp.Add(iid, dicTitleAndValue)
                ' 楼层归属 is stored once per component, from its first row. Each feature value is
                ' also kept only from the first row that has it.
                dicTitleAndValue.Add("楼层归属", dr("楼层归属"))
            End If

            '添加特征列、添加特征内容到字典
            '添加特征列的列标题
            If dr("特征") IsNot Nothing AndAlso Not IsDBNull(dr("特征")) Then
                Dim tz As String = dr("特征")
                If Not IsDBNull(tz) AndAlso Not String.IsNullOrWhiteSpace(tz) Then
                    Dim tzArray As String() = tz.Split("∑")
                    '提取列标题及内容到字典
                    If tzArray.Length <> 0 Then
                        '一行数据可能包含多个特征(列名&&内容)
                        For Each tzInstance As String In tzArray
                            If IsDBNull(tzInstance) OrElse String.IsNullOrWhiteSpace(tzInstance) Then
                                Continue For
                            End If
                            If Not tzInstance.Contains("∈") Then
                                Continue For
                            End If
                            '获取当前列的列名、特征内容
                            Dim strColumnName As String = tzInstance.Substring(0, tzInstance.IndexOf("∈"))
                            '筛选出需要的列
                            If Not colColumnHeader.Contains(strColumnName) Then
                                Continue For
                            End If
                            ' The first value seen for a feature wins for that component. A
                            ' numeric value is rounded to three decimals before it is stored, e.g.
                            ' "2.34567" becomes "2.346", while text such as "C30" is kept as it
                            ' is.
                            If Not dicTitleAndValue.ContainsKey(strColumnName) Then
                                Dim strTzNr As String = tzInstance.Substring(tzInstance.IndexOf("∈") + 1)
                                Dim tzNr As Double = 0
                                If Double.TryParse(strTzNr, tzNr) Then
                                    strTzNr = Math.Round(tzNr, 3)
                                End If
                                dicTitleAndValue.Add(strColumnName, strTzNr)
                            End If
                            If Not coltemp.Contains(strColumnName) Then
                                Dim strGjmc As String = strColumnName

                                '如果特征名称与计算项目名称一致，则将dataTable的列名改成 特征名[特征]
                                If dicPdCountItem.ContainsKey(strColumnName) Then
                                    ' A feature whose name equals a 计算项目 gets its own column, e.g.
                                    ' feature 长度 becomes column 长度[特征]. Without this the feature
                                    ' value and the quantity would share one column.
                                    strGjmc = strColumnName & "[特征]"
                                    If dicPdTitle.ContainsKey(strGjmc) Then
                                        Continue For
                                    Else
                                        dicPdTitle.Add(strGjmc, strColumnName)
                                    End If
                                End If
                                dTable.Columns.Add(strGjmc, GetType(String))
                                ' Collection.Add takes the item first and the key second, so
                                ' coltemp is keyed by the table column name. That key is what the
                                ' row-filling loop checks.
                                coltemp.Add(strColumnName, strGjmc)
                            End If
                        Next
                    End If
                End If
            End If

            Dim strGgg As String = dr("计算项目")
            Dim strTQD As String = Nothing
            ' For 数量 rows, and when 砼强度 is null, strTQD stays Nothing and concrete columns are not
            ' considered.
            If strGgg <> "数量" AndAlso Not IsDBNull(dr("砼强度")) Then
                strTQD = dr("砼强度")
            End If
            '添加砼强度的列标题
            If Not IsDBNull(strTQD) AndAlso Not String.IsNullOrWhiteSpace(strTQD) Then
                Dim tqdArray As String() = strTQD.Split(";")
                If tqdArray IsNot Nothing AndAlso tqdArray.Length = 3 Then
                    Dim strTqdLevel As String = tqdArray(0)
                    Dim strTqdType As String = tqdArray(2)
                    '将砼强度增加到特征中
                    If Not IsDBNull(strTqdLevel) AndAlso Not String.IsNullOrWhiteSpace(strTqdLevel) Then
                        If Not coltemp.Contains("砼强度等级") Then
                            dTable.Columns.Add("砼强度等级", GetType(String))
                            coltemp.Add("砼强度等级", "砼强度等级")
                        End If
                        If Not dicTitleAndValue.ContainsKey("砼强度等级") Then
                            dicTitleAndValue.Add("砼强度等级", strTqdLevel)
                        End If
                    End If

                    If Not IsDBNull(strTqdType) AndAlso Not String.IsNullOrWhiteSpace(strTqdType) Then
                        If Not coltemp.Contains("砼类型") Then
                            dTable.Columns.Add("砼类型", GetType(String))
                            coltemp.Add("砼类型", "砼类型")
                        End If
                        If Not dicTitleAndValue.ContainsKey("砼类型") Then
                            dicTitleAndValue.Add("砼类型", strTqdType)
                        End If
                    End If
                    ' 砼强度 is added only as a marker. The raw source column is then no longer
                    ' copied, so without a feature of that name it is filled with "".
                    If Not coltemp.Contains("砼强度") Then
                        coltemp.Add("砼强度", "砼强度")
                    End If

                End If
            End If

            '判断计算项目是否在列标题中，不在，则作为列标题添加到dtcolumn中。
            If Not IsDBNull(strGgg) AndAlso Not String.IsNullOrWhiteSpace(strGgg) Then
                If Not coltemp.Contains(strGgg) Then
                    dTable.Columns.Add(strGgg, GetType(String))
                    coltemp.Add(strGgg, strGgg)
                End If
            End If
        Next
        '存储相同构件列表的所有特征（从dicTemp中提取，解决同一构件的特征，因计算项目不同，在不同记录行，进而将第一行的特征列值设定为空的问题。）
        Dim dicTT As Dictionary(Of String, String) = Nothing
        ' dicRow holds the output row per 构件id. A later row of the same component only writes its
        ' own count item into that row instead of creating a new one.
        Dim dicRow As New Dictionary(Of Integer, DataRow)


        For Each dr As DataRow In dtSource.Rows
            If IsDBNull(dr("构件id")) OrElse String.IsNullOrWhiteSpace(dr("构件id")) Then
                Continue For
            End If

            Dim iid As Integer = dr("构件id")

            Dim drRow As DataRow
            If dicRow.ContainsKey(iid) Then
                drRow = dicRow(iid)
                ' Repeat rows of a component contribute only their 计算项目 result, rounded, blank
                ' giving 0. The features and copied columns were already set when the component's
                ' first row was met.
                Dim jsxm As String = dr("计算项目")
                If Not IsDBNull(jsxm) AndAlso Not String.IsNullOrWhiteSpace(jsxm) Then
                    Dim tempCol As String = jsxm.Trim
                    If dTable.Columns.Contains(tempCol) Then
                        If Not IsDBNull(dr("计算结果")) Then
                            If Not String.IsNullOrWhiteSpace(dr("计算结果")) Then
                                Dim strGggContent As String = dr("计算结果")
                                Dim dGggContent As Double = 0
                                If Double.TryParse(strGggContent, dGggContent) Then
                                    strGggContent = Math.Round(dGggContent, 3)
                                End If
                                drRow(tempCol) = strGggContent
                            Else
                                drRow(tempCol) = 0
                            End If
                        Else
                            drRow(tempCol) = 0
                        End If
                    End If
                End If
            Else
                ' The first row of a component creates its output row and fills every column.
                ' Plain source columns are copied, and feature columns come from the component's
                ' merged dictionary.
                drRow = dTable.NewRow
                dicRow.Add(iid, drRow)

                For i As Integer = 0 To dTable.Columns.Count - 1
                    Dim strcolumnName As String = dTable.Columns(i).ColumnName
                    If Not coltemp.Contains(strcolumnName) Then '如果不包含
                        ' A column that was not derived, such as 楼层归属 or 构件名称, takes this row's
                        ' own value.
                        drRow(strcolumnName) = dr(strcolumnName)
                        Continue For
                    End If
                    Dim flag As Boolean = False


                    If dr("特征") IsNot Nothing AndAlso Not IsDBNull(dr("特征")) Then
                        Dim isContainsDict As Boolean = dicPdTitle.ContainsKey(strcolumnName)
                        Dim strBt As String = String.Empty
                        If isContainsDict = True Then
                            strBt = dicPdTitle(strcolumnName)
                        End If

                        ' The feature value comes from dicTemp, gathered from every row of the
                        ' component, not just this row's 特征. A renamed column such as 长度[特征] is
                        ' looked up under its original name through dicPdTitle.
                        If dicTemp.ContainsKey(iid) Then
                            dicTT = dicTemp(iid)
                            If isContainsDict = True Then  '如果列标题包含在字典中
                                If dicTT.ContainsKey(strBt) Then
                                    flag = True
                                    drRow(strcolumnName) = dicTT(strBt)
                                End If
                            Else  '如果列标题不包含在字典中
                                If dicTT.ContainsKey(strcolumnName) Then
                                    flag = True
                                    drRow(strcolumnName) = dicTT(strcolumnName)
                                End If
                            End If
                        End If
                    End If


                    Dim strGgg As String = dr("计算项目")
                    If Not IsDBNull(strGgg) AndAlso Not String.IsNullOrWhiteSpace(strGgg) Then
                        If strGgg.Trim = (strcolumnName.Trim) Then
                            flag = True
                            If Not IsDBNull(dr("计算结果")) Then
                                If Not String.IsNullOrWhiteSpace(dr("计算结果")) Then
                                    Dim strGggContent As String = dr("计算结果")
                                    Dim dGggContent As Double = 0
                                    If Double.TryParse(strGggContent, dGggContent) Then
                                        strGggContent = Math.Round(dGggContent, 3)
                                    End If
                                    drRow(strcolumnName) = strGggContent
                                Else
                                    drRow(strcolumnName) = 0
                                End If
                            Else
                                drRow(strcolumnName) = 0
                            End If
                        End If
                    End If

                    '添加砼强度的列标题
                    Dim strTQD As String = Nothing
                    If strGgg <> "数量" AndAlso Not IsDBNull(dr("砼强度")) Then
                        strTQD = dr("砼强度")
                    End If
                    '不区分【前后】添加的不同预制件
                    If IsDBNull(strTQD) OrElse String.IsNullOrWhiteSpace(strTQD) Then
                    Else
                        Dim tqdArray As String() = strTQD.Split(";")
                        If tqdArray IsNot Nothing AndAlso tqdArray.Length = 3 Then
                            Dim strTqdLevel As String = tqdArray(0)
                            Dim strTqdType As String = tqdArray(2)
                            If IsDBNull(strTqdLevel) OrElse String.IsNullOrWhiteSpace(strTqdLevel) Then
                            Else
                                If strcolumnName = "砼强度等级" Then
                                    flag = True
                                    drRow(strcolumnName) = strTqdLevel
                                End If
                            End If

                            If IsDBNull(strTqdType) OrElse String.IsNullOrWhiteSpace(strTqdType) Then
                            Else
                                If strcolumnName = "砼类型" Then
                                    flag = True
                                    drRow(strcolumnName) = strTqdType
                                End If
                            End If
                        End If
                    End If


                    ' Fallback for derived columns left unfilled: 0 for count items and "" for the
                    ' rest, before the component's later rows add their own results.
                    If Not flag Then
                        If colCountItem.Contains(strcolumnName) Then
                            drRow(strcolumnName) = 0
                        Else
                            drRow(strcolumnName) = ""
                        End If

                    End If
                Next

            End If

        Next
        ' Output rows are added only after all source rows are read, because repeat rows of a
        ' component keep writing into rows not yet attached to the table.
        For Each kvp As KeyValuePair(Of Integer, DataRow) In dicRow
            dTable.Rows.Add(kvp.Value)
        Next
        dicTemp.Clear()

        Dim dtDestT As New DataTable
        ' The intermediate tables are emptied after the copy. In the non-TJ branch dtSource is the
        ' fresh table built by dtAddRows, so clearing it leaves the caller's dtData untouched.
        CopyDatatable(dTable, colColumnHeader, colCountItem, dtDestT, priceMonth)
        dTable.Clear()
        dicRow.Clear()
        dtSource.Clear()
        Return dtDestT
    End Function


    ''' <summary>
    ''' 获取自定义汇总表数据集
    ''' </summary>
    ''' <param name="dicCharacter">特征字典集</param>
    ''' <param name="colColumnHeader">列标题集</param>
    ''' <param name="colCountItem">计算项目集</param>
    ''' <param name="classname">构件类型</param>
    ''' <param name="isQDRule">是否清单匹配 true：是 false：否</param>
    ''' <param name="calcMode">计算模式</param>
    ''' <param name="dtData">构件算量数据表</param>
    ''' <param name="priceMonth">价格期</param>
    ''' <param name="specName">专业名称</param>
    ''' <returns></returns>
    Public Function GetZdyhzDatatable3(ByVal dicCharacter As Dictionary(Of String, ArrayList), ByVal colColumnHeader As Microsoft.VisualBasic.Collection, ByVal colCountItem As Microsoft.VisualBasic.Collection,
                                      ByVal classname As String, isQDRule As Boolean, calcMode As CalculationMode, dtData As DataTable, Optional ByVal specName As String = "", Optional ByVal priceMonth As String = "") As DataTable
        ' Two-pass form of the merge by 构件id. The first pass fills a feature dictionary and a
        ' count-item dictionary per component. The second pass writes one row per component from
        ' those dictionaries only, without going back to the source rows.
        Dim ds As DataSet = Nothing
        Dim dtSource As DataTable = Nothing
        Dim strSql As String = ""
        Dim quote As String = """"


        Select Case calcMode
            Case CalculationMode.TJ
                If isQDRule = True Then
                    strSql = "select b.countitem as " & quote & "计算项目" & quote & ",a.floorfrom as " & quote & "楼层归属" & quote & ",a.name as " & quote & "构件名称" & quote & ",a.TQD as " & quote & "砼强度" & quote & ",a.characteristics as " & quote & "特征" & quote & ",a.result as " & quote & "计算结果" & quote & ",a.fid as " & quote & "构件id" & quote & " from ins_compute_zdy_qd_result As a , sys_cpt_zdy_detail_qd As b Where a.pid = b.id and a.cptclass = '" & Replace(classname, "'", "''") & "'"
                Else
                    strSql = "select b.countitem as " & quote & "计算项目" & quote & ",a.floorfrom as " & quote & "楼层归属" & quote & ",a.name as " & quote & "构件名称" & quote & ",a.TQD as " & quote & "砼强度" & quote & ",a.characteristics as " & quote & "特征" & quote & ",a.result as " & quote & "计算结果" & quote & ",a.fid as " & quote & "构件id" & quote & " from ins_compute_zdy_result As a , sys_cpt_zdy_detail As b Where a.pid = b.id and a.cptclass = '" & Replace(classname, "'", "''") & "'"
                End If

                g_db.SqlParameters.Clear()
                If g_db.QueryInterfacePara(strSql, ds, "") = False Then
                    Return Nothing
                End If
                dtSource = ds.Tables(0)
            Case Else
                dtSource = dtAddRows(dtData, specName, classname)
        End Select


        '需要与sql server不同，在导入导出插件中，通过txt导入的表中含有 “ ”  ” 不是过滤掉的；而在导出文后的sql server 数据库中，“” 被过滤掉了。
        '导致 insfromrules 表导入到sdf时，出现不相等的情况。所以在插件时，读取的txt导入到   insfromrules表再导入到sql中时，将 “ ”认为已经过滤掉了。
        '在ardg中，只要分组了，“ ” 是算不同组的。
        Dim arrExceptColumn As String() = New String() {"特征", "计算项目", "计算式"}
        Dim dTable As New DataTable
        '初始化dt 的列
        For i As Integer = 0 To dtSource.Columns.Count - 1
            '如果不去除这三列，则汇总后，这三列的值无意义。
            If arrExceptColumn.Contains(dtSource.Columns(i).ColumnName) Then
                Continue For
            End If
            dTable.Columns.Add(dtSource.Columns(i).ColumnName, GetType(String))
        Next

        Dim coltemp As New Microsoft.VisualBasic.Collection
        Dim dicPdTitle As New Dictionary(Of String, String)
        Dim dicPdCountItem As New Dictionary(Of String, String)

        Dim dicFeature As Dictionary(Of String, String)
        Dim dicCountItem As Dictionary(Of String, String)

        '收集计算项目名称
        For Each dr As DataRow In dtSource.Rows
            Dim gclxm As String = dr("计算项目")
            If dicPdCountItem.ContainsKey(gclxm) = False Then
                dicPdCountItem.Add(gclxm, gclxm)
            End If
        Next

        ' dicTemp holds each component's features plus 楼层归属 and concrete values. dicCount holds
        ' its 计算项目 results. Both are keyed by the integer 构件id.
        Dim dicTemp As New Dictionary(Of Integer, Dictionary(Of String, String))
        Dim dicCount As New Dictionary(Of Integer, Dictionary(Of String, String))

        '需要按照构件id的正序排序
        dtSource.DefaultView.Sort = "构件id ASC"
        For Each dr As DataRow In dtSource.Rows
            If IsDBNull(dr("构件id")) OrElse String.IsNullOrWhiteSpace(dr("构件id")) Then
                Continue For
            End If

            Dim iid As Integer = dr("构件id")
            If dicTemp.ContainsKey(iid) Then  '如果存在iid
                dicFeature = dicTemp(iid)
            Else  '如果不存在iid
                dicFeature = New Dictionary(Of String, String)
                dicTemp.Add(iid, dicFeature)
                ' 楼层归属 is stored as a feature here, so it is later written from the dictionary
                ' like any other column.
                dicFeature.Add("楼层归属", dr("楼层归属"))
            End If

            If dr("特征") IsNot Nothing AndAlso Not IsDBNull(dr("特征")) Then
                Dim tz As String = dr("特征")
                If Not IsDBNull(tz) AndAlso Not String.IsNullOrWhiteSpace(tz) Then
                    Dim tzArray As String() = tz.Split("∑")
                    '提取列标题及内容到字典
                    If tzArray.Length <> 0 Then
                        '一行数据可能包含多个特征(列名&&内容)
                        For Each tzInstance As String In tzArray
                            If IsDBNull(tzInstance) OrElse String.IsNullOrWhiteSpace(tzInstance) Then
                                Continue For
                            End If
                            If Not tzInstance.Contains("∈") Then
                                Continue For
                            End If
                            '获取当前列的列名、特征内容
                            Dim strColumnName As String = tzInstance.Substring(0, tzInstance.IndexOf("∈"))
                            '筛选出需要的列
                            If Not colColumnHeader.Contains(strColumnName) Then
                                Continue For
                            End If
                            If Not dicFeature.ContainsKey(strColumnName) Then
                                Dim strTzNr As String = tzInstance.Substring(tzInstance.IndexOf("∈") + 1)
                                Dim tzNr As Double = 0
                                If Double.TryParse(strTzNr, tzNr) Then
                                    strTzNr = Math.Round(tzNr, 3)
                                End If
                                dicFeature.Add(strColumnName, strTzNr)
                            End If
                            If Not coltemp.Contains(strColumnName) Then
                                Dim strGjmc As String = strColumnName

                                '如果特征名称与计算项目名称一致，则将dataTable的列名改成 特征名[特征]
                                If dicPdCountItem.ContainsKey(strColumnName) Then
                                    strGjmc = strColumnName & "[特征]"
                                    If dicPdTitle.ContainsKey(strGjmc) Then
                                        Continue For
                                    Else
                                        dicPdTitle.Add(strGjmc, strColumnName)
                                    End If
                                End If
                                dTable.Columns.Add(strGjmc, GetType(String))
                                coltemp.Add(strColumnName, strGjmc)
                            End If
                        Next
                    End If
                End If
            End If

            Dim strGgg As String = dr("计算项目")
            Dim strTQD As String = Nothing
            If strGgg <> "数量" AndAlso Not IsDBNull(dr("砼强度")) Then
                strTQD = dr("砼强度")
            End If
            '添加砼强度的列标题
            If Not IsDBNull(strTQD) AndAlso Not String.IsNullOrWhiteSpace(strTQD) Then
                Dim tqdArray As String() = strTQD.Split(";")
                If tqdArray IsNot Nothing AndAlso tqdArray.Length = 3 Then
                    Dim strTqdLevel As String = tqdArray(0)
                    Dim strTqdType As String = tqdArray(2)
                    '将砼强度增加到特征中
                    If Not IsDBNull(strTqdLevel) AndAlso Not String.IsNullOrWhiteSpace(strTqdLevel) Then
                        If Not coltemp.Contains("砼强度等级") Then
                            dTable.Columns.Add("砼强度等级", GetType(String))
                            coltemp.Add("砼强度等级", "砼强度等级")
                        End If
                        If Not dicFeature.ContainsKey("砼强度等级") Then
                            dicFeature.Add("砼强度等级", strTqdLevel)
                        End If
                    End If

                    If Not IsDBNull(strTqdType) AndAlso Not String.IsNullOrWhiteSpace(strTqdType) Then
                        If Not coltemp.Contains("砼类型") Then
                            dTable.Columns.Add("砼类型", GetType(String))
                            coltemp.Add("砼类型", "砼类型")
                        End If
                        If Not dicFeature.ContainsKey("砼类型") Then
                            dicFeature.Add("砼类型", strTqdType)
                        End If
                    End If
                    If Not coltemp.Contains("砼强度") Then
                        coltemp.Add("砼强度", "砼强度")
                    End If

                End If
            End If

            If Not IsDBNull(strGgg) AndAlso Not String.IsNullOrWhiteSpace(strGgg) Then
                If Not coltemp.Contains(strGgg) Then
                    dTable.Columns.Add(strGgg, GetType(String))
                    coltemp.Add(strGgg, strGgg)
                End If

                If dicCount.ContainsKey(iid) Then
                    dicCountItem = dicCount(iid)
                Else
                    dicCountItem = New Dictionary(Of String, String)
                    dicCount.Add(iid, dicCountItem)
                End If
                ' Only the first result per 计算项目 is kept for a component. A second row with the
                ' same item is ignored, not added. Example: 体积 rows 1.2 and 0.8 for one id keep
                ' 1.2.
                If Not dicCountItem.ContainsKey(strGgg) Then
                    Dim strGggContent As String = "0"
                    If Not IsDBNull(dr("计算结果")) Then
                        If Not String.IsNullOrWhiteSpace(dr("计算结果")) Then
                            strGggContent = dr("计算结果")
                            Dim dGggContent As Double = 0
                            If Double.TryParse(strGggContent, dGggContent) Then
                                strGggContent = Math.Round(dGggContent, 3)
                            End If
                        End If
                    End If
                    dicCountItem.Add(strGgg, strGggContent)
                End If
            End If
        Next
        '存储相同构件列表的所有特征（从dicTemp中提取，解决同一构件的特征，因计算项目不同，在不同记录行，进而将第一行的特征列值设定为空的问题。）
        dicFeature = Nothing
        dicCountItem = Nothing

        Dim dtRow As DataRow
        For Each kvp As KeyValuePair(Of Integer, Dictionary(Of String, String)) In dicTemp
            dtRow = dTable.NewRow
            ' 构件id is set from the key first. It is not in either dictionary, and the later
            ' lookups only fill columns found there.
            dtRow("构件id") = kvp.Key
            For i As Integer = 0 To dTable.Columns.Count - 1 Step 1
                Dim columnName As String = dTable.Columns(i).ColumnName

                dicFeature = kvp.Value

                Dim isContainsDict As Boolean = dicPdTitle.ContainsKey(columnName)
                Dim strBt As String = String.Empty
                If isContainsDict = True Then
                    strBt = dicPdTitle(columnName)
                End If

                ' Feature values take precedence over count items. A column renamed with [特征]
                ' reads the feature under its original name, so it never picks up the same-named
                ' quantity.
                If isContainsDict = True Then  '如果列标题包含在字典中
                    If dicFeature.ContainsKey(strBt) Then
                        dtRow(columnName) = dicFeature(strBt)
                        Continue For
                    End If
                Else  '如果列标题不包含在字典中
                    If dicFeature.ContainsKey(columnName) Then
                        dtRow(columnName) = dicFeature(columnName)
                        Continue For
                    End If
                End If

                '查找计算项，查找到之后添加数据
                If dicCount.ContainsKey(kvp.Key) Then
                    ' Count-item cells come from the component's dicCount entry. Any column found
                    ' in neither dictionary stays DBNull, which CopyDatatable later turns into ""
                    ' or 0.
                    dicCountItem = dicCount(kvp.Key)
                    If dicCountItem.ContainsKey(columnName) Then
                        dtRow(columnName) = dicCountItem(columnName)
                        Continue For
                    End If
                End If
            Next
            dTable.Rows.Add(dtRow)
        Next
        Dim dtDest As New DataTable
        ' Only dtSource is cleared here. As in the other variants, in the non-TJ branch it is a
        ' table created by dtAddRows.
        CopyDatatable(dTable, colColumnHeader, colCountItem, dtDest, priceMonth)
        dtSource.Clear()
        Return dtDest
    End Function


    ''' <summary>
    ''' 获取自定义汇总表数据集
    ''' </summary>
    ''' <param name="dicCharacter">特征字典集</param>
    ''' <param name="colColumnHeader">列标题集</param>
    ''' <param name="colCountItem">计算项目集</param>
    ''' <param name="classname">构件类型</param>
    ''' <param name="isQDRule">是否清单匹配 true：是 false：否</param>
    ''' <param name="calcMode">计算模式</param>
    ''' <param name="dtData">构件算量数据表</param>
    ''' <param name="priceMonth">价格期</param>
    ''' <param name="specName">专业名称</param>
    ''' <returns></returns>
    Public Function GetZdyhzDatatable1(ByVal dicCharacter As Dictionary(Of String, ArrayList), ByVal colColumnHeader As Microsoft.VisualBasic.Collection, ByVal colCountItem As Microsoft.VisualBasic.Collection,
                                      ByVal classname As String, isQDRule As Boolean, calcMode As CalculationMode, dtData As DataTable, Optional ByVal specName As String = "", Optional ByVal priceMonth As String = "") As DataTable
        ' One output row per source row. Features are gathered per component from all its rows, so
        ' every row of a component shows the full set, and UnionSameidCountItem then merges the
        ' rows by 构件id. 计算项目 is kept as a base column here.
        Dim ds As DataSet = Nothing
        Dim dtSource As DataTable = Nothing
        Dim strSql As String = ""
        Dim quote As String = """"


        Select Case calcMode
            Case CalculationMode.TJ
                If isQDRule = True Then
                    strSql = "select b.countitem as " & quote & "计算项目" & quote & ",a.floorfrom as " & quote & "楼层归属" & quote & ",a.name as " & quote & "构件名称" & quote & ",a.TQD as " & quote & "砼强度" & quote & ",a.characteristics as " & quote & "特征" & quote & ",a.result as " & quote & "计算结果" & quote & ",a.fid as " & quote & "构件id" & quote & " from ins_compute_zdy_qd_result As a , sys_cpt_zdy_detail_qd As b Where a.pid = b.id and a.cptclass = '" & Replace(classname, "'", "''") & "'"
                Else
                    strSql = "select b.countitem as " & quote & "计算项目" & quote & ",a.floorfrom as " & quote & "楼层归属" & quote & ",a.name as " & quote & "构件名称" & quote & ",a.TQD as " & quote & "砼强度" & quote & ",a.characteristics as " & quote & "特征" & quote & ",a.result as " & quote & "计算结果" & quote & ",a.fid as " & quote & "构件id" & quote & " from ins_compute_zdy_result As a , sys_cpt_zdy_detail As b Where a.pid = b.id and a.cptclass = '" & Replace(classname, "'", "''") & "'"
                End If

                g_db.SqlParameters.Clear()
                If g_db.QueryInterfacePara(strSql, ds, "") = False Then
                    Return Nothing
                End If
                dtSource = ds.Tables(0)
            Case Else
                dtSource = dtAddRows(dtData, specName, classname)
        End Select


        '需要与sql server不同，在导入导出插件中，通过txt导入的表中含有 “ ”  ” 不是过滤掉的；而在导出文后的sql server 数据库中，“” 被过滤掉了。
        '导致 insfromrules 表导入到sdf时，出现不相等的情况。所以在插件时，读取的txt导入到   insfromrules表再导入到sql中时，将 “ ”认为已经过滤掉了。
        '在ardg中，只要分组了，“ ” 是算不同组的。
        Dim arrExceptColumn As String() = New String() {"特征", "计算式"}
        ' Only 特征 and 计算式 are dropped. Unlike the other overloads, 计算项目 stays as a copied column.
        Dim dTable As New DataTable
        '初始化dt 的列
        For i As Integer = 0 To dtSource.Columns.Count - 1
            '如果不去除这两列，则汇总后，这两列的值无意义。
            If arrExceptColumn.Contains(dtSource.Columns(i).ColumnName) Then
                Continue For
            End If
            dTable.Columns.Add(dtSource.Columns(i).ColumnName, GetType(String))
        Next

        Dim coltemp As New Microsoft.VisualBasic.Collection
        Dim dicPdTitle As New Dictionary(Of String, String)
        Dim dicPdCountItem As New Dictionary(Of String, String)
        '收集计算项目名称
        For Each dr As DataRow In dtSource.Rows
            Dim gclxm As String = dr("计算项目")
            If dicPdCountItem.ContainsKey(gclxm) = False Then
                dicPdCountItem.Add(gclxm, gclxm)
            End If

        Next
        ' This per-component feature dictionary is filled only from rows whose 特征 is not null.
        ' 构件id is read from those same rows.
        Dim dicTemp As New Dictionary(Of Integer, Dictionary(Of String, String))
        For Each dr As DataRow In dtSource.Rows
            If dr("特征") IsNot Nothing AndAlso Not IsDBNull(dr("特征")) Then
                Dim tz As String = dr("特征")
                If Not IsDBNull(tz) AndAlso Not String.IsNullOrWhiteSpace(tz) Then
                    Dim tzArray As String() = tz.Split("∑")
                    '提取列标题及内容到字典
                    If tzArray.Length <> 0 Then
                        ' The id is converted to Integer here, with no blank check. Rows carrying
                        ' features therefore need a numeric 构件id.
                        Dim id As Integer = dr("构件id")
                        Dim dicTitleAndValue As Dictionary(Of String, String)
                        If dicTemp.ContainsKey(id) Then  '如果存在id
                            dicTitleAndValue = dicTemp(id)
                        Else  '如果不存在id
                            dicTitleAndValue = New Dictionary(Of String, String)
                            dicTemp.Add(id, dicTitleAndValue)
                        End If

                        '一行数据可能包含多个特征(列名&&内容)
                        For Each tzInstance As String In tzArray
                            If IsDBNull(tzInstance) OrElse String.IsNullOrWhiteSpace(tzInstance) Then
                                Continue For
                            End If
                            If Not tzInstance.Contains("∈") Then
                                Continue For
                            End If
                            '获取当前列的列名、特征内容
                            Dim strColumnName As String = tzInstance.Substring(0, tzInstance.IndexOf("∈"))
                            '筛选出需要的列
                            If Not colColumnHeader.Contains(strColumnName) Then
                                Continue For
                            End If
                            If Not dicTitleAndValue.ContainsKey(strColumnName) Then
                                Dim strTzNr As String = tzInstance.Substring(tzInstance.IndexOf("∈") + 1)
                                Dim tzNr As Double = 0
                                If Double.TryParse(strTzNr, tzNr) Then
                                    strTzNr = Math.Round(tzNr, 3)
                                End If
                                dicTitleAndValue.Add(strColumnName, strTzNr)
                            End If

                            If Not coltemp.Contains(strColumnName) Then
                                Dim strGjmc As String = strColumnName

                                '如果特征名称与计算项目名称一致，则将dataTable的列名改成 特征名[特征]
                                If dicPdCountItem.ContainsKey(strColumnName) Then
                                    strGjmc = strColumnName & "[特征]"
                                    If dicPdTitle.ContainsKey(strGjmc) Then
                                        Continue For
                                    Else
                                        dicPdTitle.Add(strGjmc, strColumnName)
                                    End If
                                End If
                                dTable.Columns.Add(strGjmc, GetType(String))
                                coltemp.Add(strColumnName, strGjmc)
                            End If
                        Next
                    End If
                End If

            End If

            '添加计算项的 列标题
            Dim ggg As String = dr("计算项目")
            If Not IsDBNull(ggg) AndAlso Not String.IsNullOrWhiteSpace(ggg) Then
                If Not coltemp.Contains(ggg) Then
                    dTable.Columns.Add(ggg, GetType(String))
                    coltemp.Add(ggg, ggg)
                End If
            End If

            Dim strTQD As String = Nothing
            If ggg <> "数量" AndAlso Not IsDBNull(dr("砼强度")) Then
                strTQD = dr("砼强度")
            End If
            '添加砼强度的列标题
            If Not IsDBNull(strTQD) AndAlso Not String.IsNullOrWhiteSpace(strTQD) Then
                Dim tqdArray As String() = strTQD.Split(";")
                If tqdArray IsNot Nothing AndAlso tqdArray.Length = 3 Then
                    Dim strTqdLevel As String = tqdArray(0)
                    Dim strTqdType As String = tqdArray(2)
                    '将砼强度增加到特征中
                    If Not IsDBNull(strTqdLevel) AndAlso Not String.IsNullOrWhiteSpace(strTqdLevel) Then
                        If Not coltemp.Contains("砼强度等级") Then
                            dTable.Columns.Add("砼强度等级", GetType(String))
                            coltemp.Add("砼强度等级", "砼强度等级")

                        End If
                    End If

                    If Not IsDBNull(strTqdType) AndAlso Not String.IsNullOrWhiteSpace(strTqdType) Then
                        If Not coltemp.Contains("砼类型") Then
                            dTable.Columns.Add("砼类型", GetType(String))
                            coltemp.Add("砼类型", "砼类型")

                        End If
                    End If
                    If Not coltemp.Contains("砼强度") Then
                        coltemp.Add("砼强度", "砼强度")
                    End If

                End If
            End If

        Next
        '存储相同构件列表的所有特征（从dicTemp中提取，解决同一构件的特征，因计算项目不同，在不同记录行，进而将第一行的特征列值设定为空的问题。）
        '将相同构件的一系列特征放到dicInstance中。
        Dim dicInstance As Dictionary(Of String, String) = Nothing

        Dim dtRow As DataRow

        ' Each source row becomes one output row, filled in column order. The merge by id happens
        ' afterwards, so the summing rules of UnionSameidCountItem decide the final values.
        For Each dr As DataRow In dtSource.Rows
            dtRow = dTable.NewRow
            For i As Integer = 0 To dTable.Columns.Count - 1
                Dim strcolumnName As String = dTable.Columns(i).ColumnName
                If Not coltemp.Contains(strcolumnName) Then
                    '如果枚举中不包含,直接赋值内容,跳出这次循环
                    dtRow(strcolumnName) = dr(strcolumnName)
                    Continue For
                End If
                Dim flag As Boolean = False

                If dr("特征") IsNot Nothing AndAlso Not IsDBNull(dr("特征")) Then
                    Dim isContainsDict As Boolean = dicPdTitle.ContainsKey(strcolumnName)
                    Dim strBt As String = String.Empty
                    If isContainsDict = True Then
                        strBt = dicPdTitle(strcolumnName)
                    End If

                    ' The feature lookup uses the whole component's dictionary, not this row's 特征.
                    ' A row whose own 特征 lacks a feature still shows it if a sibling row of the
                    ' same id had it.
                    Dim strCompId As Integer = dr("构件id")
                    If dicTemp.ContainsKey(strCompId) Then
                        dicInstance = dicTemp(strCompId)
                        If isContainsDict = True Then  '如果列标题包含在字典中
                            If dicInstance.ContainsKey(strBt) Then
                                flag = True
                                dtRow(strcolumnName) = dicInstance(strBt)
                            End If
                        Else  '如果列标题不包含在字典中
                            If dicInstance.ContainsKey(strcolumnName) Then
                                flag = True
                                dtRow(strcolumnName) = dicInstance(strcolumnName)
                            End If
                        End If

                    End If
                End If


                Dim strGgg As String = dr("计算项目")
                If Not IsDBNull(strGgg) AndAlso Not String.IsNullOrWhiteSpace(strGgg) Then
                    If strGgg.Trim = (strcolumnName.Trim) Then
                        flag = True
                        If Not IsDBNull(dr("计算结果")) Then
                            If Not String.IsNullOrWhiteSpace(dr("计算结果")) Then
                                Dim strGggContent As String = dr("计算结果")
                                Dim dGggContent As Double = 0
                                If Double.TryParse(strGggContent, dGggContent) Then
                                    strGggContent = Math.Round(dGggContent, 3)
                                End If
                                dtRow(strcolumnName) = strGggContent
                            Else
                                dtRow(strcolumnName) = 0
                            End If
                        Else
                            dtRow(strcolumnName) = 0
                        End If
                    End If
                End If

                '添加砼强度的列标题
                Dim strTQD As String = Nothing
                If strGgg <> "数量" AndAlso Not IsDBNull(dr("砼强度")) Then
                    strTQD = dr("砼强度")
                End If
                '不区分【前后】添加的不同预制件
                If Not IsDBNull(strTQD) AndAlso Not String.IsNullOrWhiteSpace(strTQD) Then
                    Dim tqdArray As String() = strTQD.Split(";")
                    If tqdArray IsNot Nothing AndAlso tqdArray.Length = 3 Then
                        Dim strTqdLevel As String = tqdArray(0)
                        Dim strTqdType As String = tqdArray(2)
                        If Not String.IsNullOrWhiteSpace(strTqdLevel) Then
                            If strcolumnName = "砼强度等级" Then
                                flag = True
                                dtRow(strcolumnName) = strTqdLevel
                            End If
                        End If

                        If Not String.IsNullOrWhiteSpace(strTqdType) Then
                            If strcolumnName = "砼类型" Then
                                flag = True
                                dtRow(strcolumnName) = strTqdType
                            End If
                        End If
                    End If
                End If

                If Not flag Then
                    If colCountItem.Contains(strcolumnName) Then
                        dtRow(strcolumnName) = 0
                    Else
                        dtRow(strcolumnName) = ""
                    End If

                End If

            Next
            dTable.Rows.Add(dtRow)
        Next

        '特征+坡度
        Dim dtU = UnionSameidCountItem(dTable, dicCharacter, colCountItem, classname)
        ' The merged table is reduced to the header columns. Rows whose count items are all zero
        ' or blank are dropped.
        Dim dtDest As New DataTable
        CopyDatatable(dtU, colColumnHeader, colCountItem, dtDest, priceMonth)
        dtSource.Clear()
        Return dtDest
    End Function

    ''' <summary>
    '''获取自定义汇总表数据集。
    '''数据处理：添加特征列，存在特征列与计算项目列同名的情况，处理方式为 修改列标题名称，在名称后面添加[特征]
    '''插件定义数据规则表，添加特征信息
    ''' </summary>
    ''' <param name="dicCharacter">特征字典集</param>
    ''' <param name="colColumnHeader">列标题集</param>
    ''' <param name="colCountItem">计算项目集</param>
    ''' <param name="classname">构件类型</param>
    ''' <param name="isQDRule">是否清单匹配 true：是 false：否</param>
    ''' <param name="calcMode">计算模式</param>
    ''' <param name="dtData">构件算量数据表</param>
    ''' <param name="priceMonth">价格期</param>
    ''' <param name="specName">专业名称</param>
    ''' <returns></returns>
    Public Function GetZdyhzDatatable0(ByVal dicCharacter As Dictionary(Of String, ArrayList), ByVal colColumnHeader As Microsoft.VisualBasic.Collection, ByVal colCountItem As Microsoft.VisualBasic.Collection,
                                      ByVal classname As String, isQDRule As Boolean, calcMode As CalculationMode, dtData As DataTable, Optional ByVal specName As String = "", Optional ByVal priceMonth As String = "") As DataTable
        ' One output row per source row. Each row's features come only from its own 特征 string;
        ' nothing is shared between rows of one component. Feature names equal to a 计算项目 get a
        ' [特征] column, and UnionSameidCountItem merges the rows afterwards.
        Dim ds As DataSet = Nothing
        Dim dtSource As DataTable = Nothing
        Dim strSql As String = ""
        Dim quote As String = """"


        Select Case calcMode
            Case CalculationMode.TJ
                If isQDRule = True Then
                    strSql = "select b.countitem as " & quote & "计算项目" & quote & ",a.floorfrom as " & quote & "楼层归属" & quote & ",a.name as " & quote & "构件名称" & quote & ",a.TQD as " & quote & "砼强度" & quote & ",a.characteristics as " & quote & "特征" & quote & ",a.result as " & quote & "计算结果" & quote & ",a.fid as " & quote & "构件id" & quote & " from ins_compute_zdy_qd_result As a , sys_cpt_zdy_detail_qd As b Where a.pid = b.id and a.cptclass = '" & Replace(classname, "'", "''") & "'"
                Else
                    strSql = "select b.countitem as " & quote & "计算项目" & quote & ",a.floorfrom as " & quote & "楼层归属" & quote & ",a.name as " & quote & "构件名称" & quote & ",a.TQD as " & quote & "砼强度" & quote & ",a.characteristics as " & quote & "特征" & quote & ",a.result as " & quote & "计算结果" & quote & ",a.fid as " & quote & "构件id" & quote & " from ins_compute_zdy_result As a , sys_cpt_zdy_detail As b Where a.pid = b.id and a.cptclass = '" & Replace(classname, "'", "''") & "'"
                End If

                g_db.SqlParameters.Clear()
                If g_db.QueryInterfacePara(strSql, ds, "") = False Then
                    Return Nothing
                End If
                dtSource = ds.Tables(0)
            Case Else
                ' 从dtData中查找出专业名为specName、构件名称为classname的行
                dtSource = dtAddRows(dtData, specName, classname)

        End Select


        ' 特征 is not copied. Its pairs are spread into separate columns below, which would
        ' otherwise leave an unused 特征 column.
        Dim dTable As New DataTable
        '初始化dt 的列
        For i As Integer = 0 To dtSource.Columns.Count - 1
            '如果不去除“特征”列，因存在添加完多特征之后，“特征”列内容为空的问题。
            If dtSource.Columns(i).ColumnName = "特征" Then
                Continue For
            End If
            dTable.Columns.Add(dtSource.Columns(i).ColumnName, GetType(String))
        Next

        Dim coltemp As New Microsoft.VisualBasic.Collection
        Dim dicPdTitle As New Dictionary(Of String, String)
        Dim dicPdCountItem As New Dictionary(Of String, String)
        '收集计算项目名称
        For Each dr As DataRow In dtSource.Rows
            Dim gclxm As String = dr("计算项目")
            If dicPdCountItem.ContainsKey(gclxm) = False Then
                dicPdCountItem.Add(gclxm, gclxm)
            End If
        Next

        '添加特征列、计算项目列及砼强度列的列标题
        For Each dr As DataRow In dtSource.Rows
            If dr("特征") IsNot Nothing AndAlso Not IsDBNull(dr("特征")) Then
                Dim tz As String = dr("特征")
                If Not IsDBNull(tz) AndAlso Not String.IsNullOrWhiteSpace(tz) Then
                    Dim tzArray As String() = tz.Split("∑")
                    If tzArray.Length <> 0 Then
                        For Each tzInstance As String In tzArray
                            If IsDBNull(tzInstance) OrElse String.IsNullOrWhiteSpace(tzInstance) Then
                                Continue For
                            End If
                            If Not tzInstance.Contains("∈") Then
                                Continue For
                            End If
                            Dim strColumnName As String = tzInstance.Substring(0, tzInstance.IndexOf("∈"))
                            '筛选出需要的列
                            If Not colColumnHeader.Contains(strColumnName) Then
                                Continue For
                            End If
                            ' An empty name, as in "∈5", would make a column with no name. It is
                            ' skipped.
                            If String.IsNullOrEmpty(strColumnName) Then
                                Continue For
                            End If
                            If Not coltemp.Contains(strColumnName) Then
                                Dim strGjmc As String = strColumnName

                                '如果特征名称与计算项目名称一致，则将dataTable的列名改成 特征名[特征]
                                If dicPdCountItem.ContainsKey(strColumnName) Then
                                    strGjmc = strColumnName & "[特征]"
                                    If dicPdTitle.ContainsKey(strGjmc) Then
                                        Continue For
                                    Else
                                        dicPdTitle.Add(strGjmc, strColumnName)
                                    End If
                                End If
                                dTable.Columns.Add(strGjmc, GetType(String))
                                coltemp.Add(strColumnName, strGjmc)
                            End If
                        Next
                    End If
                End If
            End If

            '添加计算项的 列标题
            Dim strProjectName As String = dr("计算项目")
            If Not IsDBNull(strProjectName) AndAlso Not String.IsNullOrWhiteSpace(strProjectName) Then
                If Not coltemp.Contains(strProjectName) Then
                    dTable.Columns.Add(strProjectName, GetType(String))
                    coltemp.Add(strProjectName, strProjectName)
                End If
            End If

            '添加砼强度的列标题
            Dim strTQD As String = Nothing
            If strProjectName <> "数量" AndAlso Not IsDBNull(dr("砼强度")) Then
                strTQD = dr("砼强度")
            End If
            If Not IsDBNull(strTQD) AndAlso Not String.IsNullOrWhiteSpace(strTQD) Then
                Dim tqdArray As String() = strTQD.Split(";")
                If tqdArray IsNot Nothing AndAlso tqdArray.Length = 3 Then
                    Dim strTqdLevel As String = tqdArray(0)
                    Dim strTqdType As String = tqdArray(2)
                    If Not IsDBNull(strTqdLevel) AndAlso Not String.IsNullOrWhiteSpace(strTqdLevel) Then
                        If Not coltemp.Contains("砼强度等级") Then
                            dTable.Columns.Add("砼强度等级", GetType(String))
                            coltemp.Add("砼强度等级", "砼强度等级")
                        End If
                    End If

                    If Not IsDBNull(strTqdType) AndAlso Not String.IsNullOrWhiteSpace(strTqdType) Then
                        If Not coltemp.Contains("砼类型") Then
                            dTable.Columns.Add("砼类型", GetType(String))
                            coltemp.Add("砼类型", "砼类型")
                        End If
                    End If
                    If Not coltemp.Contains("砼强度") Then
                        coltemp.Add("砼强度", "砼强度")
                    End If
                End If
            End If
        Next

        '添加行内容
        For Each dr As DataRow In dtSource.Rows
            ' Columns not in coltemp are copied from the source row. All other columns are derived
            ' from this row's 特征, 计算项目 and 砼强度.
            Dim dtrow As DataRow = dTable.NewRow
            For i As Integer = 0 To dTable.Columns.Count - 1
                Dim strcolumnName As String = dTable.Columns(i).ColumnName
                If Not coltemp.Contains(strcolumnName) Then
                    '如果枚举中不包含,直接赋值内容,跳出这次循环
                    dtrow(strcolumnName) = dr(strcolumnName)
                    Continue For
                End If
                Dim flag As Boolean = False

                If dr("特征") IsNot Nothing AndAlso Not IsDBNull(dr("特征")) Then
                    ' isContainsDict marks a renamed column such as 长度[特征]. For that column the
                    ' feature is matched under its original name held in strBt.
                    Dim isContainsDict As Boolean = dicPdTitle.ContainsKey(strcolumnName)
                    Dim tz As String = dr("特征")
                    If Not IsDBNull(tz) AndAlso Not String.IsNullOrWhiteSpace(tz) Then
                        Dim tzArray As String() = tz.Split("∑")
                        If tzArray.Length <> 0 Then
                            Dim strBt As String = String.Empty
                            If isContainsDict Then
                                strBt = dicPdTitle(strcolumnName)
                            End If
                            For Each tzInstance As String In tzArray
                                If String.IsNullOrEmpty(tzInstance) OrElse tzInstance.IndexOf("∈") < 0 Then
                                    Continue For
                                End If
                                Dim strTzName As String = tzInstance.Substring(0, tzInstance.IndexOf("∈"))
                                If Not colColumnHeader.Contains(strTzName) Then
                                    Continue For
                                End If
                                If String.IsNullOrEmpty(strTzName) Then
                                    Continue For
                                End If
                                Dim strTzNr As String = tzInstance.Substring(tzInstance.IndexOf("∈") + 1)
                                Dim tzNr As Double = 0
                                If Double.TryParse(strTzNr, tzNr) Then
                                    strTzNr = Math.Round(tzNr, 3)
                                End If
                                ' A renamed column takes the feature of its original name. A
                                ' column that is also a 计算项目 name never takes a feature value, so
                                ' the quantity in that column cannot be overwritten by a
                                ' same-named feature.
                                If isContainsDict Then  '如果列标题包含在字典中
                                    If strTzName = strBt Then
                                        flag = True
                                        dtrow(strcolumnName) = strTzNr
                                    End If
                                Else
                                    If Not dicPdCountItem.ContainsKey(strcolumnName) Then
                                        If strTzName = strcolumnName Then
                                            flag = True
                                            dtrow(strcolumnName) = strTzNr
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If

                Dim strGgg As String = dr("计算项目")
                If Not IsDBNull(strGgg) AndAlso Not String.IsNullOrWhiteSpace(strGgg) Then
                    If strGgg.Trim = (strcolumnName.Trim) Then
                        flag = True
                        If Not IsDBNull(dr("计算结果")) Then
                            If Not String.IsNullOrWhiteSpace(dr("计算结果")) Then
                                Dim strGggContent As String = dr("计算结果")
                                Dim dGggContent As Double = 0
                                If Double.TryParse(strGggContent, dGggContent) Then
                                    strGggContent = Math.Round(dGggContent, 3)
                                End If
                                dtrow(strcolumnName) = strGggContent
                            Else
                                dtrow(strcolumnName) = 0
                            End If
                        Else
                            dtrow(strcolumnName) = 0
                        End If
                    End If
                End If

                '添加砼强度的内容
                Dim strTQD As String = Nothing
                If strGgg <> "数量" AndAlso Not IsDBNull(dr("砼强度")) Then
                    strTQD = dr("砼强度")
                End If
                If Not IsDBNull(strTQD) AndAlso Not String.IsNullOrWhiteSpace(strTQD) Then
                    Dim tqdArray As String() = strTQD.Split(";")
                    If tqdArray IsNot Nothing AndAlso tqdArray.Length = 3 Then
                        Dim strTqdLevel As String = tqdArray(0)
                        Dim strTqdType As String = tqdArray(2)
                        If Not IsDBNull(strTqdLevel) AndAlso Not String.IsNullOrWhiteSpace(strTqdLevel) Then
                            If strcolumnName = "砼强度等级" Then
                                flag = True
                                dtrow(strcolumnName) = strTqdLevel
                            End If
                        End If

                        If Not IsDBNull(strTqdType) AndAlso Not String.IsNullOrWhiteSpace(strTqdType) Then
                            If strcolumnName = "砼类型" Then
                                flag = True
                                dtrow(strcolumnName) = strTqdType
                            End If
                        End If
                    End If
                End If


                If Not flag Then
                    If colCountItem.Contains(strcolumnName) Then
                        dtrow(strcolumnName) = 0
                    Else
                        dtrow(strcolumnName) = ""
                    End If

                End If
            Next
            dTable.Rows.Add(dtrow)
        Next

        '特征+坡度
        Dim dtU = UnionSameidCountItem(dTable, dicCharacter, colCountItem, classname)

        ' Reduces to the header columns and drops rows whose count items are all zero or blank, as
        ' in the other variants.
        Dim dtDest As New DataTable
        CopyDatatable(dtU, colColumnHeader, colCountItem, dtDest, priceMonth)
        dtSource.Clear()
        Return dtDest
    End Function


    ''' <summary>
    ''' 基于同一id构件，合并其计算项目工程量，输出一条dataRow
    ''' </summary>
    ''' <param name="dtSource">原始数据</param>
    ''' <returns></returns>
    Private Function UnionSameidCountItem(ByVal dtSource As DataTable, ByVal dicCharacter As Dictionary(Of String, ArrayList), ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal classname As String) As DataTable
        ' Merges all rows with the same 构件id into one. Active character columns take the latest
        ' row's value. Count-item columns are added up, except 柱高, which keeps the first value.
        ' Other columns keep the latest non-empty value. Example: id 7 with 体积 1.2 and 0.8 and 柱高
        ' 3 and 3 gives 体积 2 and 柱高 3.
        Dim dtDest As New DataTable
        ' The class must be a key of dicCharacter, or this lookup throws. The callers reach here
        ' only after that key has been checked.
        Dim arrCharacter As ArrayList = dicCharacter(classname)
        Dim colparam As Microsoft.VisualBasic.Collection = TransformCharacterArraylistToCollection(arrCharacter)

        If dtSource Is Nothing Then
            Return dtDest
        End If
        '创建新dataTable的columns
        For i = 0 To dtSource.Columns.Count - 1
            ' Destination columns are created in the same order as the source. The loop below
            ' relies on this and reads the source cell by the same index i.
            dtDest.Columns.Add(dtSource.Columns(i).ColumnName, GetType(String))
        Next

        '存储id，dataRow  
        Dim dicRow As New Dictionary(Of String, DataRow)
        ' Ids are taken as strings here. A blank or null id skips the row entirely, so such rows
        ' vanish from the merged output.
        Dim id As String = ""
        '遍历原始dt。
        For Each dr As DataRow In dtSource.Rows
            '获取构件id
            If dr("构件id") Is Nothing OrElse IsDBNull(dr("构件id")) Then
                Continue For
            Else
                id = dr("构件id")
                If String.IsNullOrWhiteSpace(id) Then
                    Continue For
                End If
            End If

            Dim rowThis As DataRow = Nothing
            ' The first row of an id creates the output row. Later rows of that id write into the
            ' same row object.
            If dicRow.ContainsKey(id) Then '如果存在id
                rowThis = dicRow(id)    '获取dicRow中id对应的datarow
            Else  '如果不存在id
                rowThis = dtDest.NewRow '新建dataRow，存入dicRow
                dicRow.Add(id, rowThis)
            End If

            For i As Integer = 0 To dtDest.Columns.Count - 1
                ' Active character columns are overwritten by every row, so the last row of the id
                ' decides their value.
                If colparam.Contains(dtDest.Columns(i).Caption) Then
                    '如果row存在相同与dest列相同的列，则将内容添加到dest中
                    rowThis(dtDest.Columns(i).Caption) = dr(dtSource.Columns(i).Caption)
                Else
                    ' For all other columns: a still-empty cell takes the current row's value. A
                    ' filled count-item cell is summed, using 0 for a value that does not parse. A
                    ' filled non-count cell is replaced by the current row's value.
                    If rowThis(dtDest.Columns(i).Caption) IsNot Nothing AndAlso Not IsDBNull(rowThis(dtDest.Columns(i).Caption)) Then
                        If Not String.IsNullOrWhiteSpace(rowThis(dtDest.Columns(i).Caption)) Then
                            If colCountItem.Contains(dtDest.Columns(i).Caption) Then
                                Dim m As Double = 0
                                Double.TryParse(dr(dtSource.Columns(i).Caption), m)
                                ' 柱高 is excluded from summing. The stored value is only converted
                                ' to Double, so repeated rows of a column do not multiply its
                                ' height.
                                If dtDest.Columns(i).ToString = "柱高" Then
                                    rowThis(dtDest.Columns(i).Caption) = CDbl(rowThis(dtDest.Columns(i).Caption))
                                Else
                                    rowThis(dtDest.Columns(i).Caption) = CDbl(rowThis(dtDest.Columns(i).Caption)) + m
                                End If


                            Else
                                rowThis(dtDest.Columns(i).Caption) = dr(dtSource.Columns(i).Caption)
                                Continue For
                            End If
                        Else
                            rowThis(dtDest.Columns(i).Caption) = dr(dtSource.Columns(i).Caption)
                            Continue For
                        End If
                    Else
                        rowThis(dtDest.Columns(i).Caption) = dr(dtSource.Columns(i).Caption)
                        Continue For
                    End If
                End If

            Next

        Next

        ' Rows are attached only after every source row is read, because rows are updated while
        ' the id dictionary is being filled.
        For Each kvp As KeyValuePair(Of String, DataRow) In dicRow
            dtDest.Rows.Add(kvp.Value)
        Next
        Return dtDest
    End Function

    ''' <summary>
    ''' 将原table中的显示列拷贝到目标表中。如果原表中不存在该显示列，则目标表中该列的值为空值或0。
    ''' </summary>
    ''' <param name="sourceDt">原table</param>
    ''' <param name="colItem">控件的显示列集</param>
    ''' <param name="colCountItem">计算项目集</param>
    ''' <param name="destDt">目标table</param>
    ''' <param name="price">价格期</param>
    Private Sub CopyDatatable(ByVal sourceDt As DataTable, ByVal colItem As Microsoft.VisualBasic.Collection, ByVal colCountItem As Microsoft.VisualBasic.Collection, ByRef destDt As DataTable, ByVal price As String)
        '初始化目标表的colmuns
        Dim n = colItem.Count
        ' The output table has exactly the header columns, in header order, all typed String.
        ' Header keys are unique, so no column name is added twice and no name is marked twice
        ' below.
        For i = 1 To n
            destDt.Columns.Add(CStr(colItem(i)), GetType(String))
        Next


        '初始化目标表的行
        For Each dr As DataRow In sourceDt.Rows
            Dim drAddToDest As DataRow = destDt.NewRow
            Dim dicPriceMark As New Dictionary(Of String, String)
            ' One FbQdView per source row supplies unit prices for the price columns and evaluates
            ' the 总价 formulas from the values collected in dicPriceMark.
            Dim gjYzj As New FbQdView()
            Dim colCount As Integer = colItem.Count
            For j = 1 To colCount
                ' Any header whose name contains 数量 gets "1" per row, which lets UnionSameFormula
                ' count merged rows by summing it.
                If colItem(j).Contains("数量") Then
                    drAddToDest.Item(colItem(j)) = "1"
                Else
                    If Not sourceDt.Columns.Contains(colItem(j)) Then
                        ' A header missing from the source that contains 图形定位id takes the row's
                        ' 构件id. A missing count item gets 0, and any other missing column gets "".
                        If colItem(j).Contains("图形定位id") Then
                            drAddToDest.Item(colItem(j)) = dr("构件id")
                        Else
                            If destDt.Columns.Contains(colItem(j)) AndAlso colCountItem.Contains(colItem(j)) Then  '如果目标表中包含该计算项目
                                drAddToDest.Item(colItem(j)) = 0
                            Else
                                drAddToDest.Item(colItem(j)) = ""
                            End If
                        End If
                        '设定标记
                        dicPriceMark.Add(CStr(colItem(j)), drAddToDest.Item(colItem(j)))
                        Continue For
                    Else
                        ' Count-item columns never stay blank: DBNull or whitespace becomes 0.
                        ' This lets the zero test below and the later summing treat them as
                        ' numbers.
                        If colCountItem.Contains(colItem(j)) Then  '如果是计算项目列，将值缺省设置为“0”
                            If IsDBNull(dr.Item(colItem(j))) OrElse String.IsNullOrWhiteSpace(dr.Item(colItem(j))) Then
                                drAddToDest.Item(colItem(j)) = 0
                            Else
                                drAddToDest.Item(colItem(j)) = dr.Item(colItem(j))
                            End If
                        Else  '如果不是计算项目列
                            ' The three unit-price headers are looked up by the 编号 already written
                            ' into the output row. 编号 must therefore come earlier in the header
                            ' order than these columns, or the lookup gets an empty value.
                            If colItem(j).Contains("布艺帘/卷帘/百叶帘不含税单价") Then  '跳转为字符串处理
                                drAddToDest.Item(colItem(j)) = gjYzj.GetPriceData(drAddToDest.Item("编号"), price, CStr(colItem(j)))
                            ElseIf colItem(j).Contains("辅料不含税单价") Then
                                drAddToDest.Item(colItem(j)) = gjYzj.GetPriceData(drAddToDest.Item("编号"), price, CStr(colItem(j)))
                            ElseIf colItem(j).Contains("轨道不含税单价") Then
                                drAddToDest.Item(colItem(j)) = gjYzj.GetPriceData(drAddToDest.Item("编号"), price, CStr(colItem(j)))
                            Else
                                If IsDBNull(dr.Item(colItem(j))) Then
                                    drAddToDest.Item(colItem(j)) = ""
                                Else
                                    drAddToDest.Item(colItem(j)) = dr.Item(colItem(j))
                                End If
                            End If
                        End If
                        '设定标记
                        dicPriceMark.Add(CStr(colItem(j)), drAddToDest.Item(colItem(j)))
                        Continue For
                    End If
                End If
            Next

            '根据导出价格计算总价
            For Each kvp As KeyValuePair(Of String, String) In dicPriceMark
                ' Every header containing 总价 is recomputed after all other cells are set.
                ' ReplaceFormula receives the row's 编号 and all marked cell values, and GetSumPrice
                ' evaluates the resulting text.
                If kvp.Key.Contains("总价") Then
                    Dim gj As String = gjYzj.ReplaceFormula(drAddToDest.Item("编号"), dicPriceMark)
                    drAddToDest.Item(kvp.Key) = gjYzj.GetSumPrice(gj)
                End If

            Next

            ' The row is kept only if some count item that is a column of the output has a
            ' non-blank value other than 0. Example: 体积 0 and 面积 "" drops the row, while 体积 0 and
            ' 面积 2.5 keeps it.
            Dim bDelet As Boolean = True
            For Each flag As String In colCountItem
                If destDt.Columns.Contains(flag) Then
                    If Not IsDBNull(drAddToDest(flag)) AndAlso Not String.IsNullOrWhiteSpace(drAddToDest(flag)) Then  '如果值非0的计算项目存在
                        If CDbl(drAddToDest(flag)) <> 0 Then
                            bDelet = False  '不删除
                            Exit For
                        End If
                    End If
                End If
            Next

            If Not bDelet Then
                destDt.Rows.Add(drAddToDest)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 判断dictionary中是否包含key为classname的item。
    ''' </summary>
    Private Function IsUnion(ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal classname As String, ByVal dicCharacter As Dictionary(Of String, ArrayList)) As Boolean
        ' Returns the first character's isUnion flag for the class: true only when it equals 1. A
        ' missing class, a null or empty class name, or an empty dictionary gives false.
        Dim blnUnion As Boolean = False
        If classname Is Nothing OrElse classname.Length = 0 OrElse dicCharacter Is Nothing OrElse dicCharacter.Count = 0 Then
            Return blnUnion
        End If
        If dicCharacter.ContainsKey(classname) Then
            Dim arrChar As ArrayList = dicCharacter(classname)
            blnUnion = IIf(CType(arrChar(0), ReportCharacter).isUnion = 1, True, False)
            Return blnUnion
        End If
        Return blnUnion
    End Function

    ''' <summary>
    ''' 擦除数据中的标记
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="flag"></param>
    Private Sub WipeOutDtColumnsFlag(ByRef dt As DataTable, ByVal flag As String)
        ' Only Caption changes; ColumnName keeps the tag. Example: caption "体积(Revit)" becomes
        ' "体积", while lookups by name still need "体积(Revit)".
        For Each dc As DataColumn In dt.Columns
            dc.Caption = dc.Caption.Replace(flag, "")
        Next
    End Sub

    ''' <summary>
    ''' 重新定义treelist的显示列的宽度
    ''' </summary>
    ''' <param name="tlData">treelist控件</param>
    Private Sub ResetTreelistColumnsWidth(ByRef tlData As TreeList)
        ' Column widths are made proportional to caption length and share a total of 30.
        Dim cols As TreeListColumnCollection
        cols = tlData.Columns

        Dim sum As Double = 0
        For Each Column As TreeListColumn In cols
            sum += Column.GetTextCaption.Length
        Next

        '定义初始化宽度为0
        If sum = 0 Then
            Exit Sub
        End If

        tlData.BeginInit()
        For Each col As TreeListColumn In tlData.Columns
            ' Example: captions of length 2, 4 and 4 give sum 10 and widths 6, 12 and 12. If every
            ' caption is empty the sum is 0 and the method returns before dividing.
            col.Width = (col.GetTextCaption.Length) / sum * 30
        Next
        tlData.Refresh()
        tlData.EndInit()
    End Sub

    ''' <summary>
    ''' 将字符集对象ArrayList转换成为微软collection
    ''' </summary>
    ''' <param name="arrCharacter">ArrayList</param>
    ''' <returns>Collection</returns>
    Public Function TransformCharacterArraylistToCollection(ByVal arrCharacter As ArrayList) As Microsoft.VisualBasic.Collection
        ' An empty or null list gives an empty Collection, not Nothing, so callers can add to the
        ' result straight away. Entries with state 0 are skipped, and a repeated name is kept
        ' once.
        If arrCharacter Is Nothing OrElse arrCharacter.Count = 0 Then
            Return New Microsoft.VisualBasic.Collection
        Else
            Dim col As New Microsoft.VisualBasic.Collection

            For Each character As ReportCharacter In arrCharacter
                If character.state = 0 Then  '如果停用，则跳转到下一个循环
                    Continue For
                End If
                If Not col.Contains(character.characterName) Then  '如果不包含，则添加子集中
                    col.Add(character.characterName, character.characterName)
                End If
            Next

            Return col
        End If
    End Function

    ''' <summary>
    ''' 将计算项目集对象ArrayList转换成为微软collection
    ''' </summary>
    ''' <param name="arrCountItem">ArrayList</param>
    ''' <returns>Collection</returns>
    Public Function TransformCountItemArraylistToCollection(ByVal arrCountItem As ArrayList) As Microsoft.VisualBasic.Collection
        ' Unlike the character conversion, an empty or null list gives Nothing here. Entries with
        ' state 0 are skipped, and names are de-duplicated with the name as key.
        If arrCountItem Is Nothing OrElse arrCountItem.Count = 0 Then
            Return Nothing
        Else
            Dim col As New Microsoft.VisualBasic.Collection

            For Each countItem As ReportCountItem In arrCountItem
                If countItem.state = 0 Then  '如果停用，则跳转到下一个循环
                    Continue For
                End If
                If Not col.Contains(countItem.countItem) Then  '如果不包含，则添加子集中
                    col.Add(countItem.countItem, countItem.countItem)
                End If
            Next

            Return col
        End If
    End Function

    ''' <summary>
    ''' 基于同一构件，不同计算项目，输出为一条数据
    ''' </summary>
    Private Function UnionSameFormula(ByVal colColumnHeader As Microsoft.VisualBasic.Collection, ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal dtOrdered As DataTable) As DataTable
        ' Collapses rows that agree on every non-count header column into one. Their count items
        ' and 数量 are summed and their 图形定位id values are joined with commas. Only the header
        ' columns are carried into the returned table.
        Dim dtDest As New DataTable
        '创建目标表头
        If dtOrdered Is Nothing Then
            Return dtDest
        End If

        For i = 1 To colColumnHeader.Count
            dtDest.Columns.Add(colColumnHeader(i), GetType(String))
        Next

        Dim dicTemp As New Dictionary(Of String, DataRow)
        For Each dataRowInOrder As DataRow In dtOrdered.Rows

            '计算式
            Dim strTemp As String = ""
            ' The grouping key concatenates the values of non-count headers, skipping 图形定位id and
            ' any header containing 数量. Count-item headers contribute their name, not their value,
            ' so rows differing only in amounts share a key. Example: "1F" "C30" 体积 gives the key
            ' "1FC30体积".
            For Each strHead As String In colColumnHeader
                If strHead.Contains("图形定位id") Then
                    Continue For
                End If

                If strHead.Contains("数量") Then
                    Continue For
                End If

                If Not IsDBNull(dataRowInOrder.Item(strHead)) AndAlso Not String.IsNullOrWhiteSpace(dataRowInOrder.Item(strHead)) Then
                    If colCountItem.Contains(strHead) Then
                        strTemp += strHead
                    Else
                        strTemp += dataRowInOrder.Item(strHead)
                    End If
                End If
            Next
            'strTemp 唯一性
            Dim drMoveToDest As DataRow = Nothing
            ' The first row with a key becomes the accumulator itself. Later rows add into it, so
            ' rows of the source table are changed in place.
            If dicTemp.ContainsKey(strTemp) Then

                drMoveToDest = dicTemp(strTemp) '取相同计算式的 datarow

                '合并计算项目
                For Each countItem As String In colCountItem

                    If Not IsDBNull(dataRowInOrder.Item(countItem)) Then
                        If Not String.IsNullOrWhiteSpace(dataRowInOrder.Item(countItem)) Then
                            If IsNumeric(dataRowInOrder.Item(countItem)) Then
                                ' A numeric amount is added to the stored text through late
                                ' binding, and the sum is written back as text. Non-numeric or
                                ' blank amounts add 0. Example: 2.5 then 1.5 leaves "4".
                                drMoveToDest.Item(countItem) += CType(dataRowInOrder.Item(countItem), Double)
                            Else
                                drMoveToDest.Item(countItem) += 0
                            End If
                        Else
                            drMoveToDest.Item(countItem) += 0
                        End If
                    Else
                        drMoveToDest.Item(countItem) += 0
                    End If
                Next

                '求和数量
                If Not IsDBNull(dataRowInOrder.Item("数量")) Then
                    If Not String.IsNullOrWhiteSpace(dataRowInOrder.Item("数量")) Then
                        If IsNumeric(dataRowInOrder.Item("数量")) Then
                            drMoveToDest.Item("数量") += CType(dataRowInOrder.Item("数量"), Double)
                        Else
                            drMoveToDest.Item("数量") += 0
                        End If
                    Else
                        drMoveToDest.Item("数量") += 0
                    End If
                Else
                    drMoveToDest.Item("数量") += 0
                End If

                ' Ids are joined with commas. Example: 10 and then 11 give "10,11", which is why
                ' this column is treated as text.
                If Not String.IsNullOrEmpty(dataRowInOrder.Item("图形定位id")) Then
                    Dim itemid = "," + dataRowInOrder.Item("图形定位id")
                    drMoveToDest.Item("图形定位id") += itemid
                End If

            Else
                ' No copy is made here: the row is stored as it is and becomes the accumulator for
                ' its key.
                drMoveToDest = dataRowInOrder
                dicTemp.Add(strTemp, drMoveToDest)  ' 计算式
            End If
        Next

        ' The accumulated rows are copied into the new table column by column, which leaves out
        ' any columns not in the header.
        If dicTemp.Count > 0 Then
            For Each dRow As DataRow In dicTemp.Values
                Dim drDestTemp As DataRow = dtDest.NewRow
                For j = 1 To colColumnHeader.Count
                    drDestTemp(colColumnHeader(j)) = dRow(colColumnHeader(j))
                Next
                dtDest.Rows.Add(drDestTemp)
            Next
        End If

        Return dtDest
    End Function

    ''' <summary>
    ''' 对datalist排序，优先级：楼层归属、（classname单参数）、（classname多参数）
    ''' </summary>
    ''' <param name="colColumnHeader">显示列集</param>
    ''' <param name="dt">需要进行排序的datatable</param>
    ''' <param name="colCountItem"></param>
    ''' <param name="classname"></param>
    ''' <param name="dicCharacter"></param>
    Private Sub OrderDatatable(ByVal colColumnHeader As Microsoft.VisualBasic.Collection, ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal classname As String, ByVal dicCharacter As Dictionary(Of String, ArrayList), ByRef dt As DataTable)
        ' A null or empty table is left unsorted.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Exit Sub
        End If
        Dim strbuilder As New StringBuilder
        ' 楼层归属 is always the first sort key when the column exists. The header columns present in
        ' the table follow in header order, all ascending; count items are part of the sort keys
        ' too.
        If dt.Columns.Contains("楼层归属") Then
            strbuilder.Append("楼层归属 ASC")
        End If

        For Each c As Object In colColumnHeader

            If Not dt.Columns.Contains(c) Then
                Continue For
            Else
                If strbuilder.Length = 0 Then
                    strbuilder.Append(String.Format("{0} ASC", c))
                Else
                    strbuilder.Append(String.Format(", {0} ASC", c))
                End If
            End If
        Next
        ' Only the view's sort is set; the rows themselves are not reordered. The effect shows
        ' where the table is read through its DefaultView, as when it is bound to the TreeList.
        dt.DefaultView.Sort = strbuilder.ToString()
    End Sub

    ''' <summary>
    ''' 不存在参数 总计：需要合计的参数 时，添加合计项
    ''' </summary>
    Private Sub AddSumNode(ByRef tl As TreeList, ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal classname As String, ByVal dicCharacter As Dictionary(Of String, ArrayList))
        ' Adds one 总计 node at the end of the grid. Count-item columns get the rounded sum over
        ' data rows. Other columns, and count items that are also character names, get "", except
        ' the first column, which shows 总计 in that case.
        Dim arrCharacter As ArrayList = dicCharacter(classname)
        '合计的存储
        Dim param(0 To tl.Columns.Count - 1) As String
        For i = 0 To tl.Columns.Count - 1
            ' A count item that is also a character name is not summed, because its value acts as
            ' a grouping feature rather than a quantity.
            If Not colCountItem.Contains(tl.Columns(i).GetTextCaption) OrElse (colCountItem.Contains(tl.Columns(i).GetTextCaption) AndAlso IsCharacterArraylistContainCharacter(tl.Columns(i).GetTextCaption, arrCharacter)) Then
                If i = 0 Then
                    param(i) = "总计"
                Else
                    param(i) = ""
                End If
            Else
                Dim m As Double = 0
                For Each n As TreeListNode In tl.Nodes
                    If IsDBNull(n.Item(i)) Then
                        Continue For
                    Else
                        If n.Item(0) IsNot Nothing AndAlso Not IsDBNull(n.Item(0)) Then
                            ' Rows labelled 总计 or 小计 in the first cell are skipped, so subtotals
                            ' added earlier are not counted twice.
                            If CStr(n.Item(0)).Contains("总计") OrElse CStr(n.Item(0)).Contains("小计") Then
                                Continue For
                            End If
                        End If

                        Dim o = CStr(n.Item(i))

                        If o Is Nothing Then
                            Continue For
                        End If

                        If Not IsDBNull(o) AndAlso Not String.IsNullOrWhiteSpace(o) Then
                            If IsNumeric(o) Then
                                m = m + o
                            End If
                        End If
                    End If
                Next
                ' Example: 体积 values 1.2345, 2 and "" give 3.2345, rounded to 3.235. Non-numeric
                ' text is ignored.
                param(i) = Math.Round(m, 3)
            End If
        Next
        ' The total is added as a plain string array, so it appears after all existing nodes.
        tl.Nodes.Add(param)
    End Sub

    ''' <summary>
    ''' 指定的arrCharacter中是否包含名称为characterName的ReportCharacter对象
    ''' </summary>
    ''' <param name="characterName">特征名称</param>
    ''' <param name="arrCharacter">特征集</param>
    ''' <returns></returns>
    Private Function IsCharacterArraylistContainCharacter(ByVal characterName As String, ByVal arrCharacter As ArrayList) As Boolean
        ' A blank name, a null list or an empty list returns false. Otherwise it returns true only
        ' on an exact name match.
        If String.IsNullOrWhiteSpace(characterName) OrElse arrCharacter Is Nothing OrElse arrCharacter.Count = 0 Then
            Return False
        End If

        For Each character As ReportCharacter In arrCharacter
            If character.characterName = characterName Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' 过滤数据。
    ''' 如果isFilter的值为1，则执行过滤操作。
    ''' </summary>
    ''' <param name="colCountItem">计算项目集，不采取ArrayList或dataRowList的原因是：可能without count item，导致计算项目集为空</param>
    ''' <param name="classname">构件类型</param>
    ''' <param name="dicCharacter">特征集字典</param>
    ''' <param name="dt">dataTable</param>
    Private Sub ApplyFilter(ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal classname As String, ByVal dicCharacter As Dictionary(Of String, ArrayList), ByRef dt As DataTable)
        ' Removes rows that fail the filter set on any character with isFilter = 1. Characters
        ' that are count items, and characters whose column is absent, are skipped. Nothing is
        ' done for a missing class, a null or empty class name, an empty dictionary, or a null or
        ' empty table.
        If classname Is Nothing OrElse classname.Length = 0 OrElse dicCharacter Is Nothing OrElse dicCharacter.Count = 0 OrElse dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Exit Sub
        End If
        If dicCharacter.ContainsKey(classname) Then
            Dim arrCharacter As ArrayList = dicCharacter(classname)
            ' Rows to remove are collected first, because removing rows during a For Each over the
            ' same Rows collection throws. The dictionary keeps a row that fails two filters from
            ' being removed twice.
            Dim dicDatarow As New Dictionary(Of DataRow, DataRow)
            For Each character As ReportCharacter In arrCharacter
                If colCountItem.Contains(character.characterName) Then
                    Continue For
                End If
                '坡度特征值多个处理
                If character.isFilter = 1 Then  '如果需要过滤
                    If Not dt.Columns.Contains(character.characterName) Then  '如果datatable中不存在该特征列，则跳转到下一个循环
                        Continue For
                    End If
                    ' Both filterSymbol and filterValue must be set; otherwise this character does
                    ' not filter.
                    Dim symbol As String = character.filterSymbol
                    Dim content As String = character.filterValue
                    If symbol Is Nothing OrElse symbol.Length = 0 OrElse content Is Nothing Then
                        Continue For
                    End If
                    '遍历dataTable，将筛选的数据存放到dataList中
                    For Each rowThis As DataRow In dt.Rows
                        If rowThis(character.characterName) Is Nothing OrElse IsDBNull(rowThis(character.characterName)) Then
                            Continue For
                        Else
                            Dim bl As Boolean = False
                            Select Case symbol
                                ' Each case sets bl when the row fails the condition. Example:
                                ' with ">" and 3, a value of 2 is removed and 5 is kept. For the
                                ' numeric operators, a non-numeric cell or filter value leaves the
                                ' row in place.
                                Case ">"
                                    If content.Length > 0 AndAlso IsNumeric(content) Then
                                        If CStr(rowThis(character.characterName)).Length > 0 AndAlso IsNumeric(rowThis(character.characterName)) Then
                                            If CDbl(rowThis(character.characterName)) <= CDbl(content) Then
                                                bl = True
                                            End If
                                        End If
                                    End If
                                Case "<="
                                    If content.Length > 0 AndAlso IsNumeric(content) Then
                                        If CStr(rowThis(character.characterName)).Length > 0 AndAlso IsNumeric(rowThis(character.characterName)) Then
                                            If CDbl(rowThis(character.characterName)) > CDbl(content) Then
                                                bl = True
                                            End If
                                        End If
                                    End If
                                ' "=" and "<>" compare as text, so "3" and "3.0" count as
                                ' different values.
                                Case "="
                                    If rowThis(character.characterName) <> content Then
                                        bl = True
                                    End If
                                Case "<>"
                                    If rowThis(character.characterName) = content Then
                                        bl = True
                                    End If
                                Case ">="
                                    If content.Length > 0 AndAlso IsNumeric(content) Then
                                        If CStr(rowThis(character.characterName)).Length > 0 AndAlso IsNumeric(rowThis(character.characterName)) Then
                                            If CDbl(rowThis(character.characterName)) < CDbl(content) Then
                                                bl = True
                                            End If
                                        End If
                                    End If
                                Case "<"
                                    If content.Length > 0 AndAlso IsNumeric(content) Then
                                        If CStr(rowThis(character.characterName)).Length > 0 AndAlso IsNumeric(rowThis(character.characterName)) Then
                                            If CDbl(rowThis(character.characterName)) >= CDbl(content) Then
                                                bl = True
                                            End If
                                        End If
                                    End If
                            End Select
                            If bl Then
                                If Not dicDatarow.ContainsKey(rowThis) Then
                                    dicDatarow.Add(rowThis, rowThis)
                                End If
                            End If

                        End If
                    Next

                End If
            Next

            ' Rows are removed only after every character has been checked.
            If dicDatarow.Count > 0 Then
                For Each rowF As DataRow In dicDatarow.Values
                    dt.Rows.Remove(rowF)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' 替换参数。
    ''' </summary>
    Private Sub ReplaceParameter(ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal classname As String, ByVal dicCharacter As Dictionary(Of String, ArrayList), ByRef dt As DataTable)
        ' For characters with isParameter = 1, each numeric cell is replaced by the first rule it
        ' satisfies. Count-item characters and missing columns are skipped.
        If classname Is Nothing OrElse classname.Length = 0 OrElse dicCharacter Is Nothing OrElse dicCharacter.Count = 0 OrElse dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Exit Sub
        End If
        If dicCharacter.ContainsKey(classname) Then
            Dim arrCharacter As ArrayList = dicCharacter(classname)
            For Each character As ReportCharacter In arrCharacter
                If colCountItem.Contains(character.characterName) Then
                    Continue For
                Else
                    If Not dt.Columns.Contains(character.characterName) Then
                        Continue For
                    End If
                    If character.isParameter = 1 Then
                        Dim param As String = character.parameterValue
                        If param Is Nothing OrElse param.Length = 0 Then
                            Continue For
                        End If
                        ' Full-width commas are turned into "," before the split, and each entry
                        ' is trimmed.
                        param = param.Replace("，", ",")
                        ' Rules are separated by commas, with full-width commas accepted, and each
                        ' rule is trimmed. Example: ">10，<5" becomes ">10" and "<5".
                        Dim params As String() = param.Split(",").Select(Function(s) s.Trim()).ToArray()
                        If Not params Is Nothing AndAlso params.Length > 0 Then
                            For Each rowThis As DataRow In dt.Rows
                                If Not rowThis.Item(character.characterName) Is Nothing AndAlso Not IsDBNull(rowThis.Item(character.characterName)) Then
                                    If IsNumeric(rowThis.Item(character.characterName)) Then
                                        ' A 坡度 value of "0" keeps its raw value instead of being
                                        ' put into a range.
                                        If character.characterName = "坡度" AndAlso rowThis.Item(character.characterName) = "0" Then
                                            Continue For
                                        End If
                                        ' Once a rule matches, the cell holds the rule text, which
                                        ' is no longer numeric, so later rules leave it alone.
                                        ' Example: 12 becomes ">10", 3 becomes "<5", and 7 stays
                                        ' 7.
                                        For Each p As String In params
                                            If IsNumeric(rowThis.Item(character.characterName)) Then
                                                ' The first character of a rule is the operator, and
                                                ' only >, = and < are recognised. The rest is read
                                                ' as the number to compare against.
                                                Dim symbol As String = p.Substring(0, 1)
                                                Dim content As String = p.Substring(1)
                                                Select Case symbol
                                                    Case ">"
                                                        If CDbl(rowThis.Item(character.characterName)) > CDbl(content) Then
                                                            rowThis.Item(character.characterName) = p
                                                        End If
                                                    Case "="
                                                        If CDbl(rowThis.Item(character.characterName)) = CDbl(content) Then
                                                            rowThis.Item(character.characterName) = p
                                                        End If
                                                    Case "<"
                                                        If CDbl(rowThis.Item(character.characterName)) < CDbl(content) Then
                                                            rowThis.Item(character.characterName) = p
                                                        End If
                                                End Select
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 基于同一构件，不同计算项目，输出为一条数据
    ''' </summary>
    Private Sub UnionSameFormula(ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal classname As String, ByVal dicCharacter As Dictionary(Of String, ArrayList), ByRef dt As DataTable)
        ' Merges consecutive rows whose non-count columns all match, summing their count items,
        ' and rebuilds the table from the merged rows. It acts only when the class's first
        ' character has isUnion = 1.
        If classname Is Nothing OrElse classname.Length = 0 OrElse dicCharacter Is Nothing OrElse dicCharacter.Count = 0 OrElse dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Exit Sub
        End If
        If dicCharacter.ContainsKey(classname) Then
            Dim arrCharacter As ArrayList = dicCharacter(classname)
            Dim bl As Boolean = IIf(CType(arrCharacter(0), ReportCharacter).isUnion = 1, True, False)
            If bl Then
                Dim colDelete As New Microsoft.VisualBasic.Collection
                Dim formerDetailObj As String() = Nothing
                '循环遍历dt中的dataRow，在遍历过程中改变dt的值，基于相同的dataRow不执行逻辑，对比dt中含有dataList的数量，基于数量对dt进行item值得修改，
                For Each rowThis As DataRow In dt.Rows
                    ' formerDetailObj holds the current run as strings, one entry per column.
                    If formerDetailObj Is Nothing Then
                        formerDetailObj = New String(dt.Columns.Count - 1) {}
                        For i = 0 To dt.Columns.Count - 1
                            formerDetailObj(i) = CStr(rowThis.Item(i))
                        Next
                    Else
                        Dim flag As Boolean = True
                        For i = 0 To dt.Columns.Count - 1
                            ' Count-item columns are left out of the equality test, so rows that
                            ' differ only in amounts join the same run.
                            If colCountItem.Contains(dt.Columns(i).Caption) Then
                                Continue For
                            End If
                            If Not formerDetailObj(i) Is Nothing AndAlso Not rowThis(i) Is Nothing Then
                                If Not formerDetailObj(i) = rowThis(i) Then
                                    flag = False
                                    Exit For
                                End If
                            End If
                        Next
                        If flag Then
                            '求和
                            For i = 0 To dt.Columns.Count - 1
                                If Not colCountItem.Contains(dt.Columns(i).Caption) Then
                                    Continue For
                                End If
                                ' A matching row's count items are added to the run's stored
                                ' values.
                                formerDetailObj(i) = CDbl(formerDetailObj(i)) + rowThis(i)
                            Next
                        Else
                            Dim dr As DataRow = dt.NewRow()
                            For i = 0 To dt.Columns.Count - 1
                                dr.Item(i) = formerDetailObj(i)
                            Next
                            colDelete.Add(dr)
                            formerDetailObj = Nothing
                        End If
                    End If
                Next
                If Not formerDetailObj Is Nothing Then
                    Dim dr As DataRow = dt.NewRow()
                    For i = 0 To dt.Columns.Count - 1
                        dr.Item(i) = formerDetailObj(i)
                    Next
                    colDelete.Add(dr)
                    formerDetailObj = Nothing
                End If

                ' The table is emptied and refilled only if at least one merged row was produced.
                If colDelete.Count > 0 Then
                    dt.Rows.Clear()
                    For Each drM As DataRow In colDelete
                        dt.Rows.Add(drM)
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first character's totalMode for the class, or 0 when the class name is empty,
    ''' the dictionary is empty or the class is missing.
    ''' </summary>
    Private Function GetTotalMode(ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal classname As String, ByVal dicCharacter As Dictionary(Of String, ArrayList)) As Integer
        '默认为“0”
        Dim intTotal As Integer = 0
        If classname Is Nothing OrElse classname.Length = 0 OrElse dicCharacter Is Nothing OrElse dicCharacter.Count = 0 Then
            Return intTotal
        End If
        If dicCharacter.ContainsKey(classname) Then
            Dim arrCharacter As ArrayList = dicCharacter(classname)
            intTotal = CType(arrCharacter(0), ReportCharacter).totalMode
        End If
        Return intTotal
    End Function

    ''' <summary>
    ''' 获取特征集的统计方式
    ''' </summary>
    ''' <returns>特征集的统计方式属性</returns>
    Public Function GetTotalMode(ByVal dicCharacter As Dictionary(Of String, ArrayList)) As Integer
        '默认为“0”
        If dicCharacter Is Nothing OrElse dicCharacter.Count = 0 Then
            Return 0
        End If
        ' Takes the total mode from the first character of the first value in the dictionary's
        ' enumeration, whatever class that is; 0 when the dictionary is empty.
        Dim arrCharacter As ArrayList = dicCharacter.Values(0)
        Return CType(arrCharacter(0), ReportCharacter).totalMode
    End Function

    ''' <summary>
    ''' 基于特征，对数据进行汇总
    ''' </summary>
    Private Sub AddSumNodeByCharacter(ByRef tl As TreeList, ByVal colColumnHeader As Microsoft.VisualBasic.Collection, ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal dicCharacter As Dictionary(Of String, ArrayList), ByVal classname As String)
        ' Inserts subtotal rows into the bound grid between runs of consecutive rows that agree on
        ' every character marked isTotal = 1. Each subtotal holds the run's count-item sums, with
        ' a label in its first cell.
        If classname Is Nothing OrElse classname.Length = 0 OrElse dicCharacter Is Nothing OrElse dicCharacter.Count = 0 Then
            Exit Sub
        End If
        If dicCharacter.ContainsKey(classname) Then
            Dim arrCharacter As ArrayList = dicCharacter(classname)
            ' Only header columns that are characters with isTotal = 1 take part in the grouping.
            ' Count items are never grouping keys.
            Dim arrNeedSumCharacter As New ArrayList
            For Each column As String In colColumnHeader
                If colCountItem.Contains(column) Then
                    Continue For
                Else
                    For Each character As ReportCharacter In arrCharacter
                        If character.characterName = column Then
                            If character.isTotal = 1 Then
                                arrNeedSumCharacter.Add(character)
                            End If
                        End If
                    Next
                End If
            Next

            If Not arrNeedSumCharacter Is Nothing AndAlso arrNeedSumCharacter.Count > 0 Then
                arrNeedSumCharacter.Sort(New CharacterTotalOrder)
                Dim dicsum As New Dictionary(Of Integer, String())
                Dim intIndex As Integer = 0
                Dim defaultObj As String() = Nothing
                '将原始数据及合计项依次放到dicsum中
                For i = 0 To tl.Nodes.Count - 1
                    If defaultObj Is Nothing Then
                        intIndex += 1
                        defaultObj = New String(tl.Columns.Count - 1) {}
                        For j = 0 To tl.Columns.Count - 1
                            If tl.Nodes(i).Item(j) Is Nothing OrElse IsDBNull(tl.Nodes(i).Item(j)) OrElse String.IsNullOrWhiteSpace(tl.Nodes(i).Item(j)) Then
                                If colCountItem.Contains(tl.Columns(j).GetTextCaption) Then
                                    defaultObj(j) = 0
                                Else
                                    defaultObj(j) = ""
                                End If
                            Else
                                defaultObj(j) = CStr(tl.Nodes(i).Item(j))
                            End If
                        Next
                    Else
                        Dim flag As Boolean = True
                        For Each sumCharacter As ReportCharacter In arrNeedSumCharacter
                            ' If a grouping column is missing from the grid, the row counts as a
                            ' new run.
                            Dim characterIndex As Integer = GetColumnIndex(tl, sumCharacter.characterName)
                            If characterIndex = Integer.MaxValue Then
                                flag = False
                                Exit For
                            End If
                            ' The run's first-row value is compared with this row's value. Any
                            ' difference on any grouping column ends the run.
                            If defaultObj(characterIndex) Is Nothing OrElse defaultObj(characterIndex) <> tl.Nodes(i).Item(characterIndex) Then
                                flag = False
                                Exit For
                            End If
                        Next

                        If flag Then
                            '求和
                            For j = 0 To tl.Columns.Count - 1
                                If Not colCountItem.Contains(tl.Columns(j).GetTextCaption) Then
                                    Continue For
                                Else
                                    If Not defaultObj(j) Is Nothing AndAlso Not IsDBNull(defaultObj(j)) AndAlso IsNumeric(CStr(defaultObj(j))) Then
                                        If Not tl.Nodes(i).Item(j) Is Nothing AndAlso Not IsDBNull(tl.Nodes(i).Item(j)) AndAlso IsNumeric(tl.Nodes(i).Item(j)) Then
                                            defaultObj(j) = CDbl(defaultObj(j)) + CDbl(tl.Nodes(i).Item(j))
                                        End If
                                    End If
                                End If
                            Next
                        Else  '不相同
                            ' Closing a run stores its sums under the current index and starts a
                            ' new run from this row. The index advances once for the subtotal slot
                            ' and once more for the row itself below.
                            If Not dicsum.ContainsKey(intIndex) Then  '字典中不包含key值
                                dicsum.Add(intIndex, defaultObj)
                                intIndex += 1
                                defaultObj = New String(tl.Columns.Count - 1) {}
                                For j = 0 To tl.Columns.Count - 1
                                    '如果 treelist.nodes(i).item(j)为空或者为空字符串
                                    If tl.Nodes(i).Item(j) Is Nothing OrElse IsDBNull(tl.Nodes(i).Item(j)) OrElse String.IsNullOrWhiteSpace(tl.Nodes(i).Item(j)) Then
                                        '如果 colcountItem中包含计算项目，那么  defaultobj(j)=0
                                        If colCountItem.Contains(tl.Columns(j).GetTextCaption) Then
                                            defaultObj(j) = 0
                                            '如果colcountItem中不包含计算项目，那么  defaultobj(j)=“空字符串”
                                        Else
                                            defaultObj(j) = ""
                                        End If
                                    Else
                                        '如果treelist中 node(i).item(j)不为空，则将其值添加到defaultobj(j)
                                        defaultObj(j) = CStr(tl.Nodes(i).Item(j))
                                    End If
                                Next
                            End If
                        End If
                        intIndex += 1
                    End If
                Next

                ' The last run is stored after the loop, since no later row closes it.
                If Not dicsum.ContainsKey(intIndex) Then
                    If Not defaultObj Is Nothing Then
                        dicsum.Add(intIndex, defaultObj)
                    End If
                End If

                If dicsum.Count > 0 Then
                    Dim countIndex As Integer = 0
                    ' Example: rows A, A, B give keys 2 and 4. Inserting at 2 gives A, A,
                    ' subtotal, B, and inserting at 4 puts B's subtotal after B.
                    For Each key As Integer In dicsum.Keys
                        Dim vals As String() = dicsum(key)
                        Dim sumString As String = ""
                        For Each character As ReportCharacter In arrNeedSumCharacter
                            Dim characterIndex As Integer = GetColumnIndex(tl, character.characterName)
                            If characterIndex = Integer.MaxValue Then
                                Continue For
                            End If
                            sumString += vals(characterIndex) & ", "
                        Next

                        ' The label lists the grouping values separated by ", ". Example: 1F and
                        ' C30 with two rows give "小计：  1F, C30,个数： 2", where the trailing space is
                        ' cut but the final comma stays.
                        If sumString.Length > 0 AndAlso sumString.EndsWith(", ") Then
                            sumString = "小计：  " & sumString.Substring(0, sumString.Length - 1)
                            Dim count As Integer = 0
                            ' The first run's row count is its key; later counts are the gap
                            ' between consecutive keys minus the subtotal slot. Example: keys 2
                            ' and 4 give counts 2 and 1.
                            If countIndex = 0 Then
                                count += key.ToString
                            Else
                                count = dicsum.Keys(countIndex) - dicsum.Keys(countIndex - 1) - 1
                            End If
                            sumString += "个数： " & count.ToString
                            '将小计内容存储到0索引位
                            vals(0) = CStr(sumString)
                            countIndex += 1
                        End If


                        For j = 0 To tl.Columns.Count - 1
                            ' Blank non-count cells become "". Blank count-item cells are left as
                            ' they are.
                            If vals(j) Is Nothing OrElse IsDBNull(vals(j)) OrElse String.IsNullOrWhiteSpace(vals(j)) Then
                                If Not colCountItem.Contains(tl.Columns(j).GetTextCaption) Then
                                    vals(j) = ""
                                End If
                            End If
                        Next
                        Dim n As TreeListNode = tl.Nodes.Add(vals)
                        ' Each subtotal is appended and then moved to its computed position.
                        ' Because keys already include the earlier subtotal slots, handling them
                        ' in ascending order puts every subtotal right after its run.
                        tl.SetNodeIndex(n, key)

                    Next
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' 基于特征，对树控件treeList中的数据进行汇总，先获取需要添加的总计节点，再根据总计节点的个数，分为单参数汇总和多参数汇总两种汇总方式。
    ''' </summary>
    ''' <param name="tlSource">名称为treeList的treeList原始控件，其值将在函数内部复制给treeList的新控件。</param>
    ''' <param name="colColumnHeader">列头集，功能获取所需要添加的总计节点，避免对控件中不存在的数据列进行汇总操作（不存在基于《计算项目也是特征》的情况）</param>
    ''' <param name="colCountItem">计算项目集，基于计算项目的特点，添加总计节点时，对相应数据列进行求和操作，并且同一父节点所有的计算项目数据列的总和会转换成字符串添加到同一行的次级节点中，目地是（合并计算项目组排列）</param>
    ''' <param name="dicCharacter">特征集字典集，提取出特征集，再从这些特征的数据列中，获取需要添加总计节点的相关信息</param>
    ''' <param name="classname">构件类型，因为特征集字典集中的Key是构件类型。</param>
    Private Sub AddSumNodeByCharacter(ByRef tlSource As TreeList, ByVal colColumnHeader As Microsoft.VisualBasic.Collection, ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal dicCharacter As Dictionary(Of String, ArrayList), ByVal classname As String, ByVal isSingleParam As Boolean)
        ' Rebuilds the grid with subtotals for the single- and multi-parameter modes. Rows are
        ' split into runs on the first grouping character, and each run is followed by its
        ' subtotal rows. The caller ensures the grid has at least one node.
        If classname Is Nothing OrElse classname.Length = 0 OrElse dicCharacter Is Nothing OrElse dicCharacter.Count = 0 Then
            Exit Sub
        End If
        If dicCharacter.ContainsKey(classname) Then
            '获取所需要添加总计节点的集
            Dim arrNeedSumCharacter As ArrayList = GetNeedSumCharacter(colColumnHeader, colCountItem, dicCharacter, classname)


            '如果需求集不为空且需求集中含有item，就对需求集的item进行排序
            If Not arrNeedSumCharacter Is Nothing AndAlso arrNeedSumCharacter.Count > 0 Then
                arrNeedSumCharacter.Sort(New CharacterTotalOrder)

                '新创建一个treelist，将原始treelist中的列添加到新treelist中，并不包含原始treelist中的行
                Dim tlNew As New TreeList
                ' A scratch TreeList with the same captions receives the rows and subtotals. The
                ' data-bound grid cannot take extra rows directly, so its contents are copied back
                ' at the end.
                For index1 As Integer = 0 To tlSource.Columns.Count - 1
                    Dim c As New TreeListColumn
                    c.Caption = tlSource.Columns(index1).GetTextCaption
                    tlNew.Columns.Add(c)
                Next


                ' Runs are split on the first character after sorting with CharacterTotalOrder.
                ' The subtotal routines then look at the other grouping characters within each
                ' run.
                Dim firstCharacter As ReportCharacter = arrNeedSumCharacter(0)

                Dim characterIndex As Integer = GetColumnIndex(tlSource, firstCharacter.characterName)
                Dim characterValue As String = CStr(tlSource.Nodes(0).Item(characterIndex))
                Dim classStartNodeIndex As Integer = 0
                If Not characterIndex = Integer.MaxValue Then
                    If characterValue Is Nothing Then
                        '不处理
                    Else
                        ' Each row is copied into the scratch list. When the value changes, the
                        ' previous run (classStartNodeIndex to index - 1) gets its subtotals
                        ' before the new run starts.
                        For index As Integer = 0 To tlSource.Nodes.Count - 1
                            Dim characterValue1 As String = CStr(tlSource.Nodes(index).Item(characterIndex))

                            '如果是同一构件类型
                            If characterValue1 = characterValue Then
                                '新建节点并添加到新添加的control中
                                AddCharacterNode(tlSource, colCountItem, index, tlNew)
                            Else
                                ' Single-parameter mode adds one subtotal per distinct value of
                                ' each grouping character. Multi-parameter mode adds one per
                                ' distinct combination of the first i+1 characters.
                                If isSingleParam Then
                                    AddSingleCharacterSumNodes(tlSource, colCountItem, arrNeedSumCharacter, index - 1, classStartNodeIndex, tlNew)
                                Else
                                    AddMultipleCharacterSumNodes(tlSource, colCountItem, arrNeedSumCharacter, index - 1, classStartNodeIndex, tlNew)
                                End If
                                characterValue = characterValue1
                                classStartNodeIndex = index
                                AddCharacterNode(tlSource, colCountItem, index, tlNew)
                            End If
                        Next
                        ' The last run has no following change to close it, so its subtotals are
                        ' added after the loop.
                        If isSingleParam Then
                            AddSingleCharacterSumNodes(tlSource, colCountItem, arrNeedSumCharacter, tlSource.Nodes.Count - 1, classStartNodeIndex, tlNew)
                        Else
                            AddMultipleCharacterSumNodes(tlSource, colCountItem, arrNeedSumCharacter, tlSource.Nodes.Count - 1, classStartNodeIndex, tlNew)
                        End If
                    End If

                End If

                ' The bound rows are replaced by plain string rows copied from the scratch list,
                ' so the grid now holds data rows and subtotal rows in order.
                tlSource.Nodes.Clear()
                For Each n As TreeListNode In tlNew.Nodes
                    Dim m(0 To tlSource.Columns.Count - 1) As String
                    For index1 As Integer = 0 To tlSource.Columns.Count - 1
                        m(index1) = CStr(n.Item(index1))
                    Next
                    tlSource.Nodes.Add(m)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' 获取需要按照特征汇总的所有特征对象集。
    ''' 原则：
    '''       （1）过滤掉不在控件的显示列中的特征；
    '''       （2）过滤掉不需要添加总计节点的特征；
    ''' </summary>
    ''' <param name="colColumnHeader">显示列列头集</param>
    ''' <param name="colCountItem">计算项目集，因为计算项目仅按照同一行的原则进行处理，没有扩展到基于数据列的处理层面</param>
    ''' <param name="dicCharacter">特征集字典集</param>
    ''' <param name="classname">构件名，特征集存储于字典集中，key是classname</param>
    ''' <returns>所有特征对象集</returns>
    Private Function GetNeedSumCharacter(ByVal colColumnHeader As Microsoft.VisualBasic.Collection, ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal dicCharacter As Dictionary(Of String, ArrayList), ByVal classname As String) As ArrayList
        ' Picks the characters with isTotal = 1 that appear in the header and are not count items,
        ' keeping header order. The class must be a key of dicCharacter.
        Dim arrCharacter As ArrayList = dicCharacter(classname)
        Dim arrNeedSumCharacterObj As New ArrayList

        '循环 遍历 treeList中的所有显示列
        For Each columnHeader As String In colColumnHeader
            '过滤掉在 计算项目集中 的显示列，其原因是：仅仅遍历特征列
            If colCountItem.Contains(columnHeader) Then
                Continue For
            Else
                '循环遍历arrayList，如果列头==特征集的name
                For Each character As ReportCharacter In arrCharacter
                    If character.characterName = columnHeader Then
                        '如果特征集的total为1，则将特征集添加到需求集
                        If character.isTotal = 1 Then
                            arrNeedSumCharacterObj.Add(character)
                        End If
                    End If
                Next
            End If
        Next

        Return arrNeedSumCharacterObj
    End Function

    ''' <summary>
    ''' 按照treenode在控件treelist中的索引，获取相应数据列的数据，并将这些数据放到数据集中，如果不存在值，就将colCountItem中含有的item设置为“0”，不含有的设置为“空字符串”，并将其添加到目标控件。
    ''' </summary>
    ''' <param name="tlSource">树控件</param>
    ''' <param name="colCountItem">计算项目集</param>
    ''' <param name="nodeIndex">节点所在treeList中的索引</param>
    Private Sub AddCharacterNode(ByVal tlSource As TreeList, ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal nodeIndex As Integer, ByRef tlDest As TreeList)
        ' Copies one source row into the destination as strings. A null cell becomes 0 in
        ' count-item columns and "" elsewhere.
        Dim detailObj As String() = New String(tlSource.Columns.Count - 1) {}

        '遍历控件中所有数据列
        For index As Integer = 0 To tlSource.Columns.Count - 1
            If Not tlSource.Nodes(nodeIndex).Item(index) Is Nothing AndAlso Not IsDBNull(tlSource.Nodes(nodeIndex).Item(index)) Then
                detailObj(index) = CStr(tlSource.Nodes(nodeIndex).Item(index))
            Else
                If colCountItem.Contains(tlSource.Columns(index).GetTextCaption) Then
                    detailObj(index) = 0
                Else
                    detailObj(index) = ""
                End If
            End If
        Next
        tlDest.Nodes.Add(detailObj)
    End Sub

    ''' <summary>
    ''' 添加单参数汇总的所有相关小计、总计等节点
    ''' </summary>
    ''' <param name="tlSource">原始treelist控件，不包含小计、总计节点</param>
    ''' <param name="colCountItem">计算项目集</param>
    ''' <param name="arrNeedSumItem">需要添加小计、总计等的特征项所构成的集（执行到函数内部时，不为空且count>0）</param>
    ''' <param name="nodeIndex">结束的节点索引</param>
    ''' <param name="sumStartIndex">开始的节点索引</param>
    ''' <param name="tlDest">目标treelist控件</param>
    Private Sub AddSingleCharacterSumNodes(ByVal tlSource As TreeList, ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal arrNeedSumItem As ArrayList, ByVal nodeIndex As Integer, ByVal sumStartIndex As Integer, ByRef tlDest As TreeList)
        ' Characters are handled from last to first. For each one, every distinct value in the run
        ' produces a subtotal of the rows carrying it.
        For i As Integer = arrNeedSumItem.Count - 1 To 0 Step -1
            Dim characterIndex As Integer = GetColumnIndex(tlSource, CType(arrNeedSumItem(i), ReportCharacter).characterName)
            Dim characterValue As String = CStr(tlSource.Nodes(nodeIndex).Item(characterIndex))

            Dim arrCharacterValue As New ArrayList
            ' The run is scanned backwards, so subtotals appear in order of each value's last
            ' occurrence. Example: values C30, C35, C30 produce the C30 subtotal first, then C35.
            For j = nodeIndex To sumStartIndex Step -1
                characterValue = CStr(tlSource.Nodes(j).Item(characterIndex))
                If characterValue Is Nothing OrElse arrCharacterValue.Contains(characterValue) Then
                    Continue For
                Else
                    arrCharacterValue.Add(characterValue)
                    Dim detailsum As String() = New String(tlSource.Columns.Count - 1) {}
                    Dim count As Integer = 0
                    ' For one value, count-item columns are summed over the run's matching rows
                    ' and all other columns are blanked. Example: C30 rows with 体积 1 and 3 give 4
                    ' and a count of 2.
                    For k = nodeIndex To sumStartIndex Step -1
                        Dim v1 As String = CStr(tlSource.Nodes(k).Item(characterIndex))
                        If v1 = characterValue Then
                            For m = 0 To tlSource.Columns.Count - 1
                                If colCountItem.Contains(tlSource.Columns(m).GetTextCaption) Then
                                    If detailsum(m) Is Nothing Then
                                        detailsum(m) = CDbl(tlSource.Nodes(k).Item(m))
                                    Else
                                        detailsum(m) = CDbl(detailsum(m)) + CDbl(tlSource.Nodes(k).Item(m))
                                    End If
                                Else
                                    detailsum(m) = ""
                                End If
                            Next
                            count += 1
                        End If
                    Next
                    ' The label overwrites the first column, even when that column is a count
                    ' item. Example: "小计： C30  个数：2".
                    detailsum(0) = "小计： " & CStr(characterValue) & "  个数：" & count.ToString
                    tlDest.Nodes.Add(detailsum)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' 添加多参数汇总的所有相关小计、总计等节点
    ''' </summary>
    ''' <param name="tlSource">原始treelist控件，不包含小计、总计节点</param>
    ''' <param name="colCountItem">计算项目集</param>
    ''' <param name="arrNeedSumItem">需要添加小计、总计等的特征项所构成的集（执行到函数内部时，不为空且count>0）</param>
    ''' <param name="nodeIndex">结束的节点索引</param>
    ''' <param name="sumStartIndex">开始的节点索引</param>
    ''' <param name="tlDest">目标treelist控件</param>
    Private Sub AddMultipleCharacterSumNodes(ByVal tlSource As TreeList, ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal arrNeedSumItem As ArrayList, ByVal nodeIndex As Integer, ByVal sumStartIndex As Integer, ByRef tlDest As TreeList)
        ' Characters are taken from the last to the first. At level i, rows are grouped by the
        ' combination of characters 0..i, so finer subtotals come out before coarser ones.
        For i As Integer = arrNeedSumItem.Count - 1 To 0 Step -1
            Dim characterIndex As Integer = GetColumnIndex(tlSource, CType(arrNeedSumItem(i), ReportCharacter).characterName)

            Dim detailObj As String() = New String(tlSource.Columns.Count - 1) {}
            '获取指定节点上的其在treelist中的值
            GetNodeData(tlSource, colCountItem, nodeIndex, detailObj)


            ' GetNodeData refills detailObj for every scanned row, so detailObj always holds the
            ' row currently being compared.
            Dim arrCharacterValue As New ArrayList
            For j = nodeIndex To sumStartIndex Step -1
                GetNodeData(tlSource, colCountItem, j, detailObj)

                ' The collection is keyed by each compared column index as text;
                ' IsTwoNodeDataEqual checks those keys. Items are added from character i down to
                ' 0.
                Dim singleBackCompareColIndex As New Microsoft.VisualBasic.Collection
                For m As Integer = i To 0 Step -1
                    singleBackCompareColIndex.Add(GetColumnIndex(tlSource, CType(arrNeedSumItem(m), ReportCharacter).characterName), CStr(GetColumnIndex(tlSource, CType(arrNeedSumItem(m), ReportCharacter).characterName)))
                Next

                ' The combination key joins the compared values with no separator, and a blank
                ' value becomes "#". Example: 1F and C30 give "1FC30".
                Dim compareCharacterValue As String = ""
                For Each Key As Object In singleBackCompareColIndex
                    If tlSource.Nodes(j).Item(Key) Is Nothing OrElse IsDBNull(tlSource.Nodes(j).Item(Key)) OrElse String.IsNullOrWhiteSpace(tlSource.Nodes(j).Item(Key)) Then
                        compareCharacterValue += "#"
                    Else
                        compareCharacterValue += CStr(tlSource.Nodes(j).Item(Key))
                    End If
                Next

                If detailObj Is Nothing OrElse arrCharacterValue.Contains(compareCharacterValue) Then
                    Continue For
                Else
                    arrCharacterValue.Add(compareCharacterValue)
                    Dim detailsum As String() = New String(tlSource.Columns.Count - 1) {}
                    Dim count As Integer = 0
                    Dim characterText As String = ""
                    '获取指定节点上的其相同节点的行索引，获取行索引之后，再获取对应的值，获取对应的值之后，最后将值赋值给detailsum
                    For k = nodeIndex To sumStartIndex Step -1
                        ' Every row of the run is compared with the current row on the selected
                        ' columns only. Matching rows add to the sums and to the count.
                        Dim formerDetailObj As String() = New String(tlSource.Columns.Count - 1) {}
                        GetNodeData(tlSource, colCountItem, k, formerDetailObj)

                        If IsTwoNodeDataEqual(detailObj, formerDetailObj, singleBackCompareColIndex) Then
                            For m = 0 To tlSource.Columns.Count - 1
                                If colCountItem.Contains(tlSource.Columns(m).GetTextCaption) Then
                                    If detailsum(m) Is Nothing Then
                                        detailsum(m) = CDbl(tlSource.Nodes(k).Item(m))
                                    Else
                                        detailsum(m) = CDbl(detailsum(m)) + CDbl(tlSource.Nodes(k).Item(m))
                                    End If
                                Else
                                    detailsum(m) = ""
                                End If
                            Next
                            count += 1
                            ' The label text is built from the first matching row, listing
                            ' characters 0..i in order, each followed by a space. Example: "1F C30
                            ' ".
                            If characterText = "" Then
                                For n As Integer = singleBackCompareColIndex.Count To 1 Step -1
                                    If tlSource.Nodes(k).Item(singleBackCompareColIndex(n)) Is Nothing OrElse IsDBNull(tlSource.Nodes(k).Item(singleBackCompareColIndex(n))) Then
                                        Continue For
                                    Else
                                        characterText += tlSource.Nodes(k).Item(singleBackCompareColIndex(n)) + " "
                                    End If
                                Next
                            End If
                        End If
                    Next
                    ' Example: two rows 1F/C30 give "小计： 1F C30   个数：2" at level 1, and "小计： 1F
                    ' 个数：3" at level 0 when a 1F/C35 row is also in the run.
                    detailsum(0) = "小计： " & characterText & "  个数：" & count.ToString
                    tlDest.Nodes.Add(detailsum)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' 获取指定节点的所有数据列的数据，如果不存在数据，就赋值为“空字符串”
    ''' </summary>
    ''' <param name="tlSource">treeList控件</param>
    ''' <param name="colCountItem">计算项目集</param>
    ''' <param name="nodeIndex">节点所在treelist控件中的索引</param>
    ''' <param name="formerDetailObj">节点数据集，需要注意乱重置</param>
    Private Sub GetNodeData(ByVal tlSource As TreeList, ByVal colCountItem As Microsoft.VisualBasic.Collection, ByVal nodeIndex As Integer, ByRef formerDetailObj As String())
        ' The array is allocated only when it is Nothing. An existing array is overwritten in
        ' place, so a caller that reuses one array loses its previous contents.
        If formerDetailObj Is Nothing Then
            formerDetailObj = New String(tlSource.Columns.Count - 1) {}
        End If
        '获取所有列上的值，并逐列赋值给formerDetailObj的相应索引位
        For j = 0 To tlSource.Columns.Count - 1
            If colCountItem.Contains(tlSource.Columns(j).GetTextCaption) Then
                If tlSource.Nodes(nodeIndex).Item(j) Is Nothing OrElse IsDBNull(tlSource.Nodes(nodeIndex).Item(j)) Then
                    formerDetailObj(j) = 0
                Else
                    formerDetailObj(j) = CStr(tlSource.Nodes(nodeIndex).Item(j))
                End If
            Else
                If tlSource.Nodes(nodeIndex).Item(j) Is Nothing OrElse IsDBNull(tlSource.Nodes(nodeIndex).Item(j)) Then
                    formerDetailObj(j) = ""
                Else
                    formerDetailObj(j) = CStr(tlSource.Nodes(nodeIndex).Item(j))
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' 根据提供的列集中各个列的对象，比较两个节点对象指定列的值是否相同
    ''' </summary>
    ''' <param name="nodeObj1">第一个节点的所有列的数据集</param>
    ''' <param name="nodeObj2">第二个节点的所有列的数据集</param>
    ''' <param name="colCompareColIndex">需要比较的列的集合</param>
    ''' <returns></returns>
    Private Function IsTwoNodeDataEqual(ByVal nodeObj1 As String(), ByVal nodeObj2 As String(), ByVal colCompareColIndex As Microsoft.VisualBasic.Collection) As Boolean
        ' Two arrays of different length, or a missing array, never compare equal.
        If nodeObj1 Is Nothing OrElse nodeObj2 Is Nothing OrElse Not nodeObj1.Length = nodeObj2.Length Then
            Return False
        Else
            For i = 0 To nodeObj1.Length - 1
                '仅仅遍历并比较colCompareColIndex中所含有的列，其余列的值在比较过程中没有意义
                If colCompareColIndex.Contains(CStr(i)) Then
                    ' Only positions whose index, as text, is a key of the collection are
                    ' compared. All other columns may differ freely.
                    If Not nodeObj1(i) = nodeObj2(i) Then
                        Return False
                    End If
                End If
            Next

            Return True
        End If
    End Function

    ''' <summary>
    ''' 在treeList控件中，根据特征名查找指定的列索引；如果没有找到，就返回int32类型的最大值
    ''' </summary>
    ''' <param name="tl">treelist控件</param>
    ''' <param name="characterName">特征名称</param>
    ''' <returns>列索引</returns>
    Private Function GetColumnIndex(ByVal tl As TreeList, ByVal characterName As String) As Integer
        ' Integer.MaxValue is the not-found value, and callers test for it. The first caption that
        ' matches exactly wins.
        Dim characterIndex As Integer = Integer.MaxValue  '默认为Integer类型的最大值
        For j As Integer = 0 To tl.Columns.Count - 1
            If tl.Columns(j).GetTextCaption = characterName Then
                characterIndex = j
                Exit For
            End If
        Next
        Return characterIndex
    End Function

    ''' <summary>
    ''' 设置treeList控件的相关属性，包括不可拖动、不可编辑等。
    ''' </summary>
    ''' <param name="tl">treelist控件</param>
    Private Sub SetTreelistProperty(ByVal tl As TreeList)
        ' Every column is made read-only and cannot be edited, moved or sorted, so the view cannot
        ' alter or reorder the subtotal layout. Headers and cells are centred.
        tl.OptionsBehavior.ReadOnly = True
        tl.Appearance.Caption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        tl.Appearance.Caption.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center


        For i As Integer = 0 To tl.Columns.Count - 1
            tl.Columns(i).OptionsColumn.ReadOnly = True
            tl.Columns(i).OptionsColumn.AllowEdit = False
            tl.Columns(i).OptionsColumn.AllowMove = False
            tl.Columns(i).OptionsColumn.AllowSort = False
            tl.Columns(i).AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            tl.Columns(i).AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center

            tl.Columns(i).AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            tl.Columns(i).AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Next
    End Sub

    ''' <summary>
    ''' 根据字段配置文件重新定义treelist控件的列的显示顺序
    ''' </summary>
    ''' <param name="fileType">配置文件名称</param>
    ''' <param name="tlData">treelist控件</param>
    Private Sub ResetTreelistColumnsIndex(ByVal fileType As String, ByRef tlData As TreeList)
        ' Each configured name sets the VisibleIndex of the first column with that caption. Names
        ' with no matching column are ignored, and an empty or failed configuration leaves the
        ' order unchanged.
        Dim dic As Dictionary(Of String, Integer) = GetXmlColumnsIndex(fileType)
        If dic Is Nothing OrElse dic.Count = 0 Then
            Exit Sub
        End If

        Dim cols As TreeListColumnCollection
        cols = tlData.Columns
        For Each p As String In dic.Keys
            For Each col As TreeListColumn In cols
                If col.GetTextCaption = p Then
                    col.VisibleIndex = dic(p)
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' 获取配置文件中各列的显示顺序
    ''' </summary>
    ''' <param name="fileType">阶段类型</param>
    ''' <returns></returns>
    Private Function GetXmlColumnsIndex(ByVal fileType As String) As Dictionary(Of String, Integer)
        Dim dicColumnsIndex As New Dictionary(Of String, Integer)
        Dim doc As New XmlDocument()
        ' The settings file is read from the PropertyConfig folder under RevitLib.Module1.SysPath.
        ' Any error during loading or parsing is swallowed, and whatever was collected up to that
        ' point is returned.
        Dim strPath As String = RevitLib.Module1.SysPath & "PropertyConfig\FurnitureReportColumnSetting.xml"
        Try
            Dim docLib As New ProjectXmlAndImge.docConfigLib
            doc = docLib.loadXml(strPath)
            Dim tagFurnitureTypes As XmlNodeList = doc.GetElementsByTagName("FurnitureType")
            For Each element2 As XmlElement In tagFurnitureTypes
                ' Only FurnitureType elements whose Name equals fileType are read. Each child
                ' supplies a column Name and an Index that must convert to an integer.
                If element2.GetAttribute("Name") = fileType Then
                    For Each element3 As XmlElement In element2.ChildNodes()
                        ' When a name repeats, the first Index listed wins.
                        If dicColumnsIndex.ContainsKey(element3.GetAttribute("Name")) Then
                            Continue For
                        Else
                            dicColumnsIndex.Add(element3.GetAttribute("Name"), CInt(element3.GetAttribute("Index")))
                        End If
                    Next
                End If
            Next
        Catch ex As Exception

        End Try
        Return dicColumnsIndex
    End Function

    ''' <summary>
    ''' 设置节点颜色为白色
    ''' </summary>
    ''' <param name="node"></param>
    Private Sub SetColor(ByVal node As TreeNode)

        ' Recursively whitens every descendant of the node; the node itself is whitened by the
        ' caller.
        If node.Nodes.Count = 0 Then
            Exit Sub
        Else
            For i As Integer = 0 To node.Nodes.Count - 1
                Dim tn As TreeNode
                tn = node.Nodes(i)
                tn.BackColor = Color.White
                If tn.Nodes.Count <> 0 Then
                    SetColor(tn)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 更新数据状态栏，即统计treelist中的数据，并显示到label中
    ''' </summary>
    ''' <param name="tv">特征分类树control</param>
    ''' <param name="dicCharacter">特征集字典集</param>
    ''' <param name="dicCountItem">计算项集字典集</param>
    ''' <param name="tlZdyhzb">treelist控件</param>
    ''' <param name="tlStatus">toolstripitem：label控件</param>
    Public Sub UpdateZdyhzbStatusData(ByVal tv As TreeView, ByVal dicCharacter As Dictionary(Of String, ArrayList), ByVal dicCountItem As Dictionary(Of String, ArrayList), ByRef tlZdyhzb As TreeList, ByRef tlStatus As System.Windows.Forms.ToolStripLabel)
        ' Works only when a node at level 1 is selected, the same level the binding treats as a
        ' class. Other selections leave the label unchanged.
        If tv.SelectedNode Is Nothing OrElse Not tv.SelectedNode.Level = 1 Then  '如果所选节点为空，不是一级节点，则跳转执行
            Exit Sub
        End If
        Dim classname As String = tv.SelectedNode.Text
        If Not dicCharacter.ContainsKey(classname) Then
            Exit Sub
        End If

        Dim arrCharacter As ArrayList = dicCharacter(classname)
        ' The class's character list is sorted in place with CharacterOrder, so the order stored
        ' in the dictionary changes as well.
        arrCharacter.Sort(New CharacterOrder)
        Dim arrCountItem As ArrayList = Nothing
        ' A class with no count items is allowed here; TryGetValue leaves the list Nothing rather
        ' than throwing.
        dicCountItem.TryGetValue(classname, arrCountItem)

        Dim colColumnHeader As Microsoft.VisualBasic.Collection = TransformCharacterArraylistToCollection(arrCharacter)
        Dim colCountItem As Microsoft.VisualBasic.Collection = TransformCountItemArraylistToCollection(arrCountItem)

        Dim str As String = ""
        For Each treeColumn As TreeListColumn In tlZdyhzb.Columns
            ' Character columns and hidden columns, such as 图形定位id, are skipped. Every other
            ' visible column whose cells are numeric is totalled over the visible data rows.
            If colColumnHeader.Contains(treeColumn.GetTextCaption) Then
                Continue For
            Else
                If Not treeColumn.Visible Then
                    Continue For
                End If
                Dim numberCount As Double = 0
                For Each tlNode As TreeListNode In tlZdyhzb.Nodes
                    ' Non-numeric cells, and rows labelled 小计 or 总计, are left out so subtotals are
                    ' not counted twice.
                    If tlNode.Item(treeColumn.GetTextCaption) Is Nothing OrElse IsDBNull(tlNode.Item(treeColumn.GetTextCaption)) OrElse Not IsNumeric(tlNode.Item(treeColumn.GetTextCaption)) Then
                        Continue For
                    Else
                        If tlNode.Item(0) IsNot Nothing AndAlso Not IsDBNull(tlNode.Item(0)) Then
                            If CStr(tlNode.Item(0)).Contains("总计") OrElse CStr(tlNode.Item(0)).Contains("小计") Then
                                Continue For
                            End If
                        End If
                        If tlNode.Visible Then
                            numberCount += CDbl(tlNode.Item(treeColumn.GetTextCaption))
                        End If
                    End If
                Next
                ' Only positive totals are shown, each as the caption in 【】 with three decimals.
                ' Example: 12.5 gives "【体积】12.500".
                If numberCount > 0 Then
                    str = str & "【" & treeColumn.GetTextCaption & "】" & numberCount.ToString("f3") & "  "
                End If
            End If
        Next

        tlStatus.Text = str
    End Sub


    ''' <summary>
    ''' 获取自定义汇总表数据集，用于解决特征与计算项目同名时，一个计算项目全部统计到了特征里面的问题。
    ''' </summary>
    ''' <param name="dicCharacter">特征字典集</param>
    ''' <param name="colColumnHeader">列标题集</param>
    ''' <param name="colCountItem">计算项目集</param>
    ''' <param name="classname">构件类型</param>
    ''' <param name="isQDRule">是否清单匹配 true：是 false：否</param>
    ''' <returns></returns>
    Public Function GetZdyhzDatatable_UninoCountItem(ByVal dicCharacter As Dictionary(Of String, ArrayList), ByVal colColumnHeader As Microsoft.VisualBasic.Collection, ByVal colCountItem As Microsoft.VisualBasic.Collection,
                                      ByVal classname As String, isQDRule As Boolean) As DataTable


        ' Queries only the database through g_db. This variant splits 特征 on "," into name:value
        ' pairs instead of "∑" and "∈", does not round, and then merges rows by id like the
        ' others.
        Dim ds As DataSet = Nothing
        Dim dtSource As DataTable = Nothing
        Dim strSql As String = ""
        Dim quote As String = """"
        If isQDRule = True Then
            strSql = "select b.countitem as " & quote & "计算项目" & quote & ",a.floorfrom as " & quote &
                                                       "楼层归属" & quote & ",a.name as " & quote & "构件名称" & quote & ",a.TQD as " & quote & "砼强度" & quote & ",a.characteristics as " & quote & "特征" & quote & ",a.result as " & quote & "计算结果" & quote & ",a.fid as " & quote & "构件id" & quote &
                                                       " from ins_compute_zdy_qd_result As a , sys_cpt_zdy_detail_qd As b Where a.pid = b.id and a.cptclass = '" & Replace(classname, "'", "''") & "'"
        Else
            strSql = "select b.countitem as " & quote & "计算项目" & quote & ",a.floorfrom as " & quote &
                                                       "楼层归属" & quote & ",a.name as " & quote & "构件名称" & quote & ",a.TQD as " & quote & "砼强度" & quote & ",a.characteristics as " & quote & "特征" & quote & ",a.result as " & quote & "计算结果" & quote & ",a.fid as " & quote & "构件id" & quote &
                                                       " from ins_compute_zdy_result As a , sys_cpt_zdy_detail As b Where a.pid = b.id and a.cptclass = '" & Replace(classname, "'", "''") & "'"
        End If

        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, ds, "") = False Then
            Return Nothing
        End If
        dtSource = ds.Tables(0)


        '需要将每行以逗号分割字符串
        Dim dtReturn As New DataTable
        '初始化dt 的列
        For i As Integer = 0 To dtSource.Columns.Count - 1
            If dtSource.Columns(i).ColumnName = "特征" Then
                Continue For
            End If
            dtReturn.Columns.Add(dtSource.Columns(i).ColumnName, GetType(String))
        Next

        '循环添加列标题，如果列标题已经存在，则不再添加
        Dim tempColumn As New Microsoft.VisualBasic.Collection
        For Each dr As DataRow In dtSource.Rows
            Dim tz As String = dr("特征")
            If Not IsDBNull(tz) AndAlso Not String.IsNullOrWhiteSpace(tz) Then
                ' Example: "材质:C30,坡度:0.5" adds columns 材质 and 坡度; a piece without ":" adds none.
                Dim tzArr As String() = tz.Split(",")
                If tzArr.Length <> 0 Then
                    For Each temp As String In tzArr
                        If Not IsDBNull(temp) AndAlso Not String.IsNullOrWhiteSpace(temp) Then
                            If temp.Contains(":") Then
                                Dim strFrontColumn As String = temp.Substring(0, temp.IndexOf(":"))
                                If Not tempColumn.Contains(strFrontColumn) Then
                                    dtReturn.Columns.Add(strFrontColumn, GetType(String))
                                    tempColumn.Add(strFrontColumn, strFrontColumn)
                                End If
                            End If
                        End If
                    Next
                End If
            End If


            Dim ggg As String = dr("计算项目")
            If Not IsDBNull(ggg) AndAlso Not String.IsNullOrWhiteSpace(ggg) Then
                If Not tempColumn.Contains(ggg) Then
                    dtReturn.Columns.Add(ggg, GetType(String))
                    tempColumn.Add(ggg, ggg)
                End If
            End If
            '获取砼类型和砼强度的内容

            '添加砼强度的列标题
            Dim strTQD As String = dr("砼强度").ToString()
            If Not IsDBNull(strTQD) AndAlso Not String.IsNullOrWhiteSpace(strTQD) Then
                Dim tqdArr As String() = strTQD.Split(";")
                If tqdArr IsNot Nothing AndAlso tqdArr.Length = 3 Then
                    Dim strTqdLevel As String = tqdArr(0)
                    Dim strTqdType As String = tqdArr(2)
                    If Not IsDBNull(strTqdLevel) AndAlso Not String.IsNullOrWhiteSpace(strTqdLevel) Then
                        If Not tempColumn.Contains("砼强度等级") Then
                            dtReturn.Columns.Add("砼强度等级", GetType(String))
                            tempColumn.Add("砼强度等级", "砼强度等级")
                        End If
                    End If

                    If Not IsDBNull(strTqdType) AndAlso Not String.IsNullOrWhiteSpace(strTqdType) Then
                        If Not tempColumn.Contains("砼类型") Then
                            dtReturn.Columns.Add("砼类型", GetType(String))
                            tempColumn.Add("砼类型", "砼类型")
                        End If
                    End If
                    If Not tempColumn.Contains("砼强度") Then
                        tempColumn.Add("砼强度", "砼强度")
                    End If
                End If
            End If

        Next

        '循环添加行内容
        Dim flag As Boolean = False
        ' One output row per source row. Columns not in tempColumn are copied from the source row,
        ' and derived ones are filled from this row's pairs, result and concrete text.
        For Each dr As DataRow In dtSource.Rows
            Dim dtRow As DataRow = dtReturn.NewRow
            For i As Integer = 0 To dtReturn.Columns.Count - 1
                Dim strcolumnName As String = dtReturn.Columns(i).ColumnName
                If Not tempColumn.Contains(strcolumnName) Then
                    '如果枚举中不包含,直接赋值内容,跳出这次循环
                    dtRow(strcolumnName) = dr(strcolumnName)
                    Continue For
                Else
                    '开始提取特征的内容
                    Dim strFeature As String = dr("特征")
                    ' The flag is reset for every column, so a value found for one column never
                    ' stops another column from getting its fallback.
                    flag = False
                    If Not IsDBNull(strFeature) AndAlso Not String.IsNullOrWhiteSpace(strFeature) Then
                        Dim tzArr As String() = strFeature.Split(",")
                        If tzArr.Length <> 0 Then
                            For Each tempTz As String In tzArr
                                If tempTz.Contains(":") AndAlso tempTz.Substring(0, tempTz.IndexOf(":")).Equals(strcolumnName) Then
                                    flag = True
                                    dtRow(strcolumnName) = tempTz.Substring(tempTz.IndexOf(":") + 1)
                                End If
                            Next
                        End If
                    End If

                    Dim strColumnValue As String = dr("计算项目")
                    If Not IsDBNull(strColumnValue) AndAlso Not String.IsNullOrWhiteSpace(strColumnValue) Then
                        ' This match is exact, with no trimming. A blank result gives 0.
                        If strColumnValue.Equals(strcolumnName) Then
                            flag = True
                            If Not IsDBNull(dr("计算结果")) AndAlso Not String.IsNullOrWhiteSpace(dr("计算结果")) Then
                                dtRow(strcolumnName) = dr("计算结果")
                            Else
                                dtRow(strcolumnName) = 0
                            End If
                        End If
                    End If

                    Dim strTQD As String = dr("砼强度").ToString()
                    If Not IsDBNull(strTQD) AndAlso Not String.IsNullOrWhiteSpace(strTQD) Then
                        Dim tqdArr As String() = strTQD.Split(";")
                        If tqdArr IsNot Nothing AndAlso tqdArr.Length = 3 Then
                            Dim strTqdLevel As String = tqdArr(0)
                            Dim strTqdType As String = tqdArr(2)
                            If Not IsDBNull(strTqdLevel) AndAlso Not String.IsNullOrWhiteSpace(strTqdLevel) Then
                                If strcolumnName = ("砼强度等级") Then
                                    flag = True
                                    dtRow(strcolumnName) = strTqdLevel
                                End If
                            End If

                            If Not IsDBNull(strTqdType) AndAlso Not String.IsNullOrWhiteSpace(strTqdType) Then
                                If strcolumnName = ("砼类型") Then
                                    flag = True
                                    dtRow(strcolumnName) = strTqdType
                                End If
                            End If
                        End If
                    End If

                    ' Unfilled derived columns get 0 for count items and "" otherwise.
                    If Not flag Then
                        If colCountItem.Contains(strcolumnName) Then
                            dtRow(strcolumnName) = 0
                        Else
                            dtRow(strcolumnName) = ""
                        End If

                    End If

                End If
            Next
            dtReturn.Rows.Add(dtRow)

        Next

        '特征+坡度
        Dim dtU = UnionSameidCountItem(dtReturn, dicCharacter, colCountItem, classname)

        Dim dtDest As New DataTable
        ' No price period is passed, so the price columns are looked up with an empty period.
        CopyDatatable(dtU, colColumnHeader, colCountItem, dtDest, "")
        Return dtDest
    End Function
#End Region

End Class
