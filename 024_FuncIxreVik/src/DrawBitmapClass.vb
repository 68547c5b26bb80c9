' Renders rebar shapes as small bitmaps, and converts them between Revit 3D curves, 2D
' GraphicsBlock arrays, stored library rows and canvas-space coordinate lists. Revit input goes
' through Transform3DTo2DGraphy, which builds a local plane frame from the curves and projects
' them into millimetre 2D blocks. DrawCurvesShape then fits those blocks to a canvas through
' GetRectArea, CalcScaling and TransPoint, and draws lines, arcs and hooks. Within one drawing
' pass the hook anchors are handed to the HookClass objects first, and the hook directions come
' from CalcHookAngle on the unscaled blocks, so the anchors exist before DrawHook runs. Library
' shapes are read from or written to database tables through g_db, either per query or from
' dictionaries filled once by GetRebarGraphy. Every method of DrawBitmapClass except
' DrawCoordinatesBitmap is Shared.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CadLib
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports SqlDbOperating
Imports RevitCXConversionLib
Imports RevitLibIxreVik

Public Class DrawBitmapClass

#Region "Fields"

    ''' <summary>
    ''' Default canvas size in pixels. CalcScaling reserves a 20 px margin on each side horizontally
    ''' and a 5 px margin vertically out of whatever size is passed.
    ''' </summary>
    Private Const GraphyW As Integer = 250
    Private Const GraphyH As Integer = 50

    ''' <summary>
    ''' Shared, so one value is visible to every caller in the process; no method of this class
    ''' reads or writes it.
    ''' </summary>
    Public Shared host As Element = Nothing

#End Region

#Region "Methods"

