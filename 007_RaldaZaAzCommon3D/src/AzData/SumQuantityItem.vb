' Builds and keeps the summed quantity items of one drawing kind project. Physical quantities of
' components are grouped by property id into SumQuantityData items, and components that transfer
' into other component ids are merged into those targets. Extra convert items (supports, paint,
' insulation, protective layer) are then derived for electric, plumbing or HVAC projects, and
' property items can be regrouped under matched sum conditions. The private
' RefreshQuantity(IEnumerable) does the whole pass; the other two RefreshQuantity overloads and
' ReadFromXml only choose which physical quantities feed it. lisSumQuantity is the visible list,
' while id-keyed dictionaries keep origin, convert and condition items and condition matches
' across refreshes so existing objects are refilled rather than replaced. WriteToXml persists that
' state and WriteToExcel writes the list into a five-column worksheet.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Xml
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.NetExtension
Imports RaldaZa.NetExtension.DataEx
Imports DevExpress.Spreadsheet

Namespace AzData

    ''' <summary>
    ''' Exposes lisSumQuantity to data binding through IListSource.GetList and reads and writes its
    ''' state as project XML through IProjectDocumentXml; instances are created only inside the
    ''' assembly with the owning kind project.
    ''' </summary>
    Public Class SumQuantityItem
        Implements System.ComponentModel.IListSource, IProjectDocumentXml

#Region "全局变量"

        ''' <summary>
        ''' 真实汇总的工程量数据
        ''' </summary>
        Private ReadOnly lisSumQuantity As New List(Of SumQuantityData)

        ''' <summary>
        ''' Items built straight from physical quantities, keyed by property id, plus transfer
        ''' targets merged in during RefreshQuantity; Clear empties each item but keeps the entries,
        ''' so later refreshes refill the same objects and only IsSumAllPhysical refreshes drop
        ''' empty ones.
        ''' </summary>
        Private ReadOnly dicOriginSumQuantity As New Dictionary(Of Integer, SumQuantityData)
        ''' <summary>
        ''' Derived support, paint, insulation and protective-layer items keyed by the property id
        ''' returned from AddComponentProperty; entries persist between refreshes, are updated with
        ''' CopyFrom when the same key comes back and are removed when a refresh no longer produces
        ''' it.
        ''' </summary>
        Private ReadOnly dicConvertSumQuantity As New Dictionary(Of Integer, SumQuantityData)
        ''' <summary>
        ''' Items created by ResummarizeByCondition, keyed by condition ID; an entry is cleared and
        ''' reused when its condition matches again and removed when no property item matches it any
        ''' more.
        ''' </summary>
        Private ReadOnly dicConditionSumQuantity As New Dictionary(Of Integer, SumQuantityData)

        ''' <summary>
        ''' Condition matches keyed by their ID: ReadFromXml fills it from MatchDatas,
        ''' ResummarizeByCondition rebuilds it from scratch on every conditional refresh, and
        ''' WriteToXml saves it; ResummarizeByCondition also uses its keys to tell condition items
        ''' from pass-through items.
        ''' </summary>
        Private ReadOnly dicSumConditionMapping As New Dictionary(Of Integer, SumConditionMatch)

        ''' <summary>
        ''' True when the most recent id-filtered refresh was called with Nothing, meaning every
        ''' component physical quantity was summed; the overload fed by RefreshQuantity() leaves it
        ''' unchanged.
        ''' </summary>
        Private _sumAllPhysical As Boolean

#End Region

        ''' <summary>
        ''' 工程量数据对应的图纸信息
        ''' </summary>
        Public ReadOnly Property KindProjData As KindProjectBase

        Public ReadOnly Property IsSumAllPhysical As Boolean
            Get
                ' Empty origin items are deleted only when the last refresh covered all physical
                ' data and the physical item collection itself has IsClearUnUserData set;
                ' otherwise they stay in dicOriginSumQuantity for reuse.
                Return _sumAllPhysical AndAlso _KindProjData.PhysicalQuantityItem.IsClearUnUserData
            End Get
        End Property

        ''' <summary>
        ''' A read-only view over the live list, not a copy, so it reflects every later Clear, Add
        ''' and Sort while keeping callers from changing the list.
        ''' </summary>
        Private ReadOnly _item As New ReadOnlyCollection(Of SumQuantityData)(lisSumQuantity)

        Public ReadOnly Property Item As ReadOnlyCollection(Of SumQuantityData)
            Get
                Return Me._item
            End Get
        End Property

        Private ReadOnly Property ContainsListCollection As Boolean Implements System.ComponentModel.IListSource.ContainsListCollection
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Empties the visible list and the contents of every origin item but keeps the dictionary
        ''' entries and all convert and condition items; RefreshQuantity depends on this so
        ''' AddQuantity refills existing objects instead of creating new ones.
        ''' </summary>
        Public Sub Clear()
            lisSumQuantity.Clear()

            For Each kvp In Me.dicOriginSumQuantity
                kvp.Value.Clear()
            Next kvp
        End Sub

        ''' <summary>
        ''' Returns Nothing for an unknown id; TryGetValue already leaves condition as Nothing then,
        ''' so both branches give the same result.
        ''' </summary>
        Public Function GetSumMatchById(ByVal matchId As Integer) As SumConditionMatch
            Dim condition As SumConditionMatch = Nothing

            If dicSumConditionMapping.TryGetValue(matchId, condition) Then
                Return condition
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Searches origin items first, then convert items, so an id present in both resolves to
        ''' the origin item; condition items created by ResummarizeByCondition are never returned
        ''' here.
        ''' </summary>
        Public Function GetSumQuantity(ByVal sumId As Integer) As SumQuantityData
            If dicOriginSumQuantity.ContainsKey(sumId) Then
                Return dicOriginSumQuantity(sumId)
            ElseIf dicConvertSumQuantity.ContainsKey(sumId) Then
                Return dicConvertSumQuantity(sumId)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' 根据汇总后的物理量重新汇总所有工程量
        ''' </summary>
        Public Sub RefreshQuantity()
            ' A set of physical quantities drawn only from the items currently listed, so a
            ' physical quantity held by more than one item is fed back once; components not
            ' covered by any listed item are not picked up by this refresh.
            Dim hashset As New HashSet(Of PhysicalQuantity)

            For Each sumData In lisSumQuantity
                '添加自己的
                For Each physicalData In sumData.PhysicalItem
                    hashset.Add(physicalData)
                Next physicalData
            Next sumData

            ' A HashSet(Of PhysicalQuantity) binds to the private IEnumerable overload rather than
            ' the Integer-id filter, so _sumAllPhysical keeps the value set by the last filtered
            ' refresh.
            RefreshQuantity(hashset)
        End Sub

        ''' <summary>
        ''' Uses List.Sort with no comparer, so the order comes from the default comparer of
        ''' SumQuantityData; RefreshQuantity calls this last on every pass.
        ''' </summary>
        Public Sub Sort()
            lisSumQuantity.Sort()
        End Sub

#Region "From Physical Data"

        ''' <summary>
        ''' Only records the owning project; the list and dictionaries stay empty until ReadFromXml
        ''' or a RefreshQuantity call fills them.
        ''' </summary>
        Friend Sub New(ByVal kindProjData As KindProjectBase)
            Me._KindProjData = kindProjData
        End Sub

        ''' <summary>
        ''' Picks the project's component physical quantities, optionally limited to the given
        ''' physical ids, and re-sums them. Because the core pass clears every item first, ids
        ''' outside a non-Nothing filter end up empty and absent from the list; for example a filter
        ''' {5, 9} leaves only the quantities built from physical entries 5 and 9 listed.
        ''' </summary>
        Friend Sub RefreshQuantity(ByVal sumPhysicalIds As HashSet(Of Integer))
            Dim lisPhysicalType As New List(Of PhysicalQuantity)

            '如果汇总传入的物理量具有指定的物理量类型，则更新这几项的工程量
            _sumAllPhysical = (sumPhysicalIds Is Nothing)

            For Each physicalData As PhysicalQuantity In Me._KindProjData.PhysicalQuantityItem.Item
                ' Non-component physical data is never summed here.
                If physicalData.IsComponentData = False Then
                    Continue For
                End If

                ' Component data that uses single compute rules is also excluded from the sum.
                If physicalData.IsComponentData AndAlso physicalData.IsSingleComputeRules Then
                    Continue For
                End If

                ' With a filter, only physical entries whose ID is in the set pass; with Nothing,
                ' every remaining entry passes.
                If (Not sumPhysicalIds Is Nothing) AndAlso (Not sumPhysicalIds.Contains(physicalData.ID)) Then
                    Continue For
                End If

                lisPhysicalType.Add(physicalData)
            Next physicalData

            ' The List(Of PhysicalQuantity) binds to the private IEnumerable overload, which
            ' performs the whole refresh.
            RefreshQuantity(lisPhysicalType)
        End Sub

