' Sorts a solid's faces into groups and computes a net area by subtracting deductions for
' neighbouring elements. GetTWallMBFaces1 and GetTWallMBFaces2 drop planar faces that point near
' +Z or straight down, and the first one also moves faces that contain a given curve into a
' separate list. CalcTWallDTJB reads the rule list to decide which element collections count as
' deductions. It then hands the work to CalcRectDTJB, or, for each element in colDTJB, gathers
' faces, sums their area in square metres and accumulates per-category deductions through
' AddTWallModuleInfo. It writes a formula text and the numeric result into calcRes, then finishes
' with GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports BaseGraphy
Imports CptLib
Imports CPTCalc.TJEntity

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Both output lists are replaced before anything else, so a Nothing solid yields two empty
    ''' lists. Non-planar faces go to mouldFace. Planar faces tilted less than 30 degrees from +Z,
    ''' or facing exactly down, are dropped. A remaining planar face goes to dtFace when both
    ''' endpoints of at least one curve in listCurve lie within 0.0001 of it, and to mouldFace
    ''' otherwise.
    ''' </summary>
    Private Sub GetTWallMBFaces1(elem As Element, ByVal s As Solid, listCurve As List(Of Curve), ByRef mouldFace As List(Of Face), ByRef dtFace As List(Of Face))
        mouldFace = New List(Of Face)
        dtFace = New List(Of Face)
        If s IsNot Nothing Then
            ' Each curve becomes a LineInfo once, up front, so every face reuses the same
            ' endpoints. The Collection is untyped, so the later For Each relies on every item
            ' being a LineInfo.
            Dim tempCol As New Collection
            For Each c As Curve In listCurve
                Dim li = New BaseGraphy.LineInfo
                Dim ip As XYZ = c.GetEndPoint(0)
                Dim ep As XYZ = c.GetEndPoint(1)
                li.spt = ip
                li.ept = ep
                ' The origin is the curve's midpoint, and the direction runs from the end point
                ' back to the start point.
                li.orgin = (ip + ep) / 2
                li.direction = ip - ep
                tempCol.Add(li)
            Next

            For Each f As Face In s.Faces
                If TypeOf f Is PlanarFace Then
                    Dim pf = CType(f, PlanarFace)
                    ' A planar face has the same normal everywhere, so sampling it at (0.5, 0.5)
                    ' simply reads that normal.
                    Dim normal As XYZ = CType(f, PlanarFace).ComputeNormal(New UV(0.5, 0.5))
                    ' AngleTo gives radians, and the value is compared after ToDeg. Example: a
                    ' vertical side face has its normal at 90 degrees and is kept, while a
                    ' roof-like face whose normal is 20 degrees from +Z is skipped.
                    If normal.AngleTo(XYZ.BasisZ).ToDeg() < 30 Then
                        Continue For
                    End If
                    ' This catches only normals pointing straight down, where Z is within
                    ' PRECISION of -1. A sloped underside, for example 150 degrees from +Z, passes
                    ' both tests and goes on to be classified.
                    If Math.Abs(normal.Z + 1) < PRECISION Then
                        Continue For
                    End If
                    Dim isDtFace As Boolean = False
                    For Each localPF As BaseGraphy.LineInfo In tempCol
                        Dim varOrgin As XYZ = localPF.orgin
                        Dim pfOrgin As XYZ = pf.Origin
                        Dim edgeCenter As XYZ = varOrgin + XYZ.BasisZ * pfOrgin.Z
                        Dim dis As Double = CalcGeometry3D.CalcPointToFaceDistance(pf, edgeCenter)
                        ' The face qualifies only when a whole curve lies on it, meaning both
                        ' endpoints are within 0.0001 of the plane. The first such curve ends the
                        ' search.
                        If CalcGeometry3D.GetPointToPlanarFace(localPF.spt, CType(f, PlanarFace)) < 0.0001 AndAlso CalcGeometry3D.GetPointToPlanarFace(localPF.ept, CType(f, PlanarFace)) < 0.0001 Then
                            isDtFace = True
                            Exit For
                        End If
                    Next
                    If Not isDtFace Then
                        mouldFace.Add(f)
                    Else
                        dtFace.Add(f)
                    End If
                Else
                    ' Non-planar faces skip the angle tests and the curve test, so curved faces
                    ' always count as mould faces here.
                    mouldFace.Add(f)
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Applies the same filtering as GetTWallMBFaces1 but with a 45-degree cutoff and no curve
    ''' test. Every kept face lands in mouldFace, and dtFace is always returned empty.
    ''' </summary>
    Private Sub GetTWallMBFaces2(elem As Element, ByVal s As Solid, ByRef mouldFace As List(Of Face), ByRef dtFace As List(Of Face))
        mouldFace = New List(Of Face)
        dtFace = New List(Of Face)
        If s IsNot Nothing Then

            For Each f As Face In s.Faces
                If TypeOf f Is PlanarFace Then
                    Dim pf = CType(f, PlanarFace)
                    Dim normal As XYZ = CType(f, PlanarFace).ComputeNormal(New UV(0.5, 0.5))
                    ' Example: a face whose normal is 40 degrees from +Z is dropped here, though
                    ' GetTWallMBFaces1 would keep it.
                    If normal.AngleTo(XYZ.BasisZ).ToDeg() < 45 Then
                        Continue For
                    End If
                    If Math.Abs(normal.Z + 1) < PRECISION Then
                        Continue For
                    End If
                    mouldFace.Add(f)
                Else
                    mouldFace.Add(f)
                End If

            Next
        End If
    End Sub


    ''' <summary>
    ''' Adds each listed field of part into total, one field at a time. A field of TWallModuleInfo
    ''' that is not listed here is not accumulated. The same field list appears in the formula text
    ''' and in the subtraction in CalcTWallDTJB, so all three places must stay in step.
    ''' </summary>
    Private Sub AddTWallModuleInfo(ByRef total As TWallModuleInfo, part As TWallModuleInfo)
        total.interPoleModule += part.interPoleModule
        total.interBoardModule += part.interBoardModule
        total.interMCDModule += part.interMCDModule
        total.interGirderModule += part.interGirderModule
        total.interYZZModule += part.interYZZModule
        total.interYZLModule += part.interYZLModule
        total.interYZQModule += part.interYZQModule
        total.interYZNEQModule += part.interYZNEQModule
        total.interYZBModule += part.interYZBModule
        total.interHJDModule += part.interHJDModule
        total.interLBModule += part.interLBModule
        total.interTWallModule += part.interTWallModule
        total.interDLJCModule += part.interDLJCModule
        total.interMTJModule += part.interMTJModule
        total.interSBJCModule += part.interSBJCModule
        total.interTXJCModule += part.interTXJCModule
        total.interZDModule += part.interZDModule
        total.interStairsModule += part.interStairsModule
        total.interStairsLandingModule += part.interStairsLandingModule
        total.interLJYModule += part.interLJYModule
        total.interYXModule += part.interYXModule
        total.interJCLModule += part.interJCLModule
        total.interJSJModule += part.interJSJModule
        total.interZMModule += part.interZMModule
        total.interYZKTBModule += part.interYZKTBModule
        total.interYZYTBModule += part.interYZYTBModule
        total.interYZLTModule += part.interYZLTModule
    End Sub

    ''' <summary>
    ''' Builds interObjs and a set of flags from the rule keys in arrRule. A rectangular wall with
    ''' no filtered intersections is computed by CalcRectDTJB. Any other case loops over colDTJB,
    ''' summing face area and per-category deductions. Both paths store their result in calcRes, and
    ''' GetDedectionsCheckContent always runs last.
    ''' </summary>
    Private Sub CalcTWallDTJB(colFace As List(Of Face), colDtFace As List(Of Face), curSolid As Solid, wallSideObjs As Collection, arrRule As ArrayList, colTWall1 As Collection, colTWall2 As Collection, colGirder1 As Collection, colGirder2 As Collection, colFloor1 As Collection, colFloor2 As Collection, colYXParam As Collection, colLJYParam As Collection, dtjbDoorWindowArea As Double, DedMcmPRECISION As Double, ByRef calcRes As CalcResult, countItem As String)
        Dim interObjs As New TWallInterElem

        ' Becomes True when any collection that is checked for elements turns out non-empty. It
        ' forces the per-element path below even for a rectangular wall.
        Dim hasColChaitu As Boolean = False
        Dim keKou As Collection = Nothing
        Dim qiuGuo As Collection = Nothing
        Dim zuiGuoQiuFa As Collection = Nothing
        Dim gPole As Collection = Nothing
        Dim twall As Collection = Nothing
        Dim gir As Collection = Nothing

        Dim hasGirder As Boolean = False
        Dim hasGirderSide As Boolean = False
        Dim hasGirderOther As Boolean = False
        Dim hasHole As Boolean = False

        Dim colFloorparam As Collection = Nothing
        Dim colMtjjw As Collection = Nothing
        Dim colHoleMcd As Collection = Nothing
        Dim TWallInterDoorWindowArea As Double = 0.0

        Dim hasYX As Collection = Nothing
        Dim hasLJY As Collection = Nothing
        Dim newListWall As List(Of Wall)

        Dim listInserPieceModule As New Collection

        ' When arrRule is Nothing or empty, none of these blocks run. interObjs keeps its
        ' defaults, every flag stays False, and a rectangular wall goes straight to CalcRectDTJB.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ft中(10960)) Then
                ' The result of FilterIntersectElement is checked for Nothing before Count is
                ' read, and only a non-empty result sets hasColChaitu.
                interObjs.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If interObjs.colInterZM IsNot Nothing AndAlso interObjs.colInterZM.Count > 0 Then
                    hasColChaitu = True
                End If
            End If
            If arrRule.Contains(ft中(7636)) Then
                interObjs.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If interObjs.colInterZD IsNot Nothing AndAlso interObjs.colInterZD.Count > 0 Then
                    hasColChaitu = True
                End If
            End If
            If arrRule.Contains(ft中(7518)) Then
                interObjs.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If interObjs.colInterMTJ IsNot Nothing AndAlso interObjs.colInterMTJ.Count > 0 Then
                    hasColChaitu = True
                End If
            End If
            ' Either of two rule keys enables the same collection.
            If arrRule.Contains(ft中(7532)) OrElse arrRule.Contains(ft中(7556)) Then
                interObjs.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If interObjs.colInterDLJC IsNot Nothing AndAlso interObjs.colInterDLJC.Count > 0 Then
                    hasColChaitu = True
                End If
            End If

            If arrRule.Contains(ft中(7602)) Then
                interObjs.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If interObjs.colInterJSJ IsNot Nothing AndAlso interObjs.colInterJSJ.Count > 0 Then
                    hasColChaitu = True
                End If
            End If
            If arrRule.Contains(ft中(7614)) Then
                interObjs.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If interObjs.colInterJCL IsNot Nothing AndAlso interObjs.colInterJCL.Count > 0 Then
                    hasColChaitu = True
                End If
            End If
            If arrRule.Contains(ft中(7480)) OrElse arrRule.Contains(ft中(7504)) Then
                interObjs.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If interObjs.colInterTXJC IsNot Nothing AndAlso interObjs.colInterTXJC.Count > 0 Then
                    hasColChaitu = True
                End If
            End If
            If arrRule.Contains(ft中(10946)) Then
                interObjs.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If interObjs.colInterSBJC IsNot Nothing AndAlso interObjs.colInterSBJC.Count > 0 Then
                    hasColChaitu = True
                End If
            End If

            ' Each pole collection is chosen by its own rule key, and any of them may stay Nothing
            ' when its key is absent.
            If arrRule.Contains(ft中(7570)) Then
                keKou = colKPole
                interObjs.listInterRFQPole = colRFQPole
            End If
            If arrRule.Contains(ft中(7582)) Then
                qiuGuo = colQPole
            End If
            If arrRule.Contains(ft中(14850)) Then
                gPole = colGPole
            End If
            ' The second call reads zuiGuoQiuFa, which the first call produces, so these two calls
            ' must stay in this order. The merged result ends up in interObjs.colInterPole.
            AddTwoCollection(keKou, qiuGuo, zuiGuoQiuFa)
            AddTwoCollection(zuiGuoQiuFa, gPole, interObjs.colInterPole)

            If arrRule.Contains(ft中(8316)) Then
                interObjs.colInterHJD = colHJD
            End If

            If arrRule.Contains(ft中(4660)) Then
                twall = colTwall
                interObjs.colInterTWall1 = colTWall1
                interObjs.colInterTWall2 = colTWall2
            End If
            ' The three girder rules set the same collections and the same gir. They differ only
            ' in which of hasGirder, hasGirderSide or hasGirderOther they set, and several of
            ' these flags can be True together.
            If arrRule.Contains(ft中(33142)) Then
                interObjs.colInterGirder = colGirder
                interObjs.listInterRFQGirder = colRFQGirder
                gir = colGirder1
                hasGirder = True
            End If
            If arrRule.Contains(ft中(4702)) OrElse arrRule.Contains(ft中(33160)) Then
                interObjs.colInterGirder = colGirder
                interObjs.listInterRFQGirder = colRFQGirder
                gir = colGirder1
                hasGirderSide = True
            End If
            If arrRule.Contains(ft中(33458)) Then
                interObjs.colInterGirder = colGirder
                interObjs.listInterRFQGirder = colRFQGirder
                gir = colGirder1
                hasGirderOther = True
            End If
            If arrRule.Contains(ft中(4678)) Then
                interObjs.colInterBoard = colFloor
                colFloorparam = colFloor1
            End If
            ' One rule key is tested both here and in the next condition, so that key alone
            ' enables both colMtjjw and colHoleMcd. Each block sets the door/window area to the
            ' same dtjbDoorWindowArea.
            If arrRule.Contains(ft中(33188)) OrElse arrRule.Contains(ft中(4690)) Then
                colMtjjw = colMC
                TWallInterDoorWindowArea = dtjbDoorWindowArea
            End If
            If arrRule.Contains(ft中(15304)) OrElse arrRule.Contains(ft中(4690)) Then
                colHoleMcd = colHole
                TWallInterDoorWindowArea = dtjbDoorWindowArea
            End If
            If arrRule.Contains(ft中(14926)) Then
                hasHole = True
            End If
            ' Merges the two selections into colInterMCD; either one may still be Nothing.
            AddTwoCollection(colMtjjw, colHoleMcd, interObjs.colInterMCD)

            If arrRule.Contains(ft中(12992)) Then
                interObjs.colInterYX = colYX
                hasYX = colYXParam
            End If
            If arrRule.Contains(ft中(11426)) Then
                interObjs.colInterLJY = colLJY
                hasLJY = colLJYParam
            End If
            If arrRule.Contains(ft中(12894)) Then
                interObjs.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains(ft中(12908)) Then
                interObjs.colInterStairs = FilterIntersectElement(curEle, colStairs, True)
                If interObjs.colInterStairs IsNot Nothing AndAlso interObjs.colInterStairs.Count > 0 Then
                    hasColChaitu = True
                End If
            End If
            If arrRule.Contains(ft中(11030)) Then
                interObjs.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(ft中(11042)) Then
                interObjs.colInterYZL = colYZL
            End If
            If arrRule.Contains(ft中(11054)) Then
                CopyCollection(colYZQ, interObjs.colInterYZQ)
            End If
            If arrRule.Contains(ft中(11066)) Then
                CopyCollection(colYZNEQ, interObjs.colInterYZQ)
            End If
            If arrRule.Contains(ft中(11082)) Then
                interObjs.colInterYZB = colYZB
            End If

            ' These collections are assigned directly, without FilterIntersectElement, but they
            ' still set hasColChaitu when they contain elements.
            If arrRule.Contains(ft中(11094)) Then
                interObjs.colInterYZYTB = colYZYTB
                If interObjs.colInterYZYTB IsNot Nothing AndAlso interObjs.colInterYZYTB.Count > 0 Then
                    hasColChaitu = True
                End If
            End If

            If arrRule.Contains(ft中(11110)) Then
                interObjs.colInterYZKTB = colYZKTB
                If interObjs.colInterYZKTB IsNot Nothing AndAlso interObjs.colInterYZKTB.Count > 0 Then
                    hasColChaitu = True
                End If
            End If

            If arrRule.Contains(ft中(11126)) Then
                interObjs.colInterYZLT = colYZLT
                If interObjs.colInterYZLT IsNot Nothing AndAlso interObjs.colInterYZLT.Count > 0 Then
                    hasColChaitu = True
                End If
            End If
            If arrRule.Contains(ft中(15848)) Then
                interObjs.colInterLB = colLB
                If interObjs.colInterLB IsNot Nothing AndAlso interObjs.colInterLB.Count > 0 Then
                    hasColChaitu = True
                End If
            End If

        End If

        ' The ElseIf is the exact complement of this test, so exactly one branch runs.
        ' CalcRectDTJB receives the flags, the rule-selected collections, calcRes.formula and
        ' listInserPieceModule.
        If isRectWall AndAlso Not hasColChaitu Then
            calcRes.result = CalcRectDTJB(colDTJB, hasGirder, hasGirderSide, hasGirderOther, hasHole, False, interObjs, twall, gir, colFloorparam, hasYX, hasLJY, TWallInterDoorWindowArea,
                                             curEle, ply, wallSideObjs, calcRes.formula, listInserPieceModule)
        ElseIf Not isRectWall OrElse hasColChaitu Then
            newListWall = Nothing
            Dim tempCol As New Collection
            listInserPieceModule = New Collection
            Dim TWallDtjbArea As Double = 0.0
            Dim insertPieceModuleInfo As New TWallModuleInfo

            ' tempCol holds only curEle and serves as the context for GetRelationWall1 and
            ' GetInterAndDiffSolid.
            tempCol.Add(curEle)
            ' TWallDtjbArea and insertPieceModuleInfo are summed over every element in colDTJB,
            ' so the formula and result cover all of them.
            For Each colEle As Element In colDTJB
                Dim listSolidInfoDtjb As New List(Of SolidInfo)
                Dim dtjbSolid As Solid = Nothing
                newListWall = GetRelationWall1(m_doc, tempCol, colEle, CurGraphy, DedMcmPRECISION)
                Dim wallInerFace As Face = Nothing
                Dim shiShuoJianSolid As Solid = Nothing
                ' The side face comes back from GetSideFace1, and shiShuoJianSolid is filled by
                ' the same call. GetInterAndDiffSolid consumes that solid next, so this call must
                ' come first.
                wallInerFace = GetSideFace1(colEle, newListWall, shiShuoJianSolid)

                Dim newColFace As New List(Of Face)
                Dim listDiffSolid As List(Of SolidInfo) = Nothing
                Dim colInterElem As Collection = Nothing
                Dim isInter As Boolean = False
                GetInterAndDiffSolid(shiShuoJianSolid, tempCol, listSolidInfoDtjb, listDiffSolid, colInterElem, isInter)

                ' Faces for each solid are gathered using the current wallInerFace, which is
                ' replaced by each face found. Later calls therefore receive the most recent face,
                ' and the last face carries on to GetWQMSubArea1. dtjbSolid likewise ends as the
                ' last solid, or stays Nothing when listSolidInfoDtjb is empty.
                For Each info As SolidInfo In listSolidInfoDtjb
                    dtjbSolid = info.solid
                    For Each f As Face In GetNeedDedctionFace1(wallInerFace, dtjbSolid)
                        wallInerFace = f
                        newColFace.Add(f)
                    Next

                Next

                ' Face areas are in square feet, and multiplying by 0.3048 twice converts them to
                ' square metres. Example: 10 square feet becomes 0.929 square metres.
                TWallDtjbArea += newColFace.Sum(Function(cl) cl.Area) * 0.3048 * 0.3048
                ' Deductions for this element are computed from the last face and solid above,
                ' then folded into the running total. listInserPieceModule is shared across all
                ' elements.
                Dim partModuleInfo As TWallModuleInfo = GetWQMSubArea1(colEle, dtjbSolid, wallInerFace, CurGraphy, hasHole, hasGirderSide, interObjs, listInserPieceModule, countItem, 0.0, 0.0)
                AddTWallModuleInfo(insertPieceModuleInfo, partModuleInfo)
            Next


            ' The ft中 labels are interleaved with the values in the same order as the subtraction
            ' below, so the text shows each term of the result.
            calcRes.formula = ft中(4952) & CTDbl(TWallDtjbArea) & ft中(4854) & CTDbl(insertPieceModuleInfo.interPoleModule) & ft中(4964) & CTDbl(insertPieceModuleInfo.interBoardModule) & ft中(4980) & CTDbl(insertPieceModuleInfo.interMCDModule) & ft中(5000) &
                                   CTDbl(insertPieceModuleInfo.interGirderModule) & ft中(23148) & CTDbl(insertPieceModuleInfo.interYZZModule) & ft中(23168) & CTDbl(insertPieceModuleInfo.interYZLModule) & ft中(23188) & CTDbl(insertPieceModuleInfo.interYZQModule) & ft中(23208) &
                                   CTDbl(insertPieceModuleInfo.interYZNEQModule) & ft中(23232) & CTDbl(insertPieceModuleInfo.interYZBModule) & ft中(33698) & CTDbl(insertPieceModuleInfo.interHJDModule) & ft中(28438) & CTDbl(insertPieceModuleInfo.interLBModule) & ft中(26010) & CTDbl(insertPieceModuleInfo.interTWallModule) &
                                   ft中(29174) & CTDbl(insertPieceModuleInfo.interDLJCModule) & ft中(29196) & CTDbl(insertPieceModuleInfo.interMTJModule) & ft中(29218) & CTDbl(insertPieceModuleInfo.interSBJCModule) & ft中(29240) & CTDbl(insertPieceModuleInfo.interTXJCModule) & ft中(29136) &
                                   CTDbl(insertPieceModuleInfo.interZDModule) & ft中(5054) & CTDbl(insertPieceModuleInfo.interStairsModule) & ft中(13756) & CTDbl(insertPieceModuleInfo.interStairsLandingModule) & ft中(34480) & CTDbl(insertPieceModuleInfo.interLJYModule) & ft中(5130) &
                                   CTDbl(insertPieceModuleInfo.interYXModule) & ft中(13736) & CTDbl(insertPieceModuleInfo.interJCLModule) & ft中(29154) & CTDbl(insertPieceModuleInfo.interJSJModule) & ft中(29262) & CTDbl(insertPieceModuleInfo.interZMModule) & ft中(36934) & CTDbl(insertPieceModuleInfo.interYZKTBModule) &
                                   ft中(36958) & CTDbl(insertPieceModuleInfo.interYZYTBModule) & ft中(36982) & CTDbl(insertPieceModuleInfo.interYZLTModule)
            ' Subtracts every accumulated deduction from the converted area, with no clamp at
            ' zero. Example: an area of 12.5 with a pole deduction of 0.4, a board deduction of
            ' 1.1 and all others zero gives 11.0.
            calcRes.result = TWallDtjbArea - insertPieceModuleInfo.interPoleModule - insertPieceModuleInfo.interBoardModule - insertPieceModuleInfo.interMCDModule - insertPieceModuleInfo.interGirderModule - insertPieceModuleInfo.interYZZModule - insertPieceModuleInfo.interYZLModule - insertPieceModuleInfo.interYZQModule - insertPieceModuleInfo.interYZNEQModule - insertPieceModuleInfo.interYZBModule - insertPieceModuleInfo.interHJDModule - insertPieceModuleInfo.interLBModule - insertPieceModuleInfo.interTWallModule - insertPieceModuleInfo.interDLJCModule - insertPieceModuleInfo.interMTJModule - insertPieceModuleInfo.interSBJCModule - insertPieceModuleInfo.interTXJCModule - insertPieceModuleInfo.interZDModule - insertPieceModuleInfo.interStairsModule - insertPieceModuleInfo.interStairsLandingModule - insertPieceModuleInfo.interLJYModule - insertPieceModuleInfo.interYXModule - insertPieceModuleInfo.interJCLModule - insertPieceModuleInfo.interJSJModule - insertPieceModuleInfo.interZMModule - insertPieceModuleInfo.interYZKTBModule - insertPieceModuleInfo.interYZYTBModule - insertPieceModuleInfo.interYZLTModule

        End If


        ' Runs after either branch, using listInserPieceModule as it was passed to CalcRectDTJB or
        ' to GetWQMSubArea1.
        GetDedectionsCheckContent(colFace, listInserPieceModule, ElevationLib.MemoryProperDataClass.CurType, countItem, calcRes)


    End Sub


End Class
