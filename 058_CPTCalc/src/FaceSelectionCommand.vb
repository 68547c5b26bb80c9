' External command that opens the face selection form for the active document. It returns Failed
' when LockClass.WELSAVIOLockClass.CheckDog gives False. Otherwise it writes an empty log entry
' and hands the form the document, the first selected element if any, and the UIApplication. It
' then calls Init and Show.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
Public Class FaceSelectionCommand
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Not LockClass.WELSAVIOLockClass.CheckDog() Then
            Return Result.Failed
        Else
            FuncIxreVik.LogTextClass.WriteLogText("")
            Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
            Dim doc As Document = commandData.Application.ActiveUIDocument.Document
            Dim uiApp As UIApplication = commandData.Application
            Dim frm As FaceSelectionFrm = FaceSelectionFrm.InitForm()
            frm.m_doc = doc
            frm.Top = 150
            frm.Left = 800
            Dim selIds As List(Of ElementId) = commandData.Application.ActiveUIDocument.Selection.GetElementIds()
            If selIds IsNot Nothing AndAlso selIds.Count > 0 Then
                frm.m_elem = doc.GetElement(selIds(0))
            End If
            frm.m_uiApp = uiApp
            frm.Init()
            ' Show does not block, so Execute returns Succeeded while the form stays open; under
            ' TransactionMode.Manual no transaction is opened here.
            frm.Show()
            Return Result.Succeeded
        End If
    End Function

End Class
