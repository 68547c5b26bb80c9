' Two private PoleClass routines fill a CptLib.CalcResult with an area figure for a rectangular
' column, and both work in the same two stages. First, the caller's rule list (arrRule) decides
' which class-level element collections are attached to a PoleAreaInterElem. Some are narrowed
' through FilterIntersectElement against Me.curEle, others are assigned or copied whole, and a
' flag records whether certain of those sets are non-empty. Then, if the column height passes a
' threshold and the area mode is not "FromInnerBoard1", a perimeter base value and its formula
' text go into calcResult. The element, geometry, modes, collections and flag are then handed to
' CalcPoleCGModule or CalcPoleCGModule1. The routines differ in the threshold they test, the
' module they call, and in that only the first passes a note collection.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.ApplicationServices


Imports System.Math

Imports Grid = Autodesk.Revit.DB.Grid

Imports CptLib
Imports ZALMETRACpt.CommonClass
Imports ElevationLib.ElevationModule
Imports ElevationLib.MultiElevationClass
Imports BaseControlLib

Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "数据定义"

    '内建族
#End Region

#Region "矩形柱拟斜情况"
    ''' <summary>
    ''' Gathers the elements that interact with Me.curEle according to arrRule, then delegates the
    ''' area work to CalcPoleCGModule. The elem argument is not read; every filter and the final
    ''' call use Me.curEle instead. calcResult is ByRef: it is only written when the height test
    ''' passes, and otherwise keeps whatever the caller passed in.
    ''' </summary>
    Private Sub CalcQZRectCGYSArea(ByVal elem As Element,
                                        ByVal cursolid As Solid,
                                        ByVal curFaceArr As FaceArray,
                                        ByVal xVal As Double,
                                        ByVal yVal As Double,
                                        ByVal zcHeight As Double,
                                        ByVal arrRule As ArrayList,
                                        ByVal cgHeight As Double,
                                        ByVal CGAreaMethod As CptLib.CalcMethod,
                                        ByVal CGAddFloorMethod As CptLib.CalcMethod,
                                        ByVal CGSplitMethod As CptLib.CalcMethod,
                                        ByVal mbGirderCondition As Double,
                                        ByVal colLJYParam As Collection,
                                        ByRef calcResult As CptLib.CalcResult,
                                        countItem As String,
                                        ByVal characteristic As String)
        '相交元素
        Dim cgAreaInterElem As New PoleAreaInterElem
        ' Becomes True only when a FilterIntersectElement result, or the 圆台板, 圆台扣板 or 圆柱容台 set,
        ' holds at least one member. The collections that are assigned whole (pole, wall, girder,
        ' board and similar) never set it.
        Dim isExistInterElem As Boolean = False
        ' These three stay Nothing unless their rule is present, so AddTwoCollection can receive
        ' Nothing for either input.
        Dim zbInterPoleColl As Collection
        Dim zbInterQPoleColl As Collection
        Dim zbInterGPoleColl As Collection

        ' Stays Nothing unless the 坑 rule is present, and in that case Nothing is what reaches
        ' CalcPoleCGModule.
        Dim InterLJYColl As Collection = Nothing

        ' Passed on to CalcPoleCGModule for it to fill; nothing in this routine reads it
        ' afterwards.
        Dim listQZMsg As New Collection '构件注释信息
        ' With a Nothing or empty rule list, every collection in cgAreaInterElem keeps its default
        ' and the flag stays False. The height test below still runs.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ProjectCountRule.CountRuleSet.柱墙面) Then
                ' Each filtered rule follows the same pattern: narrow a class-level collection to
                ' what FilterIntersectElement returns for the current element, store it, and raise
                ' the flag if anything remains.
                cgAreaInterElem.colInterZM = Me.FilterIntersectElement(Me.curEle, colZM, True)
                If cgAreaInterElem.colInterZM IsNot Nothing AndAlso cgAreaInterElem.colInterZM.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.脉条肋) Then
                cgAreaInterElem.colInterMTJ = Me.FilterIntersectElement(Me.curEle, colMtj, True)
                If cgAreaInterElem.colInterMTJ IsNot Nothing AndAlso cgAreaInterElem.colInterMTJ.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            ' Either of the two rule values selects the same collection, so having both in arrRule
            ' just filters colDLJC once.
            If arrRule.Contains(ProjectCountRule.CountRuleSet.电梁井侧) _
                OrElse arrRule.Contains(ProjectCountRule.CountRuleSet.电梁井侧块模式) Then
                cgAreaInterElem.colInterDLJC = Me.FilterIntersectElement(Me.curEle, colDLJC, True)
                If cgAreaInterElem.colInterDLJC IsNot Nothing AndAlso cgAreaInterElem.colInterDLJC.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.集水井) Then
                cgAreaInterElem.colInterJSJ = Me.FilterIntersectElement(Me.curEle, colJsj, True)
                If cgAreaInterElem.colInterJSJ IsNot Nothing AndAlso cgAreaInterElem.colInterJSJ.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.井柱梁) Then
                cgAreaInterElem.colInterJCL = Me.FilterIntersectElement(Me.curEle, colJCL, True)
                If cgAreaInterElem.colInterJCL IsNot Nothing AndAlso cgAreaInterElem.colInterJCL.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.天溪井侧) _
                OrElse arrRule.Contains(ProjectCountRule.CountRuleSet.天溪井侧块模式) Then
                cgAreaInterElem.colInterTXJC = Me.FilterIntersectElement(Me.curEle, colTxjc, True)
                If cgAreaInterElem.colInterTXJC IsNot Nothing AndAlso cgAreaInterElem.colInterTXJC.Count > 0 Then
                    isExistInterElem = True
                End If

            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.柱帽) Then
                cgAreaInterElem.colInterZD = Me.FilterIntersectElement(Me.curEle, colZD, True)
                If cgAreaInterElem.colInterZD IsNot Nothing AndAlso cgAreaInterElem.colInterZD.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.设备基础) Then
                cgAreaInterElem.colInterSBJC = Me.FilterIntersectElement(Me.curEle, colSbjc, True)
                If cgAreaInterElem.colInterSBJC IsNot Nothing AndAlso cgAreaInterElem.colInterSBJC.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            '柱 获取构件
            '2015.01.10 添加 相邻暗柱提出框剪构件分析
            If arrRule.Contains(ProjectCountRule.CountRuleSet.暗柱) Then
                ' The 暗柱 rule sets both the RFQ pole list and the colKPole source. The latter is
                ' then merged with colGPole by AddTwoCollection.
                cgAreaInterElem.listInterRFQPole = colRFQPole
                zbInterPoleColl = colKPole
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.砼构造柱) Then
                zbInterGPoleColl = colGPole
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.墙中柱) Then
                zbInterQPoleColl = colQPole
            End If
            ' Builds colInterPole from the 暗柱 and 砼构造柱 sources, then adds the 墙中柱 set through a
            ' second call with Nothing as its partner.
            AddTwoCollection(zbInterPoleColl, zbInterGPoleColl, cgAreaInterElem.colInterPole)
            AddTwoCollection(zbInterQPoleColl, Nothing, cgAreaInterElem.colInterPole)

            ' Order matters here: this assignment replaces colInterPole outright with colPole, so
            ' under 框剪柱 whatever the two AddTwoCollection calls placed there is discarded.
            ' listInterRFQPole is set to colRFQPole, the same value the 暗柱 branch uses.
            If arrRule.Contains(ProjectCountRule.CountRuleSet.框剪柱) Then
                cgAreaInterElem.colInterPole = colPole
                cgAreaInterElem.listInterRFQPole = colRFQPole
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.混凝土墙) Then
                cgAreaInterElem.colInterTWall = colTwall
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.梁) Then
                cgAreaInterElem.colInterGirder = colGirder
                cgAreaInterElem.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.板) Then
                cgAreaInterElem.colInterBoard = colFloor
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.台阶坡道) Then
                cgAreaInterElem.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.井柱梁) Then
                cgAreaInterElem.colInterJCL = colJCL
            End If
            '面积-坑
            If arrRule.Contains(ProjectCountRule.CountRuleSet.坑) Then
                ' The 坑 rule supplies two things: the caller's colLJYParam goes out as a separate
                ' argument, while the class-level colLJY is stored on cgAreaInterElem.
                InterLJYColl = colLJYParam
                cgAreaInterElem.colInterLJY = colLJY
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.圆柱帽) Then
                cgAreaInterElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.圆柱梁) Then
                cgAreaInterElem.colInterYZL = colYZL
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.圆柱墙) Then
                ' 圆柱墙 and 异形柱内偏墙 both feed colInterYZQ through CopyCollection, so the two rules
                ' share one target field.
                CopyCollection(colYZQ, cgAreaInterElem.colInterYZQ)
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.异形柱内偏墙) Then
                CopyCollection(colYZNEQ, cgAreaInterElem.colInterYZQ)
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.圆柱板) Then
                cgAreaInterElem.colInterYZB = colYZB
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.圆台板) Then
                cgAreaInterElem.colInterYZYTB = colYZYTB
                ' Unlike the other whole-collection assignments, these three sets also count
                ' toward isExistInterElem when they have any member.
                If cgAreaInterElem.colInterYZYTB IsNot Nothing AndAlso
            cgAreaInterElem.colInterYZYTB.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.圆台扣板) Then
                cgAreaInterElem.colInterYZKTB = colYZKTB
                If cgAreaInterElem.colInterYZKTB IsNot Nothing AndAlso
            cgAreaInterElem.colInterYZKTB.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.圆柱容台) Then
                cgAreaInterElem.colInterYZLT = colYZLT
                If cgAreaInterElem.colInterYZLT IsNot Nothing AndAlso
            cgAreaInterElem.colInterYZLT.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
        End If
        ' The area is computed only when the column height is above cgHeight and the mode is not
        ' "FromInnerBoard1". Equal heights and that mode skip everything, leaving calcResult
        ' untouched.
        If zcHeight > cgHeight AndAlso CGAreaMethod.mode <> "FromInnerBoard1" Then
            ' xVal and yVal are divided by 1000 for the text, so the "m" in the formula implies
            ' millimetre inputs. For example, 600 and 400 are passed to CTDbl as 0.6 and 0.4.
            calcResult.formula = "柱长[" & CTDbl(xVal / 1000) & "m×" &
                               CTDbl(yVal / 1000) & "m]×周长"
            ' The base value is the rectangle's perimeter in metres. With 600 and 400 this gives
            ' (600 + 400) × 2 / 1000 = 2.
            calcResult.result = (xVal + yVal) * 2 / 1000
            ' The True argument and isExistInterElem travel alongside the collected sets. The
            ' three mode strings come from the CalcMethod arguments rather than the objects
            ' themselves.
            Call CalcPoleCGModule(Me.curEle, cursolid, curFaceArr,
                                  True, isExistInterElem, cgHeight,
                                  mbGirderCondition, CGAddFloorMethod.mode,
                                  CGSplitMethod.mode,
                                  CGAreaMethod.mode,
                                  cgAreaInterElem, InterLJYColl, countItem, calcResult, listQZMsg, characteristic)
        End If
    End Sub
