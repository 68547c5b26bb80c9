' Builds the stage-computation form's data when it loads. It collects visible Revit ceilings and
' floors, sorts them, and records their names and lookup values in instance and shared
' dictionaries. It then binds them into several tree views and pulls quantity and stage ration
' results through ReportCommonLib.GetDataClass. Finally it loads the ration catalog and material
' tables from two database files beside the assembly. Order matters: the stage list must exist
' before the section lookup and tree binding use m_listStage, and the shared s_ dictionaries and
' collections are only ever added to, never cleared here.
Imports System.Data.SqlClient
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Windows
Imports System.Drawing
Imports System.Reflection

Imports System.IO
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Media.Media3D
Imports System.Linq
Imports System.Collections.Generic
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.DB.Analysis
Imports RevitLib.GeoElement
Imports NPOI.HSSF.Record.AutoFilter
Imports RevitLib
Imports SqlDbOperating

Partial Public Class StageComputeResultFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Load handler that runs the whole preparation sequence; if the document has no qualifying
    ''' stage it returns early, so nothing after the stage list is bound and m_isLoad is not reset.
    ''' </summary>
    Private Sub RoomComputeResultForm_Load(sender As Object, e As EventArgs)

        Me.TabQDItem.SelectedIndex = 0
        ' Must run before GetRationReultRound, because it sets the precision combo box to index 2
        ' and the precision is then read from that box's text.
        SetControlProperty()
        GetRationReultRound()
        ' Also fills m_colStagenameKeyIsId; the result is Nothing when no visible ceiling or floor
        ' exists.
        m_listStage = GetListStage(m_doc, m_colStagenameKeyIsId)
        If m_listStage Is Nothing OrElse m_listStage.Count = 0 Then
            Return
        End If

        ' Reads m_listStage, so it depends on the assignment above.
        GetSectionNameKeyIsClassname(m_colSectionNameKeyIsClassname)
        BindStageNameToComboBox(m_listStage)

        AddTreenodeBySelectedStage(True, False, Me.chkComBoxStage, m_listStage, Me.tvStageTypeName)
        BindStageName(Me.tvSwl, m_listStage)
        BindStageName(Me.tvQDDE, m_listStage)
        GetFloorNum(m_listFloor)

        ' All three tables merge into the same shared dictionary; later rows extend existing floor
        ' and classname entries instead of replacing them.
        GetClassnameAndElemenetName("CSRA", s_dicFloorElemenetName)
        GetClassnameAndElemenetName("CSRC", s_dicFloorElemenetName)
        GetClassnameAndElemenetName("CSRD", s_dicFloorElemenetName)

        Dim grClass As New ReportCommonLib.GetDataClass()
        grClass.mode = ReportCommonLib.GetDataClass.CalculationMode.ModelMode
        grClass.GetDataResluts(mode, Nothing, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, Nothing, Nothing, Nothing, Nothing)
        grClass.GetZDYDataResluts(mode, Nothing, False, swlResultCol, Nothing, Nothing, Nothing, Nothing)
        grClass.GetZDYDataResluts(mode, Nothing, True, swlQDResultCol, Nothing, Nothing, Nothing, Nothing)

        ' The Boolean pair differs per call and each result lands in its own dictionary: (False,
        ' True) for m_dicStageRation, (True, False) for the ZDY set, (True, True) for the ZDYQD
        ' set.
        grClass.GetStageRationData(False, True, m_dicStageRation)
        grClass.GetStageRationData(True, False, m_dicStageRationZDY)
        grClass.GetStageRationData(True, True, m_dicStageRationZDYQD)
        RationDataPreparation()

        ' Selects and highlights the first stage node, loads its data, then runs the detail-list
        ' click handler directly with no sender so the first view is populated without user
        ' action.
        If tvStageTypeName IsNot Nothing AndAlso Me.tvStageTypeName.Nodes.Count > 0 Then
            tvStageTypeName.SelectedNode = Me.tvStageTypeName.Nodes(0)
            tvStageTypeName.Nodes(0).BackColor = System.Drawing.Color.SkyBlue
            LoadStageData(Me.tvStageTypeName.Nodes(0), tvStageTypeName, True)
            tlSwlMx_Click(Nothing, Nothing)
        End If
        ' Cleared only when loading reaches the end.
        m_isLoad = False

    End Sub

    ''' <summary>
    ''' 设置控件
    ''' </summary>
    Private Sub SetControlProperty()
        Me.cbBoxResultRound.SelectedIndex = 2

        Me.tvStageTypeName.Dock = DockStyle.Fill
        Me.TabQDItem.Dock = DockStyle.Fill
        Me.dgvDEMatName.Dock = DockStyle.Fill

        Me.tbCatalog.Dock = DockStyle.Fill
        Me.tbCatalog.SelectedIndex = 1
        Me.tvCatalog.Dock = DockStyle.Fill

        Me.tlRation.OptionsBehavior.ReadOnly = True
    End Sub

    ''' <summary>
    ''' 获取定额结果精度
    ''' </summary>
    Private Sub GetRationReultRound()
        ' Maps the chosen text to decimal places plus one, e.g. "零" gives 1 and "小数点后2位" gives 3;
        ' text matching no case leaves m_resultRoundCount unchanged.
        Select Case cbBoxResultRound.Text
            Case "零"
                m_resultRoundCount = 1
            Case "小数点后一位"
                m_resultRoundCount = 2
            Case "小数点后2位"
                m_resultRoundCount = 3
            Case "小数点后3位"
                m_resultRoundCount = 4
            Case "小数点后4位"
                m_resultRoundCount = 5
            Case "小数点后5位"
                m_resultRoundCount = 6
        End Select
    End Sub

    ''' <summary>
    ''' 定额数据准备
    ''' </summary>
    Private Sub RationDataPreparation()
        ' Each reader must connect before querying; the catalog tree is bound while the ration
        ' connection is still open and before Disconnection.
        Dim rdClass As New RationDataClass
        Dim strPath As String = String.Empty
        ' The database files are expected in the same folder as the executing assembly, not the
        ' working directory.
        strPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\Ration2.db"
        rdClass.m_filePath = strPath
        rdClass.Connection()
        rdClass.GetAllRationCatalog()
        rdClass.GetRationCatalogLevel1()
        rdClass.GetRationCatalogLevel2()
        rdClass.GetRationCatalogLevel3()
        ' m_dicRation is copied only after this call has filled it on the reader.
        rdClass.GetRationKeyIsRationCatalogId()
        m_dicRation = rdClass.m_dicRation
        rdClass.GetRationContent()
        m_dicRationContent = rdClass.m_dicRationContent
        BindRationCatalog(rdClass, Me.tvCatalog)
        rdClass.Disconnection()

        Dim strPath2 As String = String.Empty
        Dim bsClass As New RationBasics
        strPath2 = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\Basics.db"
        bsClass.m_filePath = strPath2
        bsClass.Connection()
        ' The three material dictionaries are copied after all three loading calls complete.
        bsClass.GetMaterialKeyIsBH()
        bsClass.GetMaterialKeyIsID()
        bsClass.GetMaterialElement()
        m_dicCLBKeyIsBh = bsClass.m_dicCLBKeyIsBH
        m_dicCLBKeyIsID = bsClass.m_dicCLBKeyIsID
        m_dicCLZC = bsClass.m_dicCLZC
        bsClass.GetAllRationCategory()
        bsClass.GetRationCatagoryLevel1()
        bsClass.GetRationCatagoryLevel2()
        m_dicCLLB1 = bsClass.m_dicCLLB1
        m_dicCLLB2 = bsClass.m_dicCLLB2
        bsClass.Disconnection()
    End Sub

    ''' <summary>
    ''' 绑定定额目录
    ''' </summary>
    Private Sub BindRationCatalog(ByVal rdClass As RationDataClass, ByRef tvLog As TreeView)
        ' Builds a three-level tree by matching each child's parentId against its parent's key; a
        ' level-2 or level-3 entry whose parent is not in the level above never appears. Each
        ' node's Tag holds the catalog id.
        tvLog.Nodes.Clear()
        For Each kvp As KeyValuePair(Of Integer, RationCatalog) In rdClass.m_dicRationCatalog1
            Dim node As New TreeNode
            node.Text = kvp.Value.catalogName
            node.Tag = kvp.Key
            tvLog.Nodes.Add(node)
            ' The full level-2 dictionary is rescanned for every level-1 node, and level 3 for
            ' every matching level-2 node.
            For Each kvp2 As KeyValuePair(Of Integer, RationCatalog) In rdClass.m_dicRationCatalog2
                If kvp2.Value.parentId = kvp.Key Then
                    Dim node2 As New TreeNode
                    node2.Text = kvp2.Value.catalogName
                    node2.Tag = kvp2.Key
                    node.Nodes.Add(node2)
                    For Each kvp3 As KeyValuePair(Of Integer, RationCatalog) In rdClass.m_dicRationCatalog3
                        If kvp3.Value.parentId = kvp2.Key Then
                            Dim node3 As New TreeNode
                            node3.Text = kvp3.Value.catalogName
                            node3.Tag = kvp3.Key
                            node2.Nodes.Add(node3)
                        End If
                    Next
                End If
            Next
        Next
        tvLog.CollapseAll()
    End Sub
    ''' <summary>
    '''获取排序后的楼地面、天花构件
    ''' </summary>
    Private Function GetListStage(ByVal doc As Document, ByRef colStagenameKeyIsId As Collection) As List(Of Element)
        ' Returns Nothing when no stage qualifies; otherwise returns the stages in StageOrder
        ' order and records names in the shared dictionaries as a side effect.
        Dim listStageAll As List(Of Element) = GetStage(doc)
        If listStageAll Is Nothing OrElse listStageAll.Count = 0 Then
            Return Nothing
        End If
        Dim stageAllArray As New ArrayList()
        For Each elem As Element In listStageAll
            stageAllArray.Add(elem)
        Next

        ' ArrayList.Sort is used because StageOrder is passed as a non-generic comparer.
        stageAllArray.Sort(New StageOrder())

        Dim listStage As New List(Of Element)
        For Each item As Element In stageAllArray
            listStage.Add(item)
            ' The Collection stores the name as item and the element id as key; the Contains check
            ' avoids the exception Collection.Add raises on a duplicate key.
            If Not colStagenameKeyIsId.Contains(item.Id.IntegerValue) Then
                colStagenameKeyIsId.Add(item.Name, item.Id.IntegerValue)
            End If
            ' Every stage name starts enabled (True) in both filters; a name already present keeps
            ' its existing flag.
            If Not s_dicZdyStageName.ContainsKey(item.Name) Then s_dicZdyStageName.Add(item.Name, True)
            If Not s_dicQddeStageName.ContainsKey(item.Name) Then s_dicQddeStageName.Add(item.Name, True)
            If Not s_dicStageName.ContainsKey(item.Name) Then
                ' The lookup value comes from the element's type, read through m_doc; a stage with
                ' a blank value gets no entry, so a later element of the same name may still add
                ' one.
                Dim stageName As String = RevitLib.RevitDBOClass.GetProperValue(m_doc.GetElement(item.GetTypeId()), m_doc, "CATALOG_LOOKUP")
                If Not String.IsNullOrWhiteSpace(stageName) Then

                    Dim colCeilingTypeID As New Collection
                    ' "无" is stripped before splitting on commas, and duplicates are dropped, e.g.
                    ' "A,B,A" becomes a Collection with keys A and B, each storing its own text.
                    stageName = stageName.Replace("无", "")
                    Dim arrayCeilingTypeID() As String = stageName.Split(",")
                    For Each id As String In arrayCeilingTypeID
                        If colCeilingTypeID.Contains(id) = False Then
                            colCeilingTypeID.Add(id, id)
                        End If
                    Next
                    s_dicStageName.Add(item.Name, colCeilingTypeID)
                End If
            End If
        Next
        Return listStage
    End Function

    ''' <summary>
    ''' 获取天花、楼地面构件
    ''' </summary>
    Private Function GetStage(doc As Document) As List(Of Element)
        ' Only placed instances are collected, not ceiling or floor types.
        Dim ceilingListElements As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Ceiling)).WhereElementIsNotElementType.ToElements.ToList
        Dim floorListElements As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Floor)).WhereElementIsNotElementType.ToElements.ToList
        Dim listStageAll As New List(Of Element)
        listStageAll.AddRange(ceilingListElements)
        listStageAll.AddRange(floorListElements)

        ' The combined list is never Nothing here, so only the empty case can return.
        If listStageAll Is Nothing OrElse listStageAll.Count = 0 Then
            Return Nothing
        End If

        Dim listStage As New List(Of Element)
        For Each stage As Element In listStageAll
            ' Keeps an element only when its type's property named m_Room_Section_TypeName equals
            ' m_Room_Section_Visible; the result can be an empty list rather than Nothing.
            If RevitLib.RevitDBOClass.GetPropertyValue(doc.GetElement(stage.GetTypeId), m_Room_Section_TypeName, doc) = m_Room_Section_Visible Then
                listStage.Add(stage)
            End If
        Next
        Return listStage
    End Function

    ''' <summary>
    ''' 获取Table楼层——截面名称,classname
    ''' </summary>
    Private Sub GetSectionNameKeyIsClassname(ByRef colSectionNameKeyIsClassname As Collection)
        ' Clears first, so the collection is empty when there are no stages or the query fails.
        colSectionNameKeyIsClassname.Clear()
        If m_listStage Is Nothing OrElse m_listStage.Count = 0 Then Return
        Dim tableName As String = "JZBK"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(tableName, ds, "SELECT * FROM  ") = True Then
            Dim dataRows As DataRowCollection = ds.Tables(0).Rows
            For Each row As DataRow In dataRows
                Dim k_Name As String = row("BKMC")
                Dim isReturn As Boolean = False
                ' A row is kept when any stage's lookup text contains its BKMC value as a
                ' substring.
                For Each stage As Element In m_listStage
                    Dim stageName As String = RevitDBOClass.GetProperValue(m_doc.GetElement(stage.GetTypeId), m_doc, "CATALOG_LOOKUP")

                    If Not String.IsNullOrWhiteSpace(stageName) AndAlso stageName.Contains(k_Name) Then
                        isReturn = True
                        Exit For
                    End If
                Next
                If isReturn Then
                    Dim classname As String = row("XMC")
                    If String.IsNullOrWhiteSpace(k_Name) = False AndAlso String.IsNullOrWhiteSpace(classname) = False Then
                        ' Each XMC entry becomes a key mapping to the row's BKMC name, e.g. BKMC
                        ' "K1" with XMC "S1,S2" gives S1→K1 and S2→K1; a section already present
                        ' keeps the first name stored.
                        classname = classname.Replace("无", "")
                        Dim arraySections() As String = classname.Split(",")
                        If Not arraySections Is Nothing AndAlso arraySections.Length <> 0 Then
                            For Each section As String In arraySections
                                If colSectionNameKeyIsClassname.Contains(section) = False Then
                                    colSectionNameKeyIsClassname.Add(k_Name, section)
                                End If
                            Next
                        End If
                    End If
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取楼层数
    ''' </summary>
    Private Sub GetFloorNum(ByRef listFloor As List(Of Level))
        ' Only levels returned by Elevation.GetProjectFloorLevel are considered, and listFloor is
        ' replaced by that result.
        listFloor = Elevation.GetProjectFloorLevel(m_doc, (New FilteredElementCollector(m_doc)).OfClass(GetType(Level)).ToElements.ToList, Nothing)
        If listFloor Is Nothing OrElse listFloor.Count = 0 Then Return
        For Each lvl As Element In listFloor
            ' Floor names go into the shared s_colFloorNum with the name as both item and key, so
            ' each appears once.
            Dim Floorname As String = RevitLib.RevitDBOClass.GetProperValue(lvl, m_doc, "CATALOG_LOOKUP_HOST")
            If Not String.IsNullOrWhiteSpace(Floorname) AndAlso s_colFloorNum.Contains(Floorname) = False Then
                s_colFloorNum.Add(Floorname, Floorname)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a nested map floor (zh) → classname → set of element names, with True as a
    ''' placeholder value. Rows (1F, A, X) and (1F, A, Y) give {1F: {A: {X, Y}}}.
    ''' </summary>
    Private Sub GetClassnameAndElemenetName(ByVal tableName As String, ByRef dicFloorElemenetName As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Boolean))))
        Dim select_Str = "SELECT * FROM " + tableName
        Dim data As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(select_Str, data, "SELECT * FROM  ") = True Then
            Dim d_ClassName As Dictionary(Of String, Dictionary(Of String, Boolean)) = Nothing
            Dim d_floorname As Dictionary(Of String, Boolean) = Nothing
            If data IsNot Nothing AndAlso data.Tables.Count > 0 Then

                For Each row As DataRow In data.Tables(0).Rows
                    Dim floor_Name As String = ""
                    Dim classname As String = ""
                    Dim elementname As String = ""

                    ' DBNull columns become empty strings, and the check below skips any row with
                    ' a blank floor, classname or element name.
                    If Not IsDBNull(row("zh")) Then floor_Name = CStr(row("zh"))
                    If Not IsDBNull(row("classname")) Then classname = CStr(row("classname"))
                    If Not IsDBNull(row("elementname")) Then elementname = CStr(row("elementname"))

                    If Not String.IsNullOrWhiteSpace(floor_Name) AndAlso Not String.IsNullOrWhiteSpace(classname) AndAlso Not String.IsNullOrWhiteSpace(elementname) Then
                        ' Existing inner dictionaries are reused so rows from several tables and
                        ' rows of the same floor accumulate.
                        If dicFloorElemenetName.ContainsKey(floor_Name) Then
                            d_ClassName = dicFloorElemenetName(floor_Name)
                        Else
                            d_ClassName = New Dictionary(Of String, Dictionary(Of String, Boolean))
                            dicFloorElemenetName.Add(floor_Name, d_ClassName)
                        End If

                        If d_ClassName.ContainsKey(classname) = True Then
                            d_floorname = d_ClassName(classname)
                        Else
                            d_floorname = New Dictionary(Of String, Boolean)
                            d_ClassName.Add(classname, d_floorname)
                        End If

                        If Not d_floorname.ContainsKey(elementname) Then
                            d_floorname.Add(elementname, True)
                        End If
                    End If
                Next
            End If
            data = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Adds one root node per item, using its sub-item texts as column values, then recurses into
    ''' its children through the node overload. An item with no sub-items is skipped together with
    ''' all its children.
    ''' </summary>
    Public Shared Sub LoadTreelist(ByVal rootItems As Microsoft.VisualBasic.Collection, ByRef treelist As DevExpress.XtraTreeList.TreeList)
        For Each item As TreeListViewItem In rootItems
            If item.SubItems.Count > 0 Then
                Dim values() As Object = New Object((item.SubItems.Count - 1)) {}
                For i = 0 To item.SubItems.Count - 1
                    values(i) = item.SubItems(i).Text
                Next
                Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = treelist.Nodes.Add(values)
                If item.Items.Count > 0 Then
                    For i = 0 To item.Items.Count - 1
                        LoadTreelist(item.Items(i), node)
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds the item as a child of the given node with its sub-item texts as column values and
    ''' recurses the same way; an item without sub-items is skipped with its descendants.
    ''' </summary>
    Public Shared Sub LoadTreelist(ByVal item As TreeListViewItem, ByRef node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        If item.SubItems.Count > 0 Then
            Dim values() As Object = New Object((item.SubItems.Count - 1)) {}
            For i = 0 To item.SubItems.Count - 1
                values(i) = item.SubItems(i).Text
            Next
            Dim Subnode As DevExpress.XtraTreeList.Nodes.TreeListNode = node.Nodes.Add(values)
            If item.Items.Count > 0 Then
                For i = 0 To item.Items.Count - 1
                    LoadTreelist(item.Items(i), Subnode)
                Next
            End If
        End If
    End Sub

End Class