#End Region

        ''' <summary>
        ''' Expects nodeData to be the SumItem element that WriteToXml creates. With no bill-quota
        ''' binding, quantities are recomputed from physical data and only saved ids are kept, so
        ''' saved formulas, quantities, categories and colors are not restored; otherwise every
        ''' saved match and quantity item is rebuilt as written, without recomputing or sorting.
        ''' </summary>
        Friend Sub ReadFromXml(ByVal nodeData As XmlElement) Implements IProjectDocumentXml.ReadFromXml
            Dim propertyId As Integer = 0
            ' Both branches iterate this node's children without a null check, so a SumItem
            ' lacking QuantityDatas makes the loops throw.
            Dim nodeQuantitys As XmlNode = nodeData.SelectSingleNode("./QuantityDatas")

            ' DirectCast(Nothing, HashSet(Of Integer)) below selects the Integer-filter overload
            ' with Nothing, which sums all physical data and sets _sumAllPhysical to True.
            If _KindProjData.SingleProject.ProjectDocument.BillQuotaManager.IsEmpty Then
                '清单未绑定定额
                Dim idQuantitys As New HashSet(Of Integer)

                '先提取所有ID
                For Each nodeQuantity As XmlElement In nodeQuantitys.ChildNodes
                    ' Entries whose PropertyId does not parse are ignored; propertyId is only a
                    ' scratch variable here.
                    If Integer.TryParse(nodeQuantity.GetAttribute("PropertyId"), propertyId) Then
                        idQuantitys.Add(propertyId)
                    End If
                Next nodeQuantity

                '重新计算所有工程量数据
                Me.RefreshQuantity(DirectCast(Nothing, HashSet(Of Integer)))

                '删除原来有的，但是现在无法计算出来的数据
                For Each quantity In lisSumQuantity.ToArray
                    ' Looping over a ToArray copy lets items be removed from the live list inside
                    ' the loop; an item whose id was not saved leaves the list but keeps its
                    ' dictionary entry.
                    If idQuantitys.Contains(quantity.ID) Then
                        Continue For
                    End If

                    ' Derived convert items are kept only if their generated id equals an id that
                    ' was saved.
                    lisSumQuantity.Remove(quantity)
                Next quantity
            Else
                '读取每一个汇总设置
                Dim communType As AzComponentType = 0
                ' Reused for each MatchData element and later as the TryGetValue target when
                ' condition quantities are read.
                Dim condition As SumConditionMatch = Nothing
                Dim operatorType As LogicOperatorType
                ' Like QuantityDatas, this node must exist; the loop below iterates it directly.
                Dim nodeMatchs As XmlNode = nodeData.SelectSingleNode("./MatchDatas")

                ' Each MatchData element becomes one SumConditionMatch; the saved ID attribute is
                ' not read, so the key is whatever ID the constructor assigns, and two matches
                ' with the same ID make Dictionary.Add throw ArgumentException.
                For Each nodeChildren As XmlElement In nodeMatchs
                    ' Enum.TryParse sets communType to the enum default when the attribute does
                    ' not parse, so the match is still built.
                    [Enum].TryParse(nodeChildren.GetAttribute("ComponentType"), communType)
                    condition = New SumConditionMatch(communType, nodeChildren.GetAttribute("DisplayFormat"))

                    For Each nodeChild As XmlElement In nodeChildren.ChildNodes
                        Dim logicExpress As LogicExpression

                        ' An unparsable OperatorType leaves operatorType at the enum default, and
                        ' the expression is still added to the match.
                        [Enum].TryParse(nodeChild.GetAttribute("OperatorType"), operatorType)
                        logicExpress = New LogicExpression(nodeChild.GetAttribute("LOperand"), operatorType, nodeChild.GetAttribute("ROperand"))

                        Call condition.AddCondition(logicExpress)
                    Next nodeChild

                    ' Registered before QuantityDatas is read, because quantity items flagged
                    ' SumByCondition look their match up here.
                    Call dicSumConditionMapping.Add(condition.ID, condition)
                Next nodeChildren

                ' Reset by each TryParse below; when the attribute does not parse, TryParse
                ' returns False and the item is read as a property item.
                Dim isSumByCondition As Boolean = False

                '读取工程量数据
                For Each nodeSumData As XmlElement In nodeQuantitys.ChildNodes
                    Dim quantityData As SumQuantityData = Nothing

                    ' The attribute string is converted to Integer implicitly; unlike the TryParse
                    ' calls, a missing or non-numeric value throws here.
                    propertyId = nodeSumData.GetAttribute("PropertyId")

                    ' For condition items PropertyId carries the key of dicSumConditionMapping; an
                    ' item whose condition is not in the saved matches is skipped entirely and
                    ' never reaches the list.
                    If Boolean.TryParse(nodeSumData.GetAttribute("SumByCondition"), isSumByCondition) AndAlso isSumByCondition Then
                        '按照条件汇总
                        If Not dicSumConditionMapping.TryGetValue(propertyId, condition) Then
                            Continue For
                        End If

                        ' The saved Quantity string goes straight to the constructor, and the
                        ' formula is set afterwards instead of being recomputed.
                        quantityData = New SumQuantityData(Me, condition, nodeSumData.GetAttribute("Quantity"))
                        quantityData.Formula = nodeSumData.GetAttribute("Formula")

                        dicConditionSumQuantity.Add(quantityData.ID, quantityData)
                    Else
                        '按照属性汇总
                        quantityData = New SumQuantityData(Me, propertyId, nodeSumData.GetAttribute("Formula"), nodeSumData.GetAttribute("Quantity"))

                        ' Property items are routed by component type: convert component types go
                        ' to dicConvertSumQuantity and others to dicOriginSumQuantity, mirroring
                        ' where RefreshQuantity keeps them.
                        If ComponentMethod.IsConvertComponent(quantityData.ComponentType) Then
                            Call dicConvertSumQuantity.Add(quantityData.ID, quantityData)
                        Else
                            Call dicOriginSumQuantity.Add(quantityData.ID, quantityData)
                        End If
                    End If

                    ' Category is applied to both condition and property items.
                    quantityData.Category = nodeSumData.GetAttribute("Category")

                    ' TagColor is stored as a signed ARGB integer; the empty attribute written for
                    ' an unset color fails TryParse and leaves TagColor at its default.
                    If Integer.TryParse(nodeSumData.GetAttribute("TagColor"), propertyId) Then
                        quantityData.TagColor = Color.FromArgb(propertyId)
                    End If

                    ' Items are listed in file order; this branch does not call Sort.
                    lisSumQuantity.Add(quantityData)
                Next nodeSumData
            End If
        End Sub

        ''' <summary>
        ''' Writes one SumItem element holding MatchDatas and then QuantityDatas, appends it to
        ''' nodeParent and returns it; ReadFromXml reads both child nodes back from that element.
        ''' </summary>
        Friend Function WriteToXml(ByVal nodeParent As XmlElement) As XmlElement Implements IProjectDocumentXml.WriteToXml
            Dim nodeSum As XmlElement = nodeParent.OwnerDocument.CreateElement("SumItem")
            Dim nodeMatchs As XmlElement = nodeParent.OwnerDocument.CreateElement("MatchDatas")

            For Each matchItem In dicSumConditionMapping
                Dim nodeMatch As XmlElement = nodeParent.OwnerDocument.CreateElement("MatchData")

                ' The ID attribute is written for each match but ReadFromXml does not read it
                ' back.
                nodeMatch.SetAttribute("ID", matchItem.Value.ID.ToString)
                nodeMatch.SetAttribute("ComponentType", matchItem.Value.ComponentType.ToString)
                nodeMatch.SetAttribute("DisplayFormat", matchItem.Value.DisplayNameFormat)

                For Each condition As LogicExpression In matchItem.Value.ConditionItem
                    Dim nodeCondition As XmlElement = nodeParent.OwnerDocument.CreateElement("Condition")

                    nodeCondition.SetAttribute("LOperand", condition.LeftOperand)
                    nodeCondition.SetAttribute("OperatorType", condition.OperatorType.ToString)
                    nodeCondition.SetAttribute("ROperand", condition.RightOperand)

                    nodeMatch.AppendChild(nodeCondition)
                Next condition

                nodeMatchs.AppendChild(nodeMatch)
            Next matchItem
            ' MatchDatas precedes QuantityDatas, matching the read order that needs matches before
            ' condition quantities.
            nodeSum.AppendChild(nodeMatchs)

            '保存所有工程量数据
            Dim nodeQuantitys As XmlElement = nodeParent.OwnerDocument.CreateElement("QuantityDatas")

            ' Every listed item is saved, whether it is a property, convert or condition item; the
            ' convert flag is not stored because ReadFromXml derives it from the component type.
            For Each quantityData In lisSumQuantity
                Dim nodeQuantity As XmlElement = nodeParent.OwnerDocument.CreateElement("SumData")

                ' ComputeItemName is written for the document only; ReadFromXml does not read it.
                nodeQuantity.SetAttribute("ComputeItemName", quantityData.ComputeItemName)
                nodeQuantity.SetAttribute("PropertyId", quantityData.ID.ToString)
                nodeQuantity.SetAttribute("Formula", quantityData.Formula)
                ' Quantity is written with Double.ToString and read back as a string passed to the
                ' SumQuantityData constructor.
                nodeQuantity.SetAttribute("Quantity", quantityData.Quantity.ToString)
                nodeQuantity.SetAttribute("Category", quantityData.Category)

                ' Comparing a Color with Nothing tests for the default Color value, which is
                ' written as an empty attribute so that ReadFromXml's TryParse leaves the color
                ' unset.
                If quantityData.TagColor = Nothing Then
                    nodeQuantity.SetAttribute("TagColor", "")
                Else
                    nodeQuantity.SetAttribute("TagColor", quantityData.TagColor.ToArgb.ToString)
                End If

                ' Boolean.ToString writes True or False, which Boolean.TryParse accepts when the
                ' file is read.
                nodeQuantity.SetAttribute("SumByCondition", quantityData.SumByCondition.ToString)

                nodeQuantitys.AppendChild(nodeQuantity)
            Next quantityData
            nodeSum.AppendChild(nodeQuantitys)
            ' Appending here means the caller does not add the returned element again.
            nodeParent.AppendChild(nodeSum)

            Return nodeSum
        End Function

        ''' <summary>
        ''' Writes the list into columns A to E (sequence number, name, formula, quantity, unit)
        ''' from zero-based row 1, leaving row 0 untouched. Cells use zero-based row indexes while
        ''' Range strings use one-based row numbers, so rowIndex 1 becomes "A2:E2". With
        ''' IsGroupBySystem, each system type gets a heading row followed by its items, grouped in
        ''' the outline.
        ''' </summary>
        Friend Sub WriteToExcel(ByVal workSheet As Worksheet, ByVal exportExcelArg As EventArg.ExportExcelArgs)
            ' Zero-based worksheet row of the next write; numIndex is the running sequence number
            ' and continues across system groups rather than restarting.
            Dim rowIndex As Integer = 1
            Dim numIndex As Integer = 1

            If exportExcelArg.IsGroupBySystem Then
                ' Buckets items by SystemType; inside each bucket, items keep their order in
                ' lisSumQuantity.
                Dim lisSumQuantityBySystem = New Dictionary(Of AzSystemType, List(Of SumQuantityData))

                '按照系统类型进行分组
                For Each sumData As SumQuantityData In lisSumQuantity
                    If lisSumQuantityBySystem.ContainsKey(sumData.SystemType) Then
                        Dim lisItem = lisSumQuantityBySystem.Item(sumData.SystemType)
                        lisItem.Add(sumData)
                    Else
                        Dim lisItem As New List(Of SumQuantityData)

                        lisItem.Add(sumData)
                        lisSumQuantityBySystem.Add(sumData.SystemType, lisItem)
                    End If
                Next sumData

                '遍历分组后的数据集写入Excel
                For Each kvpSystemSumQuantity In lisSumQuantityBySystem
                    ' The heading occupies rowIndex and the items the next Count rows. For
                    ' example, rowIndex 1 with 3 items gives min 1 and max 4, so Group(2, 4)
                    ' covers exactly the three item rows, left expanded because the last argument
                    ' is False.
                    Dim min As Integer = rowIndex
                    Dim max As Integer = kvpSystemSumQuantity.Value.Count + rowIndex

                    workSheet.Rows.Group(min + 1, max, False)

                    ' The heading shows the system type's enum member name in column A.
                    workSheet.Cells(rowIndex, 0).Value = kvpSystemSumQuantity.Key.ToString

                    ' Heading rows always use OddRowColor across A to E, regardless of their
                    ' parity.
                    workSheet.Range("A" & rowIndex + 1 & ":E" & rowIndex + 1).FillColor = exportExcelArg.OddRowColor
                    workSheet.Cells(rowIndex, 0).Style.Alignment.Indent = 0
                    workSheet.Cells(rowIndex, 0).Alignment.Vertical = SpreadsheetVerticalAlignment.Center
                    workSheet.Cells(rowIndex, 0).Alignment.Horizontal = SpreadsheetHorizontalAlignment.Left
                    workSheet.Cells(rowIndex, 0).RowHeight = 66.5

                    rowIndex += 1

                    For Each sumData As SumQuantityData In kvpSystemSumQuantity.Value
                        workSheet.Cells(rowIndex, 0).Value = numIndex
                        workSheet.Cells(rowIndex, 1).Value = sumData.Name
                        workSheet.Cells(rowIndex, 2).Value = sumData.Formula
                        workSheet.Cells(rowIndex, 3).Value = sumData.Quantity
                        workSheet.Cells(rowIndex, 4).Value = sumData.Unit

                        ' A set tag color overrides striping when the export asks for tag colors;
                        ' otherwise rows alternate by zero-based index, even rows white and odd
                        ' rows OddRowColor, so headings shift the stripe pattern of the items
                        ' below them.
                        If exportExcelArg.InputTagColor AndAlso (Not sumData.TagColor.IsEmpty) Then
                            workSheet.Range("A" & rowIndex + 1 & ":E" & rowIndex + 1).FillColor = sumData.TagColor
                        Else
                            ' Parity is taken from the sheet row index, not from numIndex.
                            If rowIndex Mod 2 = 0 Then
                                workSheet.Range("A" & rowIndex + 1 & ":E" & rowIndex + 1).FillColor = Color.White
                            Else
                                workSheet.Range("A" & rowIndex + 1 & ":E" & rowIndex + 1).FillColor = exportExcelArg.OddRowColor
                            End If
                        End If

                        ' Column 2 holds the formula, whose text may span several CRLF-separated
                        ' lines, so it is left-aligned while the other four columns are centered;
                        ' all five get the export's border color.
                        For i As Integer = 0 To 4
                            If i = 2 Then
                                workSheet.Cells(rowIndex, i).Alignment.Horizontal = SpreadsheetHorizontalAlignment.Left
                                workSheet.Cells(rowIndex, i).Alignment.Vertical = SpreadsheetVerticalAlignment.Center
                            Else
                                workSheet.Cells(rowIndex, i).Alignment.Horizontal = SpreadsheetHorizontalAlignment.Center
                                workSheet.Cells(rowIndex, i).Alignment.Vertical = SpreadsheetVerticalAlignment.Center
                            End If

                            Dim borders = workSheet.Cells(rowIndex, i).Borders
                            borders.TopBorder.Color = exportExcelArg.BorderColor
                            borders.BottomBorder.Color = exportExcelArg.BorderColor
                            borders.LeftBorder.Color = exportExcelArg.BorderColor
                            borders.RightBorder.Color = exportExcelArg.BorderColor
                        Next i

                        ' Item rows of 99 points or less are raised to 100, while taller rows keep
                        ' their height.
                        Dim rowItem = workSheet.Rows.Item(rowIndex)

                        If rowItem.Height <= 99 Then
                            workSheet.Rows.Item(rowIndex).RowHeight = 100
                        End If

                        rowIndex += 1
                        numIndex += 1
                    Next sumData
                Next kvpSystemSumQuantity
            Else
                ' Ungrouped export writes the same item rows with the same striping, alignment and
                ' height rules, but no heading rows or outline groups.
                For Each sumData As SumQuantityData In lisSumQuantity
                    workSheet.Cells(rowIndex, 0).Value = numIndex
                    workSheet.Cells(rowIndex, 1).Value = sumData.Name
                    workSheet.Cells(rowIndex, 2).Value = sumData.Formula
                    workSheet.Cells(rowIndex, 3).Value = sumData.Quantity
                    workSheet.Cells(rowIndex, 4).Value = sumData.Unit

                    If exportExcelArg.InputTagColor AndAlso (Not sumData.TagColor.IsEmpty) Then
                        workSheet.Range("A" & rowIndex + 1 & ":E" & rowIndex + 1).FillColor = sumData.TagColor
                    Else
                        If rowIndex Mod 2 = 0 Then
                            workSheet.Range("A" & rowIndex + 1 & ":E" & rowIndex + 1).FillColor = Color.White
                        Else
                            workSheet.Range("A" & rowIndex + 1 & ":E" & rowIndex + 1).FillColor = exportExcelArg.OddRowColor
                        End If
                    End If

                    For i As Integer = 0 To 4
                        If i = 2 Then
                            workSheet.Cells(rowIndex, i).Alignment.Horizontal = SpreadsheetHorizontalAlignment.Left
                            workSheet.Cells(rowIndex, i).Alignment.Vertical = SpreadsheetVerticalAlignment.Center
                        Else
                            workSheet.Cells(rowIndex, i).Alignment.Horizontal = SpreadsheetHorizontalAlignment.Center
                            workSheet.Cells(rowIndex, i).Alignment.Vertical = SpreadsheetVerticalAlignment.Center
                        End If

                        Dim borders = workSheet.Cells(rowIndex, i).Borders
                        borders.TopBorder.Color = exportExcelArg.BorderColor
                        borders.BottomBorder.Color = exportExcelArg.BorderColor
                        borders.LeftBorder.Color = exportExcelArg.BorderColor
                        borders.RightBorder.Color = exportExcelArg.BorderColor
                    Next i

                    Dim rowItem = workSheet.Rows.Item(rowIndex)

                    If rowItem.Height <= 99 Then
                        workSheet.Rows.Item(rowIndex).Height = 100
                    End If

                    rowIndex += 1
                    numIndex += 1
                Next sumData
            End If
        End Sub

#Region "Without GroupBy"

        ''' <summary>
        ''' Groups physical quantities by PropertyId: an existing origin item, possibly kept empty
        ''' by Clear, receives the quantity; otherwise a new item with an empty formula and zero
        ''' quantity is created. For example, two physical entries with PropertyId 12 both end up in
        ''' one item keyed 12.
        ''' </summary>
        Private Sub AddQuantity(ByVal physicalQuantityData As PhysicalQuantity)
            If dicOriginSumQuantity.ContainsKey(physicalQuantityData.PropertyId) Then
                '加入原有的类型
                Call dicOriginSumQuantity(physicalQuantityData.PropertyId).Add(physicalQuantityData)
            Else
                '另创建一个类型
                Dim quantityData As New SumQuantityData(Me, physicalQuantityData.PropertyId, "", 0)

                Call quantityData.Add(physicalQuantityData)

                Call dicOriginSumQuantity.Add(physicalQuantityData.PropertyId, quantityData)
            End If
        End Sub

#End Region

#Region "Conver Quantity"

        ''' <summary>
        ''' Computes a cable tray support item. For each tray, the hanger calculator gets the
        ''' component and its quantity; the result is rounded, skipped when Nothing or zero,
        ''' optionally appended to the tray's formula, and added to a running total and a
        ''' "+value【name】" description. For example, 12.5 for tray A and 3 for tray B give the
        ''' formula "12.5【A】+3【B】" and a quantity of 15.5. All other Calc functions follow this same
        ''' pattern.
        ''' </summary>
        Private Function CalcCableTrayHanger(ByVal lisCableTraySumData As List(Of SumQuantityData)) As SumQuantityData
            ' DirectCast throws InvalidCastException for a non-electric project; only
            ' CalcElectricConvertQuantity calls this, which RefreshQuantity picks for electric
            ' projects.
            Dim elecKindData = DirectCast(Me.KindProjData, ElectricKindProject)
            Dim hangerDesp As String = Nothing
            Dim hangerQuantity As Double = 0
            Dim optionData As OptionsShowSumFormula = _KindProjData.SingleProject.ProjectDocument.OptionsShowSumFormula

            ' Without a configured calculator there is no support item, and tray formulas are left
            ' unchanged.
            If elecKindData.CableTrayHanger Is Nothing Then
                Return Nothing
            End If

            For Each cableTray In lisCableTraySumData
                ' The calculator returns a pair: its Key is the expression text and its Value the
                ' amount.
                Dim hangerResult As KeyValuePairEx(Of String, Double) = elecKindData.CableTrayHanger.Calculate(elecKindData.GetComponentById(cableTray.ID), cableTray.Quantity)

                If hangerResult Is Nothing Then
                    Continue For
                End If

                ' Rounding to ConvertCalcDigit happens before the zero test, so amounts that round
                ' to zero contribute nothing and leave no formula line.
                hangerResult.Value = Math.Round(hangerResult.Value, _KindProjData.SingleProject.ConvertCalcDigit)

                ' If every result is Nothing or zero, hangerDesp stays Nothing and the function
                ' returns Nothing below.
                If hangerResult.Value = 0 Then
                    Continue For
                End If

                If optionData.ShowCableTrayHangerFormula Then
                    ' A formula of "/" or empty counts as no formula and is replaced; otherwise
                    ' the line is appended after a CRLF. ResummarizeByCondition later splits these
                    ' lines on CRLF and groups them by their label prefix.
                    If cableTray.Formula = "/" OrElse String.IsNullOrEmpty(cableTray.Formula) Then
                        cableTray.Formula = "支吊架：" & hangerResult.Key & "=" & hangerResult.Value.ToString & "(kg)"
                    Else
                        cableTray.Formula += vbCrLf & "支吊架：" & hangerResult.Key & "=" & hangerResult.Value.ToString & "(kg)"
                    End If
                End If

                hangerQuantity += hangerResult.Value
                ' Concatenating onto Nothing treats it as an empty string, so the first entry
                ' yields "+value【name】".
                hangerDesp += "+" & hangerResult.Value & "【" & _KindProjData.GetComponentName(cableTray.ID) & "】"
            Next cableTray

            If String.IsNullOrEmpty(hangerDesp) Then
                Return Nothing
            End If

            ' A fresh support component of the cable-tray kind with an undefined system type
            ' serves only to obtain a property id for the new item.
            Dim hangerComponent As New Component.SupportComponent
            hangerComponent.Type = SupportType.桥架支吊架
            hangerComponent.SystemType = AzSystemType.未定义
            ' The returned id keys the item in dicConvertSumQuantity; RefreshQuantity reuses an
            ' existing convert item only when a later refresh yields the same id.
            Dim proptyId As Integer = KindProjData.SingleProject.ProjectDocument.AddComponentProperty(hangerComponent.GetComponentProperty, 0)

            ' Mid(text, 2) drops the leading "+" from the description.
            Return New SumQuantityData(Me, proptyId, Mid(hangerDesp, 2), hangerQuantity)
        End Function

        ''' <summary>
        ''' The same flow as CalcCableTrayHanger, using the electric pipe hanger calculator, the
        ''' pipe hanger formula option and a pipe-support component kind.
        ''' </summary>
        Private Function CalcElecPipeHanger(ByVal lisPipeSumData As List(Of SumQuantityData)) As SumQuantityData
            Dim elecKindData = DirectCast(Me.KindProjData, ElectricKindProject)
            Dim hangerDesp As String = Nothing
            Dim hangerQuantity As Double = 0
            Dim optionData As OptionsShowSumFormula = _KindProjData.SingleProject.ProjectDocument.OptionsShowSumFormula

            If elecKindData.PipeHanger Is Nothing Then
                Return Nothing
            End If

            For Each pipeItem In lisPipeSumData
                ' Unlike the tray version, the component is fetched through _KindProjData, the
                ' same object as elecKindData.
                Dim hangerResult As KeyValuePairEx(Of String, Double) = elecKindData.PipeHanger.Calculate(_KindProjData.GetComponentById(pipeItem.ID), pipeItem.Quantity)

                If hangerResult Is Nothing Then
                    Continue For
                End If

                hangerResult.Value = Math.Round(hangerResult.Value, _KindProjData.SingleProject.ConvertCalcDigit)

                If hangerResult.Value = 0 Then
                    Continue For
                End If

                If optionData.ShowElecPipeHangerFormula Then
                    If pipeItem.Formula = "/" OrElse String.IsNullOrEmpty(pipeItem.Formula) Then
                        pipeItem.Formula = "支吊架：" & hangerResult.Key & "=" & hangerResult.Value.ToString & "(kg)"
                    Else
                        pipeItem.Formula += vbCrLf & "支吊架：" & hangerResult.Key & "=" & hangerResult.Value.ToString & "(kg)"
                    End If
                End If

                hangerQuantity += hangerResult.Value
                hangerDesp += "+" & hangerResult.Value.ToString & "【" & _KindProjData.GetComponentName(pipeItem.ID) & "】"
            Next pipeItem

            If String.IsNullOrEmpty(hangerDesp) Then
                Return Nothing
            End If

            Dim hangerComponent As New Component.SupportComponent
            hangerComponent.Type = SupportType.配管支吊架
            hangerComponent.SystemType = AzSystemType.未定义
            Dim proptyId As Integer = KindProjData.SingleProject.ProjectDocument.AddComponentProperty(hangerComponent.GetComponentProperty, 0)

            Return New SumQuantityData(Me, proptyId, Mid(hangerDesp, 2), hangerQuantity)
        End Function

        ''' <summary>
        ''' Pipe paint area for electric pipes; formula lines carry the paint label and a
        ''' square-metre unit, and the generated item is a paint component.
        ''' </summary>
        Private Function CalcElecPipePaint(ByVal lisPipeSumData As List(Of SumQuantityData)) As SumQuantityData
            Dim elecKindData = DirectCast(Me.KindProjData, ElectricKindProject)
            Dim paintDesp As String = Nothing
            Dim paintQuantity As Double = 0
            Dim optionData As OptionsShowSumFormula = _KindProjData.SingleProject.ProjectDocument.OptionsShowSumFormula

            If elecKindData.PipePaint Is Nothing Then
                Return Nothing
            End If

            For Each pipeItem In lisPipeSumData
                Dim paintResult As KeyValuePairEx(Of String, Double) = elecKindData.PipePaint.Calculate(_KindProjData.GetComponentById(pipeItem.ID), pipeItem.Quantity)

                If paintResult Is Nothing Then
                    Continue For
                End If

                paintResult.Value = Math.Round(paintResult.Value, _KindProjData.SingleProject.ConvertCalcDigit)

                If paintResult.Value = 0 Then
                    Continue For
                End If

                If optionData.ShowElecPipePaintFormula Then
                    If pipeItem.Formula = "/" OrElse String.IsNullOrEmpty(pipeItem.Formula) Then
                        pipeItem.Formula = "刷漆：" & paintResult.Key & "=" & paintResult.Value.ToString & "(㎡)"
                    Else
                        pipeItem.Formula += vbCrLf & "刷漆：" & paintResult.Key & "=" & paintResult.Value.ToString & "(㎡)"
                    End If
                End If

                paintQuantity += paintResult.Value
                paintDesp += "+" & paintResult.Value.ToString & "【" & _KindProjData.GetComponentName(pipeItem.ID) & "】"
            Next pipeItem

            If String.IsNullOrEmpty(paintDesp) Then
                Return Nothing
            End If

            Dim paintComponent As New Component.PaintComponent
            paintComponent.Type = PaintType.配管刷漆
            paintComponent.SystemType = AzSystemType.未定义
            Dim proptyId As Integer = KindProjData.SingleProject.ProjectDocument.AddComponentProperty(paintComponent.GetComponentProperty, 0)

            Return New SumQuantityData(Me, proptyId, Mid(paintDesp, 2), paintQuantity)
        End Function

        ''' <summary>
        ''' Support weight for water pipes. CalcHvacConvertQuantity also calls this for HVAC pipes,
        ''' so the DirectCast to PlumbingKindProject must succeed for those projects too.
        ''' </summary>
        Private Function CalcPlumPipeHanger(ByVal lisHangerSumData As List(Of SumQuantityData)) As SumQuantityData
            Dim elecKindData = DirectCast(Me.KindProjData, PlumbingKindProject)
            Dim hangerDesp As String = Nothing
            Dim hangerQuantity As Double
            Dim optionData As OptionsShowSumFormula = _KindProjData.SingleProject.ProjectDocument.OptionsShowSumFormula
            ' The plumbing display option is the default; HVAC projects switch to their own option
            ' below.
            Dim optionFlag As Boolean = optionData.ShowPlumPipeHangerFormula

            If elecKindData.ConduitHanger Is Nothing Then
                Return Nothing
            End If

            ' The HVAC option replaces the plumbing one only when the speciality is HVAC, so the
            ' same calculation shows or hides formula lines per discipline.
            If _KindProjData.SpecialityCategory = AzSpecialityCategory.通风空调 Then
                optionFlag = optionData.ShowHvacPipeHangerFormula
            End If

            For Each pipeItem In lisHangerSumData
                Dim hangerResult As KeyValuePairEx(Of String, Double) = elecKindData.ConduitHanger.Calculate(_KindProjData.GetComponentById(pipeItem.ID), pipeItem.Quantity)

                If hangerResult Is Nothing Then
                    Continue For
                End If

                hangerResult.Value = Math.Round(hangerResult.Value, _KindProjData.SingleProject.ConvertCalcDigit)

                If hangerResult.Value = 0 Then
                    Continue For
                End If

                If optionFlag Then
                    If pipeItem.Formula = "/" OrElse String.IsNullOrEmpty(pipeItem.Formula) Then
                        pipeItem.Formula = "支吊架：" & hangerResult.Key & "=" & hangerResult.Value.ToString & "(kg)"
                    Else
                        pipeItem.Formula += vbCrLf & "支吊架：" & hangerResult.Key & "=" & hangerResult.Value.ToString & "(kg)"
                    End If
                End If

                hangerQuantity += hangerResult.Value
                hangerDesp += "+" & hangerResult.Value.ToString & "【" & _KindProjData.GetComponentName(pipeItem.ID) & "】"
            Next pipeItem

            If String.IsNullOrEmpty(hangerDesp) Then
                Return Nothing
            End If

            Dim hangerComponent As New Component.SupportComponent
            hangerComponent.Type = SupportType.管道支吊架
            hangerComponent.SystemType = AzSystemType.未定义
            Dim proptyId As Integer = KindProjData.SingleProject.ProjectDocument.AddComponentProperty(hangerComponent.GetComponentProperty, 0)

            Return New SumQuantityData(Me, proptyId, Mid(hangerDesp, 2), hangerQuantity)
        End Function

        ''' <summary>
        ''' Pipe insulation volume with a cubic-metre unit; it uses the same plumbing/HVAC option
        ''' switch as the hanger calculation.
        ''' </summary>
        Private Function CalcPlumPipeInsulate(ByVal lisInsualteSumData As List(Of SumQuantityData)) As SumQuantityData
            Dim elecKindData = DirectCast(Me.KindProjData, PlumbingKindProject)
            Dim insualteDesp As String = Nothing
            Dim insualteQuantity As Double
            Dim optionData As OptionsShowSumFormula = _KindProjData.SingleProject.ProjectDocument.OptionsShowSumFormula
            Dim optionFlag As Boolean = optionData.ShowPlumPipeInsulateFormula

            If elecKindData.ConduitInsulate Is Nothing Then
                Return Nothing
            End If

            If _KindProjData.SpecialityCategory = AzSpecialityCategory.通风空调 Then
                optionFlag = optionData.ShowHvacPipeInsulateFormula
            End If

            For Each pipeItem In lisInsualteSumData
                Dim insulateResult As KeyValuePairEx(Of String, Double) = elecKindData.ConduitInsulate.Calculate(_KindProjData.GetComponentById(pipeItem.ID), pipeItem.Quantity)

                If insulateResult Is Nothing Then
                    Continue For
                End If

                insulateResult.Value = Math.Round(insulateResult.Value, _KindProjData.SingleProject.ConvertCalcDigit)

                If insulateResult.Value = 0 Then
                    Continue For
                End If

                If optionFlag Then
                    If pipeItem.Formula = "/" OrElse String.IsNullOrEmpty(pipeItem.Formula) Then
                        pipeItem.Formula = "保温：" & insulateResult.Key & "=" & insulateResult.Value.ToString & "(m³)"
                    Else
                        pipeItem.Formula += vbCrLf & "保温：" & insulateResult.Key & "=" & insulateResult.Value.ToString & "(m³)"
                    End If
                End If

                insualteQuantity += insulateResult.Value
                insualteDesp += "+" & insulateResult.Value.ToString & "【" & _KindProjData.GetComponentName(pipeItem.ID) & "】"
            Next pipeItem

            If String.IsNullOrEmpty(insualteDesp) Then
                Return Nothing
            End If

            Dim insulateComponent As New Component.InsulationComponent
            insulateComponent.Type = InsulationType.管道保温
            insulateComponent.SystemType = AzSystemType.未定义
            Dim proptyId As Integer = KindProjData.SingleProject.ProjectDocument.AddComponentProperty(insulateComponent.GetComponentProperty, 0)

            Return New SumQuantityData(Me, proptyId, Mid(insualteDesp, 2), insualteQuantity)
        End Function

        ''' <summary>
        ''' Pipe paint area; the flow and option switch are the same as the pipe insulation
        ''' calculation, and the generated item is a pipe-paint component.
        ''' </summary>
        Private Function CalcPlumPipePaint(ByVal lisPaintSumData As List(Of SumQuantityData)) As SumQuantityData
            Dim elecKindData = DirectCast(Me.KindProjData, PlumbingKindProject)
            Dim paintDesp As String = Nothing
            Dim paintQuantity As Double
            Dim optionData As OptionsShowSumFormula = _KindProjData.SingleProject.ProjectDocument.OptionsShowSumFormula
            Dim optionFlag As Boolean = optionData.ShowPlumPipePaintFormula

            If elecKindData.ConduitPaint Is Nothing Then
                Return Nothing
            End If

            If _KindProjData.SpecialityCategory = AzSpecialityCategory.通风空调 Then
                optionFlag = optionData.ShowHvacPipePaintFormula
            End If

            For Each pipeItem In lisPaintSumData
                Dim paintResult As KeyValuePairEx(Of String, Double) = elecKindData.ConduitPaint.Calculate(_KindProjData.GetComponentById(pipeItem.ID), pipeItem.Quantity)

                If paintResult Is Nothing Then
                    Continue For
                End If

                paintResult.Value = Math.Round(paintResult.Value, _KindProjData.SingleProject.ConvertCalcDigit)

                If paintResult.Value = 0 Then
                    Continue For
                End If

                If optionFlag Then
                    If pipeItem.Formula = "/" OrElse String.IsNullOrEmpty(pipeItem.Formula) Then
                        pipeItem.Formula = "刷漆：" & paintResult.Key & "=" & paintResult.Value.ToString & "(㎡)"
                    Else
                        pipeItem.Formula += vbCrLf & "刷漆：" & paintResult.Key & "=" & paintResult.Value.ToString & "(㎡)"
                    End If
                End If

                paintQuantity += paintResult.Value
                paintDesp += "+" & paintResult.Value.ToString & "【" & _KindProjData.GetComponentName(pipeItem.ID) & "】"
            Next pipeItem

            If String.IsNullOrEmpty(paintDesp) Then
                Return Nothing
            End If

            Dim paintComponent As New Component.PaintComponent
            paintComponent.Type = PaintType.管道刷漆
            paintComponent.SystemType = AzSystemType.未定义
            Dim proptyId As Integer = KindProjData.SingleProject.ProjectDocument.AddComponentProperty(paintComponent.GetComponentProperty, 0)

            Return New SumQuantityData(Me, proptyId, Mid(paintDesp, 2), paintQuantity)
        End Function

        ''' <summary>
        ''' Pipe protective-layer area; it follows the same pattern and is also called for HVAC
        ''' water pipes.
        ''' </summary>
        Private Function CalcPlumPipeProtectiveLayer(ByVal lisProtectiveLayerSumData As List(Of SumQuantityData)) As SumQuantityData
            Dim elecKindData = DirectCast(Me.KindProjData, PlumbingKindProject)
            Dim protectiveLayerDesp As String = Nothing
            Dim protectiveLayerQuantity As Double
            Dim optionData As OptionsShowSumFormula = _KindProjData.SingleProject.ProjectDocument.OptionsShowSumFormula
            Dim optionFlag As Boolean = optionData.ShowPlumPipeProtectiveLayerFormula

            If elecKindData.ConduitProtectiveLayer Is Nothing Then
                Return Nothing
            End If

            '暖通专业时，启用暖通水管保护层显示设置
            If _KindProjData.SpecialityCategory = AzSpecialityCategory.通风空调 Then
                optionFlag = optionData.ShowHvacPipeProtectiveLayerFormula
            End If

            For Each pipeItem In lisProtectiveLayerSumData
                Dim protectiveLayerResult As KeyValuePairEx(Of String, Double) = elecKindData.ConduitProtectiveLayer.Calculate(_KindProjData.GetComponentById(pipeItem.ID), pipeItem.Quantity)

                If protectiveLayerResult Is Nothing Then
                    Continue For
                End If

                protectiveLayerResult.Value = Math.Round(protectiveLayerResult.Value, _KindProjData.SingleProject.ConvertCalcDigit)

                If protectiveLayerResult.Value = 0 Then
                    Continue For
                End If

                If optionFlag Then
                    If pipeItem.Formula = "/" OrElse String.IsNullOrEmpty(pipeItem.Formula) Then
                        pipeItem.Formula = "保护层：" & protectiveLayerResult.Key & "=" & protectiveLayerResult.Value.ToString & "(㎡)"
                    Else
                        pipeItem.Formula += vbCrLf & "保护层：" & protectiveLayerResult.Key & "=" & protectiveLayerResult.Value.ToString & "(㎡)"
                    End If
                End If

                protectiveLayerQuantity += protectiveLayerResult.Value
                protectiveLayerDesp += "+" & protectiveLayerResult.Value.ToString & "【" & _KindProjData.GetComponentName(pipeItem.ID) & "】"
            Next pipeItem

            If String.IsNullOrEmpty(protectiveLayerDesp) Then
                Return Nothing
            End If

            Dim protectiveLayerComponent As New Component.ProtectiveLayerComponent
            protectiveLayerComponent.Type = ProtectiveLayerType.管道保护层
            protectiveLayerComponent.SystemType = AzSystemType.未定义
            Dim proptyId As Integer = KindProjData.SingleProject.ProjectDocument.AddComponentProperty(protectiveLayerComponent.GetComponentProperty, 0)

            Return New SumQuantityData(Me, proptyId, Mid(protectiveLayerDesp, 2), protectiveLayerQuantity)
        End Function

        ''' <summary>
        ''' Duct insulation volume; unlike the other calculations it passes GetTotalPhysicalQuantity
        ''' instead of Quantity, and it does not set a system type on the generated component.
        ''' </summary>
        Private Function CalcAirDuctInsulate(ByVal lisInsulateSumData As List(Of SumQuantityData)) As SumQuantityData
            Dim hvacKindData = DirectCast(Me.KindProjData, HvacKindProject)
            Dim insualteDesp As String = Nothing
            Dim insualteQuantity As Double
            Dim optionData As OptionsShowSumFormula = _KindProjData.SingleProject.ProjectDocument.OptionsShowSumFormula

            If hvacKindData.AirDuctInsulate Is Nothing Then
                Return Nothing
            End If

            For Each ductItem In lisInsulateSumData
                ' The amount given to the calculator is the item's total physical quantity rather
                ' than its summed quantity.
                Dim insulateResult As KeyValuePairEx(Of String, Double) = hvacKindData.AirDuctInsulate.Calculate(_KindProjData.GetComponentById(ductItem.ID), ductItem.GetTotalPhysicalQuantity)

                If insulateResult Is Nothing Then
                    Continue For
                End If

                insulateResult.Value = Math.Round(insulateResult.Value, _KindProjData.SingleProject.ConvertCalcDigit)

                If insulateResult.Value = 0 Then
                    Continue For
                End If

                If optionData.ShowAirDuctInsulateFormula Then
                    If ductItem.Formula = "/" OrElse String.IsNullOrEmpty(ductItem.Formula) Then
                        ductItem.Formula = "保温：" & insulateResult.Key & "=" & insulateResult.Value.ToString & "(m³)"
                    Else
                        ductItem.Formula += vbCrLf & "保温：" & insulateResult.Key & "=" & insulateResult.Value.ToString & "(m³)"
                    End If
                End If

                insualteQuantity += insulateResult.Value
                insualteDesp += "+" & insulateResult.Value.ToString & "【" & _KindProjData.GetComponentName(ductItem.ID) & "】"
            Next ductItem

            If String.IsNullOrEmpty(insualteDesp) Then
                Return Nothing
            End If

            Dim insulateComponent As New Component.InsulationComponent
            insulateComponent.Type = InsulationType.风管保温

            Dim proptyId As Integer = KindProjData.SingleProject.ProjectDocument.AddComponentProperty(insulateComponent.GetComponentProperty, 0)

            Return New SumQuantityData(Me, proptyId, Mid(insualteDesp, 2), insualteQuantity)
        End Function

        ''' <summary>
        ''' Duct protective-layer area; each item's quantity is first converted by the duct's
        ''' section perimeter before it reaches the calculator.
        ''' </summary>
        Private Function CalcAirDuctProtectiveLayer(ByVal lisSumData As List(Of SumQuantityData)) As SumQuantityData
            Dim hvacKindData = DirectCast(Me.KindProjData, HvacKindProject)
            Dim protectiveDesp As String = Nothing
            Dim protectiveQuantity As Double
            Dim CircleQuantity As Double
            Dim optionData As OptionsShowSumFormula = _KindProjData.SingleProject.ProjectDocument.OptionsShowSumFormula

            If hvacKindData.AirDuctProtectiveLayer Is Nothing Then
                Return Nothing
            End If

            For Each quantityData In lisSumData
                Dim duct As Component.AirDuct = DirectCast(_KindProjData.GetComponentById(quantityData.ID), Component.AirDuct)
                ' Divides the quantity by perimeter/1000 and rounds to CalcDigit; for example,
                ' quantity 20 with a perimeter of 2000 passes 10 to the calculator. Only duct
                ' items reach this list, so the AirDuct cast matches.
                CircleQuantity = Math.Round(quantityData.Quantity / (duct.GetSectionPerimeter / 1000), _KindProjData.SingleProject.CalcDigit)

                Dim protectiveResult As KeyValuePairEx(Of String, Double) = hvacKindData.AirDuctProtectiveLayer.Calculate(_KindProjData.GetComponentById(quantityData.ID), CircleQuantity)

                If protectiveResult Is Nothing Then
                    Continue For
                End If

                protectiveResult.Value = Math.Round(protectiveResult.Value, _KindProjData.SingleProject.ConvertCalcDigit)

                If protectiveResult.Value = 0 Then
                    Continue For
                End If

                If optionData.ShowAirDuctProtectiveLayerFormula Then
                    If quantityData.Formula = "/" OrElse String.IsNullOrEmpty(quantityData.Formula) Then
                        quantityData.Formula = "保护层：" & protectiveResult.Key & "=" & protectiveResult.Value.ToString & "(㎡)"
                    Else
                        quantityData.Formula += vbCrLf & "保护层：" & protectiveResult.Key & "=" & protectiveResult.Value.ToString & "(㎡)"
                    End If
                End If

                protectiveQuantity += protectiveResult.Value
                protectiveDesp += "+" & protectiveResult.Value.ToString & "【" & _KindProjData.GetComponentName(quantityData.ID) & "】"
            Next quantityData

            If String.IsNullOrEmpty(protectiveDesp) Then
                Return Nothing
            End If

            Dim protectiveComponent As New Component.ProtectiveLayerComponent
            protectiveComponent.Type = ProtectiveLayerType.风管保护层

            Dim proptyId As Integer = KindProjData.SingleProject.ProjectDocument.AddComponentProperty(protectiveComponent.GetComponentProperty, 0)

            Return New SumQuantityData(Me, proptyId, Mid(protectiveDesp, 2), protectiveQuantity)
        End Function

        ''' <summary>
        ''' Duct support weight; the amount passed in is the sum of the item's duct physical totals
        ''' rather than its summed quantity.
        ''' </summary>
        Private Function CalcAirDuctHanger(ByVal lisHangerSumData As List(Of SumQuantityData)) As SumQuantityData
            Dim hvacKindData = DirectCast(Me.KindProjData, HvacKindProject)
            Dim hangerDesp As String = Nothing
            Dim hangerQuantity As Double
            Dim circleQuantity As Double
            Dim optionData As OptionsShowSumFormula = _KindProjData.SingleProject.ProjectDocument.OptionsShowSumFormula

            If hvacKindData.AirDuctHanger Is Nothing Then
                Return Nothing
            End If

            For Each ductItem In lisHangerSumData
                '重新计算风管的长度（物理量中记录的是延米长度，而支吊架应该根据面积进行核算）
                circleQuantity = 0

                ' Only physical entries of duct type count, so physical data of other types merged
                ' into the item is ignored; the sum is rounded to CalcDigit.
                For Each physicalData In ductItem.PhysicalItem
                    If physicalData.ComponentType = AzComponentType.风管 Then
                        circleQuantity += physicalData.Total
                    End If
                Next physicalData

                circleQuantity = Math.Round(circleQuantity, _KindProjData.SingleProject.CalcDigit)

                Dim hangerResult As KeyValuePairEx(Of String, Double) = hvacKindData.AirDuctHanger.Calculate(_KindProjData.GetComponentById(ductItem.ID), circleQuantity)

                If hangerResult Is Nothing Then
                    Continue For
                End If

                hangerResult.Value = Math.Round(hangerResult.Value, _KindProjData.SingleProject.ConvertCalcDigit)

                If hangerResult.Value = 0 Then
                    Continue For
                End If

                If optionData.ShowAirDuctHangerFormula Then
                    If ductItem.Formula = "/" OrElse String.IsNullOrEmpty(ductItem.Formula) Then
                        ductItem.Formula = "支吊架：" & hangerResult.Key & "=" & hangerResult.Value.ToString & "(kg)"
                    Else
                        ductItem.Formula += vbCrLf & "支吊架：" & hangerResult.Key & "=" & hangerResult.Value.ToString & "(kg)"
                    End If
                End If

                hangerQuantity += hangerResult.Value
                hangerDesp += "+" & hangerResult.Value.ToString & "【" & _KindProjData.GetComponentName(ductItem.ID) & "】"
            Next ductItem

            If String.IsNullOrEmpty(hangerDesp) Then
                Return Nothing
            End If

            Dim hangerComponent As New Component.SupportComponent
            hangerComponent.Type = SupportType.风管支吊架
            hangerComponent.SystemType = AzSystemType.未定义
            Dim proptyId As Integer = KindProjData.SingleProject.ProjectDocument.AddComponentProperty(hangerComponent.GetComponentProperty, 0)

            Return New SumQuantityData(Me, proptyId, Mid(hangerDesp, 2), hangerQuantity)
        End Function

        ''' <summary>
        ''' Paint for duct supports. Every duct item is passed in regardless of its flags, so the
        ''' calculator decides whether a duct yields an amount.
        ''' </summary>
        Private Function CalcAirDuctHangerPaint(ByVal lisHangerSumData As List(Of SumQuantityData)) As SumQuantityData
            Dim hvacKindData = DirectCast(Me.KindProjData, HvacKindProject)
            Dim hangerDesp As String = Nothing
            Dim hangerQuantity As Double
            Dim optionData As OptionsShowSumFormula = _KindProjData.SingleProject.ProjectDocument.OptionsShowSumFormula

            If hvacKindData.AirDuctHangerPaint Is Nothing Then
                Return Nothing
            End If

            For Each ductItem In lisHangerSumData
                ' Uses the item's summed quantity directly.
                Dim hangerResult As KeyValuePairEx(Of String, Double) = hvacKindData.AirDuctHangerPaint.Calculate(_KindProjData.GetComponentById(ductItem.ID), ductItem.Quantity)

                If hangerResult Is Nothing Then
                    Continue For
                End If

                hangerResult.Value = Math.Round(hangerResult.Value, _KindProjData.SingleProject.ConvertCalcDigit)

                If hangerResult.Value = 0 Then
                    Continue For
                End If

                ' This formula line has no unit suffix, and its label starts with the same
                ' characters as the plain support label but differs afterwards, so
                ' ResummarizeByCondition sorts the two into separate groups.
                If optionData.ShowAirDuctHangerPaintFormula Then
                    If ductItem.Formula = "/" OrElse String.IsNullOrEmpty(ductItem.Formula) Then
                        ductItem.Formula = "支吊架刷漆：" & hangerResult.Key & "=" & hangerResult.Value.ToString
                    Else
                        ductItem.Formula += vbCrLf & "支吊架刷漆：" & hangerResult.Key & "=" & hangerResult.Value.ToString
                    End If
                End If

                hangerQuantity += hangerResult.Value
                hangerDesp += "+" & hangerResult.Value.ToString & "【" & _KindProjData.GetComponentName(ductItem.ID) & "】"
            Next ductItem

            If String.IsNullOrEmpty(hangerDesp) Then
                Return Nothing
            End If

            Dim paintComponent As New Component.PaintComponent
            paintComponent.Type = PaintType.支吊架刷漆
            paintComponent.SystemType = AzSystemType.未定义
            Dim proptyId As Integer = KindProjData.SingleProject.ProjectDocument.AddComponentProperty(paintComponent.GetComponentProperty, 0)

            Return New SumQuantityData(Me, proptyId, Mid(hangerDesp, 2), hangerQuantity)
        End Function

        ''' <summary>
        ''' Duct surface paint area, built only for ducts flagged for painting, using the duct paint
        ''' calculator and option.
        ''' </summary>
        Private Function CalcAirDuctPaint(ByVal lisHangerSumData As List(Of SumQuantityData)) As SumQuantityData
            Dim hvacKindData = DirectCast(Me.KindProjData, HvacKindProject)
            Dim paintDesp As String = Nothing
            Dim paintQuantity As Double
            Dim optionData As OptionsShowSumFormula = _KindProjData.SingleProject.ProjectDocument.OptionsShowSumFormula

            If hvacKindData.AirDuctPaint Is Nothing Then
                Return Nothing
            End If

            For Each ductItem In lisHangerSumData
                Dim paintResult As KeyValuePairEx(Of String, Double) = hvacKindData.AirDuctPaint.Calculate(_KindProjData.GetComponentById(ductItem.ID), ductItem.Quantity)

                If paintResult Is Nothing Then
                    Continue For
                End If

                paintResult.Value = Math.Round(paintResult.Value, _KindProjData.SingleProject.ConvertCalcDigit)

                If paintResult.Value = 0 Then
                    Continue For
                End If

                If optionData.ShowAirDuctPaintFormula Then
                    If ductItem.Formula = "/" OrElse String.IsNullOrEmpty(ductItem.Formula) Then
                        ductItem.Formula = "刷漆：" & paintResult.Key & "=" & paintResult.Value.ToString & "(㎡)"
                    Else
                        ductItem.Formula += vbCrLf & "刷漆：" & paintResult.Key & "=" & paintResult.Value.ToString & "(㎡)"
                    End If
                End If

                paintQuantity += paintResult.Value
                paintDesp += "+" & paintResult.Value.ToString & "【" & _KindProjData.GetComponentName(ductItem.ID) & "】"
            Next ductItem

            If String.IsNullOrEmpty(paintDesp) Then
                Return Nothing
            End If

            Dim paintComponent As New Component.PaintComponent
            paintComponent.Type = PaintType.风管刷漆
            paintComponent.SystemType = AzSystemType.未定义
            Dim proptyId As Integer = KindProjData.SingleProject.ProjectDocument.AddComponentProperty(paintComponent.GetComponentProperty, 0)

            Return New SumQuantityData(Me, proptyId, Mid(paintDesp, 2), paintQuantity)
        End Function

        ''' <summary>
        ''' Sorts listed items into tray and electric-pipe groups, runs the matching calculations
        ''' and collects the non-Nothing results by id. It runs after origin items are listed and
        ''' before conditional regrouping, so the formula lines it appends are visible to
        ''' ResummarizeByCondition.
        ''' </summary>
        Private Function CalcElectricConvertQuantity() As Dictionary(Of Integer, SumQuantityData)
            '需要转换为支吊架的线槽
            Dim lisCableTray As New List(Of SumQuantityData)
            '需要转换为支吊架的线管
            Dim lisElecPipeHanger As New List(Of SumQuantityData)
            Dim lisElecPipePaint As New List(Of SumQuantityData)
            Dim dicResult As Dictionary(Of Integer, SumQuantityData)

            ' Only origin items are in the list at this point; convert items are added to it
            ' later.
            For Each quantityData In lisSumQuantity
                Dim pipeData As Component.ElectricPipe

                Select Case quantityData.ComponentType
                    Case AzComponentType.桥架
                        '线槽
                        lisCableTray.Add(quantityData)

                    Case AzComponentType.配管
                        '线管
                        pipeData = DirectCast(_KindProjData.GetComponentById(quantityData.ID), Component.ElectricPipe)

                        ' Paint and support flags are tested independently, so one pipe can feed
                        ' both the paint and the hanger calculation.
                        If pipeData.IsPaint Then
                            '刷漆
                            lisElecPipePaint.Add(quantityData)
                        End If

                        If pipeData.IsHanger Then
                            '需要支吊架
                            lisElecPipeHanger.Add(quantityData)
                        End If

                    Case Else
                        Continue For
                End Select
            Next quantityData

            ' Dictionary.Add throws if two calculations return the same property id.
            dicResult = New Dictionary(Of Integer, SumQuantityData)

            '创建线槽支架
            If lisCableTray.Count > 0 Then
                Dim hangerData As SumQuantityData = Me.CalcCableTrayHanger(lisCableTray)

                If Not hangerData Is Nothing Then
                    Call dicResult.Add(hangerData.ID, hangerData)
                End If
            End If

            '创建线管支架
            If lisElecPipeHanger.Count > 0 Then
                Dim hangerData As SumQuantityData = Me.CalcElecPipeHanger(lisElecPipeHanger)

                If Not hangerData Is Nothing Then
                    Call dicResult.Add(hangerData.ID, hangerData)
                End If
            End If

            '电管刷漆
            If lisElecPipePaint.Count > 0 Then
                Dim sumData As SumQuantityData = Me.CalcElecPipePaint(lisElecPipePaint)

                If Not sumData Is Nothing Then
                    Call dicResult.Add(sumData.ID, sumData)
                End If
            End If

            Return dicResult
        End Function

        ''' <summary>
        ''' Only pipe items are considered, and each of the four flags adds the item to its own list
        ''' independently before each non-empty list is converted.
        ''' </summary>
        Private Function CalcPlumbingConvertQuantity() As Dictionary(Of Integer, SumQuantityData)
            '需要转化为支吊架的管道
            Dim lisNeedSupport As New List(Of SumQuantityData)
            '需要转化为保温的管道
            Dim lisIsInsulate As New List(Of SumQuantityData)
            '需要转化为刷漆的管道
            Dim lisIsPaint As New List(Of SumQuantityData)
            '需要转化为保护层的管道
            Dim lisNeedProtectiveLayer As New List(Of SumQuantityData)

            For Each sumQD In lisSumQuantity
                Dim pipeComp As Component.Pipe

                If sumQD.ComponentType <> AzComponentType.管道 Then
                    Continue For
                End If

                ' Pipe-type items are assumed to resolve to Component.Pipe; the DirectCast throws
                ' otherwise.
                pipeComp = DirectCast(Me._KindProjData.GetComponentById(sumQD.ID), Component.Pipe)

                If pipeComp.IsHanger Then
                    '需要支吊架
                    lisNeedSupport.Add(sumQD)
                End If

                If pipeComp.IsInsulate Then
                    '需要保温
                    lisIsInsulate.Add(sumQD)
                End If

                If pipeComp.IsPaint Then
                    '需要刷漆
                    lisIsPaint.Add(sumQD)
                End If

                If pipeComp.WithProtectiveLayer Then
                    '需要保护层
                    lisNeedProtectiveLayer.Add(sumQD)
                End If
            Next sumQD

            ' The constructor argument is only an initial capacity; the dictionary grows if all
            ' four results are present.
            Dim dicResult As New Dictionary(Of Integer, SumQuantityData)(3)

            If lisNeedSupport.Count > 0 Then
                '创建支吊架
                Dim sumQuantity = CalcPlumPipeHanger(lisNeedSupport)

                If Not sumQuantity Is Nothing Then
                    Call dicResult.Add(sumQuantity.ID, sumQuantity)
                End If
            End If

            If lisIsInsulate.Count > 0 Then
                '创建保温
                Dim sumQuantity = CalcPlumPipeInsulate(lisIsInsulate)

                If Not sumQuantity Is Nothing Then
                    Call dicResult.Add(sumQuantity.ID, sumQuantity)
                End If
            End If

            If lisIsPaint.Count > 0 Then
                '创建刷漆
                Dim sumQuantity = CalcPlumPipePaint(lisIsPaint)

                If Not sumQuantity Is Nothing Then
                    Call dicResult.Add(sumQuantity.ID, sumQuantity)
                End If
            End If

            If lisNeedProtectiveLayer.Count > 0 Then
                '创建保护层
                Dim sumQuantity = CalcPlumPipeProtectiveLayer(lisNeedProtectiveLayer)

                If Not sumQuantity Is Nothing Then
                    Call dicResult.Add(sumQuantity.ID, sumQuantity)
                End If
            End If

            Return dicResult
        End Function

        ''' <summary>
        ''' HVAC projects get five duct conversions and four water-pipe conversions. Water pipes
        ''' reuse the plumbing calculations, which select the HVAC display options, and any
        ''' non-electric, non-plumbing speciality comes here.
        ''' </summary>
        Private Function CalcHvacConvertQuantity() As Dictionary(Of Integer, SumQuantityData)
            '需要转化为刷漆的风管
            Dim lisDuctPaint As New List(Of SumQuantityData)
            '需要转化为支吊架的风管
            Dim lisNeedSupportDuct As New List(Of SumQuantityData)
            '需要转化为保温的风管
            Dim lisIsNeedInsulate As New List(Of SumQuantityData)
            '需要转化为保护层的风管
            Dim lisIsNeedProtectiveLayer As New List(Of SumQuantityData)
            '需要转化为支架刷漆的风管
            Dim lisNeedDuctHangerPaint As New List(Of SumQuantityData)

            '需要转化为支吊架的水管
            Dim lisNeedSupportPipe As New List(Of SumQuantityData)
            '需要转化为保温的水管
            Dim lisIsNeedInsulatePipe As New List(Of SumQuantityData)
            '需要转化为保护层的水管
            Dim lisIsNeedProtectiveLayerPipe As New List(Of SumQuantityData)
            '需要转化为刷漆的水管
            Dim lisIsNeedPaint As New List(Of SumQuantityData)

            For Each sumQd In lisSumQuantity
                Select Case sumQd.ComponentType
                    Case AzComponentType.风管
                        Dim ductComp As Component.AirDuct = DirectCast(Me._KindProjData.GetComponentById(sumQd.ID), Component.AirDuct)
                        ' Every duct goes into the support-paint list before its flags are
                        ' checked; the other duct lists depend on flags.
                        lisNeedDuctHangerPaint.Add(sumQd)
                        If ductComp.IsPaint Then
                            lisDuctPaint.Add(sumQd)
                        End If

                        If ductComp.IsHanger Then
                            lisNeedSupportDuct.Add(sumQd)
                        End If

                        If ductComp.IsInsulate Then
                            lisIsNeedInsulate.Add(sumQd)
                        End If

                        If ductComp.WithProtectiveLayer Then
                            lisIsNeedProtectiveLayer.Add(sumQd)
                        End If

                    Case AzComponentType.管道
                        ' Water pipes in HVAC drawings use the same flags as in plumbing.
                        Dim pipeComp As Component.Pipe = DirectCast(Me._KindProjData.GetComponentById(sumQd.ID), Component.Pipe)

                        If pipeComp.IsHanger Then
                            '需要支吊架
                            lisNeedSupportPipe.Add(sumQd)
                        End If

                        If pipeComp.IsInsulate Then
                            '需要保温
                            lisIsNeedInsulatePipe.Add(sumQd)
                        End If

                        If pipeComp.IsPaint Then
                            '需要刷漆
                            lisIsNeedPaint.Add(sumQd)
                        End If

                        If pipeComp.WithProtectiveLayer Then
                            '需要保护层
                            lisIsNeedProtectiveLayerPipe.Add(sumQd)
                        End If

                    Case Else
                        Continue For
                End Select
            Next sumQd

            ' An initial capacity only; up to nine results can be added.
            Dim dicResult As New Dictionary(Of Integer, SumQuantityData)(5)

            If lisNeedSupportDuct.Count > 0 Then
                '创建支吊架
                Dim sumQuantity = CalcAirDuctHanger(lisNeedSupportDuct)

                If Not sumQuantity Is Nothing Then
                    Call dicResult.Add(sumQuantity.ID, sumQuantity)
                End If
            End If

            If lisDuctPaint.Count > 0 Then
                '创建刷漆
                Dim sumQuantity = CalcAirDuctPaint(lisDuctPaint)

                If Not sumQuantity Is Nothing Then
                    Call dicResult.Add(sumQuantity.ID, sumQuantity)
                End If
            End If

            If lisIsNeedInsulate.Count > 0 Then
                '创建保温
                Dim sumQuantity = CalcAirDuctInsulate(lisIsNeedInsulate)

                If Not sumQuantity Is Nothing Then
                    Call dicResult.Add(sumQuantity.ID, sumQuantity)
                End If
            End If

            If lisIsNeedProtectiveLayer.Count > 0 Then
                '创建保护层
                Dim sumQuantity = CalcAirDuctProtectiveLayer(lisIsNeedProtectiveLayer)

                If Not sumQuantity Is Nothing Then
                    Call dicResult.Add(sumQuantity.ID, sumQuantity)
                End If
            End If

            If lisNeedDuctHangerPaint.Count > 0 Then
                '创建支架刷漆
                Dim sumQuantity = CalcAirDuctHangerPaint(lisNeedDuctHangerPaint)

                If Not sumQuantity Is Nothing Then
                    Call dicResult.Add(sumQuantity.ID, sumQuantity)
                End If
            End If

            '创建水管支吊架
            If lisNeedSupportPipe.Count > 0 Then
                ' A plumbing support item and an HVAC duct support item get ids from different
                ' support kinds, so both can sit in dicResult.
                Dim sumQuantity = CalcPlumPipeHanger(lisNeedSupportPipe)

                If Not sumQuantity Is Nothing Then
                    Call dicResult.Add(sumQuantity.ID, sumQuantity)
                End If
            End If

            If lisIsNeedInsulatePipe.Count > 0 Then
                '创建保温
                Dim sumQuantity = CalcPlumPipeInsulate(lisIsNeedInsulatePipe)

                If Not sumQuantity Is Nothing Then
                    Call dicResult.Add(sumQuantity.ID, sumQuantity)
                End If
            End If

            If lisIsNeedPaint.Count > 0 Then
                '创建刷漆
                Dim sumQuantity = CalcPlumPipePaint(lisIsNeedPaint)

                If Not sumQuantity Is Nothing Then
                    Call dicResult.Add(sumQuantity.ID, sumQuantity)
                End If
            End If

            If lisIsNeedProtectiveLayerPipe.Count > 0 Then
                '创建保护层
                Dim sumQuantity = CalcPlumPipeProtectiveLayer(lisIsNeedProtectiveLayerPipe)

                If Not sumQuantity Is Nothing Then
                    Call dicResult.Add(sumQuantity.ID, sumQuantity)
                End If
            End If

            Return dicResult
        End Function

