' Creates flat footprint roofs in a Revit document from a list of curves, from slabs the user
' picks, or from rooms the user picks, and adds slab shape points along curves. NewRoofForLines
' changes the document without opening a transaction, so the caller must already have one open. It
' lifts the roof to the next level, or to the highest intersecting cast-in-place slab. The slab
' and room routines open, commit or roll back their own transactions and return every roof they
' created. All methods read the active document, UI document, roof type id and draw mode from the
' class's shared fields, so these must be set before any call.
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib
Imports ComponentFunctionLib.GeometryClass
Imports ComponentFunctionLib.GeometryMath
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.RevitFloorClass
Imports RevitLibIxreVik.RevitIntersectClass
Imports RevitLibIxreVik.GetRevitElementClass
Imports RevitLibIxreVik.RevitVersionClass

Partial Public Class Decorate


    '楼板匹配到曲线组合
    Public Shared Sub FloorMatchingToCurveArr(ByVal tpFloor As Floor, ByVal CurveArr As CurveArray)
        ' Regenerating first makes the slab shape editor work on the floor's current geometry,
        ' including edits made earlier in the same transaction.
        tpFloor.Document.Regenerate()

        For Each tpCurve As Curve In CurveArr
            ' Only start points are drawn; in a chained loop each end point is the next curve's
            ' start, so this still covers every vertex. The point is raised by half the floor's
            ' default thickness parameter.
            Dim pa As SlabShapeVertex = tpFloor.SlabShapeEditor.DrawPoint(tpCurve.GetEndPoint(0) + New XYZ(0, 0, (tpFloor.Parameter(BuiltInParameter.FLOOR_ATTR_DEFAULT_THICKNESS_PARAM).AsDouble / 2)))
            ' A Nothing vertex skips the rest of this curve, so no second point is drawn for it.
            If pa Is Nothing Then
                Continue For
            End If
            Dim pb As SlabShapeVertex = tpFloor.SlabShapeEditor.DrawPoint(pa.Position)
        Next

    End Sub

    '楼板匹配到曲线组合
    Public Shared Sub FloorMatchingToCurveArrNoup(ByVal tpFloor As Floor, ByVal CurveArr As CurveArray)
        ' Same as FloorMatchingToCurveArr, but points go at the curve end points as given, with no
        ' thickness lift, and both ends of every curve are drawn.
        tpFloor.Document.Regenerate()

        For Each tpCurve As Curve In CurveArr
            Dim pa As SlabShapeVertex = tpFloor.SlabShapeEditor.DrawPoint(tpCurve.GetEndPoint(0))
            Dim pb As SlabShapeVertex = tpFloor.SlabShapeEditor.DrawPoint(tpCurve.GetEndPoint(1))

            If pa Is Nothing Then
                Continue For
            End If
            tpFloor.SlabShapeEditor.DrawPoint(pa.Position)
        Next

    End Sub

    ''' <summary>
    ''' Returns Nothing if there is no level, no curves or no type id, if the only curve is an
    ''' unbound arc, or if Revit creates no roof. Otherwise it returns the roof after moving it up
    ''' and clearing its slope flag.
    ''' </summary>
    Public Shared Function NewRoofForLines(ByVal curves As List(Of Autodesk.Revit.DB.Curve), ByVal level As Autodesk.Revit.DB.Level,
                                           ByVal typeId As ElementId) As Element

        If level Is Nothing Then
            Return Nothing
        End If


        ' The default lift is the height from this level to the next one. It stays 0 when there is
        ' no level above.
        Dim upLevel As Autodesk.Revit.DB.Level = GetNextFloorLevel(m_activeDoc, level)
        Dim LevelOffSetHeight As Double = 0
        If upLevel IsNot Nothing Then
            LevelOffSetHeight = upLevel.Elevation - level.Elevation
        End If

        If curves.Count = 0 Then
            Return Nothing
        End If
        If typeId Is Nothing Then
            Return Nothing
        End If

        Dim isCloseRoofCurve As Boolean = False

        ' A single unbound arc is a full circle, which this method does not turn into a footprint.
        If curves.Count = 1 Then
            Dim tpcurve As Arc = TryCast(curves(0), Arc)
            If tpcurve IsNot Nothing Then
                If tpcurve.IsBound = False Then
                    Return Nothing
                End If
            End If
        End If

        Dim curveArray As New CurveArray
        For i = 0 To curves.Count - 1
            Dim tpCruve As Curve = curves(i)
            curveArray.Append(tpCruve)
            ' In 内屋面 mode the chain is closed after the last curve with a line from its end back
            ' to the first curve's start. Example: for (0,0)→(10,0), (10,0)→(10,5), (10,5)→(0,5),
            ' both gaps are 5, so the line (0,5)→(0,0) is appended.
            If m_drawType = DrawType.内屋面 AndAlso isCloseRoofCurve = False AndAlso i = curves.Count - 1 Then
                Dim bf1 As Curve = curves(0)

                Dim ptbfa As XYZ = bf1.GetEndPoint(0)
                Dim ptbfb As XYZ = bf1.GetEndPoint(1)

                Dim ptsfa As XYZ = tpCruve.GetEndPoint(0)
                Dim ptsfb As XYZ = tpCruve.GetEndPoint(1)

                ' Both gaps must exceed 0.0001 internal units (feet). With just two chained
                ' curves, the first curve's end meets the last curve's start, so no closing line
                ' is added.
                If ptbfa.DistanceTo(ptsfb) > 0.0001 AndAlso ptbfb.DistanceTo(ptsfa) > 0.0001 Then
                    Dim tpLine As Line = CreateLine(ptsfb, ptbfa)
                    If tpLine IsNot Nothing Then
                        curveArray.Append(tpLine)
                    End If
                End If
            End If
        Next
        Dim roofType As RoofType = CType(m_activeDoc.GetElement(typeId), RoofType)
        Dim mdc As Autodesk.Revit.DB.ModelCurveArray = New Autodesk.Revit.DB.ModelCurveArray

        Dim footPrintRoof As Autodesk.Revit.DB.FootPrintRoof = m_activeDoc.Create.NewFootPrintRoof(curveArray, level, roofType, mdc)
        If footPrintRoof Is Nothing Then
            Return Nothing
        End If
        ' The entity obtained from the roof type is attached to the new roof through AddProperty.
        Dim entRoof As Autodesk.Revit.DB.ExtensibleStorage.Entity = GetPropertyEntity(roofType)
        AddProperty(footPrintRoof, entRoof)

        Dim lstslabId As List(Of ElementId) = GetLevelBoxElementIdByClassName(m_activeDoc, "现浇板", level)

        ' The footprint is turned into a solid using 50 and an upward direction. The intersection
        ' search is limited to the slab ids of class 现浇板 found on this level.
        Dim slabSolid As Solid = CreateSolidFormCurveArr(m_activeDoc, curveArray, 50, New XYZ(0, 0, 1))
        Dim lstElement As IList(Of Element) = Nothing
        If slabSolid IsNot Nothing Then
            GetElementByInteserct(m_activeDoc, slabSolid, lstElement, lstslabId)
            ' -9999 acts as a floor value, so the first intersecting slab always replaces it.
            Dim lastElevation As Double = -9999.0
            If lstElement.Count > 0 Then
                For Each tpele As Element In lstElement
                    Dim slabElevation As Double = GetFloorElevation(m_activeDoc, tpele, 1)
                    If slabElevation > lastElevation Then
                        lastElevation = slabElevation
                        ' The highest intersecting slab overrides the next-level height. Example:
                        ' level at 0, next level at 3.0, slabs at 2.8 and 3.1 give a lift of 3.1.
                        LevelOffSetHeight = lastElevation - level.Elevation
                    End If
                Next
            End If

        End If


        ' The roof is created at the level's elevation, so the computed lift is applied afterwards
        ' as a vertical move.
        MoveElement(m_activeDoc, footPrintRoof, New XYZ(0, 0, LevelOffSetHeight))
        footPrintRoof.Parameter(BuiltInParameter.ROOF_ATTR_DEFINES_SLOPE_PARAM).Set(0)

        Return footPrintRoof


    End Function

    ''' <summary>
    ''' The user picks slabs, and each 现浇板 slab gets flat roofs that follow its face outlines, with
    ''' holes cut as openings. Returns the roofs created, or an empty list on cancel or when no
    ''' matching slab is picked.
    ''' </summary>
    Public Shared Function NewRoofForFloor() As List(Of Element)
        Dim resultlist As New List(Of Element)
        Dim lstRef As IList(Of Reference) = Nothing

        Dim floorlist As New List(Of Element)
        Try
            ' PickObjects throws when the user cancels, and that ends the command with an empty
            ' result.
            lstRef = m_uidoc.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New FloorSelectFilter, "选择板")
        Catch ex As Exception
            Return resultlist
        End Try


        For Each ref As Reference In lstRef
            Dim curElement As Element = m_activeDoc.GetElement(ref.ElementId)
            ' Only elements whose 构件类型 property reads 现浇板 are processed; other picked elements are
            ' ignored.
            Dim strType As String = GetProperValue(curElement, m_activeDoc, "构件类型")
            If strType = "现浇板" Then
                floorlist.Add(curElement)

            End If
        Next

        If floorlist.Count = 0 Then
            Return resultlist
        End If

        For Each tpFloor As Floor In floorlist
            ' Geometry joins are removed and committed first, so the faces read next come from the
            ' slab alone rather than from joined geometry.
            Dim tpunj As New Transaction(m_activeDoc, "QXLJ")
            tpunj.Start()
            UnjoinGeometry(m_activeDoc, tpFloor)
            tpunj.Commit()

            Dim fl As List(Of Face) = GetUFaceFromInstance1(m_activeDoc, m_app, tpFloor)
            Dim dicHandleToholes As New Dictionary(Of Integer, CurveArrArray)
            Dim rooftype As RoofType = CType(m_activeDoc.GetElement(m_TypeId), RoofType)

            Dim originLevel As Level = CType(m_activeDoc.GetElement(tpFloor.LevelId), Level)
            ' Roofs are placed on the level returned by GetLastFloorLevel, falling back to the
            ' slab's own level when that gives Nothing.
            Dim bottomLevel As Level = GetLastFloorLevel(m_activeDoc, originLevel)
            If bottomLevel Is Nothing Then
                bottomLevel = originLevel
            End If

            For Each tpFace As Face In fl
                Dim lstcrvlp As IList(Of CurveLoop) = tpFace.GetEdgesAsCurveLoops
                Dim bFloorFind As Boolean = False
                Dim ListFloorHole As List(Of FloorHoleCurveArray) = Nothing
                ' Each face's edge loops are split into outline and hole groups. Every group
                ' becomes one roof.
                ListFloorHole = GetBoardFloorHoleCurveArray(lstcrvlp, bFloorFind)
                For Each item As FloorHoleCurveArray In ListFloorHole

                    ' The same Transaction object is started again for each group; Revit allows a
                    ' finished transaction to be restarted.
                    tpunj.Start()
                    Dim outcurves As CurveArray = item.floor
                    Dim holecurves As CurveArrArray = item.hole

                    Dim offsetcurves As New CurveArray
                    ' The footprint comes from CurveArrVerticalToZ with 0. The original outline
                    ' curves are kept to shape the roof surface in RoofMatchingToCurveArr.
                    offsetcurves = CurveArrVerticalToZ(outcurves, 0)


                    Dim mdc As Autodesk.Revit.DB.ModelCurveArray = New Autodesk.Revit.DB.ModelCurveArray
                    Try
                        Dim footPrintRoof As Autodesk.Revit.DB.FootPrintRoof = m_activeDoc.Create.NewFootPrintRoof(offsetcurves, bottomLevel, rooftype, mdc)
                        If footPrintRoof IsNot Nothing Then
                            footPrintRoof.Parameter(BuiltInParameter.ROOF_ATTR_DEFINES_SLOPE_PARAM).Set(0)
                            RoofMatchingToCurveArr(footPrintRoof, outcurves)
                        End If

                        Dim curvearrarr As New CurveArrArray
                        For Each holecurvearr As CurveArray In holecurves
                            ' Empty hole loops are dropped so only real profiles are passed to
                            ' NewOpening later.
                            If holecurvearr.Size > 0 Then
                                curvearrarr.Append(holecurvearr)
                            End If
                        Next
                        ' Holes are keyed by roof id so they can be cut after the roof is
                        ' committed. Any failure in this block is shown and rolls the roof back,
                        ' so the roof is listed only once this block has run through.
                        dicHandleToholes.Add(footPrintRoof.Id.IntegerValue, curvearrarr)
                        resultlist.Add(footPrintRoof)
                    Catch ex As Exception
                        tpunj.RollBack()
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示")
                    Finally
                        ' Commit runs only when the catch did not already roll the transaction
                        ' back.
                        If tpunj.GetStatus() = TransactionStatus.Started Then
                            tpunj.Commit()
                        End If
                    End Try


                    ' Openings are cut in a second transaction, after the roof exists in committed
                    ' form. Each opening failure is reported on its own, and the remaining holes
                    ' are still attempted.
                    tpunj.Start()
                    Try
                        If dicHandleToholes.Count > 0 Then
                            Dim tprofFace As FootPrintRoof = Nothing
                            Dim tpholearr As CurveArrArray = Nothing
                            For Each item1 As KeyValuePair(Of Integer, CurveArrArray) In dicHandleToholes
                                tprofFace = CType(m_activeDoc.GetElement(New ElementId(item1.Key)), FootPrintRoof)
                                tpholearr = item1.Value
                                If tpholearr Is Nothing OrElse tpholearr.Size = 0 Then
                                    Continue For
                                End If
                                For Each curvearr As CurveArray In tpholearr
                                    Try
                                        m_activeDoc.Create.NewOpening(tprofFace, curvearr, True)
                                    Catch ex2 As Exception
                                        MsgBox(ex2.Message, MsgBoxStyle.OkOnly, "提示")
                                    End Try

                                Next

                            Next
                        End If
                    Catch ex1 As Exception
                        MsgBox(ex1.Message, MsgBoxStyle.OkOnly, "提示")
                    End Try

                    tpunj.Commit()
                    ' Clearing the map keeps the next outline group from cutting its holes into
                    ' roofs that were already processed.
                    dicHandleToholes.Clear()
                Next


            Next

        Next

        Return resultlist

    End Function

    ''' <summary>
    ''' Repeatedly asks the user to pick rooms and makes one flat roof per room at room height. It
    ''' returns the roofs gathered so far once the user cancels a pick or declines to retry.
    ''' </summary>
    Public Shared Function NewRoofForRoom() As List(Of Element)
        Dim resultlist As New List(Of Element)

        ' The loop only exits through the Return statements, on a cancelled pick or a No answer.
        While (True)
            Dim lstRef As IList(Of Reference) = Nothing

            Dim roomlist As New List(Of Element)
            Try
                lstRef = m_uidoc.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New RoomSelectFilter, "选择房间")
            Catch ex As Exception
                Return resultlist
            End Try
            Dim Ifcon As Boolean = True
            If lstRef.Count = 0 Then

                If MsgBox("提取房间个数为0，是否继续选择：" & vbCrLf &
                                "点击【是】返回选择房间界；" & vbCrLf &
                                "点击【否】退出布置屋面。" & vbCrLf &
                                "视图中无法房间的原因有：" & vbCrLf &
                                "（1）房间被隐藏，图元隐藏可以到构件显隐中进行显示房间，类型隐藏可以到vv视图可见性中显示房间；" & vbCrLf &
                                "（2）视图剖切导致无法看到房间，请使用视图剖切工具选择门窗位置，或者使用revit的视图范围将剖切面设置在1200位置；" & vbCrLf &
                                "（3）房间未定义，请使用revit提供的房间定义工具（RM）定义房间；", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                    ' Re-prompts until at least one room is picked. Cancelling returns, and
                    ' answering No also returns.
                    Do While (Ifcon)
                        Try
                            lstRef = m_uidoc.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New RoomSelectFilter, "选择房间")
                        Catch ex As Exception
                            Return resultlist
                        End Try
                        If lstRef IsNot Nothing AndAlso lstRef.Count <> 0 Then
                            Ifcon = False
                        ElseIf MsgBox("提取房间个数为0，是否继续选择：" & vbCrLf &
                                     "点击【是】返回选择房间界面；" & vbCrLf &
                                     "点击【否】退出布置反梁功能。" & vbCrLf &
                                     "视图中无法房间的原因有：" & vbCrLf &
                                     "（1）房间被隐藏，图元隐藏可以到构件显隐中进行显示房间，类型隐藏可以到vv视图可见性中显示房间；" & vbCrLf &
                                     "（2）视图剖切导致无法看到房间，请使用视图剖切工具选择门窗位置，或者使用revit的视图范围将剖切面设置在1200位置；" & vbCrLf &
                                     "（3）房间未定义，请使用revit提供的房间定义工具（RM）定义房间；", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then
                            Return resultlist
                        End If
                    Loop
                Else
                    Return resultlist
                End If
            End If


            For Each ref As Reference In lstRef
                Dim curElement As Element = m_activeDoc.GetElement(ref.ElementId)
                ' Only picked elements in the Rooms category are kept; anything else the filter
                ' allows is ignored.
                If curElement.Category.Id.IntegerValue = BuiltInCategory.OST_Rooms Then
                    roomlist.Add(curElement)
                    Continue For
                End If

            Next

            If roomlist.Count = 0 Then
                ' With no rooms left after filtering, the user is sent back to picking.
                Continue While
            End If

            For Each roomEle As Room In roomlist
                Dim curveArray As New CurveArray
                Dim areaVolumeSetting As AreaVolumeSettings = AreaVolumeSettings.GetAreaVolumeSettings(m_activeDoc)
                Dim segOptions As SpatialElementBoundaryOptions = New SpatialElementBoundaryOptions
                ' The boundary location follows the document's area and volume settings for rooms,
                ' so the footprint matches how room areas are measured.
                segOptions.StoreFreeBoundaryFaces = True
                segOptions.SpatialElementBoundaryLocation = areaVolumeSetting.GetSpatialElementBoundaryLocation(SpatialElementType.Room)

                Dim boundarySegment As IList(Of IList(Of BoundarySegment)) = roomEle.GetBoundarySegments(segOptions)
                If boundarySegment Is Nothing OrElse boundarySegment.Count = 0 Then
                    Continue For
                End If

                Dim allSegmentCurves As New CurveArray
                Dim boundarySegmentCurveEx As List(Of BoundarySegmentEx) = MergeBoundarySegments(boundarySegment)
                For Each tpCurve As BoundarySegmentEx In boundarySegmentCurveEx
                    allSegmentCurves.Append(tpCurve.Curve)
                Next


                ' All closed loops from GetCloseCurveArr go into one CurveArray, so the outer
                ' boundary and any inner loops form a single footprint.
                Dim tParr As CurveArrArray = GetCloseCurveArr(allSegmentCurves, True)
                For intv = 0 To tParr.Size - 1

                    For Each tCurve As Curve In tParr(intv)

                        curveArray.Append(tCurve)
                    Next

                Next


                Dim roomHeight As Double = roomEle.Parameter(BuiltInParameter.ROOM_HEIGHT).AsDouble
                Dim roofType As RoofType = CType(m_activeDoc.GetElement(m_TypeId), RoofType)
                Dim level As Level = CType(m_activeDoc.GetElement(roomEle.LevelId), Level)
                Dim mdc As Autodesk.Revit.DB.ModelCurveArray = New Autodesk.Revit.DB.ModelCurveArray

                ' Each room gets its own transaction. Exceptions are swallowed and the transaction
                ' is committed in every case, so a failed room simply adds no roof.
                Dim tp As New Transaction(m_activeDoc, "newRoof")
                tp.Start()
                Try
                    Dim footPrintRoof As Autodesk.Revit.DB.FootPrintRoof = m_activeDoc.Create.NewFootPrintRoof(curveArray, level, roofType, mdc)
                    If footPrintRoof IsNot Nothing Then
                        footPrintRoof.Parameter(BuiltInParameter.ROOF_ATTR_DEFINES_SLOPE_PARAM).Set(0)
                        ' The base offset from the level is set to the room's height parameter.
                        ' Example: a room 3.0 high on its level gives a roof 3.0 above that level.
                        footPrintRoof.Parameter(BuiltInParameter.ROOF_CONSTRAINT_OFFSET_PARAM).Set(roomHeight)
                        resultlist.Add(footPrintRoof)
                    End If
                Catch ex As Exception

                Finally
                    tp.Commit()
                End Try


            Next


        End While

        Return resultlist
    End Function


End Class
