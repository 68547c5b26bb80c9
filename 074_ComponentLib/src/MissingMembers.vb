Imports CadLib

' Written from their callers: members that the files of this library call on their own classes and the first
' commit does not hold.

Partial Public Class BaseComponet

    ''' <summary>
    ''' Marks a point of the tool's work (a support end, a bearing end) with a circle 500 across on the temporary
    ''' layer, as SetTipBoardClass's labelled marker does; DeleteTempDrawing clears it.
    ''' </summary>
    Public Sub TempDrawing(ByVal Origin As PointDouble)
        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal()
        Dim Col As New EllipseBlock
        Col.DblMbr.XMin = Origin.X - 250
        Col.DblMbr.YMin = Origin.Y - 250
        Col.DblMbr.XMax = Origin.X + 250
        Col.DblMbr.YMax = Origin.Y + 250
        CadObj.AppendObject(GetRealCNO(TFCNO), Col, rec)
    End Sub

    ''' <summary>
    ''' The entries of library component pubid on every paper: paperids(i) is the paper of entry types(i). Both stay
    ''' Nothing when it has none (ReDraw then has nothing to redraw).
    ''' </summary>
    Public Sub GetTypebyPubId(ByVal pubid As Integer, ByRef paperids() As Integer, ByRef types() As Integer)
        paperids = Nothing
        types = Nothing
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubid)
        If Not g_db.QueryInterfacePara("select pid, id from ins_cpt_item where pub_id=? order by id", ds, "查询构件实例表出错！") Then Exit Sub
        Dim n As Integer = ds.Tables(0).Rows.Count
        If n = 0 Then Exit Sub
        ReDim paperids(n - 1)
        ReDim types(n - 1)
        For i As Integer = 0 To n - 1
            paperids(i) = CInt(ds.Tables(0).Rows(i)("pid"))
            types(i) = CInt(ds.Tables(0).Rows(i)("id"))
        Next
    End Sub

    ''' <summary>
    ''' As the other CopyCom, with the source entries given as text: the copied objects are found on the source
    ''' layer by their type field (CadCore.GetFidsByField).
    ''' </summary>
    Public Sub CopyCom(ByVal yPaperId As Integer, ByVal mPaperId As Integer, ByVal ClassName As String, ByRef OldTypes() As String, ByRef NewTypes() As Integer)
        Dim olds() As Integer = Nothing
        OldTypes = Nothing
        CopyCom(yPaperId, mPaperId, ClassName, olds, NewTypes)
        If olds Is Nothing Then Exit Sub
        ReDim OldTypes(olds.Length - 1)
        For i As Integer = 0 To olds.Length - 1
            OldTypes(i) = CStr(olds(i))
        Next
    End Sub

    ''' <summary>
    ''' The tools' rubber-band preview: a line on the drawing panel. The points are screen points (all callers turn
    ''' them first), or real points turned to the screen here when IsReal is True.
    ''' </summary>
    Public Sub DrawLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal CadObj As CadCore, Optional ByVal IsReal As Boolean = False)
        If IsReal Then
            pt1 = CadObj.RealToSrc(pt1)
            pt2 = CadObj.RealToSrc(pt2)
        End If
        CadObj.g.DrawLine(Pens.White, CSng(pt1.X), CSng(pt1.Y), CSng(pt2.X), CSng(pt2.Y))
    End Sub

    ''' <summary>
    ''' The preview of an arc (angles counter-clockwise, as ArcShape keeps them), drawn as DefindAreaDlg draws its
    ''' arcs: the screen runs clockwise, so it starts at 360 - EndAngle. Centre and radius are on the screen, or real
    ''' ones turned to the screen when IsReal is True.
    ''' </summary>
    Public Sub DrawArc(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal CadObj As CadCore, Optional ByVal IsReal As Boolean = False)
        If IsReal Then
            Dim onArc As PointDouble = CadObj.RealToSrc(GetExtendPt(OriginPt, StartAngle, Radius))
            OriginPt = CadObj.RealToSrc(OriginPt)
            Radius = CalcDistance(OriginPt, onArc)
        End If
        If Radius = 0 Then Exit Sub
        CadObj.g.DrawArc(Pens.White, CSng(OriginPt.X - Radius), CSng(OriginPt.Y - Radius), CSng(Radius * 2), CSng(Radius * 2), CSng(360 - EndAngle), CSng(EndAngle - StartAngle))
    End Sub
End Class

Partial Public Class DecorateClass
    ''' <summary>The box around the outline that the points Ps (UserPoint, as GetGraphyByPs reads them) make.</summary>
    Private Sub GetPsMbr(ByVal Ps As Collection, ByRef mbr As MBRVar)
        Dim outline As GraphicsBlock = LayerObjectClass.GetGraphyByPs(Ps, CadObj)
        If outline Is Nothing Then Exit Sub
        LayerObjectClass.GetMbrValue(outline, mbr)
    End Sub
