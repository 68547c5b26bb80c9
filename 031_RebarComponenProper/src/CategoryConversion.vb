' Dialog that lists, for one level at a time, the Revit types of each category named in the XML
' config, lets the user pick a gjys value for each type, and writes those values to the rebar
' database. Init must run before the form loads, because Load reads m_doc to load the type rules,
' fill the level combo box and build the category tree. LoadFloorFamilyIns reads a level's
' instances once and groups them by type. It caches TypeConverClass entries in m_AllElemCol and
' the instances in m_TypeElemCol, both keyed by level id. Grid edits, batch edits, rule
' application and level copying all change those cached entries, and ApplyGSLB writes the values
' of every cached level back through SqlRebarData.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RaldaZa.NetExtension
Imports DevExpress.XtraGrid.Views
Imports RebarEngine
Imports RebarFunc
Imports RevitLib
Imports SqlDbOperating
Imports Func

Public Class CategoryConversion

#Region "字段"
    ''' <summary>
    ''' Set by Init; most Revit queries in this form read it, so Init has to come before the form is
    ''' shown.
    ''' </summary>
    Private m_doc As Document = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application = Nothing
    ''' <summary>
    ''' Created in Init together with m_ExEvent; AllView_DoubleClick fills it with element ids
    ''' before raising the event.
    ''' </summary>
    Public m_Handler As CategoryConverEventHandler = Nothing
    Public m_ExEvent As ExternalEvent = Nothing

    ''' <summary>
    ''' Filled lazily by CategoryDic. As used here, each outer key is a tree category and each inner
    ''' entry maps an array of choosable gjys values to the name of the property that stores the
    ''' chosen value.
    ''' </summary>
    Private _CategoryDic As Dictionary(Of String, Dictionary(Of String(), String))
    Private _TreeClassTypes As String()
    ''' <summary>
    ''' Per level id string, a Collection keyed by category name whose items are Dictionary(type
    ''' element id, TypeConverClass), built by LoadFloorFamilyIns; a level absent here has not been
    ''' loaded.
    ''' </summary>
    Private m_AllElemCol As New Collection 'key:floorId
    ''' <summary>
    ''' Per level id string, a Collection keyed by type id string whose items are the List(Of
    ''' Element) instances of that type on the level, read by the double-click selection.
    ''' </summary>
    Private m_TypeElemCol As New Collection 'key:floorId
    ''' <summary>
    ''' Level Number to level element id string, first level per Number only; FloorCopyBtn_Click
    ''' takes its values as copy targets.
    ''' </summary>
    Private FloorDic As Dictionary(Of String, String)
    ''' <summary>
    ''' Combo label of each listed level, keyed by level id string, filled alongside the combo data.
    ''' </summary>
    Private ComFloorCol As Collection
    ''' <summary>
    ''' Last keyword stored by SearchBtn (lowercased) or cleared by RevertBtn; every reload passes
    ''' it to LoadTargetComponents.
    ''' </summary>
    Private searchKeyWord As String = ""
    ''' <summary>
    ''' Passed to LoadCategoryConverTypeRules on load and after the rule dialog; ApplyGSLB hands it
    ''' to IdentifyTheGSLB when a type has no gjys.
    ''' </summary>
    Private m_TypeRuleCol As Collection = Nothing
#End Region


#Region "属性"
    Public ReadOnly Property CategoryDic As Dictionary(Of String, Dictionary(Of String(), String))
        Get
            ' Read from XmlConfig on first access only; a class name that is not a key makes the
            ' indexer used in GetGjys, GetKey and AddCategoryType throw KeyNotFoundException.
            If _CategoryDic Is Nothing Then
                _CategoryDic = XmlConfig.ConfigTypeXml
            End If
            Return _CategoryDic
        End Get
    End Property

    Private ReadOnly Property TreeClassTypes As String()
        Get
            If _TreeClassTypes Is Nothing Then
                ' The config's key order fixes both the order of tree children and the order in
                ' which LoadFloorFamilyIns visits categories.
                _TreeClassTypes = CategoryDic.Keys.ToArray
            End If
            Return _TreeClassTypes
        End Get
    End Property
#End Region

#Region "类"
    ''' <summary>
    ''' One grid row: a type on one level with its database id and the gjys value chosen for it. The
    ''' shown caller passes the tree category as lx and, for 核心筒, the type's 构件 property as
    ''' className (otherwise the category again); deGjys keeps the value read when the level was
    ''' loaded, gjys the value being edited.
    ''' </summary>
    Public Class TypeConverClass
        Implements IComparable(Of TypeConverClass)
        ''' <summary>
        ''' Id returned by SqlRebarData.GetPudid for this type and level; ApplyGSLB updates the
        ''' database through it.
        ''' </summary>
        Public ReadOnly pid As Integer = 0
        Public ReadOnly name As String = ""
        Public ReadOnly lx As String = ""
        Public ReadOnly className As String = ""
        ''' <summary>
        ''' Revit type element id, also the key of the per-category dictionary in m_AllElemCol.
        ''' </summary>
        Public ReadOnly eleId As Integer = -1
        Public deGjys As String = ""
        Public gjys As String = ""
        Public JMXZ As String = ""

        Public Sub New(pid As Integer, lx As String, name As String, className As String, eleId As Integer, deGjys As String, gjys As String, JMXZ As String)
            Me.pid = pid
            Me.name = name
            Me.lx = lx
            Me.className = className
            Me.eleId = eleId
            Me.deGjys = deGjys
            Me.gjys = gjys
            Me.JMXZ = JMXZ
        End Sub
        ''' <summary>
        ''' Orders by name with StringOperate.CompareByCodePattern and falls back to the type id, so
        ''' two types with the same name and ids 101 and 205 sort 101 first.
        ''' </summary>
        Public Function CompareTo(other As TypeConverClass) As Integer Implements IComparable(Of TypeConverClass).CompareTo
            Dim cp As Integer = StringOperate.CompareByCodePattern(name, other.name, "", True)
            If cp = 0 Then
                cp = eleId.CompareTo(other.eleId)
            End If
            Return cp
        End Function
        Public Sub SetGjys(ByVal gjys As String)
            Me.gjys = gjys
        End Sub
        Public Sub New()

        End Sub
    End Class

#End Region

#Region "公共事件"
    ''' <summary>
    ''' Stores the document and creates the handler and the ExternalEvent used to act on the model
    ''' from this form.
    ''' </summary>
    Public Sub Init(ByVal m_doc As Document)
        Me.m_doc = m_doc
        m_app = m_doc.Application
        m_Handler = New CategoryConverEventHandler
        m_ExEvent = ExternalEvent.Create(m_Handler)
    End Sub

#End Region

    ''' <summary>
    ''' Rules are loaded first, then the level list, then the category tree, all before the user can
    ''' pick anything.
    ''' </summary>
    Private Sub CategoryConversion_Load(sender As Object, e As EventArgs) Handles Me.Load
        CategoryConverRuleClass.LoadCategoryConverTypeRules(m_TypeRuleCol)
        LoadProjectFloor()
        LoadTreeView()
    End Sub

#Region "私有事件"
    ''' <summary>
    ''' Each listed level is labeled with the elevation span up to the next entry of GetRevitFloor,
    ''' so the last entry is never listed. A level 1F at 0 followed by one at 3.6 shows as
    ''' "1F(0.000~3.600)". Levels without a Number are skipped.
    ''' </summary>
    Private Sub LoadProjectFloor()
        ComboBoxFloor.Items.Clear()
        ComFloorCol = New Collection
        FloorDic = New Dictionary(Of String, String)
        Dim bjIndex As Integer = 0
        Dim floorCol = RevitDBOClass.GetRevitFloor(m_doc)
        Dim InsFloorDic As New Dictionary(Of Integer, String)
        For i = 0 To floorCol.Count - 2
            Dim fm = floorCol(i)
            If fm.Number Is Nothing Or fm.Number = "" Then
                Continue For
            End If
            Dim fp = floorCol(i + 1)
            Dim fmins = fm.Number & "(" & Format(fm.mElevation, "0.000") & "~" &
                Format(fp.mElevation, "0.000") & ")"

            ComFloorCol.Add(fmins, fm.mElementId.ToString)
            ' If two levels share the same Number, the first one keeps the entry.
            If Not FloorDic.ContainsKey(fm.Number) Then
                FloorDic.Add(fm.Number, fm.mElementId.ToString)
            End If
            ' The combo value is the level id as Integer, read back everywhere with
            ' CInt(ComboBoxFloor.SelectedValue).
            InsFloorDic.Add(fm.mElementId.IntegerValue, fmins)
        Next
        ' With no listable level the combo is disabled and never gets a data source, which
        ' FloorCopyBtn_Click checks through SelectedValue Is Nothing.
        If InsFloorDic.Count > 0 Then
            Dim bs = New BindingSource
            bs.DataSource = InsFloorDic
            ComboBoxFloor.DataSource = bs
            ComboBoxFloor.ValueMember = "Key"
            ComboBoxFloor.DisplayMember = "Value"
            ComboBoxFloor.Enabled = True
            Return
        End If
        ComboBoxFloor.Enabled = False
    End Sub
    ''' <summary>
    ''' Root 工程 with one child per category; FloorCopyBtn_Click treats a selected root (no Parent)
    ''' as all categories.
    ''' </summary>
    Private Sub LoadTreeView()
        TreeViewClassName.Nodes.Clear()
        Dim rootNode = TreeViewClassName.Nodes.Add("工程")
        For Each str In TreeClassTypes
            rootNode.Nodes.Add(str)
        Next
        TreeViewClassName.ExpandAll()
    End Sub

    ''' <summary>
    ''' Loads a level at most once: later calls return on the cache hit, so database changes made
    ''' after the first load are not read again by this form.
    ''' </summary>
    Private Sub LoadFloorFamilyIns(floorId As Integer)
        If m_AllElemCol.Contains(floorId.ToString) Then
            Return
        End If
        Dim floorLevel = CType(PubModule.doc.GetElement(New ElementId(floorId)), Level)
        Dim allElmCol As New Collection
        Dim typeIdCol As New Collection
        For Each className In TreeClassTypes
            Dim curClName = className
            ' 核心筒 has no Revit class of its own here; its instances and types are queried as 墙 but
            ' stored under 核心筒.
            If className = "核心筒" Then
                curClName = "墙"
            End If
            Dim elemCol = GetElementByClassNames(floorLevel, curClName)
            ' A category with no instances or no types on this level gets no entry in allElmCol,
            ' which is why readers check Contains before indexing.
            If elemCol.Count = 0 Then
                Continue For
            End If
            Dim typeCol = GetElementType(curClName)
            If typeCol.Count = 0 Then
                Continue For
            End If
            ' Groups instances by type id string; typeIdCol is shared by all categories of this
            ' level and becomes its m_TypeElemCol entry.
            For Each elem In elemCol
                Dim typeId = elem.GetTypeId.ToString
                If typeIdCol.Contains(typeId) Then
                    DirectCast(typeIdCol.Item(typeId), List(Of Element)).Add(elem)
                Else
                    Dim lt As New List(Of Element)
                    lt.Add(elem)
                    typeIdCol.Add(lt, typeId)
                End If
            Next

            Dim tcCol As New List(Of TypeConverClass)
            For Each typeElem In typeCol
                If typeIdCol.Contains(typeElem.Id.ToString) Then
                    ' Inserts the level's item for this type only when IsRepeatIns_cpt_item finds
                    ' none, so reloading adds no duplicate rows; GetPudid then looks up the id for
                    ' this type and level.
                    Dim pid = DBOperationClass.GetPub_cpt_ItemId(typeElem.Id.IntegerValue, typeElem.Name, className)
                    If SqlRebarData.IsRepeatIns_cpt_item(pid, floorId) = False Then
                        SqlRebarData.Insert_Ins_cpt_item(floorId, DBOperationClass.GetPub_cpt_ItemId(typeElem.Id.IntegerValue, typeElem.Name, className))
                    End If
                    Dim typeName = typeElem.Name
                    Dim tpid = SqlRebarData.GetPudid(CInt(typeElem.Id.ToString), floorId)
                    Dim colValues As Collection = Nothing
                    ' Property values keyed by property name, as GetGjys reads them.
                    colValues = RebarDbClass.GetNewProperCol(m_doc, Nothing, tpid, 0, floorId)
                    Dim fstr = ""
                    Dim gjys = ""
                    Dim jmxz = ""
                    ' fstr gets the stored value whenever the property exists; gjys takes it only
                    ' when GetGjys also finds database rows, so a type can start with deGjys set
                    ' and gjys empty, which ApplyGSLB later fills from rules or deGjys.
                    If GetGjys(tpid, className, colValues, fstr, jmxz) Then
                        gjys = fstr
                    End If
                    ' Types with no value, or one containing 未知, are dropped from both the listing
                    ' and typeIdCol, so double-click cannot select their instances.
                    If String.IsNullOrWhiteSpace(fstr) OrElse fstr.Contains("未知") Then
                        typeIdCol.Remove(typeElem.Id.ToString)
                        Continue For
                    End If
                    Dim gslb As String = className
                    If className = "核心筒" Then
                        ' For 核心筒 the row's className is the type's 构件 property, which
                        ' AddCategoryType reads to pick the option list.
                        gslb = RevitDBOClass.GetPropertyValue(typeElem, "构件", m_doc)
                    End If
                    Dim bj As New TypeConverClass(tpid, className, typeName, gslb, typeElem.Id.IntegerValue, fstr, gjys, jmxz)
                    tcCol.Add(bj)
                Else
                    '图中没有该类型则不添加，划分时不创建新的族类型
                End If
            Next
            ' Sorting before filling the dictionary sets its insertion order to the CompareTo
            ' order: name pattern, then type id.
            tcCol.Sort()
            Dim tcDic As New Dictionary(Of Integer, TypeConverClass)
            For Each tc In tcCol
                tcDic.Add(tc.eleId, tc)
            Next
            allElmCol.Add(tcDic, className)
        Next
        ' Both caches are written only after all categories are done, so an exception mid-load
        ' leaves the level uncached and the next call starts over; database inserts already made
        ' stay.
        m_AllElemCol.Add(allElmCol, floorId.ToString)
        m_TypeElemCol.Add(typeIdCol, floorId.ToString)
    End Sub
    ''' <summary>
    ''' A category entry may list several Revit class names separated by commas; results of each are
    ''' concatenated in that order, duplicates kept.
    ''' </summary>
    Private Function GetElementByClassNames(floorLevel As Level, classNames As String) As List(Of Element)
        Dim lx = classNames.Split(","c)
        Dim allCol As New List(Of Element)
        For Each str In lx
            Dim elemCol = GetRevitElementClass.GetElementByClassName(m_doc, str, floorLevel)
            allCol.AddRange(elemCol)
        Next
        Return allCol
    End Function
    ''' <summary>
    ''' Same comma split as GetElementByClassNames, for type elements instead of instances.
    ''' </summary>
    Private Function GetElementType(classNames As String) As List(Of Element)
        Dim lx = classNames.Split(","c)
        Dim allCol As New List(Of Element)
        For Each str In lx
            Dim elemCol = GetRevitElementClass.GetElementType(m_doc, str)
            allCol.AddRange(elemCol)
        Next
        Return allCol
    End Function

    ''' <summary>
    ''' The property name is the first value of the category's config entry, the same name GetKey
    ''' returns. reType gets that property's value when colValues has it, and for 集水坑 JMXZ is also
    ''' read. Returns True only when Load_ins_cpt_item_rebar_property yields at least one row for
    ''' pid and that property; a null result, no table or no rows all count as not found.
    ''' </summary>
    Private Function GetGjys(pid As Integer, className As String, colValues As Collection, ByRef reType As String, ByRef JMXZ As String) As Boolean
        Dim colProperName As String = ""
        Dim typeId = CategoryDic(className).Values.FirstOrDefault
        If className = "集水坑" Then
            If colValues.Contains(typeId) Then
                colProperName = typeId
                reType = colValues(colProperName).ToString

            End If
            If colValues.Contains("JMXZ") Then
                JMXZ = colValues("JMXZ").ToString
            End If
        Else
            If colValues.Contains(typeId) Then
                colProperName = typeId
                reType = colValues(colProperName).ToString
            End If
        End If


        Dim ds = SqlRebarData.Load_ins_cpt_item_rebar_property(pid, colProperName)
        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Changing level reloads the grid with the current keyword.
    ''' </summary>
    Private Sub ComboBoxFloor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxFloor.SelectedIndexChanged
        LoadTargetComponents(searchKeyWord)
    End Sub

    ''' <summary>
    ''' The highlight is drawn by hand: every node is reset to white recursively, then the selected
    ''' one is colored.
    ''' </summary>
    Private Sub TreeViewClassName_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeViewClassName.AfterSelect
        For Each node As TreeNode In TreeViewClassName.Nodes
            ResetNodeBackColor(node)
        Next
        Dim backcolor = System.Drawing.Color.FromArgb(51, 153, 255)
        TreeViewClassName.SelectedNode.BackColor = backcolor
        LoadTargetComponents(searchKeyWord)

    End Sub
    ''' <summary>
    ''' Recurses through all descendants; LoadTreeView builds only a root and one level of children.
    ''' </summary>
    Public Sub ResetNodeBackColor(ByVal node As TreeNode)
        node.BackColor = System.Drawing.Color.White
        If node.Nodes.Count > 0 Then  '如果存在下级节点
            '对下级的每一个子节点递归调用自身
            For Each chlidNode As TreeNode In node.Nodes
                ResetNodeBackColor(chlidNode)
            Next
        End If
    End Sub

#Region "修改构件的规则"
    ''' <summary>
    ''' Only edits to the gjys column are kept; the row's lx names the category dictionary and eleId
    ''' the type within it.
    ''' </summary>
    Private Sub AllView_CellValueChanged(sender As Object, e As Base.CellValueChangedEventArgs) Handles AllView.CellValueChanged
        If e.Column.FieldName <> "gjys" Then Return
        Dim eleid = CInt(AllView.GetDataRow(e.RowHandle)("eleId").ToString)
        Dim className = AllView.GetDataRow(e.RowHandle)("lx").ToString
        Dim gjys = AllView.GetDataRow(e.RowHandle)("gjys").ToString
        '需要将修改都保存起来
        RefreshDataList(eleid, className, gjys)
    End Sub
    ''' <summary>
    ''' Changes only the selected level's cache and requires that LoadFloorFamilyIns has loaded it;
    ''' the database is updated later by ApplyGSLB.
    ''' </summary>
    Private Sub RefreshDataList(eleId As Integer, className As String, gjys As String)
        Dim floorId = CInt(ComboBoxFloor.SelectedValue)
        Dim floorList = DirectCast(m_AllElemCol.Item(floorId.ToString), Collection)
        Dim eleCol = DirectCast(floorList(className), Dictionary(Of Integer, TypeConverClass))
        eleCol(eleId).gjys = gjys
        ' A Collection item has no setter, so the same dictionary is removed and added back under
        ' its key, which moves that key to the end of the level's Collection.
        floorList.Remove(className)
        floorList.Add(eleCol, className)
    End Sub


    ''' <summary>
    ''' Options are loaded only when exactly one row is selected; with several rows the previous
    ''' list stays.
    ''' </summary>
    Private Sub AllView_SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles AllView.SelectionChanged
        If AllView.SelectedRowsCount > 1 Then Return
        If AllView.SelectedRowsCount = 1 Then
            Dim className = AllView.GetDataRow(AllView.GetSelectedRows.First)("className").ToString
            Dim jmxz = AllView.GetDataRow(AllView.GetSelectedRows.First)("JMXZ").ToString
            AddCategoryType(className, jmxz)
        End If

    End Sub
    ''' <summary>
    ''' Fills the grid's combo editor from an option array in the row's category entry. A className
    ''' of 墙 uses the 核心筒 entry; for 集水坑 the second key's array is used when JMXZ contains 未知, else
    ''' the first; other categories use the first key.
    ''' </summary>
    Private Sub AddCategoryType(pClassName As String, JMXZ As String)
        RepositoryItemComboBox1.Items.Clear()

        Dim typeArr As String() = Nothing
        If "墙".Contains(pClassName) Then pClassName = "核心筒"
        Dim pDic = CategoryDic(pClassName)
        If pClassName = "集水坑" Then
            If JMXZ.Contains("未知") Then
                typeArr = pDic.Keys(1)
            Else
                typeArr = pDic.Keys(0)
            End If
        Else
            typeArr = pDic.Keys.FirstOrDefault
        End If
        For i = 0 To typeArr.Length - 1
            RepositoryItemComboBox1.Items.Add(typeArr(i))
        Next
    End Sub

    ''' <summary>
    ''' Gathers the instances of every selected type on the selected level from m_TypeElemCol and
    ''' hands them to the handler in "List" mode.
    ''' </summary>
    Private Sub AllView_DoubleClick(sender As Object, e As EventArgs) Handles AllView.DoubleClick
        If AllView.SelectedRowsCount = 0 Then Return
        Dim floorId = CInt(ComboBoxFloor.SelectedValue)
        Dim typeElemCol As Collection = CType(m_TypeElemCol(floorId.ToString), Collection)
        Dim elemCol As New List(Of ElementId)
        For Each row In AllView.GetSelectedRows.ToList
            Dim typeId = New ElementId(CInt(AllView.GetDataRow(row)("eleId").ToString))
            If typeElemCol.Contains(typeId.ToString) Then
                Dim eleCol = DirectCast(typeElemCol(typeId.ToString), List(Of Element))
                For Each elem In eleCol
                    ' Elements deleted since the level was cached fail IsValidObject and are
                    ' skipped.
                    If elem.IsValidObject Then
                        elemCol.Add(elem.Id)
                    End If
                Next
            End If
        Next
        m_Handler.init(Nothing, m_doc, "List")
        m_Handler.mListElem = elemCol
        ' Raise only queues the request; Revit calls the handler later in its API context, so the
        ' model is untouched when this method returns.
        m_ExEvent.Raise()
    End Sub

#End Region

#Region "增查改"
    '展开树
    Private Sub UnfoldTreeBtn_Click(sender As Object, e As EventArgs) Handles UnfoldTreeBtn.Click
        TreeViewClassName.ExpandAll()
    End Sub
    '收缩树
    Private Sub shrinkTreeBtn_Click(sender As Object, e As EventArgs) Handles shrinkTreeBtn.Click
        TreeViewClassName.CollapseAll()
    End Sub
    '展开表格
    Private Sub UnfoldTableBtn_Click(sender As Object, e As EventArgs) Handles UnfoldTableBtn.Click
        AllView.ExpandAllGroups()
    End Sub
    '收缩表格
    Private Sub shrinkTableBtn_Click(sender As Object, e As EventArgs) Handles shrinkTableBtn.Click
        AllView.CollapseAllGroups()
    End Sub
    ''' <summary>
    ''' The placeholder text counts as no search, and a blank keyword becomes an empty
    ''' searchKeyWord; the keyword is lowercased before it is stored.
    ''' </summary>
    Private Sub SearchBtn_Click(sender As Object, e As EventArgs) Handles SearchBtn.Click
        Dim keyWord As String = TextBoxForKeyWord.Text.ToLower
        If TextBoxForKeyWord.Text = "请输入关键字" Then
            Return
        End If
        If String.IsNullOrWhiteSpace(keyWord) Then
            keyWord = ""
        End If
        searchKeyWord = keyWord
        LoadTargetComponents(searchKeyWord)
    End Sub
    ''' <summary>
    ''' Restores the gray placeholder and reloads with no keyword.
    ''' </summary>
    Private Sub RevertBtn_Click(sender As Object, e As EventArgs) Handles RevertBtn.Click
        TextBoxForKeyWord.Text = "请输入关键字"
        TextBoxForKeyWord.ForeColor = System.Drawing.Color.Gray
        searchKeyWord = ""
        LoadTargetComponents(searchKeyWord)
    End Sub
    ''' <summary>
    ''' Together with the Leave handler this emulates a placeholder: gray 请输入关键字 when empty, cleared
    ''' to black on focus.
    ''' </summary>
    Private Sub TextBoxForKeyWord_Enter(sender As Object, e As EventArgs) Handles TextBoxForKeyWord.Enter
        If TextBoxForKeyWord.Text = "请输入关键字" Then
            TextBoxForKeyWord.Text = ""
            TextBoxForKeyWord.ForeColor = System.Drawing.Color.Black
        End If
    End Sub
    Private Sub TextBoxForKeyWord_Leave(sender As Object, e As EventArgs) Handles TextBoxForKeyWord.Leave
        If TextBoxForKeyWord.Text = "" Then
            TextBoxForKeyWord.Text = "请输入关键字"
            TextBoxForKeyWord.ForeColor = System.Drawing.Color.Gray
        End If
    End Sub
#End Region

#Region "底部操作按钮"

    '分类规则
    Private Sub ClassifyRulesBtn_Click(sender As Object, e As EventArgs) Handles ClassifyRulesBtn.Click
        ' On OK the rules are reloaded both here and in RebarDbUtility.m_TypeRuleCol, then the
        ' grid is refreshed; any other result changes nothing.
        Dim ruleForm = New CategoryRuleForm
        Dim dr As DialogResult = ruleForm.ShowDialog(System.Windows.Forms.Control.FromHandle(Me.Handle))
        If dr = Windows.Forms.DialogResult.OK Then
            CategoryConverRuleClass.LoadCategoryConverTypeRules(m_TypeRuleCol)
            CategoryConverRuleClass.LoadCategoryConverTypeRules(RebarDbUtility.m_TypeRuleCol)
            LoadTargetComponents(searchKeyWord)
        End If
    End Sub

    '确定
    Private Sub OkBtn_Click(sender As Object, e As EventArgs) Handles OkBtn.Click
        ' Writes every cached type of every loaded level to the database before closing with OK.
        ApplyGSLB("")
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    '取消
    Private Sub CancleBtn_Click(sender As Object, e As EventArgs) Handles CancleBtn.Click
        ' Cache edits not yet applied are dropped; rows written by earlier Apply clicks and by
        ' LoadFloorFamilyIns stay in the database.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    '应用
    Private Sub ApplyBtn_Click(sender As Object, e As EventArgs) Handles ApplyBtn.Click
        ApplyGSLB("")
        LoadTargetComponents(searchKeyWord)
    End Sub
    ''' <summary>
    ''' Covers every loaded level, not only the selected one. A type is handled when keyNama is
    ''' blank or its name contains it, case-sensitively. Its value is gjys; if blank,
    ''' IdentifyTheGSLB is tried on the uppercased name; if still blank, deGjys. E.g. gjys empty, no
    ''' rule match, deGjys "X" saves "X". The result goes into gjys, deGjys and the database under
    ''' GetKey's property.
    ''' </summary>
    Private Sub ApplyGSLB(keyNama As String)
        Dim floorId = CInt(ComboBoxFloor.SelectedValue)
        Dim nodeText = TreeViewClassName.SelectedNode.Text
        Dim allClass = TreeClassTypes
        For Each floorCol As Collection In m_AllElemCol
            If floorCol Is Nothing OrElse floorCol.Count = 0 Then Continue For
            For Each classType In allClass
                If Not floorCol.Contains(classType) Then
                    Continue For
                End If
                Dim typeCol = DirectCast(floorCol(classType), Dictionary(Of Integer, TypeConverClass))
                Dim typeKey = GetKey(classType)
                Dim cloneTypeCol As New Dictionary(Of Integer, TypeConverClass)
                For Each newType In typeCol
                    Dim typeClass As TypeConverClass = newType.Value
                    Dim eleName = typeClass.name
                    If String.IsNullOrWhiteSpace(keyNama) OrElse eleName.Contains(keyNama) Then
                        Dim gslb = typeClass.gjys
                        If String.IsNullOrWhiteSpace(gslb) Then
                            CategoryConverRuleClass.IdentifyTheGSLB(m_TypeRuleCol, typeClass.name.ToUpper, classType, gslb)
                        End If
                        If String.IsNullOrWhiteSpace(gslb) Then
                            gslb = typeClass.deGjys
                        End If
                        '更新类型构件变量
                        typeClass.gjys = gslb
                        typeClass.deGjys = gslb
                        '更新数据库中的类型构件ins_cpt_item_rebar信息
                        Dim pId = typeClass.pid
                        SqlRebarData.UpdateIns_cpt_item_rebar_propertyValue(pId, typeKey, gslb)
                    End If
                    ' Every type goes into the new dictionary whether or not it matched, so
                    ' unmatched ones survive unchanged.
                    cloneTypeCol.Add(newType.Key, typeClass)
                Next
                floorCol.Remove(classType)
                floorCol.Add(cloneTypeCol, classType)
            Next
        Next
    End Sub
    '获取存储构件类型的属性名,用以保存后批量修改
    Private Function GetKey(className As String) As String
        Dim key As String = ""
        key = CategoryDic(className).Values.FirstOrDefault
        Return key
    End Function

    ''' <summary>
    ''' All selected rows must share one lx; for 集水坑 a JMXZ containing 未知 in any selected row is
    ''' passed on to BatchEditTypeForm. The chosen reType reaches only the cache through
    ''' RefreshDataList; Apply or OK writes it to the database.
    ''' </summary>
    Private Sub CategoryModifyBtn_Click(sender As Object, e As EventArgs) Handles CategoryModifyBtn.Click
        If AllView.SelectedRowsCount = 0 Then
            MsgBox("请选择构件！", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        Dim className As String = ""
        For Each row In AllView.GetSelectedRows.ToList
            Dim classN = AllView.GetDataRow(row)("lx").ToString
            If String.IsNullOrWhiteSpace(className) Then
                className = classN
            Else
                If className <> classN Then
                    MsgBox("请选择相同构件！", MsgBoxStyle.OkOnly, "提示")
                    Return
                End If
            End If
        Next
        'gjys:集水坑
        Dim havIncompatibility = False
        If className = "集水坑" Then
            For Each row In AllView.GetSelectedRows.ToList
                Dim jmxz = AllView.GetDataRow(row)("JMXZ").ToString
                If jmxz.Contains("未知") Then
                    havIncompatibility = True
                    Exit For
                End If
            Next
        End If
        Dim e_bjfl As BatchEditTypeForm = New BatchEditTypeForm
        e_bjfl.Init(className, havIncompatibility, CategoryDic)
        Dim dr = e_bjfl.ShowDialog(System.Windows.Forms.Control.FromHandle(Handle))
        If dr = Windows.Forms.DialogResult.OK Then
            Dim gslb = e_bjfl.reType
            If Not String.IsNullOrWhiteSpace(gslb) Then
                For Each row In AllView.GetSelectedRows.ToList
                    Dim eleid = CInt(AllView.GetDataRow(row)("eleId").ToString)
                    Dim rowClassName = AllView.GetDataRow(row)("lx").ToString
                    RefreshDataList(eleid, rowClassName, gslb)
                Next
                LoadTargetComponents(searchKeyWord)
            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' 楼层复制: the current floor's types of the selected class (all classes when the root 工程 is selected) go to
    ''' every other floor; the target floors are loaded first, as CopyTypeToOtherLevel needs them cached.
    ''' </summary>
    Private Sub FloorCopyBtn_Click(sender As Object, e As EventArgs) Handles FloorCopyBtn.Click
        If ComboBoxFloor.SelectedValue Is Nothing Then Return
        Dim oriFloor = CInt(ComboBoxFloor.SelectedValue)
        LoadFloorFamilyIns(oriFloor)
        Dim copyFloorDic As New Dictionary(Of String, String)
        ' Only the first level for each Number is a target; a level sharing its Number with an
        ' earlier one is neither loaded nor copied to.
        For Each floor In FloorDic
            If floor.Value = oriFloor.ToString Then Continue For
            LoadFloorFamilyIns(CInt(floor.Value))
            copyFloorDic.Add(floor.Key, floor.Value)
        Next
        Dim copyTypeList As New List(Of String)
        Dim node = TreeViewClassName.SelectedNode
        If node Is Nothing OrElse node.Parent Is Nothing Then
            copyTypeList.AddRange(TreeClassTypes)
        Else
            copyTypeList.Add(node.Text)
        End If
        CopyTypeToOtherLevel(oriFloor, copyFloorDic, copyTypeList)
        LoadTargetComponents(searchKeyWord)
    End Sub

    '楼层复制
    Private Sub CopyTypeToOtherLevel(oriFloor As Integer, copyFloorDic As Dictionary(Of String, String), copyTypeList As List(Of String))
        ' Pass one: per copied category, a map from type name to the source level's gjys; when two
        ' source types share a name, the first in dictionary order wins.
        Dim oriTypeGslbDic As New Dictionary(Of String, Dictionary(Of String, String)) ' (构件类型,Dic(构件名称,构件类型))
        Dim oriFloorDic = DirectCast(m_AllElemCol(oriFloor.ToString), Collection)
        For Each copyType In copyTypeList
            If Not oriFloorDic.Contains(copyType) Then Continue For
            Dim oriTypeDic = DirectCast(oriFloorDic(copyType), Dictionary(Of Integer, TypeConverClass))
            Dim tempGslbDic As New Dictionary(Of String, String)
            For Each themeTypeClass In oriTypeDic
                Dim themeTypeObj = themeTypeClass.Value
                Dim typeName = themeTypeObj.name
                If tempGslbDic.ContainsKey(typeName) Then
                    Continue For
                End If
                Dim gslb = themeTypeObj.gjys
                tempGslbDic.Add(typeName, gslb)
            Next
            oriTypeGslbDic.Add(copyType, tempGslbDic)
        Next

        ' Pass two: on each target level, types whose name is in the map take that gjys and the
        ' others keep theirs. Only gjys changes, so deGjys and the database wait for ApplyGSLB.
        ' E.g. a source type named KZ1 with "A" gives every KZ1 type on the targets "A".
        For Each tFloor In copyFloorDic
            Dim tFloorId = tFloor.Value
            Dim floorCol As Collection = CType(m_AllElemCol(tFloorId), Collection)
            ' A level loaded with no categories has an empty Collection and is skipped.
            If floorCol.Count = 0 Then
                Continue For
            End If
            For Each copyType In copyTypeList
                If Not floorCol.Contains(copyType) Then Continue For
                If Not oriTypeGslbDic.ContainsKey(copyType) Then
                    Continue For
                End If
                Dim typeCol = DirectCast(floorCol(copyType), Dictionary(Of Integer, TypeConverClass))
                Dim cloneTypeCol As New Dictionary(Of Integer, TypeConverClass)
                Dim typeKey = GetKey(copyType)
                Dim nameGslbDic = oriTypeGslbDic.Item(copyType) '将oriTypeGslbDic中的信息及存储到当前typeCol
                For Each newType In typeCol
                    Dim typeClass As TypeConverClass = newType.Value
                    Dim eleName = typeClass.name
                    If nameGslbDic.ContainsKey(eleName) Then
                        Dim gslb = nameGslbDic(eleName)
                        typeClass.gjys = gslb
                    End If
                    cloneTypeCol.Add(newType.Key, typeClass)
                Next
                floorCol.Remove(copyType)
                floorCol.Add(cloneTypeCol, copyType)
            Next
        Next
        ' Shown even when no type name matched.
        MsgBox("复制完成！", MsgBoxStyle.Information, "提示")
    End Sub
#End Region

    ''' <summary>
    ''' Clearing SelectedNode first makes selecting the root a change, so AfterSelect runs and
    ''' reloads the grid for the whole project even when the root was already selected.
    ''' </summary>
    Private Sub TreeViewClassName_AfterCollapse(sender As Object, e As TreeViewEventArgs) Handles TreeViewClassName.AfterCollapse
        Dim rootNode = TreeViewClassName.Nodes(0)
        TreeViewClassName.SelectedNode = Nothing
        TreeViewClassName.SelectedNode = rootNode
    End Sub

    ''' <summary>
    ''' Same root reselection as after a collapse, for the same reason.
    ''' </summary>
    Private Sub TreeViewClassName_AfterExpand(sender As Object, e As TreeViewEventArgs) Handles TreeViewClassName.AfterExpand
        Dim rootNode = TreeViewClassName.Nodes(0)
        TreeViewClassName.SelectedNode = Nothing
        TreeViewClassName.SelectedNode = rootNode
    End Sub
End Class
