' Trims and clips stair-landing edge lines against beams, walls and cut regions, and parses rebar
' specification strings into counts and spacings for the landing slab. Plan points are PointDouble
' values in millimetres, while Revit geometry uses XYZ in feet, so every crossing between them
' multiplies or divides by 304.8. Beam and wall solids are read from IntersectEleDic, keyed by
' element IntegerValue, and every lookup is made only after IsCanGetGirderInfo accepts the
' element. Landing outlines are reduced by handing cut regions to BoardGraph.GetAreasTakeOutGir
' and keeping the largest resulting area. Rebar strings go through AnalyRebarInfo and CalcQbjl
' first, and AnalyzeRebarInfo then spreads the remaining length into a bar count or a spacing.
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports GraphicsMathLib
Imports RebarEngine
Imports RevitGeometryLib
Imports GraphicsBlock = CadLib.GraphicsBlock
Imports PointDouble = CadLib.PointDouble

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy
    '精度

    '已经计算过的梁图元信息

    ''' <summary>
    ''' 用 farPt 沿 lineAngle 方向的延长线与 ps 组成的边求交点 并用交点截短这条边
    ''' </summary>
    ''' <param name="ps">原点数组（注意这里的点是传引用过来的 会对其值直接进行改动）</param>
    ''' <param name="minPt">最小点（原则上不会改变）</param>
    ''' <param name="farPt">离d最远的点（原则上不会改变）</param>
    ''' <param name="lineAngle">farPt 延长线的角度（相对于xy平面）一般角度为正</param>
    ''' <returns>0:没有发生改变 -1:交点超出边长 1、发生改变 并且改变的是第一个下标 2、改变的是第二个下标</returns>
    Private Function DeductLenOfEdge(
        ByRef ps As PointDouble(),
        minPt As PointDouble,
        farPt As PointDouble,
        lineAngle As Double) As Integer

        ' A second point 100 units along lineAngle from farPt defines the cutting line, so only
        ' its direction matters and not the length chosen.
        Dim dist As Double = 100
        Dim farPt2 As PointDouble = ComponentMath.GetExtendPt(farPt, lineAngle, dist)

        '计算farPt farPt2 与 d ,e两点连接线的 交点 如果没有焦点 直接返回
        Dim coPt = ComponentMath.GetTowLineIntersecPt(ps(0), ps(1), farPt, farPt2)
        ' Returns 0 both when the lines are parallel and when the crossing falls outside the
        ' segment ps(0)-ps(1); in either case ps is left untouched.
        If ComponentMath.IsPtDblNothing(coPt) Then Return 0
        If Not ComponentMath.IsOnSect(coPt, ps(0), ps(1)) Then Return 0

        '计算相交点到 d, e的距离
        Dim tempDist As Double = ComponentMath.CalcDistance(ps(0), ps(1))

        ' If the crossing is as far from ps(0) as the full edge, the edge is not trimmed and -1 is
        ' returned, so the caller never gets a reversed or zero-length edge.
        Dim tempDist2 As Double = ComponentMath.CalcDistance(ps(0), coPt)

        '如果相交点到 d 的距离 >= de的距离 那么返回 避免出现负值
        If tempDist2 >= tempDist Then Return -1

        ' The point NormalLineInterSect gives for minPt on the edge line is the reference used to
        ' decide which endpoint the trim replaces.
        Dim normalPt = ComponentMath.NormalLineInterSect(minPt, ps(0), ps(1))

        ' Whichever endpoint is nearer that reference point is replaced. For example, dist1 = 300
        ' and dist2 = 50 replaces ps(1) and returns 2. A tie replaces ps(0) and returns 1.
        Dim dist1 As Double = ComponentMath.CalcDistance(normalPt, ps(0))
        Dim dist2 As Double = ComponentMath.CalcDistance(normalPt, ps(1))
        '筛选出 与 farpt 相连的那个点 将其改变为 coord

        If dist1 > dist2 Then
            ps(1) = coPt
            Return 2
        Else
            ps(0) = coPt
            Return 1
        End If

    End Function

    ''' <summary>
    ''' Measures the longest piece of the extended edge that lies inside any beam solid in colGirder
    ''' and returns it through maxWidth in millimetres. It also returns 1 or 2 for the endpoint of
    ''' ps nearer the crossing with obj's begin-end line. ps is only read here.
    ''' </summary>
    Private Function DeductLenOfEdge(
        ByRef ps As PointDouble(),
        obj As GraphicsBlock,
        colGirder As Collection,
        tempZ As Double,
        ByRef maxWidth As Double) As Integer

        ' Millimetres are converted to feet at elevation tempZ so that the line can be intersected
        ' with Revit solids.
        Dim pt1 = New XYZ(ps(0).X / 304.8, ps(0).Y / 304.8, tempZ)
        Dim pt2 = New XYZ(ps(1).X / 304.8, ps(1).Y / 304.8, tempZ)

        Dim curve As Curve = Line.CreateBound(pt1, pt2)

        '延长这条线
        curve = GeometryOperation.ExtendCurve(curve, 1000, 2, -9999)

        Dim objSpt As PointDouble = New PointDouble
        Dim objEpt As PointDouble = New PointDouble

        obj.GetBegEndPoint(objSpt, objEpt)

        '求这条线和obj边的交点
        Dim coPt = ComponentMath.GetTowLineIntersecPt(ps(0), ps(1), objSpt, objEpt)

        ' maxWidth is reset first, so it stays 0 when no beam qualifies or none of the solids
        ' meets the curve.
        maxWidth = 0
        Dim backVal As Integer = 0

        ' backVal becomes 1 when the crossing lies nearer ps(1), so the function returns 2 in that
        ' case and 1 otherwise, matching the index convention of the other overload.
        If ComponentMath.CalcDistance(coPt, ps(0)) > ComponentMath.CalcDistance(coPt, ps(1)) Then backVal = 1

        For Each girder As Element In colGirder
            If Not IsCanGetGirderInfo(girder) Then Continue For

            Dim tempGirderInfo As GirderInfoClass = IntersectEleDic(girder.Id.IntegerValue)

            '计算solid 与curve的交线
            Dim curveColl = GetSoildCurveIntersetct(tempGirderInfo.solid, curve, True)

            For Each tempCurve In curveColl
                If maxWidth < tempCurve.Length Then maxWidth = tempCurve.Length
            Next
        Next

        ' Feet are converted back to millimetres and rounded by CInt; for example 0.82 ft gives
        ' 249.936 mm, stored as 250.
        maxWidth = CInt(maxWidth * 304.8)

        Return backVal + 1
    End Function

    ''' <summary>
    ''' Gathers the GirderInfoClass of every landing beam and then every landing wall, keyed by the
    ''' element id string. The Contains check lets an element listed several times, or in both
    ''' dictionaries, enter only once, with its first occurrence kept.
    ''' </summary>
    Private Function GetLandIntersect(stairLand As StairLandClass) As Collection
        Dim Backcol = New Collection

        For Each pair In stairLand.landGirderDic
            Dim tempCol = pair.Value
            For Each element As Element In tempCol
                If Backcol.Contains(element.Id.ToString) Then Continue For
                If Not IsCanGetGirderInfo(element) Then Continue For
                Dim tempGirderInfo = IntersectEleDic(element.Id.IntegerValue)
                Backcol.Add(tempGirderInfo, element.Id.ToString)
            Next
        Next


        For Each pair In stairLand.landWallDic
            Dim tempCol = pair.Value
            For Each element As Element In tempCol
                If Backcol.Contains(element.Id.ToString) Then Continue For
                If Not IsCanGetGirderInfo(element) Then Continue For
                Dim tempGirderInfo = IntersectEleDic(element.Id.IntegerValue)
                Backcol.Add(tempGirderInfo, element.Id.ToString)
            Next
        Next

        Return Backcol
    End Function

    ''' <summary>
    ''' 获取移动后的线
    ''' </summary>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <param name="ang"></param>
    ''' <param name="moveLen"></param>
    Private Sub GetMoveLinePt(
        ByRef pt1 As PointDouble,
        ByRef pt2 As PointDouble,
        ang As Double,
        moveLen As Double)

        ' Both ends move by the same distance along the same angle, so the segment is shifted
        ' parallel to itself; because the parameters are ByRef, the caller's points are replaced.
        pt1 = ComponentMath.GetExtendPt(pt1, ang, moveLen)

        pt2 = ComponentMath.GetExtendPt(pt2, ang, moveLen)

    End Sub

    ''' <summary>
    ''' 获取截面层
    ''' </summary>
    ''' <param name="stairLand"></param>
    ''' <returns></returns>
    Private Function GetPlatFormCutObj(stairLand As StairLandClass, index As Integer, tempH As Double) As GraphicsBlock
        '获取楼梯的平台板边界 区分踏步下的
        '然后根据踏步的起始点 截取出前 后的区域 并判断是否存在墙
        '如果存在墙 那么切割出 剩余的部分 然后取面积最大的部分
        '如果不存在墙 那么 直接取面积最大的部分
        '历经坎坷 也是个遵循一个原则走的  离梯段最近的梯井是否是封闭的
        '如果封闭 那么不遍历 梯井是否是连通的
        Dim cutObjColl = stairLand.GetLandCutObjs(IntersectEleDic, tempH)
        '如果为空 则认为没有梯井孔洞 直接返回原来的板边界
        If cutObjColl Is Nothing OrElse cutObjColl.Count = 0 Then Return stairLand.oriObj
        '分两部分
        Dim cutFirstColl As Collection = New Collection
        ' Cut regions stored under the key equal to index form the first group and all other keys
        ' form the second group; null entries are skipped.
        Dim cutSecondColl As Collection = New Collection

        For Each pair In cutObjColl

            If pair.Value Is Nothing Then Continue For
            If pair.Key = index Then
                For Each item In pair.Value
                    cutFirstColl.Add(item.Value)
                Next
            Else
                For Each item In pair.Value
                    cutSecondColl.Add(item.Value)
                Next
            End If
        Next

        Dim obj As GraphicsBlock = stairLand.oriObj
        '发现可以组合的了 将当前的obj 加入 然后找到最大的
        If cutFirstColl.Count > 0 Then
            ' The original landing outline joins the first group, so GetMaxAreaGraphy can return
            ' either the outline itself or a larger combined region.
            cutFirstColl.Add(obj)
            obj = LayerObjectClass.GetMaxAreaGraphy(PubModule.CadObj, cutFirstColl)
        End If

        '梯井板边界
        Dim slotObj As GraphicsBlock = obj


        '实例化graphy 然后根据截断线进行截取
        Dim graphyObj As New RebarEngine.BoardGraph()
        '获取截断后大区域
        Dim landColl As New Collection
        ' The second group's regions are taken out of the chosen outline, and each remaining piece
        ' is collected in landColl.
        graphyObj.GetAreasTakeOutGir(slotObj, cutSecondColl, landColl)

        '获取最大的一个
        Dim maxObj As GraphicsBlock = Nothing
        ' Picks the largest piece by CalcArea; when several pieces share the same area, the first
        ' one met is kept because the comparison is strict.
        For Each tempObj As GraphicsBlock In landColl
            If maxObj Is Nothing OrElse maxObj.CalcArea < tempObj.CalcArea Then maxObj = tempObj

        Next

        cutFirstColl = New Collection
        cutFirstColl.Add(maxObj)

        ' The largest piece is passed through GetMaxAreaGraphy on its own, and if that yields
        ' Nothing the outline chosen before the cut step is returned instead.
        Dim backObj As GraphicsBlock = LayerObjectClass.GetMaxAreaGraphy(PubModule.CadObj, cutFirstColl)

        If backObj Is Nothing Then backObj = obj

        Return backObj
    End Function

    ''' <summary>
    ''' 获取去掉所有截断区域后的平台板边界
    ''' </summary>
    ''' <param name="stairLand"></param>
    ''' <param name="tempH"></param>
    ''' <returns></returns>
    Private Function GetPlatFormPureObj(stairLand As StairLandClass, tempH As Double) As GraphicsBlock
        ' Unlike GetPlatFormCutObj, every cut region under every key is removed from the original
        ' outline, with no split by index.
        Dim cutObjColl = stairLand.GetLandCutObjs(IntersectEleDic, tempH)
        '如果为空 直接返回原来的板边界
        If cutObjColl Is Nothing OrElse cutObjColl.Count = 0 Then Return stairLand.oriObj

        Dim cutColl As Collection = New Collection

        For Each pair In cutObjColl
            If pair.Value Is Nothing Then Continue For
            For Each item In pair.Value
                cutColl.Add(item.Value)
            Next
        Next

        '实例化graphy 然后根据截断线进行截取
        Dim graphyObj As New RebarEngine.BoardGraph()
        Dim landColl As New Collection
        graphyObj.GetAreasTakeOutGir(stairLand.oriObj, cutColl, landColl)

        ' The pieces are copied into a fresh Collection before GetMaxAreaGraphy picks the largest
        ' one.
        Dim areaColl As New Collection
        For Each tempObj As GraphicsBlock In landColl
            areaColl.Add(tempObj)
        Next

        '获取最大的一个
        Dim backObj As GraphicsBlock = LayerObjectClass.GetMaxAreaGraphy(PubModule.CadObj, areaColl)

        ' If no piece survives, the unmodified landing outline is returned, so callers always
        ' receive a boundary whenever stairLand.oriObj is set.
        If backObj Is Nothing Then backObj = stairLand.oriObj

        Return backObj
    End Function

    ''' <summary>
    ''' 根据相交的梁墙计算实际的边线 并保持原来的方向
    ''' </summary>
    ''' <param name="ps"></param>
    ''' <param name="iCol"></param>
    ''' <param name="stairLand"></param>
    ''' <param name="tempZ"></param>
    ''' <returns></returns>
    Private Function CalcTrueFbj(ps As PointDouble(), iCol As Collection, stairLand As StairLandClass, tempZ As Double) As PointDouble()
        ' The direction of the edge before clipping is recorded so that the clipped result can be
        ' put back into the same point order.
        Dim oriAngle As Double = ComponentMath.GetLineAngle(ps(1), ps(0))

        Dim pt1 = New XYZ(ps(0).X / 304.8, ps(0).Y / 304.8, tempZ)
        Dim pt2 = New XYZ(ps(1).X / 304.8, ps(1).Y / 304.8, tempZ)

        Dim curve As Curve = Line.CreateBound(pt1, pt2)

        ' Each solid clips the current curve to its longest piece inside that solid, and the next
        ' solid works on that piece, so the clipping accumulates. A solid that misses the curve
        ' leaves it unchanged.
        For Each girderInfo As GirderInfoClass In iCol
            Dim curveList = GetSoildCurveIntersetct(girderInfo.solid, curve, False)
            If curveList.Count = 0 Then Continue For

            '取最长的一段
            Dim maxCurve As Curve = Nothing
            Dim maxLen As Double = 0
            For Each tempCurve In curveList
                If tempCurve.Length > maxLen Then
                    maxCurve = tempCurve
                    maxLen = tempCurve.Length
                End If
            Next

            curve = maxCurve
        Next

        ' The clipped curve's ends are converted back to plan points in millimetres, losing Z.
        Dim spt As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(curve.GetEndPoint(0))
        Dim ept As PointDouble = RevitCXConversionLib.TransformGraphy.XYToPointDouble(curve.GetEndPoint(1))

        Dim newAngle As Double = ComponentMath.GetLineAngle(ept, spt)

        '方向一致则按原顺序 否则反转
        If Math.Abs(oriAngle - newAngle) < 1 Then
            ps(0) = spt
            ps(1) = ept
        Else
            ps(1) = spt
            ps(0) = ept
        End If

        Return ps
    End Function

    ''' <summary>
    ''' Removes the unit text "mm" and folds several unit characters into ㎡ so that later parsing
    ''' sees one symbol.
    ''' </summary>
    Private Function FormatString(value As String) As String
        value = value.Replace("mm", "")
        value = value.Replace("°", "㎡")
        value = value.Replace("㏕", "㎡")
        value = value.Replace("㎡g", "㎡")
        Return value
    End Function

    Private Function ReplaceChToEn(value As String) As String
        value = FormatString(value)
        ' Cyrillic Ф/ф and Greek Φ all become φ so the parser sees one diameter prefix.
        value = value.Replace("Ф", "φ")
        value = value.Replace("ф", "φ").Replace("Φ", "φ")
        ' String.Replace is literal, so the two characters \d, not a regex digit class, are turned
        ' into the full-width ＠.
        value = value.Replace("\d", "＠")
        Return value
    End Function

    ''' <summary>
    ''' 分析钢筋信息并计算根数
    ''' </summary>
    ''' <param name="bhc"></param>
    ''' <param name="gjxx"></param>
    ''' <param name="len"></param>
    ''' <returns></returns>
    Private Function AnalyzeRebarInfo(
        bhc As Integer,
        gjxx As String,
        len As Double,
        ByRef qbjl As String,
        ByRef reinInfoArr As ReinInfoAnalyClass(),
        ByRef space As Double,
        ByRef remainGJ As RemainGjClass,
        Optional qbNum As Double = 2) As Boolean

        ' A blank specification returns False with every ByRef output left as the caller passed
        ' it.
        If String.IsNullOrWhiteSpace(gjxx) Then Return False

        Dim reinInfo1 As ReinInfoAnalyClass = Nothing
        Dim reinInfo2 As ReinInfoAnalyClass = Nothing

        ' A specification containing "/" is split by SplitRebarInfo into two parts, each parsed on
        ' its own. Without "/", both array slots hold the same object, so the writes at the end
        ' touch one instance.
        If gjxx.Contains("/") Then

            Dim obliqueBarStr As String = ""
            Dim barStr As String = ""
            RebarEngine.ReinInfoAnalyClass.SplitRebarInfo(gjxx, obliqueBarStr, barStr)

            reinInfo1 = AnalyRebarInfo(obliqueBarStr)
            reinInfo2 = AnalyRebarInfo(barStr)
        Else
            reinInfo1 = AnalyRebarInfo(gjxx)
            reinInfo2 = reinInfo1
        End If


        If reinInfo1 Is Nothing OrElse reinInfo2 Is Nothing Then Return False

        ' The lap value is computed from the larger of the two diameters but the spacing of the
        ' first entry only, and qbjl is overwritten with the result.
        Dim maxZj As Double = Math.Max(reinInfo1.zj, reinInfo2.zj)
        Dim JM As Double = reinInfo1.JM


        qbjl = CalcQbjl(qbjl, maxZj, gjxx, bhc, JM)

        ' qbNum laps are deducted from the run. For example, len 3000, qbjl "100" and qbNum 2
        ' leave 2800. qbjl is a String that is converted implicitly here.
        len = len - qbNum * qbjl

        If len <= 0 Then Return False

        ' Style 1 keeps the given spacing and passes len / JM to SetNumericalValueByPrecision for
        ' the count. Style 2 keeps the given count and derives the spacing: 15 bars over 2800
        ' gives 2800 / 14 = 200. Any other style leaves count, spacing and space unchanged.
        Select Case reinInfo1.style
            Case 1
                reinInfo1.gs = SetNumericalValueByPrecision(calcAccuracy, len / JM)
                space = reinInfo1.JM
            Case 2
                If reinInfo1.gs > 1 Then
                    reinInfo1.JM = Math.Round(len / (reinInfo1.gs - 1), 2)
                    space = reinInfo1.JM
                Else
                    ' With a single bar, or none, there is no interval to divide, so the whole
                    ' remaining length becomes the spacing.
                    reinInfo1.JM = len
                    space = reinInfo1.JM
                End If


        End Select

        ' The remainder record is built from the lap-reduced length, the spacing and the count.
        remainGJ = Rebarengine.RemainGjClass.GetRemainClass(len, space, reinInfo1.gs)

        ' The second entry is given the count and spacing of the first, so both parts of a split
        ' specification are laid out identically.
        reinInfo2.gs = reinInfo1.gs
        reinInfo2.JM = reinInfo1.JM

        reinInfoArr = New ReinInfoAnalyClass() {reinInfo1, reinInfo2}

        Return True
    End Function

    ''' <summary>
    ''' Performs the same parse as the longer overload but returns only the two entries, and returns
    ''' Nothing when the input is blank or either part fails to parse.
    ''' </summary>
    Private Function AnalyzeRebarInfo(gjxx As String) As ReinInfoAnalyClass()
        If String.IsNullOrWhiteSpace(gjxx) Then Return Nothing

        Dim reinInfo1 As ReinInfoAnalyClass = Nothing
        Dim reinInfo2 As ReinInfoAnalyClass = Nothing

        If gjxx.Contains("/") Then

            Dim obliqueBarStr As String = ""
            Dim barStr As String = ""
            RebarEngine.ReinInfoAnalyClass.SplitRebarInfo(gjxx, obliqueBarStr, barStr)

            reinInfo1 = AnalyRebarInfo(obliqueBarStr)
            reinInfo2 = AnalyRebarInfo(barStr)
        Else
            reinInfo1 = AnalyRebarInfo(gjxx)
            reinInfo2 = reinInfo1
        End If
        If reinInfo1 Is Nothing OrElse reinInfo2 Is Nothing Then Return Nothing

        Return New ReinInfoAnalyClass() {reinInfo1, reinInfo2}
    End Function

    Private Function AnalyRebarInfo(gjxx As String) As ReinInfoAnalyClass
        If String.IsNullOrWhiteSpace(gjxx) Then Return Nothing
        Dim reinInfo = ReinInfoAnalyClass.AnalyBaseRebarInfo(gjxx)

        If reinInfo Is Nothing Then Return Nothing
        ' Each parsed entry is completed by SetOtherValue with the current element, parameter
        ' manager and StrPaTson before it is returned.
        reinInfo.SetOtherValue(Nothing, CElem, ParamMgr, StrPaTson, "0.5")

        Return reinInfo
    End Function

    ''' <summary>
    ''' Expects an array of at least two entries, such as the ones the AnalyzeRebarInfo overloads
    ''' build.
    ''' </summary>
    Private Function GetMaxReinZJ(reinInfoArr As ReinInfoAnalyClass()) As Double
        Dim maxZJ As Double = Math.Max(reinInfoArr(0).zj, reinInfoArr(1).zj)
        Return maxZJ
    End Function

    ''' <summary>
    ''' 计算钢筋搭接量
    ''' </summary>
    ''' <param name="qbjl"></param>
    ''' <param name="zj"></param>
    ''' <param name="gjxx"></param>
    ''' <param name="bhc"></param>
    ''' <param name="jm"></param>
    ''' <returns></returns>
    Private Function CalcQbjl(qbjl As String, zj As Double, gjxx As String, bhc As Double, jm As Double) As String
        ' Lower-casing lets the "max" test below match any case.
        qbjl = qbjl.ToLower.Replace("Ф", "φ")
        ' A spacing that is not positive is replaced by 1000000 when the expression contains "max"
        ' and by 0 otherwise, so the expression still evaluates.
        If Not jm > 0 Then
            If qbjl.Contains("max") Then
                jm = 1000000
            Else
                jm = 0
            End If
        End If

        ' The expression's variables φ, 间距 and 钢筋直径 are bound to bhc, the spacing and the
        ' diameter.
        Dim jssMap As New Rebarengine.JssMapData(New String() {"φ", "间距", "钢筋直径"},
                                                 New Object() {bhc, jm, zj}, False)
        Try
            Dim result = RebarEngine.JSSRegexClass.GetCalcValue(qbjl, jssMap)
            ' The result is never smaller than bhc. For example, an expression that evaluates to
            ' 120 with bhc 100 gives "120", and any evaluation error yields bhc itself.
            qbjl = Max(bhc, result.Value).ToString
        Catch ex As Exception
            qbjl = CStr(bhc)
        End Try

        Return qbjl
    End Function

    ''' <summary>
    ''' 反转数组
    ''' </summary>
    ''' <param name="arr"></param>
    ''' <returns></returns>
    Private Function ReverseArr(arr As XYZ()) As XYZ()
        ' Null or empty input yields Nothing rather than an empty array.
        If arr Is Nothing OrElse arr.Length = 0 Then Return Nothing

        ' VB declares the upper bound here, so the new array has the same length as arr.
        Dim backArr(arr.Length - 1) As XYZ

        For i As Integer = 0 To arr.Length - 1
            backArr(arr.Length - 1 - i) = arr(i)
        Next

        Return backArr
    End Function

    Private Function GetGirderBhc(colProfile As Collection, oriBhc As Integer) As Integer
        Dim tempBhc As Integer = oriBhc
        If colProfile Is Nothing Then Return tempBhc
        ' A profile entry "b" overrides the default value; a missing profile or a missing key
        ' leaves oriBhc.
        If colProfile.Contains("b") Then tempBhc = CInt(colProfile("b"))

        Return tempBhc
    End Function

    ''' <summary>
    ''' 获取楼板与梁交叉部分
    ''' </summary>
    ''' <param name="landClass"></param>
    ''' <param name="GirderCol"></param>
    ''' <param name="curve"></param>
    ''' <returns></returns>
    Private Function CalcCurveToGirderSolid(landClass As StairLandClass,
                                                   GirderCol As Collection,
                                                   curve As Curve) As Dictionary(Of String, Collection)
        ' For each beam in each group, records through SetStartAndEnd the piece of the curve
        ' inside that beam's solid whose midpoint lies within the landing outline.
        Dim backDic As New Dictionary(Of String, Collection)

        If GirderCol Is Nothing OrElse GirderCol.Count = 0 Then Return backDic

        Dim spt As XYZ = curve.GetEndPoint(0)
        Dim ept As XYZ = curve.GetEndPoint(1)
        Dim vec As XYZ = ept - spt

        ' originCurve is narrowed to each recorded piece, so a later beam is intersected with the
        ' already clipped curve rather than the full one.
        Dim originCurve = curve

        For Each col As Collection In GirderCol
            For Each landelement As Element In col

                ' spt and ept are re-read from the current, possibly clipped, curve at the start
                ' of every element, and they are passed to SetStartAndEnd with that element's
                ' piece.
                spt = originCurve.GetEndPoint(0)
                ept = originCurve.GetEndPoint(1)

                If Not IsCanGetGirderInfo(landelement) Then Continue For
                Dim landInfo As GirderInfoClass = IntersectEleDic(landelement.Id.IntegerValue)


                '校正交点顺序
                Dim ptArr As List(Of XYZ) = RebarFunc.GraphicOperation.GetOrderIntersectXyz(
                    curve,
                    landInfo.solid
                )

                Dim curveList As List(Of Curve) = GetSoildCurveIntersetct(landInfo.solid, originCurve, False)

                ' An element whose solid misses the curve is skipped, and entries already
                ' collected are kept.
                If curveList Is Nothing OrElse curveList.Count = 0 Then Continue For

                If curveList.Count = 1 Then
                    Dim tempPt1 As XYZ = curveList(0).GetEndPoint(0)
                    Dim tempPt2 As XYZ = curveList(0).GetEndPoint(1)

                    ' The piece's midpoint is converted to millimetres and tested against the
                    ' landing outline, so a piece lying outside the slab is not recorded.
                    Dim tempCoor As New PointDouble((tempPt1.X + tempPt2.X) / 2 * 304.8, (tempPt1.Y + tempPt2.Y) / 2 * 304.8)

                    If Not LayerObjectClass.IsVisible(landClass.oriObj, tempCoor) Then
                        Continue For
                    End If

                    originCurve = curveList(0)

                    SetStartAndEnd(backDic,
                                              0,
                                              landInfo,
                                              tempPt1,
                                              tempPt2,
                                              spt,
                                              ept
                                              )

                    Continue For
                Else
                    ' With several pieces, only the first whose midpoint lies inside the landing
                    ' outline is recorded, and the rest are ignored.
                    For Each tempCurve In curveList
                        Dim tempPt1 As XYZ = tempCurve.GetEndPoint(0)
                        Dim tempPt2 As XYZ = tempCurve.GetEndPoint(1)

                        Dim tempCoor As New PointDouble((tempPt1.X + tempPt2.X) / 2 * 304.8, (tempPt1.Y + tempPt2.Y) / 2 * 304.8)

                        If Not LayerObjectClass.IsVisible(landClass.oriObj, tempCoor) Then
                            Continue For
                        End If

                        originCurve = tempCurve

                        SetStartAndEnd(backDic,
                                              0,
                                              landInfo,
                                              tempPt1,
                                              tempPt2,
                                              spt,
                                              ept
                                              )

                        Exit For
                    Next
                End If
            Next
        Next

        Return backDic
    End Function
End Class
