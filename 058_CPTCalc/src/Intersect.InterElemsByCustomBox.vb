' Finds which prebuilt axis-aligned boxes (CustomBox) each candidate Revit element's bounding box
' overlaps, and intersects solids against a host solid. GetAllInterElems and GetStageAllInterElems
' follow the same steps for each element. They read its bounding box from the given 3D view or its
' owner view, and may grow it through ConstructMaxMinBox or other helpers. They then pad or
' replace the box by element category and test it against every CustomBox. Results go into a
' Collection keyed by element id, whose values are Collections of overlapped elements keyed by box
' ID. GetSolidIntersectSolid and GetIntersectSolid run solid Boolean intersections and log
' failures against s_curCalcElem.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports System.Math
Imports CPTCalc.MiscellaneousEropsa

Partial Public Class Intersect
    '获取所有碰撞构件
    Public Shared Sub GetAllInterElems(ByVal boxList As List(Of CustomBox),
                                       ByVal v As View3D, ByVal doc As Document,
                                        ByVal elems As List(Of Element),
                                        ByRef colInterElems As Microsoft.VisualBasic.Collection,
                                       Optional IsLineDecorate As Boolean = False,
                                       Optional IsAreaDecorate As Boolean = False,
                                       Optional IsBasics As Boolean = False,
                                       Optional IsTP As Boolean = False)

        ' The ByRef output is replaced with an empty Collection before any check, so callers get a
        ' non-null result even when an input list is null or empty. Each entry is keyed by the
        ' element's integer id and holds a Collection of elements fetched from doc, keyed by
        ' CustomBox.ID. An element that overlaps no box gets no entry.
        colInterElems = New Microsoft.VisualBasic.Collection

        If (boxList Is Nothing) OrElse (boxList.Count = 0) OrElse
            (elems Is Nothing) OrElse
            (elems.Count = 0) Then
            Exit Sub
        End If

        ' One Judgement instance serves every category test in the loop.
        Dim ju As Judgement = New Judgement

        For Each curElem As Element In elems
            Dim curBox As BoundingBoxXYZ = Nothing
            If curElem IsNot Nothing AndAlso curElem.IsValidObject Then
                curBox = Nothing

                If v IsNot Nothing Then
                    ' Revit's BoundingBox returns Nothing when no box is available for the given
                    ' view, and such elements are skipped at the check below.
                    curBox = curElem.BoundingBox(v)
                Else
                    curBox = curElem.BoundingBox(doc.GetElement(curElem.OwnerViewId))
                End If


                If curBox IsNot Nothing Then
                    Dim compoClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(curElem, doc, MiscellaneousEropsa.GetString("strComponent"))
                    ' An empty component class name drops the element, unless it is a
                    ' StairsLanding. A StairsLanding is given the stairs-landing class name so it
                    ' can still pass the class filter.
                    If compoClassName = "" Then
                        If TypeOf curElem IsNot Architecture.StairsLanding Then
                            Continue For
                        Else
                            compoClassName = MiscellaneousEropsa.GetString("strStairsLanding")
                        End If
                    End If
                    ' The class-name filter applies only when the list has entries; a null or
                    ' empty PubModule.colClassnameInDB lets every class through.
                    If PubModule.colClassnameInDB Is Nothing OrElse
                                PubModule.colClassnameInDB.Count <= 0 OrElse
                                PubModule.colClassnameInDB.Contains(compoClassName) Then

                        Dim minx As Double
                        Dim maxx As Double

                        Dim miny As Double
                        Dim maxy As Double

                        Dim minz As Double
                        Dim maxz As Double

                        ' Foundations have curBox widened in place (ByRef) to include their
                        ' related sub-elements, so every later branch that reads curBox sees the
                        ' enlarged box.
                        If ju.IsFoundation(doc, curElem) Then
                            ConstructMaxMinBox(doc, curElem, v, curBox)
                        End If

                        ' XJB elements likewise have curBox replaced in place by GetBoardMaxBox
                        ' before any padding is computed.
                        If ju.IsXJB(doc, curElem) Then
                            GetBoardMaxBox(doc, curElem, v, curBox)
                        End If

                        ' Default padding pushes each face out by 0.0328 ft (10 mm in Revit's
                        ' internal feet) and rounds to 5 decimals. For example, Min.X = 1.0 gives
                        ' minx = 0.96719.
                        minx = Round(curBox.Min.X - 0.03280839895013123, 5)
                        maxx = Round(curBox.Max.X + 0.03280839895013123, 5)

                        miny = Round(curBox.Min.Y - 0.03280839895013123, 5)
                        maxy = Round(curBox.Max.Y + 0.03280839895013123, 5)

                        minz = Round(curBox.Min.Z - 0.03280839895013123, 5)
                        maxz = Round(curBox.Max.Z + 0.03280839895013123, 5)

                        ' For HJD filled regions the padded box is replaced, without padding, by
                        ' the box of the generated solid. That box's Min/Max are relative to its
                        ' Transform, so the transform origin is added to move them into model
                        ' coordinates; only translation is applied.
                        If ju.IsHJD(doc, curElem) AndAlso TypeOf curElem Is FilledRegion Then
                            Dim tempSolid As Solid = BaseGraphy.GetHJDSolid(curElem)
                            If tempSolid IsNot Nothing Then
                                Dim xbox As BoundingBoxXYZ = tempSolid.GetBoundingBox()
                                Dim startpt As XYZ = xbox.Transform.Origin
                                minx = Round(xbox.Min.X + startpt.X, 5)
                                maxx = Round(xbox.Max.X + startpt.X, 5)

                                miny = Round(xbox.Min.Y + startpt.Y, 5)
                                maxy = Round(xbox.Max.Y + startpt.Y, 5)

                                minz = Round(xbox.Min.Z + startpt.Z, 5)
                                maxz = Round(xbox.Max.Z + startpt.Z, 5)
                            End If
                        End If

                        ' JKKW elements use the box of their extracted solid, with the same origin
                        ' offset. If there is no solid, they fall back to the view or owner-view
                        ' bounding box.
                        If ju.IsJKKW(doc, curElem) Then
                            Dim tempSolid As Solid = CalcGeometry3D.ExtraSolid(curElem)
                            Dim xbox As BoundingBoxXYZ

                            If tempSolid IsNot Nothing Then
                                xbox = tempSolid.GetBoundingBox
                            ElseIf v IsNot Nothing Then
                                xbox = curElem.BoundingBox(v)
                            Else
                                xbox = curElem.BoundingBox(doc.GetElement(curElem.OwnerViewId))
                            End If


                            Dim startpt As XYZ = xbox.Transform.Origin
                            If xbox IsNot Nothing Then
                                minx = Round(xbox.Min.X + startpt.X, 5)
                                maxx = Round(xbox.Max.X + startpt.X, 5)

                                miny = Round(xbox.Min.Y + startpt.Y, 5)
                                maxy = Round(xbox.Max.Y + startpt.Y, 5)

                                minz = Round(xbox.Min.Z + startpt.Z, 5)
                                maxz = Round(xbox.Max.Z + startpt.Z, 5)
                            End If
                        End If

                        ' The category branches below run in sequence, and each one overwrites all
                        ' six bounds from curBox. When several match, the last one wins, and any
                        ' HJD or JKKW solid box set above is discarded. Girders are padded 0.656
                        ' ft (200 mm) horizontally but keep the 10 mm vertical pad.
                        If ju.IsGirder(doc, curElem) Then
                            minx = Round(curBox.Min.X - 0.6561679790026247, 5)
                            maxx = Round(curBox.Max.X + 0.6561679790026247, 5)

                            miny = Round(curBox.Min.Y - 0.6561679790026247, 5)
                            maxy = Round(curBox.Max.Y + 0.6561679790026247, 5)

                            minz = Round(curBox.Min.Z - 0.03280839895013123, 5)
                            maxz = Round(curBox.Max.Z + 0.03280839895013123, 5)
                        End If

                        ' GZZMYC elements get the same 200 mm horizontal and 10 mm vertical
                        ' margins as girders.
                        If ju.IsGZZMYC(doc, PubModule.m_app, curElem) Then
                            minx = Round(curBox.Min.X - 0.6561679790026247, 5)
                            maxx = Round(curBox.Max.X + 0.6561679790026247, 5)

                            miny = Round(curBox.Min.Y - 0.6561679790026247, 5)
                            maxy = Round(curBox.Max.Y + 0.6561679790026247, 5)

                            minz = Round(curBox.Min.Z - 0.03280839895013123, 5)
                            maxz = Round(curBox.Max.Z + 0.03280839895013123, 5)
                        End If

                        ' Stairs get 1.64 ft (500 mm) horizontally and 10 mm vertically; for
                        ' example, Max.X = 10.0 gives maxx = 11.64042.
                        If ju.IsStair(doc, curElem) Then
                            minx = Round(curBox.Min.X - 1.6404199475065617, 5)
                            maxx = Round(curBox.Max.X + 1.6404199475065617, 5)

                            miny = Round(curBox.Min.Y - 1.6404199475065617, 5)
                            maxy = Round(curBox.Max.Y + 1.6404199475065617, 5)

                            minz = Round(curBox.Min.Z - 0.03280839895013123, 5)
                            maxz = Round(curBox.Max.Z + 0.03280839895013123, 5)
                        End If

                        ' The line-decoration flag comes from the caller and applies to every
                        ' element in this call. When set, it overrides all category margins above
                        ' with the stair-sized margins.
                        If IsLineDecorate Then
                            minx = Round(curBox.Min.X - 1.6404199475065617, 5)
                            maxx = Round(curBox.Max.X + 1.6404199475065617, 5)

                            miny = Round(curBox.Min.Y - 1.6404199475065617, 5)
                            maxy = Round(curBox.Max.Y + 1.6404199475065617, 5)

                            minz = Round(curBox.Min.Z - 0.03280839895013123, 5)
                            maxz = Round(curBox.Max.Z + 0.03280839895013123, 5)
                        End If

                        ' With the area-decoration flag, LDM elements have curBox replaced by
                        ' GetLMCMaxBox, which also receives boxList, and that box is used
                        ' unpadded. Other elements get 0.328 ft (100 mm) horizontally, 0.197 ft
                        ' (60 mm) below and 1.97 ft (600 mm) above, so the box reaches further
                        ' upward than downward.
                        If IsAreaDecorate Then
                            Dim ldm As Boolean = ju.IsLDM(doc, curElem)
                            If ldm Then
                                GetLMCMaxBox(doc, curElem, v, boxList, curBox)

                                minx = Round(curBox.Min.X, 5)
                                maxx = Round(curBox.Max.X, 5)

                                miny = Round(curBox.Min.Y, 5)
                                maxy = Round(curBox.Max.Y, 5)

                                minz = Round(curBox.Min.Z, 5)
                                maxz = Round(curBox.Max.Z, 5)
                            Else
                                minx = Round(curBox.Min.X - 0.32808398950131235, 5)
                                maxx = Round(curBox.Max.X + 0.32808398950131235, 5)

                                miny = Round(curBox.Min.Y - 0.32808398950131235, 5)
                                maxy = Round(curBox.Max.Y + 0.32808398950131235, 5)

                                minz = Round(curBox.Min.Z - 0.19685039370078738, 5)
                                maxz = Round(curBox.Max.Z + 1.9685039370078738, 5)
                            End If
                        End If
                        ' The TP flag is checked last, so it overrides every margin above. It sets
                        ' 5 mm horizontally, 600 mm below and 60 mm above, the vertical mirror of
                        ' the area-decoration margins.
                        If IsTP Then
                            minx = Round(curBox.Min.X - 0.016404199475065617, 5)
                            maxx = Round(curBox.Max.X + 0.016404199475065617, 5)

                            miny = Round(curBox.Min.Y - 0.016404199475065617, 5)
                            maxy = Round(curBox.Max.Y + 0.016404199475065617, 5)

                            minz = Round(curBox.Min.Z - 1.9685039370078738, 5)
                            maxz = Round(curBox.Max.Z + 0.19685039370078738, 5)
                        End If
                        ' Boxes overlap unless they are separated on some axis. The comparisons
                        ' are strict, so boxes that only touch (box.minx = maxx) still count as
                        ' overlapping.
                        Dim crossElems = From box As CustomBox In boxList
                                         Where
                Not ((box.minx > maxx) OrElse (box.maxx < minx) OrElse
                (box.miny > maxy) OrElse (box.maxy < miny) OrElse
                (box.minz > maxz) OrElse (box.maxz < minz))


                        ' crossElems is a deferred LINQ query: Count evaluates the filter here,
                        ' and the For Each below evaluates it again.
                        If crossElems Is Nothing OrElse crossElems.Count = 0 Then
                            Continue For
                        End If

                        ' Collection keys are strings, so box.ID is converted to its decimal text.
                        ' Several CustomBoxes sharing one ID produce a single entry.
                        Dim colHostElem As New Microsoft.VisualBasic.Collection

                        For Each box As CustomBox In crossElems
                            If Not colHostElem.Contains(box.ID) Then
                                colHostElem.Add(doc.GetElement(New ElementId(box.ID)), box.ID)
                            End If
                        Next
                        ' If elems lists the same element twice, only the first result is kept.
                        If Not colInterElems.Contains(curElem.Id.IntegerValue) Then
                            colInterElems.Add(colHostElem, curElem.Id.IntegerValue)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    '获取所有碰撞构件
    Public Shared Sub GetStageAllInterElems(ByVal boxList As List(Of CustomBox),
                                       ByVal v As View3D, ByVal doc As Document,
                                        ByVal elems As List(Of Element),
                                        ByRef colInterElems As Microsoft.VisualBasic.Collection)

        ' This follows GetAllInterElems, but it decides line decoration, area decoration and TP
        ' per element through Judgement instead of caller flags. It also has no LDM special case,
        ' no class-name filter and no IsValidObject check.
        colInterElems = New Microsoft.VisualBasic.Collection

        If (boxList Is Nothing) OrElse (boxList.Count = 0) OrElse
            (elems Is Nothing) OrElse
            (elems.Count = 0) Then
            Exit Sub
        End If

        Dim ju As Judgement = New Judgement
        Dim bResult As Boolean = False, cResult As Boolean = False, tpResult As Boolean = False, lineResult As Boolean = False
        For Each curElem As Element In elems
            ' Flags are reset on each iteration so one element's categories never carry over to
            ' the next.
            bResult = False : cResult = False : tpResult = False : lineResult = False

            Dim curBox As BoundingBoxXYZ
            If curElem IsNot Nothing Then
                curBox = Nothing

                If v IsNot Nothing Then
                    curBox = curElem.BoundingBox(v)
                Else
                    curBox = curElem.BoundingBox(doc.GetElement(curElem.OwnerViewId))
                End If


                If curBox IsNot Nothing Then
                    If ElevationLib.MemoryProperDataClass.GetComponentClassName(curElem, doc, MiscellaneousEropsa.GetString("strComponent")) <> "" OrElse
                        TypeOf curElem Is Architecture.StairsLanding Then

                        Dim minx As Double
                        Dim maxx As Double

                        Dim miny As Double
                        Dim maxy As Double

                        Dim minz As Double
                        Dim maxz As Double

                        If ju.IsFoundation(doc, curElem) Then
                            bResult = True
                            ConstructMaxMinBox(doc, curElem, v, curBox)
                        End If

                        If ju.IsXJB(doc, curElem) Then
                            GetBoardMaxBox(doc, curElem, v, curBox)
                        End If

                        ' These tests only set flags here. The margins they select are applied at
                        ' the end of the chain, after the category branches, so they take
                        ' precedence over them.
                        If ju.IsTP(doc, curElem) Then
                            tpResult = True
                        End If
                        If ju.IsLineDecorate(doc, curElem) Then
                            lineResult = True
                        End If

                        If ju.IsAreaDecorate(doc, curElem) Then
                            cResult = True
                        End If

                        ' Default 10 mm padding on every face, rounded to 5 decimals, as in
                        ' GetAllInterElems.
                        minx = Round(curBox.Min.X - 0.03280839895013123, 5)
                        maxx = Round(curBox.Max.X + 0.03280839895013123, 5)

                        miny = Round(curBox.Min.Y - 0.03280839895013123, 5)
                        maxy = Round(curBox.Max.Y + 0.03280839895013123, 5)

                        minz = Round(curBox.Min.Z - 0.03280839895013123, 5)
                        maxz = Round(curBox.Max.Z + 0.03280839895013123, 5)

                        ' HJD filled regions use their generated solid's box, shifted by the
                        ' transform origin and left unpadded, as in GetAllInterElems.
                        If ju.IsHJD(doc, curElem) AndAlso TypeOf curElem Is FilledRegion Then
                            Dim tempSolid As Solid = BaseGraphy.GetHJDSolid(curElem)
                            If tempSolid IsNot Nothing Then
                                Dim xbox As BoundingBoxXYZ = tempSolid.GetBoundingBox()
                                Dim startpt As XYZ = xbox.Transform.Origin
                                minx = Round(xbox.Min.X + startpt.X, 5)
                                maxx = Round(xbox.Max.X + startpt.X, 5)

                                miny = Round(xbox.Min.Y + startpt.Y, 5)
                                maxy = Round(xbox.Max.Y + startpt.Y, 5)

                                minz = Round(xbox.Min.Z + startpt.Z, 5)
                                maxz = Round(xbox.Max.Z + startpt.Z, 5)
                            End If
                        End If

                        ' JKKW elements use their extracted solid's box, or fall back to the view
                        ' or owner-view box, with the same origin offset.
                        If ju.IsJKKW(doc, curElem) Then
                            Dim tempSolid As Solid = CalcGeometry3D.ExtraSolid(curElem)
                            Dim xbox As BoundingBoxXYZ

                            If tempSolid IsNot Nothing Then
                                xbox = tempSolid.GetBoundingBox
                            ElseIf v IsNot Nothing Then
                                xbox = curElem.BoundingBox(v)
                            Else
                                xbox = curElem.BoundingBox(doc.GetElement(curElem.OwnerViewId))
                            End If


                            Dim startpt As XYZ = xbox.Transform.Origin
                            If xbox IsNot Nothing Then
                                minx = Round(xbox.Min.X + startpt.X, 5)
                                maxx = Round(xbox.Max.X + startpt.X, 5)

                                miny = Round(xbox.Min.Y + startpt.Y, 5)
                                maxy = Round(xbox.Max.Y + startpt.Y, 5)

                                minz = Round(xbox.Min.Z + startpt.Z, 5)
                                maxz = Round(xbox.Max.Z + startpt.Z, 5)
                            End If
                        End If

                        ' Each later branch overwrites the bounds from curBox. GZZMYC and girders
                        ' use identical margins, so their order here does not change results.
                        If ju.IsGZZMYC(doc, PubModule.m_app, curElem) Then
                            minx = Round(curBox.Min.X - 0.6561679790026247, 5)
                            maxx = Round(curBox.Max.X + 0.6561679790026247, 5)

                            miny = Round(curBox.Min.Y - 0.6561679790026247, 5)
                            maxy = Round(curBox.Max.Y + 0.6561679790026247, 5)

                            minz = Round(curBox.Min.Z - 0.03280839895013123, 5)
                            maxz = Round(curBox.Max.Z + 0.03280839895013123, 5)
                        End If

                        If ju.IsGirder(doc, curElem) Then
                            minx = Round(curBox.Min.X - 0.6561679790026247, 5)
                            maxx = Round(curBox.Max.X + 0.6561679790026247, 5)

                            miny = Round(curBox.Min.Y - 0.6561679790026247, 5)
                            maxy = Round(curBox.Max.Y + 0.6561679790026247, 5)

                            minz = Round(curBox.Min.Z - 0.03280839895013123, 5)
                            maxz = Round(curBox.Max.Z + 0.03280839895013123, 5)
                        End If
                        If ju.IsStair(doc, curElem) Then
                            minx = Round(curBox.Min.X - 1.6404199475065617, 5)
                            maxx = Round(curBox.Max.X + 1.6404199475065617, 5)

                            miny = Round(curBox.Min.Y - 1.6404199475065617, 5)
                            maxy = Round(curBox.Max.Y + 1.6404199475065617, 5)

                            minz = Round(curBox.Min.Z - 0.03280839895013123, 5)
                            maxz = Round(curBox.Max.Z + 0.03280839895013123, 5)
                        End If

                        ' Elements judged as line decorations get 500 mm horizontally and 10 mm
                        ' vertically, overriding the category margins above.
                        If lineResult Then
                            minx = Round(curBox.Min.X - 1.6404199475065617, 5)
                            maxx = Round(curBox.Max.X + 1.6404199475065617, 5)

                            miny = Round(curBox.Min.Y - 1.6404199475065617, 5)
                            maxy = Round(curBox.Max.Y + 1.6404199475065617, 5)

                            minz = Round(curBox.Min.Z - 0.03280839895013123, 5)
                            maxz = Round(curBox.Max.Z + 0.03280839895013123, 5)
                        End If

                        ' Elements judged as area decorations always get 100 mm horizontally, 60
                        ' mm below and 600 mm above, since this method has no LDM branch.
                        If cResult Then
                            minx = Round(curBox.Min.X - 0.32808398950131235, 5)
                            maxx = Round(curBox.Max.X + 0.32808398950131235, 5)

                            miny = Round(curBox.Min.Y - 0.32808398950131235, 5)
                            maxy = Round(curBox.Max.Y + 0.32808398950131235, 5)

                            minz = Round(curBox.Min.Z - 0.19685039370078738, 5)
                            maxz = Round(curBox.Max.Z + 1.9685039370078738, 5)
                        End If
                        ' TP is applied last and wins over line and area decoration when an
                        ' element matches several categories.
                        If tpResult Then
                            minx = Round(curBox.Min.X - 0.016404199475065617, 5)
                            maxx = Round(curBox.Max.X + 0.016404199475065617, 5)

                            miny = Round(curBox.Min.Y - 0.016404199475065617, 5)
                            maxy = Round(curBox.Max.Y + 0.016404199475065617, 5)

                            minz = Round(curBox.Min.Z - 1.9685039370078738, 5)
                            maxz = Round(curBox.Max.Z + 0.19685039370078738, 5)
                        End If

                        ' This is the same touching-counts overlap test as in GetAllInterElems,
                        ' and the results are collected the same way.
                        Dim crossElems = From box As CustomBox In boxList
                                         Where
                            Not ((box.minx > maxx) OrElse (box.maxx < minx) OrElse
                            (box.miny > maxy) OrElse (box.maxy < miny) OrElse
                            (box.minz > maxz) OrElse (box.maxz < minz))

                        If crossElems Is Nothing OrElse crossElems.Count = 0 Then
                            Continue For
                        End If

                        Dim colHostElem As New Microsoft.VisualBasic.Collection

                        For Each box As CustomBox In crossElems
                            If Not colHostElem.Contains(box.ID) Then
                                colHostElem.Add(doc.GetElement(New ElementId(box.ID)), box.ID)
                            End If
                        Next
                        If Not colInterElems.Contains(curElem.Id.IntegerValue) Then
                            colInterElems.Add(colHostElem, curElem.Id.IntegerValue)
                        End If
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Grows box to the union of itself with the boxes of related elements returned by the
    ''' BasicClass foundation getters (tf, dc and zm), and optionally extends it downward. The
    ''' result is written back to box.Max and box.Min, so the caller's object changes. A new
    ''' BoundingBoxXYZ is created when box is Nothing.
    ''' </summary>
    Public Shared Sub ConstructMaxMinBox(ByVal doc As Document, ByVal hostElem As Element, ByVal v As View3D, ByRef box As BoundingBoxXYZ)
        If box Is Nothing Then
            box = New BoundingBoxXYZ
        End If
        Dim maxx As Double, maxy As Double, maxz As Double, minx As Double, miny As Double, minz As Double
        ' hostbox is the same object as box; the six doubles hold the running union until it is
        ' written back at the end.
        Dim hostbox As BoundingBoxXYZ = box

        maxx = hostbox.Max.X
        maxy = hostbox.Max.Y
        maxz = hostbox.Max.Z

        minx = hostbox.Min.X
        miny = hostbox.Min.Y
        minz = hostbox.Min.Z

        Dim tfElem As Element = Nothing
        ' GetFoundationTfParam returns tfElem through its last argument; if it stays Nothing, the
        ' tf step is skipped.
        BasicClass.GetFoundationTfParam(hostElem, 0, 0, tfElem)

        If tfElem IsNot Nothing Then
            Dim tfSolid As Solid = CalcGeometry3D.ExtraSolid(tfElem)

            Dim tempbox As BoundingBoxXYZ
            ' The tf element prefers its extracted solid's box, whose Min/Max are shifted by the
            ' transform origin. View boxes are used as returned.
            If tfSolid IsNot Nothing Then
                tempbox = tfSolid.GetBoundingBox
            ElseIf v IsNot Nothing Then
                tempbox = tfElem.BoundingBox(v)
            Else
                tempbox = tfElem.BoundingBox(doc.GetElement(tfElem.OwnerViewId))
            End If


            If tempbox IsNot Nothing Then
                Dim startpt As XYZ = tempbox.Transform.Origin

                ' Each bound keeps the larger maximum or smaller minimum. For example, maxx = 5.0
                ' with tf Max.X = 2.0 and origin X = 4.0 yields maxx = 6.0.
                maxx = Max(maxx, (tempbox.Max.X) + startpt.X)
                maxy = Max(maxy, (tempbox.Max.Y) + startpt.Y)
                maxz = Max(maxz, (tempbox.Max.Z) + startpt.Z)

                minx = Min(minx, (tempbox.Min.X) + startpt.X)
                miny = Min(miny, (tempbox.Min.Y) + startpt.Y)
                minz = Min(minz, (tempbox.Min.Z) + startpt.Z)
            End If

        End If

        Dim dcElem As Element = Nothing
        BasicClass.GetFoundationDcParam(hostElem, 0, 0, dcElem)

        If dcElem IsNot Nothing Then
            Dim tempbox As BoundingBoxXYZ = Nothing
            If v IsNot Nothing Then
                ' The dc element has no solid step; only its view or owner-view bounding box is
                ' merged.
                tempbox = dcElem.BoundingBox(v)
            Else
                tempbox = dcElem.BoundingBox(doc.GetElement(dcElem.OwnerViewId))
            End If


            If tempbox IsNot Nothing Then
                maxx = Max(maxx, tempbox.Max.X)
                maxy = Max(maxy, tempbox.Max.Y)
                maxz = Max(maxz, tempbox.Max.Z)

                minx = Min(minx, tempbox.Min.X)
                miny = Min(miny, tempbox.Min.Y)
                minz = Min(minz, tempbox.Min.Z)
            End If
        End If

        Dim zmElems As Microsoft.VisualBasic.Collection = Nothing
        BasicClass.GetFoundationZMParam(hostElem, 0, 0, Nothing, zmElems)

        If zmElems IsNot Nothing AndAlso zmElems.Count > 0 Then
            Dim tempbox As BoundingBoxXYZ = Nothing
            ' tempbox is reassigned for every zm element before use, so a Nothing box for one
            ' element never reuses the previous element's box.
            For Each zmElem As Element In zmElems
                If zmElem IsNot Nothing Then
                    If v IsNot Nothing Then
                        tempbox = zmElem.BoundingBox(v)
                    Else
                        tempbox = zmElem.BoundingBox(doc.GetElement(zmElem.OwnerViewId))
                    End If

                    If tempbox IsNot Nothing Then
                        maxx = Max(maxx, tempbox.Max.X)
                        maxy = Max(maxy, tempbox.Max.Y)
                        maxz = Max(maxz, tempbox.Max.Z)

                        minx = Min(minx, tempbox.Min.X)
                        miny = Min(miny, tempbox.Min.Y)
                        minz = Min(minz, tempbox.Min.Z)
                    End If
                End If
            Next
        End If
        ' FBJC foundations have their bottom lowered by 3.28 ft (1000 mm); for example, minz =
        ' -2.0 becomes -5.28084. No rounding happens here; the callers round afterwards.
        If New Judgement().IsFBJC(doc, hostElem) Then
            minz -= 3.2808398950131235
        End If
        Dim maxPt As XYZ = New XYZ(maxx, maxy, maxz), minPt As XYZ = New XYZ(minx, miny, minz)

        ' Max is assigned before Min on the caller's own box object, which is what makes the
        ' enlargement visible through curBox.
        box.Max = maxPt
        box.Min = minPt
    End Sub

    '对已有构件图元的体做布尔运算
    Public Shared Function GetSolidIntersectSolid(ByVal hostSolid As Solid, ByVal colIntersect As Microsoft.VisualBasic.Collection) As Microsoft.VisualBasic.Collection
        ' Returns Nothing when hostSolid is null or colIntersect is null or empty. Otherwise it
        ' returns a new Collection, possibly empty, of non-null intersection solids. Items may be
        ' Solid or Element; anything else is ignored.
        If hostSolid Is Nothing Then Return Nothing
        If colIntersect IsNot Nothing AndAlso colIntersect.Count > 0 Then
            '计算所有与构件图元碰撞的图元相碰的部分
            Dim bifure As New Microsoft.VisualBasic.Collection
            ' VB Collection indices start at 1, so the loop runs from 1 to Count inclusive.
            For i As Integer = 1 To colIntersect.Count

                If TypeOf colIntersect.Item(i) Is Solid Then
                    Dim curSolid As Solid = colIntersect.Item(i)
                    ' Solids identical to the host are skipped, so the host is never intersected
                    ' with itself.
                    If curSolid Is Nothing OrElse CalcGeometry3D.IsSameSolid(hostSolid, curSolid) Then Continue For

                    Try
                        Dim jiaoSolid As Solid = GetIntersectSolidNotTry(hostSolid, curSolid)
                        If jiaoSolid IsNot Nothing Then
                            bifure.Add(jiaoSolid)
                        End If
                    Catch ex As Exception
                        ' A failed Boolean is logged against s_curCalcElem and that item is
                        ' dropped; the loop continues with the next item.
                        CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
                    End Try
                ElseIf TypeOf colIntersect.Item(i) Is Element Then
                    ' Elements are expanded to their solids at Fine detail level; elements without
                    ' solids are skipped.
                    Dim solids1 As Solid() = CalcGeometry3D.GetSolids(CType(colIntersect.Item(i), Element), False, ViewDetailLevel.Fine)

                    If solids1 Is Nothing OrElse solids1.Count = 0 Then Continue For

                    ' The Try wraps the whole inner loop. One failing Boolean abandons that
                    ' element's remaining solids, but intersections already added stay in the
                    ' result.
                    Try
                        For Each elemSolid As Solid In solids1
                            If CalcGeometry3D.IsSameSolid(hostSolid, elemSolid) Then Continue For

                            Dim jiaoSolid As Solid = GetIntersectSolidNotTry(hostSolid, elemSolid)
                            If jiaoSolid IsNot Nothing Then
                                bifure.Add(jiaoSolid)
                            End If
                        Next
                    Catch ex As Exception
                        CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
                        Continue For
                    End Try
                End If
            Next
            Return bifure
        End If

        Return Nothing
    End Function

    '单对单 两个构件体求交
    Public Shared Function GetIntersectSolid(ByVal hostSolid As Solid, ByVal crossSolid As Solid) As Solid
        ' Returns Nothing for a null input, a failed Boolean (which is logged) or an empty result.
        ' When both solids are judged identical, hostSolid itself is returned instead of a
        ' computed intersection.
        If hostSolid Is Nothing OrElse crossSolid Is Nothing Then Return Nothing
        If CalcGeometry3D.IsSameSolid(hostSolid, crossSolid) Then
            Return hostSolid
        End If

        Try
            Dim jiaoSolid As Solid = GetIntersectSolidNotTry(hostSolid, crossSolid)
            If jiaoSolid IsNot Nothing Then
                Return jiaoSolid
            End If
        Catch ex As Exception
            CalcLogClass.SolidBoolErrorLog(s_curCalcElem)
            Return Nothing
        End Try
        Return Nothing
    End Function
End Class
