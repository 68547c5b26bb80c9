' Builds insulation layers along the faces of closed wall regions on the current paper. Init
' checks that a component row exists, prepares the insulation layer and shows CreateBaoWenDlg. It
' then runs CreateOutWallDeco under a progress bar. CreateOutWallDeco splits the wall layer's
' largest closed areas into segments and passes them to CreateWallBW, which classifies each wall
' as concrete or brick, finds the matching wall line and skips lines that already carry
' insulation. LayOutWall then adds the insulation graphic, its label lines and its text. The
' dialog's shared TQId and ZQId choose the insulation type for each wall class, and a value of
' zero skips that class.
Imports CadLib
Imports Func

Public Class CreateBWClass
    Inherits BaoWenClass


    Public Sub New()

    End Sub

    ''' <summary>
    ''' Precondition: IsCurRow must be true. If it is not, or if the dialog is cancelled, the
    ''' command resets through KeyPress(0) and draws nothing.
    ''' </summary>
    Public Overrides Sub Init()
        If Not IsCurRow() Then
            MsgBox("请先添加构件")
            Me.KeyPress(0)
            Exit Sub
        End If
        InitLayer("墙体保温")
        SetBaoWenVisible()

        ' The dialog gets the current paper, and its shared TQId and ZQId are read later in
        ' CreateWallBW.
        Dim dlg As New CreateBaoWenDlg
        dlg.paperid = CadObj.CurPaper
        If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
            ' On cancel, every layer in CNOArry is made visible again before the state is reset.
            LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)
            Me.KeyPress(0)
            Exit Sub
        End If
        Dim bar As New MarqueeProgressClass
        bar.StartProgress("正在生成保温层...")
        ' Finally ends the progress bar even if generation throws, so it cannot stay on screen.
        Try
            CreateOutWallDeco()
        Finally
            bar.EndProgress()
        End Try
        bar.EndProgress()
        SetCurFloorLayerVisible()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

    End Sub
    ''' <summary>
    ''' Right click sends key code 27 (Escape), which ends the command through KeyPress.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Me.KeyPress(27)
    End Sub
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub
    ''' <summary>
    ''' Every key resets the state, including the code 0 that Init sends on its early exits.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub


    ''' <summary>
    ''' CPts and CObjs are parallel arrays, one entry per closed area found on the wall layer. With
    ''' no area, the selection is cleared and NewStep is never called, so no empty undo step is
    ''' created. Otherwise a single step covers every area processed.
    ''' </summary>
    Private Sub CreateOutWallDeco()
        Dim close As New CloseClass
        Dim CPts() As Collection = Nothing
        Dim CObjs() As Collection = Nothing
        close.CalParam(CadObj, GetRealCNO(WallClass.QCNO))
        close.GetMaxCloseArea(CadObj, CPts, CObjs)
        If CPts Is Nothing OrElse CPts.Length = 0 Then
            CadObj.ClearSelected(True)
            Exit Sub
        End If
        CadObj.NewStep()
        For i As Integer = 0 To CPts.Length - 1
            Dim sobjs As Collection = Nothing
            close.TransformIntOutClose(CadObj, CPts(i), CObjs(i), sobjs, False)
            CreateWallBW(CObjs(i), sobjs)
        Next
        close = Nothing
    End Sub

    ''' <summary>
    ''' objs is a 1-based Collection of CloseInfo. Example: a segment whose wall class is 砌体外墙 maps
    ''' to the brick wall type and uses ZQId; if ZQId is 0, the segment is skipped. Walls mapped to
    ''' 栏板 or to an empty type get no insulation.
    ''' </summary>
    Private Sub CreateWallBW(Closept As Collection, objs As Collection)
        If Closept Is Nothing Then Exit Sub
        Dim Clsobj As GraphicsBlock = Nothing
        For i As Integer = 1 To objs.Count
            Dim closeinfo As CloseInfo = objs.Item(i)
            Dim clen As Double = closeinfo.Obj.CalcLen()
            ' Segments shorter than 1 unit are treated as degenerate and ignored.
            If clen < 1 Then Continue For
            Dim intobj As GraphicsBlock = Nothing
            If Not GetIntObjByOutBW(closeinfo.fno, closeinfo.fid, closeinfo.Obj, intobj) Then
                Continue For
            End If
            Dim walltype As String = ""
            ' A fid of -1 has no wall record, so the segment is treated as a concrete wall.
            If closeinfo.fid = -1 Then
                walltype = "砼墙"
            Else
                walltype = GetWallType(closeinfo.fno, closeinfo.fid)
            End If
            ' Lines already covered by interior insulation are skipped, so running the command
            ' again does not duplicate layers.
            If IsLineCoincide(intobj) Then
                Continue For
            End If
            Dim Wid As Integer
            If walltype = "砼墙" Then
                If CreateBaoWenDlg.TQId = 0 Then Continue For
                Wid = GetWallId(CreateBaoWenDlg.TQId)
                LayOutWall(closeinfo.fno, closeinfo.fid, intobj, Wid)
            ElseIf walltype = "砖墙" Then
                If CreateBaoWenDlg.ZQId = 0 Then Continue For
                Wid = GetWallId(CreateBaoWenDlg.ZQId)
                LayOutWall(closeinfo.fno, closeinfo.fid, intobj, Wid)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same flow as CreateWallBW, except the insulation is laid on the closed segment itself
    ''' instead of on the matching wall line.
    ''' </summary>
    Private Sub CreateOutWall1(Closept As Collection, objs As Collection)
        If Closept Is Nothing Then Exit Sub
        Dim Clsobj As GraphicsBlock = Nothing
        For i As Integer = 1 To objs.Count
            Dim closeinfo As CloseInfo = objs.Item(i)
            Dim clen As Double = closeinfo.Obj.CalcLen()
            If clen < 1 Then Continue For
            Dim intobj As GraphicsBlock = closeinfo.Obj
            Dim walltype As String = ""
            If closeinfo.fid = -1 Then
                walltype = "砼墙"
            Else
                walltype = GetWallType(closeinfo.fno, closeinfo.fid)
            End If
            If IsLineCoincide(intobj) Then
                Continue For
            End If
            Dim Wid As Integer
            If walltype = "砼墙" Then
                If CreateBaoWenDlg.TQId = 0 Then Continue For
                Wid = GetWallId(CreateBaoWenDlg.TQId)
                LayOutWall(closeinfo.fno, closeinfo.fid, intobj, Wid)
            ElseIf walltype = "砖墙" Then
                If CreateBaoWenDlg.ZQId = 0 Then Continue For
                Wid = GetWallId(CreateBaoWenDlg.ZQId)
                LayOutWall(closeinfo.fno, closeinfo.fid, intobj, Wid)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Needs a non-Nothing segment and a record with a positive type at fno/fid. If the QCNO1
    ''' object with the same fid overlaps the segment, the QCNO2 object is returned, and the reverse
    ''' also holds. False means neither side overlaps.
    ''' </summary>
    Private Function GetIntObjByOutBW(fno As Integer, fid As Integer, obj As GraphicsBlock, ByRef intObj As GraphicsBlock) As Boolean
        Dim rec As New GraphyRec
        CadObj.GetObjValue(fno, fid, rec)
        If obj Is Nothing Then Return False
        If rec.type <= 0 Then Return False
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(obj, mbr)
        Dim rec1 As New GraphyRec
        Dim inter As GraphicsBlock = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO1), fid, rec1)
        If inter IsNot Nothing Then
            If OverlayClass.IsOverLineGraphy(inter, obj) Then
                intObj = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO2), fid)
                Return True
            Else
                inter = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO2), fid, rec1)
                If inter IsNot Nothing Then
                    If OverlayClass.IsOverLineGraphy(inter, obj) Then
                        intObj = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO1), fid)
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        Else
            inter = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO2), fid, rec1)
            If inter IsNot Nothing Then
                If OverlayClass.IsOverLineGraphy(inter, obj) Then
                    intObj = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO1), fid)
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
    ''' Each call creates a new record with the next fid, a newly appended lay-param status, and a
    ''' caption and pen code taken from the type. The passed graphy is recoloured and then added to
    ''' the insulation layer.
    ''' </summary>
    Sub LayOutWall(Fno As Integer, Fid As Integer, graphy As GraphicsBlock, type As Integer)
        If graphy Is Nothing Then Exit Sub
        Dim Status As Integer = LayParamClass.ApendLayParam()
        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal()
        rec.type = type
        rec.status = Status
        rec.caption = DBOperationClass.GetNameByType(rec.type)
        Dim PenCode As Integer = DBOperationClass.GetLayPenCode(rec.type)
        '添加保温
        If TypeOf graphy Is PolyLineBlock Then
            GetLineWallLabPs(Fid, graphy)
            AddLines(RealBWLabCNO, rec, CadObj, IntWallLabPs, PenCode, 0)
            graphy.PenCode = PenCode
            AddGraphy(graphy, RealBWCNO, rec)
        Else
            GetArcWallLabPs(Fid, graphy)
            AddLines(RealBWLabCNO, rec, CadObj, IntWallLabPs, PenCode, 0)
            graphy.PenCode = PenCode
            AddGraphy(graphy, RealBWCNO, rec)
        End If
        '添加文字
        Dim ptstr(1) As PointDouble
        ptstr(0) = IntWallLabPs(1)
        ptstr(1) = ComponentMath.GetExtendPt(IntWallLabPs(1), IntWallLabPs(2), 400)
        ' The text angle runs from the midpoint of label points 1 and 2 toward point 0. Example:
        ' points (0,0) and (0,100) give the midpoint (0,50).
        Dim ang As Integer = ComponentMath.GetLineAngle(New PointDouble With {.X = (IntWallLabPs(1).X + IntWallLabPs(2).X) / 2, _
                                                                .Y = (IntWallLabPs(1).Y + IntWallLabPs(2).Y) / 2}, _
                                          IntWallLabPs(0))
        AddPosFont(RealBWFCNO, rec, CadObj, ptstr(0), ptstr(1), ang, PenCode)
    End Sub

    ''' <summary>
    ''' The search is limited to the insulation layer inside the graphy's bounding box. Only objects
    ''' whose pen code equals a concrete or brick interior insulation code, or that code plus one,
    ''' count. Null input or no hits returns False.
    ''' </summary>
    Public Function IsLineCoincide(Graphy As GraphicsBlock) As Boolean
        If Graphy Is Nothing Then Return False
        Dim m As New MBRVar
        LayerObjectClass.GetMbrValue(Graphy, m)
        Dim objs() As GraphicsBlock = Nothing
        LayerObjectClass.GetGraphyByMBR(CadObj, m, RealBWCNO, objs)
        If objs IsNot Nothing Then
            Dim wcode As Integer = DBOperationClass.GetLayPenCode("砼墙内保温")
            Dim zcode As Integer = DBOperationClass.GetLayPenCode("砖墙内保温")
            For Each obj As GraphicsBlock In objs
                If (obj.PenCode = wcode) Or (obj.PenCode = wcode + 1) Or (obj.PenCode = zcode) Or (obj.PenCode = zcode + 1) Then
                    If OverlayClass.IsOverLineGraphy(obj, Graphy) Then Return True
                End If
            Next
        Else
            Return False
        End If
        Return False
    End Function


    ''' <summary>
    ''' Type 0 or -1 means no usable record and returns an empty string. Class names that are not
    ''' listed also return an empty string.
    ''' </summary>
    Private Function GetWallType(fno As Integer, fid As Integer) As String
        Dim type As Integer = 0
        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        type = rec.type
        If type = 0 OrElse type = -1 Then Return ""
        Dim subtypename As String = DBOperationClass.GetClassName(type)
        Select Case subtypename
            Case "砼外墙", "砼内墙", "电梯井墙"
                Return "砼墙"
            Case "砌体外墙", "砌体内墙", "间壁墙", "砖基础"
                Return "砖墙"
            Case "栏板"
                Return "栏板"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Converts the dialog's pubid into an instance id for the current paper.
    ''' </summary>
    Private Function GetWallId(pubid As Integer) As Integer
        Return GetInsIdBypubidPaperid(pubid, CadObj.CurPaper)
    End Function
End Class
