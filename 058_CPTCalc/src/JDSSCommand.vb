' Runs as a Revit external command that stops with Failed unless
' LockClass.WELSAVIOLockClass.CheckDog returns True. It then writes a log line and copies the
' application, document, command data and UI application into the shared PubModule fields. Last,
' it opens the FormulaClass dialog through ShowProperDlg with PubModule.sysPath, g_db and CadObj.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.IO.File
Imports CPTCalc.Func
Imports CPTCalc.PubAllClass
Imports GraphicsMathLib.PubModule
Imports SqlDbOperating.SqlPublicModule
Imports System.Windows.Forms

<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
Public Class JDSSCommand
	Implements IExternalCommand
	Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

		If LockClass.WELSAVIOLockClass.CheckDog = False Then
			Return Result.Failed
		End If

		Call FuncIxreVik.LogTextClass.WriteLogText("锁定夹：:")
		Dim m_app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
		Dim m_doc As Document = commandData.Application.ActiveUIDocument.Document

		Dim uiApp As UIApplication = commandData.Application
		' These fields are filled before the dialog opens, so code that reads PubModule sees this
		' command's document.
		PubModule.m_doc = m_doc
		PubModule.m_app = m_app
		PubModule.m_commandData = commandData
		PubModule.m_uiApp = uiApp


		Dim dlg As New FormulaClass
		Call dlg.ShowProperDlg(PubModule.sysPath, g_db, CadObj)
		' Succeeded is returned whatever happens in the dialog; only a failed CheckDog returns
		' Failed.
		Return Result.Succeeded
	End Function
End Class
