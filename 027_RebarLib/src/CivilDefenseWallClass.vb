' Lays out the strip bars on the left and right sides of a civil defense wall region, one bar per
' layer per strip. ArrangeCivilWallHoopStripOfLeftAndRightPart reads section rows from
' Get_RFQ_gjzs_gj_ins_info. It resolves junction ids to plan points through two RFQLimb lookups
' made at different offsets, and asks GetRFQHoopStripClass for the vertical ranges to fill. For
' every row, strip and layer it builds a length formula, may extend the path at both ends by layer
' formulas, lifts the path to the layer elevation and passes it to CalcNewRebar. CivilElem
' supplies the wall box and heights, and RFQLimb must be re-initialized before each lookup.
Option Strict On
Option Explicit On
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports RebarFunc
Imports RevitTranCxSolid
Imports Func
Imports RebarEngine
Imports RebarFunc.GraphicOperation
Imports RebarEngine.Calculate
Imports GraphicsMathLib
Imports CxGeometryLib
Imports CXSolidClass
Imports CadLib
Imports RevitLib
Imports RebarLib.KeyBase

Partial Public Class CivilDefenseWallClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Wall instance whose bounding box (in feet) and XBJL, SBJL and DKGD values drive the vertical
    ''' extent of every strip.
    ''' </summary>
    Private CivilElem As RebarFunc.DB.CInstanceAirDefenseWall
    ''' <summary>
    ''' Lookup helper reused for both offset lookups; its results depend on the last init call, so
    ''' init must come before each GetLimbObjOfRFQ_GJ.
    ''' </summary>
    Private RFQLimb As LimbGraphClass

    ''' <summary>
    ''' 布置制作防倾覆钢筋左右两侧腋筋
    ''' </summary>
    ''' <param name="partSolid">分区域实体</param>
    ''' <param name="HSize">空心尺寸，用于判定筛选腋筋</param>
    ''' <param name="MaxCJ">离中心距离小的接头信息，用于定位腋筋</param>
    ''' <param name="MaxGJ">离中心距离大的接头信息，用于定位腋筋</param>
    ''' <remarks>针对人防墙，N排钢筋的金角导墙，不能从整个大的金角构件布置的。因为会出现拆分N排钢筋串。
    '''也是按照截面开洞的方式布置腋筋。所以腋筋布置区域太小就在这里筛选。不再放到布置方法中筛选</remarks>
    Private Sub ArrangeCivilWallHoopStripOfLeftAndRightPart(partSolid As CivilPartSolidClass, upCross As CrossInfoClass, downCross As CrossInfoClass, HSize As CivilWallExtendH, MaxCJ As Double, MaxGJ As Double)
        ' isRFQ picks the instance-specific or the default table in Get_RFQ_gjzs_gj_ins_info; with
        ' no data set nothing is placed.
        Dim isRFQ = PolegjzsClass.IsRFQInstance(curEle.Name, partSolid.keyName, True)
        Dim retDs As DataSet = Get_RFQ_gjzs_gj_ins_info(partSolid.keyName, partSolid.lx, isRFQ)
        If retDs Is Nothing Then Exit Sub
        '获取底部标高和顶部标高，单位mm
        Dim downZ As Double = CivilElem.BoxMinXyz.Z * 304.8
        ' Revit stores lengths in feet, so multiplying by 304.8 gives millimetres; downZ later
        ' sets the elevation of the guide polyline used only for segment lengths.
        Dim maxZ As Double = CivilElem.BoxMaxXyz.Z * 304.8
        ' The first lookup uses bhc plus half of MaxGJ; its points (minNearInfoDic) form the bar
        ' paths and the length segments. Every numeric id read from a row must be a key here, or
        ' Collection.Item throws.
        RFQLimb.init(bhc + MaxGJ / 2)
        Dim minNearInfoDic As New Collection
        RFQLimb.GetLimbObjOfRFQ_GJ(curEle, partSolid.PartSolid, curEle.Name, partSolid.keyName, partSolid.lx, CInt(HSize.HSize), minNearInfoDic)

        ' The second lookup reaches further, by bhc + MaxCJ/2 + MaxGJ, and is read only for the
        ' layer normal. Example: bhc 20, MaxCJ 25, MaxGJ 20 gives 30 above and 52.5 here.
        RFQLimb.init(bhc + MaxCJ / 2 + MaxGJ)
        Dim maxNearInfoDic As New Collection
        RFQLimb.GetLimbObjOfRFQ_GJ(curEle, partSolid.PartSolid, curEle.Name, partSolid.keyName, partSolid.lx, CInt(HSize.HSize), maxNearInfoDic)

        Dim upGraphy As GraphicsBlock = Nothing
        Dim partGraphy As GraphicsBlock = Nothing
        Dim minZ As Double = 0.0
        Dim cjhh As Double = 0

        ' Fills upGraphy, partGraphy, minZ and cjhh by reference from the region solid; cjhh is
        ' overwritten later for single-segment paths.
        GetSolidTopAndDownGraphy(partSolid.PartSolid, upGraphy, partGraphy, minZ, cjhh)

        '由图元信息得到点的方式，主要为得到z
        Dim origin As PointDouble = ComponentMath.GetOriginPtByMbr(upGraphy.DblMbr)

        '获取普通汇交和拐角汇交的根数
        Dim CJ_GB As String = CType(CElem, RebarFunc.DB.CElement).GetProItemValueByName(FixedStr.CIVIL_PT_HJ_GS)
        ' Both hook settings are read once per call: CJ_GB serves long bars, and JJ_GB replaces it
        ' for short ones.
        Dim JJ_GB As String = CType(CElem, RebarFunc.DB.CElement).GetProItemValueByName(FixedStr.CIVIL_JJ_HJ_GS)


        Dim CJJshj As RebarHookOrientation = RebarHookOrientation.Left
        Dim Jjjshj As RebarHookOrientation = RebarHookOrientation.Left
        ' The counters live outside the row loop, so bar numbers keep rising across all rows
        ' instead of restarting per row.
        Dim upCjGs As Integer = 0
        Dim upJJGs As Integer = 0

        ' Each row is one bar group: its section spec, the main junction ids and optional inner
        ' and outer layer ids with their length formulas.
        For Each row As DataRow In retDs.Tables(0).Rows
            Dim jmJj As String = CStr(row(FixedStr.TB_JMJJ))
            Dim jmJjInfoArr As String() = GetSplitRebarInfo(jmJj)
            Dim newInfoList As New List(Of ReinInfoAnalyClass)
            For Each Info As String In jmJjInfoArr
                Dim newPoleBaseInfo As ReinInfoAnalyClass = GetNewPoleBaseInfo(Info, FixedStr.ZJ)
                If newPoleBaseInfo Is Nothing Then
                    Continue For
                End If
                newInfoList.Add(newPoleBaseInfo)
            Next
            ' A row is dropped whole if any part of its TB_JMJJ spec fails to parse, so a partial
            ' spec list is never laid out.
            If newInfoList.Count <> jmJjInfoArr.Length Then
                Continue For
            End If
            ' Trailing commas are trimmed so a list such as "3,4,5," does not end with an empty
            ' entry; blank and non-numeric entries are skipped below anyway.
            Dim hjfhStr = row.Item(FixedStr.JJ_DGJ).ToString().TrimEnd(","c)
            Dim cjFirHjLayer As String = CStr(row(FixedStr.CJ_DGJ))
            Dim cjSecHjLayer As String = CStr(row(FixedStr.CJ_DGJ_SEC))

            Dim cjLayerNormal As String = CStr(row(FixedStr.TB_CJ_LAYER_NORMAL))
            Dim jjLayerNormal As String = CStr(row(FixedStr.TB_JJ_LAYER_NORMAL))

            Dim firstNormal As String = CStr(row(FixedStr.TB_FIRSTNORMAL))
            Dim secondNormal As String = CStr(row(FixedStr.TB_SECONDNORMAL))


            Dim jjFirHjLayer As String = ""
            Dim jjSecHjLayer As String = ""

            ' The normal labels get the NearDiameterInfo(20) prefix only when set; otherwise empty
            ' strings reach CalcNewRebar.
            If firstNormal <> RebarEngine._NULL Then
                jjFirHjLayer = RebarEngine.NearDiameterInfo(20) & firstNormal
            End If

            If secondNormal <> RebarEngine._NULL Then
                jjSecHjLayer = RebarEngine.NearDiameterInfo(20) & secondNormal
            End If

            ' Main ids give cjPtArr, the core of every path; First and Last are read from it
            ' later, so a positive layer formula needs at least one valid main id.
            Dim cjList = hjfhStr.Split(","c).ToList()
            Dim cjPtArr As New List(Of PointDouble)
            For Each hjStr As String In cjList
                If String.IsNullOrWhiteSpace(hjStr) OrElse IsNumeric(hjStr) = False Then Continue For
                Dim recPt As PointDouble = CType(minNearInfoDic.Item(hjStr), OrderFidsInfo).recPt
                cjPtArr.Add(recPt)
            Next
            Dim cjFirList As New List(Of String)
            Dim jswCj As New List(Of PointDouble)
            ' Inner ids are split on "+" only when the row has an inner layer formula; otherwise
            ' cjFirList stays empty and adds no points.
            If Not String.IsNullOrWhiteSpace(cjLayerNormal) Then
                cjFirList = Split(cjFirHjLayer, "+").ToList()
                For Each hjStr As String In cjFirList
                    If String.IsNullOrWhiteSpace(hjStr) OrElse IsNumeric(hjStr) = False Then Continue For
                    Dim recPt As PointDouble = CType(minNearInfoDic.Item(hjStr), OrderFidsInfo).recPt
                    jswCj.Add(recPt)
                Next
            End If
            Dim cjSecList As New List(Of String)
            Dim jswJj As New List(Of PointDouble)
            If Not String.IsNullOrWhiteSpace(jjLayerNormal) Then
                cjSecList = Split(cjSecHjLayer, "+").ToList()
                For Each hjStr As String In cjSecList
                    If String.IsNullOrWhiteSpace(hjStr) OrElse IsNumeric(hjStr) = False Then Continue For
                    Dim recPt As PointDouble = CType(minNearInfoDic.Item(hjStr), OrderFidsInfo).recPt
                    jswJj.Add(recPt)
                Next
            End If
            '处理尺寸线
            Dim hjWdList = New List(Of String)
            ' The list runs inner ids, then main ids, then outer ids. gj_dabz and gj_xabz are
            ' filled in that order from the two lookups, so their indexes match point for point.
            hjWdList.AddRange(cjFirList)
            hjWdList.AddRange(cjList)
            hjWdList.AddRange(cjSecList)
            Dim gj_dabz As New List(Of PointDouble)()
            Dim gj_xabz As New List(Of PointDouble)()
            For HjI As Integer = 0 To hjWdList.Count - 1
                Dim hjStr As String = hjWdList(HjI)
                If String.IsNullOrWhiteSpace(hjStr) OrElse IsNumeric(hjStr) = False Then Continue For
                Dim recPt As PointDouble = CType(minNearInfoDic.Item(hjStr), OrderFidsInfo).recPt
                gj_dabz.Add(recPt)
                recPt = CType(maxNearInfoDic.Item(hjStr), OrderFidsInfo).recPt
                gj_xabz.Add(recPt)
            Next
            Dim Cxbz As New List(Of Autodesk.Revit.DB.XYZ)()

            ' The guide polyline uses only main ids at downZ; each consecutive pair after merging
            ' becomes one CxCurve, and the curve count decides how the length formula is built.
            For HjI As Integer = 0 To cjList.Count - 1
                Dim hjStr As String = cjList(HjI)
                If String.IsNullOrWhiteSpace(hjStr) OrElse IsNumeric(hjStr) = False Then Continue For
                Dim recPt As PointDouble = CType(minNearInfoDic.Item(hjStr), OrderFidsInfo).recPt
                Dim cxbzxyz = PointDoubleToXYZ(recPt, downZ)
                Cxbz.Add(cxbzxyz)
            Next
            '钢筋布置线实际就按大的尺寸线布置钢筋，小的尺寸线只是计算钢筋的弯折点
            '所以钢筋布置线用于确定层法线
            Cxbz = CombineThreedCurve(Cxbz)
            Dim cxList As New List(Of CxCurve)
            For HjI As Integer = 0 To Cxbz.Count - 2
                cxList.Add(TransformCxAndRvt.RvtCurveToCxCurve(Autodesk.Revit.DB.Line.CreateBound(Cxbz(HjI), Cxbz(HjI + 1))))
            Next
            '腋筋长短弯判断
            Dim isShort As Boolean = RebarEngine.PoleBaseClass.JudgeGJPt(gj_dabz)
            ' JudgeGJPt classifies the full inner-main-outer path. Short bars take
            ' _NAME_HOOP_STRIP and JJ_GB. Long bars take HOOP_STRIP when the row has no layer
            ' formulas and _NAME_END_HOOP_STRIP otherwise, each numbered by its own counter.
            Dim hookShj As String = CJ_GB
            Dim NameN As String = ""
            Dim rebarName As String = ""
            If isShort = True Then
                upCjGs += 1
                NameN = partSolid.keyName & TextNote._NAME_HOOP_STRIP
                rebarName = NameN & CStr(upCjGs)
                hookShj = JJ_GB
            Else
                upJJGs += 1
                If String.IsNullOrWhiteSpace(cjLayerNormal) AndAlso String.IsNullOrWhiteSpace(jjLayerNormal) Then
                    NameN = partSolid.keyName & TextNote.HOOP_STRIP
                Else
                    NameN = partSolid.keyName & TextNote._NAME_END_HOOP_STRIP
                End If

                rebarName = NameN & CStr(upJJGs)
            End If
            '不同直径的箍筋腋筋在此循环
            Dim StripList = GetRFQHoopStripClass(newInfoList, downCross, upCross, hookShj)
            ' Each strip is a vertical zone (bottom joint zone or main zone) with its own spec and
            ' end clear distances.
            For Each strip In StripList
                ' ljLen is the height left after both end clear distances; strips with nothing
                ' left are skipped.
                Dim ljLen As Double = strip.length - strip.begQBJL - strip.endQBJL
                If ljLen <= 0 Then Continue For
                Dim Info = CType(strip.reinInfo, ReinInfoAnalyClass)
                '箍筋不同直径
                Dim VarInfo As ReinInfoAnalyClass() = Nothing
                ' With mixed diameters the first spec supplies spacing and count, and the array is
                ' kept so layers alternate specs by i Mod 2.
                If strip.IsDifferentDiameter Then
                    Info = CType(strip.reinInfoArr(0), ReinInfoAnalyClass)
                    VarInfo = CType(strip.reinInfoArr, ReinInfoAnalyClass())
                End If

                ' Also skips a bottom strip whose spec failed to parse in GetRFQHoopStripClass.
                If Info Is Nothing Then Continue For
                '计算间距
                '排列间距 与根数，可以只有一个为0
                Dim jj As Double = Info.JM, gs As Integer = Info.gs
                ' Spacing wins: a count is derived only when gs is 0 and JM is positive, and an
                ' explicit count is used only when JM is 0. Example: ljLen 3000, JM 0, gs 4 gives
                ' jj = 3000/3 = 1000.
                Dim qjAccuracyStr As String = ""
                '间距优先
                If gs = 0 AndAlso Info.JM > 0 Then
                    gs = SetNumericalValueByPrecision(strip.accuracyStr, ljLen / Info.JM)
                    qjAccuracyStr = SetNumericalCalculationFormula(strip.accuracyStr, ljLen & "/" & Info.JM)
                ElseIf Info.JM = 0 AndAlso gs > 1 Then
                    jj = ljLen / (gs - 1)
                    qjAccuracyStr = CStr(gs)
                End If
                ' At least two layers are kept, one at each end: gs of 0 or 1 becomes 2, and jj
                ' becomes the whole ljLen, e.g. 3000.
                If gs < 2 Then
                    gs = 2
                    qjAccuracyStr = CStr(gs)
                    jj = ljLen / (gs - 1)
                End If


                '钢筋多段线，一层数一根
                Dim layoutNumber = gs
                ' NesPtGs is the arrangement data CalcLayoutMoveLen uses below to place layer i;
                ' the loop still runs gs times.
                Dim NesPtGs = StirrupArrangeProcessing(strip.root, ljLen, jj, layoutNumber)
                For i = 0 To gs - 1
                    '不同直径的箍筋腋筋布置
                    Dim layInfo As ReinInfoAnalyClass = Info
                    If strip.IsDifferentDiameter Then
                        layInfo = VarInfo(i Mod 2)
                    End If
                    ' A single segment gives its rounded length plus two diameters, e.g. 400 +
                    ' 2*12 = 424. Several segments give one "+"-joined term each: rounded length
                    ' plus the GetResize adjustment from its neighbours, with the first and last
                    ' segment missing one neighbour.
                    Dim strCalcFormula As String = ""
                    Dim posionStr As String = TextNote.HOOK_R_
                    '拐点不能再重复设置
                    If cxList.Count = 1 Then
                        cjhh = CInt(cxList.Item(0).CalcDistance) + layInfo.zj * 2
                        strCalcFormula = cjhh.ToString
                    Else
                        For CxI As Integer = 0 To cxList.Count - 1
                            Dim preCxCurve As CxCurve = Nothing
                            If CxI <> 0 Then
                                preCxCurve = cxList(CxI - 1)
                            End If
                            Dim curCx = cxList(CxI)
                            Dim nextCxCurve As CxCurve = Nothing
                            If CxI <> cxList.Count - 1 Then
                                nextCxCurve = cxList(CxI + 1)
                            End If
                            strCalcFormula &= "+" & (GetResize(layInfo.lb, layInfo.zj, curCx, preCxCurve, nextCxCurve) + CInt(curCx.CalcDistance))
                        Next
                        strCalcFormula = strCalcFormula.TrimStart("+"c)
                    End If

                    ' Layer formulas are evaluated with the bar diameter bound to ZJ; a result
                    ' that is not positive leaves the path, label and formula unchanged.
                    Dim JssParameter = New JssMapData(FixedStr.ZJ, layInfo.zj, False)
                    If String.IsNullOrWhiteSpace(cjLayerNormal) = False Then
                        Dim retValue As JssResult = CalcFormulaValue(cjLayerNormal, JssParameter, layInfo.zj, layInfo.lb, CElem.Tqd, CElem.Kzdj, CElem.JTBFL)
                        If retValue.Value > 0 Then
                            '腋筋的层间距一定要考虑到大小头问题（底部层外土一定是小头）
                            posionStr = TextNote.FIRST_INNER & posionStr
                            strCalcFormula = retValue.Express & "+" & strCalcFormula
                            '重新放入字典中
                            jswCj.Clear()
                            ' jswCj is rebuilt from the first main point, walking inner ids from
                            ' last to first. While the value exceeds the distance to the current
                            ' corner, that distance plus one diameter is consumed and the point
                            ' becomes the new corner. Otherwise the point is shifted by
                            ' GetExtendPt with the remaining value, and the entry at index 0 is
                            ' always shifted. Without a positive value jswCj keeps what the
                            ' previous layer left.
                            Dim recPt As PointDouble = cjPtArr.First
                            Dim firstVarValue As Double = retValue.Value
                            For hjI As Integer = cjFirList.Count - 1 To 0 Step -1
                                Dim hjStr As String = cjFirList(hjI)
                                If String.IsNullOrWhiteSpace(hjStr) OrElse IsNumeric(hjStr) = False Then Continue For
                                Dim recPt1 As PointDouble = CType(minNearInfoDic.Item(hjStr), OrderFidsInfo).recPt
                                If hjI = 0 Then
                                    '内排是从左边第内部向外算，因为是从左边开始，因此采用减去钢筋的方式
                                    recPt1 = GraphicsMathLib.ComponentMath.GetExtendPt(recPt1, recPt, -firstVarValue)
                                Else
                                    If firstVarValue > GraphicsMathLib.ComponentMath.CalcDistance(recPt1, recPt) Then
                                        firstVarValue -= GraphicsMathLib.ComponentMath.CalcDistance(recPt1, recPt) + layInfo.zj   '将第二段的起点
                                        recPt = recPt1      '角点需要重新定义
                                    Else
                                        recPt1 = GraphicsMathLib.ComponentMath.GetExtendPt(recPt1, recPt, -firstVarValue)
                                    End If
                                End If
                                jswCj.Add(recPt1)
                            Next
                        End If
                    End If
                    If String.IsNullOrWhiteSpace(jjLayerNormal) = False Then
                        Dim retValue As JssResult = CalcFormulaValue(jjLayerNormal, JssParameter, layInfo.zj, layInfo.lb, CElem.Tqd, CElem.Kzdj, CElem.JTBFL)
                        If retValue.Value > 0 Then
                            posionStr &= TextNote.SECOND_OUTER
                            strCalcFormula &= "+" & retValue.Express
                            '重新放入字典中
                            jswJj.Clear()
                            ' Same walk for the outer layer, starting at the last main point and
                            ' moving forward through the outer ids, with the final entry always
                            ' shifted.
                            Dim recPt As PointDouble = cjPtArr.Last
                            Dim secondVarValue As Double = retValue.Value
                            For hjI As Integer = 0 To cjSecList.Count - 1
                                Dim hjStr As String = cjSecList(hjI)
                                If String.IsNullOrWhiteSpace(hjStr) OrElse IsNumeric(hjStr) = False Then Continue For
                                Dim recPt1 As PointDouble = CType(minNearInfoDic.Item(hjStr), OrderFidsInfo).recPt
                                If hjI = cjSecList.Count - 1 Then
                                    recPt1 = GraphicsMathLib.ComponentMath.GetExtendPt(recPt1, recPt, -secondVarValue)
                                Else
                                    If secondVarValue > GraphicsMathLib.ComponentMath.CalcDistance(recPt1, recPt) Then
                                        secondVarValue -= GraphicsMathLib.ComponentMath.CalcDistance(recPt1, recPt) + layInfo.zj   '将第二段的起点
                                        recPt = recPt1      '角点需要重新定义
                                    Else
                                        recPt1 = GraphicsMathLib.ComponentMath.GetExtendPt(recPt1, recPt, -secondVarValue)
                                    End If
                                End If
                                jswJj.Add(recPt1)
                            Next
                        End If
                    End If
                    '先是小头到大头，再是内部到外部
                    gj_dabz.Clear()
                    ' Final path order: inner points reversed out of jswCj, then main points, then
                    ' outer points.
                    For hjI As Integer = jswCj.Count - 1 To 0 Step -1
                        Dim recPt1 As PointDouble = jswCj(hjI)
                        gj_dabz.Add(recPt1)
                    Next
                    gj_dabz.AddRange(cjPtArr)
                    gj_dabz.AddRange(jswJj)
                    ' The layer's height above the strip bottom comes from its index, count,
                    ' diameter and spacing; begQBJL is added on top of the strip's lowZ.
                    Dim distenceLen As Double = RemainGjClass.CalcLayoutMoveLen(i, gs, layInfo.zj, jj, NesPtGs)
                    Dim beginZ As Double = strip.lowZ + distenceLen + strip.begQBJL
                    Dim layerNormal As XYZ = Nothing

                    ' Only a two-point path gets a computed normal, using the midpoint of the
                    ' first two deeper-lookup points. That list is never rebuilt per layer. The Z
                    ' axis is the fallback, and longer paths pass Nothing.
                    If gj_dabz.Count = 2 Then
                        Dim pt1 = gj_xabz(0), pt2 = gj_xabz(1)
                        Dim xzdZ = New PointDouble((pt1.X + pt2.X) / 2, (pt1.Y + pt2.Y) / 2)
                        layerNormal = GetTieRebarLayerNormal(New PointDouble() {gj_dabz(0), gj_dabz(1)}, xzdZ, gj_dabz, layInfo.zj)
                        '此时不能使用Zaxis
                        If ThreeDCalcClass.IsXYZDblNothing(layerNormal) Then
                            layerNormal = XYZ.BasisZ
                        End If
                    End If

                    Dim pathLine As New List(Of XYZ)
                    For Each Pt In gj_dabz
                        Dim xyz = PointDoubleToXYZ(Pt, beginZ)
                        pathLine.Add(xyz)
                    Next
                    ' Each layer is one CalcNewRebar call with quantity 1, so a strip with gs
                    ' layers yields gs separate bars sharing rebarName.
                    pathLine = CombineThreedCurve(pathLine)
                    CalcNewRebar(layInfo.gjxx, rebarName, NameN, layInfo.zj, layInfo.lb, ClassName, ClassName, layInfo.djType,
                                                          pathLine, strCalcFormula, posionStr, layInfo.barType, 1, qjAccuracyStr, 0, layerNormal,
                                                          True, jjFirHjLayer, jjSecHjLayer, RebarStyle.Standard, CJJshj, Jjjshj, True, Nothing, False)

                Next

            Next
        Next
    End Sub

    ''' <summary>
    ''' 通过底部标高和顶部标高，获取所有的腋筋
    ''' </summary>
    ''' <param name="hoopInfoArr"></param>
    ''' <returns></returns>
    Private Function GetRFQHoopStripClass(hoopInfoArr As List(Of ReinInfoAnalyClass), downCross As CrossInfoClass, upCross As CrossInfoClass, accuracyStr As String) As List(Of ColumnStirrupsClass)
        ' The bottom elevation comes from the wall box in mm; the main strip height starts as XBJL
        ' + SBJL + DKGD.
        Dim downZ As Double = CivilElem.BoxMinXyz.Z * 304.8
        Dim eleUpZ As Double = CivilElem.XBJL + CivilElem.SBJL + CivilElem.DKGD
        Dim botZ = downZ
        Dim calcQbjlStr As String = GetCalcSetValueByName(FixedStr.JJ_QBJL)
        ' The clear distance uses the first spec's spacing, so hoopInfoArr must hold at least one
        ' entry.
        Dim qbjl = CDbl(CalcQbjl(calcQbjlStr, 10.0, bhc, hoopInfoArr(0).JM, True))
        Dim stripList As New List(Of ColumnStirrupsClass)
        '如果底部标记按高筋断，则需要加上
        Dim jointType As String = CType(CElem, RebarFunc.DB.CElement).GetCalcSetValueByName(FixedStr.HOOP_INTERNAL_JOINT)
        ' With a butt-weld joint a single strip of height DKGD starts XBJL above the wall bottom
        ' with zero end distances, and both cross sections are ignored.
        If jointType = FixedStr.BUTT_WELD Then
            botZ += CivilElem.XBJL
            Dim botStrip As New ColumnStirrupsClass(hoopInfoArr.ToArray, CivilElem.DKGD, botZ, 0, 0, ArrangementRoots.legacy, accuracyStr, FixedStr.PROJECT_END)
            stripList.Add(botStrip)
        Else
            '确定底部腋筋和顶部腋筋
            If BoolCrossIsNotNothing(downCross) Then
                ' A bottom cross moves the main strip up by crossHeight and shortens it by the
                ' same amount. It also adds a bottom strip of eleHeight that ends at the new
                ' bottom.
                botZ += downCross.crossHeight
                eleUpZ -= downCross.crossHeight
                Dim oldInfo = hoopInfoArr(0)
                ' The bottom spec depends on CV_VERTICAL_BOTTOM. A number is put before the first
                ' spec's lb and zj. A value with AVAIL_PATTERN loses the pattern and follows lb,
                ' zj and a slash. Any other value is used as is.
                Dim bzString As String = GetCalcSetValueByName(FixedStr.CV_VERTICAL_BOTTOM)
                Dim downKey As String = ""
                If IsNumeric(bzString) = True Then
                    downKey = bzString & oldInfo.lb & oldInfo.zj
                ElseIf bzString.Contains(FixedStr.AVAIL_PATTERN) Then
                    Dim tempInfo = bzString.Replace(FixedStr.AVAIL_PATTERN, "")
                    downKey = oldInfo.lb & oldInfo.zj & TextNote.SLASH & tempInfo
                Else
                    downKey = bzString
                End If
                Dim downInfo As ReinInfoAnalyClass = GetNewPoleBaseInfo(downKey, FixedStr.ZJ)
                Dim botElevation As Double = botZ - downCross.eleHeight
                Dim botStrip As New ColumnStirrupsClass(downInfo, downCross.eleHeight, botElevation, downCross.bhc, qbjl, ArrangementRoots.legacy, accuracyStr, FixedStr.PROJECT_END_BEGCOL)
                stripList.Add(botStrip)
            End If
            ' A top cross extends the main strip by eleHeight minus crossHeight. Example: sum
            ' 3000, bottom crossHeight 500, top eleHeight 600 and crossHeight 500 give 3000 - 500
            ' + 100 = 2600, starting 500 above the wall bottom.
            If BoolCrossIsNotNothing(upCross) Then
                eleUpZ += upCross.eleHeight - upCross.crossHeight
            End If
            Dim totalStrip As New ColumnStirrupsClass(hoopInfoArr.ToArray, eleUpZ, botZ, qbjl, bhc, ArrangementRoots.legacy, accuracyStr, FixedStr.PROJECT_END)
            stripList.Add(totalStrip)
        End If
        Return stripList
    End Function

    ''' <summary>
    ''' JMBJ selects the per-instance table, also keyed by the current element's name; otherwise the
    ''' default table keyed only by region key and lx is used.
    ''' </summary>
    Private Function Get_RFQ_gjzs_gj_ins_info(keyName As String, lx As String, JMBJ As Boolean) As DataSet
        Dim retDs As DataSet = Nothing
        If JMBJ = True Then
            retDs = SqlRebarData.Load_RFQ_lay_gjzs_gj_info(curEle.Name, keyName, lx)
        Else
            retDs = SqlRebarData.Load_RFQ_gjzs_gj_default_info(keyName, lx)
        End If
        Return retDs
    End Function

End Class
