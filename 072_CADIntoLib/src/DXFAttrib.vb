' Renders a DXF attribute entity as one text item, either free-standing or inside a block insert.
' Every routine shows MRstr when isbolok is True and BJstr otherwise. Each routine gives up on
' empty text, zero height, an unmapped layer or a failed pen setup, and the insert routines also
' give up on an unregistered block. The text is placed at the transformed x10, y20 anchor. The
' draw overloads hand the text to the CadCore via AddEntityFont and take the next cadfid, while
' GetdrawObj returns a TextObjectBlock to the caller and takes no id.
Imports CADImport

Public Class DXFAttrib : Inherits DXFEntity
#Region "字段"
    ''' <summary>
    ''' Drawing-unit anchor; sPt, the point actually handed on for placement, is derived from x10,
    ''' y20.
    ''' </summary>
    Public x10, y20 As Double  '起点坐标

    Public x11, y21 As Double  '对齐方式

    ''' <summary>
    ''' Tested for exact zero only; negative values pass the draw routines and are rounded by CInt
    ''' after scaling.
    ''' </summary>
    Public hight As Double  '文字高度0或缺省使用图形高度
    Public MRstr As String = "" '=""
    Public angle As Double '文本旋转角度默认为0
    Public BJstr As String  '标签  <<<对于DXFText 为空
    Public lenght As Double = 0   '文字的长度 0
    Public TXTTypeName As String  '字体名称
    Public Xsf As Double = 1          '宽度系数
    Public Lpositive As Integer = 0   '那个边作为正面 通过方向7确定
    Public Hpositive As Integer = 0   '第二个方向

    Public isbolok As Boolean = False '标签是否存在
#End Region

#Region "方法"

    ''' <summary>
    ''' Free-standing case: the anchor is x10, y20 times Scaling plus dx, dy, and the record status
    ''' stays 0.
    ''' </summary>
    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        Dim tstr As String
        If isbolok = True Then
            tstr = MRstr
        Else
            tstr = BJstr
        End If

        If tstr Is Nothing OrElse tstr.Length = 0 Then Return
        If hight = 0 Then Return
        Dim sPt, ePt As CadLib.PointDouble
        sPt.X = x10 * Scaling + dx
        sPt.Y = y20 * Scaling + dy

        ePt.X = x11 * Scaling + dx
        ePt.Y = y20 * Scaling + dy

        Dim fno As Integer
        ' Looks up the entity's own layer; without a mapping the text is skipped.
        If fnos.Contains(layerName) Then
            fno = CInt(fnos(layerName))
        Else
            Return
        End If

        Dim cadPen As Integer = 1
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, cadPen) = False Then Return
        Dim cadPt As New CadLib.TextObjectBlock()

        Dim cadinfo As New CadLib.GraphyRec()
        cadinfo.status = 0
        ' cadfid is advanced before assignment, so this record receives a freshly incremented fid.
        cadfid += 1
        cadinfo.fid = cadfid
        cadinfo.caption = tstr
        ' The size passed is CInt(hight * Scaling); with hight 2.5 and Scaling 0.5 the product
        ' 1.25 rounds to 1.
        AddEntityFont(fno, cadinfo, cad, sPt, angle, CInt(hight * Scaling), 0, cadPen)
    End Sub


    ''' <summary>
    ''' Block-insert case: the anchor goes through the insert's rotation, scale and position, the
    ''' layer and pen come from insert.layerName, and the status holds the block id.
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

        ' BlocksCol supplies the base point and id used below, so an unknown block name ends the
        ' call.
        If BlocksCol.Contains(insert.BlockName) = False Then
            Return
        End If

        Dim newTPt As New CadLib.PointDouble(x10, y20)
        Dim newTPt2 As New CadLib.PointDouble(x11, y21)
        ' The x scale includes insert.zls, and insert.x is multiplied by it below, so both the
        ' offset inside the block and the insertion x are scaled by it.
        RoatScalPt(newTPt, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New CadLib.PointDouble(DirectCast(BlocksCol(insert.BlockName), BlockClass).x, DirectCast(BlocksCol(insert.BlockName), BlockClass).y))
        Dim sPt As CadLib.PointDouble
        ' Example: transformed point (3,4), block base (1,1), insert at (50,60), zls 2, Scaling 1,
        ' dx = dy = 0 gives sPt = (3 - 1 + 100, 4 - 1 + 60) = (102, 63).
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
        ' The status links the record to the owning block through its id instead of 0.
        cadinfo.status = DirectCast(BlocksCol(insert.BlockName), BlockClass).id
        cadinfo.caption = tstr
        AddEntityFont(fno, cadinfo, cad, sPt, angle, CInt(hight * Scaling), 0, cadPen)
    End Sub

    ''' <summary>
    ''' Places the text like the draw overload but returns it to the caller without adding anything
    ''' to cad or touching cadfid; every early exit returns Nothing.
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

        If BlocksCol.Contains(insert.BlockName) = False Then Return Nothing

        Dim newTPt As New CadLib.PointDouble(x10, y20)
        Dim newTPt2 As New CadLib.PointDouble(x11, y21)
        RoatScalPt(newTPt, insert.Angle, insert.xScaline * insert.zls, insert.yScaline, New CadLib.PointDouble(DirectCast(BlocksCol(insert.BlockName), BlockClass).x, DirectCast(BlocksCol(insert.BlockName), BlockClass).y))
        Dim sPt As CadLib.PointDouble
        sPt.X = (newTPt.X - DirectCast(BlocksCol(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
        sPt.Y = (newTPt.Y - DirectCast(BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy
        RoatScalPt(newTPt2, insert.Angle, insert.xScaline, insert.yScaline, New CadLib.PointDouble(DirectCast(BlocksCol(insert.BlockName), BlockClass).x, DirectCast(BlocksCol(insert.BlockName), BlockClass).y))
        Dim ePt As CadLib.PointDouble
        ePt.X = (newTPt2.X - DirectCast(BlocksCol(insert.BlockName), BlockClass).x + insert.x * insert.zls) * Scaling + dx
        ePt.Y = (newTPt2.Y - DirectCast(BlocksCol(insert.BlockName), BlockClass).y + insert.y) * Scaling + dy


        Dim fno As Integer
        If fnos.Contains(insert.layerName) Then
            fno = CInt(fnos(insert.layerName))
        Else
            Return Nothing
        End If
        Dim cadPen As Integer = 1
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, cadPen) = False Then Return Nothing

        Dim cadinfo As New CadLib.GraphyRec()
        ' Guards against a size that rounds to 0 or less: hight 0.3 at Scaling 1 gives 0.3, which
        ' CInt turns into 0.
        Dim tmpSize As Integer = CInt(hight * Scaling)
        If tmpSize <= 0 Then Return Nothing
        Dim fontObj As New CadLib.TextObjectBlock()
        fontObj.PenCode = cadPen
        fontObj.TextSize = CInt(hight * Scaling)
        fontObj.TextStr = tstr
        ' Here the layer number is stored in ObjCode.
        fontObj.ObjCode = fno
        ' CalcTextPos fills in the placement from sPt and the attribute's own angle; insert.Angle
        ' is not added to it.
        CalcTextPos(fontObj, sPt, angle)
        Return fontObj

    End Function

#End Region

End Class
