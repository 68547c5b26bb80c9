' Loads the result-viewing form's data. It builds an AZGetDataClass from the project document, XML
' config and rule dictionary, and fills the m_ and auto/zdy result collections through it. It then
' loads the trees, builds two ten-column DataTables, reads saved settings, and caches rule and
' floor data into the form and the shared ViewClass. It finishes with a count-item name map.
' ProjectDocumentManager, AzXmlConfig3DObj and BillQuotaRulseDic must be assigned before the form
' loads, because the Load handler reads all three. Static s_resultFrm fields on several other
' forms are pointed back at this instance.
Imports ReportCommonLib
Imports ReportCommonLib.WeltaNiaCommon
Imports RaldaZa.Az3D.Base
Imports DevExpress.XtraTreeList
Imports ProjectXmlAndImge

Imports ReportCommonLib.AZGetDataClass
Imports ElteNex
Imports AZCommInit
Imports AZHelper
Imports RaldaZa.Az3D.Base.AzData
Imports RevitLib
Imports RevitLib.AZRevit.AZCommon
Imports RevitLib.AZRevit

''' <summary>
''' 成果显示窗体
''' </summary>
Partial Public Class ChaKanForm
    Inherits Form

    Friend WithEvents Panel11 As Panel
    Friend WithEvents rbtnDERule As RadioButton
    Friend WithEvents rbtnQDRule As RadioButton
    Friend WithEvents ssSwlmx As StatusStrip
    Friend WithEvents tlStatusSwlmx As ToolStripStatusLabel
    ''' <summary>
    ''' Filled in Load by Selectzdy from the first child node of tvSwlmx; its status text goes to
    ''' tlStatusSwlmx.
    ''' </summary>
    Private WithEvents tlSwlmx As DevExpress.XtraTreeList.TreeList
    Private WithEvents TreeListColumn69 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn70 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn71 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn72 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn73 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn74 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn75 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents tvSwlmx As TreeView
    Friend WithEvents TabZong As TabControl
    Friend WithEvents btnReportExamine As Button
    Private WithEvents Setzbtypeform As ZBForm

#Region "2017-12-06 修改："

    ''' <summary>
    ''' 集成在复用模块的XML配置信息实体
    ''' </summary>
    ''' <remarks></remarks>
    Private _azXmlConfig3DObj As AzXmlConfig3D


    ''' <summary>
    ''' Read in Load to build AZGetDataClass and the count-item map, so it must be set before the
    ''' form is shown.
    ''' </summary>
    Public Property AzXmlConfig3DObj() As AzXmlConfig3D
        Get
            Return Me._azXmlConfig3DObj
        End Get
        Set(value As AzXmlConfig3D)
            Me._azXmlConfig3DObj = value
        End Set
    End Property

    ''' <summary>
    ''' 项目管理对象
    ''' </summary>
    ''' <remarks></remarks>
    Private mProjectDocumentManager As AzData.ProjectDocument3D
    ''' <summary>
    ''' Read in Load and by the DataTable fill, which uses the backing field for DecimalPlaces and
    ''' GetReporting_Zdy; a Nothing value makes Load fall into its Catch block.
    ''' </summary>
    Public Property ProjectDocumentManager() As AzData.ProjectDocument3D
        Get
            Return Me.mProjectDocumentManager
        End Get
        Set(value As AzData.ProjectDocument3D)
            Me.mProjectDocumentManager = value
        End Set
    End Property

    ''' <summary>
    ''' 自定义字典：key--专业字典=特征字典+计算规则字典,value--专业类别
    ''' </summary>
    Private _BillQuotaRulseDic As Dictionary(Of String, BillQuotaRules)
    ''' <summary>
    ''' Handed to AZGetDataClass and iterated by the table fill in range mode; each value must have
    ''' a PropertyDic containing the keys "专业类型" and "构件类型".
    ''' </summary>
    Public Property BillQuotaRulseDic() As Dictionary(Of String, BillQuotaRules)
        Get
            Return _BillQuotaRulseDic
        End Get
        Set(value As Dictionary(Of String, BillQuotaRules))
            _BillQuotaRulseDic = value
        End Set
    End Property

    Private _IsShowZdy As Boolean
    ''' <summary>
    ''' Only consulted inside the Debug = 0 block of Load: when False, the zdyhzb tab page is
    ''' removed.
    ''' </summary>
    Public Property IsShowZdy() As Boolean
        Get
            Return _IsShowZdy
        End Get
        Set(value As Boolean)
            _IsShowZdy = value
        End Set
    End Property

