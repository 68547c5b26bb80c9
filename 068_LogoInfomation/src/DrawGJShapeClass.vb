' Turns a Revit rebar into a schematic of its bent shape labelled with segment lengths, either as
' a System.Drawing bitmap or as detail lines and text notes placed in a Revit view. The public
' GetDrawbmp overloads gather curves, per-segment lengths, hook angles and default hook
' orientations, flatten them through TransformRebarTo2D, and hand the first item of the result to
' DrawRebarBmp. GetPsInfo and GetGjPsInfo walk an ordered chain of GraphicsBlock pieces to yield
' corner points, corner angles and segment lengths in millimetres, and IsSameShapeByAnle matches
' corner-angle lists against fixed templates. The DrawXxxAt routines paint fixed layouts scaled
' from bitmap width and height, while the DrawXxx routines build comparable layouts in view
' coordinates scaled by Coef; Revit lengths in feet are multiplied by 304.8 to get millimetres.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CadLib
Imports GraphicsMathLib
Imports ProjectXmlAndImge
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports RevitLib
Imports System.Drawing
Imports Func.DrawBitmapClass
Imports SqlDbOperating
Imports System.Windows.Forms

''' <summary>
''' No fields are declared, so every routine depends only on its arguments, except GetGjPsInfo,
''' which also reads FuncIxreVik.PubModule.doc; Shared and instance members are mixed, and the
''' instance ones still need an object even though they read no instance state.
''' </summary>
Public Class DrawGJShapeClass

    ''' <summary>
    ''' Reads the shape style, segment lengths and hook data from the rebar, flattens its centerline
    ''' curves and lets DrawRebarBmp.DrawCurvesShape1 draw at the given coordinate in the given view
    ''' with the given text type, at a fixed 3200 by 650 extent.
    ''' </summary>
    Public Sub GetDrawbmp(rebar As Autodesk.Revit.DB.Structure.Rebar, coordinate As XYZ, doc As Document, view As Autodesk.Revit.DB.View, imgqz As String, imglengDw As String, lengchange As String, jtcc As String,
                          textType As TextNoteType, Coef As Integer)
        ' These curves are the only geometry passed on; the lengths below are computed from the
        ' rebar itself by GetRebarLength, not measured from these curves.
        Dim curves As List(Of Curve) = RevitLib.RevitVersionClass.GetCenterlineCurves(rebar, False, False, False, MultiplanarOption.IncludeAllMultiplanarCurves, 0) '施工层钢筋中心线
        Dim listPt As List(Of PointDouble) = Nothing
        Dim listLen As List(Of Double) = Nothing
        ' listLen is still Nothing here, so whatever list GetRebarLength hands back through its
        ' last argument is what reaches DrawCurvesShape1; the four string arguments pass straight
        ' through from the caller.
        BasePublicClass.GetRebarLength(rebar, imgqz, imglengDw, lengchange, jtcc, listLen) '钢筋各段的长度
        ' Indexing with (0) assumes the rebar has at least one parameter with this name; with
        ' none, the empty result throws before anything is drawn. The display string, not an
        ' internal value, is what gets passed on as the style.
        Dim RebarShap = rebar.GetParameters("样式")(0).AsValueString '钢筋样式，主要是判断是不是标准，斜弯，不等边斜弯等
        Dim shape As RebarShape = doc.GetElement(RevitLib.RevitVersionClass.RebarShapeId(rebar)) '钢筋形状
        ' The negative integers are cast to BuiltInParameter ids; GetHookAngle receives each
        ' parameter's display string, so the angle is parsed from text and depends on how Revit
        ' formats that value.
        Dim angleStart As Integer = DrawRebarBmp.GetHookAngle(rebar.Parameter(CType(-1017006, BuiltInParameter)).AsValueString) '起点弯钩角度
        Dim angleend As Integer = DrawRebarBmp.GetHookAngle(rebar.Parameter(CType(-1017008, BuiltInParameter)).AsValueString) '末端弯钩角度
        ' Index 0 is the shape's start and 1 its end, matching the two hook angles above; these
        ' come from the RebarShape definition, not from the individual rebar.
        Dim hookOriStart As Autodesk.Revit.DB.Structure.RebarHookOrientation = shape.GetDefaultHookOrientation(0) '起点弯钩朝向
        Dim hookOriend As Autodesk.Revit.DB.Structure.RebarHookOrientation = shape.GetDefaultHookOrientation(1) '末端弯钩朝向

        ' A VB Collection is indexed from 1, so col(1) below is the first item TransformRebarTo2D
        ' returns; an empty collection makes that index throw.
        Dim col As Collection = TransformRebarTo2D(curves, angleStart, angleend, hookOriStart, hookOriend)

        ' Both hook descriptors start as Nothing and are handed to the drawing routine that way.
        Dim strStartBend As HookClass = Nothing
        Dim strEndBend As HookClass = Nothing
        ' 3200 and 650 are fixed extents passed to DrawCurvesShape1 whatever the size of the
        ' rebar.
        DrawRebarBmp.DrawCurvesShape1(RebarShap, coordinate, col(1), view, textType, strStartBend, strEndBend, listLen, 3200, 650) '绘制样式
    End Sub
    ''' <summary>
    ''' 绘制表格钢筋几何图形
    ''' </summary>
    ''' <param name="mLength">图片长度</param>
    ''' <param name="mWidth">图片宽度</param>
    ''' <returns>返回的位图对象</returns>
    ''' <remarks></remarks>
    Public Function GetDrawbmp(rebar As Autodesk.Revit.DB.Structure.Rebar, imgqz As String, imglengDw As String, lengchange As String, jtcc As String, doc As Document, rebarStyle As String, mLength As Integer, mWidth As Integer, Optional ByRef listLen As List(Of Double) = Nothing) As Object
        ' Unlike the Sub overload, geometry comes from BasePublicClass.GetRebarCurve evaluated
        ' against the document's active view rather than from the raw centerline, so the picture
        ' depends on which view is active when this runs.
        Dim listClip = BasePublicClass.GetRebarCurve(rebar, doc, doc.ActiveView)

        ' Any list the caller passes in is discarded; a new one is created and, through the ByRef
        ' argument, the caller receives the freshly computed lengths.
        listLen = New List(Of Double)
        BasePublicClass.GetRebarLength(rebar, imgqz, imglengDw, lengchange, jtcc, listLen) '钢筋各段的长度
        ' If the shape id does not resolve, shape is Nothing and the GetDefaultHookOrientation
        ' calls below throw.
        Dim shape As RebarShape = doc.GetElement(RevitLib.RevitVersionClass.RebarShapeId(rebar)) '钢筋形状
        Dim angleStart As Integer = DrawRebarBmp.GetHookAngle(rebar.Parameter(CType(-1017006, BuiltInParameter)).AsValueString) '起点弯钩角度
        Dim angleend As Integer = DrawRebarBmp.GetHookAngle(rebar.Parameter(CType(-1017008, BuiltInParameter)).AsValueString) '末端弯钩角度
        Dim hookOriStart As Autodesk.Revit.DB.Structure.RebarHookOrientation = shape.GetDefaultHookOrientation(0) '起点弯钩朝向
        Dim hookOriend As Autodesk.Revit.DB.Structure.RebarHookOrientation = shape.GetDefaultHookOrientation(1) '末端弯钩朝向

        ' The clipped curves go through the same 2D transform and hook inputs as in the Sub
        ' overload, so both overloads treat hooks alike.
        Dim col As Collection = TransformRebarTo2D(listClip, angleStart, angleend, hookOriStart, hookOriend)

        ' Hook descriptors are passed as Nothing; the returned Object is whatever DrawCurvesShape
        ' produces for rebarStyle at mLength by mWidth, and its type is not narrowed here.
        Dim strStartBend As HookClass = Nothing
        Dim strEndBend As HookClass = Nothing
        '按照形状类型转换到2维
        Return DrawRebarBmp.DrawCurvesShape(rebarStyle, col(1), strStartBend, strEndBend, listLen, mLength, mWidth)
    End Function
    ''' <summary>
    ''' Draws the straight-bar picture: a 60-pixel horizontal line from one fifth of the width on
    ''' the mid-height row, with the first length above it. For a 200 by 100 bitmap the line runs
    ''' from (40, 50) to (100, 50) and the label sits at (200/2 − 100/3 ≈ 66.7, 25).
    ''' </summary>
    Private Sub DrawZeroObjAt(width As Integer, height As Integer, listLen As List(Of Double), bmp As Bitmap)
        Dim ptStart_x As Double = width / 5 '起点的横坐标
        Dim ptStart_y As Double = height / 2 '起点的纵坐标
        Dim ptStart As PointF
        Dim ptend As PointF
        ptStart.X = ptStart_x
        ptStart.Y = ptStart_y
        ptend.X = ptStart_x + 60
        ptend.Y = ptStart_y
        ' Graphics.FromImage draws straight onto the caller's bitmap, so the result is visible to
        ' the caller without a return value.
        Dim gr As Graphics = Graphics.FromImage(bmp)
        gr.DrawLine(Pens.Black, ptStart, ptend)
        ' With an empty length list the line is still drawn but no label is added.
        If listLen.Count < 1 Then
            Return
        End If
        ' Assigning a Double to an Integer rounds to the nearest whole number with halves going to
        ' the even neighbour, so 1234.5 shows as 1234 and 1235.5 as 1236.
        Dim len As Integer = listLen(0)
        gr.DrawString(len.ToString, New Font("宋体", 10), Brushes.Black, New PointF(width / 2 - height / 3, height / 4))
    End Sub
    ''' <summary>
    ''' Draws an L: a vertical leg at one fifth of the width from a quarter to three quarters of the
    ''' height, joined at its top to a run ending at four fifths of the width. For 200 by 100 the
    ''' points are (40, 25), (40, 75) and (160, 25). The leg is labelled with entries 1 + 2 and the
    ''' top with entry 0, so three lengths are required.
    ''' </summary>
    Private Sub DrawTwoObjAt(width As Integer, height As Integer, listLen As List(Of Double), bmp As Bitmap)
        Dim x_point As Double = width / 5 'X坐标上的
        Dim y_point As Double = height / 4
        Dim ptStart As PointF
        Dim ptcenter As PointF
        Dim ptend As PointF
        ptStart.X = x_point
        ptStart.Y = y_point
        ptcenter.X = x_point
        ptcenter.Y = y_point + height / 2
        ptend.X = width - x_point
        ptend.Y = y_point
        Dim gr As Graphics = Graphics.FromImage(bmp)
        Dim len As Integer = listLen(0)
        Dim len1 As Integer = listLen(1) + listLen(2)
        gr.DrawLine(Pens.Black, ptStart, ptcenter)
        ' len1 is an Integer and is turned into its decimal text implicitly to fit DrawString's
        ' string parameter.
        gr.DrawString(len1, New Font("宋体", 10), Brushes.Black, New PointF(0, ptcenter.Y / 2))
        gr.DrawLine(Pens.Black, ptStart, ptend)
        gr.DrawString(len, New Font("宋体", 10), Brushes.Black, New PointF(width / 2 - height / 3, height / 4))
    End Sub
    ''' <summary>
    ''' Same points as DrawTwoObjAt except the leg's lower end moves out to one tenth of the width,
    ''' giving a slanted leg that ends at (20, 75) for a 200 by 100 bitmap. The labels are swapped:
    ''' entry 0 goes beside the leg and entries 1 + 2 above the top run.
    ''' </summary>
    Private Sub DrawTwoObjAt1(width As Integer, height As Integer, listLen As List(Of Double), bmp As Bitmap)
        Dim x_point As Double = width / 5 'X坐标上的
        Dim y_point As Double = height / 4
        Dim ptStart As PointF
        Dim ptcenter As PointF
        Dim ptend As PointF
        ptStart.X = x_point
        ptStart.Y = y_point
        ptcenter.X = x_point - (x_point / 2)
        ptcenter.Y = y_point + height / 2
        ptend.X = width - x_point
        ptend.Y = y_point
        Dim gr As Graphics = Graphics.FromImage(bmp)
        Dim len As Integer = listLen(0)
        Dim len1 As Integer = listLen(1) + listLen(2)
        gr.DrawLine(Pens.Black, ptStart, ptcenter)
        gr.DrawString(len, New Font("宋体", 10), Brushes.Black, New PointF(0, ptcenter.Y / 2))
        gr.DrawLine(Pens.Black, ptStart, ptend)
        gr.DrawString(len1, New Font("宋体", 10), Brushes.Black, New PointF(width / 2 - height / 3, height / 4))

    End Sub
    ''' <summary>
    ''' Draws a shape open at the bottom: left leg, top run and right leg. For 200 by 100 the
    ''' corners are (40, 75), (40, 25), (160, 25) and (160, 75). Only entries 0, 2 and 4 are shown,
    ''' so five lengths are required and the odd entries are skipped.
    ''' </summary>
    Private Sub DrawThreeObjAt(width As Integer, height As Integer, listLen As List(Of Double), bmp As Bitmap)

        Dim x_point As Double = width / 5 'X坐标上的
        Dim y_point As Double = height / 4
        Dim ptStart As PointF
        Dim ptcenter As PointF
        Dim ptend As PointF
        ptStart.X = x_point
        ptStart.Y = y_point
        ptcenter.X = x_point
        ptcenter.Y = y_point + height / 2
        ptend.X = width - x_point
        ptend.Y = y_point
        Dim pt As PointF
        pt.Y = y_point + height / 2
        pt.X = width - x_point
        Dim gr As Graphics = Graphics.FromImage(bmp)
        ' The value is turned into text and back into an Integer, which parses the decimal text
        ' and rounds it, so 1500.4 becomes 1500.
        Dim len As Integer = listLen(0).ToString
        Dim len1 As Integer = listLen(2).ToString
        Dim len2 As Integer = listLen(4).ToString
        gr.DrawLine(Pens.Black, ptStart, ptcenter)
        gr.DrawString(len, New Font("宋体", 10), Brushes.Black, New PointF(0, ptcenter.Y / 2))
        gr.DrawLine(Pens.Black, ptStart, ptend)
        gr.DrawString(len1, New Font("宋体", 10), Brushes.Black, New PointF(width / 2 - height / 3, height / 4))
        gr.DrawLine(Pens.Black, pt, ptend)
        gr.DrawString(len2, New Font("宋体", 10), Brushes.Black, New PointF(pt.X, pt.Y / 2))
    End Sub
    ''' <summary>
    ''' Draws a cranked bar: top run, downward slant, bottom run and a short upturn. For 200 by 100,
    ''' x_point = 40 and y_point = 25, giving (15, 25), (80, 25), (100, 75), (160, 75) and the tip
    ''' (160, 62.5). Seven lengths are read, paired as 0+1, 2+3 and 4+5, with entry 6 alone.
    ''' </summary>
    Private Sub DrawFourObjAt(width As Integer, height As Integer, listLen As List(Of Double), bmp As Bitmap)
        Dim x_point As Double = width / 5 'X坐标上的
        Dim y_point As Double = height / 4 'Y坐标上的
        Dim Ptstart As PointF
        Dim Ptx0 As PointF
        Dim Ptx1 As PointF
        Dim Ptx2 As PointF
        Dim Ptx3 As PointF
        Ptstart.X = (x_point - y_point)
        Ptstart.Y = y_point
        Ptx0.X = x_point * 2
        Ptx0.Y = y_point
        Ptx1.X = Ptx0.X + (x_point / 2)
        Ptx1.Y = y_point * 3
        Ptx2.X = Ptx1.X + (1.5 * x_point)
        Ptx2.Y = Ptx1.Y
        Ptx3.X = Ptx2.X
        Ptx3.Y = Ptx2.Y - (y_point / 2)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        Dim len As Integer = listLen(0) + listLen(1)
        Dim len1 As Integer = listLen(2) + listLen(3)
        Dim len2 As Integer = listLen(4) + listLen(5)
        Dim len3 As Integer = listLen(6)
        '起点
        gr.DrawLine(Pens.Black, Ptstart, Ptx0)
        ' The first run carries the 2+3 sum and the slant the 0+1 sum, so labels are not assigned
        ' in drawing order.
        gr.DrawString(len1, New Font("宋体", 10), Brushes.Black, New PointF(0, Ptstart.Y))
        gr.DrawLine(Pens.Black, Ptx0, Ptx1)
        gr.DrawString(len, New Font("宋体", 10), Brushes.Black, New PointF(width / 2 - height / 3, height / 3))
        gr.DrawLine(Pens.Black, Ptx2, Ptx1)
        gr.DrawString(len2, New Font("宋体", 10), Brushes.Black, New PointF(Ptx1.X, Ptx1.Y))
        gr.DrawLine(Pens.Black, Ptx2, Ptx3)
        gr.DrawString(len3, New Font("宋体", 10), Brushes.Black, New PointF(Ptx2.X, Ptx2.Y / 2))

    End Sub
    ''' <summary>
    ''' Draws a bracket: top and bottom runs joined on the left, each ending in a short tick angled
    ''' back. For 200 by 100: top (45, 25) to (120, 25) with a tick to (110, 30), left side down to
    ''' (45, 75), bottom to (120, 75) with a tick from (110, 61.7). Tick offsets derive from
    ''' x_point, so they change with width, not height. Entry 4 labels the left side, 2+3 the bottom
    ''' and 0+1 the bottom tick.
    ''' </summary>
    Private Sub DrawFiveobjAt(width As Integer, height As Integer, listLen As List(Of Double), bmp As Bitmap)
        Dim x_point As Double = width / 5 'X坐标上的
        Dim y_point As Double = height / 4 'Y坐标上的
        Dim ptstart As PointF
        Dim ptx1 As PointF
        Dim ptx2 As PointF
        Dim pty3 As PointF
        Dim ptx4 As PointF
        Dim ptx5 As PointF
        Dim ptx6 As PointF
        '前提条件
        ptstart.X = (x_point + 5)
        ptstart.Y = y_point
        ptx1.X = 3 * x_point
        ptx1.Y = y_point
        ptx2.X = ptx1.X - x_point / 4
        ptx2.Y = x_point - (x_point / 4)
        pty3.X = ptstart.X
        pty3.Y = y_point * 3
        ptx4.X = 3 * x_point
        ptx4.Y = pty3.Y
        ptx5.X = ptx4.X - x_point / 4
        ptx5.Y = ptx4.Y - (x_point / 3)
        Dim len As Integer = listLen(0) + listLen(1)
        Dim len1 As Integer = listLen(2) + listLen(3)
        Dim len2 As Integer = listLen(4)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        gr.DrawLine(Pens.Black, ptstart, ptx1)
        gr.DrawLine(Pens.Black, ptx1, ptx2)
        gr.DrawLine(Pens.Black, pty3, ptstart)
        gr.DrawString(len2, New Font("宋体", 10), Brushes.Black, New PointF(0, height / 3))
        gr.DrawLine(Pens.Black, pty3, ptx4)
        gr.DrawString(len1, New Font("宋体", 10), Brushes.Black, New PointF(ptx4.X / 2, ptx4.Y - 2))
        gr.DrawLine(Pens.Black, ptx5, ptx4)
        gr.DrawString(len, New Font("宋体", 10), Brushes.Black, New PointF(ptx5.X + (x_point / 2), ptx5.Y))
    End Sub
    ''' <summary>
    ''' Uses the same point scheme as DrawFiveobjAt2 but with slants spanning y_point rather than
    ''' 1.5·y_point horizontally, and reads nine lengths, so a shorter list throws before anything
    ''' is drawn.
    ''' </summary>
    Private Sub DrawFiveObjAt1(width As Integer, height As Integer, listLen As List(Of Double), bmp As Bitmap)
        Dim x_point As Double = width / 5 'X坐标上的
        Dim y_point As Double = height / 4 'Y坐标上的
        Dim ptstart As PointF
        Dim ptx1 As PointF
        Dim ptx2 As PointF
        Dim ptx3 As PointF
        Dim ptx4 As PointF 'ptx为横向坐标
        Dim ptx5 As PointF
        Dim ptx6 As PointF

        ptstart.X = (x_point - y_point)
        ptstart.Y = y_point
        ptx1.X = x_point + (x_point / 2)
        ptx1.Y = y_point
        ptx2.X = ptx1.X + y_point
        ptx2.Y = ptx1.Y + height / 2
        ptx3.X = ptx2.X + y_point
        ptx3.Y = ptx2.Y
        ptx4.X = ptx3.X + y_point
        ptx4.Y = ptx3.Y - (height / 2)
        ptx5.X = ptx4.X + (x_point / 2) + y_point
        ptx5.Y = ptx4.Y
        Dim len As Integer = (listLen(1) + listLen(0)).ToString
        Dim len1 As Integer = (listLen(2) + listLen(3)).ToString
        Dim len2 As Integer = listLen(4)
        Dim len3 As Integer = (listLen(5) + listLen(6)).ToString
        Dim len4 As Integer = (listLen(7) + listLen(8)).ToString
        Dim gr As Graphics = Graphics.FromImage(bmp)
        gr.DrawLine(Pens.Black, ptstart, ptx1)
    End Sub

    ''' <summary>
    ''' Draws a trough: top-left run, slant down, bottom run, slant up, top-right run. For 300 by
    ''' 100, x_point = 60 and y_point = 25, giving (35, 25), (90, 25), (127.5, 75), (152.5, 75),
    ''' (190, 25) and (245, 25). Nine lengths are read and summed in pairs, except entry 4, which
    ''' labels the bottom.
    ''' </summary>
    Private Sub DrawFiveobjAt2(width As Integer, height As Integer, listLen As List(Of Double), bmp As Bitmap)
        Dim x_point As Double = width / 5 'X坐标上的
        Dim y_point As Double = height / 4 'Y坐标上的
        Dim ptstart As PointF
        Dim ptx1 As PointF
        Dim ptx2 As PointF
        Dim ptx3 As PointF
        Dim ptx4 As PointF 'ptx为横向坐标
        Dim ptx5 As PointF
        Dim ptx6 As PointF

        ptstart.X = (x_point - y_point)
        ptstart.Y = y_point
        ptx1.X = x_point + (x_point / 2)
        ptx1.Y = y_point
        ptx2.X = ptx1.X + y_point + (y_point / 2)
        ptx2.Y = ptx1.Y + height / 2
        ptx3.X = ptx2.X + y_point
        ptx3.Y = ptx2.Y
        ptx4.X = ptx3.X + y_point + (y_point / 2)
        ptx4.Y = ptx3.Y - (height / 2)
        ptx5.X = ptx4.X + (x_point / 2) + y_point
        ptx5.Y = ptx4.Y
        Dim len As Integer = (listLen(1) + listLen(0)).ToString
        Dim len1 As Integer = (listLen(2) + listLen(3)).ToString
        Dim len2 As Integer = listLen(4)
        Dim len3 As Integer = (listLen(5) + listLen(6)).ToString
        Dim len4 As Integer = (listLen(7) + listLen(8)).ToString
        Dim gr As Graphics = Graphics.FromImage(bmp)
        gr.DrawLine(Pens.Black, ptstart, ptx1)
        ' Each label is placed at its segment's midpoint shifted left by x_point, or by half of it
        ' for the bottom run.
        gr.DrawString(len, New Font("宋体", 10), Brushes.Black, New PointF((ptstart.X + ptx1.X) / 2 - x_point, (ptstart.Y + ptx1.Y) / 2))
        gr.DrawLine(Pens.Black, ptx2, ptx1)
        gr.DrawString(len1, New Font("宋体", 10), Brushes.Black, New PointF((ptx2.X + ptx1.X) / 2 - x_point, (ptx2.Y + ptx1.Y) / 2))
        gr.DrawLine(Pens.Black, ptx2, ptx3)
        gr.DrawString(len2, New Font("宋体", 10), Brushes.Black, New PointF((ptx3.X + ptx2.X) / 2 - x_point / 2, (ptx2.Y + ptx3.Y) / 2))
        gr.DrawLine(Pens.Black, ptx3, ptx4)
        gr.DrawString(len3, New Font("宋体", 10), Brushes.Black, New PointF((ptx3.X + ptx4.X) / 2, (ptx3.Y + ptx4.Y) / 2))
        gr.DrawLine(Pens.Black, ptx4, ptx5)
        gr.DrawString(len4, New Font("宋体", 10), Brushes.Black, New PointF((ptx4.X + ptx5.X) / 2, (ptx4.Y + ptx5.Y) / 2))
    End Sub
    ''' <summary>
    ''' Draws a stirrup outline whose two top segments cross: with x = width/5 and y = height/4 it
    ''' goes (4x, y), (x, 2y), (x, 3y), (4x, 3y), (4x, 2y), (x, y). For 200 by 100 that is (160,
    ''' 25), (40, 50), (40, 75), (160, 75), (160, 50), (40, 25). Nine lengths are read.
    ''' </summary>
    Private Sub DrawFiveobjAt3(width As Integer, height As Integer, listLen As List(Of Double), bmp As Bitmap)
        Dim x_point As Double = width / 5 'X坐标上的
        Dim y_point As Double = height / 4 'Y坐标上的
        Dim ptstart As PointF
        Dim ptx1 As PointF 'ptx为横向坐标
        Dim ptx2 As PointF
        Dim ptx3 As PointF
        Dim ptx4 As PointF 'ptx为横向坐标
        Dim ptx5 As PointF
        Dim ptx6 As PointF

        ptstart.X = (x_point * 4)
        ptstart.Y = y_point
        ptx1.X = x_point
        ptx1.Y = y_point * 2
        ptx2.X = ptx1.X
        ptx2.Y = ptx1.Y + y_point
        ptx3.X = ptx2.X + (x_point * 3)
        ptx3.Y = ptx2.Y
        ptx4.X = ptx3.X
        ptx4.Y = ptx3.Y - y_point
        ptx5.X = ptx4.X - (x_point * 3)
        ptx5.Y = ptx4.Y - (y_point)
        Dim len As Integer = (listLen(1) + listLen(0)).ToString
        Dim len1 As Integer = (listLen(2) + listLen(3)).ToString
        Dim len2 As Integer = listLen(4)
        Dim len3 As Integer = (listLen(5) + listLen(6)).ToString
        Dim len4 As Integer = (listLen(7) + listLen(8)).ToString
        Dim gr As Graphics = Graphics.FromImage(bmp)
        gr.DrawLine(Pens.Black, ptstart, ptx1)
        ' The two crossing segments are labelled above the drawing: for 200 by 100 the first label
        ' lands at ((160 + 40)/2 + 48, 0) = (148, 0) and the last one at (100 − 100, 0) = (0, 0).
        gr.DrawString(len, New Font("宋体", 10), Brushes.Black, New PointF((ptstart.X + ptx1.X) / 2 + (x_point * 1.2), ptstart.Y - y_point))
        gr.DrawLine(Pens.Black, ptx2, ptx1)
        gr.DrawString(len1, New Font("宋体", 10), Brushes.Black, New PointF((ptx2.X + ptx1.X) / 2 - x_point, (ptx2.Y + ptx1.Y) / 2))
        gr.DrawLine(Pens.Black, ptx2, ptx3)
        gr.DrawString(len2, New Font("宋体", 10), Brushes.Black, New PointF((ptx3.X + ptx2.X) / 2 - x_point / 2, (ptx2.Y + ptx3.Y) / 2))
        gr.DrawLine(Pens.Black, ptx3, ptx4)
        gr.DrawString(len3, New Font("宋体", 10), Brushes.Black, New PointF((ptx3.X + ptx4.X) / 2, (ptx3.Y + ptx4.Y) / 2))
        gr.DrawLine(Pens.Black, ptx4, ptx5)
        gr.DrawString(len4, New Font("宋体", 10), Brushes.Black, New PointF((ptx4.X + ptx5.X) / 2 - (x_point * 2.5), ptx5.Y - y_point))

    End Sub
    ''' <summary>
    ''' Draws a closed stirrup as a fixed 32 by 20 pixel box whose origin is at one third of the
    ''' width and a quarter of the height plus 10, with two hook strokes at the top right. Only the
    ''' origin scales with the bitmap. Seven lengths are read: 2+3 label the left, 4+5 the top,
    ''' entry 6 the lower hook and 0+1 the upper hook.
    ''' </summary>
    Private Sub DrawSevenobjAt(width As Integer, height As Integer, listLen As List(Of Double), bmp As Bitmap)
        Dim x_point As Double = width / 3 'X坐标上的
        Dim y_point As Double = height / 4 'Y坐标上的
        Dim x_len As Double = 32
        Dim y_len As Double = 20
        Dim ptstart As PointF 'ptx为横向坐标
        Dim ptx1 As PointF
        Dim ptx2 As PointF
        Dim ptx3 As PointF
        Dim ptx4 As PointF 'ptx为横向坐标
        Dim ptx5 As PointF
        Dim ptx6 As PointF
        Dim ptx7 As PointF
        Dim ptx8 As PointF
        Dim ptx9 As PointF
        ' For 150 by 100, x_point = 50 and y_point = 25, so the corners are (50, 35), (50, 55),
        ' (82, 35), (82, 55); the right side is extended up to (82, 24.3), and the hooks run to
        ' (90, 39) and from (90, 28.3).
        ptstart.X = x_point
        ptstart.Y = y_point + 10
        ptx1.X = x_point
        ptx1.Y = ptstart.Y + y_len
        ptx2.X = x_point + x_len
        ptx2.Y = y_point + 10
        ptx3.Y = ptstart.Y + y_len
        ptx3.X = x_point + x_len
        ptx4.X = ptx2.X + 8
        ptx4.Y = ptx2.Y + 4
        ptx5.X = ptx2.X
        ptx5.Y = ptx2.Y - (x_len / 3)
        ptx6.X = ptx5.X + 8
        ptx6.Y = ptx5.Y + 4
        Dim len As Integer = (listLen(0) + listLen(1))
        Dim len1 As Integer = (listLen(2) + listLen(3))
        Dim len2 As Integer = (listLen(4) + listLen(5))
        Dim len3 As Integer = (listLen(6))
        Dim gr As Graphics = Graphics.FromImage(bmp)
        gr.DrawLine(Pens.Black, ptstart, ptx1)
        gr.DrawString(len1, New Font("宋体", 10), Brushes.Black, New PointF(1, height / 2))
        gr.DrawLine(Pens.Black, ptstart, ptx2)
        gr.DrawString(len2, New Font("宋体", 10), Brushes.Black, New PointF(width / 2 - height / 3, 0))
        gr.DrawLine(Pens.Black, ptx3, ptx2)
        gr.DrawString(len3, New Font("宋体", 10), Brushes.Black, New PointF(ptx4.X - 4, ptx4.Y))
        gr.DrawLine(Pens.Black, ptx3, ptx1)
        gr.DrawLine(Pens.Black, ptx3, ptx5)
        gr.DrawLine(Pens.Black, ptx2, ptx4)
        gr.DrawString(len, New Font("宋体", 10), Brushes.Black, New PointF(ptx6.X + 2, ptx6.Y - 2))
        gr.DrawLine(Pens.Black, ptx6, ptx5)

    End Sub
    ''' <summary>
    ''' Draws a 32-pixel square stirrup at one third of the width and a quarter of the height, with
    ''' two short green diagonal strokes inside its top-right corner. For 150 by 100 the square
    ''' spans (50, 25) to (82, 57); the strokes run (71.3, 25) to (60.7, 35.7) and (82, 35.7) to
    ''' (71.3, 46.3). Only entries 2 and 4 are labelled, so five lengths are required.
    ''' </summary>
    Private Sub DrawGJObjAt(width As Integer, height As Integer, listLen As List(Of Double), bmp As Bitmap)
        Dim x_point As Double = width / 3 'X坐标上的
        Dim y_point As Double = height / 4 'Y坐标上的
        Dim y_len As Double = 32
        Dim ptstart As PointF 'ptx为横向坐标
        Dim ptx1 As PointF
        Dim ptx2 As PointF
        Dim ptx3 As PointF
        Dim ptx4 As PointF 'ptx为横向坐标
        Dim ptx5 As PointF
        Dim ptx6 As PointF
        Dim ptx7 As PointF
        ptstart.X = x_point
        ptstart.Y = y_point
        ptx1.X = x_point
        ptx1.Y = y_point + y_len
        ptx2.X = x_point + y_len
        ptx2.Y = y_point
        ptx3.Y = y_point + y_len
        ptx3.X = x_point + y_len
        ptx4.X = ptx2.X - (y_len / 3)
        ptx4.Y = y_point
        ptx5.X = ptx2.X - (y_len / 3 * 2)
        ptx5.Y = y_point + (y_len / 3)
        ptx6.X = ptx2.X
        ptx6.Y = y_point + (y_len / 3)
        ptx7.X = ptx2.X - (y_len / 3)
        ptx7.Y = y_point + (y_len / 3 * 2)
        Dim len As Integer = listLen(2)
        Dim len1 As Integer = listLen(4)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        gr.DrawLine(Pens.Black, ptstart, ptx1)
        gr.DrawString(len, New Font("宋体", 10), Brushes.Black, New PointF(1, height / 2))
        gr.DrawLine(Pens.Black, ptstart, ptx2)
        gr.DrawString(len1, New Font("宋体", 10), Brushes.Black, New PointF(width / 2 - height / 3, 0))
        gr.DrawLine(Pens.Black, ptx3, ptx2)
        gr.DrawLine(Pens.Black, ptx3, ptx1)
        gr.DrawLine(Pens.Green, ptx4, ptx5)
        gr.DrawLine(Pens.Green, ptx6, ptx7)

    End Sub

    ''' <summary>
    ''' Draws a straight run in white, three fifths of the height long, centred horizontally at
    ''' mid-height, with a 20-unit stroke from each end built by ComponentMath.GetExtendPt at 45 and
    ''' 315 with opposite signs. For 200 by 100, len = 100 − 40 = 60, so the run spans (70, 50) to
    ''' (130, 50). Entry 2 is the only label, so three lengths are required.
    ''' </summary>
    Private Sub DrawLJ2At(width As Integer, height As Integer, listLen As List(Of Double), bmp As Bitmap)
        Dim len As Integer = height - ((height / 5) * 2)
        Dim x_Pt0 As Double = (width / 2) - (len / 2)
        Dim y_Pt0 As Double = height / 5
        Dim Ptx0 As PointF
        Ptx0.X = x_Pt0
        Ptx0.Y = height / 2
        Dim ptx1 As PointF
        ptx1.X = x_Pt0 + len
        ptx1.Y = height / 2
        Dim gr As Graphics = Graphics.FromImage(bmp)
        gr.DrawLine(Pens.White, Ptx0, ptx1)
        Dim elng As Integer = 0
        elng = listLen(2)
        gr.DrawString(elng.ToString, New Font("宋体", 10), Brushes.White, New PointF((Ptx0.X + ptx1.X) / 2, (Ptx0.Y + ptx1.Y) / 2))
        ' leng_y is capped at 20 pixels; for a height of 100 it is 50 − 20 = 30 before the cap.
        Dim leng_y As Integer = height / 2 - y_Pt0
        If leng_y > 20 Then
            leng_y = 20
        End If
        Dim kRt1 = New System.Drawing.Rectangle(Ptx0.X, height / 2, leng_y, leng_y)
        Dim ptclip = ComponentMath.GetExtendPt(New PointDouble(Ptx0.X, Ptx0.Y), 45, 20)
        gr.DrawLine(Pens.White, Ptx0, New PointF(ptclip.X, ptclip.Y))
        Dim ptclip1 = ComponentMath.GetExtendPt(New PointDouble(ptx1.X, ptx1.Y), 315, -20)
        gr.DrawLine(Pens.White, ptx1, New PointF(ptclip1.X, ptclip1.Y))

    End Sub

    ''' <summary>
    ''' Draws a top run from (w/5, h/4) to (4w/5, h/4) with two legs that move a quarter of the
    ''' height inward as they drop half the height. For 200 by 100 the legs go (40, 25) to (65, 75)
    ''' and (160, 25) to (135, 75). Only the top is labelled, with entries 1 + 2.
    ''' </summary>
    Private Sub DrawLJ1At(width As Integer, height As Integer, listLen As List(Of Double), bmp As Bitmap)
        Dim x_point As Double = width / 5
        Dim y_point As Double = height / 4
        Dim Ptstart As PointF
        Dim ptx1 As PointF
        Dim ptx2 As PointF
        Dim ptx3 As PointF
        Ptstart.X = x_point
        Ptstart.Y = y_point
        ptx1.X = x_point + y_point
        ptx1.Y = y_point + (height / 2)
        ptx2.X = width - x_point
        ptx2.Y = y_point
        ptx3.X = (width - x_point) - (height / 4)
        ptx3.Y = y_point + (height / 2)
        Dim len As Integer = (listLen(1) + listLen(2)).ToString
        Dim gr As Graphics = Graphics.FromImage(bmp)
        gr.DrawLine(Pens.Black, Ptstart, ptx1)
        gr.DrawLine(Pens.Black, Ptstart, ptx2)
        gr.DrawString(len, New Font("宋体", 10), Brushes.Black, New PointF(width / 2 - height / 4, height / 4))
        gr.DrawLine(Pens.Black, ptx3, ptx2)
    End Sub
    ''' <summary>
    ''' The template also has four entries and IsSameShapeByAnle rejects any length mismatch, so the
    ''' result is True exactly when the list holds four corner angles, whatever their values.
    ''' </summary>
    Private Shared Function IsLJObj1(listconerAngle As List(Of Double)) As Boolean
        If listconerAngle.Count = 4 Then
            Return True
        End If
        Dim Angles As Double() = {112.5, 112.5, 112.5, 112.5}
        Return IsSameShapeByAnle(listconerAngle, Angles)
    End Function
    ''' <summary>
    ''' As in IsLJObj1, four angles return True before the template is consulted and any other count
    ''' fails the template's length check, so only the count decides.
    ''' </summary>
    Private Shared Function IsLJObj2(listconerAngle As List(Of Double)) As Boolean
        If listconerAngle.Count = 4 Then
            Return True
        End If
        Dim Angles As Double() = {112.5, 112.5, 147.5, 147.5}

        Return IsSameShapeByAnle(listconerAngle, Angles)
    End Function
    ''' <summary>
    ''' Recognises the shape purely by count: ten corner angles, which GetPsInfo yields for eleven
    ''' GraphicsBlock pieces because it adds one angle per join.
    ''' </summary>
    Private Shared Function IsGJObj(listconerAngle As List(Of Double)) As Boolean
        If listconerAngle.Count = 10 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Draws a run with both ends turned down, in view coordinates. y_len and y_len1 shrink with
    ''' Coef but the +3, +2 and −1 offsets do not: at the origin with Coef = 1 the points are (−2,
    ''' 3), (−3, 4), (4, 4), (3, 3); with Coef = 2 they are (−1, 3), (−1.5, 3.5), (3, 3.5), (2, 3).
    ''' Z is always 0, and the top label is entries 1 + 2.
    ''' </summary>
    Private Shared Sub DrawLJ1(listLen As List(Of Double), coordinate As XYZ, doc As Document, view As Autodesk.Revit.DB.View, textType As TextNoteType, Coef As Integer)
        Dim y_len As Double = 5 / Coef
        Dim y_len1 As Double = 1 / Coef
        Dim STBegin As XYZ = New XYZ(coordinate.X - 2 / Coef, coordinate.Y + 3, 0)
        Dim pt1 As XYZ = New XYZ(STBegin.X - y_len1, STBegin.Y + y_len1, 0)
        Dim pt2 As XYZ = New XYZ(pt1.X + y_len + 2, STBegin.Y + y_len1, 0)
        Dim pt3 As XYZ = New XYZ(pt2.X - 1, STBegin.Y, 0)
        ' NewDetailCurve adds elements to the document, so this must run inside an open Revit
        ' transaction and in a view that accepts detail curves.
        doc.Create.NewDetailCurve(view, Line.CreateBound(STBegin, pt1))
        doc.Create.NewDetailCurve(view, Line.CreateBound(pt1, pt2))
        doc.Create.NewDetailCurve(view, Line.CreateBound(pt2, pt3))
        Dim elng As Integer = listLen(1) + listLen(2)
        Dim Otherendpt = ((pt1 + pt2) / 2)
        Dim Str1 As String = (elng.ToString)
        ' The width argument is 0.007 per character of the label, so "1250" gives 0.028; the angle
        ' and alignment arguments go to CreateDetailElement.NewTextNote unchanged.
        CreateDetailElement.NewTextNote(doc, view, textType, Otherendpt, Math.PI, Str1.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, Str1)

    End Sub

    ''' <summary>
    ''' Like DrawLJ1 but with a top run y_len long and all three segments labelled. With Coef = 1 at
    ''' the origin the points are (−2.5, 6), (−3.5, 7), (1.5, 7) and (0.5, 4). Five lengths are
    ''' required.
    ''' </summary>
    Private Shared Sub DrawLJ2(listLen As List(Of Double), coordinate As XYZ, doc As Document, view As Autodesk.Revit.DB.View, textType As TextNoteType, Coef As Integer)
        Dim y_len As Double = 5 / Coef
        Dim y_len1 As Double = 1 / Coef
        Dim STBegin As XYZ = New XYZ(coordinate.X - (y_len / 2), coordinate.Y + 4 + (2 * y_len1), 0)
        Dim pt1 As XYZ = New XYZ(STBegin.X - y_len1, STBegin.Y + y_len1, 0)
        Dim pt2 As XYZ = New XYZ(pt1.X + y_len, STBegin.Y + y_len1, 0)
        Dim pt3 As XYZ = New XYZ((STBegin.X + y_len) - (2 * y_len1), coordinate.Y + 4, 0)
        doc.Create.NewDetailCurve(view, Line.CreateBound(STBegin, pt1))
        doc.Create.NewDetailCurve(view, Line.CreateBound(pt1, pt2))
        doc.Create.NewDetailCurve(view, Line.CreateBound(pt2, pt3))
        ' Sort then Reverse reorders the caller's list in place from largest to smallest. For
        ' {100, 300, 50, 1200, 80} it becomes {1200, 300, 100, 80, 50}: the top shows 1200, the
        ' left leg 400 and the right leg 130.
        listLen.Sort()
        listLen.Reverse()
        Dim Otherstartpt = ((STBegin + pt1) / 2)
        ' ToString on the Double keeps its full text, so a fractional length shows its decimals,
        ' unlike the Integer-rounded labels elsewhere.
        Dim elng As String = listLen(0).ToString
        Dim endpt As XYZ = ((pt1 + pt2) / 2)
        Dim Str As String = (listLen(1) + listLen(2)).ToString
        Dim endpoint1 As XYZ = ((pt2 + pt3) / 2)
        Dim Str1 As String = (listLen(3) + listLen(4)).ToString
        CreateDetailElement.NewTextNote(doc, view, textType, endpt, Math.PI, elng.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherstartpt, Math.PI, Str.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, Str)
        CreateDetailElement.NewTextNote(doc, view, textType, endpoint1, Math.PI, Str1.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, Str1)

    End Sub

    ''' <summary>
    ''' Draws a square stirrup y_len = 4/Coef wide with two hook strokes near its top-right corner;
    ''' the vertical offset is multiplied by Coef rather than divided. With Coef = 2 the corners are
    ''' (X−1, Y+2), (X−1, Y+4), (X+1, Y+4), (X+1, Y+2), and the strokes run (X+0.6, Y+4) to (X−0.2,
    ''' Y+3.6) and (X+1, Y+3.6) to (X+0.2, Y+3.2).
    ''' </summary>
    Private Sub DrawGjRebar(listLen As List(Of Double), coordinate As XYZ, doc As Document, view As Autodesk.Revit.DB.View, textType As TextNoteType, Coef As Integer)
        Dim y_len As Double = 4 / Coef
        Dim STBegin As XYZ = New XYZ(coordinate.X - 2 / Coef, coordinate.Y + 1 * Coef, 0)
        Dim pt1 As XYZ = New XYZ(STBegin.X, STBegin.Y + y_len, 0)
        Dim pt2 As XYZ = New XYZ(pt1.X + y_len, STBegin.Y + y_len, 0)
        Dim pt3 As XYZ = New XYZ(STBegin.X + (y_len), STBegin.Y, 0)
        Dim pt4 As XYZ = New XYZ(STBegin.X + (y_len * 0.8), STBegin.Y + y_len, 0)
        Dim pt5 As XYZ = New XYZ(STBegin.X + (y_len * 0.4), STBegin.Y + (y_len * 0.8), 0)
        Dim pt6 As XYZ = New XYZ(STBegin.X + (y_len), STBegin.Y + (y_len * 0.8), 0)
        Dim pt7 As XYZ = New XYZ(STBegin.X + (y_len * 0.6), STBegin.Y + (0.6 * y_len), 0)
        doc.Create.NewDetailCurve(view, Line.CreateBound(STBegin, pt1))
        doc.Create.NewDetailCurve(view, Line.CreateBound(pt1, pt2))
        doc.Create.NewDetailCurve(view, Line.CreateBound(pt2, pt3))
        doc.Create.NewDetailCurve(view, Line.CreateBound(pt3, STBegin))
        doc.Create.NewDetailCurve(view, Line.CreateBound(pt4, pt5))
        doc.Create.NewDetailCurve(view, Line.CreateBound(pt6, pt7))
        ' Entry 2 labels the left side, shifted by (−1, −1) from its midpoint, and entry 4 the
        ' top; both Integers are turned into text implicitly when passed to NewTextNote.
        Dim elng As Integer = listLen(2)
        Dim elng1 As Integer = listLen(4)
        Dim Otherendpt = ((STBegin + pt1) / 2)
        Dim Otherendpt1 As XYZ = New XYZ(Otherendpt.X - 1, Otherendpt.Y - 1, 0)
        Dim endpt = ((pt1 + pt2) / 2)
        Dim endpt1 As XYZ = New XYZ(endpt.X, endpt.Y, 0)
        CreateDetailElement.NewTextNote(doc, view, textType, endpt1, Math.PI, elng1.ToString.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng1)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherendpt1, Math.PI, elng.ToString.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng)
    End Sub

    ''' <summary>
    ''' Draws a straight run 10/Coef long centred on point.X and raised 4 units, or 3 when Coef is
    ''' 2. With Coef = 2 it runs from (X−2.5, Y+3) to (X+2.5, Y+3); the first length is shown at its
    ''' midpoint as full Double text.
    ''' </summary>
    Private Shared Sub DrawZeroObj(listlen As List(Of Double), point As XYZ, doc As Document, view As Autodesk.Revit.DB.View, textType As TextNoteType, Coef As Integer)
        Dim x_len As Double = 10 / Coef '长度
        Dim No_len As Integer = 4
        If Coef = 2 Then
            No_len = 3
        End If
        Dim STBegin As XYZ = New XYZ(point.X - (5 / Coef), point.Y + No_len, 0)
        Dim EDPT1 As XYZ = New XYZ(STBegin.X + x_len, STBegin.Y, 0)
        doc.Create.NewDetailCurve(view, Line.CreateBound(STBegin, EDPT1))
        Dim Otherendpt = ((STBegin + EDPT1) / 2) '中心点
        Dim i As String = listlen(0).ToString
        CreateDetailElement.NewTextNote(doc, view, textType, Otherendpt, Math.PI, i.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, i)

    End Sub
    ''' <summary>
    ''' Matches exactly two corners of 135 degrees, or two of 225 through IsSameShapeByAnle's
    ''' 360-complement test, each within 1 degree.
    ''' </summary>
    Private Shared Function IsSameTwoObj(listconerAngle As List(Of Double)) As Boolean
        Dim Angles As Double() = {135, 135}
        Return IsSameShapeByAnle(listconerAngle, Angles)

    End Function
    ''' <summary>
    ''' Matches exactly two corners of 202 degrees, or two of 158 through the 360-complement test,
    ''' each within 1 degree.
    ''' </summary>
    Private Shared Function IsSameTwoObj1(listconerAngle As List(Of Double)) As Boolean
        Dim Angles As Double() = {202, 202}
        Return IsSameShapeByAnle(listconerAngle, Angles)

    End Function
    ''' <summary>
    ''' Draws an L in view coordinates: a leg y_len high from (X−5/Coef, Y+2), then a run x_len
    ''' long. With Coef = 1 the points are (X−5, Y+2), (X−5, Y+4), (X+5, Y+4). The run shows entry 0
    ''' and the leg shows entries 1 + 2, offset by (−1, −1).
    ''' </summary>
    Private Shared Sub DrawTwoObj(listLen As List(Of Double), listPt As List(Of PointDouble), coordinate As XYZ, doc As Document, view As Autodesk.Revit.DB.View, textType As TextNoteType, Coef As Integer)
        Dim x_len As Double = 10 / Coef '长度
        Dim y_len As Double = 2 / Coef '高度
        Dim STBegin As XYZ = New XYZ(coordinate.X - 5 / Coef, coordinate.Y + 2, 0)

        Dim EDPT1 As XYZ = New XYZ(STBegin.X, STBegin.Y + y_len, 0)  '第一条横线终点
        Dim EDPt2 As XYZ = New XYZ(EDPT1.X + x_len, STBegin.Y + y_len, 0)
        Dim EDPT3 As XYZ = New XYZ((STBegin.X + x_len) - (2 * y_len), coordinate.Y + 4, 0)
        Dim flag = True

        For Each pt In listPt
        Next
        If flag Then
            doc.Create.NewDetailCurve(view, Line.CreateBound(STBegin, EDPT1))
            doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT1, EDPt2))

            Dim elng As Integer = listLen(1) + listLen(2)
            Dim Otherstartpt = ((STBegin + EDPT1) / 2)
            Dim elng1 As String = listLen(0).ToString
            Dim Otherstartpt1 = New XYZ(Otherstartpt.X - 1, Otherstartpt.Y - 1, 0)
            Dim Otherendpt = ((EDPT1 + EDPt2) / 2)
            Dim elngendstr As String = elng.ToString
            CreateDetailElement.NewTextNote(doc, view, textType, Otherendpt, Math.PI, elng1.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng1)
            CreateDetailElement.NewTextNote(doc, view, textType, Otherstartpt1, Math.PI, elngendstr.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elngendstr)
        End If
    End Sub
    ''' <summary>
    ''' Matches four 135-degree corners, or four 225-degree ones, each within 1 degree.
    ''' </summary>
    Private Shared Function IsSameThreeObj(listconerAngle As List(Of Double)) As Boolean
        Dim Angles As Double() = {135, 135, 135, 135}
        Return IsSameShapeByAnle(listconerAngle, Angles)

    End Function
    ''' <summary>
    ''' Matches 180, 90, 135, 135 in that order, or the complements 180, 270, 225, 225; order
    ''' matters because angles are compared index by index.
    ''' </summary>
    Private Shared Function IsSameThreeObj1(listconerAngle As List(Of Double)) As Boolean
        Dim Angles As Double() = {180, 90, 135, 135}
        Return IsSameShapeByAnle(listconerAngle, Angles)
    End Function
    ''' <summary>
    ''' Creates a new bitmap of the given size and hands it back through bmp, replacing whatever the
    ''' caller passed. It draws a U open at the top in white: for 200 by 100, X_Len = 40 and Y_Len =
    ''' 20, giving (40, 20), (40, 60), (160, 60), (160, 20). Entries 0+1 label the left leg, 2 the
    ''' bottom and 3+4 the right leg.
    ''' </summary>
    Private Shared Sub DrawThreeObj1(width As Integer, Height As Integer, listlen As List(Of Integer), ByRef bmp As Bitmap)
        Dim X_Len As Double = (Height / 5) * 2
        Dim Y_Len = Height / 5
        Dim Ptstart As PointF
        Ptstart.X = X_Len
        Ptstart.Y = Y_Len
        Dim ptX1 As PointF
        ptX1.X = X_Len
        ptX1.Y = Height - X_Len
        Dim pty As PointF
        pty.X = width - X_Len
        pty.Y = ptX1.Y
        Dim ptX2 As PointF
        ptX2.X = pty.X
        ptX2.Y = Ptstart.Y
        bmp = New Bitmap(width, Height)
        Dim Gr As Graphics = Graphics.FromImage(bmp)
        Gr.DrawLine(Pens.White, Ptstart, ptX1)
        Dim len As Integer = 0
        len = listlen(0) + listlen(1)
        Gr.DrawString(len.ToString, New Font("宋体", 10), Brushes.White, New PointF(X_Len - 10, Height / 2))
        Gr.DrawLine(Pens.White, ptX1, pty)
        len = listlen(2)
        Gr.DrawString(len.ToString, New Font("宋体", 10), Brushes.White, New PointF(width / 2, Height - Y_Len))
        Gr.DrawLine(Pens.White, pty, ptX2)
        len = listlen(3) + listlen(4)
        Gr.DrawString(len.ToString, New Font("宋体", 10), Brushes.White, New PointF(width - X_Len, Height / 2))
    End Sub
    ''' <summary>
    ''' Draws an inverted U: up y_len from (X−5/Coef, Y+2), across x_len and back down to Y+2. With
    ''' Coef = 2 (y_len 1, x_len 5) the points are (X−2.5, Y+2), (X−2.5, Y+3), (X+2.5, Y+3), (X+2.5,
    ''' Y+2). Labels: 0+1 left shifted (−1, −1), 2 on top, 3+4 right shifted (+1, −1).
    ''' </summary>
    Private Shared Sub DrawThreeObj(listLen As List(Of Double), listPt As List(Of PointDouble), coordinate As XYZ, doc As Document, view As Autodesk.Revit.DB.View, textType As TextNoteType, Coef As Integer)
        Dim x_len As Double = 10 / Coef '长度
        Dim y_len As Double = 2 / Coef '高度
        Dim STBegin As XYZ = New XYZ(coordinate.X - 5 / Coef, coordinate.Y + 2, 0)
        Dim EDPT1 As XYZ = New XYZ(STBegin.X, STBegin.Y + y_len, 0)
        Dim EDPt2 As XYZ = New XYZ(EDPT1.X + x_len, STBegin.Y + y_len, 0)
        Dim EDPt3 As XYZ = New XYZ((STBegin.X + x_len), coordinate.Y + 2, 0)
        doc.Create.NewDetailCurve(view, Line.CreateBound(STBegin, EDPT1))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT1, EDPt2))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPt2, EDPt3))
        Dim elng As Integer = (listLen(1) + listLen(0)).ToString
        Dim elng1 As Integer = listLen(2)
        Dim elng2 As Integer = (listLen(3) + listLen(4)).ToString
        Dim Otherstartpt As XYZ = ((STBegin + EDPT1) / 2)
        Dim Otherstartpt1 As XYZ = New XYZ(Otherstartpt.X - 1, Otherstartpt.Y - 1, 0)
        Dim Otherendpt1 As XYZ = ((EDPT1 + EDPt2) / 2)
        Dim Otherendpt2 As XYZ = ((EDPt2 + EDPt3) / 2)
        Dim Otherendpt21 = New XYZ(Otherendpt2.X + 1, Otherendpt2.Y - 1, 0)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherstartpt1, Math.PI, elng.ToString.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherendpt1, Math.PI, elng1.ToString.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng1)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherendpt21, Math.PI, elng2.ToString.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng2)

    End Sub
    ''' <summary>
    ''' Eight-corner template; the complement test also accepts 90, 90, 135, 135, 135, 135, 90, 90.
    ''' </summary>
    Private Shared Function IsSameFiveObj(listconerAngle As List(Of Double)) As Boolean
        Dim Angles As Double() = {270, 270, 225, 225, 225, 225, 270, 270}
        Return IsSameShapeByAnle(listconerAngle, Angles)

    End Function
    ''' <summary>
    ''' Eight-corner template; the complement test also accepts 201, 201, 159, 159, 159, 159, 201,
    ''' 201, each within 1 degree.
    ''' </summary>
    Private Function IsSameFiveObj1(listConerAngle As List(Of Double)) As Boolean
        Dim Angles As Double() = {159, 159, 201, 201, 201, 201, 159, 159}
        Return IsSameShapeByAnle(listConerAngle, Angles)
    End Function


    ''' <summary>
    ''' This template is not symmetric, so the order of corners in the measured list decides a
    ''' match; the same angles in reverse order would not match.
    ''' </summary>
    Private Function IsSameFiveObj2(listConerAngle As List(Of Double)) As Boolean
        Dim Angles As Double() = {157, 157, 135, 135, 45, 225, 202, 131}
        Return IsSameShapeByAnle(listConerAngle, Angles)
    End Function
    ''' <summary>
    ''' Draws a cranked bar in view coordinates. With Coef = 1 (x_len 10, y_len1 2): (X−8, Y+10),
    ''' (X−2, Y+10), down to (X+1.33, Y+6.67), across to (X+7.33, Y+6.67) and up to (X+7.33,
    ''' Y+8.67). Seven lengths are read: 0+1 for the first run, 2+3 the slant, 4+5 the bottom and 6
    ''' the upturn.
    ''' </summary>
    Private Sub DrawFourObj(listLen As List(Of Double), listPt As List(Of PointDouble), coordinate As XYZ, doc As Document, view As Autodesk.Revit.DB.View, textType As TextNoteType, Coef As Integer)
        Dim x_len As Double = 10 / Coef '总长度
        Dim y_len1 As Double = 2 / Coef '高度
        Dim STBegin As XYZ = New XYZ(coordinate.X - x_len + y_len1, coordinate.Y + x_len, 0)
        Dim EDPT As XYZ = New XYZ(STBegin.X + (3 * y_len1), STBegin.Y, 0)
        Dim EDPT1 As XYZ = New XYZ(EDPT.X + (x_len / 3), EDPT.Y - (x_len / 3), 0)
        Dim EDPT2 As XYZ = New XYZ(EDPT1.X + (3 * y_len1), EDPT1.Y, 0)
        Dim EDPT3 As XYZ = New XYZ(EDPT2.X, EDPT2.Y + y_len1, 0)
        doc.Create.NewDetailCurve(view, Line.CreateBound(STBegin, EDPT))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT, EDPT1))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT1, EDPT2))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT2, EDPT3))
        Dim elng As Integer = (listLen(0) + listLen(1)).ToString
        Dim elng1 As Integer = (listLen(2) + listLen(3)).ToString
        Dim elng2 As Integer = (listLen(4) + listLen(5)).ToString
        Dim elng3 As Integer = (listLen(6))
        Dim Otherstartpt As XYZ = ((STBegin + EDPT) / 2)
        Dim elngstartstr As String = elng.ToString
        Dim Otherstartpt1 As XYZ = New XYZ(Otherstartpt.X - 1, Otherstartpt.Y - 1, 0)
        Dim Otherendpt As XYZ = ((EDPT + EDPT1) / 2)
        Dim elngendstr As String = elng1.ToString
        Dim Otherendpt1 As XYZ = ((EDPT1 + EDPT2) / 2)
        Dim elngendstr1 As String = elng2.ToString
        Dim Otherendpt2 As XYZ = New XYZ(Otherendpt1.X + 1, Otherendpt1.Y - 1, 0)
        Dim Otherendpt3 As XYZ = ((EDPT2 + EDPT3) / 2)
        Dim elngendstr2 As String = elng3.ToString
        CreateDetailElement.NewTextNote(doc, view, textType, Otherstartpt1, Math.PI, elngstartstr.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elngstartstr)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherendpt, Math.PI, elngendstr.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elngendstr)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherendpt2, Math.PI, elngendstr1.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elngendstr1)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherendpt3, Math.PI, elngendstr2.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elngendstr2)
    End Sub
    ''' <summary>
    ''' Draws a bracket in view coordinates: bottom and top runs 3·y_len1 long joined on the left,
    ''' each ending in a short tick bent back inward. With Coef = 1 the bottom runs (X−4, Y+2) to
    ''' (X+2, Y+2) with a tick to (X, Y+3), and the top (X−4, Y+5.33) to (X+2, Y+5.33) with a tick
    ''' to (X, Y+4.33).
    ''' </summary>
    Private Sub DrawFiveObj(listLen As List(Of Double), listPt As List(Of PointDouble), coordinate As XYZ, doc As Document, view As Autodesk.Revit.DB.View, textType As TextNoteType, Coef As Integer)
        Dim x_len As Double = 10 / Coef
        Dim y_len1 As Double = 2 / Coef '高度 为2单位
        Dim STBegin As XYZ = New XYZ(coordinate.X - (2 * y_len1), coordinate.Y + y_len1, 0)
        Dim EDPT As XYZ = New XYZ(STBegin.X + (3 * y_len1), STBegin.Y, 0)
        Dim EDPT1 As XYZ = New XYZ(EDPT.X - y_len1, EDPT.Y + (y_len1 / 2), 0)
        Dim EDPT2 As XYZ = New XYZ(STBegin.X, STBegin.Y + (x_len / 3), 0)
        Dim EDPT3 As XYZ = New XYZ(EDPT2.X + (3 * y_len1), EDPT2.Y, 0)
        Dim EDPT4 As XYZ = New XYZ(EDPT3.X - y_len1, EDPT3.Y - (y_len1 / 2), 0)
        doc.Create.NewDetailCurve(view, Line.CreateBound(STBegin, EDPT))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT, EDPT1))
        doc.Create.NewDetailCurve(view, Line.CreateBound(STBegin, EDPT2))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT2, EDPT3))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT4, EDPT3))
        Dim len As Integer = listLen(0) + listLen(1)
        Dim len1 As Integer = listLen(2) + listLen(3)
        Dim len2 As Integer = listLen(4)
        Dim otherpt As XYZ = ((STBegin + EDPT) / 2)
        Dim len_4 As String = len.ToString
        Dim otherpt1 As XYZ = New XYZ(otherpt.X, otherpt.Y - 2, 0)
        Dim otherpt4 As XYZ = ((STBegin + EDPT2) / 2)
        Dim len_6 As String = len2.ToString
        Dim otherpt5 As XYZ = New XYZ(otherpt4.X - 1, otherpt4.Y - 1, 0)
        Dim otherpt2 As XYZ = ((EDPT + EDPT1) / 2)
        Dim len_5 As String = len1.ToString
        Dim otherpt3 As XYZ = New XYZ(otherpt2.X - 1, otherpt2.Y - 1, 0)
        ' The bottom run's label, lowered by 2, shows entries 2 + 3; the left side shows entry 4
        ' and the bottom tick entries 0 + 1; the top run and its tick get no label.
        CreateDetailElement.NewTextNote(doc, view, textType, otherpt1, Math.PI, len_4.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, len_5)
        CreateDetailElement.NewTextNote(doc, view, textType, otherpt5, Math.PI, len_6.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, len_6)
        CreateDetailElement.NewTextNote(doc, view, textType, otherpt2, Math.PI, len_5.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, len_4)

    End Sub
    ''' <summary>
    ''' Draws a trough in view coordinates: flat, 45-degree slope down, flat bottom, slope up, flat.
    ''' With Coef = 1 (x_len 10, y_len 2): (X−10, Y+5), (X−6, Y+5), (X−2, Y+1), (X, Y+1), (X+4,
    ''' Y+5), (X+8, Y+5). Nine lengths are read, summed in pairs except entry 4, which labels the
    ''' bottom.
    ''' </summary>
    Private Sub DrawFiveObj1(listLen As List(Of Double), listPt As List(Of PointDouble), coordinate As XYZ, doc As Document, view As Autodesk.Revit.DB.View, textType As TextNoteType, Coef As Integer)
        Dim x_len As Double = 10 / Coef '长度
        Dim y_len As Double = 2 / Coef '高度
        Dim STBegin As XYZ = New XYZ(coordinate.X - (x_len), coordinate.Y + (x_len) / 2, 0)
        Dim EDPT As XYZ = New XYZ(STBegin.X + (2 * y_len), STBegin.Y, 0)
        Dim EDPT1 As XYZ = New XYZ(EDPT.X + (2 * y_len), EDPT.Y - (2 * y_len), 0)
        Dim EDPT2 As XYZ = New XYZ(EDPT1.X + y_len, EDPT1.Y, 0)
        Dim EDPT3 As XYZ = New XYZ(EDPT2.X + (2 * y_len), EDPT2.Y + (2 * y_len), 0)
        Dim EDPT4 As XYZ = New XYZ(EDPT3.X + (2 * y_len), EDPT3.Y, 0)
        doc.Create.NewDetailCurve(view, Line.CreateBound(STBegin, EDPT))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT1, EDPT))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT1, EDPT2))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT2, EDPT3))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT3, EDPT4))
        Dim elng As Integer = (listLen(1) + listLen(0)).ToString
        Dim elng1 As Integer = (listLen(2) + listLen(3)).ToString
        Dim elng2 As Integer = listLen(4)
        Dim elng3 As Integer = (listLen(5) + listLen(6)).ToString
        Dim elng4 As Integer = (listLen(7) + listLen(8)).ToString
        Dim Otherstart As XYZ = ((STBegin + EDPT) / 2)
        Dim elng_1 As String = elng.ToString
        Dim Otherstart2 As XYZ = New XYZ(Otherstart.X, Otherstart.Y - 2, 0)
        Dim Otherstart1 As XYZ = ((EDPT1 + EDPT) / 2)
        Dim elng_11 As String = elng1.ToString
        Dim Otherstart3 As XYZ = ((EDPT1 + EDPT2) / 2)
        Dim elng_111 As String = elng2.ToString
        Dim Otherstart4 As XYZ = ((EDPT2 + EDPT3) / 2)
        Dim elng_1111 As String = elng3.ToString
        Dim Otherstart5 As XYZ = ((EDPT3 + EDPT4) / 2)
        Dim elng_11111 As String = elng4.ToString
        ' Every note's width comes from elng_1, the first label's text, so all five are sized
        ' alike regardless of their own digit count.
        CreateDetailElement.NewTextNote(doc, view, textType, Otherstart, Math.PI, elng_1.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng_1)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherstart1, Math.PI, elng_1.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng_11)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherstart3, Math.PI, elng_1.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng_111)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherstart4, Math.PI, elng_1.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng_1111)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherstart5, Math.PI, elng_1.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng_11111)
    End Sub


    ''' <summary>
    ''' Same trough as DrawFiveObj1 but each slope covers y_len across for 2·y_len of drop, so it is
    ''' steeper. With Coef = 1: (X−8, Y+5), (X−4, Y+5), (X−2, Y+1), (X, Y+1), (X+2, Y+5), (X+6,
    ''' Y+5).
    ''' </summary>
    Private Sub DrawFiveObj2(listLen As List(Of Double), listPt As List(Of PointDouble), coordinate As XYZ, doc As Document, view As Autodesk.Revit.DB.View, textType As TextNoteType, Coef As Integer)
        Dim x_len As Double = 10 / Coef '长度
        Dim y_len As Double = 2 / Coef '高度
        Dim STBegin As XYZ = New XYZ(coordinate.X - (x_len) + y_len, coordinate.Y + (x_len) / 2, 0)
        Dim EDPT As XYZ = New XYZ(STBegin.X + (2 * y_len), STBegin.Y, 0)
        Dim EDPT1 As XYZ = New XYZ(EDPT.X + (y_len), EDPT.Y - (2 * y_len), 0)
        Dim EDPT2 As XYZ = New XYZ(EDPT1.X + (y_len), EDPT1.Y, 0)
        Dim EDPT3 As XYZ = New XYZ(EDPT2.X + (y_len), EDPT2.Y + (2 * y_len), 0)
        Dim EDPT4 As XYZ = New XYZ(EDPT3.X + (2 * y_len), EDPT3.Y, 0)
        doc.Create.NewDetailCurve(view, Line.CreateBound(STBegin, EDPT))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT1, EDPT))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT1, EDPT2))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT2, EDPT3))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT3, EDPT4))
        Dim elng As Integer = (listLen(1) + listLen(0)).ToString
        Dim elng1 As Integer = (listLen(2) + listLen(3)).ToString
        Dim elng2 As Integer = listLen(4).ToString
        Dim elng3 As Integer = (listLen(5) + listLen(6)).ToString
        Dim elng4 As Integer = (listLen(7) + listLen(8)).ToString
        Dim Otherstart As XYZ = ((STBegin + EDPT) / 2)
        Dim elng_1 As String = elng.ToString
        Dim Otherstart2 As XYZ = New XYZ(Otherstart.X, Otherstart.Y - 2, 0)
        Dim Otherstart1 As XYZ = ((EDPT1 + EDPT) / 2)
        Dim elng_11 As String = elng1.ToString
        Dim Otherstart3 As XYZ = ((EDPT1 + EDPT2) / 2)
        Dim elng_111 As String = elng2.ToString
        Dim Otherstart4 As XYZ = ((EDPT2 + EDPT3) / 2)
        Dim elng_1111 As String = elng3.ToString
        Dim Otherstart5 As XYZ = ((EDPT3 + EDPT4) / 2)
        Dim elng_11111 As String = elng4.ToString
        CreateDetailElement.NewTextNote(doc, view, textType, Otherstart, Math.PI, elng_1.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng_1)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherstart1, Math.PI, elng_1.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng_11)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherstart3, Math.PI, elng_1.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng_111)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherstart4, Math.PI, elng_1.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng_1111)
        CreateDetailElement.NewTextNote(doc, view, textType, Otherstart5, Math.PI, elng_1.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, elng_11111)
    End Sub
    ''' <summary>
    ''' Draws a closed stirrup with hooks in view coordinates. With Coef = 1 (x_len 8, y_len 2) the
    ''' box corners are (X−5, Y+2), (X−5, Y+4), (X+3, Y+4), (X+3, Y+2); the right side continues up
    ''' to (X+3, Y+6), and hook strokes join (X+5, Y+5) to (X+3, Y+6) and (X+5, Y+3) to (X+3, Y+4).
    ''' The +1 in the start X is not scaled by Coef.
    ''' </summary>
    Private Sub DrawSevenObj(listLen As List(Of Double), listPt As List(Of PointDouble), coordinate As XYZ, doc As Document, view As Autodesk.Revit.DB.View, textType As TextNoteType, Coef As Integer)
        Dim x_len As Double = 8 / Coef '总长度
        Dim y_len As Double = 2 / Coef '总高度
        Dim STBegin As XYZ = New XYZ(coordinate.X - (3 * y_len) + 1, coordinate.Y + y_len, 0)
        Dim EDPT As XYZ = New XYZ(STBegin.X, STBegin.Y + y_len, 0)
        Dim EDPT1 As XYZ = New XYZ(EDPT.X + x_len, EDPT.Y, 0)
        Dim EDPT2 As XYZ = New XYZ(EDPT1.X, STBegin.Y, 0)
        Dim EDPT3 As XYZ = New XYZ(EDPT2.X, EDPT2.Y + (2 * y_len), 0)
        Dim EDPT4 As XYZ = New XYZ(EDPT3.X + y_len, EDPT3.Y - (y_len / 2), 0)
        Dim EDPT5 As XYZ = New XYZ(EDPT1.X + y_len, EDPT1.Y - (y_len / 2), 0)
        doc.Create.NewDetailCurve(view, Line.CreateBound(STBegin, EDPT))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT, EDPT1))
        doc.Create.NewDetailCurve(view, Line.CreateBound(STBegin, EDPT2))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT2, EDPT3))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT4, EDPT3))
        doc.Create.NewDetailCurve(view, Line.CreateBound(EDPT5, EDPT1))
        Dim len As Integer = listLen(0) + listLen(1)
        Dim len1 As Integer = listLen(2) + listLen(3)
        Dim len2 As Integer = listLen(4) + listLen(5)
        Dim len3 As Integer = listLen(6)
        ' otherpt is the midpoint of the STBegin–EDPT1 diagonal, the box centre, (X−1, Y+3) for
        ' Coef = 1; entries 0+1 go 1 above it, 2+3 go 3·y_len left and 1 below, 4+5 label the
        ' upper hook and 6 the lower hook.
        Dim otherpt As XYZ = ((STBegin + EDPT1) / 2)
        Dim len_3 As String = len.ToString
        Dim otherpt1 As XYZ = New XYZ(otherpt.X, otherpt.Y + 1, 0)
        Dim otherpt0 As XYZ = ((STBegin + EDPT) / 2)
        Dim len_4 As String = len1.ToString
        Dim otherpt5 As XYZ = New XYZ(otherpt.X - (3 * y_len), otherpt.Y - 1, 0)
        Dim otherpt4 As XYZ = ((EDPT4 + EDPT3) / 2)
        Dim len_5 As String = len2.ToString
        Dim otherpt2 As XYZ = ((EDPT1 + EDPT5) / 2)
        Dim len_6 As String = len3.ToString
        CreateDetailElement.NewTextNote(doc, view, textType, otherpt1, Math.PI, len_3.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, len_3)
        CreateDetailElement.NewTextNote(doc, view, textType, otherpt5, Math.PI, len_4.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, len_4)
        CreateDetailElement.NewTextNote(doc, view, textType, otherpt4, Math.PI, len_5.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, len_5)
        CreateDetailElement.NewTextNote(doc, view, textType, otherpt2, Math.PI, len_6.Length * 0.007, TextAlignFlags.TEF_ALIGN_RIGHT, len_6)
    End Sub

    ''' <summary>
    ''' Compares measured corner angles with a template index by index. The first pass accepts when
    ''' every pair differs by at most 1 degree; the second accepts when every pair sums to 360
    ''' within 1 degree, so 225 matches a 135 template. One list cannot mix both forms. For template
    ''' {135, 135} and measured {134.4, 225.5}, the first pass breaks at index 1 (90.5 off) and the
    ''' second at index 0 (|135 + 134.4 − 360| = 90.6), giving False.
    ''' </summary>
    Private Shared Function IsSameShapeByAnle(listconerAngle As List(Of Double), Angles As Double()) As Boolean
        '是否为零
        If listconerAngle Is Nothing Or Angles Is Nothing Then
            Return False
        End If
        ' Lists of different lengths never match; two empty lists do match, because both loops are
        ' skipped and i stays 0, which is greater than −1.
        If listconerAngle.Count <> Angles.Length Then
            Return False
        End If
        Dim i As Integer = 0
        '第一种角度的比较方式
        For i = 0 To listconerAngle.Count - 1
            '比较精确到1度
            If Math.Abs(Angles(i) - listconerAngle(i)) > 1 Then
                Exit For
            End If
        Next
        ' A For loop that finishes without Exit For leaves i at Count, one past the last index,
        ' while an early exit leaves it in range; this test tells a full match from a break.
        If i > listconerAngle.Count - 1 Then
            Return True
        End If
        '第二种方式比较角度
        For i = 0 To listconerAngle.Count - 1
            ' For the complement form, a 135 template against a measured 225.4 gives |135 + 225.4
            ' − 360| = 0.4, within tolerance.
            If Math.Abs(Angles(i) + listconerAngle(i) - 360) > 1 Then
                Exit For
            End If
        Next
        If i > listconerAngle.Count - 1 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds a UnionBlock from consecutive point pairs, so n points give n − 1 segments and fewer
    ''' than two points give an empty union; SetUnionDblMbr runs once all pieces are added.
    ''' </summary>
    Private Function ConstructGraphy(listpt As List(Of PointDouble)) As GraphicsBlock
        Dim AreGraphy As New UnionBlock
        AreGraphy.data = New Collection
        For i = 0 To listpt.Count - 2
            Dim entgraphy As GraphicsBlock = LayerObjectClass.ConstructGraphy(listpt(i), listpt(i + 1))
            AreGraphy.data.Add(entgraphy)
        Next

        LayerObjectClass.SetUnionDblMbr(AreGraphy)
        Return AreGraphy
    End Function

    ''' <summary>
    ''' 求连接点，连接角度，线的长度:已经考虑了空间的问题
    ''' </summary>
    ''' <param name="rebar"></param>
    ''' <param name="listObj"></param>
    ''' <param name="listpt"></param>
    ''' <param name="listConerAngle"></param>
    ''' <param name="listLen"></param>
    ''' <param name="isCenter"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetPsInfo(rebar As Rebar, listObj As List(Of GraphicsBlock), ByRef listpt As List(Of PointDouble), ByRef listConerAngle As List(Of Double), ByRef listLen As List(Of rebarLengthData), isCenter As Boolean)
        ' Turns an ordered chain of GraphicsBlock pieces into corner points, one corner angle per
        ' join and one rebarLengthData per piece in millimetres, keeping listLen(k) paired with
        ' listObj(k). A Nothing or empty chain returns at once and leaves all three ByRef outputs
        ' as the caller passed them.
        If listObj Is Nothing OrElse listObj.Count = 0 Then Exit Sub

        '求出拐点的坐标
        Dim line1 = listObj(0)
        '设置钢筋长度
        Dim rebarLineLen As Double = line1.CalcLen
        '得到钢筋直径
        Dim rebarRadius As Double = 0
        ' The diameter comes from the named parameter in feet and is converted to millimetres,
        ' rounded to three places with halves away from zero; without the parameter it stays 0 and
        ' the arc ratio below remains 1.
        If rebar.GetParameters("钢筋直径") IsNot Nothing AndAlso rebar.GetParameters("钢筋直径").Count > 0 Then
            rebarRadius = Math.Round(rebar.GetParameters("钢筋直径")(0).AsDouble * 304.8, 3, MidpointRounding.AwayFromZero)
        End If
        ' The outputs are replaced rather than appended to, so callers always receive fresh lists.
        listpt = New List(Of PointDouble)
        listLen = New List(Of rebarLengthData)
        listConerAngle = New List(Of Double)

        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble
        ' The first piece contributes both endpoints and each later piece adds one, so listpt ends
        ' with listObj.Count + 1 points.
        line1.GetBegEndPoint(pt1, pt2)
        listpt.Add(pt1)
        listpt.Add(pt2)
        listLen.Add(New rebarLengthData() With {.length = Math.Round(rebarLineLen, 3, MidpointRounding.AwayFromZero)})
        For i = 1 To listObj.Count - 1
            Dim line_1 = listObj(i - 1)
            Dim line_2 As New PointDouble
            Dim line_3 As New PointDouble
            line_1.GetBegEndPoint(line_2, line_3)

            Dim line4 = listObj(i)
            Dim line_5 As New PointDouble
            Dim line_6 As New PointDouble
            line4.GetBegEndPoint(line_5, line_6)
            Dim p1 As New PointDouble
            Dim p2 As New PointDouble
            Dim p3 As New PointDouble

            ' The shared endpoint is found by testing begin/begin, begin/end and end/begin in
            ' turn; p2 becomes the corner, p1 the far end of the previous piece and p3 the current
            ' piece's far end. The Else branch covers the end/end join, taking the previous end as
            ' the corner and the current begin as p3.
            If ComponentMath.IsSamePoint(line_2, line_5) Then
                p1 = line_3
                p3 = line_6

                p2 = line_2

            ElseIf ComponentMath.IsSamePoint(line_2, line_6) Then
                p1 = line_3
                p3 = line_5

                p2 = line_2
            ElseIf ComponentMath.IsSamePoint(line_3, line_5) Then
                p1 = line_2
                p3 = line_6

                p2 = line_3

            Else
                p1 = line_2
                p3 = line_5

                p2 = line_3

            End If
            Dim curpt = p3

            ' The angle at p2 between p1 and p3 is stored exactly as ComponentMath returns it;
            ' IsSameShapeByAnle later compares these values with degree templates.
            Dim anglerad = ComponentMath.GetTowLinesAngle(p1, p3, p2)

            listConerAngle.Add(anglerad)

            listpt.Add(curpt)

            pt1 = pt2
            pt2 = curpt
            ' An arc's radius is derived from its DblMbr. Radii above 130 are stored as the arc
            ' length scaled by (d/2 + R)/R, so d = 20 and R = 200 give 1.05; radii of 130 or less
            ' are stored as a marker entry with isMere set.
            If TypeOf line4 Is ArcBlock Then
                Dim R = ComponentMath.GetRadiusByMbr(line4.DblMbr)

                Dim ratio As Double = 1.0
                If rebarRadius > 0 Then
                    ratio = (rebarRadius / 2 + R) / R
                End If

                If R > 130 Then
                    listLen.Add(New rebarLengthData With {.length = line4.CalcLen * ratio})
                Else

                    ' A small arc's entry holds R when isCenter is set and half the diameter
                    ' otherwise: R = 50 and d = 20 store 50 or 10.
                    If isCenter Then
                        listLen.Add(New rebarLengthData With {.length = R, .isMere = True})
                    Else
                        listLen.Add(New rebarLengthData With {.length = rebarRadius / 2, .isMere = True})
                    End If
                End If
                Dim leng = line4.CalcLen * ratio

            Else
                ' Straight pieces are rounded to whole millimetres by CInt, halves going to even.
                listLen.Add(New rebarLengthData With {.length = CInt(line4.CalcLen)})
            End If

        Next

        '处理下小圆弧的连接问题

        For i = 1 To listObj.Count - 1
            ' The second pass lets each small arc add to its straight neighbours the extra length
            ' from GetRebarLienLength, so the straights' entries carry the rounded-off corner.
            ' listObj(i + 1) is read without a bounds check, so a small arc must never be the
            ' final piece.
            Dim line1Arg = listObj(i)
            If TypeOf line1Arg Is ArcBlock Then
                Dim R = ComponentMath.GetRadiusByMbr(line1Arg.DblMbr)
                ' Uses the same 130 cutoff as the first pass, so exactly the arcs stored with
                ' isMere above are handled here.
                If R <= 130 Then
                    '拐角有小圆弧

                    Dim objline = listObj(i - 1)
                    Dim areObj = listObj(i)
                    Dim objline_1 = listObj(i + 1)
                    ' Only PolyLineBlock neighbours are extended; an arc beside a small arc gets
                    ' nothing added. listLen(i − 1) and listLen(i + 1) line up because each piece
                    ' owns the entry at its own index.
                    If TypeOf objline Is PolyLineBlock Then
                        listLen(i - 1).length += GetRebarLienLength(objline, areObj, R)
                    End If

                    If TypeOf objline_1 Is PolyLineBlock Then
                        listLen(i + 1).length += GetRebarLienLength(objline_1, areObj, R)
                    End If
                End If

            End If
        Next


    End Sub

    ''' <summary>
    ''' Returns how much a straight piece must grow to reach a point tied to the arc. The arc origin
    ''' is moved R along the piece's direction to pt4, and NormalLineInterSect gives ptclip from pt4
    ''' and the piece's line extended 10R beyond both ends. The result is the longer of the
    ''' distances from ptclip to each end minus the piece length: for a 500 piece with ptclip 40
    ''' past pt2 that is 540 − 500 = 40; with ptclip 480 from pt1 it is |480 − 500| = 20.
    ''' </summary>
    Private Shared Function GetRebarLienLength(objline As GraphicsBlock, areobj As GraphicsBlock, R As Double) As Double
        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble

        objline.GetBegEndPoint(pt1, pt2)
        Dim Angle = ComponentMath.GetLineAngle(pt2, pt1)
        Dim pt3 = ComponentMath.GetOriginPtByMbr(areobj.DblMbr)

        Dim pt4 = ComponentMath.GetExtendPt(pt3, Angle, R)

        Dim pt5 = ComponentMath.GetExtendPt(pt1, Angle, R * 10)

        Dim pt6 = ComponentMath.GetExtendPt(pt2, Angle, -(R * 10))


        Dim ptclip = ComponentMath.NormalLineInterSect(pt4, pt5, pt6)
        Dim leng1 = LayerObjectClass.ConstructGraphy(ptclip, pt1)

        Dim leng2 = LayerObjectClass.ConstructGraphy(ptclip, pt2)

        If leng1.CalcLen > leng2.CalcLen Then
            Return Math.Abs(leng1.CalcLen - objline.CalcLen)
        Else
            Return Math.Abs(leng2.CalcLen - objline.CalcLen)
        End If

    End Function

    ''' <summary>
    ''' 求连接点，连接角度，线的长度:已经考虑了空间的问题
    ''' </summary>
    ''' <param name="rebar"></param>
    ''' <param name="listObj"></param>
    ''' <param name="listpt"></param>
    ''' <param name="listConerAngle"></param>
    ''' <param name="listLen"></param>
    ''' <param name="isCenter"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetGjPsInfo(rebar As Rebar, listObj As List(Of GraphicsBlock), ByRef listpt As List(Of PointDouble), ByRef listConerAngle As List(Of Double), ByRef listLen As List(Of rebarLengthData), isCenter As Boolean)
        ' Builds lengths for a closed stirrup: even-indexed pieces get a length and odd ones 0,
        ' and when isCenter is False the first and eleventh entries are replaced by a hook length.
        ' Entries are appended to the caller's listLen, which must already exist; listpt and
        ' listConerAngle are left untouched.
        If listObj Is Nothing OrElse listObj.Count = 0 Then Exit Sub

        Dim rebarRadius As Double = 0
        If rebar.GetParameters("钢筋直径") IsNot Nothing AndAlso rebar.GetParameters("钢筋直径").Count > 0 Then
            rebarRadius = Math.Round(rebar.GetParameters("钢筋直径")(0).AsDouble * 304.8, 3, MidpointRounding.AwayFromZero)
        End If

        '得到样式
        Dim lenType As Parameter
        lenType = rebar.LookupParameter("样式")
        ' Without the style parameter the style defaults to the value that selects the first
        ' branch below.
        Dim rebarStyle = "标准"
        If lenType IsNot Nothing Then
            rebarStyle = lenType.AsValueString
        End If

        ' The type and hook are read through FuncIxreVik.PubModule.doc, which has to be the document
        ' holding this rebar.
        Dim efect As Element = FuncIxreVik.PubModule.doc.GetElement(rebar.GetTypeId)
        Dim bendDiam As Double

        '得到钢筋的弯曲直径
        If rebarStyle = "标准" Then
            ' bendDiam is the bend diameter as a multiple of the bar diameter: 40 mm over 10 mm
            ' gives 4. If the diameter parameter was missing rebarRadius is 0 and the Double
            ' division gives Infinity, or NaN for 0/0, instead of throwing.
            lenType = efect.LookupParameter("标准弯钩弯曲直径")
            If lenType IsNot Nothing Then
                bendDiam = Math.Round(lenType.AsDouble * 304.8, 3, MidpointRounding.AwayFromZero) / rebarRadius
            End If
        Else
            ' Other styles read the bend diameter from a different type parameter; if neither
            ' lookup succeeds bendDiam stays 0.
            lenType = efect.LookupParameter("镫筋/ 箍筋直径")
            If lenType IsNot Nothing Then
                bendDiam = Math.Round(lenType.AsDouble * 304.8, 3, MidpointRounding.AwayFromZero) / rebarRadius
            End If
        End If

        Dim Angle As Double = 0
        Dim curF1 As Parameter
        curF1 = rebar.LookupParameter("起点的弯钩")


        Dim bianjuxie = 0.0
        If curF1 IsNot Nothing Then
            Dim elem = FuncIxreVik.PubModule.doc.GetElement(curF1.AsElementId)
            If elem IsNot Nothing Then

                ' Both hook parameters are read without a Nothing check, so the hook element must
                ' carry both names. Angle is the raw AsDouble value, which Revit stores for angles
                ' in radians.
                lenType = elem.LookupParameter("弯钩角度")
                Angle = lenType.AsDouble

                lenType = elem.LookupParameter("延伸乘数")
                bianjuxie = lenType.AsDouble
            End If
        End If

        ' juxing = θ(R + d/2) − (R + d) + m·d with R = bendDiam/2·d and m the 延伸乘数 value. With d =
        ' 10, a 40 mm bend diameter (R = 20), θ = 3π/4 and m = 10 it is 2.356 × 25 − 30 + 100 ≈
        ' 128.9.
        Dim juxing = Angle * (bendDiam / 2 * rebarRadius + rebarRadius / 2) - (bendDiam / 2 * rebarRadius + rebarRadius) + bianjuxie * rebarRadius

        '求出拐点的坐标
        Dim linexx = listObj(2)
        ' Pieces 2 and 4 are intersected by GetTowGraphyPt, so at least five pieces are required.
        Dim lineyy = listObj(4)

        Dim ptclip = LayerObjectClass.GetTowGraphyPt(linexx, lineyy)

        Dim pt1c = New PointDouble
        Dim pt2c = New PointDouble
        linexx.GetBegEndPoint(pt1c, pt2c)
        Dim Bordlen As Double = 0
        ' When isCenter is False, Bordlen is the distance from that intersection to the nearer end
        ' of piece 2; it is added twice to every even piece below. With isCenter it stays 0.
        If Not isCenter Then
            Bordlen = ComponentMath.CalcDistance(ptclip, pt1c)
            Dim v2 = ComponentMath.CalcDistance(ptclip, pt2c)
            Bordlen = Math.Min(Bordlen, v2)
        End If
        For i = 0 To listObj.Count - 1
            Dim obj1 = listObj(i)
            Dim lenobj1 As New rebarLengthData
            ' Even pieces get their own length plus 2·Bordlen plus one diameter, e.g. 400 + 2 × 15
            ' + 10 = 440; odd pieces are stored as 0.
            If i Mod 2 = 0 Then
                lenobj1.length = obj1.CalcLen + Bordlen * 2 + rebarRadius
            Else
                lenobj1.length = 0
            End If

            listLen.Add(lenobj1)
        Next
        If Not isCenter Then
            ' Indexes 0 and 10 are overwritten, so eleven pieces are required in this branch,
            ' matching the ten corners IsGJObj checks for.
            listLen(0) = New rebarLengthData With {.length = juxing}
            listLen(10) = New rebarLengthData With {.length = juxing}
        End If
    End Sub
    ''' <summary>
    ''' Three-dimensional distance between two Revit points converted from feet to millimetres: (0,
    ''' 0, 0) to (1, 0, 0) gives 304.8.
    ''' </summary>
    Private Function CalcDistance(pt1 As XYZ, pt2 As XYZ) As Double
        Dim x = pt1.X - pt2.X
        Dim y = pt1.Y - pt2.Y
        Dim z = pt1.Z - pt2.Z
        Return Math.Sqrt(x * x + y * y + z * z) * 304.8
    End Function
    ''' <summary>
    ''' Exchange sort that orders ps ascending and moves pt in step so each point stays with its
    ''' key; both arrays must have the same length and at least one element, since ps(0) and pt(0)
    ''' are read first. {30, 10, 20} becomes {10, 20, 30} with the points reordered alike.
    ''' </summary>
    Private Sub sort(ByRef ps() As Integer, ByRef pt() As PointDouble)
        Dim k As Integer = 0
        Dim f As PointDouble

        k = ps(0)
        f = pt(0)
        For i = 0 To ps.Length - 2
            For j = i + 1 To ps.Length - 1

                If ps(i) > ps(j) Then
                    k = ps(j)
                    f = pt(j)

                    ps(j) = ps(i)
                    pt(j) = pt(i)

                    ps(i) = k
                    pt(i) = f
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Derives an angle in degrees from three points: the ends of the first curve after index 0
    ''' that has extent in plan, and the first later endpoint that lies off that plan line, ordered
    ''' by height in millimetres. Results are: Angle unchanged for an empty list, 90 when no
    ''' off-line point is found, 0 when all three heights agree, and otherwise an arctangent of
    ''' height over plan distance.
    ''' </summary>
    Private Sub GetPlaneTipAngle(listcurve As List(Of Curve), ByRef Angle As Double)
        If listcurve Is Nothing OrElse listcurve.Count < 1 Then Return


        ' Angle is preset to −2, so any exit before a value is computed reports −2.
        Angle = -2

        Dim len1lastpt As New PointDouble
        Dim len1endpt As New PointDouble

        Dim lenpt2 As XYZ = Nothing
        Dim lenpt3 As XYZ = Nothing
        Dim clippt As XYZ = Nothing


        Dim plane1pt1 As New PointDouble
        Dim plane1pt2 As New PointDouble

        Dim flag As Boolean = False
        For i = 1 To listcurve.Count - 1
            Dim len1 As Curve = listcurve(i)

            Dim len1Stpt As XYZ = len1.GetEndPoint(0)
            Dim len1endpt_ As XYZ = len1.GetEndPoint(1)
            If Not flag Then
                ' A curve whose ends differ by less than 0.001 feet in both X and Y has no extent
                ' in plan and is skipped; the first one that does defines the reference line.
                If Math.Abs(len1Stpt.X - len1endpt_.X) >= 0.001 OrElse Math.Abs(len1Stpt.Y - len1endpt_.Y) >= 0.001 Then
                    flag = True

                    lenpt2 = len1Stpt
                    lenpt3 = len1endpt_
                    plane1pt1 = New PointDouble(lenpt2.X * 304.8, lenpt2.Y * 304.8)
                    plane1pt2 = New PointDouble(lenpt3.X * 304.8, lenpt3.Y * 304.8)

                Else
                    Continue For
                End If
            Else
                Dim pt3 = New PointDouble(len1Stpt.X * 304.8, len1Stpt.Y * 304.8)
                ' Later endpoints are tested against that line in millimetres, start point first;
                ' the first one off it becomes the third point and ends the search.
                If Not ComponentMath.IsOnLine(pt3, plane1pt1, plane1pt2) Then
                    clippt = len1Stpt
                    Exit For
                Else
                    Dim pt4 = New PointDouble(len1endpt_.X * 304.8, len1endpt_.Y * 304.8)
                    If Not ComponentMath.IsOnLine(pt4, plane1pt1, plane1pt2) Then
                        clippt = len1endpt_
                        Exit For
                    End If
                End If

            End If

        Next

        If clippt Is Nothing Then
            Angle = 90
            Exit Sub
        End If


        Dim ptnewclip = clippt
        Dim ints(2) As Integer
        Dim pts(2) As PointDouble
        ' Heights are converted to millimetres and rounded into Integers, so differences under
        ' half a millimetre disappear before the comparisons below.
        ints(0) = lenpt2.Z * 304.8
        pts(0) = New PointDouble(lenpt2.X * 304.8, lenpt2.Y * 304.8)

        ints(1) = lenpt3.Z * 304.8
        pts(1) = New PointDouble(lenpt3.X * 304.8, lenpt3.Y * 304.8)


        ints(2) = ptnewclip.Z * 304.8
        pts(2) = New PointDouble(ptnewclip.X * 304.8, ptnewclip.Y * 304.8)
        sort(ints, pts)


        ' After sorting, ints(0) is the lowest height and ints(2) the highest; equal extremes mean
        ' all three points are level.
        If ints(0) = ints(2) Then
            Angle = 0
            Exit Sub
        End If

        Dim Mlen = ints(1) - ints(0)
        Dim Mlen1 = ints(2) - ints(1)

        ' When the two upper points share a height, the angle is the arctangent of the lower step
        ' over the plan distance from the lowest point to the line through the other two: a 100 mm
        ' step over 100 mm gives 45 degrees.
        If Mlen1 = 0 Then
            '处理平面内线平行的情况
            Dim normalpt = ComponentMath.NormalLineInterSect(pts(0), pts(1), pts(2))
            Dim Vlen = ComponentMath.GetPtToLine(pts(1), pts(2), pts(0))
            pts(1) = normalpt
            Angle = Math.Atan(Mlen / Vlen) * 180 / Math.PI
            Exit Sub
        End If

        '根据两条线进行划分
        Dim lenDist As Double = ComponentMath.CalcDistance(pts(1), pts(2))
        ' The plan distance from the middle to the top point is scaled by the ratio of the height
        ' steps, so steps of 100 and 200 over 400 mm give 200; pts(1) is then moved by GetExtendPt
        ' using that distance rounded to an integer.
        lenDist = Mlen / Mlen1 * lenDist
        pts(1) = ComponentMath.GetExtendPt(pts(2), pts(1), CInt(lenDist))

        '求在平面中是夹角角度
        Dim Angle1 = ComponentMath.GetTowLinesAngle(pts(2), pts(0), pts(1))
        ' A plan angle within 0.1 of 0 or 180 leaves no usable opposite side, so the routine exits
        ' with Angle still at −2.
        If Math.Abs(Angle1 - 180) < 0.1 Or Math.Abs(Angle1 - 0) < 0.1 Then
            Exit Sub
        End If
        If Angle1 > 180 Then
            Angle1 = 360 - Angle1
        End If
        '求这个角度的对边
        lenDist = ComponentMath.CalcDistance(pts(2), pts(1))

        ' The opposite side is sin(Angle1) times the plan distance from pts(2) to pts(1); the
        ' final angle is the arctangent of the total rise over it, so a 300 mm rise over 300 mm
        ' gives 45 degrees.
        lenDist = Math.Sin(Angle1 / 180 * Math.PI) * lenDist

        Angle = Math.Atan((Mlen + Mlen1) / lenDist) * 180 / Math.PI

    End Sub


End Class
