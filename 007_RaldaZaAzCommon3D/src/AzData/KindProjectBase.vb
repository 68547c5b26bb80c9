' Holds one drawing-level sub-project inside a single project and serves as its hub for quantity
' data, system lookup, bill and quota matching, and persistence. Each instance owns three quantity
' collections (physical, summary, bill/quota), which are built in the constructor with the
' instance passed back to them. Most lookups go through the owning single project's
' ProjectDocument, so the back-reference must stay set while the object is in use. A kind project
' can keep its own per-property bill and quota overrides, which take priority over document-level
' matches. XML and Excel output walk the same collections in a fixed order; subclasses provide the
' calculation-parameter parts.
Imports System.Text.RegularExpressions
Imports RaldaZa.NetExtension.DataEx
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzBase3D.Component
Imports RaldaZa.AzBase3D.Document
Imports System.Linq

Namespace AzData
    ''' <summary>
    ''' Derived classes must supply calculation-parameter copy, read and write; everything else is
    ''' shared. The two constructors differ only in who owns the system manager.
    ''' </summary>
    Public MustInherit Class KindProjectBase
        Implements IKindProject, IProjectDocumentXml

#Region "=====属性、字段====="

        '是否使用外部系统管理器(用于处理绘图对象附加数据系统归属问题)
        Private ReadOnly isExternalSystemManager As Boolean

        ''' <summary>
        ''' 工程图纸ID，也是所属的单项工程ID。1-256
        ''' </summary>
        Private ReadOnly _id As Byte
        ''' <summary>
        ''' Default name until the setter or ReadFromXml replaces it. ReadFromXml assigns the field
        ''' directly, so it skips the setter's empty-name and duplicate-name checks.
        ''' </summary>
        Private _name As String = "未命名分项"
        ''' <summary>
        ''' 数据所属的单项工程
        ''' </summary>
        Private _singleProject As SingleProject
        ''' <summary>
        ''' 系统集合(不同工程图纸拥有不同的系统集合)
        ''' </summary>
        Private ReadOnly _systemManager As AzSystemManager
        ''' <summary>
        ''' 实物工程量集合
        ''' </summary>
        Private ReadOnly _physicalItem As PhysicalQuantityItem
        ''' <summary>
        ''' 汇总工程量集合
        ''' </summary>
        Private ReadOnly _sumQuantityItem As SumQuantityItem
        ''' <summary>
        ''' Bill/quota quantity collection. Like the other two collections, it is created in the
        ''' constructor with Me, so it can reach this kind project's matching methods.
        ''' </summary>
        Private ReadOnly _billQuotaItem As BillQuotaQuantityItem

        ''' <summary>
        ''' These overrides take priority over the document-level user match and the automatic match
        ''' in MatchBillItem and MatchQuotaItem. Only IDs are stored, and they are resolved through
        ''' BillQuotaManager when needed.
        ''' </summary>
        Private ReadOnly _userComponentBill As New Dictionary(Of Integer, Integer)  '用户自定义构件材料定额:{属性编号:材料定额编号}
        Private ReadOnly _userComponentQuota As New Dictionary(Of Integer, Integer()) '用户自定义构件材料定额:{属性编号:[定额编号，...]}

        Private ReadOnly _specialityCategory As AzSpecialityCategory = AzSpecialityCategory.未定义
        Private ReadOnly _sumConditionManager As New SumConditionManager

