' Edits calculation-setting properties in a DevExpress vertical grid shown as a modal dialog, with
' a side panel that draws a metafile picture for the focused property. A caller runs init to
' resolve the setting class and ids, then loadData, which fetches property definitions and stored
' values and rebuilds the grid through LoadCalcSetControl and the AddEditorRow helpers. Editing a
' cell validates the value, saves it and rebuilds the grid. Focus changes fill the description
' label and load the picture through Loadbmp and drawRabarImg. The IsLoad flag, ProperCol and
' mtfile are shared across these steps, and the recover buttons delete stored values before
' reloading.
Imports RegexLib
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Rows
Imports BaseControlLib

Public Class CalcSetView
    Implements RebarEngine.IBExcutePro
    ''' <summary>
    ''' Storage scope passed to every read, update and delete call, so the grid and the store stay
    ''' on the same property set.
    ''' </summary>
    Private PropertyType As RebarEngine.EPropertyType
    ''' <summary>
    ''' Instance id, passed as the layid argument when reading, writing or deleting values; Excute
    ''' sets it to 0 for base types.
    ''' </summary>
    Private InsId As Integer = 0
    Private Pubid As Integer = 0
    ''' <summary>
    ''' Class name resolved by GetTypeNameJS; it keys the data calls, the validation rule path, the
    ''' button dialog and the image folder.
    ''' </summary>
    Private CalcSetClassName As String = Nothing
    ''' <summary>
    ''' Used only to filter level-1 categories in LoadCalcSetControl, so it must hold the name as
    ''' the caller passed it, not the resolved one.
    ''' </summary>
    Private ClassName As String = Nothing '传进来的实际类型名称
    Private OldImgPath As String = Nothing
    ''' <summary>
    ''' True while the grid is being rebuilt, so VGControl_FocusedRowChanged ignores the focus
    ''' changes that adding rows can raise.
    ''' </summary>
    Private IsLoad As Boolean = False
    ''' <summary>
    ''' Stored values keyed by IndexName, each a String array; ItemButtonClick reads its element 2
    ''' as the current choice.
    ''' </summary>
    Private ProperCol As Collection
    ''' <summary>
    ''' Picture drawn by Panel1_Paint; drawRabarImg disposes the old one before it replaces it.
    ''' </summary>
    Private mtfile As System.Drawing.Imaging.Metafile = Nothing

    ''' <summary>
    ''' Must run before loadData, since loadData reads CalcSetClassName, Pubid, InsId and
    ''' PropertyType, all of which are set here.
    ''' </summary>
    Public Sub init(ByVal pClassName As String, ByVal PType As RebarEngine.EPropertyType, Optional pubid As Integer = 0, Optional insId As Integer = 0)

        PropertyType = PType
        ' The recover-all button is shown only when the property type's numeric value is 3.
        If PType = 3 Then
            RecoverAll_Calc.Visible = True
        Else
            RecoverAll_Calc.Visible = False
        End If

        ClassName = pClassName
        ' The resolved name depends on pubid and on whether the current document is a Pro
        ' document.
        CalcSetClassName = RebarEngine.RebarDbUtility.GetTypeNameJS(ClassName, pubid, RebarEngine.PubModule.CalDoc.IsPro)
        Me.Pubid = pubid
        Me.InsId = insId
        VGControl.Dock = DockStyle.Fill

    End Sub


    ''' <summary>
    ''' Builds the image path under SysPath\GjConfig\计算设置\&lt;GetGJGF()&gt;\&lt;caption&gt;\ and
    ''' loads it as a metafile, then repaints. For example, Image "a.dxf" becomes "a.emf" under that
    ''' folder. OldImgPath is set even when no file is loaded.
    ''' </summary>
    Private Sub drawRabarImg(caption As String, imgPath As String)
        If imgPath Is Nothing Then
            Return
        End If

        imgPath = imgPath.Replace(".dxf", ".emf")
        ' Rows of "楼梯梁" take their pictures from the "框架梁" folder.
        If caption = "楼梯梁" Then
            caption = "框架梁"
        End If
        OldImgPath = RebarEngine.PubModule.CalDoc.SysPath + "GjConfig\计算设置\" + RebarEngine.SqlRebarData.GetGJGF() + "\" + caption + "\" + imgPath

        ' Only emf files are drawn; any other name leaves mtfile and the panel as they were.
        If Not imgPath.Contains("emf") Then Return
        ' Takes the three characters after the last dot, so for "a.emf" it gets "emf".
        Dim extension As String = imgPath.Substring(imgPath.LastIndexOf("."c) + 1, 3)
        If extension.Equals("emf") Then
            If mtfile IsNot Nothing Then mtfile.Dispose()
            ' A missing file clears mtfile, so the panel paints only its black background.
            If IO.File.Exists(OldImgPath) Then
                mtfile = New System.Drawing.Imaging.Metafile(OldImgPath)
            Else
                mtfile = Nothing
            End If
            Panel1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from storage, then shows the picture and description for the focused row.
    ''' The focused record number is used as the top-level row index and the focused row's Index as
    ''' the child index. With nothing focused both stay 0, which picks the first child of the first
    ''' category.
    ''' </summary>
    Public Sub loadData()
        LoadCalcSetData(VGControl, CalcSetClassName, Pubid, InsId)
        If VGControl Is Nothing OrElse VGControl.Rows.Count = 0 Then
            Return
        End If
        Dim Rowrecord As Integer = 0
        Dim ChildRowIndex As Integer = 0
        If VGControl.FocusedRow IsNot Nothing Then
            Rowrecord = VGControl.FocusedRecord
            ChildRowIndex = VGControl.FocusedRow.Index
        End If

        ' Only an editor row gets a picture. A category child ends the method, so the focus
        ' handler is not run.
        If TypeOf (VGControl.Rows.Item(Rowrecord).ChildRows(ChildRowIndex)) Is EditorRow Then
            Loadbmp(DirectCast(VGControl.Rows.Item(Rowrecord).ChildRows(ChildRowIndex), EditorRow))
        Else
            Return
        End If
        ' Calls the focus handler directly so the description label is filled even when focus did
        ' not change.
        VGControl_FocusedRowChanged(VGControl, Nothing)
    End Sub

