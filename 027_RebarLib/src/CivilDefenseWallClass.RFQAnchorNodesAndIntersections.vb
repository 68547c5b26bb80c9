' Works out rebar anchorage nodes and neighbour intersections for a civil defence wall so its bars
' can be drawn. The two anchor routines pick a branch from a node setting read through CElem,
' evaluate formulas with CalcFormulaValue, and build an RvtNodeExpressClass: offsets in
' RvtExOffsetData plus a text expression and a value name. GetNewPoleBaseInfo parses a bar text
' once per key and caches the result in PoleInfoCol. GetCivilWallIntersectPara walks
' listSolidClass, then finds the beams, walls and slabs that touch each part, records them in a
' CivilWallRelation and passes it to GetRFQEdgeHSize.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CxGeometryLib
Imports Func
Imports GraphicsMathLib
Imports MxDrawXLib
Imports RebarEngine
Imports RebarEngine.Calculate
Imports RebarFunc
Imports RebarFunc.Validation
Imports RebarLib.CFaceEx
Imports RevitGeometryLib
Imports RevitLib
Imports RevitTranCxSolid
Imports SqlDbOperating
Imports RebarFunc.DB

Partial Public Class CivilDefenseWallClass
    Inherits BaseGraphy

#Region "***************** 批量导图 NEW ***************************"
#Region "绘制图形"
    ''' <summary>
    ''' Wall parts that GetCivilWallIntersectPara walks; each part's keyName decides whether it is
    ''' handled as a left/right part or a top/bottom edge.
    ''' </summary>
    Private listSolidClass As List(Of CivilPartSolidClass)
    ''' <summary>
    ''' Cache of parsed bar info, keyed by the bar text plus the CElem settings and type name, so
    ''' that the same combination is parsed only once.
    ''' </summary>
    Private PoleInfoCol As Collection

#Region "画筋信息"

#Region "构件上下侧水平分布筋"

#Region "形体上侧筋计算方法 NEW"

#Region "计算算式"
    ''' <summary>
    ''' Chooses one of five formula segments by how deep the bar can go (jcHeight - bhc) compared
    ''' with fractions of laf.Value. For example, with laf.Value = 400, jcHeight = 300 and bhc = 50,
    ''' the depth is 250. That is at least 0.5×400 = 200 but below 0.6×400 = 240? No, it is at least
    ''' 240 and below 0.7×400 = 280, so sArr(2) is chosen.
    ''' </summary>
    Private Function CalcSpecialFormulaValue(laf As JssResult, formula As String, zj As Double, lb As String,
                                             jcHeight As Double, bhc As Double) As JssResult

        ' The formula must hold at least five ';'-separated segments, ordered from the shallowest
        ' depth band to the deepest.
        Dim sArr() As String = formula.Split(New Char() {";"c})
        Dim tFormula As String = ""
        Dim testDis As Double = jcHeight - bhc '取深度

        If testDis < 0.5 * laf.Value Then
            tFormula = sArr(0)
        ElseIf testDis >= 0.5 * laf.Value AndAlso testDis < 0.6 * laf.Value Then
            tFormula = sArr(1)
        ElseIf testDis >= 0.6 * laf.Value AndAlso testDis < 0.7 * laf.Value Then
            tFormula = sArr(2)
        ElseIf testDis >= 0.7 * laf.Value AndAlso testDis < 0.8 * laf.Value Then
            tFormula = sArr(3)
        Else
            ' Any depth of 0.8×laf.Value or more, including every case the earlier bands miss,
            ' falls to the fifth segment.
            tFormula = sArr(4)
        End If

        '就算这个偏移值
        Dim s As String = tFormula.Split(New Char() {":"c})(1)
        ' Only the text after the first ':' of the chosen segment is evaluated, with zj supplied
        ' as the formula variable.
        Dim dataMap As New JssMapData("zj", zj, False)
        Dim result As JssResult = CalcFormulaValue(s, dataMap, zj, lb, CElem.Tqd, CElem.Kzdj, CElem.JTBFL)

        Return result

    End Function

#End Region

