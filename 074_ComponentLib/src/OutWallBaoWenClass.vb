' An interactive command built on BaoWenClass that generates insulation along wall outlines. Init
' checks that a component row exists, prepares the layer and shows CreateBaoWenDlg. On OK it runs
' CreateOutWallDeco under a marquee progress bar. CreateOutWallDeco finds closed areas on the wall
' layer through CloseClass and passes each outline's CloseInfo segments to CreateOutWall.
' CreateOutWall classifies each segment with GetWallType and places insulation through LayOutWall,
' using the wall ids the dialog stored in shared fields. Mouse clicks and text input do nothing,
' and any key press resets the command state.
Imports CadLib
Imports Func
Public Class OutWallBaoWenClass
    Inherits BaoWenClass

    Public Sub New()


    End Sub

    Public Overrides Sub Init()
        ' Without a current component row, the command warns the user and resets itself through
        ' KeyPress(0) before touching any layer.
        If (Me.IsCurRow() = False) Then
            MsgBox("请先添加构件", vbOKOnly)
            Me.KeyPress(0)
            Exit Sub
        End If
        InitLayer("墙体保温")

        Me.SetBaoWenVisible()


        Dim CBWDlgI As New CreateBaoWenDlg
        CBWDlgI.paperid = CadObj.CurPaper
        ' CreateBaoWenDlg leaves TQId, ZQId and In1105Check in shared members, and
        ' CreateOutWallDeco and CreateOutWall read them later. The dialog must therefore close
        ' with OK before generation starts.
        Dim dlgResult As DialogResult = CBWDlgI.ShowDialog()
        If dlgResult <> DialogResult.OK Then
            ' On cancel, the layers in CNOArry are made visible again, undoing what
            ' SetBaoWenVisible changed.
            Func.LayerVisibleClass.SetLayerVisible(Me.CadObj, Me.CNOArry, True)
            Me.KeyPress(0)
            Exit Sub
        Else
            Dim bar As New MarqueeProgressClass()
            bar.StartProgress("正在生成保温层...")
            ' The Finally block stops the progress bar even when generation throws.
            Try
                Me.CreateOutWallDeco()

            Finally
                bar.EndProgress()
            End Try
            bar.EndProgress()
        End If

        ' After generation, visibility is reset to the current floor's layers and the drawing is
        ' redrawn.
        SetCurFloorLayerVisible()
        CadObj.Repaint(1)

    End Sub

    ''' <summary>
    ''' All work happens in Init, so clicks and text entry are ignored.
    ''' </summary>
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Me.KeyPress(27)
    End Sub
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)

    End Sub
    ''' <summary>
    ''' The key value is ignored, and every key resets the state. RightClick passes 27 and the early
    ''' exits in Init pass 0.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Integer)
        Me.ResetState()


    End Sub
    Private Sub CreateOutWallDeco()
        Dim cc As New Func.CloseClass
        Dim pts As Collection() = Nothing
        Dim OutProjObjs As Collection() = Nothing

        ' CalParam must run first, on the wall layer's real CNO, and In1105Check is copied before
        ' GetMaxCloseArea uses the closing parameters.
        cc.CalParam(Me.CadObj, Me.GetRealCNO(WallClass.QCNO))
        In1105Check = CreateBaoWenDlg.In1105Check
        cc.GetMaxCloseArea(CadObj, pts, OutProjObjs)
        ' When no closed area is found, the selection is cleared and the routine returns before
        ' NewStep, so no step is opened.
        If IsNothing(pts) = True Then
            Me.CadObj.ClearSelected(True)
            Exit Sub
        End If
        If pts.Length = 0 Then
            Me.CadObj.ClearSelected(True)
            Exit Sub
        End If

        Me.CadObj.NewStep()
        ' pts and OutProjObjs are parallel arrays, so index i pairs an outline with its projected
        ' objects.
        For i As Integer = 0 To pts.Length - 1
            Dim IntOutG As Collection = Nothing
            ' TransformIntOutClose fills IntOutG with CloseInfo items. CreateOutWall then receives
            ' OutProjObjs(i) only for its null check and walks IntOutG.
            cc.TransformIntOutClose(Me.CadObj, pts(i), OutProjObjs(i), IntOutG, False)
            CreateOutWall(OutProjObjs(i), IntOutG)
        Next

        cc = Nothing
    End Sub

    Private Sub CreateOutWall(ByVal Closept As Collection, ByVal objs As Collection)
        If IsNothing(Closept) = True Then Exit Sub
        Dim g As CadLib.GraphicsBlock = Nothing

        ' The Collection is 1-based. Segments shorter than 1.0 are skipped, so a 0.6-long piece
        ' produces nothing.
        For i As Integer = 1 To objs.Count
            Dim info As CloseInfo = objs.Item(i)
            Dim l As Double = info.Obj.CalcLen()
            If l < 1.0 Then Continue For
            g = info.Obj
            Dim WallType As String = ""
            ' An fid of -1 has no source record and is treated as "砼墙".
            If info.fid = -1 Then
                WallType = "砼墙"
            Else
                WallType = GetWallType(info.fno, info.fid)
            End If
            ' A segment already overlapped by existing insulation is skipped, so rerunning the
            ' command does not stack duplicates.
            If IsLineCoincide(g) = True Then Continue For
            If WallType = "砼墙" Then
                ' A dialog id of 0 means that wall kind is not generated. The "栏板" and empty
                ' categories fall through with no output.
                If CreateBaoWenDlg.TQId = 0 Then Continue For
                Dim TQID As Integer = Me.GetWallId(CreateBaoWenDlg.TQId)
                LayOutWall(info.fno, info.fid, g, TQID)
            ElseIf WallType = "砖墙" Then
                If CreateBaoWenDlg.ZQId = 0 Then Continue For
                Dim ZQID As Integer = Me.GetWallId(CreateBaoWenDlg.ZQId)
                LayOutWall(info.fno, info.fid, g, ZQID)
            End If


        Next

    End Sub

    ''' <summary>
    ''' The lookup tries the QCNO1 entity with the same fid, then the QCNO2 one. Whichever overlaps
    ''' obj, the entity from the other layer is returned in intObj. The result is False when
    ''' pinfo.type is 0 or below, or when neither overlaps.
    ''' </summary>
    Private Function GetIntObjByOutBW(ByVal fno As Integer, ByVal fid As Integer, ByVal obj As CadLib.GraphicsBlock, ByRef intObj As CadLib.GraphicsBlock) As Boolean
        '获取保温层对应的内部构件，目前暂时取靠近的砼墙
        Dim pinfo As New CadLib.GraphyRec
        CadObj.GetObjValue(fno, fid, pinfo)
        If IsNothing(obj) = True Then Return False
        If pinfo.type <= 0 Then Return False
        Dim outMBR As New CadLib.MBRVar
        Func.LayerObjectClass.GetMbrValue(obj, outMBR)
        Dim rec As New CadLib.GraphyRec
        Dim obj1 As CadLib.GraphicsBlock = Me.CadObj.GetObjValue(GetRealCNO(WallClass.QCNO1), fid, rec)
        If IsNothing(obj1) = False Then
            If Func.OverlayClass.IsOverLineGraphy(obj1, obj) = True Then
                '有个内部砼墙
                intObj = CadObj.GetObjValue(GetRealCNO(WallClass.QCNO2), fid)
                Return True
            Else
                obj1 = Me.CadObj.GetObjValue(GetRealCNO(WallClass.QCNO2), fid, rec)
                If IsNothing(obj1) = False Then
                    If Func.OverlayClass.IsOverLineGraphy(obj1, obj) = True Then
                        '有个内部砼墙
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
            obj1 = Me.CadObj.GetObjValue(GetRealCNO(WallClass.QCNO2), fid, rec)
            If IsNothing(obj1) = False Then
                If Func.OverlayClass.IsOverLineGraphy(obj1, obj) = True Then
                    '有个内部砼墙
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

    Public Sub LayOutWall(ByVal Fno As Integer, ByVal Fid As Integer, ByVal graphy As CadLib.GraphicsBlock, ByVal type As Integer)
        If IsNothing(graphy) = True Then Exit Sub
        ' Each placed piece gets its own lay-parameter entry, and the entry's index is stored in
        ' status.
        Dim NewRoomIndex As Integer = LayParamClass.ApendLayParam

        Dim GraphyRec As New CadLib.GraphyRec
        GraphyRec.fid = ProjFid.NextVal
        GraphyRec.type = type
        GraphyRec.status = NewRoomIndex
        GraphyRec.caption = Func.DBOperationClass.GetNameByType(GraphyRec.type)
        Dim PenCode As Integer
        PenCode = DBOperationClass.GetLayPenCode(GraphyRec.type)

        ' The helpers fill IntWallLabPs. Entries 1 and 2 anchor the label, and entry 0 sets its
        ' direction.
        If TypeOf graphy Is PolyLineBlock Then
            GetLineWallLabPs(Fid, graphy)
        Else
            GetArcWallLabPs(Fid, graphy)
        End If

        ' The same GraphyRec, with fid, type and status, is shared by the label lines, the
        ' insulation graphic and the text.
        AddLines(Me.RealBWLabCNO, GraphyRec, Me.CadObj, Me.IntWallLabPs, PenCode, 0)
        ' The pen code is overwritten before adding, and IsLineCoincide later matches on that pen
        ' code.
        graphy.PenCode = PenCode
        Me.AddGraphy(graphy, Me.RealBWCNO, GraphyRec)

        Dim ptA(1) As PointDouble
        ptA(0) = Me.IntWallLabPs(1)
        ' The text baseline starts at point 1 and runs 400 units toward point 2. Its angle comes
        ' from the midpoint of points 1 and 2 toward point 0.
        ptA(1) = Func.ComponentMath.GetExtendPt(Me.IntWallLabPs(1), Me.IntWallLabPs(2), 400)
        Dim angle As Integer

        angle = Func.ComponentMath.GetLineAngle(New PointDouble With {.X = (Me.IntWallLabPs(1).X + Me.IntWallLabPs(2).X) / 2, .Y = (Me.IntWallLabPs(1).Y + Me.IntWallLabPs(2).Y) / 2}, Me.IntWallLabPs(0))
        AddPosFont(Me.RealBWFCNO, GraphyRec, Me.CadObj, ptA(0), ptA(1), angle, PenCode)
    End Sub

    Public Function IsLineCoincide(ByVal Graphy As CadLib.GraphicsBlock) As Boolean
        If IsNothing(Graphy) = True Then Return False
        Dim Extent As New CadLib.MBRVar
        Func.LayerObjectClass.GetMbrValue(Graphy, Extent)
        Dim Graphies() As CadLib.GraphicsBlock = Nothing
        ' Only objects on the insulation layer that fall inside the segment's bounding box are
        ' tested.
        Func.LayerObjectClass.GetGraphyByMBR(Me.CadObj, Extent, Me.RealBWCNO, Graphies)
        If IsNothing(Graphies) = False Then
            Dim BWPenCode_6 As Integer = Func.DBOperationClass.GetLayPenCode("砼墙保温")
            Dim BWPenCode_4 As Integer = Func.DBOperationClass.GetLayPenCode("砖墙保温")
            Dim ObjI As CadLib.GraphicsBlock
            For Each ObjI In Graphies
                '判断是否重叠
                If ObjI.PenCode = 6 Or ObjI.PenCode = BWPenCode_6 Or ObjI.PenCode = 4 Or ObjI.PenCode = BWPenCode_4 Then
                    If Func.OverlayClass.IsOverLineGraphy(ObjI, Graphy) Then
                        Return True

                    End If
                End If
            Next
        Else
            Return False
        End If
        Return False
    End Function

    Private Function GetWallType(ByVal fno As Integer, ByVal fid As Integer) As String
        Dim type As Integer = 0
        Dim g As New CadLib.GraphyRec
        Me.CadObj.GetRecByfid(fno, fid, g)
        type = g.type

        ' A type of 0 or -1 means there is no usable record, and "" makes CreateOutWall skip the
        ' segment.
        If (type = 0 Or type = -1) Then
            Return ""
        End If

        Dim name As String = Func.DBOperationClass.GetClassName(type)
        Select Case name
            Case "砼外墙", "砼内墙", "电梯井墙"
                Return "砼墙"
            Case "砌体外墙", "砌体内墙", "间壁墙", "砖基础"
                Return "砖墙"
            Case "栏板"
                Return name
            Case Else
                Return ""
        End Select
    End Function

    Private Function GetWallId(ByVal pubid As Integer) As Integer
        ' The dialog's public id is converted to the instance id for the current paper.
        GetWallId = GetInsIdBypubidPaperid(pubid, Me.CadObj.CurPaper)
    End Function

End Class