#Region "加载数据"

    ''' <summary>
    ''' 加载数据
    ''' </summary>
    Private Sub LoadCalcSetData(grid As VGridControl, className As String, pubid As Integer, layid As Integer)
        ' The grid is cleared first, so every reload builds all rows again from the stored data.
        grid.Rows.Clear()
        Dim XmlProData As DataStructureLib.PropertyItemDataArray = RebarEngine.RebarDbUtility.GetCalcSetPro(className, pubid, layid, PropertyType)
        ' ProperCol is kept on the instance because ItemButtonClick reads it after loading.
        ProperCol = XmlProData.ProperCol.ToCollection
        Dim XmlCol As Collection = New Collection
        For i As Integer = 0 To XmlProData.Count - 1
            ' Definitions are keyed by IndexName, so each IndexName must be unique: Collection.Add
            ' rejects a duplicate key.
            XmlCol.Add(XmlProData.Item(i), XmlProData.Item(i).IndexName)
        Next
        LoadCalcSetControl(grid, XmlCol, ProperCol)
    End Sub

    ''' <summary>
    ''' 加载控件
    ''' </summary>
    Private Sub LoadCalcSetControl(VGird As VGridControl, XmlCol As Collection, ProperCol As Collection)
        ' Builds the row tree from definitions in order, using each item's Level. Level 1 makes a
        ' top category. Level 2 adds either a group category or an editor row under the last
        ' category. Deeper items go under the last group.
        IsLoad = True
        Dim CRow As CategoryRow = Nothing
        Dim ERow As EditorRow = Nothing
        Dim ChildERow As EditorRow = Nothing
        Dim pCategoeyRow As CategoryRow = Nothing
        Dim CountLevel As Integer = 0
        Dim isdefault As Boolean = True  '控件默认值是否相同

        ' VB Collection indexes start at 1, hence the 1-based loop.
        For irowdata As Integer = 1 To XmlCol.Count
            isdefault = True
            Dim PFProperty As DataStructureLib.PropertyItemData = DirectCast(XmlCol(irowdata), DataStructureLib.PropertyItemData)
            ' CRow is replaced only here, so later levels always attach to the latest category
            ' that was added.
            If PFProperty.Level = 1 Then
                Dim Name = PFProperty.Node.GetAttribute("Name")
                ' For "平板" only the "板洞补强筋" category is shown; for the two slab-rebar-line classes
                ' that category is hidden.
                If ClassName = "平板" AndAlso Name <> "板洞补强筋" Then
                    Continue For
                ElseIf (ClassName = "现浇板板筋线" OrElse ClassName = "筏板基础板筋线") AndAlso Name = "板洞补强筋" Then
                    Continue For
                End If
                ' The "随公共属性" category is never shown.
                If Name = "随公共属性" Then
                    Continue For
                End If
                CRow = New CategoryRow(Name)
                CRow.Height = 22
                CRow.Name = " " & Name

                If PFProperty.Node.GetAttribute("IsExpand") = "true" Then
                    CRow.Expanded = True
                Else
                    CRow.Expanded = False
                End If
                CRow.Tag = PFProperty
                VGird.Rows.Add(CRow)
            ElseIf PFProperty.Level = 2 Then
                ' A level-2 item met before any category has been added is dropped.
                If CRow IsNot Nothing Then  '判断是否为组
                    ' A Group node becomes a nested category, and deeper items attach to it
                    ' through pCategoeyRow.
                    If PFProperty.Node.Name = "Group" Then
                        Dim _CRow As New CategoryRow(PFProperty.Node.GetAttribute("Caption"))
                        _CRow.Height = 22
                        _CRow.Name = " " & Name
                        If PFProperty.Node.GetAttribute("IsExpand") = "true" Then
                            _CRow.Expanded = True
                        Else
                            _CRow.Expanded = False
                        End If
                        _CRow.Tag = PFProperty
                        CRow.ChildRows.Add(_CRow)
                        pCategoeyRow = _CRow
                    Else
                        ERow = AddEditorRow(ProperCol, CRow, PFProperty, isdefault, "JSSZ")
                        '用默认值判断控件值是否相同
                        If isdefault = False Then
                            ERow.Appearance.Options.UseForeColor = True
                            ERow.Appearance.Options.HighPriority = True
                            ERow.Appearance.ForeColor = Drawing.Color.Red
                        End If
                        ERow.Height = 22
                    End If
                End If
            Else
                ' Items with any level other than 1 or 2 land here. A Group makes a category under
                ' the current top category; other items become editor rows under the last group.
                If PFProperty.Node.Name = "Group" Then
                    Dim _CateRow As New CategoryRow(PFProperty.Node.GetAttribute("Caption"))
                    _CateRow.Height = 22
                    _CateRow.Name = " " & Name
                    If PFProperty.Node.GetAttribute("IsExpand") = "true" Then
                        _CateRow.Expanded = True
                    Else
                        _CateRow.Expanded = False
                    End If
                    _CateRow.Tag = PFProperty
                    CRow.ChildRows.Add(_CateRow)
                    pCategoeyRow = _CateRow
                Else
                    ' Deeper items that come before any group are dropped.
                    If pCategoeyRow IsNot Nothing Then
                        ' When the level falls below the previous item's level, the row goes under
                        ' the top category instead of the group. For example, a level-4 item
                        ' followed by a level-3 item puts the level-3 row directly under CRow.
                        If PFProperty.Level < CountLevel Then
                            pCategoeyRow = CRow
                        End If
                        ChildERow = AddChildEditorRow(ProperCol, pCategoeyRow, PFProperty, isdefault, "JSSZ")
                        If isdefault = False Then
                            ChildERow.Appearance.Options.UseForeColor = True
                            ChildERow.Appearance.Options.HighPriority = True
                            ChildERow.Appearance.ForeColor = Drawing.Color.Red
                        End If
                        ChildERow.Height = 22
                        CountLevel = PFProperty.Level
                    End If
                End If

            End If

        Next

        ' After a fresh load nothing is focused, so the first child of the first category gets
        ' focus.
        If VGControl.FocusedRow Is Nothing Then
            If VGControl.Rows.Count > 0 Then
                If VGControl.Rows(0).ChildRows.Count > 0 Then
                    VGControl.FocusedRow = VGControl.Rows(0).ChildRows.Item(0)
                End If
            End If
        End If
        ' Cleared only after focus is set, so the focus change made above does not reach the
        ' handler.
        IsLoad = False
    End Sub
