' Works out the quantity items for one wall element in two flows: CalcTLB for ceiling, finish,
' waterproofing and related items, and CalcZJJ for the 墙基础抹灰 item. Each flow reads the element's
' geometry and parameters and builds one characteristic string. It then walks the class-name keys
' of CurType that also appear in the applied items and fills a pair of CalcResult objects per key.
' Under isQDDERule the first result goes to collectionManual, which is processed in ZDYDE mode,
' and the second to collectionMannual, processed in ZDYQD mode. Both collections are then merged
' by GetQDResult, and GetEnterpriseResult runs on collectionMannual.
Imports Autodesk.Revit.DB.Structure
Imports CadLib.CadOperator
Imports Autodesk.Revit.DB
Imports CadLib.CadOperator.Rebar3DSolid
Imports CadLib.CadOperator.CalcGeometry3D
Imports CadLib.CadOperator.CalcGeometry2D
Imports CadLib.CadOperator.CalcGeometry
Imports CadLib.Rebar3DSolidBuilder
Imports CadLib.CadOperator.GraphyBuilder
Imports CptLib
Imports CptLib.CptPublicFunction
Imports CptLib.CptPara
Imports CptLib.CptCalcClass
Imports CadLib.CadOperator.BaseParameter
Imports RevitLib.RevitDBOClass
Imports CadLib.CadOperator.BaseOperator
Imports CadLib.LinqOperator.LinqCommonOperator
Imports CadLib.LinqOperator.LinqCollection
Imports CadLib.CalOperator.ZhDocument
Imports CadLib.CalOperator.Intersect
Imports ElevationLib.MemoryProperDataClass
Imports RevitLib.RevitCommonOperator.AppCommand
Imports System.Windows.Application
Imports System.Windows.Controls
Imports ElevationLib.ElevationClass
Imports CptLib.CptPublicFunction.CptDocument
Imports CptLib.ManualProccessClass
Imports RevitLib.RevitCommonOperator
Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' Builds the TLB item results for curEle. Door, window and hole data is taken at the lower and
    ''' upper bounds of the 起办标高 condition, giving two sets of area, length and formula strings. Set
    ''' 1 feeds the listLb calculation and set 2 feeds the listFLb calculation of each key.
    ''' </summary>
    Private Sub CalcTLB()
        '计算内容列表：天棚，吊顶，铝扣板，内墙漆，外墙漆，木材面漆，涂料墙必用材料，提升工料汇总，木地板
        Dim isExistYDLB As Boolean = True '是否已存在天棚/吊顶/轻钢龙骨
        ' A missing or empty 内容 value leaves isExistYDLB True; only text containing 全新安装 clears
        ' it, which later skips the 楼层内柱、梁间天棚抹灰 key.
        Dim ydContentHas As String = GetProperValue(curEle, m_doc, "内容")
        If Not (ydContentHas Is Nothing OrElse ydContentHas.Length = 0) AndAlso ydContentHas.Contains("全新安装") Then
            isExistYDLB = False
        End If

        '********************初始化墙体基础数据**********************
        Dim len As Integer = CInt(CurGraphy.CalcLen())
        Dim userDefineRule As Boolean = IsUserDefineRule
        ' ply is a class member; maxPly keeps a local copy that every CalcLbVol call receives.
        ply = GetYDLBPly(m_doc, m_app, curEle)
        Dim maxPly As Integer = ply

        Dim qlLen, qlHeightTotal As Integer
        Dim colLB As Collection
        ' colLB is filled from colQL and colFL and is only read by GetQFHeight below.
        AddTwoCollection(colQL, colFL, colLB)
        If Not IsUserDefineRule Then
            ' GetQFHeight fills qlLen and qlHeightTotal by reference, and only when no
            ' user-defined rule applies.
            GetQFHeight(colLB, qlLen, qlHeightTotal)
        End If
        Dim isUserRule As Boolean = IsUserDefineRule

        '*********************初始化墙体面积数据**************
        Dim graphy As CadLib.GraphicsBlock = Nothing
        Dim isCalcLq As Boolean = False
        Dim ls_param_zdy As String
        Dim Result_collection1, Result_collection2 As Collection
        Dim str_area1, _str_formula1 As String
        Dim str_len1, str_area_formula1 As String
        Dim walllen1 As Integer
        Dim str_area2, _str_formula2 As String
        Dim str_len2, str_area_formula2 As String
        Dim walllen2 As Integer
        Dim li_type, li_value As Integer
        Dim tieqidingtype, tieqidingValue As String
        Dim ismaosha As Boolean
        Dim collection3 As Collection
        Dim collection4 As Collection
        Dim strKey As String

        ' Any failure in finding the lowest area graphy or testing it is swallowed, leaving
        ' isCalcLq False, and that flag is read only by the 防水涂料 branch.
        Try
            graphy = GetLowestTopestAreaGraphy(m_doc, m_app, curEle).lowestGraphy
            '挖切墙一定是相交墙，找到需要计算的方案（上方还是下方）
            isCalcLq = IsCalcSingleLB(graphy, colWQM, upheight, downHeight)
        Catch ex As Exception

        End Try

        '------------------------------获取标高参数----------------------------
        Dim min_value As Double = 0
        ' Both bounds start at 0, so if GetConditionValue sets neither, the two hole sets below
        ' are built from the same value.
        Dim max_value As Double = 0
        ls_param_zdy = "起办标高"
        ' GetConditionValue fills min_value and max_value by reference from the 起办标高 condition.
        GetConditionValue(ls_param_zdy, min_value, max_value)
        '-----------------------------分离所有的门窗洞的状态-----------------------
        Call GetLBDoorWindowHoleParam(colMCD, curEle, min_value * 1000 * 1000, Result_collection1)
        ' When min_value equals max_value, this call gets the same input as the one above, which
        ' is what lets later branches calculate once and reuse the result.
        Call GetLBDoorWindowHoleParam(colMCD, curEle, max_value * 1000 * 1000, Result_collection2)

        '******************************定义面积长度变量***********************
        str_area1 = String.Empty
        ' Every string starts empty and every length at 0, so a calculation over an empty hole set
        ' still gets defined values.
        _str_formula1 = String.Empty
        str_len1 = String.Empty
        str_area_formula1 = String.Empty
        walllen1 = 0
        str_area2 = String.Empty
        _str_formula2 = String.Empty
        str_len2 = String.Empty
        str_area_formula2 = String.Empty
        walllen2 = 0

        '-------------------计算门窗洞侧贴面积------------------------------------
        walllen1 = CInt(GetLBMCDAreaFormula(Result_collection1, _str_formula1, str_area1, str_len1, str_area_formula1))
        walllen2 = CInt(GetLBMCDAreaFormula(Result_collection2, _str_formula2, str_area2, str_len2, str_area_formula2))

        '****************************获取特殊点集合数据************************************
        collection3 = New Collection
        collection4 = New Collection
        ' -1 and empty strings are the values handed to GetTQD, which reads the 瓷砖定位 parameter
        ' into type, value and two text outputs by reference.
        li_type = -1
        li_value = -1
        tieqidingtype = String.Empty
        tieqidingValue = ""
        GetTQD(curEle, "瓷砖定位", li_type, li_value, tieqidingtype, tieqidingValue)
        ' ismaosha is decided from the tile-positioning type text alone.
        ismaosha = IsMs(tieqidingtype)

        '*********************************获取分组集合（重新分组方式）*****************************
        Dim collectionLogic As Collection = GetClassnameCount(CurType)
        Dim collectionManual As New Collection
        Dim collectionMannual As New Collection
        Dim tmpCurType As String = CurType
        Dim tmpSubType = String.Empty
        ' AppliedCate serves only as a filter on the loop below.
        Dim AppliedCate As Collection = GetAppliedCountItem()

        '添加特征值
        Dim characteristic As String = ""

        ' characteristic is passed by reference and grows with each AddCharacteristic or
        ' AddTQDCharacteristic call.
        AddCharacteristic(curEle, characteristic)
        AddTQDCharacteristic(li_type, li_value, ismaosha, tieqidingValue, characteristic)
        Dim strBType As String = GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), "B类型", m_doc)
        AddCharacteristic("B类型", strBType, characteristic)
        ' Only polyline and arc graphies add a 截面形式 entry; any other graphy type adds none.
        If TypeOf CurGraphy Is CadLib.PolyLineBlock Then
            AddCharacteristic("截面形式", "多段线形", characteristic)
        ElseIf TypeOf CurGraphy Is CadLib.ArcBlock Then
            AddCharacteristic("截面形式", "弧形", characteristic)
        End If
        ' height is divided by 1000 before it is recorded, e.g. 2800 becomes 2.8.
        AddCharacteristic("高度", CTDbl(height / 1000), characteristic)
        AddAnnotation(curEle, characteristic)

        ' collectionLogic items are read as strings into strKey.
        For Each strKey In collectionLogic
            If AppliedCate.Contains(strKey) Then

                '计算扣减项
                Dim colDefineChild As New Collection
                ' Both results start with the same characteristic and remark. currentResult is
                ' meant for collectionManual and currentResult1 for collectionMannual.
                Dim currentResult As New CalcResult()
                currentResult.characteristic = characteristic
                currentResult.remark = GetRemark(curEle, curValue.cptClass, strKey)
                Dim currentResult1 As New CalcResult()
                currentResult1.characteristic = characteristic
                currentResult1.remark = GetRemark(curEle, curValue.cptClass, strKey)
                Select Case strKey
                    Case "外吊顶天棚抹灰", "楼层内柱、梁间天棚抹灰"
                        ' When the element's content marks a new installation, this key is skipped
                        ' entirely, while 外吊顶天棚抹灰 still goes ahead.
                        If Not isExistYDLB AndAlso (strKey = "楼层内柱、梁间天棚抹灰") Then Continue For
                        ' Without isQDDERule, these two keys get an unfilled result added.
                        If isQDDERule Then
                            Dim listLb As ArrayList = Nothing
                            Dim listFLb As ArrayList = Nothing
                            ' A single calculation is shared by both collections only when a user
                            ' rule is found and both elevation bounds match. Otherwise listLb is
                            ' worked out with set 1 and listFLb with set 2.
                            If GetUserDefineRule(tmpCurType, strKey, listLb, listFLb) AndAlso min_value = max_value Then
                                CalcLBArea(len, listLb, walllen1, str_area1, str_len1, str_area_formula1, _str_formula1, currentResult, strKey)
                                ' Collection keys must be unique, so a key repeated in
                                ' collectionLogic would make Add throw here.
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult, strKey)
                            Else
                                CalcLBArea(len, listLb, walllen1, str_area1, str_len1, str_area_formula1, _str_formula1, currentResult, strKey)
                                CalcLBArea(len, listFLb, walllen2, str_area2, str_len2, str_area_formula2, _str_formula2, currentResult1, strKey)
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult1, strKey)
                            End If

                        Else
                            collectionManual.Add(currentResult, strKey)
                        End If
                    Case "楼层内圈梁间抹灰"
                        ' The tile-positioning remark is written into both results before either
                        ' is calculated.
                        AddTQDRemark(li_type, li_value, ismaosha, tieqidingValue, currentResult, currentResult1)
                        If isQDDERule Then
                            Dim listLb As ArrayList = Nothing
                            Dim listFLb As ArrayList = Nothing
                            If GetUserDefineRule(tmpCurType, strKey, listLb, listFLb) AndAlso min_value = max_value Then
                                ' CalcLbVol also receives maxPly, unlike the area calculations.
                                CalcLbVol(len, maxPly, listLb, walllen1, str_area1, str_len1, str_area_formula1, _str_formula1, currentResult, strKey)
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult, strKey)
                            Else
                                CalcLbVol(len, maxPly, listLb, walllen1, str_area1, str_len1, str_area_formula1, _str_formula1, currentResult, strKey)
                                CalcLbVol(len, maxPly, listFLb, walllen2, str_area2, str_len2, str_area_formula2, _str_formula2, currentResult1, strKey)
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult1, strKey)
                            End If
                        Else
                            ' Without isQDDERule, the result comes from GetDedectionsCheckContent,
                            ' which works on colDefineChild, a new and empty collection for each
                            ' key.
                            GetDedectionsCheckContent(curEle, colDefineChild, CurType, strKey, currentResult)
                            collectionManual.Add(currentResult, strKey)
                        End If
                    Case "楼层内柱、斜撑侧面抹灰"
                        If isQDDERule Then
                            Dim listLb As ArrayList = Nothing
                            Dim listFLb As ArrayList = Nothing
                            If GetUserDefineRule(tmpCurType, strKey, listLb, listFLb) AndAlso min_value = max_value Then
                                CalcLbVol(len, maxPly, listLb, walllen1, str_area1, str_len1, str_area_formula1, _str_formula1, currentResult, strKey)
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult, strKey)
                            Else
                                CalcLbVol(len, maxPly, listLb, walllen1, str_area1, str_len1, str_area_formula1, _str_formula1, currentResult, strKey)
                                CalcLbVol(len, maxPly, listFLb, walllen2, str_area2, str_len2, str_area_formula2, _str_formula2, currentResult1, strKey)
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult1, strKey)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, colDefineChild, CurType, strKey, currentResult)
                            collectionManual.Add(currentResult, strKey)
                        End If
                    Case "其他零星项目及未列项目"

                        If isQDDERule Then
                            Dim listLb As ArrayList = Nothing
                            Dim listFLb As ArrayList = Nothing
                            ' There is no elevation-bound check here, because CalcLbQZJSJ takes
                            ' only the length and the rule list and no hole data.
                            If GetUserDefineRule(tmpCurType, strKey, listLb, listFLb) Then
                                CalcLbQZJSJ(len, listLb, currentResult, strKey)
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult, strKey)
                            Else
                                CalcLbQZJSJ(len, listLb, currentResult, strKey)
                                CalcLbQZJSJ(len, listFLb, currentResult1, strKey)
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult1, strKey)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, colDefineChild, CurType, strKey, currentResult)
                            collectionManual.Add(currentResult, strKey)
                        End If
                    Case "成品箱柜安装", "暴风吊顶龙骨防火板", "轻钢龙骨"

                        If isQDDERule Then
                            Dim listLb As ArrayList = Nothing
                            Dim listFLb As ArrayList = Nothing
                            ' As with the item above, CalcLbLen depends only on len and the rule
                            ' list, so matching bounds are not required.
                            If GetUserDefineRule(tmpCurType, strKey, listLb, listFLb) Then
                                CalcLbLen(len, listLb, currentResult, strKey)
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult, strKey)
                            Else
                                CalcLbLen(len, listLb, currentResult, strKey)
                                CalcLbLen(len, listFLb, currentResult1, strKey)
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult1, strKey)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, colDefineChild, CurType, strKey, currentResult)
                            collectionManual.Add(currentResult, strKey)
                        End If

                    Case "防水砂浆"
                        If isQDDERule Then
                            Dim listLb As ArrayList = Nothing
                            Dim listFLb As ArrayList = Nothing
                            If GetUserDefineRule(tmpCurType, strKey, listLb, listFLb) AndAlso min_value = max_value Then
                                CalcLbMMH(len, listLb, walllen1, str_area1, str_len1, str_area_formula1, _str_formula1, currentResult, strKey)
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult, strKey)
                            Else
                                CalcLbMMH(len, listLb, walllen1, str_area1, str_len1, str_area_formula1, _str_formula1, currentResult, strKey)
                                CalcLbMMH(len, listFLb, walllen2, str_area2, str_len2, str_area_formula2, _str_formula2, currentResult1, strKey)
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult1, strKey)
                            End If

                        Else
                            ' Outside isQDDERule, 防水砂浆 adds its result without any calculation or
                            ' deduction check.
                            collectionManual.Add(currentResult, strKey)
                        End If

                    Case "防水涂料"
                        If isQDDERule Then
                            Dim listLb As ArrayList = Nothing
                            Dim listFLb As ArrayList = Nothing
                            If GetUserDefineRule(tmpCurType, strKey, listLb, listFLb) AndAlso min_value = max_value Then
                                ' CalcLbBrush is the only calculation that receives isCalcLq, the
                                ' flag from the lowest-area test.
                                CalcLbBrush(len, listLb, isCalcLq, walllen1, str_area1, str_len1, str_area_formula1, _str_formula1, currentResult, strKey)
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult, strKey)
                            Else
                                CalcLbBrush(len, listLb, isCalcLq, walllen1, str_area1, str_len1, str_area_formula1, _str_formula1, currentResult, strKey)
                                CalcLbBrush(len, listFLb, isCalcLq, walllen2, str_area2, str_len2, str_area_formula2, _str_formula2, currentResult1, strKey)
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult1, strKey)
                            End If

                        Else
                            GetDedectionsCheckContent(curEle, colDefineChild, CurType, strKey, currentResult)
                            collectionManual.Add(currentResult, strKey)
                        End If

                    Case Else
                        ' The check-face lookup key is the type text followed directly by the item
                        ' key, e.g. type A and key B give AB.
                        Dim checkFaceItem As CheckFace = GetCheckFaceValue(tmpCurType & strKey)
                        If Not checkFaceItem Is Nothing Then
                            Dim deductionAreaFace As Double = 0
                            ' GetCheckFace returns the faces to remove and sets deductionAreaFace
                            ' by reference; the calculation runs only if at least one face comes
                            ' back.
                            Dim deleteFace As Collection = GetCheckFace(m_doc, curEle, checkFaceItem, deductionAreaFace)
                            If Not deleteFace Is Nothing AndAlso deleteFace.Count <> 0 Then
                                ' The element's fine-detail solids are joined into one; if that
                                ' yields Nothing, a single medium-detail solid is used instead.
                                Dim resultBuild As Solid = Intersect.GetUnionSolid(GetSolids(curEle, False, ViewDetailLevel.Fine))
                                If resultBuild Is Nothing Then resultBuild = GetSolid(curEle, ViewDetailLevel.Medium)

                                Dim ListLb As ArrayList = Nothing
                                Dim ListFLb As ArrayList = Nothing
                                If GetUserDefineRule(tmpCurType, strKey, ListLb, ListFLb) Then
                                    CalcLbCheckFaceArea(resultBuild, deductionAreaFace, deleteFace, ListLb, currentResult, strKey)
                                    collectionManual.Add(currentResult, strKey)
                                    collectionMannual.Add(currentResult, strKey)
                                    ' Continue For skips the zeroing at the end of the branch.
                                    Continue For
                                Else
                                    CalcLbCheckFaceArea(resultBuild, deductionAreaFace, deleteFace, ListLb, currentResult, strKey)
                                    CalcLbCheckFaceArea(resultBuild, deductionAreaFace, deleteFace, ListFLb, currentResult1, strKey)
                                    collectionManual.Add(currentResult, strKey)
                                    collectionMannual.Add(currentResult1, strKey)
                                    ' Both results for this key have already been added to their
                                    ' collections.
                                    Continue For
                                End If

                            End If
                        End If
                        ' Reached when there is no check-face setting or no face to remove: the
                        ' result is zeroed but added to neither collection, so the key produces no
                        ' row.
                        currentResult.formula = ""
                        currentResult.result = 0


                End Select

            End If

        Next

        '定额明细
        If isQDDERule Then
            ' collectionManual is processed as quota items and collectionMannual as bill items
            ' before GetQDResult combines them. Only the bill collection then goes to
            ' GetEnterpriseResult.
            GetItemResult(collectionManual, BaseGraphy.Mode.ZDYDE)
            GetItemResult(collectionMannual, BaseGraphy.Mode.ZDYQD)
            GetQDResult(collectionManual, collectionMannual)
            GetEnterpriseResult(collectionMannual)
        End If
    End Sub

    ''' <summary>
    ''' 计算增减价
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcZJJ()

        '清单工作量
        Dim len As Long = CInt(CurGraphy.CalcLen())
        '定额工作量
        Dim userDefineRule As Boolean = IsUserDefineRule
        ' len is taken from the graphy length and rounded by CInt before being widened to Long.
        Dim isUserRule As Boolean = IsUserDefineRule
        ' GetTotalVolume gives cubic feet, Revit's internal unit. Multiplying by 304.8 three times
        ' gives cubic millimetres, so 1 cubic foot becomes 28,316,846.592.
        Dim volume As Double = CalcGeometry3D.GetTotalVolume(curEle) * 304.8 * 304.8 * 304.8

        ' The pole volume step runs only when no user-defined rule applies.
        If Not IsUserDefineRule Then
            '增减墙不用扣柱子
            GetIntersectZJCPoleVol(colPole)
        End If

        Dim collectionDeduction As New Collection
        Dim collectionDeduction1 As New Collection
        Dim collectionLogic As Collection = GetClassnameCount(CurType)
        Dim collectionManual As New Collection
        Dim collectionMannual As New Collection
        Dim tmpCurType As String = CurType
        Dim tmpSubType = String.Empty
        Dim AppliedCate As Collection = GetAppliedCountItem()


        '添加特征值
        Dim characteristic As String = ""

        AddCharacteristic(curEle, characteristic)
        Dim strBType As String = GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), "B类型", m_doc)
        AddCharacteristic("B类型", strBType, characteristic)
        ' Both characteristic values are read from the element's type, not from the instance.
        Dim strZcbz As String = GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), "制冷减强电用途", m_doc)
        AddCharacteristic("制冷减强电用途", strZcbz, characteristic)
        ' zcHeight is divided by 1000 before it is recorded, e.g. 1500 becomes 1.5.
        AddCharacteristic("支撑高度", CTDbl(zcHeight / 1000), characteristic)
        AddAnnotation(curEle, characteristic)

        ' The same filter as in CalcTLB applies: a key is handled only if AppliedCate contains it.
        For Each strKey As String In collectionLogic

            '计算扣减项
            If AppliedCate.Contains(strKey) Then

                Dim colDefineChild As New Collection
                Dim currentResult As New CalcResult()
                currentResult.characteristic = characteristic
                currentResult.remark = GetRemark(curEle, curValue.cptClass, strKey)
                Dim currentResult1 As New CalcResult()
                currentResult1.characteristic = characteristic
                currentResult1.remark = GetRemark(curEle, curValue.cptClass, strKey)
                Select Case strKey
                    Case "墙基础抹灰"
                        ' Polyline and arc graphies both get the 基础 suffix on both remarks; other
                        ' graphy types keep the plain remark.
                        If TypeOf CurGraphy Is CadLib.PolyLineBlock Then
                            currentResult.remark = currentResult.remark & "基础"
                            currentResult1.remark = currentResult1.remark & "基础"
                        ElseIf TypeOf CurGraphy Is CadLib.ArcBlock Then
                            currentResult.remark = currentResult.remark & "基础"
                            currentResult1.remark = currentResult1.remark & "基础"
                        End If
                        If isQDDERule Then
                            Dim listLb As ArrayList = Nothing
                            Dim listFLb As ArrayList = Nothing
                            ' CalcZjcVol works from the whole-element volume and length, so no
                            ' elevation condition decides between one and two calculations.
                            If GetUserDefineRule(tmpCurType, strKey, listLb, listFLb) Then
                                CalcZjcVol(volume, len, listLb, currentResult, strKey)
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult, strKey)
                            Else
                                CalcZjcVol(volume, len, listLb, currentResult, strKey)
                                CalcZjcVol(volume, len, listFLb, currentResult1, strKey)
                                collectionManual.Add(currentResult, strKey)
                                collectionMannual.Add(currentResult1, strKey)
                            End If
                        Else
                            ' Without isQDDERule, the deduction check fills currentResult, and
                            ' only collectionManual receives it.
                            GetDedectionsCheckContent(curEle, colDefineChild, CurType, strKey, currentResult)
                            collectionManual.Add(currentResult, strKey)
                        End If
                    Case Else
                        ' Keys other than 墙基础抹灰 are zeroed and added to neither collection.
                        currentResult.formula = ""
                        currentResult.result = 0

                End Select

            End If

        Next

        '定额明细
        If isQDDERule Then
            ' The post-processing order matches CalcTLB: quota mode, then bill mode, then merging,
            ' then the enterprise result from the bill collection.
            GetItemResult(collectionManual, BaseGraphy.Mode.ZDYDE)
            GetItemResult(collectionMannual, BaseGraphy.Mode.ZDYQD)
            GetQDResult(collectionManual, collectionMannual)
            GetEnterpriseResult(collectionMannual)
        End If
    End Sub
End Class
