' Computes reinforcement for a civil defence wall: it dispatches each part solid of the wall to
' side-specific routines, and this part holds the left/right vertical-bar logic. Calc must run
' first. It fills CivilElem, bhc, CivilRelation and isAddHook, which every later routine reads.
' For a left or right part, the boundary crossings and the diameter-based offset are resolved
' first. Vertical bars are then built either as lower and upper splice pieces or as single
' anchored bars. Each piece is finally handed to CalcNewRebar as a node list with its length and
' anchorage expression strings.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Structure
Imports RevitLib
Imports RebarFunc
Imports RevitGeometryLib
Imports GraphicsMathLib
Imports Func
Imports RevitCXConversionLib
Imports CxGeometryLib
Imports RebarEngine.Calculate
Imports RebarEngine


Partial Public Class CivilDefenseWallClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Cover value read from the element at the start of Calc; it is reused as the fallback cover
    ''' for synthetic crossings and in the bar offset.
    ''' </summary>
    Private bhc As Double = 0.0
    ''' <summary>
    ''' Set only in Calc from a calculation setting; each bar routine passes it to BoolIsAddHook
    ''' together with the bar grade.
    ''' </summary>
    Private isAddHook As Boolean = False
    ''' <summary>
    ''' Creates the limb helper and the collection before Calc runs, because the left/right routine
    ''' calls RFQLimb.init and GetLimbObjOfRFQ on it.
    ''' </summary>
    Public Sub New()
        RFQLimb = New RebarFunc.LimbGraphClass
        PoleInfoCol = New Collection
    End Sub
    Public Overrides Sub Calc()

        ' CivilElem and bhc must be filled before the host check and the part loop, since every
        ' later helper reads them rather than taking parameters.
        CivilElem = CElem
        bhc = CElem.GetBhc

        If CivilElem.Host Is Nothing Then
            '如果没有主体墙就不算了
            RebarEngine.PubModule.CalDoc.JudgeBox("50804", CBase)
            Exit Sub
        End If

        '得到其SOLID的信息
        listSolidClass = Me.TransSolidToSolidClass(CivilElem.CivilWallSolids)
        '计算其是否有交线
        '单位为英寸
        If listSolidClass Is Nothing Then Exit Sub
        ' CivilRelation supplies the H sizes and cross records that GetRFQSolidCorss later picks
        ' per side.
        CivilRelation = Me.GetCivilWallIntersectPara()
        Dim temvalue As String = ""
        temvalue = CElem.GetCalcSetValueByName("50842") '人防柱是否加弯钩
        ' Any setting value other than this code leaves isAddHook at its default False.
        If temvalue = "11176" Then
            '加弯钩
            isAddHook = True
        End If
        ' Parts whose key matches neither case are skipped silently.
        For Each item As CivilPartSolidClass In listSolidClass
            '这是算左右两边的segment并会计算简图
            Select Case item.keyName
                Case "50878", "50890"
                    '左右两边
                    ArrangementOnTheLeftAndRightSide(item)
                Case "50902", "50914"
                    'TOP LOW
                    ArrangementOnTheUpperAndLowerSide(item)
            End Select
        Next

        '2024-4-23 人防墙支持插入窗台筋工具
        CalcRFQHoleRebar()


        ' Both totals are sums of element dimensions: one adds the two vertical edge distances and
        ' the opening height, the other adds the two horizontal edge distances and the opening
        ' width. They are passed with the opening size to the remaining-steel calculation.
        Dim zcgd As Double = CivilElem.XBJL + CivilElem.SBJL + CivilElem.DKGD
        Dim ycgd As Double = CivilElem.ZCJL + CivilElem.YCJL + CivilElem.DKKD
        CalcOtherSteelResult_RFQ(curEle, CivilElem.Level, CivilElem.Kzdj, CivilElem.Tqd, CElem.JTBFL, CivilElem.DKKD, CivilElem.DKGD, zcgd, ycgd)

    End Sub

    ''' <summary>
    ''' Treats a cross as real only when it exists and its eleHeight is not the Double.MaxValue
    ''' sentinel. Callers use this to decide whether its crossHeight should trim the clear height.
    ''' </summary>
    Private Function BoolCrossIsNotNothing(crossInfo As CrossInfoClass) As Boolean
        Dim bool As Boolean = False

        If crossInfo IsNot Nothing AndAlso crossInfo.eleHeight <> Double.MaxValue Then
            bool = True
        End If
        Return bool
    End Function

    '先做左右两边
    Private Sub ArrangementOnTheLeftAndRightSide(partSolid As CivilPartSolidClass)
        '单位英寸
        '一、获取计算必须参数



        Dim baseCurve As Curve = CivilElem.mLocationCurve
        ' The cast requires the wall location curve to be a straight Line; any other curve type
        ' makes CType throw an InvalidCastException.
        Dim flatvertFace As XYZ = CType(baseCurve, Autodesk.Revit.DB.Line).Direction
        ' Z is dropped so the direction stays horizontal. The left part keeps the wall direction
        ' and the right part takes its opposite, so each side points its bars the other way.
        If partSolid.keyName = "50878" Then
            flatvertFace = New XYZ(flatvertFace.X, flatvertFace.Y, 0)
        Else
            flatvertFace = -New XYZ(flatvertFace.X, flatvertFace.Y, 0)
        End If

        '得到 partSolid的交界面信息
        Dim UpCross As CrossInfoClass = Nothing
        Dim downCross As CrossInfoClass = Nothing
        Dim HSize As CivilWallExtendH = Nothing
        ' HSize must be set by GetRFQSolidCorss for this key; Calc only sends the two left/right
        ' keys here, and both branches assign it.
        GetRFQSolidCorss(partSolid, UpCross, downCross, HSize)
        Dim bool As Boolean = RebarFunc.PolegjzsClass.IsRFQInstance(curEle.Name, partSolid.keyName, True) '人防文件里面是否有预制，true加密部位数据，false非加密部位数据
        Dim maxcjzj As Double = GetMaxCJ(curEle.Name, partSolid.keyName, partSolid.lx, bool)
        Dim maxgjzj As Double = GetMaxGJ(partSolid.keyName, partSolid.lx, bool)
        '先计算竖向构件
        Dim offset As Double = bhc + maxcjzj / 2 + maxgjzj ''RFQLimb要插入的构件的坐标偏移量
        RFQLimb.init(offset) '初始化RFQLimb.x相关的逻辑

        '二、收集节点原始信息：（桩或柱的）节点节线，钢筋信息，Cje驱动点位，出筋方向去驱动节线变换
        Dim colcuenode As New Collection '记录节点
        Dim coljdhs As New Collection '记录钢筋
        ' Fills colcuenode with OrderFidsInfo nodes (recPt, Info, IsJJ) that both vertical-bar
        ' routines below iterate; coljdhs is filled here but not read later in this method.
        RFQLimb.GetLimbObjOfRFQ(curEle, partSolid.PartSolid, curEle.Name, partSolid.keyName, partSolid.lx, HSize.HSize, colcuenode, coljdhs) '关键：柱节点主要信息赋值，创造节点，处理节点驱动点的偏移，处理出筋方向偏移量，处理节点驱动点偏移对出筋方向的影响
        '三、非设置柱主筋
        Dim temvalue As String
        temvalue = CElem.GetCalcSetValueByName("50926") '设置插柱
        ' Only this exact setting value selects the splice-piece routine; any other value,
        ' including empty, goes to the anchoring routine.
        If temvalue = "50958" Then '否
            '非设置柱主筋计算
            RFQSettingInsertRebarCalculation(partSolid.keyName, colcuenode, downCross, UpCross, flatvertFace)
        Else
            '设置柱锚固计算
            RFQLongitudinalReinAnchoringCalculation(partSolid.keyName, colcuenode, downCross, UpCross, flatvertFace)
        End If

        '4.计算竖向之后，计算墙体水平，通过主体计算
        ArrangeCivilWallHoopStripOfLeftAndRightPart(partSolid, downCross, UpCross, HSize, maxcjzj, maxgjzj)
    End Sub

    '得到插入比较大的柱的信息。有储藏的最大直径和优化组合的最大直径
    Private Function GetMaxCJ(name As String, gzwz As String, lx As String, isjmbj As Boolean) As Double
        ' Returns 0 when no dataset is found, so the offset then omits this diameter term.
        Dim MaxCJ As Double = 0
        Dim ds As DataSet = Nothing

        If isjmbj Then
            ''先取加密部位的配筋信息
            ds = RebarEngine.SqlRebarData.Load_RFQ_lay_gjzs_cj_info(name, gzwz, lx)
            If ds Is Nothing Then
                Return MaxCJ
            End If
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim dr As DataRow = ds.Tables(0).Rows(i)
                ' Rows with state 4 are excluded from the maximum in both branches.
                Dim jJSTATE As Integer = dr("50970") ''用于判断是否,1.因为有截面变化而创造柱,3.无内力配筋柱,9设置柱，4插入柱
                If jJSTATE = 4 Then
                    Continue For
                End If

                Dim gjzj As String = dr("50982") ''钢筋直径''XXmm·XXkg ''需要对gzj钢筋进行筛选处理，得到可能的计算的直径信息
                ' The diameter text is parsed into a ReinInfoAnalyClass and only its zj is
                ' compared. The two branches differ only in which dataset they read.
                Dim Info As ReinInfoAnalyClass = GetNewPoleBaseInfo(gjzj, "50994")
                If Info.zj > MaxCJ Then MaxCJ = Info.zj
            Next
            Return MaxCJ

        Else '需要取默认布置信息
            ds = RebarEngine.SqlRebarData.Load_RFQ_gjzs_cj_default_info(gzwz, lx)
            If ds Is Nothing Then
                Return MaxCJ
            End If
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim dr As DataRow = ds.Tables(0).Rows(i)
                Dim jJSTATE As Integer = dr("50970") ''用于判断是否,1.因为有截面变化而创造柱,3.无内力配筋柱,9设置柱，4插入柱
                If jJSTATE = 4 Then
                    Continue For
                End If

                Dim gjzj As String = dr("50982") ''钢筋直径''XXmm·XXkg ''需要对gzj钢筋进行筛选处理，得到可能的计算的直径信息
                Dim Info As ReinInfoAnalyClass = GetNewPoleBaseInfo(gjzj, "50994")
                If Info.zj > MaxCJ Then MaxCJ = Info.zj
            Next
            Return MaxCJ
        End If


    End Function

    Private Function GetMaxGJ(gzwz As String, lx As String, isjmbj As Boolean) As Double
        Dim MaxGj As Double = 0
        ' Unlike GetMaxCJ, the data source choice is delegated to one query helper with the isjmbj
        ' flag.
        Dim ds As DataSet = Get_RFQ_gjzs_gj_ins_info(gzwz, lx, isjmbj)
        If ds Is Nothing Then
            Return MaxGj
        End If
        For Each dr As DataRow In ds.Tables(0).Rows
            Dim gjzj As String = dr("50982") ''钢筋直径，没有||符号或·KG
            Dim tmGjzjInfos As String()
            ' One row's diameter field can hold several entries, so it is split and each entry is
            ' parsed separately.
            tmGjzjInfos = GetSplitRebarInfo(gjzj) '2023-11-26 获取钢筋支数是的特殊格式：钢筋直径，数量，单位重量
            Dim Infos As New List(Of ReinInfoAnalyClass)
            For Each info As String In tmGjzjInfos
                Dim AddInfo As ReinInfoAnalyClass = GetNewPoleBaseInfo(info, "51006")
                ' Entries that fail to parse return Nothing and are ignored rather than stopping
                ' the scan.
                If AddInfo Is Nothing Then
                Else

                    If AddInfo.zj > MaxGj Then MaxGj = AddInfo.zj
                End If

            Next

        Next
        Return MaxGj

    End Function

    Private Sub GetRFQSolidCorss(partSolid As CivilPartSolidClass, ByRef UpCross As CrossInfoClass, ByRef downCross As CrossInfoClass, ByRef HSize As CivilWallExtendH)
        ' For each side, the side's own cross is taken only when the corresponding top or bottom
        ' construct is an H type. Otherwise a new cross is built from that construct's HSize and
        ' the wall cover.
        If partSolid.keyName = "50878" Then
            ''左
            HSize = CivilRelation.LeftConstruct_HSize
            If CivilRelation.LowConstruct_HSize.IsH Then
                downCross = CivilRelation.LeftConstruct_DownCross
            Else
                downCross = New CrossInfoClass(0, CivilRelation.LowConstruct_HSize.HSize, bhc)
            End If
            If CivilRelation.TopConstruct_HSize.IsH Then
                UpCross = CivilRelation.LeftConstruct_UpCross
            Else
                UpCross = New CrossInfoClass(0, CivilRelation.TopConstruct_HSize.HSize, bhc)
            End If
        ElseIf partSolid.keyName = "50890" Then
            '右
            HSize = CivilRelation.RightConstruct_HSize
            If CivilRelation.LowConstruct_HSize.IsH Then
                downCross = CivilRelation.RightConstruct_DownCross
            Else
                downCross = New CrossInfoClass(0, CivilRelation.LowConstruct_HSize.HSize, bhc)
            End If
            If CivilRelation.TopConstruct_HSize.IsH Then
                UpCross = CivilRelation.RightConstruct_UpCross
            Else
                UpCross = New CrossInfoClass(0, CivilRelation.TopConstruct_HSize.HSize, bhc)
            End If
        End If
        ' Any cross still unset, including for keys other than left or right, becomes a
        ' Double.MaxValue cross that BoolCrossIsNotNothing treats as absent.
        If UpCross Is Nothing Then UpCross = New CrossInfoClass(0, Double.MaxValue, bhc)
        If downCross Is Nothing Then downCross = New CrossInfoClass(0, Double.MaxValue, bhc)
    End Sub

    Private Sub RFQSettingInsertRebarCalculation(keyName As String, cjCol As Collection, downCross As CrossInfoClass, upCross As CrossInfoClass, wzVert As XYZ)
        Dim Hkst As RebarHookOrientation = RebarHookOrientation.Left
        Dim Hket As RebarHookOrientation = RebarHookOrientation.Left
        ' Revit works in feet, and multiplying by 304.8 gives millimetres. Both elevations come
        ' from the element bounding box: this one from the minimum Z and the next from the
        ' maximum.
        Dim zsxged As Double = CivilElem.BoxMinXyz.Z * 304.8
        Dim zxzged As Double = CivilElem.BoxMaxXyz.Z * 304.8

        ' Clear height: the full height sum minus the crossHeight of each real crossing, rounded.
        ' Example: 3300 total with a 300 bottom and 200 top crossing gives 2800. The bounding-box
        ' elevations are moved inward by the same heights.
        Dim cgSegment As Double = CivilElem.XBJL + CivilElem.SBJL + CivilElem.DKGD

        If BoolCrossIsNotNothing(downCross) Then
            cgSegment -= downCross.crossHeight
            zsxged += downCross.crossHeight

        End If
        If BoolCrossIsNotNothing(upCross) Then
            cgSegment -= upCross.crossHeight
            zxzged -= upCross.crossHeight
        End If
        cgSegment = Math.Round(cgSegment)

        Dim i As Integer = 0
        ' i counts only nodes that are not skipped, so the first processed node gets the L suffix,
        ' the second R, and so on alternately.
        For Each tmItem As OrderFidsInfo In cjCol
            Dim tmCjStyle = tmItem.IsJJ
            If tmCjStyle = 4 Then
                Continue For
            End If
            Dim IsL = keyName & "L" '默认是L
            If i Mod 2 <> 0 Then IsL = keyName & "R"
            Dim tmInfo As String = tmItem.Info
            Dim PoleInfo As ReinInfoAnalyClass = GetNewPoleBaseInfo(tmInfo, "50994")
            ' The point built from the minimum elevation feeds the lower-piece routine and the one
            ' from the maximum feeds the upper-piece routine.
            Dim uppt As XYZ = RebarFunc.GraphicOperation.PointDoubleToXYZ(tmItem.recPt, zsxged)
            Dim lowpt As XYZ = RebarFunc.GraphicOperation.PointDoubleToXYZ(tmItem.recPt, zxzged)
            TheLowerPartInsertRebarOfCivilWall(IsL & "51034", PoleInfo, uppt, wzVert, cgSegment, downCross)
            TheUpperPartInsertRebarOfCivilWall(IsL & "3542", PoleInfo, lowpt, wzVert, cgSegment, upCross)

            i += 1
        Next
    End Sub

    '人防墙RFQ上插筋下插筋
    Private Sub TheLowerPartInsertRebarOfCivilWall(gjmc As String, reinInfo As ReinInfoAnalyClass, lowXyz As XYZ, wzVert As XYZ, hn As Double, crossInfo As CrossInfoClass)
        Dim ledt As JssResult = GetLeftAndRightExposedLength(reinInfo, hn) ''柱外露长度
        Dim stgjl As JssResult = GetLeftAndRightStaggerDistance(reinInfo) ''错缝长度 如果是上部，则加密部位不计算错缝。否则都计算错缝
        Dim llResult As JssResult = reinInfo.LlResult ''楼梯高度
        Dim djlx As String = MyBase.GetDJTypeByType(reinInfo.djfs) ''对接类型
        Dim defaultAnchoring As String = "" '锚固类型（在REVIT平台设置）
        Dim hkstYd As Double = 0 '标准上弯段或者下弯段。
        Dim ledtExpress As String = ""
        Dim anchoringManExpress As String = ""
        ' The L/R suffix from the caller decides the mode: L bars omit the stagger distance, so
        ' adjacent bars end at different heights.
        If gjmc.Contains("L") Then
            '加密部位计算
            hkstYd = ledt.Value
            AddExpress(ledt, "51042", ledtExpress, anchoringManExpress)
            If djlx = "7932" Then
                '如果是上部，则加密部位不计算错缝。否则都计算错缝
                hkstYd += llResult.Value
                AddExpress(llResult, "51054", ledtExpress, anchoringManExpress)
            End If
        Else

            '不计算错缝时则增加此节点   ''1、钢筋表中计算时要增加此节点。2、在选择不计算错缝时。
            hkstYd = ledt.Value + stgjl.Value
            AddExpress(ledt, "51042", ledtExpress, anchoringManExpress)

            If djlx = "7932" Then
                hkstYd += llResult.Value
                AddExpress(llResult, "51054", ledtExpress, anchoringManExpress)
            End If
            AddExpress(stgjl, "51066", ledtExpress, anchoringManExpress)

        End If

        ' A non-positive length means no lower piece is produced.
        If hkstYd <= 0.0 Then
            Exit Sub
        End If
        ' Clamps the piece to the clear height. Example: a computed 3100 with hn 2800 becomes
        ' 2800, and the expression text is replaced by the plain hn value.
        If hkstYd > hn Then
            hkstYd = hn
            anchoringManExpress = "51078"
            ledtExpress = hn
        End If
        ledtExpress = ledtExpress.TrimStart("+")
        anchoringManExpress = anchoringManExpress.TrimStart("+")
        ' hkstYd is in millimetres, so dividing by 304.8 converts it to the feet that the Revit
        ' point offset uses.
        Dim LowPt As XYZ = Func.ThreeDCalcClass.GetExpendPt(lowXyz, XYZ.BasisZ, hkstYd / 304.8)
        Dim lowNodeExpress As RvtNodeExpressClass = Nothing
        If crossInfo IsNot Nothing Then
            ' The foundation anchor node uses the start point, the side direction and the cross's
            ' element height and cover; CalculateTheMergeNode may then add nodes and rewrite both
            ' expressions.
            lowNodeExpress = CalcFoundationAnchorNode(lowXyz, wzVert, reinInfo, crossInfo.eleHeight, crossInfo.bhc)
        End If
        Dim nodelst As New List(Of XYZ)
        nodelst.Add(LowPt)
        nodelst.Add(lowXyz)
        CalculateTheMergeNode(reinInfo, Nothing, lowNodeExpress, nodelst, ledtExpress, anchoringManExpress)
        Dim bimnormal As XYZ = Nothing
        ' A two-point straight bar gives no plane, so a third point is placed 1 ft along -wzVert
        ' to fix the bar plane normal.
        If nodelst.Count < 3 Then
            Dim plnPt As XYZ = ThreeDCalcClass.GetExpendPt(lowXyz, -wzVert, 1.0)
            bimnormal = GetLayerNormal({nodelst(0), nodelst(1), plnPt})
        End If
        Dim Hst As RebarHookOrientation = RebarHookOrientation.Left
        Dim Het As RebarHookOrientation = RebarHookOrientation.Left


        Dim JLvalue As String = reinInfo.lb & reinInfo.zj

        '2023-10-13 新增功能，加弯钩的情况下，那么就返回真，有效的情况下
        Dim isok As Boolean = Me.BoolIsAddHook(reinInfo.lb, isAddHook)
        CalcNewRebar(JLvalue, gjmc, gjmc, reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, nodelst, ledtExpress, anchoringManExpress, reinInfo.barType, 1, "", 0.0, bimnormal, isok, defaultAnchoring, defaultAnchoring, RebarStyle.Standard, Hst, Het, True, Nothing, False)
    End Sub

    '上部 底下是0，上部的筋是1
    Private Sub TheUpperPartInsertRebarOfCivilWall(gjmc As String, reinInfo As ReinInfoAnalyClass, topXyz As XYZ, wzVert As XYZ, hn As Double, crossInfo As CrossInfoClass)
        Dim ledt As JssResult = GetLeftAndRightExposedLength(reinInfo, hn) ''柱外露长度
        Dim stgjl As JssResult = GetLeftAndRightStaggerDistance(reinInfo) ''错缝长度 如果是上部，则加密部位不计算错缝。否则都计算错缝
        Dim llResult As JssResult = reinInfo.LlResult ''楼梯高度
        Dim djlx As String = MyBase.GetDJTypeByType(reinInfo.djfs) ''对接类型
        Dim defaultAnchoring As String = "" '锚固类型（在REVIT平台设置）
        Dim hkstYd As Double = 0 '标准上弯段或者下弯段。
        Dim ledtExpress As String = ""
        Dim anchoringManExpress As String = ""
        ' Unlike the lower routine, L bars here never add llResult, whatever the butt-joint type.
        If gjmc.Contains("L") Then
            '加密部位计算
            hkstYd = ledt.Value
            AddExpress(ledt, "51042", ledtExpress, anchoringManExpress)
        Else

            '不计算错缝时则增加此节点   ''1、钢筋表中计算时要增加此节点。2、在选择不计算错缝时。
            hkstYd = ledt.Value + stgjl.Value
            AddExpress(ledt, "51042", ledtExpress, anchoringManExpress)
            AddExpress(stgjl, "51066", ledtExpress, anchoringManExpress)

            If djlx = "7932" Then
                hkstYd += llResult.Value
                AddExpress(llResult, "51054", ledtExpress, anchoringManExpress)
            End If
        End If
        ' The expression text carries a fixed 750 term and the hn value, while the numeric length
        ' below is only hn minus hkstYd. When nothing was accumulated, the whole hn is used.
        If hkstYd > 0.0 Then
            anchoringManExpress = "(" + anchoringManExpress.TrimStart("+") + "+750)"
            ledtExpress = hn & "(中部)-(" + ledtExpress.TrimStart("+") + "+750)"
        Else
            anchoringManExpress = "51078"
            ledtExpress = hn
        End If
        hkstYd = hn - hkstYd
        ' When the lower piece already covers hn or more, no upper piece is produced.
        If hkstYd <= 0.0 Then
            Exit Sub
        End If
        Dim topPt As XYZ = Func.ThreeDCalcClass.GetExpendPt(topXyz, -XYZ.BasisZ, hkstYd / 304.8)

        Dim lowNodeExpress As RvtNodeExpressClass = Nothing
        If crossInfo IsNot Nothing Then
            ' Only the top anchor is computed here and it is passed in the top slot of the merge
            ' call, with the bottom slot left Nothing.
            lowNodeExpress = CalcRFQTopAnchorNode(topXyz, wzVert, reinInfo, crossInfo.eleHeight, crossInfo.bhc)
        End If
        Dim nodelst As New List(Of XYZ)
        nodelst.Add(topXyz)
        nodelst.Add(topPt)
        CalculateTheMergeNode(reinInfo, lowNodeExpress, Nothing, nodelst, ledtExpress, anchoringManExpress)
        Dim bimnormal As XYZ = Nothing
        If nodelst.Count < 3 Then
            Dim plnPt As XYZ = ThreeDCalcClass.GetExpendPt(topPt, -wzVert, 1.0)
            bimnormal = GetLayerNormal({nodelst(0), nodelst(1), plnPt})
        End If
        Dim Hst As RebarHookOrientation = RebarHookOrientation.Left
        Dim Het As RebarHookOrientation = RebarHookOrientation.Left


        Dim JLvalue As String = reinInfo.lb & reinInfo.zj
        Dim isok As Boolean = Me.BoolIsAddHook(reinInfo.lb, isAddHook)
        CalcNewRebar(JLvalue, gjmc, gjmc, reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, nodelst, ledtExpress, anchoringManExpress, reinInfo.barType, 1, "", 0.0, bimnormal, isok, defaultAnchoring, defaultAnchoring, RebarStyle.Standard, Hst, Het, True, Nothing, False)
    End Sub

    '设置锚固计算
    Private Sub RFQLongitudinalReinAnchoringCalculation(keyName As String, cjCol As Collection, downCross As CrossInfoClass, upCross As CrossInfoClass, wzVert As XYZ)


        Dim gjmc As String = keyName & "3542"
        Dim Hkst As RebarHookOrientation = RebarHookOrientation.Left
        Dim Hket As RebarHookOrientation = RebarHookOrientation.Left
        Dim zsxged As Double = CivilElem.BoxMinXyz.Z * 304.8
        Dim zxzged As Double = CivilElem.BoxMaxXyz.Z * 304.8
        Dim zcendpt As XYZ = (CivilElem.BoxMaxXyz + CivilElem.BoxMinXyz) / 2
        Dim defaultAnchoring As String = "" '锚固类型


        ' Nodes with IsJJ 4 are skipped here as in the splice routine; no L/R alternation is
        ' applied and every bar shares the same name.
        For Each tmItem As OrderFidsInfo In cjCol
            Dim tmCjStyle = tmItem.IsJJ
            If tmCjStyle = 4 Then
                Continue For
            End If
            Dim uppt As XYZ = RebarFunc.GraphicOperation.PointDoubleToXYZ(tmItem.recPt, zsxged)
            Dim lowpt As XYZ = RebarFunc.GraphicOperation.PointDoubleToXYZ(tmItem.recPt, zxzged)
            Dim tmInfo As String = tmItem.Info
            Dim PoleInfo As ReinInfoAnalyClass = GetNewPoleBaseInfo(tmInfo, "50994")

            Dim lowNodeExpress As RvtNodeExpressClass = Nothing
            If downCross IsNot Nothing Then
                ' Each end is moved inward by its crossing height (millimetres converted to feet)
                ' before its anchor node is computed. Unlike the splice routine, this does not
                ' check the Double.MaxValue sentinel.
                uppt = Func.ThreeDCalcClass.GetExpendPt(uppt, XYZ.BasisZ, downCross.crossHeight / 304.8)
                lowNodeExpress = CalcFoundationAnchorNode(uppt, wzVert, PoleInfo, downCross.eleHeight, downCross.bhc)
            End If
            Dim topNodeExpress As RvtNodeExpressClass = Nothing
            If upCross IsNot Nothing Then
                lowpt = Func.ThreeDCalcClass.GetExpendPt(lowpt, -XYZ.BasisZ, upCross.crossHeight / 304.8)
                topNodeExpress = CalcRFQTopAnchorNode(lowpt, wzVert, PoleInfo, upCross.eleHeight, upCross.bhc)
            End If
            ' If the shifted top end is not above the shifted bottom end, the crossings leave no
            ' height for this bar, so it is skipped.
            If lowpt.Z <= uppt.Z Then
                Continue For ''表示不用锚固
            End If
            ' The rounded end-to-end distance becomes the length expression; the anchorage
            ' expression starts as a fixed code that CalculateTheMergeNode may extend.
            Dim lenvalue As Double = Math.Round(Func.ThreeDCalcClass.CalcDistance(uppt, lowpt))

            Dim nodelst As New List(Of XYZ)
            ' The node order runs from top to bottom, matching the top anchor passed before the
            ' bottom anchor in the merge call.
            nodelst.Add(lowpt)
            nodelst.Add(uppt)
            Dim ledtExpress As String = lenvalue
            Dim anchoringManExpress As String = "12332"
            CalculateTheMergeNode(PoleInfo, topNodeExpress, lowNodeExpress, nodelst, ledtExpress, anchoringManExpress)
            Dim bimnormal As XYZ = Nothing
            If nodelst.Count < 3 Then
                Dim plnPt As XYZ = ThreeDCalcClass.GetExpendPt(uppt, -wzVert, 1.0)
                bimnormal = GetLayerNormal({lowpt, uppt, plnPt})
            End If
            Dim JLValue1 As String = PoleInfo.lb & PoleInfo.zj
            Dim isok1 As Boolean = Me.BoolIsAddHook(PoleInfo.lb, isAddHook)
            CalcNewRebar(JLValue1, gjmc, gjmc, PoleInfo.zj, PoleInfo.lb, ClassName, ClassName, PoleInfo.djType, nodelst, ledtExpress, anchoringManExpress, PoleInfo.barType, 1, "", 0.0, bimnormal, isok1, defaultAnchoring, defaultAnchoring, RebarStyle.Standard, Hkst, Hket, True, Nothing, False)

        Next
    End Sub


End Class