#Region "由控件类型添加控件"
    ''' <summary>
    ''' 添加控件到 VGControl 
    ''' </summary>
    ''' <param name="colpublic">参数控件列表</param>
    ''' <param name="CRow">父节点 Category类型</param>
    ''' <param name="PFProperty">参数对象</param>
    ''' <param name="DataType">jssz：表示计算设置构建</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AddEditorRow(colpublic As Collection, CRow As CategoryRow, PFProperty As DataStructureLib.PropertyItemData, Optional ByRef isDefault As Boolean = True, Optional DataType As String = "") As EditorRow

        ' Picks the repository editor from the node's "Type" attribute; an empty type is treated
        ' as text. Any other type returns Nothing and adds no row. The editor row itself is
        ' created by EditRowClass.
        Dim ERow As EditorRow = Nothing
        Dim eds As New EditRowClass(CalcSetClassName)
        Select Case PFProperty.Node.GetAttribute("Type")
            ' 2015.07.22 控件改造
            Case "text", ""
                Dim txtEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit = Nothing
                ERow = eds.AddTextEdit(colpublic, PFProperty, txtEdit, isDefault)
            Case "list"
                Dim ComEdit As DevExpress.XtraEditors.Repository.RepositoryItemComboBox = Nothing
                ERow = eds.AddListEdit(colpublic, PFProperty, ComEdit, isDefault)
            ' Both "from" and "form" give a button editor. Its button opens the parameter dialog
            ' through ItemButtonClick, and the editor carries the row's name.
            Case "from", "form"

                Dim BtnEdit As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit = Nothing
                ERow = eds.AddFormEdit(colpublic, PFProperty, BtnEdit, isDefault)
                BtnEdit.Name = ERow.Name
                AddHandler BtnEdit.ButtonClick, AddressOf ItemButtonClick
            Case "check"
                Dim CheckListEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit = Nothing
                ERow = eds.AddCheckEdit(colpublic, PFProperty, CheckListEdit, isDefault)
            Case "Radio"
                Dim RadioEdit As DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup = Nothing
                ERow = eds.AddRadioEdit(colpublic, PFProperty, RadioEdit, isDefault)
        End Select

        If ERow IsNot Nothing Then
            ' The caption is indented by two spaces so editor rows sit visibly inside their
            ' category.
            ERow.Properties.Caption = "  " & ERow.Properties.Caption
            CRow.ChildRows.Add(ERow)
        End If
        Return ERow
    End Function

    ''' <summary>
    ''' Same editor choice as AddEditorRow, but the row goes under a group category and is renamed
    ''' to the item's IndexName. VGControl_CellValueChanged uses the row name as the key when it
    ''' saves.
    ''' </summary>
    Private Function AddChildEditorRow(colpublic As Collection, ERow As CategoryRow, PFProperty As DataStructureLib.PropertyItemData, Optional ByRef isDefault As Boolean = True, Optional DataType As String = "") As EditorRow
        Dim ChildERow As EditorRow = Nothing
        Dim eds As New EditRowClass(CalcSetClassName)
        Select Case PFProperty.Node.GetAttribute("Type")
            ' 2015.07.22 控件改造
            Case "text", ""
                Dim txtEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit = Nothing
                ChildERow = eds.AddTextEdit(colpublic, PFProperty, txtEdit, isDefault)
            Case "list"
                Dim ComEdit As DevExpress.XtraEditors.Repository.RepositoryItemComboBox = Nothing
                ChildERow = eds.AddListEdit(colpublic, PFProperty, ComEdit, isDefault)
            Case "from", "form"

                Dim BtnEdit As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit = Nothing
                ChildERow = eds.AddFormEdit(colpublic, PFProperty, BtnEdit, isDefault)
                BtnEdit.Name = ChildERow.Name
                AddHandler BtnEdit.ButtonClick, AddressOf ItemButtonClick
            Case "check"
                Dim CheckListEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit = Nothing
                ChildERow = eds.AddCheckEdit(colpublic, PFProperty, CheckListEdit, isDefault)
            Case "Radio"
                Dim RadioEdit As DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup = Nothing
                ChildERow = eds.AddRadioEdit(colpublic, PFProperty, RadioEdit, isDefault)
        End Select

        If ChildERow IsNot Nothing Then
            ERow.ChildRows.Add(ChildERow)
            ChildERow.Properties.Caption = "  " & ChildERow.Properties.Caption
            ERow.ChildRows.Item(ERow.ChildRows.Count - 1).Name = PFProperty.IndexName
        End If
        Return ChildERow

    End Function

