' Lets the user assign selected Revit elements to a project system chosen on one of three tabs
' (electrical, plumbing, HVAC), and helps find and isolate the elements that belong to it. Each
' tab's tree view supplies an ActiveSystem whose ID becomes a system name of the form "R" plus the
' ID. OK packs that system's settings into a dictionary, stores it with the qualifying elements on
' an external event handler and raises the event, then lists the rejected elements in a second
' form. Analyze gathers elements, either by picking one and following its connectors or from the
' current selection, and Query finds elements already tagged with the system. The check boxes
' interlock through their change handlers, and temporary isolation is switched off before each new
' isolation and when the form closes.
Imports System.Windows.Forms
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports RaldaZa.AzBase3D.BaseData
Imports AZCommInit
Imports PeltaTia
Imports RaldaZa.AzBase3D

''' <summary>
''' Keeps one UI document and one ExternalEvent for its whole life; model data is handed to the
''' event handler, while the form's own handlers change only the selection, the shown elements and
''' temporary view modes.
''' </summary>
Public Class SpecialtySystemSetFrm


    ''' <summary>
    ''' Handler that receives the system dictionary and element list on each OK click; mExEvent is
    ''' created from this object, so raising mExEvent runs it.
    ''' </summary>
    Private mEveSetSysLoop As ExecuteEventSetSystemLoop
    Private mExEvent As ExternalEvent
    ''' <summary>
    ''' Source of the document, selection and active view for every handler in the form.
    ''' </summary>
    Private mUiDoc As UIDocument
    ''' <summary>
    ''' Most recent disqualification form; a new one replaces it on each OK click that rejects
    ''' elements, and it is brought to the front whenever this form is activated.
    ''' </summary>
    Private mChildFrm As DisqualificationFrm = Nothing
    Private _elecSystemManager As AzSystemManager
    Private _hvacSystemManager As AzSystemManager
    Private _plumbingSystemManager As AzSystemManager
    Private plumSystem As Object

    ''' <summary>
    ''' The setter also passes the manager to the electrical tree view; the getter returns the
    ''' stored field, not whatever the tree view currently holds.
    ''' </summary>
    Public Property ElecSystemManager() As AzSystemManager
        Get
            Return _elecSystemManager
        End Get
        Set(ByVal value As AzSystemManager)
            _elecSystemManager = value
            Me.tvElectr.SystemManager = value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as ElecSystemManager, feeding the plumbing tree view.
    ''' </summary>
    Public Property PlumbingSystemManager() As AzSystemManager
        Get
            Return _plumbingSystemManager
        End Get
        Set(ByVal value As AzSystemManager)
            _plumbingSystemManager = value
            Me.tvPlumbing.SystemManager = value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as ElecSystemManager, feeding the HVAC tree view.
    ''' </summary>
    Public Property HvacSystemManager() As AzSystemManager
        Get
            Return _hvacSystemManager
        End Get
        Set(ByVal value As AzSystemManager)
            _hvacSystemManager = value
            Me.tvHvac.SystemManager = value
        End Set
    End Property

    Public Sub New(ByVal eveSetSysLoop As ExecuteEventSetSystemLoop, ByVal uiDocument As UIDocument)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.mEveSetSysLoop = eveSetSysLoop
        ' The event is created once per form and raised again on every OK click, so the handler's
        ' properties must be set before each Raise.
        mExEvent = ExternalEvent.Create(mEveSetSysLoop)
        mUiDoc = uiDocument
        ' All three trees are read-only and show project systems; the buttons read their
        ' ActiveSystem and accept only the matching project system type.
        Me.tvElectr.ReadOnly = True
        Me.tvElectr.ShowProjectSystem = True
        Me.tvPlumbing.ReadOnly = True
        Me.tvPlumbing.ShowProjectSystem = True
        Me.tvHvac.ReadOnly = True
        Me.tvHvac.ShowProjectSystem = True
    End Sub
    ''' <summary>
    ''' Applies the active system of the current tab to the selected elements. Only elements whose
    ''' 族名称 is one of the specialty's CPT family names go to the external event; the others are
    ''' collected as DisqualificationCPT records and shown in DisqualificationFrm together with the
    ''' allowed names.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        Dim page As TabPage = Me.tcSystemLoop.SelectedTab
        Dim checkNode As TreeNode = Nothing
        Dim listElems As New List(Of Element)
        Dim eleIds As ICollection(Of ElementId) = Nothing
        Dim uiDocSel As Autodesk.Revit.UI.Selection.Selection = mUiDoc.Selection
        Dim elemId As Integer = 0
        Dim systemId As String = String.Empty
        Dim dicPrjCfg As New Dictionary(Of String, String)
        Dim firstTypeName As String = String.Empty
        Dim cptFirstTypeNameList As List(Of String) = Nothing
        Dim setDisqualificCPTList As List(Of DisqualificationCPT) = Nothing
        Dim setDisqualificCPT As DisqualificationCPT = Nothing
        Dim updataElemTypeNameList As List(Of Element)

        ' Each branch copies the active system's settings into dicPrjCfg under Chinese keys. Enum
        ' values are stored by their names, and 系统名称 is "R" plus the ID, so ID 7 becomes "R7". A
        ' tab with no project system chosen shows a prompt and stops before the selection is read.
        Select Case page.Name
            Case "tpElectr"

                If TypeOf Me.tvElectr.ActiveSystem Is ElectricProjectSystem Then
                    Dim eSys As ElectricProjectSystem = CType(Me.tvElectr.ActiveSystem, ElectricProjectSystem)
                    dicPrjCfg.Add("专业", [Enum].GetName(GetType(AzSpecialityType), eSys.SpecialityType))
                    dicPrjCfg.Add("管材型号", eSys.PipeModel)
                    dicPrjCfg.Add("敷设方式", eSys.LayType)
                    dicPrjCfg.Add("配线方式类型", [Enum].GetName(GetType(WiringType), eSys.WiringType))
                    dicPrjCfg.Add("配线1型号", eSys.WiringModel1)
                    dicPrjCfg.Add("配线1根数", eSys.WiringCount1)
                    dicPrjCfg.Add("配线2型号", eSys.WiringModel2)
                    dicPrjCfg.Add("配线2根数", eSys.WiringCount2)
                    dicPrjCfg.Add("系统类型", [Enum].GetName(GetType(AzSystemType), eSys.SystemType))
                    dicPrjCfg.Add("系统名称", String.Format("R{0}", eSys.ID))
                Else
                    MessageBox.Show("请先设置电气系统加载类别！", "提示")
                    Return
                End If

            Case "tpPlumbing"

                If TypeOf Me.tvPlumbing.ActiveSystem Is PlumbingProjectSystem Then
                    Dim pSys As PlumbingProjectSystem = CType(Me.tvPlumbing.ActiveSystem, PlumbingProjectSystem)
                    dicPrjCfg.Add("专业", [Enum].GetName(GetType(AzSpecialityType), pSys.SpecialityType))
                    dicPrjCfg.Add("管材类型", pSys.Material)
                    dicPrjCfg.Add("连接方式类型", pSys.JunctionType)
                    dicPrjCfg.Add("系统类型", [Enum].GetName(GetType(AzSystemType), pSys.SystemType))
                    dicPrjCfg.Add("系统名称", String.Format("R{0}", pSys.ID))
                Else
                    MessageBox.Show("请先设置给排水系统加载类别！", "提示")
                    Return
                End If

            Case "tpHvac"
                If TypeOf Me.tvHvac.ActiveSystem Is HvacProjectSystem Then
                    Dim hSys As HvacProjectSystem = CType(Me.tvHvac.ActiveSystem, HvacProjectSystem)
                    dicPrjCfg.Add("专业", [Enum].GetName(GetType(AzSpecialityType), hSys.SpecialityType))
                    dicPrjCfg.Add("管材类型", hSys.Material)
                    dicPrjCfg.Add("压力等级", [Enum].GetName(GetType(AirDuctPressureLevel), hSys.PressureLevel))
                    ' IIf turns each flag into 是 or 否, so the dictionary holds text for every HVAC
                    ' option.
                    dicPrjCfg.Add("是否喷漆", IIf(hSys.IsPaint, "是", "否"))
                    dicPrjCfg.Add("是否保温", IIf(hSys.IsInsulate, "是", "否"))
                    dicPrjCfg.Add("是否吊架", IIf(hSys.IsHanger, "是", "否"))
                    dicPrjCfg.Add("系统类型", [Enum].GetName(GetType(AzSystemType), hSys.SystemType))
                    dicPrjCfg.Add("系统名称", String.Format("R{0}", hSys.ID))
                Else
                    MessageBox.Show("请先设置暖通系统加载类别！", "提示")
                    Return
                End If


            Case Else
        End Select

        ' A snapshot of the user's current Revit selection; nothing is picked interactively in
        ' this handler.
        eleIds = uiDocSel.GetElementIds

        If eleIds.Count = 0 Then
            MessageBox.Show("未选择任何图元，请选择图元!", "提示")
            Return
        End If

        For Each id As ElementId In eleIds
            listElems.Add(mUiDoc.Document.GetElement(id))
        Next

        If listElems.Count = 0 Then
            MessageBox.Show("选择图元中未选择到任何可用图元，请选择可用图元!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        '选择中第一个类型名
        cptFirstTypeNameList = CommInit.AzXmlConfig3D.GetCPTTypeListBySpecialityName(dicPrjCfg("专业"))
        setDisqualificCPTList = New List(Of DisqualificationCPT)()
        setDisqualificCPT = Nothing
        firstTypeName = String.Empty
        updataElemTypeNameList = New List(Of Element)

        ' Each element is compared by its 族名称 property, so an element whose family name is not in
        ' the list lands in the rejected list even if it sits in the right category.
        For Each localElement As Element In listElems
            firstTypeName = CommInit.PropertyOperate.GetPropertyValue(localElement, "族名称")
            If cptFirstTypeNameList.Contains(firstTypeName) Then
                updataElemTypeNameList.Add(localElement)

            Else
                ' The rejected record keeps the integer id, the element name and the family name,
                ' which is what the disqualification form is given.
                setDisqualificCPT = New DisqualificationCPT
                setDisqualificCPT.ElemID = localElement.Id.IntegerValue
                setDisqualificCPT.ElemName = localElement.Name
                setDisqualificCPT.ElemTypeName = firstTypeName
                setDisqualificCPTList.Add(setDisqualificCPT)
            End If
        Next

        ' Both values are stored on the handler object before Raise. Raise only queues the
        ' request; Revit runs the handler later, after this click has finished.
        mEveSetSysLoop.SystemLoopDic = dicPrjCfg
        mEveSetSysLoop.UpdataElemList = updataElemTypeNameList
        ' The event is raised even when every element was rejected, in which case the handler gets
        ' an empty element list.
        mExEvent.Raise()

        If setDisqualificCPTList.Count > 0 Then
            mChildFrm = New DisqualificationFrm(mUiDoc)
            mChildFrm.Init(setDisqualificCPTList, cptFirstTypeNameList)
            ' Shown modeless, so the user can keep working in Revit; the PeltaTia.WindowsHandler
            ' instance is passed as its owner.
            mChildFrm.Show(New PeltaTia.WindowsHandler)
        End If

    End Sub
    ''' <summary>
    ''' 隔离当前有专业构件排除其他系统构件
    ''' </summary>
    ''' <param name="sysLoop"></param>
    ''' <remarks></remarks>
    Private Sub TabSetCPTTemporaryCurrSystemLoop(ByVal sysLoop As String)
        ' Clears earlier isolation first, so with chkCurrentLoop unchecked this call only restores
        ' the full view. Otherwise it isolates every element of the tab's CPT types whose 系统名称
        ' equals sysLoop; "无" is treated as no system, so such elements are never included.
        ExitCPTTemporaryQuarantine()

        If chkCurrentLoop.Checked Then
            Dim currPage As TabPage = Me.tcSystemLoop.SelectedTab
            Dim projectName As String = String.Empty    '当前选择的系统名称
            Dim listTypeNames As List(Of String)  '包含的CTP 类型名称
            Dim listId As New List(Of ElementId)

            ' The tab name is mapped to the specialty name that the CPT type lookup expects: 电气,
            ' 给排水 or 暖通.
            Select Case currPage.Name
                Case "tpElectr"
                    projectName = "电气"
                Case "tpPlumbing"
                    projectName = "给排水"
                Case "tpHvac"
                    projectName = "暖通"
                Case Else

            End Select


            listTypeNames = CommInit.AzXmlConfig3D.GetCPTTypeNameListByProjectName(projectName)  '排除其他专业CPT族类型
            Dim locElems As IList(Of Element) = New List(Of Element)
            For Each cptTN As String In listTypeNames
                ' Every element of each CPT type name is fetched and then tested one by one, so
                ' the cost grows with the number of such elements in the model.
                locElems = CommInit.PropertyOperate.GetElementListWhereByTypeName(cptTN)
                For Each ele As Element In locElems
                    Dim sysName As String = CommInit.PropertyOperate.GetPropertyValue(ele, "系统名称")
                    If sysName = "无" Then
                        sysName = String.Empty
                    End If
                    If String.IsNullOrEmpty(sysName) OrElse sysName <> sysLoop Then
                        Continue For
                    End If
                    listId.Add(ele.Id)
                Next
            Next

            mUiDoc.ActiveView.IsolateElementsTemporary(listId)
        End If


    End Sub
    ''' <summary>
    '''  CPT临时隔离
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TabSetCPTTemporaryQuarantine(ByVal isExcludeSysLoop As Boolean)
        ' Same flow as TabSetCPTTemporaryCurrSystemLoop, but it runs only when
        ' chkQuarantineShowProje is checked and isolates all elements of the specialty's CPT
        ' types. With isExcludeSysLoop set, it keeps only elements that have no system name, where
        ' "无" counts as none.
        ExitCPTTemporaryQuarantine()

        If chkQuarantineShowProje.Checked Then
            Dim currPage As TabPage = Me.tcSystemLoop.SelectedTab
            Dim projectName As String = String.Empty    '当前选择的系统名称
            Dim listTypeNames As List(Of String)  '包含的CTP 类型名称
            Dim listId As New List(Of ElementId)
            Select Case currPage.Name
                Case "tpElectr"
                    projectName = "电气"
                Case "tpPlumbing"
                    projectName = "给排水"
                Case "tpHvac"
                    projectName = "暖通"
                Case Else

            End Select

            listTypeNames = CommInit.AzXmlConfig3D.GetCPTTypeNameListByProjectName(projectName)  '排除其他专业CPT族类型
            Dim locElems As IList(Of Element) = New List(Of Element)
            For Each cptTN As String In listTypeNames
                locElems = CommInit.PropertyOperate.GetElementListWhereByTypeName(cptTN)
                For Each ele As Element In locElems
                    Dim sysName As String = CommInit.PropertyOperate.GetPropertyValue(ele, "系统名称")
                    If sysName = "无" Then
                        sysName = String.Empty
                    End If
                    ' When excluding, any element already assigned to a system is skipped, leaving
                    ' only unassigned elements isolated.
                    If isExcludeSysLoop Then
                        If Not String.IsNullOrEmpty(sysName) Then
                            Continue For
                        End If
                    End If
                    listId.Add(ele.Id)
                Next
            Next
            mUiDoc.ActiveView.IsolateElementsTemporary(listId)
        End If

    End Sub
    ''' <summary>
    ''' 退出临时隔离
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ExitCPTTemporaryQuarantine()
        '判断视图是否处于临时隔离模式
        Try
            ' Only the hide/isolate mode is turned off. Any exception from the check or from
            ' disabling it is swallowed, so callers go on to their own isolation regardless.
            If mUiDoc.ActiveView.IsInTemporaryViewMode(TemporaryViewMode.TemporaryHideIsolate) Then
                mUiDoc.ActiveView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryHideIsolate)
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Hides, in the active view, elements of CPT types that belong to specialties other than
    ''' tabName. With chkExcludeSysLoop checked, elements carrying any 系统名称 stay visible; "无" is not
    ''' mapped to empty here, so elements marked "无" also stay visible. Earlier hiding is not
    ''' cleared first.
    ''' </summary>
    Private Sub TabSetCPTTemporaryHide(ByVal tabName As String)
        Dim listTypeNames As List(Of String)  '不包含的CTP类型名称
        Dim listId As New List(Of ElementId)
        listTypeNames = CommInit.AzXmlConfig3D.GetCPTTypeNameListByExcludeProjectName(tabName)  '排除其他专业CPT族类型
        Dim locElems As IList(Of Element) = New List(Of Element)

        For Each cptTN As String In listTypeNames
            locElems = CommInit.PropertyOperate.GetElementListWhereByTypeName(cptTN)
            For Each ele As Element In locElems
                Dim sysName As String = CommInit.PropertyOperate.GetPropertyValue(ele, "系统名称")
                If chkExcludeSysLoop.Checked Then
                    If Not String.IsNullOrEmpty(sysName) Then
                        Continue For
                    End If
                End If
                listId.Add(ele.Id)
            Next
        Next

        mUiDoc.ActiveView.HideElementsTemporary(listId)

    End Sub
    ''' <summary>
    ''' 根节点循环连接对象
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <param name="cateList"></param>
    ''' <remarks></remarks>
    Private Function LoopConnectorElements(ByVal doc As Document, ByVal elem As Element, ByVal cateList As List(Of BuiltInCategory)) As List(Of Element)
        ' Seeds the list with the start element, then collects everything reachable through
        ' connectors by depth-first recursion.
        Dim list As New List(Of Element)
        list.Add(elem)
        ConnectorBoundingBoxElements(list, doc, elem, cateList, elem)
        ' Repeats can arise because each level builds its candidate list before recursing. With A
        ' linked to B and C, and B linked to C, C is added under B and then again back at A's
        ' level. Distinct runs over the result to drop such repeats.
        list = list.Distinct.ToList()
        LoopConnectorElements = list
    End Function
    ''' <summary>
    ''' Neighbours come from PipeElemCommonClass.ConnectorWhereCategoryList, called with Nothing as
    ''' its second argument. Elements are matched by ElementId integer value, and the recursion
    ''' depth grows with the length of the connected run.
    ''' </summary>
    Private Sub ConnectorBoundingBoxElements(ByRef list As List(Of Element), ByVal doc As Document, ByVal elem As Element, ByVal cateList As List(Of BuiltInCategory), ByVal oElem As Element)
        Dim FilterElements As New List(Of Element)
        Dim eleList As List(Of Element) = PipeElemCommonClass.ConnectorWhereCategoryList(elem, Nothing)
        For Each e As Element In eleList
            ' Only neighbours not yet in the shared list are followed, which stops the walk from
            ' cycling around closed loops.
            If Not list.Any(Function(u As Element) u.Id.IntegerValue = e.Id.IntegerValue) Then
                FilterElements.Add(e)
            End If
        Next
        If FilterElements.Count > 0 Then
            For Each ele As Element In FilterElements
                ' oElem is the element one level up, which is never walked again.
                If ele.Id.IntegerValue = oElem.Id.IntegerValue Then
                    Continue For
                Else
                    list.Add(ele)
                    ConnectorBoundingBoxElements(list, doc, ele, cateList, elem)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Marks the initially selected tab's image key as selected when the form opens.
    ''' </summary>
    Private Sub SpecialtySystemSetFrm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        TagSelectImgKey(Me.tcSystemLoop.SelectedTab.ImageKey)
    End Sub
    ''' <summary>
    ''' Rebuilds every tab's image key so that only the tab whose key equals selectImgKey carries
    ''' "_Sel". The part after the last "_" is kept as a suffix without "_Sel". For example, "elec"
    ''' becomes "elec_Sel" when selected; later "elec_Sel" splits into "elec" and an empty suffix
    ''' and returns to "elec" when unselected.
    ''' </summary>
    Private Sub TagSelectImgKey(ByVal selectImgKey As String)
        Dim localImageKey As String = ""
        Dim postImageKey As String = ""
        For Each tabPg As TabPage In Me.tcSystemLoop.TabPages
            localImageKey = tabPg.ImageKey
            postImageKey = ""
            ' The test is > 0, so a key with no "_" or one starting with "_" is kept whole as the
            ' base with an empty suffix.
            If localImageKey.LastIndexOf("_") > 0 Then
                localImageKey = localImageKey.Substring(0, localImageKey.LastIndexOf("_"))
                postImageKey = tabPg.ImageKey.Substring(tabPg.ImageKey.LastIndexOf("_")).Replace("_Sel", "")
            End If
            ' Tabs are matched by image key string, so any tab whose key equals the selected tab's
            ' key is marked as well.
            If tabPg.ImageKey = selectImgKey Then
                tabPg.ImageKey = String.Concat(localImageKey, "_Sel", postImageKey)
            Else
                tabPg.ImageKey = localImageKey.Replace("_Sel", "") & postImageKey
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds one top-level node per dictionary key, with that key's nodes as its children, then
    ''' expands the whole tree; a Nothing dictionary leaves the tree untouched.
    ''' </summary>
    Private Sub LoadTree(ByVal tree As TreeView, ByVal treeNodeDic As Dictionary(Of String, List(Of TreeNode)))
        Dim topic As TreeNode = Nothing
        If treeNodeDic IsNot Nothing Then
            For Each kv As KeyValuePair(Of String, List(Of TreeNode)) In treeNodeDic

                topic = New TreeNode(kv.Key)
                For Each node As TreeNode In kv.Value
                    topic.Nodes.Add(node)

                Next
                tree.Nodes.Add(topic)

            Next
            tree.ExpandAll()
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' An Escape keystroke is sent through PeltaTia.SimulateKeyboard before the form closes.
        Call PeltaTia.SimulateKeyboard.SendESC()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps the tab image highlight in step with the selected tab.
    ''' </summary>
    Private Sub tcSystemLoop_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tcSystemLoop.SelectedIndexChanged
        TagSelectImgKey(Me.tcSystemLoop.SelectedTab.ImageKey)
    End Sub
    ''' <summary>
    ''' Builds the pick filter's category list from a category key. Pipe keys get pipe, sprinkler
    ''' and mechanical equipment categories; cable tray keys get tray categories; Mechanical_AZ gets
    ''' duct categories and mechanical equipment.
    ''' </summary>
    Private Function GetBuiltInCategorySelectionFilter(ByVal typeName As String) As PeltaTia.BuiltInCategorySelectionFilter
        Dim beSFilter As New PeltaTia.BuiltInCategorySelectionFilter
        Dim bicList As New List(Of BuiltInCategory)
        Select Case typeName
            Case "pipe_AZ"

                bicList.Add(BuiltInCategory.OST_PipeCurves)
                bicList.Add(BuiltInCategory.OST_PipeAccessory)
                bicList.Add(BuiltInCategory.OST_PipeFitting)
                bicList.Add(BuiltInCategory.OST_Sprinklers)
                bicList.Add(BuiltInCategory.OST_MechanicalEquipment)


                beSFilter.CategoryList = bicList
            Case "CableTray_AZ"


                bicList.Add(BuiltInCategory.OST_CableTray)
                bicList.Add(BuiltInCategory.OST_CableTrayFitting)


                beSFilter.CategoryList = bicList
            ' These four names, including the 电缆电栈 key used by the electrical tab, all map to
            ' conduit and conduit fittings.
            Case "给水", "消防水", "电气管道", "电缆电栈"


                bicList.Add(BuiltInCategory.OST_Conduit)
                bicList.Add(BuiltInCategory.OST_ConduitFitting)


                beSFilter.CategoryList = bicList
            Case "Mechanical_AZ"


                bicList.Add(BuiltInCategory.OST_DuctCurves)
                bicList.Add(BuiltInCategory.OST_DuctAccessory)
                bicList.Add(BuiltInCategory.OST_DuctFitting)
                bicList.Add(BuiltInCategory.OST_DuctTerminal)
                bicList.Add(BuiltInCategory.OST_MechanicalEquipment)


                beSFilter.CategoryList = bicList
            ' An unknown key leaves CategoryList unassigned on the returned filter.
            Case Else

        End Select
        GetBuiltInCategorySelectionFilter = beSFilter
    End Function
    ''' <summary>
    ''' Maps a specialty name to a category key for GetBuiltInCategorySelectionFilter: 强电 and 弱电 map
    ''' to 电缆电栈, the pipe and 喷淋水 names map to pipe_AZ, and 风管 maps to Mechanical_AZ. Any other name
    ''' returns an empty string, which falls to Case Else there.
    ''' </summary>
    Private Function GetPipeTypeNameBySpecialityName(ByVal specName As String) As String
        Dim typename As String = String.Empty
        Select Case specName
            Case "强电", "弱电"
                typename = "电缆电栈"
            Case "PuGuan_AZ", "RuiXingGuanDao", "BoLiGuan_AZ", "X-DuctPipe_AZ"
                typename = "pipe_AZ"
            Case "风管"
                typename = "Mechanical_AZ"
            Case "喷淋水"
                typename = "pipe_AZ"
            Case Else
        End Select
        GetPipeTypeNameBySpecialityName = typename
    End Function

    ''' <summary>
    ''' Finds candidate elements for the active system. With chkCurrentLoop checked it only isolates
    ''' elements already in that system. Otherwise it resets isolation, isolates the specialty if
    ''' asked, then selects and shows the matching elements, taken either from a connector walk
    ''' started at a picked element (chkAuto) or from the current selection.
    ''' </summary>
    Private Sub btnAnalyze_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnalyze.Click
        Dim page As TabPage = Me.tcSystemLoop.SelectedTab
        Dim checkNode As TreeNode = Nothing
        Dim uiDocSel As Autodesk.Revit.UI.Selection.Selection = mUiDoc.Selection
        Dim sysLoopDic As New Dictionary(Of String, String)
        Dim beSFilter As New PeltaTia.BuiltInCategorySelectionFilter
        Dim listElems As New List(Of Element)
        Dim isAuto As Boolean = chkAuto.Checked
        Dim elemId As Integer = 0
        Dim sysLoop As String = ""
        Dim catName As String = ""
        Dim spcName As String = ""
        Dim cptFirstTypeNameList As List(Of String)

        Select Case page.Name
            ' The electrical tab always uses the 电缆电栈 key (conduit categories), while the other
            ' tabs derive the key from the specialty name.
            Case "tpElectr"
                catName = "电缆电栈"
                If TypeOf Me.tvElectr.ActiveSystem Is ElectricProjectSystem Then
                    Dim eSys As ElectricProjectSystem = CType(Me.tvElectr.ActiveSystem, ElectricProjectSystem)
                    sysLoopDic.Add("专业", [Enum].GetName(GetType(AzSpecialityType), eSys.SpecialityType))
                    ' The ID is stored in the string dictionary and read back with CInt to build
                    ' sysLoop, so ID 12 gives "R12".
                    sysLoopDic.Add("系统名称", eSys.ID)
                Else
                    MessageBox.Show("请先设置电气系统加载类别！", "提示")
                    Return
                End If
                elemId = CInt(sysLoopDic.Item("系统名称"))
                sysLoop = String.Format("R{0}", elemId)
                spcName = sysLoopDic.Item("专业")
                beSFilter = GetBuiltInCategorySelectionFilter(catName)

            Case "tpPlumbing"

                If TypeOf Me.tvPlumbing.ActiveSystem Is PlumbingProjectSystem Then
                    Dim pSys As PlumbingProjectSystem = CType(Me.tvPlumbing.ActiveSystem, PlumbingProjectSystem)
                    sysLoopDic.Add("专业", [Enum].GetName(GetType(AzSpecialityType), pSys.SpecialityType))
                    sysLoopDic.Add("系统名称", pSys.ID)
                Else
                    MessageBox.Show("请先设置给排水系统加载类别！", "提示")
                    Return
                End If
                elemId = CInt(sysLoopDic.Item("系统名称"))
                sysLoop = String.Format("R{0}", elemId)
                catName = GetPipeTypeNameBySpecialityName(sysLoopDic.Item("专业"))
                spcName = sysLoopDic.Item("专业")

                beSFilter = GetBuiltInCategorySelectionFilter(catName)


            Case "tpHvac"

                If TypeOf Me.tvHvac.ActiveSystem Is HvacProjectSystem Then
                    Dim hSys As HvacProjectSystem = CType(Me.tvHvac.ActiveSystem, HvacProjectSystem)
                    sysLoopDic.Add("专业", [Enum].GetName(GetType(AzSpecialityType), hSys.SpecialityType))
                    sysLoopDic.Add("系统名称", hSys.ID)
                Else
                    MessageBox.Show("请先设置暖通系统加载类别！", "提示")
                    Return
                End If

                elemId = CInt(sysLoopDic.Item("系统名称"))
                sysLoop = String.Format("R{0}", elemId)
                catName = GetPipeTypeNameBySpecialityName(sysLoopDic.Item("专业"))
                spcName = sysLoopDic.Item("专业")
                beSFilter = GetBuiltInCategorySelectionFilter(catName)

            Case Else

        End Select


        ' This branch neither picks nor changes the selection; it only isolates the elements
        ' already in sysLoop.
        If chkCurrentLoop.Checked Then   '当前系统选中(隔离其他专业的，排除其他非当前系统的图元)
            TabSetCPTTemporaryCurrSystemLoop(sysLoop)
        Else

            ExitCPTTemporaryQuarantine()

            ' TabSetCPTTemporaryQuarantine clears isolation again itself and isolates only when
            ' chkQuarantineShowProje is checked.
            TabSetCPTTemporaryQuarantine(chkExcludeSysLoop.Checked)

            cptFirstTypeNameList = CommInit.AzXmlConfig3D.GetCPTTypeListBySpecialityName(spcName)
            If isAuto Then

                Try
                    ' The pick is limited to the categories of beSFilter. If the pick throws, for
                    ' example when the user cancels, the exception is swallowed and listElems
                    ' stays empty, so the handler returns just below.
                    Dim pickRef As Reference = uiDocSel.PickObject(ObjectType.Element, beSFilter, "请选择系统中第一个实体")
                    listElems.Add(mUiDoc.Document.GetElement(pickRef.ElementId))
                    Dim locElem As Element = listElems(0)
                    listElems = LoopConnectorElements(mUiDoc.Document, locElem, beSFilter.CategoryList)
                Catch ex As Exception

                End Try

                If listElems.Count = 0 Then Return
                Dim listElemId As New List(Of ElementId)
                Dim typeName As String = String.Empty
                Dim famName As String = String.Empty
                For Each ele As Element In listElems
                    ' Only elements with a non-empty type GUID from PropertyOperate are kept;
                    ' every other connected element is dropped.
                    If Not Guid.Empty = CommInit.PropertyOperate.GetElementByTypeGuid(ele) Then

                        typeName = CommInit.PropertyOperate.GetPropertyValue(ele, "系统名称")
                        If typeName = "无" Then
                            typeName = String.Empty
                        End If

                        famName = CommInit.PropertyOperate.GetPropertyValue(ele, "族名称")
                        ' In the auto path the family-name list is applied only when excluding
                        ' assigned elements; otherwise any connected element with a type GUID is
                        ' kept.
                        If chkExcludeSysLoop.Checked Then '紧在隔离排除当前系统选中情况下排除其它系统
                            If Not String.IsNullOrEmpty(typeName) OrElse Not cptFirstTypeNameList.Contains(famName) Then  '排除其他系统
                                Continue For
                            End If
                        End If
                    Else
                        Continue For
                    End If
                    listElemId.Add(ele.Id)
                Next
                If listElemId.Count > 0 Then
                    mUiDoc.ShowElements(listElemId)
                End If
                ' The selection is replaced even when no element passed, which leaves nothing
                ' selected.
                uiDocSel.SetElementIds(listElemId)
            Else
                ' The manual path starts from the current selection and returns quietly when
                ' nothing is selected.
                Dim eleIds As ICollection(Of ElementId) = uiDocSel.GetElementIds()
                If eleIds.Count = 0 Then Return
                listElems.Clear()
                For Each id As ElementId In eleIds
                    listElems.Add(mUiDoc.Document.GetElement(id))
                Next


                Dim typeName As String = String.Empty
                Dim famName As String = String.Empty
                Dim listElemId As New List(Of ElementId)
                '选择基于第一个类型构件
                For Each ele As Element In listElems
                    If Not Guid.Empty = CommInit.PropertyOperate.GetElementByTypeGuid(ele) Then
                        typeName = CommInit.PropertyOperate.GetPropertyValue(ele, "系统名称")
                        If typeName = "无" Then
                            typeName = String.Empty
                        End If


                        famName = CommInit.PropertyOperate.GetPropertyValue(ele, "族名称")
                        ' Here the family-name list is always applied, and assigned elements are
                        ' dropped only when chkExcludeSysLoop is checked.
                        If (chkExcludeSysLoop.Checked AndAlso Not String.IsNullOrEmpty(typeName)) OrElse Not cptFirstTypeNameList.Contains(famName) Then  '排除其他系统
                            Continue For
                        End If
                    Else
                        Continue For
                    End If
                    listElemId.Add(ele.Id)
                Next


                If listElemId.Count > 0 Then
                    mUiDoc.ShowElements(listElemId)
                End If
                uiDocSel.SetElementIds(listElemId)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Fires on both check and uncheck, so any change to chkAuto turns chkCurrentLoop off.
    ''' </summary>
    Private Sub chkAuto_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAuto.CheckedChanged

        Me.chkCurrentLoop.Checked = False

    End Sub

    ''' <summary>
    ''' Any change to this box turns chkCurrentLoop off as well.
    ''' </summary>
    Private Sub chkQuarantineShowProje_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkQuarantineShowProje.CheckedChanged
        Me.chkCurrentLoop.Checked = False
    End Sub

    ''' <summary>
    ''' Leaves the active view without the temporary isolation this form applied.
    ''' </summary>
    Private Sub SpecialtySystemSetFrm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ExitCPTTemporaryQuarantine()
    End Sub

    ''' <summary>
    ''' Selects and shows every element whose stored 专业 equals the active system's specialty enum
    ''' name and whose 系统名称 equals "R" plus its ID; if none match, it shows a message naming the
    ''' system.
    ''' </summary>
    Private Sub btnQuery_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQuery.Click
        Dim tabPg As TabPage = Me.tcSystemLoop.SelectedTab
        Dim connAzSystem As AzSystemBase = Nothing
        Dim systemId As Integer = 0
        Dim systemName As String = ""
        Select Case tabPg.Name
            Case "tpElectr"
                connAzSystem = Me.tvElectr.ActiveSystem
                If TypeOf Me.tvElectr.ActiveSystem Is ElectricProjectSystem Then
                    Dim eSys As ElectricProjectSystem = CType(Me.tvElectr.ActiveSystem, ElectricProjectSystem)
                    systemId = eSys.ID
                Else
                    MessageBox.Show("请先设置电气系统加载类别！", "提示")
                    Return
                End If
                systemName = String.Format("R{0}", systemId)
            Case "tpPlumbing"
                connAzSystem = Me.tvPlumbing.ActiveSystem
                If TypeOf Me.tvPlumbing.ActiveSystem Is PlumbingProjectSystem Then
                    Dim pSys As PlumbingProjectSystem = CType(Me.tvPlumbing.ActiveSystem, PlumbingProjectSystem)
                    systemId = pSys.ID
                Else
                    MessageBox.Show("请先设置给排水系统加载类别！", "提示")
                    Return
                End If
                systemName = String.Format("R{0}", systemId)
            Case "tpHvac"
                connAzSystem = Me.tvHvac.ActiveSystem
                If TypeOf Me.tvHvac.ActiveSystem Is HvacProjectSystem Then
                    Dim hSys As HvacProjectSystem = CType(Me.tvHvac.ActiveSystem, HvacProjectSystem)
                    systemId = hSys.ID
                Else
                    MessageBox.Show("请先设置暖通系统加载类别！", "提示")
                    Return
                End If
                systemName = String.Format("R{0}", systemId)
            Case Else
        End Select
        Dim mateClas As MateClassification = New MateClassification(mUiDoc.Document, Nothing)
        Dim sysNameList As List(Of Element) = mateClas.GetAllElementList
        Dim searchSysNameList As New List(Of ElementId)
        ' Only elements carrying at least one extensible storage schema are examined, out of all
        ' the elements that MateClassification returns.
        For Each ele As Element In From x As Element In sysNameList Where x.GetEntitySchemaGuids.Count > 0
            Dim sysNameDic As Dictionary(Of String, String) = CommInit.PropertyOperate.GetPropertyValueToDictionary(ele)
            Dim specName As String = String.Empty
            If sysNameDic.ContainsKey("专业") Then
                specName = sysNameDic.Item("专业")
            End If
            ' Elements with no 专业 value, or one that differs from the enum name, are skipped.
            If String.IsNullOrEmpty(specName) OrElse connAzSystem.SpecialityType.ToString <> specName Then Continue For
            '查找系统名称
            Dim systemValue As String = sysNameDic.Item("系统名称")
            ' Debug.WriteLine runs only in debug builds, so this trace has no effect on release
            ' behaviour.
            System.Diagnostics.Debug.WriteLine(systemValue)
            If String.IsNullOrEmpty(systemValue) OrElse systemName <> systemValue Then Continue For
            searchSysNameList.Add(ele.Id)
        Next
        If searchSysNameList.Count = 0 Then MessageBox.Show(String.Format("没有找到{0}的构件！", connAzSystem.Name), "提示") : Return
        mUiDoc.ShowElements(searchSysNameList)
        Dim uiDocSel As Autodesk.Revit.UI.Selection.Selection = mUiDoc.Selection
        uiDocSel.SetElementIds(searchSysNameList)

    End Sub


    ''' <summary>
    ''' Keeps the disqualification form in front of this one whenever this form regains focus.
    ''' </summary>
    Private Sub SpecialtySystemSetFrm_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        If mChildFrm IsNot Nothing Then
            mChildFrm.TopMost = True
            mChildFrm.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Checking chkCurrentLoop clears the other three boxes. Their handlers then uncheck
    ''' chkCurrentLoop, so it is set back to True at the end; that triggers this handler once more,
    ''' which finds nothing left to change. Unchecking it does nothing here.
    ''' </summary>
    Private Sub chkCurrentLoop_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkCurrentLoop.CheckedChanged
        Dim checkPage As CheckBox = DirectCast(sender, CheckBox)

        If checkPage.Checked Then
            Me.chkAuto.Checked = False
            Me.chkExcludeSysLoop.Checked = False
            Me.chkQuarantineShowProje.Checked = False
            checkPage.Checked = True
        End If
    End Sub

    Private Sub chkExcludeSysLoop_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkExcludeSysLoop.CheckedChanged

        ' Any change to the exclude option turns chkCurrentLoop off.
        Me.chkCurrentLoop.Checked = False
    End Sub
End Class
