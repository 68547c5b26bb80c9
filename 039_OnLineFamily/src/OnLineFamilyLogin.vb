' Revit command that checks the login state and, only when logged in, opens a FamilyForm
' modelessly over Revit's main window.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class OnLineFamilyLogin
    Implements IExternalCommand
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' Returns Failed without setting message.
        If LockClass.AllLoginClass.IsLogin() = False Then Return Result.Failed
        Dim activeFrm = New FamilyForm
        activeFrm.Init()
        Dim hwnd = Process.GetCurrentProcess().MainWindowHandle
        ' Show is modeless, so Execute returns Succeeded straight away while the form remains
        ' open.
        activeFrm.Show(System.Windows.Forms.Control.FromHandle(hwnd))


        Return Result.Succeeded
    End Function
End Class
