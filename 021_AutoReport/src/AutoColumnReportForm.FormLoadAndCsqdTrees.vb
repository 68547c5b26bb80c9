' Loads the auto report form: gathers result collections for the auto, Sg and Union groups,
' prepares column and character settings, binds the sub-project tree and shares floor and
' component-name data with ViewClass. It then loads the first tree node and hides four tab pages.
' InitNeedCalcCountitem queries the database and uses IsNeedCalcType to filter rows, building the
' component-name dictionary used later.
Imports System.Data.SqlClient
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports AutoReport.rptComm
Imports AutoReport.SystemParameterFrm
Imports BridgeReinforce
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.Utils.Menu
Imports BridgeReinforce.ComboBoxValueAPI
Imports FloorReinforce.RevitApplication
Imports ProjectXmlAndImge.XmlHelper
Imports ProjectXmlAndImge.XmlOperate
Imports Revit.SDK.Samples.MultiCategoryTagging.CS.Selection
Imports ReportCommonLib.PubJssClass
Imports ReportCommonLib.ClassViewReport
Imports UserControlProject
Imports UserControlProject.PublicClass
Imports CommonLib.ResultClass
Imports ReportCommonLib.ViewClass
Imports AdWindows
Imports SqlDbOperating
Partial Public Class AutoColumnReportForm
    Inherits System.Windows.Forms.Form

    Private WithEvents TreeListColumn206 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents FloorTreeList As DevExpress.XtraTreeList.TreeList  '分部分项工程量清单（新）
    Private WithEvents tlCSQD_auto As DevExpress.XtraTreeList.TreeList '措施清单（新）

    Public Property AllRuleText As Object

    ''' <summary>
    ''' The steps run in order because later steps read shared state set by earlier ones: the
    ''' show-zero flag, floors and component names are all set before the first node loads.
    ''' </summary>
    Private Sub ChaKanForm_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Both detail panels start collapsed, so only the top list shows at first.
        SplitContainer_fbfxqdmx.Panel2Collapsed = True
        SplitContainer_csqdmx.Panel2Collapsed = True

        Dim dataResult As New ReportCommonLib.GetDataClass
        ' Passes the current mode, m_dicNotShowResultClassname and the twelve quantity, quota and
        ' measure collections for the auto, Sg and Union groups in one call.
        dataResult.GetDataResluts_AutoQDDE(mode, m_dicNotShowResultClassname,
                                        autoQdkResultCol, autoDekResultCol,
                                        autoCsqdResultcol, autoCsdeResultCol,
                                        autoSgqdkResultCol, autoSgDekResultCol,
                                        autoSgCsqdResultcol, autoSgCsdeResultCol,
                                        autoUnionqdkResultCol, autoUnionDekResultCol,
                                        autoUnionCsqdResultcol, autoUnionCsdeResultCol)
        '初始化列字段
        If Me.IsNullColumnData Then
            ' Column fields are written only when IsNullColumnData reports that none exist yet.
            WriteColumnData()
        End If

        ' cooFrm is only used here to load lisCharacter and m_dicCharacter, and is never shown.
        Dim cooFrm As New CharacterOrderFrm
        cooFrm.LoadCharacter(lisCharacter)
        cooFrm.LoadOrderCharacter(m_dicCharacter)
        Me.LoadStaticCharacter(lisStaticColumn)

        ' Both tree lists get their property columns before any data is bound to them.
        UpdatePropertyColumn(FloorTreeList)
        UpdatePropertyColumn(tlCSQD_auto)
        ' The checkbox state is stored in the shared s_isShowZero before binding, so the tree
        ' follows the current choice.
        s_isShowZero = chkShowZero.Checked
        BindFBName_Auto(Me.m_dicNotShowResultType, s_isShowZero, Me.tvFBName_auto) '将分部工程绑定到界面上

        '加载楼层列表
        Dim floorFilter As New FloorFilterFrm
        ' Assigning the floors to ViewClass.floorCol lets report code outside this form use the
        ' same floor list.
        floorCol = floorFilter.GetFloorData


        ReportCommonLib.ViewClass.floorCol = floorCol

        ' This must run before the first node loads, because it fills ViewClass.dicGjName.
        InitNeedCalcCountitem()
        '筛选结果
        FloorFilterFrm.s_indexFlag = 1
        ReportCommonLib.PubJssClass.GetMode(mode)
        ' The first node is selected and loaded only when it has children, so an empty tree leaves
        ' the lists empty.
        If tvFBName_auto.Nodes.Count > 0 Then
            If tvFBName_auto.Nodes(0).Nodes.Count > 0 Then
                tvFBName_auto.SelectedNode = tvFBName_auto.Nodes(0)
                LoadGCLQDDE_auto(tvFBName_auto.Nodes(0), tvFBName_auto)
            End If
        End If

        ' Setting Parent to Nothing takes these pages out of their tab control while keeping the
        ' page objects.
        TabPage2.Parent = Nothing
        TabPage4.Parent = Nothing
        TabPage5.Parent = Nothing
        TabPage6.Parent = Nothing

        ' Cleared last, so code that checks m_firstLoad can tell the initial load apart from later
        ' updates.
        m_firstLoad = False
    End Sub

    ''' <summary>
    ''' Rebuilds gjNameCol from scratch on each call, so entries from a previous load do not stay
    ''' behind.
    ''' </summary>
    Private Sub InitNeedCalcCountitem()
        gjNameCol.Clear()
        Dim sql As String = StringResources.StringTable.GetString(16762)
        Dim ds As DataSet = Nothing
        ' Parameters are cleared so that none left from an earlier query are sent with this one.
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, ds, "") Then
            If ds IsNot Nothing Then
                If ds.Tables.Count > 0 Then
                    For Each row As DataRow In ds.Tables(0).Rows
                        Dim Type As String = Convert.ToString(row(StringResources.StringTable.GetString(17014)))
                        Dim name As String = Convert.ToString(row(StringResources.StringTable.GetString(17036)))
                        ' Rows with a blank type or name are skipped.
                        If String.IsNullOrWhiteSpace(Type) OrElse String.IsNullOrWhiteSpace(name) Then Continue For

                        If Not IsNeedCalcType(Type) Then Continue For
                        ' The key joins type and name, e.g. type "A" and name "B" give key "AB"
                        ' with value "B"; a repeated pair is ignored.
                        If Not gjNameCol.ContainsKey(Type & name) Then gjNameCol.Add(Type & name, name)

                    Next
                End If
            End If
        End If
        ' The Sg and Union classes are always added, using the class as both type and name, so
        ' their keys follow the same pattern as the query rows.
        If Not gjNameCol.ContainsKey(ReportCommonLib.PubJssClass.sgCptClass & ReportCommonLib.PubJssClass.sgCptClass) Then gjNameCol.Add(ReportCommonLib.PubJssClass.sgCptClass & ReportCommonLib.PubJssClass.sgCptClass, ReportCommonLib.PubJssClass.sgCptClass)
        If Not gjNameCol.ContainsKey(ReportCommonLib.PubJssClass.unionCptClass & ReportCommonLib.PubJssClass.unionCptClass) Then gjNameCol.Add(ReportCommonLib.PubJssClass.unionCptClass & ReportCommonLib.PubJssClass.unionCptClass, ReportCommonLib.PubJssClass.unionCptClass)
        '将信息传到类当中
        ReportCommonLib.ViewClass.dicGjName = Me.gjNameCol
    End Sub
    ''' <summary>
    ''' Returns False only when curType exactly matches one of the listed resource strings; the
    ''' comparison is case-sensitive.
    ''' </summary>
    Private Function IsNeedCalcType(ByVal curType As String) As Boolean
        Dim dicNoNeedCalcType() As String = {StringResources.StringTable.GetString(17058), StringResources.StringTable.GetString(17066),
                                             StringResources.StringTable.GetString(17074), StringResources.StringTable.GetString(17082),
                                             StringResources.StringTable.GetString(17090), StringResources.StringTable.GetString(17098),
                                             StringResources.StringTable.GetString(17110), StringResources.StringTable.GetString(17120),
                                             StringResources.StringTable.GetString(17128), StringResources.StringTable.GetString(17138),
                                             StringResources.StringTable.GetString(17148), StringResources.StringTable.GetString(17160),
                                             StringResources.StringTable.GetString(17170), StringResources.StringTable.GetString(17180),
                                             StringResources.StringTable.GetString(17190), StringResources.StringTable.GetString(17074),
                                             StringResources.StringTable.GetString(17200), StringResources.StringTable.GetString(17212)}
        Dim lisCol As New ArrayList(dicNoNeedCalcType)
        If lisCol.Contains(curType) Then Return False
        Return True
    End Function

End Class
