' Drives a Revit form for editing named display schemes, each a list of per-view-type component
' styles with fill color, fill pattern, line color and line pattern. On load it reads defaults
' from an XML file beside the assembly and flattens them per view type, then prefers any schemes
' saved in a database table. The allProject dictionary holds every scheme, while the grid is bound
' to separate copies, mostly made by TransToNew, and cell edits come back through
' GvwCompentPic_CellValueChanged, so that handler and the view filter must agree on how view types
' match. Schemes can be added, copied, renamed, deleted, restored, exported to and imported from
' .xls, saved back to the database, and applied to chosen views through an external event.
Imports System.IO
Imports System.Xml
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports ProjectXmlAndImge
Imports DataStructureLib
Imports PlaneDrawLib.PlotSettingFrm
Imports SqlDbOperating
Imports System.Text.RegularExpressions
Imports DevExpress.XtraGrid.Views.Base
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Public Class CompSet
    ''' <summary>
    ''' Revit document that pattern names are read from; it has to be set before the form loads,
    ''' because CompSet_Load queries it straight away.
    ''' </summary>
    Public doc As Document
    ''' <summary>
    ''' Built-in default scheme: the XML entries for each view type named in SetInfo, flattened in
    ''' that order with StylePic set to the view type.
    ''' </summary>
    Public listofPicNameClass As List(Of PicNameClass) = New List(Of PicNameClass)
    ''' <summary>
    ''' Scheme name to its style list; filtering, edits, export, save and apply all read from this
    ''' one store.
    ''' </summary>
    Public allProject As Dictionary(Of String, List(Of PicNameClass)) = New Dictionary(Of String, List(Of PicNameClass))
    ''' <summary>
    ''' Holds the XML default list under the first level-1 name from the XML; Recover_Click restores
    ''' schemes from it.
    ''' </summary>
    Public defaultPro As Dictionary(Of String, List(Of PicNameClass)) = New Dictionary(Of String, List(Of PicNameClass))
    ''' <summary>
    ''' Same rows as listofPicNameClass but with only StylePic and StyleName kept, used as the blank
    ''' starting point of a new scheme.
    ''' </summary>
    Dim nullPicNameClass As List(Of PicNameClass) = New List(Of PicNameClass)
    ''' <summary>
    ''' Line and fill pattern names offered by the grid's combo editors and by the batch dialog.
    ''' </summary>
    Public listLineName As List(Of String) = New List(Of String)
    Public listPicName As List(Of String) = New List(Of String)
    Public m_Handler As New PicSetting
    ''' <summary>
    ''' Raise only queues m_Handler, and Revit runs it later when API calls are allowed rather than
    ''' inside the form's own click handler.
    ''' </summary>
    Public m_ExEvent As ExternalEvent = ExternalEvent.Create(m_Handler)
    Private Sub CompSet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        Dim PlanType As List(Of String) = New List(Of String)() From {"全部", "平面图", "立面图", "剖面图", "三维图"}
        ViewFilter.Items.AddRange(PlanType.ToArray)
        Dim getInfo As List(Of String) = SetInfo()
        ' Pattern names from the document feed the grid's fill and line pattern combo editors.
        Dim listPic As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FillPatternElement)).ToElements.ToList
        Dim listLinr As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(LinePatternElement)).ToElements.ToList
        For Each linr In listLinr
            Dim LineName = linr.Name
            listLineName.Add(LineName)
        Next
        listLineName.Sort()
        ' The '无替换' entry is appended after sorting, so it always stays last in the list.
        listLineName.Add("无替换")
        For Each pic In listPic
            Dim Target As FillPatternTarget = CType(pic, FillPatternElement).GetFillPattern.Target
            ' FillPatternTarget.Drafting is 0, so only drafting fill patterns are kept and model
            ' patterns are skipped.
            If CType(Target, Integer) <> 0 Then Continue For
            Dim PicName = pic.Name
            listPicName.Add(PicName)
        Next
        listPicName.Sort()
        listPicName.Add("无替换")
        For i = 0 To listPicName.Count - 1
            RepositoryItemComboBox2.Items.Add(listPicName(i))
        Next
        For i = 0 To listLineName.Count - 1
            RepositoryItemComboBox3.Items.Add(listLineName(i))
        Next

        ' Order matters: LoadXmlData fills defaultpackage, SetData then builds listofPicNameClass
        ' and nullPicNameClass from it, and only after that is the list registered in defaultPro.
        Dim defaultpackage As Dictionary(Of String, List(Of PicNameClass)) = New Dictionary(Of String, List(Of PicNameClass))
        LoadXmlData(defaultpackage)
        SetData(getInfo, defaultpackage)
        Dim selectName As String = ""
        ' selectName comes back ByRef as the scheme flagged isSelect in the database, or stays
        ' empty when no row carries the flag.
        Dim allProject_Sql As Dictionary(Of String, List(Of PicNameClass)) = LoadSqlData(selectName)

        ' defaultName is Shared and each load appends to it, so index 0 is still the first level-1
        ' name ever read.
        defaultPro.Add(defaultName(0), listofPicNameClass)
        ' Saved schemes replace the XML-only state, and the grid shows the flagged scheme.
        If allProject_Sql.Count > 0 Then
            PicHost.DataSource = TransToNew(allProject_Sql(selectName))
            allProject.Clear()
            allProject = allProject_Sql
            For Each item In allProject_Sql.Keys
                If CaseSelect.Items.Contains(item) Then
                    Continue For
                Else
                    CaseSelect.Items.Add(item)
                End If
            Next
            If selectName <> "" Then
                CaseSelect.SelectedItem = selectName
            Else
                CaseSelect.SelectedItem = "预设方案一"
            End If

        Else
            ' Without saved schemes, a single default scheme is built from the XML defaults.
            PicHost.DataSource = TransToNew(listofPicNameClass)
            CaseSelect.Items.Add("预设方案一")
            CaseSelect.SelectedIndex = 0
            ' The scheme stores a copy, so edits never change the list held in defaultPro.
            allProject.Add(CaseSelect.SelectedItem.ToString(), TransToOld(listofPicNameClass))
        End If

        ' The default scheme starts selected, so rename and delete start disabled; setting the
        ' filter index then runs the filter handler, which fills the grid.
        RenamePro.Enabled = False
        DeletePro.Enabled = False
        ViewFilter.SelectedIndex = 0
        PicHost.RefreshDataSource()

    End Sub
    ''' <summary>
    ''' Rebuilds every saved scheme from pub_cpt_class_stteing, one row per style entry, grouping
    ''' rows by projectName. A color stored as "0" becomes Nothing; any other value is a packed ARGB
    ''' integer, so -65536 gives opaque red. An empty result means nothing was saved yet.
    ''' </summary>
    Public Function LoadSqlData(ByRef selectName As String)
        Dim allproject As Dictionary(Of String, List(Of PicNameClass)) = New Dictionary(Of String, List(Of PicNameClass))
        Dim sql As String = "select * from pub_cpt_class_stteing"
        SqlPublicModule.g_db.SqlParameters.Clear()
        Dim ds As DataSet = Nothing
        SqlPublicModule.g_db.QueryInterfacePara(sql, ds, Nothing)
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim value As New PicNameClass
                If dr("fillingcolor") = "0" Then
                    value.FillColor = Nothing
                Else
                    value.FillColor = System.Drawing.Color.FromArgb(CType(dr("fillingcolor"), Integer))
                End If
                If dr("lineColor") = "0" Then
                    value.LineColor = Nothing
                Else
                    value.LineColor = System.Drawing.Color.FromArgb(CType(dr("lineColor"), Integer))
                End If

                value.FillPic = CType(dr("fillingimg"), String)
                value.LineStyle = CType(dr("lineClass"), String)
                value.StyleName = CType(dr("className"), String)
                value.StylePic = CType(dr("sheetType"), String)
                ' SavePro_Click puts 1 on every row of the scheme that was selected at save time,
                ' so any such row yields the same name.
                If dr("isSelect") = 1 Then
                    selectName = CType(dr("projectName"), String)
                End If


                ' The first row for a name creates its list and later rows append to it, keeping
                ' the order the query returns.
                If allproject.ContainsKey(CType(dr("projectName"), String)) Then
                    allproject(CType(dr("projectName"), String)).Add(value)
                Else
                    allproject.Add(CType(dr("projectName"), String), New List(Of PicNameClass))
                    allproject(CType(dr("projectName"), String)).Add(value)
                End If

            Next
        End If
        Return allproject
    End Function
    ''' <summary>
    ''' Shared across all CompSet instances; LoadXmlData appends the level-1 names here.
    ''' </summary>
    Public Shared defaultName As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Fills the given dictionary with one list per level-2 name, holding the level-3 entries
    ''' beneath it. A level-3 key 'A_B_C' splits into TypeName(1) = 'B', the list key, and
    ''' TypeName(2) = 'C', the style name, so a Name that itself contains '_' would shift these
    ''' parts. The same dictionary is also returned.
    ''' </summary>
    Public Function LoadXmlData(ByRef defaultpackage As Dictionary(Of String, List(Of PicNameClass)))
        Dim doc As ProjectXmlAndImge.docConfigLib = New docConfigLib
        ' The '\..' steps out of the assembly file name, so the XML is looked up in a
        ' PropertyConfig folder beside the DLL.
        Dim XmlFilePath = System.Reflection.Assembly.GetExecutingAssembly.Location + "\..\PropertyConfig\PlotComponentColor.xml"
        Dim doct As XmlDocument = doc.loadXml(XmlFilePath)
        Dim xmlRoot As System.Xml.XmlNode = doct.SelectSingleNode("root")
        Dim XmlDataCol As Collection = New Collection
        For Each xmlNode As System.Xml.XmlElement In xmlRoot.ChildNodes
            AddXMLNode_Recursion(xmlNode, 1, "", XmlDataCol)
        Next

        For i = 1 To XmlDataCol.Count
            Dim pronode As PropertyItemData = XmlDataCol(i)
            If pronode.Level = 1 Then
                defaultName.Add(pronode.IndexName)
            ElseIf pronode.Level = 2 Then
                Dim TypeName = pronode.IndexName.Split("_")
                defaultpackage.Add(TypeName(1), New List(Of PicNameClass))
            Else
                Dim value As New PicNameClass
                Dim TypeName = pronode.IndexName.Split("_")
                value.StyleName = TypeName(2)
                Dim fillingcolor = pronode.Node.GetAttribute("fillingcolor")
                ' A single space or '按材质' means no fixed color and leaves it Nothing; any other
                ' value is read as 'R,G,B', so '255,128,0' gives FromArgb(255,128,0), fully
                ' opaque.
                If fillingcolor = " " Or fillingcolor = "按材质" Then
                    value.FillColor = Nothing
                Else
                    Dim color = fillingcolor.Split(",")
                    value.FillColor = System.Drawing.Color.FromArgb(CType(color(0), Integer), CType(color(1), Integer), CType(color(2), Integer))
                End If
                value.FillPic = pronode.Node.GetAttribute("fillingimg")
                Dim linecolor = pronode.Node.GetAttribute("lineColor")
                If linecolor = " " Or linecolor = "按材质" Then
                    value.LineColor = Nothing
                Else
                    Dim color = linecolor.Split(",")
                    value.LineColor = System.Drawing.Color.FromArgb(CType(color(0), Integer), CType(color(1), Integer), CType(color(2), Integer))
                End If
                value.LineStyle = pronode.Node.GetAttribute("lineClass")

                ' Parents come before their children in the flattened order, so the level-2 list
                ' already exists by now; an entry without one is dropped.
                If Not defaultpackage.ContainsKey(TypeName(1)) Then Continue For
                defaultpackage(TypeName(1)).Add(value)
            End If
        Next
        Return defaultpackage
    End Function
    ''' <summary>
    ''' Depth-first, pre-order walk: each element is added under a key made by joining its
    ''' ancestors' Name attributes and its own with '_', and Leve counts depth from 1 at the root's
    ''' children. Collection.Add throws on a duplicate key, so every Name path in the XML must be
    ''' unique.
    ''' </summary>
    Public Shared Sub AddXMLNode_Recursion(ByVal xmlNode As XmlElement, ByVal Leve As Integer, ByVal Pre As String, ByRef XmlDataCol As Collection)
        Dim NoName As String = xmlNode.GetAttribute("Name")
        If Pre = "" Then
            Pre = NoName
        Else
            Pre = Pre & "_" & NoName
        End If

        Dim pronode As New PropertyItemData(Pre, xmlNode, Leve)
        If XmlDataCol Is Nothing Then
            XmlDataCol = New Collection
        End If
        XmlDataCol.Add(pronode, Pre)

        If xmlNode.ChildNodes.Count > 0 Then
            For Each child In xmlNode.ChildNodes
                Dim items As XmlElement = CType(child, XmlElement)
                AddXMLNode_Recursion(items, Leve + 1, Pre, XmlDataCol)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Fixed view-type names in display order; each must exist as a level-2 name in the XML,
    ''' because SetData indexes defaultpackage with them directly and a missing one throws
    ''' KeyNotFoundException.
    ''' </summary>
    Public Function SetInfo()
        Dim getInfo As List(Of String) = New List(Of String)() From {"结构板平面", "结构梁平面", "墙柱平面", "建筑平面", "楼梯平面", "基础平面", "地基梁平面", "基础底板平面", "剖面图", "立面", "楼梯剖图", "三维图"}
        Return getInfo
    End Function

    ''' <summary>
    ''' For each view type, copies every default entry into listofPicNameClass with StylePic set to
    ''' that type, and adds a twin to nullPicNameClass that keeps only StylePic and StyleName. Both
    ''' lists are appended to and never reset, so a second call would duplicate every row.
    ''' </summary>
    Public Function SetData(ByVal getInfo As List(Of String), ByVal defaultpackage As Dictionary(Of String, List(Of PicNameClass)))
        For Each item In getInfo
            For i = 0 To defaultpackage(item).Count - 1
                Dim PicNameClass As PicNameClass = defaultpackage(item)(i)
                Dim valueC As New PicNameClass
                valueC.FillColor = PicNameClass.FillColor
                valueC.FillPic = PicNameClass.FillPic
                valueC.LineColor = PicNameClass.LineColor
                valueC.LineStyle = PicNameClass.LineStyle
                valueC.StylePic = item '添加类型
                valueC.StyleName = PicNameClass.StyleName
                listofPicNameClass.Add(valueC)
                Dim valueN As New PicNameClass
                valueN.FillColor = Nothing
                valueN.FillPic = Nothing
                valueN.LineColor = Nothing
                valueN.LineStyle = Nothing
                valueN.StylePic = item '添加类型
                valueN.StyleName = PicNameClass.StyleName
                nullPicNameClass.Add(valueN)
            Next
        Next


        Return listofPicNameClass
    End Function
    Private Sub Expand_Click(sender As Object, e As EventArgs) Handles Expand.Click
        Me.GvwCompentPic.ExpandAllGroups()
    End Sub

    Private Sub Collapse_Click(sender As Object, e As EventArgs) Handles Collapse.Click
        Me.GvwCompentPic.CollapseAllGroups()
    End Sub

    Private Sub AddPro_Click(sender As Object, e As EventArgs) Handles AddPro.Click
        Dim NameProject As NameProject = New NameProject
        NameProject.Text = "新建方案"
        If NameProject.ShowDialog = DialogResult.OK Then
            If CaseSelect.Items.Contains(NameProject.newname) Then
                MsgBox("请输入新的方案名", MsgBoxStyle.Information, "提示")
                Exit Sub
            Else
                CaseSelect.Items.Add(NameProject.newname)
                CaseSelect.SelectedItem = NameProject.newname
                ' Every scheme created here stores its own copy of the template list.
                Dim newPro As List(Of PicNameClass) = TransToOld(nullPicNameClass)
                allProject.Add(NameProject.newname, newPro)
                ' Selecting the new name above runs CaseSelect_SelectedIndexChanged before the
                ' scheme is in allProject, so the grid is refreshed again here under the current
                ' filter.
                ViewFilter_SelectedIndexChanged(ViewFilter, EventArgs.Empty)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies each item into a new newPicNameClass, giving the grid its own list, so grid edits
    ''' never touch a stored scheme directly. The untyped parameter is late-bound, so any list whose
    ''' items have these six properties works.
    ''' </summary>
    Private Function TransToNew(nullPicNameClass)
        Dim itemNewsource As List(Of newPicNameClass) = New List(Of newPicNameClass)
        For Each item In nullPicNameClass
            Dim newitem As newPicNameClass = New newPicNameClass
            newitem.StylePic = item.StylePic
            newitem.StyleName = item.StyleName
            newitem.LineColor = item.LineColor
            newitem.LineStyle = item.LineStyle
            newitem.FillColor = item.FillColor
            newitem.FillPic = item.FillPic
            itemNewsource.Add(newitem)
        Next
        Return itemNewsource
    End Function

    ''' <summary>
    ''' Reverse of TransToNew, producing PicNameClass items; used both to snapshot grid contents and
    ''' to duplicate stored lists.
    ''' </summary>
    Private Function TransToOld(nullPicNameClass)
        Dim itemNewsource As List(Of PicNameClass) = New List(Of PicNameClass)
        For Each item In nullPicNameClass
            Dim newitem As PicNameClass = New PicNameClass
            newitem.StylePic = item.StylePic
            newitem.StyleName = item.StyleName
            newitem.LineColor = item.LineColor
            newitem.LineStyle = item.LineStyle
            newitem.FillColor = item.FillColor
            newitem.FillPic = item.FillPic
            itemNewsource.Add(newitem)
        Next
        Return itemNewsource
    End Function
    Private Sub CopyPro_Click(sender As Object, e As EventArgs) Handles CopyPro.Click
        Dim NameProject As NameProject = New NameProject
        NameProject.oldname = CaseSelect.SelectedItem.ToString
        NameProject.Text = "复制方案"
        If NameProject.ShowDialog = DialogResult.OK Then
            If CaseSelect.Items.Contains(NameProject.newname) Then
                MsgBox("请输入新的方案名", MsgBoxStyle.Information, "提示")
                Exit Sub
            Else
                ' The filter is reset first so that the full copy shown below agrees with the
                ' filter text the write-back handler reads.
                ViewFilter.SelectedItem = "全部"
                ViewFilter.Text = "全部"
                CaseSelect.Items.Add(NameProject.newname)
                ' The copy stores a duplicate of the source's list, not the list object itself.
                allProject.Add(NameProject.newname, TransToOld(allProject(NameProject.oldname)))
                Dim newPro As List(Of PicNameClass) = allProject(NameProject.newname)

                PicHost.DataSource = TransToNew(newPro)
                PicHost.RefreshDataSource()
                CaseSelect.SelectedItem = NameProject.newname
            End If
        End If
    End Sub

    Private Sub RenamePro_Click(sender As Object, e As EventArgs) Handles RenamePro.Click
        Dim OldName As New RenamePro
        OldName.OldName_Re.Text = CaseSelect.SelectedItem
        OldName.Text = "重命名"
        If OldName.ShowDialog = DialogResult.OK Then
            If CaseSelect.Items.Contains(OldName.newname) Then
                MsgBox("请输入新的方案名", MsgBoxStyle.Information, "提示")
                Exit Sub
            Else
                ViewFilter.SelectedItem = "全部"
                ViewFilter.Text = "全部"
                ' The combo entry is replaced in place, and the same list object moves to the new
                ' key without copying.
                CaseSelect.Items(CaseSelect.SelectedIndex) = OldName.newname
                Dim newPro As List(Of PicNameClass) = allProject(OldName.OldName_Re.Text)
                allProject.Remove(OldName.OldName_Re.Text)
                allProject.Add(OldName.newname, newPro)
            End If
        End If

    End Sub

    Private Sub DeletePro_Click(sender As Object, e As EventArgs) Handles DeletePro.Click
        ' The delete button is disabled for the default scheme. After the removal, the selection
        ' moves to the last remaining scheme, and that reloads the grid.
        Me.ViewFilter.SelectedItem = "全部"
        ViewFilter.Text = "全部"
        allProject.Remove(CaseSelect.SelectedItem)
        CaseSelect.Items.RemoveAt(CaseSelect.SelectedIndex)
        CaseSelect.SelectedIndex = CaseSelect.Items.Count - 1
    End Sub

    ''' <summary>
    ''' ApplyToView returns view ids grouped by scheme name; the handler gets the document, that
    ''' mapping and the scheme dictionary before the event is raised.
    ''' </summary>
    Private Sub ApplyToView_Click(sender As Object, e As EventArgs) Handles ApplyToView.Click
        Dim ApplyToView As New ApplyToView
        ApplyToView.listPro = allProject.Keys.ToList
        ApplyToView.outSelected = CaseSelect.SelectedItem.ToString
        If ApplyToView.ShowDialog = DialogResult.OK Then
            Dim selectedView As Dictionary(Of String, List(Of ElementId)) = ApplyToView.selelectedView
            m_Handler.doc = doc
            m_Handler.getInfo = selectedView
            m_Handler.allProject = allProject
            m_ExEvent.Raise()
        End If

    End Sub

    ''' <summary>
    ''' Rebinds the grid to a copy of the selected scheme, filtered by view type. An empty selection
    ''' falls back to the default scheme name, and with no schemes at all the XML default list is
    ''' shown.
    ''' </summary>
    Private Sub ViewFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ViewFilter.SelectedIndexChanged


        Dim viewfiltertext As System.Windows.Forms.ComboBox = CType(sender, System.Windows.Forms.ComboBox)

        Select Case viewfiltertext.Text
            Case "全部"
                Dim itemsource As List(Of PicNameClass)
                Dim selectitem As String = CaseSelect.SelectedItem
                If selectitem = "" Then
                    selectitem = "预设方案一"
                End If
                If allProject.Count = 0 Then
                    PicHost.DataSource = TransToNew(listofPicNameClass)

                Else
                    itemsource = allProject(selectitem)
                    PicHost.DataSource = TransToNew(itemsource)
                End If
                PicHost.RefreshDataSource()
            Case Else
                Dim newItempackages As List(Of PicNameClass) = New List(Of PicNameClass)
                Dim SelectText = viewfiltertext.Text
                Dim selectitem As String = CaseSelect.SelectedItem
                If selectitem = "" Then
                    selectitem = "预设方案一"
                End If
                ' Matching is a substring test on StylePic: '平面图' becomes '平面', which matches the
                ' eight plan types from SetInfo such as '结构板平面'; '立面图' becomes '立面'; '剖面图' matches
                ' the type with that exact name but not '楼梯剖图'.
                If SelectText = "平面图" Then
                    SelectText = "平面"
                End If
                If SelectText = "立面图" Then
                    SelectText = "立面"
                End If
                For Each item In allProject(selectitem)
                    If Not item.StylePic.Contains(SelectText) Then Continue For
                    newItempackages.Add(item)
                Next
                PicHost.DataSource = TransToNew(newItempackages)
                PicHost.RefreshDataSource()
        End Select
    End Sub

    ''' <summary>
    ''' Only '预设方案一' shows Recover and keeps rename and delete disabled. The loop reloads the grid
    ''' when the selection matches a stored key; a name not yet in allProject leaves the grid
    ''' unchanged.
    ''' </summary>
    Private Sub CaseSelect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CaseSelect.SelectedIndexChanged
        PicHost.RefreshDataSource()
        Dim Selectitem As String = CaseSelect.SelectedItem
        If Selectitem = "预设方案一" Then
            Recover.Visible = True
            RenamePro.Enabled = False
            DeletePro.Enabled = False
        Else
            Recover.Visible = False
            RenamePro.Enabled = True
            DeletePro.Enabled = True
        End If

        For Each it In allProject.Keys
            If Selectitem <> it Then Continue For
            Dim itemsource As List(Of PicNameClass) = allProject(it)
            ViewFilter_SelectedIndexChanged(ViewFilter, EventArgs.Empty)
            PicHost.RefreshDataSource()
        Next
    End Sub

    Private Sub Export_Pro_Click(sender As Object, e As EventArgs) Handles Export_Pro.Click
        Me.GridControlToExcel(Me.PicHost, CaseSelect.SelectedItem.ToString)
    End Sub
    ''' <summary>
    ''' The data source is swapped to the full scheme so that rows hidden by the filter are exported
    ''' too, then swapped back, even when the export throws.
    ''' </summary>
    Public Sub GridControlToExcel(ByVal gc As DevExpress.XtraGrid.GridControl, ByVal FileName As String)
        Dim objDialog As New Windows.Forms.SaveFileDialog '保存对话框
        objDialog.Title = "导出Excel"
        objDialog.Filter = "Excel 97-2003 工作簿(*.xls)|*.xls"
        ' The scheme name serves as both the default file name and the sheet name.
        If Not FileName.Trim = "" Then objDialog.FileName = FileName
        If objDialog.ShowDialog() = DialogResult.OK Then
            Try
                Dim expOptions = New DevExpress.XtraPrinting.XlsExportOptions
                expOptions.SheetName = CaseSelect.SelectedItem
                Dim itemSource = allProject(CaseSelect.SelectedItem)
                Dim source = gc.DataSource
                gc.DataSource = TransToNew(itemSource)

                Try
                    gc.ExportToXls(objDialog.FileName, expOptions)
                Finally
                    gc.DataSource = source
                End Try
                DevExpress.XtraEditors.XtraMessageBox.Show("导出成功！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Catch ex As Exception
                DevExpress.XtraEditors.XtraMessageBox.Show("导出失败,原因：" & ex.Message, "提示:", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If

    End Sub

    Private Sub Import_Pro_Click(sender As Object, e As EventArgs) Handles Import_Pro.Click
        Dim OpenFilePath As OpenFileDialog = New OpenFileDialog()
        OpenFilePath.Title = "Excel文件"
        OpenFilePath.FileName = ""
        OpenFilePath.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        OpenFilePath.Filter = "Excel文件(*.xls)|*.xls"
        OpenFilePath.ValidateNames = True
        OpenFilePath.CheckFileExists = True
        OpenFilePath.CheckPathExists = True
        Dim excelpath As String = String.Empty
        Dim excelFileName = "导入方案"
        If OpenFilePath.ShowDialog() = DialogResult.OK Then
            excelpath = OpenFilePath.FileName
            ' The scheme name is the file name up to its first dot, so 'plan.v2.xls' becomes
            ' 'plan'; a cancelled dialog leaves excelpath empty and the import stops below.
            excelFileName = OpenFilePath.SafeFileName.Split(".")(0)
        End If
        If excelpath = "" Then
            MsgBox("没有选择Excel文件！无法进行数据导入", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        Dim resultTextDataTable As DataTable = New DataTable()
        ' On a read failure, ImportExcel shows the message and returns Nothing; AnalysiExcel then
        ' throws, and the Try below turns that into the wrong-document message.
        resultTextDataTable = ImportExcel(excelpath)
        If CaseSelect.Items.Contains(excelFileName) Then '存在
            MsgBox("存在此方案名，请修改", MsgBoxStyle.Information, "提示")
            Exit Sub
        Else
            Try
                PicHost.DataSource = AnalysiExcel(resultTextDataTable)
            Catch ex As Exception
                MsgBox("请选择正确的文档", MsgBoxStyle.Information, "提示")
                Exit Sub
            End Try
            CaseSelect.Items.Add(excelFileName)
            CaseSelect.SelectedItem = excelFileName
            PicHost.RefreshDataSource()
            ' The table is parsed a second time, so the stored scheme is a separate list from the
            ' one bound to the grid.
            allProject.Add(excelFileName, AnalysiExcel(resultTextDataTable))
        End If
    End Sub
    ''' <summary>
    ''' Rows whose first cell contains '图纸类型' are section headers: the text after the first ':' sets
    ''' StylePic for the following rows until the next header, so '图纸类型: 建筑平面' gives '建筑平面' after
    ''' trimming. Other rows map cells 0 to 4 to style name, fill color text, fill pattern, line
    ''' color text and line pattern. Rows before any header get an empty StylePic.
    ''' </summary>
    Private Function AnalysiExcel(ByVal dt As DataTable)
        Dim stylepic = ""
        Dim itempackages As List(Of PicNameClass) = New List(Of PicNameClass)
        For Each dtR As DataRow In dt.Rows

            Dim item As PicNameClass = New PicNameClass
            If dtR.ItemArray(0).ToString.Contains("图纸类型") Then
                stylepic = dtR.ItemArray(0).ToString.Split(":")(1)
            Else
                item.StylePic = stylepic.Trim
                item.StyleName = dtR.ItemArray(0)
                item.FillColor = GetColor(dtR.ItemArray(1))
                item.FillPic = dtR.ItemArray(2).ToString
                item.LineColor = GetColor(dtR.ItemArray(3))
                item.LineStyle = dtR.ItemArray(4).ToString

                itempackages.Add(item)
            End If
        Next
        Return itempackages
    End Function
    ''' <summary>
    ''' Parses the ToString text of a System.Drawing.Color. 'Color [Empty]' gives Nothing. For
    ''' 'Color [A=255, R=10, G=20, B=30]', the comma split gives four parts, and the digits of parts
    ''' 1, 2 and 3 become R=10, G=20 and B=30. Each is taken only when the part before it also holds
    ''' digits, and alpha is dropped, so the result is opaque.
    ''' </summary>
    Public Shared Function GetColor(v As String)
        Dim R As Integer
        Dim G As Integer
        Dim B As Integer
        If v = "Color [Empty]" Then Return Nothing
        Dim _regex As Regex = New Regex("\d+")
        Dim RGB() As String = v.Split(",")
        If _regex.Match(RGB(0)).Success Then
            R = _regex.Match(RGB(1)).Value
        End If
        If _regex.Match(RGB(1)).Success Then
            G = _regex.Match(RGB(2)).Value
        End If
        If _regex.Match(RGB(2)).Success Then
            B = _regex.Match(RGB(3)).Value
        End If
        Dim itemcolor As System.Drawing.Color = System.Drawing.Color.FromArgb(R, G, B)
        Return itemcolor
    End Function
    ''' <summary>
    ''' Reads the first sheet of an .xls file into a table of strings. Row 0 supplies the column
    ''' names, and each later row fills cells from its first used cell up to the header's last cell,
    ''' leaving missing cells as DBNull. Any exception is shown in a message box and Nothing is
    ''' returned.
    ''' </summary>
    Public Function ImportExcel(strFileName As String) As DataTable
        Try
            Dim resultTextDT As DataTable = New DataTable
            Using fs As FileStream = New FileStream(strFileName, FileMode.Open, FileAccess.Read)
            Dim workbook As HSSFWorkbook
            Dim sheet As ISheet = Nothing
            ' Only a name ending in .xls opens a workbook; for any other name, sheet stays Nothing
            ' and the next call throws into the Catch.
            If strFileName.EndsWith(".xls") Then
                workbook = New HSSFWorkbook(fs)
                sheet = workbook.GetSheetAt(0)
            End If
            '创建数据源
            Dim iter As System.Collections.IEnumerator = sheet.GetRowEnumerator
            '获取第一行，构建列头
            Dim headRow As IRow = sheet.GetRow(0)
            Dim lastCellNum As Integer = headRow.LastCellNum
            For cellIndex As Integer = 0 To lastCellNum - 1
                Dim cell As ICell = headRow.GetCell(cellIndex)
                resultTextDT.Columns.Add(cell.ToString)
            Next
            For rowIndex As Integer = sheet.FirstRowNum + 1 To sheet.LastRowNum
                Dim row As IRow = sheet.GetRow(rowIndex)
                Dim newRow As DataRow = resultTextDT.NewRow
                For cellIndex As Integer = row.FirstCellNum To lastCellNum - 1
                    If Not row.GetCell(cellIndex) Is Nothing Then
                        newRow(cellIndex) = row.GetCell(cellIndex).ToString
                    End If
                Next
                resultTextDT.Rows.Add(newRow)
            Next

            Return resultTextDT
            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString())
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Writes grid edits back into the selected scheme. Under '全部', the grid copy replaces the
    ''' whole list. Under a view filter, entries matching the same substring rule as the filter
    ''' handler are removed in place, because itempackages is the stored list itself, and the grid
    ''' rows are appended. Filtered rows therefore move to the end: editing the '立面' rows of [plan,
    ''' 立面, section] stores [plan, section, 立面].
    ''' </summary>
    Private Sub GvwCompentPic_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles GvwCompentPic.CellValueChanged
        Dim selectProjectName = CaseSelect.SelectedItem
        Dim OldItempackage As List(Of PicNameClass) = allProject(selectProjectName)
        Dim newItempackage = TransToOld(PicHost.DataSource)
        Dim stylePic = Me.ViewFilter.Text
        Dim itempackages As List(Of PicNameClass) = OldItempackage
        If stylePic = "全部" Then
            allProject(selectProjectName) = newItempackage
        Else
            If stylePic = "平面图" Then
                stylePic = "平面"
            End If
            If stylePic = "立面图" Then
                stylePic = "立面"
            End If
            ' Walking backward keeps the remaining indexes valid while items are removed.
            For i = allProject(selectProjectName).Count - 1 To 0 Step -1
                If Not allProject(selectProjectName)(i).StylePic.Contains(stylePic) Then Continue For
                itempackages.Remove(allProject(selectProjectName)(i))
            Next
            itempackages.AddRange(newItempackage)
            allProject(selectProjectName) = itempackages
        End If

    End Sub

    ''' <summary>
    ''' Stores a copy of the defaultPro list as the scheme.
    ''' </summary>
    Private Sub Recover_Click(sender As Object, e As EventArgs) Handles Recover.Click
        ' defaultPro is given only one key, the first XML level-1 name, so this restores only when
        ' the selected scheme carries that name; the filter handler then shows it again.
        For Each item In defaultPro.Keys
            If Not (item = CaseSelect.SelectedItem) Then Continue For
            Dim selectitem As String = CaseSelect.SelectedItem
            allProject.Remove(selectitem)
            allProject.Add(selectitem, TransToOld(defaultPro(item)))
            ViewFilter_SelectedIndexChanged(ViewFilter, EventArgs.Empty)
            PicHost.RefreshDataSource()
        Next
    End Sub

    ''' <summary>
    ''' Replaces the whole table: every row is deleted, then one row per style entry of every scheme
    ''' is inserted with nine positional values in this order: style name, fill ARGB, fill pattern,
    ''' line ARGB, line pattern, an empty string, view type, scheme name, and 1 for the selected
    ''' scheme or 0 otherwise. The form closes afterwards even when an insert fails.
    ''' </summary>
    Private Sub SavePro_Click(sender As Object, e As EventArgs) Handles SavePro.Click
        Dim selectitem As String = CaseSelect.SelectedItem
        Dim sql = "delete from pub_cpt_class_stteing"
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        Try
            For Each proname In allProject.Keys
                Dim package = allProject(proname)
                For Each packItem In package
                    Dim values = "insert into pub_cpt_class_stteing values(?,?,?,?,?,?,?,?,?)"
                    Dim FillPic = packItem.FillPic
                    Dim LineStyle = packItem.LineStyle
                    ' Pattern names left as Nothing are stored as empty strings.
                    If FillPic Is Nothing Then FillPic = ""
                    If LineStyle Is Nothing Then LineStyle = ""
                    SqlPublicModule.g_db.SqlParameters.Clear()
                    SqlPublicModule.g_db.SqlParameters.Add(packItem.StyleName, Nothing, Nothing, Nothing)
                    ' A color left as Nothing gives ToArgb 0, which LoadSqlData turns back into
                    ' Nothing.
                    SqlPublicModule.g_db.SqlParameters.Add(packItem.FillColor.ToArgb, Nothing, Nothing, Nothing)
                    SqlPublicModule.g_db.SqlParameters.Add(FillPic, Nothing, Nothing, Nothing)
                    SqlPublicModule.g_db.SqlParameters.Add(packItem.LineColor.ToArgb, Nothing, Nothing, Nothing)
                    SqlPublicModule.g_db.SqlParameters.Add(LineStyle, Nothing, Nothing, Nothing)
                    SqlPublicModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
                    SqlPublicModule.g_db.SqlParameters.Add(packItem.StylePic, Nothing, Nothing, Nothing)
                    SqlPublicModule.g_db.SqlParameters.Add(proname, Nothing, Nothing, Nothing)

                    If proname = selectitem Then
                        SqlPublicModule.g_db.SqlParameters.Add(1, Nothing, Nothing, Nothing)
                    Else
                        SqlPublicModule.g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
                    End If
                    SqlPublicModule.g_db.ExecSQLPara(values, True, "", CommandType.Text)
                Next
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Me.Close()
    End Sub

    Private Sub Replace_Com_Click(sender As Object, e As EventArgs) Handles Replace_Com.Click
        ' Closes without writing anything to the database.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens BatchModify with values prefilled from the selected rows, and on OK writes the four
    ''' chosen values to every selected row.
    ''' </summary>
    Private Sub Batch_Com_Click(sender As Object, e As EventArgs) Handles Batch_Com.Click
        Dim rows = Me.GvwCompentPic.GetSelectedRows
        If rows.Count = 0 Then
            MsgBox("请选择需要修改的内容", vbInformation, "提示")
            Exit Sub
        End If
        Dim fcolor As newPicNameClass = New newPicNameClass
        Dim filepic As Object = Me.GvwCompentPic.GetRowCellValue(rows(0), "FillColor")
        Dim filecolor As Object = Me.GvwCompentPic.GetRowCellValue(rows(0), "FillPic")
        Dim linecolor As Object = Me.GvwCompentPic.GetRowCellValue(rows(0), "LineColor")
        Dim linepic As Object = Me.GvwCompentPic.GetRowCellValue(rows(0), "LineStyle")
        ' Each pass compares one selected row with the first row and sets all four fields again,
        ' so fcolor reflects the comparison with the last selected row, with any field that
        ' differs cleared to Nothing.
        For i = 0 To rows.Count - 1
            If Me.GvwCompentPic.GetRowCellValue(rows(i), "FillColor") <> filepic Then
                fcolor.FillColor = Nothing
            Else
                fcolor.FillColor = filepic
            End If
            If Me.GvwCompentPic.GetRowCellValue(rows(i), "FillPic") <> filecolor Then
                fcolor.FillPic = Nothing
            Else
                fcolor.FillPic = filecolor
            End If
            If Me.GvwCompentPic.GetRowCellValue(rows(i), "LineColor") <> linecolor Then
                fcolor.LineColor = Nothing
            Else
                fcolor.LineColor = linecolor
            End If
            If Me.GvwCompentPic.GetRowCellValue(rows(i), "LineStyle") <> linepic Then
                fcolor.LineStyle = Nothing
            Else
                fcolor.LineStyle = linepic
            End If
        Next

        Dim batchModify As BatchModify = New BatchModify()
        batchModify.fcolor = fcolor
        batchModify.listLineName = listLineName
        batchModify.listPicName = listPicName
        If batchModify.ShowDialog = DialogResult.OK Then
            Dim confirmclass As newPicNameClass = batchModify.confirmClass
            Dim viewsource As List(Of newPicNameClass) = TransToNew(Me.GvwCompentPic.DataSource)
            For i = 0 To rows.Count - 1
                ' Each SetRowCellValue raises CellValueChanged, so GvwCompentPic_CellValueChanged
                ' stores the change in allProject after every cell.
                Me.GvwCompentPic.SetRowCellValue(rows(i), "FillColor", confirmclass.FillColor)
                Me.GvwCompentPic.SetRowCellValue(rows(i), "FillPic", confirmclass.FillPic)
                Me.GvwCompentPic.SetRowCellValue(rows(i), "LineColor", confirmclass.LineColor)
                Me.GvwCompentPic.SetRowCellValue(rows(i), "LineStyle", confirmclass.LineStyle)
            Next
        End If
    End Sub
End Class
