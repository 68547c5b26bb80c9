' Computes a volume for the element held in the class field curEle and writes it into a CalcResult
' as a number in cubic metres, a text formula and appended remarks. CalcQTZVol first reads the
' rule list to decide which neighbouring-element collections, all kept as class state, take part
' in deductions. It then takes one of three paths: the Revit solid's own volume, a section area
' times height, or a section area times a net height that comes from GetPoleWallVolume and
' GetPoleBoardAver. Each path subtracts its own deduction volumes, and GetDedectionsCheckContent
' runs last on the shared colInterNone collection. Class fields such as curEle, CurGraphy,
' strAreaType and height must be set before the call.
Imports Autodesk.Revit.DB
Imports CadLib
Imports RevitLib
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports System.Collections.ObjectModel
Imports System.Collections.Generic
Imports CptLib
Imports btFy13pd5uf4WC4h18

Partial Public Class PoleClass
    Inherits BaseGraphy

#Region "类变量定义--------"
    
#End Region

    ''' <summary>
    ''' calcResult is passed ByRef and changed in place: formula and result are overwritten on every
    ''' path, while remark is only ever appended to, so text from earlier calls is kept. curSolid
    ''' supplies the geometry for the solid-volume path and for GetPoleSubVol. countItem is passed
    ''' through to the deduction helpers.
    ''' </summary>
    Private Sub CalcQTZVol(ByVal elem As Element, ByVal curSolid As Solid, ByVal zcHeight As Double, ByVal arrRule As ArrayList,
                           ByVal isAmountByTexture As Boolean, ByVal isAmountByShape As Boolean, ByRef calcResult As CptLib.CalcResult, countItem As String)
        ' Holds the per-category neighbour collections that the deduction helpers read; any
        ' category whose rule is absent stays at the default from PoleVolInterElem.
        Dim interInstance As New PoleVolInterElem()
        ' Set to True only when a FilterIntersectElement call below returns a non-empty
        ' collection; it selects the second calculation path.
        Dim isInterService = False
        ' Nothing in this method sets this to True, so GetPoleSubVol always receives False from
        ' here.
        Dim isMeetService = False
        ' Shared sink handed to the volume helpers and finally to GetDedectionsCheckContent, which
        ' reports on whatever the helpers placed in it.
        Dim colInterNone As New Collection


        ' With a Nothing or empty rule list no category is enabled, isInterService stays False,
        ' and the helpers see only the defaults of interInstance.
        If arrRule IsNot Nothing Then
            If arrRule.Count > 0 Then
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(10960)) Then
                    ' Keeps only the members of colZM that intersect curEle, and raises
                    ' isInterService when at least one does; the blocks that follow repeat this
                    ' for the other filtered categories.
                    interInstance.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If interInstance.colInterZM IsNot Nothing Then If interInstance.colInterZM.Count > 0 Then isInterService = True
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7636)) Then
                    interInstance.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If interInstance.colInterZD IsNot Nothing Then If interInstance.colInterZD.Count > 0 Then isInterService = True
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7518)) Then
                    interInstance.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If interInstance.colInterMTJ IsNot Nothing Then If interInstance.colInterMTJ.Count > 0 Then isInterService = True
                End If
                ' Either of two rule entries enables the same colDLJC filtering, so having both
                ' entries filters only once.
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7532)) OrElse arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7556)) Then
                    interInstance.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If interInstance.colInterDLJC IsNot Nothing Then If interInstance.colInterDLJC.Count > 0 Then isInterService = True
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(10946)) Then
                    interInstance.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                    If interInstance.colInterSBJC IsNot Nothing Then If interInstance.colInterSBJC.Count > 0 Then isInterService = True
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7614)) Then
                    interInstance.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If interInstance.colInterJCL IsNot Nothing Then If interInstance.colInterJCL.Count > 0 Then isInterService = True
                End If

                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7602)) Then
                    interInstance.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                    If interInstance.colInterJSJ IsNot Nothing Then If interInstance.colInterJSJ.Count > 0 Then isInterService = True
                End If

                ' As with colDLJC above, two different rule entries lead to the single colTxjc
                ' filter.
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7480)) OrElse arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(7504)) Then
                    interInstance.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                    If interInstance.colInterTXJC IsNot Nothing Then If interInstance.colInterTXJC.Count > 0 Then isInterService = True
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4652)) Then
                    ' From here on whole class collections are assigned without intersection
                    ' filtering, and these assignments never change isInterService.
                    interInstance.colInterPole = colPole

                    interInstance.colInterQTPole = colQTPole
                End If

                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then
                    interInstance.colInterBoard = colFloor
                End If

                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4660)) Then
                    interInstance.colInterTWall = colTwall
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4702)) Then
                    interInstance.colInterGirder = colGirder
                    ' The same rule entry enables two girder collections together.
                    interInstance.listInterRFQGirder = colRFQGirder
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(4690)) Then
                    interInstance.colInterMCD = colMCD
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(29280)) Then
                    interInstance.colInterQL = colQl
                End If
                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(15640)) Then interInstance.colInterGL = colGl

                If arrRule.Contains(kgbOBx7BanbFa22Hp9.ol99ukmDA(15650)) Then interInstance.colInterYD = colYD
            End If
        End If

        '当取数方式为纹理时，按显示的纹理取值
        If isAmountByTexture Then
            ' Reads a parameter value of curEle; it is appended with its separator only when it is
            ' non-Nothing and non-empty, so blank values leave the remark unchanged.
            Dim strTexture = RevitLib.RevitDBOClass.GetProperValue(curEle, PubModule.m_doc, kgbOBx7BanbFa22Hp9.ol99ukmDA(4556))
            If strTexture IsNot Nothing Then
                If strTexture.Length > 0 Then calcResult.remark &= strTexture & kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
            End If
        End If
        ' The first path, taken whenever IsUD returns False, ignores strAreaType and measures the
        ' solid itself.
        If IsUD(PubModule.m_doc, curEle, CurGraphy) = False Then
            If isAmountByShape Then calcResult.remark &= kgbOBx7BanbFa22Hp9.ol99ukmDA(29290)

            ' Revit returns Volume in cubic feet; multiplying by 304.8 three times converts it to
            ' cubic millimetres, e.g. 1 ft³ becomes 28,316,846.592 mm³.
            Dim result As Double = curSolid.Volume * 304.8 * 304.8 * 304.8

            ' Dividing by 1000 three times turns mm³ into m³, so 28,316,846.592 mm³ is shown and
            ' stored as about 0.0283 m³.
            calcResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(28232) + CTDbl(result / 1000 / 1000 / 1000) + kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
            calcResult.result = result / 1000 / 1000 / 1000
            ' GetPoleSubVol returns each category's overlap in cubic millimetres, which is why
            ' every field below is divided by 1000 three times.
            Dim interVol = GetPoleSubVol(curSolid, isMeetService, interInstance, colInterNone, countItem)

            ' Lists every deduction category in the formula text, including ones that are zero.
            calcResult.formula &= kgbOBx7BanbFa22Hp9.ol99ukmDA(11170) & CTDbl(interVol.InterYZZVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11186) & CTDbl(interVol.InterYZLVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11202) & CTDbl(interVol.InterYZQVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11218) & CTDbl(interVol.InterYZNEQVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11256) & CTDbl(interVol.InterYZBVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11272) & CTDbl(interVol.InterYZYTBVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11292) & CTDbl(interVol.InterYZKTBVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11312) & CTDbl(interVol.InterYZLTVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11330) & CTDbl(interVol.InterXGVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7728) & CTDbl(interVol.InterZDVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7692) & CTDbl(interVol.InterMTJVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7710) & CTDbl(interVol.InterDLJCVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7786) & CTDbl(interVol.InterTXJCVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7770) & CTDbl(interVol.InterJCLVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7754) & CTDbl(interVol.InterJSJVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11238) & CTDbl(interVol.InterSBJCVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11344) & CTDbl(interVol.InterZMVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7742) & CTDbl(interVol.InterPoleVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(29300) & CTDbl(interVol.InterQTPoleVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5534) & CTDbl(interVol.InterTWallVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) & CTDbl(interVol.InterGirderVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) & CTDbl(interVol.InterRFQGirderVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7860) & CTDbl(interVol.InterBoardVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(13524) & CTDbl(interVol.InterMCDVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(13540) & CTDbl(interVol.InterQLVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(29316) & CTDbl(interVol.InterGLVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(29330) & CTDbl(interVol.InterYDVol / 1000 / 1000 / 1000)
            ' Subtracts the summed deductions, converted from mm³ to m³, from the gross volume in
            ' one step.
            calcResult.result -= (interVol.InterYZZVol + interVol.InterYZLVol + interVol.InterYZQVol + interVol.InterYZNEQVol + interVol.InterYZBVol + interVol.InterYZYTBVol + interVol.InterYZKTBVol + interVol.InterYZLTVol + interVol.InterXGVol + interVol.InterZDVol + interVol.InterZMVol + interVol.InterPoleVol + interVol.InterQTPoleVol + interVol.InterMTJVol + interVol.InterDLJCVol + interVol.InterTWallVol + interVol.InterGirderVol + interVol.InterBoardVol + interVol.InterMCDVol + interVol.InterQLVol + interVol.InterTXJCVol + interVol.InterJCLVol + interVol.InterJSJVol + interVol.InterGLVol + interVol.InterYDVol + interVol.InterSBJCVol) / 1000 / 1000 / 1000
        ElseIf isInterService = True Then
            Dim sTempArea As Double, lgHeight As Double, IsCalcCircleHeight As Double, intervol As PoleVolInfo
            Select Case strAreaType
                Case kgbOBx7BanbFa22Hp9.ol99ukmDA(13368)
                    sTempArea = 0
                    Dim sTempHeight As Double = 0
                    ' CalcArea fills sTempArea and sTempHeight with the two side lengths in
                    ' millimetres; they are multiplied together and also used for the perimeter.
                    CalcArea(CurGraphy, sTempArea, sTempHeight, 0)
                    Dim S As String, l As Double
                    If isAmountByShape Then
                        S = kgbOBx7BanbFa22Hp9.ol99ukmDA(29344)
                        ' Perimeter in metres, e.g. sides 400 and 600 mm give (400 + 600) * 2 /
                        ' 1000 = 2.
                        l = (sTempArea + sTempHeight) * 2 / 1000
                        calcResult.remark &= kgbOBx7BanbFa22Hp9.ol99ukmDA(29362)
                        GetLenInstanceRemark(S, floorParam.calcCondition, l, calcResult.remark)
                    End If
                    calcResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(13392) + CTDbl(sTempArea / 1000) + kgbOBx7BanbFa22Hp9.ol99ukmDA(13406) + CTDbl(sTempHeight / 1000) + kgbOBx7BanbFa22Hp9.ol99ukmDA(13424) + CTDbl(height / 1000) + kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                    ' With sides 400 and 600 mm and height 3000 mm: 400 * 600 * 3000 / 1e9 = 0.72
                    ' m³.
                    calcResult.result = sTempArea * sTempHeight * height / 1000 / 1000 / 1000
                Case kgbOBx7BanbFa22Hp9.ol99ukmDA(13376)
                    If isAmountByShape Then calcResult.remark &= kgbOBx7BanbFa22Hp9.ol99ukmDA(29290)
                    ' Recovers a radius from the stored plan area, e.g. an area of 785,398 mm²
                    ' gives a radius of about 500 mm.
                    IsCalcCircleHeight = Math.Abs(Math.Sqrt(CurGraphy.CalcArea / (3.141592653589793)))
                    calcResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(13440) + CTDbl(IsCalcCircleHeight / 1000) + kgbOBx7BanbFa22Hp9.ol99ukmDA(13454) + CTDbl(IsCalcCircleHeight / 1000) + kgbOBx7BanbFa22Hp9.ol99ukmDA(13472) + CTDbl(height / 1000) + kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                    ' Uses 3.14 as the constant, so radius 500 and height 3000 give 500 * 500 *
                    ' 3.14 * 3000 / 1e9 = 2.355 m³.
                    calcResult.result = IsCalcCircleHeight * IsCalcCircleHeight * 3.14 * height / 1000 / 1000 / 1000
                Case kgbOBx7BanbFa22Hp9.ol99ukmDA(13384)
                    If isAmountByShape Then calcResult.remark &= kgbOBx7BanbFa22Hp9.ol99ukmDA(29290)
                    ' CalcArea is taken directly as a plan area in mm², so dividing by 1000 twice
                    ' gives m².
                    lgHeight = CurGraphy.CalcArea
                    calcResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(13502) + CTDbl(lgHeight / 1000 / 1000) + kgbOBx7BanbFa22Hp9.ol99ukmDA(13424) + CTDbl(height / 1000) + kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                    calcResult.result = lgHeight * height / 1000 / 1000 / 1000
                Case Else
                    ' An unrecognised area type sets a result of 0; the deductions below are still
                    ' subtracted, which can take the result below zero.
                    calcResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(13518)
                    calcResult.result = 0
            End Select
            intervol = GetPoleSubVol(curSolid, isMeetService, interInstance, colInterNone, countItem)
            calcResult.formula &= kgbOBx7BanbFa22Hp9.ol99ukmDA(11170) & CTDbl(intervol.InterYZZVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11186) & CTDbl(intervol.InterYZLVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11202) & CTDbl(intervol.InterYZQVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11218) & CTDbl(intervol.InterYZNEQVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11256) & CTDbl(intervol.InterYZBVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11272) & CTDbl(intervol.InterYZYTBVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11292) & CTDbl(intervol.InterYZKTBVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11312) & CTDbl(intervol.InterYZLTVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11330) & CTDbl(intervol.InterXGVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7728) & CTDbl(intervol.InterZDVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7692) & CTDbl(intervol.InterMTJVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7710) & CTDbl(intervol.InterDLJCVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7786) & CTDbl(intervol.InterTXJCVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7770) & CTDbl(intervol.InterJCLVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7754) & CTDbl(intervol.InterJSJVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11238) & CTDbl(intervol.InterSBJCVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(11344) & CTDbl(intervol.InterZMVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7742) & CTDbl(intervol.InterPoleVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(29300) & CTDbl(intervol.InterQTPoleVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(5534) & CTDbl(intervol.InterTWallVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) & CTDbl(intervol.InterGirderVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) & CTDbl(intervol.InterRFQGirderVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(7860) & CTDbl(intervol.InterBoardVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(13524) & CTDbl(intervol.InterMCDVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(13540) & CTDbl(intervol.InterQLVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(29316) & CTDbl(intervol.InterGLVol / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(29330) & CTDbl(intervol.InterYDVol / 1000 / 1000 / 1000)

            calcResult.result -= (intervol.InterYZZVol + intervol.InterYZLVol + intervol.InterYZQVol + intervol.InterYZNEQVol + intervol.InterYZBVol + intervol.InterYZYTBVol + intervol.InterYZKTBVol + intervol.InterYZLTVol + intervol.InterXGVol + intervol.InterZDVol + intervol.InterZMVol + intervol.InterPoleVol + intervol.InterQTPoleVol + intervol.InterMTJVol + intervol.InterDLJCVol + intervol.InterTWallVol + intervol.InterGirderVol + intervol.InterBoardVol + intervol.InterMCDVol + intervol.InterQLVol + intervol.InterTXJCVol + intervol.InterJCLVol + intervol.InterJSJVol + intervol.InterGLVol + intervol.InterYDVol + intervol.InterSBJCVol) / 1000 / 1000 / 1000
        Else
            Dim outlierBoards As List(Of OverObjClass) = Nothing, isExistBoard As Double = 0
            Dim girderLowHeight As Double = 0, girderHeight As Double = 0, polewallAver As Double = 0,
                mcdHeight As Double = 0, qlHeight As Double = 0, glHeight As Double = 0, ydHeight As Double = 0, interSBJC As Double = 0
            Dim boardAver As Double = 0, isExistDK As Boolean = False, lgHeight As Double, IsCalcCircleHeight As Double
            Dim boardHCount As Double = 0, bottomBHHBCount As Double = 0
            ' Runs before GetPoleBoardAver, and the two calls share outlierBoards and
            ' colInterNone.
            GetPoleWallVolume(curEle, CurGraphy, Nothing, Nothing, interInstance.colInterYZQ, interInstance.colInterPole, interInstance.colInterTWall, False, 0, outlierBoards, 0, 0, boardHCount, girderLowHeight, polewallAver, colInterNone, isExistBoard, interInstance.colInterYZB, bottomBHHBCount)
            ' Its return value, boardAver, is taken off the full height at the multiplication
            ' below, in millimetres.
            boardAver = GetPoleBoardAver(curEle, CurGraphy, interInstance.colInterBoard, interInstance.colInterGirder, interInstance.listInterRFQGirder, interInstance.colInterQTPole, interInstance.colInterMCD, interInstance.colInterQL, interInstance.colInterGL, interInstance.colInterYD, outlierBoards, False, 0, 0, 0, girderHeight, interSBJC, mcdHeight, qlHeight, glHeight, ydHeight, isExistDK, colInterNone)
            Select Case strAreaType
                Case kgbOBx7BanbFa22Hp9.ol99ukmDA(13368)
                    Dim sTempArea As Double = 0, sTempHeight As Double = 0
                    CalcArea(CurGraphy, sTempArea, sTempHeight, 0)
                    Dim S As String, l As Double
                    If isAmountByShape Then
                        S = kgbOBx7BanbFa22Hp9.ol99ukmDA(29344)
                        l = (sTempArea + sTempHeight) * 2 / 1000
                        calcResult.remark &= kgbOBx7BanbFa22Hp9.ol99ukmDA(29362)
                        GetLenInstanceRemark(S, floorParam.calcCondition, l, calcResult.remark)
                    End If
                    calcResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(10782) + CTDbl(sTempArea / 1000) + kgbOBx7BanbFa22Hp9.ol99ukmDA(13406) + CTDbl(sTempHeight / 1000)
                    ' Only the plan area in m² is stored here; the height factor is applied after
                    ' the Select, e.g. 400 by 600 mm gives 0.24.
                    calcResult.result = sTempArea * sTempHeight / 1000 / 1000
                Case kgbOBx7BanbFa22Hp9.ol99ukmDA(13376)
                    If isAmountByShape Then calcResult.remark &= kgbOBx7BanbFa22Hp9.ol99ukmDA(29290)
                    IsCalcCircleHeight = Math.Abs(Math.Sqrt(CurGraphy.CalcArea / (3.141592653589793)))
                    calcResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(13572) + CTDbl(IsCalcCircleHeight / 1000) + kgbOBx7BanbFa22Hp9.ol99ukmDA(13454) + CTDbl(IsCalcCircleHeight / 1000)
                    ' Area only, with radius 500 mm: 500 * 500 * 3.14 / 1e6 = 0.785 m².
                    calcResult.result = IsCalcCircleHeight * IsCalcCircleHeight * 3.14 / 1000 / 1000
                Case kgbOBx7BanbFa22Hp9.ol99ukmDA(13384)
                    If isAmountByShape Then calcResult.remark &= kgbOBx7BanbFa22Hp9.ol99ukmDA(29290)
                    lgHeight = CurGraphy.CalcArea
                    calcResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(8356) + CTDbl(lgHeight / 1000 / 1000)
                    calcResult.result = lgHeight / 1000 / 1000
                Case Else
                    calcResult.formula = kgbOBx7BanbFa22Hp9.ol99ukmDA(13518)
                    calcResult.result = 0
            End Select
            ' isExistDK only changes the connecting text in the formula; the arithmetic that
            ' follows is the same either way.
            If isExistDK = True Then
                calcResult.formula &= kgbOBx7BanbFa22Hp9.ol99ukmDA(16232) + CTDbl(height / 1000) + kgbOBx7BanbFa22Hp9.ol99ukmDA(14972) + CTDbl(boardAver / 1000) + kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
            Else
                calcResult.formula &= kgbOBx7BanbFa22Hp9.ol99ukmDA(16232) + CTDbl(height / 1000) + kgbOBx7BanbFa22Hp9.ol99ukmDA(5504) + CTDbl(boardAver / 1000) + kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
            End If
            ' Turns the area into a volume over the net height, e.g. 0.24 m² with height 3000 and
            ' boardAver 120 gives 0.24 * 2880 / 1000 = 0.6912 m³.
            calcResult.result *= ((height - boardAver) / 1000)
            ''计算扣减
            calcResult.formula &= kgbOBx7BanbFa22Hp9.ol99ukmDA(14130) & CTDbl(girderLowHeight / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) & CTDbl(girderHeight / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(14182) & CTDbl(polewallAver / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(29372) & CTDbl(interSBJC / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(28336) & CTDbl(mcdHeight / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(28318) & CTDbl(qlHeight / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(29392) & CTDbl(glHeight / 1000 / 1000 / 1000) & kgbOBx7BanbFa22Hp9.ol99ukmDA(29410) & CTDbl(ydHeight / 1000 / 1000 / 1000)
            ' The deduction amounts are held in mm³ and converted to m³ before the subtraction.
            calcResult.result -= (girderLowHeight + polewallAver + mcdHeight + qlHeight + glHeight + ydHeight + girderHeight) / 1000 / 1000 / 1000
        End If
        ' Runs after all three paths, once calcResult holds its final formula and result.
        GetDedectionsCheckContent(curEle, colInterNone, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
