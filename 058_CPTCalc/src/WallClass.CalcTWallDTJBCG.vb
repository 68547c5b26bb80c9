' Works out an area for the current wall's colDTJB elements and subtracts the intersecting
' elements that the active rules select, writing both the figure and its formula into calcResult.
' The rule checks first fill a TWallInterElem with the collections to deduct and set the girder,
' extra and door/window inputs. A rectangular wall with no filtered intersections is handed whole
' to CalcRectDTJB. Otherwise each colDTJB element's side face is cut at a height, intersected with
' the wall and reduced by the per-element module deductions from GetWQMSubArea1. Both paths fill
' dedCol, which GetDedectionsCheckContent reads last.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms
Imports System.Drawing
Imports CPTCalc.CalcDataBLL
Imports CPTCalc.WallClass
Imports CadLib
Imports CPTCalc.ModifyWallBLL
Imports DevExpress.LookAndFeel
Imports CPTCalc.ButtonInWallForm

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
#Region "变量"
#Region "扣减"
    '剪力墙新增构件

#End Region
#End Region

    ''' <summary>
    ''' calcResult is ByRef so the caller gets the result, and on the general path also the formula.
    ''' The method also reads class state such as curEle, isRectWall, colDTJB, CurGraphy and
    ''' zcDownHeight, which must be set before the call.
    ''' </summary>
    Private Sub CalcTWallDTJBCG(ByVal colFace As List(Of Face), ByVal colDtFace As List(Of Face), ByVal curSolid As Solid, ByVal wallSideObjs As Collection, ByVal arrRule As ArrayList, ByVal colTWall1 As Collection, ByVal colTWall2 As Collection, ByVal colGirder1 As Collection, ByVal colGirder2 As Collection, ByVal colFloor1 As Collection, ByVal colFloor2 As Collection, ByVal colYXParam As Collection, ByVal colLJYParam As Collection, ByVal dtjbDoorWindowArea As Double, ByVal DedMcmPRECISION As Double, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' Holds every collection chosen for deduction and is handed to CalcRectDTJB or
        ' GetWQMSubArea1, so a rule left unmatched simply leaves its member empty.
        Dim interElem As New TWallInterElem
        ' Set only by the checks that filter against curEle, and by the YZYTB, YZKTB, YZLT and LB
        ' checks when their collection is non-empty; once true it forces the per-element path even
        ' for a rectangular wall.
        Dim hasInter As Boolean = False
        Dim colKPoleInter As Collection = Nothing
        Dim colQPoleInter As Collection = Nothing
        Dim colKQPole As Collection = Nothing
        Dim colGPoleInter As Collection = Nothing
        Dim colTWallInter As Collection = Nothing
        Dim colGirderInter As Collection = Nothing
        ' The three girder rule checks assign the same girder collections and differ only in which
        ' of these flags they raise, so more than one flag can be true at once.
        Dim girderFlag1 As Boolean = False
        Dim girderFlag2 As Boolean = False
        Dim girderFlag3 As Boolean = False
        Dim extraFlag As Boolean = False
        Dim colFloorInter As Collection = Nothing
        Dim colMCInter As Collection = Nothing
        Dim colHoleInter As Collection = Nothing
        ' Stays 0 unless the door/window or the hole rule is present; both of those checks copy in
        ' the same dtjbDoorWindowArea.
        Dim doorWindowArea As Double = 0
        Dim yxParam As Collection = Nothing
        Dim ljyParam As Collection = Nothing
        ' Receives the deduction records built by the chosen calculation path and is read by
        ' GetDedectionsCheckContent at the end.
        Dim dedCol As New Collection
        ' With no rules, every deduction input keeps its empty or Nothing value and hasInter stays
        ' false, so the path then depends only on isRectWall.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("") Then
                ' Unlike the checks that hand over a whole collection, this one filters colZM
                ' against curEle first; only a non-empty filtered result sets hasInter.
                interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If interElem.colInterZD IsNot Nothing AndAlso interElem.colInterZD.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If interElem.colInterMTJ IsNot Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains("") OrElse arrRule.Contains("") Then
                interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If interElem.colInterDLJC IsNot Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If interElem.colInterJSJ IsNot Nothing AndAlso interElem.colInterJSJ.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If interElem.colInterJCL IsNot Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains("") OrElse arrRule.Contains("") Then
                interElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If interElem.colInterTXJC IsNot Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If interElem.colInterSBJC IsNot Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            ' The K pole rule also supplies the RFQ pole list, which no other pole rule sets.
            If arrRule.Contains("") Then
                colKPoleInter = colKPole
                interElem.listInterRFQPole = colRFQPole
            End If
            If arrRule.Contains("") Then
                colQPoleInter = colQPole
            End If
            If arrRule.Contains("") Then
                colGPoleInter = colGPole
            End If
            ' A pole source whose rule is absent stays Nothing; the three sources are merged in
            ' two steps, through colKQPole, into interElem.colInterPole.
            AddTwoCollection(colKPoleInter, colQPoleInter, colKQPole)
            AddTwoCollection(colKQPole, colGPoleInter, interElem.colInterPole)
            If arrRule.Contains("") Then
                interElem.colInterHJD = colHJD
            End If
            ' colTwall goes to the rectangular path as colTWallInter, while colTWall1 and
            ' colTWall2 travel inside interElem.
            If arrRule.Contains("") Then
                colTWallInter = colTwall
                interElem.colInterTWall1 = colTWall1
                interElem.colInterTWall2 = colTWall2
            End If
            ' Whichever girder rule matches, colGirder1 becomes the girder collection for the
            ' rectangular path; colGirder2 is not used here.
            If arrRule.Contains("") Then
                interElem.colInterGirder = colGirder
                interElem.listInterRFQGirder = colRFQGirder
                colGirderInter = colGirder1
                girderFlag1 = True
            End If
            If arrRule.Contains("") OrElse arrRule.Contains("") Then
                interElem.colInterGirder = colGirder
                interElem.listInterRFQGirder = colRFQGirder
                colGirderInter = colGirder1
                girderFlag2 = True
            End If
            If arrRule.Contains("") Then
                interElem.colInterGirder = colGirder
                interElem.listInterRFQGirder = colRFQGirder
                colGirderInter = colGirder1
                girderFlag3 = True
            End If
            ' colFloor feeds interElem, and colFloor1 is passed separately to the rectangular
            ' path.
            If arrRule.Contains("") Then
                interElem.colInterBoard = colFloor
                colFloorInter = colFloor1
            End If
            If arrRule.Contains("") OrElse arrRule.Contains("") Then
                colMCInter = colMC
                doorWindowArea = dtjbDoorWindowArea
            End If
            If arrRule.Contains("") OrElse arrRule.Contains("") Then
                colHoleInter = colHole
                doorWindowArea = dtjbDoorWindowArea
            End If
            If arrRule.Contains("") Then
                extraFlag = True
            End If
            ' Door/window and hole elements are merged into the single colInterMCD collection, so
            ' both are deducted under one module.
            AddTwoCollection(colMCInter, colHoleInter, interElem.colInterMCD)
            If arrRule.Contains("") Then
                interElem.colInterYX = colYX
                yxParam = colYXParam
            End If
            If arrRule.Contains("") Then
                interElem.colInterLJY = colLJY
                ljyParam = colLJYParam
            End If
            If arrRule.Contains("") Then
                interElem.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains("") Then
                ' Stairs are filtered against curEle like the earlier geometric checks, whereas
                ' stairs landings are handed over unfiltered.
                interElem.colInterStairs = FilterIntersectElement(curEle, colStairs, True)
                If interElem.colInterStairs IsNot Nothing AndAlso interElem.colInterStairs.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZL = colYZL
            End If
            ' Both this check and the next copy into colInterYZQ, so YZNEQ elements end up in the
            ' same collection as YZQ elements.
            If arrRule.Contains("") Then
                CopyCollection(colYZQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains("") Then
                CopyCollection(colYZNEQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZB = colYZB
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZYTB = colYZYTB
                If interElem.colInterYZYTB IsNot Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZKTB = colYZKTB
                If interElem.colInterYZKTB IsNot Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterYZLT = colYZLT
                If interElem.colInterYZLT IsNot Nothing AndAlso interElem.colInterYZLT.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains("") Then
                interElem.colInterLB = colLB
                If interElem.colInterLB IsNot Nothing AndAlso interElem.colInterLB.Count > 0 Then
                    hasInter = True
                End If
            End If
        End If
        ' The ElseIf below is the exact complement of this test, so exactly one branch always
        ' runs.
        If isRectWall AndAlso Not hasInter Then
            ' The rectangular path gets all collected inputs at once, including the door/window
            ' area and wallSideObjs.
            calcResult.result = CalcRectDTJB(colDTJB, girderFlag1, girderFlag2, girderFlag3, extraFlag, True, interElem, colTWallInter, colGirderInter, colFloorInter, yxParam, ljyParam, doorWindowArea, curEle, ply, wallSideObjs, calcResult.formula, dedCol)
        ElseIf Not isRectWall OrElse hasInter Then
            Dim relationWalls As List(Of Wall) = Nothing
            Dim colCur As New Collection
            ' dedCol is replaced with a fresh collection so this path's deductions start empty.
            dedCol = New Collection
            Dim totalArea As Double = 0
            Dim moduleInfo As New TWallModuleInfo
            ' colCur holds only the current wall and serves as the wall list for both the relation
            ' search and the intersection.
            colCur.Add(curEle)
            ' With an empty colDTJB the loop never runs, so totalArea stays 0.
            For Each dtjbEle As Element In colDTJB
                Dim interSolids As New List(Of CptLib.SolidInfo)
                Dim interSolid As Solid = Nothing
                ' Finds the walls that relate to this element, using DedMcmPRECISION as the
                ' tolerance passed on.
                relationWalls = GetRelationWall1(PubModule.m_doc, colCur, dtjbEle, CurGraphy, DedMcmPRECISION)
                Dim sideFace As Face = Nothing
                Dim sideSolid As Solid = Nothing
                sideFace = GetSideFace1(dtjbEle, relationWalls, sideSolid)
                ' The height is in millimetres and is divided by 304.8 to get Revit's internal
                ' feet; for example 3000 mm gives 3000 / 304.8 ≈ 9.84 ft. The plane's normal
                ' points up.
                Dim cutPlane As Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + PubModule.CGCondition) / 304.8))
                ' CutWithHalfSpace keeps only the part of the solid on the plane's positive side,
                ' so only the side solid above the cut height is measured.
                sideSolid = BooleanOperationsUtils.CutWithHalfSpace(sideSolid, cutPlane)
                Dim faces As New List(Of Face)
                ' interSolids is new on each pass, so it holds only this element's solid.
                GetInterAndDiffSolid(sideSolid, colCur, interSolids, Nothing, Nothing, False)
                ' sideFace is replaced by each face found, so the next solid and GetWQMSubArea1
                ' work from the last face. interSolid keeps the last solid, or Nothing when no
                ' intersection was found.
                For Each info As CptLib.SolidInfo In interSolids
                    interSolid = info.solid
                    ' The For Each evaluates GetNeedDedctionFace1 once before looping, so
                    ' reassigning sideFace inside the loop does not change the faces being
                    ' iterated.
                    For Each needFace As Face In GetNeedDedctionFace1(sideFace, interSolid)
                        sideFace = needFace
                        faces.Add(needFace)
                    Next
                Next
                ' Converts square feet to square metres. For example, 10 sq ft × 0.3048 × 0.3048 =
                ' 0.929 m². The value is added on each pass, so after the loop it holds the
                ' area for all colDTJB elements.
                totalArea += faces.Sum(Function(fc) fc.Area) * 0.3048 * 0.3048
                ' Also added on each pass, so the formula and result below use the deductions
                ' of all elements.
                AddTWallModuleInfo(moduleInfo, GetWQMSubArea1(dtjbEle, interSolid, sideFace, CurGraphy, extraFlag, girderFlag2, interElem, dedCol, countItem, 0, 0))
            Next
            ' The formula lists totalArea and then the 27 module values in the same order as the
            ' subtraction below, so the shown formula matches the computed result term by term.
            calcResult.formula = "" & CTDbl(totalArea) & "" & CTDbl(moduleInfo.interPoleModule) & "" & CTDbl(moduleInfo.interBoardModule) &
                "" & CTDbl(moduleInfo.interMCDModule) & "" & CTDbl(moduleInfo.interGirderModule) & "" & CTDbl(moduleInfo.interYZZModule) &
                "" & CTDbl(moduleInfo.interYZLModule) & "" & CTDbl(moduleInfo.interYZQModule) & "" & CTDbl(moduleInfo.interYZNEQModule) &
                "" & CTDbl(moduleInfo.interYZBModule) & "" & CTDbl(moduleInfo.interHJDModule) & "" & CTDbl(moduleInfo.interLBModule) &
                "" & CTDbl(moduleInfo.interTWallModule) & "" & CTDbl(moduleInfo.interDLJCModule) & "" & CTDbl(moduleInfo.interMTJModule) &
                "" & CTDbl(moduleInfo.interSBJCModule) & "" & CTDbl(moduleInfo.interTXJCModule) & "" & CTDbl(moduleInfo.interZDModule) &
                "" & CTDbl(moduleInfo.interStairsModule) & "" & CTDbl(moduleInfo.interStairsLandingModule) & "" & CTDbl(moduleInfo.interLJYModule) &
                "" & CTDbl(moduleInfo.interYXModule) & "" & CTDbl(moduleInfo.interJCLModule) & "" & CTDbl(moduleInfo.interJSJModule) &
                "" & CTDbl(moduleInfo.interZMModule) & "" & CTDbl(moduleInfo.interYZKTBModule) & "" & CTDbl(moduleInfo.interYZYTBModule) &
                "" & CTDbl(moduleInfo.interYZLTModule)
            ' The modules are subtracted directly from totalArea; for example 12.5 m² of faces,
            ' 1.2 for poles and 2.0 for doors/windows, with all other modules 0, gives 12.5 − 1.2
            ' − 2.0 = 9.3.
            calcResult.result = totalArea - moduleInfo.interPoleModule - moduleInfo.interBoardModule - moduleInfo.interMCDModule - moduleInfo.interGirderModule -
                moduleInfo.interYZZModule - moduleInfo.interYZLModule - moduleInfo.interYZQModule - moduleInfo.interYZNEQModule - moduleInfo.interYZBModule -
                moduleInfo.interHJDModule - moduleInfo.interLBModule - moduleInfo.interTWallModule - moduleInfo.interDLJCModule - moduleInfo.interMTJModule -
                moduleInfo.interSBJCModule - moduleInfo.interTXJCModule - moduleInfo.interZDModule - moduleInfo.interStairsModule - moduleInfo.interStairsLandingModule -
                moduleInfo.interLJYModule - moduleInfo.interYXModule - moduleInfo.interJCLModule - moduleInfo.interJSJModule - moduleInfo.interZMModule -
                moduleInfo.interYZKTBModule - moduleInfo.interYZYTBModule - moduleInfo.interYZLTModule
        End If
        ' Runs after either path and uses the dedCol that path filled, so the check content always
        ' reflects the deductions actually applied.
        GetDedectionsCheckContent(colFace, dedCol, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
