' Lets the user edit a filter rule made of conditions, one per group of tagged combo boxes in
' GroupBox2, each condition being a property name, a comparison operator and a value. On load it
' reads the property definitions for the current ClassName and SpecialtyName from the XML file at
' XmlDocPath. It lists them in the grid, fills the name boxes, groups the combo boxes by Tag into
' ControDic and seeds the groups from RuleValue. The grid, its search box and the name-box change
' handler all draw on the same loaded definitions. The caller sets these inputs before showing the
' form and reads ResultString after an OK result.
Imports Autodesk.Revit.DB
Imports AZPropertyOperation.ProperOperation

Public Class RuleSetFrm

    ''' <summary>
    ''' 分类名称
    ''' </summary>
    ''' <remarks></remarks>
    Public ClassName As String = ""

    ''' <summary>
    ''' 属性节点的信息
    ''' </summary>
    ''' <remarks></remarks>
    Dim ProperNodedic1 As New Dictionary(Of String, Xml.XmlElement)
    ''' <summary>
    ''' Incoming rule, with ^n separating conditions and ^r separating the name, operator and value
    ''' inside one condition; it is only read in Load.
    ''' </summary>
    Public RuleValue As String = "" '过滤的值

    ''' <summary>
    ''' 属性的控件类型
    ''' </summary>
    ''' <remarks></remarks>
    Public ControDic As New Dictionary(Of String, List(Of ComboBox))

    ''' <summary>
    ''' 结果集
    ''' </summary>
    ''' <remarks></remarks>
    Public OkDic As New List(Of ProperData)

    ''' <summary>
    ''' Written only by the OK button, so it stays as it was when the form is cancelled.
    ''' </summary>
    Dim _resultString As String = ""

    ''' <summary>
    ''' 返回结果值
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ResultString As String
        Get
            Return _resultString
        End Get
    End Property

    Dim _xmlDocPath As String = ""


    ''' <summary>
    ''' Must be set before the form loads, since Load opens this file with no fallback path.
    ''' </summary>
    Public Property XmlDocPath As String
        Get
            Return _xmlDocPath
        End Get
        Set(ByVal value As String)
            _xmlDocPath = value
        End Set
    End Property

    ''' <summary>
    ''' Matched against the 专业 attribute of each Properties child, alongside ClassName against
    ''' SubjectName, to pick which definitions load.
    ''' </summary>
    Public Property SpecialtyName As String

    ''' <summary>
    ''' For each selected grid row, fills the first group in ControDic order whose name box is blank
    ''' or shows 请选择, writing the row's name, operator and default into that group's boxes. The
    ''' first row that finds no free group shows a warning and ends the loop, so later selected rows
    ''' are skipped.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        '将左侧列表值带出到右侧选中的框中
        Dim rows As Integer() = Me.GridView1.GetSelectedRows
        For index = 0 To rows.Length - 1
            Dim [each] = DirectCast(Me.GridView1.GetRow(rows(index)), ProperNameClass)

            '右侧带出到空白的属性值上
            Dim okk As Boolean = False
            Dim iok As Boolean = False
            ' iok ends the scan once a free group is found, so one grid row fills at most one
            ' group.
            For Each kv In ControDic
                For Each item In kv.Value
                    If item.Name.Contains("ProperName") AndAlso (item.Text.ToString = "" OrElse item.Text = "请选择") Then
                        okk = True
                        item.Text = [each].mProperName
                        ' item.Tag is the group key, so this finds the box's own group; untagged
                        ' boxes never get here because Load skips controls without a Tag.
                        If ControDic.ContainsKey(item.Tag.ToString) Then
                            Dim way = ControDic(item.Tag.ToString)
                            For i = 0 To way.Count - 1
                                If way(i).Name.Contains("ProperName") Then way(i).Text = [each].mProperName
                                If way(i).Name.Contains("Calc") Then way(i).Text = [each].mCalculator
                                If way(i).Name.Contains("Value") Then way(i).Text = [each].mDetafultValue
                            Next
                        End If
                        iok = True
                    End If
                Next
                If iok Then
                    Exit For
                End If
            Next

            If okk = False Then
                MsgBox("没发现可编辑的属性名称，可能原因属性名称被编辑满了，请先清除一个属性再操作！", , "提示")
                Exit For
            End If


        Next
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        NewUserControlProject.DevOperatingClass.SetGridViewAppearance(Me.GridView1)
        PreListData = New List(Of ProperNameClass)
        '从配置文件读出信息
        Dim xmlconfig As New Xml.XmlDocument()
        ' XmlDocument.Load throws if the file is missing or unreadable, and the
        ' configuration/Properties path read below must exist as well.
        xmlconfig.Load(_xmlDocPath)
        If xmlconfig Is Nothing Then
            Exit Sub
        End If
        Dim ip As Integer = 0
        Dim Scolor As New List(Of String)
        Dim proList = xmlconfig.SelectSingleNode("configuration").SelectSingleNode("Properties").ChildNodes
        Dim col = New Microsoft.VisualBasic.Collection()
        Dim xls = New List(Of ProperNameClass)

        Dim id As String = ""
        Dim pmc As String = ""
        Dim ptype As String = ""
        Me.GridControl1.DataSource = xls
        '将名称添加到左侧列表值中
        For Each item As Xml.XmlElement In proList
            ' Only Properties children whose SubjectName equals ClassName and whose 专业 equals
            ' SpecialtyName are used; their child elements are the selectable properties.
            If item.GetAttribute("SubjectName") <> Me.ClassName OrElse item.GetAttribute("专业") <> SpecialtyName Then
                Continue For
            End If
            Dim proshuxin As Xml.XmlNodeList = item.ChildNodes
            For Each jiedian As Xml.XmlElement In proshuxin
                id = jiedian.GetAttribute("SubjectName")
                Dim NameCn = jiedian.GetAttribute("NameCn")
                Dim ptypeCn = jiedian.GetAttribute("参数类型")
                Dim pValue = jiedian.GetAttribute("默认值")
                Dim pTip = jiedian.GetAttribute("提示")
                Dim pxiaol = jiedian.GetAttribute("校核")
                ' The first element per SubjectName wins in ProperNodedic1, while both grid lists
                ' keep every element, so a repeated id appears twice in the grid but resolves to
                ' one definition.
                If Not ProperNodedic1.ContainsKey(id) Then
                    ProperNodedic1.Add(id, jiedian)
                End If
                PreListData.Add(New ProperNameClass(id, NameCn, ptypeCn, pValue, pTip, pxiaol))
                xls.Add(New ProperNameClass(id, NameCn, ptypeCn, pValue, pTip, pxiaol))
            Next
        Next
        Dim lbname As New List(Of ComboBox)
        '把控件进行分类，放到查找控件的字典，键值是控件的tag，因为放置的控件是有属性类型+属性名称，或者是运算符，或者是值
        For Each kj As Control In Me.GroupBox2.Controls
            If kj.Tag Is Nothing Then
                Continue For
            End If
            '通过名称获取属性
            If TypeOf kj Is ComboBox Then
                If Not Me.ControDic.ContainsKey(kj.Tag.ToString) Then
                    Me.ControDic.Add(kj.Tag.ToString, New List(Of ComboBox))
                End If
                If kj.Name.Contains("ProperName") Then
                    Dim bi As ComboBox = kj
                    ' The leading empty item lets the user clear a row, which the change handler
                    ' treats as removing the condition.
                    bi.Items.Add("")
                    For Each KK As String In Me.ProperNodedic1.Keys.ToList
                        bi.Items.Add(KK)
                    Next
                    lbname.Add(bi)
                    AddHandler bi.SelectedIndexChanged, AddressOf CmbProperName1_SelectedIndexChanged
                End If
                If kj.Name.Contains("Calc") Then
                    Dim bi As ComboBox = kj
                    bi.Items.AddRange("=,<,>,<=,>=,<>".Split(","))
                End If
                ' Every value box gets the Enter and Leave checks, whether or not its row
                ' receives a stored rule.
                If kj.Name.Contains("Value") Then
                    AddHandler kj.Enter, AddressOf CmbValue6_Enter
                    AddHandler kj.Leave, AddressOf CmbValue6_Leave
                End If
                Me.ControDic(kj.Tag.ToString).Add(kj)
            End If
        Next

        ' ^n and ^r become ∑ and ∈ so single-character splits can be used; for example
        ' Width^r>^r100^nLevel^r=^rL1 yields rows Width∈>∈100 and Level∈=∈L1, which seed the first
        ' two groups with Width, >, 100 and Level, =, L1.
        RuleValue = RuleValue.Replace("^n", "∑")
        RuleValue = RuleValue.Replace("^r", "∈")

        Dim cutSring1 As List(Of String) = RuleValue.Split("∑").ToList
        Dim io = 0
        ' Rows go to groups in ControDic order, the order in which each Tag was first met above;
        ' groups past the last row keep their state and rows past the last group are dropped. An
        ' empty RuleValue still splits into one empty row, which blanks the first group.
        For Each io1 In Me.ControDic
            If cutSring1.Count > (io) Then
                Dim vcontet1 = ""
                Dim vcontet2 = ""
                Dim vcontet3 = ""

                ' Missing fields stay empty, so a row holding only a name clears that group's
                ' operator and value.
                Dim cl = cutSring1(io).Split("∈").ToList()

                If cl.Count >= 1 Then
                    vcontet1 = cl(0)
                End If
                If cl.Count >= 2 Then
                    vcontet2 = cl(1)
                End If
                If cl.Count >= 3 Then
                    vcontet3 = cl(2)

                End If

                For i = 0 To io1.Value.Count - 1
                    If io1.Value(i).Name.Contains("ProperName") Then io1.Value(i).Text = vcontet1
                Next
                ' Operator and value are written after every name box of the group, so the stored
                ' ones win over anything the name box's change handler fills in.
                For i = 0 To io1.Value.Count - 1
                    If io1.Value(i).Name.Contains("Calc") Then
                        io1.Value(i).Text = vcontet2
                    End If
                    If io1.Value(i).Name.Contains("Value") Then
                        io1.Value(i).Text = vcontet3
                    End If
                Next
                io += 1
            Else
                Exit For
            End If
        Next
    End Sub


    ''' <summary>
    ''' 选择参数类型后控件内容添加
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CmbProperName1_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' Handles every name box: clearing it blanks the whole group and resets the value box to
        ' an empty free-text drop-down, while picking a known property reconfigures the group from
        ' that property's XML element. A name missing from ProperNodedic1 leaves the group
        ' untouched.
        Dim cobox As ComboBox = sender
        If cobox.Text.ToString = "" AndAlso cobox.Tag.ToString <> "" Then
            '该属性被设置为空，清空控件的内容
            Dim EachTag As String = cobox.Tag.ToString
            If Me.ControDic.ContainsKey(EachTag) Then
                For Each item As ComboBox In Me.ControDic(EachTag)
                    item.Text = ""
                    If item.Name.Contains("Value") Then
                        item.Items.Clear()
                        item.DropDownStyle = ComboBoxStyle.DropDown
                    End If
                Next
            End If
        ElseIf cobox.Text.ToString <> "" AndAlso cobox.Tag.ToString <> "" Then
            If Not Me.ProperNodedic1.ContainsKey(cobox.Text.ToString) Then
                Exit Sub
            End If
            Dim symbolxml As Xml.XmlElement = Me.ProperNodedic1(cobox.Text.ToString)
            Dim EachTag As String = cobox.Tag.ToString
            Dim selectKind As String = symbolxml.GetAttribute("默认值")
            Dim calcValue As String = symbolxml.GetAttribute("参数类型")
            Dim checkKind As String = symbolxml.GetAttribute("提示")
            Dim textValue As String = symbolxml.GetAttribute("NameCn")
            Dim defaultValue As String = symbolxml.GetAttribute("默认值")

            If Me.ControDic.ContainsKey(EachTag) Then
                Dim temp = Me.ControDic(EachTag)
                For i = 0 To temp.Count - 1
                    If temp(i).Name.Contains("Value") Then
                        '该属性参数带选项，设置下拉列表内容
                        temp(i).Items.Clear()
                        temp(i).DropDownStyle = ComboBoxStyle.DropDown
                        ' The value box's style follows the 默认值 attribute: bool gives items from
                        ' 校核 split on the full-width ；, locked to that list when 提示 is BuKe; input
                        ' or selectformat gives a plain text box; anything else stays a drop-down
                        ' with no items.
                        Select Case selectKind.ToLower
                            Case "bool"
                                temp(i).Items.AddRange(symbolxml.GetAttribute("校核").Split("；"))
                                If checkKind = "BuKe" Then
                                    temp(i).DropDownStyle = ComboBoxStyle.DropDownList
                                End If
                            Case "input", "selectformat"
                                '输入框
                                temp(i).DropDownStyle = ComboBoxStyle.Simple
                        End Select
                    End If
                    ' The operator box takes the 参数类型 attribute and the value box takes NameCn,
                    ' replacing whatever they held.
                    If temp(i).Name.Contains("Calc") Then
                        temp(i).Text = calcValue
                    End If
                    If temp(i).Name.Contains("Value") Then
                        temp(i).Text = textValue
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' 选择无过滤
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '清除现有项目
        For Each item As KeyValuePair(Of String, List(Of ComboBox)) In Me.ControDic
            ' Only clears the boxes; the form stays open and ResultString is unchanged.
            For Each chaxun As Control In item.Value
                chaxun.Text = ""
            Next
        Next
    End Sub

    ''' <summary>
    ''' 确定，返回过滤规则
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Groups are read in the same ControDic order Load used, and a group with a blank name is
        ' left out of the result.
        Dim sxs As String = ""
        '将过滤规则，转换为字符串，是由三部分组成的，即属性，属性值和关系运算符
        For Each item As KeyValuePair(Of String, List(Of ComboBox)) In Me.ControDic
            Dim kk1 As String = ""
            Dim kk2 As String = ""
            Dim kk3 As String = ""

            For i = 0 To item.Value.Count - 1
                If item.Value(i).Name.Contains("ProperName") Then kk1 = item.Value(i).Text
                If item.Value(i).Name.Contains("Calc") Then kk2 = item.Value(i).Text
                If item.Value(i).Name.Contains("Value") Then kk3 = item.Value(i).Text
            Next
            If kk1 <> "" Then
                Dim wey As New ProperData()
                wey.ProperName = kk1
                wey.Calc = kk2
                wey.Value = kk3
                Me.OkDic.Add(wey)
            End If

        Next

        Dim KKK As String = ""
        '返回值,结构是属性名称-基本运算符-参数值
        For Each itemok In Me.OkDic
            ' Each row is prefixed with ∑ and the leading one is trimmed below, so the example
            ' rows give Width∈>∈100∑Level∈=∈L1, using ∑ and ∈ rather than RuleValue's ^n and ^r;
            ' with no rows the result is empty.
            KKK = KKK & "∑" & itemok.ProperName & "∈" & itemok.Calc & "∈" & itemok.Value
        Next
        KKK = KKK.TrimEnd("∑")
        KKK = KKK.TrimStart("∑")

        Me._resultString = KKK

        DialogResult = Windows.Forms.DialogResult.OK
    End Sub


    ''' <summary>
    ''' 校核输入的数值
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CmbValue6_Leave(sender As Object, e As EventArgs)
        '限定只能输入数字
        If TypeOf (sender) IsNot ComboBox Then Exit Sub
        Dim cobox As ComboBox = sender
        Dim ctrlTag As String = cobox.Tag.ToString
        ' A value is kept only when its group has a name; if that property's 校核 attribute is
        ' selectformat in any case, a non-numeric entry shows a warning and restores the text
        ' saved on Enter.
        If Me.ControDic.ContainsKey(ctrlTag) Then
            For o = 0 To Me.ControDic(ctrlTag).Count - 1
                If Me.ControDic(ctrlTag)(o).Name.Contains("ProperName") Then
                    If Me.ControDic(ctrlTag)(o).Text.ToString = "" Then
                        cobox.Text = ""
                        Exit For
                    End If
                    Dim iok As String = Me.ControDic(ctrlTag)(o).Text.ToString
                    If ProperNodedic1.ContainsKey(iok) Then
                        Dim okkk = ProperNodedic1(iok)
                        Dim par = okkk.GetAttribute("校核")
                        If par.ToLower = "selectformat" Then
                            Dim v1 = cobox.Text.ToString
                            If IsNumeric(v1) Then
                            Else
                                MsgBox("请输入有效的数字", , "提示")
                                cobox.Text = EnterValue
                            End If
                        End If
                    End If
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shared by all value boxes; this works because a box's Enter precedes its own Leave, so the
    ''' field holds that box's text from when it gained focus.
    ''' </summary>
    Private EnterValue As String = ""

    ''' <summary>
    ''' 获取进入的值
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CmbValue6_Enter(sender As Object, e As EventArgs)
        If TypeOf (sender) IsNot ComboBox Then Exit Sub
        Dim cobox As ComboBox = sender
        EnterValue = cobox.Text.ToString
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Closes the dialog with Cancel, leaving ResultString as it was.
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Unfiltered property list built in Load; the search box rebuilds the grid source from it.
    ''' </summary>
    Private PreListData As New List(Of ProperNameClass)

    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged


        Dim xls = New List(Of ProperNameClass)
        '通过输入的内容实时过滤
        If Me.TextEdit1.Text.ToString = "" Then
            For Each KK In Me.PreListData
                xls.Add(KK)
            Next
        Else
            For Each KK In Me.PreListData
                ' Matching is a case-sensitive substring test on mProperName, and an empty search
                ' restores the full list.
                If KK.mProperName.Contains(Me.TextEdit1.Text.ToString) Then xls.Add(KK)
            Next
        End If
        Me.GridControl1.DataSource = xls
    End Sub
End Class
