' Prepares and launches a calculation for a circular column in two variants that share the same
' setup. Each method checks which rule strings arrRule holds and fills a PoleAreaInterElem from
' that. Its collections are either filtered against the class field curEle or taken from the
' class-wide collections as they stand. hasInter records whether any of the watched sets came back
' non-empty. When the column height passes a threshold and the area mode differs from one excluded
' mode string, the method seeds calcResult with a circumference formula and value and hands
' everything to CalcPoleCGModule or CalcPoleCGModule1. The variants differ in the threshold they
' compare against and in which module they call.
Imports System.Data.SqlClient
Imports System.Windows.Forms

Imports Autodesk.Revit
Imports Autodesk.revit.DB
Imports BP.CptForm
Imports RevitBuildCostDataManage.GraphicCalculation
''' <summary>
''' 柱
''' </summary>
''' <remarks></remarks>
Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Reads the rule list to decide which neighbouring element sets join poleInter, then runs the
    ''' calculation only when zcHeight exceeds the cgHeight argument. Filtering works on the class
    ''' field curEle. Results leave through the ByRef calcResult and through what CalcPoleCGModule
    ''' does with poleInter and resultCol. If arrRule is Nothing or empty, poleInter keeps its
    ''' defaults and hasInter stays False, but the height check below still runs.
    ''' </summary>
    Private Sub CalcKJZCircleCGYSArea(ByVal elem As Element, ByVal cursolid As Solid, ByVal curFaceArr As FaceArray, ByVal radius As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal cgHeight As Double, ByVal CGAreaMethod As CptLib.CalcMethod, ByVal CGAddFloorMethod As CptLib.CalcMethod, ByVal CGSplitMethod As CptLib.CalcMethod, ByVal mbGirderCondition As Double, ByVal colLJYParam As Collection, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String, ByVal characteristic As String)
        Dim poleInter As New PoleAreaInterElem
        Dim kPoleCol As Collection = Nothing, qPoleCol As Collection = Nothing, gPoleCol As Collection = Nothing
        ' Becomes True when any filtered set (ZM, MTJ, DLJC, JSJ, SBJC, JCL, TXJC, ZD) or any of
        ' the YZYTB, YZKTB and YZLT sets is non-empty; collections assigned without those checks,
        ' such as poles, walls, girders and boards, leave it unchanged.
        Dim hasInter As Boolean = False
        ' Stays Nothing unless the rule tested together with colLJY is present, so in every other
        ' case the module receives Nothing for these parameters.
        Dim ljyParam As Collection = Nothing
        ' Starts empty and is handed to CalcPoleCGModule; this method does not read it after that
        ' call.
        Dim resultCol As New Collection
        ' Each rule test is an independent membership check on arrRule, so the order of entries in
        ' the list does not matter and a duplicated entry has no extra effect.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' FilterIntersectElement narrows the class-wide colZM using curEle; the Nothing check
            ' guards the Count read in case the filter hands back no collection.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10960)) Then
                poleInter.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If poleInter.colInterZM IsNot Nothing AndAlso poleInter.colInterZM.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7518)) Then
                poleInter.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If poleInter.colInterMTJ IsNot Nothing AndAlso poleInter.colInterMTJ.Count > 0 Then
                    hasInter = True
                End If
            End If
            ' Either of two rule strings enables the same DLJC filter, and the OrElse means a rule
            ' list holding both still filters once.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7532)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7556)) Then
                poleInter.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If poleInter.colInterDLJC IsNot Nothing AndAlso poleInter.colInterDLJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7602)) Then
                poleInter.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If poleInter.colInterJSJ IsNot Nothing AndAlso poleInter.colInterJSJ.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10946)) Then
                poleInter.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If poleInter.colInterSBJC IsNot Nothing AndAlso poleInter.colInterSBJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7614)) Then
                poleInter.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If poleInter.colInterJCL IsNot Nothing AndAlso poleInter.colInterJCL.Count > 0 Then
                    hasInter = True
                End If
            End If
            ' Same two-rule pattern as the DLJC check, applied to the TXJC set.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7480)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7504)) Then
                poleInter.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If poleInter.colInterTXJC IsNot Nothing AndAlso poleInter.colInterTXJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7636)) Then
                poleInter.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If poleInter.colInterZD IsNot Nothing AndAlso poleInter.colInterZD.Count > 0 Then
                    hasInter = True
                End If
            End If
            ' This rule sets listInterRFQPole and picks up kPoleCol; kPoleCol, gPoleCol and
            ' qPoleCol are only gathered here and merged after the three checks.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7570)) Then
                poleInter.listInterRFQPole = colRFQPole
                kPoleCol = colKPole
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14850)) Then
                gPoleCol = colGPole
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7582)) Then
                qPoleCol = colQPole
            End If
            ' Merges kPoleCol and gPoleCol, then qPoleCol, into poleInter.colInterPole; any of
            ' them whose rule was absent is still Nothing when passed to AddTwoCollection.
            AddTwoCollection(kPoleCol, gPoleCol, poleInter.colInterPole)
            AddTwoCollection(qPoleCol, Nothing, poleInter.colInterPole)
            ' Runs after the merges and overwrites colInterPole with colPole, so when this rule is
            ' present the merged K, G and Q sets do not survive. It also assigns listInterRFQPole
            ' the same colRFQPole the earlier rule uses.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4652)) Then
                poleInter.colInterPole = colPole
                poleInter.listInterRFQPole = colRFQPole
            End If
            ' This and the following rules assign class-wide collections without a
            ' FilterIntersectElement pass, so they are not narrowed by curEle.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660)) Then
                poleInter.colInterTWall = colTwall
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702)) Then
                poleInter.colInterGirder = colGirder
                poleInter.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then
                poleInter.colInterBoard = colFloor
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12894)) Then
                poleInter.colInterStairsLanding = colStairsLanding
            End If
            ' ljyParam is set together with colInterLJY, so the LJY parameters reach the module
            ' exactly when the LJY collection does.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11426)) Then
                ljyParam = colLJYParam
                poleInter.colInterLJY = colLJY
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11030)) Then
                poleInter.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11042)) Then
                poleInter.colInterYZL = colYZL
            End If
            ' This rule and the next both write into colInterYZQ through CopyCollection rather
            ' than by assignment, so colYZQ and colYZNEQ share one target.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11054)) Then
                CopyCollection(colYZQ, poleInter.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11066)) Then
                CopyCollection(colYZNEQ, poleInter.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11082)) Then
                poleInter.colInterYZB = colYZB
            End If
            ' Unlike the other unfiltered YZ assignments, YZYTB, YZKTB and YZLT also set hasInter
            ' when non-empty.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11094)) Then
                poleInter.colInterYZYTB = colYZYTB
                If poleInter.colInterYZYTB IsNot Nothing AndAlso poleInter.colInterYZYTB.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11110)) Then
                poleInter.colInterYZKTB = colYZKTB
                If poleInter.colInterYZKTB IsNot Nothing AndAlso poleInter.colInterYZKTB.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11126)) Then
                poleInter.colInterYZLT = colYZLT
                If poleInter.colInterYZLT IsNot Nothing AndAlso poleInter.colInterYZLT.Count > 0 Then
                    hasInter = True
                End If
            End If
        End If
        ' The strict comparison means equal heights skip the calculation. For example, zcHeight
        ' 4500 against cgHeight 3600 passes, while 3600 against 3600 does not. When skipped,
        ' calcResult keeps whatever the caller passed in and poleInter is simply dropped.
        If zcHeight > cgHeight AndAlso CGAreaMethod.mode <> btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11608) Then
            ' The formula text is built from radius / 1000 through CTDbl between two fixed
            ' strings; a radius of 300 puts 0.3 into the text.
            calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13440) & CTDbl(radius / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28106)
            ' Circumference using a fixed 3.14 instead of Math.PI: radius 300 gives 300 * 3.14 * 2
            ' / 1000 = 1.884, where Math.PI would give about 1.885. It is written before the
            ' module call so CalcPoleCGModule receives it inside calcResult.
            calcResult.result = radius * 3.14 * 2 / 1000
            ' Hands over curEle's solid and faces, hasInter, cgHeight, mbGirderCondition and the
            ' mode strings of the three CalcMethod arguments. poleInter, ljyParam and resultCol go
            ' with them, and calcResult is passed on carrying the values just set.
            CalcPoleCGModule(curEle, cursolid, curFaceArr, True, hasInter, cgHeight, mbGirderCondition, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode, poleInter, ljyParam, countItem, calcResult, resultCol, characteristic)
        End If
    End Sub

    ''' <summary>
    ''' Same preparation as CalcKJZCircleCGYSArea, but the height test uses PubModule.CGCondition
    ''' instead of the cgHeight argument, and the work goes to CalcPoleCGModule1, which takes no
    ''' result collection. cgHeight is still forwarded to the module, so the threshold tested and
    ''' the height passed on can differ.
    ''' </summary>
    Private Sub CalcKJZCircleCGYXArea(ByVal elem As Element, ByVal cursolid As Solid, ByVal curFaceArr As FaceArray, ByVal radius As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal cgHeight As Double, ByVal CGAreaMethod As CptLib.CalcMethod, ByVal CGAddFloorMethod As CptLib.CalcMethod, ByVal CGSplitMethod As CptLib.CalcMethod, ByVal mbGirderCondition As Double, ByVal colLJYParam As Collection, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String, ByVal characteristic As String)
        Dim poleInter As New PoleAreaInterElem
        Dim kPoleCol As Collection = Nothing, qPoleCol As Collection = Nothing, gPoleCol As Collection = Nothing
        Dim hasInter As Boolean = False
        Dim ljyParam As Collection = Nothing
        ' Rule handling matches the other method step for step; only the JCL and SBJC checks run
        ' in swapped order, which changes nothing because each writes its own field and both only
        ' set hasInter.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10960)) Then
                poleInter.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If poleInter.colInterZM IsNot Nothing AndAlso poleInter.colInterZM.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7518)) Then
                poleInter.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If poleInter.colInterMTJ IsNot Nothing AndAlso poleInter.colInterMTJ.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7532)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7556)) Then
                poleInter.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If poleInter.colInterDLJC IsNot Nothing AndAlso poleInter.colInterDLJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7602)) Then
                poleInter.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If poleInter.colInterJSJ IsNot Nothing AndAlso poleInter.colInterJSJ.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7614)) Then
                poleInter.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If poleInter.colInterJCL IsNot Nothing AndAlso poleInter.colInterJCL.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10946)) Then
                poleInter.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If poleInter.colInterSBJC IsNot Nothing AndAlso poleInter.colInterSBJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7480)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7504)) Then
                poleInter.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If poleInter.colInterTXJC IsNot Nothing AndAlso poleInter.colInterTXJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7636)) Then
                poleInter.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If poleInter.colInterZD IsNot Nothing AndAlso poleInter.colInterZD.Count > 0 Then
                    hasInter = True
                End If
            End If
            ' As in the other method, the K, G and Q sets gathered here are merged below and then
            ' overwritten if the colPole rule is present.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7570)) Then
                poleInter.listInterRFQPole = colRFQPole
                kPoleCol = colKPole
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14850)) Then
                gPoleCol = colGPole
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7582)) Then
                qPoleCol = colQPole
            End If
            AddTwoCollection(kPoleCol, gPoleCol, poleInter.colInterPole)
            AddTwoCollection(qPoleCol, Nothing, poleInter.colInterPole)
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4652)) Then
                poleInter.colInterPole = colPole
                poleInter.listInterRFQPole = colRFQPole
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660)) Then
                poleInter.colInterTWall = colTwall
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702)) Then
                poleInter.colInterGirder = colGirder
                poleInter.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then
                poleInter.colInterBoard = colFloor
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12894)) Then
                poleInter.colInterStairsLanding = colStairsLanding
            End If
            ' Same coupling as before: ljyParam reaches CalcPoleCGModule1 only together with
            ' colInterLJY.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11426)) Then
                ljyParam = colLJYParam
                poleInter.colInterLJY = colLJY
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11030)) Then
                poleInter.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11042)) Then
                poleInter.colInterYZL = colYZL
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11054)) Then
                CopyCollection(colYZQ, poleInter.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11066)) Then
                CopyCollection(colYZNEQ, poleInter.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11082)) Then
                poleInter.colInterYZB = colYZB
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11094)) Then
                poleInter.colInterYZYTB = colYZYTB
                If poleInter.colInterYZYTB IsNot Nothing AndAlso poleInter.colInterYZYTB.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11110)) Then
                poleInter.colInterYZKTB = colYZKTB
                If poleInter.colInterYZKTB IsNot Nothing AndAlso poleInter.colInterYZKTB.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11126)) Then
                poleInter.colInterYZLT = colYZLT
                If poleInter.colInterYZLT IsNot Nothing AndAlso poleInter.colInterYZLT.Count > 0 Then
                    hasInter = True
                End If
            End If
        End If
        ' The threshold comes from PubModule.CGCondition rather than the cgHeight parameter. With
        ' CGCondition 3600, a zcHeight of 4000 passes even when cgHeight is 4200. The excluded
        ' mode string is the same one the other method tests.
        If zcHeight > PubModule.CGCondition AndAlso CGAreaMethod.mode <> btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11608) Then
            ' Same formula text and 3.14-based value as the other method, so both variants start
            ' from identical calcResult values for the same radius; radius 300 again yields 1.884.
            calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13440) & CTDbl(radius / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28106)
            calcResult.result = radius * 3.14 * 2 / 1000
            ' Unlike the CalcPoleCGModule call, this one passes no resultCol, and calcResult
            ' carries the circumference set just above.
            CalcPoleCGModule1(curEle, cursolid, curFaceArr, True, hasInter, cgHeight, mbGirderCondition, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode, poleInter, ljyParam, countItem, calcResult, characteristic)
        End If
    End Sub
End Class
