' Computes quantity results (an area or a volume) for the current element and its parts, each
' written into a CalcResult as a formula text plus a numeric result. Each Calc method follows the
' same path. It picks deduction candidates from class-level collections according to the rule
' tokens in arrRule, and passes them with the geometry to a shared helper that returns
' per-category deduction amounts. It then builds the base quantity, subtracts the deductions, and
' hands the collected deduction list to GetDedectionsCheckContent. Calc drives the sequence: it
' resets the collections, fills them, then calls CalcJSJ.
Imports Autodesk.Revit.DB
Imports CadLib.CADCommon
Imports Func.FindReference
Imports Func.GetParamValue
Imports CptLib.CalcResultMsgMgr

Partial Public Class JSJClass
    Inherits BasicClass

    '集水井1
    '集水井2

    '集水井顶部外边洞口高程
    '集水井底部外边洞口高程
    ''' <summary>
    ''' 计算集水井 - 筑坟挖方
    ''' </summary>
    ''' <param name="jsjModuleFaceArr">整形体面数组</param>
    ''' <param name="jsjModuleArea">底面面积</param>
    ''' <param name="jsjSolid">几何体</param>
    ''' <param name="perimeter">周长</param>
    ''' <param name="jsjHeight">基础梁或承台底到垫层面的距离</param>
    ''' <param name="isStandard">是否是标准的产品</param>
    Public Sub CalcJsjZmArea(ByVal jsjSolid As Solid, ByVal jsjModuleFaceArr As Autodesk.Revit.DB.FaceArray, ByVal jsjModuleArea As Double, ByVal perimeter As Double,
                            ByVal jsjHeight As Double, ByVal arrRule As ArrayList, ByVal isStandard As Boolean, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        '筑坟挖方  干扰构件 集水井
        Dim jsjInterElem As New JSJInterElem
        ' Filled by GetIndependentFoundationCoverArea with the individual deductions it finds. It
        ' is then passed to GetDedectionsCheckContent at the end, so both calls must use this same
        ' instance.
        Dim colModuleDedec As Collection = New Collection
        ' With a Nothing or empty rule list, jsjInterElem stays a fresh, empty JSJInterElem, so
        ' nothing is filtered in as a deduction candidate. Each token below only adds candidates;
        ' matching is by exact string in the ArrayList.
        If Not (arrRule Is Nothing) AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("Mtj") Then
                ' The Mtj token also brings in slab-edge elements, so both collections are
                ' filtered against curEle under one rule.
                jsjInterElem.ColInterMtj = FilterIntersectElement(curEle, colMtj, True)
                jsjInterElem.ColInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            '计算电渣井扣减
            If arrRule.Contains("DLJ") OrElse arrRule.Contains("DXDLJ") Then
                jsjInterElem.ColInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            '计算 ZD柱墩 扣减
            If arrRule.Contains("ZD柱墩") Then
                jsjInterElem.ColInterZD = FilterIntersectElement(curEle, colZD, True)
            End If
            '计算 JSJ 扣减  基坑计算不扣
            If arrRule.Contains("JSJ") Then
                ' This method checks two separate collections, colJSJ1 and colJSJ2, for this
                ' token, whereas the Dc methods below use colJSJ.
                jsjInterElem.ColInterJSJ1 = FilterIntersectElement(curEle, colJSJ1, True)
                jsjInterElem.ColInterJSJ2 = FilterIntersectElement(curEle, colJSJ2, True)
            End If
            '计算 JCL 筋磁龙 扣减
            If arrRule.Contains("JCL") Then
                jsjInterElem.ColInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If
            '计算  土柱接 扣减
            If arrRule.Contains("TXJ") OrElse arrRule.Contains("TXJ2") Then
                jsjInterElem.ColInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            '计算  Dc(低插头) 扣减  
            If arrRule.Contains("DC低插头") Then
                jsjInterElem.ColInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
            '计算  ZM(低插头) 扣减  
            If arrRule.Contains("ZM低插头") Then
                jsjInterElem.ColInterZM = FilterIntersectElement(curEle, colZM1, True)
            End If
        End If
        '构件体积
        Dim jsjModuleObj As VolumeModuleInfo = GetIndependentFoundationCoverArea(jsjSolid, jsjModuleFaceArr, jsjInterElem, colModuleDedec, countItem)
        ' The standard case converts millimetres to metres on both factors. For example, perimeter
        ' 12000 and jsjHeight 1500 give 12 * 1.5 = 18. The non-standard case takes jsjModuleArea
        ' unchanged, so the caller must already supply it in the output unit.
        If isStandard = True Then
            '长度等于周长，高度等于荒料滑道长度
            calcResult.formula = "æ°´å¹³å‘¨é•¿" & CTDbl(perimeter / 1000.0) & "*垂直高度" & CTDbl(jsjHeight / 1000.0)
            ' The formula is assigned with "=" here, which discards any earlier text; the
            ' deduction labels are appended to it afterwards.
            calcResult.result = perimeter / 1000.0 * jsjHeight / 1000.0
        Else
            calcResult.formula = "底面面积" & CTDbl(jsjModuleArea)
            calcResult.result = jsjModuleArea
        End If
        '计算集水井 - 筑坟挖方 相关构件的扣减工程量信息
        calcResult.formula += "扣减土柱接" & CTDbl(jsjModuleObj.interMtjModule) _
                              & "扣减电梁井" & CTDbl(jsjModuleObj.interDlctModule) _
                              & "扣减柱墩" & CTDbl(jsjModuleObj.interZDModule) _
                              & "扣减集水井" & CTDbl(jsjModuleObj.interJsjModule) _
                              & "扣减筋磁龙" & CTDbl(jsjModuleObj.interJCLModule) _
                              & "扣减土柱接" & CTDbl(jsjModuleObj.interTXJCModule) _
                              & "扣减易地移民低插头" & CTDbl(jsjModuleObj.interDcModule) _
                              & "扣减ZM低插头" & CTDbl(jsjModuleObj.interZMModule)
        ' Exactly the eight values written into the formula above are subtracted, so the text and
        ' the number stay in step. Categories whose rule token was absent had no candidates to
        ' match.
        calcResult.result -= (jsjModuleObj.interMtjModule + jsjModuleObj.interDlctModule + _
        jsjModuleObj.interZDModule + jsjModuleObj.interJsjModule + jsjModuleObj.interJCLModule + jsjModuleObj.interTXJCModule + jsjModuleObj.interDcModule + jsjModuleObj.interZMModule)
        ' This overload takes the face array; the volume method below uses the Solid overload
        ' instead.
        GetDedectionsCheckContent(jsjModuleFaceArr, colModuleDedec, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' 计算集水井圆孔面积
    ''' </summary>
    ''' <param name="holeAreas">圆孔面积</param>
    ''' <param name="holeSideArea">侧面面积</param>
    ''' <param name="holeSideFormula">侧面面积公式</param>
    ''' <param name="holeFaceArr">孔的侧面面集合 </param>
    Public Sub CalcNCArea(ByVal jsjSolid As Solid, ByVal holeFaceArr As Autodesk.Revit.DB.FaceArray, ByVal holeAreas() As Double, ByVal holeSideArea As Double, ByVal holeSideFormula As String,
                          ByVal arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        '计算扣减工程量
        Dim nonJSInterElem As New JSJInterElem
        ' Collects the individual deductions found for the hole faces, for the final
        ' GetDedectionsCheckContent call.
        Dim colModuleDedec As Collection = New Collection

        ' Unlike CalcJsjZmArea, most categories here take the class-level collection as it stands,
        ' with no intersection filtering. Only the Mtj and slab-edge candidates are narrowed
        ' against curEle.
        If Not (arrRule Is Nothing) AndAlso arrRule.Count > 0 Then
            '计算集水井 - 内侧挖方 扣减造景
            If arrRule.Contains("ZJ造景") Then
                nonJSInterElem.ColInterZJ = colZJ
            End If
            '计算集水井 - 内侧挖方 扣减Mtj
            If arrRule.Contains("Mtj") Then
                ' Mtj candidates are filtered with JsJFilterIntersectElement using the class
                ' fields holeUp and holeDown, while slab edges use the ordinary filter.
                nonJSInterElem.ColInterMtj = JsJFilterIntersectElement(curEle, holeUp, holeDown, colMtj, True)
                nonJSInterElem.ColInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            If arrRule.Contains("DC低插头") Then
                nonJSInterElem.ColInterDC = colMtjDC
            End If
            If arrRule.Contains("KJZ砍角柱") Then
                nonJSInterElem.colInterKJZ = colKJZ
            End If
            If arrRule.Contains("QZ墙柱") Then
                nonJSInterElem.colInterQZ = colQZ
            End If
            If arrRule.Contains("联系梁") Then
                nonJSInterElem.colInterGirder = colGirder
            End If
            If arrRule.Contains("拉梁") Then
                nonJSInterElem.colInterLL = colLL
            End If
            If arrRule.Contains("TQ挑墙") Then
                nonJSInterElem.colInterTQ = colTQ
            End If
            If arrRule.Contains("xjb") Then
                nonJSInterElem.colInterXJB = colXJB
            End If
            If arrRule.Contains("ZD柱墩") Then
                nonJSInterElem.ColInterZD = colZD
            End If
        End If

        '圆孔侧面构件的体积
        If Not (jsjSolid Is Nothing) Then
            ' The side-area part is skipped entirely when jsjSolid is Nothing. In that case the
            ' result gets neither the side area nor any deduction, and only the hole areas below
            ' apply.
            Dim coverModule As VolumeModuleInfo = GetIndependentFoundationCoverArea(jsjSolid, holeFaceArr, nonJSInterElem, colModuleDedec, countItem)
            ' The formula is extended with "+=", so whatever the caller already put in
            ' calcResult.formula is kept and this text follows it. The term ends in " +" so that
            ' the hole terms can follow.
            calcResult.formula += " +侧面面积 (" & holeSideFormula &
                        ")−扣减ZJ造景" & CTDbl(coverModule.interZJModule) &
                        "扣减土柱接" & CTDbl(coverModule.interMtjModule) &
                        "扣减柱墩" & CTDbl(coverModule.interZDModule) &
                        "−扣减KJZ" & CTDbl(coverModule.interKJZModule) &
                        "−扣减QZ" & CTDbl(coverModule.interQZModule) &
                        "−扣减联系梁" & CTDbl(coverModule.interGirderModule) &
                        "−扣减拉梁" & CTDbl(coverModule.interLLModule) &
                        "−扣减TQ" & CTDbl(coverModule.interTQModule) &
                        "−扣减小基坝" & CTDbl(coverModule.interXJBModule) &
                        "扣减易地移民低插头" & CTDbl(coverModule.interDcModule) &
                        " +"

            ' The result is likewise added to, not replaced. For example, a side area of 10 with
            ' deductions totalling 1.5 adds 8.5 to the incoming result. Ten deduction values are
            ' subtracted here, matching the ten labels in the formula.
            calcResult.result += (holeSideArea - (coverModule.interZJModule + coverModule.interMtjModule + coverModule.interZDModule + coverModule.interDcModule _
        + coverModule.interKJZModule + coverModule.interQZModule + coverModule.interGirderModule + coverModule.interLLModule + coverModule.interTQModule + coverModule.interXJBModule))
        End If
        '洞口面积
        If Not (holeAreas Is Nothing) Then
            ' With holeAreas of 0.8 and 0.2 after the example above, the net change to the result
            ' is 8.5 - 1.0 = 7.5. A Nothing array skips this step, and an empty array adds
            ' nothing.
            For Each holeArea As Double In holeAreas
                calcResult.formula += " −洞口面积" & CTDbl(holeArea) & " +"
                ' Each hole area is subtracted from the result. Its term ends with " +" so the next term
                ' can follow; the trailing "+" is trimmed below.
                calcResult.result -= holeArea
            Next
        End If
        ' Substring drops only the final character, so a formula ending in " +" keeps its trailing
        ' space. This also cleans up the side-area term when there are no holes.
        If Not (calcResult.formula Is Nothing) AndAlso calcResult.formula.Length > 0 Then
            If calcResult.formula.EndsWith(" +") Then
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
            End If
        End If
        ' The deduction list passed here is the one filled by GetIndependentFoundationCoverArea
        ' above; it stays empty if jsjSolid was Nothing.
        GetDedectionsCheckContent(holeFaceArr, colModuleDedec, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' 计算集水井低插头体积
    ''' </summary>
    ''' <param name="colCurDcElem">基础梁或承台soild 和 以及所有相交的地插头</param>
    ''' <param name="jsjDcSolid">基础梁或承台的地插头soild</param>
    ''' <param name="dcArea">地插头面积</param>
    ''' <param name="dcPly">地插头板厚</param>
    ''' <param name="arrRule">干扰的构件规则</param>
    ''' <param name="colIntersectDc">集合中包含的干扰构件符合条件的柱墩</param>
    ''' <param name="calcResult">计算结果</param>
    ''' <param name="countItem">计算分项名称</param>
    Public Sub CalcJsjDcVol(ByVal colCurDcElem As Collection, ByVal jsjDcSolid As Solid, ByVal dcArea As Double, ByVal dcPly As Double, ByVal arrRule As ArrayList,
                            ByVal colIntersectDc As Collection, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' Stays Nothing when there are no rules, and GetDCAndZMSubVol then receives Nothing in
        ' place of a candidate set.
        Dim jsjDcInterElem As FoundationInterElem = Nothing
        Dim colModuleDedec As New Collection

        If Not (arrRule Is Nothing) AndAlso arrRule.Count > 0 Then
            ' Created only once rules exist. Categories whose token is absent keep whatever
            ' FoundationInterElem gives them by default.
            jsjDcInterElem = New FoundationInterElem

            If arrRule.Contains("ZJ造景") Then
            End If

            If arrRule.Contains("Mtj") Then
                jsjDcInterElem.colInterMtj = FilterZMIntersectElement(colCurDcElem, colMtj)
                ' Unlike CalcJsjDcArea, no separate slab-edge collection is set here. The filtered
                ' slab-edge matches are handed to AddTwoCollection together with colInterMtj
                ' instead.
                AddTwoCollection(Nothing, FilterZMIntersectElement(colCurDcElem, colSlabEdge), jsjDcInterElem.colInterMtj)
            End If

            If arrRule.Contains("DLJ") OrElse arrRule.Contains("DXDLJ") Then
                jsjDcInterElem.colInterDLJC = FilterZMIntersectElement(colCurDcElem, colDLJC)
            End If

            If arrRule.Contains("ZD柱墩") Then
                jsjDcInterElem.colInterZD = FilterZMIntersectElement(colCurDcElem, colZD)
            End If

            If arrRule.Contains("JSJ") Then
                jsjDcInterElem.colInterJSJ = FilterZMIntersectElement(colCurDcElem, colJSJ)
            End If

            If arrRule.Contains("JCL") Then
                jsjDcInterElem.colInterJCL = FilterZMIntersectElement(colCurDcElem, colJCL)
            End If

            If arrRule.Contains("TXJ") OrElse arrRule.Contains("TXJ2") Then
                jsjDcInterElem.colInterTXJC = FilterZMIntersectElement(colCurDcElem, colTXJC)
            End If

            If arrRule.Contains("DC低插头") Then
                ' The DC candidates come from the colIntersectDc parameter rather than the class
                ' field colDc1 that CalcJsjDcArea uses. The caller therefore decides which DC
                ' elements may be deducted.
                jsjDcInterElem.colInterDC1 = FilterZMIntersectElement(colCurDcElem, colIntersectDc)
            End If

            If arrRule.Contains("ZM低插头") Then
                jsjDcInterElem.colInterZM1 = FilterZMIntersectElement(colCurDcElem, colZM1)
            End If
        End If

        ' Deduction volumes are computed from the Solid alone; no face array is involved in this
        ' method.
        Dim jsjDcCoverModuleObj As VolumeModuleInfo = GetDCAndZMSubVol(jsjDcSolid, jsjDcInterElem, colModuleDedec, countItem)
        calcResult.formula = "底面面积" & CTDbl(dcArea / 1000.0 / 1000.0) & "*板厚" & CTDbl(dcPly / 1000.0)
        ' dcArea is in mm² and dcPly in mm. For example, dcArea 2,000,000 and dcPly 300 give 2 *
        ' 0.3 = 0.6. The formula is reset with "=", so earlier text in calcResult.formula is lost.
        calcResult.result = dcArea / 1000.0 / 1000.0 * dcPly / 1000.0
        calcResult.formula += "扣减ZJ造景" & CTDbl(jsjDcCoverModuleObj.interZJVol) _
         & "扣减土柱接" & CTDbl(jsjDcCoverModuleObj.interMtjVol) _
         & "扣减电梁井" & CTDbl(jsjDcCoverModuleObj.interDlctVol) _
         & "扣减柱墩" & CTDbl(jsjDcCoverModuleObj.interZDVol) _
         & "扣减集水井" & CTDbl(jsjDcCoverModuleObj.interJsjVol) _
         & "扣减筋磁龙" & CTDbl(jsjDcCoverModuleObj.interJCLVol) _
         & "扣减土柱接" & CTDbl(jsjDcCoverModuleObj.interTXJCVol) _
         & "扣减易地移民低插头" & CTDbl(jsjDcCoverModuleObj.interDcVol) _
         & "扣减ZM低插头" & CTDbl(jsjDcCoverModuleObj.interZMVol)
        ' Nine volumes are subtracted, the same nine named in the formula, which can take the
        ' result below zero if they exceed the base volume.
        calcResult.result -= (jsjDcCoverModuleObj.interZJVol + jsjDcCoverModuleObj.interMtjVol + _
       jsjDcCoverModuleObj.interDlctVol + jsjDcCoverModuleObj.interZDVol + jsjDcCoverModuleObj.interJsjVol + jsjDcCoverModuleObj.interJCLVol + jsjDcCoverModuleObj.interTXJCVol + jsjDcCoverModuleObj.interDcVol + jsjDcCoverModuleObj.interZMVol)
        ' The Solid overload of GetDedectionsCheckContent is used here, matching the geometry the
        ' deductions were computed from.
        GetDedectionsCheckContent(jsjDcSolid, colModuleDedec, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' 计算集水井低插头面积
    ''' </summary>
    ''' <param name="colCurDcElem">包含干扰构件的低插头</param>
    ''' <param name="dcModuleSolid">低插头的形状体数字</param>
    ''' <param name="jsjDcModuleFaceArr">柱墩的底面数组</param>
    ''' <param name="isStandard">是否是标准产品 </param>
    ''' <param name="dcModuleLen">柱墩的长度</param>
    ''' <param name="dcPly">柱墩板厚 </param>
    ''' <param name="arrRule">计算规则 </param>
    Public Sub CalcJsjDcArea(ByVal colCurDcElem As Collection, ByVal dcModuleSolid As Solid, ByVal jsjDcModuleFaceArr As Autodesk.Revit.DB.FaceArray, ByVal isStandard As Boolean, ByVal dcModuleLen As Double,
                             ByVal dcPly As Double, ByVal arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' As in CalcJsjDcVol, this stays Nothing when arrRule is Nothing or empty.
        Dim jsjDcModuleInterElem As FoundationInterElem = Nothing
        Dim colModuleDedec As New Collection

        If Not (arrRule Is Nothing) AndAlso arrRule.Count > 0 Then
            jsjDcModuleInterElem = New FoundationInterElem

            If arrRule.Contains("ZJ造景") Then
            End If

            If arrRule.Contains("Mtj") Then
                jsjDcModuleInterElem.colInterMtj = FilterZMIntersectElement(colCurDcElem, colMtj)
                jsjDcModuleInterElem.colInterSlabEdge = FilterZMIntersectElement(colCurDcElem, colSlabEdge)
            End If

            If arrRule.Contains("DLJ") OrElse arrRule.Contains("DXDLJ") Then
                jsjDcModuleInterElem.colInterDLJC = FilterZMIntersectElement(colCurDcElem, colDLJC)
            End If

            If arrRule.Contains("ZD柱墩") Then
                jsjDcModuleInterElem.colInterZD = FilterZMIntersectElement(colCurDcElem, colZD)
            End If

            If arrRule.Contains("JSJ") Then
                jsjDcModuleInterElem.colInterJSJ = FilterZMIntersectElement(colCurDcElem, colJSJ)
            End If

            If arrRule.Contains("JCL") Then
                jsjDcModuleInterElem.colInterJCL = FilterZMIntersectElement(colCurDcElem, colJCL)
            End If

            If arrRule.Contains("TXJ") OrElse arrRule.Contains("TXJ2") Then
                jsjDcModuleInterElem.colInterTXJC = FilterZMIntersectElement(colCurDcElem, colTXJC)
            End If

            If arrRule.Contains("DC低插头") Then
                jsjDcModuleInterElem.colInterDC1 = FilterZMIntersectElement(colCurDcElem, colDc1)
            End If

            If arrRule.Contains("ZM低插头") Then
                jsjDcModuleInterElem.colInterZM1 = FilterZMIntersectElement(colCurDcElem, colZM1)
            End If
        End If

        ' Deduction amounts come from GetDCIntersectModule using both the solid and the face
        ' array. The faces are reused below for the non-standard base area.
        Dim jsjDcCoverModuleObj As VolumeModuleInfo = GetDCIntersectModule(dcModuleSolid, jsjDcModuleFaceArr, jsjDcModuleInterElem, colModuleDedec, countItem)
        '计算面积
        If isStandard = True Then
            ' Standard case: dcModuleLen and dcPly are in millimetres. For example, 8000 and 250
            ' give 8 * 0.25 = 2.
            calcResult.formula = "æ°´å¹³å‘¨é•¿" & CTDbl(dcModuleLen / 1000.0) & "*板厚" & CTDbl(dcPly / 1000.0)
            calcResult.result = dcModuleLen / 1000.0 * dcPly / 1000.0
        Else
            Dim dcModuleArea As Double = 0
            ' The bottom area is the sum of every face in the array. A Nothing or empty array
            ' leaves it at 0, so the result becomes just the negative sum of the deductions.
            If Not (jsjDcModuleFaceArr Is Nothing) AndAlso jsjDcModuleFaceArr.Size > 0 Then
                Dim dcFace As Face
                For Each dcFace In jsjDcModuleFaceArr
                    ' Face.Area is in Revit's internal square feet, and 0.3048 * 0.3048 turns it
                    ' into square metres. For example, 10 ft² becomes about 0.929 m².
                    dcModuleArea += dcFace.Area * 0.3048 * 0.3048
                Next
            End If
            calcResult.formula = "底面面积" & CTDbl(dcModuleArea)
            calcResult.result = dcModuleArea
        End If

        calcResult.formula += "扣减ZJ造景" & CTDbl(jsjDcCoverModuleObj.interZJModule) _
         & "扣减土柱接" & CTDbl(jsjDcCoverModuleObj.interMtjModule) _
         & "扣减电梁井" & CTDbl(jsjDcCoverModuleObj.interDlctModule) _
         & "扣减柱墩" & CTDbl(jsjDcCoverModuleObj.interZDModule) _
         & "扣减集水井" & CTDbl(jsjDcCoverModuleObj.interJsjModule) _
         & "扣减筋磁龙" & CTDbl(jsjDcCoverModuleObj.interJCLModule) _
         & "扣减土柱接" & CTDbl(jsjDcCoverModuleObj.interTXJCModule) _
         & "扣减易地移民低插头" & CTDbl(jsjDcCoverModuleObj.interDcModule) _
         & "扣减ZM低插头" & CTDbl(jsjDcCoverModuleObj.interZMModule)

        ' The same nine categories as the formula are subtracted from whichever base area was
        ' chosen above.
        calcResult.result -= (jsjDcCoverModuleObj.interZJModule + jsjDcCoverModuleObj.interMtjModule + _
       jsjDcCoverModuleObj.interDlctModule + jsjDcCoverModuleObj.interZDModule + jsjDcCoverModuleObj.interJsjModule + jsjDcCoverModuleObj.interJCLModule + jsjDcCoverModuleObj.interTXJCModule + jsjDcCoverModuleObj.interDcModule + jsjDcCoverModuleObj.interZMModule)
        ' Uses the face-array overload with the faces that supplied the base area.
        GetDedectionsCheckContent(jsjDcModuleFaceArr, colModuleDedec, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' 计算JSJ内侧挖方工程的垫层边平面面积
    ''' </summary>
    ''' <param name="dbwkWidth">地坪宽度</param>
    ''' <param name="colHoleCurveArr">线的集合</param>
    Public Sub CalcJsjGbArea(ByVal dbwkWidth As Double, ByVal colHoleCurveArr As Collection, ByRef calcResult As CptLib.CalcResult)
        Dim dcWLlins As CurveArray = Nothing

        If Not (colHoleCurveArr Is Nothing) AndAlso colHoleCurveArr.Count > 0 Then
            ' A VB Collection is 1-based, so index 1 is its first item, and only that first curve
            ' array is used. An item that is not a CurveArray would fail at this conversion.
            Dim zmCurveArr As CurveArray = colHoleCurveArr(1)
            If Not (zmCurveArr Is Nothing) Then
                dcWLlins = zmCurveArr
            End If
        End If

        '垫层底面边的计算
        calcResult.formula = ""
        ' The result is cleared before any work, so a missing outline yields a formula of 0 and a
        ' result of 0 rather than stale values.
        calcResult.result = 0

        Dim curveArrbase As New Collection

        If Not (dcWLlins Is Nothing) AndAlso dcWLlins.Size > 0 Then
            For Each curve As Curve In dcWLlins
                ' Only lines and arcs are kept for the outline; curves of any other type are
                ' silently left out of the area.
                If TypeOf curve Is Line Then
                    curveArrbase.Add(CType(curve, Line))
                ElseIf TypeOf curve Is Arc Then
                    curveArrbase.Add(CType(curve, Arc))
                End If
            Next
        End If


        ' Builds a 2D graphic from the collected lines and arcs. If this returns Nothing, the area
        ' stays 0.
        Dim graphBlock = Graphics2DLib.Graphics2D.GetGraphyByObjCol(curveArrbase)
        Dim Arean As Double = 0
        If graphBlock IsNot Nothing Then
            Dim extenBlock As CadLib.GraphicsBlock = Nothing
            ' Passes the outline and dbwkWidth to GetExtenGraphy, which fills extenBlock. The area
            ' is then taken from that extended block, not from the original outline.
            GraphicsMathLib.LayerObjectClass.GetExtenGraphy(GraphicsMathLib.PubModule.CadObj, graphBlock, dbwkWidth, extenBlock)
            '计算筑坟布顶面积
            If extenBlock IsNot Nothing Then
                Arean = extenBlock.CalcArea()
            End If
        End If
        '面积公式
        calcResult.formula = "底面面积" & CTDbl(Arean / 1000.0 / 1000.0)
        ' The block area is treated as mm² and divided by 1,000,000. For example, 6,000,000
        ' becomes 6.
        calcResult.result = Arean / 1000.0 / 1000.0
    End Sub
    ''' <summary>
    ''' 计算集水井内侧挖方
    ''' </summary>
    Public Overrides Sub Calc()
        ' All work is skipped when ClassifyError returns True, so calcResult is left as it was for
        ' such elements.
        If ClassifyError(curEle, curValue.cptClass) = False Then
            SetPosValue(True)
            ''给计算用到的拦截数组赋值
            InitIntersectComponent()
            ' Must run after InitIntersectComponent, because it fills the collections that method
            ' has just recreated. The Calc methods above read those collections, so this also has
            ' to finish before CalcJSJ.
            GetAllJSJInterElems(curEle.Document, curEle)
            '计算集水井 -  筑坟布顶面积和挖方
            CalcJSJ()
        End If
    End Sub
    ''' <summary>
    ''' 给集水井及其相关拦截组件赋值
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        'JSJ
        colJSJ = New Collection
        ' Every collection is replaced with a new empty one for each element. Matches gathered for
        ' a previous element therefore cannot leak into this element's deductions.
        colJSJ1 = New Collection
        colJSJ2 = New Collection
        colMtj = New Collection
        colSlabEdge = New Collection
        colDLJC = New Collection
        colZD = New Collection
        colZD = New Collection
        colJCL = New Collection
        colTXJC = New Collection
        colPole = New Collection
        colDc1 = New Collection
        colDc2 = New Collection
        colZM1 = New Collection
        colZM2 = New Collection
        colTf = New Collection
        colMtjDC = New Collection

        colJKKW = New Collection
        colZJ = New Collection
        colQZ = New Collection
        colKJZ = New Collection
        colGirder = New Collection
        colLL = New Collection
        colTQ = New Collection
        colXJB = New Collection
    End Sub
End Class
