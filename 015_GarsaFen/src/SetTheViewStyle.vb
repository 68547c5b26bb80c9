' Revit external command that opens a SetViewFrm window, initialised with the Revit UI application
' and shown without blocking Revit.
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports System
Imports ComponentFunctionLib
Imports System.Diagnostics

''' <summary>
''' With manual transaction mode, Revit opens no transaction for this command, so any model changes
''' must start their own.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Automatic)>
<Journaling(JournalingMode.NoCommandData)>
Public Class SetTheViewStyle
    Implements IExternalCommand

Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
Dim Frm As New SetViewFrm
' When this check returns True, the new form is neither initialised nor shown.
If GeometryClass.IsFromOpen(Frm) Then
Return Result.Succeeded
End If
Frm.init(commandData.Application)
Dim iptr As IntPtr = Process.GetCurrentProcess().MainWindowHandle

' Show is modeless, so Execute returns immediately while the form stays open.
Frm.Show(System.Windows.Forms.Control.FromHandle(iptr))
Return Autodesk.Revit.UI.Result.Succeeded
End Function

End Class
