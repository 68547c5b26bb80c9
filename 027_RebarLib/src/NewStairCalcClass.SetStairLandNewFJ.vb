' Builds the additional bottom bars of a stair landing slab. It parses the bar specification and
' finds the landing edge segment where the drawn line starts. It then lays evenly spaced bars
' across that segment, clips each one against the landing's cut outline and the girders beside it,
' and adds start and end anchorage before passing the points to CalcNewRebar. Lengths are worked
' in millimetres and divided by 304.8 when applied to Revit XYZ points, which are in feet. Bar
' pieces that begin at their anchor point also fill a NegTendonsClass record, which is stored in
' fbjDic under the edge index. The helpers at the end pick the widest girder, find the girders
' that hold a point, order a piece's endpoints and find the far exit point through a girder solid.
Imports RebarFunc.GraphicOperation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CXSolidClass
Imports CadLib
Imports Func.ThreeDCalcClass
Imports GraphicsMathLib
Imports Autodesk
Imports RebarEngine
Imports CxGeometryLib.GeneralGeometry
Imports CadLib.LayerDealClass
Imports CadLib.CadParafileFunc
Imports CadLib.ListClass
Imports CadLib.CADFileFunc

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy

#Region "平台板下部附加钢筋"

    ''' <summary>
    ''' gjxx holds the bar type, optionally followed by "|" and an extra value that ends up in
    ''' ngTendons.fbjValue. ps(0) and ps(1) are the drawn bar line, and ps(0) must lie on an edge of
    ''' the landing's top outline or nothing is produced.
    ''' </summary>
    Private Sub Set_StairLand_New_FJ(ByVal gjName As String, ByVal gjxx As String, ByVal ps As PointDouble(),
                                     ByVal stairLand As StairLandClass, ByRef fbjDic As Dictionary(Of Integer, NegTendonsClass))
        Dim fdmc As String = ""
        Dim cd As String = ""
        If gjxx.Contains("|") Then
            Dim index = gjxx.IndexOf("|")
            fdmc = gjxx.Substring(0, index)
            ' The length Length - index - 2 drops the character after "|" and the final character
            ' too. For "abc|de", index is 3 and Substring(4, 1) gives "d".
            cd = gjxx.Substring(index + 1, gjxx.Length - index - 2)
        Else
            fdmc = gjxx
        End If
        Dim reInfo = AnalyRebarInfo(fdmc)
        If reInfo Is Nothing Then Exit Sub '判断钢筋型号是否准确

        ' The landing's stored rotation is negated, and each bar point is rotated by it about cpt
        ' before any geometry test.
        Dim angle As Double = -angCol(stairLand.stairLand.Id.ToString)
        Dim lbObj = stairLand.topObj
        Dim cpt = stairLand.cpt
        ' The slab top is converted to millimetres and lowered by tbHou plus the cover ptbbhc. The
        ' result is the bar plane height used for the XYZ points and for the girder-solid test.
        Dim maxZ = Math.Round(stairLand.maxZ * 304.8 - (tbHou + ptbbhc))
        Dim normal As New XYZ(0, 0, -1) '钢筋的法向(用不到)
        Dim rebarOrientation As RebarHookOrientation = RebarHookOrientation.Left '整体钢筋的方向

        ' isAddHook decides the minimum remaining length a bent-down anchorage leg needs further
        ' on: 4.5 bar diameters with a hook, 3 without.
        Dim isAddHook As Boolean = CheckIsAddHook(isHook, reInfo.lb)
        '判断起始点在某个区域内
        Dim resCol As collection = Nothing
        ' resCol is a 1-based VB Collection. Item 1 is the edge index, item 2 the polyline path
        ' and item 3 the segment the point lies on.
        JudgePsOnPath(ps(0), lbObj, resCol)
        If resCol Is Nothing OrElse resCol.Count = 0 Then Exit Sub
        Dim firstAngle = GetLineAngle(ps(1), ps(0)) '起始点钢筋线的角度
        Dim pathObj As GraphicsBlock = CType(resCol(2), GraphicsBlock)
        If TryCast(pathObj, PolyLineBlock) Is Nothing Then Exit Sub
        Dim firstPt As New PointDouble
        Dim endPt As New PointDouble
        pathObj.GetBegEndPoint(firstPt, endPt)
        ' The fold angle is taken between the drawn line and the path start. Values over 90 are
        ' folded back, so 120 becomes 60, which keeps sinValue between 0 and 1.
        Dim foldAngle = GetTowLinesAngle(ps(1), firstPt, ps(0))
        If foldAngle > 90 Then foldAngle = Math.Abs(180 - foldAngle)
        Dim sinValue = Math.Abs(Math.Sin(Math.PI * foldAngle / 180))
        ' startIndex selects both the side that is cut here and the girder group searched for each
        ' bar.
        Dim startIndex = CInt(resCol(1))
        '获取第index侧裁剪的对象
        Dim cutObj = GetPlatFormCutObj(stairLand, startIndex, maxZ)

        '获取钢筋在属于的那段线上
        pathObj = CType(resCol(3), GraphicsBlock)
        ' firstPt and endPt are overwritten, so from here on they are the ends of the single
        ' segment that holds ps(0), not of the whole path.
        pathObj.GetBegEndPoint(firstPt, endPt)
        ' Variable map for the configurable formulas; the names listed here are what the formula
        ' text can refer to.
        Dim mapr As New JssMapData(New String() {"PTBBHC", "JM", "ZJ", "Height", "Height"},
                                   New Object() {ptbbhc, reInfo.JM, reInfo.zj, stairLand.Height, stairLand.Height}, False)
        Dim mgvalue As Double = 0
        Dim disvalue As String
        '副筋起始点向端部偏移值
        Dim chs As String = ReplaceChToEn(GetCalcSetValueByName("SL边方式"))
        ' The "SL边方式" formula gives mgvalue, the distance kept clear at each end of the segment
        ' before the first and last bar.
        CalcFormulaValue(chs, mapr, mgvalue, disvalue)

        ' The spacing JM is stretched by 1/sin of the fold angle so it is measured along the
        ' segment. For example, JM 200 at a fold angle of 30 degrees gives 400.
        Dim frgs = Math.Round(reInfo.JM / sinValue)
        Dim jg As Double
        Dim len As Double
        Dim jsl As Integer
        len = CalcDistance(firstPt, endPt)
        ' The bar count comes from the clear length divided by the stretched spacing, rounded by
        ' the "SL间距" precision setting. For example, len 3000 and mgvalue 50 give 2900/400 = 7.25.
        jsl = SetNumericalValueByPrecision("SL间距", (len - 2 * mgvalue) / frgs)
        ' The actual spacing spreads the bars evenly across the clear length. If the count came
        ' out as 8, jg would be 2900/7 ≈ 414.3. A single bar gives jg 0, so it sits at sp.
        jg = If(jsl > 1, (len - 2 * mgvalue) / (jsl - 1), 0)
        Dim lineAg1 = Math.Round(CalcDistance(ps(0), ps(1)))
        Dim sp1AngleN = GetLineAngle(endPt, firstPt)
        Dim sp As PointDouble = GetExtendPt(firstPt, sp1AngleN, mgvalue)
        ' sp is the first bar start, moved mgvalue into the segment. ep keeps the drawn line's
        ' direction and length.
        Dim ep As PointDouble = GetExtendPt(sp, firstAngle, lineAg1)

        '副筋标记信息
        Dim ptbbhcFJ As String = ReplaceChToEn(GetCalcSetValueByName("SL搭长方式"))
        Dim lapLen As Double = 0
        Dim fjlb As String = ""
        CalcFormulaValue(ptbbhcFJ, mapr, lapLen, fjlb)
        ' The lap label gets the same "|…)" wrapping as the anchorage label marg, so both
        ' concatenate the same way into the length text.
        fjlb = "|" & fjlb & ")"

        '平台板与楼梯连接方式
        Dim lt_type As String = GetCalcSetValueByName("SL平台板下部与梯梁拉结方式")
        Dim ptbbhcMG = ReplaceChToEn(GetCalcSetValueByName("SL另边方式"))

        ' dt maps each landing side index to the cut blocks of the girders that meet that side,
        ' keyed by girder id in IntersectEleDic.
        Dim dt = stairLand.GetLandCutObjs(IntersectEleDic, maxZ)
        Dim ngTendons As New NegTendonsClass
        Dim pts As PointDouble() = Nothing
        Dim ymPts As PointDouble() = Nothing
        Dim farPt As New PointDouble
        ' farDis and farPt track the longest single-piece bar recorded, and its end becomes
        ' ngTendons.farPt.
        Dim farDis = Double.MinValue
        ' Each bar is moved m spacings along the segment direction from the first bar, then
        ' rotated into the landing frame.
        For m = 0 To jsl - 1
            Dim sp1 = GetExtendPt(sp, sp1AngleN, m * jg)
            Dim ep1 = GetExtendPt(ep, sp1AngleN, m * jg)
            RotatePoint(sp1, angle, cpt)
            RotatePoint(ep1, angle, cpt)
            Dim firstAngle1 = GetLineAngle(ep1, sp1)

            Dim slPt As PointDouble = sp1
            '获取最后一根分布筋的线段在平台板的对应梯梁内的方形段
            Dim lineIndex = GetLandFjFarLineIndex(sp1, ep1, stairLand.oriObj)
            '获取起始点与平台梯梁的交点
            Dim intersecEle As GirderInfoClass = Nothing
            Dim intersecPt As New PointDouble
            Dim dicTag As Dictionary(Of Integer, GraphicsBlock) = Nothing
            dt.TryGetValue(startIndex, dicTag)
            ' Only girders on the start side are tested. A girder counts when its location line
            ' crosses the bar inside its own length, and the bar, lengthened 100 backwards, passes
            ' through its solid at the bar height. The widest such girder wins.
            If dicTag IsNot Nothing Then
                For Each kv In dicTag
                    Dim key = kv.Key
                    If IsCanGetGirderInfo(key) Then
                        Dim gird2 = IntersectEleDic(key)
                        Dim gb = gird2.GetGirderLocation(m_doc)
                        Dim gp1 As New PointDouble
                        Dim gp2 As New PointDouble
                        gb.GetBegEndPoint(gp1, gp2)
                        Dim ipt = GetTowLineIntersecPt(sp1, ep1, gp1, gp2)
                        If IsPtDblNothing(ipt) Then Continue For
                        If Not IsOnSect(ipt, gp1, gp2) Then Continue For
                        Dim pt1 As PointDouble = GetExtendPt(sp1, firstAngle1 + 180, 100)
                        Dim solid = gird2.solid
                        If Not IsCrossGirderSolid(ep1, pt1, maxZ / 304.8, solid) Then Continue For
                        If intersecEle Is Nothing OrElse intersecEle.width < gird2.width Then
                            intersecEle = gird2
                            intersecPt = ipt
                        End If
                    End If
                Next
            End If

            Dim slPt1 As PointDouble = Nothing
            Dim len1 As Double = lineAg1
            Dim marg As String = ""
            Dim margvalue As Double = 0
            Dim girderWidth As Double = 0
            Dim girderWidthGS As Double = 0
            If intersecEle IsNot Nothing Then
                ' The girder width and cover are divided by sinValue so they are measured along
                ' the slanted bar. For example, a width of 200 at sin 0.5 gives 400.
                girderWidth = Math.Round(intersecEle.width / sinValue)
                girderWidthGS = Math.Round(ptbbhc / sinValue)
                ' With a girder, the bar's anchor start is the girder centreline on the bar line.
                slPt1 = GetExtendPt(intersecPt, firstAngle1, girderWidth / 2)

                CalcMgValue(ptbbhcMG, reInfo.zj, reInfo.lb,
                            girderWidth, girderWidthGS, stairLand.Height, margvalue, marg)

                marg = "|" & marg & ")"

                ' The tie method shortens the bar's span. "钢筋外皮" subtracts the full skewed width
                ' and adds back the skewed cover, "钢筋中线" subtracts half the width, and any other
                ' value keeps the drawn length.
                Select Case lt_type
                    Case "钢筋外皮"
                        len1 = lineAg1 - girderWidth + girderWidthGS
                    Case "钢筋中线"
                        len1 = lineAg1 - girderWidth / 2
                    Case Else
                        len1 = lineAg1
                End Select

            Else
                ' Without a girder, the anchor start sits one cover length in from the bar start.
                slPt1 = GetExtendPt(sp1, firstAngle1, ptbbhc)
            End If

            '另侧拉结点
            Dim slPt2 = GetExtendPt(slPt1, firstAngle1, len1)
            Dim lineObj = LayerObjectClass.ConstructGraphy(slPt1, slPt2)

            ' The anchor line is clipped by the cut outline of this side. Each returned piece
            ' becomes its own bar, and a bar that returns nothing is skipped.
            Dim lineCol = GetLineOverGraphy(lineObj, cutObj)
            If lineCol Is Nothing Then Continue For

            '副筋锚入平台板内
            If lineCol.Length = 1 Then
                Dim lt1 As New PointDouble
                Dim lt2 As New PointDouble
                lineCol(0).GetBegEndPoint(lt1, lt2)
                GetOrderFjPt(slPt1, lt1, lt2)
                If IsSamePoint(lt1, slPt1) Then
                    If ngTendons IsNot Nothing Then
                        If pts Is Nothing Then
                            ngTendons.mAng = firstAngle1
                            pts = New PointDouble(1) {}
                            If OverlayClass.IsPointInGraphy(stairLand.oriObj, lt1) Then
                                pts(0) = lt1
                            Else
                                pts(0) = slPt
                            End If
                            pts(1) = lt2
                        End If
                        Dim dis = CalcDistance(lt1, lt2)
                        If dis > farDis Then
                            farDis = dis
                            farPt = lt2
                        End If
                    End If
                End If
            End If

            For Each gb2 In lineCol
                '确定全部点坐标
                gb2.GetBegEndPoint(sp1, ep1)
                ' Endpoints are ordered so sp1 is the end nearer the anchor start. The "start"
                ' anchorage rules below therefore always apply to that end.
                GetOrderFjPt(slPt1, sp1, ep1)
                Dim begXyz As XYZ = PointDoubleToXYZ(sp1, maxZ)
                Dim endXyz As XYZ = PointDoubleToXYZ(ep1, maxZ)
                Dim dirXyz As New XYZ((endXyz - begXyz).X, (endXyz - begXyz).Y, 0)
                Dim fjps As New List(Of XYZ)
                Dim begMg As String = ""
                Dim endMg As String = ""
                '约束条件出现之前
                If IsSamePoint(sp1, slPt1) Then
                    If intersecEle IsNot Nothing Then

                        endMg = "平台板另一侧算起段+905"
                        Dim gs = Math.Round(girderWidth - girderWidthGS)
                        ' The anchorage can run straight for gs, which is the skewed girder width
                        ' less the cover. Any excess over gs becomes a leg bent down, but only if
                        ' it is over 25 and meets the diameter minimum. For example, margvalue 500
                        ' and gs 300 leave 200, which for a 20 mm bar exceeds both 90 and 60, so
                        ' the leg is added. Otherwise only gs goes into the label.
                        If margvalue > gs Then
                            Dim ep_2 = Func.ThreeDCalcClass.GetExpendPt(begXyz, -dirXyz, gs / 304.8)
                            Dim dis = margvalue - gs
                            If dis > 25 Then
                                If (isAddHook AndAlso dis >= 4.5 * reInfo.zj) OrElse
                                    (Not isAddHook AndAlso dis >= 3 * reInfo.zj) Then
                                    Dim ep_3 = Func.ThreeDCalcClass.GetExpendPt(ep_2, -XYZ.BasisZ, dis / 304.8)
                                    fjps.Add(ep_3)
                                    begMg = marg & "|905"
                                Else
                                    begMg = gs & "|905"
                                End If
                            Else
                                begMg = gs & "|905"
                            End If

                            fjps.Add(ep_2)
                        Else
                            Dim ep_2 = Func.ThreeDCalcClass.GetExpendPt(begXyz, -dirXyz, margvalue / 304.8)
                            fjps.Add(ep_2)
                            begMg = marg & "|905"
                        End If
                    Else
                        Dim mg = lapLen
                        Dim lapMg = fjlb
                        Dim ep_3 = Func.ThreeDCalcClass.GetExpendPt(begXyz, -XYZ.BasisZ, mg / 304.8)
                        fjps.Add(ep_3)
                        fjps.Add(begXyz)
                        endMg = "其他-901"
                        begMg = lapMg & "|905"
                    End If
                Else
                    ' A piece that starts elsewhere is anchored into whichever girders hold its
                    ' start point, if any.
                    Dim listEle As List(Of GirderInfoClass) = Nothing
                    Dim eleIndex As Integer = 0
                    GetAnchorGirderInfo(sp1, dt, listEle, eleIndex)
                    If listEle Is Nothing OrElse listEle.Count = 0 Then
                        If OverlayClass.IsOnObjPath(cutObj, sp1) Then
                            ' An end lying on the cut outline is pulled inward by one cover before
                            ' the lap leg is added.
                            begXyz = Func.ThreeDCalcClass.GetExpendPt(begXyz, dirXyz, ptbbhc / 304.8)
                        End If

                        Dim mg = lapLen
                        Dim lapMg = fjlb
                        Dim ep_2 = Func.ThreeDCalcClass.GetExpendPt(begXyz, -XYZ.BasisZ, mg / 304.8)
                        fjps.Add(ep_2)
                        fjps.Add(begXyz)
                        endMg = "其他-901"
                        begMg = lapMg & "|905"
                    Else
                        Dim leGirderInfo = GetTheMaxWidthGirder(listEle) '找最宽的
                        '获取最远处点
                        Dim ep_2 = Func.ThreeDCalcClass.GetExpendPt(begXyz, -dirXyz, leGirderInfo.width)
                        ' The search line runs from the far end through the start and one girder
                        ' width past it. Its exit from the widest girder's solid gives le, the
                        ' straight length available inside that girder.
                        Dim ep_3 = GetTheFarIntersectXyz(endXyz, ep_2, leGirderInfo)
                        If IsXYZDblNothing(ep_3) Then Continue For

                        Dim le = Math.Round(Func.ThreeDCalcClass.CalcDistance(begXyz, ep_3))
                        ' The cover is scaled by how much longer le is than the girder width. For
                        ' example, le 400, width 200 and ptbbhc 20 give 40.
                        Dim marg1 = Math.Round(le / leGirderInfo.width * ptbbhc)
                        '斜线段
                        Dim margValue1 As String = ""
                        Dim margvalue1_B As Double = 0
                        ' The configured "SL另边方式" formula applies only when the anchoring girder
                        ' belongs to the start side; any other side uses the fixed "其他-901" rule.
                        If eleIndex = startIndex Then
                            CalcMgValue(ptbbhcMG, reInfo.zj, reInfo.lb,
                                        le, marg1, stairLand.Height, margvalue1_B, margValue1)
                            margValue1 = "|" & margValue1 & ")"
                            endMg = "平台板另一侧算起段+905"
                        Else
                            CalcMgValue("其他-901", reInfo.zj, reInfo.lb,
                                        le, marg1, stairLand.Height, margvalue1_B, margValue1)
                            endMg = "其他-901"
                        End If


                        Dim lth = le - marg1
                        ' This follows the same straight-then-bend rule as the start girder case,
                        ' with lth = le - marg1 as the straight limit.
                        If margvalue1_B > lth Then
                            Dim ep_4 = Func.ThreeDCalcClass.GetExpendPt(begXyz, -dirXyz, lth / 304.8)
                            Dim dis = margvalue1_B - lth '剩余长度
                            If dis > 25 Then
                                If (isAddHook AndAlso dis >= 4.5 * reInfo.zj) OrElse
                                    (Not isAddHook AndAlso dis >= 3 * reInfo.zj) Then
                                    Dim ep_5 = Func.ThreeDCalcClass.GetExpendPt(ep_4, -XYZ.BasisZ, dis / 304.8)
                                    fjps.Add(ep_5)
                                    begMg = margValue1 & "|905"
                                Else
                                    begMg = lth & "|905"
                                End If
                            Else
                                begMg = lth & "|905"
                            End If
                            fjps.Add(ep_4)
                        Else
                            Dim ep_4 = Func.ThreeDCalcClass.GetExpendPt(begXyz, -dirXyz, margvalue1_B / 304.8)
                            fjps.Add(ep_4)
                            begMg = margValue1 & "|905"
                        End If

                    End If
                End If

                Dim endMgValue As String = ""
                Dim endMgptbbhc As String = ""
                Dim listEleOther As List(Of GirderInfoClass) = Nothing
                Dim eleIndexOther As Integer = 0
                ' The end anchorage mirrors the start: a lap leg when no girder holds ep1,
                ' otherwise a straight run into the widest girder with the same bend rule. Its
                ' points are appended after the start points, so fjps runs from one tip to the
                ' other.
                GetAnchorGirderInfo(ep1, dt, listEleOther, eleIndexOther)
                If listEleOther Is Nothing OrElse listEleOther.Count = 0 Then
                    If OverlayClass.IsOnObjPath(cutObj, ep1) Then
                        endXyz = Func.ThreeDCalcClass.GetExpendPt(endXyz, -dirXyz, ptbbhc / 304.8)
                    End If

                    Dim mg = lapLen
                    Dim lapMg = fjlb
                    Dim ep_4 = Func.ThreeDCalcClass.GetExpendPt(endXyz, -XYZ.BasisZ, mg / 304.8)
                    fjps.Add(endXyz)
                    fjps.Add(ep_4)
                    endMgptbbhc = "|905" & lapMg
                    endMgValue = "其他-901"
                Else
                    Dim leGirderInfo = GetTheMaxWidthGirder(listEleOther)
                    '获取最远处点
                    Dim ep_2 = Func.ThreeDCalcClass.GetExpendPt(endXyz, dirXyz, leGirderInfo.width)
                    Dim ep_3 = GetTheFarIntersectXyz(begXyz, ep_2, leGirderInfo)
                    If IsXYZDblNothing(ep_3) Then Continue For

                    Dim le = Math.Round(Func.ThreeDCalcClass.CalcDistance(endXyz, ep_3))

                    Dim marg1 = Math.Round(le / leGirderInfo.width * ptbbhc)
                    '斜线段
                    Dim margValue1 As String = ""
                    Dim margvalue1_B As Double = 0
                    ' At this end, the configured formula applies when the girder side equals the
                    ' side found by GetLandFjFarLineIndex for this bar.
                    If lineIndex = eleIndexOther Then
                        CalcMgValue(ptbbhcMG, reInfo.zj, reInfo.lb,
                                    le, marg1, stairLand.Height, margvalue1_B, margValue1)
                        margValue1 = "|" & margValue1 & ")"
                        endMgValue = "其他-901"
                    Else
                        CalcMgValue("其他-901", reInfo.zj, reInfo.lb,
                                           le, marg1, stairLand.Height, margvalue1_B, margValue1)
                        endMgValue = "其他-901"
                    End If

                    Dim lth = le - marg1
                    If margvalue1_B > lth Then
                        Dim ep_4 = Func.ThreeDCalcClass.GetExpendPt(endXyz, dirXyz, lth / 304.8)
                        Dim dis = margvalue1_B - lth '剩余长度
                        fjps.Add(ep_4)
                        If dis > 25 Then
                            If (isAddHook AndAlso dis >= 4.5 * reInfo.zj) OrElse
                                (Not isAddHook AndAlso dis >= 3 * reInfo.zj) Then
                                Dim ep_5 = Func.ThreeDCalcClass.GetExpendPt(ep_4, -XYZ.BasisZ, dis / 304.8)
                                fjps.Add(ep_5)
                                endMgptbbhc = "|905" & margValue1
                            Else
                                endMgptbbhc = "|905" & lth
                            End If
                        Else
                            endMgptbbhc = "|905" & lth
                        End If
                    Else
                        Dim ep_4 = Func.ThreeDCalcClass.GetExpendPt(endXyz, dirXyz, margvalue1_B / 304.8)
                        fjps.Add(ep_4)
                        endMgptbbhc = "|905" & margValue1
                    End If


                End If

                Dim rebarLen = Math.Round(Func.ThreeDCalcClass.CalcDistance(begXyz, endXyz))
                ' The length is taken between the possibly adjusted start and end. Pieces under 30
                ' produce no rebar.
                If rebarLen < 30 Then Continue For
                ' The length text is the start anchorage label, then the rounded length, then the
                ' end label, so the "|…)" wrappers added above become separators here.
                Dim lenInfo = begMg & rebarLen & endMgptbbhc
                Dim presentPro = endMg & "|9-2" & endMgValue
                Dim gjh = name & gjName
                CalcNewRebar(fdmc, gjh, gjpd, reInfo.zj, reInfo.lb, ClassName, ClassName,
                             reInfo.djType, fjps, lenInfo, presentPro,
                             reInfo.barType, 1, "", jg, Nothing,
                             isAddHook, Dhxs, Zc, RebarStyle.Standard, rebarOrientation, rebarOrientation, False, Nothing, True)
            Next
        Next

        ' The ngTendons record is filled only if some bar was recorded. It is keyed by the edge
        ' index from resCol, and Dictionary.Add throws if that key is already in fbjDic.
        If ngTendons IsNot Nothing AndAlso pts IsNot Nothing Then
            ngTendons.name = gjName & "负筋为"
            ngTendons.foldAng = foldAngle
            ngTendons.fbjValue = cd
            ngTendons.index = resCol(1)
            ngTendons.farPt = farPt
            ngTendons.oriLineAngle = sp1AngleN
            ' The polyline for this edge is read from the top outline, which must be a UnionBlock.
            ' Its first two points are rotated into the same frame as the bars so that lineAngle
            ' is comparable with mAng.
            Dim lbPs = CType(CType(stairLand.topObj, UnionBlock).data(ngTendons.index), PolyLineBlock).ps
            RotatePoint(lbPs(0), angle, cpt)
            RotatePoint(lbPs(1), angle, cpt)
            Dim lineAngle = GetLineAngle(lbPs(1), lbPs(0))
            ngTendons.lineAngle = lineAngle
            If pts IsNot Nothing Then
                ngTendons.ps = pts
            ElseIf ymPts IsNot Nothing Then
                ngTendons.ps = ymPts
            End If
            fbjDic.Add(ngTendons.index, ngTendons)
        End If


    End Sub

    ''' <summary>
    ''' Returns the farthest of the two points the helper gives back; callers treat a result that
    ''' IsXYZDblNothing flags as no anchorage and skip the piece.
    ''' </summary>
    Private Function GetTheFarIntersectXyz(ByVal begXyz As XYZ, ByVal endXyz As XYZ, ByVal anchorGirderInfo As GirderInfoClass) As XYZ
        Dim ltob As Curve = Line.CreateBound(begXyz, endXyz)
        Dim stP As XYZ = Nothing
        Dim endP As XYZ = Nothing
        GetTheClosestAndFarthestIntersection(ltob, anchorGirderInfo.solid, stP, endP)
        Return endP
    End Function

    ''' <summary>
    ''' The list must hold at least one girder, since item 0 is read first. On equal widths the
    ''' earlier girder is kept.
    ''' </summary>
    Private Function GetTheMaxWidthGirder(ByVal listGirderInfo As List(Of GirderInfoClass)) As GirderInfoClass
        Dim reGirder = listGirderInfo(0)
        For Each girderInfo As GirderInfoClass In listGirderInfo
            If girderInfo.width > reGirder.width Then reGirder = girderInfo
        Next
        Return reGirder
    End Function


    ''' <summary>
    ''' Sides are scanned in dictionary order. The girders whose cut block holds the point are
    ''' collected, and the scan stops at the first side with any. If none match, the list is empty
    ''' and reIndex is left as passed in.
    ''' </summary>
    Private Sub GetAnchorGirderInfo(ByVal oPt As PointDouble, ByVal landCutDic As Dictionary(Of Integer, Dictionary(Of Integer, GraphicsBlock)),
                                    ByRef listGirderInfo As List(Of GirderInfoClass), ByRef reIndex As Integer)
        listGirderInfo = New List(Of GirderInfoClass)
        For Each kv In landCutDic
            Dim index = kv.Key

            For Each kv2 In kv.Value
                If OverlayClass.IsOnObjPath(kv2.Value, oPt) Then
                    listGirderInfo.Add(IntersectEleDic(kv2.Key))
                End If
            Next
            If listGirderInfo.Count > 0 Then
                reIndex = index
                Exit For
            End If
        Next
    End Sub


    ''' <summary>
    ''' Swaps the two points so pt1 is the one nearer referPt; on a tie the order stays as given.
    ''' </summary>
    Private Sub GetOrderFjPt(ByVal referPt As PointDouble, ByRef pt1 As PointDouble, ByRef pt2 As PointDouble)
        Dim dis1 = CalcDistance(referPt, pt1)
        Dim dis2 = CalcDistance(referPt, pt2)
        If dis1 > dis2 Then
            Dim temPt = pt2
            pt2 = pt1
            pt1 = temPt
        End If
    End Sub

#End Region


End Class