#Region "DrawLine"

  ''' <summary>
  ''' Maps model coordinates to pixels as x·scaling+dx and y·scaling+dy with no Y flip, unlike
  ''' TransPoint, then draws one black segment; the parameters' X and Y are overwritten with the
  ''' pixel values.
  ''' </summary>
  Private Shared Sub DrawLine(ByVal g As Graphics, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, scaling As Double, dx As Double, dy As Double)
    pt1.X = pt1.X * scaling + dx
    pt1.Y = pt1.Y * scaling + dy

    pt2.X = pt2.X * scaling + dx
    pt2.Y = pt2.Y * scaling + dy
    g.DrawLine(Pens.Black, New PointF(pt1.X, pt1.Y), New PointF(pt2.X, pt2.Y))
  End Sub

  ''' <summary>
  ''' Draws a fixed 3500-unit horizontal bar, adds end ticks chosen by GJLocation, and returns a
  ''' 250×50 preview; a value outside 1–8 draws the bar alone. Worked numbers: the bar has zero
  ''' height, so s2 is 35/0 = +∞ and scaling falls to s1 = 170/3600 ≈ 0.0472. deltaX = 125 −
  ''' 1750×0.0472 − 6 ≈ 36.4 and deltaY = 25, so the bar spans about x 36.4 to 201.6 at y 25.
  ''' </summary>
  Public Shared Function DrawLineBitmap(GJLocation As Integer) As Bitmap
    ''根据钢筋位置标注，画直线
    Dim l As Bitmap = New Bitmap(GraphyW, GraphyH)


    Dim pt1 As PointDouble = New PointDouble(0, 0)
    Dim pt2 As PointDouble = New PointDouble(3500, 0)

    ' The block is used only for its bounding box and its end points. Ticks are built from those
    ' in model units, and DrawLine scales them afterwards.
    Dim g2 As GraphicsBlock = ConstructGraphy(pt1, pt2)

    Dim MinX As Double = g2.DblMbr.XMin
    Dim MaxX As Double = g2.DblMbr.XMax
    Dim MinY As Double = g2.DblMbr.YMin
    Dim MaxY As Double = g2.DblMbr.YMax

    Dim scaling As Double = 0
    ' 170 and 35 are the pixel budgets inside the 250×50 canvas; the extra 100 units narrow the
    ' scale so there is horizontal room beside the bar's ends.
    Dim s1 As Double = 170 / (MaxX - MinX + 100)
    Dim s2 As Double = 35 / (MaxY - MinY)
    scaling = Math.Min(s1, s2)

    Dim OriPt As PointF = New PointF(125, 25)

    ' Places the scaled box midpoint on OriPt (125, 25), then shifts it 6 px left.
    Dim deltaX As Double = OriPt.X - (MinX + MaxX) * 0.5 * scaling - 6
    Dim deltaY As Double = OriPt.Y - (MinY + MaxY) * 0.5 * scaling


    Dim g As Graphics = Graphics.FromImage(l)


    Dim bt1 As PointDouble = New PointDouble
    Dim bt2 As PointDouble = New PointDouble

    ' bt1 and bt2 receive the bar's start and end points, which anchor the left and right ticks.
    g2.GetBegEndPoint(bt1, bt2)

    DrawLine(g, bt1, bt2, scaling, deltaX, deltaY)

    ' Each case draws from a box corner to a point 230 units from an end, at the angle passed to
    ' GetExtendPt: −90 for cases 1–4, 90 for cases 6–8, and −45 (200 units) for case 5. Cases 1
    ' and 6 use the left end; 2, 3, 5 and 7 use the right end; 4 and 8 use both. Case 3 adds an
    ' 80-unit leg at −180 from the tick's tip, and case 5 adds a 300-unit leg at 0.
    Select Case GJLocation
      Case 1  ''梁大端上
        Dim pt3 As PointDouble = New PointDouble(MinX, MinY)
        Dim pt4 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(bt1, -90, 230)
        DrawLine(g, pt3, pt4, scaling, deltaX, deltaY)
      Case 2  ''梁小端上
        Dim pt3 As PointDouble = New PointDouble(MaxX, MinY)
        Dim pt4 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(bt2, -90, 230)
        DrawLine(g, pt3, pt4, scaling, deltaX, deltaY)
      Case 3  ''梁下
        Dim pt3 As PointDouble = New PointDouble(MaxX, MinY)
        Dim pt4 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(bt2, -90, 230)
        DrawLine(g, pt3, pt4, scaling, deltaX, deltaY)

        Dim pt5 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(pt4, -180, 80)
        DrawLine(g, pt4, pt5, scaling, deltaX, deltaY)
      Case 4   ''梁大、小端上
        Dim pt3 As PointDouble = New PointDouble(MinX, MinY)
        Dim pt4 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(bt1, -90, 230)
        DrawLine(g, pt3, pt4, scaling, deltaX, deltaY)

        Dim pt5 As PointDouble = New PointDouble(MaxX, MinY)
        Dim pt6 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(bt2, -90, 230)
        DrawLine(g, pt5, pt6, scaling, deltaX, deltaY)

      Case 5  ''竖向下弯  -45度；90度;90度
        Dim pt3 As PointDouble = New PointDouble(MaxX, MinY)
        Dim pt4 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(bt2, -45, 230 - 30)
        DrawLine(g, pt3, pt4, scaling, deltaX, deltaY)

        Dim pt5 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(pt4, 0, 300)
        DrawLine(g, pt4, pt5, scaling, deltaX, deltaY)
      Case 6  ''梁大端下
        Dim pt3 As PointDouble = New PointDouble(MinX, MinY)
        Dim pt4 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(bt1, 90, 230)
        DrawLine(g, pt3, pt4, scaling, deltaX, deltaY)
      Case 7  ''梁小端下
        Dim pt3 As PointDouble = New PointDouble(MaxX, MinY)
        Dim pt4 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(bt2, 90, 230)
        DrawLine(g, pt3, pt4, scaling, deltaX, deltaY)
      Case 8  ''梁端下, 梁小端下
        Dim pt3 As PointDouble = New PointDouble(MinX, MinY)
        Dim pt4 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(bt1, 90, 230)
        DrawLine(g, pt3, pt4, scaling, deltaX, deltaY)

        Dim pt5 As PointDouble = New PointDouble(MaxX, MinY)
        Dim pt6 As PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(bt2, 90, 230)
        DrawLine(g, pt5, pt6, scaling, deltaX, deltaY)
    End Select

    ' The Graphics is released before returning; the bitmap is handed to the caller.
    g.Dispose()
    Return l
  End Function

#End Region

  ''' <summary>
  ''' Encodes the image as PNG in memory and returns those bytes; ByteToBitmap can decode them back.
  ''' </summary>
  Public Shared Function BitmapToByte(ByVal bmp As Bitmap) As Byte()
    Dim bytes As Byte() = Nothing
    Dim stream As MemoryStream = New MemoryStream()
    bmp.Save(stream, ImageFormat.Png)
    bytes = stream.ToArray()

    Return bytes
  End Function

  ''' <summary>
  ''' The MemoryStream is not disposed here, because GDI+ needs the source stream of an image
  ''' created from a stream to stay open for that image's lifetime. Bitmap.FromStream returns an
  ''' Image, which is narrowed to Bitmap on assignment.
  ''' </summary>
  Public Shared Function ByteToBitmap(ByVal bytes As Byte()) As Bitmap
    Dim stream As MemoryStream
    Dim bytes2 As Byte() = Nothing

    stream = New MemoryStream(bytes)

    ' A stream built over a byte array already starts at 0; resetting Position makes the read
    ' start at the first byte regardless.
    stream.Position = 0


    Dim bmp As Bitmap = Bitmap.FromStream(stream)

    Return bmp
  End Function

  ''' <summary> 钢筋转图片 </summary>
  ''' <param name="doc"></param>
  ''' <param name="rebar">钢筋类</param>
  ''' <returns></returns>
  Public Shared Function DrawBitmap(doc As Document, rebar As Rebar, listCurve As List(Of Curve), sHookAng As Double, eHookAng As Double, Optional sHookOri As RebarHookOrientation = RebarHookOrientation.Left, Optional eHookOri As RebarHookOrientation = RebarHookOrientation.Left) As Bitmap
    Dim l As Bitmap = Nothing

    If rebar IsNot Nothing AndAlso RevitVersionClass.RebarShapeId(rebar) IsNot Nothing Then
      l = DrawBitmap(doc, rebar)
    Else
      If listCurve IsNot Nothing AndAlso listCurve.Count > 0 Then
        l = DrawBitmap(listCurve, sHookAng, eHookAng, sHookOri, eHookOri)
      Else
        l = Nothing
      End If
    End If

    Return l
  End Function

  ''' <summary> 钢筋转图片 </summary>
  ''' <param name="doc"></param>
  ''' <param name="rebar">钢筋类</param>
  ''' <returns></returns>
  Public Shared Function DrawBitmap(doc As Document, rebar As Rebar) As Bitmap
    If rebar Is Nothing Then Return Nothing
    ' This overload passes True as the first flag of GetCenterlineCurves, whereas
    ' TransformRebarTo2D(doc, rebar) passes False; otherwise the arguments match.
    Dim listCurve As List(Of Curve) = RevitVersionClass.GetCenterlineCurves(rebar, True, True, True, MultiplanarOption.IncludeOnlyPlanarCurves, 0).ToList
    Dim barShape As RebarShape = doc.GetElement(RevitVersionClass.RebarShapeId(rebar))
    If barShape Is Nothing Then Return LoadNewBitMap(1, GraphyW, GraphyH)

    ' When the centreline is empty or starts with a HermiteSpline, the shape's browser curves
    ' replace it.
    If listCurve Is Nothing OrElse listCurve.Count = 0 OrElse TypeOf listCurve.First Is HermiteSpline Then
      listCurve = barShape.GetCurvesForBrowser.ToList
    End If
    ' GetHookAngle reads the displayed hook-type text, so the angle depends on that text
    ' containing 90, 135 or 180. No match gives 0, and SetHookClass later drops a hook with a 0
    ' angle.
    Dim sHookAng As Integer = GetHookAngle(rebar.Parameter(BuiltInParameter.REBAR_ELEM_HOOK_START_TYPE).AsValueString)
    Dim eHookAng As Integer = GetHookAngle(rebar.Parameter(BuiltInParameter.REBAR_ELEM_HOOK_END_TYPE).AsValueString)
    ' Orientations come from the shape defaults (index 0 is the start, 1 is the end), not from the
    ' rebar instance.
    Dim sHookOri As RebarHookOrientation = barShape.GetDefaultHookOrientation(0)
    Dim eHookOri As RebarHookOrientation = barShape.GetDefaultHookOrientation(1)
    Return DrawBitmap(listCurve, sHookAng, eHookAng, sHookOri, eHookOri)
  End Function

  ''' <summary>
  ''' Draws from the shape definition alone: its browser curves plus its default hook angles and
  ''' orientations. barShape must not be Nothing.
  ''' </summary>
  Public Shared Function DrawBitmap(barShape As RebarShape) As Bitmap
    Dim listCurve As List(Of Curve) = barShape.GetCurvesForBrowser.ToList
    Dim sHookAng As Integer = barShape.GetDefaultHookAngle(0)
    Dim eHookAng As Integer = barShape.GetDefaultHookAngle(1)
    Dim sHookOri As RebarHookOrientation = barShape.GetDefaultHookOrientation(0)
    Dim eHookOri As RebarHookOrientation = barShape.GetDefaultHookOrientation(1)
    Return DrawBitmap(listCurve, sHookAng, eHookAng, sHookOri, eHookOri)
  End Function

  ''' <summary> 钢筋转图片 </summary>
  ''' <param name="doc"></param>
  ''' <param name="bar">钢筋系统</param>
  ''' <returns></returns>
  Public Shared Function DrawBitmap(doc As Document, bar As RebarInSystem) As Bitmap
    Dim barShape As RebarShape = doc.GetElement(bar.RebarShapeId)
    Return DrawBitmap(barShape)
  End Function

  ''' <summary> 钢筋转图片 </summary>
  ''' <param name="listCurve"></param>
  ''' <param name="sHookAng">起始弯钩角度</param>
  ''' <param name="eHookAng">终止弯钩角度</param>
  ''' <returns></returns>
  Public Shared Function DrawBitmap(listCurve As List(Of Curve), sHookAng As Double, eHookAng As Double, Optional sHookOri As RebarHookOrientation = RebarHookOrientation.Left, Optional eHookOri As RebarHookOrientation = RebarHookOrientation.Left) As Bitmap
    Dim objs() As GraphicsBlock = Transform3DTo2DGraphy(listCurve)
    Dim shook As SqlDbOperating.HookClass = New HookClass(CInt(sHookAng), sHookOri)
    Dim ehook As SqlDbOperating.HookClass = New HookClass(CInt(eHookAng), eHookOri)
    Dim l As Bitmap = DrawCurvesShape(objs, shook, ehook, GraphyW, GraphyH)
    If l Is Nothing Then l = LoadNewBitMap(1, GraphyW, GraphyH)
    Return l
  End Function

  ''' <summary>
  ''' 把revit钢筋转为2d钢筋形状
  ''' </summary>
  ''' <param name="doc">revitDocument变量</param>
  ''' <param name="rebar">钢筋，可以为Nothing</param>
  ''' <param name="listCurve">钢筋线条集合，可以为Nothing</param>
  ''' <param name="sHookAng">钩筋起始角度，对应SqlDbOperating.HookClass的HookAngle</param>
  ''' <param name="eHookAng">钩筋终止角度</param>
  ''' <param name="sHookOri">起始弯钩顺时针或逆时针，对应SqlDbOperating.HookClass的HookOri，左转1，右转-1，默认为1</param>
  ''' <param name="eHookOri">终止弯钩顺时针或逆时针</param>
  ''' <returns></returns>
  Public Shared Function TransformRebarTo2D(doc As Document, rebar As Rebar, listCurve As List(Of Curve), sHookAng As Double, eHookAng As Double, Optional sHookOri As RebarHookOrientation = RebarHookOrientation.Left, Optional eHookOri As RebarHookOrientation = RebarHookOrientation.Left) As Collection
    Dim l As Collection = Nothing
    If rebar IsNot Nothing AndAlso RevitVersionClass.RebarShapeId(rebar) IsNot Nothing Then
      l = TransformRebarTo2D(doc, rebar)
    Else
      If listCurve IsNot Nothing AndAlso listCurve.Count > 0 Then
        l = TransformRebarTo2D(listCurve, sHookAng, eHookAng, sHookOri, eHookOri)
      Else
        l = Nothing
      End If
    End If

    Return l
  End Function

  ''' <summary>
  ''' Mirrors DrawBitmap(doc, rebar), but returns Nothing when the shape can't be resolved, where
  ''' the drawing overload returns a library image. rebar must not be Nothing, because it is
  ''' dereferenced at once.
  ''' </summary>
  Public Shared Function TransformRebarTo2D(doc As Document, rebar As Rebar) As Collection

    Dim listCurve As List(Of Curve) = RevitVersionClass.GetCenterlineCurves(rebar, False, True, True, MultiplanarOption.IncludeOnlyPlanarCurves, 0).ToList  '获取中心线
    Dim barShape As RebarShape = doc.GetElement(RevitVersionClass.RebarShapeId(rebar))
    If barShape Is Nothing Then Return Nothing
    If listCurve Is Nothing OrElse listCurve.Count = 0 OrElse TypeOf listCurve.First Is HermiteSpline Then listCurve = barShape.GetCurvesForBrowser.ToList

    Dim sHookAng As Integer = GetHookAngle(rebar.Parameter(BuiltInParameter.REBAR_ELEM_HOOK_START_TYPE).AsValueString)
    Dim eHookAng As Integer = GetHookAngle(rebar.Parameter(BuiltInParameter.REBAR_ELEM_HOOK_END_TYPE).AsValueString)
    Dim sHookOri As RebarHookOrientation = barShape.GetDefaultHookOrientation(0)  ''起始弯钩方向
    Dim eHookOri As RebarHookOrientation = barShape.GetDefaultHookOrientation(1)  ''终止弯钩方向
    Return TransformRebarTo2D(listCurve, sHookAng, eHookAng, sHookOri, eHookOri)
  End Function

  ''' <summary>
  ''' Returns the first of 90, 135 and 180 found as a substring, tested in that order. A text
  ''' containing both "135" and "90" therefore gives 90, and a text with none gives 0. hookValue
  ''' must not be Nothing.
  ''' </summary>
  Private Shared Function GetHookAngle(hookValue As String) As Integer
    Dim angle As Integer = 0
    If hookValue.Contains("90") Then
      angle = 90
    ElseIf hookValue.Contains("135") Then
      angle = 135
    ElseIf hookValue.Contains("180") Then
      angle = 180
    End If

    Return angle
  End Function

  ''' <summary>
  ''' Nothing in gives Nothing out; otherwise uses the shape's browser curves and default hook
  ''' settings.
  ''' </summary>
  Public Shared Function TransformRebarTo2D(barShape As RebarShape) As Collection
    If barShape Is Nothing Then Return Nothing

    Dim listCurve As List(Of Curve) = barShape.GetCurvesForBrowser.ToList
    Dim sHookAng As Integer = barShape.GetDefaultHookAngle(0)
    Dim eHookAng As Integer = barShape.GetDefaultHookAngle(1)
    Dim sHookOri As RebarHookOrientation = barShape.GetDefaultHookOrientation(0)  ''起始弯钩方向
    Dim eHookOri As RebarHookOrientation = barShape.GetDefaultHookOrientation(1)  ''终止弯钩方向
    Return TransformRebarTo2D(listCurve, sHookAng, eHookAng, sHookOri, eHookOri)
  End Function

  ''' <summary> 钢筋转2d钢筋 </summary>
  ''' <param name="doc"></param>
  ''' <param name="bar">钢筋系统</param>
  ''' <returns></returns>
  Public Shared Function TransformRebarTo2D(doc As Document, bar As RebarInSystem) As Collection
    Dim barShape As RebarShape = doc.GetElement(bar.RebarShapeId)
    Return TransformRebarTo2D(barShape)
  End Function

  ''' <summary> 把revit中钢筋转为2d钢筋</summary>
  ''' <param name="listCurve"></param>
  ''' <param name="sHookAng">起始弯钩角度</param>
  ''' <param name="eHookAng">终止弯钩角度</param>
  ''' <param name="sHookOri">起始弯钩方向</param>
  ''' <param name="eHookOri">终止弯钩方向</param>
  ''' <returns></returns>
  Public Shared Function TransformRebarTo2D(listCurve As List(Of Curve), sHookAng As Double, eHookAng As Double, Optional sHookOri As RebarHookOrientation = RebarHookOrientation.Left, Optional eHookOri As RebarHookOrientation = RebarHookOrientation.Left) As Collection
    Dim objs() As GraphicsBlock = Transform3DTo2DGraphy(listCurve)
    If objs Is Nothing OrElse objs.Count = 0 Then Return Nothing
    Dim shook As SqlDbOperating.HookClass = New HookClass(CInt(sHookAng), sHookOri)
    Dim ehook As SqlDbOperating.HookClass = New HookClass(CInt(eHookAng), eHookOri)
    Dim l As New Collection
    l.Add(objs, "line")
    l.Add(shook, "shook")
    l.Add(ehook, "ehook")
    ' The ratio is stored as the string "1", not as a number.
    l.Add("1", "ratio")  ''长度比例固定为1
    Return l
  End Function

  ''' <summary> 加载库 </summary>
  ''' <param name="id">库id</param>
  ''' <returns></returns>
  Public Shared Function LoadNewBitMap(id As Integer, Optional mLength As Integer = GraphyW, Optional mWidth As Integer = GraphyH) As System.Drawing.Bitmap
    Dim l As Bitmap = Nothing
    ' An id of 0 is mapped to 1, so library shape 1 is drawn for it.
    If id = 0 Then id = 1
    If id > 0 Then
      ''现浇板钢筋库
      Dim Lineobjs() As LineShape = Nothing
      Dim ArcObjs() As ArcShape = Nothing
      ConstructRebarGraphy(id, Lineobjs, ArcObjs, "pub_cpt_ZDYgjgraphy")
      l = DrawCurvesShape(Lineobjs, ArcObjs, mLength, mWidth)
    ElseIf id < 0 Then
      ''梁钢筋库
      Dim objs() As GraphicsBlock = Nothing
      Dim shook As SqlDbOperating.HookClass = Nothing
      Dim ehook As SqlDbOperating.HookClass = Nothing
      ConstructRebarGraphy1(id, objs, shook, ehook)
      l = DrawCurvesShape(objs, shook, ehook, mLength, mWidth)
    End If
    Return l
  End Function


  ''' <summary>
  ''' Returns Nothing when there is nothing to measure. Otherwise fits the shapes' bounding box into
  ''' mLength×mWidth with CalcScaling, centres it through TransPoint and draws it; no hooks are
  ''' drawn on this path.
  ''' </summary>
  Private Shared Function DrawCurvesShape(Lineobjs() As LineShape, ArcObjs() As ArcShape, Optional mLength As Integer = GraphyW, Optional mWidth As Integer = GraphyH) As System.Drawing.Bitmap
    If Lineobjs Is Nothing AndAlso (ArcObjs Is Nothing OrElse ArcObjs.Count = 0) Then Return Nothing

    Dim mbr As MBRVar = Nothing
    GetRectArea(Lineobjs, ArcObjs, mbr)
    If mbr Is Nothing Then Return Nothing
    Dim scaling As Double = CalcScaling(mbr, mLength, mWidth)

    ' origPt is the box centre in model units, and TransPoint maps it to the canvas centre.
    Dim origPt As PointDouble = New PointDouble((mbr.XMax + mbr.XMin) / 2, (mbr.YMax + mbr.YMin) / 2)

    Dim l As Bitmap = New Bitmap(mLength, mWidth)
    Dim g As Graphics = Graphics.FromImage(l)

    DrawLineAndArc(g, Lineobjs, ArcObjs, scaling, origPt, mLength, mWidth)
    g.Dispose()

    Return l
  End Function


  ''' <summary> 根据GraphicsBlock图转bitmap图 </summary>
  ''' <param name="objs"></param>
  ''' <param name="shook"></param>
  ''' <param name="ehook"></param>
  ''' <returns></returns>
  Public Shared Function DrawCurvesShape(objs() As GraphicsBlock, Optional shook As SqlDbOperating.HookClass = Nothing, Optional ehook As SqlDbOperating.HookClass = Nothing, Optional mLength As Integer = GraphyW, Optional mWidth As Integer = GraphyH) As System.Drawing.Bitmap
    If objs Is Nothing OrElse objs.Count = 0 Then Return Nothing

    Dim mbr As MBRVar = Nothing
    GetRectArea(objs, mbr)
    If mbr Is Nothing Then Return Nothing
    Dim scaling As Double = CalcScaling(mbr, mLength, mWidth)

    Dim origPt As PointDouble = New PointDouble((mbr.XMax + mbr.XMin) / 2, (mbr.YMax + mbr.YMin) / 2)

    Dim l As Bitmap = New Bitmap(mLength, mWidth)
    Dim g As Graphics = Graphics.FromImage(l)

    DrawLineAndArc(g, objs, scaling, origPt, mLength, mWidth, shook, ehook)
    g.Dispose()

    Return l
  End Function


  ''' 根据GraphicsBlock图画bitmap图
  Private Shared Sub DrawLineAndArc(ByVal g As Graphics, ByVal objs() As GraphicsBlock, ByVal rate As Double, ByVal origPt As PointDouble,
                         mLength As Integer, mWidth As Integer, Optional ByVal shook As SqlDbOperating.HookClass = Nothing, Optional ByVal ehook As SqlDbOperating.HookClass = Nothing)
    Dim i As Integer
    For i = 0 To objs.Count - 1
      Dim obj As GraphicsBlock = objs(i)
      If obj Is Nothing Then Continue For
      If TypeOf obj Is PolyLineBlock Then
        ''直线
        Dim v As PolyLineBlock = CType(obj, PolyLineBlock)
        Dim pt1 As PointDouble = v.ps(0)
        Dim pt2 As PointDouble = v.ps(1)

        pt1 = TransPoint(pt1, origPt, rate, mLength, mWidth)
        pt2 = TransPoint(pt2, origPt, rate, mLength, mWidth)

        ' The start hook anchors at the first point of the first segment. The end hook stores the
        ' same pair from the last segment and is later drawn from its second point.
        If shook IsNot Nothing AndAlso i = 0 Then
          SetHookClass(shook, pt1, pt2, False)
        End If
        If ehook IsNot Nothing AndAlso i = objs.Count - 1 Then
          SetHookClass(ehook, pt1, pt2, False)
        End If


        g.DrawLine(Pens.Black, PointDblToPointF(pt1), PointDblToPointF(pt2))
      Else
        ''圆弧
        Dim v As ArcBlock = CType(obj, ArcBlock)
        Dim begAng As Double = v.StartAng
        Dim endAng As Double = v.EndAng

        ' Centre and radius are recovered from the block's bounding box (DblMbr); the endpoints
        ' are then placed on that circle at the start and end angles.
        Dim oPt As PointDouble = ComponentMath.GetOriginPtByMbr(v.DblMbr)
        Dim r As Double = GetRadiusByMbr(v.DblMbr)

        Dim pt1 As PointDouble = GetExtendPt(oPt, begAng, r)
        Dim pt2 As PointDouble = GetExtendPt(oPt, endAng, r)


        oPt = TransPoint(oPt, origPt, rate, mLength, mWidth)
        pt1 = TransPoint(pt1, origPt, rate, mLength, mWidth)
        pt2 = TransPoint(pt2, origPt, rate, mLength, mWidth)

        Dim radius As Double = CalcDistance(oPt, pt1)
        ' A zero-size arc ends the whole method here, so later blocks and both hooks are not
        ' drawn.
        If radius < 0.001 Then Return
        If i = 0 AndAlso shook IsNot Nothing Then
          ' DrawArc measures its angles clockwise on a y-down canvas, while TransPoint flipped the
          ' endpoint's Y. Reflecting across the centre's horizontal (y′ = 2·cy − y) puts the
          ' anchor on the end DrawArc actually draws. Example: centre y 25 and endpoint y 15 give
          ' 35.
          Dim y As Double = oPt.Y - pt1.Y + oPt.Y
          pt1 = New PointDouble(pt1.X, y)
          Dim anotherAng As Double = begAng + 90
          ' The second point lies 20 px from the anchor at begAng + 90, at a right angle to the
          ' radius direction; the True flag marks it as an arc anchor.
          Dim pt3 As PointDouble = GetExtendPt(pt1, anotherAng, 20)
          SetHookClass(shook, pt1, pt3, True)
        End If
        If i = objs.Count - 1 AndAlso ehook IsNot Nothing Then
          Dim y As Double = oPt.Y - pt2.Y + oPt.Y
          pt2 = New PointDouble(pt2.X, y)
          Dim anotherAng As Double = endAng - 90
          Dim pt3 As PointDouble = GetExtendPt(pt2, anotherAng, 20)
          ' The arguments are reversed compared with the start hook, so that endPt is the arc end;
          ' end hooks are drawn from endPt toward begPt.
          SetHookClass(ehook, pt3, pt2, True)
        End If

        Dim rect As RectangleF = New RectangleF()
        rect.X = oPt.X - radius
        rect.Y = oPt.Y - radius
        rect.Width = radius * 2
        rect.Height = radius * 2
        ' The sweep is endAng − begAng in GDI's clockwise degrees; StartAng 0 and EndAng 90 sweep
        ' a quarter turn clockwise on the canvas.
        g.DrawArc(Pens.Black, rect, begAng, endAng - begAng)
      End If
    Next

    ''画弯钩
    Dim sHookAng As Double = 0
    Dim eHookAng As Double = 0
    ' Hook directions come from the unscaled model blocks, while the anchors recorded above are in
    ' canvas pixels.
    CalcHookAngle(objs, sHookAng, eHookAng)

    If shook IsNot Nothing AndAlso ehook IsNot Nothing Then
      ' When the start anchor equals the end anchor, the bar closes on itself. Each hook is then
      ' pushed 5.5 px further along its own segment direction, so the two don't start from the
      ' same pixel.
      If ComponentMath.IsSamePoint(shook.begPt, ehook.endPt) Then
        Dim length As Double = 5

        Dim endPt As PointDouble = New PointDouble
        Dim stpt As PointDouble = New PointDouble
        endPt = shook.begPt
        stpt = shook.endPt
        Dim Angle As Double = ComponentMath.GetLineAngle(stpt, endPt)
        endPt = GetExtendPt(endPt, Angle, length + 0.5)
        DrawHook(g, endPt, stpt, shook.HookAngle, shook.HookOri, sHookAng, shook.isArc, True)

        endPt = ehook.endPt
        stpt = ehook.begPt
        Angle = ComponentMath.GetLineAngle(stpt, endPt)
        endPt = GetExtendPt(endPt, Angle, length + 0.5)
        DrawHook(g, endPt, stpt, ehook.HookAngle, ehook.HookOri, eHookAng, ehook.isArc, False)
      Else
        ' Open bar: the hooks are drawn at their anchors, and the end hook swaps endPt and begPt
        ' so it starts at the bar's last point.
        DrawHook(g, shook.begPt, shook.endPt, shook.HookAngle, shook.HookOri, sHookAng, shook.isArc)
        DrawHook(g, ehook.endPt, ehook.begPt, ehook.HookAngle, ehook.HookOri, eHookAng, ehook.isArc, False)
      End If
    Else
      If shook IsNot Nothing Then
        DrawHook(g, shook.begPt, shook.endPt, shook.HookAngle, shook.HookOri, sHookAng, shook.isArc)
      End If
      If ehook IsNot Nothing Then
        DrawHook(g, ehook.endPt, ehook.begPt, ehook.HookAngle, ehook.HookOri, eHookAng, ehook.isArc, False)
      End If
    End If
  End Sub