#End Region

#Region "主体"
    ''' <summary>
    ''' Order matters: result collections are fetched before the trees that display them are loaded,
    ''' and the trees are loaded before the first node is selected after the Try block.
    ''' </summary>
    Private Sub ChaKanForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
#If Debug = 0 Then

        ' These tab removals are compiled only when the Debug constant equals 0.
        TabZong.TabPages.Remove(qddecsqd)
        TabZong.TabPages.Remove(qddefbfx)

        TabZong.TabPages.Remove(qddemcdhz)
        TabZong.TabPages.Remove(qddezshz)
        TabZong.TabPages.Remove(zbhz)
        If Not IsShowZdy Then
            TabZong.TabPages.Remove(zdyhzb)
        End If

#End If
        ' The progress display stays up until the Finally block, even when a step throws.
        Dim LoadprogressObj As New LoadingProgressClass
        Try
            LoadprogressObj.StartProgress("正在取数据")
            Dim CommGetData As New AZGetDataClass(ProjectDocumentManager, AzXmlConfig3DObj)

            CommGetData.BillQuotaRulseDic = BillQuotaRulseDic

            ' The caption text picks the mode: only the exact text "区域算量" gives range calculation,
            ' and any other caption gives floor calculation; the same comparison chooses the table
            ' source at the fill call below.
            If Me.Text = "区域算量" Then
                CommGetData.CalcuMode = CalculationMode.RangeCalculation
            Else
                CommGetData.CalcuMode = CalculationMode.FloorCalculation
            End If
            '自动匹配清单定额
            If Me.AutoQDDE Then
                ' Runs only when AutoQDDE returns True; otherwise the auto result collections are
                ' left as they were.
                CommGetData.GetDataResluts_AutoQDDE(mode, m_dicNotShowResultClassname, autoQdkResultCol, autoDekResultCol, autoCsqdResultcol, autoCsdeResultCol,
              autoSgqdkResultCol, autoSgDekResultCol, autoSgCsqdResultcol, autoSgCsdeResultCol,
              autoUnionqdkResultCol, autoUnionDekResultCol, autoUnionCsqdResultcol, autoUnionCsdeResultCol)
            End If
            '获取自定义汇总表，手算量
            CommGetData.GetZDYDataReslutsAZ(mode, m_dicNotShowResultClassname, False, swlResultCol, zdyUnionqdkResultCol, zdyUnionDekResultCol, zdyUnionCsqdResultcol, zdyUnionCsdeResultCol)
            '清单融合后的自定义明细表
            CommGetData.GetZDYDataReslutsAZ(mode, m_dicNotShowResultClassname, True, swlQDResultCol, zdyQDUnionqdkResultCol, zdyQDUnionDekResultCol, zdyQDUnionCsqdResultcol, zdyQDUnionCsdeResultCol)

            ' Both trees are built with the same class-name exclusion dictionary.
            AZSWLGjTree_load(m_dicNotShowResultClassname, tvQddemx)

            AZSWLGjTree_load(m_dicNotShowResultClassname, tvSwlmx)

            ' Must come after the rule dictionary and project document are available; it replaces
            ' both m_Zdy tables.
            InsertData_compute_zdy_result_FillDataTable(Me.Text = "区域算量")
            ZdyhzbGjTree_load(m_isQDUserdefinedRule, m_dicNotShowReusltType, tvZdyhzb)

            '载入自定义设置条目
            Dim userDefine As New UserDefineReportSettingFrm
            ' Set on the shared static field before the load calls below run.
            UserDefineReportSettingFrm.s_resultFrm = Me
            ''载入自定义设置特征数据
            userDefine.LoadCharacterData(True, m_dicCharacter)
            ''载入自定义设置计算项数据
            userDefine.LoadCountItemData(True, m_dicCountItem)
            '显示自定义汇总表设置模式
            ShowZdyhzMode()
            '显示自定义汇总表设置枚举
            ShowZdyhzEnumeration()
            ' Rule and floor data are read after all result fetches on the same CommGetData
            ' instance.
            Me.ruleData = CommGetData.GetRuleData '计算规则数据
            Me.floorCol = CommGetData.GetFloorData
            ' floorSWLData gets its own GetFloorData call rather than the reference held in
            ' floorCol.
            Me.floorSWLData = CommGetData.GetFloorData
            ' ViewClass.floorCol receives the same object reference as Me.floorCol.
            ViewClass.floorCol = Me.floorCol

            ' Passing True builds the map from bill rules rather than quota rules.
            AZInitNeedCalcCountitem(ProjectDocumentManager, AzXmlConfig3DObj, True)

        Catch ex As Exception
            ' An exception skips the remaining Try steps, but the code after End Try still runs,
            ' so the tree-selection guards below must tolerate partially loaded data.
            MessageBox.Show(ex.Message, "异常提示")
        Finally
            LoadprogressObj.EndProgress()
        End Try

