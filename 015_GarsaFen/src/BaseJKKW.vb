' Opens BaseTFForm for excavation layout. The form title is set first, and BaseDraw's shared
' handles are filled with jkkwClassid as the class id. Init is called with True as its third
' argument. If Init returns false, the command ends as succeeded without showing the form.
' Otherwise the form is shown non-modally, with no lock check and no m_Handler registration.
Imports System.Collections.Generic
Imports System.Diagnostics
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports ComponentFunctionLib.GeometryClass
Imports FuncIxreVik

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class BaseJKKW
    Implements IExternalCommand

    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Autodesk.Revit.DB.Document
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) _
        As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim kwForm As New BaseTFForm
        ' If IsFromOpen is true, nothing is changed and the command ends as succeeded.
        If IsFromOpen(kwForm) Then
            Return Result.Succeeded
        End If
        ' The caption is set on the form before Init runs.
        kwForm.Text = "布置基坑开挖"
        BaseDraw.m_revit = m_revit
        BaseDraw.m_app = m_app
        BaseDraw.m_uiapp = m_revit.Application
        BaseDraw.m_activeDoc = m_activeDoc
        BaseDraw.m_classId = BaseDraw.jkkwClassid
        ' Line ids left by a previous session are cleared after the class id is switched.
        BaseDraw.m_LineIds.Clear()
        Dim CheckResults As New List(Of CheckResult)
        ' The True flag is what sets this command apart from BaseTF, which opens the same form
        ' with False.
        If Not kwForm.Init(m_activeDoc, m_app, True) Then
            Return Result.Succeeded
        End If
        Dim main_window_handle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        kwForm.Show(Control.FromHandle(main_window_handle))
        Return Result.Succeeded

    End Function
End Class
