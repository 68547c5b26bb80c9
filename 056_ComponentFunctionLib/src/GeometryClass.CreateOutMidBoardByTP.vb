' Builds Revit floors for the parts of a traced outline that fall inside the shape tpGB. The
' outline's corners arrive as a 1-based Collection of UserPointNew. Each edge is rebuilt as a line
' or an arc, taken from a CAD block when the point's Tkey names one, and offset by half a member
' width. Consecutive offset edges are joined into one area, which is overlaid with tpGB, and each
' resulting region is turned into a CurveArray in feet. A floor is made only where a tall probe
' solid over the region meets another floor, and bCreate is set once any floor exists.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports GraphicsMathLib
Imports System.Math
Imports System.IO
Imports CXSolidClass.CXDefaultPara
Imports CadLib
Imports ICSharpCode.SharpZipLib.Zip.Compression
Imports CXSolidClass
Imports CXSolidClass.MathRelation
Imports NPOI.HSSF.UserModel
Imports RevitLibIxreVik
Imports ComponentFunctionLib.GeometryClass
Imports System.Net.Mime.MediaTypeNames
Imports NPOI.HSSF.Record
Imports RevitDbInteractionLibGJ

Partial Public Class GeometryClass

    ''' <summary>
    ''' 根据边界边创建中间梁板，可以创建梁也可以创建板
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="doc"></param>
    ''' <param name="CadObj"></param>
    ''' <param name="BoardPS"></param>
    ''' <param name="Indexs">构件文字ID索引</param>
    ''' <param name="type">构件类型</param>
    ''' <param name="level">标高</param>
    ''' <param name="TpZ">创建位置标高</param>
    ''' <param name="bCreate">是否创建成功</param>
    ''' <param name="tpGB">后天创建几何图形</param>
    Public Shared Sub CreateOutMidBoardByTP(ByVal app As UIApplication, ByVal doc As Document,
                                   ByVal CadObj As GraphicsBlockDataClass,
                                   ByVal BoardPS As Collection, ByVal Indexs() As Integer,
                                   ByVal type As Autodesk.Revit.DB.ElementType, ByVal level As Level, ByVal TpZ As Double, ByRef bCreate As Boolean, tpGB As GraphicsBlock, self As Element)

        Dim trans As Transaction = New Transaction(doc, "Everything")

        ' Edge pieces gathered by the loop below. Each array stays Nothing until its first piece
        ' and then grows by one slot per piece.
        Dim polys() As PolyLineBlock = Nothing '轮廓线
        Dim arcs() As ArcBlock = Nothing '轮廓线圆弧
        Dim path As New System.Drawing.Drawing2D.GraphicsPath
        Dim RectClass As New CloseClassNew
        Dim bReverse As Boolean
        ' The result of CloseClassNew.IsInt decides the order in which the two current edges are
        ' handed to the intersection and piece helpers below.
        bReverse = RectClass.IsInt(BoardPS)
        Dim x, y As Integer

        Dim bi As New BlockInfo
        '第一根线
        Dim AroundGB1, AroundGB2 As GraphicsBlock
        AroundGB1 = Nothing
        AroundGB2 = Nothing
        Dim interPoint As PointDouble = New PointDouble
        Dim Offset1 As Integer = 0
        Dim Offset2 As Integer = 0


        ' The first pair of edges starts with the closing edge, from point Count-1 to point Count.
        ' It is keyed by the last point's Tkey, a block key or -1, and its index, which is tested
        ' against Indexs.
        Dim obj1 As Object = BoardPS(BoardPS.Count)
        Dim o As New UserPointNew
        If obj1 Is Nothing Then
            o = Nothing
        Else
            o = obj1
        End If
        x = o.Tkey
        Dim obj2 As Object = BoardPS(BoardPS.Count)
        Dim o2 As New UserPointNew
        If obj2 Is Nothing Then
            o2 = Nothing
        Else
            o2 = obj2
        End If
        y = o2.index
        ' A Tkey of -1 means no CAD block backs this edge, so a straight segment between the two
        ' points is used with no offset.
        If x = -1 Then
            AroundGB1 = LayerObjectClass.ConstructGraphy(CType(BoardPS(BoardPS.Count - 1), UserPointNew).pt, CType(BoardPS(BoardPS.Count), UserPointNew).pt) '构造line
            Offset1 = 0
        Else
            AroundGB1 = CadObj.BlockInfoDic(x).obj
            ' A polyline block is not used whole: it is replaced by the single segment between the
            ' two points, so only this edge's span takes part.
            If TypeOf AroundGB1 Is PolyLineBlock Then
                AroundGB1 = LayerObjectClass.ConstructGraphy(CType(BoardPS(BoardPS.Count - 1), UserPointNew).pt, CType(BoardPS(BoardPS.Count), UserPointNew).pt) '构造line
            Else
                ' Any block that is not a polyline is treated as an arc. Its centre and radius
                ' come from the block's bounding rectangle, and GetBegEndPtAngle limits the angles
                ' to the part between the two points.
                Dim cen As PointDouble
                cen = ComponentMath.GetOriginPtByMbr(AroundGB1.DblMbr)
                Dim r As Double = ComponentMath.GetRadiusByMbr(AroundGB1.DblMbr)
                Dim startANG, endAng As Double
                startANG = 0
                endAng = 0
                LayerObjectClass.GetBegEndPtAngle(CType(BoardPS(BoardPS.Count - 1), UserPointNew).pt, CType(BoardPS(BoardPS.Count), UserPointNew).pt, CType(AroundGB1, ArcBlock), startANG, endAng)
                AroundGB1 = LayerObjectClass.ConstructGraphy(cen, r, startANG, endAng)

            End If

            ' The edge is offset only when the point's index appears in Indexs. Both divisions
            ' land in Integers, where VB rounds halves to even. For example, a type of 125 gives
            ' CInt(12.5) = 12, and a width of 245 gives an offset of 122.
            If IsContainfid(y, Indexs) Then
                bi = CadObj.BlockInfoDic(x)
                Offset1 = GetElemWidth(doc, CInt(bi.type / 10)) / 2
            Else
                Offset1 = 0
            End If
        End If

        ' The second edge of the first pair runs from point 1 to point 2 and is keyed by point 1's
        ' Tkey and index. It is built the same way as the first edge.
        Dim Obj3 As Object = BoardPS(1)
        Dim o3 As New UserPointNew
        If Obj3 Is Nothing Then
            o3 = Nothing
        Else
            o3 = Obj3
        End If
        x = o3.Tkey
        Dim Obj4 As Object = BoardPS(1)
        Dim o4 As New UserPointNew
        If Obj4 Is Nothing Then
            o4 = Nothing
        Else
            o4 = Obj4
        End If
        y = o4.index
        If x = -1 Then
            AroundGB2 = LayerObjectClass.ConstructGraphy(CType(BoardPS(1), UserPointNew).pt, CType(BoardPS(2), UserPointNew).pt) '构造line
            Offset2 = 0
        Else
            AroundGB2 = CadObj.BlockInfoDic(x).obj
            If TypeOf AroundGB2 Is PolyLineBlock Then
                AroundGB2 = LayerObjectClass.ConstructGraphy(CType(BoardPS(1), UserPointNew).pt, CType(BoardPS(2), UserPointNew).pt) '构造line
            Else
                Dim cen As PointDouble
                cen = ComponentMath.GetOriginPtByMbr(AroundGB2.DblMbr)
                Dim r As Double = ComponentMath.GetRadiusByMbr(AroundGB2.DblMbr)
                Dim startANG, endAng As Double
                startANG = 0
                endAng = 0
                LayerObjectClass.GetBegEndPtAngle(CType(BoardPS(1), UserPointNew).pt, CType(BoardPS(2), UserPointNew).pt, CType(AroundGB2, ArcBlock), startANG, endAng)
                AroundGB2 = LayerObjectClass.ConstructGraphy(cen, r, startANG, endAng)
            End If

            If IsContainfid(y, Indexs) Then
                bi = CadObj.BlockInfoDic(x)
                Offset2 = GetElemWidth(doc, CInt(bi.type / 10)) / 2
            Else
                Offset2 = 0
            End If
        End If

        Dim curGB As GraphicsBlock = Nothing
        If Not bReverse Then
            ' This is the corner where the two offset edges meet, with the arguments swapped when
            ' bReverse is set. If the helper reports no intersection, GetPs supplies points
            ' instead: ps(1) is taken in one order and ps(0) in the reversed order.
            interPoint = LayerObjectClass.GetTowGraphyIntOutPt(AroundGB1, Offset1, AroundGB2, Offset2, Nothing)
            If ComponentMath.IsPtDblNothing(interPoint) Then
                Dim ps() As PointDouble = Nothing
                LayerObjectClass.GetPs(AroundGB1, Offset1, AroundGB2, Offset2, ps)
                interPoint = ps(1)
            End If

        Else
            interPoint = LayerObjectClass.GetTowGraphyIntOutPt(AroundGB2, Offset2, AroundGB1, Offset1, Nothing)
            If ComponentMath.IsPtDblNothing(interPoint) Then
                Dim ps() As PointDouble = Nothing
                LayerObjectClass.GetPs(AroundGB2, Offset2, AroundGB1, Offset1, ps)
                interPoint = ps(0)
            End If

        End If
        ' The Z value is used as given for every curve below, with no millimetre-to-feet
        ' conversion.
        Dim TpElevation As Double = TpZ

        Dim cas As New CurveArray
        ' Each pass pairs the edge that ends at point i with the edge that follows it. The last
        ' pass wraps round to the same pair used before the loop. With Count = 4 the passes pair
        ' (1→2, 2→3), (2→3, 3→4) and (3→4, 1→2), so one piece is produced per pass.
        For i As Integer = 2 To BoardPS.Count
            ' On the last pass the edge after point Count wraps to the edge from point 1 to point
            ' 2, keyed by point 1.
            If i = BoardPS.Count Then

                Dim obj5 As Object = BoardPS(i)
                Dim o5 As New UserPointNew
                If obj5 Is Nothing Then
                    o5 = Nothing
                Else
                    o5 = obj5
                End If
                x = o5.Tkey

                Dim obj6 As Object = BoardPS(i)
                Dim o6 As New UserPointNew
                If obj6 Is Nothing Then
                    o6 = Nothing
                Else
                    o6 = obj6
                End If
                y = o6.index
                If x = -1 Then
                    ' In this wrap-around case Count-1 and Count are the same points as i-1 and i.
                    AroundGB1 = LayerObjectClass.ConstructGraphy(CType(BoardPS(BoardPS.Count - 1), UserPointNew).pt, CType(BoardPS(BoardPS.Count), UserPointNew).pt) '构造line
                    Offset1 = 0
                Else
                    AroundGB1 = CadObj.BlockInfoDic(x).obj
                    If TypeOf AroundGB1 Is PolyLineBlock Then
                        Dim obj7 As Object = BoardPS(i - 1)
                        Dim o7 As New UserPointNew
                        If obj7 Is Nothing Then
                            o7 = Nothing
                        Else
                            o7 = obj7
                        End If
                        Dim obj8 As Object = BoardPS(i)
                        Dim o8 As New UserPointNew
                        If obj8 Is Nothing Then
                            o8 = Nothing
                        Else
                            o8 = obj8
                        End If

                        AroundGB1 = LayerObjectClass.ConstructGraphy(o7.pt, o8.pt) '构造line
                    Else
                        Dim cen As PointDouble
                        cen = ComponentMath.GetOriginPtByMbr(AroundGB1.DblMbr)
                        Dim r As Double = ComponentMath.GetRadiusByMbr(AroundGB1.DblMbr)
                        Dim startANG, endAng As Double
                        startANG = 0
                        endAng = 0
                        LayerObjectClass.GetBegEndPtAngle(CType(BoardPS(i - 1), UserPointNew).pt, CType(BoardPS(i), UserPointNew).pt, CType(AroundGB1, ArcBlock), startANG, endAng)
                        AroundGB1 = LayerObjectClass.ConstructGraphy(cen, r, startANG, endAng)

                    End If

                    If IsContainfid(y, Indexs) Then
                        bi = CadObj.BlockInfoDic(x)
                        Offset1 = GetElemWidth(doc, CInt(bi.type / 10)) / 2
                    Else
                        Offset1 = 0
                    End If
                End If

                ' This rebuilds the edge from point 1 to point 2 exactly as before the loop,
                ' because both pairs were overwritten by the previous pass.
                Dim obj9 As Object = BoardPS(1)
                Dim o9 As New UserPointNew
                If obj9 Is Nothing Then
                    o9 = Nothing
                Else
                    o9 = obj9
                End If
                x = o9.Tkey

                Dim obj10 As Object = BoardPS(1)
                Dim o10 As New UserPointNew
                If obj10 Is Nothing Then
                    o10 = Nothing
                Else
                    o10 = obj10
                End If
                y = o10.index
                If x = -1 Then
                    AroundGB2 = LayerObjectClass.ConstructGraphy(CType(BoardPS(1), UserPointNew).pt, CType(BoardPS(2), UserPointNew).pt) '构造line
                    Offset2 = 0
                Else
                    AroundGB2 = CadObj.BlockInfoDic(x).obj
                    If TypeOf AroundGB2 Is PolyLineBlock Then
                        Dim obj11 As Object = BoardPS(1)
                        Dim o11 As New UserPointNew
                        If obj11 Is Nothing Then
                            o11 = Nothing
                        Else
                            o11 = obj11
                        End If
                        Dim obj12 As Object = BoardPS(2)
                        Dim o12 As New UserPointNew
                        If obj12 Is Nothing Then
                            o12 = Nothing
                        Else
                            o12 = obj12
                        End If
                        AroundGB2 = LayerObjectClass.ConstructGraphy(o11.pt, o12.pt) '构造line
                    Else
                        Dim cen As PointDouble
                        cen = ComponentMath.GetOriginPtByMbr(AroundGB2.DblMbr)
                        Dim r As Double = ComponentMath.GetRadiusByMbr(AroundGB2.DblMbr)
                        Dim startANG, endAng As Double
                        startANG = 0
                        endAng = 0
                        LayerObjectClass.GetBegEndPtAngle(CType(BoardPS(1), UserPointNew).pt, CType(BoardPS(2), UserPointNew).pt, CType(AroundGB2, ArcBlock), startANG, endAng)
                        AroundGB2 = LayerObjectClass.ConstructGraphy(cen, r, startANG, endAng)
                    End If

                    If IsContainfid(y, Indexs) Then
                        bi = CadObj.BlockInfoDic(x)
                        Offset2 = GetElemWidth(doc, CInt(bi.type / 10)) / 2
                    Else
                        Offset2 = 0
                    End If
                End If

            Else

                ' In an inner pass, point i keys the edge from i-1 to i, and point i+1 keys the
                ' next edge. Since i < Count here, i+1 is always a valid index.
                Dim obj13 As Object = BoardPS(i)
                Dim o13 As New UserPointNew
                If obj13 Is Nothing Then
                    o13 = Nothing
                Else
                    o13 = obj13
                End If
                x = o13.Tkey
                Dim obj14 As Object = BoardPS(i)
                Dim o14 As New UserPointNew
                If obj14 Is Nothing Then
                    o14 = Nothing
                Else
                    o14 = obj14
                End If
                y = o14.index
                If x = -1 Then
                    AroundGB1 = LayerObjectClass.ConstructGraphy(CType(BoardPS(i - 1), UserPointNew).pt, CType(BoardPS(i), UserPointNew).pt) '构造line
                    Offset1 = 0
                Else
                    AroundGB1 = CadObj.BlockInfoDic(x).obj
                    If TypeOf AroundGB1 Is PolyLineBlock Then
                        Dim obj15 As Object = BoardPS(i - 1)
                        Dim o15 As New UserPointNew
                        If obj15 Is Nothing Then
                            o15 = Nothing
                        Else
                            o15 = obj15
                        End If
                        Dim obj16 As Object = BoardPS(i)
                        Dim o16 As New UserPointNew
                        If obj16 Is Nothing Then
                            o16 = Nothing
                        Else
                            o16 = obj16
                        End If

                        AroundGB1 = LayerObjectClass.ConstructGraphy(o15.pt, o16.pt) '构造line
                    Else
                        Dim cen As PointDouble
                        cen = ComponentMath.GetOriginPtByMbr(AroundGB1.DblMbr)
                        Dim r As Double = ComponentMath.GetRadiusByMbr(AroundGB1.DblMbr)
                        Dim startANG, endAng As Double
                        startANG = 0
                        endAng = 0
                        LayerObjectClass.GetBegEndPtAngle(CType(BoardPS(i - 1), UserPointNew).pt, CType(BoardPS(i), UserPointNew).pt, CType(AroundGB1, ArcBlock), startANG, endAng)
                        AroundGB1 = LayerObjectClass.ConstructGraphy(cen, r, startANG, endAng)
                    End If

                    If IsContainfid(y, Indexs) Then
                        bi = CadObj.BlockInfoDic(x)
                        Offset1 = GetElemWidth(doc, CInt(bi.type / 10)) / 2
                    Else
                        Offset1 = 0
                    End If
                End If


                ' The second edge of an inner pass runs from point i to point i+1. Its offset
                ' follows the same Indexs rule as the first edge.
                Dim obj17 As Object = BoardPS(i + 1)
                Dim o17 As New UserPointNew
                If obj17 Is Nothing Then
                    o17 = Nothing
                Else
                    o17 = obj17
                End If
                x = o17.Tkey
                Dim obj18 As Object = BoardPS(i + 1)
                Dim o18 As New UserPointNew
                If obj18 Is Nothing Then
                    o18 = Nothing
                Else
                    o18 = obj18
                End If
                y = o18.index
                If x = -1 Then
                    AroundGB2 = LayerObjectClass.ConstructGraphy(CType(BoardPS(i), UserPointNew).pt, CType(BoardPS(i + 1), UserPointNew).pt) '构造line
                    Offset2 = 0
                Else
                    AroundGB2 = CadObj.BlockInfoDic(x).obj
                    If TypeOf AroundGB2 Is PolyLineBlock Then
                        Dim obj19 As Object = BoardPS(i)
                        Dim o19 As New UserPointNew
                        If obj19 Is Nothing Then
                            o19 = Nothing
                        Else
                            o19 = obj19
                        End If
                        Dim obj20 As Object = BoardPS(i + 1)
                        Dim o20 As New UserPointNew
                        If obj20 Is Nothing Then
                            o20 = Nothing
                        Else
                            o20 = obj20
                        End If

                        AroundGB2 = LayerObjectClass.ConstructGraphy(o19.pt, o20.pt) '构造line
                    Else
                        Dim cen As PointDouble
                        cen = ComponentMath.GetOriginPtByMbr(AroundGB2.DblMbr)
                        Dim r As Double = ComponentMath.GetRadiusByMbr(AroundGB2.DblMbr)
                        Dim ang As Double = ComponentMath.GetTowLinesAngle(CType(BoardPS(i), UserPointNew).pt, CType(BoardPS(i + 1), UserPointNew).pt, cen)
                        Dim startANG, endAng As Double
                        startANG = 0
                        endAng = 0
                        LayerObjectClass.GetBegEndPtAngle(CType(BoardPS(i), UserPointNew).pt, CType(BoardPS(i + 1), UserPointNew).pt, CType(AroundGB2, ArcBlock), startANG, endAng) '圆弧
                        AroundGB2 = LayerObjectClass.ConstructGraphy(cen, r, startANG, endAng)
                    End If

                    If IsContainfid(y, Indexs) Then
                        bi = CadObj.BlockInfoDic(x)
                        Offset2 = GetElemWidth(doc, CInt(bi.type / 10)) / 2
                    Else
                        Offset2 = 0
                    End If
                End If
            End If


            ' ps and arcShao are created fresh on each pass, so a piece from one pass cannot carry
            ' into the next.
            Dim ps() As PointDouble = Nothing
            Dim arcShao As New ArcShape
            '如果第一个偏移的空间板
            If Not bReverse Then
                ' The corner computed before the loop is passed in together with the two offset
                ' edges, in the order chosen by bReverse. The result comes back either as two
                ' points in ps or as an arc in arcShao.
                GetBoradPartGraphy(interPoint, AroundGB1, Offset1, AroundGB2, Offset2, ps, arcShao, True)
            Else
                GetBoradPartGraphy(interPoint, AroundGB2, Offset2, AroundGB1, Offset1, ps, arcShao, False)
            End If
            ' A returned point pair becomes one straight piece. A segment the constructor does not
            ' produce is dropped.
            If ps IsNot Nothing Then
                Dim pls As PolyLineBlock = LayerObjectClass.ConstructGraphy(ps(0), ps(1))
                If pls IsNot Nothing Then
                    If polys Is Nothing Then
                        ReDim polys(0)
                    Else
                        ' ReDim Preserve keeps the earlier pieces and adds one slot at the end for
                        ' the new one.
                        ReDim Preserve polys(polys.Length)
                    End If
                    polys(polys.Length - 1) = pls
                End If
            ElseIf Not IsDBNull(arcShao) Then
                Dim arcGB As ArcBlock = LayerObjectClass.ConstructGraphy1(arcShao.OriginPt, arcShao.Radius, arcShao.StartAngle, arcShao.EndAngle)
                If arcGB IsNot Nothing Then
                    If arcs Is Nothing Then
                        ReDim arcs(0)
                    Else
                        ReDim Preserve arcs(arcs.Length)
                    End If
                    arcs(arcs.Length - 1) = arcGB
                End If
            End If

        Next

        ' All straight and arc pieces are combined into one area shape.
        Dim areaGB As GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(polys, arcs)

        '求分割后的轮廓线
        Dim ungb() As UnionBlock = Nothing
        ' The area is overlaid with tpGB, and the resulting regions go into ungb. If no region
        ' results, the method ends without creating anything and bCreate keeps the caller's value.
        OverlayClass.GetOverGraphy(Nothing, tpGB, areaGB, ungb)
        '构造revit对象
        If ungb Is Nothing Then Exit Sub
        Dim cass As New List(Of CurveArray)
        For Each gb As UnionBlock In ungb
            ' Each region is broken back into separate line and arc objects, which are collected
            ' into one CurveArray per region.
            Dim gbs As List(Of GraphicsBlock) = TransAreaobjToLineObj(gb)
            '将每个梁单元化并形成边界集合
            Dim bCas As New CurveArray
            For Each gbo As GraphicsBlock In gbs
                If TypeOf gbo Is PolyLineBlock Then
                    Dim pl As PolyLineBlock = gbo
                    ' CAD coordinates are in millimetres, and 304.8 mm make one foot, Revit's
                    ' internal unit. For example, X = 3048 becomes 10 ft. Z is taken from
                    ' TpElevation unchanged.
                    Dim psp As New XYZ(pl.ps(0).X / 304.8, pl.ps(0).Y / 304.8, TpElevation)
                    Dim pep As New XYZ(pl.ps(1).X / 304.8, pl.ps(1).Y / 304.8, TpElevation)
                    Dim line As Autodesk.Revit.DB.Line = CreateLine(psp, pep) '创建线

                    ' A line that CreateLine does not produce is left out of the loop.
                    If line IsNot Nothing Then
                        bCas.Append(line)
                    End If
                ElseIf TypeOf gbo Is ArcBlock Then
                    Dim arc As ArcBlock = gbo
                    ' The arc's centre is the midpoint of its bounding rectangle. Its radius is
                    ' half the rectangle's width, also converted from millimetres to feet.
                    Dim p As New XYZ(((arc.DblMbr.XMax + arc.DblMbr.XMin) / 2) / 304.8, ((arc.DblMbr.YMax + arc.DblMbr.YMin) / 2) / 304.8, TpElevation)
                    Dim r As Double = ((arc.DblMbr.XMax - arc.DblMbr.XMin) / 2) / 304.8
                    ' The angles are mirrored as 360 minus the angle, and start and end are
                    ' swapped so the range keeps increasing. For StartAng = 30 and EndAng = 90, p1
                    ' = 270° ≈ 4.712 rad and p2 = 330° ≈ 5.760 rad.
                    Dim p1 As Double = (360 - arc.EndAng) / 180 * PI
                    Dim p2 As Double = (360 - arc.StartAng) / 180 * PI
                    ' Arc.Create measures these angles from BasisX toward BasisY, and it needs the
                    ' end angle to be greater than the start angle, which the swap above keeps.
                    Dim autoarc As Autodesk.Revit.DB.Arc = Autodesk.Revit.DB.Arc.Create(p, r, p1, p2, XYZ.BasisX, XYZ.BasisY)
                    bCas.Append(autoarc)
                End If
            Next
            cass.Add(bCas)
        Next
        For Each curv As CurveArray In cass

            ' Only the first closed loop found in each region's curves is used; any further loops
            ' in that region are ignored.
            Dim curveArras As CurveArrArray = GeometryMath.GetCloseCurveArr(curv, True)
            curv = curveArras.Item(0)
            Dim bot As Double = Double.MaxValue
            ' The region is extruded upward as a probe. 1000 / 3048 × 1000 ≈ 328.08 ft, which is
            ' 100 000 mm, so the solid reaches floors far above the outline.
            Dim bl As Solid = CreateSolidFormCurveArr(doc, curv, 1000 / 3048 * 1000, New XYZ(0, 0, 1))
            If bl IsNot Nothing Then
                Dim IsObj As IList(Of Autodesk.Revit.DB.Element) = Nothing
                ' GetElementByInteserct gathers every element the probe solid meets.
                RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(doc, bl, IsObj, Nothing)
                If IsObj.Count <> 0 Then
                    For Each obj As Autodesk.Revit.DB.Element In IsObj
                        ' The element this outline belongs to is excluded by comparing integer
                        ' Ids, so its own bounding box never sets bot.
                        If obj.Id.IntegerValue = self.Id.IntegerValue Then Continue For
                        ' Only elements whose runtime type name is exactly Autodesk.Revit.DB.Floor
                        ' are measured.
                        If (obj.GetType.ToString = "Autodesk.Revit.DB.Floor") Then
                            ' For model elements OwnerViewId is invalid, so GetElement returns
                            ' Nothing and get_BoundingBox gives the model-space box.
                            Dim box As BoundingBoxXYZ = obj.get_BoundingBox(doc.GetElement(obj.OwnerViewId))
                            If Not box Is Nothing Then
                                ' bot ends as the lowest bottom among all floors the probe meets.
                                ' For example, floors with bottoms at 12.0 ft and 9.5 ft give bot
                                ' = 9.5.
                                If box.Min.Z < bot Then bot = box.Min.Z
                            End If
                        End If
                    Next
                End If
            End If
            ' A loop that hits no floor is skipped, and the loops after it are still
            ' created.
            If bot = Double.MaxValue Then Continue For
            Dim flo As Floor = Nothing
            ' The thickness is read in internal feet from the element passed as self, not from the
            ' new floor's type.
            Dim thk As Double = self.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble
            ' Any exception while creating or adjusting this floor is swallowed, so the remaining
            ' regions are still processed.
            Try
                '创建地板
                Dim nurev As CurveArray = GeometryMath.CurveArrVerticalToZ(curv, bot + thk / 2)
                ' Revit accepts document changes only inside an open transaction, and this method
                ' never starts one, so the caller must already hold one.
                flo = RevitLibIxreVik.RevitVersionClass.NewFloor(doc, nurev, type, level, True)
                If flo IsNot Nothing Then
                    ' bCreate is set before the steps that follow, so it stays True even if one of
                    ' those steps throws.
                    bCreate = True
                    flo.ChangeTypeId(type.Id)
                    Dim par As Parameter = flo.Parameter(BuiltInParameter.LEVEL_PARAM)
                    If par IsNot Nothing Then
                        ' When the new floor exposes a level parameter, 0 is written to it.
                        flo.Parameter(BuiltInParameter.LEVEL_PARAM).Set(0)
                    End If

                    ' The property entity is read from the floor type in every case but is
                    ' attached only in the version branch below.
                    Dim entity1 As Autodesk.Revit.DB.ExtensibleStorage.Entity = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(type)

                    ' Only on Revit versions after 2022 is the entity attached and the floor
                    ' moved. The move lifts the floor from its level by the target height minus
                    ' the level's elevation.
                    If doc.Application.VersionNumber > 2022 Then
                        RevitLibIxreVik.RevitDBOClass.AddProperty(flo, entity1)
                        ' For example, a target of 9.75 ft with a level elevation of 3.0 ft gives
                        ' an upward move of 6.75 ft.
                        Dim vecMove As New Autodesk.Revit.DB.XYZ(0, 0, (bot + thk / 2) - level.Elevation)
                        ElementTransformUtils.MoveElement(doc, flo.Id, vecMove)
                    End If


                End If
            Catch ex As Exception

            End Try

        Next
    End Sub


End Class
