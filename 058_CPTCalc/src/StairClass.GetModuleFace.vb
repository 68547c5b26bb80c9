' Computes surface areas of a Revit stair element from its solid and reports them through the
' ByRef formula and result arguments, returning the faces it kept. Both functions first keep every
' face of the medium-detail solid except planar faces that point upward. For a Stairs element,
' each kept face is paired with the solid of every landing and run via GetNeedDedctionFace. The
' faces that come back are optionally clipped to their overlap with the kept face in a shared 2D
' frame, then summed by orientation. GetModuleFace1 sums only downward faces, while GetModuleFace
' also splits run faces into risers and sloped faces.
Imports System.Linq
Imports CPTCalc.BaseGraphy
Imports CPTCalc.CalcGeometry3D
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports System.Xml.Serialization

Partial Public Class StairClass
    Inherits BaseGraphy

    '计算楼梯坡道面积
    Private Function GetModuleFace1(ByVal elem As Element, ByRef formula As String, ByRef result As Double) As FaceArray

        ' Returns the non-upward faces of the element. For a Stairs element only, it overwrites
        ' result with the landing underside area plus the run underside area and writes both into
        ' formula. For any other element, formula and result are left as passed in.
        Dim faces As New Autodesk.Revit.DB.FaceArray()
        Dim elemSolid As Solid = GetSolid(elem, ViewDetailLevel.Medium)
        ' With no solid, the empty array is returned and neither formula nor result is touched.
        If elemSolid Is Nothing Then Return faces
        '非平面的实体表面总显示，平面表面要判断朝向，朝上的不显示
        For Each tmpF As Autodesk.Revit.DB.Face In elemSolid.Faces
            If TypeOf tmpF Is Autodesk.Revit.DB.PlanarFace Then
                ' The 0.0001 tolerance keeps vertical faces whose normal has rounding noise in Z,
                ' so only faces clearly facing up, such as treads and landing tops, are dropped.
                If tmpF.ComputeNormal(New UV()).Z > 0.0001 Then Continue For
                faces.Append(tmpF)
            Else
                faces.Append(tmpF)
            End If
        Next

        If TypeOf elem Is Stairs Then
            '获取常规楼梯的梯段和平台
            Dim runIds As ICollection(Of ElementId) = CType(elem, Stairs).GetStairsRuns
            ' Each run and landing ID is resolved through ADOc.Document into its element so that
            ' its own solid can be read below.
            Dim runs As List(Of Element) = runIds.Select(Function(x) ADOc.Document.GetElement(x)).ToList
            Dim landingIds As ICollection(Of ElementId) = CType(elem, Stairs).GetStairsLandings
            Dim landings As List(Of Element) = landingIds.Select(Function(x) ADOc.Document.GetElement(x)).ToList

            Dim baseArea As Double = 0
            Dim baseAreaUp As Double = 0
            For Each stairFace As Face In faces
                Dim xVector As Line = Nothing
                Dim yVector As Line = Nothing
                Dim origin As XYZ = Nothing
                Dim normal As XYZ = Nothing
                Dim angle As XYZ = Nothing
                Dim formulaTmp As String = GlobeFormula
                Dim baseGraphyF As CadLib.GraphicsBlock = Nothing
                If TypeOf stairFace Is PlanarFace Then
                    ' The 2D frame is built only for planar faces. For curved faces, baseGraphyF
                    ' stays Nothing and the overlap clipping below is skipped, so full face areas
                    ' are used.
                    GetRelativeCoordinate(stairFace, xVector, yVector, origin, normal, angle, formulaTmp)
                    baseGraphyF = Transform3DTo2DGraphy(stairFace, xVector, yVector, origin, normal, angle, formulaTmp)
                End If
                For Each landing As StairsLanding In landings
                    For Each item As Face In GetNeedDedctionFace(stairFace, GetSolid(landing, ViewDetailLevel.Medium))
                        ' Revit reports areas in square feet, and multiplying by 0.3048 twice
                        ' gives square metres, e.g. 10 ft² becomes 0.929 m².
                        Dim item_area As Double = item.Area * 0.3048 * 0.3048
                        If baseGraphyF IsNot Nothing Then
                            Dim graphy As CadLib.GraphicsBlock = Transform3DTo2DGraphy(item, xVector, yVector, origin, normal, angle, formulaTmp)
                            ' A face whose projection into this stair face's frame is missing or
                            ' has zero area contributes nothing.
                            If graphy Is Nothing OrElse graphy.CalcArea = 0 Then Continue For
                            Dim tmpU() As CadLib.GraphicsBlock = Nothing
                            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, graphy, baseGraphyF, tmpU)
                            ' The area becomes the part of the projected landing face that
                            ' overlaps the stair face. If the overlay yields no pieces, the
                            ' unclipped area is kept.
                            If tmpU IsNot Nothing Then item_area = tmpU.Sum(Function(x) x.CalcArea)
                        End If
                        '判断是不是下表面，平台的下表面
                        If item.ComputeNormal(New UV()).Z < -0.0001 Then
                            baseArea += item_area
                        End If
                    Next
                Next
                For Each run As StairsRun In runs
                    Dim facesTmp As Collection = GetNeedDedctionFace(stairFace, GetSolid(run, ViewDetailLevel.Medium))
                    '如果踏步整个都和楼梯坡道的面正交或者平行，则不统计，一定不会有斜面，所以统计等于不统计
                    If facesTmp.Count = 0 Then Continue For
                    '筛选grun的边线
                    Dim runLine As Line = Nothing
                    For Each edge As Curve In run.GetStairsPath
                        If TypeOf edge Is Line Then
                            runLine = edge
                            Exit For
                        End If
                    Next
                    ' Here planar run faces are only checked for a non-empty projection and are
                    ' not clipped, so the whole area of a downward face counts.
                    For Each tmpF As Face In facesTmp
                        If TypeOf tmpF Is PlanarFace Then
                            Dim item_area As Double = tmpF.Area * 0.3048 * 0.3048
                            If baseGraphyF IsNot Nothing Then
                                Dim graphy As CadLib.GraphicsBlock = Transform3DTo2DGraphy(tmpF, xVector, yVector, origin, normal, angle, formulaTmp)
                                If graphy Is Nothing OrElse graphy.CalcArea = 0 Then Continue For
                            End If
                            If tmpF.ComputeNormal(New UV()).Z < -0.0001 Then
                                baseAreaUp += item_area
                            End If
                        ElseIf tmpF.ComputeNormal(New UV()).Z < -0.0001 Then
                            ' Curved run faces skip the projection check and count in full when
                            ' they face down.
                            baseAreaUp += (tmpF.Area * 0.3048 * 0.3048)
                        End If
                    Next
                Next
            Next
            formula = "台面积=" & CTDbl(baseArea) & "仰面积=" & CTDbl(baseAreaUp)
            ' result is assigned, not added to, so any incoming value is discarded for stairs.
            result = baseArea + baseAreaUp
        End If
        Return faces
    End Function
    '计算楼梯的坡道的表面积
    Private Function GetModuleFace(ByVal elem As Element, ByRef formula As String, ByRef result As Double) As FaceArray

        ' Uses the same scan as GetModuleFace1 but also records landing tops and classifies run
        ' faces. For non-stair elements, it reports the summed area of the kept faces instead.
        Dim faces As New Autodesk.Revit.DB.FaceArray()
        Dim elemSolid As Solid = GetSolid(elem, ViewDetailLevel.Medium)
        If elemSolid Is Nothing Then Return faces
        Dim box As BoundingBoxXYZ = elemSolid.GetBoundingBox()
        Dim maxPoint As Double = box.Max.Z - box.Transform.Origin.Z
        Dim minPoint As Double = box.Min.Z - box.Transform.Origin.Z
        '非平面的实体表面总显示，平面表面要判断朝向，朝上的不显示
        For Each tmpF As Autodesk.Revit.DB.Face In elemSolid.Faces
            If TypeOf tmpF Is Autodesk.Revit.DB.PlanarFace Then
                If tmpF.ComputeNormal(New UV()).Z > 0.0001 Then Continue For
                faces.Append(tmpF)
            Else
                faces.Append(tmpF)
            End If
            ' This line is reached only for kept faces, because upward planar faces hit Continue
            ' For. The sum is added to whatever result already holds.
            result = result + (tmpF.Area * 0.3048 * 0.3048)
        Next

        If TypeOf elem Is Stairs Then
            '获取常规楼梯的梯段和平台
            Dim runIds As ICollection(Of ElementId) = CType(elem, Stairs).GetStairsRuns
            Dim runs As List(Of Element) = runIds.Select(Function(x) ADOc.Document.GetElement(x)).ToList
            Dim landingIds As ICollection(Of ElementId) = CType(elem, Stairs).GetStairsLandings
            Dim landings As List(Of Element) = landingIds.Select(Function(x) ADOc.Document.GetElement(x)).ToList

            Dim calcFaces As New List(Of Face)()
            Dim runFaces As New List(Of Face)()

            Dim bottomArea As Double = 0
            Dim upArea As Double = 0
            Dim baseAreaUp As Double = 0
            Dim risersArea As Double = 0
            Dim stringersArea As Double = 0
            For Each stairFace As Face In faces
                Dim xVector As Line = Nothing
                Dim yVector As Line = Nothing
                Dim origin As XYZ = Nothing
                Dim normal As XYZ = Nothing
                Dim angle As XYZ = Nothing
                Dim formulaTmp As String = GlobeFormula
                Dim baseGraphyF As CadLib.GraphicsBlock = Nothing
                If TypeOf stairFace Is PlanarFace Then
                    GetRelativeCoordinate(stairFace, xVector, yVector, origin, normal, angle, formulaTmp)
                    baseGraphyF = Transform3DTo2DGraphy(stairFace, xVector, yVector, origin, normal, angle, formulaTmp)
                End If
                For Each landing As StairsLanding In landings
                    For Each item As Face In GetNeedDedctionFace(stairFace, GetSolid(landing, ViewDetailLevel.Medium))
                        calcFaces.Add(item)
                        Dim item_area As Double = item.Area * 0.3048 * 0.3048
                        If baseGraphyF IsNot Nothing Then
                            Dim graphy As CadLib.GraphicsBlock = Transform3DTo2DGraphy(item, xVector, yVector, origin, normal, angle, formulaTmp)
                            If graphy Is Nothing OrElse graphy.CalcArea = 0 Then Continue For
                            Dim tmpU() As CadLib.GraphicsBlock = Nothing
                            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, graphy, baseGraphyF, tmpU)
                            If tmpU IsNot Nothing Then item_area = tmpU.Sum(Function(x) x.CalcArea)
                        End If
                        '判断是不是下表面，平台的下表面
                        If item.ComputeNormal(New UV()).Z < -0.0001 Then
                            ' Downward landing faces go to bottomArea and all others to upArea.
                            ' upArea is shown in formula but is not part of result.
                            bottomArea += item_area
                        Else
                            upArea += item_area
                        End If
                    Next
                Next
                For Each run As StairsRun In runs
                    Dim facesTmp As Collection = GetNeedDedctionFace(stairFace, GetSolid(run, ViewDetailLevel.Medium))
                    '如果踏步整个都和楼梯坡道的面正交或者平行，则不统计，一定不会有斜面，所以统计等于不统计
                    If facesTmp.Count = 0 Then Continue For
                    '筛选grun的边线
                    Dim runLine As Line = Nothing
                    For Each edge As Curve In run.GetStairsPath
                        If TypeOf edge Is Line Then
                            runLine = edge
                            Exit For
                        End If
                    Next
                    For Each tmpF As Face In facesTmp
                        runFaces.Add(tmpF)
                        If TypeOf tmpF Is PlanarFace Then
                            Dim item_area As Double = tmpF.Area * 0.3048 * 0.3048
                            If baseGraphyF IsNot Nothing Then
                                Dim graphy As CadLib.GraphicsBlock = Transform3DTo2DGraphy(tmpF, xVector, yVector, origin, normal, angle, formulaTmp)
                                If graphy Is Nothing OrElse graphy.CalcArea = 0 Then Continue For
                                Dim tmpU() As CadLib.GraphicsBlock = Nothing
                                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, graphy, baseGraphyF, tmpU)
                                ' Unlike GetModuleFace1, planar run faces here are clipped to
                                ' their overlap with the stair face.
                                If tmpU IsNot Nothing Then item_area = tmpU.Sum(Function(x) x.CalcArea)
                            End If
                            If tmpF.ComputeNormal(New UV()).Z < -0.0001 Then
                                baseAreaUp += item_area
                            ElseIf IsRectFace(tmpF) Then
                                If runLine Is Nothing Then
                                    stringersArea += item_area
                                Else
                                    ' Uses the angle between the face normal and the run's first
                                    ' straight path segment. Above 170° the face points against
                                    ' the walking direction and goes to stringersArea. Below 10°
                                    ' it points along it and is counted nowhere. Anything between,
                                    ' e.g. 90° for a side face, goes to risersArea.
                                    If tmpF.ComputeNormal(New UV()).AngleTo(runLine.Direction).ToDeg > 170 Then
                                        stringersArea += item_area
                                    Else
                                        If tmpF.ComputeNormal(New UV()).AngleTo(runLine.Direction).ToDeg < 10 Then
                                            '旋转查不查，没有截面深度信息
                                        Else
                                            risersArea += item_area
                                        End If
                                    End If
                                End If
                            Else
                                ' Non-rectangular planar faces that do not face down are counted
                                ' as risers.
                                risersArea += item_area
                            End If
                        ElseIf tmpF.ComputeNormal(New UV()).Z < -0.0001 Then
                            ' Curved run faces are never clipped: downward ones add their full
                            ' area to baseAreaUp, all others to risersArea.
                            baseAreaUp += (tmpF.Area * 0.3048 * 0.3048)
                        Else
                            risersArea += (tmpF.Area * 0.3048 * 0.3048)
                        End If
                    Next
                Next
            Next
            formula = "台面积=" & CTDbl(bottomArea) & "平台面积" & CTDbl(upArea) & "仰面积=" & CTDbl(baseAreaUp) _
            & "直面面积=" & CTDbl(risersArea) & "斜面面积=" & CTDbl(stringersArea)
            ' This replaces the running total built in the first loop, so for stairs the incoming
            ' value of result is lost.
            result = bottomArea + baseAreaUp + risersArea + stringersArea
        Else
            ' For non-stair elements, formula reports the total from the first loop, which
            ' includes whatever result held on entry.
            formula = "楼梯=" & CTDbl(result)
        End If
        Return faces
    End Function

End Class
