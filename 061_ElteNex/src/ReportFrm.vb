' Drives a quantity report window. On load it takes the project document's component property sets
' and calculation entries into two working fields, rebuilds the document's single projects and
' kind projects from them, and lists those projects in a two-level tree. Selecting a kind-project
' node binds its summary, physical and bill-quota data to the three report controls on the tab
' pages. Filtering and the component-type checkbox rerun LoadProject; they and the level checkbox
' rebuild the tree and reselect the previous node by its text. Deletions reported by the document
' prune the working calculation set and, through a Revit external event, the model graphics.
Imports RaldaZa.AzCommon3D.AzData

Public Class ReportFrm

    ''' <summary>
    ''' 样列层级模型
    ''' </summary>
    ''' <remarks></remarks>
    Public Class LevelModel


        ''' <summary>
        ''' Holds one floor of the per-level grouping built by LevelProject: the floor number read
        ''' from the level list and the ID of the level system node created for it, with the system
        ''' copies placed under that node collected in SystemLoopList.
        ''' </summary>
        Sub New(ByVal levelNumber As Int32, ByVal levelSystemId As Int32)
            Me.LevelNumber = levelNumber
            Me.LevelSystemId = levelSystemId
        End Sub
        Public Property LevelNumber As Int32
        Public Property LevelSystemId As Int32
        ''' <summary>
        ''' Starts empty for every new level; LevelProject appends one entry per project system of
        ''' the level's category, so a level whose category has no systems keeps an empty list and
        ''' the level AddSingleCalc adds nothing for it.
        ''' </summary>
        Public Property SystemLoopList As List(Of LevelSystemLoopModel) = New List(Of LevelSystemLoopModel)

    End Class
    ''' <summary>
    ''' Links a system copy placed under a level node to the project system it was copied from; the
    ''' level AddSingleCalc keeps only entries whose OriginalSystemLoopId still belongs to the live
    ''' system manager, and it builds its lookup key from that original system.
    ''' </summary>
    Public Class LevelSystemLoopModel
        Public Property SystemLoopName As String
        Public Property SystemLoopId As Int32
        Public Property OriginalSystemLoopId As Int32
        Sub New(ByVal systemLoopName As String, ByVal systemLoopId As Int32, ByVal origSystemLoopId As Int32)
            Me.SystemLoopName = systemLoopName
            Me.SystemLoopId = systemLoopId
            Me.OriginalSystemLoopId = origSystemLoopId
        End Sub
    End Class

    ''' <summary>
    ''' Level source read by LevelProject through GetLevelListInfo; it must be set before that
    ''' method runs, because it is dereferenced there without a check.
    ''' </summary>
    Private mBaseProperty As AZPropertyOperation.BaseProperty
    Public Property BaseProperty As AZPropertyOperation.BaseProperty
        Get
            Return mBaseProperty
        End Get
        Set(value As AZPropertyOperation.BaseProperty)
            mBaseProperty = value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before the form loads, because ReportFrm_Load reads the dictionaries from
    ''' it at once. The setter stores into a ProjectDocument3D field, so the value given has to be a
    ''' ProjectDocument3D at run time or the assignment fails with a cast error.
    ''' </summary>
    Public Property ProjectDocumentManager As RaldaZa.AzCommon3D.AzData.ProjectDocument
        Get
            Return mProjectDocumentManager
        End Get
        Set(value As RaldaZa.AzCommon3D.AzData.ProjectDocument)
            mProjectDocumentManager = value
        End Set
    End Property
    Dim mProjectDocumentManager As RaldaZa.Az3D.Base.AzData.ProjectDocument3D
    ''' <summary>
    ''' Working set of calculation entries keyed by calculation ID; each entry carries the HashID of
    ''' its property set and the ElemId of its graphic. LoadProject reads only this set, so the
    ''' filter narrows the report by swapping it, and DeleteGrap removes entries from it.
    ''' </summary>
    Private mTempCptCalcSingleDic As Dictionary(Of Int32, RaldaZa.Az3D.Base.Model.Cpt_CalcSingle)
    ''' <summary>
    ''' Working property sets keyed by hash ID and matched to calculation entries through
    ''' Cpt_CalcSingle.HashID. The inner dictionaries are read by indexer with SYSTEM_NAME and
    ''' SPECTYPE, and in the level path also LEVEL_NUMBER, so those keys must be present or the
    ''' lookup throws.
    ''' </summary>
    Private mTempCptPropertyDic As IDictionary(Of Int32, IDictionary(Of String, String))
    ''' <summary>
    ''' Handler object for the Revit external event: DeleteGrap hands it the element IDs to delete
    ''' and raises mExEvent, and Revit runs the handler afterwards in its own API context rather
    ''' than during the call to Raise.
    ''' </summary>
    Private mDeletElemGrap As DeletEelemtGraphic
    Private mExEvent As Autodesk.Revit.UI.ExternalEvent
    Private Sub ReportFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim formalCount As New RaldaZa.NetExtension.FormalCount
        ' Both buttons start disabled; only the tab handlers enable them, according to which
        ' report page is active.
        barBtnOutJJ.Enabled = False
        barBtnSummarySet.Enabled = False

        ' LoadProject reads only these two fields, so they have to be set before it is called.
        mTempCptPropertyDic = mProjectDocumentManager.CptPropertyDic
        mTempCptCalcSingleDic = mProjectDocumentManager.CptCalcSingleDic
        ' LoadProject has to run before InitTree, because the tree is built from the single and
        ' kind projects that LoadProject recreates.
        LoadProject()

        InitTree(mProjectDocumentManager)

        ' InitTree adds a speciality root only when it also adds a kind child under it, so when
        ' any root exists its first child exists too; that child's Tag is a kind-project ID, and
        ' that project's bill-quota data is shown before the user selects anything.
        If trvSpecialty.Nodes.Count > 0 Then
            Dim kindProjTreeNode As TreeNode = trvSpecialty.Nodes.Item(0).Nodes.Item(0)
            BillQuotaQuantityReport1.BillQuotaQuantityItem =
                mProjectDocumentManager.GetKindProjectById(CByte(kindProjTreeNode.Tag)).BillQuotaQuantityItem

        End If

        ' ExternalEvent.Create has to run in a Revit API context. The NeedDeleteGraphics handler
        ' is attached only after LoadProject and InitTree, so document changes made during that
        ' first rebuild do not reach DeleteGrap.
        mDeletElemGrap = New DeletEelemtGraphic()
        mExEvent = Autodesk.Revit.UI.ExternalEvent.Create(mDeletElemGrap)
        AddHandler ProjectDocumentManager.NeedDeleteGraphics, AddressOf DeleteGrap
    End Sub

    Private Sub DeleteGrap(sender As Object, e As RaldaZa.AzCommon3D.GraphicIdsEventArgs)
        ' Empty notifications return before touching the document, the working set or the external
        ' event.
        If e.GraphicIdItem.Count = 0 Then Return
        ' The IDs are put into a new list because the same list goes both to the document and to
        ' the external event handler, which runs later.
        Dim graphicIdItem As List(Of Int32) = e.GraphicIdItem.Select(Function(x) x).ToList
        mProjectDocumentManager.RemoveCptCalcSingle(graphicIdItem)
        ' Keys are gathered with ToList before removal, since removing from a Dictionary while
        ' enumerating it throws. Example: graphic IDs {7, 9} remove every working entry whose
        ' ElemId is 7 or 9, whatever its calculation ID.
        For Each calcSingleId As Int32 In mTempCptCalcSingleDic.Where(Function(x) graphicIdItem.Exists(Function(y) y = x.Value.ElemId)).Select(Function(x) x.Key).ToList()
            mTempCptCalcSingleDic.Remove(calcSingleId)
        Next

        ' When IsExe is not True only the report data is pruned; otherwise the list is stored on
        ' the handler before Raise, because Revit executes the handler afterwards and reads it
        ' then.
        If mDeletElemGrap.IsExe = True Then
            mDeletElemGrap.deteElemList = graphicIdItem
            mExEvent.Raise()
        End If

    End Sub

    ''' <summary>
    ''' 加载工程项目
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadProject()

        ' ToArray takes a snapshot, since RemoveSingleProject changes SingleProjectItem while it
        ' is being walked. Every single project is dropped so that the rebuild starts from
        ' nothing.
        For Each item As RaldaZa.AzCommon3D.AzData.SingleProject In mProjectDocumentManager.SingleProjectItem.ToArray
            mProjectDocumentManager.RemoveSingleProject(item)
        Next

        ' With no working calculation entries the document is left without any single project, and
        ' InitTree then shows an empty tree.
        If mTempCptCalcSingleDic.Count = 0 Then
            Return
        End If

        ' Each speciality type is routed to the system manager of its category, and only systems
        ' of the matching project-system class whose SpecialityType equals the current type are
        ' passed to AddSingleCalc, so for example strong and weak electric systems are handled on
        ' their own passes.
        For Each specType As RaldaZa.AzBase3D.AzSpecialityType In RaldaZa.AzBase3D.ComponentMethod.GetSpecialityTypes()

            Select Case specType
                Case RaldaZa.AzBase3D.AzSpecialityType.ElecStrong, RaldaZa.AzBase3D.AzSpecialityType.ElecWeek
                    Dim systemItem As RaldaZa.AzBase3D.BaseData.AzSystemBase() = mProjectDocumentManager.ElecSystemManager.GetAllDatas(False)

                    For Each system As RaldaZa.AzBase3D.BaseData.AzSystemBase In systemItem
                        If TypeOf system Is RaldaZa.AzBase3D.BaseData.ElectricProjectSystem Then
                            If system.SpecialityType = specType Then
                                AddSingleCalc(system)
                            End If
                        End If
                    Next

                Case RaldaZa.AzBase3D.AzSpecialityType.Gas,
                    RaldaZa.AzBase3D.AzSpecialityType.FireWaterHigh,
                    RaldaZa.AzBase3D.AzSpecialityType.FireWaterLow,
                    RaldaZa.AzBase3D.AzSpecialityType.RainWater

                    Dim systemItem As RaldaZa.AzBase3D.BaseData.AzSystemBase() = mProjectDocumentManager.PlumSystemManager.GetAllDatas(False)

                    For Each system As RaldaZa.AzBase3D.BaseData.AzSystemBase In systemItem
                        If TypeOf system Is RaldaZa.AzBase3D.BaseData.PlumbingProjectSystem Then
                            If system.SpecialityType = specType Then
                                AddSingleCalc(system)
                            End If
                        End If
                    Next

                Case RaldaZa.AzBase3D.AzSpecialityType.Ventilation, RaldaZa.AzBase3D.AzSpecialityType.AirCondition

                    Dim systemItem As RaldaZa.AzBase3D.BaseData.AzSystemBase() = mProjectDocumentManager.HvacSystemManager.GetAllDatas(False)

                    For Each system As RaldaZa.AzBase3D.BaseData.AzSystemBase In systemItem
                        If TypeOf system Is RaldaZa.AzBase3D.BaseData.HvacProjectSystem Then
                            If system.SpecialityType = specType Then
                                AddSingleCalc(system)
                            End If
                        End If
                    Next

            End Select
        Next

        ' Single project 99 collects components whose SYSTEM_NAME is not a current system key of
        ' their category. It is created under the name of enum value 0 when missing and cleared,
        ' so the loop below refills it from scratch.
        If Me.mProjectDocumentManager.GetSingleProjectById(CByte(99)) Is Nothing Then
            mProjectDocumentManager.AddSingleProject(
                System.Enum.GetName(GetType(RaldaZa.AzBase3D.AzSpecialityType), 0),
                CByte(99))
        End If
        Me.mProjectDocumentManager.GetSingleProjectById(CByte(99)).Clear()

        Dim specCatType As RaldaZa.AzBase3D.AzSpecialityCategory = Nothing
        Dim systemName As String = String.Empty
        Dim specSystemItem As List(Of String) = Nothing
        Dim compptCalcSingle As RaldaZa.AzCommon3D.ComponentsPartsModel = Nothing
        Me.mProjectDocumentManager.GetSingleProjectById(CByte(99)).CalcDigit = CByte(mProjectDocumentManager.ProjectInfo.DecimalPlaces)
        ' Kind projects under project 99 take the ID 100 plus the speciality type, so type 3 gives
        ' kind project 103; enum value 0 is skipped.
        For Each specType As RaldaZa.AzBase3D.AzSpecialityType In [Enum].GetValues(GetType(RaldaZa.AzBase3D.AzSpecialityType))
            If specType = 0 Then
                Continue For
            End If
            specCatType = RaldaZa.AzBase3D.ComponentMethod.GetSpecialityCategoryByType(specType)
            Dim kindProject As RaldaZa.AzCommon3D.AzData.KindProjectBase = Me.mProjectDocumentManager.GetSingleProjectById(CByte(99)).GetKindProject(CType(100 + specType, Byte))
            If kindProject Is Nothing Then
                kindProject = Me.mProjectDocumentManager.GetSingleProjectById(CByte(99)).AddKindProject(
                    System.Enum.GetName(GetType(RaldaZa.AzBase3D.AzSpecialityType), specType),
                    specCatType, CByte(100 + specType))
            End If

            ' The enum member name is compared with each property set's SPECTYPE text, so that
            ' text has to spell the member name exactly.
            systemName = System.Enum.GetName(GetType(RaldaZa.AzBase3D.AzSpecialityType), specType)

            ' The key list has the same shape the system AddSingleCalc matches: '#', a digit, '0@'
            ' and the system ID, so system 37 in the plumbing branch gives '#20@37'. A component
            ' whose SYSTEM_NAME is in this list is skipped here.
            Select Case specType
                Case RaldaZa.AzBase3D.AzSpecialityType.ElecStrong, RaldaZa.AzBase3D.AzSpecialityType.ElecWeek
                    specSystemItem = mProjectDocumentManager.ElecSystemManager.GetAllDatas(False).Select(Function(x) String.Format("#10@{0}", x.ID)).ToList
                Case RaldaZa.AzBase3D.AzSpecialityType.Gas,
                    RaldaZa.AzBase3D.AzSpecialityType.FireWaterHigh,
                    RaldaZa.AzBase3D.AzSpecialityType.FireWaterLow,
                    RaldaZa.AzBase3D.AzSpecialityType.RainWater
                    specSystemItem = mProjectDocumentManager.PlumSystemManager.GetAllDatas(False).Select(Function(x) String.Format("#20@{0}", x.ID)).ToList
                Case RaldaZa.AzBase3D.AzSpecialityType.Ventilation, RaldaZa.AzBase3D.AzSpecialityType.AirCondition
                    specSystemItem = mProjectDocumentManager.HvacSystemManager.GetAllDatas(False).Select(Function(x) String.Format("#30@{0}", x.ID)).ToList
            End Select

            ' Selects property sets of this speciality whose SYSTEM_NAME is not a current system
            ' key of the category.
            For Each itemCalcSingle As KeyValuePair(Of Int32, IDictionary(Of String, String)) In mTempCptPropertyDic.Where _
                (Function(x) Not specSystemItem.Contains(x.Value(RaldaZa.AzCommon3D.AzConstant.SYSTEM_NAME)) AndAlso
                        x.Value(RaldaZa.AzCommon3D.AzConstant.SPECTYPE) = systemName)

                ' One property set can stand for several calculation entries; every entry sharing
                ' its hash is added, and a set with no entry in the working dictionary, as after
                ' filtering, is skipped before any property is registered.
                Dim calcSingleItem As List(Of RaldaZa.Az3D.Base.Model.Cpt_CalcSingle) = _
                    mTempCptCalcSingleDic.Where(Function(x) x.Value.HashID = itemCalcSingle.Key).Select(Function(x) x.Value).ToList

                If calcSingleItem.Count = 0 Then
                    Continue For
                End If
                Dim proDic As Dictionary(Of String, String) = DisposeProperty(itemCalcSingle.Value)

                ' The cleaned property set is registered once, and the returned ID is shared by
                ' every component quantity built from it below.
                Dim cptPropertyID As Int32 = kindProject.SingleProject.ProjectDocument.AddComponentProperty(
                                        proDic, CInt(0))

                For Each singleItem As RaldaZa.Az3D.Base.Model.Cpt_CalcSingle In calcSingleItem
                    ' Entries in the unassigned bucket get system ID 0, whereas the system
                    ' overload of AddSingleCalc passes the system's ID. The floor conversion
                    ' throws OverflowException when the floor does not fit in an SByte (-128 to
                    ' 127).
                    compptCalcSingle = New RaldaZa.AzCommon3D.ComponentsPartsModel(singleItem.Id, CType(singleItem.FloorNumber, SByte), 0, cptPropertyID,
                                                                              RaldaZa.AzBase3D.ComputationalItemType.Component, 0)
                    compptCalcSingle.Formula = singleItem.Formula
                    compptCalcSingle.Multiple = singleItem.Multiple

                    kindProject.AddComponentQuantity(compptCalcSingle, False)
                Next
            Next
            ' A kind project that received no quantity is removed, so specialities without
            ' unassigned components get no node in the tree.
            If kindProject.IsExistQuantity() = False Then
                mProjectDocumentManager.RemoveKindProject(kindProject)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 添加构件工程量
    ''' </summary>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Private Sub AddSingleCalc(ByVal item As RaldaZa.AzBase3D.BaseData.AzSystemBase)

        Dim proDic As Dictionary(Of String, String)
        ' Places one system's components into the report: the single project is keyed by the
        ' system's speciality type and the kind project by its system type, both created on first
        ' use, so several systems of the same type share one kind project.
        Dim specCatType As RaldaZa.AzBase3D.AzSpecialityCategory = RaldaZa.AzBase3D.ComponentMethod.GetSpecialityCategoryByType(item.SpecialityType)

        '添加专业工程项目
        Dim calcSingleItem As IList(Of RaldaZa.Az3D.Base.Model.Cpt_CalcSingle)

        Dim singleProj As RaldaZa.AzCommon3D.AzData.SingleProject =
            Me.mProjectDocumentManager.GetSingleProjectById(item.SpecialityType)
        If singleProj Is Nothing Then
            singleProj = mProjectDocumentManager.AddSingleProject(
                System.Enum.GetName(GetType(RaldaZa.AzBase3D.AzSpecialityType), item.SpecialityType),
                item.SpecialityType)
        End If
        ' Calculation precision follows the project's DecimalPlaces; CByte throws if that value
        ' lies outside 0 to 255.
        singleProj.CalcDigit = CByte(mProjectDocumentManager.ProjectInfo.DecimalPlaces)
        '添加系统工程项目
        Dim kindProject As RaldaZa.AzCommon3D.AzData.KindProjectBase = singleProj.GetKindProject(item.SystemType)
        If kindProject Is Nothing Then
            kindProject = Me.mProjectDocumentManager.GetSingleProjectById(item.SpecialityType).AddKindProject(
                System.Enum.GetName(GetType(RaldaZa.AzBase3D.AzSystemType), item.SystemType), specCatType, CByte(item.SystemType))

        End If

        ' Builds the key stored in SYSTEM_NAME for components of this system: the category's
        ' numeric value, a literal 0, '@' and the system ID. Example: category value 2 and system
        ' ID 15 give '#20@15'.
        Dim specType As String = String.Format("#{0}0@{1}", CInt(specCatType), item.ID)

        Dim systemName As String = String.Empty
        Dim tempCompCalcSingle As RaldaZa.AzCommon3D.ComponentsPartsModel = Nothing

        ' Only property sets whose SYSTEM_NAME equals that key exactly are taken; SPECTYPE is not
        ' checked on this path.
        For Each itemCalcSingle As KeyValuePair(Of Int32, IDictionary(Of String, String)) In mTempCptPropertyDic.Where _
            (Function(x) x.Value(RaldaZa.AzCommon3D.AzConstant.SYSTEM_NAME) = specType)
            calcSingleItem = mTempCptCalcSingleDic.Where(Function(x) x.Value.HashID = itemCalcSingle.Key).Select(
                        Function(x) x.Value).ToList
            If calcSingleItem.Count = 0 Then
                Continue For
            End If
            proDic = DisposeProperty(itemCalcSingle.Value)
            Dim cptPropertyID As Int32 = kindProject.SingleProject.ProjectDocument.AddComponentProperty(
                            proDic, CInt(0))
            ' Each calculation entry becomes a ComponentsPartsModel carrying its own ID, its
            ' floor, the system ID and the shared property ID, with Formula and Multiple copied
            ' over unchanged.
            For Each singleItem As RaldaZa.Az3D.Base.Model.Cpt_CalcSingle In calcSingleItem
                '工程量汇总
                tempCompCalcSingle = New RaldaZa.AzCommon3D.ComponentsPartsModel(singleItem.Id, CSByte(singleItem.FloorNumber), item.ID, cptPropertyID,
                                                                        RaldaZa.AzBase3D.ComputationalItemType.Component, 0)
                tempCompCalcSingle.Formula = singleItem.Formula
                tempCompCalcSingle.Multiple = singleItem.Multiple
                kindProject.AddComponentQuantity(tempCompCalcSingle, False)
            Next
        Next

        ' A kind project that ends up empty is removed through its own Remove, so a system type
        ' with no matching components leaves no node.
        If kindProject.IsExistQuantity() = False Then
            kindProject.Remove()
        End If
    End Sub

    ''' <summary>
    ''' 初始化树
    ''' </summary>
    ''' <param name="projDocManger"></param>
    ''' <remarks></remarks>
    Private Sub InitTree(ByVal projDocManger As RaldaZa.AzCommon3D.AzData.ProjectDocument)

        ' Builds the two-level tree: one root per single project in ascending ID order, each
        ' created on the first kind project it shows, so single projects with nothing to show get
        ' no node. Root tags hold single-project IDs and child tags hold kind-project IDs, which
        ' NodeDataLoad, TabRefresh and the Excel export read back.
        Dim specNode As TreeNode = Nothing
        Dim kindNode As TreeNode = Nothing
        Dim specPropertyName As String = String.Empty

        trvSpecialty.Nodes.Clear()

        For Each singleItem As RaldaZa.AzCommon3D.AzData.SingleProject In
            projDocManger.SingleProjectItem.OrderBy(Function(x) x.ID)

            For Each kindPro As RaldaZa.AzCommon3D.AzData.KindProjectBase In singleItem.KindProjectItem
                ' Kind projects named RESTORE_QUOTA_NAME are not shown.
                If kindPro.Name = RaldaZa.AzCommon3D.AzConstant.RESTORE_QUOTA_NAME Then
                    Continue For
                End If
                If specNode Is Nothing Then
                    specPropertyName = singleItem.Name
                    ' A single project with that same name is shown with QUANTITY_SUM appended to
                    ' its text.
                    If specPropertyName = RaldaZa.AzCommon3D.AzConstant.RESTORE_QUOTA_NAME Then
                        specPropertyName = singleItem.Name & RaldaZa.AzCommon3D.AzResources.QUANTITY_SUM
                    End If
                    specNode = trvSpecialty.Nodes.Add(specPropertyName)
                    specNode.Tag = singleItem.ID
                End If

                kindNode = specNode.Nodes.Add(kindPro.Name)
                kindNode.Tag = kindPro.ID

            Next

            ' Reset so the next single project starts its own root.
            specNode = Nothing
        Next
    End Sub

    Private Sub LevelProject()

        ' Builds per-level groupings for the electric, plumbing and HVAC categories: for every
        ' level in GetLevelListInfo a level system named by the number plus '层' (level 3 gives
        ' '3层') is added to a new system manager, and a copy of each project system of the
        ' category is hung under it and recorded as a LevelSystemLoopModel pointing back to the
        ' original ID. quotaDic maps each category to its LevelModel list in level order.
        Dim quotaDic As New Dictionary(Of RaldaZa.AzBase3D.AzSpecialityCategory, List(Of LevelModel))
        Dim specLevelList As List(Of LevelModel)
        Dim levelItem As LevelModel
        Dim systemLoopModel As LevelSystemLoopModel
        Dim specSystemLevelBase, levelSystemBase As RaldaZa.NetExtension.DataEx.TreeData
        Dim levelSystemManager As New RaldaZa.AzBase3D.BaseData.AzSystemManager(mProjectDocumentManager, RaldaZa.AzBase3D.AzSpecialityCategory.Electric)
        Dim levelPlumSystemManager As RaldaZa.AzBase3D.BaseData.AzSystemManager, levelHvacSystemManager As RaldaZa.AzBase3D.BaseData.AzSystemManager

        For Each item As AZPropertyOperation.LevelDBModel In mBaseProperty.GetLevelListInfo
            If quotaDic.ContainsKey(RaldaZa.AzBase3D.AzSpecialityCategory.Electric) Then
                specLevelList = quotaDic.Item(RaldaZa.AzBase3D.AzSpecialityCategory.Electric)
            Else
                specLevelList = New List(Of LevelModel)
                quotaDic.Add(RaldaZa.AzBase3D.AzSpecialityCategory.Electric, specLevelList)
            End If
            specSystemLevelBase = New RaldaZa.AzBase3D.BaseData.AzSystemBase(levelSystemManager, item.Number & "层", CInt(0))
            levelSystemManager.AddChildData(specSystemLevelBase)
            levelItem = New LevelModel(CInt(item.Number), CInt(specSystemLevelBase.ID))
            specLevelList.Add(levelItem)

            For Each systemItem As RaldaZa.AzBase3D.BaseData.AzSystemBase In mProjectDocumentManager.ElecSystemManager.GetAllDatas(False)
                If TypeOf systemItem Is RaldaZa.AzBase3D.BaseData.ElectricProjectSystem Then

                    levelSystemBase = New RaldaZa.AzBase3D.BaseData.ElectricProjectSystem(levelSystemManager, systemItem.Name, 0)
                    specSystemLevelBase.AddChildData(levelSystemBase, True)
                    systemLoopModel = New LevelSystemLoopModel(levelSystemBase.Name, levelSystemBase.ID, systemItem.ID)
                    levelItem.SystemLoopList.Add(systemLoopModel)
                End If
            Next
        Next

        ' Same construction for plumbing systems on a manager of their own.
        levelPlumSystemManager = New RaldaZa.AzBase3D.BaseData.AzSystemManager(mProjectDocumentManager, RaldaZa.AzBase3D.AzSpecialityCategory.Plumbing)
        For Each item As AZPropertyOperation.LevelDBModel In mBaseProperty.GetLevelListInfo
            If quotaDic.ContainsKey(RaldaZa.AzBase3D.AzSpecialityCategory.Plumbing) Then
                specLevelList = quotaDic.Item(RaldaZa.AzBase3D.AzSpecialityCategory.Plumbing)
            Else
                specLevelList = New List(Of LevelModel)
                quotaDic.Add(RaldaZa.AzBase3D.AzSpecialityCategory.Plumbing, specLevelList)
            End If
            specSystemLevelBase = New RaldaZa.AzBase3D.BaseData.AzSystemBase(levelPlumSystemManager, item.Number & "层", CInt(0))
            levelPlumSystemManager.AddChildData(specSystemLevelBase)
            levelItem = New LevelModel(CInt(item.Number), CInt(specSystemLevelBase.ID))
            specLevelList.Add(levelItem)

            For Each systemItem As RaldaZa.AzBase3D.BaseData.AzSystemBase In mProjectDocumentManager.PlumSystemManager.GetAllDatas(False)
                If TypeOf systemItem Is RaldaZa.AzBase3D.BaseData.PlumbingProjectSystem Then

                    levelSystemBase = New RaldaZa.AzBase3D.BaseData.PlumbingProjectSystem(levelPlumSystemManager, systemItem.Name, 0)
                    specSystemLevelBase.AddChildData(levelSystemBase, True)
                    systemLoopModel = New LevelSystemLoopModel(levelSystemBase.Name, levelSystemBase.ID, systemItem.ID)
                    levelItem.SystemLoopList.Add(systemLoopModel)
                End If
            Next
        Next

        levelHvacSystemManager = New RaldaZa.AzBase3D.BaseData.AzSystemManager(mProjectDocumentManager, RaldaZa.AzBase3D.AzSpecialityCategory.Hvac)
        For Each item As AZPropertyOperation.LevelDBModel In mBaseProperty.GetLevelListInfo
            If quotaDic.ContainsKey(RaldaZa.AzBase3D.AzSpecialityCategory.Hvac) Then
                specLevelList = quotaDic.Item(RaldaZa.AzBase3D.AzSpecialityCategory.Hvac)
            Else
                specLevelList = New List(Of LevelModel)
                quotaDic.Add(RaldaZa.AzBase3D.AzSpecialityCategory.Hvac, specLevelList)
            End If
            specSystemLevelBase = New RaldaZa.AzBase3D.BaseData.AzSystemBase(levelHvacSystemManager, item.Number & "层", CInt(0))
            levelHvacSystemManager.AddChildData(specSystemLevelBase)
            levelItem = New LevelModel(CInt(item.Number), CInt(specSystemLevelBase.ID))
            specLevelList.Add(levelItem)

            For Each systemItem As RaldaZa.AzBase3D.BaseData.AzSystemBase In mProjectDocumentManager.HvacSystemManager.GetAllDatas(False)
                If TypeOf systemItem Is RaldaZa.AzBase3D.BaseData.HvacProjectSystem Then

                    levelSystemBase = New RaldaZa.AzBase3D.BaseData.HvacProjectSystem(levelHvacSystemManager, systemItem.Name, 0)
                    specSystemLevelBase.AddChildData(levelSystemBase, True)
                    systemLoopModel = New LevelSystemLoopModel(levelSystemBase.Name, levelSystemBase.ID, systemItem.ID)
                    levelItem.SystemLoopList.Add(systemLoopModel)
                End If
            Next
        Next

        ' The document's single projects are then dropped and rebuilt as in LoadProject, but
        ' components are placed per level and system.
        For Each item As RaldaZa.AzCommon3D.AzData.SingleProject In mProjectDocumentManager.SingleProjectItem.ToArray
            mProjectDocumentManager.RemoveSingleProject(item)
        Next

        If mTempCptCalcSingleDic.Count = 0 Then
            Return
        End If

        ' Each speciality type calls the level AddSingleCalc with its category's level manager and
        ' live manager; that method walks all levels and systems of the category.
        For Each specType As RaldaZa.AzBase3D.AzSpecialityType In [Enum].GetValues(GetType(RaldaZa.AzBase3D.AzSpecialityType))

            Select Case specType
                Case RaldaZa.AzBase3D.AzSpecialityType.ElecStrong, RaldaZa.AzBase3D.AzSpecialityType.ElecWeek
                    AddSingleCalc(quotaDic, levelSystemManager,
                                  Me.mProjectDocumentManager.ElecSystemManager)

                Case RaldaZa.AzBase3D.AzSpecialityType.Gas,
                    RaldaZa.AzBase3D.AzSpecialityType.FireWaterHigh,
                    RaldaZa.AzBase3D.AzSpecialityType.FireWaterLow,
                    RaldaZa.AzBase3D.AzSpecialityType.RainWater
                    AddSingleCalc(quotaDic, levelPlumSystemManager,
                                  Me.mProjectDocumentManager.PlumSystemManager)

                Case RaldaZa.AzBase3D.AzSpecialityType.Ventilation, RaldaZa.AzBase3D.AzSpecialityType.AirCondition
                    AddSingleCalc(quotaDic, levelHvacSystemManager,
                                  Me.mProjectDocumentManager.HvacSystemManager)

            End Select

        Next

        ' The unassigned bucket is rebuilt per level. quotaDicOld gets, for each level, one level
        ' node per category on new managers with no system copies under them, and only its level
        ' numbers are used below.
        If Me.mProjectDocumentManager.GetSingleProjectById(CByte(99)) Is Nothing Then
            mProjectDocumentManager.AddSingleProject(
                System.Enum.GetName(GetType(RaldaZa.AzBase3D.AzSpecialityType), 0),
                CByte(99))
        End If
        Me.mProjectDocumentManager.GetSingleProjectById(CByte(99)).Clear()

        Me.mProjectDocumentManager.GetSingleProjectById(CByte(99)).CalcDigit = CByte(mProjectDocumentManager.ProjectInfo.DecimalPlaces)
        Dim specCatType As RaldaZa.AzBase3D.AzSpecialityCategory = Nothing
        Dim systemName As String = String.Empty
        Dim specSystemItem As List(Of String) = Nothing
        Dim compptCalcSingle As RaldaZa.AzCommon3D.ComponentsPartsModel = Nothing

        Dim specBaseSystem As New RaldaZa.AzBase3D.BaseData.AzSystemManager(mProjectDocumentManager, RaldaZa.AzBase3D.AzSpecialityCategory.Electric)
        Dim systemBase As New RaldaZa.AzBase3D.BaseData.AzSystemManager(mProjectDocumentManager, RaldaZa.AzBase3D.AzSpecialityCategory.Plumbing)
        Dim hvacBaseSystem As New RaldaZa.AzBase3D.BaseData.AzSystemManager(mProjectDocumentManager, RaldaZa.AzBase3D.AzSpecialityCategory.Hvac)

        Dim quotaDicOld As New Dictionary(Of RaldaZa.AzBase3D.AzSpecialityCategory, List(Of LevelModel))
        For Each item As AZPropertyOperation.LevelDBModel In mBaseProperty.GetLevelListInfo
            If quotaDicOld.ContainsKey(RaldaZa.AzBase3D.AzSpecialityCategory.Electric) Then

                specLevelList = quotaDicOld.Item(RaldaZa.AzBase3D.AzSpecialityCategory.Electric)
            Else
                specLevelList = New List(Of LevelModel)
                quotaDicOld.Add(RaldaZa.AzBase3D.AzSpecialityCategory.Electric, specLevelList)
            End If
            specSystemLevelBase = New RaldaZa.AzBase3D.BaseData.ElectricProjectSystem(specBaseSystem, item.Number & "层", CInt(0))
            specBaseSystem.AddChildData(specSystemLevelBase)
            levelItem = New LevelModel(CInt(item.Number), CInt(specSystemLevelBase.ID))
            specLevelList.Add(levelItem)

            If quotaDicOld.ContainsKey(RaldaZa.AzBase3D.AzSpecialityCategory.Plumbing) Then
                specLevelList = quotaDicOld.Item(RaldaZa.AzBase3D.AzSpecialityCategory.Plumbing)
            Else
                specLevelList = New List(Of LevelModel)
                quotaDicOld.Add(RaldaZa.AzBase3D.AzSpecialityCategory.Plumbing, specLevelList)
            End If
            specSystemLevelBase = New RaldaZa.AzBase3D.BaseData.PlumbingProjectSystem(systemBase, item.Number & "层", CInt(0))
            systemBase.AddChildData(specSystemLevelBase)
            levelItem = New LevelModel(CInt(item.Number), CInt(specSystemLevelBase.ID))
            specLevelList.Add(levelItem)

            If quotaDicOld.ContainsKey(RaldaZa.AzBase3D.AzSpecialityCategory.Hvac) Then
                specLevelList = quotaDicOld.Item(RaldaZa.AzBase3D.AzSpecialityCategory.Hvac)
            Else
                specLevelList = New List(Of LevelModel)
                quotaDicOld.Add(RaldaZa.AzBase3D.AzSpecialityCategory.Hvac, specLevelList)
            End If
            specSystemLevelBase = New RaldaZa.AzBase3D.BaseData.HvacProjectSystem(hvacBaseSystem, item.Number & "层", CInt(0))
            hvacBaseSystem.AddChildData(specSystemLevelBase)
            levelItem = New LevelModel(CInt(item.Number), CInt(specSystemLevelBase.ID))
            specLevelList.Add(levelItem)
        Next

        Dim singleProj As RaldaZa.AzCommon3D.AzData.SingleProject = mProjectDocumentManager.GetSingleProjectById(CByte(99))
        For Each specType As RaldaZa.AzBase3D.AzSpecialityType In [Enum].GetValues(GetType(RaldaZa.AzBase3D.AzSpecialityType))
            If specType = 0 Then

                Continue For
            End If

            specCatType = RaldaZa.AzBase3D.ComponentMethod.GetSpecialityCategoryByType(specType)

            ' Kind project 100 plus the speciality type is fetched or created; creation goes
            ' through a SingleProject3D variable, which needs single project 99 to be a
            ' SingleProject3D at run time.
            Dim kindProject As RaldaZa.AzCommon3D.AzData.KindProjectBase = singleProj.GetKindProject(CType(100 + specType, Byte))

            systemName = System.Enum.GetName(GetType(RaldaZa.AzBase3D.AzSpecialityType), specType)

            Select Case specType
                Case RaldaZa.AzBase3D.AzSpecialityType.ElecWeek, RaldaZa.AzBase3D.AzSpecialityType.ElecStrong
                    specSystemItem = mProjectDocumentManager.ElecSystemManager.GetAllDatas(False).Select(Function(x) String.Format("#10@{0}", x.ID)).ToList
                    If kindProject Is Nothing Then
                        Dim elecSingleProject As RaldaZa.Az3D.Base.AzData.SingleProject3D = singleProj
                        kindProject = elecSingleProject.AddKindProject(
                                System.Enum.GetName(GetType(RaldaZa.AzBase3D.AzSpecialityType), specType),
                                specCatType, CByte(100 + specType))
                    End If

                Case RaldaZa.AzBase3D.AzSpecialityType.Gas,
                    RaldaZa.AzBase3D.AzSpecialityType.FireWaterHigh,
                    RaldaZa.AzBase3D.AzSpecialityType.FireWaterLow,
                    RaldaZa.AzBase3D.AzSpecialityType.RainWater
                    specSystemItem = mProjectDocumentManager.PlumSystemManager.GetAllDatas(False).Select(Function(x) String.Format("#20@{0}", x.ID)).ToList
                    If kindProject Is Nothing Then
                        Dim plumSingleProject As RaldaZa.Az3D.Base.AzData.SingleProject3D = singleProj
                        kindProject = plumSingleProject.AddKindProject(
                                System.Enum.GetName(GetType(RaldaZa.AzBase3D.AzSpecialityType), specType),
                                specCatType, CByte(100 + specType))
                    End If

                Case RaldaZa.AzBase3D.AzSpecialityType.Ventilation, RaldaZa.AzBase3D.AzSpecialityType.AirCondition
                    specSystemItem = mProjectDocumentManager.HvacSystemManager.GetAllDatas(False).Select(Function(x) String.Format("#30@{0}", x.ID)).ToList
                    If kindProject Is Nothing Then
                        Dim hvacSingleProject As RaldaZa.Az3D.Base.AzData.SingleProject3D = singleProj
                        kindProject = hvacSingleProject.AddKindProject(
                                System.Enum.GetName(GetType(RaldaZa.AzBase3D.AzSpecialityType), specType),
                                specCatType, CByte(100 + specType))
                    End If

            End Select

            ' The category key comes from the kind project's SystemManager, so it must be one of
            ' the three categories added to quotaDicOld or the lookup throws.
            For Each specSystemLevelItem As LevelModel In quotaDicOld(kindProject.SystemManager.SpecialityCategory)
                ' A property set must meet three tests: its SYSTEM_NAME is not among the
                ' category's system keys, its SPECTYPE is the speciality name, and its
                ' LEVEL_NUMBER equals the level number plus '层'; the pass for level 2 takes only
                ' sets stored with '2层'.
                For Each itemCalcSingle As KeyValuePair(Of Int32, IDictionary(Of String, String)) In mTempCptPropertyDic.Where _
                        (Function(x) (Not specSystemItem.Contains(x.Value(RaldaZa.AzCommon3D.AzConstant.SYSTEM_NAME)) AndAlso
                                x.Value(RaldaZa.AzCommon3D.AzConstant.SPECTYPE) = systemName) And
                                x.Value(RaldaZa.AzCommon3D.AzConstant.LEVEL_NUMBER) = specSystemLevelItem.LevelNumber & "层")

                    Dim calcSingleItem As List(Of RaldaZa.Az3D.Base.Model.Cpt_CalcSingle) = _
                        mTempCptCalcSingleDic.Where(Function(x) x.Value.HashID = itemCalcSingle.Key).Select(Function(x) x.Value).ToList

                    If calcSingleItem.Count = 0 Then
                        Continue For
                    End If
                    Dim proDic As Dictionary(Of String, String) = DisposeProperty(itemCalcSingle.Value)

                    Dim cptPropertyID As Int32 = kindProject.SingleProject.ProjectDocument.AddComponentProperty(
                                            proDic, CInt(0))

                    For Each singleItem As RaldaZa.Az3D.Base.Model.Cpt_CalcSingle In calcSingleItem
                        compptCalcSingle = New RaldaZa.AzCommon3D.ComponentsPartsModel(singleItem.Id, CType(singleItem.FloorNumber, SByte), 0, cptPropertyID,
                                                                                  RaldaZa.AzBase3D.ComputationalItemType.Component, 0)
                        compptCalcSingle.Formula = singleItem.Formula
                        compptCalcSingle.Multiple = singleItem.Multiple

                        kindProject.AddComponentQuantity(compptCalcSingle, False)
                    Next
                Next
            Next
            ' Empty bucket kinds are removed so that the tree lists only specialities that have
            ' quantities.
            If kindProject.IsExistQuantity() = False Then
                mProjectDocumentManager.RemoveKindProject(kindProject)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 拆分属性
    ''' </summary>
    ''' <param name="proDic"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DisposeProperty(ByVal proDic As IDictionary(Of String, String)) As Dictionary(Of String, String)

        ' Produces the property set that is registered for a component. The bill name carries the
        ' component type only when the type checkbox is on and the level checkbox is off, so the
        ' result depends on the checkbox states at the moment LoadProject runs.
        Dim showType As Boolean = barChkShowCPTType.Checked And (Not barChkLevelShow.Checked)
        Dim newProDic As New Dictionary(Of String, String)
        Dim newValue As String = String.Empty
        For Each properyItem As KeyValuePair(Of String, String) In proDic

            ' Null or empty values are dropped, so the result can hold fewer keys than the input.
            If String.IsNullOrEmpty(properyItem.Value) Then
                Continue For
            End If

            Select Case properyItem.Key
                ' The system key and the quota code are left out of the registered set.
                Case RaldaZa.AzCommon3D.AzConstant.SYSTEM_NAME, RaldaZa.AzCommon3D.AzConstant.QUOTA_CODE_Name
                    Continue For

                Case RaldaZa.AzCommon3D.AzConstant.BILL_Name
                    ' With showType the bill name is formatted from BILL_TYPE_CPT_FORMAT with the
                    ' input's BILL_TYPE and BILL_Name; BILL_TYPE is read by indexer, so it must be
                    ' present for this branch.
                    If showType Then
                        newValue = String.Format(RaldaZa.AzCommon3D.AzConstant.BILL_TYPE_CPT_FORMAT,
                                                                    proDic(RaldaZa.AzCommon3D.AzConstant.BILL_TYPE),
                                                                    proDic(RaldaZa.AzCommon3D.AzConstant.BILL_Name))
                    Else
                        newValue = properyItem.Value
                    End If

                Case RaldaZa.AzCommon3D.AzConstant.FILTRATE_SYSTEMTYPE_NAME, RaldaZa.AzCommon3D.AzConstant.STANDARD_TAP_NAME, RaldaZa.AzCommon3D.AzConstant.PRIME_CPT_Name
                    ' The comparison yields a Boolean that is stored in its string form, so '是'
                    ' becomes 'True' and any other non-empty text becomes 'False'.
                    newValue = (properyItem.Value = "是")

                Case Else
                    newValue = properyItem.Value
            End Select
            ' Add cannot meet a duplicate key here, because the input is itself a dictionary whose
            ' keys are unique.
            newProDic.Add(properyItem.Key, newValue)

        Next
        Return newProDic

    End Function

    Private Function IsSystemType(ByVal specType As RaldaZa.AzBase3D.AzSpecialityCategory,
                                  ByVal systemBase As RaldaZa.AzBase3D.BaseData.AzSystemBase) As Boolean
        ' Returns True when the system object is of the project-system class for the given
        ' category; a category other than the three listed gives False.
        Dim returnValue As Boolean = False

        Select Case specType
            Case RaldaZa.AzBase3D.AzSpecialityCategory.Electric
                returnValue = TypeOf systemBase Is RaldaZa.AzBase3D.BaseData.ElectricProjectSystem
            Case RaldaZa.AzBase3D.AzSpecialityCategory.Plumbing
                returnValue = TypeOf systemBase Is RaldaZa.AzBase3D.BaseData.PlumbingProjectSystem
            Case RaldaZa.AzBase3D.AzSpecialityCategory.Hvac
                returnValue = TypeOf systemBase Is RaldaZa.AzBase3D.BaseData.HvacProjectSystem
        End Select

        Return returnValue

    End Function

    ''' <summary>
    ''' 添加单个计算
    ''' </summary>
    ''' <param name="specCatDic"></param>
    ''' <param name="levelSystemManager"></param>
    ''' <param name="systemManager"></param>
    ''' <remarks></remarks>
    Private Sub AddSingleCalc(
                              ByVal specCatDic As Dictionary(Of RaldaZa.AzBase3D.AzSpecialityCategory, List(Of LevelModel)),
                              ByVal levelSystemManager As RaldaZa.AzBase3D.BaseData.AzSystemManager,
                              ByVal systemManager As RaldaZa.AzBase3D.BaseData.AzSystemManager)

        ' Level counterpart of the other AddSingleCalc: for every level of the category in
        ' specCatDic it resolves the recorded system copies to their live systems in
        ' systemManager, then adds the components whose SYSTEM_NAME names that system and whose
        ' LEVEL_NUMBER names the level. Single and kind projects are keyed by speciality type and
        ' system type as in the other overload, so one kind project gathers a system type across
        ' all levels.
        Dim calcSingleItem As IList(Of RaldaZa.Az3D.Base.Model.Cpt_CalcSingle)

        Dim proDic As Dictionary(Of String, String)


        Dim systemModel As RaldaZa.AzBase3D.BaseData.AzSystemBase
        Dim specType As RaldaZa.AzBase3D.AzSpecialityCategory


        Dim tempCompCalcSingle As RaldaZa.AzCommon3D.ComponentsPartsModel = Nothing
        ' The level list is looked up by the level manager's category, so specCatDic must hold
        ' that category or the indexer throws.
        For Each levelSystemItem As LevelModel In specCatDic(levelSystemManager.SpecialityCategory)
            ' Rebuilt for each level from the live manager, so copies of systems deleted since
            ' LevelProject recorded them are skipped.
            Dim compareIDItems As List(Of Int32) = systemManager.GetAllDatas(False).Select(Function(x) x.ID).ToList
            For Each systemLoopItem As LevelSystemLoopModel In levelSystemItem.SystemLoopList.Where(Function(x) compareIDItems.Contains(x.OriginalSystemLoopId))
                systemModel = systemManager.GetAllDatas(False).FirstOrDefault(Function(x) x.ID = systemLoopItem.OriginalSystemLoopId)

                If systemModel Is Nothing Then
                    Continue For
                End If

                specType = RaldaZa.AzBase3D.ComponentMethod.GetSpecialityCategoryByType(systemModel.SpecialityType)

                Dim singleProj As RaldaZa.AzCommon3D.AzData.SingleProject =
                        Me.mProjectDocumentManager.GetSingleProjectById(systemModel.SpecialityType)
                If singleProj Is Nothing Then
                    singleProj = mProjectDocumentManager.AddSingleProject(
                        System.Enum.GetName(GetType(RaldaZa.AzBase3D.AzSpecialityType), systemModel.SpecialityType),
                        systemModel.SpecialityType)
                End If
                singleProj.CalcDigit = CByte(mProjectDocumentManager.ProjectInfo.DecimalPlaces)
                '添加系统工程项目
                Dim kindProject As RaldaZa.AzCommon3D.AzData.KindProjectBase = singleProj.GetKindProject(systemModel.SystemType)

                If kindProject Is Nothing Then
                    Dim singleProjectN As RaldaZa.Az3D.Base.AzData.SingleProject3D = singleProj
                    kindProject = singleProjectN.AddKindProject(
                        System.Enum.GetName(GetType(RaldaZa.AzBase3D.AzSystemType), systemModel.SystemType), specType, CByte(systemModel.SystemType))

                End If
                ' Same key shape as in the other overload: category value 3 and system 8 give
                ' '#30@8'.
                Dim specificationInfo As String = String.Format("#{0}0@{1}", CInt(specType), systemModel.ID)
                Dim singleSystemName As String = String.Empty

                ' Both tests must hold: for level 5 and key '#30@8' only property sets stored with
                ' that key and with '5层' are taken.
                For Each itemCalcSingle As KeyValuePair(Of Int32, IDictionary(Of String, String)) In mTempCptPropertyDic.Where _
                        (Function(x) x.Value(RaldaZa.AzCommon3D.AzConstant.SYSTEM_NAME) = specificationInfo AndAlso
                                        x.Value(RaldaZa.AzCommon3D.AzConstant.LEVEL_NUMBER) = levelSystemItem.LevelNumber & "层")

                    calcSingleItem = mTempCptCalcSingleDic.Where(Function(x) x.Value.HashID = itemCalcSingle.Key).Select(
                        Function(x) x.Value).ToList

                    If calcSingleItem.Count = 0 Then
                        Continue For
                    End If
                    proDic = DisposeProperty(itemCalcSingle.Value)
                    Dim cptPropertyID As Int32 = kindProject.SingleProject.ProjectDocument.AddComponentProperty(
                            proDic, CInt(0))
                    ' Here the system ID passed to ComponentsPartsModel is 0, even though each
                    ' component on this path belongs to a known system.
                    For Each singleItem As RaldaZa.Az3D.Base.Model.Cpt_CalcSingle In calcSingleItem

                        '工程量汇总
                        tempCompCalcSingle = New RaldaZa.AzCommon3D.ComponentsPartsModel(singleItem.Id, CSByte(singleItem.FloorNumber), 0, cptPropertyID,
                                                                        RaldaZa.AzBase3D.ComputationalItemType.Component, 0)
                        tempCompCalcSingle.Formula = singleItem.Formula
                        tempCompCalcSingle.Multiple = singleItem.Multiple
                        kindProject.AddComponentQuantity(tempCompCalcSingle, False)
                    Next
                Next

                ' The emptiness test runs after each level and system pair, so a kind project that
                ' already holds quantities from an earlier pair is kept, while one still empty is
                ' removed.
                If kindProject.IsExistQuantity() = False Then
                    kindProject.Remove()
                End If
            Next
        Next


    End Sub

    ''' <summary>
    ''' Once the form is first shown, every kind project of every single project is refreshed with
    ''' ReportDataType.All, so its report data is ready before a node is chosen.
    ''' </summary>
    Private Sub ReportFrm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        For Each singleProj As RaldaZa.AzCommon3D.AzData.SingleProject In Me.mProjectDocumentManager.SingleProjectItem
            For Each kindProj As RaldaZa.AzCommon3D.AzData.KindProjectBase In singleProj.KindProjectItem
                kindProj.RefreshData(RaldaZa.AzBase3D.ReportDataType.All, True, -1)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Every selection change, including one set in code after the tree is rebuilt, reloads the
    ''' report controls for the selected node.
    ''' </summary>
    Private Sub trvSpecialty_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles trvSpecialty.AfterSelect
        NodeDataLoad(trvSpecialty.SelectedNode)
    End Sub

    ''' <summary>
    ''' Finds the node in a rebuilt tree that stands for an old one. Nodes are compared by text,
    ''' because InitTree makes new node objects: the first root whose text equals the old parent's
    ''' text, then its first child with the old node's text, is returned. Root nodes, Nothing and
    ''' nodes no longer present give Nothing.
    ''' </summary>
    Private Function SeekTreeNode(node As TreeNode) As TreeNode
        If Not node Is Nothing AndAlso Not node.Parent Is Nothing Then
            For Each item As TreeNode In trvSpecialty.Nodes
                If item.Text = node.Parent.Text Then

                    For Each cItem As TreeNode In item.Nodes
                        If cItem.Text = node.Text Then
                            Return cItem
                        End If
                    Next

                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Root nodes and nodes tagged 0 are ignored; a child's Tag is a kind-project ID converted with
    ''' CByte, so an ID above 255 throws.
    ''' </summary>
    Private Sub NodeDataLoad(node As TreeNode)
        If Not node Is Nothing Then
            If node.Tag = 0 OrElse node.Parent Is Nothing Then Return

            If ProjectDocumentManager.GetKindProjectById(CByte(node.Tag)) Is Nothing Then
                Return
            End If
            Dim kindProJectData As RaldaZa.AzCommon3D.AzData.KindProjectBase = ProjectDocumentManager.GetKindProjectById(CByte(node.Tag))

            Dim physicalCount As Integer = kindProJectData.PhysicalQuantityItem.Item.Count
            ' Grouping is set before RefreshData, so the data is refreshed with the level option
            ' already in place; the three report controls are then bound to the kind project's
            ' summary, physical and bill-quota collections.
            ShowLevel(kindProJectData, barChkLevelShow.Checked)
            kindProJectData.RefreshData(RaldaZa.AzBase3D.ReportDataType.All, True, -1)
            SumQuantityReport1.SumQuantityItem = kindProJectData.SumQuantityItem
            PhysicalQuantityReport1.PhysicalQuantityItem = kindProJectData.PhysicalQuantityItem
            BillQuotaQuantityReport1.BillQuotaQuantityItem = ProjectDocumentManager.GetKindProjectById(CByte(node.Tag)).BillQuotaQuantityItem
        End If
    End Sub

    ''' <summary>
    ''' Refreshes only the selected kind project, and only the data type that belongs to the active
    ''' tab; no selection, tag 0 or an ID with no kind project returns early.
    ''' </summary>
    Private Sub TabRefresh()
        Dim selectNode As TreeNode = trvSpecialty.SelectedNode
        If selectNode Is Nothing Then
            Return
        ElseIf selectNode.Tag = 0 Then
            Return
        ElseIf ProjectDocumentManager.GetKindProjectById(CByte(selectNode.Tag)) Is Nothing Then
            Return
        End If

        BillQuotaQuantityReport1.BillQuotaQuantityItem = ProjectDocumentManager.GetKindProjectById(CByte(selectNode.Tag)).BillQuotaQuantityItem
        Dim kindProJectData As RaldaZa.AzCommon3D.AzData.KindProjectBase = ProjectDocumentManager.GetKindProjectById(CByte(selectNode.Tag))

        Dim physicalCount As Integer = kindProJectData.PhysicalQuantityItem.Item.Count

        Dim dataType As RaldaZa.AzBase3D.ReportDataType = RaldaZa.AzBase3D.ReportDataType.Sum
        ' GetReportDataRefreshType also refreshes the visible report control and sets the toolbar
        ' buttons before the kind project itself is refreshed.
        kindProJectData.RefreshData(GetReportDataRefreshType(), True, -1)
    End Sub

    ''' <summary>
    ''' Maps the active tab's caption to a data type: the physical report tab to Physical, the
    ''' summary tab to Sum and the bill-quota tab to Bill; any other caption keeps All and changes
    ''' no button. The matching report control is refreshed in the same branch.
    ''' </summary>
    Private Function GetReportDataRefreshType() As RaldaZa.AzBase3D.ReportDataType
        Dim refreshType As RaldaZa.AzBase3D.ReportDataType = RaldaZa.AzBase3D.ReportDataType.All

        Select Case TabControl1.SelectedTab.Text
            Case "工程量汇总报表"
                barBtnOutJJ.Enabled = False
                barBtnSummarySet.Enabled = False
                refreshType = RaldaZa.AzBase3D.ReportDataType.Physical
                PhysicalQuantityReport1.RefreshData(False)

            Case "汇总工程量表"
                barBtnOutJJ.Enabled = False
                barBtnSummarySet.Enabled = True
                refreshType = RaldaZa.AzBase3D.ReportDataType.Sum
                SumQuantityReport1.RefreshData()
            Case "清单定额工程量表"
                barBtnOutJJ.Enabled = True
                barBtnSummarySet.Enabled = False
                refreshType = RaldaZa.AzBase3D.ReportDataType.Bill
                BillQuotaQuantityReport1.RefreshData()

        End Select

        Return refreshType
    End Function

    ''' <summary>
    ''' Keeps the two toolbar buttons in step with the active tab: XML export is enabled only on the
    ''' bill-quota tab and summary settings only on the summary tab. The captions must match those
    ''' in GetReportDataRefreshType.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedTab.Text = "清单定额工程量表" Then
            barBtnOutJJ.Enabled = True
        Else
            barBtnOutJJ.Enabled = False
        End If
        If TabControl1.SelectedTab.Text = "汇总工程量表" Then
            barBtnSummarySet.Enabled = True
        Else
            barBtnSummarySet.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Asks Revit to select the graphics behind a double-clicked physical node; nothing is selected
    ''' when PubModule holds no command data.
    ''' </summary>
    Private Sub PhysicalQuantityReport1_GraphicCheckNodeDoubleClick(sender As Object, e As RaldaZa.AzBase3D.EventArg.GraphicIdsEventArgs) Handles PhysicalQuantityReport1.NeedLocateGraphics
        If e.GraphicIdItem.Count = 0 Then Return
        Dim graphicIdItem As List(Of Int32) = e.GraphicIdItem.Select(Function(x) CInt(x)).ToList
        If Not PubModule.m_commandData Is Nothing Then
            PeltaTia.RevitCommonClass.SetSelectElementIds(PubModule.m_commandData.Application, graphicIdItem)
        End If
    End Sub

    ''' <summary>
    ''' On close the data is written to the database through the shared manager in
    ''' AZCommInit.CommInit, not through mProjectDocumentManager; an error is shown with its message
    ''' and stack trace, and closing goes on in either case.
    ''' </summary>
    Private Sub ReportFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If mProjectDocumentManager Is Nothing Then
            MsgBox("未获取到配置文件接口，数据无法入库，请重新启动程序。", vbOKOnly, "提示")
            Return
        End If
        Try
            '转换xml到数据库
            AZCommInit.CommInit.ProjectDocment3DManager.SaveXmlDataToDb()
        Catch ex As Exception
            MsgBox("转换xml到数据库出错," & ex.Message & vbLf & ex.StackTrace, vbOKOnly, "提示")
        End Try

        Try
        Catch ex As Exception
            MsgBox("清空临时表出错," & ex.Message, vbOKOnly, "提示")
        End Try

    End Sub

    ''' <summary>
    ''' Switches to the second tab, which raises SelectedIndexChanged and updates the buttons, then
    ''' refreshes the summary report.
    ''' </summary>
    Private Sub PhysicalQuantityReport1_SummedSelectedNodeData(sender As Object, e As EventArgs) Handles PhysicalQuantityReport1.SummedSelectedNodeData
        TabControl1.SelectedIndex = 1
        SumQuantityReport1.RefreshData()
    End Sub

    Private Sub btnExpansion_Click(sender As Object, e As EventArgs) Handles btnExpansion.Click
        trvSpecialty.ExpandAll()
    End Sub

    Private Sub btnCollapsible_Click(sender As Object, e As EventArgs) Handles btnCollapsible.Click
        trvSpecialty.CollapseAll()
    End Sub

    '保存清单定额数据
    Private Sub SaveListingQuota()

    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs)
        SaveListingQuota()
    End Sub

    ''' <summary>
    ''' Writes the XmlDocument returned by ExportToLORVEVIA to the chosen path; a cancelled dialog
    ''' writes nothing.
    ''' </summary>
    Private Sub barBtnOutJJ_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnOutJJ.ItemClick
        Dim sfd As New SaveFileDialog
        sfd.Title = "导出计价文件"

        sfd.Filter = "XML文件(*.xml)|*.xml"
        If (sfd.ShowDialog() = DialogResult.OK) Then

            Dim xmlFileName As String = sfd.FileName
            Dim returnXmlDoc As Xml.XmlDocument = mProjectDocumentManager.ExportToLORVEVIA(Nothing)
            returnXmlDoc.Save(xmlFileName)

            MsgBox("导出XML文件完成", vbOKOnly, "提示")

        End If
    End Sub

    ''' <summary>
    ''' The message appears whether or not TabRefresh found a kind project to refresh.
    ''' </summary>
    Private Sub barBtnRefresh_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnRefresh.ItemClick
        TabRefresh()
        MsgBox("数据刷新完成!", vbOKOnly, "提示")
    End Sub

    Private Sub barBtnOutExcel_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnOutExcel.ItemClick

        ' The dialog is filled from the current tree, so its node tags are the same project IDs
        ' the tree holds; cancelling it ends the export.
        Dim excelTreeFrm As New OutExcelTreeFrm()
        excelTreeFrm.InitTree(trvSpecialty.Nodes)
        If Not excelTreeFrm.ShowDialog() = DialogResult.OK Then
            Return
        End If

        ' The dialog's four options decide which reports go into the xlsx workbook and whether
        ' empty reports are included.
        Dim exportArg As New RaldaZa.AzBase3D.EventArg.ExportExcelArgs
        exportArg.FileVersion = RaldaZa.AzBase3D.ExcelFileVersion.xlsx
        exportArg.InputSumQuantity = excelTreeFrm.IsRemittanceAmount
        exportArg.InputPhysicalQuantity = excelTreeFrm.IsQuantity
        exportArg.InputBillQuotaQuantity = excelTreeFrm.IsListingQuota
        exportArg.InputEmptyReport = excelTreeFrm.IsExportEmptyTable

        Dim selectNodes As List(Of Integer) = excelTreeFrm.GetSelectTreeNodeTag()
        Dim sfd As New SaveFileDialog
        If selectNodes.Count = 0 Then
            MsgBox("没有选择导出项!", vbOKOnly, "提示")
            Return
        Else

            Dim kindProjItems As New HashSet(Of RaldaZa.AzCommon3D.AzData.KindProjectBase)
            ' Each selected tag is converted to Byte by the loop variable, so a tag above 255
            ' throws OverflowException; the HashSet drops repeated kind projects.
            For Each kindProjId As Byte In selectNodes
                kindProjItems.Add(Me.mProjectDocumentManager.GetKindProjectById(kindProjId))
            Next

            sfd.Title = "导出Excel"
            sfd.FileName = "列项定额"

            sfd.Filter = "Excel文件(*.xlsx)|*.xlsx"
            ' Nothing is written when the save dialog is cancelled.
            If (sfd.ShowDialog() = DialogResult.OK) Then
                Dim xmlFileName As String = sfd.FileName
                Dim returnWorkbook As DevExpress.Spreadsheet.Workbook = mProjectDocumentManager.ExportToXls(exportArg, kindProjItems)
                returnWorkbook.SaveDocument(xmlFileName)
                MsgBox("导出xls文件完成", vbOKOnly, "提示")
            End If
        End If
    End Sub

    Private Sub barBtnSummarySet_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnSummarySet.ItemClick
        SumQuantityReport1.ShowConvertParamSetForm()

    End Sub

    ''' <summary>
    ''' The physical report is refreshed right after the editor closes so that the edited custom
    ''' summary shows.
    ''' </summary>
    Private Sub BarButtonItem4_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnCustomumSmary.ItemClick
        PhysicalQuantityReport1.ShowCustomSumEditor()
        PhysicalQuantityReport1.RefreshData(False)
    End Sub

    ''' <summary>
    ''' Selects the physical nodes behind a summary row, then switches to the first tab so that they
    ''' are visible.
    ''' </summary>
    Private Sub SumQuantityReport1_NeedLocatePhysical(ByVal sender As Object, ByVal e As RaldaZa.AzCommon3D.NeedLocatePhysicalEventArgs) Handles SumQuantityReport1.NeedLocatePhysical
        PhysicalQuantityReport1.SelectPhysicalNodes(e.PhysicalQuantityItem.ToArray)
        TabControl1.SelectedIndex = 0
    End Sub

    Private Sub barBtnFiltrate_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnFiltrate.ItemClick
        ' Only a confirmed filter changes anything; cancelling leaves the working dictionaries as
        ' they were.
        Dim fltDataFrm As New FiltrateDataFrm(mProjectDocumentManager)
        If fltDataFrm.ShowDialog(New PeltaTia.WindowsHandler) = DialogResult.OK Then
            Dim CptPropertyDic As New Dictionary(Of Int32, IDictionary(Of String, String))
            Dim CptCalcSingleDic As New Dictionary(Of Int32, RaldaZa.Az3D.Base.Model.Cpt_CalcSingle)
            ' New dictionaries replace the working ones, so the document's dictionaries are left
            ' whole and a later filter starts again from the full data. With no hash chosen both
            ' stay empty, and LoadProject then clears every single project.
            If fltDataFrm.filtrateResultCptPropertyHashIDs.Count > 0 Then

                ' Distinct keeps Add from failing on a hash listed twice; a hash unknown to the
                ' document adds no property set but is still used to look up calculation entries.
                For Each primityHash As Int32 In fltDataFrm.filtrateResultCptPropertyHashIDs.Distinct
                    If mProjectDocumentManager.CptPropertyDic.ContainsKey(primityHash) Then
                        CptPropertyDic.Add(primityHash, mProjectDocumentManager.CptPropertyDic.Item(primityHash))
                    End If

                    ' Every calc entry with this hash is copied, so LoadProject keeps all parts
                    ' of each property set.
                    For Each calcSingle As KeyValuePair(Of Int32, RaldaZa.Az3D.Base.Model.Cpt_CalcSingle) In mProjectDocumentManager.CptCalcSingleDic.Where(Function(x) x.Value.HashID = primityHash)

                        ' Entries whose Value is Nothing are skipped.
                        If Not calcSingle.Value Is Nothing Then
                            CptCalcSingleDic.Add(calcSingle.Key, calcSingle.Value)
                        End If
                    Next
                Next
            End If

            mTempCptPropertyDic = CptPropertyDic
            mTempCptCalcSingleDic = CptCalcSingleDic

            ' LoadProject rebuilds from the new working sets; the level checkbox handler is then
            ' called directly to rebuild the tree and restore the selection.
            LoadProject()


            barChkLevelShow_CheckedChanged(barChkLevelShow, e)

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the tree and reselects the old node by its text; setting SelectedNode raises
    ''' AfterSelect, which reloads the reports through ShowLevel with the current checkbox state.
    ''' The project data itself is not rebuilt here.
    ''' </summary>
    Private Sub barChkLevelShow_CheckedChanged(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barChkLevelShow.CheckedChanged

        Dim oldSelectNode As TreeNode = trvSpecialty.SelectedNode

        InitTree(mProjectDocumentManager)

        Dim seekSeleceTreeNode As TreeNode = SeekTreeNode(oldSelectNode)
        trvSpecialty.SelectedNode = seekSeleceTreeNode

        ' The physical report is refreshed last so that it reflects the grouping now in force.
        PhysicalQuantityReport1.RefreshData(False)

    End Sub

    ''' <summary>
    ''' 按楼层显示
    ''' </summary>
    ''' <param name="kindProjData"></param>
    ''' <param name="isOpen"></param>
    Private Sub ShowLevel(ByVal kindProjData As RaldaZa.AzCommon3D.AzData.KindProjectBase, ByVal isOpen As Boolean)


        ' Sets a two-step grouping on the physical data, first by system and then by total value,
        ' each with an empty parameter text; isOpen switches custom-group summing on or off.
        Dim levelList As New List(Of List(Of RaldaZa.AzBase3D.Document.PhysicalGroupParameter))
        Dim tempQuopaLevelList As New List(Of RaldaZa.AzBase3D.Document.PhysicalGroupParameter)
        tempQuopaLevelList.Add(New RaldaZa.AzBase3D.Document.PhysicalGroupParameter(RaldaZa.AzBase3D.QuantityGroupType.System, ""))
        levelList.Add(tempQuopaLevelList)
        tempQuopaLevelList = New List(Of RaldaZa.AzBase3D.Document.PhysicalGroupParameter)
        tempQuopaLevelList.Add(New RaldaZa.AzBase3D.Document.PhysicalGroupParameter(RaldaZa.AzBase3D.QuantityGroupType.TotalValue, ""))
        levelList.Add(tempQuopaLevelList)
        kindProjData.PhysicalQuantityItem.GroupLevel = levelList
        kindProjData.PhysicalQuantityItem.SumByCustomGroup = isOpen
    End Sub

    ''' <summary>
    ''' The component-type checkbox changes the bill names made in DisposeProperty, so the project
    ''' is rebuilt; the old selection is read after LoadProject, while the tree still holds the old
    ''' nodes, and found again by text after InitTree.
    ''' </summary>
    Private Sub barChkShowCPTType_CheckedChanged(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barChkShowCPTType.CheckedChanged
        LoadProject()
        Dim oldSelectNode As TreeNode = trvSpecialty.SelectedNode

        InitTree(mProjectDocumentManager)

        Dim seekSeleceTreeNode As TreeNode = SeekTreeNode(oldSelectNode)
        trvSpecialty.SelectedNode = seekSeleceTreeNode
    End Sub

End Class
