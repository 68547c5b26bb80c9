' Keeps a database list of family styles in step with the Revit family symbols of the current
' document whose subjoin-project property equals ProjectCategory.CivilArchiture, and lets the user
' view and edit each style's parameters. On load, the form merges document and database names into
' a tree and inserts database rows for names found only in the document. Selecting a tree node
' copies that family's database row into a nine-row vertical grid. Editing a cell validates the
' input and rewrites the row by deleting and reinserting it. Work that must run inside Revit is
' never done here: a handler sets the shared RFQClass.RFQ_Action code and raises m_ExEvent, so
' init must run before the form loads. RFQLoad rebuilds the lower panel from the selected family
' and the focused grid row.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Events
Imports DevExpress.XtraVerticalGrid.Rows
Imports RebarEngine
Imports RebarFunc
Imports RebarLib.RebarDBOperate
Imports RevitLib
Imports RegexLib

''' <summary>
''' Form class whose tree holds one root category node with one child per family style; every
''' child's Text, Name and Tag carry the family name.
''' </summary>
Public Class RFQForm
    ''' <summary>
    ''' Created in init and raised by every handler that needs Revit to act; it stays Nothing until
    ''' init runs, so Load and the buttons fail if init was skipped.
    ''' </summary>
    Dim m_ExEvent As ExternalEvent
    ''' <summary>
    ''' Document taken from the UIDocument passed to init; it is read by the element collector and
    ''' by CivilWallParameter.
    ''' </summary>
    Dim m_doc As Document
    Dim element1 As Element
    Private PicName As String
    ''' <summary>
    ''' Label of the node being renamed, captured in BeforeLabelEdit and compared case-insensitively
    ''' in AfterLabelEdit; it is public, so code outside the form can also read it.
    ''' </summary>
    Public OldName As String
    ''' <summary>
    ''' Node being renamed, captured together with OldName in BeforeLabelEdit.
    ''' </summary>
    Public OldNode As TreeNode
    ''' <summary>
    ''' Grid value that was current when focus last moved to a row; CellValueChanged puts it back
    ''' when a typed value fails validation.
    ''' </summary>
    Private OldValue As String

    Private Sub RFQForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Owner drawing of the text is what makes the DrawNode handler below run for every node.
        TreeView_WallConstruct.DrawMode = TreeViewDrawMode.OwnerDrawText
        TreeView_WallConstruct.ContextMenuStrip = ContextMenuStrip1
        '2、加载构件类型树列表
        Dim LCWFS As List(Of Element) = LoadCivilWallFamilySymbol()
        ' LoadTreeList has already written any missing database rows; a non-None flag asks the
        ' Revit-side handler to load or refresh styles as well.
        Dim rfqFlag As RFQ_Event = LoadTreeList(LCWFS)
        If rfqFlag <> RFQ_Event.None Then
            RFQClass.RFQ_Action = rfqFlag
            m_ExEvent.Raise()
        End If
        '3、加载VGridControl
        LoadVGridControl()
        ' The grid rows must exist before Rows(0) is used below. Clearing focus here makes the
        ' later assignment of Rows(0) a real change of focus.
        VGridControl1.FocusedRow = Nothing

        ' Nodes(0) always exists because LoadTreeList adds the root node first; selecting its
        ' first child fires AfterSelect, which fills the grid from the database.
        If TreeView_WallConstruct.Nodes(0).Nodes.Count > 0 Then
            TreeView_WallConstruct.SelectedNode = TreeView_WallConstruct.Nodes(0).Nodes(0)
            TreeView_WallConstruct.Focus()
            ' Goes through the shared RFQClass.form reference rather than Me, so that reference
            ' must already point at this form instance when Load runs.
            RFQClass.form.VGridControl1.FocusedRow = VGridControl1.Rows(0)
            ' Builds the lower panel for the first family and the first grid row.
            RFQLoad()
        End If

    End Sub
    ''' <summary>
    ''' 加载revit土建类型墙族
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LoadCivilWallFamilySymbol() As List(Of Element)
        ' Collects every FamilySymbol in the document. Only those whose subjoin-project property
        ' is exactly ProjectCategory.CivilArchiture are kept, and blank or missing values are
        ' skipped. Names can repeat in the result; callers deal with duplicates themselves.
        Dim lstWall As List(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(FamilySymbol)).ToElements().ToList()

        'result
        Dim result As List(Of Element) = New List(Of Element)

        For Each element As Element In lstWall
            Dim category As String = RevitDBOClass.GetPropertyValue(element, PropertyStrings.RebarSubjoinProject, m_doc)
            If String.IsNullOrWhiteSpace(category) Then Continue For
            If category = ProjectCategory.CivilArchiture Then
                result.Add(element)
            End If
        Next

        Return result
    End Function
    '添加数据树
    Function LoadTreeList(listFamily As List(Of Element)) As RFQ_Event
        ' Builds the tree from the union of document names and database names, sorted, and inserts
        ' a database row for each document name the table lacks. Example: document symbols A and
        ' B, database rows B and C give lstTreeFamilyName [b, c] and the sorted list [A, B, C].
        ' Only A is inserted, three child nodes are added, and since 3 > 2 the result is Refresh.
        TreeView_WallConstruct.Nodes.Clear()
        ''1、加载土建节点
        Dim subjoiningWallNode As TreeNode = TreeView_WallConstruct.Nodes.Add(ProjectCategory.CivilArchiture)
        subjoiningWallNode.Tag = ProjectCategory.CivilArchiture
        Dim lstDBFamilyName As List(Of String) = New List(Of String)
        Dim dicRFNchangeParameter As Dictionary(Of String, CivilWallParameter) = New Dictionary(Of String, CivilWallParameter)
        ' The first element with a given name wins; later elements with the same name are skipped,
        ' so the dictionary keys are unique.
        For Each element As Element In listFamily
            Dim cw As CivilWallParameter = New CivilWallParameter(m_doc, element)
            If dicRFNchangeParameter.ContainsKey(element.Name) Then Continue For
            lstDBFamilyName.Add(element.Name)
            dicRFNchangeParameter.Add(element.Name, cw)
        Next
        ''2、得到数据库族名
        Dim lstTreeFamilyName As List(Of String) = New List(Of String)
        Dim table As DataSet = SqlRebarData.Load_RFQ_style()
        If table IsNot Nothing Then
            For Each row As DataRow In table.Tables(0).Rows
                ' Database names are kept lowercased in one list for the case-insensitive insert
                ' check below, and added as-is to the merged list (where Contains is
                ' case-sensitive).
                Dim name As String = row(CivilWallKey.familyName)
                lstTreeFamilyName.Add(name.ToLower)
                If Not lstDBFamilyName.Contains(name) Then
                    lstDBFamilyName.Add(name)
                End If
            Next
        End If
        ' Uses String.CompareTo, so the tree order follows culture-sensitive string comparison,
        ' not ordinal order.
        lstDBFamilyName.Sort(Function(s1, s2) s1.CompareTo(s2))
        ''3、套入将lstTree变成树列表
        For Each name As String In lstDBFamilyName
            ' A name reaches this branch only when it came from the document and no database row
            ' matches it ignoring case, so the dictionary lookup on the next line always finds a
            ' key.
            If Not lstTreeFamilyName.Contains(name.ToLower) Then
                Dim cwp As CivilWallParameter = dicRFNchangeParameter(name)
                ' New rows take their parameter values from the document symbol, and all four
                ' Boolean flags start False.
                SqlRebarData.Insert_RFQ_style(name, cwp.ZCGZ, False, cwp.YCGZ, False, cwp.SBGZ, False, cwp.XBGZ, False, cwp.DKKD, cwp.DKGD, cwp.DKJJ, cwp.JJCD, cwp.DBG1)
            End If
            '添加到现有的节点
            Dim familyNode As TreeNode = subjoiningWallNode.Nodes.Add(name)
            ' Later code reads the family name from Tag (RFQLoad, Button2, CellValueChanged) and
            ' from Text (AfterSelect), so both must stay equal to the name.
            familyNode.Name = name
            familyNode.Tag = name
        Next
        TreeView_WallConstruct.ExpandAll()
        '返回值表明，表格是为空，还是比构件类型缺失
        Dim rfqFlag As RFQ_Event = RFQ_Event.None
        ' Load means the document has no matching symbols but the table does. Refresh means the
        ' merged list holds names the document lacks. Otherwise the result is None, for example
        ' one document symbol A with an empty table.
        If dicRFNchangeParameter.Count = 0 AndAlso lstTreeFamilyName.Count > 0 Then
            rfqFlag = RFQ_Event.Load
        ElseIf lstDBFamilyName.Count > dicRFNchangeParameter.Count Then
            rfqFlag = RFQ_Event.Refresh
        End If
        Return rfqFlag
    End Function

    Sub LoadTreeListFromDB()
        ' Rebuilds the tree from the database alone, keeping the first occurrence of each exact
        ' name in row order without sorting. If the table is Nothing, only the root node is left.
        TreeView_WallConstruct.Nodes.Clear()
        Dim subjoiningWallNode As TreeNode = TreeView_WallConstruct.Nodes.Add(ProjectCategory.CivilArchiture)
        subjoiningWallNode.Tag = ProjectCategory.CivilArchiture
        Dim table As DataSet = SqlRebarData.Load_RFQ_style()
        If table Is Nothing Then Exit Sub
        '得到table所有族名
        Dim names As List(Of String) = New List(Of String)
        For Each row As DataRow In table.Tables(0).Rows
            Dim name As String = row(CivilWallKey.familyName).ToString
            If names.Contains(name) Then Continue For
            names.Add(name)
        Next
        For Each name As String In names
            '添加到现有的节点
            Dim familyNode As TreeNode = subjoiningWallNode.Nodes.Add(name)
            familyNode.Name = name
            familyNode.Tag = name
        Next
        TreeView_WallConstruct.ExpandAll()
    End Sub


    Public Shared Function hikaku(ByVal kvp1 As KeyValuePair(Of String, String), _
                        ByVal kvp2 As KeyValuePair(Of String, String)) As String
        ' Comparison used by sortByValue: it orders pairs by their Value strings with
        ' culture-sensitive CompareTo, and keys play no part.
        Return kvp1.Value.CompareTo(kvp2.Value)
    End Function
    ' Dictionary(Of String, String)の値をキーにソートする
    Public Shared Function sortByValue(ByVal dict As Dictionary(Of String, String)) As List(Of KeyValuePair(Of String, String))
        ' 値でソートする
        Dim list_ As New List(Of KeyValuePair(Of String, String))(dict)
        list_.Sort(AddressOf hikaku)
        Return list_
    End Function
    ''' <summary>
    ''' Adds the nine grid rows in a fixed order. CellValueChanged reads values back by index 0 to
    ''' 8, so moving, inserting or adding rows twice (by calling this again) would put values into
    ''' the wrong database columns.
    ''' </summary>
    Public Sub LoadVGridControl()
        Dim myRow As EditorRow = New EditorRow()
        myRow.Height = 22
        Dim btEdit As New RepositoryItemButtonEdit
        ' Disabling the text editor means a button row changes only through the picture chooser in
        ' RFQButtonClick, never by typing.
        btEdit.TextEditStyle = TextEditStyles.DisableTextEditor

        myRow.Properties.Caption = CivilWallKey.zcgz
        ' Tag, Name and button caption all carry the same key. RFQButtonClick switches on the
        ' caption, and the chooser's result finds the row again by its Name.
        myRow.Tag = CivilWallKey.zcgz
        myRow.Name = CivilWallKey.zcgz
        myRow.Properties.RowEdit = btEdit
        btEdit.Tag = CivilWallKey.zcgz
        btEdit.Buttons(0).Caption = CivilWallKey.zcgz
        ' All four button rows share one click handler, which tells them apart only by button
        ' caption.
        AddHandler btEdit.ButtonClick, AddressOf RFQButtonClick
        VGridControl1.Rows.Add(myRow)

        myRow = New EditorRow()
        myRow.Height = 22
        btEdit = New RepositoryItemButtonEdit
        btEdit.TextEditStyle = TextEditStyles.DisableTextEditor
        myRow.Properties.Caption = CivilWallKey.ycgz
        myRow.Name = CivilWallKey.ycgz
        btEdit.Tag = CivilWallKey.ycgz
        btEdit.Buttons(0).Caption = CivilWallKey.ycgz
        myRow.Properties.RowEdit = btEdit
        myRow.Tag = CivilWallKey.ycgz
        AddHandler btEdit.ButtonClick, AddressOf RFQButtonClick
        VGridControl1.Rows.Add(myRow)

        myRow = New EditorRow()
        myRow.Height = 22
        btEdit = New RepositoryItemButtonEdit
        btEdit.TextEditStyle = TextEditStyles.DisableTextEditor
        myRow.Properties.Caption = CivilWallKey.sbgz
        myRow.Name = CivilWallKey.sbgz
        btEdit.Tag = CivilWallKey.sbgz
        btEdit.Buttons(0).Caption = CivilWallKey.sbgz
        myRow.Properties.RowEdit = btEdit
        myRow.Tag = CivilWallKey.sbgz
        AddHandler btEdit.ButtonClick, AddressOf RFQButtonClick
        VGridControl1.Rows.Add(myRow)

        myRow = New EditorRow()
        myRow.Height = 22
        btEdit = New RepositoryItemButtonEdit
        btEdit.TextEditStyle = TextEditStyles.DisableTextEditor
        myRow.Properties.Caption = CivilWallKey.xbgz
        myRow.Name = CivilWallKey.xbgz
        btEdit.Tag = CivilWallKey.xbgz
        btEdit.Buttons(0).Caption = CivilWallKey.xbgz
        myRow.Properties.RowEdit = btEdit
        myRow.Tag = CivilWallKey.xbgz
        AddHandler btEdit.ButtonClick, AddressOf RFQButtonClick
        VGridControl1.Rows.Add(myRow)

        myRow = New EditorRow()
        myRow.Height = 22
        ' Numeric text row with no Name or Tag; its input is checked in CellValueChanged against
        ' the 1 to 50000 integer range.
        Dim textEdit As RepositoryItemTextEdit = New RepositoryItemTextEdit
        myRow.Properties.Caption = CivilWallKey.dkkd
        myRow.Properties.RowEdit = textEdit
        VGridControl1.Rows.Add(myRow)

        myRow = New EditorRow()
        myRow.Height = 22
        textEdit = New RepositoryItemTextEdit
        myRow.Properties.Caption = CivilWallKey.dkgd
        myRow.Properties.RowEdit = textEdit
        VGridControl1.Rows.Add(myRow)

        myRow = New EditorRow()
        myRow.Height = 22
        textEdit = New RepositoryItemTextEdit
        myRow.Properties.Caption = CivilWallKey.dkjj
        myRow.Properties.RowEdit = textEdit
        VGridControl1.Rows.Add(myRow)

        myRow = New EditorRow()
        myRow.Height = 22
        textEdit = New RepositoryItemTextEdit
        myRow.Properties.Caption = CivilWallKey.jjcd
        myRow.Properties.RowEdit = textEdit
        VGridControl1.Rows.Add(myRow)

        myRow = New EditorRow()
        myRow.Height = 22
        ' Two fixed choices, with typing disabled, so the row only ever holds one of these two
        ' keys or whatever the database row supplied.
        Dim ComboEdit As RepositoryItemComboBox = New RepositoryItemComboBox
        ComboEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        myRow.Properties.Caption = CivilWallKey.dbg1
        ComboEdit.Items.Add(CivilWallKey.dbg1vv)
        ComboEdit.Items.Add(CivilWallKey.dbg1xx)
        myRow.Properties.RowEdit = ComboEdit
        VGridControl1.Rows.Add(myRow)
    End Sub

    Sub LoadTreeList()
        TreeView_WallConstruct.Nodes.Clear()
        Dim subjoiningWallNode As TreeNode = TreeView_WallConstruct.Nodes.Add(ProjectCategory.CivilArchiture)
        subjoiningWallNode.Tag = ProjectCategory.CivilArchiture
        Dim table As DataSet = SqlRebarData.Load_RFQ_style()
        If table Is Nothing Then Exit Sub
        Dim lstTable As List(Of String) = New List(Of String)()
        For Each row As DataRow In table.Tables(0).Rows
            Dim name As String = row(CivilWallKey.familyName).ToString
            If lstTable.Contains(name) Then Continue For
            lstTable.Add(name)
        Next
        For Each name As String In lstTable
            '添加到现有的节点
            Dim familyNode As TreeNode = subjoiningWallNode.Nodes.Add(name)
            familyNode.Name = name
            familyNode.Tag = name
        Next


        TreeView_WallConstruct.ExpandAll()

    End Sub

    Private Sub RFQButtonClick(sender As Object, e As ButtonPressedEventArgs)
        ' Fills the picture-choice dialog for the clicked button caption. Each picture's Tag holds
        ' its choice id, and images are decrypted from files under SysPath. The first two sets use
        ' eight pictures and hide panels 9 to 14, the third uses all fourteen, and the fourth uses
        ' eleven and hides panels 12 to 14.
        Dim frm As ChooseRFQStyle = New ChooseRFQStyle
        Dim name As String = e.Button.Caption.ToString
        Select Case name
            Case CivilWallKey.zcgz
                frm.PictureBox1.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "zc1.PNG")
                frm.PictureBox1.Tag = "zc1"
                frm.PictureBox2.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "zc2.PNG")
                frm.PictureBox2.Tag = "zc2"
                frm.PictureBox3.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "zc3.PNG")
                frm.PictureBox3.Tag = "zc3"
                frm.PictureBox4.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "zc4.PNG")
                frm.PictureBox4.Tag = "zc4"
                frm.PictureBox5.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "zc5.PNG")
                frm.PictureBox5.Tag = "zc5"
                frm.PictureBox6.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "zc6.PNG")
                frm.PictureBox6.Tag = "zc6"
                frm.PictureBox7.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "zc7.PNG")
                frm.PictureBox7.Tag = "zc7"
                frm.PictureBox8.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "zc8.PNG")
                frm.PictureBox8.Tag = "zc8"
                frm.Panel9.Visible = False
                frm.Panel10.Visible = False
                frm.Panel11.Visible = False
                frm.Panel12.Visible = False
                frm.Panel13.Visible = False
                frm.Panel14.Visible = False

            Case CivilWallKey.ycgz
                frm.PictureBox1.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "yc1.PNG")
                frm.PictureBox1.Tag = "yc1"
                frm.PictureBox2.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "yc2.PNG")
                frm.PictureBox2.Tag = "yc2"
                frm.PictureBox3.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "yc3.PNG")
                frm.PictureBox3.Tag = "yc3"
                frm.PictureBox4.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "yc4.PNG")
                frm.PictureBox4.Tag = "yc4"
                frm.PictureBox5.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "yc5.PNG")
                frm.PictureBox5.Tag = "yc5"
                frm.PictureBox6.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "yc6.PNG")
                frm.PictureBox6.Tag = "yc6"
                frm.PictureBox7.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "yc7.PNG")
                frm.PictureBox7.Tag = "yc7"
                frm.PictureBox8.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "yc8.PNG")
                frm.PictureBox8.Tag = "yc8"
                frm.Panel9.Visible = False
                frm.Panel10.Visible = False
                frm.Panel11.Visible = False
                frm.Panel12.Visible = False
                frm.Panel13.Visible = False
                frm.Panel14.Visible = False


            Case CivilWallKey.sbgz
                frm.PictureBox1.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "sb1.PNG")
                frm.PictureBox1.Tag = "sb1"
                frm.PictureBox2.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "sb2.PNG")
                frm.PictureBox2.Tag = "sb2"
                frm.PictureBox3.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "sb3.PNG")
                frm.PictureBox3.Tag = "sb3"
                frm.PictureBox4.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "sb4.PNG")
                frm.PictureBox4.Tag = "sb4"
                frm.PictureBox5.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "sb5.PNG")
                frm.PictureBox5.Tag = "sb5"
                frm.PictureBox6.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "sb6.PNG")
                frm.PictureBox6.Tag = "sb6"
                frm.PictureBox7.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "sb7.PNG")
                frm.PictureBox7.Tag = "sb7"
                frm.PictureBox8.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "sb8.PNG")
                frm.PictureBox8.Tag = "sb8"
                frm.PictureBox9.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "sb9.PNG")
                frm.PictureBox9.Tag = "sb9"
                frm.PictureBox10.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "sb10.PNG")
                frm.PictureBox10.Tag = "sb10"
                frm.PictureBox11.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "sb11.PNG")
                frm.PictureBox11.Tag = "sb11"
                frm.PictureBox12.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "sb12.PNG")
                frm.PictureBox12.Tag = "sb12"
                frm.PictureBox13.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "sb13.PNG")
                frm.PictureBox13.Tag = "sb13"
                frm.PictureBox14.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "sb14.PNG")
                frm.PictureBox14.Tag = "sb14"
            Case CivilWallKey.xbgz
                frm.PictureBox1.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "xb1.PNG")
                frm.PictureBox1.Tag = "xb1"
                frm.PictureBox2.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "xb2.PNG")
                frm.PictureBox2.Tag = "xb2"
                frm.PictureBox3.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "xb3.PNG")
                frm.PictureBox3.Tag = "xb3"
                frm.PictureBox4.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "xb4.PNG")
                frm.PictureBox4.Tag = "xb4"
                frm.PictureBox5.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "xb5.PNG")
                frm.PictureBox5.Tag = "xb5"
                frm.PictureBox6.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "xb6.PNG")
                frm.PictureBox6.Tag = "xb6"
                frm.PictureBox7.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "xb7.PNG")
                frm.PictureBox7.Tag = "xb7"
                frm.PictureBox8.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "xb8.PNG")
                frm.PictureBox8.Tag = "xb8"
                frm.PictureBox9.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "xb9.PNG")
                frm.PictureBox9.Tag = "xb9"
                frm.PictureBox10.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "xb10.PNG")
                frm.PictureBox10.Tag = "xb10"
                frm.PictureBox11.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(PubModule.CalDoc.SysPath + "xb11.PNG")
                frm.PictureBox11.Tag = "xb11"
                frm.Panel12.Visible = False
                frm.Panel13.Visible = False
                frm.Panel14.Visible = False
        End Select
        ' The dialog result and picturename are read before Dispose, because the dialog's members
        ' are no longer used after it is disposed.
        frm.ShowDialog()
        Dim result As DialogResult = frm.DialogResult
        Dim picturename As String = frm.picturename
        frm.Dispose()
        If result = DialogResult.OK Then
            If Not IsNothing(picturename) Then
                ' picturename is expected as "rowName|value": the first part must equal a grid row
                ' Name (one of the four button rows), and the second becomes that row's value
                ' before the panel is rebuilt.
                Dim names As String() = Split(picturename, "|")
                VGridControl1.Rows(names(0)).Properties.Value = names(1)
                RFQLoad()

            End If

        End If

    End Sub
    ''' <summary>
    ''' Must be called before the form is shown. Revit model changes can only run in the RFQClass
    ''' handler, which the form reaches through this external event.
    ''' </summary>
    Public Sub init(uidoc As UIDocument)
        m_ExEvent = ExternalEvent.Create(New RFQClass())
        m_doc = uidoc.Document
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' Raise only queues the request; Revit calls the handler later, when it is ready to
        ' process external events.
        RFQClass.RFQ_Action = RFQ_Event.Arrangement
        m_ExEvent.Raise()
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' Only a family node (level 1) is accepted; the root category node is rejected.
        If TreeView_WallConstruct.SelectedNode Is Nothing OrElse TreeView_WallConstruct.SelectedNode.Level = 0 Then
            MsgBox("请选择构件名称！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If
        ' Acts only when the focused row's caption contains "构造柱筋". FocusedRow must not be Nothing
        ' here, or the caption read throws.
        If DirectCast(Me.VGridControl1, VGridControl).FocusedRow.Properties.Caption.ToString.Contains("构造柱筋") Then
            Dim cwep As MxDrawFunction.CivilWallEditForm = New MxDrawFunction.CivilWallEditForm
            Dim FamilyName As String = TreeView_WallConstruct.SelectedNode.Tag
            Dim zgcqf As String = DirectCast(Me.VGridControl1, VGridControl).FocusedRow.Name
            Dim zgcqfval As String = DirectCast(Me.VGridControl1, VGridControl).FocusedRow.Properties.Value
            ' The edit form receives the family name from the node Tag, plus the focused row's
            ' Name and value; the panel is rebuilt only when that form returns OK.
            cwep.Init(FamilyName, zgcqf, zgcqfval)
            If cwep.ShowDialog() = DialogResult.OK Then
                RFQLoad()
            End If
        End If
    End Sub

    Private Sub NewStyle_Click(sender As System.Object, e As System.EventArgs) Handles NewStyle.Click
        RFQClass.RFQ_Action = RFQ_Event.NewStyle
        m_ExEvent.Raise()
    End Sub

    Private Sub CopyStyle_Click(sender As System.Object, e As System.EventArgs) Handles CopyStyle.Click
        ' Same guard as DeleteStyle and RenameStyle: a family node must be selected and the root
        ' must have children. The event itself carries only the action code.
        Dim rootNode As TreeNode = TreeView_WallConstruct.Nodes(0)
        If TreeView_WallConstruct.SelectedNode Is Nothing OrElse TreeView_WallConstruct.SelectedNode.Level = 0 OrElse rootNode.Nodes.Count = 0 Then
            MsgBox("请选择要复制的构件名称！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If
        RFQClass.RFQ_Action = RFQ_Event.CopyStyle
        m_ExEvent.Raise()
    End Sub

    Private Sub DeleteStyle_Click(sender As System.Object, e As System.EventArgs) Handles DeleteStyle.Click
        Dim rootNode As TreeNode = TreeView_WallConstruct.Nodes(0)
        If TreeView_WallConstruct.SelectedNode Is Nothing OrElse TreeView_WallConstruct.SelectedNode.Level = 0 OrElse rootNode.Nodes.Count = 0 Then
            MsgBox("请选择要删除的构件名称！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If
        ' Extra guard for delete: a node whose text is blank is ignored without a message.
        If String.IsNullOrWhiteSpace(TreeView_WallConstruct.SelectedNode.Text) Then
            Exit Sub
        End If
        RFQClass.RFQ_Action = RFQ_Event.DeleteStyle
        m_ExEvent.Raise()
    End Sub

    Private Sub RenameStyle_Click(sender As System.Object, e As System.EventArgs) Handles RenameStyle.Click
        Dim rootNode As TreeNode = TreeView_WallConstruct.Nodes(0)
        If TreeView_WallConstruct.SelectedNode Is Nothing OrElse TreeView_WallConstruct.SelectedNode.Level = 0 OrElse rootNode.Nodes.Count = 0 Then
            MsgBox("请选择要预重命名的构件名称！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If
        ' Starts in-place editing, which runs BeforeLabelEdit (capture old name) and then
        ' AfterLabelEdit (validate and request the rename).
        TreeView_WallConstruct.SelectedNode.BeginEdit()
    End Sub

    Private Sub TreeView1_AfterLabelEdit(sender As System.Object, e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView_WallConstruct.AfterLabelEdit
        ' WinForms passes a Nothing label when the edit is cancelled, so nothing is requested in
        ' that case.
        If e.Label Is Nothing Then
            e.CancelEdit = True
            Exit Sub
        End If
        '进行验证 
        Dim label As String = e.Label.ToString()
        If String.IsNullOrWhiteSpace(label) Then
            MsgBox("构件名称不能为空！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
            e.CancelEdit = True
            Exit Sub
        ElseIf OldName.ToLower = label.ToLower Then
            e.CancelEdit = True
            Exit Sub
        End If
        '2、寻找将要重命名的族名是否存在于库中
        Dim listFamily As List(Of Element) = LoadCivilWallFamilySymbol()
        ' The new name is checked, ignoring case, only against family symbols of this category in
        ' the document, not against names that exist only in the database table.
        For Each family As Element In listFamily
            If family.Name.ToLower = label.ToLower Then
                MsgBox("族名称已存在，请重新输入！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
                e.CancelEdit = True
                Exit Sub
            End If
        Next
        ' Because Raise only queues the work, the handler runs after this event returns, by which
        ' time the edited node shows the new label.
        RFQClass.RFQ_Action = RFQ_Event.RenameStyle
        m_ExEvent.Raise()
    End Sub

    Private Sub TreeView1_BeforeLabelEdit(sender As System.Object, e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView_WallConstruct.BeforeLabelEdit
        Dim rootNode As TreeNode = TreeView_WallConstruct.Nodes(0)
        ' Blocks editing when there are no family nodes or when the root or nothing is selected,
        ' so OldName always comes from a family node.
        If rootNode.Nodes.Count = 0 Then
            MsgBox("当前构件族列表没有构件族，不能重命名！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
            e.CancelEdit = True
            Exit Sub
        ElseIf TreeView_WallConstruct.SelectedNode Is Nothing OrElse TreeView_WallConstruct.SelectedNode.Level = 0 Then
            MsgBox("请选择要命名的构件族！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
            e.CancelEdit = True
            Exit Sub
        End If
        ' Saved for AfterLabelEdit, which compares the new label against it.
        OldName = TreeView_WallConstruct.SelectedNode.Text
        OldNode = TreeView_WallConstruct.SelectedNode
    End Sub

    Private Sub TreeView1_AfterSelect(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView_WallConstruct.AfterSelect
        ' For the root node or no selection, the grid loses focus and keeps whatever values it
        ' last showed.
        If TreeView_WallConstruct.SelectedNode Is Nothing OrElse TreeView_WallConstruct.SelectedNode.Text = ProjectCategory.CivilArchiture Then
            VGridControl1.FocusedRow = Nothing
            Exit Sub
        End If
        ' Clearing focus first makes the later assignment of Rows(0) a real change, so
        ' FocusedRowChanged runs again even when row 0 was already focused.
        VGridControl1.FocusedRow = Nothing
        '选择不同的节点，加载不同的属性
        Dim table As DataSet = SqlRebarData.Load_RFQ_style(TreeView_WallConstruct.SelectedNode.Text)
        If Not table Is Nothing AndAlso table.Tables.Count <> 0 AndAlso table.Tables(0).Rows.Count <> 0 Then
            Dim row As DataRow = table.Tables(0).Rows(0)
            For Each editRow2 As EditorRow In VGridControl1.Rows
                ' Rows are matched by caption, not index. The three size rows store text via
                ' ToString, while the other rows take the raw column value.
                Select Case editRow2.Properties.Caption
                    Case CivilWallKey.zcgz
                        editRow2.Properties.Value = row(CivilWallKey.ZCGZ_Column)
                    Case CivilWallKey.ycgz
                        editRow2.Properties.Value = row(CivilWallKey.YCGZ_Column)
                    Case CivilWallKey.sbgz
                        editRow2.Properties.Value = row(CivilWallKey.SBGZ_Column)
                    Case CivilWallKey.xbgz
                        editRow2.Properties.Value = row(CivilWallKey.XBGZ_Column)
                    Case CivilWallKey.dkkd
                        editRow2.Properties.Value = row(CivilWallKey.DKKD_Column).ToString
                    Case CivilWallKey.dkgd
                        editRow2.Properties.Value = row(CivilWallKey.DKGD_Column).ToString
                    Case CivilWallKey.dkjj
                        editRow2.Properties.Value = row(CivilWallKey.DKJJ_Column)
                    Case CivilWallKey.jjcd
                        editRow2.Properties.Value = row(CivilWallKey.JJCD_Column).ToString
                    Case CivilWallKey.dbg1
                        editRow2.Properties.Value = row(CivilWallKey.DBG1_Column)
                End Select

            Next
        End If
        ' Focusing and selecting row 0 hands keyboard focus to the grid and can trigger
        ' FocusedRowChanged, which may rebuild the panel.
        VGridControl1.FocusedRow = VGridControl1.Rows(0)
        VGridControl1.SelectRow(VGridControl1.Rows(0))

        VGridControl1.Focus()
    End Sub
    Private Sub VGridControl1_FocusedRowChanged(sender As System.Object, e As DevExpress.XtraVerticalGrid.Events.FocusedRowChangedEventArgs) Handles VGridControl1.FocusedRowChanged
        If e.Row Is Nothing Then Exit Sub
        ' Captures the value before any edit, so CellValueChanged can restore it after rejecting
        ' input.
        OldValue = e.Row.Properties.Value

        ' The panel is rebuilt only for rows whose caption contains "构造柱筋", only when a family
        ' node (not the root) is selected and the row has a value.
        If e.Row.Properties.Caption.Contains("构造柱筋") AndAlso TreeView_WallConstruct.Nodes(0).Nodes.Count > 0 AndAlso TreeView_WallConstruct.SelectedNode IsNot Nothing AndAlso Not (TreeView_WallConstruct.SelectedNode.Tag = ProjectCategory.CivilArchiture) AndAlso e.Row.Properties.Value IsNot Nothing Then
            RFQLoad()
        End If
    End Sub
    Private Sub VGridControl1_CellValueChanged(sender As System.Object, e As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs) Handles VGridControl1.CellValueChanged
        ' Reads the family name from the selected node's Tag, so a node must be selected whenever
        ' a cell changes.
        Dim name As String = TreeView_WallConstruct.SelectedNode.Tag.ToString
        ' Rows with the marker caption are changed only through the picture chooser. Each such
        ' change clears that row's flag in the database and deletes the stored data for that
        ' family and caption before the panel is rebuilt.
        If e.Row.Properties.Caption.Contains("构造柱筋") Then
            Select Case e.Row.Properties.Caption
                Case CivilWallKey.zcgz
                    '修改到数据库
                    SqlRebarData.Update_RFQ_style(CivilWallKey.ZCGZ_Flag, False, name)
                Case CivilWallKey.ycgz
                    '修改到数据库
                    SqlRebarData.Update_RFQ_style(CivilWallKey.YCGZ_Flag, False, name)
                Case CivilWallKey.sbgz
                    '修改到数据库
                    SqlRebarData.Update_RFQ_style(CivilWallKey.SBGZ_Flag, False, name)
                Case CivilWallKey.xbgz
                    '修改到数据库
                    SqlRebarData.Update_RFQ_style(CivilWallKey.XBGZ_Flag, False, name)
            End Select
            '2、删除构造柱数据
            SqlRebarData.Delete_RFQ_gjzs_size_ins_info(name, e.Row.Properties.Caption.ToString)
            RFQLoad()
        Else
            ' Other rows are checked on a lowercased copy of the input; any rejection restores
            ' OldValue, shows a message and returns before the database is touched.
            Dim value As String = e.Value.ToString.ToLower
            Select Case e.Row.Properties.Caption
                Case CivilWallKey.dkkd, CivilWallKey.dkgd, CivilWallKey.jjcd
                    ' Accepts only whole numbers: IsNumeric must pass, and any "." or "-" is
                    ' refused. The range is 1 through 50000 inclusive, so "300" passes, while "0",
                    ' "12.5" and "abc" are rejected.
                    If IsNumeric(value) AndAlso Not value.Contains(".") AndAlso Not value.Contains("-") Then
                        '判断是否在0，50000范围内
                        If CDbl(value) <= 0 OrElse CDbl(value) > 50000 Then
                            e.Row.Properties.Value = OldValue
                            MsgBox("输入的数据应为大于零的正整数且小于50000！", MsgBoxStyle.OkOnly, "提示")
                            Exit Sub
                        End If
                    Else
                        e.Row.Properties.Value = OldValue
                        MsgBox("输入的数据应为大于零的正整数且小于50000！", MsgBoxStyle.OkOnly, "提示")
                        Exit Sub
                    End If
                Case CivilWallKey.dkjj
                    ' The input is split on single spaces, and every piece must match: "以下", "以上",
                    ' or digits, one character from the range '+' to '/', digits, optionally
                    ' followed by one of those two words. "100-200 以上" passes; "abc" fails, and so
                    ' does an empty piece left by two spaces in a row.
                    Dim strs As String() = Split(value.ToUpper, " ")
                    For Each str As String In strs
                        Dim fff As String = ""
                        If RegexClass.Verify("^(以下|以上|(\d*[+-/]\d*)(以下|以上)?)$", str, fff) Then


                        Else
                            MsgBox("输入的数据不符合规范！", MsgBoxStyle.OkOnly, "提示")
                            e.Row.Properties.Value = OldValue
                            Exit Sub
                        End If
                    Next

                Case Else

            End Select
            ' Accepted values are stored uppercased, including the combo row, which falls through
            ' Case Else.
            e.Row.Properties.Value = (value).ToUpper
        End If

        '更新属性列表
        Dim tables As DataSet = SqlRebarData.Load_RFQ_style(name)
        If Not tables Is Nothing AndAlso tables.Tables.Count <> 0 AndAlso tables.Tables(0).Rows.Count <> 0 Then
            Dim row As DataRow = tables.Tables(0).Rows(0)
            Dim zcgz As Boolean = row(CivilWallKey.ZCGZ_Flag)
            Dim ycgz As Boolean = row(CivilWallKey.YCGZ_Flag)
            Dim sbgz As Boolean = row(CivilWallKey.SBGZ_Flag)
            Dim xbgz As Boolean = row(CivilWallKey.XBGZ_Flag)
            SqlRebarData.Delete_RFQ_style(name)


            Dim zcgz1 As String = VGridControl1.Rows(0).Properties.Value
            Dim ycgz1 As String = VGridControl1.Rows(1).Properties.Value
            Dim sbgz1 As String = VGridControl1.Rows(2).Properties.Value
            Dim xbgz1 As String = VGridControl1.Rows(3).Properties.Value

            ' The three size rows are converted to Integer here, which relies on the validation
            ' above having left whole-number text in them.
            Dim DKKD As Integer = VGridControl1.Rows(4).Properties.Value
            Dim DKGD As Integer = VGridControl1.Rows(5).Properties.Value
            Dim DKJJ As String = VGridControl1.Rows(6).Properties.Value
            Dim JJCD As Integer = VGridControl1.Rows(7).Properties.Value
            Dim DBG1 As String = VGridControl1.Rows(8).Properties.Value
            SqlRebarData.Insert_RFQ_style(name, zcgz1, zcgz, ycgz1, ycgz, sbgz1, sbgz, xbgz1, xbgz, DKKD, DKGD, DKJJ, JJCD, DBG1)
        End If
    End Sub

    Private Sub TreeView1_DrawNode(sender As System.Object, e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles TreeView_WallConstruct.DrawNode
        ' The node background is cleared to white first. Only a state exactly equal to Selected
        ' gets the blue fill and white text, drawn in a rectangle 10 pixels wider than the node
        ' bounds; combined states such as Selected with Focused take the default drawing.
        e.Graphics.FillRectangle(Brushes.White, e.Node.Bounds)
        If e.State = TreeNodeStates.Selected Then
            e.Graphics.FillRectangle(Brushes.RoyalBlue, New RectangleF(e.Node.Bounds.Left, e.Node.Bounds.Top, e.Node.Bounds.Width, e.Node.Bounds.Height))
            Dim ns As RectangleF = New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width + 10, e.Bounds.Height)
            e.Graphics.DrawString(e.Node.Text, Me.Font, Brushes.White, ns)
        Else
            e.DrawDefault = True
        End If
    End Sub

    Private Sub Refresh_BTN_Click(sender As System.Object, e As System.EventArgs) Handles Refresh_BTN.Click
        ' Asks the Revit-side handler to refresh; no check is made on the tree selection.
        RFQClass.RFQ_Action = RFQ_Event.Refresh
        m_ExEvent.Raise()
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        ' Rebuilds the lower panel for the current family and focused row.
        RFQLoad()
    End Sub

    Private Sub 新建ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 新建ToolStripMenuItem.Click
        ' Context-menu versions of the New, Copy and Delete actions; unlike the Copy and Delete
        ' buttons, they raise the event without checking the selection.
        RFQClass.RFQ_Action = RFQ_Event.NewStyle
        m_ExEvent.Raise()
    End Sub

    Private Sub 复制ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 复制ToolStripMenuItem.Click
        RFQClass.RFQ_Action = RFQ_Event.CopyStyle
        m_ExEvent.Raise()
    End Sub

    Private Sub 删除ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 删除ToolStripMenuItem.Click
        RFQClass.RFQ_Action = RFQ_Event.DeleteStyle
        m_ExEvent.Raise()
    End Sub

    Private Sub 重命名ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 重命名ToolStripMenuItem.Click
        ' Only a null selection is stopped here; the root node is rejected later by
        ' BeforeLabelEdit.
        If TreeView_WallConstruct.SelectedNode Is Nothing Then Exit Sub
        TreeView_WallConstruct.SelectedNode.BeginEdit()
    End Sub

    Private Sub RFQForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clears the shared form reference so that code outside the form no longer reaches this
        ' form once it closes.
        RFQClass.form = Nothing
    End Sub

    Private Sub pnlsrc_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles pnlsrc.MouseMove

    End Sub

    Private Sub RFQLoad()
        ' Only a family node is accepted; root or no selection leaves the panel as it is.
        ' FocusedRow must be set, because its Name and value are read next.
        If TreeView_WallConstruct.SelectedNode Is Nothing OrElse TreeView_WallConstruct.SelectedNode.Level = 0 Then Exit Sub
        Dim FamilyName As String = TreeView_WallConstruct.SelectedNode.Tag
        Dim zgcqf As String = DirectCast(Me.VGridControl1, VGridControl).FocusedRow.Name
        Dim zgcqfval As String = DirectCast(Me.VGridControl1, VGridControl).FocusedRow.Properties.Value
        Dim cwep As MxDrawFunction.CivilWallEditForm = New MxDrawFunction.CivilWallEditForm
        ' The edit form receives the family name from the node Tag, plus the focused row's Name
        ' and value, and lays its content into GroupBox2.
        cwep.Init(FamilyName, zgcqf, zgcqfval)
        Dim ctr As Control = GroupBox2
        cwep.LoadPnl(ctr)
        ' The control passed to LoadPnl is cast back into GroupBox2, so whatever comes back must
        ' still be a GroupBox or the cast throws.
        GroupBox2 = DirectCast(ctr, Windows.Forms.GroupBox)
    End Sub

End Class
