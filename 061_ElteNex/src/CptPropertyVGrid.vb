' Shows one component's properties as editable rows in a DevExpress vertical grid and writes the
' edited values back into a string dictionary. FirstExecute supplies the parameter-type list and
' three system managers. InitPropertyLoad then takes the caller's dictionary, picks the ParamType
' matching its "构件类型" entry and builds one row per ParamProperty, plus a system tree-list row and
' a final "数量" row. Rows are named "Row_row_" plus the property's OldName, and that name ties
' together value updates, show/hide toggles and dictionary keys. Reading PropertyDic or HashID
' first copies visible row values back into the dictionary, and shape or size edits recompute the
' perimeter, area and volume rows through LinkageUpdateProperty.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.Az3D.Base
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports PeltaTia.CommonClass
Imports DevExpress.XtraVerticalGrid.Events

Public Class CptPropertyVGrid

#Region "Property"
    ''' <summary>
    ''' Each of the three managers supplies the system tree for a different group of speciality
    ''' codes in NewEditorRowTreeListSystemLoop; all three are set only by FirstExecute.
    ''' </summary>
    Private _elecSystemManager As AzSystemManager '------构件所处系统实例
    Private _hvacSystemManager As AzSystemManager '------构件所处系统实例
    Private _plumbingSystemManager As AzSystemManager '------构件所处系统实例

    ''' <summary>
    ''' ParamType whose Name equals the loaded dictionary's "构件类型"; its ParamPropertyList drives row
    ''' creation and the string conversions, so it must be non-Nothing before PropertyRowLoad runs.
    ''' </summary>
    Private _CurrCptParamType As ParamType = Nothing '------构件参数关系
    ''' <summary>
    ''' Searched by name on each load; it is set by FirstExecute, which therefore has to run before
    ''' InitPropertyLoad.
    ''' </summary>
    Private _CptParamTypeList As List(Of ParamType) = Nothing '------构件参数关系

    ''' <summary>
    ''' Rows keyed by OldName, plus "所属系统" and "数量"; it blocks a second row for the same key and is
    ''' the set that GetEditRowValueFillPropertyDic copies values back from.
    ''' </summary>
    Private _addEditRowDic As Dictionary(Of String, EditorRow) '------用于存放已添加的Row
    ''' <summary>
    ''' Holds the caller's own dictionary object by reference, so values written here are seen by
    ''' the caller too; keys are OldNames.
    ''' </summary>
    Private _propertyDic As Dictionary(Of String, String) '------用于存放构件的属性

    ''' <summary>
    ''' Last system picked in the tree list; reset on each load so one component's pick is not
    ''' applied to the next, and CellValueChanged puts it into the "所属系统" cell.
    ''' </summary>
    Private treeSelectModel As AzSystemBase

    Public ReadOnly Property PropertyDic As Dictionary(Of String, String)
        Get
            ' Syncs the grid into the dictionary first, so every read reflects what is on screen.
            GetEditRowValueFillPropertyDic()
            ' Makes sure "所属系统ID" exists afterwards, storing "" when the key is missing or its
            ' value is empty.
            If _propertyDic.ContainsKey("所属系统ID") AndAlso Not String.IsNullOrEmpty(_propertyDic("所属系统ID")) Then
                If _propertyDic.ContainsKey("所属系统ID") = "false" Then
                    _propertyDic("所属系统ID") = ""
                End If
            Else
                _propertyDic("所属系统ID") = ""
            End If

            Return _propertyDic
        End Get
    End Property
    Public ReadOnly Property HashID As Integer
        Get
            ' Goes through PropertyDic, so reading the hash also pulls the current grid values
            ' into the dictionary before hashing.
            Return GetPropertyHashID(PropertyDic)
        End Get
    End Property


    ''' <summary>
    ''' 按旧名称转换成字符串
    ''' </summary>
    ''' <param name="dic"></param>
    ''' <returns></returns>
    Private Function PropertyOldNameToString(ByVal dic As Dictionary(Of String, String)) As String
        ' Builds "key-value;" pairs keyed by OldName, in ParamPropertyList order, skipping
        ' properties absent from dic. Values with NumTag "是" go through Double.TryParse: for
        ' example, "12.50" under "开口宽度" gives "开口宽度-12.5;" and "abc" gives "开口宽度-0;". A component
        ' type must already be loaded.
        Dim info As String = ""
        Dim numV As Double = 0
        For Each cc In _CurrCptParamType.ParamPropertyList
            If dic.ContainsKey(cc.OldName) Then
                If cc.NumTag = "是" Then
                    numV = 0
                    Double.TryParse(dic(cc.OldName), numV)
                    info = String.Format("{0}{1}-{2};", info, cc.OldName, numV)
                Else
                    info = String.Format("{0}{1}-{2};", info, cc.OldName, dic(cc.OldName))
                End If

            End If
        Next
        Return info
    End Function
    ''' <summary>
    ''' 按构件ID转换成字符串
    ''' </summary>
    ''' <param name="dic"></param>
    ''' <returns></returns>
    Private Function PropertyNameToString(ByVal dic As Dictionary(Of String, String)) As String
        ' Same format as PropertyOldNameToString, but each property is looked up and written by
        ' its Name instead of its OldName.
        Dim info As String = ""
        Dim numV As Double = 0
        For Each cc In _CurrCptParamType.ParamPropertyList
            If dic.ContainsKey(cc.Name) Then
                If cc.NumTag = "是" Then
                    numV = 0
                    Double.TryParse(dic(cc.Name), numV)
                    info = String.Format("{0}{1}-{2};", info, cc.Name, numV)
                Else
                    info = String.Format("{0}{1}-{2};", info, cc.Name, dic(cc.Name))
                End If

            End If
        Next

        Return info
    End Function
    ''' <summary>
    '''构件ID字符串转换成旧名称
    ''' </summary>
    ''' <param name="dic"></param>
    ''' <returns></returns>
    Private Function PropertyNameToDicOldName(ByVal dic As Dictionary(Of String, String)) As Dictionary(Of String, String)
        ' dic must hold "构件类型" naming an entry in _CptParamTypeList; the ParamType is found from
        ' dic itself, not from the loaded one. Keys matching no property Name are dropped, and two
        ' keys mapping to the same OldName make Add throw.
        Dim cptType As String = dic("构件类型")
        Dim cpt = _CptParamTypeList.FirstOrDefault(Function(xb) xb.Name = cptType)
        Dim revDic As New Dictionary(Of String, String)
        For Each dv In dic
            Dim cp = cpt.ParamPropertyList.FirstOrDefault(Function(xb) xb.Name = dv.Key)
            If Not cp Is Nothing Then
                revDic.Add(cp.OldName, dv.Value)
            End If
        Next
        Return revDic
    End Function
    ''' <summary>
    ''' 旧名称字符串转换成构件ID
    ''' </summary>
    ''' <param name="dic"></param>
    ''' <returns></returns>
    Private Function PropertyOldNameToDicName(ByVal dic As Dictionary(Of String, String)) As Dictionary(Of String, String)
        ' The reverse mapping: keys are matched against OldName and renamed to Name, with the same
        ' lookup requirement and the same drop rule.
        Dim cptType As String = dic("构件类型")
        Dim cpt = _CptParamTypeList.FirstOrDefault(Function(xb) xb.Name = cptType)
        Dim revDic As New Dictionary(Of String, String)
        For Each dv In dic
            Dim cp = cpt.ParamPropertyList.FirstOrDefault(Function(xb) xb.OldName = dv.Key)
            If Not cp Is Nothing Then
                revDic.Add(cp.Name, dv.Value)
            End If
        Next
        Return revDic
    End Function
