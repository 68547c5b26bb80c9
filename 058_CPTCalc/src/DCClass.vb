' Computes net quantities for the current ditch or opening element: a volume for the soil and
' bracket items and an area for the cover item, each reduced by what intersecting elements take
' up. Calc first replaces the per-kind collections with empty ones, then fills them from a
' bounding-box search, then runs CalcDc. CalcDc reads the element's bottom area, thickness, host
' and routing data and builds one characteristic string. For each count item it asks
' GetUserDefineRule for rule lists and passes the merged solid to CalcDCVol or CalcDcArea. Those
' two methods choose which collections to deduct from the rule list, subtract the returned amounts
' and write a matching formula; the results then go to the item, list and enterprise outputs.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib

''' <summary>
''' The collections and dcPly are instance state that each Calc call rebuilds or resets, so their
''' contents belong to the most recent call.
''' </summary>
Public Class DCClass
    Inherits BasicClass
    Public Shared MFno As Integer = 943



#Region "地沟、洞口"

    ''' <summary>
    ''' Holds the thickness in whole millimetres read in CalcDc. CalcDCVol reads it later to choose
    ''' between the solid's own volume (0) and bottom area times thickness (anything else).
    ''' </summary>
    Public dcPly As Integer = 0
    ''' <summary>
    ''' GetAllDCInterElems fills this with intersecting elements of the strComponentBDB class. It
    ''' stays Nothing until InitIntersectComponent runs, and CalcDCVol and CalcDcArea read it only
    ''' when the DBHJD rule is present.
    ''' </summary>
    Protected colDBHJD As Collection = Nothing
    ''' <summary>需要子类化类别的cpt类别名称</summary>
    Public Shared NeedSubClassNames() As String = {DictionaryComponents.strComponentPile, "板", DictionaryComponents.strComponentGirder, DictionaryComponents.strComponentGirder_GS, DictionaryComponents.strComponentGirder_JG _
                                                          , DictionaryComponents.strComponentLL, DictionaryComponents.strComponentStrFoundation, DictionaryComponents.strComponentSSSG, DictionaryComponents.strComponentdcCover _
                                                          , DictionaryComponents.strComponentZM2, DictionaryComponents.strComponentTXJC, DictionaryComponents.strComponentCK, DictionaryComponents.strComponentBDB, DictionaryComponents.strComponentXJB _
                                                          , DictionaryComponents.strComponentBK, DictionaryComponents.strComponentKJZ_QZ2, DictionaryComponents.strComponentQZ, DictionaryComponents.strComponentTQ, DictionaryComponents.strComponentTQ2 _
                                                          , DictionaryComponents.strComponentDG, DictionaryComponents.strComponentZJ, DictionaryComponents.strComponentZJ2, DictionaryComponents.strComponentZJ3, DictionaryComponents.strComponentZJ4}

    ''' <summary>
    ''' 计算体积 单位：立方米
    ''' </summary>
    Public Overrides Sub Calc()
        ' Order matters in the next steps. GetAllDCInterElems only calls Add on the collections,
        ' so InitIntersectComponent must come first: the collections have to exist, and they must
        ' be empty so that elements found for an earlier element are not deducted again.
        SetPosValue(True)

        '初始化集合
        InitIntersectComponent()
        '将所有的相交图元加入相应的集合中(这里地沟与混凝土墙、梁、柱的体积不扣除，所以不做体积计算，只需要找到相交图元)
        GetAllDCInterElems(curEle.Document, curEle)
        '开始体积计算
        CalcDc()

    End Sub


    ''' <summary>
    ''' 初始化所有的相交的构件集合
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        ' Every collection that GetAllDCInterElems writes to, colDBHJD included, is replaced here
        ' with a new empty one. If one were left out, it would either be Nothing when Add is
        ' called or still hold the previous element's entries.
        colTXJC = New Collection
        colMtj = New Collection
        colDLJC = New Collection
        colJSJ = New Collection
        colSlabEdge = New Collection
        colJCL = New Collection
        colDc1 = New Collection
        colDc2 = New Collection
        colZD = New Collection
        colDBHJD = New Collection
        colDG = New Collection
        colZM2 = New Collection
        colPole = New Collection
        colZJ = New Collection
        colQZ = New Collection
        colKJZ = New Collection
        colGirder = New Collection
        colLL = New Collection
        colTQ = New Collection
        colXJB = New Collection
    End Sub


    ''' <summary>
    ''' 进行洞口、地沟的相关体积计算
    ''' </summary>
    Sub CalcDc()

        '获取洞口或地沟底面面积
        Dim bottomFaceArea As Double = CalcGeometry3D.GetHostObjectBottomFace(curEle).Area * 304.8 * 304.8

        '获取洞口或地沟的洞口的厚度
        dcPly = 0
        ' The dcPly reset above is needed because dcPly is an instance field. A value left over
        ' from an earlier element would send CalcDCVol down the area-times-thickness path when
        ' this element has no matching parameter.
        For Each para As Parameter In curEle.Parameters
            ' The first parameter with this built-in id wins. Its value is in feet and becomes
            ' whole millimetres, so 0.65617 ft gives 200. If no parameter matches, dcPly stays
            ' 0.
            If CType(para.Definition, InternalDefinition).BuiltInParameter = -1001900 Then
                dcPly = CInt(para.AsDouble * 304.8)
                Exit For
            End If
        Next

        '获取依附面的模块体积Solid  并且去除相交图元的体积
        Dim m_MergeSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        Dim dcSolid As Solid = Nothing
        Dim arrDCModuleFace As FaceArray = Nothing
        Dim dcModuleLen As Double = 0
        '获取地沟构成的Solid
        dcSolid = CreateDCSolid(m_doc, m_app, curEle, dcPly)

        '地沟solid使用合并后的solid
        dcSolid = m_MergeSolid

        '获取底面需要计算的面
        arrDCModuleFace = GetNeedCalcModuleFace(m_MergeSolid)

        '确定所属第一级专业类别名称
        Dim strFirstProfessionName As String = ""

        '获取地沟宿主
        Dim host As Element = GetComponentHost(curEle)
        ' A hosted element takes this name from its host's class name; otherwise it comes from the
        ' element's own property. The name is used only as a prefix added to the remarks of soil,
        ' bracket and cover results.
        If host Is Nothing Then
            '地沟不在墙上时，通过自身属性确定类型
            strFirstProfessionName = RevitLib.RevitDBOClass.GetPropertyValue(curEle, DictionaryComponents.strComponentRebarType, m_doc)
        Else
            '地沟开在墙上时，通过宿主的构件类别确定类型
            strFirstProfessionName = MemoryProperDataClass.GetComponentClassName((host), m_doc, DictionaryComponents.strClassName)
        End If

        '获取地沟的图元类型
        Dim iStartLevel As Integer = -1
        ' GetTQD receives these variables to fill. If GetTQD leaves them unset, the -1 levels and
        ' empty strings are what AddTQDCharacteristic and AddTQDRemark get.
        Dim iEndLevel As Integer = -1

        '获取路由的开始和结束高程
        Dim bIsMS As Boolean = False
        Dim RoutingType As String = "" '路由类型
        Dim lx As String = String.Empty '类型,主要是区分铝塑等柔性、刚性
        GetTQD(curEle, DictionaryComponents.strComponentdcCover, iStartLevel, iEndLevel, lx, RoutingType)

        '判断是否为柔性类型
        bIsMS = IsMs(lx)

        '获取管线类型
        Dim sType As String = MemoryProperDataClass.CurType
        '计算所有需要的子类构件
        Call GetAppliedCountItem()

        '获取当前构件实际所需的计算项目集合(所有的)
        Dim m_colItems As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        ' m_ItemResult feeds the ZDYDE output and m_Qdresult the ZDYQD output. Both are keyed by
        ' count item, and a VB Collection throws on a repeated key, so each item in m_colItems can
        ' be added only once.
        Dim m_ItemResult As New Collection
        Dim m_Qdresult As New Collection

        ' strChar must be complete before the loop, because each CalcResult takes its value when
        ' it is created. The side thickness is added in metres, so a dcPly of 200 becomes 0.2.
        Dim strChar As String = "" '特征值
        '加入面盒的特征值
        AddCharacteristic(curEle, strChar)

        '加入套管特征
        AddTQDCharacteristic(iStartLevel, iEndLevel, bIsMS, RoutingType, strChar)

        '加入开洞侧面厚度特征
        AddCharacteristic(DictionaryComponents.strStartSideMark, CTDbl(dcPly / 1000), strChar)

        '获取类型
        Dim sTypeNames As String = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), DictionaryComponents.strComponentTypeName, m_doc)

        '加入开洞所有面体积类型特征
        AddCharacteristic(DictionaryComponents.strComponentTypeName, sTypeNames, strChar)

        '根据构件称加入开洞戳
        AddAnnotation(curEle, strChar)


        '根据所需计算项目集合进行构件计算规则的确定
        For Each m_CountItem As String In m_colItems
            Dim tmpresult As New Collection
            ' Both results start with the same characteristic and remark. m_reaultItem goes to the
            ' item output. m_reaultItem1 is used only when GetUserDefineRule returns False, and
            ' then it goes to the list output.
            Dim m_reaultItem As New CalcResult With {
                .characteristic = strChar,
                .remark = GetRemark(curEle, curValue.cptClass, m_CountItem)}

            Dim m_reaultItem1 As New CalcResult With {
                .characteristic = strChar,
                .remark = GetRemark(curEle, curValue.cptClass, m_CountItem)}

            '5.14 意见反馈
            Select Case m_CountItem
                ' Only the soil case adds the routing remark (AddTQDRemark), and it adds it to
                ' both results before the profession prefix is appended.
                Case CptClassDictionary.strComponentSoil '地沟核算土方
                    '加入开洞标记所需的拓展外扣1781
                    AddTQDRemark(iStartLevel, iEndLevel, bIsMS, RoutingType, m_reaultItem, m_reaultItem1)
                    '处理检查内容
                    Dim arrInterCheckContent As ArrayList = Nothing
                    Dim arrInterCheckContent1 As ArrayList = Nothing
                    m_reaultItem.remark += strFirstProfessionName + "根据体积计算>>"
                    m_reaultItem1.remark += strFirstProfessionName + "根据体积计算>>"
                    ' When GetUserDefineRule returns True, one calculation with the first rule
                    ' list is done and the same object is added under the same key to both
                    ' outputs. When it returns False, the first list drives the item result and
                    ' the second list drives the list result, so the two outputs can deduct
                    ' different elements.
                    If GetUserDefineRule(sType, m_CountItem, arrInterCheckContent, arrInterCheckContent1) Then
                        '例 公共区域、地材、种植土，需要用地沟的净体积
                        Call CalcDCVol(m_MergeSolid, bottomFaceArea, arrInterCheckContent, m_reaultItem, m_CountItem)

                        m_ItemResult.Add(m_reaultItem, m_CountItem)
                        m_Qdresult.Add(m_reaultItem, m_CountItem)
                    Else
                        '需要用地沟的净体积
                        Call CalcDCVol(m_MergeSolid, bottomFaceArea, arrInterCheckContent, m_reaultItem, m_CountItem)
                        '例 墙体、土方按照规则执行
                        Call CalcDCVol(m_MergeSolid, bottomFaceArea, arrInterCheckContent1, m_reaultItem1, m_CountItem)

                        m_ItemResult.Add(m_reaultItem, m_CountItem)
                        m_Qdresult.Add(m_reaultItem1, m_CountItem)
                    End If

                ' Follows the soil pattern without the routing remark: the first rule list gives
                ' the bracket figure and the second gives the paint figure when the rules differ.
                Case CptClassDictionary.strComponentBracket '地沟核算钢支架(基层处理)
                    Dim arrInterCheckContent As ArrayList = Nothing
                    Dim arrInterCheckContent1 As ArrayList = Nothing

                    m_reaultItem.remark += strFirstProfessionName + "根据体积计算>>"
                    m_reaultItem1.remark += strFirstProfessionName + "根据体积计算>>"
                    If GetUserDefineRule(sType, m_CountItem, arrInterCheckContent, arrInterCheckContent1) Then
                        Call CalcDCVol(m_MergeSolid, bottomFaceArea, arrInterCheckContent, m_reaultItem, m_CountItem)
                        m_ItemResult.Add(m_reaultItem, m_CountItem)
                        m_Qdresult.Add(m_reaultItem, m_CountItem)
                    Else
                        '支架
                        Call CalcDCVol(m_MergeSolid, bottomFaceArea, arrInterCheckContent, m_reaultItem, m_CountItem)
                        '油漆
                        Call CalcDCVol(m_MergeSolid, bottomFaceArea, arrInterCheckContent1, m_reaultItem1, m_CountItem)
                        m_ItemResult.Add(m_reaultItem, m_CountItem)
                        m_Qdresult.Add(m_reaultItem1, m_CountItem)
                    End If

                ' Cover items are measured as area. dcSolid here is the merged solid because of
                ' the reassignment above, and arrDCModuleFace holds the bottom faces taken from
                ' that solid.
                Case CptClassDictionary.strComponentdcCover '地沟核算地沟盖板
                    Dim arrInterCheckContent As ArrayList = Nothing
                    Dim arrInterCheckContent1 As ArrayList = Nothing
                    m_reaultItem.remark += strFirstProfessionName + "根据体积计算>>"
                    m_reaultItem1.remark += strFirstProfessionName + "根据体积计算>>"
                    If GetUserDefineRule(sType, m_CountItem, arrInterCheckContent, arrInterCheckContent1) Then
                        '地沟盖板
                        Call CalcDcArea(dcSolid, arrDCModuleFace, dcModuleLen, arrInterCheckContent, m_reaultItem, m_CountItem)
                        m_ItemResult.Add(m_reaultItem, m_CountItem)
                        m_Qdresult.Add(m_reaultItem, m_CountItem)
                    Else
                        '盖板
                        Call CalcDcArea(dcSolid, arrDCModuleFace, dcModuleLen, arrInterCheckContent, m_reaultItem, m_CountItem)
                        '油漆
                        Call CalcDcArea(dcSolid, arrDCModuleFace, dcModuleLen, arrInterCheckContent1, m_reaultItem1, m_CountItem)
                        m_ItemResult.Add(m_reaultItem, m_CountItem)
                        m_Qdresult.Add(m_reaultItem1, m_CountItem)
                    End If
                ' Count items of any other kind get a zero result but are added to neither
                ' collection, so they produce nothing in the outputs.
                Case Else
                    m_reaultItem.formula = ""
                    m_reaultItem.result = 0

            End Select

        Next

        ' Both result sets are finalised in their own modes before GetQDResult combines them. Only
        ' the list results are then passed to GetEnterpriseResult.
        Call GetItemResult(m_ItemResult, BaseGraphy.Mode.ZDYDE)
        Call GetItemResult(m_Qdresult, BaseGraphy.Mode.ZDYQD)
        Call GetQDResult(m_ItemResult, m_Qdresult)
        '传入到表格
        Call GetEnterpriseResult(m_Qdresult)
    End Sub

    ''' <summary>
    ''' 获取所有相交图元
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="dlct"></param>
    Private Sub GetAllDCInterElems(doc As Document, dlct As Element)
        ' Candidates come from a bounding-box search. CalcDCVol and CalcDcArea later narrow each
        ' collection again with FilterIntersectElement before anything is deducted.
        Dim AllInterElems As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, dlct, False, False, False)

        ' When the search returns Nothing, every collection stays empty, so the later calculations
        ' deduct nothing.
        If AllInterElems IsNot Nothing Then
            For Each elem As Element In AllInterElems
                ' The element being calculated matches its own bounding box. It is skipped by
                ' comparing integer ids so it is never deducted from itself.
                If Not elem.Id.IntegerValue = dlct.Id.IntegerValue Then              '本含扣当前带计算的地沟

                    ' A slab edge counts only when its class name is strElecWall or
                    ' strStrFoundation. Other slab edges are dropped completely by Continue For.
                    ' Edges that pass are also sorted by class name below, so one can end up in a
                    ' second collection as well.
                    If TypeOf (elem) Is SlabEdge Then
                        '当相交图元是楼板边缘时，只有是剪力墙、基础墙、条基时，才加到SlabEdge列表中
                        Dim hostclassname As String = RevitLib.RevitDBOClass.GetProperValue((elem), doc, DictionaryComponents.strClassName)
                        If hostclassname IsNot Nothing AndAlso (hostclassname = DictionaryComponents.strElecWall OrElse hostclassname = DictionaryComponents.strStrFoundation) Then
                            colSlabEdge.Add(elem)
                        Else
                            Continue For
                        End If
                    End If

                    ' Elements whose class name matches none of the cases below are ignored. These
                    ' cases cover the same 24 names listed in NeedSubClassNames.
                    Dim strClassName As String = MemoryProperDataClass.GetComponentClassName((elem), (elem.Document), DictionaryComponents.strClassName)

                    '分类型加入图元
                    Select Case strClassName
                        Case DictionaryComponents.strComponentPile '桩基础计算
                            colMtj.Add(elem)
                        Case "板"
                            colJCL.Add(elem)
                        Case DictionaryComponents.strComponentGirder, DictionaryComponents.strComponentGirder_GS, DictionaryComponents.strComponentGirder_JG '梁
                            colGirder.Add(elem)
                        Case DictionaryComponents.strComponentLL '楼梯
                            colLL.Add(elem)
                        Case DictionaryComponents.strComponentStrFoundation '基础计算
                            colDLJC.Add(elem)
                        Case DictionaryComponents.strComponentSSSG '小市政数字化模块
                            colJSJ.Add(elem)
                        Case DictionaryComponents.strComponentdcCover '地沟
                            '如果id比该地沟小计算到地沟1
                            If elem.Id.IntegerValue < curEle.Id.IntegerValue Then
                                colDc1.Add(elem)
                            Else
                                colDc2.Add(elem)
                            End If
                        Case DictionaryComponents.strComponentZM2 '墙面2
                            colZM2.Add(elem)
                        Case DictionaryComponents.strComponentTXJC '通讯井
                            colTXJC.Add(elem)
                        Case DictionaryComponents.strComponentCK '室外排水
                            colZD.Add(elem)
                        Case DictionaryComponents.strComponentBDB '保温板
                            colDBHJD.Add(elem)
                        Case DictionaryComponents.strComponentXJB '喷膜
                            colXJB.Add(elem)
                        Case DictionaryComponents.strComponentBK '杆柱
                            colPole.Add(elem)
                        ' Elements of these two classes also go into colPole. If a rule list has
                        ' PoleOpening together with KuangJiaLiangPAIShui or QiangZhu, the same
                        ' element is selected for two fields.
                        Case DictionaryComponents.strComponentKJZ_QZ2 '砌体梁
                            colKJZ.Add(elem)
                            colPole.Add(elem)
                        Case DictionaryComponents.strComponentQZ '柱
                            colQZ.Add(elem)
                            colPole.Add(elem)
                        Case DictionaryComponents.strComponentTQ, DictionaryComponents.strComponentTQ2 '通气管
                            colTQ.Add(elem)
                        Case DictionaryComponents.strComponentDG '地沟
                            colDG.Add(elem)
                        Case DictionaryComponents.strComponentZJ, DictionaryComponents.strComponentZJ2, DictionaryComponents.strComponentZJ3, DictionaryComponents.strComponentZJ4 '框架柱
                            colZJ.Add(elem)
                    End Select
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 计算地沟的体积
    ''' </summary>
    ''' <param name="dcSolid">地沟solid</param>
    ''' <param name="dcArea">面面积，洞口平面面积，平方毫米</param>
    ''' <param name="arrRule"></param>
    ''' <param name="calcResult">返回的结果</param>
    Private Sub CalcDCVol(dcSolid As Solid, dcArea As Double, arrRule As ArrayList, calcResult As CalcResult, countItem As String)

        ' If the rule list is Nothing or empty, this stays Nothing and is passed that way to
        ' GetDCAndZMSubVol.
        Dim colInterRelateElement As FoundationInterElem = Nothing
        Dim colRemoves As New Collection

        ' Each rule code present copies one gathered collection, narrowed by
        ' FilterIntersectElement against curEle, into the matching field. A field whose rule is
        ' absent is not assigned here.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            colInterRelateElement = New FoundationInterElem
            If arrRule.Contains(CheckContentDictionary.KuangJiaZhu) Then
                '框架柱
                colInterRelateElement.colInterZJ = FilterIntersectElement(curEle, colZJ, True)
            End If

            If arrRule.Contains(CheckContentDictionary.BanKengFangZhuan) OrElse arrRule.Contains(CheckContentDictionary.BanKengFangZhuan2) Then
                '板坑方砖
                colInterRelateElement.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If

            ' This single rule selects two groups: piles or caps, and the qualifying slab edges.
            If arrRule.Contains(CheckContentDictionary.BanJiPingGai) Then
                '桩基、承台
                colInterRelateElement.colInterMtj = FilterIntersectElement(curEle, colMtj, True)

                '楼板边缘
                colInterRelateElement.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If

            If arrRule.Contains(CheckContentDictionary.DiLianJiChu) OrElse arrRule.Contains(CheckContentDictionary.DiLianJiChuZhuangLeng) Then
                '柱下基础
                colInterRelateElement.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If

            If arrRule.Contains(CheckContentDictionary.JSJ) Then
                '小市政
                colInterRelateElement.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If

            If arrRule.Contains(CheckContentDictionary.JianChunLaiLuBan) Then
                '建筑楼地板
                colInterRelateElement.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If

            If arrRule.Contains(CheckContentDictionary.KuangJiaLiangPAIShui) Then
                '框架梁+排水沟
                colInterRelateElement.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            End If

            If arrRule.Contains(CheckContentDictionary.QiangZhu) Then
                '墙、柱
                colInterRelateElement.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If

            If arrRule.Contains(CheckContentDictionary.Girder) Then
                '梁
                colInterRelateElement.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If

            If arrRule.Contains(CheckContentDictionary.Tijiao) Then
                '台阶
                colInterRelateElement.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If

            If arrRule.Contains(CheckContentDictionary.TQD) Then
                '套筒等
                colInterRelateElement.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If

            If arrRule.Contains(CheckContentDictionary.XiaoJiBao) Then
                '小机包
                colInterRelateElement.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If

            ' Only ditches with a lower id are selected here, unlike CalcDcArea, which takes both
            ' colDc1 and colDc2. This keeps the shared volume from being deducted on both sides of
            ' a pair.
            If arrRule.Contains(CheckContentDictionary.DongKouDiGou) Then
                '地沟
                colInterRelateElement.colInterDC1 = FilterIntersectElement(curEle, colDc1, True)
            End If

            If arrRule.Contains(CheckContentDictionary.ZhiDou) Then
                '柱墩
                colInterRelateElement.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If

            If arrRule.Contains(CheckContentDictionary.DBHJD) Then
                '保温、喷湿
                colInterRelateElement.colInterDBHJD = FilterIntersectElement(curEle, colDBHJD, True)
            End If

            If arrRule.Contains(CheckContentDictionary.DongGou) Then
                colInterRelateElement.colInterDG = FilterIntersectElement(curEle, colDG, True)
            End If

            ' The QiangZhu2 rule fills colInterZM1 from colZM2.
            If arrRule.Contains(CheckContentDictionary.QiangZhu2) Then
                '墙柱
                colInterRelateElement.colInterZM1 = FilterIntersectElement(curEle, colZM2, True)
            End If

            If arrRule.Contains(CheckContentDictionary.PoleOpening) Then
                '杆柱开洞
                colInterRelateElement.colInterPole = FilterIntersectElement(curEle, colPole, True)
            End If
        End If

        '计算开洞的所有相交图元的体积 
        Dim m_result As VolumeModuleInfo = GetDCAndZMSubVol(dcSolid, colInterRelateElement, colRemoves, countItem)

        ' Without a thickness, the merged solid's volume in cubic feet is converted to cubic
        ' metres, so 10 ft³ gives about 0.2832 m³.
        If dcPly = 0 Then
            '单位：立方米
            Dim dcVol As Double = dcSolid.Volume * 0.3048 * 0.3048 * 0.3048

            calcResult.formula = ">>体积:" & CTDbl(dcVol)
            calcResult.result = dcVol
        Else
            '底面面积乘以厚度，单位：立方米
            calcResult.formula = ">>面积:" & CTDbl(dcArea / 1000 / 1000) & "*厚度:" & CTDbl(dcPly / 1000)
            ' dcArea is in square millimetres and dcPly in millimetres. For example, 2,000,000 mm²
            ' and 200 mm give 2 m² × 0.2 m = 0.4 m³.
            calcResult.result = dcArea / 1000 / 1000 * dcPly / 1000
        End If


        ' The formula text names the same eighteen VolumeModuleInfo fields that the next line
        ' subtracts, so the text and the number match. Keep both lists in step when adding a
        ' field.
        calcResult.formula += ">扣减>>" + "室外排水现浇体积(1086):" & CTDbl(m_result.interZJVol) +
              "+保温板体积(979):" & CTDbl(m_result.interHJDVol) +
              "+桩基础、承台(1026):" & CTDbl(m_result.interMtjVol) +
              "+地沟(944):" & CTDbl(m_result.interDlctVol) +
              "+柱墩(1103):" & CTDbl(m_result.interZDVol) +
              "+杆柱体积(972):" & CTDbl(m_result.interPoleVol) +
              "+小市政数字化模型(1114):" & CTDbl(m_result.interJsjVol) +
              "+建筑楼地板(1028):" & CTDbl(m_result.interJCLVol) +
              "+通讯检查井(1016):" & CTDbl(m_result.interTXJCVol) +
              "+地沟(946):" & CTDbl(m_result.interDGVol) +
              "+地重柱(1076):" & CTDbl(m_result.interDcVol) +
              "+混凝土框架梁排水沟(1000):" & CTDbl(m_result.interKJZVol) +
              "+墙、柱(1004):" & CTDbl(m_result.interQZVol) +
              "+梁(941):" & CTDbl(m_result.interGirderVol) +
              "+台阶(1023):" & CTDbl(m_result.interLLVol) +
              "+套管(1113):" & CTDbl(m_result.interTQVol) +
              "+小机包(974):" & CTDbl(m_result.interXJBVol) +
              "+洞口地沟(946):" & CTDbl(m_result.interZMVol)

        ' Nothing bounds the result below, so deductions larger than the gross volume give a
        ' negative value.
        calcResult.result -= (m_result.interZJVol + m_result.interHJDVol + m_result.interMtjVol + m_result.interDlctVol + m_result.interZDVol + m_result.interPoleVol + m_result.interJsjVol + m_result.interJCLVol + m_result.interTXJCVol + m_result.interKJZVol + m_result.interQZVol + m_result.interGirderVol + m_result.interLLVol + m_result.interDGVol + m_result.interTQVol + m_result.interXJBVol + m_result.interDcVol + m_result.interZMVol) '扣除地沟体积

        ' colRemoves was passed to GetDCAndZMSubVol above. Whatever it put there reaches the
        ' check-content step together with the merged solid.
        GetDedectionsCheckContent(dcSolid, colRemoves, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' 计算地沟的盖板
    ''' </summary>
    ''' <param name="dcModuleSolid">地沟solid 内存连续solid</param>
    ''' <param name="dcModuleFaceArr">地沟底面面数组</param>
    ''' <param name="dcModuleLen">地沟模块长度</param>
    ''' <param name="calcResult">返回的计算结果</param>
    Public Sub CalcDcArea(dcModuleSolid As Solid, dcModuleFaceArr As FaceArray, dcModuleLen As Double, arrRule As ArrayList, calcResult As CalcResult, countItem As String)

        ' Mirrors CalcDCVol, but deducts areas from GetDCIntersectModule instead of volumes.
        Dim colInterRelateElement As FoundationInterElem = Nothing
        Dim colRemoves As New Collection

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            colInterRelateElement = New FoundationInterElem
            If arrRule.Contains(CheckContentDictionary.KuangJiaZhu) Then
                '框架柱
                colInterRelateElement.colInterZJ = FilterIntersectElement(curEle, colZJ, True)
            End If

            If arrRule.Contains(CheckContentDictionary.BanKengFangZhuan) OrElse arrRule.Contains(CheckContentDictionary.BanKengFangZhuan2) Then
                '板坑方砖
                colInterRelateElement.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If

            If arrRule.Contains(CheckContentDictionary.BanJiPingGai) Then
                '板基平盖
                colInterRelateElement.colInterMtj = FilterIntersectElement(curEle, colMtj, True)

                '楼板边缘
                colInterRelateElement.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)

            End If

            If arrRule.Contains(CheckContentDictionary.DiLianJiChu) OrElse arrRule.Contains(CheckContentDictionary.DiLianJiChuZhuangLeng) Then
                '柱下基础
                colInterRelateElement.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If

            If arrRule.Contains(CheckContentDictionary.JSJ) Then
                '小市政
                colInterRelateElement.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If

            If arrRule.Contains(CheckContentDictionary.JianChunLaiLuBan) Then
                '建筑楼地板
                colInterRelateElement.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If

            ' Both colDc1 and colDc2 are selected here, so covers are reduced for overlapping
            ' ditches on either side, whatever their ids.
            If arrRule.Contains(CheckContentDictionary.DongKouDiGou) Then
                '地沟
                colInterRelateElement.colInterDC1 = FilterIntersectElement(curEle, colDc1, True)
                colInterRelateElement.colInterDC2 = FilterIntersectElement(curEle, colDc2, True)
            End If

            If arrRule.Contains(CheckContentDictionary.KuangJiaLiangPAIShui) Then
                '框架梁排水
                colInterRelateElement.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            End If

            If arrRule.Contains(CheckContentDictionary.QiangZhu) Then
                '墙柱
                colInterRelateElement.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If

            If arrRule.Contains(CheckContentDictionary.Girder) Then
                '梁
                colInterRelateElement.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If

            If arrRule.Contains(CheckContentDictionary.Tijiao) Then
                '台阶
                colInterRelateElement.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If

            If arrRule.Contains(CheckContentDictionary.TQD) Then
                '套筒等
                colInterRelateElement.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If

            If arrRule.Contains(CheckContentDictionary.XiaoJiBao) Then
                '小机包
                colInterRelateElement.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If

            If arrRule.Contains(CheckContentDictionary.ZhiDou) Then
                '柱墩
                colInterRelateElement.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If

            If arrRule.Contains(CheckContentDictionary.DBHJD) Then
                '保温、后浇带
                colInterRelateElement.colInterDBHJD = FilterIntersectElement(curEle, colDBHJD, True)
            End If

            If arrRule.Contains(CheckContentDictionary.DongGou) Then
                colInterRelateElement.colInterDG = FilterIntersectElement(curEle, colDG, True)
            End If

            If arrRule.Contains(CheckContentDictionary.QiangZhu2) Then
                '墙柱2
                colInterRelateElement.colInterZM1 = FilterIntersectElement(curEle, colZM2, True)
            End If

            If arrRule.Contains(CheckContentDictionary.PoleOpening) Then
                '杆柱开洞
                colInterRelateElement.colInterPole = FilterIntersectElement(curEle, colPole, True)
            End If

        End If

        ' The bottom faces are passed along with the solid, so each intersecting group is measured
        ' against those faces.
        Dim m_result As VolumeModuleInfo = GetDCIntersectModule(dcModuleSolid, dcModuleFaceArr, colInterRelateElement, colRemoves, countItem)
        ' The bottom face areas are summed in square feet and converted to square metres: 10.7639
        ' ft² gives 1 m². An empty face array sums to 0.
        Dim areaVol As Double = dcModuleFaceArr.Cast(Of Face).Sum(Function(face) face.Area) * 0.3048 * 0.3048

        calcResult.formula = ">>面积:" & CTDbl(areaVol)
        calcResult.result = areaVol

        calcResult.formula += ">扣减>>" + "室外排水现浇体积(1086):" & CTDbl(m_result.interZJModule) +
             "+保温板体积(979):" & CTDbl(m_result.interHJDModule) +
             "+桩基础、承台(1026):" & CTDbl(m_result.interMtjModule) +
             "+地沟(944):" & CTDbl(m_result.interDlctModule) +
             "+柱墩(1103):" & CTDbl(m_result.interZDModule) +
             "+杆柱体积(972):" & CTDbl(m_result.interPoleModule) +
             "+小市政数字化模型(1114):" & CTDbl(m_result.interJsjModule) +
             "+建筑楼地板(1028):" & CTDbl(m_result.interJCLModule) +
             "+通讯检查井(1016):" & CTDbl(m_result.interTXJCModule) +
             "+混凝土框架梁排水沟(1000):" & CTDbl(m_result.interKJZModule) +
             "+墙、柱(1004):" & CTDbl(m_result.interQZModule) +
             "+梁(941):" & CTDbl(m_result.interGirderModule) +
             "+台阶(1023):" & CTDbl(m_result.interLLModule) +
             "+套管(1113):" & CTDbl(m_result.interTQModule) +
             "+小机包(974):" & CTDbl(m_result.interXJBModule) +
             "+地沟(946):" & CTDbl(m_result.interDGModule) +
             "+地重柱(1076):" & CTDbl(m_result.interDcModule) +
             "+洞口地沟(946):" & CTDbl(m_result.interZMModule)

        ' As in CalcDCVol, the subtraction has no lower bound, so overlaps larger than the face
        ' area give a negative result.
        calcResult.result -= (m_result.interZJModule + m_result.interHJDModule + m_result.interMtjModule + m_result.interDlctModule + m_result.interZDModule + m_result.interPoleModule + m_result.interJsjModule + m_result.interJCLModule + m_result.interTXJCModule + m_result.interKJZModule + m_result.interQZModule + m_result.interGirderModule + m_result.interLLModule + m_result.interTQModule + m_result.interXJBModule + m_result.interDGModule + m_result.interDcModule + m_result.interZMModule) '扣除相交面积

        '处理检查内容
        GetDedectionsCheckContent(dcModuleFaceArr, colRemoves, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub


#End Region

End Class
