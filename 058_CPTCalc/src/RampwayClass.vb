' Computes quantity results for one ramp element (a Revit ramp or a floor used as a ramp) for each
' count item configured for the current component type. Calc empties the shared intersect buckets,
' refills them from the elements returned by the intersection search, and then runs CalcRamp, so
' the buckets must be filled before any area routine reads them. CalcRamp derives the plan
' outline, length, width, slope and thickness once. For each item it then builds a formula string
' and a numeric result in square or cubic metres from millimetre inputs, as two parallel results
' sent out as ZDYDE and ZDYQD. For sloped side areas SubPoleArea runs first and records column
' outlines, which SubWallArea then subtracts from wall segments.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports ElevationLib

Public Class RampwayClass
    Inherits BaseGraphy

    Public Shared MFno As Integer = 880
    ''' <summary>
    ''' Buckets filled by GetAllRampwayInterElems and recreated by InitIntersectComponent. colPole
    ''' gathers every column-type hit (柱, 构造柱, 门洞 and 门垛). colKPole, colGPole and colQPole hold only
    ''' 柱, 构造柱 and 门洞 respectively, and these are the buckets that the rule codes KL, GL and QL
    ''' pick.
    ''' </summary>
    Private colPole As Collection = Nothing
    Private colKPole As Collection = Nothing
    Private colGPole As Collection = Nothing
    Private colQPole As Collection = Nothing
    '相交的墙
    Private colWall As Collection = Nothing
    ''' <summary>
    ''' colTwall holds 截面形状墙 and 墙 hits and is chosen by rule code Twall. colQwall holds 圈梁 and 梁
    ''' hits and is chosen by Qwall. colWall above receives all of these plus 边坡墙.
    ''' </summary>
    Private colTwall As Collection = Nothing
    Private colQwall As Collection = Nothing
    ''' <summary>
    ''' The same nine class names that GetAllRampwayInterElems sorts into the buckets; shared and
    ''' public, so they can be read without an instance.
    ''' </summary>
    Public Shared NeedSubClassNames As String() = {"截面形状墙", "墙", "边坡墙", "圈梁", "梁", "柱", "构造柱", "门洞", "门垛"}

    '计算与柱相交部分的面积
    Private Sub CalcRampWayProjectionArea(maxGraphy As GraphicsBlock, len As Double, width As Double, area As Double, isRect As Boolean, arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, countItem As String)
        '第一步，清点出所有的相交板，梁和柱
        Dim colTPole As Collection = Nothing
        ' The rule list decides which buckets feed the deduction: KL picks colKPole, QL picks
        ' colQPole and GL picks colGPole, and unselected ones stay Nothing. This local colPole
        ' hides the field of the same name inside this method.
        Dim colPole As Collection = Nothing
        Dim coQlTPole As Collection = Nothing
        Dim colGPole As Collection = Nothing
        Dim colQTPole As Collection = Nothing
        Dim colDedect As Collection = New Collection()
        ' With a Nothing or empty rule list nothing is selected, colQTPole stays Nothing and
        ' SubPoleArea returns 0, so the result is the full gross area.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("KL") Then colTPole = Me.colKPole
            If arrRule.Contains("QL") Then colPole = Me.colQPole
            If arrRule.Contains("GL") Then colGPole = Me.colGPole
            ' Two chained AddTwoCollection calls fold the three selections into colQTPole: KL with
            ' QL into coQlTPole first, then that with GL.
            AddTwoCollection(colTPole, colPole, coQlTPole)
            AddTwoCollection(coQlTPole, colGPole, colQTPole)
        End If
        '第三步，计算与板梁柱相交部分的面积
        Dim colPoleProjectionArea As Double = SubPoleArea(maxGraphy, curEle, colQTPole, colDedect)
        ' Rectangle case: gross area len x width in square metres minus the overlap. For example,
        ' 6000 by 3000 mm with one 500 by 500 mm column inside gives 6 x 3 - 0.25 = 17.75.
        If isRect Then
            calcResult.formula = "(" & CTDbl(len / 1000) & "x" & CTDbl(width / 1000) & "-" & CTDbl(colPoleProjectionArea / 1000 / 1000)
            calcResult.result = len * width / 1000 / 1000 - (colPoleProjectionArea / 1000 / 1000)
        Else
            ' Non-rectangular case takes the gross area the caller supplies (area or xyArea from
            ' CalcRamp) instead of len x width.
            calcResult.formula = "(" & CTDbl(area / 1000 / 1000) & "-" & CTDbl(colPoleProjectionArea / 1000 / 1000)
            calcResult.result = area / 1000 / 1000 - (colPoleProjectionArea / 1000 / 1000)
        End If
        ' Attaches the collected deduction ids to calcResult under the current count item.
        GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    '计算坡道侧面扣除墙柱后的面积
    Private Sub CalcRampWaySideArea(maxGraphy As GraphicsBlock, len As Double, slope As Double, rampPly As Double, arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, countItem As String)
        '第一步，清点出所有的相交板，梁和柱
        Dim colTPole As Collection = Nothing
        ' Same rule codes as the projection case for columns, plus Twall and Qwall, which choose
        ' colTwall and colQwall and are folded into colQLTWall for SubWallArea.
        Dim colPole As Collection = Nothing
        Dim coQlTPole As Collection = Nothing
        Dim colGPole As Collection = Nothing
        Dim colQTPole As Collection = Nothing
        Dim colTWallSel As Collection = Nothing
        Dim colQWallSel As Collection = Nothing
        Dim colQLTWall As Collection = Nothing
        Dim colDedect As Collection = New Collection()
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("KL") Then colTPole = Me.colKPole
            If arrRule.Contains("QL") Then colPole = Me.colQPole
            If arrRule.Contains("GL") Then colGPole = Me.colGPole
            AddTwoCollection(colTPole, colPole, coQlTPole)
            AddTwoCollection(coQlTPole, colGPole, colQTPole)
            If arrRule.Contains("Twall") Then
                colTWallSel = Me.colTwall
            End If
            If arrRule.Contains("Qwall") Then colQWallSel = Me.colQwall
            AddTwoCollection(colTWallSel, colQWallSel, colQLTWall)
        End If
        ' ply, read from curEle, gates the calculation and sets the height of each deduction
        ' strip, while rampPly from the caller scales the gross side area.
        Dim ply As Double = GetThickness(curEle)
        Dim colPoleObjs As Collection = New Collection()
        ' SubPoleArea must run before SubWallArea. It fills colPoleObjs with the outlines of
        ' columns on the long edges, and SubWallArea subtracts where those outlines cut each wall
        ' segment, so that stretch is not deducted a second time.
        Dim colPoleProjectionArea As Double = SubPoleArea(curEle, maxGraphy, slope, ply, colQTPole, len, colPoleObjs, colDedect)
        Dim colWallArea As Double = SubWallArea(curEle, maxGraphy, slope, ply, colQLTWall, colPoleObjs, colDedect)
        If ply > 0 Then
            calcResult.formula = "(" & CTDbl(len / 1000) & "x" & CTDbl(len / 1000) & "+" & CTDbl(len / 1000) & "/" & slope & "x" & CTDbl(len / 1000) & "/" & slope & ")x" & CTDbl(rampPly / 1000) & "x2-(" & CTDbl(colPoleProjectionArea / 1000 / 1000) & "+" & CTDbl(colWallArea / 1000 / 1000)
            ' Sloped length is the hypotenuse of run len and rise len/slope, in metres, taken for
            ' two sides of height rampPly, minus the wall and column strips. Example: len 6000,
            ' slope 8 and rampPly 200 give sqrt(36 + 0.5625) = 6.0467 m, then x 0.2 x 2 = 2.4187
            ' m² before deductions.
            calcResult.result = Math.Sqrt(len / 1000 * len / 1000 + len / 1000 / slope * (len / 1000 / slope)) * rampPly / 1000 * 2 - colWallArea / 1000 / 1000 - colPoleProjectionArea / 1000 / 1000
        Else
            ' With no thickness there is no side face, so the item gets an empty formula and zero.
            calcResult.formula = ""
            calcResult.result = 0
        End If
        GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    Public Overrides Sub Calc()
        SetPosValue(True)
        ' Order matters: InitIntersectComponent creates the buckets before GetAllRampwayInterElems
        ' adds to them, and CalcRamp reads them afterwards. Each call to Calc therefore starts
        ' from empty buckets.
        InitIntersectComponent()
        GetAllRampwayInterElems(curEle.Document, curEle)
        CalcRamp()
    End Sub

    Public Overrides Sub InitIntersectComponent()
        ' New collections on every run, so elements gathered for a previously calculated ramp do
        ' not carry over.
        colPole = New Collection()
        colKPole = New Collection()
        colGPole = New Collection()
        colQPole = New Collection()
        colWall = New Collection()
        colTwall = New Collection()
        colQwall = New Collection()
    End Sub
    '4计算放坡
    Private Sub CalcRamp()
        Dim areaGraphy As GraphicsBlock = Nothing
        ' Floors used as ramps skip the sketch route and use the current outline. For ramps,
        ' GetRampsParam rebuilds the plan outline from the ramp's sketch, and the current outline
        ' is the fallback when that yields Nothing.
        If Not TypeOf curEle Is Floor Then
            areaGraphy = GetRampsParam(curEle)
        End If
        If areaGraphy Is Nothing Then areaGraphy = Me.CurGraphy
        ' Slope acts as run per unit rise, because len/slope is the rise in every sloped formula.
        ' GetSlope falls back to 1 when the ramp type parameter can't be read.
        Dim slope As Double = GetSlope(curEle)
        Dim len As Double = 0
        Dim width As Double = 0
        Dim area As Double = 0
        Dim isRect As Boolean = False
        Dim intLen As Integer = 0
        Dim intWid As Integer = 0
        ' len and width are set only when CalcArea returns True and the outline is treated as a
        ' rectangle. Otherwise they stay 0, and every formula below built from len comes out zero.
        If BaseGraphy.CalcArea(areaGraphy, intLen, intWid, area) Then
            isRect = True
            ' Orients the rectangle so that width matches the ramp's own width. For example, if
            ' CalcArea gives intLen 3000 and intWid 6000 for a ramp 3000 wide, the values are
            ' swapped to len 6000 and width 3000.
            If Math.Abs(GetWidth(curEle) - intWid) < BaseGraphy.PRECISION Then
                len = intLen
                width = intWid
            Else
                len = intWid
                width = intLen
            End If
        End If
        ' Plan area of the bottom face, used as the gross area for 上表面面积和计算简图 in place of area.
        Dim xyArea As Double = SSClass.CalcPolygonSSBottomArea(OtherBase.GetBottomFace(curEle))
        Dim ply As Double = GetThickness(curEle)
        Dim colPoleProjectionArea As Double = 0
        ' GetTQD replaces these -1 and empty defaults. The values are only passed on into
        ' characteristics and remarks, and IsMs turns YDStr into a flag for the same use.
        Dim ydWidth As Integer = -1
        Dim ydLen As Integer = -1
        Dim YDStr As String = String.Empty
        Dim theCharName As String = ""
        GetTQD(curEle, "", ydWidth, ydLen, YDStr, theCharName)
        Dim bIsMS As Boolean = IsMs(YDStr)
        ' One pass per count item configured for the current component type. The id string selects
        ' the branch below and is also the key under which results are stored.
        Dim colCont As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim colResult As New Collection()
        Dim colItemResult As New Collection()
        Dim classType As String = MemoryProperDataClass.CurType
        Dim calcCharacteristic As String = ""
        ' The characteristic text is built once, from element characteristics, TQD values, the
        ' type's 族与类型 value and annotations, and is shared by every result created in the loop.
        AddCharacteristic(curEle, calcCharacteristic)
        AddTQDCharacteristic(ydWidth, ydLen, bIsMS, theCharName, calcCharacteristic)
        Dim strTypeName As String = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId()), "族与类型", PubModule.m_doc)
        AddCharacteristic("族与类型", strTypeName, calcCharacteristic)
        AddAnnotation(curEle, calcCharacteristic)
        For Each id As String In colCont
            ' Each item has two parallel results: calcResult ends in colResult and calcItemResult
            ' in colItemResult. Both start with the same characteristic and remark.
            Dim calcResult As New CptLib.CalcResult() With {.characteristic = calcCharacteristic, .remark = GetRemark(curEle, Me.curValue.cptClass, id)}    '分析所需数据
            Dim calcItemResult As New CptLib.CalcResult() With {.characteristic = calcCharacteristic, .remark = GetRemark(curEle, Me.curValue.cptClass, id)}    '分析所需数据
            ' colDedect is new for each item, so ids gathered for one item's deductions don't
            ' appear in another item's check content.
            Dim colDedect As New Collection()
            Select Case id
                Case "上表面面积"
                    ' If the type parameter 不计算在混凝土量 reads 不计算, the solid-volume route is used.
                    ' isRect is declared outside the loop, so this reset also holds for items
                    ' handled after this one.
                    Dim strOverHead As String = ""
                    Dim paramOver As Parameter = RevitLib.RevitVersionClass.GetElemParameter(PubModule.m_doc.GetElement(curEle.GetTypeId()), "不计算在混凝土量")
                    If Not paramOver Is Nothing Then
                        strOverHead = paramOver.AsValueString()
                    End If
                    If strOverHead = "不计算" Then
                        isRect = False
                    End If
                    If isRect Then
                        ' Rectangular volume in cubic metres from millimetre inputs: 6000 x 3000 x
                        ' 200 gives 3.6.
                        calcResult.formula = "(" & CTDbl(len / 1000) & "x" & CTDbl(width / 1000) & "x" & CTDbl(ply / 1000)
                        calcResult.result = len * width * ply / 1000 / 1000 / 1000
                        GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, id, calcResult)
                    Else
                        ' Otherwise sums the element's solids at fine detail. Revit volumes are in
                        ' cubic feet, so each is scaled by 304.8³ to cubic millimetres and then
                        ' divided by 10⁹ to give cubic metres.
                        Dim solids() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
                        Dim totalVolume As Double = 0
                        For Each itemSolid As Solid In solids
                            totalVolume += itemSolid.Volume * 304.8 * 304.8 * 304.8
                        Next
                        calcResult.formula = "(体积:" & CTDbl(totalVolume / 1000 / 1000 / 1000)
                        calcResult.result = totalVolume / 1000 / 1000 / 1000
                        GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, id, calcResult)
                    End If
                    ' The same object goes into both collections, so both share one result for
                    ' this item.
                    colResult.Add(calcResult, id)
                    colItemResult.Add(calcResult, id)
                Case "投影面积和计算简图"
                    AddTQDRemark(ydWidth, ydLen, bIsMS, theCharName, calcResult, calcItemResult)
                    ' With isQDDERule set, a True from GetUserDefineRule means one rule list
                    ' applies to both results, so one calculation is stored twice. False means
                    ' arrRuleTQD drives calcResult and arrRuleQD drives calcItemResult.
                    If PubModule.isQDDERule Then
                        Dim arrRuleTQD As ArrayList = Nothing
                        Dim arrRuleQD As ArrayList = Nothing
                        '获取用户定义的规则
                        If GetUserDefineRule(classType, id, arrRuleTQD, arrRuleQD) Then
                            CalcRampWayProjectionArea(areaGraphy, len, width, area, isRect, arrRuleTQD, calcResult, id)
                            colResult.Add(calcResult, id)
                            colItemResult.Add(calcResult, id)
                        Else
                            CalcRampWayProjectionArea(areaGraphy, len, width, area, isRect, arrRuleTQD, calcResult, id)
                            CalcRampWayProjectionArea(areaGraphy, len, width, area, isRect, arrRuleQD, calcItemResult, id)
                            colResult.Add(calcResult, id)
                            colItemResult.Add(calcItemResult, id)
                        End If
                    Else
                        ' Without isQDDERule this item gets no area calculation; only the
                        ' deduction check content is attached to the default result.
                        GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, id, calcResult)
                        colResult.Add(calcResult, id)
                        colItemResult.Add(calcResult, id)
                    End If
                Case "上表面面积和计算简图"
                    Dim colQDValue As New Collection()
                    Dim colItemValue As New Collection()
                    AddTQDRemark(ydWidth, ydLen, bIsMS, theCharName, calcResult, calcItemResult)
                    If PubModule.isQDDERule Then
                        Dim arrRuleTQD As ArrayList = Nothing
                        Dim arrRuleQD As ArrayList = Nothing
                        If GetUserDefineRule(classType, id, arrRuleTQD, arrRuleQD) Then
                            CalcRampWayProjectionArea(areaGraphy, len, width, xyArea, isRect, arrRuleTQD, calcResult, id)
                            ' Copy keeps the two results independent, because GetXsPly later
                            ' writes different remarks and characteristics into each.
                            calcItemResult = calcResult.Copy()
                        Else
                            CalcRampWayProjectionArea(areaGraphy, len, width, xyArea, isRect, arrRuleTQD, calcResult, id)
                            CalcRampWayProjectionArea(areaGraphy, len, width, xyArea, isRect, arrRuleQD, calcItemResult, id)
                        End If
                    End If
                    ' GetXsPly turns the two results into per-key entries. colResult receives
                    ' colItemValue, built from calcResult, and colItemResult receives colQDValue,
                    ' built from calcItemResult; both stay empty when the element has no 属性代号
                    ' parameter.
                    GetXsPly(id, calcResult, calcItemResult, colQDValue, colItemValue, calcCharacteristic)
                    colResult.Add(colItemValue, id)
                    colItemResult.Add(colQDValue, id)
                Case "投影面积"
                    ' Only under IsUserDefineRule is the sloped area computed, as sloped length
                    ' times width. For example, len 6000, slope 8 and width 3000 give 6.0467 x 3 =
                    ' 18.14 m²; otherwise the default result is stored.
                    If PubModule.IsUserDefineRule Then
                        calcResult.formula = "(" & CTDbl(len / 1000) & "x" & CTDbl(len / 1000) & "+" & CTDbl(len / 1000) & "/" & slope & "x" & CTDbl(len / 1000) & "/" & slope & ")x" & CTDbl(width / 1000)
                        calcResult.result = Math.Sqrt(len / 1000 * len / 1000 + len / 1000 / slope * (len / 1000 / slope)) * width / 1000
                    End If
                    GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, id, calcResult)
                    colResult.Add(calcResult, id)
                    colItemResult.Add(calcResult, id)
                Case "属性代号"
                    Dim colQDValue As New Collection()
                    Dim colDEValue As New Collection()
                    If PubModule.isQDDERule Then
                        Dim colDEKey As Collection = Nothing
                        Dim colQDKey As Collection = Nothing
                        ' GetItemAddValue fills colDEKey and colQDKey as flat pairs, hence Step 2.
                        ' Item i is the additional value in millimetres, read with CDbl, and item
                        ' i+1 is the key the result is stored under.
                        GetItemAddValue(MemoryProperDataClass.CurType, id, "附加项一", colDEKey, colQDKey)
                        ' colCalced caches each finished result by its additional value and is
                        ' shared by the DE and QD loops. An equal value in the QD list therefore
                        ' reuses the DE result instead of recomputing it.
                        Dim colCalced As New Collection()
                        If colDEKey.Count > 0 Then
                            For i As Integer = 1 To colDEKey.Count Step 2
                                If colCalced.Contains(CStr(colDEKey.Item(i))) Then
                                    calcItemResult = CType(colCalced.Item(colDEKey.Item(i)), CptLib.CalcResult).Copy()
                                    colDEValue.Add(calcItemResult.Copy(), CStr(colDEKey.Item(i + 1)))
                                Else
                                    Dim addValue As Double = CDbl(colDEKey.Item(i))
                                    ' Sloped area times the additional value. Example: a sloped
                                    ' length of 6.0467 m x width 3 m x 150 mm gives 2.721; results
                                    ' of zero or below are blanked.
                                    calcItemResult.formula = "(" & CTDbl(len / 1000) & "x" & CTDbl(len / 1000) & "+" & CTDbl(len / 1000) & "/" & slope & "x" & CTDbl(len / 1000) & "/" & slope & ")x" & CTDbl(width / 1000) & "x" & CTDbl(addValue / 1000)
                                    calcItemResult.result = Math.Sqrt(len / 1000 * len / 1000 + len / 1000 / slope * (len / 1000 / slope)) * width / 1000 * addValue / 1000
                                    If calcItemResult.result <= 0 Then
                                        calcItemResult.formula = ""
                                        calcItemResult.result = 0
                                    End If
                                    colDEValue.Add(calcItemResult.Copy(), CStr(colDEKey.Item(i + 1)))
                                    colCalced.Add(calcItemResult.Copy(), CStr(colDEKey.Item(i)))
                                End If
                            Next
                        End If
                        ' Same as the DE loop but writing calcResult; a value already in colCalced
                        ' is copied from the cache.
                        If colQDKey.Count > 0 Then
                            For i As Integer = 1 To colQDKey.Count Step 2
                                If colCalced.Contains(CStr(colQDKey.Item(i))) Then
                                    calcResult = CType(colCalced.Item(colQDKey.Item(i)), CptLib.CalcResult).Copy()
                                    colQDValue.Add(calcResult.Copy(), CStr(colQDKey.Item(i + 1)))
                                Else
                                    Dim addValue As Double = CDbl(colQDKey.Item(i))
                                    calcResult.formula = "(" & CTDbl(len / 1000) & "x" & CTDbl(len / 1000) & "+" & CTDbl(len / 1000) & "/" & slope & "x" & CTDbl(len / 1000) & "/" & slope & ")x" & CTDbl(width / 1000) & "x" & CTDbl(addValue / 1000)
                                    calcResult.result = Math.Sqrt(len / 1000 * len / 1000 + len / 1000 / slope * (len / 1000 / slope)) * width / 1000 * addValue / 1000
                                    If calcResult.result <= 0 Then
                                        calcResult.formula = ""
                                        calcResult.result = 0
                                    End If
                                    colQDValue.Add(calcResult.Copy(), CStr(colQDKey.Item(i + 1)))
                                    colCalced.Add(calcResult.Copy(), CStr(colQDKey.Item(i)))
                                End If
                            Next
                        End If
                        ' Per-key collections are stored instead of single results: DE entries
                        ' under colResult and QD entries under colItemResult.
                        colResult.Add(colDEValue, id)
                        colItemResult.Add(colQDValue, id)
                    Else
                        ' Without isQDDERule the QD and DE lists come from separate calls with no
                        ' shared cache. Each entry gets its own deduction check content before
                        ' being copied into its collection.
                        Dim qdAddValue As Double = 0
                        Dim colQDAdd As Collection = GetQDAddValue(MemoryProperDataClass.CurType, id, "附加项一")
                        Dim deAddValue As Double = 0
                        Dim colDEAdd As Collection = GetItemAddValue(MemoryProperDataClass.CurType, id, "附加项一")
                        If colQDAdd.Count > 0 Then
                            For i As Integer = 1 To colQDAdd.Count Step 2
                                qdAddValue = CDbl(colQDAdd.Item(i))
                                ' The formula and result are cleared and then rebuilt. The Copy on
                                ' each Add keeps the stored entry unaffected by the next
                                ' iteration's changes to calcResult.
                                calcResult.formula = ""
                                calcResult.result = 0
                                calcResult.formula = "(" & CTDbl(len / 1000) & "x" & CTDbl(len / 1000) & "+" & CTDbl(len / 1000) & "/" & slope & "x" & CTDbl(len / 1000) & "/" & slope & ")x" & CTDbl(width / 1000) & "x" & CTDbl(qdAddValue / 1000)
                                calcResult.result = Math.Sqrt(len / 1000 * len / 1000 + len / 1000 / slope * (len / 1000 / slope)) * width / 1000 * qdAddValue / 1000
                                If calcResult.result <= 0 Then
                                    calcResult.formula = ""
                                    calcResult.result = 0
                                End If
                                GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, id, calcResult)
                                colQDValue.Add(calcResult.Copy(), CStr(colQDAdd.Item(i + 1)))
                            Next
                        End If
                        If colDEAdd.Count > 0 Then
                            For i As Integer = 1 To colDEAdd.Count Step 2
                                deAddValue = CDbl(colDEAdd.Item(i))
                                calcItemResult.formula = ""
                                calcItemResult.result = 0
                                calcItemResult.formula = "(" & CTDbl(len / 1000) & "x" & CTDbl(len / 1000) & "+" & CTDbl(len / 1000) & "/" & slope & "x" & CTDbl(len / 1000) & "/" & slope & ")x" & CTDbl(width / 1000) & "x" & CTDbl(deAddValue / 1000)
                                calcItemResult.result = Math.Sqrt(len / 1000 * len / 1000 + len / 1000 / slope * (len / 1000 / slope)) * width / 1000 * deAddValue / 1000
                                If calcItemResult.result <= 0 Then
                                    calcItemResult.formula = ""
                                    calcItemResult.result = 0
                                End If
                                GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, id, calcItemResult)
                                colDEValue.Add(calcItemResult.Copy(), CStr(colDEAdd.Item(i + 1)))
                            Next
                        End If
                        colResult.Add(colDEValue, id)
                        colItemResult.Add(colQDValue, id)
                    End If
                Case "项目名称"
                    Dim colQDValue As New Collection()
                    Dim colDEValue As New Collection()
                    If PubModule.isQDDERule Then
                        Dim colDEKey As Collection = Nothing
                        Dim colQDKey As Collection = Nothing
                        ' Mirrors the 属性代号 branch step for step, but reads the additional values
                        ' from 附加项二 instead of 附加项一.
                        GetItemAddValue(MemoryProperDataClass.CurType, id, "附加项二", colDEKey, colQDKey)
                        Dim colCalced As New Collection()
                        If colDEKey.Count > 0 Then
                            For i As Integer = 1 To colDEKey.Count Step 2
                                If colCalced.Contains(CStr(colDEKey.Item(i))) Then
                                    calcItemResult = CType(colCalced.Item(colDEKey.Item(i)), CptLib.CalcResult).Copy()
                                    colDEValue.Add(calcItemResult.Copy(), CStr(colDEKey.Item(i + 1)))
                                Else
                                    Dim addValue As Double = CDbl(colDEKey.Item(i))
                                    calcItemResult.formula = "(" & CTDbl(len / 1000) & "x" & CTDbl(len / 1000) & "+" & CTDbl(len / 1000) & "/" & slope & "x" & CTDbl(len / 1000) & "/" & slope & ")x" & CTDbl(width / 1000) & "x" & CTDbl(addValue / 1000)
                                    calcItemResult.result = Math.Sqrt(len / 1000 * len / 1000 + len / 1000 / slope * (len / 1000 / slope)) * width / 1000 * addValue / 1000
                                    If calcItemResult.result <= 0 Then
                                        calcItemResult.formula = ""
                                        calcItemResult.result = 0
                                    End If
                                    colDEValue.Add(calcItemResult.Copy(), CStr(colDEKey.Item(i + 1)))
                                    colCalced.Add(calcItemResult.Copy(), CStr(colDEKey.Item(i)))
                                End If
                            Next
                        End If
                        If colQDKey.Count > 0 Then
                            For i As Integer = 1 To colQDKey.Count Step 2
                                If colCalced.Contains(CStr(colQDKey.Item(i))) Then
                                    calcResult = CType(colCalced.Item(colQDKey.Item(i)), CptLib.CalcResult).Copy()
                                    colQDValue.Add(calcResult.Copy(), CStr(colQDKey.Item(i + 1)))
                                Else
                                    Dim addValue As Double = CDbl(colQDKey.Item(i))
                                    calcResult.formula = "(" & CTDbl(len / 1000) & "x" & CTDbl(len / 1000) & "+" & CTDbl(len / 1000) & "/" & slope & "x" & CTDbl(len / 1000) & "/" & slope & ")x" & CTDbl(width / 1000) & "x" & CTDbl(addValue / 1000)
                                    calcResult.result = Math.Sqrt(len / 1000 * len / 1000 + len / 1000 / slope * (len / 1000 / slope)) * width / 1000 * addValue / 1000
                                    If calcResult.result <= 0 Then
                                        calcResult.formula = ""
                                        calcResult.result = 0
                                    End If
                                    colQDValue.Add(calcResult.Copy(), CStr(colQDKey.Item(i + 1)))
                                    colCalced.Add(calcResult.Copy(), CStr(colQDKey.Item(i)))
                                End If
                            Next
                        End If
                        colResult.Add(colDEValue, id)
                        colItemResult.Add(colQDValue, id)
                    Else
                        Dim qdAddValue As Double = 0
                        ' Same non-rule route as the 属性代号 branch, using 附加项二.
                        Dim colQDAdd As Collection = GetQDAddValue(MemoryProperDataClass.CurType, id, "附加项二")
                        Dim deAddValue As Double = 0
                        Dim colDEAdd As Collection = GetItemAddValue(MemoryProperDataClass.CurType, id, "附加项二")
                        If colQDAdd.Count > 0 Then
                            For i As Integer = 1 To colQDAdd.Count Step 2
                                qdAddValue = CDbl(colQDAdd.Item(i))
                                calcResult.formula = ""
                                calcResult.result = 0
                                calcResult.formula = "(" & CTDbl(len / 1000) & "x" & CTDbl(len / 1000) & "+" & CTDbl(len / 1000) & "/" & slope & "x" & CTDbl(len / 1000) & "/" & slope & ")x" & CTDbl(width / 1000) & "x" & CTDbl(qdAddValue / 1000)
                                calcResult.result = Math.Sqrt(len / 1000 * len / 1000 + len / 1000 / slope * (len / 1000 / slope)) * width / 1000 * qdAddValue / 1000
                                If calcResult.result <= 0 Then
                                    calcResult.formula = ""
                                    calcResult.result = 0
                                End If
                                GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, id, calcResult)
                                colQDValue.Add(calcResult.Copy(), CStr(colQDAdd.Item(i + 1)))
                            Next
                        End If
                        If colDEAdd.Count > 0 Then
                            For i As Integer = 1 To colDEAdd.Count Step 2
                                deAddValue = CDbl(colDEAdd.Item(i))
                                calcItemResult.formula = ""
                                calcItemResult.result = 0
                                calcItemResult.formula = "(" & CTDbl(len / 1000) & "x" & CTDbl(len / 1000) & "+" & CTDbl(len / 1000) & "/" & slope & "x" & CTDbl(len / 1000) & "/" & slope & ")x" & CTDbl(width / 1000) & "x" & CTDbl(deAddValue / 1000)
                                calcItemResult.result = Math.Sqrt(len / 1000 * len / 1000 + len / 1000 / slope * (len / 1000 / slope)) * width / 1000 * deAddValue / 1000
                                If calcItemResult.result <= 0 Then
                                    calcItemResult.formula = ""
                                    calcItemResult.result = 0
                                End If
                                GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, id, calcItemResult)
                                colDEValue.Add(calcItemResult.Copy(), CStr(colDEAdd.Item(i + 1)))
                            Next
                        End If
                        colResult.Add(colDEValue, id)
                        colItemResult.Add(colQDValue, id)
                    End If
                Case "边坡简图（不含梁柱墙）"
                    ' With isQDDERule the side area goes through CalcRampWaySideArea, with the
                    ' same one-rule-or-two split as the projection item and ply as the face
                    ' height.
                    If PubModule.isQDDERule Then
                        Dim arrRuleTQD As ArrayList = Nothing
                        Dim arrRuleQD As ArrayList = Nothing
                        '获取用户定义的规则
                        If GetUserDefineRule(classType, id, arrRuleTQD, arrRuleQD) Then
                            CalcRampWaySideArea(areaGraphy, len, slope, ply, arrRuleTQD, calcResult, id)
                            colResult.Add(calcResult, id)
                            colItemResult.Add(calcResult, id)
                        Else
                            CalcRampWaySideArea(areaGraphy, len, slope, ply, arrRuleTQD, calcResult, id)
                            CalcRampWaySideArea(areaGraphy, len, slope, ply, arrRuleQD, calcItemResult, id)
                            colResult.Add(calcResult, id)
                            colItemResult.Add(calcItemResult, id)
                        End If
                    Else
                        ' Without isQDDERule a single rule list is fetched and the side-area steps
                        ' are repeated inline, and one result is stored in both collections.
                        Dim arrRuleTQD As ArrayList = GetUserDefineRule(classType, id)

                        Dim colTPole As Collection = Nothing
                        Dim colPole As Collection = Nothing
                        Dim coQlTPole As Collection = Nothing
                        Dim colGPole As Collection = Nothing

                        Dim colQTPole As Collection = Nothing
                        Dim colTWallSel As Collection = Nothing
                        Dim colQWallSel As Collection = Nothing
                        Dim colQLTWall As Collection = Nothing
                        If Not arrRuleTQD Is Nothing AndAlso arrRuleTQD.Count > 0 Then
                            If arrRuleTQD.Contains("KL") Then colTPole = Me.colKPole
                            If arrRuleTQD.Contains("QL") Then colPole = Me.colQPole
                            If arrRuleTQD.Contains("GL") Then colGPole = Me.colGPole
                            AddTwoCollection(colTPole, colPole, coQlTPole)
                            AddTwoCollection(coQlTPole, colGPole, colQTPole)
                            If arrRuleTQD.Contains("Twall") Then
                                colTWallSel = Me.colTwall
                            End If
                            If arrRuleTQD.Contains("Qwall") Then colQWallSel = Me.colQwall
                            AddTwoCollection(colTWallSel, colQWallSel, colQLTWall)
                        End If
                        Dim curPly As Double = GetThickness(curEle)
                        Dim colWallArea As Double = 0
                        Dim colPoleObjs As New Collection()
                        ' SubPoleArea runs first, so colPoleObjs holds the column outlines that
                        ' SubWallArea subtracts. colPoleProjectionArea here is the CalcRamp local.
                        colPoleProjectionArea = SubPoleArea(curEle, areaGraphy, slope, curPly, colQTPole, len, colPoleObjs, colDedect)
                        colWallArea = SubWallArea(curEle, areaGraphy, slope, curPly, colQLTWall, colPoleObjs, colDedect)
                        ' curPly and ply are both read by GetThickness from curEle, so the gate
                        ' and the face height agree. The example under CalcRampWaySideArea gives
                        ' the same numbers here.
                        If curPly > 0 Then
                            calcResult.formula = "(" & CTDbl(len / 1000) & "x" & CTDbl(len / 1000) & "+" & CTDbl(len / 1000) & "/" & slope & "x" & CTDbl(len / 1000) & "/" & slope & "x" & CTDbl(ply / 1000) & "x2-(" & CTDbl(colPoleProjectionArea / 1000 / 1000) & "+" & CTDbl(colWallArea / 1000 / 1000)
                            calcResult.result = Math.Sqrt(len / 1000 * len / 1000 + len / 1000 / slope * (len / 1000 / slope)) * ply / 1000 * 2 - colWallArea / 1000 / 1000 - colPoleProjectionArea / 1000 / 1000
                        Else
                            calcResult.formula = ""
                            calcResult.result = 0
                        End If
                        GetDedectionsCheckContent(curEle, colDedect, MemoryProperDataClass.CurType, id, calcResult)
                        colResult.Add(calcResult, id)
                        colItemResult.Add(calcResult, id)
                    End If
                ' Unknown item ids get a blank zero result that is not added to either collection.
                Case Else
                    calcResult.formula = ""
                    calcResult.result = 0
            End Select
        Next

        ' Results leave this method only under isQDDERule: colResult as ZDYDE, colItemResult as
        ' ZDYQD, then the combined and enterprise results.
        If PubModule.isQDDERule Then '定额项计算结果或清单项计算结果 
            GetItemResult(colResult, BaseGraphy.Mode.ZDYDE)
            GetItemResult(colItemResult, BaseGraphy.Mode.ZDYQD)
            GetQDResult(colResult, colItemResult)
            GetEnterpriseResult(colItemResult)
        End If
    End Sub
    '计算与柱相交部分的面积
    Private Function SubPoleArea(areaGraphy As GraphicsBlock, rampway As Element, colPole As Collection, ByRef col3DCheckId As Collection) As Double
        ' Returns the summed plan overlap, in square millimetres, between the ramp outline and
        ' each listed element that also overlaps the ramp vertically. No outline or no elements
        ' gives 0.
        If areaGraphy Is Nothing OrElse colPole Is Nothing OrElse colPole.Count = 0 Then Return 0
        Dim dPoleSumArea As Double = 0
        Dim rampwayLowest As Double = 0
        Dim rampwayHighest As Double = 0
        ' The ramp's bottom and top are read once; each element's range comes from
        ' GetPoleAbsoluteUDHeight.
        MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, rampway, rampwayLowest, rampwayHighest)
        For Each delem As Element In colPole
            Dim poleLowest As Double = 0
            Dim poleHighest As Double = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, delem, poleLowest, poleHighest)
            ' Assigning the Double elevations to Integer rounds them to whole units before IsCross
            ' compares the two ranges.
            Dim rampwayLowestMM As Integer = rampwayLowest
            Dim rampwayHighestMM As Integer = rampwayHighest
            Dim poleLowestMM As Integer = poleLowest
            Dim poleHighestMM As Integer = poleHighest
            Dim StartIndex As Integer = 0
            If BaseGraphy.IsCross(rampwayLowestMM, rampwayHighestMM, poleLowestMM, poleHighestMM, StartIndex) Then
                Dim polyLine As GraphicsBlock = Nothing
                ' Elements whose plan outline can't be built are skipped.
                If MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, delem, polyLine) Then
                    Dim listUnionBlock() As GraphicsBlock = Nothing
                    ' GetOverGraphy returns the overlapping regions of the two plan shapes. An
                    ' element can yield several pieces, and the area of each piece is added.
                    GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, areaGraphy, polyLine, listUnionBlock)
                    If Not listUnionBlock Is Nothing Then
                        For Each ub As GraphicsBlock In listUnionBlock
                            dPoleSumArea += ub.CalcArea()
                        Next
                        ' The id is recorded only when an overlap list comes back. It is keyed by
                        ' its string, so a second hit doesn't raise Collection's duplicate-key
                        ' error.
                        If Not col3DCheckId.Contains(delem.Id.IntegerValue.ToString()) Then
                            col3DCheckId.Add(delem.Id.IntegerValue, delem.Id.IntegerValue.ToString())
                        End If
                    End If
                End If
            End If
        Next
        Return dPoleSumArea
    End Function

    '计算与墙相交部分的面积
    Private Function SubWallArea(rampway As Element, areaGraphy As GraphicsBlock, slope As Double, ply As Double, colCrossWall As Collection, PoleObjs As Collection, ByRef col3DCheckId As Collection) As Double
        ' Returns the wall strip area, in square millimetres, to subtract from the ramp's sloped
        ' sides. For each wall overlapping the ramp vertically and in plan, it takes the wall-line
        ' length the ramp covers, less column cuts, times the slope factor and ply.
        If areaGraphy Is Nothing OrElse colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then Return 0
        Dim rampwayLowest As Double = 0
        Dim rampwayHighest As Double = 0
        MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, rampway, rampwayLowest, rampwayHighest)
        Dim dWallSumArea As Double = 0
        For Each wall As Element In colCrossWall
            Dim wallLowest As Double = 0
            Dim wallHighest As Double = 0
            ' Wall elevation is read through the wall's own document, while ramp elevation uses
            ' PubModule.m_doc.
            MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallLowest, wallHighest)
            Dim rampwayLowestMM As Integer = rampwayLowest
            Dim rampwayHighestMM As Integer = rampwayHighest
            Dim wallLowestMM As Integer = wallLowest
            Dim wallHighestMM As Integer = wallHighest
            Dim StartIndex As Integer = 0
            If BaseGraphy.IsCross(rampwayLowestMM, rampwayHighestMM, wallLowestMM, wallHighestMM, StartIndex) Then
                Dim wallGraphy As GraphicsBlock = BaseGraphy.GetWallGraphy(wall)
                ' Walls whose plan shape doesn't overlap the ramp outline are passed over.
                If GraphicsMathLib.OverlayClass.IsOverGraphy(wallGraphy, areaGraphy) Then '包含
                    Dim objLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, wall)
                    ' objLine is the wall's line shape and colObjLine is the ramp outline broken
                    ' into edges. Only a ramp edge parallel to the wall line is used.
                    Dim colObjLine As Collection = BaseGraphy.TransAreaobjToLineObj(areaGraphy)
                    Dim lenDist As Double = 0
                    Dim moveLine As GraphicsBlock = Nothing
                    For Each line1 As GraphicsBlock In colObjLine
                        If GraphicsMathLib.LayerObjectClass.IsParallelObj(line1, objLine) Then
                            lenDist = BaseGraphy.GetTowObjDist(line1, objLine)
                            Dim startLinePt As PointDouble = New PointDouble()
                            Dim endLinePt As PointDouble = New PointDouble()
                            objLine.GetBegEndPoint(startLinePt, endLinePt)
                            ' The parallel ramp edge is shifted by the distance between the two
                            ' lines, using the wall line's start point. Its overlap with the wall
                            ' shape gives the covered segments.
                            moveLine = GraphicsMathLib.LayerObjectClass.GetMoveObj(line1, lenDist, startLinePt)
                            Dim listUnionBlock() As GraphicsBlock = Nothing
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, moveLine, wallGraphy, listUnionBlock)
                            ' No overlap ends the search for this wall without recording its id.
                            If listUnionBlock Is Nothing Then Exit For
                            For Each line2 As GraphicsBlock In listUnionBlock
                                Dim dPoleLineLen As Double = 0
                                '计算梁的长度
                                Dim ienLine As Integer = 0
                                ' Each segment is checked against the column outlines that
                                ' SubPoleArea collected. A column that fully contains the segment
                                ' stops the scan; otherwise the lengths where the segment crosses
                                ' column outlines are summed into dPoleLineLen.
                                If Not PoleObjs Is Nothing AndAlso PoleObjs.Count <> 0 Then
                                    Dim polecount As Integer = PoleObjs.Count
                                    ienLine = 1
                                    While ienLine <= polecount
                                        If GraphicsMathLib.LayerObjectClass.IsFullContain(PoleObjs.Item(ienLine), line2) Then
                                            Exit While
                                        End If
                                        Dim interPoint As Collection = New Collection()
                                        If GraphicsMathLib.ComponentMath.LineArea(line2, PoleObjs.Item(ienLine), interPoint) Then
                                            ' LineArea returns the crossing as four numbers, which
                                            ' are taken as two points for the distance.
                                            dPoleLineLen = dPoleLineLen + MathClass.CalcDistance(CType(interPoint.Item(1), Double), CType(interPoint.Item(2), Double), CType(interPoint.Item(3), Double), CType(interPoint.Item(4), Double))
                                        End If
                                        ienLine = ienLine + 1
                                    End While
                                    ' ienLine stays at or below the count only when the loop left
                                    ' through the full-contain exit, so the whole segment is
                                    ' skipped.
                                    If ienLine < PoleObjs.Count + 1 Then Continue For
                                End If
                                Dim lingLen As Double = line2.CalcLen()
                                ' A segment wholly taken up by column crossings adds nothing.
                                If lingLen - dPoleLineLen <= 0 Then Continue For
                                lingLen = lingLen - dPoleLineLen
                                ' Plan length divided by cos(atan(1/slope)) gives length along the
                                ' slope, which is then multiplied by ply. Example: a 2000 mm
                                ' segment with a 500 mm column cut at slope 8 gives 1500 / 0.99228
                                ' = 1511.7 mm, x 200 = 302,334 mm².
                                dWallSumArea = dWallSumArea + (lingLen / Math.Cos(Math.Atan(1 / slope))) * ply
                            Next
                            If Not col3DCheckId.Contains(wall.Id.IntegerValue.ToString()) Then
                                col3DCheckId.Add(wall.Id.IntegerValue, wall.Id.IntegerValue.ToString())
                            End If
                            ' Only the first parallel edge is used for each wall.
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
        Return dWallSumArea
    End Function

    '计算与柱相交部分的面积
    Private Function SubPoleArea(rampway As Element, areaGraphy As GraphicsBlock, slope As Double, ply As Double, colPole As Collection, lenght As Double, PoleObjs As Collection, ByRef col3DCheckId As Collection) As Double
        ' Returns the column strip area, in square millimetres, on the ramp's long sides. It also
        ' fills PoleObjs with the outlines of those columns for SubWallArea.
        If colPole Is Nothing OrElse colPole.Count = 0 Then Return 0
        If PoleObjs Is Nothing Then PoleObjs = New Collection()
        ' The outline is broken into edges so each can be compared with the ramp length.
        Dim colLine As Collection = BaseGraphy.TransAreaobjToLineObj(areaGraphy)
        Dim rampwayLowest As Double = 0
        Dim rampwayHighest As Double = 0
        MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, rampway, rampwayLowest, rampwayHighest)
        Dim dPoleSumArea As Double = 0
        For Each delem As Element In colPole
            Dim poleLowest As Double = 0
            Dim poleHighest As Double = 0
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, delem, poleLowest, poleHighest)
            Dim rampwayLowestMM As Integer = rampwayLowest
            Dim rampwayHighestMM As Integer = rampwayHighest
            Dim poleLowestMM As Integer = poleLowest
            Dim poleHighestMM As Integer = poleHighest
            Dim StartIndex As Integer = 0
            If BaseGraphy.IsCross(rampwayLowestMM, rampwayHighestMM, poleLowestMM, poleHighestMM, StartIndex) Then
                Dim LineObj As GraphicsBlock = Nothing
                MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, delem, LineObj)
                If Not LineObj Is Nothing Then
                    '判断线段的数量的长度，并从中计算出和与梁的重合的边线的长度
                    For Each objLine1 As GraphicsBlock In colLine
                        ' Only ramp edges within 1 mm of the ramp length count as long sides. With
                        ' a 6000 mm ramp, edges of 5999.5 or 6000.4 qualify, but the 3000 mm ends
                        ' do not.
                        If Math.Abs(objLine1.CalcLen - lenght) < 1 Then
                            Dim listUnionBlock() As GraphicsBlock = Nothing
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, objLine1, LineObj, listUnionBlock)      '计算相交部分返回相交对象的数组
                            If listUnionBlock Is Nothing Then Continue For
                            ' The outline is added once per qualifying edge it overlaps, so a
                            ' column touching both long sides appears twice in PoleObjs.
                            PoleObjs.Add(LineObj)
                            For i As Integer = 0 To listUnionBlock.Length - 1
                                ' Each overlap segment's length is converted to sloped length and
                                ' multiplied by ply, as for walls.
                                dPoleSumArea = dPoleSumArea + (listUnionBlock(i).CalcLen / Math.Cos(Math.Atan(1 / slope))) * ply
                            Next
                            If Not col3DCheckId.Contains(delem.Id.IntegerValue.ToString()) Then
                                col3DCheckId.Add(delem.Id.IntegerValue, delem.Id.IntegerValue.ToString())
                            End If
                        End If
                    Next
                End If
            End If
        Next
        Return dPoleSumArea
    End Function

    '获取放坡的坡度
    Private Function GetSlope(ramp As Element) As Double
        ' Floors get their slope from BoardClass.GetBoardXS. Ramps read RAMP_ATTR_MIN_INV_SLOPE
        ' from their type as a plain number, and 1 remains when that read throws.
        Dim slope As Double = 1
        If TypeOf ramp Is Floor Then
            Return BoardClass.GetBoardXS(PubModule.m_doc, PubModule.m_app, ramp, False)
        Else
            Try
                slope = PubModule.m_doc.GetElement(ramp.GetTypeId()).Parameter(BuiltInParameter.RAMP_ATTR_MIN_INV_SLOPE).AsDouble()
            Catch ex As Exception
            End Try
            Return slope
        End If
    End Function

    '获取放坡的厚度
    Private Function GetThickness(ramp As Element) As Double
        ' Result in millimetres. Ramps convert the type's RAMP_ATTR_THICKNESS from feet by 304.8,
        ' and floors use GetBoardPlyByType; any failure leaves 0, which blanks the side-area
        ' items.
        Dim ply As Double = 0
        Try
            If TypeOf ramp Is Floor Then
                ply = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, ramp)
            Else
                ply = PubModule.m_doc.GetElement(ramp.GetTypeId()).Parameter(BuiltInParameter.RAMP_ATTR_THICKNESS).AsDouble * 304.8
            End If
        Catch ex As Exception
        End Try
        Return ply
    End Function

    '获取放坡的宽度
    Private Function GetWidth(ramp As Element) As Double
        ' For floors, the width is the first bottom-face edge whose ends share Z within 0.0001 ft,
        ' i.e. a level edge, converted from feet to millimetres. For ramps it is curEle's 宽度
        ' parameter x 304.8, and any failure gives 0.
        Dim width As Double = 0
        Try
            If TypeOf ramp Is Floor Then
                Dim curveEdges As CurveArray = CalcGeometry3D.GetFaceEdgesToCurveArray(CalcGeometry3D.GetHostObjectBottomFace(ramp))
                For Each itemCurve As Curve In curveEdges
                    Dim pt1, pt2 As XYZ
                    pt1 = Nothing : pt2 = Nothing
                    pt1 = itemCurve.GetEndPoint(0)
                    pt2 = itemCurve.GetEndPoint(1)
                    If Math.Abs(pt1.Z - pt2.Z) < 0.0001 Then  '代表水平的线 
                        width = itemCurve.Length * 304.8
                        Exit For
                    End If
                Next
            Else
                width = RevitLib.RevitVersionClass.GetElemParameter(curEle, "宽度").AsDouble() * 304.8
            End If
        Catch ex As Exception
        End Try
        Return width
    End Function

    Public Function GetRampsParam(ByVal curElem As Element, Optional ByVal isSelect As Boolean = True) As GraphicsBlock
        '获取DWG的二维图形，优先考虑内部绘制，外部导入的行为，无权限动态设置
        Dim listFid As New List(Of ElementId)
        Dim resultBlock As GraphicsBlock = Nothing    '最外部图形
        ' In single-component mode the sketch ids are found by deleting the ramp inside a
        ' transaction that is then rolled back. Delete returns the ids removed along with the
        ' ramp, and the rollback restores the model.
        If PubModule.IsSingleComponentCalc Then  '如果是单个构件计算，则全部通过转化并炸开获取
            '炸开坡道，获取直接创建的草图（直线，圆弧）
            If Not curElem.Category Is Nothing Then
                If curElem.Category.Id.IntegerValue = BuiltInCategory.OST_Ramps Then
                    Dim m_Tran As Transaction = New Transaction(PubModule.m_doc, "DeleteElem")
                    m_Tran.Start()
                    '删除坡道以获取其草图
                    listFid = PubModule.m_doc.Delete(curElem.Id)
                    m_Tran.RollBack()
                    '设置选择集
                    If isSelect Then
                        RevitLib.RevitVersionClass.SetSelectElemId(PubModule.m_uiApp.ActiveUIDocument, curElem.Id)
                    End If
                End If
            End If
        Else
            ' Otherwise the ids come from the prepared PubModule.SketchRampsProfileIDs, keyed by
            ' element id. A missing or empty store returns Nothing, so CalcRamp falls back; a ramp
            ' not in the store continues with an empty id list.
            If Not PubModule.SketchRampsProfileIDs Is Nothing AndAlso PubModule.SketchRampsProfileIDs.Count > 0 Then
                If PubModule.SketchRampsProfileIDs.Contains(curElem.Id.IntegerValue) Then
                    listFid = PubModule.SketchRampsProfileIDs.Item(CStr(curElem.Id.IntegerValue))
                End If
            Else
                Return Nothing
            End If
        End If

        Dim blockInfo As New GraphicsMathLib.GraphicsBlockDataClass()    '存储所有的图元信息
        For Each itemId As ElementId In listFid
            Dim itemElem As Element = PubModule.m_doc.GetElement(itemId)
            ' Only Sketch elements contribute. Each profile loop's curves are flattened to plan in
            ' millimetres, with Z dropped.
            If TypeOf itemElem Is Sketch Then
                Dim cArr As CurveArrArray = DirectCast(itemElem, Sketch).Profile
                For Each iArr As CurveArray In cArr
                    For Each itemL As Curve In iArr
                        Dim objLine As GraphicsBlock = Nothing
                        If TypeOf itemL Is Line Then
                            Dim curLine As Line = itemL
                            Dim cPts(1) As CadLib.PointDouble
                            cPts(0).X = GraphicsMathLib.Unit.CovertToMilliMeters(curLine.GetEndPoint(0).X)
                            cPts(0).Y = GraphicsMathLib.Unit.CovertToMilliMeters(curLine.GetEndPoint(0).Y)
                            cPts(1).X = GraphicsMathLib.Unit.CovertToMilliMeters(curLine.GetEndPoint(1).X)
                            cPts(1).Y = GraphicsMathLib.Unit.CovertToMilliMeters(curLine.GetEndPoint(1).Y)
                            objLine = GraphicsMathLib.LayerObjectClass.ConstructGraphy(cPts(0), cPts(1))
                        ElseIf TypeOf itemL Is Arc Then
                            Dim curArc As Arc = itemL
                            Dim cPos As CadLib.PointDouble
                            cPos.X = GraphicsMathLib.Unit.CovertToMilliMeters(curArc.Center.X)
                            cPos.Y = GraphicsMathLib.Unit.CovertToMilliMeters(curArc.Center.Y)
                            Dim dR As Double = GraphicsMathLib.Unit.CovertToMilliMeters(curArc.Radius)
                            Dim dStartAngle As Double = 0
                            Dim dEndAngle As Double = 0
                            RevitCXConversionLib.TransformGraphy.TransAngle(curArc, dStartAngle, dEndAngle)
                            objLine = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(cPos, dR, dStartAngle, dEndAngle)
                        End If
                        If Not objLine Is Nothing Then
                            blockInfo.DrawObj(objLine, 0)
                        End If
                    Next
                Next
            End If
        Next
        Dim ObjUni() As Collection = Nothing
        Dim ObjClosed() As Collection = Nothing
        Dim objClose As New GraphicsMathLib.CloseClassNew()

        ' Duplicate segments are removed before closed regions are searched.
        blockInfo.DelSameObj()
        objClose.SetData(blockInfo.Tkeylist, blockInfo.BlockInfoDic)
        objClose.GetMaxCloseArea(ObjUni, ObjClosed)
        ' No closed region gives Nothing; otherwise the first region that converts to a UnionBlock
        ' is returned.
        If ObjUni Is Nothing Then
            Return Nothing
        Else
            For i As Integer = 0 To ObjUni.Length - 1
                Dim unionBlockTmp As UnionBlock = Nothing
                objClose.UnionPsToUnion(ObjUni(i), unionBlockTmp)
                If Not unionBlockTmp Is Nothing Then
                    resultBlock = unionBlockTmp
                    Exit For
                End If
            Next
            Return resultBlock
        End If
    End Function

    Private Sub GetAllRampwayInterElems(doc As Document, rampway As Element)
        ' Candidates come from GetAllIntersectElemInBox. The ramp itself is skipped by id, and
        ' each remaining element is sorted by its 构件类型 class name.
        Dim listFid As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, rampway, False, False, False)
        '必须要获取，柱，梁，支撑，墙，边坡
        If Not listFid Is Nothing Then
            For Each delem As Element In listFid
                If delem.Id.IntegerValue = rampway.Id.IntegerValue Then Continue For
                Dim comType As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(delem, delem.Document, "构件类型")
                ' Each case adds to a specific bucket and to the broad colPole or colWall. 门垛 goes
                ' only to colPole and 边坡墙 only to colWall, so no rule code selects them, and
                ' unlisted class names are ignored.
                Select Case comType
                    Case "截面形状墙", "墙"
                        colTwall.Add(delem)
                        colWall.Add(delem)
                    Case "边坡墙"
                        colWall.Add(delem)
                    Case "圈梁", "梁"
                        colQwall.Add(delem)
                        colWall.Add(delem)
                    Case "柱"
                        colKPole.Add(delem)
                        colPole.Add(delem)
                    Case "构造柱"
                        colGPole.Add(delem)
                        colPole.Add(delem)
                    Case "门洞"
                        colQPole.Add(delem)
                        colPole.Add(delem)
                    Case "门垛"
                        colPole.Add(delem)
                End Select
            Next
        End If
    End Sub

    '获取斜系数的计算结果
    Protected Sub GetXsPly(countItem As String, ByRef calcResult As CptLib.CalcResult, ByRef calcItemResult As CptLib.CalcResult, ByRef colQDValue As Collection, ByRef colItemValue As Collection, characteristic As String)
        Dim colLJKey As Collection = Nothing
        Dim colLJValue As Collection = Nothing
        Dim colDKey As Collection = Nothing
        Dim colDValue As Collection = Nothing
        Dim colLVKey As Collection = Nothing
        Dim colLVValue As Collection = Nothing
        ' Each GetItemAddValue call fills a pair of collections matched by index. 族与类型 gives the
        ' keys (colLJKey for calcResult, colLJValue for calcItemResult), 减项斜系数 gives the amount
        ' subtracted, and 斜系数基数 gives the divisor.
        GetItemAddValue(MemoryProperDataClass.CurType, countItem, "族与类型", colLJKey, colLJValue)
        GetItemAddValue(MemoryProperDataClass.CurType, countItem, "减项斜系数", colDKey, colDValue)
        GetItemAddValue(MemoryProperDataClass.CurType, countItem, "斜系数基数", colLVKey, colLVValue)
        '获取变的属性代号参数
        Dim listP As List(Of Autodesk.Revit.DB.Parameter) = curEle.GetParameters("属性代号")
        ' With no 属性代号 parameter, nothing is added and both output collections stay empty.
        If listP Is Nothing OrElse listP.Count = 0 Then Return
        Dim strCharacteristicOfProperty As String = Nothing
        ' The first parameter that gives non-empty text is used. StorageType.None leaves the
        ' previous text, and storage types not listed yield 0.
        For Each eleParam As Parameter In listP
            Try
                Select Case eleParam.StorageType
                    Case StorageType.Integer
                        strCharacteristicOfProperty = CStr(eleParam.AsInteger())
                    Case StorageType.String
                        strCharacteristicOfProperty = eleParam.AsString()
                    Case StorageType.Double
                        strCharacteristicOfProperty = eleParam.AsValueString()
                    Case StorageType.None
                    Case Else
                        strCharacteristicOfProperty = CStr(0)
                End Select
            Catch ex As Exception
            End Try
            If Not strCharacteristicOfProperty = "" Then
                Exit For
            End If
        Next
        If strCharacteristicOfProperty Is Nothing OrElse strCharacteristicOfProperty = "" Then Return
        Dim dicFM As Dictionary(Of String, Double) = New Dictionary(Of String, Double)()
        ' The text holds CRLF-separated lines of the form key-value, optionally with = or 等于.
        ' Lines without a hyphen are skipped, only the part after the first hyphen is read as the
        ' value, and a key repeated on two lines makes Dictionary.Add throw.
        Dim listFormula() As String = strCharacteristicOfProperty.Split(New String() {vbCrLf}, StringSplitOptions.None)
        For Each formulaOndic As String In listFormula
            Dim arrOnDic() As String = formulaOndic.Split("-")
            If arrOnDic(0) = formulaOndic Then
                Continue For
            End If
            Dim preTemp As Double = GetValue(arrOnDic(1).Replace("=", "").Replace("等于", ""))
            Dim ajustValue As String = arrOnDic(0).Replace("=", "").Replace("等于", "")
            dicFM.Add(ajustValue, preTemp)
        Next
        '进行加权计算
        If colLJKey.Count <> 0 Then
            For ienum As Integer = 1 To colLJKey.Count Step 2
                If dicFM.ContainsKey(colLJKey.Item(ienum)) Then
                    ' Coefficient = (property value - subtracted amount) / base. Example: line
                    ' A-12, if GetValue reads 12, with subtracted 2 and base 5 gives (12 - 2) / 5
                    ' = 2, which is written into the remark and characteristic and stored under
                    ' key item ienum+1.
                    Dim lvPrice As String = ((dicFM(colLJKey.Item(ienum)) - CDbl(colDKey.Item(ienum))) / CDbl(colLVKey.Item(ienum))).ToString()
                    ' A zero coefficient stores nothing for that key.
                    If CDbl(lvPrice) <> 0 Then
                        calcResult.remark = "斜系数计算结果：" & lvPrice & "（小于0荷载系数按照0，大于0按照具体数值计算）"
                        calcResult.characteristic = characteristic & "，斜系数：" & lvPrice & "（小于0荷载系数按照0，大于0按照具体数值计算）"
                        colItemValue.Add(calcResult.Copy(), colLJKey.Item(ienum + 1))
                    End If
                End If
            Next
        End If
        ' Same for calcItemResult, with keys from colLJValue and the subtracted amount and base
        ' taken from colDValue and colLVValue.
        If colLJValue.Count <> 0 Then
            For ienum As Integer = 1 To colLJValue.Count Step 2
                If dicFM.ContainsKey(colLJValue.Item(ienum)) Then
                    Dim lvPrice As String = ((dicFM(colLJValue.Item(ienum)) - CDbl(colDValue.Item(ienum))) / CDbl(colLVValue.Item(ienum))).ToString()
                    If CDbl(lvPrice) <> 0 Then
                        calcItemResult.remark = "斜系数计算结果：" & lvPrice & "（小于0荷载系数按照0，大于0按照具体数值计算）"
                        calcItemResult.characteristic = characteristic & "，斜系数：" & lvPrice & "（小于0荷载系数按照0，大于0按照具体数值计算）"
                        colQDValue.Add(calcItemResult.Copy(), colLJValue.Item(ienum + 1))
                    End If
                End If
            Next
        End If
    End Sub
End Class