#End Region

    ''' <summary>
    ''' 第一次执行
    ''' </summary>
    ''' <param name="cptParamTypeList">构件参数类型集合</param>
    ''' <param name="elecSystemManager">构件所在专业系统管理实例</param>
    ''' <param name="hvacSystemManager">构件所在专业系统管理实例</param>
    ''' <param name="plumbingSystemManager">构件所在专业系统管理实例</param>

    Public Sub FirstExecute(ByVal cptParamTypeList As List(Of ParamType), ByVal elecSystemManager As AzSystemManager, ByVal hvacSystemManager As AzSystemManager, ByVal plumbingSystemManager As AzSystemManager)
        ' Only stores references; this must run before InitPropertyLoad, which searches
        ' _CptParamTypeList.
        _CptParamTypeList = cptParamTypeList
        _elecSystemManager = elecSystemManager
        _hvacSystemManager = hvacSystemManager
        _plumbingSystemManager = plumbingSystemManager
    End Sub


    Public Sub InitPropertyLoad(ByVal propertyDic As Dictionary(Of String, String))
        ' A Nothing dictionary becomes empty, but the "构件类型" read below still needs that key, so
        ' callers must supply it.
        If propertyDic Is Nothing Then propertyDic = New Dictionary(Of String, String)
        _propertyDic = propertyDic
        If _addEditRowDic Is Nothing Then _addEditRowDic = New Dictionary(Of String, EditorRow)
        ' Old rows are discarded on each load, so PropertyRowLoad's duplicate check starts empty.
        _addEditRowDic.Clear()
        vGridControl1.Rows.Clear()
        Dim cptType As String = propertyDic("构件类型")
        ' FirstOrDefault yields Nothing for an unknown type, which leaves PropertyRowLoad no
        ' parameter list to walk.
        _CurrCptParamType = _CptParamTypeList.FirstOrDefault(Function(xb) xb.Name = cptType)
        treeSelectModel = Nothing
        PropertyRowLoad()
    End Sub
    ''' <summary>
    ''' 获取编辑后的行值，填充到属性集合
    ''' </summary>
    Private Sub GetEditRowValueFillPropertyDic()
        ' Only rows in _addEditRowDic are copied; before the first load there are none, and the
        ' dictionary is left as it is.
        If _propertyDic Is Nothing Then _propertyDic = New Dictionary(Of String, String)
        If _addEditRowDic Is Nothing Then Exit Sub
        For Each kv As KeyValuePair(Of String, EditorRow) In _addEditRowDic
            ' Hidden rows are skipped, so their dictionary values keep whatever was loaded or
            ' written by GridRowChangeValueByName.
            If kv.Value.Visible = False Then Continue For
            ' The system row holds an AzSystemBase object, not text, so it is split into its name
            ' under "所属系统" and its ID under "所属系统ID"; any other row stores its value under its own
            ' key.
            If kv.Key = "所属系统" AndAlso TypeOf kv.Value.Properties.Value Is AzSystemBase Then
                Dim sysModel As AzSystemBase = kv.Value.Properties.Value
                SetPropertyValue("所属系统", sysModel.Name)
                SetPropertyValue("所属系统ID", sysModel.ID)
            Else
                SetPropertyValue(kv.Key, kv.Value.Properties.Value)
            End If
        Next
    End Sub
    ''' <summary>
    ''' 设置属性值
    ''' </summary>
    ''' <param name="key">字典的键值</param>
    ''' <param name="value">字典的值</param>
    Private Sub SetPropertyValue(ByVal key As Object, ByVal value As Object)
        ' Upsert: an existing key is overwritten and a new key is added. Key and value are Object
        ' and are converted to String on the way into the dictionary.
        If _propertyDic.ContainsKey(key) Then
            _propertyDic(key) = value
        Else
            _propertyDic.Add(key, value)
        End If
    End Sub


    ''' <summary>
    ''' 属性行加载
    '''  </summary>
    Private Sub PropertyRowLoad()
        ' addRow carries the row built by the Select Case and is reset to Nothing at the end of
        ' each pass, so a case that builds nothing adds no row.
        Dim addRow As EditorRow = Nothing
        Dim val As String = String.Empty
        For Each pp In _CurrCptParamType.ParamPropertyList
            ' Starts from the parameter definition's default and uses the dictionary value under
            ' OldName unless that value is missing or empty.
            val = pp.Value
            If _propertyDic.ContainsKey(pp.OldName) AndAlso Not String.IsNullOrEmpty(_propertyDic(pp.OldName)) Then
                val = _propertyDic(pp.OldName)
            End If
            ' Skips a property whose row already exists, such as one listed twice, or "所属系统",
            ' which the "所属系统类型" case has already added.
            If _addEditRowDic.ContainsKey(pp.OldName) Then
                Continue For
            End If

            ' Cases that add their own rows end with Continue For; the others leave addRow for the
            ' common add at the bottom.
            Select Case pp.OldName
                Case "所属系统类型"
                    addRow = NewEditorRowText(pp, val)
                    _addEditRowDic.Add(pp.OldName, addRow)
                    vGridControl1.Rows.Add(addRow)
                    ' The system row is built right after its type row. It is preselected from the
                    ' stored "所属系统ID" and filled from the manager chosen by "专业", which must be in
                    ' the dictionary.
                    Dim sysID As String = String.Empty
                    If _propertyDic.ContainsKey("所属系统ID") Then
                        sysID = _propertyDic("所属系统ID")
                    End If
                    addRow = NewEditorRowTreeListSystemLoop("所属系统", "所属系统", sysID, _propertyDic("专业"))
                    addRow.Enabled = True
                    _addEditRowDic.Add("所属系统", addRow)
                    vGridControl1.Rows.Add(addRow)
                    Continue For
                Case "开口形状"
                    ' Only the three listed component types get a shape combo, defaulting to
                    ' "按管道尺寸"; other types get no row.
                    Select Case _propertyDic("构件类型")
                        Case "叠梁式风口", "百叶式风口", "风口"
                            If String.IsNullOrEmpty(val) Then
                                val = "按管道尺寸"
                            End If
                            addRow = NewEditorRowCmbBoxJMXZ(pp, val)
                            addRow.Enabled = True
                    End Select
                Case "开口宽度", "叠梁长"
                    ' Enabled, visibility and numeric mask come straight from the IsEdit,
                    ' IsUnVisible = "false" and NumTag strings rather than from SysIsEnabled and
                    ' SysIsVisible.
                    addRow = NewEditorRowTextReg(pp.Name, pp.OldName, val, "^[0-9]+(.[0-9]{1,3})?$", pp.IsEdit = "是", pp.IsUnVisible = "false", pp.NumTag = "是")
                Case "开口高度", "开口长度"
                    ' The row is added before LinkageUpdateProperty is called so the recalculation
                    ' can see it. That call reads PropertyDic, which syncs the rows added so far,
                    ' and needs "开口形状" and the size keys it uses in the dictionary. Only rows
                    ' already in the grid receive the recomputed values.
                    addRow = NewEditorRowText(pp, val)
                    _addEditRowDic.Add(pp.OldName, addRow)
                    vGridControl1.Rows.Add(addRow)
                    LinkageUpdateProperty("开口形状")
                    Continue For
                Case "风管高度", "喉管长度"
                    ' Defaults to 100 when the dictionary holds nothing; val is a String, so this
                    ' becomes "100". The row is always enabled, visible and numeric, whatever the
                    ' parameter's flags say.
                    val = 100
                    If _propertyDic.ContainsKey(pp.OldName) AndAlso Not String.IsNullOrEmpty(_propertyDic(pp.OldName)) Then
                        val = _propertyDic(pp.OldName)
                    End If
                    Dim ccp = _propertyDic("构件类型")
                    ' "构件类型" cannot be missing here because InitPropertyLoad read it, but an empty
                    ' value builds no row.
                    If Not String.IsNullOrEmpty(ccp) Then
                        addRow = NewEditorRowText(pp.Name, pp.OldName, val, True, True, True)
                    End If
                Case "百叶长", "百叶宽", "叠梁高", "风管直径", "风管宽度", "风管长度", "开口直径", "支管长度"
                    ' Same default of 100 for these sizes, but enabled and visible state come from
                    ' the parameter.
                    val = 100
                    If _propertyDic.ContainsKey(pp.OldName) AndAlso Not String.IsNullOrEmpty(_propertyDic(pp.OldName)) Then
                        val = _propertyDic(pp.OldName)
                    End If
                    addRow = NewEditorRowText(pp, val)
                Case "扣除面积"
                    ' Always read-only and visible, with no numeric mask.
                    addRow = NewEditorRowText(pp.Name, pp.OldName, val, False, True, False)
                Case Else
                    ' A comma list in ListStr makes a drop-down; otherwise the row is plain text.
                    If Not String.IsNullOrEmpty(pp.ListStr) Then
                        addRow = NewEditorRowCmbBox(pp, val)
                    Else
                        addRow = NewEditorRowText(pp, val)
                    End If
            End Select
            If Not addRow Is Nothing Then
                _addEditRowDic.Add(pp.OldName, addRow)
                vGridControl1.Rows.Add(addRow)
            End If
            addRow = Nothing
        Next

        ' The quantity row is always added last. "3" gives 3; "abc" fails TryParse, becomes 0 and
        ' then 1; a missing key also gives 1; "-2" is kept as -2.
        Dim count As Integer = 1
        If _propertyDic.ContainsKey("数量") Then
            Integer.TryParse(_propertyDic("数量"), count)
            If count = 0 Then count = 1
        End If
        addRow = NewEditorRowText("数量", "数量", count, True, True, True)
        ' An entry with OldName "数量" in ParamPropertyList would already be in _addEditRowDic, and
        ' this Add would then throw.
        _addEditRowDic.Add("数量", addRow)
        vGridControl1.Rows.Add(addRow)
    End Sub
