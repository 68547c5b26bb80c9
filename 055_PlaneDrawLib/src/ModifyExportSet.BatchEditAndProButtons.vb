' Holds the editing handlers of a form that manages named export settings, each a SettingClass
' stored in AllSetting under the name shown in TreeList1. Choosing a tree node binds that
' setting's lists to the Definition, ArcControl, StructControl, AnnotationCon and PrefixControl
' grids. The tab selected in Setting decides which grid view the search box and the batch-edit
' button act on. Batch edits write the dialog's values into the selected rows and then copy the
' chosen colour to every row in the four views whose prefix matches. Add, copy, rename and delete
' keep the tree nodes and the AllSetting keys in step.
Imports System.Xml
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports Microsoft.Win32
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
#Disable Warning IDE1006 ' 命名样式
Partial Public Class ModifyExportSet
#Enable Warning IDE1006 ' 命名样式
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks an XML element tree depth-first and adds one PropertyItemData per element to
    ''' XmlDataCol, keyed by the underscore-joined chain of Name attributes. For example, root "A"
    ''' with child "B" gives keys "A" and "A_B" at levels Leve and Leve+1. Only XmlElement children
    ''' are visited, so text and comment nodes are skipped. Collection.Add throws on a repeated key,
    ''' so two sibling elements with the same Name fail. The collection is created on first use when
    ''' the caller passes Nothing.
    ''' </summary>
    Public Shared Sub AddXMLNode_Recursion(xmlNode As XmlElement, Leve As Integer, Pre As String, ByRef XmlDataCol As Collection)
        Dim objData As DataStructureLib.PropertyItemData
        Dim sAttr As String
        sAttr = xmlNode.GetAttribute("Name")
        If Pre = "" Then Pre = sAttr Else Pre = Pre & "_" & sAttr
        objData = New DataStructureLib.PropertyItemData(Pre, xmlNode, Leve)
        If (XmlDataCol Is Nothing) Then XmlDataCol = New Collection
        XmlDataCol.Add(objData, Pre)
        If xmlNode.ChildNodes.Count > 0 Then
            For Each XmlNode2 As XmlNode In xmlNode.ChildNodes
                If TypeOf XmlNode2 Is XmlElement Then AddXMLNode_Recursion(CType(XmlNode2, XmlElement), Leve + 1, Pre, XmlDataCol)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fills MajorCom and AnCombo with the same three choices and RulesComb with the four matching
    ''' rules; items are appended, so a second call would list each entry twice.
    ''' </summary>
    Private Sub SetCombobox()
        Dim listrule As List(Of String) = New List(Of String)
        listrule.Add("族名称包含")
        listrule.Add("族名称等于")
        listrule.Add("族类型名称包含")
        listrule.Add("族类型名称等于")

        Dim listcom As List(Of String) = New List(Of String)
        listcom.Add("建筑")
        listcom.Add("结构")
        listcom.Add("无")

        For Each s As String In listcom
            MajorCom.Items.Add(s)
            AnCombo.Items.Add(s)
        Next

        For Each s As String In listrule
            RulesComb.Items.Add(s)

        Next
    End Sub

    ''' <summary>
    ''' Closes with OK whatever was edited; the caller reads the result.
    ''' </summary>
    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Collects the selected rows of the current tab's view, works out which fields all of them
    ''' share, and opens the batch dialog that fits the tab.
    ''' </summary>
    Private Sub Modify_Click(sender As Object, e As EventArgs) Handles Modify.Click
        Dim datasource As New DevExpress.XtraGrid.Views.Grid.GridView()
        If Setting.SelectedTabPage.Name = "建筑" Then
            datasource = GridView2
        ElseIf Setting.SelectedTabPage.Name = "结构" Then
            datasource = GridView3
        ElseIf Setting.SelectedTabPage.Name = "注释" Then
            datasource = GridView1
        End If
        ' Group rows have negative handles; they are dropped and the rest kept in reverse order,
        ' so selected handles {3, -1, 5} give [5, 3].
        Dim getRowIndex As Integer() = datasource.GetSelectedRows()

        Dim getNewRowIndex As New List(Of Integer)

        For i As Integer = getRowIndex.Count - 1 To 0 Step -1
            If getRowIndex(i) >= 0 Then
                getNewRowIndex.Add(getRowIndex(i))
            End If
        Next
        If getNewRowIndex.Count = 0 Then
            MsgBox("请选择需要修改的内容", vbInformation, "提示")
            Return
        End If
        ' listo carries the values common to every selected row; a field that differs anywhere is
        ' set to Nothing so the dialog can show it as mixed.
        Dim listo As New DefinitionClass
        '判断是否都一样

        Dim Hatch As String = ""
        Dim Major As String = ""
        Dim tColor As Color
        Dim LineName

        Hatch = datasource.GetRowCellValue(getNewRowIndex(0), "FillHatch")
        tColor = datasource.GetRowCellValue(getNewRowIndex(0), "PatchColor")
        LineName = datasource.GetRowCellValue(getNewRowIndex(0), "LineHatchName")
        If Setting.SelectedTabPage.Name = "注释" Then
            Major = datasource.GetRowCellValue(getNewRowIndex(0), "Major")
        End If

        listo.FillHatch = Hatch
        listo.PatchColor = tColor
        listo.LineHatchName = LineName
        listo.Major = Major

        ' Once a field becomes Nothing it stays Nothing, because the OrElse check on the current
        ' listo value keeps it there on later rows. With VB string comparison an empty string also
        ' counts as Nothing, so empty common values end up as Nothing too.
        For i = 0 To getNewRowIndex.Count - 1
            If datasource.GetRowCellValue(getNewRowIndex(i), "LineHatchName") <> LineName OrElse listo.LineHatchName = Nothing Then
                listo.LineHatchName = Nothing
            Else
                listo.LineHatchName = LineName
            End If

            If CType(datasource.GetRowCellValue(getNewRowIndex(i), "PatchColor"), Color) <> tColor OrElse listo.PatchColor = Nothing Then
                listo.PatchColor = Nothing
            Else
                listo.PatchColor = tColor
            End If

            If datasource.GetRowCellValue(getNewRowIndex(i), "FillHatch") <> Hatch OrElse listo.FillHatch = Nothing Then
                listo.FillHatch = Nothing
            Else
                listo.FillHatch = Hatch
            End If


            If Setting.SelectedTabPage.Name = "注释" Then
                If datasource.GetRowCellValue(getNewRowIndex(i), "Major") <> Major OrElse listo.Major = Nothing Then
                    listo.Major = Nothing
                Else
                    listo.Major = Major
                End If
            End If

        Next

        ' All four views take part, so a colour change can reach matching rows outside the current
        ' tab.
        Dim listgrid As New List(Of DevExpress.XtraGrid.Views.Grid.GridView) From {GridView1, GridView2, GridView3, Custom}

        If Setting.SelectedTabPage.Name = "注释" Then
            showBatchEditForZs(listo, datasource, getRowIndex, listgrid)
        Else
            showBatchEdit(listo, datasource, getRowIndex, listgrid)
        End If


    End Sub

    ''' <summary>
    ''' Batch editor for the 注释 tab: it can set Major, PatchColor and LineHatchName, and there is no
    ''' fill hatch.
    ''' </summary>
    Private Sub showBatchEditForZs(listo As DefinitionClass, datasource As DevExpress.XtraGrid.Views.Grid.GridView, getRowIndex As Integer(), listGridView As List(Of DevExpress.XtraGrid.Views.Grid.GridView))
        Dim v As New BatchEditForZs()
        v.listo = listo
        Dim listall As New List(Of String)
        Dim listpa As New List(Of String)
        ' The dialog's drop-down lists come from every row of the view, not only the selected
        ' ones.
        GetAllSelect(datasource, listall, listpa)
        v.ListFillPatch = listpa
        v.ListLineHatchName = listall

        If v.ShowDialog() = DialogResult.OK Then
            Dim LinePatchName As String = v.linePatchName.EditValue
            Dim prefix As String = v.major.EditValue

            ' Only fields the user filled in are written; an empty Major or line name and an unset
            ' colour leave the existing cell values alone.
            For i As Integer = 0 To getRowIndex.Count - 1
                If v.major.EditValue <> "" Then
                    datasource.SetRowCellValue(getRowIndex(i), "Major", v.major.EditValue)
                End If

                If v.PatchColor.EditValue <> Nothing Then
                    datasource.SetRowCellValue(getRowIndex(i), "PatchColor", v.PatchColor.EditValue)
                End If

                If v.linePatchName.EditValue <> "" Then
                    datasource.SetRowCellValue(getRowIndex(i), "LineHatchName", v.linePatchName.EditValue)
                End If
            Next

            ' After the selected rows change, the new colour is copied to each item in the other
            ' views whose GetThePrefix value equals the one built from the chosen major and line
            ' name. The rows are changed directly in the lists, so each grid is refreshed
            ' afterwards.
            For Each g As DevExpress.XtraGrid.Views.Grid.GridView In listGridView
                For Each t As DefinitionClass In g.DataSource
                    Dim tCurrentpre As String = GetThePrefix(prefix, LinePatchName, datasource)
                    Dim tTrunkpre As String = GetThePrefix(t.Major, t.LineHatchName, g)
                    If tCurrentpre <> tTrunkpre Then
                        Continue For
                    End If

                    If v.PatchColor.EditValue <> Nothing Then
                        t.PatchColor = v.PatchColor.EditValue
                    End If
                Next
                g.GridControl.RefreshDataSource()
            Next
        End If

    End Sub
    ''' <summary>
    ''' Same flow as the 注释 editor, but for the 建筑 and 结构 tabs: it sets FillHatch instead of Major,
    ''' and the prefix it compares is built with an empty major.
    ''' </summary>
    Private Sub showBatchEdit(listo As DefinitionClass, datasource As DevExpress.XtraGrid.Views.Grid.GridView, getRowIndex As Integer(), listGridView As List(Of DevExpress.XtraGrid.Views.Grid.GridView))
        Dim v As New BatchEdit()
        v.listo = listo
        Dim listall As New List(Of String)
        Dim listpa As New List(Of String)
        GetAllSelect(datasource, listall, listpa)
        v.ListFillPatch = listpa
        v.ListLineHatchName = listall

        If v.ShowDialog() = DialogResult.OK Then
            Dim LinePatchName As String = v.linePatchName.EditValue

            For i As Integer = 0 To getRowIndex.Count - 1
                If v.FillName.EditValue <> "" Then
                    datasource.SetRowCellValue(getRowIndex(i), "FillHatch", v.FillName.EditValue)
                End If

                If v.PatchColor.EditValue <> Nothing Then
                    datasource.SetRowCellValue(getRowIndex(i), "PatchColor", v.PatchColor.EditValue)
                End If

                If v.linePatchName.EditValue <> "" Then
                    datasource.SetRowCellValue(getRowIndex(i), "LineHatchName", v.linePatchName.EditValue)
                End If
            Next

            For Each g As DevExpress.XtraGrid.Views.Grid.GridView In listGridView
                For Each t As DefinitionClass In g.DataSource
                    ' The current prefix is built with an empty major, while each candidate row
                    ' uses its own Major. Matches therefore depend on how GetThePrefix treats that
                    ' difference.
                    Dim tCurrentpre As String = GetThePrefix("", LinePatchName, datasource)
                    Dim tTrunkpre As String = GetThePrefix(t.Major, t.LineHatchName, g)
                    If tCurrentpre <> tTrunkpre Then
                        Continue For
                    End If

                    If v.PatchColor.EditValue <> Nothing Then
                        t.PatchColor = v.PatchColor.EditValue
                    End If
                Next
                g.GridControl.RefreshDataSource()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Gathers the distinct LineHatchName and FillHatch values of the view's whole data source, in
    ''' the order first seen. A FillHatch of "/" is never added. The lists are filled in place, so
    ''' the caller must pass lists that are already created.
    ''' </summary>
    Private Sub GetAllSelect(datasource As DevExpress.XtraGrid.Views.Grid.GridView, ByRef listLineHatchName As List(Of String), ByRef listFillPatch As List(Of String))
        For Each t As DefinitionClass In datasource.DataSource
            Dim tLine As String = t.LineHatchName
            Dim tPatch As String = t.FillHatch

            If Not listLineHatchName.Contains(tLine) Then
                listLineHatchName.Add(tLine)
            End If

            If Not listFillPatch.Contains(tPatch) Then
                If tPatch = "/" Then
                    Continue For
                End If
                listFillPatch.Add(tPatch)
            End If

        Next
    End Sub


    ''' <summary>
    ''' Searching needs a focused setting, because an empty search reloads the full list from that
    ''' setting.
    ''' </summary>
    Private Sub Search_EditValueChanged(sender As Object, e As EventArgs) Handles Search.EditValueChanged
        If TreeList1.FocusedNode Is Nothing Then
            Return
        End If

        GetSearchResult()

    End Sub

    ''' <summary>
    ''' Filters the current tab's grid by case-sensitive substring and puts a new list of the
    ''' matches in its data source; an empty search text puts back the focused setting's full list
    ''' for that tab.
    ''' </summary>
    Private Sub GetSearchResult()
        Dim SearchText As String = Search.Text
        Dim datasource As New DevExpress.XtraGrid.GridControl
        If Setting.SelectedTabPage Is Nothing Then
            Return
        End If

        ' Assumes the tab page's first control is its GridControl.
        datasource = Setting.SelectedTabPage.Controls(0)

        If SearchText <> "" Then
            Dim tList As New List(Of DefinitionClass)
            For Each t As DefinitionClass In datasource.DataSource
                Dim tStyle As String = ""
                ' On the 建筑 and 结构 tabs the style searched is ComponentStyle; on any other tab it
                ' is AnnotationStyle.
                If Setting.SelectedTabPage.Name = "建筑" OrElse Setting.SelectedTabPage.Name = "结构" Then
                    tStyle = t.ComponentStyle
                Else
                    Setting.SelectedTabPage.Name = "注释"
                    tStyle = t.AnnotationStyle
                End If

                ' FillHatch can be Nothing, for example on rows added with no fill, so it is
                ' searched only when present; a row matches if any searched field contains the
                ' text.
                If t.FillHatch IsNot Nothing Then
                    If tStyle.Contains(SearchText) = False AndAlso t.LineHatchName.Contains(SearchText) = False AndAlso t.FillHatch.Contains(SearchText) = False Then

                    Else
                        tList.Add(t)
                    End If
                Else
                    If tStyle.Contains(SearchText) = False AndAlso t.LineHatchName.Contains(SearchText) = False Then

                    Else
                        tList.Add(t)
                    End If
                End If

            Next
            datasource.DataSource = tList
        Else
            If Setting.SelectedTabPage.Name = "建筑" Then
                datasource.DataSource = AllSetting(TreeList1.FocusedNode.GetDisplayText(0))._ArcClass
            End If
            If Setting.SelectedTabPage.Name = "结构" Then
                datasource.DataSource = AllSetting(TreeList1.FocusedNode.GetDisplayText(0))._StructClass
            End If
            If Setting.SelectedTabPage.Name = "注释" Then
                datasource.DataSource = AllSetting(TreeList1.FocusedNode.GetDisplayText(0))._AnnotationClass
            End If


        End If

        ' Regrouping after the data source is swapped keeps the group rows expanded.
        datasource.RefreshDataSource()
        ExpandGroup()
    End Sub

    ''' <summary>
    ''' Creates an empty setting under a new name. The dialog receives every existing node name, and
    ''' the text it starts with is only a prompt for the user to replace.
    ''' </summary>
    Private Sub AddPro_Click(sender As Object, e As EventArgs) Handles AddPro.Click
        Dim listtree As List(Of TreeListNode) = TreeList1.GetNodeList()
        Dim listname As New List(Of String)
        For Each t As TreeListNode In listtree
            listname.Add(t.GetDisplayText(0))
        Next
        Dim NP As New NameProject
        NP.setName = listname
        NP.Text = "新的导出设置"
        NP.TextBox1.Text = "请输入设置名称"
        If NP.ShowDialog() = DialogResult.OK Then
            Dim listarc As List(Of DefinitionClass) = New List(Of DefinitionClass)
            Dim liststruct As List(Of DefinitionClass) = New List(Of DefinitionClass)
            Dim listanno As List(Of DefinitionClass) = New List(Of DefinitionClass)
            Dim listpre As List(Of DefinitionClass) = New List(Of DefinitionClass)

            GetTheNull(listarc, liststruct, listanno, listpre)

            ' The node is focused before the setting is added to AllSetting, so FocusedNodeChanged
            ' finds no entry and binds nothing; the grids are therefore bound by hand below.
            Dim setnode As TreeListNode = TreeList1.AppendNode(New Object() {NP.TextBox1.Text}, -1, "默认")
            TreeList1.FocusedNode = setnode

            Dim sc As New SettingClass(listarc, liststruct, New List(Of DefinitionClass), listanno, listpre, 0, CadVerSion)
            AllSetting.Add(NP.TextBox1.Text, sc)

            Definition.DataSource = sc._DefinitionClass
            ArcControl.DataSource = sc._ArcClass
            StructControl.DataSource = sc._StructClass
            AnnotationCon.DataSource = sc._AnnotationClass
            PrefixControl.DataSource = sc._PreClass
            ExpandGroup()
            ' A new setting is created with colour set 0, which matches the RadioButton choice.
            RadioButton.Checked = True

        End If


    End Sub

    ''' <summary>
    ''' Copies the focused setting under a new name, suggested as the old name plus "1", for example
    ''' "Plan" becomes "Plan1".
    ''' </summary>
    Private Sub CopyPro_Click(sender As Object, e As EventArgs) Handles CopyPro.Click
        Dim listtree As List(Of TreeListNode) = TreeList1.GetNodeList()
        Dim listname As New List(Of String)
        For Each t As TreeListNode In listtree
            listname.Add(t.GetDisplayText(0))
        Next


        Dim NP As New NameProject
        NP.setName = listname
        NP.Text = "新的导出设置"
        NP.TextBox1.Text = TreeList1.FocusedNode.GetDisplayText(0) & "1"
        If NP.ShowDialog() = DialogResult.OK Then
            Dim tname As String = TreeList1.FocusedNode.GetDisplayText(0)
            Dim tSettingClass As SettingClass = Nothing
            GetNewSet(tSettingClass, tname)

            ' Unlike AddPro, the copy is stored before its node is focused, so FocusedNodeChanged
            ' finds it and binds the grids.
            AllSetting.Add(NP.TextBox1.Text, tSettingClass)
            Dim setnode As TreeListNode = TreeList1.AppendNode(New Object() {NP.TextBox1.Text}, -1, "默认")
            TreeList1.FocusedNode = setnode

        End If



    End Sub

    ''' <summary>
    ''' The name and the previous sibling are read before deletion, because the focused node is gone
    ''' afterwards. When the first node is deleted PrevNode is Nothing, and FocusedNodeChanged then
    ''' returns without binding.
    ''' </summary>
    Private Sub DeletePro_Click(sender As Object, e As EventArgs) Handles DeletePro.Click
        Dim tText As String = TreeList1.FocusedNode.GetDisplayText(0)
        Dim pre = TreeList1.FocusedNode.PrevNode
        TreeList1.DeleteSelectedNodes()

        AllSetting.Remove(tText)
        TreeList1.FocusedNode = pre
    End Sub

    ''' <summary>
    ''' Builds a new SettingClass from the named setting by copying each of its five lists item by
    ''' item, so edits to the result do not touch the source's rows. Colour set and CAD version are
    ''' carried over as they are.
    ''' </summary>
    Private Sub GetNewSet(ByRef agent As SettingClass, settingName As String)
        Dim listarc As New List(Of DefinitionClass)
        GetDefinitionClass(AllSetting(settingName)._ArcClass, listarc)
        Dim liststruct As New List(Of DefinitionClass)
        GetDefinitionClass(AllSetting(settingName)._StructClass, liststruct)
        Dim listdefault As New List(Of DefinitionClass)
        GetDefinitionClass(AllSetting(settingName)._DefinitionClass, listdefault)
        Dim listanno As New List(Of DefinitionClass)
        GetDefinitionClass(AllSetting(settingName)._AnnotationClass, listanno)
        Dim listpre As New List(Of DefinitionClass)
        GetDefinitionClass(AllSetting(settingName)._PreClass, listpre)

        agent = New SettingClass(listarc, liststruct, listdefault, listanno, listpre, AllSetting(settingName)._ColorSet, AllSetting(settingName)._CadVersion)

    End Sub

    ''' <summary>
    ''' Copies each DefinitionClass field by field into newArc, which must already exist. A source
    ''' of Nothing sets newArc to Nothing, so a missing list stays missing in the copy.
    ''' </summary>
    Private Sub GetDefinitionClass(arcClass As List(Of DefinitionClass), ByRef newArc As List(Of DefinitionClass))
        If arcClass Is Nothing Then
            newArc = Nothing
        Else
            For Each t As DefinitionClass In arcClass
                Dim [to] As New DefinitionClass
                [to].AnnotationStyle = t.AnnotationStyle
                [to].ComponentStyle = t.ComponentStyle
                [to].FillHatch = t.FillHatch
                [to].Keyword = t.Keyword
                [to].LineHatchName = t.LineHatchName
                [to].Major = t.Major
                [to].Number = t.Number
                [to].PatchColor = t.PatchColor
                [to].Prefix = t.Prefix
                [to].Rules = t.Rules
                [to].Style = t.Style
                newArc.Add([to])
            Next
        End If
    End Sub

    ''' <summary>
    ''' The focused node's own name is left out of the list given to the dialog, so keeping the
    ''' current name is still accepted.
    ''' </summary>
    Private Sub RenamePro_Click(sender As Object, e As EventArgs) Handles RenamePro.Click
        Dim listtree As List(Of TreeListNode) = TreeList1.GetNodeList()
        Dim listname As New List(Of String)
        For Each t As TreeListNode In listtree
            If t IsNot TreeList1.FocusedNode Then listname.Add(t.GetDisplayText(0))
        Next
        Dim NP As New RenamePro
        NP.Text = "重命名导出设置"
        NP.setName = listname

        Dim tText As String = TreeList1.FocusedNode.GetDisplayText(0)
        NP.OldName_Re.Text = tText
        NP.NewName_Re.Text = tText
        If NP.ShowDialog() = DialogResult.OK Then
            TreeList1.FocusedNode.SetValue(0, NP.NewName_Re.Text)

            '创建一个新的settingClass赋值

            Dim tSettingClass As SettingClass = Nothing
            ' The renamed entry is a fresh copy stored under the new key and the old key is
            ' removed, so the grids are rebound to the copy.
            GetNewSet(tSettingClass, tText)

            AllSetting.Remove(tText)
            AllSetting.Add(NP.NewName_Re.Text, tSettingClass)
            Definition.DataSource = tSettingClass._DefinitionClass
            ArcControl.DataSource = tSettingClass._ArcClass
            StructControl.DataSource = tSettingClass._StructClass
            AnnotationCon.DataSource = tSettingClass._AnnotationClass
            PrefixControl.DataSource = tSettingClass._PreClass
            ExpandGroup()

        End If

    End Sub


    ''' <summary>
    ''' Binds the focused setting's lists to the five grids and shows its CAD version and colour
    ''' mode.
    ''' </summary>
    Private Sub TreeList1_FocusedNodeChanged(sender As Object, e As FocusedNodeChangedEventArgs) Handles TreeList1.FocusedNodeChanged
        If TreeList1.FocusedNode Is Nothing Then Return
        Dim TypeText As String = TreeList1.FocusedNode.GetDisplayText(0)
        If TypeText Is Nothing Then
            Return
        End If
        ' The 默认导出设置 node always stays, because its delete and rename buttons are disabled.
        If TypeText = "默认导出设置" Then
            DeletePro.Enabled = False
            RenamePro.Enabled = False
        Else
            DeletePro.Enabled = True
            RenamePro.Enabled = True
        End If
        If AllSetting.ContainsKey(TypeText) Then
            Dim sc As SettingClass = AllSetting(TypeText)
            Definition.DataSource = sc._DefinitionClass
            ArcControl.DataSource = sc._ArcClass
            StructControl.DataSource = sc._StructClass
            AnnotationCon.DataSource = sc._AnnotationClass
            PrefixControl.DataSource = sc._PreClass

            ComboBoxEdit1.Text = AllSetting(selectedNode)._CadVersion
            ComboBoxEdit1.SelectedText = sc._CadVersion

            ' A _ColorSet of 1 selects RadioButtonReal; any other value selects RadioButton.
            If sc._ColorSet = 1 Then
                RadioButtonReal.Checked = True
            Else
                RadioButton.Checked = True
            End If

            ExpandGroup()

        End If

    End Sub


    ''' <summary>
    ''' Clears the search box when the tab changes, so a filter applied on one tab does not carry
    ''' over to the next.
    ''' </summary>
    Private Sub XtraTabControl1_SelectedPageChanged(sender As Object, e As EventArgs) Handles Setting.SelectedPageChanged
        If Not Search Is Nothing AndAlso Search.Text <> "" Then
            Search.Text = ""
        End If

        ' Shows the search controls only on the 建筑, 结构 and 注释 tabs.
        If Not (Setting.SelectedTabPage.Name <> "建筑" AndAlso Setting.SelectedTabPage.Name <> "结构") OrElse Setting.SelectedTabPage.Name = "注释" Then
            Label1.Visible = True
            Search.Visible = True
        Else
            Label1.Visible = False
            Search.Visible = False
        End If

        ' The batch Modify button is hidden on the two tabs that have no batch editing.
        If Setting.SelectedTabPage.Name = "按关键字设置图层" OrElse Setting.SelectedTabPage.Name = "常规" Then
            Modify.Visible = False
        Else
            Modify.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Appends a blank "族名称包含" rule to the Definition list, numbered one past Custom.RowCount; for
    ''' example, 3 rows give Number 4.
    ''' </summary>
    Private Sub AddNewRow_Click(sender As Object, e As EventArgs) Handles AddNewRow.Click
        Dim adt As DefinitionClass = New DefinitionClass
        adt.Number = Custom.RowCount + 1
        adt.Rules = "族名称包含"
        adt.Keyword = Nothing
        adt.LineHatchName = Nothing
        adt.PatchColor = Nothing
        adt.FillHatch = Nothing

        ' When a list is already bound, the row is added to that list itself, so the setting in
        ' AllSetting gets it too. Otherwise a new list is made and bound to the grid only.
        If Not Definition.DataSource Is Nothing Then
            Dim listme As List(Of DefinitionClass) = CType(Definition.DataSource, List(Of DefinitionClass))
            listme.Add(adt)
            Definition.DataSource = listme
        Else
            Dim lad As List(Of DefinitionClass) = New List(Of DefinitionClass)
            lad.Add(adt)
            Definition.DataSource = lad
        End If
        Definition.RefreshDataSource()

    End Sub

    ''' <summary>
    ''' Removes the selected rows of the Custom view from its data source.
    ''' </summary>
    Private Sub DeleteRow_Click(sender As Object, e As EventArgs) Handles DeleteRow.Click
        Custom.DeleteSelectedRows()

    End Sub
End Class