End Class

Partial Public Class GirderNotInWall
    ''' <summary>The object fid of layer fno (a wall) and its box.</summary>
    Private Sub GetMbrGrphy(ByVal CadObj As CadCore, ByVal fid As Integer, ByRef MBR As MBRVar, ByRef Graphy As GraphicsBlock, ByVal fno As Integer)
        Graphy = CadObj.GetObjValue(fno, fid)
        If Graphy Is Nothing Then Exit Sub
        LayerObjectClass.GetMbrValue(Graphy, MBR)
    End Sub
End Class

Partial Public Class SetMCDClass
    ''' <summary>
    ''' The locked wall (LockFno, LockFid) as the openings are placed on it: its centre line, the segment nearest pt
    ''' of a polyline (LockLine), or its arc (LockArc, angles counter-clockwise as ArcShape keeps them).
    ''' </summary>
    Private Sub GetLockLineOrLockArc(ByVal pt As PointDouble)
        LockLine = Nothing
        LockArc = Nothing
        Dim obj As GraphicsBlock = CadObj.GetObjValue(LockFno, LockFid)
        If TypeOf obj Is PolyLineBlock Then
            Dim ps() As PointDouble = CType(obj, PolyLineBlock).ps
            If ps Is Nothing OrElse ps.Length < 2 Then Exit Sub
            Dim best As Integer = 0
            Dim bestLen As Double = Double.MaxValue
            For i As Integer = 0 To ps.Length - 2
                Dim len As Double = GetPtToLine(ps(i), ps(i + 1), pt)
                If len < bestLen Then bestLen = len : best = i
            Next
            LockLine = {ps(best), ps(best + 1)}
        ElseIf TypeOf obj Is ArcBlock Then
            Dim arc As New ArcShape
            arc.OriginPt = GetOriginPtByMbr(obj.DblMbr)
            arc.Radius = GetRadiusByMbr(obj.DblMbr)
            arc.StartAngle = 360 - CType(obj, ArcBlock).EndAng
            arc.EndAngle = 360 - CType(obj, ArcBlock).StartAng
            LockArc = arc
        End If
    End Sub
End Class

Partial Public Class SetMCDClass
    ''' <summary>The current component entry (ins_cpt_item id) of the component panel, as GetCurType gives it.</summary>
    Private Function GetCurID() As Integer
        Return GetCurType()
    End Function
End Class

Partial Public Class ComHeightDlg
    ''' <summary>The heights of the first chosen object: its component (type) and its stored heights (status).</summary>
    Private Sub ComHeightDlg_Load(ByVal sender As Object, ByVal e As EventArgs)
        If fids Is Nothing OrElse fids.Length = 0 Then Return
        Dim rec As New CadLib.GraphyRec
        If Not CadObj.GetRecByfid(fno, fids(0), rec) Then Return
        type = rec.type
        Loadlay_cpt_property(rec.status)
    End Sub
End Class

Partial Public Class ComTQDTZCDlg
    ''' <summary>The properties of the record the caller named (type, id, id4).</summary>
    Private Sub ComTQDTZCDlg_Load(ByVal sender As Object, ByVal e As EventArgs)
        Loadlay_cpt_property(id)
    End Sub
End Class

