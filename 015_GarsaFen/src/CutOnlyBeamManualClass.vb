' Lets the user mark off part of a Revit structural framing beam and rebuild it as separate beams,
' the marked part getting a newly named duplicate type. The public CutBeam takes the beam from the
' current selection or a pick, then calls PickPtOnBeam twice. Each call turns a picked point into
' a horizontal helper model line across the beam and commits it in its own transaction. A dialog
' supplies the new type name, and the private CutBeam overload extrudes the quadrilateral between
' the two lines into a solid, splits the location curve where the solid crosses it, and replaces
' the beam. The shared fields are set at the start of the public CutBeam, which must run before
' the other members.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports RevitGeometryLib
Imports RevitLibIxreVik
Imports System.Windows.Forms

''' <summary>
''' Manual transaction mode means no transaction is opened for the command, so every model change
''' below starts and commits its own Transaction.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class CutOnlyBeamManualClass
    Implements Autodesk.Revit.UI.IExternalCommand

    ''' <summary>
    ''' These four fields are reassigned on each run of the public CutBeam and read by PickPtOnBeam
    ''' and the private CutBeam overload.
    ''' </summary>
    Dim m_revit As Autodesk.Revit.UI.ExternalCommandData = Nothing

    Dim m_uiapp As Autodesk.Revit.UI.UIApplication
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Document

    ''' <summary>
    ''' Initial value only; the dialog text overwrites it before the private CutBeam uses it to name
    ''' the duplicated type.
    ''' </summary>
    Private m_DLTypeName As String = "单梁"
    ''' <summary>
    ''' Returns Succeeded in every case, including when the user cancels or the cut produces no
    ''' beam.
    ''' </summary>
    Public Function Execute(commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        CutBeam(commandData)
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Every exit after the first helper line exists deletes the helper lines already created,
    ''' because PickPtOnBeam commits them immediately.
    ''' </summary>
    Public Function CutBeam(ByVal commandData As ExternalCommandData) As Element
        '初始化数据
        m_revit = commandData
        m_uiapp = commandData.Application()
        m_app = commandData.Application.Application()
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim Beam As FamilyInstance = Nothing
        Dim selList As List(Of Element) = RevitVersionClass.GetSelectElems(m_uiapp.ActiveUIDocument)
        ' A single preselected framing element is used directly; any other selection falls through
        ' to an interactive pick.
        If (selList.Count = 1 AndAlso selList(0).Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming) Then
            Beam = TryCast(selList(0), FamilyInstance)
        Else
            Dim BeamRefer As Reference = Nothing
            Try
                ' Cancelling the pick raises an exception, which ends the command with Nothing.
                BeamRefer = m_uiapp.ActiveUIDocument.Selection.PickObject(ObjectType.Element, New BeamSelectFilter, "选择梁")
            Catch ex As Exception
                Return Nothing
            End Try
            Beam = TryCast(m_activeDoc.GetElement(BeamRefer), FamilyInstance)
        End If
        '确定参照标高
        Dim FloorElemIter As Level = RevitElemParamClass.GetElemFloorLevel(m_activeDoc, Beam)
        ''这里我就不判断是在自动梁中的条件了
        If Beam Is Nothing Then
            MsgBox("请选择梁构件！", MsgBoxStyle.OkOnly, "提示：")
            Return Nothing
        End If

        If Beam.Category.Id.IntegerValue() <> BuiltInCategory.OST_StructuralFraming Then
            MsgBox("请选择梁构件！", MsgBoxStyle.OkOnly, "提示：")
            Return Nothing
        End If

        Dim CurveCutBeam As Curve = GeometryGraphy.GetLocationCurve(Beam)
        ' Vertical drop between the location curve's ends, 0 for a level beam; it sets part of the
        ' depth of the hit-test solid in PickPtOnBeam.
        Dim HCutBeam As Double = Math.Abs(CurveCutBeam.GetEndPoint(0).Z - CurveCutBeam.GetEndPoint(1).Z)
        ' Both picked points are moved to the higher end's elevation, so both helper lines lie in
        ' the same horizontal plane.
        Dim MaxZ As Double = Math.Max(CurveCutBeam.GetEndPoint(0).Z, CurveCutBeam.GetEndPoint(1).Z)
        ' Width and height start at 1 before the helper call; only the width is passed on to the
        ' picks.
        Dim BeamWidth As Double = 1
        Dim BeamHeight As Double = 1
        GeometryGraphy.GetBeamDimensionSize(m_activeDoc, Beam, BeamHeight, BeamWidth)
        Dim t1 As New Transaction(m_activeDoc, "DL")

        ''选点获取模型线（梁上）
        Dim mC1 As ModelCurve = PickPtOnBeam(m_activeDoc, Beam, BeamWidth, MaxZ, HCutBeam, 1)
        If mC1 Is Nothing Then
            Return Nothing
        End If
        ' Passing mC1 lets the second pick be compared against the first helper line.
        Dim mC2 As ModelCurve = PickPtOnBeam(m_activeDoc, Beam, BeamWidth, MaxZ, HCutBeam, 2, mC1)
        If mC2 Is Nothing Then
            t1.Start()
            m_activeDoc.Delete(mC1.Id)
            t1.Commit()
            Return Nothing
        End If
        Dim FormBeamName As New CutBeamForm
        ' Suggests the beam's current type name plus a suffix as the default new name.
        FormBeamName.Init(CType(m_activeDoc.GetElement(Beam.GetTypeId), FamilySymbol).Name & "-单")
        If FormBeamName.ShowDialog <> DialogResult.OK Then
            t1.Start()
            m_activeDoc.Delete(mC1.Id)
            m_activeDoc.Delete(mC2.Id)
            t1.Commit()
            Return Nothing
        Else
            m_DLTypeName = FormBeamName.TextBox1.Text
            ' An empty name is refused and the helper lines are removed, since a duplicated type
            ' needs a name.
            If m_DLTypeName = "" Then
                MsgBox("输入名称不能为空，请重新输入。", MsgBoxStyle.OkOnly, "提示：")
                t1.Start()
                m_activeDoc.Delete(mC1.Id)
                m_activeDoc.Delete(mC2.Id)
                t1.Commit()
                Return Nothing
            End If
        End If

        Dim NewBeam As Element = Nothing
        ' On an error the cut is rolled back, the message is shown, the helper lines are
        ' removed in a new transaction that Finally commits, and NewBeam stays Nothing.
        Try
            t1.Start()
            ' Four arguments select the private overload that does the actual split.
            NewBeam = CutBeam(m_activeDoc, Beam, mC1, mC2)
            m_activeDoc.Delete(mC1.Id)
            m_activeDoc.Delete(mC2.Id)
        Catch ex As Exception
            ' Rollback discards a partial cut; the new Start lets the helper lines still be
            ' deleted, and Finally commits either path.
            If t1.GetStatus() = TransactionStatus.Started Then t1.RollBack()
            NewBeam = Nothing
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示：")
            t1.Start()
            m_activeDoc.Delete(mC1.Id)
            m_activeDoc.Delete(mC2.Id)
        Finally
            t1.Commit()
        End Try
        ' The private overload can return Nothing without throwing, for example when the solid
        ' crosses the beam's curve in other than one segment; the helper lines are still deleted
        ' and nothing is selected.
        If Not NewBeam Is Nothing Then
            RevitVersionClass.SetSelectElemId(commandData.Application.ActiveUIDocument, NewBeam.Id)
        End If
        Return NewBeam
    End Function
    ''' <summary>
    ''' A miss or a second point too close to the first helper line shows a message and recurses for
    ''' a fresh pick; each retry can still be cancelled, which returns Nothing.
    ''' </summary>
    Public Function PickPtOnBeam(ByVal doc As Document, ByVal beam As Element, ByVal H As Double, ByVal maxZ As Double, ByVal zH As Double, ByVal Num As Integer, Optional ByVal MC1 As ModelCurve = Nothing) As ModelCurve
        ' maxz and maxZ are the same variable because Visual Basic ignores case.
        maxz = Math.Round(maxz, 6)
        Dim PickInfo As String = ""
        If Num = 1 Then
            PickInfo = "单击选择单梁起点"
        ElseIf Num = 2 Then
            PickInfo = "单击选择单梁终点"
        End If
        Dim BasePoint As XYZ = XYZ.Zero
        Try
            BasePoint = m_uiapp.ActiveUIDocument.Selection.PickPoint(PickInfo)
            ' The picked point is raised or lowered to the beam's top end elevation, whatever view
            ' plane it was picked in.
            BasePoint = New XYZ(BasePoint.X, BasePoint.Y, maxZ)
        Catch ex As Exception
            Return Nothing
        End Try
        If Not MC1 Is Nothing Then
            Dim ptTemp As New XYZ(BasePoint.X, BasePoint.Y, MC1.GeometryCurve.GetEndPoint(0).Z)
            ' Distance is in internal units; a second point within 0.1 of the first line would
            ' make the two cut lines nearly coincide.
            If MC1.GeometryCurve.Distance(BasePoint) < 0.1 Then
                MsgBox("点选的起点和终点不在结构框架边线范围内，请重新点选。", MsgBoxStyle.OkOnly, "提示：")
                Return PickPtOnBeam(doc, beam, H, maxZ, zH, Num, MC1)
            End If
        End If
        ' A small solid at the picked point is extruded downward to test whether the point lies
        ' over the chosen beam.
        Dim solidTemp As Solid = GeometryClass.CreateSolidFormPt(doc, BasePoint, 0.01, zH + H, New XYZ(0, 0, -1))

        Dim EleArr As IList(Of Element) = Nothing
        RevitIntersectClass.GetElementByInteserct(doc, solidTemp, EleArr, Nothing)
        Dim blnBeamFind As Boolean = False
        If Not EleArr Is Nothing Then
            For Each elem In EleArr
                If elem.Id = beam.Id Then
                    blnBeamFind = True
                    Exit For
                End If
            Next

        End If
        If blnBeamFind = False Then
            MsgBox("未选中相应的梁, 再次选取！", MsgBoxStyle.OkOnly, "提示：")
            Return PickPtOnBeam(doc, beam, H, maxZ, zH, Num, MC1)
        End If

        Dim bCurve As Curve = GeometryGraphy.GetLocationCurve(beam)
        Dim cutCurve As Curve = Nothing

        ' For a straight beam the flattened location line is turned 90 degrees about its midpoint,
        ' then shifted so that midpoint lands on the pick; for a beam from (0,0) to (10,0) and a
        ' pick at (3,1) the line becomes (3,-4) to (3,6).
        If TypeOf bCurve Is Line Then
            Dim tempCurve As Curve = GeometryClass.CreateLine(New XYZ(bCurve.GetEndPoint(0).X, bCurve.GetEndPoint(0).Y, maxZ), _
                                              New XYZ(bCurve.GetEndPoint(1).X, bCurve.GetEndPoint(1).Y, maxZ))
            Dim ptTemp As XYZ = (tempCurve.GetEndPoint(0) + tempCurve.GetEndPoint(1)) / 2
            cutCurve = tempCurve.CreateTransformed(Transform.CreateRotationAtPoint(New XYZ(0, 0, 1), Math.PI / 2, ptTemp))
            cutCurve = cutCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(BasePoint.X - ptTemp.X, BasePoint.Y - ptTemp.Y, maxZ - ptTemp.Z)))

            ' The adjustment passed is half the excess over 6.5617 with its sign flipped; a length
            ' of 10 gives -(10-6.5617)/2 = -1.71915.
            cutCurve = GeometryMath.ExtendCurve(cutCurve, -(cutCurve.Length - 6.5617) / 2, 2, -9999)
        ElseIf TypeOf bCurve Is Arc Then
            ' For an arc beam the cut line runs radially, from the arc center through the pick.
            Dim beamArc As Arc = CType(bCurve, Arc)
            Dim ptCenter As XYZ = beamArc.Center
            cutCurve = GeometryClass.CreateLine(ptCenter, BasePoint)
            If cutCurve Is Nothing Then
                Return Nothing
            End If

            ' Shifting the center-to-pick line by half of itself puts its midpoint on the pick:
            ' center (0,0) and pick (10,0) give a line from (5,0) to (15,0).
            Dim pt As XYZ = New XYZ((BasePoint.X - ptCenter.X) / 2, (BasePoint.Y - ptCenter.Y) / 2, (BasePoint.Z - ptCenter.Z) / 2)
            cutCurve = cutCurve.CreateTransformed(Transform.CreateTranslation(pt))

            cutCurve = GeometryMath.ExtendCurve(cutCurve, -(cutCurve.Length - 6.5617) / 2, 2, -9999)

            ' The arc center's elevation can differ from maxZ, so both ends are flattened to maxZ
            ' to lie in the sketch plane created below.
            cutCurve = GeometryClass.CreateLine(New XYZ(cutCurve.GetEndPoint(0).X, cutCurve.GetEndPoint(0).Y, maxZ), New XYZ(cutCurve.GetEndPoint(1).X, cutCurve.GetEndPoint(1).Y, maxZ))
        End If

        If cutCurve Is Nothing Then
            Return Nothing
        End If

        Dim t1 As New Transaction(m_activeDoc, "New Model")
        t1.Start()
        ' The sketch plane is horizontal through the picked point at maxZ, the same height as
        ' cutCurve, as NewModelCurve needs the curve in the plane.
        Dim pickPlane As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, BasePoint)
        Dim pickSketchPlane As SketchPlane = SketchPlane.Create(doc, pickPlane)
        Dim cutModelcurve As ModelCurve = doc.Create.NewModelCurve(cutCurve, pickSketchPlane)
        t1.Commit()


        Return cutModelcurve
    End Function
    ''' <summary>
    ''' The original beam is deleted and rebuilt from pieces of its location curve; the piece
    ''' between the helper lines gets the duplicated type and the rest keep the original type.
    ''' </summary>
    Private Function CutBeam(ByVal doc As Document, ByVal beam As Element, ByVal mC1 As ModelCurve, ByVal mC2 As ModelCurve) As Element
        Dim bCurve As Curve = GeometryGraphy.GetLocationCurve(beam)
        ' The extrusion starts at the helper lines' height and goes 20 units downward, so it
        ' reaches the beam's location curve below.
        Dim solid1 As Solid = CreateSolidFormTwoLine(m_activeDoc, mC1.GeometryCurve, mC2.GeometryCurve, 20, New XYZ(0, 0, -1))
        Dim solidCurveIntersection As SolidCurveIntersection = solid1.IntersectWithCurve(bCurve, Nothing)
        ' Only a single crossing segment is handled; any other count leaves the beam untouched and
        ' returns Nothing.
        If solidCurveIntersection.SegmentCount <> 1 Then
            Return Nothing
        End If
        Dim ptArray As New List(Of XYZ)
        For Each curve1 As Curve In solidCurveIntersection
            ptArray.Add(curve1.GetEndPoint(0))
            ptArray.Add(curve1.GetEndPoint(1))
        Next
        ' The segment's two end points are the split positions on the location curve.
        Dim cutCurveList As List(Of Curve) = GeometryMath.CutCurve(bCurve, ptArray)
        Dim symbolOriginal As FamilySymbol = CType(doc.GetElement(beam.GetTypeId), FamilySymbol)
        Dim symbolNew As FamilySymbol = CType(GeometryClass.ElementTypeDuplicate(doc, symbolOriginal, m_DLTypeName, False), FamilySymbol)
        RevitDBOClass.ClearProperty(symbolNew)
        RevitDBOClass.AddProperty(symbolNew, RevitDBOClass.GetEntity("独立梁", doc, Nothing, ""))
        ' The level is read before the beam is deleted, because the beam's parameters cannot be
        ' read afterwards.
        Dim levelid As ElementId = beam.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM).AsElementId
        doc.Delete(beam.Id)
        ' Three pieces mean both cuts fell inside the beam, so the middle piece is the marked
        ' part.
        If cutCurveList.Count = 3 Then
            Dim newBeam1 As ElementId = GeometryClass.NewBeam(doc, symbolNew, cutCurveList(1), doc.GetElement(levelid))
            Dim NewBeam2 As ElementId = GeometryClass.NewBeam(doc, symbolOriginal, cutCurveList(0), doc.GetElement(levelid))
            Dim NewBeam3 As ElementId = GeometryClass.NewBeam(doc, symbolOriginal, cutCurveList(2), doc.GetElement(levelid))
            Return doc.GetElement(newBeam1)
        ElseIf cutCurveList.Count = 2 Then
            Dim newBeamTemp As ElementId = Nothing
            For Each curveT As Curve In cutCurveList
                Dim ptM As XYZ = New XYZ((ptArray(0).X + ptArray(1).X) / 2, (ptArray(0).Y + ptArray(1).Y) / 2, (ptArray(0).Z + ptArray(1).Z) / 2)
                Dim ptC As XYZ = GeometryGraphy.GetCenterPtForCurve(curveT)
                If ptM.DistanceTo(ptC) < ptArray(0).DistanceTo(ptArray(1)) / 2 Then
                    newBeamTemp = GeometryClass.NewBeam(doc, symbolNew, curveT, doc.GetElement(levelid))
                Else
                    Dim NewBeam2 As ElementId = GeometryClass.NewBeam(doc, symbolOriginal, curveT, doc.GetElement(levelid))
                End If
            Next
            If Not newBeamTemp Is Nothing Then
                Return doc.GetElement(newBeamTemp)
            End If
        ElseIf cutCurveList.Count = 1 Then
            Dim newBeam1 As ElementId = GeometryClass.NewBeam(doc, symbolNew, cutCurveList(0), doc.GetElement(levelid))
            If Not newBeam1 Is Nothing Then
                Return doc.GetElement(newBeam1)
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the loop line1 start to end, across to line2's end, back along line2, then across to
    ''' line1's start, and extrudes it H along dir.
    ''' </summary>
    Private Function CreateSolidFormTwoLine(ByVal doc As Document, ByVal line1 As Curve, ByVal line2 As Curve, ByVal H As Double, ByVal dir As XYZ) As Solid
        Dim targetCurves As New CurveArray
        Dim ptin1 As Curve = GeometryClass.CreateLine(line1.GetEndPoint(0), line1.GetEndPoint(1))
        ' Line2 is reversed so that the four edges join head to tail into a closed loop.
        Dim ptin2 As Curve = GeometryClass.CreateLine(line2.GetEndPoint(1), line2.GetEndPoint(0))

        Dim line12 As Curve = GeometryClass.CreateLine(ptin1.GetEndPoint(1), ptin2.GetEndPoint(0))
        Dim line21 As Curve = GeometryClass.CreateLine(ptin2.GetEndPoint(1), ptin1.GetEndPoint(0))

        If Not ptin1 Is Nothing Then
            targetCurves.Append(ptin1)
        End If
        If Not line12 Is Nothing Then
            targetCurves.Append(line12)
        End If
        If Not ptin2 Is Nothing Then
            targetCurves.Append(ptin2)
        End If
        If Not line21 Is Nothing Then
            targetCurves.Append(line21)
        End If

        Dim targetCurveLoop As New CurveLoop
        For Each va As Curve In targetCurves
            targetCurveLoop.Append(va)
        Next

        Dim targetCurveLoops As New List(Of CurveLoop)
        targetCurveLoops.Add(targetCurveLoop)
        Dim returnSolid As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(targetCurveLoops, dir, H)
        Return returnSolid
    End Function
End Class