#Region "根据模块【默认管筋库】的id画图"
  ''' <summary>
  ''' Reads one library shape with two queries: the sys_rebar_graphy_name row with this id supplies
  ''' the hooks, and the sys_rebar_graphy rows with pid = id supply the geometry. Rows with isline 0
  ''' are arcs through three points and rows with 1 are lines; other values, and blocks that can't
  ''' be built, are skipped. objs stays Nothing when nothing is built, and a hook stays as passed in
  ''' when there is no header row or its stored angle is 0.
  ''' </summary>
  Private Shared Sub ConstructRebarGraphy1(id As Integer, ByRef objs() As GraphicsBlock, ByRef sHook As SqlDbOperating.HookClass, ByRef eHook As SqlDbOperating.HookClass)
    objs = Nothing
    Dim pDataset As DataSet = Nothing
    Dim strSql As String = "select * from " & "sys_rebar_graphy_name" & " where id=?"
    g_db.SqlParameters.Clear()
    g_db.SqlParameters.Add(id)
    g_db.QueryInterfacePara(strSql, pDataset)

    If pDataset Is Nothing OrElse pDataset.Tables.Count = 0 OrElse pDataset.Tables(0).Rows.Count = 0 Then Return

    ' CInt of the stored angle is used as a Boolean, so any nonzero angle creates the hook.
    If CInt(pDataset.Tables(0).Rows(0)("sHookAng")) Then
      sHook = New SqlDbOperating.HookClass(CInt(pDataset.Tables(0).Rows(0)("sHookAng")), CInt(pDataset.Tables(0).Rows(0)("sHookOri")))
    End If
    If CInt(pDataset.Tables(0).Rows(0)("eHookAng")) Then
      eHook = New SqlDbOperating.HookClass(CInt(pDataset.Tables(0).Rows(0)("eHookAng")), CInt(pDataset.Tables(0).Rows(0)("eHookOri")))
    End If

    strSql = "select * from " & "sys_rebar_graphy" & " where pid=?"
    g_db.SqlParameters.Clear()
    g_db.SqlParameters.Add(id)
    pDataset = Nothing
    g_db.QueryInterfacePara(strSql, pDataset)

    If pDataset Is Nothing OrElse pDataset.Tables.Count = 0 OrElse pDataset.Tables(0).Rows.Count = 0 Then Return

    Dim nameObjList As List(Of GraphicsBlock) = New List(Of GraphicsBlock)
    Dim i As Integer = 0
    For i = 0 To pDataset.Tables(0).Rows.Count - 1
      Dim b As Integer = CInt(pDataset.Tables(0).Rows(i)("isline"))
      If b = 0 Then ''圆弧
        ' Coordinates pass through CInt and so become whole numbers. Columns x1, x2 and x3 hold
        ' the arc's start, middle and end, the order in which both SaveCoordinatesPointDouble
        ' overloads write them.
        Dim pt1 As PointDouble = New PointDouble(CInt(pDataset.Tables(0).Rows(i)("x1")), CInt(pDataset.Tables(0).Rows(i)("y1")))
        Dim pt2 As PointDouble = New PointDouble(CInt(pDataset.Tables(0).Rows(i)("x2")), CInt(pDataset.Tables(0).Rows(i)("y2")))
        Dim pt3 As PointDouble = New PointDouble(CInt(pDataset.Tables(0).Rows(i)("x3")), CInt(pDataset.Tables(0).Rows(i)("y3")))
        Dim arc As ArcShape = New ArcShape
        ComponentMath.ThreeEnsureCircle(pt1, pt2, pt3, arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle)

        ' The points are passed as pt1, pt3, pt2 (first row point, third row point, middle row
        ' point), while ThreeEnsureCircle above took them in row order.
        Dim arcG As GraphicsBlock = ConstructGraphy1(arc.OriginPt, arc.Radius, pt1, pt3, pt2)
        If arcG Is Nothing Then Continue For
        nameObjList.Add(arcG)

      ElseIf b = 1 Then ''直线
        Dim line As LineShape = New LineShape
        line.Pt1 = New PointDouble(CInt(pDataset.Tables(0).Rows(i)("x1")), CInt(pDataset.Tables(0).Rows(i)("y1")))
        line.pt2 = New PointDouble(CInt(pDataset.Tables(0).Rows(i)("x2")), CInt(pDataset.Tables(0).Rows(i)("y2")))
        Dim pline As GraphicsBlock = ConstructGraphy(line.Pt1, line.pt2)
        If pline Is Nothing Then Continue For
        nameObjList.Add(pline)

      End If
    Next
    ' objs is assigned only when at least one block was built.
    If nameObjList.Count > 0 Then objs = nameObjList.ToArray
  End Sub

  ''' <summary>
  ''' Loads plain LineShape and ArcShape arrays for rows of tblName whose pid equals id; both
  ''' branches of the table-name test build the same pid filter. Each array grows by one slot per
  ''' row through ReDim Preserve. Arc centre, radius and angles are filled by ThreeEnsureCircle from
  ''' the three stored points.
  ''' </summary>
  Private Shared Sub ConstructRebarGraphy(id As Integer, ByRef lineObjs() As LineShape, ByRef arcObjs() As ArcShape, tblName As String)
    lineObjs = Nothing
    arcObjs = Nothing
    Dim strSql As String = "select * from " & tblName
    If tblName.Equals("sys_rebar_graphy") Then
      strSql = strSql & " where pid=?"
    Else
      strSql = strSql & " where pid=?"
    End If
    g_db.SqlParameters.Clear()
    g_db.SqlParameters.Add(id)

    Dim pDataset As DataSet = Nothing
    g_db.QueryInterfacePara(strSql, pDataset)

    If pDataset Is Nothing OrElse pDataset.Tables.Count = 0 OrElse pDataset.Tables(0).Rows.Count = 0 Then Return

    Dim i As Integer = 0
    For i = 0 To pDataset.Tables(0).Rows.Count - 1
      Dim b As Integer = CInt(pDataset.Tables(0).Rows(i)("isline"))
      If b = 0 Then ''圆弧
        Dim pt1 As PointDouble = New PointDouble(CInt(pDataset.Tables(0).Rows(i)("x1")), CInt(pDataset.Tables(0).Rows(i)("y1")))
        Dim pt2 As PointDouble = New PointDouble(CInt(pDataset.Tables(0).Rows(i)("x2")), CInt(pDataset.Tables(0).Rows(i)("y2")))
        Dim pt3 As PointDouble = New PointDouble(CInt(pDataset.Tables(0).Rows(i)("x3")), CInt(pDataset.Tables(0).Rows(i)("y3")))
        Dim arc As ArcShape = New ArcShape
        ComponentMath.ThreeEnsureCircle(pt1, pt2, pt3, arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle)
        If arcObjs Is Nothing Then
          ReDim arcObjs(0)
        Else
          ' ReDim Preserve with the current Length as the new upper bound adds exactly one slot.
          ReDim Preserve arcObjs(arcObjs.Length)
        End If
        arcObjs(arcObjs.Length - 1) = arc

      ElseIf b = 1 Then ''直线
        Dim line As LineShape = New LineShape
        line.Pt1 = New PointDouble(CInt(pDataset.Tables(0).Rows(i)("x1")), CInt(pDataset.Tables(0).Rows(i)("y1")))
        line.pt2 = New PointDouble(CInt(pDataset.Tables(0).Rows(i)("x2")), CInt(pDataset.Tables(0).Rows(i)("y2")))
        If lineObjs Is Nothing Then
          ReDim lineObjs(0)
        Else
          ReDim Preserve lineObjs(lineObjs.Length)
        End If
        lineObjs(lineObjs.Length - 1) = line

      End If
    Next
  End Sub

  ''' <summary>
  ''' Draws the lines, then the arcs, all mapped through TransPoint. Each arc is drawn from 360 −
  ''' StartAngle with a negative sweep, which mirrors its angles to match TransPoint's Y flip.
  ''' Example: StartAngle 0 and EndAngle 90 give DrawArc(start 360, sweep −90), which GDI draws from
  ''' three o'clock back to twelve o'clock.
  ''' </summary>
  Private Shared Sub DrawLineAndArc(ByVal g As Graphics, ByVal lineObjs() As LineShape, ByVal arcObjs() As ArcShape, ByVal rate As Double, ByVal origPt As PointDouble,
                       mLength As Integer, mWidth As Integer)

    If lineObjs IsNot Nothing Then
      Dim i As Integer
      For i = 0 To lineObjs.Length - 1
        Dim pt1 As PointDouble = lineObjs(i).Pt1
        Dim pt2 As PointDouble = lineObjs(i).pt2

        pt1 = TransPoint(pt1, origPt, rate, mLength, mWidth)
        pt2 = TransPoint(pt2, origPt, rate, mLength, mWidth)

        g.DrawLine(Pens.Black, PointDblToPointF(pt1), PointDblToPointF(pt2))
      Next
    End If

    If arcObjs IsNot Nothing Then
      Dim i As Integer
      For i = 0 To arcObjs.Length - 1
        Dim oPt As PointDouble = arcObjs(i).OriginPt
        Dim pt As PointDouble = GetExtendPt(oPt, arcObjs(i).StartAngle, arcObjs(i).Radius)

        oPt = TransPoint(oPt, origPt, rate, mLength, mWidth)
        pt = TransPoint(pt, origPt, rate, mLength, mWidth)

        Dim radius As Double = CalcDistance(oPt, pt)
        Dim rect As RectangleF = New RectangleF()
        rect.X = oPt.X - radius
        rect.Y = oPt.Y - radius
        rect.Width = radius * 2
        rect.Height = radius * 2
        ' A zero radius exits the method, so the remaining arcs are skipped.
        If radius < 0.001 Then Return

        Dim begAng As Double = arcObjs(i).StartAngle
        Dim endAng As Double = arcObjs(i).EndAngle

        g.DrawArc(Pens.Black, rect, 360 - begAng, -(endAng - begAng))    '修改为dxf的圆弧画法
      Next
    End If
  End Sub

  ''' <summary>
  ''' Writes each name in a 50×20 px box whose top-left corner is the label point after TransPoint.
  ''' nameArr must be at least as long as ps.
  ''' </summary>
  Private Shared Sub DrawBlName(ByVal g As Graphics, ByVal ps() As PointDouble, ByVal nameArr() As String, ByVal rate As Double, ByVal origPt As PointDouble,
                     mLength As Integer, mWidth As Integer)
    If ps Is Nothing OrElse nameArr Is Nothing Then Return

    Dim myFont As Font = New Font("宋体", 9)

    Dim i As Integer
    For i = 0 To ps.Length - 1
      Dim pt As PointDouble
      pt = ps(i)
      pt = TransPoint(pt, origPt, rate, mLength, mWidth)
      Dim name As String = nameArr(i)
      Dim rect As RectangleF = New RectangleF(ComponentMath.PointDblToPoint(pt).X, ComponentMath.PointDblToPoint(pt).Y, 50, 20)
      g.DrawString(name, myFont, Brushes.Black, rect)
    Next
    myFont.Dispose()
  End Sub

  ''' <summary>
  ''' Cached variant of LoadNewBitMap. Negative ids read from the dictionaries filled by
  ''' GetRebarGraphy instead of querying. Positive ids, and 0 turned into 1, still query
  ''' pub_cpt_ZDYgjgraphy.
  ''' </summary>
  Public Shared Function LoadNewBitMap(id As Integer, sys_rebar_graphy_nameDic As Dictionary(Of String, List(Of DataRow)), sys_rebar_graphyDic As Dictionary(Of String, List(Of DataRow)), Optional mLength As Integer = GraphyW, Optional mWidth As Integer = GraphyH) As System.Drawing.Bitmap
    Dim l As Bitmap = Nothing
    If id = 0 Then id = 1
    If id > 0 Then
      ''现浇板钢筋库
      Dim Lineobjs() As LineShape = Nothing
      Dim ArcObjs() As ArcShape = Nothing
      ConstructRebarGraphy(id, Lineobjs, ArcObjs, "pub_cpt_ZDYgjgraphy")
      l = DrawCurvesShape(Lineobjs, ArcObjs, mLength, mWidth)
    ElseIf id < 0 Then
      ''梁钢筋库
      Dim objs() As GraphicsBlock = Nothing
      Dim shook As SqlDbOperating.HookClass = Nothing
      Dim ehook As SqlDbOperating.HookClass = Nothing
      ConstructRebarGraphy1(id, sys_rebar_graphy_nameDic, sys_rebar_graphyDic, objs, shook, ehook)
      l = DrawCurvesShape(objs, shook, ehook, mLength, mWidth)
    End If
    Return l
  End Function

  ''' <summary>
  ''' Loads both library tables once and indexes their rows as strings: header rows by id, geometry
  ''' rows by pid. The cached ConstructRebarGraphy1 can then find a shape without a query. Within
  ''' each list, rows keep the order the query returned them in.
  ''' </summary>
  Public Shared Sub GetRebarGraphy(ByRef sys_rebar_graphy_nameDic As Dictionary(Of String, List(Of DataRow)), ByRef sys_rebar_graphyDic As Dictionary(Of String, List(Of DataRow)))
    sys_rebar_graphy_nameDic = New Dictionary(Of String, List(Of DataRow))
    sys_rebar_graphyDic = New Dictionary(Of String, List(Of DataRow))

    Dim pDataset As DataSet = Nothing
    Dim strSql As String = "select * from " & "sys_rebar_graphy_name"
    g_db.SqlParameters.Clear()
    g_db.QueryInterfacePara(strSql, pDataset)
    If pDataset IsNot Nothing AndAlso pDataset.Tables.Count > 0 Then
      For Each r As DataRow In pDataset.Tables(0).Rows
        Dim key As String = r("id").ToString
        If Not sys_rebar_graphy_nameDic.ContainsKey(key) Then
          sys_rebar_graphy_nameDic.Add(key, New List(Of DataRow))
        End If
        sys_rebar_graphy_nameDic(key).Add(r)
      Next
    End If

    strSql = "select * from " & "sys_rebar_graphy"
    g_db.SqlParameters.Clear()
    pDataset = Nothing
    g_db.QueryInterfacePara(strSql, pDataset)
    If pDataset IsNot Nothing AndAlso pDataset.Tables.Count > 0 Then
      For i As Integer = 0 To pDataset.Tables(0).Rows.Count - 1
        Dim key As String = pDataset.Tables(0).Rows(i)("pid").ToString
        If Not sys_rebar_graphyDic.ContainsKey(key) Then
          sys_rebar_graphyDic.Add(key, New List(Of DataRow))
        End If
        sys_rebar_graphyDic(key).Add(pDataset.Tables(0).Rows(i))
      Next
    End If
  End Sub

  ''' <summary>
  ''' Cached counterpart of the query-based ConstructRebarGraphy1: it uses the first header row for
  ''' id and every geometry row listed under it. Header and geometry are looked up separately, so
  ''' hooks can be set even when no geometry rows exist.
  ''' </summary>
  Private Shared Sub ConstructRebarGraphy1(id As Integer, sys_rebar_graphy_nameDic As Dictionary(Of String, List(Of DataRow)), sys_rebar_graphyDic As Dictionary(Of String, List(Of DataRow)),
                                       ByRef objs() As GraphicsBlock, ByRef sHook As SqlDbOperating.HookClass, ByRef eHook As SqlDbOperating.HookClass)
    ' An id missing from the header cache returns before objs is reset, so objs keeps what the
    ' caller passed.
    If Not sys_rebar_graphy_nameDic.ContainsKey(id.ToString) Then Return
    Dim r As DataRow = sys_rebar_graphy_nameDic(id.ToString)(0)
    ' A nonzero angle counts as True; a stored 0 leaves the hook as passed in, which is Nothing
    ' from LoadNewBitMap.
    If CInt(r("sHookAng")) Then
      sHook = New SqlDbOperating.HookClass(CInt(r("sHookAng")), CInt(r("sHookOri")))
    End If
    If CInt(r("eHookAng")) Then
      eHook = New SqlDbOperating.HookClass(CInt(r("eHookAng")), CInt(r("eHookOri")))
    End If

    If Not sys_rebar_graphyDic.ContainsKey(id.ToString) Then Return

    objs = Nothing
    ' Every row adds a slot, so a row whose isline is neither 0 nor 1, or whose shape can't be
    ' built, leaves a Nothing entry. Such entries are removed after the loop.
    For Each r In sys_rebar_graphyDic(id.ToString)
      If objs Is Nothing Then
        ReDim objs(0)
      Else
        ReDim Preserve objs(objs.Length)
      End If

      Dim b As Integer = CInt(r("isline"))
      If b = 0 Then ''圆弧
        Dim pt1 As PointDouble = New PointDouble(CInt(r("x1")), CInt(r("y1")))
        Dim pt2 As PointDouble = New PointDouble(CInt(r("x2")), CInt(r("y2")))
        Dim pt3 As PointDouble = New PointDouble(CInt(r("x3")), CInt(r("y3")))
        Dim arc As ArcShape = New ArcShape
        ComponentMath.ThreeEnsureCircle(pt1, pt2, pt3, arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle)
        ' Same point order as the query version: the circle is fitted in row order, and the block
        ' is built from pt1, pt3, pt2.
        objs(objs.Length - 1) = ConstructGraphy1(arc.OriginPt, arc.Radius, pt1, pt3, pt2)

      ElseIf b = 1 Then ''直线
        Dim line As LineShape = New LineShape
        line.Pt1 = New PointDouble(CInt(r("x1")), CInt(r("y1")))
        line.pt2 = New PointDouble(CInt(r("x2")), CInt(r("y2")))
        objs(objs.Length - 1) = ConstructGraphy(line.Pt1, line.pt2)
      End If
    Next
    If objs IsNot Nothing Then
      objs = Array.FindAll(objs, Function(o) o IsNot Nothing)
    End If
  End Sub

  ''' <summary> 加载库,并加载对应的钢筋名称 </summary>
  ''' <param name="id">库id</param>
  ''' <returns></returns>
  Public Shared Function LoadDefaultBitMapWithBLValue(id As Integer, Optional mLength As Integer = GraphyW, Optional mWidth As Integer = GraphyH) As System.Drawing.Bitmap
    If id <= 0 Then id = 1
    Dim l As Bitmap = Nothing

    ''钢筋库
    Dim Lineobjs() As LineShape = Nothing
    Dim ArcObjs() As ArcShape = Nothing
    ConstructRebarGraphy(id, Lineobjs, ArcObjs, "pub_cpt_ZDYgjgraphy")

    Dim ps() As PointDouble = Nothing
    Dim nameArr() As String = Nothing
    ' id goes in as a String parameter and is matched against the name or bz column of
    ' pub_cpt_zdygjname, not against an id column.
    Get_pub_cpt_ZDYgjblname(id, ps, nameArr)
    l = DrawCurvesShape(Lineobjs, ArcObjs, ps, nameArr, mLength, mWidth)

    Return l
  End Function

  ''' <summary>
  ''' Reads label rows from pub_cpt_ZDYgjblname for the first pub_cpt_zdygjname row whose name or bz
  ''' matches, using top(1) in SQL Server syntax. Returns parallel arrays of label points and names;
  ''' the value column is read but not returned. When nothing matches, the arrays are left as passed
  ''' in.
  ''' </summary>
  Private Shared Sub Get_pub_cpt_ZDYgjblname(pid As String, ByRef ps() As PointDouble, ByRef names() As String)
    Dim strSql As String = "select * from " & "pub_cpt_ZDYgjblname" & " where pid in (select top(1) id from pub_cpt_zdygjname where name=? or bz=?)"
    g_db.SqlParameters.Clear()
    g_db.SqlParameters.Add(pid)
    g_db.SqlParameters.Add(pid)

    Dim pDataset As DataSet = New DataSet()
    g_db.QueryInterfacePara(strSql, pDataset, "查询钢筋图库数据失败")

    If pDataset Is Nothing OrElse pDataset.Tables.Count = 0 OrElse pDataset.Tables(0).Rows.Count = 0 Then Return

    Dim i As Integer = 0
    For i = 0 To pDataset.Tables(0).Rows.Count - 1
      Dim name As String = CType(pDataset.Tables(0).Rows(i)("name"), String)
      Dim pt = New PointDouble(CInt(pDataset.Tables(0).Rows(i)("x")), CInt(pDataset.Tables(0).Rows(i)("y")))
      Dim value As String = CType(pDataset.Tables(0).Rows(i)("value"), String)
      If ps Is Nothing Then
        ReDim ps(0)
        ReDim names(0)
      Else
        ReDim Preserve ps(ps.Length)
        ReDim Preserve names(names.Length)
      End If
      ps(ps.Length - 1) = pt
      names(names.Length - 1) = name
    Next
  End Sub

  ''' <summary>
  ''' Draws the geometry first and the labels afterwards, so the text sits on top, using the same
  ''' scale and centre for both.
  ''' </summary>
  Private Shared Function DrawCurvesShape(Lineobjs() As LineShape, ArcObjs() As ArcShape, ps() As PointDouble, nameArr() As String, Optional mLength As Integer = GraphyW, Optional mWidth As Integer = GraphyH) As System.Drawing.Bitmap
    If Lineobjs Is Nothing AndAlso (ArcObjs Is Nothing OrElse ArcObjs.Count = 0) Then Return Nothing

    Dim mbr As MBRVar = Nothing
    GetRectArea(Lineobjs, ArcObjs, mbr)
    If mbr Is Nothing Then Return Nothing
    Dim scaling As Double = CalcScaling(mbr, mLength, mWidth)

    Dim origPt As PointDouble = New PointDouble((mbr.XMax + mbr.XMin) / 2, (mbr.YMax + mbr.YMin) / 2)

    Dim l As Bitmap = New Bitmap(mLength, mWidth)
    Dim g As Graphics = Graphics.FromImage(l)

    DrawLineAndArc(g, Lineobjs, ArcObjs, scaling, origPt, mLength, mWidth)

    DrawBlName(g, ps, nameArr, scaling, origPt, mLength, mWidth)
    g.Dispose()

    Return l
  End Function
#End Region

  ''' <summary>
  ''' Instance method that rebuilds lines and arcs from CoordinatesClass items. An item whose
  ''' centerPt is empty per IsPtDblNothing is a line; otherwise begPt, centerPt and endPt give an
  ''' arc, kept only when ThreeEnsureCircle succeeds. If nothing is measurable, library shape 1 from
  ''' pub_cpt_ZDYgjgraphy is loaded instead. The canvas is always GraphyW×GraphyH, and mLength and
  ''' mWidth only set the centring passed to DrawLineAndArc.
  ''' </summary>
  Private Function DrawCoordinatesBitmap(listCoor As List(Of CoordinatesClass), mLength As Integer, mWidth As Integer) As System.Drawing.Bitmap
    Dim lineObjs() As LineShape = Nothing
    Dim arcObjs() As ArcShape = Nothing

    For Each cor In listCoor
      If GraphicsMathLib.ComponentMath.IsPtDblNothing(cor.centerPt) Then ''线
        Dim line As LineShape = New LineShape
        line.Pt1 = cor.begPt
        line.pt2 = cor.endPt
        If lineObjs Is Nothing Then
          ReDim lineObjs(0)
        Else
          ReDim Preserve lineObjs(lineObjs.Length)
        End If
        lineObjs(lineObjs.Length - 1) = line
      Else    ''弧
        Dim arc As ArcShape = New ArcShape
        Dim re As Boolean = ComponentMath.ThreeEnsureCircle(cor.begPt, cor.centerPt, cor.endPt, arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle)
        If re Then
          If arcObjs Is Nothing Then
            ReDim arcObjs(0)
          Else
            ReDim Preserve arcObjs(arcObjs.Length)
          End If
          arcObjs(arcObjs.Length - 1) = arc
        End If
      End If
    Next

    Dim mbr As MBRVar = Nothing
    GetRectArea(lineObjs, arcObjs, mbr)
    If mbr Is Nothing Then
      ConstructRebarGraphy(1, lineObjs, arcObjs, "pub_cpt_ZDYgjgraphy")
      GetRectArea(lineObjs, arcObjs, mbr)
    End If
    Dim l As Bitmap = New Bitmap(GraphyW, GraphyH)
    Dim g As Graphics = Graphics.FromImage(l)
    Dim scaling As Double = CalcScaling(mbr, GraphyW, GraphyH)

    Dim origPt As PointDouble = New PointDouble((mbr.XMax + mbr.XMin) / 2, (mbr.YMax + mbr.YMin) / 2)

    DrawLineAndArc(g, lineObjs, arcObjs, scaling, origPt, mLength, mWidth)

    Return l
  End Function

  ''' <summary>
  ''' shook and ehook must both be real objects, because their HookAngle is read at once; a 0 angle
  ''' then clears the local reference. Fits the blocks to the default 250×50 canvas and returns
  ''' canvas-space pieces.
  ''' </summary>
  Private Shared Function TransformToPointDouble(objs() As GraphicsBlock, shook As SqlDbOperating.HookClass, ehook As SqlDbOperating.HookClass) As List(Of CoordinatesClass)
    If objs Is Nothing OrElse objs.Count = 0 Then Return Nothing

    Dim mbr As MBRVar = Nothing
    GetRectArea(objs, mbr)
    If mbr Is Nothing Then Return Nothing
    Dim scaling As Double = CalcScaling(mbr, GraphyW, GraphyH)
    If shook.HookAngle = 0 Then shook = Nothing
    If ehook.HookAngle = 0 Then ehook = Nothing
    Dim origPt As PointDouble = New PointDouble((mbr.XMax + mbr.XMin) / 2, (mbr.YMax + mbr.YMin) / 2)
    Return TransformLineAndArcToPointDouble(objs, scaling, origPt, shook, ehook)
  End Function

  ''' <summary>
  ''' Canvas-space twin of DrawLineAndArc: instead of drawing, it emits one CoordinatesClass per
  ''' block and per hook piece. Lines keep their two points, and arcs become start, end and
  ''' midpoint. Arc hooks use a 10 px tangent point here where drawing uses 20, and closed bars are
  ''' pushed out 5 px where drawing uses 5.5. A zero-size arc makes the whole result Nothing.
  ''' </summary>
  Private Shared Function TransformLineAndArcToPointDouble(objs() As GraphicsBlock, rate As Double, origPt As PointDouble, Optional shook As SqlDbOperating.HookClass = Nothing, Optional ehook As SqlDbOperating.HookClass = Nothing) As List(Of CoordinatesClass)
    Dim listCoor As List(Of CoordinatesClass) = New List(Of CoordinatesClass)
    For i = 0 To objs.Count - 1
      Dim obj As GraphicsBlock = objs(i)
      If TypeOf obj Is PolyLineBlock Then
        ''直线
        Dim v As PolyLineBlock = CType(obj, PolyLineBlock)
        Dim pt1 As PointDouble = v.ps(0)
        Dim pt2 As PointDouble = v.ps(1)

        pt1 = TransPoint(pt1, origPt, rate, GraphyW, GraphyH)
        pt2 = TransPoint(pt2, origPt, rate, GraphyW, GraphyH)
        If shook IsNot Nothing AndAlso i = 0 Then
          SetHookClass(shook, pt1, pt2, False)
        End If

        If ehook IsNot Nothing AndAlso i = objs.Count - 1 Then
          SetHookClass(ehook, pt1, pt2, False)
        End If
        Dim cor As CoordinatesClass = New CoordinatesClass(pt1, pt2)
        listCoor.Add(cor)
      Else
        ''圆弧
        Dim v As ArcBlock = CType(obj, ArcBlock)
        Dim begAng As Double = v.StartAng
        Dim endAng As Double = v.EndAng

        Dim oPt As PointDouble = ComponentMath.GetOriginPtByMbr(v.DblMbr)
        Dim r As Double = GetRadiusByMbr(v.DblMbr)

        Dim pt1 As PointDouble = GetExtendPt(oPt, begAng, r)
        Dim pt2 As PointDouble = GetExtendPt(oPt, endAng, r)


        oPt = TransPoint(oPt, origPt, rate, GraphyW, GraphyH)
        pt1 = TransPoint(pt1, origPt, rate, GraphyW, GraphyH)
        pt2 = TransPoint(pt2, origPt, rate, GraphyW, GraphyH)

        Dim radius As Double = CalcDistance(oPt, pt1)
        If radius < 0.001 Then Return Nothing
        If shook IsNot Nothing AndAlso i = 0 Then
          Dim y As Double = oPt.Y - pt1.Y + oPt.Y
          pt1 = New PointDouble(pt1.X, y)
          Dim anotherAng As Double = begAng + 90
          Dim pt3 As PointDouble = GetExtendPt(pt1, anotherAng, 10)
          SetHookClass(shook, pt1, pt3, True)
        End If
        If ehook IsNot Nothing AndAlso i = objs.Count - 1 Then
          Dim y As Double = oPt.Y - pt2.Y + oPt.Y
          pt2 = New PointDouble(pt2.X, y)
          Dim anotherAng As Double = endAng - 90
          Dim pt3 As PointDouble = GetExtendPt(pt2, anotherAng, 10)
          SetHookClass(ehook, pt3, pt2, True)
        End If

        ' The angles are mirrored to 360 − EndAng and 360 − StartAng so the stored points match
        ' the canvas's flipped Y, and the midpoint uses their average. Example: StartAng 0 and
        ' EndAng 90 give 270 to 360, with the midpoint at 315.
        begAng = 360 - v.EndAng
        endAng = 360 - v.StartAng

        Dim pStart As PointDouble = GetExtendPt(oPt, begAng, radius)
        Dim pEnd As PointDouble = GetExtendPt(oPt, endAng, radius)
        Dim pMid As PointDouble = GetExtendPt(oPt, (begAng + endAng) / 2, radius)

        ' The third argument is stored in centerPt, so for arcs that field holds a point on the
        ' arc, not the centre.
        Dim cor2 As CoordinatesClass = New CoordinatesClass(pStart, pEnd, pMid)
        listCoor.Add(cor2)

      End If
    Next

    ''画弯钩
    Dim sHookAng As Double = 0
    Dim eHookAng As Double = 0
    CalcHookAngle(objs, sHookAng, eHookAng)

    If shook IsNot Nothing AndAlso ehook IsNot Nothing Then
      ' Closed bar: both hooks are emitted from the pushed-out points and the method returns, so
      ' the open-bar calls below do not run.
      If ComponentMath.IsSamePoint(shook.begPt, ehook.endPt) Then
        Dim length As Double = 5

        Dim endPt As PointDouble = New PointDouble
        Dim stpt As PointDouble = New PointDouble
        endPt = shook.begPt
        stpt = shook.endPt
        Dim Angle As Double = ComponentMath.GetLineAngle(stpt, endPt)
        endPt = GetExtendPt(endPt, Angle, length)
        ConstructHookPointDouble(listCoor, endPt, stpt, shook.HookAngle, shook.HookOri, sHookAng, shook.isArc, True)

        endPt = ehook.endPt
        stpt = ehook.begPt
        Angle = ComponentMath.GetLineAngle(stpt, endPt)
        endPt = GetExtendPt(endPt, Angle, length)
        ConstructHookPointDouble(listCoor, endPt, stpt, ehook.HookAngle, ehook.HookOri, eHookAng, ehook.isArc, False)
        Return listCoor
      End If
    End If

    If shook IsNot Nothing Then
      ConstructHookPointDouble(listCoor, shook.begPt, shook.endPt, shook.HookAngle, shook.HookOri, sHookAng, shook.isArc, True)
    End If
    If ehook IsNot Nothing Then
      ConstructHookPointDouble(listCoor, ehook.endPt, ehook.begPt, ehook.HookAngle, ehook.HookOri, eHookAng, ehook.isArc, False)
    End If

    Return listCoor

  End Function

  ''' <summary>
  ''' Canvas-space twin of DrawHook with a fixed 5 px bend radius for both line and arc anchors. It
  ''' appends either one straight piece for a 90° hook, or a bend piece plus a straight tail of
  ''' 1.2×5 = 6 px. Angle selection follows DrawHook step by step.
  ''' </summary>
  Private Shared Sub ConstructHookPointDouble(ByRef listCoor As List(Of CoordinatesClass), curPt As PointDouble, otherPt As PointDouble, Angle As Double,
                             direction As Integer, HookDirectAng As Double, isArc As Boolean, isBeg As Boolean)
    Dim hookWidth As Double = 5   ''单线时hook的长度，只计算此长度

    Dim hookOriAng As Double = HookDirectAng

    If isArc = False Then
      hookOriAng = -hookOriAng
    End If

    ''计算hook方向
    If direction = -1 Then  ''弯钩逆时针
      hookOriAng = hookOriAng + 180
    End If


    Dim hookStart As Double = 0     'hook起始角度
    Dim hookEnd As Double = 0       'hook截至角度
    Dim secEdStAng As Double = 0    ''第二段线的起始角度

    Dim hookPt As PointDouble = ComponentMath.GetExtendPt(curPt, hookOriAng, hookWidth)
    If isArc = False Then
      ''单线
      If Angle <> 90 Then
        Dim lineAng As Double = ComponentMath.GetLineAngle(curPt, otherPt)
        Dim hookAng As Double = ComponentMath.GetLineAngle(curPt, hookPt)

        If Math.Abs(Math.Abs(lineAng - hookAng) - 90) < 1 Then
          If lineAng > hookAng Then
            hookStart = hookAng
            hookEnd = hookStart + Angle
            secEdStAng = hookEnd + 90
          Else
            hookStart = hookAng - Angle
            hookEnd = hookStart
            secEdStAng = hookStart - 90
          End If
        ElseIf lineAng < hookAng Then
          hookStart = hookAng
          hookEnd = hookStart + Angle
          secEdStAng = hookEnd + 90
        Else
          hookStart = hookAng - Angle
          hookEnd = hookStart
          secEdStAng = hookStart - 90
        End If
      End If
    Else    ''圆弧
      If isBeg = True Then
        hookStart = hookOriAng + 180 - Angle
        hookEnd = hookStart
        secEdStAng = hookEnd - 90
      Else
        hookStart = hookOriAng + 180
        hookEnd = hookStart + Angle
        secEdStAng = hookEnd + 90
      End If
    End If

    If Angle <> 90 Then
      ' Mirrors the bend's span to match the flipped canvas Y, as for block arcs; hookStart 0 with
      ' Angle 135 gives 225 to 360.
      Dim begAng As Double = 360 - (hookStart + Angle)
      Dim endAng As Double = 360 - hookStart
      Dim pStart As PointDouble = GetExtendPt(hookPt, begAng, hookWidth)
      Dim pEnd As PointDouble = GetExtendPt(hookPt, endAng, hookWidth)
      Dim pMid As PointDouble = GetExtendPt(hookPt, (begAng + endAng) / 2, hookWidth)

      Dim cor2 As CoordinatesClass = New CoordinatesClass(pStart, pEnd, pMid)
      listCoor.Add(cor2)

      ' The tail starts on the bend circle at hookEnd without mirroring and runs 6 px along
      ' secEdStAng.
      Dim pStart2 As PointDouble = GetExtendPt(hookPt, hookEnd, hookWidth)
      Dim pEnd2 As PointDouble = GetExtendPt(pStart2, secEdStAng, hookWidth * 1.2)
      Dim cor As CoordinatesClass = New CoordinatesClass(pStart2, pEnd2)
      listCoor.Add(cor)
    Else
      ' A 90° hook is a single straight piece, 10 px long, from the anchor along hookOriAng.
      Dim endPt As PointDouble = GetExtendPt(curPt, hookOriAng, hookWidth * 2)
      Dim cor As CoordinatesClass = New CoordinatesClass(curPt, endPt)
      listCoor.Add(cor)
    End If
  End Sub

  ''' <summary> 保存 </summary>
  ''' <param name="objs"></param>
  ''' <param name="shook"></param>
  ''' <param name="ehook"></param>
  ''' <returns></returns>
  Public Shared Function SaveBitmap(objs() As GraphicsBlock, shook As SqlDbOperating.HookClass, ehook As SqlDbOperating.HookClass, lenRatio As String) As Integer
    ' Converts the blocks to canvas-space pieces and computes the library key with
    ' BitmapUtility.CalcLineAngleKey. A new entry is written only when pieces were produced, and
    ' the result is its id, or 0 when nothing was saved. The same hook precondition applies as for
    ' TransformToPointDouble.
    Dim listCoor As List(Of CoordinatesClass) = TransformToPointDouble(objs, shook, ehook)
    Dim keytext As String = BitmapUtility.CalcLineAngleKey(objs, shook, ehook, lenRatio)
    Dim idgjg As Integer = 0
    If listCoor IsNot Nothing AndAlso listCoor.Count <> 0 Then
      idgjg = SaveCoordinatesPointDouble(listCoor, keytext)
    End If
    Return idgjg
  End Function

  ''' <summary>
  ''' Writes model-space blocks, not canvas pixels, as a new library entry: one header row with the
  ''' key and hooks, then one geometry row per block, numbered from 1 in array order. Lines are
  ''' stored with isline 1 and zeros in the third point. Arcs are stored with isline 0 as start,
  ''' middle and end, the order ConstructRebarGraphy1 reads back.
  ''' </summary>
  Public Shared Function SaveCoordinatesPointDouble(objs() As GraphicsBlock, shook As SqlDbOperating.HookClass, ehook As SqlDbOperating.HookClass, lenRatio As String) As Integer

    ''钢筋库表
    Dim id As Integer = SqlDbOperating.DBOperationClass.GetMinTableNextID("sys_rebar_graphy_name")
    Dim keytext As String = BitmapUtility.CalcLineAngleKey(objs, shook, ehook, lenRatio)
    BitmapUtility.Insert_Sys_Rebar_Graphy_Name(id, keytext, shook, ehook)
    ''钢筋图库
    Dim i As Integer = 0
    For Each obj In objs
      i += 1
      If TypeOf obj Is PolyLineBlock Then
        ''直线
        Dim v As PolyLineBlock = CType(obj, PolyLineBlock)
        Dim pt1 As PointDouble = v.ps(0)
        Dim pt2 As PointDouble = v.ps(1)
        BitmapUtility.Insert_Sys_Rebar_Graphy(id, i, 1, pt1.X, pt1.Y, pt2.X, pt2.Y, 0, 0)

      Else
        ''弧
        Dim v As ArcBlock = CType(obj, ArcBlock)
        Dim arcAngle As Double = v.StartAng
        Dim arcEndAng As Double = v.EndAng

        Dim cpt As PointDouble = ComponentMath.GetOriginPtByMbr(v.DblMbr)
        Dim Radlen As Double = ComponentMath.GetRadiusByMbr(v.DblMbr)

        ' The angles are mirrored to 360 − EndAng and 360 − StartAng before sampling, as in
        ' TransformLineAndArcToPointDouble.
        arcAngle = 360 - v.EndAng    '起始角度
        arcEndAng = 360 - v.StartAng

        Dim pt1 As PointDouble = GetExtendPt(cpt, arcAngle, Radlen)
        Dim pt2 As PointDouble = GetExtendPt(cpt, arcEndAng, Radlen)
        Dim pt3 As PointDouble = GetExtendPt(cpt, (arcEndAng + arcAngle) * 0.5, Radlen)

        BitmapUtility.Insert_Sys_Rebar_Graphy(id, i, 0, pt1.X, pt1.Y, pt3.X, pt3.Y, pt2.X, pt2.Y)
      End If
    Next

    Return id
  End Function

  ''' <summary>
  ''' Stores canvas-space pieces under a new id, with a header row carrying only the key. Lines go
  ''' in with centerPt in the third slot. Arcs go in as begPt, then centerPt (the midpoint), then
  ''' endPt.
  ''' </summary>
  Private Shared Function SaveCoordinatesPointDouble(listCoor As List(Of CoordinatesClass), keyValue As String) As Integer

    ''钢筋库表
    Dim id As Integer = SqlDbOperating.DBOperationClass.GetMinTableNextID("sys_rebar_graphy_name")
    BitmapUtility.Insert_Sys_Rebar_Graphy_Name(id, keyValue)
    ''钢筋图库
    Dim i As Integer = 0
    For Each cor In listCoor
      i += 1
      ' Uses this class's IsPtDblNothing, so a line is recognised by a centerPt within 1e-6 of the
      ' origin.
      If IsPtDblNothing(cor.centerPt) Then ''为直线
        BitmapUtility.Insert_Sys_Rebar_Graphy(id, i, 1, cor.begPt.X, cor.begPt.Y, cor.endPt.X, cor.endPt.Y, cor.centerPt.X, cor.centerPt.Y)
      Else
        BitmapUtility.Insert_Sys_Rebar_Graphy(id, i, 0, cor.begPt.X, cor.begPt.Y, cor.centerPt.X, cor.centerPt.Y, cor.endPt.X, cor.endPt.Y)
      End If
    Next

    Return id
  End Function

  ''' <summary>
  ''' Builds a bounding box from sample points: both ends of every line and five points per arc,
  ''' then passes them to GetMbrValue. Each arc contributes its ends at StartAngle and EndAngle,
  ''' plus the middle and ±a quarter of the mirrored span from 360 − EndAngle to 360 − StartAngle.
  ''' Example: an arc from 0 to 90 samples 0, 90, 315, 337.5 and 292.5. mbr is left as it was when
  ''' there is nothing to sample.
  ''' </summary>
  Private Shared Sub GetRectArea(Lineobjs() As LineShape, ArcObjs() As ArcShape, ByRef mbr As MBRVar)
    Dim Pts() As PointDouble = Nothing
    If Lineobjs IsNot Nothing Then
      Dim i As Integer
      For i = 0 To Lineobjs.Length - 1
        If Pts Is Nothing Then
          ' ReDim Pts(1) gives two slots, and each later line adds two more.
          ReDim Pts(1)
        Else
          ReDim Preserve Pts(Pts.Length + 1)
        End If
        Pts(Pts.Length - 2) = Lineobjs(i).Pt1
        Pts(Pts.Length - 1) = Lineobjs(i).pt2
      Next
    End If

    If ArcObjs IsNot Nothing Then
      Dim i As Integer
      For i = 0 To ArcObjs.Length - 1
        Dim oPt As PointDouble = ArcObjs(i).OriginPt
        Dim radius As Double = ArcObjs(i).Radius
        Dim begAng As Double = 360 - ArcObjs(i).EndAngle
        Dim endAng As Double = 360 - ArcObjs(i).StartAngle
        Dim centAng As Double = Math.Abs(begAng - endAng)
        If Pts Is Nothing Then
          ReDim Pts(4)
        Else
          ' An upper bound of Length + 3 + 1 adds five slots, one for each arc sample.
          ReDim Preserve Pts(Pts.Length + 3 + 1)
        End If
        Pts(Pts.Length - 1) = ComponentMath.GetExtendPt(oPt, (begAng + endAng) / 2 + centAng * 0.25, radius)
        Pts(Pts.Length - 2) = ComponentMath.GetExtendPt(oPt, (begAng + endAng) / 2 - centAng * 0.25, radius)
        Pts(Pts.Length - 3) = ComponentMath.GetExtendPt(oPt, (begAng + endAng) / 2, radius)
        Pts(Pts.Length - 4) = ComponentMath.GetExtendPt(oPt, ArcObjs(i).StartAngle, radius)
        Pts(Pts.Length - 5) = ComponentMath.GetExtendPt(oPt, ArcObjs(i).EndAngle, radius)

      Next
    End If

    If Pts Is Nothing Then Return

    GetMbrValue(Pts, mbr)
  End Sub

  ''' <summary>
  ''' GraphicsBlock version of the same sampling. Nothing entries are skipped, and any block that
  ''' isn't a PolyLineBlock is cast to ArcBlock.
  ''' </summary>
  Public Shared Sub GetRectArea(objs() As GraphicsBlock, ByRef mbr As MBRVar)
    Dim Pts() As PointDouble = Nothing

    For Each obj In objs
      If obj Is Nothing Then Continue For
      If TypeOf obj Is PolyLineBlock Then
        Dim v As PolyLineBlock = CType(obj, PolyLineBlock)
        If Pts Is Nothing Then
          ReDim Pts(1)
        Else
          ReDim Preserve Pts(Pts.Length + 1)
        End If
        Pts(Pts.Length - 2) = v.ps(0)
        Pts(Pts.Length - 1) = v.ps(1)
      Else
        Dim v As ArcBlock = CType(obj, ArcBlock)
        Dim oPt As PointDouble = ComponentMath.GetOriginPtByMbr(v.DblMbr)
        Dim radius As Double = ComponentMath.GetRadiusByMbr(v.DblMbr)
        Dim begAng As Double = 360 - v.EndAng
        Dim endAng As Double = 360 - v.StartAng
        Dim centAng As Double = Math.Abs(begAng - endAng)
        If Pts Is Nothing Then
          ReDim Pts(4)
        Else
          ReDim Preserve Pts(Pts.Length + 3 + 1)
        End If
        Pts(Pts.Length - 1) = ComponentMath.GetExtendPt(oPt, (begAng + endAng) / 2 + centAng * 0.25, radius)
        Pts(Pts.Length - 2) = ComponentMath.GetExtendPt(oPt, (begAng + endAng) / 2 - centAng * 0.25, radius)
        Pts(Pts.Length - 3) = ComponentMath.GetExtendPt(oPt, (begAng + endAng) / 2, radius)
        Pts(Pts.Length - 4) = ComponentMath.GetExtendPt(oPt, v.StartAng, radius)
        Pts(Pts.Length - 5) = ComponentMath.GetExtendPt(oPt, v.EndAng, radius)

      End If
    Next

    If Pts Is Nothing Then Return

    GetMbrValue(Pts, mbr)
  End Sub

  ''' <summary>
  ''' obj must be a UnionBlock, because it is cast unconditionally. Copies its parts into an array,
  ''' samples them with GetRectArea, and falls back to the block's own DblMbr when nothing could be
  ''' sampled.
  ''' </summary>
  Public Shared Function GetRectArea(obj As GraphicsBlock) As MBRDoubleVar
    If obj Is Nothing Then Return Nothing

    Dim objs() As GraphicsBlock = Nothing
    For Each o As GraphicsBlock In CType(obj, UnionBlock).data
      If objs Is Nothing Then
        ReDim objs(0)
      Else
        ReDim Preserve objs(objs.Length)
      End If
      objs(objs.Length - 1) = o
    Next
    Dim mbr As MBRVar = Nothing
    GetRectArea(objs, mbr)

    Dim re As MBRDoubleVar = Nothing

    If mbr Is Nothing Then
      re = obj.DblMbr
    Else
      re = New MBRDoubleVar
      re.SetValue(mbr)
    End If
    Return re
  End Function

  ''' <summary>
  ''' Returns model units per pixel, the reciprocal of the fitting scale, which TransPoint divides
  ''' by. Width gets 300 extra model units and 20 px margins, height 5 px margins. Example: a
  ''' 3000×500 box on 250×50 gives s1 = 210/3300 ≈ 0.0636 and s2 = 40/500 = 0.08, so the result is ≈
  ''' 15.7. A flat box (dH 0) makes s2 = +∞, so width alone decides. dW and dH are Integer, so the
  ''' box sizes are rounded first.
  ''' </summary>
  Private Shared Function CalcScaling(mbr As MBRVar, Optional mLength As Integer = GraphyW, Optional mWidth As Integer = GraphyH) As Double
    Dim dW As Integer = mbr.XMax - mbr.XMin + 3 * 100
    Dim dH As Integer = mbr.YMax - mbr.YMin

    Dim s1 As Double = (mLength - 2 * 20) / dW
    Dim s2 As Double = (mWidth - 2 * 5) / dH
    Dim scaling As Double = Math.Min(s1, s2)

    Return 1 / scaling
  End Function

  ''' <summary>
  ''' Puts OrigPt at the canvas centre and flips Y so that model up is canvas up. Continuing the
  ''' CalcScaling example, (3000, 500) with centre (1500, 250) and rate 15.7 maps to about (220.5,
  ''' 9.1). The results pass through Single precision.
  ''' </summary>
  Public Shared Function TransPoint(ByVal RealPt As PointDouble, ByVal OrigPt As PointDouble, ByVal Rate As Double, mLength As Integer, mWidth As Integer) _
     As PointDouble
    Dim RePointDouble As New PointDouble
    RePointDouble.X = CSng((RealPt.X - OrigPt.X) / Rate + mLength / 2)  '  图块原点在画布中间
    RePointDouble.Y = CSng(-(RealPt.Y - OrigPt.Y) / Rate + mWidth / 2)  ' 图块原点在画布中间
    Return RePointDouble
  End Function

  ''' <summary>
  ''' A 0 angle means no hook: the ByRef reference is set to Nothing, so the caller's later hook
  ''' checks skip it. Otherwise SetHookPoint receives the anchor pair and the arc flag.
  ''' </summary>
  Private Shared Sub SetHookClass(ByRef hook As SqlDbOperating.HookClass, ByVal spt As PointDouble, ByVal ept As PointDouble, ByVal isArc As Boolean)
    If hook.HookAngle = 0 Then
      hook = Nothing
      Return
    End If
    hook.SetHookPoint(spt, ept, isArc)
  End Sub

  ''' <summary>
  ''' Draws one hook at curpt in canvas pixels. The direction starts from HookDirectAng; it is
  ''' negated for line anchors and turned 180° when direction is −1. The bend centre hookPt lies
  ''' hookWidth from curpt in that direction: 8 px for line anchors, 4 px for arc anchors. A 90°
  ''' hook is a straight tick of 2×hookWidth; other angles draw a bend of radius hookWidth sweeping
  ''' Angle degrees, then a tail of 1.2×hookWidth.
  ''' </summary>
  Public Shared Sub DrawHook(ByVal g As Graphics, ByVal curpt As PointDouble, ByVal otherPt As PointDouble, ByVal Angle As Double,
              ByVal direction As Integer, ByVal HookDirectAng As Double, ByVal isArc As Boolean, Optional ByVal isBeg As Boolean = True)
    Dim hookWidth As Double = 8   ''单线时hook的长度，只计算此长度
    If isArc Then
      hookWidth = 4
    End If

    Dim hookOriAng As Double = HookDirectAng

    If isArc = False Then
      hookOriAng = -hookOriAng
    End If

    ''计算hook方向
    If direction = -1 Then  ''弯钩逆时针
      hookOriAng = hookOriAng + 180
    End If


    Dim hookStart As Double = 0     'hook起始角度
    Dim hookEnd As Double = 0       'hook截至角度
    Dim secEdStAng As Double = 0    ''第二段线的起始角度

    ' Example: HookDirectAng 90 at a line anchor gives hookOriAng −90 with direction 1, or 90 with
    ' direction −1; hookPt is then 8 px from curpt at that angle.
    Dim hookPt As PointDouble = ComponentMath.GetExtendPt(curpt, hookOriAng, hookWidth)
    If isArc = False Then
      ''单线
      If Angle <> 90 Then
        Dim lineAng As Double = ComponentMath.GetLineAngle(curpt, otherPt)
        Dim hookAng As Double = ComponentMath.GetLineAngle(curpt, hookPt)

        If Math.Abs(Math.Abs(lineAng - hookAng) - 90) < 1 Then
          If lineAng > hookAng Then
            hookStart = hookAng
            hookEnd = hookStart + Angle
            secEdStAng = hookEnd + 90
          Else
            hookStart = hookAng - Angle
            hookEnd = hookStart
            secEdStAng = hookStart - 90
          End If
        ElseIf lineAng < hookAng Then
          hookStart = hookAng
          hookEnd = hookStart + Angle
          secEdStAng = hookEnd + 90
        Else
          hookStart = hookAng - Angle
          hookEnd = hookStart
          secEdStAng = hookStart - 90
        End If
      End If
    Else    ''圆弧
      ' At arc anchors, a start hook's sweep ends at hookOriAng + 180 and its tail leaves from the
      ' sweep's beginning, turned 90° back. An end hook sweeps from hookOriAng + 180 and its tail
      ' leaves from the sweep's end, turned 90° forward.
      If isBeg = True Then
        hookStart = hookOriAng + 180 - Angle
        hookEnd = hookStart
        secEdStAng = hookEnd - 90
      Else
        hookStart = hookOriAng + 180
        hookEnd = hookStart + Angle
        secEdStAng = hookEnd + 90
      End If
    End If

    If Angle <> 90 Then
      Dim rect As RectangleF = New RectangleF()
      rect.X = hookPt.X - hookWidth
      rect.Y = hookPt.Y - hookWidth
      rect.Width = hookWidth * 2
      rect.Height = hookWidth * 2
      g.DrawArc(Pens.Black, rect, hookStart, Angle)

      ' pt is the point on the bend circle at hookEnd, and the tail runs from it along secEdStAng.
      Dim pt As PointDouble = ComponentMath.GetExtendPt(hookPt, hookEnd, hookWidth)
      Dim pt2 As PointDouble = ComponentMath.GetExtendPt(pt, secEdStAng, hookWidth * 1.2)
      g.DrawLine(Pens.Black, ComponentMath.PointDblToPointF(pt), ComponentMath.PointDblToPointF(pt2))
    Else
      Dim pt2 As PointDouble = ComponentMath.GetExtendPt(curpt, hookOriAng, hookWidth * 2)
      g.DrawLine(Pens.Black, ComponentMath.PointDblToPointF(curpt), ComponentMath.PointDblToPointF(pt2))
    End If

  End Sub

  ''' <summary>
  ''' Works out, in model space, the direction each hook points, rounded to whole degrees and
  ''' normalised by ReChange. A single block is handled by ClacSingleHookAngle. An arc at either end
  ''' uses its own end angle plus 180. A straight start is aimed using a reference point pt0 off the
  ''' first line, or the winding from IsClockwise when pt0 lies on it. A straight end keeps the same
  ''' offset from its own direction that the start line had (norAngle). Objs must hold at least one
  ''' block.
  ''' </summary>
  Public Shared Sub CalcHookAngle(Objs() As GraphicsBlock, ByRef sHookAng As Double, ByRef eHookAng As Double)
    If Objs.Length = 1 Then
      ClacSingleHookAngle(Objs(0), sHookAng, eHookAng)
      Return
    End If
    Dim norAngle As Double = 0

    Dim sObj As GraphicsBlock = Objs(0)
    Dim eObj As GraphicsBlock = Objs(Objs.Length - 1)

    If TypeOf sObj Is ArcBlock Then
      Dim arc As ArcBlock = CType(sObj, ArcBlock)
      Dim ang As Double = arc.StartAng + 180
      If ang > 360 Then
        ang = ang - 360
      End If
      sHookAng = Math.Round(ang)
    Else
      Dim l1 As PointDouble = New PointDouble
      Dim l2 As PointDouble = New PointDouble
      sObj.GetBegEndPoint(l1, l2)
      ' ang0 is taken with the first line's end point first and its start second.
      Dim ang0 As Double = ComponentMath.GetLineAngle(l2, l1, 0.01)

      Dim pt0 As PointDouble = New PointDouble

      Dim eBegPt As PointDouble = New PointDouble
      ' pt0 starts as the last block's end point, and is replaced by the midpoint of the first
      ' later straight segment that isn't parallel to the first line.
      eObj.GetBegEndPoint(eBegPt, pt0)
      If Objs.Length > 1 Then
        For i = 1 To Objs.Count - 1
          Dim obj As GraphicsBlock = Objs(i)
          If TypeOf obj Is PolyLineBlock Then
            Dim p0 As PointDouble = New PointDouble
            Dim p1 As PointDouble = New PointDouble
            obj.GetBegEndPoint(p0, p1)
            Dim ang1 As Double = ComponentMath.GetLineAngle(p1, p0)
            If Not ComponentMath.IsSameAngle(ang0, ang1) Then
              pt0 = New PointDouble((p0.X + p1.X) / 2, (p0.Y + p1.Y) / 2)
              Exit For
            End If
          End If
        Next
      End If

      ' If NormalLineInterSect returns pt0 itself, pt0 gives no side to aim at, so the winding
      ' decides. Otherwise the hook takes the angle GetLineAngle gives from pt0 to ptInter.
      Dim ptInter As PointDouble = ComponentMath.NormalLineInterSect(pt0, l1, l2)
      If ComponentMath.IsSamePoint(ptInter, pt0) Then
        Dim clockwise As Boolean = IsClockwise(Objs)
        sHookAng = ang0 + 90
        For Each obj In Objs
          Dim p0 As PointDouble = New PointDouble
          Dim p1 As PointDouble = New PointDouble
          obj.GetBegEndPoint(p0, p1)
          ' The first block that IsBreakLine accepts against both ends of the first line sets the
          ' direction: ang2 − 90 for a clockwise shape, ang2 + 90 otherwise. If no block
          ' qualifies, ang0 + 90 stands.
          If ComponentMath.IsBreakLine(p0, p1, l1) AndAlso
             ComponentMath.IsBreakLine(p0, p1, l2) Then
            Dim ang2 As Double = ComponentMath.GetLineAngle(p1, p0)
            If clockwise Then
              sHookAng = ang2 - 90
            Else
              sHookAng = ang2 + 90
            End If
            Exit For
          End If
        Next
      Else
        sHookAng = ComponentMath.GetLineAngle(pt0, ptInter)
      End If
      ' norAngle is the turn from the first line's direction to its hook direction; it stays 0
      ' when the start is an arc.
      norAngle = ang0 - sHookAng
    End If

    If TypeOf eObj Is ArcBlock Then
      Dim arc As ArcBlock = CType(eObj, ArcBlock)
      Dim ang As Double = arc.EndAng + 180
      If ang > 360 Then
        ang = ang - 360
      End If
      eHookAng = Math.Round(ang)
    Else
      Dim l1 As PointDouble = New PointDouble
      Dim l2 As PointDouble = New PointDouble
      eObj.GetBegEndPoint(l1, l2)
      Dim ang0 As Double = ComponentMath.GetLineAngle(l2, l1)
      ' Example: ang0 180 with sHookAng 90 gives norAngle 90; an end line with ang0 0 then gets
      ' −90, which ReChange turns into 270.
      eHookAng = ang0 - norAngle
    End If
    ReChange(sHookAng)
    ReChange(eHookAng)
  End Sub

  ''' <summary>
  ''' For an arc, each hook points opposite its end angle: the angle plus 180, wrapped once into
  ''' 0–360 and rounded, so StartAng 270 gives 90. For a line, both hooks get 90.
  ''' </summary>
  Private Shared Sub ClacSingleHookAngle(lineObj As GraphicsBlock, ByRef sHookAng As Double, ByRef eHookAng As Double)
    If TypeOf lineObj Is ArcBlock Then
      Dim v As ArcBlock = CType(lineObj, ArcBlock)
      Dim startAng As Double = v.StartAng + 180
      If startAng > 360 Then
        startAng = startAng - 360
      End If

      Dim eAng As Double = v.EndAng + 180
      If eAng > 360 Then
        eAng = eAng - 360
      End If

      sHookAng = Math.Round(startAng)
      eHookAng = Math.Round(eAng)
    Else
      sHookAng = 90
      eHookAng = 90
    End If
  End Sub

  ''' <summary>
  ''' ConstructGraphy's result must be a UnionBlock for this cast to succeed.
  ''' </summary>
  Private Shared Function IsClockwise(objs() As GraphicsBlock) As Boolean
    Dim Union As UnionBlock = CType(ConstructGraphy(objs), UnionBlock)
    Return IsClockwise(Union)
  End Function

  ''' <summary>
  ''' Tests the winding by filling the union's path and probing one point. Elements 1 and 2 of
  ''' Union.data are compared to find their shared corner ptMid and the far ends ptBeg and ptEnd;
  ''' the final branch takes pt12 as the corner when no other pair matches. The probe lies 5 units
  ''' from the corner, at the ptBeg–ptMid angle turned by half of what GetTowLinesAngle reports, and
  ''' the result is True when it falls inside the fill.
  ''' </summary>
  Private Shared Function IsClockwise(Union As UnionBlock) As Boolean
    Dim g As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
    LayerObjectClass.UnionTransPath(Union, g)

    Dim pt11 As PointDouble = New PointDouble
    Dim pt12 As PointDouble = New PointDouble
    DirectCast(Union.data(1), GraphicsBlock).GetBegEndPoint(pt11, pt12)
    Dim pt21 As PointDouble = New PointDouble
    Dim pt22 As PointDouble = New PointDouble
    DirectCast(Union.data(2), GraphicsBlock).GetBegEndPoint(pt21, pt22)
    Dim ptBeg As PointDouble = New PointDouble
    Dim ptMid As PointDouble = New PointDouble
    Dim ptEnd As PointDouble = New PointDouble
    If IsSamePoint(pt11, pt21) Then
      ptBeg = pt12
      ptMid = pt11
      ptEnd = pt22
    ElseIf IsSamePoint(pt11, pt22) Then
      ptBeg = pt12
      ptMid = pt11
      ptEnd = pt21
    ElseIf IsSamePoint(pt12, pt21) Then
      ptBeg = pt11
      ptMid = pt12
      ptEnd = pt22
    Else
      ptBeg = pt11
      ptMid = pt12
      ptEnd = pt21
    End If

    Dim lessFlag As Boolean = False
    Dim angle As Double = 0
    Dim pt As PointDouble = New PointDouble
    If lessFlag Then
      Dim midAng As Double = ComponentMath.GetLineAngle(ptEnd, ptMid)
      angle = ComponentMath.GetTowLinesAngle(ptEnd, ptBeg, ptMid)
      midAng = midAng + angle / 2
      pt = ComponentMath.GetExtendPt(ptMid, midAng, 5)
    Else
      Dim midAng As Double = ComponentMath.GetLineAngle(ptBeg, ptMid)
      angle = ComponentMath.GetTowLinesAngle(ptBeg, ptEnd, ptMid)
      midAng = midAng + angle / 2
      pt = ComponentMath.GetExtendPt(ptMid, midAng, 5)
    End If

    ' GraphicsPath.IsVisible tests the point against the path's interior under its fill mode,
    ' which is Alternate by default.
    If g.IsVisible(CSng(pt.X), CSng(pt.Y)) Then Return True
    Return False

  End Function

  ''' <summary>
  ''' Rounds, then adds 360 once to a negative value and takes Mod 360 above 360. So −90 becomes
  ''' 270, 450 becomes 90, 360 stays 360, and −400 becomes −40, still negative.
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

#Region "Revit钢筋转为2d钢筋图"

  ''' <summary>
  ''' Projects Revit curves into 2D millimetre blocks in a frame built from the curves themselves. A
  ''' single curve is laid out on a fixed baseline by Transform3DSingleCurveTo2DLineOrArc. Several
  ''' curves need a plane normal and a main axis from GetRelativeCoordinate; without them the result
  ''' is Nothing.
  ''' </summary>
  Public Shared Function Transform3DTo2DGraphy(listCurve As List(Of Curve)) As GraphicsBlock()
    ''Revit钢筋转为2d钢筋图

    Dim objs() As GraphicsBlock = Nothing
    If listCurve Is Nothing OrElse listCurve.Count = 0 Then Return Nothing

    If listCurve.Count = 1 Then
      Transform3DSingleCurveTo2DLineOrArc(listCurve, objs)
      Return objs
    End If

    Dim closeCurveArr As CurveArray = New CurveArray
    For i As Integer = 0 To listCurve.Count - 1
      closeCurveArr.Append(listCurve(i))
    Next

    Dim axisX_3D As Line = Nothing
    Dim axisY_3D As Line = Nothing
    Dim originPt As XYZ = Nothing
    Dim vectorX As XYZ = Nothing
    Dim vectorY As XYZ = Nothing
    Dim xyzRef As String = "X"

    ' xyzRef starts as "X" and is overwritten according to the frame normal's dominant component.
    If Not GetRelativeCoordinate(closeCurveArr, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef) Then Return Nothing

    Dim lineObjs() As PolyLineBlock = Nothing
    Dim arcObjs() As ArcBlock = Nothing
    Transform3DTo2DAcrLine(closeCurveArr, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef, objs)
    Return objs

  End Function

  ''' <summary>
  ''' Converts each curve, in order, into one block: arcs and Hermite splines become arc blocks,
  ''' lines become line blocks, and other curve types are skipped. Blocks are appended to objs, so
  ''' an array passed in is extended.
  ''' </summary>
  Public Shared Sub Transform3DTo2DAcrLine(closeCurveArr As CurveArray, axisX_3D As Line, axisY_3D As Line, originPt As XYZ, vectorX As XYZ, vectorY As XYZ, xyzRef As String, ByRef objs() As GraphicsBlock)
    If closeCurveArr Is Nothing OrElse closeCurveArr.Size = 0 Then Return
    Dim listObjs As List(Of GraphicsBlock) = New List(Of GraphicsBlock)
    For i As Integer = 0 To closeCurveArr.Size - 1
      Dim curve As Curve = closeCurveArr(i)
      If curve Is Nothing Then Continue For
      ' A Hermite spline is replaced by the arc through its two ends and its normalised-parameter
      ' midpoint, Evaluate(0.5, True).
      If TypeOf curve Is HermiteSpline Then
        Dim hc As HermiteSpline = curve
        curve = Arc.Create(hc.GetEndPoint(0), hc.GetEndPoint(1), hc.Evaluate(0.5, True))
      End If
      If TypeOf curve Is Arc OrElse TypeOf curve Is HermiteSpline Then
        Dim curarc As Arc = Nothing
        If TypeOf curve Is Arc Then
          curarc = curve
        ElseIf TypeOf curve Is HermiteSpline Then
          Dim hc As HermiteSpline = curve
          curarc = Arc.Create(hc.GetEndPoint(0), hc.GetEndPoint(1), hc.Evaluate(0.5, True))
        End If
        Dim oCenPt As XYZ = curarc.Center
        ' Revit's internal length unit is the foot, and 304.8 converts it to millimetres, e.g. 0.5
        ' ft becomes 152.4 mm.
        Dim radius As Double = curarc.Radius * 304.8
        ''这段代码是根据curArc.Center 对称获得圆弧两个端点，逆向思维
        Dim pCenterPt As PointDouble = TransformGraphy.ConstructPointByXYZ(oCenPt, DirectCast(axisX_3D, Line), DirectCast(axisY_3D, Line), originPt, vectorX, vectorY, xyzRef)
        Dim vect3 As XYZ = vectorX.CrossProduct(vectorY)  ''向量叉乘
        Dim p1 As XYZ = Nothing
        Dim p2 As XYZ = Nothing

        ' Endpoints are ordered so the arc turns the same way as the frame. If the arc normal and
        ' vectorX × vectorY have the same sign on the component named by xyzRef, the curve's own
        ' order is kept; otherwise it is reversed.
        If xyzRef = "Z" Then
          If curarc.Normal.Z * vect3.Z > 0 Then
            p1 = curve.GetEndPoint(0)
            p2 = curve.GetEndPoint(1)
          Else
            p1 = curve.GetEndPoint(1)
            p2 = curve.GetEndPoint(0)
          End If
        ElseIf xyzRef = "Y" Then
          If curarc.Normal.Y * vect3.Y > 0 Then
            p1 = curve.GetEndPoint(0)
            p2 = curve.GetEndPoint(1)
          Else
            p1 = curve.GetEndPoint(1)
            p2 = curve.GetEndPoint(0)
          End If
        ElseIf xyzRef = "X" Then
          If curarc.Normal.X * vect3.X > 0 Then
            p1 = curve.GetEndPoint(0)
            p2 = curve.GetEndPoint(1)
          Else
            p1 = curve.GetEndPoint(1)
            p2 = curve.GetEndPoint(0)
          End If
        End If
        Dim pt1 As PointDouble = TransformGraphy.ConstructPointByXYZ(p1, DirectCast(axisX_3D, Line), DirectCast(axisY_3D, Line), originPt, vectorX, vectorY, xyzRef)
        Dim pt2 As PointDouble = TransformGraphy.ConstructPointByXYZ(p2, DirectCast(axisX_3D, Line), DirectCast(axisY_3D, Line), originPt, vectorX, vectorY, xyzRef)
        ' Each angle is what GetLineAngle returns for an endpoint against the projected centre.
        Dim startAngle As Double = GraphicsMathLib.ComponentMath.GetLineAngle(pt1, pCenterPt)
        Dim EndAngle As Double = GraphicsMathLib.ComponentMath.GetLineAngle(pt2, pCenterPt)
        If objs Is Nothing Then
          ReDim objs(0)
        Else
          ReDim Preserve objs(objs.Length)
        End If
        objs(objs.Length - 1) = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(pCenterPt, radius, startAngle, EndAngle)

      ElseIf TypeOf curve Is Line Then
        Dim p1 As XYZ = curve.GetEndPoint(0)
        Dim p2 As XYZ = curve.GetEndPoint(1)

        Dim pt1 As PointDouble = TransformGraphy.ConstructPointByXYZ(p1, DirectCast(axisX_3D, Line), DirectCast(axisY_3D, Line), originPt, vectorX, vectorY, xyzRef)
        Dim pt2 As PointDouble = TransformGraphy.ConstructPointByXYZ(p2, DirectCast(axisX_3D, Line), DirectCast(axisY_3D, Line), originPt, vectorX, vectorY, xyzRef)
        ' An endpoint that IsPtDblNothing reports as empty is replaced by (1e-8, 1e-8) before the
        ' line block is built.
        If GraphicsMathLib.ComponentMath.IsPtDblNothing(pt1) Then
          pt1 = New PointDouble(1E-08, 1E-08)
        End If

        If GraphicsMathLib.ComponentMath.IsPtDblNothing(pt2) Then
          pt2 = New PointDouble(1E-08, 1E-08)
        End If
        If objs Is Nothing Then
          ReDim objs(0)
        Else
          ReDim Preserve objs(objs.Length)
        End If
        objs(objs.Length - 1) = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt1, pt2)

      End If
    Next
  End Sub

  ''' <summary>
  ''' Builds the projection frame. The normal comes from the first two non-parallel chords, the X
  ''' axis runs along the main straight direction, and the Y axis is X rotated 90° about the normal
  ''' at the axis start. Returns False when no normal or axis exists. xyzRef becomes "Z" when the
  ''' frame normal's Z reaches Precision, else "Y" when its Y does, else "X".
  ''' </summary>
  Private Shared Function GetRelativeCoordinate(closeCurveArr As CurveArray, ByRef axisX_3D As Line, ByRef axisY_3D As Line, ByRef originPt As XYZ, ByRef vectorX As XYZ, ByRef vectorY As XYZ, ByRef xyzRef As String) As Boolean
    ''构建一个局侧面局部坐标系，转为acad坐标系 x轴，y轴。
    If closeCurveArr Is Nothing OrElse closeCurveArr.Size = 0 Then Return False
    Dim curDirection As XYZ = GetCloseCurveArrayNormal(closeCurveArr)
    ' A zero normal means every chord was parallel or antiparallel to the first, so no plane can
    ' be defined.
    If curDirection.IsAlmostEqualTo(New XYZ()) Then Return False
    Dim axisCurveV As Curve = GetAxisCurveV(closeCurveArr)
    If axisCurveV Is Nothing Then Return False
    Dim originPointV As XYZ = axisCurveV.GetEndPoint(0)
    Dim endPointV As XYZ = axisCurveV.GetEndPoint(1)
    axisX_3D = Line.CreateBound(originPointV, endPointV)
    vectorX = (endPointV - originPointV).Normalize
    ' Rotating about a point keeps that point fixed, so axisY_3D normally starts at originPointV
    ' and vectorY runs from its start to its end; the other branch covers swapped end points.
    Dim roateTrans As Transform = Transform.CreateRotationAtPoint(curDirection, Math.PI / 2, originPointV)
    axisY_3D = axisX_3D.CreateTransformed(roateTrans)
    Dim originPointH As XYZ = axisY_3D.GetEndPoint(0)
    Dim endPointH As XYZ = axisY_3D.GetEndPoint(1)
    If originPointV.DistanceTo(originPointH) < 0.0001 Then
      vectorY = (endPointH - originPointH).Normalize
    Else
      vectorY = (originPointH - endPointH).Normalize
    End If
    originPt = originPointV
    Dim normalV As XYZ = vectorX.CrossProduct(vectorY)
    If Math.Abs(normalV.Z) < Precision Then
      If Math.Abs(normalV.Y) < Precision Then
        xyzRef = "X"
      Else
        xyzRef = "Y"
      End If
    Else
      xyzRef = "Z"
    End If
    Return True
  End Function

  ''' <summary>
  ''' Returns the unit cross product of the first chord with the first later chord that is more than
  ''' 0.001 rad from parallel and antiparallel. Chords are end-to-end vectors, even for arcs.
  ''' All-parallel input gives XYZ.Zero.
  ''' </summary>
  Private Shared Function GetCloseCurveArrayNormal(closeCurveArr As CurveArray) As XYZ
    Dim result As XYZ = XYZ.Zero
    Dim dirV As XYZ = closeCurveArr(0).GetEndPoint(1).Subtract(closeCurveArr(0).GetEndPoint(0))
    For i As Integer = 1 To closeCurveArr.Size - 1
      Dim dirH As XYZ = closeCurveArr(i).GetEndPoint(1).Subtract(closeCurveArr(i).GetEndPoint(0))
      If Math.Abs(dirV.AngleTo(dirH)) < 0.001 OrElse Math.Abs(dirV.AngleTo(dirH) - Math.PI) < 0.001 Then
        Continue For
      End If
      result = dirV.CrossProduct(dirH).Normalize
      Exit For
    Next
    Return result
  End Function

  ''' <summary>
  ''' Groups the straight curves by direction, counting opposite directions as the same, and sums
  ''' each group's length. Returns the first line seen in the longest group, or the first curve when
  ''' there are no lines. Example: two 1 ft legs plus a 1.5 ft base give the legs' group 2 ft, so
  ''' the first leg becomes the X axis.
  ''' </summary>
  Private Shared Function GetAxisCurveV(closeCurveArr As CurveArray) As Curve
    Dim result As Curve
    Dim axisCurveV As Curve = Nothing
    Dim dicDirLen As Dictionary(Of Line, Double) = New Dictionary(Of Line, Double)
    Dim maxKv As KeyValuePair(Of Line, Double)
    For Each curve As Curve In closeCurveArr
      If TypeOf (curve) Is Line Then
        Dim dirV As Line = curve
        Dim kv As KeyValuePair(Of Line, Double) = dicDirLen.FirstOrDefault(Function(kv2) dirV.Direction.IsAlmostEqualTo(kv2.Key.Direction) OrElse kv2.Key.Direction.IsAlmostEqualTo(-dirV.Direction))
        If kv.Key Is Nothing Then
          dicDirLen.Add(dirV, dirV.Length)
        Else
          dicDirLen(kv.Key) += dirV.Length
        End If
      End If
    Next
    ' With no groups, FirstOrDefault returns a default pair whose Key is Nothing.
    maxKv = dicDirLen.OrderByDescending(Function(kv) kv.Value).FirstOrDefault
    If maxKv.Key IsNot Nothing Then
      axisCurveV = maxKv.Key
    End If

    If axisCurveV Is Nothing Then axisCurveV = closeCurveArr(0)

    result = axisCurveV
    Return result
  End Function

  ''' <summary>
  ''' Returns the longest non-arc curve, or the first curve when every curve is an arc.
  ''' </summary>
  Private Shared Function GetLongAxisCurve(closeCurveArr As CurveArray) As Curve
    Dim longAxisCurve As Curve = Nothing  '获取最长直线
    Dim length As Double = 0
    For Each curve As Curve In closeCurveArr
      If TypeOf (curve) Is Arc Then Continue For
      If curve.Length > length Then
        longAxisCurve = curve
        length = curve.Length
      End If
    Next
    If longAxisCurve Is Nothing Then longAxisCurve = closeCurveArr(0)
    Return longAxisCurve
  End Function

  ''' <summary>
  ''' Same projection, but the frame and the conversion are delegated to TransformGraphy, and a
  ''' single block is returned. A lone curve must be a type that Transform3DSingleCurveTo2DLineOrArc
  ''' handles, because objs(0) is read directly.
  ''' </summary>
  Public Shared Sub Transform3DTo2DGraphy(listCurve As List(Of Curve), ByRef graphObj As GraphicsBlock)
    ''Revit钢筋转为2d钢筋图
    If listCurve Is Nothing OrElse listCurve.Count = 0 Then Return
    If listCurve.Count = 1 Then
      Dim objs() As GraphicsBlock = Nothing
      Transform3DSingleCurveTo2DLineOrArc(listCurve, objs)
      graphObj = objs(0)
      Return
    End If
    Dim closeCurveArr As CurveArray = New CurveArray
    For i As Integer = 0 To listCurve.Count - 1
      closeCurveArr.Append(listCurve(i))
    Next
    Dim axisX_3D As Line = Nothing
    Dim axisY_3D As Line = Nothing
    Dim originPt As XYZ = Nothing
    Dim vectorX As XYZ = Nothing
    Dim vectorY As XYZ = Nothing
    Dim xyzRef As String = "X"
    TransformGraphy.GetRelativeCoordinate(closeCurveArr, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
    graphObj = TransformGraphy.Transform3DTo2DGraphy(closeCurveArr, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
  End Sub

  ''' <summary>
  ''' Differs from Transform3DTo2DGraphy only in taking its frame from
  ''' TransformGraphy.GetRelativeCoordinateDefineXAxis.
  ''' </summary>
  Public Shared Sub Transform3DTo2DGraphyDefineXAxis(listCurve As List(Of Curve), ByRef graphObj As GraphicsBlock)
    ''Revit钢筋转为2d钢筋图
    If listCurve Is Nothing OrElse listCurve.Count = 0 Then Return
    If listCurve.Count = 1 Then
      Dim objs() As GraphicsBlock = Nothing
      Transform3DSingleCurveTo2DLineOrArc(listCurve, objs)
      graphObj = objs(0)
      Return
    End If
    Dim closeCurveArr As CurveArray = New CurveArray
    For i As Integer = 0 To listCurve.Count - 1
      closeCurveArr.Append(listCurve(i))
    Next
    Dim axisX_3D As Line = Nothing
    Dim axisY_3D As Line = Nothing
    Dim originPt As XYZ = Nothing
    Dim vectorX As XYZ = Nothing
    Dim vectorY As XYZ = Nothing
    Dim xyzRef As String = "X"
    TransformGraphy.GetRelativeCoordinateDefineXAxis(closeCurveArr, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
    graphObj = TransformGraphy.Transform3DTo2DGraphy(closeCurveArr, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
  End Sub

  ''' <summary>
  ''' True when the normal points along ±Z within 0.001, judged by Z being ±1 or by X and Y both
  ''' being near zero.
  ''' </summary>
  Public Shared Function IsTopView(normal As XYZ) As Boolean
    ''是平行于面的面
    If normal Is Nothing Then Return False
    If Math.Abs(normal.Z - 1) < 0.001 Then Return True
    If Math.Abs(normal.Z + 1) < 0.001 Then Return True
    If Math.Abs(normal.X) < 0.001 AndAlso Math.Abs(normal.Y) < 0.001 Then Return True
    Return False
  End Function

  ''' <summary>
  ''' Lays out a single curve at a fixed position in millimetres. A line runs from (100, 0) along +X
  ''' at its true length, e.g. a 2 ft line becomes (100, 0)–(709.6, 0). An arc, or an arc derived
  ''' from a spline, is centred at (100, 100) with angles from TransformGraphy.TransAngle.
  ''' Unsupported types leave objs unchanged.
  ''' </summary>
  Public Shared Sub Transform3DSingleCurveTo2DLineOrArc(listCurve As List(Of Curve), ByRef objs() As GraphicsBlock)
    Dim graphyObj As GraphicsBlock = Nothing
    If listCurve IsNot Nothing AndAlso listCurve.Count = 1 Then
      Dim c As Curve = listCurve(0)
      If TypeOf (c) Is Line Then
        Dim length As Double = c.Length * 304.8
        Dim pt1 As PointDouble = New PointDouble(100, 0)
        Dim pt2 As PointDouble = New PointDouble(100 + length, 0)
        graphyObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt1, pt2)
      ElseIf TypeOf (c) Is Arc Then
        Dim ar As Arc = CType(c, Arc)
        Dim pt1 As PointDouble = New PointDouble(100, 100)
        Dim radius As Double = GraphicsMathLib.Unit.CovertToMilliMeters(ar.Radius)
        Dim begAng As Double = 0
        Dim EndAng As Double = 0
        TransformGraphy.TransAngle(ar, begAng, EndAng)
        graphyObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(pt1, radius, begAng, EndAng)
      ElseIf TypeOf (c) Is HermiteSpline Then
        Dim hc As HermiteSpline = CType(c, HermiteSpline)
        Dim pt1 As PointDouble = TransformGraphy.XYToPointDouble(hc.GetEndPoint(0))
        Dim pt2 As PointDouble = TransformGraphy.XYToPointDouble(hc.GetEndPoint(1))
        Dim beg As XYZ = hc.GetEndPoint(0)
        Dim mid As XYZ = hc.Evaluate(0.5, True)
        Dim ed As XYZ = hc.GetEndPoint(1)
        Dim ar As Arc = Arc.Create(beg, ed, mid)
        Dim pt11 As PointDouble = New PointDouble(100, 100)
        Dim radius As Double = GraphicsMathLib.Unit.CovertToMilliMeters(ar.Radius)
        Dim begAng As Double = 0
        Dim EndAng As Double = 0
        TransformGraphy.TransAngle(ar, begAng, EndAng)
        graphyObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(pt11, radius, begAng, EndAng)
      End If
    End If
    If graphyObj Is Nothing Then Return
    If objs Is Nothing Then
      ReDim objs(0)
    Else
      ReDim Preserve objs(objs.Length)
    End If
    objs(objs.Length - 1) = graphyObj
    Return
  End Sub

  ''' <summary>
  ''' Plan projection: drops Z, converts X and Y to millimetres, and appends one block per supported
  ''' curve. Arcs keep their real centres, but arcs derived from splines are centred at (100, 100).
  ''' </summary>
  Public Shared Sub Transform3DTo2DGraphyByTopView(listCurve As List(Of Curve), ByRef objs() As GraphicsBlock)
    ''Revit钢筋转为2d钢筋图
    If listCurve Is Nothing OrElse listCurve.Count = 0 Then Return

    For Each c As Curve In listCurve
      Dim graphyObj As GraphicsBlock = Nothing
      If TypeOf (c) Is Line Then
        Dim line As Line = CType(c, Line)
        Dim pt1 As PointDouble = New PointDouble(Unit.CovertToMilliMeters(line.GetEndPoint(0).X), Unit.CovertToMilliMeters(line.GetEndPoint(0).Y))
        Dim pt2 As PointDouble = New PointDouble(Unit.CovertToMilliMeters(line.GetEndPoint(1).X), Unit.CovertToMilliMeters(line.GetEndPoint(1).Y))
        graphyObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt1, pt2)
      ElseIf TypeOf (c) Is Arc Then
        Dim arc As Arc = CType(c, Arc)
        Dim pt As PointDouble = New PointDouble(Unit.CovertToMilliMeters(arc.Center.X), Unit.CovertToMilliMeters(arc.Center.Y))
        ComponentMath.ConstructPointdouble(pt)
        Dim radius As Double = GraphicsMathLib.Unit.CovertToMilliMeters(arc.Radius)
        Dim begAng As Double = 0
        Dim EndAng As Double = 0
        TransformGraphy.TransAngle(arc, begAng, EndAng)
        graphyObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(pt, radius, begAng, EndAng)
      ElseIf TypeOf (c) Is HermiteSpline Then
        Dim hc As HermiteSpline = CType(c, HermiteSpline)
        Dim pt1 As PointDouble = TransformGraphy.XYToPointDouble(hc.GetEndPoint(0))
        Dim pt2 As PointDouble = TransformGraphy.XYToPointDouble(hc.GetEndPoint(1))
        Dim beg As XYZ = hc.GetEndPoint(0)
        Dim mid As XYZ = hc.Evaluate(0.5, True)
        Dim ed As XYZ = hc.GetEndPoint(1)
        Dim ar As Arc = Arc.Create(beg, ed, mid)
        Dim pt11 As PointDouble = New PointDouble(100, 100)
        Dim radius As Double = GraphicsMathLib.Unit.CovertToMilliMeters(ar.Radius)
        Dim begAng As Double = 0
        Dim EndAng As Double = 0
        TransformGraphy.TransAngle(ar, begAng, EndAng)
        graphyObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(pt11, radius, begAng, EndAng)
      End If
      If graphyObj Is Nothing Then Continue For
      If objs Is Nothing Then
        ReDim objs(0)
      Else
        ReDim Preserve objs(objs.Length)
      End If
      objs(objs.Length - 1) = graphyObj
    Next

  End Sub

  ''' <summary>
  ''' Single-curve form of the plan projection; obj is Nothing for unsupported curve types.
  ''' </summary>
  Public Shared Sub Transform3DTo2DGraphyByTopView(c As Curve, ByRef obj As GraphicsBlock)
    ''Revit板钢筋转为2d钢筋图
    obj = Nothing

    If TypeOf (c) Is Line Then
      Dim line As Line = CType(c, Line)
      Dim pt1 As PointDouble = New PointDouble(Unit.CovertToMilliMeters(line.GetEndPoint(0).X), Unit.CovertToMilliMeters(line.GetEndPoint(0).Y))
      Dim pt2 As PointDouble = New PointDouble(Unit.CovertToMilliMeters(line.GetEndPoint(1).X), Unit.CovertToMilliMeters(line.GetEndPoint(1).Y))
      obj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt1, pt2)
    ElseIf TypeOf (c) Is Arc Then
      Dim arc As Arc = CType(c, Arc)
      Dim pt As PointDouble = New PointDouble(Unit.CovertToMilliMeters(arc.Center.X), Unit.CovertToMilliMeters(arc.Center.Y))
      ComponentMath.ConstructPointdouble(pt)
      Dim radius As Double = GraphicsMathLib.Unit.CovertToMilliMeters(arc.Radius)
      Dim begAng As Double = 0
      Dim EndAng As Double = 0
      TransformGraphy.TransAngle(arc, begAng, EndAng)
      obj = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(pt, radius, begAng, EndAng)
    ElseIf TypeOf (c) Is HermiteSpline Then
      Dim hc As HermiteSpline = CType(c, HermiteSpline)
      Dim pt1 As PointDouble = TransformGraphy.XYToPointDouble(hc.GetEndPoint(0))
      Dim pt2 As PointDouble = TransformGraphy.XYToPointDouble(hc.GetEndPoint(1))
      Dim beg As XYZ = hc.GetEndPoint(0)
      Dim mid As XYZ = hc.Evaluate(0.5, True)
      Dim ed As XYZ = hc.GetEndPoint(1)
      Dim ar As Arc = Arc.Create(beg, ed, mid)
      Dim pt11 As PointDouble = New PointDouble(100, 100)
      Dim radius As Double = GraphicsMathLib.Unit.CovertToMilliMeters(ar.Radius)
      Dim begAng As Double = 0
      Dim EndAng As Double = 0
      TransformGraphy.TransAngle(ar, begAng, EndAng)
      obj = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(pt11, radius, begAng, EndAng)
    End If
  End Sub

  ''' <summary>
  ''' Projects curves onto the plane with normal faceNormal. The X axis is the first curve whose
  ''' ends differ in X or Y, and Y is that axis rotated 90° about faceNormal. yRef is the axis
  ''' start's Z; xRef is its X, or its Y when the axis runs at constant X, and ConstructPointByXYZ
  ''' uses both to sign coordinates. Returns with objs unchanged when every curve is vertical.
  ''' </summary>
  Public Shared Sub Transform3DTo2DGraphyByTopView(listCurve As List(Of Curve), faceNormal As XYZ, ByRef objs() As GraphicsBlock)
    ''按面法向把钢筋转为2d钢筋图
    Dim tolerance As Double = 0.001
    Dim axisCurve As Curve = Nothing
    For Each c As Curve In listCurve
      If Not (Math.Abs(c.GetEndPoint(0).X - c.GetEndPoint(1).X) < tolerance) OrElse Not (Math.Abs(c.GetEndPoint(0).Y - c.GetEndPoint(1).Y) < tolerance) Then
        axisCurve = c
        Exit For
      End If
    Next
    If axisCurve Is Nothing Then Return

    Dim axisX_3D As Line = Line.CreateBound(axisCurve.GetEndPoint(0), axisCurve.GetEndPoint(1))
    Dim roateTrans As Transform = Transform.CreateRotationAtPoint(faceNormal, Math.PI / 2, axisCurve.GetEndPoint(0))
    Dim axisY_3D As Line = axisX_3D.CreateTransformed(roateTrans)
    Dim yRef As Double = axisCurve.GetEndPoint(0).Z
    Dim xRef As Double = axisCurve.GetEndPoint(0).X
    Dim xyzRef As String = "X"
    If Math.Abs(axisCurve.GetEndPoint(0).X - axisCurve.GetEndPoint(1).X) < tolerance AndAlso Math.Abs(axisCurve.GetEndPoint(0).Y - axisCurve.GetEndPoint(1).Y) < tolerance Then
      xRef = axisCurve.GetEndPoint(0).Z
      xyzRef = "Z"
    ElseIf Math.Abs(axisCurve.GetEndPoint(0).X - axisCurve.GetEndPoint(1).X) < tolerance Then
      xRef = axisCurve.GetEndPoint(0).Y
      xyzRef = "Y"
    End If

    Dim p1 As XYZ = Nothing
    Dim p2 As XYZ = Nothing
    Dim pt1 As PointDouble = New PointDouble
    Dim pt2 As PointDouble = New PointDouble

    For Each curve As Curve In listCurve
      If curve Is Nothing Then Continue For
      Dim graphyObj As GraphicsBlock = Nothing
      If TypeOf curve Is Arc Then
        Dim ar As Arc = CType(curve, Arc)
        Dim radius As Double = ar.Radius * 304.8
        Dim centerPt As PointDouble = ConstructPointByXYZ(ar.Center, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
        ' The three normal checks run in turn, and a later component above tolerance overrides an
        ' earlier choice. The Y test keeps the curve's order for a negative component, the
        ' opposite of the X and Z tests.
        If Math.Abs(ar.Normal.X) > tolerance Then
          If ar.Normal.X > 0 Then
            p1 = curve.GetEndPoint(0)
            p2 = curve.GetEndPoint(1)
          Else
            p1 = curve.GetEndPoint(1)
            p2 = curve.GetEndPoint(0)
          End If
        End If
        If Math.Abs(ar.Normal.Y) > tolerance Then
          If ar.Normal.Y < 0 Then
            p1 = curve.GetEndPoint(0)
            p2 = curve.GetEndPoint(1)
          Else
            p1 = curve.GetEndPoint(1)
            p2 = curve.GetEndPoint(0)
          End If
        End If
        If Math.Abs(ar.Normal.Z) > tolerance Then
          If ar.Normal.Z > 0 Then
            p1 = curve.GetEndPoint(0)
            p2 = curve.GetEndPoint(1)
          Else
            p1 = curve.GetEndPoint(1)
            p2 = curve.GetEndPoint(0)
          End If
        End If
        pt1 = ConstructPointByXYZ(p1, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
        pt2 = ConstructPointByXYZ(p2, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
        Dim startAngle As Double = ComponentMath.GetLineAngle(pt1, centerPt, 0.01)
        Dim endAngle As Double = ComponentMath.GetLineAngle(pt2, centerPt, 0.01)
        graphyObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(centerPt, radius, startAngle, endAngle)
      Else
        p1 = curve.GetEndPoint(0)
        p2 = curve.GetEndPoint(1)
        pt1 = ConstructPointByXYZ(p1, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
        pt2 = ConstructPointByXYZ(p2, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
        ' Points within 1e-6 of the origin are replaced by (1e-6, 1e-6) before the line block is
        ' built.
        If IsPtDblNothing(pt1) Then pt1 = New PointDouble(Math.Pow(10, -6), Math.Pow(10, -6))
        If IsPtDblNothing(pt2) Then pt2 = New PointDouble(Math.Pow(10, -6), Math.Pow(10, -6))
        graphyObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt1, pt2)
      End If
      If graphyObj Is Nothing Then Continue For
      If objs Is Nothing Then
        ReDim objs(0)
      Else
        ReDim Preserve objs(objs.Length)
      End If
      objs(objs.Length - 1) = graphyObj
    Next
  End Sub

  ''' <summary>
  ''' Projection distances are unsigned, so each sign is restored by comparing the point with yRef
  ''' and xRef, or, when both axes are level, by the side of each axis. Example: with a horizontal X
  ''' axis, a point 2 ft above it and 1 ft short of xRef in X gives (-304.8, 609.6).
  ''' </summary>
  Private Shared Function ConstructPointByXYZ(sourcePt As XYZ, axisX_3D As Line, axisY_3D As Line, yRef As Double, xRef As Double, xyzRef As String) As PointDouble
    Dim result As PointDouble = New PointDouble(0, 0)
    ' MakeUnbound changes the callers' axis lines in place, so projection is onto infinite lines
    ' and the lines stay unbound afterwards.
    axisX_3D.MakeUnbound()
    axisY_3D.MakeUnbound()
    Dim x As Double = 0
    Dim y As Double = 0
    Dim tolerance As Double = 0.001
    Dim projResult As IntersectionResult = axisX_3D.Project(sourcePt)
    If projResult Is Nothing Then Return result
    Dim projPt As XYZ = projResult.XYZPoint
    If projPt Is Nothing Then Return result
    ' The distance to the X axis is the Y magnitude in millimetres, and offsetY keeps its
    ' direction for the case where both axes are level.
    y = projPt.DistanceTo(sourcePt) * 304.8
    Dim offsetY As XYZ = sourcePt - projPt
    projResult = axisY_3D.Project(sourcePt)
    If projResult Is Nothing Then Return result
    projPt = projResult.XYZPoint
    If projPt Is Nothing Then Return result
    x = projPt.DistanceTo(sourcePt) * 304.8
    ' When both axes are level, the signs come from the side of each axis, measured along the other
    ' axis direction.
    If Math.Abs(axisX_3D.Direction.Z) < tolerance AndAlso Math.Abs(axisY_3D.Direction.Z) < tolerance Then
      If offsetY.DotProduct(axisY_3D.Direction) < -tolerance Then y = -y
      If (sourcePt - projPt).DotProduct(axisX_3D.Direction) < -tolerance Then x = -x
      Return New PointDouble(x, y)
    End If
    ' A point within 0.001 ft of yRef or xRef keeps a positive sign.
    If sourcePt.Z < yRef AndAlso Math.Abs(sourcePt.Z - yRef) > tolerance Then y = -y
    Select Case xyzRef
      Case "X"
        If sourcePt.X < xRef AndAlso Math.Abs(sourcePt.X - xRef) > tolerance Then x = -x
      Case "Y"
        If sourcePt.Y < xRef AndAlso Math.Abs(sourcePt.Y - xRef) > tolerance Then x = -x
      Case "Z"
        If sourcePt.Z < xRef AndAlso Math.Abs(sourcePt.Z - xRef) > tolerance Then x = -x
    End Select
    result = New PointDouble(x, y)
    Return result
  End Function

  ''' <summary>
  ''' Treats a point as empty when both coordinates are within 1e-6 of zero, so a real point at the
  ''' origin also counts as empty.
  ''' </summary>
  Private Shared Function IsPtDblNothing(pt As PointDouble) As Boolean
    Dim minValue As Double = Math.Pow(10, -6)
    If Math.Abs(pt.X) < minValue AndAlso Math.Abs(pt.Y) < minValue Then Return True
    Return False
  End Function

  ''' <summary>
  ''' One drawn piece: a segment from begPt to endPt, or an arc through begPt, centerPt and endPt
  ''' when centerPt was supplied; callers pass the arc midpoint as centerPt. The two-point
  ''' constructor leaves centerPt at its initial value, and callers rely on IsPtDblNothing of that
  ''' value to tell lines from arcs.
  ''' </summary>
  Public Class CoordinatesClass
    Public begPt As PointDouble = New PointDouble
    Public endPt As PointDouble = New PointDouble
    Public centerPt As PointDouble = New PointDouble
    Sub New(begPt As PointDouble, endPt As PointDouble, cpt As PointDouble)
      Me.begPt = begPt
      Me.endPt = endPt
      Me.centerPt = cpt
    End Sub
    Sub New(begPt As PointDouble, endPt As PointDouble)
      Me.begPt = begPt
      Me.endPt = endPt
    End Sub
  End Class

#End Region

#End Region
End Class
