' Shows a set of graphics blocks on a CAD canvas and lets the user add dimension annotations to
' them. Load builds the CadCore with a background layer and two working layers, then copies the
' supplied blocks onto the working layer fno, rebuilding arcs with mirrored angles. Dimensioning
' is a click-driven state machine: Button1 arms it, left clicks collect reference points into
' towPs or ArcPs, mouse moves preview the offset shape in screen space through SetPs and
' DrawSizeLen, and the last click stores the shape and its measured label through ApendSizeLen.
' The fields typestyle, state and MouseFlag and the point arrays are the state these handlers
' share; the view reset uses a cached bounding rectangle of the original blocks.
Imports CadLib
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports RevitCXConversionLib
Imports CxFmCommon
Public Class DrawGraphydlg
    Private srcCad As CadLib.CadCore
    ''' <summary>
    ''' Must be assigned before the form loads, because Load draws every element and ObjMbr computes
    ''' its bounds from this array.
    ''' </summary>
    Public graphys() As CadLib.GraphicsBlock
    ''' <summary>
    ''' Working layer id that every drawn block, dimension shape and label is appended to.
    ''' </summary>
    Private fno As Integer = 0
    ''' <summary>
    ''' Only the value 1, set by Button1, lets ComponentLeftClick react to clicks.
    ''' </summary>
    Private typestyle As Integer = 0
    ''' <summary>
    ''' 0 selects the two-point linear dimension in ComponentLeftClick and SetPs; any other value
    ''' selects the three-point arc branch.
    ''' </summary>
    Private state As Integer = 0
    ''' <summary>
    ''' True after the reference points are captured and before the confirming click; while it is
    ''' true, mouse moves draw a live preview.
    ''' </summary>
    Private MouseFlag As Boolean = False
    ''' <summary>
    ''' Start and end of the measured segment for a linear dimension; their distance becomes the
    ''' label value.
    ''' </summary>
    Private towPs(1) As CadLib.PointDouble
    ''' <summary>
    ''' Three traced points that define the circle of an arc dimension.
    ''' </summary>
    Private ArcPs(2) As CadLib.PointDouble
    ''' <summary>
    ''' Text size used by AddFont for linear dimension labels; arc labels use a fixed 120 instead.
    ''' </summary>
    Private FontSize As Integer = 160
    ''' <summary>
    ''' Seed for GetNextId, which increments before returning, so the first fid handed out is 2.
    ''' </summary>
    Private NextId As Integer = 1
    ''' <summary>
    ''' Lazily filled cache behind ObjMbr; it stays Nothing until the first read.
    ''' </summary>
    Private _ObjMbr As CadLib.MBRVar = Nothing
    Private Sub DefindAreaDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' InitForm creates srcCad, so it must run before any other call here that uses the CAD
        ' object.
        InitForm(Me, Me.pnlsrc)
        fno = srcCad.GetRealFno(1, 98)
        InitLayer1(srcCad, SysPath & "\data\default\")
        ' Copies the input blocks onto layer fno before the view is fitted to that layer.
        Drawgraphy(graphys)
        srcCad.ViewAll(New Integer() {fno})
        srcCad.SetTipInfo(4)
        srcCad.SetTool(2)
    End Sub
    ''' <summary>
    ''' Each appended object gets a fresh fid from this counter; a dimension shape and its label
    ''' share one fid because both are appended with the same record.
    ''' </summary>
    Private Function GetNextId() As Integer
        NextId += 1
        Return NextId
    End Function
    ''' <summary>
    ''' Appends each block to layer fno with its own record. An ArcBlock is rebuilt from its
    ''' bounding box (centre and radius) with angles mirrored as 360 minus the original and start
    ''' and end swapped. For example, StartAng 30 and EndAng 120 give 240 and 330. A UnionBlock is
    ''' split into arcs, rebuilt the same way, and its other parts, then reassembled. Any other
    ''' block is appended as it is. The pen code of the source is copied to rebuilt blocks.
    ''' </summary>
    Private Sub Drawgraphy(graphys() As CadLib.GraphicsBlock)
        Dim dd As Integer = graphys.Length - 1
        For i As Integer = 0 To dd
            Dim rec As New CadLib.GraphyRec
            rec.fid = GetNextId()
            Dim p As Integer = graphys(i).PenCode
            If TypeOf graphys(i) Is CadLib.ArcBlock Then
                Dim tempOriginPt As PointDouble = GetOriginPtByMbr(graphys(i).DblMbr)
                Dim TempRadius As Double = GetRadiusByMbr(graphys(i).DblMbr)
                Dim tempEndAng As Double = 360 - CType(graphys(i), CadLib.ArcBlock).EndAng
                Dim TempStartAng As Double = 360 - CType(graphys(i), CadLib.ArcBlock).StartAng
                Dim graphy As CadLib.GraphicsBlock = ConstructGraphy(tempOriginPt, _
                                                                 TempRadius, _
                                                                 tempEndAng, _
                                                                 TempStartAng)
                graphy.PenCode = p
                srcCad.AppendObject(fno, graphy, rec)
            ElseIf TypeOf graphys(i) Is CadLib.UnionBlock Then
                Dim TempLs() As CadLib.PolyLineBlock = Nothing
                Dim TempArcs() As CadLib.ArcBlock = Nothing
                Dim tempGraphy As CadLib.GraphicsBlock
                ' UnionBlock.data is a 1-based collection, hence the loop from 1 to Count.
                Dim CurCount As Integer = CType(graphys(i), CadLib.UnionBlock).data.Count
                For j As Integer = 1 To CurCount
                    Dim tempobj As CadLib.GraphicsBlock = CType(graphys(i), CadLib.UnionBlock).data.Item(j)
                    If TypeOf tempobj Is CadLib.ArcBlock Then
                        Dim tempOriginPt As PointDouble = GetOriginPtByMbr(tempobj.DblMbr)
                        Dim TempRadius As Double = GetRadiusByMbr(tempobj.DblMbr)
                        Dim tempEndAng As Double = 360 - CType(tempobj, CadLib.ArcBlock).EndAng
                        Dim TempStartAng As Double = 360 - CType(tempobj, CadLib.ArcBlock).StartAng
                        Dim graphy As CadLib.GraphicsBlock = ConstructGraphy(tempOriginPt, _
                     TempRadius, _
                     tempEndAng, _
                     TempStartAng)
                        ' The arrays grow by one slot per item; they stay Nothing when the union
                        ' has no parts of that kind, and both are passed as they are to
                        ' ConstructGraphy.
                        If TempArcs Is Nothing Then
                            ReDim TempArcs(0)
                        Else
                            ReDim Preserve TempArcs(UBound(TempArcs) + 1)
                        End If
                        TempArcs(UBound(TempArcs)) = graphy
                    Else
                        If TempLs Is Nothing Then
                            ReDim TempLs(0)
                        Else
                            ReDim Preserve TempLs(UBound(TempLs) + 1)
                        End If
                        TempLs(UBound(TempLs)) = tempobj
                    End If

                Next
                tempGraphy = ConstructGraphy(TempLs, TempArcs)
                tempGraphy.PenCode = p
                srcCad.AppendObject(fno, tempGraphy, rec)
            Else
                srcCad.AppendObject(fno, graphys(i), rec)

            End If
        Next
    End Sub
    ''' <summary>
    ''' Single-block overload: appends without any arc angle conversion.
    ''' </summary>
    Private Sub Drawgraphy(graphy As CadLib.GraphicsBlock)
        Dim rec As New CadLib.GraphyRec
        rec.fid = GetNextId()
        srcCad.AppendObject(fno, graphy, rec)
    End Sub
    ''' <summary>
    ''' Binds a new CadCore to the given form and panel and loads the empty background layer "back"
    ''' with id 10000. It returns False without wiring mouse events if that layer cannot be added.
    ''' The handlers registered here drive all the interactive dimensioning.
    ''' </summary>
    Function InitForm(ByRef drawForm As System.Windows.Forms.Form, ByRef drawPanel As System.Windows.Forms.Panel) As Boolean

        srcCad = New CadLib.CadCore

        srcCad.SetGraphyObj(drawForm, drawPanel)

        If Not srcCad.AddLayer(SysPath & "\data\default\CadEmpty.DAM", "back", 10000) Then
            MsgBox("Add CadEmpty Layer error")
            Return False
        End If
        AddHandler srcCad.ComponentLeftClick, AddressOf ComponentLeftClick

        AddHandler srcCad.ComponentMouseMove, AddressOf ComponentMouseMove

        drawPanel.Focus()
        srcCad.Repaint()
        Return True
    End Function

    ''' <summary>
    ''' Creates and registers layers 100099 and 100098 in the given folder. Each gets the same
    ''' 19-entry pen colour table and 3 brushes and is marked selected with labels off. Pen 1 is
    ''' white, and the dimension texts use it. If adding a layer fails, a message is shown and any
    ''' layers still left in the list are skipped.
    ''' </summary>
    Private Sub InitLayer1(ByRef CadObj As CadLib.CadCore, ByVal projectpath As String)
        Dim LayerParam As CadLib.GLayer
        LayerParam = New CadLib.GLayer
        Dim layers() As Integer = {99, 98}
        For Each layer As Integer In layers
            ' Layer ids are offset by 100000, so the files are named 100099.DAM and 100098.DAM
            ' under projectpath.
            Dim cid As Integer = 100000 + layer

            CadObj.CreateLayerFile(projectpath, cid)
            If Not CadObj.AddLayer(projectpath & cid & ".DAM", CStr(cid), cid) Then
                MsgBox("增加轴网图层不成功!", MsgBoxStyle.Information)
                Exit Sub
            End If
            LayerParam.Selected = True
            LayerParam.UseLayerStyle = False
            '初始化图层的颜色及花图
            CadObj.AddLayerColor(cid, 1, 255, 255, 255, 1)
            CadObj.AddLayerColor(cid, 2, 255, 0, 0, 1)
            CadObj.AddLayerColor(cid, 3, 0, 255, 0, 1)
            CadObj.AddLayerColor(cid, 4, 30, 144, 255, 1)
            CadObj.AddLayerColor(cid, 5, 255, 0, 255, 1)
            CadObj.AddLayerColor(cid, 6, 255, 255, 0, 1)
            CadObj.AddLayerColor(cid, 7, 255, 153, 18, 1)
            CadObj.AddLayerColor(cid, 8, 127, 255, 212, 1)
            CadObj.AddLayerColor(cid, 9, 255, 187, 255, 1)
            CadObj.AddLayerColor(cid, 10, 255, 250, 205, 1)
            CadObj.AddLayerColor(cid, 11, 255, 100, 180, 1)
            CadObj.AddLayerColor(cid, 12, 255, 114, 86, 1)
            CadObj.AddLayerColor(cid, 13, 255, 228, 181, 1)
            CadObj.AddLayerColor(cid, 14, 151, 255, 255, 1)
            CadObj.AddLayerColor(cid, 15, 255, 62, 150, 1)
            CadObj.AddLayerColor(cid, 16, 84, 255, 159, 1)
            CadObj.AddLayerColor(cid, 17, 248, 248, 255, 1)
            CadObj.AddLayerColor(cid, 18, 171, 130, 255, 1)
            CadObj.AddLayerColor(cid, 19, 255, 225, 255, 1)

            CadObj.AddLayerBrush(cid, 1, 2, 255, 255, 255, 255, 255, 255)
            CadObj.AddLayerBrush(cid, 2, 2, 255, 0, 0, 255, 0, 0)
            CadObj.AddLayerBrush(cid, 3, 2, 0, 255, 0, 0, 255, 0)

            LayerParam.NeedLabel = False

            CadObj.SetLayerInfo(cid, LayerParam)
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the working layers: deletes layer fno together with its content, then recreates
    ''' both layers from the project path.
    ''' </summary>
    Sub InitLayer(ByVal CadObj As CadLib.CadCore, ByVal ProjectPath As String)
        CadObj.DelLayer(fno, True)
        InitLayer1(CadObj, ProjectPath)

    End Sub
    ''' <summary>
    ''' Two-phase picking. While MouseFlag is False, clicks accumulate in srcCad.TraceReal until 2
    ''' points (linear) or 3 points (arc) exist; these are copied out, the trace is cleared and tool
    ''' 4 is set so the next click only positions the offset. With MouseFlag True, that click's
    ''' point builds the final shape, which is stored and the tool state is reset.
    ''' </summary>
    Private Sub ComponentLeftClick(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)

        If typestyle = 1 Then
            If state = 0 Then
                If Not MouseFlag Then
                    ' After the first click only the tip text changes; the second click completes
                    ' the segment. Other trace lengths are ignored.
                    If srcCad.TraceReal.Length = 1 Then
                        towPs(0) = srcCad.TraceReal(0)
                        srcCad.SetStatusTip("下一点[画圆弧输入A]回车结束")
                        Exit Sub
                    ElseIf srcCad.TraceReal.Length = 2 Then
                        towPs(1) = srcCad.TraceReal(1)
                        srcCad.ResetTracePS()
                        srcCad.SetTool(4)
                        MouseFlag = True
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                Else
                    ' NewStep is called before the shape and label are appended, marking the start
                    ' of a new edit step.
                    srcCad.NewStep()
                    Dim TempObj As GraphicsBlock = Nothing
                    SetPs(srcCad.TraceReal(0), TempObj)
                    ApendSizeLen(TempObj)
                    MouseFlag = False
                    SetInitState()
                    srcCad.Repaint()
                End If
            Else
                If Not MouseFlag Then
                    If srcCad.TraceReal.Length = 3 Then
                        ArcPs(0) = srcCad.TraceReal(0)
                        ArcPs(1) = srcCad.TraceReal(1)
                        ArcPs(2) = srcCad.TraceReal(2)
                        srcCad.ResetTracePS()
                        srcCad.SetTool(4)
                        MouseFlag = True
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                Else
                    srcCad.NewStep()
                    Dim TempObj As GraphicsBlock = Nothing
                    SetPs(srcCad.TraceReal(0), TempObj)
                    ApendSizeLen(TempObj)
                    MouseFlag = False
                    SetInitState()
                    srcCad.Repaint()
                End If
            End If
        Else
        End If

    End Sub
    ''' <summary>
    ''' Draws the live preview directly on the screen Graphics, not on a layer, so it is redrawn
    ''' with each mouse move. Real coordinates are converted with RealToSrc. A polyline gets its
    ''' rounded towPs length written at the middle of the offset segment ps(1)–ps(2). A union gets
    ''' its two extension lines, the arc and the arc length.
    ''' </summary>
    Private Sub DrawSizeLen(ByVal obj As CadLib.GraphicsBlock)
        If obj Is Nothing Then Exit Sub
        If TypeOf obj Is CadLib.PolyLineBlock Then
            Dim ps() As PointDouble = Nothing
            ps = CType(obj, CadLib.PolyLineBlock).ps
            For i As Integer = 0 To ps.Length - 1
                ps(i) = srcCad.RealToSrc(ps(i))
            Next
            Dim ps1() As System.Drawing.Point = Nothing
            PsDblToPs(ps, ps1)
            srcCad.g.DrawLines(Pens.White, ps1)
            ' The label is the distance between the picked points, not the offset line, so it does
            ' not change as the cursor moves.
            Dim TempSize As Double = CalcDistance(towPs(0), towPs(1))
            Using font1 As New Font("arial", 10)
            srcCad.g.DrawString(CType(TempSize, Integer), font1, Brushes.White, (ps(2).X + ps(1).X) / 2, (ps(2).Y + ps(1).Y) / 2)
            End Using
        Else
            Dim secOriginPt As New PointDouble
            Dim secRadius As Double = 0
            Dim tempArcStartAng As Double = 0
            Dim tempArcEndAng As Double = 0
            Dim TempLs() As CadLib.PointDouble = Nothing
            Dim LsObj As CadLib.GraphicsBlock = Nothing
            For j As Integer = 1 To CType(obj, CadLib.UnionBlock).data.Count
                LsObj = CType(obj, CadLib.UnionBlock).data.Item(j)
                If TypeOf LsObj Is CadLib.PolyLineBlock Then
                    If TempLs Is Nothing Then
                        ReDim TempLs(1)
                    Else
                        ReDim Preserve TempLs(UBound(TempLs) + 2)
                    End If
                    TempLs(UBound(TempLs) - 1) = CType(LsObj, CadLib.PolyLineBlock).ps(0)
                    TempLs(UBound(TempLs)) = CType(LsObj, CadLib.PolyLineBlock).ps(1)
                Else
                    secOriginPt = GetOriginPtByMbr(LsObj.DblMbr)
                    secRadius = GetRadiusByMbr(LsObj.DblMbr)

                    tempArcEndAng = 360 - CType(LsObj, CadLib.ArcBlock).EndAng

                    tempArcStartAng = 360 - CType(LsObj, CadLib.ArcBlock).StartAng

                End If
            Next
            Dim TempAng As Double = 0
            ' Sweep of the mirrored arc, always taken as positive: with start 30 and end 300, 30 +
            ' 360 − 300 = 90 degrees; with start 200 and end 50 it is 150.
            If tempArcStartAng < tempArcEndAng Then
                TempAng = tempArcStartAng + 360 - tempArcEndAng
            Else
                TempAng = tempArcStartAng - tempArcEndAng
            End If
            ' Arc length 2πr·sweep/360, converted to Integer with rounding; for example r 1000 and
            ' sweep 90 gives 1571.
            Dim R As Integer = Math.PI * secRadius * 2 * TempAng / 360
            Dim StrPt2 As PointDouble = GetExtendPt(secOriginPt, tempArcEndAng, secRadius)
            secOriginPt = srcCad.RealToSrc(secOriginPt)
            StrPt2 = srcCad.RealToSrc(StrPt2)
            ' The screen radius is measured between the converted centre and a converted point on
            ' the arc, so any zoom scale is applied to it.
            secRadius = CalcDistance(StrPt2, secOriginPt)
            For j As Integer = 0 To TempLs.Length - 1
                TempLs(j) = srcCad.RealToSrc(TempLs(j))
            Next
            Dim ps1() As System.Drawing.Point = Nothing
            PsDblToPs(TempLs, ps1)
            srcCad.g.DrawLine(Pens.White, ps1(0), ps1(1))
            srcCad.g.DrawLine(Pens.White, ps1(2), ps1(3))
            DrawArc(secOriginPt, secRadius, _
            tempArcEndAng, tempArcStartAng, srcCad, False)
            Using font1 As New Font("arial", 10)
            ' The text is placed midway between the end of the first extension line and the start
            ' of the second.
            srcCad.g.DrawString(R, font1, Brushes.White, (TempLs(2).X + TempLs(1).X) / 2, (TempLs(2).Y + TempLs(1).Y) / 2)
            End Using
        End If

    End Sub
    'in real world 
    Private Sub ApendSizeLen(ByVal Obj As CadLib.GraphicsBlock)
        ' Stores the finished dimension in real coordinates on layer fno. For a linear dimension
        ' the polyline goes in first, then a label with the rounded towPs distance via AddFont.
        ' For an arc dimension the first ArcBlock in the union gives the arc length, which becomes
        ' the caption of a size-120 label set over the arc, and the union is appended after the
        ' text. graphyrec.type is 0 for both.
        If Obj Is Nothing Then Exit Sub

        Dim graphyrec As New CadLib.GraphyRec
        graphyrec.fid = GetNextId()
        graphyrec.type = 0
        If TypeOf Obj Is CadLib.PolyLineBlock Then
            AddGraphy(Obj, fno, graphyrec)
            Dim TempSize As Integer = CalcDistance(towPs(0), towPs(1))
            graphyrec.caption = TempSize
            AddFont(fno, graphyrec, srcCad, CType(Obj, CadLib.PolyLineBlock).ps(1), _
                    CType(Obj, CadLib.PolyLineBlock).ps(2), 0)
        Else
            Dim secOriginPt As New PointDouble
            Dim secRadius As Double = 0
            Dim tempArcStartAng As Double = 0
            Dim tempArcEndAng As Double = 0
            For j As Integer = 1 To CType(Obj, CadLib.UnionBlock).data.Count
                Dim LsObj As CadLib.GraphicsBlock = CType(Obj, CadLib.UnionBlock).data.Item(j)
                If TypeOf LsObj Is CadLib.ArcBlock Then
                    secOriginPt = GetOriginPtByMbr(LsObj.DblMbr)
                    secRadius = GetRadiusByMbr(LsObj.DblMbr)

                    tempArcEndAng = 360 - CType(LsObj, CadLib.ArcBlock).EndAng

                    tempArcStartAng = 360 - CType(LsObj, CadLib.ArcBlock).StartAng
                    ' Only the first arc in the union is measured; remaining parts are not
                    ' inspected.
                    Exit For

                End If
            Next
            Dim TempAng As Double = 0
            If tempArcStartAng < tempArcEndAng Then
                TempAng = tempArcStartAng + 360 - tempArcEndAng
            Else
                TempAng = tempArcStartAng - tempArcEndAng
            End If
            Dim R As Integer = Math.PI * secRadius * 2 * TempAng / 360
            graphyrec.caption = R
            Dim ColorText As New CadLib.TextObjectBlock
            ColorText.TextStr = graphyrec.caption
            ColorText.TextSize = 120
            ColorText.PenCode = 1
            ' The end angle is passed as StartAngle and the start angle as EndAngle, matching the
            ' mirrored order the arc was built with.
            CalcArcLabPos(ColorText, secOriginPt, secRadius, tempArcEndAng, tempArcStartAng, 160, 200)
            srcCad.AppendObject(fno, ColorText, graphyrec)
            AddGraphy(Obj, fno, graphyrec)

        End If
    End Sub
    'Draw real  world
    Public Sub CalcArcLabPos(ByRef obj As CadLib.TextObjectBlock, ByVal OriginPt As CadLib.PointDouble, _
                            ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, _
                        ByVal FontSize As Integer, ByVal Hight As Integer)

        '计算一个弧的文字位置，放到弦的中点与圆心的延长线和弧的交点上
        Dim TempAng As Double = (StartAngle + EndAngle) / 2 '中心角
        ' When StartAngle > EndAngle the arc crosses 0 degrees, so the plain average points to the
        ' opposite side; adding 180 corrects it. For example, 300 and 60 average to 180, and
        ' adding 180 gives 360, the true middle.
        If StartAngle > EndAngle Then TempAng += 180
        Dim StrPt As PointDouble = GetExtendPt(OriginPt, TempAng, Radius)

        Dim CangQieSlope As Double = GraphicsMathLib.ComponentMath.GetTangentSlope(StrPt, OriginPt, Radius, StartAngle, EndAngle)
        ' Two points 1000 units apart along the tangent at the arc midpoint form a line, so the
        ' linear label logic in CalcLabPos1 can be reused.
        Dim TestEndPt1 As PointDouble = GetExtendPt(StrPt, CangQieSlope + 180, 1000)
        Dim TestEndPt2 As PointDouble = GetExtendPt(StrPt, CangQieSlope, 1000)
        '这时两个点一定在弧的同一边的两个点
        CalcLabPos1(obj, TestEndPt1, TestEndPt2, CInt(TempAng), Hight)
    End Sub
    ''' <summary>
    ''' Sets the text rotation from the pt1–pt2 line and places the text beside the midpoint of that
    ''' line. It first moves along Angle by half the measured text height plus Hight, then sideways
    ''' by half the text width. The text is measured with the canvas Graphics at TextSize.
    ''' </summary>
    Public Sub CalcLabPos1(ByRef obj As CadLib.TextObjectBlock, _
                        ByVal pt1 As CadLib.PointDouble, _
                        ByVal pt2 As CadLib.PointDouble, _
                        ByVal Angle As Double, _
                        ByVal Hight As Integer)
        obj.Angle = GetLineAngle(pt1, pt2)
        ' Folds the line angle into 0–180 and then converts it to the text rotation: below 90 it
        ' is negated, otherwise it becomes 180 minus the angle, so text is not drawn upside down.
        If obj.Angle > 180 AndAlso obj.Angle < 360 Then obj.Angle -= 180
        If obj.Angle < 90 Then obj.Angle = -obj.Angle Else obj.Angle = 180 - obj.Angle
        Dim font1 As New System.Drawing.Font("arial", obj.TextSize)
        Dim size1 As New SizeF
        size1 = srcCad.g.g.MeasureString(obj.TextStr, font1)
        font1.Dispose()

        Dim secWidth As Double = size1.Width
        Dim secHeight As Double = size1.Height / 2 + Hight

        Dim ScrPt As PointDouble
        ' The midpoint is rounded to whole units before the offsets are applied.
        ScrPt.X = CInt((pt1.X + pt2.X) / 2)
        ScrPt.Y = CInt((pt1.Y + pt2.Y) / 2)
        ScrPt = GetExtendPt(ScrPt, Angle, secHeight)

        If Angle > 360 Then Angle -= 360
        ' Turns the offset direction by a quarter turn (minus 90 above 180, plus 90 otherwise) to
        ' step along the baseline by half the text width.
        If Angle > 180 Then Angle -= 90 Else Angle += 90
        ScrPt = GetExtendPt(ScrPt, Angle, CInt(secWidth / 2))

        obj.X = ScrPt.X
        obj.Y = ScrPt.Y

    End Sub
    ''' <summary>
    ''' Thin wrapper that appends a block to the given layer with the given record.
    ''' </summary>
    Public Sub AddGraphy(ByVal graphy As CadLib.GraphicsBlock, ByVal fno As Integer, _
                         ByVal rec As CadLib.GraphyRec)
        srcCad.AppendObject(fno, graphy, rec)
    End Sub
    ''' <summary>
    ''' Arms the dimension tool: typestyle 1 enables click handling and SetInitState starts the
    ''' linear mode.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        typestyle = 1
        SetInitState()
    End Sub
    ''' <summary>
    ''' Resets picking to its first step: start-point tip, tool 3, cursor 1, an empty trace and
    ''' state 0 (linear mode).
    ''' </summary>
    Private Sub SetInitState()
        srcCad.SetTipInfo(1, "请选择起点")
        srcCad.SetTool(3)
        srcCad.SetCursor(1)
        srcCad.ResetTracePS()
        state = 0
    End Sub

    ''' <summary>
    ''' Preview runs only after the reference points are fixed. TraceReal(0) is the current cursor
    ''' position in real coordinates; the temporary shape is rebuilt and drawn on every move.
    ''' </summary>
    Private Sub ComponentMouseMove(ByVal X As Integer, ByVal Y As Integer, ByRef ret As Boolean)
        If Not MouseFlag Then Exit Sub
        Dim Obj As CadLib.GraphicsBlock = Nothing
        SetPs(srcCad.TraceReal(0), Obj)
        DrawSizeLen(Obj)
    End Sub
    ''' <summary>
    ''' Builds the dimension shape offset toward pt. L is pt's distance to the reference chord and A
    ''' is the chord angle from EnsurEddyAngle plus 90, so both chord ends are pushed by L along A.
    ''' Linear mode returns the 4-point bracket ps(0)→ps(1)→ps(2)→ps(3), whose middle segment is the
    ''' offset dimension line. Arc mode returns a union of the two extension lines and the fitted
    ''' arc, with its centre moved by the same offset.
    ''' </summary>
    Private Sub SetPs(ByVal pt As CadLib.PointDouble, ByRef obj As CadLib.GraphicsBlock)
        If state = 0 Then
            Dim L As Double = GetPtToLine(towPs(0), towPs(1), pt)
            Dim A As Double = EnsurEddyAngle(towPs(0), towPs(1), pt) + 90
            Dim ps(3) As PointDouble
            ps(0) = towPs(0)
            ps(1) = GetExtendPt(ps(0), A, L)
            ps(3) = towPs(1)
            ps(2) = GetExtendPt(ps(3), A, L)
            obj = ConstructGraphy(ps)
        Else
            Dim secOriginPt As New PointDouble
            Dim secRadius As Double = 0
            Dim tempCurAng As Double = 0
            Dim secendAng As Double = 0
            ' Fits the circle through the three picked points; it fills the centre, radius and the
            ' two angles used for the arc.
            ThreeEnsureCircle(ArcPs(0), ArcPs(1), ArcPs(2), _
                           secOriginPt, secRadius, _
                            tempCurAng, secendAng)

            Dim L As Double = GetPtToLine(ArcPs(0), ArcPs(2), pt)
            Dim A As Double = EnsurEddyAngle(ArcPs(0), ArcPs(2), pt) + 90
            Dim ps(3) As PointDouble

            ps(0) = ArcPs(0)
            ps(1) = GetExtendPt(ps(0), A, L)
            ps(3) = ArcPs(2)
            ps(2) = GetExtendPt(ps(3), A, L)
            Dim TempLs(1) As CadLib.PolyLineBlock
            Dim TempArcs(0) As CadLib.ArcBlock
            TempLs(0) = CType(ConstructGraphy(ps(0), ps(1)), _
                            CadLib.PolyLineBlock)
            TempLs(1) = CType(ConstructGraphy(ps(2), ps(3)), _
                            CadLib.PolyLineBlock)
            ' Only the centre is moved; the radius is kept, so the preview arc is a copy of the
            ' fitted arc shifted by L along A.
            secOriginPt = GetExtendPt(secOriginPt, A, L)
            TempArcs(0) = CType(ConstructGraphy(secOriginPt, secRadius, _
                            tempCurAng, secendAng), _
                            CadLib.ArcBlock)
            Dim TempUnion As New CadLib.UnionBlock

            If TempLs IsNot Nothing Then
                For i As Integer = 0 To TempLs.Length - 1
                    TempUnion.data.Add(TempLs(i))
                Next
            End If
            If TempArcs IsNot Nothing Then
                For i As Integer = 0 To TempArcs.Length - 1
                    TempUnion.data.Add(TempArcs(i))
                Next
            End If
            obj = TempUnion
        End If
    End Sub
    ''' <summary>
    ''' Creates a white (pen 1) label of size FontSize with the record caption as text. The label is
    ''' positioned beside the pt1–pt2 segment with the default offset of 200 and appended with the
    ''' same record. The pencode argument is not read.
    ''' </summary>
    Public Sub AddFont(ByVal fno As Integer, ByVal rec As CadLib.GraphyRec, _
                      ByVal Cadobj As CadLib.CadCore, ByVal pt1 As CadLib.PointDouble, _
                      ByVal pt2 As CadLib.PointDouble, Optional ByVal pencode As Integer = 0)
        Dim ColorText As New CadLib.TextObjectBlock
        ColorText.TextSize = FontSize
        ColorText.TextStr = rec.caption
        ColorText.PenCode = 1
        CalcLabPos(ColorText, pt1, pt2)
        Cadobj.AppendObject(fno, ColorText, rec)
    End Sub
    ''' <summary>
    ''' Places a label beside the pt1–pt2 segment in real coordinates. The text size comes from the
    ''' bounds of an italic Arial GraphicsPath at TextSize, so no screen Graphics is needed. The
    ''' text is centred on the midpoint, pushed away from the line by half its height plus Hight,
    ''' and then rotated with the line.
    ''' </summary>
    Public Sub CalcLabPos(ByRef obj As CadLib.TextObjectBlock, _
                         ByVal pt1 As CadLib.PointDouble, _
                         ByVal pt2 As CadLib.PointDouble, _
                         Optional ByVal Hight As Integer = 200)

        Dim size1 As New SizeF
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath()
        Dim ff As New FontFamily("arial")
        gp.AddString(obj.TextStr, ff, CInt(System.Drawing.FontStyle.Italic), obj.TextSize, _
                   New Point(0, 0), StringFormat.GenericDefault)
        Dim rec As RectangleF = gp.GetBounds()
        gp.Dispose() : ff.Dispose()
        size1.Width = rec.Width
        size1.Height = rec.Height
        Dim secWidth As Double = size1.Width
        Dim secHeight As Double = size1.Height / 2 + Hight

        Dim HeightAngle As Double = 0

        obj.Angle = GetLineAngle(pt1, pt2)
        ' A full 360 is treated as 0 so the folding below handles both alike.
        If obj.Angle = 360 Then obj.Angle = 0
        HeightAngle = obj.Angle
        If obj.Angle >= 180 AndAlso obj.Angle < 360 Then obj.Angle -= 180
        If obj.Angle <= 90 Then obj.Angle = -obj.Angle Else obj.Angle = 180 - obj.Angle
        HeightAngle += 90
        ' HeightAngle ends up in the range (0, 180], a perpendicular that never points to negative
        ' Y. For a horizontal line (0) it is 90, so the text sits directly above. For a vertical
        ' line (90) it is 180, so it moves toward −X.
        If HeightAngle > 360 Then HeightAngle -= 360 Else If HeightAngle > 180 Then HeightAngle -= 180
        Dim realpt As CadLib.PointDouble
        Dim Angle As Double = HeightAngle * Math.PI / 180

        realpt.X = (pt1.X + pt2.X) / 2
        realpt.Y = (pt1.Y + pt2.Y) / 2
        realpt.X += secHeight * Math.Cos(Angle)
        ' Abs keeps the offset on the positive Y side of the segment whatever the perpendicular's
        ' sign.
        realpt.Y += Math.Abs(secHeight * Math.Sin(Angle))
        obj.X = realpt.X - secWidth / 2
        obj.Y = realpt.Y
        Dim TempRect As New PointDouble(obj.X, obj.Y)
        ' The text origin is set half a width left of the offset point, then rotated about that
        ' point by HeightAngle − 90 so it aligns with the segment; a horizontal segment needs no
        ' rotation.
        RotatePoint(TempRect, HeightAngle - 90, realpt)
        obj.X = TempRect.X
        obj.Y = TempRect.Y
    End Sub

    Private Sub ResetViewBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ResetViewBtn.Click
        ' Nothing happens when no bounds could be built. Otherwise it fits the whole layer, then
        ' centres the view on the bounding-box centre at the scale from CalcCurViewSPF.
        If ObjMbr Is Nothing Then Exit Sub
        srcCad.ViewAll(New Integer() {fno})
        Dim tempX As Double = ObjMbr.XMin + (ObjMbr.XMax - ObjMbr.XMin) * 0.5
        Dim tempY As Double = ObjMbr.YMin + (ObjMbr.YMax - ObjMbr.YMin) * 0.5
        srcCad.SetCurView(tempX, tempY, CalcCurViewSPF(ObjMbr))
    End Sub
    ''' <summary>
    ''' 获取房间的MBR
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ObjMbr() As CadLib.MBRVar
        Get
            ' Computed once from graphys and reused on later calls.
            If _ObjMbr Is Nothing Then
                _ObjMbr = GetObjMbr(graphys)
            End If
            Return _ObjMbr

        End Get
    End Property

    ''' <summary>
    ''' Collects each block's begin and end points and, for arcs, three more points on the arc: the
    ''' middle of the sweep and a quarter sweep on either side. This keeps arc bulges inside the
    ''' rectangle. For example, mirrored angles 300 and 60 give a sweep of 120 with the end moved to
    ''' 420, so the points lie at 360, 390 and 330 degrees. Union blocks contribute only their begin
    ''' and end points.
    ''' </summary>
    Private Function GetObjMbr(ByVal objs() As CadLib.GraphicsBlock) As CadLib.MBRVar
        Dim realPts() As CadLib.PointDouble = Nothing
        For Each obj As CadLib.GraphicsBlock In objs
            Dim tempPt1 As New CadLib.PointDouble
            Dim tempPt2 As New PointDouble
            obj.GetBegEndPoint(tempPt1, tempPt2)
            ' Points are added two at a time; which slot gets the begin or end point does not
            ' affect the bounding box.
            If realPts Is Nothing Then ReDim realPts(1) Else ReDim Preserve realPts(UBound(realPts) + 2)
            realPts(UBound(realPts)) = tempPt1
            realPts(UBound(realPts) - 1) = tempPt2
            If TypeOf obj Is CadLib.ArcBlock Then
                Dim obja As CadLib.ArcBlock = CType(obj, CadLib.ArcBlock)
                Dim secOriginPt As PointDouble = GetOriginPtByMbr(obja.DblMbr)
                Dim secRadius As Double = GetRadiusByMbr(obja.DblMbr)
                Dim tempStartAng As Double = 360 - obja.EndAng
                Dim TempCurAng As Double = 360 - obja.StartAng

                Dim tempAng As Double = Math.Abs(tempStartAng - TempCurAng)
                If tempStartAng > TempCurAng Then
                    tempAng = 360 - tempAng
                    TempCurAng += 360
                End If
                Dim TempPt3 As PointDouble = GetExtendPt(secOriginPt, (tempStartAng + TempCurAng) / 2, secRadius)
                Dim TempPt4 As PointDouble = GetExtendPt(secOriginPt, (tempStartAng + TempCurAng) / 2 + tempAng / 4, secRadius)
                Dim TempPt5 As PointDouble = GetExtendPt(secOriginPt, (tempStartAng + TempCurAng) / 2 - tempAng / 4, secRadius)
                If realPts Is Nothing Then
                    ReDim realPts(2)
                Else
                    ReDim Preserve realPts(UBound(realPts) + 3)
                End If
                realPts(UBound(realPts) - 2) = TempPt3
                realPts(UBound(realPts) - 1) = TempPt4
                realPts(UBound(realPts)) = TempPt5
            End If

        Next
        Dim m As CadLib.MBRVar = Nothing
        GraphicsMathLib.LayerObjectClass.GetMbrValue(realPts, m)
        Return m


    End Function
    ''' <summary>
    ''' 视野默认放大系数
    ''' </summary>
    ''' <param name="mbr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcCurViewSPF(ByVal mbr As CadLib.MBRVar) As Double
        ' The scale grows as the shape shrinks. Above 1100 units it is 330 divided by the larger
        ' extent: 2200 gives 0.15, while 5000 gives 0.066, which is below 0.1 and becomes 0.111.
        ' At 400 or less it is 0.4, and anything between uses 0.3.
        Dim secSPF As Double = 0.3 '默认视野大小，占画布的比例
        Dim secDis1 As Double = mbr.XMax - mbr.XMin
        Dim secDis2 As Double = mbr.YMax - mbr.YMin
        Dim TempMaxDis As Double = Math.Max(secDis1, secDis2)
        If TempMaxDis > 1100 Then
            '1021*735 设计师使用pad来显示，分辨率为1021*735 
            secSPF = 330 / TempMaxDis
            If secSPF < 0.1 Then
                secSPF += 0.045
            End If
        ElseIf TempMaxDis <= 400 Then
            secSPF = 0.4
        Else
            secSPF = 0.3
        End If
        Return secSPF
    End Function
End Class
