' Revit external command that opens the calculation model settings window without blocking Revit.
' It takes the active document and UI document and gets a form instance from
' CalculationModelSettingFrm.InitForm. It passes both documents to Init, shows the form and
' returns Succeeded at once, so any work the form does happens after the command has ended.
Imports System.Collections.Generic
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

''' <summary>
''' Manual transaction mode means Revit opens no transaction for this command, so any model edits
''' must start their own.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class CalculationModelSetting
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim mainApp As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim eleSelects As List(Of ElementId) = CType(commandData.Application.ActiveUIDocument.Selection.GetElementIds(), List(Of ElementId))

        Dim moSetting As CalculationModelSettingFrm = CalculationModelSettingFrm.InitForm()
        ' Init is called before Show so the form already holds both documents when it appears.
        moSetting.Init(uidoc, doc)
        moSetting.Show()
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
