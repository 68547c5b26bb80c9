' Builds Revit floor slabs from a closed outline given as CAD point collections. Each function
' passes BoardPS through Clo.TransformIntOutClose, turns the result into an area graphic, splits
' it into polyline and arc pieces, and converts those into Revit lines and arcs at a height Z.
' Only the first closed loop found by GeometryMath.GetCloseCurveArr is kept, and the function
' returns Nothing when no loop of at least three curves forms. The creating functions then start
' and commit their own Transaction around each model change: for new levels, for deleting existing
' slabs, for creating the floor, and for cutting openings.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GraphicsMathLib.constant
Imports GraphicsMathLib.AllGraphicsClass
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass

Imports CadLib.CADClass

Imports CadLib.Declaration
Imports FuncIxreVik.PubModule
Imports RevitLibIxreVik.RevitFloorClass
Imports GraphicsMathLib.OverlapClass
Imports RevitLibIxreVik.RevitRebarClass
Imports RevitLibIxreVik.CreateSolid
Imports RevitLibIxreVik.RevitVersionClass
Imports RevitLibIxreVik
Imports RevitLibIxreVik.GetRevitElementClass
Imports RevitLibIxreVik.RevitIntersectClass
Imports RevitLibIxreVik.RevitWallClass
Imports RevitLibIxreVik.RevitPlaceObj
Imports System.Math
Imports FuncIxreVik
Imports FuncIxreVik.ParameterInterface
Imports RevitLibIxreVik.RevitIndependentTag
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.ProjectCollect
Imports RevitLibIxreVik.ElementParameterUpdater
Imports GraphicsMathLib