#Region "计算上侧筋上侧水平段 顶部锚固节点"
    ''' <summary>
    ''' 计算上侧筋上侧水平段的顶部锚固
    ''' </summary>
    ''' <param name="oXyz"></param>
    ''' <param name="wzVert">墙竖向方向</param>
    ''' <param name="reinInfo"></param>
    ''' <param name="topHeight"></param>
    ''' <param name="topBhc"></param>
    ''' <returns></returns>
    Private Function CalcRFQTopAnchorNode(oXyz As XYZ, wzVert As XYZ, reinInfo As ReinInfoAnalyClass,
                                          topHeight As Double, topBhc As Double) As RvtNodeExpressClass

        ' Offsets are built in this order: first a vertical run along XYZ.BasisZ, then an optional
        ' bend along wzVert. Each length is divided by CommonModule.M2MMConvert before it goes
        ' into offData.
        Dim zj As Double = reinInfo.zj
        Dim lb As String = reinInfo.lb
        Dim laResult As JssResult = reinInfo.LaResult
        ' jcHeight is the depth actually available above the bar. For example, topHeight 600 and
        ' topBhc 50 give 550.
        Dim jcHeight As Double = topHeight - topBhc
        ' Wraps the height arithmetic as text, such as ";600-50;", so that it can be joined into
        ' the result expression.
        Dim bhcStr As String = ";" & topHeight & "-" & topBhc & ";"
        ' This check comes before the Double.MaxValue case, but MaxValue minus any ordinary cover
        ' stays positive, so that case still passes through.
        If jcHeight <= 0 Then Return Nothing

        Dim dataMap As New JssMapData("zj", zj, False)
        Dim offData As New RvtExOffsetData

        Dim theExpress As String = ""
        Dim theValueName As String = ""

        ' Double.MaxValue marks an open top with no height limit. The whole anchorage length then
        ' goes straight up in a single offset.
        If topHeight = Double.MaxValue Then
            '放到顶部
            If laResult.Value = 0 Then Return Nothing
            offData.Add(laResult.Value / CommonModule.M2MMConvert, XYZ.BasisZ)
            Return RvtNodeExpressClass.Create(offData, laResult.Express, AnchorName)
        End If

        ' The node setting selects one of three anchorage rules (A, B or C). If none matches,
        ' offData stays as created.
        Dim anchorType As String = CElem.GetNodeSetValueByName("上侧筋上侧水平段上混筋距离混凝土上表面 c=min＞15,距离")
        Select Case anchorType
            Case SetValueA
                '按c锚入
                '先取C
                Dim cFormula As String = CElem.GetNodeSetValueByName("上侧筋上侧水平段上混筋距离混凝土上上表面 c=min＞15,c=")

                ' Option A: the bar goes up by c. If the depth is too short, the shortfall is
                ' turned along wzVert.
                Dim c_Result As JssResult = CalcFormulaValue(cFormula, dataMap, zj, lb, CElem.Tqd, CElem.Kzdj, CElem.JTBFL)

                If c_Result.Value = 0 Then Return Nothing

                If jcHeight >= c_Result.Value Then
                    offData.Add(c_Result.Value / CommonModule.M2MMConvert, XYZ.BasisZ)
                    theExpress = c_Result.Express
                    theValueName = AnchorName
                Else
                    ' For example, c = 300 and jcHeight = 200 give a rise of 200 and a requested
                    ' bend of 100, which GetMaxEdgeWzLen then adjusts.
                    Dim dis As Double = c_Result.Value - jcHeight
                    dis = GetMaxEdgeWzLen(dis, zj)
                    offData.Add(jcHeight / CommonModule.M2MMConvert, XYZ.BasisZ)
                    offData.Add(dis / CommonModule.M2MMConvert, wzVert)
                    theExpress = c_Result.Express
                    theValueName = AnchorName
                End If
            Case SetValueB
                ' Option B: the bar goes up by the anchorage length. If the depth is too short, it
                ' rises the full depth and the remainder becomes a bend of at least c.
                If laResult.Value = 0 Then Return Nothing
                If jcHeight >= laResult.Value Then
                    offData.Add(laResult.Value / CommonModule.M2MMConvert, XYZ.BasisZ)
                    theExpress = laResult.Express
                    theValueName = AnchorName
                Else
                    offData.Add(jcHeight / CommonModule.M2MMConvert, XYZ.BasisZ)

                    Dim cFormula As String = CElem.GetNodeSetValueByName("上侧筋上侧水平段上混筋距离混凝土上上表面 c=min＞15,c=")
                    ' This c formula is evaluated with only the data map, unlike option A, which
                    ' also passes zj, lb and the CElem settings.
                    Dim c_Result As JssResult = CalcFormulaValue(cFormula, dataMap)

                    ' For example, la = 500 and jcHeight = 200 leave overLen = 300. If c ≤ 300,
                    ' the bend is 300; otherwise the bend is c and the expression becomes
                    ' max(la-depth, c) plus the depth.
                    Dim overLen As Double = laResult.Value - jcHeight
                    Dim overExpress As String = "(" & laResult.Express & "-" & bhcStr & ")"
                    Dim value As Double = 0

                    If overLen >= c_Result.Value Then
                        value = overLen
                        theValueName = AnchorName
                        theExpress = laResult.Express
                    Else
                        value = c_Result.Value
                        Dim maxExpress As String = SetMaxExpress({overExpress, c_Result.Express}, "max")
                        theValueName = "（c）锚固"
                        theExpress = maxExpress & "+" & bhcStr
                    End If

                    If value > 0 Then
                        ' The bend is never shorter than 4×zj. For example, zj = 20 gives a
                        ' minimum of 80.
                        value = Math.Max(value, 4 * zj)
                        offData.Add(value / CommonModule.M2MMConvert, wzVert)
                    End If
                End If

            Case SetValueC
                ' Option C: the bar always rises the full available depth, and then adds an
                ' s-length bend along wzVert if the s formula gives a positive value.
                offData.Add(jcHeight / CommonModule.M2MMConvert, XYZ.BasisZ)
                theExpress = bhcStr
                theValueName = AnchorName

                Dim sFormula As String = CElem.GetNodeSetValueByName("上侧筋上侧水平段上混筋距离混凝土上上表面 c=min＞15,s=")
                Dim sResult As JssResult = CalcFormulaValue(sFormula, dataMap, zj, lb, CElem.Tqd, CElem.Kzdj, CElem.JTBFL)

                If sResult.Value > 0 Then
                    Dim sLen As Double = GetMaxEdgeWzLen(sResult.Value, zj)
                    offData.Add(sLen / CommonModule.M2MMConvert, wzVert)
                    ' The s term is put in front, so the expression reads s+depth and the name
                    ' reads s+AnchorName.
                    theExpress = sResult.Express & "+" & theExpress
                    theValueName = "s" & "+" & theValueName
                End If

        End Select

        ' Returns Nothing whenever BoolNothing reports offData as unset, including when the
        ' setting matched no case.
        If offData.BoolNothing Then Return Nothing

        Dim node As RvtNodeExpressClass = RvtNodeExpressClass.Create(offData, theExpress, theValueName)
        Return node
    End Function


#End Region

#Region "计算上侧筋上侧水平段水平端部节点"
    ''' <summary>
    ''' 计算上侧筋上侧水平段水平端部节点
    ''' </summary>
    ''' <param name="oXyz"></param>
    ''' <param name="wzVert">墙竖向方向</param>
    ''' <param name="isRever"></param>        
    Private Function CalcRFQHorizontalEndPartNode(oXyz As XYZ, reinInfo As ReinInfoAnalyClass, lineVert As XYZ,
                                                  wzVert As XYZ, HB As Double, hbBhc As Double, isRever As Boolean) As RvtNodeExpressClass
        ' Works like CalcRFQTopAnchorNode, but the first run goes along lineVert instead of
        ' BasisZ, it uses HB - hbBhc as the available length, and it adds a fourth option D.
        Dim zj As Double = reinInfo.zj
        Dim lb As String = reinInfo.lb
        Dim laResult As JssResult = reinInfo.LaResult
        Dim hbHeight As Double = HB - hbBhc
        Dim bhcStr As String = ";" & HB & "-" & hbBhc & ";"

        If hbHeight <= 0 Then Return Nothing

        Dim dataMap As New JssMapData("zj", zj, False)
        Dim offData As New RvtExOffsetData

        Dim theExpress As String = ""
        Dim theValueName As String = ""

        ' HB = Double.MaxValue means there is no limit, so the anchorage length is laid out in
        ' full along lineVert.
        If HB = Double.MaxValue Then
            '放到顶部
            If laResult.Value = 0 Then Return Nothing

            offData.Add(laResult.Value / CommonModule.M2MMConvert, lineVert)

            Dim maxNode As RvtNodeExpressClass = RvtNodeExpressClass.Create(offData, laResult.Express, AnchorName)

            Return maxNode
        End If

        ' Option A runs c along lineVert and turns any shortfall along wzVert. Option B runs la
        ' and bends the remainder, with a bend of at least c and at least 4×zj. Option C runs the
        ' full length and adds an s bend.
        Dim anchorType As String = CElem.GetNodeSetValueByName("上侧筋上侧水平段水平端部节点")
        Select Case anchorType
            Case SetValueA
                '按c锚入
                '先取C
                Dim cFormula As String =
                        CElem.GetNodeSetValueByName("上侧筋上侧水平段水平端部节点2")

                Dim c_Result As JssResult = CalcFormulaValue(cFormula, dataMap, zj, lb, CElem.Tqd, CElem.Kzdj, CElem.JTBFL)

                If c_Result.Value = 0 Then Return Nothing

                If hbHeight >= c_Result.Value Then
                    offData.Add(c_Result.Value / CommonModule.M2MMConvert, lineVert)
                    theExpress = c_Result.Express
                    theValueName = AnchorName
                Else
                    Dim dis As Double = c_Result.Value - hbHeight

                    dis = GetMaxEdgeWzLen(dis, zj)

                    offData.Add(hbHeight / CommonModule.M2MMConvert, lineVert)
                    offData.Add(dis / CommonModule.M2MMConvert, wzVert)
                    theExpress = c_Result.Express
                    theValueName = AnchorName
                End If
            Case SetValueB
                If laResult.Value = 0 Then Return Nothing
                If hbHeight >= laResult.Value Then
                    offData.Add(laResult.Value / CommonModule.M2MMConvert, lineVert)
                    theExpress = laResult.Express
                    theValueName = AnchorName
                Else
                    offData.Add(hbHeight / CommonModule.M2MMConvert, lineVert)

                    Dim cFormula As String =
                     CElem.GetNodeSetValueByName(
                            "上侧筋上侧水平段水平端部节点3")

                    ' As in the top node, this c value is evaluated with the data map only.
                    Dim c_Result As JssResult = CalcFormulaValue(cFormula, dataMap)

                    Dim overLen As Double = laResult.Value - hbHeight
                    Dim overExpress As String = "(" & laResult.Express & "-" & bhcStr & ")"
                    Dim value As Double = 0

                    If overLen >= c_Result.Value Then
                        value = overLen
                        theValueName = AnchorName
                        theExpress = laResult.Express
                    Else
                        value = c_Result.Value
                        Dim maxExpress As String = SetMaxExpress({overExpress, c_Result.Express}, "max")
                        theValueName = "（c）端部锚固"
                        ' Here the expression is the length followed by the max term, which is the
                        ' reverse of the order in the top-anchor version.
                        theExpress = bhcStr & "+" & maxExpress
                    End If

                    If value > 0 Then
                        value = Math.Max(value, 4 * zj)
                        offData.Add(value / CommonModule.M2MMConvert, wzVert)
                    End If
                End If

            Case SetValueC
                offData.Add(hbHeight / CommonModule.M2MMConvert, lineVert)
                theExpress = bhcStr
                theValueName = AnchorName

                Dim sFormula As String =
                      CElem.GetNodeSetValueByName(
                             "上侧筋上侧水平段水平端部节点4")

                Dim sResult As JssResult = CalcFormulaValue(sFormula, dataMap, zj, lb, CElem.Tqd, CElem.Kzdj, CElem.JTBFL)

                Dim sLen As Double
                If sResult.Value > 0 Then
                    sLen = GetMaxEdgeWzLen(sResult.Value, zj)
                    offData.Add(sLen / CommonModule.M2MMConvert, wzVert)
                    ' In option C the s term is appended after the length, giving length+s.
                    theExpress = theExpress & "+" & sResult.Express
                    theValueName = theValueName & "+" & "s"
                End If

            ' Option D: an optional straight run along lineVert, followed by an optional bend
            ' along wzVert that starts from the end of that run. Either part may be missing.
            Case SetValueD
                Dim ptList As New List(Of XYZ)
                Dim formula As String = CElem.GetNodeSetValueByName("上侧筋上侧水平段水平端部节点6")
                Dim r As JssResult = CalcFormulaValue(formula, dataMap, zj, lb, CElem.Tqd, CElem.Kzdj, CElem.JTBFL)
                ' fPt stays at oXyz when the first formula is zero or negative, so the bend then
                ' starts at the origin point.
                Dim fPt As XYZ = oXyz
                If r.Value > 0 Then
                    fPt = ThreeDCalcClass.GetExpendPt(oXyz, lineVert, r.Value / CommonModule.M2MMConvert)
                    offData.Add(r.Value / CommonModule.M2MMConvert, lineVert)
                    ptList.Add(fPt)
                    theValueName = AnchorName
                    theExpress = r.Express
                End If

                Dim formulaV As String = CElem.GetNodeSetValueByName("上侧筋上侧水平段水平端部节点7")
                Dim rFormulaV As JssResult = CalcFormulaValue(formulaV, dataMap)
                If rFormulaV.Value > 0 Then
                    Dim wzLen As Double = GetMaxEdgeWzLen(rFormulaV.Value, zj)
                    ' The bend point is measured from fPt, so it follows on from the first run
                    ' when that run exists.
                    Dim p As XYZ = ThreeDCalcClass.GetExpendPt(fPt, wzVert, wzLen / CommonModule.M2MMConvert)
                    offData.Add(wzLen / CommonModule.M2MMConvert, wzVert)
                    ptList.Add(p)
                    theValueName &= "+" & "s"
                    theExpress &= "+" & rFormulaV.Express
                End If

                ' If the first run was skipped, the text begins with '+', for example "+X".
                ' Trimming turns it into "X", and does the same for the name.
                theExpress = theExpress.TrimStart("+"c)
                theValueName = theValueName.TrimStart("+"c)
        End Select

        Dim Res As RvtNodeExpressClass
        If offData.BoolNothing Then Return Nothing

        Res = RvtNodeExpressClass.Create(offData, theExpress, theValueName)

        Return Res
    End Function

#End Region

#End Region

#End Region

#End Region

#Region "计算前准备"

#Region "获取梁信息"

#Region "锚固信息解析"

    ''' <summary>
    ''' Blank or whitespace bar text returns Nothing and is not cached.
    ''' </summary>
    Public Function GetNewPoleBaseInfo(gjxx As String, djTypeName As String) As ReinInfoAnalyClass
        If String.IsNullOrWhiteSpace(gjxx) Then Return Nothing

        ' The key combines the bar text with three CElem settings and the type name. A change in
        ' any of them forces a fresh parse.
        Dim key As String = gjxx & CElem.Kzdj & CElem.Tqd & CElem.JTBFL & djTypeName
        Dim pInfo As ReinInfoAnalyClass = Nothing

        If PoleInfoCol.Contains(key) Then
            pInfo = PoleInfoCol(key)
        Else
            ' The parse result is stored even when it is Nothing, so a failed parse for the same
            ' key is not tried again and returns Nothing from the cache.
            AnalyzePoleInfo(gjxx, djTypeName, pInfo)
            PoleInfoCol.Add(pInfo, key)
        End If

        Return pInfo
    End Function

    ''' <summary>
    ''' Sets reinInfo through ByRef and returns False, with reinInfo left as Nothing, when
    ''' AnalyBaseRebarInfo cannot parse the text.
    ''' </summary>
    Private Function AnalyzePoleInfo(gjxx As String, djTypeName As String, ByRef reinInfo As ReinInfoAnalyClass) As Boolean
        reinInfo = ReinInfoAnalyClass.AnalyBaseRebarInfo(gjxx)
        If reinInfo Is Nothing Then
            Return False
        End If

        ' SetOtherValue is called before SetDJAndMgResult, and the anchorage results are filled in
        ' using the CElem settings.
        reinInfo.SetOtherValue(Nothing, CElem, ParamMgr, djTypeName, "框梁钢筋")
        reinInfo.SetDJAndMgResult(CElem.Kzdj, CElem.Tqd, CElem.JTBFL, CElem.HYSZ, CElem.SGGC)

        Return True
    End Function
