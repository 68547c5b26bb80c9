' Opens the non-modal BaseFSForm in its CBFS mode. A form left open by an earlier FS command is
' closed first, and the new form is stored in BaseFSForm.m_oldForm. Revit handles and
' BaseDraw.cbfsClassid are written into BaseDraw's shared fields before Init is called. There is
' no lock check and no m_Handler guard here.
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
Public Class BaseCBFS
    Implements IExternalCommand

    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Autodesk.Revit.DB.Document
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) _
        As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        ' Any exception from closing the old form is swallowed, so a stale reference never stops a
        ' new form from opening.
        If BaseFSForm.m_oldForm IsNot Nothing Then
            Try
                BaseFSForm.m_oldForm.Close()
            Catch ex As Exception

            End Try
        End If
        Dim tfForm As New BaseFSForm
        ' When IsFromOpen reports true for the new form, the command ends as succeeded without
        ' changing any shared state.
        If IsFromOpen(tfForm) Then
            Return Result.Succeeded
        End If
        ' Recorded so the next FS command can close this form before opening its own.
        BaseFSForm.m_oldForm = tfForm
        BaseDraw.m_revit = m_revit
        BaseDraw.m_uiapp = m_revit.Application
        BaseDraw.m_app = m_app
        BaseDraw.m_activeDoc = m_activeDoc
        BaseDraw.m_classId = BaseDraw.cbfsClassid
        ' Line ids gathered by a previous session are dropped once the class id has been switched
        ' to CBFS.
        BaseDraw.m_LineIds.Clear()
        tfForm.Init(m_activeDoc, m_revit.Application, BaseDraw.cbfsClassid)
        Dim main_window_handle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        ' Show returns at once, so Execute finishes while the form stays open and keeps working
        ' through BaseDraw's shared fields.
        tfForm.Show(Control.FromHandle(main_window_handle))

        Return Result.Succeeded

    End Function
End Class
