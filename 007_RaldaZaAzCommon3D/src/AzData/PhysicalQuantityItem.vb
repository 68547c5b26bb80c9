' Keeps the physical-quantity rows of one specialty project. Per-graphic component quantities are
' indexed by graphic ID and computational item, summed into PhysicalQuantity rows keyed by system
' ID and component property ID, and laid out as one flat display list (Item), which is also the
' IListSource list used for data binding. AddComponentQuantity and RemoveComponentQuantity keep
' the graphic index and the per-system row dictionaries in step; when asked to refresh, they
' recompute the touched row and raise document change events. RefreshData rebuilds the whole tree
' either along the system hierarchy or along the custom group levels, can stop after a set number
' of component rows, and wraps the work in refreshing and refreshed document events. User-added
' rows are kept apart from graphic-derived rows, both kinds are written out by WriteToXml and read
' back by ReadFromXml, and a Shared clipboard carries copied or cut rows between instances.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.AzBase3D.EventArg
Imports RaldaZa.NetExtension.DataEx
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Linq
Namespace AzData

    ''' <summary>
    ''' 安装工程实物量数据项目类，提供处理实物量数据的属性和方法
    ''' </summary>
    Public Class PhysicalQuantityItem
        Implements IListSource
        ''' <summary>
        ''' Shared across every instance. Key is the isCopy flag passed to SetClipboardData (True
        ''' for copy, False for cut) and Value is the array of selected rows. Because it is shared,
        ''' CanPaste and CanCopy check that the rows belong to the same project document before
        ''' accepting them. ClearClipboardData, PasteClipboardDataByCut and RemovePhysicalData reset
        ''' it to Nothing.
        ''' </summary>
        Private Shared clipboardData As KeyValuePairEx(Of Boolean, PhysicalQuantity())
        ''' <summary>
        ''' System ID to the system-level (non-component) row, taken from the last system refresh or
        ''' XML load. RefreshBySystem reads it to copy each old system node's Expanded state onto
        ''' the node it builds in its place, then replaces the whole content with the new nodes.
        ''' </summary>
        Private ReadOnly dicSystemPhysical As Dictionary(Of Integer, PhysicalQuantity) = New Dictionary(Of Integer, PhysicalQuantity)
        ''' <summary>
        ''' System ID to (component property ID to row) for rows built from model graphics.
        ''' AddComponentQuantity and the private InsertPhysicalQuantity create an inner dictionary
        ''' on first use; RemoveComponentQuantity and RemovePhysicalQuantity drop the inner
        ''' dictionary once it is empty, so an empty system entry normally does not linger.
        ''' </summary>
        Private ReadOnly dicGraphicPhysical As Dictionary(Of Integer, Dictionary(Of Integer, PhysicalQuantity)) = New Dictionary(Of Integer, Dictionary(Of Integer, PhysicalQuantity))
        ''' <summary>
        ''' Same shape as dicGraphicPhysical, but only for rows the user added (IsUserAdd). Keeping
        ''' the two apart lets lookups, name generation and CanCopy consult user rows alone, and
        ''' lets the graphic-only paths (Clear by system, component type queries) ignore them.
        ''' </summary>
        Private ReadOnly dicUserPhysical As Dictionary(Of Integer, Dictionary(Of Integer, PhysicalQuantity)) = New Dictionary(Of Integer, Dictionary(Of Integer, PhysicalQuantity))
        ''' <summary>
        ''' Graphic ID to (computational item to component quantity). One graphic can carry several
        ''' computational items; each item's quantity points at exactly one row through its SystemId
        ''' and PropertyId. AddComponentQuantity consults this index to tell an update from a move,
        ''' and IsExistQuantity reports whether it holds anything at all.
        ''' </summary>
        Private ReadOnly dicComponentQuantity As Dictionary(Of String, Dictionary(Of ComputationalItemType, ComponentsPartsModel)) = New Dictionary(Of String, Dictionary(Of ComputationalItemType, ComponentsPartsModel))
        ''' <summary>
        ''' 运行图形与构件实体的连接线，string类型对应图形Id，int类型对应构件实体属性ID
        ''' </summary>
        Private ReadOnly dicVertGxConnectComponent As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
        ''' <summary>
        ''' Starts True and is set False only at the end of RefreshData, whichever grouping path
        ''' ran.
        ''' </summary>
        Private _neverRefreshed As Boolean = True
        ''' <summary>
        ''' 限制实物量行数，一般用来对带有彩色图例的属性图元采样时计算总页数；运行时可根据报表向导的设置的采样行数覆盖此值
        ''' </summary>
        Private limitRowCount As Integer = -1
        ''' <summary>
        ''' Graphic ID to the top-level component row that holds that graphic's quantities.
        ''' UpdateGraphicMapping rebuilds it after XML load and after a custom-level refresh.
        ''' RefreshBySystem sets it to Nothing, and GetPhysicalQuantity(graphicId) answers Nothing
        ''' whenever custom grouping is off.
        ''' </summary>
        Private dicPhysicalMapping As Dictionary(Of String, PhysicalQuantity)
        ''' <summary>
        ''' Flat list, in display order, of every row in the current tree: system or group nodes,
        ''' component rows and their children. Both refresh paths and ReadFromXml fill it from a
        ''' temporary root's GetChildDatas. IListSource.GetList hands this same instance out, so
        ''' callers see later changes.
        ''' </summary>
        Private ReadOnly _item As ArrayList = New ArrayList
        ''' <summary>
        ''' When True, refreshes build the tree from _groupLevel instead of the system hierarchy.
        ''' The property setter refuses True while no levels exist, but ReadGroupSumParam assigns
        ''' the field directly from XML.
        ''' </summary>
        Private _sumByCustomGroup As Boolean = False
        ''' <summary>
        ''' Remembers the clear flag of the last RefreshData call. When True, RefreshBySystem drops
        ''' graphic rows that no longer carry any component quantity, and the SumByCustomGroup
        ''' setter passes the flag again when it re-runs a refresh.
        ''' </summary>
        Private _isClearUnUseData As Boolean = False
        Private ReadOnly _kindProject As KindProjectBase
        Private _vertGxFormulaRemarkType As VertGxFormulaRemarkType = VertGxFormulaRemarkType.None
        ''' <summary>
        ''' Raised at the end of HandlePhysicalQuantityPropertyChanged, after the row has been
        ''' re-keyed under its new property ID.
        ''' </summary>
        Event PhysicalQuantityPropertyChanged(ByVal sender As Object, ByVal e As PhysicalQuantityPropertyChangedEventArgs)
        ''' <summary>
        ''' Shared. RefreshByCustomLevel fills it with system ID to position in
        ''' SystemManager.GetAllDatas(True) just before sorting the new tree and resets it to
        ''' Nothing right after. GetSystemTempOrderId therefore returns a real position only while
        ''' that sort runs and 0 at any other time.
        ''' </summary>
        Private Shared dicSystemTempOrderId As Dictionary(Of Integer, Integer)
        ''' <summary>
        ''' Outer collection is the ordered list of group levels; each inner collection holds the
        ''' parameters combined at that level. Nothing means no custom grouping is set up, which
        ''' also blocks turning SumByCustomGroup on.
        ''' </summary>
        Private _groupLevel As ReadOnlyCollection(Of ReadOnlyCollection(Of PhysicalGroupParameter))

        ''' <summary>
        ''' The refresh code picks the electrical or non-electrical constructor once through these
        ''' delegates, based on the project's SpecialityCategory, and then calls it for every node
        ''' it builds.
        ''' </summary>
        Private Delegate Function CreatePhysicalByGroup(ByVal groupData As PhysicalGroup3D) As PhysicalQuantity
        Private Delegate Function CreatePhysicalByQuantity(ByVal quantityData As ComponentsPartsModel) As PhysicalQuantity
        Private Delegate Function CreatePhysicalBySystem(ByVal systemData As AzBase3D.BaseData.AzSystemBase) As PhysicalQuantity

        ''' <summary>
        ''' 剪切板数据的数量
        ''' </summary>
        Public ReadOnly Property ClipboardDataCount As Integer
            Get
                If clipboardData Is Nothing Then
                    Return 0
                Else
                    Return clipboardData.Value.Length
                End If
            End Get
        End Property
        ''' <summary>
        ''' 获取是否清除不用的实物量数据
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property IsClearUnUserData As Boolean
            Get
                Return _isClearUnUseData
            End Get
        End Property
        ''' <summary>
        ''' 获取实物量数据项目列表
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property Item As ArrayList
            Get
                Return _item
            End Get
        End Property
        ''' <summary>
        ''' 获取是否从未刷新过（[文档已加载根据构件生成][首次切换到属性图元选项卡]都算刷新一次）
        ''' </summary>
        Public ReadOnly Property NeverRefreshed As Boolean
            Get
                Return _neverRefreshed
            End Get
        End Property
        ''' <summary>
        ''' 获取父类专业工程项目
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property KindProject As KindProjectBase
            Get
                Return _kindProject
            End Get
        End Property
        Public Property SumByCustomGroup As Boolean
            Get
                Return _sumByCustomGroup
            End Get
            Set(ByVal value As Boolean)
                ' A value equal to the current one is ignored, and so is True while no group
                ' levels exist. An accepted change rebuilds the rows with the same clear flag and
                ' row limit as the last RefreshData, then tells the document that physical report
                ' data changed.
                If value = _sumByCustomGroup Then Return
                If value AndAlso _groupLevel Is Nothing Then Return
                _sumByCustomGroup = value
                RefreshData(_isClearUnUseData, limitRowCount)
                _kindProject.SingleProject.ProjectDocument.OnReportDataChanged(New ReportDataChangedEventArgs(ReportDataType.Physical))
            End Set
        End Property
        ''' <summary>
        ''' 获取或设置运行图形是否由图元公式组成
        ''' </summary>
        Public Property VertGxFormulaRemarkType As VertGxFormulaRemarkType
            Get
                Return _vertGxFormulaRemarkType
            End Get
            Set(ByVal value As VertGxFormulaRemarkType)
                If value = _vertGxFormulaRemarkType Then Return
                ' The new value is stored first, then every row in Item, whatever its kind,
                ' recomputes through RefreshData. Setting the current value again triggers no
                ' recomputation.
                _vertGxFormulaRemarkType = value
                For Each physicalData As PhysicalQuantity In _item
                    physicalData.RefreshData()
                Next
            End Set
        End Property
        ''' <summary>
        ''' 将构件数量添加到单个实物量中
        ''' </summary>
        ''' <param name="singleQuantity">构件数量</param>
        ''' <param name="refresh">是否是实时刷新</param>
        Public Sub AddComponentQuantity(ByVal singleQuantity As ComponentsPartsModel, ByVal refresh As Boolean)
            ' The property ID must name a component already in the project document; otherwise
            ' this throws ArgumentException before anything is changed.
            If Not _kindProject.SingleProject.ProjectDocument.IsComponentExist(singleQuantity.PropertyId) Then Throw New ArgumentException(String.Format("工程文档不存在属性ID为""{0}""的构件对象！", singleQuantity.PropertyId))
            ' Finds or creates the inner dictionary for the quantity's system, then looks up an
            ' existing row for its property ID. singlePhysicalData stays Nothing when this system
            ' has no row for that component yet.
            Dim dicSubPhysicals As Dictionary(Of Integer, PhysicalQuantity) = Nothing
            If Not dicGraphicPhysical.TryGetValue(singleQuantity.SystemId, dicSubPhysicals) Then
                dicSubPhysicals = New Dictionary(Of Integer, PhysicalQuantity)
                dicGraphicPhysical.Add(singleQuantity.SystemId, dicSubPhysicals)
            End If
            Dim singlePhysicalData As PhysicalQuantity = Nothing
            dicSubPhysicals.TryGetValue(singleQuantity.PropertyId, singlePhysicalData)
            ' The quantity already stored for the same graphic and computational item decides the
            ' path. With the same system and property it is updated in place and the change is
            ' reported as DataChanged. Otherwise the graphic has moved to another system or
            ' component: the old quantity is removed first, which may delete its row, and the new
            ' one is then added as fresh data.
            Dim oldCount As ComponentsPartsModel = GetDicComponentQuantityByPhysical(singleQuantity.GraphicId, singleQuantity.ComputeItemName)
            Dim dicOut1 As Dictionary(Of ComputationalItemType, ComponentsPartsModel) = Nothing
            Dim e As PhysicalQuantityChangedEventArgs = Nothing
            If oldCount IsNot Nothing Then
                If oldCount.SystemId = singleQuantity.SystemId AndAlso oldCount.PropertyId = singleQuantity.PropertyId Then
                    oldCount.Update(singleQuantity)
                    e = New PhysicalQuantityChangedEventArgs(singlePhysicalData, AzEnum.PhysicalQuantityChangedType.DataChanged)
                Else
                    RemoveComponentQuantity(singleQuantity.GraphicId, singleQuantity.ComputeItemName, refresh)
                End If
            End If
            If e Is Nothing Then
                ' The quantity is registered in the graphic index before its row exists, replacing
                ' any entry for the same graphic and computational item.
                AddOrEditDicComponentQuantityBydicCalcuPhysical(singleQuantity)
                If singlePhysicalData Is Nothing Then
                    ' When GetDataByID returns a system whose ID differs from the requested one, a
                    ' system named 缺失(id) is added under the requested ID and Remove(False) is
                    ' called on it. The new row thus still refers to a system object with the
                    ' expected ID.
                    Dim sysPhysical As AzBase3D.BaseData.AzSystemBase = KindProject.SystemManager.GetDataByID(singleQuantity.SystemId)
                    If sysPhysical.ID <> singleQuantity.SystemId Then
                        sysPhysical = _kindProject.SystemManager.AddSystem(singleQuantity.SystemId, String.Format("缺失({0})", singleQuantity.SystemId))
                        sysPhysical.Remove(False)
                    End If
                    ' Electrical projects build ElectricPhysicalQuantity rows and every other
                    ' category builds base PhysicalQuantity rows; the same choice recurs wherever
                    ' this class creates rows.
                    If KindProject.SpecialityCategory = AzSpecialityCategory.电气工程 Then
                        singlePhysicalData = New ElectricPhysicalQuantity(Me, sysPhysical, singleQuantity.PropertyId, False, True)
                    Else
                        singlePhysicalData = New PhysicalQuantity(Me, sysPhysical, singleQuantity.PropertyId, False)
                    End If
                    dicSubPhysicals.Add(singleQuantity.PropertyId, singlePhysicalData)
                    e = New PhysicalQuantityChangedEventArgs(singlePhysicalData, AzEnum.PhysicalQuantityChangedType.Create)
                Else
                    ' Example: the first quantity for system 5 and property 12 creates a row and
                    ' reports Create; a second graphic with the same pair finds that row and
                    ' reports AddCount.
                    e = New PhysicalQuantityChangedEventArgs(singlePhysicalData, AzEnum.PhysicalQuantityChangedType.AddCount)
                End If
                ' The quantity is added even when refresh is False; only the row's recomputation
                ' and the document's PhysicalQuantityChanged event wait for a later refresh by the
                ' caller.
                singlePhysicalData.AddQuantity(singleQuantity)
            End If
            If refresh Then
                singlePhysicalData.RefreshData()
                _kindProject.SingleProject.ProjectDocument.OnPhysicalQuantityChanged(e)
            End If
        End Sub
        ''' <summary>
        ''' 添加运行图形与构件实体的连接线
        ''' </summary>
        ''' <param name="vertGxGraphicId">运行图形Id</param>
        ''' <param name="connectComponentId">与运行图形连接的构件实体的属性ID</param>
        Public Sub AddVertGxConnectComponent(ByVal vertGxGraphicId As String, ByVal connectComponentId As Integer)
            ' Links to property IDs that are not components of the document are dropped silently.
            ' A second call for the same graphic replaces its earlier link, so each graphic links
            ' to at most one component.
            If Not _kindProject.SingleProject.ProjectDocument.IsComponentExist(connectComponentId) Then Return
            dicVertGxConnectComponent(vertGxGraphicId) = connectComponentId
        End Sub
        ''' <summary>
        ''' 当剪切板有数据时，判断是否可以粘贴
        ''' </summary>
        ''' <returns></returns>
        Public Function CanPaste() As Boolean
            ' The first clipboard row must belong to this project document. A row of the general
            ' component group (通用构件) anywhere on the clipboard then allows pasting across
            ' specialty categories; otherwise the first row's category must match this project's.
            ' Example: a clipboard taken from an electrical project with no general components
            ' pastes only into an electrical project of the same document.
            If clipboardData Is Nothing Then Return False
            If Not clipboardData.Value(0).QuantityItem._kindProject.SingleProject.ProjectDocument.Equals(_kindProject.SingleProject.ProjectDocument) Then Return False
            For Each physicalData As PhysicalQuantity In clipboardData.Value
                If ComponentMethod.GetComponentGroupByType(physicalData.ComponentType) = AzComponentGroup.通用构件 Then Return True
            Next
            Return clipboardData.Value(0).QuantityItem._kindProject.SpecialityCategory = _kindProject.SpecialityCategory
        End Function
        ''' <summary>
        ''' 剪切板中是否存在带有模型图形数据
        ''' </summary>
        ''' <returns></returns>
        Public Function ClipboardWithComponentGraphic() As Boolean
            If clipboardData Is Nothing Then Return False
            ' User rows and non-component rows are passed over, so this is True only when some
            ' graphic-derived component row on the clipboard still holds at least one component
            ' quantity.
            For Each physicalData As PhysicalQuantity In clipboardData.Value
                If Not physicalData.IsComponentData OrElse physicalData.IsUserAdd Then Continue For
                If physicalData.SingleQuantityItem.Count > 0 Then Return True
            Next
            Return False
        End Function

        Public Function ClipboardDataIsCut() As Boolean
            ' Key stores isCopy, so a cut shows up as a False key; an empty clipboard counts as
            ' neither copy nor cut.
            If clipboardData Is Nothing Then Return False
            Return Not clipboardData.Key
        End Function

        Public Sub Clear(ByVal systemId As Integer)
            ' Unlinks every graphic of this system's graphic rows from dicComponentQuantity and
            ' from the VertGx link table, then calls Clear on each row. The rows themselves stay
            ' in dicGraphicPhysical and in Item, and user rows of the system are not touched.
            If Not dicGraphicPhysical.ContainsKey(systemId) Then Return
            For Each physicalData As KeyValuePair(Of Integer, PhysicalQuantity) In dicGraphicPhysical(systemId)
                For Each clacuPartQuantity As ComponentsPartsModel In physicalData.Value.SingleQuantityItem
                    dicComponentQuantity.Remove(clacuPartQuantity.GraphicId)
                    dicVertGxConnectComponent.Remove(clacuPartQuantity.GraphicId)
                Next
                physicalData.Value.Clear()
            Next
        End Sub
        ''' <summary>
        ''' 清除实物量数据
        ''' </summary>
        ''' <param name="reserveUserData">true-表示仅保留用户添加的实物量数据</param>
        Public Sub Clear(ByVal reserveUserData As Boolean)
            For Each physicalData As PhysicalQuantity In _item
                ' Rows whose ID is 0 are skipped when temporary IDs are released.
                If physicalData.ID = 0 Then Continue For
                physicalData.ClearTempId()
            Next
            ' Item and both graphic indexes are always emptied. With reserveUserData True, each
            ' graphic row is also cleared while dicUserPhysical keeps its rows. ReadFromXml calls
            ' this with False before it loads.
            _item.Clear()
            dicComponentQuantity.Clear()
            dicVertGxConnectComponent.Clear()
            If reserveUserData Then
                For Each physicalItem As KeyValuePair(Of Integer, Dictionary(Of Integer, PhysicalQuantity)) In dicGraphicPhysical
                    For Each physicalData As KeyValuePair(Of Integer, PhysicalQuantity) In physicalItem.Value
                        physicalData.Value.Clear()
                    Next
                Next
            End If
        End Sub
        Public Shared Sub ClearClipboardData()
            ' Because the clipboard field is Shared, this empties it for every instance, not just
            ' this one.
            clipboardData = Nothing
        End Sub
        ''' <summary>
        ''' 获取单个工程量是否存在
        ''' </summary>
        ''' <param name="id"></param>
        ''' <returns></returns>
        Public Function ExistSingleQuantity(ByVal id As String) As Boolean
            ' The id is a graphic ID; the answer is True while any computational item of that
            ' graphic is still recorded.
            Return dicComponentQuantity.ContainsKey(id)
        End Function
        ''' <summary>
        ''' 根据图形的ID和专业的名称获得安装构件量的组件对象，以便得到稍后的组件对象，为了关联到总实物量上去
        ''' </summary>
        ''' <param name="graphicId">图形Id</param>
        ''' <param name="computationalItem">计算项目名称</param>
        ''' <returns></returns>
        Public Function GetComponentQuantity(ByVal graphicId As String, ByVal computationalItem As AzBase3D.ComputationalItemType) As ComponentsPartsModel
            Return GetDicComponentQuantityByPhysical(graphicId, computationalItem)
        End Function
        ''' <summary>
        ''' 按照构件类型分组
        ''' </summary>
        ''' <returns></returns>
        Public Function GetListByComponentName() As TreeData()
            ' Returns Nothing rather than an empty array when Item holds no rows. Only component
            ' rows are grouped, first under a type name and then by system ID, so the resulting
            ' tree is type, then system, then rows.
            If Item.Count = 0 Then Return Nothing
            Dim dicTypeDatas As Dictionary(Of String, Dictionary(Of Integer, List(Of PhysicalQuantity))) = New Dictionary(Of String, Dictionary(Of Integer, List(Of PhysicalQuantity)))
            For Each physicalData As PhysicalQuantity In Item
                If Not physicalData.IsComponentData Then Continue For
                Dim nextLevel As Boolean = False
                Dim typeName As String = physicalData.Name
                ' The type name is the row's Name, except for wiring rows (配线, 普通配线), which use
                ' WiringModel. A 配线配管 row goes round the loop twice: first under its Name, then,
                ' with nextLevel set, under its WiringModel, so it is counted in both groups.
                Do
                    If nextLevel Then
                        nextLevel = False
                        typeName = DirectCast(physicalData, ElectricPhysicalQuantity).WiringModel
                    Else
                        Select Case physicalData.ComponentType
                            Case AzComponentType.配线配管
                                nextLevel = True
                            Case AzComponentType.配线, AzComponentType.普通配线
                                typeName = DirectCast(physicalData, ElectricPhysicalQuantity).WiringModel
                        End Select
                    End If
                    If dicTypeDatas.ContainsKey(typeName) Then
                        If dicTypeDatas(typeName).ContainsKey(physicalData.System.ID) Then
                            dicTypeDatas(typeName)(physicalData.System.ID).Add(physicalData)
                        Else
                            Dim sameSystemPhysicals As List(Of PhysicalQuantity) = New List(Of PhysicalQuantity)
                            sameSystemPhysicals.Add(physicalData)
                            dicTypeDatas(typeName).Add(physicalData.System.ID, sameSystemPhysicals)
                        End If
                    Else
                        Dim physicalDatas As List(Of PhysicalQuantity) = New List(Of PhysicalQuantity)
                        Dim dicSystemDatas As Dictionary(Of Integer, List(Of PhysicalQuantity)) = New Dictionary(Of Integer, List(Of PhysicalQuantity))
                        physicalDatas.Add(physicalData)
                        dicSystemDatas.Add(physicalData.System.ID, physicalDatas)
                        dicTypeDatas.Add(typeName, dicSystemDatas)
                    End If
                Loop While nextLevel
            Next
            ' Each type becomes a child of a throwaway root, with one child per system labelled
            ' with the system path and the quantity rounded to 3 decimals; that child's Tag holds
            ' the rows as an array. Example: rows with Total 1.25 and 2.1 in one system give
            ' "path|工程量:3.35", and the type node adds up its systems' figures.
            Dim rdata As TreeData = New TreeData
            For Each dicItem As KeyValuePair(Of String, Dictionary(Of Integer, List(Of PhysicalQuantity))) In dicTypeDatas
                Dim totalTypeQuantity As Double = 0.0
                Dim tdata As TreeData = rdata.AddChildData(dicItem.Key)
                For Each groupItemBySystem As KeyValuePair(Of Integer, List(Of PhysicalQuantity)) In dicItem.Value
                    Dim result As Double
                    ' When the group key equals the first row's Name, the rows' Total values are
                    ' summed; otherwise the key came from WiringModel and their WiringQuantity
                    ' values are summed.
                    If dicItem.Key = groupItemBySystem.Value.Item(0).Name Then
                        result = groupItemBySystem.Value.Sum(Function(physicalData) physicalData.Total)
                    Else
                        result = groupItemBySystem.Value.Sum(Function(physicalData) DirectCast(physicalData, ElectricPhysicalQuantity).WiringQuantity)
                    End If
                    Dim tddatachid As TreeData = tdata.AddChildData(DirectCast(groupItemBySystem.Value.Item(0).System, TreeData).GetPath(">"c) & "|工程量:" & Math.Round(result, 3))
                    tddatachid.Tag = groupItemBySystem.Value.ToArray
                    totalTypeQuantity += result
                Next
                tdata.Name = dicItem.Key & "|工程量:" & Math.Round(totalTypeQuantity, 3)
            Next
            ' Temporary IDs are assigned over the finished tree before the type nodes and
            ' everything below them are returned.
            rdata.AllocateTempID(False)
            Return rdata.GetChildDatas()
        End Function
        ''' <summary>
        ''' 按照专业系统分组
        ''' </summary>
        ''' <returns></returns>
        Public Function GetListByComponentSystem() As TreeData()
            ' Keeps only non-component rows (system and group nodes) from Item, in Item's display
            ' order.
            Dim lisPhysicalDatas As List(Of TreeData) = New List(Of TreeData)
            For Each physicalData As PhysicalQuantity In Item
                If physicalData.IsComponentData Then Continue For
                lisPhysicalDatas.Add(physicalData)
            Next
            Return lisPhysicalDatas.ToArray
        End Function
        ''' <summary>
        ''' 根据图形Id获取实物量，该实物量的Backup属性一定会设置为图形Id
        ''' </summary>
        ''' <param name="graphicId">图形的Id</param>
        ''' <returns></returns>
        Public Function GetPhysicalQuantity(ByVal graphicId As String) As PhysicalQuantity
            ' Answers only while custom grouping is on, and only after UpdateGraphicMapping has
            ' built the map; otherwise, or for an unknown graphic ID, it returns Nothing.
            If Not _sumByCustomGroup Then Return Nothing
            Dim data As PhysicalQuantity = Nothing
            dicPhysicalMapping?.TryGetValue(graphicId, data)
            Return data
        End Function
        ''' <summary>
        ''' 根据系统ID和构件实体属性ID获取实物量
        ''' </summary>
        ''' <param name="systemId">系统Id</param>
        ''' <param name="propertyId">属性Id</param>
        ''' <param name="isUserAdd">是否是用户添加</param>
        ''' <returns></returns>
        Public Function GetPhysicalQuantity(ByVal systemId As Integer, ByVal propertyId As Integer, ByVal isUserAdd As Boolean) As PhysicalQuantity
            ' isUserAdd picks which dictionary is searched, so the same system and property pair
            ' can resolve to different rows for the two kinds; a missing system or property key
            ' yields Nothing.
            If isUserAdd Then
                If dicUserPhysical.ContainsKey(systemId) Then
                    If dicUserPhysical(systemId).ContainsKey(propertyId) Then Return dicUserPhysical(systemId)(propertyId)
                End If
            Else
                If dicGraphicPhysical.ContainsKey(systemId) Then
                    If dicGraphicPhysical(systemId).ContainsKey(propertyId) Then Return dicGraphicPhysical(systemId)(propertyId)
                End If
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' 根据系统ID获取实物量数组
        ''' </summary>
        ''' <param name="systemId">系统Id</param>
        ''' <returns></returns>
        Public Function GetPhysicalQuantities(ByVal systemId As Integer) As PhysicalQuantity()
            Dim lisDatas As List(Of PhysicalQuantity) = New List(Of PhysicalQuantity)
            Dim lisSort As List(Of PhysicalQuantity)
            ' Graphic rows with no component quantity left are skipped, while user rows are always
            ' kept. The combined list is sorted with the rows' own default comparison, and each
            ' row is then followed by whatever its GetChildDatas returns, which gives a
            ' display-ordered array for one system.
            If dicGraphicPhysical.ContainsKey(systemId) Then
                For Each physicalData As KeyValuePair(Of Integer, PhysicalQuantity) In dicGraphicPhysical(systemId)
                    If physicalData.Value.SingleQuantityItem.Count > 0 Then
                        lisDatas.Add(physicalData.Value)
                    Else
                        Continue For
                    End If
                Next
            End If
            If dicUserPhysical.ContainsKey(systemId) Then
                For Each physicalData As KeyValuePair(Of Integer, PhysicalQuantity) In dicUserPhysical(systemId)
                    lisDatas.Add(physicalData.Value)
                Next
            End If
            lisDatas.Sort()
            lisSort = New List(Of PhysicalQuantity)
            For Each physical As PhysicalQuantity In lisDatas
                lisSort.Add(physical)
                For Each physicalChild As PhysicalQuantity In physical.GetChildDatas
                    lisSort.Add(physicalChild)
                Next
            Next
            Return lisSort.ToArray
        End Function
        ''' <summary>
        ''' 获取实物量数组
        ''' </summary>
        ''' <param name="componentType">构件类型</param>
        ''' <returns>无法获取返回一维的空数组</returns>
        Public Function GetGraphicPhysicalQuantities(ByVal componentType As AzBase3D.AzComponentType) As PhysicalQuantity()
            Dim lisDatas As List(Of PhysicalQuantity) = New List(Of PhysicalQuantity)
            ' Under custom grouping this returns an empty array rather than Nothing. Otherwise it
            ' collects graphic rows of the given component type across all systems, including rows
            ' that currently hold no quantity; user rows are never included.
            If _sumByCustomGroup Then Return lisDatas.ToArray
            For Each physicalData As KeyValuePair(Of Integer, Dictionary(Of Integer, PhysicalQuantity)) In dicGraphicPhysical
                If physicalData.Value.Count = 0 Then Continue For
                For Each physicalQuantity As KeyValuePair(Of Integer, PhysicalQuantity) In physicalData.Value
                    If physicalQuantity.Value.ComponentType = componentType Then lisDatas.Add(physicalQuantity.Value)
                Next
            Next
            Return lisDatas.ToArray
        End Function
        ''' <summary>
        ''' 插入实物量数据，若插入用户数据，则isUserAdd设置为true
        ''' </summary>
        ''' <param name="azSystem">系统</param>
        ''' <param name="componentData">构件，为Nothing则表示插入实物量直接创建一个新的构件实体</param>
        ''' <returns></returns>
        Public Function InsertPhysicalQuantity(ByVal azSystem As AzBase3D.BaseData.AzSystemBase, Optional ByVal componentData As AzBase3D.Component.AzComponent = Nothing) As PhysicalQuantity
            ' Without a component, a point component named through GetNextComponentName and typed
            ' from the target system is created. The result always goes through the user-add path:
            ' the row is registered in dicUserPhysical, or the existing row for the same property
            ' ID is returned, but it is not placed into Item here.
            If componentData Is Nothing Then
                componentData = New AzBase3D.Component.AzPointComponent
                componentData.Name = GetNextComponentName(azSystem, "未命名构件")
                componentData.SpecialityType = azSystem.SpecialityType
                componentData.SystemType = azSystem.SystemType
            End If
            Return InsertPhysicalQuantity(azSystem, componentData, True)
        End Function
        ''' <summary>
        ''' 插入实物量数据，若执行的添加用户数据操作，则isUserAdd设置为true
        ''' </summary>
        ''' <param name="curPhysical">当前实物量</param>
        ''' <param name="isBefore">目标插入实物量之前</param>
        ''' <param name="componentData">构件数据，该构件数据为空，则表示创建一个新的构件实体与实物量关联；</param>
        ''' <returns></returns>
        Public Function InsertPhysicalQuantity(ByVal curPhysical As PhysicalQuantity, ByVal isBefore As Boolean, Optional ByVal componentData As AzBase3D.Component.AzComponent = Nothing) As PhysicalQuantity
            ' Returns Nothing when curPhysical is not in Item. Specialty and system type are
            ' copied from the component behind curPhysical, overwriting those of a component
            ' passed in, so the new row matches its neighbour's classification.
            Dim curPhysicalIndex As Integer = _item.IndexOf(curPhysical)
            If curPhysicalIndex < 0 Then Return Nothing
            If componentData Is Nothing Then
                componentData = New AzBase3D.Component.AzPointComponent
                componentData.Name = GetNextComponentName(curPhysical.System, "未命名构件")
            End If
            Dim componentSourceData As AzBase3D.Component.AzComponent = _kindProject.GetComponentById(curPhysical.PropertyId)
            componentData.SpecialityType = componentSourceData.SpecialityType
            componentData.SystemType = componentSourceData.SystemType
            Return InsertPhysicalQuantity(curPhysical, componentData, True, isBefore)
        End Function
        ''' <summary>
        ''' 将剪切板数据值通过复制方式粘贴到指定的对象
        ''' </summary>
        ''' <param name="destData">目标对象，该值必须为实物量数据对象或专业工程系统对象，不能同时为Nothing(C#为null)</param>
        ''' <param name="copyGraphic">是否为复制图形（与剪切板的isCopy值相反）；注意：如果复制模型图形，destData必须是数据对象、同一个文档专业工程项目对象</param>
        ''' <returns>粘贴成功的数据</returns>
        Public Function PasteClipboardDataByCopy(ByVal destData As Object, ByVal copyGraphic As Boolean, Optional ByVal isCut As Boolean = False, Optional ByVal copySystem As Boolean = False) As PhysicalQuantity()
            ' Refused unless CanPaste holds, and, unless isCut is True, unless the clipboard holds
            ' a copy. A row target must be a component row of this same item, and a system target
            ' must be this project's own instance of that system; any other kind of target throws
            ' ArgumentException.
            If Not CanPaste() Then Return Nothing
            If Not isCut AndAlso Not clipboardData.Key Then Return Nothing
            Dim azSystem As AzBase3D.BaseData.AzSystemBase = Nothing
            Dim parentDatas As TreeData
            If TypeOf destData Is PhysicalQuantity Then
                Dim destPhysicalData As PhysicalQuantity = DirectCast(destData, PhysicalQuantity)
                If Not destPhysicalData.IsComponentData Then Return Nothing
                If Not destPhysicalData.QuantityItem.Equals(Me) Then Return Nothing
                ' Walks up while the parent is a component row, so pasting onto a child row
                ' targets its topmost component row; it stops at the first system or group node.
                Do While destPhysicalData.Parent IsNot Nothing
                    Dim parentPhysical As PhysicalQuantity = TryCast(destPhysicalData.Parent, PhysicalQuantity)
                    If parentPhysical IsNot Nothing AndAlso parentPhysical.IsComponentData Then
                        destPhysicalData = parentPhysical
                    Else
                        Exit Do
                    End If
                Loop
                copySystem = False
                azSystem = destPhysicalData.System
            ElseIf TypeOf destData Is AzBase3D.BaseData.AzSystemBase Then
                azSystem = DirectCast(destData, AzBase3D.BaseData.AzSystemBase)
                If Not _kindProject.GetSystemById(azSystem.ID).Equals(azSystem) Then Return Nothing
                copySystem = True
            Else
                Throw New ArgumentException("方法参数""destData""必须为安装实物量数据对象或安装工程系统对象！")
            End If
            ' The system's first parent data is used as the parent when it has one; otherwise the
            ' system itself is used.
            If azSystem.GetParentDatas.Count > 0 Then
                parentDatas = azSystem.GetParentDatas()(0)
            Else
                parentDatas = azSystem
            End If
            Dim dicSystems As Dictionary(Of AzBase3D.BaseData.AzSystemBase, AzBase3D.BaseData.AzSystemBase) = New Dictionary(Of AzBase3D.BaseData.AzSystemBase, AzBase3D.BaseData.AzSystemBase)
            Dim lisPasteSuccess As List(Of PhysicalQuantity) = New List(Of PhysicalQuantity)
            Dim compCount As Integer = 0
            Return Nothing
        End Function

        ''' <summary>
        ''' 将剪切板数据值通过瞬间移动方式粘贴到指定的对象
        ''' </summary>
        ''' <param name="destData">目标对象，该值必须为实物量数据对象或专业工程系统对象，不能同时为Nothing(C#为null)</param>
        ''' <returns>粘贴成功的数据</returns>
        Public Function PasteClipboardDataByCut(ByVal destData As Object) As PhysicalQuantity()
            ' Only a cut clipboard (Key False) is accepted here. The target is resolved as in the
            ' copy paste: a component row is climbed to its topmost component row and leaves
            ' reclassify False, while a system target sets it True.
            If Not CanPaste() Then Return Nothing
            If clipboardData.Key Then Return Nothing
            Dim azSystem As AzBase3D.BaseData.AzSystemBase = Nothing
            Dim reclassify As Boolean
            If TypeOf destData Is PhysicalQuantity Then
                Dim destPhysicalData As PhysicalQuantity = DirectCast(destData, PhysicalQuantity)
                If Not destPhysicalData.IsComponentData Then Return Nothing
                If Not destPhysicalData.QuantityItem.Equals(Me) Then Return Nothing
                Do While destPhysicalData.Parent IsNot Nothing
                    Dim parentPhysical As PhysicalQuantity = TryCast(destPhysicalData.Parent, PhysicalQuantity)
                    If parentPhysical IsNot Nothing AndAlso parentPhysical.IsComponentData Then
                        destPhysicalData = parentPhysical
                    Else
                        Exit Do
                    End If
                Loop
                reclassify = False
                azSystem = destPhysicalData.System
            ElseIf TypeOf destData Is AzBase3D.BaseData.AzSystemBase Then
                azSystem = DirectCast(destData, AzBase3D.BaseData.AzSystemBase)
                If Not _kindProject.GetSystemById(azSystem.ID).Equals(azSystem) Then Return Nothing
                reclassify = True
            Else
                Throw New ArgumentException("方法参数""destData""必须为安装实物量数据对象或安装工程系统对象！")
            End If
            Dim checkedClipboardDataHashSet As Boolean = False
            Dim lisPasteSuccess As List(Of PhysicalQuantity) = New List(Of PhysicalQuantity)
            Dim compCount As Integer = 0
            For Each clipboardItem As PhysicalQuantity In clipboardData.Value
                ' Each clipboard row must pass CanCopy in graphic mode: same document, matching
                ' specialty unless it is a general component, and a target system that is not the
                ' very system instance the row already belongs to.
                If Not CanCopy(azSystem, clipboardItem, copyGraphic:=True) Then Continue For
                Dim componentData As AzBase3D.Component.AzComponent = _kindProject.SingleProject.ProjectDocument.GetComponentById(clipboardItem.PropertyId)
                Dim physicalInfo As PhysicalQuantity = Nothing
                If Not physicalInfo.IsUserAdd OrElse Not checkedClipboardDataHashSet Then
                    Dim physicalDatas As List(Of TreeData) = physicalInfo.GetAllDatas(True)
                    For Each physicalData As PhysicalQuantity In physicalDatas
                        lisPasteSuccess.Add(physicalData)
                    Next
                End If
                ' Once something has been collected for pasting, a source row that is user-added
                ' or has no component quantity is removed from its own item as a cut, which keeps
                ' its graphic-to-quantity links.
                If (clipboardItem.IsUserAdd OrElse clipboardItem.SingleQuantityItem.Count = 0) AndAlso lisPasteSuccess.Count > 0 Then
                    clipboardItem.QuantityItem.RemovePhysicalQuantity(clipboardItem, True)
                End If
                If ComponentMethod.GetComponentGroupByType(componentData.ComponentType) = AzComponentGroup.通用构件 AndAlso componentData.SystemType <> azSystem.SystemType Then
                    Dim newData As AzBase3D.Component.AzComponent = componentData.DeepClone
                    newData.SystemType = azSystem.SystemType
                    physicalInfo.UpdataComponentProperty(newData, False)
                End If
            Next
            ' The clipboard is emptied after every cut paste, even when nothing was pasted, so the
            ' same cut can never be pasted twice.
            ClearClipboardData()
            If lisPasteSuccess.Count > 0 Then Return lisPasteSuccess.ToArray
            Return Nothing
        End Function
        ''' <summary>
        ''' 删除实物量数据
        ''' </summary>
        ''' <param name="physicalQuantity">实物量数据</param>
        ''' <param name="isCut">是否是剪切操作</param>
        ''' <param name="isRealTime">是否实时刷新，即不使用剪切板</param>
        Public Sub RemovePhysicalQuantity(ByVal physicalQuantity As PhysicalQuantity, Optional ByVal isCut As Boolean = False, Optional ByVal isRealTime As Boolean = False)
            ' Child rows cannot be removed on their own and throw. A top row is removed together
            ' with every row GetAllDatas(True) returns for it; non-component rows among them are
            ' only detached and taken out of Item.
            If physicalQuantity.IsChildPhysical Then Throw New Exception("给定的实物量数据不允许执行删除操作！")
            Dim datas As List(Of TreeData) = physicalQuantity.GetAllDatas(True)
            Dim removePhysical As PhysicalQuantity = Nothing
            Dim referDic As Dictionary(Of Integer, PhysicalQuantity) = Nothing

            For Each physicalItem As PhysicalQuantity In datas
                If Not physicalItem.IsComponentData Then
                ElseIf physicalItem.IsUserAdd Then
                    Dim systemId As Integer = physicalItem.System.ID
                    If dicUserPhysical.ContainsKey(systemId) Then
                        dicUserPhysical(systemId).Remove(physicalItem.PropertyId)
                        If dicUserPhysical(systemId).Count = 0 Then
                            dicUserPhysical.Remove(systemId)
                        End If
                    End If
                Else
                    If Not isCut Then
                        ' 剪切操作不能删除属性图形与构件量的对应关系，因为粘贴可能要使用这个数据
                        For Each rowCount As ComponentsPartsModel In physicalItem.SingleQuantityItem
                            dicComponentQuantity.Remove(rowCount.GraphicId)
                        Next
                    End If
                    Dim systemId As Integer = physicalItem.System.ID
                    ' The stored row must be this exact instance; if another row already sits
                    ' under the same system and property key, that newer row and its dictionary
                    ' entry are kept.
                    If dicGraphicPhysical.TryGetValue(systemId, referDic) AndAlso referDic.TryGetValue(physicalItem.PropertyId, removePhysical) AndAlso physicalItem.Equals(removePhysical) Then
                        referDic.Remove(physicalItem.PropertyId)
                        If referDic.Count = 0 Then
                            dicGraphicPhysical.Remove(systemId)
                        End If
                    End If
                End If
                ' Every row, whatever its kind, is detached from its parent and taken out of Item.
                ' With isRealTime, the whole project then refreshes its physical data with no row
                ' limit (-1).
                physicalItem.Remove(False)
                _item.Remove(physicalItem)
            Next
            If isRealTime Then _kindProject.RefreshData(ReportDataType.Physical, True, -1)
        End Sub
        ''' <summary>
        ''' 设置剪切板值
        ''' </summary>
        ''' <param name="physicalDatas">实物量数组</param>
        ''' <returns></returns>
        Public Function SetClipboardData(ByVal physicalDatas As IEnumerable(Of PhysicalQuantity), ByVal isCopy As Boolean) As Boolean
            If physicalDatas Is Nothing OrElse physicalDatas.Count = 0 Then Return False
            Dim hashDatas As HashSet(Of Integer) = New HashSet(Of Integer)
            Dim copyDatas As List(Of PhysicalQuantity) = New List(Of PhysicalQuantity)
            For Each physicalData As PhysicalQuantity In physicalDatas
                ' Non-component rows are ignored, and IDs already taken are skipped so nothing is
                ' copied twice.
                If Not physicalData.IsComponentData OrElse hashDatas.Contains(physicalData.ID) Then Continue For
                ' A child whose parent is already taken is skipped. A parent taken after its child
                ' removes that child again from copyDatas. Example: selecting child C and then its
                ' parent P keeps only P, and selecting P first lets C be skipped by its ID, so
                ' both orders end with just P.
                If physicalData.IsChildPhysical Then
                    If hashDatas.Contains(physicalData.ParentID) Then Continue For
                    copyDatas.Add(physicalData)
                    hashDatas.Add(physicalData.ID)
                Else
                    copyDatas.Add(physicalData)
                    hashDatas.Add(physicalData.ID)
                    For Each physicalChildData As PhysicalQuantity In physicalData.ChildDatas
                        If hashDatas.Contains(physicalChildData.ID) Then
                            copyDatas.Remove(physicalChildData)
                        Else
                            hashDatas.Add(physicalChildData.ID)
                        End If
                    Next
                End If
            Next
            If copyDatas.Count = 0 Then Return False
            ' Besides the in-process clipboardData, the rows are serialized under a CopyData
            ' element tagged with the specialty category and placed on the Windows Forms clipboard
            ' under a custom format name; that clipboard call needs an STA thread.
            Dim rootElement As XElement = New XElement("CopyData")
            rootElement.SetAttributeValue("Type", "RaldaZa.Azsl.PhysicalData")
            rootElement.SetAttributeValue("SpecialityCategory", _kindProject.SpecialityCategory)
            For Each physicalData As PhysicalQuantity In copyDatas
                rootElement.Add(physicalData.SerializeToXmlNode)
            Next
            Clipboard.SetData("RaldaZa.Azsl.PhysicalData", rootElement.ToString)
            clipboardData = New KeyValuePairEx(Of Boolean, PhysicalQuantity())(isCopy, copyDatas.ToArray)
            Return True
        End Function
        Public Overrides Function ToString() As String
            Return "Count=" & _item.Count.ToString
        End Function

        Friend Sub New(ByVal kindProject As KindProjectBase)
            ' Friend, so only code in this assembly creates the item, always bound to one
            ' non-Nothing specialty project.
            If kindProject Is Nothing Then Throw New Exception("构造函数参数""kindProject""不能为Nothing(C#为null)！")
            _kindProject = kindProject
        End Sub
        ''' <summary>
        ''' 判断图形Id是否为运行图形
        ''' </summary>
        ''' <param name="graphicId">图形Id</param>
        ''' <returns></returns>
        Friend Function IsVertGxGraphic(ByVal graphicId As String) As Boolean
            Return dicVertGxConnectComponent.ContainsKey(graphicId)
        End Function
        ''' <summary>
        ''' 与当前运行图形连接的构件实体的属性ID，这是一个双向连接，一个连接只能返回一个构件实体
        ''' </summary>
        ''' <param name="graphicId"></param>
        ''' <param name="componentData">对应的构件数据</param>
        ''' <returns></returns>
        Friend Function GetVertGxConnectComponent(ByVal graphicId As String, ByRef componentData As AzBase3D.Component.AzComponent) As Boolean
            Dim propertyId As Integer = 0
            ' On a hit, componentData is set from the project by the linked property ID and True
            ' is returned; on a miss, componentData is left as it was and False is returned.
            If dicVertGxConnectComponent.TryGetValue(graphicId, propertyId) Then
                componentData = _kindProject.GetComponentById(propertyId)
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' 处理工程文档图形属性改变时发生的实时数据刷新
        ''' 对于属性工程量来说需要分类统计数据
        ''' </summary>
        ''' <param name="e"></param>
        Friend Sub HandlePhysicalQuantityPropertyChanged(ByVal e As PhysicalQuantityPropertyChangedEventArgs)
            ' Moves a row from OldPropertyId to its new PropertyId within the same system, and the
            ' system's inner dictionary must already exist or the indexer throws. For user rows,
            ' when a row already sits at the new key, the incoming formula is appended with "+";
            ' for example, formulas "2*3" and "4" give "2*3+4". Otherwise the incoming row takes
            ' the key.
            If e.QuantityData.IsUserAdd Then
                If dicUserPhysical(e.QuantityData.System.ID).ContainsKey(e.QuantityData.PropertyId) Then
                    Dim exitPhysical As PhysicalQuantity = dicUserPhysical(e.QuantityData.System.ID)(e.QuantityData.PropertyId)
                    If Not String.IsNullOrEmpty(e.QuantityData.Formula) Then
                        If String.IsNullOrEmpty(exitPhysical.Formula) Then
                            exitPhysical.Formula = e.QuantityData.Formula
                        Else
                            exitPhysical.Formula &= "+" & e.QuantityData.Formula
                        End If
                    End If
                Else
                    dicUserPhysical(e.QuantityData.System.ID).Add(e.QuantityData.PropertyId, e.QuantityData)
                End If
                ' The old key is removed only after the new key has been settled.
                dicUserPhysical(e.QuantityData.System.ID).Remove(e.OldPropertyId)
            Else
                ' For graphic rows, an existing row at the new key absorbs every component
                ' quantity of the incoming row and recomputes; otherwise the incoming row takes
                ' the key as it is.
                If dicGraphicPhysical(e.QuantityData.System.ID).ContainsKey(e.QuantityData.PropertyId) Then
                    Dim physicalData As PhysicalQuantity = dicGraphicPhysical(e.QuantityData.System.ID)(e.QuantityData.PropertyId)
                    For Each compPartsData As ComponentsPartsModel In e.QuantityData.SingleQuantityItem
                        physicalData.AddQuantity(compPartsData)
                    Next
                    physicalData.RefreshData()
                Else
                    dicGraphicPhysical(e.QuantityData.System.ID).Add(e.QuantityData.PropertyId, e.QuantityData)
                End If
                dicGraphicPhysical(e.QuantityData.System.ID).Remove(e.OldPropertyId)
            End If
            RaiseEvent PhysicalQuantityPropertyChanged(Me, e)

        End Sub
        ''' <summary>
        ''' 判断是否存在单个构件数量，一般用来点击属性图元选项卡中判断要不要重新所有生成实物量数据
        ''' </summary>
        ''' <returns></returns>
        Friend Function IsExistQuantity() As Boolean
            ' True as soon as one graphic has any recorded computational item.
            Return dicComponentQuantity.Count > 0
        End Function
        ''' <summary>
        ''' 刷新实物量数据
        ''' </summary>
        Friend Sub RefreshData(ByVal clearUnUseData As Boolean, ByVal limitRowCount As Integer)
            ' The limit and the clear flag are stored so later refreshes triggered by
            ' SumByCustomGroup reuse them. The custom path runs only when grouping is on and at
            ' least one level exists; every other case falls back to the system hierarchy.
            Me.limitRowCount = limitRowCount
            _isClearUnUseData = clearUnUseData
            If SumByCustomGroup AndAlso _groupLevel IsNot Nothing AndAlso _groupLevel.Count > 0 Then
                RefreshByCustomLevel()
            Else
                RefreshBySystem()
            End If
            _neverRefreshed = False
        End Sub
        Friend Sub RemovePhysicalData(ByVal lisSelectSystem As List(Of AzBase3D.BaseData.AzSystemBase))
            ' clipboardData must not be Nothing here. Clipboard rows whose system is not among the
            ' selected systems are removed from their own item as a cut; for graphic rows, the
            ' document is then told to delete their graphics. The clipboard is emptied at the end
            ' in every case.
            For Each physicalData As PhysicalQuantity In clipboardData.Value
                If lisSelectSystem.Contains(physicalData.System) Then Continue For
                physicalData.QuantityItem.RemovePhysicalQuantity(physicalData, True)
                If Not physicalData.IsUserAdd Then
                    Dim ids() As Integer = physicalData.SingleQuantityItem.Select(Function(componentQuantity) componentQuantity.GraphicId).ToArray
                    Dim e As GraphicIdsEventArgs = New GraphicIdsEventArgs(ids)
                    KindProject.SingleProject.ProjectDocument.NotifyDeleteGraphic(e)
                End If
            Next
            ClearClipboardData()
        End Sub
        ''' <summary>
        ''' 移除构件数据
        ''' </summary>
        ''' <param name="graphicId">图形唯一编号</param>
        ''' <param name="computationalItem">计算项目名称</param>
        ''' <param name="refresh">是否是实时刷新</param>
        ''' <returns></returns>
        Friend Function RemoveComponentQuantity(ByVal graphicId As String, ByVal computationalItem As AzBase3D.ComputationalItemType, ByVal refresh As Boolean) As Boolean
            ' Returns False when nothing is recorded for this graphic and computational item.
            ' Every later path returns True, including the two lookups the code marks as never
            ' expected to fail.
            Dim componentQuantity As ComponentsPartsModel = GetDicComponentQuantityByPhysical(graphicId, computationalItem)
            If componentQuantity Is Nothing Then Return False
            Dim dicOut2 As Dictionary(Of Integer, PhysicalQuantity) = Nothing
            ' This removes only the computational item asked for; the graphic's entry goes once it
            ' holds no item.
            Dim dicItems As Dictionary(Of ComputationalItemType, ComponentsPartsModel) = dicComponentQuantity(graphicId)
            dicItems.Remove(computationalItem)
            If dicItems.Count = 0 Then dicComponentQuantity.Remove(graphicId)
            If Not dicGraphicPhysical.TryGetValue(componentQuantity.SystemId, dicOut2) Then Return True ' 这种情况不应该发生
            Dim singlePhysicalData As PhysicalQuantity = Nothing
            If Not dicOut2.TryGetValue(componentQuantity.PropertyId, singlePhysicalData) Then Return True ' 这种情况不应该发生
            ' The quantity leaves its row, and the VertGx link of the graphic is dropped whenever
            ' any of its items is removed. A row left with no quantity is deleted from its system
            ' dictionary (Delete), and an emptied system entry goes with it; otherwise the change
            ' is RemoveCount.
            singlePhysicalData.RemoveQuantity(componentQuantity)
            dicVertGxConnectComponent.Remove(graphicId)
            Dim e As PhysicalQuantityChangedEventArgs
            If singlePhysicalData.SingleQuantityItem.Count = 0 Then
                dicOut2.Remove(componentQuantity.PropertyId)
                e = New PhysicalQuantityChangedEventArgs(singlePhysicalData, AzEnum.PhysicalQuantityChangedType.Delete)
                If dicOut2.Count = 0 Then dicGraphicPhysical.Remove(componentQuantity.SystemId)
            Else
                e = New PhysicalQuantityChangedEventArgs(singlePhysicalData, AzEnum.PhysicalQuantityChangedType.RemoveCount)
            End If
            ' Without refresh, the row keeps stale totals and no event is raised, as in
            ' AddComponentQuantity.
            If refresh Then
                singlePhysicalData.RefreshData()
                _kindProject.SingleProject.ProjectDocument.OnPhysicalQuantityChanged(e)
            End If
            Return True
        End Function
        ''' <summary>
        ''' 将实物量数据数据写入工作表
        ''' </summary>
        ''' <param name="workSheet"></param>
        ''' <param name="exportArgs"></param>
        Friend Sub WriteToExcel(ByVal workSheet As DevExpress.Spreadsheet.Worksheet, ByVal exportArgs As ExportExcelArgs)
            ' Ten font colours for parent rows, chosen by the row's Level 0 to 9; deeper levels
            ' fall back to Chocolate in the private overload. Writing starts at row index 2.
            Dim systemColor As Dictionary(Of Integer, Color) = New Dictionary(Of Integer, Color)(7)
            systemColor.Add(0, Color.FromArgb(178, 34, 34))
            systemColor.Add(1, Color.FromArgb(24, 116, 205))
            systemColor.Add(2, Color.FromArgb(238, 118, 0))
            systemColor.Add(3, Color.FromArgb(180, 82, 205))
            systemColor.Add(4, Color.FromArgb(119, 180, 48))
            systemColor.Add(5, Color.FromArgb(255, 197, 41))
            systemColor.Add(6, Color.FromArgb(68, 84, 106))
            systemColor.Add(7, Color.FromArgb(64, 224, 208))
            systemColor.Add(8, Color.FromArgb(65, 105, 225))
            systemColor.Add(9, Color.FromArgb(128, 0, 128))
            Dim rowIndex As Integer = 2
            For Each physicalData As PhysicalQuantity In Item
                ' Rows whose ParentID is greater than 1 are skipped here; they are written only
                ' when the recursive overload walks ChildDatas from an ancestor that was written.
                If physicalData.ParentID > 1 Then Continue For
                WriteToExcel(workSheet, physicalData, rowIndex, systemColor, exportArgs)
            Next
        End Sub

