' Draws a single-line text entity, either on its own or inside a block insert. Both draw paths
' reject empty text and zero height, scale the x10, y20 anchor into output coordinates, and
' resolve the layer and pen. GetTextPt then receives the anchor together with the position code
' and size, and AddEntityFont1 adds the text under a fresh cadfid. Text size is higth times bili
' times Scaling, and the insert path also multiplies it by insert.xScaline.
Imports CADImport
Imports Func.GraphyClass

Public Class TCH_TEXT : Inherits DXFEntity
    Public x10, y20 As Double
    ''' <summary>
    ''' Defaults to 3.5 when nothing assigns it; scaled by bili and Scaling when drawn.
    ''' </summary>
    Public higth As Double = 3.5
    Public angle As Double

    Public mstr As String

    Public aligType As String
    Public levelType As String
    Public textType As String
    ''' <summary>
    ''' Position code given to GetTextPt along with the anchor; defaults to 10.
    ''' </summary>
    Public position As Integer = 10
    Public bili As Integer = 1

    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If mstr Is Nothing OrElse mstr.Length < 1 Then Return
        If higth = 0 Then Return
        Dim bstr As CadLib.PointDouble
        bstr.X = x10 * Scaling + dx
        bstr.Y = y20 * Scaling + dy

        Dim fno As Integer
        If fnos.Contains(layerName) Then
            fno = CInt(fnos(layerName))
        Else
            Return
        End If

        Dim cadPen As Integer = 1
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, cadPen) = False Then Return

        Dim cadPt As New CadLib.TextObjectBlock()

        Dim cadinfo As New CadLib.GraphyRec()
        cadfid += 1
        cadinfo.fid = cadfid
        cadinfo.status = 0
        cadinfo.caption = mstr

        ' Kept as a Double for GetTextPt and rounded with CInt only for AddEntityFont1: higth 3.5,
        ' bili 1, Scaling 1 gives 3.5, drawn as 4.
        Dim tmpSize As Double = higth * bili * Scaling
        GetTextPt(bstr, angle, position, mstr, tmpSize)
        AddEntityFont1(fno, cadinfo, cad, bstr, angle, CInt(tmpSize), cadPen)

    End Sub


    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        If mstr Is Nothing OrElse mstr.Length < 1 Then Return
        ' Only inserts whose absolute x and y scales agree within 0.001 are drawn, since the size
        ' below uses xScaline alone. An x scale of 2 with y -2 passes, while 2 with 1.5 is
        ' skipped.
        If Math.Abs(Math.Abs(insert.xScaline) - Math.Abs(insert.yScaline)) > 0.001 Then Return
        If higth = 0 Then Return
        If BlocksCol.Contains(insert.BlockName) = False Then Return
        Dim newTPt As New CadLib.PointDouble(x10, y20)
        RoatScalPt(newTPt, insert.Angle, insert.xScaline, insert.yScaline, New CadLib.PointDouble(DirectCast(BlocksCol(insert.BlockName), BlockClass).x, DirectCast(BlocksCol(insert.BlockName), BlockClass).y))

        Dim bstr As CadLib.PointDouble
        ' Block space to output: subtract the base point, add the insertion point, then scale and
        ' shift; insert.zls is not applied here.
        bstr.X = (newTPt.X - DirectCast(BlocksCol(insert.BlockName), BlockClass).x + insert.x) * Scaling + dx
        bstr.Y = (newTPt.Y - DirectCast(BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy

        Dim fno As Integer
        If fnos.Contains(insert.layerName) Then
            fno = CInt(fnos(insert.layerName))
        Else
            Return
        End If

        Dim cadPen As Integer = 1
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, cadPen) = False Then Return

        Dim cadinfo As New CadLib.GraphyRec()

        ' Example: higth 3.5, Scaling 1, xScaline 2, bili 1 gives size 7. A negative xScaline
        ' gives a negative size.
        Dim textSize As Integer = CInt(higth * Scaling * insert.xScaline * bili)

        cadfid += 1
        cadinfo.fid = cadfid
        cadinfo.status = DirectCast(BlocksCol(insert.BlockName), BlockClass).id
        cadinfo.caption = mstr
        ' Rotation is the text's angle plus insert.Angle, used both for the anchor step and for
        ' drawing.
        GetTextPt(bstr, angle + insert.Angle, position, mstr, textSize)
        AddEntityFont1(fno, cadinfo, cad, bstr, angle + insert.Angle, textSize, cadPen)
    End Sub

End Class
