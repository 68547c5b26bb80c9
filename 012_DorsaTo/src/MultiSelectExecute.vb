' Revit external command that initializes shared command state and the external event handler,
' then shows one modeless MultiSelectForm for the active document. If a form with the same name is
' already open, the new instance is closed and the existing one is activated instead. Otherwise
' the form is shown owned by the main window. Both paths return Succeeded.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit

''' <summary>
''' 多选方量
''' </summary>
''' <remarks></remarks>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class MultiSelectExecute
    Implements IExternalCommand
    Private doc As Document
    Public Function Execute(commandData As ExternalCommandData, ByRef message As System.String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        CommInit.InitIncludeFuncAndProperty(commandData, New Init())
        RevitDevHelper.ExterEventHandler.Register()
        RevitDevHelper.App.RvtData.InitData(commandData)
        doc = commandData.Application.ActiveUIDocument.Document
        Dim frm As New MultiSelectForm(doc)
        Dim frms = System.Windows.Forms.Application.OpenForms
        ' The new instance is used here only to supply the Name looked up in the open forms
        ' collection.
        Dim existForm = frms(frm.Name)
        If (Not existForm Is Nothing) AndAlso TypeOf (existForm) Is MultiSelectForm Then
            frm.Close()
            existForm.Activate()
        Else
            Dim ptr = Process.GetCurrentProcess.MainWindowHandle
            ' Show returns at once, so the command finishes while the form stays open.
            frm.Show(System.Windows.Forms.Control.FromHandle(ptr))
        End If
        Return Result.Succeeded
    End Function

End Class
