' Computes quantity deductions for an element from Revit solids. GetSlabEdgeVolume adds the volume
' of intersecting slab-edge elements to a running volume and formula string. It removes the
' overlap between the edges and the part shared with a second group of elements.
' GetIndependentFoundationCoverArea splits the element's solid against many neighbour collections,
' then measures, per category, how much of each given face they cover. Planar faces are projected
' into 2D sections and resolved through category priorities, while non-planar faces use a per-face
' solid measure. Both methods add into ByRef or returned totals rather than replacing what callers
' already hold.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection.Selection

Imports CptLib
Imports CADLib
Imports CommonLib

Partial Public Class MTJClass
    Inherits BasicClass

    ''' <summary>
    ''' Adds to vol and appends to formula rather than resetting them, so a caller can chain several
    ''' deductions into one running total. The net amount added is the sum of the edge volumes,
    ''' minus the overlap those volumes count twice, minus the part lying inside the colInterJSJ
    ''' solids, all in cubic metres.
    ''' </summary>
    Private Sub GetSlabEdgeVolume(mtj As Element,
                                  colInterSlabEdge As Collection,
                                  colInterJSJ As Collection,
                                  ByRef formula As String,
                                  ByRef vol As Double)

        ' With no edge elements, both ByRef outputs are left exactly as passed in.
        If colInterSlabEdge Is Nothing OrElse colInterSlabEdge.Count = 0 Then Return

        ' Starts as Nothing so the loop can tell the first solid apart and allocate a single slot
        ' for it.
        Dim solidSlabs() As Solid = Nothing
        Dim edgeVolSum As Double = 0
        Dim edgeFormula As String = ""

        ' Items are cast to Element, so an item of any other type would throw InvalidCastException
        ' here.
        For Each slabEdgeEle As Element In colInterSlabEdge
            ' Elements for which ExtraSolid yields Nothing are skipped entirely and contribute
            ' neither volume nor a formula term.
            Dim slabEdgeSolid As Solid = CalcGeometry3D.ExtraSolid(slabEdgeEle)

            If slabEdgeSolid IsNot Nothing Then
                ' Grows the array by one per solid. ReDim (0) gives length 1, and ReDim Preserve
                ' with the old length as the new upper bound gives the old length plus one, e.g. 2
                ' becomes 3 with the first two kept.
                If solidSlabs Is Nothing Then
                    ReDim solidSlabs(0)
                Else
                    ReDim Preserve solidSlabs(solidSlabs.Length)
                End If
                solidSlabs(solidSlabs.Length - 1) = slabEdgeSolid

                ' Solid.Volume is in Revit's internal cubic feet, and multiplying by 0.3048 three
                ' times gives cubic metres, e.g. 10 ft³ becomes about 0.283 m³.
                Dim slabEdgeVol As Double = slabEdgeSolid.Volume * 0.3048 * 0.3048 * 0.3048
                ' vol receives the gross edge volume here; the overlap corrections are subtracted
                ' only later, and only if a formula term was written.
                vol += slabEdgeVol
                edgeVolSum += slabEdgeVol
                ' Each term carries a trailing "+", which is trimmed when the formula is finished.
                edgeFormula &= CTDbl(slabEdgeVol) & "+"
            End If
        Next

        Dim interVol As Double = 0
        Dim jsjVol As Double = 0

        ' solidSlabs is Nothing only when no edge produced a solid, and then both corrections stay
        ' zero.
        If solidSlabs IsNot Nothing Then
            Dim solidInters As Solid = Intersect.GetUnionSolid(solidSlabs)

            If solidInters IsNot Nothing Then
                ' Summing the edges counts a shared region once per edge, while the union counts
                ' it once, so the difference is the double-counted part. Example: edges of 1.0 and
                ' 0.8 m³ with a union of 1.6 m³ give interVol 0.2.
                interVol = edgeVolSum - solidInters.Volume * 0.3048 * 0.3048 * 0.3048

                ' The second correction is computed only when a union exists, so a failed union
                ' also leaves jsjVol at zero.
                If colInterJSJ IsNot Nothing AndAlso colInterJSJ.Count > 0 Then

                    ' Collection is 1-based, so colInterJSJ(1) is its first item; it is passed
                    ' together with the whole collection to build one solid.
                    Dim mtjJSJSolid As Solid = Intersect.GetUnionSolid(colInterJSJ(1), colInterJSJ)
                    ' Only the part of the edges' union that also lies in that solid is deducted,
                    ' so a shared volume is removed once no matter how many edges touch it.
                    Dim solidInter As Solid = Intersect.GetIntersectSolid(solidInters, mtjJSJSolid)

                    If solidInter IsNot Nothing Then
                        jsjVol = solidInter.Volume * 0.3048 * 0.3048 * 0.3048
                    End If
                End If
            End If
        End If

        ' An empty edge formula means no edge solid was extracted, so vol and formula are left as
        ' they came in.
        If edgeFormula.Length > 0 Then
            ' Clamping stops a negative difference from adding volume back, e.g. when geometry
            ' tolerance makes the union slightly larger than the sum.
            If jsjVol <= 0 Then

                jsjVol = 0
            End If

            If interVol <= 0 Then
                interVol = 0
            End If

            ' Continuing the example, vol rose by 1.8 in the loop and falls by 0.2 here and then
            ' by jsjVol, leaving a net 1.6 minus jsjVol.
            vol -= interVol
            vol -= jsjVol

            ' Substring drops the last "+", so edges of 1 and 0.8 give SpecialVol={1+0.8}-0.2-x;
            ' with each number rendered by CTDbl. The leading tag and trailing semicolon let
            ' several entries share one string.
            formula &= "SpecialVol={" & edgeFormula.Substring(0, edgeFormula.Length - 1) & "}-" & CTDbl(interVol) & "-" & CTDbl(jsjVol) & ";"
        End If


    End Sub

    ''' <summary>
    ''' Returns the covered area per category for the given faces of mtj. An empty face array or a
    ''' missing solid returns a fresh ModuleDeductionInfo with its areas untouched. The ids of
    ''' elements credited with area on planar faces are added to col3DCheckId, which must not be
    ''' Nothing when such a face yields deductions.
    ''' </summary>
    Private Function GetIndependentFoundationCoverArea(mtj As Element,
                                                       moduleFaceArr As FaceArray,
                                                       mtjInterElem As MTJInterElem,
                                                       ByRef col3DCheckId As Collection,
                                                       calcItem As String) As ModuleDeductionInfo
        Dim moduleDeductionInfo As New ModuleDeductionInfo

        If moduleFaceArr Is Nothing OrElse moduleFaceArr.Size = 0 Then Return moduleDeductionInfo

        ' The element's own solid at medium detail is the base every neighbour is compared
        ' against; without it there is nothing to measure.
        Dim rebarSolid As Solid = CalcGeometry3D.GetSolid(mtj, ViewDetailLevel.Medium)
        If rebarSolid Is Nothing Then Return moduleDeductionInfo


        Dim colInterJSJ As Collection = Nothing
        ' This local colInterJSJ combines ColInterMtj1 and ColInterSlabEdge and feeds the Slabs
        ' lists (priority 3). It is a different collection from mtjInterElem.ColInterJSJ, which
        ' feeds the JSJ lists (priority 7).
        AddTwoCollection(mtjInterElem.ColInterMtj1, mtjInterElem.ColInterSlabEdge, colInterJSJ)


        ' The same diffSolid goes to every split below. colInterTmp is shared by all of the
        ' splits, by GetInterSolid, and finally by AddErrorInfo.
        Dim diffSolid As Solid = rebarSolid
        Dim colInterTmp As New Collection

        Dim solidInterHJDList As New List(Of SolidInfo)
        Dim solidDiffHJDList As New List(Of SolidInfo)

        ' Each call fills one inter list and one diff list for a single neighbour collection; HJD
        ' and DG use their own variants of the split.
        GetInterAndDiffSolidHJD(diffSolid, mtjInterElem.ColInterDBHJD, solidInterHJDList, solidDiffHJDList, colInterTmp, False)

        Dim solidInterZJList As New List(Of SolidInfo)
        Dim solidDiffZJList As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.ColInterZj, solidInterZJList, solidDiffZJList, colInterTmp, False)

        Dim solidInterSlabsList As New List(Of SolidInfo)
        Dim solidDiffSlabsList As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, colInterJSJ, solidInterSlabsList, solidDiffSlabsList, colInterTmp, False)

        Dim solidInterMTJ2List As New List(Of SolidInfo)
        Dim solidDiffMTJ2List As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.ColInterMtj2, solidInterMTJ2List, solidDiffMTJ2List, colInterTmp, False)


        Dim solidInterSlabEdge1List As New List(Of SolidInfo)
        Dim solidDiffSlabEdge1List As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.ColInterSlabEdge1, solidInterSlabEdge1List, solidDiffSlabEdge1List, colInterTmp, False)

        Dim solidInterDGList As New List(Of SolidInfo)
        Dim solidDiffDGList As New List(Of SolidInfo)

        GetDGInterAndDiffSolid(diffSolid, mtjInterElem.ColInterDG, solidInterDGList, solidDiffDGList, colInterTmp)

        Dim solidInterDljcList As New List(Of SolidInfo)
        Dim solidDiffDljcList As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.ColInterDLJC, solidInterDljcList, solidDiffDljcList, colInterTmp, False)


        Dim solidInterZdList As New List(Of SolidInfo)
        Dim solidDiffZdList As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.ColInterZD, solidInterZdList, solidDiffZdList, colInterTmp, False)

        Dim solidInterJSJList As New List(Of SolidInfo)
        Dim solidDiffJSJList As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.ColInterJSJ, solidInterJSJList, solidDiffJSJList, colInterTmp, False)


        Dim solidInterLslcList As New List(Of SolidInfo)
        Dim solidDiffLslcList As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.ColInterJCL, solidInterLslcList, solidDiffLslcList, colInterTmp, False)


        Dim solidInterTxjcList As New List(Of SolidInfo)
        Dim solidDiffTxjcList As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.ColInterTXJC, solidInterTxjcList, solidDiffTxjcList, colInterTmp, False)


        Dim solidInterDCList As New List(Of SolidInfo)
        Dim solidDiffDCList As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.ColInterDC, solidInterDCList, solidDiffDCList, colInterTmp, False)

        Dim solidInterZMList As New List(Of SolidInfo)
        Dim solidDiffZMList As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.ColInterZM, solidInterZMList, solidDiffZMList, colInterTmp, False)


        Dim solidInterKJZList As New List(Of SolidInfo)
        Dim solidDiffKJZList As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.colInterKJZ, solidInterKJZList, solidDiffKJZList, colInterTmp, False)

        Dim solidInterQZList As New List(Of SolidInfo)
        Dim solidDiffQZList As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.colInterQZ, solidInterQZList, solidDiffQZList, colInterTmp, False)

        Dim solidInterGirderList As New List(Of SolidInfo)
        Dim solidDiffGirderList As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.colInterGirder, solidInterGirderList, solidDiffGirderList, colInterTmp, False)

        Dim solidInterLLList As New List(Of SolidInfo)
        Dim solidDiffLLList As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.colInterLL, solidInterLLList, solidDiffLLList, colInterTmp, False)

        Dim solidInterTQList As New List(Of SolidInfo)
        Dim solidDiffTQList As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.colInterTQ, solidInterTQList, solidDiffTQList, colInterTmp, False)

        Dim solidInterXJBList As New List(Of SolidInfo)
        Dim solidDiffXJBList As New List(Of SolidInfo)

        GetInterAndDiffSolid(diffSolid, mtjInterElem.colInterXJB, solidInterXJBList, solidDiffXJBList, colInterTmp, False)

        Dim colInterHJC As New Collection


