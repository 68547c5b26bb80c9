' Shows the node settings of a rebar class in a vertical grid. For the focused node it draws that
' node's picture with the attribute values placed over it as boxes, plus an optional table of
' values, and writes each accepted edit to the database. Excute creates the form and calls init,
' which stores the class name, property type and ids; it then calls loadData, which reads the
' stored properties, loads the XML attribute definitions into XmlCol2 and builds the grid rows.
' Focusing a grid row runs Loadbmp and getXmlVars, which rebuild the picture, the explanation
' text, the overlay boxes and the table for the chosen option. After each edit passes RegexClass,
' it is saved through SqlRebarData, the matching item's DbValue in pProArr is updated, and the
' grid row is recoloured red when it no longer matches its defaults.
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraVerticalGrid.Events
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraVerticalGrid.ViewInfo
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports BaseControlLib
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.IO
Imports RebarEngine
Imports DataStructureLib
Imports RegexLib
Imports ProjectXmlAndImge
Imports SqlDbOperating
Imports RebarEngine.Calculate
Imports System.Xml

Public Class NodeSetViewForm
    Implements IBExcutePro
    ''' <summary>
    ''' Property items for the class as returned by GetNodeSetPro, looked up by upper-case keys of
    ''' the form parent_option_attribute. Each save updates an item's DbValue here, so
    ''' JudgeNodeValueDefaulted sees the new value without a reload.
    ''' </summary>
    Private pProArr As PropertyItemDataArray
    ''' <summary>
    ''' PropertyType, LayId and pubid are set by init and passed unchanged to every database call on
    ''' this form.
    ''' </summary>
    Private PropertyType As EPropertyType
    Private LayId As Integer = 0
    Private pubid As Integer = 0
    ''' <summary>
    ''' ClassName keeps the name given to init, while NodeClassName is replaced in loadData by
    ''' GetTypeNameJD. NodeClassName is the one used for image folders, XML loading, saving and
    ''' validation.
    ''' </summary>
    Public ClassName As String = ""
    Private NodeClassName As String
    Private ProperCol As Collection = Nothing
    ''' <summary>
    ''' Keyed by the same upper-case parent_option_attribute keys as pProArr and filled by
    ''' LoadNodeSetXml. getXmlVars skips any attribute whose key is not in it.
    ''' </summary>
    Public XmlCol2 As Collection = New Collection
    ''' <summary>
    ''' The current background picture. Its size sets the scale used to place the overlay boxes. It
    ''' is Nothing when the image file is missing, and then no boxes are placed.
    ''' </summary>
    Public mtfile As Imaging.Metafile = Nothing
    ''' <summary>
    ''' The last text box entered, kept so that Selectll can reach it after BeginInvoke.
    ''' </summary>
    Public txt As TextBox = Nothing
    ''' <summary>
    ''' The text a box held when it got focus, written back when no grid row is focused or
    ''' validation fails.
    ''' </summary>
    Private Updating As String = ""
    ''' <summary>
    ''' Counts mouse-ups since the last loss of focus, so that only the first click selects all the
    ''' text.
    ''' </summary>
    Private clicknum As Integer = 0

    ''' <summary>
    ''' Tries to move focus from a category row onto an editor row. With nothing focused both
    ''' indexes stay 0, so the first child of the first category is chosen.
    ''' </summary>
    Private Sub NodeSetViewForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call ControlHelper.AppearanceSetting.SetVGridControlAppearance(VGridControl1)
        If Not TypeOf VGridControl1.FocusedRow Is EditorRow Then
            Dim RecordIndex As Integer = 0
            Dim RowIndex As Integer = 0
            If VGridControl1.FocusedRow IsNot Nothing Then
                RecordIndex = VGridControl1.FocusedRecord
                RowIndex = VGridControl1.FocusedRow.Index
            End If
            If VGridControl1 Is Nothing Then Exit Sub
            If VGridControl1.Rows.Count = 0 Then Exit Sub
            If Not TypeOf VGridControl1.Rows(RecordIndex).ChildRows(RowIndex) Is EditorRow Then Exit Sub
            VGridControl1.FocusedRow = CType(VGridControl1.Rows(RecordIndex).ChildRows(RowIndex), EditorRow)
        End If
    End Sub

    ''' <summary>
    ''' Must run before loadData, because the class name, type and ids stored here feed every query.
    ''' The recover-all button is shown only for JDprotype.
    ''' </summary>
    Public Sub init(outclassName As String, Type As EPropertyType, Optional publicId As Integer = 0, Optional privateId As Integer = 0)
        If Type = EPropertyType.JDprotype Then
            RecoverAll_Node.Visible = True
        Else
            RecoverAll_Node.Visible = False
        End If
        NodeClassName = outclassName
        ClassName = outclassName
        PropertyType = Type
        pubid = publicId
        LayId = privateId
    End Sub
    ''' <summary>
    ''' Remembers the focused record and row position before the rows are cleared. Focus then
    ''' returns to the same position after a save or a recovery rebuilds the grid.
    ''' </summary>
    Public Sub loadData()
        Dim RecordIndex As Integer = 0
        Dim RowIndex As Integer = 0
        If VGridControl1.FocusedRow IsNot Nothing Then
            RecordIndex = VGridControl1.FocusedRecord
            RowIndex = VGridControl1.FocusedRow.Index
        End If
        ' Cleared first because LoadNodeSetControl always adds a new category row.
        VGridControl1.Rows.Clear()
        pProArr = RebarDbUtility.GetNodeSetPro(ClassName, pubid, LayId, PropertyType)
        ProperCol = pProArr.ProperCol.ToCollection()
        ' NodeClassName must be replaced before LoadNodeSetXml and LoadNodeSetControl, since both
        ' use it.
        NodeClassName = RebarDbUtility.GetTypeNameJD(ClassName, pubid, CalDoc.IsPro)
        ' A fresh collection, so keys from the previous load do not linger.
        XmlCol2 = New Collection
        XmlRebarData.LoadNodeSetXml(NodeClassName, XmlCol2)
        LoadNodeSetControl(VGridControl1, ProperCol)
        If VGridControl1 Is Nothing Then Exit Sub
        If VGridControl1.Rows.Count = 0 Then Exit Sub
        If Not TypeOf VGridControl1.Rows(RecordIndex).ChildRows(RowIndex) Is EditorRow Then Exit Sub
        VGridControl1.FocusedRow = CType(VGridControl1.Rows(RecordIndex).ChildRows(RowIndex), EditorRow)
    End Sub
#Region "当前选中行改变加载介绍和图片"
    ''' <summary>
    ''' The sender may be an in-place TextEdit whose Parent is the grid, rather than the grid
    ''' itself. Only editor rows show a picture, so category rows are ignored.
    ''' </summary>
    Private Sub VGridControl1_FocusedRowChanged(sender As Object, e As FocusedRowChangedEventArgs) Handles VGridControl1.FocusedRowChanged
        Dim Vgrid As VGridControl = Nothing
        If TypeOf sender Is DevExpress.XtraEditors.TextEdit Then
            Vgrid = CType(CType(sender, DevExpress.XtraEditors.TextEdit).Parent, VGridControl)
        Else
            Vgrid = CType(sender, VGridControl)
        End If
        If Vgrid Is Nothing Then Exit Sub
        If Not TypeOf Vgrid.FocusedRow Is EditorRow Then Exit Sub
        Me.Loadbmp(CType(Vgrid.FocusedRow, EditorRow), False)
    End Sub
    ''' <summary>
    ''' 加载图片
    ''' </summary>
    Private Sub Loadbmp(ByVal row As EditorRow, Optional ByVal v As Boolean = False)
        ' row.Tag must hold the PropertyItemData for the node, and its NewValue is the name of the
        ' chosen option. The old overlay controls are removed before getXmlVars adds the new ones,
        ' so boxes from the previous option do not remain.
        If row Is Nothing Then Exit Sub
        Dim _node As PropertyItemData = CType(row.Tag, PropertyItemData)
        Dim NodeName As String = _node.NewValue
        Dim imgpath As String = ""
        Dim shuom As String = ""
        RefreshNewControl()
        Me.getXmlVars(NodeName, _node, imgpath, shuom, row, v)
    End Sub

    ''' <summary>
    ''' 根据节点的名字和类名，查找对应的图片
    ''' </summary>
    ''' <param name="captionName">节点的名字</param>
    ''' <param name="_imgpath">底图图片的存放地址</param>
    ''' <param name="_shuom">节点的说明</param>
    Private Sub getXmlVars(ByVal captionName As String, ByVal _node As PropertyItemData, ByRef _imgpath As String, ByRef _shuom As String, ByVal row As EditorRow, Optional ByVal v As Boolean = False)
        ' Takes the first child element of the node XML whose Caption equals the chosen option.
        ' When none matches, the method returns before touching the picture, the explanation or
        ' the table.
        Dim selectElement As XmlElement = Nothing
        If _node IsNot Nothing Then
            For Each p As XmlElement In _node.Node.ChildNodes
                If p.GetAttribute("Caption").Equals(captionName) Then
                    selectElement = p
                    Exit For
                End If
            Next
        End If
        If selectElement Is Nothing Then Exit Sub
        _imgpath = selectElement.GetAttribute("Image")
        ' Together with drawRabarImg, this maps the file named in the XML to its .emf twin:
        ' "a.dwg" becomes "a.dxf" here and then "a.emf" there.
        _imgpath = _imgpath.Replace(".dwg", ".dxf")
        _shuom = selectElement.GetAttribute("explain")
        ' Built from the system path, a fixed config folder, the result of GetGJGF, a folder named
        ' after NodeClassName, the node's Caption and then the image file name. drawRabarImg runs
        ' before any box is added, so AddBigTxt scales against the new picture.
        Dim imgPath As String = CalDoc.SysPath + "GjConfig\节点设置\" + SqlRebarData.GetGJGF() + "\" + NodeClassName + "节点图\" + _node.Node.GetAttribute("Caption") + "\" + _imgpath
        drawRabarImg(imgPath)
        '展示说明
        LoadCaption(_shuom)
        ' Stored values for the class. When v is True they are discarded, so every value comes
        ' from the XML instead. The FocusedRowChanged path always passes False.
        Dim proarr As Collection = SqlRebarData.GetNodeProperCol(NodeClassName, pubid, LayId, PropertyType, False)
        If v Then proarr = Nothing
        If selectElement Is Nothing Then Exit Sub
        Dim s As String = ""
        Dim vars As XmlNodeList = selectElement.GetElementsByTagName("attribute")
        ' Columns are cleared as well as rows, so AddPara rebuilds the headers from this option's
        ' first table attribute.
        UnChangedGrv.Rows.Clear()
        UnChangedGrv.Columns.Clear()
        For x As Integer = 0 To vars.Count - 1
            Dim xen As XmlElement = vars.Item(x)
            ' The parent node Name, the option Name and the attribute Name joined with "_" and
            ' upper-cased. For example, A, B and C give "A_B_C", which is the key form used by
            ' XmlCol2, pProArr and the box names.
            Dim indexName As String = (_node.Node.GetAttribute("Name") + "_" + selectElement.GetAttribute("Name") + "_" + xen.GetAttribute("Name")).ToUpper
            Dim itemValue As String = ""
            If Not Me.XmlCol2.Contains(indexName) Then
                Continue For
            End If
            Dim pitem As PropertyItemData = Me.XmlCol2.Item(indexName)
            Dim xenDefaultValue As String = pitem.Node.GetAttribute("default")
            ' The value is chosen in this order: the stored value, taken from index 2 of the
            ' stored string array, when proarr is kept and has the key; otherwise the item's
            ' Paramsm when it has that attribute; otherwise its default.
            If proarr Is Nothing Then
                If pitem.Node.HasAttribute("Paramsm") Then
                    itemValue = pitem.Node.GetAttribute("Paramsm")
                Else
                    itemValue = pitem.Node.GetAttribute("default")
                End If
            Else
                If Not proarr.Contains(pitem.IndexName) Then
                    If pitem.Node.HasAttribute("Paramsm") Then
                        itemValue = pitem.Node.GetAttribute("Paramsm")
                    Else
                        itemValue = pitem.Node.GetAttribute("default")
                    End If
                Else
                    Dim pvalue() As String = Nothing
                    pvalue = proarr.Item(pitem.IndexName)
                    itemValue = pvalue(2)
                End If
            End If
            '界面用到的一些参数
            Dim hint As String = xen.GetAttribute("hint")
            Dim method As String = xen.GetAttribute("method")
            Dim explain As String = xen.GetAttribute("explain")
            Dim flag As String = xen.GetAttribute("flag")
            Dim Describe As String = xen.GetAttribute("Describe")
            ' Four fields joined by "&", kept on the CoorDinate and later passed to
            ' RegexClass.NodeVerify by TextBox1_LostFocus.
            Dim verifyCondition As String = hint + "&" + method + "&" + explain + "&" + flag
            Dim bigCoorDinate As New CoorDinate
            bigCoorDinate.defaultValue = itemValue
            Dim TabParamsm As String = ""
            If xen.HasAttribute("Paramsm") Then
                TabParamsm = xen.GetAttribute("Paramsm")
            End If
            Dim xstr As String = ""
            Dim ystr As String = ""
            If xen.HasAttribute("x") Then
                xstr = xen.GetAttribute("x")
                ystr = xen.GetAttribute("y")
            End If
            Dim isEdit As Boolean = True
            Dim IsUpdate As String = xen.GetAttribute("IsUpdate")
            Dim IsefEdit As String = xen.GetAttribute("isEdit")
            ' Attributes with IsUpdate "false" or isEdit "no" become read-only labels in AddBigTxt
            ' rather than text boxes.
            If IsUpdate = "false" Or IsefEdit = "no" Then
                isEdit = False
            End If
            ' Paramsm on the attribute element marks a table, but the rows shown come from
            ' itemValue. Rows are split on ";" and cells on ":", so "a:1;b:2" gives rows [a,1] and
            ' [b,2]. A row with fewer than two cells is skipped.
            If TabParamsm <> "" Then
                TabParamsm = itemValue
                Dim ColumnArr As String = xen.GetAttribute("ColumnName")
                Dim TabRowArr() As String = TabParamsm.Split(";")
                For Index As Integer = 0 To TabRowArr.Length - 1
                    Dim RowValueArr() As String = TabRowArr(Index).Split(":")
                    If RowValueArr.Length < 2 Then Continue For
                    ' Table cells carry 5 fields: hint&method&explain&flag&indexName. CellEndEdit
                    ' reads them by these positions.
                    verifyCondition = hint + "&" + method + "&" + explain + "&" + flag + "&" + indexName
                    Dim TabGridEntity As TableGridClass = New TableGridClass
                    TabGridEntity.indexName = indexName
                    TabGridEntity.columnNameArr = ColumnArr.Split(";")
                    TabGridEntity.rowValueArr = RowValueArr
                    TabGridEntity.verifyCondition = verifyCondition
                    Me.AddPara(TabGridEntity, Index)
                Next
                ' AddPara stores the item key in the Tag of column 0, and that key is used to
                ' colour cells that differ from the defaults.
                Dim IdenIndex As String = UnChangedGrv.Rows(0).Cells(0).Tag.ToString()
                ChangTableGridForeColor(IdenIndex)
            Else
                ' Only attributes with both x and y get an overlay box. The strings are converted
                ' implicitly to Integer.
                If Not xstr Is "" And Not ystr Is "" Then
                    Dim abscissa As Integer = xstr
                    Dim ordinate As Integer = ystr
                    bigCoorDinate.abscissa = abscissa
                    bigCoorDinate.ordinate = ordinate
                    bigCoorDinate.verifyCondition = verifyCondition
                    bigCoorDinate.defaultValue = itemValue
                    bigCoorDinate.name = indexName
                    bigCoorDinate.isEdit = isEdit
                    bigCoorDinate.nodename = row.Properties.Caption
                    ' The loop position x becomes the box's name suffix, which TextBox1_KeyDown
                    ' uses to order Enter navigation.
                    Me.AddBigTxt(bigCoorDinate, x)
                End If
            End If
        Next
        ' The table panel is hidden whenever the chosen option added no table rows.
        If UnChangedGrv.RowCount = 0 Then
            Me.SplitContainer4.Panel2Collapsed = True
        Else
            Me.SplitContainer4.Panel2Collapsed = False
        End If
    End Sub
