' Drives the detail pane, PDF export and column configuration of the auto report form. Clicking a
' level-1 bill row in the floor or measures tree builds a key from the section name and the hidden
' last column, then rebuilds the matching detail tree as class, component name and leaf rows.
' Double-clicking a leaf highlights its element in Revit. The column-setting, ordering and
' show-zero controls update shared state (lisCharacter, m_dicCharacter, s_isShowZero), then call
' InitData and RepaintData. The remaining helpers sync column configuration between
' PrjDocConfig.xml and the PROJECCONFIGColumn table, and load the dynamic property list.
Imports System.Windows.Forms
Imports ReportCommonLib
Imports System.Collections.Generic
Imports ReportCommonLib.GlobeDocumentInfos
Imports DevExpress.XtraTreeList.Columns
Imports Autodesk.Revit.DB
Imports ReportCommonLib.TJ
Imports System.Xml
Imports ProjectXmlAndImge
Imports ReportCommonLib.TJ.PubFunction
Imports RevitLib
Imports SqlDbOperating

Partial Public Class AutoColumnReportForm
    Inherits System.Windows.Forms.Form

#Region "新分部分项清单"

    ' （房间）清单集合


    '冲沟




    '施工冲沟



    '全过程冲沟

#Region "按构件属性分类汇总清单"

    '按构件属性分类汇总清单

#End Region

#End Region

#Region "导出PDF"
    ''' <summary>
    ''' Exports only the tree on the selected tab: index 0 uses FloorTreeList and index 1 uses
    ''' tlCSQD_auto. Any other index does nothing, and export runs only when Init returns True.
    ''' </summary>
    Private Sub btnImportPDF_Click(sender As Object, e As EventArgs) Handles btnImportPDF.Click

        Dim m_print As System.Drawing.Printing.PrintDocument = New Drawing.Printing.PrintDocument

        If tabControlFBFXQD_auto.SelectedIndex = 0 Then
            Dim rowsCount As Integer = 5

            Dim zdyhzReportToPDF As ZdyhzReport = New ReportCommonLib.ZdyhzReport
            If zdyhzReportToPDF.Init(FloorTreeList, m_print, rowsCount, m_FbNamePrintText, FloorTreeList.Columns, False, True, -1, ReportBaseClass.ReportMode.AutoCalculate, True, Nothing) Then
                zdyhzReportToPDF.ExportPDF()
            End If
        ElseIf tabControlFBFXQD_auto.SelectedIndex = 1 Then
            Dim rowsCount As Integer = 5

            Dim zdyhzReportToPDF As ZdyhzReport = New ReportCommonLib.ZdyhzReport
            If zdyhzReportToPDF.Init(tlCSQD_auto, m_print, rowsCount, m_FbNamePrintText, tlCSQD_auto.Columns, False, True, -1, ReportBaseClass.ReportMode.AutoCalculate, True, Nothing) Then
                zdyhzReportToPDF.ExportPDF()
            End If
        End If

    End Sub
#End Region

