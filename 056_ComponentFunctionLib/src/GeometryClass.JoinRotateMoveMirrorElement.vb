' Shared geometry helpers for a Revit add-in: merging bounding boxes, finding faces of one element
' that lie in another's solid, joining overlapping structural framing, rotating, moving and
' mirroring elements, removing joins across a model, chaining curves end to end, and building an
' axis-aligned box around a curve swept by a width and height. The join, rotate, move and mirror
' helpers call JoinGeometryUtils and ElementTransformUtils directly, so the caller must already
' have a transaction open. UnjoinAllGeometry is the exception: it starts and commits its own
' transactions, so it must run when none is open, and it resets the shared m_docIsChanged flag.
' UpdateIds keeps a semicolon-separated list of element ids in a text parameter of a host element.
Imports System.Windows.Forms
Imports System.Collections.ObjectModel
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports GraphicsMathLib.ComponentMath
Imports RevitLibIxreVik.RevitVersionClass
Imports RevitGeometryLib.GeometryGraphy
Imports RevitLibIxreVik.RevitClass
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.Part3DViewClass

Partial Public Class GeometryClass

#Region "获取外边界"
    ''' <summary>
    ''' Builds the union of two boxes by taking the per-axis minimum of the Min corners and maximum
    ''' of the Max corners, e.g. Min(0,0,0)/Max(2,1,1) with Min(1,-1,0)/Max(3,0.5,2) gives
    ''' Min(0,-1,0)/Max(3,1,2). Only Min and Max are read and neither box's Transform is applied, so
    ''' both boxes must be in the same coordinate system.
    ''' </summary>
    Public Shared Function GetNewBoundingBox(bBox1 As BoundingBoxXYZ, bBox2 As BoundingBoxXYZ) As BoundingBoxXYZ
        ''这段代码要求：1、急需。2、不要删除。3、不要修改。4、小心使用
        Dim newBBox As New BoundingBoxXYZ
        Dim xMin As Double = Math.Min(bBox1.Min.X, bBox2.Min.X)
        Dim yMin As Double = Math.Min(bBox1.Min.Y, bBox2.Min.Y)
        Dim zMin As Double = Math.Min(bBox1.Min.Z, bBox2.Min.Z)
        newBBox.Min = New XYZ(xMin, yMin, zMin)
        Dim xMax As Double = Math.Max(bBox1.Max.X, bBox2.Max.X)
        Dim yMax As Double = Math.Max(bBox1.Max.Y, bBox2.Max.Y)
        Dim zMax As Double = Math.Max(bBox1.Max.Z, bBox2.Max.Z)
        newBBox.Max = New XYZ(xMax, yMax, zMax)
        Return newBBox
    End Function
#End Region

