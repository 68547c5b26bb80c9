' Turns rebar shape records into small black line drawings. LoadNewBitMap picks a path by the sign
' of the id. Positive ids read plain line and arc rows. Negative ids read segment blocks plus
' optional start and end hooks, either through g_db or from dictionaries that GetRebarGraphy fills
' once. Both paths share one pipeline: GetRectArea bounds the geometry, CalcScaling and TransPoint
' fit it into an mLength by mWidth pixel image with Y flipped, DrawLineAndArc draws the body, and
' CalcHookAngle and DrawHook add the hooks afterwards. BitmapToByte and ByteToBitmap move finished
' images to and from PNG bytes.
Imports GraphicsMathLib
Imports SqlDbOperating
Imports CadLib
Imports System.IO
Imports System.Drawing.Drawing2D

Public Class DrawBitmapClass

    ''' <summary>
    ''' bitmap转换byte数组
    ''' </summary>
    ''' <param name="bmp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function BitmapToByte(ByVal bmp As Bitmap) As Byte()
        Dim result As Byte() = Nothing
        Dim ms As New IO.MemoryStream()
        ' Encodes as PNG whatever the bitmap's in-memory format, so the bytes can be stored and
        ' later decoded by ByteToBitmap.
        bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png)

        result = ms.ToArray()
        Return result
    End Function

    ''' <summary>
    ''' byte数组转bitmap
    ''' </summary>
    ''' <param name="bytes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ByteToBitmap(ByVal bytes As Byte()) As Bitmap
        Dim result As Byte() = Nothing
        ' The stream is left open on purpose: GDI+ reads lazily from the source stream of an image
        ' loaded with FromStream, so it must stay alive as long as the returned Bitmap is used.
        Dim ms As New IO.MemoryStream(bytes)
        ms.Position = 0

        Dim bmp As Bitmap = CType(Bitmap.FromStream(ms), Bitmap)
        Return bmp
    End Function

    ''' <summary>
    ''' 重新加载梯形图
    ''' </summary>
    ''' <param name="id"></param>
    ''' <remarks></remarks>
    Public Shared Function LoadNewBitMap(ByVal id As Integer, Optional ByVal mLength As Integer = 250, Optional ByVal mWidth As Integer = 50) As Bitmap
        Dim gImg As Bitmap = Nothing
        ' An id of 0 is treated as shape 1, so it goes down the positive path.
        If id = 0 Then
            id = 1
        End If
        ' Positive ids are simple shapes of loose lines and arcs without hooks. Negative ids are
        ' composed shapes whose segments become GraphicsBlock objects and may carry hooks. The
        ' result is Nothing when no geometry is found.
        If id > 0 Then
            Dim lineObjs As LineShape() = Nothing
            Dim arcObjs As ArcShape() = Nothing
            ConstructRebarGraphy(id, lineObjs, arcObjs, "sys_rebar")
            gImg = DrawCurvesShape(lineObjs, arcObjs, mLength, mWidth)
        ElseIf id < 0 Then
            Dim objs As GraphicsBlock() = Nothing
            Dim sHook As HookClass = Nothing
            Dim eHook As HookClass = Nothing
            ConstructRebarGraphy1(id, objs, sHook, eHook)
            gImg = DrawCurvesShape(objs, sHook, eHook, mLength, mWidth)
        End If
        Return gImg
    End Function


#Region "由数据库得到其钢筋形状"
    Private Shared Sub ConstructRebarGraphy(ByVal id As Integer, ByRef lineObjs() As LineShape, ByRef arcObjs() As ArcShape, ByVal tblName As String)
        lineObjs = Nothing
        arcObjs = Nothing

        Dim sql As String
        ' Both branches add the same filter, so the rows always come back ordered by RecId
        ' whatever table name is passed.
        sql = "Select * From " & tblName
        If tblName.Equals("sys_rebar") Then
            sql = sql & " Where (ID=@ID) Order By RecId"
        Else
            sql = sql & " Where (ID=@ID) Order By RecId"
        End If

        ' g_db keeps one shared parameter list, so it must be cleared before this query's single
        ' @ID value is added.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)

        Dim ds As DataSet = Nothing
        g_db.QueryInterfacePara(sql, ds, Nothing)
        ' On a failed or empty query both arrays stay Nothing, which makes DrawCurvesShape return
        ' Nothing.
        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return
        End If

        For i = 0 To ds.Tables(0).Rows.Count - 1
            Dim type As Integer = ds.Tables(0).Rows(i)("geo_type")
            ' geo_type 0 is an arc given by three points on it, and geo_type 1 is a straight line.
            ' Rows with any other geo_type are skipped. Coordinates go through CInt, so fractional
            ' values are rounded to whole units.
            If type = 0 Then
                Dim spt As New PointDouble(CInt(ds.Tables(0).Rows(i)("geo_pt1x")), CInt(ds.Tables(0).Rows(i)("geo_pt1y")))
                Dim ept As New PointDouble(CInt(ds.Tables(0).Rows(i)("geo_pt2x")), CInt(ds.Tables(0).Rows(i)("geo_pt2y")))
                Dim ept1 As New PointDouble(CInt(ds.Tables(0).Rows(i)("geo_pt3x")), CInt(ds.Tables(0).Rows(i)("geo_pt3y")))

                Dim Arc As New ArcShape
                ' ThreeEnsureCircle derives the centre, radius and start/end angles from the three
                ' points and writes them into the new ArcShape.
                ComponentMath.ThreeEnsureCircle(spt, ept, ept1, Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle)

                If arcObjs Is Nothing Then
                    ReDim arcObjs(0)
                Else
                    ' The array grows by one slot per accepted row, so the arrays keep the RecId
                    ' order of the rows.
                    ReDim Preserve arcObjs(arcObjs.Length)
                End If
                arcObjs(arcObjs.Length - 1) = Arc
            ElseIf type = 1 Then
                Dim line As New LineShape
                line.Pt1 = New PointDouble(CInt(ds.Tables(0).Rows(i)("geo_pt1x")), CInt(ds.Tables(0).Rows(i)("geo_pt1y")))
                line.pt2 = New PointDouble(CInt(ds.Tables(0).Rows(i)("geo_pt2x")), CInt(ds.Tables(0).Rows(i)("geo_pt2y")))

                If lineObjs Is Nothing Then
                    ReDim lineObjs(0)
                Else
                    ReDim Preserve lineObjs(lineObjs.Length)
                End If

                lineObjs(lineObjs.Length - 1) = line
            End If
        Next
    End Sub


    Private Shared Sub ConstructRebarGraphy1(ByVal id As Integer, ByRef objs() As GraphicsBlock, ByRef sHook As HookClass, ByRef eHook As HookClass)
        objs = Nothing
        Dim ds As DataSet = Nothing
        ' The first query reads the header row, which holds the hook settings. Only row 0 is used.
        Dim sql As String = "Select * From sys_rebar_graphy_name Where id=@id"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(sql, ds, Nothing)
        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return
        End If
        '得到其钩形状信息
        If CInt(ds.Tables(0).Rows(0)("startHookType")) <> 0 Then
            sHook = New HookClass(CInt(ds.Tables(0).Rows(0)("startHookType")), CInt(ds.Tables(0).Rows(0)("startHookAngle")))
        End If
        If CInt(ds.Tables(0).Rows(0)("endHookType")) <> 0 Then
            eHook = New HookClass(CInt(ds.Tables(0).Rows(0)("endHookType")), CInt(ds.Tables(0).Rows(0)("endHookAngle")))
        End If

        '得到其钢筋构成信息 
        sql = "Select * From sys_rebar_graphy Where id=@id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        ds = Nothing
        g_db.QueryInterfacePara(sql, ds, Nothing)
        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return
        End If
        Dim objsList As New List(Of GraphicsBlock)
        For i = 0 To ds.Tables(0).Rows.Count - 1
            Dim type As Integer = ds.Tables(0).Rows(i)("geo_type")
            If type = 0 Then
                Dim spt As New PointDouble(CInt(ds.Tables(0).Rows(i)("geo_pt1x")), CInt(ds.Tables(0).Rows(i)("geo_pt1y")))
                Dim ept As New PointDouble(CInt(ds.Tables(0).Rows(i)("geo_pt2x")), CInt(ds.Tables(0).Rows(i)("geo_pt2y")))
                Dim ept1 As New PointDouble(CInt(ds.Tables(0).Rows(i)("geo_pt3x")), CInt(ds.Tables(0).Rows(i)("geo_pt3y")))

                Dim Arc As New ArcShape
                ComponentMath.ThreeEnsureCircle(spt, ept, ept1, Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle)

                ' Note the point order: the third row point (ept1) is passed before the second
                ' (ept).
                Dim obj As GraphicsBlock = LayerObjectClass.ConstructGraphy1(Arc.OriginPt, Arc.Radius, spt, ept1, ept)
                ' Segments that the construct helpers cannot build are dropped, so the result
                ' holds no Nothing entries.
                If obj Is Nothing Then Continue For
                objsList.Add(obj)
            ElseIf type = 1 Then
                Dim line As New LineShape
                line.Pt1 = New PointDouble(CInt(ds.Tables(0).Rows(i)("geo_pt1x")), CInt(ds.Tables(0).Rows(i)("geo_pt1y")))
                line.pt2 = New PointDouble(CInt(ds.Tables(0).Rows(i)("geo_pt2x")), CInt(ds.Tables(0).Rows(i)("geo_pt2y")))

                Dim obj As GraphicsBlock = LayerObjectClass.ConstructGraphy(line.Pt1, line.pt2)
                If obj Is Nothing Then Continue For
                objsList.Add(obj)
            End If
        Next

        If objsList.Count > 0 Then
            objs = objsList.ToArray
        End If
    End Sub
#End Region

#Region "由钢筋形状绘制其图形"
    Private Shared Function DrawCurvesShape(ByVal Lineobjs() As LineShape, ByVal ArcObjs() As ArcShape, Optional ByVal mLength As Integer = 250, Optional ByVal mWidth As Integer = 50) As Bitmap
        ' Returns Nothing only when there are no lines and no arcs. Either array alone is enough
        ' to draw.
        If Lineobjs Is Nothing AndAlso (ArcObjs Is Nothing OrElse ArcObjs.Count = 0) Then Return Nothing

        Dim mbr As MBRVar = Nothing '获得矩形区域
        GetRectArea(Lineobjs, ArcObjs, mbr)
        ' GetRectArea leaves mbr as Nothing when it finds no points, so nothing is drawn.
        If mbr Is Nothing Then Return Nothing

        Dim rate As Double = CalcScaling(mbr, mLength, mWidth)  '计算缩放比例
        ' The centre of the bounding rectangle becomes the image centre in TransPoint.
        Dim origPt As PointDouble = New PointDouble((mbr.XMax + mbr.XMin) / 2, (mbr.YMax + mbr.YMin) / 2) '缩放的原点

        ' The bitmap belongs to the caller. The Graphics is disposed here once drawing is done.
        Dim gImg As Bitmap = New Bitmap(mLength, mWidth)
        Dim g As Graphics = Graphics.FromImage(gImg)
        DrawLineAndArc(g, Lineobjs, ArcObjs, rate, origPt, mLength, mWidth)  '绘制直线和圆弧
        g.Dispose()
        Return gImg
    End Function

    Public Shared Function DrawCurvesShape(ByVal objs() As GraphicsBlock, Optional ByVal shook As HookClass = Nothing, Optional ByVal ehook As HookClass = Nothing,
                                            Optional ByVal mLength As Integer = 250, Optional ByVal mWidth As Integer = 50) As Bitmap
        ' Unlike the line/arc overload, this one is public and takes hooks. An empty or Nothing
        ' block array gives Nothing.
        If objs Is Nothing OrElse objs.Count = 0 Then Return Nothing

        Dim mbr As MBRVar = Nothing '获得矩形区域
        GetRectArea(objs, mbr)
        If mbr Is Nothing Then Return Nothing

        Dim rate As Double = CalcScaling(mbr, mLength, mWidth)  '计算缩放比例
        Dim origPt As PointDouble = New PointDouble((mbr.XMax + mbr.XMin) / 2, (mbr.YMax + mbr.YMin) / 2) '缩放的原点

        Dim gImg As Bitmap = New Bitmap(mLength, mWidth)
        Dim g As Graphics = Graphics.FromImage(gImg)
        DrawLineAndArc(g, objs, rate, origPt, mLength, mWidth, shook, ehook)  '绘制直线和圆弧
        g.Dispose()
        Return gImg
    End Function

    Private Shared Sub DrawLineAndArc(ByVal g As Graphics, ByVal objs() As GraphicsBlock, ByVal rate As Double, ByVal origPt As PointDouble, ByVal mLength As Integer, ByVal mWidth As Integer,
                                      Optional ByVal shook As HookClass = Nothing, Optional ByVal ehook As HookClass = Nothing)
        ' Element 0 supplies the start hook's points and the last element supplies the end hook's
        ' points. This relies on the blocks being ordered along the bar.
        For i = 0 To objs.Count - 1
            Dim obj As GraphicsBlock = objs(i)
            If obj Is Nothing Then Continue For

            ' Polylines are drawn from their first two points only, ps(0) to ps(1).
            If TypeOf obj Is PolyLineBlock Then
                Dim line As PolyLineBlock = obj
                Dim spt As PointDouble = line.ps(0)
                Dim ept As PointDouble = line.ps(1)

                spt = TransPoint(spt, origPt, rate, mLength, mWidth)
                ept = TransPoint(ept, origPt, rate, mLength, mWidth)
                ' SetHookClass sets this local hook variable to Nothing when its HookAngle is 0,
                ' so such a hook is skipped in the drawing step below.
                If shook IsNot Nothing AndAlso i = 0 Then
                    SetHookClass(shook, spt, ept, False)
                End If
                If ehook IsNot Nothing AndAlso i = objs.Count - 1 Then
                    SetHookClass(ehook, spt, ept, False)
                End If

                g.DrawLine(Pens.Black, ComponentMath.PointDblToPointF(spt), ComponentMath.PointDblToPointF(ept))
            Else
                Dim arc As ArcBlock = obj
                Dim sag As Double = arc.StartAng
                Dim eag As Double = arc.EndAng

                ' The arc is rebuilt from its bounding box: the centre and radius come from
                ' DblMbr, and the two end points lie on the circle at StartAng and EndAng.
                Dim origPt1 As PointDouble = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
                Dim raidus As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
                Dim sptArc As PointDouble = ComponentMath.GetExtendPt(origPt1, sag, raidus)
                Dim eptArc As PointDouble = ComponentMath.GetExtendPt(origPt1, eag, raidus)
                origPt1 = TransPoint(origPt1, origPt, rate, mLength, mWidth)
                sptArc = TransPoint(sptArc, origPt, rate, mLength, mWidth)
                eptArc = TransPoint(eptArc, origPt, rate, mLength, mWidth)

                Dim R As Double = ComponentMath.CalcDistance(origPt1, sptArc)
                ' A radius under 0.001 pixels leaves the method at once, so later elements and
                ' both hooks are not drawn.
                If R < 0.001 Then Return

                If i = 0 AndAlso shook IsNot Nothing Then
                    ' Mirrors the arc's start point vertically about the centre (y' = 2·cy − y).
                    ' This gives the image-space point that GDI's clockwise angle sag refers to
                    ' after TransPoint flipped Y.
                    Dim tmp As Double = origPt1.Y - sptArc.Y + origPt1.Y
                    sptArc = New PointDouble(sptArc.X, tmp)
                    Dim ang As Double = sag + 90
                    ' A point 20 pixels away at sag + 90 gives the hook a direction along the arc
                    ' at its start. The end hook uses eag − 90 and passes its points in reverse
                    ' order.
                    Dim tpt As PointDouble = ComponentMath.GetExtendPt(sptArc, ang, 20.0)
                    SetHookClass(shook, sptArc, tpt, True)
                End If
                If i = objs.Count - 1 AndAlso ehook IsNot Nothing Then
                    Dim tmp As Double = origPt1.Y - eptArc.Y + origPt1.Y
                    eptArc = New PointDouble(eptArc.X, tmp)
                    Dim ang As Double = eag - 90
                    Dim ppt As PointDouble = ComponentMath.GetExtendPt(eptArc, ang, 20.0)
                    SetHookClass(ehook, ppt, eptArc, True)
                End If

                Dim rect As RectangleF = New RectangleF()
                rect.X = origPt1.X - R
                rect.Y = origPt1.Y - R
                rect.Width = R * 2
                rect.Height = R * 2
                ' The stored angles are used directly as GDI angles here, sweeping eag − sag
                ' degrees.
                g.DrawArc(Pens.Black, rect, CSng(sag), CSng(eag - sag))
            End If
        Next


        Dim sHookAng As Double = 0.0
        Dim eHookAng As Double = 0.0
        ' Hook directions are worked out from the model geometry, not from the transformed pixel
        ' points.
        CalcHookAngle(objs, sHookAng, eHookAng)
        '绘制钩
        If shook IsNot Nothing AndAlso ehook IsNot Nothing AndAlso ComponentMath.IsSamePoint(shook.begPt, ehook.endPt) Then
            Dim dist1 As Double = 5
            Dim spt As PointDouble = New PointDouble()
            Dim ept As PointDouble = New PointDouble()
            spt = shook.begPt
            ept = shook.endPt
            Dim rotateAng As Double = ComponentMath.GetLineAngle(ept, spt)
            spt = ComponentMath.GetExtendPt(spt, rotateAng, dist1 + 0.5)
            DrawHook(g, spt, ept, shook.HookAngle, shook.HookOri, sHookAng, shook.isArc, True)

            spt = ehook.endPt
            ept = ehook.begPt
            rotateAng = ComponentMath.GetLineAngle(ept, spt)
            spt = ComponentMath.GetExtendPt(spt, rotateAng, dist1 + 0.5)
            ' The end hook is always drawn with its points swapped (endPt first) and isBeg False,
            ' which makes DrawHook bend it the other way.
            DrawHook(g, spt, ept, ehook.HookAngle, ehook.HookOri, eHookAng, ehook.isArc, False)

        Else
            If shook IsNot Nothing Then
                DrawHook(g, shook.begPt, shook.endPt, shook.HookAngle, shook.HookOri, sHookAng, shook.isArc, True)
            End If
            If ehook IsNot Nothing Then
                DrawHook(g, ehook.endPt, ehook.begPt, ehook.HookAngle, ehook.HookOri, eHookAng, ehook.isArc, False)
            End If
        End If
    End Sub

    Private Shared Sub DrawLineAndArc(ByVal g As Graphics, ByVal lineObjs() As LineShape, ByVal arcObjs() As ArcShape, ByVal rate As Double, ByVal origPt As PointDouble, ByVal mLength As Integer, ByVal mWidth As Integer)
        ' Lines and arcs are drawn independently, with no hooks and no link between consecutive
        ' pieces.
        If lineObjs IsNot Nothing Then
            For i = 0 To lineObjs.Length - 1
                Dim spt As PointDouble = lineObjs(i).Pt1
                Dim ept As PointDouble = lineObjs(i).pt2

                spt = TransPoint(spt, origPt, rate, mLength, mWidth)
                ept = TransPoint(ept, origPt, rate, mLength, mWidth)

                g.DrawLine(Pens.Black, ComponentMath.PointDblToPointF(spt), ComponentMath.PointDblToPointF(ept))
            Next
        End If

        If arcObjs IsNot Nothing Then
            For i = 0 To arcObjs.Length - 1
                Dim optPt As PointDouble = arcObjs(i).OriginPt
                Dim extPt As PointDouble = ComponentMath.GetExtendPt(optPt, arcObjs(i).StartAngle, arcObjs(i).Radius)

                optPt = TransPoint(optPt, origPt, rate, mLength, mWidth)
                extPt = TransPoint(extPt, origPt, rate, mLength, mWidth)
                Dim R As Double = ComponentMath.CalcDistance(optPt, extPt)
                Dim rect As RectangleF = New RectangleF()
                rect.X = optPt.X - R
                rect.Y = optPt.Y - R
                rect.Width = R * 2
                rect.Height = R * 2
                ' A collapsed arc ends the method, so any arcs after it are not drawn.
                If R < 0.001 Then Return

                Dim sAng As Double = arcObjs(i).StartAngle
                Dim eAng As Double = arcObjs(i).EndAngle
                ' The model angles run counter-clockwise but the image Y axis points down. Each
                ' angle is therefore mirrored (360 − a) and the sweep negated. Example: start 0,
                ' end 90 draws from 360 with a sweep of −90.
                g.DrawArc(Pens.Black, rect, 360.0F - CSng(sAng), -CSng(eAng - sAng))
            Next
        End If

    End Sub

#End Region

#Region "post数据创建梯形图片"
    ''' <summary>
    ''' 重新加载梯形图通过字典加载，无数据库操作
    ''' </summary>
    ''' <param name="id"></param>
    ''' <remarks></remarks>
    Public Shared Function LoadNewBitMap(ByVal id As Integer, ByVal sys_rebar_graphy_nameDic As Dictionary(Of String, List(Of DataRow)), ByVal sys_rebar_graphyDic As Dictionary(Of String, List(Of DataRow)),
                                         Optional ByVal mLength As Integer = 250, Optional ByVal mWidth As Integer = 50) As Bitmap
        ' Only negative ids use the dictionaries. Positive ids and id 0 still query sys_rebar
        ' through g_db.
        Dim gImg As Bitmap = Nothing
        If id = 0 Then
            id = 1
        End If
        If id > 0 Then
            Dim lineObjs As LineShape() = Nothing
            Dim arcObjs As ArcShape() = Nothing
            ConstructRebarGraphy(id, lineObjs, arcObjs, "sys_rebar")
            gImg = DrawCurvesShape(lineObjs, arcObjs, mLength, mWidth)
        ElseIf id < 0 Then
            Dim objs As GraphicsBlock() = Nothing
            Dim sHook As HookClass = Nothing
            Dim eHook As HookClass = Nothing
            ConstructRebarGraphy1(id, sys_rebar_graphy_nameDic, sys_rebar_graphyDic, objs, sHook, eHook)
            gImg = DrawCurvesShape(objs, sHook, eHook, mLength, mWidth)
        End If
        Return gImg
    End Function

    ''' <summary>
    ''' 获取钢筋形状信息并转换成字典形为后期加载图片节约时间
    ''' </summary>
    ''' <param name="sys_rebar_graphy_nameDic"></param>
    ''' <param name="sys_rebar_graphyDic"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetRebarGraphy(ByRef sys_rebar_graphy_nameDic As Dictionary(Of String, List(Of DataRow)), ByRef sys_rebar_graphyDic As Dictionary(Of String, List(Of DataRow)))
        ' Both dictionaries are always replaced, even if a query fails, so callers get empty
        ' dictionaries rather than Nothing.
        sys_rebar_graphy_nameDic = New Dictionary(Of String, List(Of DataRow))
        sys_rebar_graphyDic = New Dictionary(Of String, List(Of DataRow))
        Dim ds As DataSet = Nothing
        Dim sql As String = "Select * From sys_rebar_graphy_name"
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, ds, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            For Each row As DataRow In ds.Tables(0).Rows
                ' Header rows are keyed by the text of their id column. Several rows with one id
                ' collect in one list, and only the first is used later.
                Dim id As String = row("id").ToString
                If Not sys_rebar_graphy_nameDic.ContainsKey(id) Then sys_rebar_graphy_nameDic.Add(id, New List(Of DataRow))
                sys_rebar_graphy_nameDic(id).Add(row)
            Next
        End If

        sql = "Select * From sys_rebar_graphy"
        g_db.SqlParameters.Clear()
        ds = Nothing
        g_db.QueryInterfacePara(sql, ds, Nothing)
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            For i = 0 To ds.Tables(0).Rows.Count - 1
                ' Segment rows are grouped by sys_rebar_id, and each list keeps the order in which
                ' the query returned the rows.
                Dim id As String = ds.Tables(0).Rows(i)("sys_rebar_id").ToString
                If Not sys_rebar_graphyDic.ContainsKey(id) Then sys_rebar_graphyDic.Add(id, New List(Of DataRow))
                sys_rebar_graphyDic(id).Add(ds.Tables(0).Rows(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' 根据id获得绘图元素对象
    ''' </summary>
    ''' <param name="id"></param>
    ''' <remarks></remarks>
    Private Shared Sub ConstructRebarGraphy1(ByVal id As Integer, ByVal sys_rebar_graphy_nameDic As Dictionary(Of String, List(Of DataRow)), ByVal sys_rebar_graphyDic As Dictionary(Of String, List(Of DataRow)),
                                             ByRef objs() As GraphicsBlock, ByRef sHook As HookClass, ByRef eHook As HookClass)

        ' An unknown id leaves objs and both hooks untouched, so the drawing step returns Nothing.
        If Not sys_rebar_graphy_nameDic.ContainsKey(id.ToString) Then Return
        Dim row As DataRow = sys_rebar_graphy_nameDic(id.ToString)(0)
        '得到其钩形状信息
        If CInt(row("startHookType")) <> 0 Then
            ' Hook type 0 means no hook, the same rule as the database version.
            sHook = New HookClass(CInt(row("startHookType")), CInt(row("startHookAngle")))
        End If
        If CInt(row("endHookType")) <> 0 Then
            eHook = New HookClass(CInt(row("endHookType")), CInt(row("endHookAngle")))
        End If

        '得到其钢筋构成信息 
        If Not sys_rebar_graphyDic.ContainsKey(id.ToString) Then Return
        ' The array grows before geo_type is checked. A row of another type, or a segment that
        ' cannot be constructed, therefore leaves a Nothing slot. Such slots are removed after the
        ' loop.
        objs = Nothing
        For Each row In sys_rebar_graphyDic(id.ToString)
            If objs Is Nothing Then
                ReDim objs(0)
            Else
                ReDim Preserve objs(objs.Length)
            End If
            Dim type As Integer = row("geo_type")
            If type = 0 Then
                Dim spt As New PointDouble(CInt(row("geo_pt1x")), CInt(row("geo_pt1y")))
                Dim ept As New PointDouble(CInt(row("geo_pt2x")), CInt(row("geo_pt2y")))
                Dim ept1 As New PointDouble(CInt(row("geo_pt3x")), CInt(row("geo_pt3y")))

                Dim Arc As New ArcShape
                ComponentMath.ThreeEnsureCircle(spt, ept, ept1, Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle)

                objs(objs.Length - 1) = LayerObjectClass.ConstructGraphy1(Arc.OriginPt, Arc.Radius, spt, ept1, ept)
            ElseIf type = 1 Then
                Dim line As New LineShape
                line.Pt1 = New PointDouble(CInt(row("geo_pt1x")), CInt(row("geo_pt1y")))
                line.pt2 = New PointDouble(CInt(row("geo_pt2x")), CInt(row("geo_pt2y")))
                objs(objs.Length - 1) = LayerObjectClass.ConstructGraphy(line.Pt1, line.pt2)
            End If
        Next
        If objs IsNot Nothing Then
            objs = Array.FindAll(objs, Function(o) o IsNot Nothing)
        End If
    End Sub
