' Converts CAD curves and faces between 3D space and a flat 2D drawing frame, and back again. The
' shared CreateTransform3D overloads pick a frame from a face, a curve, a curve list or explicit
' axes. Z comes from a normal, X from the chord of a usable curve, Y from their cross product, and
' the translation is the negated origin. An instance projects lines and arcs point by point
' through ConstructPointByXYZ into PolyLineBlock and ArcBlock objects, sometimes closed into one
' UnionBlock region. The Transform2DTo3D methods lift 2D blocks and points back through
' Transform2DTo3DXyz. The frame lives only in the instance fields, so 2D results must be mapped
' back by the instance that produced them.
Imports CXSolidClass
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports CadLib

''' <summary>
''' An instance is built only through the shared CreateTransform3D factories, which set all three
''' private fields. The projection and lifting methods read those fields and never change them.
''' </summary>
Public Class BaseTransform3DTo2D
    ''' <summary>
    ''' Rotation is built from the frame's X, Y and Z axes. It is applied after Translation when
    ''' projecting, and applied negated before removing Translation when lifting back.
    ''' </summary>
    Private Rotation As BaseQuaternion
    ''' <summary>
    ''' Translation holds the frame origin with its sign flipped, so adding it moves the origin to
    ''' (0,0,0). Subtracting it in Transform2DTo3DXyz adds the origin back.
    ''' </summary>
    Private Translation As BaseVector3
    ''' <summary>
    ''' AxisZ is the normalized frame normal. Arc conversions compare it with each arc's plane
    ''' normal to decide whether the arc's start and end must be swapped.
    ''' </summary>
    Private AxisZ As BaseVector3
    ''' <summary>
    ''' Precision is the per-axis tolerance for treating two endpoints as the same point.
    ''' CreateTransform3D(curveArr) also uses it as the angle tolerance for treating two lines as
    ''' parallel.
    ''' </summary>
    Const Precision As Double = 0.0001
    ''' <summary>
    ''' Precision2 is the minimum CalcDistance a curve needs before it can define the X axis.
    ''' Shorter curves are skipped.
    ''' </summary>
    Const Precision2 As Double = 0.00263
    Public Shared Function CreateTransform3D(face As CxFace) As BaseTransform3DTo2D
        If face Is Nothing Then Return Nothing
        Dim loopList = face.LoopList
        If loopList Is Nothing OrElse loopList.Count = 0 Then Return Nothing
        ' Only a planar face supplies its own normal. Any other face, including a cylindrical one,
        ' keeps this default Z axis of (0,0,1).
        Dim faceNormal As CxXYZ = New CxXYZ(0, 0, 1)
        If TypeOf face Is CxPlanarFace Then
            faceNormal = DirectCast(face, CxPlanarFace).Plane.Normal
        ElseIf TypeOf face Is CxCylindricalFace Then

        End If
        Dim lineOrigin As CxXYZ = Nothing
        Dim lineEndXyz As CxXYZ = Nothing
        Dim axisCurve As CxCurve = Nothing
        ' The first loop curve that is long enough and whose start and end do not coincide becomes
        ' the X axis. A closed curve such as a full circle has equal endpoints, so its chord would
        ' give no direction.
        For Each item In loopList
            If item.CalcDistance() < Precision2 Then Continue For
            lineOrigin = item.Starxyz
            lineEndXyz = item.Endxyz
            ' The endpoints count as coincident only when all three coordinates differ by less
            ' than Precision. For example, (0,0,0) and (0.00005,0,0) are skipped, but (0,0,0) and
            ' (0.001,0,0) are kept.
            If Math.Abs(lineOrigin.X - lineEndXyz.X) < Precision AndAlso Math.Abs(lineOrigin.Y - lineEndXyz.Y) < Precision AndAlso
                Math.Abs(lineOrigin.Z - lineEndXyz.Z) < Precision Then
                Continue For
            End If
            axisCurve = item
            Exit For
        Next
        ' If every curve is skipped, no X direction exists and no frame is returned. lineOrigin
        ' and lineEndXyz may still hold values from a skipped curve, so they are used only after
        ' this check.
        If axisCurve Is Nothing Then Return Nothing

        ' The chord of the chosen curve fixes X, and Z cross X gives Y, so the frame is
        ' right-handed. The chosen curve's start point becomes the 2D origin, and its end projects
        ' onto the positive X axis.
        Dim VecZ As BaseVector3 = New BaseVector3(faceNormal).Normalize()
        Dim VecX As BaseVector3 = New BaseVector3(lineEndXyz - lineOrigin).Normalize()
        Dim VecY As BaseVector3 = VecZ.Cross(VecX).Normalize()
        Dim a2dto3d As BaseTransform3DTo2D = New BaseTransform3DTo2D() With {.Rotation = New BaseQuaternion(VecX, VecY, VecZ),
                .Translation = New BaseVector3(-lineOrigin.X, -lineOrigin.Y, -lineOrigin.Z), .AxisZ = VecZ}

        Return a2dto3d
    End Function
    ''' <summary>
    ''' This overload takes the normal and the axis curve directly, with no null, length or
    ''' coincidence checks. The caller must pass a curve whose start and end differ.
    ''' </summary>
    Public Shared Function CreateTransform3D(faceNormal As CxXYZ, axisCurve As CxCurve) As BaseTransform3DTo2D
        Dim lineOrigin As CxXYZ = axisCurve.Starxyz
        Dim lineEndXyz As CxXYZ = axisCurve.Endxyz

        Dim VecZ As BaseVector3 = New BaseVector3(faceNormal).Normalize()
        Dim VecX As BaseVector3 = New BaseVector3(lineEndXyz - lineOrigin).Normalize()
        Dim VecY As BaseVector3 = VecZ.Cross(VecX).Normalize()
        Dim a2dto3d As BaseTransform3DTo2D = New BaseTransform3DTo2D() With {.Rotation = New BaseQuaternion(VecX, VecY, VecZ),
                .Translation = New BaseVector3(-lineOrigin.X, -lineOrigin.Y, -lineOrigin.Z), .AxisZ = VecZ}

        Return a2dto3d
    End Function
    ''' <summary>
    ''' This is the same selection as the CxFace overload, but the normal always comes from the
    ''' plane. It is chosen only when the argument's static type is CxPlanarFace; a planar face
    ''' passed as CxFace goes to the other overload.
    ''' </summary>
    Public Shared Function CreateTransform3D(face As CxPlanarFace) As BaseTransform3DTo2D
        If face Is Nothing Then Return Nothing
        Dim loopList = DirectCast(face, CxFace).LoopList
        If loopList Is Nothing OrElse loopList.Count = 0 Then Return Nothing

        Dim faceNormal As CxXYZ = face.Plane.Normal
        Dim lineOrigin As CxXYZ = Nothing
        Dim lineEndXyz As CxXYZ = Nothing
        Dim axisCurve As CxCurve = Nothing
        For Each item In loopList
            If item.CalcDistance() < Precision2 Then Continue For
            lineOrigin = item.Starxyz
            lineEndXyz = item.Endxyz
            If Math.Abs(lineOrigin.X - lineEndXyz.X) < Precision AndAlso Math.Abs(lineOrigin.Y - lineEndXyz.Y) < Precision AndAlso
                Math.Abs(lineOrigin.Z - lineEndXyz.Z) < Precision Then
                Continue For
            End If
            axisCurve = item
            Exit For
        Next
        If axisCurve Is Nothing Then Return Nothing

        Dim VecZ As BaseVector3 = New BaseVector3(faceNormal).Normalize()
        Dim VecX As BaseVector3 = New BaseVector3(lineEndXyz - lineOrigin).Normalize()
        Dim VecY As BaseVector3 = VecZ.Cross(VecX).Normalize()
        Dim a2dto3d As BaseTransform3DTo2D = New BaseTransform3DTo2D() With {.Rotation = New BaseQuaternion(VecX, VecY, VecZ),
                .Translation = New BaseVector3(-lineOrigin.X, -lineOrigin.Y, -lineOrigin.Z), .AxisZ = VecZ}

        Return a2dto3d
    End Function
    ''' <summary>
    ''' The normal and the X axis are found in two separate passes. The normal comes from the first
    ''' curve, or from the first later curve that is an arc or not parallel to it. X comes from the
    ''' first curve that passes the length and coincidence filters, which need not be the same
    ''' curve.
    ''' </summary>
    Public Shared Function CreateTransform3D(curveArr As List(Of CxCurve)) As BaseTransform3DTo2D
        If curveArr Is Nothing OrElse curveArr.Count = 0 Then Return Nothing

        Dim firstCurve = curveArr(0)
        Dim startPt = firstCurve.Starxyz
        Dim endPt = firstCurve.Endxyz
        Dim planeNormal As CxXYZ = Nothing
        ' An arc at the head of the list gives its plane normal directly, and no later curve is
        ' examined.
        If TypeOf firstCurve Is CxArc Then
            planeNormal = CType(firstCurve, CxArc).Plane.Normal
        Else
            ' A non-arc first curve is reduced to the line through its endpoints, so only its
            ' chord direction counts.
            Dim firstLine = New CxLine(startPt, endPt)
            ' This is a fallback normal perpendicular to both the line and world Z. For a line
            ' along (1,0,0), it is (1,0,0) x (0,0,1) = (0,-1,0).
            planeNormal = firstLine.Direction.CrossProduct(CxXYZ.BasisZ)
            ' A line close to world Z gives a nearly zero cross product with BasisZ, so world X is
            ' used instead. Below a length of 0.01 the first result is replaced.
            If planeNormal.GetLength() < 0.01 Then planeNormal = firstLine.Direction.CrossProduct(CxXYZ.BasisX)
            If curveArr.Count >= 2 Then
                For i = 1 To curveArr.Count - 1
                    Dim item = curveArr(i)
                    If TypeOf item Is CxArc Then
                        planeNormal = CType(item, CxArc).Plane.Normal
                        Exit For
                    End If
                    Dim pStart = item.Starxyz
                    Dim pEnd = item.Endxyz
                    Dim line2 As CxLine = New CxLine(pStart, pEnd)
                    ' A later line whose angle to the first line is within Precision of 0 or 180
                    ' degrees lies on the same line direction and cannot define a plane, so it is
                    ' skipped.
                    If Math.Abs(firstLine.Direction.GetTowVectorAngle(line2.Direction) - 180) < Precision OrElse Math.Abs(firstLine.Direction.GetTowVectorAngle(line2.Direction)) < Precision Then
                        Continue For
                    End If
                    ' The first non-parallel line sets the normal. With a first line along (1,0,0)
                    ' and a second along (0,1,0), the normal is (0,0,1). A later arc reached first
                    ' overrides this with its plane normal.
                    planeNormal = firstLine.Direction.CrossProduct(line2.Direction)
                    Exit For
                Next
            End If
        End If

        Dim nullCurve As CxCurve = Nothing
        For Each item In curveArr
            If item.CalcDistance() < Precision2 Then Continue For '去除短线段
            If Math.Abs(item.Starxyz.X - item.Endxyz.X) < Precision AndAlso Math.Abs(item.Starxyz.Y - item.Endxyz.Y) < Precision AndAlso
                Math.Abs(item.Starxyz.Z - item.Endxyz.Z) < Precision Then
                Continue For '去除闭合点线段
            End If
            nullCurve = item
            Exit For
        Next

        ' Nothing is returned when every curve is too short or closed. In that case the normal
        ' found above goes unused.
        If nullCurve Is Nothing Then Return Nothing

        Dim lineOrigin As CxXYZ = nullCurve.Starxyz
        Dim lineEndXyz As CxXYZ = nullCurve.Endxyz

        Dim VecZ As BaseVector3 = New BaseVector3(planeNormal).Normalize()
        Dim VecX As BaseVector3 = New BaseVector3(lineEndXyz - lineOrigin).Normalize()
        Dim VecY As BaseVector3 = VecZ.Cross(VecX).Normalize()
        Dim a2dto3d As BaseTransform3DTo2D = New BaseTransform3DTo2D() With {.Rotation = New BaseQuaternion(VecX, VecY, VecZ),
                .Translation = New BaseVector3(-lineOrigin), .AxisZ = VecZ}

        Return a2dto3d
    End Function
    ''' <summary>
    ''' Each axis is normalized but not made perpendicular to the others. The caller must pass
    ''' mutually perpendicular axes for the rotation to describe a proper frame.
    ''' </summary>
    Public Shared Function CreateTransform3D(XVec As CxXYZ, yVec As CxXYZ, zVec As CxXYZ, Origin As CxXYZ) As BaseTransform3DTo2D
        Dim VecZ As BaseVector3 = New BaseVector3(zVec).Normalize()
        Dim VecX As BaseVector3 = New BaseVector3(XVec).Normalize()
        Dim VecY As BaseVector3 = New BaseVector3(yVec).Normalize()
        Dim a2dto3d As BaseTransform3DTo2D = New BaseTransform3DTo2D() With {.Rotation = New BaseQuaternion(VecX, VecY, VecZ),
                .Translation = New BaseVector3(-Origin), .AxisZ = VecZ}

        Return a2dto3d
    End Function
    ''' <summary>
    ''' Only lines and arcs get a frame; every other curve type returns Nothing.
    ''' </summary>
    Public Shared Function CreateTransform3D(curve As CxCurve) As BaseTransform3DTo2D
        If TypeOf curve Is CxLine Then
            Dim line As CxLine = DirectCast(curve, CxLine)
            Dim direction As CxXYZ = line.Direction.Normalize()
            ' Y is world Z crossed with the line direction, and Z is X crossed with Y. For a line
            ' along (1,0,0), Y = (0,1,0) and Z = (0,0,1), so a horizontal line keeps world Z as
            ' its normal.
            Dim VecY As CxXYZ = CxXYZ.BasisZ.CrossProduct(direction).Normalize()
            Dim VecZ As CxXYZ = direction.CrossProduct(VecY).Normalize()
            Return CreateTransform3D(direction, VecY, VecZ, line.Starxyz)
        ElseIf TypeOf curve Is CxArc Then
            Dim arc As CxArc = DirectCast(curve, CxArc)
            ' An arc reuses its own plane, so its center maps to the 2D origin and its plane axes
            ' map to the 2D X and Y.
            Return CreateTransform3D(arc.Plane.XAxis, arc.Plane.YAxis, arc.Plane.Normal, arc.Plane.Origin)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' The point is shifted by Translation so the frame origin sits at zero, then rotated, and its
    ''' Z is dropped. A point off the frame plane therefore loses its offset along AxisZ without any
    ''' error.
    ''' </summary>
    Public Function ConstructPointByXYZ(sourcePt As CxXYZ) As PointDouble
        Dim vecCxXYZ As BaseVector3 = New BaseVector3(sourcePt)
        vecCxXYZ += Translation
        vecCxXYZ *= Rotation

        Return New PointDouble(vecCxXYZ.X, vecCxXYZ.Y)
    End Function

    ''' <summary>
    ''' Each loop curve is projected in order: arcs into ArcBlocks and lines into single-segment
    ''' PolyLineBlocks. Other curve types are skipped. The parts are then returned as one block or
    ''' combined by ConstructAreaGraphy.
    ''' </summary>
    Public Function Transform3DTo2DGraphy(face As CxFace) As GraphicsBlock
        If face Is Nothing Then Return Nothing
        Dim ReturnObj As GraphicsBlock = Nothing
        Dim plList = face.LoopList
        If plList Is Nothing Then Return ReturnObj
        Dim plItem As CxCurve
        Dim retPlObj() As PolyLineBlock = Nothing
        Dim retArcObj() As ArcBlock = Nothing

        ' LoopList is read again here after the null check on plList.
        For Each item In face.LoopList
            plItem = item
            If plItem Is Nothing Then Continue For
            If TypeOf plItem Is CxArc Then  '检查是否是圆弧
                Dim arc As CxArc = DirectCast(plItem, CxArc)
                Dim orig As CxXYZ = arc.Orig
                Dim radius As Double = arc.Radius
                Dim origPt As PointDouble = ConstructPointByXYZ(orig)
                Dim axisVec As BaseVector3 = New BaseVector3(arc.Plane.Normal)
                ' The dot product's sign shows whether the arc's normal points the same way as the
                ' frame Z.
                Dim cosAngle As Double = AxisZ.Dot(axisVec)
                Dim stXyz As CxXYZ
                Dim edXyz As CxXYZ
                ' A reversed normal flips the arc's turning direction in the 2D view, so start and
                ' end are swapped to keep the same sweep. A dot of exactly zero, meaning a
                ' perpendicular arc plane, also takes the swap branch.
                If cosAngle > 0 Then '平行 根据坐标构建平面
                    stXyz = plItem.Starxyz
                    edXyz = plItem.Endxyz
                Else '反平行
                    stXyz = plItem.Endxyz
                    edXyz = plItem.Starxyz
                End If

                Dim stPt As PointDouble = ConstructPointByXYZ(stXyz)
                Dim edPt As PointDouble = ConstructPointByXYZ(edXyz)

                ' Both angles are measured from the projected center to the projected endpoints.
                ' The arc is rebuilt from center, radius and these two angles, not from its 3D
                ' endpoints.
                Dim stAng = GetLineAngle(stPt, origPt)
                Dim endAng = GetLineAngle(edPt, origPt)

                ' The arrays grow by one slot per curve with ReDim Preserve, keeping the loop
                ' order.
                If retArcObj Is Nothing Then
                    ReDim retArcObj(0)
                Else
                    ReDim Preserve retArcObj(retArcObj.Length)
                End If
                retArcObj(retArcObj.Length - 1) = ConstructGraphy(origPt, radius, stAng, endAng)
            ElseIf TypeOf plItem Is CxLine Then
                Dim stXyz = plItem.Starxyz
                Dim edXyz = plItem.Endxyz

                Dim stPt As PointDouble = ConstructPointByXYZ(stXyz)
                Dim edPt As PointDouble = ConstructPointByXYZ(edXyz)
                ' A projected point that IsPtDblNothing reports is replaced by (0.01, 0.01) before
                ' the segment is built.
                If IsPtDblNothing(stPt) Then stPt = New PointDouble(0.01, 0.01)
                If IsPtDblNothing(edPt) Then edPt = New PointDouble(0.01, 0.01)

                If retPlObj Is Nothing Then
                    ReDim retPlObj(0)
                Else
                    ReDim Preserve retPlObj(retPlObj.Length)
                End If
                retPlObj(retPlObj.Length - 1) = ConstructGraphy(stPt, edPt)
            End If
        Next

        Dim retObj As GraphicsBlock = Nothing
        Try
            ' A lone arc or a lone segment is returned as it is. Every other mix goes to
            ' ConstructAreaGraphy, including an empty loop where both arrays are still Nothing.
            ' Any exception there is swallowed and the result is Nothing.
            If retPlObj Is Nothing Then
                If retArcObj IsNot Nothing AndAlso retArcObj.Length = 1 Then Return retArcObj(0)
            Else
                If retPlObj.Length = 1 AndAlso retArcObj Is Nothing Then Return retPlObj(0)
            End If
            retObj = ConstructAreaGraphy(retPlObj, retArcObj)
        Catch ex As Exception
        End Try

        Return retObj
    End Function
    ''' <summary>
    ''' This differs from the CxFace overload in one way. Any loop curve that is not an arc, not
    ''' only a CxLine, falls through to the chord branch below and becomes a straight segment
    ''' between its endpoints.
    ''' </summary>
    Public Function Transform3DTo2DGraphy(face As CxPlanarFace) As GraphicsBlock
        If face Is Nothing Then Return Nothing
        Dim ReturnObj As GraphicsBlock = Nothing
        Dim plList = DirectCast(face, CxFace).LoopList
        If plList Is Nothing Then Return ReturnObj
        Dim plItem As CxCurve
        Dim retPlObj() As PolyLineBlock = Nothing
        Dim retArcObj() As ArcBlock = Nothing

        For Each item In DirectCast(face, CxFace).LoopList
            plItem = item
            If plItem Is Nothing Then Continue For
            If TypeOf plItem Is CxArc Then  '检查是否是圆弧
                Dim arc As CxArc = DirectCast(plItem, CxArc)
                Dim orig As CxXYZ = arc.Orig
                Dim radius As Double = arc.Radius
                Dim origPt As PointDouble = ConstructPointByXYZ(orig)
                Dim axisVec As BaseVector3 = New BaseVector3(arc.Plane.Normal)
                Dim cosAngle As Double = AxisZ.Dot(axisVec)
                Dim stXyz As CxXYZ
                Dim edXyz As CxXYZ
                If cosAngle > 0 Then '平行 根据坐标构建平面
                    stXyz = plItem.Starxyz
                    edXyz = plItem.Endxyz
                Else '反平行
                    stXyz = plItem.Endxyz
                    edXyz = plItem.Starxyz
                End If

                Dim stPt As PointDouble = ConstructPointByXYZ(stXyz)
                Dim edPt As PointDouble = ConstructPointByXYZ(edXyz)

                Dim stAng = GetLineAngle(stPt, origPt)
                Dim endAng = GetLineAngle(edPt, origPt)

                If retArcObj Is Nothing Then
                    ReDim retArcObj(0)
                Else
                    ReDim Preserve retArcObj(retArcObj.Length)
                End If
                retArcObj(retArcObj.Length - 1) = ConstructGraphy(origPt, radius, stAng, endAng)
                Continue For
            ElseIf TypeOf plItem Is CxLine Then

            End If
            ' Control reaches here for every non-arc curve, because the arc branch ends with
            ' Continue For and the CxLine branch is empty.
            Dim stXyz1 = plItem.Starxyz
            Dim edXyz1 = plItem.Endxyz

            Dim stPt1 As PointDouble = ConstructPointByXYZ(stXyz1)
            Dim edPt1 As PointDouble = ConstructPointByXYZ(edXyz1)
            If IsPtDblNothing(stPt1) Then stPt1 = New PointDouble(0.01, 0.01)
            If IsPtDblNothing(edPt1) Then edPt1 = New PointDouble(0.01, 0.01)

            If retPlObj Is Nothing Then
                ReDim retPlObj(0)
            Else
                ReDim Preserve retPlObj(retPlObj.Length)
            End If
            retPlObj(retPlObj.Length - 1) = ConstructGraphy(stPt1, edPt1)
        Next

        Dim retObj As GraphicsBlock = Nothing
        Try
            If retPlObj Is Nothing Then
                If retArcObj IsNot Nothing AndAlso retArcObj.Length = 1 Then Return retArcObj(0)
            Else
                If retPlObj.Length = 1 AndAlso retArcObj Is Nothing Then Return retPlObj(0)
            End If
            retObj = ConstructAreaGraphy(retPlObj, retArcObj)
        Catch ex As Exception
        End Try

        Return retObj
    End Function
    ''' <summary>
    ''' Each inner list is projected separately and closed into its largest region. A list adds an
    ''' entry only if closing succeeds and the region has an area of at least 10. Lists that are
    ''' null, fail, throw or are too small are left out, so output indexes need not match input
    ''' indexes.
    ''' </summary>
    Public Function Transform3DTo2DGraphy(listCurveArr As List(Of List(Of CxCurve))) As List(Of GraphicsBlock)
        If listCurveArr Is Nothing Then Return Nothing
        Dim retObjList As New List(Of GraphicsBlock)
        For i = 0 To listCurveArr.Count - 1
            Dim curveArr = listCurveArr(i)
            If curveArr Is Nothing Then Continue For
            Dim plItem As CxCurve
            Dim retPlObj() As PolyLineBlock = Nothing
            Dim retArcObj() As ArcBlock = Nothing
            For j = 0 To curveArr.Count - 1
                plItem = curveArr(j)
                If plItem Is Nothing Then Continue For
                ' Any curve that is not an arc, not only a line, is handled by the chord code
                ' after this If block.
                If TypeOf plItem Is CxArc Then  '检查是否是圆弧
                    Dim arc As CxArc = DirectCast(plItem, CxArc)
                    Dim orig As CxXYZ = arc.Orig
                    Dim radius As Double = arc.Radius
                    Dim origPt As PointDouble = ConstructPointByXYZ(orig)
                    Dim axisVec As BaseVector3 = New BaseVector3(arc.Plane.Normal)
                    Dim cosAngle As Double = AxisZ.Dot(axisVec)
                    Dim stXyz As CxXYZ
                    Dim edXyz As CxXYZ
                    If cosAngle > 0 Then '平行 根据坐标构建平面
                        stXyz = plItem.Starxyz
                        edXyz = plItem.Endxyz
                    Else '反平行
                        stXyz = plItem.Endxyz
                        edXyz = plItem.Starxyz
                    End If

                    Dim stPt As PointDouble = ConstructPointByXYZ(stXyz)
                    Dim edPt As PointDouble = ConstructPointByXYZ(edXyz)

                    Dim stAng = GetLineAngle(stPt, origPt)
                    Dim endAng = GetLineAngle(edPt, origPt)

                    If retArcObj Is Nothing Then
                        ReDim retArcObj(0)
                    Else
                        ReDim Preserve retArcObj(retArcObj.Length)
                    End If
                    retArcObj(retArcObj.Length - 1) = ConstructGraphy(origPt, radius, stAng, endAng)
                    Continue For
                Else

                End If
                Dim stXyz1 = plItem.Starxyz
                Dim edXyz1 = plItem.Endxyz

                Dim stPt1 As PointDouble = ConstructPointByXYZ(stXyz1)
                Dim edPt1 As PointDouble = ConstructPointByXYZ(edXyz1)
                If IsPtDblNothing(stPt1) Then stPt1 = New PointDouble(0.01, 0.01)
                If IsPtDblNothing(edPt1) Then edPt1 = New PointDouble(0.01, 0.01)

                If retPlObj Is Nothing Then
                    ReDim retPlObj(0)
                Else
                    ReDim Preserve retPlObj(retPlObj.Length)
                End If
                retPlObj(retPlObj.Length - 1) = ConstructGraphy(stPt1, edPt1)
            Next
            ' The order of calls matters: both DrawObj calls must run before SetData, which reads
            ' the Tkeylist and BlockInfoDic that those calls filled.
            Try
                Dim objDC As New GraphicsBlockDataClass()
                objDC.DrawObj(retPlObj)
                objDC.DrawObj(retArcObj)
                Dim objClose As New CloseClassNew()
                Dim ColletionArr() As Collection = Nothing
                Dim cArr() As Collection = Nothing
                objClose.SetData(objDC.Tkeylist, objDC.BlockInfoDic)
                ' GetMaxCloseArea fills ColletionArr by reference. Nothing there means no closed
                ' area was found for this list.
                objClose.GetMaxCloseArea(ColletionArr, cArr)
                If ColletionArr Is Nothing Then Continue For

                Dim unionPts As UnionBlock = Nothing
                ' Only the first collection is turned into a UnionBlock.
                objClose.UnionPsToUnion(ColletionArr(0), unionPts)
                ' A region with an area under 10, in the same units as the projected coordinates,
                ' is discarded.
                If unionPts Is Nothing OrElse unionPts.CalcArea() < 10 Then Continue For

                retObjList.Add(unionPts)
            Catch ex As Exception

            End Try
        Next

        Return retObjList
    End Function
    ''' <summary>
    ''' This is the single-list form of the closing pipeline above. It returns the UnionBlock, or
    ''' Nothing when the input is null, no closed area is found, the area is under 10, or any step
    ''' throws.
    ''' </summary>
    Public Function Transform3DTo2DGraphy(curveArr As List(Of CxCurve)) As GraphicsBlock
        If curveArr Is Nothing Then Return Nothing
        Dim plItem As CxCurve
        Dim retPlObj() As PolyLineBlock = Nothing
        Dim retArcObj() As ArcBlock = Nothing
        For i = 0 To curveArr.Count - 1
            plItem = curveArr(i)
            If plItem Is Nothing Then Continue For
            If TypeOf plItem Is CxArc Then  '检查是否是圆弧
                Dim arc As CxArc = DirectCast(plItem, CxArc)
                Dim orig As CxXYZ = arc.Orig
                Dim radius As Double = arc.Radius
                Dim origPt As PointDouble = ConstructPointByXYZ(orig)
                Dim axisVec As BaseVector3 = New BaseVector3(arc.Plane.Normal)
                Dim cosAngle As Double = AxisZ.Dot(axisVec)
                Dim stXyz As CxXYZ
                Dim edXyz As CxXYZ
                If cosAngle > 0 Then '平行 根据坐标构建平面
                    stXyz = plItem.Starxyz
                    edXyz = plItem.Endxyz
                Else '反平行
                    stXyz = plItem.Endxyz
                    edXyz = plItem.Starxyz
                End If

                Dim stPt As PointDouble = ConstructPointByXYZ(stXyz)
                Dim edPt As PointDouble = ConstructPointByXYZ(edXyz)

                Dim stAng = GetLineAngle(stPt, origPt)
                Dim endAng = GetLineAngle(edPt, origPt)

                If retArcObj Is Nothing Then
                    ReDim retArcObj(0)
                Else
                    ReDim Preserve retArcObj(retArcObj.Length)
                End If
                retArcObj(retArcObj.Length - 1) = ConstructGraphy(origPt, radius, stAng, endAng)
            Else
                Dim stXyz = plItem.Starxyz
                Dim edXyz = plItem.Endxyz

                Dim stPt As PointDouble = ConstructPointByXYZ(stXyz)
                Dim edPt As PointDouble = ConstructPointByXYZ(edXyz)
                If IsPtDblNothing(stPt) Then stPt = New PointDouble(0.01, 0.01)
                If IsPtDblNothing(edPt) Then edPt = New PointDouble(0.01, 0.01)

                If retPlObj Is Nothing Then
                    ReDim retPlObj(0)
                Else
                    ReDim Preserve retPlObj(retPlObj.Length)
                End If
                retPlObj(retPlObj.Length - 1) = ConstructGraphy(stPt, edPt)
            End If
        Next

        Try
            Dim objDC As New GraphicsBlockDataClass()
            objDC.DrawObj(retPlObj)
            objDC.DrawObj(retArcObj)
            Dim objClose As New CloseClassNew()
            Dim ColletionArr() As Collection = Nothing
            Dim cArr() As Collection = Nothing
            objClose.SetData(objDC.Tkeylist, objDC.BlockInfoDic)
            objClose.GetMaxCloseArea(ColletionArr, cArr)
            ' Here a missing closed area ends the whole call, unlike the multi-list overload,
            ' which only skips one list.
            If ColletionArr Is Nothing Then Return Nothing

            Dim unionPts As UnionBlock = Nothing
            objClose.UnionPsToUnion(ColletionArr(0), unionPts)
            If unionPts Is Nothing OrElse unionPts.CalcArea() < 10 Then Return Nothing

            Return unionPts
        Catch ex As Exception

        End Try

        Return Nothing
    End Function
    '对单个curve进行转换 newCxCurve已转换平面
    Public Function TransformCxCurve3DTo2D(newCxCurve As CxCurve) As GraphicsBlock
        ' One curve becomes one block: an ArcBlock for an arc, or a single-segment PolyLineBlock
        ' for the chord of any other curve. Nothing is returned only for a null curve.
        If newCxCurve Is Nothing Then Return Nothing
        Dim stPt As PointDouble
        Dim edPt As PointDouble
        If TypeOf newCxCurve Is CxArc Then  '检查是否是圆弧
            Dim arc As CxArc = DirectCast(newCxCurve, CxArc)
            Dim orig As CxXYZ = arc.Orig
            Dim radius As Double = arc.Radius
            Dim origPt = ConstructPointByXYZ(orig)
            Dim axisVec As BaseVector3 = New BaseVector3(arc.Plane.Normal)
            Dim cosAngle As Double = AxisZ.Dot(axisVec)
            Dim stXyz As CxXYZ
            Dim edXyz As CxXYZ
            If cosAngle > 0 Then '平行 根据坐标构建平面
                stXyz = newCxCurve.Starxyz
                edXyz = newCxCurve.Endxyz
            Else '反平行
                stXyz = newCxCurve.Endxyz
                edXyz = newCxCurve.Starxyz
            End If
            stPt = ConstructPointByXYZ(stXyz)
            edPt = ConstructPointByXYZ(edXyz)

            Dim stAng = GetLineAngle(stPt, origPt)
            Dim endAng = GetLineAngle(edPt, origPt)
            Return ConstructGraphy(origPt, radius, stAng, endAng)
        Else
            Dim stXyz = newCxCurve.Starxyz
            Dim edXyz = newCxCurve.Endxyz

            stPt = ConstructPointByXYZ(stXyz)
            edPt = ConstructPointByXYZ(edXyz)
            If IsPtDblNothing(stPt) Then stPt = New PointDouble(0.01, 0.01)
            If IsPtDblNothing(edPt) Then edPt = New PointDouble(0.01, 0.01)

            Return ConstructGraphy(stPt, edPt)
        End If
    End Function
    '对多个Curve进行转换, 传入已经完成平面转换的图元
    Public Function TransformCxCurves3DTo2D(curveArr As List(Of CxCurve)) As GraphicsBlock()
        ' Each non-null curve gives exactly one block, in list order, with no closing or merging.
        ' An empty list, or one holding only Nothing entries, returns Nothing rather than an empty
        ' array.
        If curveArr Is Nothing Then Return Nothing
        Dim plItem As CxCurve
        Dim retObjList() As GraphicsBlock = Nothing
        For i = 0 To curveArr.Count - 1
            plItem = curveArr(i)
            If plItem Is Nothing Then Continue For
            Dim stPt As PointDouble
            Dim edPt As PointDouble
            If TypeOf plItem Is CxArc Then  '检查是否是圆弧
                Dim arc As CxArc = DirectCast(plItem, CxArc)
                Dim orig As CxXYZ = arc.Orig
                Dim radius As Double = arc.Radius
                Dim origPt = ConstructPointByXYZ(orig)
                Dim axisVec As BaseVector3 = New BaseVector3(arc.Plane.Normal)
                Dim cosAngle As Double = AxisZ.Dot(axisVec)
                Dim stXyz As CxXYZ
                Dim edXyz As CxXYZ
                If cosAngle > 0 Then '平行 根据坐标构建平面
                    stXyz = plItem.Starxyz
                    edXyz = plItem.Endxyz
                Else '反平行
                    stXyz = plItem.Endxyz
                    edXyz = plItem.Starxyz
                End If
                stPt = ConstructPointByXYZ(stXyz)
                edPt = ConstructPointByXYZ(edXyz)

                Dim stAng = GetLineAngle(stPt, origPt)
                Dim endAng = GetLineAngle(edPt, origPt)

                ' Arcs and segments share one array here, so the output keeps the input order
                ' across both kinds.
                If retObjList Is Nothing Then
                    ReDim retObjList(0)
                Else
                    ReDim Preserve retObjList(retObjList.Length)
                End If
                retObjList(retObjList.Length - 1) = ConstructGraphy(origPt, radius, stAng, endAng)
            Else
                Dim stXyz = plItem.Starxyz
                Dim edXyz = plItem.Endxyz

                stPt = ConstructPointByXYZ(stXyz)
                edPt = ConstructPointByXYZ(edXyz)
                If IsPtDblNothing(stPt) Then stPt = New PointDouble(0.01, 0.01)
                If IsPtDblNothing(edPt) Then edPt = New PointDouble(0.01, 0.01)

                If retObjList Is Nothing Then
                    ReDim retObjList(0)
                Else
                    ReDim Preserve retObjList(retObjList.Length)
                End If
                retObjList(retObjList.Length - 1) = ConstructGraphy(stPt, edPt)
            End If
        Next
        Return retObjList
    End Function
    Public Function Transform3DTo2DGraphy(curve As CxCurve) As GraphicsBlock
        ' This produces the same conversion as TransformCxCurve3DTo2D for a single curve: an arc
        ' through center and angles, and any other curve through its chord.
        If curve Is Nothing Then Return Nothing
        Dim ReturnObj As GraphicsBlock = Nothing
        Dim stPt As PointDouble = Nothing
        Dim edPt As PointDouble = Nothing
        Dim stXyz As CxXYZ = Nothing
        Dim edXyz As CxXYZ = Nothing
        If TypeOf curve Is CxArc Then
            Dim arc As CxArc = DirectCast(curve, CxArc)
            Dim orig As CxXYZ = arc.Orig
            Dim radius As Double = arc.Radius
            Dim origPt As PointDouble = ConstructPointByXYZ(orig)
            Dim axisVec As BaseVector3 = New BaseVector3(arc.Plane.Normal)
            Dim cosAngle As Double = AxisZ.Dot(axisVec)
            If cosAngle > 0 Then '平行 根据坐标构建平面
                stXyz = curve.Starxyz
                edXyz = curve.Endxyz
            Else '反平行
                stXyz = curve.Endxyz
                edXyz = curve.Starxyz
            End If
            stPt = ConstructPointByXYZ(stXyz)
            edPt = ConstructPointByXYZ(edXyz)

            Dim stAng = GetLineAngle(stPt, origPt)
            Dim endAng = GetLineAngle(edPt, origPt)
            ReturnObj = ConstructGraphy(origPt, radius, stAng, endAng)
        Else
            stXyz = curve.Starxyz
            edXyz = curve.Endxyz

            stPt = ConstructPointByXYZ(stXyz)
            edPt = ConstructPointByXYZ(edXyz)
            If IsPtDblNothing(stPt) Then stPt = New PointDouble(0.01, 0.01)
            If IsPtDblNothing(edPt) Then edPt = New PointDouble(0.01, 0.01)

            ReturnObj = ConstructGraphy(stPt, edPt)
        End If

        Return ReturnObj
    End Function
    '通过face输出 3d-2d转换
    Public Shared Function TransformCurve3DTo2DGraphy(face As CxFace) As GraphicsBlock
        ' The face is passed as CxFace, so the CxFace overloads of CreateTransform3D and
        ' Transform3DTo2DGraphy both run. A planar face still gets its plane normal through the
        ' TypeOf test there.
        If face Is Nothing Then Return Nothing

        Dim a2DTo3D As BaseTransform3DTo2D = CreateTransform3D(face)
        If a2DTo3D Is Nothing Then Return Nothing
        Return a2DTo3D.Transform3DTo2DGraphy(face)
    End Function
    '通过CurveArr输出3d-2d转换
    Public Shared Function TransformCurve3DTo2DGraphy(curveArr As List(Of CxCurve)) As GraphicsBlock()
        ' The frame is built from this same list, and each curve is then converted one by one
        ' without closing.
        If curveArr Is Nothing OrElse curveArr.Count = 0 Then Return Nothing

        Dim a2DTo3D As BaseTransform3DTo2D = CreateTransform3D(curveArr)
        If a2DTo3D Is Nothing Then Return Nothing
        Return a2DTo3D.TransformCxCurves3DTo2D(curveArr)
    End Function
    '通过CurveArrArr输出3d-2d转换
    Public Shared Function TransformCurve3DTo2DGraphy(curveArrArr As List(Of List(Of CxCurve))) As GraphicsBlock()
        ' Only the first list defines the frame, and every list is projected into it. A null or
        ' unusable first list makes the whole call return Nothing, while a later null list only
        ' adds nothing. All blocks are flattened into one array in input order.
        If curveArrArr Is Nothing OrElse curveArrArr.Count = 0 Then Return Nothing

        Dim firstArr = curveArrArr(0)
        Dim a2DTo3D As BaseTransform3DTo2D = CreateTransform3D(firstArr)
        If a2DTo3D Is Nothing Then Return Nothing
        Dim retGraphyArr() As GraphicsBlock = Nothing
        For Each curveArr In curveArrArr
            Dim graphyArr = a2DTo3D.TransformCxCurves3DTo2D(curveArr)
            If graphyArr Is Nothing Then Continue For
            For Each item In graphyArr
                If retGraphyArr Is Nothing Then
                    ReDim retGraphyArr(0)
                Else
                    ReDim Preserve retGraphyArr(retGraphyArr.Length)
                End If
                retGraphyArr(retGraphyArr.Length - 1) = item
            Next
        Next
        Return retGraphyArr
    End Function

    '通过单个curve输出3d-2d转换,同时返回空间转平面的变换矩阵
    Public Shared Function TransformCurve3DTo2DGraphy(curve As CxCurve) As (GraphicsBlock, BaseTransform3DTo2D)
        ' The transform is returned with the block so the caller can lift 2D edits back through
        ' the same frame with Transform2DTo3DGraphy or Transform2DTo3DXyz.
        Dim a3to2D As BaseTransform3DTo2D = CreateTransform3D(curve)
        If a3to2D Is Nothing Then Return (Nothing, Nothing)
        Return (a3to2D.Transform3DTo2DGraphy(curve), a3to2D)
    End Function
    ''' <summary>
    ''' A UnionBlock is unpacked into its PolyLineBlock and ArcBlock members; other member types are
    ''' skipped. A bare PolyLineBlock or ArcBlock gives a one-item list. Any other block gives an
    ''' empty list, not Nothing.
    ''' </summary>
    Public Function Transform2DTo3DGraphy(obj As GraphicsBlock) As List(Of CxCurve)
        If obj Is Nothing Then Return Nothing
        Dim retCurveArr As New List(Of CxCurve)
        '解析图元
        If TypeOf obj Is UnionBlock Then
            For Each item As GraphicsBlock In DirectCast(obj, UnionBlock).data
                If TypeOf item Is PolyLineBlock Then
                    Dim plCurve = TransformPolyLineToCxLine(item)
                    retCurveArr.Add(plCurve)
                ElseIf TypeOf item Is ArcBlock Then
                    Dim arcCurve = TransformArcBlockToCxArc(item)
                    retCurveArr.Add(arcCurve)
                End If
            Next
        ElseIf TypeOf obj Is PolyLineBlock Then
            Dim plCurve = TransformPolyLineToCxLine(obj)
            retCurveArr.Add(plCurve)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim arcCurve = TransformArcBlockToCxArc(obj)
            retCurveArr.Add(arcCurve)
        End If

        Return retCurveArr
    End Function

    ''' <summary>
    ''' Cx2DGeometry.GraphyTransOrderPs fills retPts by reference with the block's points. Each
    ''' point is lifted in that order, so the list matches its sequence.
    ''' </summary>
    Public Function Transform2DTo3DXyz(obj As GraphicsBlock) As List(Of CxXYZ)
        If obj Is Nothing Then Return Nothing
        Dim retPts() As PointDouble = Nothing
        Cx2DGeometry.GraphyTransOrderPs(obj, retPts)
        If retPts Is Nothing Then Return Nothing
        Dim retList As New List(Of CxXYZ)
        For Each itemPt In retPts
            Dim curXyz = Transform2DTo3DXyz(itemPt)
            retList.Add(curXyz)
        Next

        Return retList
    End Function
    ''' <summary>
    ''' Each point gives one CxXYZ in the same order.
    ''' </summary>
    Public Function Transform2DTo3DXyz(objPs() As PointDouble) As List(Of CxXYZ)
        Dim retList As New List(Of CxXYZ)
        For Each itemPt In objPs
            Dim curXyz = Transform2DTo3DXyz(itemPt)
            retList.Add(curXyz)
        Next

        Return retList
    End Function
    ''' <summary>
    ''' Only the first two points of the polyline are used, so any later vertices are dropped. The
    ''' block must be a PolyLineBlock with at least two points, or the cast or the index fails.
    ''' </summary>
    Public Function TransformPolyLineToCxLine(lineObj As GraphicsBlock) As CxLine
        Dim plObj As PolyLineBlock = DirectCast(lineObj, PolyLineBlock)
        Dim stPt As PointDouble = plObj.ps(0)
        Dim edPt As PointDouble = plObj.ps(1)
        Dim stXyz As CxXYZ = Transform2DTo3DXyz(stPt)
        Dim edXyz As CxXYZ = Transform2DTo3DXyz(edPt)
        Dim resCurve As New CxLine(stXyz, edXyz)
        Return resCurve
    End Function
    ''' <summary>
    ''' The center and radius come from the block's DblMbr through GetOriginPtByMbr and
    ''' GetRadiusByMbr, not from fields of the ArcBlock itself.
    ''' </summary>
    Public Function TransformArcBlockToCxArc(arcObj As GraphicsBlock) As CxArc
        Dim radius = GetRadiusByMbr(arcObj.DblMbr)
        Dim origPt = GetOriginPtByMbr(arcObj.DblMbr)
        Dim cArc As ArcBlock = DirectCast(arcObj, ArcBlock)
        ' Each angle is subtracted from 360 and the two ends swap roles. StartAng 30 and EndAng 90
        ' give stAng 270 and edAng 330.
        Dim stAng As Double = 360 - cArc.EndAng
        Dim edAng As Double = 360 - cArc.StartAng

        Dim stPt = GetExtendPt(origPt, stAng, radius)
        Dim edPt = GetExtendPt(origPt, edAng, radius)
        ' The middle point uses the average of the two angles, so the three-point CxArc runs
        ' through that side of the circle. With 270 and 330 the middle point sits at 300.
        Dim midPt = GetExtendPt(origPt, (stAng + edAng) / 2, radius)
        ' edAng is not used for any point after this adjustment, because all three points were
        ' built above.
        If edAng > 0 Then edAng = edAng - 360

        Dim st As CxXYZ = Transform2DTo3DXyz(stPt)
        Dim ed As CxXYZ = Transform2DTo3DXyz(edPt)
        Dim md As CxXYZ = Transform2DTo3DXyz(midPt)

        ' The arc is rebuilt in 3D from three lifted points (start, end and the middle point), so
        ' it lies in the frame plane.
        Dim arc = New CxArc(st, ed, md)
        Return arc
    End Function

    ''' <summary>
    ''' This is the inverse path of ConstructPointByXYZ: the 2D point is placed at Z = 0, the
    ''' negated Rotation is applied, and Translation is then subtracted, which adds the frame origin
    ''' back. Every lifted point therefore lies in the frame plane.
    ''' </summary>
    Public Function Transform2DTo3DXyz(oPt As PointDouble) As CxXYZ
        Dim vec As New BaseVector3(oPt.X, oPt.Y, 0)
        vec *= -Rotation
        vec -= Translation
        Return New CxXYZ(vec.X, vec.Y, vec.Z)
    End Function
End Class
