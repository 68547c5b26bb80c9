' Keeps one row of a hierarchical physical-quantity tree and derives its quantity figures from
' per-component records. Component rows collect ComponentsPartsModel records through AddQuantity.
' RefreshData merges the records' formulas into a graphic formula, substitutes it for the "?"
' placeholder in the user-editable combined formula, evaluates the result into the subtotal, and
' calls ReCalculate to get the total as subtotal times the set count. Edits to Formula or Multiple
' recompute the same figures and push them to child rows and to a component parent. Rows are saved
' by WriteToXml and rebuilt by the XmlElement constructor, while UpdataComponentProperty re-keys a
' row after its component's properties change and raises changing and changed notifications.
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports RaldaZa.AzBase3D.Component
Imports RaldaZa.NetExtension.DataEx
Imports RaldaZa.NetExtension
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports System.Xml.Linq
Imports RaldaZa.AzBase3D.EventArg
Imports System.Text


Namespace AzData
    ''' <summary>
    ''' 实物量数据类，用于表示实物量报表相关数据信息。
    ''' <remarks><para>实物量第一级数据信息一般为专业项信息，可为"空调专业"、"给排水专业"等。第二级数据信息一般为计算规则数据，默认有"单计算项目"、"多计算项目"、"计算项目组"三种。
    ''' 第三级数据信息一般为构件类型信息，可为"风管","支吊架","水管附件","风管附件"、"电气管路"等。第四级数据信息为构件信息。
    ''' 实物量数据与AZ图形数据是相关联的。图形中所有构件均有一条对应的实物量数据信息。实物量数据各层级的工程量值由其自身包含的单构件信息自动统计求得。实物量数据中第二级的“单计算项目”无子级数据，
    ''' 计量单位由构件类型自动确定。第二级“多计算项目”下子级数据由构件按类型自动分类产生，子级数据可为多层级分类，由具体第三方自行设计。子级数据（含子级的所有层级）不允许直接添加，“计量单位”值由用户在第二级“单计算项目”下设置。
    ''' 第二级的“计算项目组”实物量数据没有直接与之关联的构件，子级数据项由用户自行添加，子级数据可不包含计量单位数据（如“支吊架”）或计量单位（如“电气桥架”）。
    ''' </para></remarks>
    Public Class PhysicalQuantity
        Inherits TreeData
        Implements IComparable


        ''' <summary>
        ''' Shared scratch buffer reused by ConvertTextToRtf; it is cleared before each non-ASCII
        ''' character's bytes are appended, so nothing carries over between characters.
        ''' </summary>
        Private ReadOnly Shared sbRTF As New Text.StringBuilder()
        ''' <summary>
        ''' Code page used to turn characters above 126 into RTF hex escapes; it has to agree with
        ''' the ansicpg936 code page declared in rtfHeaderCode for the escapes to be read back as
        ''' the same characters.
        ''' </summary>
        Private ReadOnly Shared encodingRtf As Encoding = encoding.GetEncoding("gb2312")
        ''' <summary>
        ''' Shared, mutable RTF prologue placed in front of every RtfFormula result. It declares two
        ''' fonts and a one-entry color table selected by \cf1 for user-added formula text, and it
        ''' ends with \fs18. FormulaFontSize and UserFormulaColor rewrite it with regexes that rely
        ''' on \fs being last and on there being a single \red\green\blue triple, so changing them
        ''' affects all instances.
        ''' </summary>
        Private Shared rtfHeaderCode As String = "{\rtf1\ansi\ansicpg936\deff0\deflang1033\deflangfe2052{\fonttbl{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}{\f1\fnil\fcharset0 Tahoma;}}" &
            Environment.NewLine & "{\colortbl ;\red192\green64\blue0;}" & Environment.NewLine &
            "\viewkind4\uc1\pard\lang2052\f1\fs18"

        ''' <summary>
        ''' Encodes text for RTF. Characters up to 126 are copied unchanged. Any other character is
        ''' encoded with encodingRtf, and each byte becomes a lower-case \'hh escape; for example, a
        ''' character encoded as bytes 0xB0 0xA1 gives hex b0a1 and is emitted as \'b0\'a1. Empty or
        ''' Nothing input returns an empty string.
        ''' </summary>
        Private Shared Function ConvertTextToRtf(textString As String) As String
            If String.IsNullOrEmpty(textString) Then Return ""
            Dim result As String = ""
            For Each item As Char In textString
                Dim textS As String = item.ToString()
                Dim keyvalue As Integer = Convert.ToInt32(item)
                ' Hex text has two digits per byte. A one-byte result (length 2) becomes one
                ' escape, and a longer result keeps only its first and last byte pairs as two
                ' escapes.
                If keyvalue > 126 Then
                    sbRTF.Clear()
                    Dim bt As Byte() = encodingRtf.GetBytes(textS)
                    For Each b As Byte In bt
                        sbRTF.Append(String.Format("{0:X2}", b))
                    Next
                    textS = sbRTF.ToString().ToLower()
                    If textS.Length = 1 Then
                        textS = "\'0" & textS
                    ElseIf textS.Length = 2 Then
                        textS = "\'" & textS
                    Else
                        Dim bEnd As String = textS.Substring(textS.Length - 2, 2)
                        textS = textS.Substring(0, 2)
                        textS = "\'" & textS & "\'" & bEnd
                        ' The two code points 12304 and 12305 also switch fonts: the first is
                        ' preceded by \f0 and the second is followed by \f1. The text between them
                        ' is drawn in the header's first font, and the rest returns to the second.
                        If keyvalue = 12304 Then
                            textS = "\f0" & textS
                        ElseIf keyvalue = 12305 Then
                            textS = textS & "\f1 "
                        End If
                    End If
                End If
                ' Built by repeated string concatenation, one piece per input character.
                result &= textS
            Next
            Return result
        End Function

