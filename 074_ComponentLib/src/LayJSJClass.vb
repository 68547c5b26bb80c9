' Places JSJ objects on a drawing, each one a rectangle outline on RealJSJCNO with a name label on
' RealJSJFCNO, which is assumed to be the next layer number throughout. The angle typed in the
' SetAngle form, together with the component type in column 4 of the current grid row, drives the
' preview in MouseMove and the placement in LeftClick. Pressing Enter steps the insertion anchor
' through the outline corners by using a count kept per type name. The same outline geometry from
' GetJSJPs is reused by ReDraw, ChangeNameCPT and the rotation command derived from this class.
' Every create or rebuild writes the pole parameters and then adds both the outline and the label.
Imports Func.ComponentMath
Public Class LayJSJClass
    Inherits BaseClass
    ''' <summary>
    ''' Logical layer codes; the per-drawing numbers are resolved from them through GetRealCNO or
    ''' GetRealFno.
    ''' </summary>
    Public Shared JSJCNO As Integer = 827
    Public Shared JSJFCNO As Integer = 828

    ''' <summary>
    ''' Resolved when the object is constructed, so these stay fixed for the life of the instance.
    ''' </summary>
    Public RealJSJCNO As Integer = GetRealCNO(JSJCNO)
    Public RealJSJFCNO As Integer = GetRealCNO(JSJFCNO)
    ''' <summary>
    ''' Holds Enter-press counts keyed by type name; KeyPress clears it before storing, so only the
    ''' current type's count is kept.
    ''' </summary>
    Private colEnterCount As New Collection
    Public Overrides Sub Init()
        ' Placement needs a current component row because the type is read from that row's column
        ' 4.
        If Not IsCurRow() Then
            MsgBox("请先增构件")
            KeyPress(0)
            Exit Sub
        End If
        Call InitLayer("集水井")
        Me.CNOArry = New Integer(1) {}
        Me.CNOArry(0) = RealJSJCNO
        Me.CNOArry(1) = RealJSJFCNO
        '显示图形
        Func.LayerVisibleClass.SetLayerVisible(Me.CadObj, Me.CNOArry, True)
        Me.CadObj.Repaint(1)
        SetAngle.Show()
        Call SetInitState()
    End Sub
    ''' <summary>
    ''' Builds the preview outline at Pt from the form angle and grid type, with -1 meaning no skew;
    ''' it returns True on every path, so MouseMove always draws.
    ''' </summary>
    Private Function SetPs(ByVal Pt As CadLib.PointDouble, ByRef reObj As CadLib.GraphicsBlock) As Boolean
        Dim Angle As Double = 0
        If IsNumeric(SetAngle.txtSetAngle.Text) Then
            Angle = CDbl(SetAngle.txtSetAngle.Text)
        End If

        Dim type As Integer
        Dim mbr As CadLib.MBRVar
        Dim Ps() As CadLib.PointDouble = Nothing
        Dim JXPs() As CadLib.PointDouble
        Dim retPs As CadLib.PointDouble()
        Dim bz() As Integer = Nothing
        mbr = New CadLib.MBRVar
        type = g_ProperParam.gridComponent.CurrentRow.Cells(4).Value

        JXPs = Nothing
        Call GetJSJPs(Pt, Angle, JXPs, Func.DBOperationClass.GetPubId(GetCurType), type, -1)
        retPs = JXPs
        reObj = Func.LayerObjectClass.ConstructGraphy(retPs)
        Return True
    End Function

    ''' <summary>
    ''' Returns the traced point, moved by one outline corner's offset when Enter has been pressed
    ''' for the current type.
    ''' </summary>
    Private Function GetJSJEnterPt() As CadLib.PointDouble
        Dim GetPt As CadLib.PointDouble = CadObj.TraceReal(0)
        Dim name As String = GetCurType()
        ' The first call for a type registers a count of 0 and uses the raw point.
        If colEnterCount.Contains(name) Then
            Dim curCount As Integer = colEnterCount(name)
            If curCount = 0 Then
                Return GetPt
            End If
            Dim angle As Double = 0
            If IsNumeric(SetAngle.txtSetAngle.Text) Then
                angle = CDbl(SetAngle.txtSetAngle.Text)
            End If
            Dim type As Integer
            Dim JXPs() As CadLib.PointDouble
            type = g_ProperParam.gridComponent.CurrentRow.Cells(4).Value

            JXPs = Nothing
            Call GetJSJPs(GetPt, angle, JXPs, Func.DBOperationClass.GetPubId(GetCurType), type, -1)
            If JXPs Is Nothing Then Return GetPt
            ' The outline has five points, the last repeating the first, so the count wraps: 6
            ' gives corner 1, and 5 gives 0, which is the raw point.
            curCount = curCount Mod JXPs.Length
            If curCount = 0 Then
                Return GetPt
            End If
            Dim jxag As Double
            Dim jxdis As Double
            Dim tsPt As CadLib.PointDouble

            tsPt = JXPs(curCount)

            ' The angle and distance from the picked point to corner curCount are passed to
            ' GetExtendPt starting from that same point, which gives the placement point for this
            ' count.
            jxag = GetLineAngle(GetPt, tsPt)
            jxdis = Func.ComponentMath.CalcDistance(GetPt, tsPt)
            tsPt = GetExtendPt(GetPt, jxag, jxdis)
            Return tsPt
        Else
            colEnterCount.Add(0, name)
            Return GetPt
        End If
    End Function
    Public Overrides Sub MouseMove(ByVal p As System.Drawing.Point)
        Dim aPt As CadLib.PointDouble = GetJSJEnterPt()
        Dim rePsObj As CadLib.GraphicsBlock = Nothing
        If Not SetPs(aPt, rePsObj) Then Exit Sub
        DrawSrc(rePsObj)
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        KeyPress(0)


    End Sub
    ''' <summary>
    ''' Enter advances the anchor count for the current type and redraws the preview at once; any
    ''' other key ends the command.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        If key = VK_RETURN Then
            Dim aPt As CadLib.PointDouble = CadObj.TraceReal(0)
            Dim name As String = GetCurType()
            If colEnterCount.Contains(name) Then
                Dim curCount As Integer = colEnterCount(name)
                curCount += 1
                ' Clearing before re-adding drops the counts of other types, so switching type
                ' starts again at the raw point.
                colEnterCount.Clear()
                colEnterCount.Add(curCount, name)
            Else
                colEnterCount.Add(0, name)
            End If
            CadObj.Repaint(1)
            MouseMove(New Point)
        Else
            Call ResetState()
        End If
    End Sub
    ''' <summary>
    ''' Places one object at the current anchor and re-arms point input, so clicks can be repeated.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Dim tPt = GetJSJEnterPt()
        DrawJSJ(tPt)
        SetInitState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Removes the outline and its label, which shares the same fid on the next layer.
    ''' </summary>
    Public Overrides Function [Delete](ByVal fno As Integer, ByVal fid As Integer) As Boolean
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno + 1, fid)
    End Function

    ''' <summary>
    ''' Regenerates every object of the given pubid with the current size data, keeping centre,
    ''' rotation, skew and colours, then deletes and re-adds each one under its old fid.
    ''' </summary>
    Public Overrides Sub ReDraw(ByVal theCadobj As CadLib.CadCore, ByVal pubid As Integer, ByVal graphytype As Integer)
        Me.CadObj = theCadobj
        Dim retRealType As Integer() = Nothing
        Dim retType As Integer() = Nothing
        Call Func.DBOperationClass.GetTypebyPubId(pubid, retRealType, retType)
        If retType Is Nothing Then Exit Sub
        Dim retFid() As Integer = Nothing
        For idx As Integer = 0 To retType.Length - 1
            Dim Fno As Integer = GetRealCNO(retRealType(idx), JSJCNO)
            ' retFid is reused across types and is refilled by GetFidsByType for each Fno.
            GetFidsByType(Fno, CadObj, retType(idx), retFid)
            If retFid Is Nothing Then Continue For
            If retFid.Length = 0 Then Continue For
            Dim name As String = Func.DBOperationClass.GetNameByType(retType(idx))
            For fidIdx As Integer = 0 To retFid.Length - 1
                Dim objSrc As CadLib.GraphicsBlock = CadObj.GetObjValue(Fno, retFid(fidIdx))
                If objSrc Is Nothing Then Continue For
                Dim CenterPt As New CadLib.PointDouble
                Dim rotate As Double = 0
                Dim Vs As Double = 0
                If Func.LayParamClass.GetPoleParam(CadObj, Fno, retFid(fidIdx), CenterPt.X, CenterPt.Y, rotate, Vs) = False Then
                    Continue For
                End If
                ' The stored values are written back unchanged; the call is needed only for the
                ' status it returns.
                Dim nStatus As Integer = Func.LayParamClass.EditPoleParam(CadObj, Fno, retFid(fidIdx), CenterPt.X, CenterPt.Y, rotate, Vs)
                Dim GraphyRec As New CadLib.GraphyRec
                GraphyRec.fid = retFid(fidIdx)
                GraphyRec.type = retType(idx)
                GraphyRec.caption = name
                GraphyRec.status = nStatus
                ' The old blocks are read before deletion so that their pen codes can be applied
                ' to the rebuilt outline and label.
                Dim v1 As CadLib.GraphicsBlock = CadObj.GetObjValue(Fno, GraphyRec.fid)
                Dim v2 As CadLib.GraphicsBlock = CadObj.GetObjValue(Fno + 1, GraphyRec.fid)
                Dim Ps As CadLib.PointDouble() = Nothing
                ' Points are computed before deleting, so an object whose size data is missing is
                ' skipped and left intact instead of being lost.
                If Not Func.ZDYAreaClass.IsZDYArea(graphytype) Then
                    Call GetJSJPs(CenterPt, rotate, Ps, pubid, graphytype, Vs)
                    If Ps Is Nothing Then Continue For
                End If
                Call CadObj.DeleteObject(Fno, GraphyRec.fid)
                Call CadObj.DeleteObject(Fno + 1, GraphyRec.fid)
                If Func.ZDYAreaClass.IsZDYArea(graphytype) Then
                    Dim uniBlock As CadLib.UnionBlock = Nothing
                    Call Func.ZDYAreaClass.GetZDYgraphy(CenterPt, Func.DBOperationClass.GetPubId(retType(idx)), graphytype, rotate, uniBlock, Vs)
                    Call AddGraphy(uniBlock, Fno, GraphyRec)
                    CadObj.SetGraphyColor(Fno, GraphyRec.fid, v1.PenCode)
                    Call AddFont(Fno + 1, GraphyRec, CadObj, GetLabPt(uniBlock), GetLabPt(uniBlock), 0)
                    CadObj.SetGraphyColor(Fno + 1, GraphyRec.fid, v2.PenCode)
                Else
                    AddLines(Fno, GraphyRec, CadObj, Ps)
                    CadObj.SetGraphyColor(Fno, GraphyRec.fid, v1.PenCode)
                    Call AddFont(Fno + 1, GraphyRec, CadObj, GetLabPt(Ps), GetLabPt(Ps), 0)
                    CadObj.SetGraphyColor(Fno + 1, GraphyRec.fid, v2.PenCode)
                End If
            Next
        Next
        CadObj.ResetTracePS()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Draws one object at pt unless its bounding box meets an existing outline; a single NewStep
    ''' is opened only when something is appended.
    ''' </summary>
    Private Sub DrawJSJ(ByVal pt As CadLib.PointDouble)
        Dim angle As Double = 0
        If IsNumeric(SetAngle.txtSetAngle.Text) Then
            angle = CDbl(SetAngle.txtSetAngle.Text)
        End If

        Dim type As Integer
        Dim mbr As CadLib.MBRVar
        Dim JXPs() As CadLib.PointDouble = Nothing
        Dim retPs As CadLib.PointDouble()
        Dim bz() As Integer = Nothing
        mbr = New CadLib.MBRVar
        type = g_ProperParam.gridComponent.CurrentRow.Cells(4).Value
        If Func.ZDYAreaClass.IsZDYArea(type) Then
        Else

            Call GetJSJPs(pt, angle, JXPs, Func.DBOperationClass.GetPubId(GetCurType), type, -1)
            retPs = JXPs

            Call Func.LayerObjectClass.GetMbrValue(retPs, mbr)
            ' Any outline on the JSJ layer that GetGraphyByMBR returns for this box blocks
            ' placement.
            If IsPoleOver(mbr) Then
                MsgBox("集水井重合！")
                Exit Sub
            End If


            Call CadObj.NewStep()

            Call ApendJSJ(pt, angle, retPs, GetCurType, -1)
        End If
    End Sub

    '获取所有点位
    Public Sub GetJSJPs(ByVal CenterPt As CadLib.PointDouble, ByVal Angle As Double, ByRef Ps() As CadLib.PointDouble, ByVal pubId As Integer, ByVal graphyId As Integer, ByVal jxAng As Double)
        ' Builds a closed rectangle from the size in colMap, rotates it about CenterPt, and
        ' optionally remaps it for skew; Ps stays Nothing when no size data is found.
        Dim colMap() As Integer = Nothing
        Call Func.DBOperationClass.GetMapInfoById(pubId, colMap)
        If colMap Is Nothing Then Exit Sub
        ReDim Ps(4)
        ' colMap(0) is the width and colMap(1) the height; VB "/" gives a Double, so a width of
        ' 801 puts the left edge 400.5 from the centre. For 800 by 600 at (0,0), Ps(0) is
        ' (-400,-300) and Ps(2) is (400,300).
        Ps(0).X = CenterPt.X - colMap(0) / 2
        Ps(0).Y = CenterPt.Y - colMap(1) / 2
        Ps(1).X = CenterPt.X + colMap(0) / 2
        Ps(1).Y = CenterPt.Y - colMap(1) / 2
        Ps(2).X = CenterPt.X + colMap(0) / 2
        Ps(2).Y = CenterPt.Y + colMap(1) / 2
        Ps(3).X = CenterPt.X - colMap(0) / 2
        Ps(3).Y = CenterPt.Y + colMap(1) / 2
        ' The fifth point closes the ring and is rotated like the others, so it stays on the first
        ' corner.
        Ps(4) = Ps(0)
        For i As Integer = 0 To Ps.Length - 1
            Call RotatePoint(Ps(i), Angle, CenterPt)
        Next
        ' -1 marks no skew; any other value maps each point with GetJXPt against a reference point
        ' 1000 units along jxAng.
        If jxAng <> -1 Then
            Dim jxPt As CadLib.PointDouble = GetExtendPt(CenterPt, jxAng, 1000)
            For i As Integer = 0 To Ps.Length - 1
                Ps(i) = GetJXPt(CenterPt, jxPt, Ps(i))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Replaces the JSJ content of paper mPaperId with copies from yPaperId: the target layers are
    ''' cleared first, then every source object linked through field 2 to a fid returned by CopyCom
    ''' gets a new fid.
    ''' </summary>
    Public Overrides Sub CopyObj(ByVal CadObj As CadLib.CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        Dim pOldJSJFid As Integer() = Nothing
        Dim newFid As Integer
        Dim idx As Integer
        Dim GraphyRec As CadLib.GraphyRec
        Dim colId As Integer
        Dim nStatus As Integer
        Dim i As Integer
        Dim nType As Integer
        Dim realJSJFno As Integer
        Dim VJSJFno As Integer
        Dim vPen As Integer
        Dim fids As Integer() = Nothing
        Dim types As Integer() = Nothing
        vPen = Func.DBOperationClass.GetLayPenCode(comptype)
        Call Func.LayerObjectClass.ClearLayer(New Integer() {CadObj.GetRealFno(mPaperId, JSJCNO), _
                                     CadObj.GetRealFno(mPaperId, JSJFCNO)}, vPen, CadObj)
        Call InitLayer("集水井", mPaperId)
        Call CopyCom(yPaperId, mPaperId, comptype, fids, types)
        VJSJFno = CadObj.GetRealFno(yPaperId, JSJCNO)
        realJSJFno = CadObj.GetRealFno(mPaperId, JSJCNO)
        If fids Is Nothing Then Exit Sub
        Dim lines As CadLib.GraphicsBlock
        pOldJSJFid = Nothing

        GraphyRec = New CadLib.GraphyRec

        For i = 0 To fids.Length - 1
            pOldJSJFid = Nothing
            Call CadObj.GetFidsByField(VJSJFno, pOldJSJFid, 2, fids(i))
            If pOldJSJFid Is Nothing Then Continue For
            If pOldJSJFid.Length = 0 Then Continue For
            nType = types(i)
            GraphyRec.caption = Func.DBOperationClass.GetNameByType(nType)
            GraphyRec.type = nType
            For idx = 0 To pOldJSJFid.Length - 1
                colId = pOldJSJFid(idx)
                newFid = ProjFid.NextVal
                ' The zero arguments are passed only to get a status for the copy; outline and
                ' label blocks are copied as they are.
                nStatus = Func.LayParamClass.EditLayParam(CadObj, VJSJFno, colId, 0, 0)
                GraphyRec.status = nStatus
                GraphyRec.fid = newFid
                lines = CadObj.GetObjValue(VJSJFno, colId)
                Call CadObj.AppendObject(realJSJFno, lines, GraphyRec)
                lines = CadObj.GetObjValue(VJSJFno + 1, colId)
                Call CadObj.AppendObject(realJSJFno + 1, lines, GraphyRec)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Adds a new object under a fresh fid: it stores the pole parameters and draws the outline and
    ''' a label, both in the type's pen code.
    ''' </summary>
    Public Sub ApendJSJ(ByVal CenterPt As CadLib.PointDouble, ByVal rotate As Double, ByVal poleps() As CadLib.PointDouble, ByVal type As Integer, ByVal jxAng As Double)
        If poleps Is Nothing Then Exit Sub
        Dim nStatus As Integer = Func.LayParamClass.ApendPoleParam(CenterPt.X, CenterPt.Y, rotate, jxAng)
        Dim graphyRec As New CadLib.GraphyRec

        graphyRec.type = type
        graphyRec.fid = ProjFid.NextVal
        graphyRec.status = nStatus
        graphyRec.caption = Func.DBOperationClass.GetNameByType(graphyRec.type)

        Dim pen As Integer = Func.DBOperationClass.GetLayPenCode(graphyRec.type)

        AddLines(RealJSJCNO, graphyRec, CadObj, poleps, pen, 0)
        Dim labPt As CadLib.PointDouble = GetLabPt(poleps)
        AddFont(RealJSJFCNO, graphyRec, CadObj, labPt, labPt, pen)
    End Sub
    ''' <summary>
    ''' Adds a replacement object for a type change under a fresh fid; the new label keeps the pen
    ''' colour of the old label at fno+1.
    ''' </summary>
    Public Sub ChangeNameJSJ(ByVal fno As Integer, ByVal fid As Integer, ByVal CenterPt As CadLib.PointDouble, ByVal rotate As Double, ByVal poleps() As CadLib.PointDouble, ByVal type As Integer, ByVal jxAng As Double)
        If poleps Is Nothing Then Exit Sub
        Dim nStatus As Integer = Func.LayParamClass.EditPoleParam(CadObj, fno, fid, CenterPt.X, CenterPt.Y, rotate, jxAng)
        Dim fontBlock As CadLib.GraphicsBlock
        Dim graphyRec As New CadLib.GraphyRec

        graphyRec.type = type
        graphyRec.fid = ProjFid.NextVal
        graphyRec.status = nStatus
        graphyRec.caption = Func.DBOperationClass.GetNameByType(graphyRec.type)

        Dim pen As Integer = Func.DBOperationClass.GetLayPenCode(graphyRec.type)

        AddLines(RealJSJCNO, graphyRec, CadObj, poleps, pen, 0)
        Dim labPt As CadLib.PointDouble = GetLabPt(poleps)
        ' This reads the old label, so it must run before the caller deletes the old fid.
        fontBlock = CadObj.GetObjValue(fno + 1, fid)
        AddFont(RealJSJFCNO, graphyRec, CadObj, labPt, labPt, fontBlock.PenCode)

    End Sub

    ''' <summary>
    ''' For each fid whose parameters can be read, builds the new type's outline at the same centre,
    ''' rotation and skew, adds it, and then deletes the original.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        Dim centerX As Double
        Dim centerY As Double

        For idx As Integer = 0 To fids.Length - 1
            Dim rotate As Double = 0
            Dim jxAng As Double = 0
            If Func.LayParamClass.GetPoleParam(CadObj, RealJSJCNO, fids(idx), centerX, centerY, rotate, jxAng) = False Then Continue For

            Dim centerPt As New CadLib.PointDouble(centerX, centerY)

            Dim Ps() As CadLib.PointDouble = Nothing

            Dim graphyid As Integer = Func.DBOperationClass.GetGraphytypeByType(type)
            Call GetJSJPs(centerPt, rotate, Ps, Func.DBOperationClass.GetPubId(type), graphyid, jxAng)
            If Ps Is Nothing Then Continue For
            Call ChangeNameJSJ(RealJSJCNO, fids(idx), centerPt, rotate, Ps, type, jxAng)
            ' Delete comes after ChangeNameJSJ because that call still reads the old label block.
            Call Delete(RealJSJCNO, fids(idx))
        Next
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Closes the angle form opened in Init and removes the preview before leaving the command.
    ''' </summary>
    Public Overrides Sub Leave()
        SetAngle.Close()
        DeleteTempDrawing()
        ClearState()
        Me.CadObj.Repaint(1)
    End Sub

    Private Sub SetInitState()
        Me.CadObj.ResetTracePS()
        Me.CadObj.SetTool(CadLib.ToolInfo.InputScreen, Nothing, True)
        Me.CadObj.SetTipInfo(CadLib.TipType.L_TopText, "请拾取点", "")
        Me.CadObj.SetStatusTip("请拾取点")
        Me.CadObj.SetCursor(CadLib.CursorType.Cross)
    End Sub
    ''' <summary>
    ''' Reports an overlap when GetGraphyByMBR returns any array for the bounding box, including an
    ''' empty one.
    ''' </summary>
    Private Function IsPoleOver(ByVal mbr As CadLib.MBRVar) As Boolean
        Dim retObj() As CadLib.GraphicsBlock = Nothing
        Call Func.LayerObjectClass.GetGraphyByMBR(CadObj, mbr, RealJSJCNO, retObj)
        If retObj IsNot Nothing Then Return True

        Return False
    End Function
End Class
