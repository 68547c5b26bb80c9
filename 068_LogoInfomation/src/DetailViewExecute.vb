' External command that opens the detail-view form for a plan view. When the active view isn't a
' plan, it first lets the user choose a floor through SelectFloorForm. If the view is still not a
' plan after that dialog closes, the command returns Succeeded and does nothing. The form is shown
' modeless, and only one instance is kept open.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Func
Imports RevitDevHelper
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class DetailViewExecute
    Implements IExternalCommand

    Private doc As Document
    Private uiDoc As UIDocument
    Private uiapp As UIApplication
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ExterEventHandler.Register()
        RevitData.Revit.InitData(commandData)
        doc = commandData.Application.ActiveUIDocument.Document
        uiapp = commandData.Application
        uiDoc = commandData.Application.ActiveUIDocument
        If TryCast(doc.ActiveView, ViewPlan) Is Nothing Then
            Dim form = New SelectFloorForm()
            form.init(commandData.Application)
            form.ShowDialog()
            If TryCast(doc.ActiveView, ViewPlan) Is Nothing Then
                Return Result.Succeeded
            End If

            CreateDetailView()
        Else
            CreateDetailView()
        End If

        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' The form is looked up among the open WinForms forms by its Name; if one already exists, the
    ''' newly built form is closed and the existing one is activated.
    ''' </summary>
    Private Sub CreateDetailView()
        Dim detailViewForm As CreateDetailViewForm = New CreateDetailViewForm(doc)
        Dim openForms = System.Windows.Forms.Application.OpenForms
        Dim oForm = openForms.Item(detailViewForm.Name)
        If oForm IsNot Nothing AndAlso TypeOf oForm Is CreateDetailViewForm Then
            detailViewForm.Close()
            oForm.Activate()
        Else
            detailViewForm.Show(New PeltaTia.WindowsHandler)
        End If
    End Sub

    ''' <summary>
    ''' Starts placement of the first filled region type found and sets DetailViewUpdater.IsOpen; if
    ''' no such type exists, nothing happens.
    ''' </summary>
    Private Sub CreateDetailViewByDraw()
        Dim detailFdType =
                New FilteredElementCollector(doc).OfClass(GetType(FilledRegionType)).FirstOrDefault()
        If detailFdType IsNot Nothing Then
            uiapp.ActiveUIDocument.PostRequestForElementTypePlacement(detailFdType)
            DetailViewUpdater.IsOpen = True
        End If
    End Sub
End Class
