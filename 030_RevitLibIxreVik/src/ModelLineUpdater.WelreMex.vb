Imports Autodesk.Revit.DB

''' <summary>
''' The model-line updater that 040's layout window (LayoutInstanceForm, 布置实例) waits on: while IsActive, each model
''' line the user draws is handed on through ModelLineCreated. Written from that window's calls: it posts the host's
''' model-line command, sets IsActive, and handles ModelLineCreated on the shared elementUpdater.
''' </summary>
Public Class ModelLineUpdater
    Implements IUpdater

    ''' <summary>Set by the window that posted the model-line command; the window clears it when the line comes.</summary>
    Public Shared IsActive As Boolean = False
    ''' <summary>The one updater, there from the start so that windows can handle its event before it is registered.</summary>
    Public Shared elementUpdater As New ModelLineUpdater()
    Private Shared m_updaterId As UpdaterId

    Public Event ModelLineCreated(modelLine As ModelLine)

    ''' <summary>Registers the updater for added model lines (at the add-in's start, as the other updaters). Its GUID and
    ''' names are chosen here.</summary>
    Public Shared Sub RegisterUpdater(ByVal id As AddInId)
        m_updaterId = New UpdaterId(id, New Guid("6C0E7C55-2B43-4D0A-9E1D-51B5A1E0C2A4"))
        If UpdaterRegistry.IsUpdaterRegistered(m_updaterId) Then Return
        UpdaterRegistry.RegisterUpdater(elementUpdater, False)
        UpdaterRegistry.AddTrigger(m_updaterId, New ElementClassFilter(GetType(CurveElement)), Element.GetChangeTypeElementAddition())
    End Sub

    Public Sub Execute(ByVal data As UpdaterData) Implements IUpdater.Execute
        If Not IsActive Then Exit Sub
        Dim doc As Document = data.GetDocument()
        For Each id As ElementId In data.GetAddedElementIds()
            Dim line = TryCast(doc.GetElement(id), ModelLine)
            If line IsNot Nothing Then RaiseEvent ModelLineCreated(line)
        Next
    End Sub

    Public Function GetUpdaterId() As UpdaterId Implements IUpdater.GetUpdaterId
        Return m_updaterId
    End Function

    Public Function GetChangePriority() As ChangePriority Implements IUpdater.GetChangePriority
        Return ChangePriority.Annotations
    End Function

    Public Function GetUpdaterName() As String Implements IUpdater.GetUpdaterName
        Return "ModelLine Updater"
    End Function

    Public Function GetAdditionalInformation() As String Implements IUpdater.GetAdditionalInformation
        Return "ModelLine Updater"
    End Function
End Class