#If Debug = 0 Then
        ' mode 0 hides the De buttons; any other mode hides the Qd buttons.
        FloorFilterFrm.s_indexFlag = 1
        If mode = 0 Then
            BtnDeJJ.Visible = False
            BTnCsDeJJ1.Visible = False
            Btnfbde.Visible = False
            Btncsde.Visible = False
        Else
            BtnFBQd.Visible = False
            BtnFbQdDe.Visible = False
            BtnCsQd1.Visible = False
            BtnCsQdDe1.Visible = False
            BtnFbQdDORLETOR.Visible = False
            BtnFbQdDeDORLETOR.Visible = False
            BtnCsQdDORLETOR.Visible = False
            BtnCsQdDeDORLETOR.Visible = False
        End If

#End If
        ' Both guards prevent an index error when the tree is empty or its first root has no
        ' children.
        If tvSwlmx.Nodes.Count > 0 AndAlso tvSwlmx.Nodes(0).Nodes.Count > 0 Then
            Selectzdy(tvSwlmx.Nodes(0).Nodes(0), m_isQDMxRule, tvSwlmx, tlSwlmx)
            tvSwlmx.SelectedNode = tvSwlmx.Nodes(0).Nodes(0)
            ShowInfoInStatus(tlSwlmx, 0, 2, 3, tlStatusSwlmx)

        End If
        ' Detaching the page keeps it hidden in builds where the conditional block above did not
        ' remove it.
        qddecsqd.Parent = Nothing

        SetGuiZeForm.s_resultFrm = Me
        DisplayControlFrm.s_resultFrm = Me

        ' Cleared last, so m_firstLoad is still True for any handler triggered during loading.
        m_firstLoad = False
    End Sub
    ''' <summary>
    ''' 自动匹配清单定额
    ''' </summary>
    ''' <remarks></remarks>
    Friend Function AutoQDDE() As Boolean
        ' Starts as True, so a second call returns True without rerunning the match, because
        ' m_isAutoMatched is set on the first call whatever its outcome.
        Dim succeed As Boolean = True
        If Not Me.m_isAutoMatched Then
            ' Uses the CommInit project document and config rather than this form's properties;
            ' unmatched items are collected into m_dicUnMatchedQD and m_dicUnMatchedDE.
            Dim zdyAutoQDDe As New AZAutoQDDEApplication(CommInit.ProjectDocment3DManager, CommInit.AzXmlConfig3D)
            succeed = zdyAutoQDDe.ApplyQDDEByZdyResult(m_dicUnMatchedQD, m_dicUnMatchedDE)
            m_isAutoMatched = True
        End If
        Return succeed
    End Function

    ''' <summary>
    ''' Builds an empty table with ten columns; Columns.Add(name) creates String columns, so numeric
    ''' values stored later are held as text.
    ''' </summary>
    Private Function CreateDataTable() As DataTable
        Dim _dataTable As New DataTable("自定义")
        Dim colNames As String()
        colNames = New String() {"计算项目", "楼层归属", "砼强度", "特征", "计算式", "计算结果", "构件id", "专业名称", "构件类型", "序号"}
        For Each colName As String In colNames
            _dataTable.Columns.Add(colName)
        Next
        Return _dataTable
    End Function
    ''' <summary>
    ''' 使用计算规则中保存的数据，统计自定义汇总表，必须手动刷新三维中的规则数据
    ''' </summary>
    ''' <remarks></remarks>

    Private Sub InsertData_compute_zdy_result_FillDataTable(isArea As Boolean)
        ' Both tables are rebuilt on every call; in floor mode they are replaced right away by the
        ' project document's tables.
        m_Zdy_Qd_DtData = CreateDataTable()
        m_Zdy_De_DtData = CreateDataTable()
        If isArea Then
            Dim propertyDic As Dictionary(Of String, String)
            Dim zdyPropertyStr As String = String.Empty
            Dim row As DataRow
            Dim count = 1
            Dim decimalPlaces = Me.mProjectDocumentManager.ProjectInfo.DecimalPlaces
            Dim zdyProp As String = String.Empty
            ' Each dictionary entry adds one row per formula to each table; the 序号 counter
            ' restarts at count (1) for every entry and separately for each table. An entry with 3
            ' Qd formulas and 2 De formulas gives 序号 1,2,3 in the Qd table and 1,2 in the De
            ' table.
            For Each dicItem As KeyValuePair(Of String, BillQuotaRules) In BillQuotaRulseDic
                propertyDic = dicItem.Value.PropertyDic
                ' The same flattened property string is written into the 特征 column of every row
                ' for this entry.
                zdyProp = PropertyToString(propertyDic)
                Dim m = count
                '清单工程量
                For Each rulesData As SingleRealityModel In dicItem.Value.QdRulesFormulaList
                    row = Me.m_Zdy_Qd_DtData.NewRow()
                    row("计算项目") = rulesData.ComputeItemName
                    row("楼层归属") = rulesData.FloorNum
                    row("砼强度") = ""
                    row("特征") = zdyProp
                    row("计算式") = rulesData.Formula
                    ' Math.Round rounds midpoints to even by default, so 2.5 with 0 places gives
                    ' 2; a DecimalPlaces value outside the range Math.Round accepts throws.
                    row("计算结果") = Math.Round(rulesData.Quantity, decimalPlaces)
                    row("构件id") = rulesData.GraphicId
                    ' The indexer throws KeyNotFoundException if the entry lacks this key, which
                    ' aborts the whole fill.
                    row("专业名称") = propertyDic("专业类型")
                    row("构件类型") = propertyDic("构件类型")
                    row("序号") = m
                    Me.m_Zdy_Qd_DtData.Rows.Add(row)
                    m += 1
                Next
                '定额工程量
                m = count
                For Each rulesData As SingleRealityModel In dicItem.Value.DeRulesFormulaList
                    row = Me.m_Zdy_De_DtData.NewRow()
                    row("计算项目") = rulesData.ComputeItemName
                    row("楼层归属") = rulesData.FloorNum
                    row("砼强度") = ""
                    row("特征") = zdyProp
                    row("计算式") = rulesData.Formula
                    row("计算结果") = Math.Round(rulesData.Quantity, decimalPlaces)
                    row("构件id") = rulesData.GraphicId
                    row("专业名称") = propertyDic("专业类型")
                    row("构件类型") = propertyDic("构件类型")
                    row("序号") = m
                    Me.m_Zdy_De_DtData.Rows.Add(row)
                    m += 1
                Next
            Next
        Else
            ' Passing True returns the Qd table and False returns the De table.
            m_Zdy_Qd_DtData = mProjectDocumentManager.GetReporting_Zdy(True)
            m_Zdy_De_DtData = mProjectDocumentManager.GetReporting_Zdy(False)
        End If

    End Sub
    ''' <summary>
    ''' Fills both tables from BillQuotaRulseDic the same way as the range branch above, with no
    ''' mode check.
    ''' </summary>
    Private Sub InsertData_compute_zdy_result_FillDataTable1()
        m_Zdy_Qd_DtData = CreateDataTable()
        m_Zdy_De_DtData = CreateDataTable()
        Dim propertyDic As Dictionary(Of String, String)
        Dim zdyPropertyStr As String = String.Empty
        Dim row As DataRow
        Dim count = 1
        Dim decimalPlaces = Me.mProjectDocumentManager.ProjectInfo.DecimalPlaces
        Dim zdyProp As String = String.Empty
        For Each dicItem As KeyValuePair(Of String, BillQuotaRules) In BillQuotaRulseDic
            propertyDic = dicItem.Value.PropertyDic
            zdyProp = PropertyToString(propertyDic)
            Dim m = count
            For Each rulesData As SingleRealityModel In dicItem.Value.QdRulesFormulaList
                row = Me.m_Zdy_Qd_DtData.NewRow()
                row("计算项目") = rulesData.ComputeItemName
                row("楼层归属") = rulesData.FloorNum
                row("砼强度") = ""
                row("特征") = zdyProp
                row("计算式") = rulesData.Formula
                row("计算结果") = Math.Round(rulesData.Quantity, decimalPlaces)
                row("构件id") = rulesData.GraphicId
                row("专业名称") = propertyDic("专业类型")
                row("构件类型") = propertyDic("构件类型")
                row("序号") = m
                Me.m_Zdy_Qd_DtData.Rows.Add(row)
                m += 1
            Next
            m = count
            For Each rulesData As SingleRealityModel In dicItem.Value.DeRulesFormulaList
                row = Me.m_Zdy_De_DtData.NewRow()
                row("计算项目") = rulesData.ComputeItemName
                row("楼层归属") = rulesData.FloorNum
                row("砼强度") = ""
                row("特征") = zdyProp
                row("计算式") = rulesData.Formula
                row("计算结果") = Math.Round(rulesData.Quantity, decimalPlaces)
                row("构件id") = rulesData.GraphicId
                row("专业名称") = propertyDic("专业类型")
                row("构件类型") = propertyDic("构件类型")
                row("序号") = m
                Me.m_Zdy_De_DtData.Rows.Add(row)
                m += 1
            Next
        Next
    End Sub
    ''' <summary>
    ''' m_isQDUserdefinedRule selects which of the two tables the caller gets; the result is the
    ''' live table, not a copy.
    ''' </summary>
    Private Function GetZdyDataTable() As DataTable
        If m_isQDUserdefinedRule Then
            Return m_Zdy_Qd_DtData
        Else
            Return m_Zdy_De_DtData
        End If
    End Function

    ''' <summary>
    ''' Joins each pair as key∈value followed by ∑, then strips the final ∑. For example, {A:1, B:2}
    ''' becomes "A∈1∑B∈2"; an empty dictionary gives an empty string.
    ''' </summary>
    Private Function PropertyToString(cptPropertyDic As Dictionary(Of String, String)) As String
        Dim propertyStr As String = String.Empty
        For Each item In cptPropertyDic
            propertyStr = String.Format("{0}{1}∈{2}∑", propertyStr, item.Key, item.Value)
        Next
        If Not String.IsNullOrEmpty(propertyStr) Then
            propertyStr = propertyStr.Substring(0, propertyStr.Length - 1)
        End If
        Return propertyStr
    End Function

    ''' <summary>
    ''' Clears the caller's dictionary first, so a failed or empty query leaves it empty. Otherwise
    ''' it holds each distinct non-blank typename, as both key and value, for types with id above
    ''' 16.
    ''' </summary>
    Private Sub GetNotShowClassname(ByRef dicNotShowResultClassname As Dictionary(Of String, String))
        dicNotShowResultClassname.Clear()
        Dim sql As String = "select a.id,a.cpttype,b.typename from pub_cpt_type as a,pub_cpt_class as b  where a.id>16 and a.id=b.pid"
        Dim ds As DataSet = Nothing
        ' Clears any parameters left on g_db before running this parameterless query.
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, ds, "") = False Then Exit Sub
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        For Each row As DataRow In ds.Tables(0).Rows
            If IsDBNull(row("typename")) OrElse String.IsNullOrWhiteSpace(row("typename").ToString) Then
                Continue For
            End If
            If dicNotShowResultClassname.ContainsKey(row("typename").ToString) = False Then
                dicNotShowResultClassname.Add(row("typename").ToString, row("typename").ToString)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same pattern as GetNotShowClassname, but collects distinct non-blank cpttype values from
    ''' pub_cpt_type rows with id above 16.
    ''' </summary>
    Private Sub GetNotShowType(ByRef dicNotShowResultType As Dictionary(Of String, String))

        dicNotShowResultType.Clear()
        Dim sql As String = "select id,cpttype from pub_cpt_type where id>16"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, ds, "") = False Then Exit Sub
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        For Each row As DataRow In ds.Tables(0).Rows
            If IsDBNull(row("cpttype")) OrElse String.IsNullOrWhiteSpace(row("cpttype").ToString) Then
                Continue For
            End If
            If dicNotShowResultType.ContainsKey(row("cpttype").ToString) = False Then
                dicNotShowResultType.Add(row("cpttype").ToString, row("cpttype").ToString)
            End If
        Next
    End Sub


    ''' <summary>
    ''' For each specialty and classification in the config, records either every calc item of the
    ''' matching rules or, when no rule matches, a single "个数" entry. Keys are "specialty|class"
    ''' followed directly by the item name. For specialty S and class C with no rules, the key is
    ''' "S|C个数" and the value is "个数".
    ''' </summary>
    Private Sub AZInitNeedCalcCountitem(projDoc As AzData.ProjectDocument3D, XmlConfig As AzXmlConfig3D, isQd As Boolean)
        ' Cleared in place rather than replaced, so ViewClass.dicGjName, which holds the same
        ' dictionary, also sees the reset.
        gjNameCol.Clear()

        Dim rulesModels As List(Of CalcuRulesModel) = projDoc.CalcuRulesParametersData.BillRulesData
        If isQd = False Then
            rulesModels = projDoc.CalcuRulesParametersData.QuotaRulesData
        End If
        Dim fitData As List(Of CalcuRulesModel)
        For Each sp In XmlConfig.SpecialtysByCptTypeList

            For Each classCpt In sp.ClassificationItemList
                ' Matches rules on both specialty name and component name; the list is scanned
                ' once per classification.
                fitData = rulesModels.Where(Function(t) t.SpecialtyData.Name = sp.Name AndAlso t.CptName = classCpt.Name).ToList()
                If fitData.Count = 0 Then
                    Dim gjName = String.Format("{0}|{1}", sp.Name, classCpt.Name)
                    Dim dicname = "个数"
                    If Not gjNameCol.ContainsKey(gjName & dicname) Then
                        gjNameCol.Add(gjName & dicname, dicname)
                    End If

                Else
                    For Each fit In fitData
                        Dim gjName = String.Format("{0}|{1}", fit.SpecialtyData.Name, fit.CptName)
                        Dim dicname = fit.CalcuItem.ToString
                        ' Rules whose calc item text is blank are skipped rather than added.
                        If String.IsNullOrWhiteSpace(gjName) = True OrElse String.IsNullOrWhiteSpace(dicname) = True Then
                            Continue For
                        End If
                        ' Duplicate keys from repeated rules are ignored, so the first entry added
                        ' wins.
                        If gjNameCol.ContainsKey(gjName & dicname) = False Then
                            gjNameCol.Add(gjName & dicname, dicname)
                        End If

                    Next
                End If
            Next

        Next

        ' ViewClass gets the same dictionary instance, not a copy.
        ViewClass.dicGjName = Me.gjNameCol
    End Sub

#End Region


End Class
