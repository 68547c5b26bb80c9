' Builds reinforcement for a civil-defence wall that has a reserved hole. CalcRFQHoleRebar reads
' the bar-count and bar-length properties and finds the wall side face whose normal matches the
' wall orientation. GetRFQHoleObj locates the hole outline on that face, and
' GetHoleObjAngleRebarLine turns its corners into diagonal bars. These bars are copied into
' several layers through the wall thickness and passed to CalcNewRebar. The remaining functions
' evaluate configured formulas and foundation anchorage nodes. All of them read shared class state
' such as curEle, CivilElem, CElem, bhc and m_doc.
Imports CadLib.ArxEntity
Imports CadLib.CADCoreOpr
Imports CadLib.CADOpr
Imports CadLib.CADRebarOpr
Imports CadLib.CADSpaceOpr
Imports CadLib.CLRectangle
Imports CadLib.DimOpr
Imports CadLib.MarkOpr
Imports CadLib.PipeTee
Imports CadLib.PointDir
Imports CadLib.PolyLine
Imports CadLib.Arc
Imports CadLib.UtilityClass
Imports DevExpress.XtraEditors
Imports Func.GeneralFunc
Imports Func.ElementInfo
Imports Func.EntityOpr
Imports Func.ExcelOperating
Imports Func.RebarInfo
Imports Func.TextInfo
Imports Func.ThreeDCalcClass
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.GraphicOperation
Imports GraphicsMathLib.LineEquation
Imports RebarFunc
Imports RebarFunc.GeneralClass
Imports RebarFunc.GraphicOperation
Imports RebarFunc.PtInEntity
Imports RebarInfo.TextTypeClass
Imports RebarInfo.PubInfoClass
Imports RevitLib
Imports RevitLib.RevitDOCClass
Imports RevitLib.RevitDBOClass
Imports RevitLib.ReturnHostSolid
Imports TopologyLib
Imports TopologyLib.CalcTopology
Imports RebarEngine
Imports RebarUseControl
Imports RebarEngine.LocalRebarDataClass
Imports RebarEngine.StirrupBasicDataSet
Imports System.IO
Imports System.Math
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Func.ParamMgr
Imports DevExpress.XtraVerticalGrid
Imports RevitLib.RevitVersionClass

