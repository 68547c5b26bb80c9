' Runs a Revit external command that labels rebar in a plan view. It duplicates the active view
' and finds or creates an elevation view. It then isolates the user-picked hosts, their rebar and
' the elements around them, and groups each host's rebar by comparable parameter values. Bars are
' split into above/below bars, two-value hoops and one-value ties, and each group goes to
' DragLogoClass.DrawingRebarLogo. Execute drives the whole flow. JudgeBeam, DrawGuOrLa and
' DrawMianOrDi only format groups for that call. The spling counter is passed along and
' incremented after each drawing call.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports NPOI.Util.Collections
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection
Imports LockClass
Imports RevitGeometryLib.GeometryGraphy

''' <summary>
''' Manual transaction mode means Execute opens and commits its own transactions; nothing is wrapped
''' for it by the host.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class LogoRebarInfomationClass
    Implements IExternalCommand

    ''' <summary>
    ''' Returns Failed when the lock check fails and Cancelled when the document has no elevation
    ''' view type. It returns Succeeded in every other case, including when the pick is cancelled or
    ''' the final drawing transaction is rolled back after an exception.
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' The command stops before touching the document unless this check returns True.
        If WELSAVIOLockClass.GJCheckDog() = False Then Return Result.Failed

        Dim doc As Document = commandData.Application.ActiveUIDocument.Document


        Dim trans As New Transaction(doc, "eventhing")
        ' Elevation-family view types are gathered first because creating the elevation marker
        ' below needs one. With none, the command exits before any change is made.
        Dim ViewFamilyTypeList As List(Of Element) = New FilteredElementCollector(doc) _
         .OfClass(GetType(ViewFamilyType)) _
         .ToElements
        Dim eleList As New List(Of ViewFamilyType)
        For Each item As Element In ViewFamilyTypeList
            If TypeOf (item) Is ViewFamilyType Then
                If TryCast(item, ViewFamilyType).ViewFamily = ViewFamily.Elevation Then
                    eleList.Add(item)
                End If
            End If
        Next
        If eleList.Count = 0 Then Return Result.Cancelled
        '复制视图
        trans.Start()
        ' Each run works on a fresh copy of the active view, so the isolation and labels added
        ' later land on the copy rather than on the user's view.
        Dim newView As View = doc.GetElement(doc.ActiveView.Duplicate(ViewDuplicateOption.Duplicate))
        trans.Commit()
        ' The copy is made active after the transaction is committed, outside any open
        ' transaction. Every later doc.ActiveView call, including rebar collection, isolation and
        ' label placement, refers to this copy.
        commandData.Application.ActiveUIDocument.ActiveView = newView

        Dim sectionView As ViewSection = Nothing

        Dim mark As ElevationMarker = Nothing

        Try



            ' An elevation view named "钢筋立面视图" left from an earlier run is reused, so repeated
            ' runs do not pile up markers.
            Dim viewsectionlist As List(Of Element) = New FilteredElementCollector(doc) _
        .OfClass(GetType(ViewSection)) _
        .ToElements
            For Each id As Element In viewsectionlist
                If id.Name = "钢筋立面视图" Then
                    sectionView = id
                    Exit For
                End If
            Next


            If sectionView Is Nothing Then
                trans.Start()

                ' The marker is placed at a fixed point with scale 100. Its type is the first
                ' elevation type found, and it is hosted in the duplicated view because
                ' CreateElevation takes that view as its plan.
                mark = ElevationMarker.CreateElevationMarker(doc, eleList.First.Id, New XYZ(0, 10000, 0), 100)

                ' Index 3 is one of the marker's four elevation slots (0 to 3). The view is
                ' renamed at once so the lookup above finds it on the next run.
                sectionView = mark.CreateElevation(doc, doc.ActiveView.Id, 3)
                sectionView.Name = "钢筋立面视图"

                ' Parameters are matched by their displayed names, so these crop and far-clip
                ' switches are turned off only when the parameter names match these exact strings.
                For Each param As Parameter In sectionView.Parameters
                    If param.Definition.Name = "裁剪视图" OrElse param.Definition.Name = "裁剪区域可见" Then
                        param.Set(0)
                    End If
                    If param.Definition.Name = "远剪裁" Then
                        param.Set(0)
                    End If

                Next
                sectionView.AreAnalyticalModelCategoriesHidden = True
                trans.Commit()

            End If
        Catch ex As Exception
            ' Any failure while finding or creating the elevation rolls back only this step. The
            ' duplicated view stays committed.
            trans.RollBack()
        End Try
        ' Without an elevation view there is no view for the rebar geometry options below, so the
        ' command ends here and leaves the duplicated view active.
        If sectionView Is Nothing Then Return Result.Succeeded


        ' Rebar visible in the duplicated view is indexed by host id. The picked hosts later look
        ' up their bars here, and hosts with no entry are skipped when drawing.
        Dim CollectorList As List(Of ElementId) = New FilteredElementCollector(doc, doc.ActiveView.Id) _
        .OfClass(GetType(Rebar)) _
        .ToElementIds


        Dim rebarlist As New Dictionary(Of ElementId, List(Of ElementId))
        For Each id As ElementId In CollectorList
            Dim rebarEle As Rebar = doc.GetElement(id)
            If rebarlist.ContainsKey(rebarEle.GetHostId) = False Then
                rebarlist.Add(rebarEle.GetHostId, New List(Of ElementId))
            End If
            rebarlist(rebarEle.GetHostId).Add(id)
        Next

        Dim reflist As New List(Of Reference)
        ' A new transaction object is used for the rest of the command. It is committed here to
        ' clear any temporary hide/isolate state, then started again below for the drawing work.
        trans = New Transaction(doc, "eventhing")

        Try
            trans.Start()
            doc.ActiveView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryHideIsolate)
            trans.Commit()
        Catch ex As Exception
            trans.RollBack()
        End Try

        Try
            ' Cancelling the pick throws, and the command returns Succeeded with only the view
            ' copy and elevation changes kept.
            reflist = commandData.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, "请选择需要出图的构件")
        Catch ex As Exception
            Return Result.Succeeded
        End Try

        Try
            trans.Start()
            ' The set of parameter names is shared across all hosts and bars. It fixes the order
            ' in which values are joined into a signature, in first-seen order, so the same values
            ' always give the same key.
            Dim mList As New HashSet(Of String)
            Dim texttypelist = New FilteredElementCollector(doc) _
            .OfClass(GetType(TextNoteType)).ToList
            ' The first text note type in the document is edited in place, which affects every
            ' note using that type. If the document has none, the index throws and the outer Catch
            ' rolls back all drawing work.
            Dim texttype As TextNoteType = texttypelist(0)

            If texttype.Parameter(BuiltInParameter.TEXT_USE_LEADER_ELBOW) Is Nothing = False Then
                texttype.Parameter(BuiltInParameter.TEXT_USE_LEADER_ELBOW).Set(1)
            End If
            If texttype.Parameter(BuiltInParameter.TEXT_SIZE) Is Nothing = False Then
                texttype.Parameter(BuiltInParameter.TEXT_SIZE).Set(0.001)
            End If
            If texttype.Parameter(BuiltInParameter.LEADER_OFFSET_SHEET) Is Nothing = False Then
                texttype.Parameter(BuiltInParameter.LEADER_OFFSET_SHEET).Set(0)
            End If


            ' A dimension type named "箍筋标注" is reused if present. Otherwise one is duplicated from
            ' the named arc-length type, or failing that from the first dimension type, and then
            ' tuned. The tuning happens only on creation.
            Dim dimensiontypes = New FilteredElementCollector(doc) _
            .OfClass(GetType(Autodesk.Revit.DB.DimensionType)).ToElements
            Dim dimType As DimensionType = Nothing

            For Each item In dimensiontypes
                If item.Name = "箍筋标注" Then
                    dimType = item
                    Exit For
                End If
            Next

            If dimType Is Nothing Then

                If dimensiontypes.Count > 0 Then
                    For Each item In dimensiontypes
                        If item.Name = " 弧长 -2.5mm Arial - 引线 - 共线文字" Then

                            dimType = CType(item, DimensionType).Duplicate("箍筋标注")
                            Exit For
                        End If
                    Next
                    If dimType Is Nothing Then
                        dimType = CType(dimensiontypes(0), DimensionType).Duplicate("箍筋标注")

                    End If

                    ' These lengths are written in Revit internal units to the parameters whose
                    ' displayed names match. Parameters with other names keep the values copied
                    ' from the source type.
                    For Each param As Parameter In dimType.Parameters
                        If param.Definition.Name = "尺寸标注线延长" Then
                            param.Set(0.004921259842519685)
                        End If
                        If param.Definition.Name = "尺寸界线长度" OrElse param.Definition.Name = "尺寸界线延伸" OrElse param.Definition.Name = "文字大小" Then
                            param.Set(0.0006561679790026247)
                        End If
                        If param.Definition.Name = "文字偏移" Then
                            param.Set(0.000984251968503937)
                        End If

                        ' The tick-mark type is copied to "箍筋标注记号" before its size is changed, so
                        ' the original tick type and every dimension type using it stay unchanged.
                        If param.Definition.Name = "记号" Then
                            Dim idd = param.AsElementId
                            Dim e1 As ElementType = doc.GetElement(idd)
                            Dim d1 As ElementType = e1.Duplicate("箍筋标注记号")
                            For Each pp1 As Parameter In d1.Parameters
                                If pp1.Definition.Name = "记号尺寸" Then
                                    pp1.Set(0.0006561679790026247)
                                    Exit For
                                End If
                            Next
                            param.Set(d1.Id)

                        End If
                    Next

                End If
            End If

            ' For each picked element, the isolation set takes the element, its indexed rebar, and
            ' every document element whose bounding box meets the element's view box padded by
            ' 0.03 in X and Y. Z is not padded.
            Dim IsolateList As New List(Of ElementId)
            For Each item In reflist
                Dim elebox = doc.GetElement(item.ElementId).get_BoundingBox(doc.ActiveView)
                elebox.Max += New XYZ(0.03, 0.03, 0)
                elebox.Min -= New XYZ(0.03, 0.03, 0)

                ' The box filter runs on the whole document, not on the view, so elements from
                ' other levels that share the padded outline are kept too.
                Dim idlist = GetElementIdByBox(doc, elebox)

                IsolateList.Add(item.ElementId)
                IsolateList.AddRange(idlist)
                If rebarlist.ContainsKey(item.ElementId) = False Then Continue For
                IsolateList.AddRange(rebarlist(item.ElementId))

            Next

            doc.ActiveView.IsolateElementsTemporary(IsolateList)


            ' The temporary isolation is turned into permanent hiding in the duplicated view, so
            ' everything outside IsolateList stays hidden after the command ends.
            doc.ActiveView.ConvertTemporaryHideIsolateToPermanent()

            ' Geometry with references is read as seen in the elevation view. JudgeBeam uses it to
            ' test rebar curves against the host's top and bottom faces.
            Dim option2 As New Options With {
             .ComputeReferences = True,
             .IncludeNonVisibleObjects = False,
             .View = sectionView
             }

            For Each reff As Reference In reflist

                ' Picked elements without rebar in the duplicated view are skipped, and spling
                ' does not advance for them.
                If rebarlist.ContainsKey(reff.ElementId) = False Then Continue For


                Dim spling As Integer = 0

                Dim hostid As ElementId = reff.ElementId

                Dim hostList As New Dictionary(Of String, List(Of ElementId))
                Dim hostelelistTemp As New List(Of ElementId)


                Dim hostele = doc.GetElement(hostid)
                Dim box = hostele.get_BoundingBox(doc.ActiveView)
                Dim difBoxz = (box.Max.Z + box.Min.Z) / 2


                Dim firstCollector As New FilteredElementCollector(doc)

                ' Non-hoop bars are bucketed by top Z rounded to 3 decimals and then by type id.
                ' Hoops, judged by PublicClass.GetIsHoop, are set aside for the second pass.
                Dim heiList As New Dictionary(Of Double, List(Of ElementId))
                For Each id As ElementId In rebarlist(reff.ElementId)

                    Dim isHoop As Boolean = False

                    Dim rebarEle = doc.GetElement(id)
                    isHoop = PublicClass.GetIsHoop(rebarEle)
                    If isHoop = True Then
                        hostelelistTemp.Add(id)
                        Continue For
                    End If

                    Dim rebarbox = rebarEle.get_BoundingBox(doc.ActiveView)

                    Dim f = Math.Round(rebarbox.Max.Z, 3, MidpointRounding.AwayFromZero)
                    If heiList.ContainsKey(f) = False Then
                        heiList.Add(f, New List(Of ElementId))
                    End If
                    heiList(f).Add(id)

                Next
                ' Only non-built-in parameters, whose BuiltInParameter is INVALID, feed the
                ' signature. Each value is rounded to 3 decimals and joined in mList order. For
                ' example, values 1.23456 and 0.5 give the key "1.235,0.5,".
                For Each item As Double In heiList.Keys
                    Dim idtypeList As New Dictionary(Of String, List(Of ElementId))
                    Dim list2 = heiList(item)
                    For Each id As ElementId In list2
                        Dim rebarEle = doc.GetElement(id)
                        Dim idtype = rebarEle.GetTypeId.ToString
                        If idtypeList.ContainsKey(idtype) = False Then idtypeList.Add(idtype, New List(Of ElementId))
                        idtypeList(idtype).Add(id)
                    Next
                    For Each idstr As String In idtypeList.Keys
                        Dim list3 = idtypeList(idstr)
                        For Each id As ElementId In list3
                            Dim rebarEle = doc.GetElement(id)
                            Dim paraDic As New Dictionary(Of String, String)
                            ' paraDic.Add throws if one bar has two such parameters with the same
                            ' name. That exception reaches the outer Catch and rolls back all
                            ' drawing work.
                            For Each para As Parameter In rebarEle.Parameters

                                If TypeOf (para.Definition) Is InternalDefinition Then

                                    If TryCast(para.Definition, InternalDefinition).BuiltInParameter.ToString.ToUpper = "INVALID".ToUpper Then
                                        If mList.Contains(para.Definition.Name) = False Then mList.Add(para.Definition.Name)
                                        paraDic.Add(para.Definition.Name, Math.Round(para.AsDouble, 3, MidpointRounding.AwayFromZero))
                                    End If
                                End If
                            Next

                            Dim sumString As String = ""
                            For Each item2 As String In mList
                                If paraDic.ContainsKey(item2) = True Then
                                    sumString += paraDic(item2) & ","

                                End If
                            Next
                            ' hostList is keyed only by the signature, so bars of different
                            ' heights or types that share a signature end up in one group. The
                            ' height and type buckets only set the order in which bars are added.
                            If hostList.ContainsKey(sumString.ToString) = False Then hostList.Add(sumString.ToString, New List(Of ElementId))
                            hostList(sumString.ToString).Add(id)

                        Next
                    Next
                Next


                Dim getInfo1 As New RebarInfoClass
                ' JudgeBeam gets spling ByRef, so the counter comes back raised by two for each
                ' signature group before the hoop pass continues.
                JudgeBeam(hostList, option2, hostele, doc, hostid, texttype, getInfo1, spling, dimType)

                ' The hoop and tie drawing reads geometry from the duplicated plan view, unlike
                ' the top/bottom bars, which use the elevation view.
                Dim option3 As New Options With {
                .ComputeReferences = True,
                .View = doc.ActiveView}

                hostList = New Dictionary(Of String, List(Of ElementId))
                heiList = New Dictionary(Of Double, List(Of ElementId))
                Dim heiListKeyList As New List(Of Double)


                ' A hoop's signature is its non-zero, non-built-in parameter values in enumeration
                ' order, each rounded to 3 decimals. Zero values are left out, so fewer non-zero
                ' values give a shorter key.
                For Each item As ElementId In hostelelistTemp
                    Dim sum As List(Of Double) = New List(Of Double)
                    Dim rebarEle = doc.GetElement(item)
                    For Each para As Parameter In rebarEle.Parameters

                        If TypeOf (para.Definition) Is InternalDefinition Then

                            If TryCast(para.Definition, InternalDefinition).BuiltInParameter.ToString.ToUpper = "INVALID".ToUpper Then
                                Dim fll As String = para.Definition.Name & para.AsValueString
                                If para.AsDouble = 0 Then
                                    Continue For
                                End If
                                sum.Add(Math.Round(para.AsDouble, 3, MidpointRounding.AwayFromZero))

                            End If
                        End If
                    Next
                    Dim sumString As String = ""
                    For Each item2 As Double In sum
                        sumString += item2.ToString & ","
                    Next
                    If hostList.ContainsKey(sumString.ToString) = False Then hostList.Add(sumString.ToString, New List(Of ElementId))
                    hostList(sumString.ToString).Add(item)

                    sum.Clear()

                Next


                Dim heiGJList As Dictionary(Of String, List(Of ElementId)) = New Dictionary(Of String, List(Of ElementId))
                Dim heiLJList As Dictionary(Of String, List(Of ElementId)) = New Dictionary(Of String, List(Of ElementId))


                For Each item As String In hostList.Keys

                    Dim idList As List(Of ElementId) = hostList.Item(item)

                    ' The key length divided by 6 is converted to Integer with banker's rounding.
                    ' For example, "1.2,3.45," has 9 characters, 1.5 rounds to 2, and the group
                    ' goes to GJ. "0.25," has 5 characters, 0.83 rounds to 1, and the group goes
                    ' to lJ.
                    Dim totalPoint As Integer = item.Count / 6

                    ' Groups whose estimate is neither 1 nor 2 are not drawn. All GJ hoops end up
                    ' in the single "GJ" entry, so they are drawn in one call.
                    For Each id As ElementId In idList
                        If totalPoint = 2 Then
                            If heiGJList.ContainsKey("GJ") = False Then heiGJList.Add("GJ", New List(Of ElementId))
                            heiGJList("GJ").Add(id)
                        ElseIf totalPoint = 1 Then
                            If heiLJList.ContainsKey("lJ") = False Then heiLJList.Add("lJ", New List(Of ElementId))
                            heiLJList("lJ").Add(id)
                        End If
                    Next
                Next


                Dim line_Color = New Color(0, 255, 0)

                ' Hoops are drawn first with isGu True. spling is passed by value here, so Execute
                ' advances it itself afterward.
                DrawGuOrLa(doc, hostid, heiGJList, option3, texttype, spling, dimType, True)

                spling += 1


                Dim heiLaList As Dictionary(Of String, List(Of ElementId)) = New Dictionary(Of String, List(Of ElementId))

                ' Ties are re-bucketed by top Z rounded to 3 decimals. The Double is turned into a
                ' string key, and each height gets its own DrawingRebarLogo call.
                For Each key As String In heiLJList.Keys


                    Dim list2 As List(Of ElementId) = heiLJList(key)
                    For Each item As ElementId In list2
                        Dim rebarEle As Element = doc.GetElement(item)

                        Dim barBox = rebarEle.get_BoundingBox(doc.ActiveView)
                        Dim f = Math.Round(barBox.Max.Z, 3, MidpointRounding.AwayFromZero)

                        If heiLaList.ContainsKey(f) = False Then heiLaList.Add(f, New List(Of ElementId))
                        heiLaList(f).Add(item)
                    Next

                Next

                DrawGuOrLa(doc, hostid, heiLaList, option3, texttype, spling, dimType, False)

                spling += 1

            Next
            ' One commit covers the type edits, isolation and labels for every picked host. An
            ' exception anywhere in this block rolls all of it back together.
            trans.Commit()
        Catch ex As Exception
            trans.RollBack()
        End Try


        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' Makes one DrawingRebarLogo call per dictionary entry and passes every id in that entry.
    ''' typeIndex is 0 for hoops and 1 for ties, and isUp is always False.
    ''' </summary>
    Private Sub DrawGuOrLa(doc As Document, hostId As ElementId, gjList As Dictionary(Of String, List(Of ElementId)), options As Options, textType As TextNoteType, spling As Integer, dimensionTypeEle As DimensionType, ByVal isGu As Boolean)


        For Each item As KeyValuePair(Of String, List(Of ElementId)) In gjList

            Dim getInfo1 As New RebarInfoClass
            Dim numTemp As Integer = item.Value.Count
            Dim idString As String = ""
            getInfo1.gs = numTemp
            getInfo1.isUp = False
            If isGu = True Then
                getInfo1.typeIndex = 0
            Else
                getInfo1.typeIndex = 1
            End If

            ' RebarIdValue holds "id," only when the group has exactly one bar. For larger groups
            ' it stays empty.
            If item.Value.Count = 1 Then idString += item.Value(0).ToString() + ","
            getInfo1.RebarIdValue = idString

            DragLogoClass.DrawingRebarLogo(doc, hostId, item.Value, options, textType, True, spling, getInfo1, dimensionTypeEle)

        Next


    End Sub

    ''' <summary>
    ''' Draws one top or bottom label for a whole list. Only the first bar is passed for placement,
    ''' while gs carries the list size and RebarIdValue every id joined with commas. An empty list
    ''' draws nothing.
    ''' </summary>
    Private Sub DrawMianOrDi(doc As Document, hostId As ElementId, options As Options, textType As TextNoteType, v As Boolean, spling As Integer, MianOrDI As List(Of ElementId), dimensionTypeEle As DimensionType)

        Dim getInfo1 As New RebarInfoClass

        If MianOrDI.Count = 0 Then Exit Sub
        Dim numTemp As Integer = MianOrDI.Count
        Dim idString As String = ""

        Dim rebarIndex As ElementId = MianOrDI(0)

        Dim rebarIds As List(Of ElementId) = New List(Of ElementId)(New ElementId() {rebarIndex})

        For i As Integer = 0 To MianOrDI.Count - 1
            idString += MianOrDI(i).ToString() + ","

        Next
        getInfo1.gs = numTemp
        If v = True Then
            getInfo1.isUp = True
        Else
            getInfo1.isUp = False
        End If


        getInfo1.RebarIdValue = idString

        DragLogoClass.DrawingRebarLogo(doc, hostId, rebarIds, options, textType, False, spling, getInfo1, dimensionTypeEle)
    End Sub

    ''' <summary>
    ''' Returns the ids of every element whose bounding box intersects the outline from Box.Min to
    ''' Box.Max.
    ''' </summary>
    Private Function GetElementIdByBox(doc As Document, Box As BoundingBoxXYZ) As ICollection(Of ElementId)
        Dim paraFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(New Outline(Box.Min, Box.Max))
        Dim collector2 As FilteredElementCollector = New FilteredElementCollector(doc)
        collector2 = collector2.WherePasses(paraFilter)
        Dim collector3 = collector2.ToElementIds
        Return collector3

    End Function


    ''' <summary>
    ''' For each signature group, sorts bars into below and above lists by their geometry curves
    ''' that follow the host's location curve. Each group then gets two drawing calls, bottom first,
    ''' and spling rises by one after each call, even when a list is empty. The getInfo1 parameter
    ''' is not read.
    ''' </summary>
    Private Sub JudgeBeam(ByVal hostList As Dictionary(Of String, List(Of ElementId)), ByVal op As Options, hostele As Element, doc As Document, hostId As ElementId, textType As TextNoteType, getInfo1 As RebarInfoClass,
                          ByRef spling As Integer, dimensionTypeEle As DimensionType)

        For Each item As String In hostList.Keys


            Dim beamBelowList As List(Of ElementId) = New List(Of ElementId)
            Dim beamAboveList As List(Of ElementId) = New List(Of ElementId)


            ' The host must have a LocationCurve. Any other location makes the CType throw, and
            ' the caller's Catch rolls back.
            Dim beamLocationLine As Curve = CType(hostele.Location, LocationCurve).Curve

            Dim resultlist As List(Of ElementId) = hostList(item)
            For Each barid As ElementId In resultlist
                Dim rebarEle As Element = doc.GetElement(barid)

                Dim resultstirrup As List(Of Curve) = New List(Of Curve)
                Dim geo = rebarEle.get_Geometry(op)

                ' Only bound curves of the same kind as the host's location curve are kept: lines
                ' for a straight host, arcs for an arc host.
                For Each item2 In geo
                    If TypeOf item2 Is Line AndAlso TypeOf (beamLocationLine) Is Line Then
                        If CType(item2, Line).IsBound = False Then Continue For
                        resultstirrup.Add(item2)

                    ElseIf TypeOf item2 Is Arc AndAlso TypeOf (beamLocationLine) Is Arc Then
                        If CType(item2, Arc).IsBound = False Then Continue For
                        resultstirrup.Add(item2)

                    End If

                Next

                If TypeOf (beamLocationLine) Is Line Then

                    Dim beamLineDirection = CType(beamLocationLine, Line).Direction.Normalize
                    ' Curves are matched by comparing only the angle each makes with the Y axis,
                    ' within 0.001 radians. Z and the sign of the direction do not enter the test.
                    Dim angleBeamline = CType(beamLocationLine, Line).Direction.Normalize.AngleTo(XYZ.BasisY)

                    For Each item2 As Line In resultstirrup
                        Dim lineDirectionNorame = item2.Direction.Normalize
                        Dim angle = lineDirectionNorame.AngleTo(XYZ.BasisY)

                        If Math.Abs(angle - angleBeamline) < 0.001 Then

                            Dim midPoint = item2.Evaluate(0.5, True)

                            ' Faces are fetched again for each matching curve. Only the first top
                            ' face and the first bottom face returned are used.
                            Dim faceLD = GetBottomFaceFromInstance(doc, doc.Application, hostele)
                            Dim faceTD = GetTopFaceFromInstance(doc, doc.Application, hostele)

                            Dim result = faceTD(0).Project(midPoint)
                            Dim result2 = faceLD(0).Project(midPoint)
                            ' A midpoint that does not project onto both faces is skipped. A bar
                            ' with no projecting curve lands in neither list.
                            If result Is Nothing Or result2 Is Nothing Then Continue For
                            Dim l1 As Double = Line.CreateBound(faceTD(0).Project(midPoint).XYZPoint, midPoint).Length
                            Dim l2 As Double = Line.CreateBound(faceLD(0).Project(midPoint).XYZPoint, midPoint).Length


                            ' The bar counts as below when its curve midpoint is closer to the
                            ' bottom face. Ties go above. The lists are per bar, so one bar can
                            ' appear in both if its curves disagree.
                            If l2 < l1 Then
                                If beamBelowList.Contains(barid) = False Then
                                    beamBelowList.Add(barid)
                                End If
                            Else
                                If beamAboveList.Contains(barid) = False Then
                                    beamAboveList.Add(barid)
                                End If
                            End If
                        End If
                    Next

                ElseIf TypeOf (beamLocationLine) Is Arc Then
                    Dim arcCenter = CType(beamLocationLine, Arc).Center

                    For Each arct As Arc In resultstirrup


                        Dim center2 = arct.Center

                        Dim disTracnce As Double = Math.Abs(arcCenter.DistanceTo(center2))

                        ' An arc counts as concentric with the host arc when its center lies
                        ' within 0.2 of the host's center on each axis separately.
                        If Math.Abs(arcCenter.X - center2.X) < 0.2 And Math.Abs(arcCenter.Y - center2.Y) < 0.2 And Math.Abs(arcCenter.Z - center2.Z) < 0.2 Then


                            Dim midPoint = arct.Evaluate(0.5, True)


                            Dim faceLD = GetBottomFaceFromInstance(doc, doc.Application, hostele)
                            Dim faceTD = GetTopFaceFromInstance(doc, doc.Application, hostele)

                            Dim result = faceTD(0).Project(midPoint)
                            Dim result2 = faceLD(0).Project(midPoint)
                            If result Is Nothing Or result2 Is Nothing Then Continue For
                            Dim l1 As Double = Line.CreateBound(faceTD(0).Project(midPoint).XYZPoint, midPoint).Length
                            Dim l2 As Double = Line.CreateBound(faceLD(0).Project(midPoint).XYZPoint, midPoint).Length


                            If l2 < l1 Then
                                If beamBelowList.Contains(barid) = False Then
                                    beamBelowList.Add(barid)
                                End If
                            Else
                                If beamAboveList.Contains(barid) = False Then
                                    beamAboveList.Add(barid)
                                End If
                            End If

                        End If
                    Next
                End If


            Next

            ' The below list is drawn with isUp False, then the above list with isUp True. spling
            ' is bumped between the calls so each call gets its own value.
            DrawMianOrDi(doc, hostId, op, textType, False, spling, beamBelowList, dimensionTypeEle)
            spling += 1
            DrawMianOrDi(doc, hostId, op, textType, True, spling, beamAboveList, dimensionTypeEle)
            spling += 1
        Next


    End Sub


End Class
