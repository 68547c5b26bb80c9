' Revit command that hands the active document to an OutFamilyDataJsonFrm and shows that form
' modally over Revit's main window.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData), Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
Public Class OutFamilyDataJsonCommd
    Implements IExternalCommand
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' Requires an open document, taken from the active UI document.
        Dim document As Document = commandData.Application.ActiveUIDocument.Document
        Dim outFamilyDataForm = New OutFamilyDataJsonFrm
        outFamilyDataForm.Init(document)
        Dim hwnd = Process.GetCurrentProcess().MainWindowHandle
        ' ShowDialog blocks, so Succeeded is only returned after the form closes, whatever
        ' happened in it.
        outFamilyDataForm.ShowDialog(System.Windows.Forms.Control.FromHandle(hwnd))

        Return Result.Succeeded
    End Function
End Class
