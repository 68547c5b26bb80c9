' Builds a floor or a foundation slab from a closed 2D boundary and adds it to the Revit document.
' The boundary is turned into Revit lines and arcs at the next level's height and closed into a
' loop. That loop is moved down to the current level and extruded upward into a test solid, which
' finds existing elements to reject, select or delete as duplicates. Outlines of matching elements
' on the next level are then cut out of the 2D area, and the loop is rebuilt from what remains.
' One Transaction object is started and committed several times: for a new level, a selection,
' deletions and the final creation.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI

Partial Public Class GeometryClass


#Region "创建公寓专用楼板"
        ''' <summary>
        ''' Returns the new element, or Nothing when the boundary cannot be closed, a duplicate is
        ''' found and not replaced, nothing remains after the cut, or creation throws; cr, when
        ''' given, gets the reason in the duplicate and exception cases.
        ''' </summary>
        Public Shared Function CreateOutMidBoard1(app As UIApplication, doc As Document, CadObj As CadLib.CadCore, Clo As GraphicsMathLib.CloseClassNew, BoardPS As Collection, Indexs() As Integer, type As ElementType, level As Level, FloorTypeIndex As Integer, inside As Boolean, offset As Double, Optional bCover As Boolean = False, Optional bPick As Boolean = False, Optional ByRef cr As CheckResult = Nothing) As Element
            ' This one Transaction is reused for each Start/Commit pair below, so every use checks
            ' its status before committing or rolling back.
            Dim trans As New Transaction(doc, "Everything")
            Dim nextfloorheight As Double = 0
            ' The boundary is drawn at the next level's elevation; without a next level, a fixed
            ' 9.842519685 above the current level is used instead.
            Dim nextLevel = RevitLibIxreVik.RevitFloorClass.GetNextFloorLevel(doc, level)
            If nextLevel Is Nothing Then
                nextfloorheight = level.Elevation + 9.842519685
            Else
                nextfloorheight = nextLevel.Elevation
            End If
            Dim curvearr As New CurveArray
            Dim curvearrs As CurveArrArray
            Dim newcollection As Collection = Nothing
            ' The processed boundary comes back in newcollection; if it stays Nothing, curvearr
            ' stays empty and the closing check below returns Nothing.
            Clo.TransformIntOutClose(BoardPS, BoardPS, newcollection, True, 0)
            If newcollection IsNot Nothing Then
                Dim graphyobj = GraphicsMathLib.LayerObjectClass.ConstructAreaGraphy(newcollection)
                If graphyobj IsNot Nothing Then
                    For Each onegraphy In RevitCXConversionLib.TransformGraphy.TransformAreaobjToLineObj(graphyobj)
                        If TypeOf onegraphy Is CadLib.PolyLineBlock Then
                            Dim poly = TryCast(onegraphy, CadLib.PolyLineBlock)
                            If poly.ps IsNot Nothing Then
                                ' Only the first three points are read, giving at most two
                                ' segments per polyline; shorter polylines give one. Segments no
                                ' longer than Precision2 are dropped.
                                If poly.ps.Length > 2 Then
                                    If PointDoubleToXYZ(poly.ps(0), nextfloorheight).DistanceTo(PointDoubleToXYZ(poly.ps(1), nextfloorheight)) > GeometryMath.Precision2 Then
                                        curvearr.Append(CreateLine(PointDoubleToXYZ(poly.ps(0), nextfloorheight), PointDoubleToXYZ(poly.ps(1), nextfloorheight)))
                                    End If
                                    If PointDoubleToXYZ(poly.ps(1), nextfloorheight).DistanceTo(PointDoubleToXYZ(poly.ps(2), nextfloorheight)) > GeometryMath.Precision2 Then
                                        curvearr.Append(CreateLine(PointDoubleToXYZ(poly.ps(1), nextfloorheight), PointDoubleToXYZ(poly.ps(2), nextfloorheight)))
                                    End If
                                Else
                                    If PointDoubleToXYZ(poly.ps(0), nextfloorheight).DistanceTo(PointDoubleToXYZ(poly.ps(1), nextfloorheight)) > GeometryMath.Precision2 Then
                                        curvearr.Append(CreateLine(PointDoubleToXYZ(poly.ps(0), nextfloorheight), PointDoubleToXYZ(poly.ps(1), nextfloorheight)))
                                    End If
                                End If
                            End If
                        ElseIf TypeOf onegraphy Is CadLib.ArcBlock Then
                            Dim arcBlk = TryCast(onegraphy, CadLib.ArcBlock)
                            ' The block's angles run the other way from Revit's, so both are
                            ' mirrored and swapped: StartAng 30 and EndAng 120 become a start of
                            ' 240 and an end of 330 degrees, about 4.19 to 5.76 radians, swept
                            ' counterclockwise from BasisX.
                            Dim startang的计算方式与revit不同 = 360 - arcBlk.EndAng
                            Dim endang的计算方式与revit不同 = 360 - arcBlk.StartAng
                            Dim arcpoint = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(arcBlk.DblMbr)
                            Dim arcRadius = GraphicsMathLib.ComponentMath.GetRadiusByMbr(arcBlk.DblMbr)
                            ' The radius from the bounding rectangle is divided by 304.8,
                            ' converting millimetres to Revit's internal feet.
                            curvearr.Append(Arc.Create(PointDoubleToXYZ(arcpoint, nextfloorheight), arcRadius / 304.8, startang的计算方式与revit不同 / 180 * Math.PI, endang的计算方式与revit不同 / 180 * Math.PI, XYZ.BasisX, XYZ.BasisY))
                        End If
                    Next
                End If
            End If

            ' Only the first closed loop found is used; a loop of fewer than three curves cannot
            ' bound a floor, so the call ends there.
            curvearrs = GeometryMath.GetCloseCurveArr(curvearr, True)
            If curvearrs.Size = 0 OrElse curvearrs.Item(0).Size < 3 Then
                Return Nothing
            End If
            curvearr = curvearrs.Item(0)

            ' Extrusion height of the test solid: with a next level it is the level gap plus 10,
            ' so a level at 0 and a next level at 12 give 22, reaching past the next level.
            Dim lowfloorheight As Double = 32.80839895
            If nextLevel IsNot Nothing Then
                lowfloorheight = nextLevel.Elevation - level.Elevation + 10
            Else
                ' With no next level, one is created, and this flag stays raised only while it is.
                RevitLibIxreVik.ElementParameterUpdater.m_bChangeLevelP = True
                trans.Start()
                nextLevel = RevitLibIxreVik.RevitVersionClass.NewLevel(doc, level.Elevation + 9.84251968)
                ' The new name is the level name after ReMoveEndNum, followed by GetEndNum's
                ' result plus one.
                Dim endNum As Integer = OtherClass.GetEndNum(level.Name)
                Dim newLevelName As String = level.Name
                OtherClass.ReMoveEndNum(newLevelName)
                newLevelName += CStr(endNum + 1)
                nextLevel.Name = newLevelName
                trans.Commit()
                RevitLibIxreVik.ElementParameterUpdater.m_bChangeLevelP = False
            End If

            Dim curvearr1 As New CurveArray
            For Each onecurve As Curve In curvearr
                ' Each curve is moved from nextfloorheight down to the current level's elevation,
                ' so the solid starts at the current level and grows upward.
                Dim onecurve1 As Curve = onecurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, level.Elevation - nextfloorheight)))
                curvearr1.Append(onecurve1)
            Next

            Dim board1Solid = CreateSolidFormCurveArr(doc, curvearr1, lowfloorheight, New XYZ(0, 0, 1))

            If board1Solid IsNot Nothing Then
                ' Candidate duplicates are limited to elements on this level whose class name
                ' matches the type's component-type value, and then to those the test solid
                ' touches.
                Dim strFloorType = RevitLibIxreVik.RevitDBOClass.GetProperValue(type, doc, "构件类型")
                Dim lstElemId = RevitLibIxreVik.GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, strFloorType, level)
                Dim lstFloor As IList(Of Element) = Nothing
                RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(doc, board1Solid, lstFloor, lstElemId)

                If lstFloor.Count <> 0 Then
                    For Each Floor1 In lstFloor
                        If GetSolidFromInstance(doc, Floor1) Is Nothing OrElse GetSolidFromInstance(doc, Floor1).Count = 0 Then
                        Else
                            Dim Floor1Solid As Solid = GetSolidFromInstance(doc, Floor1)(0)
                            Dim newSolid As Solid = Nothing
                            Try
                                newSolid = BooleanOperationsUtils.ExecuteBooleanOperation(Floor1Solid, board1Solid, BooleanOperationsType.Intersect)
                            Catch ex As Exception
                                Continue For
                            End Try
                            ' For FloorTypeIndex 2, any overlap at all with a candidate rejects
                            ' the new slab.
                            If FloorTypeIndex = 2 Then
                                If newSolid.Volume <> 0 Then
                                    Return Nothing
                                End If
                            End If
                            ' An overlap larger than a third of the existing floor's volume counts
                            ' as a duplicate: an existing 30 cubic-foot floor with 12 overlapping
                            ' exceeds 10 and triggers handling.
                            If newSolid.Volume > Floor1Solid.Volume / 3 Then
                                ' In pick mode the existing floor is selected inside its own
                                ' transaction so the user can see it before answering.
                                If bPick Then
                                    trans.Start()
                                    RevitLibIxreVik.RevitVersionClass.SetSelectElemId(app.ActiveUIDocument, Floor1.Id)
                                    trans.Commit()
                                    If MsgBox("该位置已布置楼板，是否覆盖已布置楼板？", MsgBoxStyle.YesNo, "提示") = vbYes Then
                                        Try
                                            trans.Start()
                                            doc.Delete(Floor1.Id)
                                        Catch ex As Exception
                                            If trans.GetStatus() = TransactionStatus.Started Then trans.RollBack()
                                            Return Nothing
                                        Finally
                                            ' A failed delete is rolled back and ends the call with
                                            ' no new floor; otherwise the delete is committed.
                                            If trans.GetStatus() = TransactionStatus.Started Then trans.Commit()
                                        End Try
                                    Else
                                        Return Nothing
                                    End If
                                Else
                                    ' Outside pick mode, bCover deletes the duplicate without
                                    ' asking; otherwise the duplicate is reported through cr and
                                    ' nothing is created. After a deletion the loop goes on
                                    ' checking the remaining candidates.
                                    If bCover Then
                                        Try
                                            trans.Start()
                                            doc.Delete(Floor1.Id)
                                        Catch ex As Exception
                                            If trans.GetStatus() = TransactionStatus.Started Then trans.RollBack()
                                            Return Nothing
                                        Finally
                                            If trans.GetStatus() = TransactionStatus.Started Then trans.Commit()
                                        End Try
                                    Else
                                        If cr IsNot Nothing Then
                                            cr.FailReason = "重复布置楼板"
                                            cr.ProcessingMode = "该位置已布置楼板，不在布置新楼板，请核查模型进行调整后重新布置。"
                                            cr.ElemID = Floor1.Id.ToString
                                        End If
                                        Return Nothing
                                    End If
                                End If

                            End If
                        End If
                    Next
                End If
            End If


            Dim lstFloor1 As IList(Of Element) = Nothing
            ' The area is rebuilt from the same boundary so outlines of elements already on the
            ' next level can be cut out of it.
            Dim overobj As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructAreaGraphy(newcollection)
            If RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(doc, board1Solid, lstFloor1, Nothing) Then
                For Each Floor1 In lstFloor1
                    ' Only elements in two hard-coded categories whose level parameter points at
                    ' nextLevel are subtracted.
                    If Floor1.Category IsNot Nothing AndAlso (Floor1.Category.Id.IntegerValue = -2000100 OrElse Floor1.Category.Id.IntegerValue = -2001330) Then
                        Dim strFloorTypeID = Floor1.Parameter(BuiltInParameter.LEVEL_PARAM)
                        If strFloorTypeID IsNot Nothing AndAlso strFloorTypeID.AsElementId().IntegerValue() = nextLevel.Id.IntegerValue Then
                            Dim Floor1ModelBlock As CadLib.GraphicsBlock = Nothing
                            Graphics2DLib.Graphics2D.GetGraphy(doc, app.Application, Floor1, Floor1ModelBlock)

                            Dim newgraphyarr() As CadLib.UnionBlock = Nothing
                            ' Each subtraction replaces overobj with the first remaining piece, so
                            ' later subtractions work on that piece only; if nothing remains, the
                            ' whole area is already covered and no floor is made.
                            GraphicsMathLib.OverlayClass.GetNotOverGraphy1(CadObj, overobj, Floor1ModelBlock, newgraphyarr)

                            If newgraphyarr Is Nothing OrElse newgraphyarr.Length = 0 Then
                                Return Nothing
                            End If
                            overobj = newgraphyarr(0)
                        End If

                    End If
                Next
            End If

            Dim newarealinklist As List(Of CadLib.GraphicsBlock) = TransAreaobjToLineObj(overobj)

            Dim curvearr2 As New CurveArray
            For Each onegraphy As CadLib.GraphicsBlock In newarealinklist
                If TypeOf onegraphy Is CadLib.PolyLineBlock Then
                    Dim polyobj = CType(onegraphy, CadLib.PolyLineBlock)
                    ' Here points are divided by 304.8 directly, converting millimetres to feet,
                    ' and every segment is set at nextfloorheight.
                    Dim xyz1 As New XYZ(polyobj.ps(0).X / 304.8, polyobj.ps(0).Y / 304.8, nextfloorheight)
                    Dim xyz2 As New XYZ(polyobj.ps(1).X / 304.8, polyobj.ps(1).Y / 304.8, nextfloorheight)
                    Dim line1 = CreateLine(xyz1, xyz2)
                    If line1 IsNot Nothing Then
                        curvearr2.Append(line1)
                    End If
                ElseIf TypeOf onegraphy Is CadLib.ArcBlock Then
                    Dim arcobj = CType(onegraphy, CadLib.ArcBlock)
                    ' Arc centre and radius come from the bounding rectangle: XMin 0 and XMax 600
                    ' give a centre x of 300/304.8, about 0.984 feet, and the same radius.
                    Dim centerpt As New XYZ(((arcobj.DblMbr.XMax + arcobj.DblMbr.XMin) / 2) / 304.8, ((arcobj.DblMbr.YMax + arcobj.DblMbr.YMin) / 2) / 304.8, nextfloorheight)
                    Dim radius = ((arcobj.DblMbr.XMax - arcobj.DblMbr.XMin) / 2) / 304.8
                    ' Same mirroring of angles as in the first boundary pass.
                    Dim startang = (360 - arcobj.EndAng) / 180 * Math.PI
                    Dim endang = (360 - arcobj.StartAng) / 180 * Math.PI
                    Dim arc1 = Arc.Create(centerpt, radius, startang, endang, XYZ.BasisX, XYZ.BasisY)
                    curvearr2.Append(arc1)
                End If
            Next

            ' The cut area is closed again under the same three-curve rule.
            curvearrs = GeometryMath.GetCloseCurveArr(curvearr2, True)
            If curvearrs.Size = 0 OrElse curvearrs.Item(0).Size < 3 Then
                Return Nothing
            End If
            curvearr2 = curvearrs.Item(0)

            Dim newboard As Element = Nothing
            Try
                trans.Start()
                ' FloorTypeIndex 1 places a floor on the next level, which by now exists, since
                ' one was found or created above.
                If FloorTypeIndex = 1 Then
                    If nextLevel IsNot Nothing Then
                        newboard = RevitLibIxreVik.RevitVersionClass.NewFloor(doc, curvearr2, type, nextLevel, True)
                    Else
                        newboard = RevitLibIxreVik.RevitVersionClass.NewFloor(doc, curvearr2, type, level, True)
                    End If

                    If newboard IsNot Nothing Then
                        newboard.ChangeTypeId(type.Id)
                        ' The offset above the level is first set to 0, then, when offset is
                        ' nonzero, replaced via SetValueString, which reads the text in the
                        ' document's display units.
                        Dim heightoffset = newboard.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM)
                        If heightoffset IsNot Nothing Then
                            If nextLevel IsNot Nothing Then
                                heightoffset.Set(0)
                            Else
                                heightoffset.Set(9.842519685)
                            End If

                            If offset <> 0 Then
                                heightoffset.SetValueString(offset.ToString)
                            End If
                        End If
                        ' The new floor is marked non-structural.
                        newboard.Parameter(BuiltInParameter.FLOOR_PARAM_IS_STRUCTURAL).Set(0)
                    End If
                ElseIf FloorTypeIndex = 2 Then
                    ' The foundation slab uses the first outline, not the one after the cut,
                    ' placed on the current level with a downward normal. Other FloorTypeIndex
                    ' values create nothing and return Nothing.
                    newboard = RevitLibIxreVik.RevitVersionClass.NewFoundationSlab(doc, curvearr, type, level, True, New XYZ(0, 0, -1))
                End If

                If newboard IsNot Nothing Then
                    ' Custom property data attached to the type is copied onto the new element.
                    Dim ent = RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(type)
                    RevitLibIxreVik.RevitDBOClass.AddProperty(newboard, ent)
                End If

            Catch ex As Exception
                If trans.GetStatus() = TransactionStatus.Started Then
                    trans.RollBack()
                End If
                ' Any failure in creation discards the element, and its message becomes the
                ' failure reason.
                newboard = Nothing
                If cr IsNot Nothing Then
                    cr.FailReason = ex.Message
                End If
            Finally
                ' Commit in Finally keeps the transaction from staying open. Exceptions roll
                ' the transaction back, so failure returns Nothing.
                If trans.GetStatus() = TransactionStatus.Started Then
                    trans.Commit()
                End If
            End Try

            Return newboard
        End Function

#End Region

End Class