#End Region


#Region "计算绘图矩形"
    ''' <summary>
    ''' Collects sample points from all lines and arcs and lets GetMbrValue compute their bounding
    ''' rectangle. mbr is only written when at least one point exists.
    ''' </summary>
    Private Shared Sub GetRectArea(ByVal Lineobjs() As LineShape, ByVal ArcObjs() As ArcShape, ByRef mbr As MBRVar)
        Dim points() As PointDouble = Nothing
        If Lineobjs IsNot Nothing Then
            For i = 0 To Lineobjs.Length - 1
                If points Is Nothing Then
                    ' Each line adds two points: ReDim points(1) makes 2 slots, and ReDim Preserve
                    ' to Length + 1 adds 2 more.
                    ReDim points(1)
                Else
                    ReDim Preserve points(points.Length + 1)
                End If
                points(points.Length - 2) = Lineobjs(i).Pt1
                points(points.Length - 1) = Lineobjs(i).pt2
            Next
        End If

        If ArcObjs IsNot Nothing Then
            For i = 0 To ArcObjs.Length - 1
                Dim pt As PointDouble = ArcObjs(i).OriginPt
                Dim r As Double = ArcObjs(i).Radius
                ' Each arc adds five points on its circle: both stored end angles, plus the middle
                ' and the quarter points of the span measured on mirrored (360 − a) angles.
                ' Example: start 0, end 90 gives 270 and 360, span 90, and midpoints at 315, 337.5
                ' and 292.5.
                Dim eAngle As Double = 360 - ArcObjs(i).EndAngle
                Dim sAngle As Double = 360 - ArcObjs(i).StartAngle
                Dim angle As Double = Math.Abs(eAngle - sAngle)
                If points Is Nothing Then
                    ' ReDim points(4) makes 5 slots, and Preserve to Length + 4 adds exactly 5.
                    ReDim points(4)
                Else
                    ReDim Preserve points(points.Length + 4)
                End If
                points(points.Length - 1) = ComponentMath.GetExtendPt(pt, (eAngle + sAngle) / 2 + angle / 4, r)
                points(points.Length - 2) = ComponentMath.GetExtendPt(pt, (eAngle + sAngle) / 2 - angle / 4, r)
                points(points.Length - 3) = ComponentMath.GetExtendPt(pt, (eAngle + sAngle) / 2, r)
                points(points.Length - 4) = ComponentMath.GetExtendPt(pt, ArcObjs(i).StartAngle, r)
                points(points.Length - 5) = ComponentMath.GetExtendPt(pt, ArcObjs(i).EndAngle, r)
            Next
        End If

        If points Is Nothing Then Return

        LayerObjectClass.GetMbrValue(points, mbr)
    End Sub

    ''' <summary>
    ''' Same sampling as the line/arc overload, with centre and radius taken from each arc's DblMbr.
    ''' Nothing entries are skipped, and any non-polyline block is treated as an ArcBlock.
    ''' </summary>
    Public Shared Sub GetRectArea(ByVal objs() As GraphicsBlock, ByRef mbr As MBRVar)
        Dim points() As PointDouble = Nothing
        For Each obj In objs
            If obj Is Nothing Then
                Continue For
            End If
            If TypeOf obj Is PolyLineBlock Then
                Dim line As PolyLineBlock = obj
                If points Is Nothing Then
                    ReDim points(1)
                Else
                    ReDim Preserve points(points.Length + 1)
                End If
                points(points.Length - 2) = line.ps(0)
                points(points.Length - 1) = line.ps(1)
            Else
                Dim arc As ArcBlock = obj
                Dim pt As PointDouble = ComponentMath.GetOriginPtByMbr(arc.DblMbr)
                Dim r As Double = ComponentMath.GetRadiusByMbr(arc.DblMbr)
                Dim eAngle As Double = 360 - arc.EndAng
                Dim sAngle As Double = 360 - arc.StartAng
                Dim angle As Double = Math.Abs(eAngle - sAngle)
                If points Is Nothing Then
                    ReDim points(4)
                Else
                    ReDim Preserve points(points.Length + 4)
                End If
                points(points.Length - 1) = ComponentMath.GetExtendPt(pt, (eAngle + sAngle) / 2 + angle / 4, r)
                points(points.Length - 2) = ComponentMath.GetExtendPt(pt, (eAngle + sAngle) / 2 - angle / 4, r)
                points(points.Length - 3) = ComponentMath.GetExtendPt(pt, (eAngle + sAngle) / 2, r)
                points(points.Length - 4) = ComponentMath.GetExtendPt(pt, arc.StartAng, r)
                points(points.Length - 5) = ComponentMath.GetExtendPt(pt, arc.EndAng, r)
            End If
        Next
        If points Is Nothing Then Return

        LayerObjectClass.GetMbrValue(points, mbr)
    End Sub

    ''' <summary>
    ''' Returns model units per pixel. The model width gets 300 extra units, and the image keeps 40
    ''' pixels of horizontal and 10 of vertical margin; the tighter axis wins. Example: X span 1000,
    ''' Y span 200, 250x50 image: wrate 210/1300 ≈ 0.162, hrate 40/200 = 0.2, rate ≈ 6.19. A zero Y
    ''' span makes hrate infinite, so the width decides.
    ''' </summary>
    Private Shared Function CalcScaling(ByVal mbr As MBRVar, Optional ByVal mLength As Integer = 250, Optional ByVal mWidth As Integer = 50) As Double
        ' Assigning the Double difference to Integer rounds the span to a whole number.
        Dim width As Integer = mbr.XMax - mbr.XMin + 300
        Dim length As Integer = mbr.YMax - mbr.YMin
        Dim wrate As Double = (mLength - 40) / width
        Dim hrate As Double = (mWidth - 10) / length
        Dim xrate As Double = Math.Min(wrate, hrate)
        Return 1 / xrate
    End Function

    Public Shared Function TransPoint(ByVal RealPt As PointDouble, ByVal OrigPt As PointDouble, ByVal Rate As Double,
                                      ByVal mLength As Integer, ByVal mWidth As Integer) As PointDouble
        Dim retPt As PointDouble = New PointDouble()
        ' Shifts the point to the rate-scaled offset from OrigPt around the image centre and
        ' negates Y so that model up is image up. Example: rate 6.19, origin (500,100), point
        ' (1000,200) maps to about (205.8, 8.8) in a 250x50 image.
        retPt.X = CSng((RealPt.X - OrigPt.X) / Rate + mLength / 2)
        retPt.Y = CSng(-(RealPt.Y - OrigPt.Y) / Rate + mWidth / 2)
        Return retPt
    End Function
