' Computes the volume of a wall layer as net length times net height, less deducted areas, times
' thickness, and appends both a readable formula and the numeric value to the CalcResult passed by
' reference. The rule strings choose which neighbouring elements are deducted. The method then
' takes one of two paths: with a wall list it works from per-wall lengths and areas supplied by
' the caller; without one it measures column and wall overlaps through helpers that read
' collections held elsewhere in the partial class. Opening detail terms may be added next, a
' non-rectangular face replaces the whole area with a polygon area minus sub-areas, and the area
' is finally scaled by thickness. Element IDs met along the way are kept in one keyed collection
' and passed to GetDedectionsCheckContent.
Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.DB
Imports CptLib
Imports CadLib
Imports GraphicsMathLib
Imports RevitCXConversionLib

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase
#Region "变量"
#End Region

#Region "公有函数"

    ''' <summary>
    ''' 求Q墙宝温体积
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Sub CalcQWallBaoWenVol2(decSolid As Solid, face As Face, baowenGraphy As GraphicsBlock, wallList As List(Of Wall),
                                          len() As Double, wallHeight() As Double, ply As Double, _
                                         polygonZQBWArea As Double, baowenLen As Double, baowenHeight As Double, _
                                         colWallParam As Collection, isRect As Boolean, _
                                         arrRule As ArrayList, polePartLen() As Double, tWallLen() As Double, _
                                         doorArea() As Double, bayWindowArea As Double, qWallLen() As Double, _
                                         doorParam As Collection, windowsParam As Collection, _
                                         mlcParam As Collection, doorWindowAreaFormula As String, bayWindowFormula As String, _
                                         ByVal qm3DCheckIdClass As QM3DCheckIdClass, _
                            DedMcmPRECISION As Double, ByRef calcResult As CalcResult, _
                            countItem As String)
        Dim HasMcm As Boolean = False
        Dim doorWindowFormulaStr As String = String.Empty
        Dim bayWindowFormulaStr As String = String.Empty
        Dim IsCalcDoor As Boolean = False

        ' Holds the intersecting-element collections later read by CalcPoleLen, CalcWallLen and
        ' GetWQMSubArea; each one stays Nothing unless its rule string is present.
        Dim interElem As New decInterElem
        Dim colInterBoard As Collection = Nothing
        Dim colInterGirder As Collection = Nothing

        Dim HasGirder As Boolean = False
        Dim HasTWall As Boolean = False
        Dim HasQWall As Boolean = False

        ' Keyed by the ID's text, so every Add is guarded by Contains, because Collection.Add
        ' throws on a duplicate key.
        Dim mcqm3DRuleIds As New Collection

        ' Each rule is an exact string match against arrRule; with a Nothing or empty list no
        ' deduction is enabled and every flag stays False.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("zy:扣除柱") Then
                interElem.ColInterPole = colPole
            End If

            If arrRule.Contains("zy:扣除T墙") Then
                HasTWall = True
                interElem.ColInterTWall = colTwall
            End If

            If arrRule.Contains("zy:扣除Q墙") Then
                HasQWall = True
                interElem.ColInterQWall = colQwall
            End If

            ' Either board-opening rule sets the same floor collection, both for the girder/board
            ' thickness call and for the sub-area path.
            If arrRule.Contains("zy:扣除楼板洞和柱帽") OrElse arrRule.Contains("zy:扣除板洞") Then
                colInterBoard = colFloor
                interElem.ColInterBoard = colFloor
            End If

            ' The caller's opening formula texts are kept here so they can be appended after the
            ' main expression; the measured path clears them again.
            If arrRule.Contains("zy:扣除洞口面积") Then

                doorWindowFormulaStr = doorWindowAreaFormula
                bayWindowFormulaStr = bayWindowFormula

                IsCalcDoor = True
                interElem.ColInterMcd = colMCD
            End If

            If arrRule.Contains("zy:扣除钢梁") Then
                colInterGirder = colGirder
                interElem.ColInterGirder = colGirder
            End If

            ' HasGirder is set by this rule, not by the steel-beam rule, and it only gates the
            ' column side length added on the wall-list path.
            If arrRule.Contains("zy:剔除孔洞小于") Then
                HasGirder = True
            End If
            ' HasMcm turns on the opening detail terms further down and seeds the ID set with the
            ' door/window IDs.
            If arrRule.Contains("zy:加同截面构件长度") OrElse arrRule.Contains("zy:加同截面跨越构件长度") Then
                HasMcm = True
                For Each mcdId As Integer In qm3DCheckIdClass.colMCD
                    If Not mcqm3DRuleIds.Contains(mcdId) Then
                        mcqm3DRuleIds.Add(mcdId, mcdId.ToString())
                    End If
                Next
            End If

        End If

        'Q墙保温体积扣减各个构件体积
        Dim tPoleArea As Double = 0
        Dim TWalldec As Double = 0
        Dim QWalldec As Double = 0
        Dim McmArea As Double = 0

        ' tWallLen, qWallLen and doorArea are indexed by wall position, so when their flag is on
        ' each needs at least wallList.Count entries; the later divisions treat lengths as
        ' millimetres and areas as square millimetres.
        If Not wallList Is Nothing AndAlso wallList.Count > 0 Then
            tPoleArea = 0
            TWalldec = 0
            QWalldec = 0
            McmArea = 0
            For i As Integer = 0 To wallList.Count - 1
                If HasTWall Then
                    TWalldec += tWallLen(i)
                    ' The same IDs are offered again on every wall pass; the Contains guard turns
                    ' repeats into no-ops.
                    For Each elemId As Integer In qm3DCheckIdClass.colWall
                        If Not mcqm3DRuleIds.Contains(elemId) Then
                            mcqm3DRuleIds.Add(elemId, elemId.ToString)
                        End If
                    Next
                End If

                If HasQWall Then
                    QWalldec += qWallLen(i)
                    For Each elemId As Integer In qm3DCheckIdClass.colWall
                        If Not mcqm3DRuleIds.Contains(elemId) Then
                            mcqm3DRuleIds.Add(elemId, elemId.ToString)
                        End If
                    Next
                End If

                If IsCalcDoor Then
                    McmArea += doorArea(i)
                    For Each McdId As Integer In qm3DCheckIdClass.colMCD
                        If Not mcqm3DRuleIds.Contains(McdId) Then
                            mcqm3DRuleIds.Add(McdId, McdId.ToString)
                        End If
                    Next
                End If

            Next
            ' The bay window area is a single figure for the run, so it is deducted once after the
            ' loop rather than per wall.
            If IsCalcDoor Then
                McmArea += bayWindowArea
            End If

            If HasGirder Then
                ' The column side length is added to the run length, not subtracted, and uses the
                ' class field BaoWenPly rather than the ply argument.
                tPoleArea = CalcColumeSideLen1(curEle, baowenGraphy, BaoWenPly, DedMcmPRECISION,
                                              colPole, colRoom, colWallLB, colLineBaowen, qm3DCheckIdClass)
                For Each intValue As Integer In qm3DCheckIdClass.colPoleSide
                    If Not mcqm3DRuleIds.Contains(intValue) Then
                        mcqm3DRuleIds.Add(intValue, intValue.ToString)
                    End If
                Next
            End If
            Dim girderTotal As String = ""
            ' Thickness is averaged against the first wall only; girderTotal goes inside the
            ' height bracket of the formula while girderPly is subtracted from the height in the
            ' result.
            Dim girderPly As Double = GetDecorateAverGirderBoardPly(wallList(0), baowenGraphy, colInterGirder, colInterBoard, _
                                                                   colPole, colWall, lineDecoUpheight, lineDecoDownheight, girderTotal, mcqm3DRuleIds, Nothing)

            calcResult.formula += "(" & CTDbl(baowenLen / 1000) & "+" & CTDbl(tPoleArea / 1000) & "-" & CTDbl(TWalldec / 1000) & "-" & CTDbl(QWalldec / 1000) & ")*(" & _
                                    CTDbl(baowenHeight / 1000) & girderTotal & ")"

            ' CLng rounds both factors to whole millimetres before multiplying. Example: 6000 +
            ' 200 - 240 - 0 = 5960 and 3000 - 500 = 2500 give 14,900,000, i.e. 14.9; with McmArea
            ' 1,800,000 the added value is 14.9 - 1.8 = 13.1.
            calcResult.result += (CLng(baowenLen + tPoleArea - TWalldec - QWalldec) * CLng(baowenHeight - girderPly)) / 1000 / 1000 - McmArea / 1000 / 1000
        Else
            ' The three measuring helpers share arrpolebw, partList and listZFOverObj, and the
            ' girder call afterwards receives that same partList.
            Dim listZFOverObj As New List(Of OverObjClass)
            Dim arrpolebw() As GraphicsBlock = Nothing
            Dim poleDedArea As Double = 0
            Dim tWalldecArea As Double = 0
            Dim qWallDecArea As Double = 0
            Dim partList As New List(Of Integer)
            Dim polewidth As Double = CalcPoleLen(interElem.ColInterPole, curEle, baowenGraphy, _
                                                     arrpolebw, partList, listZFOverObj, poleDedArea, mcqm3DRuleIds)
            Dim tWall As Double = CalcWallLen(interElem.ColInterTWall, curEle, baowenGraphy, _
                         arrpolebw, partList, listZFOverObj, tWalldecArea, mcqm3DRuleIds)
            Dim QWall As Double = CalcWallLen(interElem.ColInterQWall, curEle, baowenGraphy, _
                                               arrpolebw, partList, listZFOverObj, qWallDecArea, mcqm3DRuleIds)
            Dim girdecArea1 As String = ""
            Dim girderPly As Double = GetDecorateAverGirderBoardPly(curEle, baowenGraphy, colInterGirder, colInterBoard,
                    interElem.ColInterPole, colWall,
                lineDecoUpheight, lineDecoDownheight, girdecArea1, mcqm3DRuleIds, partList)
            calcResult.formula += "(" & CTDbl(baowenLen / 1000) & "-" & CTDbl(polewidth / 1000) & "-" & CTDbl(tWall / 1000) & "-" & CTDbl(QWall / 1000) & ")*(" & _
                                CTDbl(baowenHeight / 1000) & girdecArea1 & ")-" & CTDbl(poleDedArea / 1000 / 1000) & "-" & CTDbl(tWalldecArea / 1000 / 1000) & _
                                "-Q墙" & CTDbl(qWallDecArea / 1000 / 1000)

            ' Net length times net height converted to square metres, less the three deduction
            ' areas. Example: (6000 - 400 - 0 - 0) * 3000 / 1e6 = 16.8, less poleDedArea 120,000 /
            ' 1e6 = 0.12, gives 16.68.
            calcResult.result += ((baowenLen - polewidth - tWall - QWall) * (baowenHeight - girderPly) / 1000 / 1000 - _
                                     poleDedArea / 1000 / 1000 - tWalldecArea / 1000 / 1000 - qWallDecArea / 1000 / 1000)
            ' Clearing the opening texts means they are appended only on the wall-list path.
            doorWindowFormulaStr = String.Empty
            bayWindowFormulaStr = String.Empty
        End If

        ' Each opening text is followed by "-" as a separator; the check below removes the one
        ' left at the very end, so with both texts present only the first keeps its dash.
        If doorWindowFormulaStr IsNot Nothing AndAlso doorWindowFormulaStr.Length > 0 Then
            calcResult.formula += doorWindowFormulaStr & "-"
        End If

        If bayWindowFormulaStr IsNot Nothing AndAlso bayWindowFormulaStr.Length > 0 Then
            calcResult.formula += bayWindowFormulaStr & "-"
        End If
        If calcResult.formula.Length > 0 AndAlso calcResult.formula.EndsWith("-") Then
            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
        End If
        '-------------------产生洞口明细项------------------------------------