#Region "是否在墙内"
    ''' <summary>
    ''' Returns the faces of elem1 whose edges each give at least one intersection segment with the
    ''' first solid of elem2. An empty list comes back when elem2 yields no solid or elem1 yields no
    ''' faces.
    ''' </summary>
    Public Shared Function GetInSolidFaces(doc As Document, elem1 As Element, elem2 As Element) As List(Of Face)
        Dim faces = New List(Of Face)
        Dim sds = GetSolidFromInstance(doc, elem2)
        If sds.Count = 0 Then
            Return faces
        End If
        Dim sd = sds(0)
        Dim fs = GetFacesFromInstance(doc, doc.Application, elem1)
        If fs.Count = 0 Then
            Return faces
        End If
        Dim scio = New SolidCurveIntersectionOptions()
        scio.ResultType = SolidCurveIntersectionMode.CurveSegmentsInside
        For Each f In fs
            Dim bIn = True
            ' A single edge with zero segments rejects the face. The inner Exit For leaves the
            ' edge loop, and the check after it leaves the remaining loops.
            For Each el As EdgeArray In f.EdgeLoops
                For Each ed As Edge In el
                    Dim cs = sd.IntersectWithCurve(ed.AsCurve(), Nothing)
                    If cs.SegmentCount = 0 Then
                        bIn = False
                        Exit For
                    End If
                Next
                If bIn = False Then
                    Exit For
                End If
            Next
            If bIn Then
                faces.Add(f)
            End If
        Next
        Return faces
    End Function
#End Region

#Region "合模"
    ''' <summary>
    ''' Joins a structural framing element with each intersecting element of the same type and
    ''' category. For each pair, the element with the larger second size value from
    ''' GetBeamDimensionSize is passed first to JoinGeometry. For example, if this element's value
    ''' is 0.5 and a neighbour's is 0.8, the neighbour goes first; on a tie this element goes first.
    ''' </summary>
    Public Shared Sub JoinGeometry(doc As Document, element As Element)


        '根据实体相交关系批量合模构件
        If element.Category.Id.IntegerValue <> BuiltInCategory.OST_StructuralFraming Then
            Return
        End If
        '获取重合实体
        Dim elementList As IList(Of Element) = Nothing
        GetElementByInteserct(doc, element.GetType(), element.Category.Id.IntegerValue, element, elementList)


        ' Returns early when no intersecting elements come back, including when the list is left
        ' as Nothing.
        If elementList Is Nothing OrElse elementList.Count = 0 Then
            Return
        End If


        '合模顺序，越小越先合模
        Dim cbeam As Element = Nothing  '要buf的
        Dim cwall As Element = Nothing

        ' Start at 1, which is the value that gets compared if GetBeamDimensionSize leaves them
        ' unassigned.
        Dim ch As Double = 1
        Dim cw As Double = 1
        GetBeamDimensionSize(doc, element, ch, cw)
        '开始进行合模计算
        For Each elem As Element In elementList
            Dim h As Double = 1
            Dim w As Double = 1
            GetBeamDimensionSize(doc, elem, h, w)

            If cw < w Then
                '合模优先级计算
                cbeam = elem
                cwall = element
            Else
                cbeam = element
                cwall = elem
            End If

            JoinGeometryUtils.JoinGeometry(doc, cbeam, cwall)
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Returns the counterclockwise angle in radians, from 0 up to but not including 2π, from
    ''' global X to the instance's X basis. Any element that is not a FamilyInstance gives 0.
    ''' </summary>
    Public Shared Function GetElementRotateAngle(element As Element) As Double
        Dim familyInst = TryCast(element, FamilyInstance)
        If familyInst Is Nothing Then
            Return 0
        End If
        Dim trans As Transform = familyInst.GetTransform()
        Dim angleD = trans.BasisX.AngleTo(XYZ.BasisX)

        ''判断角度大小，顺时针大于180°的，返回的是负值
        Dim dj1 As XYZ = trans.BasisX.CrossProduct(XYZ.BasisX)
        If dj1.Z > 0 Then
            angleD = 2 * PI - angleD
        End If

        Return angleD
    End Function

#Region "旋转"
    ''' <summary>
    ''' Rotates about a vertical axis running from z=0 to z=10. Only X and Y of the pivot matter.
    ''' The pivot is Pt when it is given; otherwise it is the location point, or the centre point of
    ''' the location curve, or the origin if the element has neither. A positive Angle turns
    ''' counterclockwise seen from above, following the right-hand rule about +Z.
    ''' </summary>
    Public Shared Sub RotateElement(doc As Document, elem As Element, Angle As Double, Optional Pt As XYZ = Nothing)
        Dim axis As Line
        If Pt Is Nothing Then
            Dim iPt As XYZ = XYZ.Zero
            Dim loca As Location = elem.Location
            If TypeOf loca Is LocationPoint Then
                iPt = CType(loca, LocationPoint).Point
            ElseIf TypeOf loca Is LocationCurve Then
                iPt = GetCenterPtForCurve(GetLocationCurve(elem))
            End If
            Dim Pt1 = New XYZ(iPt.X, iPt.Y, 0)
            Dim Pt2 = New XYZ(iPt.X, iPt.Y, 10)
            axis = CreateLine(Pt1, Pt2)
        Else
            Dim StartPt As New XYZ(Pt.X, Pt.Y, 0)
            Dim TargetPt As New XYZ(Pt.X, Pt.Y, 10)
            axis = CreateLine(StartPt, TargetPt)
        End If

        ' Equals is an exact comparison, so an angle that is only close to 2π after rounding still
        ' triggers a rotation.
        If Angle.Equals(0) OrElse Angle.Equals(2 * PI) Then
            Return
        End If
        ElementTransformUtils.RotateElement(doc, elem.Id, axis, Angle)
    End Sub
#End Region

#Region "围绕Y轴旋转"
    ''' <summary>
    ''' Same as RotateElement, but the axis is parallel to Y through the pivot's X and Z. Only a
    ''' LocationPoint supplies the pivot here; elements with a curve location rotate about an axis
    ''' through the origin's X and Z.
    ''' </summary>
    Public Shared Sub RotateElement_Y(doc As Document, elem As Element, Angle As Double, Optional Pt As XYZ = Nothing)
        ''绕Y轴旋转
        Dim axis As Line
        If Pt Is Nothing Then
            Dim iPt As XYZ = XYZ.Zero
            Dim loca As Location = elem.Location
            If TypeOf loca Is LocationPoint Then
                iPt = CType(loca, LocationPoint).Point
            End If
            Dim Pt1 = New XYZ(iPt.X, 0, iPt.Z)
            Dim Pt2 = New XYZ(iPt.X, 10, iPt.Z)
            axis = CreateLine(Pt1, Pt2)
        Else
            Dim StartPt As New XYZ(Pt.X, 0, Pt.Z)
            Dim TargetPt As New XYZ(Pt.X, 10, Pt.Z)
            axis = CreateLine(StartPt, TargetPt)
        End If
        If Angle.Equals(0) OrElse Angle.Equals(2 * PI) Then
            Return
        End If

        ElementTransformUtils.RotateElement(doc, elem.Id, axis, Angle)
    End Sub
