' Revit external commands that open the rebar tools' windows, plus the selection handler that
' feeds the girder grid. Each command first calls LockClass.WELSAVIOLockClass.GJCheckDog and
' returns Failed when it gives False, then calls InitRebarFuncCommandData before anything else.
' OnePFSYClass keeps shared fields (dialog, dialogPF, EleSelIdList, ClassNameNot) that its Execute
' resets and its public ClickPFSYShow reads on each selection change. That handler checks the
' first selected element, passes it through the private overload to the grid, and writes the
' resulting ids into dialogPF.Xlist. The other commands show a dockable pane, a property form or
' an error form.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit
Imports System.Runtime.InteropServices
Imports System.IO
Imports Func
Imports System.Windows
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Data
Imports BaseControlLib
Imports Autodesk.Revit.DB.Structure
Imports RevitLib
Imports RebarFunc
Imports XmlAndImgLib
Imports RevitGeometryLib
Imports NewUserControlProject
Imports SqlDbOperating
Imports RebarLib
Imports VB = Microsoft.VisualBasic

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class BridgeFkClass_1
	Implements IExternalCommand
	Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
		If (LockClass.WELSAVIOLockClass.GJCheckDog() = False) Then
			Return Result.Failed
		End If
		LogTextClass.WriteLogText("BridgeFkClass")
		InitRebarFuncCommandData(commandData)
		Dim paneshow As DockablePane = Nothing
		' The pane is looked up by this fixed GUID, so it must match the id under which the pane
		' was registered.
		Dim paneid As New DockablePaneId(New Guid("7B165E1A-2CA3-4420-B586-DAE68D5EB89A"))
		paneshow = commandData.Application.GetDockablePane(paneid)
		paneshow.Show()

		' Open Form3 and PFSR windows are closed and their static references set to Nothing, so a
		' later check for Nothing treats them as gone.
		If (Form3.ThisDialog IsNot Nothing) Then
			Form3.ThisDialog.Close()
			Form3.ThisDialog = Nothing
		End If

		If (PFSRFrm.pfsyFrm IsNot Nothing) Then
			PFSRFrm.pfsyFrm.Close()
			PFSRFrm.pfsyFrm = Nothing
		End If
		Return Result.Succeeded
	End Function
