' Computes finish-layer quantities for the current element: Calc sets position values and then
' CalcFace derives three measurements from the element's geometry, namely a merged bottom-polygon
' area with its perimeter, a sum of vertical and curved face areas, and a projected area chosen by
' element kind. CalcFace then walks the rule names configured for the current type, fills one
' CalcResult per name from those measurements or from a rule-specific CheckFace search, and stores
' the results keyed by rule name. When quantity rules are enabled, that collection is passed to
' the item, list and enterprise result builders. Face areas that Revit reports in square feet are
' converted with 304.8 squared before they are summed or compared.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BaseControlLib.FileOperate
Imports CadLib
Imports ComponentLib
Imports ComponentProper
Imports CptLib
Imports Func
Imports GraphicsMathLib
Imports LockClass
Imports RevitLib
Imports System.Windows
Imports System.Windows.Forms
Imports SqlDB.AccessFunc
Imports ElevationLib

''' <summary>
''' 饰面
''' </summary>
''' <remarks></remarks>
Public Class FaceClass
    Inherits BaseGraphy

    Public Shared MFno As Integer = 937

    ''' <summary>
    ''' Entry point for one element: position values are set first, then the face quantities are
    ''' measured and emitted.
    ''' </summary>
    Public Overrides Sub Calc()
        SetPosValue(True)

        CalcFace()
    End Sub

    ''' <summary>
    ''' All measurements are taken once, before the rule loop, and each is scaled as it is copied
    ''' into a result: areas are divided by 1000 twice and the perimeter once, so 2,500,000 becomes
    ''' 2.5 and 12,000 becomes 12.
    ''' </summary>
    Private Sub CalcFace()
        Dim olivbAreaBottom = 0.0
        Dim RR As Double = 0.0
        ' RR is passed by reference and receives the perimeter of the last merged polygon group;
        ' it stays 0 when no union is built, which makes the perimeter case below report zero.
        olivbAreaBottom = CalcPolygonSSBottomArea(OtherBase.GetBottomFace(curEle), RR)
        Dim bottomArea As Double = GetFacedeArea(curEle)

        Dim projectiveBottomArea As Double = GetProjectiveFacedeArea(curEle)

        '初始化计算规则名称 
        Dim classnamecount As Collection = GetClassnameCount(MemoryProperDataClass.CurType)

        ' Results are keyed by rule name in a VB Collection, so a rule name that appears twice in
        ' classnamecount would make Add throw.
        Dim CalcResultRecords As New Collection
        Dim RuleClassName As String = MemoryProperDataClass.CurType

        Dim qdstr = String.Empty
        ' Characteristic text is assembled in a fixed order: the element's generic
        ' characteristics, then one property read from the element's type, then annotations; every
        ' result for this element shares the same text.
        Dim strCharacteristic As String = ""
        '添加所有构件有可能存在的特征信息
        AddCharacteristic(curEle, strCharacteristic)
        ' The property is read from the element's type rather than the instance, and the same
        ' encoded name is reused as the characteristic label.
        Dim xx As String = RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId()), Func.rgb(140, 17, 130, 52, 79, 57, 62), PubModule.m_doc)
        AddCharacteristic(Func.rgb(140, 17, 130, 52, 79, 57, 62), xx, strCharacteristic)
        AddAnnotation(curEle, strCharacteristic)

        ' Each configured rule name yields at most one result. The four fixed names take their
        ' value from the measurements above, but only fill formula and result when user-defined
        ' rules are on; any other name goes through a CheckFace looked up by type name plus rule
        ' name.
        For Each classname As String In classnamecount
            Dim fm As New CptLib.CalcResult
            fm.characteristic = strCharacteristic

            fm.remark = GetRemark(curEle, curValue.cptClass, classname)

            Select Case classname
                Case Func.rgb(175, 37498)
                    If PubModule.IsUserDefineRule Then
                        fm.formula = CTDbl(olivbAreaBottom / 1000 / 1000)
                        fm.result = olivbAreaBottom / 1000 / 1000
                    End If
                    ' For the fixed cases, deduction checks receive the whole element, with an
                    ' empty collection as the second argument.
                    GetDedectionsCheckContent(Me.curEle, New Collection, ElevationLib.MemoryProperDataClass.CurType, classname, fm)
                    CalcResultRecords.Add(fm, classname)
                Case Func.rgb(184, 37514) '表面积
                    If PubModule.IsUserDefineRule Then

                        fm.formula = CTDbl(bottomArea / 1000 / 1000)
                        fm.result = bottomArea / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(Me.curEle, New Collection, ElevationLib.MemoryProperDataClass.CurType, classname, fm)
                    CalcResultRecords.Add(fm, classname)
                Case Func.rgb(184, 37530) '投影面积
                    If PubModule.IsUserDefineRule Then
                        fm.formula = CTDbl(projectiveBottomArea / 1000 / 1000)
                        fm.result = projectiveBottomArea / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(Me.curEle, New Collection, ElevationLib.MemoryProperDataClass.CurType, classname, fm)
                    CalcResultRecords.Add(fm, classname)
                Case Func.rgb(184, 37550) '表面周长
                    If PubModule.IsUserDefineRule Then
                        fm.formula = CTDbl(RR / 1000)
                        fm.result = (RR / 1000)
                    End If
                    ' A perimeter of zero or less is stored as an empty formula and 0.0 before the
                    ' deduction check, so a missing union never produces a negative entry.
                    If fm.result <= 0 Then
                        fm.formula = ""
                        fm.result = 0.0
                    End If
                    GetDedectionsCheckContent(Me.curEle, New Collection, ElevationLib.MemoryProperDataClass.CurType, classname, fm)
                    CalcResultRecords.Add(fm, classname)
                Case Else
                    ' The lookup key concatenates the current type name and the rule name with no
                    ' separator.
                    Dim key = RuleClassName & classname
                    Dim checkface As CptLib.CheckFace = GetCheckFaceValue(key)
                    If checkface IsNot Nothing Then
                        Dim areaTotal As Double = 0
                        ' GetCheckFace returns the matching faces and accumulates their total area
                        ' in areaTotal by reference; a result is recorded only when at least one
                        ' face comes back, so a rule with no match leaves no entry.
                        Dim col As Collection = GetCheckFace(PubModule.m_doc, curEle, checkface, areaTotal)
                        If col IsNot Nothing AndAlso col.Count <> 0 Then
                            ' The formula text is built from the matched faces, while the result
                            ' uses the accumulated total scaled down by 1000 twice.
                            Dim formula = GetArea(col)
                            fm.formula = formula
                            fm.result = (areaTotal / 1000 / 1000)
                            ' Here deduction checks run against the matched faces rather than the
                            ' whole element.
                            GetDedectionsCheckContent(col, New Collection, ElevationLib.MemoryProperDataClass.CurType, classname, fm)
                            CalcResultRecords.Add(fm, classname)
                        End If
                    End If
            End Select
        Next

        ' Quantity rule processing runs after the loop, so each step sees the complete result
        ' collection.
        If PubModule.isQDDERule Then
            Me.GetParamResult()
            '总定额子目
            GetItemResult(CalcResultRecords, Mode.ZDYDE)

            '总清单子目
            GetItemResult(CalcResultRecords, Mode.ZDYQD)

            GetQDResult(CalcResultRecords, CalcResultRecords)

            GetEnterpriseResult(CalcResultRecords)
        End If
    End Sub

    ''' <summary>
    ''' 计算饰面模型三维面积
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFacedeArea(ByVal elem As Element) As Double
        ' Sums faces of every solid of the element at fine detail. A planar face counts only when
        ' the normal at its parametric midpoint has a Z of exactly zero, meaning a vertical face,
        ' and is measured through a 2D projection into the face's own frame. A non-planar face
        ' counts in full whatever its orientation. Returns 0 when no solids are found.
        Dim solids = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then Return 0
        Dim bottomArea As Double = 0
        For Each solid As Solid In solids
            If solid.Faces.Size > 0 Then
                For Each face As Face In solid.Faces
                    CalcGeometry3D.GetFaceEdgesToCurveArray(face)
                    If TypeOf face Is PlanarFace Then
                        ' The strict comparisons drop any planar face whose normal has even a tiny
                        ' vertical component, so a nearly vertical face with a normal Z of 1e-9 is
                        ' excluded.
                        If face.ComputeNormal(New UV(0.5, 0.5)).Z < 0 OrElse face.ComputeNormal(New UV(0.5, 0.5)).Z > 0 Then
                            Continue For
                        End If
                        Dim spt = CType(Nothing, Line)
                        Dim ept = CType(Nothing, Line)
                        Dim originpt = CType(Nothing, XYZ)
                        Dim xAxis = CType(Nothing, XYZ)
                        Dim yAxis = CType(Nothing, XYZ)
                        Dim str1 = m_dicParaXY(7)
                        ' GetRelativeCoordinate fills the five ByRef values, which
                        ' Transform3DTo2DGraphy then uses to flatten the face; a Nothing graphic
                        ' adds nothing.
                        Call CalcGeometry3D.GetRelativeCoordinate(face, spt, ept, originpt, xAxis, yAxis, str1)
                        Dim tmpgra = CalcGeometry3D.Transform3DTo2DGraphy(face, spt, ept, originpt, xAxis, yAxis, str1)
                        If tmpgra IsNot Nothing Then
                            bottomArea += tmpgra.CalcArea()
                        End If
                    Else
                        ' face.Area is in square feet; multiplying by 304.8 squared converts it to
                        ' square millimetres, so 1 sq ft becomes 92,903.04.
                        bottomArea += face.Area * 304.8 * 304.8
                    End If
                Next
            End If
        Next
        Return bottomArea
    End Function

    ''' <summary>
    ''' 获取面层面积
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetProjectiveFacedeArea(ByVal elem As Element) As Double
        ' Picks one projected area per element kind instead of summing. Walls use the exterior
        ' side face, elements with a straight location line use the largest planar face facing
        ' across that line, and curved location lines use the largest non-planar face. Other
        ' elements use the largest qualifying face, filtered by midlines when there are any.
        Dim solids As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then Return 0
        Dim bottomArea As Double = 0 '单位：平米
        If TypeOf elem Is Wall Then
            Dim sideFace As Face = CalcGeometry3D.GetWallExteriorSideFace(elem)
            ' The exterior face area is converted from square feet to square millimetres; if no
            ' exterior face is found the result stays 0.
            If sideFace IsNot Nothing Then bottomArea += sideFace.Area * 304.8 * 304.8
        Else
            If (Not (elem.Location Is Nothing)) AndAlso (TypeOf elem.Location Is LocationCurve) Then
                Dim curve As Curve = CType(curEle.Location, LocationCurve).Curve
                If TypeOf curve Is Line Then    '如果地板、天花板等构件的路径线为直线
                    ' dir is horizontal and perpendicular to the path: a path along X, (1,0,0),
                    ' crossed with Z gives (0,-1,0).
                    Dim dir As XYZ = CType(curve, Line).Direction.CrossProduct(XYZ.BasisZ).Normalize   '地板、天花板等构件路径线方向向量与垂直于Z轴向量的叉乘)
                    For Each solid As Solid In solids
                        If solid.Faces.Size > 0 Then
                            For Each face As Face In solid.Faces
                                If TypeOf face Is PlanarFace Then
                                    ' A near-zero cross product means the face normal is parallel
                                    ' or antiparallel to dir, so the faces on both sides of the
                                    ' path qualify, and only the larger of their areas is kept.
                                    If face.ComputeNormal(New UV(0.5, 0.5)).CrossProduct(dir).GetLength < GeometryMath.Precision2 Then
                                        Dim spt = CType(Nothing, Line)
                                        Dim ept = CType(Nothing, Line)
                                        Dim originpt = CType(Nothing, XYZ)
                                        Dim xAxis = CType(Nothing, XYZ)
                                        Dim yAxis = CType(Nothing, XYZ)
                                        Dim str1 = m_dicParaXY(7)
                                        Call CalcGeometry3D.GetRelativeCoordinate(face, spt, ept, originpt, xAxis, yAxis, str1)
                                        Dim tmpgra = CalcGeometry3D.Transform3DTo2DGraphy(face, spt, ept, originpt, xAxis, yAxis, str1)
                                        If tmpgra IsNot Nothing Then
                                            Dim tmparea = tmpgra.CalcArea()
                                            If bottomArea < tmparea Then bottomArea = tmparea
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                Else
                    ' For curved paths only non-planar faces are considered; planar faces fall
                    ' into the empty branch and are ignored, and the single largest curved face
                    ' supplies the area.
                    Dim cursolidface As Face = Nothing
                    For Each solid As Solid In solids
                        If solid.Faces.Size > 0 Then
                            For Each face As Face In solid.Faces
                                If TypeOf face Is PlanarFace Then
                                Else
                                    If cursolidface Is Nothing OrElse face.Area > cursolidface.Area Then cursolidface = face
                                End If
                            Next
                        End If
                    Next
                    If cursolidface IsNot Nothing Then bottomArea += cursolidface.Area * 304.8 * 304.8
                End If
            Else
                Dim midline As New List(Of Curve)
                ' GetMidLine1 fills midline by reference and also returns a list; the emptiness
                ' check reads midline, while the LineInfo records are built from the returned
                ' list.
                Dim xx As List(Of Curve) = GetMidLine1(curEle, midline)

                If midline.Count > 0 Then
                    Dim lineinfoColrec As New Collection
                    For Each line In xx
                        ' Each LineInfo stores both endpoints, their midpoint and the
                        ' start-minus-end vector, which is not normalised.
                        Dim lineinfo As New LineInfo
                        Dim sp = line.GetEndPoint(0)
                        Dim ep = line.GetEndPoint(1)
                        lineinfo.spt = sp
                        lineinfo.ept = ep
                        lineinfo.orgin = (sp + ep) / 2
                        lineinfo.direction = sp - ep
                        lineinfoColrec.Add(lineinfo)
                    Next

                    For Each solid As Solid In solids
                        If solid.Faces.Size > 0 Then
                            For Each face As Face In solid.Faces
                                If TypeOf face Is PlanarFace Then
                                    Dim pfFace As PlanarFace = CType(face, PlanarFace)
                                    ' Planar faces whose normal has a vertical component above
                                    ' 0.01 are skipped, a looser tolerance than the exact-zero
                                    ' test used in the other branches.
                                    If Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z) > 0.01 Then Continue For

                                    Dim IsContinue As Boolean = True
                                    ' A face is excluded when both endpoints of any one midline
                                    ' lie within 0.0001 of it, so a face that contains a midline
                                    ' is never taken as the projection.
                                    For Each lineinfo As LineInfo In lineinfoColrec
                                        Dim dis = CalcGeometry3D.CalcPointToFaceDistance(pfFace, lineinfo.orgin + XYZ.BasisZ * pfFace.Origin.Z)
                                        If (CalcGeometry3D.GetPointToPlanarFace(lineinfo.spt, CType(face, PlanarFace)) < 0.0001 AndAlso CalcGeometry3D.GetPointToPlanarFace(lineinfo.ept, CType(face, PlanarFace)) < 0.0001) Then
                                            IsContinue = False
                                            Exit For
                                        End If
                                    Next

                                    If IsContinue Then
                                        Dim spt = CType(Nothing, Line)
                                        Dim ept = CType(Nothing, Line)
                                        Dim originpt = CType(Nothing, XYZ)
                                        Dim xAxis = CType(Nothing, XYZ)
                                        Dim yAxis = CType(Nothing, XYZ)
                                        Dim str1 = m_dicParaXY(7)
                                        Call CalcGeometry3D.GetRelativeCoordinate(face, spt, ept, originpt, xAxis, yAxis, str1)
                                        Dim tmpgra = CalcGeometry3D.Transform3DTo2DGraphy(face, spt, ept, originpt, xAxis, yAxis, str1)
                                        If tmpgra IsNot Nothing Then
                                            Dim tmparea = tmpgra.CalcArea()
                                            If bottomArea < tmparea Then
                                                bottomArea = tmparea
                                            End If
                                        End If
                                    End If

                                Else
                                    ' A non-planar face replaces the value only when it is larger.
                                    Dim tmpArea = face.Area * 304.8 * 304.8
                                    If bottomArea < tmpArea Then
                                        bottomArea = tmpArea
                                    End If
                                End If
                            Next
                        End If
                    Next

                Else

                    ' With no midlines, vertical planar faces (normal Z exactly zero) and every
                    ' non-planar face compete, and the largest single area is returned.
                    For Each solid As Solid In solids
                        If solid.Faces.Size > 0 Then
                            For Each face As Face In solid.Faces
                                If TypeOf face Is PlanarFace Then
                                    CalcGeometry3D.GetFaceEdgesToCurveArray(face)
                                    If face.ComputeNormal(New UV(0.5, 0.5)).Z < 0 OrElse face.ComputeNormal(New UV(0.5, 0.5)).Z > 0 Then
                                        Continue For
                                    End If
                                    Dim spt = CType(Nothing, Line)
                                    Dim ept = CType(Nothing, Line)
                                    Dim originpt = CType(Nothing, XYZ)
                                    Dim xAxis = CType(Nothing, XYZ)
                                    Dim yAxis = CType(Nothing, XYZ)
                                    Dim str1 = m_dicParaXY(7)
                                    Call CalcGeometry3D.GetRelativeCoordinate(face, spt, ept, originpt, xAxis, yAxis, str1)
                                    Dim tmpgra = CalcGeometry3D.Transform3DTo2DGraphy(face, spt, ept, originpt, xAxis, yAxis, str1)
                                    If tmpgra IsNot Nothing Then
                                        Dim tmparea = tmpgra.CalcArea()
                                        If bottomArea < tmparea Then
                                            bottomArea = tmparea
                                        End If
                                    End If
                                Else
                                    Dim tmpArea = face.Area * 304.8 * 304.8
                                    If bottomArea < tmpArea Then
                                        bottomArea = tmpArea
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If

            End If
        End If
        Return bottomArea
    End Function

    ''' <summary>
    ''' 获取底面面积POLYGONSS
    ''' </summary>
    ''' <param name="colBottomFace"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CalcPolygonSSBottomArea(ByVal colBottomFace As Collection, ByRef faceLen As Double) As Double
        ' Null or empty input returns 0 and leaves faceLen unchanged.
        If colBottomFace Is Nothing OrElse colBottomFace.Count = 0 Then Return 0
        Dim bottomArea As Double = 0


        If colBottomFace IsNot Nothing AndAlso colBottomFace.Count > 0 Then
            Dim gbd As New GraphicsBlockDataClass
            ' colBottomFace holds collections of faces; every face is turned into outline graphics
            ' and drawn into one shared block, so outlines from different faces are merged
            ' together.
            For Each oneface As Collection In colBottomFace
                For Each face As Face In oneface
                    CalcGeometry3D.GetFaceEdgesToLineArc(face)
                    Dim arrGraph As CadLib.GraphicsBlock() = Nothing
                    CalcTransform.TransformFaceToAreaGraphy(face, arrGraph)
                    If arrGraph IsNot Nothing Then
                        For Each gra In arrGraph
                            gbd.DrawObj(gra, 1)
                        Next
                    End If
                Next
            Next

            Dim colPolygon As Collection() = Nothing
            Dim colPolygon_o As Collection() = Nothing

            Dim cc As New CloseClassNew
            ' Duplicate drawn objects are removed before the block's keys and data are handed to
            ' the closed-area search.
            gbd.DelSameObj()
            cc.SetData(gbd.Tkeylist, gbd.BlockInfoDic)
            ' GetMaxCloseArea fills colPolygon by reference; with no polygons the area is 0 and
            ' faceLen keeps its incoming value.
            cc.GetMaxCloseArea(colPolygon, colPolygon_o)

            Dim unionn As UnionBlock = Nothing

            If colPolygon Is Nothing Then Return 0

            ' Each polygon group is unioned and its area added, so two groups whose unions measure
            ' 3 and 4 give 7.
            For Each col As Collection In colPolygon
                cc.UnionPsToUnion(col, unionn)

                If unionn IsNot Nothing Then
                    bottomArea += unionn.CalcArea()
                End If
            Next
            ' faceLen comes from the last polygon group's union, not a sum over all polygon
            ' groups; it keeps its incoming value when that union is not built.
            If unionn IsNot Nothing Then faceLen = unionn.CalcLen()
        End If


        Return bottomArea
    End Function

    ''' <summary>
    ''' 计算饰面的底面积
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetBottomArea(ByVal elem As Element) As Double
        ' Measures how much of the downward-facing planar faces other geometry overlaps. A planar
        ' face qualifies when its normal at the parametric midpoint is within 60 degrees of
        ' straight down, so a flat underside (0 degrees) or a 45-degree slope counts and a
        ' vertical face (90 degrees) does not.
        Dim solids = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
        ' Returns 0 when the element yields no solids.
        If solids Is Nothing OrElse solids.Length = 0 Then Return 0
        Dim bottomArea As Double = 0
        Dim index = 0
        Dim newSolids As Solid() = solids
        For Each solid As Solid In solids
            Dim col As New Collection
            For Each face As Face In solid.Faces
                If TypeOf face Is PlanarFace Then
                    If CType(face, PlanarFace).ComputeNormal(New UV(0.5, 0.5)).AngleTo(-XYZ.BasisZ) < (60 / 180 * Math.PI) Then
                        Dim arrGraph As GraphicsWithHole() = Nothing
                        CalcTransform.TransformFaceToAreaGraphy(face, arrGraph)

                        ' For each solid a difference solid is taken, and the faces
                        ' GetNeedDedctionFace1 reports for the qualifying face are projected. Each
                        ' projected graphic adds its full area once for every bottom graphic it
                        ' overlaps, not just the overlapping portion.
                        For Each sol As Solid In solids
                            solid = Intersect.GetDifferenceSolidNotTry(sol, solid)
                            If solid IsNot Nothing Then
                                Dim colFaceNeedDedu = GetNeedDedctionFace1(face, solid)

                                For Each tmpface As Face In colFaceNeedDedu
                                    Dim arrGraph2 As GraphicsWithHole() = Nothing
                                    CalcTransform.TransformFaceToAreaGraphy(tmpface, arrGraph2)

                                    If arrGraph2 IsNot Nothing Then
                                        For Each gra1 As GraphicsWithHole In arrGraph2
                                            For Each gra2 As GraphicsWithHole In arrGraph
                                                If OverlayClass.IsOverGraphy1(gra1.areaObj, gra2.areaObj) Then
                                                    '如果相交
                                                    bottomArea += gra1.CalcArea()
                                                End If
                                            Next
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Next

            newSolids.Initialize()
            solids.CopyTo(newSolids, index)
            solids = newSolids
            index = index + 1
        Next
        Return bottomArea
    End Function


End Class
