' Builds the stair drawing annotations in Revit and provides the geometry helpers they rely on.
' The curve-loop routines snap loop segments to a list of points and compare loops by the bounding
' extents of their endpoints. The box helpers grow bounding boxes along chosen axes. Level and
' face dimensions share one ReferenceArray: DrawLevelTag returns the level references so
' DrawFaceTag1 can add them to face and edge references in a single dimension. GetViewSet gathers
' the element ids to show in a view and records them per class name in the staircase's ViewInf
' entry.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Visual
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports CXSolidClass
Imports GraphicsMathLib
Imports PlaneDrawLib.ClassData
Imports PlaneDrawLib.FmlClass
Imports RevitLibIxreVik.GetRevitElementClass

Partial Public Class CreateStairsFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each curve, collects the PtList points lying within Precision of either endpoint. Curves
    ''' with fewer than two such points are kept unchanged. Curves whose two endpoints both match
    ''' are dropped. Otherwise the curve is rebuilt as one or two new lines that end at the nearest
    ''' matched points. Results are appended to tempcurve, which is never cleared, so the caller
    ''' owns and resets it.
    ''' </summary>
    Private Sub AppendCurve(ByVal curve1 As CurveLoop, ByVal PtList As List(Of XYZ), ByRef tempcurve As List(Of Curve), Optional ByVal Precision As Double = 0.0003)
        For Each l As Curve In curve1
            Dim FindListPt As List(Of XYZ) = PtList.Where(Function(pPt) pPt.IsAlmostEqualTo(l.GetEndPoint(0), Precision) OrElse pPt.IsAlmostEqualTo(l.GetEndPoint(1), Precision)).ToList
            If FindListPt.Count > 1 Then
                Dim SPt As XYZ = l.GetEndPoint(0)
                Dim EPt As XYZ = l.GetEndPoint(1)
                If HasSamePoint(FindListPt, SPt, Precision) AndAlso HasSamePoint(FindListPt, EPt, Precision) Then
                    Continue For
                ElseIf HasSamePoint(FindListPt, SPt, Precision) Then
                    Dim FPt As XYZ = FindListPt.OrderBy(Function(p1) p1.DistanceTo(SPt)).FirstOrDefault
                    Dim newLine As Line = Line.CreateBound(EPt, FPt)
                    tempcurve.Add(newLine)
                ElseIf HasSamePoint(FindListPt, EPt, Precision) Then
                    Dim FPt As XYZ = FindListPt.OrderBy(Function(p1) p1.DistanceTo(EPt)).FirstOrDefault
                    Dim newLine As Line = Line.CreateBound(SPt, FPt)
                    tempcurve.Add(newLine)
                Else
                    Dim FPt As XYZ = FindListPt.OrderBy(Function(p1) p1.DistanceTo(SPt)).FirstOrDefault
                    Dim newLine As Line = Line.CreateBound(SPt, FPt)
                    tempcurve.Add(newLine)
                    Dim SPt1 As XYZ = FindListPt.OrderBy(Function(p1) p1.DistanceTo(EPt)).FirstOrDefault
                    Dim newLine1 As Line = Line.CreateBound(EPt, SPt1)
                    tempcurve.Add(newLine1)
                End If
            Else
                tempcurve.Add(l)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends each curve of the input to a new CurveLoop in its original order and returns the new
    ''' loop.
    ''' </summary>
    Private Function TidyCurveloop(ByVal curve1 As CurveLoop) As CurveLoop
        Dim tempreturn As New CurveLoop
        For index As Integer = 0 To curve1.Count - 1
            Dim dCurve As Curve = curve1(index)
            If index + 1 < curve1.Count Then
                Dim dCurve1 As Curve = curve1(index + 1)
                Dim testline As Line = dCurve
                Dim testline1 As Line = dCurve1
                If testline.Direction.IsAlmostEqualTo(testline1.Direction) Then

                End If
            Else
                Dim dCurve1 As Curve = curve1(0)
            End If
            tempreturn.Append(dCurve)
        Next
        Return tempreturn
    End Function

    ''' <summary>
    ''' Treats two loops as the same when their endpoint bounding boxes agree corner by corner
    ''' within 0.0003 feet. Shape is not compared, so two loops spanning (0,0,0)-(1,1,0) match even
    ''' if one is a square and the other an L-shape.
    ''' </summary>
    Private Function HasSameCurveloop(ByVal CurveLoopList As List(Of CurveLoop), ByVal tempCurveLoop As CurveLoop) As Boolean
        ' Seed values are extremes so that the first endpoint always replaces them.
        Dim MinPt As New XYZ(Double.MaxValue, Double.MaxValue, Double.MaxValue)
        Dim MaxPt As New XYZ(Double.MinValue, Double.MinValue, Double.MinValue)
        FindMaxAndMinPtByCurveLoop(tempCurveLoop, MaxPt, MinPt)
        For Each pCurveLoop As CurveLoop In CurveLoopList
            Dim MinPtp As New XYZ(Double.MaxValue, Double.MaxValue, Double.MaxValue)
            Dim MaxPtp As New XYZ(Double.MinValue, Double.MinValue, Double.MinValue)
            FindMaxAndMinPtByCurveLoop(pCurveLoop, MaxPtp, MinPtp)
            If IsSamePoint(MinPt, MinPtp, 0.0003) AndAlso IsSamePoint(MaxPt, MaxPtp, 0.0003) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Widens maxPt and minPt component by component to cover every curve endpoint in cl. Because
    ''' both arguments are ByRef and only widened, callers must seed them with extreme values, and
    ''' repeated calls accumulate bounds across several loops. Only endpoints are measured, so an
    ''' arc bulging past its ends is not covered. An empty loop leaves the seeds unchanged.
    ''' </summary>
    Private Sub FindMaxAndMinPtByCurveLoop(ByVal cl As CurveLoop, ByRef maxPt As XYZ, ByRef minPt As XYZ)
        For Each curve As Curve In cl
            Dim pt1 As XYZ = curve.GetEndPoint(0)
            Dim pt2 As XYZ = curve.GetEndPoint(1)
            If pt1.X < minPt.X Then minPt = New XYZ(pt1.X, minPt.Y, minPt.Z)
            If pt1.Y < minPt.Y Then minPt = New XYZ(minPt.X, pt1.Y, minPt.Z)
            If pt1.Z < minPt.Z Then minPt = New XYZ(minPt.X, minPt.Y, pt1.Z)
            If pt1.X > maxPt.X Then maxPt = New XYZ(pt1.X, maxPt.Y, maxPt.Z)
            If pt1.Y > maxPt.Y Then maxPt = New XYZ(maxPt.X, pt1.Y, maxPt.Z)
            If pt1.Z > maxPt.Z Then maxPt = New XYZ(maxPt.X, maxPt.Y, pt1.Z)

            If pt2.X < minPt.X Then minPt = New XYZ(pt2.X, minPt.Y, minPt.Z)
            If pt2.Y < minPt.Y Then minPt = New XYZ(minPt.X, pt2.Y, minPt.Z)
            If pt2.Z < minPt.Z Then minPt = New XYZ(minPt.X, minPt.Y, pt2.Z)
            If pt2.X > maxPt.X Then maxPt = New XYZ(pt2.X, maxPt.Y, maxPt.Z)
            If pt2.Y > maxPt.Y Then maxPt = New XYZ(maxPt.X, pt2.Y, maxPt.Z)
            If pt2.Z > maxPt.Z Then maxPt = New XYZ(maxPt.X, maxPt.Y, pt2.Z)
        Next
    End Sub
    ''' <summary>
    ''' Places a drawing-title instance for view sv when a title symbol is found, and does nothing
    ''' otherwise. Any exception raised while placing it is caught and ignored, so a failed title
    ''' leaves the view untouched.
    ''' </summary>
    Public Shared Sub ViewTag(ByVal doc As Document, ByVal sc As Staircases, ByVal sv As View, Optional ByVal isLm As Boolean = True, Optional ByVal index As Integer = 0)
        Dim ft As FamilySymbol = Nothing
        ft = DrawNameLogoClass.GetTitltFamilySymbol(doc)
        If ft IsNot Nothing Then
            Try
                Dim landP As XYZ
                If isLm = True Then
                    ' Distances are converted from millimetres to Revit feet by dividing by 304.8,
                    ' so the title sits 2000 mm below the lowest level Z at the centre of the
                    ' staircase box in plan.
                    landP = New XYZ((sc.Box.Min.X + sc.Box.Max.X) / 2, (sc.Box.Min.Y + sc.Box.Max.Y) / 2, sc.GetLevelMInZ(doc, sc.Box.Min.Z) - 2000 / 304.8)
                    Dim LandingName As FamilyInstance = DrawNameLogoClass.CreateDrawingTitle(doc, sv, ft, landP, sv.Name.Replace("临时", ""), False)
                    ' The index selects a key from DirectionDic in its enumeration order, so it
                    ' must be less than the number of entries.
                    Dim Findcenter As CxXYZ = sc.DirectionDic.Keys.ToList()(index)
                    Dim tempBassY As XYZ = New XYZ(Findcenter.X, Findcenter.Y, Findcenter.Z)
                    ' When the chosen direction is within 45 degrees of -Y and the host version is
                    ' 2016, the title is turned 180 degrees about an axis along the view direction
                    ' through landP. It is then shifted 5 feet against the view's up direction.
                    If tempBassY.AngleTo(XYZ.BasisY.Negate) < Math.PI / 4 AndAlso doc.Application.VersionNumber = 2016 Then
                        Dim line1 As Line = Line.CreateBound(landP - sv.ViewDirection * 2, landP + sv.ViewDirection * 2)
                        ElementTransformUtils.RotateElement(doc, LandingName.Id, line1, Math.PI)
                        ElementTransformUtils.MoveElement(doc, LandingName.Id, -sv.UpDirection * 5)
                    End If
                Else
                    ' In non-landing mode the title is centred on the crop box in X and Z and
                    ' placed 3000 mm below its minimum Y. The crop box coordinates are used as
                    ' stored, without applying its transform.
                    landP = New XYZ((sv.CropBox.Min.X + sv.CropBox.Max.X) / 2, sv.CropBox.Min.Y - 3000 / 304.8, (sv.CropBox.Min.Z + sv.CropBox.Max.Z) / 2)
                    Dim LandingName As FamilyInstance = DrawNameLogoClass.CreateDrawingTitle(doc, sv, ft, landP, sv.Name.Replace("临时", ""), False)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns -1 when any value in FaceDic lies within Precision millimetres of z (both in feet),
    ''' and 0 otherwise. For example, with d = 1.0 and z = 1.002, the gap is 0.002 ft, about 0.61
    ''' mm, which is under 1 mm, so the result is -1. An empty list returns 0.
    ''' </summary>
    Public Shared Function IsZContains(ByVal FaceDic As List(Of Double), ByVal z As Double, Optional ByVal Precision As Double = 1) As Double
        For Each d As Double In FaceDic
            If Math.Abs(d - z) < Precision / 304.8 Then
                Return -1
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Grows the box by exp on every side in its own coordinates and keeps the original transform.
    ''' For example, Min (0,0,0) and Max (10,10,10) with exp 1 give (-1,-1,-1) and (11,11,11). A
    ''' negative exp shrinks the box.
    ''' </summary>
    Public Shared Function ZoomBox(ByVal box As BoundingBoxXYZ, ByVal exp As Double) As BoundingBoxXYZ
        Dim Newbox As BoundingBoxXYZ = New BoundingBoxXYZ()
        Newbox.Transform = box.Transform
        Newbox.Min = New XYZ(box.Min.X - exp, box.Min.Y - exp, box.Min.Z - exp)
        Newbox.Max = New XYZ(box.Max.X + exp, box.Max.Y + exp, box.Max.Z + exp)
        Return Newbox
    End Function
    ''' <summary>
    ''' Same as ZoomBox, but only the local X extent changes.
    ''' </summary>
    Public Shared Function ZoomBoxX(ByVal box As BoundingBoxXYZ, ByVal exp As Double) As BoundingBoxXYZ
        Dim Newbox As BoundingBoxXYZ = New BoundingBoxXYZ()
        Newbox.Transform = box.Transform
        Newbox.Min = New XYZ(box.Min.X - exp, box.Min.Y, box.Min.Z)
        Newbox.Max = New XYZ(box.Max.X + exp, box.Max.Y, box.Max.Z)
        Return Newbox
    End Function
    ''' <summary>
    ''' Same as ZoomBox, but only the local Y extent changes.
    ''' </summary>
    Public Shared Function ZoomBoxY(ByVal box As BoundingBoxXYZ, ByVal exp As Double) As BoundingBoxXYZ
        Dim Newbox As BoundingBoxXYZ = New BoundingBoxXYZ()
        Newbox.Transform = box.Transform
        Newbox.Min = New XYZ(box.Min.X, box.Min.Y - exp, box.Min.Z)
        Newbox.Max = New XYZ(box.Max.X, box.Max.Y + exp, box.Max.Z)
        Return Newbox
    End Function
    ''' <summary>
    ''' Finds the dimension type and element type by exact name, keeping the last match if names
    ''' repeat. Both are passed to DrawNameLogoClass.CreateDimen, and the dimension type's text and
    ''' witness-line parameters are then set inside its own transaction. That transaction means the
    ''' caller must not already have one open on doc.
    ''' </summary>
    Public Shared Function DimensionTypeSet(ByVal doc As Document) As DimensionType
        Dim DimensionTypeGrid As DimensionType = Nothing
        Dim EleTypeDimension As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(DimensionType)).ToElements()
        Dim EleType As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).ToElements()
        Dim ElementTypeGridText As ElementType = Nothing
        For Each p As Element In EleTypeDimension
            If p.Name = "对角线_1.4mm_RomanD" Then
                DimensionTypeGrid = p
            End If
        Next
        For Each p As ElementType In EleType
            If p.Name = "对角线 1.4mm" Then
                ElementTypeGridText = p
            End If
        Next

        DrawNameLogoClass.CreateDimen(DimensionTypeGrid, EleTypeDimension, ElementTypeGridText, "对角线_1.4mm_RomanD", "对角线 1.4mm", 1.4, doc)
        Using tx As New Transaction(doc)
            tx.Start("设置标注字体大小")
            ' Parameters are looked up by their display names and the first match is used.
            ' SetValueString reads each value in the project's display units.
            DimensionTypeGrid.GetParameters("尺寸界线长度")(0).SetValueString("6")
            DimensionTypeGrid.GetParameters("尺寸界线延伸")(0).SetValueString("2")
            DimensionTypeGrid.GetParameters("文字字体")(0).[Set]("RomanD")
            DimensionTypeGrid.GetParameters("文字大小")(0).SetValueString("3")
            tx.Commit()
        End Using
        Return DimensionTypeGrid
    End Function
    ''' <summary>
    ''' For each listed class name, gets the matching elements visible in Viewpm and stores their
    ''' ids in sc.ViewInf(index) under that name. The ids are added to the result only when
    ''' EleShowList names that class. Grids in the view are always added. Dictionary.Add throws on a
    ''' repeated key, so a second call with the same index stops at the first name and reports the
    ''' error in the message box.
    ''' </summary>
    Private Function GetViewSet(ByVal sc As Staircases, ByVal index As Integer, ByVal EleShowList As List(Of String), ByVal Viewpm As View) As List(Of ElementId)
        Dim ElementNeedCollect As New List(Of String) From {"框架柱", "框架梁", "次梁", "连梁", "独立梁", "楼梯梁", "现浇板", "楼梯", "栏板", "栏杆", _
                                                            "门", "窗", "洞", "腰线", "挑檐天沟", "空调板", "雨篷"}
        Dim plist As New List(Of ElementId)
        Try
            For Each str As String In ElementNeedCollect
                Dim elelist As IList(Of Element) = GetElementByClassName(doc, str, Viewpm)
                Dim plist1 As List(Of ElementId) = elelist.Select(Function(e) e.Id).ToList()
                sc.ViewInf(index).Add(str, plist1)
                ' The cast-in-place slab class is matched against a different entry in the show
                ' list than its own name, so it is the one class whose visibility key differs.
                If str = "现浇板" Then
                    If EleShowList.Contains("楼板") Then
                        plist.AddRange(plist1)
                    End If
                Else
                    If EleShowList.Contains(str) Then
                        plist.AddRange(plist1)
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace, MsgBoxStyle.Information, "提示")
        End Try

        Dim tempL As FilteredElementCollector = New FilteredElementCollector(doc, Viewpm.Id).OfCategory(BuiltInCategory.OST_Grids)
        Dim gridlist As List(Of ElementId) = tempL.Select(Function(e) e.Id).ToList()
        For Each p As ElementId In gridlist
            ' Sets a parameter on the type of every grid in the view. Grids sharing a type update
            ' that type more than once.
            CType(doc.GetElement(doc.GetElement(p).GetTypeId()), GridType).GetParameters("非平面视图符号(默认)")(0).Set(3)
        Next
        plist.AddRange(gridlist)
        Return plist
    End Function
    ''' <summary>
    ''' Permutes the box's axes into a new transform: new X is the old Z, new Y the old X, and new Z
    ''' the old Y. The origin stays at the identity origin rather than the box's origin.
    ''' </summary>
    Public Shared Function SetTransfrom(ByVal tempBox As BoundingBoxXYZ) As Transform
        Dim pertrans As Transform = Transform.Identity
        pertrans.BasisX = tempBox.Transform.BasisZ
        pertrans.BasisY = tempBox.Transform.BasisX
        pertrans.BasisZ = tempBox.Transform.BasisY
        Return pertrans
    End Function
    ''' <summary>
    ''' Walks neighbouring pairs and removes the second grid when both curve midpoints, mapped
    ''' through the inverse of ptransform, have X values within 1 mm. The index is not advanced
    ''' after a removal, so a run of near-coincident grids collapses to its first member. Pairs with
    ''' a cyclic curve are skipped. The list passed ByRef is changed in place, and the same list is
    ''' returned.
    ''' </summary>
    Public Shared Function RemoveGrid(ByRef listGrids As List(Of Grid), ByVal ptransform As Transform) As List(Of Grid)
        Dim i As Int32 = 0
        While i <= listGrids.Count - 2
            If listGrids(i).Curve.IsCyclic OrElse listGrids(i + 1).Curve.IsCyclic Then
                i += 1
                Continue While
            End If
            Dim lin1 As Curve = listGrids(i).Curve
            Dim lin2 As Curve = listGrids(i + 1).Curve
            If (Math.Abs(ptransform.Inverse.OfPoint(lin1.Evaluate(0.5, True)).X - ptransform.Inverse.OfPoint(lin2.Evaluate(0.5, True)).X) <= 1 / 304.8) Then
                listGrids.RemoveAt(i + 1)
            Else
                i += 1
            End If
        End While
        Return listGrids
    End Function
    ''' <summary>
    ''' Wraps each level element in a Reference and dimensions them along tempLine. On success the
    ''' new dimension's id is added to plist. The reference array is returned whether or not
    ''' creation succeeded, so DrawFaceTag1 can merge it with face references.
    ''' </summary>
    Public Shared Function DrawLevelTag(ByVal doc As Document, ByVal Viewpm As View, ByVal DimensionTypeGrid As DimensionType, ByVal lvList As IEnumerable(Of Element), ByVal tempLine As Line, ByRef plist As List(Of ElementId)) As ReferenceArray
        Dim rerArr As ReferenceArray = New ReferenceArray()

        For i As Integer = 0 To lvList.Count - 1 Step +1
            Dim rer As Reference = New Reference(lvList(i))
            rerArr.Append(rer)
        Next
        Try
            Dim vD As Dimension = doc.Create.NewDimension(Viewpm, tempLine, rerArr, DimensionTypeGrid)
            plist.Add(vD.Id)
            Return rerArr
        Catch ex As Exception
            Return rerArr
        End Try
    End Function
    ''' <summary>
    ''' Collects references from the PlanarFace and Edge items in lvList, skipping other types and
    ''' null references, then adds the non-null references from rerArr. Returns Nothing when no
    ''' reference was gathered or when NewDimension throws, so callers must check the result.
    ''' </summary>
    Public Shared Function DrawFaceTag1(ByVal doc As Document, ByVal Viewpm As View, ByVal DimensionTypeGrid As DimensionType, ByVal lvList As List(Of Object), ByVal tempLine As Line, ByVal rerArr As ReferenceArray) As Dimension
        Dim rerArr1 As ReferenceArray = New ReferenceArray()

        For i As Integer = 0 To lvList.Count - 1 Step +1
            If TypeOf lvList(i) Is PlanarFace Then
                Dim rer As Reference = CType(lvList(i), PlanarFace).Reference
                If rer IsNot Nothing Then
                    rerArr1.Append(rer)
                End If
            ElseIf TypeOf lvList(i) Is Edge Then
                Dim rer As Reference = CType(lvList(i), Edge).Reference
                If rer IsNot Nothing Then
                    rerArr1.Append(rer)
                End If
            End If

        Next
        For Each p As Reference In rerArr
            If p IsNot Nothing Then
                rerArr1.Append(p)
            End If
        Next
        If rerArr1.Size = 0 Then
            Return Nothing
        Else
            Try
                Return doc.Create.NewDimension(Viewpm, tempLine, rerArr1, DimensionTypeGrid)
            Catch ex As Exception
                Return Nothing
            End Try
        End If
    End Function
    ''' <summary>
    ''' Unlike DrawFaceTag1, every face reference is appended as given, and any NewDimension
    ''' exception reaches the caller.
    ''' </summary>
    Private Function DrawFaceTag(ByVal doc As Document, ByVal Viewpm As View, ByVal DimensionTypeGrid As DimensionType, ByVal lvList As List(Of PlanarFace), ByVal tempLine As Line) As Dimension
        Dim rerArr As ReferenceArray = New ReferenceArray()
        For i As Integer = 0 To lvList.Count - 1 Step +1
            rerArr.Append(lvList(i).Reference)
        Next

        Return doc.Create.NewDimension(Viewpm, tempLine, rerArr, DimensionTypeGrid)
    End Function
    ''' <summary>
    ''' ComputeReferences is set so the returned faces carry references that the dimension routines
    ''' can use. When the first GetPlanarFaceGroup call on the element geometry returns False, each
    ''' GeometryInstance is searched instead. Its symbol geometry is transformed by the instance
    ''' transform so the faces lie in model coordinates.
    ''' </summary>
    Public Shared Function GetFaceList(ByVal doc As Document, ByVal landing As Element, ByVal Basis As XYZ) As List(Of PlanarFace)
        Dim opt As Options = doc.Application.Create.NewGeometryOptions()
        opt.ComputeReferences = True
        opt.IncludeNonVisibleObjects = True
        Dim lstFace As List(Of PlanarFace) = New List(Of PlanarFace)()
        Dim tempPlanarFace As List(Of PlanarFace) = New List(Of PlanarFace)()
        Dim solidss As GeometryElement = landing.get_Geometry(opt)
        If solidss IsNot Nothing AndAlso solidss.Count > 0 Then
            Dim f As Boolean = False
            f = GetPlanarFaceGroup(solidss, lstFace, Basis)
            If Not f Then
                For Each g1 As GeometryObject In solidss
                    If TypeOf g1 Is GeometryInstance Then
                        Dim gi As GeometryInstance = g1
                        Dim gi1 As GeometryElement = gi.Symbol.get_Geometry(opt)
                        If gi1 IsNot Nothing Then
                            gi1 = gi1.GetTransformed(gi.Transform)
                            GetPlanarFaceGroup(gi1, lstFace, Basis)
                        End If
                    End If
                Next
            End If
        End If
        Return lstFace
    End Function

End Class