#End Region

#Region "平移"

    Public Shared Sub MoveElement(doc As Document, elem As Element, V As XYZ)
        ElementTransformUtils.MoveElement(doc, elem.Id, V)
    End Sub

    ''' <summary>
    ''' Moves the element by TargetPt - StartPt. With b2D left True the Z part is dropped: start
    ''' (1,2,3) and target (4,6,9) give a move of (3,4,0) instead of (3,4,6).
    ''' </summary>
    Public Shared Sub MoveElement(doc As Document, elem As Element, StartPt As XYZ, TargetPt As XYZ, Optional b2D As Boolean = True)
        Dim MovePt As XYZ = TargetPt - StartPt
        If b2D Then
            MovePt = New XYZ(MovePt.X, MovePt.Y, 0)
        End If
        ElementTransformUtils.MoveElement(doc, elem.Id, MovePt)
    End Sub

#End Region

    ''' <summary>
    ''' Holds the result returned by MirrorElement. It is cleared before each mirror so a result
    ''' from an earlier call is not returned again.
    ''' </summary>
    Private Shared m_MirrorElement As Element
    Public Shared Function MirrorElement(doc As Document, elem As Element, origin As XYZ) As Element
        ' A normal of BasisX makes the mirror plane parallel to YZ, so points reflect across x =
        ' origin.X.
        Dim norm As XYZ = XYZ.BasisX
        Dim mPl As Plane = NewPlane(norm, origin)
        m_MirrorElement = Nothing
        ElementTransformUtils.MirrorElement(doc, elem.Id, mPl)
        Return m_MirrorElement
    End Function

