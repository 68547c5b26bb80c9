' Lets the user pick Revit sheets and views from a checkable tree and export each checked one to
' DWG. Setting the combo box index on load fills the tree, and each later change rebuilds it.
' Every root node carries the element's ElementId in its Tag. The OK handler reads those Tags
' back, takes the CAD version from the first "出图设置" type, asks for a file name, then activates and
' exports each view in turn. The public doc and uiDoc fields must be set before the form loads,
' because the tree fill runs against doc.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BaseControlLib.ControlHelper.TreeTool
Imports BaseControlLib.ControlHelper
Imports DevExpress.XtraTreeList
Imports RevitLib

Public Class ExportDwgFrm

    ''' <summary>
    ''' Set by the caller before the form is shown; the tree fill and the export both read it.
    ''' </summary>
    Public doc As Document = Nothing
    Public uiDoc As UIDocument = Nothing

    Private Sub ExportDwgFrm_Load(sender As Object, e As EventArgs) Handles Me.Load

        '进行界面美化
        Call SetTreeListAppearance(Me.TreeList1)
        ' Changing the index from its unset value raises SelectedIndexChanged, which builds the
        ' tree; index 0 lists sheets only.
        Me.ComboBox1.SelectedIndex = 0
    End Sub
    '导出DWG
    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        '导出dwg

        Dim ListAll As New List(Of View)
        ' Only root nodes are scanned, and the fill appends every node at root level, so this
        ' covers the whole list.
        For i As Integer = 0 To Me.TreeList1.Nodes.Count - 1

            If Not Me.TreeList1.Nodes.Item(i).Checked Then
                Continue For
            End If
            Dim ve As ElementId = TreeList1.Nodes.Item(i).Tag
            Dim view As View = doc.GetElement(ve)
            ListAll.Add(view)
            '存储选中的视图以及图纸

        Next
        If ListAll.Count = 0 Then
            MsgBox("请先勾选图纸！", , "提示")
            Exit Sub
        End If

        ' The version string comes from the first element type with this name. If there is none,
        ' or its property is empty, the fallback below applies.
        Dim listType As List(Of Element) = GetRevitElementClass.GetElementType(doc, "出图设置")
        Dim CADVer As String = ""
        If listType.Count > 0 Then
            '获取版本号
            CADVer = RevitDBOClass.GetPropertyValue(listType.Item(0), "CAD版本", doc)
        End If
        If CADVer = "" Then
            CADVer = "AutoCAD 2010"
        End If

        Dim DownAddress As String = ""

        ' Keys match the dialog's 1-based FilterIndex, in the same order as the entries in
        ' str_filter.
        Dim typeAll As New Dictionary(Of Integer, String)
        typeAll.Add(1, "AutoCAD 2010 DWG")
        typeAll.Add(2, "AutoCAD 2007 DWG")
        typeAll.Add(3, "AutoCAD 2013 DWG")
        typeAll.Add(4, "AutoCAD 2018 DWG")

        Dim str_filter As String = ""
        Dim acadOption = New DWGExportOptions()
        Dim acadVer As ACADVersion = acadOption.FileVersion
        ' The fourth, 2018 entry is offered only when the default export options report a file
        ' version other than enum value 22.
        If acadVer = CType(22, ACADVersion) Then
            str_filter =
                "AutoCAD 2010 DWG(*.dwg)|*.dwg|AutoCAD 2007文件(*.dwg)|*.dwg|AutoCAD 2013文件(*.dwg)|*.dwg"
        Else
            str_filter =
                "AutoCAD 2010 DWG(*.dwg)|*.dwg|AutoCAD 2007文件(*.dwg)|*.dwg|AutoCAD 2013文件(*.dwg)|*.dwg|AutoCAD 2018文件(*.dwg)|*.dwg"
        End If

        Dim dlg As New SaveFileDialog()
        dlg.Title = "下料表"
        dlg.RestoreDirectory = True
        dlg.FileName = doc.Title.ToString & "-下料表"
        dlg.Filter = str_filter

        ' Preselects the entry whose text equals CADVer exactly; with no match, FilterIndex keeps
        ' the dialog default.
        For Each id As Integer In typeAll.Keys
            If typeAll.Item(id) = CADVer Then
                dlg.FilterIndex = id
            End If
        Next

        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            DownAddress = dlg.FileName
            ' Each view is made active before export. Every call receives the same file name and
            ' the CADVer string, not the filter the user picked.
            For Each view As View In ListAll
                uiDoc.ActiveView = view
                Call PublicClass.ExportDWG(doc, view.Id, CADVer, DownAddress)
            Next
            MsgBox("导出成功,请在【出图设置】中设置的图纸保存路径下查看。", , "提示")
        End If
        ' Reached on success and on cancel alike, so the form closes either way.
        Me.Close()
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click

        '取消
        Me.Close()
    End Sub
    '选择改变
    Private Sub TreeList1_AfterCheckNode(sender As Object, e As NodeEventArgs) Handles TreeList1.AfterCheckNode

        '子节点全选择
        Call SetCheckedChildNodes(e.Node, e.Node.CheckState)
        ' Children are updated first, then ancestors are set from the node's new state.
        Call SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged

        Dim listViewSheets As New List(Of Element)
        Dim ListViews As New List(Of Element)

        ' Index 1 lists views whose SupportsRevealConstraints is true; index 2 lists those views
        ' plus all sheets.
        If Me.ComboBox1.SelectedIndex = 0 Then
            listViewSheets = New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).ToElements
        ElseIf Me.ComboBox1.SelectedIndex = 1 Then
            For Each ele As Element In (New FilteredElementCollector(doc).OfClass(GetType(View)).ToElements)
                Dim ve As View = ele
                If Not ve.SupportsRevealConstraints Then
                    Continue For
                End If
                ListViews.Add(ve)
            Next
        ElseIf Me.ComboBox1.SelectedIndex = 2 Then
            listViewSheets = New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).ToElements
            For Each ele As Element In (New FilteredElementCollector(doc).OfClass(GetType(View)).ToElements)
                Dim ve As View = ele
                If Not ve.SupportsRevealConstraints Then
                    Continue For
                End If
                ListViews.Add(ve)
            Next
        End If

        Me.TreeList1.Nodes.Clear()
        ' The four preset groups fix their order at the top of the tree. A preset group adds no
        ' nodes unless a view's type has that name. Other type names become new groups in order of
        ' first appearance.
        Dim typeAll As New Dictionary(Of String, List(Of Element))

        typeAll.Add("三维视图", New List(Of Element))
        typeAll.Add("楼层平面", New List(Of Element))
        typeAll.Add("结构平面", New List(Of Element))
        typeAll.Add("建筑立面", New List(Of Element))
        For Each el As Element In ListViews
            Dim type As Element = doc.GetElement(el.GetTypeId)
            If Not typeAll.ContainsKey(type.Name) Then
                typeAll.Add(type.Name, New List(Of Element))
            End If
            typeAll.Item(type.Name).Add(el)
        Next

        For Each st As KeyValuePair(Of String, List(Of Element)) In typeAll
            For Each el As Element In st.Value
                Me.TreeList1.AppendNode(New Object() {st.Key & ":" & el.Name}, -1, el.Id)
            Next
        Next
        ' Sheets follow the views, labelled with the sheet number joined directly to the name.
        For Each vesheet As Element In listViewSheets
            If Not TypeOf vesheet Is ViewSheet Then
                Continue For
            End If
            Dim sheet As ViewSheet = vesheet
            Me.TreeList1.AppendNode(New Object() {"图纸视图：" & sheet.SheetNumber & vesheet.Name}, -1, vesheet.Id)

        Next

        Me.TreeList1.ExpandAll()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.TreeList1.CheckAll()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Unchecks root nodes only, which is every node in the flat tree built above.
        For i As Integer = 0 To Me.TreeList1.Nodes.Count - 1
            Me.TreeList1.Nodes.Item(i).Checked = False
        Next
    End Sub
End Class
