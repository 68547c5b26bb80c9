' After the licence check, opens a single modeless ZdytemplateFrm with IsJz True, IsAz False and
' the shared g_db database reference. Unlike TemplateClass, it collects no parameter names and
' gives the form no allTextProperty string.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CommonLib
Imports Func
Imports LockClass

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class JzTemplateClass
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If WELSAVIOLockClass.CheckDog() Then
        Else
            Return Result.Failed
        End If
        LogTextClass.WriteLogText("===============================>施工图模板")

        Dim ptr As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        ' Returns early if a ZdytemplateFrm is already open, so repeated runs don't stack windows.
        If ZdytemplateFrm.IsOpen Then Return Result.Succeeded
        Dim propertyDB As New ZdytemplateFrm
        propertyDB.IsJz = True
        propertyDB.g_db = SqlDbOperating.SqlPublicModule.g_db
        propertyDB.IsAz = False
        ' Modeless Show lets Execute return while the form remains open over Revit.
        propertyDB.Show(Control.FromHandle(ptr))
        Return Result.Succeeded
    End Function
End Class
