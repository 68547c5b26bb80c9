' Works out length and area quantities for a decoration element (curEle, drawn as CurGraphy) that
' sits along walls, and fills the results for the keys 勒脚抹灰, 勒脚涂刷 and 勒脚扣孔洞面积. CalcQQ is the
' driver: it gathers related walls, side faces, area limits and a shared characteristic text, then
' fills one CalcResult per key for the DE and QD rule sets and passes both collections to the
' item, QD and enterprise result steps. GetQQParam walks a wall list, matches the decoration line
' to each wall's nearest side line, deducts openings and returns its numbers by position in a
' Collection. CalcPoleLen sums the parts of a wall line that lie over the outlines of poles
' crossing it in height. The methods share class fields such as m_doc, curEle, colWallLB, colMCD,
' the hole-condition values and the decoration-height fields, which GetQQParam both reads and
' writes.
Imports System.Math
Imports System.Windows
Imports Autodesk.Revit.UI
Imports RevitLib
Imports CadLib
Imports CadLib.CommandClass
Imports CadLib.LayerClass
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports ElevationLib.MemoryProperDataClass

Imports Autodesk.Revit.DB

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' Measures how far apart two graphics of the same kind are: two polylines give a point-to-line
    ''' distance, two arcs give the difference of their radii, and a mixed pair gives -1.
    ''' </summary>
    Private Function GetTowObjDist(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Double
        If TypeOf obj1 Is PolyLineBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                ' The line is taken through the first two points of obj1, and only the first point
                ' of obj2 is measured against it.
                Dim ptLine01 As PointDouble = DirectCast(obj1, PolyLineBlock).ps(0)
                Dim ptLine02 As PointDouble = DirectCast(obj1, PolyLineBlock).ps(1)

                Dim ptLine11 As PointDouble = DirectCast(obj2, PolyLineBlock).ps(0)
                Dim ptLine12 As PointDouble = DirectCast(obj2, PolyLineBlock).ps(1)
                Return GetPtToLine(ptLine01, ptLine02, ptLine11)
            Else
                Return -1
            End If
        ElseIf TypeOf obj1 Is ArcBlock Then
            If TypeOf obj2 Is ArcBlock Then
                ' Each radius comes from the arc's bounding rectangle (DblMbr), so arcs with radii
                ' 1500 and 1200 give 300.
                Dim arc01 As Double = GetRadiusByMbr(obj1.DblMbr)
                Dim arc02 As Double = GetRadiusByMbr(obj2.DblMbr)
                Return Math.Abs(arc01 - arc02)
            Else
                Return -1
            End If
        End If
    End Function


    ''' <summary>
    ''' 获取墙柱的长度
    ''' </summary>
    ''' <param name="colCrossPole">相交的柱子集合</param>
    ''' <param name="girderElem">墙</param>
    ''' <param name="griderobj">墙外面定位线</param>
    ''' <param name="girderAreaObj">墙面积</param>
    ''' <param name="PoleObj">轮廓</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcPoleLen(ByVal colCrossPole As Collection, ByVal girderElem As Element, ByVal griderobj As GraphicsBlock, ByVal girderAreaObj As GraphicsBlock,
                             ByRef PoleObj() As GraphicsBlock) As Double
        Dim PoleLen As Double = 0

        ' A null or empty pole collection means there is nothing to add, so the length is 0.
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then Return 0

        Dim girderUPHeight = 0, gridlowUPHeight = 0

        ' Fills the wall's bottom and top heights, in that order, into gridlowUPHeight and
        ' girderUPHeight; IsCross below needs them in the top-then-bottom order.
        GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, gridlowUPHeight, girderUPHeight)

        GetComponentLineGraphy(m_doc, m_app, girderElem)

        For Each PoleEle As Element In colCrossPole
            Dim PoleUPHeight = 0, PolelowUPHeight = 0
            GetPoleAbsoluteUDHeight(m_doc, PoleEle, PoleUPHeight, PolelowUPHeight)

            Dim crossType As Integer = 0

            ' Only poles whose height range overlaps the wall's height range are tested in plan.
            If IsCross(girderUPHeight, gridlowUPHeight, PoleUPHeight, PolelowUPHeight, crossType) Then
                Dim objCros As GraphicsBlock = Nothing

                GetComponentAreaGraphy(m_doc, m_app, PoleEle, objCros)
                If objCros Is Nothing Then Continue For

                If OverlayClass.IsLineOverAreaGraphy(griderobj, objCros) Then
                    Dim objCols() As GraphicsBlock = Nothing
                    ' Keeps the pieces of griderobj that lie over the pole outline; their summed
                    ' length is this pole's share.
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, griderobj, objCros, objCols)
                    If objCols Is Nothing Then Continue For
                    Dim sumLen As Double = 0
                    For Each curobj As GraphicsBlock In objCols
                        sumLen += curobj.CalcLen
                    Next
                    ' Poles whose overlapping pieces add up to zero or less are skipped, so their
                    ' outline is not recorded in PoleObj.
                    If sumLen <= 0 Then Continue For
                    PoleLen += sumLen

                    ' PoleObj grows by one slot per counted pole. A null array becomes one
                    ' element; a 2-element array is ReDim Preserve'd to upper bound 2, giving 3
                    ' elements, and the outline goes into index 2.
                    If PoleObj Is Nothing Then
                        ReDim PoleObj(0)
                    Else
                        ReDim Preserve PoleObj(PoleObj.Length)
                    End If
                    PoleObj(PoleObj.Length - 1) = objCros
                End If
            End If

        Next

        Return PoleLen
    End Function


    ''' <summary>
    ''' 获取勒脚的qq语句参数
    ''' </summary>
    ''' <param name="qqGraphy">勒脚的线</param>
    ''' <param name="wlist">墙图元集合</param>
    ''' <param name="isAddPoleSide">是否加梁侧</param>
    ''' <param name="isDedMCD">是否扣门窗洞</param>
    ''' <param name="IntOutParam">返回数组</param>
    ''' <remarks></remarks>
    Private Sub GetQQParam(ByVal qqGraphy As GraphicsBlock, ByVal wlist As List(Of Wall), ByVal isAddPoleSide As Boolean,
                           ByVal isDedMCD As Boolean, ByVal isAddHoleSide As Boolean, ByRef IntOutParam As Collection,
                           ByRef QM3DCheckIdClass As QM3DCheckIdClass, ByVal isQDorDE As Double, ByVal areaHoleCondition As Double)

        ' A new Collection is always returned, so callers get an empty collection rather than
        ' Nothing when there are no walls.
        IntOutParam = New Collection
        If wlist Is Nothing OrElse wlist.Count = 0 Then Return

        Dim len As Double = qqGraphy.CalcLen  '墙面长
        Dim PoleLen As Double = 0  '柱子长度
        Dim PoleHeight As Double = 0  '柱子高度

        Dim colWall As New Collection
        Dim QQMLC As Double = 0
        Dim strQQMLC As String = ""
        Dim QQMLCStall As Double = 0
        Dim strQQMLCStall As String = ""

        '获取墙高度
        Dim wallHeight = 0, wallBottomHeight = 0
        ' PoleHeight is the height span of the decoration element itself, not of each wall, so it
        ' is the same for every wall in the loop.
        GetWallAbsoluteUDHeight(m_doc, curEle, wallBottomHeight, wallHeight)
        PoleHeight = Abs(wallHeight - wallBottomHeight)

        For i As Integer = 0 To wlist.Count - 1
            Dim wx As Wall = wlist(i)
            Dim plyThick As Double = GetWallPlyByType(m_doc, wx)
            ' Writes lineDecoUpHeight and lineDecoDownHeight, class fields that the opening
            ' deduction below reads.
            GetLineDecorateUpDownheight(m_doc, wx, curEle, lineDecoUpHeight, lineDecoDownHeight)
            '长度
            Dim lenCross As GraphicsBlock = Nothing

            Dim outObj As GraphicsBlock = Nothing
            Dim crossObjs() As GraphicsBlock = GetWallSideParallelMidLine(wx, True) '获取连墙面的投影线
            ' Starts from a large value so the first side line always becomes the best match;
            ' after the loop, outObj is the side line nearest to qqGraphy, and dist is that
            ' distance.
            Dim dist As Double = 2147483647
            If Not (crossObjs Is Nothing) Then
                For Each curobj In crossObjs
                    Dim curDist As Double = Math.Abs(GetTwoObjDist(qqGraphy, curobj))
                    If curDist < dist Then
                        outObj = curobj
                        dist = curDist
                    End If
                Next
            End If

            Dim LineObj As GraphicsBlock = Nothing

            Dim CalcLineObj As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, wx)

            ' Only a wall whose location line is parallel to the decoration gets a projected
            ' length part. If it has no side line or no overlapping part, the whole wall is
            ' skipped.
            If LayerObjectClass.IsParallelObj(qqGraphy, CalcLineObj) Then
                lenCross = outObj
                If lenCross Is Nothing Then Continue For
                If TypeOf qqGraphy Is PolyLineBlock Then
                    ' Polylines are lengthened along joined walls from colWallLB before the
                    ' overlap is taken; arcs use the side line as found.
                    lenCross = GetWallExtensionSideLine(wx, lenCross, colWallLB)

                End If

                Dim ptS As PointDouble = Nothing, ptE As PointDouble = Nothing
                lenCross.GetBegEndPoint(ptS, ptE)
                ' Shifts the decoration line by the matched distance toward the side line's start
                ' point, so the two lie on top of each other and GetCrossPartObj can cut the
                ' shared part.
                Dim moveObj As GraphicsBlock = LayerObjectClass.GetMoveObj(qqGraphy, dist, ptS)
                LineObj = LayerObjectClass.GetCrossPartObj(lenCross, moveObj)
                If LineObj Is Nothing Then Continue For
            End If

            If LineObj IsNot Nothing Then
                If isAddPoleSide Then
                    ' PoleLen is declared outside the loop, so it keeps the last computed value
                    ' for walls that skip this step; it is only set when pole sides are requested.
                    PoleLen = CalcColumeSideLen(curEle, DedMcmPRECISION, colPole, colRoom, Me.colWall, colLineDecorate, QM3DCheckIdClass)
                End If
            Else   '如果不是平行墙，如果也是平行过来的线，则不再计算
                If LayerObjectClass.IsParallelObj(qqGraphy, CalcLineObj) Then
                    Continue For
                End If

            End If

            Dim objMove As GraphicsBlock = GetDecorateMoveToWallLocationLine(wx, curEle) '获得找到获取的CadObj

            Dim objCross As GraphicsBlock = Nothing
            objCross = LayerObjectClass.GetCrossPartObj(CalcLineObj, objMove)
            ' A nonzero isQDorDE selects the DE hole condition; zero selects the QD one. Either
            ' way colWall is filled with the openings' data.
            If isQDorDE <> 0 Then
                GetQQWindowParam(colMCD, wx, objCross, linearDecoHoleCondition, areaHoleCondition, colWall, QM3DCheckIdClass)
            Else
                GetQQWindowParam(colMCD, wx, objCross, linearDecoHoleConditionQD, areaHoleCondition, colWall, QM3DCheckIdClass)
            End If
            Dim QQPole As String = String.Empty
            Dim QQDMCDArea As Double = 0
            Dim strQQMCD As String = String.Empty
            Dim QQMCDStall As Double = 0
            Dim colQQStall As New Dictionary(Of Integer, Double)
            ' Returns the deducted area and also fills the text QQPole, the stall area and its
            ' text, which are added to the running totals below.
            QQDMCDArea = CalcTJXQQMLCArea(colMCD, curEle, wx, QQPole, QQMCDStall, strQQMCD, colQQStall, QM3DCheckIdClass)

            QQMLC += QQDMCDArea
            QQMLCStall += QQMCDStall
            ' The totals build across walls: each wall adds a "包含：" segment ending in "、", so
            ' later entries in IntOutParam carry the text and areas of all earlier walls.
            If strQQMLC = "" Then
                strQQMLC = "包含：" & QQPole & "、"
            Else
                strQQMLC += "包含：" & QQPole & "、"
            End If
            If strQQMLCStall = "" Then
                strQQMLCStall = "包含:" & strQQMCD & "、"
            Else
                strQQMLCStall += "包含:" & strQQMCD & "、"
            End If
            '去除梁洞高度
            Dim tjxHeight As Double = 0
            Dim tjx As Element = GetTJXbyNWQ(Me.colLineDecorate, m_doc, curEle)
            If Not (tjx Is Nothing) Then
                tjxHeight = GetWallHeight(m_doc, tjx)
                ' The key passed to Contains is the id as a string, the same key used by Add.
                ' Adding a duplicate key to a VB Collection throws, so each decoration is recorded
                ' once.
                If Not (QM3DCheckIdClass.colTJX.Contains(tjx.Id.IntegerValue.ToString)) Then
                    QM3DCheckIdClass.colTJX.Add(tjx.Id.IntegerValue, tjx.Id.IntegerValue.ToString)
                End If
            End If
            ' Gross figure before deductions. For example, len 3000, PoleLen 600 and tjxHeight 500
            ' give (3000 + 600) × 500 = 1,800,000.
            Dim LMHTjs As Double = (len + PoleLen) * tjxHeight  '梁洞墙体积

            If isDedMCD = True Then
                ' colWall holds five entries per opening, starting at index 1, so j visits 1, 6,
                ' 11 and so on. Entry j is the bottom height, j+1 the width, j+2 the height and
                ' j+3 the type name.
                For j As Integer = 1 To colWall.Count - 1 Step 5

                    ' intOutDownHeight is a class field. CInt rounds the decoration bottom height
                    ' to the nearest integer before the height ranges are compared.
                    intOutDownHeight = CInt(lineDecoDownHeight)
                    Dim qqTempHole As Integer = 0
                    Dim isCrossWindow As Boolean = IsCross(intOutDownHeight + tjxHeight, intOutDownHeight, CInt(colWall(j)) + CInt(colWall(j + 2)), CInt(colWall(j)), qqTempHole)
                    If isCrossWindow Then
                        ' Window-type openings are deducted by the area computed against the found
                        ' decoration element, and only when one exists. A throwaway check-id class
                        ' keeps those ids out of the caller's record.
                        If colWall(j + 3) = "窗" OrElse colWall(j + 3) = "门连窗" OrElse colWall(j + 3) = "飘窗" Then
                            If tjx IsNot Nothing Then
                                Dim strTJXMCD As String = ""
                                Dim tjxCheckIdClass As New QM3DCheckIdClass
                                Dim PoleDMC As Double = CalcTJXQQMLCArea(colMCD, tjx, wx, strTJXMCD, tjxCheckIdClass)
                                LMHTjs = LMHTjs - (PoleDMC)
                            End If
                        Else
                            ' For other openings, the overlap height that IsCross wrote into
                            ' qqTempHole is multiplied by the opening's j+1 entry. For example, an
                            ' overlap of 300 and a width of 900 remove 270,000.
                            LMHTjs -= (qqTempHole * CInt(colWall(j + 1)))
                        End If
                    End If
                Next
            End If
            ' Each wall appends exactly ten entries in this fixed order, so a reader must step
            ' through IntOutParam in blocks of ten by position.
            IntOutParam.Add(len)
            IntOutParam.Add(PoleLen)
            IntOutParam.Add(PoleHeight)
            ' The same colWall object is added for every wall, so every block refers to one
            ' shared, growing list of opening data.
            IntOutParam.Add(colWall) '包含的墙的扣减信息
            IntOutParam.Add(LMHTjs) '集体还剩下多少面积
            IntOutParam.Add(plyThick)
            IntOutParam.Add(strQQMLC)
            IntOutParam.Add(QQMLC)
            IntOutParam.Add(strQQMLCStall)
            IntOutParam.Add(QQMLCStall)

        Next

    End Sub

    ''' <summary>
    ''' 建筑立面
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcQQ()
        Dim qqHeight As Double = 0
        Dim qqWidth As Double = 0

        ' Also returns the decoration's height and width. For a rectangular element, the side
        ' faces below are not built and stay Nothing.
        Dim isRectWall As Boolean = IsRectangularWall(m_doc, curEle, qqHeight, qqWidth)

        Dim lenCrossSide As List(Of Wall) = Nothing
        Dim lenCrossSideQd As List(Of Wall) = Nothing
        ' When the DE and QD precisions are equal, the related walls are found once and the same
        ' list is shared; otherwise each precision gets its own list.
        If Me.DedMcmPRECISION = Me.DedMcmPRECISIONQD Then
            lenCrossSide = GetRelationWall(m_doc, colWallLB, curEle, CurGraphy, Me.DedMcmPRECISION)
            lenCrossSideQd = lenCrossSide
        Else
            lenCrossSide = GetRelationWall(m_doc, colWallLB, curEle, CurGraphy, Me.DedMcmPRECISION)
            lenCrossSideQd = GetRelationWall(m_doc, colWallLB, curEle, CurGraphy, Me.DedMcmPRECISIONQD)
        End If
        Dim dedMCDSideFacw As Face = Nothing
        Dim dedMCDSideSolid As Solid = Nothing
        Dim DEdkkSideFacw As Face = Nothing
        Dim DEdkkSideSolid As Solid = Nothing
        If Not isRectWall Then
            dedMCDSideFacw = GetSideFace(lenCrossSide, dedMCDSideSolid)
            DEdkkSideFacw = GetSideFace(lenCrossSideQd, DEdkkSideSolid)
        End If

        Dim ColSubQQ As Collection = Nothing
        Dim ColSubTJX As Collection = Nothing
        GetSubQQ(ColSubQQ)
        GetSubTJX(ColSubTJX)

        Dim dblMinArea As Double = 0
        Dim dblMaxArea As Double = 0
        Dim strKey As String = ck100
        GetConditionValue(strKey, dblMinArea, dblMaxArea)
        ' The area limits are scaled by 1000 × 1000 to match squared internal lengths. The /1000
        ' used below for 长度(m) shows that these lengths are millimetres.
        dblMinArea *= 1000 * 1000
        dblMaxArea *= 1000 * 1000

        ' len is the decoration line's length, and PoleHeight is its height span, from the same
        ' height query used in GetQQParam.
        Dim len As Double = CurGraphy.CalcLen  '墙面长
        Dim PoleHeight As Double = 0  '柱子高度

        Dim colWall As New Collection
        Dim RqMLC As Double = 0
        Dim strQMLC As String = ""
        '获取墙高度
        Dim wallHeight = 0, wallBottomHeight = 0
        GetWallAbsoluteUDHeight(m_doc, curEle, wallBottomHeight, wallHeight)
        PoleHeight = Abs(wallHeight - wallBottomHeight)

        Dim QM3DCheckIdClass As New QM3DCheckIdClass
        Dim IsQLC As Boolean = PubModule.IsUserDefineRule

        Dim Pfid As Integer = GetIntWallpfid()
        Dim cptClassName As Collection = GetClassnameCount(CurType)
        Dim CptResult As New Collection
        Dim CptResultQD As New Collection
        Dim strobjName As String = CurType
        Dim strType As String = String.Empty
        Dim context As String = ""
        ' context is built once and shared by every CalcResult. It holds the element, its family
        ' name, 属性 (内外线 for a polyline, 弧线 for an arc) and its length in metres, e.g. 3000 gives
        ' 3.
        AddCharacteristic(curEle, context)
        Dim rule As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), "族名称", m_doc)
        AddCharacteristic("族名称", rule, context)
        If TypeOf CurGraphy Is PolyLineBlock Then
            AddCharacteristic("属性", "内外线", context)
        ElseIf TypeOf CurGraphy Is ArcBlock Then
            AddCharacteristic("属性", "弧线", context)
        End If
        AddCharacteristic("长度(m)", CTDbl(PoleHeight / 1000), context)
        AddAnnotation(curEle, context)

        For Each curKey As String In cptClassName
            Dim CptEle As New Collection
            Dim CptRes As New CptLib.CalcResult With {.characteristic = context, .remark = GetRemark(curEle, curValue.cptClass, curKey)}
            Dim CptResQD As New CptLib.CalcResult With {.characteristic = context, .remark = GetRemark(curEle, curValue.cptClass, curKey)}
            CptRes.pfid = Pfid
            CptResQD.pfid = Pfid
            If curKey = "勒脚抹灰" Then
                CptRes.formula = ""
                CptRes.result = 0
                If PubModule.isQDDERule Then
                    Dim lstExpressionDE As ArrayList = Nothing
                    Dim lstExpressionQD As ArrayList = Nothing
                    ' GetUserDefineRule is on the left of AndAlso, so it always runs and fills
                    ' both expression lists, which the Else branch uses. When every DE and QD
                    ' setting also matches, one calculation serves both result sets and the same
                    ' CalcResult object is added to each.
                    If GetUserDefineRule(strobjName, curKey, lstExpressionDE, lstExpressionQD) AndAlso Me.DedMcmPRECISION = DedMcmPRECISIONQD AndAlso linearDecoHoleCondition = linearDecoHoleConditionQD AndAlso dblMinArea = dblMaxArea Then

                        CalcQqArea(dedMCDSideSolid, dedMCDSideFacw, lenCrossSide, len, qqHeight, isRectWall, lstExpressionDE, ColSubTJX, RqMLC, strQMLC, Me.DedMcmPRECISION, dblMinArea, CptRes, curKey, True)
                        CptResult.Add(CptRes, curKey) '加入结果
                        CptResultQD.Add(CptRes, curKey)
                    Else
                        ' DE results use lenCrossSide, the DE precision and dblMinArea; QD results
                        ' use lenCrossSideQd, the QD precision and dblMaxArea. The last argument
                        ' tells CalcQqArea which set it is filling.
                        CalcQqArea(dedMCDSideSolid, dedMCDSideFacw, lenCrossSide, len, qqHeight, isRectWall, lstExpressionDE, ColSubTJX, RqMLC, strQMLC, Me.DedMcmPRECISION, dblMinArea, CptRes, curKey, True)
                        CalcQqArea(DEdkkSideSolid, DEdkkSideFacw, lenCrossSideQd, len, qqHeight, isRectWall, lstExpressionQD, ColSubTJX, RqMLC, strQMLC, Me.DedMcmPRECISIONQD, dblMaxArea, CptResQD, curKey, False)
                        CptResult.Add(CptRes, curKey) '加入结果
                        CptResultQD.Add(CptResQD, curKey) '加入结果
                    End If
                Else
                    ' Without the combined DE/QD rule, the result comes from
                    ' GetDedectionsCheckContent and only goes into CptResult.
                    GetDedectionsCheckContent(curEle, CptEle, CurType, curKey, CptRes)
                    CptResult.Add(CptRes, curKey)
                End If

            ElseIf curKey = "勒脚涂刷" Then
                CptRes.formula = ""
                CptRes.result = 0
                Dim CptResX As New Collection
                Dim CptResXQD As New Collection
                If PubModule.isQDDERule Then
                    Dim lstExpressionDE As ArrayList = Nothing
                    Dim lstExpressionQD As ArrayList = Nothing
                    If GetUserDefineRule(strobjName, curKey, lstExpressionDE, lstExpressionQD) AndAlso Me.DedMcmPRECISION = DedMcmPRECISIONQD AndAlso linearDecoHoleCondition = linearDecoHoleConditionQD AndAlso dblMinArea = dblMaxArea Then

                        CalcQqArea(dedMCDSideSolid, dedMCDSideFacw, lenCrossSide, len, qqHeight, isRectWall, lstExpressionDE, ColSubTJX, RqMLC, strQMLC, Me.DedMcmPRECISION, dblMinArea, CptRes, curKey, True)
                        ' Here the QD result is a Copy of the DE one rather than the same object,
                        ' because GetXsPly takes both as separate inputs.
                        CptResQD = CptRes.Copy()
                    Else
                        CalcQqArea(dedMCDSideSolid, dedMCDSideFacw, lenCrossSide, len, qqHeight, isRectWall, lstExpressionDE, ColSubTJX, RqMLC, strQMLC, Me.DedMcmPRECISION, dblMinArea, CptRes, curKey, True)
                        CalcQqArea(DEdkkSideSolid, DEdkkSideFacw, lenCrossSideQd, len, qqHeight, isRectWall, lstExpressionQD, ColSubTJX, RqMLC, strQMLC, Me.DedMcmPRECISIONQD, dblMaxArea, CptResQD, curKey, False)
                    End If
                End If
                ' Splits the two area results into the CptResX and CptResXQD collections, which
                ' are then filed under curKey. If isQDDERule is off, CptRes has an empty formula
                ' and result 0, and CptResQD has only its characteristic, remark and pfid set.
                Call GetXsPly(curKey, CptRes, CptResQD, CptResX, CptResXQD, context)
                CptResult.Add(CptResXQD, curKey) '加入结果
                CptResultQD.Add(CptResX, curKey) '加入结果
            ElseIf curKey = "勒脚扣孔洞面积" Then
                Dim lstExpressionDE As ArrayList = Nothing
                Dim lstExpressionQD As ArrayList = Nothing
                ' Unlike the other two keys, this one is computed whether or not isQDDERule is
                ' set, using CalcQqKLArea with the same DE/QD split as above.
                If GetUserDefineRule(strobjName, curKey, lstExpressionDE, lstExpressionQD) AndAlso Me.DedMcmPRECISION = DedMcmPRECISIONQD AndAlso linearDecoHoleCondition = linearDecoHoleConditionQD AndAlso dblMinArea = dblMaxArea Then

                    CalcQqKLArea(dedMCDSideSolid, dedMCDSideFacw, lenCrossSide, len, qqHeight, isRectWall, lstExpressionDE, ColSubTJX, RqMLC, strQMLC, Me.DedMcmPRECISION, dblMinArea, CptRes, curKey, True)

                    CptResult.Add(CptRes, curKey) '加入结果
                    CptResultQD.Add(CptRes, curKey)
                Else
                    CalcQqKLArea(dedMCDSideSolid, dedMCDSideFacw, lenCrossSide, len, qqHeight, isRectWall, lstExpressionDE, ColSubTJX, RqMLC, strQMLC, Me.DedMcmPRECISION, dblMinArea, CptRes, curKey, True)
                    CalcQqKLArea(DEdkkSideSolid, DEdkkSideFacw, lenCrossSideQd, len, qqHeight, isRectWall, lstExpressionQD, ColSubTJX, RqMLC, strQMLC, Me.DedMcmPRECISIONQD, dblMaxArea, CptResQD, curKey, False)
                    CptResult.Add(CptRes, curKey) '加入结果
                    CptResultQD.Add(CptResQD, curKey)
                End If

            End If
        Next
        ' The DE and QD collections are only turned into item, list and enterprise results when
        ' the combined rule set is active.
        If PubModule.isQDDERule = True Then
            GetItemResult(CptResult, BaseGraphy.Mode.ZDYDE)
            GetItemResult(CptResultQD, BaseGraphy.Mode.ZDYQD)
            GetQDResult(CptResult, CptResultQD) '计算清单的结果
            GetEnterpriseResult(CptResultQD) '添加企业定额
        End If
    End Sub

End Class
