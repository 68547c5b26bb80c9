' Draws, edits and deletes linear members made of straight segments or arcs, each kept on four
' layers: centre line, inner edge, outer edge, and a text label. Each operation first calls
' InitAdjust to create a fresh AdjustClass1 in the shared field Ad and loads the input segment or
' arc into it. It then runs the adjuster's break and adjust steps, and ApendTTJ or EditTTJ reads
' its SelectFids/ArcSelectFids and geometry arrays to append new pieces and delete the members
' they replace. AddCloseLine then caps free ends on the inner-edge layer, and the normal path ends
' by setting Ad back to Nothing. Parameter records come from LayParamClass and widths from
' GetTTJPly.
Imports CadLib
Imports Func

Public Class BaseClass
    Inherits BaseComponet

    ''' <summary>
    ''' Shared base layer numbers. The real layers they map to receive centre lines, inner edges
    ''' plus end caps, outer edges and labels, in that order. CopyObj and the arc and redraw paths
    ''' address the last three as the first plus 1, 2 and 3, so the four real layers are treated as
    ''' consecutive.
    ''' </summary>
    Public Shared TJCNO As Integer = 801
    Public Shared TJCNO1 As Integer = 802
    Public Shared TJCNO2 As Integer = 803
    Public Shared TJFCNO As Integer = 804
    ''' <summary>
    ''' Real layer numbers, resolved once per instance by the inherited GetRealCNO. DrawTJ,
    ''' CopyDrawTTJ, ChangeNameTJ and both AddCloseLine overloads use these, while the arc and
    ''' redraw routines take their layers from an fno argument.
    ''' </summary>
    Public RealTJCNO As Integer = GetRealCNO(TJCNO)
    Public RealTJCNO1 As Integer = GetRealCNO(TJCNO1)
    Public RealTJCNO2 As Integer = GetRealCNO(TJCNO2)
    Public RealTJFCNO As Integer = GetRealCNO(TJFCNO)
    ''' <summary>
    ''' Working adjuster shared by every drawing path. InitAdjust replaces it, and the helpers
    ''' ApendTTJ, EditTTJ and the drawing sequence read it, so it is only meaningful between an
    ''' InitAdjust call and the point where a routine resets it to Nothing.
    ''' </summary>
    Dim Ad As AdjustClass1 = Nothing
    ''' <summary>
    ''' Text height copied into every label TextObjectBlock built in DeleteTTJ and EditTTJ, and also
    ''' passed to CalcArcLabPos when an arc label is recomputed.
    ''' </summary>
    Public FontSize As Integer = 200
    ''' <summary>
    ''' Draws a new straight member from pt1 to pt2 with empty parameter records. The adjuster
    ''' splits and trims it against members already present, ApendTTJ writes the resulting pieces,
    ''' and AddCloseLine caps any end left free. No repaint is requested here.
    ''' </summary>
    Public Sub DrawTJ(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        ' InitAdjust must run first because it creates the Ad object that every following line
        ' uses. Type 0 passed here would later make AddCloseLine do nothing.
        Me.InitAdjust(type, Me.RealTJCNO, Me.RealTJCNO1, Me.RealTJCNO2, Me.RealTJFCNO)
        ' rPS holds exactly the two end points of the input segment; ReDim with upper bound 1
        ' gives indices 0 and 1.
        ReDim Me.Ad.rPS(1)
        Me.Ad.rPS(0) = pt1
        Me.Ad.rPS(1) = pt2
        ' The order YCLLine, LineBreak, Adjust is kept on every straight-line path. ApendTTJ
        ' afterwards reads SelectFids, SelectTypes and the MediPs/InnerPs/OuterPs pairs of Ad, so
        ' it must follow these three calls.
        Me.Ad.YCLLine()
        Me.Ad.LineBreak()
        Me.Ad.Adjust()
        Me.ApendTTJ()
        ' Capping runs after the pieces are written, so that the end-point search on the centre
        ' layer already sees the new lines when it counts how many members meet each end.
        Me.AddCloseLine(pt1, pt2, type)
        Me.Ad = Nothing
    End Sub
    ''' <summary>
    ''' Same drawing sequence as DrawTJ, but each new piece carries a parameter record derived from
    ''' the existing parameter id passed as id. The method then repaints the view.
    ''' </summary>
    Public Sub CopyDrawTTJ(ByVal fno As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer, ByVal id As Integer)
        Me.InitAdjust(type, Me.RealTJCNO, Me.RealTJCNO1, Me.RealTJCNO2, Me.RealTJFCNO)
        ReDim Me.Ad.rPS(1)
        Me.Ad.rPS(0) = pt1
        Me.Ad.rPS(1) = pt2
        Me.Ad.YCLLine()
        Me.Ad.LineBreak()
        Me.Ad.Adjust()
        Dim upheight1 As String = ""
        Dim upheight2 As String = ""
        Dim downheight As String = ""
        Dim remark As String = ""
        Dim IsProper As Integer = 0
        Dim UpPt1 As PointDouble = Nothing, UpPt2 As PointDouble
        Dim theRec As New GraphyRec
        ' Kind 0 means no stored heights, so IsProper becomes 1 and all heights stay empty. Kind 1
        ' stores one upper height for the whole member. Kind 2 stores an upper height and a point
        ' for each end. Any other kind, or a failed lookup, leaves the method before anything is
        ' written, with Ad still set.
        Dim PropeType As Integer = LayParamClass.GetProperType(id)
        Select Case PropeType
            Case 0
                IsProper = 1
            Case 1
                If LayParamClass.GetLayParam(id, type, upheight1, downheight, remark) = False Then
                    Exit Sub
                End If
                ' A single upper height is copied to the second end so EditTTJ can always treat
                ' the member as two-ended.
                upheight2 = upheight1
            Case 2
                If LayParamClass.GetLayParam(New PolyLineBlock(), id, UpPt1, upheight1, UpPt2, upheight2, downheight, remark) = False Then
                    Exit Sub
                End If
            Case Else
                Exit Sub
        End Select
        ' EditTTJ turns the heights gathered above into a new parameter record for each piece
        ' created from the input.
        Me.EditTTJ(UpPt1, upheight1, UpPt2, upheight2, downheight, IsProper)
        Me.AddCloseLine(pt1, pt2, type)
        Me.Ad = Nothing
        ' Repaint argument 1 is also used by the other routines here after they finish writing.
        Me.CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Arc counterpart of CopyDrawTTJ. The four layers are fno to fno+3, and the arc centre may be
    ''' shifted by GetOriginPtByMLR according to the alignment chosen on the assistant form before
    ''' the adjuster sees it.
    ''' </summary>
    Public Sub CopyDrawArcTTJ(ByVal fno As Integer, ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal type As Integer, ByVal id As Integer)
        Me.InitAdjust(type, fno, fno + 1, fno + 2, fno + 3)
        Me.Ad.rArcs.OriginPt = OriginPt
        Me.Ad.rArcs.Radius = Radius
        Me.Ad.rArcs.StartAngle = StartAngle
        Me.Ad.rArcs.EndAngle = EndAngle
        ' The shift has to happen before YCLArc, so that the broken and adjusted arcs are built
        ' around the moved centre.
        Me.GetOriginPtByMLR(Me.Ad.rArcs, type)
        Me.Ad.YCLArc()
        Me.Ad.ArcBreak()
        Me.Ad.Adjust()
        Dim upheight1 As String = ""
        Dim upheight2 As String = ""
        Dim downheight As String = ""
        Dim remark As String = ""
        Dim IsProper As Integer = 0
        Dim UpPt1 As PointDouble = Nothing, UpPt2 As PointDouble = Nothing

        Dim PropeType As Integer = LayParamClass.GetProperType(id)
        Select Case PropeType
            Case 0
                IsProper = 1
            Case 1
                If LayParamClass.GetLayParam(id, type, upheight1, downheight, remark) = False Then
                    Exit Sub
                End If
                upheight2 = upheight1
            Case 2

                If LayParamClass.GetLayParam(New PolyLineBlock(), id, UpPt1, upheight1, UpPt2, upheight2, downheight, remark) = False Then
                    Exit Sub
                End If
            Case Else
                Exit Sub
        End Select
        Me.EditTTJ(UpPt1, upheight1, UpPt2, upheight2, downheight, IsProper)

        ' End caps are computed from the OriginPt argument as passed in, not from the shifted
        ' centre stored in Ad.rArcs.
        Me.AddCloseLine(OriginPt, Radius, StartAngle, EndAngle, type)
        Me.Ad = Nothing
    End Sub
    ''' <summary>
    ''' Deleting a member means removing it and re-joining its neighbours, which DeleteTTJ does.
    ''' </summary>
    Public Overrides Function Delete(ByVal fno As Integer, ByVal fid As Integer) As Boolean
        Me.DeleteTTJ(fno, fid)
    End Function
    ''' <summary>
    ''' Removes the member with id fid from layer base fno and repairs what met it. GatherInterLine
    ''' and LineDeleteAdjust decide the fate of each neighbour: a negative entry in
    ''' SelectFids/ArcSelectFids is removed from all four layers, and a positive one is rewritten in
    ''' place with new geometry and a new label.
    ''' </summary>
    Public Sub DeleteTTJ(ByVal fno As Integer, ByVal fid As Integer)
        Dim theRec As New GraphyRec
        Me.CadObj.GetRecByfid(fno, fid, theRec)
        ' A record type of -1 stops the method before any adjuster is created, so nothing else
        ' changes.
        If theRec.type = -1 Then
            Exit Sub
        End If
        Me.InitAdjust(0, fno, fno + 1, fno + 2, fno + 3)
        Me.Ad.GatherInterLine(fid)
        Me.Ad.LineDeleteAdjust()
        Dim theline As New PolyLineBlock
        ReDim theline.ps(1)
        Dim txt As New TextObjectBlock
        txt.TextSize = Me.FontSize
        If Me.Ad.SelectFids IsNot Nothing Then
            For i As Integer = 0 To Me.Ad.SelectFids.Length - 1
                ' Straight piece i keeps its two end points at indices 2i and 2i+1 of the point
                ' arrays; for example, i = 3 uses MediPs(6) and MediPs(7).
                Dim j As Integer = 2 * i
                If Me.Ad.SelectFids(i) <> 0 Then
                    ' A negative entry holds the fid to delete as its magnitude; for example, -57
                    ' removes fid 57 from the centre, edge and label layers.
                    If Me.Ad.SelectFids(i) < 0 Then
                        Me.CadObj.DeleteObject(Me.Ad.fno, -Me.Ad.SelectFids(i))
                        Me.CadObj.DeleteObject(Me.Ad.fno1, -Me.Ad.SelectFids(i))
                        Me.CadObj.DeleteObject(Me.Ad.fno2, -Me.Ad.SelectFids(i))
                        Me.CadObj.DeleteObject(Me.Ad.fno3, -Me.Ad.SelectFids(i))
                    Else
                        Dim rec As New GraphyRec
                        ' theRec is reused for every neighbour. Its caption is cleared so the
                        ' three geometry layers are edited without text, and the caption is set
                        ' only for the label.
                        theRec.fid = Me.Ad.SelectFids(i)
                        theRec.caption = ""
                        ' A failed lookup ends the whole method, leaving later neighbours
                        ' unprocessed and Ad still set.
                        If Me.CadObj.GetRecByfid(fno, theRec.fid, rec) = False Then
                            Exit Sub
                        End If
                        theRec.type = rec.type
                        theRec.status = rec.status
                        Me.EditLine(Me.Ad.fno, theRec, Me.CadObj, Me.Ad.MediPs(j), Me.Ad.MediPs(j + 1))
                        Me.EditLine(Me.Ad.fno1, theRec, Me.CadObj, Me.Ad.InnerPs(j), Me.Ad.InnerPs(j + 1))
                        Me.EditLine(Me.Ad.fno2, theRec, Me.CadObj, Me.Ad.OuterPs(j), Me.Ad.OuterPs(j + 1))
                        ' The record is read again after the edits so the label name comes from
                        ' the type now stored for that fid.
                        Me.CadObj.GetRecByfid(fno, theRec.fid, rec)
                        theRec.caption = DBOperationClass.GetNameByType(rec.type)
                        txt.TextStr = theRec.caption
                        ' The label is placed beside the centre line at the member's full ply plus
                        ' 200; for example, a ply of 600 gives an offset of 800.
                        Me.CalcLabPos(txt, Me.Ad.MediPs(j), Me.Ad.MediPs(j + 1), Me.GetTTJPly(theRec.type) + 200)
                        Me.CadObj.EditObject(Me.Ad.fno3, theRec.fid, CType(txt, GraphicsBlock), theRec)
                    End If
                End If
            Next
        End If
        ' Arc pieces index the arc arrays directly by i, since each arc is one element rather than
        ' a pair of points.
        If Me.Ad.ArcSelectFids IsNot Nothing Then
            For i As Integer = 0 To Me.Ad.ArcSelectFids.Length - 1
                If Me.Ad.ArcSelectFids(i) <> 0 Then
                    If Me.Ad.ArcSelectFids(i) < 0 Then
                        Me.CadObj.DeleteObject(Me.Ad.fno, -Me.Ad.ArcSelectFids(i))
                        Me.CadObj.DeleteObject(Me.Ad.fno1, -Me.Ad.ArcSelectFids(i))
                        Me.CadObj.DeleteObject(Me.Ad.fno2, -Me.Ad.ArcSelectFids(i))
                        Me.CadObj.DeleteObject(Me.Ad.fno3, -Me.Ad.ArcSelectFids(i))
                    ElseIf Me.Ad.ArcSelectFids(i) > 0 Then
                        theRec.fid = Me.Ad.ArcSelectFids(i)
                        Dim rec As New GraphyRec
                        If Me.CadObj.GetRecByfid(fno, theRec.fid, rec) = False Then
                            Exit Sub
                        End If
                        theRec.status = rec.status
                        theRec.type = rec.type
                        theRec.caption = DBOperationClass.GetNameByType(theRec.type)
                        Me.EditArc(Me.Ad.fno, theRec, Me.CadObj, Me.Ad.MidArcs(i).OriginPt, Me.Ad.MidArcs(i).Radius, Me.Ad.MidArcs(i).StartAngle, Me.Ad.MidArcs(i).EndAngle)
                        Me.EditArc(Me.Ad.fno1, theRec, Me.CadObj, Me.Ad.IntArcs(i).OriginPt, Me.Ad.IntArcs(i).Radius, Me.Ad.IntArcs(i).StartAngle, Me.Ad.IntArcs(i).EndAngle)
                        Me.EditArc(Me.Ad.fno2, theRec, Me.CadObj, Me.Ad.OutArcs(i).OriginPt, Me.Ad.OutArcs(i).Radius, Me.Ad.OutArcs(i).StartAngle, Me.Ad.OutArcs(i).EndAngle)
                        txt.TextStr = theRec.caption
                        Me.CalcArcLabPos(txt, Me.Ad.MidArcs(i).OriginPt, Me.Ad.MidArcs(i).Radius, Me.Ad.MidArcs(i).StartAngle, Me.Ad.MidArcs(i).EndAngle, Me.FontSize, 200 + Me.GetTTJPly(theRec.type))
                        Me.CadObj.EditObject(Me.Ad.fno3, theRec.fid, CType(txt, GraphicsBlock), theRec)
                    End If
                End If
            Next
        End If
        Me.Ad = Nothing
        theRec = Nothing

    End Sub
    ''' <summary>
    ''' Re-types each listed centre-layer member. It reads the object and record, deletes the member
    ''' with its neighbour adjustment, and for polyline objects draws the same segment again with
    ''' the new type, reusing the old record's status as the parameter id. A fid without an object
    ''' stops the loop before the final repaint.
    ''' </summary>
    Public Overrides Sub ChangeNameCPT(ByVal fids() As Integer, ByVal type As Integer)
        Dim fid As Integer = 0
        For i As Integer = 0 To fids.Length - 1
            fid = fids(i)
            Dim theRec As New GraphyRec
            ' The object and its record are read before Delete, because afterwards they no longer
            ' exist on the layer.
            Dim theobj As GraphicsBlock = Me.CadObj.GetObjValue(Me.RealTJCNO, fid, theRec)
            If theobj Is Nothing Then
                Exit Sub
            End If
            Me.Delete(Me.RealTJCNO, fid)
            If TypeOf (theobj) Is PolyLineBlock Then
                Dim theline As PolyLineBlock = theobj
                Dim UpPt1 As PointDouble = theline.ps(0)
                Dim UpPt2 As PointDouble = theline.ps(1)
                Me.InitAdjust(type, Me.RealTJCNO, Me.RealTJCNO1, Me.RealTJCNO2, Me.RealTJFCNO)
                Me.ChangeNameTJ(UpPt1, UpPt2, type, theRec.status)
                Me.Ad = Nothing
            End If
        Next
        Me.CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Same body as CopyDrawTTJ. id is a parameter id whose kind decides how heights are copied
    ''' onto the redrawn pieces, and the method repaints each time it is called.
    ''' </summary>
    Public Sub ChangeNameTJ(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer, ByVal id As Integer)
        Me.InitAdjust(type, Me.RealTJCNO, Me.RealTJCNO1, Me.RealTJCNO2, Me.RealTJFCNO)
        ReDim Me.Ad.rPS(1)
        Me.Ad.rPS(0) = pt1
        Me.Ad.rPS(1) = pt2
        Me.Ad.YCLLine()
        Me.Ad.LineBreak()
        Me.Ad.Adjust()
        Dim upheight1 As String = ""
        Dim upheight2 As String = ""
        Dim downheight As String = ""
        Dim remark As String = ""
        Dim IsProper As Integer = 0
        Dim UpPt1 As PointDouble = Nothing, UpPt2 As PointDouble

        Dim PropeType As Integer = LayParamClass.GetProperType(id)
        Select Case PropeType
            Case 0
                IsProper = 1
            Case 1
                If LayParamClass.GetLayParam(id, type, upheight1, downheight, remark) = False Then
                    Exit Sub
                End If
                upheight2 = upheight1
            Case 2
                If LayParamClass.GetLayParam(New PolyLineBlock(), id, UpPt1, upheight1, UpPt2, upheight2, downheight, remark) = False Then
                    Exit Sub
                End If
            Case Else
                Exit Sub
        End Select
        Me.EditTTJ(UpPt1, upheight1, UpPt2, upheight2, downheight, IsProper)
        Me.AddCloseLine(pt1, pt2, type)
        Me.Ad = Nothing
        Me.CadObj.Repaint(1)
    End Sub
    ''' <summary>
    ''' Replaces a polyline member by deleting it and drawing its end points again through
    ''' CopyDrawTTJ, keeping its record type and using its status as the parameter id. Objects of
    ''' other kinds are left untouched.
    ''' </summary>
    Public Sub OffTTJ(ByVal fno As Integer, ByVal fid As Integer, ByVal OffLength As Double, ByVal outpt As PointDouble)
        Dim theRec As New GraphyRec
        Dim theobj As GraphicsBlock = Me.CadObj.GetObjValue(fno, fid, theRec)
        Dim p1 As PointDouble, p2 As PointDouble
        If TypeOf (theobj) Is PolyLineBlock Then
            Me.Delete(fno, fid)
            ' The end points come from the object fetched before Delete, which is still held in
            ' memory.
            theobj.GetBegEndPoint(p1, p2)
            Func.ComponentMath.GetLinePoint(p1, p2, OffLength, outpt)
            Me.CopyDrawTTJ(fno, p1, p2, theRec.type, theRec.status)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds one straight member on layers fno to fno+3 from a saved record. Kind 1 reads
    ''' heights by rec.status and rec.type, while kind 2 reads the stored end heights from the CAD
    ''' layer by rec.fid. The kind itself is looked up from rec.status.
    ''' </summary>
    Public Sub ReDrawTTJ(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer, ByVal fno As Integer, ByVal rec As GraphyRec)
        Me.InitAdjust(type, fno, fno + 1, fno + 2, fno + 3)
        ReDim Me.Ad.rPS(1)
        Me.Ad.rPS(0) = pt1
        Me.Ad.rPS(1) = pt2
        Me.Ad.YCLLine()
        Me.Ad.LineBreak()
        Me.Ad.Adjust()
        Dim upheight1 As String = ""
        Dim upheight2 As String = ""
        Dim downheight As String = ""
        Dim IsProper As Integer = 0
        Dim UpPt1 As PointDouble = Nothing, UpPt2 As PointDouble

        Dim PropeType As Integer = LayParamClass.GetProperType(rec.status)
        Select Case PropeType
            Case 0
                IsProper = 1
            Case 1
                If LayParamClass.GetLayParam(rec.status, rec.type, upheight1, downheight, Nothing) = False Then
                    Exit Sub
                End If
                upheight2 = upheight1
            Case 2
                If LayParamClass.GetLayParam(Me.CadObj, fno, rec.fid, UpPt1, upheight1, UpPt2, upheight2, downheight, Nothing) = False Then
                    Exit Sub
                End If
            Case Else
                Exit Sub
        End Select
        Me.EditTTJ(UpPt1, upheight1, UpPt2, upheight2, downheight, IsProper)
        Me.AddCloseLine(pt1, pt2, type)
        Me.Ad = Nothing
    End Sub
    ''' <summary>
    ''' Writes the adjuster output like ApendTTJ, but pieces marked -1 receive a new parameter
    ''' record built from the supplied heights, points and IsProper. A positive entry copies the
    ''' parameter kind of the member it replaces. Every piece gets a new fid shared by its four
    ''' layer objects.
    ''' </summary>
    Private Sub EditTTJ(ByVal pt1 As PointDouble, ByVal upheight1 As String, ByVal pt2 As PointDouble, ByVal upheight2 As String, ByVal downheight As String, ByVal IsProper As Integer)
        Dim j As Integer
        Dim theRec As New GraphyRec
        Dim txt As New TextObjectBlock
        txt.TextSize = Me.FontSize
        Dim ply As Integer = 0
        ' Both Nothing and an empty array skip the straight-piece part entirely.
        If Me.Ad.SelectFids IsNot Nothing AndAlso Me.Ad.SelectFids.Length > 0 Then
            For i As Integer = 0 To Me.Ad.SelectFids.Length - 1
                j = 2 * i
                If Me.Ad.SelectFids(i) <> 0 Then
                    ' Entries below -1 match neither branch, so no piece is written for them.
                    If Me.Ad.SelectFids(i) = -1 Then
                        Dim param As Integer = LayParamClass.ApendLayParam(upheight1, pt1, upheight2, pt2, downheight, Nothing, IsProper)
                        theRec.status = param
                        ' ProjFid.NextVal gives each piece its own fid. theRec is reused, so
                        ' status, fid, type and caption are all reassigned before the first
                        ' AddLine.
                        theRec.fid = ProjFid.NextVal()
                        theRec.type = Me.Ad.SelectTypes(i)

                        theRec.caption = DBOperationClass.GetNameByType(theRec.type)
                        Dim pencode As Integer = DBOperationClass.GetLayPenCode(theRec.type)
                        ' The same record and pen code go to all three geometry layers, so one fid
                        ' identifies the piece everywhere; DeleteTTJ relies on this when it
                        ' deletes a fid from all four layers.
                        Me.AddLine(Me.Ad.fno, theRec, Me.Ad.MediPs(j), Me.Ad.MediPs(j + 1), pencode)
                        Me.AddLine(Me.Ad.fno1, theRec, Me.Ad.InnerPs(j), Me.Ad.InnerPs(j + 1), pencode)
                        Me.AddLine(Me.Ad.fno2, theRec, Me.Ad.OuterPs(j), Me.Ad.OuterPs(j + 1), pencode)
                        txt.TextStr = theRec.caption
                        ply = Me.GetTTJPly(theRec.type)
                        Me.CalcLabPos(txt, Me.Ad.MediPs(j), Me.Ad.MediPs(j + 1), 200 + ply)
                        txt.PenCode = pencode
                        Me.CadObj.AppendObject(Me.Ad.fno3, CType(txt, GraphicsBlock), theRec)
                        ' Labels of pieces whose heights were supplied, which means IsProper is 0,
                        ' get colour 2; kind-0 input keeps the type's pen.
                        If IsProper <> 1 Then
                            Me.CadObj.SetGraphyColor(Me.Ad.fno3, theRec.fid, 2)
                        End If
                    ElseIf Me.Ad.SelectFids(i) > 0 Then
                        ' A positive entry is the fid of an existing member that this piece
                        ' replaces, and its parameter kind is read from the centre layer.
                        Dim propertype As Integer = LayParamClass.GetProperType(Me.CadObj, Me.Ad.fno, Me.Ad.SelectFids(i))
                        Dim param As Integer = 0
                        If propertype = 0 Then
                            param = LayParamClass.ApendLayParam()
                        ElseIf propertype = 1 Then
                            Dim heightup As String = ""
                            Dim heightdown As String = ""
                            If LayParamClass.GetLayParam(Me.CadObj, Me.Ad.fno, Me.Ad.SelectFids(i), heightup, heightdown, Nothing) = False Then
                                ' If the old member's heights cannot be read, this piece is not
                                ' written; the method moves on to the next entry.
                                Continue For
                            End If
                            param = LayParamClass.ApendLayParam(heightup, heightdown, Nothing)
                        ElseIf propertype = 2 Then
                            Dim heightup1 As String = ""
                            Dim heightup2 As String = ""
                            Dim heightdown As String = ""
                            ' UpPt1 and UpPt2 start as this piece's end points before the stored
                            ' heights are read for them.
                            Dim UpPt1 As PointDouble = Me.Ad.MediPs(j)
                            Dim UpPt2 As PointDouble = Me.Ad.MediPs(j + 1)
                            If LayParamClass.GetLayParam(Me.CadObj, Me.Ad.fno, Me.Ad.SelectFids(i), UpPt1, heightup1, UpPt2, heightup2, heightdown, Nothing) = False Then
                                Continue For
                            End If
                            param = LayParamClass.ApendLayParam(heightup1, UpPt1, heightup2, UpPt2, heightdown, Nothing, 0)
                        Else
                            Continue For
                        End If
                        theRec.status = param
                        theRec.fid = ProjFid.NextVal()
                        theRec.type = Me.Ad.SelectTypes(i)

                        theRec.caption = DBOperationClass.GetNameByType(theRec.type)
                        Dim pencode As Integer = DBOperationClass.GetLayPenCode(theRec.type)
                        Me.AddLine(Me.Ad.fno, theRec, Me.Ad.MediPs(j), Me.Ad.MediPs(j + 1), pencode)
                        Me.AddLine(Me.Ad.fno1, theRec, Me.Ad.InnerPs(j), Me.Ad.InnerPs(j + 1), pencode)
                        Me.AddLine(Me.Ad.fno2, theRec, Me.Ad.OuterPs(j), Me.Ad.OuterPs(j + 1), pencode)
                        txt.TextStr = theRec.caption
                        ply = Me.GetTTJPly(theRec.type)
                        Me.CalcLabPos(txt, Me.Ad.MediPs(j), Me.Ad.MediPs(j + 1), ply + 200)
                        txt.PenCode = pencode
                        Me.CadObj.AppendObject(Me.Ad.fno3, CType(txt, GraphicsBlock), theRec)
                        ' The new label takes the old label's pen, so a colour set earlier on the
                        ' replaced member survives the split. This needs the old label to still
                        ' exist, which is why deletion waits for the next loop.
                        Dim theobj As GraphicsBlock = Me.CadObj.GetObjValue(Me.Ad.fno3, Me.Ad.SelectFids(i))
                        Me.CadObj.SetGraphyColor(Me.Ad.fno3, theRec.fid, theobj.PenCode)
                    End If
                End If
            Next
            ' Replaced members are deleted only after all pieces are written, because several
            ' pieces can come from the same old fid. For example, fid 40 split in two appears
            ' twice, both pieces read label 40's pen, and then fid 40 is removed once per entry.
            For i As Integer = 0 To Me.Ad.SelectFids.Length - 1
                If Me.Ad.SelectFids(i) > 0 Then
                    Me.CadObj.DeleteObject(Me.Ad.fno, Me.Ad.SelectFids(i))
                    Me.CadObj.DeleteObject(Me.Ad.fno1, Me.Ad.SelectFids(i))
                    Me.CadObj.DeleteObject(Me.Ad.fno2, Me.Ad.SelectFids(i))
                    Me.CadObj.DeleteObject(Me.Ad.fno3, Me.Ad.SelectFids(i))
                End If
            Next
        End If
        ' The arc part follows the same two-loop pattern, using ArcSelectFids, ArcSelectTypes and
        ' the MidArcs/IntArcs/OutArcs arrays indexed by i.
        If Me.Ad.ArcSelectFids IsNot Nothing AndAlso Me.Ad.ArcSelectFids.Length > 0 Then
            For i As Integer = 0 To Me.Ad.ArcSelectFids.Length - 1
                If Me.Ad.ArcSelectFids(i) <> 0 Then
                    If Me.Ad.ArcSelectFids(i) = -1 Then
                        Dim param As Integer = LayParamClass.ApendLayParam(upheight1, pt1, upheight2, pt2, downheight, Nothing, IsProper)
                        theRec.fid = ProjFid.NextVal()
                        theRec.status = param
                        theRec.type = Me.Ad.ArcSelectTypes(i)

                        theRec.caption = DBOperationClass.GetNameByType(theRec.type)
                        Dim pencode As Integer = DBOperationClass.GetLayPenCode(theRec.type)
                        Me.AddArc(Me.Ad.fno, theRec, Me.CadObj, Me.Ad.MidArcs(i).OriginPt, Me.Ad.MidArcs(i).Radius, Me.Ad.MidArcs(i).StartAngle, Me.Ad.MidArcs(i).EndAngle, pencode)

                        Me.AddArc(Me.Ad.fno1, theRec, Me.CadObj, Me.Ad.IntArcs(i).OriginPt, Me.Ad.IntArcs(i).Radius, Me.Ad.IntArcs(i).StartAngle, Me.Ad.IntArcs(i).EndAngle, pencode)
                        Me.AddArc(Me.Ad.fno2, theRec, Me.CadObj, Me.Ad.OutArcs(i).OriginPt, Me.Ad.OutArcs(i).Radius, Me.Ad.OutArcs(i).StartAngle, Me.Ad.OutArcs(i).EndAngle, pencode)
                        ' AddArcFont places the label along the middle arc instead of using
                        ' CalcLabPos.
                        Me.AddArcFont(Me.Ad.fno3, theRec, Me.CadObj, Me.Ad.MidArcs(i).OriginPt, Me.Ad.MidArcs(i).Radius, Me.Ad.MidArcs(i).StartAngle, Me.Ad.MidArcs(i).EndAngle, ply, pencode)
                    ElseIf Me.Ad.ArcSelectFids(i) > 0 Then

                        Dim propertype As Integer = LayParamClass.GetProperType(Me.CadObj, Me.Ad.fno, Me.Ad.ArcSelectFids(i))
                        Dim param As Integer = 0
                        If propertype = 0 Then
                            param = LayParamClass.ApendLayParam()
                        ElseIf propertype = 1 Then
                            Dim heightup As String = ""
                            Dim heightdown As String = ""
                            If LayParamClass.GetLayParam(Me.CadObj, Me.Ad.fno, Me.Ad.ArcSelectFids(i), heightup, heightdown, Nothing) = False Then
                                Continue For
                            End If
                            param = LayParamClass.ApendLayParam(heightup, heightdown, Nothing)
                        ElseIf propertype = 2 Then
                            Dim heightup1 As String = ""
                            Dim heightup2 As String = ""
                            Dim heightdown As String = ""
                            Dim UpPt1 As PointDouble = Me.Ad.MediPs(j)
                            Dim UpPt2 As PointDouble = Me.Ad.MediPs(j + 1)
                            If LayParamClass.GetLayParam(Me.CadObj, Me.Ad.fno, Me.Ad.ArcSelectFids(i), UpPt1, heightup1, UpPt2, heightup2, heightdown, Nothing) = False Then
                                Continue For
                            End If
                            param = LayParamClass.ApendLayParam(heightup1, UpPt1, heightup2, UpPt2, heightdown, Nothing, 0)
                        Else
                            Continue For
                        End If
                        theRec.fid = ProjFid.NextVal()
                        theRec.status = param
                        theRec.type = Me.Ad.ArcSelectTypes(i)

                        theRec.caption = DBOperationClass.GetNameByType(theRec.type)
                        Dim pencode As Integer = DBOperationClass.GetLayPenCode(theRec.type)
                        Me.AddArc(Me.Ad.fno, theRec, Me.CadObj, Me.Ad.MidArcs(i).OriginPt, Me.Ad.MidArcs(i).Radius, Me.Ad.MidArcs(i).StartAngle, Me.Ad.MidArcs(i).EndAngle, pencode)

                        Me.AddArc(Me.Ad.fno1, theRec, Me.CadObj, Me.Ad.IntArcs(i).OriginPt, Me.Ad.IntArcs(i).Radius, Me.Ad.IntArcs(i).StartAngle, Me.Ad.IntArcs(i).EndAngle, pencode)
                        Me.AddArc(Me.Ad.fno2, theRec, Me.CadObj, Me.Ad.OutArcs(i).OriginPt, Me.Ad.OutArcs(i).Radius, Me.Ad.OutArcs(i).StartAngle, Me.Ad.OutArcs(i).EndAngle, pencode)
                        txt.TextStr = theRec.caption
                        ply = Me.GetTTJPly(theRec.type)
                        ' As for straight pieces, the old label's pen is carried over before the
                        ' deferred deletion below.
                        Dim theobj As GraphicsBlock = Me.CadObj.GetObjValue(Me.Ad.fno3, Me.Ad.ArcSelectFids(i))
                        Me.AddArcFont(Me.Ad.fno3, theRec, Me.CadObj, Me.Ad.MidArcs(i).OriginPt, Me.Ad.MidArcs(i).Radius, Me.Ad.MidArcs(i).StartAngle, Me.Ad.MidArcs(i).EndAngle, ply, theobj.PenCode)
                    End If
                End If
            Next
            For i As Integer = 0 To Me.Ad.ArcSelectFids.Length - 1
                If Me.Ad.ArcSelectFids(i) > 0 Then
                    Me.CadObj.DeleteObject(Me.Ad.fno, Me.Ad.ArcSelectFids(i))
                    Me.CadObj.DeleteObject(Me.Ad.fno1, Me.Ad.ArcSelectFids(i))
                    Me.CadObj.DeleteObject(Me.Ad.fno2, Me.Ad.ArcSelectFids(i))
                    Me.CadObj.DeleteObject(Me.Ad.fno3, Me.Ad.ArcSelectFids(i))
                End If
            Next
        End If
        theRec = Nothing
        txt = Nothing
    End Sub
    ''' <summary>
    ''' Arc counterpart of ReDrawTTJ. The centre is shifted by the form's alignment setting, and the
    ''' parameter kind is looked up from the CAD layer by fno and rec.fid rather than from
    ''' rec.status.
    ''' </summary>
    Private Sub ReDrawArcTTJ(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal type As Integer, ByVal fno As Integer, ByVal rec As GraphyRec)
        Me.InitAdjust(type, fno, fno + 1, fno + 2, fno + 3)
        Me.Ad.rArcs.OriginPt = OriginPt
        Me.Ad.rArcs.Radius = Radius
        Me.Ad.rArcs.StartAngle = StartAngle
        Me.Ad.rArcs.EndAngle = EndAngle
        Me.GetOriginPtByMLR(Me.Ad.rArcs, type)
        Me.Ad.YCLArc()
        Me.Ad.ArcBreak()
        Me.Ad.Adjust()
        Dim upheight1 As String = ""
        Dim upheight2 As String = ""
        Dim downheight As String = ""
        Dim IsProper As Integer = 0
        Dim UpPt1 As PointDouble = Nothing, UpPt2 As PointDouble

        Dim PropeType As Integer = LayParamClass.GetProperType(Me.CadObj, fno, rec.fid)
        Select Case PropeType
            Case 0
                IsProper = 1
            Case 1
                If LayParamClass.GetLayParam(rec.status, rec.type, upheight1, downheight, Nothing) = False Then
                    Exit Sub
                End If
                upheight2 = upheight1
            Case 2
                If LayParamClass.GetLayParam(Me.CadObj, fno, rec.fid, UpPt1, upheight1, UpPt2, upheight2, downheight, Nothing) = False Then
                    Exit Sub
                End If
            Case Else
                Exit Sub
        End Select
        Me.EditTTJ(UpPt1, upheight1, UpPt2, upheight2, downheight, IsProper)

        Me.AddCloseLine(OriginPt, Radius, StartAngle, EndAngle, type)
        Me.Ad = Nothing
    End Sub
    ''' <summary>
    ''' Redraws every member belonging to a public id. For each type and layer base from
    ''' GetTypebyPubId, it collects that type's fids on the real centre layer and snapshots each
    ''' object and record. It then deletes all of them through DeleteTTJ and draws each again with
    ''' fids(i) as the new type. The snapshot must come first, since deletion removes the objects.
    ''' </summary>
    Public Overrides Sub ReDraw(ByVal theCadobj As CadCore, ByVal pubid As Integer, ByVal graphytype As Integer)

        Me.CadObj = theCadobj
        Dim fnos() As Integer = Nothing
        Dim fids() As Integer = Nothing
        DBOperationClass.GetTypebyPubId(pubid, fnos, fids)
        If fids Is Nothing Then
            Exit Sub
        End If
        Dim AllObj() As Integer = Nothing
        Dim AllFid() As Integer = Nothing
        For i As Integer = 0 To fids.Length - 1
            ' fnos(i) selects the paper or layer base that the shared centre-layer number is
            ' resolved against.
            Dim cno As Integer = Me.GetRealCNO(fnos(i), BaseClass.TJCNO)
            Me.GetFidsByType(cno, Me.CadObj, fids(i), AllObj)
            If AllObj Is Nothing OrElse AllObj.Length = 0 Then
                Continue For
            End If
            Dim theobjs() As GraphicsBlock = Nothing
            Dim theRecs() As GraphyRec = Nothing
            Dim theobj As GraphicsBlock = Nothing, theRec As GraphyRec = Nothing
            For j As Integer = 0 To AllObj.Length - 1
                ' AllFid grows by one slot per collected fid; ReDim Preserve to the current Length
                ' adds exactly one element.
                If AllFid Is Nothing Then
                    ReDim AllFid(0)
                Else
                    ReDim Preserve AllFid(AllFid.Length)
                End If
                AllFid(AllFid.Length - 1) = AllObj(j)
                theobj = Me.CadObj.GetObjValue(cno, AllObj(j))
                ' A missing object is skipped before anything is stored, which keeps theobjs(j)
                ' and theRecs(j) describing the same member.
                If theobj Is Nothing Then
                    Continue For
                End If
                theRec = New GraphyRec
                Me.CadObj.GetRecByfid(cno, AllObj(j), theRec)
                If theobjs Is Nothing Then
                    ReDim theobjs(0)
                    ReDim theRecs(0)
                Else
                    ReDim Preserve theobjs(theobjs.Length)
                    ReDim Preserve theRecs(theRecs.Length)
                End If
                theobjs(theobjs.Length - 1) = theobj
                theRecs(theRecs.Length - 1) = theRec
            Next
            For j As Integer = 0 To theRecs.Length - 1
                Me.DeleteTTJ(cno, theRecs(j).fid)
            Next
            For j As Integer = 0 To theobjs.Length - 1
                theobj = theobjs(j)
                If theobj Is Nothing Then
                    Continue For
                End If
                If TypeOf theobj Is PolyLineBlock Then
                    Dim tmpline As PolyLineBlock = theobj
                    ' The second array from GetTypebyPubId supplies the type that the member is
                    ' redrawn with.
                    Me.ReDrawTTJ(tmpline.ps(0), tmpline.ps(1), fids(i), cno, theRecs(j))
                Else
                    Dim tmpArc As ArcBlock = theobj
                    ' Centre and radius are rebuilt from the arc's bounding rectangle, and the
                    ' angles are mirrored and swapped; for example, a stored arc from 30 to 90 is
                    ' redrawn from 270 to 330.
                    Me.ReDrawArcTTJ(Func.ComponentMath.GetOriginPtByMbr(tmpArc.DblMbr), Func.ComponentMath.GetRadiusByMbr(tmpArc.DblMbr), 360 - tmpArc.EndAng, 360 - tmpArc.StartAng, fids(i), cno, theRecs(j))
                End If
            Next
        Next

        ' Trace points are cleared after all members are redrawn and before the single repaint.
        Me.CadObj.ResetTracePS()
        Me.CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' 条基公共库拷贝
    ''' </summary>
    ''' <param name="CadObj"></param>
    ''' <param name="yPaperId"></param>
    ''' <param name="mPaperId"></param>
    ''' <param name="comptype"></param>
    ''' <remarks></remarks>

    Public Overrides Sub CopyObj(ByVal CadObj As CadCore, ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal comptype As String)
        '清除图层图形
        Dim RealCnos(3) As Integer
        ' Real layer numbers of the target paper, resolved with CadObj rather than the instance
        ' fields, so they are cleared with the pen code of comptype before copying.
        RealCnos(0) = CadObj.GetRealFno(mPaperId, BaseClass.TJCNO) '801
        RealCnos(1) = CadObj.GetRealFno(mPaperId, BaseClass.TJCNO1) '802
        RealCnos(2) = CadObj.GetRealFno(mPaperId, BaseClass.TJCNO2) '803 
        RealCnos(3) = CadObj.GetRealFno(mPaperId, BaseClass.TJFCNO) '804 
        Dim pencode As Integer = DBOperationClass.GetLayPenCode(comptype)
        LayerObjectClass.ClearLayer(RealCnos, pencode, CadObj)

        Me.InitLayer("条形基础", mPaperId)
        Dim types() As Integer = Nothing
        Dim fnos() As Integer = Nothing
        ' CopyCom fills the parallel arrays types and fnos. types(i) is matched against field 2 of
        ' the source centre layer, and fnos(i) becomes the type and name of the copies.
        Me.CopyCom(yPaperId, mPaperId, comptype, types, fnos) 'base方法拷贝数据

        Dim Realfno As Integer = 0, RealNewFno As Integer = 0
        ' Source and target centre layers; the other three layers are reached as +1 to +3 from
        ' these.
        Realfno = CadObj.GetRealFno(yPaperId, BaseClass.TJCNO) '801
        RealNewFno = CadObj.GetRealFno(mPaperId, BaseClass.TJCNO) '801

        If types Is Nothing Then
            Exit Sub
        End If
        Dim fids() As Integer = Nothing
        Dim theRec As New GraphyRec
        For i As Integer = 0 To types.Length - 1
            fids = Nothing
            CadObj.GetFidsByField(Realfno, fids, 2, types(i))
            If (fids Is Nothing) OrElse fids.Length = 0 Then
                Continue For
            End If
            Dim pType = fnos(i)
            theRec.caption = DBOperationClass.GetNameByType(pType)
            theRec.type = pType
            For p As Integer = 0 To fids.Length - 1
                Dim newStatus As Integer = 0
                Dim fid As Integer = fids(p)
                Dim newFid As Integer = ProjFid.NextVal()
                ' Each copied member gets its own parameter status from EditLayParam on the source
                ' member, plus a new fid.
                newStatus = LayParamClass.EditLayParam(CadObj, Realfno, fid, 0, 0)
                theRec.status = newStatus
                theRec.fid = newFid
                Dim theLineObj As GraphicsBlock = CadObj.GetObjValue(Realfno, fid)
                ' The same theRec goes to all four target layers, so each copy keeps one shared
                ' fid across centre, edges and label.
                CadObj.AppendObject(RealNewFno, theLineObj, theRec)
                theLineObj = CadObj.GetObjValue(Realfno + 1, fid)
                CadObj.AppendObject(RealNewFno + 1, theLineObj, theRec)
                theLineObj = CadObj.GetObjValue(Realfno + 2, fid)
                CadObj.AppendObject(RealNewFno + 2, theLineObj, theRec)
                theLineObj = CadObj.GetObjValue(Realfno + 3, fid)
                CadObj.AppendObject(RealNewFno + 3, theLineObj, theRec)
            Next

        Next
        ' End caps, stored with type -1 on the inner-edge layer, are copied separately because
        ' they have no member type to match.
        CadObj.GetFidsByField(Realfno + 1, fids, 2, -1)
        If fids Is Nothing Then
            Exit Sub
        End If
        If fids.Length = 0 Then
            Exit Sub
        End If

        theRec.type = -1
        For p As Integer = 0 To fids.Length - 1
            Dim newStatus As Integer = LayParamClass.GetLay_cpt_itemNextId()
            Dim fid As Integer = fids(p)
            Dim newFid As Integer = ProjFid.NextVal()
            theRec.fid = newFid
            Dim theLineObj As GraphicsBlock = CadObj.GetObjValue(Realfno + 1, fid)
            CadObj.AppendObject(RealNewFno + 1, theLineObj, theRec)
        Next
    End Sub


    ''' <summary>
    ''' Caps the ends of an arc member. GetArcTowPs gives the arc's two end points, and centre-layer
    ''' objects inside the arc's bounding box are counted at each end. A count of exactly one means
    ''' only this arc ends there, so a radial cap from radius-ply to radius+ply is added on the
    ''' inner-edge layer with type -1 and pen 0.
    ''' </summary>
    Private Sub AddCloseLine(ByVal Orightpt As PointDouble, ByVal Radius As Double, ByVal StartAng As Double, ByVal EndAng As Double, ByVal type As Integer)
        Dim ps(1) As PointDouble
        Func.ComponentMath.GetArcTowPs(Orightpt, Radius, StartAng, EndAng, ps)
        ' Half the member width, rounded to an Integer by Visual Basic's banker's rounding; for
        ' example, 601/2 = 300.5 becomes 300. With radius 5000, this gives a cap from 4700 to
        ' 5300.
        Dim ply As Integer = Me.GetTTJPly(type) / 2
        Dim mbr As MBRVar = New MBRVar
        LayerObjectClass.GetMbrValue(Orightpt, Radius, StartAng, EndAng, mbr)
        Dim theObjs() As Integer = Nothing
        Me.CadObj.GetLayerObj(Me.RealTJCNO, mbr.XMax, mbr.YMax, mbr.XMin, mbr.YMin, theObjs, True)
        ' If the search returns Nothing or an empty array, no cap is drawn.
        If theObjs IsNot Nothing Then
            If theObjs.Length = 0 Then
                Exit Sub
            End If
            Dim begcount As Integer = 0
            Dim endcount As Integer = 0
            For i As Integer = 0 To theObjs.Length - 1
                Dim blk As GraphicsBlock = Me.CadObj.GetObjValue(Me.RealTJCNO, theObjs(i))
                If blk Is Nothing Then
                    Continue For
                End If
                Dim p1 As New PointDouble
                Dim p2 As New PointDouble
                Func.ComponentMath.GetBegEndPt(blk, p1, p2)
                If Func.ComponentMath.IsSamePoint(p1, ps(0)) OrElse Func.ComponentMath.IsSamePoint(p2, ps(0)) Then
                    begcount += 1
                End If
                If Func.ComponentMath.IsSamePoint(p1, ps(1)) OrElse Func.ComponentMath.IsSamePoint(p2, ps(1)) Then
                    endcount += 1
                End If
            Next
            Dim movepts(1) As PointDouble
            Dim movepte(1) As PointDouble
            Func.ComponentMath.GetArcTowPs(Orightpt, Radius - ply, StartAng, EndAng, movepts)
            Func.ComponentMath.GetArcTowPs(Orightpt, Radius + ply, StartAng, EndAng, movepte)
            Dim rec As New GraphyRec
            rec.type = -1
            If begcount = 1 Then
                rec.fid = ProjFid.NextVal()
                Me.AddLine(Me.RealTJCNO1, rec, movepts(0), movepte(0), 0)
            End If
            If endcount = 1 Then
                rec.fid = ProjFid.NextVal()
                Me.AddLine(Me.RealTJCNO1, rec, movepts(1), movepte(1), 0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replaces Ad with a fresh adjuster that shares this component's CAD object, project path and
    ''' ReckonObj. It also receives the four layer numbers, given in order as centre, inner edge,
    ''' outer edge and label, plus the current member type.
    ''' </summary>
    Private Sub InitAdjust(ByVal curtype As Integer, ByVal fno As Integer, ByVal fno1 As Integer, ByVal fno2 As Integer, ByVal fno3 As Integer)
        Me.Ad = New AdjustClass1
        Me.Ad.CadObj = Me.CadObj
        Me.Ad.ProjectPath = Me.ProjectPath
        Me.Ad.ReckonObj = Me.ReckonObj
        Me.Ad.fno = fno
        Me.Ad.fno1 = fno1
        Me.Ad.fno2 = fno2
        Me.Ad.fno3 = fno3
        Me.Ad.type = curtype
    End Sub
    ''' <summary>
    ''' Caps the ends of a straight member. The segment is offset by half the width to each side,
    ''' and centre-layer objects inside the combined box are counted at pt1 and pt2. Where exactly
    ''' one object ends at a point, a line joining the two offset ends is added on the inner-edge
    ''' layer.
    ''' </summary>
    Private Sub AddCloseLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal type As Integer)
        If type = 0 Then
            Exit Sub
        End If
        ' Half of GetTTJPly, so the cap spans the full width; for example, a ply of 500 gives
        ' offsets of +250 and -250 and a cap 500 long. A width below 1 rounds to 0 and draws
        ' nothing.
        Dim ply As Integer = Me.GetTTJPly(type) / 2
        If ply = 0 Then
            Exit Sub
        End If
        Dim ps(1) As PointDouble
        ps(0) = pt1
        ps(1) = pt2
        Dim ps1(1) As PointDouble
        ps1(0) = pt1
        ps1(1) = pt2
        ' ps and ps1 start as copies of the end points and are moved to the two sides, so ps(k)
        ' and ps1(k) are the two edge points at end k.
        Func.ComponentMath.MoveByCross(ps(0), ps(1), ply)
        Func.ComponentMath.MoveByCross(ps1(0), ps1(1), -ply)
        Dim mbr As MBRVar = New MBRVar
        LayerObjectClass.GetMbrValue(ps, ps1, mbr)
        Dim theObjs() As Integer = Nothing
        Me.CadObj.GetLayerObj(Me.RealTJCNO, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, theObjs, True)
        If theObjs IsNot Nothing Then
            If theObjs.Length = 0 Then
                Exit Sub
            End If
            Dim begcount As Integer = 0
            Dim endcount As Integer = 0

            Dim i As Integer = 0

            For j As Integer = 0 To theObjs.Length - 1
                Dim rec As New GraphyRec
                Dim theobj As GraphicsBlock = Me.CadObj.GetObjValue(Me.RealTJCNO, theObjs(j), rec)
                If theobj Is Nothing Then
                    Continue For
                End If
                Dim tmps(1) As PointDouble
                Func.ComponentMath.GetBegEndPt(theobj, tmps(0), tmps(1))
                If Func.ComponentMath.IsSamePoint(tmps(0), pt1) Or Func.ComponentMath.IsSamePoint(tmps(1), pt1) Then
                    begcount += 1
                End If
                If Func.ComponentMath.IsSamePoint(tmps(0), pt2) OrElse Func.ComponentMath.IsSamePoint(tmps(1), pt2) Then
                    endcount += 1
                End If
            Next

            Dim rec2 As GraphyRec
            ' Each cap gets its own new record with type -1, the marker that DeleteTTJ and CopyObj
            ' use to tell caps from members.
            If begcount = 1 Then
                rec2 = New GraphyRec
                rec2.type = -1
                rec2.fid = ProjFid.NextVal()
                Me.AddLine(Me.RealTJCNO1, rec2, ps(0), ps1(0), 1)
            End If
            Dim rec3 As GraphyRec

            If endcount = 1 Then
                rec3 = New GraphyRec
                rec3.type = -1
                rec3.fid = ProjFid.NextVal()
                Me.AddLine(Me.RealTJCNO1, rec3, ps(1), ps1(1), 1)
            End If


        End If
    End Sub
    ''' <summary>
    ''' Writes the adjuster output with default parameters. Pieces marked -1 get an empty parameter
    ''' record, while those replacing an existing fid copy that member's parameter kind. Each piece
    ''' is written to three geometry layers plus a label, and replaced members are deleted only
    ''' after every piece has read the old label's pen.
    ''' </summary>
    Private Sub ApendTTJ()
        Dim j As Integer
        Dim theRec As New GraphyRec
        Dim ply As Integer = 0
        If Me.Ad.SelectFids IsNot Nothing AndAlso Me.Ad.SelectFids.Length > 0 Then
            For i As Integer = 0 To Me.Ad.SelectFids.Length - 1
                j = 2 * i
                If Me.Ad.SelectFids(i) <> 0 Then
                    If Me.Ad.SelectFids(i) = -1 Then
                        ' ApendLayParam with no arguments gives the plain record used when no
                        ' heights are supplied.
                        Dim param As Integer = LayParamClass.ApendLayParam()
                        theRec.fid = ProjFid.NextVal()
                        theRec.type = Me.Ad.SelectTypes(i)
                        theRec.status = param

                        theRec.caption = DBOperationClass.GetNameByType(theRec.type)
                        Dim pencode As Integer = DBOperationClass.GetLayPenCode(theRec.type)
                        Me.AddLine(Me.Ad.fno, theRec, Me.Ad.MediPs(j), Me.Ad.MediPs(j + 1), pencode)
                        Me.AddLine(Me.Ad.fno1, theRec, Me.Ad.InnerPs(j), Me.Ad.InnerPs(j + 1), pencode)
                        Me.AddLine(Me.Ad.fno2, theRec, Me.Ad.OuterPs(j), Me.Ad.OuterPs(j + 1), pencode)
                        ply = Me.GetTTJPly(theRec.type)
                        Me.AddLineFont(Me.Ad.fno3, theRec, Me.CadObj, Me.Ad.MediPs(j), Me.Ad.MediPs(j + 1), ply, pencode)
                    ElseIf Me.Ad.SelectFids(i) > 0 Then
                        Dim propertype As Integer = LayParamClass.GetProperType(Me.CadObj, Me.Ad.fno, Me.Ad.SelectFids(i))
                        Dim param As Integer = 0
                        If propertype = 0 Then
                            param = LayParamClass.ApendLayParam()
                        ElseIf propertype = 1 Then
                            Dim heightup As String = ""
                            Dim heightdown As String = ""
                            If LayParamClass.GetLayParam(Me.CadObj, Me.Ad.fno, Me.Ad.SelectFids(i), heightup, heightdown, Nothing) = False Then
                                Continue For
                            End If
                            param = LayParamClass.ApendLayParam(heightup, heightdown, Nothing)
                        ElseIf propertype = 2 Then
                            Dim heightup1 As String = ""
                            Dim heightup2 As String = ""
                            Dim heightdown As String = ""
                            Dim UpPt1 As PointDouble = Me.Ad.MediPs(j)
                            Dim UpPt2 As PointDouble = Me.Ad.MediPs(j + 1)
                            If LayParamClass.GetLayParam(Me.CadObj, Me.Ad.fno, Me.Ad.SelectFids(i), UpPt1, heightup1, UpPt2, heightup2, heightdown, Nothing) = False Then
                                Continue For
                            End If
                            ' The heights read from the old member are re-attached to this piece's
                            ' own end points, so each split part carries them at its new ends.
                            param = LayParamClass.ApendLayParam(heightup1, Me.Ad.MediPs(j), heightup2, Me.Ad.MediPs(j + 1), heightdown, Nothing, 0)
                        Else
                            Continue For
                        End If
                        theRec.status = param
                        theRec.fid = ProjFid.NextVal()
                        theRec.type = Me.Ad.SelectTypes(i)

                        theRec.caption = DBOperationClass.GetNameByType(theRec.type)
                        Dim pencode As Integer = DBOperationClass.GetLayPenCode(theRec.type)
                        Me.AddLine(Me.Ad.fno, theRec, Me.Ad.MediPs(j), Me.Ad.MediPs(j + 1), pencode)
                        Me.AddLine(Me.Ad.fno1, theRec, Me.Ad.InnerPs(j), Me.Ad.InnerPs(j + 1), pencode)
                        Me.AddLine(Me.Ad.fno2, theRec, Me.Ad.OuterPs(j), Me.Ad.OuterPs(j + 1), pencode)
                        ply = Me.GetTTJPly(theRec.type)

                        Dim theobj As GraphicsBlock = Me.CadObj.GetObjValue(Me.Ad.fno3, Me.Ad.SelectFids(i))
                        ' AddLineFont places and appends the label in one call, receiving the
                        ' member ply for its offset and the old label's pen.
                        Me.AddLineFont(Me.Ad.fno3, theRec, Me.CadObj, Me.Ad.MediPs(j), Me.Ad.MediPs(j + 1), ply, theobj.PenCode)
                    End If
                End If
            Next
            For i As Integer = 0 To Me.Ad.SelectFids.Length - 1
                If Me.Ad.SelectFids(i) > 0 Then
                    Me.CadObj.DeleteObject(Me.Ad.fno, Me.Ad.SelectFids(i))
                    Me.CadObj.DeleteObject(Me.Ad.fno1, Me.Ad.SelectFids(i))
                    Me.CadObj.DeleteObject(Me.Ad.fno2, Me.Ad.SelectFids(i))
                    Me.CadObj.DeleteObject(Me.Ad.fno3, Me.Ad.SelectFids(i))
                End If
            Next
        End If
        If Me.Ad.ArcSelectFids IsNot Nothing AndAlso Me.Ad.ArcSelectFids.Length > 0 Then
            For i As Integer = 0 To Me.Ad.ArcSelectFids.Length - 1
                If Me.Ad.ArcSelectFids(i) <> 0 Then
                    If Me.Ad.ArcSelectFids(i) = -1 Then
                        Dim param As Integer = LayParamClass.ApendLayParam()
                        theRec.status = param
                        theRec.fid = ProjFid.NextVal()
                        theRec.type = Me.Ad.ArcSelectTypes(i)

                        theRec.caption = DBOperationClass.GetNameByType(theRec.type)
                        Dim pencode As Integer = DBOperationClass.GetLayPenCode(theRec.type)

                        Me.AddArc(Me.Ad.fno, theRec, Me.CadObj, Me.Ad.MidArcs(i).OriginPt, Me.Ad.MidArcs(i).Radius, Me.Ad.MidArcs(i).StartAngle, Me.Ad.MidArcs(i).EndAngle, pencode)
                        Me.AddArc(Me.Ad.fno1, theRec, Me.CadObj, Me.Ad.IntArcs(i).OriginPt, Me.Ad.IntArcs(i).Radius, Me.Ad.IntArcs(i).StartAngle, Me.Ad.IntArcs(i).EndAngle, pencode)
                        Me.AddArc(Me.Ad.fno2, theRec, Me.CadObj, Me.Ad.OutArcs(i).OriginPt, Me.Ad.OutArcs(i).Radius, Me.Ad.OutArcs(i).StartAngle, Me.Ad.OutArcs(i).EndAngle, pencode)


                        ply = Me.GetTTJPly(theRec.type)
                        Me.AddArcFont(Me.Ad.fno3, theRec, Me.CadObj, Me.Ad.MidArcs(i).OriginPt, Me.Ad.MidArcs(i).Radius, Me.Ad.MidArcs(i).StartAngle, Me.Ad.MidArcs(i).EndAngle, ply, pencode)
                    ElseIf Me.Ad.ArcSelectFids(i) > 0 Then

                        Dim propertype As Integer = LayParamClass.GetProperType(Me.CadObj, Me.Ad.fno, Me.Ad.ArcSelectFids(i))

                        Dim param As Integer = 0
                        If propertype = 0 Then
                            param = LayParamClass.ApendLayParam()
                        ElseIf propertype = 1 Then
                            Dim heightup As String = ""
                            Dim heightdown As String = ""
                            If LayParamClass.GetLayParam(Me.CadObj, Me.Ad.fno, Me.Ad.ArcSelectFids(i), heightup, heightdown, Nothing) = False Then
                                Continue For
                            End If
                            param = LayParamClass.ApendLayParam(heightup, heightdown, Nothing)
                        ElseIf propertype = 2 Then
                            Dim heightup1 As String = ""
                            Dim heightup2 As String = ""
                            Dim heightdown As String = ""
                            Dim UpPt1 As PointDouble = Me.Ad.MediPs(j)
                            Dim UpPt2 As PointDouble = Me.Ad.MediPs(j + 1)
                            If LayParamClass.GetLayParam(Me.CadObj, Me.Ad.fno, Me.Ad.ArcSelectFids(i), UpPt1, heightup1, UpPt2, heightup2, heightdown, Nothing) = False Then
                                Continue For
                            End If
                            param = LayParamClass.ApendLayParam(heightup1, Me.Ad.MediPs(j), heightup2, Me.Ad.MediPs(j + 1), heightdown, Nothing, 0)
                        Else
                            Continue For
                        End If
                        theRec.status = param
                        theRec.fid = ProjFid.NextVal()
                        theRec.type = Me.Ad.ArcSelectTypes(i)

                        theRec.caption = DBOperationClass.GetNameByType(theRec.type)
                        Dim pencode As Integer = DBOperationClass.GetLayPenCode(theRec.type)

                        Me.AddArc(Me.Ad.fno, theRec, Me.CadObj, Me.Ad.MidArcs(i).OriginPt, Me.Ad.MidArcs(i).Radius, Me.Ad.MidArcs(i).StartAngle, Me.Ad.MidArcs(i).EndAngle, pencode)
                        Me.AddArc(Me.Ad.fno1, theRec, Me.CadObj, Me.Ad.IntArcs(i).OriginPt, Me.Ad.IntArcs(i).Radius, Me.Ad.IntArcs(i).StartAngle, Me.Ad.IntArcs(i).EndAngle, pencode)
                        Me.AddArc(Me.Ad.fno2, theRec, Me.CadObj, Me.Ad.OutArcs(i).OriginPt, Me.Ad.OutArcs(i).Radius, Me.Ad.OutArcs(i).StartAngle, Me.Ad.OutArcs(i).EndAngle, pencode)
                        ply = Me.GetTTJPly(theRec.type)
                        Dim theobj As GraphicsBlock = Me.CadObj.GetObjValue(Me.Ad.fno3, Me.Ad.ArcSelectFids(i))
                        Me.AddArcFont(Me.Ad.fno3, theRec, Me.CadObj, Me.Ad.MidArcs(i).OriginPt, Me.Ad.MidArcs(i).Radius, Me.Ad.MidArcs(i).StartAngle, Me.Ad.MidArcs(i).EndAngle, ply, theobj.PenCode)
                    End If
                End If
            Next
            For i As Integer = 0 To Me.Ad.ArcSelectFids.Length - 1
                If Me.Ad.ArcSelectFids(i) > 0 Then
                    Me.CadObj.DeleteObject(Me.Ad.fno, Me.Ad.ArcSelectFids(i))
                    Me.CadObj.DeleteObject(Me.Ad.fno1, Me.Ad.ArcSelectFids(i))
                    Me.CadObj.DeleteObject(Me.Ad.fno2, Me.Ad.ArcSelectFids(i))
                    Me.CadObj.DeleteObject(Me.Ad.fno3, Me.Ad.ArcSelectFids(i))
                End If
            Next
        End If
        theRec = Nothing
    End Sub
    ''' <summary>
    ''' Returns the CAD view to its idle state: tool 3, an empty tip, cursor 1 and no trace points.
    ''' </summary>
    Private Sub SetInitState()
        Me.CadObj.SetTool(3, Nothing, True)
        Me.CadObj.SetTipInfo(4, "", "")
        Me.CadObj.SetCursor(1)
        Me.CadObj.ResetTracePS()
    End Sub
    ''' <summary>
    ''' Moves the arc centre along the arc's mid angle according to the assistant form's alignment
    ''' text. The first option changes nothing, and the next two move it by minus and plus half the
    ''' width. Any other text is converted with CInt as an offset, and non-numeric text makes CInt
    ''' throw InvalidCastException.
    ''' </summary>
    Private Sub GetOriginPtByMLR(ByRef Arc As ArcShape, ByVal type As Integer)
        Dim angle As Double
        Dim ply As Integer
        Dim angle1 As Double
        Dim ply1 As Integer
        Dim rad As Double
        Dim offset As Integer
        Select Case My.Forms.AssistanForm.ComboParam.Text
            Case "居中"
                Exit Sub
            Case "靠左"
                ply = Me.GetTTJPly(type)
                ply = ply / 2
                ' The mid angle is the plain average of start and end; for example, 30 and 90 give
                ' 60, so a text of "150" moves the centre 150 along 60.
                angle = (Arc.StartAngle + Arc.EndAngle) / 2
                Arc.OriginPt = Func.ComponentMath.GetExtendPt(Arc.OriginPt, angle, -ply)
            Case "靠右"
                ply1 = Me.GetTTJPly(type)
                ply1 = ply1 / 2
                angle1 = (Arc.StartAngle + Arc.EndAngle) / 2
                Arc.OriginPt = Func.ComponentMath.GetExtendPt(Arc.OriginPt, angle1, ply1)
            Case Else
                Dim tmp As String = My.Forms.AssistanForm.ComboParam.Text
                offset = CInt(tmp)
                rad = (Arc.StartAngle + Arc.EndAngle) / 2
                Arc.OriginPt = Func.ComponentMath.GetExtendPt(Arc.OriginPt, rad, offset)
        End Select
    End Sub
    ''' <summary>
    ''' Width of a member type, computed from its public parameters as the first row's value plus
    ''' twice the second row's value. For example, 400 and 100 give 600. A failed query or no rows
    ''' returns 0, which makes AddCloseLine draw nothing.
    ''' </summary>
    Public Function GetTTJPly(ByVal type As Integer) As Integer
        Dim ds As DataSet = Nothing
        Dim sql As String = "Select a.value from pub_cpt_item_param a, ins_cpt_item b where b.id=? and b.pub_id=a.pid"
        PubModule.g_db.SqlParameters.Clear()
        ' The type is bound to the single ? placeholder in the SQL, so the parameter list is
        ' cleared first to remove values left by other queries on the shared connection.
        PubModule.g_db.SqlParameters.Add(type, Nothing, Nothing, Nothing)
        If PubModule.g_db.QueryInterfacePara(sql, ds, "构件公共实例图形参数不成功！") = False Then
            Return 0
        End If
        Dim ddjcply As Integer
        If ds.Tables(0).Rows.Count = 0 Then
            Return 0
        End If

        ddjcply = 0
        ddjcply += CInt(ds.Tables(0).Rows(0).Item("value"))
        ddjcply += CInt(ds.Tables(0).Rows(1).Item("value")) * 2
        Return ddjcply
    End Function
    ''' <summary>
    ''' Builds a closed outline around cenpt from the type's stored sizes, choosing the shape by the
    ''' graphic type of the type's public id. All points are then rotated by eddy about cenpt and,
    ''' unless jxAngle is -1, passed through GetJXPt. The method returns False when no sizes exist
    ''' or the graphic type is not handled.
    ''' </summary>
    Public Function GetDJCTPs(ByVal type As Integer, ByVal cenpt As PointDouble, ByVal eddy As Double, ByRef ps() As PointDouble, ByVal jxAngle As Double) As Boolean
        Dim psize() As Integer = Nothing
        DBOperationClass.GetMapInfoSize(type, psize)
        If psize Is Nothing Then
            Return False
        End If
        Dim gytype As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(type))
        Select Case gytype
            ' A rectangle psize(0) wide and psize(1) high, centred on cenpt; for example, sizes
            ' 1000 and 600 at (0,0) give corners (-500,-300), (500,-300), (500,300) and
            ' (-500,300).
            Case 40
                ReDim ps(4)
                ps(0).X = cenpt.X - psize(0) / 2
                ps(0).Y = cenpt.Y - psize(1) / 2
                ps(1).X = ps(0).X + psize(0)
                ps(1).Y = ps(0).Y
                ps(2).X = ps(1).X
                ps(2).Y = ps(1).Y + psize(1)
                ps(3).X = ps(2).X - psize(0)
                ps(3).Y = ps(2).Y
                ps(4) = ps(0)
            ' A base psize(0)+psize(1)+psize(2) wide and psize(3) high, centred vertically. On top
            ' sits a step psize(4) high whose flat top, psize(1) wide, is centred on cenpt.X
            ' because the left edge starts psize(0)+psize(1)/2 to the left.
            Case 43
                ReDim ps(6)
                ps(0).X = cenpt.X - (psize(0) + psize(1) / 2)
                ps(0).Y = cenpt.Y - psize(3) / 2
                ps(1).X = ps(0).X + psize(0) + psize(1) + psize(2)
                ps(1).Y = ps(0).Y
                ps(2).X = ps(1).X
                ps(2).Y = ps(1).Y + psize(3)
                ps(3).X = ps(2).X - psize(2)
                ps(3).Y = ps(2).Y + psize(4)
                ps(4).X = ps(3).X - psize(1)
                ps(4).Y = ps(3).Y
                ps(5).X = ps(4).X - psize(0)
                ps(5).Y = ps(4).Y - psize(4)
                ps(6) = ps(0)
            ' A rectangle psize(0) wide whose top edge passes through cenpt and which extends
            ' psize(1) downward. On top sits a flat psize(3) wide, centred on cenpt.X and psize(2)
            ' above it, joined back to the rectangle's top corners.
            Case 44
                ReDim ps(6)
                ps(0).X = cenpt.X - psize(0) / 2
                ps(0).Y = cenpt.Y - psize(1)
                ps(1).X = ps(0).X + psize(0)
                ps(1).Y = ps(0).Y
                ps(2).X = ps(1).X
                ps(2).Y = ps(1).Y + psize(1)
                ps(3).X = cenpt.X + psize(3) / 2
                ps(3).Y = ps(2).Y + psize(2)
                ps(4).X = ps(3).X - psize(3)
                ps(4).Y = ps(3).Y
                ps(5).X = ps(0).X
                ps(5).Y = ps(4).Y - psize(2)
                ps(6) = ps(0)
            ' A rectangle sized by psize(1) and psize(2), centred like the first shape.
            Case 45
                ReDim ps(4)
                ps(0).X = cenpt.X - psize(1) / 2
                ps(0).Y = cenpt.Y - psize(2) / 2
                ps(1).X = ps(0).X + psize(1)
                ps(1).Y = ps(0).Y
                ps(2).X = ps(1).X
                ps(2).Y = ps(1).Y + psize(2)
                ps(3).X = ps(2).X - psize(1)
                ps(3).Y = ps(2).Y
                ps(4) = ps(0)
            Case Else
                Return False
        End Select
        ' Rotation happens before the optional GetJXPt step, so that step works on the rotated
        ' outline.
        For i As Integer = 0 To ps.Length - 1
            Func.ComponentMath.RotatePoint(ps(i), eddy, cenpt)
        Next
        If jxAngle <> -1 Then
            ' GetJXPt gets a second point 100 along jxAngle from cenpt, so the line it uses passes
            ' through cenpt in that direction.
            Dim tmp As PointDouble = Func.ComponentMath.GetExtendPt(cenpt, jxAngle, 100)
            For i As Integer = 0 To ps.Length - 1
                ps(i) = Func.ComponentMath.GetJXPt(cenpt, tmp, ps(i))
            Next
        End If
        Return True

    End Function

End Class