#Region "所有合模的去掉"
    ''' <summary>
    ''' Collects the elements visible in a temporary 3D view, then deletes that view in its own
    ''' transaction before removing or checking joins. If the view cannot be created, it shows a
    ''' message and returns False. Otherwise it returns True whatever the list overload reports.
    ''' </summary>
    Public Shared Function UnjoinAllGeometry(doc As Document, Optional bJC As Boolean = False) As Boolean
        Dim view = Create3DView(doc, "临时三维视图", True)
        If view Is Nothing Then
            TaskDialog.Show("提示：", "模型检查时发生异常！")
            Return False
        End If
        ' The collector is bound to the view id, so elements are gathered before the view is
        ' deleted.
        Dim Elems = New FilteredElementCollector(doc, view.Id).ToElements()
        Dim t2 = New Transaction(doc, "Unjoin")
        t2.Start()
        doc.Delete(view.Id)
        t2.Commit()

        UnjoinAllGeometry(doc, Elems, bJC)
        m_docIsChanged = False
        Return True
    End Function

    ''' <summary>
    ''' With bJC True this only checks for joins: it returns False at the first element that has
    ''' any, and makes no transaction or changes. Otherwise it unjoins every element inside one
    ''' transaction while showing progress, and returns True.
    ''' </summary>
    Public Shared Function UnjoinAllGeometry(doc As Document, Elems As IList(Of Element), Optional bJC As Boolean = False) As Boolean

        Dim prg As ProgressClass = New ProgressClass()
        Dim t = New Transaction(doc, "Everything")


        If bJC = True Then
            '检查模型中是否含有合模的原件
            For Each elem In Elems
                Dim joinedIds = JoinGeometryUtils.GetJoinedElements(doc, elem)
                If joinedIds.Count <> 0 Then
                    Return False
                End If
            Next
        Else
            Try
                Dim i As Integer
                prg.StartProgress("模型检查中！")

                t.Start()

                i = 0
                For Each elem In Elems
                    i += 1
                    ' The / operator divides as floating point, so the 3rd of 12 elements reports
                    ' 25. With an empty list the loop never runs, so there is no division by zero.
                    prg.SetProgress("模型检查中！", i / Elems.Count * 100)

                    UnjoinGeometry(doc, elem)
                Next
            Catch ex As Exception
            Finally
                If t.HasStarted() Then
                    prg.SetProgress("模型检查中！", 100)
                    t.Commit()
                End If
                prg.EndProgress()
            End Try
        End If

        Return True
    End Function

#End Region

