' Turns the door and window openings hosted by a wall into curve segments along the wall's
' location curve, and places structural columns at the ends of wall segments. GetWallOpeningCurve
' measures each opening against the straight or arc location curve and inserts its segment into a
' caller-owned list ordered from the wall start. If asked, it then passes that list to GetCutLines
' along with the structural columns found near the wall. NewColumnForWallEnd picks or creates a
' column family type from a rule, checks each end point for overlapping walls and existing
' columns, and creates columns. It records its results in shared class state (m_NewElemIds,
' m_DelElemIds, m_symbols, m_myc_d) and in the caller's gjDy list.
Imports Autodesk.Revit.DB
Imports ComponentFunctionLib
Imports GraphicsMathLib
Imports RevitLibIxreVik

Partial Public Class AutoColEx
    Implements Autodesk.Revit.UI.IExternalEventHandler


    ''' <summary>
    ''' Appends opening curves to dCurves, which is ByRef and may already hold entries. New entries
    ''' are inserted among the existing ones by their start position, and with CheckCol the list is
    ''' replaced by the result of GetCutLines.
    ''' </summary>
    Private Sub GetWallOpeningCurve(wall As Element, wLocation As Curve, ByRef dCurves As List(Of Curve), Optional CheckCol As Boolean = True)
        Dim wallBox1 As BoundingBoxXYZ = wall.BoundingBox(m_activeDoc.GetElement(wall.OwnerViewId))
        ' The top is lowered first, so the bottom is raised by a tenth of the reduced height. For
        ' Min.Z 0 and Max.Z 10, Max.Z becomes 9 and Min.Z becomes 0.9.
        wallBox1.Max = New XYZ(wallBox1.Max.X, wallBox1.Max.Y, wallBox1.Max.Z - (wallBox1.Max.Z - wallBox1.Min.Z) / 10)
        wallBox1.Min = New XYZ(wallBox1.Min.X, wallBox1.Min.Y, wallBox1.Min.Z + (wallBox1.Max.Z - wallBox1.Min.Z) / 10)
        Dim Ids As List(Of Element) = RevitIntersectClass.GetElementByBoxAndCategory(m_activeDoc, BuiltInCategory.OST_Windows, wallBox1).ToList()
        Ids.AddRange(RevitIntersectClass.GetElementByBoxAndCategory(m_activeDoc, BuiltInCategory.OST_Doors, wallBox1).ToList())
        ' These columns are used only when CheckCol is set, as the third argument to GetCutLines.
        Dim colIds As IList(Of Element) = RevitIntersectClass.GetElementByBoxAndCategory(m_activeDoc, BuiltInCategory.OST_StructuralColumns, wallBox1)

        Dim winObjs As New List(Of Element)
        ' Doors and windows inside the box may belong to other walls, so only instances whose host
        ' has this wall's integer id are kept.
        For Each eId As FamilyInstance In Ids
            If eId.Host.Id.IntegerValue = wall.Id.IntegerValue Then
                winObjs.Add(eId)
            End If
        Next
        Dim winCurves As New List(Of Curve)
        If winObjs.Count <> 0 Then
            For Each winObj As FamilyInstance In winObjs
                Dim w As Double
                Dim h As Double
                GeometryClass.GetOpeningData(winObj, w, h)
                Dim winpoint As XYZ = GeometryClass.GetOpeningLocation2(m_activeDoc, winObj, wLocation, 0)
                Dim cl As Curve = Nothing
                If wLocation.GetType = GetType(Line) Then
                    Dim lineDir As XYZ = CType(wLocation, Line).Direction
                    ' For a straight wall, the opening becomes a segment of length w centred on
                    ' its location point and running along the wall direction.
                    Dim wl As Line = GeometryClass.CreateLine(winpoint - lineDir * w / 2, winpoint + lineDir * w / 2)
                    cl = wl
                ElseIf wLocation.GetType = GetType(Arc) Then
                    Dim wallArc As Arc = CType(wLocation, Arc)
                    ' The names are crossed: xdir holds the arc's YDirection and ydir holds its
                    ' XDirection. The new arc below is given the same axes in the same roles.
                    Dim xdir As XYZ = wallArc.YDirection
                    Dim ydir As XYZ = wallArc.XDirection
                    ' The point is dropped to the arc centre's elevation so the angle is measured
                    ' in the arc's plane.
                    Dim winpnt As New XYZ(winpoint.X, winpoint.Y, wallArc.Center.Z)
                    Dim cv As XYZ = winpnt - wallArc.Center
                    Dim dAngle As Double = cv.AngleTo(ydir)
                    ' AngleTo returns an unsigned angle, so points on the negative YDirection side
                    ' get a negative angle.
                    If cv.DotProduct(xdir) < 0 Then
                        dAngle = -dAngle
                    End If
                    ' Converts half the opening width to an angle on the arc. For w = 2 and radius
                    ' 10, ang = 0.1 rad, so the arc spans dAngle ± 0.1.
                    Dim ang As Double = w / 2 / wallArc.Radius
                    Dim dArc As Arc = Arc.Create(wallArc.Center, wallArc.Radius, dAngle - ang, dAngle + ang, ydir, xdir)
                    cl = dArc
                End If
                If Not cl Is Nothing Then
                    winCurves.Add(cl)
                End If
            Next
        End If

        ' Each opening curve is inserted so the list stays ordered by the squared XY distance from
        ' the wall's start point to the curve's start point.
        If wLocation.GetType.Name = "Line" Then
            Dim ll As Line = TryCast(wLocation, Line)
            For Each op As Line In winCurves
                Dim d1f As Double = (wLocation.GetEndPoint(0).X - op.GetEndPoint(0).X) * (wLocation.GetEndPoint(0).X - op.GetEndPoint(0).X) + (wLocation.GetEndPoint(0).Y - op.GetEndPoint(0).Y) * (wLocation.GetEndPoint(0).Y - op.GetEndPoint(0).Y)
                If dCurves.Count = 0 Then
                    dCurves.Add(op)
                Else
                    Dim index As Integer = -1
                    ' The scan runs from the end down, and each hit overwrites index, so index
                    ' ends as the lowest position whose distance exceeds the new one. With
                    ' existing distances 1, 4, 9 and a new distance of 5, index becomes 2 and the
                    ' new curve lands before the 9.
                    For i As Integer = dCurves.Count - 1 To 0 Step -1
                        Dim d1 As Double = (wLocation.GetEndPoint(0).X - dCurves(i).GetEndPoint(0).X) * (wLocation.GetEndPoint(0).X - dCurves(i).GetEndPoint(0).X) + (wLocation.GetEndPoint(0).Y - dCurves(i).GetEndPoint(0).Y) * (wLocation.GetEndPoint(0).Y - dCurves(i).GetEndPoint(0).Y)
                        If d1f < d1 Then
                            index = i
                        End If
                    Next
                    If index <> -1 Then
                        dCurves.Insert(index, op)
                    Else
                        dCurves.Add(op)
                    End If
                End If
            Next
        ElseIf wLocation.GetType.Name = "Arc" Then
            Dim ll As Arc = TryCast(wLocation, Arc)
            ' The wall arc's start parameter is the reference. Opening arcs that start at a
            ' smaller parameter are treated as lying past a full turn.
            Dim dLen As Double = ll.GetEndParameter(0)
            Dim dLen2 As Double = ll.GetEndParameter(1)
            For Each op As Arc In winCurves
                Dim d1f As Double = op.GetEndParameter(0)
                If d1f < dLen Then
                    ' Adding 2π makes parameters that wrapped past zero sort after those near the
                    ' wall start.
                    d1f = d1f + 2 * Math.PI
                End If
                If dCurves.Count = 0 Then
                    dCurves.Add(op)
                Else
                    Dim index As Integer = -1
                    For i As Integer = dCurves.Count - 1 To 0 Step -1
                        Dim d1 As Double = dCurves(i).GetEndParameter(0)
                        If d1 < dLen Then
                            d1 = d1 + 2 * Math.PI
                        End If
                        If d1f < d1 Then
                            index = i
                        End If
                    Next
                    If index <> -1 Then
                        dCurves.Insert(index, op)
                    Else
                        dCurves.Add(op)
                    End If
                End If
            Next
        End If
        If CheckCol Then
            dCurves = GetCutLines(wall, dCurves, colIds)
        End If
    End Sub

    ''' <summary>
    ''' Places up to two columns: one at the start of startCurve and one at the end of endCurve. It
    ''' returns False only when a conflicting column is found and bCover is off. Otherwise it
    ''' returns True, even if no column was created.
    ''' </summary>
    Private Function NewColumnForWallEnd(startCurve As Curve, endCurve As Curve, wall As Wall, rule As ColumnRuleData, restrict6 As Double, ruleindex As Integer, ByRef gjDy As List(Of String), Optional ByRef cr As CheckResult = Nothing) As Boolean
            Dim gzzSymbol As FamilySymbol = Nothing
            ' A symbol found in m_symbols by name may be replaced by a match from the branches
            ' below.
            If rule.ColumnTypeName <> "" Then
                For Each s As FamilySymbol In m_symbols
                    If s.Name = rule.ColumnTypeName Then
                        gzzSymbol = s
                        Exit For
                    End If
                Next
            End If
            Dim gjd As Double
            Dim gjH As Double
            If bMyc Then
                If rule.ColumnTypeName <> "" Then
                    For Each s As FamilySymbol In m_myc_d
                        If s.Name = rule.ColumnTypeName Then
                            gzzSymbol = s
                            Exit For
                        End If
                    Next
                End If
                If gzzSymbol Is Nothing Then
                    ' A B or H of -1 means the wall width is used for that dimension.
                    If rule.B = -1 Then
                        gjd = wall.Width
                    Else
                        gjd = Unit.CovertToYC(rule.B)
                    End If
                    If rule.H = -1 Then
                        gjH = wall.Width
                    Else
                        gjH = Unit.CovertToYC(rule.H)
                    End If
                    gzzSymbol = GeometryClass.NewGzz_YType(m_activeDoc, "CX-构造柱-单边型", gjd, gjH)
                    ' The three parameter values are divided by 304.8, which converts millimetres
                    ' to feet, the unit of Revit's internal lengths.
                    RevitVersionClass.GetElemParameter(gzzSymbol, "马牙槎宽度").Set(mycKD / 304.8)
                    RevitVersionClass.GetElemParameter(gzzSymbol, "马牙槎间距").Set(mycJJ / 304.8)
                    RevitVersionClass.GetElemParameter(gzzSymbol, "马牙槎高度").Set(mycGD / 304.8)
                    ' New symbols are cached so later calls with the same type name find them
                    ' instead of creating another.
                    m_myc_d.Add(gzzSymbol)
                Else

                    ' When a type is found, its own b and h parameters set the column size rather
                    ' than the rule.
                    gjd = RevitVersionClass.GetElemParameter(gzzSymbol, "b").AsDouble
                    gjH = RevitVersionClass.GetElemParameter(gzzSymbol, "h").AsDouble
                End If
            Else
                If rule.ColumnTypeName <> "" Then
                    Dim sm As New List(Of Element)
                    ' Outside the bMyc path, the type is looked up in the rule's column family
                    ' rather than in m_myc_d.
                    sm = RevitVersionClass.GetFamilySymbols(rule.ColumnFamily)
                    For Each s As FamilySymbol In sm
                        If s.Name = rule.ColumnTypeName Then
                            gzzSymbol = s
                            Exit For
                        End If
                    Next
                End If
                If gzzSymbol Is Nothing Then
                    If rule.B = -1 Then
                        gjd = wall.Width
                    Else
                        gjd = Unit.CovertToYC(rule.B)
                    End If
                    If rule.H = -1 Then
                        gjH = wall.Width
                    Else
                        gjH = Unit.CovertToYC(rule.H)
                    End If
                    gzzSymbol = GeometryClass.NewGzzType(m_activeDoc, gjd, gjH)
                    m_symbols.Add(gzzSymbol)
                Else
                    gjd = RevitVersionClass.GetElemParameter(gzzSymbol, "b").AsDouble
                    gjH = RevitVersionClass.GetElemParameter(gzzSymbol, "h").AsDouble
                End If
            End If
            Dim baseLev As Level = Nothing
            Dim topLev As Level = Nothing
            Dim baseOffset As Double = 0
            Dim topOffset As Double = 0
            RevitClass.GetWallHeightParameter(m_activeDoc, wall, baseLev, topLev, baseOffset, topOffset)

            Dim wallw As Double
            If rule.B = -1 Then
                wallw = wall.Width
            Else
                wallw = Unit.CovertToYC(rule.B)
            End If
            ' The offset is half the column width, negated. For B = -1 on a wall 0.6 ft wide,
            ' dextend is -0.3.
            Dim dextend As Double = -1 * wallw / 2

            ' End segments no longer than restrict6 get no column.
            If Not startCurve Is Nothing AndAlso startCurve.Length > restrict6 Then
                Dim curve As Curve = GeometryMath.ExtendCurve(startCurve, dextend, 2, -9999)
                Dim direction As Double = 0
                If RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall).GetType = GetType(Line) Then
                    Dim dLine As Line = CType(startCurve, Line)
                    ' For a straight wall, the rotation is the angle in the XY plane from +X to
                    ' the segment's direction, measured about +Z. This assumes startCurve is a
                    ' Line whenever the wall's location curve is.
                    direction = New XYZ(1, 0, 0).AngleOnPlaneTo(dLine.Direction, New XYZ(0, 0, 1))
                End If
                Dim isover1 As Boolean = False
                Dim retIds As New List(Of Element)
                Dim delColIds As New List(Of Element)
                ' The check runs at the original start point of startCurve. The column itself is
                ' placed at the start of the adjusted curve.
                Dim gzzBox As BoundingBoxXYZ = checkColumnAndWallByPoint(gjd, gjH, startCurve.GetEndPoint(0), baseLev, topLev, retIds, delColIds, baseOffset, topOffset)
                getColumnUpset(gzzBox, baseLev, topLev, baseOffset, topOffset)

                ' Any element other than this wall whose 構件類型 property is one of the five listed
                ' values counts as an overlap, and no start column is placed.
                If Not retIds Is Nothing AndAlso retIds.Count <> 0 Then
                    Dim qtgjNames As String() = {"砌体外墙", "砌体内墙", "砼外墙", "砼内墙", "墙柱"}
                    For Each elem As Element In retIds
                        If elem.Id.IntegerValue = wall.Id.IntegerValue Then
                        Else
                            Dim gjlx1 As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", m_activeDoc)
                            If qtgjNames.Contains(gjlx1) Then
                                isover1 = True
                            End If

                        End If
                    Next
                End If
                ' With bCover on, conflicting columns are queued for deletion by integer id,
                ' without duplicates, and placement goes ahead.
                If bCover Then
                    For Each eid As Element In delColIds
                        If Not m_DelElemIds.Contains(eid.Id.IntegerValue) Then
                            m_DelElemIds.Add(eid.Id.IntegerValue)
                        End If
                    Next
                Else
                    ' With bCover off, the first conflicting column ends the call with False, so
                    ' the end column is never tried. FailReason is set only when that column was
                    ' not created by this tool.
                    For Each eid As Element In delColIds
                        If Not m_NewElemIds.Contains(eid.Id.IntegerValue) Then
                            cr.FailReason = "重复布置构造柱"
                            Return False
                        Else
                            Return False
                        End If
                    Next
                End If
                ' cr.FailReason is read here, so a CheckResult must be supplied whenever a segment
                ' passes the length test. Any non-empty reason already in it also blocks
                ' placement.
                If cr.FailReason = "" AndAlso isover1 = False Then
                    Dim iGid1 As ElementId = GeometryClass.NewColumn(m_activeDoc, gzzSymbol, curve.GetEndPoint(0), direction, baseLev, topLev, baseOffset, topOffset, False)
                    If Not iGid1 Is Nothing Then
                        m_NewElemIds.Add(iGid1.IntegerValue)
                        Dim gzzlev As Element = RevitFloorClass.GetFloorLevel(m_activeDoc, baseLev)
                        ' The key has the form symbolId_ruleindex_symbolId. It is added once per
                        ' symbol and rule pair, however many columns use it.
                        Dim gj_str As String = gzzSymbol.Id.ToString() & "_" & ruleindex.ToString() & "_" & gzzSymbol.Id.ToString()
                        If Not gjDy.Contains(gj_str) Then
                            gjDy.Add(gj_str)
                        End If
                    End If
                End If
            End If
            ' The end column mirrors the start logic but works at the far end of endCurve.
            If Not endCurve Is Nothing AndAlso endCurve.Length > restrict6 Then
                Dim curve2 As Curve = GeometryMath.ExtendCurve(endCurve, dextend, 2, -9999)
                Dim direction As Double = 0
                If RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall).GetType = GetType(Line) Then
                    Dim dLine As Line = CType(endCurve, Line)
                    ' The angle is measured from -X, so for the same direction it differs from the
                    ' start column's angle by π.
                    direction = New XYZ(-1, 0, 0).AngleOnPlaneTo(dLine.Direction, New XYZ(0, 0, 1))
                End If
                Dim isover2 As Boolean = False
                Dim retIds2 As New List(Of Element)
                Dim delColIds2 As New List(Of Element)
                ' The conflict check uses endCurve's end point, and placement uses the end point
                ' of the adjusted curve2.
                Dim gzzBox2 As BoundingBoxXYZ = checkColumnAndWallByPoint(gjd, gjH, endCurve.GetEndPoint(1), baseLev, topLev, retIds2, delColIds2, baseOffset, topOffset)
                getColumnUpset(gzzBox2, baseLev, topLev, baseOffset, topOffset)

                If Not retIds2 Is Nothing AndAlso retIds2.Count <> 0 Then
                    Dim qtgjNames As String() = {"砌体外墙", "砌体内墙", "砼外墙", "砼内墙", "墙柱"}
                    For Each elem As Element In retIds2
                        If elem.Id.IntegerValue = wall.Id.IntegerValue Then
                        Else
                            Dim gjlx1 As String = RevitDBOClass.GetPropertyValue(elem, "构件类型", m_activeDoc)
                            If qtgjNames.Contains(gjlx1) Then
                                isover2 = True
                            End If

                        End If
                    Next
                End If
                If bCover Then
                    For Each eid2 As Element In delColIds2
                        If Not m_DelElemIds.Contains(eid2.Id.IntegerValue) Then
                            m_DelElemIds.Add(eid2.Id.IntegerValue)
                        End If
                    Next
                Else
                    For Each eid2 As Element In delColIds2
                        If Not m_NewElemIds.Contains(eid2.Id.IntegerValue) Then
                            cr.FailReason = "重复布置构造柱"
                            Return False
                        Else
                            Return False
                        End If
                    Next
                End If
                If cr.FailReason = "" And isover2 = False Then


                    ' A successful creation is recorded in m_NewElemIds. Later calls then treat
                    ' this column as tool-created when it shows up as a conflict.
                    Dim iGid2 As ElementId = GeometryClass.NewColumn(m_activeDoc, gzzSymbol, curve2.GetEndPoint(1), direction, baseLev, topLev, baseOffset, topOffset, False)
                    If Not iGid2 Is Nothing Then
                        m_NewElemIds.Add(iGid2.IntegerValue)
                        Dim gzzlev1 As Element = RevitFloorClass.GetFloorLevel(m_activeDoc, baseLev)
                        Dim gj_str As String = gzzSymbol.Id.ToString() & "_" & ruleindex.ToString() & "_" & gzzSymbol.Id.ToString()
                        If Not gjDy.Contains(gj_str) Then
                            gjDy.Add(gj_str)
                        End If
                    End If
                End If
            End If
            ' Reached when both ends were handled or skipped without a conflict return, whether or
            ' not any column was created.
            Return True
        End Function


End Class
