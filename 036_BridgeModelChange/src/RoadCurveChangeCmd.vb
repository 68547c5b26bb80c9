' Five external commands open model-editing forms. Each one writes the command data and the active
' document into the shared fields of PublicModule, then shows its form modelessly with a
' PeltaTia.WindowsHandler as owner and returns at once, so the form stays open after the call
' ends. Four commands first pass the new form to RoadCommonClass.IsFromOpen and stop early when it
' reports true; SubStructureClass skips that check. SuperstructureChangeCmd also requires the lock
' check for the bridge specialty to pass before anything else runs.
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
''' <summary>
''' 道路线路信息修改
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class RoadCurveChangeCmd
	Implements IExternalCommand
	''' <summary>
	''' Returns Succeeded on both paths. The early return leaves PublicModule untouched, so its
	''' fields keep whatever the previous command stored.
	''' </summary>
	Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
		Dim frmcurveChange As New RoadChangeFrm
		Dim flag = RoadCommonClass.IsFromOpen(frmcurveChange)
		If flag = True Then
			Return Result.Succeeded
		End If
		Dim uiapp = commandData.Application '获取应用程序
		' These shared fields are overwritten on every run, so an open form that reads them sees
		' the document of the latest command, not the one it was opened with.
		PublicModule.commandData = commandData
		PublicModule.doc = commandData.Application.ActiveUIDocument.Document
		' Show with an owner window is modeless, so Execute returns while the form is still open.
		frmcurveChange.Show(New PeltaTia.WindowsHandler)
		Return Result.Succeeded
	End Function
End Class
''' <summary>
''' 标记线修改
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class MarkerLineModelChangeCmd
	Implements IExternalCommand
	Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
		Dim frmcurveChange As New MarkerLineModelFrm  'MarkerLineModelFrm
		Dim flag = RoadCommonClass.IsFromOpen(frmcurveChange)
		If flag = True Then
			Return Result.Succeeded
		End If
		Dim uiapp = commandData.Application '获取应用程序
		PublicModule.commandData = commandData
		PublicModule.doc = commandData.Application.ActiveUIDocument.Document
		frmcurveChange.Show(New PeltaTia.WindowsHandler)
		Return Result.Succeeded
	End Function
End Class
''' <summary>
''' 桥梁线路信息修改
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class BridgeCurveChangeCmd
	Implements IExternalCommand
	Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
		Dim frmcurveChange As New ThreeDimensionalCurveFrm  '用道路的线路表单算了
		Dim flag = RoadCommonClass.IsFromOpen(frmcurveChange)
		If flag = True Then
			Return Result.Succeeded
		End If
		Dim uiapp = commandData.Application '获取应用程序
		PublicModule.commandData = commandData
		PublicModule.doc = commandData.Application.ActiveUIDocument.Document
		frmcurveChange.Show(New PeltaTia.WindowsHandler)
		Return Result.Succeeded
	End Function
End Class
''' <summary>
''' 桥梁上部件信息修改
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class SuperstructureChangeCmd
	Implements IExternalCommand
	Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
		' Item1 of the returned tuple is the pass flag. When it is False, the command shows a
		' message and returns Failed before any form is created or any shared state is changed.
		If LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.Bridge).Item1 = False Then
			TaskDialog.Show("提示", "没有检测到加密狗")
			Return Result.Failed
		End If
		Dim frmcurveChange As New SuperStructureChangeFrm
		Dim flag = RoadCommonClass.IsFromOpen(frmcurveChange)
		If flag = True Then
			Return Result.Succeeded
		End If
		Dim uiapp = commandData.Application '获取应用程序
		PublicModule.commandData = commandData
		PublicModule.doc = commandData.Application.ActiveUIDocument.Document
		frmcurveChange.Show(New PeltaTia.WindowsHandler)
		Return Result.Succeeded
	End Function
End Class
''' <summary>
''' 桥梁下部件信息修改
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class SubStructureClass
	Implements IExternalCommand
	Private m_app As Autodesk.Revit.ApplicationServices.Application
	Private m_activeDoc As Document
	''' <summary>
	''' Unlike the other commands, this one runs no IsFromOpen check, so each invocation creates and
	''' shows another SubstructureForm.
	''' </summary>
	Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
		Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
		Dim doc As Document = uidoc.Document
		PublicModule.commandData = commandData
		PublicModule.doc = doc
		Dim sf As SubstructureForm = New SubstructureForm
		' PublicModule is filled before the form is shown, in the same order the other commands
		' use.
		sf.Show(New PeltaTia.WindowsHandler)

		Return Result.Succeeded
	End Function
End Class
