' Renders a DXF attribute-definition entity as one text item, either on the drawing itself or as
' part of a block insert. Each of the three routines picks the string to show (MRstr when isbolok
' is True, otherwise BJstr), drops empty text or zero height, and maps the anchor into output
' coordinates. Each then resolves the layer through fnos and the pen through SetSrcGraphPen, and
' stops without output if any step fails. The two draw overloads add the text to the CadCore
' through AddEntityFont and advance cadfid once each. GetdrawObj returns a separate
' TextObjectBlock and leaves cadfid unchanged.
Imports CADImport

Public Class DXFAttdef : Inherits DXFEntity

#Region "字段"
    Public x10, y20 As Double  '起点坐标

    Public x11, y21 As Double  '对齐方式

    ''' <summary>
    ''' Compared with exactly zero only; any other value goes on to rendering, where it is
    ''' multiplied by Scaling and rounded with CInt.
    ''' </summary>
    Public hight As Double  '文字高度0或缺省使用图形高度
    Public MRstr As String = "" '=""
    Public angle As Double '文本旋转角度默认为0
    Public TSstr As String  '提示符
    Public BJstr As String  '标签  <<<对于DXFText 为空
    Public lenght As Double = 0   '文字的长度 0
    Public TXTTypeName As String  '字体名称
    Public Xsf As Double = 1          '宽度系数
    Public Lpositive As Integer = 0   '那个边作为正面 通过方向7确定
    Public Hpositive As Integer = 0   '第二个方向

    ''' <summary>
    ''' Chooses the shown text: True selects MRstr, False selects BJstr, which may be Nothing.
    ''' </summary>
    Public isbolok As Boolean = False '标签是否存在

#End Region

#Region "方法"

    ''' <summary>
    ''' Free-standing case: the anchor is x10, y20 times Scaling plus dx, dy, and the record status
    ''' is 0.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        Dim tstr As String
        If isbolok = True Then
            tstr = MRstr
        Else
            tstr = BJstr
        End If

        ' OrElse short-circuits, so a Nothing string returns before Length is read.
        If tstr Is Nothing OrElse tstr.Length = 0 Then Return
        If hight = 0 Then Return
        Dim sPt, ePt As CadLib.PointDouble
        sPt.X = x10 * Scaling + dx
        sPt.Y = y20 * Scaling + dy

        ePt.X = x11 * Scaling + dx
        ePt.Y = y20 * Scaling + dy

        Dim fno As Integer
        ' The layer must already be mapped in fnos; an unmapped layer draws nothing rather than
        ' using a default.
        If fnos.Contains(layerName) Then
            fno = CInt(fnos(layerName))
        Else
            Return
        End If

        Dim cadPen As Integer = 1
        ' cadPen starts at 1 and is passed to SetSrcGraphPen; a False result stops the call before
        ' anything is added.
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, cadPen) = False Then Return

        Dim cadinfo As New CadLib.GraphyRec()
        ' Incremented before it is assigned, so this record gets the next cadfid value.
        cadfid += 1
        cadinfo.fid = cadfid
        cadinfo.status = 0
        cadinfo.caption = tstr
        ' Size is CInt(hight * Scaling), and CInt rounds halves to even: hight 1.25 at Scaling 2
        ' gives 2.5, drawn as size 2. No check for a size of 0 is made here.
        AddEntityFont(fno, cadinfo, cad, sPt, angle, CInt(hight * Scaling), 0, cadPen)
    End Sub


    ''' <summary>
    ''' Block-insert case: the layer comes from insert.layerName rather than the attribute's own,
    ''' and the record status carries the block's id.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        Dim tstr As String
        If isbolok = True Then
            tstr = MRstr
        Else
            tstr = BJstr
        End If

        If tstr Is Nothing OrElse tstr.Length = 0 Then Return
        If hight = 0 Then Return

        ' The block base point and id are read from BlocksCol, so an insert whose block name is
        ' not registered is skipped.
        If BlocksCol.Contains(insert.BlockName) = False Then
            Return
        End If

        Dim newTPt As New CadLib.PointDouble(x10, y20)
        Dim newTPt2 As New CadLib.PointDouble(x11, y21)
        ' RoatScalPt receives the insert's angle, its scales (the x scale multiplied by
        ' insert.zls) and the block base point; newTPt is read afterwards as the transformed
        ' point.
        RoatScalPt(newTPt, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New CadLib.PointDouble(DirectCast(BlocksCol(insert.BlockName), BlockClass).x, DirectCast(BlocksCol(insert.BlockName), BlockClass).y))
        Dim sPt As CadLib.PointDouble
        ' Moves the point from block space onto the insert: subtract the base point, add the
        ' insertion point, then scale and shift. Example: base (10,5), transformed (12,7), insert
        ' at (100,200), zls 1, Scaling 2, dx = dy = 0 gives (204, 404).
        sPt.X = (newTPt.X - DirectCast(BlocksCol(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
        sPt.Y = (newTPt.Y - DirectCast(BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy
        RoatScalPt(newTPt2, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New CadLib.PointDouble(DirectCast(BlocksCol(insert.BlockName), BlockClass).x, DirectCast(BlocksCol(insert.BlockName), BlockClass).y))
        Dim ePt As CadLib.PointDouble
        ePt.X = (newTPt2.X - DirectCast(BlocksCol(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
        ePt.Y = (newTPt2.Y - DirectCast(BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy

        Dim fno As Integer
        If fnos.Contains(insert.layerName) Then
            fno = CInt(fnos(insert.layerName))
        Else
            Return
        End If

        Dim cadPen As Integer = 1
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, cadPen) = False Then Return
        Dim cadinfo As New CadLib.GraphyRec()
        cadfid += 1
        cadinfo.fid = cadfid
        ' A non-zero status ties the record to the owning block through its id.
        cadinfo.status = DirectCast(BlocksCol(insert.BlockName), BlockClass).id
        cadinfo.caption = tstr
        AddEntityFont(fno, cadinfo, cad, sPt, angle, CInt(hight * Scaling), 0, cadPen)
    End Sub

    ''' <summary>
    ''' Builds the text for the caller instead of adding it to cad; every rejection returns Nothing.
    ''' </summary>
    Public Overrides Function GetdrawObj(ByVal cad As CadLib.CadCore, ByVal insert As DXFInsert, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double) As CadLib.GraphicsBlock
        Dim tstr As String
        If isbolok = True Then
            tstr = MRstr
        Else
            tstr = BJstr
        End If

        If tstr Is Nothing OrElse tstr.Length = 0 Then Return Nothing
        If hight = 0 Then Return Nothing

        If BlocksCol.Contains(insert.BlockName) = False Then
            Return Nothing
        End If

        Dim newTPt As New CadLib.PointDouble(x10, y20)
        Dim newTPt2 As New CadLib.PointDouble(x11, y21)
        ' Unlike the draw overload, this transform passes insert.xScaline without insert.zls, and
        ' insert.x is added without it.
        RoatScalPt(newTPt, insert.Angle, insert.xScaline, insert.yScaline, New CadLib.PointDouble(DirectCast(BlocksCol(insert.BlockName), BlockClass).x, DirectCast(BlocksCol(insert.BlockName), BlockClass).y))
        Dim sPt As CadLib.PointDouble
        sPt.X = (newTPt.X - DirectCast(BlocksCol(insert.BlockName), BlockClass).x + insert.x) * Scaling + dx
        sPt.Y = (newTPt.Y - DirectCast(BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy
        RoatScalPt(newTPt2, insert.Angle, insert.xScaline, insert.yScaline, New CadLib.PointDouble(DirectCast(BlocksCol(insert.BlockName), BlockClass).x, DirectCast(BlocksCol(insert.BlockName), BlockClass).y))
        Dim ePt As CadLib.PointDouble
        ePt.X = (newTPt2.X - DirectCast(BlocksCol(insert.BlockName), BlockClass).x + insert.x) * Scaling + dx
        ePt.Y = (newTPt2.Y - DirectCast(BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy

        Dim fno As Integer
        If fnos.Contains(insert.layerName) Then
            fno = CInt(fnos(insert.layerName))
        Else
            Return Nothing
        End If

        Dim cadPen As Integer = 1
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, cadPen) = False Then Return Nothing
        ' Rejects sizes that round to 0 or below: hight 0.2 at Scaling 2 gives 0.4, which rounds
        ' to 0, so Nothing is returned.
        If CInt(hight * Scaling) <= 0 Then Return Nothing
        Dim fontObj As New CadLib.TextObjectBlock()
        ' Here the layer number is stored in PatternCode.
        fontObj.PatternCode = fno
        fontObj.PenCode = cadPen
        fontObj.TextSize = CInt(hight * Scaling)
        fontObj.TextStr = tstr
        ' CalcTextPos sets the placement from sPt and the attribute's own angle; insert.Angle is
        ' not added to it.
        CalcTextPos(fontObj, sPt, angle)
        Return fontObj
    End Function

#End Region
End Class
