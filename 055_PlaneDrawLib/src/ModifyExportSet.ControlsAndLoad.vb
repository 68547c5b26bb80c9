' Sets up an export-settings form and supplies the layer defaults it works from. On load, it fills
' the CAD version list and styles five grids. It then builds a tree of setting names from
' AllSetting, focuses the entry that matches selectedNode, and binds that setting's definition,
' prefix, arc, structure and annotation lists and its colour mode to the controls. LoadDataFromXml
' fills defaultpackage from DwgLayerSet.xml plus a fixed "常规" prefix group. GetThePrefix builds a
' display name from the selected setting's prefix list.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports ProjectXmlAndImge
Imports PlaneDrawLib.ExportLayerSet._dwgExportOption
Imports System.Xml
Imports DataStructureLib.PropertyItemData
Imports DevExpress.XtraEditors.LookUpEdit
Imports DevExpress.XtraEditors.Controls
Imports PlaneDrawLib.FamilySet
Partial Public Class ModifyExportSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The version list is filled before the stored version is written into ComboBoxEdit1 further
    ''' down, so the combo already has items when its text is set.
    ''' </summary>
    Private Sub ModifyExportSet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetCombobox()

        SetCadVersion()

        NewUserControlProjectLorleRel.DevOperatingClass.SetGridViewAppearance(GridView1)
        NewUserControlProjectLorleRel.DevOperatingClass.SetGridViewAppearance(GridView2)
        NewUserControlProjectLorleRel.DevOperatingClass.SetGridViewAppearance(GridView3)
        NewUserControlProjectLorleRel.DevOperatingClass.SetGridViewAppearance(Custom)
        NewUserControlProjectLorleRel.DevOperatingClass.SetGridViewAppearance(GridView4)

        If AllSetting.Count > 0 Then
            ' The default node is always added first. When the loop reaches the "默认导出设置" key, it
            ' reuses this node instead of adding a second one. Running the loop backwards adds the
            ' other keys in reverse dictionary order.
            Dim Default_node As TreeListNode = TreeList1.AppendNode(New Object() {"默认导出设置"}, -1, "默认")
            For index As Integer = AllSetting.Count - 1 To 0 Step -1

                '添加节点
                Dim node As TreeListNode = Default_node
                If AllSetting.Keys(index) <> "默认导出设置" Then
                    node = TreeList1.AppendNode(New Object() {AllSetting.Keys(index)}, -1, "默认")
                End If
                '防止选择了其他设置而不是默认
                If AllSetting.Keys(index) = selectedNode Then
                    ' The code from here on needs selectedNode to be a key of AllSetting.
                    ' Otherwise Item throws KeyNotFoundException.
                    TreeList1.FocusedNode = node
                End If
            Next
            '设置属性   要是没有新建设置的话   把 DefinitionClass 所有属性设置为空
            If AllSetting.Item(selectedNode)._DefinitionClass Is Nothing Then
                ' An empty list makes the grid show no rows instead of binding to Nothing.
                Definition.DataSource = New List(Of DefinitionClass)
            Else
                Definition.DataSource = AllSetting.Item(selectedNode)._DefinitionClass
            End If

            PrefixControl.DataSource = AllSetting.Item(selectedNode)._PreClass
            '设置圆弧
            ArcControl.DataSource = AllSetting.Item(selectedNode)._ArcClass
            '结构
            StructControl.DataSource = AllSetting.Item(selectedNode)._StructClass
            '标记
            AnnotationCon.DataSource = AllSetting.Item(selectedNode)._AnnotationClass
            'Cad版本
            ComboBoxEdit1.SelectedText = AllSetting.Item(selectedNode)._CadVersion
            ' Text is assigned after SelectedText, so the stored version string is what ends up
            ' displayed.
            ComboBoxEdit1.Text = AllSetting.Item(selectedNode)._CadVersion
            '颜色
            If AllSetting.Item(selectedNode)._ColorSet = 1 Then
                ' Only a _ColorSet of 1 selects RadioButtonReal. Any other value, 0 included,
                ' selects RadioButton.
                RadioButtonReal.Checked = True
            Else
                RadioButton.Checked = True
            End If
        End If
        ' This runs even when AllSetting is empty. Because entries are added with Add, calling it
        ' again on a dictionary that already holds these keys throws ArgumentException.
        LoadDataFromXml(defaultpackage)
        ExpandGroup()
    End Sub

    '展开group
    Private Sub ExpandGroup()
        ' Groups are expanded after binding, so the grids open with all rows visible.
        GridView2.ExpandAllGroups()
        GridView3.ExpandAllGroups()
    End Sub

    '用xml加载几个主体
    Public Shared Sub LoadDataFromXml(ByRef defaultpackage As Dictionary(Of String, List(Of DefinitionClass)))
        Dim docprop As New docConfigLib
        ' The assembly location is a file path, so "\.." steps from the DLL name to its folder.
        ' The file is read from the PropertyConfig folder next to the assembly.
        Dim layerSetXmlPath As String = Reflection.Assembly.GetExecutingAssembly.Location & "\..\PropertyConfig\DwgLayerSet.xml"
        Dim xmlDoc As XmlDocument = docprop.loadXml(layerSetXmlPath)
        Dim xmlnodelist As XmlNode = xmlDoc.SelectSingleNode("root")
        Dim Itemcollection As New Microsoft.VisualBasic.Collection
        For Each xn As XmlNode In xmlnodelist.ChildNodes
            ' Only element children are walked. Recursion starts at level 1 with an empty parent
            ' name.
            If TypeOf xn Is XmlElement Then AddXMLNode_Recursion(CType(xn, XmlElement), 1, "", Itemcollection)
        Next
        ' Microsoft.VisualBasic.Collection is 1-based, so the loop runs from 1 to Count.
        For Index As Integer = 1 To Itemcollection.Count
            Dim item As DataStructureLib.PropertyItemData = CType(Itemcollection.Item(Index), DataStructureLib.PropertyItemData)
            If item.Level = 1 Then
                ' Level-1 names become the dictionary keys. Deeper items whose first "_" segment
                ' has no key yet are dropped by the ContainsKey checks.
                defaultpackage.Add(item.IndexName, New List(Of DefinitionClass))
            ElseIf item.Level = 2 Then
                If item.Node.HasAttribute("Major") Then
                    Dim [single] As New DefinitionClass
                    ' For example, an IndexName of "Wall_Solid" files the entry under key "Wall".
                    Dim nameString() As String = item.IndexName.Split("_")
                    Dim name As String = item.Node.GetAttribute("Name")
                    Dim linehatchname As String = item.Node.GetAttribute("LineHatchName")
                    [single].LineHatchName = linehatchname
                    ' A non-numeric Name attribute makes CType throw InvalidCastException.
                    [single].Number = CType(name, Integer)

                    Dim Patchcolor As String = item.Node.GetAttribute("PatchColor")
                    '做字符串判断,如果是 ” ” 直接存为白色,否则存为解析出的RGB颜色
                    If Patchcolor = " " Then
                        [single].PatchColor = System.Drawing.Color.FromArgb(255, 255, 255)
                    Else
                        Dim colorList() As String = Patchcolor.Split(",")
                        [single].PatchColor = System.Drawing.Color.FromArgb(colorList(0), colorList(1), colorList(2))
                    End If

                    Dim major As String = item.Node.GetAttribute("Major")
                    [single].Major = major

                    Dim annoStyle As String = item.Node.GetAttribute("AnnotationStyle")
                    ' A single space becomes Nothing, while an empty attribute stays an empty
                    ' string.
                    If annoStyle = " " Then
                        [single].AnnotationStyle = Nothing
                    Else
                        [single].AnnotationStyle = annoStyle
                    End If
                    If defaultpackage.ContainsKey(nameString(0)) Then
                        defaultpackage(nameString(0)).Add([single])
                    End If

                End If
            Else

                ' This branch covers every level other than 1 and 2, with no Major check. The
                ' second "_" segment becomes Style, so an IndexName without "_" throws here.
                Dim [single] As New DefinitionClass
                Dim nameString() As String = item.IndexName.Split("_")
                Dim linehatchname As String = item.Node.GetAttribute("LineHatchName")
                [single].LineHatchName = linehatchname
                Dim Patchcolor As String = item.Node.GetAttribute("PatchColor")
                Dim name As String = item.Node.GetAttribute("Name")
                [single].Number = CType(name, Integer)
                '做字符串判断,如果是 ” ” 直接存为白色,否则存为解析出的RGB颜色
                If Patchcolor = " " Then
                    [single].PatchColor = System.Drawing.Color.FromArgb(255, 255, 255)
                Else
                    Dim colorList() As String = Patchcolor.Split(",")
                    [single].PatchColor = System.Drawing.Color.FromArgb(colorList(0), colorList(1), colorList(2))
                End If
                Dim fillhatch As String = item.Node.GetAttribute("FillHatch")
                If fillhatch = " " Then
                    [single].FillHatch = Nothing
                Else
                    [single].FillHatch = fillhatch
                End If
                Dim componentstyle As String = item.Node.GetAttribute("ComponentStyle")
                If componentstyle = " " Then
                    [single].ComponentStyle = Nothing
                Else
                    [single].ComponentStyle = componentstyle
                End If
                [single].Style = nameString(1)
                If defaultpackage.ContainsKey(nameString(0)) Then
                    defaultpackage(nameString(0)).Add([single])
                End If
            End If
        Next

        '添加默认导出设置的前缀列表
        Dim numList As New List(Of String) From {1, 2}
        Dim majorList As New List(Of String) From {"建筑", "结构"}
        Dim prelist As New List(Of String) From {"A", "S"}
        ' This throws if the XML already produced a "常规" top-level key.
        defaultpackage.Add("常规", New List(Of DefinitionClass))
        For i As Integer = 0 To numList.Count - 1
            Dim newdef As New DefinitionClass
            newdef.Number = numList.Item(i)
            newdef.Major = majorList.Item(i)
            ' The three lists pair by index, giving (1, "建筑", "A") and (2, "结构", "S").
            newdef.Prefix = prelist.Item(i)
            defaultpackage.Item("常规").Add(newdef)
        Next

    End Sub

    ''' <summary>
    ''' 在窗体加载的时候添加到combobox中
    ''' </summary>
    ''' <remarks> </remarks>
    Public Sub SetCadVersion()
        '首先清除已有列表项
        ComboBoxEdit1.Properties.Items.Clear()
        '从导出设置中获取Cad版本信息
        Dim dwgOptions As New Autodesk.Revit.DB.DWGExportOptions
        ' The default FileVersion of a new DWGExportOptions decides whether the last entry is
        ' offered.
        Dim dwgVersion As Autodesk.Revit.DB.ACADVersion = dwgOptions.FileVersion

        '填入列表
        Dim CadVersionList As New List(Of String) From {"AutoCAD 2007 DWG", CadVerSion, "AutoCAD 2013 DWG", "AutoCAD 2018 DWG"}
        '判断cad版本
        Dim endIndex As Integer = CadVersionList.Count - 2
        If dwgVersion = Autodesk.Revit.DB.ACADVersion.R2018 Then endIndex = CadVersionList.Count - 1

        For i As Integer = 0 To endIndex Step 1
            ComboBoxEdit1.Properties.Items.Add(CadVersionList.Item(i))
        Next
        '设置初始值
        ComboBoxEdit1.SelectedText = CadVerSion
    End Sub

    ''' <summary>
    ''' There is no As clause, so the function returns Object. A grid Tag of "建筑" or "结构" overrides
    ''' the major that is passed in.
    ''' </summary>
    Private Function GetThePrefix(ByVal major As String, ByVal lineName As String, ByVal gridvi As GridView)
        '开始拼凑前缀   输入参数是专业和线型名
        If (gridvi.Tag = "建筑") Then
            major = "建筑"
        End If

        If (gridvi.Tag = "结构") Then
            major = "结构"
        End If
        ' This needs selectedNode to be a key of AllSetting, as the load handler does.
        Dim def_pre As List(Of DefinitionClass) = AllSetting.Item(selectedNode)._PreClass
        Dim showname As String = ""
        For Each item As DefinitionClass In def_pre
            Dim currentfreix As String = ""
            ' In VB, a Nothing prefix also equals "", so it adds no dash.
            If item.Prefix = "" Then
                currentfreix = ""
            Else
                currentfreix = item.Prefix & "-"
            End If
            If (item.Major = "建筑" AndAlso major = "建筑") Then
                ' The last matching entry wins. For example, Prefix "A" with lineName "Wall" gives
                ' "A-Wall".
                showname = currentfreix & lineName
            End If
            If (item.Major = "结构" AndAlso major = "结构") Then
                showname = currentfreix & lineName
            End If
        Next
        ' For any other major the plain lineName is returned. If the major matches but no entry
        ' has that major, the result is "".
        If major = "建筑" Or major = "结构" Then
        Else
            showname = lineName
        End If
        Return showname
    End Function

End Class