#End Region

        ''' <summary>
        ''' An internally owned system manager is built only when the document is in Create pattern.
        ''' Otherwise _systemManager stays Nothing, and the SystemManager property falls back to the
        ''' document-wide manager for this speciality.
        ''' </summary>
        Friend Sub New(singleProjData As SingleProject, kindProjId As Byte, specialityCategory As AzSpecialityCategory)
            If singleProjData Is Nothing Then
                Throw New Exception("构造函数参数""singleProjData""不能为Nothing(C#为null)")

            ElseIf specialityCategory = AzSpecialityCategory.未定义 Then
                Throw New Exception("构造函数参数""specialityCategory""不能为""AzSpecialityCategory.未定义""，必须为具体的专业类别！")
            End If

            _id = kindProjId
            isExternalSystemManager = False
            _singleProject = singleProjData
            _specialityCategory = specialityCategory

            ' With any other pattern, no local manager exists. Reads and writes then depend on the
            ' SystemManager fallback, and WriteToXml writes no system node.
            If _singleProject.ProjectDocument.Pattern = ProjectDocumentPattern.Create Then
                _systemManager = New AzSystemManager(_singleProject.ProjectDocument, _specialityCategory)
            End If

            ' The collections are created after the ID, project and category are set, because they
            ' receive Me and may read those values.
            _physicalItem = New PhysicalQuantityItem(Me)
            _sumQuantityItem = New SumQuantityItem(Me)
            _billQuotaItem = New BillQuotaQuantityItem(Me)
        End Sub

        ''' <summary>
        ''' Takes a system manager shared from elsewhere. Its SpecialityCategory must equal the
        ''' requested one, so systems and components stay within one speciality.
        ''' </summary>
        Friend Sub New(singleProjData As SingleProject, kindProjId As Byte,
                          specialityCategory As AzSpecialityCategory, systemManager As AzSystemManager)
            If singleProjData Is Nothing Then
                Throw New Exception("构造函数参数""singleProjData""不能为Nothing(C#为null)")

            ElseIf specialityCategory = AzSpecialityCategory.未定义 Then
                Throw New Exception("构造函数参数""specialityCategory""不能为""AzSpecialityCategory.未定义""，必须为具体的专业类别！")

            ElseIf systemManager Is Nothing Then
                Throw New Exception("构造函数参数""systemManager""不能为Nothing(C#为null)")

            ElseIf systemManager.SpecialityCategory <> specialityCategory Then
                Throw New Exception("构造函数参数""specialityCategory""与参数""systemManager.SpecialityCategory""属性不一致！")
            End If

            _id = kindProjId
            _singleProject = singleProjData
            _specialityCategory = specialityCategory
            _systemManager = systemManager

            _physicalItem = New PhysicalQuantityItem(Me)
            _sumQuantityItem = New SumQuantityItem(Me)
            _billQuotaItem = New BillQuotaQuantityItem(Me)

            ' Marks the manager as external, so Clear(False) does not wipe it and WriteToXml does
            ' not serialize it.
            isExternalSystemManager = True
        End Sub

        ''' <summary>
        ''' 工程图纸ID。
        ''' </summary>
        Public ReadOnly Property ID As Byte Implements IKindProject.ID
            Get
                Return _id
            End Get
        End Property

        ''' <summary>
        ''' 分项工程名称
        ''' </summary>
        Public Property Name As String Implements IKindProject.Name
            Get
                Return _name
            End Get
            Set(value As String)
                ' The value is trimmed before checking, so a name of only spaces is rejected as
                ' empty. A name such as " 照明 " is stored as "照明".
                value = value.Trim
                If String.IsNullOrEmpty(value) Then Throw New Exception("分项工程名称不能为空值!")
                If IsNameExist(value) Then Throw New Exception($"当前单项工程中已存在名为""{value}""的分项工程。")
                _name = value
            End Set
        End Property

        ''' <summary>
        ''' Compares against every sibling in the owning single project and skips this instance, so
        ''' re-assigning the current name is allowed.
        ''' </summary>
        Public Function IsNameExist(ByVal kindProjName As String) As Boolean
            '检查单项工程名称是否允许存在
            For Each kindProj In SingleProject.KindProjectItem
                If kindProj.Equals(Me) Then Continue For
                If kindProj.Name = kindProjName Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' 所属的单项工程。
        ''' </summary>
        Public ReadOnly Property SingleProject As SingleProject
            Get
                Return _singleProject
            End Get
        End Property

        ''' <summary>
        ''' 分项工程所属系统(对于不同分项工程，其构件所属系统可不同)。
        ''' </summary>
        Public ReadOnly Property SystemManager As AzSystemManager
            Get
                ' Prefers the local or external manager. Otherwise it picks the document's shared
                ' manager by speciality and returns Nothing for any category that is not listed.
                If _systemManager IsNot Nothing Then Return _systemManager
                Select Case _specialityCategory
                    Case AzSpecialityCategory.电气工程
                        Return _singleProject.ProjectDocument.ElectricSystemManger
                    Case AzSpecialityCategory.水暖工程
                        Return _singleProject.ProjectDocument.PlumSystemManager
                    Case AzSpecialityCategory.通风空调
                        Return _singleProject.ProjectDocument.HvacSystemManager
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

        ''' <summary>
        ''' 当前图纸中的实物工程量集合，不同图纸中实物的汇总条件可能不同。
        ''' </summary>
        Public ReadOnly Property PhysicalQuantityItem As PhysicalQuantityItem
            Get
                Return _physicalItem
            End Get
        End Property

        ''' <summary>
        ''' 当前图纸中的汇总工程量集合，不同图纸汇总条件可能不同。
        ''' </summary>
        Public ReadOnly Property SumQuantityItem As SumQuantityItem
            Get
                Return _sumQuantityItem
            End Get
        End Property

        Public ReadOnly Property BillQuotaQuantityItem As BillQuotaQuantityItem
            Get
                Return _billQuotaItem
            End Get
        End Property
        Public ReadOnly Property SpecialityCategory As AzSpecialityCategory Implements IKindProject.SpecialityCategory
            Get
                Return _specialityCategory
            End Get
        End Property

        ''' <summary>
        ''' 分项工程类配置的汇总条件。
        ''' 
        ''' 当前图纸中的实物工程量，按此汇总条件进行汇总，
        ''' 结果在"属性/系统/所在工程图纸编号"层次中，按Name-Value形式显示。
        ''' 当前图纸中的构件工程量，按此汇总条件进行汇总，
        ''' 结果在"系统/所在工程图纸编号"层次添加图纸数据列，结果进行横向显示(组-值形式显示)。
        ''' </summary>
        Public ReadOnly Property SumConditionManager As SumConditionManager
            Get
                Return _sumConditionManager
            End Get
        End Property

#Region "公开方法"

        ''' <summary>
        ''' 从指定单项工程中，复制计算参数到当前单项工程中
        ''' </summary>
        Public MustOverride Sub CopyCalculateParameter(ByVal calcParamManager As CalculateParameter)
        ''' <summary>
        ''' 从指定分项工程中，复制计算参数到当前分项工程中
        ''' </summary>
        Public MustOverride Sub CopyCalculateParameter(ByVal kindProject As KindProjectBase)
        ''' <summary>
        ''' 从XmlElement节点中读取CalculateParameter数据
        ''' </summary>
        Friend MustOverride Sub ReadCalcParamFromXml(ByVal nodeData As Xml.XmlElement, Optional ByVal paramItem As HashSet(Of CalculateParameterType) = Nothing)
        ''' <summary>
        ''' 将CalculateParameter数据写入XmlElemen节点中
        ''' </summary>
        Friend MustOverride Function WriteCalcParamToXml(ByVal nodeParent As Xml.XmlElement) As Xml.XmlElement

        ''' <summary>
        ''' The record is added only when the document knows the component's PropertyId. False means
        ''' nothing was added. refresh is passed on to the physical collection.
        ''' </summary>
        Public Function AddComponentQuantity(ByVal singleQuantity As ComponentsPartsModel, Optional ByVal refresh As Boolean = False) As Boolean
            If _singleProject.ProjectDocument.IsComponentExist(singleQuantity.PropertyId) Then
                Me.PhysicalQuantityItem.AddComponentQuantity(singleQuantity, refresh)
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' With reserveUserData True, the system manager and user-defined data are kept, and only
        ''' the physical collection's intermediate data plus the summary and bill results are
        ''' cleared. With False, everything is wiped, including an owned system manager.
        ''' </summary>
        Public Overridable Sub Clear(ByVal reserveUserData As Boolean)
            '清除用户界面数据
            If reserveUserData Then
                '保留用户数据的情况下(1,清除数据行的中间数据；2,清除汇总量)
                Me.PhysicalQuantityItem.Clear(True)
                Me.SumQuantityItem.Clear()
                Me.BillQuotaQuantityItem.Clear()

            Else
                '不保留用户数据的清况下，清除所有数据
                If Not isExternalSystemManager Then
                    ' The null-conditional call covers the case where no local manager was created
                    ' because the document was not in Create pattern.
                    _systemManager?.Clear()
                End If

                Me.PhysicalQuantityItem.Clear(False)
                Me.SumQuantityItem.Clear()
                Me.BillQuotaQuantityItem.Clear()
            End If
        End Sub

        ''' <summary>
        ''' 确定工程图纸是否已经计算了工程量
        ''' </summary>
        Public Function IsExistQuantity() As Boolean
            Return _physicalItem.IsExistQuantity()
        End Function

        ''' <summary>
        ''' refreshType selects which collections are recomputed. The report-changed event is raised
        ''' in every case, so listeners hear about any refresh. limitRowCount defaults to -1 and is
        ''' passed straight to the physical refresh.
        ''' </summary>
        Public Sub RefreshData(ByVal refreshType As ReportDataType, Optional ByVal clearUnUseData As Boolean = True, Optional ByVal limitRowCount As Integer = -1)
            If refreshType = ReportDataType.All OrElse refreshType = ReportDataType.Physical Then
                ' On the first physical refresh, the single project's default grouping is copied
                ' in and the flag is set. Later refreshes then keep any grouping the user has
                ' changed.
                If Not Me.PhysicalQuantityItem.SumByCustomGroup Then
                    Me.PhysicalQuantityItem.GroupLevel = Me.SingleProject.DefaultGroupSumParam
                    Me.PhysicalQuantityItem.SumByCustomGroup = True
                End If
                Me.PhysicalQuantityItem.RefreshData(clearUnUseData, limitRowCount)
            End If
            If refreshType = ReportDataType.All OrElse refreshType = ReportDataType.Sum Then Me.SumQuantityItem.RefreshQuantity()
            If refreshType = ReportDataType.All OrElse refreshType = ReportDataType.Bill Then Me.BillQuotaQuantityItem.RefreshQuantity()
            _singleProject.ProjectDocument.OnReportDataChanged(New ReportDataChangedEventArgs(refreshType))
        End Sub

        ''' <summary>
        ''' 从工程文档中，删除当前分项工程！
        ''' </summary>
        Public Overridable Function Remove() As Boolean
            ' After a successful removal the back-reference is cleared. Members that reach the
            ' document through _singleProject have no project to query from then on.
            If Me.SingleProject.RemoveKindProject(Me) Then
                _singleProject = Nothing
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Unlike UpdateComponentQuantity, refresh defaults to False here and in
        ''' AddComponentQuantity, so batch edits can defer recalculation.
        ''' </summary>
        Public Function RemoveComponentQuantity(ByVal graphicId As String, ByVal computationalItem As ComputationalItemType, Optional ByVal refresh As Boolean = False) As Boolean
            Return _physicalItem.RemoveComponentQuantity(graphicId, computationalItem, refresh)
        End Function
        ''' <summary>
        ''' Recomputes summary quantities only for the given physical IDs, not the whole summary
        ''' collection.
        ''' </summary>
        Public Sub SumPhysicalById(ByVal hashPhysicalId As HashSet(Of Integer))
            Me.SumQuantityItem.RefreshQuantity(hashPhysicalId)
        End Sub

        Public Overrides Function ToString() As String
            ' Produces, for example, "电气工程：照明(3)" for category 电气工程, name 照明 and ID 3.
            Return _specialityCategory.ToString & "：" & _name & "(" & _id.ToString & ")"
        End Function

        ''' <summary>
        ''' Returns False when no record matches the graphic ID and computational item. Only the
        ''' formula is changed here.
        ''' </summary>
        Public Function UpdateComponentQuantity(ByVal graphicId As String, ByVal computationalItem As ComputationalItemType, ByVal formula As String, Optional ByVal refresh As Boolean = True) As Boolean
            Dim quantityData As ComponentsPartsModel = _physicalItem.GetComponentQuantity(graphicId, computationalItem)
            If quantityData Is Nothing Then Return False
            quantityData.Formula = formula
            ' The refresh covers only the physical quantity group for the record's system and
            ' property. Summary and bill/quota results are not recomputed here.
            If refresh Then
                '如果刷新,则对当前修改的构件所在系统刷新
                Dim quantity As PhysicalQuantity = _physicalItem.GetPhysicalQuantity(quantityData.SystemId, quantityData.PropertyId, False)
                quantity.RefreshData()
            End If
            Return True
        End Function

#End Region

#Region "内部属性和方法"

        ''' <summary>
        ''' These return the live dictionaries, not copies. Internal callers that change them affect
        ''' matching and what WriteToXml saves.
        ''' </summary>
        Friend ReadOnly Property UserComponentBill As Dictionary(Of Integer, Integer)
            Get
                Return _userComponentBill
            End Get
        End Property
        Friend ReadOnly Property UserComponentQuota As Dictionary(Of Integer, Integer())
            Get
                Return _userComponentQuota
            End Get
        End Property

#End Region

#Region "读取、写入数据"

        ''' <summary>
        ''' ID and SpecialityCategory are not read back here, since they come through the
        ''' constructor. Child nodes are found by XPath name, so the order they were written in does
        ''' not matter.
        ''' </summary>
        Protected Friend Overridable Sub ReadFromXml(nodeData As Xml.XmlElement) Implements IProjectDocumentXml.ReadFromXml
            '工程图纸基础数据
            _name = nodeData.GetAttribute("Name")

            Dim nodeUserComponentBill As Xml.XmlNode = nodeData.SelectSingleNode("./UserComponentBillItem")
            ' Attribute strings are converted to Integer implicitly. A repeated PropertyId makes
            ' Dictionary.Add throw.
            For Each nodeRecord As Xml.XmlElement In nodeUserComponentBill.ChildNodes
                _userComponentBill.Add(nodeRecord.GetAttribute("PropertyId"), nodeRecord.GetAttribute("BillId"))
            Next

            Dim nodeUserComponentQuota As Xml.XmlNode = nodeData.SelectSingleNode("./UserComponentQuotaItem")
            For Each nodeRecord As Xml.XmlElement In nodeUserComponentQuota.ChildNodes
                ' A QuotaId such as "12,15,7" becomes the array {12, 15, 7}, keeping the written
                ' order. Every element of the container is read, whatever its element name.
                Dim strQuota As String() = nodeRecord.GetAttribute("QuotaId").Split(",")
                Dim arryQuota(strQuota.Length - 1) As Integer
                For i As Integer = 0 To arryQuota.Length - 1
                    arryQuota(i) = strQuota(i)
                Next
                _userComponentQuota.Add(nodeRecord.GetAttribute("PropertyId"), arryQuota)
            Next

            Dim nodeSumCondition As Xml.XmlNode = nodeData.SelectSingleNode("./SumCondition")
            If nodeSumCondition IsNot Nothing Then _sumConditionManager.ReadFromXml(CType(nodeSumCondition, Xml.XmlElement))

            Dim nodeSystem As Xml.XmlNode = nodeData.SelectSingleNode("./SystemItem")
            ' This goes through the SystemManager property. When no local manager exists, the
            ' systems are loaded into the document-wide manager for this speciality.
            If nodeSystem IsNot Nothing Then Me.SystemManager.ReadFromXml(CType(nodeSystem, Xml.XmlElement))

            ' Physical data is read before summary and bill/quota data, matching the order used by
            ' RefreshData.
            Dim nodePhysical As Xml.XmlNode = nodeData.SelectSingleNode("./PhysicalItem")
            Me.PhysicalQuantityItem.ReadFromXml(nodePhysical)

            Dim nodeSum As Xml.XmlNode = nodeData.SelectSingleNode("./SumItem")
            Me.SumQuantityItem.ReadFromXml(nodeSum)

            Dim nodeBillQuota As Xml.XmlNode = nodeData.SelectSingleNode("./BillQuotaItem")
            Me.BillQuotaQuantityItem.ReadFromXml(nodeBillQuota)

            ' An optional set of parameter types is not passed, so the subclass reads every
            ' parameter it recognises.
            Dim nodeCalcParam As Xml.XmlElement = nodeData.SelectSingleNode("./CalculateParameter")
            Me.ReadCalcParamFromXml(nodeCalcParam)
        End Sub

        Protected Friend Overridable Function WriteToXml(nodeParent As Xml.XmlElement) As Xml.XmlElement Implements IProjectDocumentXml.WriteToXml
            '工程图纸基础数据
            Dim nodeData As Xml.XmlElement = nodeParent.OwnerDocument.CreateElement("KindProject")
            nodeData.SetAttribute("ID", ID.ToString)
            nodeData.SetAttribute("Name", Name)
            nodeData.SetAttribute("SpecialityCategory", SpecialityCategory.ToString)

            Me.SumConditionManager.WriteToXml(nodeData)

            '用户自定义材料定额项
            Dim nodeUserComponentBill As Xml.XmlElement = nodeParent.OwnerDocument.CreateElement("UserComponentBillItem")
            For Each kvp As KeyValuePair(Of Integer, Integer) In Me.UserComponentBill
                Dim nodeBill As Xml.XmlElement = nodeParent.OwnerDocument.CreateElement("UserComponentBill")
                nodeBill.SetAttribute("PropertyId", kvp.Key.ToString)
                nodeBill.SetAttribute("BillId", kvp.Value.ToString)
                nodeUserComponentBill.AppendChild(nodeBill)
            Next
            nodeData.AppendChild(nodeUserComponentBill)

            Dim nodeUserComponentQuota As Xml.XmlElement = nodeParent.OwnerDocument.CreateElement("UserComponentQuotaItem")
            For Each kvp As KeyValuePair(Of Integer, Integer()) In Me.UserComponentQuota
                ' Each entry reuses the container's element name. ReadFromXml reads any child
                ' element, so the name does not affect loading.
                Dim nodeQuota As Xml.XmlElement = nodeParent.OwnerDocument.CreateElement("UserComponentQuotaItem")
                nodeQuota.SetAttribute("PropertyId", kvp.Key.ToString)
                Dim strQuota As String = Nothing
                For Each quotaID As Integer In kvp.Value
                    ' The string starts as Nothing and each ID adds a leading comma. For example,
                    ' {12, 15, 7} becomes ",12,15,7", and Mid from position 2 drops that first
                    ' comma. UpdateUserQuotaMatch removes entries instead of storing empty arrays.
                    strQuota &= "," & quotaID
                Next
                nodeQuota.SetAttribute("QuotaId", Mid(strQuota, 2))
                nodeUserComponentQuota.AppendChild(nodeQuota)
            Next
            nodeData.AppendChild(nodeUserComponentQuota)

            ' An external manager, or the document-wide fallback, is not saved inside this node.
            If _systemManager IsNot Nothing AndAlso Not Me.isExternalSystemManager Then
                _systemManager.WriteToXml(nodeData)
            End If

            Me.PhysicalQuantityItem.WriteToXml(nodeData)

            Me.SumQuantityItem.WriteToXml(nodeData)

            Me.BillQuotaQuantityItem.WriteToXml(nodeData)

            WriteCalcParamToXml(nodeData)

            nodeParent.AppendChild(nodeData)

            Return nodeData
        End Function

        ''' <summary>
        ''' Writes up to three sheets named after the single project and this kind project. Each
        ''' sheet is formatted by copying a template sheet that must already exist in the workbook.
        ''' </summary>
        Protected Friend Sub WriteToExcel(workBook As DevExpress.Spreadsheet.Workbook, exportArgs As EventArg.ExportExcelArgs)
            Dim sheetName As String = $"{Me.SingleProject.Name}({Me.Name})"
            ' Replaces characters Excel forbids in sheet names, in both half-width and full-width
            ' forms, with "·". For example, "A/B:C" becomes "A·B·C".
            sheetName = Regex.Replace(sheetName, "[\\/\?？:：\*\[\]]", "·")
            ' Collapses runs left by adjacent replacements, so "a//b" becomes "a··b" and then
            ' "a·b".
            Do While sheetName.Contains("··")
                sheetName = sheetName.Replace("··", "·")
            Loop

            ' Keeps the last 26 characters, so adding a four-character suffix such as "-实物量" gives
            ' at most 30 characters, within Excel's 31-character limit. For example, a
            ' 30-character name loses its first 4 characters.
            If sheetName.Length > 26 Then
                sheetName = sheetName.Remove(0, sheetName.Length - 26)
            End If

            If exportArgs.InputPhysicalQuantity Then
                ' An empty collection gets no sheet unless the export settings request empty
                ' reports.
                If exportArgs.InputEmptyReport OrElse _physicalItem.Item.Count > 0 Then
                    Dim workSheet As DevExpress.Spreadsheet.Worksheet = workBook.Worksheets.Add(sheetName & "-实物量")
                    ' The electrical speciality uses its own physical-quantity template. All other
                    ' categories share one template.
                    If Me.SpecialityCategory = AzSpecialityCategory.电气工程 Then
                        workSheet.CopyFrom(workBook.Worksheets("ElecPhysical"))
                    Else
                        workSheet.CopyFrom(workBook.Worksheets("OtherPhysical"))
                    End If
                    _physicalItem.WriteToExcel(workSheet, exportArgs)
                End If
            End If

            If exportArgs.InputSumQuantity Then
                If exportArgs.InputEmptyReport OrElse _sumQuantityItem.Item.Count > 0 Then
                    Dim workSheet As DevExpress.Spreadsheet.Worksheet = workBook.Worksheets.Add(sheetName & "-汇总量")
                    workSheet.CopyFrom(workBook.Worksheets("Sum"))
                    _sumQuantityItem.WriteToExcel(workSheet, exportArgs)
                End If
            End If

            If exportArgs.InputBillQuotaQuantity Then
                If exportArgs.InputEmptyReport OrElse _billQuotaItem.Item.Count > 0 Then
                    Dim workSheet As DevExpress.Spreadsheet.Worksheet = workBook.Worksheets.Add(sheetName & "-清单定额")
                    workSheet.CopyFrom(workBook.Worksheets("BillQuota"))
                    _billQuotaItem.WriteToExcel(workSheet, exportArgs)
                End If
            End If
        End Sub

        ''' <summary>
        ''' 将工程图纸保存为CXJJ造价文件
        ''' </summary>
        Protected Friend Sub WriteToLORVEVIA(ByVal nodeXml As Xml.XmlElement)
            ' Only the name and the bill/quota data are written to this format. Physical and
            ' summary quantities are not included.
            Dim nodeKindProj As Xml.XmlElement = nodeXml.OwnerDocument.CreateElement("fxgc")
            nodeKindProj.SetAttribute("mc", Me.Name)

            '所有清单定额数据
            _billQuotaItem.WriteToLORVEVIA(nodeKindProj)

            nodeXml.AppendChild(nodeKindProj)
        End Sub

#End Region

#Region "获取计算所需参数"

        ''' <summary>
        ''' Uses the SystemManager property, so it also works when the systems live in the
        ''' document-wide manager.
        ''' </summary>
        Public Function GetSystemById(ByVal systemId As Integer) As AzSystemBase
            Return SystemManager.GetDataByID(systemId)
        End Function

        Public Function GetComponent(ByVal propertyId As Integer) As AzComponent
            Return _singleProject.ProjectDocument.GetComponent(propertyId)
        End Function

        Public Function GetComponentName(ByVal propertyId As Integer) As String
            Return _singleProject.ProjectDocument.GetComponentName(propertyId)
        End Function

        Public Function GetComponentQuantity(ByVal graphicId As String, ByVal computationalItem As ComputationalItemType) As ComponentsPartsModel
            Return _physicalItem.GetComponentQuantity(graphicId, computationalItem)
        End Function

        ''' <summary>
        ''' Resolves the stored quota IDs in their stored order and returns Nothing when this kind
        ''' project has no override for the property. MatchQuotaItem, by contrast, always falls back
        ''' to other sources.
        ''' </summary>
        Public Function GetUserQuotaMatch(ByVal propertyId As Integer) As QuotaItemData()
            If _userComponentQuota.ContainsKey(propertyId) Then
                Dim arryQuota As Integer() = _userComponentQuota(propertyId)
                Dim quotaItems(arryQuota.Length - 1) As QuotaItemData
                For i As Integer = 0 To arryQuota.Length - 1
                    quotaItems(i) = _singleProject.ProjectDocument.BillQuotaManager.GetQuotaItemById(arryQuota(i))
                Next
                Return quotaItems
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Priority order is this kind project's override, then the document-level user match, then
        ''' automatic matching on the component and property.
        ''' </summary>
        Public Function MatchBillItem(ByVal componentData As AzComponent, ByVal propertyId As Integer) As BillItemData
            If _userComponentBill.ContainsKey(propertyId) Then
                Return _singleProject.ProjectDocument.BillQuotaManager.GetBillItemById(_userComponentBill(propertyId))
            Else
                Dim billData As BillItemData = _singleProject.ProjectDocument.GetUserBillMatch(propertyId)
                If billData Is Nothing Then billData = _singleProject.ProjectDocument.BillQuotaManager.MatchBillItem(componentData, propertyId)
                Return billData
            End If
        End Function

        ''' <summary>
        ''' Same priority as the overload above, keyed by the summary condition's ID and falling
        ''' back to condition-based automatic matching.
        ''' </summary>
        Public Function MatchBillItem(ByVal sumConditionData As SumConditionMatch) As BillItemData
            If _userComponentBill.ContainsKey(sumConditionData.ID) Then
                Return _singleProject.ProjectDocument.BillQuotaManager.GetBillItemById(_userComponentBill(sumConditionData.ID))
            Else
                Dim billData As BillItemData = _singleProject.ProjectDocument.GetUserBillMatch(sumConditionData.ID)
                If billData IsNot Nothing Then
                    Return billData
                Else
                    Return _singleProject.ProjectDocument.BillQuotaManager.MatchBillItem(sumConditionData)
                End If
            End If
        End Function

        ''' <summary>
        ''' The initial empty array is replaced in both branches. For example, an override {5: [12,
        ''' 15]} returns the quota items for 12 and 15 in that order. Without an override, an empty
        ''' document-level result leads to automatic matching.
        ''' </summary>
        Public Function MatchQuotaItem(ByVal componentData As AzComponent, ByVal propertyId As Integer) As QuotaItemData()
            Dim quotaItems As QuotaItemData() = New QuotaItemData() {}
            If _userComponentQuota.ContainsKey(propertyId) Then
                Dim arryQuota As Integer() = _userComponentQuota(propertyId)
                quotaItems = New QuotaItemData(arryQuota.Length - 1) {}
                For i As Integer = 0 To arryQuota.Length - 1
                    quotaItems(i) = _singleProject.ProjectDocument.BillQuotaManager.GetQuotaItemById(arryQuota(i))
                Next
            Else
                quotaItems = _singleProject.ProjectDocument.GetUserQuotaMatch(propertyId)
                If quotaItems.Length = 0 Then quotaItems = _singleProject.ProjectDocument.BillQuotaManager.MatchQuotaItem(componentData, propertyId)
            End If
            Return quotaItems
        End Function

        ''' <summary>
        ''' Summary-condition counterpart of the overload above. An empty array from the
        ''' document-level match, not Nothing, triggers automatic matching.
        ''' </summary>
        Public Function MatchQuotaItem(ByVal sumConditionData As SumConditionMatch) As QuotaItemData()
            Dim quotaItems As QuotaItemData() = New QuotaItemData() {}
            If _userComponentQuota.ContainsKey(sumConditionData.ID) Then
                Dim arryQuota As Integer() = _userComponentQuota(sumConditionData.ID)
                quotaItems = New QuotaItemData(arryQuota.Length - 1) {}
                For i As Integer = 0 To arryQuota.Length - 1
                    quotaItems(i) = _singleProject.ProjectDocument.BillQuotaManager.GetQuotaItemById(arryQuota(i))
                Next
            Else
                quotaItems = _singleProject.ProjectDocument.GetUserQuotaMatch(sumConditionData.ID)
                If quotaItems.Length = 0 Then quotaItems = _singleProject.ProjectDocument.BillQuotaManager.MatchQuotaItem(sumConditionData)
            End If
            Return quotaItems
        End Function

#End Region

#Region "工程量计算相关函数"

        ''' <summary>
        ''' 通过编号获取原始定义的转换回路
        ''' </summary>
        Friend Function GetComponentById(ByVal propertyId As Integer) As AzComponent
            Return _singleProject.ProjectDocument.GetComponentById(propertyId)
        End Function

        ''' <summary>
        ''' 根据用户划分的数据,更新材料定额匹配数据
        ''' </summary>
        Friend Sub UpdateUserBillMatch(ByVal propertyId As Integer, ByVal billData As BillItemData)
            ' Passing Nothing clears the local override; Remove on a missing key just returns
            ' False. The Nothing is still forwarded, so the document-level match is cleared as
            ' well.
            If billData Is Nothing Then
                _userComponentBill.Remove(propertyId)
                _singleProject.ProjectDocument.UpdateUserBillMatch(propertyId, billData)
            Else
                ' Otherwise the bill ID is inserted or replaced. In both branches the document is
                ' updated as well, keeping the two levels in step.
                If _userComponentBill.ContainsKey(propertyId) Then
                    _userComponentBill(propertyId) = billData.ID
                Else
                    _userComponentBill.Add(propertyId, billData.ID)
                End If
                _singleProject.ProjectDocument.UpdateUserBillMatch(propertyId, billData)
            End If
        End Sub
        Friend Sub UpdateUserQuotaMatch(ByVal propertyId As Integer, ByVal quotaDatas As IEnumerable(Of QuotaItemData))
            ' Nothing or an empty sequence counts as clearing the override. This is why empty
            ' quota arrays never reach WriteToXml. The sequence is enumerated for Count and again
            ' for Select.
            If quotaDatas Is Nothing OrElse quotaDatas.Count = 0 Then
                _userComponentQuota.Remove(propertyId)
                _singleProject.ProjectDocument.UpdateUserQuotaMatch(propertyId, quotaDatas)
            Else
                ' Only IDs are stored. MatchQuotaItem and GetUserQuotaMatch turn them back into
                ' QuotaItemData through BillQuotaManager.
                Dim arryQuota() As Integer = quotaDatas.Select(Function(quotaData) quotaData.ID).ToArray
                If _userComponentQuota.ContainsKey(propertyId) Then
                    _userComponentQuota(propertyId) = arryQuota
                Else
                    _userComponentQuota.Add(propertyId, arryQuota)
                End If
                _singleProject.ProjectDocument.UpdateUserQuotaMatch(propertyId, quotaDatas)
            End If
        End Sub
        ''' <summary>
        ''' 如果指定编号的高低压转换回路,已被建立转换关系,
        ''' 获取所转换构件的构件编号(从暖通转换到电专业,一个暖通构件可以对应多个电专业构件)
        ''' </summary>
        Friend Function GetTransferPropertyId(ByVal propertyId As Integer) As Integer()
            ' Delegates to the document. The result can hold several property IDs for one source
            ' property.
            Return _singleProject.ProjectDocument.GetComponentSubPropertyId(propertyId)
        End Function
#End Region

    End Class
End Namespace
