' Measures Revit stair runs and landings in millimetres and turns their walking paths into 2D
' graphics, so the class can classify stairs and test the clearance between flights. GetStairsRun
' pulls each run's path length, width, up height and top-face area. IsLandingStairs and
' IsStairsRunEqual decide whether a stair has landings and whether its run paths match in length
' and direction. GetTwoObjDistance measures the spacing between parallel path graphics, and
' IsCalcStairwell compares a clear gap against a threshold. That gap is either between the stair's
' own runs or between this stair and other single-run stairs on the same level held in the class's
' colStair collection. Revit lengths are in feet and are multiplied by 304.8 to get millimetres,
' so the 1 mm tolerances and the 500 mm default threshold use those units.
Imports System.Runtime.InteropServices
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports CadLib
Imports Graphics2DLib
Imports GraphicsMathLib
Imports RevitGeometryLib

Partial Public Class StairClass
    Inherits BaseGraphy

    ''' <summary>
    ''' For a Stairs element, returns a flat collection with four entries per path curve of each
    ''' run: path length, actual run width, up height and the area of the run's largest
    ''' upward-facing planar face. Example: one run with a single straight path of 3000 mm, width
    ''' 1200 and up height 1650 gives 3000, 1200, 1650, area. Returns Nothing when the stair has no
    ''' runs, and an empty collection when the element is not a Stairs. stairRunLineObj is only
    ''' assigned, never cleared here.
    ''' </summary>
    Private Function GetStairsRun(ByVal stair As Element, ByRef stairRunAreaObj As Collection, ByRef stairRunLineObj As GraphicsBlock) As Collection
        Dim colRes As New Collection

        ' Reset so that entries from an earlier call do not carry over; it is filled as
        ' alternating area-graphic and width entries.
        stairRunAreaObj = New Collection
        If TypeOf stair Is Stairs Then
            Dim lstStairsRuns As List(Of ElementId) = CType(stair, Stairs).GetStairsRuns
            If lstStairsRuns Is Nothing OrElse lstStairsRuns.Count = 0 Then
                colRes = Nothing
                Return colRes
            End If

            For Each runId As ElementId In lstStairsRuns
                Dim stairRun As StairsRun = CType(m_doc.GetElement(runId), StairsRun)
                ' ActualRunWidth is in feet; 304.8 converts it to millimetres, e.g. 4 ft gives
                ' 1219.2.
                Dim runWidth As Double = stairRun.ActualRunWidth * 304.8
                ' CInt rounds to a whole millimetre, e.g. 1650.4 becomes 1650, though the value is
                ' then held as Double.
                Dim runUpHeight As Double = CInt(RevitLib.RevitVersionClass.GetElemParameter(stairRun, STAIRS_RUN_UP_HEIGHT).AsDouble() * 304.8)

                Dim runSolid = CalcGeometry3D.ExtraSolid1(stairRun)
                Dim colfaces As New Collection
                For Each solidFace As Face In runSolid.Faces
                    If TypeOf solidFace Is PlanarFace Then
                        Dim topFace As PlanarFace = TryCast(solidFace, PlanarFace)
                        ' A planar face has one normal everywhere, so sampling at the UV midpoint
                        ' is enough; a positive Z keeps only faces pointing upward and drops side
                        ' and bottom faces.
                        If topFace.ComputeNormal(New UV(0.5, 0.5)).Z > 0 Then
                            colfaces.Add(CalcTransform.TransformFaceToAreaGraphy1(topFace))
                        End If
                    End If
                Next
                ' Among the upward faces, the one with the largest area is taken as the run's plan
                ' area.
                Dim maxArea As GraphicsBlock = LayerObjectClass.GetMaxAreaGraphy(CadObj, colfaces)
                UnionAreaGraphyCollinearLines(maxArea)
                ' A run with no usable top face is skipped, so it adds nothing to either output.
                If maxArea Is Nothing Then
                    Continue For
                End If

                Dim pathLoop = stairRun.GetStairsPath()
                If pathLoop Is Nothing OrElse maxArea Is Nothing Then
                    Continue For
                End If
                Dim curvePointIter = pathLoop.GetCurveLoopIterator()
                Dim length As Double
                ' Each path curve yields its own group of four, so a path of two curves adds eight
                ' entries, each group repeating the same width, height and area.
                While (curvePointIter.MoveNext())
                    length = curvePointIter.Current.ApproximateLength * 304.8
                    colRes.Add(length)
                    colRes.Add(runWidth)
                    colRes.Add(runUpHeight)
                    colRes.Add(maxArea.CalcArea)
                    ''上边线
                    If TypeOf curvePointIter.Current Is Line Then
                        Dim colObj As New Collection
                        colObj.Add(curvePointIter.Current)
                        Dim linegraphy As GraphicsBlock = Nothing
                        Call Graphics2D.GetGraphyByObjCol(colObj, linegraphy)
                        If linegraphy IsNot Nothing Then
                            ' Overwritten for every converted curve, so after the loops it holds
                            ' the last line or arc of the last run.
                            stairRunLineObj = linegraphy
                            ' Area and width are added as a pair, keeping stairRunAreaObj at an
                            ' even count.
                            stairRunAreaObj.Add(maxArea)
                            stairRunAreaObj.Add(runWidth)
                        End If

                    ElseIf TypeOf curvePointIter.Current Is Arc Then
                        Dim colObj As New Collection

                        colObj.Add(curvePointIter.Current)
                        Dim arcgraphy As GraphicsBlock = Nothing
                        Call Graphics2D.GetGraphyByObjCol(colObj, arcgraphy)
                        If arcgraphy IsNot Nothing Then
                            stairRunLineObj = arcgraphy
                            stairRunAreaObj.Add(maxArea)
                            stairRunAreaObj.Add(runWidth)
                        End If
                    End If
                End While
            Next

        End If

        Return colRes

    End Function

    '休息平台
    Private Function IsLandingStairs(ByVal stair As Element) As Boolean
        ' True only for a Stairs element that reports at least one landing id; other elements and
        ' stairs without landings give False.
        If TypeOf stair Is Stairs Then
            Dim lstStairsLandings As List(Of ElementId) = CType(stair, Stairs).GetStairsLandings
            If lstStairsLandings Is Nothing OrElse lstStairsLandings.Count = 0 Then
                Return False
            End If
            Return True
        Else
            Return False
        End If
    End Function

    '判断上跑梯段是否一样
    Private Function IsStairsRunEqual(ByVal stair As Element, ByVal IsLand As Boolean, ByRef isOnSameLine As Boolean,
                                      ByRef isCorner As Boolean) As Boolean
        ' Only stairs with landings are considered. Returns True when every path curve of every
        ' run has the same length within 1 mm and every converted path graphic is parallel to the
        ' first. isCorner is set True when any graphic is not parallel to the first. isOnSameLine
        ' is set True when all parallel graphics lie within 1 mm of the first one's line. Neither
        ' flag is ever set False here, so the caller must initialise both.
        If TypeOf stair Is Stairs AndAlso IsLand = True Then
            Dim lstStairsRuns As List(Of ElementId) = CType(stair, Stairs).GetStairsRuns
            If lstStairsRuns Is Nothing OrElse lstStairsRuns.Count = 0 Then
                Return False
            End If

            Dim colStairsRuns As New Collection
            Dim dArrLength As Double() = Nothing
            For Each runId As ElementId In lstStairsRuns
                ' Ids that do not resolve to a StairsRun are skipped and contribute no lengths.
                If TypeOf m_doc.GetElement(runId) Is StairsRun Then
                    Dim pathLoop As CurveLoop
                    Dim dLength As Double
                    pathLoop = CType(m_doc.GetElement(runId), StairsRun).GetStairsPath()
                    Dim curvePointIter = pathLoop.GetCurveLoopIterator()
                    While (curvePointIter.MoveNext())
                        If dArrLength Is Nothing Then
                            ' The array grows by one slot per curve, and ReDim Preserve keeps the
                            ' lengths already stored.
                            ReDim Preserve dArrLength(0)
                        Else
                            ReDim Preserve dArrLength(dArrLength.Length)
                        End If
                        dLength = curvePointIter.Current.ApproximateLength * 304.8

                        dArrLength(dArrLength.Length - 1) = dLength

                        If TypeOf curvePointIter.Current Is Line Then
                            Dim colObj As New Collection
                            colObj.Add(curvePointIter.Current)
                            Dim linegraphy As GraphicsBlock = Nothing
                            Call Graphics2D.GetGraphyByObjCol(colObj, linegraphy)
                            If linegraphy IsNot Nothing Then
                                colStairsRuns.Add(linegraphy)
                            End If
                        ElseIf TypeOf curvePointIter.Current Is Arc Then
                            Dim colObj As New Collection
                            colObj.Add(curvePointIter.Current)
                            Dim arcgraphy As GraphicsBlock = Nothing
                            Call Graphics2D.GetGraphyByObjCol(colObj, arcgraphy)
                            If arcgraphy IsNot Nothing Then
                                colStairsRuns.Add(arcgraphy)
                            End If
                        End If
                    End While
                End If
            Next

            ' With fewer than two path curves there is nothing to compare, so the runs are not
            ' reported as equal.
            If dArrLength Is Nothing OrElse dArrLength.Length = 0 OrElse dArrLength.Length = 1 Then
                Return False
            End If

            Dim dFirstLength As Double = dArrLength(0)
            Dim isLineEqual As Boolean = True
            For Each dLength As Double In dArrLength
                ' Example: lengths 3000 and 3000.6 differ by 0.6 and still count as equal; 3000
                ' and 3001 differ by exactly 1.0 and do not.
                If Math.Abs(dFirstLength - dLength) >= 1.0 Then
                    isLineEqual = False
                End If
            Next

            Dim isAngle90 As Boolean = True
            ' A single converted graphic has nothing to be compared with.
            If colStairsRuns Is Nothing OrElse colStairsRuns.Count = 1 Then
                Return False
            End If
            ' VB Collection is one-based, so item 1 is the reference and the loop starts from item
            ' 2.
            Dim firstObj As GraphicsBlock = CType(colStairsRuns(1), GraphicsBlock)
            Dim isOnSameLines As Boolean = True
            For i As Integer = 2 To colStairsRuns.Count
                Dim iObj As GraphicsBlock = CType(colStairsRuns(i), GraphicsBlock)
                ' A non-parallel graphic marks a turn; no distance is measured for it.
                If LayerObjectClass.IsParallelObj(firstObj, iObj) = False Then
                    isAngle90 = False
                    isCorner = True
                Else
                    ' Any parallel graphic lying 1 mm or more from the reference line clears the
                    ' same-line result.
                    If GetTwoObjDistance(firstObj, iObj) >= 1.0 Then
                        isOnSameLines = False
                    End If
                End If
            Next
            If isOnSameLines = True Then
                isOnSameLine = True
            End If


            ' isAngle90 stays True only while every graphic is parallel to the first, so a True
            ' result needs equal lengths and no turns.
            If isLineEqual AndAlso isAngle90 = True Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
        '判断长度 角度 是否完全一致
    End Function

    ''' <summary>
    ''' Returns Integer.MaxValue for non-parallel graphics, so a caller comparing against a
    ''' tolerance treats them as far apart. Otherwise it measures from obj1's start point to the
    ''' line through obj2's two end points.
    ''' </summary>
    Private Function GetTwoObjDistance(ByVal obj1 As GraphicsBlock,
                                       ByVal obj2 As GraphicsBlock) As Double
        If LayerObjectClass.IsParallelObj(obj1, obj2) = False Then
            Return Integer.MaxValue
        End If

        Dim begpt As New PointDouble
        Dim endPt As New PointDouble
        Call obj1.GetBegEndPoint(begpt, endPt)

        Dim begpt1 As New PointDouble
        Dim endPt1 As New PointDouble
        Call obj2.GetBegEndPoint(begpt1, endPt1)

        Return ComponentMath.GetPtToLine(begpt1, endPt1, begpt)
    End Function

    '判断梯段楼层净宽是否满足条件
    Private Function IsCalcStairwell(ByVal stair As Element, ByVal IsLand As Boolean,
                                     ByRef landSizes As Double(),
                                     ByVal TJCondition As Double) As Boolean
        '取楼梯休息平台的尺寸
        If TypeOf stair Is Stairs Then
            ' Returns True when the clear gap is at most the threshold: TJCondition when positive,
            ' otherwise 500 mm, and a gap within PRECISION of the threshold also passes. With two
            ' or more runs, the gap is between the first two runs. With one run, it is the
            ' smallest gap to a parallel, landing-free, single-run stair on the same level.
            ' Non-Stairs elements and stairs with no runs return False.
            If IsLand Then
                Dim lstStairsLandings As List(Of ElementId) = CType(stair, Stairs).GetStairsLandings
                If lstStairsLandings IsNot Nothing AndAlso lstStairsLandings.Count > 0 Then
                    For i As Integer = 0 To lstStairsLandings.Count - 1
                        Dim landing As StairsLanding = CType(m_doc.GetElement(lstStairsLandings(i)), StairsLanding)
                        Dim footPrint As CurveLoop = landing.GetFootprintBoundary
                        Dim footPrintIter = footPrint.GetCurveLoopIterator()

                        While (footPrintIter.MoveNext())
                            ' Sizes are appended, not replaced: each edge of each landing
                            ' footprint adds one millimetre length, so landSizes keeps entries
                            ' from earlier calls unless the caller clears it.
                            If landSizes Is Nothing Then
                                ReDim Preserve landSizes(0)
                            Else
                                ReDim Preserve landSizes(landSizes.Length)
                            End If
                            landSizes(landSizes.Length - 1) = footPrintIter.Current.ApproximateLength * 304.8
                        End While
                    Next
                End If
            End If

            If IsLand Then
                Dim lstStairsLandings As List(Of ElementId) = CType(stair, Stairs).GetStairsLandings
                ' Reached only when IsLand is set; a stair reporting no landings, or a first
                ' landing without a footprint, returns True before any run spacing is checked.
                If lstStairsLandings Is Nothing OrElse lstStairsLandings.Count = 0 Then
                    Return True
                End If

                Dim landingLoop As CurveLoop = CType(m_doc.GetElement(lstStairsLandings(0)), StairsLanding).GetFootprintBoundary()
                If landingLoop Is Nothing Then
                    Return True
                End If

                Dim dArrLength As Double() = Nothing
                Dim curvePointIter = landingLoop.GetCurveLoopIterator()
                Dim arrGraphBlock As GraphicsBlock() = Nothing
                ' Builds one graphic and one length per footprint edge of the first landing;
                ' curves other than lines and arcs pass an empty collection to GetGraphyByObjCol.
                While (curvePointIter.MoveNext())
                    Dim colObj = New Collection
                    If TypeOf curvePointIter.Current Is Line Then
                        colObj.Add(curvePointIter.Current)
                    ElseIf TypeOf curvePointIter.Current Is Arc Then
                        colObj.Add(curvePointIter.Current)
                    End If
                    Dim newgraphy As GraphicsBlock = Nothing
                    Call Graphics2D.GetGraphyByObjCol(colObj, newgraphy)
                    If arrGraphBlock Is Nothing Then
                        ReDim Preserve arrGraphBlock(0)
                    Else
                        ReDim Preserve arrGraphBlock(arrGraphBlock.Length)
                    End If
                    arrGraphBlock(arrGraphBlock.Length - 1) = newgraphy

                    If dArrLength Is Nothing Then
                        ReDim Preserve dArrLength(0)
                    Else
                        ReDim Preserve dArrLength(dArrLength.Length)
                    End If
                    dArrLength(dArrLength.Length - 1) = curvePointIter.Current.ApproximateLength * 304.8
                End While
            End If


            Dim lstStairsRuns As List(Of ElementId) = CType(stair, Stairs).GetStairsRuns
            ' Only the first two runs, in the order GetStairsRuns returns them, are compared.
            If lstStairsRuns IsNot Nothing AndAlso lstStairsRuns.Count >= 2 Then
                Dim firstStairsRun As StairsRun = CType(m_doc.GetElement(lstStairsRuns(0)), StairsRun)
                ' For each run, half of its STAIRS_ELEVATION value in whole millimetres is
                ' subtracted from the measured gap; e.g. 0.5 ft gives 152.4, rounded to 152 and
                ' halved to 76.
                Dim firstToStair As Double = CInt(RevitLib.RevitVersionClass.GetElemParameter(firstStairsRun, STAIRS_ELEVATION).AsDouble() * 304.8) / 2.0

                ''楼梯路径
                Dim firstStairPath As CurveLoop = firstStairsRun.GetStairsPath()
                Dim firstlineobj As GraphicsBlock = Nothing
                If firstStairPath IsNot Nothing Then
                    Dim stairsPathCurveLoop = firstStairPath.GetCurveLoopIterator()
                    Dim dColl As New Collection
                    While (stairsPathCurveLoop.MoveNext())
                        If TypeOf stairsPathCurveLoop.Current Is Line Then
                            dColl.Add(CType(stairsPathCurveLoop.Current, Line))
                        ElseIf TypeOf stairsPathCurveLoop.Current Is Arc Then
                            dColl.Add(CType(stairsPathCurveLoop.Current, Arc))
                        End If
                    End While

                    ' All lines and arcs of the path are merged into one graphic, whose begin and
                    ' end points give the run's direction below.
                    Call Graphics2D.GetGraphyByObjCol(dColl, firstlineobj)
                End If

                Dim secondStairsRun As StairsRun = CType(m_doc.GetElement(lstStairsRuns(1)), StairsRun)
                Dim secondToStair As Double = CInt(RevitLib.RevitVersionClass.GetElemParameter(secondStairsRun, STAIRS_ELEVATION).AsDouble() * 304.8) / 2.0

                ''楼梯路径
                Dim secondStairPath As CurveLoop = secondStairsRun.GetStairsPath()
                Dim secondlineobj As GraphicsBlock = Nothing
                If secondStairPath IsNot Nothing Then
                    Dim stairsPathCurveLoop = secondStairPath.GetCurveLoopIterator()
                    Dim dColl As New Collection
                    While (stairsPathCurveLoop.MoveNext())
                        If TypeOf stairsPathCurveLoop.Current Is Line Then
                            dColl.Add(CType(stairsPathCurveLoop.Current, Line))
                        ElseIf TypeOf stairsPathCurveLoop.Current Is Arc Then
                            dColl.Add(CType(stairsPathCurveLoop.Current, Arc))
                        End If
                    End While

                    Call Graphics2D.GetGraphyByObjCol(dColl, secondlineobj)
                End If

                Dim begPt As New PointDouble
                Dim endPt As New PointDouble

                Call firstlineobj.GetBegEndPoint(begPt, endPt)
                Dim begpt1 As New PointDouble
                Dim endPt1 As New PointDouble
                Call secondlineobj.GetBegEndPoint(begpt1, endPt1)

                '1 计算两个梯段的之间的距离
                Dim dDistance As Double = ComponentMath.GetPtToLine(begPt, endPt, begpt1) - firstToStair - secondToStair

                ' Example: a 1400 mm distance between paths, minus halves of 100 and 100, leaves
                ' 1200, which fails the 500 mm default and returns False; a result of 450 returns
                ' True.
                If TJCondition > 0 Then
                    If Math.Abs(dDistance - TJCondition) < PRECISION OrElse dDistance < TJCondition Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    If Math.Abs(dDistance - 500.0) < PRECISION OrElse dDistance < 500.0 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            ElseIf lstStairsRuns IsNot Nothing AndAlso lstStairsRuns.Count > 0 OrElse lstStairsRuns.Count = 1 Then
                ' Taken for a stair with a single run; a stair with no runs falls through to the
                ' final Else and returns False.
                Dim firstStairsRun As StairsRun = CType(m_doc.GetElement(lstStairsRuns(0)), StairsRun)

                Dim firstToStair As Double = CInt(RevitLib.RevitVersionClass.GetElemParameter(firstStairsRun, STAIRS_ELEVATION).AsDouble() * 304.8) / 2.0

                ''楼梯路径
                Dim firstStairPath As CurveLoop = firstStairsRun.GetStairsPath()
                Dim firstlineobj As GraphicsBlock = Nothing
                If firstStairPath IsNot Nothing Then
                    Dim stairsPathCurveLoop = firstStairPath.GetCurveLoopIterator()
                    Dim dColl As New Collection
                    While (stairsPathCurveLoop.MoveNext())
                        If TypeOf stairsPathCurveLoop.Current Is Line Then
                            dColl.Add(CType(stairsPathCurveLoop.Current, Line))
                        ElseIf TypeOf stairsPathCurveLoop.Current Is Arc Then
                            dColl.Add(CType(stairsPathCurveLoop.Current, Arc))
                        End If
                    End While

                    Call Graphics2D.GetGraphyByObjCol(dColl, firstlineobj)
                End If

                Dim begPt As New PointDouble
                Dim endPt As New PointDouble

                ' This stair's level is matched by element id against each candidate's level.
                Dim stairLevel As Level = CType(Elevation.GetElemenetElevation(stair), Level)

                ' If colStair is Nothing or empty, no Return is executed and the function yields
                ' False, the default for Boolean.
                If colStair IsNot Nothing AndAlso colStair.Count > 0 Then
                    ' Starts at Integer.MaxValue, so if no parallel candidate is found the
                    ' threshold test below fails and the result is False.
                    Dim stairsDistance As Double = Integer.MaxValue

                    For Each ostair As Stairs In colStair
                        If CType(Elevation.GetElemenetElevation(ostair), Level).Id.IntegerValue <> stairLevel.Id.IntegerValue Then
                            Continue For
                        End If

                        ''必须是一跑的
                        If ostair.GetStairsLandings IsNot Nothing AndAlso ostair.GetStairsLandings.Count > 0 Then
                            ' Candidates with any landing are skipped.
                            Continue For
                        End If

                        ' Candidates must have exactly one run.
                        If ostair.GetStairsRuns Is Nothing OrElse ostair.GetStairsRuns.Count <> 1 Then
                            Continue For
                        End If

                        Dim oStairsRuns As List(Of ElementId) = CType(ostair, Stairs).GetStairsRuns
                        Dim oStairRun As StairsRun = CType(m_doc.GetElement(oStairsRuns(0)), StairsRun)
                        ' The same half-elevation deduction is applied, taken from the candidate's
                        ' only run.
                        Dim secondToStair As Double = CInt(RevitLib.RevitVersionClass.GetElemParameter(oStairRun, STAIRS_ELEVATION).AsDouble() * 304.8) / 2.0

                        ''楼梯路径
                        Dim sStairPath As CurveLoop = oStairRun.GetStairsPath()
                        Dim slineobj As GraphicsBlock = Nothing
                        If sStairPath IsNot Nothing Then
                            Dim sstairsPathCurveLoop = sStairPath.GetCurveLoopIterator()
                            Dim dColl As New Collection
                            While (sstairsPathCurveLoop.MoveNext())
                                If TypeOf sstairsPathCurveLoop.Current Is Line Then
                                    dColl.Add(CType(sstairsPathCurveLoop.Current, Line))
                                ElseIf TypeOf sstairsPathCurveLoop.Current Is Arc Then
                                    dColl.Add(CType(sstairsPathCurveLoop.Current, Arc))
                                End If
                            End While

                            Call Graphics2D.GetGraphyByObjCol(dColl, slineobj)
                        End If

                        Dim begpt1 As New PointDouble
                        Dim endPt1 As New PointDouble
                        Call slineobj.GetBegEndPoint(begpt1, endPt1)

                        ' If this stair's path produced no graphic, begPt and endPt remain the
                        ' freshly created points.
                        If firstlineobj IsNot Nothing Then
                            Call firstlineobj.GetBegEndPoint(begPt, endPt)
                        End If

                        '1 下边的梯段与上边的比较，如果id大，不用再计算面积
                        If ComponentMath.IsParallel(begPt, endPt, begpt1, endPt1) Then
                            ' For a parallel pair, only the stair with the smaller element id
                            ' evaluates the gap; the other returns False at once, so the pair is
                            ' assessed only once.
                            If CType(ostair, Element).Id.IntegerValue < stair.Id.IntegerValue Then
                                Return False
                            Else
                                '1 计算两个梯段的之间的距离
                                Dim dDistance As Double = ComponentMath.GetPtToLine(begPt, endPt, begpt1) - firstToStair - secondToStair

                                ' Keeps the nearest parallel neighbour; e.g. gaps of 800 and 450
                                ' leave 450, which passes the 500 mm default.
                                stairsDistance = Math.Min(dDistance, stairsDistance)
                            End If
                        End If

                    Next

                    If TJCondition > 0 Then
                        If Math.Abs(stairsDistance - TJCondition) < PRECISION OrElse stairsDistance < TJCondition Then
                            Return True
                        Else
                            Return False
                        End If
                    Else

                        If Math.Abs(stairsDistance - 500.0) < PRECISION OrElse stairsDistance < 500.0 Then
                            Return True
                        Else
                            Return False
                        End If
                    End If

                End If
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

End Class
