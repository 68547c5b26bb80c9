' Revit external command that opens the FloorTile form for laying out floor tiles. It passes the
' form the document and UIApplication and registers the external event handler. The form is shown
' modelessly over Revit's main window, and the command returns immediately.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitDevHelper
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class FloorTilesArrangeClass
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim doc As Document = uiDoc.Document
        Dim uiapp As UIApplication = uiDoc.Application
        ExterEventHandler.Register()

        Dim fl As New FloorTile
        fl.doc = doc
        fl.uiapp = uiapp
        Dim WinHandle As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        ' IsFromOpen decides whether to skip showing; Show runs only when it returns False.
        If PlanDrawPublicClass.IsFromOpen(fl) Then
        Else
            fl.Show(Control.FromHandle(WinHandle))
        End If
        Return Result.Succeeded
    End Function
End Class
