' Computes the BaoWen decoration area of a wall-type element and builds the matching text formula,
' writing them into the ByRef result, formula and calcResult. CalcQWallBaoWenVol2 reads the
' intersection rules in arrRule to choose which element collections (poles, T walls, Q walls,
' floors, cabinets, girders) take part. It then sums a length-times-height area for each wall, or,
' with no walls, computes one overall area less pole and wall deductions. Door and window hole
' sides may then be added, and a non-rectangular shape replaces the result with an expanded area
' minus sub-areas. The element ids gathered in colHatchName are finally passed to
' GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices

Imports System.Linq
Imports System.Collections.Generic
Imports Func
Imports BaseControlLib
Imports CPTCalc.ToThREEWindows
Imports CptLib
Imports ComponentLib
Imports ComponentProper
Imports CommonLib

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

#Region "包问字段"
    ''' <summary>
    ''' 面装饰的线装饰高度（面上的线装饰Up）
    ''' </summary>
    ''' <remarks></remarks>
    Dim lineDecoUpheight As Double
    ''' <summary>
    ''' 面装饰的线装饰高度（面上的线装饰Down）
    ''' </summary>
    ''' <remarks></remarks>
    Dim lineDecoDownheight As Double
#End Region

#Region "字段"
    ''' <summary>
    ''' Candidate intersecting elements. CalcQWallBaoWenVol2 copies each into colInterParam, or into
    ''' its local floor and girder arrays, only when the matching entry is present in arrRule, so an
    ''' absent rule leaves that intersection unset.
    ''' </summary>
    Private colTwall As Collection
    Private colQwall As Collection
    Private colWall As Collection
    Private colFloor As Collection
    Private colPole As Collection
    Private colMCD As Collection
    Private colGirder As Collection
#End Region

    ''' <summary>
    ''' 计算墙外包问量
    ''' </summary>
    ''' <param name="decSolid">外包问实体</param>
    ''' <param name="face">外包问面</param>
    ''' <param name="baowenGraphy">外包问控制面</param>
    ''' <param name="wallList">墙列表</param>
    ''' <param name="len">外包问长度数组</param>
    ''' <param name="wallHeight">墙高度数组</param>
    ''' <param name="polygonZQBWArea">柱墙外包问面积（四面展开面积）</param>
    ''' <param name="baowenLen">外包问长度</param>
    ''' <param name="baowenHeight">外包问高度</param>
    ''' <param name="colWallParam">外包问参数</param>
    ''' <param name="isRect">是否矩形</param>
    ''' <param name="arrRule">相交规则</param>
    ''' <param name="polePartLen">相交立筒长度集合</param>
    ''' <param name="tWallLen">相交T墙长度集合</param>
    ''' <param name="doorArea">扣减吊墙柜面积集合</param>
    ''' <param name="qWallLen">相交Q墙长度集合</param>
    ''' <param name="doorParam">门参数</param>
    ''' <param name="windowsParam">窗参数</param>
    ''' <param name="doorWindowAreaFormula">门窗面积表达式</param>
    Private Sub CalcQWallBaoWenVol2(ByVal decSolid As Solid,
                                    ByVal face As Face,
                                    ByVal baowenGraphy As CadLib.GraphicsBlock,
                                    ByVal wallList As List(Of Autodesk.Revit.DB.Wall),
                                    ByVal len() As Double,
                                    ByVal wallHeight() As Double,
                                    ByVal polygonZQBWArea As Double,
                                    ByVal baowenLen As Double,
                                    ByVal baowenHeight As Double,
                                    ByVal colWallParam As Collection,
                                    ByVal isRect As Boolean,
                                    ByVal arrRule As ArrayList,
                                    ByVal polePartLen() As Double,
                                    ByVal tWallLen() As Double,
                                    ByVal doorArea() As Double,
                                    ByVal qWallLen() As Double,
                                    ByVal doorParam As Collection,
                                    ByVal windowsParam As Collection,
                                    ByVal doorWindowAreaFormula As String,
                                    ByVal qm3DCheckIdClass As QM3DCheckIdClass,
                                    ByRef calcResult As CalcResult, ByRef result As Double, ByRef formula As String, ByVal countItem As String) '20201224 【GL-335】【展开】墙裙、立墙、包问外侧，内外上下问题

        ' Set only by the door-opening rule. Adding the door and window hole side areas further
        ' down depends on it.
        Dim qWallBaoWenAreaSub As Boolean = False
        Dim doorHoleFormula As String = String.Empty
        Dim isCalcHoleDoor As Boolean = False
        ' Collects the intersection collections enabled by the rules. The no-wall branch and
        ' GetWQMSubArea read it later, so its fields stay Nothing for any rule not listed.
        Dim colInterParam As New decInterElem
        Dim colFloorInterArray As Collection = Nothing '20150525 创建墙裙、包问与楼板相交集合
        Dim colGirderInterArray As Collection = Nothing '20150525 创建墙裙、包问与梁相交集合
        Dim bIsInterQWall As Boolean = False
        Dim bIsInterTWall As Boolean = False
        Dim bIsIntePole As Boolean = False
        ' Ids of the elements that affected the calculation, keyed by the id's string form. Every
        ' Add is guarded by Contains because Collection.Add throws when a key already exists, and
        ' the same ids are offered again for each wall.
        Dim colHatchName As New Collection

        ' A null or empty rule list skips every branch below, so no intersection is deducted and
        ' the hole-side area is never added.
        If Not arrRule Is Nothing AndAlso (arrRule.Count > 0) Then
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4652))) Then '一般立筒
                colInterParam.ColInterPole = colPole
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660))) Then 'T墙
                bIsInterTWall = True
                colInterParam.ColInterTWall = colTwall
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4710))) Then 'Q墙
                bIsInterQWall = True
                colInterParam.ColInterQWall = colQwall
            End If
            ' Either of the two floor rule entries enables floor intersection. The local copy
            ' colFloorInterArray is what the line-height calls receive.
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4670)) OrElse
                (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)))) Then '楼板
                colFloorInterArray = colFloor
                colInterParam.ColInterBoard = colFloor
            End If
            ' The cabinet rule also copies doorWindowAreaFormula into doorHoleFormula, which is
            ' appended to formula after the area loops. isCalcHoleDoor makes the per-wall loop
            ' subtract doorArea(i).
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4690))) Then '吊墙柜
                doorHoleFormula = doorWindowAreaFormula
                isCalcHoleDoor = True
                colInterParam.ColInterMcd = colMCD
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702))) Then '梁
                colGirderInterArray = colGirder
                colInterParam.ColInterGirder = colGirder
            End If
            '是否是侧面立筒
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5272))) Then
                bIsIntePole = True
            End If
            '是否门口
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5282)) OrElse
                (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5296)))) Then
                qWallBaoWenAreaSub = True

                '记录相交的吊门柜id
                For Each id As Integer In qm3DCheckIdClass.colMCD
                    If Not colHatchName.Contains(id) Then
                        colHatchName.Add(id, id.ToString)
                    End If
                Next
            End If
        End If

        '包问上沿和墙上沿的距离，获取实际的包问
        Dim lineLen() As Double = New Double(If(wallList Is Nothing, 0, wallList.Count)) {}
        ' New T(n) creates n+1 elements, so both arrays have one slot more than there are walls,
        ' and a single slot when wallList is Nothing. A wall that is skipped below leaves lineLen
        ' at 0 and lineStr at Nothing.
        Dim lineStr() As String = New String(If(wallList Is Nothing, 0, wallList.Count)) {}
        If Not wallList Is Nothing AndAlso wallList.Count > 0 Then
            For i As Integer = 0 To wallList.Count - 1

                Dim wall As Wall = wallList(i)
                If wall Is Nothing Then
                    Continue For
                End If

                Dim baowenGraphyUp As CadLib.GraphicsBlock = Nothing
                Dim baowenGraphyDown As CadLib.GraphicsBlock = Nothing
                Dim baowenGraphyInner As CadLib.GraphicsBlock = Nothing
                If Not colWallParam Is Nothing AndAlso colWallParam.Count > 0 Then
                    ' When per-wall parameters are supplied, a wall without an entry under its id
                    ' is skipped entirely. When colWallParam is empty, every wall falls back to
                    ' baowenGraphy.
                    If Not colWallParam.Contains(wall.Id.IntegerValue) Then
                        Continue For
                    End If

                    Dim baowenInforCol As Collection = colWallParam.Item(CStr(wall.Id.IntegerValue))
                    If Not baowenInforCol Is Nothing AndAlso (baowenInforCol.Count > 0) Then
                        ' Each per-wall collection is read by position (1-based): inner, upper and
                        ' lower control graphics.
                        baowenGraphyInner = baowenInforCol.Item(1)  '内侧包问
                        baowenGraphyUp = baowenInforCol.Item(2)  '上面
                        baowenGraphyDown = baowenInforCol.Item(3) '下面
                    End If
                End If

                ' Choosing the graphic for the line height. With no upper graphic, the lower one
                ' is used if present, otherwise the shared baowenGraphy. With an upper graphic,
                ' only the inner one is measured, and lineLen stays 0 when there is no inner
                ' graphic.
                If baowenGraphyUp Is Nothing Then
                    If baowenGraphyDown Is Nothing Then
                        lineLen(i) = GetDecorateAverGirderBoardPly(wall, baowenGraphy, colGirderInterArray, colFloorInterArray, colPole, colWall, lineDecoUpheight, lineDecoDownheight, lineStr(i), colHatchName, Nothing)
                    Else
                        lineLen(i) = GetDecorateAverGirderBoardPly(wall, baowenGraphyDown, colGirderInterArray, colFloorInterArray, colPole, colWall, lineDecoUpheight, lineDecoDownheight, lineStr(i), colHatchName, Nothing)
                    End If
                Else
                    ' The measured height is later subtracted from the wall height, so 0 here
                    ' means no reduction for this wall.
                    Dim lineUpLen As Double = 0  '上沿的长度
                    Dim lineUpStr As String = ""
                    If Not baowenGraphyInner Is Nothing Then
                        lineUpLen = GetDecorateAverGirderBoardPly(wall, baowenGraphyInner, colGirderInterArray, colFloorInterArray, colPole, colWall, lineDecoUpheight, lineDecoDownheight, lineUpStr, colHatchName, Nothing)
                    End If

                    lineLen(i) = lineUpLen
                    lineStr(i) = lineUpStr
                End If
            Next
        End If

        '求所有包问上沿到墙上沿的距离加上
        If Not wallList Is Nothing AndAlso (wallList.Count > 0) Then
            ' Second pass, one area term for each wall. The length arrays len, wallHeight,
            ' polePartLen, tWallLen, qWallLen and doorArea must have an entry for every wall index
            ' whose flag is set.
            For i As Integer = 0 To wallList.Count - 1
                Dim doorHoleArea As Double = 0
                Dim tWallCutLen As Double = 0
                Dim qWallCutLen As Double = 0
                Dim polePartWidth As Double = 0
                ' The side-pole width is added to the length, not subtracted, and the side pole
                ' ids are recorded for the check content.
                If bIsIntePole Then
                    polePartWidth += polePartLen(i)
                    For Each id As Integer In qm3DCheckIdClass.colPoleSide
                        If Not colHatchName.Contains(id) Then
                            colHatchName.Add(id, id.ToString)
                        End If
                    Next
                End If

                '减去T墙的面积
                If bIsInterTWall Then
                    ' T-wall and Q-wall cut lengths are both recorded against
                    ' qm3DCheckIdClass.colWall. The Contains guard keeps a shared id from being
                    ' added twice.
                    tWallCutLen = tWallLen(i)
                    For Each id As Integer In qm3DCheckIdClass.colWall
                        If Not colHatchName.Contains(id) Then
                            colHatchName.Add(id, id.ToString)
                        End If
                    Next
                End If

                '减去Q墙的面积
                If bIsInterQWall Then
                    qWallCutLen = qWallLen(i)
                    For Each id As Integer In qm3DCheckIdClass.colWall
                        If Not colHatchName.Contains(id) Then
                            colHatchName.Add(id, id.ToString)
                        End If
                    Next
                End If

                '扣减吊墙柜的面积
                If (isCalcHoleDoor) Then
                    ' doorArea(i) is subtracted after the length-times-height term has been
                    ' scaled, so it is divided by 1,000,000 separately.
                    doorHoleArea = doorArea(i) '吊墙柜的面积
                    '记录柜子名称
                    For Each id As Integer In qm3DCheckIdClass.colMCD
                        If Not colHatchName.Contains(id) Then
                            colHatchName.Add(id, id.ToString)
                        End If
                    Next
                End If

                '包问上沿和墙上沿的距离，获取实际的柱间包问
                formula = formula & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4750) & CTDbl(len(i) / 1000.0) _
                    & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5312) & CTDbl(polePartWidth / 1000.0) _
                    & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4776) & CTDbl(tWallCutLen / 1000.0) _
                    & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4792) & CTDbl(qWallCutLen / 1000.0) _
                    & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4810) & CTDbl(wallHeight(i) / 1000.0) & lineStr(i) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5244)
                ' Lengths and heights are rounded with CLng before multiplying, then scaled by
                ' 1/1,000,000. Example: len 3000, pole 200, T cut 100, Q cut 0, height 2800,
                ' lineLen 300 gives 3100 × 2500 / 1e6 = 7.75. A door area of 500000 then leaves
                ' 7.25 added to result.
                result += (CLng(len(i) + polePartWidth - tWallCutLen - qWallCutLen) * CLng(wallHeight(i) - lineLen(i)) / 1000.0 / 1000.0) - (doorHoleArea / 1000.0 / 1000.0)
            Next
        Else
            ' With no walls, the whole element curEle is measured at once using baowenLen and
            ' baowenHeight instead of per-wall arrays.
            Dim AllQWallsList As New List(Of CptLib.OverObjClass)
            Dim polyWindowLines() As CadLib.GraphicsBlock = Nothing  '门四边空开夹角的阵列
            Dim polePartAreaAll As Double = 0
            Dim TpolePartAreaAll As Double = 0
            Dim QpolePartAreaAll As Double = 0

            ' The same list is shared by the pole, T-wall and Q-wall calls and then passed to the
            ' line-height call. Cabinets already handled in the earlier calls are therefore not
            ' counted again there.
            Dim MCDPartListOut As List(Of Integer) = New List(Of Integer) '吊墙柜在上面那次已经计算过
            '立筒相交长度
            Dim poleLenAll As Double = CalcPoleLen(colInterParam.ColInterPole, curEle, baowenGraphy, polyWindowLines, MCDPartListOut, AllQWallsList, polePartAreaAll, colHatchName)

            '15.2. T墙
            Dim tWallLenAll As Double = CalcWallLen(colInterParam.ColInterTWall, curEle, baowenGraphy, polyWindowLines, MCDPartListOut, AllQWallsList, TpolePartAreaAll, colHatchName)

            '16.2 Q墙
            Dim qWallLenAll As Double = CalcWallLen(colInterParam.ColInterQWall, curEle, baowenGraphy, polyWindowLines, MCDPartListOut, AllQWallsList, QpolePartAreaAll, colHatchName)
            '包含上沿墙裙高度
            Dim lineStrUp As String = ""
            ' Called after the pole and wall length calls so that MCDPartListOut already holds
            ' their cabinet ids.
            Dim lineLen1 As Double = GetDecorateAverGirderBoardPly(curEle, baowenGraphy, colGirderInterArray, colFloorInterArray, colPole, colWall, lineDecoUpheight, lineDecoDownheight, lineStrUp, colHatchName, MCDPartListOut)
            '包问上沿和墙上沿的距离，获取实际的柱间包问
            calcResult.formula &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4750) & CTDbl(baowenLen / 1000.0) _
                & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4762) & CTDbl(poleLenAll / 1000.0) _
                & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4776) & CTDbl(tWallLenAll / 1000.0) _
                & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4792) & CTDbl(qWallLenAll / 1000.0) _
                & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4914) & CTDbl(baowenHeight / 1000.0) _
                & lineStrUp _
                & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5252) & CTDbl(TpolePartAreaAll / 1000.0 / 1000.0) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4888) & CTDbl(QpolePartAreaAll / 1000.0 / 1000.0)

            ' Example: baowenLen 4000, pole 200, T and Q 0, baowenHeight 3000, lineLen1 500 gives
            ' 3800 × 2500 / 1e6 = 9.5. The three partial areas, each scaled by 1/1,000,000, are
            ' then subtracted. This branch accumulates into calcResult rather than result.
            calcResult.result += ((baowenLen - poleLenAll - tWallLenAll - qWallLenAll) * (baowenHeight - lineLen1) / 1000.0 / 1000.0 - (polePartAreaAll / 1000.0 / 1000.0) - (TpolePartAreaAll / 1000.0 / 1000.0) - (QpolePartAreaAll / 1000.0 / 1000.0))
        End If

        ' Non-empty only when the cabinet rule was present. The separator appended here may be
        ' trimmed just below.
        If (Not doorHoleFormula Is Nothing) AndAlso (doorHoleFormula.Length > 0) Then
            formula += doorHoleFormula + btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908)
        End If

        If (formula.Length > 0) Then
            ' When formula ends with that separator, exactly one final character is removed.
            If (formula.EndsWith(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908))) Then
                formula = formula.Substring(0, formula.Length - 1) '20170316删除多余字符
            End If
        End If

        ' Adds the side faces of door and window openings on top of the area computed so far.
        If (qWallBaoWenAreaSub) Then '外包问门窗洞口侧面面积
            Dim holeWidth As Double = 0 '门、窗洞口侧面宽度

            Dim holeDoorColl As New Collection
            Dim holeWindowColl As New Collection
            If Not doorParam Is Nothing AndAlso (doorParam.Count > 0) Then '门参数
                Dim kk As Integer = doorParam.Count
                ' Door parameters are read in groups of four. The side width is half the
                ' difference between the first and third values: 300 and 100 give 100. The rebuilt
                ' group keeps the first three values plus that width.
                For i = 1 To kk Step 4
                    holeWidth = CDbl((doorParam.Item(i) - doorParam.Item(i + 2)) / 2) '门洞的宽度
                    holeDoorColl.Add(doorParam.Item(i))
                    holeDoorColl.Add(doorParam.Item(i + 1))
                    holeDoorColl.Add(doorParam.Item(i + 2))
                    holeDoorColl.Add(holeWidth)
                Next
            End If

            If Not windowsParam Is Nothing AndAlso (windowsParam.Count > 0) Then '窗参数
                Dim kk As Integer = windowsParam.Count
                ' Window parameters are read in groups of five. The rebuilt group keeps the first
                ' three values, the half-difference width and the fourth value, so the fifth value
                ' is not carried over.
                For i = 1 To kk Step 5
                    holeWidth = CDbl((windowsParam.Item(i) - windowsParam.Item(i + 2)) / 2)
                    holeWindowColl.Add(windowsParam.Item(i))
                    holeWindowColl.Add(windowsParam.Item(i + 1))
                    holeWindowColl.Add(windowsParam.Item(i + 2))
                    holeWindowColl.Add(holeWidth)
                    holeWindowColl.Add(windowsParam.Item(i + 3))
                Next
            End If
            Dim decorateFormula As String = ReturnDoorFormula(holeDoorColl)
            Dim decorateFormula2 As String = ReturnWindowFormula(holeWindowColl)

            '门洞（墙裙面积已被Q墙柜面积扣减）
            If Not holeDoorColl Is Nothing Then
                For i As Integer = 1 To holeDoorColl.Count Step 4
                    ' Side area is width × the second value of each group, each scaled by 1/1000
                    ' after CInt. Width 100 and value 2100 add 0.1 × 2.1 = 0.21.
                    result += (CInt(holeDoorColl.Item(i + 3)) / 1000.0 * CInt(holeDoorColl.Item(i + 1)) / 1000.0)
                Next
                If decorateFormula.Length > 0 Then
                    ' The last character of the door formula is dropped before it is wrapped
                    ' between the two formula fragments.
                    formula &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5326) & decorateFormula.Substring(0, decorateFormula.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                End If
            End If
            '窗洞（墙裙面积已被Q墙柜面积扣减）
            If Not holeWindowColl Is Nothing Then
                For i As Integer = 1 To holeWindowColl.Count Step 5
                    ' Same side-area rule as doors, on the five-value window groups.
                    result += CInt(holeWindowColl.Item(i + 3)) / 1000.0 * (CInt(holeWindowColl.Item(i + 1)) / 1000.0)
                Next
                If decorateFormula2.Length > 0 Then
                    formula &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5366) & decorateFormula2.Substring(0, decorateFormula2.Length - 1) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5344)
                End If
            End If
        End If

        '20160217 非矩形
        If Not isRect Then
            ' A non-rectangular shape discards the ids collected so far. GetWQMSubArea fills a
            ' fresh collection from its own sub-area intersections.
            colHatchName = New Collection
            Dim decAreaInfor As decSubAreaInfo = GetWQMSubArea(curEle, decSolid, face, colInterParam, colHatchName, countItem)
            ' The formula is replaced, not appended, so the per-wall or hole-side text built above
            ' is lost in this case.
            formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4952) & CTDbl(polygonZQBWArea) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4854) & CTDbl(decAreaInfor.InterPoleArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4870) & CTDbl(decAreaInfor.InterTWallArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4888) & CTDbl(decAreaInfor.InterQWallArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4964) & CTDbl(decAreaInfor.InterBoardArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4980) & CTDbl(decAreaInfor.InterMcdArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5000) & CTDbl(decAreaInfor.InterGirderArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5016) & CTDbl(decAreaInfor.InterQQArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5034) & CTDbl(decAreaInfor.InterTJXArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5054) & CTDbl(decAreaInfor.InterStairArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5072) & CTDbl(decAreaInfor.InterStepArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5090) & CTDbl(decAreaInfor.InterRampwayArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5108) & CTDbl(decAreaInfor.InterTYTGArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5130) & CTDbl(decAreaInfor.InterYXArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5148) & CTDbl(decAreaInfor.InterYPArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5166) & CTDbl(decAreaInfor.InterCTArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5184) & CTDbl(decAreaInfor.InterGLArea) _
                            & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5202) & CTDbl(decAreaInfor.InterKTBArea)
            ' The result is overwritten with the expanded area minus every intersection sub-area
            ' from GetWQMSubArea, so the earlier sums do not survive for non-rectangular shapes.
            result = polygonZQBWArea - decAreaInfor.InterPoleArea - decAreaInfor.InterTWallArea - decAreaInfor.InterQWallArea - decAreaInfor.InterBoardArea - decAreaInfor.InterMcdArea _
                     - decAreaInfor.InterGirderArea - decAreaInfor.InterQQArea - decAreaInfor.InterTJXArea - decAreaInfor.InterStairArea - decAreaInfor.InterStepArea _
                     - decAreaInfor.InterRampwayArea - decAreaInfor.InterTYTGArea - decAreaInfor.InterYXArea - decAreaInfor.InterYPArea - decAreaInfor.InterCTArea _
                     - decAreaInfor.InterGLArea - decAreaInfor.InterKTBArea
        End If

        ' Runs for every path, with whichever id collection is current: the accumulated one, or
        ' the fresh one from the non-rectangular branch.
        Call GetDedectionsCheckContent(curEle, colHatchName, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
