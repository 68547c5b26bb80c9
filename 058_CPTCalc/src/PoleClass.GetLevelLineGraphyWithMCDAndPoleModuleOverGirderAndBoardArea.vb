' Measures how a pole or wall in the Revit model meets neighbouring elements in plan and height.
' GetLevelLineGraphyWithMCD cuts a host's outline line into pieces covered by doors, windows,
' openings and CptLib.StrLib.jikoukuang elements whose host id is in colSubWallId.
' GetGZZOverQFGLineParam collects the pieces of a pole line covered by girder footprints.
' GetPoleModuleOverGirderAndBoardArea sums the covered floor, girder and priority-3 girder areas
' along each edge of a pole's outline. All three compare height ranges with IsCross, and the first
' two intersect plan graphics with OverlayClass.GetOverObj1Graphy. They share the fields m_doc and
' m_app and pass results back through return values or through ByRef collections and totals that
' the caller owns.
Imports Autodesk.Revit.DB
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class PoleClass
    Inherits BaseGraphy


    ''' <summary>
    ''' Returns Nothing when colCrossMCD is Nothing but an empty list when hostAreaGraphy is
    ''' Nothing, so callers must tell these two cases apart. For each candidate hosted on a listed
    ''' wall whose heights cross the host's, it widens the element's location line by half the wall
    ''' thickness into a footprint. The footprint is kept only if an edge not parallel to that line
    ''' overlaps hostAreaGraphy.
    ''' </summary>
    Private Function GetLevelLineGraphyWithMCD(host As Element, hostAreaGraphy As GraphicsBlock, lineGraphy As GraphicsBlock, hostUpheight As Double, hostDownheight As Double, colCrossMCD As Collection, colSubWallId As Collection) As List(Of LevelLineGraphy)
        If colCrossMCD Is Nothing Then Return Nothing
        Dim colLineGraphy As New List(Of LevelLineGraphy)
        If hostAreaGraphy Is Nothing Then
            Return colLineGraphy
        End If

        ' hostUpheight and hostDownheight are ByVal, so refreshing them here from the model
        ' affects only this call; for a host that is neither pole nor wall, the passed values are
        ' used unchanged.
        Dim strName As String = MemoryProperDataClass.GetComponentClassName(host, m_doc, CptLib.StrLib.kullanwaite)
        Dim jud As New Judgement
        If jud.IsPole(strName) Then
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, host, hostUpheight, hostDownheight)
        ElseIf jud.IsWall(strName) Then
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, host, hostUpheight, hostDownheight)
        End If
        ' colCrossMCD is an untyped Collection and each item is cast to Element by the loop, so
        ' items of any other type would fail at runtime.
        For Each elem As Element In colCrossMCD
            Dim plyThick As Integer = 0
            Dim hostEle As Element = Nothing
            ' Only FamilyInstance and Opening have a host read here; any other element type keeps
            ' hostEle as Nothing and is skipped by the check below.
            If TypeOf elem Is FamilyInstance Then
                hostEle = CType(elem, FamilyInstance).Host
            ElseIf TypeOf elem Is Opening Then
                hostEle = CType(elem, Opening).Host
            End If
            ' colSubWallId holds integer element ids, so the match is against Id.IntegerValue;
            ' this host wall's thickness later sets the footprint width.
            If hostEle IsNot Nothing AndAlso colSubWallId.Contains(hostEle.Id.IntegerValue) Then
                plyThick = MemoryProperDataClass.GetWallPlyByType(m_doc, hostEle)
                Dim mcdUp As Double = 0
                Dim mcdDown As Double = 0
                MemoryProperDataClass.GetMCDRealUDHeight(m_doc, elem, mcdUp, mcdDown)
                ' Assigning a Double to an Integer rounds to the nearest whole number, with halves
                ' going to even (2999.5 becomes 3000, and 3000.5 also becomes 3000), so IsCross
                ' compares whole-unit heights.
                Dim upH As Integer = hostUpheight
                Dim downH As Integer = hostDownheight
                Dim toUpH As Integer = mcdUp
                Dim toDownH As Integer = mcdDown
                Dim isCross As Integer = 0
                If Not BaseGraphy.IsCross(upH, downH, toUpH, toDownH, isCross) Then
                    Continue For
                End If
                ' Elements of this class can yield several location lines from
                ' ConstructMLCLocation, each with its own heights. All other elements get a single
                ' line and use the heights read above.
                If MemoryProperDataClass.GetComponentClassName(elem, m_doc, CptLib.StrLib.kullanwaite) = CptLib.StrLib.jikoukuang Then '集控箱
                    Dim col As Collection = ConstructMLCLocation(m_doc, elem)
                    For Each y As LevelLineGraphy In col
                        Dim opyObj As CadLib.PolyLineBlock
                        ' plyThick is an Integer, but plyThick / 2 is a Double, so a wall 205
                        ' thick gives 102.5.
                        Dim graphyblock As CadLib.GraphicsBlock = GetAreaObj(y.lineGraphy, plyThick / 2)
                        If graphyblock Is Nothing Then
                            Continue For
                        End If
                        ' tsgBool starts True and is cleared only when a non-parallel edge meets
                        ' the host area; if it stays True, the item is dropped.
                        Dim tsgBool As Boolean = True
                        If TypeOf graphyblock Is CadLib.PolyLineBlock Then
                            opyObj = graphyblock
                            Dim Os As CadLib.GraphicsBlock = Nothing
                            ' The closing edge runs from ps(Length-2) back to ps(0). With five
                            ' points, k runs from 0 to 3, giving edges 0-1, 1-2, 2-3 and 3-0, so
                            ' ps(4) is never an endpoint.
                            For k As Integer = 0 To opyObj.ps.Length() - 2
                                If k < opyObj.ps.Length() - 2 Then
                                    Os = LayerObjectClass.ConstructGraphy(opyObj.ps(k), opyObj.ps(k + 1))
                                Else
                                    Os = LayerObjectClass.ConstructGraphy(opyObj.ps(k), opyObj.ps(0))
                                End If
                                ' Edges parallel to the location line are ignored, so only the
                                ' non-parallel edges decide whether the footprint overlaps the
                                ' host.
                                If LayerObjectClass.IsParallelObj(Os, y.lineGraphy) = True Then
                                    Continue For
                                End If
                                If OverlayClass.IsOverGraphy1(Os, hostAreaGraphy) Then
                                    tsgBool = False
                                    Exit For
                                End If
                            Next
                        ElseIf TypeOf graphyblock Is CadLib.UnionBlock Then
                            Dim unionBlck As CadLib.UnionBlock = graphyblock
                            For Each blk As CadLib.GraphicsBlock In unionBlck.data
                                If LayerObjectClass.IsParallelObj(blk, y.lineGraphy) = True Then
                                    Continue For
                                End If
                                If OverlayClass.IsOverGraphy1(blk, hostAreaGraphy) Then
                                    tsgBool = False
                                    Exit For
                                End If
                            Next
                        End If
                        If tsgBool Then
                            Continue For
                        End If
                        Dim out As CadLib.GraphicsBlock() = Nothing
                        ' out receives the graphics GetOverObj1Graphy derives from lineGraphy and
                        ' the footprint; Nothing adds no entry, and otherwise each piece becomes
                        ' one result.
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, graphyblock, out)
                        If out Is Nothing Then
                            Continue For
                        End If
                        For Each blck As CadLib.GraphicsBlock In out
                            Dim gBlock As New LevelLineGraphy
                            gBlock.lineGraphy = blck
                            gBlock.upheight = y.upheight
                            gBlock.downheight = y.downheight
                            ' This entry keeps the element itself and the per-line heights from
                            ' ConstructMLCLocation. The branch below instead records the host wall
                            ' and the element's own heights.
                            gBlock.elem = elem
                            colLineGraphy.Add(gBlock)
                        Next
                    Next
                Else
                    Dim lineObj As CadLib.GraphicsBlock = Nothing
                    ' Openings use their hole location, and other hosted instances use their door
                    ' or window location line; either may be Nothing, which skips the element.
                    If TypeOf elem Is Opening Then
                        lineObj = BaseGraphy.ConstructHoleLocation(m_doc, elem)
                    Else
                        lineObj = BaseGraphy.ConstructDoorWindowLocation(m_doc, elem)
                    End If
                    If lineObj Is Nothing Then
                        Continue For
                    End If
                    Dim graphyblock As CadLib.GraphicsBlock = GetAreaObj(lineObj, plyThick / 2)
                    If graphyblock Is Nothing Then
                        Continue For
                    End If
                    Dim tsgBool As Boolean = True
                    If TypeOf graphyblock Is CadLib.PolyLineBlock Then
                        Dim opyObj As CadLib.PolyLineBlock = graphyblock
                        Dim Os As CadLib.GraphicsBlock = Nothing
                        ' Same edge walk as the branch above: the last edge closes to ps(0), and
                        ' edges parallel to lineObj are skipped.
                        For k As Integer = 0 To opyObj.ps.Length() - 2
                            If k < opyObj.ps.Length() - 2 Then
                                Os = LayerObjectClass.ConstructGraphy(opyObj.ps(k), opyObj.ps(k + 1))
                            Else
                                Os = LayerObjectClass.ConstructGraphy(opyObj.ps(k), opyObj.ps(0))
                            End If
                            If LayerObjectClass.IsParallelObj(Os, lineObj) = True Then
                                Continue For
                            End If
                            If OverlayClass.IsOverGraphy1(Os, hostAreaGraphy) Then
                                tsgBool = False
                                Exit For
                            End If
                        Next
                    ElseIf TypeOf graphyblock Is CadLib.UnionBlock Then
                        Dim unionBlck As CadLib.UnionBlock = graphyblock
                        For Each blk As CadLib.GraphicsBlock In unionBlck.data
                            If LayerObjectClass.IsParallelObj(blk, lineObj) = True Then
                                Continue For
                            End If
                            If OverlayClass.IsOverGraphy1(blk, hostAreaGraphy) Then
                                tsgBool = False
                                Exit For
                            End If
                        Next
                    End If
                    If tsgBool Then
                        Continue For
                    End If
                    Dim out As CadLib.GraphicsBlock() = Nothing
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, graphyblock, out)
                    If out Is Nothing Then
                        Continue For
                    End If
                    For Each blck As CadLib.GraphicsBlock In out
                        Dim gBlock As New LevelLineGraphy
                        gBlock.lineGraphy = blck
                        gBlock.upheight = mcdUp
                        gBlock.downheight = mcdDown
                        ' The entry points at the host wall, not at the door, window or opening,
                        ' while the heights remain the element's own.
                        gBlock.elem = hostEle
                        colLineGraphy.Add(gBlock)
                    Next
                End If
            End If
        Next
        ' Results from all elements are appended in iteration order, and one element may
        ' contribute several pieces.
        Return colLineGraphy
    End Function


    ''' <summary>
    ''' 获取与区域轮廓线重叠的四面挂
    ''' </summary>
    Private Sub GetGZZOverQFGLineParam(elem As Element, colCrossQFGCT As Collection, poleLineGraphy As GraphicsBlock, ByRef qfgLineParam As List(Of CptLib.OverObjClass))
        ' Exits without touching qfgLineParam when there are no candidates, so it may stay
        ' Nothing. Otherwise, new entries are appended after any entries the caller passed in.
        If colCrossQFGCT Is Nothing OrElse colCrossQFGCT.Count = 0 Then Exit Sub
        If qfgLineParam Is Nothing Then
            qfgLineParam = New List(Of CptLib.OverObjClass)
        End If
        Dim uheight As Double = 0
        Dim downheight As Double = 0
        ' The heights of elem are always read as a pole's, whatever kind of element elem is.
        MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, elem, uheight, downheight)
        Dim toUheigth As Double = 0
        Dim toDownHeight As Double = 0
        Dim qfgLineObj As GraphicsBlock = Nothing
        ' Only FamilyInstance items are handled; any other item is skipped without notice.
        For Each Te As Element In colCrossQFGCT '仅仅计算四面挂
            If TypeOf Te Is FamilyInstance Then
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, Te, toDownHeight, toUheigth) '获取该构件的标高上下口
                ' Heights are rounded to Integer, as in GetLevelLineGraphyWithMCD, before the
                ' overlap test.
                Dim upH As Integer = uheight
                Dim downH As Integer = downheight
                Dim toUpH As Integer = toUheigth
                Dim toDownH As Integer = toDownHeight
                Dim isCross As Integer = 0
                If Not BaseGraphy.IsCross(upH, downH, toUpH, toDownH, isCross) Then
                    Continue For
                End If
                ' The girder's plan footprint is intersected with poleLineGraphy. Each resulting
                ' piece is stored with the girder's heights and integer id, so later code can look
                ' the element up again.
                qfgLineObj = BaseGraphy.ConstructGirderAreaObj(Te)
                If qfgLineObj IsNot Nothing Then
                    Dim outObj As CadLib.GraphicsBlock() = Nothing
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, poleLineGraphy, qfgLineObj, outObj)
                    If outObj IsNot Nothing Then
                        For Each qfgLine As CadLib.GraphicsBlock In outObj
                            Dim gBlock As New CptLib.OverObjClass
                            gBlock.obj = qfgLine
                            gBlock.upHeight = toUheigth
                            gBlock.downHeight = toDownHeight
                            gBlock.id = Te.Id.IntegerValue
                            qfgLineParam.Add(gBlock)
                        Next
                    End If
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Adds to boardArea, girderArea and rfqGirderArea rather than resetting them, and records
    ''' every counted element id in col3DCheckId, which must not be Nothing. Each edge of the pole's
    ''' outline is matched against floors and girders, and covered length times vertical overlap is
    ''' added per class. Floor pieces from the second returned set are then subtracted from
    ''' boardArea.
    ''' </summary>
    Private Sub GetPoleModuleOverGirderAndBoardArea(pole As Element, mbGirderCondition As Double, colCrossFloor As Collection, colCrossGirder As Collection, colCrossRFQGirder As List(Of GirderInfo), isCalcEdgeOverlay As Boolean, isUltra As Boolean, ultraCondition As Double,
                                                wallLineParam As Collection, ByRef wallGirderBoardLineParam As Collection, ByRef boardArea As Double, ByRef girderArea As Double, ByRef rfqGirderArea As Double, ByRef col3DCheckId As Collection)
        ' When all three candidate sets are Nothing or empty, nothing can cover the pole and the
        ' totals are left untouched.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) Then
            Exit Sub
        End If
        ' These heights are Integers and are passed straight to IsCross below.
        Dim uHeight As Integer = 0
        Dim downHeight As Integer = 0

        MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, uHeight, downHeight)

        ' Example: a pole from 0 to 3000 with ultraCondition 500 is counted only from 500 upward,
        ' while a pole reaching only 400 gets no area at all.
        If isUltra Then '直接用平面大样时，腰板部分的梁按照腰板下挂处理。腰板覆盖区域内梁不计面积
            If uHeight <= downHeight + ultraCondition Then
                Exit Sub
            Else
                downHeight = downHeight + ultraCondition
            End If
        End If
        If wallGirderBoardLineParam Is Nothing Then
            wallGirderBoardLineParam = New Collection
        End If
        Dim mzAreaGraphy As GraphicsBlock = Nothing
        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, mzAreaGraphy)
        If mzAreaGraphy IsNot Nothing Then

            ' The pole's area outline is split into separate edge lines, and each edge is matched
            ' and summed on its own.
            Dim col As Collection = TransAreaobjToLineObj(mzAreaGraphy)
            If col Is Nothing OrElse col.Count = 0 Then
                Exit Sub
            End If

            For Each targetLine As GraphicsBlock In col

                Dim retLine As Collection = Nothing
                ' str1 holds one set of pieces, and retLine is filled with a second set;
                ' wallGirderBoardLineParam is passed along as well. OrderAreaGraphysByElevation1
                ' groups each set by elevation before it is summed.
                Dim str1 As Collection = GetLevelLineGraphyWithGirderAndBoard(pole, 1, mbGirderCondition, targetLine, wallLineParam, colCrossFloor, colCrossGirder, colCrossRFQGirder, isCalcEdgeOverlay, wallGirderBoardLineParam, retLine)
                Dim x As Collection = OrderAreaGraphysByElevation1(str1)

                If x IsNot Nothing Then
                    For Each tm As Collection In x
                        If tm.Count = 0 Then
                            Continue For
                        End If
                        Dim orderObjarray As Collection = Nothing '包括楼板 梁
                        ' GetOrderObjParamWithoutRepeat turns a group into OverObjClass entries
                        ' along targetLine; groups that give no entries are skipped.
                        GetOrderObjParamWithoutRepeat(targetLine, tm, orderObjarray)
                        If orderObjarray Is Nothing OrElse orderObjarray.Count <= 0 Then
                            Continue For
                        End If
                        For Each overObjct As CptLib.OverObjClass In orderObjarray
                            ' An id of 0 means there is no element to look up in the document, so
                            ' the piece is skipped.
                            If overObjct.id = 0 Then
                                Continue For
                            End If
                            Dim ele As Autodesk.Revit.DB.Element = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(overObjct.id))
                            Dim strClass As String = MemoryProperDataClass.GetComponentClassName(ele, m_doc, CptLib.StrLib.kullanwaite)
                            Dim plyThick As Integer = 0
                            ' The value IsCross writes into plyThick is used as the height of the
                            ' covered strip. For example, a piece 1200 long over 300 of height
                            ' adds 360000.
                            If IsCross(uHeight, downHeight, overObjct.upHeight, overObjct.downHeight, plyThick) Then
                                If strClass = CptLib.StrLib.flr Then
                                    boardArea = boardArea + overObjct.obj.CalcLen * plyThick
                                ElseIf strClass = PubModule.CptLibClass.cptForCTL OrElse strClass = PubModule.CptLibClass.cptForRThcWtiH OrElse strClass = PubModule.CptLibClass.cptForRTvcWtiV OrElse strClass = PubModule.CptLibClass.cptForThcWtiLH OrElse strClass = PubModule.CptLibClass.cptForTvcWtiLV Then
                                    girderArea = girderArea + overObjct.obj.CalcLen * plyThick
                                ElseIf overObjct.priority = 3 Then
                                    rfqGirderArea = rfqGirderArea + overObjct.obj.CalcLen * plyThick '覆盖的梁面积
                                End If
                                ' Collection.Add throws on a duplicate key, so the id string is
                                ' checked first; each element is recorded once however many pieces
                                ' it has.
                                If (col3DCheckId.Contains(overObjct.id.ToString()) = False) Then
                                    col3DCheckId.Add(overObjct.id, overObjct.id.ToString())
                                End If
                            End If
                        Next
                    Next
                End If
                ' Second pass: floor pieces in retLine reduce boardArea, using the same grouping
                ' and element lookup as above.
                Dim orderBoardGrider As Collection = OrderAreaGraphysByElevation1(retLine)
                If orderBoardGrider IsNot Nothing AndAlso orderBoardGrider.Count > 0 Then
                    For Each tm As Collection In orderBoardGrider
                        If tm.Count = 0 Then
                            Continue For
                        End If
                        Dim orderObjarray As Collection = Nothing
                        GetOrderObjParamWithoutRepeat(targetLine, tm, orderObjarray)
                        If orderObjarray Is Nothing OrElse orderObjarray.Count <= 0 Then
                            Continue For
                        End If
                        For Each overObjct As CptLib.OverObjClass In orderObjarray
                            If overObjct.id = 0 Then
                                Continue For
                            End If
                            Dim ele As Autodesk.Revit.DB.Element = m_doc.GetElement(New Autodesk.Revit.DB.ElementId(overObjct.id))
                            Dim strClass As String = MemoryProperDataClass.GetComponentClassName(ele, m_doc, CptLib.StrLib.kullanwaite)
                            If strClass = CptLib.StrLib.flr Then '楼板覆盖的墙
                                Dim plyThick As Integer = 0
                                If IsCross(uHeight, downHeight, overObjct.upHeight, overObjct.downHeight, plyThick) Then '找到墙依赖的板
                                    ' A floor whose height span exceeds 1000 uses its type
                                    ' thickness instead of the overlap height. For example, a slab
                                    ' from 0 to 3000 with type thickness 120 under a piece 2000
                                    ' long deducts 240000.
                                    If System.Math.Abs(overObjct.upHeight - overObjct.downHeight) > 1000 Then '平板
                                        plyThick = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New Autodesk.Revit.DB.ElementId(overObjct.id)))
                                    End If
                                    boardArea = boardArea - overObjct.obj.CalcLen * plyThick
                                End If
                            End If
                        Next
                    Next
                End If
            Next
        End If
    End Sub


End Class
