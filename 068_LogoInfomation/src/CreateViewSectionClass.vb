' Opens the section-creation form without blocking Revit, owned by the main window, and returns at
' once. The form's shared IsOpen flag stops a second copy from opening.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes


Imports System.Diagnostics



Imports Autodesk.Revit.UI.Selection

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)>
Public Class CreateViewSectionClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' While a form is already open, the command does nothing and still reports success.
        If CreateSectionFrm.IsOpen = True Then Return Result.Succeeded
        Dim mainWindowHandle As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        Dim newfrm As New CreateSectionFrm
        newfrm.Show(System.Windows.Forms.Control.FromHandle(mainWindowHandle))
        Return Result.Succeeded
    End Function
End Class
