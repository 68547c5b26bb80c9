' Sorts the faces of a Revit solid into surface groups and totals their areas in square
' millimetres: template faces, brush faces, end (dt) faces, and the highest upward and lowest
' downward faces. Each routine walks the solid's faces once, classifying every face by its normal
' at the parameter centre (0.5, 0.5). Face areas in Revit's square-foot internal units are
' multiplied by 304.8 squared. The three GetLBMouldFaces variants share one top/bottom scheme but
' take a wall's run direction from different sources: the element's location curve, its host
' walls, or a line joining two chosen faces. Area totals and face collections are ByRef outputs
' that callers reset between elements.
Imports Autodesk.Revit.DB
Imports System.Math
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Splits faces into template and brush groups. Upward faces (normal Z within PRECISION of 1)
    ''' count as brush only, because they are not formed against a template. Downward, other planar
    ''' and non-planar faces count as both. Areas are added onto the incoming totals rather than
    ''' replacing them. The topestFaces and lowestFaces collections must be non-null on entry,
    ''' because a face level with the sentinel height would be added to them without a prior
    ''' allocation.
    ''' </summary>
    Public Sub GetTempleteBrushLengthAndFace6(ByVal elem As Element, ByVal s As Solid, ByRef colTempliteFace As Collection,
                                     ByRef colBrushFace As Collection, ByRef dtFaces As Collection, ByRef topestFaces As Collection,
                                     ByRef lowestFaces As Collection, ByRef sideFace As Collection, ByRef sideArea As Double,
                                     ByRef templeteArea As Double, ByRef brushArea As Double, ByRef dtArea As Double)
        Dim TempliteFace As PlanarFace
        If colTempliteFace Is Nothing Then
            colTempliteFace = New Collection
        End If

        If colBrushFace Is Nothing Then
            colBrushFace = New Collection
        End If

        If dtFaces Is Nothing Then
            dtFaces = New Collection
        End If


        ' Integer.MinValue and Integer.MaxValue act as sentinels, so the first upward or downward
        ' face always starts a new group.
        Dim topestZ As Double = Integer.MinValue
        Dim lowestZ As Double = Integer.MaxValue

        For Each f As Face In s.Faces
            If TypeOf (f) Is PlanarFace Then
                TempliteFace = f
                Dim norm As XYZ = TempliteFace.ComputeNormal(New UV(0.5, 0.5))

                ' For an upward face level with the current top within PRECISION, the face joins
                ' topestFaces. A higher face discards the group and starts a new one, so only the
                ' highest level survives.
                If Abs(norm.Z - 1) < PRECISION Then
                    Dim p As XYZ = f.Evaluate(New UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    If Abs(p.Z - topestZ) < PRECISION Then
                        topestFaces.Add(f)
                    ElseIf p.Z > topestZ Then
                        topestZ = p.Z
                        topestFaces = New Collection
                        topestFaces.Add(f)
                    End If

                ElseIf Abs(norm.Z + 1) < PRECISION Then

                    ' Downward faces mirror the upward case. A face at the lowest Z joins
                    ' lowestFaces, and a strictly lower one replaces the collection.
                    Dim p = f.Evaluate(New UV(0.5, 0.5))
                    colBrushFace.Add(f)
                    colTempliteFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    templeteArea += f.Area * 304.8 * 304.8
                    If Abs(p.Z - lowestZ) < PRECISION Then
                        lowestFaces.Add(f)
                    ElseIf p.Z < lowestZ Then
                        lowestZ = p.Z
                        lowestFaces = New Collection
                        lowestFaces.Add(f)
                    End If

                Else
                    ' Vertical and sloped planar faces, whatever their direction, count toward
                    ' both totals.
                    colBrushFace.Add(f)
                    colTempliteFace.Add(f)
                    brushArea += f.Area * 304.8 * 304.8
                    templeteArea += f.Area * 304.8 * 304.8
                End If
            Else
                ' Curved faces are never classified by normal and always count toward both totals.
                colTempliteFace.Add(f)
                colBrushFace.Add(f)
                templeteArea += f.Area * 304.8 * 304.8
                brushArea += f.Area * 304.8 * 304.8

            End If

        Next


    End Sub
    ''' <summary>
    ''' Builds the template face list around a run curve. The curve is the element's location curve
    ''' when it has one, otherwise a line between two planar face centres. Side faces near that
    ''' curve are split into end faces (dt) and side faces by angle to the curve. isaddtop adds
    ''' upward faces below the highest level, isNeedTop adds the highest ones, and isaddlow adds the
    ''' downward faces. Returns Nothing when elem or s is missing.
    ''' </summary>
    Private Function GetLBMouldFaces1(ByVal elem As Element, ByVal s As Solid, ByRef templeteArea As Double, ByRef dtArea As Double,
                                     ByRef dtFaces As Collection, ByRef topestFaces As Collection,
                                     ByRef lowestFaces As Collection, ByVal isNeedTop As Boolean, ByVal isNeedDt As Boolean,ByVal isaddtop As Boolean,ByVal isaddlow As Boolean) As Collection
        If elem Is Nothing OrElse s Is Nothing Then
            Return Nothing
        End If
        If dtFaces Is Nothing Then
            dtFaces = New Collection
        End If
        Dim resultFaces As New Collection

        Dim cloneSolid As Solid = Nothing
        Dim virtualElemCrv As Curve = Nothing

        If TypeOf elem.Location Is LocationCurve Then
            virtualElemCrv = CType(elem.Location, LocationCurve).Curve
        Else
            ' Two planar faces are chosen by the area comparisons. When a face is smaller than the
            ' current maxArea, that face takes its place and the old one moves into secmaxArea.
            ' The line between their centre points stands in for the run curve.
            Dim maxArea As PlanarFace = Nothing
            Dim secmaxArea As PlanarFace = Nothing
            For Each f As Face In s.Faces
                If TypeOf f Is PlanarFace Then
                    If maxArea Is Nothing Then
                        maxArea = f
                    ElseIf maxArea.Area > f.Area Then
                        secmaxArea = maxArea
                        maxArea = f
                    ElseIf secmaxArea Is Nothing Then
                        secmaxArea = f
                    ElseIf secmaxArea.Area > f.Area Then
                        secmaxArea = f
                    End If
                End If

            Next
            Dim maxAreaPt As XYZ = maxArea.Evaluate(New UV(0.5, 0.5))
            Dim secmaxAreaPt As XYZ = secmaxArea.Evaluate(New UV(0.5, 0.5))
            virtualElemCrv = Line.CreateBound(maxAreaPt, secmaxAreaPt)
        End If


        ' The curve end points are used for the proximity test on side faces.
        Dim p1 = virtualElemCrv.GetEndPoint(0)
        Dim p2 = virtualElemCrv.GetEndPoint(1)


        Dim topestZ As Double = Integer.MinValue
        Dim lowestZ As Double = Integer.MaxValue
        For Each f As Face In s.Faces

            If TypeOf (f) Is PlanarFace Then
                Dim norm As XYZ = CType(f, PlanarFace).ComputeNormal(New UV(0.5, 0.5))

                If Abs(norm.Z - 1) < PRECISION Then
                    Dim p = f.Evaluate(New UV(0.5, 0.5))
                    ' When the caller passes Nothing, the first upward face seeds the top level.
                    ' When the caller passes a filled collection, topestZ is still the sentinel,
                    ' so the first upward face counts as higher and the incoming faces go to the
                    ' result if isaddtop is set.
                    If topestFaces Is Nothing Then
                        topestZ = p.Z
                        topestFaces = New Collection
                        topestFaces.Add(f)
                    ElseIf Abs(p.Z - topestZ) < PRECISION Then
                        topestFaces.Add(f)

                    ElseIf p.Z > topestZ Then
                        ' Upward faces that are displaced from the top group are template faces
                        ' only when isaddtop is set. For example, with tops at Z 3 and then a face
                        ' at Z 5, the Z 3 faces go to the result and Z 5 becomes the new top.
                        If isaddtop Then
                            For Each TopestFace As Face In topestFaces
                                resultFaces.Add(TopestFace)
                                templeteArea += TopestFace.Area * 304.8 * 304.8
                            Next
                        End If
                        topestZ = p.Z
                        topestFaces = New Collection
                        topestFaces.Add(f)

                    else
                        ' An upward face lower than the current top is never tracked, and it is
                        ' added only under isaddtop.
                        if isaddtop then
                            resultFaces.Add(f)
                            templeteArea += f.Area * 304.8 * 304.8
                            End if
                    End If


                ElseIf Abs(norm.Z + 1) < PRECISION Then

                    Dim p = f.Evaluate(New UV(0.5, 0.5))
                    ' Each downward face is added under isaddlow, independent of its level. The
                    ' lowest-level tracking still runs for every downward face.
                    If isaddlow Then
                        resultFaces.Add(f)
                        templeteArea += f.Area * 304.8 * 304.8
                    End If
                    If Abs(p.Z - lowestZ) < PRECISION Then
                        lowestFaces.Add(f)
                    ElseIf p.Z < lowestZ Then
                        lowestZ = p.Z
                        lowestFaces = New Collection
                        lowestFaces.Add(f)
                    End If

                Else

                    ' A side face is tested against the curve only when the curve crosses it, or
                    ' when either curve end point lies less than 2 from its plane, as measured by
                    ' CalcPointToFaceDistance.
                    If CalcGeometry3D.IsCurveFaceIntersect(virtualElemCrv, f) OrElse
                       CalcGeometry3D.CalcPointToFaceDistance(CType(f, PlanarFace), p1) < 2 OrElse
                       CalcGeometry3D.CalcPointToFaceDistance(CType(f, PlanarFace), p2) < 2 Then
                        If TypeOf virtualElemCrv Is Line Then
                            ' For a straight run, a normal parallel or antiparallel to the line
                            ' marks an end face. An end face is recorded in dtFaces and dtArea
                            ' under isNeedDt, or dropped otherwise. A perpendicular normal falls
                            ' through to the slope test, and any other angle discards the face.
                            If Abs(norm.AngleTo(CType(virtualElemCrv, Line).Direction)) < PRECISION OrElse
                              Abs(norm.AngleTo(CType(virtualElemCrv, Line).Direction) - Math.PI) < PRECISION Then
                                If Not isNeedDt Then
                                    Continue For
                                End If
                                resultFaces.Add(f)
                                dtFaces.Add(f)
                                dtArea += f.Area * 304.8 * 304.8

                                Continue For
                            ElseIf Abs(norm.AngleTo(CType(virtualElemCrv, Line).Direction) - Math.PI / 2) < PRECISION Then

                            Else
                                Continue For
                            End If

                        ElseIf TypeOf virtualElemCrv Is Arc Then
                            ' For an arc run, any horizontal normal near the arc is treated as an
                            ' end face.
                            If Abs(norm.Z) < PRECISION Then
                                If Not isNeedDt Then
                                    Continue For
                                End If
                                resultFaces.Add(f)
                                dtFaces.Add(f)
                                dtArea += f.Area * 304.8 * 304.8
                                Continue For
                            End If
                        End If
                    End If
                    ' The surviving faces become template faces only when their normal is more
                    ' than 60 degrees (PI/3) from straight up. Gently sloped upward faces are
                    ' therefore excluded, while steep and overhanging faces are kept.
                    If norm.AngleTo(XYZ.BasisZ) > Math.PI / 3 Then
                        resultFaces.Add(f)
                        templeteArea += f.Area * 304.8 * 304.8
                    End If

                End If
            Else
                ' Non-planar faces are always template faces.
                resultFaces.Add(f)
                templeteArea += f.Area * 304.8 * 304.8
            End If
        Next

        ' The highest-level upward faces are added last, so they are counted once and only when
        ' isNeedTop is set.
        If isNeedTop Then
            For Each TopestFace As Face In topestFaces
                resultFaces.Add(TopestFace)
                templeteArea += TopestFace.Area * 304.8 * 304.8
            Next
        End If
        Return resultFaces
    End Function
    ''' <summary>
    ''' Uses the same top, bottom and non-planar rules as GetLBMouldFaces1. Side faces, however, are
    ''' judged against the host walls of the wall sweep held in curEle rather than against elem's
    ''' own geometry.
    ''' </summary>
    Private Function GetLBMouldFaces2(ByVal elem As Element, ByVal s As Solid, ByRef templeteArea As Double, ByRef dtArea As Double,
                                     ByRef dtFaces As Collection, ByRef topestFaces As Collection,
                                     ByRef lowestFaces As Collection, ByVal isNeedTop As Boolean, ByVal isNeedDt As Boolean,ByVal isaddtop As Boolean,ByVal isaddlow As Boolean) As Collection
        If elem Is Nothing OrElse s Is Nothing Then
            Return Nothing
        End If
        Dim resultFaces As New Collection
        If dtFaces Is Nothing Then
            dtFaces = New Collection
        End If
        ' Each host id must resolve to an element whose Location is a LocationCurve, because the
        ' cast assumes it.
        Dim referenceLines As List(Of ElementId) = CType(curEle,WallSweep).GetHostIds()

        Dim lstWalls = New Collection
        For Each refer As ElementId In referenceLines

            Dim wallCrv = CType(PubModule.m_doc.GetElement(refer).Location, LocationCurve).Curve
            Dim winfo = New BaseGraphy.WallInfo()
            Dim pt1 = wallCrv.GetEndPoint(0)
            Dim pt2 = wallCrv.GetEndPoint(1)

            ' Only the midpoint and the end-to-end vector are kept, so for an arc host the
            ' direction is its chord.
            winfo.orgin = (pt1 + pt2) / 2
            winfo.direction = pt1 - pt2

            If TypeOf wallCrv Is Line Then
                winfo.isArc = False
            Else
                winfo.isArc = True
            End If
            lstWalls.Add(winfo)
        Next


        ' The top height starts at 0, unlike the sentinel used elsewhere. It is overwritten
        ' whenever topestFaces is Nothing on entry.
        Dim topestZ As Double =0
        Dim lowestZ As Double = Integer.MaxValue
        For Each f As Face In s.Faces

            If TypeOf (f) Is PlanarFace Then
                Dim TempliteFace As PlanarFace = f
                Dim norm As XYZ = CType(f, PlanarFace).ComputeNormal(New UV(0.5, 0.5))

                If Abs(norm.Z - 1) < PRECISION Then
                    Dim p = f.Evaluate(New UV(0.5, 0.5))
                    If topestFaces Is Nothing Then
                        topestZ = p.Z
                        topestFaces = New Collection
                        topestFaces.Add(f)
                    ElseIf Abs(p.Z - topestZ) < PRECISION Then
                        topestFaces.Add(f)

                    ElseIf p.Z > topestZ Then
                        if isaddtop then
                            For Each TopestFace As Face In topestFaces
                                resultFaces.Add(TopestFace)
                                templeteArea += TopestFace.Area * 304.8 * 304.8
                            Next
                            End If
                        topestZ = p.Z
                        topestFaces = New Collection
                        topestFaces.Add(f)
                    else
                        if isaddtop then
                            resultFaces.Add(f)
                            templeteArea += f.Area * 304.8 * 304.8
                        End if
                    End If

                ElseIf Abs(norm.Z + 1) < PRECISION Then

                    Dim p = f.Evaluate(New UV(0.5, 0.5))
                    if isaddlow then
                        resultFaces.Add(f)
                        templeteArea += f.Area * 304.8 * 304.8
                    end if

                    If Abs(p.Z - lowestZ) < PRECISION Then
                        lowestFaces.Add(f)
                    ElseIf p.Z < lowestZ Then
                        lowestZ = p.Z
                        lowestFaces = New Collection
                        lowestFaces.Add(f)
                    End If

                Else

                    Dim minWall As BaseGraphy.WallInfo = Nothing
                    Dim min As Double = Integer.MaxValue
                    For Each w As BaseGraphy.WallInfo In lstWalls
                        ' The nearest host is found by measuring from the host midpoint raised by
                        ' the face origin's Z to the face plane. The host with the smallest
                        ' distance wins, and the first host wins ties.
                        Dim dis = CalcGeometry3D.CalcPointToFaceDistance(TempliteFace,w.orgin+XYZ.BasisZ*TempliteFace.Origin.Z)
                        If minWall Is Nothing Then
                            minWall = w
                            min = dis
                        Else
                            If min > dis Then
                                minWall = w
                                min = dis
                            End If

                        End if
                    Next


                    ' A normal perpendicular to the nearest host's direction marks a long side and
                    ' makes a template face.
                    If Abs(norm.AngleTo(minWall.direction)-Math.PI/2) < PRECISION Then
                        resultFaces.Add(f)
                        templeteArea += f.Area * 304.8 * 304.8
                    ElseIf Abs(norm.AngleTo(minWall.direction)) < PRECISION OrElse Abs(norm.AngleTo(minWall.direction) - Math.PI) < PRECISION Then
                        ' A normal along the host direction marks an end face, which is kept only
                        ' under isNeedDt. Side faces at any other angle are dropped.
                        If isNeedDt Then
                            resultFaces.Add(f)
                            dtFaces.Add(f)
                            dtArea += f.Area * 304.8 * 304.8
                        End If

                    End If

                End If
            Else
                ' Non-planar faces are always template faces.
                resultFaces.Add(f)
                templeteArea += f.Area * 304.8 * 304.8
            End If
        Next

        ' The highest-level upward faces join the result only when isNeedTop is set.
        If isNeedTop Then
            For Each TopestFace As Face In topestFaces
                resultFaces.Add(TopestFace)
                templeteArea += TopestFace.Area * 304.8 * 304.8
            Next
        End If
        Return resultFaces
    End Function

    ''' <summary>
    ''' Treats the two planar faces picked by the area comparisons as the end faces (dt). Every
    ''' other face, planar or curved, that is neither upward nor downward becomes a template face
    ''' with no angle test. Upward and downward faces follow the same isaddtop, isNeedTop and
    ''' isaddlow rules as the other variants.
    ''' </summary>
    Private Function GetLBMouldFaces3(ByVal elem As Element, ByVal s As Solid, ByRef templeteArea As Double, ByRef dtArea As Double,
                                     ByRef dtFaces As Collection, ByRef topestFaces As Collection,
                                     ByRef lowestFaces As Collection, ByVal isNeedTop As Boolean, ByVal isNeedDt As Boolean,ByVal isaddtop As Boolean,ByVal isaddlow As Boolean) As Collection
        If elem Is Nothing OrElse s Is Nothing Then
            Return Nothing
        End If
        Dim resultFaces As New Collection
        If dtFaces Is Nothing Then
            dtFaces = New Collection
        End If

        Dim maxArea As PlanarFace = Nothing
        Dim secmaxArea As PlanarFace = Nothing
        For Each f As Face In s.Faces
            If TypeOf f Is PlanarFace Then
                If maxArea Is Nothing Then
                    maxArea = f
                ElseIf maxArea.Area > f.Area Then
                    secmaxArea = maxArea
                    maxArea = f
                ElseIf secmaxArea Is Nothing Then
                    secmaxArea = f
                ElseIf secmaxArea.Area > f.Area Then
                    secmaxArea = f
                End If
            End If

        Next
        Dim maxAreaPt As XYZ = maxArea.Evaluate(New UV(0.5, 0.5))
        Dim secmaxAreaPt As XYZ = secmaxArea.Evaluate(New UV(0.5, 0.5))
        ' The line between the two face centres is built here, but only the two faces themselves
        ' drive the classification that follows.
        Dim virtualElemCrv As Line =Line.CreateBound(maxAreaPt,secmaxAreaPt)


        Dim p1 = virtualElemCrv.GetEndPoint(0)
        Dim p2 = virtualElemCrv.GetEndPoint(1)


        Dim topestZ As Double = Integer.MinValue
        Dim lowestZ As Double = Integer.MaxValue
        For Each f As Face In s.Faces
            ' The two chosen faces are skipped here so they are never counted as template faces.
            ' They are handled after the loop.
            If f.Equals(secmaxArea) OrElse f.Equals(maxArea) Then
                Continue For
            End If
            If TypeOf (f) Is PlanarFace Then
                Dim norm As XYZ = CType(f, PlanarFace).ComputeNormal(New UV(0.5, 0.5))

                If Abs(norm.Z - 1) < PRECISION Then
                    Dim p = f.Evaluate(New UV(0.5, 0.5))
                    If topestFaces Is Nothing Then
                        topestZ = p.Z
                        topestFaces = New Collection
                        topestFaces.Add(f)
                    ElseIf Abs(p.Z - topestZ) < PRECISION Then
                        topestFaces.Add(f)

                    ElseIf p.Z > topestZ Then
                        if isaddtop then
                            For Each TopestFace As Face In topestFaces
                                resultFaces.Add(TopestFace)
                                templeteArea += TopestFace.Area * 304.8 * 304.8
                            Next
                            End If
                        topestZ = p.Z
                        topestFaces = New Collection
                        topestFaces.Add(f)
                    else
                        If isaddtop then
                        resultFaces.Add(f)
                        templeteArea += f.Area * 304.8 * 304.8
                        End if
                    End If

                ElseIf Abs(norm.Z + 1) < PRECISION Then

                    Dim p = f.Evaluate(New UV(0.5, 0.5))
                    if isaddlow then
                        resultFaces.Add(f)
                        templeteArea += f.Area * 304.8 * 304.8
                    end if
                    If Abs(p.Z - lowestZ) < PRECISION Then
                        lowestFaces.Add(f)
                    ElseIf p.Z < lowestZ Then
                        lowestZ = p.Z
                        lowestFaces = New Collection
                        lowestFaces.Add(f)
                    End If
                Else
                        ' Any remaining vertical or sloped planar face is a template face.
                        resultFaces.Add(f)
                        templeteArea += f.Area * 304.8 * 304.8
                End If
            Else
                resultFaces.Add(f)
                templeteArea += f.Area * 304.8 * 304.8
            End If

        Next


        ' The highest-level upward faces are added only under isNeedTop.
        If isNeedTop Then
            For Each TopestFace As Face In topestFaces
                resultFaces.Add(TopestFace)
                templeteArea += TopestFace.Area * 304.8 * 304.8
            Next
        End If
        ' With isNeedDt, the two chosen faces are appended to both dtFaces and the result.
        If isNeedDt Then
            dtFaces.Add(secmaxArea)
            dtFaces.Add(maxArea)
            resultFaces.Add(secmaxArea)
            resultFaces.Add(maxArea)
            ' dtArea is assigned rather than added to, so any value passed in is replaced by the
            ' sum of these two faces.
            dtArea = (secmaxArea.Area + maxArea.Area) * 304.8 * 304.8
        End If


        Return resultFaces
    End Function

End Class
