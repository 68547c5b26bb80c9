' Shows LayoutInstanceForm as a modeless window and keeps only one copy open. If a form with the
' same name is already open, that form is activated and the newly built one is closed. A new form
' is placed 310 pixels right and 175 pixels down from the top-left corner of the host process's
' main window, read through GetWindowRect.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AnalogButton.AnalogButton

<Transaction(TransactionMode.Manual)>
	Public Class LayoutInstanceExecute
		Implements IExternalCommand

		Dim doc As Document
		Dim uiDoc As UIDocument

		Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
			doc = commandData.Application.ActiveUIDocument.Document
			uiDoc = commandData.Application.ActiveUIDocument
			RevitDevHelper.RevitData.Revit.InitData(commandData)
			RevitDevHelper.ExterEventHandler.Register()

			Dim newForm As New LayoutInstanceForm
			Dim openForms As System.Windows.Forms.FormCollection = System.Windows.Forms.Application.OpenForms
			Dim formVar As System.Windows.Forms.Form = openForms(newForm.Name)

			Dim intptr As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
			Dim RectOut As AnalogButton.RECT
			Dim bol As Boolean = GetWindowRect(intptr, RectOut)

			If (formVar IsNot Nothing) AndAlso (TypeOf formVar Is LayoutInstanceForm) Then
				newForm.Close()
				formVar.Activate()
				newForm = DirectCast(formVar, LayoutInstanceForm)
			Else
				newForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
				newForm.Location = New System.Drawing.Point(RectOut.Left + 310, RectOut.Top + 175)
				' Passing an owner makes the form stay above the owner window supplied by
				' PeltaTia.WindowsHandler and minimize along with it.
				newForm.Show(New PeltaTia.WindowsHandler())
			End If
			Return Result.Succeeded
		End Function
	End Class
