' Keeps the command data and active document, creates a SelectElemsForm and stops if IsFromOpen
' reports true for it. Otherwise the form is initialised with the floor levels that GetFloorLevels
' returns. It is then shown modelessly under a PeltaTia.WindowsHandler owner, and the command
' returns Succeeded immediately.
Imports System.Collections.Generic
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Imports RevitDevHelper
Imports System.Math
Imports ComponentFunctionLib.MetalPlateClass
Imports NetExtension.ElementExt
Imports NetExtension.WallExt
Imports Autodesk.Revit.DB.Architecture
Imports WelreMex.FamInstancExt
Imports WelreMex.FloorExt
Imports WelreMex.ReferenceExt
Imports ComponentFunctionLib.GeometryClass
Imports System.Windows.Forms


''' <summary>
''' Opens SelectElemsForm modelessly with ComboBox1 at index 0, as SelectElemsEx does.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)> _
<RegenerationAttribute(RegenerationOption.Manual)> _
<JournalingAttribute(JournalingMode.UsingCommandData)> _
Public Class SelectElemsExJZ
    Implements Autodesk.Revit.UI.IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Dim frm As New SelectElemsForm
        If ComponentFunctionLib.GeometryClass.IsFromOpen(frm) Then
            Return Result.Succeeded
        End If

        ' ComboBox1 must already hold at least one item, or setting index 0 throws
        ' ArgumentOutOfRangeException. The index is set before Init runs.
        frm.ComboBox1.SelectedIndex = 0

        Dim LevelLst As New List(Of Level)
        ' GetFloorLevels supplies the level list that Init receives along with the document and
        ' the application.
        LevelLst = RevitLibIxreVik.RevitFloorClass.GetFloorLevels(m_activeDoc)

        frm.Init(m_activeDoc, m_app, LevelLst)
        frm.Show(New PeltaTia.WindowsHandler())
        Return Autodesk.Revit.UI.Result.Succeeded


    End Function
End Class