#Region "Constructor"

        ''' <summary>
        ''' Builds a named row with no system and no component, such as a grouping heading; the name
        ''' must be non-empty. The base constructor receives the name before the argument checks
        ''' run.
        ''' </summary>
        Friend Sub New(physicalQuantityItem As PhysicalQuantityItem, name As String)
            MyBase.New(name)
            If physicalQuantityItem Is Nothing Then Throw New Exception("构造函数参数""physicalQuantityItem""不能为Nothing(C#为null)！")
            If String.IsNullOrEmpty(name) Then Throw New Exception("构造函数参数""name""不能为空！")
            Me.Expanded = True
            _isComponentData = False
            _quantityItem = physicalQuantityItem
        End Sub

        ''' <summary>
        ''' Builds a grouping row from a PhysicalGroup3D, choosing the display name and the sort key
        ''' orderId by group type. Rows built here are never component data and have no system.
        ''' </summary>
        Friend Sub New(physicalQuantityItem As PhysicalQuantityItem, groupData As PhysicalGroup3D)
            If physicalQuantityItem Is Nothing Then Throw New Exception("构造函数参数""physicalQuantityItem""不能为Nothing(C#为null)！")
            If groupData Is Nothing Then Throw New Exception("构造函数参数""groupData""不能为Nothing(C#为null)！")
            Me.Expanded = True
            _quantityItem = physicalQuantityItem
            Select Case groupData.Group.GroupType
                Case QuantityGroupType.Floor
                    ' Floor groups store the floor number as their name. CSByte throws if it is
                    ' not a whole number from -128 to 127. The number becomes orderId, so floors
                    ' sort numerically in CompareTo.
                    orderId = CSByte(groupData.Name)
                    MyBase.Name = "楼层：" & _quantityItem.KindProject.SingleProject.GetFloorName(orderId)
                Case QuantityGroupType.Property
                    If String.IsNullOrEmpty(groupData.Name) Then
                        MyBase.Name = groupData.Group.PropertyName & "：空"
                    Else
                        MyBase.Name = groupData.Group.PropertyName & "：" & groupData.Name
                    End If
                Case QuantityGroupType.RegionId
                    ' Region names are not held here: the document raises a request event and the
                    ' handler fills RegionName. A region reported as "未定义" gets orderId 100, which
                    ' places it after regions left at the default 0.
                    Dim arg As New NeedRegionNameEventArgs(CLng(groupData.Name))
                    physicalQuantityItem.KindProject.SingleProject.ProjectDocument.NotifyGetRegionName(arg)
                    MyBase.Name = "区域：" & arg.RegionName
                    If arg.RegionName = "未定义" Then
                        orderId = 100
                    End If
                ' The total-value row shows an empty name.
                Case QuantityGroupType.TotalValue
                    MyBase.Name = ""
                Case Else
                    MyBase.Name = groupData.Name
            End Select
        End Sub

        ''' <summary>
        ''' Builds a system row. systemData.Name is read for the base constructor before anything
        ''' else, so a Nothing system fails there rather than at the physicalQuantityItem check.
        ''' </summary>
        Friend Sub New(physicalQuantityItem As PhysicalQuantityItem, systemData As AzSystemBase)
            MyBase.New(systemData.Name)
            If physicalQuantityItem Is Nothing Then Throw New Exception("构造函数参数""physicalQuantityItem""不能为Nothing(C#为null)！")
            Me.Expanded = True
            _isComponentData = False
            _isComputeRulesGroup = False
            _isSingleComputeRules = False
            _system = systemData
            _quantityItem = physicalQuantityItem
        End Sub

        ''' <summary>
        ''' Builds a component row keyed by propertyId. Name, component type and computation item
        ''' are copied from the component the document returns for that key, so the key must resolve
        ''' to a component.
        ''' </summary>
        Friend Sub New(physicalQuantityItem As PhysicalQuantityItem, systemData As AzSystemBase, propertyId As Integer, Optional isUserAdd As Boolean = False)
            If physicalQuantityItem Is Nothing Then Throw New Exception("构造函数参数""physicalQuantityItem""不能为Nothing(C#为null)！")
            Me.Expanded = True
            _quantityItem = physicalQuantityItem
            _isComponentData = True
            _system = systemData
            _propertyId = propertyId
            Dim component As AzComponent = _quantityItem.KindProject.SingleProject.ProjectDocument.GetComponentById(propertyId)
            MyBase.Name = component.Name
            _componentType = component.ComponentType
            _computeItemName = component.ComputationalItem
            _isUserAdd = isUserAdd
        End Sub

        ''' <param name="isComputeRulesGroup">指示其是否为计算规则项的组。其值为True时，不包含工程量；为False时，应包含工程量（多计算项目我单计算项目情况），由计算规则组下构件对应的工程量数据汇总计算得到。</param>
        Friend Sub New(physicalQuantityItem As PhysicalQuantityItem, systemData As AzSystemBase, propertyId As Integer, isComputeRulesGroup As Boolean, Optional isUserAdd As Boolean = False)
            ' Same as the previous constructor, but it also records whether the row is a
            ' compute-rules group, and it starts collapsed, unlike the other component
            ' constructors.
            If physicalQuantityItem Is Nothing Then Throw New Exception("构造函数参数""physicalQuantityItem""不能为Nothing(C#为null)！")
            Me.Expanded = False
            _quantityItem = physicalQuantityItem
            _isComponentData = True
            _isComputeRulesGroup = isComputeRulesGroup
            _isSingleComputeRules = False
            _system = systemData
            _propertyId = propertyId
            Dim component As AzComponent = _quantityItem.KindProject.SingleProject.ProjectDocument.GetComponentById(propertyId)
            MyBase.Name = component.Name
            _componentType = component.ComponentType
            _computeItemName = component.ComputationalItem
            _isUserAdd = isUserAdd
        End Sub

        ''' <summary>
        ''' Full component constructor that can also mark the row as a single-compute-rules entry;
        ''' AddChildSingleQuantityToPhysicalQuantityData uses it to build one child per
        ''' single-component record.
        ''' </summary>
        Friend Sub New(physicalQuantityItem As PhysicalQuantityItem, systemData As AzSystemBase, propertyId As Integer, isComputeRulesGroup As Boolean, Optional isSingleComputeRules As Boolean = False, Optional isUserAdd As Boolean = False)
            If physicalQuantityItem Is Nothing Then Throw New Exception("构造函数参数""physicalQuantityItem""不能为Nothing(C#为null)！")
            Me.Expanded = True
            _quantityItem = physicalQuantityItem
            _isComponentData = True
            _isComputeRulesGroup = isComputeRulesGroup
            _system = systemData
            _propertyId = propertyId
            Dim component As AzComponent = _quantityItem.KindProject.SingleProject.ProjectDocument.GetComponentById(propertyId)
            MyBase.Name = component.Name
            _componentType = component.ComponentType
            _computeItemName = component.ComputationalItem
            _isSingleComputeRules = isSingleComputeRules
            _isUserAdd = isUserAdd
        End Sub

        ''' <summary>
        ''' Restores a row from the element produced by WriteToXml. Flags and the system are read
        ''' first because they decide how much of the element is used: rows without a system take
        ''' only Name, while component rows that are not single-compute entries also reload
        ''' formulas, figures, remark and their Component child elements.
        ''' </summary>
        Friend Sub New(physicalQuantityItem As PhysicalQuantityItem, nodeData As Xml.XmlElement)
            If physicalQuantityItem Is Nothing Then Throw New Exception("构造函数参数""physicalQuantityItem""不能为Nothing(C#为null)！")
            _quantityItem = physicalQuantityItem
            Boolean.TryParse(nodeData.GetAttribute("IsComponent"), _isComponentData)
            Boolean.TryParse(nodeData.GetAttribute("IsSingleComputeRules"), _isSingleComputeRules)
            Dim systemID As Integer = 0
            ' A missing or non-numeric SystemId leaves _system as Nothing, which sends the row
            ' down the name-only branch below.
            If Integer.TryParse(nodeData.GetAttribute("SystemId"), systemID) Then
                _system = _quantityItem.KindProject.GetSystemById(systemID)
            End If
            ' Boolean.TryParse writes False when it fails, so a missing Expanded attribute is set
            ' back to the default True.
            If Not Boolean.TryParse(nodeData.GetAttribute("Expanded"), Me.Expanded) Then
                Me.Expanded = True
            End If
            If _system Is Nothing Then
                MyBase.Name = nodeData.GetAttribute("Name")
            ElseIf _isComponentData AndAlso Not _isSingleComputeRules Then
                Boolean.TryParse(nodeData.GetAttribute("IsUserAdd"), _isUserAdd)
                Integer.TryParse(nodeData.GetAttribute("PropertyId"), _propertyId)
                MyBase.Name = nodeData.GetAttribute("Name")
                [Enum].TryParse(nodeData.GetAttribute("ComputeItemName"), _computeItemName)
                _formula = nodeData.GetAttribute("Formula")
                Double.TryParse(nodeData.GetAttribute("Subtotal"), _subtotal)
                _multiple = nodeData.GetAttribute("Multiple")
                ' Stored set counts are normalised the same way as in the Multiple setter: empty,
                ' unparsable or exactly "1" becomes the empty string with value 1, so a bad count
                ' cannot leave _multipleValue at any other value.
                If _multiple.Length = 0 OrElse
                    Not StringOperate.CalcSimpleStrValue3(_multiple, _multipleValue) OrElse
                    _multiple = "1" Then
                    _multiple = ""
                    _multipleValue = 1
                End If
                Double.TryParse(nodeData.GetAttribute("Total"), _total)
                _remark = nodeData.GetAttribute("Remark")
                Me.graphicFormula = nodeData.GetAttribute("GraphicFormula")
                Me.combineFormula = nodeData.GetAttribute("CombineFormula")
                ' User-added rows hold no single-component records and AddQuantity would throw for
                ' them, so their Component children are skipped.
                If Not _isUserAdd Then
                    Dim temp As ComputationalItemType = Nothing
                    For Each itemS As Xml.XmlElement In nodeData.ChildNodes
                        [Enum].TryParse(itemS.GetAttribute("ComputeItemName"), temp)
                        ' Each Component child must carry numeric GraphicId, FloorNum, SystemId,
                        ' PropertyId and Multiple attributes, or the conversions throw; FloorNum
                        ' must also fit a signed byte.
                        Dim physical As New ComponentsPartsModel(CInt(itemS.GetAttribute("GraphicId")), CSByte(itemS.GetAttribute("FloorNum")), CInt(itemS.GetAttribute("SystemId")), CInt(itemS.GetAttribute("PropertyId")), temp, 0)
                        physical.Formula = itemS.GetAttribute("Formula")
                        physical.Multiple = CInt(itemS.GetAttribute("Multiple"))
                        AddQuantity(physical)
                    Next
                End If
                ' The component type is taken from the project's component for the restored
                ' PropertyId, not from the XML.
                _componentType = _quantityItem.KindProject.GetComponentById(_propertyId).ComponentType
            End If
        End Sub

#End Region