#End Region

        ''' <summary>
        ''' Returns the live list itself, so bound controls see refreshes, although the list raises
        ''' no change notifications of its own.
        ''' </summary>
        Private Function GetList() As IList Implements System.ComponentModel.IListSource.GetList
            Return lisSumQuantity
        End Function

        ''' <summary>
        ''' The core refresh, in order: clear and regroup the physical quantities, merge transfer
        ''' sources into targets, list non-empty non-source items with recomputed quantities,
        ''' optionally drop empty items, derive convert items, prune stale convert items, optionally
        ''' regroup by condition, append convert items, then sort. Convert items are derived before
        ''' conditional regrouping so their formula lines can be merged, and they are appended
        ''' afterwards so they are never regrouped.
        ''' </summary>
        Private Sub RefreshQuantity(ByVal physicalQuantities As IEnumerable(Of PhysicalQuantity))
            Dim dicConvertComponentId As Dictionary(Of Integer, SumQuantityData)

            ' Clearing first keeps the existing item objects, so AddQuantity refills them and
            ' their references stay valid.
            Me.Clear()

            ' Duplicate entries in the sequence are added as many times as they appear.
            For Each physicalQuantityData In physicalQuantities
                Call AddQuantity(physicalQuantityData)
            Next physicalQuantityData

            '先统计具有转化关系的构件工程量
            Dim hashConverQuantity As New HashSet(Of Integer)
            ' New transfer targets are held here because adding to dicOriginSumQuantity while
            ' enumerating it would throw InvalidOperationException; they are merged in after the
            ' loop.
            Dim dicConvertQuantity As New Dictionary(Of Integer, SumQuantityData)

            ' Each origin item with transfer ids copies all of its physical data into every
            ' target, and its own id is recorded so it is not listed. For example, item 7
            ' transferring to {3, 8} with only 3 present adds 7's data to item 3 and to a new item
            ' 8, and item 7 is skipped.
            For Each kvpComponent In dicOriginSumQuantity
                ' Nothing means the component has no transfer relation.
                Dim arrTransferIDs() As Integer = kvpComponent.Value.GetTransferIds

                If arrTransferIDs Is Nothing Then
                    Continue For
                End If

                ' Per target id, an existing origin item takes precedence, then a target already
                ' created for an earlier source, and only then a new empty item.
                Dim targetQuantity As SumQuantityData = Nothing

                '遍历转换后的构件集合
                For Each kvpConvertType In arrTransferIDs
                    '原图有此构件，则与原来的一并计算
                    If dicOriginSumQuantity.ContainsKey(kvpConvertType) Then
                        ' The data is added to an existing origin target alongside that target's
                        ' own physical data.
                        targetQuantity = dicOriginSumQuantity(kvpConvertType)
                    ElseIf dicConvertQuantity.ContainsKey(kvpConvertType) Then
                        targetQuantity = dicConvertQuantity(kvpConvertType)
                    Else
                        '原图没有此构件，则另外计算
                        targetQuantity = New SumQuantityData(Me, kvpConvertType, "", 0)

                        Call dicConvertQuantity.Add(targetQuantity.ID, targetQuantity)
                    End If

                    '将原构件中的所有物理量都拷贝到新创建的类型中
                    For Each physicalData In kvpComponent.Value.PhysicalItem
                        ' The source keeps its physical data too, so RefreshQuantity() can later
                        ' gather the same physical quantity from both items; its HashSet removes
                        ' the duplicates.
                        targetQuantity.Add(physicalData)
                    Next physicalData
                Next kvpConvertType

                '所有转化过的就不再计算了
                Call hashConverQuantity.Add(kvpComponent.Value.ID)
            Next kvpComponent

            '将独立计算的构件加入
            For Each kvpQuantity In dicConvertQuantity
                ' These keys are known to be absent from dicOriginSumQuantity, because targets are
                ' created only when the origin has no such key.
                Call Me.dicOriginSumQuantity.Add(kvpQuantity.Key, kvpQuantity.Value)
            Next kvpQuantity

            '之后先计算原构件的工程量
            Call lisSumQuantity.Clear()
            Dim deleteQuantity As New List(Of Integer)

            For Each kvpQuantity In dicOriginSumQuantity
                ' Items left empty after regrouping are not listed and become deletion candidates.
                If kvpQuantity.Value.PhysicalItem.Count = 0 Then
                    deleteQuantity.Add(kvpQuantity.Key)
                    Continue For
                End If

                '如果此构件有转换关系，则不再重新计算
                If hashConverQuantity.Contains(kvpQuantity.Value.ID) Then
                    ' Transfer sources are left out of the list because their quantities are
                    ' counted in their targets.
                    Continue For
                End If

                ' Each listed item recomputes its own quantity and formula from its physical data.
                kvpQuantity.Value.RefreshQuantity()

                Call lisSumQuantity.Add(kvpQuantity.Value)
            Next kvpQuantity

            '删除所有物理量都不存在的工程量数据
            If Me.IsSumAllPhysical Then
                ' Removal happens after the loop to avoid modifying the dictionary during
                ' enumeration; after filtered refreshes the empty items stay in it for reuse.
                For Each id As Integer In deleteQuantity
                    Call dicOriginSumQuantity.Remove(id)
                Next id
            End If

            '统计转化类型的构件工程量
            dicConvertComponentId = Nothing

            '创建三个基础类型的工程量项
            If _KindProjData.SpecialityCategory = AzSpecialityCategory.电气工程 Then
                ' Electric projects get tray and electric-pipe conversions, plumbing projects get
                ' pipe conversions, and any other speciality falls to the HVAC conversion.
                dicConvertComponentId = Me.CalcElectricConvertQuantity
            ElseIf _KindProjData.SpecialityCategory = AzSpecialityCategory.水暖工程 Then
                dicConvertComponentId = Me.CalcPlumbingConvertQuantity
            Else
                ' The HVAC path casts the project to HvacKindProject for duct conversions.
                dicConvertComponentId = Me.CalcHvacConvertQuantity
            End If

            '删除之前存在，现在又不存在的转化类型
            deleteQuantity.Clear()

            ' Convert items whose id was not produced this time are collected and removed
            ' afterwards, again avoiding changes during enumeration.
            For Each kvpConvertType As KeyValuePair(Of Integer, SumQuantityData) In dicConvertSumQuantity
                If dicConvertComponentId.ContainsKey(kvpConvertType.Key) Then
                    Continue For
                End If

                '从汇总项中将其删除
                deleteQuantity.Add(kvpConvertType.Key)
            Next kvpConvertType

            For Each id As Integer In deleteQuantity
                Call dicConvertSumQuantity.Remove(id)
            Next id

            ' When condition summing is on, only the origin items listed so far are regrouped;
            ' convert items are appended after this step.
            If _KindProjData.SumConditionManager.IsSumByCondition Then
                '如果进行了条件汇总，则所有的数据都需要重新汇总
                Dim arrResult = ResummarizeByCondition(lisSumQuantity)

                ' The regrouped array replaces the list, so matched property items disappear from
                ' it and their condition items take their place.
                Call lisSumQuantity.Clear()
                Call lisSumQuantity.AddRange(arrResult)
            End If

            '将转化类型的工程量也加入到列表中
            Dim sumQuantity As SumQuantityData = Nothing

            ' An existing convert item with the same key takes the new values through CopyFrom,
            ' keeping its identity; otherwise the new item is stored, and the stored object is
            ' what gets listed.
            For Each kvpConvertType In dicConvertComponentId
                If dicConvertSumQuantity.TryGetValue(kvpConvertType.Key, sumQuantity) Then
                    ' CopyFrom keeps the object that ReadFromXml or an earlier refresh registered.
                    Call sumQuantity.CopyFrom(kvpConvertType.Value)
                Else
                    Call dicConvertSumQuantity.Add(kvpConvertType.Key, kvpConvertType.Value)
                End If

                ' Reading back from the dictionary lists the same instance in either branch.
                Call lisSumQuantity.Add(Me.dicConvertSumQuantity(kvpConvertType.Key))
            Next kvpConvertType

            ' Releases spare list capacity after the rebuild.
            Call lisSumQuantity.TrimExcess()

            '排序
            Call Me.Sort()
        End Sub

        ''' <summary>
        ''' Regroups property items under matched sum conditions. Unmatched items pass through under
        ''' their own id. Matched items have their physical data merged into one condition item per
        ''' condition ID, and that item gets a generated formula and a quantity equal to the sum of
        ''' its sources' quantities. The returned array holds pass-through and condition items in
        ''' the result dictionary's order.
        ''' </summary>
        Private Function ResummarizeByCondition(ByVal lisSumDataByProperty As List(Of SumQuantityData)) As SumQuantityData()
            ' Matches are rebuilt from scratch, so matches read from XML or left by earlier
            ' refreshes disappear unless a component matches them again.
            dicSumConditionMapping.Clear()

            Dim condition As SumConditionMatch = Nothing
            Dim result As New Dictionary(Of Integer, SumQuantityData)
            Dim dicConditionMapping As New Dictionary(Of Integer, List(Of SumQuantityData))
            Dim deleteLs As List(Of Integer)

            For Each sumPropertyData As SumQuantityData In lisSumDataByProperty
                condition = Nothing

                ' Component types without condition data always pass through unchanged.
                Dim conditionData As SumConditionnData = _KindProjData.SumConditionManager.GetConditionData(sumPropertyData.ComponentType)

                If Not conditionData Is Nothing Then
                    Dim azCom As Component.AzComponent = _KindProjData.GetComponentById(sumPropertyData.ID)

                    ' Matching takes the component object, so two items of the same type can land
                    ' under different conditions or none.
                    condition = conditionData.Match(azCom)

                    ' The first match object seen for a given ID is the one stored and later
                    ' written to XML.
                    If (Not condition Is Nothing) AndAlso (Not dicSumConditionMapping.ContainsKey(condition.ID)) Then
                        dicSumConditionMapping.Add(condition.ID, condition)
                    End If
                End If

                '将此工程量下的物理量都加入到结果中
                If condition Is Nothing Then
                    ' The pass-through item is returned as the same object, with its formula and
                    ' quantity left unchanged.
                    result.Add(sumPropertyData.ID, sumPropertyData)
                Else
                    '新条件汇总中的工程量数据项
                    Dim sumConditionQuantity As SumQuantityData = Nothing

                    ' Checking result first means a cached condition item is cleared only the
                    ' first time its condition is met in this pass; later matching items
                    ' accumulate into it instead of wiping it.
                    If Not result.TryGetValue(condition.ID, sumConditionQuantity) Then
                        ' Reusing the cached item keeps its identity, and any category or tag
                        ' color set earlier, across refreshes.
                        If dicConditionSumQuantity.TryGetValue(condition.ID, sumConditionQuantity) Then
                            sumConditionQuantity.Clear()
                        Else
                            sumConditionQuantity = New SumQuantityData(Me, condition, 0)
                            dicConditionSumQuantity.Add(condition.ID, sumConditionQuantity)
                        End If

                        ' Condition items share result with pass-through items, keyed by condition
                        ' ID.
                        result.Add(condition.ID, sumConditionQuantity)
                    End If

                    '复制物理量信息到结果中
                    For Each physicalData As PhysicalQuantity In sumPropertyData.PhysicalItem
                        ' The property item keeps its physical data as well; it is not listed
                        ' after regrouping.
                        Call sumConditionQuantity.Add(physicalData)
                    Next physicalData

                    '缓存构件ID和工程量的对应关系
                    Dim lisSamePropertyComponent As List(Of SumQuantityData) = Nothing

                    If Not dicConditionMapping.TryGetValue(condition.ID, lisSamePropertyComponent) Then
                        lisSamePropertyComponent = New List(Of SumQuantityData)
                        dicConditionMapping.Add(condition.ID, lisSamePropertyComponent)
                    End If

                    ' The source items are remembered per condition ID, because the formula and
                    ' quantity below are built from their summed values rather than from the
                    ' merged physical data.
                    lisSamePropertyComponent.Add(sumPropertyData)
                End If
            Next sumPropertyData

            '删除不存在的工程量信息
            deleteLs = New List(Of Integer)
            ' Cached condition items that no property item matched this time are removed after the
            ' scan.
            For Each kvp As KeyValuePair(Of Integer, SumQuantityData) In dicConditionSumQuantity
                If result.ContainsKey(kvp.Key) Then
                    Continue For
                End If

                deleteLs.Add(kvp.Key)
            Next kvp
            For Each delID As Integer In deleteLs
                dicConditionSumQuantity.Remove(delID)
            Next delID

            '汇总小数计算错误
            Dim sumAreaQuantityError As Double = 0
            ' Counts identical "quantity【name】" strings so that repeats can be written as a
            ' multiplier.
            Dim dicNameCount = New Dictionary(Of String, Integer)
            Dim areaDescription As String = Nothing

            ' Only condition items are processed; pass-through items are skipped because their
            ' keys are not condition IDs.
            For Each kvpQuantity In result
                If Not Me.dicSumConditionMapping.ContainsKey(kvpQuantity.Key) Then
                    Continue For
                End If

                ' Reset for each condition item, so every condition item totals only its own
                ' sources.
                sumAreaQuantityError = 0

                dicNameCount.Clear()

                Dim lisHanger As New List(Of String)
                Dim lisPaint As New List(Of String)
                Dim lisInsulate As New List(Of String)
                Dim lisProtectiveLayer As New List(Of String)
                Dim lisHangerPaint As New List(Of String)
                Dim dicItem As New Dictionary(Of String, List(Of String))

                For Each sumQuantity As SumQuantityData In dicConditionMapping(kvpQuantity.Key)
                    ' For example, sources of 12.5, 12.5 and 3 total 28, which SetQuantity assigns
                    ' below.
                    sumAreaQuantityError += sumQuantity.Quantity

                    ' For example, two sources showing "12.5【DuctA】" and one showing "3【DuctB】"
                    ' count 2 and 1, producing "工程量：12.5【DuctA】*2+3【DuctB】".
                    Dim descripiton = sumQuantity.Quantity.ToString & "【" & _KindProjData.GetComponentById(sumQuantity.ID).Name & "】"

                    If dicNameCount.ContainsKey(descripiton) Then
                        dicNameCount(descripiton) += 1
                    Else
                        dicNameCount.Add(descripiton, 1)
                    End If

                    ' Each line appended by the Calc functions has the form label, expression,
                    ' equals sign and value; it is split off here and filed under its label with
                    ' the source component's name appended, while the first line and lines with
                    ' unknown labels are ignored.
                    Dim formulas = sumQuantity.Formula.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)

                    For Each formula In formulas
                        '支吊架
                        If formula.StartsWith("支吊架：", StringComparison.InvariantCulture) Then
                            Dim str As String = formula.Replace("支吊架：", "") & "【" & _KindProjData.GetComponentById(sumQuantity.ID).Name & "】"

                            lisHanger.Add(str)

                            ' dicItem stores the list reference, so one Add per label is enough
                            ' and later lines still show up; each label becomes one CRLF-prefixed
                            ' section of "+"-joined entries.
                            If Not dicItem.ContainsKey("支吊架：") Then
                                dicItem.Add("支吊架：", lisHanger)
                            End If
                        End If

                        '刷漆
                        If formula.StartsWith("刷漆：", StringComparison.InvariantCulture) Then
                            Dim str As String = formula.Replace("刷漆：", "") & "【" & _KindProjData.GetComponentById(sumQuantity.ID).Name & "】"

                            lisPaint.Add(str)

                            If Not dicItem.ContainsKey("刷漆：") Then
                                dicItem.Add("刷漆：", lisPaint)
                            End If
                        End If

                        '保温
                        If formula.StartsWith("保温：", StringComparison.InvariantCulture) Then
                            Dim str As String = formula.Replace("保温：", "") & "【" & _KindProjData.GetComponentById(sumQuantity.ID).Name & "】"

                            lisInsulate.Add(str)

                            If Not dicItem.ContainsKey("保温：") Then
                                dicItem.Add("保温：", lisInsulate)
                            End If
                        End If

                        '保护层
                        If formula.StartsWith("保护层：", StringComparison.InvariantCulture) Then
                            Dim str As String = formula.Replace("保护层：", "") & "【" & _KindProjData.GetComponentById(sumQuantity.ID).Name & "】"

                            lisProtectiveLayer.Add(str)

                            If Not dicItem.ContainsKey("保护层：") Then
                                dicItem.Add("保护层：", lisProtectiveLayer)
                            End If
                        End If

                        '支架刷漆
                        If formula.StartsWith("支吊架刷漆：", StringComparison.InvariantCulture) Then
                            Dim str As String = formula.Replace("支吊架刷漆：", "") & "【" & _KindProjData.GetComponentById(sumQuantity.ID).Name & "】"

                            lisHangerPaint.Add(str)

                            If Not dicItem.ContainsKey("支吊架刷漆：") Then
                                dicItem.Add("支吊架刷漆：", lisHangerPaint)
                            End If
                        End If
                    Next formula
                Next sumQuantity

                '开始汇总面积
                areaDescription = "工程量："

                ' A count of 1 is written bare and larger counts as "*n"; every entry ends with
                ' "+", which is trimmed below.
                For Each kvpPair As KeyValuePair(Of String, Integer) In dicNameCount
                    If kvpPair.Value = 1 Then
                        areaDescription += kvpPair.Key & "+"
                    Else
                        areaDescription += kvpPair.Key & "*" & kvpPair.Value.ToString & "+"
                    End If
                Next kvpPair

                Dim itemDescription As String = Nothing

                ' itemDescription starts as Nothing and concatenation treats it as empty, so the
                ' first section begins with a CRLF after the quantity line.
                If dicItem.Count > 0 Then
                    For Each kvpFomular As KeyValuePair(Of String, List(Of String)) In dicItem
                        itemDescription += vbCrLf & kvpFomular.Key & String.Join("+", kvpFomular.Value)
                    Next kvpFomular

                    ' Each condition item has at least one source, so areaDescription always ends
                    ' with one "+" for Substring to drop.
                    kvpQuantity.Value.Formula = areaDescription.Substring(0, areaDescription.Length - 1) & itemDescription
                Else
                    kvpQuantity.Value.Formula = areaDescription.Substring(0, areaDescription.Length - 1)
                End If

                ' The quantity is the plain sum of the source quantities, replacing whatever the
                ' merged physical data would give.
                Call kvpQuantity.Value.SetQuantity(sumAreaQuantityError)
                Call kvpQuantity.Value.TrimExcess()
            Next kvpQuantity

            ' Pass-through and condition items are returned together, and RefreshQuantity sorts
            ' the combined list afterwards.
            Return result.Values.ToArray
        End Function

    End Class

End Namespace
