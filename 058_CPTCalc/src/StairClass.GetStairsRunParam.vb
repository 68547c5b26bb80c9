' Reads each run of a Revit stair and returns its geometry and support figures, plus three ByRef
' results: whether a girder carries the stair, a side-to-side gap length and the ids of the
' supporting elements found. Sizes in Revit's internal feet are multiplied by 304.8 to give
' millimetres. For each run, the largest upward-facing face and the walking-path graphic produce
' two side strips. Poles from the colPole field and walls from colCrossWall that sit at or above
' the run are overlapped with each strip to measure how much of each side is supported. After all
' runs, the side strips give the gap length, and the top face of the highest run is checked
' against each girder in the colGirder field.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass
Imports CadLib
Imports ElevationLib.MemoryProperDataClass
Imports Graphics2DLib.Graphics2D
Imports RevitLib.RevitVersionClass
Imports ElevationLib

Partial Public Class StairClass
    Inherits BaseGraphy

#Region "楼梯参数设置-楼梯宽度,楼梯梯段高度,楼梯失踏,灰缝宽I38、踏步下设置、下部平台上方建筑面层厚度、下部平台上严建筑面层厚度、上部平台上方建筑面层厚度、上部平台上严建筑面层厚度"
#Region "Stairs needs"


#End Region
    ''' <summary>
    ''' Returns 13 values per run in a fixed order: path length, diameter, riser height, tread
    ''' depth, riser count, support flag, width, slab thickness, diameter count, total tread width,
    ''' two rates and total rise. So entry k*13+1 starts run k+1. Returns Nothing if the stair has
    ''' no runs, and an empty collection if the element is not a Stairs. isHaveGirder and wkLenght
    ''' are only ever raised or set to True, so the caller's starting values act as defaults.
    ''' </summary>
    Private Function GetStairsRunParam(stair As Element,
                                       colCrossWall As Collection,
                                       ByRef isHaveGirder As Boolean,
                                       ByRef wkLenght As Double,
                                       ByRef girderWidth As Double,
                                       ByRef col3DCheckId As Collection) As Collection
        Dim col As New Collection
        If TypeOf stair Is Stairs Then
            Dim stairsElem As Stairs = stair
            Dim ids As List(Of ElementId) = stairsElem.GetStairsRuns
            Dim bgs As New List(Of GraphicsBlock)
            ' Starts at the smallest Int32, so the first run with a usable top face always becomes
            ' the highest one and sets bg and maxHeiBg.
            Dim hei As Double = -2147483648
            Dim bg As GraphicsBlock = Nothing
            Dim maxHeiBg As GraphicsBlock = Nothing
            If ids Is Nothing OrElse ids.Count = 0 Then
                col = Nothing
                Return col
            End If
            For Each id As ElementId In ids
                Dim run As StairsRun = m_doc.GetElement(id)

                Dim box As BoundingBoxXYZ = CalcGeometry3D.ExtraSolid1(run).GetBoundingBox
                ' Adds the box transform origin to the local Max/Min Z so height and z0 are model
                ' elevations of the run's top and bottom in millimetres.
                Dim height As Double = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                Dim z0 As Double = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                Dim runWidth As Double = run.ActualRunWidth * 304.8
                Dim diameter As Double
                ' CInt rounds to the nearest whole millimetre rather than truncating.
                diameter = CInt(GetElemParameter(run, BuiltInParameter.ROOF_UNIFORM_DIAMETER_PARAM).AsDouble * 304.8)

                Dim curveLoop As CurveLoop = run.GetStairsPath
                Dim baseLength As Double = 0
                Dim maxLenghtBg As GraphicsBlock = Nothing
                If curveLoop IsNot Nothing Then
                    Dim curveIter As CurveLoopIterator = curveLoop.GetCurveLoopIterator
                    While curveIter.MoveNext
                        ' baseLength adds up every curve of the walking path, so for a 1500 mm
                        ' line plus a 1200 mm arc it is 2700. Only Line and Arc pieces are passed
                        ' on to build maxLenghtBg.
                        baseLength = baseLength + curveIter.Current.ApproximateLength * 304.8
                        Dim curve As Curve = curveIter.Current
                        If TypeOf curve Is Line Then
                            GetGraphyByObjCol(New Collection From {CType(curve, Line)}, maxLenghtBg)
                        ElseIf TypeOf curve Is Arc Then
                            GetGraphyByObjCol(New Collection From {CType(curve, Arc)}, maxLenghtBg)
                        End If
                    End While
                End If
                Dim runHeight As Double = GetElemParameter(run, BuiltInParameter.STAIRS_ATTR_RISER_HEIGHT).AsDouble * 304.8
                Dim runTredWidth As Double = GetElemParameter(run, BuiltInParameter.STAIRS_ATTR_TREAD_DEPTH).AsDouble * 304.8
                ' The riser count is read from the parameter's display string and converted
                ' implicitly to Integer.
                Dim runNumberTred As Integer = GetElemParameter(run, BuiltInParameter.STAIRS_ATTR_NUMBER_OF_RISERS).AsValueString
                Dim diaMeterNum As Integer = GetElemParameter(run, BuiltInParameter.ROOF_UNIFORM_DIAMETER_COUNT_PARAM).AsInteger
                ' Total tread width is the counted value times tread depth, for example 10 × 260 =
                ' 2600 mm. Total rise below is riser count × riser height.
                Dim runTredAllWidth As Double = diaMeterNum * runTredWidth
                Dim runTredAllHeight As Double = runNumberTred * runHeight

                Dim isLeftSupports As Integer = 0

                Dim leftSupportsIds As List(Of ElementId) = run.GetLeftSupports
                Dim rightSupportsIds As List(Of ElementId) = run.GetRightSupports
                Dim solid As Solid = CalcGeometry3D.ExtraSolid1(run)
                Dim colFaceAreaGraphy As New Collection
                For Each item As Face In solid.Faces
                    If TypeOf item Is PlanarFace Then
                        Dim pface As PlanarFace = TryCast(item, PlanarFace)
                        ' The normal is sampled at the face's UV midpoint, and only faces pointing
                        ' upward (Z > 0) are kept as candidate top surfaces.
                        Dim direVec As XYZ = pface.ComputeNormal(New UV(0.5, 0.5))
                        If direVec.Z > 0 Then
                            colFaceAreaGraphy.Add(CalcTransform.TransformFaceToAreaGraphy1(pface))
                        End If
                    End If
                Next
                ' The largest upward face stands for the run's plan outline. A run that yields
                ' none adds nothing to col, so the 13-value stride then counts only runs that had
                ' a top face.
                Dim maxArea As GraphicsBlock = GetMaxAreaGraphy(GraphicsMathLib.PubModule.CadObj, colFaceAreaGraphy)
                UnionAreaGraphyCollinearLines(maxArea)
                If maxArea IsNot Nothing Then
                    If height > hei Then
                        hei = height
                        bg = maxLenghtBg
                        maxHeiBg = maxArea
                    End If
                    Dim instructKey As Collection = New Collection() '定义指令key

                    instructKey.Add(My.Resources.dictkey085, My.Resources.dictkey085)
                    instructKey.Add(My.Resources.dictkey258, My.Resources.dictkey258)
                    instructKey.Add(My.Resources.dictkey020, My.Resources.dictkey020)

                    Dim instructKey1 As Collection = New Collection()
                    instructKey1.Add(My.Resources.dictkey044, My.Resources.dictkey044)
                    instructKey1.Add(My.Resources.dictkey167, My.Resources.dictkey167)
                    instructKey1.Add(My.Resources.dictkey157, My.Resources.dictkey157)
                    instructKey1.Add(My.Resources.dictkey199, My.Resources.dictkey199)
                    instructKey1.Add(My.Resources.dictkey146, My.Resources.dictkey146)
                    instructKey1.Add(My.Resources.dictkey111, My.Resources.dictkey111)

                    Dim instructKey2 As Collection = New Collection()
                    instructKey2.Add(My.Resources.dictkey023, My.Resources.dictkey023)
                    instructKey2.Add(My.Resources.dictkey065, My.Resources.dictkey065)

                    Dim wkLong As Double = 0
                    Dim rightWkLong As Double = 0
                    Dim leftSupportsLen As Double = 0
                    Dim rightSupportsLen As Double = 0
                    '构造底部建筑面层几何图形
                    Dim bgArr() As GraphicsBlock = GetStairRunSideObj(maxLenghtBg, maxArea)
                    bgs.Add(bgArr(0))
                    bgs.Add(bgArr(1))
                    Dim tmpCol As New Collection
                    Dim tmpColRight As New Collection

                    ' Every overlap piece is stored as four consecutive items: the graphic, its
                    ' bottom height, its top height and the element id.
                    ' GetOrderObjParamWithoutRepeat later reads colReturn with the same stride of
                    ' 4.
                    If colPole IsNot Nothing AndAlso colPole.Count <> 0 Then
                        For Each elem As Element In colPole
                            Dim iBeg, iEnd As Integer
                            iBeg = 0 : iEnd = 0
                            Call GetPoleAbsoluteUDHeight(m_doc, elem, iBeg, iEnd)
                            Dim poleHeight As Integer = iEnd
                            Dim poleZ As Integer = iBeg
                            Dim num As Double = 0
                            ' A pole counts only when IsCross reports its height range meets the
                            ' run's range and its bottom is at or above the run's top, i.e. it
                            ' stands on the run.
                            If IsCross(poleZ, poleHeight, CInt(height), CInt(z0), num) AndAlso poleZ >= height Then
                                Dim poleBg As GraphicsBlock = Nothing
                                GetComponentAreaGraphy(m_doc, m_app, elem, poleBg)
                                If poleBg IsNot Nothing Then
                                    Dim sideBgs() As GraphicsBlock = Nothing
                                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, bgArr(0), poleBg, sideBgs)
                                    If sideBgs IsNot Nothing Then
                                        For Each sideBg As GraphicsBlock In sideBgs
                                            tmpCol.Add(sideBg)
                                            tmpCol.Add(poleZ)
                                            tmpCol.Add(poleHeight)
                                            tmpCol.Add(elem.Id.IntegerValue)
                                        Next
                                    End If
                                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, bgArr(1), poleBg, sideBgs)
                                    If sideBgs IsNot Nothing Then
                                        For Each sideBg As GraphicsBlock In sideBgs
                                            tmpColRight.Add(sideBg)
                                            tmpColRight.Add(poleZ)
                                            tmpColRight.Add(poleHeight)
                                            tmpColRight.Add(elem.Id.IntegerValue)
                                        Next
                                    End If
                                End If
                            End If
                        Next
                    End If

                    If colCrossWall IsNot Nothing AndAlso colCrossWall.Count > 0 Then
                        For Each elem As Element In colCrossWall
                            If TypeOf elem Is Wall Then
                                Dim iBeg As Integer = 0
                                Dim iEnd As Integer = 0
                                Call GetWallAbsoluteUDHeight(elem.Document, elem, iBeg, iEnd)
                                Dim poleHeight As Integer = iEnd
                                Dim poleZ As Integer = iBeg
                                Dim num As Integer = 0
                                If IsCross(poleZ, poleHeight, CInt(height), CInt(z0), num) AndAlso poleZ >= height Then
                                    Dim elemCls As String = GetComponentClassName(elem, m_doc, My.Resources.dictkey171)
                                    ' Only walls that pass IsTWall or IsQWall contribute. Their
                                    ' footprint is made by offsetting the centreline by half the
                                    ' wall thickness on each side, so a 200 mm wall gives a band
                                    ' ±100 mm wide.
                                    If IsTWall(elem) OrElse IsQWall(elem) Then
                                        Dim wallPly As Double = GetWallPlyByType(m_doc, elem)
                                        Dim wallMideBg As GraphicsBlock = GetWallMidlineObj(elem)
                                        Dim wallBegPoint As New PointDouble
                                        Dim wallEndPoint As New PointDouble
                                        wallMideBg.GetBegEndPoint(wallBegPoint, wallEndPoint)
                                        Dim bg1 As GraphicsBlock = GetAreaObj(wallMideBg, CInt(wallPly / 2))
                                        Dim gird1 As GraphicsBlock() = Nothing
                                        GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, bgArr(0), bg1, gird1)
                                        If gird1 IsNot Nothing Then
                                            For Each s As GraphicsBlock In gird1
                                                tmpCol.Add(s)
                                                tmpCol.Add(iBeg)
                                                tmpCol.Add(iEnd)
                                                tmpCol.Add(elem.Id.IntegerValue)
                                            Next
                                        End If
                                        gird1 = Nothing
                                        GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, bgArr(1), bg1, gird1)
                                        If gird1 IsNot Nothing Then
                                            For Each s As GraphicsBlock In gird1
                                                tmpColRight.Add(s)
                                                tmpColRight.Add(iBeg)
                                                tmpColRight.Add(iEnd)
                                                tmpColRight.Add(elem.Id.IntegerValue)
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If

                    Dim colReturn As Collection = Nothing
                    ' Resolves the left-side pieces against the three key groups without
                    ' duplicates. The result is read in groups of 4 with the graphic at i and the
                    ' element id at i+3.
                    GetOrderObjParamWithoutRepeat(bgArr(0), instructKey, instructKey1, instructKey2, tmpCol, colReturn)
                    If colReturn IsNot Nothing AndAlso colReturn.Count > 0 Then '1,2,3,4,5,6...,水平线的开始、结束点,开始顺序，结束顺序
                        For i = 1 To colReturn.Count Step 4
                            ' Entries whose id is DBNull or 0 have no element to classify, so they
                            ' are skipped.
                            If ((IsDBNull(colReturn(i + 3)) OrElse colReturn(i + 3) = 0) = False) Then
                                Dim typeStr As String = GetComponentClassName(m_doc.GetElement(New ElementId(CInt(colReturn(i + 3)))), m_doc, My.Resources.dictkey171)
                                ' Elements of these classes add nothing to either length. Every
                                ' other class adds to leftSupportsLen, and the classes tested on
                                ' the next condition also add to wkLong.
                                If typeStr = My.Resources.dictkey167 Or typeStr = My.Resources.dictkey044 _
                                    Or typeStr = My.Resources.dictkey146 OrElse typeStr = My.Resources.dictkey111 _
                                    Then Continue For
                                leftSupportsLen = leftSupportsLen + CType(colReturn(i), GraphicsBlock).CalcLen
                                If typeStr = My.Resources.dictkey258 OrElse typeStr = My.Resources.dictkey199 OrElse typeStr = My.Resources.dictkey085 OrElse typeStr = My.Resources.dictkey044 OrElse typeStr = My.Resources.dictkey020 Then
                                    wkLong = wkLong + CType(colReturn(i), GraphicsBlock).CalcLen
                                End If
                                ' col3DCheckId is keyed by the id string, so an element found on
                                ' both sides or in several runs is recorded once.
                                If col3DCheckId.Contains(colReturn(i + 3).ToString) = False Then

                                    col3DCheckId.Add(colReturn(i + 3), colReturn(i + 3).ToString)
                                End If

                            End If
                        Next
                    End If
                    ' Same scan for the right strip, feeding rightSupportsLen and rightWkLong.
                    GetOrderObjParamWithoutRepeat(bgArr(1), instructKey, instructKey1, instructKey2, tmpColRight, colReturn)
                    If colReturn IsNot Nothing AndAlso colReturn.Count > 0 Then '1,2,3,4,5,6...,水平线的开始、结束点,开始顺序，结束顺序
                        For i = 1 To colReturn.Count Step 4
                            If ((IsDBNull(colReturn(i + 3)) OrElse colReturn(i + 3) = 0) = False) Then
                                Dim typeStr As String = GetComponentClassName(m_doc.GetElement(New ElementId(CInt(colReturn(i + 3)))), m_doc, My.Resources.dictkey171)
                                If typeStr = My.Resources.dictkey167 Or typeStr = My.Resources.dictkey044 _
                                      Or typeStr = My.Resources.dictkey146 OrElse typeStr = My.Resources.dictkey111 _
                                      Then Continue For
                                rightSupportsLen = rightSupportsLen + CType(colReturn(i), GraphicsBlock).CalcLen
                                If typeStr = My.Resources.dictkey258 OrElse typeStr = My.Resources.dictkey199 OrElse typeStr = My.Resources.dictkey085 OrElse typeStr = My.Resources.dictkey044 OrElse typeStr = My.Resources.dictkey020 Then
                                    rightWkLong = rightWkLong + CType(colReturn(i), GraphicsBlock).CalcLen
                                End If
                                If col3DCheckId.Contains(colReturn(i + 3).ToString) = False Then

                                    col3DCheckId.Add(colReturn(i + 3), colReturn(i + 3).ToString)
                                End If
                            End If
                        Next
                    End If

                    Dim slabThick As Double = 0
                    Dim stairType As Element = m_doc.GetElement(run.GetTypeId)
                    ' Slab thickness comes from the run type's parameter whose name matches
                    ' dictkey155. If none matches it stays 0, and if several match the last one
                    ' wins.
                    For Each para As Parameter In stairType.Parameters
                        If para.Definition.Name = My.Resources.dictkey155 Then
                            slabThick = para.AsDouble * 304.8
                        End If
                    Next
                    '综合判断楼梯在梯梁内或不在梯梁内
                    If leftSupportsLen > maxLenghtBg.CalcLen / 2 AndAlso rightSupportsLen > maxLenghtBg.CalcLen / 2 Then
                        ' A side counts as supported when its covered length exceeds half the path
                        ' length. With a 3000 mm path, left 1800 and right 1000 give 1, and both
                        ' above 1500 give 2.
                        isLeftSupports = 2
                    ElseIf leftSupportsLen > maxLenghtBg.CalcLen / 2 OrElse rightSupportsLen > maxLenghtBg.CalcLen / 2 Then
                        isLeftSupports = 1
                    End If
                    ' Each side can cover at most the path length, so the sum over both sides is
                    ' divided by it and subtracted from 2. Left 3000 and right 1500 on a 3000 path
                    ' give 2 − 1.5 = 0.5. Results below 0.0001, including negatives, snap to 0,
                    ' and values within 0.0001 of 2 snap to 2.
                    Dim wkRate As Double = 2 - ((wkLong + rightWkLong) / maxLenghtBg.CalcLen)
                    If wkRate < 0.0001 Then
                        wkRate = 0
                    ElseIf Math.Abs(wkRate - 2) < 0.0001 Then
                        wkRate = 2
                    End If
                    ' Measures how much of both sides is covered by any counted element, from 0 to
                    ' about 2. It is snapped the same way as wkRate.
                    Dim nonWkRate As Double = (leftSupportsLen + rightSupportsLen) / maxLenghtBg.CalcLen
                    If nonWkRate < 0.0001 Then
                        nonWkRate = 0
                    ElseIf Math.Abs(nonWkRate - 2) < 0.0001 Then
                        nonWkRate = 2
                    End If
                    ' The order of these Add calls is the contract with the caller; inserting or
                    ' reordering values shifts every later index.
                    col.Add(baseLength)
                    col.Add(diameter)
                    col.Add(runHeight)
                    col.Add(runTredWidth)
                    col.Add(runNumberTred)
                    col.Add(isLeftSupports)
                    col.Add(runWidth)
                    col.Add(slabThick)
                    col.Add(diaMeterNum)
                    col.Add(runTredAllWidth)
                    col.Add(wkRate)
                    col.Add(nonWkRate)
                    col.Add(runTredAllHeight)
                End If
            Next
            ' Compares every pair of collected side strips of the same type, including the two
            ' sides of one run and strips of different runs. For each PolyLineBlock pair it keeps
            ' the largest distance from bg2's start point to the line through bg1's end points as
            ' wkLenght.
            For i As Integer = 0 To bgs.Count - 2
                Dim bg1 As GraphicsBlock = bgs(i)
                For j As Integer = i + 1 To bgs.Count - 1
                    Dim bg2 As GraphicsBlock = bgs(j)
                    If bg1.GetType Is bg2.GetType Then
                        If TypeOf bg1 Is PolyLineBlock Then
                            Dim pt1 As New PointDouble
                            Dim pt2 As New PointDouble
                            Dim pt3 As New PointDouble
                            Dim pt4 As New PointDouble
                            bg1.GetBegEndPoint(pt1, pt2)
                            bg2.GetBegEndPoint(pt3, pt4)
                            Dim len As Double = GetPtToLine(pt1, pt2, pt3)
                            If len > wkLenght Then
                                wkLenght = len
                            End If
                        End If
                    End If
                Next
            Next
            ' Uses the top face of the highest run and keeps only its edges that are not parallel
            ' to that run's path graphic bg.
            Dim nb As GraphicsBlock = maxHeiBg
            Dim allBg() As GraphicsBlock = Nothing
            If TypeOf nb Is PolyLineBlock Then
                Dim pgb As PolyLineBlock = nb
                For i As Integer = 0 To pgb.ps.Length - 2
                    Dim segBg As GraphicsBlock
                    ' The polyline is treated as closed with its last point repeating the first.
                    ' With 5 points (p4 = p0), i runs 0–3 and builds p0-p1, p1-p2 and p2-p3, then
                    ' i = 3 closes with p3-p0, so p4 is never used.
                    If i < pgb.ps.Length - 2 Then
                        segBg = ConstructGraphy(pgb.ps(i), pgb.ps(i + 1))
                    Else
                        segBg = ConstructGraphy(pgb.ps(i), pgb.ps(0))
                    End If
                    If IsParallelObj(segBg, bg) = False Then
                        If allBg Is Nothing Then
                            ReDim allBg(0)
                        Else
                            ReDim Preserve allBg(allBg.Length)
                        End If
                        allBg(allBg.Length - 1) = segBg
                    End If
                Next
            ElseIf TypeOf nb Is UnionBlock Then
                Dim ub As UnionBlock = nb
                Dim lineBgCol As New Collection
                ' For a UnionBlock each member is already an edge and is filtered directly.
                For Each segBg As GraphicsBlock In ub.data
                    If IsParallelObj(segBg, bg) = False Then
                        If allBg Is Nothing Then
                            ReDim allBg(0)
                        Else
                            ReDim Preserve allBg(allBg.Length)
                        End If
                        allBg(allBg.Length - 1) = segBg
                    End If
                Next
            End If

            ' Without any non-parallel edge no girder check runs, and isHaveGirder and girderWidth
            ' keep the caller's values.
            If allBg IsNot Nothing Then
                Dim flooheight As Double = hei
                For Each girderElem As Element In colGirder
                    Dim girderutheight As Double = 0
                    Dim girderudheight As Double = 0
                    GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, girderudheight, girderutheight)
                    ' A girder is considered only if the highest run's top elevation lies within
                    ' the girder's lower-to-upper height range.
                    If flooheight < girderudheight OrElse flooheight > girderutheight Then
                        Continue For
                    End If
                    Dim girderAreaObj As GraphicsBlock = ConstructGirderAreaObj(girderElem)
                    Dim girderCenterObj As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, girderElem)

                    Dim flag As Boolean = False
                    For Each lineBg As GraphicsBlock In allBg
                        ' A girder matches when its centreline is parallel to a kept edge and that
                        ' edge lies on the girder's area outline.
                        If IsParallelObj(girderCenterObj, lineBg) = True AndAlso GraphyMath.IsLineOnAreaGraphyPath(lineBg, girderAreaObj) Then
                            flag = True
                            Exit For
                        End If
                    Next
                    ' The first matching girder sets isHaveGirder and supplies girderWidth through
                    ' GetGriderHeight, and the search then stops.
                    If flag Then
                        isHaveGirder = True
                        Call GetGriderHeight(m_doc, girderElem, 0, girderWidth)
                        Exit For
                    End If
                Next
            End If
        End If
        ' For a non-Stairs element col is still the empty collection created at the start.
        Return col
    End Function
#End Region

End Class
