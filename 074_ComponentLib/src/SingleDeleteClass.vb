' Acts as a pick-and-delete tool. A left click selects an object, and a right click passes the
' first selected object to the component class that owns its layer, and that class does the
' deletion. SetInitState picks the selectable layer numbers. It uses IsAxesPaper to choose between
' two lists: the current paper's own layers, or three layers for every paper that
' GetPaperIdByFloorID finds sharing its layerfrom value. After each deletion the tool re-arms
' selection and repaints. A right click with nothing selected resets the tool instead.
Imports System.Drawing
Imports CADLib
Imports Func

Public Class SingleDeleteClass
	Inherits BaseComponet
	Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
		Return True
	End Function
	Public Overrides Sub Init()
		SetInitState()
	End Sub
	Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
	End Sub
	Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
		' With no selection, KeyPress(0) falls through to ResetState, so a right click here
		' cancels the tool.
		If CadObj.SelectFid Is Nothing Then
			KeyPress(0)
		Else
			CadObj.NewStep()
			Dim comp As BaseComponet = Nothing
			Dim realfno As Integer = 0, cptno As Integer = 0, fno As Integer = 0
			Dim paperId As Integer = 0
			' The first selected object's layer gives both the component layer number and its
			' paper. Only index 0 of the selection is ever used.
			fno = Func.LayerObjectClass.GetFNO(CadObj.SelectFno(0))
			paperId = Func.LayerObjectClass.GetPaperIdByFno(CadObj.SelectFno(0))
			Try
				' GetCPTClassByFno fills comp through its ByRef argument and returns the class
				' number. GetRealFno then combines that number with the paper id into the layer to
				' delete from.
				cptno = BaseComponet.GetCPTClassByFno(fno, comp)
				realfno = CadObj.GetRealFno(paperId, cptno)
				' Both branches set CadObj and call Delete with the same arguments. The DXFEntity
				' case reaches CadObj through a cast to that type.
				If TypeOf (comp) Is DXFEntity Then
					DirectCast(comp, DXFEntity).CadObj = CadObj
					comp.Delete(realfno, CadObj.SelectFid(0))
				Else
					comp.CadObj = CadObj
					comp.Delete(realfno, CadObj.SelectFid(0))
				End If
			Finally
				' The Finally only drops the reference. If Delete throws, the exception still
				' escapes, and SetInitState and Repaint are skipped.
				comp = Nothing
			End Try

			SetInitState()
			CadObj.Repaint(1)
		End If
	End Sub
	Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
		If CadObj.SelectFid Is Nothing Then
			CadObj.GetSelectedObj()
		End If
	End Sub
	Public Overrides Sub MouseMove(ByVal p As Point)
	End Sub
	Public Overrides Sub KeyPress(ByVal key As Integer)
		ResetState()
	End Sub
	''' <summary>
	''' True only when the current paper's prj_paper row has pid 0. A failed query or a missing row
	''' gives False.
	''' </summary>
	Private Function IsAxesPaper() As Boolean

		Dim ds As DataSet = Nothing
		Dim sqlStr As String = ""
		sqlStr = "select pid from prj_paper where id=?"
		g_db.SqlParameters.Clear()
		g_db.SqlParameters.Add(CadObj.CurPaper)
		If Not g_db.QueryInterfacePara(sqlStr, ds, "是否是轴网图纸出错！") Then Return False
		If ds.Tables(0).Rows.Count = 0 Then Return False
		If CInt(ds.Tables(0).Rows(0).Item(0)) = 0 Then
			Return True
		Else
			Return False
		End If

	End Function
	Private Sub SetInitState()
		Dim fnos() As Integer = Nothing
		Dim PaperId() As Integer
		If Me.IsAxesPaper Then '轴网
			PaperId = GetPaperIdByFloorID(CadObj.CurPaper)
			' If no paper shares the layerfrom value, the sub exits before the Choose tool, cursor
			' and tips are set.
			If PaperId Is Nothing Then Exit Sub
			Dim i As Integer
			For i = 0 To PaperId.Length - 1
				If fnos Is Nothing Then
					' Each paper adds three slots. The first pass creates indices 0 to 2 and later
					' passes grow by three, so two papers give length 6, filled as 0-2 then 3-5.
					ReDim fnos(2)
				Else
					ReDim Preserve fnos(fnos.Length - 1 + 3)
				End If
				fnos(fnos.Length - 1 - 2) = GetRealCNO(PaperId(i), AssistanCPTClass.ACNO) '轴号
				fnos(fnos.Length - 1 - 1) = GetRealCNO(PaperId(i), SizeLenClass.sizeFFno)
				fnos(fnos.Length - 1) = GetRealCNO(PaperId(i), SizeLenClass.SizeFno)
			Next
		Else '不是轴网
			Func.PaperClass.GetFnosByPaperId(CadObj.CurPaper, fnos)
			' A paper with no layers of its own jumps straight to the tool setup and skips the
			' sibling papers' layers.
			If fnos Is Nothing Then GoTo p1
			PaperId = GetPaperIdByFloorID(CadObj.CurPaper)
			If PaperId Is Nothing Then Exit Sub
			Dim i As Integer
			For i = 0 To PaperId.Length - 1
				ReDim Preserve fnos(fnos.Length - 1 + 3)
				fnos(fnos.Length - 1 - 2) = GetRealCNO(PaperId(i), AssistanCPTClass.ACNO) '轴号
				fnos(fnos.Length - 1 - 1) = GetRealCNO(PaperId(i), SizeLenClass.sizeFFno)
				fnos(fnos.Length - 1) = GetRealCNO(PaperId(i), SizeLenClass.SizeFno)
			Next
		End If

p1:		GetCADFno(fnos)
		If fnos Is Nothing Then
			CadObj.SetTool(ToolInfo.Choose, Nothing)
		Else
			CadObj.SetTool(ToolInfo.Choose, fnos)
		End If
		CadObj.SetCursor(CursorType.Choose)
		CadObj.SetStatusTip("框选时按S则只选择同名构件")
		CadObj.SetTipInfo(TipType.Input, "请选择构件")
		CadObj.ResetTracePS()
		CadObj.ClearSelected()
		SetToolClass.InitParam()
	End Sub
	''' <summary>
	''' Returns the ids of all prj_paper rows carrying the given paper's layerfrom value, in query
	''' order. A failed query or no rows gives Nothing, never an empty array.
	''' </summary>
	Private Function GetPaperIdByFloorID(ByVal CurPaperid As Integer) As Integer()
		Dim layerfrom As Integer = Func.PaperClass.Getlayerfrom(CurPaperid)
		Dim ds As DataSet = Nothing
		Dim sqlStr As String = "select id from prj_paper where layerfrom=?"
		Dim PaperId() As Integer = Nothing
		g_db.SqlParameters.Clear()
		g_db.SqlParameters.Add(layerfrom)
		If g_db.QueryInterfacePara(sqlStr, ds, "得柱图纸id出错！") = False Then Return Nothing
		If ds.Tables(0).Rows.Count = 0 Then Return Nothing
		Dim i As Integer
		For i = 0 To ds.Tables(0).Rows.Count - 1
			If PaperId Is Nothing Then
				ReDim PaperId(0)
			Else
				ReDim Preserve PaperId(PaperId.Length - 1 + 1)
			End If
			PaperId(PaperId.Length - 1) = ds.Tables(0).Rows(i).Item("id")
		Next
		Return PaperId
	End Function
End Class
