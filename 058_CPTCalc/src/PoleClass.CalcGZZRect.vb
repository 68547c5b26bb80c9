' Computes the quantity results for a rectangular pole element from its two side values xVal and
' yVal, using the element's unioned solid, its face set and height fields kept on the class. It
' first builds one characteristic string and reads two parallel sets of calculation modes. It then
' walks the rule keys from GetClassnameCount that GetAppliedCountItem accepts, producing up to two
' CalcResult values per key: CRZCZF collected into qty and CRZCZFQD into qtyQD. Most keys delegate
' to CalcGZZ* helpers, computing once and sharing one result when both sides agree and twice
' otherwise, while threshold keys store whole Collections of results. When PubModule.isQDDERule is
' set, both collections are handed in a fixed order to the result-building methods at the end.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BaseControlLib.PubClass
Imports CptLib
Imports ElevationLib
Imports ProjectXmlAndImge.Graph
Imports RevitLib.RevitDBOClass
Imports System.Windows.Interop
Imports Func

Partial Public Class PoleClass
    Inherits BaseGraphy


    '****************计算构造柱矩形面积************************************************************************
    Public Sub CalcGZZRect(xVal As Integer, yVal As Integer)
        ' Unions all solids of curEle at fine detail into one Solid. This single solid is reused
        ' by every area and volume helper in the loop, and GetPoleMoudle derives the face set
        ' poleModule from it, so both must exist before any rule key is processed.
        Dim m_solid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        Dim poleModule As FaceArray = GetPoleMoudle(m_solid)
        '计算散水，垫层，保温层的量
        CalcCoverLB(curEle, False)

        ' These defaults (-1 and empty strings) stay in place when GetTQD assigns nothing; they
        ' then flow unchanged into IsMs, AddTQDCharacteristic and AddTQDRemark.
        Dim jdTQD As Integer = -1, yslTQD As Integer = -1
        Dim nameTQD As String = String.Empty, StandardTQD As String = ""
        GetTQD(curEle, "水平定位面", jdTQD, yslTQD, nameTQD, StandardTQD)
        Dim bzms As Boolean = IsMs(nameTQD)

        ' Each element enumerated from this collection is used as a rule key string in the loop
        ' below; it decides which quantities are attempted, while filterModule decides which of
        ' them are actually processed.
        Dim classnameCount As Collection = GetClassnameCount(MemoryProperDataClass.CurType) 'key为类型名称构件名称，item为次数
        '声明变量，用来存储计算规则所产生的工程量，qty für quantity Menge(德文英文及中文拼音缩写)
        Dim qty As Collection = New Collection 'key为类型名称构件名称，item为体积或面积
        ' qtyQD mirrors qty for the second result set. Collection.Add throws on a duplicate key,
        ' so each rule key can be added to each collection only once per call.
        Dim qtyQD As Collection = New Collection 'key为类型名称构件名称，item为体积或面积
        Dim varCurType As String = MemoryProperDataClass.CurType '记录当前计算构件的类型，用其作为获取构件用清单及定额获取符合的子目
        '记录当前的计算单位，用构件类型名称+构件的实例名称+单位作为key，工程量作为值
        Dim classnameCountUint As String = String.Empty
        ' A key that this collection does not contain is skipped entirely and leaves no entry in
        ' qty or qtyQD.
        Dim filterModule As Collection = GetAppliedCountItem() '获取适用的计算规则的项目

        '获取计算的方式,是面积还是体积
        Dim vmZC As CalcMethod = GetMethodValue(qddefine_zc) 'Body柱Grundkörper column Corp de pilier(德法英文及中文拼音缩写)
        Dim vmZF As CalcMethod = GetMethodValue(qddefine_zf) '周边Umfang periphery perimeter(德法英文及中文拼音缩写)
        Dim vmZM As CalcMethod = GetMethodValue(qddefine_zm) '支模Formen formwork coffrage(德法英文及中文拼音缩写)
        Dim vmDS As CalcMethod = GetMethodValue(qddefine_ds) '底面flachen surfaces face(德法英文及中文拼音缩写)
        Dim vmZCQD As CalcMethod = GetMethodQDValue(qddefine_zc) 'Body柱Grundkörper column Corp de pilier(德法英文及中文拼音缩写)
        Dim vmZFQD As CalcMethod = GetMethodQDValue(qddefine_zf) '周边Umfang periphery perimeter(德法英文及中文拼音缩写)
        Dim vmZMQD As CalcMethod = GetMethodQDValue(qddefine_zm) '支模Formen formwork coffrage(德法英文及中文拼音缩写)
        Dim vmDSQD As CalcMethod = GetMethodQDValue(qddefine_ds) '底面flachen surfaces face(德法英文及中文拼音缩写)
        ' tempchar is built by appending in a fixed order: element parameters, TQD data, the
        ' LTLDTZ type value, LTWZSD, the zc and zcHeight values, then annotations. Every
        ' CalcResult made in the loop receives the final string, so it must be complete before the
        ' loop starts.
        Dim tempchar As String = ""
        AddCharacteristic(curEle, tempchar) '构件本身的参数
        AddTQDCharacteristic(jdTQD, yslTQD, bzms, StandardTQD, tempchar)
        ' Reads the LTLDTZ parameter from the element's type, not from the instance.
        Dim tzd As String = GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), LTLDTZ, PubModule.m_doc) '特征点
        AddCharacteristic(LTLDTZ, tzd, tempchar)
        AddCharacteristic(LTWZSD, LTCT, tempchar) '砼拌合
        '计算周长
        Dim zc As Double = (xVal + yVal) * 2 / 1000
        AddCharacteristic(LTBZ, CTDbl(zc), tempchar)
        ' zcHeight is divided by 1000 the same way as zc, so both characteristic entries share one
        ' scale.
        AddCharacteristic(LTZGD, CTDbl(zcHeight / 1000), tempchar)

        AddAnnotation(curEle, tempchar)
        ' Enumerates the elements of classnameCount as strings; the Select Case below matches each
        ' against the rule constants.
        For Each tmpKey As String In classnameCount
            If filterModule.Contains(tmpKey) Then
                ' A fresh itemResultsOver per key collects deduction details from the overlap and
                ' module helpers, so entries from one key never reach another key's check content.
                Dim itemResultsOver As New Collection
                ' CRZCZF feeds qty and CRZCZFQD feeds qtyQD; both start with the same
                ' characteristic and remark. Branches that need only one computation add CRZCZF to
                ' both collections, so the same object then sits under the key in each.
                Dim CRZCZF As New CalcResult With {
                    .characteristic = tempchar,
                    .remark = GetRemark(curEle, curValue.cptClass, tmpKey)
                }
                Dim CRZCZFQD As New CalcResult With {
                    .characteristic = tempchar,
                    .remark = GetRemark(curEle, curValue.cptClass, tmpKey)
                }
                Select Case tmpKey
                    Case LTGJZGZ '构件高,体积,面积
                        ' The result is height / 1000, and the same CalcResult instance is stored
                        ' in both collections.
                        CRZCZF.formula = LTGZZGD + CTDbl(height / 1000)
                        CRZCZF.result = height / 1000
                        qty.Add(CRZCZF, tmpKey)
                        qtyQD.Add(CRZCZF, tmpKey)
                        Continue For
                    Case LTSJJMKD
                        CRZCZF.formula = LTKKHGD + CTDbl(xVal / 1000) + LTKKHGDA + CTDbl(yVal / 1000)
                        ' Plan area of the rectangle; for 240 by 370 the result is 240 * 370 /
                        ' 1000 / 1000 = 0.0888.
                        CRZCZF.result = xVal * yVal / 1000 / 1000
                        qty.Add(CRZCZF, tmpKey)
                        qtyQD.Add(CRZCZF, tmpKey)
                        Continue For
                    Case LTZM '支模按周边计算
                        ' Applies the TQD data to both results; the remark fields are then set to
                        ' volRemark, so that is the remark they carry afterwards.
                        AddTQDRemark(jdTQD, yslTQD, bzms, StandardTQD, CRZCZF, CRZCZFQD) '增加特征点起点终点
                        CRZCZF.remark = volRemark
                        CRZCZFQD.remark = volRemark

                        ' Without isQDDERule this key is dropped here and leaves no entry in qty
                        ' or qtyQD.
                        If Not PubModule.isQDDERule Then Continue For

                        Dim listQD1 As ArrayList = Nothing  '用于存东方到底项目的值
                        Dim listQD2 As ArrayList = Nothing  '用于存清单项目的值
                        ' When a user rule is found and both heights match, one CalcGZZrectVol
                        ' call with listQD1 serves both sides. Otherwise, including when
                        ' GetUserDefineRule returns False, the element is computed twice: zcHeight
                        ' with listQD1 into CRZCZF and zcHeightQD with listQD2 into CRZCZFQD.
                        If GetUserDefineRule(varCurType, tmpKey, listQD1, listQD2) Then
                            If zcHeight = zcHeightQD Then
                                CalcGZZrectVol(curEle, m_solid, xVal, yVal, zcHeight, listQD1, Nothing, CRZCZF, tmpKey)
                                qty.Add(CRZCZF, tmpKey)
                                qtyQD.Add(CRZCZF, tmpKey)
                                Continue For
                            End If
                        End If
                        CalcGZZrectVol(curEle, m_solid, xVal, yVal, zcHeight, listQD1, Nothing, CRZCZF, tmpKey)
                        CalcGZZrectVol(curEle, m_solid, xVal, yVal, zcHeightQD, listQD2, Nothing, CRZCZFQD, tmpKey)
                        qty.Add(CRZCZF, tmpKey)
                        qtyQD.Add(CRZCZFQD, tmpKey)
                        Continue For
                    Case LTZMGD
                        '修改构件高度大于多少时计算，而不是大于一米时 计算
                        If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                            ' A non-empty templeteRemark replaces the remark from GetRemark,
                            ' suffixed with LTM; if it is empty the GetRemark text is kept and any
                            ' height note below is appended to it.
                            CRZCZF.remark = templeteRemark & LTM
                            CRZCZFQD.remark = templeteRemark & LTM
                        End If
                        Dim HHeight As Double = upheight - zcDownHeight
                        ' The note is added only when isPoleAmountByHeight is set and that side's
                        ' own height exceeds PubModule.CGCondition, so the two results can differ:
                        ' with CGCondition 3600, zcHeight 4000 and zcHeightQD 3500, only CRZCZF
                        ' gets the note.
                        If isPoleAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                            CRZCZF.remark += "计算高度大于" & CTDbl(zcHeight) & "MM时计算"
                        End If

                        If isPoleAmountByHeight AndAlso zcHeightQD > PubModule.CGCondition Then
                            CRZCZFQD.remark += "计算高度大于" & CTDbl(zcHeightQD) & "MM时计算"
                        End If
                        ' The remarks are prepared even when this returns, but without isQDDERule
                        ' neither result is added to the collections.
                        If Not PubModule.isQDDERule Then Continue For

                        Dim listQD1 As ArrayList = Nothing  '用于存东方到底项目的值
                        Dim listQD2 As ArrayList = Nothing  '用于存清单项目的值
                        ' Same sharing rule as the previous key: one volume computation for both
                        ' sides when heights match and a user rule exists, otherwise one per side
                        ' with its own height and rule list.
                        If GetUserDefineRule(varCurType, tmpKey, listQD1, listQD2) Then
                            If zcHeight = zcHeightQD Then
                                CalcGZZrectVol(curEle, m_solid, xVal, yVal, zcHeight, listQD1, Nothing, CRZCZF, tmpKey)
                                qty.Add(CRZCZF, tmpKey)
                                qtyQD.Add(CRZCZF, tmpKey)
                                Continue For
                            End If
                        End If
                        '计算各项到定额库中的项目工程量
                        CalcGZZrectVol(curEle, m_solid, xVal, yVal, zcHeight, listQD1, Nothing, CRZCZF, tmpKey)
                        CalcGZZrectVol(curEle, m_solid, xVal, yVal, zcHeightQD, listQD2, Nothing, CRZCZFQD, tmpKey)
                        qty.Add(CRZCZF, tmpKey)
                        qtyQD.Add(CRZCZFQD, tmpKey)
                        Continue For
                    ' Same remark and height-note handling as the previous key, but the quantity
                    ' comes from CalcGZZrectArea over the poleModule faces instead of a volume
                    ' helper.
                    Case LTMB '模板按面积计算, 构件底面-没有洞口扣除的面积-水平投影的面积
                        '修改构件高度大于多少时计算，而不是大于一米时 计算
                        If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                            CRZCZF.remark = templeteRemark & LTM
                            CRZCZFQD.remark = templeteRemark & LTM
                        End If
                        Dim HHeight As Double = upheight - zcDownHeight

                        If isPoleAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                            CRZCZF.remark += "计算高度大于" & CTDbl(zcHeight) & "MM时计算"
                        End If


                        If isPoleAmountByHeight AndAlso zcHeightQD > PubModule.CGCondition Then
                            CRZCZFQD.remark += "计算高度大于" & CTDbl(zcHeightQD) & "MM时计算"
                        End If

                        If Not PubModule.isQDDERule Then Continue For

                        Dim listQD1 As ArrayList = Nothing  '用于存东方到底项目的值
                        Dim listQD2 As ArrayList = Nothing  '用于存清单项目的值
                        ' The 0 and Nothing arguments are passed identically on both sides, so
                        ' only the height, rule list and target result differ between the two
                        ' calls.
                        If GetUserDefineRule(varCurType, tmpKey, listQD1, listQD2) Then
                            If zcHeight = zcHeightQD Then
                                '编制计算细则
                                CalcGZZrectArea(curEle, m_solid, poleModule, xVal, yVal, zcHeight, listQD1, 0, Nothing, CRZCZF, tmpKey)
                                qty.Add(CRZCZF, tmpKey)
                                qtyQD.Add(CRZCZF, tmpKey)
                                Continue For
                            End If
                        End If
                        '编制计算细则
                        CalcGZZrectArea(curEle, m_solid, poleModule, xVal, yVal, zcHeight, listQD1, 0, Nothing, CRZCZF, tmpKey)
                        CalcGZZrectArea(curEle, m_solid, poleModule, xVal, yVal, zcHeightQD, listQD2, 0, Nothing, CRZCZFQD, tmpKey)
                        qty.Add(CRZCZF, tmpKey)
                        qtyQD.Add(CRZCZFQD, tmpKey)
                        Continue For
                    Case LTWQMJJSJ '外墙模板按接触面积计算
                        ' With isQDDERule set, CalcGZZRectJSJ computes the contact area, once for
                        ' both sides when heights match and a user rule is found, else once per
                        ' side.
                        If PubModule.isQDDERule Then
                            Dim listQD1 As ArrayList = Nothing  '用于存东方到底项目的值
                            Dim listQD2 As ArrayList = Nothing  '用于存清单项目的值
                            If GetUserDefineRule(varCurType, tmpKey, listQD1, listQD2) Then
                                If zcHeight = zcHeightQD Then
                                    '编制计算细则
                                    CalcGZZRectJSJ(curEle, m_solid, poleModule, xVal, yVal, zcHeight, listQD1, CRZCZF, tmpKey)
                                    qty.Add(CRZCZF, tmpKey)
                                    qtyQD.Add(CRZCZF, tmpKey)
                                    Continue For
                                End If
                            End If
                            '编制计算细则
                            CalcGZZRectJSJ(curEle, m_solid, poleModule, xVal, yVal, zcHeight, listQD1, CRZCZF, tmpKey)
                            CalcGZZRectJSJ(curEle, m_solid, poleModule, xVal, yVal, zcHeightQD, listQD2, CRZCZFQD, tmpKey)
                            qty.Add(CRZCZF, tmpKey)
                            qtyQD.Add(CRZCZFQD, tmpKey)
                            Continue For
                        End If
                        ' Without isQDDERule the area is built here. The single-argument
                        ' GetUserDefineRule list decides whether girders (with their colRFQGirder
                        ' list) and floors are passed as overlapping elements; a category left
                        ' Nothing is not handed to the overlap calculation.
                        Dim qdItems As ArrayList
                        qdItems = GetUserDefineRule(varCurType, tmpKey) '获取清单项目
                        Dim interElem As New PoleAreaInterElem
                        Dim thickGirder As Double = 0
                        Dim thickBoard As Double = 0
                        Dim interGirder As Collection = Nothing
                        Dim interBoard As Collection = Nothing
                        If qdItems IsNot Nothing AndAlso qdItems.Count > 0 Then
                            If qdItems.Contains(LTLDZL) Then
                                interGirder = colGirder
                                interElem.listInterRFQGirder = colRFQGirder
                            End If
                            If qdItems.Contains(LTLDLB) Then
                                interBoard = colFloor
                            End If
                        End If
                        Dim thickInterOther As Double = 0
                        ' Fills thickBoard, thickGirder and thickInterOther with the overlap
                        ' amounts and records their details in itemResultsOver for the deduction
                        ' check below.
                        GetPoleModuleOverGirderAndBoardArea(curEle, 0, interBoard, interGirder, interElem.listInterRFQGirder, True, False, PubModule.CGCondition, Nothing, Nothing, thickBoard, thickGirder, thickInterOther, itemResultsOver)
                        CRZCZF.formula = LTFKGD + CTDbl(xVal / 1000) +
                                LTKKHGDD + CTDbl(yVal / 1000) + LTXGD + CTDbl(height / 1000) + LTJLMJ +
                                CTDbl(thickGirder / 1000 / 1000) + northWall1 + CTDbl(thickBoard / 1000 / 1000) +
                                subtract + CTDbl(thickInterOther / 1000 / 1000)
                        ' Result is ((xVal + yVal) * 2 + 3600) * height divided by 1000 twice,
                        ' minus each overlap divided the same way; for 240 by 240, height 3000 and
                        ' thickGirder 120000 with no other overlap: (960 + 3600) * 3000 / 1e6 −
                        ' 0.12 = 13.56.
                        CRZCZF.result = ((xVal + yVal) * 2 + 3600) * height / 1000 / 1000 - thickGirder / 1000 / 1000 -
                                    thickBoard / 1000 / 1000 - thickInterOther / 1000 / 1000

                        ' Uses the overload taking poleModule; the LTDMMJ branch passes curEle
                        ' instead.
                        GetDedectionsCheckContent(poleModule, itemResultsOver, MemoryProperDataClass.CurType, tmpKey, CRZCZF)

                        qty.Add(CRZCZF, tmpKey)
                        qtyQD.Add(CRZCZF, tmpKey)
                        Continue For
                    Case LTWQMJJTWQ '外墙木模板接触面积计算
                        If Not PubModule.isQDDERule Then Continue For
                        Dim listQD1 As ArrayList = Nothing  '用于存东方到底项目的值
                        Dim listQD2 As ArrayList = Nothing  '用于存清单项目的值

                        If GetUserDefineRule(varCurType, tmpKey, listQD1, listQD2) Then
                            If zcHeight = zcHeightQD Then
                                ' Besides equal heights, sharing one result also requires the ZM,
                                ' DS and ZC modes of both sides to agree, since CalcGZZRectCGArea
                                ' takes those modes as inputs along with zcUpHeight.
                                If vmZM.mode = vmZMQD.mode AndAlso vmDS.mode = vmDSQD.mode AndAlso vmZC.mode = vmZCQD.mode Then
                                    '编制计算细则
                                    '接触面积范围扩大到柱子周长
                                    CalcGZZRectCGArea(curEle, m_solid, poleModule, xVal, yVal, zcHeight, zcUpHeight, listQD1, vmZM, vmDS, vmZC, 0, Nothing, CRZCZF, tmpKey, tempchar)
                                    qty.Add(CRZCZF, tmpKey)
                                    qtyQD.Add(CRZCZF, tmpKey)
                                    Continue For
                                End If
                            End If
                        End If
                        '编制计算细则
                        '接触面积范围扩大到柱子周长
                        CalcGZZRectCGArea(curEle, m_solid, poleModule, xVal, yVal, zcHeight, zcUpHeight, listQD1, vmZM, vmDS, vmZC, 0, Nothing, CRZCZF, tmpKey, tempchar)
                        ' The QD side uses its own height, upper height, rule list and modes
                        ' throughout.
                        CalcGZZRectCGArea(curEle, m_solid, poleModule, xVal, yVal, zcHeightQD, zcUpHeightQD, listQD2, vmZMQD, vmDSQD, vmZCQD, 0, Nothing, CRZCZFQD, tmpKey, tempchar)
                        qty.Add(CRZCZF, tmpKey)
                        qtyQD.Add(CRZCZFQD, tmpKey)
                        Continue For
                    Case LTWQMJJTWS
                        '默认不细化项目，直接使用东方到底算法
                        If Not PubModule.curCalcRuleName.Contains(LTWQM) AndAlso PubModule.CGCondition = 0 Then '不细分项目，直接添加下面的项目计算
                            AddResult(qty, qtyQD, CRZCZF, tmpKey)
                            Continue For
                        End If
                        ' tmpResult and qtyOver collect one CalcResult per threshold entry and are
                        ' stored as whole Collections under the key, so qty and qtyQD may hold
                        ' either a single CalcResult or a Collection of them.
                        Dim tmpResult As Collection = New Collection
                        Dim qtyOver As Collection = New Collection
                        If PubModule.isQDDERule Then
                            Dim listQD1 As ArrayList = Nothing '用于存东方到底项目的值
                            Dim listQD2 As ArrayList = Nothing '用于存清单项目的值
                            If GetUserDefineRule(varCurType, tmpKey, listQD1, listQD2) Then
                                If zcHeight = zcHeightQD Then
                                    If vmZM.mode = vmZMQD.mode AndAlso vmDS.mode = vmDSQD.mode AndAlso vmZC.mode = vmZCQD.mode Then
                                        '编制计算细则
                                        '接触面积范围扩大到柱子周长
                                        Dim QDAddZC As Collection = Nothing
                                        Dim CGAddZC As Collection = Nothing
                                        ' Fills QDAddZC and CGAddZC as flat lists of pairs:
                                        ' element i is a value multiplied by 1000 before use, and
                                        ' element i + 1 is the key under which that entry's result
                                        ' is stored. Both are read through Count with no Nothing
                                        ' check, so this call is relied on to assign them.
                                        GetItemAddValue(MemoryProperDataClass.CurType, tmpKey, LTZGD, QDAddZC, CGAddZC)
                                        '清单
                                        Dim results As Collection = New Collection
                                        If QDAddZC.Count > 0 Then
                                            For i As Integer = 1 To QDAddZC.Count Step 2
                                                If results.Contains(QDAddZC(i)) Then '行折断面积已经计算过
                                                    ' A copy is taken on every reuse and store because
                                                    ' CRZCZFQD and CRZCZF are overwritten by the next
                                                    ' helper call; without copies every stored entry
                                                    ' would refer to one object.
                                                    CRZCZFQD = CType(results.Item(QDAddZC(i)), CalcResult).Copy
                                                    qtyOver.Add(CRZCZFQD.Copy, QDAddZC(i + 1))
                                                Else
                                                    ' The stored value is scaled before use, so 3.6
                                                    ' becomes 3600 and is passed as tmpThickNess.
                                                    Dim tmpThickNess As Double = QDAddZC(i) * 1000
                                                    CalcGZZRectCGYSArea(curEle, m_solid, poleModule, xVal, yVal, zcHeight, listQD1, tmpThickNess, vmZM, vmDS, vmZC, 0, Nothing, CRZCZFQD, tmpKey, tempchar) '计算超高增加面积
                                                    qtyOver.Add(CRZCZFQD.Copy, QDAddZC(i + 1)) '加入清单项目 
                                                    results.Add(CRZCZFQD.Copy, QDAddZC(i)) '用于存行折断过的面积，key为周边数值
                                                End If
                                            Next
                                        End If
                                        If CGAddZC.Count > 0 Then
                                            For i As Integer = 1 To CGAddZC.Count Step 2
                                                If results.Contains(CGAddZC(i)) Then '行折断面积已经计算过
                                                    ' A CG entry whose value was already computed in the
                                                    ' QD loop reuses that result, since both sides match
                                                    ' on this path.
                                                    CRZCZF = CType(results.Item(CGAddZC(i)), CalcResult).Copy
                                                    tmpResult.Add(CRZCZF.Copy, CGAddZC(i + 1))
                                                Else
                                                    Dim tmpThickNess As Double = CGAddZC(i) * 1000
                                                    CalcGZZRectCGYSArea(curEle, m_solid, poleModule, xVal, yVal, zcHeightQD, listQD2, tmpThickNess, vmZMQD, vmDSQD, vmZCQD, 0, Nothing, CRZCZF, tmpKey, tempchar) '计算超高增加面积
                                                    tmpResult.Add(CRZCZF.Copy, CGAddZC(i + 1)) '加入产浩项目 
                                                    results.Add(CRZCZF.Copy, CGAddZC(i)) '用于存行折断过的面积，key为周边数值
                                                End If
                                            Next
                                        End If
                                        ' The list built from QDAddZC goes into qty and the list
                                        ' built from CGAddZC into qtyQD.
                                        qty.Add(qtyOver, tmpKey)
                                        qtyQD.Add(tmpResult, tmpKey)
                                        Continue For
                                    End If
                                End If
                            End If

                            '编制计算细则
                            '接触面积范围扩大到柱子周长
                            Dim QDAdd As Collection = Nothing
                            ' On this path the heights or modes differ, so each side keeps its own
                            ' cache (qdResults, cgResults) and a value is reused only within its
                            ' own list.
                            Dim CGAdd As Collection = Nothing
                            '清单
                            GetItemAddValue(MemoryProperDataClass.CurType, tmpKey, LTZGD, QDAdd, CGAdd)

                            Dim qdResults As Collection = New Collection
                            If QDAdd.Count > 0 Then
                                For i As Integer = 1 To QDAdd.Count Step 2
                                    If qdResults.Contains(QDAdd(i)) Then '行折断面积已经计算过
                                        CRZCZFQD = CType(qdResults.Item(QDAdd(i)), CalcResult).Copy
                                        qtyOver.Add(CRZCZFQD.Copy, QDAdd(i + 1))
                                    Else
                                        Dim tmpThickNess As Double = QDAdd(i) * 1000
                                        ' QD-list entries use zcHeight, listQD1 and the qty-side
                                        ' modes and are gathered in qtyOver, which is stored in
                                        ' qty.
                                        CalcGZZRectCGYSArea(curEle, m_solid, poleModule, xVal, yVal, zcHeight, listQD1, tmpThickNess, vmZM, vmDS, vmZC, 0, Nothing, CRZCZFQD, tmpKey, tempchar) '计算超高增加面积
                                        qtyOver.Add(CRZCZFQD.Copy, QDAdd(i + 1)) '加入清单项目 
                                        qdResults.Add(CRZCZFQD.Copy, QDAdd(i)) '用于存行折断过的面积，key为周边数值
                                    End If
                                Next
                            End If

                            '产浩
                            Dim cgResults As Collection = New Collection
                            If CGAdd.Count > 0 Then
                                For i As Integer = 1 To CGAdd.Count Step 2
                                    If cgResults.Contains(CGAdd(i)) Then
                                        '行折断面积已经计算过
                                        CRZCZF = CType(cgResults.Item(CGAdd(i)), CalcResult).Copy
                                        tmpResult.Add(CRZCZF.Copy, CGAdd(i + 1))
                                    Else
                                        Dim tmpThickNess As Double = CGAdd(i) * 1000
                                        ' CG-list entries use zcHeightQD, listQD2 and the QD-side
                                        ' modes and are gathered in tmpResult, which is stored in
                                        ' qtyQD.
                                        CalcGZZRectCGYSArea(curEle, m_solid, poleModule, xVal, yVal, zcHeightQD, listQD2, tmpThickNess, vmZMQD, vmDSQD, vmZCQD, 0, Nothing, CRZCZF, tmpKey, tempchar) '计算超高增加面积
                                        tmpResult.Add(CRZCZF.Copy, CGAdd(i + 1)) '加入产浩项目 
                                        cgResults.Add(CRZCZF.Copy, CGAdd(i)) '用于存行折断过的面积，key为周边数值
                                    End If
                                Next
                            End If

                            qty.Add(qtyOver, tmpKey)
                            qtyQD.Add(tmpResult, tmpKey)
                            Continue For
                        End If
                        ' Without isQDDERule, a ZM mode equal to qddefine_flm means no breakdown:
                        ' CRZCZF is added as prepared.
                        If vmZM.mode = qddefine_flm Then '不细化的项目是否计算该项
                            AddResult(qty, qtyQD, CRZCZF, tmpKey)
                            Continue For
                        End If
                        Dim zcAddHeight As Double = 0
                        ' zcAdd comes from GetQDAddValue and zcCGAdd from the single-result
                        ' GetItemAddValue overload; both are read with the same value/key pair
                        ' layout as above.
                        Dim zcAdd As Collection = GetQDAddValue(MemoryProperDataClass.CurType, tmpKey, LTZGD) '找到计算高度增加部分，接触面积要增加，标记清单做法条件下的开始高
                        Dim zcCGAddHeight As Double = 0
                        Dim zcCGAdd As Collection = GetItemAddValue(MemoryProperDataClass.CurType, tmpKey, LTZGD)  '找到计算高度增加部分，接触面积要增加，标记清单做法条件下的开始高
                        Dim filterRules As ArrayList = GetUserDefineRule(varCurType, tmpKey) '获取用户定义恋的项目
                        Dim interElem As New PoleAreaInterElem
                        Dim isInterHole As Boolean = False
                        Dim holes As Collection = Nothing
                        ' Each rule key in filterRules enables one category of overlapping
                        ' elements in interElem. LTLDZM and LTLDZD are narrowed by
                        ' FilterIntersectElement to elements that intersect curEle, and
                        ' isInterHole is set only if that leaves at least one; the other
                        ' categories pass the whole class-level collections.
                        If filterRules IsNot Nothing AndAlso filterRules.Count > 0 Then
                            If filterRules.Contains(LTLDZM) Then

                                interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                                    isInterHole = True '要扣除洞口
                                End If
                            End If
                            If filterRules.Contains(LTLDZD) Then
                                interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                If interElem.colInterZD IsNot Nothing AndAlso interElem.colInterZD.Count > 0 Then
                                    isInterHole = True '要扣除洞口
                                End If
                            End If
                            If filterRules.Contains(LTLDZZ) Then
                                interElem.colInterPole = colPole
                                interElem.listInterRFQPole = colRFQPole
                            End If
                            If filterRules.Contains(LTLDQT) Then
                                interElem.colInterTWall = colTwall
                            End If
                            If filterRules.Contains(LTLDDQ) Then
                                interElem.colinterQwall = colQwall
                            End If
                            If filterRules.Contains(LTLDZL) Then
                                interElem.colInterGirder = colGirder
                                interElem.listInterRFQGirder = colRFQGirder
                            End If
                            If filterRules.Contains(LTLDLB) Then
                                interElem.colInterBoard = colFloor
                            End If
                            If filterRules.Contains(LTLDTTSPB) Then '添加台阶平台板
                                interElem.colInterStairsLanding = colStairsLanding
                            End If
                            If filterRules.Contains(LTLDJCL) Then
                                interElem.colInterJCL = colJCL
                            End If
                            If filterRules.Contains(LTLDKC) Then
                                interElem.colInterMCD = colMCD
                            End If

                        End If
                        ' zczGZGD caches one result per zcAdd value, as in the branches above.
                        Dim zczGZGD As New Collection
                        If zcAdd.Count > 0 Then
                            For i As Integer = 1 To zcAdd.Count Step 2
                                If zczGZGD.Contains(zcAdd(i)) Then
                                    CRZCZF = CType(zczGZGD.Item(zcAdd(i)), CalcResult).Copy
                                    tmpResult.Add(CRZCZF.Copy, zcAdd(i + 1))
                                Else
                                    zcAddHeight = zcAdd(i) * 1000
                                    ' Only values below zcHeight produce an entry: with zcHeight
                                    ' 4500, a value 3.6 gives 3600 and is computed, while 5 gives
                                    ' 5000 and adds nothing, not even a cache entry.
                                    If zcHeight > zcAddHeight Then
                                        ' Seeds formula and result with twice the side sum before
                                        ' CalcGZZCGModule receives CRZCZF; for 240 by 370 the seed
                                        ' result is 1.22. holes is still Nothing when passed.
                                        CRZCZF.formula = LTSJ + CTDbl(xVal / 1000) + LTKKHGDD + CTDbl(yVal / 1000) + LTRLMJXHKDKK
                                        CRZCZF.result = ((xVal + yVal) * 2) / 1000
                                        CalcGZZCGModule(curEle, m_solid, poleModule, isInterHole, False, zcAddHeight, 0, vmDS.mode, vmZC.mode, vmZM.mode, interElem, holes, tmpKey, CRZCZF, itemResultsOver, tempchar)
                                        ' zcAdd entries go into tmpResult and zcCGAdd entries into
                                        ' qtyOver; both collections are then handed to AddResult
                                        ' together.
                                        tmpResult.Add(CRZCZF.Copy, zcAdd(i + 1))
                                        zczGZGD.Add(CRZCZF.Copy, zcAdd(i))
                                    End If
                                End If
                            Next
                        End If
                        If zcCGAdd.Count > 0 Then

                            ' zcCGAdd entries have no cache, so a repeated value is computed again
                            ' under its own key; CRZCZFQD is overwritten each time and stored as a
                            ' copy.
                            For i As Integer = 1 To zcCGAdd.Count Step 2
                                zcCGAddHeight = zcCGAdd(i) * 1000
                                If zcHeight > zcCGAddHeight Then
                                    CRZCZFQD.formula = LTSJ + CTDbl(xVal / 1000) + LTKKHGDD + CTDbl(yVal / 1000) + LTRLMJXHKDKK
                                    CRZCZFQD.result = (xVal + yVal) * 2 / 1000
                                    CalcGZZCGModule(curEle, m_solid, poleModule, isInterHole, False, zcCGAddHeight, 0, vmDS.mode, vmZC.mode, vmZM.mode, interElem, holes, tmpKey, CRZCZFQD, itemResultsOver, tempchar)
                                    qtyOver.Add(CRZCZFQD.Copy, zcCGAdd(i + 1))
                                End If
                            Next
                        End If
                        ' AddResult receives both threshold collections and places them under this
                        ' key.
                        AddResult(qty, qtyQD, qtyOver, tmpResult, tmpKey)
                        Continue For
                    ' Follows the same structure as the previous key but computes through
                    ' CalcGZZrectCGYXArea and CalcGZZCGModule1, the latter without
                    ' itemResultsOver.
                    Case LTWQMJJTWD '外墙木模板接触面积-洞口处单独计算的墙体
                        '默认不细化项目，直接使用东方到底算法
                        If Not PubModule.curCalcRuleName.Contains(LTWQM) AndAlso PubModule.CGCondition = 0 Then '不细分项目，直接添加下面的项目计算
                            AddResult(qty, qtyQD, CRZCZF, tmpKey)
                            Continue For
                        End If
                        Dim tmpResult As Collection = New Collection
                        Dim qtyOver As Collection = New Collection
                        If PubModule.isQDDERule Then

                            Dim listQD1 As ArrayList = Nothing  '用于存东方到底项目的值
                            Dim listQD2 As ArrayList = Nothing  '用于存清单项目的值
                            If GetUserDefineRule(varCurType, tmpKey, listQD1, listQD2) Then
                                If zcHeight = zcHeightQD Then
                                    If vmZM.mode = vmZMQD.mode AndAlso vmDS.mode = vmDSQD.mode AndAlso vmZC.mode = vmZCQD.mode Then
                                        '编制计算细则
                                        '接触面积范围扩大到柱子周长
                                        Dim QDAddZC As Collection = Nothing
                                        Dim CGAddZC As Collection = Nothing
                                        GetItemAddValue(MemoryProperDataClass.CurType, tmpKey, LTZGD, QDAddZC, CGAddZC)
                                        '清单
                                        Dim results As Collection = New Collection
                                        If QDAddZC.Count > 0 Then
                                            For i As Integer = 1 To QDAddZC.Count Step 2
                                                If results.Contains(QDAddZC(i)) Then '行折断面积已经计算过
                                                    CRZCZFQD = CType(results.Item(QDAddZC(i)), CalcResult).Copy
                                                    qtyOver.Add(CRZCZFQD.Copy, QDAddZC(i + 1))
                                                Else
                                                    Dim tmpThickNess As Double = QDAddZC(i) * 1000
                                                    ' QD-list entries again use zcHeight, listQD1 and
                                                    ' qty-side modes and collect in qtyOver for qty.
                                                    CalcGZZrectCGYXArea(curEle, m_solid, poleModule, xVal, yVal, zcHeight, listQD1, tmpThickNess, vmZM, vmDS, vmZC, 0, Nothing, CRZCZFQD, tmpKey, tempchar) '计算超高增加面积
                                                    qtyOver.Add(CRZCZFQD.Copy, QDAddZC(i + 1)) '加入清单项目 
                                                    results.Add(CRZCZFQD.Copy, QDAddZC(i)) '用于存行折断过的面积，key为周边数值
                                                End If
                                            Next
                                        End If
                                        If CGAddZC.Count > 0 Then
                                            For i As Integer = 1 To CGAddZC.Count Step 2
                                                If results.Contains(CGAddZC(i)) Then '行折断面积已经计算过
                                                    CRZCZF = CType(results.Item(CGAddZC(i)), CalcResult).Copy
                                                    tmpResult.Add(CRZCZF.Copy, CGAddZC(i + 1))
                                                Else
                                                    Dim tmpThickNess As Double = CGAddZC(i) * 1000
                                                    ' CG-list entries use zcHeightQD, listQD2 and
                                                    ' QD-side modes and collect in tmpResult for qtyQD.
                                                    CalcGZZrectCGYXArea(curEle, m_solid, poleModule, xVal, yVal, zcHeightQD, listQD2, tmpThickNess, vmZMQD, vmDSQD, vmZCQD, 0, Nothing, CRZCZF, tmpKey, tempchar) '计算超高增加面积
                                                    tmpResult.Add(CRZCZF.Copy, CGAddZC(i + 1)) '加入产浩项目 
                                                    results.Add(CRZCZF.Copy, CGAddZC(i)) '用于存行折断过的面积，key为周边数值
                                                End If
                                            Next
                                        End If
                                        qty.Add(qtyOver, tmpKey)
                                        qtyQD.Add(tmpResult, tmpKey)
                                        Continue For
                                    End If
                                End If
                            End If

                            '编制计算细则
                            '接触面积范围扩大到柱子周长
                            Dim QDAdd As Collection = Nothing
                            Dim CGAdd As Collection = Nothing
                            '清单
                            GetItemAddValue(MemoryProperDataClass.CurType, tmpKey, LTZGD, QDAdd, CGAdd)

                            Dim qdResults As Collection = New Collection
                            If QDAdd.Count > 0 Then
                                For i As Integer = 1 To QDAdd.Count Step 2
                                    If qdResults.Contains(QDAdd(i)) Then '行折断面积已经计算过
                                        CRZCZFQD = CType(qdResults.Item(QDAdd(i)), CalcResult).Copy
                                        qtyOver.Add(CRZCZFQD.Copy, QDAdd(i + 1))
                                    Else

                                        Dim tmpThickNess As Double = QDAdd(i) * 1000
                                        ' Separate-path QD entries; cached in qdResults only, so
                                        ' CG values equal to these are computed again below.
                                        CalcGZZrectCGYXArea(curEle, m_solid, poleModule, xVal, yVal, zcHeight, listQD1, tmpThickNess, vmZM, vmDS, vmZC, 0, Nothing, CRZCZFQD, tmpKey, tempchar) '计算超高增加面积
                                        qtyOver.Add(CRZCZFQD.Copy, QDAdd(i + 1)) '加入清单项目 
                                        qdResults.Add(CRZCZFQD.Copy, QDAdd(i)) '用于存行折断过的面积，key为周边数值
                                    End If
                                Next
                            End If

                            '产浩
                            Dim cgResults As Collection = New Collection
                            If CGAdd.Count > 0 Then
                                For i As Integer = 1 To CGAdd.Count Step 2
                                    If cgResults.Contains(CGAdd(i)) Then
                                        '行折断面积已经计算过
                                        CRZCZF = CType(cgResults.Item(CGAdd(i)), CalcResult).Copy
                                        tmpResult.Add(CRZCZF.Copy, CGAdd(i + 1))
                                    Else
                                        Dim tmpThickNess As Double = CGAdd(i) * 1000
                                        ' Separate-path CG entries, cached in cgResults and stored
                                        ' in tmpResult for qtyQD.
                                        CalcGZZrectCGYXArea(curEle, m_solid, poleModule, xVal, yVal, zcHeightQD, listQD2, tmpThickNess, vmZMQD, vmDSQD, vmZCQD, 0, Nothing, CRZCZF, tmpKey, tempchar) '计算超高增加面积
                                        tmpResult.Add(CRZCZF.Copy, CGAdd(i + 1)) '加入产浩项目 
                                        cgResults.Add(CRZCZF.Copy, CGAdd(i)) '用于存行折断过的面积，key为周边数值
                                    End If

                                Next
                            End If

                            qty.Add(qtyOver, tmpKey)
                            qtyQD.Add(tmpResult, tmpKey)
                            Continue For
                        End If

                        '不计超高墙体的面积
                        If vmZM.mode = qddefine_flm Then
                            AddResult(qty, qtyQD, CRZCZF, tmpKey)
                            Continue For
                        End If

                        Dim zcAddHeight As Double = 0
                        Dim zcAdd As Collection = GetQDAddValue(MemoryProperDataClass.CurType, tmpKey, LTZGD) '找到计算高度增加部分，接触面积要增加，标记清单做法条件下的开始高
                        Dim zcCGAddHeight As Double = 0
                        Dim zcCGAdd As Collection = GetItemAddValue(MemoryProperDataClass.CurType, tmpKey, LTZGD)  '找到计算高度增加部分，接触面积要增加，标记清单做法条件下的开始高

                        Dim filterRules As ArrayList = GetUserDefineRule(varCurType, tmpKey) '获取用户定义恋的项目，获取需要扣除的洞口的条件
                        Dim interElem As New PoleAreaInterElem
                        Dim isInterHole As Boolean = False
                        Dim holes As Collection = Nothing
                        ' Builds interElem and isInterHole exactly as in the previous key, from
                        ' the same rule list.
                        If filterRules IsNot Nothing AndAlso filterRules.Count > 0 Then
                            If filterRules.Contains(LTLDZM) Then

                                interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                                    isInterHole = True '要扣除洞口
                                End If
                            End If
                            If filterRules.Contains(LTLDZD) Then
                                interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                If interElem.colInterZD IsNot Nothing AndAlso interElem.colInterZD.Count > 0 Then
                                    isInterHole = True '要扣除洞口
                                End If
                            End If
                            If filterRules.Contains(LTLDZZ) Then
                                interElem.colInterPole = colPole
                                interElem.listInterRFQPole = colRFQPole
                            End If
                            If filterRules.Contains(LTLDQT) Then
                                interElem.colInterTWall = colTwall
                            End If
                            If filterRules.Contains(LTLDDQ) Then
                                interElem.colinterQwall = colQwall
                            End If
                            If filterRules.Contains(LTLDZL) Then
                                interElem.colInterGirder = colGirder
                                interElem.listInterRFQGirder = colRFQGirder
                            End If
                            If filterRules.Contains(LTLDLB) Then
                                interElem.colInterBoard = colFloor
                            End If
                            If filterRules.Contains(LTLDTTSPB) Then
                                interElem.colInterStairsLanding = colStairsLanding
                            End If
                            If filterRules.Contains(LTLDJCL) Then
                                interElem.colInterJCL = colJCL
                            End If
                            If filterRules.Contains(LTLDKC) Then
                                interElem.colInterMCD = colMCD
                            End If
                        End If
                        Dim zczGZGD As Collection = New Collection
                        If zcAdd.Count > 0 Then
                            For i As Integer = 1 To zcAdd.Count Step 2
                                If zczGZGD.Contains(zcAdd(i)) Then
                                    CRZCZF = CType(zczGZGD.Item(zcAdd(i)), CalcResult).Copy
                                    tmpResult.Add(CRZCZF.Copy, zcAdd(i + 1))
                                Else
                                    zcAddHeight = zcAdd(i) * 1000
                                    ' Here each entry is tested by comparing zcHeight with
                                    ' PubModule.CGCondition rather than with zcAddHeight, so all
                                    ' entries of the list pass or fail together; zcAddHeight is
                                    ' still the value CalcGZZCGModule1 receives.
                                    If zcHeight > PubModule.CGCondition Then
                                        CRZCZF.formula = LTSJ + CTDbl(xVal / 1000) + LTKKHGDD + CTDbl(yVal / 1000) + LTRLMJXHKDKK
                                        CRZCZF.result = ((xVal + yVal) * 2) / 1000
                                        CalcGZZCGModule1(curEle, m_solid, poleModule, isInterHole, False, zcAddHeight, 0, vmDS.mode, vmZC.mode, vmZM.mode, interElem, holes, tmpKey, CRZCZF, tempchar)
                                        tmpResult.Add(CRZCZF.Copy, zcAdd(i + 1))
                                        zczGZGD.Add(CRZCZF.Copy, zcAdd(i))
                                    End If
                                End If
                            Next
                        End If
                        If zcCGAdd.Count > 0 Then

                            For i As Integer = 1 To zcCGAdd.Count Step 2
                                zcCGAddHeight = zcCGAdd(i) * 1000
                                ' Same CGCondition test for the zcCGAdd list; passing entries go
                                ' to qtyOver with no cache.
                                If zcHeight > PubModule.CGCondition Then
                                    CRZCZFQD.formula = LTSJ + CTDbl(xVal / 1000) + LTKKHGDD + CTDbl(yVal / 1000) + LTRLMJXHKDKK
                                    CRZCZFQD.result = (xVal + yVal) * 2 / 1000
                                    CalcGZZCGModule1(curEle, m_solid, poleModule, isInterHole, False, zcCGAddHeight, 0, vmDS.mode, vmZC.mode, vmZM.mode, interElem, holes, tmpKey, CRZCZFQD, tempchar)
                                    qtyOver.Add(CRZCZFQD.Copy, zcCGAdd(i + 1))
                                End If
                            Next
                        End If
                        AddResult(qty, qtyQD, qtyOver, tmpResult, tmpKey)
                        Continue For
                    Case LTDMMJ
                        ' Only with IsUserDefineRule are formula and result set to the plan area;
                        ' otherwise CRZCZF keeps what its initializer left and is still added to
                        ' both collections.
                        If PubModule.IsUserDefineRule Then
                            CRZCZF.formula = LTKKHGD + CTDbl(xVal / 1000) + LTKKHGDB + CTDbl(yVal / 1000)
                            CRZCZF.result = xVal * yVal / 1000 / 1000
                        End If
                        ' itemResultsOver is empty on this path, since nothing in this branch
                        ' fills it before the check.
                        GetDedectionsCheckContent(curEle, itemResultsOver, MemoryProperDataClass.CurType, tmpKey, CRZCZF)

                        qty.Add(CRZCZF, tmpKey)
                        qtyQD.Add(CRZCZF, tmpKey)
                        Continue For
                    Case LTFM '非模按周边计算
                        If Not PubModule.isQDDERule Then Continue For
                        Dim listQD1 As ArrayList = Nothing  '用于存东方到底项目的值
                        Dim listQD2 As ArrayList = Nothing  '用于存清单项目的值
                        If GetUserDefineRule(varCurType, tmpKey, listQD1, listQD2) Then
                            If zcHeight = zcHeightQD Then
                                ' The ZF mode, not ZM, is compared here together with DS and ZC,
                                ' matching the modes CalcGZZRectCGVol takes.
                                If vmZF.mode = vmZFQD.mode AndAlso vmDS.mode = vmDSQD.mode AndAlso vmZC.mode = vmZCQD.mode Then
                                    '编制计算细则
                                    CalcGZZRectCGVol(curEle, m_solid, xVal, yVal, zcHeight, listQD1, vmZF, vmDS, vmZC, Nothing, 0, CRZCZF, tmpKey, tempchar)
                                    qty.Add(CRZCZF, tmpKey)
                                    qtyQD.Add(CRZCZF, tmpKey)
                                    Continue For
                                End If
                            End If
                        End If
                        '编制计算细则
                        CalcGZZRectCGVol(curEle, m_solid, xVal, yVal, zcHeight, listQD1, vmZF, vmDS, vmZC, Nothing, 0, CRZCZF, tmpKey, tempchar)
                        CalcGZZRectCGVol(curEle, m_solid, xVal, yVal, zcHeightQD, listQD2, vmZFQD, vmDSQD, vmZCQD, Nothing, 0, CRZCZFQD, tmpKey, tempchar)
                        qty.Add(CRZCZF, tmpKey)
                        qtyQD.Add(CRZCZFQD, tmpKey)
                        Continue For
                    Case Else
                        ' An unmatched key resets curValue's formula and result and adds nothing
                        ' to qty or qtyQD; the loop then moves to the next key.
                        curValue.formula = ""
                        curValue.result = 0
                End Select


            End If
        Next
        ' qty and qtyQD leave the method only here: qty is processed in ZDYDE mode, qtyQD in ZDYQD
        ' mode, then GetQDResult combines both before GetEnterpriseResult runs on qtyQD. Without
        ' isQDDERule the collections built above go nowhere from this method.
        If PubModule.isQDDERule Then
            GetItemResult(qty, Mode.ZDYDE)
            GetItemResult(qtyQD, Mode.ZDYQD)
            GetQDResult(qty, qtyQD)
            GetEnterpriseResult(qtyQD)
        End If
    End Sub
    '*******************************************************************************************************

End Class
