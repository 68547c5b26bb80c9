' Merges several selected MTJ objects on layer RealMTCNO into new combined objects. Left clicks
' build up the selection, and a right click starts the merge. The merge checks that the objects
' share one type and one pair of elevations, then redraws their outlines as lines and arcs on the
' temporary TCNO layer. CreateMTJ finds the largest closed areas among everything on that layer,
' and UnionMTJ turns each area into a labelled union object. The originals are deleted only if
' unionCreated shows that at least one union was made. Every attempt ends in SetInitState, which
' clears the temporary drawing for the next merge.
Imports CadLib
Imports Func
Public Class UnionMTJClass
    Inherits LayMTJClass
    ' Set when the last merge created at least one raft.
    Private unionCreated As Boolean
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub Init()
        MyBase.InitLayer("临时图层")
        Me.SetInitState()
    End Sub
    ''' <summary>
    ''' Limits selection to the MTJ layer and its label layer. It also clears any leftover selection
    ''' and temporary lines, so that earlier drawings cannot leak into the next closed-area search.
    ''' </summary>
    Private Sub SetInitState()
        '设置为可选
        ReDim CNOArry(1)
        CNOArry(0) = RealMTCNO
        CNOArry(1) = RealMTFCNO
        Func.LayerVisibleClass.SetLayerVisible(Me.CadObj, CNOArry, True)
        Me.CadObj.SetTipInfo(TipType.EditLayer, "请选择满堂基", "")
        Me.CadObj.SetTool(ToolInfo.toolSelect, CNOArry, True)
        Me.CadObj.SetCursor(CursorType.Arrow)
        Me.CadObj.ClearSelected(True)
        Me.DeleteTempDrawing()
        Me.CadObj.Repaint(1)
    End Sub
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Me.CadObj.SelectFid IsNot Nothing Then
            Dim fids() As Integer = Nothing
            FilterFid(Me.CadObj.SelectFid, fids)
            ' If filtering leaves nothing, KeyPress(0) resets the whole state. If only one object
            ' remains, the selection is kept and nothing happens.
            If fids Is Nothing Then Me.KeyPress(0) : Exit Sub
            If fids.Length < 2 Then
                Exit Sub
            End If
            Dim MTJType As Integer = 0
            Dim rec As New GraphyRec
            ' The first object is the reference. Every other object must match its type, its
            ' UDHeight and its MTJHeight exactly, or the merge is abandoned and the state is
            ' reset.
            Me.CadObj.GetRecByfid(RealMTCNO, fids(0), rec)
            MTJType = rec.type
            Dim FloorHeight As Integer = PaperClass.GetFloorHeight(PaperClass.Getlayerfrom(CadObj.CurPaper))
            Dim UDHeight As Integer = 0
            Dim MTJHeight As Integer = 0
            UpDownHeightClass.GetMTJUDHeight(Me.CadObj, Nothing, RealMTCNO, fids(0), 0, UDHeight, MTJHeight)
            Dim j As Integer
            Dim selUDHeight As Integer = 0
            Dim selMTJHeight As Integer = 0
            For j = 1 To fids.Length - 1
                CadObj.GetRecByfid(RealMTCNO, fids(j), rec)
                If rec.type <> MTJType Then
                    MsgBox("满堂基类型不同不能合并！")
                    Me.SetInitState()
                    Exit Sub
                End If
                ' Clearing the values before each call ensures every comparison uses only values
                ' read for the current object.
                selUDHeight = 0 : selMTJHeight = 0
                UpDownHeightClass.GetMTJUDHeight(Me.CadObj, Nothing, RealMTCNO, fids(j), 0, selUDHeight, selMTJHeight)
                If UDHeight <> selUDHeight OrElse MTJHeight <> selMTJHeight Then
                    MsgBox("满堂基标高不同不能合并！")
                    Me.SetInitState()
                    Exit Sub
                End If
            Next
            Dim index As Integer = 0
            Dim pm As New GirderBreakClass
            pm.CadObj = Me.CadObj
            pm.fno = GetRealCNO(BaseComponet.TCNO)
            For Each index In fids
                Dim gtemp As GraphicsBlock = CadObj.GetObjValue(RealMTCNO, index)
                If gtemp Is Nothing Then Continue For
                If TypeOf (gtemp) Is PolyLineBlock Then
                    Dim i As Integer
                    ' Each pair of neighbouring vertices becomes one segment, so 4 points give 3
                    ' segments.
                    For i = 0 To CType(gtemp, PolyLineBlock).ps.Length - 2
                        pm.DrawLine(CType(gtemp, PolyLineBlock).ps(i), CType(gtemp, PolyLineBlock).ps(i + 1), 0)
                    Next
                ElseIf TypeOf (gtemp) Is UnionBlock Then
                    Dim k As Integer
                    For k = 1 To CType(gtemp, UnionBlock).data.Count
                        Dim gtempSon As GraphicsBlock = CType(gtemp, UnionBlock).data(k)
                        If TypeOf (gtempSon) Is PolyLineBlock Then
                            ' Union children are read from a 1-based collection. A child polyline
                            ' contributes only its first two points. An arc is mirrored with its
                            ' start and end swapped, so an arc from 30 to 90 is drawn from 270 to
                            ' 330.
                            pm.DrawLine(CType(gtempSon, PolyLineBlock).ps(0), CType(gtempSon, PolyLineBlock).ps(1), 0)
                        Else
                            pm.DrawArc(ComponentMath.GetOriginPtByMbr(gtempSon.DblMbr), ComponentMath.GetRadiusByMbr(gtempSon.DblMbr), 360 - CType(gtempSon, ArcBlock).EndAng, 360 - CType(gtempSon, ArcBlock).StartAng, 0)
                        End If

                    Next
                End If

            Next
            Me.CadObj.NewStep()
            ' Clearing the flag first makes the deletion below depend only on this merge.
            Me.unionCreated = False
            Me.CreateMTJ(MTJType)
            If Me.unionCreated Then
                For Each index In fids
                    Me.Delete(RealMTCNO, index)
                Next
            End If
            Me.SetInitState()
            Me.CadObj.Repaint(1)
        Else
            Me.KeyPress(0)
        End If
    End Sub

    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        Me.CadObj.GetSelectedObj()
        ' Each left click adds the picked objects to the running selection that RightClick later
        ' merges.
        Me.AddSelectObj(Me.CadObj.SelectFno, Me.CadObj.SelectFid, False)
    End Sub


    ''' <summary>
    ''' 重置状态
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Leave()
        Me.DeleteTempDrawing()
        Me.ClearState()
        Me.CadObj.Repaint(1)
    End Sub

    Private Sub CreateMTJ(type As Integer)
        ' Every object on the temporary layer feeds the closed-area search, including the lines
        ' drawn just before. Each polygon found becomes its own union, so separate outlines give
        ' separate objects. If no area is found, unionCreated stays False and the originals
        ' survive.
        Dim fno As Integer = GetRealCNO(BaseComponet.TCNO)
        Dim clo As New CloseClass
        Dim polygon() As Collection = Nothing

        Dim tempFids As Integer() = Nothing
        Me.CadObj.GetAllObjs(fno, tempFids)
        clo.CalParamByfids(Me.CadObj, fno, tempFids)
        clo.GetMaxCloseArea(Me.CadObj, polygon, Nothing)
        If polygon Is Nothing OrElse polygon.Length = 0 Then
            Me.CadObj.ClearSelected(True)
            Exit Sub
        End If
        Dim k As Integer
        For k = 0 To polygon.Length - 1
            Me.UnionMTJ(polygon(k), type)
        Next
        clo = Nothing
    End Sub
    Private Sub UnionMTJ(ByVal BoardPS As Collection, ByVal type As Integer)
        Dim polylinBlk() As PolyLineBlock = Nothing
        Dim arcBlk() As ArcBlock = Nothing
        Dim gtemp As GraphicsBlock = Nothing
        Dim lay As Integer
        ' Item 1 of BoardPS is skipped. Later items are UserPoints that point to boundary pieces
        ' by fno and fid, and any piece that is not a polyline is cast to ArcBlock.
        For i As Integer = 2 To BoardPS.Count
            gtemp = Me.CadObj.GetObjValue(CType(BoardPS(i), UserPoint).fno, CType(BoardPS(i), UserPoint).fid)
            If TypeOf (gtemp) Is PolyLineBlock Then
                If polylinBlk Is Nothing Then
                    ReDim polylinBlk(0)
                    polylinBlk(polylinBlk.Length - 1) = CType(gtemp, PolyLineBlock)
                Else
                    ' Each match grows the array by one and fills the new last slot, so a length
                    ' of 2 becomes 3 with the new item at index 2.
                    ReDim Preserve polylinBlk(polylinBlk.Length)
                    polylinBlk(polylinBlk.Length - 1) = CType(gtemp, PolyLineBlock)
                End If
            Else
                If arcBlk Is Nothing Then
                    ReDim arcBlk(0)
                Else
                    ReDim Preserve arcBlk(arcBlk.Length)
                End If
                arcBlk(arcBlk.Length - 1) = CType(gtemp, ArcBlock)
            End If
        Next
        If polylinBlk Is Nothing AndAlso arcBlk Is Nothing Then Exit Sub
        ' The new object gets a fresh layer-parameter entry as its status and a new fid. Its
        ' caption and pen code are looked up from the shared type.
        lay = LayParamClass.ApendLayParam()
        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal()
        rec.status = lay
        rec.type = type
        rec.caption = Func.DBOperationClass.GetNameByType(rec.type)
        Dim LayerCode As Integer = Func.DBOperationClass.GetLayPenCode(rec.type)
        AddUnion(Me.RealMTCNO, rec, Me.CadObj, polylinBlk, arcBlk, LayerCode, 0)
        Me.unionCreated = True
        ' The label uses the same pen code, and the point computed from the boundary pieces is
        ' passed as both of its positions.
        Dim pt As PointDouble = GetLabLoction(polylinBlk, arcBlk)
        Me.AddMTJFont(Me.RealMTFCNO, rec, Me.CadObj, pt, pt, LayerCode)
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' Any key resets the tool state.
        Me.ResetState()
    End Sub
End Class
