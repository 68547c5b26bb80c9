' Computes how much of a solid (its bottom face drives footprint checks) overlaps groups of
' intersecting Revit elements, category by category, and reads pit parameters from linked
' elements. Each public entry point checks the deduction switches and passes one element
' collection at a time to a private worker, sharing a single ByRef solid. Each worker subtracts
' what it has measured from that solid, so a later category cannot count the same volume twice,
' and the order of the category checks decides which category gets shared volume. Every
' overlapping solid is appended to a ByRef array for later 3D checking. The two
' GetFoundationDcParam overloads read a thickness and an extend width from the elements named in a
' reference-id parameter.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib.CadOutClass
Imports GraphicsMathLib
Imports RevitLib
Imports ComponentLib
Imports System.Math
Imports CadLib
Imports ElevationLib.MemoryProperDataClass
Imports ProjectXmlAndImge
Partial Public Class BasicClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 获取指定表面与特定图元的重叠体积
    ''' </summary>
    Public Function GetJCLTFCrossVolume(ByVal doc As Document,
                                        ByVal app As Application,
                                        ByVal tfSolid As Solid,
                                        ByVal tfInterCat As TFIntersectCategory,
                                        ByVal dedSet As TFDeductionSetting,
                                        ByVal isAllDed As Boolean,
                                        ByVal mode As String,
                                        ByRef crossTFSolids() As Solid,
                                        ByRef col3DCheckId As Collection) As Double
        ' Missing inputs give zero rather than an exception, so callers can add the result without
        ' checks.
        If tfSolid Is Nothing OrElse tfInterCat Is Nothing Then Return 0.0
        If dedSet Is Nothing Then Return 0.0
        Dim mainVolume As Double = 0.0

        ' The bottom face is projected to a 2D block below, and the workers use that block to drop
        ' elements whose footprint does not overlap it.
        Dim bottomFace As PlanarFace = CalcGeometry3D.GetSolidBottomFace(tfSolid, True)
        Dim bottomGraphy As GraphicsBlock = Nothing
        Dim axisX As Line = Nothing
        Dim axisY As Line = Nothing
        Dim originPt As XYZ = Nothing
        Dim vectorX As XYZ = Nothing
        Dim vectorY As XYZ = Nothing
        Dim xRef As Double = 0.0
        Dim yRef As Double = 0.0
        Dim xyzRef As String = "sjhx"
        Dim axisInfo As New MTJClass.AxisInformation
        Dim isHori As Boolean = False

        ' The face counts as horizontal when its normal's Z is within PRECISION of +1 or −1. For
        ' example, a normal of (0,0,−1) gives Z+1 = 0, so both upward- and downward-facing bottoms
        ' take the plan projection.
        If Abs(bottomFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
            Abs(bottomFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
            isHori = True
        End If

        If isHori Then
            bottomGraphy = CalcTransform.TransformFaceToAreaGraphy1(bottomFace)
        Else
            ' Sloped or vertical faces are mapped through a local frame built on the face. If
            ' GetRelativeCoordinate fails, bottomGraphy stays Nothing and the worker shown below
            ' skips its footprint filter.
            If CalcGeometry3D.GetRelativeCoordinate(bottomFace, axisX, axisY, originPt, vectorX, vectorY, xyzRef) Then
                ' axisInfo carries this frame so that each element's bottom face is projected into
                ' the same 2D space as bottomGraphy.
                axisInfo.axisX = axisX
                axisInfo.axisY = axisY
                axisInfo.originPt = originPt
                axisInfo.vectorX = vectorX
                axisInfo.vectorY = vectorY
                axisInfo.yRef = yRef
                axisInfo.xRef = xRef
                axisInfo.xyzRef = xyzRef
                bottomGraphy = CalcGeometry3D.Transform3DTo2DGraphy(bottomFace, axisX, axisY, originPt, vectorX, vectorY, xyzRef)
            End If
        End If
        '标记3D的tf体积
        Dim curSolid As Solid = tfSolid
        '审核内扣加入集水坑
        If dedSet.isJKKW AndAlso tfInterCat.colIntersectJKKWTF.Count > 0 Then
            ' curSolid is passed ByRef to every call, so each category sees only the volume that
            ' earlier categories left behind.
            mainVolume += GetTFCrossVolume(doc, app, tfInterCat.colIntersectJKKWTF, bottomGraphy, isHori, axisInfo,
                                           isAllDed, curSolid, crossTFSolids, col3DCheckId)
        End If
        If dedSet.isMTJ AndAlso tfInterCat.colIntersectMTJTF.Count > 0 Then
            mainVolume += GetTFCrossVolume(doc, app, tfInterCat.colIntersectMTJTF, bottomGraphy, isHori, axisInfo,
                                           isAllDed, curSolid, crossTFSolids, col3DCheckId)
        End If
        If dedSet.isDLJC AndAlso tfInterCat.colIntersectDLJCTF.Count > 0 Then
            ' Only this category goes through the mode-aware worker in this file. Its mode then
            ' decides whether element solids are rebuilt as extrusions, and it takes no
            ' col3DCheckId.
            mainVolume += GetTFCrossVolume(doc, app, tfInterCat.colIntersectDLJCTF, mode, bottomGraphy, isHori, axisInfo,
                                           isAllDed, curSolid, crossTFSolids)
        End If
        If dedSet.isZD AndAlso tfInterCat.colIntersectZDTF.Count > 0 Then
            mainVolume += GetTFCrossVolume(doc, app, tfInterCat.colIntersectZDTF, bottomGraphy, isHori, axisInfo,
                                           isAllDed, curSolid, crossTFSolids, col3DCheckId)
        End If
        If dedSet.isJSJ AndAlso tfInterCat.colIntersectJSJTF.Count > 0 Then
            mainVolume += GetTFCrossVolume(doc, app, tfInterCat.colIntersectJSJTF, bottomGraphy, isHori, axisInfo,
                                           isAllDed, curSolid, crossTFSolids, col3DCheckId)
        End If
        If dedSet.isJCL AndAlso tfInterCat.colIntersectJCLTF.Count > 0 Then
            mainVolume += GetTFCrossVolume(doc, app, tfInterCat.colIntersectJCLTF, bottomGraphy, isHori, axisInfo,
                                           isAllDed, curSolid, crossTFSolids, col3DCheckId)
        End If
        If dedSet.isTXJC AndAlso tfInterCat.colIntersectTXJCTF.Count > 0 Then
            mainVolume += GetTFCrossVolume(doc, app, tfInterCat.colIntersectTXJCTF, bottomGraphy, isHori, axisInfo,
                                           isAllDed, curSolid, crossTFSolids, col3DCheckId)
        End If
        ' The sum is returned as a magnitude, so a negative solid volume cannot make the deduction
        ' negative.
        Return Abs(mainVolume)
    End Function
    ''' <summary>
    ''' Collects one solid per element that is kept, optionally rebuilds it by mode, unions them
    ''' all, and measures the overlap with diffSolid in cubic millimetres. It then removes that
    ''' union from diffSolid.
    ''' </summary>
    Private Function GetTFCrossVolume(ByVal doc As Document,
                                      ByVal app As Application,
                                      ByVal colInterTF As Collection,
                                      ByVal mode As String,
                                      ByVal bottomGraphy As GraphicsBlock,
                                      ByVal isBottom As Boolean,
                                      ByVal axisInfo As MTJClass.AxisInformation,
                                      ByVal isAllDed As Boolean,
                                      ByRef diffSolid As Solid,
                                      ByRef crossTFSolids() As Solid) As Double
        ' An empty collection or an empty solid leaves diffSolid unchanged and gives zero.
        If colInterTF Is Nothing OrElse colInterTF.Count = 0 OrElse diffSolid Is Nothing Then Return 0.0
        Dim tfGeoVolume As Double = 0.0
        Dim unionTFSolid() As Solid = Nothing
        For Each rvtElem As Element In colInterTF
            ' Any exception while handling one element drops only that element, and the loop goes
            ' on with the rest.
            Try
                ' When any solid of the element has a volume clearly below −PRECISION, the
                ' geometry is rebuilt with CreateGeometries instead of being used as read.
                Dim oriSolids() As Solid = CalcGeometry3D.GetSolids(rvtElem, False)
                If oriSolids Is Nothing OrElse oriSolids.Length = 0 Then Continue For
                Dim boolUseOri As Boolean = True
                For Each oSol As Solid In oriSolids
                    If Abs(oSol.Volume) > PRECISION AndAlso oSol.Volume < 0.0 Then
                        boolUseOri = False
                        Exit For
                    End If
                Next
                Dim iSolids() As Solid = Nothing
                If boolUseOri Then
                    iSolids = oriSolids
                Else
                    iSolids = CalcGeometry3D.CreateGeometries(doc, app, rvtElem)
                End If
                If iSolids Is Nothing OrElse iSolids.Length = 0 Then Continue For
                ' The element's solids are merged so that the footprint test and the overlap test
                ' each run once for the element.
                Dim unionSolid As Solid = Intersect.GetUnionSolid(iSolids)
                If unionSolid Is Nothing Then Continue For
                '处理坡道预留洞
                If Not bottomGraphy Is Nothing Then
                    ' The footprint filter runs only with isAllDed and a projected bottom. The
                    ' element's own bottom face is projected the same way (plan or local frame),
                    ' and the element is skipped when the 2D shapes do not overlap. If that
                    ' projection is Nothing, the element passes.
                    If isAllDed Then
                        Dim crossFace As PlanarFace = CalcGeometry3D.GetSolidBottomFace(unionSolid)
                        Dim crossGraphy As GraphicsBlock = Nothing
                        If isBottom Then
                            crossGraphy = CalcTransform.TransformFaceToAreaGraphy1(crossFace)
                        Else
                            crossGraphy = CalcGeometry3D.Transform3DTo2DGraphy(crossFace, axisInfo.axisX, axisInfo.axisY, axisInfo.originPt, axisInfo.vectorX, axisInfo.vectorY, axisInfo.xyzRef)
                        End If
                        '判断是否在底面范围内
                        If Not crossGraphy Is Nothing Then
                            If Not GraphicsMathLib.OverlayClass.IsOverGraphy(bottomGraphy, crossGraphy) Then Continue For
                        End If
                    End If
                End If
                ' The test is against the current diffSolid, which already excludes volume taken
                ' by earlier categories.
                If Intersect.GetIntersectSolid(diffSolid, unionSolid) Is Nothing Then Continue For '判断3D图像是否相交
                If mode = "0" Then '处理电梯井
                    'get the height form properdata
                    Dim originSol As Solid = unionSolid
                    Dim originVol As Double = 0.0
                    ' IsStander also returns a volume through originVol. Only a solid it rejects
                    ' is replaced by an extrusion.
                    Dim boolIsStd As Boolean = IsStander(originSol, originVol)
                    If Not boolIsStd Then
                        Dim topPlanarFace As PlanarFace = Nothing
                        ' minPointNum is lowered to each horizontal face kept, so the face kept is
                        ' the lowest horizontal one, whether it faces up or down.
                        Dim minPointNum As Double = Integer.MaxValue
                        For Each fac As Face In originSol.Faces
                            If TypeOf fac Is PlanarFace AndAlso CType(fac, PlanarFace).Origin.Z < minPointNum Then
                                Dim curPlanarFace As PlanarFace = CType(fac, PlanarFace)
                                If (Abs(curPlanarFace.FaceNormal.AngleTo(XYZ.BasisZ)) < 0.00001) OrElse (Abs(curPlanarFace.FaceNormal.AngleTo(XYZ.BasisZ) - Math.PI) < 0.00001) Then
                                    topPlanarFace = curPlanarFace
                                    minPointNum = curPlanarFace.Origin.Z
                                End If
                            End If
                        Next
                        ' GetComponentHeight reads from the shared m_doc, not the doc parameter.
                        ' The height is in millimetres, and dividing by 304.8 gives Revit feet, so
                        ' 600 gives about 1.9685 ft.
                        Dim height As Double = 0
                        ElevationLib.MemoryProperDataClass.GetComponentHeight(m_doc, rvtElem, height)
                        Dim newSol As Solid = Nothing
                        ' If no horizontal face was found, or the extrusion fails, newSol stays
                        ' Nothing and that value replaces unionSolid.
                        Try
                            newSol = GeometryCreationUtilities.CreateExtrusionGeometry(topPlanarFace.GetEdgesAsCurveLoops(), XYZ.BasisZ, height / 304.8)
                        Catch ex As Exception
                        End Try
                        unionSolid = newSol
                    End If
                ElseIf mode = "1" Then '处理保温层
                    'get the height form properdata
                    Dim originSol As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(BasicClass.GetComponentHost(rvtElem), False))
                    Dim topPlanarFace As PlanarFace = Nothing
                    Dim minPointNum As Double = Integer.MaxValue
                    For Each fac As Face In originSol.Faces
                        If TypeOf fac Is PlanarFace AndAlso CType(fac, PlanarFace).Origin.Z < minPointNum Then
                            Dim curPlanarFace As PlanarFace = CType(fac, PlanarFace)
                            If (Abs(curPlanarFace.FaceNormal.AngleTo(XYZ.BasisZ)) < 0.00001) OrElse (Abs(curPlanarFace.FaceNormal.AngleTo(XYZ.BasisZ) - Math.PI) < 0.00001) Then
                                topPlanarFace = curPlanarFace
                                minPointNum = curPlanarFace.Origin.Z
                            End If
                        End If
                    Next
                    Dim height As Double = 0.0
                    ElevationLib.MemoryProperDataClass.GetComponentHeight(m_doc, rvtElem, height)
                    Dim newSol As Solid = Nothing
                    Try
                        newSol = GeometryCreationUtilities.CreateExtrusionGeometry(topPlanarFace.GetEdgesAsCurveLoops(), XYZ.BasisZ, height / 304.8)
                    Catch ex As Exception
                    End Try
                    unionSolid = newSol
                End If
                ' The array grows by one each time: ReDim Preserve to upper bound Length keeps the
                ' old items and adds one slot. For example, length 2 becomes 3, and index 2 takes
                ' the new solid.
                If unionTFSolid Is Nothing Then
                    ReDim unionTFSolid(0)
                Else
                    ReDim Preserve unionTFSolid(unionTFSolid.Length)
                End If
                unionTFSolid(unionTFSolid.Length - 1) = unionSolid
            Catch ex As Exception
            End Try
        Next
        If Not unionTFSolid Is Nothing AndAlso unionTFSolid.Length > 0 Then
            ' All kept elements are unioned before intersecting, so places where two elements
            ' overlap each other are counted once.
            Dim curTFSolid As Solid = Intersect.GetUnionSolid(unionTFSolid)
            If Not curTFSolid Is Nothing Then
                Dim crossVol As Solid = Intersect.GetIntersectSolid(diffSolid, curTFSolid)
                If Not crossVol Is Nothing Then
                    ' Revit volumes are in cubic feet, and multiplying by 304.8³ gives cubic
                    ' millimetres. For example, 1 ft³ becomes about 28,316,846.6 mm³.
                    tfGeoVolume += crossVol.Volume * 304.8 * 304.8 * 304.8
                    '记录交叉的体积
                    For Each geoSol As Solid In unionTFSolid
                        If crossTFSolids Is Nothing Then
                            ReDim crossTFSolids(0)
                        Else
                            ReDim Preserve crossTFSolids(crossTFSolids.Length)
                        End If
                        crossTFSolids(crossTFSolids.Length - 1) = geoSol
                    Next
                End If
            End If
            ' The subtraction runs whenever a union exists, even with no intersection. diffSolid
            ' is replaced only when the Boolean gives a result.
            Dim differPart As Solid = Intersect.GetDifferenceSolid(diffSolid, curTFSolid)
            If Not differPart Is Nothing Then
                diffSolid = differPart
            End If
        End If
        Return tfGeoVolume
    End Function
    ''' <summary>
    ''' 获取指定表面与特定图元的重叠体积
    ''' </summary>
    Public Function GetCommonTFCrossVolume(ByVal doc As Document,
                                           ByVal app As Application,
                                           ByVal tfSolid As Solid,
                                           ByVal tfInterCat As TFIntersectCategory,
                                           ByVal dedSet As TFDeductionSetting,
                                           ByRef crossTFSolids() As Solid) As Double
        If tfSolid Is Nothing OrElse tfInterCat Is Nothing Then Return 0.0
        If dedSet Is Nothing Then Return 0.0
        Dim mainVolume As Double = 0.0
        '标记3D的tf体积
        Dim diffSolid As Solid = tfSolid
        ' The same category order as above applies, but every category, including the one that is
        ' mode-aware above, uses the plain worker below with no footprint filter.
        If dedSet.isJKKW AndAlso tfInterCat.colIntersectJKKWTF.Count > 0 Then
            mainVolume += GetCommonTFCrossVolume(doc, app, tfInterCat.colIntersectJKKWTF, diffSolid, crossTFSolids)
        End If
        If dedSet.isMTJ AndAlso tfInterCat.colIntersectMTJTF.Count > 0 Then
            mainVolume += GetCommonTFCrossVolume(doc, app, tfInterCat.colIntersectMTJTF, diffSolid, crossTFSolids)
        End If
        If dedSet.isDLJC AndAlso tfInterCat.colIntersectDLJCTF.Count > 0 Then
            mainVolume += GetCommonTFCrossVolume(doc, app, tfInterCat.colIntersectDLJCTF, diffSolid, crossTFSolids)
        End If
        If dedSet.isJSJ AndAlso tfInterCat.colIntersectJSJTF.Count > 0 Then
            mainVolume += GetCommonTFCrossVolume(doc, app, tfInterCat.colIntersectJSJTF, diffSolid, crossTFSolids)
        End If
        If dedSet.isJCL AndAlso tfInterCat.colIntersectJCLTF.Count > 0 Then
            mainVolume += GetCommonTFCrossVolume(doc, app, tfInterCat.colIntersectJCLTF, diffSolid, crossTFSolids)
        End If
        If dedSet.isTXJC AndAlso tfInterCat.colIntersectTXJCTF.Count > 0 Then
            mainVolume += GetCommonTFCrossVolume(doc, app, tfInterCat.colIntersectTXJCTF, diffSolid, crossTFSolids)
        End If
        ' The result is a magnitude in cubic millimetres, summed over the categories that are
        ' enabled.
        Return Abs(mainVolume)
    End Function
    '处理集水坑，坡道不需要type3依据多剖分扣减
    Private Function GetCommonTFCrossVolume(ByVal doc As Document, ByVal app As Application,
                                            ByVal colInterTF As Collection,
                                            ByRef diffSolid As Solid,
                                            ByRef crossTFSolids() As Solid) As Double
        ' Same contract as the mode-aware worker: zero and an unchanged diffSolid when there is
        ' nothing to process.
        If colInterTF Is Nothing OrElse colInterTF.Count = 0 OrElse diffSolid Is Nothing Then Return 0.0
        Dim tfGeoVolume As Double = 0.0
        Dim unionTFSolid() As Solid = Nothing
        For Each rvtElem As Element In colInterTF
            Try
                ' Geometry is read at Fine detail level, and the worker above does not pass one.
                Dim oriSolids() As Solid = CalcGeometry3D.GetSolids(rvtElem, False, ViewDetailLevel.Fine)
                If oriSolids Is Nothing OrElse oriSolids.Length = 0 Then Continue For
                Dim boolUseOri As Boolean = True
                For Each oSol As Solid In oriSolids
                    If Abs(oSol.Volume) > PRECISION AndAlso oSol.Volume < 0.0 Then
                        boolUseOri = False
                        Exit For
                    End If
                Next
                Dim iSolids() As Solid = Nothing
                If boolUseOri Then
                    iSolids = oriSolids
                Else
                    iSolids = CalcGeometry3D.CreateGeometries(doc, app, rvtElem)
                End If
                If iSolids Is Nothing OrElse iSolids.Length = 0 Then Continue For
                '判断facetrevit是否满足要求
                If IsSlopeTF(iSolids) Then Continue For
                'Solid参与重叠的方案直接参与完全扣减
                For Each subSol As Solid In iSolids
                    If unionTFSolid Is Nothing Then
                        ReDim unionTFSolid(0)
                    Else
                        ReDim Preserve unionTFSolid(unionTFSolid.Length)
                    End If
                    unionTFSolid(unionTFSolid.Length - 1) = subSol
                Next
            Catch ex As Exception
            End Try
        Next

        If Not unionTFSolid Is Nothing AndAlso unionTFSolid.Length > 0 Then
            Dim curTFSolid As Solid = Intersect.GetUnionSolid(unionTFSolid)
            If Not curTFSolid Is Nothing Then
                Dim crossVol As Solid = Intersect.GetIntersectSolid(diffSolid, curTFSolid)
                If Not crossVol Is Nothing Then
                    ' Cubic feet to cubic millimetres, as in the worker above.
                    tfGeoVolume += crossVol.Volume * 304.8 * 304.8 * 304.8
                    '记录交叉的体积
                    If Not unionTFSolid Is Nothing Then
                        For Each geoSol As Solid In unionTFSolid
                            If crossTFSolids Is Nothing Then
                                ReDim crossTFSolids(0)
                            Else
                                ReDim Preserve crossTFSolids(crossTFSolids.Length)
                            End If
                            crossTFSolids(crossTFSolids.Length - 1) = geoSol
                        Next
                    End If
                End If
            End If
            ' Removing the union makes later categories measure against what is left.
            Dim differPart As Solid = Intersect.GetDifferenceSolid(diffSolid, curTFSolid)
            If Not differPart Is Nothing Then
                diffSolid = differPart
            End If
        End If
        Return tfGeoVolume
    End Function

    '专用加强柱尺寸部分扣减
    Public Function GetZJcrossVolume(ByVal curTFSolid As Solid,
                                     ByVal colCrossZJ As Collection,
                                     ByRef crossTFSolids() As Solid,
                                     ByRef crossTFandZJSolids() As Solid) As Double
        ' A null solid or an empty column collection gives zero and leaves both arrays as they
        ' are.
        If curTFSolid Is Nothing OrElse colCrossZJ Is Nothing OrElse colCrossZJ.Count = 0 Then Return 0.0
        Dim dedVolume As Double = 0.0
        '标记3D的tf体积
        Dim diffSolid As Solid = curTFSolid
        Dim unionTFSolid As Solid = Nothing
        If Not crossTFSolids Is Nothing AndAlso crossTFSolids.Length > 0 Then
            ' Subtracting the earlier overlaps first keeps volume that was already deducted from
            ' being counted again here. If the union or the difference fails, the full solid is
            ' used.
            unionTFSolid = Intersect.GetUnionSolid(crossTFSolids)
            If Not unionTFSolid Is Nothing Then
                Dim differPart As Solid = Intersect.GetDifferenceSolid(diffSolid, unionTFSolid)
                If Not differPart Is Nothing Then diffSolid = differPart
            End If
            '记录交叉的体积
            For Each geoSol As Solid In crossTFSolids
                If crossTFandZJSolids Is Nothing Then
                    ReDim crossTFandZJSolids(0)
                Else
                    ReDim Preserve crossTFandZJSolids(crossTFandZJSolids.Length)
                End If
                crossTFandZJSolids(crossTFandZJSolids.Length - 1) = geoSol
            Next
        End If
        ' Collection is 1-based, so Item(1) is the first column element. It is passed along with
        ' the whole collection to build one union.
        Dim unionCrossZJGeo As Solid = Intersect.GetUnionSolid(CType(colCrossZJ.Item(1), Element), colCrossZJ)
        If Not unionCrossZJGeo Is Nothing Then
            Dim zjCrossSol As Solid = Intersect.GetIntersectSolid(diffSolid, unionCrossZJGeo)
            If Not zjCrossSol Is Nothing Then
                ' Multiplying by 0.3048³ turns cubic feet into cubic metres, so 1 ft³ becomes
                ' about 0.0283168 m³.
                dedVolume = zjCrossSol.Volume * 0.3048 * 0.3048 * 0.3048
                '记录交叉的体积
                If crossTFandZJSolids Is Nothing Then
                    ReDim crossTFandZJSolids(0)
                Else
                    ReDim Preserve crossTFandZJSolids(crossTFandZJSolids.Length)
                End If
                crossTFandZJSolids(crossTFandZJSolids.Length - 1) = zjCrossSol
            End If
        End If
        Return dedVolume
    End Function
    ''' <summary>
    ''' 获取坑的厚度、外扩宽度
    ''' </summary>
    Public Shared Sub GetFoundationDcParam(ByVal foundationElem As Element, ByRef ply As Integer, ByRef extendWidth As Integer, Optional ByRef retrieveDcElem As Element = Nothing)
        ' The reference parameter holds element ids separated by semicolons. This overload uses
        ' only the first one, so "12345;67890" looks up id 12345.
        Dim dcRefElemId As String = RevitDBOClass.GetProperValue(foundationElem, m_doc, "dc_ref_elem_id")
        If dcRefElemId Is Nothing OrElse dcRefElemId.Length = 0 Then
            Exit Sub
        End If
        Dim dcRefElemIdSplitResult As String() = dcRefElemId.Split(";"c)
        ' CInt throws when the first segment is not an integer, and nothing here catches it.
        Dim eleID As New ElementId(CInt(dcRefElemIdSplitResult(0)))
        Dim ele As Element = m_doc.GetElement(eleID)
        If ele Is Nothing Then Exit Sub
        ' The values are read only when the referenced element's type_name matches the literal.
        ' Otherwise ply, extendWidth and retrieveDcElem keep what the caller passed.
        If RevitDBOClass.GetProperValue(ele, m_doc, "type_name") = "电梯井" Then
            If RevitDBOClass.GetProperValue(ele, m_doc, "dc_extend_width") IsNot Nothing AndAlso RevitDBOClass.GetProperValue(ele, m_doc, "dc_extend_width").Length > 0 Then
                ' extendWidth is set only when dc_extend_width is present and not empty.
                extendWidth = CInt(RevitDBOClass.GetProperValue(ele, m_doc, "dc_extend_width"))
            End If
            For Each para As Parameter In ele.Parameters
                ' The thickness is the first parameter whose built-in id equals this number. Its
                ' value in feet becomes whole millimetres through CInt, so 0.5 ft gives 152.4,
                ' which becomes 152.
                If CInt(CType(para.Definition, InternalDefinition).BuiltInParameter) = -1001900 Then
                    ply = CInt(para.AsDouble * 304.8)
                    Exit For
                End If
            Next
            retrieveDcElem = ele
        End If
    End Sub

    ''' <summary>
    ''' 获取坑的厚度及关联的电梯井图元
    ''' </summary>
    Public Shared Sub GetFoundationDcParam(ByVal foundationElem As Element, ByRef ply As Integer, ByRef colCurDcElem As Collection)
        ' This overload reads every id in the list, not just the first, and it keeps all matching
        ' elements.
        Dim dcRefElemId As String = RevitDBOClass.GetProperValue(foundationElem, m_doc, "dc_ref_elem_id")
        If dcRefElemId Is Nothing OrElse dcRefElemId.Length = 0 Then
            Exit Sub
        End If
        ' The collection is created only when the reference parameter has a value. Otherwise the
        ' caller's colCurDcElem reference is left untouched.
        colCurDcElem = New Collection
        Dim dcRefElemIdSplitResult() As String = dcRefElemId.Split(";"c)
        For Each str As String In dcRefElemIdSplitResult
            ' Each segment goes through CInt, so an empty segment such as one left by a trailing
            ' semicolon throws out of the sub.
            Dim eleID As New ElementId(CInt(str))
            Dim ele As Element = m_doc.GetElement(eleID)
            If ele Is Nothing Then Continue For
            ' Here the type is read with GetPropertyValue, with the document as the last argument,
            ' not GetProperValue as above.
            If RevitDBOClass.GetPropertyValue(ele, "type_name", m_doc) = "电梯井" Then
                colCurDcElem.Add(ele)
            End If
        Next
        ' ply comes only from the first matching element, found with the same built-in id test as
        ' the other overload. Later matches add nothing to it.
        If colCurDcElem.Count > 0 Then
            Dim para As Parameter
            For Each para In colCurDcElem.Item(1).Parameters
                If CInt(CType(para.Definition, InternalDefinition).BuiltInParameter) = -1001900 Then
                    ply = CInt(para.AsDouble * 304.8)
                    Exit For
                End If
            Next
        End If


    End Sub

End Class