#Region "专业系统"

    ''' <summary>
    ''' 构件所属系统
    ''' </summary>
    ''' <returns></returns>
    Private Function NewEditorRowTreeListSystemLoop(ByVal tag As String, ByVal cap As String, ByVal val As String, ByVal speciality As String) As EditorRow
        Dim sysID As String = val
        Dim row As New EditorRow
        row.Tag = tag
        row.Properties.Caption = cap
        row.Enabled = True
        ' SysIsVisible compares "是" with "是", so this row always starts visible.
        row.Visible = SysIsVisible(cap, "是")
        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False
        ' Every system row shares the single riTreeList repository item, so its DataSource is
        ' replaced on each load; a speciality code matching no case leaves the previous list in
        ' place.
        row.Properties.RowEdit = riTreeList
        riTreeList.TreeList.KeyFieldName = "ID"
        ' Each group of codes maps to one manager, and records flagged IsDelete are left out of
        ' the list.
        Select Case speciality
            Case "480381101", "480381901"
                riTreeList.DataSource = _elecSystemManager.GetAllDatas(True).Where(Function(xb) xb.IsDelete = False).ToArray
            Case "480381201", "480381911", "480381601", "480381301"
                riTreeList.DataSource = _plumbingSystemManager.GetAllDatas(True).Where(Function(xb) xb.IsDelete = False).ToArray
            Case "480381411", "480381501"
                riTreeList.DataSource = _hvacSystemManager.GetAllDatas(True).Where(Function(xb) xb.IsDelete = False).ToArray
        End Select
        ' Preselects by ID; a stored ID not found in the list leaves the value Nothing, which
        ' draws as blank.
        If Not String.IsNullOrEmpty(sysID) Then
            Dim lstType = CType(riTreeList.DataSource, AzSystemBase())
            Dim sysModel = lstType.FirstOrDefault(Function(xb) xb.ID = sysID)
            row.Properties.Value = sysModel
        End If
        ' CellValueChanged and CustomDrawRowValueCell recognise this row by this name.
        row.Name = "Row_row_" & tag
        Return row
    End Function

    Private Sub riTreeList_EditValueChanged(sender As Object, e As EventArgs) Handles riTreeList.EditValueChanged
        Dim editValue As TreeListLookUpEdit = DirectCast(sender, TreeListLookUpEdit)
        ' Stored before the editor closes, so the CellValueChanged handler, which puts
        ' treeSelectModel into the "所属系统" cell, sees the new pick when the value is committed.
        treeSelectModel = editValue.EditValue
        vGridControl1.CloseEditor()
        ' A non-base system fills the type row with the enum name of its SystemType and the ID row
        ' with its ID. Nothing or a base-type node clears the type, system and ID.
        ' GridRowChangeValueByName also updates those dictionary keys when they already exist.
        If Not treeSelectModel Is Nothing AndAlso treeSelectModel.IsBaseType = False Then
            GridRowChangeValueByName("Row_row_所属系统类型", [Enum].GetName(GetType(AzSystemType), treeSelectModel.SystemType))
            GridRowChangeValueByName("Row_row_所属系统ID", treeSelectModel.ID)
        Else
            GridRowChangeValueByName("Row_row_所属系统类型", " ")
            GridRowChangeValueByName("Row_row_所属系统", "")
            GridRowChangeValueByName("Row_row_所属系统ID", "")
        End If
    End Sub
    Private Sub riTreeList_EditValueChanging(sender As Object, e As ChangingEventArgs) Handles riTreeList.EditValueChanging
    End Sub
