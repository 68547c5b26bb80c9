' Generates side-wall waterproofing entities in the CAD drawing, either for every object on the
' DBFSClass layer at once or one by one from edges the user picks on the LayMTJClass layers. Init
' runs first: it checks for a current row, shows CbFSdlg, creates the layers, then branches on the
' shared style field. Style 1 clears the old entities and builds new ones in one pass. Style 2
' arms a selection tool, and LeftClick then adds entities until the user right-clicks or presses a
' key. Each entity is a line or arc on RealCBFSCNO plus a label on RealCBFSFCNO, and both share
' one GraphyRec fid, which is how Delete and CopyObj keep the pair together.
Imports Func
Imports CadLib
Public Class CBFSClass
    Inherits BaseClass
    ''' <summary>
    ''' Logical layer numbers. GetRealCNO turns them into the real layer numbers of the current
    ''' drawing, and CopyObj turns them into the real numbers of a given paper with GetRealFno.
    ''' </summary>
    Public Shared CBFSCNO As Integer = 815
    Public Shared CBFSFCNO As Integer = 816
    ''' <summary>
    ''' Shared mode switch read by Init and LeftClick, and not assigned in this class: 1 generates
    ''' in batch, 2 picks edges one at a time, and any other value makes Init only create the
    ''' layers.
    ''' </summary>
    Public Shared style As Integer = 0

    ''' <summary>
    ''' Resolved once in the constructor and used by every drawing method here, so all output goes
    ''' to the layers that were current when the instance was built.
    ''' </summary>
    Public RealCBFSCNO As Integer
    Public RealCBFSFCNO As Integer
    Public Sub New()
        RealCBFSCNO = GetRealCNO(CBFSCNO)
        RealCBFSFCNO = GetRealCNO(CBFSFCNO)
    End Sub
    ''' <summary>
    ''' The key code is ignored. Every exit path in this class calls KeyPress(0) to reset the tool
    ''' state.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        Call ResetState()
    End Sub

    Public Overrides Sub Init()
        If IsCurRow() = False Then
            MsgBox("请先添加构件")
            KeyPress(0)
            Exit Sub
        End If
        Dim dlg As New CbFSdlg
        If dlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            KeyPress(0)
            Exit Sub
        End If
        ' Both layers are created before the branch so either mode draws into layers that exist.
        ' Style 1 later clears the temporary drawing with DeleteTempDrawing.
        Call InitLayer("侧壁防水")
        Call InitLayer("临时图层")
        If style = 1 Then

            ' If the user cancels the confirmation, the tool exits before any deletion or progress
            ' display.
            If IsContinu() = False Then
                Call KeyPress(0)
                Exit Sub
            End If
            Dim mProgress As New MarqueeProgressClass
            mProgress.StartProgress("正在生成侧壁防水...")
            ' The Finally block ends the marquee progress even if CreateCBFS throws.
            Try
                If CreateCBFS() = False Then
                    mProgress.EndProgress()
                    MsgBox("找不到底板防水")
                End If

            Finally
                mProgress.EndProgress()
            End Try
            Call DeleteTempDrawing()
            CadObj.Repaint(1)
            KeyPress(0)
        ElseIf style = 2 Then
            ' Style 2 does not reset the tool here. It stays active with the selection tool armed
            ' and waits for LeftClick.
            Call SetInitState()
            CadObj.Repaint(1)
        End If
    End Sub


    ''' <summary>
    ''' Returns True only after the user confirms. It then deletes every object on RealCBFSCNO, and
    ''' through Delete the same fids on the next layer up. The Nothing check covers a layer with no
    ''' objects.
    ''' </summary>
    Private Function IsContinu() As Boolean
        If MsgBox("将删除原有侧壁防水是否继续", vbOKCancel, "是否删除侧壁防水") = MsgBoxResult.Ok Then
            Dim Fids() As Integer = Nothing

            Call CadObj.GetAllObjs(RealCBFSCNO, Fids)
            If Fids IsNot Nothing Then
                For i As Integer = 0 To Fids.Length - 1
                    Call Delete(RealCBFSCNO, Fids(i))
                Next
            End If
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)
    End Sub

    ''' <summary>
    ''' Works only in style 2 and uses only the first selected object. GetPartObj narrows the pick
    ''' to the piece under the trace point. If that fails, the handler exits without re-arming, and
    ''' the current selection state stays as it is.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If style = 2 Then
            CadObj.GetSelectedObj()
            If Not CadObj.SelectFid Is Nothing AndAlso CadObj.SelectFid.Length > 0 Then
                Dim selobj, partObj As GraphicsBlock
                selobj = Nothing
                selobj = CadObj.GetObjValue(CadObj.SelectFno(0), CadObj.SelectFid(0))
                partObj = Nothing
                If GetPartObj(CadObj.SelectFno(0), CadObj.SelectFid(0), CadObj.TraceReal(0), partObj) = False Then Exit Sub
                ' A new step is opened before ApendCBFS so the added entity starts after this step
                ' mark.
                CadObj.NewStep()

                Call ApendCBFS(partObj, GetCurType)
            End If
            ' The selection is re-armed after each click, so the user can keep adding edges until
            ' a right-click or key press.
            Call SetInitState()
            CadObj.Repaint(1)
        End If

    End Sub
    ''' <summary>
    ''' Removes the object with this fid from fno and from fno + 1. Callers pass the line layer, so
    ''' the label drawn with the same fid on the next layer is removed with it.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
    End Function
    Public Overrides Sub Leave()
        Call ClearState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Makes one entity per pair of consecutive points, each with its own fid and layer parameter.
    ''' For example, 4 points give 3 segments. With fewer than 2 points the loop does not run and
    ''' nothing is drawn.
    ''' </summary>
    Public Sub CreateLineMTJFS(ByVal Ps() As PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        If Ps Is Nothing Then Exit Sub
        Dim Param As Integer
        Dim Ports() As PointDouble
        Dim Gr As GraphyRec
        Dim PenStyle As Integer
        For j As Integer = 0 To Ps.Length - 2
            ReDim Ports(1)
            Ports(0) = Ps(j)
            Ports(1) = Ps(j + 1)
            Param = Func.LayParamClass.ApendLayParam()
            Gr = New GraphyRec
            Gr.type = type
            Gr.fid = ProjFid.NextVal()
            Gr.status = Param
            Gr.caption = GetNameByType(Gr.type)
            PenStyle = GetLayPenCode(Gr.type)
            Call AddLines(RealCBFSCNO, Gr, CadObj, Ports, PenStyle, 0)

            Call AddFont(RealCBFSFCNO, Gr, CadObj, Ports(0), Ports(1), PenStyle)

        Next
    End Sub
    ''' <summary>
    ''' unionObj.data is a 1-based Collection. Only PolyLineBlock members produce an entity, drawn
    ''' as one straight segment from the member's begin point to its end point. Other member types
    ''' are skipped.
    ''' </summary>
    Public Sub CreateUnionMTJFS(ByVal unionObj As UnionBlock, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        If unionObj Is Nothing Then Exit Sub
        Dim Param As Integer
        Dim Ports() As PointDouble = Nothing
        Call LayerObjectClass.UnionTransOrderPs(unionObj, Ports)
        Dim Gr As GraphyRec
        Dim PenStyle As Integer
        For j As Integer = 1 To unionObj.data.Count
            Dim obj As GraphicsBlock = unionObj.data(j)
            If TypeOf obj Is PolyLineBlock Then
                Dim Ps(1) As PointDouble

                obj.GetBegEndPoint(Ps(0), Ps(1))
                Param = Func.LayParamClass.ApendLayParam()
                Gr = New GraphyRec
                Gr.type = type
                Gr.fid = ProjFid.NextVal()
                Gr.status = Param
                Gr.caption = GetNameByType(Gr.type)
                PenStyle = GetLayPenCode(Gr.type)
                Call AddLines(RealCBFSCNO, Gr, CadObj, Ps, PenStyle, 0)

                Call AddFont(RealCBFSFCNO, Gr, CadObj, Ps(0), Ps(1), PenStyle)

            End If

        Next
    End Sub
    ''' <summary>
    ''' Clears the target paper's layers for the pen code of comptype, then recreates the layer.
    ''' CopyCom fills two parallel arrays: Types(i) is a source type, and TypeNos(i) is the type to
    ''' give its copies. Each source line on ycno and its label on ycno + 1 are appended to mcno and
    ''' mcno + 1 under one new fid, so the pair stays linked. The CadObj parameter hides the field
    ''' of the same name.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim CTNo() As Integer = New Integer() {CadObj.GetRealFno(mPaperId, CBFSCNO), CadObj.GetRealFno(mPaperId, CBFSFCNO)}
        Dim penCode As Integer = GetLayPenCode(comptype)
        Call LayerObjectClass.ClearLayer(CTNo, penCode, CadObj)
        Call InitLayer("侧壁防水", mPaperId)
        Dim Types(), TypeNos() As Integer
        Types = Nothing
        TypeNos = Nothing
        CopyCom(yPaperId, mPaperId, comptype, Types, TypeNos)
        Dim ycno As Integer = 0
        Dim mcno As Integer = 0
        ycno = CadObj.GetRealFno(yPaperId, CBFSCNO)
        mcno = CadObj.GetRealFno(mPaperId, CBFSCNO)
        If Types Is Nothing Then Exit Sub
        For i As Integer = 0 To Types.Length - 1
            Dim Fids() As Integer = Nothing
            Call LayerObjectClass.GetFidsByType(ycno, CadObj, Types(i), Fids)
            If Fids Is Nothing OrElse Fids.Length = 0 Then Continue For
            Dim Type As Integer = TypeNos(i)
            Dim gr As New GraphyRec
            gr.caption = GetNameByType(Type)
            gr.type = Type
            For j As Integer = 0 To Fids.Length - 1
                Dim fid As Integer = Fids(j)
                Dim newfid As Integer = ProjFid.NextVal
                Dim param As Integer = Func.LayParamClass.EditLayParam(CadObj, ycno, fid, 0, 0)
                ' gr is reused for every copy. Only fid and status change inside this loop, while
                ' type and caption are set once per source type.
                gr.fid = newfid
                gr.status = param
                Dim obj As GraphicsBlock = CadObj.GetObjValue(ycno, fid)
                CadObj.AppendObject(mcno, obj, gr)
                obj = CadObj.GetObjValue(ycno + 1, fid)
                CadObj.AppendObject(mcno + 1, obj, gr)

            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns False only when the DBFSClass layer has no objects. Objects that are neither
    ''' PolyLineBlock nor UnionBlock are skipped. One GraphyRec is reused for all entities: its
    ''' type, caption and pen come from GetCurType once per run, and its fid and status are renewed
    ''' for each entity.
    ''' </summary>
    Private Function CreateCBFS() As Boolean

        Dim Fids() As Integer = Nothing
        Dim cno As Integer = GetRealCNO(DBFSClass.DBFSCNO)
        CadObj.GetAllObjs(cno, Fids)
        If Fids Is Nothing OrElse Fids.Length = 0 Then Return False
        Dim Param As Integer
        Dim gr As New GraphyRec
        gr.type = GetCurType()
        gr.caption = GetNameByType(gr.type)
        Dim PenStyle As Integer = GetLayPenCode(gr.type)
        For i As Integer = 0 To Fids.Length - 1

            Dim obj As GraphicsBlock = CadObj.GetObjValue(cno, Fids(i))
            If obj Is Nothing Then Continue For
            If TypeOf obj Is PolyLineBlock Then
                ' Each segment becomes its own entity, with its label passed the value 200. The
                ' closing segment from the last point back to the first is added after the loop.
                ' For example, a 4-point polyline gives 0-1, 1-2 and 2-3, then 3-0, which is four
                ' entities.
                For j As Integer = 0 To DirectCast(obj, PolyLineBlock).ps.Length - 2
                    Param = Func.LayParamClass.ApendLayParam()
                    gr.fid = ProjFid.NextVal()
                    gr.status = Param
                    AddLine(RealCBFSCNO, gr, DirectCast(obj, PolyLineBlock).ps(j), DirectCast(obj, PolyLineBlock).ps(j + 1), PenStyle)

                    AddLineFont(RealCBFSFCNO, gr, CadObj, DirectCast(obj, PolyLineBlock).ps(j), DirectCast(obj, PolyLineBlock).ps(j + 1), 200, PenStyle)
                Next
                gr.fid = ProjFid.NextVal()
                gr.status = Func.LayParamClass.ApendLayParam()

                AddLine(RealCBFSCNO, gr, DirectCast(obj, PolyLineBlock).ps(DirectCast(obj, PolyLineBlock).ps.Length - 1), DirectCast(obj, PolyLineBlock).ps(0), PenStyle)

                AddLineFont(RealCBFSFCNO, gr, CadObj, DirectCast(obj, PolyLineBlock).ps(DirectCast(obj, PolyLineBlock).ps.Length - 1), DirectCast(obj, PolyLineBlock).ps(0), 200, PenStyle)
            ElseIf TypeOf obj Is UnionBlock Then
                Dim num As Integer = 0
                ' Each union member uses one fid and one layer parameter. Polyline members are
                ' drawn whole, with their label on the first segment. Members that are neither
                ' polyline nor arc draw nothing.
                For Each obj1 As Object In DirectCast(obj, UnionBlock).data
                    num = num + 1
                    Param = Func.LayParamClass.ApendLayParam()
                    gr.fid = ProjFid.NextVal
                    gr.status = Param
                    If TypeOf obj1 Is PolyLineBlock Then
                        Dim polyobj As PolyLineBlock = Nothing
                        polyobj = CType(obj1, PolyLineBlock)
                        Call AddLines(RealCBFSCNO, gr, CadObj, polyobj.ps, PenStyle, 0)
                        Call AddLineFont(RealCBFSFCNO, gr, CadObj, polyobj.ps(0), polyobj.ps(1), 200, PenStyle)
                    ElseIf TypeOf obj1 Is ArcBlock Then
                        Dim arcobj As ArcBlock = CType(obj1, ArcBlock)
                        ' The arc's angles are mirrored and swapped. For example, StartAng 30 and
                        ' EndAng 90 become 270 to 330. The label below uses the same values.
                        Call AddArc(RealCBFSCNO, gr, CadObj, GetOriginPtByMbr(arcobj.DblMbr), GetRadiusByMbr(arcobj.DblMbr), 360 - arcobj.EndAng, 360 - arcobj.StartAng, PenStyle)
                        Dim arcOP As PointDouble = GetOriginPtByMbr(arcobj.DblMbr)
                        Dim arcRadius As Double = GetRadiusByMbr(arcobj.DblMbr)
                        Dim arcStartAngle As Double = 360 - arcobj.EndAng
                        Dim arcEndAngle As Double = 360 - arcobj.StartAng
                        Call AddArcFont(RealCBFSFCNO, gr, CadObj, arcOP, arcRadius, arcStartAngle, arcEndAngle, 200, PenStyle)
                    End If

                Next

            End If

        Next
        Return True
    End Function

    ''' <summary>
    ''' Builds one piece per consecutive pair of UserPoints. Indexing starts at 2 because the
    ''' Collection is 1-based and each piece runs from the previous point. A point with fid -1, or
    ''' one whose object is a polyline, gives a straight line. Any other object is cast to ArcBlock
    ''' and gives an arc of the same centre and radius, with angles from GetBegEndPtAngle. A point
    ''' whose object is missing adds nothing.
    ''' </summary>
    Private Sub ApendCBFS(ByVal midps As Collection, ByVal type As Integer)
        Dim ds As New Collection
        For j As Integer = 2 To midps.Count
            Dim P1 As UserPoint = midps(j)
            If P1.fid = -1 Then
                ds.Add(LineObj(CType(midps(j - 1), UserPoint).Pt, CType(midps(j), UserPoint).Pt))
            Else
                Dim obj As GraphicsBlock = CadObj.GetObjValue(CType(midps(j), UserPoint).fno, CType(midps(j), UserPoint).fid)
                If obj Is Nothing Then Continue For
                If TypeOf obj Is PolyLineBlock Then
                    ds.Add(LineObj(CType(midps(j - 1), UserPoint).Pt, CType(midps(j), UserPoint).Pt))
                Else
                    Dim CenterP As PointDouble = GetOriginPtByMbr(obj.DblMbr)
                    Dim StartAng, EndAng As Double
                    StartAng = 0
                    EndAng = 0
                    Call GetBegEndPtAngle(CType(midps(j - 1), UserPoint).Pt, CType(midps(j), UserPoint).Pt, CType(obj, ArcBlock), StartAng, EndAng)
                    ds.Add(ArcObj(CenterP, GetRadiusByMbr(obj.DblMbr), StartAng, EndAng))
                End If
            End If
        Next
        Dim Param As Integer

        Dim PenStyle As Integer = GetLayPenCode(type)
        Dim gr As New GraphyRec
        gr.type = type
        gr.caption = GetNameByType(gr.type)
        For Each obj As Object In ds
            Param = Func.LayParamClass.ApendLayParam()

            gr.fid = ProjFid.NextVal()

            gr.status = Param

            ' Items from LineObj are expected to be PolyLineBlock. Anything else is cast to
            ' ArcBlock.
            If TypeOf obj Is PolyLineBlock Then
                Dim polyobj As PolyLineBlock = Nothing
                polyobj = CType(obj, PolyLineBlock)
                Call AddLines(RealCBFSCNO, gr, CadObj, polyobj.ps, PenStyle, 0)
                Call AddLineFont(RealCBFSFCNO, gr, CadObj, polyobj.ps(0), polyobj.ps(1), 200, PenStyle)
            Else
                Dim arcobj As ArcBlock = CType(obj, ArcBlock)
                Call AddArc(RealCBFSCNO, gr, CadObj, GetOriginPtByMbr(arcobj.DblMbr), GetRadiusByMbr(arcobj.DblMbr), 360 - arcobj.EndAng, 360 - arcobj.StartAng, PenStyle)
                Dim arcOP As PointDouble = GetOriginPtByMbr(arcobj.DblMbr)
                Dim arcRadius As Double = GetRadiusByMbr(arcobj.DblMbr)
                Dim arcStartAngle As Double = 360 - arcobj.EndAng
                Dim arcEndAngle As Double = 360 - arcobj.StartAng
                Call AddArcFont(RealCBFSFCNO, gr, CadObj, arcOP, arcRadius, arcStartAngle, arcEndAngle, 200, PenStyle)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds exactly one entity for the picked piece. Anything that is not a PolyLineBlock must be
    ''' an ArcBlock, or the CType throws. Arc angles are mirrored here the same way as in
    ''' CreateCBFS.
    ''' </summary>
    Private Sub ApendCBFS(ByVal obj As GraphicsBlock, ByVal type As Integer)
        If obj Is Nothing Then Exit Sub
        Dim Param As Integer
        Dim PenStyle As Integer = GetLayPenCode(type)
        Dim gr As New GraphyRec

        Param = Func.LayParamClass.ApendLayParam()
        gr.fid = ProjFid.NextVal
        gr.status = Param
        gr.type = type
        gr.caption = GetNameByType(gr.type)
        If TypeOf obj Is PolyLineBlock Then
            Dim polyobj As PolyLineBlock = Nothing
            polyobj = CType(obj, PolyLineBlock)
            Call AddLines(RealCBFSCNO, gr, CadObj, polyobj.ps, PenStyle, 0)
            Call AddLineFont(RealCBFSFCNO, gr, CadObj, polyobj.ps(0), polyobj.ps(1), 200, PenStyle)
        Else
            Dim arcobj As ArcBlock = CType(obj, ArcBlock)
            Call AddArc(RealCBFSCNO, gr, CadObj, GetOriginPtByMbr(arcobj.DblMbr), GetRadiusByMbr(arcobj.DblMbr), 360 - arcobj.EndAng, 360 - arcobj.StartAng, PenStyle)
            Dim arcOP As PointDouble = GetOriginPtByMbr(arcobj.DblMbr)
            Dim arcRadius As Double = GetRadiusByMbr(arcobj.DblMbr)
            Dim arcStartAngle As Double = 360 - arcobj.EndAng
            Dim arcEndAngle As Double = 360 - arcobj.StartAng
            Call AddArcFont(RealCBFSFCNO, gr, CadObj, arcOP, arcRadius, arcStartAngle, arcEndAngle, 200, PenStyle)
        End If
    End Sub

#Region "初始化侧壁防水状态"
    '设置侧壁防水的初始状态
    Private Sub SetInitState()
        ' The selection tool is limited to the two LayMTJClass layers, so clicks can only pick
        ' full-foundation edges.
        ReDim CNOArry(1)
        CNOArry(0) = GetRealCNO(LayMTJClass.MTCNO)
        CNOArry(1) = GetRealCNO(LayMTJClass.MTFCNO)
        Call CadObj.SetTool(ToolInfo.SELECT_TOOL, CNOArry, True)
        Call CadObj.SetTipInfo(TipType.STEP_INFO, "请选择满堂基边", "")
        Call CadObj.SetStatusTip("请选择满堂基边")
        CadObj.SetCursor(CursorType.SELECT1_CURSOR)
        Call CadObj.ClearSelected(True)
        Dim ceng As Integer()
        Dim gscrs() As Integer = Nothing
        ' All floor layers of the current paper's papers are hidden first. Then only the
        ' selectable layers and this class's two layers are shown again, so the user sees the
        ' edges and the waterproofing already drawn.
        Call PaperClass.CalPaperIds(g_db, PaperClass.Getlayerfrom(CadObj.CurPaper), gscrs)
        Call LayerVisibleClass.SetfloorLayerUnVisible(g_db, CadObj, gscrs)
        Call LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
        ReDim ceng(1)
        ceng(0) = RealCBFSCNO
        ceng(1) = RealCBFSFCNO
        Call LayerVisibleClass.SetLayerVisible(CadObj, ceng, True)
    End Sub
#End Region

End Class
