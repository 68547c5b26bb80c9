' Converts geometry between Revit and the CAD graphics library. Revit curves, points and bounding
' boxes become CAD blocks in millimetres (feet × 304.8), and CAD blocks become Revit curves in
' feet. Floor edge loops are turned into Line/Arc collections by
' TransformEdgeArrayToLineArcCollection and then into CAD shapes, so that area and containment
' tests can sort them into outer boundaries and the holes inside them. GetBoardMaxGraphics builds
' on GetBoardFloorHoleEdgeArray, and GetMaxGraphy builds on GetGraphyByObjs. Every member is
' Shared and no state is kept between calls.
Imports CadLib
Imports Graphics2DLib
Imports GraphicsMathLib
Imports RebarChange
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports RevitLibIxreVik

Public Class RevitTransCadGraphy
    '按板实体精确几何信息
    Public Class FloorHoleEdgeArray
        Public floor As Autodesk.Revit.DB.EdgeArray
        Public hole As Autodesk.Revit.DB.EdgeArrayArray

    End Class
    ''' <summary>
    ''' 获取墙的Cad线条;
    ''' </summary>
    ''' <param name="elm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetWallGraphy(ByVal m_doc As Autodesk.Revit.DB.Document,
                                         ByVal app As Autodesk.Revit.ApplicationServices.Application,
                                         ByVal elm As Autodesk.Revit.DB.Element) As CadLib.GraphicsBlock
        ' blk starts as Nothing and is passed to Graphics2D.GetGraphyByObjCol; whatever that call
        ' leaves in it is what gets returned.
        Dim objColl = Graphics2D.GetLocationCurveToCollection(m_doc, app, elm)
        Dim blk As CadLib.GraphicsBlock = Nothing
        Graphics2D.GetGraphyByObjCol(objColl, blk)
        ' The union step runs only when the collection holds more than four items, for example
        ' five curves. With four or fewer, the block is returned as it was built. blk is passed as
        ' both source and target.
        If objColl IsNot Nothing AndAlso objColl.Count > 4 Then
            LayerObjectClass.UionObjToUnion(blk, blk)
        End If


        Return blk


    End Function
    ''' <summary>
    ''' 将CAd的直线和圆弧转换为Revit图形;
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCurveLineOrArc_Obj(ByVal obj As CadLib.GraphicsBlock, Optional ByVal height As Double = 0) As Autodesk.Revit.DB.Curve

        ' An ArcBlock becomes a Revit Arc through its begin, end and middle points. Any other
        ' block is treated as a straight segment between its begin and end points. height goes
        ' into Z unscaled, so it must already be in feet, unlike X and Y.
        Dim reLine As Autodesk.Revit.DB.Curve = Nothing
        If TypeOf obj Is CadLib.ArcBlock Then
            Dim MidPt As PointDouble = ComponentMath.GetLineArcMiddlePoint(obj)
            Dim Bgpoint, EdPoint As New PointDouble
            obj.GetBegEndPoint(Bgpoint, EdPoint)
            Dim tmpxyz1 As New Autodesk.Revit.DB.XYZ(GraphicsMathLib.Unit.CovertToYC(Bgpoint.X), GraphicsMathLib.Unit.CovertToYC(Bgpoint.Y), height)
            Dim tmpxyz2 As New Autodesk.Revit.DB.XYZ(GraphicsMathLib.Unit.CovertToYC(EdPoint.X), GraphicsMathLib.Unit.CovertToYC(EdPoint.Y), height)
            Dim midxyz As New Autodesk.Revit.DB.XYZ(GraphicsMathLib.Unit.CovertToYC(MidPt.X), GraphicsMathLib.Unit.CovertToYC(MidPt.Y), height)
            ' Arc.Create takes two end points and a third point lying on the arc. That is why the
            ' arc's middle point is used here rather than its centre.
            reLine = Autodesk.Revit.DB.Arc.Create(tmpxyz1, tmpxyz2, midxyz)
        Else
            Dim Bgpoint, EdPoint As New PointDouble
            obj.GetBegEndPoint(Bgpoint, EdPoint)
            ' Millimetres to feet: a begin point with X = 6096 becomes X = 20.0. The arc branch
            ' uses Unit.CovertToYC for the same role instead.
            Dim tmpxyz1 As New Autodesk.Revit.DB.XYZ(Bgpoint.X / 304.8, Bgpoint.Y / 304.8, height)
            Dim tmpxyz2 As New Autodesk.Revit.DB.XYZ(EdPoint.X / 304.8, EdPoint.Y / 304.8, height)
            reLine = RevitLibIxreVik.CreateDetailElement.CreateLine(tmpxyz1, tmpxyz2)
        End If
        Return reLine
    End Function
    ''' <summary>
    ''' 将Revit的曲线转换为CAD;
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLineOrArc_Curev(ByVal Curve As Autodesk.Revit.DB.Curve) As CadLib.GraphicsBlock
        ' Revit coordinates in feet become CAD millimetres, and Z is dropped everywhere. Curve
        ' types other than Arc, Line, HermiteSpline and Ellipse return Nothing.
        Dim reLine As CadLib.GraphicsBlock = Nothing
        If TypeOf Curve Is Autodesk.Revit.DB.Arc Then
            Dim cculine As Autodesk.Revit.DB.Arc = Curve
            ' Radius scaled to millimetres, e.g. 2.5 ft becomes 762 mm.
            Dim oldradiu As Double = cculine.Radius * 304.8
            Dim oldcenterpt As Autodesk.Revit.DB.XYZ = cculine.Center
            Dim NewCenterpt As New CadLib.PointDouble(oldcenterpt.X * 304.8, oldcenterpt.Y * 304.8)
            ' A bound arc keeps its sweep: its end parameters go through TransAngle before the arc
            ' block is built. An unbound arc, a full circle, is built from its centre and radius
            ' alone.
            If cculine.IsBound Then
                Dim oldbgrad As Double = cculine.GetEndParameter(0)
                Dim oldedrad As Double = cculine.GetEndParameter(1)
                TransformGraphy.TransAngle(cculine, oldbgrad, oldedrad)

                reLine = LayerObjectClass.ConstructGraphy1(NewCenterpt, oldradiu, oldbgrad, oldedrad)

            Else
                reLine = LayerObjectClass.ConstructGraphy(NewCenterpt, oldradiu)
            End If
        ElseIf TypeOf (Curve) Is Autodesk.Revit.DB.Line Then
            Dim startpt As New CadLib.PointDouble(Curve.GetEndPoint(0).X * 304.8, Curve.GetEndPoint(0).Y * 304.8)
            Dim endpt As New CadLib.PointDouble(Curve.GetEndPoint(1).X * 304.8, Curve.GetEndPoint(1).Y * 304.8)
            reLine = LayerObjectClass.ConstructGraphy(startpt, endpt)
        ElseIf TypeOf (Curve) Is Autodesk.Revit.DB.HermiteSpline Then
            Dim cpline As Autodesk.Revit.DB.HermiteSpline = Curve
            Dim stpt As Autodesk.Revit.DB.XYZ = cpline.GetEndPoint(0)
            Dim edpt As Autodesk.Revit.DB.XYZ = cpline.GetEndPoint(1)
            ' The spline is approximated by three points: both ends and the point at normalized
            ' parameter 0.5. These go to the three-point ConstructGraphy overload.
            Dim InterePt As Autodesk.Revit.DB.XYZ = cpline.Evaluate(0.5, True)
            Dim Nstpt As CadLib.PointDouble = XYZTransPoint(stpt)
            Dim Nedpt As CadLib.PointDouble = XYZTransPoint(edpt)
            Dim Ninterept As CadLib.PointDouble = XYZTransPoint(InterePt)
            reLine = LayerObjectClass.ConstructGraphy(Nstpt, Nedpt, Ninterept)

        ElseIf TypeOf (Curve) Is Autodesk.Revit.DB.Ellipse Then

            ' The ellipse is replaced by the circular arc through its two ends and its normalized
            ' midpoint. The result matches the ellipse closely only where the ellipse is close to
            ' circular.
            Dim arcobj As Autodesk.Revit.DB.Arc = Autodesk.Revit.DB.Arc.Create(Curve.GetEndPoint(0), Curve.GetEndPoint(1), Curve.Evaluate(0.5, True))
            Dim oldradiu As Double = arcobj.Radius * 304.8
            Dim oldcenterpt As Autodesk.Revit.DB.XYZ = arcobj.Center
            Dim NewCenterpt As New CadLib.PointDouble(oldcenterpt.X * 304.8, oldcenterpt.Y * 304.8)
            If arcobj.IsBound Then
                Dim oldbgrad As Double = arcobj.GetEndParameter(0)
                Dim oldedrad As Double = arcobj.GetEndParameter(1)
                TransformGraphy.TransAngle(arcobj, oldbgrad, oldedrad)
                reLine = LayerObjectClass.ConstructGraphy1(NewCenterpt, oldradiu, oldbgrad, oldedrad)
            Else
                reLine = LayerObjectClass.ConstructGraphy(NewCenterpt, oldradiu)
            End If

        End If
        Return reLine
    End Function
    ''' <summary>
    ''' 将Revit曲线转换为CAD的直线圆弧;
    ''' </summary>
    ''' <param name="line"></param>
    ''' <param name="reLine"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetLineOrArc(ByVal line As Autodesk.Revit.DB.Curve, ByRef reLine As CadLib.GraphicsBlock)
        ' Unlike GetLineOrArc_Curev, this method does not pass the arc's end parameters through
        ' TransAngle; it converts them from radians to degrees directly. For example, π/2 becomes
        ' 90. Points go through TransformGraphy.XYToPointDouble. Ellipses and other curve types
        ' leave reLine unchanged.
        If TypeOf (line) Is Autodesk.Revit.DB.Arc Then
            Dim klin As Autodesk.Revit.DB.Arc = line
            Dim bgRad As Double = klin.GetEndParameter(0)
            bgRad = bgRad / Math.PI * 180
            Dim edRad As Double = klin.GetEndParameter(1)
            edRad = edRad / Math.PI * 180
            Dim centerpt As CadLib.PointDouble = TransformGraphy.XYToPointDouble(klin.Center)
            ' Radius is converted from feet to millimetres, while the centre point is handled by
            ' XYToPointDouble.
            Dim radiu As Double = klin.Radius * 304.8
            reLine = LayerObjectClass.ConstructGraphy(centerpt, radiu, bgRad, edRad)
        ElseIf TypeOf (line) Is Autodesk.Revit.DB.Line Then
            Dim startpt As CadLib.PointDouble = TransformGraphy.XYToPointDouble(line.GetEndPoint(0))
            Dim endpt As CadLib.PointDouble = TransformGraphy.XYToPointDouble(line.GetEndPoint(1))
            reLine = LayerObjectClass.ConstructGraphy(startpt, endpt)
        ElseIf TypeOf (line) Is Autodesk.Revit.DB.HermiteSpline Then
            Dim cpline As Autodesk.Revit.DB.HermiteSpline = line
            Dim stpt As Autodesk.Revit.DB.XYZ = cpline.GetEndPoint(0)
            Dim edpt As Autodesk.Revit.DB.XYZ = cpline.GetEndPoint(1)
            Dim InterePt As Autodesk.Revit.DB.XYZ = cpline.Evaluate(0.5, True)
            Dim Nstpt As CadLib.PointDouble = XYZTransPoint(stpt)
            Dim Nedpt As CadLib.PointDouble = XYZTransPoint(edpt)
            Dim Ninterept As CadLib.PointDouble = XYZTransPoint(InterePt)
            reLine = LayerObjectClass.ConstructGraphy(Nstpt, Nedpt, Ninterept)
        End If
    End Sub

    ''' <summary>
    ''' 将点转换为点;
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function PointTransXYZ(ByVal pt As CadLib.PointDouble, Optional ByVal z As Double = 0) As Autodesk.Revit.DB.XYZ
        ' All three coordinates, z included, are divided by 304.8, so z must be given in
        ' millimetres. For example, (3048, 1524, 0) becomes (10, 5, 0).
        Dim xyz As New Autodesk.Revit.DB.XYZ(pt.X / 304.8, pt.Y / 304.8, z / 304.8)
        Return xyz
    End Function
    ''' <summary>
    ''' 将点转换为点;
    ''' </summary>
    ''' <param name="xyz"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function XYZTransPoint(ByVal xyz As Autodesk.Revit.DB.XYZ) As CadLib.PointDouble
        ' Reverse of PointTransXYZ for X and Y only; Z is discarded.
        Dim Newpt As New CadLib.PointDouble(xyz.X * 304.8, xyz.Y * 304.8)
        Return Newpt

    End Function
    ''' <summary>
    ''' 根据外包盒转为范围值;
    ''' </summary>
    ''' <param name="BoundingBox1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMbrByBoundingBox(ByVal BoundingBox1 As Autodesk.Revit.DB.BoundingBoxXYZ) As CadLib.MBRDoubleVar

        ' Only the plan extent is kept: Min and Max X/Y are scaled to millimetres and Z is
        ' ignored. The box's Transform is not applied, so the values stay in the box's own
        ' coordinates.
        Dim pt1 As New CadLib.MBRDoubleVar
        pt1.XMax = BoundingBox1.Max.X * 304.8
        pt1.YMax = BoundingBox1.Max.Y * 304.8
        pt1.XMin = BoundingBox1.Min.X * 304.8
        pt1.YMin = BoundingBox1.Min.Y * 304.8

        Return pt1

    End Function

    ''' <summary>
    ''' 获取板的形状，如有板预留洞，得到的是包含预留洞的形状.
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBoardMaxGraphics(ByVal m_doc As Autodesk.Revit.DB.Document,
                                          ByVal app As Autodesk.Revit.ApplicationServices.Application,
                                           ByVal elem As Autodesk.Revit.DB.Element, ByRef isHoleDrawFirst As Boolean) As CadLib.GraphicsBlock

        ' The app argument is not used; PubModule.m_app is passed instead. A literal False goes to
        ' the ByRef flag, so the caller's isHoleDrawFirst is never changed here.
        Dim floorHoleLst As List(Of FloorHoleEdgeArray) = GetBoardFloorHoleEdgeArray(m_doc,
                                                                                     PubModule.m_app,
                                                                                     elem, False)
        Dim ReturnObj As CadLib.GraphicsBlock = Nothing
        ' A Nothing or empty list gives Nothing.
        If floorHoleLst Is Nothing OrElse floorHoleLst.Count <= 0 Then Return ReturnObj

        '取得最大边界的
        Dim boardDataCurves As Autodesk.Revit.DB.EdgeArray = floorHoleLst(0).floor

        ' Only the first entry's outer loop is used and its holes are ignored, so the returned
        ' outline still encloses any openings. Edges become a Line/Arc collection and then one CAD
        ' block through this class's GetGraphyByObjCol.
        Dim floor_Max_Graph As Microsoft.VisualBasic.Collection = TransformEdgeArrayToLineArcCollection(boardDataCurves)
        GetGraphyByObjCol(floor_Max_Graph, ReturnObj)

        Return ReturnObj

    End Function

    ''' <summary>
    ''' 将CAD对象转换为图形对象
    ''' </summary>
    ''' <param name="ObjCol">对象</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetGraphyByObjCol(ByVal ObjCol As Microsoft.VisualBasic.Collection,
                                             ByRef obj As CadLib.GraphicsBlock) As Boolean
        ' Returns False only for a Nothing or empty collection. Every non-empty collection returns
        ' True, and with a single item of an unhandled type, obj keeps its incoming value.
        If ObjCol Is Nothing OrElse ObjCol.Count = 0 Then
            Return False
        End If
        ' A single curve becomes one block directly. Microsoft.VisualBasic.Collection is 1-based,
        ' hence index 1.
        If ObjCol.Count = 1 Then
            If (TypeOf (ObjCol(1)) Is Autodesk.Revit.DB.Line) Then
                Dim kline As Autodesk.Revit.DB.Line = ObjCol(1)
                ' ptcol(1) declares two elements, indices 0 and 1. Their fields are set without
                ' New, which requires PointDouble to be a structure.
                Dim ptcol(1) As CadLib.PointDouble
                ptcol(0).X = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(0).X)
                ptcol(0).Y = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(0).Y)
                ptcol(1).X = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(1).X)
                ptcol(1).Y = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(1).Y)
                ' The two-point ConstructGraphy result is cast to PolyLineBlock before being
                ' stored in obj.
                obj = CType(LayerObjectClass.ConstructGraphy(ptcol(0), ptcol(1)), CadLib.PolyLineBlock)
                Return True
            ElseIf TypeOf (ObjCol(1)) Is Autodesk.Revit.DB.Arc Then
                Dim arcObj As Autodesk.Revit.DB.Arc = ObjCol(1)
                Dim ArcBl As New ArcBlock
                Dim TmpCenter As New PointDouble
                TmpCenter.X = GraphicsMathLib.Unit.CovertToMilliMeters(arcObj.Center.X)
                TmpCenter.Y = GraphicsMathLib.Unit.CovertToMilliMeters(arcObj.Center.Y)
                Dim TmpRadius As Double = GraphicsMathLib.Unit.CovertToMilliMeters(arcObj.Radius)
                Dim bgRad As Double = 0
                Dim edRad As Double = 0
                ' bgRad and edRad are passed to TransAngle starting at 0, and then used as the
                ' arc's angles.
                RevitCXConversionLib.TransformGraphy.TransAngle(arcObj, bgRad, edRad)

                ' If IsPtDblNothing reports the centre as empty, ConstructPointdouble is applied
                ' to it before the arc is built.
                If GraphicsMathLib.ComponentMath.IsPtDblNothing(TmpCenter) Then GraphicsMathLib.ComponentMath.ConstructPointdouble(TmpCenter)
                ArcBl = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(TmpCenter, TmpRadius, bgRad, edRad)
                obj = ArcBl
                Return True
            ElseIf TypeOf (ObjCol(1)) Is Autodesk.Revit.DB.HermiteSpline Then
                ' A spline becomes the three-point shape from GetLineOrArc_Curev, and that result
                ' replaces the New ArcBlock.
                Dim sArcBLk As New ArcBlock
                Dim hb As Autodesk.Revit.DB.HermiteSpline = ObjCol(1)
                sArcBLk = GetLineOrArc_Curev(hb)
                obj = sArcBLk
                Return True
            End If
        Else

            ' With more than one item, lines and arcs are collected into two separate arrays, each
            ' grown one slot at a time. Both arrays are then handed to ConstructMaxAreaGraphy, and
            ' its result becomes obj. Either array may still be Nothing; for example, a loop made
            ' only of lines leaves oArc as Nothing.
            Dim oLine As CadLib.PolyLineBlock() = Nothing
            Dim oArc As CadLib.ArcBlock() = Nothing
            Dim oGv As CadLib.GraphicsBlock() = Nothing
            Dim Conut As Integer = ObjCol.Count
            For i As Integer = 1 To Conut
                If TypeOf (ObjCol(i)) Is Autodesk.Revit.DB.Line Then
                    Dim kline As Autodesk.Revit.DB.Line = ObjCol(i)
                    Dim ptcol(1) As CadLib.PointDouble
                    ptcol(0).X = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(0).X)
                    ptcol(0).Y = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(0).Y)
                    ptcol(1).X = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(1).X)
                    ptcol(1).Y = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(1).Y)
                    ' The first item allocates index 0, and each later item extends the array by
                    ' one. Length - 1 is therefore always the new slot; after three lines,
                    ' oLine.Length is 3.
                    If oLine Is Nothing Then
                        ReDim oLine(0)
                    Else
                        ReDim Preserve oLine(oLine.Length)
                    End If
                    oLine(oLine.Length - 1) = LayerObjectClass.ConstructGraphy(ptcol(0), ptcol(1))
                ElseIf TypeOf (ObjCol(i)) Is Autodesk.Revit.DB.Arc Then
                    Dim arcObj As Autodesk.Revit.DB.Arc = ObjCol(i)
                    Dim ArcBl As New ArcBlock
                    Dim TmpCenter As New PointDouble
                    TmpCenter.X = GraphicsMathLib.Unit.CovertToMilliMeters(arcObj.Center.X)
                    TmpCenter.Y = GraphicsMathLib.Unit.CovertToMilliMeters(arcObj.Center.Y)
                    Dim TmpRadius As Double = GraphicsMathLib.Unit.CovertToMilliMeters(arcObj.Radius)
                    Dim bgRad As Double = 0
                    Dim edRad As Double = 0
                    RevitCXConversionLib.TransformGraphy.TransAngle(arcObj, bgRad, edRad)

                    If oArc Is Nothing Then
                        ReDim oArc(0)
                    Else
                        ReDim Preserve oArc(oArc.Length)
                    End If
                    If GraphicsMathLib.ComponentMath.IsPtDblNothing(TmpCenter) Then GraphicsMathLib.ComponentMath.ConstructPointdouble(TmpCenter)
                    oArc(oArc.Length - 1) = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(TmpCenter, TmpRadius, bgRad, edRad)
                ElseIf TypeOf (ObjCol(i)) Is Autodesk.Revit.DB.HermiteSpline Then
                    Dim sArcBLk As New ArcBlock
                    Dim hb As Autodesk.Revit.DB.HermiteSpline = ObjCol(i)
                    If oArc Is Nothing Then
                        ReDim oArc(0)
                    Else
                        ReDim Preserve oArc(oArc.Length)
                    End If
                    oArc(oArc.Length - 1) = GetLineOrArc_Curev(hb)
                End If

            Next
            ' Items keep their ObjCol order within each array, but lines and arcs are no longer
            ' interleaved.
            obj = LayerObjectClass.ConstructMaxAreaGraphy(oLine, oArc)
        End If
        Return True
    End Function
    ''' <summary>
    ''' 获取图形对象
    ''' </summary>
    ''' <param name="ObjCol"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetGraphyByObjs(ByVal ObjCol As Microsoft.VisualBasic.Collection) As List(Of CadLib.GraphicsBlock)
        ' Same conversion as GetGraphyByObjCol, but each curve becomes its own list entry instead
        ' of being merged into one shape. Empty input returns an empty list, not Nothing, and
        ' items of other types are skipped.
        Dim returnList As New List(Of CadLib.GraphicsBlock)

        If ObjCol Is Nothing OrElse ObjCol.Count = 0 Then
            Return returnList
        End If
        ' The single-item branch yields the same one entry the loop would, except that a single
        ' line is cast to PolyLineBlock.
        If ObjCol.Count = 1 Then
            If (TypeOf (ObjCol(1)) Is Autodesk.Revit.DB.Line) Then
                Dim kline As Autodesk.Revit.DB.Line = ObjCol(1)
                Dim ptcol(1) As CadLib.PointDouble
                ptcol(0).X = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(0).X)
                ptcol(0).Y = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(0).Y)
                ptcol(1).X = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(1).X)
                ptcol(1).Y = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(1).Y)
                returnList.Add(CType(LayerObjectClass.ConstructGraphy(ptcol(0), ptcol(1)), CadLib.PolyLineBlock))
                Return returnList
            ElseIf TypeOf (ObjCol(1)) Is Autodesk.Revit.DB.Arc Then
                Dim arcObj As Autodesk.Revit.DB.Arc = ObjCol(1)
                Dim ArcBl As New ArcBlock
                Dim TmpCenter As New PointDouble
                TmpCenter.X = GraphicsMathLib.Unit.CovertToMilliMeters(arcObj.Center.X)
                TmpCenter.Y = GraphicsMathLib.Unit.CovertToMilliMeters(arcObj.Center.Y)
                Dim TmpRadius As Double = GraphicsMathLib.Unit.CovertToMilliMeters(arcObj.Radius)
                Dim bgRad As Double = 0
                Dim edRad As Double = 0
                RevitCXConversionLib.TransformGraphy.TransAngle(arcObj, bgRad, edRad)

                If GraphicsMathLib.ComponentMath.IsPtDblNothing(TmpCenter) Then GraphicsMathLib.ComponentMath.ConstructPointdouble(TmpCenter)
                ArcBl = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(TmpCenter, TmpRadius, bgRad, edRad)
                returnList.Add(ArcBl)
                Return returnList
            ElseIf TypeOf (ObjCol(1)) Is Autodesk.Revit.DB.HermiteSpline Then
                Dim sArcBLk As New ArcBlock
                Dim hb As Autodesk.Revit.DB.HermiteSpline = ObjCol(1)
                sArcBLk = GetLineOrArc_Curev(hb)
                returnList.Add(sArcBLk)
                Return returnList
            End If
        Else

            Dim oLine As CadLib.PolyLineBlock() = Nothing
            Dim oArc As CadLib.ArcBlock() = Nothing
            Dim oGv As CadLib.GraphicsBlock() = Nothing
            Dim Conut As Integer = ObjCol.Count
            For i As Integer = 1 To Conut
                If TypeOf (ObjCol(i)) Is Autodesk.Revit.DB.Line Then
                    Dim kline As Autodesk.Revit.DB.Line = ObjCol(i)
                    Dim ptcol(1) As CadLib.PointDouble
                    ptcol(0).X = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(0).X)
                    ptcol(0).Y = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(0).Y)
                    ptcol(1).X = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(1).X)
                    ptcol(1).Y = GraphicsMathLib.Unit.CovertToMilliMeters(kline.GetEndPoint(1).Y)
                    returnList.Add(LayerObjectClass.ConstructGraphy(ptcol(0), ptcol(1)))
                ElseIf TypeOf (ObjCol(i)) Is Autodesk.Revit.DB.Arc Then
                    Dim arcObj As Autodesk.Revit.DB.Arc = ObjCol(i)
                    Dim ArcBl As New ArcBlock
                    Dim TmpCenter As New PointDouble
                    TmpCenter.X = GraphicsMathLib.Unit.CovertToMilliMeters(arcObj.Center.X)
                    TmpCenter.Y = GraphicsMathLib.Unit.CovertToMilliMeters(arcObj.Center.Y)
                    Dim TmpRadius As Double = GraphicsMathLib.Unit.CovertToMilliMeters(arcObj.Radius)
                    Dim bgRad As Double = 0
                    Dim edRad As Double = 0
                    RevitCXConversionLib.TransformGraphy.TransAngle(arcObj, bgRad, edRad)

                    If GraphicsMathLib.ComponentMath.IsPtDblNothing(TmpCenter) Then GraphicsMathLib.ComponentMath.ConstructPointdouble(TmpCenter)
                    returnList.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy1(TmpCenter, TmpRadius, bgRad, edRad))
                ElseIf TypeOf (ObjCol(i)) Is Autodesk.Revit.DB.HermiteSpline Then
                    Dim sArcBLk As New ArcBlock
                    Dim hb As Autodesk.Revit.DB.HermiteSpline = ObjCol(i)
                    returnList.Add(GetLineOrArc_Curev(hb))
                End If

            Next
        End If
        Return returnList
    End Function

    ''' <summary>
    ''' 获取板的所有Curve线;
    '''  
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBoardFloorHoleEdgeArray(ByVal m_doc As Autodesk.Revit.DB.Document,
                                          ByVal app As Autodesk.Revit.ApplicationServices.Application,
                                           ByVal elem As Autodesk.Revit.DB.Element,
                                           ByRef isHoleDrawFirst As Boolean) As List(Of FloorHoleEdgeArray)


        Dim resultCurves As New Microsoft.VisualBasic.Collection

        Dim returnList As New List(Of FloorHoleEdgeArray)
        Dim floor_Max_Graph As Microsoft.VisualBasic.Collection = Nothing

        '得到本板的所有EdgeArrayArray;
        Dim floor_ACAField As Autodesk.Revit.DB.EdgeArrayArray
        ' Every edge loop of the floor, outer boundaries and openings alike. If this is Nothing or
        ' has size 0, an empty list is returned.
        floor_ACAField = GeometryGraphy.GetBoardEdgeArrayArray(m_doc, app, elem)
        ' A single loop is returned as one floor with an empty hole set, and all shape tests are
        ' skipped.
        If floor_ACAField IsNot Nothing AndAlso floor_ACAField.Size = 1 Then
            Dim newFltr As New FloorHoleEdgeArray
            newFltr.floor = floor_ACAField.Item(0)
            Dim newHole As New Autodesk.Revit.DB.EdgeArrayArray
            newFltr.hole = newHole
            returnList.Add(newFltr)
            Return returnList
        End If
        ' maxArea is taken from the first loop that converts to a shape, not from the largest
        ' loop. Any later loop larger by more than 1 sets isHoleDrawFirst to True. The flag is
        ' only ever set to True here, never reset.
        Dim maxArea As Double = 0
        If floor_ACAField IsNot Nothing AndAlso floor_ACAField.Size > 0 Then

            Dim secG As CadLib.GraphicsBlock = Nothing
            ' Each loop is a candidate floor tested against every loop in the same set. With n
            ' loops the inner body runs n × n times, and each inner pass converts its loop again.
            For Each floor_ACA As Autodesk.Revit.DB.EdgeArray In floor_ACAField

                '将每个面的每个边缘Curve已封闭后转换成对应的Cad图形
                floor_Max_Graph = TransformEdgeArrayToLineArcCollection(floor_ACA)
                If floor_Max_Graph Is Nothing OrElse floor_Max_Graph.Count = 0 Then
                    Continue For
                End If
                '转换为破面，在定位时，直接使用了Graphy.位置属性；*********
                Graphics2D.GetGraphyByObjCol(floor_Max_Graph, secG)
                If secG Is Nothing Then
                    Continue For
                End If
                '板预留洞和板一起绘时，判断预留洞是否已先绘制了;
                If maxArea = 0 Then
                    maxArea = secG.CalcArea()
                End If
                Dim tmpContainHoleEdgeArray As New Autodesk.Revit.DB.EdgeArrayArray     '保存该面包含的洞
                Dim tmpFloorHoleEdgeArray As New FloorHoleEdgeArray

                For Each curFloor_ACA As Autodesk.Revit.DB.EdgeArray In floor_ACAField
                    Dim curFloor_Max_Graph As Microsoft.VisualBasic.Collection _
                                = TransformEdgeArrayToLineArcCollection(curFloor_ACA)
                    If curFloor_Max_Graph Is Nothing OrElse curFloor_Max_Graph.Count = 0 Then
                        Continue For
                    End If
                    '转换为破面，在定位时，直接使用了Graphy.位置属性；*********
                    Dim curG As CadLib.GraphicsBlock = Nothing
                    Graphics2D.GetGraphyByObjCol(curFloor_Max_Graph, curG)
                    If curG Is Nothing Then
                        Continue For
                    End If

                    ' A loop whose area is within 5 of the candidate's and that overlaps it is
                    ' taken as the candidate itself and skipped, so a loop never becomes its own
                    ' hole. Areas are in mm², e.g. 1,000,000 and 1,000,003 count as the same.
                    If Math.Abs(secG.CalcArea() - curG.CalcArea()) < 5 AndAlso
                      OverlayClass.IsOverGraphy(secG, curG) Then
                        Continue For
                    End If
                    If Math.Abs(maxArea - curG.CalcArea()) > 1 AndAlso maxArea < curG.CalcArea() Then
                        isHoleDrawFirst = True
                    End If


                    ' If another loop fully contains the candidate, the candidate lies inside
                    ' another boundary. Its floor and collected holes are cleared, it is not
                    ' returned, and later loops are not examined for it.
                    If LayerObjectClass.IsFullContain(curG, secG) Then
                        tmpFloorHoleEdgeArray.floor = Nothing
                        tmpContainHoleEdgeArray.Clear()
                        Exit For
                    End If

                    ' This is set on each inner pass that gets this far, so the candidate counts
                    ' as a floor unless a containing loop turns up.
                    tmpFloorHoleEdgeArray.floor = floor_ACA

                    ' Example: an outer slab loop A with openings B and C gives one entry, A with
                    ' holes B and C. B and C are each contained by A, so they are discarded as
                    ' candidates.
                    If LayerObjectClass.IsFullContain(secG, curG) Then
                        '一进一出，能进入的当洞处理;
                        tmpContainHoleEdgeArray.Append(curFloor_ACA)
                    End If
                Next

                ' Only candidates not inside another loop are returned, each with its own hole
                ' set.
                If tmpFloorHoleEdgeArray.floor IsNot Nothing Then
                    tmpFloorHoleEdgeArray.hole = tmpContainHoleEdgeArray
                    returnList.Add(tmpFloorHoleEdgeArray)
                End If
            Next
        End If
        Return returnList
    End Function

    ''' <summary>
    ''' 一个Curve一个Line，一个Arc，并保证Line和Arc都为连接在一起的，首尾连接在一起的；
    ''' </summary>
    ''' <param name="edgeArr">Revit中的EdgeArray</param>
    ''' <returns>返回的一个由Linear和Arc组成的集合Collection</returns>
    ''' <remarks></remarks>
    Public Shared Function TransformEdgeArrayToLineArcCollection(ByVal edgeArr As Autodesk.Revit.DB.EdgeArray) As Microsoft.VisualBasic.Collection
        ' Two steps: edges become curves through Edge.AsCurve, then only Line and Arc curves are
        ' kept, in loop order. Curves of other types are dropped without replacement.
        Dim curvArr As Autodesk.Revit.DB.CurveArray = TransformEdgeArrayToCurveArray(edgeArr)
        Return TransformCurveArrayToLineArcCollection(curvArr)
    End Function


    Private Shared Function TransformEdgeArrayToCurveArray(ByVal edgeArr As Autodesk.Revit.DB.EdgeArray) As Autodesk.Revit.DB.CurveArray
        Dim returnCurvArr As New Autodesk.Revit.DB.CurveArray
        ' Nothing or empty input gives an empty CurveArray, which the next step turns into an
        ' empty Collection.
        If edgeArr Is Nothing OrElse edgeArr.Size = 0 Then
            Return returnCurvArr
        End If

        For Each edge As Autodesk.Revit.DB.Edge In edgeArr
            returnCurvArr.Append(edge.AsCurve)
        Next
        Return returnCurvArr
    End Function

    Private Shared Function TransformCurveArrayToLineArcCollection(ByVal curveArr As Autodesk.Revit.DB.CurveArray) As Microsoft.VisualBasic.Collection
        Dim returnCol As New Microsoft.VisualBasic.Collection
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then
            Return returnCol
        End If
        Dim Line As Autodesk.Revit.DB.Line = Nothing
        Dim Arc As Autodesk.Revit.DB.Arc = Nothing
        ' The Line and Arc variables only hold the typed value before Add, and the input order is
        ' preserved.
        For Each curv As Autodesk.Revit.DB.Curve In curveArr
            If TypeOf curv Is Autodesk.Revit.DB.Line Then
                Line = curv
                returnCol.Add(Line)
            ElseIf TypeOf curv Is Autodesk.Revit.DB.Arc Then
                Arc = curv
                returnCol.Add(Arc)
            End If
        Next
        Return returnCol
    End Function
    ''' <summary>
    ''' 获取Revit实体的线面；
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMaxGraphy(ByVal elem As Autodesk.Revit.DB.Element) As CadLib.GraphicsBlock
        '得到本异形板的底面
        Dim floor_ACA As List(Of Autodesk.Revit.DB.Face) = RevitGeometryClass.GetHostObjectBottomFace(elem)
        ' Edges of all bottom faces are gathered into one flat list of separate blocks.
        ' CADCommGraphyClass.GetCloseGraphy then builds closed shapes from that list, and only the
        ' first of them is returned, or Nothing if there are none.
        Dim secG As List(Of CadLib.GraphicsBlock) = New List(Of CadLib.GraphicsBlock)
        Dim floor_Max_Graph As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection

        For Each fa As Autodesk.Revit.DB.Face In floor_ACA
            ' A Nothing face makes the method return Nothing, even if earlier faces were already
            ' converted.
            If fa Is Nothing Then
                Return Nothing
            End If
            '将每个面的每个边缘Curve已封闭后转换成对应的Cad图形
            floor_Max_Graph = RevitGeometryClass.GetFaceEdgesToLineArc(fa)
            If floor_Max_Graph Is Nothing OrElse floor_Max_Graph.Count = 0 Then
                Continue For
            End If
            '转换为破面，在定位时，直接使用了Graphy.位置属性；*********
            Dim curG As List(Of CadLib.GraphicsBlock) = GetGraphyByObjs(floor_Max_Graph)
            secG.AddRange(curG)
        Next
        Dim curGs1 = RebarChange.CADCommGraphyClass.GetCloseGraphy(secG, True)
        If curGs1 IsNot Nothing AndAlso curGs1.Count > 0 Then Return curGs1.First
        Return Nothing


    End Function

    Public Shared Function FloorDefinitionChangeCad(ByVal floorlist As List(Of RevitLibIxreVik.FloorDefinition)) As List(Of RebarChange.CADFloorDefinition)
        ' Copies each floor definition field by field, keeping list order, with the ElementId
        ' reduced to its IntegerValue. An empty list gives an empty list, and Nothing throws on
        ' Count.
        Dim cadfloors As New List(Of RebarChange.CADFloorDefinition)
        For i As Integer = 0 To floorlist.Count - 1
            Dim floors As RevitLibIxreVik.FloorDefinition = floorlist.Item(i)
            Dim cadfloor As New RebarChange.CADFloorDefinition
            cadfloor.mElementId = floors.mElementId.IntegerValue
            cadfloor.mElevation = floors.mElevation
            cadfloor.mName = floors.mName
            cadfloor.Number = floors.Number
            cadfloors.Add(cadfloor)
        Next
        Return (cadfloors)
    End Function
End Class