#End Region

#Region "加载节点设置属性"
    ''' <summary>
    ''' Adds one category row, then an editor row for each item marked IsFirstNode. AddFormEdit
    ''' returns the button editor and a defaulted flag through ByRef parameters. Button clicks go to
    ''' ItemButtonEvent, and rows whose values differ from the defaults are drawn red.
    ''' </summary>
    Private Sub LoadNodeSetControl(ByRef VGird As VGridControl, ProperCol As Collection)
        Dim categroyrow As CategoryRow = Nothing
        Dim editRow As EditorRow = Nothing

        categroyrow = New DevExpress.XtraVerticalGrid.Rows.CategoryRow("节点设置")

        categroyrow.Height = 22
        categroyrow.Name = " 节点设置"
        categroyrow.Expanded = True
        VGird.Rows.Add(categroyrow)
        For i As Integer = 0 To Me.pProArr.Count - 1
            Dim pProItem As PropertyItemData = Me.pProArr.Item(i)
            If pProItem.IsFirstNode Then
                Dim valudefaulted As Boolean = False
                Dim buttonEdit As RepositoryItemButtonEdit = Nothing
                Dim editRowClass As New EditRowClass(NodeClassName)
                editRow = editRowClass.AddFormEdit(ProperCol, pProItem, buttonEdit, valudefaulted)
                ' The deeper check runs only when AddFormEdit reports the value as defaulted. When
                ' it reports False, the row is red without that check.
                If valudefaulted = True Then
                    valudefaulted = JudgeNodeValueDefaulted(pProItem)
                End If
                editRow.Properties.Caption = "  " + editRow.Properties.Caption
                AddHandler buttonEdit.ButtonClick, AddressOf ItemButtonEvent
                If editRow IsNot Nothing Then
                    editRow.Height = 22
                    categroyrow.ChildRows.Add(editRow)
                    editRow.Appearance.Options.UseForeColor = True
                    editRow.Appearance.Options.HighPriority = True
                    If Not valudefaulted Then
                        editRow.Appearance.ForeColor = Color.Red
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns True only when the chosen option equals the node default and no stored attribute of
    ''' that default option differs from its XML default. A blank or missing stored value counts as
    ''' not overridden. Strings are compared ignoring case. For example, with default "5", a stored
    ''' "5" keeps the result True, while a stored "6" returns False and stops the loop.
    ''' </summary>
    Private Function JudgeNodeValueDefaulted(ByVal pProItem As PropertyItemData) As Boolean
        Dim valuedefaulted As Boolean = True '默认没有变化
        Dim ndefaultvalue As String = pProItem.DefaultValue
        ' A different chosen option means the node is changed, without looking at its attributes.
        If pProItem.CaptionValue.ToString() <> ndefaultvalue Then
            Return False
        Else
            Dim parentName As String = pProItem.Node.GetAttribute("Name").ToUpper() 'jd_...
            Dim nodes As XmlNodeList = pProItem.Node.ChildNodes
            For Each e As XmlElement In nodes
                Dim mNvalue As String = e.GetAttribute("Caption")
                If mNvalue <> ndefaultvalue Then
                    Continue For
                End If

                Dim indexName As String = e.GetAttribute("Name").ToUpper() 'jd_zz,qj_zz,zzjd_zz
                Dim atts As XmlNodeList = e.GetElementsByTagName("attribute")
                For Each xen As XmlElement In atts
                    Dim attName As String = xen.GetAttribute("Name").ToUpper() 'jinjuli
                    ' Built the same way as the keys in getXmlVars, so that pProArr lookups match.
                    Dim _indexName As String = parentName + "_" + indexName + "_" + attName '_indexName

                    Dim attDefaultValue As String = ""
                    If xen.HasAttribute("Paramsm") Then
                        attDefaultValue = xen.GetAttribute("Paramsm")
                    End If
                    Dim isTableGrid As Boolean = False
                    ' A non-blank Paramsm marks a table attribute, and the whole table string is
                    ' its expected value. Otherwise the default attribute is used.
                    If Not String.IsNullOrWhiteSpace(attDefaultValue) Then
                        isTableGrid = True
                    End If
                    If Not isTableGrid Then
                        attDefaultValue = xen.GetAttribute("default")
                    End If

                    Dim dbValue As String = ""
                    If pProArr.Contains(_indexName) Then
                        Dim pitem As PropertyItemData = pProArr.Item(_indexName)
                        dbValue = pitem.DbValue
                    End If
                    If String.IsNullOrWhiteSpace(dbValue) Then
                        Continue For
                    End If
                    If String.Compare(attDefaultValue, dbValue, True) <> 0 Then
                        valuedefaulted = False '简单值，和数据库值不相等时，节点值已经改变，不采用默认值
                    End If
                    If Not valuedefaulted Then
                        Exit For
                    End If
                Next
                ' Only the first option whose Caption equals the default is checked.
                Exit For
            Next
        End If
        Return valuedefaulted
    End Function
#End Region

#Region "局部函数"
    '刷新新的控件
    Private Sub RefreshNewControl()
        ' Controls are collected first and removed afterwards, because removing them while
        ' enumerating Controls would change the collection being walked. Only labels and text
        ' boxes are removed and disposed; other children of the panel stay.
        Dim oldcontrols As New List(Of Control)
        For Each ctrl As Control In Me.Pnlshow.Controls
            If Not TypeOf ctrl Is Label And Not TypeOf ctrl Is TextBox Then Continue For
            oldcontrols.Add(ctrl)
        Next
        For Each cont As Control In oldcontrols
            Me.Pnlshow.Controls.Remove(cont)
            cont.Dispose()
        Next
    End Sub
    '添加参数
    Private Sub AddPara(ByVal tbClass As TableGridClass, ByVal intn As Integer)
        ' Columns are created once, from the first row's column names, and fill the grid width.
        ' Each call adds one row at position intn, so intn must equal the number of rows already
        ' added, and rowValueArr needs at least as many entries as columnNameArr.
        If UnChangedGrv.ColumnCount = 0 Then
            Dim i As Integer = 1
            For Each columnTitle As String In tbClass.columnNameArr
                UnChangedGrv.Columns.Add("Column" & i, columnTitle)
                UnChangedGrv.Columns(i - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                i = i + 1
            Next
        End If

        UnChangedGrv.Rows.Add(1)
        UnChangedGrv.Tag = tbClass
        For iindex = 0 To tbClass.columnNameArr.Length - 1 Step 1
            UnChangedGrv.Columns(iindex).HeaderText = tbClass.columnNameArr(iindex)
            UnChangedGrv.Rows(intn).Cells(iindex).Value = tbClass.rowValueArr(iindex)
            ' Column 0 carries the item key, read by CellEndEdit and ChangTableGridForeColor. The
            ' other cells carry the five-field verifyCondition.
            If iindex = 0 Then
                UnChangedGrv.Rows(intn).Cells(iindex).Tag = tbClass.indexName
            Else
                UnChangedGrv.Rows(intn).Cells(iindex).Tag = tbClass.verifyCondition
            End If
        Next

    End Sub
    '添加元件
    Private Sub AddBigTxt(ByVal bigCoorDinate As CoorDinate, ByVal ii As Integer)
        ' Scale rA is the larger of the picture-to-panel width and height ratios, so the picture
        ' fits, and the offsets centre it. For example, a 1000x500 picture in a 500x500 panel
        ' gives rA 2, a 500x250 image and a vertical offset of 125; point (200,100) then maps to x
        ' 100 and y 175 minus the box height, so the box bottom sits on the point. Pnlshow_Paint
        ' repeats this layout. Nothing is added when mtfile is Nothing.
        Dim TextBox1 As TextBox
        Dim lblLable As Label
        Dim WWidth As Integer = SplitContainer2.Panel1.Width
        Dim WHeight As Integer = SplitContainer2.Panel1.Height
        If Not mtfile Is Nothing Then
            Dim rWidth As Double = CDbl(mtfile.Width) / WWidth
            Dim rHeight As Double = CDbl(mtfile.Height) / WHeight
            Dim rA As Double = 1
            If rWidth > rHeight Then
                rA = rWidth
            Else
                rA = rHeight
            End If
            ' A read-only value becomes a white label and returns early. Labels get no handlers
            ' and no "-n" name suffix, so the handlers that split names on "-" only ever see text
            ' boxes.
            If Not bigCoorDinate.isEdit Then
                lblLable = New Label
                lblLable.ForeColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
                ' For a picture exactly 801 wide, the font uses rA halved and the coordinates are
                ' doubled. Otherwise the font size is 14 divided by rA.
                If mtfile.Width = 801 Then
                    lblLable.Font = New Font("仿宋", CInt(14 / (rA / 2)))
                Else
                    lblLable.Font = New Font("仿宋", (14 / rA))
                End If
                lblLable.Text = bigCoorDinate.defaultValue

                ' The extra 10 percent of width leaves room around the measured text.
                Dim lblWidth As Integer = MeasureText(lblLable.Text, lblLable.Font).Width * 1.1
                lblLable.Width = lblWidth
                lblLable.BorderStyle = BorderStyle.None
                lblLable.BackColor = System.Drawing.SystemColors.MenuText
                lblLable.Tag = bigCoorDinate
                lblLable.Name = bigCoorDinate.name
                lblLable.Height = MeasureText(lblLable.Text, lblLable.Font).Height
                Dim XX As Integer = bigCoorDinate.abscissa
                Dim YY As Integer = bigCoorDinate.ordinate
                If mtfile.Width = 801 Then
                    XX = XX * 2
                    YY = YY * 2
                End If
                lblLable.Location = New Point(CInt(XX / rA) + CInt((WWidth - CInt(mtfile.Width / rA)) / 2), CInt(YY / rA) + CInt((WHeight - CInt(mtfile.Height / rA)) / 2) - lblLable.Height)
                Me.Pnlshow.Controls.Add(lblLable)
                Exit Sub
            End If
            TextBox1 = New TextBox
            TextBox1 = New TextBox
            If mtfile.Width = 801 Then
                TextBox1.Font = New Font("仿宋", CInt(14 / (rA / 2)))
            Else
                TextBox1.Font = New Font("仿宋", (14 / rA))
            End If
            TextBox1.Text = bigCoorDinate.defaultValue
            Dim sizeH As Integer = MeasureText(TextBox1.Text, TextBox1.Font).Width * 1.1
            TextBox1.ForeColor = Color.Green
            TextBox1.Width = sizeH
            TextBox1.BorderStyle = BorderStyle.None
            TextBox1.BackColor = System.Drawing.SystemColors.MenuText
            TextBox1.Tag = bigCoorDinate
            ' Named "key-n": TextBox1_LostFocus saves under the part before "-", and
            ' TextBox1_KeyDown orders the boxes by n.
            TextBox1.Name = bigCoorDinate.name & "-" & ii
            TextBox1.TextAlign = HorizontalAlignment.Center
            TextBox1.AcceptsReturn = False
            '比较默认设置的值和数据库是否一致
            If Me.pProArr.Contains(bigCoorDinate.name) Then
                Dim pProItem As PropertyItemData = Me.pProArr.Item(bigCoorDinate.name)
                ' Green when the shown value equals the item's XML default, ignoring case, and red
                ' otherwise. A key that is not in pProArr keeps the green set earlier.
                Dim TeamValue As String = pProItem.Node.GetAttribute("default")
                If String.Compare(bigCoorDinate.defaultValue, TeamValue, True) = 0 Then
                    TextBox1.ForeColor = Color.Green
                Else
                    TextBox1.ForeColor = Color.Red
                End If
            End If
            TextBox1.Height = MeasureText(TextBox1.Text, TextBox1.Font).Height
            Dim iX As Integer = bigCoorDinate.abscissa
            Dim iY As Integer = bigCoorDinate.ordinate
            If mtfile.Width = 801 Then
                iX = iX * 2
                iY = iY * 2
            End If
            TextBox1.Location = New Point(CInt(iX / rA) + CInt((WWidth - CInt(mtfile.Width / rA)) / 2), CInt(iY / rA) + CInt((WHeight - CInt(mtfile.Height / rA)) / 2) - TextBox1.Height)
            AddHandler TextBox1.LostFocus, AddressOf TextBox1_LostFocus
            AddHandler TextBox1.MouseUp, AddressOf TextBox1_MouseUp
            AddHandler TextBox1.TextChanged, AddressOf TextBox1_ValueChange
            AddHandler TextBox1.GotFocus, AddressOf TextBox1_GotFocus
            AddHandler TextBox1.Enter, AddressOf TextBox1_Enter
            AddHandler TextBox1.KeyDown, AddressOf TextBox1_KeyDown
            ' Clicking the empty picture area moves focus to the panel, which raises LostFocus on
            ' the active box and so saves it.
            AddHandler Pnlshow.MouseClick, AddressOf TextBox1_MouseLeave
            Pnlshow.Controls.Add(TextBox1)

        End If
    End Sub
    '加载说明
    Private Sub LoadCaption(caption As String)
        Me.rtbText.ReadOnly = True
        If caption IsNot Nothing Then
            ' Each literal "/n" in the explanation becomes a line break.
            Me.rtbText.Text = caption.Replace("/n", vbCrLf)
        End If
    End Sub
    Private Function MeasureText(ByVal text As String, ByVal font As Font) As Size
        ' Measures with a Graphics object created from the form and disposed by Using. ToSize
        ' truncates the fractional size.
        Using g As Graphics = Me.CreateGraphics()
            Return g.MeasureString(text, font).ToSize
        End Using
    End Function
    '加载图片
    Private Sub drawRabarImg(imgPath As String)
        If imgPath Is Nothing Then Exit Sub
        ' Only .emf files are loaded, and the type is taken from the three characters after the
        ' last dot. The previous metafile is disposed first. A missing file leaves mtfile Nothing,
        ' so Paint shows only black and AddBigTxt adds no boxes. Refresh triggers Pnlshow_Paint.
        imgPath = imgPath.Replace(".dxf", ".emf")
        Dim fileType As String = imgPath.Substring(imgPath.LastIndexOf("."c) + 1, 3)
        If fileType.Equals("emf") Then
            If mtfile IsNot Nothing Then mtfile.Dispose()
            If File.Exists(imgPath) Then
                mtfile = New Metafile(imgPath)
            Else
                mtfile = Nothing
            End If
            Pnlshow.Refresh()
        End If
    End Sub

#End Region


#Region "Pnlshow控制事件"
    ''' <summary>
    ''' 画背景图片
    ''' </summary>
    Private Sub Pnlshow_Paint(sender As Object, e As PaintEventArgs) Handles Pnlshow.Paint
        ' Recomputes the scale for the current panel size on every paint, and re-fonts, resizes
        ' and moves each text box so the boxes stay on their points when the panel is resized. The
        ' picture is then drawn into the centred rectangle.
        e.Graphics.Clear(Color.Black)
        If mtfile Is Nothing Then Exit Sub
        Dim WWidth As Integer = SplitContainer2.Panel1.Width
        Dim WHeight As Integer = SplitContainer2.Panel1.Height
        Dim rWidth As Double = CDbl(mtfile.Width) / WWidth
        Dim rHeight As Double = CDbl(mtfile.Height) / WHeight
        Dim rA As Double = 1
        If rWidth > rHeight Then
            rA = rWidth
        Else
            rA = rHeight
        End If

        Dim displayAbttImage As New Rectangle(CInt((WWidth - CInt(mtfile.Width / rA)) / 2), CInt((WHeight - CInt(mtfile.Height / rA)) / 2), CInt(mtfile.Width / rA), CInt(mtfile.Height / rA))
        For Each cons As Control In Me.Pnlshow.Controls
            If Not TypeOf cons Is TextBox Then Continue For
            Dim txtbox1 As TextBox = CType(cons, TextBox)
            Dim BCD As CoorDinate = CType(txtbox1.Tag, CoorDinate)
            Dim mname As String = txtbox1.Name
            If mtfile.Width = 801 Then
                txtbox1.Font = New Font("仿宋", CInt(14 / (rA / 2)))
            Else
                ' Rounds the font size with CInt, whereas AddBigTxt uses the unrounded 14/rA in
                ' this case, so a box's size can shift at the first repaint.
                txtbox1.Font = New Font("仿宋", CInt(14 / rA))
            End If
            txtbox1.Width = MeasureText(txtbox1.Text, txtbox1.Font).Width * 1.05
            txtbox1.Height = MeasureText(txtbox1.Text, txtbox1.Font).Height
            Dim XX As Integer = BCD.abscissa
            Dim YY As Integer = BCD.ordinate
            If mtfile.Width = 801 Then
                XX = XX * 2
                YY = YY * 2
            End If
            txtbox1.Location = New Point(CInt(XX / rA) + CInt((WWidth - CInt(mtfile.Width / rA)) / 2), CInt(YY / rA) + CInt((WHeight - CInt(mtfile.Height / rA)) / 2) - txtbox1.Height)

        Next
        e.Graphics.DrawImage(mtfile, displayAbttImage)
    End Sub
    ''' <summary>
    ''' 打开方案列表窗体编辑界面
    ''' </summary>
    Public Sub ItemButtonEvent(ByVal sender As Object, e As ButtonPressedEventArgs)
        ' Opens NodeForm with the current option name. The choice is stored under the node's
        ' upper-case Name only on OK and only when it changed. The grid is reloaded after any
        ' outcome.
        Dim row As BaseRow = VGridControl1.FocusedRow
        Dim ValueString As String = CType(row.Properties.Value, String)
        Dim dataEdit As RepositoryItemButtonEdit = CType(CType(sender, ButtonEdit).Tag, RepositoryItemButtonEdit)
        Dim nodeItem As PropertyItemData = CType(dataEdit.Tag, PropertyItemData)
        Dim dia As New NodeForm
        dia.Text = nodeItem.Node.GetAttribute("Caption")
        dia.SelectNodeName = ValueString
        Dim description As String = NodeClassName + "节点图"
        Dim nodeKey As String = nodeItem.Node.GetAttribute("Name").ToUpper()
        dia.Init(description, dia.Text, nodeKey, NodeClassName, nodeItem.Node, pubid, LayId, PropertyType)
        If dia.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If ValueString <> dia.SelectNodeName Then
                SqlRebarData.UpdataNodeProperty(nodeKey, dia.SelectNodeName, NodeClassName, pubid, LayId, PropertyType)
            End If
        End If
        dia.Dispose()
        Me.loadData()
    End Sub
    ''' <summary>
    ''' TextBox按下回车键切换到下一个焦点
    ''' </summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs)
        ' Enter moves focus to the box with the next higher name suffix, using a SortedDictionary
        ' keyed by that number. With a single box nothing happens.
        If e.KeyCode = Keys.Enter Then
            Dim curTextBox As TextBox = CType(sender, TextBox)
            Dim inganum As Integer = curTextBox.Name.ToString.Split("-")(1)
            Dim listcon As New List(Of Control)
            For Each cons As Control In Me.Pnlshow.Controls
                If Not TypeOf cons Is TextBox Then Continue For
                listcon.Add(cons)
            Next
            If listcon.Count = 1 Then Exit Sub
            Dim dic As New SortedDictionary(Of Integer, TextBox)
            For Each tbox As TextBox In listcon
                Dim textname() As String = tbox.Name.ToString.Split("-")
                dic.Add(textname(1), tbox)
            Next
            If dic.ContainsKey(inganum) Then
                Dim textnext As TextBox = Nothing
                ' Moves to the next higher-numbered box. When there is none, focus wraps to the
                ' lowest-numbered box.
                For Each kv As KeyValuePair(Of Integer, TextBox) In dic
                    If textnext Is Nothing Then textnext = kv.Value
                    If kv.Key > inganum Then
                        textnext = kv.Value
                        Exit For
                    End If
                Next
                textnext.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' textbox获取焦点的时候选中所有字符串
    ''' </summary>
    Private Sub TextBox1_Enter(sender As Object, e As EventArgs)
        ' Selecting all is deferred with BeginInvoke, so it runs after the current focus
        ' processing rather than during it.
        Dim curTextBox As TextBox = CType(sender, TextBox)
        txt = curTextBox
        Me.BeginInvoke(New Action(Function() Selectll()))
    End Sub
    Private Function Selectll()
        txt.Select(0, txt.Text.Length)
        Return True
    End Function
    ''' <summary>
    ''' 控件获取焦点的时候记录当前的值
    ''' </summary>
    Private Sub TextBox1_GotFocus(sender As Object, e As EventArgs)
        ' Stores the text for TextBox1_LostFocus to write back if the new value is rejected.
        Dim curTextBox As TextBox = CType(sender, TextBox)
        Updating = curTextBox.Text
    End Sub
    ''' <summary>
    ''' 根据内容自动调整textbox的宽度
    ''' </summary>
    Private Sub TextBox1_ValueChange(sender As Object, e As EventArgs)
        Dim curTextBox As TextBox = CType(sender, TextBox)
        ' The width follows the text. An empty box would measure zero, so it is given width 20 and
        ' a single selected space; setting Text raises this handler again, which measures the
        ' space.
        Dim sizeH As Integer = MeasureText(curTextBox.Text, curTextBox.Font).Width

        If sizeH = 0 Then
            curTextBox.Width = 20
            curTextBox.Text = " "
            curTextBox.SelectAll()
        Else
            curTextBox.Width = sizeH
        End If
    End Sub
    ''' <summary>
    ''' 点击图片区域时将焦点转移至Pnlshow上
    ''' </summary>
    Private Sub TextBox1_MouseLeave(sender As Object, e As MouseEventArgs)
        Pnlshow.Focus()
    End Sub
    Private Sub TextBox1_LostFocus(sender As Object, e As EventArgs)
        ' Requires a focused grid row with a Tag; otherwise the old text is written back. For a
        ' box named "A_B_C-3", the save key is "A_B_C" and "C" is the attribute name passed to
        ' NodeVerify. After a passing check the value is saved even when unchanged, DbValue is
        ' updated, and then the grid row and the box are recoloured.
        clicknum = 0
        Dim curTextBox As TextBox = CType(sender, TextBox)
        curTextBox.BackColor = SystemColors.MenuText
        If VGridControl1.FocusedRow Is Nothing OrElse VGridControl1.FocusedRow.Tag Is Nothing Then
            curTextBox.Text = Updating
            MsgBox("请在左端选择节点！", vbInformation, "提示")
            Exit Sub
        End If
        Dim unc_value As String = curTextBox.Text
        Dim uncrow As CoorDinate = CType(curTextBox.Tag, CoorDinate)
        Dim verifycondition As String = uncrow.verifyCondition
        Dim indexN As String = curTextBox.Name.Split("-")(0)
        Dim NodeIndex() As String = indexN.Split("_")
        Dim indexAttName As String = NodeIndex(NodeIndex.Length - 1)
        Dim infoprompt As String = ""
        If Not RegexClass.NodeVerify(unc_value, verifycondition, NodeClassName, indexAttName, infoprompt) Then
            curTextBox.Text = Updating
            MsgBox(infoprompt, vbInformation, "提示")
            Exit Sub
        Else
            UpdataNodeProperty(unc_value, indexN)
            ' Updated before JudgeNodeValueDefaulted runs below, so the grid row's colour reflects
            ' this edit.
            pProArr.Item(indexN).DbValue = unc_value
            Dim pItemPro As PropertyItemData = CType(VGridControl1.FocusedRow.Tag, PropertyItemData)
            If Not JudgeNodeValueDefaulted(pItemPro) Then
                VGridControl1.FocusedRow.Appearance.ForeColor = Color.Red
            Else
                VGridControl1.FocusedRow.Appearance.ForeColor = Color.Black
            End If

            If Me.pProArr.Contains(indexN) Then
                Dim pProItem As PropertyItemData = Me.pProArr.Item(indexN)
                If String.Compare(unc_value, pProItem.DefaultValue, True) = 0 Then
                    curTextBox.ForeColor = Color.Green
                Else
                    curTextBox.ForeColor = Color.Red
                End If
            End If
        End If
    End Sub
    Private Sub TextBox1_MouseUp(sender As Object, e As MouseEventArgs)
        Dim curTextBox As TextBox = CType(sender, TextBox)
        ' A white background shows the box is being edited, and LostFocus restores the dark one.
        ' Only the first click since the last focus loss selects all the text, so later clicks can
        ' place the caret.
        curTextBox.BackColor = SystemColors.Window
        If clicknum = 0 Then
            curTextBox.SelectAll()
        End If
        clicknum += 1
    End Sub
