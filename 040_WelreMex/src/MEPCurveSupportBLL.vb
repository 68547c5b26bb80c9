' Places and edits one pipe-support family instance, with its pipe clamps, for a group of selected
' MEP curves in a Revit document. The constructor loads the stored SupportConfig and resolves the
' curves. It then builds a section box, which also sets the shared view frame _viewCoorTrans,
' computes LimitPoints at the cut point, and derives HBarCount from how the curves stack.
' UI-driven methods create, rotate, move and re-parameterise OriginFamilyInstance inside the
' shared transaction Ts. Type changes can edit the family's sweep profiles, save a renamed .rfa
' into the library folder, load it and delete the file. MultiLayout moves the first support along
' the first curve and copies it, calling SetViewCutPoint so LimitPoints follow each copy.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports RevitDevHelper
Imports ElevationLib
Imports RevitGeometryLib
Imports Newtonsoft.Json
Imports System.IO
Imports System.Windows.Interop
Imports WelreMex.SupportForm.UserControl2
Imports WelreMex.SupportForm.UserControl3
Imports WelreMex.SupportForm.UserControl5

Public Class MEPCurveSupportBLL
    Private doc As Document
    ''' <summary>
    ''' View in which the face-search methods unhide the element they found. GetSideNearestFaceDis
    ''' and GetArroundNearestFaceDis use it directly, so it must be set before they run.
    ''' </summary>
    Public PreView As View

    ''' <summary>
    ''' Filled once in the constructor from the picked references, in the same order. Index 0 is the
    ''' reference curve for direction, level and single-pipe sizes throughout the class.
    ''' </summary>
    Public ReadOnly ListMEPCurve As List(Of MEPCurve)
    ''' <summary>
    ''' Margin in feet added on each side in X and Y of the section box. It is read only while
    ''' GetViewBoundingBox runs in the constructor, so a later change does not alter ViewBox.
    ''' </summary>
    Public BoxAdd As Double = 1

    ''' <summary>
    ''' World point through which the cut plane passes. LimitPoints is derived from it, so changing
    ''' it through SetViewCutPoint keeps the two in step.
    ''' </summary>
    Public ViewCutPoint As XYZ
    ''' <summary>
    ''' Sideways offset toward a beam face, set by ChangeHeightAndLocation. MultiLayout subtracts
    ''' it, together with ViewCutPoint, when computing the move to the first layout position.
    ''' </summary>
    Private beamSideMove As New XYZ
    ''' <summary>
    ''' View-aligned frame set by GetViewBoundingBox: X across the curves, Y vertical, Z along the
    ''' run. Both horizontal axes are negated unless the curve is vertical. GetLimitPoint rewrites
    ''' its Origin to the cut point, and the width and hand moves project onto its axes.
    ''' </summary>
    Private _viewCoorTrans As Transform = Nothing
    ''' <summary>
    ''' Built once in the constructor. Its Transform origin is the centre of all curves' extents in
    ''' the box frame.
    ''' </summary>
    Public ReadOnly ViewBox As BoundingBoxXYZ = Nothing

    ''' <summary>
    ''' 最大最小点 LimitPoints.Item1最小点，LimitPoints.Item2中点，LimitPoints.Item3最大点
    ''' </summary>
    ''' <remarks></remarks>
    Public LimitPoints As (XYZ, XYZ, XYZ, List(Of (MEPCurve, Double)))
    ''' <summary>
    ''' Full bottom-sorted copy of the cut curves, taken before CountHorizontalBar prunes
    ''' LimitPoints.Item4. AdjustSpecialHeight reads it for the double-layer gantry.
    ''' </summary>
    Private _bottomList As List(Of (MEPCurve, Double))
    ''' <summary>
    ''' 横担数量
    ''' </summary>
    ''' <remarks></remarks>
    Public HBarCount As Integer = 1

    ''' <summary>
    ''' 本次布置所用的原始构件，其后生成的以此构件为合模板
    ''' </summary>
    ''' <remarks></remarks>
    Public OriginFamilyInstance As FamilyInstance
    ''' <summary>
    ''' 通过原始构建创建或修改后的类型
    ''' </summary>
    ''' <remarks></remarks>
    Public _currentFamilySymbol As FamilySymbol
    ''' <summary>
    ''' 管箍
    ''' </summary>
    ''' <remarks></remarks>
    Public _listPipeFittings As New List(Of FamilyInstance)

    ''' <summary>
    ''' Holds the caller's list object itself, assigned in the constructor rather than copied.
    ''' </summary>
    Public _listref As New List(Of Reference)

    ''' <summary>
    ''' MultiLayout defaults in millimetres. Start is 500 along the curve, and EndPosition 0 means
    ''' the whole curve length. Spacing is 4000, and SupportCount 5 is used only when laying out by
    ''' count.
    ''' </summary>
    Public MultiConfig As New MultiSupportConfig With {.IsAlongCurve = True, .StartPosition = 500, .EndPosition = 0, .SplitDistance = 4000, .SupportCount = 5}

    ''' <summary>
    ''' Defaults in millimetres, replaced by the stored config in GetConfigFromDs. SplitDistance
    ''' drives CountHorizontalBar, and VerticalDistance and HorizontalDistance bound the face
    ''' searches. IsUseRealHeight chooses RealHeight over PercentHeight of the beam height for side
    ''' pads.
    ''' </summary>
    Public SupportConfig As New SupportConfig With {
            .SplitDistance = 50,
            .IsUseRealHeight = True,
            .RealHeight = 150,
            .PercentHeight = 30,
            .VerticalDistance = 3000,
            .HorizontalDistance = 500
    }
    ''' <summary>
    ''' Family library folder, split by Revit version number. GetFamilySymbol loads missing types
    ''' from here, and ModifySymbol writes its temporary renamed .rfa files here.
    ''' </summary>
    Private _rfaRoot As String = IO.Path.Combine(App.RootPath, "RFA\" & RevitData.Revit.App.VersionNumber & "\支吊架族\")
    ''' <summary>
    ''' 在工具栏点击的事务
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Ts As Transaction
    '给予默认值，方便拼接新族族名
    Public ReadOnly DicTypeToPre As New Dictionary(Of String, String) From {
        {"垫板类型", "p"},
        {"竖杆类型", "v"},
        {"横担类型", "h"},
        {"纵向斜撑类型", "vd"},
        {"横向斜撑类型", "hd"},
        {"加固杆类型", "r"}
    }
    ''' <summary>
    ''' Suffix appended to a profile name to choose which sweeps the bar-type actions in
    ''' GetModifyAction retarget. The pad action uses all three suffixes directly.
    ''' </summary>
    Private ReadOnly _dicTypeToSuf As New Dictionary(Of String, String) From {
        {"竖杆类型", "竖直"},
        {"横担类型", "水平"},
        {"加固杆类型", "加固"}
    }

    ''' <summary>
    ''' Maps the UI section name to the token used in type and profile names. Both angle entries map
    ''' to one token.
    ''' </summary>
    Private ReadOnly _dicSweepType As New Dictionary(Of String, String) From {
        {"圆钢", "圆钢"},
        {"扁钢", "扁钢"},
        {"等边角钢", "角钢"},
        {"不等边角钢", "角钢"},
        {"槽钢", "槽钢"},
        {"工字钢", "工字钢"},
        {"C型槽钢", "C型钢"},
        {"方钢", "方钢"}
    }

    ''' <summary>
    ''' The order is required: GetViewBoundingBox creates _viewCoorTrans, GetLimitPoint needs that
    ''' frame, and CountHorizontalBar needs LimitPoints. targetReferences must be non-empty, and
    ''' each reference must resolve to an MEPCurve.
    ''' </summary>
    Public Sub New(doc As Document, targetReferences As List(Of Reference), Optional coorxyz As XYZ = Nothing)
        Me.doc = doc
        ' One transaction object reused by every editing method. Each method Starts and Commits
        ' it, so two such calls cannot overlap while it is open.
        Ts = New Transaction(doc)
        ' Starts and commits Ts itself, so it must run before any other use of Ts.
        GetConfigFromDs()

        _listref = targetReferences
        ListMEPCurve = targetReferences.Select(Function(re) CType(doc.GetElement(re), MEPCurve)).ToList

        Dim targetRef = targetReferences(0)
        Dim targetCurve = CType(doc.GetElement(targetRef), MEPCurve)

        ' Without an explicit point, the pick point is projected onto the first curve so that the
        ' cut plane passes through the curve itself.
        If coorxyz IsNot Nothing Then
            ViewCutPoint = coorxyz
        Else
            ViewCutPoint = CType(targetCurve.Location, LocationCurve).Curve.Project(targetRef.GlobalPoint).XYZPoint
        End If


        ViewBox = GetViewBoundingBox()
        ' Passing the shared _viewCoorTrans lets GetLimitPoint move its Origin to the cut point.
        ' Later width moves use that same frame.
        LimitPoints = GetLimitPoint(ViewCutPoint, _viewCoorTrans)
        CountHorizontalBar()
    End Sub

    ''' <summary>
    ''' 检查这些管道方向是否都相同
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckMEPCurve() As Boolean
        ' Compares each curve's start tangent with the first curve's. With one curve or none the
        ' result is True.
        Dim firstVec As XYZ = Nothing
        For Each mepc In ListMEPCurve
            Dim curve = CType(mepc.Location(), LocationCurve).Curve
            Dim tf = curve.ComputeDerivatives(0, True)
            Dim bas = tf.BasisX

            If firstVec Is Nothing Then
                firstVec = bas
                Continue For
            End If

            Dim angle = bas.AngleTo(firstVec)
            ' Angles within 5 degrees of parallel (0.0873 rad) or of antiparallel (3.0543 rad)
            ' pass. A pipe drawn the opposite way (angle π) therefore counts as the same
            ' direction, while one at 90 degrees returns False.
            If angle > 0.08726646259971647 AndAlso angle < 3.0543261909900763 Then
                Return False
            End If


        Next
        Return True
    End Function

    Public Function CheckMEPCurveSamePlane() As Boolean

    End Function


    ''' <summary>
    ''' Builds a section box whose local Z runs along the first curve's horizontal direction and
    ''' whose local Y is world up. The box is centred on all curves and sized from
    ''' GetAllElemsMinMaxPt.
    ''' </summary>
    Public Function GetViewBoundingBox() As BoundingBoxXYZ
        If ListMEPCurve IsNot Nothing AndAlso ListMEPCurve.Count > 0 Then
            Dim curve = CType(ListMEPCurve(0).Location, LocationCurve).Curve
            Dim dirz = XYZ.BasisZ


            Dim curveDir = curve.ComputeDerivatives(0, True).BasisX
            ' Dropping Z gives the horizontal run direction. For a vertical riser this is zero,
            ' hence the override below.
            Dim diry = New XYZ(curveDir.X, curveDir.Y, 0).Normalize
            ' A curve within 0.001 rad of vertical gets a plan-style frame. The box's local Z
            ' becomes world down and its local Y becomes world -Y.
            If curveDir.AngleTo(XYZ.BasisZ) < 0.001 OrElse Math.PI - curveDir.AngleTo(XYZ.BasisZ) < 0.001 Then
                dirz = -XYZ.BasisY
                diry = -XYZ.BasisZ
            End If
            ' dirz × diry gives a right-handed X axis. For a curve along world X: diry = (1,0,0),
            ' dirz = (0,0,1), and X = (0,1,0).
            Dim dirX = dirz.CrossProduct(diry)

            Dim transf = Transform.Identity
            transf.BasisX = dirX
            transf.BasisY = dirz
            transf.BasisZ = diry

            ' Extents come back in box-local coordinates, so their midpoint is mapped back to
            ' world coordinates before it becomes the origin.
            Dim allInfo = GetAllElemsMinMaxPt(transf)
            Dim center = transf.OfPoint(0.5 * (allInfo.Item1 + allInfo.Item2))

            transf.Origin = center
            _viewCoorTrans = Transform.Identity
            _viewCoorTrans.Origin = transf.Origin
            ' The view frame is the box frame turned half a turn about vertical (X and Z negated).
            ' In the riser case, where box Z is world down, the identity axes are kept.
            If Not transf.BasisZ.IsAlmostEqualTo(-XYZ.BasisZ) Then
                _viewCoorTrans.BasisX = -transf.BasisX
                _viewCoorTrans.BasisY = transf.BasisY
                _viewCoorTrans.BasisZ = -transf.BasisZ
            End If

            ' Each half-extent equals the full span of the curves, so the box is twice the curves'
            ' size, plus BoxAdd in X and Y. For example, a 2 ft span with BoxAdd 1 gives X from -3
            ' to 3.
            Dim minPt = New XYZ(-BoxAdd - (allInfo.Item2.X - allInfo.Item1.X), -BoxAdd - (allInfo.Item2.Y - allInfo.Item1.Y), -(allInfo.Item2.Z - allInfo.Item1.Z))
            Dim maxPt = New XYZ(BoxAdd + (allInfo.Item2.X - allInfo.Item1.X), BoxAdd + (allInfo.Item2.Y - allInfo.Item1.Y), (allInfo.Item2.Z - allInfo.Item1.Z))
            Dim bbox = New BoundingBoxXYZ()

            bbox.Transform = transf
            bbox.Min = minPt
            bbox.Max = maxPt

            Return bbox
        Else

        End If
    End Function

    ''' <summary>
    ''' Same construction as GetViewBoundingBox, with three differences. The riser test needs an
    ''' exact 0 or π angle, the riser frame uses +Y, and the view frame is always the negated one.
    ''' </summary>
    Public Function GetViewBoundingBox_bak() As BoundingBoxXYZ
        If ListMEPCurve IsNot Nothing AndAlso ListMEPCurve.Count > 0 Then
            Dim curve = CType(ListMEPCurve(0).Location, LocationCurve).Curve
            Dim dirz = XYZ.BasisZ

            Dim curveDir = curve.ComputeDerivatives(0, True).BasisX
            Dim diry = New XYZ(curveDir.X, curveDir.Y, 0).Normalize
            If curveDir.AngleTo(XYZ.BasisZ) = 0 OrElse curveDir.AngleTo(XYZ.BasisZ) = Math.PI Then
                dirz = XYZ.BasisY
                diry = -XYZ.BasisZ
            End If
            Dim dirX = dirz.CrossProduct(diry)

            Dim elemBox = ListMEPCurve(0).BoundingBox(Nothing)
            Dim transf = Transform.Identity
            transf.BasisX = dirX
            transf.BasisY = dirz
            transf.BasisZ = diry

            Dim allInfo = GetAllElemsMinMaxPt(transf)
            Dim center = transf.OfPoint(0.5 * (allInfo.Item1 + allInfo.Item2))

            transf.Origin = center
            _viewCoorTrans = Transform.Identity
            _viewCoorTrans.Origin = transf.Origin
            _viewCoorTrans.BasisX = -transf.BasisX
            _viewCoorTrans.BasisY = transf.BasisY
            _viewCoorTrans.BasisZ = -transf.BasisZ

            Dim minPt = New XYZ(-BoxAdd - (allInfo.Item2.X - allInfo.Item1.X), -BoxAdd - (allInfo.Item2.Y - allInfo.Item1.Y), -(allInfo.Item2.Z - allInfo.Item1.Z))
            Dim maxPt = New XYZ(BoxAdd + (allInfo.Item2.X - allInfo.Item1.X), BoxAdd + (allInfo.Item2.Y - allInfo.Item1.Y), (allInfo.Item2.Z - allInfo.Item1.Z))
            Dim bbox = New BoundingBoxXYZ()

            bbox.Transform = transf
            bbox.Min = minPt
            bbox.Max = maxPt

            Return bbox
        Else

        End If
    End Function

    ''' <summary>
    ''' 求包容所有元素的框
    ''' </summary>
    ''' <param name="transf"></param>
    ''' <remarks></remarks>
    Private Function GetAllElemsMinMaxPt(transf As Transform) As Tuple(Of XYZ, XYZ)
        ' Bounds start at the opposite extremes so the first curve sets all six. With no curves
        ' the MaxValue/MinValue pair is returned unchanged.
        Dim minX, minY, minZ As Double
        minX = Double.MaxValue
        minY = Double.MaxValue
        minZ = Double.MaxValue

        Dim maxX, maxY, maxZ As Double
        maxX = Double.MinValue
        maxY = Double.MinValue
        maxZ = Double.MinValue
        If ListMEPCurve IsNot Nothing AndAlso ListMEPCurve.Count > 0 Then

            For Each mepC In ListMEPCurve
                Dim curve = CType(mepC.Location, LocationCurve).Curve
                Dim elemWidth = GetMEPCurveWidth(mepC)
                Dim elemHeight = GetMEPCurveHeight(mepC)

                ' Ends are mapped into the box frame with the inverse transform. Width pads local
                ' X and height pads local Y on each side, while Z uses the bare ends because it
                ' runs along the pipe. For example, an end at local X 1 with width 0.5 spans 0.75
                ' to 1.25.
                Dim pt1 = transf.Inverse.OfPoint(curve.GetEndPoint(0))
                Dim pt2 = transf.Inverse.OfPoint(curve.GetEndPoint(1))

                minX = Math.Min(Math.Min(pt1.X - 0.5 * elemWidth, pt2.X - 0.5 * elemWidth), minX)
                minY = Math.Min(Math.Min(pt1.Y - 0.5 * elemHeight, pt2.Y - 0.5 * elemHeight), minY)
                minZ = Math.Min(Math.Min(pt1.Z, pt2.Z), minZ)

                maxX = Math.Max(Math.Max(pt1.X + 0.5 * elemWidth, pt2.X + 0.5 * elemWidth), maxX)
                maxY = Math.Max(Math.Max(pt1.Y + 0.5 * elemHeight, pt2.Y + 0.5 * elemHeight), maxY)
                maxZ = Math.Max(Math.Max(pt1.Z, pt2.Z), maxZ)
            Next

        End If

        Return New Tuple(Of XYZ, XYZ)(New XYZ(minX, minY, minZ), New XYZ(maxX, maxY, maxZ))
    End Function

    ''' <summary>
    ''' Cuts every curve with the plane through cutPoint normal to the run. It returns, in world
    ''' coordinates, the left, middle and right ends of the pipes' outline at the lowest bottom. It
    ''' also returns each curve with its bottom Z in ascending order.
    ''' </summary>
    Private Function GetLimitPoint(cutPoint As XYZ, viewCoordTrans As Transform) As (XYZ, XYZ, XYZ, List(Of (MEPCurve, Double)))

        ' This writes into the passed transform, which is the shared _viewCoorTrans, so view-local
        ' Z = 0 becomes the cut plane.
        viewCoordTrans.Origin = cutPoint
        Dim cutPoints = GetAllCutPoint(cutPoint, viewCoordTrans)

        Dim minX, minY, minZ As Double
        minX = Double.MaxValue
        minY = Double.MaxValue
        minZ = Double.MaxValue

        Dim maxX, maxY, maxZ As Double
        maxX = Double.MinValue
        maxY = Double.MinValue
        maxZ = Double.MinValue

        Dim bottomList As New List(Of (MEPCurve, Double))
        For Each p In cutPoints
            Dim elemHeight = GetMEPCurveHeight(p.Item1)
            Dim elemWidth = GetMEPCurveWidth(p.Item1)
            ' The bottom is the world centre Z minus half the outer height. For example, a centre
            ' at 10 ft with a 0.5 ft pipe gives 9.75.
            bottomList.Add((p.Item1, p.Item2.Z - 0.5 * elemHeight))

            Dim pt = viewCoordTrans.Inverse.OfPoint(p.Item2)
            ' Only the lowest bottom is tracked in Y, so all three returned points lie on one
            ' horizontal line under the lowest pipe.
            Dim halfY = pt.Y - 0.5 * elemHeight
            minX = Math.Min(pt.X - 0.5 * elemWidth, minX)
            maxX = Math.Max(pt.X + 0.5 * elemWidth, maxX)
            minY = Math.Min(halfY, minY)
        Next

        Dim minPt As New XYZ(minX, minY, 0)
        Dim maxPt = New XYZ(maxX, minY, 0)
        ' Item2 is the midpoint between the outermost pipe sides. It is the default insertion
        ' point for the support.
        Dim originPt = 0.5 * (minPt + maxPt)


        ' _bottomList gets its own full copy because CountHorizontalBar later removes entries from
        ' the returned list.
        Dim orderedList = bottomList.OrderBy(Function(i) i.Item2).ToList
        _bottomList = New List(Of (MEPCurve, Double))
        _bottomList.AddRange(orderedList)
        Return (viewCoordTrans.OfPoint(minPt), viewCoordTrans.OfPoint(originPt), viewCoordTrans.OfPoint(maxPt), orderedList)
    End Function

    ''' <summary>
    ''' 确定每个管道中心点的切点
    ''' </summary>
    ''' <param name="originPt"></param>
    ''' <param name="viewCoordTrans"></param>
    ''' <returns>Item1为管道，Item2为该管道在剖切面上的点</returns>
    ''' <remarks></remarks>
    Private Function GetAllCutPoint(originPt As XYZ, viewCoordTrans As Transform) As List(Of (MEPCurve, XYZ))
        ' The plane passes through originPt with its normal along view Z, the run direction.
        Dim newPlane = VesionHelper.CreateByNormalAndOriginEx(viewCoordTrans.BasisZ, originPt)

        Dim list As New List(Of (MEPCurve, XYZ))

        For Each tempMepCurve In ListMEPCurve
            Dim originCurve = CType(tempMepCurve.Location, LocationCurve).Curve

            Dim p1 = RevitDevHelper.GeometryHelper.GetProjectPoint(newPlane, originCurve.GetEndPoint(0))
            Dim p2 = RevitDevHelper.GeometryHelper.GetProjectPoint(newPlane, originCurve.GetEndPoint(1))

            ' When both projected ends coincide, the curve is normal to the plane and that
            ' projection is the cut point.
            If p1.IsAlmostEqualTo(p2) Then
                list.Add((tempMepCurve, p1))
                Continue For
            End If

            ' Otherwise the projected line is intersected with the unbound curve. A disjoint
            ' result drops the curve, so the list can be shorter than ListMEPCurve. Only the first
            ' intersection is used.
            Dim dir = (p2 - p1).Normalize
            Dim refC = originCurve.Clone
            refC.MakeUnbound()
            Dim refLine = Line.CreateUnbound(p1, dir)
            Dim retArray As New IntersectionResultArray
            Dim re = refLine.Intersect(refC, retArray)
            If re <> SetComparisonResult.Disjoint Then
                list.Add((tempMepCurve, retArray(0).XYZPoint))
            End If
        Next

        Return list
    End Function


    ''' <summary>
    ''' 根据类型名称创建支架实例
    ''' </summary>
    ''' <param name="elemTypeName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateSupportInstance(elemTypeName As String) As FamilyInstance
        ' With one bar any type name is accepted. With more bars, only names containing "1层" are
        ' created, which GetFamilySymbol rewrites to the current count. At exactly two bars the
        ' "CX-抗震双层龙门吊架" types are also created. Any other name returns Nothing.
        If HBarCount = 1 Then
            Dim elemType = GetFamilySymbol(elemTypeName)
            If elemType IsNot Nothing Then
                Return CreateSupportInstance(elemType)
            End If
        Else
            If elemTypeName.Contains("1层") Then
                Dim elemType = GetFamilySymbol(elemTypeName)
                If elemType IsNot Nothing Then
                    Return CreateSupportInstance(elemType)
                End If
            ElseIf HBarCount = 2 AndAlso elemTypeName.StartsWith("CX-抗震双层龙门吊架") Then
                Dim elemType = GetFamilySymbol(elemTypeName)
                If elemType IsNot Nothing Then
                    Return CreateSupportInstance(elemType)
                End If
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Deletes the existing clamps, then places the symbol on the first curve's reference level and
    ''' turns it to face the curve's plan direction. It opens no transaction, so the caller must
    ''' have one started.
    ''' </summary>
    Public Function CreateSupportInstance(elemType As FamilySymbol) As FamilyInstance
        DeletePipeFitting()
        _currentFamilySymbol = elemType
        Dim ori = CType(ListMEPCurve(0).Location, LocationCurve).Curve
        ' Tangent at normalized parameter 0.1, flattened to plan.
        Dim tf = ori.ComputeDerivatives(0.1, True)
        Dim sup = New XYZ(tf.BasisX.X, tf.BasisX.Y, 0).Normalize

        Dim supP As XYZ = LimitPoints.Item2
        ' Side-riser types sit at the cut point instead of under the pipes' middle.
        If elemType.Name.StartsWith("CX-侧壁立管支架") Then
            supP = ViewCutPoint
        End If

        Dim level = ListMEPCurve(0).ReferenceLevel

        ' Z is made relative to the level before placing on that level. For example, a point at 12
        ' ft on a level at 10 ft is placed at 2.
        supP = New XYZ(supP.X, supP.Y, supP.Z - level.Elevation)
        OriginFamilyInstance = doc.Create.NewFamilyInstance(supP, elemType, level, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
        RotateInstanceToLookDirection(OriginFamilyInstance, sup, supP)
        Return OriginFamilyInstance
    End Function

    ''' <summary>
    ''' 已经放置实例，修改其类型
    ''' </summary>
    ''' <param name="newSymbolName"></param>
    ''' <remarks></remarks>
    Public Sub ChangeFamilySymbol(newSymbolName As String, Optional isReCreate As Boolean = True)
        If isReCreate Then '第一次布置的时候，需要重新生成一个实例，使所有参数都能获取到，以便重新计算出正确的高宽等值
            doc.Delete(OriginFamilyInstance.Id)
            CreateSupportInstance(newSymbolName)
        Else
            ' Swaps only the type, keeping location and rotation. The name must resolve to a
            ' symbol.
            Dim newFamilySymbol = GetFamilySymbol(newSymbolName)
            OriginFamilyInstance.ChangeTypeId(newFamilySymbol.Id)
            _currentFamilySymbol = newFamilySymbol
        End If
    End Sub

    ''' <summary>
    ''' Measures along rayDirector to the nearest floor, structural framing or generic model. It
    ''' falls back to GetNearestLevelDis when nothing is hit or the hit is beyond VerticalDistance.
    ''' It returns distance, side direction, side distance and pad height; the last three are filled
    ''' only for a framing beam within 5 degrees of perpendicular to beamSideFaceDirection. A
    ''' duplicated 3D view is created and deleted, so a transaction must be open.
    ''' </summary>
    Public Function GetSupportToNearestFaceDis(rayOriginPt As XYZ, rayDirector As XYZ, Optional beamSideFaceDirection As XYZ = Nothing) As (Double, XYZ, Double, Double)
        Dim targetFilterList As New List(Of ElementFilter)
        targetFilterList.Add(New ElementClassFilter(GetType(Floor)))
        targetFilterList.Add(New LogicalAndFilter(New ElementClassFilter(GetType(FamilyInstance)), New LogicalOrFilter({New ElementCategoryFilter(BuiltInCategory.OST_StructuralFraming), New ElementCategoryFilter(BuiltInCategory.OST_GenericModel)})))
        Dim targetFilter As New LogicalOrFilter(targetFilterList)


        ' The first non-template 3D view found is the base. Without one, no search is made.
        Dim view = (New FilteredElementCollector(doc)).OfClass(GetType(View3D)).FirstOrDefault(Function(v) CType(v, View3D).IsTemplate = False)

        If view IsNot Nothing Then
            Dim tempView = CType(view, View)
            ' The copy has its section and crop boxes off and the three target categories shown,
            ' so the intersector also reaches elements hidden in the source view.
            Dim tempViewId = tempView.Duplicate(ViewDuplicateOption.Duplicate)
            Dim tempView3D = CType(doc.GetElement(tempViewId), View3D)

            Dim tempElements = (New FilteredElementCollector(doc)).WherePasses(targetFilter).ToElements
            Dim hiddenElems As New List(Of ElementId)
            tempView3D.IsSectionBoxActive = False
            tempView3D.CropBoxActive = False
            VesionHelper.SetCategoryHiddenEx(tempView3D, BuiltInCategory.OST_Floors, False)
            VesionHelper.SetCategoryHiddenEx(tempView3D, BuiltInCategory.OST_StructuralFraming, False)
            VesionHelper.SetCategoryHiddenEx(tempView3D, BuiltInCategory.OST_GenericModel, False)
            If tempElements IsNot Nothing AndAlso tempElements.Count > 0 Then

                For Each tempElem In tempElements
                    ' Elements hidden individually in the copy are unhidden too, and the document
                    ' is regenerated before the search.
                    If tempElem.IsHidden(tempView3D) Then
                        hiddenElems.Add(tempElem.Id)
                    End If
                Next
                If hiddenElems.Count > 0 Then
                    tempView3D.UnhideElements(hiddenElems)
                End If
                doc.Regenerate()
            End If

            '特殊处理侧面立管指定方向的情况
            If beamSideFaceDirection IsNot Nothing Then
                ' Side-riser case: no ray is cast. The first target whose box meets a region of
                ' ±HorizontalDistance in plan and ±VerticalDistance in height is taken.
                Dim clipBox As New BoundingBoxXYZ
                Dim maxpt = New XYZ(rayOriginPt.X + PublicBLL.ConvertMmToFeet(SupportConfig.HorizontalDistance), rayOriginPt.Y + PublicBLL.ConvertMmToFeet(SupportConfig.HorizontalDistance), rayOriginPt.Z + PublicBLL.ConvertMmToFeet(SupportConfig.VerticalDistance))
                Dim minpt = New XYZ(rayOriginPt.X - PublicBLL.ConvertMmToFeet(SupportConfig.HorizontalDistance), rayOriginPt.Y - PublicBLL.ConvertMmToFeet(SupportConfig.HorizontalDistance), rayOriginPt.Z - PublicBLL.ConvertMmToFeet(SupportConfig.VerticalDistance))
                clipBox.Max = maxpt
                clipBox.Min = minpt
                Dim tempBeam = GetElementByBox(doc, clipBox, tempElements.Select(Function(e) e.Id).ToList)
                If tempBeam.Count > 0 Then
                    Dim tempBeamElem = tempBeam(0)
                    Dim rayIntersector = New ReferenceIntersector(targetFilter, FindReferenceTarget.Face, tempView3D)
                    doc.Delete(tempViewId)
                    Dim finalDis As Double = 0
                    ' The distance is the element's bounding-box bottom minus the origin Z, using
                    ' the active view's box when one exists.
                    finalDis = If(tempBeamElem.BoundingBox(doc.ActiveView), tempBeamElem.BoundingBox(Nothing)).Min.Z - rayOriginPt.Z
                    ' beamTopZ is 20 mm above that bottom. It is the point projected onto the beam
                    ' side face.
                    Dim beamTopZ = rayOriginPt + (XYZ.BasisZ * (finalDis + PublicBLL.ConvertMmToFeet(20)))
                    Dim beamDis = finalDis

                    If tempBeamElem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                        '以指定方向放下第一个侧面立管垫板
                        If beamSideFaceDirection IsNot Nothing Then
                            Dim pd As Double = 0
                            Dim realHeight As Double = 0

                            Dim curve = CType(tempBeamElem.Location, LocationCurve).Curve
                            Dim dirVec = curve.ComputeDerivatives(0, True).BasisX
                            ' π/2 minus the angle is zero when the beam axis is perpendicular to
                            ' the requested direction.
                            Dim firstAngle = 1.5707963267948966 - dirVec.AngleTo(beamSideFaceDirection)
                            If Math.Abs(firstAngle) < 0.08726646259971647 Then  '端点的切线与目标方向接近垂直（偏差小于5度）  弧度
                                Dim allPlane = RevitDevHelper.GeometryHelper.GetFacesFromInstance(doc, tempBeamElem)
                                ' Picks the first face whose normal at UV (0,0) lies within 5
                                ' degrees of the requested direction.
                                Dim plane = allPlane.FirstOrDefault(Function(f) f.ComputeNormal(New UV()).AngleTo(beamSideFaceDirection) < 0.08726646259971647)
                                If plane IsNot Nothing Then
                                    ' pd is the distance from beamTopZ to that face. "侧面垫板距插入点" is
                                    ' added when the direction to the face matches the requested
                                    ' one within 0.01, and subtracted otherwise.
                                    pd = plane.Project(beamTopZ)?.Distance
                                    Dim toCenterDir = Line.CreateBound(beamTopZ, plane.Project(beamTopZ)?.XYZPoint).Direction
                                    Dim p = OriginFamilyInstance.LookupParameter("侧面垫板距插入点")
                                    If p IsNot Nothing Then
                                        If Math.Abs(beamSideFaceDirection.DistanceTo(toCenterDir)) < 0.01 Then
                                            pd += p.AsDouble()
                                        Else
                                            pd -= p.AsDouble()
                                        End If
                                    End If
                                    '更新beamSideFaceDirection
                                    beamSideFaceDirection = toCenterDir
                                End If

                                ' Pad height is either a fixed RealHeight or PercentHeight percent
                                ' of the beam start height. For example, 30 percent of 600 gives
                                ' 180 mm, converted to feet.
                                If SupportConfig.IsUseRealHeight Then
                                    realHeight = PublicBLL.ConvertMmToFeet(SupportConfig.RealHeight)
                                Else
                                    Dim curTotalH As Double = 0
                                    Dim curStartH As Double = 0
                                    MemoryProperDataClass.GetGriderHeight(doc, tempBeamElem, curStartH, curTotalH, Nothing)
                                    realHeight = PublicBLL.ConvertMmToFeet(curStartH * SupportConfig.PercentHeight / 100.0)
                                End If
                            End If

                            Return (beamDis, beamSideFaceDirection, pd, realHeight)
                        End If
                    End If
                    ' Non-framing hits, and beams at other angles, return only the distance.
                    Return (beamDis, Nothing, 0, 0)
                Else
                    ' With no candidate in the region, the copy is removed and the nearest level
                    ' distance is used.
                    doc.Delete(tempViewId)
                    Dim distance = GetNearestLevelDis(rayOriginPt, rayDirector)
                    Return (distance, Nothing, 0, 0)
                End If
            Else
                ' Normal case: the duplicate view is deleted right after FindNearest, before the
                ' result is read.
                Dim rayIntersector = New ReferenceIntersector(targetFilter, FindReferenceTarget.Face, tempView3D)
                Dim result As ReferenceWithContext
                result = rayIntersector.FindNearest(rayOriginPt, rayDirector)
                doc.Delete(tempViewId)
                If result IsNot Nothing Then
                    Dim nearestRef = result.GetReference()
                    Dim copyTargetPos = nearestRef.GlobalPoint
                    Dim elemDistance = result.Proximity
                    ' Hits farther than VerticalDistance are replaced by the level distance.
                    If elemDistance > PublicBLL.ConvertMmToFeet(SupportConfig.VerticalDistance) Then
                        Dim distance = GetNearestLevelDis(rayOriginPt, rayDirector)
                        Return (distance, Nothing, 0, 0)
                    End If
                    Dim targetNearestLocationElement = doc.GetElement(nearestRef)
                    If PreView IsNot Nothing Then
                        ' The element the support attaches to is made visible in the preview.
                        PreView.UnhideElements({targetNearestLocationElement.Id})
                    End If
                    If targetNearestLocationElement.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                        '以指定方向放下第一个侧面立管垫板
                        If beamSideFaceDirection IsNot Nothing Then
                            Dim pd As Double = 0
                            Dim realHeight As Double = 0

                            Dim curve = CType(targetNearestLocationElement.Location, LocationCurve).Curve
                            Dim dirVec = curve.ComputeDerivatives(0, True).BasisX
                            Dim firstAngle = 1.5707963267948966 - dirVec.AngleTo(beamSideFaceDirection)
                            If Math.Abs(firstAngle) < 0.08726646259971647 Then  '端点的切线与目标方向接近垂直（偏差小于5度）  弧度
                                Dim allPlane = RevitDevHelper.GeometryHelper.GetFacesFromInstance(doc, targetNearestLocationElement)
                                Dim plane = allPlane.FirstOrDefault(Function(f) f.ComputeNormal(New UV()).AngleTo(beamSideFaceDirection) < 0.08726646259971647)

                                If plane IsNot Nothing Then
                                    ' Here pd is measured from the ray hit point, and "侧面垫板距插入点"
                                    ' is always added.
                                    pd = plane.Project(copyTargetPos)?.Distance
                                    Dim p = OriginFamilyInstance.LookupParameter("侧面垫板距插入点")
                                    If p IsNot Nothing Then
                                        pd += p.AsDouble()
                                    End If
                                End If

                                If SupportConfig.IsUseRealHeight Then
                                    realHeight = PublicBLL.ConvertMmToFeet(SupportConfig.RealHeight)
                                Else
                                    Dim curTotalH As Double = 0
                                    Dim curStartH As Double = 0
                                    MemoryProperDataClass.GetGriderHeight(doc, targetNearestLocationElement, curStartH, curTotalH, Nothing)
                                    realHeight = PublicBLL.ConvertMmToFeet(curStartH * SupportConfig.PercentHeight / 100.0)
                                End If
                            End If
                            Return (elemDistance, beamSideFaceDirection, pd, realHeight)
                        End If
                    End If
                    Return (elemDistance, Nothing, 0, 0)
                Else
                    Dim distance = GetNearestLevelDis(rayOriginPt, rayDirector)
                    Return (distance, Nothing, 0, 0)
                End If
            End If
        Else

        End If

    End Function

    ''' <summary>
    ''' Returns the smallest vertical gap to a level in the ray's Z sense, or VerticalDistance in
    ''' feet when no level lies that way. Upward includes a level at the same height; downward
    ''' counts only levels strictly below. For example, an origin at 12 with levels 0, 10 and 15
    ''' gives 3 upward and 2 downward.
    ''' </summary>
    Public Function GetNearestLevelDis(rayOriginPt As XYZ, rayDirector As XYZ) As Double
        Dim levelCollector = (New FilteredElementCollector(doc)).OfClass(GetType(Level))
        If rayDirector.Z >= 0 Then
            Dim ls = levelCollector.Where(Function(e) CType(e, Level).Elevation - rayOriginPt.Z >= 0)
            If ls IsNot Nothing AndAlso ls.Count > 0 Then
                Dim finalDis = ls.Select(Function(e) CType(e, Level)).Min(Function(l) l.Elevation - rayOriginPt.Z)
                Return finalDis
            Else
                Return PublicBLL.ConvertMmToFeet(SupportConfig.VerticalDistance)
            End If
        Else
            Dim ls = levelCollector.Where(Function(e) CType(e, Level).Elevation - rayOriginPt.Z < 0)
            If ls IsNot Nothing AndAlso ls.Count > 0 Then
                Dim finalDis = ls.Select(Function(e) CType(e, Level)).Min(Function(l) rayOriginPt.Z - l.Elevation)
                Return finalDis
            Else
                Return PublicBLL.ConvertMmToFeet(SupportConfig.VerticalDistance)
            End If
        End If

    End Function

    ''' <summary>
    ''' Casts both ways along rayDirector against walls and structural columns, keeping the nearer
    ''' hit within HorizontalDistance. The returned direction is opposite to the ray that hit,
    ''' pointing from the face back toward the origin. With no hit it returns rayDirector, Nothing
    ''' and HorizontalDistance.
    ''' </summary>
    Private Function GetSideNearestFaceDis(rayOriginPt As XYZ, rayDirector As XYZ) As (XYZ, XYZ, Double)
        Dim targetFilterList As New List(Of ElementFilter)
        targetFilterList.Add(New ElementClassFilter(GetType(Wall)))
        targetFilterList.Add(New LogicalAndFilter(New ElementClassFilter(GetType(FamilyInstance)), New ElementCategoryFilter(BuiltInCategory.OST_StructuralColumns)))
        Dim targetFilter As New LogicalOrFilter(targetFilterList)

        Dim view = (New FilteredElementCollector(doc)).OfClass(GetType(View3D)).FirstOrDefault(Function(v) CType(v, View3D).IsTemplate = False)

        Dim minDistance = PublicBLL.ConvertMmToFeet(SupportConfig.HorizontalDistance)
        Dim minDir = rayDirector
        Dim minPoint As XYZ = Nothing
        Dim minElem As Element = Nothing
        Dim minElemWasHidden As Boolean = False
        If view IsNot Nothing Then
            Dim rayIntersector = New ReferenceIntersector(targetFilter, FindReferenceTarget.Face, CType(view, View3D))

            '以此为原点的向量
            Dim nearestBeamRef = rayIntersector.FindNearest(rayOriginPt, rayDirector)

            '与此向量相反的最近一点
            Dim reverseNearestBeamRef = rayIntersector.FindNearest(rayOriginPt, -rayDirector)

            If nearestBeamRef IsNot Nothing Then
                Dim proximity = nearestBeamRef.Proximity
                ' <= lets a reverse hit win a tie, because it is tested second.
                If proximity <= minDistance Then
                    minDistance = proximity
                    minDir = -rayDirector
                    Dim reference = nearestBeamRef.GetReference
                    minPoint = reference.GlobalPoint
                    minElem = doc.GetElement(reference)
                    ' Whether the element was hidden in PreView is recorded, so that it can be
                    ' hidden again if the reverse hit replaces it.
                    minElemWasHidden = minElem.IsHidden(PreView)
                    PreView.UnhideElements({minElem.Id})
                End If
            End If
            If reverseNearestBeamRef IsNot Nothing Then
                Dim proximity = reverseNearestBeamRef.Proximity
                If proximity <= minDistance Then
                    minDistance = proximity
                    minDir = rayDirector
                    Dim reference = reverseNearestBeamRef.GetReference
                    minPoint = reference.GlobalPoint
                    If minElem IsNot Nothing AndAlso minElemWasHidden Then
                        PreView.HideElements({minElem.Id})
                    End If
                    minElem = doc.GetElement(reference)
                    PreView.UnhideElements({minElem.Id})
                End If
            End If
            Return (minDir, minPoint, minDistance)
        Else
            Return (minDir, Nothing, minDistance)
        End If

    End Function

    ''' <summary>
    ''' 获取该获取点周边一定范围内的最近的墙或柱表面
    ''' </summary>
    ''' <param name="CenterPt">中心点</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetArroundNearestFaceDis(CenterPt As XYZ) As (XYZ, Double)
        Dim targetFilterList As New List(Of ElementFilter)
        targetFilterList.Add(New ElementClassFilter(GetType(Wall)))
        targetFilterList.Add(New LogicalAndFilter(New ElementClassFilter(GetType(FamilyInstance)), New ElementCategoryFilter(BuiltInCategory.OST_StructuralColumns)))
        Dim targetFilter As New LogicalOrFilter(targetFilterList)

        Dim view = (New FilteredElementCollector(doc)).OfClass(GetType(View3D)).FirstOrDefault(Function(v) CType(v, View3D).IsTemplate = False)

        Dim minDistance = PublicBLL.ConvertMmToFeet(SupportConfig.HorizontalDistance)
        Dim minPoint As XYZ = Nothing  '最近点
        Dim minElem As Element = Nothing
        ' Four points at ±HorizontalDistance give two half-circle arcs that close a circle.
        ' Extruded 1 ft upward from the centre height, the circle forms the solid used to find
        ' nearby walls and columns.
        Dim p1 = CenterPt + New XYZ(-minDistance, 0, 0)
        Dim p2 = CenterPt + New XYZ(minDistance, 0, 0)
        Dim p3 = CenterPt + New XYZ(0, minDistance, 0)
        Dim p4 = CenterPt + New XYZ(0, -minDistance, 0)

        Dim tempArc1 = Arc.Create(p1, p2, p3)
        Dim tempArc2 = Arc.Create(p2, p1, p4)
        Dim tempCurveLoop As CurveLoop = New CurveLoop
        tempCurveLoop.Append(tempArc1)
        tempCurveLoop.Append(tempArc2)
        Dim tempTrueList As List(Of CurveLoop) = New List(Of CurveLoop) From {
            tempCurveLoop
        }

        Dim solid = GeometryCreationUtilities.CreateExtrusionGeometry(tempTrueList, XYZ.BasisZ, 1)
        Dim z0Filter = New ElementIntersectsSolidFilter(solid)
        Dim tmepCol = (New FilteredElementCollector(doc)).WherePasses(targetFilter).WherePasses(z0Filter)
        If tmepCol IsNot Nothing AndAlso tmepCol.Count > 0 Then
            For Each tempElem In tmepCol
                Dim pliers = RevitDevHelper.GeometryHelper.GetFacesFromInstance(doc, tempElem)
                For Each face In pliers
                    ' Every face of each candidate is projected from the centre. A closer
                    ' projection within the shrinking radius replaces the current best, and faces
                    ' the point does not project onto are skipped.
                    Dim pop = face.Project(CenterPt)
                    If pop IsNot Nothing AndAlso pop.Distance <= minDistance Then
                        minDistance = pop.Distance
                        minPoint = pop.XYZPoint
                        minElem = tempElem
                    End If
                Next
            Next
        End If

        If minElem IsNot Nothing Then
            PreView.UnhideElements({minElem.Id})
        End If
        ' With no face found, the point is Nothing and the distance stays HorizontalDistance.
        ' ChangeWidthB checks Item1 for this case.
        Return (minPoint, minDistance)
    End Function


    ''' <summary>
    ''' 支、吊架 计算可以拆分出横担几段 计算 HBarCount
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CountHorizontalBar()
        ' Walks the bottom-sorted curves upward. A curve whose bottom is less than SplitDistance
        ' above the previous kept curve's top is removed; otherwise it adds a bar. For example,
        ' with a split of 0.164 ft and a first pipe 0.3 tall at 0, bottoms 0.1 and 1.0 give two
        ' bars. Item4 must not be empty.
        HBarCount = 1
        Dim VSplitDis = PublicBLL.ConvertMmToFeet(SupportConfig.SplitDistance)
        Dim lastBottom = LimitPoints.Item2.Z + GetMEPCurveHeight(LimitPoints.Item4(0).Item1)
        Dim index As Integer = 1
        While (index <= LimitPoints.Item4.Count - 1)

            Dim cur = LimitPoints.Item4(index)
            If cur.Item2 - lastBottom < VSplitDis Then '横担的间距小于设置的拆分间距
                ' Removing instead of advancing leaves index on the next entry. The list is shared
                ' with LimitPoints, so later readers see only the kept curves.
                LimitPoints.Item4.Remove(cur)
                Continue While
            Else
                index += 1
                lastBottom = cur.Item2 + GetMEPCurveHeight(cur.Item1)
                HBarCount += 1
            End If
        End While
    End Sub

    ''' <summary>
    ''' Writes "h2".."hN" as the vertical gaps between consecutive kept bars. When the instance sits
    ''' above the lowest bottom, the list is taken top-down. For example, kept bottoms at 0 and 1.2
    ''' ft give h2 = 1.2, less "竖杆宽b" for the double-layer gantry. Ts must be closed on entry.
    ''' </summary>
    Public Sub InitHorizontalBarHeight()
        '依次设置多个横担时，通过偏移实现，才能使某个管道下的横担顺序排列，而不是让第一个横担高度过高。
        If HBarCount > 1 Then
            Dim posPt = CType(OriginFamilyInstance.Location, LocationPoint).Point
            Dim firstPos = LimitPoints.Item4
            Dim isAsc = True
            If posPt.Z > LimitPoints.Item2.Z Then
                isAsc = False
                firstPos = LimitPoints.Item4.OrderByDescending(Function(b) b.Item2).ToList
            End If

            Ts.Start("set h")
            Dim index = 2
            While index <= HBarCount
                Dim p = OriginFamilyInstance.LookupParameter("h" & index.ToString)

                If p IsNot Nothing Then
                    Dim distance = Math.Abs(firstPos(index - 1).Item2 - firstPos(index - 2).Item2)

                    If OriginFamilyInstance.Name.StartsWith("CX-抗震双层龙门吊架") Then
                        Dim b = OriginFamilyInstance.LookupParameter("竖杆宽b")
                        If b IsNot Nothing Then
                            distance -= b.AsDouble()
                        End If
                    End If
                    p.Set(distance)
                End If

                index += 1
            End While

            Ts.Commit()
        End If

    End Sub

    ''' <summary>
    ''' For round connectors the height is "外径" when present, else Diameter; other shapes use
    ''' Height. Any exception falls back to Diameter.
    ''' </summary>
    Public Function GetMEPCurveHeight(mepCurve As MEPCurve) As Double
        Try
            '管的高度为外径
            Dim connector = CType(mepCurve.ConnectorManager.Connectors(0), Connector)
            If connector.Shape = ConnectorProfileType.Round Then
                Dim p = CType(mepCurve, Element).LookupParameter("外径")
                If p IsNot Nothing Then
                    Return p.AsDouble()
                Else
                    Return mepCurve.Diameter
                End If
            Else
                Return mepCurve.Height
            End If
        Catch ex As Exception
            Return mepCurve.Diameter
        End Try
    End Function

    ''' <summary>
    ''' Same choice as GetMEPCurveHeight, but the exception fallback is Width.
    ''' </summary>
    Public Function GetMEPCurveWidth(mepCurve As MEPCurve) As Double
        Try
            '管的宽度为外径
            Dim connector = CType(mepCurve.ConnectorManager.Connectors(0), Connector)
            If connector.Shape = ConnectorProfileType.Round Then
                Dim p = CType(mepCurve, Element).LookupParameter("外径")
                If p IsNot Nothing Then
                    Return p.AsDouble()
                Else
                    Return mepCurve.Diameter
                End If
            Else
                Return mepCurve.Width
            End If
        Catch ex As Exception
            Return mepCurve.Width
        End Try
    End Function

    ''' <summary>
    ''' The instance must have "h1".
    ''' </summary>
    Public Function GetDistanceOfLoctionToSupport(instance As FamilyInstance) As Double
        Dim p = instance.LookupParameter("h1")
        Return p.AsDouble()
    End Function

    ''' <summary>
    ''' Rotates by the angle between facing and lookDir about an axis along their cross product
    ''' through locationPt, which turns facing onto lookDir. Antiparallel vectors give a zero cross
    ''' product, so a vertical axis is used. Angles up to 0.01 rad are left alone.
    ''' </summary>
    Public Sub RotateInstanceToLookDirection(ins As FamilyInstance, lookDir As XYZ, locationPt As XYZ)
        Dim insDir = ins.FacingOrientation
        Dim angle = ins.FacingOrientation.AngleTo(lookDir)
        If angle > 0.01 Then
            Dim cro = ins.FacingOrientation.CrossProduct(lookDir)
            Dim line As Line = Line.CreateUnbound(locationPt, XYZ.BasisZ)
            If Not cro.IsAlmostEqualTo(XYZ.Zero) Then
                line = Line.CreateUnbound(locationPt, cro)
            End If
            ElementTransformUtils.RotateElement(doc, ins.Id, line, angle)
        End If
    End Sub

    ''' <summary>
    ''' 直接修改实例参数
    ''' </summary>
    ''' <param name="paramName"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub ChangeRvtParameter(paramName As String, value As Object)
        ' Missing and read-only parameters are skipped without error. value must suit a Set
        ' overload for the parameter's storage type.
        Dim p = OriginFamilyInstance.LookupParameter(paramName)
        If p IsNot Nothing AndAlso p.IsReadOnly = False Then
            p.Set(value)
        End If
    End Sub

    Public Function GetRvtParameter(paramName As String) As Parameter
        Dim p = OriginFamilyInstance.LookupParameter(paramName)
        Return p
    End Function

    ''' <summary>
    ''' Sets the value on every tracked clamp that has the parameter. It opens no transaction.
    ''' </summary>
    Public Sub ChangeFittingParameter(paramName As String, value As Double)
        If _listPipeFittings IsNot Nothing AndAlso _listPipeFittings.Count > 0 Then
            For Each fin In _listPipeFittings
                Dim p = fin.LookupParameter(paramName)
                If p IsNot Nothing Then
                    p.Set(value)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' For type rows, builds one (prefix, old part, new token, action) entry for ModifySymbol,
    ''' which finds or builds the renamed type. The pad-direction row writes 1 for "顶面" and 0
    ''' otherwise. The final commit checks status because the save step inside ModifySymbol commits
    ''' and restarts Ts.
    ''' </summary>
    Public Sub ChangeByRoute(paramName As String, rvtParam As String, defaultValue As String, value As String)
        Ts.Start("change route")
        Dim listParam As New List(Of (String, String, String, Action(Of Document, String, String)))
        Dim action = GetModifyAction(paramName)
        Select Case paramName
            Case "垫板类型"
                Dim pre = DicTypeToPre("垫板类型")
                Dim newValue = _currentFamilySymbol.Name.Replace(pre & defaultValue, pre & value)
                listParam.Add((pre, defaultValue, value, action))
                ModifySymbol(listParam)
            Case "垫板方向"
                If value.Equals("顶面") Then
                    ChangeRvtParameter(rvtParam, 1)
                Else
                    ChangeRvtParameter(rvtParam, 0)
                End If
            Case "竖杆类型"
                Dim pre = DicTypeToPre("竖杆类型")
                ' A section name missing from _dicSweepType throws KeyNotFoundException.
                value = _dicSweepType(value)
                listParam.Add((pre, defaultValue, value, action))
                ModifySymbol(listParam)
            Case "横担类型"
                Dim pre = DicTypeToPre("横担类型")
                value = _dicSweepType(value)
                listParam.Add((pre, defaultValue, value, action))
                ModifySymbol(listParam)
            Case "加固杆类型"
                Dim pre = DicTypeToPre("加固杆类型")
                value = _dicSweepType(value)
                listParam.Add((pre, defaultValue, value, action))
                ModifySymbol(listParam)
        End Select
        If Ts.GetStatus() = TransactionStatus.Started Then
            Ts.Commit()
        End If
    End Sub

    ''' <summary>
    ''' 设置斜撑的显隐性
    ''' </summary>
    ''' <param name="value">无、前、后、左、右、双侧</param>
    ''' <remarks></remarks>
    Public Sub ChangeDiagonal(value As String)
        ' Front and back use "显隐性" and "显隐性4"; left and right use "显隐性2" and "显隐性3". Each choice
        ' sets only its own pair, so the other pair keeps its state. Unknown values change nothing
        ' but still commit.
        Ts.Start("change diagonal")
        Dim ps = OriginFamilyInstance.LookupParameter("显隐性")
        Dim ps2 = OriginFamilyInstance.LookupParameter("显隐性2")
        Dim ps3 = OriginFamilyInstance.LookupParameter("显隐性3")
        Dim ps4 = OriginFamilyInstance.LookupParameter("显隐性4")
        Select Case value
            Case "无"
                If Not ps Is Nothing Then ps.Set(0)
                If Not ps4 Is Nothing Then ps4.Set(0)
            Case "前"
                If Not ps Is Nothing Then ps.Set(1)
                If Not ps4 Is Nothing Then ps4.Set(0)
            Case "后"
                If Not ps Is Nothing Then ps.Set(0)
                If Not ps4 Is Nothing Then ps4.Set(1)
            Case "左"
                If Not ps2 Is Nothing Then ps2.Set(0)
                If Not ps3 Is Nothing Then ps3.Set(1)
            Case "右"
                If Not ps2 Is Nothing Then ps2.Set(1)
                If Not ps3 Is Nothing Then ps3.Set(0)
            Case "双侧"
                If Not ps2 Is Nothing Then ps2.Set(1)
                If Not ps3 Is Nothing Then ps3.Set(1)
        End Select
        Ts.Commit()
    End Sub

    ''' <summary>
    ''' b1 b2是左右任意可变，中间是龙门支架间隔，根据实际尺寸的设置值，计算出横担的总长并赋值
    ''' </summary>
    ''' <param name="b1">距离左连接的宽度</param>
    ''' <param name="b2">距离右链接的宽度</param>
    ''' <remarks></remarks>
    Public Sub ChangeWidthB(paramName As String, rvtName As String, b1 As Double, b2 As Double)
        Ts.Start("change widthB")
        ' interval is the span across the outermost pipe sides. The total is b1 + interval + b2,
        ' for example 0.3 + 2 + 0.5 = 2.8 ft.
        Dim interval = LimitPoints.Item3.DistanceTo(LimitPoints.Item1)
        Dim totalWidth = b1 + interval + b2
        ChangeRvtParameter(rvtName, totalWidth)

        Dim po = CType(OriginFamilyInstance.Location, LocationPoint).Point
        Dim freePo = New XYZ(po.X, po.Y, LimitPoints.Item2.Z)
        '将instance中螺栓中心移动到中线上
        Dim moveVec_Width As XYZ = (0.5 * totalWidth - (b1 + 0.5 * interval)) * _viewCoorTrans.BasisX.Normalize
        Dim v = LimitPoints.Item2 - freePo
        ' The view-X component of the offset from the instance to Item2, which brings the instance
        ' over the pipes' middle.
        Dim moveVec_Height As XYZ = v.DotProduct(_viewCoorTrans.BasisX.Normalize) * _viewCoorTrans.BasisX.Normalize
        ElementTransformUtils.MoveElement(doc, OriginFamilyInstance.Id, moveVec_Width + moveVec_Height)
        Ts.Commit()
    End Sub

    ''' <summary>
    ''' 双侧，某一侧带方向带距离
    ''' </summary>
    ''' <param name="rvtName"></param>
    ''' <param name="b1"></param>
    ''' <param name="b2"></param>
    ''' <param name="diretion"></param>
    ''' <remarks></remarks>
    Public Sub ChangeWidthB(rvtName As String, ByRef b1 As Double, ByRef b2 As Double, ByRef diretion As String)
        Ts.Start("change widthB")
        Dim po = CType(OriginFamilyInstance.Location, LocationPoint).Point
        Dim freePo = New XYZ(po.X, po.Y, LimitPoints.Item2.Z)
        ' The instance position is projected onto the line through Item2 along view X. Landing on
        ' Item2 itself is the one-sided case.
        Dim line As Line = Line.CreateUnbound(LimitPoints.Item2, _viewCoorTrans.BasisX)
        Dim pon = line.Project(po).XYZPoint

        Dim interval = LimitPoints.Item3.DistanceTo(LimitPoints.Item1)
        If pon.IsAlmostEqualTo(LimitPoints.Item2) Then
            '单侧
            Dim dirAndPo = GetSideNearestFaceDis(freePo, OriginFamilyInstance.HandOrientation)
            If dirAndPo.Item2 IsNot Nothing Then
                If dirAndPo.Item1.Normalize().IsAlmostEqualTo(_viewCoorTrans.BasisX) Then
                    diretion = "左"
                Else
                    diretion = "右"
                End If
            End If
            ' If the hand direction does not match, the instance is turned half a turn about
            ' vertical. With no hit the returned direction is the hand direction itself, so no
            ' turn happens.
            If Not OriginFamilyInstance.HandOrientation.IsAlmostEqualTo(dirAndPo.Item1) Then
                Dim line2 = Line.CreateUnbound(freePo, XYZ.BasisZ)
                ElementTransformUtils.RotateElement(doc, OriginFamilyInstance.Id, line2, Math.PI)
            End If
            '更新b1
            If dirAndPo.Item2 IsNot Nothing Then
                ' b1 becomes the face distance minus half the interval.
                b1 = dirAndPo.Item3 - 0.5 * interval
            End If
        End If

        ' "固件厚t", when present, is taken off the total length.
        Dim p = OriginFamilyInstance.LookupParameter("固件厚t")
        Dim totalWidth = b1 + interval + b2
        If p IsNot Nothing Then
            totalWidth -= p.AsDouble
        End If
        ChangeRvtParameter(rvtName, totalWidth)

        ' The new location is measured from Item2, keeping the instance Z, back along the hand
        ' direction by b1 plus half the interval.
        Dim moveDir = -OriginFamilyInstance.HandOrientation * (b1 + 0.5 * interval) + New XYZ(LimitPoints.Item2.X, LimitPoints.Item2.Y, po.Z) '移动到最小点
        CType(OriginFamilyInstance.Location, LocationPoint).Point = moveDir
        Ts.Commit()

    End Sub

    ''' <summary>
    ''' 改变b1宽度，用于筛选附近的最近面计算并更新rvt中的某个值
    ''' </summary>
    ''' <param name="rvtName"></param>
    ''' <param name="b1"></param>
    ''' <param name="rotateAngle"></param>
    ''' <remarks></remarks>
    Public Sub ChangeWidthB(rvtName As String, ByRef b1 As Double, ByRef rotateAngle As String)
        Ts.Start("change widthB")


        Dim angle As Double = 0
        '拿到族中的长度
        Dim outuSize = OriginFamilyInstance.LookupParameter("管径")
        ' Requires "管径", "管径偏移量", "管箍厚度" and "固件厚t". The pipe size is the first curve's height
        ' minus twice the offset. When that is at most 0.01 ft, the full height is used and the
        ' offset is cleared.
        Dim outSider = OriginFamilyInstance.LookupParameter("管径偏移量")
        Dim outSpc = outSider.AsDouble()
        Dim outWidth = OriginFamilyInstance.LookupParameter("管箍厚度")
        Dim widthSum = GetMEPCurveHeight(ListMEPCurve(0))
        Dim widthCalc = widthSum - 2 * outSider.AsDouble()

        If widthCalc <= 0.01 Then
            widthCalc = widthSum
            outSpc = 0
            outSider.Set(0)
        End If

        Dim guJJh = OriginFamilyInstance.LookupParameter("固件厚t")

        ' The nearby face search runs only when the size differs from the current "管径". angle then
        ' receives the face distance. rotateAngle is measured clockwise in plan from -X: a face
        ' toward +Y gives "90", and one toward -Y gives "270".
        If widthCalc <> outuSize.AsDouble() Then
            outuSize.Set(widthCalc)
            Dim hs = GetArroundNearestFaceDis(ViewCutPoint)
            If hs.Item1 IsNot Nothing Then
                angle = hs.Item2
                Dim v = hs.Item1 - ViewCutPoint
                Dim gongji As Double = v.AngleTo(-XYZ.BasisX)
                Dim cri = v.CrossProduct(-XYZ.BasisX)

                If cri.Z >= 0 Then
                    rotateAngle = (gongji * 180 / Math.PI).ToString("0")
                Else
                    rotateAngle = ((Math.PI * 2 - gongji) * 180 / Math.PI).ToString("0")
                End If

            End If
        End If
        ' appendSum is the reach from the pipe centre: half the size, plus offset, clamp thickness
        ' and fixing thickness. The parameter gets the rest. For example, a face at 1.0 with
        ' appendSum 0.4 gives 0.6, and b1 becomes 1.0.
        Dim appendSum = 0.5 * widthCalc + outSpc + outWidth.AsDouble() + guJJh.AsDouble()
        Dim deV = outSider.AsDouble()
        Dim paramValue = angle - appendSum
        ' Below 0.1, including when no face was found and angle is 0, the caller's b1 is used if
        ' it leaves at least 0.1. Otherwise the parameter is 0.1 and b1 becomes 0.1 + appendSum.
        If paramValue < 0.1 Then
            If angle = b1 Then
                paramValue = 0.1
                b1 = paramValue + appendSum
            Else
                If b1 - appendSum < 0.1 Then
                    paramValue = 0.1
                    b1 = paramValue + appendSum
                Else
                    paramValue = b1 - appendSum
                End If
            End If

        Else
            b1 = paramValue + appendSum
        End If
        ChangeRvtParameter(rvtName, paramValue)
        Ts.Commit()

    End Sub

    ''' <summary>
    ''' 改变宽度A
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ChangeWidthA(enumStr As String) As Double
        Ts.Start("change widthA")
        Dim jgg1 = OriginFamilyInstance.LookupParameter("加固杆1")
        Dim jgg2 = OriginFamilyInstance.LookupParameter("加固杆2")
        Dim jgg3 = OriginFamilyInstance.LookupParameter("加固杆3")
        ' The first flag is flipped and the document regenerated before "b" and the heights are
        ' read. All flags are set again below.
        If jgg1.AsInteger = 0 Then
            jgg1.Set(1)
        Else
            jgg1.Set(0)
        End If
        doc.Regenerate()
        Dim width = OriginFamilyInstance.LookupParameter("b").AsDouble
        Dim hei = OriginFamilyInstance.LookupParameter("加固杆高h").AsDouble
        Dim vhei = OriginFamilyInstance.LookupParameter("竖杆高h").AsDouble
        ' Three reinforcing bars with four equal gaps across "b"; "CX-龙门支架" types also subtract
        ' two rod heights. For example, b = 2.0 and h = 0.2 give (2.0 − 0.6)/4 = 0.35.
        Dim l1 = (width - 3.0 * hei) / 4.0
        If OriginFamilyInstance.Name.StartsWith("CX-龙门支架") Then
            l1 = (width - hei * 3 - 2 * vhei) / 4.0
        End If

        ' "1" to "3" turn on that many bars and set a1..aN to l1. Any other value turns all of
        ' them off. l1 is returned either way.
        If enumStr = "1" Then
            ChangeRvtParameter("a1", l1)
            jgg1.Set(1)
            jgg2.Set(0)
            jgg3.Set(0)
        ElseIf enumStr = "2" Then
            ChangeRvtParameter("a1", l1)
            ChangeRvtParameter("a2", l1)
            jgg1.Set(1)
            jgg2.Set(1)
            jgg3.Set(0)
        ElseIf enumStr = "3" Then
            ChangeRvtParameter("a1", l1)
            ChangeRvtParameter("a2", l1)
            ChangeRvtParameter("a3", l1)
            jgg1.Set(1)
            jgg2.Set(1)
            jgg3.Set(1)
        Else
            jgg1.Set(0)
            jgg2.Set(0)
            jgg3.Set(0)
        End If

        Ts.Commit()
        Return l1
    End Function

    ''' <summary>
    ''' 改变实例顶底高度 移动实例的位置  不改变方向
    ''' </summary>
    ''' <param name="direction">方向：下 左下 右下</param>
    ''' <param name="paramName">类型</param>
    ''' <remarks></remarks>
    Public Function ChangeHeightAndLocation(paramName As String, value As String, direction As String, Optional needMoveToSide As Boolean = False) As Double
        Ts.Start("change location")

        Dim po = CType(OriginFamilyInstance.Location, LocationPoint).Point
        Dim ep As Double = 0
        Dim provotThick As Double = 0
        Dim provot = OriginFamilyInstance.LookupParameter("固件厚t")
        If provot IsNot Nothing Then
            provotThick = provot.AsDouble
        End If
        '将instance的插入点移动到最小包围盒的最低点
        Dim moveVec_Height_temp = New XYZ(0, 0, LimitPoints.Item2.Z - po.Z)
        ' First move: vertically to the lowest bottom, and along the run onto the cut plane
        ' through Item2. The position across the pipes is kept.
        Dim line As Line = Line.CreateUnbound(LimitPoints.Item2, _viewCoorTrans.BasisZ)
        Dim po_Project = line.Project(po).XYZPoint
        Dim limit_Project = line.Project(LimitPoints.Item2).XYZPoint
        Dim moveVec_Height_viewBBox As XYZ = limit_Project - po_Project
        ElementTransformUtils.MoveElement(doc, OriginFamilyInstance.Id, moveVec_Height_temp + moveVec_Height_viewBBox)

        Dim hs As (Double, XYZ, Double, Double) 'hs.Item1 垂直距离  hs.Item2方向  hs.Item3方向距离
        Dim moveVec_Height As New XYZ
        '修改高度
        If direction = "1" OrElse direction = "4" Then
            '取最后一根管线的圆点，计算到中心线的距离
            Dim lastMep = LimitPoints.Item4(LimitPoints.Item4.Count - 1)
            ' For directions "1" and "4" the ray starts at the top of the highest kept curve.
            ' respHei, that top's height above Item2, is added back afterwards so the distance
            ' counts from the lowest bottom.
            Dim lastHei = GetMEPCurveHeight(lastMep.Item1)
            Dim respHei = lastMep.Item2 + lastHei - LimitPoints.Item2.Z
            Dim centLine = LimitPoints.Item2 + respHei * XYZ.BasisZ

            If needMoveToSide Then
                ' Passing the facing direction asks for a beam side face.
                hs = GetSupportToNearestFaceDis(centLine, XYZ.BasisZ, OriginFamilyInstance.FacingOrientation)
            Else
                hs = GetSupportToNearestFaceDis(centLine, XYZ.BasisZ)
            End If

            hs.Item1 += respHei '这里的距离是支持到上面的杆的距离  

            ' Beam-side result: the length includes the pad height. The instance rises by it plus
            ' the fixing thickness and moves sideways by direction × distance, kept in
            ' beamSideMove.
            If hs.Item2 IsNot Nothing Then
                ep = hs.Item1 + hs.Item4
                beamSideMove = hs.Item2 * hs.Item3
                moveVec_Height = New XYZ(0, 0, ep + provotThick) + beamSideMove  '改变长度 平移

            Else
                ' Otherwise the instance rises the full distance, and the length excludes the
                ' fixing thickness.
                beamSideMove = XYZ.Zero
                moveVec_Height = New XYZ(0, 0, hs.Item1)
                ep = hs.Item1 - provotThick
            End If
        ElseIf direction = "2" OrElse direction = "5" Then
            ' Directions "2" and "5" search downward from the lowest bottom. Other direction
            ' values leave the move and ep at zero.
            hs = GetSupportToNearestFaceDis(LimitPoints.Item2, -XYZ.BasisZ)
            ep = hs.Item1 - provotThick
            moveVec_Height = New XYZ(0, 0, -hs.Item1)
        End If

        Dim offsetTopBarHeight As Double = 0
        ' With several bars hung from above, the length loses the spread between the lowest and
        ' highest kept bottoms.
        If HBarCount > 1 AndAlso ((direction = "1" OrElse direction = "4")) Then
            '只适用于上部向下的情况
            offsetTopBarHeight = Math.Abs(LimitPoints.Item4(LimitPoints.Item4.Count - 1).Item2 - LimitPoints.Item4(0).Item2)
            ep -= offsetTopBarHeight
        End If

        Dim suopsI = {"CX-复合生根吊架", "CX-复合支架"}
        ' Composite types skip moveVec_Height. They move only by the side offset and, with several
        ' bars, up by that spread.
        Dim isContain = suopsI.Any(Function(s) _currentFamilySymbol.Name.StartsWith(s))
        If isContain Then
            If direction = "1" OrElse direction = "4" Then
                If Not beamSideMove.IsZeroLength Then ElementTransformUtils.MoveElement(doc, OriginFamilyInstance.Id, beamSideMove)
                If HBarCount > 1 Then
                    ElementTransformUtils.MoveElement(doc, OriginFamilyInstance.Id, New XYZ(0, 0, offsetTopBarHeight))
                End If
            End If
        Else
            ElementTransformUtils.MoveElement(doc, OriginFamilyInstance.Id, moveVec_Height) '将instance的插入点移动到最小包围盒的最低点的放下最低支出
        End If



        ' Type-specific corrections are applied last, and the absolute value is written.
        ep = AdjustSpecialHeight(Math.Abs(ep), value, direction)
        ChangeRvtParameter(paramName, Math.Abs(ep))
        Ts.Commit()
        ' The double-layer gantry returns the raw distance minus "固件厚t" instead of the written
        ' length.
        If _currentFamilySymbol.Name.StartsWith("CX-抗震双层龙门吊架") Then
            Return hs.Item1 - provot.AsDouble
        Else
            Return Math.Abs(ep)
        End If
    End Function

    ''' <summary>
    ''' 对单臂和单管吊架做特殊处理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AdjustSpecialHeight(curveBottomToLocationDis As Double, paramValue As String, direction As String) As Double
        '单臂与单管 使用 外径 计算最近距离
        Dim listSup = {"CX-单管吊架", "CX-抗震单管吊架", "CX-单根支撑"}
        ' Single-pipe types reset "管径" as ChangeWidthB does. Hung from above, the distance loses
        ' the pipe size and clamp thickness; supported from below, only the clamp thickness. For
        ' example, 3.0 − 0.5 − 0.02 = 2.48.
        If listSup.Any(Function(s) _currentFamilySymbol.Name.StartsWith(s)) Then
            Dim outuSize = OriginFamilyInstance.LookupParameter("管径")
            Dim outSider = OriginFamilyInstance.LookupParameter("管径偏移量")
            Dim outWidth = OriginFamilyInstance.LookupParameter("管箍厚度")

            If outuSize IsNot Nothing AndAlso outSider IsNot Nothing AndAlso outWidth IsNot Nothing Then
                Dim widthSum = GetMEPCurveHeight(ListMEPCurve(0))
                Dim widthCalc = widthSum - 2 * outSider.AsDouble()
                If widthCalc <= 0.01 Then
                    widthCalc = widthSum
                    outSider.Set(0)
                End If
                outuSize.Set(widthCalc)
                If direction = "1" OrElse direction = "4" Then
                    curveBottomToLocationDis = curveBottomToLocationDis - widthSum - outWidth.AsDouble
                ElseIf direction = "2" OrElse direction = "5" Then
                    curveBottomToLocationDis -= outWidth.AsDouble
                End If
            End If

        ElseIf _currentFamilySymbol.Name.StartsWith("CX-单臂吊架") Then
            '获取到的距离是最低点到实例中心 + 目标距离
            curveBottomToLocationDis += PublicBLL.ConvertMmToFeet(Double.Parse(paramValue))
            ' Single arm: paramValue in mm was added above. If the instance is centred on the
            ' pipes along view X, it shifts back along its hand direction by half the first
            ' curve's width.
            Dim posPt = CType(OriginFamilyInstance.Location, LocationPoint).Point
            Dim freePo = New XYZ(posPt.X, posPt.Y, LimitPoints.Item2.Z)
            Dim freVec = LimitPoints.Item2 - freePo
            Dim deg = freVec.DotProduct(_viewCoorTrans.BasisX.Normalize())
            If Math.Abs(deg) < 0.01 Then
                Dim mepSize = GetMEPCurveWidth(ListMEPCurve(0))
                ElementTransformUtils.MoveElement(doc, OriginFamilyInstance.Id, -0.5 * mepSize * OriginFamilyInstance.HandOrientation)
            End If
        ElseIf _currentFamilySymbol.Name.StartsWith("CX-抗震双层龙门吊架") Then
            ' Double-layer gantry: h2 is the rise from the lowest bottom to the highest top in the
            ' unpruned _bottomList, and it is taken off the length. For example, bottoms 0 and 1.0
            ' with 0.3 ft pipes give 1.3.
            Dim offsetH2 As Double = 0
            Dim maxZ = _bottomList(0).Item2
            For Each bar In _bottomList
                Dim curhei = GetMEPCurveHeight(bar.Item1)
                If bar.Item2 + curhei > maxZ Then
                    maxZ = bar.Item2 + curhei
                End If
            Next
            offsetH2 = Math.Abs(maxZ - _bottomList(0).Item2)
            ChangeRvtParameter("h2", offsetH2)
            curveBottomToLocationDis -= offsetH2
        End If
        Return curveBottomToLocationDis
    End Function


    ''' <summary>
    ''' 改变手方向
    ''' </summary>
    ''' <param name="value">左 右</param>
    ''' <remarks></remarks>
    Public Sub ChangeHandDirection(value As String)
        Ts.Start("rotate dir")
        ' "左" and "右" apply a half turn about vertical through Item2 only when the hand points
        ' along view -X or +X respectively, so each ends on the opposite axis.
        Dim line As Line = Line.CreateUnbound(LimitPoints.Item2, XYZ.BasisZ)
        If value = "左" Then
            If OriginFamilyInstance.HandOrientation.IsAlmostEqualTo(-_viewCoorTrans.BasisX) Then
                ElementTransformUtils.RotateElement(doc, OriginFamilyInstance.Id, line, Math.PI)
            End If
        ElseIf value = "右" Then
            If OriginFamilyInstance.HandOrientation.IsAlmostEqualTo(_viewCoorTrans.BasisX) Then
                ElementTransformUtils.RotateElement(doc, OriginFamilyInstance.Id, line, Math.PI)
            End If
        Else
            Dim v = 0
            ' A number sets an absolute plan angle in degrees. stAngle is the current clockwise
            ' angle from view X to the hand, and the turn about -Z is clockwise by the difference.
            ' For example, a hand at 270 with value 90 turns -180.
            If Integer.TryParse(value, v) Then
                Dim radian = Math.PI * v / 180
                line = Line.CreateUnbound(ViewCutPoint, -XYZ.BasisZ)
                Dim stAngle = OriginFamilyInstance.HandOrientation.AngleTo(_viewCoorTrans.BasisX)
                Dim cross = OriginFamilyInstance.HandOrientation.CrossProduct(_viewCoorTrans.BasisX)
                If cross.Z < 0 Then
                    stAngle = Math.PI * 2 - stAngle
                End If
                Dim angle = radian - stAngle
                ElementTransformUtils.RotateElement(doc, OriginFamilyInstance.Id, line, angle)
            End If
        End If
        Ts.Commit()
    End Sub


    ''' <summary>
    ''' 布置管卡
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CreatePipeFitting()
        Ts.Start("new fitting")
        ' Earlier clamps are deleted inside the same transaction, so the clamps are replaced
        ' rather than added.
        DeletePipeFitting()

        '新构件
        Dim connectorPoints = GetAllCutPoint(CType(OriginFamilyInstance.Location, LocationPoint).Point, _viewCoorTrans)

        ' Curves are re-cut at the instance's actual location. Each clamp takes the cut XY at the
        ' lowest-bottom height, relative to the curve's level.
        For Each ppt In connectorPoints
            Dim ori = CType(ppt.Item1.Location, LocationCurve).Curve
            Dim tf = ori.ComputeDerivatives(0.1, True)
            Dim sup = New XYZ(tf.BasisX.X, tf.BasisX.Y, 0).Normalize


            Dim pt = ppt.Item2
            Dim meh = GetMEPCurveHeight(ppt.Item1)
            Dim mew = GetMEPCurveWidth(ppt.Item1)

            Dim level = ppt.Item1.ReferenceLevel
            pt = New XYZ(pt.X, pt.Y, LimitPoints.Item2.Z - level.Elevation)

            Dim mepCurveConnectZ = ppt.Item2.Z - LimitPoints.Item2.Z  '管线的实际顶部到最下面的支出之间的距离
            ' The lift shrinks to the nearest kept bottom at least 0.49 of the height below the
            ' centre. For example, a centre at 2.0 with bars at 0 and 1.5 gives 0.5. A curve's own
            ' bottom, exactly half the height below, passes this test.
            For Each mep In LimitPoints.Item4
                Dim curmepCurveConnectZ = ppt.Item2.Z - mep.Item2
                If curmepCurveConnectZ >= 0.49 * meh AndAlso curmepCurveConnectZ < mepCurveConnectZ Then
                    mepCurveConnectZ = curmepCurveConnectZ
                End If
            Next

            ' Pipes get "CX-抗震U型卡箍", and other curves get "CX-限位紧固件管卡". A missing type skips that
            ' curve.
            If TypeOf ppt.Item1 Is Pipe Then
                Dim ftype = GetFamilySymbol("CX-抗震U型卡箍")
                If ftype IsNot Nothing Then
                    Dim narrowFit = doc.Create.NewFamilyInstance(pt, ftype, level, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                    _listPipeFittings.Add(narrowFit)
                    RotateInstanceToLookDirection(narrowFit, sup, pt)

                    Dim pip = narrowFit.LookupParameter("管径")
                    Dim del = narrowFit.LookupParameter("管径偏移量")
                    ' Size is the width minus twice the offset; at most 0.01 ft it falls back to
                    ' the width, with zero offset.
                    Dim calc = mew - 2 * del.AsDouble
                    If calc <= 0.01 Then
                        calc = mew
                        del.Set(0)
                    End If
                    pip.Set(calc)
                    Dim pip2 = narrowFit.LookupParameter("h1")
                    Dim pip3 = narrowFit.LookupParameter("h2")
                    Dim endValue As Double = 0
                    Dim jsh = OriginFamilyInstance.LookupParameter("横担宽b")
                    endValue = jsh.AsDouble()
                    Dim finalValue As Double = mepCurveConnectZ
                    ' "h1" gets the lift, at least 0.04 ft. "h2" gets the support's "横担宽b", which
                    ' must exist.
                    If finalValue < 0.04 Then finalValue = 0.04
                    pip2.Set(finalValue)
                    pip3.Set(endValue)
                End If
            Else
                Dim fityType = GetFamilySymbol("CX-限位紧固件管卡")
                If fityType IsNot Nothing Then
                    Dim yhojk = doc.Create.NewFamilyInstance(pt, fityType, level, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                    _listPipeFittings.Add(yhojk)
                    RotateInstanceToLookDirection(yhojk, sup, pt)
                    Dim kuad = yhojk.LookupParameter("宽度")
                    kuad.Set(mew)
                    Dim pip2 = yhojk.LookupParameter("h2")
                    Dim endValue As Double = 0
                    Dim jsh = OriginFamilyInstance.LookupParameter("横担宽b")
                    endValue = jsh.AsDouble()
                    pip2.Set(endValue)
                End If
            End If
        Next
        Ts.Commit()
    End Sub

    ''' <summary>
    ''' 布置带螺栓的卡箍
    ''' </summary>
    ''' <param name="symbolName"></param>
    ''' <remarks></remarks>
    Public Sub CreatePipeFitting(symbolName As String, Optional thick As Double = 0, Optional width As Double = 0)
        Ts.Start("new fitting")
        DeletePipeFitting()

        '新构件
        Dim fitFam = GetFamilySymbol(symbolName)
        If fitFam IsNot Nothing Then
            Dim connectorPoints = GetAllCutPoint(CType(OriginFamilyInstance.Location, LocationPoint).Point, _viewCoorTrans)
            For Each ppt In connectorPoints
                ' Only round curves get a clamp. Unlike the overload above, it sits at the curve's
                ' own cut height.
                Dim shape = CType(ppt.Item1.ConnectorManager.Connectors(0), Connector).Shape
                If shape = ConnectorProfileType.Round Then
                    Dim ori = CType(ppt.Item1.Location, LocationCurve).Curve
                    Dim tf = ori.ComputeDerivatives(0.1, True)
                    Dim sup = New XYZ(tf.BasisX.X, tf.BasisX.Y, 0).Normalize


                    Dim pt = ppt.Item2
                    Dim meh = GetMEPCurveHeight(ppt.Item1)
                    Dim mew = GetMEPCurveWidth(ppt.Item1)

                    Dim level = ppt.Item1.ReferenceLevel
                    ' oh keeps the world point for rotation, while pt becomes level-relative for
                    ' placement.
                    Dim oh = pt
                    pt = New XYZ(pt.X, pt.Y, pt.Z - level.Elevation)
                    Dim narrowFit = doc.Create.NewFamilyInstance(pt, fitFam, level, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                    _listPipeFittings.Add(narrowFit)


                    RotateInstanceToLookDirection(narrowFit, sup, oh)

                    ' The bar under the clamp is "竖杆宽b" for single-arm types and "横担宽b" otherwise.
                    ' A missing parameter gives 0.
                    Dim jshh As Double = 0
                    If _currentFamilySymbol.Name.StartsWith("CX-单臂吊架") Then
                        jshh = OriginFamilyInstance.LookupParameter("竖杆宽b")?.AsDouble()
                    Else
                        jshh = OriginFamilyInstance.LookupParameter("横担宽b")?.AsDouble()
                    End If

                    Dim pip = narrowFit.LookupParameter("管径")
                    Dim mepCurveConnectZ = ppt.Item2.Z - LimitPoints.Item2.Z  '管线的实际顶部到最下面的支出之间的距离
                    For Each mep In LimitPoints.Item4
                        Dim curmepCurveConnectZ = ppt.Item2.Z - mep.Item2
                        If curmepCurveConnectZ >= 0.49 * meh AndAlso curmepCurveConnectZ < mepCurveConnectZ Then
                            mepCurveConnectZ = curmepCurveConnectZ
                        End If
                    Next

                    If Not symbolName.Contains("带木托") Then
                        Dim del = narrowFit.LookupParameter("管径偏移量")
                        Dim calc = mew - 2 * del.AsDouble
                        If calc <= 0.01 Then
                            calc = mew
                            del.Set(0)
                        End If
                        pip.Set(calc)
                        ' 计算总高 H = mep动态高度 + d钢管直径 + 距底部支出的距离
                        Dim pip2 = narrowFit.LookupParameter("总高H")
                        Dim pip3 = narrowFit.LookupParameter("钢管直径D")
                        ' mudi is the gap from the pipe bottom to the bar. H adds pipe height, rod
                        ' diameter, gap and bar, for example 0.4 + 0.03 + 0.1 + 0.02 = 0.55.
                        Dim mudi = mepCurveConnectZ - 0.5 * meh
                        pip2.Set(meh + pip3.AsDouble() + mudi + jshh)
                        ' A gap over 0.05 ft gets a "CX-垫木" block. It is placed 1 mm (1/304.8 ft)
                        ' below the bar top and sized to the pipe width, the gap and the rod
                        ' diameter.
                        If mudi > 0.05 Then
                            Dim woodClass = GetFamilySymbol("CX-垫木")
                            If woodClass IsNot Nothing Then
                                Dim muoffset = pt - New XYZ(0, 0, mudi + 0.5 * meh + 1 / 304.8)
                                Dim woodIns = doc.Create.NewFamilyInstance(muoffset, woodClass, level, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                                _listPipeFittings.Add(woodIns)
                                RotateInstanceToLookDirection(woodIns, sup, muoffset)
                                Dim muc = woodIns.LookupParameter("木托长度")
                                Dim muh = woodIns.LookupParameter("木托宽度")
                                Dim mut = woodIns.LookupParameter("木托厚度")
                                muc.Set(mew)
                                mut.Set(mudi)
                                muh.Set(pip3.AsDouble)
                            End If

                        End If
                    Else
                        'CreatePipeFitting保温层支架.rfa
                        pip.Set(mew)
                        ' "带木托" types take the width as size and set "距底部距离" to the gap less
                        ' thick, plus the bar. thick and width are written without conversion.
                        Dim del = narrowFit.LookupParameter("距底部距离")
                        Dim woodD = narrowFit.LookupParameter("木托厚度")
                        Dim woodW = narrowFit.LookupParameter("木托宽度")
                        Dim mudi = mepCurveConnectZ - 0.5 * meh - thick
                        del.Set(mudi + jshh)
                        woodD.Set(thick)
                        woodW.Set(width)

                    End If
                    ' Single-arm types turn the clamp, as described in AdjustPipeFitting.
                    AdjustPipeFitting(narrowFit, oh)
                End If
            Next
        End If


        Ts.Commit()
    End Sub

    ''' <summary>
    ''' 作用于有特殊方向要求的管卡布置族
    ''' </summary>
    ''' <param name="fittingIns"></param>
    ''' <remarks></remarks>
    Private Sub AdjustPipeFitting(fittingIns As FamilyInstance, locPt As XYZ)
        ' For single-arm types the clamp gets a quarter turn about its facing axis through the
        ' world cut point.
        If _currentFamilySymbol.Name.StartsWith("CX-单臂吊架") Then
            Dim line As Line = Line.CreateUnbound(locPt, fittingIns.FacingOrientation)
            ElementTransformUtils.RotateElement(doc, fittingIns.Id, line, Math.PI * 0.5)
        End If
    End Sub

    ''' <summary>
    ''' Deletes every tracked clamp and wood block and clears the list. No transaction is opened.
    ''' </summary>
    Public Sub DeletePipeFitting()
        If _listPipeFittings.Count > 0 Then
            doc.Delete(_listPipeFittings.Select(Function(f) f.Id).ToList)
            _listPipeFittings.Clear()
        End If
    End Sub

    ''' <summary>
    ''' 一起修改多个的类型必然是同一行，且同一行只能有同一种类型，因此只需要类型型式的名字即可，族名中的帕斯卡将作为唯一匹配的标识
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MultModifySymbol(listTuple As List(Of (String, String, String)))
        Ts.Start("modify symbol")

        Dim listAllRoot As New List(Of (String, String, String, Action(Of Document, String, String)))
        For Each tuple In listTuple
            Dim pre = DicTypeToPre(tuple.Item1)
            Dim action = GetModifyAction(tuple.Item1)
            ' Values not in _dicSweepType pass through unchanged.
            If _dicSweepType.ContainsKey(tuple.Item3) Then
                tuple.Item3 = _dicSweepType(tuple.Item3)
            End If
            listAllRoot.Add((pre, tuple.Item2, tuple.Item3, action))
        Next

        ' All parts change together, so only one new type is built and loaded.
        ModifySymbol(listAllRoot)

        Ts.Commit()
    End Sub

    ''' <summary>
    ''' value is late-bound and must expose height, width, thick and middle strings in mm. Each
    ''' non-empty one sets the prefix + "高h", "宽b", "厚t" or "中m". For example, "竖杆规格" with height
    ''' "40" sets "竖杆高h".
    ''' </summary>
    Public Sub ChangeSize(paramName As String, value As Object)
        Dim prefi = paramName.Replace("规格", "")
        Dim finalValueName As String = Nothing
        Ts.Start("change size")
        If Not String.IsNullOrEmpty(value.height) Then
            finalValueName = prefi & "高h"
            Dim h = OriginFamilyInstance.LookupParameter(finalValueName)
            If h IsNot Nothing Then
                h.Set(PublicBLL.ConvertMmToFeet(Double.Parse(value.height)))
            End If
        End If
        If Not String.IsNullOrEmpty(value.width) Then
            finalValueName = prefi & "宽b"
            Dim w = OriginFamilyInstance.LookupParameter(finalValueName)
            If w IsNot Nothing Then
                w.Set(PublicBLL.ConvertMmToFeet(Double.Parse(value.width)))
            End If
        End If
        If Not String.IsNullOrEmpty(value.thick) Then
            finalValueName = prefi & "厚t"
            Dim t = OriginFamilyInstance.LookupParameter(finalValueName)
            If t IsNot Nothing Then
                t.Set(PublicBLL.ConvertMmToFeet(Double.Parse(value.thick)))
            End If
        End If
        If Not String.IsNullOrEmpty(value.middle) Then
            finalValueName = prefi & "中m"
            Dim m = OriginFamilyInstance.LookupParameter(finalValueName)
            If m IsNot Nothing Then
                m.Set(PublicBLL.ConvertMmToFeet(Double.Parse(value.middle)))
            End If
        End If
        Ts.Commit()
    End Sub

    ''' <summary>
    ''' Returns the family-editor step for one part. Pads retarget sweeps with the three suffixed
    ''' profiles, while bars retarget only their own suffix. Unknown names give Nothing.
    ''' </summary>
    Private Function GetModifyAction(paramName As String) As Action(Of Document, String, String)
        Dim action As Action(Of Document, String, String) = Nothing
        Select Case paramName
            Case "垫板类型"
                action =
                    Sub(rfdoc, originName, newName)
                        ReplaceSweepProfile(rfdoc, originName & "水平", newName & "水平")
                        ReplaceSweepProfile(rfdoc, originName & "竖直", newName & "竖直")
                        ReplaceSweepProfile(rfdoc, originName & "加固", newName & "加固")
                    End Sub
            Case "竖杆类型"
                action =
                    Sub(rfdoc, originName, newName)
                        ReplaceSweepProfile(rfdoc, originName & _dicTypeToSuf("竖杆类型"), newName & _dicTypeToSuf("竖杆类型"))
                    End Sub
            Case "横担类型"
                action =
                        Sub(rfdoc, originName, newName)
                            ReplaceSweepProfile(rfdoc, originName & _dicTypeToSuf("横担类型"), newName & _dicTypeToSuf("横担类型"))
                        End Sub
            Case "加固杆类型"
                action =
                        Sub(rfdoc, originName, newName)
                            ReplaceSweepProfile(rfdoc, originName & _dicTypeToSuf("加固杆类型"), newName & _dicTypeToSuf("加固杆类型"))
                        End Sub
        End Select
        Return action
    End Function

    ''' <summary>
    ''' 某一个部件的类型改变
    ''' </summary>
    ''' <param name="preName"></param>
    ''' <param name="defaultValue"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Private Sub ModifySymbol(preName As String, defaultValue As String, value As String, action As Action(Of Document, String, String))
        ' originPartName is ByRef, so defaultValue is overwritten with the token actually in the
        ' name.
        Dim newSymbolName = GetNewSymbolName(_currentFamilySymbol.Name, preName, value, defaultValue)
        Dim newSymbol As FamilySymbol = Nothing
        ' Ts must already be started, because a subtransaction needs an open transaction for
        ' loading or activating.
        Using subTs As New SubTransaction(doc)
            subTs.Start()
            newSymbol = GetFamilySymbol(newSymbolName)
            subTs.Commit()
        End Using

        '如果族中没有符合的类型，则使用原族创建
        If newSymbol Is Nothing Then
            ' If the type is missing, the current family is edited, saved as an .rfa named after
            ' the new type, loaded by GetFamilySymbol, and the file deleted.
            Dim originPath = IO.Path.Combine(_rfaRoot, _currentFamilySymbol.Name & ".rfa")
            Dim newPath = originPath.Replace(_currentFamilySymbol.Name, newSymbolName)
            ReplaceSweepProfileAndSave(_currentFamilySymbol.Family, newPath, defaultValue, value, action)
            Using subTs As New SubTransaction(doc)
                subTs.Start()
                newSymbol = GetFamilySymbol(newSymbolName)
                subTs.Commit()
            End Using
            System.IO.File.Delete(newPath)
        End If

        Using subTs As New SubTransaction(doc)
            subTs.Start()
            newSymbol.Activate() '首次布置还未存过
            OriginFamilyInstance.Symbol = newSymbol
            _currentFamilySymbol = newSymbol
            subTs.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Applies every part rename to build one combined name. Each call records the old token in the
    ''' tuple copy, which is written back. For example, "X_v角钢_h槽钢" with v→圆钢 becomes "X_v圆钢_h槽钢".
    ''' </summary>
    Private Sub ModifySymbol(listTuple As List(Of (String, String, String, Action(Of Document, String, String))))
        Dim targetSymbolName = _currentFamilySymbol.Name
        Dim newSymbolName = targetSymbolName
        For i = 0 To listTuple.Count - 1
            Dim tuple = listTuple(i)
            newSymbolName = GetNewSymbolName(newSymbolName, tuple.Item1, tuple.Item3, tuple.Item2)
            listTuple(i) = tuple
        Next

        Dim newSymbol As FamilySymbol = Nothing
        Using subTs As New SubTransaction(doc)
            subTs.Start()
            newSymbol = GetFamilySymbol(newSymbolName)
            subTs.Commit()
        End Using
        '如果族中没有符合的类型，则使用原族创建
        If newSymbol Is Nothing Then
            ' The temporary .rfa is written into _rfaRoot, where GetFamilySymbol's file fallback
            ' loads it.
            Dim newPath = IO.Path.Combine(_rfaRoot, newSymbolName & ".rfa")
            Dim tempListTuple As New List(Of (String, String, Action(Of Document, String, String)))
            For Each t In listTuple
                tempListTuple.Add((t.Item2, t.Item3, t.Item4))
            Next
            ReplaceSweepProfileAndSave(_currentFamilySymbol.Family, newPath, tempListTuple)
            Using subTs As New SubTransaction(doc)
                subTs.Start()
                newSymbol = GetFamilySymbol(newSymbolName)
                subTs.Commit()
            End Using
            System.IO.File.Delete(newPath)
        End If

        ' The instance switches type inside the caller's Ts.
        Using subTs As New SubTransaction(doc)
            subTs.Start()
            newSymbol.Activate() '首次布置还未存过
            OriginFamilyInstance.Symbol = newSymbol
            _currentFamilySymbol = newSymbol
            subTs.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Pad-only variant that swaps "p" + old token for "p" + new. It uses Ts directly, so no
    ''' transaction may be open on entry.
    ''' </summary>
    Private Sub ModifySymbolPad(defaultValue As String, value As String)
        Dim targetSymbolName = _currentFamilySymbol.Name
        Dim newSymbolName = targetSymbolName.Replace("p" & defaultValue, "p" & value)

        Dim newSymbol As FamilySymbol = Nothing
        Ts.Start("get family")
        newSymbol = GetFamilySymbol(newSymbolName)
        Ts.Commit()
        '如果族中没有符合的类型，则使用原族创建
        If newSymbol Is Nothing Then
            Dim originPath = IO.Path.Combine(_rfaRoot, _currentFamilySymbol.Name & ".rfa")
            Dim newPath = originPath.Replace(_currentFamilySymbol.Name, newSymbolName)
            ReplaceSweepProfileAndSave(_currentFamilySymbol.Family, newPath, defaultValue, value, Sub(rfdoc, originName, newName)
                                                                                                      ReplaceSweepProfile(rfdoc, originName & "水平", newName & "水平")
                                                                                                      ReplaceSweepProfile(rfdoc, originName & "竖直", newName & "竖直")
                                                                                                      ReplaceSweepProfile(rfdoc, originName & "加固", newName & "加固")
                                                                                                  End Sub)
            Ts.Start("get family")
            newSymbol = GetFamilySymbol(newSymbolName)
            Ts.Commit()
        End If

        Ts.Start("change type")
        newSymbol.Activate() '首次布置还未存过
        OriginFamilyInstance.ChangeTypeId(newSymbol.Id)
        Ts.Commit()
    End Sub


    ''' <summary>
    ''' 获取新类型族的名字
    ''' </summary>
    ''' <param name="originSymbolName"></param>
    ''' <param name="preName"></param>
    ''' <param name="partName">部分名字，如vv、v、角钢、槽钢</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetNewSymbolName(originSymbolName As String, preName As String, partName As String, ByRef originPartName As String) As String
        ' Finds the first "_" part containing preName, reports the part's remainder with any
        ' leading characters that occur in preName trimmed off, and replaces every occurrence of
        ' that part. For example, "v角钢" with "圆钢" gives "v圆钢". With no match the name returns
        ' unchanged.
        Dim parts = originSymbolName.Split("_")

        For Each part In parts '要确保部分名称中的两个字符唯一
            If part.Contains(preName) Then
                originPartName = part.TrimStart(preName)
                Return originSymbolName.Replace(part, (preName & partName))
            End If
        Next

        Return originSymbolName '不变则和原来同一类型
    End Function

    ''' <summary>
    ''' 族在族编辑器链接并替换指定内容，然后保存到另一个位置
    ''' </summary>
    Private Sub ReplaceSweepProfileAndSave(originPath As String, newPath As String, originName As String, newName As String, action As Action(Of Document, String, String))
        ' An open Ts is committed first and restarted afterwards, so pending edits are kept, not
        ' rolled back.
        Dim hasTToCommit = False
        If Ts.GetStatus() = TransactionStatus.Started Then
            Ts.Commit()
            hasTToCommit = True
        End If

        Dim rfdoc = RevitData.Revit.UIApp.Application.OpenDocumentFile(originPath)
        Ts.Start("modify family")
        action.Invoke(rfdoc, originName, newName)
        Dim status = Ts.Commit()
        rfdoc.SaveAs(newPath)
        rfdoc.Close(False)

        If hasTToCommit = True Then
            Ts.Start()
        End If
    End Sub

    ''' <summary>
    ''' EditFamily cannot run while a project transaction is open, hence the commit and restart; the
    ''' family document gets its own transaction.
    ''' </summary>
    Private Sub ReplaceSweepProfileAndSave(originFamily As Family, newPath As String, originName As String, newName As String, action As Action(Of Document, String, String))
        Dim hasTToCommit = False
        If Ts.GetStatus() = TransactionStatus.Started Then
            Ts.Commit()
            hasTToCommit = True
        End If
        Dim rfdoc = doc.EditFamily(originFamily)

        Using ts1 = New Transaction(rfdoc)
            ts1.Start("modify family")
            action.Invoke(rfdoc, originName, newName)
            Dim status = ts1.Commit()
        End Using
        ' The copy is saved under the new path and the family document closed without saving.
        rfdoc.SaveAs(newPath)
        rfdoc.Close(False)
        If hasTToCommit Then
            Ts.Start()
        End If
    End Sub

    ''' <summary>
    ''' Runs every part's action in one family transaction before a single save.
    ''' </summary>
    Private Sub ReplaceSweepProfileAndSave(originFamily As Family, newPath As String, listTuple As List(Of (String, String, Action(Of Document, String, String))))
        Dim hasTToCommit = False
        If Ts.GetStatus() = TransactionStatus.Started Then
            Ts.Commit()
            hasTToCommit = True
        End If
        Dim rfdoc = doc.EditFamily(originFamily)

        Using ts1 = New Transaction(rfdoc)
            ts1.Start("modify family")
            For Each t In listTuple
                t.Item3.Invoke(rfdoc, t.Item1, t.Item2)
            Next
            Dim status = ts1.Commit()
        End Using
        rfdoc.SaveAs(newPath)
        rfdoc.Close(False)
        If hasTToCommit Then
            Ts.Start()
        End If
    End Sub

    ''' <summary>
    ''' 族编辑器中 在事务中真正的执行-更改 
    ''' </summary>
    ''' <param name="rfdoc"></param>
    ''' <param name="originName"></param>
    ''' <param name="newName"></param>
    Private Sub ReplaceSweepProfile(rfdoc As Document, originName As String, newName As String)
        ' Matches sweeps by profile family name and points their "轮廓" parameter at the profile
        ' symbol named newName. Sweeps are left unchanged when that profile is absent.
        Dim swps = (New FilteredElementCollector(rfdoc)).OfClass(GetType(Sweep)).Where(Function(s) CType(s, Sweep).ProfileSymbol.Profile.Name.Equals(originName)).Select(Function(f) CType(f, Sweep))

        For Each sw In swps
            Dim newProfile = (New FilteredElementCollector(rfdoc)).OfCategory(BuiltInCategory.OST_ProfileFamilies).OfClass(GetType(FamilySymbol)).FirstOrDefault(Function(f) f.Name.Equals(newName))
            Dim sym = sw.LookupParameter("轮廓")
            If newProfile IsNot Nothing Then
                sym.Set(newProfile.Id)
            End If
        Next
    End Sub

    Private Sub ChangeRFAType()
    End Sub

    ''' <summary>
    ''' 获取实例的目标类型
    ''' </summary>
    ''' <param name="symbolName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFamilySymbol(symbolName As String) As FamilySymbol
        ' "1层" is rewritten to the layer count, for example "A_1层" with HBarCount 3 becomes
        ' "A_3层". A missing type is loaded from _rfaRoot. Activation needs an open transaction,
        ' and Nothing is returned if the type is found in neither place.
        Dim typeName = symbolName
        If typeName.Contains("1层") Then
            typeName = typeName.Replace("1层", HBarCount.ToString & "层")
        End If
        ' Only the type name is compared, so the first match in any family wins.
        Dim symbol = (New FilteredElementCollector(doc)).OfClass(GetType(FamilySymbol)).FirstOrDefault(Function(fs) fs.Name.Equals(typeName))
        If symbol Is Nothing Then
            '检测族目录是否有此族并加载进来
            Dim rfaPath = IO.Path.Combine(_rfaRoot, typeName & ".rfa")
            If IO.File.Exists(rfaPath) Then
                Dim reSuss = doc.LoadFamily(IO.Path.Combine(_rfaRoot, typeName & ".rfa"))
                symbol = (New FilteredElementCollector(doc)).OfClass(GetType(FamilySymbol)).FirstOrDefault(Function(fs) fs.Name.Equals(typeName))
            End If

        End If

        If symbol IsNot Nothing Then
            CType(symbol, FamilySymbol).Activate()
        End If
        Return symbol
    End Function

    ''' <summary>
    ''' Reads the SupportConfig stored under the enum's name. With no storage or no stored value,
    ''' the defaults stay.
    ''' </summary>
    Private Sub GetConfigFromDs()
        Ts.Start("get config")
        Dim dsbll = New DataStorageBLL(doc)
        Dim ds = dsbll.GetDataStorage(System.Enum.GetName(GetType(DataStorageType), DataStorageType.MEPCurveSupportConfig))

        If ds IsNot Nothing Then
            Dim config = CType(ds, DataStorage).Get(Of SupportConfig)
            If config IsNot Nothing Then
                Me.SupportConfig = config
            End If
        End If
        Ts.Commit()
    End Sub

    ''' <summary>
    ''' Writes SupportConfig to the same storage. It opens no transaction, and the storage must
    ''' exist.
    ''' </summary>
    Public Sub SaveConfig()
        Dim dsbll = New DataStorageBLL(doc)
        Dim ds = dsbll.GetDataStorage(System.Enum.GetName(GetType(DataStorageType), DataStorageType.MEPCurveSupportConfig))

        CType(ds, DataStorage).Set(Of SupportConfig)(SupportConfig)
    End Sub


    ''' <summary>
    ''' Moves the placed support and its clamps to the first position, then copies them at each
    ''' further position. After each placement action(editorRow) reapplies UI edits to the current
    ''' OriginFamilyInstance, and SetViewCutPoint keeps LimitPoints in step.
    ''' </summary>
    Public Sub MultiLayout(editorRow As DevExpress.XtraVerticalGrid.Rows.EditorRow, action As Action(Of DevExpress.XtraVerticalGrid.Rows.EditorRow), Optional isByDistance As Boolean = True)
        '沿管道布置多个支架
        If OriginFamilyInstance IsNot Nothing Then
            Dim start = PublicBLL.ConvertMmToFeet(MultiConfig.StartPosition)
            Dim endLength = PublicBLL.ConvertMmToFeet(MultiConfig.EndPosition)
            Dim separator = PublicBLL.ConvertMmToFeet(MultiConfig.SplitDistance)

            Dim firstInstance = OriginFamilyInstance
            Dim firstFittings = _listPipeFittings
            Dim reinsts As New List(Of ElementId)
            reinsts.Add(firstInstance.Id)
            reinsts.AddRange(firstFittings.Select(Function(e) e.Id))
            Dim nextValueStart = start

            '计算包容管道的总长度
            Dim curve = CType(ListMEPCurve(0).Location, LocationCurve).Curve
            ' Positions run up to EndPosition, or to the curve length when EndPosition is 0.
            Dim maxLength = curve.Length
            If endLength <> 0 Then
                maxLength = endLength
            End If
            Dim startPoint = curve.GetEndPoint(0)
            Dim dirv = curve.ComputeDerivatives(0, True).BasisX.Normalize()

            If Not MultiConfig.IsAlongCurve Then '右排至左边
                dirv = -dirv
                startPoint = curve.GetEndPoint(1)
            End If

            ' By count, the run is split into SupportCount−1 gaps. For example, (20 − 1.64)/4 =
            ' 4.59 ft.
            If Not isByDistance Then
                If endLength = 0 Then
                    separator = (curve.Length - start) / (MultiConfig.SupportCount - 1)
                Else
                    separator = (endLength - start) / (MultiConfig.SupportCount - 1)
                End If
            End If
            ' A start beyond the end places nothing and leaves the instance in place.
            If nextValueStart > maxLength Then Return
            '第一个的原始位置
            Dim officialPt = startPoint + nextValueStart * dirv
            ' The move vector runs from ViewCutPoint plus beamSideMove to officialPt.
            Dim targetHeight = officialPt - (ViewCutPoint + beamSideMove)

            Ts.Start("multi layout")
            ElementTransformUtils.MoveElements(doc, reinsts, targetHeight) '将第一个实例及管卡移动到起始位置
            Ts.Commit()
            SetViewCutPoint(officialPt)
            If (editorRow IsNot Nothing) Then
                action(editorRow)  '更改第一个instance的参数
            End If
            ' The action may recreate the clamps, so the list to copy is re-read afterwards.
            firstFittings = _listPipeFittings.ToList()


            nextValueStart += separator
            While nextValueStart <= maxLength
                ' Translation is measured from start, because every copy is taken from the first
                ' instance. With spacing 4.59, copies move 4.59, 9.18 and so on.
                Dim translate = (nextValueStart - start) * dirv
                SetViewCutPoint(startPoint + nextValueStart * dirv)
                Ts.Start()
                Dim copyIds = ElementTransformUtils.CopyElement(doc, firstInstance.Id, translate)
                ' Later calls edit this copy, while firstInstance stays the template.
                OriginFamilyInstance = CType(doc.GetElement(copyIds(0)), FamilyInstance)
                If firstFittings IsNot Nothing AndAlso firstFittings.Count > 0 Then
                    Dim copyFittingId = ElementTransformUtils.CopyElements(doc, firstFittings.Select(Function(e) e.Id).ToList, translate)

                    If copyFittingId IsNot Nothing AndAlso copyFittingId.Count > 0 Then
                        ' The list now holds only this copy's clamps.
                        _listPipeFittings.Clear()
                        For Each fitId In copyFittingId
                            _listPipeFittings.Add(CType(doc.GetElement(fitId), FamilyInstance))
                        Next
                    End If
                End If
                Ts.Commit()
                If editorRow IsNot Nothing Then
                    action(editorRow)
                End If


                nextValueStart += separator
            End While

        End If
    End Sub

    ''' <summary>
    ''' Recomputes LimitPoints and HBarCount in the existing frame. ViewBox is not rebuilt.
    ''' </summary>
    Public Sub SetViewCutPoint(newCutPoint As XYZ)
        ViewCutPoint = newCutPoint
        LimitPoints = GetLimitPoint(ViewCutPoint, _viewCoorTrans)
        CountHorizontalBar()
    End Sub

    ''' <summary>
    ''' Deletes the current instance and its clamps inside the caller's transaction. Earlier
    ''' MultiLayout copies are not included.
    ''' </summary>
    Public Sub DeleteAll()
        If OriginFamilyInstance IsNot Nothing Then
            Dim allId As New List(Of ElementId)
            allId.Add(OriginFamilyInstance.Id)
            allId.AddRange(_listPipeFittings.Select(Function(e) e.Id))
            doc.Delete(allId)
        End If
    End Sub

    ''' <summary>
    ''' 获取包围盒内的所有元素
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="Box"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetElementByBox(ByVal doc As Document, ByVal Box As BoundingBoxXYZ, InElemIds As List(Of ElementId)) As IList(Of Element)

        ' The outline uses the box's Min and Max as world coordinates, ignoring any Transform.
        ' Only the given ids are tested, so an empty list returns no elements.
        Dim myBIF As New BoundingBoxIntersectsFilter(New Outline(Box.Min, Box.Max))
        If InElemIds Is Nothing OrElse InElemIds.Count = 0 Then
            Dim elems As IList(Of Element) = New List(Of Element)
            Return elems
        Else
            Dim ss As FilteredElementCollector = New FilteredElementCollector(doc, InElemIds).WherePasses(myBIF)
            Dim result As IList(Of Element) = ss.ToElements
            Return result
        End If
    End Function
End Class
