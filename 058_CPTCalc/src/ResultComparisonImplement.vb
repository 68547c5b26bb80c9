' Defines a plain record of string fields for one calculation result row, and a Revit external
' command that opens a result-comparison window. The command reads the active UI document and its
' document and passes both to the form returned by ResultComparisonFrm_V1.InitForm. It then shows
' that form modelessly, so the command returns Succeeded as soon as the window appears.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraSpreadsheet
Imports System.Windows.Forms
Imports BaseControlLib

''' <summary>
''' Every field starts as an empty string, so a field that is never assigned reads as an empty
''' string rather than Nothing.
''' </summary>
Public Class CalcResultData
    Public fid As String = ""
    Public name As String = ""
    Public countItem As String = ""
    Public qddeNo As String = ""
    Public qddeName As String = ""
    Public formula As String = ""
    Public result As String = ""
End Class
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
Public Class ResultComparisonImplement
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim sets As List(Of ElementId) = commandData.Application.ActiveUIDocument.Selection.GetElementIds
        Dim form As ResultComparisonFrm_V1 = ResultComparisonFrm_V1.InitForm
        form.Init(uiDoc, doc)
        ' Show rather than ShowDialog, so Execute does not wait for the window to close.
        form.Show()
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class
