' Opens the non-modal AutoQLForm, gated by the lock check and the m_Handler busy flag. It stores
' the Revit handles in its own fields and initialises the form with only the active document. It
' registers the form as the busy form, then shows it owned by Revit's main window. The beam class
' names and the two lists are set when the command object is created.
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib.GeometryClass
Imports FuncIxreVik

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class BeamAutoQL
    Implements IExternalCommand
    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Autodesk.Revit.DB.Document

    ''' <summary>
    ''' New String(4) gives an upper bound of 4, so the array holds exactly the five names listed.
    ''' </summary>
    Private beamClassNames As String() = New String(4) {"框架梁", "次梁", "连梁", "圈梁", "过梁"}
    Private newBeams As List(Of Autodesk.Revit.DB.ElementId) = New List(Of Autodesk.Revit.DB.ElementId)()
    Private m_SolvedOpenings As List(Of Autodesk.Revit.DB.Curve) = New List(Of Autodesk.Revit.DB.Curve)()

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' When Item1 of IsCheckMajor(21) is false, a notice dialog is shown and the command
        ' returns Failed.
        If Not LockClass.WELSAVIOLockClass.IsCheckMajor(21).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Autodesk.Revit.UI.Result.Failed
        End If

        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        ' If another form is registered, the command fails without creating its form.
        If PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If
        Dim form = New AutoQLForm()

        ' When IsFromOpen is true, the command ends as succeeded, with nothing registered.
        If IsFromOpen(form) Then
            Return Result.Succeeded
        End If

        form.Init(m_activeDoc)
        ' Registered before Show, so another guarded command run while this form is open fails.
        PubModule.m_Handler.m_Form = form
        Dim num As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        form.Show(Control.FromHandle(num))
        Return Result.Succeeded
    End Function
End Class