#Region "展开收缩清单明细"
    ''' <summary>
    ''' Acts only on the first selected node at level 2, which is a leaf row built by
    ''' BindFbDetailResult. Its third cell holds the fid string; levels 0 and 1 are grouping nodes
    ''' whose third cell is empty.
    ''' </summary>
    Private Sub tlFbfxqdmx_DoubleClick(sender As Object, e As EventArgs) Handles FloorDetailTreeList.DoubleClick
        If Me.FloorDetailTreeList.Selection Is Nothing OrElse Me.FloorDetailTreeList.Selection.Count = 0 Then Return

        Dim treeListNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.FloorDetailTreeList.Selection(0)
        If Not treeListNode.Level = 2 Then Return
        If treeListNode.Item(2) Is Nothing Then Return

        Dim fid As String = CStr(treeListNode.Item(2))
        Dim elementId As Integer = 0
        ' A blank fid ends here. Otherwise CInt turns it into the element id to center and
        ' highlight.
        If Trim(fid) = "" Then Return
        elementId = CInt(fid)
        ShowElementsCenterAndHighlight(PubModule.m_uidoc, elementId)
    End Sub

    Private Sub btnDetailSpread_Click(sender As Object, e As EventArgs) Handles btnDetailSpread.Click
        Me.FloorDetailTreeList.ExpandAll()
    End Sub

    Private Sub btnDetailCollapse_Click(sender As Object, e As EventArgs) Handles btnDetailCollapse.Click
        Me.FloorDetailTreeList.CollapseAll()
    End Sub

    ''' <summary>
    ''' Only a level-1 node yields a lookup key. For any other level, fbName and xmbh stay empty, so
    ''' BindFbDetailResult just clears the detail tree.
    ''' </summary>
    Private Sub tlFBFXGCLQD_auto_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles FloorTreeList.MouseClick
        Dim treeMultiSelection As DevExpress.XtraTreeList.TreeListMultiSelection = Me.FloorTreeList.Selection
        If Not treeMultiSelection Is Nothing AndAlso treeMultiSelection.Count <> 0 Then


            Dim fbName As String = ""
            Dim xmbh As String = ""

            Dim treeListNode As DevExpress.XtraTreeList.Nodes.TreeListNode = treeMultiSelection(0)
            If treeListNode.Level = 1 Then
                fbName = treeListNode.ParentNode.Item(1)
                ' The last column is the hidden m_DataResult column that UpdatePropertyColumn
                ' appends after all visible columns, so its index is Count - 1.
                xmbh = treeListNode.Item(Me.FloorTreeList.Columns.Count - 1)
            End If

            BindFbDetailResult(m_dicFbfxmxDataResultKeyIsFBNameAndXmbh, fbName, xmbh, Me.FloorDetailTreeList)

        End If
    End Sub

    Private Sub btnCSExpend_Click(sender As Object, e As EventArgs) Handles btnCSExpend.Click
        Me.CsDetailTreeList.ExpandAll()
    End Sub

    Private Sub btnCSCollapse_Click(sender As Object, e As EventArgs) Handles btnCSCollapse.Click
        Me.CsDetailTreeList.CollapseAll()
    End Sub

    ''' <summary>
    ''' Same as the floor-detail double-click, applied to the measures detail tree.
    ''' </summary>
    Private Sub tlcsqdmx_DoubleClick(sender As Object, e As EventArgs) Handles CsDetailTreeList.DoubleClick
        If Me.CsDetailTreeList.Selection Is Nothing OrElse Me.CsDetailTreeList.Selection.Count = 0 Then Return

        Dim treeListNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.CsDetailTreeList.Selection(0)
        If Not treeListNode.Level = 2 Then Return
        If treeListNode.Item(2) Is Nothing Then Return

        Dim fid As String = CStr(treeListNode.Item(2))
        Dim elementId As Integer = 0
        If Trim(fid) = "" Then Return
        elementId = CInt(fid)
        ShowElementsCenterAndHighlight(PubModule.m_uidoc, elementId)
    End Sub

    ''' <summary>
    ''' Mirrors the floor click handler, but reads tlCSQD_auto and fills CsDetailTreeList from the
    ''' measures dictionary.
    ''' </summary>
    Private Sub tlCSQD_auto_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles tlCSQD_auto.MouseClick
        Dim treeMultiSelection As DevExpress.XtraTreeList.TreeListMultiSelection = Me.tlCSQD_auto.Selection
        If Not treeMultiSelection Is Nothing AndAlso treeMultiSelection.Count <> 0 Then


            Dim fbName As String = ""
            Dim xmbh As String = ""

            Dim treeListNode As DevExpress.XtraTreeList.Nodes.TreeListNode = treeMultiSelection(0)
            If treeListNode.Level = 1 Then
                fbName = treeListNode.ParentNode.Item(1)
                xmbh = treeListNode.Item(Me.tlCSQD_auto.Columns.Count - 1)
            End If

            BindFbDetailResult(m_dicCsmxDataResultKeyIsFBNameAndXmbh, fbName, xmbh, Me.CsDetailTreeList)

        End If
    End Sub

    ''' <summary>
    ''' 加载构件扣减信息
    ''' </summary>
    ''' <param name="dicDataResultKeyIsFBNameAndXmbh"></param>
    ''' <param name="fbName"></param>
    ''' <param name="xmbh"></param>
    Private Sub BindFbDetailResult(dicDataResultKeyIsFBNameAndXmbh As Dictionary(Of String, ArrayList),
                                   fbName As String,
                                   xmbh As String, ByRef tlDest As DevExpress.XtraTreeList.TreeList)
        Dim listResult As ArrayList = Nothing

        ' Clearing first means every early return below leaves the detail tree empty rather than
        ' showing the previous selection.
        tlDest.Nodes.Clear()

        If String.IsNullOrWhiteSpace(fbName) OrElse String.IsNullOrWhiteSpace(xmbh) Then
            Return
        End If

        If Not dicDataResultKeyIsFBNameAndXmbh Is Nothing AndAlso dicDataResultKeyIsFBNameAndXmbh.Count <> 0 Then
            ' The key is the plain concatenation with no separator; for example fbName "A" and
            ' xmbh "01" look up "A01".
            If dicDataResultKeyIsFBNameAndXmbh.ContainsKey(fbName + xmbh) Then
                listResult = dicDataResultKeyIsFBNameAndXmbh.Item(fbName + xmbh)
            End If
        End If

        If listResult Is Nothing OrElse listResult.Count = 0 Then Return

        '根据qh、level、name 进行排序
        listResult.Sort(New FBDetailResultOrder())

        ' Groups the sorted rows two levels deep, by cptclass and then by Gj_name. Rows are
        ' appended in sequence, so each name list keeps the sorted order.
        Dim dicCptClass As New Dictionary(Of String, Dictionary(Of String, ArrayList))

        Dim cptClass As String
        Dim dicGjName As Dictionary(Of String, ArrayList) = Nothing
        Dim listComponentResult As ArrayList = Nothing
        For Each componentResult As ReportCommonLib.DataResluts In listResult
            cptClass = componentResult.cptclass
            ' Rows with a blank class are dropped. A row with a blank Gj_name is dropped too, but
            ' only after its class entry exists, so that class can appear as a node with no
            ' children.
            If String.IsNullOrWhiteSpace(cptClass) Then Continue For

            If dicCptClass.ContainsKey(cptClass) Then
                dicGjName = dicCptClass.Item(cptClass)
            Else
                dicGjName = New Dictionary(Of String, ArrayList)
                dicCptClass.Add(cptClass, dicGjName)
            End If

            If String.IsNullOrWhiteSpace(componentResult.Gj_name) Then Continue For

            If dicGjName.ContainsKey(componentResult.Gj_name) Then
                listComponentResult = dicGjName.Item(componentResult.Gj_name)
            Else
                listComponentResult = New ArrayList
                dicGjName.Add(componentResult.Gj_name, listComponentResult)
            End If
            listComponentResult.Add(componentResult)
        Next


        Dim treeListNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
        Dim treeListNode2 As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
        For Each cptKey As String In dicCptClass.Keys
            ' Every node carries three cells: name, result and fid. Grouping nodes leave fid
            ' empty, which the double-click handlers rely on.
            treeListNode = tlDest.Nodes.Add(New String() {cptKey, "", ""})
            If dicCptClass.Values Is Nothing OrElse dicCptClass.Values.Count = 0 Then Continue For
            For Each gjwName As String In dicCptClass.Item(cptKey).Keys
                treeListNode2 = treeListNode.Nodes.Add(New String() {gjwName, "", ""})


                If dicCptClass.Item(cptKey).Item(gjwName) Is Nothing OrElse dicCptClass.Item(cptKey).Item(gjwName).Count = 0 Then Continue For


                ' Each leaf shows its raw result, and non-blank results are summed into the name
                ' node's second cell. For example, "1.5" and "2.25" give 3.75; a blank result
                ' still gets a leaf but adds nothing.
                Dim resultTotal As Double = 0.0
                For Each componentDetail As ReportCommonLib.DataResluts In dicCptClass.Item(cptKey).Item(gjwName)
                    treeListNode2.Nodes.Add(New String() {componentDetail.position, componentDetail.result, componentDetail.fid})
                    If Not String.IsNullOrWhiteSpace(componentDetail.result) Then
                        resultTotal += componentDetail.result
                    End If
                Next
                treeListNode2.Item(1) = resultTotal
            Next
        Next

        tlDest.ExpandAll()
    End Sub

    ''' <summary>
    ''' Toggles the detail panel of whichever tab is selected, so each tab keeps its own collapsed
    ''' state.
    ''' </summary>
    Private Sub btnShowDetail_Click(sender As Object, e As EventArgs) Handles btnShowDetail.Click
        Select Case Me.tabControlFBFXQD_auto.SelectedIndex
            Case 0
                Me.SplitContainer_fbfxqdmx.Panel2Collapsed = Not Me.SplitContainer_fbfxqdmx.Panel2Collapsed
            Case 1
                Me.SplitContainer_csqdmx.Panel2Collapsed = Not Me.SplitContainer_csqdmx.Panel2Collapsed
        End Select
    End Sub

