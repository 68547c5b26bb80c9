' Revit updater that reacts to newly added curve elements, filled regions and dimensions and
' passes their ids to whichever drawing tool is waiting. `AnnotationSymbolStart` creates the
' single shared instance, registers it, and attaches the addition trigger. Callers set the shared
' `dataClass`, `dataClass1` and `IsDemens` before making the change, and `Execute` routes on them.
' `dataClass1` is handled once and then cleared, while `dataClass` stays until a caller resets it.
Imports Autodesk.Revit.DB

Public Class LaneUpdate : Implements IUpdater
    Public ppoint As XYZ
    Private Shared m_updaterId As UpdaterId
    Private Shared m_appId As Autodesk.Revit.DB.AddInId = Nothing
    Public Shared dataClass As LaneChange = Nothing
    Public Shared IsDemens As Boolean = False
    Public Shared dataClass1 As AreaDraw = Nothing
    Public Shared elementUpdater As LaneUpdate = Nothing
    Public Shared DelElements As New List(Of ElementId)
    ''' <summary>
    ''' Registers as a non-optional updater and triggers only on element addition, not on changes or
    ''' deletions.
    ''' </summary>
    Public Shared Sub AnnotationSymbolStart(Id As AddInId)
        elementUpdater = New LaneUpdate(Id)

        Dim m_updaterId As UpdaterId = elementUpdater.GetUpdaterId()
        UpdaterRegistry.RegisterUpdater(elementUpdater, False)

        Dim CurveElement As New ElementClassFilter(GetType(CurveElement))
        Dim FilledRegion As New ElementClassFilter(GetType(FilledRegion))
        Dim Dimension As New ElementClassFilter(GetType(Dimension))
        Dim list As New List(Of ElementFilter)
        list.Add(CurveElement)
        list.Add(FilledRegion)
        list.Add(Dimension)
        Dim LogicalOr As New LogicalOrFilter(list)

        UpdaterRegistry.AddTrigger(elementUpdater.GetUpdaterId(), LogicalOr, Element.GetChangeTypeElementAddition())
    End Sub
    ''' <summary>
    ''' Writes the shared add-in id and updater id, so the most recently built instance defines
    ''' both.
    ''' </summary>
    Public Sub New(id As Autodesk.Revit.DB.AddInId)
        m_appId = id
        m_updaterId = New UpdaterId(m_appId, New Guid("FBFBF6B2-4C06-42d4-70C4-D1B4EB592EFF"))
    End Sub

    Public Sub Execute(data As UpdaterData) Implements IUpdater.Execute
        ' Ignores additions made while another add-in is the active one.
        If data.GetDocument.Application.ActiveAddInId.GetGUID() <> m_appId.GetGUID() Then
            Exit Sub
        End If
        If dataClass Is Nothing AndAlso dataClass1 Is Nothing Then
            Exit Sub
        End If
        Dim ModelElements As List(Of ElementId) = data.GetAddedElementIds()
        If ModelElements.Count = 0 Then
            Exit Sub
        End If
        If dataClass IsNot Nothing Then
            If IsDemens = True Then
                dataClass.DimWidth(ModelElements)
            Else
                ' Only the first added element's type is checked before the whole list is passed
                ' on.
                If TypeOf m_doc.GetElement(ModelElements(0)) Is DetailCurve Then
                    dataClass.CurveElementToLane(ModelElements)
                End If
            End If
        End If
        If dataClass1 IsNot Nothing Then
            dataClass1.FillNameChange(ModelElements)
            ' Cleared so the name change applies to a single addition only.
            dataClass1 = Nothing
        End If
    End Sub

    ''' <summary>
    ''' 得到标记的ID
    ''' </summary>
    Public Function GetUpdaterId() As UpdaterId Implements IUpdater.GetUpdaterId
        Return m_updaterId
    End Function

    ''' <summary>
    ''' 修改优先级即意味着优先等级
    ''' </summary>
    Public Function GetChangePriority() As ChangePriority Implements IUpdater.GetChangePriority
        ' Runs in the annotations priority group.
        Return ChangePriority.Annotations
    End Function

    Public Function GetUpdaterName() As String Implements IUpdater.GetUpdaterName
        Return "Lane Updater ."
    End Function

    Public Function GetAdditionalInformation() As String Implements IUpdater.GetAdditionalInformation
        Return "车道绘制"
    End Function
End Class
