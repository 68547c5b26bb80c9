' Shows ExportInstalFrm modally for the active document and disposes it once it closes; it returns
' Succeeded whatever the dialog result, and no lock check is made.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
<Transaction(TransactionMode.Manual)> _
  <Regeneration(RegenerationOption.Manual)> _
  <Journaling(JournalingMode.NoCommandData)> _
  Public Class ExportInstalClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
      Dim doc As Document = commandData.Application.ActiveUIDocument.Document
      Dim ExportFrm As New ExportInstalFrm
      ExportFrm.doc = doc
      ExportFrm.ShowDialog()
      ExportFrm.Dispose()
      Return Result.Succeeded
    End Function
  End Class