#Region "私有方法(Sub,Function,Property)"

        ''' <summary>
        ''' 判断是否可以复制
        ''' </summary>
        ''' <param name="azSystem">系统</param>
        ''' <param name="sourcePhysical">源实物量数据</param>
        ''' <param name="copyGraphic">是否为复制图形</param>
        ''' <returns></returns>
        Private Function CanCopy(ByVal azSystem As AzBase3D.BaseData.AzSystemBase, ByVal sourcePhysical As PhysicalQuantity, ByVal copyGraphic As Boolean) As Boolean
            ' 如果是复制图形，必须同一个文档的数据对象、动力或电气工程项目对象;
            ' 如果不是复制图形，可以不同的文档的数据对象、动力或电气工程项目对象;
            If Not sourcePhysical.QuantityItem._kindProject.SingleProject.ProjectDocument.Equals(_kindProject.SingleProject.ProjectDocument) Then
                ' A source from another project document is refused in both modes.
                Return False
            End If
            ' A general component (通用构件) may cross specialty categories; any other component type
            ' needs matching categories.
            If ComponentMethod.GetComponentGroupByType(sourcePhysical.ComponentType) <> AzComponentGroup.通用构件 Then
                If sourcePhysical.QuantityItem._kindProject.SpecialityCategory <> _kindProject.SpecialityCategory Then Return False
            End If
            ' When copying graphics, the target must be a different system instance from the
            ' source row's system. Otherwise the only bar is an existing user row in the target
            ' system with the same property ID.
            If copyGraphic Then
                Return Not ReferenceEquals(azSystem, sourcePhysical.System)
            Else
                If dicUserPhysical.ContainsKey(azSystem.ID) Then
                    If dicUserPhysical(azSystem.ID).ContainsKey(sourcePhysical.PropertyId) Then Return False
                End If
                Return True
            End If
        End Function

        Private Sub GreatedNewSystem(ByVal sourcePhysical As PhysicalQuantity, ByVal rootSystem As TreeData, ByRef ParentSystems As List(Of AzBase3D.BaseData.AzSystemBase), ByRef dicSystemNode As Dictionary(Of AzBase3D.BaseData.AzSystemBase, AzBase3D.BaseData.AzSystemBase))

            ' Maps each system of the ParentSystems chain to a counterpart, reusing counterparts
            ' already recorded in dicSystemNode and rewriting the list in place. The first entry,
            ' when new, becomes a new system added to SystemManager and inserted next to the
            ' source's top parent system. Each later entry is added as a child, by name, of the
            ' previous counterpart.
            If Not dicSystemNode.ContainsKey(ParentSystems.Item(0)) Then
                Dim parentSystem As AzBase3D.BaseData.AzSystemBase = ParentSystems(0)
                ParentSystems(0) = New AzBase3D.BaseData.AzSystemBase(KindProject.SystemManager, ParentSystems(0).Name, 0)
                KindProject.SystemManager.AddChildData(ParentSystems(0))
                rootSystem.Parent.InsertChildData(ParentSystems(0), sourcePhysical.System.GetParentSystems()(0), False)
                dicSystemNode.Add(parentSystem, ParentSystems(0))
            Else
                ParentSystems(0) = dicSystemNode(ParentSystems(0))
            End If
            For i As Integer = 1 To ParentSystems.Count - 1
                If Not dicSystemNode.ContainsKey(ParentSystems.Item(i)) Then
                    Dim parentSystem As AzBase3D.BaseData.AzSystemBase = ParentSystems(i)
                    ParentSystems(i) = ParentSystems(i - 1).AddChildData(ParentSystems(i).Name)
                    dicSystemNode.Add(parentSystem, ParentSystems(i))
                Else
                    ParentSystems(i) = dicSystemNode(ParentSystems(i))
                End If
            Next
        End Sub

        Private Function GetNextComponentName(ByVal azSystem As AzBase3D.BaseData.AzSystemBase, ByVal baseName As String) As String
            ' Collects the names of the user rows in this system, then counts up from 1 until
            ' "未命名构件" followed by the number is not among them, and returns baseName followed by
            ' that number. Example: with 未命名构件1 and 未命名构件3 taken, the number is 2, which fills the
            ' gap rather than going past the highest.
            Dim dicTempComponents As Dictionary(Of String, PhysicalQuantity) = New Dictionary(Of String, PhysicalQuantity)
            If dicUserPhysical.ContainsKey(azSystem.ID) Then
                For Each physicalItem As KeyValuePair(Of Integer, PhysicalQuantity) In dicUserPhysical(azSystem.ID)
                    If dicTempComponents.ContainsKey(physicalItem.Value.Name) Then Continue For
                    dicTempComponents.Add(physicalItem.Value.Name, physicalItem.Value)
                Next
            End If
            Dim forInt As Integer = 1
            Do While dicTempComponents.ContainsKey("未命名构件" & forInt.ToString)
                forInt += 1
            Loop
            Return baseName & forInt.ToString
        End Function

#End Region

#Region "IListSource的成员"

        ''' <summary>
        ''' Tells binding that GetList returns a collection of lists; GetList hands out the live
        ''' Item list itself.
        ''' </summary>
        Public ReadOnly Property ContainsListCollection As Boolean Implements IListSource.ContainsListCollection
            Get
                Return True
            End Get
        End Property

        Private Function System_ComponentModel_IListSource_GetList() As System.Collections.IList Implements IListSource.GetList
            Return Item
        End Function
        Private Function InsertPhysicalQuantity(ByVal azSystem As AzBase3D.BaseData.AzSystemBase, ByVal componentData As AzBase3D.Component.AzComponent, ByVal isUserAdd As Boolean, Optional ByRef isExist As Boolean = False) As PhysicalQuantity
            ' isExist is always reset first. The component's properties are registered in the
            ' document through AddComponentProperty, and the property ID it returns is the key.
            isExist = False
            Dim dicSubPhysicals As Dictionary(Of Integer, PhysicalQuantity) = Nothing
            Dim convertComponentProperty As Dictionary(Of String, String) = componentData.GetComponentProperty()
            Dim propertyId As Integer = _kindProject.SingleProject.ProjectDocument.AddComponentProperty(convertComponentProperty, 0)
            ' If the chosen dictionary already holds a row for this system and property ID, that
            ' row is returned with isExist True. Otherwise a new row is created and registered,
            ' but it is attached to no tree and not placed into Item; the callers do that.
            If isUserAdd Then
                If dicUserPhysical.TryGetValue(azSystem.ID, dicSubPhysicals) Then
                    isExist = dicSubPhysicals.ContainsKey(propertyId)
                    If isExist Then Return dicSubPhysicals(propertyId)
                Else
                    dicSubPhysicals = New Dictionary(Of Integer, PhysicalQuantity)
                    dicUserPhysical.Add(azSystem.ID, dicSubPhysicals)
                End If
            Else
                If dicGraphicPhysical.TryGetValue(azSystem.ID, dicSubPhysicals) Then
                    isExist = dicSubPhysicals.ContainsKey(propertyId)
                    If isExist Then Return dicSubPhysicals(propertyId)
                Else
                    dicSubPhysicals = New Dictionary(Of Integer, PhysicalQuantity)
                    dicGraphicPhysical.Add(azSystem.ID, dicSubPhysicals)
                End If
            End If
            Dim pysicalData As PhysicalQuantity = Nothing
            If _kindProject.SpecialityCategory = AzSpecialityCategory.电气工程 Then
                pysicalData = New ElectricPhysicalQuantity(Me, azSystem, propertyId, isUserAdd, True)
            Else
                pysicalData = New PhysicalQuantity(Me, azSystem, propertyId, isUserAdd)
            End If
            dicSubPhysicals.Add(pysicalData.PropertyId, pysicalData)
            Return pysicalData
        End Function
        ''' <summary>
        ''' 插入实物量数据，若执行的添加用户数据操作，则isUserAdd设置为true
        ''' </summary>
        ''' <param name="curPhysical">当前实物量</param>
        ''' <param name="componentData">构件数据</param>
        ''' <param name="insertBefore">目标插入实物量之前</param>
        ''' <returns></returns>
        Private Function InsertPhysicalQuantity(ByVal curPhysical As PhysicalQuantity, ByVal componentData As AzBase3D.Component.AzComponent, ByVal isUserAdd As Boolean, ByVal insertBefore As Boolean, Optional ByRef isExist As Boolean = False) As PhysicalQuantity
            ' Climbs from a child row to its nearest non-child ancestor, so insertion always
            ' happens at row level, and gives up with Nothing when that row is not in Item.
            Do While curPhysical.IsChildPhysical
                curPhysical = curPhysical.Parent
            Loop
            Dim curPhysicalIndex As Integer = _item.IndexOf(curPhysical)
            If curPhysicalIndex < 0 Then Return Nothing
            Dim azSystem As AzBase3D.BaseData.AzSystemBase = curPhysical.System
            Dim newPhysical As PhysicalQuantity = InsertPhysicalQuantity(azSystem, componentData, isUserAdd)
            ' A row already in Item, for example the same component inserted twice, is returned as
            ' it is without being moved.
            isExist = _item.Contains(newPhysical)
            If isExist Then Return newPhysical
            Dim rootData As TreeData
            ' The new row joins curPhysical's parent, and temporary IDs are then reassigned from
            ' the very top of the tree so the new node gets an ID in sequence.
            curPhysical.Parent.AddChildData(newPhysical, True)
            rootData = curPhysical.Parent
            Do While rootData.Parent IsNot Nothing
                rootData = rootData.Parent
            Loop
            rootData.AllocateTempID(False)
            ' Placement in Item is either at curPhysical's index, pushing it down, or directly
            ' after curPhysical.
            If insertBefore Then
                _item.Insert(curPhysicalIndex, newPhysical)
            Else
                If curPhysicalIndex = _item.Count - 1 Then
                    _item.Add(newPhysical)
                Else
                    _item.Insert(curPhysicalIndex + 1, newPhysical)
                End If
            End If
            If newPhysical.ChildDatas.Count > 0 Then '新插入的图元节点如果存在子项，才能添加数据
                ' The new row's children follow it one by one; for example, a new row at index 4
                ' with two children puts them at 5 and 6, or appends them when the row is last.
                curPhysicalIndex = _item.IndexOf(newPhysical)
                Dim newChildNodes As TreeData() = newPhysical.GetChildDatas
                If curPhysicalIndex = _item.Count - 1 Then
                    _item.AddRange(newChildNodes)
                Else
                    For Each childNode As TreeData In newChildNodes
                        curPhysicalIndex += 1
                        _item.Insert(curPhysicalIndex, childNode)
                    Next
                End If
            End If
            Return newPhysical
        End Function
        ''' <summary>
        ''' 将实物量数据写入到工作表
        ''' </summary>
        ''' <param name="workSheet">工作表</param>
        ''' <param name="physicalData">实物量数据</param>
        ''' <param name="rowIndex"></param>
        ''' <param name="dicSystemColor"></param>
        ''' <param name="exportArgs"></param>
        Private Sub WriteToExcel(ByRef workSheet As DevExpress.Spreadsheet.Worksheet, ByVal physicalData As PhysicalQuantity, ByRef rowIndex As Integer, ByRef dicSystemColor As Dictionary(Of Integer, Color), ByVal exportArgs As ExportExcelArgs)
            ' ori_rowIndex is the row of this record's own first line, used afterwards for styling
            ' and outline grouping. Component rows fill fourteen columns (0 to 13) for electrical
            ' rows and eight (0 to 7) otherwise; any other row writes only its Name in column 0.
            Dim ori_rowIndex As Integer = rowIndex
            Dim rowDatas(13) As String
            Dim i As Integer
            If physicalData.IsComponentData Then
                rowDatas(1) = physicalData.GetDisplayName
                If TypeOf physicalData Is ElectricPhysicalQuantity Then
                    Dim elecPhysicalData As ElectricPhysicalQuantity = CType(physicalData, ElectricPhysicalQuantity)
                    ' Electrical layout: name 1, wiring model 2, wiring count 3, formula 4,
                    ' subtotal 5, multiple 6, total 7, reserve graphic 8, reserve user 9, factor
                    ' 10, wiring quantity 11, unit 12, remark 13. Subtotal and total appear only
                    ' when Subtotal is above 0.
                    rowDatas(2) = elecPhysicalData.WiringModel
                    rowDatas(4) = elecPhysicalData.Formula
                    workSheet.Cells(rowIndex, 4).Style.Alignment.Indent = 0
                    If elecPhysicalData.Subtotal > 0 Then
                        rowDatas(5) = elecPhysicalData.Subtotal.ToString
                        rowDatas(7) = elecPhysicalData.Total.ToString
                    End If
                    rowDatas(6) = elecPhysicalData.Multiple
                    ' Wiring count, factor and wiring quantity are written only for rows with a
                    ' wiring model, and only when they differ from their empty defaults (a count
                    ' or quantity of 0, or a factor of 1). Column 9 ends up as ReserveUser in
                    ' every case, since it is assigned again after this block.
                    If Not String.IsNullOrEmpty(elecPhysicalData.WiringModel) Then
                        If elecPhysicalData.WiringCount > 0 Then rowDatas(3) = elecPhysicalData.WiringCount.ToString
                        If elecPhysicalData.ReserveUser.Length > 0 Then rowDatas(9) = elecPhysicalData.ReserveUser
                        If elecPhysicalData.Factor <> 1 Then rowDatas(10) = elecPhysicalData.Factor.ToString
                        If elecPhysicalData.WiringQuantity > 0 Then rowDatas(11) = elecPhysicalData.WiringQuantity.ToString
                    End If
                    rowDatas(8) = elecPhysicalData.ReserveGraphic
                    rowDatas(9) = elecPhysicalData.ReserveUser
                    rowDatas(12) = elecPhysicalData.Unit
                    rowDatas(13) = elecPhysicalData.Remark
                    For i = 0 To 13
                        If i = 4 OrElse i = 0 Then
                            workSheet.Cells(rowIndex, i).Alignment.Vertical = DevExpress.Spreadsheet.SpreadsheetVerticalAlignment.Center
                            workSheet.Cells(rowIndex, i).Alignment.Horizontal = DevExpress.Spreadsheet.SpreadsheetHorizontalAlignment.Left
                        Else
                            workSheet.Cells(rowIndex, i).Alignment.Vertical = DevExpress.Spreadsheet.SpreadsheetVerticalAlignment.Center
                            workSheet.Cells(rowIndex, i).Alignment.Horizontal = DevExpress.Spreadsheet.SpreadsheetHorizontalAlignment.Center
                        End If
                        Dim borders As DevExpress.Spreadsheet.Borders = workSheet.Cells(rowIndex, i).Borders
                        borders.BottomBorder.Color = exportArgs.BorderColor
                        borders.LeftBorder.Color = exportArgs.BorderColor
                        borders.RightBorder.Color = exportArgs.BorderColor
                        borders.TopBorder.Color = exportArgs.BorderColor
                    Next
                Else
                    ' Non-electrical layout: name 1, formula 2, subtotal 3, multiple 4, total 5,
                    ' unit 6, remark 7, with subtotal and total again only when Subtotal is above
                    ' 0. These cells also get a white fill.
                    rowDatas(2) = physicalData.Formula
                    workSheet.Cells(rowIndex, 2).Style.Alignment.Indent = 0
                    If physicalData.Subtotal > 0 Then
                        rowDatas(3) = physicalData.Subtotal.ToString
                        rowDatas(5) = physicalData.Total.ToString
                    End If
                    rowDatas(4) = physicalData.Multiple
                    rowDatas(6) = physicalData.Unit
                    rowDatas(7) = physicalData.Remark
                    For i = 0 To 7
                        workSheet.Cells(rowIndex, i).FillColor = Color.White
                        If i = 2 OrElse i = 0 Then
                            workSheet.Cells(rowIndex, i).Alignment.Vertical = DevExpress.Spreadsheet.SpreadsheetVerticalAlignment.Center
                            workSheet.Cells(rowIndex, i).Alignment.Horizontal = DevExpress.Spreadsheet.SpreadsheetHorizontalAlignment.Left
                        Else
                            workSheet.Cells(rowIndex, i).Alignment.Vertical = DevExpress.Spreadsheet.SpreadsheetVerticalAlignment.Center
                            workSheet.Cells(rowIndex, i).Alignment.Horizontal = DevExpress.Spreadsheet.SpreadsheetHorizontalAlignment.Center
                        End If
                        Dim borders As DevExpress.Spreadsheet.Borders = workSheet.Cells(rowIndex, i).Borders
                        borders.BottomBorder.Color = exportArgs.BorderColor
                        borders.LeftBorder.Color = exportArgs.BorderColor
                        borders.RightBorder.Color = exportArgs.BorderColor
                        borders.TopBorder.Color = exportArgs.BorderColor
                    Next
                End If
            Else
                rowDatas(0) = physicalData.Name
                workSheet.Cells(rowIndex, 0).Style.Alignment.Indent = 0
                workSheet.Cells(rowIndex, 0).Alignment.Vertical = DevExpress.Spreadsheet.SpreadsheetVerticalAlignment.Center
                workSheet.Cells(rowIndex, 0).Alignment.Horizontal = DevExpress.Spreadsheet.SpreadsheetHorizontalAlignment.Left
            End If
            ' Texts longer than 32766 characters are split into chunks that go down successive
            ' rows of the same column; the continuation cells copy the first cell's borders and
            ' fill. Example: 70000 characters become 32766, 32766 and 4468, so the record spans 3
            ' rows. Blank cells are skipped.
            Dim maxSpanRow As Integer = 1
            For i = 0 To rowDatas.Length - 1
                Dim cellDatas As List(Of String) = New List(Of String)
                Dim cellText As String = rowDatas(i)
                If String.IsNullOrWhiteSpace(cellText) Then Continue For
                Dim maxChars As Integer = 32766
                If cellText.Length > maxChars Then
                    Do While cellText.Length > maxChars
                        Dim subString As String = cellText.Substring(0, maxChars)
                        cellText = cellText.Remove(0, maxChars)
                        cellDatas.Add(subString)
                    Loop
                    If cellText.Length > 0 Then cellDatas.Add(cellText)
                Else
                    cellDatas.Add(cellText)
                End If
                For forCellIndex As Integer = 0 To cellDatas.Count - 1
                    workSheet.Cells(rowIndex + forCellIndex, i).Value = cellDatas(forCellIndex)
                    If forCellIndex > 0 Then
                        Dim oriRange As DevExpress.Spreadsheet.Cell = workSheet.Cells(rowIndex, i)
                        Dim range As DevExpress.Spreadsheet.Cell = workSheet.Cells(rowIndex + forCellIndex, i)
                        range.Borders.BottomBorder.Color = oriRange.Borders.BottomBorder.Color
                        range.Borders.LeftBorder.Color = oriRange.Borders.LeftBorder.Color
                        range.Borders.RightBorder.Color = oriRange.Borders.RightBorder.Color
                        range.Borders.TopBorder.Color = oriRange.Borders.TopBorder.Color
                        range.FillColor = oriRange.FillColor
                        range.Style.Alignment.Indent = 0
                        range.Alignment.Vertical = DevExpress.Spreadsheet.SpreadsheetVerticalAlignment.Center
                        range.Alignment.Horizontal = DevExpress.Spreadsheet.SpreadsheetHorizontalAlignment.Left
                    End If
                    If forCellIndex + 1 > maxSpanRow Then maxSpanRow = forCellIndex + 1
                Next
            Next
            ' Each row the record spans is raised to a height of 100 when it is 99 or less; taller
            ' rows keep their height.
            For i = 0 To maxSpanRow - 1
                Dim rowDatas2 As DevExpress.Spreadsheet.Row = workSheet.Rows(rowIndex + i)
                If rowDatas2.Height <= 99 Then rowDatas2.Height = 100
            Next
            ' rowIndex moves past every line this record used, and children are then written
            ' recursively starting at the next free row.
            rowIndex += maxSpanRow
            If physicalData.ChildDatas.Count > 0 Then
                For Each childData As PhysicalQuantity In physicalData.ChildDatas
                    WriteToExcel(workSheet, childData, rowIndex, dicSystemColor, exportArgs)
                Next
            End If
            ' When anything was written after the record's first line, whether children or
            ' overflow chunks, the first cell is bolded and coloured by Level, and the following
            ' rows are outlined as a group. Example: a record at row 5 with three one-line
            ' children leaves rowIndex at 9, so rows 6 to 8 are grouped.
            If rowIndex - 1 > ori_rowIndex Then
                workSheet.Cells(ori_rowIndex, 0).Font.Bold = True
                Dim systemLevel As Integer = physicalData.Level
                If dicSystemColor.ContainsKey(systemLevel) Then
                    workSheet.Cells(ori_rowIndex, 0).Font.Color = dicSystemColor(systemLevel)
                Else
                    workSheet.Cells(ori_rowIndex, 0).Font.Color = Color.Chocolate
                End If
                workSheet.Rows.Group(ori_rowIndex + 1, rowIndex - 1, False)
            End If
        End Sub
        ''' <summary>
        ''' 根据实物量管理对象的相关数据添加或者编辑构件实体对象，
        ''' 一个构件实体对象之所以是字典，是因为一个构件实体可能对应多个专业
        '''  键是安装专业的类型名称  值是指定安装专业的单个工程量对象
        ''' </summary>
        ''' <param name="compModel">工程量的单个的对象</param>
        ''' <returns>返回此工程量实体对象内对应的专业类型</returns>
        Private Function AddOrEditDicComponentQuantityBydicCalcuPhysical(ByVal compModel As ComponentsPartsModel) As Dictionary(Of ComputationalItemType, ComponentsPartsModel)
            ' Keeps at most one quantity per computational item for a graphic: an existing entry
            ' for the same item is replaced. The returned dictionary is the graphic's full item
            ' map.
            Dim outdic As Dictionary(Of ComputationalItemType, ComponentsPartsModel) = Nothing
            If Not dicComponentQuantity.TryGetValue(compModel.GraphicId, outdic) Then
                outdic = New Dictionary(Of ComputationalItemType, ComponentsPartsModel)
                dicComponentQuantity.Add(compModel.GraphicId, outdic)
            End If
            If outdic.ContainsKey(compModel.ComputeItemName) Then outdic.Remove(compModel.ComputeItemName)
            outdic.Add(compModel.ComputeItemName, compModel)
            Return outdic
        End Function
        ''' <summary>
        ''' 其实和上面的方式是一模一样的，只是它是根据实物量管理的实例化对象的属性
        ''' </summary>
        ''' <param name="graphicId">图形唯一编号</param>
        ''' <param name="calcuItem">专业名称</param>
        ''' <returns></returns>
        Private Function GetDicComponentQuantityByPhysical(ByVal graphicId As Integer, ByVal calcuItem As AzBase3D.ComputationalItemType) As ComponentsPartsModel
            ' Returns Nothing when either the graphic or its computational item is not recorded.
            Dim subCalcuItemModel As ComponentsPartsModel = Nothing
            Dim outdic As Dictionary(Of ComputationalItemType, ComponentsPartsModel) = Nothing
            If dicComponentQuantity.TryGetValue(graphicId, outdic) Then
                If outdic.ContainsKey(calcuItem) Then subCalcuItemModel = outdic(calcuItem)
            End If
            Return subCalcuItemModel
        End Function

#End Region

        Friend Sub ReadGroupSumParam(ByVal nodeData As System.Xml.XmlElement)
            ' The format is group levels separated by ",", parameters within a level separated by
            ' "|", and each parameter written as "GroupType*PropertyName". Example:
            ' "T1*P1|T2*P2,T3*P3" gives two levels, the first with two parameters. Every parameter
            ' needs a "*", or indexing its second part throws; an empty attribute returns before
            ' the sum flag is read, so the flag keeps its value.
            Dim groupPthysicdal As String = nodeData.GetAttribute("GroupParameter")
            If String.IsNullOrEmpty(groupPthysicdal) Then Exit Sub

            Dim physicalDatas() As String = groupPthysicdal.Split(","c)
            Dim groupType As QuantityGroupType = QuantityGroupType.None
            Dim lisGroupLevels As List(Of ReadOnlyCollection(Of PhysicalGroupParameter)) = New List(Of ReadOnlyCollection(Of PhysicalGroupParameter))(physicalDatas.Length)
            For Each va As String In physicalDatas
                Dim groupParams() As String = va.Split("|"c)
                Dim groupParam(groupParams.Length - 1) As PhysicalGroupParameter
                For forNum As Integer = 0 To groupParams.Length - 1
                    Dim strDatas() As String = groupParams(forNum).Split("*"c)
                    [Enum].TryParse(Of QuantityGroupType)(strDatas(0), groupType)
                    groupParam(forNum) = New PhysicalGroupParameter(groupType, strDatas(1))
                Next
                lisGroupLevels.Add(New ReadOnlyCollection(Of PhysicalGroupParameter)(groupParam))
            Next
            If lisGroupLevels.Count > 0 Then
                _groupLevel = New ReadOnlyCollection(Of ReadOnlyCollection(Of PhysicalGroupParameter))(lisGroupLevels)
            End If
            ' The flag is written straight into the field, so no refresh and no change event
            ' happen here. A missing or unparsable attribute makes TryParse store False.
            Boolean.TryParse(nodeData.GetAttribute("SumByCustomGroup"), _sumByCustomGroup)
        End Sub


        ''' <summary>
        ''' 从XML序列化数据读取实物量数据
        ''' </summary>
        ''' <param name="nodeData">节点数据</param>
        Friend Sub ReadFromXml(ByVal nodeData As System.Xml.XmlElement)
            ' Clears indexes and Item (keeping the row dictionaries) before rebuilding from the
            ' child nodes. The VertGx remark type and the group parameters are read before any row
            ' is created.
            Clear(False)
            [Enum].TryParse(Of VertGxFormulaRemarkType)(nodeData.GetAttribute("VertGxFormulaRemarkType"), _vertGxFormulaRemarkType)
            ReadGroupSumParam(nodeData)
            Dim ID As Integer
            Dim PID As Integer
            Dim tempRoot As TreeData = New TreeData
            Dim SumByDefault As Boolean
            Dim isSameLevel As Boolean
            Dim groupData As PhysicalQuantity = Nothing
            Dim oldParentData As Tuple(Of PhysicalQuantity, XmlElement) = Nothing
            Dim dicGroups As Dictionary(Of Integer, PhysicalQuantity) = New Dictionary(Of Integer, PhysicalQuantity)
            Dim dicPhysicals As Dictionary(Of Integer, Tuple(Of PhysicalQuantity, XmlElement)) = New Dictionary(Of Integer, Tuple(Of PhysicalQuantity, XmlElement))
            For Each physicalDataNode As XmlElement In nodeData.ChildNodes
                ' ID and Pid are converted from attribute text, so both must parse as integers.
                ' Positive IDs are rows placed under an earlier positive-ID parent found by Pid,
                ' or at the root; negative IDs are group nodes linked only among themselves by
                ' Pid; ID 0 is attached nowhere.
                ID = physicalDataNode.GetAttribute("ID")
                PID = physicalDataNode.GetAttribute("Pid")
                Dim physicalData As PhysicalQuantity
                If _kindProject.SpecialityCategory = AzSpecialityCategory.电气工程 Then
                    physicalData = New ElectricPhysicalQuantity(Me, physicalDataNode)
                Else
                    physicalData = New PhysicalQuantity(Me, physicalDataNode)
                End If
                If ID > 0 Then
                    If dicPhysicals.TryGetValue(PID, oldParentData) Then
                        groupData = oldParentData.Item1
                        groupData.AddChildData(physicalData, True)
                    Else
                        groupData = Nothing
                        tempRoot.AddChildData(physicalData, True)
                    End If
                    dicPhysicals.Add(ID, New Tuple(Of PhysicalQuantity, XmlElement)(physicalData, physicalDataNode))
                ElseIf ID < 0 Then
                    dicGroups.Add(ID, physicalData)
                    If dicGroups.TryGetValue(PID, groupData) Then
                        groupData.AddChildData(physicalData, True)
                    End If
                End If
                ' Non-component rows that have a system are remembered per system so the next
                ' system refresh can restore their Expanded state.
                If Not physicalData.IsComponentData Then
                    If physicalData.System IsNot Nothing Then dicSystemPhysical(physicalData.System.ID) = physicalData
                Else ' 保留的实物量
                    ' isSameLevel is True for component rows with no parent or a non-component
                    ' parent. A child component row is skipped when its system already has an
                    ' inner dictionary, so only top component rows are normally registered.
                    isSameLevel = groupData Is Nothing OrElse Not groupData.IsComponentData
                    If physicalData.IsUserAdd Then
                        If dicUserPhysical.ContainsKey(physicalData.System.ID) Then
                            If Not isSameLevel Then Continue For
                            dicUserPhysical(physicalData.System.ID).Add(physicalData.PropertyId, physicalData)
                        Else
                            Dim physicals As Dictionary(Of Integer, PhysicalQuantity) = New Dictionary(Of Integer, PhysicalQuantity)
                            physicals.Add(physicalData.PropertyId, physicalData)
                            dicUserPhysical.Add(physicalData.System.ID, physicals)
                        End If
                    Else
                        ' Under custom grouping, a graphic row with a non-negative ID is
                        ' registered only when its SumByDefault attribute parses as True; rows
                        ' without it are left out of the dictionaries and the graphic index.
                        If _sumByCustomGroup AndAlso ID >= 0 AndAlso Not (Boolean.TryParse(physicalDataNode.GetAttribute("SumByDefault"), SumByDefault) AndAlso SumByDefault) Then
                            ' 什么也不做
                        Else
                            If isSameLevel Then
                                For Each clacuPartQuantity As ComponentsPartsModel In physicalData.SingleQuantityItem
                                    AddOrEditDicComponentQuantityBydicCalcuPhysical(clacuPartQuantity)
                                Next
                            End If
                            If dicGraphicPhysical.ContainsKey(physicalData.System.ID) Then
                                If Not isSameLevel Then Continue For
                                dicGraphicPhysical(physicalData.System.ID).Add(physicalData.PropertyId, physicalData)
                            Else
                                Dim physicals As Dictionary(Of Integer, PhysicalQuantity) = New Dictionary(Of Integer, PhysicalQuantity)
                                physicals.Add(physicalData.PropertyId, physicalData)
                                dicGraphicPhysical.Add(physicalData.System.ID, physicals)
                            End If
                        End If
                    End If
                End If
            Next
            ' Temporary IDs are assigned and Item is filled from the temporary root. Negative-ID
            ' group nodes were never placed under it, so they do not enter Item on their own.
            tempRoot.AllocateTempID(False)
            _item.AddRange(tempRoot.GetChildDatas())
            ' The graphic mapping is rebuilt by a task run on the calling thread;
            ' GetPhysicalQuantity(graphicId) reads it.
            Dim uiRefreshTask As Task = New Task(AddressOf UpdateGraphicMapping)
            uiRefreshTask.RunSynchronously()
        End Sub

        Friend Sub WriteGroupSumParam(ByVal nodeData As System.Xml.XmlElement)
            ' Inverse of ReadGroupSumParam. Example: levels [(A, p), (B, q)] and [(C, r)] are
            ' written as "A*p|B*q,C*r", after stripping the leading "|" of each level and the
            ' leading "," of the whole.
            nodeData.SetAttribute("SumByCustomGroup", _sumByCustomGroup.ToString)
            Dim sbNodeDatas As String = Nothing
            If _groupLevel IsNot Nothing Then
                For Each groups As ReadOnlyCollection(Of PhysicalGroupParameter) In _groupLevel
                    Dim sbGroupData As String = ""
                    For Each groupItem As PhysicalGroupParameter In groups
                        sbGroupData &= "|" & groupItem.GroupType.ToString & "*" & groupItem.PropertyName
                    Next
                    sbNodeDatas &= "," & sbGroupData.Substring(1)
                Next
                sbNodeDatas = sbNodeDatas.Substring(1)
            End If
            nodeData.SetAttribute("GroupParameter", sbNodeDatas)
        End Sub
        ''' <summary>
        ''' 将实物量数据写入到XML文档中
        ''' </summary>
        ''' <param name="nodeParent">父节点</param>
        Friend Sub WriteToXml(ByVal nodeParent As XmlElement)
            Dim itemNode As XmlElement = nodeParent.OwnerDocument.CreateElement("PhysicalItem")
            itemNode.SetAttribute("VertGxFormulaRemarkType", _vertGxFormulaRemarkType.ToString)
            WriteGroupSumParam(itemNode)
            Dim lisIds As HashSet(Of Integer) = New HashSet(Of Integer)
            For Each physicalData As PhysicalQuantity In Item ' 如果要写入到XML中的实物量数据由于逻辑的内存中尚未分配ID的数据，那么它可能将丢失
                If physicalData.ID = 0 Then Continue For
                Dim physicalNode As XmlElement = physicalData.WriteToXml(itemNode)
                ' Under custom grouping, each row records whether it carries customer data, and
                ' ReadFromXml uses that flag to decide which graphic rows to register again.
                If _sumByCustomGroup Then physicalNode.SetAttribute("SumByDefault", physicalData.ExistCustomerData.ToString)
                lisIds.Add(physicalData.ID)
            Next
            ' Rows held in the dictionaries but not already written from Item are gathered under a
            ' throwaway root and given temporary IDs so they can still be saved. Those IDs are
            ' released after writing, so the live rows keep no new IDs.
            Dim lisDicItems As List(Of KeyValuePair(Of Integer, Dictionary(Of Integer, PhysicalQuantity))) = New List(Of KeyValuePair(Of Integer, Dictionary(Of Integer, PhysicalQuantity)))
            lisDicItems.AddRange(dicGraphicPhysical)
            lisDicItems.AddRange(dicUserPhysical)
            Dim rootData As TreeData = New TreeData
            For Each dicItem As KeyValuePair(Of Integer, Dictionary(Of Integer, PhysicalQuantity)) In lisDicItems
                For Each pd As KeyValuePair(Of Integer, PhysicalQuantity) In dicItem.Value
                    If pd.Value.ID > 0 AndAlso lisIds.Contains(pd.Value.ID) Then Continue For
                    rootData.AddChildData(pd.Value, True)
                Next
            Next
            rootData.AllocateTempID(True)
            Dim physicalChildDatas As TreeData() = rootData.GetChildDatas
            For Each childData As PhysicalQuantity In physicalChildDatas
                childData.WriteToXml(itemNode)
            Next
            rootData.ClearTempId()
            nodeParent.AppendChild(itemNode)
        End Sub
        Private Function CreateElecPhysicalBySystem(ByVal systemData As AzBase3D.BaseData.AzSystemBase) As PhysicalQuantity
            Return New ElectricPhysicalQuantity(Me, systemData)
        End Function
        Private Function CreateUnElecPhysicalBySystem(ByVal systemData As AzBase3D.BaseData.AzSystemBase) As PhysicalQuantity
            Return New PhysicalQuantity(Me, systemData)
        End Function
        ''' <summary>
        ''' 根据专业系统刷新
        ''' </summary>
        Private Sub RefreshBySystem()
            ' The document is told before the rebuild starts and, at the end, after Item is
            ' replaced. Each system key of the graphic and user dictionaries, in that order, gets
            ' one system node, reused when the same system appears again or was created earlier as
            ' a parent.
            _kindProject.SingleProject.ProjectDocument.OnRefreshingPhysicalQuantity(New RefreshPhysicalQuantityEventArgs(_kindProject))
            Dim createMethod As CreatePhysicalBySystem = Nothing
            If KindProject.SpecialityCategory = AzSpecialityCategory.电气工程 Then
                createMethod = AddressOf CreateElecPhysicalBySystem
            Else
                createMethod = AddressOf CreateUnElecPhysicalBySystem
            End If
            Dim lisDirtyData As List(Of PhysicalQuantity) = New List(Of PhysicalQuantity)
            Dim dicSystemToPhysical As Dictionary(Of Integer, PhysicalQuantity) = New Dictionary(Of Integer, PhysicalQuantity)
            Dim lisAllData As List(Of KeyValuePair(Of Integer, Dictionary(Of Integer, PhysicalQuantity))) = New List(Of KeyValuePair(Of Integer, Dictionary(Of Integer, PhysicalQuantity)))(dicGraphicPhysical.Count + dicUserPhysical.Count)
            lisAllData.AddRange(dicGraphicPhysical)
            lisAllData.AddRange(dicUserPhysical)
            For Each dicItem As KeyValuePair(Of Integer, Dictionary(Of Integer, PhysicalQuantity)) In lisAllData
                Dim physicalData As PhysicalQuantity = Nothing
                Dim azSystem As AzBase3D.BaseData.AzSystemBase = _kindProject.SystemManager.GetDataByID(dicItem.Key)
                If Not dicSystemToPhysical.TryGetValue(dicItem.Key, physicalData) Then physicalData = createMethod.Invoke(azSystem)
                Dim hasData As Boolean = False
                For Each physicalItem As KeyValuePair(Of Integer, PhysicalQuantity) In dicItem.Value
                    ' Rows with quantities, and all user rows, are recomputed, have their single
                    ' quantities expanded into children, and are attached under the system node.
                    ' Empty graphic rows in systems with an ID above 0 are set aside as unused.
                    If physicalItem.Value.SingleQuantityItem.Count > 0 OrElse physicalItem.Value.IsUserAdd Then
                        hasData = True
                        physicalItem.Value.RefreshData()
                        physicalItem.Value.AddChildSingleQuantityToPhysicalQuantityData()
                        physicalData.AddChildData(physicalItem.Value, True)
                    Else
                        If physicalItem.Value.System.ID > 0 Then lisDirtyData.Add(physicalItem.Value)
                    End If
                Next
                ' Systems that gained no rows, or that already had a node, are not registered
                ' again. Otherwise the node is registered and every ancestor system without a node
                ' gets an empty one, so the whole chain up to the root exists for linking below.
                If Not hasData OrElse dicSystemToPhysical.ContainsKey(dicItem.Key) Then Continue For
                If Not dicSystemToPhysical.ContainsKey(azSystem.ID) Then dicSystemToPhysical.Add(azSystem.ID, physicalData)
                Dim lisAllParentSystem As AzBase3D.BaseData.AzSystemBase() = azSystem.GetParentSystems
                For Each parentSystem As AzBase3D.BaseData.AzSystemBase In lisAllParentSystem
                    If dicSystemToPhysical.ContainsKey(parentSystem.ID) Then Continue For
                    dicSystemToPhysical.Add(parentSystem.ID, createMethod.Invoke(parentSystem))
                Next
            Next
            ' With the clear flag set, the unused rows leave dicGraphicPhysical, and emptied
            ' system entries are collected into a list first because a Dictionary cannot be
            ' changed while it is being enumerated.
            If IsClearUnUserData Then
                For Each physicalData As PhysicalQuantity In lisDirtyData
                    dicGraphicPhysical(physicalData.System.ID).Remove(physicalData.PropertyId)
                Next
                Dim lisRemoveGraphicId As List(Of Integer) = New List(Of Integer)
                For Each dicItem As KeyValuePair(Of Integer, Dictionary(Of Integer, PhysicalQuantity)) In dicGraphicPhysical
                    If dicItem.Value.Count = 0 Then lisRemoveGraphicId.Add(dicItem.Key)
                Next
                For Each systemId As Integer In lisRemoveGraphicId
                    dicGraphicPhysical.Remove(systemId)
                Next
            End If
            Dim tempRoot As TreeData = New TreeData
            ' The node for system ID 0, when present, goes first under the root and is sorted.
            If dicSystemToPhysical.ContainsKey(0) Then
                tempRoot.AddChildData(dicSystemToPhysical(0), True)
                tempRoot.ChildDatas(0).Sort(False)
            End If
            Dim oriPhysical As PhysicalQuantity = Nothing
            Dim lisSystems() As AzBase3D.BaseData.AzSystemBase = KindProject.SystemManager.GetAllDatas(True)
            ' Nodes are linked by walking systems in SystemManager.GetAllDatas(True) order:
            ' top-level systems join the root and the others join their parent's node, which
            ' exists because ancestors were registered earlier. The old node's Expanded state
            ' carries over, and the new nodes then replace dicSystemPhysical.
            For Each systemData As AzBase3D.BaseData.AzSystemBase In lisSystems
                If Not dicSystemToPhysical.ContainsKey(systemData.ID) Then Continue For
                Dim newPhysical As PhysicalQuantity = dicSystemToPhysical(systemData.ID)
                newPhysical.Sort(False)
                If systemData.ParentID = 0 Then
                    tempRoot.AddChildData(newPhysical, True)
                Else
                    dicSystemToPhysical(systemData.ParentID).AddChildData(dicSystemToPhysical(systemData.ID), True)
                End If
                If dicSystemPhysical.TryGetValue(systemData.ID, oriPhysical) Then newPhysical.Expanded = oriPhysical.Expanded
            Next
            dicSystemPhysical.Clear()
            For Each forItem As KeyValuePair(Of Integer, PhysicalQuantity) In dicSystemToPhysical
                dicSystemPhysical.Add(forItem.Key, forItem.Value)
            Next
            tempRoot.AllocateTempID(False)
            _item.Clear()
            ' With a positive limit, rows enter Item in display order until the limitRowCount-th
            ' graphic component row has been added; user rows and system nodes do not count.
            ' Example: with a limit of 2 and the order S, A, B, C, where A to C are graphic rows,
            ' Item becomes S, A, B.
            If limitRowCount > 0 Then
                Dim lastCount As Integer = 0
                For Each physicalData As PhysicalQuantity In tempRoot.GetChildDatas
                    _item.Add(physicalData)
                    If physicalData.IsComponentData AndAlso Not physicalData.IsUserAdd Then lastCount += 1
                    If lastCount = limitRowCount Then Exit For
                Next
            Else
                _item.AddRange(tempRoot.GetChildDatas)
            End If
            ' The graphic mapping is only rebuilt by the custom-level refresh and by XML load, so
            ' after this refresh GetPhysicalQuantity(graphicId) finds nothing.
            dicPhysicalMapping = Nothing
            _kindProject.SingleProject.ProjectDocument.OnRefreshedPhysicalQuantity(New RefreshPhysicalQuantityEventArgs(_kindProject))
        End Sub

        Public Property GroupLevel As IEnumerable(Of IEnumerable(Of PhysicalGroupParameter))
            Get
                Return _groupLevel
            End Get
            Set(value As IEnumerable(Of IEnumerable(Of PhysicalGroupParameter)))
                ' Nothing or an empty set removes the levels and turns custom grouping off, which
                ' itself triggers a system refresh through the SumByCustomGroup setter.
                If value Is Nothing OrElse value.Count = 0 Then
                    _groupLevel = Nothing
                    If SumByCustomGroup Then SumByCustomGroup = False
                    Exit Property
                End If
                ' Each "GroupType:PropertyName" may appear only once across all levels, otherwise
                ' this throws. Empty or Nothing inner lists are dropped, and each level is copied
                ' into a read-only snapshot.
                Dim lisAllParametrName As HashSet(Of String) = New HashSet(Of String)
                Dim lisTempLevels As List(Of ReadOnlyCollection(Of PhysicalGroupParameter)) = New List(Of ReadOnlyCollection(Of PhysicalGroupParameter))
                For Each lisParamters As IEnumerable(Of PhysicalGroupParameter) In value
                    If lisParamters Is Nothing OrElse lisParamters.Count = 0 Then Continue For
                    For Each param As PhysicalGroupParameter In lisParamters
                        Dim paramUnqiueName As String = param.GroupType.ToString & ":" & param.PropertyName
                        If lisAllParametrName.Contains(paramUnqiueName) Then Throw New Exception("给定的分级组别列表项""" & paramUnqiueName & """重复！")
                        lisAllParametrName.Add(paramUnqiueName)
                    Next
                    lisTempLevels.Add(New ReadOnlyCollection(Of PhysicalGroupParameter)(lisParamters.ToArray))
                Next
                ' The new levels count as unchanged when their number of levels, the number of
                ' parameters in each level and every parameter's ToString match the current ones
                ' in order; an unchanged set returns without storing or refreshing.
                Dim isDifferent As Boolean = False
                isDifferent = _groupLevel Is Nothing OrElse _groupLevel.Count <> value.Count
                If Not isDifferent Then
                    For forLeval As Integer = 0 To value.Count - 1
                        If _groupLevel(forLeval).Count <> value(forLeval).Count Then
                            isDifferent = True
                            Exit For
                        Else
                            For forParameter As Integer = 0 To _groupLevel(forLeval).Count - 1
                                If _groupLevel(forLeval)(forParameter).ToString <> value(forLeval)(forParameter).ToString Then
                                    isDifferent = True
                                    Exit For
                                End If
                            Next
                            If isDifferent Then Exit For
                        End If
                    Next
                End If
                If Not isDifferent Then Exit Property
                ' The new levels are stored either way, but the rows are rebuilt and the report
                ' change announced only while custom grouping is on.
                _groupLevel = New ReadOnlyCollection(Of ReadOnlyCollection(Of PhysicalGroupParameter))(lisTempLevels.ToArray)
                If _sumByCustomGroup Then
                    RefreshByCustomLevel()
                    _kindProject.SingleProject.ProjectDocument.OnReportDataChanged(New ReportDataChangedEventArgs(ReportDataType.Physical))
                End If
            End Set
        End Property

        Friend Function GetSystemTempOrderId(ByVal systemId As Integer) As Integer
            Dim tempOrderId As Integer = 0
            ' Outside the sort in RefreshByCustomLevel the table is Nothing, so every system gets
            ' 0; an unknown system also gets 0.
            If dicSystemTempOrderId IsNot Nothing AndAlso dicSystemTempOrderId.TryGetValue(systemId, tempOrderId) Then Return tempOrderId
            Return 0
        End Function

        Private Function CreateElecPhysicalyByGroup(ByVal groupData As PhysicalGroup3D) As PhysicalQuantity
            Dim rootGroupData As ElectricPhysicalQuantity
            Dim singleDatas As ElectricPhysicalQuantity = Nothing
            Dim systemData As AzBase3D.BaseData.AzSystemBase
            ' A system-type group is backed by the system whose ID is the group's Name; any other
            ' group gets a group row built from the group itself. A group with no quantities
            ' returns that bare node.
            If groupData.Group.GroupType = QuantityGroupType.System Then
                systemData = _kindProject.SystemManager.GetDataByID(groupData.Name)
                rootGroupData = New ElectricPhysicalQuantity(Me, systemData)
            Else
                rootGroupData = New ElectricPhysicalQuantity(Me, groupData)
            End If
            If groupData.QuantityItem.Count = 0 Then Return rootGroupData
            Dim dicSuibDatas As Dictionary(Of Integer, ElectricPhysicalQuantity) = New Dictionary(Of Integer, ElectricPhysicalQuantity)
            ' Quantities are merged into one component row per property ID, created on first sight
            ' with the system of that first quantity and attached under the group node. Example:
            ' property IDs 7, 7, 9 give two rows, the first holding two quantities. Rows are
            ' collapsed, and all are recomputed once at the end.
            For Each singleQuantity As ComponentsPartsModel In groupData.QuantityItem
                If Not dicSuibDatas.TryGetValue(singleQuantity.PropertyId, singleDatas) Then
                    systemData = _kindProject.GetSystemById(singleQuantity.SystemId)
                    singleDatas = New ElectricPhysicalQuantity(Me, systemData, singleQuantity.PropertyId, False, True)
                    dicSuibDatas.Add(singleDatas.PropertyId, singleDatas)
                    rootGroupData.AddChildData(singleDatas, True)
                End If
                singleDatas.AddQuantity(singleQuantity)
                If singleDatas.IsComponentData Then
                    singleDatas.Expanded = False
                    singleDatas.AddChildSingleQuantityToPhysicalQuantityData()
                End If
            Next
            For Each subPhysical As KeyValuePair(Of Integer, ElectricPhysicalQuantity) In dicSuibDatas
                subPhysical.Value.RefreshData()
            Next
            Return rootGroupData
        End Function
        Private Function CreateElecPhysicalByQuantity(ByVal quantityData As ComponentQuantity) As PhysicalQuantity
            ' Builds an electrical component row for the quantity's system and property, without
            ' adding the quantity to it.
            Dim systemData As AzBase3D.BaseData.AzSystemBase = _kindProject.SystemManager.GetDataByID(quantityData.SystemId)
            Return New ElectricPhysicalQuantity(Me, systemData, quantityData.PropertyId, False, True)
        End Function
        Private Function CreateUnElecPhysicalyByGroup(ByVal groupData As PhysicalGroup3D) As PhysicalQuantity
            Dim rootGroupData As PhysicalQuantity
            Dim singleDatas As PhysicalQuantity = Nothing
            Dim systemData As AzBase3D.BaseData.AzSystemBase
            ' Same construction as the electrical version, using base PhysicalQuantity rows.
            If groupData.Group.GroupType = QuantityGroupType.System Then
                systemData = _kindProject.SystemManager.GetDataByID(groupData.Name)
                rootGroupData = New PhysicalQuantity(Me, systemData)
            Else
                rootGroupData = New PhysicalQuantity(Me, groupData)
            End If
            If groupData.QuantityItem.Count = 0 Then Return rootGroupData
            Dim dicSuibDatas As Dictionary(Of Integer, PhysicalQuantity) = New Dictionary(Of Integer, PhysicalQuantity)
            For Each singleQuantity As ComponentsPartsModel In groupData.QuantityItem
                If Not dicSuibDatas.TryGetValue(singleQuantity.PropertyId, singleDatas) Then
                    systemData = _kindProject.GetSystemById(singleQuantity.SystemId)
                    singleDatas = New PhysicalQuantity(Me, systemData, singleQuantity.PropertyId, False)
                    dicSuibDatas.Add(singleDatas.PropertyId, singleDatas)
                    rootGroupData.AddChildData(singleDatas, True)
                End If
                singleDatas.AddQuantity(singleQuantity)
                If singleDatas.IsComponentData Then
                    singleDatas.Expanded = False
                    singleDatas.AddChildSingleQuantityToPhysicalQuantityData()
                End If
            Next
            For Each subPhysical As KeyValuePair(Of Integer, PhysicalQuantity) In dicSuibDatas
                subPhysical.Value.RefreshData()
            Next
            Return rootGroupData
        End Function
        Private Function CreateUnElecPhysicalByQuantity(ByVal quantityData As ComponentQuantity) As PhysicalQuantity
            ' Builds a base component row for the quantity's system and property, without adding
            ' the quantity to it.
            Dim systemData As AzBase3D.BaseData.AzSystemBase = _kindProject.SystemManager.GetDataByID(quantityData.SystemId)
            Return New PhysicalQuantity(Me, systemData, quantityData.PropertyId, False)
        End Function
        Private Function GetWithCustomerDataPhysicals() As PhysicalQuantity()
            ' Builds a fresh system row for each system key of the graphic and user dictionaries.
            ' It attaches the rows that carry customer data, taken from user rows and from graphic
            ' rows that still hold quantities.
            Dim createMethod As CreatePhysicalBySystem = Nothing
            If _kindProject.SpecialityCategory = AzSpecialityCategory.电气工程 Then
                createMethod = AddressOf CreateElecPhysicalBySystem
            Else
                createMethod = AddressOf CreateUnElecPhysicalBySystem
            End If
            Dim lisAllData As List(Of KeyValuePair(Of Integer, Dictionary(Of Integer, PhysicalQuantity))) = New List(Of KeyValuePair(Of Integer, Dictionary(Of Integer, PhysicalQuantity)))
            lisAllData.AddRange(dicGraphicPhysical)
            lisAllData.AddRange(dicUserPhysical)
            Dim singleData As PhysicalQuantity = Nothing
            Dim dicPhysicalsBySystem As Dictionary(Of Integer, PhysicalQuantity) = New Dictionary(Of Integer, PhysicalQuantity)
            For Each dicItem As KeyValuePair(Of Integer, Dictionary(Of Integer, PhysicalQuantity)) In lisAllData
                If Not dicPhysicalsBySystem.TryGetValue(dicItem.Key, singleData) Then
                    Dim systemData As AzBase3D.BaseData.AzSystemBase = _kindProject.GetSystemById(dicItem.Key)
                    singleData = createMethod(systemData)
                    dicPhysicalsBySystem.Add(dicItem.Key, singleData)
                End If
                For Each forPItem As KeyValuePair(Of Integer, PhysicalQuantity) In dicItem.Value
                    If Not forPItem.Value.IsUserAdd AndAlso forPItem.Value.SingleQuantityItem.Count = 0 Then
                        Continue For
                    Else
                        If Not forPItem.Value.ExistCustomerData Then Continue For
                        singleData.AddChildData(forPItem.Value, True)
                    End If
                Next
            Next
            ' Systems that received no such rows are dropped; the rest are recomputed and
            ' returned. RefreshByCustomLevel keeps these rows out of regrouping and places them
            ' under the ungrouped node.
            Dim lisfilterRowdatas As List(Of PhysicalQuantity) = New List(Of PhysicalQuantity)
            For Each sysItem As KeyValuePair(Of Integer, PhysicalQuantity) In dicPhysicalsBySystem
                If sysItem.Value.ChildDatas.Count = 0 Then
                    Continue For
                Else
                    sysItem.Value.RefreshData()
                    lisfilterRowdatas.Add(sysItem.Value)
                End If
            Next
            Return lisfilterRowdatas.ToArray
        End Function
        Private Sub AddCustomerDataPhysical(ByVal rootData As TreeData, ByVal customerDataPhysicals As IEnumerable(Of PhysicalQuantity))
            ' Nothing is added when no rows carry customer data; otherwise one 未分组 node under the
            ' root holds each system row.
            If customerDataPhysicals Is Nothing OrElse customerDataPhysicals.Count = 0 Then Exit Sub
            Dim defaultGroupData As PhysicalQuantity = Nothing
            If _kindProject.SpecialityCategory = AzSpecialityCategory.电气工程 Then
                defaultGroupData = New ElectricPhysicalQuantity(Me, "未分组")
            Else
                defaultGroupData = New PhysicalQuantity(Me, "未分组")
            End If
            rootData.AddChildData(defaultGroupData, True)
            For Each physicalData As PhysicalQuantity In customerDataPhysicals
                defaultGroupData.AddChildData(physicalData, True)
            Next
        End Sub

        Private Sub UpdateGraphicMapping()
            ' The map is reused and cleared rather than replaced when it already exists.
            If dicPhysicalMapping Is Nothing Then
                dicPhysicalMapping = New Dictionary(Of String, PhysicalQuantity)
            Else
                dicPhysicalMapping.Clear()
            End If
            For Each physicalData As PhysicalQuantity In _item
                If Not physicalData.IsComponentData Then Continue For
                ' Only top-level component rows, whose parent is not a component row, map their
                ' graphics; child rows are skipped. Dictionary.Add throws if two such rows list
                ' the same graphic ID.
                If physicalData.Parent IsNot Nothing AndAlso DirectCast(physicalData.Parent, PhysicalQuantity).IsComponentData Then Continue For ' 只保存父节点
                For Each componentParts As ComponentsPartsModel In physicalData.SingleQuantityItem
                    If physicalData.Parent IsNot Nothing AndAlso DirectCast(physicalData.Parent, PhysicalQuantity).IsComponentData Then
                        Continue For
                    Else
                        dicPhysicalMapping.Add(componentParts.GraphicId, physicalData)
                    End If
                Next
            Next
        End Sub

        Private Sub RefreshByCustomLevel()
            ' Graphic IDs of rows with customer data are collected first so their quantities stay
            ' out of regrouping; those rows reappear under the ungrouped node instead.
            _kindProject.SingleProject.ProjectDocument.OnRefreshingPhysicalQuantity(New RefreshPhysicalQuantityEventArgs(_kindProject))
            Dim dirtyDatas() As PhysicalQuantity = GetWithCustomerDataPhysicals()
            Dim refrenshComponentIds As HashSet(Of String) = New HashSet(Of String)
            For Each estemateData As PhysicalQuantity In dirtyDatas
                For Each subData As PhysicalQuantity In estemateData.ChildDatas
                    For Each singlePart As ComponentsPartsModel In subData.SingleQuantityItem
                        refrenshComponentIds.Add(singlePart.GraphicId)
                    Next
                Next
            Next
            ' Every remaining quantity is collected, and each property ID's component property map
            ' is fetched from the document once, for CreateGroup to read the grouping values from.
            ' The list capacity is only an initial size.
            Dim dicPidAndGraphicId As Dictionary(Of Integer, Dictionary(Of String, String)) = New Dictionary(Of Integer, Dictionary(Of String, String))
            Dim lisComponentPartsModels As List(Of ComponentsPartsModel) = New List(Of ComponentsPartsModel)(dicComponentQuantity.Count / 3 * 2)
            For Each componentPartItem As KeyValuePair(Of String, Dictionary(Of ComputationalItemType, ComponentsPartsModel)) In dicComponentQuantity
                If refrenshComponentIds.Contains(componentPartItem.Key) Then Continue For
                For Each clacuPartQuantity As KeyValuePair(Of ComputationalItemType, ComponentsPartsModel) In componentPartItem.Value
                    lisComponentPartsModels.Add(clacuPartQuantity.Value)
                    If dicPidAndGraphicId.ContainsKey(clacuPartQuantity.Value.PropertyId) Then Continue For
                    dicPidAndGraphicId.Add(clacuPartQuantity.Value.PropertyId, _kindProject.SingleProject.ProjectDocument.GetComponentProperty(clacuPartQuantity.Value.PropertyId))
                Next
            Next
            ' CreateGroup builds the group tree from the levels; temporary IDs are assigned so
            ' each group's ParentID can be matched below.
            Dim allGroup As PhysicalGroup3D = PhysicalGroup3D.CreateGroup(GroupLevel, lisComponentPartsModels, dicPidAndGraphicId)
            allGroup.AllocateTempID(False)
            Dim tempRoot As TreeData = New TreeData
            Dim lisDatas As List(Of TreeData) = allGroup.GetListChildDatas()
            Dim singleData As PhysicalQuantity = Nothing
            Dim dicGroupToPysical As Dictionary(Of Integer, PhysicalQuantity) = New Dictionary(Of Integer, PhysicalQuantity)
            '创建子节点，子节点就是最后一层节点，它可能存在众多构件数据
            Dim createMethod As CreatePhysicalByGroup = Nothing
            If _kindProject.SpecialityCategory = AzSpecialityCategory.电气工程 Then
                createMethod = AddressOf CreateElecPhysicalyByGroup
            Else
                createMethod = AddressOf CreateUnElecPhysicalyByGroup
            End If
            ' Groups arrive as a flat list. A group whose parent node was already built joins it,
            ' and any other group becomes a root node; each new node is recorded by group ID for
            ' its children.
            For Each groupData As PhysicalGroup3D In lisDatas
                Dim groupPhysical As PhysicalQuantity = createMethod.Invoke(groupData)
                If dicGroupToPysical.TryGetValue(groupData.ParentID, singleData) Then
                    singleData.AddChildData(groupPhysical, True)
                Else
                    tempRoot.AddChildData(groupPhysical, True)
                End If
                dicGroupToPysical.Add(groupData.ID, groupPhysical)
            Next
            AddCustomerDataPhysical(tempRoot, dirtyDatas)
            dicSystemTempOrderId = New Dictionary(Of Integer, Integer)
            Dim allSystems() As AzBase3D.BaseData.AzSystemBase = _kindProject.SystemManager.GetAllDatas(True)
            For i As Integer = 0 To allSystems.Length - 1
                dicSystemTempOrderId.Add(allSystems(i).ID, i)
            Next
            tempRoot.Sort(True)
            dicSystemTempOrderId = Nothing
            tempRoot.AllocateTempID(False)
            _item.Clear()
            Dim childDatas() As TreeData = tempRoot.GetChildDatas()
            ' Row limiting works as in RefreshBySystem: counting stops at the limitRowCount-th
            ' graphic component row.
            If limitRowCount > 0 Then
                Dim lastCount As Integer = 0
                For Each physicalData As PhysicalQuantity In childDatas
                    _item.Add(physicalData)
                    If physicalData.IsComponentData AndAlso Not physicalData.IsUserAdd Then lastCount += 1
                    If lastCount = limitRowCount Then Exit For
                Next
            Else
                _item.AddRange(tempRoot.GetChildDatas)
            End If
            ' The graphic mapping is rebuilt before the refreshed event fires, so handlers can
            ' already resolve rows through GetPhysicalQuantity(graphicId).
            Dim uiRefreshTask As Task = New Task(AddressOf UpdateGraphicMapping)
            uiRefreshTask.RunSynchronously()
            _kindProject.SingleProject.ProjectDocument.OnRefreshedPhysicalQuantity(New RefreshPhysicalQuantityEventArgs(_kindProject))
        End Sub

    End Class
End Namespace
