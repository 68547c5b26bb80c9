' Measures the landings and runs of a Revit stair for this class's stair figures. All lengths are
' in millimetres, obtained by scaling the API's feet values by 304.8. IsRectangularLanding turns
' each landing footprint into a GraphicsBlock, adds up the lengths of landing edges that lie along
' crossing walls, adds the areas of overlapping runs into subTDLG, and appends each landing's area
' to the caller's array. GetTJWidth derives a run length and a TJ width. With two or more runs the
' width comes from the gap between the first two run paths; with a single run it comes from the
' nearest parallel one-run stair on the same level in the class's colStair collection. Both
' methods read m_doc and return their results through ByRef arguments.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CADLib
Imports CADLib.LockClass
Imports CADLib.ObjecDataClass
Imports CADLib.Shape
Imports Autodesk.Revit.Attributes
Imports Graphics2DLib
Imports RevitGeometryLib
Imports CptLib
Imports GraphicsMathLib
Imports ComponentLib
Imports RevitLib
Imports ElevationLib
Imports BaseControlLib
Imports CommonLib
Imports ComponentProper
Imports System.Windows.Forms

Partial Public Class StairClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Returns True only when the element is a Stairs with exactly one landing and the caller
    ''' passed a width array that is not Nothing; width itself is never written here.
    ''' stairLandAreaObj is always replaced and subTDLG reset to 0. ptOverWallLen and area are added
    ''' onto whatever the caller passed, so values from an earlier call carry over unless the caller
    ''' clears them. stairRunAreaObj is read as pairs: a run outline followed by its area.
    ''' </summary>
    Private Function IsRectangularLanding(ByVal stair As Element, ByVal colCrossWall As Collection, ByVal stairRunLineObj As GraphicsBlock,
                                             ByVal IsLand As Boolean, _
                                             ByRef stairLandAreaObj As Collection,
                                             ByVal stairRunAreaObj As Collection,
                                             ByRef area() As Double,
                                             ByRef width() As Double,
                                             ByRef height() As Double,
                                             ByRef subTDLG As Double,
                                             ByRef ptOverWallLen As Double) As Boolean

        '识别休息平台是直跑梯段或者多跑梯段中邻边平台(其中斜线部分模拟统计)
        Dim m_bSuccess As Boolean
        subTDLG = 0

        ' A new collection is handed back even when the element is not a Stairs or has no
        ' landings, so the caller never reads outlines from an earlier call.
        stairLandAreaObj = New Collection


        ' An element that is not a Stairs, or a call with IsLand False, falls through with
        ' m_bSuccess still at its default of False.
        If TypeOf (stair) Is Autodesk.Revit.DB.Architecture.Stairs Then
            If IsLand = True Then
                '获取当前楼梯的所有休息平台
                Dim colStairLand As List(Of ElementId)
                colStairLand = CType(stair, Autodesk.Revit.DB.Architecture.Stairs).GetStairsLandings
                If colStairLand Is Nothing OrElse colStairLand.Count = 0 Then
                    m_bSuccess = False
                Else
                    For i As Integer = 0 To colStairLand.Count - 1
                        ' The CType cast throws if the id resolves to an element that is not a
                        ' StairsLanding.
                        Dim stairLand As Autodesk.Revit.DB.Architecture.StairsLanding = CType(m_doc.GetElement(colStairLand.Item(i)), Autodesk.Revit.DB.Architecture.StairsLanding)
                        '获取当前跑台草图边界曲线
                        Dim loopLand As Autodesk.Revit.DB.CurveLoop
                        ' The footprint boundary is the landing outline in plan. Only Line and Arc
                        ' segments are collected below; any other curve type is left out of the
                        ' outline.
                        loopLand = stairLand.GetFootprintBoundary()
                        If loopLand Is Nothing = False Then
                            Dim colSketch As Microsoft.VisualBasic.Collection
                            '从草图曲线CurveLoop获取所有Curve曲线
                            Dim stairLandLine As Autodesk.Revit.DB.CurveLoopIterator = loopLand.GetCurveLoopIterator
                            colSketch = New Microsoft.VisualBasic.Collection
                            '获取所有Curve曲线集合
                            While stairLandLine.MoveNext
                                If TypeOf (stairLandLine.Current) Is Autodesk.Revit.DB.Line Then
                                    colSketch.Add(CType((stairLandLine.Current), Autodesk.Revit.DB.Line))
                                ElseIf TypeOf (stairLandLine.Current) Is Autodesk.Revit.DB.Arc Then
                                    '圆弧
                                    colSketch.Add(CType(stairLandLine.Current, Autodesk.Revit.DB.Arc))
                                End If
                            End While
                            Dim lObj1 As GraphicsBlock = Nothing
                            ' GetGraphyByObjCol joins the collected curves into one GraphicsBlock.
                            ' When it yields Nothing, this landing adds nothing to any output.
                            Call Graphics2DLib.Graphics2D.GetGraphyByObjCol(colSketch, lObj1)
                            If lObj1 Is Nothing = False Then
                                stairLandAreaObj.Add(lObj1)

                                '统计平台边跟墙体的相互关系
                                If Not colCrossWall Is Nothing AndAlso colCrossWall.Count > 0 Then
                                    Dim dbminZ As Double = 0
                                    Dim dbmaxZ As Double = 0
                                    Dim MaxPoint As XYZ = Nothing
                                    Dim MinPoint As XYZ = Nothing
                                    ' The landing's vertical extent in millimetres, used to keep
                                    ' only walls whose height range meets the landing's. It stays
                                    ' 0 to 0 when no bounding box comes back.
                                    Call CalcGeometry3D.GetBoundingBoxMaxMin(m_doc, stairLand, MaxPoint, MinPoint)
                                    If MaxPoint IsNot Nothing AndAlso MinPoint IsNot Nothing Then
                                        dbmaxZ = MaxPoint.Z * 304.8
                                        dbminZ = MinPoint.Z * 304.8
                                    End If
                                    ' The landing outline is converted into a collection of line
                                    ' objects, and each one is tested against the wall below.
                                    Dim lineObjs As Collection = TransAreaobjToLineObj(lObj1)
                                    ' Continue For moves on to the next landing. That landing then
                                    ' also skips the run area sum and the area entry further down,
                                    ' although its outline stays in stairLandAreaObj.
                                    If lineObjs Is Nothing Then Continue For
                                    For Each elem As Element In colCrossWall
                                        ' Only walls accepted by IsQWall or IsTWall are measured.
                                        If IsQWall(elem) = True OrElse IsTWall(elem) = True Then
                                            Dim bottomZ As Integer = 0
                                            Dim topZ As Integer = 0
                                            ' Wall bottom and top come back as Integers, so the
                                            ' landing Z values are passed through CInt to match
                                            ' them in the IsCross test.
                                            Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(elem.Document, elem, bottomZ, topZ)

                                            If IsCross(CInt(dbmaxZ), CInt(dbminZ), bottomZ, topZ, 0) = True Then
                                                ' sketchObj gives the wall's direction for the
                                                ' parallel test; wallObj1 is the wall shape that the
                                                ' landing edges are overlaid on.
                                                Dim sketchObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
                                                Dim wallObj1 As GraphicsBlock = GetWallGraphy(elem)
                                                Dim arrWObj() As GraphicsBlock = Nothing
                                                For Each pObj As GraphicsBlock In lineObjs
                                                    ' Fills arrWObj with the pieces of edge pObj that
                                                    ' lie on the wall graphic.
                                                    Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, pObj, wallObj1, arrWObj)
                                                    If arrWObj Is Nothing = False Then
                                                        For Each lon As GraphicsBlock In arrWObj
                                                            ' Each landing edge parallel to the wall's sketch
                                                            ' line adds the length of every overlap
                                                            ' piece returned.
                                                            If GraphicsMathLib.LayerObjectClass.IsParallelObj(sketchObj, pObj) = True Then
                                                                '判断是否平行于墙中线
                                                                ptOverWallLen = ptOverWallLen + lon.CalcLen
                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                                '跑台加踏步面积
                                If Not stairRunAreaObj Is Nothing AndAlso stairRunAreaObj.Count > 0 Then
                                    ' Pairs are read with a 1-based Step 2 loop: Item(i1) is a run
                                    ' outline and Item(i1 + 1) is its area.
                                    Dim landrunArea As Double = 0
                                    Dim dbSuccessCount As Integer = 0
                                    For i1 As Integer = 1 To stairRunAreaObj.Count Step 2
                                        If GraphicsMathLib.OverlayClass.IsOverGraphy(stairRunAreaObj.Item(i1), lObj1) = True Then
                                            landrunArea = landrunArea + stairRunAreaObj.Item(i1 + 1)
                                            dbSuccessCount = dbSuccessCount + 1
                                        End If
                                    Next
                                    ' A landing touched by at most one run counts that run's area
                                    ' twice; a landing touched by two or more runs counts the sum
                                    ' once. For example, one run of area 2.5 adds 5, while runs of
                                    ' 2.5 and 3 add 5.5. With no overlapping run, landrunArea is 0
                                    ' and nothing is added.
                                    If dbSuccessCount <= 1 Then
                                        subTDLG = subTDLG + landrunArea * 2
                                    Else
                                        subTDLG = subTDLG + landrunArea
                                    End If
                                End If


                                '获取jlbbox
                                Dim llengthCnt As Double = 0
                                Dim lwidthCnt As Double = 0
                                Dim lareaCnt As Double = 0
                                ' CalcArea fills the length, width and area of the landing
                                ' outline.
                                Call CalcArea(lObj1, llengthCnt, lwidthCnt, lareaCnt)
                                ' Both branches append lareaCnt the same way, so area grows by one
                                ' entry for each landing that reaches this point, whatever its
                                ' length and width.
                                If llengthCnt > 0 AndAlso lwidthCnt > 0 Then
                                    If area Is Nothing Then
                                        ReDim area(0)
                                    Else
                                        ReDim Preserve area(area.Length)
                                    End If
                                    area(area.Length - 1) = lareaCnt
                                Else
                                    If area Is Nothing Then
                                        ReDim area(0)
                                    Else
                                        ReDim Preserve area(area.Length)
                                    End If
                                    area(area.Length - 1) = lareaCnt
                                End If
                            End If
                        End If
                    Next
                    ' colStairLand is known to be non-empty here, so the result depends only on
                    ' the count. More than one landing gives False; exactly one gives True only
                    ' when width is not Nothing.
                    If colStairLand Is Nothing OrElse colStairLand.Count = 0 Then
                        m_bSuccess = False
                    ElseIf Not colStairLand Is Nothing AndAlso colStairLand.Count = 1 Then
                        If width Is Nothing = False Then
                            m_bSuccess = True
                        Else
                            m_bSuccess = False
                        End If
                    Else
                        m_bSuccess = False
                    End If
                End If
            End If
        End If
        Return m_bSuccess
    End Function

    '获取TJ的宽度
    Private Sub GetTJWidth(ByVal stair As Element, ByVal IsRect As Boolean, ByRef tjWidth As Double, ByRef maxRunLength As Double)

        ' tjWidth is the clear gap between run paths after removing half of each run width;
        ' maxRunLength is a run length in millimetres. When IsRect is False and the stair has
        ' landings, run lengths are measured against the first landing's edges; otherwise a stair
        ' with more than two runs takes its shortest run path. An element that is not a Stairs, or
        ' has no runs, leaves both outputs as the caller passed them.
        If TypeOf (stair) Is Autodesk.Revit.DB.Architecture.Stairs Then
            Dim stairRunList As List(Of ElementId) = CType(stair, Autodesk.Revit.DB.Architecture.Stairs).GetStairsRuns
            If stairRunList Is Nothing OrElse stairRunList.Count = 0 Then Return

            tjWidth = 0
            maxRunLength = 0

            ''获取休息平台
            Dim colstairLandings As List(Of ElementId)
            ' colStairLanding gathers each landing outline as one joined GraphicsBlock for the
            ' overlap test later. widthStairLanding gathers the first landing's edges, one
            ' GraphicsBlock per curve.
            Dim colStairLanding As New Collection
            Dim widthStairLanding As New Collection
            colstairLandings = CType(stair, Autodesk.Revit.DB.Architecture.Stairs).GetStairsLandings
            If Not colstairLandings Is Nothing AndAlso colstairLandings.Count > 0 Then
                For Each stairLandingID As ElementId In colstairLandings
                    Dim stairLanding As Autodesk.Revit.DB.CurveLoop
                    stairLanding = (CType(m_doc.GetElement(stairLandingID), Autodesk.Revit.DB.Architecture.StairsLanding)).GetFootprintBoundary
                    If Not stairLanding Is Nothing Then
                        Dim stairLandingIter As Autodesk.Revit.DB.CurveLoopIterator = stairLanding.GetCurveLoopIterator
                        Dim colSketch As Microsoft.VisualBasic.Collection
                        '从草图曲线CurveLoop获取所有Curve曲线
                        colSketch = New Microsoft.VisualBasic.Collection
                        '获取所有Curve曲线集合
                        While stairLandingIter.MoveNext
                            If TypeOf (stairLandingIter.Current) Is Autodesk.Revit.DB.Line Then
                                colSketch.Add(CType((stairLandingIter.Current), Autodesk.Revit.DB.Line))
                            ElseIf TypeOf (stairLandingIter.Current) Is Autodesk.Revit.DB.Arc Then
                                '圆弧
                                colSketch.Add(CType(stairLandingIter.Current, Autodesk.Revit.DB.Arc))
                            End If
                        End While
                        Dim lineObj As GraphicsBlock = Nothing
                        Call Graphics2DLib.Graphics2D.GetGraphyByObjCol(colSketch, lineObj)
                        If Not lineObj Is Nothing Then
                            colStairLanding.Add(lineObj)
                        End If
                    End If
                Next
            End If

            ''获取休息平台的宽度
            Dim stairLandings As List(Of ElementId)
            Dim stairLanding1 As Autodesk.Revit.DB.CurveLoop
            stairLandings = CType(stair, Autodesk.Revit.DB.Architecture.Stairs).GetStairsLandings
            ' Landing edges are gathered only when IsRect is False. With IsRect True or no
            ' landings, the else branch runs instead and widthStairLanding stays empty.
            If Not stairLandings Is Nothing AndAlso stairLandings.Count > 0 AndAlso Not IsRect = True Then
                ' Only the first landing is read here, so on a stair with several landings the
                ' others never supply edges.
                stairLanding1 = (CType(m_doc.GetElement(stairLandings.Item(0)), Autodesk.Revit.DB.Architecture.StairsLanding)).GetFootprintBoundary
                If stairLanding1 IsNot Nothing Then
                    Dim stairLandingIter As Autodesk.Revit.DB.CurveLoopIterator = stairLanding1.GetCurveLoopIterator
                    While stairLandingIter.MoveNext()
                        Dim lobj As GraphicsBlock = Nothing
                        If TypeOf (stairLandingIter.Current) Is Autodesk.Revit.DB.Line Then
                            ' Each Line or Arc becomes its own GraphicsBlock, unlike the joined
                            ' outline above, so every edge can be compared with a run path on its
                            ' own.
                            Call Graphics2DLib.Graphics2D.GetGraphyByObjCol(New Collection From {CType(stairLandingIter.Current, Autodesk.Revit.DB.Line)}, lobj)
                            widthStairLanding.Add(lobj)
                        ElseIf TypeOf (stairLandingIter.Current) Is Autodesk.Revit.DB.Arc Then
                            '圆弧
                            Call Graphics2DLib.Graphics2D.GetGraphyByObjCol(New Collection From {CType(stairLandingIter.Current, Autodesk.Revit.DB.Arc)}, lobj)
                            widthStairLanding.Add(lobj)
                        End If
                        '需求改变,休息平台的长度不去掉轮廓中处于中部的部分
                    End While
                End If
            Else
                Dim stairRunObjs As List(Of ElementId)
                stairRunObjs = CType(stair, Autodesk.Revit.DB.Architecture.Stairs).GetStairsRuns
                ' Only stairs with three or more runs get a length here. With one or two runs,
                ' maxRunLength stays 0 and the measurement below runs.
                If stairRunObjs IsNot Nothing AndAlso stairRunObjs.Count > 2 Then
                    ' The start value is overwritten by the length of the last curve in the first
                    ' run's path.
                    Dim totalTJRunLen As Double = 2147483647
                    Dim stairRunIter1 As Autodesk.Revit.DB.CurveLoopIterator = CType(m_doc.GetElement(stairRunObjs.Item(0)), Autodesk.Revit.DB.Architecture.StairsRun).GetStairsPath.GetCurveLoopIterator
                    While stairRunIter1.MoveNext()
                        totalTJRunLen = stairRunIter1.Current.ApproximateLength * 304.8
                    End While

                    ' Visiting every curve of every run, the first run included, leaves the
                    ' smallest length. For example, paths of 3000, 2800 and 3100 give a
                    ' maxRunLength of 2800.
                    For Each runID As ElementId In stairRunObjs
                        Dim stairRunIter2 As Autodesk.Revit.DB.CurveLoopIterator = CType(m_doc.GetElement(runID), Autodesk.Revit.DB.Architecture.StairsRun).GetStairsPath.GetCurveLoopIterator
                        While stairRunIter2.MoveNext()
                            If totalTJRunLen > stairRunIter2.Current.ApproximateLength * 304.8 Then
                                totalTJRunLen = stairRunIter2.Current.ApproximateLength * 304.8
                            End If
                        End While
                    Next
                    maxRunLength = totalTJRunLen
                End If
            End If

            ' Reached when no length was set above. Because widthStairLanding is filled only on
            ' the landing branch, the runs add nothing here when it is empty, and maxRunLength
            ' stays 0.
            If maxRunLength <= 0 Then
                '获取最大梯段长度
                Dim arrlen() As Double = Nothing
                For Each runID As ElementId In stairRunList
                    '获取当前梯段
                    If TypeOf (m_doc.GetElement(runID)) Is Autodesk.Revit.DB.Architecture.StairsRun Then
                        '将梯段路径转化线条
                        Dim stairRunIter1 As Autodesk.Revit.DB.CurveLoopIterator = CType(m_doc.GetElement(runID), Autodesk.Revit.DB.Architecture.StairsRun).GetStairsPath.GetCurveLoopIterator
                        Dim statsRunLine As GraphicsBlock = Nothing
                        ' Each pass replaces statsRunLine, so a path made of several curves is
                        ' represented by its last Line or Arc only.
                        While stairRunIter1.MoveNext()
                            If TypeOf (stairRunIter1.Current) Is Autodesk.Revit.DB.Line Then
                                Call Graphics2DLib.Graphics2D.GetGraphyByObjCol(New Collection From {CType(stairRunIter1.Current, Autodesk.Revit.DB.Line)}, statsRunLine)
                            ElseIf TypeOf (stairRunIter1.Current) Is Autodesk.Revit.DB.Arc Then
                                '圆弧
                                Call Graphics2DLib.Graphics2D.GetGraphyByObjCol(New Collection From {CType(stairRunIter1.Current, Autodesk.Revit.DB.Arc)}, statsRunLine)
                            End If
                        End While
                        '获取梯段宽度
                        Dim runwidth As Integer = RevitLib.RevitVersionClass.GetElemParameter(CType(m_doc.GetElement(runID), Autodesk.Revit.DB.Architecture.StairsRun), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(32802)).AsDouble * 304.8

                        ' runwidth is an Integer, so the parameter value scaled by 304.8 is
                        ' rounded to whole millimetres before being halved below.
                        If Not widthStairLanding Is Nothing AndAlso widthStairLanding.Count > 0 Then
                            '找出跟statsRunLine平行的平台
                            Dim maxWidth As Double = 0
                            Dim maxLen As Integer = 0
                            Dim runLen As Double = 0
                            ' A landing edge counts when it is parallel to the run path and its
                            ' start point lies within 1 mm of half the run width from the path
                            ' line. maxLen counts such edges, runLen takes the path length, and
                            ' maxWidth takes the smallest sum of edge length plus path length. For
                            ' example, a 3000 path with matching edges of 1200 and 1500 gives
                            ' maxWidth 4200.
                            For Each tLineObjs As GraphicsBlock In widthStairLanding
                                Dim rPS As New PointDouble
                                Dim rPE As New PointDouble
                                Call tLineObjs.GetBegEndPoint(rPS, rPE)
                                Dim lPS As New PointDouble
                                Dim lPE As New PointDouble
                                Call statsRunLine.GetBegEndPoint(lPS, lPE)
                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(tLineObjs, statsRunLine) Then
                                    If System.Math.Abs(GraphicsMathLib.ComponentMath.GetPtToLine(lPS, lPE, rPS) - runwidth / 2) < 1 Then
                                        maxLen = maxLen + 1
                                        runLen = statsRunLine.CalcLen
                                        If maxWidth = 0 Then
                                            maxWidth = tLineObjs.CalcLen + statsRunLine.CalcLen
                                        Else
                                            If maxWidth > tLineObjs.CalcLen + statsRunLine.CalcLen Then
                                                maxWidth = tLineObjs.CalcLen + statsRunLine.CalcLen
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                            '统计跟休息台面积重叠部分
                            If Not colStairLanding Is Nothing AndAlso colStairLanding.Count > 0 Then
                                ' For each landing outline, the pieces of the run path lying
                                ' inside it are subtracted from both maxWidth and runLen.
                                For Each colLandObj As GraphicsBlock In colStairLanding
                                    Dim arrObj() As GraphicsBlock = Nothing
                                    Call GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, statsRunLine, colLandObj, arrObj)
                                    If Not arrObj Is Nothing Then
                                        Dim dbTotalLen As Double = 0
                                        For Each ll As GraphicsBlock In arrObj
                                            dbTotalLen = dbTotalLen + ll.CalcLen
                                            maxWidth = maxWidth - ll.CalcLen
                                        Next

                                        For Each ll As GraphicsBlock In arrObj
                                            runLen = runLen - ll.CalcLen
                                        Next

                                        ' GetNotOverPart yields the path pieces outside the
                                        ' landing, and dblen is whatever is neither the longest
                                        ' free piece nor overlap. For example, a 3000 path with a
                                        ' 1000 overlap in its middle leaves free pieces of 1200
                                        ' and 800, giving dblen 3000 - 1200 - 1000 = 800. runLen
                                        ' then ends at 3000 - 1000 - 800 = 1200, the longest free
                                        ' piece. A 1000 overlap at one end leaves a single 2000
                                        ' piece and dblen 0.
                                        Dim arrNotObj() As GraphicsBlock = Nothing
                                        Call GetNotOverPart(statsRunLine, arrObj, arrNotObj)
                                        If Not arrNotObj Is Nothing Then
                                            Dim totalLen As Double = 0
                                            For Each ll As GraphicsBlock In arrNotObj
                                                If ll.CalcLen > totalLen Then
                                                    totalLen = ll.CalcLen
                                                End If
                                            Next
                                            Dim dblen As Double = statsRunLine.CalcLen - totalLen - dbTotalLen
                                            '获取没有踏步的重叠长度
                                            maxWidth = maxWidth - dblen
                                            runLen = runLen - dblen
                                        End If
                                    End If
                                Next
                            End If

                            ' arrlen gains one entry per run while landing edges exist. Exactly
                            ' one matching edge stores runLen; zero or several store maxWidth.
                            If arrlen Is Nothing Then
                                ReDim arrlen(0)
                            Else
                                ReDim Preserve arrlen(arrlen.Length)
                            End If
                            If maxLen = 1 Then
                                arrlen(arrlen.Length - 1) = runLen
                            Else
                                arrlen(arrlen.Length - 1) = maxWidth
                            End If

                        End If
                    End If
                Next

                ' The largest entry becomes maxRunLength.
                If arrlen IsNot Nothing AndAlso arrlen.Length > 0 Then
                    Dim dbMaxLength As Double = arrlen(0)
                    For Each lg As Double In arrlen
                        If lg > dbMaxLength Then
                            dbMaxLength = lg
                        End If
                    Next
                    maxRunLength = dbMaxLength
                End If
            End If

            '获取TJ宽度
            Dim totalRunObj As List(Of ElementId) = CType(stair, Autodesk.Revit.DB.Architecture.Stairs).GetStairsRuns

            ' With two or more runs, only the first two decide tjWidth. Their paths are rebuilt
            ' from every Line and Arc, not from the last curve only.
            If Not totalRunObj Is Nothing AndAlso totalRunObj.Count >= 2 Then
                Dim run1obj As Autodesk.Revit.DB.Architecture.StairsRun = m_doc.GetElement(totalRunObj(0))
                'getwidth
                Dim run1Width As Integer = RevitLib.RevitVersionClass.GetElemParameter(run1obj, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(32802)).AsDouble * 304.8
                ' Half of each run width is taken off the path-to-path distance below.
                Dim run1width2 As Double = run1Width / 2

                Dim run1Path As CurveLoop = run1obj.GetStairsPath
                Dim run1Line As GraphicsBlock = Nothing
                If run1Path IsNot Nothing Then
                    Dim curveLoopIte As Autodesk.Revit.DB.CurveLoopIterator = run1Path.GetCurveLoopIterator()
                    Dim colSketch As New Collection
                    '获取所有Curve曲线集合
                    While curveLoopIte.MoveNext()
                        If TypeOf (curveLoopIte.Current) Is Autodesk.Revit.DB.Line Then
                            colSketch.Add(CType(curveLoopIte.Current, Autodesk.Revit.DB.Line))
                        ElseIf TypeOf (curveLoopIte.Current) Is Autodesk.Revit.DB.Arc Then
                            colSketch.Add(CType(curveLoopIte.Current, Autodesk.Revit.DB.Arc))
                        End If
                    End While
                    Call Graphics2D.GetGraphyByObjCol(colSketch, run1Line)
                End If


                Dim run2obj As Autodesk.Revit.DB.Architecture.StairsRun = m_doc.GetElement(totalRunObj(1))
                'getwidth
                Dim run2Width As Integer = RevitLib.RevitVersionClass.GetElemParameter(run2obj, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(32802)).AsDouble * 304.8
                Dim run2width2 As Double = run2Width / 2
                Dim run2Path As CurveLoop = run2obj.GetStairsPath
                Dim run2Line As GraphicsBlock = Nothing
                If run2Path IsNot Nothing Then
                    Dim curveLoopIte As Autodesk.Revit.DB.CurveLoopIterator = run2Path.GetCurveLoopIterator()
                    Dim colSketch As New Collection
                    '获取所有Curve曲线集合
                    While curveLoopIte.MoveNext()
                        If TypeOf (curveLoopIte.Current) Is Autodesk.Revit.DB.Line Then
                            colSketch.Add(CType(curveLoopIte.Current, Autodesk.Revit.DB.Line))
                        ElseIf TypeOf (curveLoopIte.Current) Is Autodesk.Revit.DB.Arc Then
                            colSketch.Add(CType(curveLoopIte.Current, Autodesk.Revit.DB.Arc))
                        End If
                    End While
                    Call Graphics2D.GetGraphyByObjCol(colSketch, run2Line)
                End If

                '计算两条路径线的宽度


                '判断run1Line,run2Line的平行关系,平行才能计算
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(run1Line, run2Line) = False Then
                    '平行才能计算
                    tjWidth = 0
                Else
                    ' Reached only for parallel paths; non-parallel ones leave tjWidth at 0. The
                    ' gap is the distance from run2's start point to run1's path line minus both
                    ' half widths. For example, paths 2400 apart with run widths 1200 and 1000
                    ' give 2400 - 600 - 500 = 1300.
                    Dim run1LineP1 As New PointDouble
                    Dim run1LineP2 As New PointDouble
                    Call run1Line.GetBegEndPoint(run1LineP1, run1LineP2)
                    Dim run2LineP1 As New PointDouble
                    Dim run2LineP2 As New PointDouble
                    Call run2Line.GetBegEndPoint(run2LineP1, run2LineP2)

                    '计算边线到路径线距离
                    Dim dbdis As Double = GraphicsMathLib.ComponentMath.GetPtToLine(run1LineP1, run1LineP2, run2LineP1) - run1width2 - run2width2
                    tjWidth = dbdis
                End If
            ElseIf Not totalRunObj Is Nothing AndAlso totalRunObj.Count = 1 Then
                '单跑直梯

                maxRunLength = 0
                ' For a single run, maxRunLength is reset and the gap is measured to other stairs
                ' instead. Each candidate is a one-run stair in colStair with no landings, on the
                ' same level, whose path is parallel to this run's path.
                Dim run1obj As Autodesk.Revit.DB.Architecture.StairsRun = m_doc.GetElement(totalRunObj(0))
                'getwidth
                Dim run1Width As Integer = RevitLib.RevitVersionClass.GetElemParameter(run1obj, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(32802)).AsDouble * 304.8
                Dim run1width2 As Double = run1Width / 2

                Dim run1Path As CurveLoop = run1obj.GetStairsPath
                Dim run1Line As GraphicsBlock = Nothing
                If run1Path IsNot Nothing Then
                    Dim curveLoopIte As Autodesk.Revit.DB.CurveLoopIterator = run1Path.GetCurveLoopIterator()
                    Dim colSketch As New Collection
                    '获取所有Curve曲线集合
                    While curveLoopIte.MoveNext()
                        If TypeOf (curveLoopIte.Current) Is Autodesk.Revit.DB.Line Then
                            colSketch.Add(CType(curveLoopIte.Current, Autodesk.Revit.DB.Line))
                        ElseIf TypeOf (curveLoopIte.Current) Is Autodesk.Revit.DB.Arc Then
                            colSketch.Add(CType(curveLoopIte.Current, Autodesk.Revit.DB.Arc))
                        End If
                    End While
                    Call Graphics2D.GetGraphyByObjCol(colSketch, run1Line)
                End If

                Dim startPoint As New PointDouble
                Dim endPoint As New PointDouble
                ' startPoint and endPoint stay as new PointDouble values when the path yields no
                ' graphic.
                If run1Line IsNot Nothing Then Call run1Line.GetBegEndPoint(startPoint, endPoint)
                Dim ele As Autodesk.Revit.DB.Level = Elevation.GetElemenetElevation(stair)
                ' When colStair is Nothing or empty, tjWidth and maxRunLength both stay 0.
                If Not colStair Is Nothing AndAlso colStair.Count > 0 Then
                    ' The Integer maximum marks that no match has been found yet; System.Math.Min
                    ' replaces it with the first candidate's gap.
                    Dim tjminWidth As Double = 2147483647
                    Dim tjRunPath As GraphicsBlock() = Nothing
                    For Each currStair As Autodesk.Revit.DB.Architecture.Stairs In colStair

                        ' Stairs are matched on level by comparing the Id of the Level returned
                        ' for each stair with this stair's Level Id.
                        If CType(Elevation.GetElemenetElevation(currStair), Autodesk.Revit.DB.Level).Id.IntegerValue = ele.Id.IntegerValue Then
                            If currStair.GetStairsLandings Is Nothing OrElse currStair.GetStairsLandings.Count <= 0 Then

                                If Not currStair.GetStairsRuns Is Nothing AndAlso currStair.GetStairsRuns.Count = 1 Then

                                    Dim stairrun1 As List(Of ElementId) = CType(currStair.GetStairsRuns, List(Of ElementId))
                                    Dim tjrun1obj As Autodesk.Revit.DB.Architecture.StairsRun = m_doc.GetElement(stairrun1(0))
                                    'getwidth
                                    Dim tjrun1Width As Integer = RevitLib.RevitVersionClass.GetElemParameter(tjrun1obj, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(32802)).AsDouble * 304.8
                                    Dim tjrun1width2 As Double = tjrun1Width / 2

                                    Dim tjrun1Path As CurveLoop = tjrun1obj.GetStairsPath
                                    Dim tjrun1Line As GraphicsBlock = Nothing
                                    If tjrun1Path IsNot Nothing Then
                                        Dim curveLoopIte As Autodesk.Revit.DB.CurveLoopIterator = tjrun1Path.GetCurveLoopIterator()
                                        Dim colSketch As New Collection
                                        '获取所有Curve曲线集合
                                        While curveLoopIte.MoveNext()
                                            If TypeOf (curveLoopIte.Current) Is Autodesk.Revit.DB.Line Then
                                                colSketch.Add(CType(curveLoopIte.Current, Autodesk.Revit.DB.Line))
                                            ElseIf TypeOf (curveLoopIte.Current) Is Autodesk.Revit.DB.Arc Then
                                                colSketch.Add(CType(curveLoopIte.Current, Autodesk.Revit.DB.Arc))
                                            End If
                                        End While
                                        Call Graphics2D.GetGraphyByObjCol(colSketch, tjrun1Line)
                                    End If

                                    Dim tjrunStartPoint As New PointDouble
                                    Dim tjrunendPoint As New PointDouble
                                    Call tjrun1Line.GetBegEndPoint(tjrunStartPoint, tjrunendPoint)

                                    ' Each parallel candidate's path is kept for GetTJLenght, and
                                    ' its gap competes for the minimum. The gap is the distance
                                    ' from the candidate's start point to this run's path line,
                                    ' minus both half widths. For example, distances of 1800 and
                                    ' 2500 with half widths of 600 each give gaps of 600 and 1300,
                                    ' so 600 wins.
                                    If GraphicsMathLib.ComponentMath.IsParallel(startPoint, endPoint, tjrunStartPoint, tjrunendPoint) Then
                                        If tjRunPath Is Nothing Then
                                            ReDim tjRunPath(0)
                                        Else
                                            ReDim Preserve tjRunPath(tjRunPath.Length)
                                        End If
                                        tjRunPath(tjRunPath.Length - 1) = tjrun1Line
                                        tjminWidth = System.Math.Min(GraphicsMathLib.ComponentMath.GetPtToLine(startPoint, endPoint, tjrunStartPoint) - run1width2 - tjrun1width2, tjminWidth)
                                    End If
                                End If
                            End If
                        End If
                    Next

                    ' With no parallel candidate, the start value is still in place; anything
                    ' above 500000 is treated as no match and reported as 0.
                    If tjminWidth > 500000 Then
                        tjminWidth = 0
                    End If
                    ' maxRunLength comes from GetTJLenght over this run's path and the kept
                    ' parallel paths. tjRunPath is Nothing when no candidate matched.
                    maxRunLength = GetTJLenght(run1Line, tjRunPath)
                    tjWidth = tjminWidth

                End If
            End If

        End If
    End Sub

End Class
