' Builds Revit geometry from CAD outlines and gathers element centerlines for a level.
' ApendCreateMTJ1 converts CAD polyline and arc pieces (millimetres) into Revit curves (feet). It
' extrudes a probe solid from them to find, and optionally delete, overlapping elements, then
' creates a foundation slab inside a transaction. GetBoradPartGraphy works purely on CAD shapes:
' it produces a line or arc outline piece at one end of a baseline and advances a start point that
' the caller passes by reference. The curve collectors read each element's location curve and keep
' only horizontal ones; most shift them vertically to a level-based elevation before wrapping them
' in CustomCurveData with the host element id.
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Structure
Imports System.Windows.Forms
Imports System.Collections.ObjectModel
Imports System.Security.AccessControl
Imports Microsoft.VisualBasic
Imports CadLib.CadOperation
Imports CadLib
Imports RevitLibIxreVik.RevitVersionClass
Imports ElevationLib
Imports GraphicsMathLib
Partial Public Class GeometryClass

    ''' <summary>
    ''' Returns True only when the slab was created, and exceptions inside both transaction blocks
    ''' are swallowed, so a failure there shows up only as False. Each point in reclosePs carries a
    ''' CAD shape in millimetres, and every resulting curve is placed at height Z. The deleB
    ''' argument is replaced by the user's answer whenever overlapping elements are found.
    ''' </summary>
    Private Shared Function ApendCreateMTJ1(ByVal doc As Document, ByVal CadObj As CadCore, ByVal reclosePs As Collection, ByVal type As ElementType, ByVal level As Level, ByVal Z As Double, ByVal deleB As Boolean, ByRef cr As CheckResult) As Boolean

        ' An empty collection yields no curves, so nothing is attempted.
        If reclosePs.Count = 0 Then
            Return False
        End If


        Dim tns As Autodesk.Revit.DB.Transaction
        tns = New Autodesk.Revit.DB.Transaction(doc, "Everything")

        Dim offsetB As Boolean = False


        Dim curs As Collection = New Collection
        Dim cas As CurveArray = New CurveArray

        ' Collection is 1-based, so starting at 2 skips the first stored point; each remaining
        ' point contributes the shape attached to it.
        For i As Integer = 2 To reclosePs.Count
            Dim ptc As UserPointNew = reclosePs(i)
            Dim Obj As CadLib.GraphicsBlock = ptc.Obj
            If TypeOf (Obj) Is CadLib.PolyLineBlock Then
                Dim ply As PolyLineBlock = CType(Obj, PolyLineBlock)
                Dim p1 As XYZ
                ' Dividing by 304.8 turns millimetres into Revit's internal feet; only the first
                ' two vertices of a polyline are read, giving one straight segment per point.
                p1 = New XYZ(ply.ps(0).X / 304.8, ply.ps(0).Y / 304.8, Z)
                Dim p2 As XYZ
                p2 = New XYZ(ply.ps(1).X / 304.8, ply.ps(1).Y / 304.8, Z)
                ' Segments for which CreateLine returns Nothing are left out of the curve array.
                Dim l1 As Line = GeometryClass.CreateLine(p1, p2)
                If Not IsNothing(l1) Then
                    cas.Append(l1)
                End If
            ElseIf TypeOf (Obj) Is CadLib.ArcBlock Then
                Dim arc As ArcBlock = CType(Obj, ArcBlock)
                ' The centre is the midpoint of the arc's bounding rectangle and the radius is
                ' half its width: XMin 0 and XMax 2000 give centre X 1000 mm and radius 1000 mm,
                ' i.e. about 3.28 ft.
                Dim cendPt As New XYZ((arc.DblMbr.XMax + arc.DblMbr.XMin) / 2 / 304.8, (arc.DblMbr.YMax + arc.DblMbr.YMin) / 2 / 304.8, Z)
                Dim cradius As Double = (arc.DblMbr.XMax - arc.DblMbr.XMin) / 2 / 304.8
                ' Angles are mirrored as 360 minus the CAD angle and start and end are swapped, so
                ' the start stays below the end: StartAng 0 and EndAng 90 become 270° to 360°,
                ' i.e. 3π/2 to 2π radians.
                Dim cstartAng As Double = (360.0 - arc.EndAng) * (Math.PI) / 180
                Dim cendAng As Double = (360.0 - arc.StartAng) * (Math.PI) / 180
                Dim ass As Arc = Autodesk.Revit.DB.Arc.Create(cendPt, cradius, cstartAng, cendAng, XYZ.BasisX, XYZ.BasisY)
                cas.Append(ass)
            End If
        Next


        ' ccas receives every curve from cas in the same order; the closed-loop search below runs
        ' on it.
        Dim ccas As CurveArray = New CurveArray
        '构造偏移
        Dim offset As Double = -9999
        Try
            ' A missing or empty value, or any exception while reading the property, leaves offset
            ' at -9999.
            If RevitLibIxreVik.RevitDBOClass.GetPropertyValue(doc.GetElement(type.Id), "顶高度", doc) <> Nothing AndAlso RevitLibIxreVik.RevitDBOClass.GetPropertyValue(doc.GetElement(type.Id), "顶高度", doc) <> "" Then
                offset = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(doc.GetElement(type.Id), "顶高度", doc) * 1000 / 304.8
            End If
        Catch ex As Exception

        End Try
        For Each curve As Curve In cas
            ccas.Append(curve)
        Next

        ' The floor type's thickness sets the depth of the probe solid, which is extruded downward
        ' (−Z) from the first closed loop built from the curves.
        Dim height As Double = OtherClass.ReviseDouble(doc.GetElement(type.Id).Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM).AsDouble)

        Dim fRely As Solid

        fRely = GeometryClass.CreateSolidFormCurveArr(doc, GeometryMath.GetCloseCurveArr(ccas, True)(0), height, New XYZ(0, 0, -1))

        If fRely IsNot Nothing Then
            ' Candidates are gathered by the probe's bounding box only, so they can include
            ' elements that barely touch it; the volume test below filters them.
            Dim eleList As List(Of Element) = GetElementClass.GetElementListByBox(3, fRely.GetBoundingBox())


            If eleList.Count <> 0 Then
                ' The question asks whether the existing base slab should be deleted; it appears
                ' once per call, before any element is examined, and its answer applies to all
                ' candidates.
                Dim result As TaskDialogResult = TaskDialog.Show("提示：", "将删除原有底板，是否继续？", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
                If result = TaskDialogResult.Yes Then
                    deleB = True
                Else
                    deleB = False
                End If
                For Each ele In eleList
                    Dim ooldSolid As Solid = Nothing
                    Try
                        ' Elements without a readable solid, or whose boolean intersection throws,
                        ' are skipped rather than stopping the loop.
                        ooldSolid = GetSolidFromInstance(doc, ele)(0)
                    Catch ex As Exception
                        Continue For
                    End Try
                    Dim solid2 As Solid = Nothing
                    Try
                        solid2 = BooleanOperationsUtils.ExecuteBooleanOperation(ooldSolid, fRely, BooleanOperationsType.Intersect)
                    Catch ex As Exception
                        Continue For
                    End Try

                    ' An element counts as overlapping when more than a third of its volume lies
                    ' inside the probe: old volume 9 and intersection 4 gives 4 > 3, so it is
                    ' deleted if the user agreed.
                    If solid2.Volume > ooldSolid.Volume / 3 Then
                        If deleB Then
                            Try
                                ' Each deletion runs in its own transaction, committed in Finally
                                ' even when Delete throws.
                                tns.Start()
                                doc.Delete(ele.Id)
                            Catch ex As Exception

                            Finally
                                tns.Commit()
                            End Try
                        Else
                            Continue For
                        End If
                    Else
                        Continue For
                    End If
                Next
            End If
        End If

        ' Slab creation uses a separate transaction after all deletions, so deletions stay
        ' committed even if creation fails.
        tns.Start()

        Dim naFloor As Floor = Nothing

        Try
            ' The closed loops are recomputed from the same curves used for the probe solid, and
            ' only the first loop becomes the slab boundary.
            Dim icc As CurveArrArray = GeometryMath.GetCloseCurveArr(ccas, True)
            If icc.Size > 0 Then
                naFloor = RevitLibIxreVik.RevitVersionClass.NewFoundationSlab(doc, icc(0), type, level, True, New XYZ(0, 0, -1))

                If Not IsNothing(naFloor) Then
                    ' The entity read from the floor type is attached to the new slab through
                    ' AddProperty.
                    Dim typeEntity As Entity = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(type)
                    RevitLibIxreVik.RevitDBOClass.AddProperty(naFloor, typeEntity)
                End If

            End If

        Catch ex As Exception

        Finally
            tns.Commit()
        End Try


        If Not IsNothing(naFloor) Then
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' Converts a CAD point in millimetres to a Revit point in feet; Z is passed through without
    ''' scaling.
    ''' </summary>
    Private Shared Function PointDoubleToXYZ(ByVal pt As PointDouble, Optional ByVal Z As Double = 0) As XYZ
        Return New XYZ(pt.X / 304.8, pt.Y / 304.8, Z)
    End Function
    ''' <summary>
    ''' 获取构件宽度(单位毫米)
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="type"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetElemWidth(ByVal doc As Document, ByVal type As Integer) As Integer
        Dim ele As Element = Nothing
        Dim eleId As New ElementId(type)
        ele = doc.GetElement(eleId)
        Dim width As Double = 0
        If TypeOf (ele) Is Wall Then
            Dim wall As Wall = CType(ele, Wall)
            width = wall.Width

        ElseIf TypeOf (ele) Is FamilyInstance Then
            ' Only family instances in the structural framing category are measured; other family
            ' instances leave width at 0.
            If ele.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                Dim b As Double = 0
                RevitGeometryLib.GeometryGraphy.GetBeamDimensionSize(doc, ele, width, b)

            End If
        End If
        Return width * 304.8
    End Function
    ''' <summary>
    ''' 获取基线上板的轮廓
    ''' </summary>
    ''' <param name="spt"></param>
    ''' <param name="obj1"></param>
    ''' <param name="length1"></param>
    ''' <param name="obj2"></param>
    ''' <param name="length2"></param>
    ''' <param name="LinePs"></param>
    ''' <param name="Arc"></param>
    ''' <param name="IsS">开始或结尾,true为开始，false为结尾</param>
    ''' <remarks></remarks>
    Private Shared Sub GetBoradPartGraphy(ByRef spt As PointDouble, ByVal obj1 As GraphicsBlock, ByVal length1 As Integer, ByVal obj2 As GraphicsBlock, ByVal length2 As Integer, ByRef LinePs() As PointDouble, ByRef Arc As ArcShape, ByVal IsS As Boolean)
        ' Both outputs are cleared first. The polyline paths fill only LinePs, the arc path with
        ' an intersection fills only Arc, and the arc path without one fills both.
        LinePs = Nothing
        Arc = Nothing


        ' The incoming start point is kept as the origin of the piece; spt is overwritten with the
        ' piece's far end, so a following call can continue from there.
        Dim oriPt As PointDouble = spt
        Dim ePt As New PointDouble

        ' ePt is the outer intersection of the two shapes; when IsPtDblNothing reports none, the
        ' two points from GetPs are used instead.
        ePt = LayerObjectClass.GetTowGraphyIntOutPt(obj1, length1, obj2, length2, Nothing)

        ' At the start (IsS) the type of obj1 decides between line and arc output; at the end obj2
        ' decides.
        If IsS Then
            If TypeOf obj1 Is PolyLineBlock Then
                '取中间外轮廓折点
                Dim ps() As PointDouble = Nothing

                If ComponentMath.IsPtDblNothing(ePt) Then
                    Dim pts() As PointDouble = Nothing
                    LayerObjectClass.GetPs(obj1, length1, obj2, length2, pts)

                    ' Without an intersection the outline runs origin, then the two GetPs points,
                    ' giving three vertices; with one it runs straight from the origin to ePt.
                    ReDim ps(2)
                    ps(0) = oriPt

                    If IsS Then
                        ps(1) = pts(0)
                        ps(2) = pts(1)
                    Else
                        ps(1) = pts(1)
                        ps(2) = pts(0)
                    End If

                    spt = ps(2)
                Else
                    ReDim ps(1)
                    ps(0) = oriPt
                    ps(1) = ePt

                    spt = ps(1)
                End If

                LinePs = ps
                Arc = Nothing
            Else
                Dim ps() As PointDouble = Nothing

                If ComponentMath.IsPtDblNothing(ePt) Then
                    Dim PS1() As PointDouble = Nothing
                    LayerObjectClass.GetPs(obj1, length1, obj2, length2, PS1)

                    ReDim ps(1)
                    ps(0) = PS1(0)
                    ps(1) = PS1(1)

                    LinePs = ps

                    spt = ps(1)

                    ' The centre is the midpoint of obj1's bounding rectangle and the radius is
                    ' the distance from the origin point to it, so the arc passes through the
                    ' original start point.
                    Dim sr As PointDouble = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                    Dim rr As Double = ComponentMath.CalcDistance(oriPt, sr)
                    Dim rang1 As Double = 0
                    Dim rang2 As Double = 0
                    LayerObjectClass.GetBegEndPtAngle(oriPt, ps(0), obj1, rang1, rang2)

                    Arc.OriginPt = sr
                    Arc.Radius = rr
                    Arc.StartAngle = rang1
                    Arc.EndAngle = rang2
                Else
                    Dim arcp As PointDouble = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                    Dim r As Double = ComponentMath.CalcDistance(oriPt, arcp)

                    ' Initial angles come from the lines from each point to the centre;
                    ' GetBegEndPtAngle receives them by reference together with both points and
                    ' obj1.
                    Dim startAng As Double = ComponentMath.GetLineAngle(oriPt, arcp)
                    Dim endAng As Double = ComponentMath.GetLineAngle(ePt, arcp)

                    LayerObjectClass.GetBegEndPtAngle(oriPt, ePt, obj1, startAng, endAng)


                    Arc.OriginPt = arcp
                    Arc.Radius = r
                    Arc.StartAngle = startAng
                    Arc.EndAngle = endAng

                    spt = ePt
                End If
            End If
        Else
            If TypeOf obj2 Is PolyLineBlock Then
                '取中间外轮廓折点
                Dim ps() As PointDouble = Nothing
                If ComponentMath.IsPtDblNothing(ePt) Then
                    Dim pts() As PointDouble = Nothing
                    LayerObjectClass.GetPs(obj1, length1, obj2, length2, pts)

                    ReDim ps(2)
                    ps(0) = oriPt

                    If IsS Then
                        ps(1) = pts(0)
                        ps(2) = pts(1)
                    Else
                        ' In the end case the GetPs points are taken in the reverse order from the
                        ' start case before spt moves to the last vertex.
                        ps(1) = pts(1)
                        ps(2) = pts(0)
                    End If

                    spt = ps(2)
                Else
                    ReDim ps(1)
                    ps(0) = oriPt
                    ps(1) = ePt

                    spt = ps(1)
                End If

                LinePs = ps
                Arc = Nothing
            Else
                Dim ps() As PointDouble = Nothing

                If ComponentMath.IsPtDblNothing(ePt) Then
                    Dim Pts1() As PointDouble = Nothing
                    LayerObjectClass.GetPs(obj1, length1, obj2, length2, Pts1)
                    ReDim ps(1)
                    ' Points are reversed compared with the start branch, and the arc angles are
                    ' then measured on obj2 between the origin and Pts1(1).
                    ps(0) = Pts1(1)
                    ps(1) = Pts1(0)
                    LinePs = ps

                    spt = ps(1)


                    Dim sr As PointDouble = ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
                    Dim rr As Double = ComponentMath.CalcDistance(oriPt, sr)
                    Dim rang1 As Double = 0
                    Dim rang2 As Double = 0
                    LayerObjectClass.GetBegEndPtAngle(oriPt, ps(0), obj2, rang1, rang2)

                    Arc.OriginPt = sr
                    Arc.Radius = rr
                    Arc.StartAngle = rang1
                    Arc.EndAngle = rang2
                Else


                    Dim arcp As PointDouble = ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
                    Dim r As Double = ComponentMath.CalcDistance(oriPt, arcp)

                    Dim startAng As Double = 0
                    Dim endAng As Double = 0

                    LayerObjectClass.GetBegEndPtAngle(oriPt, ePt, obj2, startAng, endAng)


                    Arc.OriginPt = arcp
                    Arc.Radius = r
                    Arc.StartAngle = startAng
                    Arc.EndAngle = endAng

                    spt = ePt
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Linear search; a Nothing or empty array returns False, and repeated ids in fids do not
    ''' change the result.
    ''' </summary>
    Private Shared Function IsContainfid(ByVal fid As Integer, ByVal fids() As Integer) As Boolean
        If IsNothing(fids) OrElse fids.Length = 0 Then Return False
        For i As Integer = 0 To fids.Length - 1
            If fids(i) = fid Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Keeps only elements with a location curve whose two ends have equal Z under double_equals;
    ''' curves keep their own height, unlike the level-relative collectors below.
    ''' </summary>
    Public Shared Function GetElemsCurve(ByVal doc As Document, ByVal elems As List(Of Element)) As List(Of CustomCurveData)
        Dim result As New List(Of CustomCurveData)
        For Each ele As Element In elems
            Dim customData As New CustomCurveData
            Dim curve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(ele)
            If curve Is Nothing Then Continue For
            Dim line As Curve = curve
            If Not GeometryMath.double_equals(line.GetEndPoint(0).Z, line.GetEndPoint(1).Z) Then Continue For

            customData.Curve = line
            customData.HostElemId = ele.Id
            result.Add(customData)
        Next
        Return result
    End Function
    ''' <summary>
    ''' 获取所有构件的中心线（相对该层标高定位的）
    ''' </summary>
    ''' <param name="elems"></param>
    ''' <param name="ClassNames"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllCurvesByElems(ByVal doc As Document, ByVal Onlevel As Level, ByVal elems As List(Of Element), ByVal ClassNames() As String) As List(Of CustomCurveData)
        Dim result As New List(Of CustomCurveData)

        ' Elements whose component type property is one of these wall-finish and skirting classes
        ' are excluded, even if ClassNames lists them.
        Dim ziClassList() As String = {"内墙面", "外墙面", "墙裙", "踢脚线"}
        For Each ele1 As Element In elems
            Dim ele As Element = ele1
            Dim eleCategory = ele.Category
            If eleCategory Is Nothing Then Continue For


            Dim CassName As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(ele, "构件类型", doc)

            If ziClassList.Contains(CassName) Then
                Continue For
            End If

            ' An element passes when its type property is listed, when the beam-family name is
            ' requested and it is structural framing, or when the wall-family name is requested
            ' and it is a Wall.
            If Not ClassNames.Contains(CassName) Then
                If Not (ClassNames.Contains("梁族") AndAlso ele.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming) Then
                    If Not (ClassNames.Contains("墙族") AndAlso TypeOf ele Is Wall) Then
                        Continue For
                    End If
                End If
            End If

            Dim customData As New CustomCurveData
            Dim curveTemp As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(ele)
            If curveTemp Is Nothing Then Continue For
            Dim line As Curve = curveTemp
            If Not GeometryMath.double_equals(line.GetEndPoint(0).Z, line.GetEndPoint(1).Z) Then Continue For


            Dim offsetZ As Double = 0

            ' Each kept curve is moved so its first end sits at the level elevation plus a fixed
            ' 9.842519685 ft: elevation 0 and curve Z 3.0 give offsetZ 6.842519685.
            offsetZ = Onlevel.Elevation + 9.842519685 - line.GetEndPoint(0).Z


            Dim lineN As Curve = line.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, offsetZ)))

            customData.Curve = lineN
            customData.HostElemId = ele.Id
            result.Add(customData)
        Next

        Return result
    End Function
    ''' <summary>
    ''' Same vertical shift as GetAllCurvesByElems but without class filtering, so every element
    ''' with a horizontal location curve is kept.
    ''' </summary>
    Public Shared Function GetAllCurvesByElems1(ByVal doc As Document, ByVal Onlevel As Level, ByVal elems As List(Of Element)) As List(Of CustomCurveData)
        Dim result As New List(Of CustomCurveData)
        For Each ele In elems

            Dim customData As New CustomCurveData
            Dim curve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(ele)
            If curve Is Nothing Then Continue For
            Dim line As Curve = curve
            If Not GeometryMath.double_equals(line.GetEndPoint(0).Z, line.GetEndPoint(1).Z) Then Continue For


            Dim offsetZ As Double = 0

            offsetZ = Onlevel.Elevation + 9.842519685 - line.GetEndPoint(0).Z


            Dim lineN As Curve = line.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, offsetZ)))

            customData.Curve = lineN
            customData.HostElemId = ele.Id
            result.Add(customData)
        Next

        Return result
    End Function
    ''' <summary>
    ''' Returns Nothing when Onlevel is not among the floor levels. For the matching level, level2
    ''' is the next level in the list (Nothing for the last one). Curves are moved to level2's
    ''' elevation, or to the level's elevation plus the fixed offset when there is no level above.
    ''' </summary>
    Public Shared Function GetAllCurves(ByVal doc As Document, ByVal Onlevel As Level, ByVal ClassNames() As String) As List(Of CustomCurveData)

        Dim elems As New Collection


        Dim levels As List(Of Level) = RevitLibIxreVik.RevitFloorClass.GetFloorLevels(doc)
        Dim i As Integer = 0
        For Each level1 As Level In levels
            Dim level As Level = level1
            ' i counts the levels passed before the match, so on a match it is Onlevel's index and
            ' i + 1 addresses the level above.
            If Onlevel.Id = level.Id Then

                Dim level2 As Level
                If i = levels.Count - 1 Then
                    level2 = Nothing
                Else
                    level2 = levels(i + 1)
                End If
                Dim result As New List(Of CustomCurveData)

                Dim lastlevel As Level = RevitLibIxreVik.RevitFloorClass.GetLastFloorLevel(doc, level)
                If level2 Is Nothing AndAlso Not lastlevel Is level Then
                    For Each level3 As Level In levels
                        If level3.Id.IntegerValue = lastlevel.Id.IntegerValue Then
                            Exit For
                        Else
                            Continue For
                        End If
                    Next
                End If


                ' When beams are requested, framing whose reference level is the level above is
                ' gathered, and walls whose base constraint is Onlevel are added if walls are
                ' requested too. Any other class names in the list are not looked up in this
                ' branch.
                If ClassNames.Contains("梁族") Then
                    Dim beams As New List(Of Element)
                    Dim allblist As List(Of Element) = (From ele As Element In New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming) Select ele).ToList
                    For Each ble As Element In allblist
                        Dim para As Parameter = ble.Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM)
                        If Not para Is Nothing AndAlso para.AsElementId.IntegerValue <> -1 Then
                            Dim bid As ElementId = para.AsElementId
                            ' With no level above, no beam qualifies here, so only walls can be
                            ' found.
                            If Not level2 Is Nothing AndAlso level2.Id.IntegerValue = bid.IntegerValue Then
                                beams.Add(ble)
                            End If
                        End If
                    Next
                    If ClassNames.Contains("墙族") Then
                        Dim allwlist As List(Of Element) = (From ele As Element In New FilteredElementCollector(doc).OfClass(GetType(Wall)) Select ele).ToList
                        For Each wle As Element In allwlist
                            Dim para As Parameter = wle.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)
                            If Not para Is Nothing AndAlso para.AsElementId.IntegerValue <> -1 Then
                                Dim bid As ElementId = para.AsElementId
                                If level1.Id.IntegerValue = bid.IntegerValue Then
                                    beams.Add(wle)
                                End If
                            End If
                        Next
                    End If


                    ' If nothing qualifies the loop moves on; no later level matches Onlevel, so
                    ' the function then returns Nothing rather than an empty list.
                    If beams Is Nothing OrElse beams.Count = 0 Then
                        Continue For
                    End If

                    For Each elem As Element In beams
                        Dim customData As New CustomCurveData
                        Dim curve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(elem)
                        If curve Is Nothing Then Continue For
                        Dim line As Curve = curve
                        If Not GeometryMath.double_equals(line.GetEndPoint(0).Z, line.GetEndPoint(1).Z) Then Continue For
                        Dim offsetZ As Double = 0
                        If Not level2 Is Nothing Then
                            offsetZ = level2.Elevation - line.GetEndPoint(0).Z
                        Else
                            offsetZ = level1.Elevation + 9.842519685 - line.GetEndPoint(0).Z
                        End If


                        Dim lineN As Curve = line.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, offsetZ)))
                        customData.Curve = lineN
                        customData.HostElemId = elem.Id
                        result.Add(customData)
                    Next
                Else

                    For Each cc As String In ClassNames
                        ' Otherwise each class name is resolved separately through
                        ' GetLevelBoxElementIdByClassName for this level, and the results for all
                        ' names are appended to one list.
                        Dim classnameInfos As List(Of ElementId) = RevitLibIxreVik.GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, cc, level)

                        Dim elelist As New List(Of Element)
                        For Each eleId As ElementId In classnameInfos
                            Dim ele As Element = doc.GetElement(eleId)
                            elelist.Add(ele)
                        Next

                        If elelist Is Nothing OrElse elelist.Count = 0 Then
                            Continue For
                        End If

                        For Each elem As Element In elelist
                            Dim customData As New CustomCurveData
                            Dim curve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(elem)
                            If curve Is Nothing Then Continue For
                            Dim line As Curve = curve
                            If Not GeometryMath.double_equals(line.GetEndPoint(0).Z, line.GetEndPoint(1).Z) Then Continue For
                            Dim offsetZ As Double = 0
                            If Not level2 Is Nothing Then
                                offsetZ = level2.Elevation - line.GetEndPoint(0).Z
                            Else
                                offsetZ = level.Elevation + 9.842519685 - line.GetEndPoint(0).Z
                            End If


                            Dim lineN As Curve = line.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, offsetZ)))
                            customData.Curve = lineN
                            customData.HostElemId = elem.Id
                            result.Add(customData)
                        Next
                    Next

                End If




                Return result
            Else
                i += 1
                Continue For
            End If
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' UpOrDown 1 returns the top Z of the bounding box; any other value returns the bottom. The
    ''' box is requested for the element's owner view, which for a model element is not a view, so
    ''' the model box is used.
    ''' </summary>
    Public Shared Function GetFloorElevation(ByVal doc As Document, ByVal Floor As Element, Optional UpOrDown As Integer = 1) As Double
        Dim MaxZ As Double = -9999
        Dim MinZ As Double = 9999

        Dim box As BoundingBoxXYZ = Floor.BoundingBox(doc.GetElement(Floor.OwnerViewId))
        MaxZ = box.Max.Z
        MinZ = box.Min.Z
        If UpOrDown = 1 Then Return MaxZ
        Return MinZ
    End Function
    ''' <summary>
    ''' 修改楼板类型的厚度
    ''' </summary>
    ''' <param name="type"></param>
    ''' <param name="width"></param>
    Public Shared Sub ChangeFloorTypeWidth(ByVal type As FloorType, ByVal width As Double)
        ' If the total width already equals width exactly, the type is left untouched; otherwise
        ' all existing layers are replaced by one structural layer of that width, dropping the
        ' previous layers' materials and functions.
        Dim cs As CompoundStructure = type.GetCompoundStructure

        Dim cwidth As Double = cs.GetWidth
        If cwidth = width Then
            Return
        End If

        Dim list As New List(Of CompoundStructureLayer)

        Dim csLayer As New CompoundStructureLayer()  '创建一个复合层实例

        csLayer.Width = width     '分层的厚度
        csLayer.Function = MaterialFunctionAssignment.Structure '分层的功能 结构层

        list.Add(csLayer)

        cs.SetLayers(list)
        ' Index 0 refers to the single new layer, which is the only layer after SetLayers.
        cs.StructuralMaterialIndex = 0 '结构层的位置为第0层

        type.SetCompoundStructure(cs)

    End Sub

End Class
