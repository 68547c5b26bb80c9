' Places toothed-edge (马牙槎) constructional columns next to existing column elements in a Revit
' document, choosing a one-sided, L, T or cross layout from the masonry walls that meet each
' column. Callers run init, which fills the family and type caches through CheckMYCtype before
' CreateMYC walks the columns inside one transaction. CreateMYC sends a column with one nearby
' wall to CreateMyc_d and a column with several walls to CreateMyc_xz. CreateMyc_xz classifies the
' junction with twoCurveOnPt, then reuses or creates a type from the matching cache before placing
' the column. The shared helpers below find or load a family file, and create or duplicate named
' types.
Imports System.IO
Imports System.Reflection
Imports Autodesk.Revit.DB
Imports ComponentFunctionLib.GeometryMath
Imports RevitGeometryLib.GeometryGraphy
Imports ComponentFunctionLib.GeometryClass
Imports WelreMex.ElementExtension
Imports RevitLibIxreVik.RevitClass
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.RevitIntersectClass
Imports RevitLibIxreVik.RevitVersionClass


Public Class AutoMyc
    ''' <summary>
    ''' Families matched by name in CheckMYCtype, one per layout; each is Nothing until found or
    ''' loaded.
    ''' </summary>
    Public m_familyMYC_y As Family = Nothing
    Public m_familyMYC_d As Family = Nothing
    Public m_familyMYC_l As Family = Nothing
    Public m_familyMYC_t As Family = Nothing
    Public m_familyMYC_s As Family = Nothing

    ''' <summary>
    ''' Type caches built from the families above; CreateMyc_d and CreateMyc_xz look types up by
    ''' column name and append any new type they create, so later columns with the same name reuse
    ''' it.
    ''' </summary>
    Private m_myc_y As List(Of Element)
    Private m_myc_d As List(Of Element)
    Private m_myc_l As List(Of Element)
    Private m_myc_t As List(Of Element)
    Private m_myc_s As List(Of Element)

    ''' <summary>
    ''' Tooth width, spacing and height in millimetres; they are divided by 304.8 to convert to
    ''' Revit's internal feet when written to a new type.
    ''' </summary>
    Private mycKD As Double = 60
    Private mycJJ As Double = 300
    Private mycGD As Double = 300

    ''' <summary>
    ''' Reference axis for the signed wall-orientation angle in CreateMyc_xz.
    ''' </summary>
    Private m_XAxis As XYZ = New XYZ(1, 0, 0)

    Public doc As Document

    ''' <summary>
    ''' The order matters: CheckMYCtype must fill the m_myc_ lists before CreateMYC, or the type
    ''' lookups in CreateMyc_d and CreateMyc_xz iterate Nothing.
    ''' </summary>
    Public Sub init(doc As Document, columns As List(Of Element), KD As Double, JJ As Double, GD As Double)
        Me.doc = doc
        mycKD = KD
        mycJJ = JJ
        mycGD = GD
        CheckMYCtype()
        CreateMYC(columns)
    End Sub

    ''' <summary>
    ''' 创建马牙槎构造柱
    ''' </summary>
    ''' <param name="columns">将要创建马牙槎的构造柱列</param>
    Public Sub CreateMYC(columns As List(Of Element))
        ' A single transaction wraps every column, so all new columns and types are committed
        ' together at the end.
        Using tra As Transaction = New Transaction(doc, "zzz")
        tra.Start()
        For Each clo In columns
            ' The column's box in the active view is cut down to a middle band of its height, so
            ' walls that only touch its top or bottom, such as those on the floors above or below,
            ' do not count as meeting it.
            Dim gbox As BoundingBoxXYZ = clo.get_BoundingBox(doc.ActiveView)

            ''用中间部分判断有交的墙
            gbox.Min = New XYZ(gbox.Min.X, gbox.Min.Y, gbox.Min.Z + (gbox.Max.Z - gbox.Min.Z) * 0.3)
            gbox.Max = New XYZ(gbox.Max.X, gbox.Max.Y, gbox.Max.Z - (gbox.Max.Z - gbox.Min.Z) * 0.3)

            ' Intersects OR inside catches walls that cross the band as well as short walls lying
            ' wholly within it.
            Dim boxFilter1 As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(New Outline(gbox.Min, gbox.Max))
            Dim boxFilter2 As BoundingBoxIsInsideFilter = New BoundingBoxIsInsideFilter(New Outline(gbox.Min, gbox.Max))
            Dim bfilter As LogicalOrFilter = New LogicalOrFilter(boxFilter1, boxFilter2)

            Dim tmpId As List(Of ElementId) = New List(Of ElementId)
            tmpId.Add(clo.Id)
            ' The column itself is excluded, in case it was modelled as a wall.
            Dim eles As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Wall)).OfCategory(BuiltInCategory.OST_Walls).WherePasses(bfilter).Excluding(tmpId).ToElements()

            Dim walls As List(Of Element) = New List(Of Element)
            For Each ele In eles
                ' Only walls whose "构件类型" parameter marks them as masonry interior or exterior
                ' walls, and which share the column's level, are kept; level ids are compared as
                ' strings.
                Dim tmpname As String = GetProperValue(ele, doc, "构件类型")
                If (tmpname = "砌体内墙" OrElse tmpname = "砌体外墙") AndAlso ele.LevelId.ToString = clo.LevelId.ToString Then
                    walls.Add(ele)
                End If
            Next

            If (Not walls Is Nothing AndAlso walls.Count > 0) Then
                If (walls.Count = 1) Then
                    ''单边型判断
                    Dim w = CType(walls(0), Wall)
                    ' Single wall: the column point is dropped to the height of the wall line, so
                    ' only the plan distance to each wall end counts; a column farther than one
                    ' wall width from both ends gets nothing.
                    Dim point = CType(clo.Location, LocationPoint).Point
                    Dim l = GetLocationCurve(w)
                    If (Not l Is Nothing) Then
                        Dim cpt = New XYZ(point.X, point.Y, l.GetEndPoint(0).Z)
                        If (cpt.DistanceTo(l.GetEndPoint(0)) < w.Width) Then
                            CreateMyc_d(clo, l, w, 0)
                        ElseIf (cpt.DistanceTo(l.GetEndPoint(1)) < w.Width) Then
                            CreateMyc_d(clo, l, w, 1)
                        Else

                        End If
                    End If
                Else
                    ''多边型判断
                    Dim bw = walls(0)
                    ' Several walls: the first wall is paired with each other wall in turn, and
                    ' the loop stops at the first pair that yields a new column.
                    For Each w In walls
                        If (w.Id.ToString = bw.Id.ToString) Then Continue For
                        If (Not CreateMyc_xz(clo, bw, w) Is Nothing) Then Exit For
                    Next
                End If
            End If

        Next
        tra.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' 创建单边的构造柱
    ''' </summary>
    ''' <param name="clo">创建马牙槎的构造柱</param>
    ''' <param name="wlocation">附近的墙定位线</param>
    ''' <param name="wall">附近的墙</param>
    Public Sub CreateMyc_d(clo As Element, wlocation As Curve, wall As Wall, endP As Double)
        ' Creates a one-sided column at one end of a wall; endP is 0 or 1 and selects the start or
        ' end of the wall curve.
        Dim cfs As FamilySymbol = Nothing
        Dim cB = GetElemParameter(doc.GetElement(clo.GetTypeId), "b")
        Dim cH = GetElemParameter(doc.GetElement(clo.GetTypeId), "h")
        Dim b = 0.0, h = 0.0, bH = 0.0, tH = 0.0, angle = 0.0
        If (Not cB Is Nothing) Then
            b = cB.AsDouble
        Else
            b = wall.Width
        End If
        If (Not cH Is Nothing) Then
            h = cH.AsDouble
        Else
            h = wall.Width
        End If
        ' Matching is by the column's type name, so a source column type maps to one toothed type
        ' per layout.
        For Each fs As FamilySymbol In m_myc_d
            If (fs.Name = clo.Name) Then
                cfs = fs
                Exit For
            End If
        Next

        ' A new type takes its b and h from the source column type or, if those parameters are
        ' absent, the wall width; then the tooth sizes are set in feet.
        If (cfs Is Nothing) Then
            ''如果没有相同的构造柱类型则创建构造柱类型
            cfs = NewGzz_YType(doc, "CX-构造柱-单边型", b, h)
            Dim p1 As Parameter = GetElemParameter(cfs, "马牙槎宽度")
            p1.Set(mycKD / 304.8)
            Dim p2 As Parameter = GetElemParameter(cfs, "马牙槎间距")
            p2.Set(mycJJ / 304.8)
            Dim p3 As Parameter = GetElemParameter(cfs, "马牙槎高度")
            p3.Set(mycGD / 304.8)
            m_myc_d.Add(cfs)
        End If
        Dim bLevel As Level = Nothing, tLevel As Level = Nothing

        ' Base and top levels and their offsets are copied from the wall, so the new column spans
        ' the same height.
        GetWallHeightParameter(doc, wall, bLevel, tLevel, bH, tH)

        angle = 0
        ' The normalized parameter endP evaluates the unit tangent at the chosen end of the curve.
        Dim dir As XYZ = wlocation.ComputeDerivatives(endP, True).BasisX.Normalize()

        ' Measuring from +X at the start and from −X at the end both give the angle of the
        ' direction pointing from that end into the wall. Example: a line from (0,0) to (10,0)
        ' with the column at end 1 has tangent +X, and the angle from −X is π, the heading of −X
        ' back along the wall.
        If (endP = 0) Then
            angle = New XYZ(1, 0, 0).AngleOnPlaneTo(dir, New XYZ(0, 0, 1))
        Else
            angle = New XYZ(-1, 0, 0).AngleOnPlaneTo(dir, New XYZ(0, 0, 1))
        End If

        Dim columnId = NewColumn(doc, cfs, CType(clo.Location, LocationPoint).Point, angle, bLevel, tLevel, bH, tH, False)
    End Sub

    ''' <summary>
    ''' 创建多边的构造柱
    ''' </summary>
    ''' <param name="clo">创建马牙槎的构造柱</param>
    ''' <param name="wall1">附近的墙</param>
    ''' <param name="wall2">附近的墙</param>
    Private Function CreateMyc_xz(clo As Element, wall1 As Wall, wall2 As Wall) As ElementId
        ' Returns the Id of the new column, or Nothing when the pair does not form a usable
        ' junction; CreateMYC uses this to stop trying further pairs.
        Dim cid As ElementId = Nothing
        ' The wider wall becomes wall1, so its width drives the fallback size, the type-count
        ' threshold and the orientation below.
        If (Not wall1.Width.Equals(wall2.Width)) Then
            If (wall2.Width > wall1.Width) Then
                Dim tw = wall1
                wall1 = wall2
                wall2 = tw
            End If
        End If

        Dim cB = GetElemParameter(doc.GetElement(clo.GetTypeId), "b")
        Dim cH = GetElemParameter(doc.GetElement(clo.GetTypeId), "h")
        Dim b = 0.0, h = 0.0
        If (Not cB Is Nothing) Then
            b = cB.AsDouble
        Else
            b = wall1.Width
        End If
        If (Not cH Is Nothing) Then
            h = cH.AsDouble
        Else
            h = wall1.Width
        End If
        Dim lw1 As Curve = GetLocationCurve(wall1)
        Dim lw2 As Curve = GetLocationCurve(wall2)

        ' When the two wall lines sit at different heights of less than 5.904 feet, wall2's line
        ' is moved to wall1's Z so the two can be intersected in one plane.
        Dim hh = Math.Abs(lw1.GetEndPoint(0).Z - lw2.GetEndPoint(0).Z)

        If (hh > 0.0001 AndAlso hh < 5.904) Then
            Dim ncurve = CurveVerticalToZ(lw2, lw1.GetEndPoint(0).Z)
            If (Not ncurve Is Nothing) Then
                lw2 = ncurve
            End If
        End If

        ' Each wall's box is grown by 1 mm sideways and trimmed by a tenth at the top and bottom
        ' before searching for neighbouring walls.
        Dim box1 = wall1.get_BoundingBox(doc.GetElement(wall1.OwnerViewId))
        box1.Max = New XYZ(box1.Max.X + 0.001 / 0.3048, box1.Max.Y + 0.001 / 0.3048, box1.Max.Z - (box1.Max.Z - box1.Min.Z) / 10.0)
        box1.Min = New XYZ(box1.Min.X - 0.001 / 0.3048, box1.Min.Y - 0.001 / 0.3048, box1.Min.Z + (box1.Max.Z - box1.Min.Z) / 10.0)

        If (Not box1 Is Nothing) Then
            Dim eles = GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Walls, box1).ToList()
            If (Not eles Is Nothing AndAlso eles.Count >= 2) Then
                ' Looks for a third wall of the same width whose line lies within 1.64 feet in
                ' height; its line is moved to the same Z and merged into lw1, so a wall split
                ' into segments is treated as one run. Only the first successful merge is used.
                For Each w As Wall In eles
                    If (w.Id.ToString = wall1.Id.ToString OrElse w.Id.ToString = wall2.Id.ToString) Then
                        Continue For
                    Else
                        If (w.Width <> wall1.Width) Then
                            Continue For
                        End If
                        Dim lw As Curve = GetLocationCurve(w)
                        Dim hhh = Math.Abs(lw1.GetEndPoint(0).Z - lw.GetEndPoint(0).Z)
                        If (hhh < 1.64) Then
                            lw = CurveVerticalToZ(lw, lw1.GetEndPoint(0).Z)
                            Dim curve = MergeTwoCurve1(lw1, lw)
                            If (Not curve Is Nothing) Then
                                lw1 = curve
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        End If

        Dim box2 = wall2.get_BoundingBox(doc.GetElement(wall2.OwnerViewId))
        box2.Max = New XYZ(box2.Max.X + 0.001 / 0.3048, box2.Max.Y + 0.001 / 0.3048, box2.Max.Z - (box2.Max.Z - box2.Min.Z) / 10.0)
        box2.Min = New XYZ(box2.Min.X - 0.001 / 0.3048, box2.Min.Y - 0.001 / 0.3048, box2.Min.Z + (box2.Max.Z - box2.Min.Z) / 10.0)
        If (Not box2 Is Nothing) Then
            Dim eles1 = GetElementByBoxAndCategory(doc, BuiltInCategory.OST_Walls, box2).ToList()
            If (Not eles1 Is Nothing AndAlso eles1.Count >= 2) Then
                ' The same segment merge for wall2, using wall2's width and height.
                For Each w As Wall In eles1
                    If (w.Id.ToString = wall1.Id.ToString OrElse w.Id.ToString = wall2.Id.ToString) Then
                        Continue For
                    Else
                        If (w.Width <> wall2.Width) Then
                            Continue For
                        End If
                        Dim lw As Curve = GetLocationCurve(w)
                        Dim hhh = Math.Abs(lw2.GetEndPoint(0).Z - lw.GetEndPoint(0).Z)
                        If (hhh < 1.64) Then
                            lw = CurveVerticalToZ(lw, lw2.GetEndPoint(0).Z)
                            Dim curve = MergeTwoCurve1(lw2, lw)
                            If (Not curve Is Nothing) Then
                                lw2 = curve
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        End If


        ' Both lines are extended by their wall widths so that walls ending just short of each
        ' other still intersect.
        Dim extendw1 As Curve = ExtendCurve(lw1, wall1.Width, 2, -9999)
        Dim extendw2 As Curve = ExtendCurve(lw2, wall2.Width, 2, -9999)

        Dim cpt As IntersectionResultArray = Nothing
        ' Only a Subset or Overlap result with exactly one point is accepted; a parallel or
        ' coincident pair yields no column.
        Dim cresult = extendw1.Intersect(extendw2, cpt)
        If (cresult = SetComparisonResult.Subset OrElse cresult = SetComparisonResult.Overlap) Then
            If (cpt.Size = 1) Then
                Dim onptName = ""
                Dim onpt = cpt(0).XYZPoint
                ' The junction kind comes from how far the intersection point lies from the ends
                ' of the merged lines, with wall1's width as the scale.
                onptName = twoCurveOnPt(onpt, lw1, lw2, wall1.Width)

                If (onptName = "") Then
                    Return Nothing
                End If

                Dim bLevel As Level = Nothing, tLevel As Level = Nothing
                Dim bH = 0.0, tH = 0.0, angle As Double = 0.0

                Call GetWallHeightParameter(doc, wall1, bLevel, tLevel, bH, tH)

                ' Default angle: the signed angle from +X to wall1's orientation, or for an arc,
                ' to the radius through the junction; AngleTo returns 0..π, so a negative Y flips
                ' the sign. The cross layout keeps this value.
                If (GetLocationCurve(wall1).GetType().Name = "Line") Then
                    angle = Me.m_XAxis.AngleTo(wall1.Orientation)
                    If (wall1.Orientation.Y < 0) Then
                        angle = -angle
                    End If
                ElseIf (GetLocationCurve(wall1).GetType().Name = "Arc") Then
                    Dim dir As XYZ = onpt - (TryCast(GetLocationCurve(wall1), Arc)).Center
                    angle = Me.m_XAxis.AngleTo(dir)
                    If (dir.Y < 0) Then
                        angle = -angle
                    End If
                End If

                Dim mycFamily As FamilySymbol = Nothing
                If (onptName = "T型") Then
                    For Each fs As FamilySymbol In m_myc_t
                        If (fs.Name = clo.Name) Then
                            mycFamily = fs
                            Exit For
                        End If
                    Next

                    ' T layout: if the junction lies more than two widths plus 0.1 ft from both
                    ' ends of lw1, then lw1 is the through wall and the branch lw2 sets the angle;
                    ' otherwise lw1 is taken as the branch.
                    If (onpt.DistanceTo(lw1.GetEndPoint(0)) > (wall1.Width * 2 + 0.1) AndAlso onpt.DistanceTo(lw1.GetEndPoint(1)) > (wall1.Width * 2 + 0.1)) Then
                        ' The branch line is rebuilt to run from its end nearest the junction to
                        ' its far end, and the angle is measured from −Y counter-clockwise about Z
                        ' to that direction.
                        If (lw2.GetEndPoint(0).DistanceTo(onpt) > lw2.GetEndPoint(1).DistanceTo(onpt)) Then
                            Dim l2 = Line.CreateBound(lw2.GetEndPoint(1), lw2.GetEndPoint(0))

                            angle = New XYZ(0, -1, 0).AngleOnPlaneTo(l2.Direction, New XYZ(0, 0, 1))
                        Else
                            Dim l2 = Line.CreateBound(lw2.GetEndPoint(0), lw2.GetEndPoint(1))
                            angle = New XYZ(0, -1, 0).AngleOnPlaneTo(l2.Direction, New XYZ(0, 0, 1))
                        End If
                    Else
                        If (lw1.GetEndPoint(0).DistanceTo(onpt) > lw1.GetEndPoint(1).DistanceTo(onpt)) Then
                            Dim l1 = Line.CreateBound(lw1.GetEndPoint(1), lw1.GetEndPoint(0))
                            angle = New XYZ(0, -1, 0).AngleOnPlaneTo(l1.Direction, New XYZ(0, 0, 1))
                        Else
                            Dim l1 = Line.CreateBound(lw1.GetEndPoint(0), lw1.GetEndPoint(1))
                            angle = New XYZ(0, -1, 0).AngleOnPlaneTo(l1.Direction, New XYZ(0, 0, 1))
                        End If
                    End If
                ElseIf (onptName = "十字型") Then
                    For Each fs As FamilySymbol In m_myc_s
                        If (fs.Name = clo.Name) Then
                            mycFamily = fs
                            Exit For
                        End If
                    Next
                ElseIf (onptName = "L型") Then
                    For Each fs As FamilySymbol In m_myc_l
                        If (fs.Name = clo.Name) Then
                            mycFamily = fs
                            Exit For
                        End If
                    Next

                    Dim l1 As Line = Nothing
                    Dim l2 As Line = Nothing

                    ' L layout: both lines are rebuilt to point away from the corner.
                    If (lw1.GetEndPoint(0).DistanceTo(onpt) > lw1.GetEndPoint(1).DistanceTo(onpt)) Then
                        l1 = Line.CreateBound(lw1.GetEndPoint(1), lw1.GetEndPoint(0))
                    Else
                        l1 = Line.CreateBound(lw1.GetEndPoint(0), lw1.GetEndPoint(1))
                    End If
                    If (lw2.GetEndPoint(0).DistanceTo(onpt) > lw2.GetEndPoint(1).DistanceTo(onpt)) Then
                        l2 = Line.CreateBound(lw2.GetEndPoint(1), lw2.GetEndPoint(0))
                    Else
                        l2 = Line.CreateBound(lw2.GetEndPoint(0), lw2.GetEndPoint(1))
                    End If

                    Dim l1l2a = l1.Direction.AngleOnPlaneTo(l2.Direction, New XYZ(0, 0, 1))
                    Dim l2l1a = l2.Direction.AngleOnPlaneTo(l1.Direction, New XYZ(0, 0, 1))


                    ' If turning from l1 to l2 counter-clockwise is about 90° (within 0.017 rad,
                    ' roughly one degree), l1's direction sets the angle; otherwise, for the
                    ' mirrored corner, l2's does. Example: l1 along +X and l2 along +Y gives π/2,
                    ' so l1 is used.
                    If (Math.Abs(l1l2a - Math.PI / 2) < 0.017) Then
                        angle = New XYZ(0, -1, 0).AngleOnPlaneTo(l1.Direction, New XYZ(0, 0, 1))
                    Else
                        angle = New XYZ(0, -1, 0).AngleOnPlaneTo(l2.Direction, New XYZ(0, 0, 1))
                    End If
                Else
                    Return Nothing
                End If

                ' A type is created only when none in the cache matches the column name; the
                ' family name is built from the layout name, and the new type is added to the
                ' matching cache.
                If (mycFamily Is Nothing) Then
                    mycFamily = NewGzz_YType(doc, "CX-构造柱-" + onptName, b, h)
                    Dim tp1 As Parameter = GetElemParameter(mycFamily, "马牙槎宽度")
                    tp1.Set(mycKD / 304.8)
                    Dim tp2 As Parameter = GetElemParameter(mycFamily, "马牙槎间距")
                    tp2.Set(mycJJ / 304.8)
                    Dim tp3 As Parameter = GetElemParameter(mycFamily, "马牙槎高度")
                    tp3.Set(mycGD / 304.8)

                    Select Case onptName
                        Case "L型"
                            m_myc_l.Add(mycFamily)
                        Case "T型"
                            m_myc_t.Add(mycFamily)
                        Case "十字型"
                            m_myc_s.Add(mycFamily)
                    End Select
                End If

                ' The column is placed at the source column's point with wall1's levels and
                ' offsets.
                cid = NewColumn(doc, mycFamily, (CType(clo.Location, LocationPoint)).Point, angle, bLevel, tLevel, bH, tH, False)
            End If
        End If
        Return cid
    End Function

    ''' <summary>
    ''' 判断两根定位线的位置关系
    ''' </summary>
    ''' <param name="coverPt">判断线1连接到线2的点</param>
    ''' <param name="curve1">直线1</param>
    ''' <param name="curve2">直线2</param>
    Private Function twoCurveOnPt(coverPt As XYZ, ByRef curve1 As Curve, ByRef curve2 As Curve, distance As Double) As String
        ' Classifies two line junctions by counting how many of the curves have the point more
        ' than 1.5 × distance from both of their ends. A count of 0 gives "L型", 1 gives "T型" and 2
        ' gives "十字型". Example: with distance 0.8 the threshold is 1.2; a point 5 ft inside one
        ' line but at the end of the other counts 1, giving "T型".
        Dim onptcount As Integer = 0
        Dim name = ""
        ' Arcs and other non-line curves return the empty string, which CreateMyc_xz treats as no
        ' junction.
        If (curve1.GetType().Name = "Line" AndAlso curve2.GetType().Name = "Line") Then

        Else
            Return name
        End If

        If (coverPt.DistanceTo(curve1.GetEndPoint(0)) > (distance * 1.5) AndAlso coverPt.DistanceTo(curve1.GetEndPoint(1)) > (distance * 1.5)) Then
            onptcount += 1
        End If
        If (coverPt.DistanceTo(curve2.GetEndPoint(0)) > (distance * 1.5) AndAlso coverPt.DistanceTo(curve2.GetEndPoint(1)) > (distance * 1.5)) Then
            onptcount += 1
        End If

        Select Case onptcount
            Case 0
                name = "L型"
            Case 1
                name = "T型"
            Case 2
                name = "十字型"
        End Select

        Return name
    End Function

    ''' <summary>
    ''' Finds the five layout families and fills the type caches, showing progress while it works.
    ''' </summary>
    Public Sub CheckMYCtype()
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc)
        collector.OfClass(GetType(Family))
        Dim eles As IList(Of Element) = collector.ToElements()

        Dim uploadfrm As New FormProgress()
        uploadfrm.StartProgress("正在加载马牙槎类型，请稍等...")
        ' The first scan matches families by exact name; when the document has any families, each
        ' of the five is then passed to CheckTypeCount and fetched again through the GeometryClass
        ' library's GetFamily, whose result replaces the match.
        If (eles IsNot Nothing AndAlso eles.Count <> 0) Then
            For Each ele As Family In eles
                If (Not ele.IsValidObject) Then
                    Continue For
                End If
                If (ele.Name = "CX-构造柱-一字型") Then
                    m_familyMYC_y = ele
                ElseIf (ele.Name = "CX-构造柱-单边型") Then
                    m_familyMYC_d = ele
                ElseIf (ele.Name = "CX-构造柱-L型") Then
                    m_familyMYC_l = ele
                ElseIf (ele.Name = "CX-构造柱-T型") Then
                    m_familyMYC_t = ele
                ElseIf (ele.Name = "CX-构造柱-十字型") Then
                    m_familyMYC_s = ele
                End If
            Next

            uploadfrm.SetProgressCPT("正在导入CX-构造柱-一字型", 20)
            CheckTypeCount(doc, "CX-构造柱-一字型")
            m_familyMYC_y = ComponentFunctionLib.GeometryClass.GetFamily(doc, "CX-构造柱-一字型")

            uploadfrm.SetProgressCPT("正在导入CX-构造柱-单边型", 40)
            CheckTypeCount(doc, "CX-构造柱-单边型")
            m_familyMYC_d = ComponentFunctionLib.GeometryClass.GetFamily(doc, "CX-构造柱-单边型")

            uploadfrm.SetProgressCPT("正在导入CX-构造柱-L型", 60)
            CheckTypeCount(doc, "CX-构造柱-L型")
            m_familyMYC_l = ComponentFunctionLib.GeometryClass.GetFamily(doc, "CX-构造柱-L型")

            uploadfrm.SetProgressCPT("正在导入CX-构造柱-T型", 80)
            CheckTypeCount(doc, "CX-构造柱-T型")
            m_familyMYC_t = ComponentFunctionLib.GeometryClass.GetFamily(doc, "CX-构造柱-T型")

            uploadfrm.SetProgressCPT("正在导入CX-构造柱-十字型", 100)
            CheckTypeCount(doc, "CX-构造柱-十字型")
            m_familyMYC_s = ComponentFunctionLib.GeometryClass.GetFamily(doc, "CX-构造柱-十字型")
        End If
        ' Each cache is built from whatever family ended up in its field.
        m_myc_y = GetFamilySymbols(m_familyMYC_y)
        m_myc_d = GetFamilySymbols(m_familyMYC_d)
        m_myc_l = GetFamilySymbols(m_familyMYC_l)
        m_myc_t = GetFamilySymbols(m_familyMYC_t)
        m_myc_s = GetFamilySymbols(m_familyMYC_s)

        If (uploadfrm IsNot Nothing) Then
            uploadfrm.EndProgress()
        End If
    End Sub

    ''' <summary>
    ''' Returns a column type named typeName in familyName with b and h set, or Nothing for a blank
    ''' name. With bAddSuffix a numbered name is always created, and otherwise an existing type of
    ''' that name is reused.
    ''' </summary>
    Public Shared Function NewColumnType_JX(doc As Document, familyName As String, typeName As String, B As Double, H As Double, Optional bAddSuffix As Boolean = False) As FamilySymbol
        If (typeName Is Nothing) Then Return Nothing
        typeName = Trim(typeName)
        If (typeName.Length = 0) Then Return Nothing

        ' Inside this class the unqualified call resolves to AutoMyc.GetFamily, which can load the
        ' family file from disk.
        Dim family As Family = GetFamily(doc, familyName)
        Dim newTypes As List(Of Element) = GetFamilySymbols(family)
        ' A family with no types is opened for editing, given one type (with a "1" suffix when
        ' bAddSuffix is set) and loaded back, so there is a type to duplicate below.
        If (newTypes.Count = 0) Then
            Dim editDoc As Document = doc.EditFamily(family)
            If (Not editDoc Is Nothing) Then
                Dim mgr As FamilyManager = editDoc.FamilyManager
                Dim typeName1 As String = typeName
                If (bAddSuffix) Then typeName1 &= "1"
                Dim t As New Transaction(editDoc, "Everything")
                t.Start()
                Dim newType As FamilyType = mgr.NewType(typeName1)
                t.Commit()

                Dim loadoptions As New ComponentFunctionLib.MeFamilyLoadOptions()
                family = editDoc.LoadFamily(doc, loadoptions)
            End If
            editDoc.Close(False)
            newTypes = GetFamilySymbols(family)
        End If
        ' Types are keyed by name in a VB Collection, whose key lookups ignore case.
        Dim testCol As New Collection()
        For Each t As FamilySymbol In newTypes
            If (testCol.Contains(t.Name) = False) Then
                If (testCol.Contains(t.Name) = False) Then
                    testCol.Add(t, t.Name)
                End If
            End If
        Next

        Dim dsEntity As Autodesk.Revit.DB.ExtensibleStorage.Entity = Nothing
        Dim newFamilySymbol As FamilySymbol = Nothing
        ' A suffix is added by starting at 1; for example, "GZ" becomes "GZ1", or "GZ2" if "GZ1"
        ' already exists.
        If (bAddSuffix) Then
            ElementTypeDuplicate(testCol, Nothing, newFamilySymbol, typeName, 1, "")
        Else
            If (testCol.Contains(typeName)) Then
                newFamilySymbol = testCol.Item(typeName)
            Else
                ' Collection indexes start at 1, so this duplicates the first type found.
                Dim t1 As FamilySymbol = testCol.Item(1)
                newFamilySymbol = t1.Duplicate(typeName)
            End If
        End If

        If (newFamilySymbol Is Nothing) Then
            Return Nothing
        Else
            Dim pB As Parameter = GetElemParameter(newFamilySymbol, "b")
            If (pB IsNot Nothing) Then pB.Set(B)
            Dim pH As Parameter = GetElemParameter(newFamilySymbol, "h")
            If (pH IsNot Nothing) Then pH.Set(H)

            ' If the new type has stored property data, ClearProperty is called on it before it is
            ' returned.
            dsEntity = GetPropertyEntity(newFamilySymbol)
            If (dsEntity IsNot Nothing) Then
                RevitLibIxreVik.RevitDBOClass.ClearProperty(newFamilySymbol)
            End If
            Return newFamilySymbol
        End If
    End Function

    ''' <summary>
    ''' Duplicates a type under name + num + dimension (just name when num is 0), increasing num by
    ''' recursion until the name is free in typeColl. typeColl must hold at least one type, because
    ''' its first item is the default source. A duplicate failure shows a message and leaves newType
    ''' unchanged.
    ''' </summary>
    Public Shared Sub ElementTypeDuplicate(typeColl As Collection, duplicateType As ElementType, ByRef newType As ElementType, name As String, Optional num As Integer = 0, Optional dimension As String = "")
        Dim newName As String = name
        If (num <> 0) Then newName = name & CStr(num) & dimension
        Dim firstType As ElementType = CType(typeColl.Item(1), ElementType)
        Dim bCreate As Boolean = True
        ' When the name is taken, the recursive call does the creation and this call skips it.
        If (typeColl.Contains(newName)) Then
            bCreate = False
            num += 1
            ElementTypeDuplicate(typeColl, duplicateType, newType, name, num, dimension)
        End If
        If (bCreate) Then
            If (duplicateType Is Nothing) Then duplicateType = firstType
            Try
                newType = duplicateType.Duplicate(newName)
            Catch ex As Exception
                MsgBox("类型创建失败，有重名！", MsgBoxStyle.OkOnly, "提示")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the family with exactly this name in the document; otherwise it loads it from a
    ''' file, or returns Nothing after showing a message.
    ''' </summary>
    Public Shared Function GetFamily(doc As Document, familyName As String) As Family
        Dim retval As Family = Nothing
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc)
        collector.OfClass(GetType(Family))
        Dim eles As IList(Of Element) = collector.ToElements()
        If (eles IsNot Nothing AndAlso eles.Count <> 0) Then
            For Each ele As Family In eles
                If (ele.Name = familyName) Then
                    retval = ele
                    Exit For
                End If
            Next
        End If
        If (retval Is Nothing) Then
            ' The file path is RFA\<Revit version number>\<familyName>.rfa under the folder of the
            ' running assembly, so each Revit version loads its own copy.
            Dim filefamilyname As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\RFA\" + doc.Application.VersionNumber + "\" + familyName + ".rfa"
            If (Dir(filefamilyname) = "") Then
                MsgBox("无法找到 " + familyName + ".rfa", MsgBoxStyle.OkOnly, "提示")
                Return Nothing
            End If
            ' LoadFamily sets retval through its output argument.
            doc.LoadFamily(filefamilyname, retval)
        End If
        Return retval
    End Function

End Class