#End Region


#Region "是否显示零"

    ''' <summary>
    ''' Stores the flag first, because the section tree rebind receives it. InitData and RepaintData
    ''' then rebuild the data and the display.
    ''' </summary>
    Private Sub chkShowZero_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowZero.CheckedChanged
        s_isShowZero = Me.chkShowZero.Checked

        BindFBName_Auto(m_dicNotShowResultType, s_isShowZero, Me.tvFBName_auto)
        InitData()

        RepaintData()
    End Sub


#End Region


#Region "字段设置"


    ''' <summary>
    ''' FilterCharacterFrm is shown modally, and only a Yes result continues. The CharacterOrderFrm
    ''' here is never shown; it is used only to load the property list into lisCharacter and the
    ''' ordering into m_dicCharacter.
    ''' </summary>
    Private Sub btnColumnSet_Click(sender As Object, e As EventArgs) Handles btnColumnSet.Click

        Dim columnsettingFrm = New FilterCharacterFrm()
        columnsettingFrm.ShowDialog()

        If columnsettingFrm.DialogResult = DialogResult.Yes Then
            Dim characterOrderFrm = New CharacterOrderFrm
            '加载构件属性
            characterOrderFrm.LoadCharacter(lisCharacter)
            '加载排序
            characterOrderFrm.LoadOrderCharacter(m_dicCharacter)


            ' Only the selected tab's tree gets new columns. They must exist before InitData so
            ' the rows bind to the new field names.
            If Me.tabControlFBFXQD_auto.SelectedIndex = 0 Then
                UpdatePropertyColumn(Me.FloorTreeList)
            ElseIf Me.tabControlFBFXQD_auto.SelectedIndex = 1 Then
                UpdatePropertyColumn(Me.tlCSQD_auto)
            End If

            InitData()

            Dim qdde As TJ.AutoQDDEApplication = New TJ.AutoQDDEApplication()
            ' Reapplies bill matching with the updated property list in the 手动算量 mode, filling the
            ' unmatched bill and quota dictionaries.
            qdde.ApplyQDByZdyResult(lisCharacter, m_dicUnMatchedQD, m_dicUnMatchedDE, TJ.AutoMode.手动算量)

            Dim getdata As ReportCommonLib.GetDataClass = New ReportCommonLib.GetDataClass

            ' The collections are cleared before the refetch so the new results replace the old
            ' ones.
            ClearDataCollection()
            getdata.GetDataResluts_AutoQDDE(mode, m_dicNotShowResultClassname, autoQdkResultCol, autoDekResultCol, autoCsqdResultcol, autoCsdeResultCol,
                    autoSgqdkResultCol, autoSgDekResultCol, autoSgCsqdResultcol, autoSgCsdeResultCol,
                    autoUnionqdkResultCol, autoUnionDekResultCol, autoUnionCsqdResultcol, autoUnionCsdeResultCol)

            RepaintData()
        End If



    End Sub

#End Region

#Region "排序"

    ''' <summary>
    ''' The ordering dialog changes only m_dicCharacter, so columns are left as they are and the
    ''' data is just rebuilt and repainted.
    ''' </summary>
    Private Sub btnOrder_Click(sender As Object, e As EventArgs) Handles btnOrder.Click

        Dim characterOrderFrm = New CharacterOrderFrm


        characterOrderFrm.ShowDialog()

        If characterOrderFrm.DialogResult = DialogResult.Yes Then
            '加载排序
            characterOrderFrm.LoadOrderCharacter(m_dicCharacter)
            InitData()

            RepaintData()

        End If
    End Sub

#End Region

#Region "设置列宽度"
    ''' <summary>
    ''' Splits the control width evenly over all columns, the hidden one included. For example,
    ''' width 900 with 5 visible columns plus the hidden one gives 150 each, so the visible columns
    ''' total 750.
    ''' </summary>
    Private Sub SetColumnWidth(ByRef tl As DevExpress.XtraTreeList.TreeList)
        Dim totalWidth As Integer = tl.Width
        Dim fWidth As Double = totalWidth / tl.Columns.Count

        For Each ctn As TreeListColumn In tl.Columns
            ctn.Width = fWidth
        Next
    End Sub
