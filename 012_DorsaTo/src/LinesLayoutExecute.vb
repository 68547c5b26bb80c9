Imports System.Windows.Forms

Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports AzRevitBase
Imports RevitDevHelper
Imports WelreMex
Imports RevitLibIxreVik
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class LinesLayoutExecute
    Implements IExternalCommand

    Dim doc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, New Init)
        '注册事件
        ExterEventHandler.Register()

        RevitDevHelper.App.RvtData.InitData(commandData)
        doc = commandData.Application.ActiveUIDocument.Document

        ' This instance is built first only to get its Name as the OpenForms key. It is closed
        ' again if a window is already open.
        Dim mainForm = New ConduitLinesForm(doc)
        Dim formList As FormCollection = System.Windows.Forms.Application.OpenForms
        ' The name indexer returns Nothing when no open form matches.
        Dim newForm As System.Windows.Forms.Form = formList(mainForm.Name)
        If newForm IsNot Nothing AndAlso TypeOf newForm Is ConduitLinesForm Then
            mainForm.Close()
            newForm.Activate()

        Else
            ' Revit's main window becomes the owner, so the modeless window stays in front of it.
            ' Show returns at once, so the command ends while the window stays open.
            mainForm.Show(New PeltaTia.WindowsHandler())
        End If
        Return Result.Succeeded

    End Function


End Class