#End Region

#Region "q型矩形柱拟斜情况"
    ''' <summary>
    ''' Follows the same collection steps as CalcQZRectCGYSArea but hands off to CalcPoleCGModule1,
    ''' which takes no note collection. Here the height is compared against the class-level
    ''' CGCondition rather than against cgHeight, and cgHeight is only forwarded.
    ''' </summary>
    Private Sub CalcQZrectCGYXArea(ByVal elem As Element,
                                        ByVal cursolid As Solid,
                                        ByVal curFaceArr As FaceArray,
                                        ByVal xVal As Double,
                                        ByVal yVal As Double,
                                        ByVal zcHeight As Double,
                                        ByVal arrRule As ArrayList,
                                        ByVal cgHeight As Double,
                                        ByVal CGAreaMethod As CptLib.CalcMethod,
                                        ByVal CGAddFloorMethod As CptLib.CalcMethod,
                                        ByVal CGSplitMethod As CptLib.CalcMethod,
                                        ByVal mbGirderCondition As Double,
                                        ByVal colLJYParam As Collection,
                                        ByRef calcResult As CptLib.CalcResult,
                                        countItem As String,
                                        ByVal characteristic As String)
        '相交元素
        Dim cgAreaInterElem As New PoleAreaInterElem
        ' Set in the same way as in CalcQZRectCGYSArea: only the filtered sets and the 圆台板, 圆台扣板
        ' and 圆柱容台 sets can make it True.
        Dim isExistInterElem As Boolean = False
        Dim zbInterPoleColl As Collection
        Dim zbInterQPoleColl As Collection
        Dim zbInterGPoleColl As Collection

        ' Remains Nothing unless 坑 is among the rules.
        Dim InterLJYColl As Collection = Nothing
        ' A Nothing or empty arrRule leaves cgAreaInterElem at its defaults, but the threshold
        ' test below still decides whether calcResult is written.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ProjectCountRule.CountRuleSet.柱墙面) Then
                cgAreaInterElem.colInterZM = Me.FilterIntersectElement(Me.curEle, colZM, True)
                If cgAreaInterElem.colInterZM IsNot Nothing AndAlso cgAreaInterElem.colInterZM.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.脉条肋) Then
                cgAreaInterElem.colInterMTJ = Me.FilterIntersectElement(Me.curEle, colMtj, True)
                If cgAreaInterElem.colInterMTJ IsNot Nothing AndAlso cgAreaInterElem.colInterMTJ.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.电梁井侧) _
                OrElse arrRule.Contains(ProjectCountRule.CountRuleSet.电梁井侧块模式) Then
                cgAreaInterElem.colInterDLJC = Me.FilterIntersectElement(Me.curEle, colDLJC, True)
                If cgAreaInterElem.colInterDLJC IsNot Nothing AndAlso cgAreaInterElem.colInterDLJC.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.集水井) Then
                cgAreaInterElem.colInterJSJ = Me.FilterIntersectElement(Me.curEle, colJsj, True)
                If cgAreaInterElem.colInterJSJ IsNot Nothing AndAlso cgAreaInterElem.colInterJSJ.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.井柱梁) Then
                cgAreaInterElem.colInterJCL = Me.FilterIntersectElement(Me.curEle, colJCL, True)
                If cgAreaInterElem.colInterJCL IsNot Nothing AndAlso cgAreaInterElem.colInterJCL.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.天溪井侧) _
                OrElse arrRule.Contains(ProjectCountRule.CountRuleSet.天溪井侧块模式) Then
                cgAreaInterElem.colInterTXJC = Me.FilterIntersectElement(Me.curEle, colTxjc, True)
                If cgAreaInterElem.colInterTXJC IsNot Nothing AndAlso cgAreaInterElem.colInterTXJC.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.柱帽) Then
                cgAreaInterElem.colInterZD = Me.FilterIntersectElement(Me.curEle, colZD, True)
                If cgAreaInterElem.colInterZD IsNot Nothing AndAlso cgAreaInterElem.colInterZD.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.设备基础) Then
                cgAreaInterElem.colInterSBJC = Me.FilterIntersectElement(Me.curEle, colSbjc, True)
                If cgAreaInterElem.colInterSBJC IsNot Nothing AndAlso cgAreaInterElem.colInterSBJC.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            '柱 获取构件
            '2015.01.10 添加 相邻暗柱提出框剪构件分析
            If arrRule.Contains(ProjectCountRule.CountRuleSet.暗柱) Then
                cgAreaInterElem.listInterRFQPole = colRFQPole
                zbInterPoleColl = colKPole
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.砼构造柱) Then
                zbInterGPoleColl = colGPole
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.墙中柱) Then
                zbInterQPoleColl = colQPole
            End If
            ' colInterPole receives the 暗柱 and 砼构造柱 sources, then the 墙中柱 set. Any of these is
            ' Nothing when its rule is absent.
            AddTwoCollection(zbInterPoleColl, zbInterGPoleColl, cgAreaInterElem.colInterPole)
            AddTwoCollection(zbInterQPoleColl, Nothing, cgAreaInterElem.colInterPole)

            ' Coming after the merge, this replaces colInterPole with colPole whenever 框剪柱 is
            ' present.
            If arrRule.Contains(ProjectCountRule.CountRuleSet.框剪柱) Then
                cgAreaInterElem.colInterPole = colPole
                cgAreaInterElem.listInterRFQPole = colRFQPole
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.混凝土墙) Then
                cgAreaInterElem.colInterTWall = colTwall
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.梁) Then
                cgAreaInterElem.colInterGirder = colGirder
                cgAreaInterElem.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.板) Then
                cgAreaInterElem.colInterBoard = colFloor
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.台阶坡道) Then
                cgAreaInterElem.colInterStairsLanding = colStairsLanding
            End If
            '面积-坑
            If arrRule.Contains(ProjectCountRule.CountRuleSet.坑) Then
                ' The caller's colLJYParam becomes a separate argument, while colLJY is stored on
                ' cgAreaInterElem.
                InterLJYColl = colLJYParam
                cgAreaInterElem.colInterLJY = colLJY
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.圆柱帽) Then
                cgAreaInterElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.圆柱梁) Then
                cgAreaInterElem.colInterYZL = colYZL
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.圆柱墙) Then
                ' This and the 异形柱内偏墙 branch both write to colInterYZQ via CopyCollection.
                CopyCollection(colYZQ, cgAreaInterElem.colInterYZQ)
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.异形柱内偏墙) Then
                CopyCollection(colYZNEQ, cgAreaInterElem.colInterYZQ)
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.圆柱板) Then
                cgAreaInterElem.colInterYZB = colYZB
            End If
            ' These three whole-collection branches are the only unfiltered ones that can raise
            ' isExistInterElem.
            If arrRule.Contains(ProjectCountRule.CountRuleSet.圆台板) Then
                cgAreaInterElem.colInterYZYTB = colYZYTB
                If cgAreaInterElem.colInterYZYTB IsNot Nothing AndAlso
            cgAreaInterElem.colInterYZYTB.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.圆台扣板) Then
                cgAreaInterElem.colInterYZKTB = colYZKTB
                If cgAreaInterElem.colInterYZKTB IsNot Nothing AndAlso
            cgAreaInterElem.colInterYZKTB.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
            If arrRule.Contains(ProjectCountRule.CountRuleSet.圆柱容台) Then
                cgAreaInterElem.colInterYZLT = colYZLT
                If cgAreaInterElem.colInterYZLT IsNot Nothing AndAlso
            cgAreaInterElem.colInterYZLT.Count > 0 Then
                    isExistInterElem = True
                End If
            End If
        End If
        ' Nothing is written when zcHeight is not above CGCondition or when the mode is
        ' "FromInnerBoard1".
        If zcHeight > CGCondition AndAlso CGAreaMethod.mode <> "FromInnerBoard1" Then
            ' The dimensions appear in metres, e.g. 500 and 300 become 0.5 and 0.3.
            calcResult.formula = "柱长[" & CTDbl(xVal / 1000) & "m×" &
                               CTDbl(yVal / 1000) & "m]×周长"
            ' The perimeter in metres: with 500 and 300, (500 + 300) × 2 / 1000 = 1.6.
            calcResult.result = (xVal + yVal) * 2 / 1000
            ' Receives the same arguments as CalcPoleCGModule in the other routine, except that no
            ' note collection is passed.
            Call CalcPoleCGModule1(Me.curEle, cursolid, curFaceArr,
                                  True, isExistInterElem, cgHeight,
                                  mbGirderCondition, CGAddFloorMethod.mode,
                                  CGSplitMethod.mode,
                                  CGAreaMethod.mode,
                                  cgAreaInterElem, InterLJYColl, countItem, calcResult, characteristic)
        End If
    End Sub
#End Region
End Class
