' Bends a rebar around an obstacle from inside a Revit external event. The user marks a stretch of
' the bar, either by two points picked on it or by a curve element whose end points mark the
' stretch. The bar is rebuilt with that stretch turned by an angle or slope taken from the shared
' AvoidanceAdjustmentForm. Execute loops over picks, and GetRebarCurve turns a bar into an ordered
' chain of lines and arcs. ChangeRebar projects the picks onto that chain, splits it with
' CutIndexCurve, rotates and shifts the pieces, and replaces the old bar in one transaction. Other
' bars of the same shape can get the same change at matching relative positions.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports RebarFunc
Imports RevitLib
Imports RevitGeometryLib.GeometryGraphy
Imports RevitGeometryLib.GeometryOperation

Imports Rebaro = RevitLibIxreVik.RevitDBOClass

Imports System.Math


''' <summary>
''' Implements IExternalEventHandler, so Revit calls Execute in an API context when the form raises
''' the event.
''' </summary>
Public Class AvoidanceAdjustmentClass
    Implements IExternalEventHandler
     ''' <summary>
     ''' Shared link to the form that supplies UIDoc, the select mode, the option buttons, the angle
     ''' and slope texts and CheckBox1; every method dereferences it, so it must be assigned before
     ''' the event runs.
     ''' </summary>
     Public Shared NewAvoidanceAdjustmentForm As AvoidanceAdjustmentForm

    ''' <summary>
    ''' Repeats one adjustment per pass until a pick is cancelled or anything throws, so the user
    ''' can adjust bar after bar without reopening the form.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        ' The only exit is the Return in the Catch; a bad pick or a missing centerline shows a
        ' message and restarts the pass with Continue While.
        While True
            Dim OldRebarIds As List(Of ElementId) = New FilteredElementCollector(m_doc).OfClass(GetType(Rebar)).ToElementIds
            Try
                Dim moduleSelectFilter = New RebarSelectFilter
                Dim FirstRebar As Element = Nothing
                Dim index1 As Integer = 0
                Dim index2 As Integer = 0
                Dim realListCurve As List(Of Curve) = Nothing
                Dim xyz1 As XYZ = Nothing
                Dim xyz2 As XYZ = Nothing
                ' Point mode: both picks are points on the same bar and mark the ends of the
                ' stretch to bend.
                If NewAvoidanceAdjustmentForm.newSelectMode = SelectMode.PickPoint Then
                    Dim firstRebarRef As Reference = NewAvoidanceAdjustmentForm.UIDoc.Selection.PickObject(ObjectType.PointOnElement, moduleSelectFilter, "选择第一根钢筋及一个点")
                    FirstRebar = m_doc.GetElement(firstRebarRef.ElementId)
                    ' SameElementSelectFilter is built from the first bar's id, so the second
                    ' point is expected on that same bar.
                    Dim SecondRebarRef As Reference = NewAvoidanceAdjustmentForm.UIDoc.Selection.PickObject(ObjectType.PointOnElement, New SameElementSelectFilter(FirstRebar.Id.IntegerValue), "选择第二个点")
                    ' The threshold is 50 mm expressed in Revit's internal feet (50 / 304.8), as
                    ' the message states; shorter stretches are refused.
                    If firstRebarRef.GlobalPoint.DistanceTo(SecondRebarRef.GlobalPoint) < 0.16404199475065617 Then
                        MsgBox("两个点距离小于50毫米，请重新选取并修改！")
                        Continue While
                    End If
                    ' The curve list is read before the change and kept, because the copy step
                    ' below indexes into it with index1 and index2.
                    realListCurve = GetRebarCurve(FirstRebar, m_doc, m_doc.ActiveView)
                    If realListCurve.Count = 0 Then
                        MsgBox("该钢筋无中心线！", vbOKOnly)
                        Continue While
                    End If
                    xyz1 = firstRebarRef.GlobalPoint
                    xyz2 = SecondRebarRef.GlobalPoint
                    ' index1 and index2 are passed ByRef, so ChangeRebar fills them with the
                    ' positions of the curves nearest to each pick.
                    ChangeRebar(FirstRebar, realListCurve, xyz1, xyz2, index1, index2, NewAvoidanceAdjustmentForm.newSelectMode)
                Else
                    ' Curve mode: the second pick is a curve element, and its two end points stand
                    ' in for the picked points.
                    Dim firstRebarRef As Reference = NewAvoidanceAdjustmentForm.UIDoc.Selection.PickObject(ObjectType.Element, moduleSelectFilter, "选择第一根钢筋及一个点")
                    FirstRebar = m_doc.GetElement(firstRebarRef.ElementId)
                    Dim SecondRebarRef As Reference = NewAvoidanceAdjustmentForm.UIDoc.Selection.PickObject(ObjectType.Element, New CurveSelectFilter, "选择第二个点")
                    Dim newLoopBeam As Element = m_doc.GetElement(SecondRebarRef.ElementId)

                    Dim LoopBeamCurve As Curve = GetLocationCurve(newLoopBeam)

                    ' These end points need not lie on the bar; ChangeRebar projects them onto the
                    ' nearest centerline curves.
                    xyz1 = LoopBeamCurve.GetEndPoint(0) : xyz2 = LoopBeamCurve.GetEndPoint(1)

                    realListCurve = GetRebarCurve(FirstRebar, m_doc, m_doc.ActiveView)
                    If realListCurve.Count = 0 Then
                        MsgBox("该钢筋无中心线！", vbOKOnly)
                        Continue While
                    End If
                    ChangeRebar(FirstRebar, realListCurve, xyz1, xyz2, index1, index2, NewAvoidanceAdjustmentForm.newSelectMode)
                End If
                ' With CheckBox1 on, the same bend is copied to other bars that the user picks or
                ' window-selects.
                If NewAvoidanceAdjustmentForm.CheckBox1.Checked Then
                    Dim RefRebars As List(Of Reference) = NewAvoidanceAdjustmentForm.UIDoc.Selection.PickObjects(ObjectType.Element, moduleSelectFilter, "选择其他需要统一的桩身钢筋，或窗选所有")
                    ' Ratios use the raw picks against the original, unsplit curves, because
                    ' ChangeRebar builds new lists and leaves realListCurve as it was. For
                    ' example, a pick 2.5 ft along a 10 ft line gives 0.25.
                    Dim ratio1 As Double = CalcRatio(realListCurve(index1), xyz1)
                    Dim ratio2 As Double = CalcRatio(realListCurve(index2), xyz2)
                    For Each RefRebar In RefRebars
                        Dim needChangeRebar As Rebar = m_doc.GetElement(RefRebar.ElementId)
                        Dim ele_Curves As List(Of Curve) = GetRebarCurve(needChangeRebar, m_doc, m_doc.ActiveView)
                        ' Only bars whose chain matches curve by curve are changed; the ratios are
                        ' applied to the curve at the same index on each bar.
                        If IsSameRebar(realListCurve, ele_Curves) Then
                            Dim newStartPoint As XYZ = ele_Curves(index1).Evaluate(ratio1, True) : Dim newEndPoint As XYZ = ele_Curves(index2).Evaluate(ratio2, True)
                            ' Literal zeros go to the ByRef index parameters, so the indices found
                            ' for this bar are discarded.
                            ChangeRebar(needChangeRebar, ele_Curves, newStartPoint, newEndPoint, 0, 0, NewAvoidanceAdjustmentForm.newSelectMode)
                        End If
                    Next
                End If

            Catch ex As Exception
                ' This includes the exception Revit raises when the user presses Esc during a
                ' pick, which is how the loop normally ends.
                Return
            End Try

        End While
    End Sub
    ''' <summary>
    ''' Projects the two points onto the chain and snaps them to nearby bends. It splits the chain
    ''' at both points and turns the part between them about the first point. Everything after the
    ''' second point is shifted to follow, and a new free-form bar replaces ele. The indices of the
    ''' nearest curves are returned through the ByRef parameters.
    ''' </summary>
    Private Sub ChangeRebar(ele As Element, ListCenterCurve As List(Of Curve), xyz1 As XYZ, xyz2 As XYZ, ByRef FirstCurveIndex As Integer, ByRef SecondCurveIndex As Integer, newSelectmode As SelectMode)
        ' In a 3D view the old bar's solid and unobscured display settings are kept so the new bar
        ' can be given the same ones.
        Dim visible_solidInView As Boolean = False
        Dim visible_unObscured As Boolean = False
        If TypeOf m_doc.ActiveView Is View3D Then
            visible_solidInView = CType(ele, Rebar).IsSolidInView(m_doc.ActiveView)
            visible_unObscured = CType(ele, Rebar).IsUnobscuredInView(m_doc.ActiveView)
        End If
        Dim minDistance1 As Double = Double.MaxValue : Dim newCurve1 As Curve = Nothing : Dim P As XYZ = Nothing
        Dim minDistance2 As Double = Double.MaxValue : Dim newCurve2 As Curve = Nothing : Dim EndPoint As XYZ = Nothing
        ' Picks the curve with the smallest projection distance separately for each point; with
        ' strict < the earlier curve wins a tie.
        For CurveIndex As Integer = 0 To ListCenterCurve.Count - 1
            Dim newcurve As Curve = ListCenterCurve(CurveIndex)
            Dim ir1 As IntersectionResult = newcurve.Project(xyz1)
            If ir1 IsNot Nothing Then
                If ir1.Distance < minDistance1 Then
                    minDistance1 = ir1.Distance : P = ir1.XYZPoint : newCurve1 = newcurve : FirstCurveIndex = CurveIndex
                End If
            End If
            Dim ir2 As IntersectionResult = newcurve.Project(xyz2)
            If ir2 IsNot Nothing Then
                If ir2.Distance < minDistance2 Then
                    minDistance2 = ir2.Distance : EndPoint = ir2.XYZPoint : newCurve2 = newcurve : SecondCurveIndex = CurveIndex
                End If
            End If
        Next
        ' The diameter is parsed from the parameter's display text after removing "mm", so the
        ' value is in millimetres.
        Dim D As Double = CDbl(ele.Parameter(BuiltInParameter.REBAR_BAR_DIAMETER).AsValueString.Replace("mm", ""))
        ' A projected point closer than four diameters to a curve end snaps to that end. For
        ' example, with D = 20 a point 60 mm from the start is moved onto the start, since 60 <
        ' 80.
        If newCurve1.GetEndPoint(0).DistanceTo(P) * 304.8 < D * 4 Then
            P = newCurve1.GetEndPoint(0)
        ElseIf newCurve1.GetEndPoint(1).DistanceTo(P) * 304.8 < D * 4 Then
            P = newCurve1.GetEndPoint(1)
        End If
        If newCurve2.GetEndPoint(0).DistanceTo(EndPoint) * 304.8 < D * 4 Then
            EndPoint = newCurve2.GetEndPoint(0)
        ElseIf newCurve2.GetEndPoint(1).DistanceTo(EndPoint) * 304.8 < D * 4 Then
            EndPoint = newCurve2.GetEndPoint(1)
        End If
        Dim angle As Double = 0
        ' RadioButton5 reads the text as degrees (30 gives PI/6). RadioButton6 reads "a:b" as a
        ' slope, so "1:2" gives Atan(0.5), about 26.57 degrees. With neither checked the angle
        ' stays 0.
        If NewAvoidanceAdjustmentForm.RadioButton5.Checked Then
            angle = Math.PI / 180 * CDbl((CType(NewAvoidanceAdjustmentForm.ComboBoxEdit1, DevExpress.XtraEditors.TextEdit)).Text)
        ElseIf NewAvoidanceAdjustmentForm.RadioButton6.Checked Then
            Dim slopStr() As String = (CType(NewAvoidanceAdjustmentForm.ComboBoxEdit2, DevExpress.XtraEditors.TextEdit)).Text.Split(":")
            angle = Math.Atan(CDbl(slopStr(0)) / CDbl(slopStr(1)))
        End If
        ' For a horizontal stretch along +X, Z x X = Y, so rotateAxisY is -Y; then (-Y) x X = Z,
        ' so rotationAxis is vertical. In general rotationAxis is perpendicular to the stretch,
        ' inside the vertical plane that holds it.
        Dim rotateAxisY As XYZ = -XYZ.BasisZ.CrossProduct((EndPoint - P).Normalize).Normalize()
        Dim rotationAxis As XYZ = (rotateAxisY).CrossProduct((EndPoint - P).Normalize()).Normalize
        ' A vertical stretch gives a zero cross product, so the axis is taken from the section
        ' view's direction; in other views the bar is left unchanged.
        If (EndPoint - P).Normalize.IsAlmostEqualTo(XYZ.BasisZ) OrElse (EndPoint - P).Normalize.IsAlmostEqualTo(-XYZ.BasisZ) Then
            If TypeOf m_doc.ActiveView Is ViewSection Then
                rotationAxis = m_doc.ActiveView.ViewDirection
            Else
                Return
            End If
        End If
        Dim tf As Transform = Nothing
        ' Options 1 and 2 turn the stretch about rotateAxisX, the stretch direction turned 90
        ' degrees about rotationAxis. For a horizontal bar this bends it up or down, while options
        ' 3 and 4 turn it about rotationAxis, in plan. Options 2 and 4 use 2*PI - angle to turn
        ' the other way. tf is set only when one of these four is checked.
        If NewAvoidanceAdjustmentForm.RadioButton1.Checked OrElse NewAvoidanceAdjustmentForm.RadioButton2.Checked Then
            Dim TransformTangent As Transform = Transform.CreateRotationAtPoint(rotationAxis, Math.PI / 2, XYZ.Zero)
            Dim rotateAxisX As XYZ = -TransformTangent.OfVector((EndPoint - P).Normalize)
            If NewAvoidanceAdjustmentForm.RadioButton2.Checked Then angle = 2 * Math.PI - angle
            tf = Transform.CreateRotationAtPoint(rotateAxisX, angle, P)
        ElseIf NewAvoidanceAdjustmentForm.RadioButton3.Checked OrElse NewAvoidanceAdjustmentForm.RadioButton4.Checked Then
            If NewAvoidanceAdjustmentForm.RadioButton4.Checked Then angle = 2 * Math.PI - angle
            tf = Transform.CreateRotationAtPoint(rotationAxis, angle, P)
        End If
        ' Where the second point lands after the rotation; by default, the curves after the
        ' stretch are translated by this move.
        Dim newCenterP As XYZ = tf.OfPoint(EndPoint)
        Dim switchEndPoint As Boolean = False
        ' The chain is handled in reverse when the second point comes before the first along it.
        ' This happens when its curve index is lower, or when both lie on the same curve and the
        ' second is nearer that curve's start.
        If FirstCurveIndex <= SecondCurveIndex Then
            If EndPoint.DistanceTo(newCurve1.GetEndPoint(0)) < P.DistanceTo(newCurve1.GetEndPoint(0)) Then switchEndPoint = True
        Else
            switchEndPoint = True
        End If
        ' CutIndexCurve returns new lists, so reassigning RealListCurve never alters the caller's
        ' ListCenterCurve.
        Dim RealListCurve As List(Of Curve) = ListCenterCurve
        If switchEndPoint Then
            ' Splitting at the first cut point adds one curve unless that point already sits on a
            ' curve end. In that case the later index shifts by one, hence the +1 when flag is
            ' False. In the reversed case the second point is cut first because its index is
            ' lower.
            Dim flag As Boolean = False
            For Each c In RealListCurve
                If c.GetEndPoint(0).IsAlmostEqualTo(EndPoint) OrElse c.GetEndPoint(1).IsAlmostEqualTo(EndPoint) Then
                    flag = True
                End If
            Next
            RealListCurve = CutIndexCurve(RealListCurve, EndPoint, SecondCurveIndex)
            If flag Then
                RealListCurve = CutIndexCurve(RealListCurve, P, FirstCurveIndex)
            Else
                RealListCurve = CutIndexCurve(RealListCurve, P, FirstCurveIndex + 1)
            End If
            RealListCurve = GetReversedCurve(RealListCurve)
        Else
            Dim flag As Boolean = False
            For Each c In RealListCurve
                If c.GetEndPoint(0).IsAlmostEqualTo(P) OrElse c.GetEndPoint(1).IsAlmostEqualTo(P) Then
                    flag = True
                End If
            Next
            RealListCurve = CutIndexCurve(RealListCurve, P, FirstCurveIndex)
            If flag Then
                RealListCurve = CutIndexCurve(RealListCurve, EndPoint, SecondCurveIndex)
            Else
                RealListCurve = CutIndexCurve(RealListCurve, EndPoint, SecondCurveIndex + 1)
            End If

        End If
        ' After splitting, the stretch runs from the curve that starts at P to the curve that ends
        ' at EndPoint; the indices are found again on the split list.
        Dim Index1 As Integer = FirstCurveIndex : Dim Index2 As Integer = SecondCurveIndex
        For CurveIndex As Integer = 0 To RealListCurve.Count - 1
            Dim thisCurve As Curve = RealListCurve(CurveIndex)
            If thisCurve.GetEndPoint(0).IsAlmostEqualTo(P) Then Index1 = CurveIndex
            If thisCurve.GetEndPoint(1).IsAlmostEqualTo(EndPoint) Then Index2 = CurveIndex
        Next
        Dim newListCurve As New List(Of Curve)
        ' Default shift for the curves after the stretch; in curve mode it is replaced once the
        ' new segment is built.
        Dim Translation As Transform = Transform.CreateTranslation(newCenterP - EndPoint)
        For CurveIndex As Integer = 0 To RealListCurve.Count - 1
            Dim thisCurve As Curve = RealListCurve(CurveIndex)
            If CurveIndex < Index1 Then
                newListCurve.Add(thisCurve)
            ElseIf CurveIndex >= Index1 AndAlso CurveIndex <= Index2 Then
                ' Point mode rotates every curve of the stretch, arcs included, about P by tf.
                If newSelectmode = SelectMode.PickPoint Then
                    newListCurve.Add(thisCurve.CreateTransformed(tf))
                ElseIf CurveIndex = Index1 Then
                    Dim PDir As XYZ = (EndPoint - P).Normalize
                    Dim PLength As Double = P.DistanceTo(EndPoint)
                    Dim angle2 As Double = angle
                    If angle > Math.PI Then angle2 = 2 * Math.PI - angle
                    ' The length is PLength / cos, so after rotating, the segment still spans
                    ' PLength along the old direction and reaches sideways by PLength * tan. For
                    ' example, 1 ft at 30 degrees gives 1.1547 ft and a 0.577 ft offset. angle2
                    ' folds the reversed angles back to their acute size.
                    Dim P1 As XYZ = P + PDir * PLength / Cos(angle2)
                    Dim Pline As Line = Autodesk.Revit.DB.Line.CreateBound(P, P1)
                    Pline = Pline.CreateTransformed(tf)
                    newListCurve.Add(Pline)
                    ' The rest of the bar is moved from EndPoint to the far end of the rotated
                    ' segment so the chain stays connected.
                    Translation = Transform.CreateTranslation((Pline.GetEndPoint(1) - EndPoint))
                End If
            ElseIf CurveIndex > Index2 Then
                newListCurve.Add(thisCurve.CreateTransformed(Translation))
            End If
        Next
        ' Undoes the earlier reversal so the new bar runs in the same direction as the old one.
        If switchEndPoint = True Then newListCurve = GetReversedCurve(newListCurve)
        ' The bar-creation call takes a list of curve lists; the whole chain goes in as a single
        ' list.
        Dim newList As New List(Of IList(Of Curve))
        Dim newcurveLoop As New List(Of Curve)
        For Each c In newListCurve
            newcurveLoop.Add(c)
        Next
        newList.Add(newcurveLoop)
        ' Host, bar type and both hook types are read from the old bar before it is deleted inside
        ' the transaction.
        Dim RebarS As Rebar = ele
        Dim Host As Element = m_doc.GetElement(RebarS.GetHostId)
        Dim barType As RebarBarType = m_doc.GetElement(RebarS.GetTypeId)
        Dim hookType1 As ElementId = RebarS.GetHookTypeId(0)
        Dim hookType2 As ElementId = RebarS.GetHookTypeId(1)


        Using tr = New Transaction(m_doc, "Changerebar")
        tr.Start()
        ' RevitVersionClass.FreeCurveRebar builds the free-form bar from the shared bar type and
        ' host.
        Dim newRebar As Rebar = RevitVersionClass.FreeCurveRebar(m_doc, barType, Host, newList)

        ' Both hook orientations are set to Left before the hook types from the old bar are
        ' written into the start and end hook parameters.
        newRebar.SetHookOrientation(0, RebarHookOrientation.Left)
        newRebar.SetHookOrientation(1, RebarHookOrientation.Left)
        ' Errors while setting hook types are ignored, so the new bar is still kept without them.
        Try
            For Each para As Parameter In newRebar.Parameters
                If para.Id.IntegerValue = CInt(BuiltInParameter.REBAR_ELEM_HOOK_START_TYPE) Then para.Set(hookType1)
                If para.Id.IntegerValue = CInt(BuiltInParameter.REBAR_ELEM_HOOK_END_TYPE) Then para.Set(hookType2)
            Next
        Catch ex As Exception
        End Try
        ' Attaches the "钢筋" property entity and copies the rebar number and company rebar number
        ' values from the old bar to the new one.
        Rebaro.AddProperty(newRebar, Rebaro.GetEntity("钢筋", m_doc, Nothing, ""))
        Dim dropRebarNumber As String = Rebaro.GetProperValue(ele, m_doc, "钢筋编号")
        Dim dropRebarCompanyNumber As String = Rebaro.GetProperValue(ele, m_doc, "企业钢筋编号")
        Rebaro.SetPropertyValue(newRebar, "钢筋编号", dropRebarNumber, m_doc)
        Rebaro.SetPropertyValue(newRebar, "企业钢筋编号", dropRebarCompanyNumber, m_doc)

        ' The old bar is deleted in the same transaction, so creation and deletion are committed
        ' together.
        m_doc.Delete(ele.Id)
        ' The visibility settings saved at the start are reapplied to the new bar in the same 3D
        ' view.
        If TypeOf m_doc.ActiveView Is View3D Then
            newRebar.SetSolidInView(m_doc.ActiveView, visible_solidInView)
            newRebar.SetUnobscuredInView(m_doc.ActiveView, visible_unObscured)
        End If

        tr.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Two chains match when they have the same non-zero count, and each pair has equal length
    ''' within 1e-6 ft plus the same line direction or arc radius. A line paired with an arc fails,
    ''' so a rotated copy of a bar does not match.
    ''' </summary>
    Private Function IsSameRebar(ListCenterCurve As List(Of Curve), ListCenterCurve2 As List(Of Curve)) As Boolean
        If ListCenterCurve.Count = 0 OrElse ListCenterCurve.Count <> ListCenterCurve2.Count Then
            Return False
        Else
            For IndexI As Integer = 0 To ListCenterCurve.Count - 1
                Dim curveI As Curve = ListCenterCurve.Item(IndexI)
                Dim curvei2 As Curve = ListCenterCurve2.Item(IndexI)
                If Math.Abs(curveI.Length - curvei2.Length) > 0.000001 Then
                    Return False
                Else
                    If TypeOf curveI Is Line AndAlso TypeOf curvei2 Is Line Then
                        Dim dir1 As XYZ = CType(curveI, Line).Direction
                        Dim dir2 As XYZ = CType(curvei2, Line).Direction
                        If Not dir1.IsAlmostEqualTo(dir2) Then Return False
                    ElseIf TypeOf curveI Is Arc AndAlso TypeOf curvei2 Is Arc Then
                        If Math.Abs(CType(curveI, Arc).Radius - CType(curvei2, Arc).Radius) > 0.000001 Then Return False
                    Else
                        Return False
                    End If
                End If
            Next
            Return True
        End If

    End Function
    ''' <summary>
    ''' Returns how far pt lies along newCurve as a fraction of its length, for use with
    ''' Evaluate(ratio, True). A point with no projection or intersection gives 0.
    ''' </summary>
    Private Function CalcRatio(newCurve As Curve, pt As XYZ) As Double
        Dim d As Double = 0
        If TypeOf newCurve Is Line Then
            Dim ir As IntersectionResult = newCurve.Project(pt)
            If ir IsNot Nothing Then
                d = newCurve.GetEndPoint(0).DistanceTo(ir.XYZPoint)
            End If
        Else
            ' For an arc, the chord from the start to pt is turned 90 degrees about the arc
            ' plane's normal at its midpoint, giving its perpendicular bisector. The bisector is
            ' passed through ExtendCurve before it is intersected with the arc. The hit point lets
            ' Arc.Create rebuild the sub-arc from the start to pt, and its length is d.
            Dim thirdPoint As XYZ = newCurve.Evaluate(0.5, True)
            Dim coslineArray As New CurveArray
            coslineArray.Append(Autodesk.Revit.DB.Line.CreateBound(newCurve.GetEndPoint(0), thirdPoint))
            coslineArray.Append(Autodesk.Revit.DB.Line.CreateBound(thirdPoint, newCurve.GetEndPoint(1)))
            coslineArray.Append(Autodesk.Revit.DB.Line.CreateBound(newCurve.GetEndPoint(1), newCurve.GetEndPoint(0)))
            Dim P1 As Plane = RevitVersionClass.NewPlane(m_doc, coslineArray)
            Dim Pline As Line = Autodesk.Revit.DB.Line.CreateBound(newCurve.GetEndPoint(0), pt)
            Dim loc As XYZ = (newCurve.GetEndPoint(0) + pt) / 2
            Dim ts As Transform = Transform.CreateRotationAtPoint(P1.Normal, Math.PI / 2, loc)
            Pline = Pline.CreateTransformed(ts)
            Pline = ExtendCurve(Pline, 9999, 2, -9999)
            Dim ResultArray As IntersectionResultArray = Nothing
            Pline.Intersect(newCurve, ResultArray)
            If ResultArray IsNot Nothing AndAlso ResultArray.Size > 0 Then
                Dim aArc As Arc = Autodesk.Revit.DB.Arc.Create(newCurve.GetEndPoint(0), pt, ResultArray.Item(0).XYZPoint)
                d = aArc.Length
            End If
        End If
        ' Dividing by the full length makes the value a normalized parameter, the same fraction on
        ' any curve of the same type and length.
        Return d / newCurve.Length
    End Function

    ''' <summary>
    ''' Name Revit shows for this external event.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "调整钢筋"
    End Function
    ''' <summary>
    ''' Returns a copy of ListCurve with the curve at PointIndex split in two at PointOnCurve. No
    ''' split happens when the point is already an end of some curve. Other curves, and any curve
    ''' having the point at one of its ends, are copied unchanged.
    ''' </summary>
    Private Function CutIndexCurve(ListCurve As List(Of Curve), PointOnCurve As XYZ, PointIndex As Integer) As List(Of Curve)
        Dim newList As New List(Of Curve)
        For ListIndex = 0 To ListCurve.Count - 1
            Dim thisCurve As Curve = ListCurve(ListIndex)
            If thisCurve.GetEndPoint(0).IsAlmostEqualTo(PointOnCurve) OrElse thisCurve.GetEndPoint(1).IsAlmostEqualTo(PointOnCurve) Then
                newList.Add(thisCurve)
            Else
                If ListIndex = PointIndex Then
                    ' Arcs are split with the same bisector method as CalcRatio, rebuilding one
                    ' arc from the start to the point and one from the point to the end. If an
                    ' intersection is missing, that piece is left out.
                    If TypeOf thisCurve Is Arc Then
                        Dim thirdPoint As XYZ = thisCurve.Evaluate(0.5, True)
                        Dim coslineArray As New CurveArray
                        coslineArray.Append(Autodesk.Revit.DB.Line.CreateBound(thisCurve.GetEndPoint(0), thirdPoint))
                        coslineArray.Append(Autodesk.Revit.DB.Line.CreateBound(thirdPoint, thisCurve.GetEndPoint(1)))
                        coslineArray.Append(Autodesk.Revit.DB.Line.CreateBound(thisCurve.GetEndPoint(1), thisCurve.GetEndPoint(0)))
                        Dim P1 As Plane = RevitVersionClass.NewPlane(m_doc, coslineArray)
                        Dim Pline As Line = Autodesk.Revit.DB.Line.CreateBound(thisCurve.GetEndPoint(0), PointOnCurve)
                        Dim loc As XYZ = (thisCurve.GetEndPoint(0) + PointOnCurve) / 2
                        Dim ts As Transform = Transform.CreateRotationAtPoint(P1.Normal, Math.PI / 2, loc)
                        Pline = Pline.CreateTransformed(ts)
                        Pline = ExtendCurve(Pline, 9999, 2, -9999)
                        Dim ResultArray As IntersectionResultArray = Nothing
                        Pline.Intersect(thisCurve, ResultArray)
                        If ResultArray IsNot Nothing AndAlso ResultArray.Size > 0 Then
                            Dim aArc As Arc = Arc.Create(thisCurve.GetEndPoint(0), PointOnCurve, ResultArray.Item(0).XYZPoint)
                            newList.Add(aArc)
                        End If
                        Pline = Autodesk.Revit.DB.Line.CreateBound(PointOnCurve, thisCurve.GetEndPoint(1))
                        loc = (PointOnCurve + thisCurve.GetEndPoint(1)) / 2
                        ts = Transform.CreateRotationAtPoint(P1.Normal, Math.PI / 2, loc)
                        Pline = Pline.CreateTransformed(ts)
                        Pline = ExtendCurve(Pline, 9999, 2, -9999)
                        ResultArray = Nothing
                        Pline.Intersect(thisCurve, ResultArray)
                        If ResultArray IsNot Nothing AndAlso ResultArray.Size > 0 Then
                            Dim bArc As Arc = Arc.Create(PointOnCurve, thisCurve.GetEndPoint(1), ResultArray.Item(0).XYZPoint)
                            newList.Add(bArc)
                        End If

                    Else
                        ' A line becomes two lines meeting at the point, in the original
                        ' direction.
                        newList.Add(Autodesk.Revit.DB.Line.CreateBound(thisCurve.GetEndPoint(0), PointOnCurve))
                        newList.Add(Autodesk.Revit.DB.Line.CreateBound(PointOnCurve, thisCurve.GetEndPoint(1)))
                    End If
                Else
                    newList.Add(thisCurve)
                End If
            End If
        Next
        Return newList
    End Function
    ''' <summary>
    ''' Reverses both the order and each curve's direction, so the chain runs end to start and stays
    ''' connected.
    ''' </summary>
    Private Function GetReversedCurve(ListCurve As List(Of Curve)) As List(Of Curve)
        Dim newList As New List(Of Curve)
        For ListIndex = ListCurve.Count - 1 To 0 Step -1
            Dim thisCurve As Curve = ListCurve(ListIndex)
            newList.Add(thisCurve.CreateReversed)
        Next
        Return newList
    End Function
    ''' <summary>
    ''' Builds the bar's centerline as a list of curves. For a standard bar it uses the view
    ''' geometry; for a free-form bar it joins the centerline of every bar position.
    ''' </summary>
    Public Shared Function GetRebarCurve(ele As Rebar, doc As Document, view As View) As List(Of Curve)
        Dim ListCurve As New List(Of Curve)
        Dim isfree As Boolean = RevitVersionClass.IsRebarFreeForm(ele)
        If Not isfree Then
            Dim nGO As Options = doc.Application.Create.NewGeometryOptions
            nGO.ComputeReferences = True
            nGO.View = view
            ' Only the curves drawn in the given view are read, and Lines and Arcs are the only
            ' ones kept.
            nGO.IncludeNonVisibleObjects = False
            Dim geoe As GeometryElement = ele.Geometry(nGO)
            If geoe IsNot Nothing AndAlso geoe.Count > 0 Then
                For Each geo In geoe
                    If TypeOf geo Is Line OrElse TypeOf geo Is Arc Then ListCurve.Add(geo)
                Next
            End If
            ' Orders each curve head to tail. The first curve is reversed when its end touches
            ' neither end of the second curve, and each later curve is reversed when its start
            ' does not meet the previous end.
            If ListCurve.Count >= 2 Then
                Dim newList As New List(Of Curve)
                Dim firstCurve As Curve = ListCurve.Item(0)
                Dim secondCurve As Curve = ListCurve.Item(1)
                If Not firstCurve.GetEndPoint(1).IsAlmostEqualTo(secondCurve.GetEndPoint(0)) AndAlso Not firstCurve.GetEndPoint(1).IsAlmostEqualTo(secondCurve.GetEndPoint(1)) Then
                    newList.Add(firstCurve.CreateReversed)
                Else
                    newList.Add(firstCurve)
                End If
                For curveIndex As Integer = 1 To ListCurve.Count - 1
                    If newList.Item(curveIndex - 1).GetEndPoint(1).IsAlmostEqualTo(ListCurve.Item(curveIndex).GetEndPoint(0)) Then
                        newList.Add(ListCurve.Item(curveIndex))
                    Else
                        newList.Add(ListCurve.Item(curveIndex).CreateReversed)
                    End If
                Next
                ListCurve = newList
            End If
            ' If the geometry held no lines or arcs, the centerline of position 0 is used.
            If ListCurve.Count = 0 Then ListCurve = RevitVersionClass.GetCenterlineCurves(ele, False, True, True, MultiplanarOption.IncludeAllMultiplanarCurves, 0)
        Else
            ' Positions are read from 0 upward until the call throws, which is the only way this
            ' loop ends; all positions go into one list.
            Dim multiRebarId = 0
            While True
                Try
                    ListCurve.AddRange(RevitVersionClass.GetCenterlineCurves(ele, False, True, True, MultiplanarOption.IncludeAllMultiplanarCurves, multiRebarId))
                    multiRebarId += 1
                Catch ex As Exception
                    Exit While
                End Try
            End While
        End If
        Return ListCurve
    End Function
    ''' <summary>
    ''' Returns ViewName followed by the smallest number from 1 up that no existing view uses. For
    ''' example, with "Section1" and "Section2" present, "Section" gives "Section3".
    ''' </summary>
    Public Shared Function GetNewViewName(ViewName) As String
        Dim alls As List(Of Element) = (New FilteredElementCollector(m_doc).OfClass(GetType(View)).ToElements).ToList
        Dim existNames As New List(Of String)
        For Each aview As Element In alls
            existNames.Add(aview.Name)
        Next
        Dim j As Integer = 1
        Do While True
            If existNames.Contains(ViewName & j) Then
                j += 1
            Else
                Exit Do
            End If
        Loop
        Return ViewName & j
    End Function
End Class