#End Region
#Region "开口属性"
    ''' <summary>
    ''' 开口属性
    ''' </summary>
    ''' <param name="param">参数类型</param>
    ''' <param name="val">值</param>
    ''' <returns></returns>
    Private Function NewEditorRowCmbBoxJMXZ(ByVal param As ParamProperty, ByVal val As String) As EditorRow
        Dim row As New EditorRow
        row.Tag = param.Name
        row.Properties.Caption = param.OldName
        ' Enabled by IsEdit, where NewEditorRowCmbBox uses IsHandCalcEdit; the row always starts
        ' visible.
        row.Enabled = SysIsEnabled(param.Name, param.IsEdit)
        row.Visible = SysIsVisible(param.Name, "是")
        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False
        Dim rpt As New RepositoryItemComboBox
        ' An empty ListStr splits into a single empty item.
        rpt.Items.AddRange(param.ListStr.Split(","))
        row.Properties.RowEdit = rpt
        AddHandler rpt.EditValueChanging, AddressOf cmbBoxJMXZ_EditValueChanging
        row.Properties.Value = val
        ' Runs before this row is in the grid, so it only toggles rows that earlier properties
        ' have already added.
        EditJMXZ(val)
        row.Name = "Row_row_" & param.OldName
        Return row
    End Function

    Private Sub cmbBoxJMXZ_EditValueChanging(ByVal sender As Object, ByVal e As ChangingEventArgs)
        Dim cmbBox As DevExpress.XtraEditors.ComboBoxEdit = CType(sender, DevExpress.XtraEditors.ComboBoxEdit)
        If cmbBox IsNot Nothing Then
        End If
    End Sub

    Private Sub EditJMXZ(ByVal val As String)

        ' All three rows are hidden and disabled first. "按管道尺寸" then reveals the size and diameter
        ' rows, and any other value reveals the custom-size row. Names that match no row are
        ' ignored.
        GridRowShowHideByName("Row_row_按管道尺寸_duizhong", False)
        GridRowShowHideByName("Row_row_按管道直径_duizhong", False)
        GridRowShowHideByName("Row_row_按自定义尺寸_duizhong", False)

        GridRowEnabledByName("Row_row_按管道尺寸_duizhong", False)
        GridRowEnabledByName("Row_row_按管道直径_duizhong", False)
        GridRowEnabledByName("Row_row_按自定义尺寸_duizhong", False)

        If val = "按管道尺寸" Then

            GridRowShowHideByName("Row_row_按管道尺寸_duizhong", True)
            GridRowShowHideByName("Row_row_按管道直径_duizhong", True)

            GridRowEnabledByName("Row_row_按管道尺寸_duizhong", True)
            GridRowEnabledByName("Row_row_按管道直径_duizhong", True)
        Else
            GridRowShowHideByName("Row_row_按自定义尺寸_duizhong", True)
            GridRowEnabledByName("Row_row_按自定义尺寸_duizhong", True)
        End If
    End Sub

