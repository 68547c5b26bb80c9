' Computes a girder's formwork (mould) area for one count item and writes the formula text and
' numeric result into calcResult. The rule list first picks which neighbouring element collections
' go into a GirderModuleInterElem and which union or slanting flags are set. When the height and
' size gates pass, an intersection routine measures the deduction per element kind; if it asks for
' a recalculation, the girder's mould geometry is rebuilt and the intersection runs a second time.
' The side area, less those deductions and plus the dtArea term, becomes the result, and deduction
' and side-face check content is appended in every case.
Option Explicit On
Imports Autodesk.Revit.DB
Imports System.Math
Imports CPTCalc.PubFunClass
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Autodesk.Revit
Imports Autodesk.Revit.DB.Architecture
Imports System.Runtime.InteropServices
Imports CPTCalc.Reference
Imports CPTCalc.CreationClass
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' mouldArea, mouldLen, lowestArea and lowestLen arrive ByVal, so any changes made here stay
    ''' local; calcResult is the only value handed back to the caller.
    ''' </summary>
    Private Sub CalcPolygonKjlArea(ByVal mouldFace As Collection, ByVal dtface As Collection, ByVal listSideFace As List(Of Face), ByVal lowestFace As Face, ByVal girderLength As Double, ByVal sideArea As Double, ByVal mouldArea As Double, ByVal mouldLen As Double, ByVal lowestLen As Double, ByVal lowestArea As Double, ByVal dtArea As Double, ByVal IsAnGirder As Boolean, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal colCrossGirder1 As Collection, ByVal colCrossGirder2 As Collection, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String, ByVal crossCondition As Double, ByVal plyCondition As Double, ByVal zcHeightCondition As Double, ByVal sizeCondition As Boolean, Optional ByVal isLL As Boolean = False)
        ' Holds only the collections whose rules are present; every other field keeps its default,
        ' so the intersection routine measures only the requested deductions.
        Dim interElem As New GirderModuleInterElem
        ' The side-area and side-length totals start from the mould totals captured on entry,
        ' before any recalculation below.
        Dim sideAreaTemp As Double = mouldArea
        Dim sideLenTemp As Double = mouldLen
        ' Filled by the intersection routine and later passed to GetDedectionsCheckContent, so
        ' both see the same deducted faces.
        Dim colDeductFace As New Collection()
        Dim isSlanting As Boolean = False
        ' Starts from isLL; a rule below can switch it on but nothing here switches it off.
        Dim isOverall As Boolean = isLL
        Dim isUnion As Boolean = False
        Dim isUnionStairs As Boolean = False
        Dim isUnionALL As Boolean = False
        Dim isUnionRoof As Boolean = False
        Dim girderInfo As GirderModuleInfo
        ' A null or empty rule list leaves every flag False and interElem empty, so only the base
        ' side area (plus dtArea) is counted.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("扣柱垂直梯板体积") Then
                interElem.colInterLJY = Me.colLJY
            End If

            If arrRule.Contains("扣柱") Then
                ' The whole column collection is passed without filtering; the intersection
                ' routine decides which columns actually touch the girder.
                interElem.colInterPole = Me.colKQZ
                Dim slantingPileCount As Double = 0.0
                For Each pileElement As Element In Me.colKQZ
                    If TypeOf pileElement Is FamilyInstance Then
                        Dim fInst As FamilyInstance = pileElement
                        If fInst.IsSlantedColumn Then
                            slantingPileCount += 1.0
                        End If
                    End If
                Next
            End If

            If arrRule.Contains("扣构造柱") Then
                ' Unlike most rules, these elements are first filtered against the current element
                ' before being stored.
                interElem.colInterZM = FilterIntersectElement(Me.curEle, Me.colZM, True)
                If interElem.colInterZM IsNot Nothing Then
                    Dim zmCount As Integer = interElem.colInterZM.Count
                End If
            End If

            If arrRule.Contains("扣楼梯") Then
                interElem.colInterStairs = Me.colStairs
                If interElem.colInterStairs IsNot Nothing Then
                    Dim stairs As Integer = interElem.colInterStairs.Count
                End If
            End If

            ' These four wall-related rules store the same wall collection; they differ only in
            ' the union flag each one sets for the intersection routine.
            If arrRule.Contains("扣墙体") Then
                interElem.colInterTWall = Me.colTwall
                isUnion = True
            End If
            If arrRule.Contains("取墙体最大外包尺寸") OrElse arrRule.Contains("扣墙") Then
                interElem.colInterTWall = Me.colTwall
                isUnionALL = True
            End If
            If arrRule.Contains("扣梯板") Then
                interElem.colInterTWall = Me.colTwall
                isUnionStairs = True
            End If
            If arrRule.Contains("扣屋面") Then
                interElem.colInterTWall = Me.colTwall
                isUnionRoof = True
            End If

            ' The other-girder, ring-beam and lintel rules all assign the same two cross-girder
            ' collections, so any one of them enables girder deductions.
            If arrRule.Contains("扣其他梁") Then
                interElem.colInterGirder1 = colCrossGirder1
                interElem.colInterGirder2 = colCrossGirder2
            End If

            If arrRule.Contains("扣板") Then
                interElem.colInterBoard = Me.colFloor
            End If

            If arrRule.Contains("扣花台") Then
                interElem.colInterHJD = Me.colHJD
            End If

            If arrRule.Contains("扣台阶") Then
                interElem.colInterTYTG = Me.colTYTG
            End If

            If arrRule.Contains("扣圈梁") Then
                interElem.colInterGirder1 = colCrossGirder1
                interElem.colInterGirder2 = colCrossGirder2
            End If

            If arrRule.Contains("扣过梁") Then
                interElem.colInterGirder1 = colCrossGirder1
                interElem.colInterGirder2 = colCrossGirder2
            End If

            If arrRule.Contains("扣斜层面") Then
                isSlanting = True
            End If

            If arrRule.Contains("整体抹灰") Then
                isOverall = True
            End If

            If arrRule.Contains("扣楼梯平台板") Then
                interElem.colInterStairsLanding = Me.colStairsLanding
            End If

            If arrRule.Contains("扣檐沟") Then
                interElem.colInterYX = Me.colYX
            End If

            If arrRule.Contains("扣雨篷") Then
                interElem.colInterYP = Me.colYP
            End If

            If arrRule.Contains("扣模头迹") Then
                interElem.colInterMTJ = Me.colMtj
            End If

            If arrRule.Contains("扣垫层及基础垫层") OrElse arrRule.Contains("扣垫层") Then
                interElem.colInterDLJC = Me.colDLJC
            End If

            If arrRule.Contains("扣集水井") Then
                interElem.colInterJSJ = Me.colJSJ
            End If

            If arrRule.Contains("扣积砂垫") Then
                interElem.colInterJCL = Me.colJCL
            End If

            If arrRule.Contains("扣砼地坪") OrElse arrRule.Contains("扣砼地坪&散水及坡道") Then
                interElem.colInterTXJC = Me.colTXJC
            End If

            If arrRule.Contains("扣设备基础") Then
                interElem.colInterSBJC = Me.colSBJC
            End If

            If arrRule.Contains("扣女儿墙") Then
                interElem.colInterYZZ = colYZZ
            End If

            If arrRule.Contains("扣女儿墙栏杆") Then
                interElem.colInterYZL = colYZL
            End If

            If arrRule.Contains("扣女儿墙抹灰") Then
                ' Both parapet plastering rules copy into the same colInterYZQ collection, so
                ' enabling both gathers the two sources into one deduction set.
                CopyCollection(colYZQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains("扣女儿墙内侧抹灰") Then
                CopyCollection(colYZNEQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains("扣女儿墙防水") Then
                interElem.colInterYZB = colYZB
            End If
            If arrRule.Contains("扣女儿墙压顶板") Then
                interElem.colInterYZYTB = colYZYTB
                If interElem.colInterYZYTB IsNot Nothing Then
                    Dim temp As Integer = interElem.colInterYZYTB.Count
                End If
            End If
            If arrRule.Contains("扣女儿墙抗裂板") Then
                interElem.colInterYZKTB = colYZKTB
                If interElem.colInterYZKTB IsNot Nothing Then
                    Dim temp As Integer = interElem.colInterYZKTB.Count
                End If
            End If
            If arrRule.Contains("扣女儿墙连通层") Then
                interElem.colInterYZLT = colYZLT
                If interElem.colInterYZLT IsNot Nothing Then
                    Dim temp As Integer = interElem.colInterYZLT.Count
                End If
            End If
        End If
        ' All three gates must pass: height no greater than zcHeightCondition, side area no
        ' greater than crossCondition, and sizeCondition False; otherwise no formula or result is
        ' written here, though the check content at the end still runs.
        If zcHeight <= zcHeightCondition AndAlso sideArea <= crossCondition AndAlso Not sizeCondition Then
            Dim needRecalc As Boolean = False
            ' First pass; it may set needRecalc to ask for the mould faces to be rebuilt before
            ' the deductions can be trusted.
            girderInfo = GetPolygonGirderIntersectMouldArea1(Me.curEle, isUnion, isUnionALL, isUnionStairs, isUnionRoof, isSlanting, mouldFace, dtface, interElem, isOverall, lowestFace, dtArea, colDeductFace, countItem, needRecalc)
            If needRecalc = True Then
                Dim bottomMidList As New List(Of Curve)
                Dim secondMidList As New List(Of Curve)
                Dim tsolid As Solid = CreateGirderSolid(Me.curEle)                '创建异形梁实体
                ' Elements placed by a location curve get their mould length and area from the
                ' curve-based overload; every other element is measured from its mid lines.
                If (TypeOf (Me.curEle) Is FamilyInstance OrElse TypeOf (Me.curEle) Is Wall) AndAlso Not Me.curEle.Location Is Nothing AndAlso TypeOf (Me.curEle.Location) Is LocationCurve Then
                    GetPolygonGirderMBLength2(PubModule.m_app, Me.curEle, mouldLen, 0, mouldArea, mouldFace, lowestFace, lowestLen, lowestArea, dtface)
                Else
                    GetMidLine1(Me.curEle, secondMidList)
                    ' Setting IsMouldOfArea here makes the result below use the direct area
                    ' formula rather than length times girder length.
                    IsMouldOfArea = True
                    ' When no mid lines are found, the overload that works from the solid alone is
                    ' used.
                    If secondMidList.Count > 0 Then
                        GetPolygonGirderMBLength2(Me.curEle, tsolid, secondMidList, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, New List(Of Face), dtface)
                    Else
                        GetPolygonGirderMBLength3(Me.curEle, tsolid, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, New List(Of Face))
                    End If
                End If
                ' The second pass always passes True where the first pass passed isOverall, while
                ' the local isOverall still controls the bottom subtraction below.
                girderInfo = GetPolygonGirderIntersectMouldArea2(Me.curEle, isUnion, isUnionALL, isUnionStairs, isUnionRoof, isSlanting, mouldFace, dtface, interElem, True, lowestFace, dtArea, colDeductFace, countItem)
            End If

            ' Unless plastering is treated as overall, the bottom face is excluded: for example,
            ' mouldLen 1400 and lowestLen 200 leave a side length of 1200.
            If isOverall = False Then
                sideAreaTemp = sideAreaTemp - lowestArea
                sideLenTemp = sideLenTemp - lowestLen
            End If

            If IsAnGirder = False Then
                ' The remark is added only when height-based counting is enabled and zcHeight
                ' exceeds PubModule.CGCondition.
                If isGirderAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                    calcResult.remark += "图元高度为" + CTDbl(zcHeight) + "大于标准值5000。"
                End If
                ' Cantilevered or area-measured girders use the area directly, scaled by 1000 per
                ' dimension, so 3,500,000 becomes 3.5.
                If Me.IsCantilevelred = True OrElse IsMouldOfArea = True Then
                    calcResult.formula = "S=" + CTDbl(sideAreaTemp / 1000 / 1000)
                    calcResult.result = sideAreaTemp / 1000 / 1000
                Else
                    ' Otherwise the side length times the girder length is used, each scaled by
                    ' 1000: 1200 and 6000 give 1.2×6 = 7.2.
                    calcResult.formula = "S=" + CTDbl(sideLenTemp / 1000) + "×" + CTDbl(girderLength / 1000)
                    calcResult.result = sideLenTemp / 1000 * girderLength / 1000
                End If

                ' The bracketed terms must stay in the same order as the subtraction on the result
                ' line so that the formula text matches the number; the resulting shape is
                ' S=…-[m1+…+mN]+d.
                calcResult.formula += ("-[" + CTDbl(girderInfo.interYZZModule) + "+" + CTDbl(girderInfo.interYZLModule) + "+" + CTDbl(girderInfo.interYZQModule) + "+" + CTDbl(girderInfo.interYZNEQModule) + "+" + CTDbl(girderInfo.interYZBModule) + "+" + CTDbl(girderInfo.interYZYTBModule) + "+" + CTDbl(girderInfo.interYZKTBModule) + "+" + CTDbl(girderInfo.interYZLTModule) + "+" + CTDbl(girderInfo.interMTJModule) + "+" + CTDbl(girderInfo.interDLJCModule) + "+" + CTDbl(girderInfo.interJSJModule) + "+" + CTDbl(girderInfo.interJCLModule) + "+" + CTDbl(girderInfo.interTXJCModule) + "+" + CTDbl(girderInfo.interSBJCModule) + "+" + CTDbl(girderInfo.interZMModule) + "+" + CTDbl(girderInfo.interPoleModule) + "+" + CTDbl(girderInfo.interHJDModule) + "+" + CTDbl(girderInfo.interGirderModule) + "+" + CTDbl(girderInfo.interTWallModule) + "+" + CTDbl(girderInfo.interBoardModule) + "+" + CTDbl(girderInfo.interStairsModule) + "+" + CTDbl(girderInfo.interStairsLandingModule) + "+" + CTDbl(girderInfo.interYPModule) + "+" + CTDbl(girderInfo.interTYTGModule) + "+" + CTDbl(girderInfo.interYXModule) + "+" + CTDbl(girderInfo.interLJYModule) + "]+")
                calcResult.formula += CTDbl(dtArea / 1000 / 1000)
                ' The dtArea term is added and all deductions are subtracted: with dtArea 500,000
                ' and deductions summing to 0.3, the 7.2 above becomes 7.2 + 0.5 − 0.3 = 7.4.
                calcResult.result += (dtArea / 1000 / 1000 - (girderInfo.interYZZModule + girderInfo.interYZLModule + girderInfo.interYZQModule + girderInfo.interYZNEQModule + girderInfo.interYZBModule + girderInfo.interYZYTBModule + girderInfo.interYZKTBModule + girderInfo.interYZLTModule + girderInfo.interMTJModule + girderInfo.interDLJCModule + girderInfo.interJSJModule + girderInfo.interJCLModule + girderInfo.interTXJCModule + girderInfo.interSBJCModule + girderInfo.interZMModule + girderInfo.interPoleModule + girderInfo.interHJDModule + girderInfo.interGirderModule + girderInfo.interTWallModule + girderInfo.interBoardModule + girderInfo.interStairsModule + girderInfo.interStairsLandingModule + girderInfo.interYPModule + girderInfo.interTYTGModule + girderInfo.interYXModule + girderInfo.interLJYModule))
            End If
        End If
        ' Runs whether or not the gates above passed; if they did not, colDeductFace is still
        ' empty.
        GetDedectionsCheckContent(listSideFace, colDeductFace, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
        ' Appends side-face check content built from the final isOverall and isSlanting flags and
        ' the bottom and dtface faces.
        GetSideFaceCheckContent(isOverall, isSlanting, lowestFace, dtface, calcResult)

    End Sub
End Class
