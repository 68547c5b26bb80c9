''' <summary>
''' Merges selected slabs into new ones. Left clicks collect slabs; a right click needs at least
''' two, all with the first one's type and top and bottom heights. Each outline is drawn onto the
''' real TCNO layer through GirderBreakClass, and the largest closed areas on that layer become new
''' slabs of the same type. The originals are then deleted. A failed check shows a message and
''' SetInitState resets the selection, so outlines must be drawn before CreateDrawBoard reads that
''' layer.
''' </summary>
Public Class UnionBoardClass
    Inherits BoardClass

    Public Overrides Sub Init()
        InitLayer("临时图层")
        SetInitState()
    End Sub

    ''' <summary>
    ''' Makes RealPBCNO and RealPBFCNO visible and limits the arrow tool to them. It also clears the
    ''' selection and temporary drawing, and runs after every merge outcome.
    ''' </summary>
    Private Sub SetInitState()
        ReDim CNOArry(1)
        CNOArry(0) = RealPBCNO
        CNOArry(1) = RealPBFCNO
        Func.LayerVisibleClass.SetLayerVisible(CadObj, CNOArry, True)

        CadObj.SetTipInfo(CadLib.TipType.ShowHelp, "请选择板", "")
        CadObj.SetTool(CadLib.ToolInfo.Arrow, CNOArry, True)
        CadObj.SetCursor(CadLib.CursorType.Arrow)

        CadObj.ClearSelected(True)
        DeleteTempDrawing()
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' The bottom is the top minus the slab thickness for the record's type. For example, a top of
    ''' 3000 with thickness 120 gives a bottom of 2880.
    ''' </summary>
    Public Sub GetBoardUDheight(ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, ByRef upheight As Integer, ByRef downHeight As Integer)
        upheight = Func.UpDownHeightClass.GetCptUpHeight(CadObj, fno, fid, floorheight)
        Dim ply As Integer
        Dim rec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)
        ply = Func.GraphySizeClass.GetPly(rec.type)
        downHeight = upheight - ply
    End Sub

    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If CadObj.SelectFid Is Nothing Then
            KeyPress(0)
            Exit Sub
        End If
        Dim fidarry As Integer() = Nothing
        FilterFid(CadObj.SelectFid, fidarry)
        If fidarry Is Nothing Then
            KeyPress(0)
            Exit Sub
        End If
        ' With fewer than two slabs it exits without resetting, so the user can keep adding to the
        ' selection.
        If fidarry.Length < 2 Then
            Exit Sub
        End If

        Dim floorheight As Integer
        Dim upheight As Integer
        Dim fid As Integer

        Dim rec2 As New CadLib.GraphyRec
        Dim typ As Integer = 0
        CadObj.GetRecByfid(RealPBCNO, fidarry(0), rec2)
        typ = rec2.type
        ' One floor height from the current paper's layer is used for every height comparison.
        floorheight = Func.PaperClass.GetFloorHeight(Func.PaperClass.Getlayerfrom(CadObj.CurPaper))

        Dim selectfid0downHeight, selectfid0upHeight, downheight1 As Integer
        selectfid0upHeight = 0
        selectfid0downHeight = 0
        GetBoardUDheight(RealPBCNO, fidarry(0), floorheight, selectfid0upHeight, selectfid0downHeight)
        Dim i, j As Integer
        Dim pb, node As CadLib.GraphicsBlock
        ' Each later slab is compared with the first; the first mismatch aborts before anything is
        ' drawn.
        For j = 1 To fidarry.Length - 1
            CadObj.GetRecByfid(RealPBCNO, fidarry(j), rec2)
            If rec2.type <> typ Then
                MsgBox("板类型不同不能合并！")
                SetInitState()
                Return
            End If
            upheight = 0
            downheight1 = 0
            GetBoardUDheight(RealPBCNO, fidarry(j), floorheight, upheight, downheight1)
            If selectfid0upHeight <> upheight OrElse selectfid0downHeight <> downheight1 Then
                MsgBox("板标高不同不能合并！")
                SetInitState()
                Return
            End If
        Next

        fid = 0
        Dim breakobj As New Func.GirderBreakClass
        breakobj.CadObj = CadObj
        ' Outlines go onto the same layer that CreateDrawBoard reads.
        breakobj.fno = Me.GetRealCNO(BaseComponet.TCNO)
        For Each fid In fidarry
            pb = CadObj.GetObjValue(RealPBCNO, fid)
            If pb Is Nothing Then
                Continue For
            End If
            If TypeOf pb Is CadLib.PolyLineBlock Then
                ' Consecutive point pairs are joined, so n points give n-1 segments, with no
                ' segment from last back to first.
                For i = 0 To CType(pb, CadLib.PolyLineBlock).ps.Length - 2 '遍历全部点
                    breakobj.DrawLine(CType(pb, CadLib.PolyLineBlock).ps(i), CType(pb, CadLib.PolyLineBlock).ps(i + 1), 0)
                Next
            ElseIf TypeOf pb Is CadLib.UnionBlock Then
                ' The union's data collection starts at 1. Line nodes use only their first two
                ' points, and other nodes are drawn as arcs.
                For i = 1 To CType(pb, CadLib.UnionBlock).data.Count
                    node = CType(pb, CadLib.UnionBlock).data.Item(i)
                    If TypeOf node Is CadLib.PolyLineBlock Then
                        breakobj.DrawLine(CType(node, CadLib.PolyLineBlock).ps(0), CType(node, CadLib.PolyLineBlock).ps(1), 0)
                    Else
                        ' Centre and radius come from the bounding rectangle, and the angles are
                        ' mirrored. A start of 30 and end of 90 become 270 to 330.
                        breakobj.DrawArc(Func.ComponentMath.GetOriginPtByMbr(node.DblMbr), Func.ComponentMath.GetRadiusByMbr(node.DblMbr), 360 - CType(node, CadLib.ArcBlock).EndAng, 360 - CType(node, CadLib.ArcBlock).StartAng, 0)
                    End If
                Next

            End If
        Next
        CadObj.NewStep()

        ' If no closed area forms, the original slabs are kept.
        If Not CreateDrawBoard(typ, RealPBCNO, fidarry(0)) Then
            SetInitState()
            Return
        End If

        ' Originals are deleted only after the new slabs exist.
        For Each fid In fidarry
            MyBase.Delete(RealPBCNO, fid)
        Next
        SetInitState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        CadObj.GetSelectedObj()
        ' A left click only adds picks to the selection; the merge waits for a right click.
        AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, False)
    End Sub

    Public Overrides Sub Leave()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Builds one slab for each largest closed area found on the temporary layer. If no area is
    ''' found, only the selection is cleared and False is returned.
    ''' </summary>
    Private Function CreateDrawBoard(ByVal type As Integer, ByVal selectfno As Integer, ByVal selectfid As Integer) As Boolean
        Dim Close As New Func.CloseClass
        Dim cloObjs() As Collection = Nothing, HoleObjs As Collection() = Nothing '接收闭合区域函数的返回值
        Dim unionblock As CadLib.UnionBlock = Nothing
        Dim pt As CadLib.PointDouble
        Dim fno, j As Integer
        Dim objs As Integer() = Nothing
        fno = Me.GetRealCNO(BaseComponet.TCNO)
        ' Every object on the layer is used, not only outlines drawn by this merge.
        CadObj.GetAllObjs(fno, objs)
        Close.CalParamByfids(CadObj, fno, objs)
        Close.GetMaxCloseArea(CadObj, cloObjs, HoleObjs)
        If cloObjs Is Nothing OrElse cloObjs.Length = 0 Then
            CadObj.ClearSelected(True)
            Return False
        End If
        For j = 0 To cloObjs.Length - 1
            unionblock = Nothing
            Close.UnionPsToUnion(CadObj, cloObjs(j), unionblock)
            pt = GetLabLoction(unionblock)
            ' Each area's label point is passed with the first selected slab as the reference.
            ApendBoard(unionblock, pt, type, selectfno, selectfid)
        Next
        Close = Nothing
        Return True
    End Function

    Public Overrides Sub KeyPress(ByVal key As Integer)
        ' The key value is ignored and the state is always reset.
        ResetState()
    End Sub

End Class
