' Edits hand-calculated component records grouped by speciality and component type, and saves,
' exports and imports them. On load, each stored record's property dictionary is re-keyed from
' property Name to OldName. The form then builds a two-level tree (speciality, then type) and
' creates grid columns from ColumnHelpAttribute. Selecting a type node binds that group's
' non-deleted records to the grid in OrderID order. Focusing a row loads its dictionary into
' CptPropertyVGrid1, and SpercFill writes the edits back and validates them. NodeHandCalcuList,
' mCurrPCTNodeHand and singleCptMaxId are shared by all handlers, and saving converts keys back to
' Name before handing records to ProjectDocument3D.
Imports AZCommInit.CommInit
Imports PeltaTia
Imports PeltaTia.FileHelpClass
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.AzData
Imports RaldaZa.Az3D.Base.Model
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.NetExtension
Imports DevExpress.XtraEditors

Public Class HandCalculationFrm
    ''' <summary>
    ''' Result of SpercFill and ValidationProperty: not validated (no focused row, or a type without
    ''' rules), success or failure. Only failure cancels a tree selection change or the form
    ''' closing.
    ''' </summary>
    Enum ValidationEnum
        未验证
        成功
        失败
    End Enum

    ''' <summary>
    ''' Configuration captured on load; AddCPTNameInfo looks up a type's property template in it.
    ''' </summary>
    Private azConOpne As AzXmlConfig3D = Nothing
    ''' <summary>
    ''' Seeded from the project document on load and incremented before each new record is created
    ''' (add, copy, import), so new Ids continue upward from the stored maximum.
    ''' </summary>
    Private singleCptMaxId As Integer = 0

    '用来保存节点上的计算书的类表
    Private NodeHandCalcuList As New List(Of NodeHandCalculaModel)

    'trree选择的节点，当还是在节点未改变时候不需要重新加载DataSourse
    Private mCurrPCTNodeHand As NodeHandCalculaModel = Nothing


    ''' <summary>
    ''' These four properties must be set before the form loads, because Load dereferences
    ''' ProjectDocmentManager and passes the three system managers to the property grid.
    ''' </summary>
    Public Property ProjectDocmentManager As ProjectDocument3D
    Public Property ElecSystemManager As AzSystemManager
    Public Property PlumbingSystemManager As AzSystemManager
    Public Property HvacSystemManager As AzSystemManager


    ''' <summary>
    ''' Receives the message from StringOperate.CalcSimpleStrValue7 when a calculation-result entry
    ''' cannot be evaluated; ValidatingEditor shows it as the editor error.
    ''' </summary>
    Dim mErrorTxt As String = ""

    ''' <summary>
    ''' Holds the import file's groups while the import chooser is open; ImportProjectDb resets it
    ''' to Nothing afterwards.
    ''' </summary>
    Private tempCalcNodeList As List(Of NodeHandCalculaModel) = Nothing

    ''' <summary>
    ''' 手工计算添加节点类
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandCalculationFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        azConOpne = AZCommInit.CommInit.AzXmlConfig3D
        ' ToOdlNameHandSingleList re-keys every record's dictionary in place from Name to OldName
        ' and recomputes HashID. From here on the whole form works with OldName keys until
        ' SaveDataBase converts copies back.
        NodeHandCalcuList = ToOdlNameHandSingleList(ProjectDocmentManager.GetNodeHandCalculaModelList)
        singleCptMaxId = ProjectDocmentManager.GetNodeHandCalculaSingleCptMaxId
        ' The tree is built only after the keys are converted. This order does not matter for the
        ' tree itself, but it does for the later grid and property views.
        InitTreeList(NodeHandCalcuList)
        ' Columns are appended on every call, so this must run only once per form instance.
        CPTSingleBingColumn()
        CptPropertyVGrid1.FirstExecute(AZCommInit.CommInit.AzXmlConfig3D.CptTypeModel.ParamTypeList,
                                                             ElecSystemManager,
                                                             HvacSystemManager,
                                                             PlumbingSystemManager)


    End Sub
    ''' <summary>
    ''' Adds a speciality node (level 0) and its type nodes (level 1), following the order of the
    ''' configuration's SpecialtysByCptTypeList. Filtering reads the NodeHandCalcuList field, so a
    ''' group whose speciality or type is absent from the configuration gets no node.
    ''' </summary>
    Private Sub InitTreeList(list As List(Of NodeHandCalculaModel))
        trvCPT.Nodes.Clear()

        Dim tmpnoe1 As TreeNode
        Dim tmpnoe2 As TreeNode

        For Each firstVar In AZCommInit.CommInit.AzXmlConfig3D.SpecialtysByCptTypeList
            ' A speciality appears only if at least one group carries its name.
            If Not NodeHandCalcuList.Any(Function(x) x.Speciality = firstVar.Name) Then Continue For

            tmpnoe1 = New TreeNode(firstVar.Name)
            trvCPT.Nodes.Add(tmpnoe1)
            For Each secondVar In firstVar.ClassificationItemList

                ' A type is matched together with its speciality, so a type name used under two
                ' specialities appears only under those that actually have a group.
                If Not NodeHandCalcuList.Any(Function(x) x.TypeName = secondVar.Name And x.Speciality = firstVar.Name) Then Continue For
                tmpnoe2 = New TreeNode(secondVar.Name)
                tmpnoe1.Nodes.Add(tmpnoe2)
            Next
        Next

        trvCPT.ExpandAll()
    End Sub

    Private Sub sbtnNodeAdd_Click(sender As Object, e As EventArgs) Handles sbtnNodeAdd.Click, 添加节点ToolStripMenuItem.Click
        Dim fm = New AddCptFrm()
        fm.Owner = Me
        fm.StartPosition = FormStartPosition.CenterScreen
        fm.ShowDialog()
        ' Once the modal dialog closes, the grid is rebuilt for whatever node is now selected, so
        ' any records added meanwhile become visible.
        GrdLoad()
    End Sub
    ''' <summary>
    ''' 节点添加 树结构\计算书\
    ''' </summary>
    ''' <param name="specName">专业[labelStr]</param>
    ''' <param name="cptType">构件类型[collectionStr]</param>
    ''' <param name="cptName">构件名称</param>
    Public Sub AddCPTName(specName As String, cptType As String, cptName As String)

        ' Looks the path up by node text and creates only the missing speciality and/or type node.
        ' It then records the component through AddCPTNameInfo. Setting SelectedNode raises
        ' AfterSelect, which reloads the grid for the new type node. When both nodes already
        ' exist, the selection is left unchanged.
        Dim nodeTmp As TreeNode = Nothing

        Dim specNode = GetNodeName(trvCPT.Nodes, specName)

        If specNode Is Nothing Then

            nodeTmp = trvCPT.Nodes.Add(specName)
            nodeTmp = nodeTmp.Nodes.Add(cptType)

            AddCPTNameInfo(specName, cptType, cptName)

            trvCPT.SelectedNode = nodeTmp

        Else
            Dim typeNode = GetNodeName(specNode.Nodes, cptType)
            If typeNode Is Nothing Then

                nodeTmp = specNode.Nodes.Add(cptType)

                AddCPTNameInfo(specName, cptType, cptName)

                trvCPT.SelectedNode = nodeTmp
            Else

                ' Neither InitTreeList nor the branches above add level-2 nodes, so for trees
                ' built here this lookup returns Nothing and the record is added.
                nodeTmp = GetNodeName(typeNode.Nodes, cptName)

                If nodeTmp Is Nothing Then

                    AddCPTNameInfo(specName, cptType, cptName)

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates a record filled from the type's property template and appends it to the group for
    ''' this speciality and type. The order argument passed in is overwritten before use. If a live
    ''' record with the same trimmed name exists, the user is warned and that existing record is
    ''' returned instead.
    ''' </summary>
    Private Function AddCPTNameInfo(specName As String, cptType As String, cptName As String, Optional order As Integer = 1) As HandComputation_Single

        ' Trimming before the duplicate check makes " A" and "A" count as the same name.
        cptName = cptName.Trim

        Dim currTypeNode = NodeHandCalcuList.FirstOrDefault(Function(x) x.Speciality = specName AndAlso x.TypeName = cptType)

        ' A missing group is created and appended before the record is added to it.
        If currTypeNode Is Nothing Then
            currTypeNode = New NodeHandCalculaModel
            NodeHandCalcuList.Add(currTypeNode)
        End If

        ' Records flagged IsDele are ignored, so the name of a soft-deleted record can be reused.
        Dim currSingle = currTypeNode.SingleCPT.FirstOrDefault(Function(x) x.CptName = cptName AndAlso Not x.IsDele)


        If currSingle IsNot Nothing Then
            MsgBox("构件名称重复!", MsgBoxStyle.OkOnly, hjkjfxbcz)
            Return currSingle
        End If

        currSingle = New HandComputation_Single


        ' The new OrderID is the group maximum plus one, counting deleted records. For example,
        ' OrderIDs 1, 2 and 5 give 6, while an empty group gives order 1 and so OrderID 2.
        If currTypeNode.SingleCPT.Count > 0 Then
            order = currTypeNode.SingleCPT.Max(Function(x) x.OrderID)
        Else
            order = 1
        End If

        ' The counter is incremented before it is assigned; a seed of 40 gives the first new
        ' record Id 41.
        singleCptMaxId += 1

        currSingle.Formula = doubleWenb0
        currSingle.OrderID = order + 1
        currSingle.Id = singleCptMaxId

        currSingle.Speciality = specName
        currSingle.TypeName = cptType
        currSingle.CptName = cptName

        '获取构件属性
        Dim ParamPropertySet = azConOpne.CptTypeModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = cptType)
        Dim proValue As String = ""
        ' Each template property starts from its default value. Code, mark, formula, phase and
        ' remark are then overridden from the arguments or constants. Values are stored under
        ' OldName to match the rest of the form.
        For Each varIt In ParamPropertySet.ParamPropertyList
            proValue = varIt.Value
            Select Case varIt.Name
                Case CodeName
                    proValue = specName
                Case MarkName
                    proValue = cptName
                Case FormulaName
                    proValue = doubleKongge
                Case PhaseName
                    proValue = betRetWz
                Case RemarkName
                    proValue = ""
                ' Measurement-type properties with an empty default become "100"; a non-empty
                ' default such as "250" is kept.
                Case FloorNumName, MultipleName, ResultName, modelLengthName, LengthName, ThicknessName, AreaName, CountName, QuantityName, PerimeterName
                    If String.IsNullOrEmpty(proValue) Then proValue = "100"
                Case Else

            End Select
            ' Dictionary.Add throws ArgumentException if two template properties share an OldName.
            currSingle.PropertyDic.Add(varIt.OldName, proValue)
        Next
        ' Added after the loop, so it throws if the template already produced a FormulaName key.
        currSingle.PropertyDic.Add(FormulaName, doubleKongge)

        currTypeNode.SingleCPT.Add(currSingle)

        Return currSingle

    End Function

    ''' <summary>
    ''' Searches a single collection level (no recursion) by exact, case-sensitive Text and returns
    ''' the first match or Nothing.
    ''' </summary>
    Private Function GetNodeName(nodes As TreeNodeCollection, cptName As String) As TreeNode

        Dim tmpNode As TreeNode = Nothing
        For Each tn As TreeNode In nodes
            If tn.Text = cptName Then
                tmpNode = tn
                Exit For
            End If
        Next
        Return tmpNode
    End Function

    Private Sub trvCPT_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles trvCPT.NodeMouseDoubleClick
        Dim currNode = e.Node
        If currNode Is Nothing Then Exit Sub
        ' Only level-2 nodes enter label editing; speciality and type nodes cannot be renamed this
        ' way.
        If currNode.Level = 2 Then
            trvCPT.LabelEdit = True '允许节点编辑
            If currNode.IsEditing = False Then currNode.BeginEdit()
        End If
    End Sub

    Private Sub sbtnNodeDelete_Click(sender As Object, e As EventArgs) Handles sbtnNodeDelete.Click, 删除节点ToolStripMenuItem.Click
        Dim currNode = trvCPT.SelectedNode
        If currNode Is Nothing Then Exit Sub
        ' Only type nodes (level 1) are deleted. The grid's DataSource is the list GrdLoad built
        ' when that node was selected, so the flags reach the selected group's visible records.
        If currNode.Level = 1 Then


            ' CType of a Nothing DataSource yields Nothing, hence the check below.
            Dim currSingleList = CType(GridControl1.DataSource, List(Of HandComputation_Single))

            If currSingleList IsNot Nothing Then

                For Each item As HandComputation_Single In currSingleList
                    ' Records are only flagged, not removed: they stay in NodeHandCalcuList and
                    ' still reach ToHandSingleList on save.
                    item.IsDele = True
                Next
            End If
            trvCPT.Nodes.Remove(currNode)
            ' After the node is removed, GrdLoad works with whichever node the tree now reports as
            ' selected.
            GrdLoad()
        End If

    End Sub

    ''' <summary>
    ''' No Handles clause is attached; the behaviour matches the double-click handler.
    ''' </summary>
    Private Sub sbtnNodeRename_Click(sender As Object, e As EventArgs)
        Dim currNode = trvCPT.SelectedNode
        If currNode Is Nothing Then Exit Sub
        If currNode.Level = 2 Then
            trvCPT.LabelEdit = True '允许节点编辑
            If currNode.IsEditing = False Then currNode.BeginEdit()
        End If
    End Sub


    Private Sub trvCPT_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles trvCPT.AfterSelect
        Dim currNode = trvCPT.SelectedNode

        If currNode Is Nothing Then Exit Sub
        If currNode.Level = 1 Then
            ' The calculation-result caption is set from the type name before the grid is rebound.
            ColumnCaption(currNode.Text)
        End If
        GrdLoad()
    End Sub

    ''' <summary>
    ''' Rebinds the grid to the selected node. Level 0 clears both the grid and the current group.
    ''' Level 1 finds the group by parent text plus its own text and binds a new filtered, sorted
    ''' list. Deeper levels leave the grid unchanged.
    ''' </summary>
    Private Sub GrdLoad()
        Dim currNode = trvCPT.SelectedNode

        If currNode Is Nothing Then Exit Sub

        If currNode.Level = 0 Then
            mCurrPCTNodeHand = Nothing
            GridControl1.DataSource = Nothing

            Return
        End If

        If currNode.Level = 1 Then
            Dim currNodeHand = NodeHandCalcuList.FirstOrDefault(Function(x) x.Speciality = currNode.Parent.Text AndAlso x.TypeName = currNode.Text)

            If currNodeHand Is Nothing Then
                Return
            End If
            ' Reassigns only when the group changes; both branches end with the same group bound.
            If mCurrPCTNodeHand Is Nothing OrElse mCurrPCTNodeHand.Speciality <> currNodeHand.Speciality OrElse mCurrPCTNodeHand.TypeName <> currNodeHand.TypeName Then
                mCurrPCTNodeHand = currNodeHand
            End If
            ' ToList creates a new list on every call, so adding to the grid's list does not add
            ' to the group (sbtnInfoCopy_Click adds to both). For example, OrderIDs 3, 1, 2 with 2
            ' deleted show as rows 1, 3.
            GridControl1.DataSource = mCurrPCTNodeHand.SingleCPT.Where(Function(x) Not x.IsDele).OrderBy(Function(x) x.OrderID).ToList
            GridControl1.RefreshDataSource()
            ' The tag argument is not read by CPTProjectShow; it loads the focused row's
            ' dictionary into the property grid.
            CPTProjectShow(currNode.Tag)

            ' Writes the property grid back into the focused row and recomputes its HashID; the
            ' validation result is ignored here.
            SpercFill()

        End If
    End Sub
    Private Sub GridView1_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView1.FocusedRowChanged
        ' Loads the newly focused row's dictionary. Edits to the previous row are written back
        ' only through SpercFill (in GrdLoad, BeforeSelect and FormClosing).
        CPTProjectShow(Nothing)
    End Sub
    Private Sub trvCPT_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs) Handles trvCPT.BeforeSelect
        ' SelectedNode is still the node being left, because this runs before the selection
        ' changes.
        Dim currNode = trvCPT.SelectedNode
        If currNode Is Nothing Then Exit Sub
        If currNode.Level = 2 Then
            '验证 能否保存
            Dim vaResult = SpercFill()
            ' This is a comparison, not an assignment: the change is cancelled only when
            ' validation fails.
            e.Cancel = vaResult = ValidationEnum.失败
        End If

    End Sub


    ''' <summary>
    ''' Replaces the focused record's dictionary with the one exposed by the property grid,
    ''' recomputes HashID and validates by the record's type. It returns not validated when no group
    ''' or row is current.
    ''' </summary>
    Private Function SpercFill() As ValidationEnum
        '验证属性设置信息

        If mCurrPCTNodeHand Is Nothing Then Return ValidationEnum.未验证

        Dim currSingle = CType(GridView1.GetFocusedRow, HandComputation_Single)

        If currSingle Is Nothing Then Return ValidationEnum.未验证
        currSingle.PropertyDic = CptPropertyVGrid1.PropertyDic
        currSingle.HashID = GetHashID(currSingle.PropertyDic)
        ' The dictionary must contain TypeNameName, otherwise the indexer throws
        ' KeyNotFoundException.
        Dim result = ValidationProperty(currSingle.PropertyDic(TypeNameName), currSingle.PropertyDic)
        Return result

    End Function

    ''' <summary>
    ''' 构件属性转换名称-表头名称
    ''' </summary>
    ''' <param name="dic"></param>
    ''' <returns></returns>
    Private Function PropertyNameToDicOldName(dic As Dictionary(Of String, String)) As Dictionary(Of String, String)
        ' Re-keys from Name to OldName using the template of the type stored under TypeNameName.
        ' Keys with no template entry are dropped, except IsCanleName (default "") and FormulaName
        ' (default doubleKongge), which are always present. Example: key "A" whose template entry
        ' has OldName "B" and value "300" becomes "B" → "300".
        Dim typeName = dic(TypeNameName)
        Dim paramProperty = AZCommInit.CommInit.AzXmlConfig3D.CptTypeModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)
        Dim itemDic As New Dictionary(Of String, String)

        For Each kvp In dic
            Dim itemPro = paramProperty.ParamPropertyList.FirstOrDefault(Function(x) x.Name = kvp.Key)
            If itemPro Is Nothing Then Continue For
            itemDic.Add(itemPro.OldName, kvp.Value)
        Next
        ' Kept even when the template has no such property, so later lookups of IsCanleName do not
        ' fail.
        If Not itemDic.ContainsKey(IsCanleName) Then
            Dim tmpVal As String = ""
            If dic.ContainsKey(IsCanleName) Then
                tmpVal = dic(IsCanleName)
            End If
            itemDic.Add(IsCanleName, tmpVal)
        End If

        If Not itemDic.ContainsKey(FormulaName) Then
            Dim tmpVal As String = doubleKongge
            If dic.ContainsKey(FormulaName) Then
                tmpVal = dic(FormulaName)
            End If
            itemDic.Add(FormulaName, tmpVal)
        End If


        Return itemDic
    End Function

    ''' <summary>
    ''' 构件属性转换-旧名称转属包名
    ''' </summary>
    ''' <param name="dic"></param>
    ''' <returns></returns>
    Private Function PropertyOldNameToDicName(dic As Dictionary(Of String, String)) As Dictionary(Of String, String)
        ' The reverse of PropertyNameToDicOldName. The result has exactly one key per template
        ' property, by Name, and OldNames missing from the input become "". Other input keys are
        ' dropped apart from the two added below.
        Dim typeName = dic(TypeNameName)
        Dim paramProperty = AZCommInit.CommInit.AzXmlConfig3D.CptTypeModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = typeName)
        Dim itemDic As New Dictionary(Of String, String)

        For Each item In paramProperty.ParamPropertyList
            If dic.ContainsKey(item.OldName) Then
                itemDic.Add(item.Name, dic(item.OldName))
            Else
                itemDic.Add(item.Name, "")
            End If

        Next
        ' Same defaults as in PropertyNameToDicOldName, so both directions carry IsCanleName and
        ' FormulaName.
        If Not itemDic.ContainsKey(IsCanleName) Then
            Dim tmpVal As String = ""
            If dic.ContainsKey(IsCanleName) Then
                tmpVal = dic(IsCanleName)
            End If
            itemDic.Add(IsCanleName, tmpVal)
        End If

        If Not itemDic.ContainsKey(FormulaName) Then
            Dim tmpVal As String = doubleKongge
            If dic.ContainsKey(FormulaName) Then
                tmpVal = dic(FormulaName)
            End If
            itemDic.Add(FormulaName, tmpVal)
        End If


        Return itemDic
    End Function

    ''' <summary>
    ''' 根据构件的分类属性 进行类型的验证
    ''' </summary>
    ''' <param name="typeName"></param>
    ''' <param name="proDic"></param>
    ''' <returns></returns>
    Private Function ValidationProperty(typeName As String, proDic As Dictionary(Of String, String)) As ValidationEnum
        ' Only types equal to skirtingStr or mjstr have rules: width is checked first, then
        ' height, and both must be non-empty. Every other type returns not validated, which
        ' callers treat like success.
        Dim result As ValidationEnum = ValidationEnum.未验证
        Dim msg As String = String.Empty
        Select Case typeName
            Case skirtingStr, mjstr
                ' The indexer throws if WidthName or HeightName is absent from the dictionary.
                If String.IsNullOrEmpty(proDic(WidthName)) Then
                    msg = widthCntNull
                ElseIf String.IsNullOrEmpty(proDic(HeightName)) Then
                    msg = modelHeightNull
                Else
                    result = ValidationEnum.成功
                End If
            Case Else
        End Select


        ' Any message means failure, and the user sees it before the caller cancels.
        If Not String.IsNullOrEmpty(msg) Then
            result = ValidationEnum.失败
            MsgBox(msg, MsgBoxStyle.OkOnly, hjkjfxbcz)
        End If
        Return result

    End Function

    ''' <summary>
    ''' 选择的构件属性显示入口函数
    ''' </summary>
    Private Sub CPTProjectShow(tag As Object)

        ' With no focused row, the property grid keeps showing whatever it last loaded.
        Dim currSingle = CType(GridView1.GetFocusedRow, HandComputation_Single)
        If currSingle Is Nothing Then Exit Sub
        CptPropertyVGrid1.InitPropertyLoad(currSingle.PropertyDic)

    End Sub

    ''' <summary>
    ''' 保存数据库
    ''' </summary>
    ''' <returns></returns>
    Private Function SaveDataBase() As Boolean
        ' result stays True, so the success message appears whenever the calls below return
        ' without throwing.
        Dim result As Boolean = True
        ' The list contains every record, soft-deleted ones included, with dictionaries converted
        ' to Name keys. NodeHandCalcuList itself is not re-keyed, so editing can continue after
        ' saving.
        Dim list = ToHandSingleList(NodeHandCalcuList)
        Dim caDp As New ComputingHandComponent(AZCommInit.CommInit.BaseProperty, ProjectDocmentManager)
        ' Calcuate runs over the converted list before it is handed to the document;
        ' SaveXmlDataToDb then persists the document.
        caDp.Calcuate(list)

        ProjectDocmentManager.AddNodeHandCalculaModel(list)

        ProjectDocmentManager.SaveXmlDataToDb()

        Return result
    End Function

    ''' <summary>
    ''' HashID is the string hash of the serialised dictionary: dictionaries that serialise
    ''' identically get the same HashID. It is a hash, so different dictionaries can also collide.
    ''' Import and export use it to match records.
    ''' </summary>
    Private Function GetHashID(dic As Dictionary(Of String, String)) As Integer
        Dim xmlTxt = AZCommInit.CommInit.BaseProperty.PropertyOldNameToString(dic)
        Return xmlTxt.GetHashCode
    End Function

    Private Function ToHandSingleList(list As List(Of NodeHandCalculaModel)) As List(Of HandComputation_Single)
        Dim hanSingleList As New List(Of HandComputation_Single)

        Dim itemNew As HandComputation_Single
        For Each varNodeHand In list
            For Each item In varNodeHand.SingleCPT
                itemNew = item.CoppyTo
                itemNew.PropertyDic = PropertyOldNameToDicName(item.PropertyDic)

                '前提保证虚拟楼层的构件名称重复可以被保存在数据库中
                If itemNew.PropertyDic.ContainsKey(nameStr) Then
                    itemNew.PropertyDic(nameStr) = itemNew.CptName
                End If

                ' Computed after the name overwrite above, so the hash reflects the name that is
                ' saved.
                itemNew.HashID = GetHashID(itemNew.PropertyDic)
                hanSingleList.Add(itemNew)
            Next
        Next
        Return hanSingleList
    End Function
    ''' <summary>
    ''' Mutates the given records in place and returns the same list instance.
    ''' </summary>
    Private Function ToOdlNameHandSingleList(list As List(Of NodeHandCalculaModel)) As List(Of NodeHandCalculaModel)
        For Each varNodeHand In list
            For Each item In varNodeHand.SingleCPT
                item.PropertyDic = PropertyNameToDicOldName(item.PropertyDic)
                item.HashID = GetHashID(item.PropertyDic)
            Next
        Next
        Return list
    End Function

    ''' <summary>
    ''' 保存
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub sbtnSave_Click(sender As Object, e As EventArgs) Handles sbtnSave.Click
        ' SaveDataBase returns True unless it throws, so this message follows every completed
        ' save.
        If SaveDataBase() Then
            MessageBox.Show("保存数据成功")
        End If
    End Sub

    Private Sub sbtnClose_Click(sender As Object, e As EventArgs) Handles sbtnClose.Click
        Me.Close()
    End Sub

    Private Sub ColumnCaption(typeName As String)
        ' Types listed here show a quantity caption ("数量"); any other type shows an area caption
        ' ("面积"). Matching is exact, including spaces and punctuation: "栏杆" gives 计算结果(数量), a name
        ' not in the list gives 计算结果(面积).
        Dim listTemp As String() = {
            "吊顶",
             "楼板",
             "散水",
             "雨篷板节点",
             "坡道",
             "暖气槽",
             "踏步节点",
             "外墙面刷涂料",
             "外墙基层腻子（刮2遍耐水粉刷石膏+1遍OK胶）",
             "踢脚线",
             "内墙涂料3遍",
             "内墙上每隔500设置2根14#钢筋",
             "砖墙面加筋",
             "半高墙处理",
             "墙裙",
             "板下阴角线",
             "外墙窗台板",
             "内窗台板",
             "外墙滴水线",
             "内墙顶",
             "外墙顶",
             "外墙顶阴角封边条",
             "保温样块",
             "墙面拉缝",
             "腻子砂纸打磨",
             "防水层",
             "墙漆阴阳角条",
             "内墙顶阴角线",
             "铝板造型吊顶",
             "铝板吊顶",
             "垭口/踢脚线铝板  尺寸：150（h）*8（t）   氟碳漆喷涂",
             "造型吊顶",
             "圆形铝板吊顶  铝扣板尺寸：200*200*0.5mm 平板氟碳漆喷涂",
             "铝格栅吊顶",
             "双层夹胶安全玻璃吊顶",
             "埋地电缆",
             "屋面防水层上的80厚C20混凝土（二次浇注）",
             "镜面不锈钢条形吊顶",
             "栏杆",
         "板上阴角线"}
        Dim aCptType = "数量"
        If Not listTemp.Contains(typeName) Then

            aCptType = "面积"
        End If

        For Each itemColumn As DevExpress.XtraGrid.Columns.GridColumn In GridView1.Columns
            ' Columns are named after HandComputation_Single properties by CPTSingleBingColumn, so
            ' this matches the column for the property named CalcResultName.
            If itemColumn.Name = CalcResultName Then
                itemColumn.Caption = $"计算结果({aCptType})"
            Else
                Continue For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Creates one grid column for each public property of HandComputation_Single that carries
    ''' ColumnHelpAttribute. Both Name and FieldName are set to the property name, which is what
    ''' ColumnCaption and ValidatingEditor match against.
    ''' </summary>
    Private Sub CPTSingleBingColumn()

        Dim listAttr As Object = Nothing
        Dim aColumn As DevExpress.XtraGrid.Columns.GridColumn = Nothing
        Dim gridAttr As ColumnHelpAttribute = Nothing

        For Each itemPro As Reflection.PropertyInfo In GetType(HandComputation_Single).GetProperties()
            ' GetCustomAttributes returns an empty array, not Nothing, when no attribute is
            ' present, so the inner loop simply does not run. Exit For means only the first
            ' attribute is used.
            listAttr = itemPro.GetCustomAttributes(GetType(ColumnHelpAttribute), True)
            If listAttr Is Nothing Then Continue For
            For Each attr In listAttr
                gridAttr = CType(attr, ColumnHelpAttribute)
                If gridAttr Is Nothing Then
                    Continue For
                End If

                aColumn = New DevExpress.XtraGrid.Columns.GridColumn
                aColumn.Name = itemPro.Name
                aColumn.Caption = gridAttr.Caption
                aColumn.FieldName = itemPro.Name
                aColumn.Visible = gridAttr.Visible '显示还是不显示的关键代码
                aColumn.OptionsColumn.AllowEdit = gridAttr.Enabled '是否可编辑的关键代码

                ' A regular-expression mask restricts what the cell accepts and is also used as
                ' the display format.
                If Not String.IsNullOrEmpty(gridAttr.RegexStr) Then
                    Dim txtEdit = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()

                    txtEdit.Mask.EditMask = gridAttr.RegexStr
                    txtEdit.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
                    txtEdit.Mask.UseMaskAsDisplayFormat = True
                    aColumn.ColumnEdit = txtEdit
                End If

                GridView1.Columns.Add(aColumn)
                Exit For
            Next
        Next

    End Sub
    ''' <summary>
    ''' Validates in-cell edits. For the name column, it rejects empty values and names already
    ''' present in the displayed rows, then mirrors the name into MarkName. For the
    ''' calculation-result column, it evaluates the entry with CalcSimpleStrValue7, requires a value
    ''' of zero or more and stores it in CalcResult.
    ''' </summary>
    Private Sub vGridControl1_ValidatingEditor(sender As Object, e As DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs) Handles GridView1.ValidatingEditor

        Dim currColumn = GridView1.FocusedColumn.Name
        If currColumn = ProjectNameName Then
            Dim currValue = e.Value
            Dim dataSource = CType(GridControl1.DataSource, List(Of HandComputation_Single))
            If String.IsNullOrEmpty(currValue.ToString) Then
                e.ErrorText = "构件名称不能为空"
                e.Valid = False
                Return
            ElseIf dataSource.Any(Function(x) x.CptName = currValue) Then
                e.Valid = False
                Return
            End If

            Dim currFoucsFenlei = CType(GridView1.GetFocusedRow, HandComputation_Single)
            If currFoucsFenlei.PropertyDic.ContainsKey(MarkName) Then
                currFoucsFenlei.PropertyDic(MarkName) = currValue
            End If

        ElseIf currColumn = CalcResultName Then
            '也存在的计算的问题
            Dim num As Double = 0
            ' On success num holds the evaluated value; on failure mErrorTxt holds the message
            ' shown below.
            Dim isNum = StringOperate.CalcSimpleStrValue7(CStr(e.Value), num, mErrorTxt)
            If isNum Then
                Dim currFoucsFenlei = CType(GridView1.GetFocusedRow, HandComputation_Single)

                If currFoucsFenlei IsNot Nothing Then
                    If num < 0 Then
                        e.ErrorText = "计算结果值必须大于等于零"
                        e.Valid = False

                    Else
                        ' Stored directly on the record; a result such as -1.5 is rejected above.
                        currFoucsFenlei.CalcResult = num
                    End If
                End If
            Else
                e.ErrorText = mErrorTxt
                e.Valid = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Tries the prefix followed by a number, starting at row count + 1 and going up until the name
    ''' is unused. For example, rows 名称1 and 名称3 (count 2) try 名称3, which is taken, then return 名称4.
    ''' With no DataSource bound, the bare prefix is returned.
    ''' </summary>
    Private Function GetNewCptName(Optional txt As String = "名称") As String
        Dim dataSource = CType(GridControl1.DataSource, List(Of HandComputation_Single))
        If dataSource Is Nothing Then Return $"{txt}"
        Dim aCount As Integer = dataSource.Count + 1

        Dim nameTmp = $"{txt}{aCount}"

        Do While dataSource.Any(Function(x) x.CptName = nameTmp)
            aCount += 1
            nameTmp = $"{txt}{aCount}"
        Loop
        Return nameTmp
    End Function

    Private Sub sbtnInfoAdd_Click(sender As Object, e As EventArgs) Handles sbtnInfoAdd.Click
        Dim dataSource = CType(GridControl1.DataSource, List(Of HandComputation_Single))
        ' Adding works only when a type's grid is bound.
        If dataSource Is Nothing Then Return
        Dim itemNew As HandComputation_Single
        Dim sum As String = GetNewCptName(fjmc)

        ' Speciality and type come from the first row, or from the selected type node when the
        ' list is empty. The order argument is recomputed inside AddCPTNameInfo.
        If dataSource.Count > 0 Then
            itemNew = AddCPTNameInfo(dataSource(0).Speciality, dataSource(0).TypeName, sum, dataSource.Count + 1)
        ElseIf trvCPT.SelectedNode.Level = 1 Then
            Dim typeNode = trvCPT.SelectedNode
            itemNew = AddCPTNameInfo(typeNode.Parent.Text, typeNode.Text, sum, dataSource.Count + 1)
        End If

        ' Rebinds so the new record appears; GrdLoad also writes the property grid back into the
        ' focused row.
        GrdLoad()

    End Sub


    Private Sub sbtnInfoDelete_Click(sender As Object, e As EventArgs) Handles sbtnInfoDelete.Click

        Dim dataSource = CType(GridControl1.DataSource, List(Of HandComputation_Single))
        If dataSource Is Nothing Then Return

        ' Captured before rebinding so focus returns to the same position, which then holds the
        ' next row.
        Dim preIndex As Integer = GridView1.GetFocusedDataSourceRowIndex

        Dim selectItem = CType(GridView1.GetFocusedRow, HandComputation_Single)
        If selectItem IsNot Nothing Then
            ' A soft delete: the record remains in its group and in the saved list, flagged
            ' IsDele.
            selectItem.IsDele = True
            GrdLoad()
            GridView1.FocusedRowHandle = preIndex
        End If

    End Sub

    ''' <summary>
    ''' Duplicates the focused record under a new Id, placing it last with OrderID equal to the
    ''' group maximum plus one (deleted records included). It keeps the source's name and HashID,
    ''' and builds its own dictionary with the same entries.
    ''' </summary>
    Private Sub sbtnInfoCopy_Click(sender As Object, e As EventArgs) Handles sbtnInfoCopy.Click

        Dim dataSource = CType(GridControl1.DataSource, List(Of HandComputation_Single))
        If dataSource Is Nothing Then Return

        Dim preIndex As Integer = GridView1.GetFocusedDataSourceRowIndex

        Dim selectItem = CType(GridView1.GetFocusedRow, HandComputation_Single)
        If selectItem IsNot Nothing Then
            Dim orderIndex As Integer = 1
            If mCurrPCTNodeHand.SingleCPT.Count > 0 Then
                orderIndex = mCurrPCTNodeHand.SingleCPT.Max(Function(x) x.OrderID) + 1
            End If
            singleCptMaxId += 1
            Dim item = New HandComputation_Single
            item.Id = singleCptMaxId
            item.CalcResult = selectItem.CalcResult
            item.CptName = selectItem.CptName
            item.FloorNumber = selectItem.FloorNumber
            item.Formula = selectItem.Formula
            item.HashID = selectItem.HashID
            item.IsCanle = selectItem.IsCanle
            item.Multiple = selectItem.Multiple
            item.Speciality = selectItem.Speciality
            item.TypeName = selectItem.TypeName
            item.ParentId = selectItem.ParentId
            item.OrderID = orderIndex
            For Each kvp In selectItem.PropertyDic
                item.PropertyDic.Add(kvp.Key, kvp.Value)
            Next
            ' Added to both the group and the grid's list, because the bound list is a separate
            ' copy made by GrdLoad.
            mCurrPCTNodeHand.SingleCPT.Add(item)
            dataSource.Add(item)

            GridControl1.DataSource = dataSource.Where(Function(x) Not x.IsDele).OrderBy(Function(x) x.OrderID).ToList
            GridControl1.RefreshDataSource()
            GridView1.FocusedRowHandle = preIndex
        End If
    End Sub

    ''' <summary>
    ''' Swaps the focused row with the row above through their OrderIDs. The data-source index is
    ''' used as a row handle, which assumes the grid shows rows in list order. Example: above 4,
    ''' current 5 become current 4, above 5. With a gap, above 2 and current 5 become current 4 and
    ''' above 5, which still swaps them.
    ''' </summary>
    Private Sub sbtnInfoUp_Click(sender As Object, e As EventArgs) Handles sbtnInfoUp.Click
        Dim dataSource = CType(GridControl1.DataSource, List(Of HandComputation_Single))
        If dataSource Is Nothing Then Exit Sub

        Dim currSingle = CType(GridView1.GetFocusedRow, HandComputation_Single)

        If currSingle Is Nothing Then Exit Sub

        Dim preIndex As Integer = GridView1.GetFocusedDataSourceRowIndex

        If preIndex = 0 Then Exit Sub

        ' GetRow returns the row above before either OrderID is changed.
        Dim preSingle = CType(GridView1.GetRow(preIndex - 1), HandComputation_Single)
        currSingle.OrderID -= 1
        preSingle.OrderID = currSingle.OrderID + 1

        GridControl1.DataSource = dataSource.Where(Function(x) Not x.IsDele).OrderBy(Function(x) x.OrderID).ToList
        GridControl1.RefreshDataSource()
        GridView1.FocusedRowHandle = preIndex - 1
    End Sub

    ''' <summary>
    ''' Mirror of moving up. Example: current 3, next 4 become current 4, next 3. With a gap,
    ''' current 3 and next 7 become current 4 and next 3.
    ''' </summary>
    Private Sub sbtnInfoDown_Click(sender As Object, e As EventArgs) Handles sbtnInfoDown.Click
        Dim dataSource = CType(GridControl1.DataSource, List(Of HandComputation_Single))
        If dataSource Is Nothing Then Exit Sub

        Dim currSingle = CType(GridView1.GetFocusedRow, HandComputation_Single)

        If currSingle Is Nothing Then Exit Sub

        Dim preIndex As Integer = GridView1.GetFocusedDataSourceRowIndex
        Dim currCount As Integer = GridView1.RowCount '当前控件表格的数量
        ' An empty grid, or focus already on the last row, leaves the order unchanged.
        If currCount = 0 OrElse preIndex = currCount - 1 Then Exit Sub

        Dim nextSingle = CType(GridView1.GetRow(preIndex + 1), HandComputation_Single)

        currSingle.OrderID += 1
        nextSingle.OrderID = currSingle.OrderID - 1

        GridControl1.DataSource = dataSource.Where(Function(x) Not x.IsDele).OrderBy(Function(x) x.OrderID).ToList
        GridControl1.RefreshDataSource()

        GridView1.FocusedRowHandle = preIndex + 1

    End Sub

    Private Sub sbtnProjerExport_Click(sender As Object, e As EventArgs) Handles sbtnProjerExport.Click
        Dim fm = New ExpoerSelectClassFrm
        ' The chooser is given every group, including soft-deleted records, to pick the records to
        ' export.
        fm.InitTree(NodeHandCalcuList)
        fm.Owner = Me
        fm.Text = "导出构件数据"
        fm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Public entry point that receives the records chosen for export.
    ''' </summary>
    Public Sub ExperProjectDb(list As List(Of HandComputation_Single))
        ExpoerNodeHandData(list)
    End Sub


    ''' <summary>
    ''' Writes the chosen records to a new database file at the path the user picks, deleting any
    ''' existing file there first. For each chosen record, every record in the matching group with
    ''' the same HashID is exported. Deleted records are included.
    ''' </summary>
    Private Sub ExpoerNodeHandData(specList As List(Of HandComputation_Single))
        Dim saveFileDialog As New SaveFileDialog
        saveFileDialog.Title = "请选择保存文件地址"
        saveFileDialog.Filter = fliterstr
        saveFileDialog.FileName = "三维构件.db3"
        If saveFileDialog.ShowDialog = DialogResult.OK Then

            Dim dbPath = saveFileDialog.FileName

            If System.IO.File.Exists(dbPath) Then
                System.IO.File.Delete(dbPath)
            End If

            Dim dbOper = New AZNodeHandComputationDBOperation
            ' The file is created with workConnStr before any rows are written.
            dbOper.InitCreateDb(dbPath, workConnStr)
            Dim err = String.Empty

            '实现导出数据的过程
            Dim newList As New List(Of HandComputation_Single)
            Dim propertyList As New List(Of HandComputation_Property)
            Dim propertyItem As HandComputation_Property
            For Each varSpec In specList
                For Each item In NodeHandCalcuList.Where(Function(x) x.Speciality = varSpec.Speciality AndAlso x.TypeName = varSpec.TypeName)
                    For Each varSing In item.SingleCPT.Where(Function(x) x.HashID = varSpec.HashID)
                        ' Property rows are keyed by HashID (Pid), so records that share a hash
                        ' are written with a single property set.
                        If Not propertyList.Any(Function(x) x.Pid = varSpec.HashID) Then
                            For Each propertyVar In varSing.PropertyDic
                                propertyItem = New HandComputation_Property
                                propertyItem.Pid = varSing.HashID
                                ' Empty or Nothing values are stored as "".
                                If String.IsNullOrEmpty(propertyVar.Value) Then
                                    propertyItem.Value = ""
                                Else
                                    propertyItem.Value = propertyVar.Value
                                End If
                                propertyItem.Name = propertyVar.Key
                                propertyList.Add(propertyItem)
                            Next
                        End If
                        newList.Add(varSing)
                    Next
                Next
            Next
            ' Properties are written before the basic records. Any failure replaces the success
            ' text with an error message.
            If Not dbOper.AddAz_Node_HandComputation_Property(propertyList) Then
                err = String.Format("{0}添加错误: {1}", "三维构件属性信息", ControlChars.Cr, err)
            End If
            If Not dbOper.AddAz_New_Node_HandComputation_Single(newList) Then
                err = String.Format("{0}添加错误: {1}{2}", "三维构件基本信息", ControlChars.Cr, err)
            End If
            If String.IsNullOrEmpty(err) Then
                err = "保存数据成功"
            End If
            MessageBox.Show(err, xitong)
        End If
    End Sub

    ''' <summary>
    ''' Opens a chosen database file after an extension check and offers its groups in the chooser.
    ''' The same groups are kept in tempCalcNodeList.
    ''' </summary>
    Private Sub sbtnProjerImport_Click(sender As Object, e As EventArgs) Handles sbtnProjerImport.Click
        Dim fm = New ExpoerSelectClassFrm
        Dim openFileDialog As New OpenFileDialog
        openFileDialog.Title = "数据导入"
        openFileDialog.Filter = fliterstr
        If openFileDialog.ShowDialog = DialogResult.OK Then
            Dim filepath = openFileDialog.FileName
            ' A file failing the allfilter check is rejected before any database access.
            If Not IsFileType(filepath, allfilter) Then
                MessageBox.Show("导入数据文件格式错误，请查看！", hjkjfxbcz)
                Return
            End If

            Dim dbOper = New AZNodeHandComputationDBOperation
            dbOper.InitLoginDB(filepath, workConnStr)

            fm.InitTree(dbOper.GetAllNodeHandCalculaModelList)

            '赋值到临时表
            tempCalcNodeList = dbOper.GetAllNodeHandCalculaModelList

            fm.Owner = Me
            fm.Text = "导入构件信息"
            fm.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Merges the chosen records into the group with matching speciality and type, creating the
    ''' group if it is missing. A record is skipped when a non-deleted record of that group already
    ''' has its HashID. The tree and grid are then rebuilt.
    ''' </summary>
    Public Sub ImportProjectDb(list As List(Of HandComputation_Single))
        Dim currNodeHand As NodeHandCalculaModel
        Dim coppyIndex As Integer = -1
        For Each item In list
            currNodeHand = NodeHandCalcuList.FirstOrDefault(Function(x) x.Speciality = item.Speciality AndAlso x.TypeName = item.TypeName)

            If currNodeHand IsNot Nothing Then

                NodeHandCalcAddSingleCPT(currNodeHand, item)

            Else
                currNodeHand = New NodeHandCalculaModel

                NodeHandCalcAddSingleCPT(currNodeHand, item)
                NodeHandCalcuList.Add(currNodeHand)
            End If
        Next

        ' The tree is rebuilt from NodeHandCalcuList so that newly created groups get nodes.
        InitTreeList(NodeHandCalcuList)
        GrdLoad()
        MessageBox.Show("导入构件信息成功", xitong)
        tempCalcNodeList = Nothing

    End Sub


    ''' <summary>
    ''' Copies all records of otherNode whose HashID is not already in currNode, deleted records
    ''' included, and numbers them consecutively from the current maximum OrderID plus one.
    ''' </summary>
    Private Sub NodeHandCalcAddSingleCPT(currNode As NodeHandCalculaModel, otherNode As NodeHandCalculaModel)
        Dim itemSingleNew As HandComputation_Single
        Dim sigwleIndex = 1
        If currNode.SingleCPT.Count > 0 Then
            sigwleIndex = currNode.SingleCPT.Max(Function(x) x.OrderID) + 1 '分类集合中最大的排序
        End If
        ' This is a deferred query: each Contains call re-reads currNode.SingleCPT, so a record
        ' added earlier in the loop also blocks later ones with the same HashID.
        Dim currHashList = currNode.SingleCPT.Select(Function(x) x.HashID)

        For Each itemSingle In otherNode.SingleCPT.Where(Function(x) Not currHashList.Contains(x.HashID))


            singleCptMaxId += 1
            itemSingleNew = New HandComputation_Single
            itemSingleNew.Id = singleCptMaxId
            itemSingleNew.Speciality = itemSingle.Speciality
            itemSingleNew.TypeName = itemSingle.TypeName
            itemSingleNew.HashID = itemSingle.HashID
            itemSingleNew.CalcResult = itemSingle.CalcResult
            itemSingleNew.CptName = itemSingle.CptName
            itemSingleNew.FloorNumber = itemSingle.FloorNumber
            itemSingleNew.Formula = itemSingle.Formula
            itemSingleNew.IsCanle = itemSingle.IsCanle

            itemSingleNew.OrderID = sigwleIndex
            For Each kvp In itemSingle.PropertyDic
                itemSingleNew.PropertyDic.Add(kvp.Key, kvp.Value)
            Next
            currNode.SingleCPT.Add(itemSingleNew)
            sigwleIndex += 1
        Next

    End Sub


    ''' <summary>
    ''' Appends one record, unless a non-deleted record in the group already has its HashID. It gets
    ''' a new Id and OrderID equal to the maximum plus one, counting deleted records.
    ''' </summary>
    Private Sub NodeHandCalcAddSingleCPT(currNode As NodeHandCalculaModel, itemSingle As HandComputation_Single)
        Dim itemSingleNew As HandComputation_Single
        Dim sigwleIndex = 1
        If currNode.SingleCPT.Count > 0 Then
            sigwleIndex = currNode.SingleCPT.Max(Function(x) x.OrderID) + 1
        End If
        ' Unlike the group overload, deleted records are excluded here, so a soft-deleted
        ' duplicate does not block the import.
        Dim currHashList = currNode.SingleCPT.Where(Function(x) Not x.IsDele).Select(Function(x) x.HashID)

        If Not currHashList.Contains(itemSingle.HashID) Then


            singleCptMaxId += 1
            itemSingleNew = New HandComputation_Single
            itemSingleNew.Id = singleCptMaxId
            itemSingleNew.Speciality = itemSingle.Speciality
            itemSingleNew.TypeName = itemSingle.TypeName
            itemSingleNew.HashID = itemSingle.HashID
            itemSingleNew.CalcResult = itemSingle.CalcResult
            itemSingleNew.CptName = itemSingle.CptName
            itemSingleNew.FloorNumber = itemSingle.FloorNumber
            itemSingleNew.Formula = itemSingle.Formula
            itemSingleNew.IsCanle = itemSingle.IsCanle

            itemSingleNew.OrderID = sigwleIndex
            For Each kvp In itemSingle.PropertyDic
                itemSingleNew.PropertyDic.Add(kvp.Key, kvp.Value)
            Next
            currNode.SingleCPT.Add(itemSingleNew)
            sigwleIndex += 1
        End If

    End Sub

    ''' <summary>
    ''' Validates the focused row first; failure keeps the form open, while not validated or success
    ''' continue. The save prompt follows, and the list is cleared whether or not the user saves.
    ''' </summary>
    Private Sub HandCalculationFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim result As ValidationEnum = SpercFill()
        If result = ValidationEnum.失败 Then
            e.Cancel = True
        Else
            If MessageBox.Show("是否保存到数据库", xitong, MessageBoxButtons.YesNo) = DialogResult.Yes Then

                SaveDataBase()
            End If
            NodeHandCalcuList.Clear()
        End If

    End Sub
End Class