#End Region

#Region "解析所有钢筋截面信息"

    ''' <summary>
    ''' Returns {horizontal, vertical} bar strings. Text without '@', or without a '/' before the
    ''' '@', is used for both.
    ''' </summary>
    Private Function GetSplitRebarInfo(gjxx As String) As String()
        Dim rettArr() As String = Nothing
        ' Only the text before the first '@' is split on '/'. Only the text between the first and
        ' second '@' is kept as the shared suffix.
        If gjxx.Contains("@") Then
            Dim gjArr() As String = gjxx.Split(New Char() {"@"c})
            Dim rebarInfo As String = gjArr(1)
            Dim lineRein As String = ""
            Dim vertRein As String = ""
            Dim v1() As String = gjArr(0).Split(New Char() {"/"c})
            If v1.Length < 2 Then Return {gjxx, gjxx}
            ' If the part after '/' is numeric, the first character of the whole string is put in
            ' front of it. For example, "K10/12@200" gives {"K10@200", "K12@200"}, while "a/b@200"
            ' gives {"a@200", "b@200"}.
            If IsNumeric(v1(1)) Then
                Dim rebarCount As String = gjxx.Substring(0, 1)
                lineRein = v1(0) & "@" & rebarInfo
                vertRein = rebarCount & v1(1) & "@" & rebarInfo
            Else
                lineRein = v1(0) & "@" & rebarInfo
                vertRein = v1(1) & "@" & rebarInfo
            End If

            rettArr = {lineRein, vertRein}
        Else
            rettArr = {gjxx, gjxx}
        End If

        Return rettArr
    End Function