Partial Public Class AutoGriderForm
    ''' <summary>The form opens with its first span row (0 to 1200, no lintel chosen), as 添加 adds the next.</summary>
    Private Sub AutoGriderForm_Load(ByVal sender As Object, ByVal e As EventArgs)
        If values.Count > 0 Then Return
        GetXLKValue()
        If values.Count = 0 Then Return
        DataGridView1.Rows.Add(id, CType(values(0), XLKValues).minValue(2), CType(values(0), XLKValues).maxValue(2), " ")
    End Sub
End Class

Partial Public Class OutWallBaoWenClass
    ''' <summary>The 1105 check of the insulation dialog, taken over before the outline search.</summary>
    Private In1105Check As Boolean
End Class

Partial Public Class TableForm
    ''' <summary>
    ''' Puts each text of texts into the table cell (a closed outline of the table's lines, unions) whose box holds
    ''' its insertion point; a text in no cell leaves texts (into restCol when given). With sizeCol given, the texts that
    ''' read as a size (600×600, or a plain number) move from texts to sizeCol, as the extraction sorts the texts it
    ''' reads itself.
    ''' </summary>
    Private Sub TextSelectUnion(ByVal texts As Collection, ByVal unions As Collection, ByVal restCol As Collection, ByVal sizeCol As Collection)
        If texts Is Nothing OrElse unions Is Nothing Then Exit Sub
        Dim kept As New List(Of text)
        For Each t As text In texts
            Dim obj As GraphicsBlock = CadObj.GetObjValue(t.fno, t.fid)
            Dim cell As UnionBlock = Nothing
            If TypeOf obj Is TextObjectBlock Then
                Dim pt As New PointDouble(CType(obj, TextObjectBlock).X, CType(obj, TextObjectBlock).Y)
                For Each u As UnionBlock In unions
                    Dim box As New MBRVar
                    LayerObjectClass.GetMbrValue(u, box)
                    If pt.X >= box.XMin AndAlso pt.X <= box.XMax AndAlso pt.Y >= box.YMin AndAlso pt.Y <= box.YMax Then cell = u : Exit For
                Next
            End If
            If cell Is Nothing Then
                If restCol IsNot Nothing Then restCol.Add(t)
                Continue For
            End If
            t.obj = cell
            If sizeCol IsNot Nothing AndAlso (sizeRegex.IsMatch(Trim(t.tstr)) OrElse IsNumeric(t.tstr)) Then
                sizeCol.Add(t)
            Else
                kept.Add(t)
            End If
        Next
        texts.Clear()
        For Each t As text In kept
            texts.Add(t)
        Next
    End Sub

    ''' <summary>
    ''' True when cell2 lies in the same table row as cell1, after it along the row direction angle (degrees,
    ''' counter-clockwise): its centre is off cell1's centre line by less than half cell1's height. distance is
    ''' how far along the row it lies.
    ''' </summary>
    Private Function SameRowTable(ByVal cell1 As UnionBlock, ByVal cell2 As UnionBlock, ByVal angle As Double, ByRef distance As Double) As Boolean
        If cell1 Is Nothing OrElse cell2 Is Nothing Then Return False
        Dim m1 As New MBRVar, m2 As New MBRVar
        LayerObjectClass.GetMbrValue(cell1, m1)
        LayerObjectClass.GetMbrValue(cell2, m2)
        Dim rad As Double = angle * Math.PI / 180
        Dim ux As Double = Math.Cos(rad), uy As Double = Math.Sin(rad)
        Dim dx As Double = (m2.XMin + m2.XMax - m1.XMin - m1.XMax) / 2
        Dim dy As Double = (m2.YMin + m2.YMax - m1.YMin - m1.YMax) / 2
        Dim along As Double = dx * ux + dy * uy
        Dim across As Double = Math.Abs(-dx * uy + dy * ux)
        Dim halfHeight As Double = (Math.Abs(-(m1.XMax - m1.XMin) * uy) + Math.Abs((m1.YMax - m1.YMin) * ux)) / 2
        distance = along
        Return along > 0 AndAlso across < halfHeight
    End Function
End Class

''' <summary>Declared by TestClass (its rinfo, which it does not read further); no member is used.</summary>
Public Class TreeInfo
End Class