End Class

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class OnePFSYClass
	Implements IExternalCommand
	''' <summary>
	''' Shared so that all three ClickPFSYShow overloads work on the same grid instance; each call
	''' through the private overload replaces it.
	''' </summary>
	Public Shared dialog As GirderBandedGridViewWpf = Nothing
	Public Shared dialogPF As New PFSRFrm()
	Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
		If (LockClass.WELSAVIOLockClass.GJCheckDog() = False) Then
			Return Result.Failed
		End If
		LogTextClass.WriteLogText("PFSYClass")
		InitRebarFuncCommandData(commandData)
		' In a 3D view the command only prompts for a floor and opens no form.
		If (TypeOf (FuncIxreVik.PubModule.doc.ActiveView) Is View3D) Then
			PromptWindow.SelectFloor(commandData.Application, "")
			Return Result.Succeeded
		End If


		If (Form3.ThisDialog IsNot Nothing AndAlso (Form3.ThisDialog.IsDisposed = False)) Then
			Form3.ThisDialog.Close()
		End If

		If (dialogPF IsNot Nothing AndAlso (dialogPF.IsDisposed = False)) Then
			dialogPF.Close()
		End If
		' Clearing the remembered selection means the first element picked after the form opens is
		' never skipped as a repeat.
		EleSelIdList = New List(Of ElementId)()
		ClassNameNot = New VB.Collection()
		dialogPF = New PFSRFrm()
		dialogPF.commandData = commandData
		BaseControlLib.ControlHelper.FormTool.SetFormCurrentScreen(dialogPF)
		' Shown modeless and owned by the window behind FuncIxreVik.PubModule.pub_handle, so
		' Execute returns while the form stays open.
		dialogPF.Show(Control.FromHandle(FuncIxreVik.PubModule.pub_handle))
		Return Result.Succeeded
	End Function


	''' <summary>
	''' Holds the element last accepted by the selection handler; a selection whose first id is in
	''' this list is ignored.
	''' </summary>
	Public Shared EleSelIdList As New List(Of ElementId)()
	Public Shared ClassNameNot As VB.Collection = New VB.Collection()
	''' <summary>
	''' Selection-change handler; only the first selected id is considered, e.g. selecting {A, B}
	''' processes A alone.
	''' </summary>
	Public Shared Sub ClickPFSYShow(uiApp As UIApplication, doc As Document)

		Dim eleIdList As List(Of ElementId) = uiApp.ActiveUIDocument.Selection.GetElementIds().ToList()
		If eleIdList.Count = 0 Then
			Exit Sub
		End If
		' With no PFSR window open, the shared lists are reset so the next opening starts clean,
		' and nothing is shown.
		If (PFSRFrm.pfsyFrm Is Nothing) Then
			If (PFSRFrm.pfsyFrm IsNot Nothing) AndAlso (PFSRFrm.pfsyFrm.IsDisposed = False) Then
				PFSRFrm.pfsyFrm.Close()
			End If
			EleSelIdList = New List(Of ElementId)()
			ClassNameNot = New VB.Collection()
			Exit Sub
		End If
		' 取得外部应用对象  
		Dim app As Autodesk.Revit.ApplicationServices.Application = uiApp.Application
		' 取得外部文档对象  
		Dim uidoc As UIDocument = uiApp.ActiveUIDocument
		dialog = New GirderBandedGridViewWpf()
		dialog.m_doc = doc
		dialog.m_app = app
		Dim tran As Transaction = New Transaction(doc, "lSdfopgP")
		Try
			Dim eleCre As New List(Of ElementId)
			eleCre = uiApp.ActiveUIDocument.Selection.GetElementIds().ToList()
			If eleCre Is Nothing OrElse eleCre.Count = 0 Then
				Exit Sub
			End If
			' Selecting A twice in a row does nothing the second time, because EleSelIdList still
			' holds A.
			If (EleSelIdList.Contains(eleCre(0))) Then
				Exit Sub
			End If
			Dim curEle = doc.GetElement(eleCre(0))
			Dim subComponentType As String = RevitDBOClass.GetPropertyValue(curEle, "构件类型", doc)
			' The 构件类型 (component type) value of 板 (slab) or 条形基础 (strip foundation) is excluded
			' from this grid.
			If (subComponentType = "板" OrElse subComponentType = "条形基础") Then
				Exit Sub
			End If
			Dim strErrInfo As String = ""
			' Flag 1 exits silently, 2 and 3 report into the PFSR label; any other value continues
			' to build the grid.
			Dim flag As Integer = GirderRule.SelectGirderRule(curEle, doc, "PFSYClass", "OnePFSYClass", EleSelIdList,
												  ClassNameNot, False, strErrInfo)
			If (flag = 1) Then
				Exit Sub
			ElseIf (flag = 2) Then
				PFSRFrm.pfsyFrm.Label1.Text = "选择构件规则失败！"
				If (strErrInfo <> "") Then
					PFSRFrm.pfsyFrm.Label1.Text = strErrInfo
				End If
				Exit Sub
			ElseIf (flag = 3) Then
				PFSRFrm.pfsyFrm.Label1.Text = strErrInfo
				Exit Sub
			End If

			' The list is replaced, not appended, so it only ever remembers the single element
			' just accepted.
			EleSelIdList = New List(Of ElementId)
			EleSelIdList.Add(curEle.Id)
			ClickPFSYShow(doc, app, uiApp, EleSelIdList)

		Catch ex As Exception
			MsgBox(ex.Message, vbOKOnly, "sdfgvFT")
		End Try
	End Sub

	Private Shared Sub ClickPFSYShow(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, uiApp As UIApplication, eleId As List(Of ElementId))
		Dim listEleId As New List(Of ElementId)()
		dialog = New GirderBandedGridViewWpf()
		dialog.m_Handler = New NewConvertEventHandler()
		' The grid gets its own handler and ExternalEvent so that work started from the modeless
		' window can be queued back into Revit.
		dialog.m_ExEvent = ExternalEvent.Create(dialog.m_Handler)
		dialog.CheckEdit1.IsChecked = True

		Call RebarDbClass.ClearMemoryProper(doc)
		Try
			Dim curEle = New List(Of Element)()
			Dim eleIdList = New List(Of ElementId)()
			' IntelligentFilter fills curEle and eleIdList from the seed element; both lists start
			' empty here.
			Call RebarGriderClass.IntelligentFilter(m_doc, m_doc.GetElement(eleId(0)), m_app, curEle, eleIdList)
			Call ClickPFSYShow(uiApp, m_doc, curEle, eleIdList, listEleId)
			' eleId is a by-value parameter, so this only redirects the local name; if the
			' filtered list is empty, eleId(0) throws and the message box below shows it.
			eleId = listEleId
			dialogPF.Xlist.Clear()
			dialogPF.el = m_doc.GetElement(eleId(0))
			PFSRFrm.pfsyFrm.Label1.Text = "选择" & m_doc.GetElement(eleId(0)).Name

			For Each value As ElementId In listEleId
				dialogPF.Xlist.Add(value)
			Next

		Catch ex As Exception
			MsgBox(ex.Message, vbOKOnly, "sdfgvFT")
		End Try
	End Sub

	''' <summary>
	''' Runs the grid's init and returns in listEleId the ids the grid resolved, followed by the
	''' filtered ids.
	''' </summary>
	Public Shared Sub ClickPFSYShow(uiApp As UIApplication, doc As Document, curEle As List(Of Element), eleIdList As List(Of ElementId), ByRef listEleId As List(Of ElementId))
		Call RebarDbClass.ClearMemoryProper(doc)
		Dim app As Autodesk.Revit.ApplicationServices.Application = uiApp.Application
		' 取得外部文档对象
		Dim uidoc As UIDocument = uiApp.ActiveUIDocument

		dialog.reObj = New VB.Collection()
		dialog.m_doc = doc
		dialog.m_app = app
		Try
			dialog.eleIdList = eleIdList
			dialog.curEle = curEle
			dialog.init(False)

			Dim dicNew As VB.Collection = dialog.reObj
			' When init yields no objects, listEleId becomes the same list as eleIdList and the
			' method exits before the append below.
			If (dicNew.Count = 0) Then
				listEleId = eleIdList
				Exit Sub
			End If

			listEleId.Clear()
			RebarGriderClass.GetObjEleList(dicNew, listEleId)

		Catch ex As Exception
			MsgBox(ex.Message, vbOKOnly, "sdfgvFT")
		End Try
		' Also runs after a caught exception, e.g. reObj with two objects and eleIdList {X, Y}
		' gives the object ids then X, Y.
		listEleId.AddRange(eleIdList)
	End Sub