#Region "门窗面积明细项"
        ' Opening detail terms are added back to the result. The Collections are 1-based and read
        ' in fixed groups: four values per door, five per window and four per mlcParam entry, so
        ' each count must be a multiple of its group size.
        If HasMcm Then
            Dim singleDoorArea As Double = 0
            Dim tempDoorParam As New Collection
            Dim tempWindowParam As New Collection

            If Not doorParam Is Nothing AndAlso doorParam.Count > 0 Then
                For i As Integer = 1 To doorParam.Count Step 4
                    ' The derived value is half the difference between the group's first and third
                    ' values, e.g. (1200 - 200) / 2 = 500; the temp group keeps the three original
                    ' values and adds this one as a fourth.
                    singleDoorArea = (doorParam(i) - doorParam(i + 2)) / 2
                    tempDoorParam.Add(doorParam(i))
                    tempDoorParam.Add(doorParam(i + 1))
                    tempDoorParam.Add(doorParam(i + 2))
                    tempDoorParam.Add(singleDoorArea)
                Next
            End If

            If Not windowsParam Is Nothing AndAlso windowsParam.Count > 0 Then
                For i As Integer = 1 To windowsParam.Count Step 5
                    singleDoorArea = (windowsParam(i) - windowsParam(i + 2)) / 2
                    tempWindowParam.Add(windowsParam(i))
                    tempWindowParam.Add(windowsParam(i + 1))
                    tempWindowParam.Add(windowsParam(i + 2))
                    tempWindowParam.Add(singleDoorArea)
                    ' The original fourth window value moves to the fifth slot, so the derived
                    ' value sits at offset i + 3 as it does for doors.
                    tempWindowParam.Add(windowsParam(i + 3))
                Next
            End If

            ' Both formula helpers receive the rebuilt groups that include the derived value, not
            ' the raw parameters.
            Dim doorformula As String = ReturnDoorFormula(tempDoorParam)
            Dim windowsformula As String = ReturnWindowFormula(tempWindowParam)

            If Not tempDoorParam Is Nothing Then
                For i As Integer = 1 To tempDoorParam.Count Step 4
                    ' Adds the derived value times the group's second value, each rounded by CInt.
                    ' Example: 500 / 1000 * 2100 / 1000 = 1.05.
                    calcResult.result += ((CInt(tempDoorParam(i + 3)) / 1000) * CInt(tempDoorParam(i + 1))) / 1000       '2016-1-5 修改扣除的洞口面积求解代码
                Next
                If doorformula.Length > 0 Then
                    ' A door formula longer than 15 characters is bracketed; in either case its
                    ' last character is dropped before it is appended.
                    If doorformula.Length > 15 Then
                        calcResult.formula &= "+(" & doorformula.Substring(0, doorformula.Length - 1) & ")"
                    Else
                        calcResult.formula &= "+" & doorformula.Substring(0, doorformula.Length - 1)
                    End If
                End If
            End If
            If Not tempWindowParam Is Nothing Then
                For i As Integer = 1 To tempWindowParam.Count Step 5
                    calcResult.result += (CInt(tempWindowParam(i + 3)) / 1000) * ((CInt(tempWindowParam(i + 1)) / 1000))
                Next
                ' The outer test already requires a non-empty string, so a window formula is
                ' always appended in brackets.
                If windowsformula.Length > 0 Then
                    If windowsformula.Length > 0 Then
                        calcResult.formula &= "+(" & windowsformula.Substring(0, windowsformula.Length - 1) & ")"
                    Else
                        calcResult.formula &= "+" & windowsformula.Substring(0, windowsformula.Length - 1)
                    End If
                End If
            End If

            If Not mlcParam Is Nothing Then
                Dim singleRpuDoorArea As Double = 0
                For i As Integer = 1 To mlcParam.Count Step 4
                    ' A negative half-difference is clamped to 0, so that entry adds nothing.
                    ' Example: (1500 - 900) / 2 = 300, and a third value of 2400 gives 2.4 * 300 /
                    ' 1000 = 0.72.
                    singleRpuDoorArea = ((mlcParam(i) - mlcParam(i + 1)) / 2)
                    If singleRpuDoorArea < 0 Then
                        singleRpuDoorArea = 0
                    End If
                    Dim j As Integer = CInt(mlcParam(i + 3))
                    ' The formula shows the derived value rounded by CInt, while the result uses
                    ' the unrounded value.
                    calcResult.formula += "+" + ReturnFixLenStr(mlcParam(i + 2) / 1000) + "*" + CTDbl(CInt(singleRpuDoorArea) / 1000)
                    calcResult.result += ((mlcParam(i + 2) / 1000) * singleRpuDoorArea) / 1000
                Next
            End If
        End If
