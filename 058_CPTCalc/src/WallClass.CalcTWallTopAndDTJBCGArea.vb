' Computes two insulation areas for the current wall, curEle, and writes each into a CalcResult as
' a value in square metres plus a readable formula string. Both methods first read arrRule to
' decide which neighbouring-element collections are passed on for deduction, either as local
' variables or on a TWallInterElem. The methods also read shared class state such as isRectWall,
' ply, CurGraphy and the colXxx element collections. CalcTWallTopArea uses the top face minus
' intersected areas for non-rectangular walls, and reduced length times thickness for rectangular
' ones. CalcDTJBCGArea multiplies a GetJBLen length by a clear height and subtracts openings and
' intersected areas. Every path ends by passing the collected element IDs to
' GetDedectionsCheckContent.
Imports System.Windows
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Collections.Generic
Imports System.Linq
Imports ElevationLib.ElevationLib
Imports CommonLib.CommonClass
Imports CptLib
Imports CptLib.PubClass
Imports CptLib.PublicClass
Imports CadLib
Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ' RFQ构件
    ''' <summary>
    ''' Computes the insulation area on top of the wall into calcResult, in square metres, together
    ''' with a readable formula.
    ''' </summary>
    Private Sub CalcTWallTopArea(curSolid As Solid, oldWallLen As Double, arrRule As ArrayList, colTWall1 As Microsoft.VisualBasic.Collection, colTWall2 As Microsoft.VisualBasic.Collection, ByRef calcResult As CalcResult, countItem As String)
        ' Every helper below receives this collection, and it then goes to
        ' GetDedectionsCheckContent, so any IDs the helpers record are reported together.
        Dim lstAllCheckId1 As New Microsoft.VisualBasic.Collection
        Dim colPole_ As Microsoft.VisualBasic.Collection = Nothing
        Dim colQPole_ As Microsoft.VisualBasic.Collection = Nothing
        Dim colInterPole_ As Microsoft.VisualBasic.Collection = Nothing
        Dim lstRFQPole_ As List(Of PoleInfo) = Nothing
        Dim colHJD_ As Microsoft.VisualBasic.Collection = Nothing
        Dim colTWall_ As Microsoft.VisualBasic.Collection = Nothing
        Dim colGirder_ As Microsoft.VisualBasic.Collection = Nothing
        Dim colFloor_ As Microsoft.VisualBasic.Collection = Nothing
        Dim colMC_ As Microsoft.VisualBasic.Collection = Nothing
        Dim colHole_ As Microsoft.VisualBasic.Collection = Nothing
        Dim colHJDTWallGD As Microsoft.VisualBasic.Collection = Nothing
        Dim typeBoardItem As New TWallInterElem

        ' With a Nothing or empty rule list, every collection below stays Nothing and
        ' typeBoardItem carries none, so the helpers get nothing to deduct against.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ObjRule.PoleRule) Then
                colPole_ = colKPole
                lstRFQPole_ = colRFQPole
                typeBoardItem.listInterRFQPole = colRFQPole
            End If

            If arrRule.Contains(ObjRule.StairRule) Then
                colQPole_ = colQPole
            End If
            ' colInterPole_ is handed to typeBoardItem only after AddTwoCollection has seen both
            ' the pole and stair-pole choices, so this call must stay between the two rule checks
            ' and that assignment.
            AddTwoCollection(colPole_, colQPole_, colInterPole_)
            typeBoardItem.colInterPole = colInterPole_

            If arrRule.Contains(ObjRule.HJDRule) Then
                colHJD_ = colHJD
            End If

            If arrRule.Contains(ObjRule.WallRule) Then
                colTWall_ = colTwall
                ' The T-wall collections from the caller go only onto typeBoardItem, which the
                ' non-rectangular path uses; the rectangular path uses the class-level colTwall
                ' through colTWall_ instead.
                typeBoardItem.colInterTWall1 = colTWall1
                typeBoardItem.colInterTWall2 = colTWall2
            End If

            If arrRule.Contains(ObjRule.GirderRule) Then
                colGirder_ = colGirder
            End If

            If arrRule.Contains(ObjRule.BoardRule) Then
                colFloor_ = colFloor
            End If
            ' DMCRule appears in both this check and the next, so it alone enables both colMC and
            ' colHole.
            If arrRule.Contains(ObjRule.MCDRule) OrElse arrRule.Contains(ObjRule.DMCRule) Then
                colMC_ = colMC
            End If

            If arrRule.Contains(ObjRule.YDRule) OrElse arrRule.Contains(ObjRule.DMCRule) Then
                colHole_ = colHole
            End If

            AddTwoCollection(colMC_, colHole_, colHJDTWallGD)
        End If
        
        Dim solidTemp1 As Solid
        ' The top face is fetched before the branch because both paths pass it to
        ' GetDedectionsCheckContent at the end.
        Dim topFace As Face = CalcGeometry3D.GetTopFace(curEle, True) ''墙顶面
        If Not isRectWall Then
            solidTemp1 = curSolid
            Dim lstTopFace As New List(Of Face)
            lstTopFace.Add(topFace)
            Dim tQIntersectInfo1 As TWallModuleInfo
            tQIntersectInfo1 = GetTQIntersectArea(solidTemp1, False, False, False, False, lstTopFace, False, Nothing, False, typeBoardItem, lstAllCheckId1, countItem)
            ' Revit areas are in square feet, so multiplying by 0.3048 twice gives square metres;
            ' for example 10 ft² becomes about 0.929 m².
            Dim s As Double = topFace.Area * 0.3048 * 0.3048 ''平方米
            calcResult.formula = "顶的面积" & CTDbl(s)
            calcResult.result = s
            ' The formula lists the same intersected areas that are summed below, each as a "-"
            ' term after the top area.
            calcResult.formula &= "-" & CTDbl(tQIntersectInfo1.interYZZModule) & "-" & CTDbl(tQIntersectInfo1.interYZLModule) & "-" & CTDbl(tQIntersectInfo1.interYZQModule) & _
                "-" & CTDbl(tQIntersectInfo1.interYZNEQModule) & "-" & CTDbl(tQIntersectInfo1.interYZBModule) & "-" & CTDbl(tQIntersectInfo1.interYZYTBModule) & "-" & CTDbl(tQIntersectInfo1.interYZKTBModule) & "-" & CTDbl(tQIntersectInfo1.interYZLTModule) & _
                "-" & CTDbl(tQIntersectInfo1.interZDModule) & "-" & CTDbl(tQIntersectInfo1.interZMModule) & "-" & CTDbl(tQIntersectInfo1.interPoleModule) & "-" & CTDbl(tQIntersectInfo1.InterRFQPoleModule) & "-" & CTDbl(tQIntersectInfo1.interHJDModule) & "-" & CTDbl(tQIntersectInfo1.interTWallModule) & "-" & CTDbl(tQIntersectInfo1.interGirderModule) & _
                "-" & CTDbl(tQIntersectInfo1.InterRFQGirderModule) & "-" & CTDbl(tQIntersectInfo1.interBoardModule) & "-" & CTDbl(tQIntersectInfo1.interStairsModule) & _
                "-" & CTDbl(tQIntersectInfo1.interStairsLandingModule) & "-" & CTDbl(tQIntersectInfo1.interMCDModule) & "-" & CTDbl(tQIntersectInfo1.interYXModule) & "-" & CTDbl(tQIntersectInfo1.interLJYModule)
            ' These values are subtracted without scaling, so they must already be in square
            ' metres to match s.
            calcResult.result -= (tQIntersectInfo1.interYZZModule + tQIntersectInfo1.interYZLModule + tQIntersectInfo1.interYZQModule + tQIntersectInfo1.interYZNEQModule + tQIntersectInfo1.interYZBModule + tQIntersectInfo1.interYZYTBModule + tQIntersectInfo1.interYZKTBModule + tQIntersectInfo1.interYZLTModule + _
                        tQIntersectInfo1.interZDModule + tQIntersectInfo1.interZMModule + _
                         tQIntersectInfo1.interPoleModule + tQIntersectInfo1.InterRFQPoleModule + tQIntersectInfo1.interHJDModule + tQIntersectInfo1.interTWallModule + tQIntersectInfo1.interGirderModule + tQIntersectInfo1.InterRFQGirderModule + tQIntersectInfo1.interBoardModule + tQIntersectInfo1.interStairsLandingModule + tQIntersectInfo1.interStairsModule + tQIntersectInfo1.interMCDModule + tQIntersectInfo1.interYXModule + tQIntersectInfo1.interLJYModule)

        Else
            Dim lenPole As Double = 0.0
            Dim lenHJD As Double = 0.0
            Dim lenTwall As Double = 0.0 ''相交t墙的长度
            Dim lenGirder As Double = 0.0 ''相交梁的长度
            Dim leadParams() As GraphicsBlock = Nothing
            Dim subLen1 As Double
            Dim layers As Double

            ' Lengths here are in millimetres, as the /1000 in the formula shows. lenTwall starts
            ' at zero and goes into CalcPoleLen with the pole collections; whatever value it holds
            ' afterwards is subtracted below.
            lenPole = CalcPoleLen(colInterPole_, lstRFQPole_, CurGraphy, False, leadParams, layers, lenTwall, lenGirder, Nothing, lstAllCheckId1)
            lenHJD = CalcHJDLen(colHJD_, curEle, leadParams, Nothing, lstAllCheckId1)
            subLen1 = CalcSubLen1(colTWall_, CurGraphy, False, leadParams, Nothing, Nothing, lstAllCheckId1)

            calcResult.formula = "(" & CTDbl(oldWallLen / 1000) & "-" & CTDbl(subLen1 / 1000) & "-" & CTDbl(lenPole / 1000) & "-" & CTDbl(lenHJD / 1000) & "-" & CTDbl(lenTwall / 1000) & ")X" & CTDbl(ply / 1000)
            ' Example: oldWallLen 6000, subLen1 400, lenPole 500, lenHJD 0, lenTwall 200 and ply
            ' 200 give (6000-400-500-0-200)*200/1000/1000 = 0.98 m².
            calcResult.result = (oldWallLen - subLen1 - lenPole - lenHJD - lenTwall) * ply / 1000 / 1000
        End If

        ' Runs for both shapes, reporting the IDs gathered in lstAllCheckId1 against the top face.
        GetDedectionsCheckContent(topFace, lstAllCheckId1, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' 搂空板侧面积
    ''' </summary>
    Private Sub CalcDTJBCGArea(wallSideObjs As Microsoft.VisualBasic.Collection, ByVal floorHeight As Double, ByVal arrRule As ArrayList, ByVal girderHeight As Double, colGirderBoard3DCheckId As Microsoft.VisualBasic.Collection, ByVal onlyGirderHeight As Double, ByVal colGirder3DCheckId As Microsoft.VisualBasic.Collection, ByVal rfqGirderVol As Double, ByVal isHaveGirder As Boolean, ByVal doorWindowArea As Double, ByVal doorWindowTempletArea As Double, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' holeOffset is an area in square millimetres, since it is later divided by 1000 twice to
        ' reach square metres.
        Dim holeOffset As Double = 0.0 '洞口偏移
        Dim subDTHgH As Double = 0.0 ''地台梁高
        Dim strSubDTH As String = ""

        Dim subDTBoardContainedVol As Double = 0.0 ''地台梁板体积
        Dim lstWholeCheckId As New Microsoft.VisualBasic.Collection  ''需要返回的类型id
        Dim targetPly As Double
        ' targetPly and ydType keep their default of 0 unless GetJBLen sets them. With no rules,
        ' ydType stays 0 and the method returns early without setting a result.
        Dim ydType As Integer
        Dim typeBoardItem As New TWallInterElem ''类型对象
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            Dim colPole_ As Microsoft.VisualBasic.Collection = Nothing
            Dim colQPole_ As Microsoft.VisualBasic.Collection = Nothing
            Dim colPoleTemp_ As Microsoft.VisualBasic.Collection = Nothing
            Dim colGPole_ As Microsoft.VisualBasic.Collection = Nothing
            Dim colInterPole_ As Microsoft.VisualBasic.Collection = Nothing

            Dim colHJD_ As Microsoft.VisualBasic.Collection = Nothing
            Dim colTWall_ As Microsoft.VisualBasic.Collection = Nothing
            Dim colGirder_ As Microsoft.VisualBasic.Collection = Nothing
            Dim colFloor_ As Microsoft.VisualBasic.Collection = Nothing
            Dim colMC_ As Microsoft.VisualBasic.Collection = Nothing
            Dim colHole_ As Microsoft.VisualBasic.Collection = Nothing
            ''地台梁板部分与墙 楼板不相交的时候  才计算
            Dim colDTJB_ As Microsoft.VisualBasic.Collection = colDTJB
            Dim bGirder As Boolean = False

            Dim bFloor As Boolean = False ''是否包含楼板
            Dim bHaveLeadBoard As Boolean = False ''铅板
            Dim bHaveHole As Boolean = False ''孔洞

            If arrRule.Contains(ObjRule.StairRule) Then
                colQPole_ = colQPole
            End If

            If arrRule.Contains(ObjRule.XGPRule) Then
                colGPole_ = colGPole
            End If
            ' colPole_ is never assigned here, so the poles for deduction come from the stair and
            ' XGP collections, joined in two steps through colPoleTemp_.
            AddTwoCollection(colPole_, colQPole_, colPoleTemp_)
            AddTwoCollection(colPoleTemp_, colGPole_, colInterPole_)

            If arrRule.Contains(ObjRule.HJDRule) Then
                colHJD_ = colHJD
            End If

            ' Collections from ZD through TXJC go only onto typeBoardItem, which GetWQMSubArea
            ' reads to produce the module areas subtracted at the end.
            If arrRule.Contains(ObjRule.ZDRule) Then
                typeBoardItem.colInterZD = colZD
            End If

            If arrRule.Contains(ObjRule.JSJRule) Then
                typeBoardItem.colInterJSJ = colJSJ
            End If

            If arrRule.Contains(ObjRule.JCLRule) Then
                typeBoardItem.colInterJCL = colJCL
            End If

            If arrRule.Contains(ObjRule.SBJCRule) Then
                typeBoardItem.colInterSBJC = colSBJC
            End If

            If arrRule.Contains(ObjRule.MTJRule) Then
                typeBoardItem.colInterMTJ = colMtj
            End If

            If arrRule.Contains(ObjRule.DLJCRule) OrElse arrRule.Contains(ObjRule.BXJCRule) Then
                typeBoardItem.colInterDLJC = colDLJC
            End If

            If arrRule.Contains(ObjRule.TXJCRule) OrElse arrRule.Contains(ObjRule.TXJCLRule) Then
                typeBoardItem.colInterTXJC = colTXJC
            End If

            If arrRule.Contains(ObjRule.WallRule) Then
                colTWall_ = colTwall
            End If

            If arrRule.Contains(ObjRule.GirderRule) Then
                colGirder_ = colGirder
                bGirder = True
            End If

            If arrRule.Contains(ObjRule.BoardRule) Then
                colFloor_ = colFloor
                bFloor = True
            End If

            If arrRule.Contains(ObjRule.MCDRule) OrElse arrRule.Contains(ObjRule.DMCRule) Then
                colMC_ = colMC
                bHaveLeadBoard = True
            End If

            If arrRule.Contains(ObjRule.YDRule) OrElse arrRule.Contains(ObjRule.DMCRule) Then
                colHole_ = colHole
                bHaveHole = True
            End If
            Dim colHJD_TwallGird As Microsoft.VisualBasic.Collection = Nothing
            AddTwoCollection(colMC_, colHole_, colHJD_TwallGird)

            ''此处梁和板与墙相交时  需要判断
            If bGirder AndAlso bFloor Then
                subDTHgH = girderHeight
                ' The two printed parts, onlyGirderHeight and girderHeight minus onlyGirderHeight,
                ' add up to girderHeight, so the text matches the value subtracted.
                strSubDTH = "-(" & CTDbl(onlyGirderHeight / 1000) & "+" & CTDbl((girderHeight - onlyGirderHeight) / 1000) & ")"
                For Each pID As Integer In colGirderBoard3DCheckId
                    ' The collection is keyed by the ID string, and adding an existing key raises
                    ' an error, so each ID is added only once.
                    If Not lstWholeCheckId.Contains(pID) Then
                        lstWholeCheckId.Add(pID, pID.ToString)
                    End If
                Next
                isHaveGirder = True
            ElseIf bGirder Then
                subDTHgH = onlyGirderHeight
                strSubDTH = "-" & CTDbl(onlyGirderHeight / 1000)
                For Each pID As Integer In colGirder3DCheckId
                    If Not lstWholeCheckId.Contains(pID) Then
                        lstWholeCheckId.Add(pID, pID.ToString)
                    End If
                Next
                isHaveGirder = True
            ElseIf bFloor Then
                ' In the floor-only case, the deducted height and the check IDs both come from
                ' GetWallAverGirderBoardPlyByEntity, which receives colFloor and lstWholeCheckId.
                subDTHgH = GetWallAverGirderBoardPlyByEntity(curEle, False, 1.0, False, Nothing, Nothing, 0.0, colFloor, Nothing, lstWholeCheckId, 0.0, Nothing)

                strSubDTH = "-" & CTDbl(subDTHgH / 1000)
                isHaveGirder = False
            End If

            ' Door and window area is deducted only when a lead-board or hole rule is active;
            ' otherwise assistArea stays 0.
            If bHaveLeadBoard OrElse bHaveHole Then
                holeOffset = doorWindowArea
            End If

            ' GetJBLen supplies the length in millimetres that becomes the first factor of the
            ' result. It also receives targetPly and ydType, which drive the case choice below.
            subDTBoardContainedVol = GetJBLen(colDTJB_, colInterPole_, colTWall_, curEle, ply, wallSideObjs, targetPly, ydType, Nothing) '保温长度
        End If

        Dim sideWallFace As Face = Nothing
        Dim sideWallSolid As Solid = Nothing
        ' The related walls feed GetSideFace, and the face it returns goes with sideWallSolid into
        ' GetWQMSubArea.
        Dim sideRelationEle As List(Of Wall) = GetRelationWall(PubModule.m_doc, colWall, curEle, CurGraphy, DedMcmPRECISION) '找到本墙的所有关联墙

        sideWallFace = GetSideFace(sideRelationEle, sideWallSolid)
        Dim assistArea As Double '辅助面积
        Dim moduleInfo As TWallModuleInfo
        ' The collection is replaced here, so only IDs that GetWQMSubArea records reach
        ' GetDedectionsCheckContent on the paths below.
        lstWholeCheckId = New Microsoft.VisualBasic.Collection
        moduleInfo = GetWQMSubArea(curEle, sideWallSolid, sideWallFace, typeBoardItem, lstWholeCheckId, countItem)
        Dim interSectVol2 As Double = 0.0 '相连处体积
        ' With ydType 0, only the check content is written and calcResult keeps its incoming
        ' formula and result. Types 1 and 2 subtract one holeOffset and targetPly. Type 3
        ' subtracts holeOffset twice. Any other value leaves both deductions at 0.
        If ydType = 0 Then
            GetDedectionsCheckContent(curEle, lstWholeCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
            Return
        ElseIf ydType = 1 Then
            assistArea = holeOffset
            interSectVol2 = targetPly
        ElseIf ydType = 2 Then
            assistArea = holeOffset
            interSectVol2 = targetPly
        ElseIf ydType = 3 Then
            ' Example: a doorWindowArea of 500000 mm² gives an assistArea of 1000000 mm², which is
            ' 1 m² in the result.
            assistArea = holeOffset + holeOffset
            interSectVol2 = targetPly
        End If
        ' Only rectangular walls get a value; for any other wall the result is zero and the
        ' formula is empty.
        If Not isRectWall Then ''不是正规墙
            calcResult.formula = ""
            calcResult.result = 0.0
        Else
            calcResult.formula = "(" & CTDbl(subDTBoardContainedVol / 1000) & "-" & CTDbl(interSectVol2 / 1000) & ")X(" & CTDbl(floorHeight / 1000) & strSubDTH & "-" & CTDbl(PubModule.CGCondition / 1000) & ")-" & CTDbl(assistArea / 1000 / 1000) & _
                "-" & CTDbl(moduleInfo.interZDModule) & "-" & CTDbl(moduleInfo.interMTJModule) & "-" & CTDbl(moduleInfo.interDLJCModule) & "-" & CTDbl(moduleInfo.interJSJModule) & "-" & CTDbl(moduleInfo.interJCLModule) & "-" & CTDbl(moduleInfo.interTXJCModule) & "-" & CTDbl(moduleInfo.interSBJCModule)
            ' Example: a length of 3000 and targetPly 200 give 2.8 m; floorHeight 3000, subDTHgH
            ' 500 and CGCondition 100 give a height of 2.4 m; so 2.8*2.4 = 6.72, and with an
            ' assistArea of 500000 mm² and no module areas the result is 6.22 m².
            calcResult.result = (subDTBoardContainedVol - interSectVol2) / 1000 * ((floorHeight - subDTHgH - PubModule.CGCondition) / 1000) - assistArea / 1000 / 1000 - moduleInfo.interZDModule / 1000 / 1000 - moduleInfo.interMTJModule / 1000 / 1000 - (moduleInfo.interDLJCModule / 1000) / 1000 - moduleInfo.interJSJModule / 1000 / 1000 - moduleInfo.interJCLModule / 1000 / 1000 - (moduleInfo.interTXJCModule / 1000) / 1000 - moduleInfo.interSBJCModule / 1000 / 1000
        End If
        ' Reached for every ydType except 0, which has already reported its IDs before returning.
        GetDedectionsCheckContent(curEle, lstWholeCheckId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