#End Region

#Region "动态添加列数据"

    ''' <summary>
    ''' Rebuilds columns as static ones followed by the dynamic property ones. Each is read-only,
    ''' fixed in position, not sortable or filterable but resizable, and centered. FieldName equals
    ''' the caption, so bound data must use those names.
    ''' </summary>
    Private Sub UpdatePropertyColumn(ByRef tl As DevExpress.XtraTreeList.TreeList)


        '列头扩充
        tl.Columns.Clear()
        '扩充后的列头暂时显示静态列 + 动态列
        Dim headersName As New List(Of String)()
        headersName.AddRange(lisStaticColumn)
        headersName.AddRange(lisCharacter)

        For Each columnName As String In headersName
            Dim ctn As New DevExpress.XtraTreeList.Columns.TreeListColumn
            ctn.Caption = columnName
            ctn.FieldName = columnName
            ctn.Visible = True
            ctn.OptionsColumn.AllowEdit = False
            ctn.OptionsColumn.AllowMove = False
            ctn.OptionsColumn.AllowSort = False
            ctn.OptionsColumn.AllowSize = True
            ctn.OptionsColumn.ReadOnly = True
            ctn.OptionsFilter.AllowFilter = False

            tl.Columns.Add(ctn)
            ctn.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center

            ctn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Next

        ' Appended last and hidden, so the click handlers can read it at index Columns.Count - 1.
        Dim dataResultColumn As New TreeListColumn()
        dataResultColumn.Caption = m_DataResult
        dataResultColumn.FieldName = m_DataResult
        dataResultColumn.Visible = False
        tl.Columns.Add(dataResultColumn)


        SetColumnWidth(tl)
    End Sub

#End Region


    ''' <summary>
    ''' Reads the Column elements of PrjDocConfig.xml and counts matching rows in PROJECCONFIGColumn
    ''' by FileName. The loop exits on the first element either way, so only that element decides
    ''' the result; with no Column elements the default False is returned.
    ''' </summary>
    Private Function IsNullColumnData() As Boolean
        Dim isNull As Boolean
        Dim xmlDoc As XmlDocument = New XmlDocument()
        Dim PrjSysxmlPath As String
        PrjSysxmlPath = SysPath & "Command\PrjDocConfig.xml"
        Dim doc As New ProjectXmlAndImge.docConfigLib
        xmlDoc = doc.loadXml(PrjSysxmlPath)

        Dim xmlNodeList2 As XmlNodeList
        xmlNodeList2 = xmlDoc.GetElementsByTagName("Column")

        For Each xe As XmlElement In xmlNodeList2
            Dim strSql As String
            ' Single quotes are doubled so the FileName fits inside the SQL string literal.
            strSql = String.Format("select count(*) from PROJECCONFIGColumn where FileName = '{0}' ", xe.GetAttribute("FileName").Replace("'", "''"))

            Dim resultDs As DataSet = Nothing
            g_db.QueryInterfacePara(strSql, resultDs, "")
            ' A count of zero means the table has no rows for that FileName, giving True.
            If resultDs.Tables(0).Rows(0)(0) = 0 Then
                isNull = True
                Exit For
            Else
                isNull = False
                Exit For
            End If
        Next
        Return isNull
    End Function

    ''' <summary>
    ''' Deletes every row in PROJECCONFIGColumn, then inserts one row per child of each Column
    ''' element, tagged with the parent's FileName. Any exception is caught and ignored; rows
    ''' already inserted remain and the delete is not undone.
    ''' </summary>
    Private Sub WriteColumnData()
        Dim xmlDoc As XmlDocument = New XmlDocument()
        Dim PrjSysxmlPath As String
        PrjSysxmlPath = SysPath & "Command\PrjDocConfig.xml"
        Try
            Dim doc As New ProjectXmlAndImge.docConfigLib
            xmlDoc = doc.loadXml(PrjSysxmlPath)

            Dim xmlNodeList2 As XmlNodeList
            xmlNodeList2 = xmlDoc.GetElementsByTagName("Column")

            Dim strSql As String = ""

            strSql = "delete PROJECCONFIGColumn;"
            g_db.SqlParameters.Clear()
            g_db.ExecSQLPara(strSql, True, "strFileName", CommandType.Text)

            For Each xe As XmlElement In xmlNodeList2
                For Each col As XmlElement In xe.ChildNodes
                    ' The Num, TextAlignment and ImageAlignment attributes go through CInt, so
                    ' they are expected to hold integers.
                    Dim column As Tuple(Of String, Integer, Integer, Integer) = New Tuple(Of String, Integer, Integer, Integer)(col.GetAttribute("Column"), CInt(col.GetAttribute("Num")), CInt(col.GetAttribute("TextAlignment")), CInt(col.GetAttribute("ImageAlignment")))
                    strSql = String.Format("insert into PROJECCONFIGColumn(Num,Column,TextAlignment,ImageAlignment,FileName) values('{0}','{1}','{2}','{3}','{4}')", column.Item2, column.Item1.Replace("'", "''"), column.Item3, column.Item4, xe.GetAttribute("FileName").Replace("'", "''"))
                    g_db.ExecSQLPara(strSql, True, "", CommandType.Text)

                Next
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Replaces the caller's list with a new one and fills it from the first field of each row of
    ''' m_aototSql, ordered by a.ord ascending. Null values are skipped. If the query fails or
    ''' returns no table, the caller receives the empty list.
    ''' </summary>
    Public Sub LoadStaticCharacter(ByRef lisCharacter As List(Of String))

        lisCharacter = New List(Of String)

        Dim strSql As String = m_aototSql + " order by a.ord asc"

        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()

        If Not g_db.QueryInterfacePara(strSql, ds, "") OrElse ds.Tables.Count = 0 Then Return
        For Each dataRow As DataRow In ds.Tables(0).Rows
            If Not IsDBNull(dataRow(0)) AndAlso Not dataRow(0) Is Nothing Then
                lisCharacter.Add(CStr(dataRow(0)))
            End If
        Next
    End Sub

End Class