#Region "internal"
        ''' <summary>
        ''' 获取工程量套数计算式值。
        ''' </summary>
        Protected Function GetMultipleValue() As Double
            ' The evaluated set count, which is 1 whenever the Multiple text is empty.
            Return _multipleValue
        End Function
        ''' <summary>
        ''' 手动重新计算工程量，包括“小计”、“合计”值。
        ''' </summary>
        Protected Overridable Sub ReCalculate()
            ' The total is subtotal times the evaluated set count, rounded to the project's
            ' CalcDigit places; for example, subtotal 12.345, set count 2 and CalcDigit 2 give
            ' 24.69. Every change to the formula, subtotal or set count ends here.
            _total = Math.Round(_subtotal * _multipleValue, CInt(_quantityItem.KindProject.SingleProject.CalcDigit))
        End Sub
        ''' <summary>
        ''' 设置指定值为组数据的名称。
        ''' </summary>
        ''' <param name="componentName">指定构件的名称。</param>
        Protected Sub SetComponentName(componentName As String)
            ' Writes the base name directly, skipping the Name setter's trimming, empty check and
            ' component update.
            MyBase.Name = componentName
        End Sub
        ''' <summary>
        ''' 设置工程量合计为指定值，该方法通常用于表示自定义工程量实物量项目。
        ''' </summary>
        ''' <param name="total">带设置的值。</param>
        Protected Sub SetTotalValue(total As Double)
            ' The value is overwritten by the next ReCalculate, which rebuilds the total from
            ' subtotal and set count.
            _total = total
        End Sub

        ''' <summary>
        ''' 为当前数据对象中的单构件信息添加一条单构件数据。
        ''' </summary>
        ''' <param name="singleQuantityData">单构件数据对象。</param>
        Friend Sub AddQuantity(singleQuantityData As ComponentsPartsModel)
            ' Records may only be added to component rows that were not added by hand.
            If _isUserAdd Then Throw New Exception("手动添加的实物量数据对象不允许添加单构件工程量！")
            If Not _isComponentData Then Throw New Exception("非构件数据对象不允许添加单构件工程量！")
            lisSingleQuantityData.Add(singleQuantityData)
            ' The record is also appended to each direct child, but not to deeper descendants, so
            ' a child row's list mirrors what its parent collected.
            For Each item As PhysicalQuantity In Me.ChildDatas
                item.lisSingleQuantityData.Add(singleQuantityData)
            Next
        End Sub

        ''' <summary>
        ''' Resets derived figures and records on this row and its descendants. It keeps
        ''' combineFormula, graphicFormula, set count, remark and unit, so user additions to the
        ''' formula survive a rebuild. User-added rows return at once, so neither they nor their
        ''' children are touched.
        ''' </summary>
        Friend Overridable Sub Clear()
            If _isUserAdd Then Return
            _formula = ""
            _subtotal = 0
            _total = 0
            lisSingleQuantityData.Clear()
            For Each item As PhysicalQuantity In Me.ChildDatas
                item.Clear()
            Next
        End Sub

        ''' <summary>
        ''' Detaches every child row. The count is taken once and the first child is removed each
        ''' time, which relies on Remove taking the child out of ChildDatas. A child that is a
        ''' compute-rules group component under a component parent makes Remove throw.
        ''' </summary>
        Friend Overridable Sub RemoveChildData()
            If _isUserAdd Then Return
            If Me.ChildDatas.Count = 0 Then Return
            For i As Integer = 0 To Me.ChildDatas.Count - 1
                Dim p As PhysicalQuantity = CType(ChildDatas(0), PhysicalQuantity)
                p.Remove()
            Next
        End Sub

        ''' <summary>
        ''' Copies user-entered data from another row of the same document. It returns False,
        ''' copying nothing, when the documents differ or, outside the pipe-accessory group, when
        ''' the speciality categories differ. Otherwise remark and set count are copied, and a
        ''' user-added target takes formula and figures verbatim. A graphic-based target takes only
        ''' the other row's combined formula and recomputes from its own records, so its graphic
        ''' part stays its own.
        ''' </summary>
        Friend Overridable Function CopyFrom(otherPhysical As PhysicalQuantity) As Boolean
            If Not Me._quantityItem.KindProject.SingleProject.ProjectDocument.Equals(otherPhysical._quantityItem.KindProject.SingleProject.ProjectDocument) Then Return False
            Dim ppg As AzComponentGroup = ComponentMethod.GetComponentGroupByType(otherPhysical.ComponentType)
            If ppg <> AzComponentGroup.管道附件 Then
                If Me._quantityItem.KindProject.SpecialityCategory <> otherPhysical._quantityItem.KindProject.SpecialityCategory Then Return False
            End If
            _remark = otherPhysical._remark
            _multiple = otherPhysical._multiple
            _multipleValue = otherPhysical._multipleValue

            If _isUserAdd Then
                _formula = otherPhysical._formula
                _subtotal = otherPhysical._subtotal
                _total = otherPhysical._total
            Else
                If Not otherPhysical._isUserAdd Then
                    Me.combineFormula = otherPhysical.combineFormula
                    RefreshData()
                Else
                    ' From a user-added source only the set count is taken over, so the total is
                    ' recomputed from this row's existing subtotal.
                    ReCalculate()
                End If
            End If

            ' Children are matched by position and copied only when both rows have the same
            ' non-zero number of them. The result stays True even when children are not copied or
            ' a child copy returns False.
            If Me.ChildDatas.Count > 0 AndAlso Me.ChildDatas.Count = otherPhysical.ChildDatas.Count Then
                For i As Integer = 0 To Me.ChildDatas.Count - 1
                    Dim physic1 As PhysicalQuantity = CType(ChildDatas(i), PhysicalQuantity)
                    Dim physic2 As PhysicalQuantity = CType(otherPhysical.ChildDatas(i), PhysicalQuantity)
                    physic1.CopyFrom(physic2)
                Next

            End If
            Return True
        End Function

        ''' <summary>
        ''' Removes the record from this row only; unlike AddQuantity, it does not touch child rows.
        ''' Returns False when the record is not in the list.
        ''' </summary>
        Friend Function RemoveQuantity(singleQuantity As ComponentsPartsModel) As Boolean
            Return lisSingleQuantityData.Remove(singleQuantity)
        End Function

        ''' <summary>
        ''' Appends the row as an element named "PhsyicalData" (the name is used as written) and
        ''' returns it. Flags are written for every row. Component rows also write their formulas,
        ''' figures and one Component child per single-component record, which the XmlElement
        ''' constructor reads back.
        ''' </summary>
        Friend Overridable Function WriteToXml(nodeParent As Xml.XmlElement) As Xml.XmlElement
            Dim result As Xml.XmlElement = nodeParent.OwnerDocument.CreateElement("PhsyicalData")
            result.SetAttribute("Pid", ParentID.ToString)
            result.SetAttribute("ID", ID.ToString)
            ' A row without a system writes an empty SystemId, which the XML constructor's
            ' Integer.TryParse rejects, so _system is restored as Nothing.
            If _system IsNot Nothing Then
                result.SetAttribute("SystemId", Me.System.ID.ToString)
            Else
                result.SetAttribute("SystemId", "")
            End If
            result.SetAttribute("Name", Name)
            ' Non-component rows store only identity, system, name and the flags below.
            If IsComponentData Then
                result.SetAttribute("ComputeItemName", ComputeItemName)
                result.SetAttribute("PropertyId", PropertyId.ToString)
                result.SetAttribute("Formula", Formula)
                result.SetAttribute("Subtotal", Subtotal.ToString)
                result.SetAttribute("Multiple", Multiple)
                result.SetAttribute("Total", Total.ToString)
                result.SetAttribute("Remark", Remark)
                result.SetAttribute("GraphicFormula", graphicFormula)
                result.SetAttribute("CombineFormula", combineFormula)
                For Each item As ComponentsPartsModel In lisSingleQuantityData
                    Dim nodeS As Xml.XmlElement = nodeParent.OwnerDocument.CreateElement("Component")
                    nodeS.SetAttribute("ComputeItemName", item.ComputeItemName.ToString)
                    nodeS.SetAttribute("FloorNum", item.FloorNum.ToString)
                    nodeS.SetAttribute("SystemId", item.SystemId.ToString)
                    nodeS.SetAttribute("PropertyId", item.PropertyId.ToString)
                    nodeS.SetAttribute("GraphicId", item.GraphicId)
                    nodeS.SetAttribute("Formula", item.Formula)
                    nodeS.SetAttribute("Multiple", item.Multiple.ToString)
                    result.AppendChild(nodeS)
                Next
            End If
            result.SetAttribute("IsSingleComputeRules", IsSingleComputeRules.ToString)
            result.SetAttribute("IsComponent", IsComponentData.ToString)
            result.SetAttribute("IsUserAdd", IsUserAdd.ToString)
            result.SetAttribute("Expanded", Expanded.ToString)
            nodeParent.AppendChild(result)
            Return result
        End Function

#End Region

#Region "protected"
        ''' <summary>
        ''' Builds a formula with a bracketed remark from the component passed in, following the
        ''' item's VertGxFormulaRemarkType. None returns the formula unchanged. Otherwise any
        ''' existing remark is stripped with RgxFormulaRemark; a numeric formula gets the remark
        ''' appended directly, and any other formula is wrapped by AddFormulaBracket first.
        ''' </summary>
        Private Function FormattedFormulaRemakr(singleQuantity As ComponentsPartsModel, componentData As AzComponent) As String
            If _quantityItem.VertGxFormulaRemarkType = VertGxFormulaRemarkType.None Then Return singleQuantity.Formula
            Dim remark As String = ""
            Select Case QuantityItem.VertGxFormulaRemarkType
                Case VertGxFormulaRemarkType.ComponentType
                    remark = componentData.ComponentType.ToString()
                Case VertGxFormulaRemarkType.SystemName
                    remark = componentData.Name
                Case VertGxFormulaRemarkType.EntityPackingSymbol
                    remark = "⊥"
            End Select
            Dim tempFormula As String = AzRegex.RgxFormulaRemark.Replace(singleQuantity.Formula, "")
            If remark.Length = 0 Then
                Return tempFormula
            ElseIf StringOperate.IsNumeric(tempFormula) Then
                Return tempFormula & "【" & remark & "】"
            Else
                Return StringOperate.AddFormulaBracket(tempFormula) & "【" & remark & "】"
            End If

        End Function

        ''' <summary>
        ''' Replaces every "?" in the given text with the current graphic formula without adding
        ''' brackets; for example, "?*2" with graphic formula "3+4" becomes "3+4*2".
        ''' </summary>
        Friend Function GetFillFormula(fillFormula As String) As String
            fillFormula = fillFormula.Replace("?", graphicFormula)
            Return fillFormula
        End Function


#End Region

#Region "Interface"

        ''' <summary>
        ''' The non-generic comparison delegates to CompareTo. The argument must be a
        ''' PhysicalQuantity, because the casts throw otherwise.
        ''' </summary>
        Private Function IComparable_CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
            Return CompareTo(DirectCast(obj, TreeData))
        End Function

#End Region

#Region "Property"

        <DisplayName("构件名称")>
        <Description("指示实物量数据对应的构件名称文本值。")>
        Public Overrides Property Name As String
            Get
                ' Component rows show their stored name. Other rows with a system derive the name
                ' from the system on every read, so renaming the system renames the row.
                If _isComponentData Then
                    Return MyBase.Name
                ElseIf Not _quantityItem.SumByCustomGroup AndAlso _system IsNot Nothing Then
                    ' Non-component system lines without custom grouping show the system name.
                    Return _system.Name
                ElseIf _system IsNot Nothing Then
                    ' With custom grouping, the name lists the system's ancestors, each followed
                    ' by ">", in the order GetParentDatas returns them; for ancestors A and B and
                    ' system C the result is "系统：A>B>C".
                    Dim parentNames As String = Nothing
                    For Each parentData As TreeData In DirectCast(_system, TreeData).GetParentDatas()
                        parentNames = parentNames & parentData.Name & ">"
                    Next
                    Return "系统：" & parentNames & _system.Name
                Else
                    Return MyBase.Name
                End If
            End Get
            Set(value As String)
                ' Rows without a system cannot be renamed; the assignment is silently ignored.
                If _system Is Nothing Then Return
                value = value.Trim()
                If String.IsNullOrEmpty(value) Then Throw New Exception("构件/系统名称不能为空！")
                If value = MyBase.Name Then Return
                ' For component rows the new name is written into the component model itself, as
                ' the pipe model for the two wiring types. If the model does not accept the value,
                ' the setter stops without changing anything else.
                If _isComponentData Then
                    Dim componentData As AzComponent = _quantityItem.KindProject.SingleProject.ProjectDocument.GetComponent(_propertyId)
                    If _componentType = AzComponentType.配线配管 Then
                        Dim wiringPipeData As WiringPipe = DirectCast(componentData, WiringPipe)
                        wiringPipeData.PipeModel = value
                        If wiringPipeData.PipeModel <> value Then Return
                    ElseIf _componentType = AzComponentType.金属软管配线 Then
                        Dim metalPipeData As MetalPipeWiring = DirectCast(componentData, MetalPipeWiring)
                        metalPipeData.PipeModel = value
                        If metalPipeData.PipeModel <> value Then Return
                    Else
                        componentData.Name = value
                        If componentData.Name <> value Then Return
                    End If
                    ' Renaming a pipe outside electrical projects refills whichever diameter is
                    ' zero from the other through the project's diameter mapping. In plumbing
                    ' projects it re-derives the connection type once a nominal diameter is known;
                    ' in other cases the connection type is cleared.
                    If TypeOf componentData Is Pipe AndAlso Not _quantityItem.KindProject.SpecialityCategory = AzSpecialityCategory.电气工程 Then
                        Dim pipeData As Pipe = DirectCast(componentData, Pipe)
                        Dim diameterParam As ICalcParam = Nothing
                        Dim connectParam As CalcParameter.ConduitConnectModelA = Nothing
                        If _quantityItem.KindProject.SpecialityCategory = AzSpecialityCategory.水暖工程 Then
                            Dim plumbingProject As PlumbingKindProject = DirectCast(_quantityItem.KindProject, PlumbingKindProject)
                            diameterParam = plumbingProject.ConduitDiameter
                            connectParam = plumbingProject.ConduitConnect
                        Else
                            diameterParam = DirectCast(_quantityItem.KindProject, HvacKindProject).ConduitDiameter
                        End If
                        If pipeData.OutsideDiameter = 0 Then
                            pipeData.OutsideDiameter = ComponentMethod.GetPipeDiameterMapping(diameterParam, pipeData.Material, pipeData.NormalDiameter, False)
                        ElseIf pipeData.NormalDiameter = 0 Then
                            pipeData.NormalDiameter = ComponentMethod.GetPipeDiameterMapping(diameterParam, pipeData.Material, pipeData.OutsideDiameter, True)
                        End If
                        If connectParam IsNot Nothing AndAlso pipeData.NormalDiameter > 0 Then
                            pipeData.ConnectType = connectParam.GetConnectType(pipeData.SystemType, pipeData.Material, pipeData.NormalDiameter)
                        Else
                            pipeData.ConnectType = ""
                        End If
                    End If
                    ' The edited component model is then registered under its new property key,
                    ' which may re-key this row and raise the change events.
                    UpdataComponentProperty(componentData, False)
                Else
                    ' Non-component rows rename both the row and its system.
                    MyBase.Name = value
                    If _system IsNot Nothing Then _system.Name = value
                End If
            End Set
        End Property

        <Browsable(False)>
        Public ReadOnly Property QuantityItem As PhysicalQuantityItem
            Get
                Return _quantityItem
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property System As AzSystemBase
            Get
                Return _system
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property PropertyId As Integer
            Get
                Return _propertyId
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property IsChildPhysical As Boolean
            Get
                ' True for a component row whose parent is also a component row, which is how
                ' per-record children created by AddChildSingleQuantityToPhysicalQuantityData
                ' appear.
                Return _isComponentData AndAlso
                    Me.Parent IsNot Nothing AndAlso
                    TypeOf Me.Parent Is PhysicalQuantity AndAlso
                    DirectCast(Me.Parent, PhysicalQuantity)._isComponentData
            End Get
        End Property

        <DisplayName("构件类型")>
        <Description("获取当前实物量数据对象对应的构件类型")>
        <Browsable(False)>
        Public ReadOnly Property ComponentType As AzComponentType
            Get
                Return _componentType
            End Get
        End Property

        <DisplayName("计算项目组")>
        <Description("获取当前实物量数据是否为计算规则项目组")>
        <Browsable(False)>
        Public ReadOnly Property IsComputeRulesGroup As Boolean
            Get
                Return _isComputeRulesGroup
            End Get
        End Property

        <DisplayName("单计算项目计算式")>
        <Description("获取当前实物量数据是否单计算项目计算式")>
        <Browsable(False)>
        Public ReadOnly Property IsSingleComputeRules As Boolean
            Get
                Return _isSingleComputeRules
            End Get
        End Property

        <DisplayName("计算项目")>
        <Description("获取当前数据对象计算项目")>
        Public ReadOnly Property ComputeItemName As String
            Get
                ' Non-component rows report an empty computation item. Component rows report the
                ' enum name, which AddChildSingleQuantityToPhysicalQuantityData compares with each
                ' record's item.
                Dim result As String = String.Empty
                If Not _isComponentData Then
                    Return result
                Else
                    result = _computeItemName.ToString()
                    Return result
                End If
            End Get
        End Property

        <DisplayName("计算式")>
        <Description("获取当前数据对象计算表达式")>
        Public Property Formula As String
            Get
                Return _formula
            End Get
            Set(value As String)
                ' The new formula must still contain the graphic formula text. Everything around
                ' its first occurrence counts as user addition and is saved in combineFormula with
                ' "?" in its place, so "2*(3+4)" with graphic formula "3+4" stores "2*(?)".
                ' User-added rows keep their combined formula as it is. An expression
                ' CalcSimpleStrValue7 cannot evaluate throws with its error text.
                value = value.Trim()
                If Not value.Contains(graphicFormula) Then Throw New Exception("不允许在图形计算式中间插入新的计算表达式！")
                Dim errorText As String = Nothing
                If Not StringOperate.CalcSimpleStrValue7(value, _subtotal, errorText) Then Throw New Exception("计算式输入不合法：" & errorText & "！")
                If Not _isUserAdd Then combineFormula = StringOperate.ReplaceFirstMatch(value, graphicFormula, "?")
                _formula = value
                ' The subtotal is rounded to CalcDigit places before the total is computed from
                ' it.
                _subtotal = Math.Round(_subtotal, CInt(_quantityItem.KindProject.SingleProject.CalcDigit))
                ReCalculate()
                ' The same formula, combined formula and subtotal are pushed to each direct child
                ' and, when the parent is a component row, to the parent. Each of these recomputes
                ' its own total with its own set count; siblings are not updated.
                For Each item As PhysicalQuantity In Me.ChildDatas
                    item._formula = _formula
                    item.combineFormula = combineFormula
                    item._subtotal = _subtotal
                    item.ReCalculate()
                Next
                If Me.Parent IsNot Nothing AndAlso TypeOf Me.Parent Is PhysicalQuantity Then
                    Dim parentData As PhysicalQuantity = DirectCast(Me.Parent, PhysicalQuantity)
                    If parentData._isComponentData Then
                        parentData._formula = _formula
                        parentData.combineFormula = combineFormula
                        parentData._subtotal = _subtotal
                        parentData.ReCalculate()
                    End If
                End If
            End Set
        End Property

        <DisplayName("RTF计算式")>
        <Description("获取或设置当前数据对象以RTF格式化编码的计算式。")>
        Public Property RtfFormula As String
            Get
                ' RTF output wraps the text in rtfHeaderCode and closes it with \part}. User-added
                ' rows are shown wholly in the user color, a bare "?" shows only the formula in
                ' the default color, and an empty combined formula gives an empty string.
                If Not _isComponentData Then
                    Return ""
                ElseIf _isUserAdd Then
                    Return rtfHeaderCode & "\cf1 " & ConvertTextToRtf(_formula) & "\part}"
                ElseIf combineFormula = "?" Then
                    Return rtfHeaderCode & "\cf0 " & ConvertTextToRtf(_formula) & "\part}"
                ElseIf combineFormula.Length = 0 Then
                    Return ""
                Else
                    ' Otherwise the user parts around the first "?" are italic in color 1 and the
                    ' graphic formula is plain in color 0. For combined formula "2*?+1" the output
                    ' is italic "2*", then the plain graphic formula, then italic "+1". A combined
                    ' formula without "?" is shown wholly plain.
                    Dim index As Integer = combineFormula.IndexOf("?"c)
                    If index = -1 Then
                        Return rtfHeaderCode & "\i0\cf0 " & ConvertTextToRtf(combineFormula) & "\part}"
                    ElseIf index = 0 Then
                        Dim rtfText As String = rtfHeaderCode & "\cf0 " & ConvertTextToRtf(graphicFormula)
                        Return rtfText & "\i\cf1 " & ConvertTextToRtf(combineFormula.Substring(1)) & "\part}"
                    Else
                        Dim rtfText As String = rtfHeaderCode & "\i\cf1 " & ConvertTextToRtf(combineFormula.Substring(0, index))
                        rtfText = rtfText & "\i0\cf0 " & ConvertTextToRtf(graphicFormula)
                        If index = combineFormula.Length - 1 Then
                            Return rtfText & "\part}"
                        Else
                            Return rtfText & "\i\cf1 " & ConvertTextToRtf(combineFormula.Substring(index + 1)) & "\part}"
                        End If
                    End If
                End If
            End Get
            Set(value As String)
                ' Setting strips the RTF back to text and goes through the Formula setter, so the
                ' same validation and propagation apply.
                Formula = StringOperate.ConvertRtfToText(value)
            End Set
        End Property

        <DisplayName("小计")>
        <Description("获取当前数据对象工程量小计值，该值由""Formula""属性决定，当""Formula""表达式不产生值时，该值为0")>
        Public ReadOnly Property Subtotal As Double
            Get
                Return _subtotal
            End Get
        End Property

        <DisplayName("套数")>
        <Description("获取或设置当前工程量套数表达式，表达式计算值必须大于等于0。")>
        Public Property Multiple As String
            Get
                Return _multiple
            End Get
            Set(value As String)
                ' The set count text is trimmed. Empty and "1" both mean no multiplier and are
                ' stored as the empty string with value 1, so ExistCustomerData does not count
                ' them as user data. Any other text must evaluate through CalcSimpleStrValue3, or
                ' the setter throws and the old count stays in place.
                value = value.Trim()
                If value = _multiple Then Return
                Dim tempValue As Double
                If String.IsNullOrEmpty(value) OrElse value = "1" Then
                    _multiple = ""
                    _multipleValue = 1
                    ReCalculate()
                Else
                    If StringOperate.CalcSimpleStrValue3(value, tempValue) Then
                        _multiple = value
                        _multipleValue = tempValue
                        ReCalculate()
                    Else
                        Throw New Exception("套数表达式""" & value & """输入有误！")
                    End If
                End If
            End Set
        End Property

        <DisplayName("合计")>
        <Description("获取当前数据对象工程量合计值，该值由""小计×套数""计算所得")>
        Public ReadOnly Property Total As Double
            Get
                Return _total
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property IsComponentData As Boolean
            Get
                Return _isComponentData
            End Get
        End Property

        <DisplayName("单位")>
        Public Property Unit As String
            Get
                ' Without an explicit unit, point components and pipe accessories read "计量单位" from
                ' the component's own property table. Other types use the configured unit of their
                ' component type.
                If String.IsNullOrEmpty(_unit) Then
                    If _componentType = AzComponentType.点 OrElse
                        ComponentMethod.GetComponentGroupByType(_componentType) = AzComponentGroup.管道附件 Then
                        Return _quantityItem.KindProject.GetComponentById(_propertyId).GetComponentProperty()("计量单位")
                    Else
                        Return BaseConfig.GetComponentConfig(_componentType).Unit
                    End If
                Else
                    Return _unit
                End If
            End Get
            Set(value As String)
                value = value.Trim()
                If String.IsNullOrEmpty(value) OrElse value = _unit Then Return
                ' For user-added pipe accessories the unit lives in the component's properties. A
                ' component rebuilt with the new value is passed to UpdataComponentProperty, and
                ' _unit is kept only when that re-keying succeeds. Empty values and the current
                ' unit are ignored.
                If _isUserAdd AndAlso ComponentMethod.GetComponentGroupByType(_componentType) = AzComponentGroup.管道附件 Then
                    Dim properties As Dictionary(Of String, String) = _quantityItem.KindProject.GetComponentById(_propertyId).GetComponentProperty()
                    properties("计量单位") = value
                    Dim newComponent As AzComponent = ComponentMethod.CreateComponent(properties)
                    If UpdataComponentProperty(newComponent, False) Then _unit = value
                Else
                    _unit = value
                End If
            End Set
        End Property

        <DisplayName("备注")>
        Public Property Remark As String
            Get
                Return _remark
            End Get
            Set(value As String)
                ' Remarks are kept only on component rows; on other rows the assignment is
                ' ignored.
                If _isComponentData Then _remark = value.Trim()
            End Set
        End Property

        <Browsable(False)>
        Public ReadOnly Property IsUserAdd As Boolean
            Get
                Return _isUserAdd
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property SingleQuantityItem As ObjectModel.ReadOnlyCollection(Of ComponentsPartsModel)
            Get
                ' Read-only view over the live record list, so it reflects later AddQuantity,
                ' RemoveQuantity and Clear calls.
                Return _singleQuantityItem
            End Get
        End Property

        ''' <summary>
        ''' Defaults to False. The constructors set it, all but one to True, and the XML constructor
        ''' reads it from the element.
        ''' </summary>
        <Browsable(False)>
        Public Property Expanded As Boolean

#End Region

#Region "Public"

        ''' <summary>
        ''' Rows are never created by name; this overload always throws.
        ''' </summary>
        Public Overrides Function AddChildData(dataName As String) As TreeData
            Throw New Exception("实物量数据对象不允许添加子级数据！")
        End Function

        Public Overrides Sub AddChildData(childData As TreeData, Optional recursive As Boolean = True)
            ' Only children of exactly the same runtime type are accepted, so a derived row type
            ' cannot be mixed with its base type on one level.
            If childData.GetType() Is Me.GetType() Then
                MyBase.AddChildData(childData, recursive)
            Else
                If _isUserAdd Then Throw New Exception("手动添加的数据对象不允许添加子级数据！")
                Throw New Exception("实物量数据对象的子级数据对象的类型必须与父级数据对象类型保持一致！")
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds one child per single-component record, but only for a component row that is not
        ''' itself a single-compute entry; other rows return Nothing. Existing children are removed
        ''' first, and only records whose computation item matches this row's are used.
        ''' </summary>
        Public Overridable Function AddChildSingleQuantityToPhysicalQuantityData() As List(Of PhysicalQuantity)
            Dim result As List(Of PhysicalQuantity) = Nothing
            If IsComponentData AndAlso Not IsSingleComputeRules Then
                RemoveChildData()
                result = New List(Of PhysicalQuantity)
                Dim parentData As PhysicalQuantity = Me
                Dim childData As PhysicalQuantity = Nothing
                For Each item As ComponentsPartsModel In lisSingleQuantityData
                    If item.ComputeItemName.ToString() = parentData.ComputeItemName Then
                        ' Each child is a single-compute entry holding only its own record. Its
                        ' Formula is set before it is attached, so the setter's step that copies
                        ' into a component parent does not overwrite this row's formula at that
                        ' point.
                        childData = New PhysicalQuantity(QuantityItem, Me.System, PropertyId, False, True, False)
                        childData.AddQuantity(item)
                        childData.Formula = item.Formula
                        parentData.AddChildData(childData, True)
                        result.Add(childData)
                    End If
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' Orders rows. Component rows compare by their components, and any component row sorts
        ''' after any non-component row. Non-component rows use the temporary system order when
        ''' custom grouping is on and both have systems, and otherwise orderId, then Name.
        ''' </summary>
        Public Overrides Function CompareTo(other As TreeData) As Integer
            Dim temp As PhysicalQuantity = DirectCast(other, PhysicalQuantity)
            If _isComponentData AndAlso temp._isComponentData Then
                Dim component1 As AzComponent = Me._quantityItem.KindProject.GetComponentById(Me.PropertyId)
                Dim component2 As AzComponent = Me._quantityItem.KindProject.GetComponentById(temp._propertyId)
                Return component1.CompareTo(component2)
            ElseIf _isComponentData Then
                Return 1
            ElseIf temp._isComponentData Then
                Return -1
            Else
                If Me._quantityItem.SumByCustomGroup AndAlso
                    Me._system IsNot Nothing AndAlso
                    temp._system IsNot Nothing Then
                    Dim result1 As Integer = Me._quantityItem.GetSystemTempOrderId(Me._system.ID)
                    Dim result2 As Integer = Me._quantityItem.GetSystemTempOrderId(temp._system.ID)
                    Return result1.CompareTo(result2)
                End If
                Dim result As Integer = orderId.CompareTo(temp.orderId)
                ' Name ties are broken with String.CompareTo, which is culture-sensitive.
                If result = 0 Then result = Name.CompareTo(other.Name)
                Return result
            End If

        End Function

        ''' <summary>
        ''' Applies data saved by SerializeToXmlNode only when its ComponentType attribute equals
        ''' this row's type, returning False otherwise. Values go through the property setters, so
        ''' an invalid formula or set count throws, and the stored Subtotal and Total are replaced
        ''' by recomputation. Each of the five attributes read must be present.
        ''' </summary>
        Public Overridable Function DeserializeFromXmlNode(xmlNode As XElement) As Boolean
            If xmlNode.Attribute("ComponentType").Value <> _componentType.ToString() Then
                Return False
            Else
                Formula = xmlNode.Attribute("Formula").Value
                Multiple = xmlNode.Attribute("Multiple").Value
                Remark = xmlNode.Attribute("Remark").Value
                Unit = xmlNode.Attribute("Unit").Value
                ReCalculate()
                Return True
            End If
        End Function

        ''' <summary>
        ''' Reports whether the row holds anything a user entered: being added by hand, additions
        ''' around the graphic formula, a set count other than 1, or a remark. The unit is not
        ''' considered.
        ''' </summary>
        Public Overridable Function ExistCustomerData() As Boolean
            If _isUserAdd OrElse combineFormula <> "?" Then
                Return True
            ElseIf _multiple.Length <> 0 Then
                Return True
            ElseIf String.IsNullOrEmpty(_remark) Then
                Return False
            Else
                Return True
            End If
        End Function

        Public Overridable Function GetDisplayName() As String
            ' Component rows prefer the component's own display name and fall back to Name when
            ' the key no longer resolves.
            If _isComponentData Then
                Dim componentData As AzComponent = _quantityItem.KindProject.GetComponentById(_propertyId)
                If componentData Is Nothing Then
                    Return Name
                Else
                    Return componentData.GetDisplayName()
                End If
            Else
                Return Name
            End If
        End Function

        ''' <summary>
        ''' Returns the numeric user additions around the graphic placeholder, suffix first. For
        ''' "2*?+1.5", the text after the last "?" loses its leading non-digits to give "1.5", and
        ''' the text before the first "?" loses its trailing non-digits to give "2". Parts left
        ''' empty are omitted, and a bare "?" yields an empty array.
        ''' </summary>
        Public Function GetUserFormula() As String()
            Dim result As New List(Of String)(2)
            If combineFormula <> "?" Then
                Dim matchEnd As Match = Regex.Match(combineFormula, "\?(?<A>[^\?]+)$")
                Dim matchStart As Match = Regex.Match(combineFormula, "^(?<A>[^\?]+)\?")
                If matchEnd.Success Then
                    Dim suffixFormula As String = Regex.Replace(matchEnd.Groups("A").Value, "^\D*", "")
                    If Not String.IsNullOrEmpty(suffixFormula) Then result.Add(suffixFormula)
                End If
                If matchStart.Success Then
                    Dim prefixFormula As String = Regex.Replace(matchStart.Groups("A").Value, "\D*$", "")
                    If Not String.IsNullOrEmpty(prefixFormula) Then result.Add(prefixFormula)
                End If
            End If
            Return result.ToArray()
        End Function

        ''' <summary>
        ''' Adds a remark to a single-component formula only for vertical graphics; other records
        ''' keep their formula. ComponentType and SystemName need the connected component and fall
        ''' back to the raw formula when none is found. ClearRemark only strips an existing remark,
        ''' and any other type leaves the formula unchanged.
        ''' </summary>
        Public Function GetSingleQuantityFormattedFormula(singleQuantity As ComponentsPartsModel) As String
            If Not _quantityItem.IsVertGxGraphic(CStr(singleQuantity.GraphicId)) Then
                Return singleQuantity.Formula
            Else
                Dim remarkText As String = Nothing
                Dim tempFormula As String
                Select Case QuantityItem.VertGxFormulaRemarkType
                    Case VertGxFormulaRemarkType.ComponentType
                        Dim typeComponent As AzComponent = Nothing
                        If _quantityItem.GetVertGxConnectComponent(CStr(singleQuantity.GraphicId), typeComponent) AndAlso typeComponent IsNot Nothing Then
                            remarkText = typeComponent.ComponentType.ToString()
                        Else
                            Return singleQuantity.Formula
                        End If
                    Case VertGxFormulaRemarkType.SystemName
                        Dim nameComponent As AzComponent = Nothing
                        If _quantityItem.GetVertGxConnectComponent(CStr(singleQuantity.GraphicId), nameComponent) AndAlso nameComponent IsNot Nothing Then
                            remarkText = nameComponent.Name
                        Else
                            Return singleQuantity.Formula
                        End If
                    Case VertGxFormulaRemarkType.EntityPackingSymbol
                        remarkText = "⊥"
                    Case VertGxFormulaRemarkType.ClearRemark
                        Return AzRegex.RgxFormulaRemark.Replace(singleQuantity.Formula, "")
                    Case Else
                        Return singleQuantity.Formula
                End Select
                ' Any old remark is removed before the new one is appended, so repeated formatting
                ' does not stack remarks. A numeric formula is followed directly by 【remark】;
                ' others are wrapped by AddFormulaBracket first.
                tempFormula = AzRegex.RgxFormulaRemark.Replace(singleQuantity.Formula, "")
                If String.IsNullOrEmpty(remarkText) Then
                    Return tempFormula
                ElseIf StringOperate.IsNumeric(tempFormula) Then
                    Return tempFormula & "【" & remarkText & "】"
                Else
                    Return StringOperate.AddFormulaBracket(tempFormula) & "【" & remarkText & "】"
                End If
            End If
        End Function

        ''' <summary>
        ''' Children cannot be inserted at a position; this always throws.
        ''' </summary>
        Public Overrides Sub InsertChildData(newData As TreeData, oldData As TreeData, isBefore As Boolean, Optional recursive As Boolean = True)
            Throw New Exception("实物量数据对象不允许插入子级数据！")
        End Sub

        ''' <summary>
        ''' Rebuilds the graphic formula from the single-component records, recomputes the figures,
        ''' then refreshes every child. User-added rows only recompute their total and do not
        ''' recurse.
        ''' </summary>
        Public Sub RefreshData()
            If _isUserAdd Then
                ReCalculate()
            Else
                ' With no records, only the formula and subtotal are cleared before the children
                ' are refreshed.
                If lisSingleQuantityData.Count = 0 Then
                    _formula = ""
                    _subtotal = 0
                Else
                    ' Records are grouped first by their integer set count, then by formatted
                    ' formula with a repeat count; records with negative quantity or an empty
                    ' formula are skipped. For example, two records "3.5" with set count 1 and one
                    ' record "2" with set count 2 give {1: {"3.5": 2}, 2: {"2": 1}}.
                    Dim formulaGroups As New Dictionary(Of Integer, Dictionary(Of String, Integer))
                    For Each item As ComponentsPartsModel In lisSingleQuantityData
                        If Not (item.Quantity < 0 OrElse item.Formula.Length = 0) Then
                            Dim formattedFormula As String = GetSingleQuantityFormattedFormula(item)
                            If Not formulaGroups.ContainsKey(item.Multiple) Then formulaGroups.Add(item.Multiple, New Dictionary(Of String, Integer))
                            If formulaGroups(item.Multiple).ContainsKey(formattedFormula) Then
                                formulaGroups(item.Multiple)(formattedFormula) += 1
                            Else
                                formulaGroups(item.Multiple).Add(formattedFormula, 1)
                            End If
                        End If
                    Next
                    Dim graphic As String = Nothing
                    ' Each formula is merged with its repeat count through CombineFormula, and a
                    ' group's formulas are joined with "+". The joined text is then merged with
                    ' the group's set count, and the groups are joined with "+" as well. Mid(...,
                    ' 2) drops the leading "+" that each concatenation starts with.
                    For Each group As KeyValuePair(Of Integer, Dictionary(Of String, Integer)) In formulaGroups
                        Dim groupFormula As String = Nothing
                        For Each formulaCount As KeyValuePair(Of String, Integer) In group.Value
                            groupFormula = groupFormula & "+" & StringOperate.CombineFormula(formulaCount.Key, formulaCount.Value, 1)
                        Next
                        graphic = graphic & "+" & StringOperate.CombineFormula(Mid(groupFormula, 2), 1, group.Key)
                    Next
                    graphic = Mid(graphic, 2)
                    Dim errorText As String = Nothing
                    ' The graphic text replaces every "?" in the combined formula, and the result
                    ' is evaluated. graphicFormula is stored only if evaluation succeeds;
                    ' otherwise an exception carrying the evaluator's error is thrown and the old
                    ' graphic formula is kept.
                    Dim fullFormula As String = combineFormula.Replace("?", graphic)
                    If StringOperate.CalcSimpleStrValue7(fullFormula, _subtotal, errorText) Then
                        graphicFormula = graphic
                        ' The visible formula is rewritten only for non-component or
                        ' single-compute rows; other component rows keep their _formula while
                        ' their subtotal is updated.
                        If Not IsComponentData OrElse IsSingleComputeRules Then _formula = fullFormula
                        _subtotal = Math.Round(_subtotal, CInt(_quantityItem.KindProject.SingleProject.CalcDigit))
                        ReCalculate()
                    Else
                        Throw New Exception("由单构件计算式合并实物量计算式失败，错误有计算""" & _formula & """产生，错误信息为：" & errorText & "！")
                    End If
                End If
                For Each item As PhysicalQuantity In Me.ChildDatas
                    item.RefreshData()
                Next
            End If
        End Sub

        ''' <summary>
        ''' 获取或设置RTF计算式的字体大小。
        ''' </summary>
        Public Shared Property FormulaFontSize As Integer
            Get
                ' The font size is the \fs value at the end of the header divided by two, because
                ' RTF sizes are in half points: \fs18 reads as 9, and setting 10 writes \fs20.
                Dim match As Match = Regex.Match(rtfHeaderCode, "fs(?<A>\d+)$")
                Return CInt(CInt(match.Groups("A").Value) / 2)
            End Get
            Set(value As Integer)
                rtfHeaderCode = Regex.Replace(rtfHeaderCode, "\\fs\d+$", "\fs" & (value * 2).ToString)
            End Set
        End Property

        ''' <summary>
        ''' 获取或设置RTF计算式用户添加部分的背景颜色。
        ''' </summary>
        Public Shared Property UserFormulaColor As Drawing.Color
            Get
                ' Reads and writes the single color table entry that \cf1 selects for user-added
                ' text; with the initial header it reads red 192, green 64, blue 0. Alpha is
                ' ignored.
                Dim match As Match = Regex.Match(rtfHeaderCode, "\\red(?<A>\d+)\\green(?<B>\d+)\\blue(?<C>\d+)")
                Return Drawing.Color.FromArgb(CInt(match.Groups("A").Value), CInt(match.Groups("B").Value), CInt(match.Groups("C").Value))
            End Get
            Set(value As Drawing.Color)
                Dim newC As String = "\red" & value.R.ToString & "\green" & value.G.ToString & "\blue" & value.B.ToString
                rtfHeaderCode = Regex.Replace(rtfHeaderCode, "\\red\d+\\green\d+\\blue\d+", newC)
            End Set
        End Property

        ''' <summary>
        ''' 删除当前实物量数据项，仅当前数据为手动添加的实物量数据时，该方法才起作用。
        ''' </summary>
        Public Overrides Sub Remove(Optional recursive As Boolean = False)
            ' A component row under a component parent that is also flagged as a compute-rules
            ' group cannot be removed directly; every other row goes to the base removal.
            If IsChildPhysical AndAlso IsComputeRulesGroup Then
                Throw New Exception("不允许直接删除子级构件对应的实物量数据项！")
            End If
            MyBase.Remove(recursive)
        End Sub

        ''' <summary>
        ''' 将当前实物量数据转换为XML节点。
        ''' </summary>
        Public Overridable Function SerializeToXmlNode() As XElement
            ' Emits an element with the row's user-facing values and one Property child per entry
            ' of its component's property table. DeserializeFromXmlNode reads the values back but
            ' not the Property children. PropertyId must resolve to a component.
            Dim nodeS As XElement = New XElement("PhysicalData")
            With nodeS
                .SetAttributeValue("ComputeItemName", ComputeItemName)
                .SetAttributeValue("Formula", Formula)
                .SetAttributeValue("Subtotal", Subtotal)
                .SetAttributeValue("Multiple", Multiple)
                .SetAttributeValue("Total", Total)
                .SetAttributeValue("Remark", Remark)
                .SetAttributeValue("Unit", Unit)
                .SetAttributeValue("ComponentType", ComponentType)
            End With
            Dim dic As Dictionary(Of String, String) = QuantityItem.KindProject.GetComponentById(PropertyId).GetComponentProperty
            For Each item As KeyValuePair(Of String, String) In dic
                Dim nodeP As New XElement("Property")
                nodeP.SetAttributeValue("Name", item.Key)
                nodeP.SetAttributeValue("Value", item.Value)
                nodeS.Add(nodeP)
            Next
            Return nodeS
        End Function

        Public Overrides Function ToString() As String
            ' Debug text with name, property key, parent and own IDs, and the number of records.
            Return String.Format("{0}({1})，Pid:{2}，ID:{3}，Count={4}", Name, _propertyId, ParentID, ID, lisSingleQuantityData.Count)
        End Function

        ''' <summary>
        ''' Re-keys the row after its component's properties change and returns whether it did. The
        ''' key is the component's property hash. An unchanged hash returns True at once, and a type
        ''' mismatch returns False except for 配线 rows. Plain rows take the key returned by
        ''' AddComponentProperty2, while a 配线 row under a component parent re-keys the parent
        ''' instead and takes its own key from the parent's sub-property ids.
        ''' </summary>
        Public Overridable Function UpdataComponentProperty(componentData As AzComponent, Optional isCommonSet As Boolean = False) As Boolean
            If _componentType <> AzComponentType.配线 AndAlso
                componentData.ComponentType <> _componentType Then Return False
            Dim parentTempData As PhysicalQuantity = Nothing
            Dim newHashCode As Integer = componentData.GetPropertyHash
            If _componentType = AzComponentType.配线 AndAlso
                Me.Parent IsNot Nothing AndAlso
                TypeOf Me.Parent Is PhysicalQuantity Then
                parentTempData = CType(Me.Parent, PhysicalQuantity)
                If parentTempData._isComponentData Then
                    ' A 配线 child whose parent already has the new hash has nothing to change.
                    If parentTempData._propertyId = newHashCode Then Return False
                Else
                    parentTempData = Nothing
                End If
            End If

            ' Returning True here lets callers such as the Unit setter treat an unchanged property
            ' set as success.
            If _propertyId = newHashCode Then Return True

            Dim eventArg1 As PhysicalQuantityPropertyChangingEventArgs = Nothing
            If parentTempData Is Nothing Then
                eventArg1 = New PhysicalQuantityPropertyChangingEventArgs(Me, newHashCode)
            Else
                eventArg1 = New PhysicalQuantityPropertyChangingEventArgs(parentTempData, newHashCode)
            End If
            ' isCommonSet skips the changing event entirely; otherwise a handler that sets Cancel
            ' stops the change before any key is replaced.
            If Not isCommonSet Then
                _quantityItem.KindProject.SingleProject.ProjectDocument.OnPhysicalQuantityPropertyChanging(eventArg1)
                If eventArg1.Cancel Then Return False
            End If
            Dim eventArg2 As PhysicalQuantityPropertyChangedEventArgs = Nothing
            If parentTempData Is Nothing Then
                ' The changed event carries the old key, which is read before it is replaced.
                eventArg2 = New PhysicalQuantityPropertyChangedEventArgs(Me, _propertyId)
                _propertyId = _quantityItem.KindProject.SingleProject.ProjectDocument.AddComponentProperty2(componentData.GetComponentProperty)

                ' A general wiring row with exactly one 配线 child also re-points that child to the
                ' matching sub-property id of the new key: index 2 for 配线配管 and 金属软管配线, index 1
                ' for 普通配线.
                If TypeOf componentData Is GeneralWiring AndAlso
                    Me.ChildDatas.Count = 1 Then
                    Dim subD As ElectricPhysicalQuantity = DirectCast(Me.ChildDatas(0), ElectricPhysicalQuantity)
                    If subD.ComponentType = AzComponentType.配线 Then
                        Dim subIDs As Integer() = _quantityItem.KindProject.SingleProject.ProjectDocument.GetComponentSubPropertyId(eventArg1.NewPropertyId)
                        If ComponentType = AzComponentType.配线配管 OrElse
                            ComponentType = AzComponentType.金属软管配线 Then
                            subD._propertyId = subIDs(2)
                        ElseIf ComponentType = AzComponentType.普通配线 Then
                            subD._propertyId = subIDs(1)
                        End If
                    End If
                End If
            ElseIf parentTempData.IsComponentData Then
                ' The property set is registered under the key carried by the changing event, and
                ' this child takes sub-id 2 or 1 depending on the parent's type. Other parent
                ' types return False before the changed notifications are raised.
                If parentTempData.ComponentType = AzComponentType.配线配管 Then
                    _quantityItem.KindProject.SingleProject.ProjectDocument.AddComponentProperty(componentData.GetComponentProperty, eventArg1.NewPropertyId)
                    _propertyId = _quantityItem.KindProject.SingleProject.ProjectDocument.GetComponentSubPropertyId(eventArg1.NewPropertyId)(2)
                ElseIf parentTempData.ComponentType = AzComponentType.普通配线 Then
                    _quantityItem.KindProject.SingleProject.ProjectDocument.AddComponentProperty(componentData.GetComponentProperty, eventArg1.NewPropertyId)
                    _propertyId = _quantityItem.KindProject.SingleProject.ProjectDocument.GetComponentSubPropertyId(eventArg1.NewPropertyId)(1)
                Else
                    Return False
                End If

                ' The parent is the row reported as changed, with its old key.
                eventArg2 = New PhysicalQuantityPropertyChangedEventArgs(parentTempData, parentTempData._propertyId)
                parentTempData._propertyId = eventArg1.NewPropertyId
            Else
                eventArg2 = New PhysicalQuantityPropertyChangedEventArgs(Me, _propertyId)
                _propertyId = eventArg1.NewPropertyId
            End If
            '更新Name
            Select Case ComponentType
                ' Row names follow the component: the pipe model for the two pipe-wiring types,
                ' unchanged for 配线 and 普通配线, and the component name otherwise.
                Case AzComponentType.配线配管
                    MyBase.Name = DirectCast(componentData, WiringPipe).PipeModel
                Case AzComponentType.金属软管配线
                    MyBase.Name = DirectCast(componentData, MetalPipeWiring).PipeModel
                Case AzComponentType.配线, AzComponentType.普通配线

                Case Else
                    MyBase.Name = componentData.Name
            End Select
            ' The quantity item is notified before the document raises its changed event.
            Me._quantityItem.HandlePhysicalQuantityPropertyChanged(eventArg2)

            Me._quantityItem.KindProject.SingleProject.ProjectDocument.OnPhysicalQuantityPropertyChanged(eventArg2)
            Return True
        End Function

