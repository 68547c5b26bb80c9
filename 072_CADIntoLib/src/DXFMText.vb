' Turns a multiline text entity into CadCore text objects. The raw string is cleaned of inline
' format codes by GetMTextContents and split into lines. AddText then places each line by the
' nine-way position code, the x11/y21 direction and angle. The two draw overloads differ in how
' the insertion point is found: either scaled and offset directly, or carried through a block
' insert's rotation, scale and base point. They also differ in the status stored on the record.
' GetdrawObj builds one unsplit, unaligned text object for an insert instead of appending lines,
' and each appended line takes a fresh value from the shared cadfid counter.
Imports CadLib
Imports System.Text.RegularExpressions
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Func
Imports System.Linq
Public Class DXFMText
    Inherits DXFEntity
    Public x10, y20 As Double ' 文本左下角坐标
    ''' <summary>
    ''' Text height before Scaling; a zero height skips drawing in every path.
    ''' </summary>
    Public hight As Double
    Public str As String
    Public otherStr() As String = Nothing
    Public TextTypeName As String
    ''' <summary>
    ''' Extra rotation in degrees, added by AddText to the angle taken from x11/y21; GetdrawObj uses
    ''' it alone.
    ''' </summary>
    Public angle As Double
    ''' <summary>
    ''' Direction vector of the text; AddText turns it into a base angle with Atan2, so only its
    ''' direction counts, not its length.
    ''' </summary>
    Public x11, y21 As Double
    Public Direction As Integer
    ''' <summary>
    ''' Attachment code read by AddText, following the labels on its cases: 1-3 top row, 4-6 middle,
    ''' 7-9 bottom, each left, centre, right; any other value leaves every line at (0, 0).
    ''' </summary>
    Public position As Integer
    ''' <summary>
    ''' Draws an entity outside any block: the point is x10/y20 times Scaling plus the offset. The
    ''' layer must be in fnos and SetSrcGraphPen must succeed, or nothing is drawn. The record gets
    ''' status 0 and a fid that AddText replaces for each line.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If str Is Nothing Then Exit Sub
        If str.Length = 0 Then Exit Sub
        ' txt holds the cleaned lines joined with vbCrLf, which AddText splits again.
        Dim txt = GetMTextContents(str)
        If hight = 0 Then Exit Sub
        Dim pt1 As PointDouble
        pt1.X = x10 * Scaling + dx
        pt1.Y = y20 * Scaling + dy

        Dim fno = 0
        If fnos.Contains(layerName) Then
            fno = fnos(layerName)
        Else
            Exit Sub
        End If
        Dim pencode = 1, h As Integer
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, pencode) = False Then Exit Sub
        Dim rec As New GraphyRec
        rec.status = 0
        cadfid += 1
        rec.fid = cadfid
        ' Assigning the Double to the Integer h rounds it.
        h = hight * Scaling
        ' This limit tests the scaled height, so text under one unit tall after Scaling is
        ' dropped.
        If h < 1 Then Exit Sub
        AddText(cad, fno, rec, pt1, pencode, txt, h)
    End Sub
    ''' <summary>
    ''' Draws the text as part of a block insert. Inserts whose absolute X and Y scales differ by
    ''' more than 0.001 are skipped, so the single height taken from xScaline fits both axes; a
    ''' mirror with a negative scale still passes.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If Abs(Abs(insert.xScaline) - Abs(insert.yScaline)) > 0.001 Then
            Exit Sub
        End If
        If str Is Nothing Then Exit Sub
        If str.Length = 0 Then Exit Sub
        Dim txt = GetMTextContents(str)
        If hight = 0 Then Exit Sub
        If BlocksCol.Contains(insert.BlockName) = False Then Exit Sub
        Dim pt11, pt1 As PointDouble
        pt1.X = x10
        pt1.Y = y20
        ' The stored point is rotated and scaled about the block base point, with zls folded into
        ' the X scale.
        RoatScalPt(pt1, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(BlocksCol(insert.BlockName), BlockClass).x, CType(BlocksCol(insert.BlockName), BlockClass).y))
        ' The point is moved from the block base to the insert position (X also times zls), then
        ' scaled and offset. Example: base X 10, rotated X 12, insert X 100, zls 1, Scaling 2, dx
        ' 5 gives (12 - 10 + 100) * 2 + 5 = 209.
        pt11.X = (pt1.X - CType(BlocksCol(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
        pt11.Y = (pt1.Y - CType(BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy

        Dim fno = 0
        If fnos.Contains(insert.layerName) Then
            fno = fnos(insert.layerName)
        Else
            Exit Sub
        End If
        Dim pencode = 1, h As Integer
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, pencode) = False Then Exit Sub
        Dim rec As New GraphyRec
        ' Status carries the block id, where top-level text uses 0.
        rec.status = CType(BlocksCol(insert.BlockName), BlockClass).id
        cadfid += 1
        rec.fid = cadfid
        ' CInt rounds and Abs keeps a mirrored insert with negative scale at a positive height.
        h = Abs(CInt(hight * Scaling * insert.xScaline))
        If h < 1 Then Exit Sub
        AddText(cad, fno, rec, pt11, pencode, txt, h)
    End Sub
    Public Sub AddText(ByVal cad As CadCore, ByVal fno As Integer, ByVal rec As GraphyRec, ByVal pt1 As PointDouble, ByVal pencode As Integer, ByVal str As String, ByVal textHigth As Integer)
        Dim f As Double, str1 As String = str
        ' Splits on vbCrLf, the separator GetMTextContents joins with, so each \P line becomes its
        ' own text object.
        Dim strArr() As String = str1.Split(New String() {vbCrLf}, StringSplitOptions.None)
        If strArr Is Nothing OrElse strArr.Length = 0 Then Exit Sub

        Dim pt0 As New PointDouble(0, 0)
        Dim ptargument As New PointDouble(Me.x11, Me.y21)
        ' Base angle in degrees from the x11/y21 direction, folded into -90..90: direction (-1, 0)
        ' gives 180, folded to 0; (-1, -1) gives -135, folded to 45; (0, -1) stays -90.
        f = Math.Atan2(Me.y21, Me.x11) * 180 / Math.PI
        If f > 90 And f <= 180 Then f -= 180
        If f >= -180 And f < -90 Then f += 180
        f += Me.angle

        For j = 0 To strArr.Length - 1
            rec.caption = strArr(j)
            cadfid += 1
            rec.fid = cadfid
            Dim TextObj As New TextObjectBlock
            TextObj.TextSize = textHigth
            TextObj.TextStr = rec.caption
            ' Angle is stored as 360 - f, the opposite turning sense to f.
            TextObj.Angle = 360 - f
            Dim newPt As New PointDouble
            Dim gpth As New GraphicsPath
            Dim ff As New FontFamily("arial")
            ' The line width is measured from an Arial path in style 2 (italic) at TextSize; it is
            ' used only to shift centred and right-aligned lines.
            gpth.AddString(strArr(j), ff, 2, TextObj.TextSize, New Point(0, 0), StringFormat.GenericDefault)

            Dim rctText As New RectangleF
            rctText = gpth.GetBounds()
            ff.Dispose()
            gpth.Dispose()
            Select Case Me.position
                Case 1 '左上
                    newPt.X = pt1.X
                    ' Rows step down 1.5 text heights per line index below pt1.
                    newPt.Y = pt1.Y - textHigth * 1.5 * j
                    RotatePoint(newPt, f, pt1)
                Case 2 '上中
                    newPt.X = pt1.X - (rctText.Width / 2)
                    newPt.Y = pt1.Y - textHigth * 1.5 * j
                    RotatePoint(newPt, f, pt1)
                Case 3 '右上
                    newPt.X = pt1.X - (rctText.Width)
                    newPt.Y = pt1.Y - textHigth * 1.5 * j
                    RotatePoint(newPt, f, pt1)
                Case 4 '左中
                    newPt.X = pt1.X
                    ' Middle rows start part of the block height above pt1: with height 10 and two
                    ' lines this is (20 + 10 - 1) / 2 = 14.5, so the lines sit at 14.5 and 4.5.
                    newPt.Y = pt1.Y + (textHigth * strArr.Length + (textHigth / 2) * (strArr.Length) - 1) / 2 - textHigth * 1.5 * j
                    RotatePoint(newPt, f, pt1)
                Case 5 '正中
                    newPt.X = pt1.X - (rctText.Width / 2)
                    newPt.Y = pt1.Y + (textHigth * strArr.Length + (textHigth / 2) * (strArr.Length) - 1) / 2 - textHigth * 1.5 * j
                    RotatePoint(newPt, f, pt1)
                Case 6 '右中
                    newPt.X = pt1.X - (rctText.Width)
                    newPt.Y = pt1.Y + (textHigth * strArr.Length + (textHigth / 2) * (strArr.Length) - 1) / 2 - textHigth * 1.5 * j
                    RotatePoint(newPt, f, pt1)
                Case 7 '左下
                    newPt.X = pt1.X
                    ' Bottom rows start the whole block height above pt1: with height 10 and two
                    ' lines the lines sit at 29 and 14.
                    newPt.Y = pt1.Y + (textHigth * strArr.Length + (textHigth / 2) * (strArr.Length) - 1) - textHigth * 1.5 * j
                    RotatePoint(newPt, f, pt1)
                Case 8 '下中
                    newPt.X = pt1.X - (rctText.Width / 2)
                    newPt.Y = pt1.Y + (textHigth * strArr.Length + (textHigth / 2) * (strArr.Length) - 1) - textHigth * 1.5 * j
                    RotatePoint(newPt, f, pt1)
                Case 9 '右下
                    newPt.X = pt1.X - (rctText.Width)
                    newPt.Y = pt1.Y + (textHigth * strArr.Length + (textHigth / 2) * (strArr.Length) - 1) - textHigth * 1.5 * j
                    RotatePoint(newPt, f, pt1)
            End Select

            TextObj.X = newPt.X
            TextObj.Y = newPt.Y
            TextObj.PenCode = pencode
            ' The same rec goes with every line, carrying that line's caption and fid.
            cad.AppendObject(fno, TextObj, rec)
        Next
    End Sub
    ''' <summary>
    ''' Builds one text object for an insert without appending it. The point, checks and height
    ''' follow the insert draw, but txt keeps its vbCrLf breaks and no position alignment is
    ''' applied. Angle is the entity angle alone and no fid is taken.
    ''' </summary>
    Public Overrides Function GetdrawObj(ByVal cad As CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double) As GraphicsBlock
        If Abs(Abs(insert.xScaline) - Abs(insert.yScaline)) > 0.001 Then
            Return Nothing
        End If
        If str Is Nothing Then Return Nothing
        If str.Length = 0 Then Return Nothing
        Dim txt = GetMTextContents(str)
        If hight = 0 Then Return Nothing
        If BlocksCol.Contains(insert.BlockName) = False Then Return Nothing
        Dim pt11, pt1 As PointDouble
        pt1.X = x10
        pt1.Y = y20
        RoatScalPt(pt1, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New PointDouble(CType(BlocksCol(insert.BlockName), BlockClass).x, CType(BlocksCol(insert.BlockName), BlockClass).y))
        pt11.X = (pt1.X - CType(BlocksCol(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
        pt11.Y = (pt1.Y - CType(BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy

        Dim fno = 0
        If fnos.Contains(insert.layerName) Then
            fno = fnos(insert.layerName)
        Else
            Return Nothing
        End If
        Dim pencode = 1, h As Integer
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, pencode) = False Then Return Nothing
        h = Abs(CInt(hight * Scaling * insert.xScaline))
        If h < 1 Then Return Nothing
        Dim TextObj As New TextObjectBlock
        TextObj.PenCode = pencode
        TextObj.TextSize = h
        TextObj.TextStr = txt
        TextObj.X = pt11.X
        TextObj.Y = pt11.Y
        TextObj.Angle = angle
        TextObj.ObjCode = fno
        Return TextObj
    End Function

    ''' <summary>
    ''' Removes MText inline codes line by line, then joins the lines with vbCrLf.
    ''' </summary>
    Public Function GetMTextContents(ByVal str As String) As String
        ' Only upper-case \P starts a new line.
        Dim StrLines() As String = str.Split(New String() {"\P"}, StringSplitOptions.None), i As Integer
        For i = 0 To StrLines.Length - 1
            ' Drops unescaped braces, \O, \L, \P and \~, and the \C \F \H \T \Q \W \A codes
            ' through their semicolon. IgnoreCase lets a lower-case \p left after the split be
            ' removed here. Example: "{\Farial|b0;Hello}" becomes "Hello".
            StrLines(i) = Regex.Replace(StrLines(i), "(?<!\\)[{}]|\\[OLP\~]|\\[CFHTQWA][^;]*;", "", RegexOptions.IgnoreCase)
            ' Stacked fractions become bracketed, e.g. "\S1/2;" gives "(1/2)"; # and ^ separators
            ' are also shown as /.
            StrLines(i) = Regex.Replace(StrLines(i), "\\S(.*?)[/#\^](.*?)(;|$)", "($1/$2)", RegexOptions.IgnoreCase)
            ' Escaped braces are unescaped last, after the first pattern has passed over them.
            StrLines(i) = Regex.Replace(StrLines(i), "\\([{}])", "$1")
        Next
        GetMTextContents = String.Join(vbCrLf, StrLines)
    End Function
    ''' <summary>
    ''' Strips the same codes into one line with no breaks: \P is deleted and \~ becomes a space.
    ''' Stacks keep both parts with nothing between them, so "\S1^2;" gives "12".
    ''' </summary>
    Public Function GetMTextUnformatString(ByVal MTextString As String) As String

        Dim result As String = MTextString
        Const pstr1 As String = "\\\\"
        Const pstr2 As String = "\\S(.[^;]*)(\^|#|\\)(.[^;]*);"
        Const pstr3 As String = "(\\F|\\C|\\H|\\T|\\Q|\\W|\\A)(.[^;]*);"
        Const pstr4 As String = "(\\L|\\O)"
        Const pstr5 As String = "\\~"
        Const pstr6 As String = "\\P"
        Const pstr7 As String = "({|})"
        Const ptr1 As String = Chr(1)
        Const pstr10 As String = "\x01"
        ' Double backslashes are parked as Chr(1) first so they are not read as the start of a
        ' code; the last step puts each pair back.
        result = Regex.Replace(result, pstr1, ptr1)
        result = Regex.Replace(result, pstr2, "$1$3")
        result = Regex.Replace(result, pstr3, "")
        result = Regex.Replace(result, pstr4, "")
        result = Regex.Replace(result, pstr5, " ")
        result = Regex.Replace(result, pstr6, "")
        result = Regex.Replace(result, pstr7, "")
        result = Regex.Replace(result, pstr10, "\\")
        Return result
    End Function
End Class
