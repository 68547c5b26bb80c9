' Computes the concrete volume of a circular column and writes a readable formula string and a
' numeric result into a CalcResult. The rules in arrRule decide which groups of neighbouring
' elements, taken from the class-level collections declared here, count as deductions for this
' column. If any flagged group is non-empty, or isGenericModel is set, the deductions are measured
' on the solid through GetPoleSubVol. Otherwise the wall, flange and other deductions come from
' GetGZZWallVolume, and the floor thickness comes from GetPoleBoardAverPly. In both cases the
' deduction items gathered in colDetectHole are then passed to GetDedectionsCheckContent. Inputs
' are in millimetres, and the output is in m and m³.
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB
Imports Microsoft.VisualBasic
Imports CPTCalc.Protection
Imports CptLib.CPoint
Imports CptLib
Imports CptLib.CalcOperating

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Candidate elements grouped by category and shared across the partial class; each rule below
    ''' passes one of these groups on, filtered or whole. height is the column height in mm used by
    ''' both formulas. Inside CalcGZZCircleVol the zcHeight parameter hides the field of the same
    ''' name.
    ''' </summary>
    Dim height As Integer, zcHeight As Integer, colZM As Collection, colZD As Collection, colYZZ As Collection, colYZL As Collection, colYZQ As Collection, colYZNEQ As Collection,
    colYZB As Collection, colYZYTB As Collection, colYZKTB As Collection, colYZLT As Collection, colFloor As Collection, colTwall As Collection, colGirder As Collection,
    colDLJC As Collection, colMtj As Collection, colTxjc As Collection, colJCL As Collection, colJsj As Collection, colSbjc As Collection, colMCD As Collection, colQl As Collection