Partial Public Class GeometryClass

    ''' <summary>
    ''' Returns the new floor or foundation slab. It returns Nothing when the outline does not
    ''' close, an existing slab blocks placement, the user declines to replace it, subtracting
    ''' hosted elements leaves no area, or creation throws. FloorTypeIndex 1 creates a floor hosted
    ''' on the next level and 2 creates a foundation slab on level; any other value creates nothing.
    ''' cr is filled only when a duplicate slab stops placement and bCover is False.
    ''' </summary>
    Public Shared Function CreateOutMidBoard1_New(app As UIApplication, doc As Document, Clo As CloseClassNew,
            BoardPS As Collection, Indexs() As Integer, type As ElementType,
            level As Level, FloorTypeIndex As Integer, inside As Boolean, offset As Double,
            Optional ByVal bCover As Boolean = False,
                                                  Optional ByVal bPick As Boolean = False, Optional ByRef cr As CheckResult = Nothing) As Element

        ' The one Transaction object is started and committed several times. Creating the level,
        ' each deletion and the final creation therefore each become a separate committed change.
        Dim tran As New Transaction(doc, "Everything")
        Dim Z As Double = 0

        ' The outline is built at the elevation of the next level up. When there is none, it uses
        ' level's elevation plus a fixed offset.
        Dim nLevel As Level = GetNextFloorLevel(doc, level)

        If nLevel Is Nothing Then
            Z = level.Elevation + 9.842519685
        Else
            Z = nLevel.Elevation
        End If


        Dim oCurve As New CurveArray
        Dim CloseP As Collection = Nothing
        ' TransformIntOutClose fills CloseP. If it stays Nothing, the loop below is skipped and
        ' oCurve stays empty, so the closed-loop check further down returns Nothing.
        Clo.TransformIntOutClose(BoardPS, BoardPS, CloseP, True, 0)
        If CloseP IsNot Nothing Then
            Dim OuterObj As CadLib.GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(CloseP)
            If OuterObj IsNot Nothing Then
                Dim LinePL() As CadLib.GraphicsBlock = RevitCXConversionLib.TransformGraphy.TransformAreaobjToLineObj(OuterObj)
                For Each av As CadLib.GraphicsBlock In LinePL
                    If TypeOf av Is CadLib.PolyLineBlock Then
                        Dim Pl As CadLib.PolyLineBlock = av
                        If Pl.ps IsNot Nothing Then
                            ' For a polyline with more than two points, only segments 0–1 and 1–2
                            ' are taken and later points are ignored. Segments not longer than
                            ' Precision2 are skipped, so no near-zero lines reach CreateLine.
                            If Pl.ps.Length > 2 Then
                                If PointDoubleToXYZ(Pl.ps(0), Z).DistanceTo(PointDoubleToXYZ(Pl.ps(1), Z)) > GeometryMath.Precision2 Then
                                    oCurve.Append(CreateLine(PointDoubleToXYZ(Pl.ps(0), Z), PointDoubleToXYZ(Pl.ps(1), Z)))
                                End If
                                If PointDoubleToXYZ(Pl.ps(1), Z).DistanceTo(PointDoubleToXYZ(Pl.ps(2), Z)) > GeometryMath.Precision2 Then
                                    oCurve.Append(CreateLine(PointDoubleToXYZ(Pl.ps(1), Z), PointDoubleToXYZ(Pl.ps(2), Z)))
                                End If
                            Else
                                If PointDoubleToXYZ(Pl.ps(0), Z).DistanceTo(PointDoubleToXYZ(Pl.ps(1), Z)) > GeometryMath.Precision2 Then
                                    oCurve.Append(CreateLine(PointDoubleToXYZ(Pl.ps(0), Z), PointDoubleToXYZ(Pl.ps(1), Z)))
                                End If
                            End If
                        End If
                    ElseIf TypeOf av Is CadLib.ArcBlock Then
                        Dim Arc As CadLib.ArcBlock = av
                        ' The angle range is mirrored. Start becomes 360 − EndAng and end becomes
                        ' 360 − StartAng, so an arc from 30° to 90° becomes 270° to 330°. That is
                        ' 1.5π to about 1.83π radians when passed to Arc.Create.
                        Dim StartAng1 As Double = 360 - Arc.EndAng
                        Dim EndAng1 As Double = 360 - Arc.StartAng
                        Dim Origin As CadLib.PointDouble = GetOriginPtByMbr(Arc.DblMbr)
                        ' Centre and radius come from the arc's bounding rectangle DblMbr. The
                        ' radius is divided by 304.8, while the centre goes through
                        ' PointDoubleToXYZ at height Z.
                        Dim Radius As Double = GetRadiusByMbr(Arc.DblMbr)
                        oCurve.Append(DB.Arc.Create(PointDoubleToXYZ(Origin, Z), Radius / 304.8, StartAng1 / 180 * Math.PI, EndAng1 / 180 * Math.PI, XYZ.BasisX, XYZ.BasisY))
                    End If
                Next
            End If
        End If

        ' GetCloseCurveArr groups the curves into closed loops. Only Item(0) is used, so any
        ' further loops are dropped, and fewer than three curves cannot enclose an area.
        Dim oCurvearrar As CurveArrArray = GeometryMath.GetCloseCurveArr(oCurve, True)


        If oCurvearrar.Size = 0 OrElse oCurvearrar.Item(0).Size < 3 Then
            Return Nothing
        End If
        oCurve = oCurvearrar.Item(0)

        ' floorheight is the extrusion height of the test solid. When a next level exists, it is
        ' the gap between the two levels plus 10; otherwise it is a fixed value.
        Dim floorheight As Double = 32.80839895
        If nLevel IsNot Nothing Then
            floorheight = nLevel.Elevation - level.Elevation + 10
        Else
            ' The shared ElementParameterUpdater flag is raised only while the new level is
            ' created and renamed. It is lowered again after the commit.
            ElementParameterUpdater.m_bChangeLevelP = True
            tran.Start()

            nLevel = RevitVersionClass.NewLevel(doc, level.Elevation + 9.84251968)
            '更新楼层，名称+1
            Dim Num1 As Integer = OtherClass.GetEndNum(level.Name)
            Dim sName As String = level.Name
            OtherClass.ReMoveEndNum(sName)
            sName += CStr(Num1 + 1)
            nLevel.Name = sName
            tran.Commit()
            ElementParameterUpdater.m_bChangeLevelP = False
        End If


        Dim oCurve2 As New CurveArray

        For Each c As Curve In oCurve
            ' The loop was built at Z, so each curve is moved down by Z − level.Elevation. This
            ' makes the test solid start at level; for example, level at 0 and Z at 10 gives a
            ' move of −10.
            Dim cc As Curve = c.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, level.Elevation - Z)))
            oCurve2.Append(cc)
        Next

        ' The outline is extruded upward by floorheight, so the solid covers the space from level
        ' toward the next level.
        Dim oSolid As Solid = CreateSolidFormCurveArr(doc, oCurve2, floorheight, New XYZ(0, 0, 1))

        If oSolid IsNot Nothing Then
            '切割
            Dim cids As ICollection(Of ElementId) = GetElementIdByClassName(doc, "现浇板", level)
            Dim vEle As IList(Of Element) = Nothing

            ' GetElementByInteserct fills vEle with those candidates that touch oSolid.
            GetElementByInteserct(doc, oSolid, vEle, cids)
            If vEle.Count <> 0 Then
                For Each ee In vEle
                    ' Candidates without any solid are skipped. Otherwise the first solid of the
                    ' element is compared.
                    If GetSolidFromInstance(doc, ee) Is Nothing OrElse GetSolidFromInstance(doc, ee).Count = 0 Then
                    Else
                        Dim oriSolid As Solid = GetSolidFromInstance(doc, ee)(0)

                        Dim sInter1 As Solid = Nothing

                        Try
                            ' Difference leaves the part of the existing slab lying outside the
                            ' new outline. If the Boolean operation throws, that element is
                            ' skipped rather than ending the call.
                            sInter1 = BooleanOperationsUtils.ExecuteBooleanOperation(oriSolid, oSolid, BooleanOperationsType.Difference)
                        Catch ex As Exception
                            Continue For
                        End Try

                        ' For a foundation slab, any part of an existing slab left outside the new
                        ' outline stops creation at once.
                        If FloorTypeIndex = 2 Then
                            If sInter1.Volume <> 0 Then
                                Return Nothing
                            End If
                        End If
                        ' This branch runs when more than a third of the existing slab lies
                        ' inside the new solid, so the part outside is under two thirds. For
                        ' example, an existing slab of 90 ft³ with 40 ft³ outside gives 40 < 60.
                        If sInter1.Volume < oriSolid.Volume * 2 / 3 Then

                            ' In pick mode, the overlapping slab is selected and the user is asked
                            ' whether to replace it. Yes deletes it and the loop goes on with the
                            ' next candidate; No ends the call.
                            If bPick Then
                                SetSelectElemId(app.ActiveUIDocument, ee.Id)

                                If MsgBox("该位置已布置楼板，是否覆盖已布置楼板？", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                                    ' A failed delete rolls the transaction back and ends the call
                                    ' with no new slab. Otherwise the commit in Finally closes it.
                                    Try
                                        tran.Start()
                                        doc.Delete(ee.Id)
                                    Catch ex As Exception
                                        If tran.GetStatus() = TransactionStatus.Started Then tran.RollBack()
                                        Return Nothing
                                    Finally
                                        If tran.GetStatus() = TransactionStatus.Started Then tran.Commit()
                                    End Try

                                Else
                                    Return Nothing
                                End If

                            Else
                                ' Without pick mode, bCover deletes the slab silently. Otherwise
                                ' the reason, a handling note and the blocking element id are
                                ' written to cr, and nothing is created.
                                If bCover Then
                                    Try
                                        tran.Start()
                                        doc.Delete(ee.Id)
                                    Catch ex As Exception
                                        If tran.GetStatus() = TransactionStatus.Started Then tran.RollBack()
                                        Return Nothing
                                    Finally
                                        If tran.GetStatus() = TransactionStatus.Started Then tran.Commit()
                                    End Try
                                Else
                                    If cr IsNot Nothing Then
                                        cr.FailReason = "重复布置楼板"
                                        cr.ProcessingMode = "该位置已布置楼板，不在布置新楼板，请核查模型进行调整后重新布置。"
                                        cr.ElemID = ee.Id.ToString
                                    End If
                                    Return Nothing
                                End If
                            End If
                        End If


                    End If
                Next

            End If

        End If


        ' Second pass: oJoin starts as the area built from CloseP. Each qualifying element that
        ' intersects the solid is cut out of it before the final boundary is built.
        Dim vEle1 As IList(Of Element) = Nothing
        Dim oJoin As CadLib.GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(CloseP)

        ' Passing Nothing as the filter checks every element touching the solid, not only the slab
        ' class used above.
        If GetElementByInteserct(doc, oSolid, vEle1, Nothing) Then
            For Each ee In vEle1
                If ee.Category Is Nothing Then
                Else
                    ' Only elements in the two category ids tested here are considered. Their
                    ' parameter, read through a numeric BuiltInParameter cast, must hold nLevel's
                    ' id.
                    If ee.Category.Id.IntegerValue = -2000100 OrElse ee.Category.Id.IntegerValue = -2001330 Then
                        Dim fm As Parameter = ee.Parameter(CType(-1001351, BuiltInParameter))
                        If fm IsNot Nothing AndAlso fm.AsElementId.IntegerValue = nLevel.Id.IntegerValue Then
                            Dim oGrp As CadLib.GraphicsBlock = Nothing
                            Graphics2DLib.Graphics2D.GetGraphy(doc, app.Application, ee, oGrp)

                            Dim TmpOverlapClose() As CadLib.UnionBlock = Nothing

                            ' GetNotOverGraphy1 removes the element's graphic oGrp from oJoin. If
                            ' nothing remains, no slab is placed.
                            OverlayClass.GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, oJoin, oGrp, TmpOverlapClose)
                            If TmpOverlapClose Is Nothing OrElse TmpOverlapClose.Length = 0 Then
                                Return Nothing
                            End If
                            ' Only the first remaining piece is kept. If a subtraction splits the
                            ' area, the other pieces are dropped and later subtractions work on
                            ' that piece alone.
                            oJoin = TmpOverlapClose(0)
                        End If
                    End If
                End If
            Next
        End If

        ' The boundary is rebuilt from the reduced area at height Z. Polylines again contribute
        ' only their first two points, here without a minimum-length test.
        Dim oLsOutMidGrp As List(Of CadLib.GraphicsBlock) = TransAreaobjToLineObj(oJoin)
        '创建轮廓
        Dim curves2 As CurveArray = New CurveArray()
        For Each blk In oLsOutMidGrp
            If TypeOf blk Is CadLib.PolyLineBlock Then
                Dim pl As CadLib.PolyLineBlock = blk
                Dim pt0 As XYZ = New XYZ(pl.ps(0).X / 304.8, pl.ps(0).Y / 304.8, Z)
                Dim pt1 As XYZ = New XYZ(pl.ps(1).X / 304.8, pl.ps(1).Y / 304.8, Z)
                Dim newline As Line = CreateLine(pt0, pt1)
                ' A line that CreateLine does not produce is left out of the boundary.
                If newline IsNot Nothing Then
                    curves2.Append(newline)
                End If
            ElseIf TypeOf blk Is CadLib.ArcBlock Then
                Dim oArc As CadLib.ArcBlock = blk
                ' The arc centre is the midpoint of its bounding rectangle and the radius is half
                ' the rectangle's width, both divided by 304.8. The angles are mirrored the same
                ' way as in the first pass.
                Dim oriPt As XYZ = New XYZ((oArc.DblMbr.XMax + oArc.DblMbr.XMin) / 2 / 304.8, (oArc.DblMbr.YMax + oArc.DblMbr.YMin) / 2 / 304.8, Z)
                Dim ra As Double = (oArc.DblMbr.XMax - oArc.DblMbr.XMin) / 2 / 304.8
                Dim stRadian As Double = (360 - oArc.EndAng) / 180 * Math.PI
                Dim endRadian As Double = (360 - oArc.StartAng) / 180 * Math.PI
                Dim arc As Arc = DB.Arc.Create(oriPt, ra, stRadian, endRadian, XYZ.BasisX, XYZ.BasisY)
                curves2.Append(arc)
            End If
        Next
        ' The same first-loop rule applies, so the final outline must again close with at least
        ' three curves.
        oCurvearrar = GeometryMath.GetCloseCurveArr(curves2, True)
        If oCurvearrar.Size = 0 OrElse oCurvearrar.Item(0).Size < 3 Then
            Return Nothing
        End If
        curves2 = oCurvearrar.Item(0)


        Dim oFloor As Floor = Nothing

        Try
            tran.Start()

            If FloorTypeIndex = 1 Then
                If nLevel IsNot Nothing Then
                    ' The floor is placed on the next level, which was either found or created
                    ' above. The level fallback is used only if nLevel is still Nothing.
                    oFloor = RevitVersionClass.NewFloor(doc, curves2, type, nLevel, True)
                Else
                    oFloor = RevitVersionClass.NewFloor(doc, curves2, type, level, True)
                End If

                If oFloor IsNot Nothing Then

                    oFloor.ChangeTypeId(type.Id)

                    ' The height-above-level parameter is set to 0 when the floor sits on the next
                    ' level, or to a fixed value otherwise. A non-zero offset then replaces it
                    ' through SetValueString, which reads the text in the document's display
                    ' units.
                    Dim fm As Parameter = oFloor.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM)
                    If fm IsNot Nothing Then
                        If nLevel IsNot Nothing Then
                            fm.Set(0)
                        Else
                            fm.Set(9.842519685)
                        End If
                        If offset <> 0 Then
                            fm.SetValueString(offset.ToString)
                        End If
                    End If

                    ' The structural flag is cleared on every floor created here.
                    oFloor.Parameter(BuiltInParameter.FLOOR_PARAM_IS_STRUCTURAL).Set(0)

                End If

            ElseIf FloorTypeIndex = 2 Then
                ' The foundation slab uses oCurve, the first-pass loop at height Z, with a
                ' downward normal. The area reduced by hosted elements in curves2 is not used for
                ' it.
                oFloor = RevitVersionClass.NewFoundationSlab(doc, oCurve, type, level, True, New XYZ(0, 0, -1))
            End If

            If oFloor IsNot Nothing Then
                ' The extensible-storage entity read from the floor type is copied onto the new
                ' element.
                Dim oEntity As DB.ExtensibleStorage.Entity = GetPropertyEntity(type)
                AddProperty(oFloor, oEntity)
            End If


        Catch ee As Exception
            ' On any exception the open transaction is rolled back and the function returns
            ' Nothing. The Finally commit then finds nothing started.
            If tran.GetStatus() = TransactionStatus.Started Then tran.RollBack()
            oFloor = Nothing
        Finally
            ' The commit runs only while the transaction is still open, so nothing created before
            ' a failure is kept.
            If tran.GetStatus() = TransactionStatus.Started Then tran.Commit()

        End Try
        Return oFloor
    End Function
    ''' <summary>
    ''' Returns only the first closed loop of the outline at height Z, or Nothing when no loop of at
    ''' least three curves forms. It leaves the model unchanged.
    ''' </summary>
    Public Shared Function CreateOutMidCurve(CadObj As CadLib.CadCore, Clo As CloseClassNew,
        BoardPS As Collection, Indexs() As Integer, Z As Double) As CurveArray
        Dim tran As New Autodesk.Revit.DB.Transaction(FuncIxreVik.PubModule.doc, "Everything")

        Dim oCurve As New CurveArray
        Dim CloseP As Collection = Nothing
        Clo.TransformIntOutClose(BoardPS, BoardPS, CloseP, True, 0)
        If CloseP IsNot Nothing Then
            Dim OuterObj As CadLib.GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(CloseP)
            If OuterObj IsNot Nothing Then
                Dim LinePL() As CadLib.GraphicsBlock = RevitCXConversionLib.TransformGraphy.TransformAreaobjToLineObj(OuterObj)
                For Each av As CadLib.GraphicsBlock In LinePL
                    If TypeOf av Is CadLib.PolyLineBlock Then
                        Dim Pl As CadLib.PolyLineBlock = av
                        If Pl.ps IsNot Nothing Then
                            If Pl.ps.Length > 2 Then
                                If PointDoubleToXYZ(Pl.ps(0), Z).DistanceTo(PointDoubleToXYZ(Pl.ps(1), Z)) > GeometryMath.Precision2 Then
                                    oCurve.Append(CreateLine(PointDoubleToXYZ(Pl.ps(0), Z), PointDoubleToXYZ(Pl.ps(1), Z)))
                                End If
                                If PointDoubleToXYZ(Pl.ps(1), Z).DistanceTo(PointDoubleToXYZ(Pl.ps(2), Z)) > GeometryMath.Precision2 Then
                                    oCurve.Append(CreateLine(PointDoubleToXYZ(Pl.ps(1), Z), PointDoubleToXYZ(Pl.ps(2), Z)))
                                End If
                            Else
                                If PointDoubleToXYZ(Pl.ps(0), Z).DistanceTo(PointDoubleToXYZ(Pl.ps(1), Z)) > GeometryMath.Precision2 Then
                                    oCurve.Append(CreateLine(PointDoubleToXYZ(Pl.ps(0), Z), PointDoubleToXYZ(Pl.ps(1), Z)))
                                End If
                            End If
                        End If
                    ElseIf TypeOf av Is CadLib.ArcBlock Then
                        Dim Arc As CadLib.ArcBlock = av
                        Dim StartAng1 As Double = 360 - Arc.EndAng
                        Dim EndAng1 As Double = 360 - Arc.StartAng
                        Dim Origin As CadLib.PointDouble = GetOriginPtByMbr(Arc.DblMbr)
                        Dim Radius As Double = GetRadiusByMbr(Arc.DblMbr)
                        oCurve.Append(DB.Arc.Create(PointDoubleToXYZ(Origin, Z), Radius / 304.8, StartAng1 / 180 * Math.PI, EndAng1 / 180 * Math.PI, XYZ.BasisX, XYZ.BasisY))

                    End If
                Next
            End If
        End If
        ' Loops beyond Item(0) are discarded, as in the other functions.
        Dim oCurvearrar As CurveArrArray = GeometryMath.GetCloseCurveArr(oCurve, True)
        If oCurvearrar.Size = 0 OrElse oCurvearrar.Item(0).Size < 3 Then
            Return Nothing
        End If
        oCurve = oCurvearrar.Item(0)
        Return oCurve
    End Function

    ''' <summary>
    ''' 通过布尔搜索计算板
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="doc"></param>
    ''' <param name="CadObj"></param>
    ''' <param name="Clo"></param>
    ''' <param name="BoardPS"></param>
    ''' <param name="Indexs"></param>
    ''' <param name="type"></param>
    ''' <param name="level"></param>
    ''' <param name="Z"></param>
    ''' <param name="oCurveArrArr">独立的外墙洞，单边或者包围的外墙洞</param>
    ''' <returns></returns>
    Public Shared Function CreateOutMidBoardByCut(app As UIApplication, doc As Document, CadObj As CadLib.CadCore, Clo As CloseClassNew,
            BoardPS As Collection, Indexs() As Integer, type As ElementType,
            level As Level, Z As Double, oCurveArrArr As CurveArrArray) As DB.Floor
        ' This function creates a floor on level from the outline at the caller's Z. It then cuts
        ' openings for each loop in oCurveArrArr that lies fully inside that outline, and returns
        ' the floor or Nothing.
        Dim tran As New Autodesk.Revit.DB.Transaction(doc, "Everything")
        Dim oCurvearrar As CurveArray = New CurveArray()



        '轮廓
        Dim CloseP As Collection = Nothing
        Clo.TransformIntOutClose(BoardPS, BoardPS, CloseP, True, 0)
        If CloseP IsNot Nothing Then
            Dim OuterObj As CadLib.GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(CloseP)
            If OuterObj IsNot Nothing Then
                Dim LinePL() As CadLib.GraphicsBlock = RevitCXConversionLib.TransformGraphy.TransformAreaobjToLineObj(OuterObj)
                For Each av As CadLib.GraphicsBlock In LinePL
                    If TypeOf av Is CadLib.PolyLineBlock Then
                        Dim Pl As CadLib.PolyLineBlock = av
                        If Pl.ps IsNot Nothing Then
                            If Pl.ps.Length > 2 Then
                                If PointDoubleToXYZ(Pl.ps(0), Z).DistanceTo(PointDoubleToXYZ(Pl.ps(1), Z)) > GeometryMath.Precision2 Then
                                    oCurvearrar.Append(CreateLine(PointDoubleToXYZ(Pl.ps(0), Z), PointDoubleToXYZ(Pl.ps(1), Z)))
                                End If
                                If PointDoubleToXYZ(Pl.ps(1), Z).DistanceTo(PointDoubleToXYZ(Pl.ps(2), Z)) > GeometryMath.Precision2 Then
                                    oCurvearrar.Append(CreateLine(PointDoubleToXYZ(Pl.ps(1), Z), PointDoubleToXYZ(Pl.ps(2), Z)))
                                End If
                            Else
                                If PointDoubleToXYZ(Pl.ps(0), Z).DistanceTo(PointDoubleToXYZ(Pl.ps(1), Z)) > GeometryMath.Precision2 Then
                                    oCurvearrar.Append(CreateLine(PointDoubleToXYZ(Pl.ps(0), Z), PointDoubleToXYZ(Pl.ps(1), Z)))
                                End If
                            End If
                        End If
                    ElseIf TypeOf av Is CadLib.ArcBlock Then
                        Dim Arc As CadLib.ArcBlock = av
                        Dim StartAng1 As Double = 360 - Arc.EndAng
                        Dim EndAng1 As Double = 360 - Arc.StartAng
                        Dim Origin As CadLib.PointDouble = GetOriginPtByMbr(Arc.DblMbr)
                        Dim Radius As Double = GetRadiusByMbr(Arc.DblMbr)
                        oCurvearrar.Append(DB.Arc.Create(PointDoubleToXYZ(Origin, Z), Radius / 304.8, StartAng1 / 180 * Math.PI, EndAng1 / 180 * Math.PI, XYZ.BasisX, XYZ.BasisY))
                    End If
                Next
            End If
        End If

        Dim tmpCurvearrar As CurveArrArray = GeometryMath.GetCloseCurveArr(oCurvearrar, True)

        If tmpCurvearrar.Size = 0 OrElse tmpCurvearrar.Item(0).Size < 3 Then
            Return Nothing
        End If
        ' oCurvearrar is reused from here on as the outer boundary. Both floor creation and the
        ' containment test below depend on it.
        oCurvearrar = tmpCurvearrar.Item(0)


        Dim oFloor As Floor = Nothing

        Try
            tran.Start()


            ' Unlike CreateOutMidBoard1_New, there is no duplicate check and no height offset; the
            ' floor is created directly on level.
            oFloor = RevitVersionClass.NewFloor(doc, oCurvearrar, type, level, True)

            If oFloor IsNot Nothing Then

                oFloor.ChangeTypeId(type.Id)

                oFloor.Parameter(BuiltInParameter.FLOOR_PARAM_IS_STRUCTURAL).Set(0)
            End If

            If oFloor IsNot Nothing Then
                Dim oEntity As DB.ExtensibleStorage.Entity = GetPropertyEntity(type)
                AddProperty(oFloor, oEntity)
            End If

        Catch ee As Exception
            ' A failure rolls back and leaves oFloor as Nothing. This also prevents any openings
            ' from being added below.
            If tran.GetStatus() = TransactionStatus.Started Then tran.RollBack()
            oFloor = Nothing
        Finally
            If tran.GetStatus() = TransactionStatus.Started Then tran.Commit()

        End Try



        '收集完全包围在外轮廓内的洞
        Dim oCurveList As List(Of CurveArray) = New List(Of CurveArray)()

        If oCurveArrArr IsNot Nothing AndAlso oCurveArrArr.Size > 0 Then
            For Each Curve As CurveArray In oCurveArrArr
                ' Holes that cross the outline or lie outside it are ignored. Only loops that
                ' IsCurveArrayFullContain reports as fully inside are cut.
                If GeometryMath.IsCurveArrayFullContain(oCurvearrar, Curve) Then
                    oCurveList.Add(Curve)
                End If
            Next

            ' Openings are cut in a second transaction, opened only when there is at least one
            ' contained hole and the floor exists and is still valid.
            If oCurveList.Count > 0 AndAlso oFloor IsNot Nothing AndAlso oFloor.IsValidObject Then


                tran.Start()

                For Each Curve As CurveArray In oCurveList
                    '添加洞口
                    doc.Create.NewOpening(oFloor, Curve, True)
                Next

                tran.Commit()
            End If


        End If


        Return oFloor
    End Function

    ''' <summary>
    ''' Creates a plain floor on level at its own elevation, with no duplicate check, no level
    ''' creation and no subtraction. Any FloorTypeIndex other than 1 returns Nothing.
    ''' </summary>
    Public Shared Function CreateOutMidBoardFs(app As UIApplication, doc As Document, CadObj As CadLib.CadCore, Clo As CloseClassNew,
            BoardPS As Collection, Indexs() As Integer, type As ElementType,
            level As Level, FloorTypeIndex As Integer) As Element
        Dim tran As New Autodesk.Revit.DB.Transaction(doc, "Everything")
        Dim Z As Double = 0

        ' Z is level's elevation, so the outline is built directly at the level height.
        Z = level.Elevation

        Dim oCurve As New CurveArray
        Dim CloseP As Collection = Nothing

        Clo.TransformIntOutClose(BoardPS, BoardPS, CloseP, True, 0)

        If CloseP IsNot Nothing Then
            Dim OuterObj As CadLib.GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(CloseP)
            If OuterObj IsNot Nothing Then
                Dim LinePL() As CadLib.GraphicsBlock = RevitCXConversionLib.TransformGraphy.TransformAreaobjToLineObj(OuterObj)
                For Each av As CadLib.GraphicsBlock In LinePL
                    If TypeOf av Is CadLib.PolyLineBlock Then
                        Dim Pl As CadLib.PolyLineBlock = av
                        If Pl.ps IsNot Nothing Then
                            If Pl.ps.Length > 2 Then
                                If PointDoubleToXYZ(Pl.ps(0), Z).DistanceTo(PointDoubleToXYZ(Pl.ps(1), Z)) > GeometryMath.Precision2 Then
                                    oCurve.Append(CreateLine(PointDoubleToXYZ(Pl.ps(0), Z), PointDoubleToXYZ(Pl.ps(1), Z)))
                                End If
                                If PointDoubleToXYZ(Pl.ps(1), Z).DistanceTo(PointDoubleToXYZ(Pl.ps(2), Z)) > GeometryMath.Precision2 Then
                                    oCurve.Append(CreateLine(PointDoubleToXYZ(Pl.ps(1), Z), PointDoubleToXYZ(Pl.ps(2), Z)))
                                End If
                            Else
                                If PointDoubleToXYZ(Pl.ps(0), Z).DistanceTo(PointDoubleToXYZ(Pl.ps(1), Z)) > GeometryMath.Precision2 Then
                                    oCurve.Append(CreateLine(PointDoubleToXYZ(Pl.ps(0), Z), PointDoubleToXYZ(Pl.ps(1), Z)))
                                End If
                            End If
                        End If
                    ElseIf TypeOf av Is CadLib.ArcBlock Then
                        Dim Arc As CadLib.ArcBlock = av
                        Dim StartAng1 As Double = 360 - Arc.EndAng
                        Dim EndAng1 As Double = 360 - Arc.StartAng
                        Dim Origin As CadLib.PointDouble = GetOriginPtByMbr(Arc.DblMbr)
                        Dim Radius As Double = GetRadiusByMbr(Arc.DblMbr)
                        oCurve.Append(DB.Arc.Create(PointDoubleToXYZ(Origin, Z), Radius / 304.8, StartAng1 / 180 * Math.PI, EndAng1 / 180 * Math.PI, XYZ.BasisX, XYZ.BasisY))
                    End If
                Next
            End If
        End If

        Dim oCurvearrar As CurveArrArray = GeometryMath.GetCloseCurveArr(oCurve, True)

        If oCurvearrar.Size = 0 OrElse oCurvearrar.Item(0).Size < 3 Then
            Return Nothing
        End If
        oCurve = oCurvearrar.Item(0)

        Dim oCurve2 As New CurveArray

        For Each c As Curve In oCurve
            ' With Z equal to level.Elevation, the translation is zero, so the copies sit where
            ' the originals are.
            Dim cc As Curve = c.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, level.Elevation - Z)))
            oCurve2.Append(cc)
        Next


        Dim oFloor As Floor = Nothing

        Try
            tran.Start()

            If FloorTypeIndex = 1 Then

                oFloor = RevitVersionClass.NewFloor(doc, oCurve2, type, level, True)

                If oFloor IsNot Nothing Then

                    oFloor.ChangeTypeId(type.Id)


                    oFloor.Parameter(BuiltInParameter.FLOOR_PARAM_IS_STRUCTURAL).Set(0)

                End If

            End If

            If oFloor IsNot Nothing Then
                Dim oEntity As DB.ExtensibleStorage.Entity = GetPropertyEntity(type)
                AddProperty(oFloor, oEntity)
            End If


        Catch ee As Exception

        Finally
            ' The commit runs in Finally whatever happened in Try. An exception is not reported,
            ' and oFloor keeps whatever it held when the exception occurred.
            tran.Commit()

        End Try
        Return oFloor
    End Function

End Class