Partial Public Class CivilDefenseWallClass
    Inherits BaseGraphy
    '获取人防墙上下部分的截面信息
    Private Sub GetRFQUpperAndLowerPartCross(partSolid As CivilPartSolidClass, ByRef HSize As CivilWallExtendH, ByRef edgeCross As CivilWallEdgeCrossClass)
        ' Picks the upper or lower construction size and edge section by the part's keyName. Any
        ' other keyName leaves both ByRef arguments exactly as the caller passed them.
        If partSolid.keyName = "上部" Then
            HSize = CivilRelation.TopConstruct_HSize
            edgeCross = CivilRelation.TopEdgeCorss
        ElseIf partSolid.keyName = "下部" Then
            HSize = CivilRelation.LowConstruct_HSize
            edgeCross = CivilRelation.LowEdgeCorss
        End If
    End Sub
    '计算人防墙预留洞钢筋
    Private Sub CalcRFQHoleRebar()
        ' The "预留洞根数" text holds the bar specification, and "洞两边加固筋" must be numeric because it
        ' later becomes the diagonal bar length in millimetres.
        Dim hlsl As String = RevitDBOClass.GetPropertyValue(curEle, "预留洞根数", m_doc)
        Dim holeJg As String = RevitDBOClass.GetPropertyValue(curEle, "洞两边加固筋", m_doc)
        ' Both checks end the method quietly without creating any rebar, so a blank or non-numeric
        ' property simply yields no hole bars.
        If IsNumeric(holeJg) = False Then
            Return
        End If
        If String.IsNullOrWhiteSpace(hlsl) Then
            Return
        End If
        '获取预留洞的根数,先判断预留洞的根数是属于哪个范围的，先把范围内的根数用加号隔开
        Dim allGs As Integer = 0
        Dim rebarInfo As ReinInfoAnalyClass = Nothing
        Dim rebarInfo_2 As ReinInfoAnalyClass = Nothing
        '由于洞的根数可能不一致，所以加强筋的根数需要从洞开始分，例如上部分和下部分底板可能会有不一样的
        If hlsl.Contains("+") Then
            Dim spts() = hlsl.Split("+"c)
            rebarInfo = GetNewPoleBaseInfo(spts(0), "A8 @200")
            rebarInfo_2 = GetNewPoleBaseInfo(spts(1), "A8 @200")
            allGs = rebarInfo.gs + rebarInfo_2.gs
        Else
            rebarInfo = GetNewPoleBaseInfo(hlsl, "A8 @200")
            allGs = rebarInfo.gs
        End If
        ' hole_bhc is the host's cover and wall_ply its rounded thickness. The method stops when
        ' two covers exceed the thickness, since no layer would fit.
        Dim hostInst As RebarFunc.DB.CInstance = ParamMgr.CreateCInstance(CivilElem.Host)
        Dim hole_bhc As Double = DirectCast(hostInst, RebarFunc.DB.CElement).GetBhc
        Dim wall_ply As Double = System.Math.Round(ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, CivilElem.Host))
        If wall_ply - 2 * hole_bhc < 0 Then
            Return
        End If
        Dim saftDis As Double = 0
        ' Layers are spread evenly between the two covers. Example: thickness 300, cover 20, allGs
        ' 3 gives (300-40)/2 = 130 and depths 20, 150, 280. With allGs 1 the divisor is 2, so the
        ' single layer sits at mid-depth 150.
        If allGs > 1 Then
            saftDis = (wall_ply - 2 * hole_bhc) / (allGs - 1)
        Else
            saftDis = (wall_ply - 2 * hole_bhc) / 2
        End If
        Dim Orientation As XYZ = CType(CivilElem.Host, Wall).Orientation
        ' The largest planar face facing along Orientation serves as the drawing plane. Its
        ' transform maps 3D edges to the 2D outlines used by the hole search, and maps the bar
        ' segments back to 3D.
        Dim linkPlanarFace As PlanarFace = GetHostWallSideMaxPlanaarFace(Orientation, CivilElem.HostSolid)
        Dim linkplane As Plane = RevitVersionClass.NewPlane(linkPlanarFace.FaceNormal, linkPlanarFace.Origin)
        Dim transClass As ThreeDTransformClass = ThreedFaceTransClass.GetRelativeCoordinate(linkPlanarFace)   '转到link的相对坐标系
        Dim layerName = ""
        '获取不加固的，默认的遮罩边框
        Dim drawRect As GraphicsBlock = GetRFQHoleObj(Orientation, linkplane, transClass)
        If drawRect Is Nothing Then
            Return
        End If
        '在画出来的矩形框，用保护层进行外扩
        LayerObjectClass.GetExtenGraphy(drawRect, bhc, drawRect, False)
        '根据外扩的放的框，画出与墙同角度的直线，也就是角筋的输出线
        Dim linesegs As GraphicsBlock() = GetHoleObjAngleRebarLine(drawRect, CDbl(holeJg))
        Dim startHook As RebarHookOrientation = RebarHookOrientation.Left
        Dim endHook As RebarHookOrientation = RebarHookOrientation.Left
        ' Layers step into the wall opposite to Orientation, starting from the face used for
        ' drawing.
        Dim lsDir As XYZ = -Orientation
        For Each seg In linesegs
            Dim ptList = ThreedFaceTransClass.TransGraphy2DTo3DXyz(seg, transClass)
            Dim djh = holeJg
            Dim djm = "HPB235"
            Dim barPos = "纵筋"
            ' Every diagonal segment is repeated allGs times, so the total is four segments times
            ' allGs bars.
            For i = 0 To allGs - 1
                Dim getJg As Double = i * saftDis
                ' Without this override a single bar would get i * saftDis = 0 and sit at the
                ' cover line instead of mid-depth.
                If allGs = 1 Then
                    getJg = saftDis
                End If
                Dim calcRebarInfo As ReinInfoAnalyClass = rebarInfo
                If i >= rebarInfo.gs Then
                    calcRebarInfo = rebarInfo_2
                End If
                Dim ptList_2 As New List(Of XYZ)
                For Each pt In ptList
                    ' Each point moves by layer depth plus cover, divided by 304.8 to turn
                    ' millimetres into feet, the unit of Revit XYZ coordinates.
                    Dim newPt As XYZ = GetExpendPt(pt, lsDir, (getJg + hole_bhc) / 304.8)
                    ptList_2.Add(newPt)
                Next
                Dim calcRe As String = calcRebarInfo.lb & calcRebarInfo.zj
                ' The local isAddHook shadows the class field and decides, from the bar category,
                ' whether hooks are added in this call.
                Dim isAddHook = BoolIsAddHook(calcRebarInfo.lb, Me.isAddHook)

                CalcNewRebar(calcRe, barPos, barPos, calcRebarInfo.zj, calcRebarInfo.lb, ClassName, ClassName, calcRebarInfo.djType, ptList_2, djh, djm, calcRebarInfo.barType, 1, "", 0.0, lsDir, isAddHook, layerName, layerName, RebarStyle.Standard, startHook, endHook, True, Nothing, False)
            Next
        Next
    End Sub
    '获取Host墙 指定方向的最大的PlanaarFace
    Private Function GetHostWallSideMaxPlanaarFace(Orientation As XYZ, hostSolid As Solid) As PlanarFace
        ' Walks every face of the host solid, keeping the planar face with the largest area whose
        ' normal is within 0.0001 radians of Orientation. AngleTo returns an angle, so this
        ' accepts only normals pointing the same way, not opposite. Nothing is returned when no
        ' face qualifies.
        Dim faceItor As FaceArrayIterator = hostSolid.Faces.ForwardIterator
        Dim retPLFace As PlanarFace = Nothing
        Dim MaxArea As Double = Double.MinValue
        While faceItor.MoveNext
            Dim planar As PlanarFace = TryCast(faceItor.Current, PlanarFace)
            If planar Is Nothing Then
                Continue While
            End If
            Dim sineAngle As Double = planar.FaceNormal.AngleTo(Orientation)
            If System.Math.Abs(sineAngle) < 0.0001 Then
                If planar.Area > MaxArea Then
                    MaxArea = planar.Area
                    retPLFace = planar
                End If
            End If
        End While
        Return retPLFace
    End Function
    '获取需要加固的洞口
    Private Function GetRFQHoleObj(Orientation As XYZ, plane As Plane, transClass As ThreeDTransformClass) As GraphicsBlock
        Dim planarFacelist As New List(Of PlanarFace)
        Dim gsColl As New Collection
        '获取人防墙里面的所有实体内里面的洞口
        Dim solidArr As Solid() = CivilElem.CivilWallSolids
        For Each solid In solidArr
            Dim faceItor As FaceArrayIterator = solid.Faces.ForwardIterator
            While faceItor.MoveNext
                Dim planar As PlanarFace = TryCast(faceItor.Current, PlanarFace)
                If planar Is Nothing Then
                    Continue While
                End If
                Dim sineAngle As Double = planar.FaceNormal.AngleTo(Orientation)
                If System.Math.Abs(sineAngle) < 0.0001 Then
                    Dim planarColl As New Collection
                    '将该面拉伸后的实体与link面进行相交，获取面上所有的边
                    GetPlanarFaceToPlane(planarColl, plane, planar)
                    ' Curves from the face/plane cut become 2D graphics in the face's coordinate
                    ' system, so all outlines share one frame.
                    Dim planargraph As Collection = ThreedFaceTransClass.Transform3DCurveTo2DGraphy(planarColl, transClass)
                    '在这么多边中，获取最大面积
                    Dim maxgraph As GraphicsBlock = LayerObjectClass.GetMaxAreaGraphy(PubModule.CadObj, planargraph)
                    If maxgraph Is Nothing Then
                        Continue While
                    End If
                    gsColl.Add(maxgraph)
                    planarFacelist.Add(planar)
                End If
            End While
        Next
        '画出最大图形
        Dim maxObjList As GraphicsBlock() = DrawObjsMaxGraph(gsColl)
        If maxObjList Is Nothing Then
            Return Nothing
        End If
        Dim gs As GraphicsBlock = maxObjList(0)
        Dim dblMbr As MBRDoubleVar = gs.DblMbr
        '洞口的中心点
        Dim dkzhx As Double = CivilElem.ZCDKJL + CivilElem.DKKD / 2
        Dim dkzhy As Double = CivilElem.XBDKJL + CivilElem.DKGD / 2
        Dim centralPt As New PointDouble(dblMbr.XMin + dkzhx, dblMbr.YMin + dkzhy)
        '绘制所有能合成面的图形
        Dim allGraphs As GraphicsBlock() = DrawAllCloseGraph(gsColl)
        If allGraphs Is Nothing Then
            Return Nothing
        End If

        Dim fit_Graphy As GraphicsBlock = Nothing
        Dim fit_Area As Double = Double.MaxValue

        ' A candidate whose interior point passes LayerObjectClass.IsVisible for any collected
        ' face outline counts as wall material and is skipped.
        For Each gs In allGraphs
            '要是重叠的圆不能包含，就加个判断，如果包含圆心，就不能要
            Dim centerPt = LayerObjectClass.GetUnionIntPt(gs)
            '是否被包含
            Dim bol_Isinclude As Boolean = False
            For Each tgs As GraphicsBlock In gsColl
                If LayerObjectClass.IsVisible(tgs, centerPt) Then
                    bol_Isinclude = True
                    Exit For
                End If
            Next
            If bol_Isinclude Then
                Continue For
            End If

            ' Among the candidates left, the smallest area wins. fit_Area starts at
            ' Double.MaxValue so the first one is always taken. Nothing is returned if every
            ' candidate was skipped.
            If fit_Area > gs.CalcArea Then
                fit_Graphy = gs
                fit_Area = gs.CalcArea
            End If
        Next
        Return fit_Graphy
    End Function


    '获取洞口的加固线(与墙体成45°夹角，可自定义具体的长度值)
    Private Function GetHoleObjAngleRebarLine(holeObj As GraphicsBlock, len As Double) As GraphicsBlock()
        ' The four corners come from the outline's bounding box, so non-rectangular holes are
        ' treated as their enclosing rectangle.
        Dim mbr As MBRDoubleVar = holeObj.DblMbr
        Dim leftBottom As New PointDouble(mbr.XMin, mbr.YMin)
        Dim leftTop As New PointDouble(mbr.XMin, mbr.YMax)
        Dim rightBottom As New PointDouble(mbr.XMax, mbr.YMin)
        Dim rightTop As New PointDouble(mbr.XMax, mbr.YMax)
        ' Lengths below 25 are raised to 25 before the half-length offsets are taken.
        If len < 25.0 Then
            len = 25.0
        End If
        Dim pts1(1) As PointDouble
        ' Each segment is centred on its corner, with endpoints len/2 away in opposite directions.
        ' Bottom-left and top-right use 135°/315°, while bottom-right and top-left use 45°/225°,
        ' so each bar runs across its corner's diagonal. For example, len 600 puts each endpoint
        ' 300 from the corner.
        pts1(0) = GetExtendPt(leftBottom, 135.0, len / 2.0)
        pts1(1) = GetExtendPt(leftBottom, 315.0, len / 2.0)
        Dim seg1 As GraphicsBlock = LayerObjectClass.ConstructGraphy(pts1(1), pts1(0))
        Dim pts2(1) As PointDouble
        pts2(0) = GetExtendPt(rightBottom, 45.0, len / 2.0)
        pts2(1) = GetExtendPt(rightBottom, 225.0, len / 2.0)
        Dim seg2 As GraphicsBlock = LayerObjectClass.ConstructGraphy(pts2(0), pts2(1))
        Dim pts3(1) As PointDouble
        pts3(0) = GetExtendPt(rightTop, 135.0, len / 2.0)
        pts3(1) = GetExtendPt(rightTop, 315.0, len / 2.0)
        Dim seg3 As GraphicsBlock = LayerObjectClass.ConstructGraphy(pts3(0), pts3(1))
        Dim pts4(1) As PointDouble
        pts4(0) = GetExtendPt(leftTop, 45.0, len / 2.0)
        pts4(1) = GetExtendPt(leftTop, 225.0, len / 2.0)
        Dim seg4 As GraphicsBlock = LayerObjectClass.ConstructGraphy(pts4(1), pts4(0))
        Return {seg1, seg2, seg3, seg4}
    End Function

    Private Sub CalcOtherSteelResult_RFQ(elem As Element, levelEle As Element, kzdj As String, tqd As String, djjtmjbfl As String, dkkd As Double, dkgd As Double, height As Double, width As Double)
        ' The text must be numeric once "mmqjg" and "mm" are stripped, otherwise CDbl throws
        ' before anything else runs.
        Dim jtbfl As Double = CDbl(djjtmjbfl.Replace("mmqjg", "").Replace("mm", ""))
        ' Configured extra bars are keyed by element type id and level id joined with "-". The
        ' method returns early when no entry exists or the list is empty.
        Dim pid As String = elem.GetTypeId.ToString & "-" & levelEle.Id.ToString
        Dim othRebar As List(Of OtherSteelData) = Nothing
        ParamMgr.CustomPrjParam.OtherRibCalcDic.TryGetValue(pid, othRebar)
        If othRebar Is Nothing OrElse othRebar.Count = 0 Then
            Return
        End If
        Dim otherClassName = othRebar(0).ClassName
        '获取实体的类型
        Dim eleClsname As String = RevitLib.RevitDBOClass.GetPropertyValue(elem, "族与类型", m_doc)
        ' Only the first entry's ClassName is matched against the element's family-and-type text,
        ' and that decides the whole list.
        If Not RebarProperUtility.JudgeClassType(otherClassName, eleClsname) Then
            Return
        End If
        For Each oused In othRebar
            ''用于计算伸出长度
            Dim jsstr = oused.Jqjlx
            Dim jsNamestr As String = ProItem_Base
            Dim jsvalue As Double = 0
            Dim wz_leng As String = ""
            ' Entries whose Jqjlx mentions "竖向边缘构件" measure across dkkd or width and default to
            ' ProItem_Base. All others measure dkgd or height and default to "A8 @200". Containing
            ' ProItem_Width selects the hole dimension over the element one.
            If jsstr.Contains("竖向边缘构件") Then
                wz_leng = DirectCast(CElem, RebarFunc.DB.CElement).GetProItemValueByName(RebarProNameLib.dklsdgjghd)
                jsNamestr = ProItem_Base
                If jsstr.Contains(ProItem_Width) Then
                    jsvalue = dkkd
                Else
                    jsvalue = width
                End If
            Else
                wz_leng = DirectCast(CElem, RebarFunc.DB.CElement).GetProItemValueByName(RebarProNameLib.jggqlsdgjghd)
                jsNamestr = "A8 @200"
                If jsstr.Contains(ProItem_Width) Then
                    jsvalue = dkgd
                Else
                    jsvalue = height
                End If
            End If
            '开始用jsstr处理计算
            Dim gj = oused.Gjxx
            Dim reinfoCx = GetNewPoleBaseInfo(gj, jsNamestr)
            Dim sglen = reinfoCx.zj
            Dim barType = reinfoCx.lb
            Dim bdjg As Double = bhc
            Dim gsNum = reinfoCx.gs
            ' A spec without an explicit count derives it from the span minus two covers over the
            ' spacing JM. Example: span 1000, cover 20, JM 200 gives 4.8, which is then rounded by
            ' the YY_SHGS precision rule.
            If reinfoCx.gs = 0 Then
                gsNum = SetNumericalValueByPrecision(YY_SHGS, (jsvalue - 2 * bdjg) / reinfoCx.JM)
            End If
            Dim newCal = oused.Jh
            Dim layername = oused.Jss
            Dim djh = oused.Gszj
            Dim djm = oused.Th
            Dim jm = oused.Wqtzz
            Dim jslay = oused.Wqtzjss
            Dim zxcolor As Integer = 0
            ' CInt on oused.Th throws if that text is not a whole number.
            Dim dicx As New RebarEngine.CxRebarDataClass(gsNum, CInt(djm), False, "", "")
            CalcCxRebar(CBase, dicx, eleClsname, jsNamestr, eleClsname, newCal, oused.Gjxx, sglen, barType, newCal, layername, djh, "", zxcolor, 0.0, 0.0, 0, "")
        Next
    End Sub

    Private Function GetLeftAndRightExposedLength(reinInfo As ReinInfoAnalyClass, Hn As Double) As JssResult
        ' The setting is a ';'-separated list indexed by connection type: index 0 and index 1 for
        ' the two named types, and index 2 for every other type, so the list needs three entries.
        ' Each entry is "name:expression", and only the text between the first and second ':' is
        ' evaluated.
        Dim value = DirectCast(CElem, RebarFunc.DB.CElement).GetCalcSetValueByName(RebarProNameLib.jgssx)
        Dim arr = value.Split(";"c)
        Dim formula = ""
        Dim type = GetDJTypeByType(reinInfo.djfs)
        If type = NumberTypeClass.SddzAStr Then
            formula = arr(0)
        ElseIf type = NumberTypeClass.SdsgbwgdzAStr Then
            formula = arr(1)
        Else
            formula = arr(2)
        End If
        Dim jsFormula = formula.Split(":"c)(1)
        ' The expression can use the bar diameter and Hn as variables.
        Dim jsdj As New JssMapData({ProNameLib.zjdy_str, "Hn"}, New Object() {reinInfo.zj, Hn}, False)
        Dim jssResult As JssResult = CalcFormulaValue(jsFormula, jsdj)
        Return jssResult
    End Function
    '获取左右搭接错开距离
    Private Function GetLeftAndRightStaggerDistance(reinInfo As ReinInfoAnalyClass) As JssResult
        ' Reads the stagger setting with the same three-way, "name:expression" layout as the
        ' exposed-length setting, but binds only the diameter as a variable.
        Dim value = DirectCast(CElem, RebarFunc.DB.CElement).GetCalcSetValueByName(RebarProNameLib.jgdjkk_subname)
        Dim arr = value.Split(";"c)
        Dim formula = ""
        Dim type = GetDJTypeByType(reinInfo.djfs)
        If type = NumberTypeClass.SddzAStr Then
            formula = arr(0)
        ElseIf type = NumberTypeClass.SdsgbwgdzAStr Then
            formula = arr(1)
        Else
            formula = arr(2)
        End If
        Dim jsFormula = formula.Split(":"c)(1)
        Dim jsdj As New JssMapData(ProNameLib.zjdy_str, CType(reinInfo.zj, Object), False)
        ' Besides the mapped diameter, the evaluator also receives bar category, concrete grade,
        ' seismic grade and the JTBFL value from CElem.
        Dim jssResult As JssResult = CalcFormulaValue(jsFormula, jsdj, reinInfo.zj, reinInfo.lb, CElem.Tqd, CElem.Kzdj, CElem.JTBFL)

        Return jssResult

    End Function
    Private Function CalcFoundationAnchorNode(oXyz As XYZ, wzVert As XYZ, reinInfo As ReinInfoAnalyClass, jcHeight As Double, jcBhc As Double) As RvtNodeExpressClass
        Dim zj = reinInfo.zj
        Dim zjtype = reinInfo.lb
        Dim LaResult As RebarEngine.JssResult = reinInfo.LaResult
        ' HKjg is the depth available inside the foundation above its cover. A zero or negative
        ' depth means no anchorage can be built, so Nothing is returned.
        Dim HKjg = jcHeight - jcBhc
        Dim showHkjg As String = "保护层厚" & jcHeight & "-" & jcBhc & "mmqjg"
        If HKjg <= 0 Then
            Return Nothing
        End If
        '根据节点的设置，判断插入节点表达式，对应的插入位置
        Dim mjdyProName As String = ProNameLib.zjdy_str
        Dim mjdyValue As Double = zj
        Dim jsdj As New JssMapData(mjdyProName, CType(mjdyValue, Object), False)
        Dim offsetList As New RvtExOffsetData
        Dim nodeRetStr As String = ""
        Dim dirRetStr As String = ""
        ' Double.MaxValue marks an unlimited foundation depth. The bar then goes straight down by
        ' La, or Nothing is returned when La is zero.
        If jcHeight = Double.MaxValue Then
            If LaResult.Value = 0 Then
                Return Nothing
            End If
            offsetList.Add(LaResult.Value / 304.8, -XYZ.BasisZ)
            Return RvtNodeExpressClass.Create(offsetList, LaResult.Express, "全截面")
        End If
        ' Each Case appends segments to offsetList as a length in feet and a direction, straight
        ' down first and then along wzVert. The case also builds the matching expression text. A
        ' node type matching no Case returns an empty offset list with empty text.
        Dim nodeType = DirectCast(CElem, RebarFunc.DB.CElement).GetNodeSetValueByName(RebarProNameLib.gzjd)
        Select Case nodeType
            ' The bar runs the full available depth, then bends along wzVert only if the special
            ' formula gives a positive length, adjusted through GetMaxEdgeWzLen.
            Case straightTypeStr
                If LaResult.Value = 0 Then
                    Return Nothing
                End If
                offsetList.Add(HKjg / 304.8, -XYZ.BasisZ)
                nodeRetStr = showHkjg
                dirRetStr = "全截面"
                Dim rgjdSetValue As String = DirectCast(CElem, RebarFunc.DB.CElement).GetNodeSetValueByName(RebarProNameLib.rgjd)
                Dim laValue As JssResult = CalcSpecialFormulaValue(LaResult, rgjdSetValue, mjdyValue, zjtype, jcHeight, jcBhc)
                If laValue.Value > 0 Then
                    Dim rgjgFx As Double = GetMaxEdgeWzLen(laValue.Value, mjdyValue)
                    offsetList.Add(rgjgFx / 304.8, wzVert)
                    nodeRetStr &= "+" & laValue.Express
                    dirRetStr &= "+竖向边缘构件"
                End If
            Case limitDwnTypeStr
                If LaResult.Value = 0 Then
                    Return Nothing
                End If
                ' When the foundation is deeper than La, a straight La is enough. Otherwise the
                ' bar goes down the full depth and bends by the larger of the leftover La and lz,
                ' and never less than four diameters.
                If HKjg > LaResult.Value Then
                    offsetList.Add(LaResult.Value / 304.8, -XYZ.BasisZ)
                    nodeRetStr = LaResult.Express
                    dirRetStr = "全截面"
                Else
                    Dim nodeXyz As XYZ = GetExpendPt(oXyz, -XYZ.BasisZ, (HKjg) / 304.8)
                    offsetList.Add(HKjg / 304.8, -XYZ.BasisZ)
                    Dim rgjdSetValue As String = DirectCast(CElem, RebarFunc.DB.CElement).GetNodeSetValueByName(RebarProNameLib.rgjd)
                    Dim lz As JssResult = CalcSpecialFormulaValue(LaResult, rgjdSetValue, mjdyValue, zjtype, jcHeight, jcBhc)
                    ' Example: La 600, depth 500, lz 150. The leftover is 100, which is below 150,
                    ' so the bend is 150, and with a 25 diameter max(150, 100) keeps 150.
                    Dim rgjgLa As Double = LaResult.Value - HKjg
                    Dim rgjgLaStr = "锚入基础" & LaResult.Express & "-" & showHkjg & "mmqjg"
                    Dim rgjgResult As Double = 0
                    If (rgjgLa >= lz.Value) Then
                        rgjgResult = rgjgLa
                        dirRetStr = "全截面"
                        nodeRetStr = LaResult.Express
                    Else
                        rgjgResult = lz.Value
                        Dim rgjgstr = SetMaxExpress({rgjgLaStr, lz.Express}, ",")
                        dirRetStr = "锚入基础以内的保护层厚度加上至水平贯通筋"
                        nodeRetStr = showHkjg & "+" & rgjgstr
                    End If
                    If rgjgResult > 0 Then
                        rgjgResult = System.Math.Max(rgjgResult, 4 * mjdyValue)
                        offsetList.Add(rgjgResult / 304.8, wzVert)
                    End If
                End If
            Case chuiZhiAndShuiPingTypeStr
                Dim jszValue = DirectCast(CElem, RebarFunc.DB.CElement).GetNodeSetValueByName(RebarProNameLib.zxcdz)
                Dim rgjgDw As JssResult = CalcFormulaValue(jszValue, jsdj, mjdyValue, zjtype, CElem.Tqd, CElem.Kzdj, CElem.JTBFL)
                ' A non-positive vertical length from the zxcdz formula returns Nothing.
                If rgjgDw.Value <= 0 Then
                    Return Nothing
                End If
                nodeRetStr = rgjgDw.Express
                dirRetStr = "全截面"
                ' If the whole length fits in the depth it goes straight down. Otherwise the bar
                ' goes down the depth and the rest turns along wzVert, adjusted through
                ' GetMaxEdgeWzLen.
                If HKjg >= rgjgDw.Value Then
                    Dim nodeXyz As XYZ = GetExpendPt(oXyz, -XYZ.BasisZ, (rgjgDw.Value) / 304.8)
                    offsetList.Add(rgjgDw.Value / 304.8, -XYZ.BasisZ)
                Else
                    offsetList.Add(HKjg / 304.8, -XYZ.BasisZ)
                    Dim rgjgSy As Double = rgjgDw.Value - HKjg
                    rgjgSy = GetMaxEdgeWzLen(rgjgSy, mjdyValue)
                    offsetList.Add(rgjgSy / 304.8, wzVert)
                End If
            ' The vertical part and the hook part are each added only when their formula gives a
            ' positive value. The hook starts from the vertical end, or from oXyz when there is no
            ' vertical part.
            Case chuiZhiAndWanGouTypeStr
                Dim listDir As New List(Of XYZ)
                Dim chuiZhiValue = DirectCast(CElem, RebarFunc.DB.CElement).GetNodeSetValueByName(RebarProNameLib.jgwgczwcd)
                Dim chuizhiResult As JssResult = CalcFormulaValue(chuiZhiValue, jsdj, mjdyValue, zjtype, CElem.Tqd, CElem.Kzdj, CElem.JTBFL)
                Dim offPt As XYZ = oXyz
                If chuizhiResult.Value > 0 Then
                    offPt = GetExpendPt(oXyz, -XYZ.BasisZ, (chuizhiResult.Value) / 304.8)
                    offsetList.Add(chuizhiResult.Value / 304.8, -XYZ.BasisZ)
                    listDir.Add(offPt)
                    dirRetStr = "全截面"
                    nodeRetStr = chuizhiResult.Express
                End If
                Dim wanGouValue = DirectCast(CElem, RebarFunc.DB.CElement).GetNodeSetValueByName(RebarProNameLib.jgwggcd)
                Dim wangouResult As JssResult = CalcFormulaValue(wanGouValue, jsdj)
                If wangouResult.Value > 0 Then
                    Dim wangouTure As Double = GetMaxEdgeWzLen(wangouResult.Value, mjdyValue)
                    Dim sndPt As XYZ = GetExpendPt(offPt, wzVert, (wangouTure) / 304.8)
                    offsetList.Add(wangouTure / 304.8, wzVert)
                    listDir.Add(sndPt)
                    dirRetStr &= "+" & "竖向边缘构件"
                    nodeRetStr &= "+" & wangouResult.Express
                End If

                ' Removes the leading "+" left when the vertical part was skipped but the hook was
                ' added.
                nodeRetStr = nodeRetStr.TrimStart("+"c)
                dirRetStr = dirRetStr.TrimStart("+"c)
        End Select

        ' The result bundles the offset segments with the expression text and the position text
        ' built by the chosen case.
        Dim returnValue As RvtNodeExpressClass = RvtNodeExpressClass.Create(offsetList, nodeRetStr, dirRetStr)
        Return returnValue
    End Function
End Class
