' Computes the deductible area of holes in a Revit slab element, and builds a perimeter total and
' a readable formula for those holes; it also gives helpers for slab slope. GetBoardHoleArea gets
' the hole outlines, keeps those fully inside the board outline and above a size limit, and
' subtracts overlaps with items already listed in a caller-owned collection. It then adds itself
' to that collection, so repeated calls share one record of counted regions. GetTipBoardAngle
' sorts three 3D points by height with sort and returns a slope angle in degrees. GetBoardXS turns
' the bottom-face tilt into an area factor, and GetBoardTopEdge returns the first edge group of a
' board.
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports CadLib
Imports GraphicsMathLib
Imports CptLib
Imports Func
Imports System.Math
Imports LockClass.SecurityLock
Imports GLOBEFORE9

Partial Public Class BoardClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Returns the summed area of qualifying holes and appends each hole's edge length to perimeter
    ''' and its text to formula. Both are ByRef and keep what the caller passed in.
    ''' colPoleWallGirderAreaParam is also ByRef: it is read for overlaps, grows by one record per
    ''' qualifying hole, and is replaced by a new collection when it arrives as Nothing or empty.
    ''' </summary>
    Public Function GetBoardHoleArea(ByVal doc As Document,
                                   ByVal app As Application,
                                   ByVal elem As Element,
                                   ByVal condition As Double,
                                   ByVal boardObj As GraphicsBlock,
                                   ByRef colPoleWallGirderAreaParam As Collection,
                                   ByRef formula As String, ByRef perimeter As Double) As Double
        Const SearchName = "BoardHole"
        ' The hole outlines come from elem. When none are found, the method returns 0 and leaves
        ' formula and perimeter exactly as passed in.
        Dim bs() As GraphicsBlock = GetBoardHoleObjs(doc, app, elem)

        Dim TotalArea As Double = 0

        If Not bs Is Nothing AndAlso bs.Length > 0 Then
            For Each b As GraphicsBlock In bs
                ' Only holes lying entirely inside the board outline boardObj are counted. A hole
                ' that crosses the board edge is skipped for area, perimeter and formula alike.
                If LayerObjectClass.IsFullContain(boardObj, b) Then
                    Dim area As Double = CTDbl(b.CalcArea)
                    ' The size limit is condition scaled by 1000 squared. For example, condition
                    ' 0.3 gives a limit of 300000, so a hole whose area is 250000 is ignored, and
                    ' so is one exactly at the limit.
                    If area > condition * 1000 * 1000 Then
                        ' The shared collection already holds items counted earlier. In that case
                        ' this hole's area is reduced by its overlap with them, so the same region
                        ' is not counted twice.
                        If Not colPoleWallGirderAreaParam Is Nothing AndAlso colPoleWallGirderAreaParam.Count > 0 Then
                            Dim tempOverJoistClass As New OverObjClass
                            tempOverJoistClass.obj = b
                            tempOverJoistClass.id = curEle.Id.IntegerValue
                            tempOverJoistClass.upHeight = UpHeight
                            tempOverJoistClass.downHeight = DownHeight
                            Dim SameCon As New Collection

                            ' Gathers the recorded items that overlap this hole but are not fully
                            ' inside it. These candidates are handed to GetOverObjWithoutRepeat
                            ' together with the new hole record.
                            For Each polewallGirderClass As OverObjClass In colPoleWallGirderAreaParam
                                If OverlayClass.IsOverGraphy1(b, polewallGirderClass.obj) Then
                                    If Not LayerObjectClass.IsFullContain(b, polewallGirderClass.obj) Then
                                        SameCon.Add(polewallGirderClass)
                                    End If
                                End If
                            Next
                            Dim DelRepCol As Collection = Nothing
                            GetOverObjWithoutRepeat(tempOverJoistClass, Nothing, Nothing, SameCon, DelRepCol)
                            Dim IntSecArea As Double = 0
                            If Not DelRepCol Is Nothing AndAlso DelRepCol.Count > 0 Then
                                Dim DelRepColCount As Integer = DelRepCol.Count
                                ' Collection items are read from index 1. Only entries with a
                                ' non-zero id add their area to the amount deducted from this
                                ' hole.
                                For i = 1 To DelRepColCount
                                    Dim Cls As OverObjClass = DelRepCol.Item(i)
                                    If Not IsDBNull(Cls.id) AndAlso Cls.id <> 0 Then
                                        IntSecArea += Cls.obj.CalcArea()
                                    End If
                                Next
                            End If
                            ' Only a positive remainder is added. For example, a hole of area
                            ' 2000000 with 500000 of overlap adds 1500000, while an overlap equal
                            ' to or larger than the hole adds nothing.
                            If b.CalcArea() - IntSecArea > 0 Then
                                TotalArea += b.CalcArea() - IntSecArea
                            End If
                            ' The hole is recorded after its own deduction, so later holes and
                            ' later calls subtract it but it is never subtracted from itself.
                            colPoleWallGirderAreaParam.Add(tempOverJoistClass)
                        Else
                            ' With nothing recorded yet, a new collection is created, which the
                            ' caller receives through ByRef. The full hole area is counted with no
                            ' deduction.
                            colPoleWallGirderAreaParam = New Collection
                            Dim tempOverJoistClass As New OverObjClass
                            tempOverJoistClass.obj = b
                            tempOverJoistClass.id = curEle.Id.IntegerValue
                            tempOverJoistClass.upHeight = UpHeight
                            tempOverJoistClass.downHeight = DownHeight
                            colPoleWallGirderAreaParam.Add(tempOverJoistClass)
                            TotalArea += b.CalcArea
                        End If
                        ' The perimeter and formula text are added for every hole that passed the
                        ' containment and size tests, even when its area was fully deducted above.
                        If TypeOf b Is PolyLineBlock Then
                            Dim plb As PolyLineBlock = CType(b, PolyLineBlock)
                            ' A four-point polyline takes the general text form: the hole length
                            ' divided by 1000, then the PerimeterWideFrom text, Ply divided by
                            ' 1000, and the Ply text. For example, a length of 4000 is written as
                            ' 4.
                            If plb.ps.Length = 4 Then
                                Dim holeLen As Double = CTDbl(b.CalcLen)
                                perimeter = perimeter + holeLen
                                formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                            ElseIf plb.ps.Length = 5 Then
                                Dim jiaodu(3) As Double
                                Dim m As Integer = 0
                                ' Stores the direction angle of each of the four segments ps(m) to
                                ' ps(m+1), for m from 0 to 3. This needs all five points.
                                Do
                                    jiaodu(m) = GraphicsMathLib.ComponentMath.GetLineAngle(CType(b, PolyLineBlock).ps(m), CType(b, PolyLineBlock).ps(m + 1))
                                    m = m + 1
                                Loop Until m > 3
                                ' When segments 0 and 2 have matching angles, A and lenB are their
                                ' lengths, D is the length of segment 1, and C is the distance
                                ' from ps(2) to the line through segment 0.
                                If GraphicsMathLib.ComponentMath.IsSameAngle(jiaodu(0), jiaodu(2)) Then
                                    Dim A As Double = GraphicsMathLib.ComponentMath.CalcDistance(CType(b, PolyLineBlock).ps(0), CType(b, PolyLineBlock).ps(1))
                                    Dim lenB As Double = GraphicsMathLib.ComponentMath.CalcDistance(CType(b, PolyLineBlock).ps(2), CType(b, PolyLineBlock).ps(3))
                                    Dim C As Double = GraphicsMathLib.ComponentMath.GetPtToLine(CType(b, PolyLineBlock).ps(0), CType(b, PolyLineBlock).ps(1), CType(b, PolyLineBlock).ps(2))
                                    Dim D As Double = GraphicsMathLib.ComponentMath.CalcDistance(CType(b, PolyLineBlock).ps(1), CType(b, PolyLineBlock).ps(2))
                                    ' Opposite sides must agree within 0.1, and the distance C
                                    ' must match side D within 0.1. For example, A=2000,
                                    ' lenB=2000, C=1000 and D=1000 pass, giving text built from 2
                                    ' and 1.
                                    If Abs(A - lenB) < 0.1 AndAlso Abs(C - D) < 0.1 Then
                                        ' This form writes the side A and the distance C instead
                                        ' of the total length, but perimeter still grows by the
                                        ' full CalcLen of the hole.
                                        formula = formula + GetRevitStringByKey("Perimeter") + Convert.ToString(CTDbl(A / 1000)) + GetRevitStringByKey("Ply") + Convert.ToString(CTDbl(C / 1000)) + GetRevitStringByKey("DeductPerimeter") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                        Dim holeLen As Double = CTDbl(b.CalcLen)
                                        perimeter = perimeter + holeLen
                                    Else
                                        Dim holeLen As Double = CTDbl(b.CalcLen)
                                        perimeter = perimeter + holeLen
                                        formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                    End If
                                ElseIf GraphicsMathLib.ComponentMath.IsSameAngle(jiaodu(1), jiaodu(3)) Then
                                    Dim A As Double = GraphicsMathLib.ComponentMath.CalcDistance(CType(b, PolyLineBlock).ps(1), CType(b, PolyLineBlock).ps(2))
                                    Dim lenB As Double = GraphicsMathLib.ComponentMath.CalcDistance(CType(b, PolyLineBlock).ps(3), CType(b, PolyLineBlock).ps(4))
                                    Dim C As Double = GraphicsMathLib.ComponentMath.GetPtToLine(CType(b, PolyLineBlock).ps(1), CType(b, PolyLineBlock).ps(2), CType(b, PolyLineBlock).ps(3))
                                    Dim D As Double = GraphicsMathLib.ComponentMath.CalcDistance(CType(b, PolyLineBlock).ps(2), CType(b, PolyLineBlock).ps(3))
                                    If Abs(A - lenB) < 0.1 AndAlso Abs(C - D) < 0.1 Then
                                        formula = formula + GetRevitStringByKey("Perimeter") + Convert.ToString(CTDbl(A / 1000)) + GetRevitStringByKey("Ply") + Convert.ToString(CTDbl(C / 1000)) + GetRevitStringByKey("DeductPerimeter") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                        Dim holeLen As Double = CTDbl(b.CalcLen)
                                        perimeter = perimeter + holeLen
                                    Else
                                        Dim holeLen As Double = CTDbl(b.CalcLen)
                                        perimeter = perimeter + holeLen
                                        formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                    End If
                                Else
                                    ' The segment angles matched in neither pairing, so the hole
                                    ' falls back to the general length text.
                                    Dim holeLen As Double = CTDbl(b.CalcLen)
                                    perimeter = perimeter + holeLen
                                    formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                End If
                            Else
                                ' Polylines with a point count other than four or five always use
                                ' the general length text.
                                Dim holeLen As Double = CTDbl(b.CalcLen)
                                perimeter = perimeter + holeLen
                                formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                            End If
                        ElseIf TypeOf b Is UnionBlock Then
                            Dim UnionBlock As UnionBlock = CType(b, UnionBlock)
                            ' Members of UnionBlock.data are read from index 1. With two members,
                            ' every mix of arc and non-arc members ends in the general length
                            ' text.
                            If UnionBlock.data.Count = 2 Then
                                Dim b1 As GraphicsBlock = DirectCast(UnionBlock.data(1), GraphicsBlock)
                                Dim b2 As GraphicsBlock = DirectCast(UnionBlock.data(2), GraphicsBlock)
                                If TypeOf b1 Is ArcBlock Then
                                    If TypeOf b2 Is ArcBlock Then
                                        Dim holeLen As Double = CTDbl(b.CalcLen)
                                        perimeter = perimeter + holeLen
                                        formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                    Else
                                        Dim arcBlk As GraphicsBlock = CType(b1, GraphicsBlock)
                                        Dim ArcCenterPt As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(arcBlk.DblMbr)
                                        Dim Radius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(arcBlk.DblMbr)
                                        Dim EndAng As Double = CType(arcBlk, ArcBlock).EndAng
                                        Dim StartAng As Double = CType(arcBlk, ArcBlock).StartAng
                                        Dim holeLen As Double = CTDbl(b.CalcLen)
                                        perimeter = perimeter + holeLen
                                        formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                    End If
                                Else
                                    If TypeOf b2 Is ArcBlock Then
                                        Dim ArcCenterPt As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(b2.DblMbr)
                                        Dim Radius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(b2.DblMbr)
                                        Dim EndAng As Double = CType(b2, ArcBlock).EndAng
                                        Dim StartAng As Double = CType(b2, ArcBlock).StartAng
                                        Dim holeLen As Double = CTDbl(b.CalcLen)
                                        perimeter = perimeter + holeLen
                                        formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                    Else
                                        Dim holeLen As Double = CTDbl(b.CalcLen)
                                        perimeter = perimeter + holeLen
                                        formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                    End If
                                End If
                            ElseIf UnionBlock.data.Count = 3 Then
                                Dim A As New PointDouble
                                Dim ptB As New PointDouble
                                Dim C As New PointDouble
                                Dim k As Integer = 0
                                Dim ArcCount As Integer = 0
                                Dim count As Integer = UnionBlock.data.Count
                                k = 1
                                ' Counts the arc members. The first non-arc member gives the
                                ' endpoints A and ptB, provided it is member 1.
                                Do Until k > count
                                    If TypeOf UnionBlock.data(k) Is ArcBlock Then
                                        ArcCount = ArcCount + 1
                                    Else
                                        If k = 1 Then
                                            DirectCast(UnionBlock.data(k), GraphicsBlock).GetBegEndPoint(A, ptB)
                                        ElseIf k = 2 Then

                                            Dim D As New PointDouble
                                            Dim E As New PointDouble
                                            DirectCast(UnionBlock.data(k), GraphicsBlock).GetBegEndPoint(D, E)
                                            ' Member 2's endpoint that touches neither A nor ptB
                                            ' is taken as C, the third corner. For example, if D
                                            ' equals ptB, then C is set to E.
                                            If GraphicsMathLib.ComponentMath.IsSamePoint(D, A) Or GraphicsMathLib.ComponentMath.IsSamePoint(D, ptB) Then
                                                C = E
                                            Else
                                                C = D
                                            End If
                                        End If
                                    End If
                                    k = k + 1
                                Loop
                                ' With any arc present, or with none, the hole's CalcLen is added
                                ' and the general length text is appended.
                                If ArcCount > 0 Then
                                    If ArcCount = 1 Then
                                        Dim holeLen As Double = CTDbl(b.CalcLen)
                                        perimeter = perimeter + holeLen
                                        formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                    Else
                                        Dim holeLen As Double = CTDbl(b.CalcLen)
                                        perimeter = perimeter + holeLen
                                        formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                    End If
                                Else
                                    Dim I As Double = GraphicsMathLib.ComponentMath.CalcDistance(A, ptB)
                                    Dim D As Double = GraphicsMathLib.ComponentMath.GetPtToLine(A, ptB, C)
                                    Dim holeLen As Double = CTDbl(b.CalcLen)
                                    perimeter = perimeter + holeLen
                                    formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                End If
                            ElseIf UnionBlock.data.Count = 4 Then
                                Dim union As UnionBlock = CType(b, UnionBlock)
                                Dim jiaodu(3) As Double
                                Dim m As Integer = 0
                                Dim ArcCount As Integer = 0
                                m = 0
                                ' Reads the direction angle of members 1 to 4 in turn. The loop
                                ' stops early at the first arc, which leaves m at 3 or below.
                                Do
                                    Dim subB As GraphicsBlock = CType(union.data(m + 1), GraphicsBlock)
                                    If TypeOf subB Is ArcBlock Then
                                        Exit Do
                                    Else
                                        Dim pt1 As PointDouble, pt2 As PointDouble
                                        subB.GetBegEndPoint(pt1, pt2)
                                        jiaodu(m) = GraphicsMathLib.ComponentMath.GetLineAngle(pt1, pt2)
                                    End If
                                    m = m + 1
                                Loop Until m > 3
                                ' An m of 3 or less means an arc was met, so the test on opposite
                                ' sides is skipped.
                                If m <= 3 Then
                                    Dim holeLen As Double = CTDbl(b.CalcLen)
                                    perimeter = perimeter + holeLen
                                    formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                Else
                                    If GraphicsMathLib.ComponentMath.IsSameAngle(jiaodu(0), jiaodu(2)) Then
                                        Dim A As Double = DirectCast(union.data(1), GraphicsBlock).CalcLen
                                        Dim lenB As Double = DirectCast(union.data(3), GraphicsBlock).CalcLen

                                        Dim G As New PointDouble
                                        Dim H As New PointDouble
                                        DirectCast(union.data(1), GraphicsBlock).GetBegEndPoint(G, H)
                                        Dim I As New PointDouble
                                        Dim J As New PointDouble
                                        DirectCast(union.data(3), GraphicsBlock).GetBegEndPoint(I, J)
                                        ' C is the distance from the start of member 3 to the line
                                        ' through member 1. It is compared with the length of
                                        ' member 2, just as the five-point polyline case compares
                                        ' with its middle side.
                                        Dim C As Double = GraphicsMathLib.ComponentMath.GetPtToLine(G, H, I)
                                        Dim D As Double = DirectCast(union.data(2), GraphicsBlock).CalcLen
                                        If Abs(A - lenB) < 0.1 AndAlso Abs(C - D) < 0.1 Then
                                            formula = formula + GetRevitStringByKey("Perimeter") + Convert.ToString(CTDbl(A / 1000)) + GetRevitStringByKey("Ply") + Convert.ToString(CTDbl(C / 1000)) + GetRevitStringByKey("DeductPerimeter") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                            Dim holeLen As Double = CTDbl(b.CalcLen)
                                            perimeter = perimeter + holeLen
                                        Else
                                            Dim holeLen As Double = CTDbl(b.CalcLen)
                                            perimeter = perimeter + holeLen
                                            formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                        End If
                                    ElseIf GraphicsMathLib.ComponentMath.IsSameAngle(jiaodu(1), jiaodu(3)) Then
                                        Dim A As Double = DirectCast(union.data(2), GraphicsBlock).CalcLen
                                        Dim lenB As Double = DirectCast(union.data(4), GraphicsBlock).CalcLen

                                        Dim G As New PointDouble
                                        Dim H As New PointDouble
                                        DirectCast(union.data(2), GraphicsBlock).GetBegEndPoint(G, H)
                                        Dim I As New PointDouble
                                        Dim J As New PointDouble
                                        DirectCast(union.data(4), GraphicsBlock).GetBegEndPoint(I, J)
                                        Dim C As Double = GraphicsMathLib.ComponentMath.GetPtToLine(G, H, I)
                                        Dim D As Double = DirectCast(union.data(3), GraphicsBlock).CalcLen
                                        If Abs(A - lenB) < 0.1 AndAlso Abs(C - D) < 0.1 Then
                                            formula = formula + GetRevitStringByKey("Perimeter") + Convert.ToString(CTDbl(A / 1000)) + GetRevitStringByKey("Ply") + Convert.ToString(CTDbl(C / 1000)) + GetRevitStringByKey("DeductPerimeter") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                            Dim holeLen As Double = CTDbl(b.CalcLen)
                                            perimeter = perimeter + holeLen
                                        Else
                                            Dim holeLen As Double = CTDbl(b.CalcLen)
                                            perimeter = perimeter + holeLen
                                            formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                        End If
                                    Else
                                        Dim holeLen As Double = CTDbl(b.CalcLen)
                                        perimeter = perimeter + holeLen
                                        formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                                    End If
                                End If
                            Else
                                ' Unions with more than four members, or fewer than two, use the
                                ' general length text.
                                Dim holeLen As Double = CTDbl(b.CalcLen)
                                perimeter = perimeter + holeLen
                                formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                            End If
                        Else
                            ' Any block that is neither a polyline nor a union, such as a single
                            ' arc, uses the general length text.
                            Dim holeLen As Double = CTDbl(b.CalcLen)
                            perimeter = perimeter + holeLen
                            formula = formula + Convert.ToString(CTDbl(holeLen / 1000)) + GetRevitStringByKey("PerimeterWideFrom") + Convert.ToString(CTDbl(Ply / 1000)) + GetRevitStringByKey("Ply")
                        End If
                    End If
                End If
            Next
            ' Drops the final character of the whole accumulated text, including any text the
            ' caller passed in, before it is wrapped.
            If Not formula Is Nothing AndAlso formula.Length > 0 Then
                formula = formula.Substring(0, formula.Length - 1)
            End If
            ' In VB a Nothing string compares equal to String.Empty. A formula that arrived as
            ' Nothing therefore comes back as String.Empty, while any other text is wrapped in the
            ' Sum and Post strings.
            If formula <> String.Empty Then
                formula = GetRevitStringByKey("Sum") + formula + GetRevitStringByKey("Post")
            Else
                formula = String.Empty
            End If
        End If
        Return TotalArea
    End Function
    ''' <summary>
    ''' Returns a slope angle in degrees for the plane through A, B and C, or -1 when all three
    ''' points share one height or line up in plan. The points are sorted by height so that Pts(0)
    ''' is the lowest and Pts(2) the highest.
    ''' </summary>
    Public Shared Function GetTipBoardAngle(ByVal A As XYZ, ByVal B As XYZ, ByVal C As XYZ) As Double
        Dim Hs(2) As Double
        Dim Pts(2) As PointDouble
        ' Revit's internal length unit is the foot, so multiplying by 304.8 gives millimetres in
        ' both plan and height.
        Pts(0) = New PointDouble(A.X * 304.8, A.Y * 304.8)
        Pts(1) = New PointDouble(B.X * 304.8, B.Y * 304.8)
        Pts(2) = New PointDouble(C.X * 304.8, C.Y * 304.8)
        Hs(0) = A.Z * 304.8
        Hs(1) = B.Z * 304.8
        Hs(2) = C.Z * 304.8
        ' The sort keeps each height paired with its plan point, so Hs(i) stays the height of
        ' Pts(i).
        sort(Hs, Pts)
        If Hs(0) = Hs(2) Then Return -1
        ' CInt rounds each rise to a whole millimetre. A difference under 0.5 becomes 0, and a
        ' middle point that rounds level with the top selects the first branch.
        Dim HIAB As Integer = CInt(Hs(1) - Hs(0))
        Dim HIBC As Integer = CInt(Hs(2) - Hs(1))
        If HIBC = 0 Then
            Dim intersectPt As PointDouble = _
               GraphicsMathLib.ComponentMath.NormalLineInterSect(Pts(0), Pts(1), Pts(2))
            ' Here the top two points form a level edge. D is the plan distance from the lowest
            ' point to that edge, and the rise HIAB over D gives the slope. For example, a rise of
            ' 1000 over a distance of 1000 gives 45 degrees.
            Dim D As Double = _
               GraphicsMathLib.ComponentMath.GetPtToLine(Pts(1), Pts(2), Pts(0))
            Pts(1) = intersectPt
            Return Math.Atan(HIAB / D) * 180 / Math.PI
        Else
            Dim BC As Double = GraphicsMathLib.ComponentMath.CalcDistance(Pts(1), Pts(2))
            ' Scales the plan length B-C by HIAB/HIBC. For example, rises of 500 and 1000 with B-C
            ' = 2000 give a distance of 1000, which is rounded by CInt before Pts(1) is moved
            ' along the line from Pts(2) through Pts(1).
            BC = HIAB / HIBC * BC
            Pts(1) = GraphicsMathLib.ComponentMath.GetExtendPt(Pts(2), Pts(1), CInt(BC))
            ' Angle between the moved Pts(1) and the lowest point as seen from Pts(2). A result
            ' near 0 or 180 means the points are collinear in plan, so no slope can be found and
            ' -1 is returned.
            Dim CBA As Double = GraphicsMathLib.ComponentMath.GetTowLinesAngle(Pts(2), Pts(0), Pts(1))
            If Math.Abs(CBA - 180) < 0.1 Or Math.Abs(CBA - 0) < 0.1 Then Return -1
            ' Folds the angle into the range 0 to 180 so that its sine is never negative.
            If CBA > 180 Then CBA = 360 - CBA
            BC = GraphicsMathLib.ComponentMath.CalcDistance(Pts(2), Pts(1))
            ' Multiplying the distance by the sine of CBA turns it into the perpendicular plan run
            ' that belongs to the full rise.
            BC = Math.Sin(CBA / 180 * Math.PI) * BC
            Dim intersectPt As PointDouble = _
                GraphicsMathLib.ComponentMath.GetExtendPt(Pts(0), _
                              GraphicsMathLib.ComponentMath.EnsurEddyAngle(Pts(0), _
                                         Pts(1), Pts(2)) + 90, 1000)
            Pts(1) = intersectPt
            ' The slope is the arctangent of the total rise from the lowest to the highest point
            ' over that run, converted to degrees.
            Return Math.Atan((HIAB + HIBC) / BC) * 180 / Math.PI
        End If
    End Function
    ''' <summary>
    ''' Sorts ps ascending and applies every swap to pt as well, so each height stays paired with
    ''' its plan point. pt must be at least as long as ps.
    ''' </summary>
    Public Shared Sub sort(ByRef ps() As Double, ByRef pt() As PointDouble)
        Dim a As Double = ps(0)
        Dim b As New PointDouble
        b = pt(0)
        ' Each pass i leaves the smallest remaining height in slot i. With three heights this
        ' takes three comparisons at most.
        For i As Integer = 0 To ps.Length - 2
            For j As Integer = i + 1 To ps.Length - 1
                If ps(i) > ps(j) Then
                    a = ps(j)
                    b = pt(j)
                    ps(j) = ps(i)
                    pt(j) = pt(i)
                    ps(i) = a
                    pt(i) = b
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' 获取板梯形面积系数
    ''' </summary>
    Public Shared Function GetBoardXS(ByVal doc As Document, _
                                     ByVal app As Application,
                                     ByVal elem As Element, Optional ByRef isNotPlane As Boolean = False) As Double
        ' Bottom-face lookup differs by element type: floors, ceilings and the two roof types use
        ' GetHostObjectBottomFace, while other elements get their face through
        ' GetBottomCurveArray.
        Dim face As Face = Nothing
        If TypeOf elem Is Floor OrElse _
      TypeOf elem Is Ceiling OrElse _
    TypeOf elem Is FootPrintRoof OrElse _
    TypeOf elem Is ExtrusionRoof Then
            face = CalcGeometry3D.GetHostObjectBottomFace(elem)
        Else
            CalcGeometry3D.GetBottomCurveArray(doc, app, elem, False, face)
        End If
        ' A missing or curved face gives a factor of 1 and sets isNotPlane. On a planar face,
        ' isNotPlane keeps whatever value the caller passed.
        If face Is Nothing OrElse _
   Not TypeOf face Is PlanarFace Then
            isNotPlane = True
            Return 1
        End If

        ' A planar face has one normal everywhere, so sampling it at UV(0.5, 0.5) is enough.
        Dim normal As XYZ = face.ComputeNormal(New UV(0.5, 0.5))
        Dim angle As Double = -1
        angle = normal.AngleTo(XYZ.BasisZ) * 180 / Math.PI
        ' AngleTo returns 0 to 180 degrees, so a downward normal is folded back to its tilt from
        ' horizontal, which lies between 0 and 90.
        If angle > 90 Then
            angle = 180 - angle
        End If
        If angle <> -1 Then
            ' The factor is 1 over the cosine of the tilt. For example, 30 degrees gives about
            ' 1.1547 and a flat face gives 1, and the factor grows without bound as the tilt nears
            ' 90 degrees.
            Return 1 / Math.Cos(angle * Math.PI / 180)
        End If
        Return 1
    End Function
    Public Shared Function GetBoardTopEdge(ByVal doc As Document,
                                  ByVal app As Application,
                                  ByVal boardElem As Element) As Collection
        ' Returns only the first entry, at index 1, of the edge collection, cast to a Collection.
        ' An empty or missing result returns Nothing.
        Dim col As Collection = _
    BaseGraphy.GetBoardTopEdgeCol(doc, app, boardElem)
        If col Is Nothing OrElse col.Count = 0 Then Return Nothing
        Dim lastData As Collection = CType(col(1), Collection)
        Dim edgeCol As Collection = lastData
        Return edgeCol
    End Function
End Class