#End Region

#Region "属性更新"
    ''' <summary>
    ''' 联动更新属性
    ''' </summary>
    ''' <param name="projName">参数名称</param>
    Private Sub LinkageUpdateProperty(ByVal projName As String)
        ' Each PropertyDic read syncs visible rows into the dictionary first, so recalculations
        ' use on-screen values; "构件类型" must be present.
        Dim cptTypeName As String = PropertyDic("构件类型")
        Select Case projName
            ' Rectangle size edits recompute from 百叶长, 百叶宽 and 叠梁高; a "风管高度" edit treats that
            ' value as a diameter.
            Case "百叶长", "百叶宽", "叠梁高"
                RectangularUpdateProperty(cptTypeName)
            Case "风管高度"
                CircularUpdateProperty(cptTypeName)
            Case "开口形状"
                ' The shape picks the formula: "按管道尺寸" uses the rectangle sizes and anything else
                ' the circular diameter, and then the dependent rows are toggled to match. A
                ' missing "开口形状" key throws here.
                Dim shapeVal As String = PropertyDic("开口形状")
                If Not shapeVal Is Nothing Then
                    If shapeVal = "按管道尺寸" Then
                        RectangularUpdateProperty(cptTypeName)
                    Else
                        CircularUpdateProperty(cptTypeName)
                    End If
                    EditJMXZ(shapeVal)
                End If
            Case "开口高度"
                Dim heightVal As String = PropertyDic(projName)
                Dim typeVal As String = PropertyDic("构件类型")
                ' Falls back to "按管道尺寸" when no shape is stored; this branch recalculates only
                ' when the stored height is an empty string.
                Dim openShape As String = "按管道尺寸"
                If PropertyDic.ContainsKey("开口形状") Then
                    openShape = PropertyDic("开口形状")
                End If
                If Not heightVal Is Nothing AndAlso String.IsNullOrEmpty(heightVal) Then
                    If Not openShape Is Nothing Then
                        If openShape = "按管道尺寸" Then
                            RectangularUpdateProperty(cptTypeName)
                        Else
                            CircularUpdateProperty(cptTypeName)
                        End If
                        EditJMXZ(openShape)
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' 更新属性
    ''' </summary>
    ''' <param name="rowName"></param>
    ''' <param name="rowValue"></param>
    Private Sub UpdateGridProjectValue(ByVal rowName As String, ByVal rowValue As String)
        ' Every row of this property name is set, not just the first. Only the grid changes; the
        ' dictionary picks the value up on the next PropertyDic read.
        For Each row As BaseRow In vGridControl1.Rows
            If row.Name = "Row_row_" & rowName Then
                row.Properties.Value = rowValue
            End If
        Next
    End Sub

    ''' <summary>
    ''' 原形时相关属性变更
    ''' </summary>
    ''' <param name="cptTypeName">构件类型</param>
    Private Sub CircularUpdateProperty(ByVal cptTypeName As String)
        ' "风管高度" is read as the diameter, and an unparsable value counts as 0.
        Dim lh As Double = 0
        Dim lhs As String = PropertyDic("风管高度")
        If Not lhs Is Nothing Then
            Double.TryParse(lhs, lh)
        End If
        Dim cycl As Integer = 0
        Dim mams As Integer = 0
        ' CType rounds to the nearest Integer. Diameter 100 gives a perimeter of π·100 = 314.16 →
        ' 314 and an area of π·50·50 = 7853.98 → 7854. Static boxes and silencers get only the
        ' perimeter, and other types change nothing.
        Select Case cptTypeName
            Case "叠梁式风口", "百叶式风口"
                cycl = CType(3.1415926535897931 * lh, Integer) '周长
                mams = CType(3.1415926535897931 * (lh / 2) * (lh / 2), Integer) '面积
                UpdateGridProjectValue("周长", cycl)
                UpdateGridProjectValue("面积", mams)
            Case "静压箱", "消声器"
                cycl = CType(3.1415926535897931 * lh, Integer) '周长
                UpdateGridProjectValue("周长", cycl)
        End Select
    End Sub
    ''' <summary>
    ''' 矩形时相关属性变更
    ''' </summary>
    ''' <param name="cptTypeName">构件类型</param>
    Private Sub RectangularUpdateProperty(ByVal cptTypeName As String)
        Dim cd As Double = 0, kj As Double = 0, gx As Double = 0
        ' "百叶长" and "百叶宽" must be dictionary keys; "叠梁高" is optional and counts as 0 when absent
        ' or unparsable.
        Dim cds As String = PropertyDic("百叶长")
        Dim kjs As String = PropertyDic("百叶宽")
        Dim gxs As String = String.Empty
        If PropertyDic.ContainsKey("叠梁高") Then
            gxs = PropertyDic("叠梁高")
        End If

        If Not cds Is Nothing Then
            Double.TryParse(cds, cd)
        End If
        If Not kjs Is Nothing Then
            Double.TryParse(kjs, kj)
        End If
        If Not gxs Is Nothing Then
            Double.TryParse(gxs, gx)
        End If

        Dim cycl As Integer = 0
        Dim mams As Integer = 0
        ' With 百叶长 100 and 百叶宽 200, the perimeter is 2·(100+200) = 600 and the area is 20000. For
        ' 防火调节阀 with 叠梁高 50, the "体积" row gets 2·(20000+10000+5000) = 70000, and 管道井 gets
        ' 2·(100+200+50) = 700 in "截面周长". A product such as 50000·50000 exceeds Integer.MaxValue
        ' and throws OverflowException.
        Select Case cptTypeName
            Case "叠梁式风口", "百叶式风口"
                cycl = CType((cd + kj) * 2, Integer)
                mams = CType((cd * kj), Integer)

                UpdateGridProjectValue("周长", cycl)
                UpdateGridProjectValue("面积", mams)
            Case "静压箱", "消声器", "检修门"
                cycl = CType((cd + kj) * 2, Integer)
                UpdateGridProjectValue("周长", cycl)
            Case "防火调节阀"
                cycl = CType(((cd * kj + gx * kj + gx * cd) * 2), Integer)
                UpdateGridProjectValue("体积", cycl)
            Case "管道井"
                cycl = CType(((cd + kj + gx) * 2), Integer)
                UpdateGridProjectValue("截面周长", cycl)
            Case Else

        End Select
    End Sub


#End Region

#Region "属性行格式"
    ''' <summary>
    ''' 构件属性行列表属性
    ''' </summary>
    ''' <param name="param">参数类型</param>
    ''' <param name="val">值</param>
    ''' <returns></returns>
    Private Function NewEditorRowCmbBox(ByVal param As ParamProperty, ByVal val As String) As EditorRow
        Dim row As New EditorRow
        row.Tag = param.Name
        row.Properties.Caption = param.OldName
        ' Enabled from IsHandCalcEdit, except that the fixed read-only names in SysIsEnabled
        ' always win.
        row.Enabled = SysIsEnabled(param.Name, param.IsHandCalcEdit)
        row.Visible = SysIsVisible(param.Name, "是")
        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False
        Dim rpt As New RepositoryItemComboBox
        Dim ctValue() As String = param.ListStr.Split(",")
        rpt.Items.AddRange(ctValue)
        AddHandler rpt.EditValueChanging, AddressOf cmbBox_EditValueChanging
        row.Properties.RowEdit = rpt
        ' An editable combo hides its text box, so only list items can be chosen.
        If row.Enabled Then
            rpt.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        End If
        row.Name = "Row_row_" & param.OldName
        ' The repository item carries the row's name, so editor event handlers can trace an edit
        ' back to its row and key.
        rpt.Name = row.Name
        ' An empty val selects the first list item; PropertyRowLoad only calls this when ListStr
        ' is non-empty.
        If Not String.IsNullOrEmpty(val) Then
            row.Properties.Value = val
        Else
            row.Properties.Value = ctValue(0)
        End If
        Return row
    End Function
    Private Sub cmbBox_EditValueChanging(ByVal sender As Object, ByVal e As ChangingEventArgs)
        Dim cmbBox As DevExpress.XtraEditors.ComboBoxEdit = CType(sender, DevExpress.XtraEditors.ComboBoxEdit)
        If cmbBox IsNot Nothing Then
            Dim rowName As String = cmbBox.Properties.Name.Replace("Row_row_", "")
        End If
    End Sub
    ''' <summary>
    ''' 构件行文本静态框
    ''' </summary>
    Private Function NewEditorRowTextReg(ByVal tag As String, ByVal caption As String, ByVal val As String, ByVal regStr As String, Optional ByVal isEnabled As Boolean = True,
                                  Optional ByVal isVisible As Boolean = True, Optional ByVal isNumber As Boolean = False) As EditorRow
        ' Works like the NewEditorRowText overload with explicit flags, but masks with the
        ' caller's regex; AllowNullInput lets a masked cell be cleared.
        Dim row As New EditorRow
        row.Tag = tag
        row.Properties.Caption = caption
        row.Properties.Value = val
        row.Enabled = isEnabled
        row.Visible = isVisible
        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False
        Dim rpt As New RepositoryItemTextEdit
        If isNumber Then
            rpt.AllowNullInput = DevExpress.Utils.DefaultBoolean.True
            rpt.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
            rpt.Mask.UseMaskAsDisplayFormat = True
            rpt.Mask.EditMask = regStr
        End If
        AddHandler rpt.EditValueChanging, AddressOf text_EditValueChanging
        row.Name = "Row_row_" & caption
        rpt.Name = row.Name
        row.Properties.RowEdit = rpt
        Return row
    End Function
    Private Function NewEditorRowText(ByVal tag As String, ByVal caption As String, ByVal val As String, Optional ByVal isEnabled As Boolean = True,
                                  Optional ByVal isVisible As Boolean = True, Optional ByVal isNumber As Boolean = False) As EditorRow
        ' The row name comes from the caption, not the tag, and the numeric mask applies only when
        ' isNumber is set.
        Dim row As New EditorRow
        row.Tag = tag
        row.Properties.Caption = caption
        row.Properties.Value = val
        row.Enabled = isEnabled
        row.Visible = isVisible
        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False
        Dim rpt As New RepositoryItemTextEdit
        If isNumber Then
            rpt.AllowNullInput = DevExpress.Utils.DefaultBoolean.True
            rpt.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
            rpt.Mask.UseMaskAsDisplayFormat = True
            rpt.Mask.EditMask = "^[0-9]+(.[0-9]{1,3})?$"
        End If
        AddHandler rpt.EditValueChanging, AddressOf text_EditValueChanging
        row.Name = "Row_row_" & caption
        rpt.Name = row.Name
        row.Properties.RowEdit = rpt
        Return row
    End Function
    ''' <summary>
    ''' 构件行文本框属性
    ''' </summary>
    ''' <param name="param">参数类型</param>
    ''' <param name="val">值</param>
    ''' <returns></returns>
    Private Function NewEditorRowText(ByVal param As ParamProperty, ByVal val As String) As EditorRow
        ' Tag holds Name, while the caption and row name use OldName; the mask depends on NumTag
        ' and the enabled state on IsHandCalcEdit through SysIsEnabled.
        Dim row As New EditorRow
        row.Tag = param.Name
        row.Properties.Caption = param.OldName
        row.Properties.Value = val
        Dim rpt As New RepositoryItemTextEdit
        If param.NumTag = "是" Then
            rpt.AllowNullInput = DevExpress.Utils.DefaultBoolean.True
            rpt.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
            rpt.Mask.UseMaskAsDisplayFormat = True
            rpt.Mask.EditMask = "^[0-9]+(.[0-9]{1,3})?$"
        End If
        row.Enabled = SysIsEnabled(param.Name, param.IsHandCalcEdit)
        row.Visible = SysIsVisible(param.Name, "是")
        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False
        row.Name = "Row_row_" & param.OldName
        rpt.Name = row.Name
        AddHandler rpt.EditValueChanging, AddressOf text_EditValueChanging
        row.Properties.RowEdit = rpt
        Return row
    End Function
    Private Sub text_EditValueChanging(ByVal sender As Object, ByVal e As ChangingEventArgs)
        Dim txtbox As DevExpress.XtraEditors.TextEdit = CType(sender, DevExpress.XtraEditors.TextEdit)
        If txtbox IsNot Nothing Then
            Dim rowName As String = txtbox.Properties.Name.Replace("Row_row_", "")
        End If
    End Sub