End Class

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class NewPropertyClass
	Implements IExternalCommand
	Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String,
							   ByVal elements As ElementSet) _
	As Result Implements IExternalCommand.Execute

		If (LockClass.WELSAVIOLockClass.GJCheckDog() = False) Then
			Return Result.Failed
		End If
		' A second invocation while the property form is open returns without opening another.
		If ProperForm.IsOpen = True Then
			Return Result.Succeeded
		End If
		InitRebarFuncCommandData(commandData)
		LogTextClass.WriteLogText("EntryMainview")
		Dim doc As Document = commandData.Application.ActiveUIDocument.Document
		' Without any floor numbers the form is not opened and a tip is shown instead.
		Dim layerNum As VB.Collection = RevitDBOClass.Get_Revit_AllFloorNumber(doc) '获取所有按楼层层号
		If (layerNum.Count = 0) Then
			PromptWindow.FloorTips(doc, "当前项目不含有楼层信息")
			Return Result.Succeeded
		End If
		Dim ds As New DataSet
		SqlPublicModule.g_db.SqlParameters.Clear()
		SqlPublicModule.g_db.QueryInterfacePara("SELECT * FROM [SteelPaperClass] WHERE  [classname] = @classname", ds, Nothing)
		Dim dt As DataTable = ds.Tables(0)
		Dim sqlNotESE = False

		' Each SteelPaperClass row names a component type; finding any element of one such type is
		' enough to continue.
		For Each dtLoopRow As DataRow In dt.Rows
			Dim curEleList As List(Of Element) = GetRevitElementClass.GetElementType(doc, CStr(dtLoopRow("ComponentName")))
			If curEleList.Count > 0 Then
				sqlNotESE = True
				Exit For
			End If
		Next

		If sqlNotESE = False Then
			PromptWindow.ComponentTip(doc, "当前项目不含钢筋图元")
			Return Result.Succeeded
		End If

		Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
		Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
		Dim uiApp As UIApplication = commandData.Application
		Dim curSelected As List(Of Element) = RevitVersionClass.GetSelectElems(commandData.Application.ActiveUIDocument)
		Dim classP = New ProperForm()
		classP.doc = commandData.Application.ActiveUIDocument.Document
		classP.uidoc = uidoc
		classP.app = app

		BaseControlLib.ControlHelper.FormTool.SetFormCurrentScreen(classP)
		classP.Show(Control.FromHandle(FuncIxreVik.PubModule.pub_handle))
		Return Result.Succeeded
	End Function

End Class

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class ErrorFrmClass
	Implements IExternalCommand
	Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String,
							   ByVal elements As ElementSet) _
	As Result Implements IExternalCommand.Execute

		If (LockClass.WELSAVIOLockClass.GJCheckDog() = False) Then
			Return Result.Failed
		End If
		LogTextClass.WriteLogText("ErrorFrmClass")
		InitRebarFuncCommandData(commandData)
		' Only one error form is opened at a time.
		If ErrorFrm.IsOpen = True Then Return Result.Succeeded
		Dim gj_error_Form = New ErrorFrm
		BaseControlLib.ControlHelper.FormTool.SetFormCurrentScreen(gj_error_Form)
		' The error list read here is handed to InitData before the form is shown.
		gj_error_Form.InitData(commandData, gj_error_Form.GetGj_compute_errorlist())
		gj_error_Form.GetGj_compute_errorlist()
		DirectCast(gj_error_Form, System.Windows.Forms.Form).Show(Control.FromHandle(FuncIxreVik.PubModule.pub_handle))
		Return Result.Succeeded
	End Function
End Class