#End Region
    ''' <summary>
    ''' Picks the picture for a row. It uses the node's "Image" attribute first. The value "name"
    ''' means the row's current value plus ".dxf", so a value of "X" gives "X.dxf", which
    ''' drawRabarImg turns into "X.emf". If no image is found, it uses the parent row's Image.
    ''' </summary>
    Private Sub Loadbmp(row As EditorRow)
        Dim ImgePath As String = ""
        Dim parentXmlobj As DataStructureLib.PropertyItemData = DirectCast(row.Tag, DataStructureLib.PropertyItemData)
        ImgePath = parentXmlobj.Node.GetAttribute("Image")
        If ImgePath = "name" Then
            ImgePath = row.Properties.Value.ToString & ".dxf"
        End If
        If ImgePath Is Nothing OrElse ImgePath = "" Then
            If row.ParentRow IsNot Nothing Then         '如果为空，则寻找所属父行
                parentXmlobj = DirectCast(row.ParentRow.Tag, DataStructureLib.PropertyItemData)
                If parentXmlobj IsNot Nothing Then
                    ImgePath = parentXmlobj.Node.GetAttribute("Image")
                End If
            End If
        End If
        ' With no image, the panel is only repainted; mtfile is not cleared, so the previous
        ' picture is drawn again.
        If ImgePath Is Nothing OrElse ImgePath = "" Then
            Panel1.Refresh()
        Else
            drawRabarImg(CalcSetClassName, ImgePath)
        End If

    End Sub

    ''' <summary>
    ''' Opens the parameter dialog for a button-type row. The sender's Tag holds the repository
    ''' item, whose Tag holds the property data. The definition is reloaded from the calc-set XML by
    ''' IndexName, and nothing happens if it is not found there.
    ''' </summary>
    Private Sub ItemButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
        Dim btEdit As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit = DirectCast(DirectCast(sender, DevExpress.XtraEditors.ButtonEdit).Tag, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit)
        Dim XmlPro As DataStructureLib.PropertyItemData = DirectCast(btEdit.Tag, DataStructureLib.PropertyItemData)
        Dim indexName As String = XmlPro.IndexName
        Dim RebarXML As Collection = New Collection
        RebarEngine.XmlRebarData.LoadCalcSetXml(CalcSetClassName, RebarXML)
        If RebarXML.Contains(indexName) Then
            Dim tXmlobj As DataStructureLib.PropertyItemData = DirectCast(RebarXML.Item(indexName), DataStructureLib.PropertyItemData)
            Dim node As System.Xml.XmlElement = tXmlobj.Node

            Dim param As String = node.GetAttribute("Paramsm").ToString
            Dim verifyHint As String = node.GetAttribute("hint").ToString
            Dim flag As String = node.GetAttribute("flag").ToString
            Dim verifyMethod As String = node.GetAttribute("method").ToString
            Dim columName As String = node.GetAttribute("Name").ToString
            ' A stored value takes the place of the definition's "Paramsm" text.
            If ProperCol.Contains(XmlPro.IndexName) Then  '判断是否有选中的值。
                param = DirectCast(ProperCol(XmlPro.IndexName), String())(2)
            End If

            Dim explain = node.GetAttribute("explain").ToString
            ' "Describe" is used when "explain" is empty.
            If explain.Equals("") Then
                explain = node.GetAttribute("Describe").ToString
            End If

            Dim remarkdlg As New remarkdlg
            remarkdlg.gridremak.Rows.Clear()
            remarkdlg.ClassName = CalcSetClassName
            remarkdlg.PropertyType = PropertyType '按照参数化属性类型加载
            remarkdlg._Pid = Pubid
            remarkdlg.KeyVlaue = XmlPro.IndexName
            remarkdlg.layid = InsId
            remarkdlg.verifyHint = verifyHint
            remarkdlg.verifyMethod = verifyMethod
            remarkdlg.flag = flag
            remarkdlg.columnName = columName
            remarkdlg.explain = explain
            ' Parameter text has the form "key:text;key:text". For example "1:a;2:b" gives two
            ' dialog rows, and entries without exactly one colon are skipped.
            Dim paramss() As String = param.Split(";"c)

            For i As Integer = 0 To paramss.Length - 1
                Dim paramvalue() As String = paramss(i).Split(":"c)
                Dim oldvalue As String = ""
                If paramvalue.Length <> 2 Then
                    Continue For
                End If
                remarkdlg.gridremak.Rows.Add(paramvalue(0), paramvalue(1))
            Next
            Dim Zhushi As String = node.GetAttribute("zhushi")
            ' Each ";" part becomes its own line, indented by two spaces. For example "a;b"
            ' becomes "  a", a line break, then "  b". An empty or blank leading part is replaced
            ' by the next part.
            Dim zhushis() As String = Zhushi.Split(";"c)
            Dim strContent As String = ""
            For i As Integer = 0 To zhushis.Length - 1
                If String.IsNullOrWhiteSpace(strContent) = True Then
                    strContent = "  " + zhushis(i)
                Else
                    strContent = strContent + vbCrLf + "  " + zhushis(i)
                End If
            Next
            remarkdlg.ZhuShiTextBox.Text = strContent
            remarkdlg.ZhuShiTextBox.ReadOnly = True

            remarkdlg.ShowDialog(Control.FromHandle(Handle))
            remarkdlg.Dispose()
            ' Reloads after the dialog closes, since the dialog may have changed the stored value.
            loadData()
        End If
    End Sub
    ''' <summary>
    ''' 单击某一个属性行
    ''' </summary>
    Private Sub OnClickItem(sender As Object, e As DevExpress.XtraVerticalGrid.Events.FocusedRowChangedEventArgs)
        ' Finds the grid from the sender: an in-place text or combo editor's parent, otherwise the
        ' sender itself cast to the grid.
        Dim GriControl As VGridControl = Nothing
        If TypeOf sender Is DevExpress.XtraEditors.TextEdit Then
            GriControl = DirectCast(DirectCast(sender, DevExpress.XtraEditors.TextEdit).Parent, VGridControl)
        ElseIf TypeOf sender Is DevExpress.XtraEditors.ComboBoxEdit Then
            GriControl = DirectCast(DirectCast(sender, DevExpress.XtraEditors.ComboBoxEdit).Parent, VGridControl)
        Else
            GriControl = CType(sender, VGridControl)
        End If
        If GriControl Is Nothing Then
            Return
        End If
        If TypeOf GriControl.FocusedRow Is EditorRow Then
            Dim erow As EditorRow = DirectCast(GriControl.FocusedRow, EditorRow)
            Loadbmp(erow)
        End If
    End Sub

    ''' <summary>
    ''' Normalizes, validates and saves an edited value, then rebuilds the grid. A null value
    ''' becomes "" and is written back to the row before any check.
    ''' </summary>
    Private Sub VGControl_CellValueChanged(sender As Object, e As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs) Handles VGControl.CellValueChanged
        Dim tmpEvent As DevExpress.XtraVerticalGrid.Events.RowEventArgs = e
        Dim NewValue As String = If(e.Value Is Nothing, Nothing, e.Value.ToString)
        Dim blnError As Boolean = True
        If NewValue Is Nothing Then
            NewValue = ""
        End If
        tmpEvent.Row.Properties.Value = NewValue

        ' The row name is the property key used for both validation and saving.
        Dim KeyValue As String = tmpEvent.Row.Name
        Dim errtext As String = ""


        If KeyValue.Contains("FBJPJ") OrElse KeyValue.Contains("CMGZZJPJ") Then
            '26090315128 需求中将原来的-改为@，其他的都修改
            NewValue = NewValue.Replace("-", "@")
            ' Keys containing FBJPJ or CMGZZJPJ are uppercased here, before validation.
            NewValue = NewValue.ToUpper()
        End If

        ' The rule set is chosen by GetGJGF() plus the class name. A failed check shows its
        ' message, if any, and blocks the save.
        If RegexClass.Verify(RebarEngine.SqlRebarData.GetGJGF() & "\" & CalcSetClassName, KeyValue, NewValue, errtext) = False Then
            blnError = False
            If Not String.IsNullOrWhiteSpace(errtext) Then
                MsgBox(errtext, MsgBoxStyle.OkOnly, "提示")
            End If
        End If
        ' The condition holds when the key contains "箍筋_JCNGJSL", "FBJPJ" or "CMGZZJPJ". This
        ' uppercasing comes after validation, so a "箍筋_JCNGJSL" value is checked in its typed case
        ' but saved in upper case.
        If Not (Not KeyValue.Contains("箍筋_JCNGJSL") AndAlso Not KeyValue.Contains("FBJPJ")) OrElse KeyValue.Contains("CMGZZJPJ") Then
            '26090315128 需求中将原来的-改为@，其他的都不需要修改
            NewValue = UCase(NewValue)
        End If

        If blnError = True Then
            RebarEngine.SqlRebarData.UpdateCalcSetProper(tmpEvent.Row.Name, NewValue, CalcSetClassName, Pubid, InsId, PropertyType)

        End If

        Dim crow As BaseRow = Nothing
        ' Reloads even when the save was blocked, so the grid goes back to the stored value and
        ' the rejected text is dropped.
        loadData()
        crow = VGControl.FocusedRow

        If TryCast(crow, EditorRow) IsNot Nothing Then
            Loadbmp(DirectCast(crow, EditorRow))
        End If

    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btCancel_Click(sender As Object, e As EventArgs) Handles btCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CalcSetView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        BaseControlLib.ControlHelper.AppearanceSetting.SetVGridControlAppearance(VGControl)
    End Sub

    Private Sub Panel1_Paint(sender As Object, e As PaintEventArgs) Handles Panel1.Paint
        ' The panel is cleared to black each paint, and stays black when no picture is loaded.
        e.Graphics.Clear(Color.Black)
        If mtfile Is Nothing Then
            Return
        End If

        ' Scales by the larger of the two size ratios so the whole picture fits the panel, keeping
        ' its aspect. For example, an 800x400 picture in a 200x200 panel gives ratios 4 and 2,
        ' scale 4, and a 200x100 drawing. A 100x50 picture gives scale 0.5 and is enlarged to
        ' 200x100.
        Dim torX As Double = mtfile.Width / Panel1.Width
        Dim torY As Double = mtfile.Height / Panel1.Height
        Dim tor As Double = 1.0
        If torX > torY Then
            tor = torX
        Else
            tor = torY
        End If
        Dim destRect As New Rectangle(0, 0, CInt(mtfile.Width / tor), CInt(mtfile.Height / tor))

        e.Graphics.DrawImage(mtfile, destRect)
    End Sub


    Private Sub VGControl_FocusedRowChanged(sender As Object, e As DevExpress.XtraVerticalGrid.Events.FocusedRowChangedEventArgs) Handles VGControl.FocusedRowChanged
        ' Ignored during LoadCalcSetControl's rebuild, while IsLoad is set.
        If IsLoad Then Return
        labRemak.Text = ""
        If VGControl.FocusedRow Is Nothing Then
            Return
        End If
        ' A row with no value is treated as a category: focus moves to its first child, and that
        ' child's description is shown.
        If VGControl.FocusedRow.Properties Is Nothing OrElse VGControl.FocusedRow.Properties.Value Is Nothing Then
            If VGControl.FocusedRow.ChildRows(0) IsNot Nothing AndAlso VGControl.FocusedRow.ChildRows(0).Tag IsNot Nothing Then
                Dim ChildrowIndex As DataStructureLib.PropertyItemData = DirectCast(VGControl.FocusedRow.ChildRows(0).Tag, DataStructureLib.PropertyItemData)
                VGControl.FocusedRow = VGControl.FocusedRow.ChildRows(0)

                If ChildrowIndex.Node.GetAttribute("Describe") IsNot Nothing AndAlso ChildrowIndex.Node.GetAttribute("Describe") <> "" Then
                    labRemak.Text = ""
                    ' The literal text "vbCrLf" inside Describe marks a line break. It is turned
                    ' into "&" and split there, so "AvbCrLfB" shows A and B on separate lines. Any
                    ' real "&" also splits the text.
                    Dim lst As List(Of String) = ChildrowIndex.Node.GetAttribute("Describe").Replace("vbCrLf", "&").Split("&"c).ToList
                    For i As Integer = 0 To lst.Count - 1
                        labRemak.Text += lst.Item(i) + vbCrLf
                    Next
                End If

            End If
        Else
            labRemak.Text = ""
            If VGControl.FocusedRow.Tag IsNot Nothing Then
                Dim row As DataStructureLib.PropertyItemData = DirectCast(VGControl.FocusedRow.Tag, DataStructureLib.PropertyItemData)

                If row.Node.GetAttribute("Describe") IsNot Nothing AndAlso row.Node.GetAttribute("Describe") <> "" Then
                    Dim lst As List(Of String) = row.Node.GetAttribute("Describe").Replace("vbCrLf", "&").Split("&"c).ToList
                    For i As Integer = 0 To lst.Count - 1
                        labRemak.Text += lst.Item(i) + vbCrLf
                    Next
                End If
            End If
        End If
        ' The picture is loaded last, for whatever row holds focus at this point.
        OnClickItem(sender, e)
    End Sub

    ''' <summary>
    ''' Clears the stored settings through a call that takes no class or id arguments, then reloads
    ''' to show defaults. The button is visible only for type 3.
    ''' </summary>
    Private Sub RecoverAll_Calc_Click(sender As Object, e As EventArgs) Handles RecoverAll_Calc.Click
        RebarEngine.SqlRebarData.Delins_cpt_item_rebar_calcSet()
        loadData()
    End Sub

    ''' <summary>
    ''' Deletes the stored value of the focused row by its IndexName; the reload then shows that
    ''' row's default again.
    ''' </summary>
    Private Sub RecoverNode_Calc_Click(sender As Object, e As EventArgs) Handles RecoverNode_Calc.Click
        Dim Row As EditorRow = DirectCast(VGControl.FocusedRow, EditorRow)
        Dim xmlobj As DataStructureLib.PropertyItemData = DirectCast(VGControl.FocusedRow.Tag, DataStructureLib.PropertyItemData)
        Dim Indexname As String = xmlobj.IndexName

        RebarEngine.SqlRebarData.DelCalcSetProper(CalcSetClassName, Pubid, InsId, Indexname, PropertyType)
        loadData()
    End Sub

    ''' <summary>
    ''' Deletes every stored value for this class, pubid, instance and property type, then reloads.
    ''' </summary>
    Private Sub RecoverPage_Calc_Click(sender As Object, e As EventArgs) Handles RecoverPage_Calc.Click
        RebarEngine.SqlRebarData.DelCalcSetProper(CalcSetClassName, Pubid, InsId, PropertyType)
        loadData()
    End Sub


