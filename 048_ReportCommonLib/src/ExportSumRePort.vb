' Builds a spreadsheet report that totals quantities per bill item, and turns DevExpress TreeLists
' into TreeListViews. LoadDataResult fills the shared public result collections, and it must run
' before SaveSumReportPath reads them. Loading has two branches. A non-TJ call reads the decrypted
' XML property config, re-initialises the project database and fills only the quantity and
' custom-union collections. A TJ call also fills the standard, sg and union groups.
' SaveSumReportPath builds a ten-column TreeList from those collections and hands it to
' BatchExport to write the workbook.
Imports System.Windows.Forms
Imports System.Windows.Forms.TreeListView
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports RaldaZa.Az3D.Base
Imports DevExpress.XtraTreeList.Columns
Imports System.Xml
Imports System.Data.SQLite
Imports AZCommInit
Imports PeltaTia
Imports SqlDB
Imports SqlDbOperating
Imports System.Data.SqlClient
Public Class ExportSumRePort
    ''' <summary>
    ''' Results come in groups of four (qdk, Dek, Csqd, Csde), one group per prefix. Each group is
    ''' filled as a set by the matching loader call.
    ''' </summary>
    Public qdkResultCol As New Collection
    Public DekResultCol As New Collection
    Public CsqdResultcol As New Collection
    Public CsdeResultCol As New Collection
    Public sgqdkResultCol As New Collection
    Public sgDekResultCol As New Collection
    Public sgCsqdResultcol As New Collection
    Public sgCsdeResultCol As New Collection
    Public unionqdkResultCol As New Collection
    Public unionDekResultCol As New Collection
    Public unionCsqdResultcol As New Collection
    Public unionCsdeResultCol As New Collection
    Public zdyQDUnionqdkResultCol As New Collection
    Public zdyQDUnionDekResultCol As New Collection
    Public zdyQDUnionCsqdResultcol As New Collection
    Public zdyQDUnionCsdeResultCol As New Collection
    Public swlQDResultCol As New Collection
    Public s_isShowCharacter As Boolean = True '是否包含特征信息
    Public s_isShowNegative As Boolean = False '是否包含负数
    Public s_isShowZero As Boolean = False '是否包含0
    Public s_isUnionGirderFormula As Boolean = False '是否包含墩身台帽计算公式

    ''' <summary>
    ''' Passed to every loader call. Nothing in this class adds entries to it.
    ''' </summary>
    Private m_dicNotShowResultClassname As New Dictionary(Of String, String)
    Sub LoadDataResult(doc As Autodesk.Revit.DB.Document, isTJ As Boolean, fileName As String)
        ' The non-TJ branch fills swlQDResultCol and the zdyQDUnion collections only. The plain,
        ' sg and union collections are left as they were.
        If Not isTJ Then
            Dim xmlConfigPath = RevitLib.SysPath & "PropertyConfig\晨曦安装属性设置new.xml"
            Dim xmlconfigDoc = XmlHelp.GetDecryptContent(xmlConfigPath)
            Dim XmlConfig As New AzXmlConfig3D(xmlconfigDoc)
            Dim commShared = New AZCommInit.CommShared(doc)
            Dim initTemp = New AzInitProjectDB.Init
            ' The project database is rebuilt before AZGetDataClass reads from it, so the data it
            ' loads comes from the fresh database.
            initTemp.AfreshInitDB(ToDB(commShared.mProjetDB))
            Dim azGetDataClass = New AZGetDataClass(XmlConfig, 3)
            azGetDataClass.GetZDYDataReslutsAZ(0, m_dicNotShowResultClassname, True, swlQDResultCol, zdyQDUnionqdkResultCol, zdyQDUnionDekResultCol, zdyQDUnionCsqdResultcol, zdyQDUnionCsdeResultCol)
        Else
            Dim getDataClass = New GetDataClass
            '获取结果数据
            getDataClass.GetDataResluts(0, m_dicNotShowResultClassname, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, unionqdkResultCol, unionDekResultCol, unionCsqdResultcol, unionCsdeResultCol)
            getDataClass.GetZDYDataResluts(0, m_dicNotShowResultClassname, True, swlQDResultCol, zdyQDUnionqdkResultCol, zdyQDUnionDekResultCol, zdyQDUnionCsqdResultcol, zdyQDUnionCsdeResultCol)
        End If
    End Sub
    ''' <summary>
    ''' Opens a DbClass on the file at the project database's DataSourcePath, so AfreshInitDB works
    ''' on that same file.
    ''' </summary>
    Private Function ToDB(projerDb As RaldaZa.Az3D.Base.SdfDB) As DbClass
        Dim fileName As String = projerDb.DataSourcePath
        Dim db_Base As New DbClass
        db_Base.DbLogin(fileName, "<db-password>")
        Return db_Base
    End Function
    ''' <summary>
    ''' Reads swlQDResultCol, sgqdkResultCol and zdyQDUnionqdkResultCol, so LoadDataResult with the
    ''' same isTJ value should run first.
    ''' </summary>
    Sub SaveSumReportPath(fileName As String, isTJ As Boolean)
        Dim mlcfl As TreeListView = Nothing
        Dim mExport As New BatchExport(fileName)
        Dim swlBzName As String = "实物量汇总"
        Dim swlHzTreeList As New TreeList
        ' Adds ten unnamed columns. FbQdView.init receives this TreeList and fills it.
        swlHzTreeList.Columns.Add()
        swlHzTreeList.Columns.Add()
        swlHzTreeList.Columns.Add()
        swlHzTreeList.Columns.Add()
        swlHzTreeList.Columns.Add()
        swlHzTreeList.Columns.Add()
        swlHzTreeList.Columns.Add()
        swlHzTreeList.Columns.Add()
        swlHzTreeList.Columns.Add()
        swlHzTreeList.Columns.Add()
        ' All ten columns are made visible before the data is inserted.
        SetTreelistColumnVisible(swlHzTreeList)
        Dim loadprogress As New LoadingProgressClass
        Try
            ' The progress display is closed in the Finally block, even when inserting or building
            ' the tree throws.
            loadprogress.StartProgress("正在取数据")
            Dim ReportComm2 As New FbQdView
            ReportComm2.init(swlHzTreeList, Me.swlQDResultCol, Me.sgqdkResultCol, Me.zdyQDUnionqdkResultCol)
            swlBzName = "清单规则-" + swlBzName
            '插入汇总表
            ReportComm2.DataInsert(Me.s_isShowNegative, Me.s_isShowZero, False, Me.s_isUnionGirderFormula)
            ' A non-TJ export hides feature text for this call only; the field keeps its value.
            Dim isShowCharacter As Boolean = Me.s_isShowCharacter
            If Not isTJ Then
                isShowCharacter = False
            End If
            ReportComm2.AddDORLETORTree(ReportComm2.list, isShowCharacter, True, False, False, True, "sys_qd_xmtz2", False, isTJ) 'isTJ是指总表不显示列信息,暂不考虑列隐藏
        Finally
            loadprogress.EndProgress()
        End Try
        ' The third argument to ExpSwlHzExcel is empty for TJ exports. Otherwise it is a name
        ' taken from the output file name.
        If isTJ Then
            mExport.ExpSwlHzExcel(swlHzTreeList, swlBzName, "")
        Else
            ' Example: a path ending in "\ProjA-成果文件.xls" gives tempname "ProjA-成果文件.xls" and
            ' fileNameRE "ProjA". If the suffix is absent, LastIndexOf returns -1 and Substring
            ' throws ArgumentOutOfRangeException.
            Dim tempname As String = fileName.Substring(fileName.LastIndexOf("\") + 1)
            Dim fileNameRE As String = tempname.Substring(0, tempname.LastIndexOf("-成果文件.xls"))
            mExport.ExpSwlHzExcel(swlHzTreeList, swlBzName, fileNameRE)
        End If
        ' The workbook is written only after the sheet has been added.
        mExport.Save(True)
    End Sub

    Private Sub SetTreelistColumnVisible(ByRef tl As TreeList)
        If tl Is Nothing Then Return
        For Each col As TreeListColumn In tl.Columns
            col.Visible = True
        Next
    End Sub
    ''' <summary>
    ''' treelist转换treelistview,获取客户机自适应列数
    ''' </summary>
    Sub TreeListTransTreeListViewAdaptive(ByVal tl As TreeList, ByRef tlv As TreeListView)
        ' A new view is assigned before the null check, so the caller gets an empty TreeListView
        ' even when tl is Nothing.
        tlv = New TreeListView
        tlv.Items.SortOrder = SortOrder.None
        If tl Is Nothing Then Exit Sub
        ' Only top-level nodes are handled here. Their descendants go through
        ' NodeTransTreeListViewItemAdaptive.
        For i As Integer = 0 To tl.Nodes.Count - 1
            Dim node = tl.Nodes(i)
            Dim tlvItem As TreeListViewItem = Nothing
            Dim StrText As String = ""
            ' Column 0 becomes the item text, and the other columns become subitems.
            If node((0)) Is Nothing Then
                StrText = ""
            Else
                StrText = node((0))
            End If
            tlvItem = New TreeListViewItem(StrText)
            If tl.Columns.Count > 1 Then
                For j As Integer = 1 To tl.Columns.Count - 1
                    ' Hidden columns are skipped, not left blank. With column 2 hidden, column 3's
                    ' value becomes the second subitem.
                    If Not tl.Columns(j).Visible Then Continue For
                    If node((j)) Is Nothing OrElse IsDBNull(node((j))) Then
                        tlvItem.SubItems.Add("")
                    Else
                        tlvItem.SubItems.Add(node((j)))
                    End If
                Next
            End If
            tlv.Items.Add(tlvItem)
            ' Children are added after their parent item, so the original nesting and order are
            ' kept.
            For k As Integer = 0 To node.Nodes.Count - 1
                NodeTransTreeListViewItemAdaptive(node.Nodes(k), tlvItem)
            Next
        Next
    End Sub
    ''' <summary>
    ''' treelist转换treelistview，子树节点
    ''' </summary>
    Sub NodeTransTreeListViewItemAdaptive(ByVal node As TreeListNode, ByRef tlvItem As TreeListViewItem)
        ' Recursion builds the child item for node, attaches it under tlvItem, then descends into
        ' node's own children.
        Dim StrText As String = ""
        If node((0)) Is Nothing Then
            StrText = ""
        Else
            StrText = node((0))
        End If
        Dim chilTlvItem As TreeListViewItem = New TreeListViewItem(StrText)
        ' Columns come from node.TreeList, so the visibility rules are those of the owning
        ' TreeList.
        If node.TreeList.Columns.Count > 1 Then
            For j As Integer = 1 To node.TreeList.Columns.Count - 1
                If Not node.TreeList.Columns(j).Visible Then Continue For
                ' As in top-level rows, Nothing and DBNull cells become empty text.
                If node((j)) Is Nothing OrElse IsDBNull(node((j))) Then
                    chilTlvItem.SubItems.Add("")
                Else
                    chilTlvItem.SubItems.Add(node((j)))
                End If
            Next
        End If
        tlvItem.Items.Add(chilTlvItem)
        ' A leaf node ends the recursion here.
        If node.Nodes.Count <= 0 Then Exit Sub
        For i As Integer = 0 To node.Nodes.Count - 1
            NodeTransTreeListViewItemAdaptive(node.Nodes(i), chilTlvItem)
        Next
    End Sub
End Class
