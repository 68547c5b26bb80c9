' Methods of the DLCTClass partial class that work on a foundation element dljc in a Revit
' document. They measure the thickest crossing MTJ, merge the element's solids and sort that
' solid's faces into groups. They also measure how much of the element's plan outline is covered
' by crossing MTJ, ZJ and JCL elements. Each method reads geometry and elevations through m_doc
' and m_app. Results are returned or appended to caller-supplied arrays, and
' GetFSXSPerimeterByEntity also adds to two ByRef totals.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CadLib.BaseObject
Imports CPTCalc.FindingLogicClass
Imports ElevationLib
Imports LORVIFENConstruction.RevitClass
Imports CadLib
Imports CptLib.DrawingRoom
Imports GraphicsMathLib
Imports GraphicsMathLib.AuxOverLayClass

Partial Public Class DLCTClass
    Inherits BasicClass

    '获取DLJC最厚MTJ的厚度
    Private Function GetThickestMtjDcPly(ByVal dljc As Autodesk.Revit.DB.Element, ByVal colCrossMtj As Microsoft.VisualBasic.Collection) As Double
        ' Returns the largest overlap value reported by BaseGraphy.IsCross between dljc's
        ' elevation range and each crossing MTJ's range, or 0 when no MTJ is given or none
        ' crosses.
        If colCrossMtj Is Nothing OrElse colCrossMtj.Count = 0 Then Return 0
        Dim MtjThick As Double = 0
        Dim JCDCUp As Double = 0
        Dim JCDCDown As Double = 0
        ' JCDCUp and JCDCDown hold dljc's top and bottom elevations, and every MTJ in the loop is
        ' compared against them.
        ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, dljc, JCDCUp, JCDCDown)
        Dim MTJDcUp As Double = 0
        Dim MTJDcDown As Double = 0
        Dim MTJDcSum As Double = 0
        Dim Sum As Double = 0
        For Each MtjObj As Autodesk.Revit.DB.Element In colCrossMtj
            ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, MtjObj, MTJDcUp, MTJDcDown)
            ' MTJDcSum is declared outside the loop, so each MTJ's value comes only from this
            ' call.
            GetFoundationDcParam(MtjObj, MTJDcSum)
            ' Lowers the MTJ's bottom by MTJDcSum, so the range compared with dljc includes that
            ' extra depth below the element's own bottom.
            MTJDcDown -= MTJDcSum
            ' IsCross writes its result into Sum, and only crossing MTJs contribute to the
            ' maximum.
            If BaseGraphy.IsCross(JCDCUp, JCDCDown, MTJDcUp, MTJDcDown, Sum) Then
                MtjThick = Math.Max(MtjThick, Sum)
            End If
        Next
        Return MtjThick
    End Function

    '分析地梁承台涂黑的面
    Private Function GetDLJCZMBrushFaces(ByVal dljc As Autodesk.Revit.DB.Element) As Autodesk.Revit.DB.FaceArray
        ' Collects the solid faces that are not horizontal and that share an edge with the
        ' element's bottom outline. The result stays empty if any lookup along the way yields
        ' nothing.
        GetDLJCZMBrushFaces = New Autodesk.Revit.DB.FaceArray
        Dim topDownFaceData As Microsoft.VisualBasic.Collection = BaseGraphy.GetTopDownFaceEdges(m_doc, m_app, dljc)
        If topDownFaceData Is Nothing Then Exit Function

        ' The edge array is read from the first item of the first item of the collection from
        ' GetTopDownFaceEdges, so that nested layout is required.
        Dim edgeArr As Autodesk.Revit.DB.EdgeArray = CType(topDownFaceData(1), Microsoft.VisualBasic.Collection)(1)
        If edgeArr Is Nothing Then Exit Function
        ' The start Z of the first edge is taken as the element's bottom level and passed to
        ' GetTopestLowestFaceEdge together with edgeArr.
        Dim dljcBottomLoc As Double = edgeArr.Item(0).AsCurve().GetEndPoint(0).Z
        GetTopestLowestFaceEdge(dljc, , , edgeArr, dljcBottomLoc)
        If edgeArr Is Nothing OrElse edgeArr.Size = 0 Then Exit Function
        ' The element's solids are merged into one, so faces are matched against a single
        ' boundary.
        Dim mySolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(dljc))
        If mySolid Is Nothing Then Exit Function

        Dim cds As Autodesk.Revit.DB.CurveArray = CalcTransform.TransformEdgeArrayToCurveArray(edgeArr)
        If cds Is Nothing OrElse cds.Size = 0 Then Exit Function
        For Each cdc As Autodesk.Revit.DB.Curve In cds
            Dim ep As Autodesk.Revit.DB.XYZ = cdc.GetEndPoint(0)
            Dim epl As Autodesk.Revit.DB.XYZ = cdc.GetEndPoint(1)
            For Each face As Autodesk.Revit.DB.Face In mySolid.Faces
                Dim ecs As Autodesk.Revit.DB.CurveArray = CalcGeometry3D.GetFaceEdgesToCurveArray(face)
                If ecs Is Nothing OrElse ecs.Size = 0 Then Continue For
                Dim lowest As Boolean = False
                Dim sp As Autodesk.Revit.DB.XYZ = XYZ.Zero
                Dim epp As Autodesk.Revit.DB.XYZ = XYZ.Zero
                For Each ef As Autodesk.Revit.DB.Curve In ecs
                    sp = ef.GetEndPoint(0)
                    epp = ef.GetEndPoint(1)
                    ' A face counts as non-horizontal (flag lowest) once any edge's end points
                    ' differ in Z by more than PRECISION; horizontal faces are skipped.
                    If Math.Abs(sp.Z - epp.Z) > PRECISION Then
                        lowest = True
                        Exit For
                    End If
                Next
                If lowest Then
                    For Each ef As Autodesk.Revit.DB.Curve In ecs
                        sp = ef.GetEndPoint(0)
                        epp = ef.GetEndPoint(1)
                        ' Edges are matched in either direction, because the outline curve and the
                        ' face edge may run opposite ways.
                        If (ep.IsAlmostEqualTo(sp) AndAlso epl.IsAlmostEqualTo(epp)) OrElse (ep.IsAlmostEqualTo(epp) AndAlso epl.IsAlmostEqualTo(sp)) Then
                            GetDLJCZMBrushFaces.Append(face)
                            Exit For
                        End If
                    Next
                End If
            Next
        Next
    End Function

    '获取DLJC实体
    Private Function GetDLJCSolid(ByVal dljc As Autodesk.Revit.DB.Element) As Autodesk.Revit.DB.Solid
        ' Merges all solids of dljc into one through Intersect.GetUnionSolid. It returns Nothing
        ' when GetSolids gives no solids.
        Dim dljcSolids As Autodesk.Revit.DB.Solid() = CalcGeometry3D.GetSolids(dljc)
        Dim dljcSolid As Autodesk.Revit.DB.Solid = Nothing
        '合并体
        If dljcSolids IsNot Nothing AndAlso dljcSolids.Length > 0 Then
            dljcSolid = Intersect.GetUnionSolid(dljcSolids)
        End If
        Return dljcSolid
    End Function

    '获取地基承台上表面的模数面
    Public Function GetDLJCModuleFaces(ByVal dljc As Autodesk.Revit.DB.Element,
                                       ByVal bottomFaceArr As Autodesk.Revit.DB.FaceArray,
                                       ByVal sideAndBottomFaceArr As Autodesk.Revit.DB.FaceArray) As Autodesk.Revit.DB.FaceArray
        ' Sorts the union solid's faces. Upward-facing top faces are dropped, downward faces go to
        ' bottomFaceArr, and side faces go to the returned array. Both caller arrays receive
        ' appended faces, so they must be non-null and are not cleared.
        GetDLJCModuleFaces = New Autodesk.Revit.DB.FaceArray
        Dim mySolid As Autodesk.Revit.DB.Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(dljc))
        If mySolid Is Nothing Then Exit Function
        For Each face As Autodesk.Revit.DB.Face In mySolid.Faces
            If TypeOf face Is Autodesk.Revit.DB.PlanarFace Then
                ' The normal is sampled at UV (0.5, 0.5). For a planar face the normal is the same
                ' everywhere, so Z within PRECISION of 1 means the face points straight up.
                If Math.Abs(face.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z - 1) < PRECISION Then
                    ' 上顶面
                ElseIf Math.Abs(face.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    '承台底面
                    sideAndBottomFaceArr.Append(face)
                    ' A face pointing straight down is added to both bottomFaceArr and
                    ' sideAndBottomFaceArr but not to the result.
                    bottomFaceArr.Append(face)
                ElseIf Not (face.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(Autodesk.Revit.DB.XYZ.BasisZ) < Math.PI / 2) OrElse Math.Abs(face.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).AngleTo(Autodesk.Revit.DB.XYZ.BasisZ) - Math.PI / 2) <= 0.0001 Then
                    '侧面处理
                    GetDLJCModuleFaces.Append(face)
                    ' Faces whose normal is at least 90 degrees from BasisZ, or within 0.0001 rad
                    ' of 90, count as sides. A normal of (0, 0.6, -0.8) is about 143 degrees and
                    ' counts. A normal of (0, 0.6, 0.8) is about 37 degrees and matches no branch,
                    ' so upward-sloping faces are dropped.
                    sideAndBottomFaceArr.Append(face)
                End If
            Else
                ' Non-planar faces skip the normal test and go to both the side list and the
                ' result.
                sideAndBottomFaceArr.Append(face)
                GetDLJCModuleFaces.Append(face)
            End If
        Next
    End Function

    '求落在相交面域内的QFLS的覆盖GJP5的面积
    Private Function GetFSXSPerimeterByEntity(ByVal dljc As Autodesk.Revit.DB.Element, ByVal dljcAreaGraphy As GraphicsBlock, ByVal colCrossMtj As Microsoft.VisualBasic.Collection, ByVal colCrossZj As Microsoft.VisualBasic.Collection, ByVal colCrossJcl As Microsoft.VisualBasic.Collection, ByRef zjLen As Double, ByRef jclLen As Double) As Double
        ' Returns the length of dljc's outline edges covered by crossing MTJ elements of the
        ' foundation class. Along the way it adds covered lengths to jclLen and zjLen without
        ' resetting them, so the caller must initialise both.
        If colCrossMtj Is Nothing OrElse colCrossMtj.Count = 0 OrElse dljcAreaGraphy Is Nothing Then Return 0
        Dim len As Double = 0
        Dim dcUp As Double = 0
        Dim dcDown As Double = 0
        ElevationLib.MemoryProperDataClass.GetComponentElevation(m_doc, dljc, dcUp, dcDown)
        Dim colMtjTemp As New Microsoft.VisualBasic.Collection
        For Each mtjobj As Autodesk.Revit.DB.Element In colCrossMtj
            Dim uh As Double = 0
            Dim dh As Double = 0
            ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, mtjobj, uh, dh)
            Dim tempSum As Integer = 0
            ' Only MTJs whose absolute board heights overlap dljc's elevation range are considered
            ' further.
            If BaseGraphy.IsCross(dcUp, dcDown, uh, dh, tempSum) Then
                '筛选出构造MTJ
                Dim mtjCompo As Autodesk.Revit.DB.Element = Nothing
                ' An MTJ is kept only when GetFoundationDBFSParam returns a component for it.
                GetFoundationDBFSParam(mtjobj, mtjCompo)
                If mtjCompo IsNot Nothing Then
                    Dim areaGraphy As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(mtjobj)
                    If OverlayClass.IsOverGraphy(dljcAreaGraphy, areaGraphy) Then
                        Dim xsObj As New CptLib.OverObjClass
                        xsObj.obj = areaGraphy
                        ' The record stores dljc's own heights, not the MTJ's, together with the
                        ' MTJ's area outline and element id.
                        xsObj.upHeight = dcUp
                        xsObj.downHeight = dcDown
                        xsObj.id = mtjobj.Id.IntegerValue
                        colMtjTemp.Add(xsObj)
                    End If
                End If
            End If
        Next
        If colMtjTemp Is Nothing Then Return 0
        ' The element's area is split into its outline edges, and each edge is tested separately
        ' for coverage.
        Dim gjp5s As Microsoft.VisualBasic.Collection = BaseGraphy.TransAreaobjToLineObj(dljcAreaGraphy)
        If gjp5s Is Nothing OrElse gjp5s.Count = 0 Then Return 0
        For Each gjp5 As GraphicsBlock In gjp5s
            Dim colOverEdges As New Microsoft.VisualBasic.Collection
            For Each gjsObj As CptLib.OverObjClass In colMtjTemp
                Dim overEdges() As CadLib.GraphicsBlock = Nothing
                ' Each overlapping piece is stored as a group of four items: graphic, up height,
                ' down height and element id. The loops below walk col in steps of 4 on that
                ' layout.
                OverlayClass.GetOverObj1Graphy(CadObj, gjp5, gjsObj.obj, overEdges)
                If overEdges IsNot Nothing Then
                    For Each graph As GraphicsBlock In overEdges
                        colOverEdges.Add(graph)
                        colOverEdges.Add(gjsObj.upHeight)
                        colOverEdges.Add(gjsObj.downHeight)
                        colOverEdges.Add(gjsObj.id)
                    Next
                End If
            Next
            If colOverEdges.Count = 0 Then Continue For
            Dim col As Microsoft.VisualBasic.Collection = Nothing
            ' No selection filters are passed, so every covering element goes into col.
            GetOrderObjParamWithoutRepeat(gjp5, Nothing, Nothing, colOverEdges, col)
            If col Is Nothing OrElse col.Count = 0 Then Continue For
            For index As Integer = 1 To col.Count Step 4
                ' Entries with id 0 are skipped before GetElement is called, and only pieces from
                ' foundation-class elements add to len.
                If col.Item(index + 3) <> 0 Then
                    If m_doc.GetElement(New ElementId(CInt(col.Item(index + 3)))).ElementClassName _
                                                      = CalcFoundationClass.factory.getClassName Then
                        len += CType(col.Item(index), GraphicsBlock).CalcLen
                    End If
                End If
            Next
        Next

        ' ZJ and JCL records are appended to the same colMtjTemp. The second pass therefore sees
        ' the MTJ records again along with these.
        If colCrossZj IsNot Nothing AndAlso colCrossZj.Count > 0 Then
            For Each crossZjObj As Autodesk.Revit.DB.Element In colCrossZj
                Dim zjUp As Double = 0
                Dim zjDown As Double = 0
                Dim zj As CadLib.GraphicsBlock = Nothing
                ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, crossZjObj, zjUp, zjDown)
                ' A ZJ is recorded only if it has an area graphic that overlaps dljc's area, using
                ' its absolute pole heights.
                ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, crossZjObj, zj)
                If zj IsNot Nothing Then
                    If OverlayClass.IsOverGraphy(dljcAreaGraphy, zj) Then
                        Dim xsObj As New CptLib.OverObjClass
                        xsObj.obj = zj
                        xsObj.upHeight = zjUp
                        xsObj.downHeight = zjDown
                        xsObj.id = crossZjObj.Id.IntegerValue
                        colMtjTemp.Add(xsObj)
                    End If
                End If
            Next
        End If

        If colCrossJcl IsNot Nothing AndAlso colCrossJcl.Count > 0 Then
            For Each crossJclObj As Autodesk.Revit.DB.Element In colCrossJcl
                Dim sideUp As Double = 0
                Dim sideDown As Double = 0
                Dim sideObj As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossJclObj)
                If sideObj IsNot Nothing Then
                    ' When GetGirderXS is within 0.0001 of 1, the beam's heights come from
                    ' GetQFAbsoluteUDHeight. Otherwise they are built from its bounding box and
                    ' beam height.
                    If Math.Abs(GriderClass.GetGirderXS(sideObj, crossJclObj) - 1) < 0.0001 Then
                        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossJclObj, sideDown, sideUp)
                    Else
                        Dim bb As Autodesk.Revit.DB.BoundingBoxXYZ = crossJclObj.BoundingBox(m_doc.GetElement(crossJclObj.OwnerViewId))
                        ' Bounding box Z values are converted from feet to millimetres by 304.8.
                        Dim upHeight = bb.Max.Z * 304.8
                        Dim downHeight = bb.Min.Z * 304.8
                        Dim middleHeight As Double
                        middleHeight = (upHeight + downHeight) / 2
                        Dim Height As Integer
                        Height = 0
                        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, crossJclObj, Height, , m_app)
                        ' Sample: a box from Z 0 to 2 ft gives 0 and 609.6 mm, so the middle is
                        ' 304.8. A beam height of 400 gives sideUp = CInt(504.8) = 505 and
                        ' sideDown = CInt(104.8) = 105.
                        sideUp = CInt(middleHeight + Height / 2)
                        sideDown = CInt(middleHeight - Height / 2)
                        Dim addHeight As Double
                        ' The range is then shifted so sideDown equals dljc's top. With dcUp =
                        ' -100, addHeight is -205, which gives sideUp 300 and sideDown -100.
                        addHeight = dcUp - sideDown
                        sideUp += addHeight
                        sideDown += addHeight
                    End If
                    ' The beam's area outline is tested against the element's area. The stored
                    ' heights are the beam's computed range.
                    Dim crossObj As CadLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(crossJclObj)
                    If crossObj IsNot Nothing Then
                        If OverlayClass.IsOverGraphy(dljcAreaGraphy, crossObj) Then
                            Dim xsObj As New CptLib.OverObjClass
                            xsObj.obj = crossObj
                            xsObj.upHeight = sideUp
                            xsObj.downHeight = sideDown
                            xsObj.id = crossJclObj.Id.IntegerValue
                            colMtjTemp.Add(xsObj)
                        End If
                    End If
                End If
            Next
        End If

        Dim colParamsSel As New Microsoft.VisualBasic.Collection
        ' The foundation class name is passed as the selection filter and the beam class name as
        ' the auxiliary filter to GetOrderObjParamWithoutRepeat in this second pass.
        colParamsSel.Add(CalcFoundationClass.factory.getClassName, CalcFoundationClass.factory.getClassName)
        Dim colParamsAux As New Microsoft.VisualBasic.Collection
        colParamsAux.Add(CalcBeamClass.factory.getClassName, CalcBeamClass.factory.getClassName)

        For Each gjp5 As GraphicsBlock In gjp5s
            Dim colOverEdges As New Microsoft.VisualBasic.Collection
            For Each gjsObj As CptLib.OverObjClass In colMtjTemp
                Dim overEdges() As CadLib.GraphicsBlock = Nothing
                OverlayClass.GetOverObj1Graphy(CadObj, gjp5, gjsObj.obj, overEdges)
                If overEdges IsNot Nothing Then
                    For Each graph As GraphicsBlock In overEdges
                        colOverEdges.Add(graph)
                        colOverEdges.Add(gjsObj.upHeight)
                        colOverEdges.Add(gjsObj.downHeight)
                        colOverEdges.Add(gjsObj.id)
                    Next
                End If
            Next
            If colOverEdges.Count = 0 Then Continue For
            Dim col As Microsoft.VisualBasic.Collection = Nothing
            GetOrderObjParamWithoutRepeat(gjp5, colParamsSel, colParamsAux, colOverEdges, col)
            If col Is Nothing OrElse col.Count = 0 Then Continue For
            For index As Integer = 1 To col.Count Step 4
                ' Pieces from beam-class elements add to jclLen. Pieces from grillage beam, pile
                ' cap, standard body or step foundation classes add to zjLen. Any other class adds
                ' nothing.
                If col.Item(index + 3) = 0 Then Continue For
                Dim type As String = m_doc.GetElement(New ElementId(CInt(col.Item(index + 3)))).ElementClassName
                If type = CalcBeamClass.factory.getClassName Then
                    jclLen += CType(col.Item(index), GraphicsBlock).CalcLen
                    Continue For
                ElseIf type = CalcGrillageBeamClass.factory.getClassName OrElse
                    type = CalcPileCapClass.factory.getClassName OrElse
                    type = CalcStandardBodyClass.factory.getClassName OrElse
                    type = CalcStepFoundationClass.factory.getClassName Then
                    zjLen += CType(col.Item(index), GraphicsBlock).CalcLen
                    Continue For
                End If

            Next
        Next

        ' Only the first pass adds to len; the second pass changes only the ByRef totals.
        Return len
    End Function

End Class