#End Region

    ''' <summary>
    ''' Entry point through IBExcutePro. It opens a new view for the calculation object modally and
    ''' always returns True. Base-type objects use BASETPYE with instance 0; all others use INSTANCE
    ''' with the object's Id.
    ''' </summary>
    Public Function Excute(ExProInfo As RebarEngine.ExcuteProInfo) As Boolean Implements RebarEngine.IBExcutePro.Excute

        Dim mCInstruments As RebarEngine.Calculate.CalBase = ExProInfo.CBase
        Dim pubid As Integer = mCInstruments.Pubid
        Dim ClassName As String = CType(mCInstruments, RebarEngine.Calculate.CalParentBase).ClassName
        Dim frmSet1 As New RebarUseControl.CalcSetView

        '计算类型
        If TypeOf mCInstruments Is RebarEngine.Calculate.CalBaseType Then
            frmSet1.init(ClassName, RebarEngine.EPropertyType.BASETPYE, pubid, 0)
        Else
            frmSet1.init(ClassName, RebarEngine.EPropertyType.INSTANCE, pubid, CType(mCInstruments, RebarEngine.Calculate.CalParentBase).Id)
        End If

        ' ClassName is assigned again after init; the view then loads its data before the dialog
        ' opens.
        frmSet1.ClassName = ClassName
        frmSet1.Dock = DockStyle.Fill
        frmSet1.loadData()
        ' The dialog is owned by the process's main window and is disposed once it closes.
        frmSet1.ShowDialog(Control.FromHandle(Process.GetCurrentProcess().MainWindowHandle))
        frmSet1.Dispose()

        Return True
    End Function
End Class
