' Revit external command that prepares shared plugin data and opens the layout check report as a
' modeless form, bringing an already open instance to the front instead of showing a second one.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports AZCommInit
Imports WelreMex
Imports System.Diagnostics
Imports System.Linq.Expressions
Imports System.Windows.Forms
Imports RevitDevHelper

''' <summary>
''' With manual transaction mode, Revit opens no transaction for this command, so any model change
''' must open its own.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class LayoutCheckReportExecute
    Implements Autodesk.Revit.UI.IExternalCommand
    Private doc As Document
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        CommInit.InitIncludeFuncAndProperty(commandData, New Init())
        ExterEventHandler.Register()

        App.RvtData.InitData(commandData)
        doc = commandData.Application.ActiveUIDocument.Document

        Dim pForm As New LayoutCheckReportForm(doc)
        ' บ” FRM “—æ≠¥Úø™
        Dim forms = System.Windows.Forms.Application.OpenForms
        ' The new form is built first because its Name is the key for finding an open instance.
        Dim findForm = forms.Item(pForm.Name)
        If Not findForm Is Nothing AndAlso TypeOf findForm Is LayoutCheckReportForm Then
            ' The unshown duplicate is closed and the existing form is reused.
            pForm.Close()
            findForm.Activate()
        Else
            Dim mainWindowHandle As IntPtr = Process.GetCurrentProcess().MainWindowHandle
            ' Owning the form by Revit's main window keeps it above Revit; Show returns at once,
            ' so Execute succeeds while the form stays open.
            pForm.Show(Control.FromHandle(mainWindowHandle))
        End If

        Return Result.Succeeded
    End Function

End Class
