Imports Autodesk.Revit.DB

''' <summary>
''' The updater that the drawing windows wait on (missing from the tree, written from its callers): a window's handler
''' hands itself to it and posts a host command. 画边线's handler (TestDrawLine) posts the line command: each curve the
''' user then draws is handed back to it, and its CreateLine gives it the "CX-边界线" style. 图纸目录's handler
''' (CataLogueClass) asks the user to place its preview box: where the box is placed, the catalogue is drawn (the
''' handler's point and orview, which nothing else sets, then its SetCharacterList and DrawTableCata) and the box goes.
''' ExternalFloortile and dataClass (DrawTABLE), which the other callers set, wait with their classes (left out).
''' 038's RibbonAddClass registers it at the add-in's start, as 030's ModelLineUpdater.
''' </summary>
Public Class AnnotationUpdater
    Implements IUpdater

    ''' <summary>Set by 画边线's handler before it posts the line command.</summary>
    Public Shared TestDrawLine As TestDrawLine
    ''' <summary>Set by 图纸目录's handler before it asks for the preview box to be placed.</summary>
    Public Shared CataLogueClass As CataLogue
    ''' <summary>The one updater.</summary>
    Public Shared annotationUpdater As New AnnotationUpdater()
    Private Shared m_updaterId As UpdaterId

    ''' <summary>Registers the updater for added curves and instances. Its GUID and names are chosen here.</summary>
    Public Shared Sub RegisterUpdater(ByVal id As AddInId)
        m_updaterId = New UpdaterId(id, New Guid("2E6A0C1B-7F4D-4C55-9B0E-5A3D8C1F0E55"))
        If UpdaterRegistry.IsUpdaterRegistered(m_updaterId) Then Return
        UpdaterRegistry.RegisterUpdater(annotationUpdater, False)
        UpdaterRegistry.AddTrigger(m_updaterId, New ElementClassFilter(GetType(CurveElement)), Element.GetChangeTypeElementAddition())
        UpdaterRegistry.AddTrigger(m_updaterId, New ElementClassFilter(GetType(FamilyInstance)), Element.GetChangeTypeElementAddition())
    End Sub

    Public Sub Execute(ByVal data As UpdaterData) Implements IUpdater.Execute
        Dim doc As Document = data.GetDocument()
        Dim added As List(Of Element) = data.GetAddedElementIds().Select(Function(id) doc.GetElement(id)).ToList()
        Dim curves As List(Of Element) = added.Where(Function(e) TypeOf e Is CurveElement).ToList()
        If TestDrawLine IsNot Nothing AndAlso curves.Count > 0 Then TestDrawLine.CreateLine(doc, curves)
        Dim box = added.OfType(Of FamilyInstance)().FirstOrDefault(Function(e) TypeOf e.Location Is LocationPoint)
        If CataLogueClass IsNot Nothing AndAlso box IsNot Nothing Then
            Dim cata As CataLogue = CataLogueClass
            CataLogueClass = Nothing
            cata.point = CType(box.Location, LocationPoint).Point
            cata.orview = If(TryCast(doc.GetElement(box.OwnerViewId), View), doc.ActiveView)
            doc.Delete(box.Id)
            Dim typeList As New Dictionary(Of String, TextNoteType)
            cata.SetCharacterList(typeList)
            cata.DrawTableCata(typeList, cata.point, cata.sheetData, doc)
        End If
    End Sub

    Public Function GetUpdaterId() As UpdaterId Implements IUpdater.GetUpdaterId
        Return m_updaterId
    End Function

    Public Function GetChangePriority() As ChangePriority Implements IUpdater.GetChangePriority
        Return ChangePriority.Annotations
    End Function

    Public Function GetUpdaterName() As String Implements IUpdater.GetUpdaterName
        Return "Annotation Updater"
    End Function

    Public Function GetAdditionalInformation() As String Implements IUpdater.GetAdditionalInformation
        Return "Annotation Updater"
    End Function
End Class
