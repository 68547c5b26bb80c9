' Works out the rectangular constructional-column quantity and hands the detailed work to a shared
' module. Each of the two subs reads the rule list, collects the neighbouring element groups the
' rules name, and records whether any of them actually meets the column. If the height test passes
' and the area mode is not the excluded one, it writes a perimeter formula and value into
' calcResult and passes everything to CalcGZZCGModule or CalcGZZCGModule1. The subs differ only in
' the threshold they test, the module they call, and whether a cache collection is passed.
Imports System.Text
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CptLib
Imports CptLib.CLSScale
Imports CptLib.EWDrawClass
Imports CptLib.frmEwCommand
Imports CptLib.frmEwCoordinate
Imports CPTCalc.StringData
Imports CptLib.Export


Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "决定连接关系的构件集合"


#End Region

#Region "构造墙体柱设置"

    ''' <summary>
    ''' 构造柱面积计算
    ''' </summary>
    Private Sub CalcGZZRectCGYSArea(ByVal elem As Element, ByVal Cursolid As Solid, ByVal curFaceArr As FaceArray, ByVal xVal As Double, ByVal yVal As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal cgHeight As Double, ByVal CGAreaMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod, ByVal mbGirderCondition As Double, ByVal colLJYParam As Collection, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)

        ' Holds one collection per neighbouring element category; only the categories whose rule
        ' string appears in arrRule are filled, and the rest stay as the PoleAreaInterElem
        ' constructor leaves them.
        Dim curAreaInterElem As New PoleAreaInterElem

        ' Becomes True once any filtered category, or any of the last three YZ categories, holds
        ' at least one element; an empty or null result leaves it unchanged.
        Dim isOpenIntersection As Boolean = False

        Dim IscreateHAlf As Boolean = False
        Dim collinterHalf As Collection = Nothing
        ' Starts empty on every call and is passed only to CalcGZZCGModule, so nothing cached
        ' carries over between columns through this variable.
        Dim colsubCachePole As Collection = New Collection

        '获取相交的构件
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then

            ' Each filtered category runs its class-level collection through
            ' FilterIntersectElement against Me.curEle, not the elem argument, so the current
            ' column must already be set on the instance before this sub runs.
            If arrRule.Contains(StringTable.GetString(10960)) Then
                curAreaInterElem.colInterZM = FilterIntersectElement(Me.curEle, Me.colZM, True)
                If Not curAreaInterElem.colInterZM Is Nothing AndAlso curAreaInterElem.colInterZM.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(7636)) Then
                curAreaInterElem.colInterZD = FilterIntersectElement(Me.curEle, Me.colZD, True)
                If Not curAreaInterElem.colInterZD Is Nothing AndAlso curAreaInterElem.colInterZD.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(7518)) Then
                curAreaInterElem.colInterMTJ = FilterIntersectElement(Me.curEle, Me.colMtj, True)
                If Not curAreaInterElem.colInterMTJ Is Nothing AndAlso curAreaInterElem.colInterMTJ.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If
            ' Either of two rule strings selects this category, so a rule list containing both
            ' still filters it only once.
            If arrRule.Contains(StringTable.GetString(7532)) OrElse arrRule.Contains(StringTable.GetString(7556)) Then
                curAreaInterElem.colInterDLJC = FilterIntersectElement(Me.curEle, Me.colDLJC, True)
                If Not curAreaInterElem.colInterDLJC Is Nothing AndAlso curAreaInterElem.colInterDLJC.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(10946)) Then
                curAreaInterElem.colInterSBJC = FilterIntersectElement(Me.curEle, Me.colSbjc, True)
                If Not curAreaInterElem.colInterSBJC Is Nothing AndAlso curAreaInterElem.colInterSBJC.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(7614)) Then
                curAreaInterElem.colInterJCL = FilterIntersectElement(Me.curEle, Me.colJCL, True)
                If Not curAreaInterElem.colInterJCL Is Nothing AndAlso curAreaInterElem.colInterJCL.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(7480)) OrElse arrRule.Contains(StringTable.GetString(7504)) Then
                curAreaInterElem.colInterTXJC = FilterIntersectElement(Me.curEle, Me.colTxjc, True)
                If Not curAreaInterElem.colInterTXJC Is Nothing AndAlso curAreaInterElem.colInterTXJC.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If

            ' From here on, the categories are handed over whole, with no intersection filtering.
            ' Except for the three YZ groups at the end, they do not affect isOpenIntersection.
            If arrRule.Contains(StringTable.GetString(4652)) Then
                curAreaInterElem.colInterPole = Me.colPole
                curAreaInterElem.listInterRFQPole = Me.colRFQPole
            End If
            If arrRule.Contains(StringTable.GetString(4660)) Then
                curAreaInterElem.colInterTWall = Me.colTwall
            End If
            If arrRule.Contains(StringTable.GetString(4710)) Then
                curAreaInterElem.colinterQwall = Me.colQwall
            End If
            If arrRule.Contains(StringTable.GetString(4702)) Then
                curAreaInterElem.colInterGirder = Me.colGirder
                curAreaInterElem.listInterRFQGirder = Me.colRFQGirder
            End If
            If arrRule.Contains(StringTable.GetString(4678)) Then
                curAreaInterElem.colInterBoard = Me.colFloor
            End If

            If arrRule.Contains(StringTable.GetString(12894)) Then
                curAreaInterElem.colInterStairsLanding = Me.colStairsLanding
            End If
            ' This rule also turns on IscreateHAlf, so the module can treat this category
            ' differently from the others.
            If arrRule.Contains(StringTable.GetString(5282)) Then
                IscreateHAlf = True
                curAreaInterElem.colInterMCD = Me.colMCD
            End If
            If arrRule.Contains(StringTable.GetString(11030)) Then
                curAreaInterElem.colInterYZZ = Me.colYZZ
            End If

            If arrRule.Contains(StringTable.GetString(11042)) Then
                curAreaInterElem.colInterYZL = Me.colYZL
            End If


            ' Both this rule and the next copy into the same colInterYZQ target, so when both are
            ' present the module sees the two source collections through one field.
            If arrRule.Contains(StringTable.GetString(11054)) Then
                CopyCollection(Me.colYZQ, curAreaInterElem.colInterYZQ)
            End If

            If arrRule.Contains(StringTable.GetString(11066)) Then
                CopyCollection(Me.colYZNEQ, curAreaInterElem.colInterYZQ)
            End If

            If arrRule.Contains(StringTable.GetString(11082)) Then
                curAreaInterElem.colInterYZB = Me.colYZB
            End If

            ' These last three categories are not filtered, yet a non-empty collection still turns
            ' isOpenIntersection on, exactly as a filtered hit would.
            If arrRule.Contains(StringTable.GetString(11094)) Then
                curAreaInterElem.colInterYZYTB = Me.colYZYTB

                If Not curAreaInterElem.colInterYZYTB Is Nothing AndAlso curAreaInterElem.colInterYZYTB.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If

            If arrRule.Contains(StringTable.GetString(11110)) Then
                curAreaInterElem.colInterYZKTB = Me.colYZKTB
                If Not curAreaInterElem.colInterYZKTB Is Nothing AndAlso curAreaInterElem.colInterYZKTB.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If

            If arrRule.Contains(StringTable.GetString(11126)) Then
                curAreaInterElem.colInterYZLT = Me.colYZLT
                If Not curAreaInterElem.colInterYZLT Is Nothing AndAlso curAreaInterElem.colInterYZLT.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If
        End If



        ' The result is produced only when the column height exceeds the cgHeight threshold;
        ' otherwise calcResult is returned exactly as the caller passed it.
        If zcHeight > cgHeight Then
            ' The area method whose mode equals string 11608 skips the calculation entirely,
            ' leaving calcResult untouched.
            If CGAreaMethod.mode <> StringTable.GetString(11608) Then
                ' Builds the displayed formula from the two side lengths divided by 1000, placed
                ' between fixed text pieces from the string table.
                calcResult.formula = StringTable.GetString(13392) _
                                & CTDbl(xVal / 1000) _
                                & StringTable.GetString(13634) _
                                & CTDbl(yVal / 1000) _
                                & StringTable.GetString(27924)

                ' The result is twice the sum of the sides, divided by 1000. For example, xVal =
                ' 240 and yVal = 370 give (240 + 370) × 2 / 1000 = 1.22.
                calcResult.result = (xVal + yVal) * 2 / 1000

                ' The formula and result are filled in before this call, so the module receives
                ' them already set in calcResult. The literal 0 fills the position after cgHeight.
                CalcGZZCGModule(Me.curEle, Cursolid, curFaceArr, isOpenIntersection, IscreateHAlf, cgHeight, 0, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode, curAreaInterElem, collinterHalf, countItem, calcResult, colsubCachePole, characteristic)
            End If
        End If

        Exit Sub


    End Sub

    ''' <summary>
    ''' 构造柱面积计算
    ''' </summary>
    Private Sub CalcGZZrectCGYXArea(ByVal elem As Element, ByVal Cursolid As Solid, ByVal curFaceArr As FaceArray, ByVal xVal As Double, ByVal yVal As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal cgHeight As Double, ByVal CGAreaMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod, ByVal mbGirderCondition As Double, ByVal colLJYParam As Collection, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)

        ' Starts a fresh PoleAreaInterElem for this call, built exactly as in CalcGZZRectCGYSArea.
        Dim curAreaInterElem As New PoleAreaInterElem

        ' Set under the same rules as in the first sub: a non-empty filtered category or a
        ' non-empty YZ collection turns it on.
        Dim isOpenIntersection As Boolean = False

        Dim IscreateHAlf As Boolean = False
        Dim collinterHalf As Collection = Nothing

        '获取相交的构件
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then

            ' Same rule-to-category mapping as the first sub, so a rule added in one should be
            ' added to the other to keep them matching.
            If arrRule.Contains(StringTable.GetString(10960)) Then
                curAreaInterElem.colInterZM = FilterIntersectElement(Me.curEle, Me.colZM, True)
                If Not curAreaInterElem.colInterZM Is Nothing AndAlso curAreaInterElem.colInterZM.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(7636)) Then
                curAreaInterElem.colInterZD = FilterIntersectElement(Me.curEle, Me.colZD, True)
                If Not curAreaInterElem.colInterZD Is Nothing AndAlso curAreaInterElem.colInterZD.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(7518)) Then
                curAreaInterElem.colInterMTJ = FilterIntersectElement(Me.curEle, Me.colMtj, True)
                If Not curAreaInterElem.colInterMTJ Is Nothing AndAlso curAreaInterElem.colInterMTJ.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(7532)) OrElse arrRule.Contains(StringTable.GetString(7556)) Then
                curAreaInterElem.colInterDLJC = FilterIntersectElement(Me.curEle, Me.colDLJC, True)
                If Not curAreaInterElem.colInterDLJC Is Nothing AndAlso curAreaInterElem.colInterDLJC.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(10946)) Then
                curAreaInterElem.colInterSBJC = FilterIntersectElement(Me.curEle, Me.colSbjc, True)
                If Not curAreaInterElem.colInterSBJC Is Nothing AndAlso curAreaInterElem.colInterSBJC.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(7614)) Then
                curAreaInterElem.colInterJCL = FilterIntersectElement(Me.curEle, Me.colJCL, True)
                If Not curAreaInterElem.colInterJCL Is Nothing AndAlso curAreaInterElem.colInterJCL.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If
            If arrRule.Contains(StringTable.GetString(7480)) OrElse arrRule.Contains(StringTable.GetString(7504)) Then
                curAreaInterElem.colInterTXJC = FilterIntersectElement(Me.curEle, Me.colTxjc, True)
                If Not curAreaInterElem.colInterTXJC Is Nothing AndAlso curAreaInterElem.colInterTXJC.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If

            If arrRule.Contains(StringTable.GetString(4652)) Then
                curAreaInterElem.colInterPole = Me.colPole
                curAreaInterElem.listInterRFQPole = Me.colRFQPole
            End If
            If arrRule.Contains(StringTable.GetString(4660)) Then
                curAreaInterElem.colInterTWall = Me.colTwall
            End If
            If arrRule.Contains(StringTable.GetString(4710)) Then
                curAreaInterElem.colinterQwall = Me.colQwall
            End If
            If arrRule.Contains(StringTable.GetString(4702)) Then
                curAreaInterElem.colInterGirder = Me.colGirder
                curAreaInterElem.listInterRFQGirder = Me.colRFQGirder
            End If
            If arrRule.Contains(StringTable.GetString(4678)) Then
                curAreaInterElem.colInterBoard = Me.colFloor
            End If

            If arrRule.Contains(StringTable.GetString(12894)) Then
                curAreaInterElem.colInterStairsLanding = Me.colStairsLanding
            End If
            If arrRule.Contains(StringTable.GetString(5282)) Then
                IscreateHAlf = True
                curAreaInterElem.colInterMCD = Me.colMCD
            End If
            If arrRule.Contains(StringTable.GetString(11030)) Then
                curAreaInterElem.colInterYZZ = Me.colYZZ
            End If

            If arrRule.Contains(StringTable.GetString(11042)) Then
                curAreaInterElem.colInterYZL = Me.colYZL
            End If


            If arrRule.Contains(StringTable.GetString(11054)) Then
                ' As in the first sub, this rule and the one after it both copy into colInterYZQ.
                CopyCollection(Me.colYZQ, curAreaInterElem.colInterYZQ)
            End If

            If arrRule.Contains(StringTable.GetString(11066)) Then
                CopyCollection(Me.colYZNEQ, curAreaInterElem.colInterYZQ)
            End If

            If arrRule.Contains(StringTable.GetString(11082)) Then
                curAreaInterElem.colInterYZB = Me.colYZB
            End If

            If arrRule.Contains(StringTable.GetString(11094)) Then
                curAreaInterElem.colInterYZYTB = Me.colYZYTB

                If Not curAreaInterElem.colInterYZYTB Is Nothing AndAlso curAreaInterElem.colInterYZYTB.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If

            If arrRule.Contains(StringTable.GetString(11110)) Then
                curAreaInterElem.colInterYZKTB = Me.colYZKTB
                If Not curAreaInterElem.colInterYZKTB Is Nothing AndAlso curAreaInterElem.colInterYZKTB.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If

            If arrRule.Contains(StringTable.GetString(11126)) Then
                curAreaInterElem.colInterYZLT = Me.colYZLT
                If Not curAreaInterElem.colInterYZLT Is Nothing AndAlso curAreaInterElem.colInterYZLT.Count > 0 Then
                    isOpenIntersection = True
                End If
            End If
        End If

        ' Unlike the first sub, the threshold here is CGCondition rather than the cgHeight
        ' argument, although cgHeight is still what gets passed to the module.
        If zcHeight > CGCondition Then
            If CGAreaMethod.mode <> StringTable.GetString(11608) Then
                calcResult.formula = StringTable.GetString(13392) _
                                & CTDbl(xVal / 1000) _
                                & StringTable.GetString(13634) _
                                & CTDbl(yVal / 1000) _
                                & StringTable.GetString(27924)

                ' Same perimeter value as the first sub: sides of 240 and 240 give (240 + 240) × 2
                ' / 1000 = 0.96.
                calcResult.result = (xVal + yVal) * 2 / 1000
                ' Calls CalcGZZCGModule1, which takes no cache collection. Otherwise the arguments
                ' are the same as in the first sub, including the Nothing collinterHalf and the
                ' literal 0.
                CalcGZZCGModule1(Me.curEle, Cursolid, curFaceArr, isOpenIntersection, IscreateHAlf, cgHeight, 0, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode, curAreaInterElem, collinterHalf, countItem, calcResult, characteristic)
            End If
        End If


    End Sub


#End Region

End Class
