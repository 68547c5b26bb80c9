' Runs as a Revit external command that opens the computation rules form once initialisation
' succeeds. The form is loaded with the rule parameter data held by the shared project manager. On
' a repeat run, the already open window with the same form Name is raised to topmost and the new
' instance is disposed.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices


<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class CptRules
	Implements Autodesk.Revit.UI.IExternalCommand

	Private m_revit As ExternalCommandData = Nothing
	Private m_app As Autodesk.Revit.ApplicationServices.Application
	Private m_activeDoc As Autodesk.Revit.DB.Document
	Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) _
	 As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
		m_revit = commandData
		m_app = commandData.Application.Application
		m_activeDoc = commandData.Application.ActiveUIDocument.Document

		m_doc = commandData.Application.ActiveUIDocument.Document

		Dim strErrMsg As String = ""
		If Not AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, strErrMsg, m_SysPath, g_db, Nothing) Then
			Return Autodesk.Revit.UI.Result.Failed
		End If
		Dim newfrm As CompuationRulesFrm
		newfrm = New CompuationRulesFrm()
		' The data is assigned before the open check, so a duplicate gets it and is then disposed,
		' while the existing window keeps the data it was given earlier.
		newfrm.CompRulseModelSet = AZCommInit.CommInit.ProjectDocment3DManager.CalcuRulesParametersData
		If Not IsFromOpen(newfrm) Then
			newfrm.Show()
			newfrm.BringToFront()
		Else
			newfrm.Dispose()
		End If
		' Succeeded is returned both when a new window is shown and when an existing one is
		' raised.
		Return Autodesk.Revit.UI.Result.Succeeded
	End Function

	Private Function IsFromOpen(ofrm As System.Windows.Forms.Form) As Boolean
		Dim isFrom As Boolean = False
		For Each child As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
			If child.Name = ofrm.Name Then
				child.TopMost = True
				isFrom = True
				Exit For
			End If

		Next

		Return isFrom
	End Function
End Class
