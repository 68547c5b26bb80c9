' Opens a ViewRangeForm for the current command context as a modeless window owned by Revit's main
' window. Nothing is shown when IsFromOpen reports true for the new form or when the form's Init
' returns False. Either way, the command reports success.
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports ComponentFunctionLib
Imports RevitLibIxreVik

Imports DrawingCtlDll


<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class ViewRangeClass
    Implements Autodesk.Revit.UI.IExternalCommand

    Dim m_revit As Autodesk.Revit.UI.ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Autodesk.Revit.DB.Document
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, _
    ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) _
    As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        m_revit = commandData

        m_app = commandData.Application.Application '得到application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim form As New ViewRangeForm()

        ' When IsFromOpen returns True, the newly built form is dropped unshown and the command
        ' ends at once.
        If GeometryClass.IsFromOpen(form) = True Then
            Return Autodesk.Revit.UI.Result.Succeeded
        End If

        ' Init receives the whole commandData and False. A False result leaves the form unshown.
        If form.Init(commandData, False) = True Then
            Dim h As IntPtr = Process.GetCurrentProcess().MainWindowHandle
            ' Show is modeless, so Execute returns while the form stays open above Revit.
            form.Show(System.Windows.Forms.Control.FromHandle(h))
        End If

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class