#End Region

#Region "UnchangedGrv"
    ''' <summary>
    ''' The cell value before editing, written back when an edit is rejected or left unchanged.
    ''' </summary>
    Dim DefaultValue As String = ""
    Private Sub UnChangedGrv_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles UnChangedGrv.CellBeginEdit
        If VGridControl1.FocusedRow Is Nothing OrElse VGridControl1.FocusedRow.Tag Is Nothing Then
            MsgBox("请在左端选择节点！", vbInformation, "提示")
            e.Cancel = True
            Exit Sub
        End If
        ' Column 0 holds the row label and key, so editing it is cancelled.
        If UnChangedGrv.CurrentCell.ColumnIndex = 0 Then
            e.Cancel = True
        End If
        DefaultValue = UnChangedGrv.CurrentCell.Value.ToString()
    End Sub

    Private Sub UnChangedGrv_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles UnChangedGrv.CellEndEdit
        Dim uncurrentValue As String = UnChangedGrv.CurrentCell.Value
        ' Blank input is refused and the old value written back. Otherwise the value is
        ' lower-cased and passed through CnAndEn. An edit equal to the old value, ignoring case,
        ' writes the old text back and saves nothing.
        If String.IsNullOrWhiteSpace(uncurrentValue) Then
            MsgBox("输入值不允许为空！", vbOKOnly, "提示")
            UnChangedGrv.CurrentCell.Value = DefaultValue
            Exit Sub
        End If
        Dim newValue As String = uncurrentValue.ToLower()
        ExpressValueUtility.CnAndEn(newValue)
        If newValue.Equals(DefaultValue.ToLower()) Then
            UnChangedGrv.CurrentCell.Value = DefaultValue
            Exit Sub
        End If
        Dim rowName As String = UnChangedGrv.CurrentRow.Cells(0).Tag.ToString()
        Dim cell As DataGridViewCell = UnChangedGrv.CurrentCell
        Dim pv As String = cell.Tag.ToString()
        ' Tag fields: 0 hint, 1 method, 2 explain, 3 flag, 4 item key.
        Dim pr() As String = pv.Split("&")
        Dim hint As String = pr(0)
        Dim method As String = pr(1)
        Dim info As String = RegexClass.GetTheCorrectPromptValue(pr(2))
        Dim flag As String = pr(3)
        Dim Describe As String = pr(4)

        '校验
        If RegexClass.VerifyInput(newValue, hint, method, flag, NodeClassName, Describe) = False Then
            MsgBox(info, vbOKOnly, "提示")
            UnChangedGrv.CurrentCell.Value = DefaultValue
            Exit Sub
        End If
        If Not newValue.Equals(uncurrentValue) Then
            UnChangedGrv.CurrentCell.Value = newValue
        End If
        Dim pvalue As String = Nothing
        ' Rebuilds the whole table string as the reverse of the split in getXmlVars: cells joined
        ' by ":" and rows by ";". Rows [a,1] and [b,2] give "a:1;b:2". The string is saved under
        ' the key in column 0 of the edited row.
        For rowIndex = 0 To UnChangedGrv.RowCount - 1 Step 1
            Dim rowValue As String = ""
            For cellIndex = 0 To UnChangedGrv.ColumnCount - 1 Step 1
                Dim cellValue As String = UnChangedGrv.Rows(rowIndex).Cells(cellIndex).Value.ToString()
                rowValue = rowValue + cellValue + ":"
            Next
            pvalue = pvalue + rowValue.TrimEnd(":") + ";"
        Next
        pvalue = pvalue.TrimEnd(";"c)
        Call UpdataNodeProperty(pvalue, rowName)
        pProArr.Item(rowName).DbValue = pvalue
        Dim pItemPro As PropertyItemData = CType(VGridControl1.FocusedRow.Tag, PropertyItemData)
        If Not JudgeNodeValueDefaulted(pItemPro) Then
            VGridControl1.FocusedRow.Appearance.ForeColor = Color.Red
        Else
            VGridControl1.FocusedRow.Appearance.ForeColor = Color.Black
        End If
        ChangTableGridForeColor(rowName)
    End Sub

    Private Sub UnChangedGrv_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles UnChangedGrv.CellEnter
        ' The selection colour matches the cell's own colour, so the red or black marking stays
        ' visible while a cell is selected.
        UnChangedGrv.CurrentCell.Style.SelectionForeColor = UnChangedGrv.CurrentCell.Style.ForeColor
    End Sub

    Private Sub ChangTableGridForeColor(ByVal indexName As String)
        ' Compares each cell from column 1 onward with the lower-cased Paramsm default at the same
        ' row and column, colouring it red when different. With default "a:1;b:2", a second-row
        ' value "3" turns red.
        If pProArr.Contains(indexName) Then
            Dim pitem As PropertyItemData = pProArr.Item(indexName)
            Dim pitemArr As String = pitem.Node.GetAttribute("Paramsm").ToLower()
            Dim parentArr() As String = pitemArr.Split(";")
            For indx = 0 To UnChangedGrv.RowCount - 1 Step 1
                Dim rowArr() As String = parentArr(indx).Split(":")
                For iindex = 1 To UnChangedGrv.ColumnCount - 1 Step 1
                    Dim ColumnValue As String = UnChangedGrv.Rows(indx).Cells(iindex).Value.ToString().ToLower()
                    If ColumnValue <> rowArr(iindex) Then
                        UnChangedGrv.Rows(indx).Cells(iindex).Style.ForeColor = Color.Red
                    Else
                        UnChangedGrv.Rows(indx).Cells(iindex).Style.ForeColor = Color.Black
                    End If
                Next
            Next
        End If
    End Sub

#End Region

    '更新到数据库
    Private Sub UpdataNodeProperty(ByVal value As String, ByVal key As String)
        ' Adds the form's class name, ids and property type to the key and value being saved.
        SqlRebarData.UpdataNodeProperty(key, value, NodeClassName, pubid, LayId, PropertyType)
    End Sub

    Private Sub RecoverPage_Node_Click(sender As Object, e As EventArgs) Handles RecoverPage_Node.Click
        ' Deletes every stored value for this class, ids and type, then reloads so that all
        ' defaults show again.
        SqlRebarData.DelNodeProper(NodeClassName, pubid, LayId, PropertyType)
        loadData()
    End Sub

    Private Sub RecoverNode_Node_Click(sender As Object, e As EventArgs) Handles RecoverNode_Node.Click
        ' A level-0 category row is ignored. Otherwise the stored values are deleted through
        ' DelNodeProperWithLike using the row item's IndexName, and the grid is reloaded.
        If VGridControl1.FocusedRow.Level = 0 Then Exit Sub
        Dim row As EditorRow = CType(VGridControl1.FocusedRow, EditorRow)
        Dim pitem As PropertyItemData = CType(VGridControl1.FocusedRow.Tag, PropertyItemData)
        Dim keyname As String = pitem.IndexName
        SqlRebarData.DelNodeProperWithLike(NodeClassName, pubid, LayId, keyname, PropertyType)
        loadData()
    End Sub

    Private Sub RecoverAll_Node_Click(sender As Object, e As EventArgs) Handles RecoverAll_Node.Click
        ' Reachable only when init made the button visible, which happens for JDprotype.
        SqlRebarData.DelIns_cpt_item_rebar_node()
        loadData()
    End Sub

    Public Function Excute(ExProInfo As RebarEngine.ExcuteProInfo) As Boolean Implements IBExcutePro.Excute
        ' Builds a new form rather than using this instance. A CalBaseType base opens with
        ' typeprotype and private id 0; any other base opens with publicprotype and its own Id.
        ' The form is shown modally, owned by the process's main window, disposed afterwards, and
        ' the method returns True whatever the result.
        Dim cbase As CalBase = ExProInfo.CBase
        Dim pid = cbase.Pubid
        Dim proname = cbase.ClassName
        Dim nodeset As New NodeSetViewForm()
        If TypeOf cbase Is CalBaseType Then
            nodeset.init(proname, EPropertyType.typeprotype, pid, 0)
        Else
            nodeset.init(proname, EPropertyType.publicprotype, pid, cbase.Id)
        End If
        nodeset.ClassName = proname
        nodeset.loadData()
        Call nodeset.ShowDialog(Control.FromHandle(System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle))
        nodeset.Dispose()
        Return True
    End Function
End Class
