' Derives and cuts wall outline curves for a decorative wall on a host wall. Both functions first
' choose the host's side face: they try side 0 from GetWallSideFace, then side 1, and stop with an
' empty list if the input curve touches neither. GetDecorateWallCurves2 lowers the host's location
' curve to the input curve's start height and splits it where it crosses the face's edge loops.
' CreateDecorateWallOpening frames the location curve with a raised copy and two joining lines,
' then groups face edges that do not lie on that frame into connected runs. It collects each edge
' loop as curves and creates an opening on dWall inside one transaction.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib.GeometryClass
Imports ComponentFunctionLib.GeometryMath
Imports RevitGeometryLib.GeometryGraphy


Imports ComponentFunctionLib
Imports RevitGeometryLib
Imports System.IO
Imports RevitTranCxSolidLib
Imports RevitAPI

Partial Public Class Decorate

#Region "生成洞口"

    ''' <summary>
    ''' 计算背景墙高度范围内与墙面边界相交的曲线
    ''' </summary>
    ''' <param name="doc">当前文档</param>
    ''' <param name="inCurve">判断高度的曲线</param>
    ''' <param name="height">背景墙的高度</param>
    ''' <param name="HostElem">要放置背景墙的构件</param>
    Private Shared Function GetDecorateWallCurves2(ByVal doc As Document, ByVal inCurve As Curve, ByVal height As Double, ByVal HostElem As Element) As List(Of Curve)
        Dim dCurvesList As New List(Of Curve)
        ' A missing or non-wall host yields an empty list, not an error.
        If HostElem Is Nothing OrElse Not TypeOf (HostElem) Is Wall Then
            Return dCurvesList
        End If

        Dim locationCurve As Curve = GeometryGraphy.GetLocationCurve(HostElem)
        Dim dSide As Face = Nothing
        Dim wallFaceSide As Face = GetWallSideFace(doc, HostElem, 0)
        Dim otherWallFaceSide As Face = GetWallSideFace(doc, HostElem, 1)
        Dim intersect As IntersectionResultArray = Nothing
        ' Side 0 is tested first, so when the curve touches both faces, side 0 is used.
        If wallFaceSide.Intersect(inCurve, intersect) <> SetComparisonResult.Disjoint Then
            dSide = wallFaceSide
        Else
            If otherWallFaceSide.Intersect(inCurve, intersect) <> SetComparisonResult.Disjoint Then
                dSide = otherWallFaceSide
            Else
                Return dCurvesList
            End If
        End If

        Dim LowZ As Double = inCurve.GetEndPoint(0).Z
        Dim HigZ As Double = LowZ + height
        ' Each copy is shifted only in Z, by the difference from the location curve's start
        ' height. Example: location curve at Z 0, inCurve starting at Z 3, height 10 gives copies
        ' at Z 3 and Z 13.
        Dim lowCurve As Curve = locationCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, LowZ - locationCurve.GetEndPoint(0).Z)))
        Dim HigCurve As Curve = locationCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, HigZ - locationCurve.GetEndPoint(0).Z)))


        Dim dCurves As New List(Of Curve)
        ' Each edge loop of the chosen face, the outer boundary and any inner holes, is handled on
        ' its own, so one loop's crossings never mix with another's.
        For Each edgeArr As EdgeArray In dSide.EdgeLoops
            Dim cross1 As New List(Of XYZ)
            Dim cross2 As New List(Of XYZ)
            For Each edge As Edge In edgeArr
                Dim plist As New List(Of XYZ)
                '获取线外表面与洞口的交点
                lowCurve.Intersect(edge.AsCurve, intersect)
                If intersect IsNot Nothing Then
                    ' Only the first intersection point with each edge is kept.
                    Dim ip As XYZ = intersect(0).XYZPoint
                    plist.Add(ip)
                    ' The 0.001 tolerance is in Revit internal units (feet). A point this close to
                    ' either end of the lowered curve counts as an end touch; any other point
                    ' counts as an interior crossing.
                    If ip.DistanceTo(lowCurve.GetEndPoint(0)) < 0.001 OrElse ip.DistanceTo(lowCurve.GetEndPoint(1)) < 0.001 Then
                        cross2.Add(ip)
                    Else
                        cross1.Add(ip)
                    End If
                End If
            Next
            ' A loop with no hits adds nothing. A loop with only end touches adds the whole
            ' lowered curve. Interior crossings split it through CutCurve, and end touches are not
            ' passed as cut points.
            If (cross1.Count + cross2.Count) = 0 Then

            ElseIf cross1.Count = 0 Then
                dCurves.Add(lowCurve)
            Else
                dCurves.AddRange(CutCurve(lowCurve, cross1))
            End If

        Next


        ' Pieces from all loops are returned together; the list is empty when no loop meets the
        ' lowered curve.
        Return dCurves
    End Function
#End Region


    ''' <summary>
    ''' 在背景墙上生成洞口
    ''' </summary>
    ''' <param name="doc">当前文档</param>
    ''' <param name="dWall">要打开洞的墙</param>
    ''' <param name="inCurve">判断高度的曲线</param>
    ''' <param name="height">背景墙的高度</param>
    ''' <param name="HostElem">要放置背景墙的构件</param>
    Private Shared Function CreateDecorateWallOpening(ByVal doc As Document, ByVal dWall As Element, ByVal inCurve As Curve, ByVal height As Double, ByVal HostElem As Element) As List(Of Curve)
        Dim dCurvesList As New List(Of Curve)
        If HostElem Is Nothing OrElse Not TypeOf (HostElem) Is Wall Then
            Return dCurvesList
        End If

        Dim locationCurve As Curve = GeometryGraphy.GetLocationCurve(HostElem)
        Dim dSide As Face = Nothing
        Dim wallFaceSide As Face = GetWallSideFace(doc, HostElem, 0)
        Dim otherWallFaceSide As Face = GetWallSideFace(doc, HostElem, 1)
        Dim intersect As IntersectionResultArray = Nothing
        ' Uses the same side selection as GetDecorateWallCurves2, returning an empty list when
        ' neither side meets inCurve.
        If wallFaceSide.Intersect(inCurve, intersect) <> SetComparisonResult.Disjoint Then
            dSide = wallFaceSide
        Else
            If otherWallFaceSide.Intersect(inCurve, intersect) <> SetComparisonResult.Disjoint Then
                dSide = otherWallFaceSide
            Else
                Return dCurvesList
            End If
        End If

        '创建外轮廓线集合
        Dim LowZ As Curve = locationCurve
        ' The top outline is the location curve raised by the given height, read in internal
        ' units.
        Dim HigZ As Curve = locationCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, height)))

        ' Joining start to start and end to end closes the bottom curve and its raised copy into a
        ' four-sided frame.
        Dim lowCurve1 As Curve = GeometryClass.CreateLine(LowZ.GetEndPoint(0), HigZ.GetEndPoint(0))
        Dim lowCurve2 As Curve = GeometryClass.CreateLine(LowZ.GetEndPoint(1), HigZ.GetEndPoint(1))


        '再创建一个放样线集合
        Dim dCurves As New CurveArray
        If LowZ IsNot Nothing Then dCurves.Append(LowZ)
        If HigZ IsNot Nothing Then dCurves.Append(HigZ)
        If lowCurve1 IsNot Nothing Then dCurves.Append(lowCurve1)
        If lowCurve2 IsNot Nothing Then dCurves.Append(lowCurve2)



        Dim i = 0
        Dim dCurveAraar As CurveArrArray = New CurveArrArray

        For Each edgeArr As EdgeArray In dSide.EdgeLoops
            ' Only the first loop that EdgeLoops yields goes through this run grouping and
            ' trimming; every loop, this one included, is also converted at the end of the
            ' iteration.
            If i = 0 Then

                Dim dcurveArr As New CurveArrArray
                Dim subcurveArr As New CurveArray
                For Each dedge As Edge In edgeArr
                    Dim dontinter As Boolean = False
                    For Each d As Curve In dCurves
                        ' An edge whose curve is a Subset of any frame curve lies on the frame and
                        ' is left out of the runs.
                        If dedge.AsCurve.Intersect(d) = SetComparisonResult.Subset Then
                            dontinter = True
                            Exit For
                        End If
                    Next
                    '判断不相交再看是否连续
                    If dontinter = False Then
                        ' The empty array is appended before it is filled; CurveArray is a
                        ' reference type, so the later Append calls land in the stored run.
                        If subcurveArr.Size = 0 Then
                            dcurveArr.Append(subcurveArr)
                            subcurveArr.Append(dedge.AsCurve)
                        Else
                            ' An edge continues the current run only if it starts within 0.001 of
                            ' the run's last end. Example: edge A ending at P and edge B starting
                            ' at P share a run, while an edge starting elsewhere opens a new run.
                            If (subcurveArr(subcurveArr.Size - 1)).GetEndPoint(1).DistanceTo(dedge.AsCurve.GetEndPoint(0)) < 0.001 Then
                                subcurveArr.Append(dedge.AsCurve)
                            Else
                                subcurveArr = New CurveArray
                                dcurveArr.Append(subcurveArr)
                                subcurveArr.Append(dedge.AsCurve)
                            End If
                        End If
                    End If

                Next

                Dim lineCross1 As IntersectionResultArray = Nothing '分割后的线与线交点集合1
                Dim lineCross2 As IntersectionResultArray = Nothing '分割后的线与线交点集合2

                For Each cs As CurveArray In dcurveArr
                    ' A run's first and last curves are the ends used to find where frame curves
                    ' meet it.
                    Dim c1 As Curve = cs(0)
                    Dim c2 As Curve = cs(cs.Size - 1)
                    Dim newCurves As New List(Of Curve)
                    For Each curve As Curve In dCurves

                        curve.Intersect(c1, lineCross1)
                        curve.Intersect(c2, lineCross2)
                        Dim cross As New List(Of XYZ)
                        ' When one frame curve meets both run ends, the piece at index 1 of
                        ' CutCurve's result joins the run, and no further frame curves are checked
                        ' for that run.
                        If lineCross1 IsNot Nothing AndAlso lineCross2 IsNot Nothing Then

                            cross.Add(lineCross1(0).XYZPoint)
                            cross.Add(lineCross2(0).XYZPoint)

                            newCurves.Add(CutCurve(curve, cross)(1))
                            Exit For
                        Else
                            If lineCross1 IsNot Nothing Then cross.Add(lineCross1(0).XYZPoint)
                            If lineCross2 IsNot Nothing Then cross.Add(lineCross2(0).XYZPoint)

                            Dim curves As List(Of Curve) = CutCurve(curve, cross)
                            Dim cutCurve1 As Curve = curves(0)
                            Dim cutCurve2 As Curve = curves(1)
                        End If
                    Next
                    ' Frame pieces are appended after the run's own edges.
                    For Each c As Curve In newCurves
                        cs.Append(c)
                    Next
                Next
            End If

            ' Every edge loop is added to dCurveAraar as a CurveArray through EdgeArrToCurveArr.
            dCurveAraar.Append(EdgeArrToCurveArr(edgeArr))
            i = i + 1
        Next

        ' The opening is created inside a named transaction, which Revit requires for document
        ' changes.
        Using tp1 As Transaction = New Transaction(doc, "Create Opening")
        tp1.Start()

        doc.Create.NewOpening(dWall, XYZ.Zero, XYZ.Zero)

        For Each curveArr As CurveArray In dCurveAraar
        Next

        ' Committing keeps the new opening in the document.
        tp1.Commit()
        End Using

        Return dCurvesList
    End Function

End Class
