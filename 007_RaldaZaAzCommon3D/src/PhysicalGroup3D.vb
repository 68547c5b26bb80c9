' Builds a tree of quantity groups from a flat list of component parts, splitting it level by
' level by floor, region, system or a named property. CreateGroup checks and collects the levels,
' creates a root that holds every part, and calls GroupComponentQuantity. That method splits the
' node's parts into child nodes using the parameters of the first level, then recurses into each
' child with the remaining levels. Parts are moved out of a node's list into its children, so a
' node that has been split keeps at most the parts no parameter could place. QuantityItem is a
' read-only view over that same list and reflects these moves.
Imports System.Collections.ObjectModel
Imports RaldaZa.NetExtension.DataEx
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.Document

''' <summary>
''' 表示一个工程量统计（分组）
''' </summary>
''' <remarks></remarks>
Public Class PhysicalGroup3D
  Inherits TreeData

  ''' <summary>
  ''' Set once GroupComponentQuantity has run to the end for this node; a second run throws.
  ''' </summary>
  Private isGrouped As Boolean
  ''' <summary>
  ''' Parts owned directly by this node; the grouping methods move them into child nodes and clear
  ''' this list.
  ''' </summary>
  Private ReadOnly lisQuantityItem As New List(Of ComponentsPartsModel)
  ''' <summary>
  ''' Wraps lisQuantityItem in the constructor, so it shows the current contents rather than a
  ''' snapshot.
  ''' </summary>
  Private ReadOnly _quantityItem As ReadOnlyCollection(Of ComponentsPartsModel)
  ''' <summary>
  ''' 所属分组
  ''' </summary>
  ''' <remarks></remarks>
  Private ReadOnly _group As PhysicalGroupParameter
  ''' <summary>
  ''' 子分组
  ''' </summary>
  ''' <remarks></remarks>
  Private ReadOnly _childGroups As ReadOnlyCollection(Of ReadOnlyCollection(Of PhysicalGroupParameter))


  ''' <summary>
  ''' 分组
  ''' </summary>
  ''' <remarks></remarks>
  Public ReadOnly Property Group As PhysicalGroupParameter
    Get
      Return _group
    End Get
  End Property

  ''' <summary>
  ''' 子分组
  ''' </summary>
  ''' <remarks></remarks>
  Public ReadOnly Property ChildGroup As ReadOnlyCollection(Of ReadOnlyCollection(Of PhysicalGroupParameter))
    Get
      ' Nothing when the node has no further grouping levels; element 0 is the level this node
      ' splits by, and the rest go to its children.
      Return _childGroups
    End Get
  End Property

  ''' <summary>
  ''' 当前数量清单的实体集合
  ''' </summary>
  ''' <remarks></remarks>
  Public ReadOnly Property QuantityItem As ReadOnlyCollection(Of ComponentsPartsModel)
    Get
      Return _quantityItem
    End Get
  End Property

  ''' <summary>
  ''' 创建一个工程量组别
  ''' </summary>
  ''' <param name="groupParameters">分组参数集合，e.g.{(尺寸,div1000),(楼层)}</param>
  ''' <param name="quantityDatas">数量清单数据</param>
  ''' <param name="dicProperties">属性Id索引</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function CreateGroup(groupParameters As IEnumerable(Of IEnumerable(Of PhysicalGroupParameter)),
                                     quantityDatas As IEnumerable(Of ComponentsPartsModel),
                                     dicProperties As Dictionary(Of Integer, Dictionary(Of String, String))) As PhysicalGroup3D

    ' Checked before any work so that no partial tree is built.
    If groupParameters Is Nothing Then Throw New Exception("构造函数参数""groupParameters""不能为null！")
    If quantityDatas Is Nothing Then Throw New Exception("构造函数参数""quantityDatas""不能为null！")

    ' Each entry is one grouping level, in the order given; the parameters inside a level are
    ' tried one after another on the same parts.
    Dim childGroups As New List(Of ReadOnlyCollection(Of PhysicalGroupParameter))
    ' Duplicates are detected by ToString text across all levels, so the same parameter cannot
    ' appear twice even in different levels.
    Dim dicIsExist As New HashSet(Of String)
    For Each groupItem In groupParameters
      For Each item In groupItem
        Dim txt = item.ToString
        If dicIsExist.Contains(txt) Then
          Throw New Exception("构造函数参数""groupItem""中分组数据" & txt & "重复！")
        Else
          dicIsExist.Add(txt)
        End If
      Next
      ' Empty levels are dropped, so every stored level has at least one parameter.
      Dim arr = groupItem.ToArray
      If (arr.Length > 0) Then childGroups.Add(New ReadOnlyCollection(Of PhysicalGroupParameter)(arr))
    Next
    ' The root uses a None parameter and gets all levels; with no levels _childGroups stays
    ' Nothing and the root keeps every part.
    Dim result = New PhysicalGroup3D(New PhysicalGroupParameter(QuantityGroupType.None, ""), childGroups.ToArray())
    result.lisQuantityItem.AddRange(quantityDatas)
    ' Grouping runs right after the parts are loaded, so the returned tree is already fully split.
    result.GroupComponentQuantity(dicProperties)
    Return result
  End Function

  ''' <summary>
  ''' 获取分组描述
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overrides Function ToString() As String
    ' The count is of parts held directly by this node, so it is usually 0 for a node that has
    ' been split.
    Return "[" & Group.ToString & "," & _quantityItem.Count.ToString & "]"
  End Function
  ''' <summary>
  ''' 创建一个统计组
  ''' </summary>
  ''' <param name="groupParamter"></param>
  ''' <param name="childGroupParamters"></param>
  ''' <remarks></remarks>
  Private Sub New(groupParamter As PhysicalGroupParameter,
                  childGroupParamters As ReadOnlyCollection(Of PhysicalGroupParameter)())
    Me._group = groupParamter
    Me._quantityItem = New ReadOnlyCollection(Of ComponentsPartsModel)(Me.lisQuantityItem)
    ' An empty or missing array leaves _childGroups as Nothing, which GroupComponentQuantity
    ' treats as a leaf.
    If childGroupParamters IsNot Nothing AndAlso childGroupParamters.Length > 0 Then
      Me._childGroups = New ReadOnlyCollection(Of ReadOnlyCollection(Of PhysicalGroupParameter))(childGroupParamters)
    End If

  End Sub


  ''' <summary>
  ''' 获取到一个子分组（将排除第一层级的分组数据【由子分组来设置】）
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function GetChildGroupParameter() As ReadOnlyCollection(Of PhysicalGroupParameter)()
    ' Fewer than two levels means children get no levels and become leaves.
    If Me._childGroups Is Nothing OrElse Me._childGroups.Count < 2 Then Return Nothing
    ' The upper bound Count-2 gives Count-1 elements; with 3 levels, the result holds levels 1 and
    ' 2.
    Dim result = New ReadOnlyCollection(Of PhysicalGroupParameter)(Me._childGroups.Count - 1 - 1) {}
    For index As Integer = 1 To Me._childGroups.Count - 1
      result(index - 1) = Me._childGroups.Item(index)
    Next
    Return result
  End Function

  ''' <summary>
  ''' 按楼层分组
  ''' </summary>
  ''' <param name="groupParameter"></param>
  ''' <remarks></remarks>
  Private Sub GroupByFloor(groupParameter As PhysicalGroupParameter)
    '1、分组
    Dim dicData As New Dictionary(Of SByte, List(Of ComponentsPartsModel))
    For Each partItem In Me.lisQuantityItem
      Dim groupData As List(Of ComponentsPartsModel) = Nothing
      ' Parts are bucketed by FloorNum; every part lands in some bucket, so the own list ends
      ' empty.
      If Not dicData.TryGetValue(partItem.FloorNum, groupData) Then
        groupData = New List(Of ComponentsPartsModel)
        dicData.Add(partItem.FloorNum, groupData)
      End If
      groupData.Add(partItem)
    Next
    '3、添加到子集
    For Each pair In dicData
      ' Each floor child gets the remaining levels and is named by the floor number text.
      Dim subGroup = New PhysicalGroup3D(groupParameter, Me.GetChildGroupParameter)
      subGroup.Name = pair.Key.ToString
      Me.AddChildData(subGroup, False)
      For Each partItem In pair.Value
        subGroup.lisQuantityItem.Add(partItem)
      Next
    Next
    '4、清空
    Me.lisQuantityItem.Clear()
    ' After the move this node holds no parts, which makes GroupComponentQuantity stop trying
    ' further parameters of this level.
    Me.lisQuantityItem.TrimExcess()
  End Sub

  ''' <summary>
  ''' 按功能分区分组
  ''' </summary>
  ''' <param name="groupParameter"></param>
  ''' <remarks></remarks>
  Private Sub GroupByRegion(groupParameter As PhysicalGroupParameter)
    '1、分组
    Dim dicData As New Dictionary(Of Long, List(Of ComponentsPartsModel))
    For Each partItem In Me.lisQuantityItem
      Dim groupData As List(Of ComponentsPartsModel) = Nothing
      ' Same bucketing as GroupByFloor, keyed by RegionId.
      If Not dicData.TryGetValue(partItem.RegionId, groupData) Then
        groupData = New List(Of ComponentsPartsModel)
        dicData.Add(partItem.RegionId, groupData)
      End If
      groupData.Add(partItem)
    Next
    '3、添加到子集
    For Each pair In dicData
      Dim subGroup = New PhysicalGroup3D(groupParameter, Me.GetChildGroupParameter)
      subGroup.Name = pair.Key.ToString
      Me.AddChildData(subGroup, False)
      For Each partItem In pair.Value
        subGroup.lisQuantityItem.Add(partItem)
      Next
    Next
    '4、清空
    Me.lisQuantityItem.Clear()
    Me.lisQuantityItem.TrimExcess()
  End Sub

  ''' <summary>
  ''' 按专业分组
  ''' </summary>
  ''' <param name="groupParameter"></param>
  ''' <remarks></remarks>
  Private Sub GroupBySystem(groupParameter As PhysicalGroupParameter)
    '1、分组
    Dim dicData As New Dictionary(Of Int32, List(Of ComponentsPartsModel))
    For Each partItem In Me.lisQuantityItem
      Dim groupData As List(Of ComponentsPartsModel) = Nothing
      ' Same bucketing as GroupByFloor, keyed by SystemId.
      If Not dicData.TryGetValue(partItem.SystemId, groupData) Then
        groupData = New List(Of ComponentsPartsModel)
        dicData.Add(partItem.SystemId, groupData)
      End If
      groupData.Add(partItem)
    Next
    '3、添加到子集
    For Each pair In dicData
      Dim subGroup = New PhysicalGroup3D(groupParameter, Me.GetChildGroupParameter)
      subGroup.Name = pair.Key.ToString
      Me.AddChildData(subGroup, False)
      For Each partItem In pair.Value
        subGroup.lisQuantityItem.Add(partItem)
      Next
    Next
    '4、清空
    Me.lisQuantityItem.Clear()
    Me.lisQuantityItem.TrimExcess()
  End Sub

  ''' <summary>
  ''' 按属性分组
  ''' </summary>
  ''' <param name="groupParameter"></param>
  ''' <remarks></remarks>
  Private Sub GroupByProperty(groupParameter As PhysicalGroupParameter, dicProperties As Dictionary(Of Integer, Dictionary(Of String, String)))
    '1、分组
    Dim propertyTxt As String = Nothing
    Dim nullGroup As New List(Of ComponentsPartsModel)
    Dim dicData As New Dictionary(Of String, List(Of ComponentsPartsModel))
    For Each partItem In Me.lisQuantityItem
      ' The indexer throws if a part's PropertyId is not in dicProperties, so every PropertyId
      ' must be present.
      Dim Properties = dicProperties(partItem.PropertyId)
      ' Parts without the named property are kept aside rather than grouped, so a later parameter
      ' in the same level can still place them.
      If Properties.TryGetValue(groupParameter.PropertyName, propertyTxt) Then
        Dim groupData As List(Of ComponentsPartsModel) = Nothing
        If Not dicData.TryGetValue(propertyTxt, groupData) Then
          groupData = New List(Of ComponentsPartsModel)
          dicData.Add(propertyTxt, groupData)
        End If
        groupData.Add(partItem)
      Else
        nullGroup.Add(partItem)
      End If
    Next
    '3、添加到子分组
    If Me._childGroups IsNot Nothing Then
      For Each pair In dicData
        Dim subGroup = New PhysicalGroup3D(groupParameter, Me.GetChildGroupParameter)
        subGroup.Name = pair.Key
        Me.AddChildData(subGroup, True)
        For Each partItem In pair.Value
          subGroup.lisQuantityItem.Add(partItem)
        Next
      Next
    End If
    '4、清空
    Me.lisQuantityItem.Clear()
    ' Unmatched parts stay on this node; for example, if 5 of 8 parts have the property, 3 remain
    ' here for the next parameter.
    Me.lisQuantityItem.AddRange(nullGroup)
    Me.lisQuantityItem.TrimExcess()
  End Sub

  Private Sub GroupComponentQuantity(dicProperties As Dictionary(Of Integer, Dictionary(Of String, String)))
    ' Repeating the split would move parts already placed in children, so a second call throws.
    If Me.isGrouped Then Throw New Exception("当前组别的数据已经执行过分组操作，无法再次分组！")
    ' A node with no levels is a leaf and keeps its parts.
    If Me._childGroups Is Nothing Then Exit Sub

    Dim currentGroups = Me._childGroups.Item(0)
    For Each groupParameter In currentGroups
      Select Case groupParameter.GroupType
        Case QuantityGroupType.None
          ' Return leaves at once, skipping the leftover group, the isGrouped flag and the
          ' recursion into children.
          Return
        Case QuantityGroupType.Floor : Me.GroupByFloor(groupParameter)
        Case QuantityGroupType.RegionId : Me.GroupByRegion(groupParameter)
        Case QuantityGroupType.System : Me.GroupBySystem(groupParameter)
        Case QuantityGroupType.Property : Me.GroupByProperty(groupParameter, dicProperties)
        Case Else
          Throw New Exception("无法支持类型""" & groupParameter.GroupType.ToString() & """进行排序！")
      End Select
      ' Floor, region and system grouping always empty the list, so any later parameters in this
      ' level are not reached.
      If (Me.lisQuantityItem.Count = 0) Then Exit For
    Next
    ' Parts left here are ones no property parameter of this level could place.
    If Me.lisQuantityItem.Count > 0 Then
      Dim emptyGroup = New PhysicalGroup3D(New PhysicalGroupParameter(QuantityGroupType.None, ""), Me.GetChildGroupParameter)
      Dim groupName As String = Nothing
      For Each item As PhysicalGroupParameter In currentGroups
        If item.GroupType <> QuantityGroupType.Property Then Continue For
        ' The name lists every property parameter of the level, each prefixed by "、"; for
        ' properties A and B it builds "、A：空、B：空".
        groupName = groupName & "、" & item.PropertyName & "：空"
      Next
      ' Substring(1) removes the leading "、", giving "A：空、B：空".
      emptyGroup.Name = groupName.Substring(1)
      Me.AddChildData(emptyGroup, False)
      For Each partItem In Me.lisQuantityItem
        emptyGroup.lisQuantityItem.Add(partItem)
      Next
      Me.lisQuantityItem.Clear()
      Me.lisQuantityItem.TrimExcess()
    End If
    Me.isGrouped = True

    ' Each child, including the leftover group, is split by the next level; children with no
    ' levels left return at once.
    For Each child As PhysicalGroup3D In Me.ChildDatas
      child.GroupComponentQuantity(dicProperties)
    Next
  End Sub

End Class
