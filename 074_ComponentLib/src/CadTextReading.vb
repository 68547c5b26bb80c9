Imports CadLib

' Written from their callers (the label passes GetZSign and GetZSignByChuangKou of the CAD conversion forms), which
' the first commit does not hold: reading one object of a label layer. A text becomes a ComText; with 组合字体
' (CheckComText) checked it goes to the texts that ComTextClass joins (textKeyCol for a text that carries a name,
' one with a letter in it such as KZ1 or KL2(3), textCol for the fragments such as 300×600), otherwise it is taken
' as it stands. The lines of a label (its leaders) go with the label lines.

''' <summary>The text of a CAD label as the conversion forms read it.</summary>
Module CadTextReading
    Friend Function ToComText(ByVal fno As Integer, ByVal fid As Integer, ByVal txt As TextObjectBlock) As ComText
        Dim ct As New ComText
        ct.fno = fno
        ct.fid = fid
        ct.str = txt.TextStr
        ct.angle = txt.Angle
        ct.pt = New PointDouble(txt.X, txt.Y)
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(txt, mbr)
        ct.MBR = mbr
        ct.mbrpt = New PointDouble((mbr.XMin + mbr.XMax) / 2, (mbr.YMin + mbr.YMax) / 2)
        ct.textObj = txt
        Return ct
    End Function

    ''' <summary>A text that names a component (a letter in it) rather than a size or count fragment.</summary>
    Friend Function IsKeyText(ByVal str As String) As Boolean
        If str Is Nothing Then Return False
        For Each c As Char In str
            If (c >= "A"c AndAlso c <= "Z"c) OrElse (c >= "a"c AndAlso c <= "z"c) Then Return True
        Next
        Return False
    End Function
End Module

Partial Public Class PoleForm
    ''' <summary>One object of a column label layer: its text into the label texts, its lines into zbzLineCol.</summary>
    Private Sub IsAddInZbzcol(ByVal fno As Integer, ByVal fid As Integer)
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If TypeOf obj Is TextObjectBlock Then
            Dim ct As ComText = ToComText(fno, fid, CType(obj, TextObjectBlock))
            If Not CheckComText.Checked Then
                ComTextCol.Add(ct)
            ElseIf IsKeyText(ct.str) Then
                textKeyCol.Add(ct)
            Else
                textCol.Add(ct)
            End If
        ElseIf TypeOf obj Is PolyLineBlock Then
            Dim ps() As PointDouble = CType(obj, PolyLineBlock).ps
            For i As Integer = 0 To ps.Length - 2
                Dim line As LineShape = Nothing
                line.Pt1 = ps(i)
                line.pt2 = ps(i + 1)
                zbzLineCol.Add(line)
            Next
        ElseIf TypeOf obj Is UnionBlock Then
            GetUnionLine(CType(obj, UnionBlock))
        End If
    End Sub
End Class

Partial Public Class DLJForm
    ''' <summary>One object of a label layer, read as PoleForm reads its column labels.</summary>
    Private Sub IsAddInZbzcol(ByVal fno As Integer, ByVal fid As Integer)
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If TypeOf obj Is TextObjectBlock Then
            Dim ct As ComText = ToComText(fno, fid, CType(obj, TextObjectBlock))
            If Not CheckComText.Checked Then
                ComTextCol.Add(ct)
            ElseIf IsKeyText(ct.str) Then
                textKeyCol.Add(ct)
            Else
                textCol.Add(ct)
            End If
        ElseIf TypeOf obj Is PolyLineBlock Then
            Dim ps() As PointDouble = CType(obj, PolyLineBlock).ps
            For i As Integer = 0 To ps.Length - 2
                Dim line As LineShape = Nothing
                line.Pt1 = ps(i)
                line.pt2 = ps(i + 1)
                zbzLineCol.Add(line)
            Next
        ElseIf TypeOf obj Is UnionBlock Then
            GetUnionLine(CType(obj, UnionBlock))
        End If
    End Sub
End Class

Partial Public Class GirderChangleForm
    ''' <summary>One object of a beam label layer: a text is judged as a beam label (NameIsTrue), a line or arc is
    ''' kept as a label line (GraphicsLbZAdd).</summary>
    Private Sub LbzAnalysis(ByVal fno As Integer, ByVal fid As Integer)
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If TypeOf obj Is TextObjectBlock Then
            Dim ct As ComText = ToComText(fno, fid, CType(obj, TextObjectBlock))
            If Not CheckComText.Checked Then
                NameIsTrue(ct)
            ElseIf IsKeyText(ct.str) Then
                textKeyCol.Add(ct)
            Else
                textCol.Add(ct)
            End If
        ElseIf obj IsNot Nothing Then
            GraphicsLbZAdd(obj)
        End If
    End Sub

    ''' <summary>The first pass of a window conversion: only the texts, judged into col (NameIsTruebyChuangKou).</summary>
    Private Sub LbzAnalysisbyChuangKou(ByVal fno As Integer, ByVal fid As Integer, ByVal col As Collection)
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If Not TypeOf obj Is TextObjectBlock Then Return
        Dim ct As ComText = ToComText(fno, fid, CType(obj, TextObjectBlock))
        If Not CheckComText.Checked Then
            NameIsTruebyChuangKou(ct, col)
        ElseIf IsKeyText(ct.str) Then
            textKeyCol.Add(ct)
        Else
            textCol.Add(ct)
        End If
    End Sub
End Class

Partial Public Class JCLForm
    ''' <summary>One object of a foundation-beam label layer, read as GirderChangleForm reads its beam labels.</summary>
    Private Sub LbzAnalysis(ByVal fno As Integer, ByVal fid As Integer)
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If TypeOf obj Is TextObjectBlock Then
            Dim ct As ComText = ToComText(fno, fid, CType(obj, TextObjectBlock))
            If Not CheckComText.Checked Then
                NameIsTrue(ct)
            ElseIf IsKeyText(ct.str) Then
                textKeyCol.Add(ct)
            Else
                textCol.Add(ct)
            End If
        ElseIf obj IsNot Nothing Then
            GraphicsLbZAdd(obj)
        End If
    End Sub

    Private Sub LbzAnalysisByChuangKou(ByVal fno As Integer, ByVal fid As Integer, ByVal col As Collection)
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If Not TypeOf obj Is TextObjectBlock Then Return
        Dim ct As ComText = ToComText(fno, fid, CType(obj, TextObjectBlock))
        If Not CheckComText.Checked Then
            NameIsTruebyChuangKou(ct, col)
        ElseIf IsKeyText(ct.str) Then
            textKeyCol.Add(ct)
        Else
            textCol.Add(ct)
        End If
    End Sub
End Class