#End Region

#Region "Vriable"

        ''' <summary>
        ''' Formula text generated from the single-component records by RefreshData; edits through
        ''' Formula must keep it intact.
        ''' </summary>
        Private graphicFormula As String = ""
        ''' <summary>
        ''' Full formula with "?" standing for graphicFormula; a bare "?" means there are no user
        ''' additions. RefreshData substitutes into it, and the Formula setter rebuilds it.
        ''' </summary>
        Private combineFormula As String = "?"
        ''' <summary>
        ''' 获取单构件工程量列表。
        ''' </summary>
        Private ReadOnly lisSingleQuantityData As New List(Of ComponentsPartsModel)

#Region "计算项目公式"
        ''' <summary>
        ''' Sort key for grouping rows, set only by the group constructor: floors use their number
        ''' and the undefined region uses 100.
        ''' </summary>
        Private ReadOnly orderId As SByte
        Private ReadOnly _computeItemName As ComputationalItemType
        ''' <summary>
        ''' Key of the component property set this row stands for; UpdataComponentProperty replaces
        ''' it whenever the properties change.
        ''' </summary>
        Private _propertyId As Integer
        Private _formula As String = ""
        Private _remark As String = ""
        Private _unit As String = ""
        ''' <summary>
        ''' Set count text, empty when the count is 1. _multipleValue holds its evaluated value and
        ''' is what ReCalculate multiplies by.
        ''' </summary>
        Private _multiple As String = ""
        Private _multipleValue As Double = 1
        Private _subtotal As Double
        Private _total As Double
        Private ReadOnly _system As AzSystemBase
        ''' <summary>
        ''' Distinguishes component rows, which carry formulas and records, from grouping and system
        ''' rows, which carry only names.
        ''' </summary>
        Private ReadOnly _isComponentData As Boolean
        ''' <summary>
        ''' Marks rows added by hand. They keep their own formula and figures, reject
        ''' single-component records, and are skipped by Clear and RemoveChildData.
        ''' </summary>
        Private ReadOnly _isUserAdd As Boolean
        Private ReadOnly _quantityItem As PhysicalQuantityItem
        Private ReadOnly _componentType As AzComponentType
        Private ReadOnly _singleQuantityItem As New ObjectModel.ReadOnlyCollection(Of ComponentsPartsModel)(lisSingleQuantityData)
        ''' <summary>
        ''' 指示是否为计算规则的组。
        ''' </summary>
        Private ReadOnly _isComputeRulesGroup As Boolean
        ''' <summary>
        ''' 指示是否为单计算项目计算式对应的单构件数据。
        ''' </summary>
        Private ReadOnly _isSingleComputeRules As Boolean

#End Region

#End Region


    End Class

End Namespace
