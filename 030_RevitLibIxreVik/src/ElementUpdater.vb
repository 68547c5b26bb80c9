' Implements two Revit IUpdater handlers that react to element changes in project documents and
' skip family documents. ElementParameterUpdater keeps extensible-storage property entities
' consistent between elements and their types. On additions it attaches entities by family name,
' resets structural flags and ID-list properties, or copies the type's entity. On modifications it
' reconciles each instance's entity with its type's schema and toggles the structural flag of
' levels while the shared m_bChangeLevelP flag is False. Level changes and deletions clear
' RevitFloorClass's floor-level data. ElementUpdater unjoins the geometry of new elements and
' blocks end joins for walls whose type belongs to the decoration classes.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.ApplicationServices
Imports RevitLibIxreVik

Public Class ElementParameterUpdater
    Implements IUpdater

    Dim m_CustomFamilys() As String = {"CX窗台", "CX构造柱", "CX过梁", "CX圈梁", "阶梯下沉后浇带", "阶梯形后浇带", "矩形后浇带", "矩形下沉后浇带", "十字形后浇带", "十字形下沉后浇带", "不放坡集水井", "放坡集水井"}

    ''' <summary>
    ''' These are Shared, so each construction overwrites them, and GetUpdaterId returns the id
    ''' built by the most recent instance.
    ''' </summary>
    Private Shared m_appId As AddInId
    Private Shared m_updaterId As UpdaterId
    ''' <summary>
    ''' Public and Shared. While it is True, the level branches skip the structural-flag change.
    ''' While it is False, each branch sets it True around the parameter write and then back to
    ''' False, so it stays False afterwards.
    ''' </summary>
    Public Shared m_bChangeLevelP As Boolean = True
    Public Sub New(ByVal id As AddInId)
        m_appId = id
        m_updaterId = New UpdaterId(m_appId, New Guid("FBFBF6B2-4C06-42d4-9002-D1B4EB592EFF"))
    End Sub

    ''' <summary>
    ''' Processes added, modified and deleted ids in three independent passes within the same call.
    ''' </summary>
    Public Sub Execute(ByVal data As Autodesk.Revit.DB.UpdaterData) Implements Autodesk.Revit.DB.IUpdater.Execute
        Dim doc As Document = data.GetDocument

        If doc.IsFamilyDocument = True Then Exit Sub '说明是在族环境中修改构件，不予执行

        '对于新添加的构件
        If data.GetAddedElementIds().Count <> 0 Then
            Dim document As Document = data.GetDocument()
            For Each id As ElementId In data.GetAddedElementIds()
                Dim ele As Element = document.GetElement(id)

                ' The family name picks which named entity is attached to a new type. Families not
                ' listed get nothing, and both sump-pit families share the "集水井" entity.
                If TypeOf ele Is FamilySymbol Then
                    Dim es As FamilySymbol = ele
                    Dim tempFamily As Family = es.Family
                    Select Case tempFamily.Name
                        Case "CX窗台"
                            RevitDBOClass.AddProperty(ele, RevitDBOClass.GetEntity("窗台", document))
                        Case "CX构造柱"
                            RevitDBOClass.AddProperty(ele, RevitDBOClass.GetEntity("构造柱", document))
                        Case "CX过梁"
                            RevitDBOClass.AddProperty(ele, RevitDBOClass.GetEntity("过梁", document))
                        Case "CX圈梁"
                            RevitDBOClass.AddProperty(ele, RevitDBOClass.GetEntity("圈梁", document))
                        Case "不放坡集水井", "放坡集水井"
                            RevitDBOClass.AddProperty(ele, RevitDBOClass.GetEntity("集水井", document))
                    End Select

                Else
                    ' Floors in the floors category have their structural flag set to 0. If an
                    ' element does not have that parameter, Parameter returns Nothing and the
                    ' write is skipped.
                    If TypeOf ele Is Floor AndAlso ele.Category.Id.IntegerValue = BuiltInCategory.OST_Floors Then
                        Dim pTempP As Parameter = ele.Parameter(BuiltInParameter.FLOOR_PARAM_IS_STRUCTURAL)
                        If pTempP IsNot Nothing Then
                            pTempP.[Set](0)
                        End If
                    ElseIf ele.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralColumns OrElse ele.Category.Id.IntegerValue = BuiltInCategory.OST_Mass Then
                        Dim pTempP As Parameter = ele.Parameter(BuiltInParameter.FLOOR_PARAM_IS_STRUCTURAL)
                        If pTempP IsNot Nothing Then
                            pTempP.[Set](0)
                        End If
                    ElseIf ele.Category.Id.IntegerValue = BuiltInCategory.OST_Levels Then
                        ' New levels clear the floor-level data, drop their own property entity,
                        ' and change the structural flag only when m_bChangeLevelP is False.
                        RevitFloorClass.ClearFloorLevels()
                        RevitDBOClass.ClearProperty(ele)
                        If m_bChangeLevelP = True Then

                        Else
                            m_bChangeLevelP = True
                            Dim pTempP As Parameter = ele.Parameter(BuiltInParameter.LEVEL_IS_STRUCTURAL)
                            If pTempP IsNot Nothing Then
                                pTempP.[Set](0)
                            End If
                            m_bChangeLevelP = False
                        End If

                    End If

                    '找到ele自身的属性
                    Dim entity As Autodesk.Revit.DB.ExtensibleStorage.Entity = RevitDBOClass.GetPropertyEntity(ele)
                    If entity IsNot Nothing Then
                        '为了安全，不存在的属性值就不传递,特别是地连墙避免碰到不是其构件类型的问题
                        '但是不能将所有的类都不传递，对于多种类型共享的属性，如建筑模型这种通用属性中"材质"不能设置为空属性
                        '因为在类型属性板中，如果属性为空的话，类型中是空，引用实例中是共享参数数据，导致用户不能理解，看到一堆数据就会觉得有问题。
                        Dim tTemType As String = RevitDBOClass.GetPropertyValue(ele, "构件类型", document)
                        ' For these foundation-like types, the pad, brick-form and earthwork ID
                        ' lists are emptied, so an added element starts without ID lists carried
                        ' in from elsewhere.
                        If tTemType = "独立基础(桩承台)" OrElse tTemType = "基础梁" OrElse tTemType = "集水井" OrElse tTemType = "筏板基础" OrElse tTemType = "条形基础(桩承台)" Then
                            RevitDBOClass.SetPropertyValue(ele, "垫层ID集合", "", document)
                            RevitDBOClass.SetPropertyValue(ele, "砖模ID集合", "", document)
                            RevitDBOClass.SetPropertyValue(ele, "土方ID集合", "", document)
                        End If
                        ' Raft foundations also have their three waterproofing ID lists emptied.
                        If tTemType = "筏板基础" Then
                            RevitDBOClass.SetPropertyValue(ele, "侧壁防水ID集合", "", document)
                            RevitDBOClass.SetPropertyValue(ele, "底板防水ID集合", "", document)
                            RevitDBOClass.SetPropertyValue(ele, "上口防水ID集合", "", document)
                        End If
                    Else
                        '对于没有属性的构件，如果新添加构件中定义了类型且该类型有属性，则将其添加到该元素中（主要是为了兼容2013外部附着系统族创建后具有了类型）
                        Dim ElementTypeId As ElementId = ele.GetTypeId
                        If ElementTypeId Is Nothing Then
                            Continue For
                        Else
                            Dim tempEleType As Element = document.GetElement(ElementTypeId)
                            If tempEleType Is Nothing Then
                                Continue For
                            Else
                                Dim tempEntity As Autodesk.Revit.DB.ExtensibleStorage.Entity = RevitDBOClass.GetPropertyEntity(tempEleType)
                                If tempEntity Is Nothing Then Continue For
                                ' Gives an instance that has no entity the entity found on its
                                ' type, so new instances inherit the type's properties.
                                RevitDBOClass.AddProperty(ele, tempEntity)
                            End If
                        End If


                    End If
                End If

            Next
        End If

        '对于修改的构件
        If data.GetModifiedElementIds().Count() <> 0 Then
            '1、检查类型属性是否发生了变化(在动态交互时可能会存在着一个构件经过多次类型更换，为了更好的性能，不能事件触发一次更新一次，需要最终确定）
            '为了保证其相互关联性，如果类型发生了变化，则其也发生了变化
            Dim document As Document = data.GetDocument()

            For Each id As ElementId In data.GetModifiedElementIds()
                Dim ele As Element = document.GetElement(id)
                ' A modified level always clears the floor-level data. When m_bChangeLevelP is
                ' False, its structural flag is inverted, for example 1 becomes 0.
                If TypeOf ele Is Level Then
                    RevitFloorClass.ClearFloorLevels()
                    If m_bChangeLevelP = True Then

                    Else
                        m_bChangeLevelP = True
                        If ele.Parameter(BuiltInParameter.LEVEL_IS_STRUCTURAL).AsInteger = 1 Then
                            ele.Parameter(BuiltInParameter.LEVEL_IS_STRUCTURAL).[Set](0)
                        ElseIf ele.Parameter(BuiltInParameter.LEVEL_IS_STRUCTURAL).AsInteger = 0 Then
                            ele.Parameter(BuiltInParameter.LEVEL_IS_STRUCTURAL).[Set](1)
                        End If
                        m_bChangeLevelP = False
                    End If

                End If
                ' The instance's entity is reconciled with its type's. If the type has none, the
                ' instance's entity is cleared. If only the type has one, it is added to the
                ' instance. If the schema GUIDs differ, the old entity is cleared before the
                ' type's is added. If the schemas match, the instance is left as it is.
                Dim entity As Autodesk.Revit.DB.ExtensibleStorage.Entity = RevitDBOClass.GetPropertyEntity(ele)
                Dim EleTypeId As ElementId = ele.GetTypeId
                If EleTypeId Is Nothing Then
                    Continue For
                Else
                    Dim tempEleType As Element = document.GetElement(EleTypeId)
                    If tempEleType Is Nothing Then
                        Continue For
                    Else
                        '查看类型是否有属性
                        Dim entityType As Autodesk.Revit.DB.ExtensibleStorage.Entity = RevitDBOClass.GetPropertyEntity(tempEleType)
                        If entityType Is Nothing Then
                            '类型没有，但对象有属性，则将属性清除
                            If entity IsNot Nothing Then
                                RevitDBOClass.ClearProperty(ele)
                            End If
                            Continue For
                        Else '类型有属性
                            '同时存在属性，则不需要添加属性，但存在属性不一样的情况，即类型转换，需要将属性进行转换
                            If entity Is Nothing Then
                                RevitDBOClass.AddProperty(ele, entityType)
                            Else
                                If entity.SchemaGUID <> entityType.SchemaGUID Then
                                    RevitDBOClass.ClearProperty(ele)
                                    RevitDBOClass.AddProperty(ele, entityType)
                                End If
                            End If
                        End If

                    End If
                End If
            Next
        End If

        ' Deleted ids get no per-element handling; any deletion only clears the floor-level data.
        If data.GetDeletedElementIds.Count <> 0 Then
            RevitFloorClass.ClearFloorLevels()
        End If

    End Sub

    Function GetAdditionalInformation() As String Implements Autodesk.Revit.DB.IUpdater.GetAdditionalInformation
        Return "模型实例"
    End Function

    Function GetChangePriority() As Autodesk.Revit.DB.ChangePriority Implements Autodesk.Revit.DB.IUpdater.GetChangePriority
        ' Both updaters report the Annotations change priority.
        Return Autodesk.Revit.DB.ChangePriority.Annotations
    End Function

    Function GetUpdaterId() As Autodesk.Revit.DB.UpdaterId Implements Autodesk.Revit.DB.IUpdater.GetUpdaterId
        Return m_updaterId
    End Function

    Function GetUpdaterName() As String Implements Autodesk.Revit.DB.IUpdater.GetUpdaterName
        Return "Element Parameter Updater ."
    End Function


