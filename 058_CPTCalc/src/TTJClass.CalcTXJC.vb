' Computes the quantity results for the current foundation element curEle and files them per
' classification key. The first part gathers the geometry once: the intersect curve and its
' length, the cut solid, cushion layers, piles, the waterproofing element and its solids, and the
' module faces. A single loop then walks the keys from GetClassnameCount and, for each key, fills
' a CalcResult pair and adds it to checkCalcResultColl and checkCalcRuleColl. Several keys pass
' values to later keys through shared locals, so the order of the keys matters. Only when
' isQDDERule is set are both collections turned into final results at the end.
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports ProjectXmlAndImge
Imports RevitLib

Partial Public Class TTJClass
    Inherits BasicClass

    ''' <summary>
    ''' 探头基础计算
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcTXJC()

        '获取基础的交线，并计算交线长度
        Dim TxjcCurve As Curve = Nothing
        ' TxjcCurve starts as Nothing and is passed in beside curEle, and it is later tested for
        ' Arc, so this call is expected to fill it as well as return the length. TxjcLen feeds the
        ' characteristic text and every length and volume routine below. TxjcCurve alone decides
        ' whether BGC_Arc is computed.
        Dim TxjcLen As Double = GetTXJXLength(curEle, TxjcCurve)

        '通过选择集一 或 用户定义的相交的方式 剪切构件 得到的体积
        Dim jcSolid As Solid = Nothing

        ' The area comes back as the return value, and jcSolid is filled through the argument
        ' list. The same jcSolid is handed unchanged to the volume, area, bottom-area and
        ' pile-area routines in the loop, including when it is still Nothing.
        Dim txjcCutArea As Double = GetCuttingFaceArea(m_doc, curEle, jcSolid)
        Dim txjcCutVol As Double = 0
        ' Revit reports solid volume in cubic feet, so multiplying by 0.3048 three times gives
        ' cubic metres. For example, 10 ft³ × 0.0283168 = 0.283 m³. Without a cut solid the volume
        ' stays 0 and Volume is never read on Nothing.
        If Not jcSolid Is Nothing Then
            txjcCutVol = jcSolid.Volume * 0.3048 * 0.3048 * 0.3048
        End If

        '获取基础的垫层厚
        Dim dcThickness As Double = 0
        '获取基础的垫层(支持多个) add 2017.11.15
        Dim dcCollection As Collection = Nothing
        ' dcThickness and dcCollection are both filled through the argument list. dcCollection can
        ' stay Nothing, so every later use checks it for Nothing and for Count before reading
        ' dcCollection(1). VB Collection indexing starts at 1.
        GetFoundationDcParam(curEle, dcThickness, dcCollection)

        '获取基础的桩
        Dim jcZmNum As Integer = 0
        Dim jcZmVol As Double = 0

        Dim jcZmCollection As Collection = Nothing

        ' Fills the pile count, total pile volume and pile element collection. The fourth argument
        ' is passed as Nothing. Later, jcZmNum = 0 sends BZM and BZzctj to the description-only
        ' entry, while jcZmCollection and jcZmVol go to CalcTxjcZmVol.
        GetFoundationZMParam(curEle, jcZmNum, jcZmVol, Nothing, jcZmCollection)

        '桩承台的体积
        Dim jcZmcdSolid As Solid = GetTXJCZMSolid(jcZmCollection)

        '获取基础与柱子相交获取面积
        Dim jcZmFaceCollection As Collection = Nothing

        '获取基础与柱子相交体积
        GetIntersectZm(curEle, colZM2, jcZmFaceCollection)

        '获取基础的防水卷材
        Dim jcTFThickness As Single = 0
        Dim jcTFArea As Double = 0
        Dim jcTFEle As Element = Nothing

        ' Fills the waterproofing thickness, area and element. Whether jcTFEle is Nothing is the
        ' test each waterproofing key in the loop (BFSJHTTTJ through BTFTJBTHTJ) uses to choose
        ' between a real calculation and the fallback entry.
        GetFoundationTfParam(curEle, jcTFThickness, jcTFArea, jcTFEle)

        '获取基础的防水卷材的模型中高度  参与计算面积 或 体积 (一面上翻 )
        Dim jcTfModuleHeight As Integer = 0

        ' The height and IsVarySlopTF are refreshed only when a waterproofing element exists.
        ' IsVarySlopTF is a class field rather than a local, so without an element it keeps
        ' whatever value it already held. jcTfModuleHeight then stays 0 and reaches the
        ' sloped-solid builders and the remark helpers as 0.
        If Not jcTFEle Is Nothing Then
            MemoryProperDataClass.GetComponentHeight(m_doc, jcTFEle, jcTfModuleHeight)

            ' 基础与防水卷材相交的体积 圈梁上反防水卷材,需要从层表中获取相交的状态
            IsVarySlopTF = IsArrangeFromUpperSurface(jcTFEle)
        End If

        ' GetIntersectTF runs even when jcTFEle is Nothing. The resulting category is passed to
        ' every waterproofing volume and area routine in the loop, both main and check.
        Dim jcTFIntersectCategory As TFIntersectCategory = Nothing

        ' 基础与防水卷材相交的体积 圈梁上反防水卷材,需要从层表中获取相交的状态
        GetIntersectTF(jcTFEle, jcTFIntersectCategory)

        '垫层需要判断是否为坡度垫层 2017.09.05
        Dim qdJCDcSolid As Solid = Nothing

        '判断是否为坡度垫层，如果是坡度垫层创建坡度垫层模型
        If Not dcCollection Is Nothing AndAlso dcCollection.Count = 1 Then
            ' With exactly one cushion layer, the sloped solid is built from that layer; with none
            ' or several layers it is built from the foundation element itself. A non-Nothing
            ' qdJCDcSolid later switches BFWMJ/BFSJMJ and BTFHDWFHTHJ/BFSHTTMJ from
            ' CalcDETFVol/CalcDEHTTVol to the sloped CalcQDTFVol/CalcQDHTTVol.
            qdJCDcSolid = CreateQDhttTFSolid(m_doc, m_app, dcCollection(1), jcTfModuleHeight)
        Else
            qdJCDcSolid = CreateQDhttTFSolid(m_doc, m_app, curEle, jcTfModuleHeight)
        End If

        ' tfSolid feeds IsStander, every CalcDETFVol/CalcDEHTTVol call, and the description
        ' entries of the waterproofing volume keys.
        Dim tfSolid As Solid = CreateTFSolid(m_doc, m_app, jcTFEle)

        ' These four arrays receive solids from the waterproofing routines. tfUnionSolid (main)
        ' and dcTopUnionSolid (check) come from the volume keys. httTFUnionSolid (main) and
        ' tfExceptSolid (check) come from the area keys. The dependent HTT keys read them back
        ' later.
        Dim tfUnionSolid As Solid() = Nothing '防水卷材的工程量
        Dim httTFUnionSolid As Solid() = Nothing
        Dim dcTopUnionSolid As Solid() = Nothing
        Dim tfExceptSolid() As Solid = Nothing
        Dim zdyDeduction As TFDeductionSetting = Nothing '基础扣默认体积设置项
        SetTFDeduction(zdyDeduction)

        ' These are the collection counterparts of the four arrays. They start as empty New
        ' Collections rather than Nothing, so a consumer key that runs before its producer still
        ' receives an empty collection.
        Dim tfUnionSolidColl As New Collection '泛型集合 add 2017.12.14
        Dim tfExceptSolidColl As New Collection '泛型集合 add 2017.12.14
        Dim httTFUnionSolidColl As New Collection
        Dim flashingExceptSolidColl As New Collection

        ' IsStander reports whether tfSolid has a standard thickness and returns that thickness
        ' through stdThickness. Both values are used only by CalcDETFVol.
        Dim IsStandard As Boolean = False
        Dim stdThickness As Double = 0
        IsStandard = IsStander(tfSolid, stdThickness)

        ' Cushion-layer state is filled only when at least one layer exists. Otherwise every value
        ' stays Nothing or 0 and the layer keys take their no-layer branches. Only
        ' GetDCModuleFace, on the single-layer path, receives zmxs; every other path leaves it at
        ' 0.
        Dim dcSolid As Solid = Nothing
        Dim dcJCIntersectJCFaces As Collection = Nothing
        Dim dcModuleIntersectJCFaces As FaceArray = Nothing
        Dim dcArea As Double = 0
        Dim zmxs As Double = 0
        Dim dcModuleSolid As Solid = Nothing '所选构件和其他基础垫层的拼接物体

        If Not dcCollection Is Nothing AndAlso dcCollection.Count > 0 Then
            '获取拼接物体
            GetIntersectDc(dcCollection, dcJCIntersectJCFaces)
            ' dcArea is computed from all layers. dcSolid is built by GetUnionSolid from the first
            ' layer together with the whole collection, and it feeds the BTCM/BDCTJ volume and
            ' description.
            dcArea = GetDcArea(dcCollection)
            dcSolid = Intersect.GetUnionSolid(dcCollection(1), dcCollection)
            ' A single layer gets its own module solid from CreateDCSolid. Several layers use the
            ' union solid directly, so dcModuleSolid and dcModuleIntersectJCFaces are set on every
            ' path inside this If.
            If dcCollection.Count = 1 Then
                '返回坡度垫层用于计算侧面积 仅在派生交线的时候才进行处理 剪切构件的选择集不处理

                dcModuleSolid = CreateDCSolid(m_doc, m_app, dcCollection(1), dcThickness)
                ' If CreateDCSolid cannot build a solid, the union solid stands in and
                ' GetNeedCalcModuleFace picks its faces, leaving zmxs at 0. Only the successful
                ' path calls GetDCModuleFace, which also receives dcArea and zmxs.
                If dcModuleSolid Is Nothing Then        'add 2018.03.23
                    dcModuleSolid = dcSolid
                    dcModuleIntersectJCFaces = GetNeedCalcModuleFace(dcSolid)
                Else
                    dcModuleIntersectJCFaces = GetDCModuleFace(dcCollection(1), dcModuleSolid, dcArea, zmxs)
                End If

            Else
                ' With several layers, the module faces come from the union solid in the same way
                ' as the fallback above, and zmxs stays 0.
                dcModuleSolid = dcSolid        '  多垫层 根据测量规范基础底面积取消移出柱子空间的计算  2018.5.23
                dcModuleIntersectJCFaces = GetNeedCalcModuleFace(dcSolid)
            End If
        End If


        '获取扣除柱模型底面
        Dim jcxzmBottom As Face = Nothing
        '获取扣除的柱子的模型面
        Dim jcxzmSurround As FaceArray = Nothing


        '获取构件所扣除的构件的底面，和四周面
        Dim jcxGjmFaces As FaceArray = GetTXJCModuleFaces(m_doc, curEle, jcxzmBottom, jcxzmSurround)
        '基础的垫层
        Dim intersectDcSolids As Collection = FilterIntersectElement(curEle, colTXJC, True)
        '获取基础的垫层相交的体积
        Dim dcIntersectJCVolumes As Collection = GetVolumeIntersectTXJC(curEle, intersectDcSolids)

        Dim httzdyDeduction As HTTDeductionSetting = Nothing '防水构件扣默认体积设置项
        SetHTTDeduction(httzdyDeduction)


        ' These thicknesses start at -1, so if GetTQD does not set them, -1 is what reaches
        ' AddTQDCharacteristic and AddTQDRemark. The foundation's own values are read here with
        ' BTN; BTCM reads the first layer's values with BDC instead.
        Dim dcThickness1 As Integer = -1
        Dim dcThickness2 As Integer = -1
        Dim dcType As String = String.Empty
        Dim dcThickdes As String = ""
        GetTQD(curEle, BTN, dcThickness1, dcThickness2, dcType, dcThickdes)

        ' IsMs is applied to the type text from GetTQD. Its result goes into the characteristic
        ' and into the BTFWTJDKCGCL remark.
        Dim dcIsMs As Boolean = IsMs(dcType)

        ' These values are shared between keys. The jc* variables hold the main figures and the
        ' check* variables hold the check figures. The *IsCal flags are set by the waterproofing
        ' routines and passed on to the HTT routines. A consumer key visited before its producer
        ' reads the initial 0 or False.
        Dim jcTfVol As Double = 0
        Dim jcTfFwArea As Double = 0
        Dim jcTfVolIsCal As Boolean = False
        Dim jcTfAreaIsCal As Boolean = False
        Dim jcHttVol As Double = 0
        Dim jcHttArea As Double = 0
        Dim checkTfVol As Double = 0
        Dim checkTfFwArea As Double = 0
        Dim checkTfVolIsCal As Boolean = False
        Dim checkTfAreaIsCal As Boolean = False
        Dim checkHttVol As Double = 0
        Dim checkHttArea As Double = 0
        ' classNameItems is the set of keys the loop computes. OrderCountItem is applied to it
        ' before the loop, and the loop depends on producer keys (BFSJHTTTJ, BFWMJ, the HTT keys)
        ' coming before the keys that read their results.
        Dim classNameItems As Collection = GetClassnameCount(MemoryProperDataClass.CurType) '获取楼建分类及其数量
        OrderCountItem(classNameItems)
        ' Both collections are keyed by classNameKey. Collection.Add throws ArgumentException on a
        ' duplicate key, so each Case must add at most one entry per key to each collection. This
        ' is why early-exit branches that have already added end with Continue For.
        Dim checkCalcResultColl As New Collection    '校核的计算式子结果
        Dim checkCalcRuleColl As New Collection      '校核的依据结果

        ' Every GetUserDefineRule call in the loop uses this same type string.
        Dim clcType As String = MemoryProperDataClass.CurType
        Dim curCharacteristic As String = ""


        '特征
        AddCharacteristic(curEle, curCharacteristic)
        ' curCharacteristic is built up through the argument list in a fixed order: element data,
        ' the TQD thicknesses, the BHC length, then the annotation. The finished string is set on
        ' every CalcResult created in the loop.
        AddTQDCharacteristic(dcThickness1, dcThickness2, dcIsMs, dcThickdes, curCharacteristic)
        ' The length goes through CTDbl before being appended under BHC.
        AddCharacteristic(BHC, CTDbl(TxjcLen), curCharacteristic)
        AddAnnotation(curEle, curCharacteristic)

        ' The gated Cases are computed only for keys in this collection. BJMMJ, BTFWMJ/BHC,
        ' BTFWTJDKCGCL, BZzctj, BTCM, BDCTJ, BFSJHTTTJ/BFSJTJ and BFWMJ/BFSJMJ do not check it.
        Dim appliedCountColl As Collection = GetAppliedCountItem()

        For Each classNameKey As String In classNameItems

            ' A new deduction collection is made for each key and is filled only by
            ' GetDedectionsCheckContent.
            Dim checkcalcdes As New Collection          '每个细目的扣除项                2018.1.14
            ' ruleresult carries the main figure and ruleresult1 the check figure. Both start with
            ' the same characteristic, and GetRemark is called separately for each. Branches with
            ' no separate check value put ruleresult into both collections.
            Dim ruleresult As New CalcResult With {.characteristic = curCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, classNameKey)}

            Dim ruleresult1 As New CalcResult With {.characteristic = curCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, classNameKey)}  ''校核依据结果2018.1.26

            Select Case classNameKey

                Case BJMMJ     '截面面积 2017.12.4
                    ' The formula is only the CTDbl form of the cut area, not an expression, and
                    ' the result is the raw area.
                    ruleresult.formula = String.Format("{0}", CTDbl(txjcCutArea))
                    ruleresult.result = txjcCutArea
                    ' The deduction description is added to the result before it is filed, with no
                    ' further calculation for this key.
                    GetDedectionsCheckContent(curEle, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                    checkCalcResultColl.Add(ruleresult, classNameKey)
                    '校核依据
                    checkCalcRuleColl.Add(ruleresult, classNameKey)

                    '选类型扩展的项
                Case BTFWMJ, BHC
                    ' Outside isQDDERule this Case adds nothing, so BTFWMJ and BHC have no entry
                    ' in either collection in that mode.
                    If isQDDERule Then
                        Dim ruleLenUserDefin As ArrayList = Nothing
                        Dim checkruleLen As ArrayList = Nothing

                        ' When GetUserDefineRule returns True, one calculation with the first rule
                        ' list fills ruleresult, and that same object goes into both collections.
                        ' When it returns False, the second rule list is evaluated separately into
                        ' ruleresult1 so the rule collection holds its own figure. Every later key
                        ' repeats this pattern.
                        If GetUserDefineRule(clcType, classNameKey, ruleLenUserDefin, checkruleLen) Then       'add 2018.12.18

                            ' CalcTxjcLen gets the curve, its length and the layer intersection
                            ' volumes, and writes into the CalcResult passed to it.
                            CalcTxjcLen(TxjcCurve, TxjcLen, ruleLenUserDefin, dcIntersectJCVolumes, ruleresult, classNameKey)
                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            checkCalcRuleColl.Add(ruleresult, classNameKey)

                        Else

                            '计算长度
                            CalcTxjcLen(TxjcCurve, TxjcLen, ruleLenUserDefin, dcIntersectJCVolumes, ruleresult, classNameKey)

                            CalcTxjcLen(TxjcCurve, TxjcLen, checkruleLen, dcIntersectJCVolumes, ruleresult1, classNameKey)
                            '显示在界面上

                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            checkCalcRuleColl.Add(ruleresult1, classNameKey)

                        End If
                    End If
                    '计算体积的扩展项

                Case BTFWTJDKCGCL
                    ' The TQD remark is added to both results before any rule branch, so it is
                    ' kept whichever branch follows. Formula and result of the main figure are
                    ' then reset to empty and 0.
                    AddTQDRemark(dcThickness1, dcThickness2, dcIsMs, dcThickdes, ruleresult, ruleresult1)       '添加特殊的描述
                    ruleresult.formula = ""
                    ruleresult.result = 0
                    If isQDDERule Then
                        Dim ruleUserDefin As ArrayList = Nothing
                        Dim checkrule As ArrayList = Nothing

                        If GetUserDefineRule(clcType, classNameKey, ruleUserDefin, checkrule) Then       'add 2018.12.18

                            ' CalcTxjcVol gets the cut solid, its converted volume in m³, the cut
                            ' area and the curve length, so it can work from volume, area or
                            ' length.
                            CalcTxjcVol(jcSolid, txjcCutVol, txjcCutArea, TxjcLen, ruleUserDefin, dcIntersectJCVolumes, ruleresult, classNameKey)
                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            checkCalcRuleColl.Add(ruleresult, classNameKey)

                        Else
                            '计算体积
                            CalcTxjcVol(jcSolid, txjcCutVol, txjcCutArea, TxjcLen, ruleUserDefin, dcIntersectJCVolumes, ruleresult, classNameKey)

                            CalcTxjcVol(jcSolid, txjcCutVol, txjcCutArea, TxjcLen, checkrule, dcIntersectJCVolumes, ruleresult1, classNameKey)

                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            checkCalcRuleColl.Add(ruleresult1, classNameKey)

                        End If


                    Else

                        ' Without isQDDERule no volume is computed. The entry carries only the
                        ' deduction description and the reset formula and result.
                        GetDedectionsCheckContent(curEle, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                        checkCalcResultColl.Add(ruleresult, classNameKey)
                        '校核依据
                        checkCalcRuleColl.Add(ruleresult, classNameKey)
                    End If


                ' TypeOf ... Is Arc is False both for a straight curve and for Nothing. So unless
                ' the intersect curve is an arc and the key is applied, this Case adds no entry at
                ' all.
                Case BGC_Arc

                    '圆形基础，并且只有圆形基础才计算
                    If TypeOf TxjcCurve Is Arc AndAlso appliedCountColl.Contains(classNameKey) Then
                        ' The main figure starts empty and at 0 before CalcTxjcVol runs.
                        ruleresult.formula = ""
                        ruleresult.result = 0
                        If isQDDERule Then

                            Dim ruleUserDefin As ArrayList = Nothing
                            Dim checkrule As ArrayList = Nothing
                            If GetUserDefineRule(clcType, classNameKey, ruleUserDefin, checkrule) Then       'add 2018.12.18

                                CalcTxjcVol(jcSolid, txjcCutVol, txjcCutArea, TxjcLen, ruleUserDefin, dcIntersectJCVolumes, ruleresult, classNameKey)
                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                checkCalcRuleColl.Add(ruleresult, classNameKey)

                            Else

                                ' This is the same CalcTxjcVol call as for BTFWTJDKCGCL; the rule
                                ' list and classNameKey are what differ.
                                CalcTxjcVol(jcSolid, txjcCutVol, txjcCutArea, TxjcLen, ruleUserDefin, dcIntersectJCVolumes, ruleresult, classNameKey)
                                CalcTxjcVol(jcSolid, txjcCutVol, txjcCutArea, TxjcLen, checkrule, dcIntersectJCVolumes, ruleresult1, classNameKey)
                                checkCalcResultColl.Add(ruleresult, classNameKey)

                                checkCalcRuleColl.Add(ruleresult1, classNameKey)

                            End If
                        Else

                            GetDedectionsCheckContent(curEle, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            '校核依据
                            checkCalcRuleColl.Add(ruleresult, classNameKey)

                        End If

                        '如果是直线的话，会自动退出中心选类型项的计算
                    End If

                ' BTJK uses the same volume routine and fallback as BGC_Arc but has no arc check,
                ' only the appliedCountColl gate.
                Case BTJK

                    If appliedCountColl.Contains(classNameKey) Then
                        ruleresult.formula = ""
                        ruleresult.result = 0

                        If isQDDERule Then
                            Dim ruleUserDefin As ArrayList = Nothing
                            Dim checkrule As ArrayList = Nothing
                            If GetUserDefineRule(clcType, classNameKey, ruleUserDefin, checkrule) Then       'add 2018.12.18

                                CalcTxjcVol(jcSolid, txjcCutVol, txjcCutArea, TxjcLen, ruleUserDefin, dcIntersectJCVolumes, ruleresult, classNameKey)
                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                checkCalcRuleColl.Add(ruleresult, classNameKey)

                            Else

                                CalcTxjcVol(jcSolid, txjcCutVol, txjcCutArea, TxjcLen, ruleUserDefin, dcIntersectJCVolumes, ruleresult, classNameKey)
                                CalcTxjcVol(jcSolid, txjcCutVol, txjcCutArea, TxjcLen, checkrule, dcIntersectJCVolumes, ruleresult1, classNameKey)

                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                checkCalcRuleColl.Add(ruleresult1, classNameKey)

                            End If

                        Else

                            GetDedectionsCheckContent(curEle, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            '校核依据
                            checkCalcRuleColl.Add(ruleresult, classNameKey)

                        End If
                    End If


                ' BTFMJ sums the non-horizontal faces of the module faces from GetTXJCModuleFaces
                ' and passes that sum with the faces to CalcTxjcArea.
                Case BTFMJ '基础的面积


                    '计算基础的面积

                    If appliedCountColl.Contains(classNameKey) Then
                        '计算面积

                        Dim jcFaces As FaceArray = jcxGjmFaces
                        ' cutArea stays 0 when the face array is Nothing or empty, and the area
                        ' routines still run with that 0.
                        Dim cutArea As Double = 0
                        If Not jcFaces Is Nothing AndAlso jcFaces.Size > 0 Then
                            For Each jcModuleFace As Face In jcFaces


                                ' Only planar faces are tested, because a planar face has the same
                                ' normal everywhere, so sampling at UV(0.5, 0.5) is enough. A
                                ' normal Z within PRECISION of +1 or -1 marks a horizontal face,
                                ' which is skipped. Non-planar faces are always counted.
                                If TypeOf jcModuleFace Is PlanarFace Then
                                    Dim jcNormal As XYZ = jcModuleFace.ComputeNormal(New UV(0.5, 0.5))
                                    Dim jcValue As Double = jcNormal.Z
                                    ' 水平面积 不计算
                                    If Math.Abs(jcValue - 1) < PRECISION OrElse _
                                        Math.Abs(jcValue - (-1)) < PRECISION Then Continue For
                                End If

                                ' Face.Area is in square feet, and 0.3048² converts it to m². For
                                ' example, in a 2×2×1 ft block the top and bottom are skipped and
                                ' four 2 ft² sides remain: 8 ft² × 0.092903 = 0.743 m².
                                cutArea += jcModuleFace.Area * 0.3048 * 0.3048
                            Next
                        End If

                        If isQDDERule Then
                            Dim ruleAreaUserDefin As ArrayList = Nothing
                            Dim checkruleArea As ArrayList = Nothing
                            If GetUserDefineRule(clcType, classNameKey, ruleAreaUserDefin, checkruleArea) Then       'add 2018.12.18

                                ' CalcTxjcArea receives the faces, the column surround faces and
                                ' the side area already summed here.
                                CalcTxjcArea(jcSolid, jcFaces, jcxzmSurround, cutArea, ruleAreaUserDefin, ruleresult, classNameKey)
                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                checkCalcRuleColl.Add(ruleresult, classNameKey)

                            Else

                                CalcTxjcArea(jcSolid, jcFaces, jcxzmSurround, cutArea, ruleAreaUserDefin, ruleresult, classNameKey)

                                CalcTxjcArea(jcSolid, jcFaces, jcxzmSurround, cutArea, checkruleArea, ruleresult1, classNameKey)
                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                checkCalcRuleColl.Add(ruleresult1, classNameKey)

                            End If

                        Else

                            ' Here the description is built from the face array rather than from
                            ' the element.
                            GetDedectionsCheckContent(jcFaces, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            '校核依据
                            checkCalcRuleColl.Add(ruleresult, classNameKey)
                        End If
                    End If

                ' bLqj starts from the same side-face sum as BTFMJ and then adds the column bottom
                ' face explicitly, whatever its orientation.
                Case bLqj
                    If appliedCountColl.Contains(classNameKey) Then

                        Dim jcFaces As FaceArray = jcxGjmFaces
                        Dim cutArea As Double = 0
                        If Not jcFaces Is Nothing AndAlso jcFaces.Size > 0 Then
                            For Each jcModuleFace As Face In jcFaces


                                If TypeOf jcModuleFace Is PlanarFace Then
                                    Dim jcNormal As XYZ = jcModuleFace.ComputeNormal(New UV(0.5, 0.5))
                                    Dim jcValue As Double = jcNormal.Z
                                    ' 水平面积 不计算
                                    If Math.Abs(jcValue - 1) < PRECISION OrElse _
                                        Math.Abs(jcValue - (-1)) < PRECISION Then Continue For
                                End If

                                cutArea += jcModuleFace.Area * 0.3048 * 0.3048
                            Next
                        End If
                        ' jcFaces is the same FaceArray object as jcxGjmFaces, so the bottom
                        ' face appended here stays in it. Any later key in this loop that
                        ' reads jcxGjmFaces (BTFMJ, BZM) will see the extra face. The bottom
                        ' face is only added when both jcxGjmFaces and jcxzmBottom exist; the
                        ' side-face loop above accepts an empty array.
                        If Not jcFaces Is Nothing AndAlso Not jcxzmBottom Is Nothing Then
                            jcFaces.Append(jcxzmBottom)
                            ' For example, 8 ft² of sides plus a 4 ft² bottom gives 0.743 + 0.372
                            ' = 1.115 m² passed as cutArea.
                            cutArea += jcxzmBottom.Area * 0.3048 * 0.3048
                        End If
                        '柱基础
                        If isQDDERule Then
                            Dim ruleAreaUserDefin As ArrayList = Nothing
                            Dim checkruleArea As ArrayList = Nothing
                            If GetUserDefineRule(clcType, classNameKey, ruleAreaUserDefin, checkruleArea) Then       'add 2018.12.18

                                CalcTxjcArea(jcSolid, jcFaces, jcxzmSurround, cutArea, ruleAreaUserDefin, ruleresult, classNameKey)
                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                checkCalcRuleColl.Add(ruleresult, classNameKey)

                            Else

                                CalcTxjcArea(jcSolid, jcFaces, jcxzmSurround, cutArea, ruleAreaUserDefin, ruleresult, classNameKey)
                                CalcTxjcArea(jcSolid, jcFaces, jcxzmSurround, cutArea, checkruleArea, ruleresult1, classNameKey)
                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                checkCalcRuleColl.Add(ruleresult1, classNameKey)

                            End If

                        Else

                            GetDedectionsCheckContent(jcFaces, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            '校核依据
                            checkCalcRuleColl.Add(ruleresult, classNameKey)
                        End If
                    End If


                ' BZNBMJ works only from the cut solid and the column bottom face; no side faces
                ' are summed.
                Case BZNBMJ '桩内表面积

                    If appliedCountColl.Contains(classNameKey) Then

                        If isQDDERule Then
                            Dim ruleAreaUserDefin As ArrayList = Nothing
                            Dim checkruleArea As ArrayList = Nothing

                            If GetUserDefineRule(clcType, classNameKey, ruleAreaUserDefin, checkruleArea) Then       'add 2018.12.18

                                CalcTxjcBottomArea(jcSolid, jcxzmBottom, ruleAreaUserDefin, ruleresult, classNameKey)
                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                checkCalcRuleColl.Add(ruleresult, classNameKey)

                            Else

                                CalcTxjcBottomArea(jcSolid, jcxzmBottom, ruleAreaUserDefin, ruleresult, classNameKey)
                                CalcTxjcBottomArea(jcSolid, jcxzmBottom, checkruleArea, ruleresult1, classNameKey)
                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                checkCalcRuleColl.Add(ruleresult1, classNameKey)

                            End If

                        Else

                            ' Without isQDDERule the entry is added with no calculation and no
                            ' deduction description, so it keeps the values ruleresult was created
                            ' with.
                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            '校核依据
                            checkCalcRuleColl.Add(ruleresult, classNameKey)
                        End If
                    End If


                Case BZM


                    If appliedCountColl.Contains(classNameKey) Then

                        ' jcZmNum = 0 means GetFoundationZMParam found no piles, so only the
                        ' description entry is made.
                        If jcZmNum = 0 Then
                            GetDedectionsCheckContent(curEle, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            '校核依据
                            checkCalcRuleColl.Add(ruleresult, classNameKey)
                        Else
                            ' With piles, the side area is summed with the same horizontal-face
                            ' filter as BTFMJ. It is then passed to CalcTxjcZmArea together with
                            ' the pile intersection faces from GetIntersectZm.
                            Dim jcFaces As FaceArray = jcxGjmFaces
                            Dim cutArea As Double = 0
                            If Not jcFaces Is Nothing AndAlso jcFaces.Size > 0 Then

                                For Each jcModuleFace As Face In jcFaces


                                    If TypeOf jcModuleFace Is PlanarFace Then
                                        Dim jcNormal As XYZ = jcModuleFace.ComputeNormal(New UV(0.5, 0.5))
                                        Dim jcValue As Double = jcNormal.Z
                                        ' 水平面积 不计算
                                        If Math.Abs(jcValue - 1) < PRECISION OrElse _
                                            Math.Abs(jcValue - (-1)) < PRECISION Then Continue For
                                    End If

                                    cutArea += jcModuleFace.Area * 0.3048 * 0.3048
                                Next
                            End If

                            If isQDDERule Then
                                Dim ruleAreaUserDefin As ArrayList = Nothing
                                Dim checkruleArea As ArrayList = Nothing

                                If GetUserDefineRule(clcType, classNameKey, ruleAreaUserDefin, checkruleArea) Then       'add 2018.12.18

                                    '桩槽计算面积
                                    CalcTxjcZmArea(jcSolid, jcFaces, cutArea, ruleAreaUserDefin, jcZmFaceCollection, ruleresult, classNameKey)

                                    checkCalcResultColl.Add(ruleresult, classNameKey)
                                    checkCalcRuleColl.Add(ruleresult, classNameKey)

                                Else

                                    '桩槽计算面积
                                    CalcTxjcZmArea(jcSolid, jcFaces, cutArea, ruleAreaUserDefin, jcZmFaceCollection, ruleresult, classNameKey)
                                    ' The check run reuses the same cutArea and faces and differs
                                    ' only in the rule list and the target result.
                                    CalcTxjcZmArea(jcSolid, jcFaces, cutArea, checkruleArea, jcZmFaceCollection, ruleresult1, classNameKey)
                                    checkCalcResultColl.Add(ruleresult, classNameKey)

                                    checkCalcRuleColl.Add(ruleresult1, classNameKey)

                                End If

                            Else

                                GetDedectionsCheckContent(jcFaces, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                '校核依据
                                checkCalcRuleColl.Add(ruleresult, classNameKey)
                            End If
                        End If
                    End If

                ' BZzctj is not gated by appliedCountColl, so it gets an entry whenever the key is
                ' listed, with or without piles.
                Case BZzctj

                    '计算桩的体积

                    If jcZmNum = 0 Then
                        GetDedectionsCheckContent(curEle, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                        checkCalcResultColl.Add(ruleresult, classNameKey)
                        '校核依据
                        checkCalcRuleColl.Add(ruleresult, classNameKey)
                    Else
                        '计算体积
                        If isQDDERule Then
                            Dim ruleAreaUserDefin As ArrayList = Nothing
                            Dim checkruleArea As ArrayList = Nothing

                            If GetUserDefineRule(clcType, classNameKey, ruleAreaUserDefin, checkruleArea) Then       'add 2018.12.18

                                ' CalcTxjcZmVol works from the pile collection, the pile cap solid
                                ' from GetTXJCZMSolid and the summed pile volume.
                                CalcTxjcZmVol(jcZmCollection, jcZmcdSolid, jcZmVol, ruleAreaUserDefin, jcZmFaceCollection, ruleresult, classNameKey)
                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                checkCalcRuleColl.Add(ruleresult, classNameKey)

                            Else

                                CalcTxjcZmVol(jcZmCollection, jcZmcdSolid, jcZmVol, ruleAreaUserDefin, jcZmFaceCollection, ruleresult, classNameKey)

                                CalcTxjcZmVol(jcZmCollection, jcZmcdSolid, jcZmVol, checkruleArea, jcZmFaceCollection, ruleresult1, classNameKey)
                                checkCalcResultColl.Add(ruleresult, classNameKey)

                                checkCalcRuleColl.Add(ruleresult1, classNameKey)
                            End If
                        Else

                            ' The description comes from the pile cap solid, which can be Nothing.
                            GetDedectionsCheckContent(jcZmcdSolid, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            '校核依据
                            checkCalcRuleColl.Add(ruleresult, classNameKey)
                        End If
                    End If


                Case BTCM

                    ' These hold the first layer's thickness details, starting at -1 like the
                    ' foundation's own values above.
                    Dim thickDesc3 As Integer = -1
                    Dim thickDesc4 As Integer = -1
                    Dim dcType1 As Boolean = False
                    Dim thickdesc1 As String = ""
                    '获取基础的垫层
                    If Not dcCollection Is Nothing AndAlso dcCollection.Count > 0 Then
                        Dim thickDesc As String
                        thickDesc = String.Empty
                        ' Only the first layer is read, even when several exist. IsMs then turns
                        ' its type text into the flag for the remark.
                        GetTQD(dcCollection(1), BDC, thickDesc3, thickDesc4, thickDesc, thickdesc1)
                        dcType1 = IsMs(thickDesc)
                    Else
                        GetDedectionsCheckContent(curEle, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                        checkCalcResultColl.Add(ruleresult, classNameKey)
                        '校核依据
                        checkCalcRuleColl.Add(ruleresult, classNameKey)
                        ' Continue For is needed here because this key's entry is already in both
                        ' collections; falling through would add the same key again and raise
                        ' ArgumentException.
                        Continue For
                    End If
                    AddTQDRemark(thickDesc3, thickDesc4, dcType1, thickdesc1, ruleresult, ruleresult1)       '添加特殊的描述

                    If isQDDERule Then
                        Dim ruleUserDefin As ArrayList = Nothing
                        Dim checkrule As ArrayList = Nothing
                        If GetUserDefineRule(clcType, classNameKey, ruleUserDefin, checkrule) Then       'add 2018.12.18

                            ' CalcTxjcDcVol gets all layers, their union solid, summed area and
                            ' thickness, and the intersect faces from GetIntersectDc.
                            CalcTxjcDcVol(dcCollection, dcSolid, dcArea, dcThickness, ruleUserDefin, dcJCIntersectJCFaces, ruleresult, classNameKey)

                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            checkCalcRuleColl.Add(ruleresult, classNameKey)

                        Else
                            '计算体积
                            CalcTxjcDcVol(dcCollection, dcSolid, dcArea, dcThickness, ruleUserDefin, dcJCIntersectJCFaces, ruleresult, classNameKey)

                            CalcTxjcDcVol(dcCollection, dcSolid, dcArea, dcThickness, checkrule, dcJCIntersectJCFaces, ruleresult1, classNameKey)

                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            checkCalcRuleColl.Add(ruleresult1, classNameKey)

                        End If

                    Else

                        ' The description comes from the union solid of the layers.
                        GetDedectionsCheckContent(dcSolid, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                        checkCalcResultColl.Add(ruleresult, classNameKey)
                        '校核依据
                        checkCalcRuleColl.Add(ruleresult, classNameKey)
                    End If


                Case BDCTJ
                    ' BDCTJ computes the same volume as BTCM but without the TQD remark. Its
                    ' no-layer entry is made in an Else branch instead of with Continue For.
                    If dcCollection Is Nothing OrElse dcCollection.Count <= 0 Then
                        GetDedectionsCheckContent(curEle, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                        checkCalcResultColl.Add(ruleresult, classNameKey)
                        '校核依据
                        checkCalcRuleColl.Add(ruleresult, classNameKey)
                    Else
                        If isQDDERule Then
                            Dim ruleUserDefin As ArrayList = Nothing
                            Dim checkrule As ArrayList = Nothing
                            If GetUserDefineRule(clcType, classNameKey, ruleUserDefin, checkrule) Then       'add 2018.12.18

                                CalcTxjcDcVol(dcCollection, dcSolid, dcArea, dcThickness, ruleUserDefin, dcJCIntersectJCFaces, ruleresult, classNameKey)
                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                checkCalcRuleColl.Add(ruleresult, classNameKey)

                            Else
                                '计算体积
                                CalcTxjcDcVol(dcCollection, dcSolid, dcArea, dcThickness, ruleUserDefin, dcJCIntersectJCFaces, ruleresult, classNameKey)

                                CalcTxjcDcVol(dcCollection, dcSolid, dcArea, dcThickness, checkrule, dcJCIntersectJCFaces, ruleresult1, classNameKey)
                                checkCalcResultColl.Add(ruleresult, classNameKey)

                                checkCalcRuleColl.Add(ruleresult1, classNameKey)

                            End If
                        Else

                            GetDedectionsCheckContent(dcSolid, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            '校核依据
                            checkCalcRuleColl.Add(ruleresult, classNameKey)
                        End If
                    End If


                Case BDCMJ
                    ' BDCMJ is gated by appliedCountColl and, like the other layer keys, falls
                    ' back to a description entry when there are no layers.
                    If appliedCountColl.Contains(classNameKey) Then
                        If dcCollection Is Nothing OrElse dcCollection.Count = 0 Then
                            GetDedectionsCheckContent(curEle, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            '校核依据
                            checkCalcRuleColl.Add(ruleresult, classNameKey)
                        Else
                            If isQDDERule Then
                                Dim ruleAreaUserDefin As ArrayList = Nothing
                                Dim checkruleArea As ArrayList = Nothing
                                If GetUserDefineRule(clcType, classNameKey, ruleAreaUserDefin, checkruleArea) Then       'add 2018.12.18

                                    ' CalcTxjcDcArea uses the module solid and faces chosen before
                                    ' the loop. With several layers, or when CreateDCSolid failed,
                                    ' these are the union solid and its faces, with zmxs = 0.
                                    CalcTxjcDcArea(dcCollection, dcModuleSolid, dcModuleIntersectJCFaces, zmxs, dcThickness, ruleAreaUserDefin, ruleresult, classNameKey)
                                    checkCalcResultColl.Add(ruleresult, classNameKey)
                                    checkCalcRuleColl.Add(ruleresult, classNameKey)

                                Else

                                    '计算面积
                                    CalcTxjcDcArea(dcCollection, dcModuleSolid, dcModuleIntersectJCFaces, zmxs, dcThickness, ruleAreaUserDefin, ruleresult, classNameKey)
                                    CalcTxjcDcArea(dcCollection, dcModuleSolid, dcModuleIntersectJCFaces, zmxs, dcThickness, checkruleArea, ruleresult1, classNameKey)
                                    checkCalcResultColl.Add(ruleresult, classNameKey)

                                    checkCalcRuleColl.Add(ruleresult1, classNameKey)

                                End If
                            Else

                                ' The description comes from the module faces, not from the
                                ' element.
                                GetDedectionsCheckContent(dcModuleIntersectJCFaces, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                '校核依据
                                checkCalcRuleColl.Add(ruleresult, classNameKey)
                            End If
                        End If
                    End If


                Case BFSJHTTTJ, BFSJTJ
                    ' This waterproofing volume key and its area counterpart are not gated by
                    ' appliedCountColl. Without an element they add the description entry and
                    ' leave every shared waterproofing variable at its initial value.
                    If jcTFEle Is Nothing Then
                        GetDedectionsCheckContent(curEle, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                        checkCalcResultColl.Add(ruleresult, classNameKey)
                        '校核依据
                        checkCalcRuleColl.Add(ruleresult, classNameKey)
                        ' Continue For prevents the same key from being added a second time below.
                        Continue For
                    End If

                    If isQDDERule Then
                        Dim ruleUserDefin As ArrayList = Nothing
                        Dim checkrule As ArrayList = Nothing

                        If GetUserDefineRule(clcType, classNameKey, ruleUserDefin, checkrule) Then       'add 2018.12.18

                            ' This call returns the main volume and fills jcTfVolIsCal,
                            ' tfUnionSolid and tfUnionSolidColl. BFSHTTTJ/BTFHTTTJ and
                            ' BTFHDWFHTHTJ later build on these values.
                            jcTfVol = CalcDETFVol(tfSolid, stdThickness, jcTfModuleHeight, IsStandard, zdyDeduction, jcTFIntersectCategory, ruleUserDefin, ruleresult, jcTfVolIsCal, tfUnionSolid, tfUnionSolidColl, classNameKey)

                            '请注意此处赋值为交集和体积是一样的   2017.03.31
                            checkTfVol = jcTfVol
                            ' With a user-defined rule the check state mirrors the main state.
                            ' After this, httTFUnionSolidColl refers to the same Collection object
                            ' as tfUnionSolidColl, so anything a later routine adds through either
                            ' name shows in both.
                            dcTopUnionSolid = tfUnionSolid
                            httTFUnionSolidColl = tfUnionSolidColl
                            checkTfVolIsCal = jcTfVolIsCal

                            checkCalcResultColl.Add(ruleresult, classNameKey)

                            checkCalcRuleColl.Add(ruleresult, classNameKey)

                        Else

                            '计算体积
                            jcTfVol = CalcDETFVol(tfSolid, stdThickness, jcTfModuleHeight, IsStandard, zdyDeduction, jcTFIntersectCategory, ruleUserDefin, ruleresult, jcTfVolIsCal, tfUnionSolid, tfUnionSolidColl, classNameKey)

                            ' The check run writes into dcTopUnionSolid and httTFUnionSolidColl,
                            ' which the HTT volume key passes to its own check run.
                            checkTfVol = CalcDETFVol(tfSolid, stdThickness, jcTfModuleHeight, IsStandard, zdyDeduction, jcTFIntersectCategory, checkrule, ruleresult1, checkTfVolIsCal, dcTopUnionSolid, httTFUnionSolidColl, classNameKey)

                            checkCalcResultColl.Add(ruleresult, classNameKey)

                            checkCalcRuleColl.Add(ruleresult1, classNameKey)

                        End If

                    Else
                        ' Negative volumes are clamped to 0 so later keys never read a negative
                        ' jcTfVol in this mode.
                        If jcTfVol < 0 Then jcTfVol = 0
                        GetDedectionsCheckContent(tfSolid, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                        checkCalcResultColl.Add(ruleresult, classNameKey)
                        '校核依据
                        checkCalcRuleColl.Add(ruleresult, classNameKey)

                    End If


                Case BFWMJ, BFSJMJ
                    If jcTFEle Is Nothing Then
                        GetDedectionsCheckContent(curEle, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                        checkCalcResultColl.Add(ruleresult, classNameKey)
                        '校核依据
                        checkCalcRuleColl.Add(ruleresult, classNameKey)
                        Continue For
                    End If


                    '计算基础的面积 2019.11.14
                    '此处的面积应该是垫层的面积，目前垫层面积未在housetrimframedata中保存
                    Dim area As GraphicsBlock = Nothing
                    ' The bottom outline comes from the board bottom of the single layer when
                    ' exactly one layer exists, and otherwise from the foundation's bottom face.
                    If Not dcCollection Is Nothing AndAlso dcCollection.Count = 1 Then
                        area = GetBoardBottomAreaObj(dcCollection(1))
                    Else
                        area = CalcGeometry2D.GetBottomFace(curEle)
                    End If

                    If area Is Nothing Then
                        ' If neither source gives a GraphicsBlock, the key is skipped with no
                        ' entry. Shared area state then stays at 0 for the HTT area keys.
                        Continue For
                    End If
                    ' jcArea is used only by the sloped CalcQDTFVol; CalcDETFVol does not take it.
                    Dim jcArea As Double = area.CalcArea()

                    If isQDDERule Then

                        Dim ruleUserDefinArea As ArrayList = Nothing
                        Dim checkruleArea As ArrayList = Nothing

                        If GetUserDefineRule(clcType, classNameKey, ruleUserDefinArea, checkruleArea) Then       'add 2018.12.18

                            If Not qdJCDcSolid Is Nothing Then
                                '计算坡度垫层的面积
                                jcTfFwArea = CalcQDTFVol(jcTFEle, qdJCDcSolid, area, jcArea, jcTfModuleHeight, jcTFIntersectCategory, ruleUserDefinArea,
                                                       ruleresult, jcTfAreaIsCal, httTFUnionSolid, tfExceptSolidColl, classNameKey)

                            Else
                                ' Without a sloped solid the area figure comes from CalcDETFVol,
                                ' the same routine the volume keys use, here called with the area
                                ' rule list and the area output targets.
                                jcTfFwArea = CalcDETFVol(tfSolid, stdThickness, jcTfModuleHeight, IsStandard, zdyDeduction, jcTFIntersectCategory, ruleUserDefinArea,
                                                       ruleresult, jcTfAreaIsCal, httTFUnionSolid, tfExceptSolidColl, classNameKey)
                            End If

                            ' As with the volume key, the check state mirrors the main state.
                            ' tfExceptSolid and flashingExceptSolidColl now refer to the same
                            ' array and Collection as httTFUnionSolid and tfExceptSolidColl.
                            checkTfFwArea = jcTfFwArea
                            checkTfAreaIsCal = jcTfAreaIsCal
                            tfExceptSolid = httTFUnionSolid
                            flashingExceptSolidColl = tfExceptSolidColl

                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            checkCalcRuleColl.Add(ruleresult, classNameKey)

                        Else

                            If Not qdJCDcSolid Is Nothing Then
                                jcTfFwArea = CalcQDTFVol(jcTFEle, qdJCDcSolid, area, jcArea, jcTfModuleHeight, jcTFIntersectCategory, ruleUserDefinArea,
                                                       ruleresult, jcTfAreaIsCal, httTFUnionSolid, tfExceptSolidColl, classNameKey)
                                ' The check area run fills checkTfAreaIsCal, tfExceptSolid and
                                ' flashingExceptSolidColl, which the HTT area key passes to its
                                ' own check run.
                                checkTfFwArea = CalcQDTFVol(jcTFEle, qdJCDcSolid, area, jcArea, jcTfModuleHeight, jcTFIntersectCategory, checkruleArea,
                                                       ruleresult1, checkTfAreaIsCal, tfExceptSolid, flashingExceptSolidColl, classNameKey)
                            Else

                                jcTfFwArea = CalcDETFVol(tfSolid, stdThickness, jcTfModuleHeight, IsStandard, zdyDeduction, jcTFIntersectCategory, ruleUserDefinArea,
                                                       ruleresult, jcTfAreaIsCal, httTFUnionSolid, tfExceptSolidColl, classNameKey)
                                checkTfFwArea = CalcDETFVol(tfSolid, stdThickness, jcTfModuleHeight, IsStandard, zdyDeduction, jcTFIntersectCategory, checkruleArea,
                                                       ruleresult1, checkTfAreaIsCal, tfExceptSolid, flashingExceptSolidColl, classNameKey)
                            End If

                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            checkCalcRuleColl.Add(ruleresult1, classNameKey)
                        End If

                    Else
                        ' Negative areas are clamped to 0. Unlike the volume key, this entry gets
                        ' no deduction description.
                        If jcTfFwArea < 0 Then jcTfFwArea = 0
                        checkCalcResultColl.Add(ruleresult, classNameKey)
                        '校核依据
                        checkCalcRuleColl.Add(ruleresult, classNameKey)

                    End If

                Case BTFHDWFHTHJ, BFSHTTMJ
                    If appliedCountColl.Contains(classNameKey) Then
                        If jcTFEle Is Nothing Then
                            GetDedectionsCheckContent(curEle, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            '校核依据
                            checkCalcRuleColl.Add(ruleresult, classNameKey)
                            Continue For

                        End If

                        ' The bottom outline is obtained again here in the same way as in
                        ' BFWMJ/BFSJMJ, so this key also works when that key did not run.
                        Dim area As GraphicsBlock = Nothing
                        If Not dcCollection Is Nothing AndAlso dcCollection.Count = 1 Then
                            area = GetBoardBottomAreaObj(dcCollection(1))
                        Else
                            area = CalcGeometry2D.GetBottomFace(curEle)
                        End If

                        If area Is Nothing Then
                            Continue For
                        End If

                        If isQDDERule Then

                            Dim ruleUserDefin1 As ArrayList = Nothing
                            Dim checkrule1 As ArrayList = Nothing

                            If GetUserDefineRule(clcType, classNameKey, ruleUserDefin1, checkrule1) Then       'add 2018.12.18

                                If Not qdJCDcSolid Is Nothing Then
                                    ' The main HTT area builds on jcTfFwArea, jcTfAreaIsCal,
                                    ' httTFUnionSolid and tfExceptSolidColl left by BFWMJ/BFSJMJ.
                                    ' If that key has not run, these are 0, False, Nothing and an
                                    ' empty collection.
                                    jcHttArea = CalcQDHTTVol(jcTFEle, jcTfFwArea, qdJCDcSolid, area, jcTfModuleHeight, jcTFIntersectCategory, ruleUserDefin1,
                                                            jcTfAreaIsCal, httTFUnionSolid, tfExceptSolidColl, ruleresult, classNameKey)
                                Else

                                    jcHttArea = CalcDEHTTVol(jcTFEle, jcTfFwArea, tfSolid, jcTfModuleHeight, zdyDeduction, jcTFIntersectCategory, ruleUserDefin1,
                                                            jcTfAreaIsCal, httTFUnionSolid, tfExceptSolidColl, ruleresult, classNameKey)
                                End If

                                ' With a user-defined rule, the check HTT area equals the main
                                ' one. BTFTJBTHTJ later reads both values.
                                checkHttArea = jcHttArea

                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                checkCalcRuleColl.Add(ruleresult, classNameKey)

                            Else

                                If Not qdJCDcSolid Is Nothing Then
                                    jcHttArea = CalcQDHTTVol(jcTFEle, jcTfFwArea, qdJCDcSolid, area, jcTfModuleHeight, jcTFIntersectCategory, ruleUserDefin1,
                                                            jcTfAreaIsCal, httTFUnionSolid, tfExceptSolidColl, ruleresult, classNameKey)
                                    ' The check run takes the check area, flag and solids produced
                                    ' by the check run of BFWMJ/BFSJMJ.
                                    checkHttArea = CalcQDHTTVol(jcTFEle, checkTfFwArea, qdJCDcSolid, area, jcTfModuleHeight, jcTFIntersectCategory, checkrule1,
                                                            checkTfAreaIsCal, tfExceptSolid, flashingExceptSolidColl, ruleresult1, classNameKey)

                                Else

                                    jcHttArea = CalcDEHTTVol(jcTFEle, jcTfFwArea, tfSolid, jcTfModuleHeight, zdyDeduction, jcTFIntersectCategory, ruleUserDefin1,
                                                            jcTfAreaIsCal, httTFUnionSolid, tfExceptSolidColl, ruleresult, classNameKey)
                                    checkHttArea = CalcDEHTTVol(jcTFEle, checkTfFwArea, tfSolid, jcTfModuleHeight, zdyDeduction, jcTFIntersectCategory, checkrule1,
                                                            checkTfAreaIsCal, tfExceptSolid, flashingExceptSolidColl, ruleresult1, classNameKey)

                                End If

                                ''校核的依据汇总
                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                checkCalcRuleColl.Add(ruleresult1, classNameKey)


                            End If

                        Else

                            ' jcHttArea is clamped to 0 before the entry is added, again without a
                            ' deduction description.
                            If jcHttArea < 0 Then jcHttArea = 0
                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            '校核依据
                            checkCalcRuleColl.Add(ruleresult, classNameKey)
                        End If
                    End If

                Case BFSHTTTJ, BTFHTTTJ
                    If appliedCountColl.Contains(classNameKey) Then
                        If jcTFEle Is Nothing Then
                            GetDedectionsCheckContent(curEle, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            '校核依据
                            checkCalcRuleColl.Add(ruleresult, classNameKey)
                            Continue For
                        End If

                        If isQDDERule Then

                            Dim ruleUserDefin As ArrayList = Nothing
                            Dim checkrule As ArrayList = Nothing

                            If GetUserDefineRule(clcType, classNameKey, ruleUserDefin, checkrule) Then       'add 2018.12.18

                                ' The main HTT volume builds on jcTfVol, jcTfVolIsCal,
                                ' tfUnionSolid and tfUnionSolidColl from BFSJHTTTJ/BFSJTJ.
                                jcHttVol = CalcDEHTTVol(jcTFEle, jcTfVol, tfSolid, jcTfModuleHeight, zdyDeduction, jcTFIntersectCategory, ruleUserDefin,
                                                        jcTfVolIsCal, tfUnionSolid, tfUnionSolidColl, ruleresult, classNameKey)

                                checkHttVol = jcHttVol

                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                checkCalcRuleColl.Add(ruleresult, classNameKey)

                            Else

                                jcHttVol = CalcDEHTTVol(jcTFEle, jcTfVol, tfSolid, jcTfModuleHeight, zdyDeduction, jcTFIntersectCategory, ruleUserDefin,
                                                        jcTfVolIsCal, tfUnionSolid, tfUnionSolidColl, ruleresult, classNameKey)
                                ' The check run uses checkTfVol, checkTfVolIsCal, dcTopUnionSolid
                                ' and httTFUnionSolidColl from the check run of the volume key.
                                checkHttVol = CalcDEHTTVol(jcTFEle, checkTfVol, tfSolid, jcTfModuleHeight, zdyDeduction, jcTFIntersectCategory, checkrule,
                                                        checkTfVolIsCal, dcTopUnionSolid, httTFUnionSolidColl, ruleresult1, classNameKey)

                                checkCalcResultColl.Add(ruleresult, classNameKey)
                                checkCalcRuleColl.Add(ruleresult1, classNameKey)

                            End If

                        Else

                            If jcHttVol < 0 Then jcHttVol = 0
                            ' The description comes from the waterproofing solid, with jcHttVol
                            ' clamped to 0 first.
                            GetDedectionsCheckContent(tfSolid, checkcalcdes, MemoryProperDataClass.CurType, classNameKey, ruleresult)    '获取扣除项的描述和取值     2018.1.14
                            checkCalcResultColl.Add(ruleresult, classNameKey)
                            '校核依据
                            checkCalcRuleColl.Add(ruleresult, classNameKey)
                        End If
                    End If

                ' This key combines earlier volume figures. The main values jcTfVol and jcHttVol
                ' go through CalcTFWY into the move items, and the check values checkTfVol and
                ' checkHttVol go into the add items.
                Case BTFHDWFHTHTJ, BFSTJBTHTJ
                    If appliedCountColl.Contains(classNameKey) Then
                        If jcTFEle Is Nothing Then
                            checkCalcResultColl.Add(ruleresult1, classNameKey)
                            '校核依据
                            checkCalcRuleColl.Add(ruleresult, classNameKey)
                            Continue For
                        End If
                        ' The move items and add items are keyed collections of results, handed
                        ' together to AddResult at the end.
                        Dim httAddItems As New Collection() ''移入项的。
                        Dim httMoveItems As New Collection() ''移出项的。
                        ' The same four remark lines, each ending in vbCrLf, are appended to both
                        ' results before any values are computed.
                        ruleresult.remark += GetKCKWXS() & vbCrLf
                        ruleresult1.remark += GetKCKWXS() & vbCrLf
                        ruleresult.remark += GetWTFHW(jcTfModuleHeight) & vbCrLf
                        ruleresult1.remark += GetWTFHW(jcTfModuleHeight) & vbCrLf
                        ruleresult.remark += GetWTJX() & vbCrLf
                        ruleresult.remark += GetTRLB(jcTFEle) & vbCrLf

                        ruleresult1.remark += GetWTJX() & vbCrLf
                        ruleresult1.remark += GetTRLB(jcTFEle) & vbCrLf
                        If isQDDERule Then

                            Dim ruleLen As ArrayList = Nothing
                            Dim ruleLen1 As ArrayList = Nothing

                            GetUserDefineRule(clcType, classNameKey, ruleLen, ruleLen1)
                            Dim lenMoveColl As Collection = Nothing
                            Dim lenAddColl As Collection = Nothing
                            ' GetItemAddValue fills lenMoveColl and lenAddColl. Each is read in
                            ' pairs: the odd item is a value that also serves as a cache key, and
                            ' the item after it is the key under which the result is stored.
                            GetItemAddValue(MemoryProperDataClass.CurType, classNameKey, ZMJ, lenMoveColl, lenAddColl)
                            Dim calcResultMoveColl As New Collection ''创建扣除集合的对象
                            If lenMoveColl.Count > 0 Then
                                Dim addItemNum As Integer = lenMoveColl.Count
                                ' For example, with lenMoveColl = ("0.5", "X", "0.5", "Y"), at k =
                                ' 1 CalcTFWY runs with 0.5 and the result is stored under "X" and
                                ' cached under "0.5". At k = 3 the cached "0.5" result is reused
                                ' for "Y" without a second CalcTFWY call.
                                For k As Integer = 1 To addItemNum Step 2 '循环添加
                                    If calcResultMoveColl.Contains(lenMoveColl(k)) Then
                                        ' ruleresult1 is replaced by a copy of the cached result, so
                                        ' from here on it no longer refers to the result
                                        ' created for this key at the top of the iteration.
                                        ruleresult1 = CType(calcResultMoveColl(lenMoveColl(k)), CalcResult).Copy '累加
                                        httMoveItems.Add(ruleresult1.Copy, lenMoveColl(k + 1))  '添加可能的数据。
                                    Else

                                        ' The item is converted to Double implicitly, so a
                                        ' non-numeric item would raise InvalidCastException here.
                                        Dim additValue As Double = lenMoveColl(k)
                                        CalcTFWY(jcTfVol, jcHttVol, additValue, ruleresult1)
                                        httMoveItems.Add(ruleresult1.Copy, lenMoveColl(k + 1))
                                        calcResultMoveColl.Add(ruleresult1.Copy, lenMoveColl(k))
                                    End If
                                Next
                            End If

                            Dim calcResultaddColl As New Collection ''创建扣除集合的对象

                            If lenAddColl.Count > 0 Then
                                ' The add side follows the same pair and cache scheme as the move
                                ' side, using the check figures.
                                For k As Integer = 1 To lenAddColl.Count Step 2
                                    If calcResultaddColl.Contains(lenAddColl(k)) Then
                                        ' ruleresult now points at a copy of the cached result. What
                                        ' AddResult receives afterwards comes from
                                        ' httMoveItems and httAddItems, not from the
                                        ' ruleresult built at the top of the loop.
                                        ruleresult = CType(calcResultaddColl(lenAddColl(k)), CalcResult).Copy '累加
                                        httAddItems.Add(ruleresult.Copy, lenAddColl(k + 1))  '添加可能的数据。
                                    Else

                                        Dim additValue As Double = lenAddColl(k)
                                        CalcTFWY(checkTfVol, checkHttVol, additValue, ruleresult)
                                        httAddItems.Add(ruleresult.Copy, lenAddColl(k + 1))
                                        calcResultaddColl.Add(ruleresult.Copy, lenAddColl(k))
                                    End If
                                Next
                            End If

                            ' AddResult files the move and add items under classNameKey into the
                            ' two collections.
                            AddResult(checkCalcResultColl, checkCalcRuleColl, httMoveItems, httAddItems, classNameKey)


                        Else
                            checkCalcResultColl.Add(httMoveItems, classNameKey)
                            checkCalcRuleColl.Add(httAddItems, classNameKey)


                        End If
                    End If
                ' BTFTJBTHTJ repeats the previous block, except that CalcTFWY is given the area
                ' figures (jcTfFwArea, jcHttArea and their check counterparts) instead of the
                ' volumes.
                Case BTFTJBTHTJ
                    If appliedCountColl.Contains(classNameKey) Then
                        If jcTFEle Is Nothing Then

                            checkCalcResultColl.Add(ruleresult1, classNameKey)
                            '校核依据
                            checkCalcRuleColl.Add(ruleresult, classNameKey)
                            Continue For
                        End If

                        Dim httAddItems As New Collection() ''移入项的。
                        Dim httMoveItems As New Collection() ''移出项的。
                        ruleresult.remark += GetKCKWXS() & vbCrLf
                        ruleresult1.remark += GetKCKWXS() & vbCrLf
                        ruleresult.remark += GetWTFHW(jcTfModuleHeight) & vbCrLf
                        ruleresult1.remark += GetWTFHW(jcTfModuleHeight) & vbCrLf
                        ruleresult.remark += GetWTJX() & vbCrLf
                        ruleresult.remark += GetTRLB(jcTFEle) & vbCrLf

                        ruleresult1.remark += GetWTJX() & vbCrLf
                        ruleresult1.remark += GetTRLB(jcTFEle) & vbCrLf

                        If isQDDERule Then
                            Dim ruleLen As ArrayList = Nothing
                            Dim ruleLen1 As ArrayList = Nothing

                            GetUserDefineRule(clcType, classNameKey, ruleLen, ruleLen1)
                            Dim lenMoveColl As Collection = Nothing
                            Dim lenAddColl As Collection = Nothing
                            GetItemAddValue(MemoryProperDataClass.CurType, classNameKey, ZMJ, lenMoveColl, lenAddColl)
                            Dim calcResultMoveColl As New Collection ''创建扣除集合的对象
                            If lenMoveColl.Count > 0 Then
                                For k As Integer = 1 To lenMoveColl.Count Step 2 '循环添加
                                    If calcResultMoveColl.Contains(lenMoveColl(k)) Then
                                        ruleresult1 = CType(calcResultMoveColl(lenMoveColl(k)), CalcResult).Copy '累加
                                        httMoveItems.Add(ruleresult1.Copy, lenMoveColl(k + 1))  '添加可能的数据。
                                    Else

                                        Dim additValue As Double = lenMoveColl(k)
                                        ' The main areas come from BFWMJ/BFSJMJ and
                                        ' BTFHDWFHTHJ/BFSHTTMJ, so they are 0 if those keys have
                                        ' not run yet.
                                        CalcTFWY(jcTfFwArea, jcHttArea, additValue, ruleresult1)
                                        httMoveItems.Add(ruleresult1.Copy, lenMoveColl(k + 1))
                                        calcResultMoveColl.Add(ruleresult1.Copy, lenMoveColl(k))
                                    End If
                                Next
                            End If

                            Dim calcResultaddColl As New Collection ''创建扣除集合的对象

                            If lenAddColl.Count > 0 Then
                                For k As Integer = 1 To lenAddColl.Count Step 2
                                    If calcResultaddColl.Contains(lenAddColl(k)) Then
                                        ruleresult = CType(calcResultaddColl(lenAddColl(k)), CalcResult).Copy '累加
                                        httAddItems.Add(ruleresult.Copy, lenAddColl(k + 1))  '添加可能的数据。
                                    Else

                                        Dim additValue As Double = lenAddColl(k)
                                        ' The check areas are the ones mirrored or computed by the
                                        ' check runs of the same two area keys.
                                        CalcTFWY(checkTfFwArea, checkHttArea, additValue, ruleresult)
                                        httAddItems.Add(ruleresult.Copy, lenAddColl(k + 1))
                                        calcResultaddColl.Add(ruleresult.Copy, lenAddColl(k))
                                    End If
                                Next
                            End If

                            ' The move and add items are filed under classNameKey in the same way
                            ' as in the volume block.
                            AddResult(checkCalcResultColl, checkCalcRuleColl, httMoveItems, httAddItems, classNameKey)

                        Else
                            checkCalcResultColl.Add(httMoveItems, classNameKey)
                            checkCalcRuleColl.Add(httAddItems, classNameKey)

                        End If
                    End If


                ' For unlisted keys, formula and result are reset but nothing is added, so such
                ' keys have no entry in either collection.
                Case Else
                    ruleresult.formula = ""
                    ruleresult.result = 0

            End Select
        Next


        '赋值给结果
        If isQDDERule Then

            ' Only in isQDDERule mode are the collections turned into results. Each collection is
            ' first resolved with its own Mode, then GetQDResult takes both, and
            ' GetEnterpriseResult works on the rule collection last. Outside that mode this method
            ' does nothing further with them.
            GetItemResult(checkCalcResultColl, Mode.ZDYDE)                 '从冲突的结果中获取定额结果
            GetItemResult(checkCalcRuleColl, Mode.ZDYQD)                 '从冲突的结果中获取清单的结果
            GetQDResult(checkCalcResultColl, checkCalcRuleColl)            '计算清单的项
            GetEnterpriseResult(checkCalcRuleColl)
        End If
    End Sub
End Class
