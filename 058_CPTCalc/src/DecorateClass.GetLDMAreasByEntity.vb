' Computes the areas to subtract from a floor-finish element: openings in the boards that cross
' it, the poles that cross it and the JBQ walls that cross it. The three area functions form a
' chain. The hole function outputs colLdmBoardHoleParam. The pole function merges its poles into
' that as colLdmBoardHoleAndPoleParam, and the JBQ function merges that collection once more, so
' each later overlap step also receives the shapes of the earlier stages. Each stage reads the
' floor's top and bottom heights and wraps candidate shapes as OverObjClass items. It then runs
' GetOverObjWithoutRepeat against the floor footprint and sums only the returned pieces whose
' element class is its own kind. The last routine sorts the cached elements that intersect a
' girder into pole, beam and wall lists.
Imports Autodesk.Revit.DB
Imports CSEwDraw
Imports CPTCalc.PubClass
Imports CPTCalc.PubModule
Imports CADLib
Imports CptLib
Imports GraphicsMathLib
Imports System.Math
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
#Region "装饰"

    ''' <summary>
    ''' 获取楼地面扣减洞口面积
    ''' </summary>
    ''' <param name="colLdmHoleParam">楼地面洞口的几何体关联的信息合集</param>
    ''' <param name="listBoard">与楼地面相交的楼板合集</param>
    ''' <param name="condition">大于condition值的洞口面积才参与计算</param>
    ''' <remarks>洞口面积只计算和楼地面相交的楼板上的洞口面积</remarks>
    Private Function GetLDMHoleAreaByEntity(ByVal ldm As Element,
                                               ByVal ldmAreaGraphy As GraphicsBlock,
                                               ByVal colLdmHoleParam As Collection,
                                               ByVal listBoard As List(Of Element),
                                               ByVal condition As Double,
                                               ByVal colJSJobj As Collection,
                                               ByRef holeFormula As String,
                                               ByRef colLdmBoardHoleParam As Collection) As Double
        ' holeFormula is cleared first, so every return path hands back empty text unless a hole
        ' is actually counted.
        holeFormula = ""
        GetLDMHoleAreaByEntity = 0
        Dim totalArea As Double = 0

        ' These heights are filled by GetBoardAbsoluteUDHeight and later stamped on every hole
        ' item and on the floor item, so the overlap step treats the holes at the floor's level.
        Dim ldmTopOBH As Double = 0
        Dim ldmBottonOBH As Double = 0
        '得到楼地面上下两表面的高度
        ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, ldm, ldmTopOBH, ldmBottonOBH)
        ' With no boards, the incoming hole parameters pass straight through as
        ' colLdmBoardHoleParam, so the pole and JBQ stages still receive a collection.
        If listBoard Is Nothing OrElse listBoard.Count = 0 Then
            colLdmBoardHoleParam = colLdmHoleParam
            Return 0
        End If
        Dim colUnionOverObj As New Collection
        For Each board As Element In listBoard
            Dim colHole As Collection = GetHoleObj(m_doc, m_app, board, Nothing)
            If Not colHole Is Nothing AndAlso colHole.Count > 0 Then
                For Each hole As GraphicsBlock In colHole
                    ' The test compares each hole with each JSJ block, so a hole that
                    ' overlaps any of them is left out.
                    If Not colJSJobj Is Nothing AndAlso colJSJobj.Count <> 0 Then
                        Dim alsIsUnionWithJSJ As Boolean = False
                        For Each jsjObj As GraphicsBlock In colJSJobj
                            If OverlayClass.IsOverGraphy1(hole, jsjObj) Then
                                alsIsUnionWithJSJ = True
                                Exit For
                            End If
                        Next
                        If alsIsUnionWithJSJ Then
                            Continue For
                        End If
                    End If

                    ' A hole is kept only if its footprint overlaps the floor footprint and its
                    ' area is strictly greater than condition; a hole whose area equals condition
                    ' is dropped.
                    If OverlayClass.IsOverGraphy1(ldmAreaGraphy, hole) Then
                        If hole.CalcArea > condition Then '大于的值的洞口面积才参与计算
                            Dim item As New OverObjClass
                            item.obj = hole
                            item.upHeight = ldmTopOBH
                            item.downHeight = ldmBottonOBH
                            ' The item's id is the board's id, not the hole's; the class check
                            ' further down works on whichever element this id resolves to.
                            item.id = board.Id.IntegerValue
                            colUnionOverObj.Add(item)
                        End If
                    End If
                Next
            End If
        Next
        ' The same pass-through as for an empty board list applies when no hole survived the
        ' filters.
        If colUnionOverObj.Count = 0 Then
            colLdmBoardHoleParam = colLdmHoleParam
            Return 0
        End If

        ' colLdmBoardHoleParam becomes the incoming parameters plus the new hole items, and the
        ' pole stage takes it as input.
        Call AddTwoCollection(colLdmHoleParam, colUnionOverObj, colLdmBoardHoleParam)

        Dim ldmOverItem As New OverObjClass
        ldmOverItem.obj = ldmAreaGraphy
        ldmOverItem.upHeight = ldmTopOBH
        ldmOverItem.downHeight = ldmBottonOBH
        ldmOverItem.id = ldm.Id.IntegerValue

        ' Collection keys equal the values here, so adding the same class name twice would raise
        ' an error.
        Dim colFilterName As New Collection
        colFilterName.Add(clsBoard, clsBoard)
        colFilterName.Add(clsHole, clsHole)
        colFilterName.Add(clsWallH, clsWallH)
        Dim outCol As Collection = Nothing
        GetOverObjWithoutRepeat(ldmOverItem, colFilterName, Nothing, colLdmBoardHoleParam, outCol)
        If Not outCol Is Nothing AndAlso outCol.Count > 0 Then
            For i As Integer = 1 To outCol.Count
                Dim tempOBItem As OverObjClass = outCol.Item(i)
                ' Items with a DBNull or zero id are skipped. Only pieces whose element class is
                ' clsHole add to the total; board and wall pieces shape the overlap result but are
                ' not summed.
                If Not IsDBNull(tempOBItem.id) AndAlso CInt(tempOBItem.id) <> 0 Then
                    Dim className As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(tempOBItem.id)), m_doc, componentClassShuxing)
                    If Not className = "" AndAlso className = clsHole Then
                        Dim holeLength As Double = 0
                        Dim holeWidth As Double = 0
                        Dim holeArea As Double = 0
                        ' The Boolean returned by CalcArea picks the branch. When it is True,
                        ' length times width is used: sides of 1500 and 800 add 1500*800/1000/1000
                        ' = 1.2, and the term is built from CTDbl of 1.5 and 0.8.
                        Dim isRtnrec As Boolean = BaseGraphy.CalcArea(tempOBItem.obj, holeLength, holeWidth, holeArea)
                        If isRtnrec Then
                            totalArea += holeLength * holeWidth / 1000 / 1000
                            ' Terms are joined with chr10, and none is placed before the first
                            ' term.
                            If Not holeFormula = "" Then
                                holeFormula += chr10
                            End If
                            holeFormula += CTDbl(holeLength / 1000) + "*" + CTDbl(holeWidth / 1000)
                        Else
                            ' Otherwise the area from CalcArea is added divided by 1000
                            ' twice, as the formula shows it.
                            totalArea += holeArea / 1000 / 1000
                            If Not holeFormula = "" Then
                                holeFormula += chr10
                            End If
                            holeFormula += CTDbl((holeArea / 1000 / 1000))
                        End If
                    End If
                End If
            Next
        End If
        ' chr91 and chr93 wrap the text only when something was counted, so a zero result keeps
        ' empty text.
        If totalArea > 0 Then
            holeFormula = chr91 + holeFormula + chr93
        End If
        Return totalArea
    End Function

    ''' <summary>
    ''' 得到楼地面扣减柱子面积
    ''' </summary>
    ''' <param name="poleAreaCondition">大于等于该值的柱子会被算</param>
    Public Function GetLDMPoleAreaByEntity(ByVal ldm As Element, ByVal ldmAreaGraphy As GraphicsBlock, ByVal poleAreaCondition As Double, ByVal colCrossPole As Collection, ByVal colCrossWallLB As Collection, ByVal colLdmBoardHoleParam As Collection, ByRef formula As String, ByRef colLdmBoardHoleAndPoleParam As Collection, ByRef col3DCheckId As Collection) As Double
        ' colLdmBoardHoleAndPoleParam is not assigned on the early returns, so the caller keeps
        ' whatever it passed in.
        formula = ""
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            Return 0
        End If
        Dim totalArea As Double = 0
        Dim subPoleSqumentOBB() As Double = Nothing
        Dim outerPoleSqumentSize() As Double = Nothing
        Dim outerPoleSqumentOBB() As Double = Nothing

        Dim DT13 As Integer = 0
        Dim DB13 As Integer = 0
        '得到楼地面上下两表面的高度
        Call ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, ldm, DT13, DB13)
        ' colPoleOverObj is refilled for each pole, either from the caller's colCrossWallLB or by
        ' GetLDMPoleCrossWallLB, before it is passed to IsDLPole.
        Dim colPoleOverObj As Collection = Nothing
        Dim LDMCrossPoleCollection As New Collection
        For Each pole As Element In colCrossPole
            Dim h1 As Integer = 0 '柱子顶标高
            Dim h2 As Integer = 0 '柱子低标高
            Call ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, h1, h2)
            ' A pole is considered only if its height range crosses the floor's range and its top
            ' lies above the floor's top.
            If BaseGraphy.IsCross(DT13, DB13, h1, h2) AndAlso h1 > DT13 Then
                Dim pgraphy As GraphicsBlock = Nothing
                Call ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, pole, pgraphy)
                If Not pgraphy Is Nothing Then '算上柱子的上下标高
                    If IsSingleComponentCalc OrElse IsSomeComponentCalc Then
                        colPoleOverObj = colCrossWallLB
                    Else
                        Call GetLDMPoleCrossWallLB(pole, colPoleOverObj)
                    End If

                    ' The area threshold applies at this point only to poles that IsDLPole
                    ' accepts; other poles are kept whatever their size and are checked again
                    ' after the overlap step.
                    If IsDLPole(pole, True, colPoleOverObj) Then
                        If pgraphy.CalcArea < poleAreaCondition Then
                            Continue For
                        End If
                    End If
                    Dim item As New OverObjClass
                    item.obj = pgraphy
                    ' The item carries the floor's heights, not h1 and h2, so the overlap step
                    ' treats the pole at the floor's level.
                    item.upHeight = DT13
                    item.downHeight = DB13
                    item.id = pole.Id.IntegerValue
                    LDMCrossPoleCollection.Add(item)
                End If
            End If
        Next
        If LDMCrossPoleCollection.Count = 0 Then
            Return 0
        End If

        ' New pole items come first, followed by the board and hole items from the hole stage; the
        ' merged collection is also returned to the caller for the JBQ stage.
        AddTwoCollection(LDMCrossPoleCollection, colLdmBoardHoleParam, colLdmBoardHoleAndPoleParam)
        If colLdmBoardHoleAndPoleParam Is Nothing OrElse colLdmBoardHoleAndPoleParam.Count = 0 Then
            Return 0
        End If
        Dim colFilterName As New Collection
        colFilterName.Add(clsBoard, clsBoard)
        colFilterName.Add(clsHole, clsHole)
        colFilterName.Add(clsWallH, clsWallH)
        Dim outCol As Collection = Nothing
        Dim ldmOverItem As New OverObjClass
        ldmOverItem.obj = ldmAreaGraphy
        ldmOverItem.upHeight = DT13
        ldmOverItem.downHeight = DB13
        ldmOverItem.id = ldm.Id.IntegerValue
        GetOverObjWithoutRepeat(ldmOverItem, colFilterName, Nothing, colLdmBoardHoleAndPoleParam, outCol)
        Dim objPole As New Judgement
        If Not outCol Is Nothing AndAlso outCol.Count > 0 Then
            For n As Integer = 1 To outCol.Count
                Dim polei As OverObjClass = outCol.Item(n)
                If Not IsDBNull(polei.id) AndAlso CInt(polei.id) <> 0 Then
                    Dim objPo As Element = m_doc.GetElement(New ElementId(polei.id))
                    ' Only pieces whose element is recognised as a pole are measured; the hole and
                    ' board pieces in outCol are passed over.
                    If objPole.IsPole(m_doc, objPo) Then
                        If IsSingleComponentCalc OrElse IsSomeComponentCalc Then
                            colPoleOverObj = colCrossWallLB
                        Else
                            Call GetLDMPoleCrossWallLB(objPo, colPoleOverObj)
                        End If

                        Dim length As Double = 0
                        Dim width As Double = 0
                        Dim poleArea As Double = 0
                        ' When CalcArea returns True, the pole's width and length are recorded for
                        ' ReturnFormula. Otherwise only its area is recorded, for
                        ' ReturnSubPoleFormula.
                        Dim rtnrec As Boolean = BaseGraphy.CalcArea(polei.obj, length, width, poleArea)
                        If rtnrec Then
                            ' In the sized branch, both the reported area and length times width
                            ' must reach the threshold. For example, with a threshold of 100, an
                            ' area of 120 with sides of 10 by 9 (90) is skipped.
                            If poleArea < poleAreaCondition OrElse width * length < poleAreaCondition Then
                                Continue For
                            End If
                            ' Each array grows by one slot with ReDim Preserve.
                            ' outerPoleSqumentSize and outerPoleSqumentOBB are appended together,
                            ' so index i holds the width and length of the same pole.
                            If outerPoleSqumentSize Is Nothing Then
                                ReDim outerPoleSqumentSize(0)
                            Else
                                ReDim Preserve outerPoleSqumentSize(outerPoleSqumentSize.Length)
                            End If
                            outerPoleSqumentSize(outerPoleSqumentSize.Length - 1) = width
                            If outerPoleSqumentOBB Is Nothing Then
                                ReDim outerPoleSqumentOBB(0)
                            Else
                                ReDim Preserve outerPoleSqumentOBB(outerPoleSqumentOBB.Length)
                            End If
                            outerPoleSqumentOBB(outerPoleSqumentOBB.Length - 1) = length
                        Else
                            If poleArea < poleAreaCondition Then
                                Continue For
                            End If

                            If subPoleSqumentOBB Is Nothing Then
                                ReDim subPoleSqumentOBB(0)
                            Else
                                ReDim Preserve subPoleSqumentOBB(subPoleSqumentOBB.Length)
                            End If
                            subPoleSqumentOBB(subPoleSqumentOBB.Length - 1) = poleArea
                        End If
                        ' Both branches have already skipped areas below the threshold, so every
                        ' pole reaching here is added, using poleArea even when the sides were
                        ' recorded.
                        If Not poleArea < poleAreaCondition Then
                            totalArea += poleArea
                            ' col3DCheckId must be non-null on entry. Ids are keyed by their text,
                            ' so a pole met twice is recorded once.
                            If col3DCheckId.Contains(polei.id.ToString) = False Then
                                col3DCheckId.Add(polei.id, polei.id.ToString)
                            End If

                        End If
                    End If

                End If
            Next
        End If

        ' The two formula parts are concatenated, and the last character is removed before chr91
        ' and chr93 wrap the result.
        formula = ReturnSubPoleFormula(subPoleSqumentOBB) + ReturnFormula(outerPoleSqumentOBB, outerPoleSqumentSize)
        If formula IsNot Nothing And formula.Length > 0 Then
            formula = chr91 & formula.Substring(0, formula.Length - 1) & chr93
        End If

        Return totalArea
    End Function

    ''' <summary>
    ''' 得到楼地面扣减JBQ的面积
    ''' </summary>
    Public Function GetLDMJBQAreaByEntity(ByVal ldm As Element, ByVal ldmAreaGraphy As GraphicsBlock, ByVal colCrossJBQ As Collection, ByVal colLdmBoardHoleAndPoleParam As Collection, ByRef col3DCheckId As Collection) As Double
        ' With no JBQ walls the function returns 0 and leaves col3DCheckId unchanged.
        If colCrossJBQ Is Nothing OrElse colCrossJBQ.Count = 0 Then
            Return 0
        End If
        '获取和楼地面相交面相交的JBQ
        Dim ldmUpZBG As Integer = 0
        Dim ldmDownZBG As Integer = 0
        Call ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, ldm, ldmUpZBG, ldmDownZBG)

        Dim LDMCrossJBQCollection As New Collection
        For Each jbq As Element In colCrossJBQ
            Dim jbqWallDownBG As Integer = 0
            Dim jbqWallUpBG As Integer = 0
            Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(jbq.Document, jbq, jbqWallDownBG, jbqWallUpBG)
            ' A wall is kept only if its height range crosses the floor's and the value stored in
            ' jbqWallDownBG lies above the floor's upper height.
            If BaseGraphy.IsCross(ldmUpZBG, ldmDownZBG, jbqWallDownBG, jbqWallUpBG) AndAlso jbqWallDownBG > ldmUpZBG Then
                '成立，那么和楼地面相交成立的jbq的截面integer id，几何体id合集的总和
                '面积扣减（15）

                Dim jbqGraphy As GraphicsBlock = GetWallGraphy(jbq)
                Dim jbqMidline As GraphicsBlock = GetWallMidlineObj(jbq)
                Dim jbqWidth As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, jbq)
                '延伸示意相交
                jbqMidline = GetExtendWallLocation(jbqMidline, jbq, colCrossJBQ)
                ' The footprint from GetWallGraphy is replaced by a band around the midline, which
                ' GetExtendWallLocation first extends against the other JBQ walls. The band is
                ' offset by half the wall thickness on each side, so a thickness of 200 gives 100
                ' per side.
                jbqGraphy = GetAreaObj(jbqMidline, jbqWidth / 2)
                If Not jbqGraphy Is Nothing AndAlso OverlayClass.IsOverGraphy1(ldmAreaGraphy, jbqGraphy) Then
                    Dim outOverObjs() As UnionBlock = Nothing
                    ' Only the parts of the band that fall inside the floor footprint are kept,
                    ' one item per part, and each item carries this wall's id.
                    OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, ldmAreaGraphy, jbqGraphy, outOverObjs)
                    Dim overComs() As GraphicsBlock = outOverObjs
                    If Not overComs Is Nothing AndAlso overComs.Length <> 0 Then
                        For Each obj As GraphicsBlock In overComs
                            Dim overObj As New OverObjClass
                            overObj.obj = obj
                            overObj.id = jbq.Id.IntegerValue
                            overObj.upHeight = jbqWallDownBG
                            overObj.downHeight = jbqWallUpBG
                            LDMCrossJBQCollection.Add(overObj)
                        Next
                    End If
                End If
            End If
        Next
        If LDMCrossJBQCollection.Count = 0 Then
            Return 0
        End If
        Dim allCollection As Collection = Nothing
        ' allCollection is local, so the merged set is not handed back to the caller.
        AddTwoCollection(LDMCrossJBQCollection, colLdmBoardHoleAndPoleParam, allCollection)
        If allCollection Is Nothing OrElse allCollection.Count = 0 Then
            Return 0
        End If
        ' Unlike the earlier stages, the filter also names the pole and JBQ classes.
        Dim filterFullClass As New Collection
        filterFullClass.Add(clsBoard, clsBoard)
        filterFullClass.Add(clsHole, clsHole)
        filterFullClass.Add(clsPole, clsPole)
        filterFullClass.Add(clsJBQ, clsJBQ)
        filterFullClass.Add(clsWallH, clsWallH)
        Dim retCol As Collection = Nothing
        Dim ldmOverItem As New OverObjClass
        ldmOverItem.obj = ldmAreaGraphy
        ldmOverItem.upHeight = ldmUpZBG
        ldmOverItem.downHeight = ldmDownZBG
        ldmOverItem.id = ldm.Id.IntegerValue
        GetOverObjWithoutRepeat(ldmOverItem, filterFullClass, Nothing, allCollection, retCol)
        Dim jbqArea As Double = 0
        Dim objJbq As New Judgement
        If Not retCol Is Nothing AndAlso retCol.Count > 0 Then
            For n As Integer = 1 To retCol.Count
                Dim overIt As OverObjClass = retCol.Item(n)
                ' Only pieces whose element is recognised as a JBQ are summed. Their CalcArea
                ' value is added as is, without the double division by 1000 used for holes.
                If Not IsDBNull(overIt.id) AndAlso CInt(overIt.id) <> 0 Then
                    Dim objJB As Element = m_doc.GetElement(New ElementId(overIt.id))
                    If objJbq.IsJBQ(m_doc, objJB) Then
                        jbqArea += overIt.obj.CalcArea
                        If col3DCheckId.Contains(overIt.id.ToString) = False Then
                            col3DCheckId.Add(overIt.id, overIt.id.ToString)
                        End If
                    End If
                End If
            Next
        End If
        Return jbqArea
    End Function

    Private Sub GetTPGirderCrossGirderAndPole(ByVal girder As Element, ByRef colCrossGirder As Collection, ByRef colCrossPole As Collection, ByRef colCrossWall As Collection)
        ' In single or some-component mode the routine returns at once, and the ByRef collections
        ' keep the caller's values.
        If IsSingleComponentCalc OrElse IsSomeComponentCalc Then
            Exit Sub
        End If
        ' Otherwise all three outputs are replaced with new empty collections before they are
        ' filled.
        colCrossGirder = New Collection
        colCrossPole = New Collection
        colCrossWall = New Collection
        ' PubModule.colIntersetElems is keyed by the text of an element id and holds the elements
        ' that intersect that element.
        If Not PubModule.colIntersetElems Is Nothing AndAlso PubModule.colIntersetElems.Count > 0 AndAlso PubModule.colIntersetElems.Contains(girder.Id.IntegerValue) Then
            Dim tptColByGirder As Collection = PubModule.colIntersetElems.Item(CStr(girder.Id.IntegerValue))
            If Not tptColByGirder Is Nothing AndAlso tptColByGirder.Count <> 0 Then
                For Each obj As Element In tptColByGirder
                    ' The cached list can contain the girder itself, which is skipped.
                    If obj.Id.IntegerValue = girder.Id.IntegerValue Then
                        Continue For
                    End If
                    Dim tpComponentClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(obj, obj.Document, componentClassShuxing)
                    ' Elements whose class is none of the listed pole, beam or wall classes are
                    ' ignored.
                    Select Case tpComponentClassName
                        Case clsPole
                            colCrossPole.Add(obj)
                        Case clsGirder, clsBeamR, clsBeamRS, clsBeamA, clsBeamAS, clsBeamB, clsBeamBS, clsBeamC, clsBeamCS
                            colCrossGirder.Add(obj)
                        Case clsLineWall, clsWallQ, clsWallDLQ, clsWallH
                            colCrossWall.Add(obj)
                    End Select
                Next
            End If
        End If
    End Sub

#End Region

End Class
