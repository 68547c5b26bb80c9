' Opens the non-modal AutoColumnForm after the lock check and the m_Handler busy flag pass. It
' initialises the form with the active document and registers it as the busy form. Unlike the
' other commands, it shows the form with a new PeltaTia.WindowsHandler as owner instead of a
' control built from Revit's window handle. The numeric fields start at 60, 300 and 300, and
' m_XAxis is the unit X direction.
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
Public Class ColumnApp
    Implements IExternalCommand
    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Autodesk.Revit.DB.Document
    Dim m_NewElemIds As New List(Of Integer)
    Dim m_symbols As List(Of Element)
    Dim m_myc_y As List(Of Element)
    Dim m_myc_d As List(Of Element)
    Dim m_myc_l As List(Of Element)
    Dim m_myc_t As List(Of Element)
    Dim m_myc_s As List(Of Element)
    Dim m_dkjq As FamilySymbol
    Dim bMyc As Boolean = False
    Dim mycKD As Double = 60
    Dim mycJJ As Double = 300
    Dim mycGD As Double = 300
    Dim m_XAxis As New XYZ(1, 0, 0)

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' When Item1 of IsCheckMajor(21) is false, a notice dialog is shown and the command fails.
        If Not LockClass.WELSAVIOLockClass.IsCheckMajor(21).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Autodesk.Revit.UI.Result.Failed
        End If
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        ' The Revit handles have already been stored when this busy check rejects the command.
        If PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If
        Dim colForm As New AutoColumnForm
        ' When IsFromOpen is true, the command ends as succeeded without Init or registration.
        If IsFromOpen(colForm) Then
            Return Result.Succeeded
        End If
        colForm.Init(m_activeDoc)
        ' Other guarded commands fail while this form stays registered.
        PubModule.m_Handler.m_Form = colForm
        ' The owner passed to Show is a fresh PeltaTia.WindowsHandler object, not a Control.
        colForm.Show(New PeltaTia.WindowsHandler())
        Return Result.Succeeded

    End Function

End Class
