' Cuts openings and places sleeve family instances where a straight duct or pipe curve passes
' through walls, floors and beams in a Revit document. OpenFun drives the work: for each element
' it opens the host with the matching CreateOpen overload. When sleeves are wanted it also builds
' the segment between the two host faces the curve crosses, merges segments that touch or overlap,
' and places one sleeve per remaining segment with a CreateDrivepipe overload. FindWallFace,
' FindFloorFace, FindXyzOnFaceByLineElem and FindFaceCurve supply the crossing points, and
' GetFamily loads or duplicates a sleeve type named after its size. dWidth and dHeigh act as half
' sizes: shapes extend that far each side of the crossing point, and type parameters receive twice
' the value.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports PeltaTia
Imports AZPropertyOperation
Imports RevitExtension

Public Class OpenHoleClass
    ''' <summary>
    ''' Folder of the family files, read once per instance from CommFun. The round wall opening
    ''' loader and GetFamily append a family name and ".rfa" to it.
    ''' </summary>
    Dim path As String = CommFun.GetFamilyFilePath("套管")

    ''' <summary>
    ''' Wall opening. A rectangle is cut with NewOpening from two diagonal corners. A circle becomes
    ''' a wall-hosted instance of a round opening family. Both are centred where the curve meets the
    ''' wall face chosen with angle 0.
    ''' </summary>
    Public Sub CreateOpen(ByVal doc As Document, ByVal wall As Wall, ByVal curve As Curve, ByVal dWidth As Double, ByVal dHeigh As Double, Optional ByVal IsRectangles As Boolean = True, Optional ByVal dirW As Double = 0, Optional ByVal dirH As Double = 0)
        '获取墙面

        Dim face1 As Face = FindWallFace(wall, 0)
        ' Faces are picked by the angle between their normal and wall.Orientation: 0 gives the
        ' face the orientation points to, and π gives the opposite face.
        Dim face2 As Face = FindWallFace(wall, Math.PI)
        '获取曲线与面的交点

        Dim xyz1 As XYZ = FindFaceCurve(face1, curve)
        Dim xyz2 As XYZ = FindFaceCurve(face2, curve)


        ' Both sizes grow by the clearances dirW and dirH. For example, dWidth 0.5 with dirW 0.1
        ' gives a half width of 0.6, so the opening spans 1.2 along the wall.
        If IsRectangles = True Then '方形开口
            Dim w As Double = dWidth + dirW
            Dim h As Double = dHeigh + dirH
            '开口矩形点计算
            Dim startLine As XYZ = FindWallVector(wall)
            ' pt1 is the upper corner, h up and w forward; pt2 is the lower corner, h down and w
            ' back. With xyz1 (0,0,10), a wall along X, w 0.6 and h 0.4, this gives pt1
            ' (0.6,0,10.4) and pt2 (-0.6,0,9.6).
            Dim pt1 As XYZ = xyz1 + New XYZ(0, 0, 1) * h
            pt1 += startLine.Normalize * w
            Dim pt2 As XYZ = xyz1 + New XYZ(0, 0, -1) * h
            pt2 -= startLine.Normalize * w
            '开口
            Dim newOpening As Opening = doc.Create.NewOpening(wall, pt1, pt2)
        Else '圆形

            ' Every failure in the round path, such as a missing family or parameter, is
            ' swallowed, and no opening is made.
            Try
                Dim fySymbol As FamilySymbol = Nothing
                Dim strOpenFamilyName As String = path & "\墙圆形开洞" & ".rfa"
                Dim fy As Family = Nothing
                ' The symbol is first looked up through Comm.LayoutFamily; the family file is
                ' loaded only when that lookup gives Nothing.
                fySymbol = Comm.LayoutFamily(doc, "墙圆形开洞")
                If fySymbol Is Nothing Then
                    ' The load runs inside a SubTransaction, so the caller must already have a
                    ' Transaction open on doc.
                    Dim st As SubTransaction = New SubTransaction(doc)
                    st.Start()
                    Dim fw As New MyFamilyLoadOptions
                    ' LoadFamilySymbol loads only the type whose name matches the family name and
                    ' returns it through the ByRef fySymbol.
                    Dim res As Boolean = doc.LoadFamilySymbol(strOpenFamilyName, "墙圆形开洞", fySymbol)
                    st.Commit()
                End If
                ' Revit requires a symbol to be active before NewFamilyInstance can place it, so a
                ' found symbol is activated. A missing one gets a second lookup instead.
                If fySymbol Is Nothing Then
                    fySymbol = Comm.LayoutFamily(doc, "墙圆形开洞")
                Else
                    fySymbol.Activate()
                End If
                ' The level converts the absolute Z of the crossing point into an elevation above
                ' the wall's level.
                Dim lev As Level = TryCast(doc.GetElement(wall.LevelId), Level) '标高

                Dim fyIns As FamilyInstance = doc.Create.NewFamilyInstance(xyz1, fySymbol, wall, StructuralType.NonStructural) '圆形族实例化

                ' douD is used as a radius, so the diameter parameter receives twice it: dWidth
                ' 0.5 with dirW 0.1 gives 1.2.
                Dim pDiameter As Parameter = fyIns.GetParameters("直径")(0) '圆形的直径
                Dim douD As Double = dWidth + dirW
                pDiameter.Set(douD * 2) '设置族的直径

                Dim douZ As Double = xyz1.Z - lev.Elevation
                Dim plevel As Parameter = fyIns.get_Parameter(BuiltInParameter.INSTANCE_ELEVATION_PARAM)
                ' The elevation is set one radius below the intersection height above the
                ' level: Z 10 on a level at 0 with radius 0.6 gives 9.4.
                plevel.Set(douZ - douD)

            Catch ex As Exception

            End Try
        End If

    End Sub

    '楼板
    Public Sub CreateOpen(ByVal doc As Document, ByVal elem As Floor, ByVal curve As Curve, ByVal dWidth As Double, ByVal dHeigh As Double, Optional ByVal IsRectangles As Boolean = True)
        ' All floor work is inside one SubTransaction, which rolls back on any failure and leaves
        ' the floor unchanged.
        Dim st As SubTransaction = New SubTransaction(doc)
        st.Start()
        Try
            ' Angle 0 selects a planar face whose normal points down, which is the floor's
            ' underside. pt is where the curve meets it.
            Dim face1 As Face = FindFloorFace(elem, 0)
            Dim pt As XYZ = FindFaceCurve(face1, curve)

            Dim cu As CurveArray = New CurveArray()
            If IsRectangles = True Then
                ' The rectangle is aligned to the plan axes whatever the curve's direction: h runs
                ' along X and w along Y. For pt (0,0,0), h 0.4 and w 0.3, the corners are
                ' (0.4,0.3), (0.4,-0.3), (-0.4,-0.3) and (-0.4,0.3).
                Dim h As Double = dHeigh
                Dim w As Double = dWidth

                Dim xyzPt1 As XYZ = pt + New XYZ(1, 0, 0) * h
                xyzPt1 += New XYZ(0, 1, 0) * w
                Dim xyzPt2 As XYZ = pt + New XYZ(1, 0, 0) * h
                xyzPt2 += New XYZ(0, -1, 0) * w
                Dim xyzPt3 As XYZ = pt + New XYZ(-1, 0, 0) * h
                xyzPt3 += New XYZ(0, -1, 0) * w
                Dim xyzPt4 As XYZ = pt + New XYZ(-1, 0, 0) * h
                xyzPt4 += New XYZ(0, 1, 0) * w

                ' The four lines run corner 1→2→3→4→1, which forms the closed loop that NewOpening
                ' needs as a profile.
                Dim curve1 As Curve = Line.CreateBound(xyzPt1, xyzPt2)
                Dim curve2 As Curve = Line.CreateBound(xyzPt2, xyzPt3)
                Dim curve3 As Curve = Line.CreateBound(xyzPt3, xyzPt4)
                Dim curve4 As Curve = Line.CreateBound(xyzPt4, xyzPt1)
                cu.Append(curve1)
                cu.Append(curve2)
                cu.Append(curve3)
                cu.Append(curve4)
            Else
                ' The circle of radius dWidth in the XY plane is built as two half arcs, 0 to π
                ' and π to 2π, joined end to end; dHeigh plays no part here.
                Dim fanShapedStart As Double = 0
                Dim fanShapedEnd As Double = Math.PI
                Dim fanShapedEnd2 As Double = Math.PI * 2
                Dim basisX As XYZ = XYZ.BasisX
                Dim basisY As XYZ = XYZ.BasisY
                Dim r As Double = dWidth
                Dim curve1 As Curve = Arc.Create(pt, r, fanShapedStart, fanShapedEnd, basisX, basisY)
                Dim curve2 As Curve = Arc.Create(pt, r, fanShapedEnd, fanShapedEnd2, basisX, basisY)
                cu.Append(curve1)
                cu.Append(curve2)
            End If


            ' For the floor overload of NewOpening, True asks for the cut to be perpendicular to
            ' the floor face.
            Dim newOpening As Opening = doc.Create.NewOpening(elem, cu, True)
            st.Commit()
        Catch ex As Exception
            ' A failure is not rethrown; the caller gets no sign that the opening was skipped.
            st.RollBack()
        End Try

    End Sub


    '柱
    Public Sub CreateOpen(ByVal doc As Document, ByVal elem As FamilyInstance, ByVal curve As Curve, ByVal dWidth As Double, ByVal dHeigh As Double, Optional ByVal IsRectangles As Boolean = True)
        ' Beam opening, used by OpenFun for structural framing. The profile is cut with NewOpening
        ' against a reference face of the instance.
        Dim st As SubTransaction = New SubTransaction(doc)
        st.Start()
        Try

            ' Comm.DirectionAxisByLine gives an axis vector from the curve. Any vertical component
            ' rolls back and returns, so only horizontal curves are handled.
            Dim xyzC As XYZ = Comm.DirectionAxisByLine(TryCast(curve, Line))
            If xyzC.Z <> 0 Then
                st.RollBack()
                Return
            End If
            '获取柱子面
            Dim face1 As Face = Comm.FindElementFace(elem, xyzC)
            'xyz可能方向不正确   选取立面 或者面的法向量有问题

            Dim opts As Options = New Options()
            opts.ComputeReferences = True
            opts.DetailLevel = ViewDetailLevel.Medium
            Dim listFace As List(Of Face) = elem.GetFaceByElement(opts)
            ' The face found by direction may not meet the curve; FindXyzOnFaceByLineElem then
            ' searches every planar face for one whose normal matches the axis.
            Dim pt As XYZ = FindFaceCurve(face1, curve) '方向不一定准
            If pt Is Nothing Then
                pt = FindXyzOnFaceByLineElem(curve, elem)
            End If
            Dim curveArr As CurveArray = New CurveArray()

            ' Rectangular case. The branch that runs for horizontal curves builds the profile in
            ' the vertical plane through pt.
            If IsRectangles = True Then

                Dim dirH As Double = dHeigh
                Dim dirW As Double = dWidth

                Dim gdcurve1, gdcurve2, gdcurve3, gdcurve4 As Curve
                If xyzC.Z <> 0 Then
                    Dim xyzNew1 As XYZ = pt + New XYZ(1, 0, 0) * dirH
                    xyzNew1 += New XYZ(0, 1, 0) * dirW
                    Dim xyzNew2 As XYZ = pt + New XYZ(1, 0, 0) * dirH
                    xyzNew2 += New XYZ(0, -1, 0) * dirW
                    Dim xyzNew3 As XYZ = pt + New XYZ(-1, 0, 0) * dirH
                    xyzNew3 += New XYZ(0, -1, 0) * dirW
                    Dim xyzNew4 As XYZ = pt + New XYZ(-1, 0, 0) * dirH
                    xyzNew4 += New XYZ(0, 1, 0) * dirW

                    gdcurve1 = Line.CreateBound(xyzNew1, xyzNew2)
                    gdcurve2 = Line.CreateBound(xyzNew2, xyzNew3)
                    gdcurve3 = Line.CreateBound(xyzNew3, xyzNew4)
                    gdcurve4 = Line.CreateBound(xyzNew4, xyzNew1)
                Else

                    ' The beam direction comes from its location curve. Corners are offset in Z by
                    ' dirH and along the beam by dirW, then joined in order into a closed
                    ' four-line loop.
                    Dim xyzVector As XYZ = FindBeamVector(elem)
                    Dim xyzNew1 As XYZ = pt + New XYZ(0, 0, 1) * dirH
                    xyzNew1 += xyzVector.Normalize * dirW
                    Dim xyzNew2 As XYZ = pt - New XYZ(0, 0, -1) * dirH
                    xyzNew2 -= xyzVector.Normalize * dirW
                    Dim xyzNew3 As XYZ = pt + New XYZ(0, 0, -1) * dirH
                    xyzNew3 -= xyzVector.Normalize * dirW
                    Dim xyzNew4 As XYZ = pt - New XYZ(0, 0, 1) * dirH
                    xyzNew4 += xyzVector.Normalize * dirW
                    gdcurve1 = Line.CreateBound(xyzNew1, xyzNew2)
                    gdcurve2 = Line.CreateBound(xyzNew2, xyzNew3)
                    gdcurve3 = Line.CreateBound(xyzNew3, xyzNew4)
                    gdcurve4 = Line.CreateBound(xyzNew4, xyzNew1)
                End If

                curveArr.Append(gdcurve1)
                curveArr.Append(gdcurve2)
                curveArr.Append(gdcurve3)
                curveArr.Append(gdcurve4)
            Else

                Dim fanShapedStart As Double = 0
                Dim fanShapedEnd As Double = Math.PI * 2

                ' A full circle of radius dWidth in the plane through pt, with face1's normal as
                ' the plane normal. face1 must be a PlanarFace.
                Dim r As Double = dWidth
                Dim planeFace As PlanarFace = TryCast(face1, PlanarFace)
                'start 20180729

                Dim curve1 As Arc = Arc.Create(RevitLibIxreVik.RevitVersionClass.NewPlane(planeFace.FaceNormal, pt), r, fanShapedStart, fanShapedEnd)
                curveArr.Append(curve1)
            End If
            ' eRefFace.Wall applies to the horizontal curves that reach this point; Bottom goes
            ' with a vertical axis.
            Dim refFace As Creation.eRefFace = Creation.eRefFace.Left
            If xyzC.Z <> 0 Then
                refFace = Creation.eRefFace.Bottom
            Else
                refFace = Creation.eRefFace.Wall
            End If

            '柱子开洞找不到同标高的墙时开洞失败
            '不修改开洞标高只加入elem
            Dim newOpening As Opening = doc.Create.NewOpening(elem, curveArr, refFace)
            st.Commit()
        Catch ex As Exception
            st.RollBack()
        End Try
    End Sub

    '注：开墙洞与楼板洞口类型：矩形 圆形
    Public Sub CreateDrivepipe(ByVal doc As Document, ByVal wall As Wall, ByVal leve As Level, ByVal cur As Curve, ByVal dWidth As Double, ByVal dHeigh As Double, Optional ByVal IsRectangles As Boolean = True, Optional ByVal tgSCLength As Double = 0)
        ' Wall sleeve. A line-based instance runs along the crossing segment. Its type is sized
        ' through type parameters, and its offset above the level is set from the segment's start.
        Dim symbol As FamilySymbol = Nothing
        ' GetFamily puts the size into the type name, so each size gets its own type, and changing
        ' type parameters below affects only sleeves of that size.
        If IsRectangles Then
            symbol = GetFamily(doc, "穿墙方形套管", dWidth, dHeigh)
        Else
            symbol = GetFamily(doc, "穿墙圆形套管", dWidth)
        End If
        ' With no usable symbol the method returns silently and places nothing.
        If symbol Is Nothing Then Return


        Dim pipeLine As Line
        Dim orgPt1 As XYZ = cur.GetEndPoint(0)
        Dim orgPt2 As XYZ = cur.GetEndPoint(1)
        ' tgSCLength extends each end by that fraction of the segment, because the direction
        ' vector is not normalized. For (0,0,0)-(0.5,0,0) with 0.2, the result is
        ' (-0.1,0,0)-(0.6,0,0), a length of 0.7.
        If tgSCLength <> 0 Then
            Dim tmpPt1 As XYZ = orgPt1 + (orgPt1 - orgPt2) * tgSCLength
            Dim tmpPt2 As XYZ = orgPt2 + (orgPt2 - orgPt1) * tgSCLength

            pipeLine = Line.CreateBound(tmpPt1, tmpPt2)
        Else
            pipeLine = cur
        End If

        '20180116修改bug 2294
        '创建后读取族类型的大小，判断与墙瓷砖间距，再点击放置，添加到wall中，解决延伸的问题  
        '创建套管，放置在wall中
        Dim instance As FamilyInstance = doc.Create.NewFamilyInstance(pipeLine, symbol, leve, StructuralType.NonStructural)
        '获取族类型，设置大小 套管尺寸-宽度-方形
        Dim symbol2 As FamilySymbol = TryCast(doc.GetElement(instance.GetTypeId), FamilySymbol)
        ' Parameters are written to the instance's type, not to the instance: the height becomes
        ' 2×dHeigh and the width 2×dWidth.
        If IsRectangles Then
            Dim Lpara As Parameter = symbol2.GetParameters("套管高度")(0)
            Dim valueL As Double = Lpara.AsDouble
            Dim tempL As Double = dHeigh
            Lpara.Set(tempL * 2)
            Dim Wpara As Parameter = symbol2.GetParameters("套管宽度")(0)
            Dim valueW As Double = Wpara.AsDouble
            tempL = dWidth
            Wpara.Set(tempL * 2)

        Else '20171105针对开洞添加洞口类型：矩形 圆形
            ' The outer radius equals dWidth, and the inner radius is smaller by the fixed
            ' constant.
            Dim RInnerPara As Parameter = symbol2.GetParameters("内半径")(0)
            Dim valueInner As Double = RInnerPara.AsDouble
            Dim tempR As Double = dWidth - 0.03280839895013123
            RInnerPara.Set(tempR)

            Dim ROuterPara As Parameter = symbol2.GetParameters("外半径")(0)
            Dim valueOur As Double = ROuterPara.AsDouble
            tempR = dWidth
            ROuterPara.Set(tempR)

        End If

        '20171218针对穿墙开洞设置底标高，与墙瓷砖间距开洞时自动设置偏移 
        Dim dLevel As Double = orgPt1.Z - leve.Elevation
        ' The offset uses the original start point, not the extended one. A start Z of 12 on a
        ' level at 10 gives an offset of 2.
        Dim pLevel As Parameter = instance.get_Parameter(BuiltInParameter.INSTANCE_FREE_HOST_OFFSET_PARAM)
        pLevel.Set(dLevel)

    End Sub

    '楼板开孔 套管类型有矩形 圆形
    Public Sub CreateDrivepipe(ByVal doc As Document, ByVal floor As Floor, ByVal leve As Level, ByVal curve As Curve, ByVal dWidth As Double, ByVal dHeigh As Double, Optional ByVal IsRectangles As Boolean = True, Optional ByVal distance As Double = 0, Optional ByVal scLength As Double = 0)
        ' newcurve is a bound copy of the curve between its endpoints; it serves as the rotation
        ' axis at the end.
        Dim fstPt As XYZ = curve.GetEndPoint(0)
        Dim secondaryPt As XYZ = curve.GetEndPoint(1)
        Dim newcurve As Curve = Line.CreateBound(fstPt, secondaryPt)
        Dim symbol As FamilySymbol = Nothing
        If IsRectangles Then
            ' The name uses dWidth and dHeigh, so rectangular floor sleeves share a type only
            ' when both sizes match.
            symbol = GetFamily(doc, "矩形洞口套管", dWidth, dHeigh)
        Else
            symbol = GetFamily(doc, "圆形洞口套管", dWidth)
        End If

        ' With no usable symbol nothing is placed.
        If symbol Is Nothing Then Return
        '创建套管，放置在楼板中
        Dim instance As FamilyInstance = doc.Create.NewFamilyInstance(fstPt, symbol, floor, leve, StructuralType.NonStructural)
        Dim symbol2 As FamilySymbol = TryCast(doc.GetElement(instance.GetTypeId), FamilySymbol)   '获取族类型，设置大小 套管尺寸-宽度-方形
        ' Hole height and width are twice the half sizes, and distance becomes the type's
        ' sleeve-to-hole gap.
        If IsRectangles Then
            Dim Lpara As Parameter = symbol2.GetParameters("洞高度")(0)
            Dim valueL As Double = Lpara.AsDouble
            Lpara.Set(dHeigh * 2)

            Dim Wpara As Parameter = symbol2.GetParameters("洞宽度")(0)
            Dim valueW As Double = Wpara.AsDouble
            Wpara.Set(dWidth * 2)

            Dim pdistance As Parameter = symbol2.GetParameters("套管与洞口间距")(0)
            pdistance.Set(distance)
        Else
            Dim Rpara As Parameter = symbol2.GetParameters("套管内径")(0)
            Dim valueR As Double = Rpara.AsDouble
            ' distance is added to the radius. dWidth 0.5 and distance 0.1 give 0.6, which is
            ' set as a 1.2 diameter.
            Dim tempR As Double = dWidth + distance
            Rpara.Set(tempR * 2)

            ' The wall thickness is set to the fixed constant used elsewhere for the sleeve wall.
            Dim tubepara As Parameter = symbol2.GetParameters("套管厚度")(0)
            tubepara.Set(0.03280839895013123)
        End If
        ' scLength is added to the instance's current extensions at both ends; 0.3 plus 0.1 gives
        ' 0.4 each.
        If scLength <> 0 Then
            Dim valueD As Double = 0
            Dim Scpara As Parameter = instance.GetParameters("上伸")(0)
            valueD = Scpara.AsDouble
            Scpara.Set(valueD + scLength)

            Dim SSpara As Parameter = instance.GetParameters("下伸")(0)
            valueD = SSpara.AsDouble
            SSpara.Set(valueD + scLength)
        End If
        ' The instance is given a quarter turn about the line through the curve's endpoints.
        ElementTransformUtils.RotateElement(doc, instance.Id, TryCast(newcurve, Line), Math.PI / 2)

        '20171218针对楼板开孔设置底标高
        Dim dLevel As Double = fstPt.Z - leve.Elevation
        ' Offset above the level is the first endpoint's Z minus the level elevation.
        Dim pLevel As Parameter = instance.get_Parameter(BuiltInParameter.INSTANCE_FREE_HOST_OFFSET_PARAM)
        pLevel.Set(dLevel)
    End Sub


    '套管与风管间距
    Public Sub CreateDrivepipe(ByVal doc As Document, ByVal famEle As FamilyInstance, ByVal leve As Level, ByVal cur As Curve, ByVal dWidth As Double, ByVal dHeigh As Double, Optional ByVal IsRectangles As Boolean = True, Optional ByVal tgSCLength As Double = 0)

        ' Sleeve for a beam crossing. It uses the same sleeve family names as walls, so beam and
        ' wall sleeves of equal size share a type.
        Dim symbol As FamilySymbol = Nothing
        If IsRectangles Then
            symbol = GetFamily(doc, "穿墙方形套管", dWidth, dHeigh)
        Else
            symbol = GetFamily(doc, "穿墙圆形套管", dWidth)
        End If

        If symbol Is Nothing Then Return
        Dim fstPt As XYZ = cur.GetEndPoint(0)
        Dim secondaryPt As XYZ = cur.GetEndPoint(1)
        Dim newcurve As Curve = Line.CreateBound(fstPt, secondaryPt)

        ' Same end extension as the wall sleeve: each end moves outward by tgSCLength times the
        ' segment length.
        If tgSCLength <> 0 Then
            Dim orgPt1 As XYZ = cur.GetEndPoint(0)
            Dim orgPt2 As XYZ = cur.GetEndPoint(1)
            Dim tmpPt1 As XYZ = orgPt1 + (orgPt1 - orgPt2) * tgSCLength
            Dim tmpPt2 As XYZ = orgPt2 + (orgPt2 - orgPt1) * tgSCLength
            newcurve = Line.CreateBound(tmpPt1, tmpPt2)
        Else
            newcurve = cur
        End If
        '20180116修改bug2294
        '创建后读取族类型的大小，判断与墙瓷砖间距，再点击放置，添加到wall中，解决延伸的问题  
        '创建套管，放置在wall中
        Dim instance As FamilyInstance = doc.Create.NewFamilyInstance(newcurve, symbol, leve, StructuralType.NonStructural)

        '获取族类型，设置大小 套管尺寸-宽度-方形
        Dim symbol2 As FamilySymbol = TryCast(doc.GetElement(instance.GetTypeId), FamilySymbol)

        '修改套管与风管间距参数
        Dim dHeight As Double
        ' When the beam has no level, the absolute Z of the first endpoint is used as the offset.
        If leve Is Nothing Then
            '没找到标高，获取柱子标高
            dHeight = fstPt.Z
        Else
            '找到标高，获取相对标高
            dHeight = fstPt.Z - leve.Elevation
        End If

        '设置底标高
        Dim pLevel As Parameter = instance.get_Parameter(BuiltInParameter.INSTANCE_FREE_HOST_OFFSET_PARAM)
        ' The offset is set before the type sizes; the two steps are independent.
        pLevel.Set(dHeight)

        ' Sizes follow the wall sleeve rules: rectangles get 2×dHeigh and 2×dWidth, and circles
        ' get an outer radius of dWidth.
        If IsRectangles Then
            Dim Lpara As Parameter = symbol2.GetParameters("套管高度")(0)
            Dim valueL As Double = Lpara.AsDouble
            Dim tempL As Double = dHeigh
            Lpara.Set(tempL * 2)

            Dim Wpara As Parameter = symbol2.GetParameters("套管宽度")(0)
            Dim valueW As Double = Wpara.AsDouble
            tempL = dWidth
            Wpara.Set(tempL * 2)
        Else

            Dim Rpara As Parameter = symbol2.GetParameters("内半径")(0)
            Dim valueR As Double = Rpara.AsDouble
            Dim tempR As Double = dWidth - 0.03280839895013123
            Rpara.Set(tempR)

            Dim tubepara As Parameter = symbol2.GetParameters("外半径")(0)
            Dim valueD = tubepara.AsDouble
            ' As for the wall sleeve, which shares the type name: the outer radius equals dWidth
            ' and the inner radius is smaller by the fixed constant.
            tempR = dWidth
            tubepara.Set(tempR)
        End If


    End Sub


    '如果开洞的元素是梁，找到梁上端面上最近的点（不是标高，标高不准，根据建筑不同会错几mm或几cm）
    Public Function FindXyzOnFaceByLineElem(ByVal curve As Curve, ByVal elem As FamilyInstance, Optional ByVal isReverse As Boolean = False) As XYZ
        ' Finds where the curve meets the beam face whose normal matches the curve's axis.
        ' isReverse flips the axis to reach the opposite face, and a non-horizontal axis returns
        ' Nothing.
        Dim xyzC As XYZ = Comm.DirectionAxisByLine(curve)
        If isReverse Then xyzC = -xyzC
        If xyzC.Z <> 0 Then Return Nothing

        Dim opts As Options = New Options()
        opts.ComputeReferences = True
        opts.DetailLevel = ViewDetailLevel.Medium
        Dim listFace As List(Of Face) = elem.GetFaceByElement(opts)
        '获取柱子面
        Dim face1 As Face = Comm.FindElementFace(elem, xyzC)
        ' The face from Comm.FindElementFace is tried first; the scan below runs only when it
        ' gives no hit.
        Dim pt As XYZ = FindFaceCurve(face1, curve) '方向不一定准
        If pt IsNot Nothing Then Return pt


        For Each fc As Face In listFace
            Dim planeFace As PlanarFace = TryCast(fc, PlanarFace)
            ' MakeUnbound turns the passed curve object itself into an infinite line, so faces
            ' beyond the segment's ends still intersect. Later uses of that object by the caller
            ' see the unbound line.
            curve.MakeUnbound() '先解除绑定，否则下面一行代码计算结果不准 原先认为是固定，现在认为无约束

            If planeFace IsNot Nothing Then

                ' The first planar face whose normal is within 0.01 radians of the axis is used,
                ' and the loop stops there.
                If planeFace.FaceNormal.AngleTo(xyzC) < 0.01 Then
                    face1 = fc
                    pt = FindFaceCurve(fc, curve)
                    Exit For
                End If
            End If
        Next
        ' Nothing when no face matched or the matched face was missed.
        Return pt
    End Function


    '查找相交的所有元素
    Public Function FindElemList(ByVal doc As Document, ByVal duct As Element, ByRef isWall As Boolean, ByVal isbeam As Boolean, ByVal isFloor As Boolean) As IList(Of Element)
        ' Candidates come from the duct's bounding box in the active view. An element whose box
        ' merely overlaps is included, so later face intersections can miss and must be checked.
        Dim box3D As BoundingBoxXYZ = duct.BoundingBox(doc.ActiveView)
        Dim boxOutline As Outline = New Outline(box3D.Min, box3D.Max)
        Dim filter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(boxOutline, False)
        Dim elementList As List(Of Element) = New List(Of Element)
        If isWall Then
            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc)
            elementList.AddRange(collector.OfClass(GetType(Wall)).WherePasses(filter).ToElements)
        End If
        If isFloor Then
            Dim collector1 As FilteredElementCollector = New FilteredElementCollector(doc)
            elementList.AddRange(collector1.OfClass(GetType(Floor)).WherePasses(filter).ToElements)
        End If
        If isbeam Then
            '20171130针对参照管道查找相交元素中添加结构梁
            Dim collector2 As FilteredElementCollector = New FilteredElementCollector(doc)
            ' Beams are taken from the structural framing category, so they arrive as
            ' FamilyInstance and OpenFun dispatches them that way.
            elementList.AddRange(collector2.OfCategory(BuiltInCategory.OST_StructuralFraming).WherePasses(filter).ToElements)

        End If

        Return elementList

    End Function

    '根据list相交元素挖洞
    Public Sub OpenFun(ByVal doc As Document, ByVal list As IList(Of Element), ByVal curve As Curve, ByVal dWidth As Double, ByVal dHeigh As Double, Optional ByVal IsRectangles As Boolean = True, Optional ByVal dirW As Double = 0, Optional ByVal dirH As Double = 0, Optional ByVal tgInterval As Double = 0, Optional ByVal IsTG As Boolean = False, Optional ByVal tgSCLength As Double = 0, Optional ByVal gdType As String = "")
        ' Each entry pairs a sleeve segment between two host faces with its host element; the
        ' Select below consumes this list.
        Dim listCur As New List(Of KeyValuePair(Of Curve, Element))
        For Each elem As Element In list
            Try

                Dim lev = TryCast(doc.GetElement(elem.LevelId), Level)
                If TypeOf elem Is Wall Then '墙洞通管 方形管道 圆截面 用于添加间距的拉动
                    Dim dirW1 As Double = dWidth + dirW - tgInterval
                    Dim dirH1 As Double = dHeigh + dirH - tgInterval
                    ' The wall overload receives size and clearance separately and adds them
                    ' itself, while the floor call below passes the sums. Both cut size plus
                    ' clearance.
                    CreateOpen(doc, TryCast(elem, Wall), curve, dWidth, dHeigh, IsRectangles, dirW, dirH)
                    If IsTG Then
                        '墙洞通管
                        Dim tmpface1 As Face = FindWallFace(TryCast(elem, Wall), 0)
                        Dim tmpface2 As Face = FindWallFace(TryCast(elem, Wall), Math.PI)

                        Dim xyz1 As XYZ = FindFaceCurve(tmpface1, curve)
                        If xyz1 Is Nothing Then  '复杂型面异常问题
                            Continue For
                        End If
                        Dim xyz2 As XYZ = FindFaceCurve(tmpface2, curve)
                        Dim dirline As XYZ = (TryCast(curve, Line)).Direction

                        Dim curve3 As Curve = Nothing

                        curve3 = Line.CreateBound(xyz1, xyz2)

                        listCur.Add(New KeyValuePair(Of Curve, Element)(curve3, elem))
                    End If

                ElseIf TypeOf elem Is Floor Then
                    '楼板洞口通管 方形管道 圆截面 用于添加间距的拉动 

                    CreateOpen(doc, TryCast(elem, Floor), curve, dWidth + dirW, dHeigh + dirH, IsRectangles)
                    If IsTG Then
                        ' Angle 0 gives the downward face and π the upward one, so the segment
                        ' spans the floor's thickness.
                        Dim tmpface1 As Face = FindFloorFace(TryCast(elem, Floor), 0)
                        Dim tmpface2 As Face = FindFloorFace(TryCast(elem, Floor), Math.PI)

                        Dim xyz1 As XYZ = FindFaceCurve(tmpface1, curve)
                        If xyz1 Is Nothing Then  '复杂型面异常问题
                            Continue For
                        End If
                        Dim xyz2 As XYZ = FindFaceCurve(tmpface2, curve)

                        Dim curve3 As Curve = Line.CreateBound(xyz1, xyz2)
                        listCur.Add(New KeyValuePair(Of Curve, Element)(curve3, elem))
                    End If


                ElseIf TypeOf elem Is FamilyInstance Then '柱子与梁
                    Dim fam As FamilyInstance = TryCast(elem, FamilyInstance)
                    ' Only instances whose StructuralType is Beam are processed; other family
                    ' instances get neither an opening nor a sleeve.
                    If fam.StructuralType = StructuralType.Beam Then

                        Dim dirW1 As Double = dWidth + dirW - tgInterval
                        Dim dirH1 As Double = dHeigh + dirH - tgInterval
                        CreateOpen(doc, fam, curve, dWidth, dHeigh, IsRectangles)
                        If IsTG Then
                            Dim xyzVector As XYZ = Comm.DirectionAxisByLine(TryCast(curve, Line))
                            ' Vertical crossings of a beam get no sleeve, which matches CreateOpen
                            ' returning early for them.
                            If xyzVector.Z <> 0 Then Continue For
                            '获取柱子面
                            Dim face1 As Face = Comm.FindElementFace(elem, xyzVector)
                            '20180904修改 BUG24411
                            Dim xyz1 As XYZ = FindFaceCurve(face1, curve)
                            ' When the face found by direction misses, the face search in
                            ' FindXyzOnFaceByLineElem supplies the point; for the far face it runs
                            ' with isReverse True.
                            If xyz1 Is Nothing Then xyz1 = FindXyzOnFaceByLineElem(curve, TryCast(elem, FamilyInstance))
                            Dim face2 As Face = Comm.FindElementFace(elem, -xyzVector)
                            Dim xyz2 As XYZ = FindFaceCurve(face2, curve)
                            If xyz2 Is Nothing Then xyz2 = FindXyzOnFaceByLineElem(curve, TryCast(elem, FamilyInstance), True)
                            Dim curve3 As Curve = Line.CreateBound(xyz1, xyz2)
                            listCur.Add(New KeyValuePair(Of Curve, Element)(curve3, elem))

                        End If
                    End If
                End If
            Catch ex As Exception

            End Try

        Next


        ' No segments means no sleeves; one is placed directly; several are merged first so that
        ' touching hosts share one sleeve.
        Select Case listCur.Count
            Case 0

                Return
            ' Wall and beam sleeves get size plus clearance minus tgInterval, while floor sleeves
            ' keep size plus clearance and take tgInterval as the gap. For example, dWidth 0.5,
            ' dirW 0.1 and tgInterval 0.05 give a wall half width of 0.55. This call is not inside
            ' a Try, so failures reach the caller.
            Case 1
                Dim elem As Element = listCur(0).Value
                Dim cur As Curve = listCur(0).Key
                Dim lev = TryCast(doc.GetElement(elem.LevelId), Level)
                If TypeOf listCur(0).Value Is Wall Then
                    CreateDrivepipe(doc, TryCast(elem, Wall), lev, cur, dWidth + dirW - tgInterval, dHeigh + dirH - tgInterval, IsRectangles, tgSCLength)
                ElseIf TypeOf listCur(0).Value Is Floor Then
                    CreateDrivepipe(doc, TryCast(elem, Floor), lev, cur, dWidth + dirW, dHeigh + dirH, IsRectangles, tgInterval, tgSCLength)
                ElseIf TypeOf listCur(0).Value Is FamilyInstance Then
                    Dim fam As FamilyInstance = TryCast(elem, FamilyInstance)
                    CreateDrivepipe(doc, fam, lev, cur, dWidth + dirW - tgInterval, dHeigh + dirH - tgInterval, IsRectangles, tgSCLength)
                End If
            Case Else

                '针对相切的元素进行最大线重新创建，保证创建套管只有一个
                '1，对正交，相切，顺序掉换排序，小到大
                '2，最大套管轮廓截线
                Dim del As New HashSet(Of Integer)
                For i As Integer = 0 To listCur.Count - 1
                    If del.Contains(i) Then Continue For
                    Dim cur1 As Curve = listCur(i).Key
                    Dim xyz1_1 As XYZ = cur1.GetEndPoint(0)
                    Dim xyz1_2 As XYZ = cur1.GetEndPoint(1)
                    For j As Integer = 0 To listCur.Count - 1
                        If i = j Then Continue For
                        Dim cur2 As Curve = listCur(j).Key
                        Dim xyz2_1 As XYZ = cur2.GetEndPoint(0)
                        Dim xyz2_2 As XYZ = cur2.GetEndPoint(1)
                        Dim equel As Boolean = False
                        If xyz1_1.DistanceTo(xyz2_1) < 0.1 Then equel = True
                        If xyz1_1.DistanceTo(xyz2_2) < 0.1 Then equel = True
                        If xyz1_2.DistanceTo(xyz2_1) < 0.1 Then equel = True
                        If xyz1_2.DistanceTo(xyz2_2) < 0.1 Then equel = True
                        If cur1.Intersect(cur2) = SetComparisonResult.Overlap Then equel = True

                        If equel Then '坐标点是否相同或者相交重叠
                            Dim listPt1 As New List(Of XYZ)
                            listPt1.Add(xyz1_1)
                            listPt1.Add(xyz1_2)
                            Dim listPt2 As New List(Of XYZ)
                            listPt2.Add(xyz2_1)
                            listPt2.Add(xyz2_2)

                            ' Pairs at distance 0 are skipped because a zero-length line cannot be
                            ' created.
                            Dim dis As Double = Double.MinValue
                            Dim curline As Line = Nothing
                            For Each pt1 As XYZ In listPt1
                                For Each pt2 As XYZ In listPt2
                                    Dim d As Double = pt1.DistanceTo(pt2)
                                    If d = 0 Then

                                    ElseIf d > dis Then
                                        curline = Line.CreateBound(pt1, pt2)
                                        dis = d
                                    End If
                                Next
                            Next
                            ' The grown segment replaces i at once, so later j values are compared
                            ' against the merged extent.
                            cur1 = curline
                            xyz1_1 = curline.GetEndPoint(0)
                            xyz1_2 = curline.GetEndPoint(1)
                            listCur(i) = New KeyValuePair(Of Curve, Element)(curline, listCur(i).Value)
                            del.Add(j)
                        End If
                    Next
                Next
                ' Each kept segment gets one sleeve built for its own host type. Each call has its
                ' own Try, so one failure does not stop the rest.
                For j As Integer = 0 To listCur.Count - 1
                    If del.Contains(j) Then
                        Continue For
                    End If
                    Try
                        Dim elem As Element = listCur(j).Value
                        Dim cur As Curve = listCur(j).Key
                        Dim lev = TryCast(doc.GetElement(elem.LevelId), Level)
                        If TypeOf listCur(j).Value Is Wall Then
                            CreateDrivepipe(doc, TryCast(elem, Wall), lev, cur, dWidth + dirW - tgInterval, dHeigh + dirH - tgInterval, IsRectangles, tgSCLength)
                        ElseIf TypeOf listCur(j).Value Is Floor Then
                            CreateDrivepipe(doc, TryCast(elem, Floor), lev, cur, dWidth + dirW, dHeigh + dirH, IsRectangles, tgInterval, tgSCLength)
                        ElseIf TypeOf listCur(j).Value Is FamilyInstance Then
                            Dim fam As FamilyInstance = TryCast(elem, FamilyInstance)
                            CreateDrivepipe(doc, fam, lev, cur, dWidth + dirW - tgInterval, dHeigh + dirH - tgInterval, IsRectangles, tgSCLength)
                        End If
                    Catch ex As Exception
                        Dim aa = 1

                    End Try
                Next
        End Select
    End Sub
    '墙的方向，起始点到终点的向量
    Public Function FindWallVector(ByVal wall As Wall) As XYZ

        ' The vector from the start to the end of the location curve, not normalized; callers
        ' normalize it.
        Dim locCurve As LocationCurve = TryCast(wall.Location, LocationCurve)
        Dim startPt As XYZ = locCurve.Curve.GetEndPoint(1) - locCurve.Curve.GetEndPoint(0)
        Return startPt
    End Function


    '曲线 与 立面的交点
    Public Function FindFaceCurve(ByVal face As Face, ByVal curve As Curve) As XYZ
        ' Only the first intersection point is returned. Nothing is returned when the face and
        ' curve are disjoint or no result was produced.
        Dim results As IntersectionResultArray = New IntersectionResultArray()
        Dim value1 As SetComparisonResult = face.Intersect(curve, results)

        Dim xyz1 As XYZ = Nothing
        If Not value1 = SetComparisonResult.Disjoint Then

            If Not results.IsEmpty Then
                xyz1 = results.Item(0).XYZPoint
            End If
        End If
        Return xyz1
    End Function

    '查找墙里面的face方向  返回值面
    Public Function FindWallFace(ByVal wall As Wall, Optional ByVal angle As Double = 0) As Face

        Dim face1 As Face = Nothing

        Dim opt As Options = New Options()
        opt.ComputeReferences = True
        opt.DetailLevel = ViewDetailLevel.Medium
        Dim geoElem As GeometryElement = wall.Geometry(opt)
        ' Every solid in the wall geometry is searched, and a later match replaces an earlier one.
        For Each geoObj As GeometryObject In geoElem
            Dim geoSolid As Solid = TryCast(geoObj, Solid)
            If Not geoSolid Is Nothing Then
                If geoSolid.Faces.Size > 0 Then
                    For Each f As Face In geoSolid.Faces

                        Dim pf As PlanarFace = TryCast(f, PlanarFace)
                        If Not pf Is Nothing Then
                            ' Normals whose angle to wall.Orientation lies within 0.01 radians
                            ' of angle match, so angle 0 picks the side the wall faces. There is no
                            ' Exit For, so the last match over all solids wins.
                            If angle - 0.01 <= pf.FaceNormal.AngleTo(wall.Orientation) AndAlso pf.FaceNormal.AngleTo(wall.Orientation) < angle + 0.01 Then
                                face1 = f
                            End If

                        End If
                    Next
                End If
            End If
        Next

        Return face1
    End Function

    '查找楼板里面的面
    Public Function FindFloorFace(ByVal floor As Floor, Optional ByVal angle As Double = 0) As Face

        Dim face1 As Face = Nothing

        Dim opt As Options = New Options()
        opt.ComputeReferences = True
        opt.DetailLevel = ViewDetailLevel.Medium
        Dim geoElem As GeometryElement = floor.Geometry(opt)
        For Each geoObj As GeometryObject In geoElem
            Dim geoSolid As Solid = TryCast(geoObj, Solid)
            If Not geoSolid Is Nothing Then
                If geoSolid.Faces.Size > 0 Then
                    For Each f As Face In geoSolid.Faces
                        Dim pf As PlanarFace = TryCast(f, PlanarFace)
                        If Not pf Is Nothing Then
                            ' The match window is [angle, angle+0.01) measured against straight
                            ' down. AngleTo never exceeds π, so angle π matches only a normal
                            ' pointing exactly up.
                            If angle + 0.0 <= pf.FaceNormal.AngleTo(New XYZ(0, 0, -1)) AndAlso pf.FaceNormal.AngleTo(New XYZ(0, 0, -1)) < angle + 0.01 Then
                                face1 = f
                                ' Exit For leaves only the face loop, so a later solid can still
                                ' replace the match.
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        Next

        Return face1
    End Function

    '梁的方向，，起始点到终点的向量
    Public Function FindBeamVector(ByVal fam As FamilyInstance) As XYZ

        ' Start-to-end vector of the beam's location curve, not normalized.
        Dim locCurve As LocationCurve = TryCast(fam.Location, LocationCurve)
        Dim startPt As XYZ = locCurve.Curve.GetEndPoint(1) - locCurve.Curve.GetEndPoint(0)
        Return startPt
    End Function

    '获取套管族
    Public Function GetFamily(ByVal doc As Document, ByVal famName As String, ByVal width As Double, Optional ByVal height As Double = 0) As FamilySymbol
        ' Type names are the family name plus the sizes in millimetres (feet × 304.8). Width 0.5
        ' and height 0.25 give "穿墙方形套管152.4 x 76.2"; height 0 leaves the " x " part out.
        Dim typeName As String = ""
        If height = 0 Then
            typeName = famName & (width * 304.8).ToString
        Else
            typeName = famName & (width * 304.8).ToString & " x " & (height * 304.8).ToString
        End If
        Dim familyType As Family = Nothing
        '添加判断项目已经加载有族矩形套管，就不加载了
        Dim fec As New FilteredElementCollector(doc)
        Dim listElem As IList(Of Element) = fec.OfClass(GetType(Family)).ToElements
        ' The family is found by exact name among those already in the project; only when none
        ' matches is the file loaded from path.
        For Each fam As Family In listElem
            If fam.Name.Equals(famName) Then
                familyType = fam
                Exit For
            End If
        Next
        Dim symbol2 As FamilySymbol = Nothing


        If familyType Is Nothing Then
            Dim strName As String = path & "\" & famName & ".rfa"

            ' LoadFamily hands the loaded family back through the ByRef familyType.
            doc.LoadFamily(strName, familyType)

        End If

        If familyType Is Nothing Then
            symbol2 = Comm.LayoutFamily(doc, famName)
        Else


            ' A family with no symbols returns Nothing here, before the fallback lookup and
            ' activation below.
            Dim listElement As List(Of Element) = PeltaTia.RevitCommonClass.GetFamilySymbols(familyType)
            If listElement.Count = 0 Then
                Return symbol2
            End If
            For Each elemItem As Element In listElement
                If elemItem.Name = typeName Then
                    symbol2 = TryCast(elemItem, FamilySymbol)
                    Exit For
                End If
            Next
            If symbol2 Is Nothing Then
                Try
                    ' A missing size type is made by duplicating the family's first type under
                    ' typeName and then searching again. Failures are swallowed, and the fallback
                    ' lookup below takes over.
                    Dim Symbol = TryCast(doc.GetElement(familyType.GetFamilySymbolIds(0)), FamilySymbol)
                    Symbol.Duplicate(typeName)
                    listElement = PeltaTia.RevitCommonClass.GetFamilySymbols(familyType)
                    For Each elemItem As Element In listElement
                        If elemItem.Name = typeName Then
                            symbol2 = TryCast(elemItem, FamilySymbol)
                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try

            End If
        End If

        If symbol2 Is Nothing Then
            symbol2 = Comm.LayoutFamily(doc, famName)
        Else
            ' The symbol must be active before NewFamilyInstance can place it.
            symbol2.Activate()
        End If


        Return symbol2
    End Function
End Class
