' Defines a small result holder and a command that opens the non-modal AutoGLForm. The command
' first passes the lock check and stores its Revit handles. It then fails if m_Handler already
' holds a form. Otherwise it initialises AutoGLForm with the active document, registers it as the
' busy form and shows it owned by Revit's main window.
Imports System.Diagnostics
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib.GeometryClass
Imports FuncIxreVik

''' <summary>
''' Plain holder of two elements, a wall and a text reason. Each starts as Nothing or an empty
''' string until it is set.
''' </summary>
Public Class GLResult
    Public GLNewElems As Element = Nothing
    Public GLOpening As Element = Nothing
    Public GLNewElemHostWalls As Wall = Nothing
    Public GLReason As String = ""
End Class
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class BeamAutoGL
    Implements IExternalCommand
    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Autodesk.Revit.DB.Document
    Dim m_NewElemIds As New List(Of ElementId)
    ''' <summary>
    ''' Shared, so one list is seen by every instance of the command.
    ''' </summary>
    Public Shared OldBeamIds As New List(Of ElementId)
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' When Item1 of IsCheckMajor(21) is false, a notice dialog is shown and the command fails.
        If Not LockClass.WELSAVIOLockClass.IsCheckMajor(21).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Autodesk.Revit.UI.Result.Failed
        End If
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        ' Here the busy check comes after the Revit handles are stored, so they are refreshed even
        ' when the command fails.
        If PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If
        Dim glForm As New AutoGLForm
        If IsFromOpen(glForm) Then
            Return Result.Succeeded
        End If
        glForm.Init(m_activeDoc)
        ' Registering the form makes other guarded commands fail while it is open.
        PubModule.m_Handler.m_Form = glForm

        Dim main_window_handle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        glForm.Show(Control.FromHandle(main_window_handle))
        Return Result.Succeeded
    End Function
End Class
