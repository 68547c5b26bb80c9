' Two Revit external commands, AZProcess and GJProcess, open the same ProcessForm and differ only
' in the string they pass to its init ("IsAZ" or "IsGJ"). Each stores the command data, the
' application and the active document in public fields. It then asks
' ComponentFunctionLib.GeometryClass.IsFromOpen about the form before showing it modally, and the
' command ends without showing the dialog when that call returns True.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class AZProcess
    Implements IExternalCommand
    Public m_revit As ExternalCommandData = Nothing
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_activeDoc As Document
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Dim dlg As New ProcessForm()
        dlg.init("IsAZ")
        ' When IsFromOpen returns True the command ends here and dlg is never shown.
        If ComponentFunctionLib.GeometryClass.IsFromOpen(dlg) = True Then
            Return Result.Succeeded
        End If
        ' Both branches return Succeeded, so the dialog result does not change what Revit is told.
        If dlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Return Result.Succeeded
        Else
            Return Result.Succeeded
        End If
    End Function
End Class
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class GJProcess
    Implements IExternalCommand
    Public m_revit As ExternalCommandData = Nothing
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public m_activeDoc As Document
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Dim dlg As New ProcessForm()
        ' Same flow as AZProcess; only the init key differs.
        dlg.init("IsGJ")
        If ComponentFunctionLib.GeometryClass.IsFromOpen(dlg) = True Then
            Return Result.Succeeded
        End If
        If dlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Return Result.Succeeded
        Else
            Return Result.Succeeded
        End If
    End Function
End Class
