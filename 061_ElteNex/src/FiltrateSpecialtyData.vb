' Groups the component property sets of a 3D project document into models and arranges them as a
' three-level tree. The constructor keeps only property dictionaries whose key is also a key of
' the relation from CptPropertyHashIDRelationSingleIds, then merges them into models. Entries that
' agree on system type, loop name, component type, level number and component name share one model
' and collect their hash keys. GetTreeNodeManage reads the finished list, so it depends on the
' constructor having built it.
Imports RaldaZa
Imports RaldaZa.Az3D.Base.AzData
Imports RaldaZa.AzBase3D
Public Class FiltrateSpecialtyData
    Private documnet3D As ProjectDocument3D
    Private hashIDByCptIdDic As Dictionary(Of Integer, List(Of Integer))
    Private proDicByHasIDDic As Dictionary(Of Integer, Dictionary(Of String, String))

    Private _attrIntegModelList As List(Of AttributeIntegrationModel)

    Public ReadOnly Property AttrIntegModelList As List(Of AttributeIntegrationModel)
        Get
            Return _attrIntegModelList
        End Get
    End Property


    Public Sub New(documnet As ProjectDocument3D)
        documnet3D = documnet
        hashIDByCptIdDic = documnet3D.CptPropertyHashIDRelationSingleIds()
        proDicByHasIDDic = New Dictionary(Of Integer, Dictionary(Of String, String))
        ' Only keys present in both dictionaries survive, so a property set with no relation entry
        ' never becomes a model.
        For Each item In documnet3D.CptPropertyDic.Where(Function(x) hashIDByCptIdDic.Keys.Contains(x.Key))
            proDicByHasIDDic.Add(item.Key, item.Value)
        Next
        _attrIntegModelList = PropertyDicToModel(proDicByHasIDDic)
    End Sub

    ''' <summary>将属性List整理成专业分类的Model</summary>
    Private Function PropertyDicToModel(ByVal dic As Dictionary(Of Integer, Dictionary(Of String, String))) As List(Of AttributeIntegrationModel)
        PropertyDicToModel = New List(Of AttributeIntegrationModel)
        Dim preModel As AttributeIntegrationModel = Nothing
        Dim _attrIntegModel As AttributeIntegrationModel
        For Each d In dic
            _attrIntegModel = New AttributeIntegrationModel(documnet3D, d.Value)

            ' The search compares five fields, and SpecialtyType is not one of them. With keys 10,
            ' 11 and 12, where 10 and 12 match, the result is two models: the first gets 10
            ' through HashIDList and 12 through AddHashId.
            preModel = PropertyDicToModel.FirstOrDefault(Function(x) x.SystemType = _attrIntegModel.SystemType AndAlso x.SystemLoopName = _attrIntegModel.SystemLoopName AndAlso x.CptType = _attrIntegModel.CptType AndAlso x.LevelNumber = _attrIntegModel.LevelNumber AndAlso x.CptName = _attrIntegModel.CptName)
            If preModel IsNot Nothing Then
                preModel.AddHashId(d.Key)
                _attrIntegModel = Nothing
            Else
                _attrIntegModel.HashIDList.Add(d.Key)
                PropertyDicToModel.Add(_attrIntegModel)
            End If
        Next
    End Function


    Public Function GetTreeNodeManage() As TreeNodeManage
        ' 用于创建treelist用的治理
        Dim treeNodeManage As New TreeNodeManage
        ' The anonymous type's Key fields make Distinct compare triples by value rather than by
        ' reference.
        Dim query = AttrIntegModelList.Select(Function(x) New With {Key x.SpecialtyType, Key x.SystemType, Key x.SystemLoopName}).Distinct
        Dim specialtyAndSysTypeNode As TreeNodeData
        Dim specialtyAndSysTypeLoopNode As TreeNodeData
        Dim unionItemNode As TreeNodeData
        ' Specialties and system types appear here in first-seen order. Loop names are
        ' deduplicated per system type.
        Dim dataDic As New Dictionary(Of AzSpecialityType, Dictionary(Of AzSystemType, List(Of String)))
        For Each item In query
            Dim aztypeDic As Dictionary(Of AzSystemType, List(Of String))
            If dataDic.ContainsKey(item.SpecialtyType) Then
                aztypeDic = dataDic(item.SpecialtyType)
            Else
                aztypeDic = New Dictionary(Of AzSystemType, List(Of String))
                dataDic.Add(item.SpecialtyType, aztypeDic)
            End If
            If aztypeDic.ContainsKey(item.SystemType) Then
                If Not aztypeDic(item.SystemType).Contains(item.SystemLoopName) Then
                    aztypeDic(item.SystemType).Add(item.SystemLoopName)
                End If
            Else
                Dim li As New List(Of String)
                li.Add(item.SystemLoopName)
                aztypeDic.Add(item.SystemType, li)
            End If
        Next
        For Each item In dataDic
            ' Top-level nodes are given no parent. Each lower level passes its parent node so the
            ' tree nests specialty, then system type, then loop name, labelled with the enum
            ' names.
            specialtyAndSysTypeNode = New TreeNodeData(treeNodeManage, item.Key.ToString)
            For Each dechildItem In item.Value
                specialtyAndSysTypeLoopNode = New TreeNodeData(treeNodeManage, dechildItem.Key.ToString, specialtyAndSysTypeNode)
                For Each loop_item In dechildItem.Value
                    unionItemNode = New TreeNodeData(treeNodeManage, loop_item, specialtyAndSysTypeLoopNode)
                Next
            Next
        Next
        Return treeNodeManage

    End Function

End Class