#End Region
#End Region

#Region "获取墙体上下左右的所有相交情况"

#Region "获取防汛墙与上下左右构件的相交情况 二期 NEW"

    ''' <summary>
    ''' 获取墙体上下左右的相交情况
    ''' </summary>
    ''' <returns></returns>
    Private Function GetCivilWallIntersectPara() As CivilWallRelation
        ' One dictionary is shared by every left/right lookup in the loop, so
        ' GetAllLinkInfoByHeight can fill and reuse it across all the parts.
        Dim mbIntersectDic As New Dictionary(Of String, BoundingBoxXYZ)

        Dim rett As New CivilWallRelation

        For Each pSolidClass In listSolidClass
            Dim keyName As String = pSolidClass.keyName
            ' Parts whose key is in sLeftRightKey get an upper cross and a lower cross. Every
            ' other part is treated as a top or bottom edge.
            If sLeftRightKey.Contains(keyName) Then
                Dim pinArr() As CrossInfoClass = Nothing

                Dim upCross As CrossInfoClass = GetTheIntersectionOfLeftAndRightPart(pSolidClass, True, mbIntersectDic)
                Dim downCross As CrossInfoClass = GetTheIntersectionOfLeftAndRightPart(pSolidClass, False, mbIntersectDic)

                ' A part whose key matches neither the left nor the right name is computed, but
                ' its result is discarded.
                If sLeftKeyName = keyName Then
                    rett.LeftConstruct_UpCross = upCross

                    rett.LeftConstruct_DownCross = downCross
                ElseIf sRightKeyName = keyName Then
                    rett.RightConstruct_UpCross = upCross

                    rett.RightConstruct_DownCross = downCross
                End If
            Else
                Dim upDownCross As CivilWallEdgeCrossClass = GetTheIntersectionOfUpAndDownPart(pSolidClass)

                If sTopKeyName = keyName Then
                    rett.TopEdgeCorss = upDownCross
                ElseIf sLowKeyName = keyName Then
                    rett.LowEdgeCorss = upDownCross
                End If
            End If

        Next

        ' This is called only after every part has been assigned, so GetRFQEdgeHSize sees the
        ' whole relation.
        Call GetRFQEdgeHSize(rett)

        Return rett
    End Function

    ''' <summary>
    ''' 获取墙左右部分相交的所有信息
    ''' </summary>
    ''' <returns></returns>
    Private Function GetTheIntersectionOfLeftAndRightPart(partSolid As CivilPartSolidClass, isTop As Boolean,
                                                          ByRef intersectDic As Dictionary(Of String,
                                                                                             BoundingBoxXYZ)) _
                                                                                             As CrossInfoClass
        ' The upper side searches for beam elements, and the lower side searches for wall and slab
        ' elements; the ';' separates the two type names.
        Dim elementType As String = ""
        If isTop Then
            elementType = "防洪墙梁"
        Else
            elementType = "防洪墙墙;防洪墙板"
        End If

        Dim eMaxXyz As XYZ = CivilElem.BoxMaxXyz
        Dim eMinXyz As XYZ = CivilElem.BoxMinXyz

        Dim box As BoundingBoxXYZ = partSolid.box
        Dim maxXyz As XYZ = box.Max
        Dim minXyz As XYZ = box.Min

        '选择在实体内的实体
        Dim exEleList As List(Of Element) = FilterElementClass.GetIntersectBox(m_doc, partSolid.exBox, elementType, 10)

        ' The part box's top and bottom Z are multiplied by M2MMConvert and rounded, so the
        ' filtering works on whole-number heights.
        Dim maxz As Double = Math.Round(maxXyz.Z * CommonModule.M2MMConvert)
        Dim minz As Double = Math.Round(minXyz.Z * CommonModule.M2MMConvert)

        Dim eleLinkInfoList As List(Of NewElementBaseInfo) = IntersectionFilteringClass.GetAllLinkInfoByHeight(
                exEleList, maxz, minz, intersectDic)

        ' The same linked list is read differently for each side: upper cross information for the
        ' top, lower cross information for the bottom.
        If isTop Then
            Return IntersectionFilteringClass.GetUpperCrossInformation(eleLinkInfoList, maxz, minz, ParamMgr)
        Else
            Return IntersectionFilteringClass.GetLowerCrossInformation(eleLinkInfoList, maxz, minz, ParamMgr)
        End If
    End Function

    ''' <summary>
    ''' 获取墙的上下部分相交的所有信息
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetTheIntersectionOfUpAndDownPart(partSolid As CivilPartSolidClass) As CivilWallEdgeCrossClass

        ' Parts with no top object have no edge crossings and return Nothing.
        Dim upObj As GraphicsBlock = partSolid.mTopObj

        If upObj Is Nothing Then
            Return Nothing
        End If

        Dim width As Double = 0
        Cx2DGeometry.GetStripWidth(upObj, width)
        ' Builds two probe strips across the wall, one at each end of its location line. Each
        ' strip is perpendicular to the line (angle + 90) and as wide as the top object's strip,
        ' centred on the end point.
        Dim cPt() As PointDouble = CivilElem.GetLocationPointDouble
        Dim angle As Double = ComponentMath.GetLineAngle(cPt(0), cPt(1))
        Dim sPt As PointDouble = ComponentMath.GetExtendPt(cPt(0), angle + 90, width / 2)
        Dim ePt As PointDouble = ComponentMath.GetExtendPt(cPt(0), angle + 90, -width / 2)
        Dim girderPts() As PointDouble = Nothing

        ' girderPts is reset to Nothing before the second call so that the end strip is built from
        ' fresh points.
        Func.GraphySizeClass.GetGirderPs(sPt, ePt, 5, Nothing, girderPts)
        Dim inStart As GraphicsBlock = LayerObjectClass.ConstructGraphy1(girderPts)
        sPt = ComponentMath.GetExtendPt(cPt(1), angle + 90, width / 2)
        ePt = ComponentMath.GetExtendPt(cPt(1), angle + 90, -width / 2)

        girderPts = Nothing
        Func.GraphySizeClass.GetGirderPs(sPt, ePt, 5, Nothing, girderPts)
        Dim inEnd As GraphicsBlock = LayerObjectClass.ConstructGraphy1(girderPts)

        '左右梁
        Dim exIntersectEleList As List(Of Element) = FilterElementClass.GetIntersectBox(m_doc, partSolid.exBox, "防洪墙梁", 10)
        '前后墙
        Dim mbIntersectEleList As List(Of Element) = FilterElementClass.GetIntersectBox(m_doc, partSolid.exBox, "防洪墙墙", 10)

        Dim eleLinkLeftInfoList As New List(Of NewElementBaseInfo)
        Dim eleLinkRightInfoList As New List(Of NewElementBaseInfo)

        '获取该图中的所有连接信息
        GetAllLinkInfo(exIntersectEleList, inStart, inEnd, eleLinkLeftInfoList, eleLinkRightInfoList)

        Dim eleMbLeftInfoList As New List(Of NewElementBaseInfo)
        Dim eleMbRightInfoList As New List(Of NewElementBaseInfo)

        '判断是否相交，只要水平方向相交，都要打断上下筋
        GetAllLinkInfo(mbIntersectEleList, inStart, inEnd, eleMbLeftInfoList, eleMbRightInfoList)

        ' The wall lists are filtered with ExcludeParaWall against the wall's own location curve
        ' before they are returned.
        eleMbLeftInfoList = ExcludeParaWall(eleMbLeftInfoList, CivilElem.mLocationCurve)
        eleMbRightInfoList = ExcludeParaWall(eleMbRightInfoList, CivilElem.mLocationCurve)

        '输出结果
        Dim rett As New CivilWallEdgeCrossClass(eleLinkLeftInfoList, eleLinkRightInfoList, eleMbLeftInfoList, eleMbRightInfoList)

        Return rett

    End Function

    Private Sub GetAllLinkInfo(listEle As List(Of Element), sInsectObj As GraphicsBlock, eInsectObj As GraphicsBlock,
                               ByRef leftList As List(Of NewElementBaseInfo),
                               ByRef rightList As List(Of NewElementBaseInfo))

        ' Both lists are replaced with new empty lists first, so callers get empty lists, not
        ' Nothing, even when listEle is Nothing.
        leftList = New List(Of NewElementBaseInfo)
        rightList = New List(Of NewElementBaseInfo)
        If listEle Is Nothing Then Exit Sub

        For Each intersectElem As Element In listEle
            ' Skips the wall's own host element.
            If intersectElem.Id.ToString = CivilElem.HostID Then
                Continue For
            End If
            Dim upFace As PlanarFace = GeometryGraphy.GetFloorTopPlanarFace(m_doc.Application, intersectElem)
            If upFace Is Nothing Then Continue For
            ' Only elements whose top face points straight up, with a normal Z within 0.001 of 1,
            ' are considered.
            If Not (Math.Abs(upFace.FaceNormal.Z - 1) < 0.001) Then Continue For

            Dim intersectGeo As GraphicsBlock = GraphicOperation.GetSolidUnionTopObj(m_doc, intersectElem)

            Dim flag1 As Boolean = OverlayClass.IsOverGraphy1(sInsectObj, intersectGeo)
            Dim flag2 As Boolean = OverlayClass.IsOverGraphy1(eInsectObj, intersectGeo)

            '取消紧靠
            If flag1 AndAlso flag2 Then Continue For

            Dim eleLinkInfo As New NewElementBaseInfo(intersectElem, intersectGeo, Nothing)

            ' An element touching only the start probe goes to the left list, and one touching
            ' only the end probe goes to the right list. Elements touching neither are dropped.
            If flag1 Then
                leftList.Add(eleLinkInfo)
            ElseIf flag2 Then
                rightList.Add(eleLinkInfo)
            End If

        Next
    End Sub

#End Region

#End Region

#End Region
#End Region
#End Region


End Class