#End Region

#Region "处理钩形"
    ''' <summary>
    ''' Hook is ByRef, so an angle of 0 clears the caller's variable and the hook is not drawn.
    ''' Otherwise the hook stores its two points and whether it sits on an arc.
    ''' </summary>
    Private Shared Sub SetHookClass(ByRef hook As HookClass, ByVal spt As PointDouble, ByVal ept As PointDouble, ByVal isArc As Boolean)
        If hook.HookAngle = 0 Then
            hook = Nothing
        Else
            hook.SetHookPoint(spt, ept, isArc)
        End If
    End Sub

    Public Shared Sub DrawHook(ByVal g As Graphics, ByVal curpt As PointDouble, ByVal otherPt As PointDouble, ByVal Angle As Double, ByVal direction As Integer, ByVal HookDirectAng As Double,
                               ByVal isArc As Boolean, Optional ByVal isBeg As Boolean = True)
        ' Hooks on arcs use a 4-pixel bend radius and hooks on lines use 8. Line directions are
        ' negated to match the flipped Y axis, and direction −1 turns the hook around by 180
        ' degrees.
        Dim dist As Double = 8
        If isArc Then dist = 4
        Dim hangle As Double = HookDirectAng
        If Not isArc Then hangle = -hangle
        If direction = -1 Then
            hangle = hangle + 180
        End If

        Dim st As Double = 0
        Dim et As Double = 0
        Dim hect As Double = 0
        '调整起始点
        Dim sPt = ComponentMath.GetExtendPt(curpt, hangle, dist)
        If Not isArc Then
            If Angle <> 90 Then
                Dim angle1 As Double = ComponentMath.GetLineAngle(curpt, otherPt)
                Dim angle2 As Double = ComponentMath.GetLineAngle(curpt, sPt)
                ' The branch depends on whether the bar and hook directions are perpendicular to
                ' within 1 degree, and the comparison is reversed in the other case. Example:
                ' angle1 180, angle2 90, Angle 135 gives st 90, et 225 and a tail at 315.
                If Math.Abs(Math.Abs(angle1 - angle2) - 90) < 1 Then
                    If angle1 > angle2 Then
                        st = angle2
                        et = st + Angle
                        hect = et + 90
                    Else
                        st = angle2 - Angle
                        et = st
                        hect = st - 90
                    End If
                Else
                    If angle1 < angle2 Then
                        st = angle2
                        et = st + Angle
                        hect = et + 90
                    Else
                        st = angle2 - Angle
                        et = st
                        hect = st - 90
                    End If

                End If
            End If
        Else
            ' For arc hooks the bend starts opposite the hook direction. Start hooks sweep back to
            ' end at that angle, and end hooks sweep forward from it.
            If isBeg Then
                st = hangle + 180 - Angle
                et = st
                hect = et - 90
            Else
                st = hangle + 180
                et = st + Angle
                hect = et + 90
            End If
        End If

        ' Bent hooks draw Angle degrees of a circle of radius dist around sPt, then a straight
        ' tail 1.2·dist long from the point at angle et, at right angles to that radius.
        If Angle <> 90 Then
            Dim rect As RectangleF = New RectangleF()
            rect.X = sPt.X - dist
            rect.Y = sPt.Y - dist
            rect.Width = dist * 2
            rect.Height = dist * 2
            g.DrawArc(Pens.Black, rect, CType(st, Single), CType(Angle, Single))

            sPt = ComponentMath.GetExtendPt(sPt, et, dist)
            Dim ept As PointDouble = ComponentMath.GetExtendPt(sPt, hect, dist * 1.2)

            g.DrawLine(Pens.Black, ComponentMath.PointDblToPointF(sPt), ComponentMath.PointDblToPointF(ept))
        Else
            ' A 90-degree hook is a single straight stub twice the bend radius long, drawn
            ' straight from the bar end.
            Dim pt As PointDouble = ComponentMath.GetExtendPt(curpt, hangle, dist * 2)
            g.DrawLine(Pens.Black, ComponentMath.PointDblToPointF(curpt), ComponentMath.PointDblToPointF(pt))
        End If
    End Sub

    Public Shared Sub CalcHookAngle(ByVal Objs() As GraphicsBlock, ByRef sHookAng As Double, ByRef eHookAng As Double)
        ' A single element takes its angles from ClacSingleHookAngle. Otherwise the first element
        ' decides the start hook and the last element decides the end hook.
        If Objs.Length = 1 Then
            ClacSingleHookAngle(Objs(0), sHookAng, eHookAng)
        Else
            Dim line As Double = 0.0
            Dim lineObj As GraphicsBlock = Objs(0)
            Dim lineobj1 As GraphicsBlock = Objs(Objs.Length - 1)
            If TypeOf lineObj Is ArcBlock Then
                Dim arc As ArcBlock = lineObj
                ' For an arc start, the hook points opposite StartAng, wrapped to at most 360 and
                ' rounded.
                Dim ang As Double = arc.StartAng + 180
                If ang > 360 Then
                    ang -= 360
                End If
                sHookAng = Math.Round(ang)
            Else
                Dim spt As New PointDouble()
                Dim ept As New PointDouble()
                lineObj.GetBegEndPoint(spt, ept)

                Dim angle As Double = ComponentMath.GetLineAngle(ept, spt, 0.01)
                Dim ept1 As PointDouble = New PointDouble()
                Dim pt1 As PointDouble = New PointDouble()

                lineobj1.GetBegEndPoint(pt1, ept1)

                If Objs.Length > 1 Then
                    ' Finds the first later polyline that is not parallel to the first line and
                    ' uses its midpoint as the reference point. Without one, the end point of the
                    ' last element is used.
                    For k = 1 To Objs.Count - 1
                        Dim obj As GraphicsBlock = Objs(k)
                        If TypeOf obj Is PolyLineBlock Then
                            Dim tspt As New PointDouble()
                            Dim tept As New PointDouble()
                            obj.GetBegEndPoint(tspt, tept)
                            Dim tmp As Double = ComponentMath.GetLineAngle(tept, tspt)
                            If Not ComponentMath.IsSameAngle(angle, tmp) Then
                                ept1 = New PointDouble((tspt.X + tept.X) / 2, (tspt.Y + tept.Y) / 2)
                                Exit For
                            End If
                        End If
                    Next

                End If
                ' npt is what NormalLineInterSect returns for ept1 against the first line. The
                ' start hook then points along npt–ept1, perpendicular to that line.
                Dim npt As PointDouble = ComponentMath.NormalLineInterSect(ept1, spt, ept)
                ' When the reference point lies on the first line, no perpendicular exists. The
                ' hook starts at angle + 90 and is then set at ±90 to the first element that
                ' passes IsBreakLine with both first-line end points, with the sign chosen by
                ' winding.
                If ComponentMath.IsSamePoint(npt, ept1) Then
                    Dim clockwise As Boolean = IsClockwise(Objs)
                    sHookAng = angle + 90
                    For Each obj1 In Objs
                        Dim s1pt As New PointDouble()
                        Dim e1pt As New PointDouble()
                        obj1.GetBegEndPoint(s1pt, e1pt)
                        If ComponentMath.IsBreakLine(s1pt, e1pt, spt) AndAlso ComponentMath.IsBreakLine(s1pt, e1pt, ept) Then
                            Dim angTmp As Double = ComponentMath.GetLineAngle(e1pt, s1pt)
                            If clockwise Then
                                sHookAng = angTmp - 90
                            Else
                                sHookAng = angTmp + 90
                            End If
                            Exit For
                        End If
                    Next
                Else
                    sHookAng = ComponentMath.GetLineAngle(ept1, npt)
                End If
                ' Stores the turn between the first line and its hook. Example: line at 0 and hook
                ' at 90 give −90, so a last line at 180 gets an end hook at 270.
                line = angle - sHookAng
            End If
            If TypeOf lineobj1 Is ArcBlock Then
                Dim arc As ArcBlock = lineobj1
                Dim ang As Double = arc.EndAng + 180
                If ang > 360 Then
                    ang -= 360
                End If
                eHookAng = Math.Round(ang)
            Else
                Dim spt1 As New PointDouble()
                Dim ept2 As New PointDouble()
                lineobj1.GetBegEndPoint(spt1, ept2)
                Dim angle As Double = ComponentMath.GetLineAngle(ept2, spt1)
                ' When the first element is an arc, the stored turn stays 0 and the end hook
                ' follows the last line's angle.
                eHookAng = angle - line
            End If

            ' Both angles are rounded and brought into 0–360 before DrawHook uses them.
            ReChange(sHookAng)
            ReChange(eHookAng)
        End If
    End Sub

    Private Shared Sub ClacSingleHookAngle(ByVal lineObj As GraphicsBlock, ByRef sHookAng As Double, ByRef eHookAng As Double)
        If TypeOf lineObj Is ArcBlock Then
            Dim arc As ArcBlock = lineObj
            Dim ang As Double = arc.StartAng + 180
            If ang > 360 Then
                ang -= 360
            End If

            Dim ang1 As Double = arc.EndAng + 180
            If ang1 > 360 Then
                ang1 -= 360
            End If

            sHookAng = Math.Round(ang)
            eHookAng = Math.Round(ang1)
        Else
            ' A lone straight segment gets hooks at 90 degrees on both ends. A lone arc gets hooks
            ' opposite its start and end angles.
            sHookAng = 90
            eHookAng = 90
        End If
    End Sub

    Private Shared Function IsClockwise(ByVal objs() As GraphicsBlock) As Boolean
        ' The blocks are joined into a UnionBlock so that their outline can be tested as one
        ' closed path.
        Dim union As UnionBlock = CType(LayerObjectClass.ConstructGraphy(objs), UnionBlock)
        Return IsClockwise(union)
    End Function

    '''确定构成物体是否为顺时针
    '''如果为顺时针返回True否者False
    Private Shared Function IsClockwise(ByVal Union As UnionBlock) As Boolean
        Dim spath As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()
        LayerObjectClass.UnionTransPath(Union, spath)

        Dim spt As New PointDouble()
        Dim ept As New PointDouble()
        ' Uses the elements at index 1 and 2 of Union.data, so the union needs at least three. The
        ' last branch assumes their shared point is ept and pt2.
        CType(Union.data(1), GraphicsBlock).GetBegEndPoint(spt, ept)
        Dim pt1 As New PointDouble()
        Dim pt2 As New PointDouble()
        CType(Union.data(2), GraphicsBlock).GetBegEndPoint(pt1, pt2)
        Dim ptCommon As New PointDouble()
        Dim ptNormal As New PointDouble()
        Dim ptNormal1 As New PointDouble()
        If ComponentMath.IsSamePoint(spt, pt1) Then
            ptCommon = ept
            ptNormal = spt
            ptNormal1 = pt2
        ElseIf ComponentMath.IsSamePoint(spt, pt2) Then
            ptCommon = ept
            ptNormal = spt
            ptNormal1 = pt1
        ElseIf ComponentMath.IsSamePoint(ept, pt1) Then
            ptCommon = spt
            ptNormal = ept
            ptNormal1 = pt2
        Else
            ptCommon = spt
            ptNormal = ept
            ptNormal1 = pt1
        End If

        Dim blTui As Boolean = False
        Dim aang As Double = 0.0
        Dim testPt As PointDouble = New PointDouble()
        If blTui Then
            Dim dhAng As Double = ComponentMath.GetLineAngle(ptNormal1, ptNormal)
            aang = ComponentMath.GetTowLinesAngle(ptNormal1, ptCommon, ptNormal)
            dhAng = dhAng + aang / 2
            testPt = ComponentMath.GetExtendPt(ptNormal, dhAng, 5)
        Else
            ' testPt lies 5 units from the shared corner, turned from the first segment's
            ' direction by half the angle between the two segments. If that point falls inside the
            ' filled path, the shape is reported clockwise.
            Dim dhAng As Double = ComponentMath.GetLineAngle(ptCommon, ptNormal)
            aang = ComponentMath.GetTowLinesAngle(ptCommon, ptNormal1, ptNormal)
            dhAng = dhAng + aang / 2
            testPt = ComponentMath.GetExtendPt(ptNormal, dhAng, 5)
        End If

        If spath.IsVisible(CSng(testPt.X), CSng(testPt.Y)) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Adds 360 only once, so results below −360 stay negative. Values above 360 are reduced with
    ''' Mod, so 450 becomes 90, while exactly 360 is kept.
    ''' </summary>
    Private Shared Sub ReChange(ByRef oriAngle As Double)
        oriAngle = Math.Round(oriAngle)
        If oriAngle < 0 Then
            oriAngle = oriAngle + 360
        End If
        If oriAngle > 360 Then
            oriAngle = oriAngle Mod 360
        End If
    End Sub
#End Region
End Class
