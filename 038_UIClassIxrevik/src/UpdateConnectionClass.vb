' Provides two Revit hooks. UpdateConnectionClass is a manual-transaction command that re-runs
' RibbonAddClass's database and project initialisation on the active document, then shows a
' confirmation box. RoomUpdate is a dynamic model updater that AnnotationSymbolStart must
' construct, register and trigger once with the add-in id. When new spatial elements are added,
' Revit calls Execute, which tags each added room through GetEntity, AddProperty and
' SetPropertyValue.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik.PubModule
Imports ProjectXmlAndImge.Xml
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.RevitStartEventClass
Imports ProjectXmlAndImge.Xml.XmlExpand

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual),
Journaling(JournalingMode.NoCommandData)>
Public Class UpdateConnectionClass
    Implements IExternalCommand


    Public Function Execute(
ByVal commandData As ExternalCommandData,
ByRef message As String,
ByVal elements As ElementSet) As Result _
Implements IExternalCommand.Execute
        Dim curadd As New RibbonAddClass
        ' SQL initialisation runs before project initialisation on the same document; if either
        ' throws, the success message is never reached.
        curadd.InitSqlDb(commandData.Application.ActiveUIDocument.Document)
        curadd.InitProjectEx(commandData.Application.ActiveUIDocument.Document)
        MsgBox("数据库重新连接成功！", , "提示")
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class
Public Class RoomUpdate
    Implements IUpdater
    ''' <summary>
    ''' These fields are shared, so each constructor call overwrites them, and the last RoomUpdate
    ''' built decides which add-in Execute accepts and which UpdaterId is reported.
    ''' </summary>
    Shared m_appId As AddInId = Nothing
    Shared m_updaterId As UpdaterId
    Public Shared elementUpdater As RoomUpdate = Nothing
    Public Shared Sub AnnotationSymbolStart(ByVal Id As AddInId)
        '实例化类,构造函数需要AddInId作为参数
        elementUpdater = New RoomUpdate(Id)
        '注册更新器
        Dim updaterId As UpdaterId = elementUpdater.GetUpdaterId()

        ' Passing False registers the updater as non-optional.
        UpdaterRegistry.RegisterUpdater(elementUpdater, False)

        Dim elementfilter As ElementClassFilter = New ElementClassFilter(GetType(SpatialElement))
        Dim elementfilterlist As List(Of ElementFilter) = New List(Of ElementFilter)
        elementfilterlist.Add(elementfilter)
        ' An OR over a single filter matches exactly what that class filter matches, so any added
        ' SpatialElement fires the trigger.
        Dim andFilt As LogicalOrFilter = New LogicalOrFilter(elementfilterlist)
        '添加触发器
        UpdaterRegistry.AddTrigger(elementUpdater.GetUpdaterId(), andFilt, Element.GetChangeTypeElementAddition())

    End Sub
    Public Sub New(ByVal id As AddInId)
        m_appId = id
        m_updaterId = New UpdaterId(m_appId, New Guid("FBFBF6B2-4C06-42d4-70C4-D2B4EB592EFF"))
    End Sub

    Public Sub Execute(ByVal data As UpdaterData) Implements IUpdater.Execute
        '验证一下当前的updater是否是从当前的插件触发的
        If data.GetDocument().Application.ActiveAddInId.GetGUID() <> m_appId.GetGUID() Then
            Return
        End If

        Dim elecids As List(Of ElementId) = data.GetAddedElementIds
        If elecids.Count = 0 Then Exit Sub

        For Each id As ElementId In elecids
            Dim Elecs As Element = doc.GetElement(id)
            ' The trigger also fires for other SpatialElement subclasses, and comparing the full
            ' runtime type name keeps only rooms.
            If Elecs.GetType.ToString <> "Autodesk.Revit.DB.Architecture.Room" Then
                Continue For
            End If
            Dim callentitycy As ExtensibleStorage.Entity = GetEntity("房间", data.GetDocument, Nothing, "")
            AddProperty(Elecs, callentitycy)
            SetPropertyValue(Elecs, "显示类型", "房间", data.GetDocument)
        Next
    End Sub

    Public Function GetUpdaterId() As UpdaterId Implements IUpdater.GetUpdaterId
        Return m_updaterId

    End Function


    Public Function GetChangePriority() As ChangePriority Implements IUpdater.GetChangePriority
        Return ChangePriority.Analysis
    End Function

    Public Function GetUpdaterName() As String Implements IUpdater.GetUpdaterName
        Return "Room Classification ."
    End Function

    Public Function GetAdditionalInformation() As String Implements IUpdater.GetAdditionalInformation
        Return "房间分类"
    End Function


End Class