#End Region

#Region "属性是否可编辑、可见"
    ''' <summary>
    ''' 属性是否可编辑
    ''' </summary>
    ''' <param name="fieldName">属性名称</param>
    ''' <param name="isEdit">可编辑控制</param>
    ''' <returns></returns>
    Private Function SysIsEnabled(ByVal fieldName As String, ByVal isEdit As String) As Boolean
        ' The six listed names are always read-only; any other field is editable only when isEdit
        ' is exactly "是".
        Dim isResult As Boolean = True
        Select Case fieldName
            Case "构件名称", "构件类型", "计算表达式", "所属系统ID", "专业", "所属系统类型"
                isResult = False
            Case Else
                Return isEdit = "是"
        End Select
        Return isResult
    End Function
    ''' <summary>
    ''' 属性是否可见
    ''' </summary>
    ''' <param name="fieldName">属性名称</param>
    ''' <param name="isVisible">可见控制</param>
    ''' <returns></returns>
    Private Function SysIsVisible(ByVal fieldName As String, ByVal isVisible As String) As Boolean
        ' Visibility depends on isVisible alone; every caller shown passes "是", so rows built this
        ' way start visible.
        Dim isResult As Boolean = True
        Select Case fieldName
            Case Else
                Return isVisible = "是"
        End Select
        Return isResult
    End Function
    ''' <summary>
    ''' 按行号是否显示/隐藏
    ''' </summary>
    ''' <param name="rowName"></param>
    ''' <param name="isVis"></param>
    Private Sub GridRowShowHideByName(ByVal rowName As String, Optional ByVal isVis As Boolean = False)
        ' Stops at the first row with that name; a name that matches no row changes nothing.
        For Each row As EditorRow In vGridControl1.Rows
            If row.Name = rowName Then
                row.Visible = isVis
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' 按行号是否可编辑
    ''' </summary>
    ''' <param name="rowName"></param>
    ''' <param name="isEnabled"></param>
    Private Sub GridRowEnabledByName(ByVal rowName As String, Optional ByVal isEnabled As Boolean = False)
        ' Same first-match rule as GridRowShowHideByName, applied to the enabled state.
        For Each row As EditorRow In vGridControl1.Rows
            If row.Name = rowName Then
                row.Enabled = isEnabled
                Exit Sub
            End If
        Next
    End Sub