#Region "计算模型中的每个面"

        ' These lists are filled only on the first non-planar face and are reused for every later
        ' one.
        Dim solidInterZj As New List(Of SolidInfo)
        Dim solidInterHJD As New List(Of SolidInfo)
        Dim solidInterMtj1 As New List(Of SolidInfo)

        Dim solidInterMtj2 As New List(Of SolidInfo)
        Dim solidInterDljc As New List(Of SolidInfo)
        Dim solidInterZD As New List(Of SolidInfo)
        Dim solidInterJSJ As New List(Of SolidInfo)
        Dim solidInterLslc As New List(Of SolidInfo)
        Dim solidInterTxjc As New List(Of SolidInfo)
        Dim solidInterKJZ As New List(Of SolidInfo)
        Dim solidInterQZ As New List(Of SolidInfo)
        Dim solidInterGirder As New List(Of SolidInfo)
        Dim solidInterLL As New List(Of SolidInfo)
        Dim solidInterTQ As New List(Of SolidInfo)
        Dim solidInterXjb As New List(Of SolidInfo)
        Dim solidInterDG As New List(Of SolidInfo)
        Dim solidInterDc As New List(Of SolidInfo)
        Dim solidInterZM As New List(Of SolidInfo)

        ' Lets the solid intersections in the non-planar branch run once per call rather than once
        ' per non-planar face.
        Dim ifDeductZjArea As Boolean = True

        Dim axisY As Line = Nothing
        Dim axisX As Line = Nothing

        Dim originPt As XYZ = Nothing
        Dim vecX As XYZ = Nothing
        Dim vecY As XYZ = Nothing
        Dim refY As Double = 0
        Dim refX As Double = 0

        Dim planeFirstPtStr As String = "" '获取第一个点

        ' One AxisInformation is reused for every planar face, and all its fields are rewritten
        ' whenever GetRelativeCoordinate succeeds before the transform uses it.
        Dim axis As New AxisInformation

        If moduleFaceArr IsNot Nothing AndAlso moduleFaceArr.Size > 0 Then

            For Each moduleFace As Face In moduleFaceArr

                If TypeOf moduleFace Is PlanarFace Then

                    ' If no local coordinate system can be built for a planar face, the face
                    ' contributes nothing and still goes to the Continue For below instead of the
                    ' solid branch.
                    If CalcGeometry3D.GetRelativeCoordinate(moduleFace, axisX, axisY, originPt, vecX, vecY, planeFirstPtStr) Then

                        axis.axisX = axisX
                        axis.axisY = axisY
                        axis.originPt = originPt
                        axis.vectorX = vecX
                        axis.vectorY = vecY
                        axis.yRef = refY
                        axis.xRef = refX
                        axis.xyzRef = planeFirstPtStr

                        Dim sectionArr As GraphicsWithHole() = Nothing

                        ' Turns the face into 2D outlines with holes in the local axes; sectionArr
                        ' stays Nothing when nothing is produced.
                        CalcTransform.TransformFaceToAreaGraphy(moduleFace, axis, sectionArr)
                        If sectionArr IsNot Nothing Then
                            For Each section As GraphicsWithHole In sectionArr

                                ' Reset for each section so that overlay objects from one section
                                ' are never combined with another.
                                Dim overlayObjList As List(Of BasicOverObjClass1) = Nothing

                                ' The integer in each call is the category priority read back in
                                ' the Select Case below. ZJ, MTJ2 and the categories from DLJC
                                ' onward pass only their diff list, while HJD, Slabs, slab edge 1
                                ' and DG also pass their inter list.
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffZJList, axis, 1, overlayObjList)
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffHJDList, solidInterHJDList, axis, 2, overlayObjList)
                                ' Slabs, slab edge 1 and MTJ2 all use priority 3, so all three end
                                ' up in MtjArea.
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffSlabsList, solidInterSlabsList, axis, 3, overlayObjList)
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffSlabEdge1List, solidInterSlabEdge1List, axis, 3, overlayObjList)
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffMTJ2List, axis, 3, overlayObjList)
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffDGList, solidInterDGList, axis, 4, overlayObjList)

                                GetAreaGraphyParam(section, moduleFace, False, solidDiffDljcList, axis, 5, overlayObjList)
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffZdList, axis, 6, overlayObjList)
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffJSJList, axis, 7, overlayObjList)
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffLslcList, axis, 8, overlayObjList)
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffTxjcList, axis, 9, overlayObjList)
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffKJZList, axis, 10, overlayObjList)
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffQZList, axis, 11, overlayObjList)
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffGirderList, axis, 12, overlayObjList)
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffTQList, axis, 13, overlayObjList)
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffLLList, axis, 14, overlayObjList)
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffXJBList, axis, 15, overlayObjList)

                                GetAreaGraphyParam(section, moduleFace, False, solidDiffDCList, axis, 16, overlayObjList)
                                GetAreaGraphyParam(section, moduleFace, False, solidDiffZMList, axis, 17, overlayObjList)

                                If overlayObjList Is Nothing OrElse overlayObjList.Count = 0 Then Continue For

                                ' The section itself is wrapped at priority 0 as the base object
                                ' the overlay objects are set against.
                                Dim obenOverObjClass As New BasicOverObjClass1
                                obenOverObjClass.priority = 0
                                obenOverObjClass.obj = section

                                Dim rebarManualLineList As List(Of BasicOverObjClass) = Nothing

                                ' The pieces to deduct come back in rebarManualLineList, each
                                ' carrying a priority and an id that the loop below reads.
                                GetModuleOverObj(obenOverObjClass, overlayObjList, rebarManualLineList)

                                If rebarManualLineList Is Nothing OrElse rebarManualLineList.Count = 0 Then Continue For

                                For Each item As BasicOverObjClass In rebarManualLineList
                                    ' CalcArea's result is divided by one million, e.g. 2,500,000
                                    ' becomes 2.5.
                                    Dim dReduceArea As Double = item.obj.CalcArea() / 1000 / 1000
                                    ' A priority outside 1 to 17 matches no case, so its area is
                                    ' dropped but its id is still recorded.
                                    Select Case item.priority
                                        Case 1
                                            moduleDeductionInfo.ZjArea += dReduceArea
                                        Case 2
                                            moduleDeductionInfo.HjdArea += dReduceArea
                                        Case 3
                                            moduleDeductionInfo.MtjArea += dReduceArea
                                        Case 4
                                            moduleDeductionInfo.DGArea += dReduceArea
                                        Case 5
                                            moduleDeductionInfo.DljcArea += dReduceArea
                                        Case 6
                                            moduleDeductionInfo.ZDArea += dReduceArea
                                        Case 7
                                            moduleDeductionInfo.JSJArea += dReduceArea
                                        Case 8
                                            moduleDeductionInfo.JclArea += dReduceArea
                                        Case 9
                                            moduleDeductionInfo.TXJCArea += dReduceArea
                                        Case 10
                                            moduleDeductionInfo.KJZArea += dReduceArea
                                        Case 11
                                            moduleDeductionInfo.QZArea += dReduceArea
                                        Case 12
                                            moduleDeductionInfo.GirderArea += dReduceArea
                                        Case 13
                                            moduleDeductionInfo.TQArea += dReduceArea
                                        Case 14
                                            moduleDeductionInfo.LLArea += dReduceArea
                                        Case 15
                                            moduleDeductionInfo.XJBArea += dReduceArea
                                        Case 16
                                            moduleDeductionInfo.DCArea += dReduceArea
                                        Case 17
                                            moduleDeductionInfo.ZMArea += dReduceArea

                                    End Select
                                    ' Collection.Add throws on a duplicate key, so the id string
                                    ' is checked first; an element that covers several faces or
                                    ' sections is recorded once.
                                    If Not col3DCheckId.Contains(item.id.ToString) Then
                                        col3DCheckId.Add(item.id, item.id.ToString)
                                    End If
                                Next

                            Next
                        End If

                    End If
                    ' Every planar face ends here whether or not its coordinate system was built,
                    ' so only non-planar faces reach the code below.
                    Continue For
                End If
                ' The intersections depend only on diffSolid and the neighbour collections, not on
                ' the face, so computing them once and clearing the flag avoids repeating the same
                ' solid work for each non-planar face.
                If ifDeductZjArea Then
                    ' Unlike the planar branch, MTJ1 is taken alone here instead of being combined
                    ' with slab edges through the local colInterJSJ, and there is no slab edge 1
                    ' list.
                    solidInterZj = GetInterSolid(mtjInterElem.ColInterZj, diffSolid, colInterTmp, False)
                    solidInterHJD = GetInterSolidHJD(mtjInterElem.ColInterDBHJD, diffSolid, colInterTmp, False)
                    solidInterMtj1 = GetInterSolid(mtjInterElem.ColInterMtj1, diffSolid, colInterTmp, False)
                    solidInterMtj2 = GetInterSolid(mtjInterElem.ColInterMtj2, diffSolid, colInterTmp, False)
                    solidInterDljc = GetInterSolid(mtjInterElem.ColInterDLJC, diffSolid, colInterTmp, False)
                    solidInterZD = GetInterSolid(mtjInterElem.ColInterZD, diffSolid, colInterTmp, False)
                    solidInterJSJ = GetInterSolid(mtjInterElem.ColInterJSJ, diffSolid, colInterTmp, False)
                    solidInterLslc = GetInterSolid(mtjInterElem.ColInterJCL, diffSolid, colInterTmp, False)
                    solidInterTxjc = GetInterSolid(mtjInterElem.ColInterTXJC, diffSolid, colInterTmp, False)
                    solidInterKJZ = GetInterSolid(mtjInterElem.colInterKJZ, diffSolid, colInterTmp, False)
                    solidInterQZ = GetInterSolid(mtjInterElem.colInterQZ, diffSolid, colInterTmp, False)
                    solidInterGirder = GetInterSolid(mtjInterElem.colInterGirder, diffSolid, colInterTmp, False)
                    solidInterLL = GetInterSolid(mtjInterElem.colInterLL, diffSolid, colInterTmp, False)
                    solidInterTQ = GetInterSolid(mtjInterElem.colInterTQ, diffSolid, colInterTmp, False)
                    solidInterXjb = GetInterSolid(mtjInterElem.colInterXJB, diffSolid, colInterTmp, False)
                    solidInterDG = GetInterSolid(mtjInterElem.ColInterDG, diffSolid, colInterTmp, False)
                    solidInterDc = GetInterSolid(mtjInterElem.ColInterDC, diffSolid, colInterTmp, False)
                    solidInterZM = GetInterSolid(mtjInterElem.ColInterZM, diffSolid, colInterTmp, False)

                    ifDeductZjArea = False

                End If

                ' Each category's area on this face is added through its own call, without the
                ' priority handling used for planar faces. MTJ1 and MTJ2 both accumulate into
                ' MtjArea.
                moduleDeductionInfo.ZjArea += GetNeedSubArea(moduleFace, solidInterZj, True)
                moduleDeductionInfo.HjdArea += GetNeedSubArea(moduleFace, solidInterHJD, True)
                moduleDeductionInfo.MtjArea += GetNeedSubArea(moduleFace, solidInterMtj1, True)
                moduleDeductionInfo.MtjArea += GetNeedSubArea(moduleFace, solidInterMtj2, True)
                moduleDeductionInfo.DljcArea += GetNeedSubArea(moduleFace, solidInterDljc, True)
                moduleDeductionInfo.ZDArea += GetNeedSubArea(moduleFace, solidInterZD, True)
                moduleDeductionInfo.JSJArea += GetNeedSubArea(moduleFace, solidInterJSJ, True)
                moduleDeductionInfo.JclArea += GetNeedSubArea(moduleFace, solidInterLslc, True)
                moduleDeductionInfo.TXJCArea += GetNeedSubArea(moduleFace, solidInterTxjc, True)
                moduleDeductionInfo.KJZArea += GetNeedSubArea(moduleFace, solidInterKJZ, True)
                moduleDeductionInfo.QZArea += GetNeedSubArea(moduleFace, solidInterQZ, True)
                moduleDeductionInfo.GirderArea += GetNeedSubArea(moduleFace, solidInterGirder, True)
                moduleDeductionInfo.LLArea += GetNeedSubArea(moduleFace, solidInterLL, True)
                moduleDeductionInfo.TQArea += GetNeedSubArea(moduleFace, solidInterTQ, True)
                moduleDeductionInfo.XJBArea += GetNeedSubArea(moduleFace, solidInterXjb, True)
                moduleDeductionInfo.DGArea += GetNeedSubArea(moduleFace, solidInterDG, True)
                moduleDeductionInfo.DCArea += GetNeedSubArea(moduleFace, solidInterDc, True)

                moduleDeductionInfo.ZMArea += GetNeedSubArea(moduleFace, solidInterZM, True)


            Next


        End If
#End Region


        ' Runs once after all faces, with everything gathered in colInterTmp, but it is not
        ' reached when either early return above is taken.
        AddErrorInfo(curEle, colInterTmp, calcItem)

        Return moduleDeductionInfo

    End Function

End Class
