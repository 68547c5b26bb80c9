' Computes volume quantities for the current element (curEle), deducting overlaps with the
' neighbouring elements it intersects. Calc runs in a fixed order: it validates the element,
' recreates the per-class collections, fills them from a box-intersection search, then runs
' CalcJKKW. CalcJKKW loops over the count items in the order set by OrderCountItem, and each item
' reuses values left by the one before it. CalcJkkwVol, CalcJkkwHttVol and GetJKKWCrossVolume turn
' rule keys into the collections to deduct, and intersect those collections with the element's
' solid. ConstructJZMJSolids extrudes labelled filled regions down to the element's base so they
' can be deducted as well.
Imports Autodesk.Revit.DB
Imports RevitLib.RevitDBOClass
Imports GeometryClasses
Imports ElevationLib
Imports CadLib
Imports CptLib
Imports DataProcess
Imports TJReportData

''' <summary>
''' Keeps the intersecting elements in instance-level collections, sorted by class name, so the
''' calculation helpers can pick them by rule key without running the geometry search again. Calc
''' must reset them for every element.
''' </summary>
Public Class JKKWClass
    Inherits BasicClass

    Public Shared MFno As Integer = 822
    ''' <summary>
    ''' Each of these collections is Nothing until InitIntersectComponent runs. Each is then filled
    ''' only by GetAllJKKWInterElems.
    ''' </summary>
    Private colDLCT As Collection = Nothing
    ''' <summary>
    ''' Receives both the TQ/TXQTM group and the WQ/ZQ group. The deduction steps instead build
    ''' their wall set from colTWall and colQWall.
    ''' </summary>
    Private colWall As Collection = Nothing '与基础梁相交的“墙”集合
    Private colTWall As Collection = Nothing '与基础梁相交的体量墙集合
    Private colQWall As Collection = Nothing '与基础梁相交的墙
    Private colDc As Collection = Nothing
    Private colZm As Collection = Nothing

    ''' <summary>
    ''' Stops without computing anything when ClassifyError reports a problem with the element's
    ''' class. Otherwise it prepares position values and collections, gathers the intersecting
    ''' elements, and calculates.
    ''' </summary>
    Public Overrides Sub Calc()
        If ClassifyError(curEle, curValue.cptClass) Then
            Exit Sub
        End If
        SetPosValue(True)
        ' This must run before GetAllJKKWInterElems. The collections start as Nothing, so the Add
        ' calls there would fail without it. It also stops elements found for a previous element
        ' from carrying over.
        InitIntersectComponent()
        GetAllJKKWInterElems(curEle.Document, curEle)
        CalcJKKW()
    End Sub

    ''' <summary>
    ''' Gives both the inherited and the class's own collections a new empty Collection, so each
    ''' Calc begins from an empty set of intersecting elements.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colZJ = New Collection '与基础梁相交的“柱基”集合
        colMtj = New Collection '与基础梁相交的“墙体基础”集合
        colDLCT = New Collection '与基础梁相交的“独立承台”集合
        colSlabEdge = New Collection '与基础梁相交的“板边缘”集合
        colZD = New Collection '与基础梁相交的“垫层、垫块”集合
        colJCL = New Collection '与基础梁相交的“基础连梁”集合
        colPole = New Collection '与基础梁相交的基础梁的“支墩”集合
        colWall = New Collection '与基础梁相交的“墙”集合
        colTWall = New Collection '与基础梁相交的“体量墙”集合
        colQWall = New Collection '与基础梁相交的“墙”集合
        colDc = New Collection
        colZm = New Collection
        colQZ = New Collection
        colKJZ = New Collection
        colGirder = New Collection
        colLL = New Collection
        colTQ = New Collection
        colXJB = New Collection
    End Sub

    ''' <summary>
    ''' Collects the overlapping generic-model family instances whose label matches JKKWVOLJC into
    ''' tfInterCat.colIntersectJKKWTF. It leaves tfInterCat untouched when there is no element or no
    ''' hit.
    ''' </summary>
    Public Overrides Sub GetIntersectTF(tfElem As Element, ByRef tfInterCat As TFIntersectCategory)
        If tfElem Is Nothing Then
            Exit Sub
        End If
        '获取相交的几何图形
        Dim lstInterElem As List(Of Element) = Intersect.GetIntersectElementWithoutExpend(m_doc, tfElem, GetType(FamilyInstance), BuiltInCategory.OST_GenericModel)
        If lstInterElem Is Nothing OrElse lstInterElem.Count = 0 Then
            Exit Sub
        End If
        ' A new category object is created only when the caller passes Nothing. An existing one
        ' keeps its entries, and this call appends to them.
        If tfInterCat Is Nothing Then
            tfInterCat = New TFIntersectCategory()
        End If
        For Each elem In lstInterElem
            '综合构件信息
            If GetProperValue(elem, m_doc, Label) = BaseGraphy.EleClassDefinedNameInStr.JKKWVOLJC Then
                ' Keeps a hit only when its id is not below the current element's id. When two
                ' labelled elements overlap, only the lower-id one lists the other, and an element
                ' returned for itself passes this test.
                If elem.Id.IntegerValue >= tfElem.Id.IntegerValue Then
                    tfInterCat.colIntersectJKKWTF.Add(elem)
                End If
            End If

        Next
    End Sub

    '设置建筑面积土方抗浮设置
    Public Overrides Sub SetTFDeduction(ByRef tfDed As TFDeductionSetting)
        ' Always replaces the caller's object, so any setting passed in is discarded. Only isJKKW
        ' is set on the new one.
        tfDed = New TFDeductionSetting
        tfDed.isJKKW = True
    End Sub

    '计算基础梁
    Private Sub CalcJKKW()
        '构建基础梁实体
        Dim tfSolid As Solid = CreateTFSolid(m_doc, m_app, curEle)
        ' Without a solid, the method records no result for any count item.
        If tfSolid Is Nothing Then
            Return
        End If
        '判断是否横剖面
        Dim stander As Boolean = False
        Dim lineInfo As Double = 0.0
        Dim graphBlock As CadLib.GraphicsBlock = Nothing
        Dim annotationBlock As CadLib.GraphicsBlock = Nothing
        ' IsStander returns whether the element counts as standard and writes lineInfo. The
        ' standard branches treat lineInfo as a bottom area and multiply it by tfHeight.
        stander = IsStander(curEle, lineInfo, graphBlock, annotationBlock)

        '获取基础梁的高度值，实体高度
        Dim tfHeight As Integer = 0
        ' tfHeight is an Integer. The characteristic text and the standard formula divide it by
        ' 1000.0.
        MemoryProperDataClass.GetComponentHeight(m_doc, curEle, tfHeight)

        '获取基础梁的体积，实体体积
        Dim vol As Double = 0.0
        If tfSolid IsNot Nothing Then
            ' The Revit solid volume is in cubic feet, and multiplying by 0.3048 three times gives
            ' cubic metres. For example, 100 ft³ gives about 2.832 m³.
            vol = tfSolid.Volume * 0.3048 * 0.3048 * 0.3048 '计算体积的单位为立方米
        End If

        Dim tfInterCat As TFIntersectCategory = Nothing
        Dim tfDedSet As TFDeductionSetting = Nothing
        Dim crossTFSolids As Solid() = Nothing
        Dim crossJKKWSolids As Solid() = Nothing
        ' Fills tfInterCat with the overlapping labelled instances and builds a new deduction
        ' setting before the count items run. Both are passed unchanged to every later
        ' cross-volume call.
        GetIntersectTF(curEle, tfInterCat)
        SetTFDeduction(tfDedSet)
        Dim colTf3DCheckId As New Collection
        Dim colJKKW3DCheckId As New Collection
        Dim crossTFVol As Double = 0.0
        ' The extruded filled-region solids are built once here. They are deducted only when a
        ' rule holds the zjmjkmjsy7E226 key.
        Dim jzmjSolids As Solid() = ConstructJZMJSolids(m_doc, curEle)

        Dim calcAllInfo As New VolumeModuleInfo

        Dim userDefineRule As Boolean = IsUserDefineRule
        '计算项目
        Dim countItem As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        ' After reordering, jkkw, zkkwhtt and zkkwyjym always come first, even if they were not
        ' requested. zkkwhtt depends on bottomAreaValue from jkkw, and zkkwyjym depends on
        ' tfHeightAddedValue from zkkwhtt.
        OrderCountItem(countItem)

        ' Two parallel result sets, keyed by count item: the standard results and the half-wall
        ' results. In the shared-rule cases the same CalcResult object is added to both.
        Dim CountStanderResult As New Collection
        Dim CountHalfWallStanderResult As New Collection
        Dim bottomAreaValue As Double = 0.0
        Dim tfHeightAddedValue As Double = 0.0
        Dim tfHeightValue As Double = 0.0
        Dim halfTfHeightAddedValue As Double = 0.0
        Dim CurType As String = MemoryProperDataClass.CurType
        Dim arrRule As ArrayList
        Dim strCharacteristic As String = ""
        ' The characteristic string is built once and copied into every CalcResult, so all items
        ' carry the same feature text.
        AddCharacteristic(curEle, strCharacteristic)
        AddCharacteristic(BaseGraphy.EnumName.djkkwxs, GetDJKKWXS(), strCharacteristic)
        AddCharacteristic(BaseGraphy.EnumName.kkwgd, CTDbl(tfHeight / 1000.0), strCharacteristic)
        AddCharacteristic(BaseGraphy.EnumName.rlkc, GetTRLB(curEle), strCharacteristic)
        AddCharacteristic(BaseGraphy.EnumName.wtjx, GetWTJX(), strCharacteristic)
        AddAnnotation(curEle, strCharacteristic)
        For Each CountType As String In countItem
            Dim colCross As New Collection
            ' Every iteration gets fresh result objects, so no formula or result leaks from one
            ' count item into the next.
            Dim CountResult As New CptLib.CalcResult With {.characteristic = strCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, CountType)}
            Dim CountHalfWallResult As New CptLib.CalcResult With {.characteristic = strCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, CountType)}
            Select Case CountType
                Case BaseGraphy.EnumName.jkkw, BaseGraphy.EnumName.hujkkw '计算基础梁自身土方
                    ' With isQDDERule set, the boolean GetUserDefineRule overload supplies two
                    ' rule lists. When it returns True, a single calculation serves both result
                    ' sets.
                    If isQDDERule Then
                        arrRule = Nothing
                        Dim arrQdRule As ArrayList = Nothing
                        If GetUserDefineRule(CurType, CountType, arrRule, arrQdRule) Then
                            ' The returned value is the volume before the pile deduction, clamped
                            ' at zero. It becomes the base for the later zkkwhtt item, and
                            ' tfHeightValue is set equal to it.
                            bottomAreaValue = CalcJkkwVol(tfSolid, vol, lineInfo, tfHeight, stander, arrRule, tfInterCat, tfDedSet, CountResult, colTf3DCheckId, crossTFSolids, CountType)
                            tfHeightValue = bottomAreaValue
                            colJKKW3DCheckId = colTf3DCheckId
                            crossJKKWSolids = crossTFSolids
                            CountStanderResult.Add(CountResult, CountType)
                            CountHalfWallStanderResult.Add(CountResult, CountType)
                        Else
                            ' The rule lists differ, so the element is calculated twice. The
                            ' standard figure goes to bottomAreaValue and CountResult, and the
                            ' arrQdRule figure goes to tfHeightValue and CountHalfWallResult, each
                            ' with its own check-id collection and cross solids.
                            bottomAreaValue = CalcJkkwVol(tfSolid, vol, lineInfo, tfHeight, stander, arrRule, tfInterCat, tfDedSet, CountResult, colTf3DCheckId, crossTFSolids, CountType)
                            tfHeightValue = CalcJkkwVol(tfSolid, vol, lineInfo, tfHeight, stander, arrQdRule, tfInterCat, tfDedSet, CountHalfWallResult, colJKKW3DCheckId, crossJKKWSolids, CountType)
                            CountStanderResult.Add(CountResult, CountType)
                            CountHalfWallStanderResult.Add(CountHalfWallResult, CountType)
                        End If
                    Else
                        ' Without isQDDERule, the calculation is written inline here. It repeats
                        ' the logic of CalcJkkwVol, but it keeps the cross solids in the loop
                        ' variable crossTFSolids and the check ids in colCross.
                        arrRule = GetUserDefineRule(CurType, CountType)
                        Dim isRuleOnlyDedutionWall As Boolean = False
                        ' This flag starts True and is never cleared, so the cross volume is
                        ' always computed. The rule keys only choose whether
                        ' isRuleOnlyDedutionWall is set.
                        Dim isCalcTFCrossVolume As Boolean = True
                        Dim colRuleZJ As Collection = Nothing '需要扣减土方的柱基
                        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                            If arrRule.Contains(BaseGraphy.EnumName.zjgj) Then
                                colRuleZJ = colZJ
                            End If
                            ' When any of the four dgfk keys appears, GetTFCrossVolume receives
                            ' False for its flag argument instead of True.
                            If arrRule.Contains(BaseGraphy.EnumName.dgfk8A632) OrElse arrRule.Contains(BaseGraphy.EnumName.dgfk92C8) _
                                OrElse arrRule.Contains(BaseGraphy.EnumName.dgfk92CC) OrElse arrRule.Contains(BaseGraphy.EnumName.dgfk92DC) Then
                                isCalcTFCrossVolume = True
                                isRuleOnlyDedutionWall = True
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.项目特征QD) Then
                                isCalcTFCrossVolume = True
                            End If
                        End If
                        If isCalcTFCrossVolume Then
                            ' The check ids found here are kept in colTf3DCheckId so that the
                            ' zkkwhtt item can merge them into its own list later.
                            crossTFVol = GetTFCrossVolume(m_doc, m_app, tfSolid, tfInterCat, tfDedSet, Not isRuleOnlyDedutionWall, crossTFSolids, colCross)
                            colTf3DCheckId = colCross
                        End If
                        Dim zjCrossSolids As Solid() = Nothing
                        ' colRuleZJ stays Nothing unless the rule holds zjgj. The returned pile
                        ' volume is subtracted separately in the formula.
                        Dim interZjVol As Double = GetZJcrossVolume(tfSolid, colRuleZJ, crossTFSolids, zjCrossSolids)
                        ' Standard case example: lineInfo 2,000,000 and tfHeight 1500 give 2.0 ×
                        ' 1.5 = 3.0. A cross volume of 500,000,000 then removes 0.5, so
                        ' bottomAreaValue is 2.5, and a pile volume of 0.3 leaves a result of 2.2.
                        If stander Then
                            CountResult.formula = Qdd & CTDbl(lineInfo / 1000.0 / 1000.0) & "×" & CTDbl(tfHeight / 1000.0) & " - " & CTDbl(crossTFVol / 1000.0 / 1000.0 / 1000.0) & " - " & CTDbl(interZjVol)
                            ' bottomAreaValue keeps the value before the pile deduction. This
                            ' matches the value CalcJkkwVol returns, except that it is not clamped
                            ' at zero here.
                            bottomAreaValue = lineInfo / 1000.0 / 1000.0 * tfHeight / 1000.0 - crossTFVol / 1000.0 / 1000.0 / 1000.0
                            CountResult.result = bottomAreaValue - interZjVol
                        Else
                            CountResult.formula = Qdd & CTDbl(vol) & " - " & CTDbl(crossTFVol / 1000.0 / 1000.0 / 1000.0) & " - " & CTDbl(interZjVol)
                            bottomAreaValue = vol - crossTFVol / 1000.0 / 1000.0 / 1000.0
                            CountResult.result = bottomAreaValue - interZjVol
                        End If
                        ' Records the deduction check content for this item from the collected
                        ' element ids before the result is stored.
                        GetDedectionsCheckContent(curEle, colCross, MemoryProperDataClass.CurType, CountType, CountResult)
                        CountStanderResult.Add(CountResult, CountType)
                        CountHalfWallStanderResult.Add(CountResult, CountType)
                    End If
                Case BaseGraphy.EnumName.hckzkkwhtt, BaseGraphy.EnumName.zkkwhtt '基础梁混凝土体积按不同宽度放坡
                    ' The QDDE path mirrors the jkkw item. The half-wall run uses tfHeightValue,
                    ' crossJKKWSolids and colJKKW3DCheckId, which the jkkw item's second
                    ' calculation left behind.
                    If isQDDERule Then
                        arrRule = Nothing
                        Dim arrQdRule As ArrayList = Nothing
                        If GetUserDefineRule(CurType, CountType, arrRule, arrQdRule) Then
                            tfHeightAddedValue = CalcJkkwHttVol(tfSolid, bottomAreaValue, arrRule, jzmjSolids, crossTFSolids, colTf3DCheckId, CountResult, CountType)
                            halfTfHeightAddedValue = tfHeightAddedValue
                            CountStanderResult.Add(CountResult, CountType)
                            CountHalfWallStanderResult.Add(CountResult, CountType)
                        Else
                            tfHeightAddedValue = CalcJkkwHttVol(tfSolid, bottomAreaValue, arrRule, jzmjSolids, crossTFSolids, colTf3DCheckId, CountResult, CountType)
                            halfTfHeightAddedValue = CalcJkkwHttVol(tfSolid, tfHeightValue, arrQdRule, jzmjSolids, crossJKKWSolids, colJKKW3DCheckId, CountHalfWallResult, CountType)
                            CountStanderResult.Add(CountResult, CountType)
                            CountHalfWallStanderResult.Add(CountHalfWallResult, CountType)
                        End If
                    Else
                        ' Each rule key switches on one collection of intersecting elements.
                        ' Collections whose key is absent stay Nothing and contribute nothing to
                        ' the deduction.
                        arrRule = GetUserDefineRule(CurType, CountType)
                        Dim interZjVol As Double = 0.0
                        Dim colRuleMTWY As Collection = Nothing '扣减土方的墙体基础
                        Dim colRuleDlct As Collection = Nothing '扣减土方的独立承台
                        Dim colRuleJcl As Collection = Nothing '扣减土方的基础连梁
                        Dim colRulePole As Collection = Nothing '扣减土方的支墩
                        Dim colRuleDc As Collection = Nothing
                        Dim colRuleZm As Collection = Nothing
                        Dim colRuleWall As Collection = Nothing '扣减土方的墙实体
                        Dim colRuleTWall As Collection = Nothing
                        Dim colRuleQWall As Collection = Nothing
                        Dim colRuleKJZ As Collection = Nothing '扣减土方的框架柱
                        Dim colRuleQz As Collection = Nothing
                        Dim colRuleGirder As Collection = Nothing '扣减土方的梁
                        Dim colRuleLL As Collection = Nothing
                        Dim colRuleTQ As Collection = Nothing
                        Dim colRuleXjb As Collection = Nothing
                        Dim colRuleZD As Collection = Nothing '扣减土方的垫层、垫块
                        Dim colRuleJZMJ As Solid() = Nothing '扣减土方的建筑面积实体
                        Dim colRuleZJ As Collection = Nothing '需要扣减土方的柱基
                        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
                            If arrRule.Contains(BaseGraphy.EnumName.zjgj) Then
                                colRuleZJ = colZJ
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.wjkzddmjsy) Then
                                colRuleMTWY = colMtj
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.zdyjqxzj) Then
                                colRulePole = colPole
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.dlctzddmjsy) OrElse arrRule.Contains(BaseGraphy.EnumName.dlctkmyjmjdj) Then
                                colRuleDlct = colDLCT
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.jclzddmjsy) Then
                                colRuleJcl = colJCL
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.kjzzddmjsy) Then
                                colRuleKJZ = colKJZ
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.qzzddmjsy) Then
                                colRuleQz = colQZ
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.gz60B66) Then
                                colRuleGirder = colGirder
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.llzddmjsy) Then
                                colRuleLL = colLL
                            End If
                            ' The tqzddmjsy key enables colRuleTQ here, and at the later check it
                            ' also enables colRuleTWall. Elements in colTQ therefore also reach
                            ' the wall deduction through colRuleWall.
                            If arrRule.Contains(BaseGraphy.EnumName.tqzddmjsy) Then
                                colRuleTQ = colTQ
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.xjbzddmjsy) Then
                                colRuleXjb = colXJB
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.zjdgzcjszddmjsy) Then
                                colRuleDc = colDc
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.zjmjkmjsy7E226) Then
                                colRuleJZMJ = jzmjSolids
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.zmkmyjmj) Then
                                colRuleZm = colZm
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.tqzddmjsy) Then
                                colRuleTWall = colTWall
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.qmk8FBD) Then
                                colRuleQWall = colQWall
                            End If
                            If arrRule.Contains(BaseGraphy.EnumName.zdmjsy) Then
                                colRuleZD = colZD
                            End If
                            ' The element-wall and volume-wall selections go to AddTwoCollection,
                            ' and its output colRuleWall is used as the wall deduction.
                            AddTwoCollection(colRuleTWall, colRuleQWall, colRuleWall)
                        End If
                        ' Copies the check ids from the jkkw item into colCross, keyed by their
                        ' string form so that each id is added once.
                        For Each checkId As Integer In colTf3DCheckId
                            If Not colCross.Contains(CStr(checkId)) Then
                                colCross.Add(checkId, checkId.ToString())
                            End If
                        Next
                        Dim zjCrossSolids As Solid() = Nothing
                        ' The pile crossing solids returned here are passed to GetJKKWCrossVolume.
                        ' That removes them from the solid before the other categories are
                        ' measured.
                        interZjVol = GetZJcrossVolume(tfSolid, colRuleZJ, crossTFSolids, zjCrossSolids)
                        calcAllInfo = GetJKKWCrossVolume(tfSolid, zjCrossSolids, colRuleMTWY, colRuleDlct, colRuleKJZ, colRuleQz, colRuleGirder, colRuleLL, colRuleTQ, colRuleXjb, colRuleZD, colRulePole, Nothing, colRuleJcl, Nothing, colRuleDc, colRuleZm, colRuleJZMJ, colRuleWall, colCross, CountType)
                        CountResult.formula = Qdd & CTDbl(bottomAreaValue) & " - " & CTDbl(interZjVol) & " - " & CTDbl(calcAllInfo.interMtjVol) & " - " & CTDbl(calcAllInfo.interDlctVol) & " - " & CTDbl(calcAllInfo.interZDVol) & " - " & CTDbl(calcAllInfo.interJCLVol) & " - " & CTDbl(calcAllInfo.interKJZVol) & " - " & CTDbl(calcAllInfo.interQZVol) & " - " & CTDbl(calcAllInfo.interGirderVol) & " - " & CTDbl(calcAllInfo.interLLVol) & " - " & CTDbl(calcAllInfo.interTQVol) & " - " & CTDbl(calcAllInfo.interXJBVol) & " - " & CTDbl(calcAllInfo.interPoleVol) & " - " & CTDbl(calcAllInfo.interDcVol) & " - " & CTDbl(calcAllInfo.interZMVol) & " - " & CTDbl(calcAllInfo.interJZMJVol) & " - " & CTDbl(calcAllInfo.interWallVol)
                        ' Subtracts the pile volume and all fifteen category volumes from
                        ' bottomAreaValue. The result is not clamped, and it is later read by the
                        ' zkkwyjym item as tempWY.
                        tfHeightAddedValue = bottomAreaValue - interZjVol - calcAllInfo.interMtjVol - calcAllInfo.interDlctVol - calcAllInfo.interZDVol - calcAllInfo.interJCLVol - calcAllInfo.interPoleVol - calcAllInfo.interDcVol - calcAllInfo.interKJZVol - calcAllInfo.interQZVol - calcAllInfo.interGirderVol - calcAllInfo.interLLVol - calcAllInfo.interTQVol - calcAllInfo.interXJBVol - calcAllInfo.interZMVol - calcAllInfo.interJZMJVol - calcAllInfo.interWallVol
                        CountResult.result = tfHeightAddedValue
                        GetDedectionsCheckContent(curEle, colCross, MemoryProperDataClass.CurType, CountType, CountResult)
                        CountStanderResult.Add(CountResult, CountType)
                        CountHalfWallStanderResult.Add(CountResult, CountType)
                    End If
                ' This item has no branch body, so it adds nothing to either result collection.
                Case BaseGraphy.EnumName.zkkwkwtjr
                Case BaseGraphy.EnumName.zkkwyjym '基础梁砾石碎石运距
                    Dim colCalcStanderResult As New Collection
                    Dim colCalcHalfWallStanderResult As New Collection
                    ' tempWY captures the zkkwhtt result. Because of the order set in
                    ' OrderCountItem, it is computed before this item runs.
                    Dim tempWY As Double = tfHeightAddedValue
                    If isQDDERule Then
                        arrRule = Nothing
                        Dim arrQdRule As ArrayList = Nothing
                        GetUserDefineRule(CurType, CountType, arrRule, arrQdRule)

                        Dim colAdd As Collection = Nothing
                        Dim colHalfAdd As Collection = Nothing
                        ' GetItemAddValue returns flat collections of pairs: the value sits at odd
                        ' positions and its key at the following even position.
                        GetItemAddValue(MemoryProperDataClass.CurType, CountType, 运距, colAdd, colHalfAdd)
                        Dim halftempRes As New Collection
                        If colAdd.Count > 0 Then
                            For i As Integer = 1 To colAdd.Count Step 2
                                ' Results are cached by added value. A repeated value reuses a
                                ' copy of the earlier result instead of calling CalcTFWY again,
                                ' and the copy is filed under the new key.
                                If halftempRes.Contains(colAdd(i)) Then
                                    CountHalfWallResult = halftempRes(colAdd(i)).Copy
                                    colCalcHalfWallStanderResult.Add(CountHalfWallResult.Copy, colAdd(i + 1))
                                Else
                                    Dim tempAddedValue As Double = colAdd(i)
                                    CalcTFWY(bottomAreaValue, tfHeightAddedValue, tempAddedValue, CountHalfWallResult)
                                    colCalcHalfWallStanderResult.Add(CountHalfWallResult.Copy, colAdd(i + 1))
                                    halftempRes.Add(CountHalfWallResult.Copy, colAdd(i))
                                End If
                            Next
                        End If
                        Dim tempRes As New Collection
                        If colHalfAdd.Count > 0 Then
                            For i As Integer = 1 To colHalfAdd.Count Step 2
                                If tempRes.Contains(colHalfAdd(i)) Then
                                    CountResult = tempRes(colHalfAdd(i)).Copy
                                    colCalcStanderResult.Add(CountResult.Copy, colHalfAdd(i + 1))
                                Else
                                    Dim tempAddedValue As Double = colHalfAdd(i)
                                    CalcTFWY(tfHeightValue, halfTfHeightAddedValue, tempAddedValue, CountResult)
                                    colCalcStanderResult.Add(CountResult.Copy, colHalfAdd(i + 1))
                                    tempRes.Add(CountResult.Copy, colHalfAdd(i))
                                End If
                            Next
                        End If
                        AddResult(CountStanderResult, CountHalfWallStanderResult, colCalcHalfWallStanderResult, colCalcStanderResult, CountType)
                    Else

                        Dim addedValue As Double = 0.0
                        ' Both collections hold value/key pairs, read two entries at a time.
                        Dim colAdd As Collection = GetQDAddValue(MemoryProperDataClass.CurType, CountType, 运距)
                        Dim half_addedValue As Double = 0.0
                        Dim half_colAdd As Collection = GetItemAddValue(MemoryProperDataClass.CurType, CountType, 运距)
                        If colAdd.Count > 0 Then
                            For i As Integer = 1 To colAdd.Count Step 2
                                addedValue = colAdd(i)
                                CountResult.formula = ""
                                CountResult.result = 0.0
                                ' A value of zero or less leaves an empty formula and a result of
                                ' 0. For example, vol 10, tempWY 6 and addedValue 2 give 10 − 3 =
                                ' 7, and any negative result is reset to 0.
                                If addedValue > 0 Then
                                    CountResult.formula = Qdd & CTDbl(vol) & " - " & CTDbl(tempWY) & " / " & CTDbl(addedValue)
                                    CountResult.result = vol - (tempWY / addedValue)
                                    If CountResult.result < 0 Then
                                        CountResult.formula = ""
                                        CountResult.result = 0.0
                                    End If
                                End If
                                ' A copy is stored because CountResult is reused and overwritten
                                ' on the next pair.
                                colCalcStanderResult.Add(CountResult.Copy, colAdd(i + 1))
                            Next
                        End If
                        If half_colAdd.Count > 0 Then
                            For i As Integer = 1 To half_colAdd.Count Step 2
                                half_addedValue = half_colAdd(i)
                                CountHalfWallResult.formula = ""
                                CountHalfWallResult.result = 0.0
                                If half_addedValue > 0 Then
                                    CountHalfWallResult.formula = Qdd & CTDbl(vol) & " - " & CTDbl(tempWY) & " / " & CTDbl(half_addedValue)
                                    CountHalfWallResult.result = vol - (tempWY / half_addedValue)
                                    If CountHalfWallResult.result < 0 Then
                                        CountHalfWallResult.formula = ""
                                        CountHalfWallResult.result = 0.0
                                    End If
                                End If
                                colCalcHalfWallStanderResult.Add(CountHalfWallResult.Copy, half_colAdd(i + 1))
                            Next
                        End If
                        ' The whole collection of per-key results is stored under CountType, so
                        ' this entry holds a nested collection rather than a single CalcResult.
                        CountStanderResult.Add(colCalcHalfWallStanderResult, CountType)
                        CountHalfWallStanderResult.Add(colCalcStanderResult, CountType)
                    End If
                Case Else
                    CountResult.formula = ""
                    CountResult.result = 0.0
            End Select
        Next
        ' Only the QDDE path passes the two result sets on for further processing, and it does so
        ' in this order: both item results, then the combined QD result, then the enterprise
        ' result.
        If isQDDERule Then
            GetItemResult(CountStanderResult, BaseGraphy.Mode.ZDYDE)
            GetItemResult(CountHalfWallStanderResult, BaseGraphy.Mode.ZDYQD)
            GetQDResult(CountStanderResult, CountHalfWallStanderResult)
            GetEnterpriseResult(CountHalfWallStanderResult)
        End If
    End Sub

    ''' <summary>
    ''' Returns a new collection headed by jkkw, zkkwhtt and zkkwyjym, followed by the remaining
    ''' requested items in their original order. Keys are deduplicated, which keeps the later keyed
    ''' Adds in CalcJKKW from clashing. An empty or Nothing input is left as it is.
    ''' </summary>
    Public Overrides Sub OrderCountItem(ByRef countItem As Collection)
        If countItem Is Nothing OrElse countItem.Count = 0 Then
            Exit Sub
        End If
        Dim newCountItem As New Collection
        ' The three fixed items are added even when countItem does not contain them, so CalcJKKW
        ' always runs them.
        newCountItem.Add(BaseGraphy.EnumName.jkkw, BaseGraphy.EnumName.jkkw)
        newCountItem.Add(BaseGraphy.EnumName.zkkwhtt, BaseGraphy.EnumName.zkkwhtt)
        newCountItem.Add(BaseGraphy.EnumName.zkkwyjym, BaseGraphy.EnumName.zkkwyjym)

        For Each str As String In countItem
            If Not newCountItem.Contains(str) Then
                newCountItem.Add(str, str)
            End If
        Next
        ' Replaces the caller's reference, because countItem is ByRef.
        countItem = newCountItem
    End Sub

    ''' <summary>
    ''' Lists the same class names that GetAllJKKWInterElems sorts into collections, apart from KJZ
    ''' and QZ.
    ''' </summary>
    Public Shared NeedSubClassNames As String() = {BaseGraphy.EleClassDefinedNameInStr.ZJ, BaseGraphy.EleClassDefinedNameInStr.QT, BaseGraphy.EleClassDefinedNameInStr.QTDGZC, BaseGraphy.EleClassDefinedNameInStr.TLQ,
                                                   BaseGraphy.EleClassDefinedNameInStr.KoJoinZ, BaseGraphy.EleClassDefinedNameInStr.ZDLCBK,
                                                   BaseGraphy.EleClassDefinedNameInStr.XJB, BaseGraphy.EleClassDefinedNameInStr.WJ, BaseGraphy.EleClassDefinedNameInStr.dlcth, BaseGraphy.EleClassDefinedNameInStr.JCL,
                                                   BaseGraphy.EleClassDefinedNameInStr.Gz, BaseGraphy.EleClassDefinedNameInStr.WMKJCL, BaseGraphy.EleClassDefinedNameInStr.TLHDJCL, BaseGraphy.EleClassDefinedNameInStr.LL,
                                                   BaseGraphy.EleClassDefinedNameInStr.TQ, BaseGraphy.EleClassDefinedNameInStr.TXQTM, BaseGraphy.EleClassDefinedNameInStr.WQ, BaseGraphy.EleClassDefinedNameInStr.ZQ,
                                                   BaseGraphy.EleClassDefinedNameInStr.ZJDGZC, BaseGraphy.EleClassDefinedNameInStr.Zm, BaseGraphy.EleClassDefinedNameInStr.ZD}

    ''' <summary>
    ''' 获取基础梁相交的实体包括 体积基础，独立基础，基础，筏板基础，基础梁，柱，梁，板，砼墙
    ''' </summary>
    Private Sub GetAllJKKWInterElems(doc As Document, jkkw As Element)
        ' Searches by bounding box. Each hit is then sorted purely by its component class name.
        Dim lstElem As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, jkkw, False, False, False)
        If lstElem Is Nothing Then
            Return
        End If

        For Each elem In lstElem
            ' Skips the element itself so that its own volume is never treated as an overlap.
            If elem.Id.IntegerValue = jkkw.Id.IntegerValue Then
                Continue For
            End If
            ' A slab edge whose label is neither kpbwtbc nor qtbwtbc is skipped completely. A
            ' matching one is added to colSlabEdge and still goes through the class sorting below.
            If TypeOf elem Is SlabEdge Then
                Dim cpName As String = GetProperValue(elem, doc, Label)
                If cpName Is Nothing OrElse (cpName <> BaseGraphy.EleClassDefinedNameInStr.kpbwtbc AndAlso cpName <> BaseGraphy.EleClassDefinedNameInStr.qtbwtbc) Then
                    Continue For
                End If
                colSlabEdge.Add(elem)
            End If
            ' The class name, not the element type, decides the collection. A name that matches no
            ' case leaves the element in none of them.
            Dim strCpClass As String = MemoryProperDataClass.GetComponentClassName(elem, elem.Document, Label)
            Select Case strCpClass
                Case BaseGraphy.EleClassDefinedNameInStr.ZJ, BaseGraphy.EleClassDefinedNameInStr.QT, BaseGraphy.EleClassDefinedNameInStr.QTDGZC, BaseGraphy.EleClassDefinedNameInStr.TLQ
                    colZJ.Add(elem)
                Case BaseGraphy.EleClassDefinedNameInStr.KoJoinZ
                    colPole.Add(elem)
                ' Framing columns, and QZ below, go into their own collection and also into
                ' colPole. A rule that enables both would therefore measure them twice.
                Case BaseGraphy.EleClassDefinedNameInStr.KJZ
                    colKJZ.Add(elem)
                    colPole.Add(elem) '扣减支墩，共用一个三维校验方法
                Case BaseGraphy.EleClassDefinedNameInStr.QZ
                    colQZ.Add(elem)
                    colPole.Add(elem) '扣减支墩，共用一个三维校验方法
                Case BaseGraphy.EleClassDefinedNameInStr.XJB
                    colXJB.Add(elem)
                Case BaseGraphy.EleClassDefinedNameInStr.WJ
                    colMtj.Add(elem)
                Case BaseGraphy.EleClassDefinedNameInStr.dlcth
                    colDLCT.Add(elem)
                Case BaseGraphy.EleClassDefinedNameInStr.JCL
                    colJCL.Add(elem)
                Case BaseGraphy.EleClassDefinedNameInStr.Gz, BaseGraphy.EleClassDefinedNameInStr.WMKJCL, BaseGraphy.EleClassDefinedNameInStr.TLHDJCL
                    colGirder.Add(elem)
                Case BaseGraphy.EleClassDefinedNameInStr.LL
                    colLL.Add(elem)
                ' TQ and TXQTM go into three collections. This is how the tqzddmjsy key reaches
                ' them both as TQ and as walls.
                Case BaseGraphy.EleClassDefinedNameInStr.TQ, BaseGraphy.EleClassDefinedNameInStr.TXQTM
                    colWall.Add(elem)
                    colTWall.Add(elem)
                    colTQ.Add(elem)
                Case BaseGraphy.EleClassDefinedNameInStr.WQ, BaseGraphy.EleClassDefinedNameInStr.ZQ
                    colWall.Add(elem)
                    colQWall.Add(elem)
                Case BaseGraphy.EleClassDefinedNameInStr.ZJDGZC
                    colDc.Add(elem)
                Case BaseGraphy.EleClassDefinedNameInStr.Zm
                    colZm.Add(elem)
                Case BaseGraphy.EleClassDefinedNameInStr.ZD
                    colZD.Add(elem)
            End Select
        Next

    End Sub


    ''' <summary>
    ''' Computes the element's own volume less its overlaps and the pile overlap. It writes the
    ''' formula and the result into calcResult, replaces coltf3DCheckId with a new collection, and
    ''' returns the volume before the pile deduction, clamped at zero.
    ''' </summary>
    Public Overloads Function CalcJkkwVol(ByVal tfSolid As Solid, ByVal vol As Double, ByVal bottomArea As Double, ByVal tfHeight As Double,
        ByVal stander As Boolean, ByVal arrRule As ArrayList, ByVal tfInterCat As TFIntersectCategory, ByVal tfDedSet As TFDeductionSetting,
                                  ByRef calcResult As CptLib.CalcResult, ByRef coltf3DCheckId As Collection, ByVal crossTFSolids As Solid(), ByVal countItem As String)
        ' The caller's collection is replaced. The ids collected here are what the caller later
        ' passes on to the zkkwhtt calculation.
        coltf3DCheckId = New Collection
        Dim result As Double = 0
        Dim isRuleOnlyDedutionWall As Boolean = False

        Dim isCalcTFCrossVolume As Boolean = True

        Dim colRuleZJ As Collection = Nothing '需要扣减土方的柱基
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(BaseGraphy.EnumName.zjgj) Then
                colRuleZJ = colZJ
            End If
            If arrRule.Contains(BaseGraphy.EnumName.dgfk8A632) OrElse arrRule.Contains(BaseGraphy.EnumName.dgfk92C8) _
                OrElse arrRule.Contains(BaseGraphy.EnumName.dgfk92CC) OrElse arrRule.Contains(BaseGraphy.EnumName.dgfk92DC) Then
                isCalcTFCrossVolume = True
                isRuleOnlyDedutionWall = True
            End If

            If arrRule.Contains(BaseGraphy.EnumName.项目特征QD) Then
                isCalcTFCrossVolume = True
            End If
        End If

        Dim tfCrossSolidVol As Double = 0.0
        If isCalcTFCrossVolume Then
            ' The flag is always True at this point, so GetTFCrossVolume always runs. Its boolean
            ' argument is False when any dgfk key is present.
            tfCrossSolidVol = GetTFCrossVolume(m_doc, m_app, tfSolid, tfInterCat, tfDedSet, Not isRuleOnlyDedutionWall, crossTFSolids, coltf3DCheckId)
        End If

        Dim zjCrossSolids As Solid() = Nothing
        Dim interZjVol As Double = GetZJcrossVolume(tfSolid, colRuleZJ, crossTFSolids, zjCrossSolids)

        ' The standard case uses bottom area × height instead of the solid volume. For example,
        ' 3,000,000 × 1000 gives 3.0 m³ before deductions.
        If stander Then
            calcResult.formula = Qdd & CTDbl((bottomArea / 1000.0 / 1000.0)) & "×" & CTDbl((tfHeight / 1000.0)) & " - " & CTDbl(tfCrossSolidVol / 1000.0 / 1000.0 / 1000.0) & " - " & CTDbl(interZjVol)
            result = bottomArea / 1000.0 / 1000.0 * tfHeight / 1000.0 - (tfCrossSolidVol / 1000.0 / 1000.0 / 1000.0)
            calcResult.result = result - interZjVol
        Else
            calcResult.formula = Qdd & CTDbl(vol) & " - " & CTDbl(tfCrossSolidVol / 1000.0 / 1000.0 / 1000.0) & " - " & CTDbl(interZjVol)
            result = vol - (tfCrossSolidVol / 1000.0 / 1000.0 / 1000.0)
            calcResult.result = result - interZjVol
        End If

        ' Only the returned value is clamped. calcResult.result can still be negative once the
        ' pile volume is subtracted.
        If result < 0 Then
            result = 0.0
        End If
        GetDedectionsCheckContent(curEle, coltf3DCheckId, MemoryProperDataClass.CurType, countItem, calcResult)
        Return result
    End Function

    ''' <summary>
    ''' Deducts the pile overlap and every rule-selected category overlap from calculaterKwVol. It
    ''' writes the formula and the result, and returns the unclamped value. colTf3DCheckId is only
    ''' read.
    ''' </summary>
    Public Function CalcJkkwHttVol(ByVal tfSolid As Solid, ByVal calculaterKwVol As Double, ByVal arrRule As ArrayList, ByVal jzmjSolids As Solid(),
                                   ByVal crossTFSolids As Solid(), ByVal colTf3DCheckId As Collection, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String) As Double

        Dim colTf3DCheckIdResult As New Collection
        ' Copies the incoming ids into a new keyed collection, removing duplicates.
        ' GetJKKWCrossVolume then adds to this copy, not to the caller's collection.
        For Each item As Integer In colTf3DCheckId
            If Not colTf3DCheckIdResult.Contains(CStr(item)) Then
                colTf3DCheckIdResult.Add(item, item.ToString())
            End If
        Next
        Dim interZjVol As Double = 0
        Dim calValue As Double = 0.0

        Dim colRuleMTWY As Collection = Nothing '扣减土方的墙体基础，独立承台，板边缘工况1
        Dim colRulePole As Collection = Nothing '扣减土方的支墩
        Dim colRuleDlct As Collection = Nothing '扣减土方的独立承台
        Dim colRuleJcl As Collection = Nothing '扣减土方的基础连梁
        Dim colRuleZD As Collection = Nothing '扣减土方的垫层、垫块
        Dim colRuleZJ As Collection = Nothing '需要扣减土方的柱基
        Dim colRuleKJZ As Collection = Nothing '扣减土方的框架柱
        Dim colRuleQz As Collection = Nothing
        Dim colRuleGirder As Collection = Nothing '扣减土方的梁
        Dim colRuleLL As Collection = Nothing
        Dim colRuleTQ As Collection = Nothing
        Dim colRuleXjb As Collection = Nothing
        Dim colRuleZm As Collection = Nothing
        Dim colRuleDc As Collection = Nothing
        Dim colRuleJZMJ As Solid() = Nothing '扣减土方的建筑面积实体
        Dim colRuleWall As Collection = Nothing '扣减土方的墙实体
        Dim colRuleTWall As Collection = Nothing
        Dim colRuleQWall As Collection = Nothing
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(BaseGraphy.EnumName.zjgj) Then
                colRuleZJ = colZJ
            End If
            If arrRule.Contains(BaseGraphy.EnumName.wjkzddmjsy) Then
                colRuleMTWY = colMtj
                ' colRuleMTWY refers to the same Collection object as colMtj, so whatever
                ' AddTwoCollection does to it applies to colMtj as well.
                AddTwoCollection(Nothing, colSlabEdge, colRuleMTWY)
            End If
            If arrRule.Contains(BaseGraphy.EnumName.zdyjqxzj) Then
                colRulePole = colPole
            End If
            If arrRule.Contains(BaseGraphy.EnumName.dlctzddmjsy) OrElse arrRule.Contains(BaseGraphy.EnumName.dlctkmyjmjdj) Then
                colRuleDlct = colDLCT
            End If
            If arrRule.Contains(BaseGraphy.EnumName.jclzddmjsy) Then
                colRuleJcl = colJCL
            End If
            If arrRule.Contains(BaseGraphy.EnumName.kjzzddmjsy) Then
                colRuleKJZ = colKJZ
            End If
            If arrRule.Contains(BaseGraphy.EnumName.qzzddmjsy) Then
                colRuleQz = colQZ
            End If
            If arrRule.Contains(BaseGraphy.EnumName.gz60B66) Then
                colRuleGirder = colGirder
            End If
            If arrRule.Contains(BaseGraphy.EnumName.llzddmjsy) Then
                colRuleLL = colLL
            End If
            If arrRule.Contains(BaseGraphy.EnumName.tqzddmjsy) Then
                colRuleTQ = colTQ
            End If
            If arrRule.Contains(BaseGraphy.EnumName.xjbzddmjsy) Then
                colRuleXjb = colXJB
            End If
            If arrRule.Contains(BaseGraphy.EnumName.zjdgzcjszddmjsy) Then
                colRuleDc = colDc
            End If
            If arrRule.Contains(BaseGraphy.EnumName.zjmjkmjsy7E226) Then
                colRuleJZMJ = jzmjSolids
            End If
            If arrRule.Contains(BaseGraphy.EnumName.zmkmyjmj) Then
                colRuleZm = colZm
            End If
            If arrRule.Contains(BaseGraphy.EnumName.tqzddmjsy) Then
                colRuleTWall = colTWall
            End If
            If arrRule.Contains(BaseGraphy.EnumName.qmk8FBD) Then
                colRuleQWall = colQWall
            End If
            If arrRule.Contains(BaseGraphy.EnumName.zdmjsy) Then
                colRuleZD = colZD
            End If
            AddTwoCollection(colRuleTWall, colRuleQWall, colRuleWall)
        End If

        '基础梁与桩有相交的工况
        Dim zjCrossSolids As Solid() = Nothing
        ' Example: a base of 5.0 with a pile overlap of 0.4 and a wall overlap of 0.6 gives 4.0,
        ' provided the other categories are zero or not selected.
        interZjVol = GetZJcrossVolume(tfSolid, colRuleZJ, crossTFSolids, zjCrossSolids)
        Dim info As VolumeModuleInfo = GetJKKWCrossVolume(tfSolid, zjCrossSolids, colRuleMTWY, colRuleDlct, colRuleKJZ, colRuleQz, colRuleGirder, colRuleLL, colRuleTQ, colRuleXjb, colRuleZD, colRulePole, Nothing, colRuleJcl, Nothing, colRuleDc, colRuleZm, colRuleJZMJ, colRuleWall, colTf3DCheckIdResult, countItem)

        calcResult.formula = Qdd & CTDbl(calculaterKwVol) & " - " & CTDbl(interZjVol) & " - " & CTDbl(info.interMtjVol) & " - " & CTDbl(info.interDlctVol) & " - " & CTDbl(info.interZDVol) & " - " & CTDbl(info.interJCLVol) & " - " & CTDbl(info.interKJZVol) & " - " & CTDbl(info.interQZVol) & " - " & CTDbl(info.interGirderVol) & " - " & CTDbl(info.interLLVol) & " - " & CTDbl(info.interTQVol) & " - " & CTDbl(info.interXJBVol) & " - " & CTDbl(info.interPoleVol) & " - " & CTDbl(info.interDcVol) & " - " & CTDbl(info.interZMVol) & " - " & CTDbl(info.interJZMJVol) & " - " & CTDbl(info.interWallVol)
        calValue = calculaterKwVol - interZjVol - info.interMtjVol - info.interDlctVol - info.interZDVol - info.interJCLVol - info.interPoleVol - info.interDcVol - info.interKJZVol - info.interQZVol - info.interGirderVol - info.interLLVol - info.interTQVol - info.interXJBVol - info.interZMVol - info.interJZMJVol - info.interWallVol

        calcResult.result = calValue
        GetDedectionsCheckContent(curEle, colTf3DCheckIdResult, MemoryProperDataClass.CurType, countItem, calcResult)
        Return calValue
    End Function

    ''' <summary>
    ''' 扣减体积基础和砼地梁，不扣减放坡量
    ''' </summary>
    Public Function GetJKKWCrossVolume(ByVal curTFSolid As Solid, ByVal crossTFSolids As Solid(), ByVal colCrossMtj As Collection, ByVal colCrossDLJC As Collection, ByVal colCrossKJZ As Collection, ByVal colCrossQZ As Collection, ByVal colCrossGirder As Collection, ByVal colCrossLL As Collection, ByVal colCrossTQ As Collection, ByVal colCrossXJB As Collection, ByVal colCrossZD As Collection, ByVal colCrossPole As Collection, ByVal colCrossJSJ As Collection, ByVal colCrossJcl As Collection, ByVal colCrossTXJC As Collection, ByVal colCrossDc As Collection, ByVal colCrossZM As Collection, ByVal JZMJSolids As Solid(), ByVal colCrossWall As Collection, ByRef col3DCheckId As Collection, ByVal CalcItem As String) As VolumeModuleInfo
        ' Works on a copy of the solid from which each crossing solid has been subtracted, so pile
        ' overlaps are not counted again in the other categories. Each category's intersection
        ' volume is divided by 1000³ and stored in its own field. Nothing collections contribute
        ' through whatever GetIntersectVolume1 returns for them.
        Dim vol As New VolumeModuleInfo
        If curTFSolid Is Nothing Then
            Return vol
        End If
        Dim tempSolid As Solid = curTFSolid
        Dim errInfo As New Collection
        ' A difference that returns Nothing leaves the previous solid unchanged, and the loop
        ' carries on with the next crossing solid.
        If crossTFSolids IsNot Nothing AndAlso crossTFSolids.Length > 0 Then
            For Each intersldTF As Solid In crossTFSolids
                Dim diffSolid As Solid = Intersect.GetDifferenceSolid(tempSolid, intersldTF)
                If diffSolid IsNot Nothing Then
                    tempSolid = diffSolid
                End If
            Next
        End If
        ' Every category is measured against the same reduced solid. Overlapping categories, such
        ' as columns that are also in the pole collection, are measured independently each time.
        vol.interMtjVol += GetIntersectVolume1(colCrossMtj, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0  '墙体基础
        vol.interDlctVol += GetIntersectVolume1(colCrossDLJC, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0 '独立承台
        vol.interZDVol += GetIntersectVolume1(colCrossZD, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        vol.interJsjVol += GetIntersectVolume1(colCrossJSJ, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        vol.interJCLVol += GetIntersectVolume1(colCrossJcl, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        vol.interTXJCVol += GetIntersectVolume1(colCrossTXJC, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        vol.interDcVol += GetIntersectVolume(colCrossDc, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        vol.interZMVol += GetIntersectVolume1(colCrossZM, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        ' Building-area solids are passed as an array and have no element ids, so this call adds
        ' nothing to col3DCheckId.
        vol.interJZMJVol += GetIntersectVolume(JZMJSolids, tempSolid, errInfo, False) / 1000.0 / 1000.0 / 1000.0
        vol.interPoleVol += GetIntersectVolume1(colCrossPole, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        vol.interKJZVol += GetIntersectVolume1(colCrossKJZ, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        vol.interQZVol += GetIntersectVolume1(colCrossQZ, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        vol.interGirderVol += GetIntersectVolume1(colCrossGirder, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        vol.interLLVol += GetIntersectVolume1(colCrossLL, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        vol.interTQVol += GetIntersectVolume1(colCrossTQ, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        vol.interXJBVol += GetIntersectVolume1(colCrossXJB, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0
        vol.interWallVol += GetIntersectVolume1(colCrossWall, tempSolid, errInfo, col3DCheckId, False) / 1000.0 / 1000.0 / 1000.0 '扣墙
        ' The geometry errors gathered for all categories are reported together for this element
        ' and count item.
        AddErrorInfo(curEle, errInfo, CalcItem)
        Return vol
    End Function

    '获取基础梁的所有拉伸实体
    Private Function ConstructJZMJSolids(ByVal doc As Document, ByVal jkkw As Element) As Solid()
        ' Returns Nothing when the element is Nothing, when no labelled filled region exists, or
        ' when none of them yields an extrusion.
        If jkkw Is Nothing Then
            Return Nothing
        End If
        ' Collects every filled region in the detail-component category, then keeps only those
        ' whose label equals jzmjtc.
        Dim lstFilledRegion As List(Of Element) = DirectCast(New FilteredElementCollector(doc).OfClass(GetType(FilledRegion)).OfCategory(BuiltInCategory.OST_DetailComponents).ToElements(), List(Of Element))
        If lstFilledRegion Is Nothing OrElse lstFilledRegion.Count = 0 Then
            Return Nothing
        End If
        Dim lstJzmjFilledRegion As New List(Of Element)

        For Each filledRegion In lstFilledRegion
            If GetProperValue(filledRegion, doc, Label) = BaseGraphy.EleClassDefinedNameInStr.jzmjtc Then
                lstJzmjFilledRegion.Add(filledRegion)
            End If
        Next
        If lstJzmjFilledRegion.Count = 0 Then
            Return Nothing
        End If
        Dim jkkwZ As Double = 0.0
        ' The extrusion depth is measured to the bottom of this bounding box. If no box is
        ' returned, jkkwZ stays 0.
        Dim bndbox As BoundingBoxXYZ = jkkw.BoundingBox(DirectCast(doc.GetElement(jkkw.OwnerViewId), View))
        If bndbox IsNot Nothing Then
            jkkwZ = bndbox.Min.Z
        End If
        Dim resSolids As Solid() = Nothing
        Dim curJzmjSolid As Solid = Nothing
        Dim JZMJExtrudeSolid As Solid = Nothing
        ' Each region adds at most one solid: the extrusion of the first face whose normal at the
        ' face centre points straight up or straight down.
        For Each jzmjSolid As Element In lstJzmjFilledRegion
            curJzmjSolid = CalcGeometry3D.ExtraSolid1(jzmjSolid)
            If curJzmjSolid Is Nothing OrElse curJzmjSolid.Faces.Size = 0 Then
                Continue For
            End If
            For Each face As Face In curJzmjSolid.Faces
                If Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse
                                Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    Dim tempCurves As CurveArray = CalcGeometry3D.GetFaceEdgesToCurveArray(face)
                    Dim tempCurveLoop As New CurveLoop
                    Dim tempCurveLoopZValue As Double = 0
                    For Each curve As Curve In tempCurves
                        tempCurveLoop.Append(curve)
                        ' The loop height is taken from the start point of the last curve,
                        ' assuming a horizontal face where every edge lies at the same Z.
                        tempCurveLoopZValue = curve.GetEndPoint(0).Z
                    Next
                    Dim lstcurveloop As New List(Of CurveLoop)
                    lstcurveloop.Add(tempCurveLoop)
                    Try
                        ' Extrudes downward by the absolute height difference. A face at Z 10 with
                        ' jkkwZ 4 gives a depth of 6. An extrusion that fails raises an exception,
                        ' which is caught, and the region adds nothing.
                        JZMJExtrudeSolid = GeometryCreationUtilities.CreateExtrusionGeometry(DirectCast(lstcurveloop, IList(Of CurveLoop)), XYZ.BasisZ.Negate(), Math.Abs(tempCurveLoopZValue - jkkwZ))
                        If JZMJExtrudeSolid IsNot Nothing Then
                            ' The array grows by one slot for each solid, so it is still Nothing
                            ' when no extrusion succeeds.
                            If resSolids Is Nothing Then
                                ReDim resSolids(0)
                            Else
                                ReDim Preserve resSolids(resSolids.Length)
                            End If
                            resSolids(resSolids.Length - 1) = JZMJExtrudeSolid
                        End If
                    Catch ex As Exception
                    End Try
                    ' Only the first horizontal face of each region is tried, even when its
                    ' extrusion failed.
                    Exit For
                End If
            Next
        Next
        Return resSolids
    End Function

End Class
