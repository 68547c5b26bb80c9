' Opens BaseTFForm in its default mode, passing False as Init's third argument. BaseDraw's shared
' Revit handles are updated, but m_classId and m_LineIds are not, so they keep whatever a previous
' command left. If Init returns false, the command ends as succeeded without showing the form.
' There is no lock check or m_Handler guard.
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
Public Class BaseTF
    Implements IExternalCommand

    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Autodesk.Revit.DB.Document
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) _
        As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim tfForm As New BaseTFForm
        ' When IsFromOpen is true, the command stops before BaseDraw is touched.
        If IsFromOpen(tfForm) Then
            Return Result.Succeeded
        End If
        BaseDraw.m_revit = m_revit
        BaseDraw.m_app = m_app
        BaseDraw.m_uiapp = m_revit.Application
        BaseDraw.m_activeDoc = m_activeDoc
        ' BaseJKKW opens the same form with True here. A false return from Init ends the command
        ' as succeeded, with nothing shown.
        If Not tfForm.Init(m_activeDoc, m_app, False) Then
            Return Result.Succeeded
        End If
        Dim main_window_handle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        ' The form is shown non-modally, owned by Revit's main window.
        tfForm.Show(Control.FromHandle(main_window_handle))

        Return Result.Succeeded

    End Function
End Class
