Imports CadLib

' Written from their callers (BtnChange's and ChuanKouChangle's conversion, beside GetAllZL and GetSelectZL), which
' the first commit does not hold: reading the axis signs (轴符) of the CAD drawing. The objects of the sign layers
' (ZFFnocol) are sorted into circles, texts, lines and arcs; a circle with a text at its middle becomes an axis sign
' with its leader (GetTextMbrPTinEllipse, GetSignLine); the lines, arcs and texts left over are the dimension
' lines (zfLinecol, zfArcCol) and texts (ZfTextcol) that the conversion redraws (CADChangeAxisClass2.SetCols).
Partial Public Class AxisFrom

    ''' <summary>Every object of the sign layers.</summary>
    Private Sub GetAllSize()
        Dim ellipses As New Collection, texts As New Collection, lines As New Collection
        For i As Integer = 1 To ZFFnocol.Count
            Dim fno As Integer = ZFFnocol.Item(i)
            Dim ids() As Integer = Nothing
            CadObj.GetAllObjs(fno, ids)
            If ids Is Nothing Then Continue For
            For j As Integer = 0 To ids.Length - 1
                AddSignPart(fno, ids(j), ellipses, texts, lines)
            Next
        Next
        MakeSigns(ellipses, texts, lines)
    End Sub

    ''' <summary>The selected objects of the sign layers.</summary>
    Private Sub GetSelectSize()
        Dim ellipses As New Collection, texts As New Collection, lines As New Collection
        For i As Integer = 1 To ZFFnocol.Count
            Dim fno As Integer = ZFFnocol.Item(i)
            If selectFno Is Nothing Then Exit For
            For j As Integer = 0 To selectFno.Length - 1
                If selectFno(j) = fno Then AddSignPart(fno, selectFid(j), ellipses, texts, lines)
            Next
        Next
        MakeSigns(ellipses, texts, lines)
    End Sub

    Private Sub AddSignPart(ByVal fno As Integer, ByVal fid As Integer, ByVal ellipses As Collection, ByVal texts As Collection, ByVal lines As Collection)
        Dim rec As New GraphyRec
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)
        If obj Is Nothing Then Return
        If TypeOf obj Is EllipseBlock Then
            Dim circle As New ArcShape
            circle.OriginPt = GetOriginPtByMbr(obj.DblMbr)
            circle.Radius = GetRadiusByMbr(obj.DblMbr)
            ellipses.Add(circle)
        ElseIf TypeOf obj Is TextObjectBlock Then
            Dim txt As New zftext
            txt.zfno = fno
            txt.zfid = fid
            txt.zfpt = New PointDouble(CType(obj, TextObjectBlock).X, CType(obj, TextObjectBlock).Y)
            txt.mbrzpt = GetOriginPtByMbr(obj.DblMbr)
            ' a text object's text is its record's caption (TextStr is not read back from the drawing)
            txt.zfstr = rec.caption
            texts.Add(txt)
        ElseIf TypeOf obj Is PolyLineBlock Then
            Dim pts() As PointDouble = CType(obj, PolyLineBlock).ps
            For d As Integer = 0 To pts.Length - 2
                Dim line As New LineShape
                line.Pt1 = pts(d)
                line.pt2 = pts(d + 1)
                lines.Add(line)
            Next
        ElseIf TypeOf obj Is ArcBlock Then
            Dim arcline As New ArcShape
            arcline.OriginPt = GetOriginPtByMbr(obj.DblMbr)
            arcline.Radius = GetRadiusByMbr(obj.DblMbr)
            arcline.StartAngle = 360 - CType(obj, ArcBlock).EndAng
            arcline.EndAngle = 360 - CType(obj, ArcBlock).StartAng
            zfArcCol.Add(arcline)
        ElseIf TypeOf obj Is UnionBlock Then
            GetLineArc(CType(obj, UnionBlock), lines, zfArcCol)
        End If
    End Sub

    Private Sub MakeSigns(ByVal ellipses As Collection, ByVal texts As Collection, ByVal lines As Collection)
        GetTextMbrPTinEllipse(ellipses, texts, lines)
        For Each line As LineShape In lines
            zfLinecol.Add(line)
        Next
        For Each txt As zftext In texts
            ZfTextcol.Add(txt)
        Next
    End Sub
End Class
