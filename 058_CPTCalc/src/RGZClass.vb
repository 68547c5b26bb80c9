' Computes quantity results for a step or platform element in a Revit model. Calc resets the
' intersecting-element collection, fills it from nearby ground, floor, slab and platform elements,
' and then runs CalcRGZ. CalcRGZ converts solid volumes from cubic feet to cubic millimetres and
' gathers size, count and type values through inherited helpers. It builds one characteristic
' string and fills two keyed collections with a CalcResult, or a nested collection of them, for
' each coefficient name. GetRGZParam supplies the per-piece formula text and volume pairs that the
' volume cases add up. When the quota rule flag is set, both collections are passed to the shared
' result routines.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Visual

Imports CptLib
Imports CadLib
Imports RevitGeometryLib
Imports RevitLib
Imports ComponentLib
Imports LockClass
Imports TJReportData


''' <summary>
''' Uses fields and helpers from BasicClass such as curEle, curValue, colZJ and colSlabEdge. Calc
''' must run before CalcRGZ so that colZJ holds the elements found for the current element.
''' </summary>
Public Class RGZClass
    Inherits BasicClass

    ''' <summary>
    ''' The shared constructor sets this to 933 before any use of the type, and nothing in this
    ''' class assigns it again.
    ''' </summary>
    Public Shared MFno As Integer

    Shared Sub New()
        MFno = 933
    End Sub
    '台阶分类
    Public Overrides Sub Calc()
        SetPosValue(True)

        ' A new collection on each run, so elements collected for an earlier element do not carry
        ' over into this one's deductions.
        colZJ = New Collection
        GetAllRGZInterElems(curEle.Document, curEle) '获取相交构件

        ' This must run after the collection step, because the deduction cases filter colZJ; an
        ' empty colZJ gives no deductions.
        CalcRGZ()
    End Sub

    Public Sub CalcRGZ()
        ' Fine-detail solids of the element. This array is passed to GetRGZParam, which reorders
        ' it in place, so after the first volume case its order differs from the order returned
        ' here.
        Dim solids() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine) '获取图元实体
        Dim TotalHB As Double = 0  '台阶台板部分总体积
        Dim DownHB As Double = 0  '下沉放坡部分总体积
        Dim HBPlyCol As Collection = Nothing '台阶台板总体积集合
        Dim XCPlyCol As Collection = Nothing '下沉放坡总体积集合
        Dim solidsVolume As Double = 0
        If Not solids Is Nothing AndAlso solids.Length > 0 Then
            For Each sld As Solid In solids
                ' Revit volumes are in cubic feet, and multiplying by 304.8 three times gives
                ' cubic millimetres. For example, 1 ft³ becomes about 28,316,847 mm³, which the
                ' cases divide by 1000³ to show about 0.0283 m³.
                solidsVolume = solidsVolume + sld.Volume * 304.8 * 304.8 * 304.8
            Next
        End If

        '获取台阶台板部分、下沉放坡部分体积
        GetHBAndZSVol(solids, TotalHB, DownHB, HBPlyCol, XCPlyCol)

        Dim YZZLength As Double = 0 '平台或踏步长度
        Dim YZZTotalPubLength As Double = 0 '长度集合 
        ' Kept scaled by 1000; both places that read it, the characteristic and the tQMPLY case,
        ' divide it by 1000 again.
        Dim TablePubNum As Double = 0 '踏步总数

        '获取平台或踏步长度
        GetYZZLength(curEle, YZZLength, YZZTotalPubLength, TablePubNum)

        Dim YZZWidth As Double = 0
        Dim YZZLen As Double = 0
        Dim YZZArea As Double = 0
        ' Used only in the plylen characteristic, where it is doubled and divided by 1000, so 300
        ' becomes 0.6.
        Dim TQWidth As Double = 0
        '获取平台或踏步宽度、长度、  and 得到台阶平台面积
        GetYZZWidthLengthArea(curEle, YZZWidth, YZZLen, TQWidth, YZZArea)

        ' These start at -1 and empty text. Whatever GetTQD leaves in them is passed on to the
        ' characteristic and remark helpers.
        Dim TQDType As Integer = -1
        Dim TQDLength As Integer = -1
        Dim pilasterType As String = String.Empty
        Dim framePlyIsSpecial As String = ""
        GetTQD(curEle, "台板", TQDType, TQDLength, pilasterType, framePlyIsSpecial)
        Dim isMsPilaster As Boolean = IsMs(pilasterType)

        '获取CPT所有变量
        Dim classNameCol As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        Dim itemHJValueCol As New Collection
        Dim itemAddValueCol As New Collection
        Dim classn As String = ElevationLib.MemoryProperDataClass.CurType
        Dim countno As String = String.Empty
        Dim characteristic As String = ""
        ' The characteristic text is built once and assigned to every result, so all coefficient
        ' entries of this element carry the same text.
        AddCharacteristic(curEle, characteristic)

        AddCharacteristic(系数名称.plylen, CTDbl(TQWidth * 2 / 1000.0), characteristic)
        AddCharacteristic(系数名称.totalpubnum, CTDbl(TablePubNum / 1000.0), characteristic)
        AddTQDCharacteristic(TQDType, TQDLength, isMsPilaster, framePlyIsSpecial, characteristic)
        AddAnnotation(curEle, characteristic)
        ' Each name gives two results. result goes to itemAddValueCol and resultJ goes to
        ' itemHJValueCol. Both start with the same characteristic and remark, and most cases fill
        ' only one of them.
        For Each clssname As String In classNameCol
            Dim result As New CalcResult
            result.characteristic = characteristic
            result.remark = GetRemark(curEle, curValue.cptClass, clssname)

            Dim resultJ As New CalcResult
            resultJ.characteristic = characteristic
            resultJ.remark = GetRemark(curEle, curValue.cptClass, clssname)

            Select Case clssname
                Case 系数名称.hJ
                    ' The layer count is read as text. A missing or non-numeric value leaves
                    ' countValue at 0, so this result becomes 0.
                    Dim nusl As String = RevitDBOClass.GetProperValue(curEle, PubModule.m_doc, "台阶层数")
                    Dim countValue As Double = 0
                    If IsNumeric(nusl) Then
                        ' Scaled by 1000 like the other sizes and divided back in the formula
                        ' below.
                        countValue = nusl * 1000
                    End If

                    ' Width times length times layers, in metres. For example, 1200 by 3000 with 2
                    ' layers gives countValue 2000 and 1.2*3.0*2 = 7.2.
                    If YZZWidth <> 0 AndAlso YZZLen > 0 Then
                        result.formula = "(" & CTDbl(YZZWidth / 1000) & "m*" & CTDbl(YZZLen / 1000) & "m)" & "*" & "(" & CTDbl(countValue / 1000) & "m)"
                        result.result = YZZWidth / 1000 * YZZLen / 1000 * (countValue / 1000)

                    Else
                        ' The area fallback is used when width or length is unusable. For example,
                        ' 3,600,000 mm² with 2 layers gives 3.6*2 = 7.2.
                        result.formula = "(" & CTDbl(YZZArea / 1000 / 1000) & "m)" & "*" & "(" & CTDbl(countValue / 1000) & "m)"
                        result.result = YZZArea / 1000 / 1000 * (countValue / 1000)
                    End If
                    itemHJValueCol.Add(result, clssname)
                    itemAddValueCol.Add(result, clssname)

                Case 系数名称.tQM
                    ' Appends the pilaster and type remarks to both result and resultJ before they
                    ' are filled.
                    AddTQDRemark(TQDType, TQDLength, isMsPilaster, framePlyIsSpecial, result, resultJ)

                    Dim itemAddValueCol1 As New Collection
                    Dim itemHJValueCol1 As New Collection
                    Dim itemAddValue1 As Double = 0
                    Dim itemAddValueRuleCol1 As Collection = Nothing
                    Dim itemAddValue2 As Double = 0
                    Dim itemAddValueRuleCol2 As Collection = Nothing
                    ' Fills two rule collections of alternating value and key items. The odd item
                    ' is the offset handed to GetRGZParam, and the next item is the key under
                    ' which that rule's result is stored. itemAddValueRuleCol1 feeds result and
                    ' itemAddValueRuleCol2 feeds resultJ.
                    GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, clssname, 系数名称.ctdel, itemAddValueRuleCol2, itemAddValueRuleCol1)

                    ' The solids are fetched again and merged into one union solid, which the
                    ' overlap volumes below are measured against. With no solids, finalSolid1
                    ' stays Nothing.
                    Dim solids1() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
                    Dim finalSolid1 As Solid = Nothing
                    If Not solids1 Is Nothing AndAlso solids1.Length > 0 Then
                        finalSolid1 = Intersect.GetUnionSolid(solids1)
                    End If

                    Dim AllInterVolSolidCol1 As New Collection
                    Dim finalSolid_11 As Solid = finalSolid1
                    Dim filterOpeningCol As New Collection
                    Dim minusFilterElemCol1 As ArrayList = Nothing
                    Dim addFilterElemCol1 As ArrayList = Nothing
                    ' Returns the user-set deduct and add element lists for this class and name.
                    ' Only whether each list contains deleleJC is checked here.
                    GetUserDefineRule(classn, clssname, minusFilterElemCol1, addFilterElemCol1)

                    Dim minusFilterFinalElemCol1 As New Collection
                    Dim addFilterFinalElemCol1 As New Collection
                    If minusFilterElemCol1.Contains(系数名称.deleleJC) Then
                        ' Both branches filter the same colZJ with the same arguments, so when
                        ' both lists contain deleleJC the deducted and added sets are equal.
                        minusFilterFinalElemCol1 = FilterIntersectElement(curEle, colZJ, True) '过滤出需减去来的构件
                    End If
                    If addFilterElemCol1.Contains(系数名称.deleleJC) Then
                        addFilterFinalElemCol1 = FilterIntersectElement(curEle, colZJ, True) '过滤出需加上的构件
                    End If

                    ' The overlap volume is divided by 1000³, the same factor that turns the mm³
                    ' totals into m³. ZJVol1 is later taken off resultJ pieces and ZJVoladd1 off
                    ' result pieces.
                    Dim ZJVol1 As Double = GetIntersectVolume(minusFilterFinalElemCol1, finalSolid_11, filterOpeningCol, AllInterVolSolidCol1, False) / 1000 / 1000 / 1000
                    ' Re-assigned from finalSolid1 so that both overlap calls start from the same
                    ' union solid.
                    finalSolid_11 = finalSolid1
                    Dim ZJVoladd1 As Double = GetIntersectVolume(addFilterFinalElemCol1, finalSolid_11, filterOpeningCol, AllInterVolSolidCol1, False) / 1000 / 1000 / 1000

                    ' Without the user rule flag nothing inside runs, so result and resultJ keep
                    ' only their characteristic and remark and are stored that way.
                    If PubModule.IsUserDefineRule Then
                        ' Several solids and no sinking part: the whole element volume less
                        ' ZJVoladd1 is the answer, stored in both collections. Continue For skips
                        ' the rule handling and the final adds for this name. For example, 0.9 m³
                        ' with 0.1 m³ overlap gives 0.8.
                        If solids.Length > 1 AndAlso XCPlyCol.Count = 0 Then
                            result.formula = "(" & CTDbl(solidsVolume / 1000 / 1000 / 1000) & "+" & "(" & CTDbl(ZJVoladd1)
                            result.result = solidsVolume / 1000 / 1000 / 1000 - ZJVoladd1
                            itemHJValueCol.Add(result, clssname)
                            itemAddValueCol.Add(result, clssname)
                            Continue For
                        ElseIf HBPlyCol.Count <> 0 AndAlso XCPlyCol.Count <> 0 Then
                            result.formula = "(" & CTDbl(TotalHB / 1000 / 1000 / 1000) & "+" & "(" & CTDbl(ZJVoladd1)
                            result.result = TotalHB / 1000 / 1000 / 1000 - ZJVoladd1
                            itemHJValueCol.Add(result, clssname)
                            itemAddValueCol.Add(result, clssname)
                            Continue For
                        End If

                        '加法规则优先级高
                        If itemAddValueRuleCol1.Count > 0 Then
                            Dim i As Integer, n As Integer
                            n = itemAddValueRuleCol1.Count
                            ' Steps by 2 over value and key pairs. result is reset on each pass so
                            ' that every rule gets its own sum.
                            For i = 1 To n Step 2
                                itemAddValue1 = itemAddValueRuleCol1.Item(i)
                                result.formula = ""
                                result.result = 0
                                Dim volumeCol1 As Collection = Nothing
                                ' The offset widens the outline of the largest solid before its
                                ' area is taken. VolCol comes back as pairs of formula text and
                                ' mm³ volume, or stays Nothing.
                                GetRGZParam(curEle, solids, itemAddValue1, volumeCol1)
                                If Not volumeCol1 Is Nothing AndAlso volumeCol1.Count > 0 Then
                                    Dim j As Integer, m As Integer
                                    m = volumeCol1.Count
                                    For j = 1 To m Step 2
                                        result.formula += volumeCol1.Item(j) & "+" & "(" & CTDbl(ZJVoladd1) & ")+"
                                        ' ZJVoladd1 is taken off once per pair. With three pieces,
                                        ' an overlap of 0.05 m³ lowers the sum by 0.15 m³.
                                        result.result += volumeCol1.Item(j + 1) / 1000 / 1000 / 1000 - ZJVoladd1
                                    Next
                                End If
                                If Not result.formula Is Nothing AndAlso result.formula.Length > 0 Then
                                    ' Drops the trailing "+" left by the last pair. An empty
                                    ' formula is left as it is.
                                    result.formula = result.formula.Substring(0, result.formula.Length - 1)
                                End If
                                ' A copy is stored under the rule's key because result is reset
                                ' and refilled on the next pass.
                                itemAddValueCol1.Add(result.Copy, itemAddValueRuleCol1.Item(i + 1))
                            Next
                        Else
                            ' With no add rules the offset is 0, so the outline is used as it is
                            ' and the sum goes straight into result.
                            itemAddValue1 = 0
                            '获取构件3D实体体积
                            Dim volumeCol1 As Collection = Nothing
                            GetRGZParam(curEle, solids, itemAddValue1, volumeCol1)
                            If Not volumeCol1 Is Nothing AndAlso volumeCol1.Count > 0 Then
                                Dim i As Integer, n As Integer
                                n = volumeCol1.Count
                                For i = 1 To n Step 2
                                    result.formula += volumeCol1.Item(i) & "+" & "(" & CTDbl(ZJVoladd1) & ")+"
                                    result.result += volumeCol1.Item(i + 1) / 1000 / 1000 / 1000 - ZJVoladd1
                                Next
                            End If
                            If Not result.formula Is Nothing AndAlso result.formula.Length > 0 Then
                                result.formula = result.formula.Substring(0, result.formula.Length - 1)
                            End If
                        End If

                        If itemAddValueRuleCol2.Count > 0 Then
                            Dim i As Integer, n As Integer
                            n = itemAddValueRuleCol2.Count
                            ' The same pair walk as above, for the HJ side. Each piece loses
                            ' ZJVol1, the volume of the deducted elements.
                            For i = 1 To n Step 2
                                itemAddValue2 = itemAddValueRuleCol2.Item(i)
                                resultJ.formula = ""
                                resultJ.result = 0
                                Dim volumeCol2 As Collection = Nothing
                                GetRGZParam(curEle, solids, itemAddValue2, volumeCol2)
                                If Not volumeCol2 Is Nothing AndAlso volumeCol2.Count > 0 Then
                                    Dim j As Integer, m As Integer
                                    m = volumeCol2.Count
                                    For j = 1 To m Step 2
                                        resultJ.formula += volumeCol2.Item(j) & "+" & "(" & CTDbl(ZJVol1) & ")+"
                                        resultJ.result += volumeCol2.Item(j + 1) / 1000 / 1000 / 1000 - ZJVol1
                                    Next
                                End If
                                If Not resultJ.formula Is Nothing AndAlso resultJ.formula.Length > 0 Then
                                    resultJ.formula = resultJ.formula.Substring(0, resultJ.formula.Length - 1)
                                End If
                                ' Copied for the same reason as on the add side: resultJ is reset
                                ' on the next pass.
                                itemHJValueCol1.Add(resultJ.Copy, itemAddValueRuleCol2.Item(i + 1))
                            Next
                        Else
                            ' With no HJ rules the offset is 0, and the pieces are summed straight
                            ' into resultJ.
                            itemAddValue2 = 0
                            '获取构件3D实体体积
                            Dim volumeCol2 As Collection = Nothing
                            GetRGZParam(curEle, solids, itemAddValue2, volumeCol2)
                            If Not volumeCol2 Is Nothing AndAlso volumeCol2.Count > 0 Then
                                Dim i As Integer, n As Integer
                                n = volumeCol2.Count
                                For i = 1 To n Step 2
                                    resultJ.formula += volumeCol2.Item(i) & "+" & "(" & CTDbl(ZJVol1) & ")+"
                                    resultJ.result += volumeCol2.Item(i + 1) / 1000 / 1000 / 1000 - ZJVol1
                                Next
                            End If
                            If Not resultJ.formula Is Nothing AndAlso resultJ.formula.Length > 0 Then
                                resultJ.formula = resultJ.formula.Substring(0, resultJ.formula.Length - 1)
                            End If
                        End If
                    End If
                    ' An entry is either a nested collection keyed by rule or a single CalcResult.
                    ' Code that reads these collections must handle both shapes.
                    If itemHJValueCol1.Count > 0 Then
                        itemHJValueCol.Add(itemHJValueCol1, clssname)
                    Else
                        itemHJValueCol.Add(resultJ, clssname)
                    End If
                    ' The add side is nested only when add rules exist; otherwise the single
                    ' result is stored.
                    If itemAddValueRuleCol1.Count > 0 Then
                        itemAddValueCol.Add(itemAddValueCol1, clssname)
                    Else
                        itemAddValueCol.Add(result, clssname)
                    End If

                ' Runs the same steps as tQM for this coefficient name, with its own rules from
                ' GetItemAddValue and GetUserDefineRule.
                Case 系数名称.tQDBK
                    AddTQDRemark(TQDType, TQDLength, isMsPilaster, framePlyIsSpecial, result, resultJ)

                    Dim itemAddValueCol1 As New Collection
                    Dim itemHJValueCol1 As New Collection
                    Dim itemAddValue1 As Double = 0
                    Dim itemAddValueRuleCol1 As Collection = Nothing
                    Dim itemAddValue2 As Double = 0
                    Dim itemAddValueRuleCol2 As Collection = Nothing
                    GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, clssname, 系数名称.ctdel, itemAddValueRuleCol2, itemAddValueRuleCol1)

                    Dim solids1() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
                    Dim finalSolid1 As Solid = Nothing
                    If Not solids1 Is Nothing AndAlso solids1.Length > 0 Then
                        finalSolid1 = Intersect.GetUnionSolid(solids1)
                    End If

                    Dim AllInterVolSolidCol1 As New Collection
                    Dim finalSolid_11 As Solid = finalSolid1
                    Dim filterOpeningCol As New Collection
                    Dim minusFilterElemCol1 As ArrayList = Nothing
                    Dim addFilterElemCol1 As ArrayList = Nothing
                    GetUserDefineRule(classn, clssname, minusFilterElemCol1, addFilterElemCol1)

                    Dim minusFilterFinalElemCol1 As New Collection
                    Dim addFilterFinalElemCol1 As New Collection
                    If minusFilterElemCol1.Contains(系数名称.deleleJC) Then
                        minusFilterFinalElemCol1 = FilterIntersectElement(curEle, colZJ, True) '过滤出需减去来的构件
                    End If
                    If addFilterElemCol1.Contains(系数名称.deleleJC) Then
                        addFilterFinalElemCol1 = FilterIntersectElement(curEle, colZJ, True) '过滤出需加上的构件
                    End If

                    Dim ZJVol1 As Double = GetIntersectVolume(minusFilterFinalElemCol1, finalSolid_11, filterOpeningCol, AllInterVolSolidCol1, False) / 1000 / 1000 / 1000
                    Dim ZJVoladd1 As Double = GetIntersectVolume(addFilterFinalElemCol1, finalSolid_11, filterOpeningCol, AllInterVolSolidCol1, False) / 1000 / 1000 / 1000

                    If PubModule.IsUserDefineRule Then
                        If solids.Length > 1 AndAlso XCPlyCol.Count = 0 Then
                            result.formula = "(" & CTDbl(solidsVolume / 1000 / 1000 / 1000) & "+" & "(" & CTDbl(ZJVoladd1)
                            result.result = solidsVolume / 1000 / 1000 / 1000 - ZJVoladd1
                            itemHJValueCol.Add(result, clssname)
                            itemAddValueCol.Add(result, clssname)
                            Continue For
                        ElseIf HBPlyCol.Count <> 0 AndAlso XCPlyCol.Count <> 0 Then
                            result.formula = "(" & CTDbl(TotalHB / 1000 / 1000 / 1000) & "+" & "(" & CTDbl(ZJVoladd1)
                            result.result = TotalHB / 1000 / 1000 / 1000 - ZJVoladd1
                            itemHJValueCol.Add(result, clssname)
                            itemAddValueCol.Add(result, clssname)
                            Continue For
                        End If

                        '加法规则优先级高
                        If itemAddValueRuleCol1.Count > 0 Then
                            Dim i As Integer, n As Integer
                            n = itemAddValueRuleCol1.Count
                            For i = 1 To n Step 2
                                itemAddValue1 = itemAddValueRuleCol1.Item(i)
                                result.formula = ""
                                result.result = 0
                                Dim volumeCol1 As Collection = Nothing
                                GetRGZParam(curEle, solids, itemAddValue1, volumeCol1)
                                If Not volumeCol1 Is Nothing AndAlso volumeCol1.Count > 0 Then
                                    Dim j As Integer, m As Integer
                                    m = volumeCol1.Count
                                    For j = 1 To m Step 2
                                        result.formula += volumeCol1.Item(j) & "+" & "(" & CTDbl(ZJVoladd1) & ")+"
                                        result.result += volumeCol1.Item(j + 1) / 1000 / 1000 / 1000 - ZJVoladd1
                                    Next
                                End If
                                If Not result.formula Is Nothing AndAlso result.formula.Length > 0 Then
                                    result.formula = result.formula.Substring(0, result.formula.Length - 1)
                                End If
                                itemAddValueCol1.Add(result.Copy, itemAddValueRuleCol1.Item(i + 1))
                            Next
                        Else
                            itemAddValue1 = 0
                            '获取构件3D实体体积
                            Dim volumeCol1 As Collection = Nothing
                            GetRGZParam(curEle, solids, itemAddValue1, volumeCol1)
                            If Not volumeCol1 Is Nothing AndAlso volumeCol1.Count > 0 Then
                                Dim i As Integer, n As Integer
                                n = volumeCol1.Count
                                For i = 1 To n Step 2
                                    result.formula += volumeCol1.Item(i) & "+" & "(" & CTDbl(ZJVoladd1) & ")+"
                                    result.result += volumeCol1.Item(i + 1) / 1000 / 1000 / 1000 - ZJVoladd1
                                Next
                            End If
                            If Not result.formula Is Nothing AndAlso result.formula.Length > 0 Then
                                result.formula = result.formula.Substring(0, result.formula.Length - 1)
                            End If
                        End If

                        If itemAddValueRuleCol2.Count > 0 Then
                            Dim i As Integer, n As Integer
                            n = itemAddValueRuleCol2.Count
                            For i = 1 To n Step 2
                                itemAddValue2 = itemAddValueRuleCol2.Item(i)
                                resultJ.formula = ""
                                resultJ.result = 0
                                Dim volumeCol2 As Collection = Nothing
                                GetRGZParam(curEle, solids, itemAddValue2, volumeCol2)
                                If Not volumeCol2 Is Nothing AndAlso volumeCol2.Count > 0 Then
                                    Dim j As Integer, m As Integer
                                    m = volumeCol2.Count
                                    For j = 1 To m Step 2
                                        resultJ.formula += volumeCol2.Item(j) & "+" & "(" & CTDbl(ZJVol1) & ")+"
                                        resultJ.result += volumeCol2.Item(j + 1) / 1000 / 1000 / 1000 - ZJVol1
                                    Next
                                End If
                                If Not resultJ.formula Is Nothing AndAlso resultJ.formula.Length > 0 Then
                                    resultJ.formula = resultJ.formula.Substring(0, resultJ.formula.Length - 1)
                                End If
                                itemHJValueCol1.Add(resultJ.Copy, itemAddValueRuleCol2.Item(i + 1))
                            Next
                        Else
                            itemAddValue2 = 0
                            '获取构件3D实体体积
                            Dim volumeCol2 As Collection = Nothing
                            GetRGZParam(curEle, solids, itemAddValue2, volumeCol2)
                            If Not volumeCol2 Is Nothing AndAlso volumeCol2.Count > 0 Then
                                Dim i As Integer, n As Integer
                                n = volumeCol2.Count
                                For i = 1 To n Step 2
                                    resultJ.formula += volumeCol2.Item(i) & "+" & "(" & CTDbl(ZJVol1) & ")+"
                                    resultJ.result += volumeCol2.Item(i + 1) / 1000 / 1000 / 1000 - ZJVol1
                                Next
                            End If
                            If Not resultJ.formula Is Nothing AndAlso resultJ.formula.Length > 0 Then
                                resultJ.formula = resultJ.formula.Substring(0, resultJ.formula.Length - 1)
                            End If
                        End If
                    End If
                    If itemHJValueCol1.Count > 0 Then
                        itemHJValueCol.Add(itemHJValueCol1, clssname)
                    Else
                        itemHJValueCol.Add(resultJ, clssname)
                    End If
                    If itemAddValueRuleCol1.Count > 0 Then
                        itemAddValueCol.Add(itemAddValueCol1, clssname)
                    Else
                        itemAddValueCol.Add(result, clssname)
                    End If

                Case 系数名称.tQMPLY
                    If PubModule.IsUserDefineRule Then
                        ' The step count, scaled back from the stored value. Without the user rule
                        ' the result is stored with only its characteristic and remark.
                        result.formula = "(" & CTDbl(TablePubNum / 1000)
                        result.result = TablePubNum / 1000
                    End If
                    itemHJValueCol.Add(result, clssname)
                    itemAddValueCol.Add(result, clssname)
                Case 系数名称.dYTYMJ   ' 地坪体积
                    '平台踏步体积联动
                    If PubModule.IsUserDefineRule AndAlso HBPlyCol.Count <> 0 AndAlso XCPlyCol.Count <> 0 Then
                        result.formula = "(" & CTDbl(DownHB / 1000 / 1000 / 1000)
                        result.result = DownHB / 1000 / 1000 / 1000
                    End If
                    itemHJValueCol.Add(result, clssname)
                    itemAddValueCol.Add(result, clssname)
                Case 系数名称.sLTYLX
                    ' A fixed count of one for each element.
                    result.formula = "(1)"
                    result.result = 1
                    itemHJValueCol.Add(result, clssname)
                    itemAddValueCol.Add(result, clssname)
                Case Else
                    result.formula = ""
                    result.result = 0
                    ' Names not handled above store a zero result on the add side and the
                    ' untouched resultJ, with only its characteristic and remark, on the HJ side.
                    itemHJValueCol.Add(resultJ, clssname)
                    itemAddValueCol.Add(result, clssname)
            End Select
        Next

        ' Only under this flag are the collections processed. HJ entries use the ZDYDE mode and
        ' add entries use ZDYQD, then both are combined, then enterprise rules run on the add
        ' entries.
        If PubModule.isQDDERule Then
            GetItemResult(itemHJValueCol, BaseGraphy.Mode.ZDYDE)
            GetItemResult(itemAddValueCol, BaseGraphy.Mode.ZDYQD)
            GetQDResult(itemHJValueCol, itemAddValueCol)
            '处理企业定额
            GetEnterpriseResult(itemAddValueCol)
        End If
    End Sub

    ''' <summary>
    ''' 求面积
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="solids"></param>
    ''' <param name="HBPly"></param>
    ''' <param name="VolCol"></param>
    ''' <remarks></remarks>
    Private Sub GetRGZParam(ByVal elem As Autodesk.Revit.DB.Element, ByVal solids() As Solid, ByVal HBPly As Double, ByRef VolCol As Collection)
        ' With no solids, VolCol is left as passed in, which is Nothing from every caller here.
        ' The callers check for Nothing before reading it.
        If solids Is Nothing Then Exit Sub
        VolCol = New Collection

        '获取最大体积的实体
        Dim MaxSolidVolume As Double = 0
        ' Reorders the caller's array in place, since an array passed ByVal still shares its
        ' elements. Pairs are swapped by centroid height, and a missing centroid counts as 0. The
        ' shared solids array in CalcRGZ is therefore reordered by the first call.
        If solids.Length >= 2 Then
            For i As Integer = 0 To solids.Length - 1
                Dim p As XYZ = solids(i).ComputeCentroid
                ' z1 is read once per outer pass, before the inner loop swaps anything.
                Dim z1 As Double = 0
                If Not p Is Nothing Then
                    z1 = p.Z
                End If
                For j As Integer = 0 To solids.Length - 1
                    Dim p1 As XYZ = solids(j).ComputeCentroid
                    Dim z2 As Double = 0
                    If Not p1 Is Nothing Then
                        z2 = p1.Z
                    End If

                    If z1 > z2 Then
                        Dim sloid As Solid = solids(i)
                        solids(i) = solids(j)
                        solids(j) = sloid
                    End If
                Next
            Next
        End If

        For Each solide As Solid In solids
            ' The largest raw volume, in cubic feet. Candidates below are compared to it within
            ' 0.00001.
            If solide.Volume > MaxSolidVolume Then
                MaxSolidVolume = solide.Volume
            End If
        Next

        ' Starts from the last solid, then tries index 0 upward. With three solids it checks
        ' solids(2), then solids(0), and if neither matches, solids(1) is kept without a check. A
        ' single solid skips the loop and is taken directly.
        Dim maxSolid As Solid = solids(solids.GetUpperBound(0))
        Dim index As Integer = -1
        For i As Integer = 1 To solids.Length - 1
            index = index + 1
            If System.Math.Abs(maxSolid.Volume - MaxSolidVolume) < 0.00001 Then
                Exit For
            End If
            maxSolid = solids(index)
        Next
        Dim solidHeight As Double = 0
        Dim areaVaule As Double = 0
        Dim TQvaluel As String = String.Empty
        If Not maxSolid Is Nothing Then
            Dim bound As BoundingBoxXYZ = maxSolid.GetBoundingBox
            ' The bounding-box height is converted from feet to millimetres, so 0.5 ft gives 152.4
            ' mm.
            solidHeight = System.Math.Abs(bound.Max.Z - bound.Min.Z) * 304.8  '实体的高度

            Dim firstFace As Face = Nothing
            ' Looks for the first planar face whose edge loops give at least one line or arc.
            ' curves is not cleared between faces, and firstFace ends as the last planar face
            ' looked at.
            If maxSolid.Faces.Size > 0 Then
                Dim curves As New Collection
                For Each eoneface As Face In maxSolid.Faces
                    If TypeOf eoneface Is PlanarFace Then
                        firstFace = eoneface
                        Dim edgearrs As EdgeArrayArray = eoneface.EdgeLoops
                        For Each edgeArr As EdgeArray In edgearrs
                            For Each edg As Edge In edgeArr
                                Dim cuv As Curve = edg.AsCurve
                                If TypeOf cuv Is Line Then
                                    ' Only lines and arcs are collected; other curve types are
                                    ' left out of the outline.
                                    curves.Add(CType(cuv, Line))
                                ElseIf TypeOf cuv Is Arc Then
                                    curves.Add(CType(cuv, Arc))
                                End If
                            Next
                        Next
                        If curves.Count > 0 Then Exit For
                    End If
                Next

                Dim bk As CadLib.GraphicsBlock = Nothing
                Graphics2DLib.Graphics2D.GetGraphyByObjCol(curves, bk)
                If Not bk Is Nothing Then
                    Dim UnionGraphy As GraphicsBlock = Nothing
                    ' Offsets the outline by HBPly into UnionGraphy. The no-rule paths pass 0.
                    GetExtenGraphy(bk, HBPly, UnionGraphy)
                    ' The unexpanded area is used to look up the radius, then replaced by the
                    ' expanded area when UnionGraphy exists.
                    areaVaule = bk.CalcArea
                    Dim r As Double = ElevationLib.MemoryProperDataClass.GetPoleRadius(curEle, areaVaule)
                    If Not UnionGraphy Is Nothing Then
                        areaVaule = UnionGraphy.CalcArea
                        If TypeOf UnionGraphy Is ArcBlock Then
                            ' For a circular outline only the formula text uses the radius form.
                            ' The value stored below is still area times height.
                            TQvaluel = "(Φ" & CTDbl(r / 1000) & "m+" & CTDbl(HBPly / 1000) & "m)*" & "π" & "(Φ" & CTDbl(r / 1000) & "m+" & CTDbl(HBPly / 1000) & "m)+" & "2π" & "m*" & CTDbl(solidHeight / 1000)
                        ElseIf TypeOf UnionGraphy Is UnionBlock Then
                            ' A union counts as circular only when every block in it is an arc
                            ' block.
                            Dim bols = True
                            For Each blk1 As GraphicsBlock In CType(UnionGraphy, UnionBlock).data
                                If Not TypeOf blk1 Is ArcBlock Then
                                    bols = False
                                    Exit For
                                End If
                            Next
                            If bols = True Then
                                TQvaluel = "(Φ" & CTDbl(r / 1000) & "m+" & CTDbl(HBPly / 1000) & "m)*" & "π" & "(Φ" & CTDbl(r / 1000) & "m+" & CTDbl(HBPly / 1000) & "m)+" & "2π" & "m*" & CTDbl(solidHeight / 1000)
                            Else
                                TQvaluel = "(" & CTDbl(areaVaule / 1000 / 1000) & "m" & ChrW(178) & ")" & "*" & CTDbl(solidHeight / 1000)
                            End If
                        Else
                            TQvaluel = "(" & CTDbl(areaVaule / 1000 / 1000) & "m" & ChrW(178) & ")" & "*" & CTDbl(solidHeight / 1000)
                        End If

                    Else
                        areaVaule = bk.CalcArea
                        TQvaluel = "(" & CTDbl(areaVaule / 1000 / 1000) & "m" & ChrW(178) & ")" & "*" & CTDbl(solidHeight / 1000)
                    End If
                Else
                    ' Face area is converted from square feet to square millimetres, so 10 ft²
                    ' gives 929,030.4 mm².
                    areaVaule = firstFace.Area * 304.8 * 304.8
                    TQvaluel = "(" & CTDbl(areaVaule / 1000 / 1000) & "m" & ChrW(178) & ")" & "*" & CTDbl(solidHeight / 1000)
                End If
                ' The order of each pair matters: text first, then the mm³ value, which callers
                ' read as Item(j) and Item(j+1). For example, 2,000,000 mm² times 150 mm gives
                ' 300,000,000 mm³, which the caller shows as 0.3 m³.
                VolCol.Add(TQvaluel)
                VolCol.Add(areaVaule * solidHeight)
            End If
        End If

        '获取其他实体的面积
        If solids.Length >= 2 Then
            ' Adds each solid between the first and last positions of the reordered array, so n
            ' solids give n-2 extra pairs. The text is the volume in m³ and the value is in mm³.
            For i As Integer = 1 To solids.Length - 2
                Dim area As Double = solids(i).Volume * 304.8 * 304.8 * 304.8
                TQvaluel = CTDbl(area / 1000 / 1000 / 1000)
                VolCol.Add(TQvaluel)
                VolCol.Add(area)
            Next
        End If

    End Sub

    ''' <summary>
    ''' 获取相交构件
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="dlct"></param>
    ''' <remarks></remarks>
    Private Sub GetAllRGZInterElems(ByVal doc As Document, ByVal dlct As Element)
        ' Candidates come from a bounding-box search around the element. A Nothing result leaves
        ' colZJ and colSlabEdge unchanged.
        Dim filterlist As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, dlct, False, False, False)

        If Not filterlist Is Nothing Then
            For Each elem As Element In filterlist
                If elem.Id.IntegerValue = dlct.Id.IntegerValue Then Continue For
                ' Slab edges are kept only when their family and type value is one of the two
                ' accepted platform names. Any other slab edge is skipped entirely, including the
                ' class check below.
                If TypeOf elem Is SlabEdge Then '楼板线
                    Dim subTypeName As String = RevitLib.RevitDBOClass.GetProperValue(elem, doc, "族与类型")
                    If subTypeName Is Nothing OrElse (subTypeName <> "平台" AndAlso subTypeName <> ChrW(24179) + ChrW(21488)) Then
                        Continue For
                    End If
                    ' Accepted slab edges go to colSlabEdge and then still take part in the class
                    ' check below.
                    colSlabEdge.Add(elem)
                End If

                Dim classname As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, elem.Document, "族与类型")
                If classname = "地坪" OrElse classname = "地面" OrElse classname = "台板" OrElse classname = "平台" Then

                    ' The element itself is already skipped, so this keeps only lower ids. Of two
                    ' overlapping elements of these classes, only the one with the higher id lists
                    ' the other.
                    If elem.Id.IntegerValue <= curEle.Id.IntegerValue Then
                        colZJ.Add(elem)
                    End If
                End If
            Next
        End If
    End Sub

End Class
