' Lays out the horizontal bars along the upper and lower edges of a civil defence wall part, and
' derives a tie layer line and its normal from section points. ArrangementOnTheUpperAndLowerSide
' drives the work. It resolves the part's extension size and edge crossings, collects the limb
' positions, and runs the horizontal layout before the hoop layout, because the hoops need the
' world-space centre that the horizontal pass returns. Each horizontal bar starts from a
' section-local point mapped through the element's location rotation. It is then clipped or
' extended at crossing poles and walls and handed to CalcNewRebar.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CadLib
Imports Func
Imports GraphicsMathLib
Imports RebarEngine
Imports RebarFunc
Imports RebarFunc.DB
Imports RevitCXConversionLib.TransformGraphy

Partial Public Class CivilDefenseWallClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Supplies the left and right construct extension sizes passed in when each bar is intersected
    ''' with neighbouring members.
    ''' </summary>
    Private CivilRelation As CivilWallRelation
    ''' <summary>
    ''' Needs at least two points in ps and returns Nothing when ps is Nothing. Writes the offset,
    ''' lengthened bar line back to listGJ as section points and returns the normal of the triangle
    ''' it forms with one end of the segment.
    ''' </summary>
    Private Function GetTieRebarLayerNormal(ps As PointDouble(), InstanceCenterPoint As PointDouble, ByRef listGJ As List(Of PointDouble), zj As Double) As XYZ
        If ps Is Nothing Then Return Nothing
        Dim YAxis = New Double() {10, 10}
        Dim ptStart = ps(0)
        Dim ptEnd = ps(1)
        ' The segment midpoint is the pivot for the 90-degree RotatePoint calls.
        Dim pycpt = New PointDouble((ptStart.X + ptEnd.X) / 2, (ptStart.Y + ptEnd.Y) / 2)
        ComponentMath.RotatePoint(ptStart, 90, pycpt)
        ComponentMath.RotatePoint(ptEnd, 90, pycpt)

        Dim st As PointDouble = InstanceCenterPoint
        ' Whichever end lies closer to InstanceCenterPoint becomes the triangle's third vertex,
        ' and the direction toward the other end becomes the offset, so the sign of the returned
        ' normal depends on which end is nearer the centre.
        Dim dist As Double = ComponentMath.CalcDistance(ptStart, st)
        Dim dist1 As Double = ComponentMath.CalcDistance(ptEnd, st)
        ''''''执行法向向量的计算
        '影响往内偏的点
        Dim spoint = New XYZ(ps(0).X, ps(0).Y, 0) / 304.8
        Dim epoint = New XYZ(ps(1).X, ps(1).Y, 0) / 304.8
        Dim offsetDir As XYZ = Nothing, txyz As XYZ = Nothing
        If dist < dist1 Then
            offsetDir = New XYZ(ptEnd.X - pycpt.X, ptEnd.Y - pycpt.Y, 0) / 304.8
            offsetDir = offsetDir.Normalize()
            txyz = New XYZ(ptStart.X, ptStart.Y, 0) / 304.8
        Else
            offsetDir = New XYZ(ptStart.X - pycpt.X, ptStart.Y - pycpt.Y, 0) / 304.8
            offsetDir = offsetDir.Normalize()
            txyz = New XYZ(ptEnd.X, ptEnd.Y, 0) / 304.8
        End If
        ' With both YAxis entries at 10, ly = 10 + 10/3 ≈ 13.33 before conversion.
        Dim ly = (YAxis(0) + YAxis(1)) / 2 + YAxis(1) / 3
        spoint += offsetDir * Unit.CovertToYC(ly)
        epoint += offsetDir * Unit.CovertToYC(ly)
        ' Each end is pushed outward along the line by zj; for zj = 20 the line grows by 20 mm at
        ' each end.
        spoint += (spoint - epoint).Normalize() * (zj / 304.8)
        epoint += (epoint - spoint).Normalize() * (zj / 304.8)

        Dim SStartPt = XYToPointDouble(spoint)
        Dim SEndPt = XYToPointDouble(epoint)
        listGJ = New List(Of PointDouble)
        listGJ.Add(SStartPt)
        listGJ.Add(SEndPt)

        ' The three edges must close a loop for GetPlane, and their winding decides which way the
        ' normal points.
        Dim cloop As New CurveLoop
        cloop.Append(Line.CreateBound(spoint, epoint))
        cloop.Append(Line.CreateBound(epoint, txyz))
        cloop.Append(Line.CreateBound(txyz, spoint))


        Dim normal = cloop.GetPlane().Normal
        Return normal
    End Function

    Private Sub ArrangementOnTheUpperAndLowerSide(partSolid As CivilPartSolidClass)
        Dim HSize As CivilWallExtendH = Nothing
        Dim edgeCross As CivilWallEdgeCrossClass = Nothing
        GetRFQUpperAndLowerPartCross(partSolid, HSize, edgeCross)
        Dim jzs As Boolean = PolegjzsClass.IsRFQInstance(Me.curEle.Name, partSolid.keyName, True)
        Dim cjOffset = GetMaxCJ(Me.curEle.Name, partSolid.keyName, partSolid.lx, jzs)
        Dim gjOffset = GetMaxGJ(partSolid.keyName, partSolid.lx, jzs)
        ' The limb inset is the cover plus half the longitudinal offset plus the hoop offset.
        RFQLimb.init(bhc + cjOffset / 2 + gjOffset)
        '' key, orderFidsInfo
        Dim CJCol As Collection = New Collection()
        Dim oneCenter As PointDouble = New PointDouble
        ' HSize.HSize is rounded to an Integer by CInt; CJCol and oneCenter receive the limb
        ' points and the section centre.
        RFQLimb.GetLimbObjOfRFQ_SX(curEle, partSolid.PartSolid, curEle.Name, partSolid.keyName, partSolid.lx, CInt(HSize.HSize), CJCol, oneCenter)

        '上下边的水平筋布置
        Dim cjDic As Dictionary(Of Integer, XYZ) = Nothing
        Dim centerXyz As XYZ = Nothing
        LayoutOfUpperAndLowerHorizontalRebar(partSolid.keyName, CJCol, HSize, edgeCross, oneCenter, cjDic, centerXyz)

        '上下边的箍筋的布置
        LayoutOfUpperAndLowerHoopRebar(partSolid, centerXyz, HSize, cjOffset, gjOffset)

    End Sub

    ''' <summary>
    ''' Builds one straight rebar per limb point in cjCol and fills cjDic with every point's world
    ''' position keyed by recindex. Returns the section centre in world space through centerXyz.
    ''' </summary>
    Private Sub LayoutOfUpperAndLowerHorizontalRebar(keyName As String, cjCol As Collection, HSize As CivilWallExtendH, edgeCross As CivilWallEdgeCrossClass, centerPt As PointDouble, ByRef cjDic As Dictionary(Of Integer, XYZ), ByRef centerXyz As XYZ)
        Dim locationCurve As Curve = CivilElem.mLocationCurve
        Dim locationPoint As LocationPoint = CivilElem.mLocationPoint
        Dim Nor As Autodesk.Revit.DB.XYZ = locationPoint.Point
        Dim TCanshu As Double = locationPoint.Rotation
        ' Local points keep the location point's X, take section X as Y and section Y as Z, and
        ' are then turned about the vertical axis through the location point.
        Dim m_Transform As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, TCanshu, Nor)
        Dim invtDir As Transform = Transform.CreateRotation(XYZ.BasisZ, TCanshu)
        ' cjDir is the wall's rotated horizontal run; gjDir is the location line turned a quarter
        ' turn in plan and serves as the fallback side direction.
        Dim cjDir = invtDir.OfPoint(XYZ.BasisX)
        Dim gjDir = Transform.CreateRotation(XYZ.BasisZ, Math.PI / 2).OfPoint(CType(locationCurve, Line).Direction)
        Dim right1 = RebarHookOrientation.Left
        Dim right2 = RebarHookOrientation.Left
        Dim rebarStyle = StirrupTieRebarEndConfigType.钢筋弯钩末端构造CivilDefenceWall
        Dim hostCenter As XYZ = (CivilElem.BoxMaxXyz + CivilElem.BoxMinXyz) / 2
        Dim localxyz = New XYZ(Nor.X, Unit.CovertToYC(centerPt.X), Unit.CovertToYC(centerPt.Y))
        centerXyz = m_Transform.OfPoint(localxyz)
        ' Full bar run before clipping: DKKD + ZCJL + YCJL.
        Dim shuip As Double = CivilElem.DKKD + CivilElem.ZCJL + CivilElem.YCJL
        cjDic = New Dictionary(Of Integer, XYZ)()
        For Each v As OrderFidsInfo In cjCol
            Dim cjPt = v.recPt
            localxyz = New XYZ(Nor.X, Unit.CovertToYC(cjPt.X), Unit.CovertToYC(cjPt.Y))
            localxyz = m_Transform.OfPoint(localxyz)
            ' The point is stored before the type check, so type 4 entries still appear in cjDic;
            ' a repeated recindex makes Dictionary.Add throw.
            cjDic.Add(v.recindex, localxyz)
            Dim type = v.IsJJ
            If type = 4 Then
                Continue For
            End If
            Dim rebarkey = keyName & RebarConstant.LIMB
            Dim jdInfo = v.Info
            Dim newInfo As ReinInfoAnalyClass = GetNewPoleBaseInfo(jdInfo, "lr")
            Dim lineStart = New XYZ(localxyz.X, localxyz.Y, localxyz.Z)
            Dim lineExpand = lineStart + cjDir * Unit.CovertToYC(shuip)
            ' Lifting the host centre to the bar's height keeps the projection onto the bar line
            ' horizontal.
            Dim hostLine = New XYZ(hostCenter.X, hostCenter.Y, localxyz.Z)
            Dim ll As Curve = Line.CreateBound(lineStart, lineExpand)
            Dim certDir As XYZ = Nothing
            Dim intec = ll.Project(hostLine)
            ' If the bar passes through the host centre there is no side to lean toward, so gjDir
            ' is used; otherwise certDir points from the centre out to the bar.
            If intec Is Nothing OrElse intec.XYZPoint.IsAlmostEqualTo(hostLine) Then
                certDir = gjDir
            Else
                certDir = (intec.XYZPoint - hostLine).Normalize()
            End If
            ' 609.6 is twice 304.8, so both ends move half a diameter toward the host centre; zj =
            ' 20 shifts them 10 mm.
            lineStart -= certDir * newInfo.zj / 609.6
            lineExpand -= certDir * newInfo.zj / 609.6
            '需要截取的一侧的杆件
            Dim pleftCols As List(Of NewElementBaseInfo) = Nothing
            Dim wleftCols As List(Of NewElementBaseInfo) = Nothing
            Dim prightCols As List(Of NewElementBaseInfo) = Nothing
            Dim wrightCols As List(Of NewElementBaseInfo) = Nothing
            If Not edgeCross Is Nothing Then
                pleftCols = edgeCross.leftPoleList
                wleftCols = edgeCross.leftWallList
                prightCols = edgeCross.rightPoleList
                wrightCols = edgeCross.rightWallList
            End If
            ' The left search runs from lineExpand back to lineStart, so its near point falls on
            ' the start side.
            Dim leftCrossInfo As CivilCrossClass = GetTheCurveEdgeIntersect(lineExpand, lineStart, pleftCols, wleftCols, CivilRelation.LeftConstruct_HSize, True)
            Dim rightCrossInfo As CivilCrossClass = GetTheCurveEdgeIntersect(lineStart, lineExpand, prightCols, wrightCols, CivilRelation.RightConstruct_HSize, False)
            If Not BoolEdgeCrossXyz(lineStart, lineExpand, leftCrossInfo, rightCrossInfo) Then
                Continue For
            End If
            Dim lend As RvtNodeExpressClass = Nothing
            Dim rend As RvtNodeExpressClass = Nothing
            If leftCrossInfo IsNot Nothing Then
                lineStart = leftCrossInfo.nearXyz
                ' Each end node is built with the direction pointing out of the bar at that end:
                ' -cjDir on the left, cjDir on the right.
                lend = CalcRFQHorizontalEndPartNode(lineStart, newInfo, -cjDir, certDir, leftCrossInfo.Len, bhc, True)
            End If
            If rightCrossInfo IsNot Nothing Then
                lineExpand = rightCrossInfo.nearXyz
                rend = CalcRFQHorizontalEndPartNode(lineExpand, newInfo, cjDir, certDir, rightCrossInfo.Len, bhc, False)
            End If
            Dim Opts = New List(Of XYZ)
            Opts.Add(lineStart)
            Opts.Add(lineExpand)
            Dim rv = Math.Round(ThreeDCalcClass.CalcDistance(lineStart, lineExpand))
            Dim listNum As String = CStr(rv)
            Dim mergeStyle As String = ""
            ' listNum enters as the rounded straight length; CalculateTheMergeNode combines it
            ' with the end nodes into the final points and merge style.
            CalculateTheMergeNode(newInfo, lend, rend, Opts, listNum, mergeStyle)
            ' The layer plane contains the bar and certDir; pos lies one unit along certDir from
            ' lineExpand.
            Dim pos = ThreeDCalcClass.GetExpendPt(lineExpand, certDir, 1)
            Dim layNormal = GetLayerNormal(New XYZ() {Opts(0), Opts(1), pos})
            ' lx is the grade and diameter concatenated as text.
            Dim lx = newInfo.lb & newInfo.zj
            Dim isadd = BoolIsAddHook(newInfo.lb, isAddHook)
            CalcNewRebar(lx, rebarkey, rebarkey, newInfo.zj, newInfo.lb, ClassName, ClassName, newInfo.djType, Opts, listNum, mergeStyle, newInfo.barType, 1, "", 0, layNormal, isadd, rebarStyle, rebarStyle, RebarStyle.Standard, right1, right2, True, Nothing, False)
        Next
    End Sub

End Class
