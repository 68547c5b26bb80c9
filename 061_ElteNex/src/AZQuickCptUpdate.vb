' Opens ClassUpdateToolFrm as a Revit command for the element the user has selected. It runs the
' same AZCommInit initialisation as the other commands and stops silently if that fails. It then
' reads the current selection and shows a message if nothing is selected. Otherwise it opens the
' form modally for the first selected element. The form receives the active document, and the
' command does no other work on the model.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports PeltaTia.RevitCommonClass
''' <summary>
'''解除图元与旧公式的关系，并将旧公式的属性值赋给图元的实例属性，而非公式关键字属性 2023 08 17
''' </summary>
<Autodesk.Revit.Attributes.TransactionAttribute(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class AZQuickCptUpdate
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Function Execute(commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim strErr As String = ""
        Dim strFuncDBTable As String = ""
        If Not AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, strErr, strFuncDBTable, g_db, Nothing) Then Return Result.Succeeded
        ' Only the element at index 0 is passed on, so any further selected elements are ignored.
        Dim SelRevitElems As List(Of Element) = PeltaTia.RevitCommonClass.GetSelectElems(commandData.Application.ActiveUIDocument)
        If SelRevitElems.Count = 0 Then
            MsgBox(My.Resources.StCst8822.ol99ukmDA, , My.Resources.StCst1040.ol99ukmDA)
            Return Result.Succeeded
        End If
        ' ShowDialog blocks until the user closes the form, and Using then disposes it before the
        ' command returns.
        Using frm As New ClassUpdateToolFrm(doc, SelRevitElems(0))
            frm.ShowDialog()
        End Using

        ' Every path returns Succeeded, including a failed initialisation and an empty selection.
        Return Result.Succeeded
    End Function

End Class