End Class

Public Class ElementUpdater
    Implements IUpdater

    Private Shared m_elemIds_1 As List(Of ElementId)
    Private Shared m_elemIds_2 As List(Of ElementId)
    Private Shared m_appId As AddInId
    Private Shared m_updaterId As UpdaterId
    Private Shared m_Index As Integer = 1
    Shared m_bUnjoin As Boolean = False
    Public Sub New(ByVal id As AddInId)
        m_appId = id
        ' This GUID differs from ElementParameterUpdater's, so the two updaters get separate ids
        ' under the same add-in.
        m_updaterId = New UpdaterId(m_appId, New Guid("FBFBF6B2-4C06-42d4-9001-D1B4EB592EFF"))
    End Sub

    Public Sub Execute(ByVal data As Autodesk.Revit.DB.UpdaterData) Implements Autodesk.Revit.DB.IUpdater.Execute
        Dim doc As Document = data.GetDocument

        If doc.IsFamilyDocument = True Then Exit Sub '说明是在族环境中修改构件，不予执行

        '对于新添加的构件
        If data.GetAddedElementIds().Count <> 0 Then
            Dim document As Document = data.GetDocument()
            For Each id As ElementId In data.GetAddedElementIds()
                Dim ele As Element = document.GetElement(id)
                ' Geometry is unjoined for every added element before any wall-specific handling.
                RevitVersionClass.UnjoinGeometry(document, ele)

                If TypeOf ele Is Wall Then
                    Dim myWall As Wall = ele
                    Dim WallType As WallType = document.GetElement(myWall.GetTypeId)
                    ' The component type is read from the wall's type, not from the instance.
                    Dim tTemType As String = RevitDBOClass.GetPropertyValue(WallType, "构件类型", document)
                    ' Joins are disallowed at both wall ends, 0 and 1. Any exception is swallowed,
                    ' so one failing wall does not stop the remaining added elements from being
                    ' processed.
                    If RevitDBOClass.m_DecorateClassNames.Contains(tTemType) = True Then  '解决墙面装饰条影响墙体的连接问题
                        Try
                            WallUtils.DisallowWallJoinAtEnd(myWall, 0)
                            WallUtils.DisallowWallJoinAtEnd(myWall, 1)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            Next
        End If

    End Sub

    Function GetAdditionalInformation() As String Implements Autodesk.Revit.DB.IUpdater.GetAdditionalInformation
        Return "模型实例"
    End Function

    Function GetChangePriority() As Autodesk.Revit.DB.ChangePriority Implements Autodesk.Revit.DB.IUpdater.GetChangePriority
        Return Autodesk.Revit.DB.ChangePriority.Annotations
    End Function

    Function GetUpdaterId() As Autodesk.Revit.DB.UpdaterId Implements Autodesk.Revit.DB.IUpdater.GetUpdaterId
        Return m_updaterId
    End Function

    Function GetUpdaterName() As String Implements Autodesk.Revit.DB.IUpdater.GetUpdaterName
        Return "Element Updater ."
    End Function


End Class
