' Lays out the vertical bars of the upper and lower layers of a civil defense wall part as Revit
' rebar, and provides the helpers that spacing and wall-end logic rely on. The main routine gets
' two rings of 2D anchor points from RFQLimb. It turns them into 3D points in the wall's frame,
' then reads one reinforcement row per bar group from a DataSet. For each bar in a group it builds
' a polyline with optional end legs, moves it along the wall, and passes it to CalcNewRebar. The
' smaller functions give a tie plane normal, the distribution data and wall-end intersection
' points.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports DevExpress.XtraEditors

Imports CadLib
Imports CxGeometryLib
Imports CXSolidClass
Imports Func
Imports GraphicsMathLib
Imports RebarEngine
Imports RebarFunc
Imports RevitGeometryLib
Imports RevitTranCxSolid
Imports Rvt = Autodesk.Revit.DB

Partial Public Class CivilDefenseWallClass
    Inherits RebarLib.BaseGraphy
    ''' <summary>
    ''' 上下层竖向钢筋布置
    ''' </summary>
    ''' <param name="partSolid"></param>
    ''' <param name="centerXyz"></param>
    ''' <param name="HSize"></param>
    ''' <param name="MaxCJ"></param>
    ''' <param name="MaxGJ"></param>
    ''' <remarks></remarks>
    Private Sub LayoutOfUpperAndLowerHoopRebar(partSolid As CivilPartSolidClass, centerXyz As Autodesk.Revit.DB.XYZ, HSize As CivilWallExtendH, MaxCJ As Double, MaxGJ As Double) '上下层竖向钢筋布置
        '获取一圈竖向筋的定位点
        Call RFQLimb.init(bhc + (MaxGJ / 2))
        Dim allJMdian As New Collection
        Dim centerDian As New PointDouble()
        ' Fills allJMdian with OrderFidsInfo items. Their recindex values become the dictionary
        ' keys below, and the same zero-based index is later used as a string key into this
        ' Collection.
        Call RFQLimb.GetLimbObjOfRFQ_SX(curEle, partSolid.PartSolid, curEle.Name, partSolid.keyName, partSolid.lx, HSize.HSize, allJMdian, centerDian)

        Dim lingXyz As Autodesk.Revit.DB.Curve = CivilElem.mLocationCurve
        Dim lingPt As Autodesk.Revit.DB.LocationPoint = CivilElem.mLocationPoint '基点
        Dim basePt As Autodesk.Revit.DB.XYZ = lingPt.Point '基点  
        Dim rotation As Double = lingPt.Rotation
        ' Rotates about the vertical axis through the element's location point by its rotation.
        ' This carries section-plane points into the wall's actual orientation.
        Dim revitTran As Transform = Autodesk.Revit.DB.Transform.CreateRotationAtPoint(XYZ.BasisZ, rotation, basePt) '图纸转实体的转换矩阵

        Dim tpt As New Autodesk.Revit.DB.XYZ(basePt.X, Unit.CovertToYC(centerXyz.X), Unit.CovertToYC(centerXyz.Y)) '基点

        '得到转换的XYZ集合
        Dim dicPt As New Dictionary(Of Integer, Autodesk.Revit.DB.XYZ)
        For Each jm As OrderFidsInfo In allJMdian
            Dim recPt As PointDouble = jm.recPt
            ' The 2D X becomes Revit Y and the 2D Y becomes Revit Z, so the section is drawn in
            ' the vertical plane X = basePt.X before the rotation is applied.
            tpt = New Autodesk.Revit.DB.XYZ(basePt.X, Unit.CovertToYC(recPt.X), Unit.CovertToYC(recPt.Y)) '基点
            tpt = revitTran.OfPoint(tpt)
            ' Keyed by recindex. A duplicate index would make Add throw.
            dicPt.Add(jm.recindex, tpt)
        Next
        If dicPt Is Nothing OrElse dicPt.Count = 0 Then Return
        '获取一圈构件筋的定位点
        Call RFQLimb.init(bhc + MaxGJ + MaxCJ / 2)
        Dim cjAllJMdian As New Collection
        ' Reuses centerDian and the same part data, but with the deeper offset, so each index in
        ' dicCJXyz lines up with the same index in dicPt.
        Call RFQLimb.GetLimbObjOfRFQ_SX(curEle, partSolid.PartSolid, curEle.Name, partSolid.keyName, partSolid.lx, HSize.HSize, cjAllJMdian, centerDian)
        Dim dicCJXyz As New Dictionary(Of Integer, Autodesk.Revit.DB.XYZ)
        For Each jm As OrderFidsInfo In cjAllJMdian
            Dim recPt As PointDouble = jm.recPt
            tpt = New Autodesk.Revit.DB.XYZ(basePt.X, Unit.CovertToYC(recPt.X), Unit.CovertToYC(recPt.Y)) '基点
            tpt = revitTran.OfPoint(tpt)
            dicCJXyz.Add(jm.recindex, tpt)
        Next
        '得到节点的XYZ集合
        Dim b = Autodesk.Revit.DB.Transform.CreateRotation(XYZ.BasisZ, rotation)
        Dim BaseVX As Autodesk.Revit.DB.XYZ
        ' BaseVX is the world X axis rotated by the element rotation. It is the direction along
        ' which every bar copy is moved.
        BaseVX = b.OfPoint(XYZ.BasisX)
        'XYZ.BasisX  X轴
        Dim rotationVar = Autodesk.Revit.DB.Transform.CreateRotation(XYZ.BasisZ, Math.PI / 2)
        ' The PullOut flag changes which reinforcement rows Get_RFQ_gjzs_gj_ins_info returns for
        ' this part.
        Dim PullOut As Boolean = PolegjzsClass.IsRFQInstance(curEle.Name, partSolid.keyName, True)
        Dim tempDt As DataSet = Get_RFQ_gjzs_gj_ins_info(partSolid.keyName, partSolid.lx, PullOut) '以板构件的配筋信息
        If tempDt Is Nothing Then Return
        Dim QD_Reinforce_fj1RebarType As String = CElem.GetProItemValueByName(ProName_RFQDKQDPeiJin_SX)
        Dim QD_Reinforce_fj2RebarType As String = CElem.GetProItemValueByName(ProName_RFQDKKDPeiJin_SX)
        Dim QD_Reinforce_fj1RebarTypeHookS As RebarHookOrientation
        Dim QD_Reinforce_fj2RebarTypeHookS As RebarHookOrientation
        ' Both end hooks are always oriented Left for every bar created here.
        QD_Reinforce_fj1RebarTypeHookS = RebarHookOrientation.Left
        QD_Reinforce_fj2RebarTypeHookS = RebarHookOrientation.Left

        ' These separate counters number the two kinds of bar groups on their own, so each lock
        ' name gets its own running suffix.
        Dim QD_Reinforce_fjAfter As Integer = 0 '新建的筋的数量
        Dim KDKD_ReinforceAfter As Integer = 0
        For Each rows As DataRow In tempDt.Tables(0).Rows
            Dim spName As String = CStr(rows("GJxx"))
            Dim geinforceArray() As String = GetSplitRebarInfo(spName) '所有分布筋
            Dim allInfoList As New List(Of ReinInfoAnalyClass), leftOrRightSXgeinforInfo As ReinInfoAnalyClass
            For Each sp In geinforceArray
                leftOrRightSXgeinforInfo = GetNewPoleBaseInfo(sp, K_bhc._50994)
                If leftOrRightSXgeinforInfo Is Nothing Then Continue For '钢筋不符合规范
                allInfoList.Add(leftOrRightSXgeinforInfo)
            Next
            ' The row is skipped if any bar spec in it failed to parse. This keeps allInfoList the
            ' same length as the split spec list.
            If allInfoList.Count <> geinforceArray.Length Then Continue For '分布筋信息不符合
            Dim GJBHZ_fj1 = rows("GJTXXXhijk").ToString.TrimEnd(","c)
            Dim GJBHZBCH_fj1 = CType(rows("TXXXbcn_A"), String) '箍筋拐点处 筋040.gif中的 bcn
            Dim GJBHZXH_fj1 = CType(rows("TXXXxyzm"), String) '箍筋2拐点处 筋040.gif中的 xyzm 
            Dim GJJFormula_fj1 = CType(rows(K_bhc._51188), String) '第一个筋脚的计算公式
            Dim GJJFormula_fj2 = CType(rows(K_bhc._51214), String) '最后一个筋脚的计算公式
            Dim WZHJ_fj1 = CType(rows("WZHJ"), String) '外转会筋
            Dim TopChongFu = CType(rows("TXXXIZCFZ"), String)
            Dim QD_Reinforce_fj1_w = "", QD_Reinforce_fj2_n = ""
            ' The extra text is built only when the column differs from BtCN_bhc._8418. Otherwise
            ' an empty string goes to CalcNewRebar.
            If WZHJ_fj1 <> BtCN_bhc._8418 Then QD_Reinforce_fj1_w = K_bhc._11182 & WZHJ_fj1
            If TopChongFu <> BtCN_bhc._8418 Then QD_Reinforce_fj2_n = K_bhc._11182 & TopChongFu
            Dim LineArray_fj1 As List(Of String) = GJBHZ_fj1.Split(","c).ToList
            Dim LineArray_TXfj1_first As New List(Of String) '钢筋拐点处 筋040.gif中的 bcn
            ' Leg anchor indices are read only when a leg formula exists for that end. Without a
            ' formula, that end adds no points.
            If Not String.IsNullOrWhiteSpace(GJJFormula_fj1) Then LineArray_TXfj1_first = Split(GJBHZBCH_fj1, K_bhc._1440).ToList
            Dim LineArray_TXfj1_Second As New List(Of String) '钢筋拐点处 筋040.gif中的 xyzm
            If Not String.IsNullOrWhiteSpace(GJJFormula_fj2) Then LineArray_TXfj1_Second = Split(GJBHZXH_fj1, K_bhc._1440).ToList
            Dim LineArray_TXfj1 = New List(Of String)
            LineArray_TXfj1.AddRange(LineArray_TXfj1_first)
            LineArray_TXfj1.AddRange(LineArray_fj1)
            ' The combined order is first-leg indices, then the main path, then last-leg indices.
            ' This full sequence is used only to classify the bar position.
            LineArray_TXfj1.AddRange(LineArray_TXfj1_Second)

            '把线圈中的定位筋的值转化为底标志的值 
            Dim guJjdbzdian As New List(Of PointDouble)
            For Each StrVar As String In LineArray_TXfj1
                If String.IsNullOrWhiteSpace(StrVar) OrElse Not IsNumeric(StrVar) Then Continue For
                ' Indices in the data are one-based. For example, "3" becomes index 2 in both
                ' allJMdian and dicPt.
                Dim indvar As Integer = CType(StrVar, Integer) - 1
                Dim ddv As PointDouble = CType(allJMdian(CType(indvar, String)), OrderFidsInfo).recPt
                guJjdbzdian.Add(ddv)
            Next
            Dim AllLineGuJXyz = New List(Of Autodesk.Revit.DB.XYZ)
            ' Only the main path indices go into the 3D segment list. Legs are built separately
            ' once their lengths are known.
            For Each StrVar As String In LineArray_fj1
                If String.IsNullOrWhiteSpace(StrVar) OrElse Not IsNumeric(StrVar) Then Continue For
                Dim indvar As Integer = CType(StrVar, Integer) - 1
                Dim ddv As XYZ = dicPt(indvar)
                AllLineGuJXyz.Add(ddv)
            Next
            '合并三维线约束
            AllLineGuJXyz = GraphicOperation.CombineThreedCurve(AllLineGuJXyz)
            Dim AllLineGuJCuve = New List(Of CXSolidClass.CxCurve)
            For i = 0 To AllLineGuJXyz.Count - 2
                AllLineGuJCuve.Add(TransformCxAndRvt.RvtCurveToCxCurve(Rvt.Line.CreateBound(AllLineGuJXyz(i), AllLineGuJXyz(i + 1))))
            Next
            ' The result chooses the naming branch and the bar type below, based on the 2D points
            ' of the full sequence including legs.
            Dim bIsguJ As Boolean = PoleBaseClass.JudgeGJPt(guJjdbzdian) '判断位置

            Dim curBarKinds As String = QD_Reinforce_fj1RebarType
            Dim gzName = ""
            Dim gzLockname = ""
            If bIsguJ Then
                QD_Reinforce_fjAfter = QD_Reinforce_fjAfter + 1
                gzName = partSolid.keyName & sbPd_bhc._14666
                gzLockname = gzName & QD_Reinforce_fjAfter
                ' Bars judged to be in this position use the second bar-type property instead of
                ' the first.
                curBarKinds = QD_Reinforce_fj2RebarType
            Else
                KDKD_ReinforceAfter = KDKD_ReinforceAfter + 1
                '根据ins的值
                If String.IsNullOrWhiteSpace(GJJFormula_fj1) AndAlso String.IsNullOrWhiteSpace(GJJFormula_fj2) Then
                    gzName = partSolid.keyName & SbBHC_bhc._30812
                Else
                    gzName = partSolid.keyName & SbBHC_bhc._51520
                End If
                gzLockname = gzName & KDKD_ReinforceAfter
            End If
            '计算钢筋的中间距
            Dim gjInfo As ReinInfoAnalyClass = allInfoList(0)
            Dim calSetVarForGJ = GetCalcSetValueByName(PolegjzsClass.ProName_RFQGJ_JSJL_SX)
            ' beginToBCzyH is the distance from the wall edge to the first bar, calculated by
            ' CalcQbjl from the first spec's diameter and spacing.
            Dim beginToBCzyH As Double = CDbl(MyBase.CalcQbjl(calSetVarForGJ, gjInfo.zj, bhc, gjInfo.JM, True))  '得到起点处钢筋到边距中心线的距离 Qbjl
            ' The usable length is DKKD minus that distance at both ends. For example, DKKD = 1000
            ' and an edge distance of 50 give ksjz = 900, and a row with no positive length is
            ' skipped.
            Dim ksjz As Double = CivilElem.DKKD - (2 * beginToBCzyH)
            If ksjz <= 0 Then '开始计算钢筋的份
                Continue For
            End If
            Dim gjBjl As Double = gjInfo.JM
            Dim gjFj As Integer = gjInfo.gs
            Dim n As String = ""

            ' If only a spacing is given, the count comes from ksjz/JM. For example, 900/200 = 4.5
            ' is rounded according to the bar kind's precision, and n keeps the formula text.
            If gjFj = 0 AndAlso gjInfo.JM > 0 Then
                gjFj = MyBase.SetNumericalValueByPrecision(curBarKinds, ksjz / (gjInfo.JM))
                n = MyBase.SetNumericalCalculationFormula(curBarKinds, ksjz & sbPd_bhc._10882 & gjInfo.JM)
            ElseIf gjInfo.JM = 0 AndAlso gjFj > 1 Then
                gjBjl = (ksjz) / (gjFj - 1)
                n = gjFj
            End If
            ' At least two bars are always placed. With two bars the spacing equals the full
            ' usable length, so they sit at both ends.
            If gjFj < 2 Then
                gjFj = 2
                n = gjFj
                gjBjl = (ksjz) / (gjFj - 1)
            End If

            Dim PoleG As Integer = gjFj
            ' NoOperation adds nothing to PoleG. PoleG is a separate copy, so gjFj is not changed
            ' by the ByRef call.
            Dim mreinforceBlanking = StirrupArrangeProcessing(ArrangementRoots.NoOperation, ksjz, gjBjl, PoleG)
            For i = 0 To gjFj - 1
                ' Bars alternate between the first two parsed specs: even positions use spec 0 and
                ' odd positions use spec 1.
                gjInfo = allInfoList(i Mod 2)  '分布筋总的信息
                ' The offset of bar i from the wall start is the layout move length plus the edge
                ' distance. It is used later to move every point of this bar.
                Dim Extratbzs As Double = RemainGjClass.CalcLayoutMoveLen(i, gjFj, gjInfo.zj, gjBjl, mreinforceBlanking) + beginToBCzyH '得到移位数
                Dim JsJMPara As New JssMapData(ProName_RFQGJ_JSJL_bhc, gjInfo.zj, False) '构造计算计算脚的值
                '&&&&&&&&&&&&&&处理筋的描述
                Dim curStirrupDesStr As String = ""
                Dim GjLen As String = K_bhc._12332 '如果有钢筋脚的话就告知 脚长为多少

                ' A single-segment bar is described as its length plus two diameters.
                ' Multi-segment bars add up each segment length plus the GetResize correction from
                ' its neighbours.
                If AllLineGuJCuve.Count = 1 Then '直线的话
                    curStirrupDesStr = (CInt(AllLineGuJCuve.Item(0).CalcDistance) + (gjInfo.zj * 2)).ToString
                Else
                    For m = 0 To AllLineGuJCuve.Count - 1
                        Dim preCurve As CxCurve = Nothing
                        If m <> 0 Then preCurve = AllLineGuJCuve.Item(m - 1)
                        Dim curCurve As CxCurve = AllLineGuJCuve.Item(m)
                        Dim Nextcuve As CxCurve = Nothing
                        If m <> AllLineGuJCuve.Count - 1 Then Nextcuve = AllLineGuJCuve.Item(m + 1)
                        curStirrupDesStr = curStirrupDesStr & K_bhc._1374 & CStr(MyBase.GetResize(gjInfo.lb, gjInfo.zj, curCurve, preCurve, Nextcuve) + CInt(curCurve.CalcDistance))
                    Next
                    ' Each part was prefixed with the separator, so the leading one is trimmed.
                    curStirrupDesStr = curStirrupDesStr.TrimStart("+"c)
                End If

                Dim guJJpt1 As New List(Of XYZ) '最后的加的点
                If Not String.IsNullOrWhiteSpace(GJJFormula_fj1) Then
                    Dim StuList As JssResult = MyBase.CalcFormulaValue(GJJFormula_fj1, JsJMPara, gjInfo.zj, gjInfo.lb, CElem.Tqd, CElem.Kzdj, CElem.JTBFL)
                    ' A leg is added only when its formula gives a positive length. In that case
                    ' the leg text is put in front of the description and the leg-length marker is
                    ' updated.
                    If StuList.Value > 0 Then
                        GjLen = K_bhc._51286 & GjLen
                        curStirrupDesStr = StuList.Express & K_bhc._1374 & curStirrupDesStr
                        '获取第一点
                        Dim beginPt = dicPt(CType(LineArray_fj1.First, Integer) - 1)
                        Dim SubLen As Double = StuList.Value
                        ' Walks the first-leg anchors backwards from the first main point. While
                        ' the leg is longer than the next corner distance, it uses up that run and
                        ' moves on; otherwise it cuts the leg at the remaining length.
                        For j = LineArray_TXfj1_first.Count - 1 To 0 Step -1 '钢筋拐点处
                            Dim StrVar As String = LineArray_TXfj1_first(j)
                            If String.IsNullOrWhiteSpace(StrVar) OrElse Not IsNumeric(StrVar) Then Continue For
                            Dim indvar = CType(StrVar, Integer) - 1
                            Dim ddv As XYZ = dicPt(indvar)
                            If j <> 0 Then
                                ' Distances are in Revit internal feet and are multiplied by 304.8
                                ' to compare with millimetre lengths. For example, a 300 mm leg
                                ' with a corner 200 mm away leaves 300 − (200 + zj).
                                If StuList.Value > beginPt.DistanceTo(ddv) * 304.8 Then
                                    SubLen = SubLen - (beginPt.DistanceTo(ddv) * 304.8 + gjInfo.zj) '减的长度
                                    beginPt = ddv '开始点变为新的点
                                Else '直接的使用这个点重新计算
                                    ddv = beginPt + (ddv - beginPt).Normalize() * SubLen / 304.8
                                End If
                            Else '直接这个长度是否需要减去直径
                                ' The last anchor always places the leg end at the remaining
                                ' length along the direction from the current start point.
                                ddv = beginPt + (ddv - beginPt).Normalize() * SubLen / 304.8
                            End If
                            guJJpt1.Add(ddv)
                        Next
                    End If
                End If
                Dim guJJpt2 As New List(Of XYZ) '最后一个筋的脚点
                If Not String.IsNullOrWhiteSpace(GJJFormula_fj2) Then
                    Dim StuList As JssResult = MyBase.CalcFormulaValue(GJJFormula_fj2, JsJMPara, gjInfo.zj, gjInfo.lb, CElem.Tqd, CElem.Kzdj, CElem.JTBFL)
                    If StuList.Value > 0 Then
                        GjLen = GjLen & K_bhc._51304
                        curStirrupDesStr = curStirrupDesStr & K_bhc._1374 & StuList.Express
                        '获取最后一点
                        Dim endPt As XYZ = dicPt(CType(LineArray_fj1.Last, Integer) - 1)
                        Dim SubLen As Double = StuList.Value
                        ' The last leg is walked forwards from the last main point, with the same
                        ' consume-or-cut rule as the first leg.
                        For j = 0 To LineArray_TXfj1_Second.Count - 1 '钢筋拐点处
                            Dim StrVar As String = LineArray_TXfj1_Second(j)
                            If String.IsNullOrWhiteSpace(StrVar) OrElse Not IsNumeric(StrVar) Then Continue For
                            Dim indvar As Integer = CType(StrVar, Integer) - 1
                            Dim ddv As XYZ = dicPt(indvar)
                            If j <> LineArray_TXfj1_Second.Count - 1 Then

                                If StuList.Value > ddv.DistanceTo(endPt) * 304.8 Then
                                    SubLen = SubLen - (ddv.DistanceTo(endPt) * 304.8 + gjInfo.zj) '减的长度
                                    endPt = ddv '开始点变为新的点
                                Else '直接的使用这个点重新计算
                                    ddv = endPt + (ddv - endPt).Normalize() * SubLen / 304.8
                                End If

                            Else '直接这个长度是否需要减去直径
                                ddv = endPt + (ddv - endPt).Normalize() * SubLen / 304.8
                            End If
                            guJJpt2.Add(ddv)
                        Next
                    End If
                End If

                '对guJJpt1和guJpt2进行处理
                Dim tempstr3dline As List(Of XYZ) = New List(Of XYZ)
                Dim innerPt As List(Of XYZ) = New List(Of XYZ)
                ' The first-leg points are added in reverse, so the polyline runs from the leg tip
                ' into the main path.
                For k = guJJpt1.Count - 1 To 0 Step -1 '逆序上下连接起来
                    tempstr3dline.Add(guJJpt1.Item(k)) '其实是从外向内进行添加的
                Next
                For j = 0 To LineArray_fj1.Count - 1
                    Dim StrVar As String = LineArray_fj1(j)
                    If String.IsNullOrWhiteSpace(StrVar) OrElse Not IsNumeric(StrVar) Then Continue For
                    Dim indvar As Integer = CType(StrVar, Integer) - 1
                    Dim ddv As XYZ = dicPt(indvar)
                    tempstr3dline.Add(ddv)
                    ' The matching point on the deeper ring is kept only to place a midpoint for
                    ' two-point bars.
                    ddv = dicCJXyz(indvar)
                    innerPt.Add(ddv) '在层中线的3d空间点
                Next
                For j = 0 To guJJpt2.Count - 1
                    tempstr3dline.Add(guJJpt2.Item(j))
                Next
                tempstr3dline = GraphicOperation.CombineThreedCurve(tempstr3dline) '创建直线3d集合
                Dim allPointList As List(Of XYZ) = New List(Of XYZ)
                For Each CurvePoint As XYZ In tempstr3dline
                    ' Every point is moved along BaseVX by ZCJL plus this bar's offset, converted
                    ' from millimetres to feet.
                    Dim PF3 As XYZ = ThreeDCalcClass.GetExpendPt(CurvePoint, BaseVX, (CivilElem.ZCJL + Extratbzs) / 304.8)
                    allPointList.Add(PF3)
                Next
                '判断是否需要添加一个点
                Dim TieListPoint As XYZ = Nothing
                ' A straight two-point bar cannot define a plane by itself. A shifted midpoint of
                ' the inner-ring points is added so a normal can be found.
                If allPointList.Count = 2 Then
                    Dim midPt As XYZ = (innerPt(0) + innerPt(1)) / 2
                    midPt = ThreeDCalcClass.GetExpendPt(midPt, BaseVX, (CivilElem.ZCJL + Extratbzs) / 304.8)
                    allPointList.Add(midPt)
                    ' On success, the helper replaces allPointList with the two original points,
                    ' each pushed outward by one diameter. In that case the count is 2 and nothing
                    ' is removed.
                    TieListPoint = GetTieRebarLayerNormal(allPointList, gjInfo.zj)
                    If ThreeDCalcClass.IsXYZDblNothing(TieListPoint) Then TieListPoint = BaseVX
                    ' If no plane was found, the list still holds three points. Here the added
                    ' midpoint is dropped, and the normal falls back to BaseVX.
                    If allPointList.Count = 3 Then allPointList.RemoveAt(2)
                End If

                ' Each bar is created with count 1, the bar's lock name, and the description, leg
                ' marker and hook settings worked out above.
                CalcNewRebar(gjInfo.gjxx, gzLockname, gzName, gjInfo.zj, gjInfo.lb, ClassName, ClassName,
                             gjInfo.djType, allPointList, curStirrupDesStr, GjLen, gjInfo.BarType, 1, n, 0, TieListPoint, True, QD_Reinforce_fj1_w, QD_Reinforce_fj2_n, RebarStyle.Standard, QD_Reinforce_fj1RebarTypeHookS, QD_Reinforce_fj2RebarTypeHookS, True, Nothing, False)
            Next
        Next
    End Sub

    ''' <summary>
    ''' 钢筋线层布置
    ''' </summary>
    ''' <param name="listXYZ"></param>
    ''' <param name="zj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTieRebarLayerNormal(ByRef listXYZ As List(Of XYZ), zj As Double) As XYZ
        ' At least three points are needed to define a plane. With fewer, the function returns
        ' Nothing and the caller's list is not touched.
        If listXYZ Is Nothing OrElse listXYZ.Count < 3 Then Return Nothing
        Try
            Dim TempListCurve As New List(Of Curve)
            For i = 0 To listXYZ.Count - 2
                TempListCurve.Add(Line.CreateBound(listXYZ(i), listXYZ(i + 1)))
            Next
            Dim carray As New CurveArray
            For Each cdv In TempListCurve
                carray.Append(cdv)
            Next
            ' The plane comes from the chained line segments of the points. If no plane can be
            ' made, Nothing is returned and the list is left unchanged.
            Dim curplan As Plane = RevitLib.RevitVersionClass.NewPlane(m_doc, carray)
            If curplan Is Nothing Then Return Nothing
            Dim Normal = curplan.Normal '得到钢筋的法向量，然后移位
            Dim pt1 As XYZ = listXYZ(0)
            Dim pt2 As XYZ = listXYZ(1)
            ' The end points are pushed apart along the first segment by zj millimetres each. The
            ' second shift uses the already moved pt1, which keeps the same direction.
            pt1 = pt1 + ((pt1 - pt2).Normalize() * (zj / 304.8)) '外扩
            pt2 = pt2 + ((pt2 - pt1).Normalize() * (zj / 304.8)) '外扩
            ' Because the parameter is ByRef, the caller's list is replaced by just these two
            ' extended points.
            listXYZ = New List(Of XYZ)
            listXYZ.Add(pt1)
            listXYZ.Add(pt2)
            Return Normal
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 箍筋布置排料处理
    ''' </summary>
    ''' <param name="root">根数类型</param>
    ''' <param name="len">长度</param>
    ''' <param name="space">间距</param>
    ''' <param name="gs">板底根数</param>
    ''' <remarks></remarks>
    Public Function StirrupArrangeProcessing(root As ArrangementRoots, len As Double, space As Double, ByRef gs As Integer) As RemainGjClass
        ' Adds extra bar positions for the arrangement type before building the distribution data.
        ' For example, BothEndHooks turns 5 into 7, and the increased count goes back to the
        ' caller through ByRef.
        Select Case root
            Case ArrangementRoots.NoOperation
                gs += 0
            Case ArrangementRoots.BothEndHooks
                gs += 2
            Case ArrangementRoots.OneHook
                gs += 1
            Case ArrangementRoots.VerticalReinforcementSupport
                gs += 1
        End Select
        ' The length, the spacing and the adjusted count all go to RemainGjClass.GetRemainClass,
        ' which builds the result.
        Dim Re As RemainGjClass = RemainGjClass.GetRemainClass(len, space, gs)
        Return Re
    End Function
    ''' <summary>
    ''' 单条边剪力墙基础是否交于一点
    ''' </summary>
    ''' <param name="begXyz"></param>
    ''' <param name="endXyz"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BoolEdgeCrossXyz(begXyz As XYZ, endXyz As XYZ, leftCross As CivilCrossClass, rightCross As CivilCrossClass) As Boolean
        ' With a missing crossing on either side there is nothing to compare, so the function
        ' returns True.
        If leftCross Is Nothing OrElse rightCross Is Nothing Then Return True
        Dim tSubV1 As XYZ = (endXyz - begXyz).Normalize
        Dim tSubV2 As XYZ = (rightCross.nearXyz - leftCross.nearXyz).Normalize
        ' Returns True only when the normalized edge direction matches the direction between the
        ' two crossing points. Opposite directions give False.
        If ThreeDCalcClass.IsSameXYZ(tSubV1, tSubV2) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' 根据人防墙生成的构件求墙交点
    ''' </summary>
    ''' <param name="begXyz">人防墙生成的构件中心线起点</param>
    ''' <param name="endXyz">人防墙生成的构件中心线终点</param>
    ''' <param name="PoleList">支柱柱生成的构件集合</param>
    ''' <param name="wallList">墙生成的构件集合</param>
    ''' <param name="civilExtendH">延伸高度</param>
    ''' <param name="isLeft">是否是左面</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTheCurveEdgeIntersect(begXyz As XYZ, endXyz As XYZ, PoleList As List(Of NewElementBaseInfo), wallList As List(Of NewElementBaseInfo), civilExtendH As CivilWallExtendH, isLeft As Boolean) As CivilCrossClass
        Dim tRe As CivilCrossClass = Nothing
        ' When IsH is set, the crossing is found by geometry; otherwise endXyz is returned with
        ' the fixed HSize.
        If civilExtendH.IsH Then '实际计算
            Dim tSubV = endXyz - begXyz
            ' Extends the centre line past endXyz by 100 along its own direction, so solids just
            ' beyond the end are still hit.
            Dim tpt = ThreeDCalcClass.GetExpendPt(endXyz, tSubV, 100)
            Dim tCurve As Curve = Rvt.Line.CreateBound(begXyz, tpt)
            Dim tPtList = GetIntersectXyz(tCurve, PoleList)
            ' Walls are tried only if no pole gives a hit. If neither does, endXyz is returned
            ' with Double.MaxValue as the length.
            If tPtList.Count = 0 Then
                tPtList = GetIntersectXyz(tCurve, wallList)
                If tPtList.Count = 0 Then
                    tRe = New CivilCrossClass(endXyz, Double.MaxValue)
                    Return tRe
                End If
            End If
            ' With a single hit, Nothing is returned. A single pole hit returns Nothing without
            ' trying the walls.
            If tPtList.Count < 2 Then Return tRe
            ' Points are sorted by distance from begXyz. The nearest point becomes the crossing
            ' point, and the rounded distance to the farthest point becomes the length.
            GraphicOperation.OrderListXyz(begXyz, tPtList)
            Dim tpt1 = tPtList(0)
            Dim tpt2 = tPtList.Item(tPtList.Count - 1)
            Dim tlen = Math.Round(ThreeDCalcClass.CalcDistance(tpt1, tpt2))
            tRe = New CivilCrossClass(tpt1, tlen)
        Else '直接赋值
            tRe = New CivilCrossClass(endXyz, civilExtendH.HSize)
        End If
        Return tRe
    End Function
    ''' <summary>
    ''' 返回线与集合中的实体相交点
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <param name="eleList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetIntersectXyz(curve As Curve, eleList As List(Of NewElementBaseInfo)) As List(Of XYZ)
        Dim re As New List(Of XYZ)
        ' A Nothing list gives an empty result instead of failing.
        If eleList Is Nothing Then Return re
        For Each ele In eleList
            If ele.Solid Is Nothing Then Continue For
            ' Hits from all solids are joined in list order without removing duplicates. Elements
            ' without a solid are skipped.
            Dim tList As List(Of XYZ) = GraphicOperation.GetAllIntersectXyzOfLineAndSolid(curve, ele.Solid)
            re.AddRange(tList)
        Next
        Return re
    End Function

End Class
