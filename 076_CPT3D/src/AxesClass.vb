' Projects grid-line objects of one floor layer into the 3D view as lines, arcs, circles and text
' at the floor's height. CPTView runs the shared base setup, sets the colour to white, pauses the
' 3D cache, tags what follows with a combined id, and then calls AddData. AddData fetches the
' object and chooses a drawing call by its block type. GetFidsByType is a separate helper that
' scans one layer and returns the ids whose record type equals a given code.
Imports CadLib
Imports Func
Imports System.Drawing.Drawing2D
Imports System.Drawing

Public Class AxesClass
    Inherits BaseGraphy
    ''' <summary>
    ''' 普通轴网
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared MFNO As Integer = 1
    ''' <summary>
    ''' 墙线轴网
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared MFNO1 As Integer = 2
    ''' <summary>
    ''' The shared codes run from 1 to 10 in declaration order and are public fields, so callers can
    ''' reassign them.
    ''' </summary>
    Public Shared MFNO2 As Integer = 3
    Public Shared MFFNO1 As Integer = 4
    Public Shared MFNO3 As Integer = 5
    Public Shared MFNO4 As Integer = 6
    Public Shared MFFNO2 As Integer = 7
    Public Shared MOFNO As Integer = 8
    Public Shared MOFFNO As Integer = 9
    ''' <summary>
    ''' 收圆然后删除
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared MFNO5 As Integer = 10
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overloads Overrides Sub CPTView(fno As Integer, fid As Integer)
        MyBase.CPTView(fno, fid)
        cad3D.SetColor(Color.White)
        cad3D.PauseCache()
        ' The tag packs both numbers into one value, e.g. fid 12 on floorNum 3 gives 12003.
        cad3D.SetFid(fno, 0, fid * 1000 + floorNum) '楼层号
        AddData(fno, fid)
    End Sub
    Private Sub AddData(fno As Integer, fid As Integer)

        Dim obj As GraphicsBlock
        Dim rec As New GraphyRec
        obj = cadobj.GetObjValue(fno, fid, rec)

        ' A missing object ends the call, and nothing is added for this id.
        If obj Is Nothing Then
            Return
        Else
            If TypeOf obj Is PolyLineBlock Then
                Dim line As PolyLineBlock = obj
                ' Only the first two vertices are used, so a polyline with more points is drawn as
                ' its first segment.
                Dim point(3) As Double
                point(0) = line.ps(0).X
                point(1) = line.ps(0).Y
                point(2) = line.ps(1).X
                point(3) = line.ps(1).Y
                cad3D.AddLineOnY(point, floorHeight)
            ElseIf TypeOf obj Is ArcBlock Then
                Dim arc As ArcBlock = obj
                Dim oPt As PointDouble = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
                Dim dR As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
                ' Angles are mirrored as 360 minus the angle, with start and end swapped so the
                ' sweep stays in ascending order, e.g. start 30 and end 90 become 270 to 330.
                cad3D.AddArcOnY(oPt.X, oPt.Y, dR, 360 - arc.EndAng, 360 - arc.StartAng, floorHeight)
            ElseIf TypeOf obj Is EllipseBlock Then
                Dim ell As EllipseBlock = obj
                Dim oPt As PointDouble = ComponentMath.GetOriginPtByMbr(ell.DblMbr)
                Dim dR As Double = ComponentMath.GetRadiusByMbr(ell.DblMbr)
                ' An ellipse is drawn as a circle whose centre and radius come from its bounding
                ' rectangle.
                cad3D.AddCircleOnY(oPt.X, oPt.Y, dR, floorHeight)
            ElseIf TypeOf obj Is TextObjectBlock Then
                Dim textRec As New GraphyRec
                cadobj.GetRecByfid(fno, fid, textRec)
                Dim textObj As TextObjectBlock = obj
                If textRec.caption Is Nothing Then Exit Sub
                Dim myPath As New Drawing2D.GraphicsPath
                Dim myFamily As New FontFamily("arial")
                ' The caption is laid out in Arial italic (style 2) at the text size only to
                ' measure its bounds, and the path and font are disposed straight after.
                myPath.AddString(textRec.caption, myFamily, 2, textObj.TextSize, New System.Drawing.Point(0, 0), StringFormat.GenericDefault)
                Dim re As RectangleF = myPath.GetBounds
                myPath.Dispose()
                myFamily.Dispose()
                Dim left_basePoint As PointDouble
                ' The insertion point is moved one text height across the mirrored angle, e.g.
                ' angle 0 gives sin 0 and cos 1, so X is unchanged and Y drops by the height.
                left_basePoint.X = textObj.X + re.Height * Math.Sin((360 - textObj.Angle) * Math.PI / 180)
                left_basePoint.Y = textObj.Y - re.Height * Math.Cos((360 - textObj.Angle) * Math.PI / 180)
                If textRec.caption IsNot Nothing Then
                    ' An empty caption adds nothing.
                    If textRec.caption = "" Then Exit Sub
                    cad3D.AddTextOnY(textRec.caption, left_basePoint.X, left_basePoint.Y, (360 - textObj.Angle), 5, floorHeight)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' 获取轴网图元
    ''' </summary>
    ''' <param name="cno">楼层图层号</param>
    ''' <param name="CadObj">操作平面库对象,CadLib.CadCore 类型</param>
    ''' <param name="type">类型号</param>
    ''' <param name="fids">返回数组</param>
    ''' <remarks></remarks>
    Public Sub GetFidsByType(cno As Integer, CadObj As CadLib.CadCore, type As Integer, ByRef fids() As Integer)
        ' The result starts as Nothing and stays Nothing when the layer is empty or no record
        ' matches.
        fids = Nothing
        Dim cadfids() As Integer = Nothing
        CadObj.GetAllObjs(cno, cadfids)
        If cadfids Is Nothing OrElse cadfids.Length < 1 Then Exit Sub
        Dim rec As New GraphyRec
        For k As Integer = 0 To cadfids.Length - 1
            ' One record object is reused, and each call overwrites it before its type is
            ' compared.
            CadObj.GetRecByfid(cno, cadfids(k), rec)
            If rec.type = type Then
                If fids Is Nothing Then
                    ReDim fids(0)
                Else
                    ' The array grows by one slot per match, so matches keep the layer's order.
                    ReDim Preserve fids(fids.Length)
                End If
                fids(fids.Length - 1) = cadfids(k)
            End If
        Next
    End Sub
End Class
