' Draws a stair element's top outline from the Revit document onto a CadCore canvas, then adds
' dimension lines and rebar callouts around it. The outline comes from Graphics2D and is merged
' into a UnionBlock. It is rotated about its MBR origin, then moved so its MBR centre sits at
' (5000000, 5000000), the same point SetCurViewSPF centres the view on. DrawObj must run first: it
' keeps the placed outline in TopestObj, which the rebar methods clip their lines against through
' CalcInsertPt, and it sets obj, which SetCurViewSPF reads. Layer 80 holds the outline, 81
' dimensions, 82 rebar line unions, 83 rebar labels and 84 length labels; paired records point at
' each other's fid through type and status.
Imports CadLib
Imports CxGeometryLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports System.Drawing
Imports GraphicsMathLib
Imports Graphics2DLib
Imports SqlDbOperating

Public Class StairsGraphicClass
    ''' <summary>
    ''' Every drawing method appends to this canvas, and the parameterless constructor leaves it
    ''' Nothing, so the three-argument constructor is the one the drawing methods need.
    ''' </summary>
    Public srcCad As CadCore = Nothing
    Public doc As Document = Nothing
    Public app As Autodesk.Revit.ApplicationServices.Application = Nothing
    ''' <summary>
    ''' Set by DrawObj to the outline as returned by Graphics2D, before union conversion and
    ''' rotation; SetCurViewSPF reads its DblMbr, so DrawObj must have run first.
    ''' </summary>
    Public obj As GraphicsBlock = Nothing
    Public pnlshow As System.Windows.Forms.Panel = Nothing
    Dim dataClass As RebarFunc.StairDataClass = New RebarFunc.StairDataClass
    ''' <summary>
    ''' The rotated, re-centred union outline as stored on layer 80; CalcInsertPt uses it as the
    ''' region that rebar lines are clipped to.
    ''' </summary>
    Private TopestObj As GraphicsBlock
    Public Sub New()
    End Sub
    Public Sub New(ByVal cadObj As CadCore, ByVal m_doc As Document, ByVal m_app As Autodesk.Revit.ApplicationServices.Application)
        srcCad = cadObj
        doc = m_doc
        app = m_app
    End Sub
    Public Sub Init(ByRef pnlshow As System.Windows.Forms.Panel)
        Me.pnlshow = pnlshow
    End Sub
    ''' <summary>
    ''' Returns the element's top outline rotated by rAng and moved to the shared centre (5000000,
    ''' 5000000) without adding it to the canvas; the height passed to Graphics2D is 0, and Nothing
    ''' comes back when no top outline is found.
    ''' </summary>
    Public Function GetEleObj(ByVal ele As Element, ByVal rAng As Double) As GraphicsBlock
        Dim tmpObj As GraphicsBlock = Nothing
        Dim tmpObj1 As GraphicsBlock = Nothing
        Dim topMaxZ As Double = 0   '面域的最高高程
        Graphics2D.GetLowestTopestAreaGraphy(doc, app, ele, tmpObj, tmpObj1, Nothing, 0, topMaxZ)
        '旋转
        If tmpObj1 Is Nothing Then Return Nothing
        Dim tmpObj2 As GraphicsBlock = Nothing
        ' The same variable is passed as source and destination, so the outline is replaced by its
        ' union form before rotation.
        LayerObjectClass.UionObjToUnion(tmpObj1, tmpObj1)
        tmpObj2 = GetRoateObj(tmpObj1, rAng)
        ' The move is expressed as a distance plus a line angle between the MBR centre and the
        ' fixed centre, which is the form GetMoveObj takes.
        Dim CurPt As PointDouble = New PointDouble((tmpObj2.DblMbr.XMin + tmpObj2.DblMbr.XMax) / 2, (tmpObj2.DblMbr.YMin + tmpObj2.DblMbr.YMax) / 2)
        Dim tmpPt As PointDouble = New PointDouble(5000000, 5000000)
        Dim nLen As Double = ComponentMath.CalcDistance(CurPt, tmpPt)
        Dim lanAng As Double = ComponentMath.GetLineAngle(tmpPt, CurPt)
        Dim tmpObj3 As GraphicsBlock = Nothing
        LayerObjectClass.GetMoveObj(tmpObj2, nLen, lanAng, tmpObj3)
        Return tmpObj3
    End Function

    ''' <summary>
    ''' Unlike the two-argument overload, this one passes height into Graphics2D and returns the
    ''' rotated outline without moving it, reporting the pre-rotation union, its pivot and its top
    ''' elevation through the ByRef arguments.
    ''' </summary>
    Public Function GetEleObj(ByVal ele As Element, ByVal rAng As Double, ByRef height As Double, ByRef maxZ As Double, ByRef cpt As PointDouble, ByRef oriTopObj As GraphicsBlock) As GraphicsBlock
        Dim tmpObj As GraphicsBlock = Nothing
        Dim tmpObj1 As GraphicsBlock = Nothing
        Dim topMaxZ As Double = 0   '面域的最高高程
        Graphics2D.GetLowestTopestAreaGraphy(doc, app, ele, tmpObj, tmpObj1, Nothing, height, topMaxZ)
        '旋转
        If tmpObj1 Is Nothing Then Return Nothing
        Dim tmpObj2 As GraphicsBlock = Nothing
        ' maxZ adds the caller's height to the highest elevation Graphics2D reports for the top
        ' region, e.g. height 3000 and topMaxZ 150 give 3150.
        maxZ = height + topMaxZ
        '取地台高度高程，将多段线转为UnionBlock
        LayerObjectClass.UionObjToUnion(tmpObj1, tmpObj1)
        oriTopObj = tmpObj1
        ' cpt is taken from the same MBR that GetRoateObj uses for its pivot, so it equals the
        ' rotation centre of the returned block.
        cpt = ComponentMath.GetOriginPtByMbr(tmpObj1.DblMbr)
        tmpObj2 = GetRoateObj(tmpObj1, rAng)

        Return tmpObj2
    End Function

    ''' <summary>
    ''' Fetches the top outline, unions and rotates it, places it on layer 80 through DrawMidObj,
    ''' and dimensions layer 80 onto layer 81; it also sets TopestObj and obj, which later calls
    ''' depend on.
    ''' </summary>
    Public Function DrawObj(ByVal ele As Element, ByVal rAng As Double) As GraphicsBlock
        Dim tmpObj As GraphicsBlock = Nothing
        Dim tmpObj1 As GraphicsBlock = Nothing
        Dim topMaxZ As Double = 0   '面域的最高高程
        Graphics2D.GetLowestTopestAreaGraphy(doc, app, ele, tmpObj, tmpObj1, Nothing, 0, topMaxZ)
        '旋转
        If tmpObj1 Is Nothing Then Return Nothing
        ' Cleared so the union conversion below writes a fresh block rather than reusing one from
        ' an earlier element.
        TopestObj = Nothing
        LayerObjectClass.UionObjToUnion(tmpObj1, TopestObj)
        TopestObj = GetRoateObj(TopestObj, rAng)
        If TopestObj Is Nothing Then Return Nothing
        ' TopestObj is replaced by the copy read back from layer 80, so later clipping works on
        ' the placed coordinates and not on the pre-move ones.
        TopestObj = DrawMidObj(TopestObj)
        Dim fnos(1) As Integer
        fnos(0) = 80
        fnos(1) = 81
        ' DrawMbrCC dimensions only the first object GetAllObjs lists on layer 80.
        DrawMbrCC(fnos)
        obj = tmpObj1
        Return TopestObj
    End Function
    Public Function DrawMidObj(ByVal obj As GraphicsBlock) As GraphicsBlock
        '得出外接矩形的中心点
        Dim CurPt As PointDouble = New PointDouble((obj.DblMbr.XMin + obj.DblMbr.XMax) / 2, (obj.DblMbr.YMin + obj.DblMbr.YMax) / 2)
        ' Same fixed centre that SetCurViewSPF passes to SetCurView, so the drawn outline lands in
        ' the middle of the view.
        Dim tmpPt As PointDouble = New PointDouble(5000000, 5000000)
        Dim nLen As Double = ComponentMath.CalcDistance(CurPt, tmpPt)
        Dim lanAng As Double = ComponentMath.GetLineAngle(tmpPt, CurPt)
        '进行坐标平移
        Dim tmpObj As GraphicsBlock = Nothing
        LayerObjectClass.GetMoveObj(obj, nLen, lanAng, tmpObj)
        Dim rec As New GraphyRec
        ' A new project-wide fid lets the appended block be fetched back by id just below.
        rec.fid = ProjFid.NextVal
        tmpObj.PenCode = 1
        srcCad.AppendObject(80, tmpObj, rec)
        ' The block is read back by fid so the caller gets the instance the canvas holds.
        Dim tmpObj1 As GraphicsBlock = srcCad.GetObjValue(80, rec.fid)
        ' Repaint is only done here; the dimension and rebar methods append without repainting.
        srcCad.Repaint(1)
        Return tmpObj1
    End Function
    ''' <summary>
    ''' Draws the overall width below the first object of layer fnos(0) and its overall height to
    ''' the right of it, both on layer fnos(1).
    ''' </summary>
    Public Sub DrawMbrCC(ByVal fnos() As Integer)
        Dim selobjs() As Integer = Nothing
        srcCad.GetAllObjs(fnos(0), selobjs)
        If selobjs Is Nothing Then Return
        ' Exit For at the end of the body means at most one object is dimensioned.
        For Each i As Integer In selobjs
            Dim obj As GraphicsBlock = srcCad.GetObjValue(fnos(0), i)
            If obj Is Nothing Then Continue For
            ' ByRef conversion: a polyline is swapped for a union of its segments before the MBR
            ' is read; other block types pass through unchanged.
            GetPolylineAndUnionBlock(obj)
            Dim mbr As MBRDoubleVar = obj.DblMbr


            ' Text size is 50 unless the larger extent exceeds 1000, then it is that extent
            ' divided by 12 and rounded by CInt; e.g. a 3000 by 1200 outline gives 250.
            Dim tPos As Double = 50
            Dim dx As Double = mbr.XMax - mbr.XMin
            Dim dy As Double = mbr.YMax - mbr.YMin
            If Math.Max(dx, dy) > 1000 Then tPos = CInt(Math.Max(dx, dy) / 12)

            ' Reference lines sit 50 below the bottom edge and 50 right of the right edge; the
            ' angles 270 and 0 passed to DrawCCBZ are the directions in which text and line are
            ' pushed further out.
            Dim pt1 As PointDouble = New PointDouble(mbr.XMin, mbr.YMin - 50)
            Dim pt2 As PointDouble = New PointDouble(mbr.XMax, mbr.YMin - 50)
            Dim pt3 As PointDouble = New PointDouble(mbr.XMax + 50, mbr.YMin)
            Dim pt4 As PointDouble = New PointDouble(mbr.XMax + 50, mbr.YMax)

            DrawCCBZ(fnos(1), tPos, pt1, pt2, 270)
            DrawCCBZ(fnos(1), tPos, pt3, pt4, 0)
            Exit For
        Next
    End Sub
    ''' <summary>
    ''' Draws one dimension: a length caption, a 30-long tick at each end and the dimension line,
    ''' each appended to layer fno with its own fid.
    ''' </summary>
    Private Sub DrawCCBZ(ByVal fno As Integer, ByVal textSize As Double, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal angle As Double)
        Dim rec1 As New GraphyRec
        ' The caption is the straight distance rounded by CInt, which rounds halves to even, so
        ' 1234.5 reads 1234.
        rec1.caption = CInt(ComponentMath.CalcDistance(pt1, pt2)).ToString
        rec1.fid = ProjFid.NextVal
        ' Only for enlarged text: both points move textSize/2 along angle before the text is
        ' placed and again after, so the text sits half the text size out and the line a full text
        ' size out; with size 50 no shift happens.
        If textSize <> 50 Then
            pt1 = ComponentMath.GetExtendPt(pt1, angle, textSize / 2)
            pt2 = ComponentMath.GetExtendPt(pt2, angle, textSize / 2)
        End If
        AddLineFont(fno, rec1, srcCad, pt1, pt2, 0, 2, textSize)
        If textSize <> 50 Then
            pt1 = ComponentMath.GetExtendPt(pt1, angle, textSize / 2)
            pt2 = ComponentMath.GetExtendPt(pt2, angle, textSize / 2)
        End If
        ' Each tick runs 15 to either side of the end point along angle, which is perpendicular to
        ' the dimension line for both calls DrawMbrCC makes.
        Dim ptb As PointDouble = ComponentMath.GetExtendPt(pt1, angle - 180, 15)
        Dim pte As PointDouble = ComponentMath.GetExtendPt(pt1, angle, 15)
        Dim retObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(ptb, pte)
        retObj.PenCode = 1
        ' The same record is reused, so each piece keeps the measured caption while its fid is
        ' renewed before each append.
        rec1.fid = ProjFid.NextVal
        srcCad.AppendObject(fno, retObj, rec1)
        Dim rtoObj As GraphicsBlock = srcCad.GetObjValue(fno, rec1.fid)
        ptb = ComponentMath.GetExtendPt(pt2, angle - 180, 15)
        pte = ComponentMath.GetExtendPt(pt2, angle, 15)
        retObj = LayerObjectClass.ConstructGraphy(ptb, pte)
        retObj.PenCode = 1
        rec1.fid = ProjFid.NextVal
        srcCad.AppendObject(fno, retObj, rec1)
        retObj = LayerObjectClass.ConstructGraphy(pt1, pt2)
        retObj.PenCode = 1
        rec1.fid = ProjFid.NextVal
        srcCad.AppendObject(fno, retObj, rec1)
    End Sub
    ''' <summary>
    ''' Draws chained dimensions for the first object on layer fnos(0): every segment end is mapped
    ''' onto a bottom and a right reference line, and each gap between neighbouring mapped points
    ''' gets its own dimension on layer fnos(1).
    ''' </summary>
    Public Sub DrawCC(ByVal fnos() As Integer)
        Dim selobjs() As Integer = Nothing
        srcCad.GetAllObjs(fnos(0), selobjs)
        If selobjs Is Nothing Then Return
        For Each i As Integer In selobjs
            Dim obj As GraphicsBlock = srcCad.GetObjValue(fnos(0), i)
            If obj Is Nothing Then Continue For
            ' After conversion the object is cast to UnionBlock below, so the first object on the
            ' layer must be a polyline or a union.
            GetPolylineAndUnionBlock(obj)
            '投影该对象的上下左右四个方向的最大范围的独立标注
            Dim ptb1 As PointDouble = New PointDouble(obj.DblMbr.XMin, obj.DblMbr.YMin - 50)
            Dim pte1 As PointDouble = New PointDouble(obj.DblMbr.XMax, obj.DblMbr.YMin - 50)
            Dim ptb2 As PointDouble = New PointDouble(obj.DblMbr.XMax + 50, obj.DblMbr.YMin)
            Dim pte2 As PointDouble = New PointDouble(obj.DblMbr.XMax + 50, obj.DblMbr.YMax)
            '共用线
            Dim arr1(1) As PointDouble
            ' Seeding with the reference line ends keeps the overall extents among the chained
            ' points.
            arr1(0) = ptb1
            arr1(1) = pte1
            Dim arr2(1) As PointDouble
            arr2(0) = ptb2
            arr2(1) = pte2
            ' VB Collection indices start at 1, hence 1 To Count.
            For j As Integer = 1 To CType(obj, UnionBlock).data.Count '获取特征点
                Dim bl1 As GraphicsBlock = CType(obj, UnionBlock).data(j)
                Dim pt1 As PointDouble, pt2 As PointDouble
                bl1.GetBegEndPoint(pt1, pt2)
                ' Each segment's begin and end point is mapped onto the bottom reference line here
                ' and onto the right reference line below.
                Dim tmpPt1 As PointDouble = ComponentMath.NormalLineInterSect(pt1, ptb1, pte1)
                Dim tmpPt2 As PointDouble = ComponentMath.NormalLineInterSect(pt2, ptb1, pte1)
                ' ReDim Preserve with upper bound Length+1 grows the array by two slots, e.g. 2 to
                ' 4, and the two new mapped points fill the last two.
                ReDim Preserve arr1(arr1.Length + 1)
                arr1(arr1.Length - 2) = tmpPt1
                arr1(arr1.Length - 1) = tmpPt2
                tmpPt1 = ComponentMath.NormalLineInterSect(pt1, ptb2, pte2)
                tmpPt2 = ComponentMath.NormalLineInterSect(pt2, ptb2, pte2)
                ReDim Preserve arr2(arr2.Length + 1)
                arr2(arr2.Length - 2) = tmpPt1
                arr2(arr2.Length - 1) = tmpPt2
            Next
            Dim tmpRec As MBRDoubleVar = obj.DblMbr
            Dim tPos As Double = 50
            Dim dx As Double = tmpRec.XMax - tmpRec.XMin
            Dim dy As Double = tmpRec.YMax - tmpRec.YMin
            ' Same text-size rule as DrawMbrCC: 50, or max extent / 12 once the larger side
            ' exceeds 1000.
            If Math.Max(dx, dy) > 1000 Then tPos = CInt(Math.Max(dx, dy) / 12)

            ' The loops below take consecutive entries as spans, so they rely on OrderLineArc
            ' leaving the points in order along the line.
            ComponentMath.OrderLineArc(arr1, New PolyLineBlock)
            For k As Integer = 0 To arr1.Length - 2
                ptb1 = arr1(k) : pte1 = arr1(k + 1)
                ' Shared vertices map to the same point, and zero-length spans are skipped so no 0
                ' dimension is drawn.
                If ComponentMath.IsSamePoint(ptb1, pte1) Then Continue For
                Dim rec1 As New GraphyRec
                rec1.caption = CInt(ComponentMath.CalcDistance(ptb1, pte1)).ToString
                rec1.fid = ProjFid.NextVal
                ' Same two-step push as DrawCCBZ, here fixed at 270 for the bottom chain and at 0
                ' for the right chain.
                If tPos <> 50 Then
                    ptb1 = ComponentMath.GetExtendPt(ptb1, 270.0, tPos / 2)
                    pte1 = ComponentMath.GetExtendPt(pte1, 270.0, tPos / 2)
                End If
                AddLineFont(fnos(1), rec1, srcCad, ptb1, pte1, 0, 2, tPos)
                If tPos <> 50 Then
                    ptb1 = ComponentMath.GetExtendPt(ptb1, 270.0, tPos / 2)
                    pte1 = ComponentMath.GetExtendPt(pte1, 270.0, tPos / 2)
                End If
                Dim ptb As PointDouble = ComponentMath.GetExtendPt(ptb1, 90.0, 15)
                Dim pte As PointDouble = ComponentMath.GetExtendPt(ptb1, 270.0, 15)
                Dim retObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(ptb, pte)
                retObj.PenCode = 1
                rec1.fid = ProjFid.NextVal
                srcCad.AppendObject(fnos(1), retObj, rec1)
                Dim rtoObj As GraphicsBlock = srcCad.GetObjValue(fnos(1), rec1.fid)
                ptb = ComponentMath.GetExtendPt(pte1, 90.0, 15)
                pte = ComponentMath.GetExtendPt(pte1, 270.0, 15)
                retObj = LayerObjectClass.ConstructGraphy(ptb, pte)
                retObj.PenCode = 1
                rec1.fid = ProjFid.NextVal
                srcCad.AppendObject(fnos(1), retObj, rec1)
                retObj = LayerObjectClass.ConstructGraphy(ptb1, pte1)
                retObj.PenCode = 1
                rec1.fid = ProjFid.NextVal
                srcCad.AppendObject(fnos(1), retObj, rec1)
            Next
            ComponentMath.OrderLineArc(arr2, New PolyLineBlock)
            ' Right-hand chain: ticks run along 0 and 180 because this dimension line is vertical.
            For k As Integer = 0 To arr2.Length - 2
                ptb2 = arr2(k) : pte2 = arr2(k + 1)
                If ComponentMath.IsSamePoint(ptb2, pte2) Then Continue For
                Dim rec1 As New GraphyRec
                rec1.caption = CInt(ComponentMath.CalcDistance(ptb2, pte2)).ToString
                rec1.fid = ProjFid.NextVal
                If tPos <> 50 Then
                    ptb2 = ComponentMath.GetExtendPt(ptb2, 0.0, tPos / 2)
                    pte2 = ComponentMath.GetExtendPt(pte2, 0.0, tPos / 2)
                End If
                AddLineFont(fnos(1), rec1, srcCad, ptb2, pte2, 0, 2, tPos)
                If tPos <> 50 Then
                    ptb2 = ComponentMath.GetExtendPt(ptb2, 0.0, tPos / 2)
                    pte2 = ComponentMath.GetExtendPt(pte2, 0.0, tPos / 2)
                End If
                Dim ptb As PointDouble = ComponentMath.GetExtendPt(ptb2, 0.0, 15)
                Dim pte As PointDouble = ComponentMath.GetExtendPt(ptb2, 180.0, 15)
                Dim retObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(ptb, pte)
                retObj.PenCode = 1
                rec1.fid = ProjFid.NextVal
                srcCad.AppendObject(fnos(1), retObj, rec1)
                Dim rtoObj As GraphicsBlock = srcCad.GetObjValue(fnos(1), rec1.fid)
                ptb = ComponentMath.GetExtendPt(pte2, 0.0, 15)
                pte = ComponentMath.GetExtendPt(pte2, 180.0, 15)
                retObj = LayerObjectClass.ConstructGraphy(ptb, pte)
                retObj.PenCode = 1
                rec1.fid = ProjFid.NextVal
                srcCad.AppendObject(fnos(1), retObj, rec1)
                retObj = LayerObjectClass.ConstructGraphy(ptb2, pte2)
                retObj.PenCode = 1
                rec1.fid = ProjFid.NextVal
                srcCad.AppendObject(fnos(1), retObj, rec1)
            Next
            ' Only the first object of the layer is dimensioned.
            Exit For
        Next
    End Sub
    ''' <summary>
    ''' Builds a text block from rec.caption, places it beside the line pt1-pt2 with a gap of width
    ''' + 18, and appends it with rec to layer fno.
    ''' </summary>
    Private Sub AddLineFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal Cadobj As CadCore, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal width As Integer, ByVal pencode As Integer, ByVal textSize As Double)
        Dim LinTextObj As New TextObjectBlock
        LinTextObj.PenCode = pencode
        LinTextObj.TextStr = rec.caption
        ' TextSize is an integer, so a computed size such as 62.5 is rounded by CInt to 62.
        LinTextObj.TextSize = CInt(textSize)
        CalcLabPos(LinTextObj, pt1, pt2, width + 18)
        Cadobj.AppendObject(fno, LinTextObj, rec)
    End Sub
    ''' <summary>
    ''' Places a text block centred over the midpoint of pt1-pt2, offset sideways by half the text
    ''' height plus Hight, and turns it so it follows the line while staying upright.
    ''' </summary>
    Public Sub CalcLabPos(ByRef obj As TextObjectBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Hight As Integer)
        Dim hSize As SizeF
        hSize = New SizeF
        Dim Hpath As New System.Drawing.Drawing2D.GraphicsPath()
        Dim hFamily As New FontFamily(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17610))
        ' The measured path bounds give the text width; style 2 is FontStyle.Italic and emSize is
        ' the block's TextSize.
        Hpath.AddString(obj.TextStr, hFamily, 2, obj.TextSize, New System.Drawing.Point(0, 0), StringFormat.GenericDefault)  '字体
        Dim Hrect As RectangleF = Hpath.GetBounds
        hFamily.Dispose()
        Hpath.Dispose()
        hSize.Width = Hrect.Width
        hSize.Height = Hrect.Height
        '水平长度
        Dim PtMid As PointDouble
        Dim Ph0 As Double = hSize.Width
        ' Ph1 is the sideways offset from the line to the text's reference point, e.g. text 40
        ' high with Hight 18 gives 38.
        Dim Ph1 As Double = hSize.Height / 2 + Hight
        Dim rAngle As Double = 0
        ' The line angle is rounded to whole degrees and folded: 360 becomes 0, angles from 180 up
        ' are reduced by 180, then up to 90 are negated, otherwise 180 - angle; e.g. 30 gives -30,
        ' 120 gives 60, 200 gives -20.
        obj.Angle = CInt(ComponentMath.GetLineAngle(pt1, pt2))
        If obj.Angle = 360 Then obj.Angle = 0
        rAngle = obj.Angle
        If obj.Angle >= 180 AndAlso obj.Angle < 360 Then obj.Angle = obj.Angle - 180
        If obj.Angle <= 90 Then
            obj.Angle = -obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If
        ' rAngle is the normal to the line: angle + 90, less 360 above 360, otherwise less 180
        ' above 180; e.g. 0 gives 90, 120 gives 30, 200 gives 110.
        rAngle = rAngle + 90
        If rAngle > 360 Then
            rAngle = rAngle - 360
        Else
            If rAngle > 180 Then rAngle = rAngle - 180
        End If

        Dim rr As Double = rAngle * 3.14159265358979 / 180
        PtMid.X = (pt1.X + pt2.X) / 2
        PtMid.Y = (pt1.Y + pt2.Y) / 2
        PtMid.X = PtMid.X + Ph1 * Math.Cos(rr)
        ' Abs keeps the Y offset non-negative whatever the normal's direction; for a horizontal
        ' line rAngle is 90, cos is near 0, and the text moves Ph1 in +Y.
        PtMid.Y = PtMid.Y + Math.Abs(Ph1 * Math.Sin(rr))

        ' Shifting left by half the measured width centres the text on PtMid before rotation.
        obj.X = PtMid.X - Ph0 / 2
        obj.Y = PtMid.Y

        Dim tmpPointTo As New PointDouble(obj.X, obj.Y)
        '求旋转原点及起点绕原点旋转后的新起点
        ComponentMath.RotatePoint(tmpPointTo, rAngle - 90, PtMid)

        ' Rotating by rAngle - 90 about PtMid turns the start point with the line; for a
        ' horizontal line that is 0 and the point stays put.
        obj.X = tmpPointTo.X
        obj.Y = tmpPointTo.Y
    End Sub
    ''' <summary>
    ''' Wraps the collection in a UnionBlock and appends it to layer fno; an empty or Nothing
    ''' collection returns an empty union and nothing is appended.
    ''' </summary>
    Public Function AddUnion(ByVal fno As Integer, ByVal Objs As Collection, ByVal rec As GraphyRec, ByVal colorId As Integer, Optional ByVal PatternId As Integer = 0) As UnionBlock
        Dim unibl As New UnionBlock
        If Objs Is Nothing OrElse Objs.Count <= 0 Then Return unibl
        unibl.PenCode = colorId
        unibl.data = Objs
        ' The pattern is applied only when there are at least two members and a non-zero
        ' PatternId.
        If PatternId <> 0 AndAlso Objs.Count > 1 Then unibl.PatternCode = PatternId
        srcCad.AppendObject(fno, unibl, rec)
        Return unibl
    End Function
    ''' <summary>
    ''' Places unrotated text at OrigPt with a new fid and pid stored as the record type.
    ''' </summary>
    Public Sub AddTextFont(ByVal fno As Integer, ByVal pid As Integer, ByVal OrigPt As PointDouble, ByVal caption As String, Optional ByVal textSize As Integer = 50)
        Dim LinTextObj1 As New GraphyRec
        LinTextObj1.fid = ProjFid.NextVal
        LinTextObj1.type = pid
        LinTextObj1.caption = caption
        Dim obj As New TextObjectBlock
        obj.TextSize = textSize  '两个数字之间刚好就是一个文字高度
        obj.TextStr = caption
        obj.X = OrigPt.X
        obj.Y = OrigPt.Y
        obj.PenCode = 1
        srcCad.AppendObject(fno, obj, LinTextObj1)
    End Sub
    ''' <summary>
    ''' Places text along pt1-pt2 through CalcLabPos with an 18 gap, using the caller's record so
    ''' the caption and any cross-links set by the caller are kept.
    ''' </summary>
    Public Sub AddTextFont(ByVal fno As Integer, ByVal rec As GraphyRec, ByVal caption As String, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, Optional ByVal textSize As Integer = 50)
        Dim obj As New TextObjectBlock
        obj.TextSize = textSize  '两个数字之间刚好就是一个文字高度
        obj.TextStr = caption
        Me.CalcLabPos(obj, pt1, pt2, 18)
        rec.caption = caption
        srcCad.AppendObject(fno, obj, rec)
    End Sub
    '得出对象的比例尺
    Public Sub SetCurViewSPF()
        ' Centres the view on the same (5000000, 5000000) point the outline was moved to, at a
        ' scale from obj's extents; obj must be set by DrawObj first.
        Dim mbr As MBRDoubleVar = obj.DblMbr
        If mbr Is Nothing Then Return
        srcCad.SetCurView(5000000, 5000000, CalcCurViewSPF(mbr))
    End Sub
    ''' <summary>
    ''' Scale falls with the larger extent d: d up to 400 gives 0.4, 400 to 1100 gives 0.3, above
    ''' 1100 gives 385 / d, plus 0.045 once that drops below 0.1.
    ''' </summary>
    Public Function CalcCurViewSPF(ByVal mbr As MBRDoubleVar) As Double
        Dim nScale As Double = 0.3
        Dim dx As Double = mbr.XMax - mbr.XMin
        Dim dy As Double = mbr.YMax - mbr.YMin
        Dim d As Double = Math.Max(dx, dy)
        If d > 1100 Then
            nScale = 385 / d
            ' Worked cases: d 2000 gives 0.1925, d 5000 gives 0.077 + 0.045 = 0.122; the jump
            ' means d 3850 gives 0.1 but 3851 about 0.145.
            If nScale < 0.1 Then nScale = nScale + 0.045
        Else
            If d <= 400 Then
                nScale = 0.4
            Else
                nScale = 0.3
            End If
        End If
        Return nScale
    End Function
    '以下由RebarStair提供的函数
    Public Sub DrawArc(ByVal srcPen As Pen, ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
        ' Draws straight onto the canvas Graphics in screen space: the centre is converted with
        ' RealToSrc but Radius is used as is, and a zero radius draws nothing.
        If Radius = 0 Then Exit Sub
        Dim Pt As System.Drawing.Point = ComponentMath.PointDblToPoint(srcCad.RealToSrc(OriginPt))
        Dim temp As Double = 0
        ' The angles are mirrored as 360 - angle and swapped because GDI measures clockwise with Y
        ' down; e.g. 30 to 90 becomes start 270 with a 60 sweep.
        temp = 360 - EndAngle
        EndAngle = 360 - StartAngle
        StartAngle = temp
        temp = EndAngle - StartAngle
        srcCad.g.DrawArc(srcPen, CSng(Pt.X - Radius), CSng(Pt.Y - Radius), CSng(Radius * 2), CSng(Radius * 2), CSng(StartAngle), CSng(temp))
    End Sub

    ''' <summary>
    ''' Loads the element's stair rebar parameters and the stored line for each entry, draws the
    ''' line-based bars first, then the four slab bars over mbr; the slab bars clip against
    ''' TopestObj, so DrawObj must have run.
    ''' </summary>
    Public Sub LoadPlatFormGraphy(ByVal curEleId As Integer, ByVal mbr As MBRDoubleVar, ByVal textSize As Integer)
        Dim retDic As Dictionary(Of String, String) = Nothing
        Dim retLine As Collection = Nothing
        '加载主筋内容
        RebarFunc.StairDataClass.Load_tbl_stair_parameter_data(curEleId, retDic, retLine)
        Dim hmjText As String = ""
        Dim vmjText As String = ""
        Dim hdjText As String = ""
        Dim vdjText As String = ""
        ' retDic is dereferenced straight after loading, so the loader has to assign a dictionary
        ' even when nothing is stored.
        If retDic.Count > 0 Then
            For Each kv In retDic
                Select Case kv.Key.ToLower
                    Case "横向面筋"
                        hmjText = kv.Value
                    Case "纵向面筋"
                        vmjText = kv.Value
                    Case "横向底筋"
                        hdjText = kv.Value
                    Case "纵向底筋"
                        vdjText = kv.Value
                    Case Else
                        ' Keys with no stored line in retLine are skipped; matched entries are
                        ' read as a point array whose first two points give the bar line.
                        If Not retLine.Contains(kv.Key) Then Continue For
                        Dim tmpPtAy() As PointDouble = retLine(kv.Key)
                        '绘制相应文字
                        If kv.Key.Contains("A ") Then       '比如:A 50
                            '上部筋
                            DrawOthers("上部筋", tmpPtAy(0), tmpPtAy(1), textSize, kv.Value)
                        ElseIf kv.Key.Contains("B ") Then       '比如:B 50
                            '中部筋
                            DrawOthers("中部筋", tmpPtAy(0), tmpPtAy(1), textSize, kv.Value)
                        ElseIf kv.Key.Contains("FJ ") Then    '比如:FJ 50
                            '分布筋
                            Dim ang As Double = ComponentMath.GetLineAngle(tmpPtAy(1), tmpPtAy(0))
                            ' The length is rounded with Math.Round, which rounds halves to even,
                            ' so the label DrawFj puts on layer 84 is a whole number, e.g. 1234.6
                            ' gives 1235.
                            Dim len As Double = Math.Round(ComponentMath.CalcDistance(tmpPtAy(0), tmpPtAy(1)))
                            DrawFj(tmpPtAy(0), ang, len, textSize, kv.Value)
                        End If
                End Select
            Next
        End If
        '绘制横向面筋
        DrawHorizontalMJ(mbr, textSize, hmjText)
        '绘制纵向面筋
        DrawVerticalMJ(mbr, textSize, vmjText)
        '绘制横向底筋
        DrawHorizontalDJ(mbr, textSize, hdjText)
        '绘制纵向底筋
        DrawVerticalDJ(mbr, textSize, vdjText)
    End Sub

    ''' <summary>
    ''' Draws the horizontal face bar 1/5 of the height above YMin, inset 30 at each side and
    ''' clipped to TopestObj, with end hooks of textSize/3 toward 270, a union on layer 82 in pen 1
    ''' and a label on layer 83.
    ''' </summary>
    Public Sub DrawHorizontalMJ(ByVal mbr As MBRDoubleVar, ByVal textSize As Integer, ByVal ribText As String)
        If ribText Is Nothing OrElse ribText.Length = 0 Then Return
        ' Example: Y 0 to 1000 and X 0 to 3000 give a line at y 200 from x 30 to 2970 before
        ' clipping.
        Dim nHeight As Double = mbr.YMin + (mbr.YMax - mbr.YMin) / 5
        Dim Pt1 As PointDouble = New PointDouble(mbr.XMin + 30, nHeight)
        Dim Pt2 As PointDouble = New PointDouble(mbr.XMax - 30, nHeight)
        ' CalcInsertPt casts TopestObj to UnionBlock, and GetBegEndPoint then overwrites Pt1 and
        ' Pt2 with the clipped ends.
        Dim tmpObj As GraphicsBlock = CalcInsertPt(TopestObj, Pt1, Pt2)
        tmpObj.GetBegEndPoint(Pt1, Pt2)
        ' With textSize 150 each hook is 50 long.
        Dim Pt1Up As PointDouble = ComponentMath.GetExtendPt(Pt1, 270.0, textSize / 3)
        Dim Pt2Up As PointDouble = ComponentMath.GetExtendPt(Pt2, 270.0, textSize / 3)

        Dim tmpColl As New Collection
        tmpColl.Add(LayerObjectClass.ConstructGraphy(Pt1Up, Pt1))
        tmpColl.Add(LayerObjectClass.ConstructGraphy(Pt1, Pt2))
        tmpColl.Add(LayerObjectClass.ConstructGraphy(Pt2, Pt2Up))

        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal

        Dim rec2 As New GraphyRec
        rec2.fid = ProjFid.NextVal
        rec.caption = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10790)
        rec.type = rec2.fid
        AddUnion(82, tmpColl, rec, 1)

        rec2.caption = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17686) & ribText
        rec2.type = rec.fid
        ' The label uses half the text size rounded by CInt, which rounds halves to even: 75 gives
        ' 38; the label points are moved that far along the hook direction.
        textSize = CInt(textSize / 2)
        Pt1Up = ComponentMath.GetExtendPt(Pt1, 270.0, textSize)
        Pt2Up = ComponentMath.GetExtendPt(Pt2, 270.0, textSize)
        AddTextFont(83, rec2, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17686) & ribText, Pt1Up, Pt2Up, textSize)
    End Sub
    ''' <summary>
    ''' Vertical face bar at XMax less 1/5 of the width, inset 30 from top and bottom, with hooks
    ''' toward 0 and the label points passed in reverse order.
    ''' </summary>
    Public Sub DrawVerticalMJ(ByVal mbr As MBRDoubleVar, ByVal textSize As Integer, ByVal ribText As String)
        If ribText Is Nothing OrElse ribText.Length = 0 Then Return
        ' Example: X 0 to 3000 gives x 2400.
        Dim nHeight As Double = mbr.XMax - (mbr.XMax - mbr.XMin) / 5
        Dim Pt1 As PointDouble = New PointDouble(nHeight, mbr.YMin + 30)
        Dim Pt2 As PointDouble = New PointDouble(nHeight, mbr.YMax - 30)
        Dim tmpObj As GraphicsBlock = CalcInsertPt(TopestObj, Pt1, Pt2)
        tmpObj.GetBegEndPoint(Pt1, Pt2)
        Dim Pt1Up As PointDouble = ComponentMath.GetExtendPt(Pt1, 0.0, textSize / 3)
        Dim Pt2Up As PointDouble = ComponentMath.GetExtendPt(Pt2, 0.0, textSize / 3)

        Dim tmpColl As New Collection
        tmpColl.Add(LayerObjectClass.ConstructGraphy(Pt1Up, Pt1))
        tmpColl.Add(LayerObjectClass.ConstructGraphy(Pt1, Pt2))
        tmpColl.Add(LayerObjectClass.ConstructGraphy(Pt2, Pt2Up))

        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal

        Dim rec2 As New GraphyRec
        rec2.fid = ProjFid.NextVal
        rec.caption = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10802)
        rec.type = rec2.fid
        AddUnion(82, tmpColl, rec, 1)

        rec2.caption = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17686) & ribText
        rec2.type = rec.fid
        textSize = CInt(textSize / 2)
        Pt1Up = ComponentMath.GetExtendPt(Pt1, 0.0, textSize)
        Pt2Up = ComponentMath.GetExtendPt(Pt2, 0.0, textSize)
        AddTextFont(83, rec2, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17686) & ribText, Pt2Up, Pt1Up, textSize)
    End Sub
    ''' <summary>
    ''' Horizontal bottom bar at YMax less 1/5 of the height, hooks toward 90, drawn in pen 2, where
    ''' face bars use pen 1.
    ''' </summary>
    Public Sub DrawHorizontalDJ(ByVal mbr As MBRDoubleVar, ByVal textSize As Integer, ByVal ribText As String)
        If ribText Is Nothing OrElse ribText.Length = 0 Then Return
        ' Example: Y 0 to 1000 gives y 800, the mirror of the face bar at 200.
        Dim nHeight As Double = mbr.YMax - (mbr.YMax - mbr.YMin) / 5
        Dim Pt1 As PointDouble = New PointDouble(mbr.XMin + 30, nHeight)
        Dim Pt2 As PointDouble = New PointDouble(mbr.XMax - 30, nHeight)
        Dim tmpObj As GraphicsBlock = CalcInsertPt(TopestObj, Pt1, Pt2)
        tmpObj.GetBegEndPoint(Pt1, Pt2)
        Dim Pt1Up As PointDouble = ComponentMath.GetExtendPt(Pt1, 90.0, textSize / 3)
        Dim Pt2Up As PointDouble = ComponentMath.GetExtendPt(Pt2, 90.0, textSize / 3)

        Dim tmpColl As New Collection
        tmpColl.Add(LayerObjectClass.ConstructGraphy(Pt1Up, Pt1))
        tmpColl.Add(LayerObjectClass.ConstructGraphy(Pt1, Pt2))
        tmpColl.Add(LayerObjectClass.ConstructGraphy(Pt2, Pt2Up))

        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal

        Dim rec2 As New GraphyRec
        rec2.fid = ProjFid.NextVal
        rec.caption = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10848)
        rec.type = rec2.fid
        AddUnion(82, tmpColl, rec, 2)

        rec2.caption = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17694) & ribText
        rec2.type = rec.fid
        textSize = CInt(textSize / 2)
        Pt1Up = ComponentMath.GetExtendPt(Pt1, 90.0, textSize)
        Pt2Up = ComponentMath.GetExtendPt(Pt2, 90.0, textSize)
        AddTextFont(83, rec2, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17694) & ribText, Pt1Up, Pt2Up, textSize)
    End Sub
    ''' <summary>
    ''' Vertical bottom bar at XMin plus 1/5 of the width, hooks toward 180, pen 2, label points
    ''' reversed.
    ''' </summary>
    Public Sub DrawVerticalDJ(ByVal mbr As MBRDoubleVar, ByVal textSize As Integer, ByVal ribText As String)
        If ribText Is Nothing OrElse ribText.Length = 0 Then Return
        ' Example: X 0 to 3000 gives x 600, mirroring the vertical face bar at 2400.
        Dim nHeight As Double = mbr.XMin + (mbr.XMax - mbr.XMin) / 5
        Dim Pt1 As PointDouble = New PointDouble(nHeight, mbr.YMin + 30)
        Dim Pt2 As PointDouble = New PointDouble(nHeight, mbr.YMax - 30)
        Dim tmpObj As GraphicsBlock = CalcInsertPt(TopestObj, Pt1, Pt2)
        tmpObj.GetBegEndPoint(Pt1, Pt2)
        Dim Pt1Up As PointDouble = ComponentMath.GetExtendPt(Pt1, 180.0, textSize / 3)
        Dim Pt2Up As PointDouble = ComponentMath.GetExtendPt(Pt2, 180.0, textSize / 3)

        Dim tmpColl As New Collection
        tmpColl.Add(LayerObjectClass.ConstructGraphy(Pt1Up, Pt1))
        tmpColl.Add(LayerObjectClass.ConstructGraphy(Pt1, Pt2))
        tmpColl.Add(LayerObjectClass.ConstructGraphy(Pt2, Pt2Up))

        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal

        Dim rec2 As New GraphyRec
        rec2.fid = ProjFid.NextVal
        rec.caption = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10860)
        rec.type = rec2.fid
        AddUnion(82, tmpColl, rec, 2)

        rec2.caption = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17694) & ribText
        rec2.type = rec.fid
        textSize = CInt(textSize / 2)
        Pt1Up = ComponentMath.GetExtendPt(Pt1, 180.0, textSize)
        Pt2Up = ComponentMath.GetExtendPt(Pt2, 180.0, textSize)
        AddTextFont(83, rec2, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17694) & ribText, Pt2Up, Pt1Up, textSize)
    End Sub
    ''' <summary>
    ''' 绘制其他的梯段筋:如上部筋、中部筋等具有面性质的筋
    ''' </summary>
    ''' <param name="style">"上部筋"、"中部筋"</param>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <param name="textSize"></param>
    ''' <param name="ribText">筋的值</param>
    ''' <remarks></remarks>
    Public Sub DrawOthers(ByVal style As String, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal textSize As Integer, ByVal ribText As String)
        ' Empty text or a style other than the two handled cases draws nothing.
        If ribText Is Nothing OrElse ribText.Length = 0 Then Return
        ' The two points are reordered first so that lines in either direction get the same hook
        ' side.
        Dim pts() As PointDouble = ReCalcTowPtPos(pt1, pt2)
        '0交点为起点,1交点为终点
        '求角度
        Dim lineAngle As Double = ComponentMath.GetLineAngle(pts(1), pts(0))
        Select Case style
            Case "上部筋"
                Dim tmpAngle As Double = lineAngle - 90
                ' For line angles above 270 up to 315 the hook side flips to lineAngle + 90, the
                ' reverse of the default.
                If lineAngle > 270 AndAlso lineAngle <= 315 Then
                    tmpAngle = lineAngle + 90
                End If

                Dim Pt1Up As PointDouble = ComponentMath.GetExtendPt(pts(0), tmpAngle, textSize / 3)
                Dim Pt2Up As PointDouble = ComponentMath.GetExtendPt(pts(1), tmpAngle, textSize / 3)

                Dim colls As New Collection
                colls.Add(LayerObjectClass.ConstructGraphy(Pt1Up, pts(0)))
                colls.Add(LayerObjectClass.ConstructGraphy(pts(0), pts(1)))
                colls.Add(LayerObjectClass.ConstructGraphy(pts(1), Pt2Up))

                Dim rec As New GraphyRec
                rec.fid = ProjFid.NextVal

                Dim rec2 As New GraphyRec
                rec2.fid = ProjFid.NextVal

                rec.caption = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17702)
                rec.type = rec2.fid
                AddUnion(82, colls, rec, 1)

                rec2.caption = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17686) & ribText
                rec2.type = rec.fid
                textSize = CInt(textSize / 2)
                Pt1Up = ComponentMath.GetExtendPt(pts(0), tmpAngle, textSize)
                Pt2Up = ComponentMath.GetExtendPt(pts(1), tmpAngle, textSize)
                AddTextFont(83, rec2, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17686) & ribText, Pt2Up, Pt1Up, textSize)
            Case "中部筋"
                ' The middle bar hooks to the side opposite the upper bar, lineAngle + 90, with
                ' the same 270 to 315 flip reversed, and is drawn in pen 2 with the same label
                ' prefix lookup as the bottom bars.
                Dim tmpAngle As Double = lineAngle + 90
                If lineAngle > 270 AndAlso lineAngle <= 315 Then
                    tmpAngle = lineAngle - 90
                End If

                Dim Pt1Up As PointDouble = ComponentMath.GetExtendPt(pts(0), tmpAngle, textSize / 3)
                Dim Pt2Up As PointDouble = ComponentMath.GetExtendPt(pts(1), tmpAngle, textSize / 3)

                Dim colls As New Collection
                colls.Add(LayerObjectClass.ConstructGraphy(Pt1Up, pts(0)))
                colls.Add(LayerObjectClass.ConstructGraphy(pts(0), pts(1)))
                colls.Add(LayerObjectClass.ConstructGraphy(pts(1), Pt2Up))

                Dim rec As New GraphyRec
                rec.fid = ProjFid.NextVal

                Dim rec2 As New GraphyRec
                rec2.fid = ProjFid.NextVal

                rec.caption = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17710)
                rec.type = rec2.fid
                AddUnion(82, colls, rec, 2)

                rec2.caption = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17694) & ribText
                rec2.type = rec.fid
                textSize = CInt(textSize / 2)
                Pt1Up = ComponentMath.GetExtendPt(pts(0), tmpAngle, textSize)
                Pt2Up = ComponentMath.GetExtendPt(pts(1), tmpAngle, textSize)
                AddTextFont(83, rec2, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17694) & ribText, Pt2Up, Pt1Up, textSize)
            Case Else
                Return
        End Select
    End Sub
    ''' <summary>
    ''' Keeps the order when the angle of pt2 to pt1 is from 0 to 90 or between 270 and 360
    ''' exclusive, otherwise swaps; e.g. 45 keeps and 180 swaps, and exactly 270 or 360 also swap.
    ''' </summary>
    Private Function ReCalcTowPtPos(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As PointDouble()
        Dim retPt(1) As PointDouble
        Dim ang As Double = ComponentMath.GetLineAngle(pt2, pt1)
        '如果在0°～90°或270°～360°,则起终点不交换
        If (ang >= 0 AndAlso ang <= 90) OrElse (ang > 270 AndAlso ang < 360) Then
            retPt(0) = pt1 '不交换
            retPt(1) = pt2 '不交换
        Else
            retPt(0) = pt2 '交换
            retPt(1) = pt1 '交换
        End If
        Return retPt
    End Function
    ''' <summary>
    ''' 绘制分布筋
    ''' </summary>
    ''' <param name="pt1"></param>
    ''' <param name="lineAngle"></param>
    ''' <param name="len"></param>
    ''' <param name="textSize"></param>
    ''' <param name="ribText"></param>
    ''' <remarks></remarks>
    Public Function DrawFj(ByVal pt1 As PointDouble, ByVal lineAngle As Double, ByVal len As Double, ByVal textSize As Integer, ByVal ribText As String) As Integer
        ' Returns 0 without drawing when there is no text, otherwise the fid of the bar union,
        ' which the label and length records reference.
        If ribText Is Nothing OrElse ribText.Length = 0 Then Return 0
        Dim pt2 As PointDouble = ComponentMath.GetExtendPt(pt1, lineAngle, len)
        '判断起终点相交没有
        Dim bTurn As Boolean = IsTwoPsTurn(pt1, pt2)
        ' Hooks point to lineAngle - 90 unless IsTwoPsTurn reports the turned case, then to
        ' lineAngle + 90.
        Dim tmpAngle As Double = lineAngle - 90
        If bTurn Then tmpAngle = lineAngle + 90
        Dim Pt1Up As PointDouble = ComponentMath.GetExtendPt(pt1, tmpAngle, textSize / 3)
        Dim Pt2Up As PointDouble = ComponentMath.GetExtendPt(pt2, tmpAngle, textSize / 3)

        Dim colls As New Collection
        colls.Add(LayerObjectClass.ConstructGraphy(Pt1Up, pt1))
        colls.Add(LayerObjectClass.ConstructGraphy(pt1, pt2))
        colls.Add(LayerObjectClass.ConstructGraphy(pt2, Pt2Up))

        Dim rec As New GraphyRec
        rec.fid = ProjFid.NextVal

        Dim rec2 As New GraphyRec
        rec2.fid = ProjFid.NextVal

        Dim rec3 As New GraphyRec
        rec3.fid = ProjFid.NextVal

        rec.caption = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17718)
        rec.type = rec2.fid
        ' Three records link to each other: rec and rec2 hold each other's fid in type and both
        ' hold rec3's in status, while rec3.type holds rec's fid.
        rec.status = rec3.fid
        AddUnion(82, colls, rec, 3)

        rec2.caption = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17726) & ribText
        rec2.type = rec.fid
        rec2.status = rec3.fid
        textSize = CInt(textSize / 2)
        ' The bar text goes on the side away from the hooks and the length text on the hook side,
        ' both at half the text size.
        Pt1Up = ComponentMath.GetExtendPt(pt1, tmpAngle + 180, textSize)
        Pt2Up = ComponentMath.GetExtendPt(pt2, tmpAngle + 180, textSize)
        AddTextFont(83, rec2, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17726) & ribText, Pt2Up, Pt1Up, textSize)

        rec3.type = rec.fid
        Pt1Up = ComponentMath.GetExtendPt(pt1, tmpAngle, textSize)
        Pt2Up = ComponentMath.GetExtendPt(pt2, tmpAngle, textSize)
        AddTextFont(84, rec3, CStr(len), Pt2Up, Pt1Up, textSize)
        Return rec.fid
    End Function
    ''' <summary>
    ''' 判断起终点相交与马槽筋
    ''' </summary>
    ''' <param name="pt1">起始点</param>
    ''' <param name="pt2">终点</param>
    ''' <returns>如果是相交则返回True</returns>
    ''' <remarks></remarks>
    Private Function IsTwoPsTurn(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As Boolean
        ' False for angles from 0 to 90 or above 270 up to 360; unlike ReCalcTowPtPos, exactly 360
        ' counts as not turned.
        Dim ang As Double = ComponentMath.GetLineAngle(pt2, pt1)
        '如果在0°～90°或270°～360°,则起终点不相交
        If (ang >= 0 AndAlso ang <= 90) OrElse (ang > 270 AndAlso ang <= 360) Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Rotates about the origin point of the block's own MBR, so repeated calls on the same block
    ''' share a pivot.
    ''' </summary>
    Public Shared Function GetRoateObj(ByVal obj As GraphicsBlock, ByVal rAng As Double) As GraphicsBlock
        Dim lineOri As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
        Return LayerObjectClass.GetRotateObj(obj, rAng, lineOri)
    End Function
    '将多段线转为unionblock
    Public Sub GetPolylineAndUnionBlock(ByRef obj As GraphicsBlock)
        ' Only polylines change: each pair of neighbouring vertices becomes a two-point line, and
        ' the caller's variable is replaced by a union of them that keeps the pen code.
        If TypeOf obj Is PolyLineBlock Then
            Dim tmpPcode As Integer = obj.PenCode
            Dim objAy() As PolyLineBlock = Nothing
            '处理多段线封闭的
            For i As Integer = 0 To CType(obj, PolyLineBlock).ps.Length - 2
                If objAy Is Nothing Then
                    ReDim objAy(0)
                    objAy(0) = LayerObjectClass.ConstructGraphy(CType(obj, PolyLineBlock).ps(i), CType(obj, PolyLineBlock).ps(i + 1))
                Else
                    ' Upper bound Length grows the array by exactly one slot for the next segment.
                    ReDim Preserve objAy(objAy.Length)
                    objAy(objAy.Length - 1) = LayerObjectClass.ConstructGraphy(CType(obj, PolyLineBlock).ps(i), CType(obj, PolyLineBlock).ps(i + 1))
                End If
            Next
            obj = LayerObjectClass.ConstructGraphy(objAy, Nothing)
            obj.PenCode = tmpPcode
        End If
    End Sub
    '获取涉及fno列表集合图层对象构成的MBR
    Public Function GetEleMbr(ByVal fnos() As Integer) As MBRDoubleVar
        ' Returns the MBR of the first non-Nothing object on layer fnos(0) after polyline
        ' conversion, or Nothing when the layer is empty; only fnos(0) is read.
        Dim selobjs() As Integer = Nothing
        srcCad.GetAllObjs(fnos(0), selobjs)
        If selobjs Is Nothing Then Return Nothing
        For Each i As Integer In selobjs
            Dim obj As GraphicsBlock = srcCad.GetObjValue(fnos(0), i)
            If obj Is Nothing Then Continue For
            GetPolylineAndUnionBlock(obj)
            Return obj.DblMbr
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Same lookup as GetEleMbr but returns the converted block itself.
    ''' </summary>
    Public Function GetLayerObj(ByVal fnos() As Integer) As GraphicsBlock
        Dim selobjs() As Integer = Nothing
        srcCad.GetAllObjs(fnos(0), selobjs)
        If selobjs Is Nothing Then Return Nothing
        For Each i As Integer In selobjs
            Dim obj As GraphicsBlock = srcCad.GetObjValue(fnos(0), i)
            If obj Is Nothing Then Continue For
            GetPolylineAndUnionBlock(obj)
            Return obj
        Next
        Return Nothing
    End Function

    '得出区域内插入点的标准符号
    Public Function CalcInsertPt(ByVal obj As GraphicsBlock, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As GraphicsBlock
        '面域遍历上部线与区域的交点坐标
        Dim objLine As GraphicsBlock = LayerObjectClass.ConstructGraphy(pt1, pt2)
        ' obj must be a UnionBlock; each member clips the line in turn and the next member works
        ' on the result, so trims add up.
        Dim dataCnt = CType(obj, UnionBlock).data.Count
        '得出面域内判定位置，返回的时线段
        For i As Integer = 1 To dataCnt
            Dim bl As GraphicsBlock = CType(obj, UnionBlock).data.Item(i)
            If TypeOf bl Is PolyLineBlock Then
                objLine = PolyLineInsert(obj, objLine, bl)
            Else
                objLine = LineArcArea(obj, objLine, bl)
            End If
        Next
        Return objLine
    End Function

    ''' <summary>
    ''' Trims at the first crossing with the polyline: an end outside the region is pulled in to 30
    ''' from the crossing, and if the point 30 along the line's angle is also outside, the other end
    ''' is moved to 30 on the opposite side instead.
    ''' </summary>
    Private Function PolyLineInsert(ByVal obj As GraphicsBlock, ByVal lineObj As PolyLineBlock, ByVal polyObj As PolyLineBlock) As GraphicsBlock
        Dim k As Integer
        Dim tmppt As PointDouble
        Dim sptA As PointDouble = lineObj.ps(0)
        Dim eptA As PointDouble = lineObj.ps(1)
        For k = 0 To polyObj.ps.Length - 2
            ' A line lying on a polyline segment is returned unchanged at once, with no trimming
            ' for later segments.
            If ComponentMath.IsLineOnLine(sptA, eptA, polyObj.ps(k), polyObj.ps(k + 1)) Then
                Return lineObj
            End If
            ' An intersection counts only when IsLineLineBreak accepts it; otherwise the next
            ' segment is tried.
            tmppt = ComponentMath.GetTowLineIntersecPt(lineObj.ps(0), lineObj.ps(1), polyObj.ps(k), polyObj.ps(k + 1))
            If Not ComponentMath.IsPtDblNothing(tmppt) Then
                If ComponentMath.IsLineLineBreak(lineObj.ps(0), lineObj.ps(1), polyObj.ps(k), polyObj.ps(k + 1), tmppt) Then
                    Dim tmpAng1 As Double = ComponentMath.GetLineAngle(eptA, sptA)
                    ' The start point is tested first, so when both ends lie outside only the
                    ' start side is handled.
                    If Not LayerObjectClass.IsVisible(obj, sptA) Then
                        Dim extPt As PointDouble = ComponentMath.GetExtendPt(tmppt, tmpAng1, 30)
                        If Not LayerObjectClass.IsVisible(obj, extPt) Then
                            extPt = ComponentMath.GetExtendPt(tmppt, tmpAng1 + 180, 30)
                            eptA = extPt
                        Else
                            sptA = extPt
                        End If
                    ElseIf Not LayerObjectClass.IsVisible(obj, eptA) Then
                        Dim extPt As PointDouble = ComponentMath.GetExtendPt(tmppt, tmpAng1 + 180, 30)
                        If Not LayerObjectClass.IsVisible(obj, extPt) Then
                            extPt = ComponentMath.GetExtendPt(tmppt, tmpAng1, 30)
                            sptA = extPt
                        Else
                            eptA = extPt
                        End If
                    End If
                    ' Reached on the first accepted crossing; if both ends are inside, the line is
                    ' rebuilt with its original ends.
                    Return LayerObjectClass.ConstructGraphy(sptA, eptA)
                End If
            End If
        Next
        ' No accepted crossing: the line comes back as passed.
        Return lineObj
    End Function

    '处理横线与圆弧
    Public Function LineArcArea(ByVal Obj As GraphicsBlock, ByVal lineObj As PolyLineBlock, ByVal arcObj As ArcBlock) As GraphicsBlock
        ' Clips against an arc: the intersection points IsArcLineBreak accepts decide the result,
        ' with one point handled like a polyline crossing and two giving a chord between them.
        Dim tmpAyPoint() As PointDouble = Nothing
        ' Arc angles are passed mirrored as 360 - EndAng to 360 - StartAng, the same flip DrawArc
        ' applies.
        ComponentMath.GetArcLineIntersectPt(lineObj.ps(0), lineObj.ps(1), ComponentMath.GetOriginPtByMbr(arcObj.DblMbr), ComponentMath.GetRadiusByMbr(arcObj.DblMbr), 360 - CType(arcObj, ArcBlock).EndAng, 360 - CType(arcObj, ArcBlock).StartAng, tmpAyPoint)

        ' No intersection points at all leaves the line unchanged.
        If tmpAyPoint Is Nothing Then Return lineObj
        Dim tmpPtAy() As PointDouble = Nothing
        ' The accepted points are gathered by growing the array one slot at a time.
        For i As Integer = 0 To tmpAyPoint.Length - 1
            If ComponentMath.IsArcLineBreak(ComponentMath.GetOriginPtByMbr(arcObj.DblMbr), ComponentMath.GetRadiusByMbr(arcObj.DblMbr), 360 - CType(arcObj, ArcBlock).EndAng, 360 - CType(arcObj, ArcBlock).StartAng, lineObj.ps(0), lineObj.ps(1), tmpAyPoint(i)) Then
                If tmpPtAy Is Nothing Then
                    ReDim tmpPtAy(0)
                Else
                    ReDim Preserve tmpPtAy(tmpPtAy.Length)
                End If
                tmpPtAy(tmpPtAy.Length - 1) = tmpAyPoint(i)
            End If
        Next

        ' If no point passes the break test, the line stays as it was.
        If tmpPtAy Is Nothing Then Return lineObj
        Dim resObj As GraphicsBlock = lineObj
        '如果交点为一个则设置一个端点可见
        If tmpPtAy.Length = 1 Then
            ' One accepted point: the end outside the region, start tested first, moves to 30 from
            ' the point, or the other end moves 30 the other way when the first try is outside
            ' too.
            Dim tmpAng1 As Double = ComponentMath.GetLineAngle(lineObj.ps(1), lineObj.ps(0))
            Dim sPt1 As PointDouble = lineObj.ps(0)
            Dim ePt1 As PointDouble = lineObj.ps(1)
            '1、两个点都不存在，只能强制其中一个与一个相交点可见
            If Not LayerObjectClass.IsVisible(Obj, sPt1) Then
                Dim tmpPt As PointDouble = ComponentMath.GetExtendPt(tmpPtAy(0), tmpAng1, 30)
                If Not LayerObjectClass.IsVisible(Obj, tmpPt) Then
                    tmpPt = ComponentMath.GetExtendPt(tmpPtAy(0), tmpAng1 + 180, 30)
                    ePt1 = tmpPt
                Else
                    sPt1 = tmpPt
                End If
            ElseIf Not LayerObjectClass.IsVisible(Obj, ePt1) Then
                Dim tmpPt As PointDouble = ComponentMath.GetExtendPt(tmpPtAy(0), tmpAng1 + 180, 30)
                If Not LayerObjectClass.IsVisible(Obj, tmpPt) Then
                    tmpPt = ComponentMath.GetExtendPt(tmpPtAy(0), tmpAng1, 30)
                    sPt1 = tmpPt
                Else
                    ePt1 = tmpPt
                End If
            End If
            resObj = LayerObjectClass.ConstructGraphy(sPt1, ePt1)
        ElseIf tmpPtAy.Length = 2 Then
            Dim tmpAng1 As Double = ComponentMath.GetLineAngle(tmpPtAy(1), tmpPtAy(0))
            resObj = LayerObjectClass.ConstructGraphy(ComponentMath.GetExtendPt(tmpPtAy(0), tmpAng1, 30), ComponentMath.GetExtendPt(tmpPtAy(1), tmpAng1 + 180, 30))
        End If
        ' Three or more accepted points fall through, and the line is returned unchanged.
        Return resObj
    End Function
End Class
