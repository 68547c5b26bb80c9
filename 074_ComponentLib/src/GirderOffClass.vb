''' <summary>
''' Moves selected girders sideways by a distance and redraws them together with the straight
''' girders that meet them at right angles. The tool works in phases held in SelectFlag, DirecFlag
''' and stepcount. First, left clicks collect girders and a right click ends the selection. Next,
''' the distance is typed or measured between two clicked points, and a last click gives the side to
''' move toward. That click runs CurGirChange and then OffGirder for each chosen girder, after which
''' SetInitState puts the tool back into selection. OffGirder rewrites the shapes on layers fno to
''' fno+3 and stores a new property record made by ApendGirderParam.
''' </summary>
Public Class GirderOffClass
    Inherits GirderClass

    ''' <summary>
    ''' True while girders are still being picked. A right click with a non-empty selection clears
    ''' it.
    ''' </summary>
    Dim SelectFlag As Boolean = True
    ''' <summary>
    ''' Set once the offset distance is known, so that the next left click is read as the direction
    ''' point.
    ''' </summary>
    Dim DirecFlag As Boolean = False
    ''' <summary>
    ''' Distance applied to every chosen girder, taken either from typed text or from two clicked
    ''' points.
    ''' </summary>
    Dim OffLength As Double = 0
    ''' <summary>
    ''' Counts clicks while the distance is measured: 0 before the first point and 1 after it.
    ''' </summary>
    Dim stepcount As Integer = 0
    Public Overrides Sub Init()
        SetInitState()
    End Sub
    ''' <summary>
    ''' Acts only while the distance is still awaited, and Value2 is never read. A numeric Value1
    ''' such as "250" becomes OffLength 250, and the tool switches to picking a direction.
    ''' </summary>
    Public Overrides Sub TextEnter(ByVal Value1 As String, ByVal Value2 As String)
        If DirecFlag = False Then
            ' Text that is not a number is ignored and the tool keeps waiting for a distance.
            If Not IsNumeric(Value1) Then Exit Sub
            DirecFlag = True
            OffLength = Value1
            CadObj.SetTipInfo(1, "请选择方向", "")
            CadObj.SetTool(CadLib.ToolInfo.SelectV, Nothing, True)
            CadObj.Repaint(1)
        End If
    End Sub
    ''' <summary>
    ''' Matters only during selection. With at least one girder selected it asks for the distance
    ''' with a text tool and a default of "0". With nothing selected it goes through KeyPress to
    ''' ResetState.
    ''' </summary>
    Public Overrides Sub RightClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If SelectFlag = False Then
            Exit Sub
        End If
        If CadObj.SelectFid Is Nothing = False AndAlso CadObj.SelectFid.Length > 0 Then
            CadObj.SetTipInfo(2, "请选择偏移的距离", "0")
            SelectFlag = False
            CadObj.SetTool(CadLib.ToolInfo.TextV, Nothing, True)
        Else
            KeyPress(0)
        End If
    End Sub
    Public Overrides Sub LeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If SelectFlag = True Then
            CadObj.GetSelectedObj()
            AddSelectObj(CadObj.SelectFno, CadObj.SelectFid, False)
        Else
            ' The distance is measured by clicks. The first click only advances stepcount. The
            ' second click turns the gap between TraceReal(0) and TraceReal(1) into OffLength, so
            ' (0,0) and (300,400) give 500.
            If DirecFlag = False Then
                If stepcount = 0 Then
                    CadObj.SetTipInfo(1, "下一点", "")
                    stepcount = 1
                    Exit Sub
                Else
                    DirecFlag = True
                    OffLength = Func.ComponentMath.CalcDistance(CadObj.TraceReal(0), CadObj.TraceReal(1))
                    CadObj.SetTipInfo(1, "请选择方向", "")
                    CadObj.SetTool(CadLib.ToolInfo.SelectV, Nothing, True)
                End If
            Else
                ' This is the direction click, and TraceReal(0) is the side the girders move
                ' toward. FilterFid narrows the selection to the ids returned in fid.
                Dim fid() As Integer = Nothing
                FilterFid(CadObj.SelectFid, fid)
                If fid Is Nothing = False AndAlso fid.Length > 0 Then
                    ' NewStep runs once for the whole batch, and only when something is left after
                    ' filtering.
                    CadObj.NewStep()
                    For k As Integer = 0 To fid.Length - 1
                        Dim rec As New CadLib.GraphyRec
                        CadObj.GetRecByfid(RealLCNO, fid(k), rec)
                        ' CurGirChange runs before OffGirder so that neighbours are looked up
                        ' while the girder still sits at its old place, where their ends touch it.
                        CurGirChange(RealLCNO, fid(k), OffLength, CadObj.TraceReal(0))
                        OffGirder(RealLCNO, fid(k), OffLength, CadObj.TraceReal(0), rec.type)
                    Next
                End If
                ' Whether or not anything was moved, the tool returns to girder selection.
                SetInitState()
                CadObj.Repaint(1)
            End If
        End If
    End Sub
    Public Overrides Sub Leave()
        GirderAttribute.Close()
        DeleteTempDrawing()
        ClearState()
        CadObj.Repaint(1)
    End Sub
    Public Overrides Sub KeyPress(ByVal key As Integer)
        ResetState()
    End Sub
    ''' <summary>
    ''' Moves one girder by OffLength toward outpt and rewrites its shapes. rec.status leads to the
    ''' old property record, whose heights, labels and orientation point are copied into a new
    ''' record. type selects the girder width used for the outline.
    ''' </summary>
    Public Sub OffGirder(ByVal fno As Integer, ByVal fid As Integer, ByVal OffLength As Double, ByVal outpt As CadLib.PointDouble, ByVal type As Integer)
        Dim rec As New CadLib.GraphyRec
        Dim graphy As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)
        If graphy Is Nothing Then
            Return
        End If
        Dim layer As Integer = 0
        Dim sld As Integer = 0
        Dim oldipobj As CadLib.PointDouble
        Dim oldiplab As String
        Dim outipobj As CadLib.PointDouble
        Dim outiplab As String
        Dim outhigh As String
        Dim outepitaxy As String
        Dim oldproper As Integer
        ' Reads the layer id from the item record that rec.status points to, then uses it to fetch
        ' the old property values.
        Func.LayParamClass.Getlay_cpt_itemIds(rec.status, layer, 0, 0, sld)
        oldproper = 0
        oldipobj = Nothing
        oldiplab = ""
        outipobj = Nothing
        outiplab = ""
        outhigh = ""
        outepitaxy = Nothing
        Func.LayParamClass.Getlay_cpt_property(layer, oldipobj, oldiplab, outipobj, outiplab, outepitaxy, outhigh, oldproper)
        ' pointtunnel is the full girder width, and only half of it is used when building
        ' outlines.
        Dim pointtunnel As Integer = Func.GraphySizeClass.GetGirderWidth(Func.DBOperationClass.GetPubId(type), Func.DBOperationClass.GetGraphytype(Func.DBOperationClass.GetPubId(type)))
        If TypeOf graphy Is CadLib.PolyLineBlock Then
            Dim line As CadLib.PolyLineBlock = graphy
            Dim pt1 As CadLib.PointDouble = line.ps(0)
            Dim pt2 As CadLib.PointDouble = line.ps(1)
            ' Every later shape is built from pt1 and pt2 as they stand after this call, which is
            ' given OffLength and outpt.
            Func.ComponentMath.GetLinePoint(pt1, pt2, OffLength, outpt)
            Dim ptdouble() As CadLib.PointDouble = Nothing
            Dim ptFont() As CadLib.PointDouble = Nothing
            ' Gives the centre line in ptdouble and the outline points in ptFont, placed half a
            ' width from the centre.
            Func.GraphySizeClass.GetGirderPs(pt1, pt2, CInt(pointtunnel / 2), ptdouble, ptFont)
            Dim propertyid As Integer = 0
            ' When oldproper is 1, no endpoints are stored. Otherwise the end matching the old
            ' orientation point is stored first, so if that point sat on ps(0), pt1 leads. With no
            ' old point, Nothing is passed for both ends.
            If oldproper = 1 Then
                propertyid = ApendGirderParam(oldproper, Nothing, oldiplab, Nothing, outiplab, outhigh)
            ElseIf Func.ComponentMath.IsPtDblNothing(oldipobj) = False Then
                If Func.ComponentMath.IsSamePoint(oldipobj, line.ps(0)) = True Then
                    propertyid = ApendGirderParam(oldproper, pt1, oldiplab, pt2, outiplab, outhigh)
                Else
                    propertyid = ApendGirderParam(oldproper, pt2, oldiplab, pt1, outiplab, outhigh)
                End If
            Else
                propertyid = ApendGirderParam(oldproper, Nothing, oldiplab, Nothing, outiplab, outhigh)
            End If
            ' The new property id replaces status, so the record refers to the copied property
            ' from now on.
            rec.status = propertyid
            rec.fid = fid

            ' Layer fno gets the centre line, fno+1 the outline, fno+2 the caption and fno+3 the
            ' type description.
            EditLine(fno, rec, CadObj, ptdouble(0), ptdouble(1))
            EditLines(fno + 1, rec, CadObj, ptFont) ' 名称
            ' The caption offset is the distance between ptFont(1) and ptFont(2), and the
            ' description sits one FontSize less. With a distance of 300 and a FontSize of 50,
            ' they sit at 300 and 250.
            EditLineFont(fno + 2, rec, CadObj, ptdouble(0), ptdouble(1), CInt(Func.ComponentMath.CalcDistance(ptFont(1), ptFont(2))))
            ' The caption is swapped for the type description before the last edit, so layer fno+3
            ' receives that text.
            rec.caption = Func.DBOperationClass.GetdescriptByType(rec.type)
            EditLineFont(fno + 3, rec, CadObj, ptdouble(0), ptdouble(1), CInt(Func.ComponentMath.CalcDistance(ptFont(1), ptFont(2))) - FontSize)
        ElseIf TypeOf graphy Is CadLib.ArcBlock Then
            Dim arc As CadLib.ArcBlock = graphy
            Dim arcmid As CadLib.PointDouble = Func.ComponentMath.GetOriginPtByMbr(arc.DblMbr)
            Dim radius As Double = Func.ComponentMath.GetRadiusByMbr(arc.DblMbr)
            ' The angles are mirrored and swapped. A stored StartAng of 30 and EndAng of 90 give
            ' startng 270 and endang 330.
            Dim startng As Double = 360 - arc.EndAng
            Dim endang As Double = 360 - arc.StartAng
            ' pt1 and pt2 are the old arc ends and serve only to match the orientation point.
            Dim pt1 As CadLib.PointDouble = Func.ComponentMath.GetExtendPt(arcmid, startng, radius)
            Dim pt2 As CadLib.PointDouble = Func.ComponentMath.GetExtendPt(arcmid, endang, radius)
            ' The side is chosen by whether outpt lies inside the circle: inside shrinks the
            ' radius and outside grows it. With radius 1000 and offset 200, inside gives 800 and
            ' outside 1200. With radius 150 and offset 200, an inside click leaves the arc
            ' unchanged.
            Dim olddist As Double = Func.ComponentMath.CalcDistance(arcmid, outpt)
            If olddist < radius Then
                If radius <= OffLength Then
                    Exit Sub
                End If
                radius = radius - OffLength
            Else
                radius = radius + OffLength
            End If

            Dim propertyid As Integer = 0
            If oldproper = 1 Then
                propertyid = ApendGirderParam(oldproper, Nothing, oldiplab, Nothing, outiplab, outhigh)
            ElseIf Func.ComponentMath.IsPtDblNothing(oldipobj) = False Then
                ' The new ends at the new radius keep the same order as the matched old end.
                Dim ptt1 As CadLib.PointDouble = Func.ComponentMath.GetExtendPt(arcmid, startng, radius)
                Dim ptt2 As CadLib.PointDouble = Func.ComponentMath.GetExtendPt(arcmid, endang, radius)
                If Func.ComponentMath.IsSamePoint(oldipobj, pt1) = True Then
                    propertyid = ApendGirderParam(oldproper, ptt1, oldiplab, ptt2, outiplab, outhigh)
                Else
                    propertyid = ApendGirderParam(oldproper, ptt2, oldiplab, ptt1, outiplab, outhigh)
                End If
            Else
                propertyid = ApendGirderParam(oldproper, Nothing, oldiplab, Nothing, outiplab, outhigh)
            End If
            rec.status = propertyid
            rec.fid = fid
            ' The outline is two arcs half a width inside and outside the centre radius. Two
            ' straight lines join their matching ends.
            Dim lines(1) As CadLib.PolyLineBlock
            Dim arr(1) As CadLib.ArcBlock
            EditArc(fno, rec, CadObj, arcmid, radius, startng, endang)

            Dim pt1s() As CadLib.PointDouble = Nothing
            Dim pt2s() As CadLib.PointDouble = Nothing
            Func.ComponentMath.GetArcTowPs(arcmid, radius - pointtunnel / 2, startng, endang, pt1s)
            Func.ComponentMath.GetArcTowPs(arcmid, radius + pointtunnel / 2, startng, endang, pt2s)
            lines(0) = LineObj(pt1s(0), pt2s(0))
            lines(1) = LineObj(pt1s(1), pt2s(1))

            arr(0) = ArcObj(arcmid, radius - pointtunnel / 2, startng, endang)
            arr(1) = ArcObj(arcmid, radius + pointtunnel / 2, startng, endang)
            EditUnion(fno + 1, rec, CadObj, lines, arr)

            ' One text block serves both labels. The first shows the existing caption at a radial
            ' offset of 200 plus half the width, and the second shows the type description one
            ' FontSize closer.
            Dim gArctxt As New CadLib.TextObjectBlock
            gArctxt.TextStr = rec.caption
            gArctxt.TextSize = FontSize
            CalcArcLabPos(gArctxt, arcmid, radius, startng, endang, FontSize, 200 + CInt(pointtunnel / 2))
            CadObj.EditObject(fno + 2, rec.fid, gArctxt, rec)
            gArctxt.TextStr = Func.DBOperationClass.GetdescriptByType(rec.type)
            gArctxt.TextSize = FontSize
            CalcArcLabPos(gArctxt, arcmid, radius, startng, endang, FontSize, 200 + CInt(pointtunnel / 2) - FontSize)
            rec.caption = Func.DBOperationClass.GetdescriptByType(rec.type)
            CadObj.EditObject(fno + 3, rec.fid, gArctxt, rec)
        End If
    End Sub

    ''' <summary>
    ''' The four layer numbers in CNOArry are handed to the pick-up tool. The flags, click count,
    ''' trace points and selection are all reset for the next command.
    ''' </summary>
    Private Sub SetInitState()
        CadObj.SetTipInfo(1, "请选择梁", "")
        ReDim CNOArry(3)
        CNOArry(0) = RealLCNO
        CNOArry(1) = RealLCNO1
        CNOArry(2) = RealLFCNO
        CNOArry(3) = RealMSCNO
        CadObj.SetTool(CadLib.ToolInfo.PickUp, CNOArry, True)
        CadObj.SetCursor(CadLib.CursorType.DEFAULT_CR)
        DirecFlag = False
        SelectFlag = True
        stepcount = 0
        CadObj.ResetTracePS()
        CadObj.ClearSelected(True)
        CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Rebuilds the straight girders that meet this one at right angles. Each such neighbour is
    ''' deleted and redrawn by DrawGirder with its own type, with the touching end moved by
    ''' OffLength. Arcs yield no neighbours here.
    ''' </summary>
    Private Sub CurGirChange(ByVal gfno As Integer, ByVal gfid As Integer, ByVal OffLength As Double, ByVal outpt As CadLib.PointDouble)
        Dim tmpgfid() As Integer = Nothing
        GetOffGirCurGir(gfno, gfid, tmpgfid)
        ' Nothing means no perpendicular neighbour was found.
        If tmpgfid Is Nothing = True Then
            Exit Sub
        End If
        Dim graphy As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno, gfid)
        If TypeOf graphy Is CadLib.PolyLineBlock Then
            Dim curline As CadLib.PolyLineBlock = graphy
            For j As Integer = 0 To tmpgfid.Length - 1

                Dim rec As New CadLib.GraphyRec
                Dim offgraphy As CadLib.GraphicsBlock = CadObj.GetObjValue(gfno, tmpgfid(j), rec)
                If offgraphy Is Nothing = True Then
                    ' A neighbour that cannot be read ends the whole loop, and later neighbours
                    ' keep their old shape.
                    Exit Sub
                End If
                If TypeOf offgraphy Is CadLib.PolyLineBlock Then
                    Delete(gfno, tmpgfid(j))
                    Dim offline As CadLib.PolyLineBlock = offgraphy
                    Dim pos As Integer
                    ' pos records which end of the neighbour lies on the current girder.
                    If Func.ComponentMath.IsOnSect(offline.ps(0), curline.ps(0), curline.ps(1)) Then
                        pos = 0
                    Else
                        pos = 1
                    End If
                    Dim outpt1 As CadLib.PointDouble = offline.ps(0)
                    Dim outpt2 As CadLib.PointDouble = offline.ps(1)
                    ' NorPt is the foot of the perpendicular from outpt onto the neighbour. Take a
                    ' neighbour from (1000,0) to (1000,500) and a click at (500,200). The foot is
                    ' (1000,200) and lies on the segment, so the touching end gets the negative
                    ' distance. A click at (500,-200) takes the positive branch.
                    Dim NorPt As CadLib.PointDouble = Func.ComponentMath.NormalLineInterSect(outpt, outpt1, outpt2)
                    If Func.ComponentMath.IsOnSect(NorPt, outpt1, outpt2) = True Then
                        If pos = 0 Then
                            outpt1 = Func.ComponentMath.GetExtendPt(outpt2, outpt1, -OffLength)
                        Else
                            outpt2 = Func.ComponentMath.GetExtendPt(outpt1, outpt2, -OffLength)
                        End If
                    Else
                        If pos = 0 Then
                            outpt1 = Func.ComponentMath.GetExtendPt(outpt2, outpt1, OffLength)
                        Else
                            outpt2 = Func.ComponentMath.GetExtendPt(outpt1, outpt2, OffLength)
                        End If

                    End If
                    DrawGirder(outpt1, outpt2, rec.type)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Collects in temGfid the ids of straight girders on the same layer that have one end on the
    ''' current girder and meet it at 90 degrees. The array is left untouched when none match.
    ''' </summary>
    Private Sub GetOffGirCurGir(ByVal curGfno As Integer, ByVal curGfid As Integer, ByRef temGfid() As Integer)
        Dim curgraphy As CadLib.GraphicsBlock = CadObj.GetObjValue(curGfno, curGfid)
        If curgraphy Is Nothing = True Then
            Exit Sub
        End If
        If TypeOf curgraphy Is CadLib.PolyLineBlock Then
            Dim curline As CadLib.PolyLineBlock = curgraphy
            Dim Mbr As New CadLib.MBRVar
            Func.LayerObjectClass.GetMbrValue(curgraphy, Mbr)
            Dim tmpfid() As Integer = Nothing
            ' Candidates come only from the current girder's bounding box, so a neighbour must
            ' reach into it.
            CadObj.GetLayerObj(curGfno, Mbr.XMin, Mbr.YMin, Mbr.XMax, Mbr.YMax, tmpfid, True)
            If tmpfid Is Nothing = True Then
                Exit Sub
            End If
            For j As Integer = 0 To tmpfid.Length - 1
                If tmpfid(j) <> curGfid Then
                    Dim tmpgraphy As CadLib.GraphicsBlock = CadObj.GetObjValue(curGfno, tmpfid(j))
                    If TypeOf tmpgraphy Is CadLib.PolyLineBlock Then
                        Dim tmpline As CadLib.PolyLineBlock = tmpgraphy
                        If Func.ComponentMath.IsOnSect(tmpline.ps(0), curline.ps(0), curline.ps(1)) Then
                            Dim cornerang As Double = 0
                            ' The angle is taken at the neighbour's touching end, toward the
                            ' current girder's end that differs from that point. For the current
                            ' line (0,0)-(1000,0) and the neighbour (1000,0)-(1000,500), the angle
                            ' between (1000,500) and (0,0) at (1000,0) is 90.
                            If Func.ComponentMath.IsSamePoint(curline.ps(0), tmpline.ps(0)) = True Then
                                cornerang = Func.ComponentMath.GetConnerAngle(tmpline.ps(1), curline.ps(1), tmpline.ps(0))
                            Else
                                cornerang = Func.ComponentMath.GetConnerAngle(tmpline.ps(1), curline.ps(0), tmpline.ps(0))
                            End If
                            ' An angle within 0.01 of 90 counts as perpendicular.
                            If Math.Abs(cornerang - 90) < 0.01 Then
                                If temGfid Is Nothing = True Then
                                    ReDim temGfid(0)
                                Else
                                    ' The array grows by one slot for each match, and the new id
                                    ' goes into the last slot.
                                    ReDim Preserve temGfid(temGfid.Length)
                                End If
                                temGfid(temGfid.Length - 1) = tmpfid(j)
                            End If
                        ElseIf Func.ComponentMath.IsOnSect(tmpline.ps(1), curline.ps(0), curline.ps(1)) Then
                            Dim cornerang As Double = 0
                            If Func.ComponentMath.IsSamePoint(curline.ps(0), tmpline.ps(1)) = True Then
                                cornerang = Func.ComponentMath.GetConnerAngle(tmpline.ps(0), curline.ps(1), tmpline.ps(1))
                            Else
                                cornerang = Func.ComponentMath.GetConnerAngle(tmpline.ps(0), curline.ps(0), tmpline.ps(1))
                            End If
                            If Math.Abs(cornerang - 90) < 0.01 Then
                                If temGfid Is Nothing = True Then
                                    ReDim temGfid(0)
                                Else
                                    ReDim Preserve temGfid(temGfid.Length)
                                End If
                                temGfid(temGfid.Length - 1) = tmpfid(j)
                            End If
                        End If
                    End If
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Takes the next free ids of three tables and links them in a new item row. It then writes the
    ''' property row, holding only the flag when IsProper is 1 and otherwise the heights and the
    ''' coordinates of pt1 and pt2. It returns the item id, which callers store in rec.status.
    ''' </summary>
    Private Function ApendGirderParam(ByVal IsProper As Integer, _
    ByVal pt1 As CadLib.PointDouble, ByVal upheight1 As String, _
    ByVal pt2 As CadLib.PointDouble, ByVal upheight2 As String, _
    ByVal zcdheight As String) As Integer
        Dim prperid As Integer = 0
        Dim groupid As Integer = 0
        Dim layerid As Integer = 0
        prperid = Func.LayParamClass.GetLay_cpt_itemNextId()
        layerid = Func.LayParamClass.GetLay_cpt_propertyNextId()
        groupid = Func.LayParamClass.GetLay_ParamNextId()
        Func.LayParamClass.Insertlay_cpt_item(prperid, layerid, 0, 0, groupid)
        If IsProper = 1 Then
            Func.LayParamClass.Insertlay_cpt_property(layerid, IsProper)
        Else
            Func.LayParamClass.Insertlay_cpt_property(layerid, IsProper, upheight1, upheight2, "", zcdheight, pt1.X, pt1.Y, pt2.X, pt2.Y)
        End If

        Return prperid
    End Function
End Class
