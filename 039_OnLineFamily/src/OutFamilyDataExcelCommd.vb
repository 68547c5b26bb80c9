' Revit command that hands the active document to an OutFamilyDataFrm, shows that form modally
' over Revit's main window and reports success once it closes.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports FENLALIO2GJ.HttpRequest
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports Newtonsoft.Json
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData), Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.[Manual]), Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
Public Class OutFamilyDataExcelCommd
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' Requires a document to be open, since the active UI document supplies the document
        ' passed to Init.
        Dim document As Document = commandData.Application.ActiveUIDocument.Document
        Dim outFamilyDataFrm = New OutFamilyDataFrm
        ' Init receives the document before the form is shown, so the form has its data when it
        ' first appears.
        outFamilyDataFrm.Init(document)
        Dim hwnd = Process.GetCurrentProcess().MainWindowHandle
        ' ShowDialog blocks until the form closes, and Succeeded is returned whatever the user did
        ' in it.
        outFamilyDataFrm.ShowDialog(System.Windows.Forms.Control.FromHandle(hwnd))
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
