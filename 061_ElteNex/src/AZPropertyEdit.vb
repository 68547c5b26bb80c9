' Runs a Revit command that opens a property-editing form for the first selected element. It
' stores the application, command data and document in shared PubModule fields, then initializes
' the shared environment, and stops with Failed if that step fails. Next it reads the current
' selection and hands the three system managers and the element to the form before showing it. The
' form stays open after the command returns.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection


<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class AZPropertyEdit
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application

        Dim rvtUiDoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim rvtDoc As Document = commandData.Application.ActiveUIDocument.Document
        ' These shared fields are overwritten on every run, so they always refer to the document
        ' that was active at the latest invocation.
        PubModule.m_app = commandData.Application.Application
        PubModule.m_commandData = commandData
        PubModule.m_doc = commandData.Application.ActiveUIDocument.Document

        Dim showStr As String = ""
        If AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, showStr, m_SysPath, g_db, g_SysDb) = False Then
            Return Result.Failed
        End If


        Dim selElems As New List(Of Element)
        ' Any selection error is swallowed and selElems stays an empty list, so the count check
        ' below reports it as "nothing selected".
        Try
            selElems = RevitLib.RevitVersionClass.GetSelectElems(commandData.Application.ActiveUIDocument)

        Catch ex As Exception
        End Try
        If (selElems.Count = 0) Then
            TaskDialog.Show("错误", "当前没有选择构件，请选择构件。")
            Return Result.Failed
        End If


        ' Only the first element is edited. Any other selected elements are ignored.
        Dim selElem As Element = selElems(0)

        Dim propertyForm As New PropertyEditFrm()
        ' The managers are assigned before InitLoad is called, so they are already in place while
        ' the form loads the element.
        propertyForm.ElecSystemManager = AZCommInit.CommInit.ProjectDocment3DManager.ElecSystemManager
        propertyForm.PlumbingSystemManager = AZCommInit.CommInit.ProjectDocment3DManager.PlumSystemManager
        propertyForm.HvacSystemManager = AZCommInit.CommInit.ProjectDocment3DManager.HvacSystemManager
        propertyForm.InitLoad(rvtUiDoc, selElem)

        ' The form is shown modelessly under the Revit window handle, so Succeeded is returned
        ' while the form is still open.
        propertyForm.Show(New PeltaTia.WindowsHandler())
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
