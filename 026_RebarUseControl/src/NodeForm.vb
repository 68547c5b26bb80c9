' Shows a set of detail diagrams from an XML element two per grid row, places value boxes and
' read-only labels over each picture at scaled positions, and lists a node's tabular parameters in
' a second grid. Init must run before the form loads, because Load reads _node and AddModifyBox
' reads proItemArray. On load, DrawNodeEmf and LoadValue parse every node into nodeDataDic, and
' SetNodeNameData builds the overlays for the first row. Validated edits from boxes or table cells
' go into the in-memory node data and into modifyValueDic. OkBtn_Click writes those pending edits
' to the database, deleting the stored override when a value is blank. nodeDataDic, BoxPtDic,
' SelectNodeName and modifyValueDic are shared state that the event handlers read and rebuild.
Imports System.Drawing.Imaging
Imports CadLib
Imports DataStructureLib
Imports GraphicsMathLib
Imports RegexLib
Imports RebarEngine

Public Class NodeForm

    ''' <summary>
    ''' Stored property items for this class and these ids. Boxes compare against their "default"
    ''' attribute and tables against their "Paramsm" attribute, and values that differ are painted
    ''' red. It must be loaded before any overlay is built, because AddModifyBox calls Contains on
    ''' it.
    ''' </summary>
    Dim proItemArray As PropertyItemDataArray = Nothing
    ''' <summary>
    ''' Keyed by node Caption and filled by DrawNodeEmf. Dictionary.Add throws on a repeated
    ''' caption, so the dictionary has to be cleared before any rebuild, as RecoverBtn_Click does.
    ''' </summary>
    Public nodeDataDic As New Dictionary(Of String, NodeDataClass)
    ''' <summary>
    ''' Caption of the picture cell made current most recently. UpdateListNodeData and UpdateDataUn
    ''' write edits into this node, and the reselection loops use it to restore the current cell
    ''' after the grid is rebuilt.
    ''' </summary>
    Public SelectNodeName As String = Nothing
    ''' <summary>
    ''' Maps each value overlay's name (an upper-case indexName) to its x,y in the XML's design
    ''' coordinates, before any scaling. RefreshNewControl recreates it empty, AddModifyBox fills
    ''' it, and ResetBoxLocation reads it to reposition controls after a resize.
    ''' </summary>
    Private BoxPtDic As Dictionary(Of String, PointDouble)

    ''' <summary>
    ''' Element whose "node" descendants describe the pictures; it is set through Init.
    ''' </summary>
    Public _node As Xml.XmlElement = Nothing
    Public insId As Integer = 0
    Public pubId As Integer = 0
    Public _caption As String = Nothing
    Public _name As String = Nothing
    Dim _className As String = Nothing
    Dim PropertyType As EPropertyType
    Public _path As String = Nothing
    Public _imgPath As String = Nothing
    ''' <summary>
    ''' Folder that holds this class's pictures for this caption, built in Init. It is separate from
    ''' the public _imgPath, which ends up holding the last node's Image attribute.
    ''' </summary>
    Private imgpath As String = ""
    ''' <summary>
    ''' Pending edits keyed by upper-case indexName. A box edit stores its text, and a table edit
    ''' stores the whole table as "cell:cell;cell:cell". An empty value means revert to default, and
    ''' OkBtn_Click then deletes the stored override. LoadValue checks this dictionary first, so
    ''' pending edits survive a rebuild.
    ''' </summary>
    Dim modifyValueDic As New Dictionary(Of String, String)
    ''' <summary>
    ''' Last metafile loaded by AddImgList; the same instance is also referenced by that node's
    ''' NodeDataClass.
    ''' </summary>
    Public mtfile As Metafile = Nothing



    Public Sub Init(path As String, caption As String, name As String, className As String, nd As System.Xml.XmlElement, publicId As Integer, insId As Integer, Type As EPropertyType)
        _node = nd
        _name = name
        _path = path
        _caption = caption
        _className = className
        pubId = publicId
        Me.insId = insId
        PropertyType = Type
        ' The folder is SysPath, then fixed configuration segments, then the result of
        ' SqlRebarData.GetGJGF, then the class name with a fixed suffix, then the caption.
        ' DrawNodeEmf appends each node's image file name to it.
        imgpath = RebarEngine.PubModule.CalDoc.SysPath & "\GjConfig\节点设置\" & SqlRebarData.GetGJGF() & "\" & _className & "节点图\" & _caption
        '加载属性数据
        LoadNodeSetData(className, pubId, Me.insId)
    End Sub

    ''' <summary>
    ''' The query uses the pubId field, the layid argument and PropertyType, and its result replaces
    ''' proItemArray.
    ''' </summary>
    Public Sub LoadNodeSetData(ByRef className As String, insid As Integer, layid As Integer)
        proItemArray = RebarDbUtility.GetNodeSetPro(className, pubId, layid, PropertyType)
    End Sub

    ''' <summary>
    ''' Everything is built from _node, so Init must have been called. The wheel handler is attached
    ''' by hand here rather than through a Handles clause.
    ''' </summary>
    Private Sub NodeForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetNodeCalcData()
        AddHandler NodeStructureEmf.MouseWheel, AddressOf dataGridView1_MouseWheel
    End Sub

    ''' <summary>
    ''' Cells that lack either a value or a Tag leave SelectNodeName unchanged; the blank filler
    ''' cell of an odd last row has no Tag.
    ''' </summary>
    Private Sub NodeStructureEmf_CurrentCellChanged(sender As Object, e As EventArgs) Handles NodeStructureEmf.CurrentCellChanged
        If NodeStructureEmf.CurrentCell Is Nothing Then Return
        If NodeStructureEmf.CurrentCell.Value Is Nothing OrElse NodeStructureEmf.CurrentCell.Tag Is Nothing Then Return
        SelectNodeName = NodeStructureEmf.CurrentCell.Tag.ToString
    End Sub

    ''' <summary>
    ''' Entering a picture cell refills the table grid with that node's tabular parameters. A cell
    ''' without a Tag yields Nothing, which SetUnchangeable treats as no node and answers by
    ''' collapsing the table panel.
    ''' </summary>
    Private Sub NodeStructureEmf_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles NodeStructureEmf.CellEnter
        Dim cellNodeName As String = CType(NodeStructureEmf.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag, String)
        SetUnchangeable(cellNodeName)
    End Sub

    '重写鼠标滚轮事件  
    Private Sub dataGridView1_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' The cast relies on the grid raising MouseWheel with HandledMouseEventArgs. Setting
        ' Handled stops the grid's own wheel scrolling, and the arrow key that is sent moves the
        ' current cell by one row. Every row is as tall as the grid, so each notch moves by one
        ' full row of pictures.
        Dim hme As HandledMouseEventArgs
        hme = e
        hme.Handled = True
        If (e.Delta > 0) Then
            SendKeys.Send("{UP}")
        Else
            SendKeys.Send("{DOWN}")
        End If
    End Sub

    Private Sub NodeStructureEmf_Scroll(sender As Object, e As ScrollEventArgs) Handles NodeStructureEmf.Scroll
        ' e.NewValue is taken as the row index now in view. Because a row fills the grid's height,
        ' overlays are rebuilt for that row's two cells only.
        Dim index As Integer = e.NewValue
        Dim firstCol As DataGridViewCell = NodeStructureEmf.Rows(index).Cells(0)
        Dim secondCol As DataGridViewCell = NodeStructureEmf.Rows(index).Cells(1)
        RefreshNewControl()
        If firstCol.Tag IsNot Nothing Then
            AddNodeName(firstCol, 0)
            AddModifyBox(firstCol, 0)
        End If
        If secondCol.Tag IsNot Nothing Then
            AddNodeName(secondCol, 1)
            AddModifyBox(secondCol, 1)
        End If
    End Sub

    ''' <summary>
    ''' Controls are removed in a second pass because removing them while enumerating Controls would
    ''' change the collection under the loop. Child controls other than Label and TextBox stay.
    ''' BoxPtDic is reset so that AddModifyBox records points afresh.
    ''' </summary>
    Private Sub RefreshNewControl()
        BoxPtDic = New Dictionary(Of String, PointDouble)
        Dim removeCtrlList As New List(Of Control)
        For Each ctrl As Control In NodeStructureEmf.Controls
            If TypeOf ctrl Is Label OrElse TypeOf ctrl Is TextBox Then
                removeCtrlList.Add(ctrl)
            End If
        Next
        For Each ctrl As Control In removeCtrlList
            NodeStructureEmf.Controls.Remove(ctrl)
        Next
    End Sub


    ''' <summary>
    ''' Full first build: clear the grid, parse the nodes and assign their pictures, build overlays
    ''' for row 0, then make current the cell whose Tag equals SelectNodeName.
    ''' </summary>
    Private Sub SetNodeCalcData()
        NodeStructureEmf.Rows.Clear()
        ' Drops any overlay controls left over from an earlier build.
        NodeStructureEmf.Controls.Clear()
        '添加图片
        DrawNodeEmf()
        Dim rowIndex As Integer = 0
        '设置节点部件名称
        SetNodeNameData(rowIndex)

        ' If several cells match, the last one visited becomes current.
        For row As Integer = 0 To NodeStructureEmf.Rows.Count - 1
            For col As Integer = 0 To NodeStructureEmf.Columns.Count - 1
                If CStr(NodeStructureEmf.Rows(row).Cells(col).Tag) = SelectNodeName Then NodeStructureEmf.CurrentCell = NodeStructureEmf.Rows(row).Cells(col)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the rows and adds entries to nodeDataDic without clearing it first, so a second
    ''' call without clearing throws on the first repeated caption.
    ''' </summary>
    Private Sub DrawNodeEmf()
        NodeStructureEmf.Rows.Clear()
        '0 节点数 
        Dim nodeNodeList As Xml.XmlNodeList = _node.GetElementsByTagName("node") '节点
        ' Two pictures per row, so 5 nodes give 5 / 2 = 2.5, rounded up to 3 rows, and the last
        ' row holds one picture. GetElementsByTagName matches "node" elements at any depth below
        ' _node.
        Dim rowNum As Integer = Math.Ceiling(nodeNodeList.Count / 2)
        NodeStructureEmf.Rows.Add(rowNum)
        Dim nodeNameList As New List(Of String)
        Dim emfFilelist As New List(Of Metafile)
        Dim emfExplanationlist As New List(Of String)
        Dim unMofidyDicList As New List(Of Dictionary(Of String, List(Of TableGridClass)))
        Dim modifyDicList As New List(Of Dictionary(Of String, List(Of CoorDinate)))

        ' Stored overrides for this class and these ids. LoadValue reads element 2 of the string
        ' array stored under each upper-case indexName.
        Dim dbProperCol As Collection = SqlRebarData.GetNodeProperCol(_className, pubId, insId, PropertyType, False, Nothing, Nothing, Nothing)
        '取数据
        '循环取每个节点
        For e As Integer = 0 To nodeNodeList.Count - 1
            Dim element As Xml.XmlElement = nodeNodeList.Item(e)
            ' modify holds table rows and unModify holds coordinates; they go to LoadValue's
            ' parameters of those types, and then into Unchangeable and Revisable respectively.
            Dim modify As New Dictionary(Of String, List(Of TableGridClass))
            Dim unModify As New Dictionary(Of String, List(Of CoorDinate))
            nodeNameList.Add(element.GetAttribute("Caption"))
            emfExplanationlist.Add(element.GetAttribute("explain"))
            LoadValue(dbProperCol, element, unModify, modify)
            '添加图片文件
            _imgPath = element.GetAttribute("Image")
            ' ".dwg" becomes ".dxf" here and ".dxf" becomes ".emf" in AddImgList, so an Image of
            ' "A.dwg" loads "A.emf" from imgpath.
            _imgPath = _imgPath.Replace(".dwg", ".dxf")
            AddImgList(imgpath & "\" & _imgPath, emfFilelist)

            unMofidyDicList.Add(modify)
            modifyDicList.Add(unModify)
        Next

        ' Row r takes names 2r and 2r+1. With an odd count the last row's second cell gets no Tag,
        ' and later code uses that to skip the cell.
        For row As Integer = 0 To rowNum - 1
            NodeStructureEmf.Rows(row).Cells(0).Tag = nodeNameList(row * 2)
            If nodeNameList.Count Mod 2 <> 0 And row = rowNum - 1 Then Continue For
            NodeStructureEmf.Rows(row).Cells(1).Tag = nodeNameList(row * 2 + 1)
        Next
        '包含所有节点信息的类集合
        For i As Integer = 0 To nodeNameList.Count - 1
            Dim nodeDate As New NodeDataClass
            nodeDate.NodeName = nodeNameList(i)
            nodeDate.EmfPic = emfFilelist(i)
            nodeDate.Explanation = emfExplanationlist(i)
            nodeDate.Revisable = modifyDicList(i)
            nodeDate.Unchangeable = unMofidyDicList(i)
            ' A caption that appears twice in the XML makes Add throw here.
            nodeDataDic.Add(nodeNameList(i), nodeDate)
        Next
        For i As Integer = 0 To rowNum - 1
            SetNodeEmfData(i)
        Next
    End Sub

    ''' <summary>
    ''' Resolves each attribute's value in order: a pending edit first, then the stored override,
    ''' then Paramsm, then default. Attributes with a non-blank Paramsm become table rows; the rest
    ''' become positioned boxes if they have x and y. The parameters are ByRef, but only the
    ''' dictionaries passed in are added to.
    ''' </summary>
    Private Sub LoadValue(dbProperCol As Collection, node As Xml.XmlElement, ByRef modify As Dictionary(Of String, List(Of CoorDinate)), ByRef unmodify As Dictionary(Of String, List(Of TableGridClass)))
        Dim childNodelist As Xml.XmlNodeList = node.GetElementsByTagName("attribute")
        Dim tableGridList As New List(Of TableGridClass)
        Dim coorlist As New List(Of CoorDinate)
        For o As Integer = 0 To childNodelist.Count - 1
            Dim childnode As Xml.XmlElement = childNodelist.Item(o)
            ' For example, _name "BEAM", node Name "End" and attribute "Len" give "BEAM_END_LEN".
            ' The same key is used in modifyValueDic, the stored collection, proItemArray and
            ' control names.
            Dim indexName As String = (_name & "_" & node.GetAttribute("Name") & "_" & childnode.GetAttribute("Name")).ToUpper
            Dim defaultValue As String = childnode.GetAttribute("default")
            Dim paramsymValue As String = ""
            If childnode.HasAttribute("Paramsm") Then paramsymValue = childnode.GetAttribute("Paramsm")
            Dim isParamsymExit As Boolean = False
            If Not String.IsNullOrWhiteSpace(paramsymValue) Then isParamsymExit = True
            Dim attrValue As String = ""
            ' A pending edit wins. An empty pending edit, which is what RecoverBtn_Click writes,
            ' falls back to Paramsm, or to default when Paramsm is blank.
            If modifyValueDic.ContainsKey(indexName) Then

                Dim tempValue As String = modifyValueDic.Item(indexName)
                If String.IsNullOrWhiteSpace(tempValue) Then
                    If isParamsymExit Then
                        tempValue = paramsymValue
                    Else
                        tempValue = defaultValue
                    End If
                End If
                attrValue = tempValue
            Else
                '表中存在
                If dbProperCol IsNot Nothing AndAlso dbProperCol.Contains(indexName) Then
                    Dim tempStr() As String = Nothing
                    tempStr = CType(dbProperCol.Item(indexName), String())
                    ' The stored override is read as element 2 of the string array found under
                    ' indexName.
                    attrValue = tempStr(2)
                Else
                    If isParamsymExit Then
                        attrValue = childnode.GetAttribute("Paramsm")
                    Else
                        attrValue = childnode.GetAttribute("default")
                    End If
                End If
            End If
            Dim hint As String = childnode.GetAttribute("hint") '提示
            Dim method As String = childnode.GetAttribute("method") '验证方式
            Dim explain As String = childnode.GetAttribute("explain") '说明
            Dim flag As String = childnode.GetAttribute("flag") '前后标记
            Dim isUpdate As String = childnode.GetAttribute("Describe") '描述
            Dim isEdit As Boolean = True
            Dim isEditStr As String = childnode.GetAttribute("IsUpdate")
            Dim isEditSign As String = childnode.GetAttribute("isEdit")
            ' Either attribute can lock a box, and AddModifyBox shows locked values as labels
            ' rather than text boxes.
            If isEditStr = "false" OrElse isEditSign = "no" Then isEdit = False
            If isParamsymExit Then
                '获取多行多列的表格的值
                Dim rowValueArr() As String = attrValue.Split(";")
                Dim columnNames As String = childnode.GetAttribute("ColumnName")
                '将对象放入list1中
                For e As Integer = 0 To rowValueArr.Length - 1
                    Dim tempStr() As String = rowValueArr(e).Split(":")
                    If tempStr.Length < 2 Then Continue For
                    ' Five "&" parts that UnChangedGrv_CellEndEdit reads back by position: 0 hint,
                    ' 1 method, 2 Describe (used for the error message), 3 flag, 4 indexName.
                    Dim verifyCondition As String = hint & "&" & method & "&" & isUpdate & "&" & flag & "&" & indexName
                    Dim tableGrid As New TableGridClass With {
                        .indexName = indexName,
                        .columnNameArr = columnNames.Split(";"),
                        .rowValueArr = tempStr,
                        .verifyCondition = verifyCondition
                    }
                    '添加到list中
                    tableGridList.Add(tableGrid)
                Next
            Else
                '获取xy坐标
                Dim xValue As String = ""
                Dim yValue As String = ""
                If childnode.HasAttribute("x") Then
                    xValue = childnode.GetAttribute("x")
                    yValue = childnode.GetAttribute("y")
                End If
                ' Attributes missing x or y get no box. CInt below throws if x or y is not
                ' numeric.
                If String.IsNullOrWhiteSpace(xValue) Or String.IsNullOrWhiteSpace(yValue) Then Continue For
                '将对象放出Coordinatelist中
                Dim verifyCondition As String = hint & "&" & method & "&" & explain & "&" & flag
                Dim cooinate As New CoorDinate With {
                    .abscissa = CInt(xValue),
                    .ordinate = CInt(yValue),
                    .verifyCondition = verifyCondition,
                    .defaultValue = attrValue,
                    .name = indexName,
                    .isEdit = isEdit
                }
                '将对象放到list2中
                coorlist.Add(cooinate)
            End If
        Next
        ' Each call adds one key, the node's Caption, to each dictionary. RecoverBtn_Click looks
        ' the lists up under that same caption.
        modify.Add(node.GetAttribute("Caption"), coorlist)
        unmodify.Add(node.GetAttribute("Caption"), tableGridList)
    End Sub

    ''' <summary>
    ''' Matches nodes to this row's cell Tags by name and puts their metafiles into the cells.
    ''' cellWidth and cellHeight only size the blank filler bitmap.
    ''' </summary>
    Private Sub SetNodeEmfData(rowIndex As Integer)
        Dim node1Name As String = CType(NodeStructureEmf.Rows(rowIndex).Cells(0).Tag, String)
        Dim node2Name As String = CType(NodeStructureEmf.Rows(rowIndex).Cells(1).Tag, String)
        Dim cellWidth As Integer = 410
        Dim cellHeight As Integer = 350
        ' Also sets the row height to the grid height.
        GetDataGridCellSize(rowIndex, cellWidth, cellHeight)

        '根据儿子集合处理
        For Each nodedate As KeyValuePair(Of String, NodeDataClass) In nodeDataDic
            Dim observeNodeDate As NodeDataClass = nodedate.Value
            If observeNodeDate.NodeName = node1Name Then
                NodeStructureEmf.Rows(rowIndex).Cells(0).Value = observeNodeDate.EmfPic
            ElseIf observeNodeDate.NodeName = node2Name Then
                NodeStructureEmf.Rows(rowIndex).Cells(1).Value = observeNodeDate.EmfPic
            End If
        Next

        ' With an odd count, the last row's second cell gets a blank bitmap. It has no Tag, so
        ' overlay code skips it, and CellPainting, which draws only metafiles, paints just its
        ' border. The line runs on every row but always targets the last row.
        If nodeDataDic.Count Mod 2 = 1 Then NodeStructureEmf.Rows(NodeStructureEmf.RowCount - 1).Cells(1).Value = New Bitmap(cellWidth, cellHeight)
    End Sub

    ''' <summary>
    ''' Adds Nothing when the extension is not emf, so the list index still matches the node index.
    ''' The Metafile constructor loads from disk, so a missing file makes it throw.
    ''' </summary>
    Private Sub AddImgList(filePath As String, emflist As List(Of Metafile))
        If filePath Is Nothing Then Return
        filePath = filePath.Replace(".dxf", ".emf")
        ' Takes the three characters after the last dot, so "x.emf" gives "emf".
        Dim ext As String = filePath.Substring(filePath.LastIndexOf("."c) + 1, 3)
        If ext.Equals("emf") Then
            mtfile = New Metafile(filePath)
            emflist.Add(mtfile)
        Else
            mtfile = Nothing
            emflist.Add(mtfile)
        End If
    End Sub
    ''' <summary>
    ''' Both callers pass 0, so overlays are built for the first row at load and after recovery;
    ''' NodeStructureEmf_Scroll builds them for other rows.
    ''' </summary>
    Private Sub SetNodeNameData(rowIndex As Integer)
        Dim firstCol As DataGridViewCell = NodeStructureEmf.Rows(rowIndex).Cells(0)
        Dim secondCol As DataGridViewCell = NodeStructureEmf.Rows(rowIndex).Cells(1)
        RefreshNewControl()
        AddNodeName(firstCol, 0)
        AddNodeName(secondCol, 1)
        AddModifyBox(firstCol, 0)
        AddModifyBox(secondCol, 1)
    End Sub

    ''' <summary>
    ''' Caption label placed under a picture. Cells without a Tag or a Value are skipped, which
    ''' covers the filler bitmap and nodes whose picture was not an emf.
    ''' </summary>
    Private Sub AddNodeName(dgvCell As DataGridViewCell, cellIndex As Integer)
        If dgvCell.Tag Is Nothing OrElse dgvCell.Value Is Nothing Then Return
        Dim cellNodeName As String = CType(dgvCell.Tag, String)
        Dim nodePic As Metafile = CType(dgvCell.Value, Metafile)
        Dim sca As Double = GetSizeScale(dgvCell.Size, nodePic)
        ' Worked font size: a metafile 800 wide gives 20*800/400 = 40 in GetTextSize, and with a
        ' cell scale of 2 the result is 20 points.
        Dim newSize As Integer = CalcTextSize(GetTextSize(20, nodePic), sca)
        Dim label As New Label()
        label.AutoSize = True
        label.Font = New Font("宋体", newSize, FontStyle.Underline, GraphicsUnit.Point, CByte(134))
        label.ForeColor = Color.White
        label.Name = "Label2"
        label.Size = New Size(56, newSize)
        label.TabIndex = 16
        label.Text = cellNodeName
        label.BackColor = Color.Black
        '保存行号和列号
        label.Tag = cellIndex
        Dim labelLocation As New Point
        '添加到指定位置
        If cellIndex = 0 Then
            ' Positions are in grid coordinates taken from column 0 and row 0. Every row is
            ' grid-tall and only one is in view, so Rows(0).Height stands in for the visible row.
            ' The label ends at the column's centre, two label heights plus half the font size
            ' above the bottom edge.
            labelLocation = New Point((NodeStructureEmf.Columns(0).Width / 2) - label.Width, NodeStructureEmf.Rows(0).Height - (2 * label.Height) - 0.5 * newSize)
        Else
            labelLocation = New Point((NodeStructureEmf.Columns(0).Width / 2) + NodeStructureEmf.Columns(0).Width - label.Width, NodeStructureEmf.Rows(0).Height - (2 * label.Height) - 0.5 * newSize)
        End If
        label.Location = labelLocation
        NodeStructureEmf.Controls.Add(label)
    End Sub

    ''' <summary>
    ''' Builds one overlay per coordinate in the node's Revisable lists: a TextBox when the
    ''' coordinate is editable, otherwise a Label. Each is positioned with the same scale and
    ''' centring that CellPainting uses for the picture.
    ''' </summary>
    Private Sub AddModifyBox(dgvCell As DataGridViewCell, cellIndex As Integer)
        If dgvCell.Tag Is Nothing OrElse dgvCell.Value Is Nothing Then Return
        Dim cellNodeName As String = CType(dgvCell.Tag, String)
        If String.IsNullOrWhiteSpace(cellNodeName) Then Return
        Dim nodePic As Metafile = CType(dgvCell.Value, Metafile)
        Dim sca As Double = GetSizeScale(dgvCell.Size, nodePic)
        ' Base size 14 for values, against 20 for the caption label.
        Dim newSize As Integer = CalcTextSize(GetTextSize(14, nodePic), sca)
        Dim boxFont As Font = New Font("仿宋", newSize)
        Dim nodeDate As NodeDataClass = Nothing
        nodeDataDic.TryGetValue(cellNodeName, nodeDate)
        '添加可修改文本框
        If nodeDate Is Nothing Then Return
        Dim modifyCoorDic = nodeDate.Revisable
        For Each indexName As String In modifyCoorDic.Keys
            For coorIndex As Integer = 0 To modifyCoorDic.Item(indexName).Count - 1
                Dim coor As CoorDinate = modifyCoorDic.Item(indexName).Item(coorIndex)
                ' Locked values become Labels whose Tag is the plain column index, unlike the
                ' "$"-joined Tag on TextBoxes. ResetBoxLocation depends on that difference.
                If Not coor.isEdit Then
                    Dim label As Label = New Label()
                    label.ForeColor = Color.FromArgb(255, 255, 255)
                    label.Font = boxFont
                    label.Text = coor.defaultValue
                    label.Tag = cellIndex
                    label.Name = coor.name
                    label.Width = MeasureTextSize(label.Text, label.Font).Width * 1.1
                    label.BorderStyle = System.Windows.Forms.BorderStyle.None
                    label.BackColor = SystemColors.MenuText
                    label.TextAlign = ContentAlignment.TopCenter
                    label.Height = MeasureTextSize(label.Text, label.Font).Height
                    Dim pt As New PointDouble(coor.abscissa, coor.ordinate)
                    ' Only the first point registered under a name is kept.
                    If Not BoxPtDic.ContainsKey(coor.name) Then BoxPtDic.Add(coor.name, pt)
                    ' GetCaptionPt returns a point relative to column 0. The control is placed 20
                    ' px left of it and one control height above it, and the second column is
                    ' shifted right by one column width.
                    Dim showPt As Point = GetCaptionPt(coor.abscissa, coor.ordinate, sca, nodePic)
                    '添加到指定位置
                    If cellIndex = 0 Then
                        label.Location = New Point(showPt.X - 20, showPt.Y - (label.Height))
                    Else
                        label.Location = New Point((showPt.X + NodeStructureEmf.Columns(0).Width - 20), showPt.Y - (label.Height))
                    End If
                    '添加到控件中
                    NodeStructureEmf.Controls.Add(label)
                Else
                    Dim textBox As New TextBox
                    textBox.Font = boxFont
                    textBox.Text = coor.defaultValue
                    ' Tag format is "verify$cellIndex$coorIndex", for example "h&m&e&f$1$3".
                    ' LostFocus reads segment 0, GotFocus reads the second-to-last segment, and
                    ' ResetBoxLocation and ProcessCmdKey read segments 1 and 2.
                    textBox.Tag = String.Concat(coor.verifyCondition, "$", cellIndex, "$", coorIndex)
                    textBox.Name = coor.name
                    textBox.ForeColor = Color.Green
                    textBox.Width = MeasureTextSize(textBox.Text, textBox.Font).Width * 1.1
                    textBox.BorderStyle = System.Windows.Forms.BorderStyle.None
                    textBox.BackColor = SystemColors.MenuText
                    textBox.TextAlign = HorizontalAlignment.Center
                    textBox.Height = MeasureTextSize(textBox.Text, textBox.Font).Height
                    textBox.AcceptsReturn = False
                    ' Text starts red when it differs from the stored default. This comparison is
                    ' case-sensitive, while TextBox1_LostFocus compares ignoring case.
                    If proItemArray.Contains(coor.name) Then
                        Dim oldItemProData As PropertyItemData = Nothing
                        oldItemProData = proItemArray.Item(coor.name)
                        '修改的值与旧的值不相等，则显示红色
                        Dim oldValue As String = oldItemProData.Node.GetAttribute("default")
                        If (coor.defaultValue <> oldValue) Then
                            textBox.ForeColor = Color.Red
                        Else
                            textBox.ForeColor = Color.Green
                        End If
                    End If

                    Dim pt As New PointDouble(coor.abscissa, coor.ordinate)
                    If Not BoxPtDic.ContainsKey(coor.name) Then BoxPtDic.Add(coor.name, pt)
                    Dim showPt As Point = GetCaptionPt(coor.abscissa, coor.ordinate, sca, nodePic)
                    '添加到指定位置
                    If cellIndex = 0 Then
                        textBox.Location = New Point(showPt.X - 20, showPt.Y - (textBox.Height))
                    Else
                        textBox.Location = New Point(showPt.X + NodeStructureEmf.Columns(0).Width - 20, showPt.Y - (textBox.Height))
                    End If

                    ' LostFocus validates and commits, GotFocus syncs the current cell, MouseUp
                    ' and Enter handle selection, and TextChanged resizes the box.
                    AddHandler textBox.LostFocus, AddressOf TextBox1_LostFocus
                    AddHandler textBox.MouseUp, AddressOf TextBox1_MouseUp
                    AddHandler textBox.GotFocus, AddressOf TextBox1_GotFocus
                    AddHandler textBox.TextChanged, AddressOf TextBox1_ValueChange
                    AddHandler textBox.Enter, AddressOf TextBox1_Enter

                    '添加到控件中
                    NodeStructureEmf.Controls.Add(textBox)
                End If
            Next
        Next


    End Sub

    ''' <summary>
    ''' Makes row rowIndex as tall as the grid, so one row of pictures fills the view. width
    ''' receives column 0's width and height receives the grid height. A first-row call that finds
    ''' column 0 exactly 100 wide sets every column to 405 and reports 405.
    ''' </summary>
    Private Sub GetDataGridCellSize(rowIndex As Integer, ByRef width As Integer, ByRef height As Integer)
        Dim dataGridWidth As Integer = 410
        Dim dataGridHeight As Integer = 350

        dataGridWidth = NodeStructureEmf.Size.Width
        dataGridHeight = NodeStructureEmf.Size.Height
        width = NodeStructureEmf.Columns(0).Width
        height = dataGridHeight
        NodeStructureEmf.Rows(rowIndex).Height = NodeStructureEmf.Size.Height
        If rowIndex = 0 AndAlso NodeStructureEmf.Columns(0).Width = 100 Then
            width = 405
            For i = 0 To NodeStructureEmf.Columns.Count - 1
                NodeStructureEmf.Columns(i).Width = width
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the larger of picture/cell for width and height, so dividing by it fits the picture
    ''' inside the cell while keeping its proportions. An 800x600 picture in a 400x400 cell gives 2
    ''' and 1.5, so the scale is 2 and the picture is drawn at 400x300. A missing picture gives 1.
    ''' </summary>
    Private Function GetSizeScale(oriSize As Size, mtfile As Metafile) As Double
        If mtfile Is Nothing Then Return 1
        Dim PW As Double = oriSize.Width
        Dim PH As Double = oriSize.Height
        Dim PW2 As Double = mtfile.Width / PW
        Dim PH2 As Double = mtfile.Height / PH
        Dim result As Double = 1
        If PW2 > PH2 Then
            result = PW2
        Else
            result = PH2
        End If
        Return result
    End Function

    ''' <summary>
    ''' Scales a base size by picture width over 400; base 20 at width 1200 gives 60. A Nothing
    ''' metafile throws here.
    ''' </summary>
    Private Function GetTextSize(oTextSize As Integer, mtfile As Metafile) As Integer
        Dim PW As Double = mtfile.Width / 400
        Return oTextSize * PW
    End Function

    '根据图片缩放比例计算label字体大小
    Public Function CalcTextSize(oriSize As Integer, scale As Double) As Integer
        ' The Double quotient is converted to Integer with banker's rounding, so 21 / 2 = 10.5
        ' becomes 10.
        Dim result As Integer = oriSize / scale
        Return result

    End Function

    '根据原始图片比例缩放计算标注框的位置
    Private Function GetCaptionPt(x As Integer, y As Integer, bl As Double, metaFile As Metafile) As Point
        ' Coordinates are in a 400-wide design space. They are first stretched to metafile units,
        ' then divided by the cell scale, then shifted by the centring offset that CellPainting
        ' also uses. Example: metafile 800x600 in a 400x400 cell with x=100, y=100 gives 200,200,
        ' then 100,100, then offsets 0 and (400-300)/2 = 50, so the result is (100,150).
        Dim PW As Double = metaFile.Width / 400
        x = x * PW
        y = y * PW
        Dim CW As Double = NodeStructureEmf.Columns(0).Width
        Dim CH As Double = NodeStructureEmf.Rows(0).Height
        Dim miw As Double = CInt(metaFile.Width / bl)
        Dim mih As Double = CInt(metaFile.Height / bl)
        Dim pt As New Point(CInt(x / bl) + CInt((CW - miw) / 2), CInt(y / bl) + CInt((CH - mih) / 2))
        Return pt
    End Function

    ''' <summary>
    ''' Every row height follows the new grid height. The literals 0,0 are passed to ByRef
    ''' parameters, so the sizes written back are discarded. After that the overlays are refitted.
    ''' </summary>
    Private Sub NodeStructureEmf_SizeChanged(sender As Object, e As EventArgs) Handles NodeStructureEmf.SizeChanged
        Dim rowColnum As Integer = NodeStructureEmf.RowCount
        If rowColnum = 0 Then Return

        For i = 0 To rowColnum - 1
            GetDataGridCellSize(i, 0, 0)
        Next
        ResetBoxLocation()
    End Sub


    ''' <summary>
    ''' Refits the existing overlays to the current row's cells: new font size, new size and new
    ''' location. TextBoxes and value labels are placed from their BoxPtDic points, and caption
    ''' labels return to their spot below the picture.
    ''' </summary>
    Private Sub ResetBoxLocation()
        If NodeStructureEmf.CurrentRow Is Nothing Then Return
        Dim selectedRowIndex As Integer = NodeStructureEmf.CurrentRow.Index
        For Each ctrl In NodeStructureEmf.Controls
            If TypeOf ctrl Is TextBox Then
                Dim box As TextBox = CType(ctrl, TextBox)
                Dim pt As New PointDouble
                ' Unscaled design point recorded for this box by AddModifyBox.
                BoxPtDic.TryGetValue(box.Name, pt)
                If ComponentMath.IsPtDblNothing(pt) Then Continue For
                ' Segment 1 of the "$"-joined Tag is the picture column.
                Dim cellIndex() As String = box.Tag.ToString.Split("$")
                Dim cellIndex2 As Integer = cellIndex(1)
                Dim firstCol As DataGridViewCell = NodeStructureEmf.Rows(selectedRowIndex).Cells(cellIndex2)
                Dim nodePic As Metafile = CType(firstCol.Value, Metafile)
                Dim sca As Double = GetSizeScale(firstCol.Size, nodePic)
                Dim newSize As Integer = CalcTextSize(GetTextSize(14, nodePic), sca)
                '修改显示效果
                box.Font = New Font("仿宋", newSize)
                ' Refits with width factor 1.05, against 1.1 when the control was created.
                box.Width = MeasureTextSize(box.Text, box.Font).Width * 1.05
                box.Height = MeasureTextSize(box.Text, box.Font).Height
                Dim showPt As Point = GetCaptionPt(pt.X, pt.Y, sca, nodePic)
                If cellIndex2 = 0 Then
                    box.Location = New Point(showPt.X - 20, showPt.Y - (box.Height))
                Else
                    box.Location = New Point(showPt.X + NodeStructureEmf.Columns(0).Width - 20, showPt.Y - (box.Height))
                End If

            ElseIf TypeOf ctrl Is Label Then
                Dim label As Label = CType(ctrl, Label)
                ' Labels carry their integer column index in Tag, set by AddNodeName and
                ' AddModifyBox.
                Dim cellIndex2 As Integer = label.Tag
                Dim firstCol As DataGridViewCell = NodeStructureEmf.Rows(selectedRowIndex).Cells(cellIndex2)
                Dim nodePic As Metafile = CType(firstCol.Value, Metafile)
                Dim sca As Double = GetSizeScale(firstCol.Size, nodePic)
                ' Value labels are registered in BoxPtDic under their upper-case indexName.
                ' Caption labels are named "Label2", which contains lower-case letters and so
                ' cannot match any indexName, so membership tells the two kinds apart.
                Dim isValueLabel As Boolean = BoxPtDic.ContainsKey(label.Name)
                Dim newSize As Integer = CalcTextSize(GetTextSize(If(isValueLabel, 14, 20), nodePic), sca)
                '修改显示效果
                If isValueLabel Then
                    label.Font = New Font("仿宋", newSize)
                Else
                    label.Font = New Font("宋体", newSize, FontStyle.Underline, GraphicsUnit.Point, CByte(134))
                End If
                label.Width = MeasureTextSize(label.Text, label.Font).Width * 1.05
                label.Height = MeasureTextSize(label.Text, label.Font).Height
                If BoxPtDic.ContainsKey(label.Name) Then
                    Dim pt As PointDouble = BoxPtDic.Item(label.Name)
                    Dim showPt As Point = GetCaptionPt(pt.X, pt.Y, sca, nodePic)
                    If cellIndex2 = 0 Then
                        label.Location = New Point(showPt.X - 20, showPt.Y - (label.Height))
                    Else
                        label.Location = New Point((showPt.X + NodeStructureEmf.Columns(0).Width - 20), showPt.Y - (label.Height))
                    End If
                Else
                    If cellIndex2 = 0 Then
                        label.Location = New Point((NodeStructureEmf.Columns(0).Width / 2) - label.Width, NodeStructureEmf.Rows(0).Height - (2 * label.Height) - 0.5 * newSize)
                    Else
                        label.Location = New Point((NodeStructureEmf.Columns(0).Width / 2) + NodeStructureEmf.Columns(0).Width - label.Width, NodeStructureEmf.Rows(0).Height - (2 * label.Height) - 0.5 * newSize)
                    End If
                End If


            End If
        Next

    End Sub
    ''' <summary>
    ''' Draws both pictures of a row scaled and centred on black, then a 5 px frame that shows
    ''' selection. Handled is set so the grid does not paint over the drawing.
    ''' </summary>
    Private Sub NodeStructureEmf_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles NodeStructureEmf.CellPainting
        ' The header row is skipped, and cells with no value fall back to default painting.
        If e.RowIndex = -1 Then Return
        If e.Value Is Nothing Then Return
        '获得单元格大小
        Dim rect As Rectangle = e.CellBounds
        Dim newcellsize As Size = New Size(rect.Width, rect.Height)
        '获得图片
        Dim drawingObj As Object = Nothing
        ' Column 0 paints both of the row's pictures, drawing the second one offset by one cell
        ' width, which assumes equal column widths. Painting column 1 draws only its frame.
        If e.ColumnIndex = 0 Then
            ' Fills the paint area black before the pictures are drawn.
            e.Graphics.Clear(Color.Black)
            '清空原单元格图片及内容
            drawingObj = CType(sender, DataGridView).Rows(e.RowIndex).Cells(0).Value
            If drawingObj IsNot Nothing AndAlso TypeOf drawingObj Is Metafile Then
                Dim mtfile As Metafile = CType(drawingObj, Metafile)
                Dim sca As Double = GetSizeScale(newcellsize, mtfile)
                ' Centring example: an 800x600 picture in a 400x400 cell has scale 2 and draws at
                ' 400x300, offset 0 horizontally and 50 vertically. GetCaptionPt applies the same
                ' offsets, so overlays line up with the drawing.
                Dim xpt As Integer = e.CellBounds.Left + CInt((rect.Width - CInt(mtfile.Width / sca)) / 2)
                Dim ypt As Integer = e.CellBounds.Top + CInt((rect.Height - CInt(mtfile.Height / sca)) / 2)
                Dim newRect As Rectangle = New Rectangle(xpt, ypt, mtfile.Width / sca, mtfile.Height / sca)
                e.Graphics.DrawImage(mtfile, newRect)
            End If
            drawingObj = CType(sender, DataGridView).Rows(e.RowIndex).Cells(1).Value
            If drawingObj IsNot Nothing AndAlso TypeOf drawingObj Is Metafile Then
                Dim mtfile As Metafile = CType(drawingObj, Metafile)
                Dim sca As Double = GetSizeScale(newcellsize, mtfile)
                Dim xpt As Integer = e.CellBounds.Left + rect.Width + CInt((rect.Width - CInt(mtfile.Width / sca)) / 2)
                Dim ypt As Integer = e.CellBounds.Top + CInt((rect.Height - CInt(mtfile.Height / sca)) / 2)
                Dim newRect As Rectangle = New Rectangle(xpt, ypt, mtfile.Width / sca, mtfile.Height / sca)
                e.Graphics.DrawImage(mtfile, newRect)
            End If
        End If
        '重画单元格边框
        Dim rect2 As New Rectangle(e.CellBounds.Left, e.CellBounds.Top, rect.Width, rect.Height)
        ' The rectangle is shrunk by 5 so that the right and bottom strokes of the 5 px pen fall
        ' inside the cell.
        rect2.Width = rect2.Width - 5
        rect2.Height = rect2.Height - 5
        Dim pen As Pen = Nothing
        ' A selected cell gets a frame in the highlight colour, and that frame is how the chosen
        ' picture is marked.
        If NodeStructureEmf.Rows(e.RowIndex).Cells(e.ColumnIndex).Selected Then
            pen = New Pen(SystemColors.Highlight, 5)
        Else
            pen = New Pen(Color.White, 5)
        End If

        e.Graphics.DrawRectangle(pen, rect2)
        pen.Dispose()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Replace semantics: the latest value stored for a key wins.
    ''' </summary>
    Private Sub UpdateModifyValueDic(value As String, key As String)
        If modifyValueDic.ContainsKey(key) Then
            modifyValueDic.Remove(key)
        End If
        modifyValueDic.Add(key, value)
    End Sub

    Private Sub TextBox1_Enter(sender As Object, e As EventArgs)
        Dim box As TextBox = CType(sender, TextBox)
        ' BeginInvoke defers SelectAll until the current focus handling has finished.
        Me.BeginInvoke(New Action(AddressOf box.SelectAll))
    End Sub
    ''' <summary>
    ''' Keeps the box as wide as its text. Empty text measures 0 wide, and the 20 px minimum keeps
    ''' the box visible. Refresh repaints the grid behind the resized box.
    ''' </summary>
    Private Sub TextBox1_ValueChange(sender As Object, e As EventArgs)
        Dim box As TextBox = CType(sender, TextBox)
        Dim newWidth As Integer = MeasureTextSize(box.Text, box.Font).Width
        If newWidth = 0 Then
            box.Width = 20
        Else
            box.Width = newWidth
        End If
        NodeStructureEmf.Refresh()
    End Sub

    ''' <summary>
    ''' Measures with a Graphics made from the form, disposed after each call.
    ''' </summary>
    Private Function MeasureTextSize(text As String, textFont As Font) As Size
        Using g As Graphics = Me.CreateGraphics()
            Return g.MeasureString(text, textFont).ToSize()
        End Using
    End Function

    ''' <summary>
    ''' Box text captured on focus; TextBox1_LostFocus puts it back when validation fails.
    ''' </summary>
    Dim Updating As String = ""
    ''' <summary>
    ''' Making the box's column current fires CurrentCellChanged and CellEnter, so SelectNodeName
    ''' and the table grid switch to this box's node before any edit is saved.
    ''' </summary>
    Private Sub TextBox1_GotFocus(sender As Object, e As EventArgs)
        Dim box As TextBox = CType(sender, TextBox)
        Dim tagValue As String() = box.Tag.ToString.Split("$")
        ' The second-to-last "$" segment of the Tag is the picture column.
        If CInt(tagValue(tagValue.Length - 2)) = 0 Then
            Dim oldCurrentCell As DataGridViewCell = NodeStructureEmf.CurrentCell
            NodeStructureEmf.CurrentCell = NodeStructureEmf.Rows(oldCurrentCell.RowIndex).Cells(0)
        Else
            Dim oldCurrentCell As DataGridViewCell = NodeStructureEmf.CurrentCell
            NodeStructureEmf.CurrentCell = NodeStructureEmf.Rows(oldCurrentCell.RowIndex).Cells(1)
        End If
        Updating = box.Text
    End Sub
    ''' <summary>
    ''' Counts mouse-ups since the box last lost focus; only the first one selects all the text.
    ''' </summary>
    Dim Selectnum As Integer = 0
    Private Sub TextBox1_LostFocus(sender As Object, e As EventArgs)
        Selectnum = 0
        Dim box As TextBox = CType(sender, TextBox)
        ' Black resets the white editing background set by TextBox1_MouseUp.
        box.BackColor = Color.Black
        Dim value As String = box.Text
        Dim tagValue As String() = box.Tag.ToString.Split("$")
        Dim verifyExpress As String = tagValue(0)
        Dim key As String = box.Name
        Dim tempKey() As String = key.Split("_")
        ' Last "_" segment of the name, so "BEAM_END_LEN" gives "LEN", which NodeVerify receives
        ' along with the class name.
        Dim tempKey2 As String = tempKey(tempKey.Length - 1)
        Dim errorMsg As String = ""
        ' A failed check restores the text from focus time and records no pending edit.
        If Not RegexClass.NodeVerify(value, verifyExpress, _className, tempKey2, errorMsg) Then
            box.Text = Updating
            MsgBox(errorMsg, MsgBoxStyle.Information, "提示")
        Else
            ' Records the pending edit for OkBtn_Click and updates the coordinate held in
            ' nodeDataDic for the node in SelectNodeName.
            UpdateModifyValueDic(value, key)
            UpdateListNodeData(key, value)
            If proItemArray.Contains(key) Then
                Dim oldItemProData As PropertyItemData = Nothing
                oldItemProData = proItemArray.Item(key)
                '修改的值与旧的值相等，则显示绿色，否则显示红色
                Dim newValue As String = value
                Dim oldValue As String = oldItemProData.Node.GetAttribute("default")
                ' Comparison ignores case, so "ab" against stored "AB" shows green.
                If (String.Compare(newValue, oldValue, True) = 0) Then
                    box.ForeColor = Color.Green
                Else
                    box.ForeColor = Color.Red
                End If
            End If
        End If


    End Sub
    Private Sub TextBox1_MouseUp(sender As Object, e As MouseEventArgs)
        Dim box As TextBox
        box = CType(sender, TextBox)
        box.BackColor = SystemColors.Window
        ' The first click after focus selects all the text, and later clicks can place the caret.
        If Selectnum = 0 Then box.SelectAll()
        Selectnum += 1
    End Sub

    ''' <summary>
    ''' Updates the node chosen by SelectNodeName, which TextBox1_GotFocus has just synced. Exit For
    ''' leaves only the inner loop, so the first coordinate with a matching name in each list is
    ''' updated.
    ''' </summary>
    Private Sub UpdateListNodeData(indexName As String, value As String)
        Dim nodeDate As NodeDataClass = Nothing
        nodeDataDic.TryGetValue(SelectNodeName, nodeDate)
        If nodeDate Is Nothing Then Return
        Dim modify = nodeDate.Revisable
        For Each coorlist As List(Of CoorDinate) In modify.Values
            For Each coor As CoorDinate In coorlist
                If coor.name = indexName Then
                    coor.defaultValue = value
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Sub UnChangedGrv_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles UnChangedGrv.CellEnter
        ' Selected cells keep the fore colour given by ChangTableGridForeColor, so the red marking
        ' stays visible.
        UnChangedGrv.CurrentCell.Style.SelectionForeColor = UnChangedGrv.CurrentCell.Style.ForeColor
    End Sub

    Dim defaultValue As String = ""
    ''' <summary>
    ''' Column 0 holds the row name and cannot be edited. The old value is captured so CellEndEdit
    ''' can restore it.
    ''' </summary>
    Private Sub UnChangedGrv_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles UnChangedGrv.CellBeginEdit
        If UnChangedGrv.CurrentCell.ColumnIndex = 0 Then
            e.Cancel = True
        End If
        defaultValue = UnChangedGrv.CurrentCell.Value.ToString
    End Sub

    ''' <summary>
    ''' Rejects blank or unchanged input, validates the rest with the "&amp;"-joined Tag of the
    ''' cell, and then serializes the whole table into modifyValueDic and the node data. Any
    ''' rejection restores the value captured in CellBeginEdit.
    ''' </summary>
    Private Sub UnChangedGrv_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles UnChangedGrv.CellEndEdit
        Dim newValue As String = CType(UnChangedGrv.CurrentCell.Value, String)
        If String.IsNullOrWhiteSpace(newValue) Then
            MsgBox("输入值不允许为空！", MsgBoxStyle.OkOnly, "提示")
            UnChangedGrv.CurrentCell.Value = defaultValue
            Return
        End If
        Dim newValue2 As String = newValue.ToLower
        ExpressValueUtility.CnAndEn(newValue2)
        ' Both sides are lower-cased, so a change of letter case alone counts as no change and the
        ' old text is restored.
        If newValue2.Equals(defaultValue.ToLower) Then
            '没有修改显示数据
            UnChangedGrv.CurrentCell.Value = defaultValue
            Return
        End If
        Dim indexName As String = UnChangedGrv.CurrentRow.Cells(0).Tag.ToString
        Dim verifyString As String = UnChangedGrv.CurrentCell.Tag.ToString
        ' Positions follow the verifyCondition built in LoadValue: hint, method, Describe, flag,
        ' indexName.
        Dim strSplit() As String = verifyString.Split("&")
        Dim isUpdate As String = strSplit(0)
        Dim isSpace As String = strSplit(1)
        Dim errorMsg As String = RegexClass.GetTheCorrectPromptValue(strSplit(2))
        Dim VerifyType As String = strSplit(3)
        Dim key As String = strSplit(4)
        Dim result As Boolean = RegexClass.VerifyInput(newValue2, isUpdate, isSpace, VerifyType, _className, key)
        If Not result Then '验证未通过
            MsgBox(errorMsg, MsgBoxStyle.OkOnly, "提示")
            UnChangedGrv.CurrentCell.Value = defaultValue
            Return
        End If
        ' Writes the normalized text back into the cell when it differs from what was typed.
        If Not (newValue2.Equals(newValue)) Then UnChangedGrv.CurrentCell.Value = newValue2 '更改datagridview的值

        '更新tableGridlist
        Dim newValueStrBulider As String = Nothing
        ' Serializes every row back into the format LoadValue splits: rows [a,1] and [b,2] give
        ' "a:1;b:2".
        For rowIndex As Integer = 0 To UnChangedGrv.RowCount - 1
            Dim rowValueStrBulider As String = ""
            For colIndex As Integer = 0 To UnChangedGrv.ColumnCount - 1
                Dim tempvalue As String = UnChangedGrv.Rows(rowIndex).Cells(colIndex).Value.ToString
                rowValueStrBulider &= tempvalue & ":"
            Next
            newValueStrBulider &= rowValueStrBulider.TrimEnd(":") & ";"
        Next
        newValueStrBulider = newValueStrBulider.TrimEnd(";")
        ' The key comes from column 0's Tag, and every row of this table carries the same
        ' indexName.
        UpdateModifyValueDic(newValueStrBulider, indexName)
        Dim rowName As String = UnChangedGrv.CurrentRow.Cells(0).Value.ToString
        UpdateDataUn(rowName, newValueStrBulider)
        ChangTableGridForeColor(indexName)
    End Sub

    ''' <summary>
    ''' Fills the table grid and the explanation box for the named node. The table panel is
    ''' collapsed when the node is unknown or has no table rows.
    ''' </summary>
    Private Sub SetUnchangeable(showNodeName As String)
        If showNodeName = Nothing Then showNodeName = ""
        UnChangedGrv.Rows.Clear()
        UnChangedGrv.Columns.Clear()
        Dim nodeDate As NodeDataClass = Nothing
        nodeDataDic.TryGetValue(showNodeName, nodeDate)
        If nodeDate Is Nothing Then
            SplitContainer2.Panel2Collapsed = True
            Return

        End If
        Dim explainStr As String = nodeDate.Explanation
        ' The two-character sequence "/n" in the XML text is turned into a line break.
        RtbIntroduce.Text = explainStr.Replace("/n", vbCrLf)
        Dim unModifyDic = nodeDate.Unchangeable
        If unModifyDic Is Nothing OrElse unModifyDic.Count = 0 Then
            SplitContainer2.Panel2Collapsed = True
            Return
        Else
            SplitContainer2.Panel2Collapsed = False
        End If

        ' Only the first dictionary entry is shown (Exit For); LoadValue gives each node exactly
        ' one entry.
        For Each itemList In unModifyDic
            Dim tableGridClasslist = itemList.Value
            If tableGridClasslist.Count = 0 Then
                SplitContainer2.Panel2Collapsed = True
                Return
            End If
            For index = 0 To tableGridClasslist.Count - 1
                Dim tableGridClass As TableGridClass = tableGridClasslist(index)
                '动态添加表格
                If UnChangedGrv.ColumnCount = 0 Then
                    Dim colNum As Integer = 1
                    Dim columnNameArr As String() = tableGridClass.columnNameArr
                    For Each columnName As String In columnNameArr
                        UnChangedGrv.Columns.Add("Column" & colNum, columnName)
                        UnChangedGrv.Columns(colNum - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                        colNum += 1
                    Next
                End If
                UnChangedGrv.Rows.Add(1)
                For k As Integer = 0 To tableGridClass.columnNameArr.Length - 1
                    UnChangedGrv.Columns(k).HeaderText = tableGridClass.columnNameArr(k)
                    ' Column 0's Tag holds the indexName and the other columns hold the
                    ' verification string read by CellEndEdit.
                    UnChangedGrv.Rows(index).Cells(k).Value = tableGridClass.rowValueArr(k)
                    If k = 0 Then
                        UnChangedGrv.Rows(index).Cells(k).Tag = tableGridClass.indexName
                    Else
                        UnChangedGrv.Rows(index).Cells(k).Tag = tableGridClass.verifyCondition
                    End If
                Next
            Next
            Exit For
        Next
        ' Marks cells that differ from the stored table.
        If UnChangedGrv.ColumnCount <> 0 Then
            Dim indexName As String = UnChangedGrv.Rows(0).Cells(0).Tag.ToString
            ChangTableGridForeColor(indexName)
        End If
    End Sub

    ''' <summary>
    ''' Rewrites the current row in the node's table data. Rows are matched on their first cell,
    ''' which CellBeginEdit keeps uneditable, so the match stays stable.
    ''' </summary>
    Private Sub UpdateDataUn(rowName As String, newValue As String)
        Dim nodeDate As NodeDataClass = Nothing
        nodeDataDic.TryGetValue(SelectNodeName, nodeDate)
        If nodeDate Is Nothing Then Return

        Dim tempValue As String = ""
        For colIndex As Integer = 0 To UnChangedGrv.ColumnCount - 1
            Dim cellText As String = UnChangedGrv.CurrentRow.Cells(colIndex).Value.ToString
            tempValue &= cellText & ":"
        Next
        tempValue = tempValue.TrimEnd(":")

        Dim unModify = nodeDate.Unchangeable
        For Each itemlist In unModify.Values
            For Each Item As TableGridClass In itemlist
                If Item.rowValueArr(0) = rowName Then
                    Item.rowValueArr = tempValue.Split(":")
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Sub ChangTableGridForeColor(indexName As String)
        If Not proItemArray.Contains(indexName) Then
            Return
        End If
        Dim oldItemProData As PropertyItemData = Nothing
        oldItemProData = proItemArray.Item(indexName)
        '修改的值与旧的值不相等，则显示红色
        Dim oldValue As String = oldItemProData.Node.GetAttribute("Paramsm").ToLower
        Dim oldStrArr As String() = oldValue.Split(";")
        For RowIndex = 0 To UnChangedGrv.RowCount - 1
            Dim tempStrArr As String() = oldStrArr(RowIndex).Split(":")
            For colIndex = 1 To UnChangedGrv.ColumnCount - 1
                Dim grvCellvalue As String = UnChangedGrv.Rows(RowIndex).Cells(colIndex).Value.ToString.ToLower
                ' Red marks cells that differ from the stored value; black marks cells that match
                ' it.
                If grvCellvalue <> tempStrArr(colIndex) Then
                    UnChangedGrv.Rows(RowIndex).Cells(colIndex).Style.ForeColor = Color.Red
                Else
                    UnChangedGrv.Rows(RowIndex).Cells(colIndex).Style.ForeColor = Color.Black
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes each pending edit. A blank value deletes the stored override, so the next load falls
    ''' back to Paramsm or default; any other value is stored. Setting DialogResult closes a modal
    ''' dialog.
    ''' </summary>
    Private Sub OkBtn_Click(sender As Object, e As EventArgs) Handles OkBtn.Click
        '保存节点数据
        For Each kvp As KeyValuePair(Of String, String) In modifyValueDic
            Dim key As String = kvp.Key
            Dim value As String = kvp.Value
            If String.IsNullOrWhiteSpace(value) Then
                DelNodeProperCol(PropertyType, key, pubId, insId)
            Else
                UpdataNodeProperty(value, key)
            End If
        Next
        DialogResult = DialogResult.OK
    End Sub
    ''' <summary>
    ''' Pending edits are discarded and nothing is written.
    ''' </summary>
    Private Sub CancleBtn_Click(sender As Object, e As EventArgs) Handles CancleBtn.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    '恢复默认值
    Private Sub RecoverBtn_Click(sender As Object, e As EventArgs) Handles RecoverBtn.Click
        '清空数据列表中数据
        If NodeStructureEmf.CurrentCell.Tag Is Nothing Then Return
        ' Records empty pending entries for each box and for the table key of the current node,
        ' then rebuilds so that LoadValue falls back to Paramsm or default. The database is not
        ' touched until OkBtn_Click, which then deletes those overrides.
        Dim currentNodeName As String = NodeStructureEmf.CurrentCell.Tag.ToString
        Dim modefy As Dictionary(Of String, List(Of CoorDinate)) = Nothing
        Dim unModefy As Dictionary(Of String, List(Of TableGridClass)) = Nothing
        Dim nodeDate As NodeDataClass = Nothing
        nodeDataDic.TryGetValue(currentNodeName, nodeDate)
        If Not nodeDate Is Nothing Then
            modefy = nodeDate.Revisable
            unModefy = nodeDate.Unchangeable
            ' The lists are looked up under the caption key that LoadValue used.
            If modefy(currentNodeName).Count > 0 Then
                For index As Integer = 0 To modefy(currentNodeName).Count - 1
                    Dim keyName As String = modefy(currentNodeName)(index).name
                    If keyName <> "" Then
                        UpdateModifyValueDic("", keyName)
                    End If
                Next
            End If
            If unModefy(currentNodeName).Count > 0 Then
                ' All rows share one indexName, so entry 0 supplies the key and each pass writes
                ' the same empty entry.
                For index As Integer = 0 To unModefy(currentNodeName).Count
                    Dim keyName As String = unModefy(currentNodeName)(0).indexName
                    If keyName <> "" Then
                        UpdateModifyValueDic("", keyName)
                    End If
                Next
            End If
        End If
        '请求节点构造
        RefreshNewControl()
        ' Old metafiles are gathered before clearing and disposed only after DrawNodeEmf has put
        ' new ones into the cells, so the grid never holds a disposed image.
        Dim oldPics As New List(Of Metafile)
        For Each oldNode As NodeDataClass In nodeDataDic.Values
            If oldNode.EmfPic IsNot Nothing Then oldPics.Add(oldNode.EmfPic)
        Next
        ' DrawNodeEmf adds entries without clearing, so the dictionary is emptied here to avoid
        ' duplicate-key errors.
        nodeDataDic.Clear()
        DrawNodeEmf()
        For Each oldPic As Metafile In oldPics
            oldPic.Dispose()
        Next
        Dim rowIndex As Integer = 0
        SetNodeNameData(rowIndex)
        ' Rows were rebuilt, so the table grid is refilled for the same node.
        SetUnchangeable(currentNodeName)
        For row As Integer = 0 To NodeStructureEmf.Rows.Count - 1
            For col As Integer = 0 To NodeStructureEmf.Columns.Count - 1
                If CStr(NodeStructureEmf.Rows(row).Cells(col).Tag) = SelectNodeName Then NodeStructureEmf.CurrentCell = NodeStructureEmf.Rows(row).Cells(col)
            Next
        Next
    End Sub
    '更新数据库
    Private Sub UpdataNodeProperty(value As String, key As String)
        ' Stores the value under key for this class, the ids and PropertyType.
        RebarEngine.SqlRebarData.UpdataNodeProperty(key, value, _className, pubId, insId, PropertyType)
    End Sub
    '删除数据库
    Private Sub DelNodeProperCol(PropertyType As EPropertyType, indexName As String, publicId As Integer, layId As Integer)
        ' Deletes the stored override so the XML default applies again.
        RebarEngine.SqlRebarData.DelNodeProper(_className, publicId, layId, indexName, PropertyType)
    End Sub

    ''' <summary>
    ''' Enter is always consumed. It moves focus to the next editable box in the current picture by
    ''' coorIndex and wraps to the lowest-numbered box when there is no next one.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        '主要用于判断按下的是否为回车键
        Dim tempList As New List(Of Control)
        ' Enter is recognized by comparing the message's WParam with Keys.Enter.
        If msg.WParam.ToInt32 = Keys.Enter Then
            Dim focusedBox As Control = Nothing
            For Each ctrl As Control In NodeStructureEmf.Controls
                If ctrl.Focused Then focusedBox = ctrl
            Next
            ' Moving focus to UnChangedGrv fires LostFocus on the focused box, which validates and
            ' saves its value before the next box is chosen.
            UnChangedGrv.Focus()
            Dim cellColumnIndex As Integer = NodeStructureEmf.CurrentCell.ColumnIndex
            ' Only TextBoxes of the current picture column take part, matched on Tag segment 1.
            For Each ctrl As Control In NodeStructureEmf.Controls
                If Not (TypeOf ctrl Is TextBox) Then Continue For
                Dim tagstr() As String = ctrl.Tag.ToString.Split("$")
                If CInt(tagstr(1)) <> cellColumnIndex Then Continue For
                tempList.Add(ctrl)
            Next
            Dim selectBoxIndex As Integer = 0
            Dim sortedDic As New SortedDictionary(Of Integer, TextBox)
            For Each item As TextBox In tempList
                Dim tagstr() As String = item.Tag.ToString.Split("$")
                ' If no box had focus, selectBoxIndex stays 0.
                If item Is focusedBox Then selectBoxIndex = CInt(tagstr(2))
                sortedDic.Add(CInt(tagstr(2)), item)
            Next
            ' Example: with boxes at coorIndex 0, 2 and 3, Enter in box 2 moves to 3 and Enter in
            ' box 3 moves to 0. If no box carries the chosen index, focus stays on the table grid.
            If sortedDic.ContainsKey(selectBoxIndex) Then
                Dim boxIndex As TextBox = Nothing
                For Each kv As KeyValuePair(Of Integer, TextBox) In sortedDic
                    If boxIndex Is Nothing Then boxIndex = kv.Value
                    If kv.Key > selectBoxIndex Then
                        boxIndex = kv.Value
                        Exit For
                    End If
                Next
                boxIndex.Focus()
            End If
            ' Returning True marks the key as handled.
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function
End Class