#Region "柱"

    ''' <summary>
    ''' 计算柱子体积
    ''' </summary>
    Private Sub CalcGZZCircleVol(ByVal elem As Element,
                                 ByVal cursolid As Solid,
                                 ByVal radius As Double,
                                 ByVal zcHeight As Double,
                                 ByVal arrRule As ArrayList,
                                 ByVal curXGAreaObj As CadLib.GraphicsBlock,
                                 ByRef calcResult As CptLib.CalcResult,
                                 ByVal countItem As String)
        ' Collects the deduction items found by whichever helper path runs. The same collection
        ' reaches GetDedectionsCheckContent at the end.
        Dim colDetectHole As New Collection
        ' Carries one collection per deduction category from the rule checks to the helpers.
        ' Categories whose rule is absent keep whatever default PoleVolInfo-side code expects.
        Dim interElems As New PoleVolInterElem
        ' Becomes True only when a group that should be measured on the solid turns out to be
        ' non-empty. That choice selects the first branch below.
        Dim isBDetectionHole As Boolean = False
        ' Stays False in this method and is passed as-is to GetPoleSubVol.
        Dim isBVerticalWall As Boolean = False
        ' Assigned only in the solid-based branch; the other branch never reads it.
        Dim volProperty As PoleVolInfo = Nothing

        ' With no rules, every group is left unset and the flag stays False. The simpler branch
        ' then runs unless isGenericModel is set.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' Each rule key is a localized string from StringTable, so matching depends on arrRule
            ' holding exactly those texts.
            If arrRule.Contains(StringTable.GetString(10960)) Then
                ' Only the elements that intersect curEle are kept, so a non-empty result means
                ' this column really touches one of them.
                interElems.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If interElems.colInterZM IsNot Nothing AndAlso interElems.colInterZM.Count > 0 Then
                    isBDetectionHole = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(7636)) Then
                interElems.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If interElems.colInterZD IsNot Nothing AndAlso interElems.colInterZD.Count > 0 Then
                    isBDetectionHole = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(7518)) Then
                interElems.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If interElems.colInterMTJ IsNot Nothing AndAlso interElems.colInterMTJ.Count > 0 Then
                    isBDetectionHole = True
                End If
            End If
            ' Either of two rule texts enables the same category.
            If arrRule.Contains(StringTable.GetString(7532)) OrElse arrRule.Contains(StringTable.GetString(7556)) Then
                interElems.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If interElems.colInterDLJC IsNot Nothing AndAlso interElems.colInterDLJC.Count > 0 Then
                    isBDetectionHole = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(7614)) Then
                interElems.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If interElems.colInterJCL IsNot Nothing AndAlso interElems.colInterJCL.Count > 0 Then
                    isBDetectionHole = True
                End If
            End If
            ' The whole collection is passed unfiltered and does not set the flag, so it never
            ' forces the solid-based branch.
            If arrRule.Contains(StringTable.GetString(28246)) OrElse arrRule.Contains(StringTable.GetString(28266)) Then interElems.colInterQL = colQl
            If arrRule.Contains(StringTable.GetString(7602)) Then
                interElems.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If interElems.colInterJSJ IsNot Nothing AndAlso interElems.colInterJSJ.Count > 0 Then
                    isBDetectionHole = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(7480)) OrElse arrRule.Contains(StringTable.GetString(7504)) Then
                interElems.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If interElems.colInterTXJC IsNot Nothing AndAlso interElems.colInterTXJC.Count > 0 Then
                    isBDetectionHole = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(10946)) Then
                interElems.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If interElems.colInterSBJC IsNot Nothing AndAlso interElems.colInterSBJC.Count > 0 Then
                    isBDetectionHole = True
                End If
            End If
            ' Walls, beams, floors and the following groups are passed whole without setting the
            ' flag; the helpers decide which of them touch the column.
            If arrRule.Contains(StringTable.GetString(4660)) Then interElems.colInterTWall = colTwall
            If arrRule.Contains(StringTable.GetString(4702)) Then
                interElems.colInterGirder = colGirder
                ' The beam rule also hands over a second beam list kept on the class, so both
                ' kinds of beam are deducted together.
                interElems.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains(StringTable.GetString(4678)) Then interElems.colInterBoard = colFloor
            If arrRule.Contains(StringTable.GetString(4690)) Then interElems.colInterMCD = colMCD
            If arrRule.Contains(StringTable.GetString(11030)) Then interElems.colInterYZZ = colYZZ
            If arrRule.Contains(StringTable.GetString(11042)) Then interElems.colInterYZL = colYZL
            ' This rule and the next both feed colInterYZQ through CopyCollection, so the two
            ' categories share one target on interElems.
            If arrRule.Contains(StringTable.GetString(11054)) Then
                CopyCollection(colYZQ, interElems.colInterYZQ)
            End If
            If arrRule.Contains(StringTable.GetString(11066)) Then
                CopyCollection(colYZNEQ, interElems.colInterYZQ)
            End If
            If arrRule.Contains(StringTable.GetString(11082)) Then interElems.colInterYZB = colYZB
            ' These three groups are passed whole, not intersected with curEle. Yet any non-empty
            ' group sets the flag, even if none of its elements touches this column.
            If arrRule.Contains(StringTable.GetString(11094)) Then
                interElems.colInterYZYTB = colYZYTB
                If interElems.colInterYZYTB IsNot Nothing AndAlso interElems.colInterYZYTB.Count > 0 Then
                    isBDetectionHole = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(11110)) Then
                interElems.colInterYZKTB = colYZKTB
                If interElems.colInterYZKTB IsNot Nothing AndAlso interElems.colInterYZKTB.Count > 0 Then
                    isBDetectionHole = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(11126)) Then
                interElems.colInterYZLT = colYZLT
                If interElems.colInterYZLT IsNot Nothing AndAlso interElems.colInterYZLT.Count > 0 Then
                    isBDetectionHole = True
                End If
            End If
        End If

        ' The solid-based path measures every deduction as an intersection volume. It is used when
        ' flagged groups exist or the element is a generic model.
        If isBDetectionHole OrElse isGenericModel Then
            volProperty = GetPoleSubVol(cursolid, isBVerticalWall, interElems, colDetectHole, countItem)
            ' Every length is divided by 1000 (mm to m) and every volume by 1000 three times (mm³
            ' to m³). The "/" operator in VB always gives a Double, so the Long divisor does not
            ' truncate. The formula lists the same 23 deduction volumes that the result below
            ' subtracts.
            calcResult.formula = StringTable.GetString(13440) + CTDbl(radius / CLng(1000)) + StringTable.GetString(13454) + CTDbl(radius / CLng(1000)) + StringTable.GetString(28558) + CTDbl(height / CLng(1000)) + StringTable.GetString(27744) + CTDbl(volProperty.InterYZZVol / CLng(1000) / CLng(1000) / CLng(1000)) +
                StringTable.GetString(11186) + CTDbl(volProperty.InterYZLVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(11202) + CTDbl(volProperty.InterYZQVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(11218) + CTDbl(volProperty.InterYZNEQVol / CLng(1000) / CLng(1000) / CLng(1000)) +
                StringTable.GetString(11256) + CTDbl(volProperty.InterYZBVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(11272) + CTDbl(volProperty.InterYZYTBVol / CLng(1000) / CLng(1000) / CLng(1000)) +
                StringTable.GetString(11292) + CTDbl(volProperty.InterYZKTBVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(11312) + CTDbl(volProperty.InterYZLTVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(11330) + CTDbl(volProperty.InterXGVol / CLng(1000) / CLng(1000) / CLng(1000)) +
                StringTable.GetString(7728) + CTDbl(volProperty.InterZDVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(11344) + CTDbl(volProperty.InterZMVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(7754) + CTDbl(volProperty.InterJSJVol / CLng(1000) / CLng(1000) / CLng(1000)) +
                StringTable.GetString(7692) + CTDbl(volProperty.InterMTJVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(7710) + CTDbl(volProperty.InterDLJCVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(7770) + CTDbl(volProperty.InterJCLVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(7786) + CTDbl(volProperty.InterTXJCVol / CLng(1000) / CLng(1000) / CLng(1000)) +
                 StringTable.GetString(11238) + CTDbl(volProperty.InterSBJCVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(5534) + CTDbl(volProperty.InterTWallVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(7834) + CTDbl(volProperty.InterGirderVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(27762) + CTDbl(volProperty.InterRFQGirderVol / CLng(1000) / CLng(1000) / CLng(1000)) +
                  StringTable.GetString(7860) + CTDbl(volProperty.InterBoardVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(13524) + CTDbl(volProperty.InterMCDVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(13540) + CTDbl(volProperty.InterQLVol / CLng(1000) / CLng(1000) / CLng(1000))
            ' The gross volume uses 3.14 as pi. For example, radius 300 mm and height 3000 mm give
            ' 300·300·3.14·3000 = 847,800,000 mm³, which is 0.8478 m³. The summed deductions are
            ' scaled the same way before subtraction.
            calcResult.result = (radius * radius * 3.14 * height / CLng(1000) / CLng(1000) / CLng(1000)) - (volProperty.InterYZZVol + volProperty.InterYZLVol + volProperty.InterYZQVol + volProperty.InterYZNEQVol + volProperty.InterYZBVol + volProperty.InterYZYTBVol + volProperty.InterYZKTBVol + volProperty.InterYZLTVol +
                volProperty.InterXGVol + volProperty.InterZDVol + volProperty.InterZMVol + volProperty.InterTWallVol + volProperty.InterGirderVol + volProperty.InterBoardVol + volProperty.InterMCDVol + volProperty.InterQLVol +
                volProperty.InterJSJVol + volProperty.InterMTJVol + volProperty.InterDLJCVol + volProperty.InterJCLVol + volProperty.InterTXJCVol + volProperty.InterSBJCVol + volProperty.InterRFQGirderVol) / CLng(1000) / CLng(1000) / CLng(1000)
        Else
            ' Starts as Nothing; it is handed from GetGZZWallVolume to GetPoleBoardAverPly.
            Dim listYZZObjs As List(Of OverObjClass) = Nothing
            Dim dYZQFlangeArea As Double = 0, dYZLFlangeArea As Double = 0, wallLArea As Double = 0,
                    wallQArea As Double = 0, dI As Double = 0, dArea As Double = 0, dLength As Double = 0, hQLArea As Double = 0,
                    hMCDArea As Double = 0, dFloorArea As Double = 0, isAllEqual As Boolean = False, avFloorHight As Double = 0,
                    avFloorVol As Double = 0, dQLArea As Double = 0

            ' Runs before GetPoleBoardAverPly because that call also takes listYZZObjs and
            ' colDetectHole. The zero-initialised variables passed here are read afterwards as its
            ' outputs.
            GetGZZWallVolume(curEle, CurGraphy, interElems.colInterYZZ, interElems.colInterYZL, interElems.colInterYZQ, interElems.colInterTWall, False, PubModule.CGCondition,
                             listYZZObjs, dYZQFlangeArea, wallQArea, wallLArea, dI, colDetectHole, dLength, interElems.colInterYZB, dArea)
            ' The slab and beam collections are those kept above for their rules. The
            ' returned average floor thickness is taken off the column height instead of being
            ' subtracted as a solid.
            avFloorHight = GetPoleBoardAverPly(curEle, CurGraphy, interElems.colInterBoard, interElems.colInterGirder, interElems.listInterRFQGirder, listYZZObjs,
                                               False, PubModule.CGCondition, dFloorArea, dQLArea, avFloorVol, dYZLFlangeArea, isAllEqual, colDetectHole, interElems.colInterQL, hQLArea, interElems.colInterMCD, hMCDArea)
            ' The two formula texts contain the same numbers. Only the label placed before the
            ' average floor thickness differs, depending on whether GetPoleBoardAverPly reported
            ' all floors as equal.
            If isAllEqual = True Then
                calcResult.formula = StringTable.GetString(13572) + CTDbl(radius / CLng(1000)) + StringTable.GetString(13454) + CTDbl(radius / CLng(1000)) + StringTable.GetString(28594) + CTDbl(height / CLng(1000)) + StringTable.GetString(14972) + CTDbl(avFloorHight / CLng(1000)) +
                StringTable.GetString(23004) + CTDbl(dYZQFlangeArea / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(23026) + CTDbl(wallQArea / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(23046) + CTDbl(wallLArea / CLng(1000) / CLng(1000) / CLng(1000)) +
                StringTable.GetString(23066) + CTDbl(dArea / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(23090) + CTDbl(dLength / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(14182) + CTDbl(dI / CLng(1000) / CLng(1000) / CLng(1000)) +
                StringTable.GetString(27762) + CTDbl(avFloorVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(28318) + CTDbl(hQLArea / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(28336) + CTDbl(hMCDArea / CLng(1000) / CLng(1000) / CLng(1000))
            Else
                ' Several values named as areas are divided by 1000 three times, like the volumes,
                ' because the result subtracts them from a mm³ quantity.
                calcResult.formula = StringTable.GetString(13572) + CTDbl(radius / CLng(1000)) + StringTable.GetString(13454) + CTDbl(radius / CLng(1000)) + StringTable.GetString(28594) + CTDbl(height / CLng(1000)) + StringTable.GetString(5504) + CTDbl(avFloorHight / CLng(1000)) +
                StringTable.GetString(23004) + CTDbl(dYZQFlangeArea / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(23026) + CTDbl(wallQArea / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(23046) + CTDbl(wallLArea / CLng(1000) / CLng(1000) / CLng(1000)) +
                StringTable.GetString(23066) + CTDbl(dArea / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(23090) + CTDbl(dLength / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(14182) + CTDbl(dI / CLng(1000) / CLng(1000) / CLng(1000)) +
                StringTable.GetString(27762) + CTDbl(avFloorVol / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(28318) + CTDbl(hQLArea / CLng(1000) / CLng(1000) / CLng(1000)) + StringTable.GetString(28336) + CTDbl(hMCDArea / CLng(1000) / CLng(1000) / CLng(1000))
            End If

            ' The floor thickness shortens the height before the circle area is applied, and the
            ' remaining deductions are then subtracted in mm³. For example, radius 300 mm, height
            ' 3000 mm and avFloorHight 120 mm give 300·300·3.14·2880 = 813,888,000 mm³, which is
            ' 0.813888 m³ before deductions.
            calcResult.result = (radius * radius * 3.14 * (height - avFloorHight) - dYZQFlangeArea - wallQArea - dArea - dLength - wallLArea - dI - avFloorVol - hQLArea - hMCDArea) / CLng(1000) / CLng(1000) / CLng(1000)
        End If
        ' Runs after either branch, so the deduction check content always reflects whatever
        ' colDetectHole gathered for this column.
        GetDedectionsCheckContent(curEle, colDetectHole, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

#End Region


End Class