#End Region
        '---------------------------------------------------------------------
        If Not isRect Then
            ' A non-rectangular face discards the IDs gathered so far; the set starts empty again
            ' for GetWQMSubArea and for the check report.
            mcqm3DRuleIds = New Collection
            ' GetWQMSubArea receives the interElem collections chosen by the rules, so any
            ' disabled deduction reaches it as a Nothing collection.
            Dim activeWallJJ As decSubAreaInfo = _
                GetWQMSubArea(curEle, decSolid, face, interElem,
                              mcqm3DRuleIds, countItem)
            '2016-1-5 Q墙保温体积扣减面积明细中带出 柱 的小项面积
            calcResult.formula = "Q墙宝温外面积" & CTDbl(polygonZQBWArea) & _
                "-柱" & CTDbl(activeWallJJ.InterPoleArea) & _
                "-T墙" & CTDbl(activeWallJJ.InterTWallArea) & _
                "-Q墙" & CTDbl(activeWallJJ.InterQWallArea) & _
                "-板洞" & CTDbl(activeWallJJ.InterBoardArea) & _
                "-洞口" & CTDbl(activeWallJJ.InterMcdArea) & _
                "-钢梁" & CTDbl(activeWallJJ.InterGirderArea) & _
                "-其它" & CTDbl(activeWallJJ.InterQQArea) & _
                "-桃江县特殊小项" & CTDbl(activeWallJJ.InterTJXArea) & _
                "-楼梯" & CTDbl(activeWallJJ.InterStairArea) & _
                "-台阶" & CTDbl(activeWallJJ.InterStepArea) & _
                "-坡道" & CTDbl(activeWallJJ.InterRampwayArea) & _
                "-台阳台个" & CTDbl(activeWallJJ.InterTYTGArea) & _
                "-阳台小项" & CTDbl(activeWallJJ.InterYXArea) & _
                "-雨篷小项" & CTDbl(activeWallJJ.InterYPArea) & _
                "-窗台小项" & CTDbl(activeWallJJ.InterCTArea) & _
                "-过梁小项" & CTDbl(activeWallJJ.InterGLArea) & _
                "-靠台笔小项" & CTDbl(activeWallJJ.InterKTBArea)

            ' Replaces the result as well, opening detail terms included; the polygon area and the
            ' sub-areas are used without the /1000 scaling that the rectangular paths apply.
            calcResult.result = polygonZQBWArea - activeWallJJ.InterPoleArea - _
                                                 activeWallJJ.InterTWallArea - _
                                                 activeWallJJ.InterQWallArea - _
                                                 activeWallJJ.InterBoardArea - _
                                                 activeWallJJ.InterMcdArea - _
                                                 activeWallJJ.InterGirderArea - _
                                                 activeWallJJ.InterQQArea - _
                                                 activeWallJJ.InterTJXArea - _
                                                 activeWallJJ.InterStairArea - _
                                                 activeWallJJ.InterStepArea - _
                                                 activeWallJJ.InterRampwayArea - _
                                                 activeWallJJ.InterTYTGArea - _
                                                 activeWallJJ.InterYXArea - _
                                                 activeWallJJ.InterYPArea - _
                                                 activeWallJJ.InterCTArea - _
                                                 activeWallJJ.InterGLArea - _
                                                 activeWallJJ.InterKTBArea
        End If
        ' The whole expression is bracketed so that the thickness multiplies all of it. Example:
        ' 13.1 * 50 / 1000 = 0.655. The scaled result and the ID set then go to the check-content
        ' call.
        calcResult.formula = "(" & calcResult.formula & ")*" & CTDbl(ply / 1000)
        calcResult.result = calcResult.result * ply / 1000
        '2017-01-05 修正核对单元结果集的重复
        GetDedectionsCheckContent(curEle, mcqm3DRuleIds, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

#End Region

End Class