#Region "排序曲线"
    ''' <summary>
    ''' Chains curves end to end starting from curveArr(0), so the array must not be empty. Each
    ''' outer pass scans for a curve that touches the current joint point within 0.001 on every
    ''' axis. It appends a rebuilt copy whose start lies at the joint, and the joint moves to that
    ''' copy's far end. There are at most Size passes, so a broken chain returns only the part that
    ''' connects. A matching curve that is neither a Line nor an Arc moves the joint but is not
    ''' appended.
    ''' </summary>
    Public Shared Function OrderLines(curveArr As CurveArray) As CurveArray
        Dim orderCa = New CurveArray()
        '第一根
        Dim cl0 = curveArr(0)
        Dim Pt0 = cl0.GetEndPoint(0)
        Dim Pt1 = cl0.GetEndPoint(1)
        Dim jPt As XYZ = Pt1
        orderCa.Append(cl0)

        For i As Integer = 0 To curveArr.Size - 1
            If orderCa.Size = curveArr.Size Then
                Exit For
            End If
            For Each cl As Curve In curveArr
                Dim s As XYZ = cl.GetEndPoint(0)
                Dim e As XYZ = cl.GetEndPoint(1)
                ' Skips the curve matched last, identified by its endpoints in either direction,
                ' so the search cannot step straight back onto it.
                If s.IsAlmostEqualTo(Pt0) AndAlso e.IsAlmostEqualTo(Pt1) OrElse s.IsAlmostEqualTo(Pt1) AndAlso e.IsAlmostEqualTo(Pt0) Then
                    Continue For
                End If


                If Abs(jPt.X - s.X) < 0.001 AndAlso Abs(jPt.Y - s.Y) < 0.001 AndAlso Abs(jPt.Z - s.Z) < 0.001 Then
                    jPt = e
                    Pt0 = s
                    Pt1 = e
                    If cl.GetType() = GetType(Line) Then
                        orderCa.Append(CreateLine(s, e))
                    ElseIf cl.GetType() = GetType(Arc) Then
                        Dim arcCurve = TryCast(cl, Arc)
                        ' The parameter span is converted to degrees to choose the last argument
                        ' of CreateArc. For example, a span of 1.2π is 216°, which passes -1; a
                        ' span of 0.5π is 90°, which passes 1.
                        If Abs(arcCurve.GetEndParameter(0) - arcCurve.GetEndParameter(1)) * 180 / PI > 180 Then
                            orderCa.Append(CreateArc(arcCurve.Center, arcCurve.Radius, s, e, -1))
                        Else
                            orderCa.Append(CreateArc(arcCurve.Center, arcCurve.Radius, s, e, 1))
                        End If

                    End If
                    Exit For
                ElseIf Abs(jPt.X - e.X) < 0.001 AndAlso Abs(jPt.Y - e.Y) < 0.001 AndAlso Abs(jPt.Z - e.Z) < 0.001 Then
                    jPt = s
                    Pt0 = s
                    Pt1 = e
                    If cl.GetType() = GetType(Line) Then
                        ' The curve touches the joint at its end, so it is rebuilt with its
                        ' endpoints swapped to keep the chain running in one direction.
                        orderCa.Append(CreateLine(e, s))
                    ElseIf cl.GetType() = GetType(Arc) Then
                        Dim arcCurve = TryCast(cl, Arc)
                        If Abs(arcCurve.GetEndParameter(0) - arcCurve.GetEndParameter(1)) * 180 / PI > 180 Then
                            orderCa.Append(CreateArc(arcCurve.Center, arcCurve.Radius, e, s, -1))
                        Else
                            orderCa.Append(CreateArc(arcCurve.Center, arcCurve.Radius, e, s, 1))
                        End If

                    End If
                    Exit For
                End If
            Next
        Next
        Return orderCa
    End Function

    ''' <summary>
    ''' Reorders the blocks of a 1-based VB Collection into a connected chain that starts at item 1.
    ''' At least two items are needed, because items 1 and 2 are read. OrderUnion is left untouched
    ''' when Union is Nothing or empty.
    ''' </summary>
    Public Shared Sub UnionTransOrderUnion(Union As UnionBlock, ByRef OrderUnion As UnionBlock)
        If IsNothing(Union) OrElse Union.data.Count = 0 Then
            Return
        End If
        Dim geoTemp As GraphicsBlock = Nothing
        Dim firstBeginPt As PointDouble = New PointDouble()
        Dim firstEndPt As PointDouble = New PointDouble()
        Dim secondBeginPt As PointDouble = New PointDouble()
        Dim secondEndPt As PointDouble = New PointDouble()
        Dim jointPt As PointDouble = New PointDouble()

        Dim geo2 As GraphicsBlock = DirectCast(Union.data.Item(1), GraphicsBlock)
        geo2.GetBegEndPoint(firstBeginPt, firstEndPt)
        Dim geo3 As GraphicsBlock = DirectCast(Union.data.Item(2), GraphicsBlock)
        geo3.GetBegEndPoint(secondBeginPt, secondEndPt)

        ' The joint is the end of item 1 that meets item 2, so the walk continues into item 2
        ' next.
        If IsSamePoint(firstBeginPt, secondBeginPt) Or IsSamePoint(firstBeginPt, secondEndPt) Then
            jointPt = firstBeginPt
        Else
            jointPt = firstEndPt
        End If

        OrderUnion = New UnionBlock()
        OrderUnion.data = New Collection()
        OrderUnion.data.Add(Union.data.Item(1),,,)
        Dim m As Integer = 1
        Do
            If OrderUnion.data.Count = Union.data.Count Then
                Return
            End If
            Dim j As Integer
            ' Each pass skips only the index added last and takes the first block that touches the
            ' joint, then moves the joint to that block's other end.
            For j = 1 To Union.data.Count
                If j = m Then
                    Continue For
                End If
                geoTemp = DirectCast(Union.data.Item(j), GraphicsBlock)
                geoTemp.GetBegEndPoint(firstBeginPt, firstEndPt)
                '四种线段端点的相连情况
                If IsSamePoint(firstBeginPt, jointPt) OrElse IsSamePoint(firstEndPt, jointPt) Then
                    If IsSamePoint(firstBeginPt, jointPt) Then
                        jointPt = firstEndPt
                    Else
                        jointPt = firstBeginPt
                    End If
                    OrderUnion.data.Add(geoTemp,,,)
                    m = j
                    Exit For
                End If
            Next
            ' When the For loop finishes without Exit For, j ends at Count + 1. That means no
            ' block touched the joint, so the chain stops short.
            If j > Union.data.Count Then
                Return
            End If
        Loop
    End Sub
#End Region

    ''' <summary>
    ''' Sets bBox to the XY extent of the curve's two endpoints, offset to both sides by half of b,
    ''' with Z running from the start point's Z to that Z plus h. Endpoints are converted from feet
    ''' to millimetres (×304.8) for MoveByCross and divided back afterwards. For example, b = 2 ft
    ''' gives an offset of 609.6 / 2 = 304.8 mm. A negative h would put Min.Z above Max.Z here;
    ''' SetBoundingBoxByCurve1 orders the Z values instead.
    ''' </summary>
    Public Shared Sub SetBoundingBoxByCurve(curve As Curve, b As Double, h As Double, ByRef bBox As BoundingBoxXYZ, Optional ScaleDbl As Double = 1.0)
        Dim vector0 As XYZ = New XYZ()
        Dim vector1 As XYZ = New XYZ()
        Dim z0 = curve.GetEndPoint(0).Z
        Dim p0 = New PointDouble(curve.GetEndPoint(0).X * 304.8, curve.GetEndPoint(0).Y * 304.8)
        Dim p1 = New PointDouble(curve.GetEndPoint(1).X * 304.8, curve.GetEndPoint(1).Y * 304.8)
        Dim p2 = New PointDouble(curve.GetEndPoint(0).X * 304.8, curve.GetEndPoint(0).Y * 304.8)
        Dim p3 = New PointDouble(curve.GetEndPoint(1).X * 304.8, curve.GetEndPoint(1).Y * 304.8)


        '依据两侧面距对两侧边进行偏移
        MoveByCross(p0, p1, b * 304.8 / 2)
        MoveByCross(p2, p3, -b * 304.8 / 2)
        '根据宽度对上表面和下表面进行偏移
        Dim outline11 As Outline = New Outline(New XYZ(p1.X / 304.8, p1.Y / 304.8, z0), New XYZ(p2.X / 304.8, p2.Y / 304.8, z0 + h))
        Dim outline12 As Outline = New Outline(New XYZ(p2.X / 304.8, p2.Y / 304.8, z0), New XYZ(p1.X / 304.8, p1.Y / 304.8, z0 + h))

        Dim outline31 As Outline = New Outline(New XYZ(p0.X / 304.8, p0.Y / 304.8, z0), New XYZ(p3.X / 304.8, p3.Y / 304.8, z0 + h))
        Dim outline32 As Outline = New Outline(New XYZ(p3.X / 304.8, p3.Y / 304.8, z0), New XYZ(p0.X / 304.8, p0.Y / 304.8, z0 + h))

        ' The box corners are the maximum and minimum X and Y over all four offset points, back in
        ' feet.
        Dim o0 = Math.Max(p0.X / 304.8, p1.X / 304.8)
        o0 = Math.Max(p2.X / 304.8, o0)
        o0 = Math.Max(p3.X / 304.8, o0)

        Dim o1 = Math.Max(p0.Y / 304.8, p1.Y / 304.8)
        o1 = Math.Max(p2.Y / 304.8, o1)
        o1 = Math.Max(p3.Y / 304.8, o1)

        Dim oo0 = Math.Min(p0.X / 304.8, p1.X / 304.8)
        oo0 = Math.Min(p2.X / 304.8, oo0)
        oo0 = Math.Min(p3.X / 304.8, oo0)

        Dim oo1 = Math.Min(p0.Y / 304.8, p1.Y / 304.8)
        oo1 = Math.Min(p2.Y / 304.8, oo1)
        oo1 = Math.Min(p3.Y / 304.8, oo1)

        bBox.Max = New XYZ(o0, o1, z0 + h)
        bBox.Min = New XYZ(oo0, oo1, z0)
    End Sub

    ''' <summary>
    ''' Same XY extent as SetBoundingBoxByCurve, without the outline objects.
    ''' </summary>
    Public Shared Sub SetBoundingBoxByCurve1(curve As Curve, b As Double, h As Double, ByRef bBox As BoundingBoxXYZ, Optional ScaleDbl As Double = 1.0)
        Dim vector0 As XYZ = New XYZ()
        Dim vector1 As XYZ = New XYZ()
        Dim z0 = curve.GetEndPoint(0).Z
        Dim p0 = New PointDouble(curve.GetEndPoint(0).X * 304.8, curve.GetEndPoint(0).Y * 304.8)
        Dim p1 = New PointDouble(curve.GetEndPoint(1).X * 304.8, curve.GetEndPoint(1).Y * 304.8)
        Dim p2 = New PointDouble(curve.GetEndPoint(0).X * 304.8, curve.GetEndPoint(0).Y * 304.8)
        Dim p3 = New PointDouble(curve.GetEndPoint(1).X * 304.8, curve.GetEndPoint(1).Y * 304.8)


        '依据两侧面距对两侧边进行偏移
        MoveByCross(p0, p1, b * 304.8 / 2)
        MoveByCross(p2, p3, -b * 304.8 / 2)

        Dim o0 = Math.Max(p0.X / 304.8, p1.X / 304.8)
        o0 = Math.Max(p2.X / 304.8, o0)
        o0 = Math.Max(p3.X / 304.8, o0)

        Dim o1 = Math.Max(p0.Y / 304.8, p1.Y / 304.8)
        o1 = Math.Max(p2.Y / 304.8, o1)
        o1 = Math.Max(p3.Y / 304.8, o1)

        Dim oo0 = Math.Min(p0.X / 304.8, p1.X / 304.8)
        oo0 = Math.Min(p2.X / 304.8, oo0)
        oo0 = Math.Min(p3.X / 304.8, oo0)

        Dim oo1 = Math.Min(p0.Y / 304.8, p1.Y / 304.8)
        oo1 = Math.Min(p2.Y / 304.8, oo1)
        oo1 = Math.Min(p3.Y / 304.8, oo1)

        ' Z runs between z0 and z0 + h, with the lower of the two in Min.
        bBox.Max = New XYZ(o0, o1, Math.Max(z0, z0 + h))
        bBox.Min = New XYZ(oo0, oo1, Math.Min(z0, z0 + h))
    End Sub
    ''' <summary>
    ''' Returns True when an open form has the same Name as ofrm, and sets that first match to
    ''' TopMost. Returns False when there is no match.
    ''' </summary>
    Public Shared Function IsFromOpen(ByVal ofrm As Form) As Boolean
        IsFromOpen = False

        For Each frm As Form In Windows.Forms.Application.OpenForms
            If frm.Name = ofrm.Name Then
                '防止Activate时,无法获取焦点.原因未找到
                frm.TopMost = True
                IsFromOpen = True
                Exit For
            End If
        Next frm
    End Function
    ''' <summary>
    ''' 更新Ids
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function UpdateIds(doc As Document, hostElem As Element, pName As String, InId As ElementId, ClassName As String) As Boolean
        ' A Nothing value from GetProperValue makes the method return False without writing
        ' anything. An empty value becomes just the new id.
        Dim vs As String = GetProperValue(hostElem, doc, pName)
        If vs Is Nothing Then
            Return False
        End If
        If vs = "" Then
            vs = InId.IntegerValue
        Else
            '已经存在了，
            Dim lst As List(Of ElementId) = New List(Of ElementId)
            ' Rebuilds the list keeping only ids whose element still exists and whose "构件类型" value
            ' equals ClassName, then appends InId. For example, "101;;205" with element 205 gone
            ' becomes "101;" followed by InId. Empty pieces from doubled or trailing semicolons
            ' are skipped.
            Dim ss() As String = vs.Split(";"c)
            For Each s As String In ss
                If s = "" Then
                    Continue For
                End If
                '检查存在吗？

                Dim es = doc.GetElement(New ElementId(CInt(s)))
                If es IsNot Nothing AndAlso GetProperValue(es, doc, "构件类型") = ClassName Then
                    lst.Add(es.Id)
                End If
            Next

            vs = ""
            For i As Integer = 0 To lst.Count - 1
                vs &= lst(i).ToString()
                vs &= ";"
            Next
            vs &= InId.ToString()
        End If

        SetProperValue(hostElem, doc, pName, vs)

        Return True
    End Function

End Class
