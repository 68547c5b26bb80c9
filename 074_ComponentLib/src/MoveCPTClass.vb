' Moves the selected components by a vector, driven by a step machine kept in stepCount. In step
' 0, left clicks add to the selection, and AddSelectfnofids fills fidfnos (layer lists keyed by
' fid) and keys. A right click with a selection moves to step 1 and turns on the MouseMove
' preview. The step-1 click leads to step 2, where a left click takes base and target from
' CadObj.TraceReal, or TextEnter takes a typed distance along that direction. Each move copies
' every fid through AreaCopyClass.AreaCopy, deletes the original with DeleteObj and ends in
' SetInitState.
Imports Func

Public Class MoveCPTClass
    Inherits BaseComponet

   
    ''' <summary>
    ''' Base and target points of the last left-click move; MouseMove passes them to DrawArea.
    ''' </summary>
    Dim bPt As CadLib.PointDouble = New CadLib.PointDouble
    Dim gPt As CadLib.PointDouble = New CadLib.PointDouble
    ''' <summary>
    ''' 0 while selecting, 1 after the right click that asks for the base point, 2 while waiting for
    ''' the target point or a typed distance.
    ''' </summary>
    Dim stepCount As Integer = 0
    ''' <summary>
    ''' Maps each selected fid, as a string key, to the layer numbers that fid spans. The first
    ''' entry is the layer used for the door check and as the main layer in DeleteObj.
    ''' </summary>
    Dim fidfnos As Collection = Nothing
    ''' <summary>
    ''' Selected fids in order. Every loop walks keys, looks each up in fidfnos and skips entries
    ''' that map to Nothing.
    ''' </summary>
    Dim keys As Integer() = Nothing
    ''' <summary>
    ''' Enables the MouseMove preview. The right click into step 1 sets it and SetInitState clears
    ''' it.
    ''' </summary>
    Dim MoveFlag As Boolean = False

    ''' <summary>
    ''' The layer named 临时图层 is prepared before the first SetInitState.
    ''' </summary>
    Public Overrides Sub Init()
        InitLayer("临时图层")
        SetInitState()
    End Sub

   
    ''' <summary>
    ''' 's' or 'S' sets SetToolClass.IsSameCPT, which the status tip describes as limiting a box
    ''' selection to components of the same name. Key 27 (Esc) and 0, which RightClick sends, reset
    ''' the state and remove the preview drawing.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If Chr(key) = "s"c Or Chr(key) = "S"c Then
            SetToolClass.IsSameCPT = True
            Return
        End If
        If key = 27 Or key = 0 Then 'esc
            ResetState()
            DeleteTempDrawing()
            Return
        End If

    End Sub

    ''' <summary>
    ''' In step 0 with a selection, a right click ends selection and switches to the point tool for
    ''' the base point. In any other case it acts as Esc through KeyPress(0).
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)


        If stepCount = 0 AndAlso CadObj.SelectFno IsNot Nothing Then
            stepCount = 1
            MoveFlag = True
            CadObj.SetTipInfo(CadLib.TipType.Step, "请选择基点", "")
            CadObj.SetStatusTip("请选择基点")
            CadObj.SetTool(CadLib.ToolInfo.SELPOINT, Nothing, True)
        Else
            KeyPress(0)
        End If
    End Sub

    ''' <summary>
    ''' Typed distance in step 2. Value1 must be numeric and at least two trace points must exist.
    ''' The direction comes from the first two trace points in the same order as the left-click
    ''' path, but the length is Value1, so typing 500 moves 500 units whatever the cursor's
    ''' distance. This path copies and deletes without the door-on-wall check done in LeftClick.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If stepCount = 2 Then

            If Not IsNumeric(Value1) Then
                Return
            End If
            If CadObj.TraceReal.Length < 2 Then Return
            CadObj.NewStep()
            If fidfnos Is Nothing Then
                Return
            End If

            Dim angle As Double
            Dim fnos As Integer() = Nothing

            Dim Movedist As Double

            Dim SelectJoint As CadLib.GraphicsBlock = Nothing
            Movedist = CDbl(Value1)
            angle = Func.ComponentMath.GetLineAngle(CadObj.TraceReal(1), CadObj.TraceReal(0))
            CadObj.NewStep()
            Dim i As Integer = 0
            For i = 0 To keys.Length - 1
                fnos = fidfnos(CStr(keys(i)))
                If fnos Is Nothing Then
                    Continue For
                End If
                AreaCopyClass.AreaCopy(CadObj, fnos, keys(i), Movedist, angle)
                DeleteObj(CadObj, fnos, keys(i))
            Next
            CadObj.Repaint(1)
            SetInitState()
        End If
    End Sub
   
    ''' <summary>
    ''' Returns True when the moved door or window graphic lies inside a wall on the wall layer of
    ''' fno's group. Any graphic that is not a polyline is cast to ArcBlock. With movedFids, only
    ''' the walls among those fids count.
    ''' </summary>
    Private Function MCDMove(Graphy As CadLib.GraphicsBlock, ByVal fno As Integer, Optional ByVal movedFids As Integer() = Nothing) As Boolean
        Dim fids As Integer() = Nothing
        Dim Graphy1 As CadLib.GraphicsBlock
        Dim mbr1 As New CadLib.MBRVar
        ' The search box is the MBR of the shape: the polyline's points, or for an arc its center
        ' and radius with angles passed as 360 - EndAng to 360 - StartAng. An arc from 30 to 90
        ' degrees is passed as 270 to 330.
        If TypeOf Graphy Is CadLib.PolyLineBlock Then
            LayerObjectClass.GetMbrValue(DirectCast(Graphy, CadLib.PolyLineBlock).ps, mbr1)
        Else
            LayerObjectClass.GetMbrValue(Func.ComponentMath.GetOriginPtByMbr(Graphy.DblMbr), Func.ComponentMath.GetRadiusByMbr(Graphy.DblMbr), 360 - DirectCast(Graphy, CadLib.ArcBlock).EndAng, 360 - DirectCast(Graphy, CadLib.ArcBlock).StartAng, mbr1)
        End If

        fids = Nothing
        Dim qfno As Integer = LayerObjectClass.Swalefno(fno, WallClass.QCNO)
        ' GetLayerObj fills fids with the wall objects found in the box; none found gives False at
        ' once.
        CadObj.GetLayerObj(qfno, mbr1.XMin, mbr1.YMin, mbr1.XMax, mbr1.YMax, fids, True)
        If fids Is Nothing Then
            Return False
        End If
        Dim i As Integer
        For i = 0 To fids.Length - 1
            If movedFids IsNot Nothing AndAlso Array.IndexOf(movedFids, fids(i)) < 0 Then Continue For
            Graphy1 = CadObj.GetObjValue(qfno, fids(i))
            If LayerObjectClass.WallContainDoor(Graphy1, Graphy) Then
                Return True
            End If
        Next
        Return False

    End Function
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        ' Step 0: each click adds the current selection. The first click records the starting
        ' layer through AddSelectObj and SetFirstFno, and later clicks go through
        ' SetStartSelectCpt with the layers recorded so far. AddSelectfnofids then updates fidfnos
        ' and keys, and an empty result restarts the tool.
        If stepCount = 0 Then 'select obj
            CadObj.GetSelectedObj()
            If SetToolClass.SelectFnos IsNot Nothing Then
                If CadObj.SelectFno Is Nothing Then
                    SetInitState()
                End If

            End If

            If CadObj.SelectFno Is Nothing Then
                SetInitState()
                Return
            End If

            If SetToolClass.SelectFnos Is Nothing Then

                AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, False)
                SetFirstFno(CadObj.SelectFno, SetToolClass.SelectFnos)

            Else
                SetStartSelectCpt(CadObj.SelectFno, CadObj.SelectFid, SetToolClass.SelectFnos)
            End If
            AddSelectfnofids(CadObj.SelectFno, CadObj.SelectFid, fidfnos, keys, False)
            If fidfnos Is Nothing Then
                SetInitState()
                Return
            End If
            CadObj.Repaint(1)

        ElseIf stepCount = 1 Then
            ' Step 1: this click is the base point, picked with the point tool that RightClick
            ' set; only the prompt and the step change here.
            CadObj.SetTipInfo(3, "请选择目标点", "")

            stepCount = 2
        ElseIf stepCount = 2 Then

            ' TraceReal(0) is the base and TraceReal(1) the target. The angle is taken with gPt
            ' first, the same order MouseMove and TextEnter use, so preview and move agree.
            bPt = CadObj.TraceReal(0)
            gPt = CadObj.TraceReal(1)

            If fidfnos Is Nothing Then
                Return
            End If

            Dim angle As Double
            Dim fnos As Integer() = Nothing

            Dim Movedist As Double

            Dim SelectJoint As CadLib.GraphicsBlock = Nothing
            Movedist = Func.ComponentMath.CalcDistance(bPt, gPt)
            angle = Func.ComponentMath.GetLineAngle(gPt, bPt)
            CadObj.NewStep()
            Dim i As Integer = 0
            For i = 0 To keys.Length - 1
                fnos = fidfnos(CStr(keys(i)))
                If fnos Is Nothing Then
                    Continue For
                End If
                ' A door or window is moved only when its moved shape lands on a wall, or when it
                ' lies on a wall that moves with it. Otherwise nothing is moved and the command
                ' stays in step 2.
                If LayerObjectClass.GetFNO(fnos(0)) = DoorClass.MCNO Then
                    Dim g As CadLib.GraphicsBlock = CadObj.GetObjValue(fnos(0), keys(i))
                    Dim g1 As CadLib.GraphicsBlock = Nothing
                    LayerObjectClass.GetMoveObj(g, Movedist, angle, g1)
                    ' g1 is the door after the move. The second call checks the unmoved door
                    ' against walls that are themselves among the selected keys.
                    If Not MCDMove(g1, fnos(0)) AndAlso Not MCDMove(g, fnos(0), keys) Then
                        CadObj.SetStatusTip("门窗洞要选择到墙体的中线上")
                        Return
                    End If
                End If
            Next
            ' Second pass: each fid is copied to its new place under a new fid, then the original
            ' is deleted on all its layers.
            For i = 0 To keys.Length - 1
                fnos = fidfnos(CStr(keys(i)))
                If fnos Is Nothing Then
                    Continue For
                End If
                AreaCopyClass.AreaCopy(CadObj, fnos, keys(i), Movedist, angle)
                DeleteObj(CadObj, fnos, keys(i))
            Next
            CadObj.Repaint(1)
            SetInitState()
        Else
            SetInitState()
            Return
        End If


    End Sub
    ''' <summary>
    ''' Copies one component, whose layers are listed in fnos, by Movedist along angle. The first
    ''' layer holding fid supplies the record. All copied layers share one new fid and the status
    ''' returned by EditLayParam for the move.
    ''' </summary>
    Public Shared Sub AreaCopy(CadObj As CadLib.CadCore, ByVal fnos As Integer(), ByVal fid As Integer, ByVal Movedist As Double, ByVal angle As Double)
        Dim fno As Integer = fnos(0)
        Dim Graphy As CadLib.GraphicsBlock
        Dim srec As New CadLib.GraphyRec
        Dim i As Integer = 0
        
        For i = 0 To fnos.Length - 1
            fno = fnos(i)
            Graphy = CadObj.GetObjValue(fno, fid, srec)

            If Not Graphy Is Nothing Then
                Exit For
            End If
        Next
        ' After a For loop runs to its end, i equals fnos.Length. With three layers and no graphic
        ' on any, i is 3, so nothing is copied.
        If Not i < fnos.Length Then
            Return
        End If


        Dim newfid As Integer = ProjFid.NextVal()
        Dim status As Integer = LayParamClass.EditLayParam(CadObj, fno, fid, Movedist, angle)
       
        srec.status = status
        srec.fid = newfid
        
        Dim gr As CadLib.GraphicsBlock = Nothing
        For i = 0 To fnos.Length - 1
            fno = fnos(i)
            Graphy = CadObj.GetObjValue(fno, fid)
            If Not Graphy Is Nothing Then
                LayerObjectClass.GetMoveObj(Graphy, Movedist, angle, gr)
                ' On the caption layers MSCNO and JCLMSCNO, the caption is refreshed from the
                ' type's description before the copy is added; other layers keep the copied
                ' caption.
                If LayerObjectClass.GetFNO(fno) = GirderClass.MSCNO Or LayerObjectClass.GetFNO(fno) = DrawJCLClass.JCLMSCNO Then
                    srec.caption = Func.DBOperationClass.GetdescriptByType(srec.type)
                    AddGraphy(CadObj, gr, fno, srec)
                Else
                    AddGraphy(CadObj, gr, fno, srec)
                End If
                ' On the decoration layer, a copy whose class name is 屋面 also triggers CreateWMQJ
                ' with the moved shape, layer, new fid and type.
                If LayerObjectClass.GetFNO(fno) = DecorateClass.ZSCNO Then
                    Dim tt As String = Func.DBOperationClass.GetClassName(srec.type)
                    If tt = "屋面" Then
                        AreaCopyClass.CreateWMQJ(CadObj, gr, fno, srec.fid, srec.type)

                    End If
                End If
            End If

        Next

    End Sub
    ''' <summary>
    ''' Live preview once MoveFlag is set. Distance and direction between the first two trace points
    ''' are recomputed on every move, and each component is drawn through DrawArea.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        If Not MoveFlag Then Return
        If fidfnos Is Nothing Then
            Return
        End If

        Dim angle As Double
        Dim fnos As Integer() = Nothing

        Dim Movedist As Double

        Dim SelectJoint As CadLib.GraphicsBlock = Nothing
        If CadObj.TraceReal.Length < 2 Then Return
        Movedist = Func.ComponentMath.CalcDistance(CadObj.TraceReal(0), CadObj.TraceReal(1))
        angle = Func.ComponentMath.GetLineAngle(CadObj.TraceReal(1), CadObj.TraceReal(0))
        Dim i As Integer = 0
        For i = 0 To keys.Length - 1
            fnos = fidfnos(CStr(keys(i)))
            If fnos Is Nothing Then
                Continue For
            End If
            AreaCopyClass.DrawArea(CadObj, bPt, gPt, fnos, keys(i), Movedist, angle)
        Next
    End Sub
    ''' <summary>
    ''' Deletes fid from every layer in fnos. For a 屋面 object on the decoration layer, it first
    ''' deletes, on fnos(0) and fnos(0)+2, the objects inside the roof's MBR whose status equals
    ''' fid, so objects tied to the roof by status go with it.
    ''' </summary>
    Public Shared Sub DeleteObj(cadObj As CadLib.CadCore, fnos As Integer(), fid As Integer)
        If fnos Is Nothing Then Return
        If Func.LayerObjectClass.GetFNO(fnos(0)) = DecorateClass.ZSCNO Then
            Dim rec As New CadLib.GraphyRec
            cadObj.GetRecByfid(fnos(0), fid, rec)
            Dim tt = Func.DBOperationClass.GetClassName(rec.type)
            If tt = "屋面" Then
                Dim temp = cadObj.GetObjValue(fnos(0), fid)
                If temp IsNot Nothing Then
                    Dim curMbr = New CadLib.MBRVar
                    Func.LayerObjectClass.GetMbrValue(temp, curMbr)
                    Dim fs As Integer() = Nothing
                    Func.LayerObjectClass.GetObjfidsBymbr(cadObj, curMbr, fnos(0), fs)
                    If (Not fs Is Nothing) Then
                        Dim i As Integer
                        For i = 0 To fs.Length - 1
                            cadObj.GetRecByfid(fnos(0), fs(i), rec)
                            If rec.status = fid Then
                                cadObj.DeleteObject(fnos(0), fs(i))
                                cadObj.DeleteObject(fnos(0) + 2, fs(i))
                            End If
                        Next
                    End If
                End If

            End If
        End If
        Dim j As Integer
        For j = 0 To fnos.Length - 1
            cadObj.DeleteObject(fnos(j), fid)
        Next

    End Sub
    ''' <summary>
    ''' Resets the tool to step 0. CNOArry gets 49 layer numbers mapped through GetRealCNO: poles
    ''' from the ZHU paper, most groups from the kuang paper, and girder, board, stairs and caption
    ''' layers from the Liang paper. GetCADFno and GetAssistanCPTClassFno are run on the array
    ''' before it becomes the selection filter. SetToolClass is reset with InitParam, and fidfnos,
    ''' keys and MoveFlag are cleared so no preview or move uses the old set.
    ''' </summary>
    Private Sub SetInitState()
        ReDim CNOArry(48)

        Dim layfno As Integer = Func.PaperClass.Getlayerfrom(CadObj.CurPaper)

        Dim paperID As Integer
        paperID = Func.PaperClass.GetPaperId(Func.PaperClass.enum_propaper.ZHU, layfno)

        CNOArry(0) = GetRealCNO(paperID, PoleClass.ZCNO)
        CNOArry(1) = GetRealCNO(paperID, PoleClass.ZFCNO)
        ' paperID now points at the kuang paper for entries 2 to 39.
        paperID = Func.PaperClass.GetPaperId(Func.PaperClass.enum_propaper.kuang, layfno)
        CNOArry(2) = GetRealCNO(paperID, DJCTClass.CTCNO)
        CNOArry(3) = GetRealCNO(paperID, DJCTClass.CTFCNO)
        CNOArry(4) = GetRealCNO(paperID, DoorClass.MCNO)
        CNOArry(5) = GetRealCNO(paperID, DoorClass.MCNO1)
        CNOArry(6) = GetRealCNO(paperID, DoorClass.MFCNO)
        CNOArry(7) = GetRealCNO(paperID, QFGGirderClass.QFGLCNO)
        CNOArry(8) = GetRealCNO(paperID, QFGGirderClass.QFGLCNO1)
        CNOArry(9) = GetRealCNO(paperID, QFGGirderClass.QFGLFCNO)
        CNOArry(10) = GetRealCNO(paperID, JZMJClass.JZMJCNO)
        CNOArry(11) = GetRealCNO(paperID, JZMJClass.JZMJFCNO)
        CNOArry(12) = GetRealCNO(paperID, PZCDClass.PZCDCNO)
        CNOArry(13) = GetRealCNO(paperID, PZCDClass.PZCDFCNO)
        CNOArry(14) = GetRealCNO(paperID, WQJSJClass.JSJCNO)
        CNOArry(15) = GetRealCNO(paperID, WQJSJClass.JSJFCNO)
        CNOArry(16) = GetRealCNO(paperID, DecorateClass.ZSCNO)
        CNOArry(17) = GetRealCNO(paperID, DecorateClass.ZSLABCNO)
        CNOArry(18) = GetRealCNO(paperID, DecorateClass.ZSFCNO)
        CNOArry(19) = GetRealCNO(paperID, DJCTClass.CTCNO)
        CNOArry(20) = GetRealCNO(paperID, DJCTClass.CTFCNO)
        CNOArry(21) = GetRealCNO(paperID, LayMTJClass.MTCNO)
        CNOArry(22) = GetRealCNO(paperID, LayMTJClass.MTFCNO)
        CNOArry(23) = GetRealCNO(paperID, DrawJCLClass.JCLCNO)
        CNOArry(24) = GetRealCNO(paperID, DrawJCLClass.JCLCNO1)
        CNOArry(25) = GetRealCNO(paperID, DrawJCLClass.JCLFCNO)
        CNOArry(26) = GetRealCNO(paperID, LayJSJClass.JSJCNO)
        CNOArry(27) = GetRealCNO(paperID, LayJSJClass.JSJFCNO)

        CNOArry(28) = GetRealCNO(paperID, dbhjdClass.HJDCNO)
        CNOArry(29) = GetRealCNO(paperID, dbhjdClass.HJDCNO1)
        CNOArry(30) = GetRealCNO(paperID, dbhjdClass.HJDFCNO)
        CNOArry(31) = GetRealCNO(paperID, LBQHJDClass.HJDCNO)
        CNOArry(32) = GetRealCNO(paperID, LBQHJDClass.HJDCNO1)
        CNOArry(33) = GetRealCNO(paperID, LBQHJDClass.HJDFCNO)
        CNOArry(34) = GetRealCNO(paperID, KTBClass.KTBCNO)
        CNOArry(35) = GetRealCNO(paperID, KTBClass.KTBCNO1)
        CNOArry(36) = GetRealCNO(paperID, KTBClass.KTBFCNO)
        CNOArry(37) = GetRealCNO(paperID, YXClass.YXCNO)
        CNOArry(38) = GetRealCNO(paperID, YXClass.YXCNO1)
        CNOArry(39) = GetRealCNO(paperID, YXClass.YXFCNO)

        ' From here paperID points at the Liang paper, for entries 40 to 48.
        paperID = Func.PaperClass.GetPaperId(Func.PaperClass.enum_propaper.Liang, layfno)
        CNOArry(40) = GetRealCNO(paperID, GirderClass.LCNO)
        CNOArry(41) = GetRealCNO(paperID, GirderClass.LCNO1)
        CNOArry(42) = GetRealCNO(paperID, GirderClass.LFCNO)

        CNOArry(43) = GetRealCNO(paperID, BoardClass.PBCNO)
        CNOArry(44) = GetRealCNO(paperID, BoardClass.PBFCNO)
        CNOArry(45) = GetRealCNO(paperID, BoardWDClass.BDCNO)

        CNOArry(46) = GetRealCNO(paperID, GirderClass.MSCNO)
        CNOArry(47) = GetRealCNO(paperID, StairsClass.LTCNO)
        CNOArry(48) = GetRealCNO(paperID, StairsClass.LTFCNO)

        GetCADFno(CNOArry)
        GetAssistanCPTClassFno(CadObj.CurPaper, CNOArry)
        SetToolClass.InitParam()
        CadObj.SetTipInfo(CadLib.TipType.Step, "请选择要偏移构件", "")
        CadObj.SetStatusTip("框选时按S则只选择同名构件")
        GetCADFno(CNOArry)
        CadObj.SetTool(CadLib.ToolInfo.SELAreaObj, CNOArry, True)
        CadObj.SetCursor(CadLib.CursorType.Slect)
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        stepCount = 0

        fidfnos = Nothing
        keys = Nothing
        MoveFlag = False

    End Sub

End Class
