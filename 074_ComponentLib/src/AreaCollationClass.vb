' Deletes stray components from the user's selection. On a left click the selected layer numbers
' and ids are grouped by component family, keyed by each family's base layer number as a string.
' Any door or QFG girder whose outline no wall on the matching wall layer hosts is then removed
' from the three consecutive layers that carry it. CadObj is shared throughout: it supplies the
' selection and current paper and receives the deletes. GetSelectedObj must run before the
' selection is read, and SetInitState afterwards returns the tool to its pick prompt.
' CollationSameGraphy and GetSameObj use the same grouping to remove objects that duplicate
' another object on their layer.
Imports CadLib
Imports Func

Public Class AreaCollationClass
	Inherits ComponentLib.BaseComponet


	Public Sub New()
	End Sub

	''' <summary>
	''' Removes nothing and reports success for any fno and fid passed in.
	''' </summary>
	Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
		Return True
	End Function

	''' <summary>
	''' Puts the tool into its pick state by the same routine used after each tidy.
	''' </summary>
	Public Overrides Sub Init()
		SetInitState()
	End Sub

	''' <summary>
	''' Typed values are ignored, because this tool only reacts to clicks and keys.
	''' </summary>
	Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
	End Sub
	''' <summary>
	''' A right click is treated as a key press with code 0, so it ends the tool the same way any
	''' key does; ret is left as the caller set it.
	''' </summary>
	Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
		KeyPress(0)
	End Sub


	''' <summary>
	''' The click position is not used. GetSelectedObj refreshes SelectFno and SelectFid, and both
	''' arrays must exist or the click returns early, leaving the prompt and selection untouched.
	''' </summary>
	Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
		CadObj.GetSelectedObj()
		If CadObj.SelectFno Is Nothing OrElse CadObj.SelectFid Is Nothing Then
			Return
		End If
		CollationCPT(CadObj.SelectFno, CadObj.SelectFid)
		' Clears the selection and restores the prompt, so the next click starts from a fresh
		' pick.
		SetInitState()
	End Sub
	''' <summary>
	''' Every key code, including the 0 sent by RightClick, calls ResetState and leaves the tool.
	''' </summary>
	Public Overrides Sub KeyPress(ByVal key As Integer)
		ResetState()
		Return
	End Sub


	''' <summary>
	''' The two arrays are expected to be parallel, pairing each layer number with an id at the same
	''' index.
	''' </summary>
	Private Sub CollationCPT(ByVal fnos() As Integer, ByVal fids() As Integer)
		Dim fnofids As Collection = Nothing
		Classfnofids(fnos, fids, fnofids)
		' Classfnofids leaves fnofids as Nothing when either array is Nothing or filtering keeps
		' nothing, and then no object is touched.
		If fnofids Is Nothing Then
			Return
		End If
		CollationMCDQFG(fnofids)

	End Sub

	''' <summary>
	''' Only the door family and the QFG girder family are checked here, and any other key in
	''' fnofids is ignored.
	''' </summary>
	Private Sub CollationMCDQFG(ByVal fnofids As Collection)
		If fnofids Is Nothing Then
			Return
		End If
		Dim MCfids As Collection = Nothing
		' Keys are CStr of the family's base layer number, the same form Classfnofids uses when it
		' stores each group.
		If fnofids.Contains(CStr(DoorClass.MCNO)) Then
			MCfids = fnofids(CStr(DoorClass.MCNO))
		End If
		Dim QLgfids As Collection = Nothing
		If fnofids.Contains(CStr(QFGGirderClass.QFGLCNO)) Then
			QLgfids = fnofids(CStr(QFGGirderClass.QFGLCNO))
		End If
		' One paper id, category 3 of the current paper's layer, serves both families, and
		' GetRealCNO turns each base number into that paper's actual layer number.
		Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
		Dim Fno As Integer = 0
		Fno = 0
		Dim index As Integer
		If MCfids IsNot Nothing Then
			Fno = GetRealCNO(PID, DoorClass.MCNO)
			' VB Collection items are 1-based, so the loop runs from 1 to Count, and an empty
			' group runs zero times.
			For index = 1 To MCfids.Count
				' A door with no hosting wall is deleted from three layers by the same id. For
				' example, if GetRealCNO returns 500, the id is removed from layers 500, 501 and
				' 502.
				If GetWallfid(Fno, MCfids(index)) = False Then
					CadObj.DeleteObject(Fno, MCfids(index))
					CadObj.DeleteObject(Fno + 1, MCfids(index))
					CadObj.DeleteObject(Fno + 2, MCfids(index))
				End If
			Next
		End If
		' QFG girders follow the same rule as doors: unhosted ones lose the same id on Fno, Fno+1
		' and Fno+2.
		If QLgfids IsNot Nothing Then
			Fno = GetRealCNO(PID, QFGGirderClass.QFGLCNO)
			For index = 1 To QLgfids.Count
				If GetWallfid(Fno, QLgfids(index)) = False Then
					CadObj.DeleteObject(Fno, QLgfids(index))
					CadObj.DeleteObject(Fno + 1, QLgfids(index))
					CadObj.DeleteObject(Fno + 2, QLgfids(index))
				End If
			Next
		End If
	End Sub


	''' <summary>
	''' Handles each family key in turn. It resolves the real layer on paper category 1 (ZC), 2
	''' (girder and board) or 3 (all others), and deletes any selected id that GetSameObj reports as
	''' duplicated, together with its two to four companion layers.
	''' </summary>
	Private Sub CollationSameGraphy(ByVal fnofids As Collection)
		If fnofids.Contains(CStr(PoleClass.ZCNO)) Then
			Dim ZCfids As Collection = Nothing
			ZCfids = Nothing
			ZCfids = fnofids(CStr(PoleClass.ZCNO))
			Dim PID As Integer = PaperClass.GetPaperId(1, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If ZCfids IsNot Nothing Then
				Fno = GetRealCNO(PID, PoleClass.ZCNO)
				For index = 1 To ZCfids.Count
					If GetSameObj(Fno, ZCfids(index)) Then
						CadObj.DeleteObject(Fno, ZCfids(index))
						CadObj.DeleteObject(Fno + 1, ZCfids(index))
					End If
				Next
			End If
		End If
		' Girders use paper category 2 and span four consecutive layers, so Fno through Fno+3 are
		' deleted.
		If fnofids.Contains(CStr(GirderClass.LCNO1)) Then
			Dim GLfids As Collection = Nothing
			GLfids = Nothing
			GLfids = fnofids(CStr(GirderClass.LCNO1))
			Dim PID As Integer = PaperClass.GetPaperId(2, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If GLfids IsNot Nothing Then
				Fno = GetRealCNO(PID, GirderClass.LCNO1)
				For index = 1 To GLfids.Count
					If GetSameObj(Fno, GLfids(index)) Then
						CadObj.DeleteObject(Fno, GLfids(index))
						CadObj.DeleteObject(Fno + 1, GLfids(index))
						CadObj.DeleteObject(Fno + 2, GLfids(index))
						CadObj.DeleteObject(Fno + 3, GLfids(index))
					End If
				Next
			End If
		End If
		If fnofids.Contains(CStr(BoardClass.PBCNO)) Then
			Dim PBfids As Collection = Nothing
			PBfids = Nothing
			PBfids = fnofids(CStr(BoardClass.PBCNO))
			Dim PID As Integer = PaperClass.GetPaperId(2, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If PBfids IsNot Nothing Then
				Fno = GetRealCNO(PID, BoardClass.PBCNO)
				For index = 1 To PBfids.Count
					If GetSameObj(Fno, PBfids(index)) Then
						CadObj.DeleteObject(Fno, PBfids(index))
						CadObj.DeleteObject(Fno + 1, PBfids(index))
					End If
				Next
			End If
		End If
		' Walls also span four layers, so each duplicated wall id is cleared from Fno through
		' Fno+3.
		If fnofids.Contains(CStr(WallClass.QCNO)) Then
			Dim QAfids As Collection = Nothing
			QAfids = Nothing
			QAfids = fnofids(CStr(WallClass.QCNO))
			Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If QAfids IsNot Nothing Then
				Fno = GetRealCNO(PID, WallClass.QCNO)
				For index = 1 To QAfids.Count
					If GetSameObj(Fno, QAfids(index)) Then
						CadObj.DeleteObject(Fno, QAfids(index))
						CadObj.DeleteObject(Fno + 1, QAfids(index))
						CadObj.DeleteObject(Fno + 2, QAfids(index))
						CadObj.DeleteObject(Fno + 3, QAfids(index))
					End If
				Next
			End If
		End If
		If fnofids.Contains(CStr(DoorClass.MCNO)) Then
			Dim MCfids As Collection = Nothing
			MCfids = Nothing
			MCfids = fnofids(CStr(DoorClass.MCNO))
			Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If MCfids IsNot Nothing Then
				Fno = GetRealCNO(PID, DoorClass.MCNO)
				For index = 1 To MCfids.Count
					If GetSameObj(Fno, MCfids(index)) Then
						CadObj.DeleteObject(Fno, MCfids(index))
						CadObj.DeleteObject(Fno + 1, MCfids(index))
						CadObj.DeleteObject(Fno + 2, MCfids(index))
					End If
				Next
			End If
		End If
		If fnofids.Contains(CStr(DecorateClass.ZSCNO)) Then
			Dim ZSfids As Collection = Nothing
			ZSfids = Nothing
			ZSfids = fnofids(CStr(DecorateClass.ZSCNO))
			Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If ZSfids IsNot Nothing Then
				Fno = GetRealCNO(PID, DecorateClass.ZSCNO)
				For index = 1 To ZSfids.Count
					If GetSameObj(Fno, ZSfids(index)) Then
						CadObj.DeleteObject(Fno, ZSfids(index))
						CadObj.DeleteObject(Fno + 1, ZSfids(index))
						CadObj.DeleteObject(Fno + 2, ZSfids(index))
					End If
				Next
			End If
		End If
		If fnofids.Contains(CStr(BaoWenClass.BWCNO)) Then
			Dim BWfids As Collection = Nothing
			BWfids = Nothing
			BWfids = fnofids(CStr(BaoWenClass.BWCNO))
			Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If BWfids IsNot Nothing Then
				Fno = GetRealCNO(PID, BaoWenClass.BWCNO)
				For index = 1 To BWfids.Count
					If GetSameObj(Fno, BWfids(index)) Then
						CadObj.DeleteObject(Fno, BWfids(index))
						CadObj.DeleteObject(Fno + 1, BWfids(index))
						CadObj.DeleteObject(Fno + 2, BWfids(index))
					End If
				Next
			End If
		End If
		If fnofids.Contains(CStr(QFGGirderClass.QFGLCNO)) Then
			Dim QLgfids As Collection = Nothing
			QLgfids = Nothing
			QLgfids = fnofids(CStr(QFGGirderClass.QFGLCNO))
			Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If QLgfids IsNot Nothing Then
				Fno = GetRealCNO(PID, QFGGirderClass.QFGLCNO)
				For index = 1 To QLgfids.Count
					If GetSameObj(Fno, QLgfids(index)) Then
						CadObj.DeleteObject(Fno, QLgfids(index))
						CadObj.DeleteObject(Fno + 1, QLgfids(index))
						CadObj.DeleteObject(Fno + 2, QLgfids(index))
					End If
				Next
			End If
		End If
		If fnofids.Contains(CStr(DJCTClass.CTCNO)) Then
			Dim ZJfids As Collection = Nothing
			ZJfids = Nothing
			ZJfids = fnofids(CStr(DJCTClass.CTCNO))
			Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If ZJfids IsNot Nothing Then
				Fno = GetRealCNO(PID, DJCTClass.CTCNO)
				For index = 1 To ZJfids.Count
					If GetSameObj(Fno, ZJfids(index)) Then
						CadObj.DeleteObject(Fno, ZJfids(index))
						CadObj.DeleteObject(Fno + 1, ZJfids(index))
					End If
				Next
			End If
		End If
		If fnofids.Contains(CStr(DrawJCLClass.JCLCNO)) Then
			Dim JCLfids As Collection = Nothing
			JCLfids = Nothing
			JCLfids = fnofids(CStr(DrawJCLClass.JCLCNO))
			Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If JCLfids IsNot Nothing Then
				Fno = GetRealCNO(PID, DrawJCLClass.JCLCNO)
				For index = 1 To JCLfids.Count
					If GetSameObj(Fno, JCLfids(index)) Then
						CadObj.DeleteObject(Fno, JCLfids(index))
						CadObj.DeleteObject(Fno + 1, JCLfids(index))
						CadObj.DeleteObject(Fno + 2, JCLfids(index))
						CadObj.DeleteObject(Fno + 3, JCLfids(index))
					End If
				Next
			End If
		End If
		If fnofids.Contains(CStr(LayMTJClass.MTCNO)) Then
			Dim MTfids As Collection = Nothing
			MTfids = Nothing
			MTfids = fnofids(CStr(LayMTJClass.MTCNO))
			Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If MTfids IsNot Nothing Then
				Fno = GetRealCNO(PID, LayMTJClass.MTCNO)
				For index = 1 To MTfids.Count
					If GetSameObj(Fno, MTfids(index)) Then
						CadObj.DeleteObject(Fno, MTfids(index))
						CadObj.DeleteObject(Fno + 1, MTfids(index))
					End If
				Next
			End If
		End If
		' The TCNO family is read from the base class and, like walls, spans four layers.
		If fnofids.Contains(CStr(BaseComponet.TCNO)) Then
			Dim TQfids As Collection = Nothing
			TQfids = Nothing
			TQfids = fnofids(CStr(BaseComponet.TCNO))
			Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If TQfids IsNot Nothing Then
				Fno = GetRealCNO(PID, BaseComponet.TCNO)
				For index = 1 To TQfids.Count
					If GetSameObj(Fno, TQfids(index)) Then
						CadObj.DeleteObject(Fno, TQfids(index))
						CadObj.DeleteObject(Fno + 1, TQfids(index))
						CadObj.DeleteObject(Fno + 2, TQfids(index))
						CadObj.DeleteObject(Fno + 3, TQfids(index))
					End If
				Next
			End If
		End If
		If fnofids.Contains(CStr(SKFSClass.SKFSCNO)) Then
			Dim SKFSfids As Collection = Nothing
			SKFSfids = Nothing
			SKFSfids = fnofids(CStr(SKFSClass.SKFSCNO))
			Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If SKFSfids IsNot Nothing Then
				Fno = GetRealCNO(PID, SKFSClass.SKFSCNO)
				For index = 1 To SKFSfids.Count
					If GetSameObj(Fno, SKFSfids(index)) Then
						CadObj.DeleteObject(Fno, SKFSfids(index))
						CadObj.DeleteObject(Fno + 1, SKFSfids(index))
					End If
				Next
			End If
		End If
		If fnofids.Contains(CStr(CBFSClass.CBFSCNO)) Then
			Dim CBFSfids As Collection = Nothing
			CBFSfids = Nothing
			CBFSfids = fnofids(CStr(CBFSClass.CBFSCNO))
			Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If CBFSfids IsNot Nothing Then
				Fno = GetRealCNO(PID, CBFSClass.CBFSCNO)
				For index = 1 To CBFSfids.Count
					If GetSameObj(Fno, CBFSfids(index)) Then
						CadObj.DeleteObject(Fno, CBFSfids(index))
						CadObj.DeleteObject(Fno + 1, CBFSfids(index))
					End If
				Next
			End If
		End If
		If fnofids.Contains(CStr(DBFSClass.DBFSCNO)) Then
			Dim DBFSfids As Collection = Nothing
			DBFSfids = Nothing
			DBFSfids = fnofids(CStr(DBFSClass.DBFSCNO))
			Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If DBFSfids IsNot Nothing Then
				Fno = GetRealCNO(PID, DBFSClass.DBFSCNO)
				For index = 1 To DBFSfids.Count
					If GetSameObj(Fno, DBFSfids(index)) Then
						CadObj.DeleteObject(Fno, DBFSfids(index))
						CadObj.DeleteObject(Fno + 1, DBFSfids(index))
					End If
				Next
			End If
		End If
		If fnofids.Contains(CStr(JZMJClass.JZMJCNO)) Then
			Dim JZMJfids As Collection = Nothing
			JZMJfids = Nothing
			JZMJfids = fnofids(CStr(JZMJClass.JZMJCNO))
			Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If JZMJfids IsNot Nothing Then
				Fno = GetRealCNO(PID, JZMJClass.JZMJCNO)
				For index = 1 To JZMJfids.Count
					If GetSameObj(Fno, JZMJfids(index)) Then
						CadObj.DeleteObject(Fno, JZMJfids(index))
						CadObj.DeleteObject(Fno + 1, JZMJfids(index))
					End If
				Next
			End If
		End If
		If fnofids.Contains(CStr(WQJSJClass.JSJCNO)) Then
			Dim JSJfids As Collection = Nothing
			JSJfids = Nothing
			JSJfids = fnofids(CStr(WQJSJClass.JSJCNO))
			Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If JSJfids IsNot Nothing Then
				Fno = GetRealCNO(PID, WQJSJClass.JSJCNO)
				For index = 1 To JSJfids.Count
					If GetSameObj(Fno, JSJfids(index)) Then
						CadObj.DeleteObject(Fno, JSJfids(index))
						CadObj.DeleteObject(Fno + 1, JSJfids(index))
					End If
				Next
			End If
		End If
		' The last family checked, with two layers per object like most of the category 3 families
		' above.
		If fnofids.Contains(CStr(PZCDClass.PZCDCNO)) Then
			Dim PZCDfids As Collection = Nothing
			PZCDfids = Nothing
			PZCDfids = fnofids(CStr(PZCDClass.PZCDCNO))
			Dim PID As Integer = PaperClass.GetPaperId(3, PaperClass.Getlayerfrom(CadObj.CurPaper))
			Dim Fno As Integer = 0
			Dim index As Integer
			Fno = 0
			If PZCDfids IsNot Nothing Then
				Fno = GetRealCNO(PID, PZCDClass.PZCDCNO)
				For index = 1 To PZCDfids.Count
					If GetSameObj(Fno, PZCDfids(index)) Then
						CadObj.DeleteObject(Fno, PZCDfids(index))
						CadObj.DeleteObject(Fno + 1, PZCDfids(index))
					End If
				Next
			End If
		End If
	End Sub

	''' <summary>
	''' Returns True only when another object on the same layer overlaps this one's bounding box and
	''' LayerObjectClass.IsSameGraphy judges it the same graphic. A missing object or an empty
	''' search gives False.
	''' </summary>
	Public Function GetSameObj(ByVal fno As Integer, ByVal fid As Integer) As Boolean
		Dim Obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
		If Obj Is Nothing Then
			Return False
		End If
		Dim Mbr As New MBRVar
		Call LayerObjectClass.GetMbrValue(Obj, Mbr)
		Dim secoj As GraphicsBlock
		Dim walfid() As Integer
		Dim j As Integer
		Dim wallfno As Integer = fno
		walfid = Nothing
		' The search covers the object's own layer over its bounding rectangle, so only
		' overlapping candidates are compared.
		Call CadObj.GetLayerObj(wallfno, Mbr.XMin, Mbr.YMin, Mbr.XMax, Mbr.YMax, walfid, True)
		If walfid Is Nothing Then
			Return False
		End If
		secoj = Nothing
		For j = 0 To walfid.Length - 1
			' The object itself is inside its own rectangle, so it is skipped, or every object
			' would match itself.
			If walfid(j) <> fid Then
				secoj = CadObj.GetObjValue(wallfno, walfid(j))
				If secoj Is Nothing Then
					Continue For
				End If
				If LayerObjectClass.IsSameGraphy(secoj, Obj) = False Then
					Continue For
				End If
				Return True
			End If
		Next
		Return False
	End Function

	''' <summary>
	''' Returns True when at least one object on the matching wall layer, found inside this object's
	''' bounding rectangle, passes WallContainDoor. A missing object or no candidates gives False.
	''' </summary>
	Public Function GetWallfid(ByVal fno As Integer, ByVal fid As Integer) As Boolean
		Dim Obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
		If Obj Is Nothing Then
			Return False
		End If
		Dim Mbr As New MBRVar
		Call LayerObjectClass.GetMbrValue(Obj, Mbr)
		Dim walfid() As Integer
		' Swalefno maps the component's layer to the wall layer that goes with it, using
		' WallClass.QCNO as the wall family base.
		Dim wallfno As Integer = LayerObjectClass.Swalefno(fno, WallClass.QCNO)
		Dim walObj As GraphicsBlock
		Dim j As Integer
		walfid = Nothing
		Call CadObj.GetLayerObj(wallfno, Mbr.XMin, Mbr.YMin, Mbr.XMax, Mbr.YMax, walfid, True)
		If walfid Is Nothing Then
			Return False
		End If
		walObj = Nothing
		' Candidates that cannot be loaded or do not host the object are skipped, and the first
		' wall that hosts it ends the search.
		For j = 0 To walfid.Length - 1
			walObj = CadObj.GetObjValue(wallfno, walfid(j))
			If walObj Is Nothing Then
				Continue For
			End If
			If WallContainDoor(walObj, Obj) = False Then
				Continue For
			End If
			Return True
		Next
		Return False
	End Function
	''' <summary>
	''' Tests whether the wall geometry srcObj hosts the component destObj. Only two polylines or
	''' two arcs can match, and any other mix returns False.
	''' </summary>
	Private Function WallContainDoor(ByVal srcObj As GraphicsBlock, ByVal destObj As GraphicsBlock) As Boolean
		If TypeOf srcObj Is CadLib.PolyLineBlock AndAlso TypeOf destObj Is CadLib.PolyLineBlock Then
			' Only the first segment of each polyline (points 0 to 1) is compared. The segments
			' must be parallel before IsLineAtLine decides whether one lies on the other.
			If ComponentMath.IsParallel(DirectCast(srcObj, CadLib.PolyLineBlock).ps(0), DirectCast(srcObj, CadLib.PolyLineBlock).ps(1), DirectCast(destObj, CadLib.PolyLineBlock).ps(0), DirectCast(destObj, CadLib.PolyLineBlock).ps(1)) Then
				'墙有此门
				If ComponentMath.IsLineAtLine(DirectCast(srcObj, CadLib.PolyLineBlock).ps(0), DirectCast(srcObj, CadLib.PolyLineBlock).ps(1), DirectCast(destObj, CadLib.PolyLineBlock).ps(0), DirectCast(destObj, CadLib.PolyLineBlock).ps(1)) Then
					Return True
				Else
					Return False
				End If
			Else
				' If the first segments are not parallel, a three-point component gets one more
				' try with its second segment, taken from point 2 back to point 1. Any other point
				' count fails.
				If DirectCast(destObj, CadLib.PolyLineBlock).ps.Length = 3 Then
					If ComponentMath.IsParallel(DirectCast(srcObj, CadLib.PolyLineBlock).ps(0), DirectCast(srcObj, CadLib.PolyLineBlock).ps(1), DirectCast(destObj, CadLib.PolyLineBlock).ps(2), DirectCast(destObj, CadLib.PolyLineBlock).ps(1)) Then
						'墙有此门
						If ComponentMath.IsLineAtLine(DirectCast(srcObj, CadLib.PolyLineBlock).ps(0), DirectCast(srcObj, CadLib.PolyLineBlock).ps(1), DirectCast(destObj, CadLib.PolyLineBlock).ps(2), DirectCast(destObj, CadLib.PolyLineBlock).ps(1)) Then
							Return True
						Else
							Return False
						End If
					Else
						Return False
					End If
				Else
					Return False
				End If
			End If
		Else
			' For arcs, the centre and radius come from each arc's bounding rectangle through
			' ComponentMath, not from stored arc fields.
			If TypeOf srcObj Is CadLib.ArcBlock AndAlso TypeOf destObj Is CadLib.ArcBlock Then
				Dim SPt As PointDouble = ComponentMath.GetOriginPtByMbr(srcObj.DblMbr)
				Dim EPt As PointDouble = ComponentMath.GetOriginPtByMbr(destObj.DblMbr)
				Dim SR As Double = ComponentMath.GetRadiusByMbr(srcObj.DblMbr)
				Dim ER As Double = ComponentMath.GetRadiusByMbr(destObj.DblMbr)
				Dim SA, EA As Double
				Dim SM, EM As Double
				' Angles are mirrored as 360 minus the opposite end, so an arc from 30 to 120
				' becomes 240 to 330 before IsArcAtArc compares the two spans.
				SA = 360 - DirectCast(srcObj, CadLib.ArcBlock).EndAng
				EA = 360 - DirectCast(srcObj, CadLib.ArcBlock).StartAng
				SM = 360 - DirectCast(destObj, CadLib.ArcBlock).EndAng
				EM = 360 - DirectCast(destObj, CadLib.ArcBlock).StartAng
				If ComponentMath.IsArcAtArc(SPt, SR, SA, EA, EPt, ER, SM, EM) Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End If
	End Function
	''' <summary>
	''' Resets the tool, cursor and tracked points, clears the selection, and repaints. The step tip
	''' asks the user to choose the components to tidy.
	''' </summary>
	Private Sub SetInitState()
		CadObj.SetTool(0, Nothing, True)
		CadObj.SetCursor(CursorType.csCur_Normal)
		CadObj.SetTipInfo(TipType.ttstep, "请选择要整理的构件", "")
		CadObj.Repaint(1)
		CadObj.ResetTracePS()
		CadObj.ClearSelected(True)
	End Sub
	''' <summary>
	''' Builds fnofids as a Collection of Collections: one inner list of ids per component family,
	''' keyed by CStr of that family's base layer number. fnofids stays Nothing on null input or
	''' when filtering keeps nothing.
	''' </summary>
	Public Sub Classfnofids(ByVal Selectfnos() As Integer, ByVal fids() As Integer,
									  ByRef fnofids As Collection)

		If Selectfnos Is Nothing Then
			Return
		End If
		If fids Is Nothing Then
			Return
		End If
		'过滤掉不是构件的fids
		Dim cfnos() As Integer = Nothing
		Dim cfids() As Integer = Nothing
		' Filterfnofids writes into cfids and cfnos. The loop walks cfnos by index and reads cfids
		' at the same index, so the two arrays must have equal length.
		Filterfnofids(Selectfnos, fids, cfids, cfnos)
		If cfnos Is Nothing Then
			Return
		End If

		Dim index As Integer
		Dim fno, fid As Integer
		' Once created, fnofids stays empty if every item is skipped, so callers find no keys and
		' delete nothing.
		fnofids = New Collection
		' These five variables are only working handles, reused across families. Each is
		' reassigned to the right group before Add.
		Dim fids1, fids2, fids3, fids4, fids5 As Collection
		For index = 0 To cfnos.Length - 1
			' The layer number comes from LayerObjectClass.GetFNO applied to the cfids entry, and
			' the id stored is the cfnos entry at the same index.
			fno = LayerObjectClass.GetFNO(cfids(index))
			fid = cfnos(index)
			Select Case fno
				' Variant layers of one family fold into a single group. For example, items on
				' WallClass.QCNO1 and WallClass.QCNO both land in the list keyed
				' CStr(WallClass.QCNO).
				Case BaseClass.TJCNO, BaseClass.TJCNO1, BaseClass.TJCNO2, BaseClass.TJFCNO
					If fnofids.Contains(CStr(BaseClass.TJCNO)) Then
						fids1 = fnofids(CStr(BaseClass.TJCNO))
					Else
						fids1 = New Collection
						fnofids.Add(fids1, CStr(BaseClass.TJCNO))
					End If
					' Inner lists have no keys, so a repeated id is added again rather than
					' rejected.
					fids1.Add(fid)
				Case LayMTJClass.MTCNO, LayMTJClass.MTFCNO
					If fnofids.Contains(CStr(LayMTJClass.MTCNO)) Then
						fids2 = fnofids(CStr(LayMTJClass.MTCNO))
					Else
						fids2 = New Collection
						fnofids.Add(fids2, CStr(LayMTJClass.MTCNO))
					End If
					fids2.Add(fid)
				Case DJCTClass.CTCNO, DJCTClass.CTFCNO
					If fnofids.Contains(CStr(DJCTClass.CTCNO)) Then
						fids2 = fnofids(CStr(DJCTClass.CTCNO))
					Else
						fids2 = New Collection
						fnofids.Add(fids2, CStr(DJCTClass.CTCNO))
					End If
					fids2.Add(fid)
				Case DrawJCLClass.JCLCNO, DrawJCLClass.JCLCNO1,
					  DrawJCLClass.JCLFCNO
					If fnofids.Contains(CStr(DrawJCLClass.JCLCNO)) Then
						fids3 = fnofids(CStr(DrawJCLClass.JCLCNO))
					Else
						fids3 = New Collection
						fnofids.Add(fids3, CStr(DrawJCLClass.JCLCNO))
					End If
					fids3.Add(fid)

				Case WallClass.QCNO, WallClass.QCNO1, WallClass.QCNO2,
					  WallClass.QFCNO
					If fnofids.Contains(CStr(WallClass.QCNO)) Then
						fids4 = fnofids(CStr(WallClass.QCNO))
					Else
						fids4 = New Collection
						fnofids.Add(fids4, CStr(WallClass.QCNO))
					End If
					fids4.Add(fid)

				Case DoorClass.MCNO, DoorClass.MCNO1,
					  DoorClass.MFCNO
					If fnofids.Contains(CStr(DoorClass.MCNO)) Then
						fids5 = fnofids(CStr(DoorClass.MCNO))
					Else
						fids5 = New Collection
						fnofids.Add(fids5, CStr(DoorClass.MCNO))
					End If
					fids5.Add(fid)
				Case PoleClass.ZCNO, PoleClass.ZFCNO
					If fnofids.Contains(CStr(PoleClass.ZCNO)) Then
						fids2 = fnofids(CStr(PoleClass.ZCNO))
					Else
						fids2 = New Collection
						fnofids.Add(fids2, CStr(PoleClass.ZCNO))
					End If
					fids2.Add(fid)
				' Girders are grouped under GirderClass.LCNO, and CollationSameGraphy looks up
				' GirderClass.LCNO1.
				Case GirderClass.LCNO, GirderClass.LCNO1, GirderClass.LFCNO
					If fnofids.Contains(CStr(GirderClass.LCNO)) Then
						fids3 = fnofids(CStr(GirderClass.LCNO))
					Else
						fids3 = New Collection
						fnofids.Add(fids3, CStr(GirderClass.LCNO))
					End If
					fids3.Add(fid)
				Case QFGGirderClass.QFGLCNO, QFGGirderClass.QFGLCNO1, QFGGirderClass.QFGLFCNO
					If fnofids.Contains(CStr(QFGGirderClass.QFGLCNO)) Then
						fids3 = fnofids(CStr(QFGGirderClass.QFGLCNO))
					Else
						fids3 = New Collection
						fnofids.Add(fids3, CStr(QFGGirderClass.QFGLCNO))
					End If
					fids3.Add(fid)
				Case BoardClass.PBCNO, BoardClass.PBFCNO
					If fnofids.Contains(CStr(BoardClass.PBCNO)) Then
						fids4 = fnofids(CStr(BoardClass.PBCNO))
					Else
						fids4 = New Collection
						fnofids.Add(fids4, CStr(BoardClass.PBCNO))
					End If
					fids4.Add(fid)
				' BDCNO items are never grouped, so neither tidy pass can delete them.
				Case BoardWDClass.BDCNO
					Continue For
				Case DecorateClass.ZSCNO, DecorateClass.ZSFCNO, DecorateClass.ZSLABCNO
					If fnofids.Contains(CStr(DecorateClass.ZSCNO)) Then
						fids3 = fnofids(CStr(DecorateClass.ZSCNO))
					Else
						fids3 = New Collection
						fnofids.Add(fids3, CStr(DecorateClass.ZSCNO))
					End If
					fids3.Add(fid)
				Case WQJSJClass.JSJCNO, WQJSJClass.JSJFCNO
					If fnofids.Contains(CStr(WQJSJClass.JSJCNO)) Then
						fids4 = fnofids(CStr(WQJSJClass.JSJCNO))
					Else
						fids4 = New Collection
						fnofids.Add(fids4, CStr(WQJSJClass.JSJCNO))
					End If
					fids4.Add(fid)
				Case JZMJClass.JZMJCNO, JZMJClass.JZMJFCNO
					If fnofids.Contains(CStr(JZMJClass.JZMJCNO)) Then
						fids4 = fnofids(CStr(JZMJClass.JZMJCNO))
					Else
						fids4 = New Collection
						fnofids.Add(fids4, CStr(JZMJClass.JZMJCNO))
					End If
					fids4.Add(fid)
				Case PZCDClass.PZCDCNO, PZCDClass.PZCDFCNO
					If fnofids.Contains(CStr(PZCDClass.PZCDCNO)) Then
						fids4 = fnofids(CStr(PZCDClass.PZCDCNO))
					Else
						fids4 = New Collection
						fnofids.Add(fids4, CStr(PZCDClass.PZCDCNO))
					End If
					fids4.Add(fid)
				' Assistant and size layers are left out of every group.
				Case AssistanCPTClass.ACNO, SizeLenClass.SizeFno, SizeLenClass.sizeFFno
					Continue For
				Case Else
					' Any unlisted layer is skipped, and grouping goes on with the items
					' after it.
					Continue For
			End Select
		Next
		' After grouping, the status bar says Ctrl deselects and S selects components with the
		' same name.
		CadObj.SetStatusTip("加ctrl进行反向取消,按S则选择同名构件")
	End Sub

End Class
