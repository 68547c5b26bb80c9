''' <summary>
''' Edits a set of rule conditions for one class of building elements, where each rule is a property
''' name, an operator and a value. Load reads the property definitions for ClassName from one of two
''' XML config files and indexes them by name in ProperNodedic1. It merges in user-added property
''' names stored in the CustomlRuleData table for systemName and componentNma, and parses the
''' incoming RuleValue into rows of lisTableDataSource. The rule grid's editors, the property grid
''' and the tag-grouped combo boxes in GroupBox2 all read ProperNodedic1 to offer list values and
''' operators for a chosen property. On confirm, the rows are copied into OkDic and the user-added
''' names are written back to the table before the dialog closes with OK.
''' </summary>
Public Class RuleSetFrm
    ''' <summary>
    ''' Load keeps only the root's child elements whose Name attribute equals this value; the rest
    ''' are ignored.
    ''' </summary>
    Public ClassName As String = ""
    ''' <summary>
    ''' Together with componentNma, selects which CustomlRuleData row is read and which row is
    ''' deleted and rewritten.
    ''' </summary>
    Public systemName As String = ""
    Public componentNma As String = ""
    ''' <summary>
    ''' Maps a property name to its XmlElement. Only the first element with a given name is stored,
    ''' so a later duplicate name never replaces it.
    ''' </summary>
    Dim ProperNodedic1 As New Dictionary(Of String, System.Xml.XmlElement)  '条件设置内的属性名称与XmlELement下的孩子节点

    ''' <summary>
    ''' Read once in Load. Rules may be joined by " 且 ", and each rule splits on ∈ into name,
    ''' operator and value.
    ''' </summary>
    Public RuleValue As String = ""                                         '字符串类型变量，用于判断规则，RuleValue格式（结构属性名称∈结构运算符∈属性值）
    ''' <remarks>记录键（结构'条件'的属性和等值）值为列表(条件设置里的下拉框)</remarks>
    Public ControDic As New Dictionary(Of String, List(Of ComboBox))
    ''' <summary>
    ''' Output list filled by Button2_Click, one entry per rule row, for the caller to read after
    ''' the dialog returns OK.
    ''' </summary>
    Public OkDic As New List(Of ProperDataClass)
    ''' <summary>
    ''' Base property list for the property grid: the XML properties of ClassName plus any
    ''' user-added names that RefreshGridViewData finds in the XML.
    ''' </summary>
    Dim PreListData As New List(Of ProperNameClass)
    ''' <summary>
    ''' Chooses the second config file and loadNewXml in Load, and is passed on to the property-set
    ''' dialog.
    ''' </summary>
    Public IsAz As Boolean = False '是否是安装
    ''' <summary>
    ''' Rows of the rule grid. The grid is bound to this list, so every change to it is followed by
    ''' RefreshData.
    ''' </summary>
    Dim lisTableDataSource As New List(Of RuleTableData)
    ''' <summary>
    ''' Must be assigned before the form loads, because Load calls RefreshGridViewData, which
    ''' queries through it.
    ''' </summary>
    Public g_db As SqlDB.DbClass
    ''' <summary>
    ''' Only passed through to RuleSetPropertySetFrom.
    ''' </summary>
    Public IsJz As Boolean = False
    ''' <summary>
    ''' The root element of the loaded XML. RefreshGridViewData searches all of its classes, not
    ''' only ClassName, for user-added names.
    ''' </summary>
    Dim ShapeNode2 As System.Xml.XmlNode
    ''' <summary>
    ''' One row of the rule grid: property name, operator and value, which are the three ∈-separated
    ''' parts of a rule.
    ''' </summary>
    Public Class RuleTableData
        Public Property RuleName As String
        Public Property RuleStyle As String
        Public Property RuleValue As String
    End Class
    Private Sub btnAddRule_Click(sender As Object, e As EventArgs) Handles btnAddRule.Click
        ' Appends one rule row for each selected property. Only the name is set, so the operator
        ' and value start out empty for the user to fill.
        Dim SelectedRowList As Integer() = gvwPropertyNode.GetSelectedRows()
        For i As Integer = 0 To SelectedRowList.Length - 1
            Dim ProperName As ProperNameClass = gvwPropertyNode.GetRow(SelectedRowList(i))
            Dim object1 As New RuleTableData
            object1.RuleName = ProperName.mProperName
            lisTableDataSource.Add(object1)
        Next
        ' A plain List raises no change events, so the view has to be refreshed by hand.
        gvwTableData.RefreshData()

    End Sub

    ''' <summary>
    ''' Reloads the value editor's drop-down for the focused rule row, using the listvalue attribute
    ''' of that row's property node.
    ''' </summary>
    Private Sub gvwTableData_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles gvwTableData.CellValueChanged
        Dim objectData As RuleTableData = gvwTableData.GetFocusedRow()
        If objectData Is Nothing Then
            Exit Sub
        End If
        If Not ProperNodedic1.ContainsKey(objectData.RuleName) Then
            Exit Sub
        End If
        Dim ProperNode As System.Xml.XmlElement = ProperNodedic1(objectData.RuleName)
        Dim mDetafultValue As String = objectData.RuleName                     '默认值
        Dim ProperStyle As String = ProperNode.GetAttribute("textType")         '对象属性类型
        Dim mCalculator As String = ProperNode.GetAttribute("calc")   '计算符
        Dim textType As String = ProperNode.GetAttribute("isEdit")    '可编辑
        Dim mValue As String = ProperNode.GetAttribute("Value")     '值
        Dim ProperType As String = ProperNode.GetAttribute("textType")         '对象属性类型

        ricboValue.Items.Clear()
        ' Only "list" properties get drop-down items. Text and double properties leave the editor
        ' empty for free input.
        Select Case ProperStyle.ToLower
            Case "list"
                ' GetAttribute returns an empty string for a missing attribute, so this test
                ' always passes; a list node without listvalue gives one empty item.
                If ProperNode.GetAttribute("listvalue") IsNot Nothing Then

                    ricboValue.Items.AddRange(ProperNode.GetAttribute("listvalue").Split("；"))
                End If

            Case "text", "double"
        End Select
    End Sub

    ''' <summary>
    ''' Same reload as in CellValueChanged, run when focus moves to another rule row. It also shows
    ''' Label2 when the property type is double.
    ''' </summary>
    Private Sub gvwTableData_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gvwTableData.FocusedRowChanged
        ' Hidden first, so it stays visible only while a double-type property is focused.
        Label2.Visible = False
        Dim objectData As RuleTableData = gvwTableData.GetFocusedRow()
        If objectData Is Nothing Then
            Exit Sub
        End If
        If Not ProperNodedic1.ContainsKey(objectData.RuleName) Then
            Exit Sub
        End If
        Dim ProperNode As System.Xml.XmlElement = ProperNodedic1(objectData.RuleName)
        Dim mDetafultValue As String = objectData.RuleName                     '默认值
        Dim ProperStyle As String = ProperNode.GetAttribute("textType")         '对象属性类型
        Dim mCalculator As String = ProperNode.GetAttribute("calc")   '计算符
        Dim textType As String = ProperNode.GetAttribute("isEdit")    '可编辑
        Dim mValue As String = ProperNode.GetAttribute("Value")     '值
        Dim ProperType As String = ProperNode.GetAttribute("textType")         '对象属性类型
        ricboValue.Items.Clear()
        Select Case ProperStyle.ToLower
            Case "list"
                If ProperNode.GetAttribute("listvalue") IsNot Nothing Then

                    ricboValue.Items.AddRange(ProperNode.GetAttribute("listvalue").Split("；"))
                End If

            Case "text"
            Case "double"
                Label2.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Builds the whole form. It loads the XML, fills ProperNodedic1 and the property grid, merges
    ''' the stored user properties, wires the GroupBox2 combos, and parses RuleValue into rule rows.
    ''' The later steps need ProperNodedic1 to be filled first.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        BaseControlLib.ControlHelper.AppearanceSetting.SetGridViewAppearance(gvwPropertyNode)
        PreListData = New List(Of ProperNameClass)
        Dim docConfig As New ProjectXmlAndImge.docConfigLib
        ' The default file is loaded with loadXml. When IsAz is set, the path is replaced and
        ' loadNewXml is used instead.
        Dim xmlPath As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) + "\PropertyConfig\土建工程特征.xml"
        Dim xmlDoc As System.Xml.XmlDocument = Nothing
        GroupBox1.Size = New System.Drawing.Size(155, 430)
        If IsAz Then
            xmlPath = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) + "\PropertyConfig\安装工程特征.xml"
            xmlDoc = docConfig.loadNewXml(xmlPath)
        Else
            xmlDoc = docConfig.loadXml(xmlPath)
        End If
        Dim IsAdd As Boolean = False
        ' Without a config document the form stays empty: no properties, no combos and no rule
        ' rows.
        If xmlDoc Is Nothing Then Exit Sub
        ' The user-property buttons appear only when the root carries IsShowUserProperty="1"; any
        ' other value or a missing attribute keeps them hidden.
        Dim pNode As System.Xml.XmlElement = xmlDoc.SelectSingleNode("root")
        If pNode IsNot Nothing Then
            If pNode.HasAttribute("IsShowUserProperty") Then
                If pNode.GetAttribute("IsShowUserProperty") IsNot Nothing Then
                    If pNode.GetAttribute("IsShowUserProperty") = "1" Then
                        IsAdd = True
                    End If
                End If
            End If
        End If
        If IsAdd Then
            btnNameAdd.Visible = True
            btnNameDelete.Visible = True
            ' The group box shrinks from a height of 430 to 360 to make room for the add and
            ' delete buttons shown above.
            GroupBox1.Size = New System.Drawing.Size(155, 360)
            lb.Visible = True
        End If
        Dim elementCurrentNames As New List(Of String)

        ' Stored so that RefreshGridViewData can later look up user-added property names anywhere
        ' in the document.
        ShapeNode2 = xmlDoc.SelectSingleNode("root")

        Dim keys As New Collection
        Dim listData As New List(Of ProperNameClass)
        Dim mDetafultValue As String = ""                     '默认值
        Dim mCalculator As String = ""                        '计算符
        Dim textType As String = ""                           '可编辑
        ' Bound before filling. The loop adds to the same list object, and RefreshGridViewData may
        ' then replace the binding.
        gcPropertyNode.DataSource = listData
        ' Each child is cast to XmlElement, and only the class whose Name matches ClassName
        ' contributes properties.
        For Each ChildElem As System.Xml.XmlElement In ShapeNode2.ChildNodes
            If ChildElem.GetAttribute("Name") <> ClassName Then
            Else
                For Each PropertyNode As System.Xml.XmlElement In ChildElem.ChildNodes
                    mDetafultValue = PropertyNode.GetAttribute("Name")     '显示属性名称
                    Dim mValue As String = PropertyNode.GetAttribute("Value")     '值
                    Dim calc As String = PropertyNode.GetAttribute("calc")   '计算符
                    Dim ProperType As String = PropertyNode.GetAttribute("textType")   '属性类型
                    Dim condition As String = PropertyNode.GetAttribute("condition")      'condition
                    Dim listvalue As String = PropertyNode.GetAttribute("listvalue")      'listvalue
                    Dim unit As String = PropertyNode.GetAttribute("unit")      'unit
                    ' The first definition of a name wins in the lookup, but PreListData and
                    ' listData still get one entry per XML node.
                    If Not ProperNodedic1.ContainsKey(mDetafultValue) Then
                        ProperNodedic1.Add(mDetafultValue, PropertyNode)
                    End If
                    ' Two separate instances are built, so rows in the bound listData and in
                    ' PreListData are different objects.
                    PreListData.Add(New ProperNameClass(mDetafultValue, mValue, calc, ProperType, condition, listvalue, unit))
                    listData.Add(New ProperNameClass(mDetafultValue, mValue, calc, ProperType, condition, listvalue, unit))
                Next
            End If
        Next
        ' Adds the stored user-added names and rebinds the grid, or creates the table on first
        ' use.
        RefreshGridViewData()

        Dim lis As New List(Of ComboBox)
        ' Every ComboBox with a Tag is grouped in ControDic under that Tag. The name combo,
        ' operator combo and value combo of one condition line share a Tag.
        For Each ctrl As Control In GroupBox2.Controls
            If ctrl.Tag Is Nothing Then
                Continue For
            End If
            If TypeOf ctrl Is ComboBox Then
                ' The Tag group is created on first sight, so combos sharing a Tag end up in one
                ' list in control order.
                If Not ControDic.ContainsKey(ctrl.Tag.ToString) Then
                    ControDic.Add(ctrl.Tag.ToString, New List(Of ComboBox))
                End If
                ' Name combos get an empty first entry, which lets the user clear the condition
                ' line, followed by every property name known so far.
                If ctrl.Name.Contains("CmbProperName") Then
                    CType(ctrl, ComboBox).Items.Add("")
                    For Each key As String In ProperNodedic1.Keys.ToList()
                        CType(ctrl, ComboBox).Items.Add(key)
                    Next
                    lis.Add(CType(ctrl, ComboBox))
                    ' Changing the selected name refills the value combo and presets the operator
                    ' of the same Tag group.
                    AddHandler CType(ctrl, ComboBox).SelectedIndexChanged, AddressOf CmbProperName1_SelectedIndexChanged
                End If
                If ctrl.Name.Contains("CbmCalc") Then
                    ' The leading comma gives an empty first entry, followed by the eight
                    ' operators.
                    CType(ctrl, ComboBox).Items.AddRange(",包含,不包含,=,>,<,>=,<=,不等于".Split(","))
                End If
                ControDic(ctrl.Tag.ToString).Add(CType(ctrl, ComboBox))
            End If
        Next
        ' Same nine entries as the operator combos, used for the operator column of the rule grid.
        ricboStyle.Items.AddRange(",包含,不包含,=,>,<,>=,<=,不等于".Split(","))
        ' " 且 " is turned into ∑ so that one Split can break the text into rules. For example
        ' "A∈=∈5 且 B∈>∈3" gives two rows: (A, =, 5) and (B, >, 3).
        RuleValue = RuleValue.Replace(" 且 ", "∑")
        Dim lisruleValue As List(Of String) = RuleValue.Split("∑").ToList
        For Each strRuleOne As String In lisruleValue
            ' Missing parts stay Nothing. An empty RuleValue still yields one row whose name is an
            ' empty string.
            Dim lis2 As List(Of String) = strRuleOne.Split("∈").ToList
            If lis2.Count > 0 Then
                Dim obj As New RuleTableData
                If lis2.Count >= 1 Then
                    obj.RuleName = lis2(0)
                End If
                If lis2.Count >= 2 Then
                    obj.RuleStyle = lis2(1)
                End If
                If lis2.Count >= 3 Then
                    obj.RuleValue = lis2(2)
                End If
                lisTableDataSource.Add(obj)
            End If
        Next
        ' Bound only after parsing, so the grid shows the rows read from RuleValue at once.
        gcRuleTable.DataSource = lisTableDataSource
        ricboRule.Items.Clear()
        ' Lists the names currently shown in the property grid, including user-added ones, as the
        ' choices for the rule-name column.
        For Each PorperModel As ProperNameClass In CType(gvwPropertyNode.DataSource, List(Of ProperNameClass))
            ricboRule.Items.Add(PorperModel.mProperName)
        Next
    End Sub
    ''' <summary>
    ''' Set while the name combo handler fills sibling combos, so that CmbValue6_Leave skips
    ''' validation during those changes.
    ''' </summary>
    Dim isSelect As Boolean = False

    ''' <summary>
    ''' Reacts to a name combo in a condition line. Either it clears the whole Tag group, or it
    ''' configures that group's value and operator combos from the chosen property node.
    ''' </summary>
    Private Sub CmbProperName1_SelectedIndexChanged(sender As Object, e As EventArgs)
        isSelect = True
        Dim cmb As ComboBox = CType(sender, ComboBox)
        ' The empty choice resets the line. Every combo in the group loses its text, and value
        ' combos lose their items and become editable again.
        If cmb.Text.ToString = "" AndAlso cmb.Tag.ToString <> "" Then
            Dim str As String = cmb.Tag.ToString
            If ControDic.ContainsKey(str) Then
                For Each com As ComboBox In ControDic(str)
                    com.Text = ""
                    If com.Name.Contains("CmbValue") Then
                        com.Items.Clear()
                        com.DropDownStyle = ComboBoxStyle.DropDown
                    End If
                Next
            End If
            isSelect = False
            Exit Sub
        End If
        ' A name that is not in ProperNodedic1 leaves the other combos untouched.
        If cmb.Text.ToString <> "" AndAlso cmb.Tag.ToString <> "" Then
            If Not ProperNodedic1.ContainsKey(cmb.Text.ToString) Then
                isSelect = False
                Exit Sub
            End If
            Dim ProperNode As System.Xml.XmlElement = ProperNodedic1(cmb.Text.ToString)
            Dim str As String = cmb.Tag.ToString
            Dim ProperStyle As String = ProperNode.GetAttribute("textType")    '属性类型
            Dim mCalculator As String = ProperNode.GetAttribute("calc")        '计算符
            Dim textType As String = ProperNode.GetAttribute("isEdit")         '可编辑
            Dim mValue As String = ProperNode.GetAttribute("Value")            '值
            Dim ProperType As String = ProperNode.GetAttribute("textType")     '属性类型

            If ControDic.ContainsKey(str) Then
                For Each com As ComboBox In ControDic(str)
                    ' The value combo's style follows the property type: a list, locked to its
                    ' items when isEdit is "否", or a simple text box for text and double.
                    If com.Name.Contains("CmbValue") Then

                        com.Items.Clear()
                        com.DropDownStyle = ComboBoxStyle.DropDown

                        Select Case ProperStyle.ToLower
                            Case "list"
                                com.Items.AddRange(ProperNode.GetAttribute("listvalue").Split("；"))
                                If textType = "否" Then
                                    com.DropDownStyle = ComboBoxStyle.DropDownList
                                End If

                            Case "text", "double"
                                com.DropDownStyle = ComboBoxStyle.Simple
                        End Select

                    End If
                    ' The operator and the value are preset from the node's calc and Value
                    ' attributes, whatever the property type.
                    If com.Name.Contains("CbmCalc") Then
                        com.Text = mCalculator
                    End If
                    If com.Name.Contains("CmbValue") Then
                        com.Text = mValue
                    End If
                Next
            End If
        End If
        ' Reset on every path, so the Leave validation works again after this handler finishes.
        isSelect = False


    End Sub

    ''' <summary>
    ''' Removes every rule row. OkDic and the stored table are not changed here.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        lisTableDataSource.Clear()
        gvwTableData.RefreshData()
    End Sub

    ''' <summary>
    ''' Adds an empty rule row and focuses it. The new row is last, so its handle is Count - 1.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Dim obj As New RuleTableData
        obj.RuleName = ""
        obj.RuleStyle = ""
        obj.RuleValue = ""
        lisTableDataSource.Add(obj)
        gvwTableData.RefreshData()
        gvwTableData.FocusedRowHandle = lisTableDataSource.Count - 1
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' Removes the selected rows from the bound lisTableDataSource.
        gvwTableData.DeleteSelectedRows()
        gvwTableData.RefreshData()
    End Sub

    ''' <summary>
    ''' Confirm button. It copies the rule rows into OkDic and then rewrites this system and
    ''' component's stored row from the user-added properties now in the grid.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        For Each OneRule As RuleTableData In lisTableDataSource
            Dim onData As New ProperDataClass
            onData.ProperName = OneRule.RuleName
            onData.Calc = OneRule.RuleStyle
            onData.Value = OneRule.RuleValue
            OkDic.Add(onData)
        Next
        ' Rebinds the property grid, so that lissss below holds the current merged list.
        RefreshGridViewData()
        Dim lissss As List(Of ProperNameClass) = gvwPropertyNode.DataSource
        ' Delete and insert keep at most one row per system and component.
        Dim delsql As String = "DELETE FROM CustomlRuleData WHERE SystemName = ? AND ComponentName = ?;"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(systemName, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(componentNma, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(delsql, New DataSet, "")
        ' Each deletable name is prefixed with a comma. For example, names X and Y give ",X,Y",
        ' and the empty first item is skipped when the value is read back.
        Dim data1 As String = ""
        For Each item As ProperNameClass In lissss
            If item.IsCanDelete Then
                data1 = data1 & "," & item.mProperName
            End If

        Next
        Dim inssql As String = "insert into CustomlRuleData values(?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(systemName, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(componentNma, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(data1, Nothing, Nothing, Nothing)
        ' The fourth column, AllAddProperty, is written as an empty string here.
        g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        Dim currentModel As ProperNameClass = gvwPropertyNode.GetFocusedRow()
        ' The focused user-added row is removed from the grid only. Its name is already included
        ' in data1, so it is still stored.
        If currentModel IsNot Nothing AndAlso currentModel.IsCanDelete Then
            gvwPropertyNode.DeleteSelectedRows()
        End If
        g_db.QueryInterfacePara(inssql, New DataSet, "")
        ' Closes the modal dialog. The caller then reads OkDic.
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Checks a value combo when focus leaves it. The value is cleared if its line has no property
    ''' name, and for a double-type property a non-numeric entry is rejected.
    ''' </summary>
    Private Sub CmbValue6_Leave(sender As Object, e As EventArgs)
        ' Skipped while CmbProperName1_SelectedIndexChanged is filling the combos, so programmatic
        ' changes are not validated.
        If isSelect Then
            Exit Sub
        End If
        If TryCast(sender, ComboBox) Is Nothing Then

            Exit Sub
        End If
        Dim cmb As ComboBox = CType(sender, ComboBox)
        Dim tagname As String = cmb.Tag.ToString

        If ControDic.ContainsKey(tagname) Then
            For i As Integer = 0 To ControDic(tagname).Count - 1
                ' Only the first name combo in the Tag group is checked; the Exit Sub below stops
                ' after it.
                If ControDic(tagname)(i).Name.Contains("CmbProperName") Then
                    ' A value with no property name on its line is discarded.
                    If ControDic(tagname)(i).Text.ToString = "" Then
                        cmb.Text = ""
                    Else

                        Dim propername = ControDic(tagname)(i).Text.ToString


                        If ProperNodedic1.ContainsKey(propername) Then
                            Dim ProperNode As System.Xml.XmlElement = ProperNodedic1(propername)
                            ' Only double-typed properties are checked, with IsNumeric. An empty
                            ' entry is allowed.
                            Dim Type1 As String = ProperNode.GetAttribute("textType")
                            '在条件设置内验证输入内容是否符合类型
                            If Type1.ToLower = "double" Then
                                Dim str1 As String = cmb.Text.ToString
                                If str1 <> "" Then
                                    If Not IsNumeric(str1) Then
                                        MsgBox("请输入数字！", MsgBoxStyle.OkOnly, "提示")
                                        ' Restores the text kept in EnterValue after the warning.
                                        cmb.Text = EnterValue
                                    End If
                                End If
                            End If
                        End If
                    End If
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the property grid from PreListData plus the names stored for this system and
    ''' component. Names found in the XML are added for good; names not found are built only for
    ''' this call. If the table does not exist yet, it is created and the grid binding is left
    ''' unchanged.
    ''' </summary>
    Private Sub RefreshGridViewData()
        Dim dataList As New List(Of ProperNameClass)
        dataList.AddRange(PreListData)
        ' With no base properties there is nothing to show and no template for unknown names, so
        ' the database is not touched.
        If dataList.Count = 0 Then Exit Sub
        ' Names already listed. It prevents duplicates across PreListData, earlier calls and
        ' repeated stored names.
        Dim nnn As New HashSet(Of String)
        For Each itemName As ProperNameClass In dataList

            nnn.Add(itemName.mProperName)
        Next
        Dim queryStr As String = "select * from CustomlRuleData"


        Dim updateds As DataSet = New DataSet()
        ' The select serves as an existence probe: a false result is taken to mean the table is
        ' missing.
        Dim istableExit As Boolean = g_db.ExecSQLPara(queryStr, True, "", CommandType.Text)
        If Not istableExit Then
            g_db.ExecSQLPara("create table CustomlRuleData(SystemName NVARCHAR(50),ComponentName NVARCHAR(50) ,AddedProperty NVARCHAR(2000),AllAddProperty NVARCHAR(2000))", True, "", CommandType.Text)
        Else
            ' The whole table is read and filtered in code. Only the first row matching both
            ' componentNma and systemName is used.
            g_db.QueryInterfacePara(queryStr, updateds, "")
            For Each Drow As DataRow In updateds.Tables(0).Rows
                Dim componentName As String = Drow("ComponentName").ToString
                Dim systName As String = Drow("SystemName").ToString
                If componentName.Equals(componentNma) Then
                    If Not systName.Equals(systemName) Then
                        Continue For
                    End If

                    ' Stored text such as ",A,B" splits into "", "A" and "B"; the empty item is
                    ' skipped.
                    Dim propList As String() = Drow("AddedProperty").ToString.Split(",")
                    For Each onePropName As String In propList
                        If String.IsNullOrEmpty(onePropName) Then
                            Continue For
                        End If
                        If nnn.Contains(onePropName) Then
                            Continue For
                        End If
                        nnn.Add(onePropName)
                        Dim pFind As Boolean = False
                        ' A match is looked up in every class of the document, not only in
                        ' ClassName, and the first matching node is used.
                        For Each ChildElem As System.Xml.XmlElement In ShapeNode2.ChildNodes
                            For Each PropertyNode As System.Xml.XmlElement In ChildElem.ChildNodes
                                Dim mDetafultValue As String = PropertyNode.GetAttribute("Name")
                                If Not mDetafultValue.Equals(onePropName) Then
                                    Continue For
                                End If
                                Dim mValue As String = PropertyNode.GetAttribute("Value")     '值
                                Dim mCalculator As String = PropertyNode.GetAttribute("calc")   '计算符
                                Dim ProperType As String = PropertyNode.GetAttribute("textType")   '属性类型
                                Dim condition As String = PropertyNode.GetAttribute("condition")      'condition
                                Dim listvalue As String = PropertyNode.GetAttribute("listvalue")      'listvalue
                                Dim unit As String = PropertyNode.GetAttribute("unit")      'unit
                                If Not ProperNodedic1.ContainsKey(onePropName) Then
                                    ProperNodedic1.Add(onePropName, PropertyNode)
                                End If
                                Dim propModel As New ProperNameClass(onePropName, mValue, mCalculator, ProperType, condition, listvalue, unit)
                                ' Marks the row as user-added. Deletion and saving act only on
                                ' such rows, and the star in DisplayName tells them apart in the
                                ' grid.
                                propModel.IsCanDelete = True
                                propModel.DisplayName = "*" + onePropName
                                ' Added to PreListData as well, so that later calls already see
                                ' this name in nnn and do not search for it again.
                                PreListData.Add(propModel)
                                dataList.Add(propModel)
                                ricboRule.Items.Add(onePropName)
                                pFind = True
                                Exit For
                            Next
                            If pFind Then
                                Exit For
                            End If
                        Next
                        If Not pFind Then
                            ' A name that is not in the XML copies its value, operator, type,
                            ' condition, list values and unit from the first listed property. It
                            ' goes only into this call's list, so it is rebuilt on every refresh.
                            Dim firstM As ProperNameClass = dataList(0)

                            Dim propModel As New ProperNameClass(onePropName, firstM.mDetafultValue, firstM.mCalculator, firstM.textType, firstM.condition, firstM.listvalue, firstM.unit)
                            propModel.IsCanDelete = True
                            propModel.DisplayName = "*" + onePropName
                            dataList.Add(propModel)
                        End If
                    Next
                    ' Stops after the first matching row.
                    Exit For
                End If

            Next
            ' Rebinding gives the grid a new list object, so callers must read
            ' gvwPropertyNode.DataSource again after this call.
            gcPropertyNode.DataSource = dataList
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Filters the property grid by substring of the property name after a fresh rebuild; empty
    ''' text shows every property. The filtered list becomes the DataSource, so later code that
    ''' reads DataSource sees only the filtered rows.
    ''' </summary>
    Private Sub TextEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles TextEdit1.EditValueChanged

        Dim currentJzDic As New List(Of ProperNameClass)
        RefreshGridViewData()
        Dim currenShapePropertyList As List(Of ProperNameClass) = gcPropertyNode.DataSource
        If TextEdit1.Text.ToString = "" Then
            TextEdit1.Text = Nothing
            For Each ppName As ProperNameClass In currenShapePropertyList
                currentJzDic.Add(ppName)
            Next
        Else
            For Each ppName As ProperNameClass In currenShapePropertyList
                If ppName.mProperName.Contains(TextEdit1.Text.ToString) Then
                    currentJzDic.Add(ppName)
                End If

            Next
        End If


        gcPropertyNode.DataSource = currentJzDic

    End Sub

    ''' <summary>
    ''' Double-clicking a property row adds it as a rule, like the add-rule button.
    ''' </summary>
    Private Sub GridView1_DoubleClick(sender As Object, e As EventArgs) Handles gvwPropertyNode.DoubleClick
        btnAddRule_Click(sender, New EventArgs)
    End Sub

    ''' <summary>
    ''' Opens the property-set dialog with the names from propertyData that are not in the grid yet.
    ''' If the dialog returns OK, the grid and the rule-name choices are rebuilt.
    ''' </summary>
    Private Sub btnNameAdd_Click(sender As Object, e As EventArgs) Handles btnNameAdd.Click
        Dim modelDic As New HashSet(Of String)

        Dim currenShapePropertyList As List(Of ProperNameClass) = gvwPropertyNode.DataSource
        ' An empty grid list stops here, before the dialog.
        If currenShapePropertyList.Count = 0 Then
            Exit Sub
        End If
        Dim allPropModel As New HashSet(Of String)
        For Each prp As ProperNameClass In currenShapePropertyList
            allPropModel.Add(prp.mProperName)
        Next
        Dim allUserModel As String = ""
        ' Unlisted names are prepended. For example, with "A,B,C" and B already shown, the result
        ' is "C,A," with a trailing comma.
        For Each ppp As String In propertyData.Split(",")
            If allPropModel.Contains(ppp) Then
                Continue For
            Else
                allUserModel = ppp + "," + allUserModel
            End If
        Next
        ' The dialog receives the component, the system and the candidate names. IsAz, g_db and
        ' IsJz are passed on before it is shown.
        Dim rulepropertyFrm As New RuleSetPropertySetFrom(componentNma, systemName, allUserModel)
        rulepropertyFrm.isAz = IsAz
        rulepropertyFrm.g_db = g_db
        rulepropertyFrm.IsJz = IsJz
        Dim ddd As DialogResult = rulepropertyFrm.ShowDialog
        ' Only an OK result triggers a rebuild, which picks up whatever the dialog stored.
        If ddd = Windows.Forms.DialogResult.OK Then
            RefreshGridViewData()
            ricboRule.Items.Clear()
            For Each PorperModel As ProperNameClass In CType(gvwPropertyNode.DataSource, List(Of ProperNameClass))
                ricboRule.Items.Add(PorperModel.mProperName)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Comma-separated list of all candidate user property names. It filters the names offered in
    ''' btnNameAdd_Click and is stored as AllAddProperty on delete.
    ''' </summary>
    Public Property propertyData As String
    ''' <summary>
    ''' Removes the selected user-added properties, then rewrites this system and component's stored
    ''' row from the remaining user-added names.
    ''' </summary>
    Private Sub btnNameDelete_Click(sender As Object, e As EventArgs) Handles btnNameDelete.Click
        Dim SelectedRowList As Integer() = gvwPropertyNode.GetSelectedRows()
        Dim canDeleteList As New List(Of ProperNameClass)
        For Each intRowIndex As Integer In gvwPropertyNode.GetSelectedRows()
            Dim prop1 As ProperNameClass = gvwPropertyNode.GetRow(intRowIndex)
            If prop1.IsCanDelete Then
                canDeleteList.Add(prop1)
            End If
        Next
        ' VB names are case-insensitive, so this local hides the PreListData field; Me.PreListData
        ' below reaches the field. The local is the grid's bound list.
        Dim preListdata As List(Of ProperNameClass) = gvwPropertyNode.DataSource
        Dim currenShapePropertyList As New List(Of ProperNameClass)
        For Each prp As ProperNameClass In preListdata
            If prp.IsCanDelete Then
                currenShapePropertyList.Add(prp)
            End If
        Next
        ' Each removed row leaves the grid list, the base list and the remaining list. Rows
        ' without IsCanDelete were never collected, so XML-defined properties are never removed.
        For Each prp1 As ProperNameClass In canDeleteList
            preListdata.Remove(prp1)
            Me.PreListData.Remove(prp1)
            currenShapePropertyList.Remove(prp1)
        Next
        Dim delsql As String = "DELETE FROM CustomlRuleData WHERE SystemName = ? AND ComponentName = ?;"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(systemName, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(componentNma, Nothing, Nothing, Nothing)
        ' The old row is deleted before the insert, so the table keeps at most one row per system
        ' and component.
        Dim ischanged As Boolean = g_db.ExecSQLPara(delsql, True, "", CommandType.Text)
        Dim inssql As String = "insert into CustomlRuleData values(?,?,?,?)"
        Dim data1 As String = ""
        ' Builds the same leading-comma format as Button2_Click, but only from the user-added rows
        ' that remain.
        For Each item As ProperNameClass In currenShapePropertyList
            data1 = data1 & "," & item.mProperName
        Next
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(systemName, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(componentNma, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(data1, Nothing, Nothing, Nothing)
        ' Unlike Button2_Click, this path stores propertyData in the AllAddProperty column.
        g_db.SqlParameters.Add(propertyData, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(inssql, True, "", CommandType.Text)


        ' The rule-name choices are rebuilt from the grid's current list, so removed names can no
        ' longer be picked for a rule.
        ricboRule.Items.Clear()
        For Each PorperModel As ProperNameClass In CType(gvwPropertyNode.DataSource, List(Of ProperNameClass))
            ricboRule.Items.Add(PorperModel.mProperName)
        Next
        gvwPropertyNode.RefreshData()

    End Sub
    ''' <summary>
    ''' 记录双击头条件设置界面时文本框输入的值
    ''' </summary>
    Private EnterValue As String = ""
End Class
