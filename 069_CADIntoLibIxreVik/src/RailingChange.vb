' Turns grouped CAD line and arc shapes into Revit railings on the active view's level, treating
' CAD coordinates as millimetres and dividing by 304.8 to get Revit's feet. Init stores the
' groups, the railing type name, the height and the offset. Recognition then reduces each group's
' overlapping or paired parallel edges to single centre curves and chains touching curves into
' paths with ConnectJoinRailingShape. It finds or duplicates the railing type and passes each path
' to DrawRailing. DrawRailing builds a CurveLoop, creates the railing, sets its offset and deletes
' existing railings whose path curves coincide with the new one, counting successes in
' RailingNumber.
Imports RebarChange
Imports CadLib
Imports RevitLibIxreVik
Imports RevitCPU.Revit
Imports Autodesk.Revit.DB
Imports GraphicsMathLib
Imports RevitGeometryLib
Imports Autodesk.Revit.DB.Architecture
Imports RevitCXConversionLib
Public Class RailingChange
    ''' <summary>
    ''' Each item in lineCol is itself a 1-based Collection of RailingLineShape objects forming one
    ''' group; arcCol holds groups of RailingArcShape objects in the same way.
    ''' </summary>
    Dim lineCol As New Collection
    Dim arcCol As New Collection
    Dim RailingName As String
    ''' <summary>
    ''' Height and offset are kept as text in millimetres: Recognition converts them with CDbl and
    ''' 304.8, while AddProperty and DrawRailing pass them to SetValueString.
    ''' </summary>
    Dim RailingHeight As String
    Dim offset As String
    ''' <summary>
    ''' Incremented once per railing that CreateRailing returns. It is never reset here, so repeated
    ''' Recognition calls on one instance keep adding to it.
    ''' </summary>
    Dim RailingNumber As Integer
    ''' <summary>
    ''' Must be called before Recognition, which reads every field set here.
    ''' </summary>
    Sub Init(ByVal lineCol As Collection, ByVal arcCol As Collection, ByVal RailingName As String, ByVal RailingHeight As String, ByVal offset As String)
        Me.lineCol = lineCol
        Me.arcCol = arcCol
        Me.RailingName = RailingName
        Me.RailingHeight = RailingHeight
        Me.offset = offset
    End Sub
    Function GetRailingNumber() As Integer
        Return RailingNumber
    End Function
    ''' <summary>
    ''' Order matters: groups are reduced to centre curves before chaining, so each chain sees one
    ''' curve per railing edge rather than both faces of a drawn rail.
    ''' </summary>
    Sub Recognition()
        Dim railingCurveShapeList As New List(Of RailingCurveShape)
        For Each ele As Collection In lineCol
            GetRailingLine(ele, railingCurveShapeList)
        Next
        For Each ele As Collection In arcCol
            GetRailingArc(ele, railingCurveShapeList)
        Next
        ' Consumes railingCurveShapeList; each shape ends up in exactly one chain.
        Dim collectList As List(Of RailingCurveClass) = ConnectJoinRailingShape(railingCurveShapeList)

        ' May return Nothing when no railing type exists. AddProperty then fails inside the Try
        ' below, and DrawRailing exits on a Nothing type.
        Dim curRailingType As RailingType = GetRailingType()
        ' The same Transaction object is started and committed several times below; the Finally
        ' commits whether or not the body threw.
        Dim tran As New Autodesk.Revit.DB.Transaction(m_doc, "Create Railing")
        Try
            tran.Start()
            AddProperty(curRailingType)
        Catch ex As Exception
        Finally
            tran.Commit()
        End Try
        Dim floorlevel As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim nextfloorlevel As Level = RevitCPUClass.GetNextFloorLevel(m_doc, floorlevel)
        Dim ViewHigh As Double
        ' Without both a level and the next level above, a 2100 mm storey height converted to feet
        ' is used instead of the elevation difference.
        If floorlevel Is Nothing OrElse nextfloorlevel Is Nothing Then
            ViewHigh = 2100 / 304.8
        Else
            ViewHigh = nextfloorlevel.Elevation - floorlevel.Elevation
        End If
        Try
            tran.Start()
            ' Passes the railing top (height plus offset) in feet; for example, height 1100 and
            ' offset 100 give 1200 / 304.8 ≈ 3.94.
            RevitCPUClass.SetViewPlan(4, (CDbl(RailingHeight) + CDbl(offset)) / 304.8, 0)
        Catch ex As Exception
        Finally
            tran.Commit()
        End Try

        ' Existing railings are collected once, before any new ones are drawn, so the overlap
        ' check in DeleExistInstanceByOver only tests railings that were present beforehand.
        Dim collector1 As New FilteredElementCollector(m_doc, m_doc.ActiveView.Id)
        Dim Railings As List(Of Element) = collector1.OfClass(GetType(Railing)).OfCategory(BuiltInCategory.OST_StairsRailing).ToList
        For i = 0 To collectList.Count - 1
            DrawRailing(collectList(i).CurveShape, curRailingType, Railings)
        Next
    End Sub
    ''' <summary>
    ''' Greedy chaining: seeds a chain with the first remaining shape, then grows it at both open
    ''' ends until no remaining shape touches either end. The seed and every attached shape are
    ''' removed from the input list, so the outer loop ends when the list is empty.
    ''' </summary>
    Private Function ConnectJoinRailingShape(railingCurveShapeList As List(Of RailingCurveShape)) As List(Of RailingCurveClass)
        Dim railCollenct As New List(Of RailingCurveClass)
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        ' i is never advanced; the list shrinks at index 0 each pass instead.
        Do While i <= railingCurveShapeList.Count - 1
            Dim railCurve As New RailingCurveClass
            Dim fShape As RailingCurveShape = railingCurveShapeList(i)
            railCurve.CurveShape.Add(fShape)
            railingCurveShapeList.RemoveAt(i)
            j = 0
            ' curPs and curPe are the chain's two open ends. Only these are tested against
            ' candidates; the curve at index j only drives how many rescans happen.
            Dim curPs As New PointDouble
            Dim curPe As New PointDouble
            fShape.GetBegEndPoint(curPs, curPe)
            Do While j <= railCurve.CurveShape.Count - 1
                Dim Curve1 As RailingCurveShape = Nothing
                If TypeOf railCurve.CurveShape(j) Is RailingLineShape Then
                    Curve1 = railCurve.CurveShape(j)
                ElseIf TypeOf railCurve.CurveShape(j) Is RailingArcShape Then
                    Curve1 = railCurve.CurveShape(j)
                End If
                Dim Cj01Ps As New PointDouble
                Dim Cj01Pe As New PointDouble
                Curve1.GetBegEndPoint(Cj01Ps, Cj01Pe)
                ComponentMath.OrderLine(Cj01Ps, Cj01Pe)
                Dim ang As Double = ComponentMath.GetLineAngle(Cj01Ps, Cj01Pe)
                Dim bm As Boolean = False
                k = 0
                Do While k <= railingCurveShapeList.Count - 1
                    Dim Curve2 As RailingCurveShape = Nothing
                    If TypeOf railingCurveShapeList(k) Is RailingLineShape Then
                        Curve2 = railingCurveShapeList(k)
                    ElseIf TypeOf railingCurveShapeList(k) Is RailingArcShape Then
                        Curve2 = railingCurveShapeList(k)
                    End If
                    Dim Cj02Ps As New PointDouble
                    Dim Cj02Pe As New PointDouble
                    Curve2.GetBegEndPoint(Cj02Ps, Cj02Pe)
                    ' Candidate ends are ordered before testing, so which end becomes the new open
                    ' end depends on OrderLine's ordering plus the match found.
                    ComponentMath.OrderLine(Cj02Ps, Cj02Pe)
                    Dim cAng As Double = GraphicsMathLib.ComponentMath.GetLineAngle(Cj02Ps, Cj02Pe)
                    Dim m As New PointDouble
                    If ComponentMath.IsSamePoint(curPs, Cj02Ps) Then
                        railCurve.CurveShape.Add(Curve2)
                        m = curPs
                        curPs = Cj02Pe
                        railingCurveShapeList.RemoveAt(k)
                        bm = True
                        Exit Do
                    End If
                    If ComponentMath.IsSamePoint(curPs, Cj02Pe) Then
                        railCurve.CurveShape.Add(Curve2)
                        m = curPs
                        curPs = Cj02Ps
                        railingCurveShapeList.RemoveAt(k)
                        bm = True
                        Exit Do
                    End If
                    If ComponentMath.IsSamePoint(curPe, Cj02Pe) Then
                        railCurve.CurveShape.Insert(0, Curve2)
                        m = curPe
                        curPe = Cj02Ps
                        railingCurveShapeList.RemoveAt(k)
                        bm = True
                        Exit Do
                    End If
                    If ComponentMath.IsSamePoint(curPe, Cj02Ps) Then
                        railCurve.CurveShape.Insert(0, Curve2)
                        m = curPe
                        curPe = Cj02Pe
                        railingCurveShapeList.RemoveAt(k)
                        bm = True
                        Exit Do
                    End If
                    k += 1
                Loop
                ' After any attachment the scan restarts from j = 0, because the new open end may
                ' now touch shapes that were skipped earlier. The chain closes once a full pass
                ' over its members finds nothing.
                If bm = True Then
                    j = 0
                Else
                    j += 1
                End If
            Loop
            railCollenct.Add(railCurve)
        Loop
        Return railCollenct
    End Function
    ''' <summary>
    ''' Builds one Revit railing from a chain. Each curve is turned so that it starts where the
    ''' previous one ended, because CurveLoop.Append requires contiguous curves. The last point
    ''' placed is tracked in polyline.
    ''' </summary>
    Private Sub DrawRailing(RailingCurveList As List(Of RailingCurveShape), rType As RailingType, Railings As List(Of Element))
        If rType Is Nothing Then Exit Sub
        Dim high As Double = 0

        Dim floorlevel As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim nextfloorlevel As Level = RevitFloorClass.GetNextFloorLevel(m_doc, floorlevel)

        ' Curves are placed at the storey height in feet, or at 3000 mm converted to feet when
        ' either level is missing.
        If floorlevel Is Nothing Or nextfloorlevel Is Nothing Then
            high = 3000 / 304.8
        Else
            high = nextfloorlevel.Elevation - floorlevel.Elevation
        End If

        Dim tran As New Autodesk.Revit.DB.Transaction(m_doc, "create line")
        Dim section As New Autodesk.Revit.DB.CurveLoop
        Dim polyline As PointDouble() = Nothing

        Dim newRailing As Railing = Nothing
        For i = 0 To RailingCurveList.Count - 1
            Dim lineobj As RailingLineShape = Nothing
            Dim ArcObj As RailingArcShape = Nothing
            If TypeOf RailingCurveList(i) Is RailingLineShape Then
                lineobj = RailingCurveList(i)
            ElseIf TypeOf RailingCurveList(i) Is RailingArcShape Then
                ArcObj = RailingCurveList(i)
            End If
            If lineobj IsNot Nothing Then
                Dim ps As New PointDouble
                Dim pe As New PointDouble
                lineobj.GetBegEndPoint(ps, pe)
                ComponentMath.OrderLine(ps, pe)
                ' For the first curve only, the neighbour at index 1 decides the direction: if
                ' this curve's start touches either end of the next curve, the ends are swapped so
                ' the shared point becomes this curve's end and the loop runs from the free end
                ' toward the chain.
                If polyline Is Nothing Then
                    If RailingCurveList.Count > 1 Then
                        Dim line01 As RailingLineShape = Nothing
                        Dim arc01 As RailingArcShape = Nothing
                        If TypeOf RailingCurveList(1) Is RailingLineShape Then
                            line01 = RailingCurveList(1)
                        ElseIf TypeOf RailingCurveList(1) Is RailingArcShape Then
                            arc01 = RailingCurveList(1)
                        End If
                        Dim line01ps As New PointDouble
                        Dim line01pe As New PointDouble
                        If line01 IsNot Nothing Then
                            line01.GetBegEndPoint(line01ps, line01pe)
                        ElseIf arc01 IsNot Nothing Then
                            arc01.GetBegEndPoint(line01ps, line01pe)
                        End If
                        ComponentMath.OrderLine(line01ps, line01pe)
                        If ComponentMath.IsSamePoint(ps, line01ps) OrElse ComponentMath.IsSamePoint(ps, line01pe) Then
                            Dim p1 As PointDouble = ps
                            ps = pe
                            pe = p1
                        End If
                    End If
                    ' polyline holds two points per placed curve; only its last element is read,
                    ' as the current loop end.
                    ReDim polyline(1)
                    polyline(polyline.Length - 2) = ps
                    polyline(polyline.Length - 1) = pe
                Else
                    ' If the new curve's end meets the loop end, the curve is reversed so that it
                    ' starts there. If its start meets, the start is snapped to the exact stored
                    ' point so both share identical coordinates.
                    If ComponentMath.IsSamePoint(polyline(polyline.Length - 1), pe) Then
                        Dim p1 As PointDouble = ps
                        ps = polyline(polyline.Length - 1)
                        pe = p1

                    ElseIf ComponentMath.IsSamePoint(polyline(polyline.Length - 1), ps) Then
                        ps = polyline(polyline.Length - 1)
                    End If
                    ReDim Preserve polyline(polyline.Length + 1)
                    polyline(polyline.Length - 2) = ps
                    polyline(polyline.Length - 1) = pe
                End If

                ' X and Y go from millimetres to feet; Z is the storey height computed above, not
                ' the CAD elevation.
                Dim sp As New Autodesk.Revit.DB.XYZ(ps.X / 304.8, ps.Y / 304.8, high)
                Dim ep As New Autodesk.Revit.DB.XYZ(pe.X / 304.8, pe.Y / 304.8, high)

                Dim revitLine As Autodesk.Revit.DB.Line = Nothing
                Try
                    tran.Start()
                    ' If CreateBound throws, for example for ends closer than Revit's minimum
                    ' curve length, revitLine stays Nothing and the curve is left out of the loop.
                    revitLine = Autodesk.Revit.DB.Line.CreateBound(sp, ep)
                Catch ex As Exception

                Finally
                    tran.Commit()
                End Try

                If revitLine IsNot Nothing Then
                    section.Append(revitLine)
                End If
            ElseIf ArcObj IsNot Nothing Then
                Dim ps As New PointDouble
                Dim pe As New PointDouble
                ArcObj.GetBegEndPoint(ps, pe)
                ComponentMath.OrderLine(ps, pe)
                If polyline Is Nothing Then
                    If RailingCurveList.Count > 1 Then
                        Dim line01 As RailingLineShape = Nothing
                        Dim arc01 As RailingArcShape = Nothing
                        If TypeOf RailingCurveList(1) Is RailingLineShape Then
                            line01 = RailingCurveList(1)
                        ElseIf TypeOf RailingCurveList(1) Is RailingArcShape Then
                            arc01 = RailingCurveList(1)
                        End If
                        Dim line01ps As New PointDouble
                        Dim line01pe As New PointDouble
                        If line01 IsNot Nothing Then
                            line01.GetBegEndPoint(line01ps, line01pe)
                        ElseIf arc01 IsNot Nothing Then
                            arc01.GetBegEndPoint(line01ps, line01pe)
                        End If
                        ComponentMath.OrderLine(line01ps, line01pe)
                        If ComponentMath.IsSamePoint(ps, line01ps) OrElse ComponentMath.IsSamePoint(ps, line01pe) Then
                            Dim p1 As PointDouble = ps
                            ps = pe
                            pe = p1
                        End If
                    End If
                    ReDim polyline(1)
                    polyline(polyline.Length - 2) = ps
                    polyline(polyline.Length - 1) = pe
                Else

                    If ComponentMath.IsSamePoint(polyline(polyline.Length - 1), pe) Then
                        Dim p1 As PointDouble = ps
                        ps = polyline(polyline.Length - 1)
                        pe = p1

                    ElseIf ComponentMath.IsSamePoint(polyline(polyline.Length - 1), ps) Then
                        ps = polyline(polyline.Length - 1)
                    End If
                    ReDim Preserve polyline(polyline.Length + 1)
                    polyline(polyline.Length - 2) = ps
                    polyline(polyline.Length - 1) = pe
                End If
                ' The midpoint at parameter 0.5 of the CAD arc is the third point Arc.Create needs
                ' to fix which side of the chord the arc bulges; start and end are the reoriented
                ' ps and pe.
                Dim midpt As PointDouble = ComponentMath.GetPointOnLineArc(ArcObj.arcObj, 0.5)
                Dim sp As New Autodesk.Revit.DB.XYZ(ps.X / 304.8, ps.Y / 304.8, high)
                Dim ep As New Autodesk.Revit.DB.XYZ(pe.X / 304.8, pe.Y / 304.8, high)
                Dim midppt As New Autodesk.Revit.DB.XYZ(midpt.X / 304.8, midpt.Y / 304.8, high)

                Dim revitArc As Autodesk.Revit.DB.Arc = Nothing
                Try
                    tran.Start()
                    revitArc = Autodesk.Revit.DB.Arc.Create(sp, ep, midppt)
                Catch ex As Exception

                Finally
                    tran.Commit()
                End Try

                If revitArc IsNot Nothing Then
                    section.Append(revitArc)
                End If

            End If
        Next

        newRailing = Nothing
        ' CreateRailing opens its own transaction and returns Nothing on an empty loop or a failed
        ' creation, in which case nothing further is done and RailingNumber is unchanged.
        newRailing = CreateRailing(section, rType, floorlevel)
        If newRailing IsNot Nothing Then
            Try
                tran.Start()
                ' The parameter is looked up by its display name and set from the offset text, so
                ' the text is parsed in the document's display units.
                newRailing.LookupParameter("底部偏移").SetValueString(offset)
            Catch ex As Exception
            Finally
                tran.Commit()
            End Try

            Try
                tran.Start()
                ' Runs inside this transaction because DeleExistInstanceByOver deletes elements
                ' but does not open a transaction itself.
                DeleExistInstanceByOver(newRailing, Railings)
            Catch ex As Exception

            Finally
                tran.Commit()
            End Try
            RailingNumber += 1
        End If

    End Sub
    ''' <summary>
    ''' Wraps RevitVersionClass.RailingCreate in its own transaction. Any exception is swallowed and
    ''' the transaction still commits, so the caller sees only a Nothing result.
    ''' </summary>
    Private Function CreateRailing(CurveLoop As Autodesk.Revit.DB.CurveLoop, RailingType As RailingType, baseLevel As Level) As Railing
        If CurveLoop Is Nothing Or CurveLoop.Count = 0 Then Return Nothing
        Dim newRailing As Railing = Nothing
        Dim tran As New Autodesk.Revit.DB.Transaction(m_doc, "create railing")
        Try
            tran.Start()

            newRailing = RevitLibIxreVik.RevitVersionClass.RailingCreate(m_doc, CurveLoop, RailingType, baseLevel)

        Catch ex As Exception

        Finally
            tran.Commit()

        End Try
        Return newRailing
    End Function


    ''' <summary>
    ''' 相同位置有标高相同的
    ''' </summary>
    ''' <param name="InstanceList">栏杆梁</param>
    ''' <param name="existList">已有栏杆</param>
    ''' <remarks></remarks>
    Public Shared Sub DeleExistInstanceByOver(ByVal InstanceList As Railing,
                                              ByRef existList As List(Of Element))
        ' For each path curve of the new railing, every existing railing whose path has a curve
        ' that is parallel, equal and lying on it is deleted and removed from existList. The
        ' removal also changes the caller's list, so later chains do not test railings already
        ' deleted.
        If InstanceList Is Nothing OrElse existList.Count = 0 Then Exit Sub
        Dim rCurves As IList(Of Curve) = InstanceList.GetPath
        Dim rCurve As Curve
        For Each rCurve In rCurves
            Dim pathCurve As Curve = rCurve
            If pathCurve Is Nothing Then Continue For
            Dim hh As Integer = 0
            ' hh is not advanced after a removal: the jump to Kk1 re-reads the same index, which
            ' now holds the next railing.
            Do While hh <= existList.Count - 1
                Dim leafari As Railing = existList(hh)
                Dim mCurves As IList(Of Curve) = leafari.GetPath
                Dim mCurve As Curve
                For Each mCurve In mCurves
                    Dim mline As Curve = Nothing
                    mline = mCurve
                    ' A Nothing curve skips the rest of this railing's path and moves on to the
                    ' next railing.
                    If mline Is Nothing Then
                        hh += 1
                        GoTo Kk1
                    End If
                    Dim bm As Boolean = False
                    ' Both checks must pass; a failed Delete leaves bm False, so the railing stays
                    ' in the list and its remaining curves are still tested.
                    If RevitGeometryLib.GeometryCalculation.IsParallelAndEqualLine(mline, pathCurve) = True Then
                        If RevitGeometryLib.GeometryCalculation.CurveOnCurve(mline, pathCurve, False) = True Then
                            Try
                                m_doc.Delete(leafari.Id)
                                existList.RemoveAt(hh)
                                bm = True
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                    If bm = True Then GoTo Kk1
                Next
                hh += 1
Kk1:        Loop
        Next
    End Sub

    ''' <summary>
    ''' Returns the railing type whose name equals RailingName (the last match if names repeat).
    ''' Otherwise it duplicates the first railing type in the document under that name.
    ''' </summary>
    Private Function GetRailingType() As Architecture.RailingType
        Dim collector As New FilteredElementCollector(m_doc)
        Dim types As ICollection(Of Element) = collector.OfClass(GetType(Architecture.RailingType)).ToElements
        Dim rtype As Architecture.RailingType = Nothing
        For Each tp As Architecture.RailingType In types
            If tp.Name = RailingName Then
                rtype = tp
            End If
        Next
        If rtype Is Nothing Then
            Dim tran As New Autodesk.Revit.DB.Transaction(m_doc, "Create RailingType")
            Try
                tran.Start()
                ' With no railing types at all, First throws, the exception is caught and Nothing
                ' is returned.
                rtype = CType(types.First, Architecture.RailingType).Duplicate(RailingName)
            Catch ex As Exception

            Finally
                tran.Commit()
            End Try
        End If
        Return rtype
    End Function
    ''' <summary>
    ''' Writes the railing height onto the type through the built-in parameter with that id, then
    ''' tags the type through SetCptTypeProperty.
    ''' </summary>
    Private Sub AddProperty(ByRef railType As RailingType)
        railType.Parameter(CType(-1150328, BuiltInParameter)).SetValueString(RailingHeight)
        RevitCPUClass.SetCptTypeProperty(railType, "栏杆")
    End Sub
    ''' <summary>
    ''' A single-line group passes through unchanged and an empty group adds nothing. Larger groups
    ''' are copied into an ArrayList so they can be sorted and pruned in place before merging.
    ''' </summary>
    Private Sub GetRailingLine(RailingCol As Collection, ByRef railingLineList As List(Of RailingCurveShape))
        If RailingCol.Count > 1 Then
            Dim al As New ArrayList
            Dim im As Integer = 0
            For im = 1 To RailingCol.Count
                al.Add(CType(RailingCol(im), RailingLineShape))
            Next
            ' Sorting first puts the top (or, for near-vertical lines, rightmost) line at index 0,
            ' which GetRailingByMergeParallelLine uses as its reference line.
            SortLine(al)
            ' Overlapping duplicates are removed before merging so that a duplicate is not paired
            ' with its own copy.
            OverLineGraphy(al)
            GetRailingByMergeParallelLine(al, railingLineList)
        ElseIf RailingCol.Count = 1 Then
            railingLineList.Add(CType(RailingCol(1), RailingLineShape))
        End If
    End Sub
    ''' <summary>
    ''' Same flow as GetRailingLine for arcs: sort by radius, drop overlapping arcs, then pair arcs
    ''' into mid-radius arcs.
    ''' </summary>
    Private Sub GetRailingArc(RailingCol As Collection, ByRef railingLineList As List(Of RailingCurveShape))
        If RailingCol.Count > 1 Then
            Dim Al As New ArrayList
            Dim im As Integer = 0
            For im = 1 To RailingCol.Count
                Al.Add(CType(RailingCol(im), RailingArcShape))
            Next
            SortArc(Al)
            OverArcGraphy(Al)
            GetRailingByMergeParallelLinArc(Al, railingLineList)
        ElseIf RailingCol.Count = 1 Then
            railingLineList.Add(CType(RailingCol(1), RailingArcShape))
        End If
    End Sub
    ''' <summary>
    ''' Takes grapList(0) as a reference and scans from the end toward index 1. The first line
    ''' closer than 151 units is merged with it into a centre line, and lines scanned before the
    ''' match are collected in Al. An unmatched reference is added alone; a single leftover is added
    ''' as it is, and more than one leftover is processed again recursively.
    ''' </summary>
    Private Sub GetRailingByMergeParallelLine(ByVal grapList As System.Collections.ArrayList, ByRef railingLineList As List(Of RailingCurveShape))
        Dim Al As New System.Collections.ArrayList
        Dim bm As Boolean = False
        Dim lineObjshape01 As RailingLineShape = grapList(0)
        Dim lineObj01 As CadLib.PolyLineBlock = lineObjshape01.lineObj
        For i = grapList.Count - 1 To 1 Step -1
            Dim lineObjshape02 As RailingLineShape = grapList(i)
            Dim lineObj02 As CadLib.PolyLineBlock = lineObjshape02.lineObj
            Dim dx As Double = ComponentMath.GetTwoObjDist(lineObj01, lineObj02)
            If dx < 151 Then
                railingLineList.Add(MergeToCentreLine(lineObj01, lineObj02))
                If Al.Count > 0 Then
                    Al = GetRailingByMergeParallelLine2(lineObj02, Al, railingLineList)
                End If
                bm = True
                Exit For
            Else
                ' With exactly two lines that are too far apart, both are kept as separate
                ' railings and the method returns at once.
                If grapList.Count = 2 Then
                    railingLineList.Add(lineObjshape01)
                    railingLineList.Add(lineObjshape02)
                    Exit Sub
                Else
                    Al.Add(lineObjshape02)
                End If
            End If
        Next
        If bm = False Then
            railingLineList.Add(lineObjshape01)
        End If
        If Al.Count = 1 Then
            railingLineList.Add(CType(Al(0), RailingLineShape))
        ElseIf Al.Count > 1 Then
            ' Terminates because Al never contains the reference line, so each call gets a
            ' strictly shorter list.
            Call GetRailingByMergeParallelLine(Al, railingLineList)
        End If
    End Sub
    ''' <summary>
    ''' Pairs lineObj1, which has already been merged once, with the first leftover closer than 151
    ''' units, scanning from the end. It returns the leftovers scanned before that match for further
    ''' processing.
    ''' </summary>
    Private Function GetRailingByMergeParallelLine2(lineObj1 As CadLib.PolyLineBlock, grapList As ArrayList, ByRef railingLineList As List(Of RailingCurveShape)) As ArrayList
        Dim Al As New ArrayList
        SortLine(grapList)
        For i = grapList.Count - 1 To 0 Step -1
            Dim lineObjshape02 As RailingLineShape = grapList(i)
            Dim lineObj02 As CadLib.PolyLineBlock = lineObjshape02.lineObj
            Dim dx As Double = ComponentMath.GetTwoObjDist(lineObj1, lineObj02)
            If dx < 151 Then
                railingLineList.Add(MergeToCentreLine(lineObj1, lineObj02))
                Exit For
            Else
                Al.Add(lineObjshape02)
            End If
        Next
        Return Al
    End Function
    ''' <summary>
    ''' The centre line of two close lines. The second line is taken in the first line's direction, and
    ''' ends are averaged in that order.
    ''' Example: (0,0)-(1000,0) and (0,100)-(1000,100) give (0,50)-(1000,50).
    ''' </summary>
    Private Function MergeToCentreLine(line1 As CadLib.PolyLineBlock, line2 As CadLib.PolyLineBlock) As RailingLineShape
        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble
        Dim q0 As CadLib.PointDouble = line2.ps(0)
        Dim q1 As CadLib.PointDouble = line2.ps(1)
        ' A negative dot product means line2 runs against line1, so its ends are swapped. Example:
        ' (0,0)-(1000,0) with (1000,100)-(0,100) gives a dot product of -1000000, so after the
        ' swap the result is (0,50)-(1000,50).
        If (q1.X - q0.X) * (line1.ps(1).X - line1.ps(0).X) + (q1.Y - q0.Y) * (line1.ps(1).Y - line1.ps(0).Y) < 0 Then
            q0 = line2.ps(1)
            q1 = line2.ps(0)
        End If
        pt1.X = (q0.X + line1.ps(0).X) / 2
        pt1.Y = (q0.Y + line1.ps(0).Y) / 2
        pt2.X = (q1.X + line1.ps(1).X) / 2
        pt2.Y = (q1.Y + line1.ps(1).Y) / 2
        Dim lineObj As GraphicsBlock = LayerObjectClass.ConstructGraphy(pt1, pt2)
        Dim lineShape As New RailingLineShape()
        lineShape.pt1 = pt1
        lineShape.pt2 = pt2
        lineShape.lineObj = lineObj
        Return lineShape
    End Function
    ''' <summary>
    ''' Arc counterpart of GetRailingByMergeParallelLine: grapList(0), the smallest radius after
    ''' SortArc, is the reference. Arcs that do not merge are collected and handled in the same way
    ''' as the leftover lines.
    ''' </summary>
    Private Sub GetRailingByMergeParallelLinArc(ByVal grapList As System.Collections.ArrayList, ByRef railingLineList As List(Of RailingCurveShape))
        Dim Al As New System.Collections.ArrayList

        Dim bm As Boolean = False
        Dim arcObjshape01 As RailingArcShape = grapList(0)
        Dim arcObj01 As CadLib.ArcBlock = arcObjshape01.arcObj
        Dim radius01 As Double = ComponentMath.GetRadiusByMbr(arcObj01.DblMbr)
        For i = grapList.Count - 1 To 1 Step -1
            Dim arcObjshape02 As RailingArcShape = grapList(i)
            Dim arcObj02 As CadLib.ArcBlock = arcObjshape02.arcObj
            Dim radius02 As Double = ComponentMath.GetRadiusByMbr(arcObj02.DblMbr)
            Dim d As Double = Math.Abs(radius01 - radius02)
            ' Arcs pair when their radii differ by less than 151 mm and ArcProjectionArc builds
            ' a merged arc, which needs a shared centre and overlapping spans.
            Dim arcShape As RailingArcShape = Nothing
            If d < 151 Then ArcProjectionArc(arcObjshape01, arcObjshape02, arcShape)
            If arcShape IsNot Nothing Then
                railingLineList.Add(arcShape)
                If Al.Count > 0 Then
                    Al = GetRailingByMergeParallelLinArc2(arcObjshape02, Al, railingLineList)
                End If
                bm = True
                Exit For
            Else
                ' With exactly two arcs that cannot merge, both are kept unchanged and the method
                ' returns.
                If grapList.Count = 2 Then
                    railingLineList.Add(arcObjshape01)
                    railingLineList.Add(arcObjshape02)
                    Exit Sub
                Else
                    Al.Add(arcObjshape02)
                End If
            End If
        Next
        If bm = False Then
            railingLineList.Add(arcObjshape01)
        End If
        If Al.Count = 1 Then
            railingLineList.Add(CType(Al(0), RailingArcShape))
        ElseIf Al.Count > 1 Then
            GetRailingByMergeParallelLinArc(Al, railingLineList)
        End If

    End Sub
    ''' <summary>
    ''' Tries to pair an already merged arc with one leftover arc, scanning from the end, and
    ''' returns the arcs scanned before the match.
    ''' </summary>
    Private Function GetRailingByMergeParallelLinArc2(ArcShape1 As RailingArcShape, grapList As ArrayList, ByRef railingLineList As List(Of RailingCurveShape)) As ArrayList
        Dim Al As New ArrayList
        Dim arcObj01 As ArcBlock = ArcShape1.arcObj
        Dim radius01 As Double = ComponentMath.GetRadiusByMbr(arcObj01.DblMbr)
        For i = grapList.Count - 1 To 0 Step -1
            Dim arcObjshape02 As RailingArcShape = grapList(i)
            Dim arcObj02 As CadLib.ArcBlock = arcObjshape02.arcObj
            Dim radius02 As Double = ComponentMath.GetRadiusByMbr(arcObj02.DblMbr)
            Dim d As Double = Math.Abs(radius01 - radius02)
            Dim arcShape As RailingArcShape = Nothing
            If d < 151 Then ArcProjectionArc(ArcShape1, arcObjshape02, arcShape)
            If arcShape IsNot Nothing Then
                railingLineList.Add(arcShape)
                Exit For
            Else
                Al.Add(arcObjshape02)
            End If
        Next
        Return Al
    End Function
    ''' <summary>
    ''' A selection-style pass that moves the line with the largest start Y (or the largest start X
    ''' when line i is within 1 degree of vertical) to each position i, so the order is descending.
    ''' It also orders the pt1 and pt2 fields of each placed line through OrderClass.PtOrder.
    ''' </summary>
    Private Sub SortLine(ByVal Graphicslist As System.Collections.ArrayList)
        If Graphicslist Is Nothing Then Exit Sub
        If Graphicslist.Count = 1 Then Exit Sub
        For i = 0 To Graphicslist.Count - 2
            Dim pt01 As CadLib.PointDouble = CType(Graphicslist(i), RailingLineShape).lineObj.ps(0)
            Dim pt02 As CadLib.PointDouble = CType(Graphicslist(i), RailingLineShape).lineObj.ps(1)
            Dim ang As Double = ComponentMath.GetLineAngle(pt01, pt02)
            For j = i + 1 To Graphicslist.Count - 1
                Dim pt11 As CadLib.PointDouble = CType(Graphicslist(j), RailingLineShape).lineObj.ps(0)
                Dim pt12 As CadLib.PointDouble = CType(Graphicslist(j), RailingLineShape).lineObj.ps(1)
                ' ang is taken from the line at i before any swap within this pass; the X-or-Y
                ' choice is made from that angle.
                If Math.Abs(ang - 90) < 1 Or Math.Abs(ang - 270) < 1 Then
                    If pt11.X > pt01.X Then
                        Dim p As Object = Graphicslist(i)
                        Graphicslist(i) = Graphicslist(j)
                        Graphicslist(j) = p
                        pt01 = CType(Graphicslist(i), RailingLineShape).lineObj.ps(0)
                        pt02 = CType(Graphicslist(i), RailingLineShape).lineObj.ps(1)
                    End If
                Else
                    If pt11.Y > pt01.Y Then
                        Dim p As Object = Graphicslist(i)
                        Graphicslist(i) = Graphicslist(j)
                        Graphicslist(j) = p
                        pt01 = CType(Graphicslist(i), RailingLineShape).lineObj.ps(0)
                        pt02 = CType(Graphicslist(i), RailingLineShape).lineObj.ps(1)
                    End If
                End If
            Next
            Dim lineSHape As RailingLineShape = Graphicslist(i)
            OrderClass.PtOrder(lineSHape.pt1, lineSHape.pt2)
            Graphicslist(i) = lineSHape
        Next
    End Sub
    ''' <summary>
    ''' Orders arcs by ascending radius: Radius01 follows each swap so it always holds the radius of
    ''' the current smallest arc at position i.
    ''' </summary>
    Private Sub SortArc(ByVal Graphicslist As System.Collections.ArrayList)
        If Graphicslist Is Nothing Then Exit Sub
        If Graphicslist.Count = 1 Then Exit Sub
        For i = 0 To Graphicslist.Count - 2
            Dim arcObj01 As CadLib.ArcBlock = CType(Graphicslist(i), RailingArcShape).arcObj
            Dim Radius01 As Double = ComponentMath.GetRadiusByMbr(arcObj01.DblMbr)
            For j = i + 1 To Graphicslist.Count - 1
                Dim arcObj02 As CadLib.ArcBlock = CType(Graphicslist(j), RailingArcShape).arcObj
                Dim Radius02 As Double = ComponentMath.GetRadiusByMbr(arcObj02.DblMbr)
                If Radius01 > Radius02 Then
                    Dim p As Object = Graphicslist(i)
                    Graphicslist(i) = Graphicslist(j)
                    Graphicslist(j) = p
                    Radius01 = Radius02
                End If
            Next
        Next
    End Sub
    '圆弧投影到圆弧,并返回投影后的圆
    Private Function ArcProjectionArc(arc0 As RailingArcShape, arc1 As RailingArcShape, ByRef arc2 As RailingArcShape) As Boolean
        ' Only concentric arcs can merge, and the overlap test compares both angular spans on
        ' arc0's circle. Callers rely on arc2 staying Nothing when False is returned, not on the
        ' return value.
        If (ComponentMath.IsSamePoint(arc0.OriginPt, arc1.OriginPt) = False) Then
            Return False
        End If
        If (ComponentMath.IsArcAtArc(arc0.OriginPt, arc0.Radius, arc0.StartAngle, arc0.EndAngle, arc0.OriginPt, arc0.Radius, arc1.StartAngle, arc1.EndAngle) = False) Then
            Return False
        End If
        arc2 = New RailingArcShape()
        arc2.OriginPt = arc0.OriginPt
        ' The merged arc sits at the mean radius, for example (1000 + 1100) / 2 = 1050, and spans
        ' the union of both angle ranges.
        arc2.Radius = (arc0.Radius + arc1.Radius) / 2

        GetMaxARC(arc0.StartAngle, arc0.EndAngle, arc1.StartAngle, arc1.EndAngle, arc2.StartAngle, arc2.EndAngle)

        Dim Ms As New MBRDoubleVar()
        ' The square bounding box of the merged circle is used so that GetEllipseAnglePTDbl yields
        ' points on that circle at the start and end angles.
        Ms.XMin = arc2.OriginPt.X - arc2.Radius
        Ms.YMin = arc2.OriginPt.Y - arc2.Radius
        Ms.XMax = arc2.OriginPt.X + arc2.Radius
        Ms.YMax = arc2.OriginPt.Y + arc2.Radius

        Dim pt1 As PointDouble = MathClass.GetEllipseAnglePTDbl(Ms, arc2.StartAngle)
        Dim pt2 As PointDouble = MathClass.GetEllipseAnglePTDbl(Ms, arc2.EndAngle)
        arc2.pt1 = pt1
        arc2.pt2 = pt2
        Dim midpt As PointDouble = GraphicsMathLib.ComponentMath.GetPointOnLineArc(arc1.arcObj, 0.5)
        Dim arcObj As CadLib.ArcBlock = LayerObjectClass.ConstructGraphy1(arc2.OriginPt, arc2.Radius, pt1, pt2, midpt)
        arc2.arcObj = arcObj
        Return True
    End Function

    '获取最大的圆弧
    Private Sub GetMaxARC(startAng0 As Double, endAng0 As Double, startAng1 As Double, endAng1 As Double, ByRef MaxStart As Double, ByRef MaxEnd As Double)
        ' Angles are in degrees. The start becomes arc1's start when arc1 starts before arc0 along
        ' the sweep, and the end is whichever end lies farther from that start. Example: 10→80 and
        ' 50→120 give a span of 70 and a sweep of 30 to 80, so MaxStart is 10; then 70 < 110, so
        ' MaxEnd is 120.
        Dim DetaEnd As Double = endAng0 - startAng0
        Dim DetaStart As Double = endAng0 - startAng1
        DetaEnd = DetaEnd Mod 360
        DetaStart = DetaStart Mod 360
        If (DetaEnd < 0) Then
            DetaEnd = DetaEnd + 360
        End If
        If (DetaStart < 0) Then
            DetaStart = DetaStart + 360
        End If
        If (DetaEnd < DetaStart) Then
            MaxStart = startAng1
        Else
            MaxStart = startAng0
        End If

        DetaEnd = endAng0 - MaxStart
        DetaStart = endAng1 - MaxStart
        DetaEnd = DetaEnd Mod 360
        DetaStart = DetaStart Mod 360
        If (DetaEnd < 0) Then
            DetaEnd = DetaEnd + 360
        End If
        If (DetaStart < 0) Then
            DetaStart = DetaStart + 360
        End If
        If (DetaEnd < DetaStart) Then
            MaxEnd = endAng1
        Else
            MaxEnd = endAng0
        End If
        ' Keeps the end above the start for spans that cross 0 degrees: 300→350 with 340→20 gives
        ' MaxStart 300 and MaxEnd 20, which becomes 380.
        If (MaxEnd < MaxStart) Then
            MaxEnd = MaxEnd + 360
        End If
    End Sub
    '消除重合线
    Private Sub OverLineGraphy(ByRef lineList As System.Collections.ArrayList)
        ' For every overlapping pair the shorter line is removed, and on equal lengths the one at
        ' i is removed. After any removal the pass restarts from the same i, since either the
        ' current line has changed or it must be checked against the lines that follow.
        Dim i, j As Integer
        Dim ovBool As Boolean = False
        i = 0
        Do While i <= lineList.Count - 1
            ovBool = False
            Dim g_poly1 As CadLib.PolyLineBlock = CType(lineList(i), RailingLineShape).lineObj
            Dim ps1 As New CadLib.PointDouble
            Dim pe1 As New CadLib.PointDouble
            g_poly1.GetBegEndPoint(ps1, pe1)
            j = i + 1
            Do While j <= lineList.Count - 1
                Dim g_poly2 As CadLib.PolyLineBlock = CType(lineList(j), RailingLineShape).lineObj
                If Not OverlayClass.IsOverLineGraphy(g_poly1, g_poly2) Then
                    j += 1
                Else
                    ovBool = True
                    If g_poly1.CalcLen() > g_poly2.CalcLen() Then
                        lineList.RemoveAt(j)
                    Else
                        lineList.RemoveAt(i)
                    End If
                    Exit Do
                End If
            Loop
            If ovBool Then
                '不执行i+1循环，继续本次循环
            Else
                i += 1
            End If
        Loop
    End Sub
    '消除重合圆弧
    Private Sub OverArcGraphy(ByRef lineList As System.Collections.ArrayList)
        ' Same pruning as OverLineGraphy for arcs, keeping the arc with the larger CalcArea result
        ' and removing the one at i on a tie.
        Dim i, j As Integer
        Dim ovBool As Boolean = False
        i = 0
        Do While i <= lineList.Count - 1
            ovBool = False
            Dim Arc1 As CadLib.ArcBlock = CType(lineList(i), RailingArcShape).arcObj
            j = i + 1
            Do While j <= lineList.Count - 1
                Dim Arc2 As CadLib.ArcBlock = CType(lineList(j), RailingArcShape).arcObj
                If Not OverlayClass.IsOverLineGraphy(Arc1, Arc2) Then
                    j += 1
                Else
                    ovBool = True
                    If Arc1.CalcArea() > Arc2.CalcArea() Then
                        lineList.RemoveAt(j)
                    Else
                        lineList.RemoveAt(i)
                    End If
                    Exit Do
                End If
            Loop

            If ovBool Then
                '不执行i+1循环，继续本次循环
            Else
                i += 1
            End If
        Loop
    End Sub
End Class
