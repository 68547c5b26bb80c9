' Cuts openings and places sleeve family instances where a line crosses a wall, floor or framing
' instance. The opening methods find the host face the line hits, take the hit point from
' FindFaceCurve, and build a rectangular or circular profile around it; widths and heights are
' used as half-extents or radii. The sleeve methods get a size-named type from GetFamily, place an
' instance along or at the line, write doubled sizes to the type and set the instance's level
' offset. The creating methods modify the document, so the caller must already have a transaction
' open. The floor and framing opening methods work inside a sub-transaction that is rolled back on
' any exception.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports RevitLibIxreVik
Public Class OpenHoleFunctionClass

    ''' <summary>
    ''' Folder for the family files. It is set once when the object is built and is joined with
    ''' "\name.rfa" whenever a family has to be loaded from disk.
    ''' </summary>
    Private path As String = CommFun.GetFamilyFilePath("套管")

    ''' <summary>
    ''' 建立墙开洞
    ''' </summary>
    ''' <param name="doc">文档</param>
    ''' <param name="wall">墙体</param>
    ''' <param name="curve">面起点</param>
    ''' <param name="dWidth">洞口宽</param>
    ''' <param name="dHeigh">洞口高</param>
    Public Sub CreateOpen(
                doc As Document,
                wall As Wall,
                curve As Curve,
                dWidth As Double,
                dHeigh As Double,
                Optional IsRectangles As Boolean = True,
                Optional dirW As Double = 0,
                Optional dirH As Double = 0)
        ' Picks the face whose normal points along wall.Orientation (angle 0) and the face
        ' pointing the opposite way (angle π). Only the first face's hit point drives the opening.
        Dim face1 As Face = FindWallFace(wall, 0)
        Dim face2 As Face = FindWallFace(wall, Math.PI)
        ' Gives Nothing when the line misses that face; either branch below then fails on the
        ' Nothing point.
        Dim xyz As XYZ = FindFaceCurve(face1, curve)
        Dim xyz2 As XYZ = FindFaceCurve(face2, curve)

        If IsRectangles Then
            ' Both sizes act as half-extents, each with its extra margin added. For example,
            ' dWidth 1 and dirW 0.5 give dir 1.5, so the opening spans 3 ft along the wall.
            Dim dir As Double = dWidth + dirW
            Dim hei As Double = dHeigh + dirH
            Dim wallV As XYZ = FindWallVector(wall)
            ' Builds the two opposite corners of the rectangle: the top corner is up by hei and
            ' along the wall by dir, and the bottom corner is down and back by the same amounts.
            Dim xyzT As XYZ = xyz + XYZ.BasisZ * hei
            xyzT = xyzT + wallV.Normalize() * dir
            Dim xyzE As XYZ = xyz - XYZ.BasisZ * hei
            xyzE = xyzE - wallV.Normalize() * dir

            ' This overload has no sub-transaction of its own and creates the opening directly
            ' from the two corner points.
            Dim open As Opening = doc.Create.NewOpening(wall, xyzT, xyzE)
        Else
            Try
                Dim newFamSymbol As FamilySymbol = Nothing
                Dim familyPath As String = path & "\墙圆形开洞.rfa"

                Dim family As Autodesk.Revit.DB.Family = Nothing

                ' First tries an existing symbol of the round-opening family; the file is loaded
                ' only when none is found.
                newFamSymbol = Comm.LayoutFamily(doc, "墙圆形开洞")

                If newFamSymbol Is Nothing Then
                    ' SubTransaction.Start needs a transaction that is already open, so this works
                    ' only inside the caller's transaction.
                    Dim tran1 As New SubTransaction(doc)
                    tran1.Start()
                    Dim LoadOption As MyFamilyLoadOptions
                    LoadOption = New MyFamilyLoadOptions()
                    Dim bLoad As Boolean = doc.LoadFamilySymbol(familyPath, "墙圆形开洞", newFamSymbol)
                    tran1.Commit()
                End If
                ' If loading still gave no symbol, tries the lookup again. A symbol that was found
                ' is activated, as Revit requires before placing an instance of it.
                If newFamSymbol Is Nothing Then
                    newFamSymbol = Comm.LayoutFamily(doc, "墙圆形开洞")
                Else
                    newFamSymbol.Activate()
                End If

                Dim wallLevel As Level = TryCast(doc.GetElement(wall.LevelId), Level) '返回墙柱标高
                ' Places the round family hosted on the wall at the face hit point. Any exception
                ' from here on is caught below and ignored, so the method returns normally.
                Dim famInst As FamilyInstance = doc.Create.NewFamilyInstance(xyz, newFamSymbol, wall, StructuralType.NonStructural)

                Dim directPara As Parameter = famInst.GetParameters("直径")(0)
                ' The size plus its margin is used as a radius, so the diameter parameter gets
                ' twice that value.
                Dim dztl As Double = (dWidth + dirW)
                directPara.Set(dztl * 2)
                ' Offset from the wall's level to the bottom of the circle. For example, hit Z 13,
                ' level elevation 10 and radius 0.5 give an offset of 2.5.
                Dim wallLev As Double = xyz.Z - wallLevel.Elevation
                Dim fjvb As Parameter = famInst.Parameter(CType(-1001361, BuiltInParameter)) '偏移量
                fjvb.Set(wallLev - dztl) 'xyz是线与面的交点 dztl是直径的一半
            Catch ex As Exception

            End Try

        End If


    End Sub

    ''' <summary>
    ''' 建立板开洞
    ''' </summary>
    ''' <param name="doc">文档</param>
    ''' <param name="elem">构建主体</param>
    ''' <param name="curve">面起点</param>
    ''' <param name="dWidth">洞口长</param>
    ''' <param name="dHeigh">洞口宽</param>
    Public Sub CreateOpen(
                doc As Document,
                elem As Floor,
                curve As Curve,
                dWidth As Double,
                dHeigh As Double,
                Optional IsRectangles As Boolean = True)
        Dim t As New SubTransaction(doc)
        t.Start()
        Try
            ' Uses the floor face whose normal points down (within 0.01 rad of -Z), so the line
            ' must cross the underside.
            Dim face1 As Face = FindFloorFace(elem, 0)
            Dim xyz As XYZ = FindFaceCurve(face1, curve)

            Dim cadarr As New CurveArray
            If IsRectangles Then
                Dim hei = dHeigh
                Dim wid = dWidth

                ' Axis-aligned rectangle centred on the hit point: ±dHeigh along X and ±dWidth
                ' along Y. For example, dWidth 0.5 and dHeigh 1 give a 2 ft by 1 ft hole. The four
                ' corners are joined in order into a closed loop.
                Dim xyzT_N = xyz + XYZ.BasisX * hei
                xyzT_N += XYZ.BasisY * wid
                Dim xyzT_R = xyz + XYZ.BasisX * hei
                xyzT_R += -XYZ.BasisY * wid
                Dim xyzT_L = xyz + -XYZ.BasisX * hei
                xyzT_L += -XYZ.BasisY * wid
                Dim xyzT_S = xyz + -XYZ.BasisX * hei
                xyzT_S += XYZ.BasisY * wid

                Dim curve_t1 As Curve = Line.CreateBound(xyzT_N, xyzT_R)
                Dim curve_t2 As Curve = Line.CreateBound(xyzT_R, xyzT_L)
                Dim curve_t3 As Curve = Line.CreateBound(xyzT_L, xyzT_S)
                Dim curve_t4 As Curve = Line.CreateBound(xyzT_S, xyzT_N)

                cadarr.Append(curve_t1)
                cadarr.Append(curve_t2)
                cadarr.Append(curve_t3)
                cadarr.Append(curve_t4)
            Else
                Dim stAngle As Double = 0
                Dim enAngle As Double = Math.PI
                Dim enAngle2 As Double = Math.PI * 2
                Dim xVec As XYZ = XYZ.BasisX
                Dim yVec As XYZ = XYZ.BasisY

                ' dWidth is the radius. Two half arcs in the XY plane through the hit point close
                ' the loop.
                Dim radius As Double = dWidth
                Dim ac1 As Arc = Arc.Create(xyz, radius, stAngle, enAngle, xVec, yVec)
                Dim ac2 As Arc = Arc.Create(xyz, radius, enAngle, enAngle2, xVec, yVec)

                cadarr.Append(ac1)
                cadarr.Append(ac2)
            End If

            ' True cuts the opening square to the face rather than straight down.
            Dim open As Opening = doc.Create.NewOpening(elem, cadarr, True)



            t.Commit()

        Catch ex As Exception
            t.RollBack()
        End Try

    End Sub

    ''' <summary>
    ''' 建立其它构件开洞
    ''' </summary>
    ''' <param name="doc">文档</param>
    ''' <param name="elem">构建主体</param>
    ''' <param name="curve">构件</param>
    ''' <param name="dWidth">洞口长</param>
    ''' <param name="dHeigh">洞口宽</param>
    Public Sub CreateOpen(
                doc As Document,
                elem As FamilyInstance,
                curve As Curve,
                dWidth As Double,
                dHeigh As Double,
                Optional IsRectangles As Boolean = True)
        Dim t As New SubTransaction(doc)
        t.Start()
        Try
            Dim normal As XYZ = Comm.DirectionAxisByLine(TryCast(curve, Line))
            ' A direction with any Z component stops the method here after rolling back, so
            ' nothing is created.
            If normal.Z <> 0 Then
                t.RollBack()
                Return
            End If
            Dim face1 As Face = Comm.FindElementFace(elem, normal)
            Dim opt As New Options
            opt.ComputeReferences = True
            opt.DetailLevel = ViewDetailLevel.Medium
            Dim facels As List(Of Face) = elem.GetFaceByElement(opt)
            Dim xyz As XYZ = FindFaceCurve(face1, curve)
            ' Falls back to searching all planar faces of the element that face the same way.
            If xyz Is Nothing Then
                xyz = FindXyzOnFaceByLineElem(curve, elem, False)
            End If
            Dim cadarr As New CurveArray
            If IsRectangles Then
                Dim hei = dHeigh
                Dim wid = dWidth

                Dim curve_t1 As Curve = Nothing
                Dim curve_t2 As Curve = Nothing
                Dim curve_t3 As Curve = Nothing
                Dim curve_t4 As Curve = Nothing

                If normal.Z <> 0 Then
                    Dim xyzT_N = xyz + XYZ.BasisX * hei
                    xyzT_N += XYZ.BasisY * wid
                    Dim xyzT_R = xyz + XYZ.BasisX * hei
                    xyzT_R += -XYZ.BasisY * wid
                    Dim xyzT_L = xyz + -XYZ.BasisX * hei
                    xyzT_L += -XYZ.BasisY * wid
                    Dim xyzT_S = xyz + -XYZ.BasisX * hei
                    xyzT_S += XYZ.BasisY * wid


                    curve_t1 = Line.CreateBound(xyzT_N, xyzT_R)
                    curve_t2 = Line.CreateBound(xyzT_R, xyzT_L)
                    curve_t3 = Line.CreateBound(xyzT_L, xyzT_S)
                    curve_t4 = Line.CreateBound(xyzT_S, xyzT_N)

                Else
                    ' Rectangle in the vertical plane through the beam's axis: N and S are offset
                    ' by +wid along the beam and R and L by -wid, while N and R are raised by hei
                    ' and L and S lowered. The hole is therefore 2*hei tall and 2*wid long.
                    Dim vec As XYZ = FindBeamVector(elem)
                    Dim xyzT_N = xyz + XYZ.BasisZ * hei
                    xyzT_N += vec.Normalize() * wid
                    ' Subtracting -Z times hei is the same as adding it, so R sits at the same
                    ' height as N.
                    Dim xyzT_R = xyz - (-XYZ.BasisZ) * hei
                    xyzT_R -= vec.Normalize() * wid
                    Dim xyzT_L = xyz + (-XYZ.BasisZ) * hei
                    xyzT_L -= vec.Normalize() * wid
                    Dim xyzT_S = xyz - XYZ.BasisZ * hei
                    xyzT_S += vec.Normalize() * wid


                    curve_t1 = Line.CreateBound(xyzT_N, xyzT_R)
                    curve_t2 = Line.CreateBound(xyzT_R, xyzT_L)
                    curve_t3 = Line.CreateBound(xyzT_L, xyzT_S)
                    curve_t4 = Line.CreateBound(xyzT_S, xyzT_N)

                End If


                cadarr.Append(curve_t1)
                cadarr.Append(curve_t2)
                cadarr.Append(curve_t3)
                cadarr.Append(curve_t4)
            Else
                Dim stAngle As Double = 0
                Dim enAngle2 As Double = Math.PI * 2

                Dim radius As Double = dWidth

                ' The circle's plane takes the hit face's normal. A non-planar face gives Nothing
                ' here, which throws and rolls the sub-transaction back.
                Dim pf As PlanarFace = TryCast(face1, PlanarFace)
                Dim plane As Plane = RevitVersionClass.NewPlane(pf.FaceNormal, xyz)
                Dim ac1 As Arc = Arc.Create(plane, radius, stAngle, enAngle2)
                cadarr.Append(ac1)
            End If


            ' The reference-face value follows the same Z test as above, with the numbers cast
            ' directly to the enum.
            Dim e As Autodesk.Revit.Creation.eRefFace = CType(1, Autodesk.Revit.Creation.eRefFace)
            If normal.Z <> 0 Then
                e = CType(7, Autodesk.Revit.Creation.eRefFace)
            Else
                e = CType(4, Autodesk.Revit.Creation.eRefFace)
            End If
            Dim open As Opening = doc.Create.NewOpening(elem, cadarr, e)
            t.Commit()

        Catch ex As Exception
            t.RollBack()
        End Try

    End Sub

    ''' <summary>
    ''' 创建穿墙套管
    ''' </summary>
    Public Sub CreateDrivepipe(
                doc As Document,
                wall As Wall,
                leve As Level,
                cur As Curve,
                dWidth As Double,
                dHeigh As Double,
                Optional IsRectangles As Boolean = True,
                Optional tgSCLength As Double = 0)
        ' GetFamily returns a type named after the size in millimetres, so each size gets its own
        ' type. If no type can be found or made, nothing is placed.
        Dim aFamilySymbol As FamilySymbol = Nothing
        If IsRectangles Then
            aFamilySymbol = GetFamily(doc, "穿墙方形套管", dWidth, dHeigh)
        Else
            aFamilySymbol = GetFamily(doc, "穿墙圆形套管", dWidth, 0)
        End If
        If aFamilySymbol Is Nothing Then
            Return
        End If
        Dim lineSleeve As Line
        Dim lsPoint = cur.GetEndPoint(0)
        Dim leSpoint = cur.GetEndPoint(1)
        If tgSCLength <> 0 Then
            ' tgSCLength is a fraction of the line length, not a distance. Each end is pushed
            ' outward by that fraction: a 2 ft line with 0.25 grows 0.5 ft at each end, to 3 ft.
            Dim lsNewPoint = lsPoint + (lsPoint - leSpoint) * tgSCLength
            Dim leNewPoint = leSpoint + (leSpoint - lsPoint) * tgSCLength
            lineSleeve = Line.CreateBound(lsNewPoint, leNewPoint)
        Else
            ' With no extension the curve is cast directly, which throws if it is not a Line.
            lineSleeve = CType(cur, Line)
        End If


        ' Line-based placement, so the sleeve's length follows lineSleeve.
        Dim famInst As FamilyInstance = doc.Create.NewFamilyInstance(lineSleeve, aFamilySymbol, leve, StructuralType.NonStructural)
        Dim fSymbol = TryCast(doc.GetElement(famInst.GetTypeId()), FamilySymbol)
        ' The sizes are written to the type, not the instance, so they affect every instance of
        ' that size-named type. Half-sizes are doubled to give full dimensions.
        If IsRectangles Then
            Dim sleeve_Height As Parameter = fSymbol.GetParameters("套管高度")(0)
            Dim sle_Height As Double = sleeve_Height.AsDouble()
            Dim d As Double = dHeigh
            sleeve_Height.Set(d * 2)
            Dim sleeve_Width As Parameter = fSymbol.GetParameters("套管宽度")(0)
            Dim sle_Width As Double = sleeve_Width.AsDouble()
            d = dWidth
            sleeve_Width.Set(d * 2)
        Else
            Dim sleeve_inside As Parameter = fSymbol.GetParameters("内半径")(0)
            Dim sle_inside As Double = sleeve_inside.AsDouble()
            ' Inner radius is 10 mm (10/304.8 ft) less than the outer radius, which is dWidth.
            Dim d As Double = dWidth - 10 / 304.8
            sleeve_inside.Set(d)
            Dim sleeve_outside As Parameter = fSymbol.GetParameters("外半径")(0)
            Dim sle_outside As Double = sleeve_outside.AsDouble()
            d = dWidth
            sleeve_outside.Set(d)
        End If
        ' Uses the original start point, not the extended one, for the offset from the level. For
        ' example, Z 12.5 on a level at 10 gives 2.5.
        Dim tgmm As Double = lsPoint.Z - leve.Elevation
        Dim fjpim As Parameter = famInst.Parameter(CType(-1001574, BuiltInParameter))
        fjpim.Set(tgmm)
    End Sub

    ''' <summary>
    ''' 创建穿楼板开孔
    ''' </summary>
    Public Sub CreateDrivepipe(
                doc As Document,
                floor As Floor,
                leve As Level,
                curve As Curve,
                dWidth As Double,
                dHeigh As Double,
                Optional IsRectangles As Boolean = True,
                Optional distance As Double = 0,
                Optional scLength As Double = 0)

        Dim sPoint As XYZ = curve.GetEndPoint(0)
        Dim ePoint As XYZ = curve.GetEndPoint(1)

        ' A bound line between the same end points, used only as the rotation axis below.
        Dim newCu As Curve = Line.CreateBound(sPoint, ePoint)

        Dim fm As FamilySymbol = Nothing
        If IsRectangles Then
            fm = GetFamily(doc, "矩形洞口套管", dWidth, dHeigh)
        Else
            fm = GetFamily(doc, "圆形洞口套管", dWidth, 0)
        End If
        If fm Is Nothing Then Return
        ' Placed at the start point and hosted on the floor at the given level.
        Dim fam As FamilyInstance = doc.Create.NewFamilyInstance(sPoint, fm, floor, leve, StructuralType.NonStructural)
        Dim FSymbol As FamilySymbol = TryCast(doc.GetElement(fam.GetTypeId), FamilySymbol)
        ' As with the wall sleeve, these are type parameters; half-sizes are doubled and the
        ' sleeve gap is written unchanged.
        If IsRectangles Then
            Dim dMh As Parameter = FSymbol.GetParameters("洞高度")(0)
            Dim hei As Double = dMh.AsDouble()
            dMh.Set(dHeigh * 2)
            Dim dMw As Parameter = FSymbol.GetParameters("洞宽度")(0)
            Dim wid As Double = dMw.AsDouble()
            dMw.Set(dWidth * 2)
            Dim dtg As Parameter = FSymbol.GetParameters("套管与洞口间距")(0)
            dtg.Set(distance)
        Else
            Dim diaMet As Parameter = FSymbol.GetParameters("套管内径")(0)
            Dim dia As Double = diaMet.AsDouble()
            ' distance is in feet like the sizes, as OpenHoleClass.OpenFun passes it. The sum is a
            ' radius, so it is doubled to give the inner diameter.
            Dim tgNj As Double = dWidth + distance
            diaMet.Set(tgNj * 2)
            Dim dPh As Parameter = FSymbol.GetParameters("套管厚度")(0)
            dPh.Set(10 / 304.8)
        End If

        ' Adds scLength to both the upward and downward extension values on the instance, rather
        ' than replacing them.
        If scLength <> 0 Then
            Dim pp As Double = 0
            Dim ppp As Parameter = fam.GetParameters("上伸")(0)
            pp = ppp.AsDouble()
            ppp.Set(pp + scLength)

            Dim pm As Parameter = fam.GetParameters("下伸")(0)
            pp = pm.AsDouble()
            pm.Set(pp + scLength)
        End If

        ' Turns the instance 90 degrees about the line itself, before its offset is set below.
        ElementTransformUtils.RotateElement(doc, fam.Id, TryCast(newCu, Line), Math.PI * 0.5)

        Dim tgHei As Double = sPoint.Z - leve.Elevation
        Dim hPa As Parameter = fam.Parameter(CType(-1001574, BuiltInParameter))
        hPa.Set(tgHei)
    End Sub

    Public Sub CreateDrivepipe(doc As Document,
                                       famEle As FamilyInstance,
                                       leve As Level,
                                       cur As Curve,
                                       dWidth As Double,
                                       dHeigh As Double,
                                       Optional IsRectangles As Boolean = True,
                                       Optional tgSCLength As Double = 0)
        Dim aFamilySymbol As FamilySymbol = Nothing
        If IsRectangles Then
            aFamilySymbol = GetFamily(doc, "穿墙方形套管", dWidth, dHeigh)
        Else
            aFamilySymbol = GetFamily(doc, "穿墙圆形套管", dWidth, 0)
        End If
        If aFamilySymbol Is Nothing Then
            Return
        End If
        ' sPoint keeps the original start point, which sets the offset below even when the line is
        ' extended.
        Dim sPoint = cur.GetEndPoint(0)
        Dim ePoint = cur.GetEndPoint(1)
        Dim newCur As Curve = Line.CreateBound(sPoint, ePoint)
        ' Same fractional extension as the wall sleeve; for example, 0.25 on a 2 ft line gives 3
        ' ft.
        If tgSCLength <> 0 Then
            Dim lsPoint = cur.GetEndPoint(0)
            Dim leSpoint = cur.GetEndPoint(1)
            Dim lsNewPoint = lsPoint + (lsPoint - leSpoint) * tgSCLength
            Dim leNewPoint = leSpoint + (leSpoint - lsPoint) * tgSCLength
            newCur = Line.CreateBound(lsNewPoint, leNewPoint)
        Else
            newCur = cur
        End If

        Dim Level As Double
        Dim famInst As FamilyInstance = doc.Create.NewFamilyInstance(newCur, aFamilySymbol, leve, StructuralType.NonStructural)
        Dim fSymbol = TryCast(doc.GetElement(famInst.GetTypeId()), FamilySymbol)
        ' With no level the raw Z of the start point is used as the offset.
        If leve Is Nothing Then
            Level = sPoint.Z
        Else
            Level = sPoint.Z - leve.Elevation
        End If

        Dim fjpim As Parameter = famInst.Parameter(CType(-1001574, BuiltInParameter))
        fjpim.Set(Level)
        ' Type parameters again: half-sizes are doubled for the rectangle, and the round sleeve
        ' gets inner and outer radii.
        If IsRectangles Then
            Dim sleeve_Height As Parameter = fSymbol.GetParameters("套管高度")(0)
            Dim sle_Height As Double = sleeve_Height.AsDouble()
            Dim d As Double = dHeigh
            sleeve_Height.Set(d * 2)
            Dim sleeve_Width As Parameter = fSymbol.GetParameters("套管宽度")(0)
            Dim sle_Width As Double = sleeve_Width.AsDouble()
            d = dWidth
            sleeve_Width.Set(d * 2)
        Else
            Dim sleeve_inside As Parameter = fSymbol.GetParameters("内半径")(0)
            Dim sle_inside As Double = sleeve_inside.AsDouble()
            Dim d As Double = dWidth - 10 / 304.8
            sleeve_inside.Set(d)
            Dim sleeve_outside As Parameter = fSymbol.GetParameters("外半径")(0)
            Dim sle_outside As Double = sleeve_outside.AsDouble()
            ' The inner radius is 10 mm less than the outer radius, which equals dWidth.
            d = dWidth
            sleeve_outside.Set(d)
        End If
    End Sub

    ''' <summary>
    ''' 用构件的边缘面找到这个面与线的交点
    ''' </summary>
    ''' <param name="curve">线</param>
    ''' <returns>交点</returns>
    ''' <remarks>返回的点需要判是不是在构件的边缘</remarks>
    Public Function FindXyzOnFaceByLineElem(curve As Curve, elem As FamilyInstance, Optional isReverse As Boolean = False) As XYZ
        ' The cast throws if the curve is not a Line. A direction with any Z component gives
        ' Nothing straight away.
        Dim normal As XYZ = Comm.DirectionAxisByLine(CType(curve, Line))
        If isReverse Then normal = -normal
        If normal.Z <> 0 Then Return Nothing
        Dim opt As New Options
        opt.ComputeReferences = True
        opt.DetailLevel = ViewDetailLevel.Medium
        Dim facels As List(Of Face) = elem.GetFaceByElement(opt)
        ' Tries the face chosen by Comm.FindElementFace first and returns its hit point when there
        ' is one.
        Dim face1 As Face = Comm.FindElementFace(elem, normal)
        Dim xyz As XYZ = FindFaceCurve(face1, curve)
        If xyz IsNot Nothing Then Return xyz
        ' Otherwise takes the first planar face whose normal is within 0.01 rad of the direction
        ' and stops there, whether or not the line hits it.
        For Each myface In facels
            Dim planeFace = TryCast(myface, PlanarFace)
            ' MakeUnbound changes the caller's curve in place, so from here on it is an infinite
            ' line, both for this test and for the caller.
            curve.MakeUnbound()
            If planeFace IsNot Nothing Then
                If planeFace.FaceNormal.AngleTo(normal) < 0.01 Then
                    face1 = myface
                    xyz = FindFaceCurve(myface, curve)
                    Exit For
                End If
            End If
        Next
        ' Still Nothing when no face matches or the chosen face is missed.
        Return xyz
    End Function

    Public Function FindElemList(doc As Document, duct As Element, ByRef isWall As Boolean, isbeam As Boolean, isFloor As Boolean) As IList(Of Element)
        ' Uses the element's box in the active view. The box is axis-aligned, so the results are
        ' candidates near the element, not confirmed crossings.
        Dim bbox_filt As BoundingBoxXYZ = duct.get_BoundingBox(doc.ActiveView)

        Dim outline As New Outline(bbox_filt.Min, bbox_filt.Max)

        ' False means elements whose boxes intersect the outline pass; it does not invert the
        ' filter.
        Dim bbox_filter As New BoundingBoxIntersectsFilter(outline, False)
        Dim elms As New List(Of Element)
        ' Each flag adds its own category. Results are appended as walls, then floors, then
        ' structural framing.
        If isWall Then
            Dim wall_collector As New FilteredElementCollector(doc)
            elms.AddRange(wall_collector.OfClass(GetType(Wall)).WherePasses(bbox_filter).ToElements())
        End If
        If isFloor Then
            Dim floor_collector As New FilteredElementCollector(doc)
            elms.AddRange(floor_collector.OfClass(GetType(Floor)).WherePasses(bbox_filter).ToElements())
        End If
        If isbeam Then
            Dim beam_collector As New FilteredElementCollector(doc)
            elms.AddRange(beam_collector.OfCategory(BuiltInCategory.OST_StructuralFraming).WherePasses(bbox_filter).ToElements())
        End If
        Return elms
    End Function

    ''' <summary>
    ''' 返回面与线的交点
    ''' </summary>
    Public Function FindFaceCurve(face As Face, curve As Curve) As XYZ
        Dim curResult As New IntersectionResultArray
        ' With a bound curve, only hits within the curve's extent count.
        Dim setResult As SetComparisonResult = face.Intersect(curve, curResult)
        Dim rtXYZ As XYZ = Nothing
        ' Disjoint or an empty result gives Nothing. Otherwise only the first intersection point
        ' is returned.
        If setResult = SetComparisonResult.Disjoint Then
        Else
            If Not curResult.IsEmpty() Then
                rtXYZ = curResult.Item(0).XYZPoint
            End If
        End If
        Return rtXYZ
    End Function

    ''' <summary>
    ''' 寻求墙矢量
    ''' </summary>
    Public Function FindWallVector(wall As Wall) As XYZ
        ' Start-to-end vector of the location line, not normalized, so its length equals the wall
        ' length. It throws if the wall has no curve location.
        Dim l As LocationCurve = TryCast(wall.Location, LocationCurve)
        Dim line = l.Curve.GetEndPoint(1) - l.Curve.GetEndPoint(0)
        Return line
    End Function

    ''' <summary>
    ''' 返回墙开洞的面
    ''' </summary>
    Public Function FindWallFace(wall As Wall, Optional ang As Double = 0) As Face
        Dim sourceFace As Face = Nothing
        Dim opt As New Options
        opt.ComputeReferences = True
        opt.DetailLevel = ViewDetailLevel.Medium
        Dim geoe As GeometryElement = wall.Geometry(opt)
        For Each geero As GeometryObject In geoe
            Dim solid As Solid = TryCast(geero, Solid)
            If solid IsNot Nothing AndAlso solid.Faces.Size > 0 Then
                For Each face As Face In solid.Faces
                    Dim pface As PlanarFace = TryCast(face, PlanarFace)
                    If pface IsNot Nothing Then
                        ' Matches faces whose normal is at angle ang (±0.01 rad) from
                        ' wall.Orientation. With no early exit, the last match across all solids
                        ' wins.
                        If Math.Abs(pface.FaceNormal.AngleTo(wall.Orientation) - ang) < 0.01 Then
                            sourceFace = face
                        End If
                    End If
                Next
            End If
        Next
        Return sourceFace
    End Function

    ''' <summary>
    ''' 返回楼板开洞的面
    ''' </summary>
    Public Function FindFloorFace(floor As Floor, Optional ang As Double = 0) As Face
        Dim sourceFace As Face = Nothing
        Dim opt As New Options
        opt.ComputeReferences = True
        opt.DetailLevel = ViewDetailLevel.Medium
        Dim geoe As GeometryElement = floor.Geometry(opt)
        For Each geero As GeometryObject In geoe
            Dim solid As Solid = TryCast(geero, Solid)
            If solid IsNot Nothing AndAlso solid.Faces.Size > 0 Then
                For Each face As Face In solid.Faces
                    Dim pface As PlanarFace = TryCast(face, PlanarFace)
                    If pface IsNot Nothing Then
                        ' The angle to -Z must lie in [ang, ang+0.01), so ang 0 picks a face whose
                        ' normal points straight down.
                        If ang + 0 <= pface.FaceNormal.AngleTo(-XYZ.BasisZ) AndAlso pface.FaceNormal.AngleTo(-XYZ.BasisZ) < ang + 0.01 Then
                            sourceFace = face
                            ' This leaves only the face loop, so a match in a later solid can
                            ' still replace it.
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        Return sourceFace
    End Function

    ''' <summary>
    ''' Same start-to-end vector as FindWallVector, taken from the instance's location line; callers
    ''' normalize it.
    ''' </summary>
    Public Function FindBeamVector(fam As FamilyInstance) As XYZ
        Dim l As LocationCurve = TryCast(fam.Location, LocationCurve)
        Dim line = l.Curve.GetEndPoint(1) - l.Curve.GetEndPoint(0)
        Return line
    End Function

    Public Function GetFamily(doc As Document, famName As String, width As Double, Optional height As Double = 0) As FamilySymbol
        Dim tpname As String = ""
        ' The type name is the family name plus sizes converted from feet to millimetres, with
        ' default number formatting. For example, width 0.5 gives "name152.4", and width 0.5 with
        ' height 1 gives "name152.4 x 304.8".
        If height = 0 Then
            tpname = famName & (width * 304.8).ToString
        Else
            tpname = famName & (width * 304.8).ToString & " x " & (height * 304.8).ToString
        End If

        Dim aFamily As Family = Nothing
        Dim collector As New FilteredElementCollector(doc)
        Dim aCol = collector.OfClass(GetType(Family)).ToElements()
        ' The family name must match exactly; the first match is used.
        For Each m As Family In aCol
            If m.Name.Equals(famName) Then
                aFamily = m
                Exit For
            End If
        Next
        Dim aSymbol As FamilySymbol = Nothing
        ' Loads the family from the path folder only when the document has no family of that name.
        If aFamily Is Nothing Then
            Dim fileExe As String = path & "\" & famName & ".rfa"
            doc.LoadFamily(fileExe, aFamily)
        End If
        If aFamily Is Nothing Then
            aSymbol = Comm.LayoutFamily(doc, famName)
        Else
            Dim aFSymbol As List(Of Element) = PeltaTia.RevitCommonClass.GetFamilySymbols(aFamily)
            ' A family with no types returns Nothing at once, skipping the fallback at the end.
            If aFSymbol.Count = 0 Then
                Return aSymbol
            End If
            For Each v As Element In aFSymbol
                If v.Name = tpname Then
                    aSymbol = CType(v, FamilySymbol)
                    Exit For
                End If
            Next
            ' When the size-named type is missing, the first existing type is duplicated under the
            ' new name and then found again by name. Any error is ignored, leaving aSymbol as
            ' Nothing.
            If aSymbol Is Nothing Then
                Try
                    Dim typeS As FamilySymbol = CType(doc.GetElement(aFamily.GetFamilySymbolIds(0)), FamilySymbol)
                    typeS.Duplicate(tpname)
                    aFSymbol = PeltaTia.RevitCommonClass.GetFamilySymbols(aFamily)
                    For Each v As Element In aFSymbol
                        If v.Name = tpname Then
                            aSymbol = CType(v, FamilySymbol)
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
        End If
        ' Falls back to Comm.LayoutFamily by family name. A found type is activated so it can be
        ' placed.
        If aSymbol Is Nothing Then
            aSymbol = Comm.LayoutFamily(doc, famName)
        Else
            aSymbol.Activate()
        End If
        Return aSymbol

    End Function

End Class
