' Measures how the current beam (curEle) meets each cross girder and accumulates the results in
' the caller's ByRef outputs. For each cross girder whose height range crosses the beam's, it
' finds where their plan outlines overlap and picks one of three outcomes. An end girder touching
' a beam end is filed in endGirder0 or endGirder1. A counted overlap adds its length to relater
' (when the heights match) or to bigger (when the cross girder is taller). Any other counted
' overlap is removed from the beam as a volume and a side area, minus the columns in poles and the
' objects in objParam. Each counted girder is recorded in girderParam, colGirderSolidElem and
' col3DCheckId.
Imports GraphicsMathLib
Imports Func
Imports Autodesk.Revit.DB
Imports LockClass
Imports CadLib
Imports ElevationLib
Imports System.Math
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Structure
Imports CptLib
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.ConstructAreaLine

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' The ByRef outputs are filled in place, and several of them add to what is already there.
    ''' endGirder0, endGirder1 and col3DCheckId must already exist, because Append and Contains are
    ''' called on them without a Nothing check.
    ''' </summary>
    Private Sub GetCrossGirderLength(colCrossGirder As Collection,
                                     isAddBottom As Boolean,
                                     Poleobjs() As GraphicsBlock,
                                     ByRef bigger As Double,
                                     ByRef relater As Double,
                                     ByRef endGirder0 As ElementArray,
                                     ByRef endGirder1 As ElementArray,
                                     objParam As Collection, ByRef girderParam As Collection,
                                     ByRef crossGirderVol As Double,
                                     ByRef crossGirderArea As Double,
                                     ByRef colGirderSolidElem As Collection,
                                     ByRef col3DCheckId As Collection)
        Dim ea As Element
        ' bigger, relater and crossGirderArea start again at zero on each call. crossGirderVol is
        ' never reset here, so the caller's value is added to and subtracted from.
        bigger = 0
        relater = 0
        crossGirderArea = 0
        ' girderParam and colGirderSolidElem are created on demand, so a caller may pass Nothing
        ' for these two but not for the other collections.
        If girderParam Is Nothing Then
            girderParam = New Collection
        End If
        If colGirderSolidElem Is Nothing Then
            colGirderSolidElem = New Collection
        End If
        ' This exit comes after the resets, so an empty cross list still leaves bigger, relater
        ' and crossGirderArea at zero.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Exit Sub
        Dim colGird As New Collection
        ' colGird is a copy of the cross girders plus curEle itself.
        ' ConstructExtensionGirderAreaObj receives this full set when it rebuilds an extended
        ' cross area, while colCrossGirder itself is left unchanged.
        CopyCollection(colCrossGirder, colGird)
        colGird.Add(curEle)
        Dim eleTopHeight As Integer = 0
        Dim eleBottomHeight As Integer = 0
        ' The current beam's absolute top and bottom heights are fetched once here. Every cross
        ' girder is compared against them in the IsCross, elevation and bottom-height tests.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curEle, eleBottomHeight, eleTopHeight)
        Dim beamObj = CurGraphy
        ' beamAreaObj is the beam's plan outline and beamObj its line, with beamBegPt and
        ' beamEndPt as its end points. The line is used for overlap length and parallel tests, and
        ' the outline for containment and overlap-area tests.
        Dim beamAreaObj = ConstructGirderAreaObj(curEle)
        Dim beamBegPt As New PointDouble, beamEndPt As New PointDouble
        beamObj.GetBegEndPoint(beamBegPt, beamEndPt)
        Dim beamHeight As Double = 0
        ' beamHeight is the current beam's section height. It decides which branch below handles
        ' each overlap: equal within 1, greater than the cross girder's, or smaller.
        MemoryProperDataClass.GetGriderHeight(m_doc, curEle, beamHeight, 0, m_app)
        Dim len As Integer
        Dim judgeElement As New Judgement
        ' isLl is computed once for the beam. Each cross girder's own IsLL result is checked
        ' against it further down.
        Dim isLl As Boolean = judgeElement.IsLL(m_doc, curEle)
        ' poles is a clone of the column array, or Nothing when Poleobjs is Nothing. Every pole
        ' test below is skipped when there are no columns.
        Dim poles() As GraphicsBlock = Poleobjs?.Clone

        For Each ea In colCrossGirder
            Dim elBottomHeight As Integer = 0
            Dim elTopHeight As Integer = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ea, elBottomHeight, elTopHeight)
            Dim interHeight As Double = 0
            ' Only cross girders that pass IsCross with the beam's height range are processed.
            ' interHeight comes back from this call and later multiplies plan areas and side
            ' lengths into crossGirderVol and crossGirderArea.
            If IsCross(eleTopHeight, eleBottomHeight, elTopHeight, elBottomHeight, interHeight) Then
                Dim obj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ea)
                ' The cross girder's line is replaced by its extended location, found from the
                ' columns and the current beam. If no line comes back, the girder is skipped.
                obj = GetExtendGirderLocation(obj, ea, Poleobjs, curEle)
                If obj Is Nothing Then Continue For
                Dim eBeg As New PointDouble, eEnd As New PointDouble
                obj.GetBegEndPoint(eBeg, eEnd)
                If Not IsParallelObj(beamObj, obj) Then
                    ' For a cross girder that is not parallel, any of its ends lying within 3
                    ' units of a beam end makes it an end girder. Such a girder is never measured
                    ' as an overlap. For example, with beamBegPt at (0,0) and eEnd at (2,0) the
                    ' distance is 2, so ea is appended to endGirder0 and the loop moves on.
                    If CalcDistance(eBeg, beamBegPt) < 3 OrElse CalcDistance(eEnd, beamBegPt) < 3 OrElse CalcDistance(eBeg, beamEndPt) < 3 OrElse CalcDistance(eEnd, beamEndPt) < 3 Then

                        ' A short girder can have one end near each beam end, in which case it is
                        ' appended to both endGirder0 and endGirder1.
                        If CalcDistance(beamBegPt, eBeg) < 3 OrElse CalcDistance(beamBegPt, eEnd) < 3 Then
                            endGirder0.Append(ea)
                        End If
                        If CalcDistance(beamEndPt, eBeg) < 3 OrElse CalcDistance(beamEndPt, eEnd) < 3 Then
                            endGirder1.Append(ea)
                        End If
                        Continue For
                    End If
                End If
                Dim isGirderll As Boolean = judgeElement.IsLL(m_doc, ea)
                Dim isAddCrossLen As Boolean = False
                ' If the beam is IsLL, only cross girders that are also IsLL go on. If the beam is
                ' not IsLL, an IsLL cross girder sets isAddCrossLen, which sends it to relater in
                ' the equal-height and beam-taller branches.
                If isLl Then
                    If Not isGirderll Then
                        Continue For
                    End If
                Else
                    If isGirderll Then
                        isAddCrossLen = True
                    End If
                End If
                Dim isConForElevation As Boolean = True
                ' The tops must agree to within 5 units for an overlap to be counted as a length.
                ' For example, tops of 3000 and 3004 keep isConForElevation True, while 3000 and
                ' 3005 make it False, and the overlap then goes to the volume deduction instead.
                If Abs(eleTopHeight - elTopHeight) >= 5 Then
                    isConForElevation = False
                End If
                Dim isConForCadHeight As Boolean = False
                ' isConForCadHeight is True when the beam's bottom lies inside the cross girder's
                ' height range, bounds included. For example, a beam bottom of 2500 against a
                ' cross range of 2400 to 3000 passes. It only matters at the bottom-area step near
                ' the end.
                If eleBottomHeight >= elBottomHeight AndAlso eleBottomHeight <= elTopHeight Then
                    isConForCadHeight = True
                End If
                Dim crossBeamAreaObj As GraphicsBlock = Nothing
                crossBeamAreaObj = ConstructGirderAreaObj(ea)
                Dim isCrossBigger As Boolean = False
                ' Only cross girders that are not parallel to the beam reach the overlap
                ' measurement in the Else branch.
                If IsParallelObj(beamObj, obj) Then
                    '交梁与主梁平行
                    isCrossBigger = True
                Else
                    Dim beamOverObjs() As GraphicsBlock = Nothing
                    Dim beamOverAreaObjs() As GraphicsBlock = Nothing
                    ' Two overlaps are taken. beamOverObjs are the parts of the beam line inside
                    ' the cross girder's outline, and beamOverAreaObjs are the regions shared by
                    ' the two outlines. Both must exist before anything is counted.
                    GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, beamObj, crossBeamAreaObj, beamOverObjs)
                    Call GetOverGraphy(GraphicsMathLib.PubModule.CadObj, beamAreaObj, crossBeamAreaObj, beamOverAreaObjs)
                    If beamOverObjs IsNot Nothing AndAlso beamOverAreaObjs IsNot Nothing Then
                        Dim areaOverObjsCol As New Collection
                        ' Each overlap line gets one GirderOverClass. It is paired with the first
                        ' overlap region it lies over, and its overArea stays Nothing when no
                        ' region matches.
                        For Each bgraph In beamOverObjs
                            Dim overClass As New GirderOverClass
                            overClass.overLine = bgraph
                            For Each overArea In beamOverAreaObjs
                                If IsLineOverAreaGraphy(bgraph, overArea) Then
                                    overClass.overArea = overArea
                                    ' The matched region is treated as a UnionBlock whose data
                                    ' holds its edges. Edges that are parallel to the beam and lie
                                    ' on the beam's outline are kept as the region's side lines.
                                    ' These side lines later give the beam side face that the
                                    ' cross girder covers.
                                    For Each obj2 As GraphicsBlock In CType(overArea, UnionBlock).data
                                        If IsParallelObj(obj2, beamObj) Then
                                            If IsOnObjPath(beamAreaObj, obj2) Then
                                                If overClass.overSideLine Is Nothing Then
                                                    ReDim overClass.overSideLine(0)
                                                Else
                                                    ' ReDim Preserve grows overSideLine by one slot,
                                                    ' keeping earlier edges, and the new edge is then
                                                    ' written to the last index.
                                                    ReDim Preserve overClass.overSideLine(overClass.overSideLine.Length)
                                                End If
                                                overClass.overSideLine(overClass.overSideLine.Length - 1) = obj2
                                            End If
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next
                            areaOverObjsCol.Add(overClass)
                        Next
                        ' An entry is added for every overlap line, so the count here is zero only
                        ' when beamOverObjs held no lines.
                        If areaOverObjsCol.Count = 0 Then
                            Continue For
                        Else
                            For Each overClass As GirderOverClass In areaOverObjsCol
                                Dim beamOverObj = overClass.overLine
                                Dim beamOverArea = overClass.overArea
                                Dim beamSideLines = overClass.overSideLine
                                Dim colIndex As Integer = 0
                                Dim isCrossPole As Boolean = False
                                Dim poleSideLen As Double = 0
                                If poles IsNot Nothing Then
                                    ' isCrossPole becomes True when any column overlaps this
                                    ' overlap region. Such an overlap is never added to relater or
                                    ' bigger; it goes to the deduction path instead.
                                    For colIndex = 0 To poles.Length - 1
                                        If (IsOverGraphy(poles(colIndex), beamOverArea)) Then
                                            isCrossPole = True
                                            Exit For
                                        End If
                                    Next

                                    If beamSideLines IsNot Nothing AndAlso beamSideLines.Length > 0 Then
                                        For Each gridSideLine As GraphicsBlock In beamSideLines
                                            ' For each side line, the parts cut by each column are
                                            ' added to poleSideLen, using the distance between the
                                            ' four values LineArea puts in oftObjCol. For example,
                                            ' a 400-long side line with 150 of it inside a column
                                            ' adds 150, so 250 is left for the side area later.
                                            For colIndex = 0 To poles.Length - 1

                                                ' When a column fully contains the side line, the
                                                ' loop exits early and leaves colIndex below
                                                ' poles.Length. The test at the next step then
                                                ' counts the whole side line as column-covered.
                                                If IsFullContain(poles(colIndex), gridSideLine) Then Exit For

                                                Dim oftObjCol As New Collection
                                                If LineArea(gridSideLine, poles(colIndex), oftObjCol) <> 0 Then
                                                    poleSideLen += MathClass.CalcDistance(oftObjCol(1), oftObjCol(2), oftObjCol(3), oftObjCol(4))
                                                End If
                                            Next

                                            If colIndex < poles.Length Then
                                                poleSideLen += gridSideLine.CalcLen
                                            End If
                                        Next

                                    End If
                                End If
                                ' CInt rounds the overlap length to an Integer rather than cutting
                                ' it off. For example, 1234.6 becomes 1235 and 12.5 becomes 12
                                ' (banker's rounding). This rounded value is what relater and
                                ' bigger accumulate.
                                len = CInt(beamOverObj.CalcLen)
                                Dim begPt As New PointDouble, endPt As PointDouble
                                beamOverObj.GetBegEndPoint(begPt, endPt)
                                Dim beamDowHeight As Integer = 0
                                Dim beamUpHeight As Integer = 0
                                ' beamDowHeight is the cross girder's section height. It is
                                ' compared with the current beam's beamHeight to choose the branch
                                ' below.
                                MemoryProperDataClass.GetGriderHeight(m_doc, ea, beamDowHeight, beamUpHeight, m_app)
                                ' maxMinPt is a positional Collection. IsHaveBiggerGirder receives
                                ' these seven items in exactly this order, so the order of the Add
                                ' calls must be kept.
                                Dim maxMinPt As New Collection
                                maxMinPt.Add(ea)
                                maxMinPt.Add(eBeg)
                                maxMinPt.Add(eEnd)
                                maxMinPt.Add(elTopHeight)
                                maxMinPt.Add(elBottomHeight)
                                maxMinPt.Add(beamDowHeight)
                                maxMinPt.Add(crossBeamAreaObj)
                                Dim biggerGirder As Element = Nothing
                                Dim haveBigger As Boolean = False
                                Dim isCurNeedRelated As Boolean = False
                                ' Heights within 1 unit count as equal. For example, 600 against
                                ' 600.4 takes this branch, while 600 against 598 falls to
                                ' beam-taller.
                                If Abs(beamHeight - beamDowHeight) < 1 Then
                                    ' With a width argument of 0, a True result drops this overlap
                                    ' entirely, with no length and no deduction.
                                    If IsHaveBiggerGirder(maxMinPt, beamAreaObj, curEle, biggerGirder, haveBigger, 0) Then
                                        Continue For
                                    ElseIf isAddCrossLen Then
                                        ' This check repeats in every branch. A counted overlap
                                        ' with matching tops and no column adds len to relater,
                                        ' records the girder in girderParam, and registers its id
                                        ' for 3D checking when len is over 1. Otherwise
                                        ' isCurNeedRelated sends it to the deduction path below.
                                        If isConForElevation And Not isCrossPole Then
                                            relater = relater + len
                                            '添加梁布置信息、柱布置信息
                                            Call AddGirderParam(ea, crossBeamAreaObj, elTopHeight, elBottomHeight, girderParam, objParam, poles)
                                            If len > 1 Then
                                                ' Collection.Add throws when the key already exists,
                                                ' so the Contains test keeps a girder met in several
                                                ' overlaps from being added twice.
                                                If Not col3DCheckId.Contains(ea.Id.IntegerValue.ToString) Then
                                                    col3DCheckId.Add(ea.Id.IntegerValue, ea.Id.IntegerValue.ToString)
                                                End If
                                            End If
                                        Else
                                            isCurNeedRelated = True
                                        End If
                                        ' Every counted girder is added to colGirderSolidElem,
                                        ' whether its overlap went to relater or to the deduction.
                                        ' It can appear more than once.
                                        colGirderSolidElem.Add(ea)
                                    ElseIf (IsVisible(crossBeamAreaObj, beamBegPt) OrElse IsVisible(crossBeamAreaObj, beamEndPt)) AndAlso Not (IsOnObjPath(crossBeamAreaObj, beamBegPt)) AndAlso Not (IsOnObjPath(crossBeamAreaObj, beamEndPt)) Then
                                        ' If a cross girder end also passes IsVisible inside the
                                        ' beam outline and is not on it, IsBigger(curEle, ea) or
                                        ' the lower-id test decides whether to count the overlap.
                                        ' If neither holds, nothing is recorded for this overlap.
                                        If (IsVisible(beamAreaObj, eBeg) OrElse IsVisible(beamAreaObj, eEnd)) AndAlso Not (IsOnObjPath(beamAreaObj, eBeg)) AndAlso Not (IsOnObjPath(beamAreaObj, eEnd)) Then
                                            If IsBigger(curEle, ea, False) Then
                                                If isConForElevation And Not isCrossPole Then
                                                    relater = relater + len
                                                    '添加梁布置信息、柱布置信息
                                                    Call AddGirderParam(ea, crossBeamAreaObj, elTopHeight, elBottomHeight, girderParam, objParam, poles)
                                                    If len > 1 Then
                                                        If Not col3DCheckId.Contains(ea.Id.IntegerValue.ToString) Then
                                                            col3DCheckId.Add(ea.Id.IntegerValue, ea.Id.IntegerValue.ToString)
                                                        End If
                                                    End If
                                                Else
                                                    isCurNeedRelated = True
                                                End If
                                                colGirderSolidElem.Add(ea)
                                            ElseIf isCrossBigger AndAlso ea.Id.IntegerValue < curEle.Id.IntegerValue Then
                                                If isConForElevation And Not isCrossPole Then
                                                    relater = relater + len
                                                    '添加梁布置信息、柱布置信息
                                                    Call AddGirderParam(ea, crossBeamAreaObj, elTopHeight, elBottomHeight, girderParam, objParam, poles)
                                                    If len > 1 Then
                                                        If Not col3DCheckId.Contains(ea.Id.IntegerValue.ToString) Then
                                                            col3DCheckId.Add(ea.Id.IntegerValue, ea.Id.IntegerValue.ToString)
                                                        End If
                                                    End If
                                                Else
                                                    isCurNeedRelated = True
                                                End If
                                                colGirderSolidElem.Add(ea)
                                            End If
                                        Else
                                            If isConForElevation And Not isCrossPole Then
                                                relater = relater + len
                                                '添加梁布置信息、柱布置信息
                                                Call AddGirderParam(ea, crossBeamAreaObj, elTopHeight, elBottomHeight, girderParam, objParam, poles)
                                                If len > 1 Then
                                                    If Not col3DCheckId.Contains(ea.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(ea.Id.IntegerValue, ea.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Else
                                                isCurNeedRelated = True
                                            End If
                                            colGirderSolidElem.Add(ea)
                                        End If
                                    ElseIf (IsOnObjPath(crossBeamAreaObj, beamBegPt) OrElse IsOnObjPath(crossBeamAreaObj, beamEndPt)) AndAlso (IsOnObjPath(beamAreaObj, eBeg) OrElse IsOnObjPath(beamAreaObj, eEnd)) Then
                                        If IsBigger(curEle, ea, False) Then
                                            If isConForElevation And Not isCrossPole Then
                                                relater = relater + len
                                                '添加梁布置信息、柱布置信息
                                                Call AddGirderParam(ea, crossBeamAreaObj, elTopHeight, elBottomHeight, girderParam, objParam, poles)
                                                If len > 1 Then
                                                    If Not col3DCheckId.Contains(ea.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(ea.Id.IntegerValue, ea.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Else
                                                isCurNeedRelated = True
                                            End If
                                            colGirderSolidElem.Add(ea)
                                        ElseIf isCrossBigger AndAlso ea.Id.IntegerValue < curEle.Id.IntegerValue Then
                                            If isConForElevation And Not isCrossPole Then
                                                relater = relater + len
                                                '添加梁布置信息、柱布置信息
                                                Call AddGirderParam(ea, crossBeamAreaObj, elTopHeight, elBottomHeight, girderParam, objParam, poles)
                                                If len > 1 Then
                                                    If Not col3DCheckId.Contains(ea.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(ea.Id.IntegerValue, ea.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Else
                                                isCurNeedRelated = True
                                            End If
                                            colGirderSolidElem.Add(ea)
                                        End If
                                    ElseIf IsOnObjPath(crossBeamAreaObj, beamBegPt) OrElse IsOnObjPath(crossBeamAreaObj, beamEndPt) Then
                                        ' When a beam end lies on the cross outline, a cross end
                                        ' that passes IsVisible inside the beam outline means
                                        ' nothing is counted. A cross end on the beam outline
                                        ' needs IsBigger, and otherwise the overlap is counted
                                        ' directly.
                                        If Not (IsVisible(beamAreaObj, eBeg)) AndAlso Not (IsVisible(beamAreaObj, eEnd)) Then
                                            If IsOnObjPath(beamAreaObj, eBeg) OrElse IsOnObjPath(beamAreaObj, eEnd) Then
                                                If IsBigger(curEle, ea, False) Then
                                                    If isConForElevation And Not isCrossPole Then
                                                        relater = relater + len
                                                        '添加梁布置信息、柱布置信息
                                                        Call AddGirderParam(ea, crossBeamAreaObj, elTopHeight, elBottomHeight, girderParam, objParam, poles)
                                                        If len > 1 Then
                                                            If Not col3DCheckId.Contains(ea.Id.IntegerValue.ToString) Then
                                                                col3DCheckId.Add(ea.Id.IntegerValue, ea.Id.IntegerValue.ToString)
                                                            End If
                                                        End If
                                                    Else
                                                        isCurNeedRelated = True
                                                    End If
                                                    colGirderSolidElem.Add(ea)
                                                End If
                                            Else
                                                If isConForElevation And Not isCrossPole Then
                                                    relater = relater + len
                                                    '添加梁布置信息、柱布置信息
                                                    Call AddGirderParam(ea, crossBeamAreaObj, elTopHeight, elBottomHeight, girderParam, objParam, poles)
                                                    If len > 1 Then
                                                        If Not col3DCheckId.Contains(ea.Id.IntegerValue.ToString) Then
                                                            col3DCheckId.Add(ea.Id.IntegerValue, ea.Id.IntegerValue.ToString)
                                                        End If
                                                    End If
                                                Else
                                                    isCurNeedRelated = True
                                                End If
                                                colGirderSolidElem.Add(ea)
                                            End If
                                        End If
                                    ElseIf Not (IsVisible(beamAreaObj, eBeg)) AndAlso Not (IsVisible(beamAreaObj, eEnd)) AndAlso Not (IsOnObjPath(beamAreaObj, eBeg)) AndAlso Not (IsOnObjPath(beamAreaObj, eEnd)) Then
                                        If IsBigger(curEle, ea, False) Then
                                            If isConForElevation And Not isCrossPole Then
                                                relater = relater + len
                                                '添加梁布置信息、柱布置信息
                                                Call AddGirderParam(ea, crossBeamAreaObj, elTopHeight, elBottomHeight, girderParam, objParam, poles)
                                                If len > 1 Then
                                                    If Not col3DCheckId.Contains(ea.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(ea.Id.IntegerValue, ea.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Else
                                                isCurNeedRelated = True
                                            End If
                                            colGirderSolidElem.Add(ea)
                                        ElseIf isCrossBigger AndAlso ea.Id.IntegerValue < curEle.Id.IntegerValue Then
                                            If isConForElevation And Not isCrossPole Then
                                                relater = relater + len
                                                '添加梁布置信息、柱布置信息
                                                Call AddGirderParam(ea, crossBeamAreaObj, elTopHeight, elBottomHeight, girderParam, objParam, poles)
                                                If len > 1 Then
                                                    If Not col3DCheckId.Contains(ea.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(ea.Id.IntegerValue, ea.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Else
                                                isCurNeedRelated = True
                                            End If
                                            colGirderSolidElem.Add(ea)
                                        End If
                                    End If
                                ElseIf beamHeight > beamDowHeight Then
                                    If isAddCrossLen Then
                                        If Abs(beamHeight - interHeight) < PRECISION And Not isCrossPole Then
                                            relater = relater + len
                                            '添加梁布置信息、柱布置信息
                                            Call AddGirderParam(ea, crossBeamAreaObj, elTopHeight, elBottomHeight, girderParam, objParam, poles)
                                            If len > 1 Then
                                                If Not col3DCheckId.Contains(ea.Id.IntegerValue.ToString) Then
                                                    col3DCheckId.Add(ea.Id.IntegerValue, ea.Id.IntegerValue.ToString)
                                                End If
                                            End If
                                        Else
                                            isCurNeedRelated = True
                                        End If
                                        colGirderSolidElem.Add(ea)
                                        ' The extended area is built after AddGirderParam has
                                        ' already used the plain area. Only the deduction-path
                                        ' AddGirderParam at the end of the loop sees the extended
                                        ' outline.
                                        crossBeamAreaObj = ConstructExtensionGirderAreaObj(ea, obj, colGird, poles)
                                    End If
                                Else
                                    ' The cross girder is taller here, and its overlap goes to
                                    ' bigger instead of relater. CurWidth starts at 1 and is
                                    ' handed to IsHaveBiggerGirder. For example, len 3000 with
                                    ' CurWidth 1 adds 3000, while a CurWidth of 2 would add 1500.
                                    Dim CurWidth As Double = 1
                                    If IsHaveBiggerGirder(maxMinPt, beamAreaObj, curEle, biggerGirder, haveBigger, CurWidth) Then
                                        If haveBigger Then
                                            crossBeamAreaObj = ConstructExtensionGirderAreaObj(ea, obj, colGird, poles)
                                            '还应该判断是否已经计算过一次
                                            If (isConForElevation OrElse Abs(beamHeight - interHeight) < PRECISION) And Not isCrossPole Then
                                                ' Counting needs matching tops or an overlap height
                                                ' equal to beamHeight within PRECISION, and no
                                                ' column.
                                                bigger = bigger + len / CurWidth
                                                '添加梁布置信息、柱布置信息
                                                Call AddGirderParam(ea, crossBeamAreaObj, elTopHeight, elBottomHeight, girderParam, objParam, poles)
                                                If len > 1 Then
                                                    If Not col3DCheckId.Contains(ea.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(ea.Id.IntegerValue, ea.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Else
                                                isCurNeedRelated = True
                                            End If
                                            colGirderSolidElem.Add(ea)
                                        Else
                                            ' When the search succeeds without haveBigger, only
                                            ' the girder it returned as biggerGirder is counted.
                                            ' Any other cross girder skips this overlap.
                                            crossBeamAreaObj = ConstructExtensionGirderAreaObj(ea, obj, colGird, poles)
                                            '还应该判断是否已经计算过一次
                                            If ea.Id <> biggerGirder.Id Then Continue For
                                            If (isConForElevation OrElse Abs(beamHeight - interHeight) < PRECISION) And Not isCrossPole Then
                                                bigger = bigger + len
                                                '添加梁布置信息、柱布置信息
                                                Call AddGirderParam(ea, crossBeamAreaObj, elTopHeight, elBottomHeight, girderParam, objParam, poles)
                                                If len > 1 Then
                                                    If Not col3DCheckId.Contains(ea.Id.IntegerValue.ToString) Then
                                                        col3DCheckId.Add(ea.Id.IntegerValue, ea.Id.IntegerValue.ToString)
                                                    End If
                                                End If
                                            Else
                                                isCurNeedRelated = True
                                            End If
                                            colGirderSolidElem.Add(ea)
                                        End If
                                    Else
                                        ' When IsHaveBiggerGirder finds nothing, the extended
                                        ' overlap is added to bigger under the same elevation and
                                        ' column conditions.
                                        crossBeamAreaObj = ConstructExtensionGirderAreaObj(ea, obj, colGird, poles)
                                        If (isConForElevation OrElse Abs(beamHeight - interHeight) < PRECISION) And Not isCrossPole Then
                                            bigger = bigger + len
                                            '添加梁布置信息、柱布置信息
                                            Call AddGirderParam(ea, crossBeamAreaObj, elTopHeight, elBottomHeight, girderParam, objParam, poles)
                                            If len > 1 Then
                                                If Not col3DCheckId.Contains(ea.Id.IntegerValue.ToString) Then
                                                    col3DCheckId.Add(ea.Id.IntegerValue, ea.Id.IntegerValue.ToString)
                                                End If
                                            End If
                                        Else
                                            isCurNeedRelated = True
                                        End If
                                        colGirderSolidElem.Add(ea)
                                    End If
                                End If

                                ' An overlap that was marked but not counted as length is removed
                                ' from the beam as a volume and a side area.
                                If isCurNeedRelated Then
                                    Dim areaLength As Double = 0
                                    ' areaLength holds the plan area of the overlap region, or 0
                                    ' when no region was matched.
                                    If beamOverArea IsNot Nothing Then areaLength = beamOverArea.CalcArea
                                    Dim sideLineLength As Double = 0
                                    If beamSideLines IsNot Nothing AndAlso beamSideLines.Length > 0 Then
                                        For Each gridSideLine As GraphicsBlock In beamSideLines
                                            sideLineLength += gridSideLine.CalcLen
                                        Next
                                    End If
                                    ' The column-covered length is taken off the side lines and
                                    ' the result is clamped at zero. For example, two 300-long
                                    ' side lines with 200 under columns leave 400, which times an
                                    ' interHeight of 500 adds 200000 to crossGirderArea.
                                    sideLineLength -= poleSideLen

                                    If sideLineLength < 0 Then sideLineLength = 0
                                    ' The overlap volume is plan area times overlap height. For
                                    ' example, 60000 times 500 adds 30000000 before other objects
                                    ' are taken off.
                                    crossGirderVol += areaLength * interHeight
                                    Dim orderObjsAreaCol = OrderAreaGraphysByElevation1(objParam)
                                    If orderObjsAreaCol IsNot Nothing AndAlso orderObjsAreaCol.Count > 0 Then
                                        Dim bObjClass As New OverObjClass
                                        bObjClass.obj = beamOverArea
                                        ' bObjClass takes the height band that both members share:
                                        ' the lower of the two tops and the higher of the two
                                        ' bottoms. For example, tops 3000 and 2800 with bottoms
                                        ' 2400 and 2500 give a band from 2500 to 2800.
                                        bObjClass.upHeight = Min(eleTopHeight, elTopHeight)
                                        bObjClass.downHeight = Max(eleBottomHeight, elBottomHeight)
                                        bObjClass.id = ea.Id.IntegerValue
                                        ' For each elevation-ordered group from objParam, the
                                        ' parts that overlap this region without repeats are
                                        ' taken. Each one with a real, nonzero id has its area
                                        ' times its height overlap with the band subtracted, so
                                        ' space already taken by those objects is not removed
                                        ' twice.
                                        For Each aOverObjs As Collection In orderObjsAreaCol
                                            Dim aReturnObjs As Collection = Nothing
                                            GetOverObjWithoutRepeat(bObjClass, aOverObjs, aReturnObjs)
                                            If aReturnObjs IsNot Nothing AndAlso aReturnObjs.Count > 0 Then
                                                For Each objClass As OverObjClass In aReturnObjs
                                                    If Not IsDBNull(objClass.id) Then
                                                        If objClass.id <> 0 Then
                                                            Dim interHeight1 As Integer = 0
                                                            If IsCross(bObjClass.upHeight, bObjClass.downHeight, objClass.upHeight, objClass.downHeight, interHeight1) Then
                                                                crossGirderVol -= objClass.obj.CalcArea * interHeight1
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If
                                    ' The subtractions can push the running volume below zero, so
                                    ' it is clamped to 0. This also discards anything negative
                                    ' that the caller passed in.
                                    If crossGirderVol < 0 Then crossGirderVol = 0
                                    crossGirderArea += sideLineLength * interHeight
                                    ' The overlap's plan area is added as a bottom face only when
                                    ' the caller asks for it and the beam's bottom lies within the
                                    ' cross girder's height range.
                                    If isAddBottom Then
                                        If isConForCadHeight Then
                                            crossGirderArea += areaLength
                                        End If
                                    End If
                                    ' On the deduction path the id is registered whatever the
                                    ' length, unlike the len > 1 rule used for counted lengths.
                                    If Not col3DCheckId.Contains(ea.Id.IntegerValue.ToString) Then
                                        col3DCheckId.Add(ea.Id.IntegerValue, ea.Id.IntegerValue.ToString)
                                    End If

                                    '添加梁布置信息、柱布置信息
                                    Call AddGirderParam(ea, crossBeamAreaObj, elTopHeight, elBottomHeight, girderParam, objParam, poles)

                                End If
                            Next

                        End If

                    End If
                End If
            End If
        Next
    End Sub

End Class