#End Region

#Region "属性行值更新"
    ''' <summary>
    ''' 按行名称更新值
    ''' </summary>
    ''' <param name="rowName">行名称</param>
    ''' <param name="value">值</param>
    ''' <param name="isUpdateProperty">是否更新属性栏</param>
    Private Sub GridRowChangeValueByName(ByVal rowName As String, ByVal value As String, Optional ByVal isUpdateProperty As Boolean = True)
        ' Sets the first matching row, then mirrors the value into the dictionary under the name
        ' without "Row_row_". It does this only when that key already exists and never adds keys,
        ' and it reaches hidden rows, which GetEditRowValueFillPropertyDic skips.
        For Each row As EditorRow In vGridControl1.Rows
            If row.Name = rowName Then
                row.Properties.Value = value
                Exit For
            End If
        Next
        Dim key = rowName.Replace("Row_row_", "")
        If isUpdateProperty AndAlso _propertyDic.ContainsKey(key) Then
            _propertyDic(key) = value
        End If
    End Sub
#End Region

#Region "属性值改变事件"
    Private Sub vGridControl1_CellValueChanged(ByVal sender As Object, e As CellValueChangedEventArgs) Handles vGridControl1.CellValueChanged
        ' Rows are matched by their full "Row_row_" names. Shape and size rows trigger
        ' recalculation, which reads PropertyDic and so syncs the edited value itself; other rows
        ' are written straight into the dictionary.
        Select Case e.Row.Name
            Case "所属系统类型"
                If Not treeSelectModel Is Nothing Then
                    Dim selectMode = treeSelectModel
                    GridRowChangeValueByName("所属系统类型", [Enum].GetName(GetType(AzSystemType), selectMode.SystemType))
                End If
            Case "Row_row_开口形状"
                EditJMXZ(e.Value)
                LinkageUpdateProperty("开口形状")
            Case "Row_row_按管道直径_duizhong", "Row_row_按管道尺寸_duizhong"
                LinkageUpdateProperty("百叶长") '面积体积
            Case "Row_row_按自定义尺寸_duizhong"
                LinkageUpdateProperty("风管高度") '面积体积
            Case "Row_row_所属系统"
                ' Puts the stored selection object back into the cell, so the cell holds the
                ' AzSystemBase that GetEditRowValueFillPropertyDic splits into name and ID.
                e.Value = treeSelectModel
            Case Else
                Dim pname = e.Row.Name.Replace("Row_row_", "")
                SetPropertyValue(pname, e.Value)
        End Select

    End Sub
#End Region

#Region "用于自定义属性所属系统名称显示"
    Private Sub vGridControl1_CustomDrawRowValueCell(ByVal sender As System.Object, e As CustomDrawRowValueCellEventArgs) Handles vGridControl1.CustomDrawRowValueCell
        ' The system cell stores an object, so its text is set to the system's Name, and any other
        ' value in that row draws blank; all other rows draw normally.
        Dim rowName As String = e.Row.Name
        If rowName <> "Row_row_所属系统" Then Return
        If TypeOf e.CellValue Is ElectricProjectSystem OrElse TypeOf e.CellValue Is PlumbingProjectSystem OrElse TypeOf e.CellValue Is HvacProjectSystem Then
            Dim sysModel As AzSystemBase = e.CellValue
            e.CellText = sysModel.Name
        Else
            e.CellText = ""
        End If
    End Sub
#End Region
End Class
