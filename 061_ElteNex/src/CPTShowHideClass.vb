' Runs as a Revit external command that opens one modeless form on the active document once the
' shared initialisation succeeds. On a repeat run, the earlier window is found by its form Name
' and raised to topmost, and the new instance is disposed instead of being shown as a second copy.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices


<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class CPTShowHideClass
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
		' A False result ends the command as Failed before any form is built.
		If Not AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, strErrMsg, m_SysPath, g_db, Nothing) Then
			Return Autodesk.Revit.UI.Result.Failed
		End If
		Dim newfrm As GJXYFrm
		newfrm = New GJXYFrm(m_doc)
		If Not IsFromOpen(newfrm) Then
			newfrm.Show(New PeltaTia.WindowsHandler)
			newfrm.BringToFront()
		Else
			newfrm.Dispose()
		End If

		Return Autodesk.Revit.UI.Result.Succeeded
	End Function

	Private Function IsFromOpen(ofrm As System.Windows.Forms.Form) As Boolean
		Dim isFrom As Boolean = False
		' The new form has not been shown yet, so it is not in OpenForms, and a Name match can
		' only be an earlier instance.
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
