' Computes the masonry volume of a constructional column's 马阳槎 joint and writes a readable formula
' string and a numeric result into calcResult. The rule list arrRule decides which neighbouring
' element groups are gathered into a PoleVolInterElem, and several groups are first narrowed to
' elements that intersect the current element. If isReal is set, or any of the marked groups
' yields elements, the column's Revit solid is cut by the gathered elements and each intersection
' volume is deducted. Otherwise the model volume poleVol is reduced by the quantities the wall and
' board helper routines return. After either path, the shared detectionList is passed to the
' check-content routine.
Imports System.Math
Imports Func
Imports Func.kgbOBx7BanbFa22Hp9
Imports Func.btFy13pd5uf4WC4h18
Imports Func.ui85T7New5e7VAV2E
Imports BaseControlLib
Imports Autodesk.Revit.DB
Imports CadLib
Imports ComponentLib
Imports GeometryLib
Imports GraphicsMathLib
Imports ElevationLib
Imports CptLib
Imports RevitLib
Imports RevitGeometryLib
Imports ReportClass.TreeListClass
Imports CommonLib
Partial Public Class PoleClass
    Inherits BaseGraphy
#Region "要素的数据结构"
#End Region
    ''' <summary>
    ''' 计算构造柱马阳槎砌体体积
    ''' </summary>
    ''' <param name="elem">构造柱的SAP2000的三维实体</param>
    ''' <param name="GZZSolid">构造柱的Revit实体（UCS坐标系下）</param>
    ''' <param name="poleAreaGraphy">构造柱正投影面的几何数据（XY）</param>
    ''' <param name="colGZZMYCParam">构造柱的马阳槎的设置的属性</param>
    ''' <param name="poleVol">柱子体积Sap2000模型</param>
    ''' <param name="zcHeight">正南正北向对应下的构造柱高度</param>
    ''' <param name="arrRule">计算规则</param>
    ''' <param name="isReal">墙体是否体扣减，True实体扣减，False叠加量扣减</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub CalcGZZMYCVol(ByVal elem As Element, ByVal GZZSolid As Solid, ByVal poleAreaGraphy As GraphicsBlock,
                      ByVal colGZZMYCParam As Collection, ByVal poleVol As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal isReal As Boolean, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' Holds one collection per deduction group. Each field stays at its default unless the
        ' matching rule is present in arrRule, so the helpers below see only the groups the rules
        ' enable.
        Dim polesubVolInfo As New PoleVolInterElem '柱子的布尔计算 
        ' Only the rule groups that go through FilterIntersectElement, plus the three column-hole
        ' and column-girder groups, can set this flag. Wall, girder, board, door-pier, embedded
        ' and QL groups never switch the method into the solid-cutting branch by themselves.
        Dim IncludeSpecilWall As Boolean = False '是否计算特殊墙
        Dim IsIncludeOtherComponet As Boolean = False '是否包含其他扣减项
        ' When False, the first branch replaces the QL deduction with the board volume. The second
        ' branch passes this flag on to GetPoleBoardAver.
        Dim JudgeDrawYZB As Boolean = True  '用于判断洞口四面是否不画  不画的话砌体体积直接剪掉柱子体积
        ' The helper routines called below accumulate detection entries here, and the same
        ' collection is read at the end of the method.
        Dim detectionList As New Collection
        ' With a Nothing or empty rule list, every group stays empty, IncludeSpecilWall stays
        ' False, and the branch depends only on isReal.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' Each rule test checks membership by value, so the order of entries in arrRule does
            ' not matter, except where two rules write the same field.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2AD0)) Then
                '     =====正负零以下正面=====
                polesubVolInfo.colInterZM = FilterIntersectElement(curEle, Me.colZM, True)
                ' The flag is raised only when the filtered result is non-empty, so an enabled
                ' rule with no intersecting elements leaves the cheaper second branch in place.
                If polesubVolInfo.colInterZM IsNot Nothing AndAlso polesubVolInfo.colInterZM.Count > 0 Then
                    IncludeSpecilWall = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1DD4)) Then
                '      =====正负零以下反面=====
                polesubVolInfo.colInterZD = FilterIntersectElement(curEle, Me.colZD, True)
                If polesubVolInfo.colInterZD IsNot Nothing AndAlso polesubVolInfo.colInterZD.Count > 0 Then
                    IncludeSpecilWall = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1D5E)) Then
                '      =====门头过梁=====
                polesubVolInfo.colInterMTJ = FilterIntersectElement(curEle, Me.colMtj, True)
                If polesubVolInfo.colInterMTJ IsNot Nothing AndAlso polesubVolInfo.colInterMTJ.Count > 0 Then
                    IncludeSpecilWall = True
                End If
            End If
            ' Either of two rule entries enables the same group, and the group is filtered only
            ' once.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1D6C)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1D84)) Then
                '      =====地沟=====
                polesubVolInfo.colInterDLJC = FilterIntersectElement(curEle, Me.colDLJC, True)
                If polesubVolInfo.colInterDLJC IsNot Nothing AndAlso polesubVolInfo.colInterDLJC.Count > 0 Then
                    IncludeSpecilWall = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1DBE)) Then
                '      =====集油坑====
                polesubVolInfo.colInterJCL = FilterIntersectElement(curEle, Me.colJCL, True)
                If polesubVolInfo.colInterJCL IsNot Nothing AndAlso polesubVolInfo.colInterJCL.Count > 0 Then
                    IncludeSpecilWall = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1DB2)) Then
                '      =====集水坑
                polesubVolInfo.colInterJSJ = FilterIntersectElement(curEle, Me.colJsj, True)
                If polesubVolInfo.colInterJSJ IsNot Nothing AndAlso polesubVolInfo.colInterJSJ.Count > 0 Then
                    IncludeSpecilWall = True
                End If
            End If
            ' As with the trench group, two alternative rule entries lead to one filtered
            ' collection.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1D38)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1D50)) Then
                '      =====条形基础=====
                polesubVolInfo.colInterTXJC = FilterIntersectElement(curEle, Me.colTxjc, True)
                If polesubVolInfo.colInterTXJC IsNot Nothing AndAlso polesubVolInfo.colInterTXJC.Count > 0 Then
                    IncludeSpecilWall = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2AC2)) Then
                '       =====设备基础
                polesubVolInfo.colInterSBJC = FilterIntersectElement(curEle, Me.colSbjc, True)
                If polesubVolInfo.colInterSBJC IsNot Nothing AndAlso polesubVolInfo.colInterSBJC.Count > 0 Then
                    IncludeSpecilWall = True
                End If
            End If
            ' From here on, whole class-level collections are assigned without intersection
            ' filtering. Any narrowing to the current element is left to the helpers that receive
            ' them.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1234)) Then
                '      =====砌体墙=====
                polesubVolInfo.colInterTWall = colTwall
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H125E)) Then
                '      =====梁=====
                polesubVolInfo.colInterGirder = colGirder
                polesubVolInfo.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1246)) Then
                '       =====板=====
                polesubVolInfo.colInterBoard = colFloor
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1252)) Then
                '  =======门垛=========
                polesubVolInfo.colInterMCD = colMCD
            End If
            ' This rule and the next both write colInterQL. When both are present, the later check
            ' runs last and leaves JudgeDrawYZB True.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H6E56)) Then
                '首层降板，所有柱子跟着减
                polesubVolInfo.colInterQL = colQl
                JudgeDrawYZB = False
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H6E6A)) Then
                '  =======墙裙线=========
                polesubVolInfo.colInterQL = colQl
                JudgeDrawYZB = True
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2B16)) Then
                '       =====暗柱====
                polesubVolInfo.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2B22)) Then
                '          =====暗梁====
                polesubVolInfo.colInterYZL = colYZL
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2B2E)) Then
                '       =====暗墙
                CopyCollection(colYZQ, polesubVolInfo.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2B3A)) Then
                CopyCollection(colYZNEQ, polesubVolInfo.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2B4A)) Then
                polesubVolInfo.colInterYZB = colYZB
            End If
            ' Unlike the other collection groups assigned directly, the three column-hole and
            ' column-girder groups also raise IncludeSpecilWall when they are non-empty.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2B56)) Then
                '          =====异形柱洞======
                polesubVolInfo.colInterYZYTB = colYZYTB
                If polesubVolInfo.colInterYZYTB IsNot Nothing AndAlso polesubVolInfo.colInterYZYTB.Count > 0 Then
                    IncludeSpecilWall = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2B66)) Then
                '          =====矩形柱洞======
                polesubVolInfo.colInterYZKTB = colYZKTB
                If polesubVolInfo.colInterYZKTB IsNot Nothing AndAlso polesubVolInfo.colInterYZKTB.Count > 0 Then
                    IncludeSpecilWall = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2B76)) Then
                '          =====柱梁体====
                polesubVolInfo.colInterYZLT = colYZLT
                If polesubVolInfo.colInterYZLT IsNot Nothing AndAlso polesubVolInfo.colInterYZLT.Count > 0 Then
                    IncludeSpecilWall = True
                End If
            End If
        End If
        ' Solid-cutting path. Column and RFQ-column collections are attached only here, so the
        ' second branch never deducts other columns.
        If isReal OrElse IncludeSpecilWall Then
            '点击实体后切分的柱子体积
            polesubVolInfo.colInterPole = colPole
            polesubVolInfo.listInterRFQPole = colRFQPole
            ' Revit solid volumes are in cubic feet, and 304.8 mm per foot cubed converts them to
            ' cubic millimetres. For example, 0.5 ft³ × 28,316,846.592 gives 14,158,423.296 mm³,
            ' which is 0.01416 m³ after the later division by 1000³.
            Dim GZZVol As Double = GZZSolid.Volume * 304.8 * 304.8 * 304.8
            ' Returns one intersection volume per group in cubic millimetres, as implied by the
            ' division by 1000³ when the result is built.
            Dim subVolResult As PoleVolInfo = GetPoleSubVol(GZZSolid, IsIncludeOtherComponet, polesubVolInfo, detectionList, countItem)
            Dim boardVol As Double = 0
            Dim girdeBorderVol As Double = 0 '梁侧铝模
            Dim girdeBottomVol As Double = 0 '梁底铝模
            Dim QLVol As Double = 0
            Dim CGVal As Double = 0
            Dim CGWall As List(Of CptLib.OverObjClass) = Nothing

            Dim ztwallVol As Double = 0
            Dim sltwallVol As Double = 0
            Dim yzwallVol As Double = 0
            Dim CLVol As Double = 0
            Dim tczjVol As Double = 0
            Dim PoleHeight As Double = 0
            ' The wall quantities filled here are not part of this branch's result, which is built
            ' entirely from subVolResult. The call still adds entries to detectionList.
            GetGZZMYCWallVolume(curEle, colGZZMYCParam, polesubVolInfo.colInterYZZ, polesubVolInfo.colInterYZL, polesubVolInfo.colInterYZQ, polesubVolInfo.colInterTWall, False, 0, CGWall, ztwallVol, yzwallVol, sltwallVol, CLVol, detectionList, tczjVol, polesubVolInfo.colInterYZB, PoleHeight)
            Dim zstYZBVol As Double = 0   ' 正式砌体洞口体积
            ' JudgeDrawYZB is passed as False in this branch, whatever the rules set. The value of
            ' interest is boardVol, which feeds the QL override below.
            GetPoleBoardAver(curEle, poleAreaGraphy, False, colGZZMYCParam, polesubVolInfo.colInterBoard, polesubVolInfo.colInterGirder, polesubVolInfo.listInterRFQGirder, Me.colPole, polesubVolInfo.colInterMCD, polesubVolInfo.colInterQL, CGWall, False, PubModule.CGCondition, girdeBottomVol, girdeBorderVol, zstYZBVol, QLVol, CGVal, boardVol, detectionList)
            ' Only the first of the two QL-related rules clears JudgeDrawYZB, so only then does
            ' the QL deduction become the board volume from GetPoleBoardAver.
            If Not JudgeDrawYZB Then
                subVolResult.InterQLVol = boardVol
            End If
            ' Label strings alternate with values converted to cubic metres. The formula lists the
            ' same 24 deductions that the result below sums, so a deduction added or removed must
            ' be changed in both places.
            calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1DF2) & CTDbl(GZZVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2BA2) & CTDbl(subVolResult.InterYZZVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2BB2) & CTDbl(subVolResult.InterYZLVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2BC2) & CTDbl(subVolResult.InterYZQVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2BD2) & CTDbl(subVolResult.InterYZNEQVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2BF8) & CTDbl(subVolResult.InterYZBVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2C08) & CTDbl(subVolResult.InterYZYTBVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2C1C) & CTDbl(subVolResult.InterYZKTBVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2C30) & CTDbl(subVolResult.InterYZLTVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2C42) & CTDbl(subVolResult.InterXGVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1E30) & CTDbl(subVolResult.InterZDVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1E0C) & CTDbl(subVolResult.InterMTJVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1E4A) & CTDbl(subVolResult.InterJSJVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1E1E) & CTDbl(subVolResult.InterDLJCVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1E5A) & CTDbl(subVolResult.InterJCLVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1E6A) & CTDbl(subVolResult.InterTXJCVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2BE6) & CTDbl(subVolResult.InterSBJCVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H2C50) & CTDbl(subVolResult.InterZMVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1E3E) & CTDbl(subVolResult.InterPoleVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H159E) & CTDbl(subVolResult.InterTWallVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1E9A) & CTDbl(subVolResult.InterGirderVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H6C72) & CTDbl(subVolResult.InterRFQGirderVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1EB4) & CTDbl(subVolResult.InterBoardVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H34D4) & CTDbl(subVolResult.InterMCDVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H34E4) & CTDbl(subVolResult.InterQLVol / 1000 / 1000 / 1000)

            ' Subtracts the summed intersections from the solid volume, both in cubic metres. For
            ' example, a 0.01416 m³ solid with intersections totalling 2,000,000 mm³ gives 0.01416
            ' − 0.002 = 0.01216 m³.
            calcResult.result = (GZZVol / 1000 / 1000 / 1000) - (subVolResult.InterYZZVol + subVolResult.InterYZLVol + subVolResult.InterYZQVol +
                                   subVolResult.InterYZNEQVol + subVolResult.InterYZBVol + subVolResult.InterYZYTBVol + subVolResult.InterYZKTBVol + subVolResult.InterYZLTVol +
                                    subVolResult.InterXGVol + subVolResult.InterZDVol + subVolResult.InterZMVol +
                                    subVolResult.InterPoleVol + subVolResult.InterTWallVol + subVolResult.InterGirderVol + subVolResult.InterRFQGirderVol + subVolResult.InterBoardVol + subVolResult.InterMCDVol +
                                    subVolResult.InterSBJCVol + subVolResult.InterTXJCVol + subVolResult.InterJCLVol + subVolResult.InterDLJCVol + subVolResult.InterJSJVol +
                                    subVolResult.InterMTJVol + subVolResult.InterQLVol) / 1000 / 1000 / 1000
        Else
            ' Quantity path. Every deduction here comes from the two helper calls, starting from
            ' the model volume poleVol rather than from the Revit solid.
            Dim yzbzmv As Double = 0
            Dim yzbztv As Double = 0
            Dim yzbsltwv As Double = 0
            Dim CGWall As List(Of CptLib.OverObjClass) = Nothing
            Dim CGVal As Double = 0
            Dim tczjVol As Double = 0
            Dim yzbltvol As Double = 0
            Dim zstYZBVol As Double = 0   ' 正式砌体洞口体积
            Dim PoleHeight As Double = 0
            ' The helper's output positions are filled by these local variables in a different
            ' order than in the first branch, so changing the helper's signature means checking
            ' both call sites separately.
            GetGZZMYCWallVolume(curEle, colGZZMYCParam, polesubVolInfo.colInterYZZ, polesubVolInfo.colInterYZL, polesubVolInfo.colInterYZQ, polesubVolInfo.colInterTWall, False, 0, CGWall, tczjVol, yzbzmv, yzbztv, yzbltvol, detectionList, yzbsltwv, polesubVolInfo.colInterYZB, PoleHeight)

            Dim girderBorderVol As Double = 0  '梁侧铝模
            Dim girderBottomVol As Double = 0  '梁底铝模
            Dim widthWall As Double = 0
            Dim cgVol As Double = 0
            ' JudgeDrawYZB is passed through here. widthWall and cgVol take the output positions
            ' that hold QLVol and boardVol in the first branch.
            GetPoleBoardAver(curEle, poleAreaGraphy, JudgeDrawYZB, colGZZMYCParam, polesubVolInfo.colInterBoard, polesubVolInfo.colInterGirder, polesubVolInfo.listInterRFQGirder, Me.colPole, polesubVolInfo.colInterMCD,
                                polesubVolInfo.colInterQL, CGWall, False, PubModule.CGCondition, girderBottomVol, girderBorderVol, zstYZBVol, widthWall, CGVal, cgVol, detectionList)
            ' Every value is divided by 1000³ for display. PoleHeight is treated as a volume in
            ' cubic millimetres like the other terms.
            calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H1DF2) & CTDbl(poleVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H5C58) & CTDbl(tczjVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H59F2) & CTDbl(yzbzmv / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H5A06) & CTDbl(yzbztv / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H5A1A) & CTDbl(PoleHeight / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H5A32) & CTDbl(yzbsltwv / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H3766) & CTDbl(yzbltvol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H3756) & CTDbl(girderBorderVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H6C72) & CTDbl(zstYZBVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H3778) & CTDbl(girderBottomVol / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H70D2) & CTDbl(CGVal / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H6EB0) & CTDbl(widthWall / 1000 / 1000 / 1000) &
                btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(&H6E9E) & CTDbl(cgVol / 1000 / 1000 / 1000)
            ' Worked example: poleVol 60,000,000 mm³ with deductions totalling 12,000,000 mm³
            ' gives 48,000,000 / 1000³ = 0.048 m³.
            calcResult.result = (poleVol - tczjVol - yzbzmv - yzbsltwv - yzbztv - yzbltvol - girderBorderVol - zstYZBVol - girderBottomVol - widthWall - cgVol - PoleHeight) / 1000 / 1000 / 1000

        End If
        ' Runs after either branch, so detection entries from both helper paths are reported
        ' against calcResult and countItem.
        GetDedectionsCheckContent(curEle, detectionList, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
