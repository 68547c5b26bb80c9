' Places Revit beam instances along recognised CAD lines, one for each shape entry, using family
' types looked up by name, and then widens the active plan view's range so the beams can be seen.
' Init must be called first, because it supplies the recognition data, the type-name keys and a
' failure list that placement appends to. ChangeExpansionJoint drives the work. It calls
' DreawExpansionJoint, which builds the beams, sets their end offsets and colours, records
' problems and tracks the largest offset in MaxHeight. ChangeExpansionJoint then compares that
' height with the cut-plane offset.
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports RebarChange

Public Class ExpansionJointChange

    ''' <summary>
    ''' Largest end offset seen while placing, read afterwards to size the view range; it starts at
    ''' 0 and is never lowered or reset, so it only grows across runs on the same instance.
    ''' </summary>
    Dim MaxHeight As Double
    Dim recognitionDatas As List(Of ExpansionJointDataClass)
    Dim mReFailList As List(Of InspectClass)
    Dim keyNames As List(Of String)
    ''' <summary>
    ''' Keeps the caller's lists by reference, so failures appended later to mReFailList are visible
    ''' to the caller.
    ''' </summary>
    Public Sub Init(mReFailList As List(Of InspectClass), recognitionDatas As List(Of ExpansionJointDataClass), keyNames As List(Of String))

        Me.recognitionDatas = recognitionDatas
        Me.mReFailList = mReFailList
        Me.keyNames = keyNames

    End Sub

    Public Function ChangeExpansionJoint() As List(Of Autodesk.Revit.DB.Element)

        Dim reLi As New List(Of DB.Element)

        ' With no recognition data nothing is placed and the view range is left unchanged.
        If recognitionDatas.Count = 0 Then
            Return reLi
        End If

        reLi = DreawExpansionJoint()
        Dim Elevations As Double
        ' Any failure in this level and view-range step is caught and ignored, so the placed
        ' elements are still returned; an active view that is not a ViewPlan leaves vp Nothing and
        ' ends the step here.
        Try
            Dim g As DB.Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
            Dim nextFloor As DB.Level = RevitCPUClass.GetNextFloorLevel(m_doc, g)
            ' Without a current or next level the fixed fallback height is used; otherwise the
            ' floor-to-floor height is used, e.g. levels at 3 and 13 give 10.
            If g Is Nothing OrElse nextFloor Is Nothing Then
                Elevations = 6.889763779527558
            Else
                Elevations = nextFloor.Elevation - g.Elevation
            End If

            '如果最大值比视图范围的剖切面偏移要大，则调整视图范围
            If reLi.Count > 0 Then
                Dim vv As DB.View = m_doc.ActiveView
                Dim vp As DB.ViewPlan = TryCast(vv, DB.ViewPlan)
                Dim m_viewRange As DB.PlanViewRange = vp.GetViewRange
                Dim offset As Double = m_viewRange.GetOffset(DB.PlanViewPlane.CutPlane)
                ' Treats MaxHeight as metres and converts it to Revit feet: 0.6 becomes 600 /
                ' 304.8 ≈ 1.97.
                Dim upRevit As Double = (MaxHeight * 1000) / 304.8

                ' The range changes only when the needed height exceeds the cut-plane offset; with
                ' MaxHeight 0 that needs a negative offset, and the floor-to-floor height is
                ' passed instead.
                If upRevit > offset Then
                    If MaxHeight <> 0 Then
                        RevitCPUClass.SetViewPlanAndDepthPlane(4, upRevit, upRevit, 0)
                    Else
                        RevitCPUClass.SetViewPlanAndDepthPlane(4, Elevations, 6.889763779527558, 0)
                    End If
                End If
            End If

        Catch ex As Exception
        End Try

        Return reLi

    End Function

    Private Function DreawExpansionJoint() As List(Of Autodesk.Revit.DB.Element)

        Dim reLi As New List(Of Autodesk.Revit.DB.Element)
        ' Beams are placed on the active view's floor level; with no level, nothing is placed.
        Dim curFloor As DB.Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If curFloor Is Nothing Then
            Return reLi
        End If
        Dim Ele As List(Of Autodesk.Revit.DB.Element) = FilteredClass(Of Autodesk.Revit.DB.Element).GetGirderTypes(keyNames)
        Dim Elevations As Double = curFloor.Elevation

        For Each cuhgir As ExpansionJointDataClass In recognitionDatas
            Dim typeName As String = cuhgir.typeName
            If String.IsNullOrEmpty(typeName) Then
                Continue For
            End If
            Dim FamilySymbol As DB.FamilySymbol = Nothing
            ' The first element whose Name equals the type name is used; entries with an empty
            ' name or no matching type are skipped.
            For Each ee As DB.Element In Ele
                If ee.Name <> typeName Then
                    Continue For
                End If
                FamilySymbol = ee
                Exit For
            Next

            If FamilySymbol Is Nothing Then
                Continue For
            End If
            If FamilySymbol.IsActive = False Then
                FamilySymbol.Activate()
            End If
            Dim typeColor As Color = cuhgir.color
            Dim slabShapeDatas As List(Of SlabShapeDataClass) = cuhgir.slabShapeDatas
            For Each daa As SlabShapeDataClass In slabShapeDatas
                Dim insEle As DB.Element = Nothing
                Try
                    Dim isZero As Boolean = False
                    Dim objCurLine As CadLib.GraphicsBlock = daa.obj
                    ' The CAD line or arc becomes a Revit curve at the floor elevation;
                    ' unconvertible entries are skipped silently, while a failed beam creation is
                    ' logged as NonLineErr with the CAD object.
                    Dim objRevitCurve As DB.Curve = RevitTransCadGraphy.GetCurveLineOrArc_Obj(objCurLine, Elevations)
                    If objRevitCurve Is Nothing Then
                        Continue For
                    End If
                    Dim insIdss As DB.ElementId = RevitLibIxreVik.CreateDetailElement.NewBeam(m_doc, FamilySymbol, objRevitCurve, curFloor)
                    If insIdss Is Nothing Then
                        Dim inpClash As New InspectClass
                        inpClash.ErrList.Add(IssueEnum.NonLineErr)
                        inpClash.NoUseObj = objCurLine
                        mReFailList.Add(inpClash)
                        Continue For
                    End If
                    insEle = m_doc.GetElement(insIdss)

                    ' Curve ends are mapped back to CAD points so they can be matched against the
                    ' keys of ptDataDic.
                    Dim stPoint As CadLib.PointDouble = RevitTransCadGraphy.XYZTransPoint(objRevitCurve.GetEndPoint(0))
                    Dim enPoint As CadLib.PointDouble = RevitTransCadGraphy.XYZTransPoint(objRevitCurve.GetEndPoint(1))

                    Dim ptCadrevitDic As Dictionary(Of CadLib.PointDouble, Double) = daa.ptDataDic
                    ' Offsets whose point matches the start or end go to that parameter; points
                    ' matching neither still count toward isZero and MaxHeight, e.g. offsets 0.3
                    ' then 0.5 raise MaxHeight from 0 to 0.5.
                    For Each kvm As KeyValuePair(Of CadLib.PointDouble, Double) In ptCadrevitDic

                        Dim dyk As Double = kvm.Value

                        If dyk = 0 Then
                            isZero = True
                        End If

                        If GraphicsMathLib.ComponentMath.IsSamePoint(kvm.Key, stPoint) Then
                            RevitLibIxreVik.RevitVersionClass.GetElemParameter(insEle, "起点标高偏移").SetValueString(kvm.Value.ToString())
                        ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(kvm.Key, enPoint) Then
                            RevitLibIxreVik.RevitVersionClass.GetElemParameter(insEle, "终点标高偏移").SetValueString(kvm.Value.ToString())
                        End If

                        If dyk < MaxHeight Then
                            Continue For
                        End If
                        MaxHeight = dyk
                    Next

                    ' A colour equal to a default Color counts as unset and leaves the element
                    ' uncoloured.
                    If Not typeColor.Equals(New Color()) Then
                        RevitCPUClass.SetElemColorNoneTransaction(insEle, New Autodesk.Revit.DB.Color(typeColor.R, typeColor.G, typeColor.B))
                        RevitCPUClass.SetThreeViewColorNonTransaction(insEle, New Autodesk.Revit.DB.Color(typeColor.R, typeColor.G, typeColor.B))
                    End If

                    ' A zero offset at any point keeps the beam but logs it as NonOnHostErr with
                    ' its element id.
                    If isZero Then
                        Dim inpClash As New InspectClass
                        inpClash.ErrList.Add(IssueEnum.NonOnHostErr)
                        inpClash.InsId = insIdss
                        mReFailList.Add(inpClash)
                    End If
                    RevitLibIxreVik.RevitVersionClass.UnjoinGeometry(m_doc, insEle, True)

                    reLi.Add(insEle)
                Catch ex As Exception
                    ' If an error happens after the beam exists, it is still returned, so the
                    ' caller receives every created element.
                    If insEle IsNot Nothing Then
                        reLi.Add(insEle)
                    End If
                    Continue For
                End Try
            Next

        Next

        Return reLi

    End Function

End Class
