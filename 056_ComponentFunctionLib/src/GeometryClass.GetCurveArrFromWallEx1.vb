' Builds closed outline loops for a wall's mid-thickness section by measuring a temporary copy of
' the wall instead of the wall itself. The copy's solid faces are shifted half the wall width
' toward its centre: straight walls use a planar face and arc walls use a cylindrical face. Loops
' that touch the wall's base outline are merged into the first loop. If that loop ends up with
' more than four curves, its curves off the base outline are regrouped into joined chains, and
' each chain is closed with a line or arc. The copy is then deleted and every curve is shifted
' back by the copy offset, so all work between the copy and the deletion happens at the shifted
' position.
Imports System.Drawing
Imports System.Math
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitGeometryLib

Partial Public Class GeometryClass
    Public Shared Function GetCurveArrFromWallEx1(ByVal doc As Document, ByVal app As Application, ByVal wall As Wall) As CurveArrArray
        Dim newWall As Wall = Nothing
        Try
            Dim needtocopyid As New List(Of ElementId)
            needtocopyid.Add(wall.Id)
            ' The wall is copied 2000 units along X so that measuring and deleting it never touch
            ' the original. The curves are shifted back by the same amount before returning.
            ' Copying and deleting modify the document, so the caller must have a transaction
            ' open.
            Dim newid As ElementId = Autodesk.Revit.DB.ElementTransformUtils.CopyElements(doc, needtocopyid, New XYZ(2000, 0, 0)).First
            newWall = doc.GetElement(newid)
        Catch ex As Exception
            ' If the copy fails, a dialog is shown and an empty collection is returned. Nothing
            ' was created, so there is nothing to delete.
            TaskDialog.Show("异常：", "发生不可推测的异常情况。")
            Return New CurveArrArray()
        End Try
        Dim wallfaces As New EdgeArrayArray
        Dim edgeCurveArrArray As New CurveArrArray
        Dim FinalCurveAayArray As New CurveArrArray
        '获得墙的拉伸几何
        Dim geometryOption As Options = app.Create.NewGeometryOptions
        geometryOption.ComputeReferences = True
        Dim geomElement As GeometryElement = Nothing
        Try
            geomElement = newWall.Geometry(geometryOption)
        Catch ex1 As Exception
            ' If the geometry can't be read, the copy is removed before returning empty, so a
            ' failed call leaves no stray wall behind.
            doc.Delete(newWall.Id)
            Return New CurveArrArray()
        End Try

        Dim geometryElement_Enumerator As IEnumerator = geomElement.GetEnumerator
        Dim locCurve As Curve = GeometryGraphy.GetLocationCurve(newWall)
        While geometryElement_Enumerator.MoveNext()
            Dim geometryObj As Solid = TryCast(geometryElement_Enumerator.Current, Solid)
            If geometryObj Is Nothing Then
                Continue While
            End If
            ' A near-empty solid ends the whole call. The copy is deleted, and whatever loops have
            ' been gathered so far are returned without the shift back.
            If geometryObj.Volume < 0.001 Then
                doc.Delete(newWall.Id)
                Return edgeCurveArrArray
            End If
            Dim geometryObj_FaceIterator As FaceArrayIterator = geometryObj.Faces.ForwardIterator
            Dim vec As XYZ
            If locCurve.GetType Is GetType(Line) Then
                ' Only the first face the iterator yields is used, and only if it is planar. If it
                ' is not planar, no loops are added from this solid.
                geometryObj_FaceIterator.MoveNext()
                Dim planeface As PlanarFace = TryCast(geometryObj_FaceIterator.Current, PlanarFace)
                If Not planeface Is Nothing Then
                    ' A solid's face normal points out of the solid, so the negated normal times
                    ' half the width moves the face inward onto the wall's mid-plane. For example,
                    ' width 0.5 and normal (0,1,0) give vec (0,-0.25,0).
                    vec = -newWall.Width * planeface.ComputeNormal(New UV(0.5, 0.5)) / 2
                    Dim edgeaayarray As EdgeArrayArrayIterator = planeface.EdgeLoops.ForwardIterator
                    While edgeaayarray.MoveNext
                        Dim edgearr As EdgeArray = TryCast(edgeaayarray.Current, EdgeArray)
                        If Not edgearr Is Nothing Then
                            wallfaces.Append(edgearr)
                        End If
                    End While
                End If
                For Each edgearr1 As EdgeArray In wallfaces
                    Dim newCurvearr As New CurveArray
                    For Each tmpedge As Edge In edgearr1
                        newCurvearr.Append(tmpedge.AsCurve.CreateTransformed(Transform.CreateTranslation(vec)))
                    Next
                    edgeCurveArrArray.Append(newCurvearr)
                Next
            ElseIf locCurve.GetType Is GetType(Arc) Then
                Dim listcylindricalface As New List(Of CylindricalFace)
                While geometryObj_FaceIterator.MoveNext()
                    Dim facetmp As CylindricalFace = TryCast(geometryObj_FaceIterator.Current, CylindricalFace)
                    If Not facetmp Is Nothing Then
                        listcylindricalface.Add(facetmp)
                    End If
                End While
                ' The first cylindrical face found is the one whose edge loops are offset. An arc
                ' wall with no cylindrical face would make this index fail.
                Dim cylFace As CylindricalFace = listcylindricalface(0)
                Dim edgeaayarray As EdgeArrayArrayIterator = cylFace.EdgeLoops.ForwardIterator
                While edgeaayarray.MoveNext
                    Dim edgearr As EdgeArray = TryCast(edgeaayarray.Current, EdgeArray)
                    If Not edgearr Is Nothing Then
                        wallfaces.Append(edgearr)
                    End If
                End While
                Dim arcCenter As XYZ = CType(locCurve, Arc).Center
                Dim arcRadius As Double = CType(locCurve, Arc).Radius
                Dim halfwallwidth As Double = newWall.Width / 2

                For Each edgearr1 As EdgeArray In wallfaces
                    Dim newCurvearr As New CurveArray
                    ' Each edge is moved radially by half the wall width toward the location
                    ' arc. The edge's type only chooses between a line and an arc.
                    For Each tmpedge As Edge In edgearr1
                        Dim edgeCurve As Curve = tmpedge.AsCurve
                        ' The curve midpoint is also moved radially, so that an arc edge can be
                        ' rebuilt through three points at the new radius.
                        Dim basiccVec As XYZ = edgeCurve.Evaluate(0.5, True)
                        ' The vectors from the centre are flattened to Z = 0, so each edge keeps
                        ' its height and moves only in plan.
                        Dim oldVec As XYZ = New XYZ(edgeCurve.GetEndPoint(0).X - arcCenter.X, edgeCurve.GetEndPoint(0).Y - arcCenter.Y, 0)
                        Dim newVec As XYZ = New XYZ(edgeCurve.GetEndPoint(1).X - arcCenter.X, edgeCurve.GetEndPoint(1).Y - arcCenter.Y, 0)
                        Dim oldPtVec As XYZ = New XYZ(basiccVec.X - arcCenter.X, basiccVec.Y - arcCenter.Y, 0)
                        Dim oldDistance As Double = oldVec.GetLength()
                        ' The sign of the half-width offset depends on whether the edge's start
                        ' point lies nearer the centre than the radius. With radius 10 and
                        ' width 1, edge points at radius 9.5 or 10.5 land at radius 10.
                        If oldDistance < arcRadius Then
                            oldVec = oldVec.Normalize * halfwallwidth
                            newVec = newVec.Normalize * halfwallwidth
                            oldPtVec = oldPtVec.Normalize * halfwallwidth
                        Else
                            oldVec = oldVec.Normalize * -halfwallwidth
                            newVec = newVec.Normalize * -halfwallwidth
                            oldPtVec = oldPtVec.Normalize * -halfwallwidth
                        End If
                        Dim oldPt As XYZ = edgeCurve.GetEndPoint(0) + oldVec
                        Dim newPt As XYZ = edgeCurve.GetEndPoint(1) + newVec
                        Dim oldPtNew As XYZ = basiccVec + oldPtVec
                        If TypeOf tmpedge.AsCurve Is Line Then
                            newCurvearr.Append(CreateLine(oldPt, newPt))
                        ElseIf TypeOf tmpedge.AsCurve Is Arc Then
                            newCurvearr.Append(Arc.Create(oldPt, newPt, oldPtNew))
                        End If
                    Next
                    edgeCurveArrArray.Append(newCurvearr)
                Next
            End If
        End While
        Dim tmpfloor_Exist As Boolean = False
        ' The four-curve base outline below is built only in family documents. Other documents
        ' take their base outline from GetCurveArrFromWall.
        If doc.IsFamilyDocument Then
            tmpfloor_Exist = True
        End If
        Dim baseCurveArray As New CurveArray
        ' In a family document, the base outline is a four-curve loop: the location curve, a
        ' riser, the location raised by the wall height and reversed, and a riser back down.
        If tmpfloor_Exist = True Then
            ' The raised copy of the location curve runs from end to start, so the four curves
            ' form one continuous loop. For example, a location from A to B gives A→B, B→B+h,
            ' B+h→A+h, A+h→A.
            Dim pixianjianju As Double = newWall.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble
            Dim pixianmianjianju As New XYZ(0, 0, pixianjianju)
            Dim oldlocation As Curve = GeometryGraphy.GetLocationCurve(newWall)
            Dim oldCopyLine As Curve = CreateLine(oldlocation.GetEndPoint(1) + pixianmianjianju, oldlocation.GetEndPoint(0) + pixianmianjianju)
            Dim line1 As Curve = CreateLine(oldlocation.GetEndPoint(1), oldCopyLine.GetEndPoint(0))
            Dim line2 As Curve = CreateLine(oldCopyLine.GetEndPoint(1), oldlocation.GetEndPoint(0))
            baseCurveArray.Append(oldlocation)
            baseCurveArray.Append(line1)
            baseCurveArray.Append(oldCopyLine)
            baseCurveArray.Append(line2)
        Else

            ' baseCurveArray is handed to GetCurveArrFromWall. The matching below uses whatever
            ' curves it holds afterwards.
            GeometryClass.GetCurveArrFromWall(doc, app, newWall, baseCurveArray, Nothing)
        End If
        Dim IsStartCurve As Boolean = False
        ' A loop counts as lying on the base outline as soon as any one of its curves does. The
        ' first such loop is placed at index 0, and the curves of every later such loop are
        ' appended to it. Loops with no curve on the base outline stay separate.
        For Each curveArr As CurveArray In edgeCurveArrArray
            Dim isAdd As Boolean = True
            For Each tmpcurvve As Curve In curveArr
                If GeometryMath.CurveOnCurveArray(tmpcurvve, baseCurveArray, False) Then '在墙体的基线上
                    If IsStartCurve = False Then
                        FinalCurveAayArray.Insert(curveArr, 0)
                        IsStartCurve = True
                    Else
                        For Each tmpcur As Curve In curveArr
                            FinalCurveAayArray(0).Append(tmpcur)
                        Next

                    End If
                    isAdd = False
                    Exit For
                End If
            Next
            If isAdd = True Then

                FinalCurveAayArray.Append(curveArr)
            End If
        Next
        Dim finalCurvearrArray As New CurveArrArray '修复后的弧段集合
        ' A single rectangular face loop gives exactly four curves and skips this repair. Only a
        ' merged or more detailed first loop is rebuilt.
        If FinalCurveAayArray(0).Size > 4 Then
            Dim newcurvearr As New CurveArray
            ' Curves lying on the base outline are dropped here. The gaps they leave are closed
            ' again below.
            For Each tmpcurvve As Curve In FinalCurveAayArray(0)
                If GeometryMath.CurveOnCurveArray(tmpcurvve, baseCurveArray, False) Then '在墙体的基线上
                Else '不在墙体基线上
                    newcurvearr.Append(tmpcurvve)
                End If
            Next
            Dim newCopycurvearr As New CurveArray
            Dim countOld As Integer = 0
            For Each curvee As Curve In newcurvearr
                If newCopycurvearr.Size = 0 Then
                    newCopycurvearr.Append(curvee)
                    countOld += 1
                Else
                    ' Consecutive curves that join the previous curve stay in one chain. The first
                    ' curve that doesn't join starts a new chain.
                    If GeometryMath.IsJoinCurves(curvee, newCopycurvearr(newCopycurvearr.Size - 1), False, 0) Then  '相连则添加
                        newCopycurvearr.Append(curvee)
                    Else
                        finalCurvearrArray.Append(newCopycurvearr)
                        newCopycurvearr = New CurveArray
                        newCopycurvearr.Append(curvee)
                    End If

                End If
            Next
            ' If the last chain's end joins the first chain's start, the loop was broken where the
            ' iteration began. The last chain's curves are then inserted in order at the front of
            ' the first chain, making one continuous chain.
            If newCopycurvearr.Size <> 0 Then
                If finalCurvearrArray.Size = 0 Then
                    finalCurvearrArray.Append(newCopycurvearr)
                Else
                    '如果强行弧段自己连接 
                    If GeometryMath.IsJoinCurves(newCopycurvearr(newCopycurvearr.Size - 1), finalCurvearrArray(0).Item(0), False, 0) Then
                        Dim countOldTmp As Integer = 0
                        For Each ccc As Curve In newCopycurvearr
                            finalCurvearrArray(0).Insert(ccc, countOldTmp)
                            countOldTmp += 1
                        Next
                    Else
                        finalCurvearrArray.Append(newCopycurvearr)
                    End If

                End If

            End If

            ' Each chain is closed from the start of its first curve to the end of its last.
            ' Straight walls get a line; arc walls get an arc when both ends are at the same
            ' height, and a line otherwise.
            For Each tmpcurarr As CurveArray In finalCurvearrArray
                Dim ca0 As Curve = tmpcurarr.Item(0)
                Dim caE As Curve = tmpcurarr.Item(tmpcurarr.Size - 1)
                Dim ptStart As XYZ = ca0.GetEndPoint(0)
                Dim ptEnd As XYZ = caE.GetEndPoint(1)
                If locCurve.GetType Is GetType(Line) Then
                    Dim newLine As Line = CreateLine(ptStart, ptEnd)
                    If Not newLine Is Nothing Then
                        tmpcurarr.Append(newLine)
                    End If
                ElseIf locCurve.GetType Is GetType(Arc) Then

                    If GeometryMath.double_equals(ptStart.Z, ptEnd.Z) Then
                        Dim scurveArc As Arc = locCurve
                        ' The arc is centred on the location arc's centre, lifted to the chain's
                        ' height, and its radius is taken from the end point.
                        Dim newcenterpt As New XYZ(scurveArc.Center.X, scurveArc.Center.Y, ptEnd.Z)
                        Dim radius As Double = ptEnd.DistanceTo(newcenterpt)

                        Dim pt As XYZ = (ptStart + ptEnd) / 2
                        Dim pt_vec As XYZ = pt - newcenterpt
                        ' AngleTo only gives values from 0 to π. When pt_vec has negative Y, the
                        ' angle is replaced by 2π minus it, so the third point lands on the same
                        ' side as the chord midpoint. For example, pt_vec (0,-1) gives π/2, which
                        ' becomes 3π/2 and places the point below the centre.
                        Dim ang As Double = m_XAxis.AngleTo(pt_vec)
                        If pt_vec.Y < 0.0 Then
                            ang = 2 * Math.PI - ang
                        End If
                        pt = newcenterpt + New XYZ(Math.Cos(ang) * radius, Math.Sin(ang) * radius, 0)
                        Dim newfinalArc As Arc = Arc.Create(ptStart, ptEnd, pt)
                        tmpcurarr.Append(newfinalArc)
                    Else
                        Dim newLine As Line = CreateLine(ptStart, ptEnd)
                        If Not newLine Is Nothing Then
                            tmpcurarr.Append(newLine)
                        End If
                    End If

                End If


            Next
        End If
        ' The closed chains are added after the existing loops. The merged first loop stays at
        ' index 0.
        For Each tmpcurarr As CurveArray In finalCurvearrArray
            FinalCurveAayArray.Append(tmpcurarr)
        Next
        ' The copy is deleted only after every curve has been derived from it. The curves are
        ' standalone geometry and don't need the wall to exist.
        doc.Delete(newWall.Id)
        Dim ToMove As New CurveArrArray
        For Each tmpca As CurveArray In FinalCurveAayArray
            Dim curvarr As New CurveArray
            For Each curve1 As Curve In tmpca
                ' Each curve is translated by the opposite of the copy offset, which puts the
                ' result back at the original wall's position.
                curve1 = curve1.CreateTransformed(Transform.CreateTranslation(New XYZ(-2000, 0, 0)))
                curvarr.Append(curve1)
            Next
            ToMove.Append(curvarr)
        Next
        Return ToMove
    End Function

End Class
