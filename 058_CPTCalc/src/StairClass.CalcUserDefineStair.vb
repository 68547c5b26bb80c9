' Computes the quantity take-off results for one stair element whose sizes come from length
' parameters on its Revit type. For each quantity key that GetClassnameCount returns for the
' current type, it builds a CalcResult with a formula text and a numeric result derived from those
' lengths. It then runs the stair deduction check on that result and files it under the key in two
' keyed collections, which are finally handed to GetItemResult and GetQDResult. Lengths are read
' in feet, converted to millimetres on read and to metres inside each formula. Some keys file a
' nested Collection of results instead of a single one, with one entry per pair supplied by
' GetQDAddValue or GetItemAddValue.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports RevitLib
Imports ElevationLib
Imports CptLib
Imports CPTCalc.UserdefineParaClass
Imports CPTCalc.MyConverter
Imports CPTCalc.MyListBox
Imports CPTCalc.MyXmlFun
Imports CPTCalc.CptUIModule
Imports CPTCalc.ProgressBarManage

Partial Public Class StairClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Reads class state (curEle, curValue, m_doc and MemoryProperDataClass.CurType) for the
    ''' element being calculated and returns nothing. Its only output goes through the GetItemResult
    ''' and GetQDResult calls at the end.
    ''' </summary>
    Private Sub CalcUserDefineStair()
        ' kzdxb and tqdgd start at -1 and the TQD strings start empty. They are passed to GetTQD
        ' and then forwarded to IsMs, AddTQDCharacteristic and AddTQDRemark, so whatever GetTQD
        ' leaves in them shapes the TQD text on the results.
        Dim kzdxb = -1
        Dim tqdgd = -1
        Dim tqdType$ = String.Empty
        Dim tqdgdValue = ""
        GetTQD(curEle, "TQDGD", kzdxb, tqdgd, tqdType, tqdgdValue)
        Dim is3Dgd As Boolean = IsMs(tqdType)
        Dim stairLightWidth = 0.0
        GetConditionValue("OUTWIDTH", stairLightWidth)
        Dim b50Len = 0.0
        Dim b120Len = 0.0
        Dim b30Len = 0.0
        Dim b80Len = 0.0
        Dim b90Len = 0.0
        Dim b180Len = 0.0
        Dim cLen = 0.0
        Dim xCount = 0.0
        ' The dimension parameters are read from the element's type, not from the instance, so
        ' every instance of one type yields the same lengths.
        Dim ElemType = PubModule.m_doc.GetElement(curEle.GetTypeId)
        Dim prmB50 = RevitVersionClass.GetElemParameter(ElemType, "B-50")
        Dim prmB120 = RevitVersionClass.GetElemParameter(ElemType, "B-120")
        Dim prmB30 = RevitVersionClass.GetElemParameter(ElemType, "B-30")
        Dim prmB80 = RevitVersionClass.GetElemParameter(ElemType, "B-80")
        Dim prmB90 = RevitVersionClass.GetElemParameter(ElemType, "B-90")
        Dim prmB180 = RevitVersionClass.GetElemParameter(ElemType, "B-180")
        Dim prmSideVolume = RevitVersionClass.GetElemParameter(ElemType, "单边体积")
        Dim prmC = RevitVersionClass.GetElemParameter(ElemType, "C")
        Dim prmB90_2 = RevitVersionClass.GetElemParameter(ElemType, "B-90")
        Dim prmX = RevitVersionClass.GetElemParameter(ElemType, "X")
        ' Revit keeps lengths in internal feet, and multiplying by 304.8 gives millimetres; for
        ' example, 3.937 ft gives about 1200 mm. A parameter missing from the type leaves its
        ' length at 0, which zeroes every product it appears in below.
        If prmB50 IsNot Nothing Then b50Len = prmB50.AsDouble * 304.8
        If prmB120 IsNot Nothing Then b120Len = prmB120.AsDouble * 304.8
        If prmB30 IsNot Nothing Then b30Len = prmB30.AsDouble * 304.8
        If prmB80 IsNot Nothing Then b80Len = prmB80.AsDouble * 304.8
        If prmB90 IsNot Nothing Then b90Len = prmB90.AsDouble * 304.8
        If prmB180 IsNot Nothing Then b180Len = prmB180.AsDouble * 304.8
        If prmSideVolume IsNot Nothing Then prmSideVolume.AsDouble()
        If prmC IsNot Nothing Then cLen = prmC.AsDouble * 304.8
        If prmB90_2 IsNot Nothing Then prmB90_2.AsDouble()
        ' X is read as an integer and stored in a Double. It is used as a step-count multiplier in
        ' the length formulas below.
        If prmX IsNot Nothing Then xCount = prmX.AsInteger
        ' Each string yielded by dicSDXH is a quantity key matched by the Select below and reused
        ' as the collection key. A key yielded twice would make Collection.Add throw on its second
        ' pass.
        Dim dicSDXH = GetClassnameCount(MemoryProperDataClass.CurType)
        ' Both collections are keyed by quantity name and are the only outputs of the loop. The
        ' item side and the QD side receive the same single result for simple keys, but different
        ' nested lists for the pair-driven keys.
        Dim itemCalcResult = New Collection
        Dim qdCalcResult = New Collection
        Dim stairType = MemoryProperDataClass.CurType

        ' xzType picks the branch whenever PubModule.IsUserDefineRule is not True. It is compared
        ' against "3D" and "NoShow" in the cases below.
        Dim xzType = String.Empty
        Dim tcFS = ""
        ' The three calls run on tcFS in this order. The text it holds afterwards becomes the
        ' characteristic of every CalcResult built in the loop.
        AddCharacteristic(curEle, tcFS)
        AddTQDCharacteristic(kzdxb, tqdgd, is3Dgd, tqdgdValue, tcFS)
        AddAnnotation(curEle, tcFS)

        For Each key As String In dicSDXH
            ' Two results are built per key with identical characteristic and remark. calcResult
            ' carries the simple keys and the QD-side lists; tqdcalcResult is used by AddTQDRemark
            ' and by the item-side lists of the pair-driven keys.
            Dim calcResult As New CalcResult With {.characteristic = tcFS, .remark = GetRemark(curEle, curValue.cptClass, key)}
            Dim tqdcalcResult As New CalcResult With {.characteristic = tcFS, .remark = GetRemark(curEle, curValue.cptClass, key)}

            ' calcResultList is created fresh for each key and is only passed on to
            ' GetStairDedectionsCheckContent.
            Dim calcResultList As New Collection
            Select Case key
                Case "水平投影面积"
                    ' AddTQDRemark receives both results before any value is set, so the TQD
                    ' remark is in place when the area is computed.
                    AddTQDRemark(kzdxb, tqdgd, is3Dgd, tqdgdValue, calcResult, tqdcalcResult)
                    If PubModule.IsUserDefineRule = True Then
                        ' Area in square metres from C and B-90 given in millimetres. For example,
                        ' C = 3000 and B-90 = 1200 give 3 * 1.2 = 3.6.
                        calcResult.formula = "=" & CTDbl(cLen / 1000) & "*" & CTDbl(b90Len / 1000)
                        calcResult.result = cLen / 1000 * b90Len / 1000
                    Else
                        ' With the rule off, the formula depends on xzType. A value matching no
                        ' Case leaves formula and result as they were when calcResult was created.
                        Select Case xzType
                            Case "3D"
                                calcResult.formula = "=" & CTDbl(cLen / 1000) & "*" & CTDbl(b90Len / 1000)
                                calcResult.result = cLen / 1000 * b90Len / 1000

                            Case "NoShow"

                                ' "NoShow" computes the same C × B-90 product as "3D".
                                calcResult.formula = "=" & CTDbl(cLen / 1000) & "*" & CTDbl(b90Len / 1000)
                                calcResult.result = cLen / 1000 * b90Len / 1000

                        End Select

                    End If
                    '检查扣除项
                    GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, calcResult)
                    ' The deduction check runs after formula and result are set, so it receives
                    ' the finished values. The same calcResult is then filed under key in both
                    ' collections.
                    itemCalcResult.Add(calcResult, key)
                    qdCalcResult.Add(calcResult, key)
                Case "体积"
                    AddTQDRemark(kzdxb, tqdgd, is3Dgd, tqdgdValue, calcResult, tqdcalcResult)
                    Dim vol As Double = 0
                    ' Stairs elements from the Revit Architecture API use GetStairsVolume. Any
                    ' other element is measured from its solid geometry in cubic feet and scaled
                    ' by 0.3048 cubed to cubic metres; for example, 10 ft³ becomes about 0.2832
                    ' m³.
                    If TypeOf curEle Is Stairs Then
                        vol = GetStairsVolume(m_doc, curEle)
                    Else
                        vol = CalcGeometry3D.GetVolume(curEle) * 0.3048 * 0.3048 * 0.3048
                    End If
                    ' The volume is written as a single-number formula. With the rule off, only
                    ' the "3D" branch sets it.
                    If PubModule.IsUserDefineRule = True Then
                        calcResult.formula = "=" & CTDbl(vol)
                        calcResult.result = vol
                    Else
                        Select Case xzType
                            Case "3D"
                                calcResult.formula = "=" & CTDbl(vol)
                                calcResult.result = vol


                        End Select
                    End If
                    '检查扣除项
                    GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, calcResult)
                    itemCalcResult.Add(calcResult, key)
                    qdCalcResult.Add(calcResult, key)
                Case "水平面积", "投影面积"
                    If key = "平台水平面积" Then
                        AddTQDRemark(kzdxb, tqdgd, is3Dgd, tqdgdValue, calcResult, tqdcalcResult)
                    End If
                    ' Both keys in this Case compute the same C × B-90 area as the projected-area
                    ' key, in square metres.
                    If PubModule.IsUserDefineRule = True Then
                        calcResult.formula = "=" & CTDbl(cLen / 1000) & "*" & CTDbl(b90Len / 1000)
                        calcResult.result = cLen / 1000 * b90Len / 1000
                    Else
                        Select Case xzType
                            Case "3D"
                                calcResult.formula = "=" & CTDbl(cLen / 1000) & "*" & CTDbl(b90Len / 1000)
                                calcResult.result = cLen / 1000 * b90Len / 1000

                            Case "NoShow"
                                calcResult.formula = "=" & CTDbl(cLen / 1000) & "*" & CTDbl(b90Len / 1000)
                                calcResult.result = cLen / 1000 * b90Len / 1000

                        End Select

                    End If
                    '检查扣除项
                    GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, calcResult)
                    itemCalcResult.Add(calcResult, key)
                    qdCalcResult.Add(calcResult, key)


                ' The diagonal is the hypotenuse of C and B-90 in metres. For example, C = 3000
                ' and B-90 = 1200 give SQRT(9 + 1.44), about 3.2311. The formula text squares the
                ' first term with ^2 and the second by self-multiplication, which evaluate the
                ' same. No TQD remark is added for this key.
                Case "对角线水平距离"
                    If PubModule.IsUserDefineRule = True Then
                        calcResult.formula = "=SQRT(" & CTDbl(cLen / 1000) & "^2+" & CTDbl(b90Len / 1000) & "*" & CTDbl(b90Len / 1000) & ")"
                        calcResult.result = Math.Sqrt(cLen / 1000 * cLen / 1000 + b90Len / 1000 * b90Len / 1000)
                    Else
                        Select Case xzType
                            Case "3D"
                                calcResult.formula = "=SQRT(" & CTDbl(cLen / 1000) & "^2+" & CTDbl(b90Len / 1000) & "*" & CTDbl(b90Len / 1000) & ")"
                                calcResult.result = Math.Sqrt(cLen / 1000 * cLen / 1000 + b90Len / 1000 * b90Len / 1000)

                            Case "NoShow"
                                calcResult.formula = "=SQRT(" & CTDbl(cLen / 1000) & "^2+" & CTDbl(b90Len / 1000) & "*" & CTDbl(b90Len / 1000) & ")"
                                calcResult.result = Math.Sqrt(cLen / 1000 * cLen / 1000 + b90Len / 1000 * b90Len / 1000)

                        End Select

                    End If
                    '检查扣除项
                    GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, calcResult)
                    itemCalcResult.Add(calcResult, key)
                    qdCalcResult.Add(calcResult, key)


                ' This key builds two nested Collections instead of one result: tmpCol for the QD
                ' side from GetQDAddValue, and tmpTQDCol for the item side from GetItemAddValue.
                ' Both lists are looked up with the label "单边体积".
                Case "侧面积"
                    Dim tmpCol = New Collection
                    Dim tmpTQDCol = New Collection
                    If PubModule.IsUserDefineRule = True Then
                        Dim qdAddValueList = GetQDAddValue(MemoryProperDataClass.CurType, key, "单边体积")
                        Dim itemaddvaluelist = GetItemAddValue(MemoryProperDataClass.CurType, key, "单边体积")
                        ' The list is read in pairs starting at index 1. Entry m is converted with
                        ' CDbl and entry m+1 becomes the key of the stored result. A non-numeric
                        ' value entry throws, and two pairs with the same key make Collection.Add
                        ' throw.
                        If qdAddValueList.Count > 0 Then
                            For m = 1 To qdAddValueList.Count Step 2
                                Dim addValue = CDbl(qdAddValueList(m))
                                ' Each pass resets formula and result to empty and zero, runs the
                                ' deduction check, and stores a Copy, because calcResult itself is
                                ' reused on the next pass.
                                calcResult.formula = ""
                                calcResult.result = 0
                                GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, calcResult)
                                tmpCol.Add(calcResult.Copy, CStr(qdAddValueList(m + 1)))
                            Next


                        End If
                        ' The item side mirrors the QD side but works on tqdcalcResult and fills
                        ' tmpTQDCol, keyed by the second entry of each pair.
                        If itemaddvaluelist.Count > 0 Then
                            For m = 1 To itemaddvaluelist.Count Step 2
                                Dim addValue = CDbl(itemaddvaluelist(m))


                                tqdcalcResult.formula = ""
                                tqdcalcResult.result = 0
                                GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, tqdcalcResult)
                                tmpTQDCol.Add(tqdcalcResult.Copy, CStr(itemaddvaluelist(m + 1)))
                            Next


                        End If

                    Else
                        ' With the rule off, only "3D" fills the lists. Any other xzType leaves
                        ' both lists empty, but they are still filed under key below.
                        Select Case xzType
                            Case "3D"
                                Dim qdAddValueList = GetQDAddValue(MemoryProperDataClass.CurType, key, "单边体积")
                                Dim itemaddvaluelist = GetItemAddValue(MemoryProperDataClass.CurType, key, "单边体积")
                                If qdAddValueList.Count > 0 Then
                                    For m = 1 To qdAddValueList.Count Step 2
                                        Dim addValue = CDbl(qdAddValueList(m))
                                        calcResult.formula = ""
                                        calcResult.result = 0
                                        GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, calcResult)
                                        tmpCol.Add(calcResult.Copy, CStr(qdAddValueList(m + 1)))
                                    Next


                                End If
                                If itemaddvaluelist.Count > 0 Then
                                    For m = 1 To itemaddvaluelist.Count Step 2
                                        Dim addValue = CDbl(itemaddvaluelist(m))


                                        tqdcalcResult.formula = ""
                                        tqdcalcResult.result = 0
                                        GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, tqdcalcResult)
                                        tmpTQDCol.Add(tqdcalcResult.Copy, CStr(itemaddvaluelist(m + 1)))
                                    Next


                                End If
                            Case Else


                        End Select

                    End If

                    ' The item collection receives tmpTQDCol and the QD collection receives
                    ' tmpCol. For this key both therefore hold a Collection rather than a
                    ' CalcResult, and GetItemResult and GetQDResult see that shape.
                    itemCalcResult.Add(tmpTQDCol, key)
                    qdCalcResult.Add(tmpCol, key)


                ' This key uses the same pair-driven structure as the previous one, with the same
                ' "单边体积" label and the same throwing rules on bad or duplicate pairs.
                Case "底面积"
                    Dim tmpCol = New Collection
                    Dim tmpTQDCol = New Collection
                    If PubModule.IsUserDefineRule = True Then
                        Dim qdAddValueList = GetQDAddValue(MemoryProperDataClass.CurType, key, "单边体积")
                        Dim itemaddvaluelist = GetItemAddValue(MemoryProperDataClass.CurType, key, "单边体积")
                        If qdAddValueList.Count > 0 Then
                            For m = 1 To qdAddValueList.Count Step 2
                                Dim addValue = CDbl(qdAddValueList(m))
                                calcResult.formula = ""
                                calcResult.result = 0
                                GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, calcResult)
                                tmpCol.Add(calcResult.Copy, CStr(qdAddValueList(m + 1)))
                            Next


                        End If
                        If itemaddvaluelist.Count > 0 Then
                            For m = 1 To itemaddvaluelist.Count Step 2
                                Dim addValue = CDbl(itemaddvaluelist(m))


                                tqdcalcResult.formula = ""
                                tqdcalcResult.result = 0
                                GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, tqdcalcResult)
                                tmpTQDCol.Add(tqdcalcResult.Copy, CStr(itemaddvaluelist(m + 1)))
                            Next


                        End If


                    Else
                        Select Case xzType
                            Case "3D"
                                Dim qdAddValueList = GetQDAddValue(MemoryProperDataClass.CurType, key, "单边体积")
                                Dim itemaddvaluelist = GetItemAddValue(MemoryProperDataClass.CurType, key, "单边体积")
                                If qdAddValueList.Count > 0 Then
                                    For m = 1 To qdAddValueList.Count Step 2
                                        Dim addValue = CDbl(qdAddValueList(m))
                                        calcResult.formula = ""
                                        calcResult.result = 0
                                        GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, calcResult)
                                        tmpCol.Add(calcResult.Copy, CStr(qdAddValueList(m + 1)))
                                    Next


                                End If
                                If itemaddvaluelist.Count > 0 Then
                                    For m = 1 To itemaddvaluelist.Count Step 2
                                        Dim addValue = CDbl(itemaddvaluelist(m))


                                        tqdcalcResult.formula = ""
                                        tqdcalcResult.result = 0
                                        GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, tqdcalcResult)
                                        tmpTQDCol.Add(tqdcalcResult.Copy, CStr(itemaddvaluelist(m + 1)))
                                    Next


                                End If
                            Case Else


                        End Select

                    End If

                    itemCalcResult.Add(tmpTQDCol, key)
                    qdCalcResult.Add(tmpCol, key)

                ' This key has the same pair-driven structure, but both lists are looked up with
                ' the label "脚板角度".
                Case "侧面角度"
                    Dim tmpCol = New Collection
                    Dim tmpTQDCol = New Collection
                    If PubModule.IsUserDefineRule = True Then
                        Dim qdAddValueList = GetQDAddValue(MemoryProperDataClass.CurType, key, "脚板角度")
                        Dim itemaddvaluelist = GetItemAddValue(MemoryProperDataClass.CurType, key, "脚板角度")
                        If qdAddValueList.Count > 0 Then
                            For m = 1 To qdAddValueList.Count Step 2
                                Dim addValue = CDbl(qdAddValueList(m))
                                calcResult.formula = ""
                                calcResult.result = 0
                                GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, calcResult)
                                tmpCol.Add(calcResult.Copy, CStr(qdAddValueList(m + 1)))
                            Next


                        End If
                        If itemaddvaluelist.Count > 0 Then
                            For m = 1 To itemaddvaluelist.Count Step 2
                                Dim addValue = CDbl(itemaddvaluelist(m))

                                tqdcalcResult.formula = ""
                                tqdcalcResult.result = 0
                                GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, tqdcalcResult)
                                tmpTQDCol.Add(tqdcalcResult.Copy, CStr(itemaddvaluelist(m + 1)))
                            Next


                        End If

                    Else
                        Select Case xzType
                            Case "3D"
                                Dim qdAddValueList = GetQDAddValue(MemoryProperDataClass.CurType, key, "脚板角度")
                                Dim itemaddvaluelist = GetItemAddValue(MemoryProperDataClass.CurType, key, "脚板角度")
                                If qdAddValueList.Count > 0 Then
                                    For m = 1 To qdAddValueList.Count Step 2
                                        Dim addValue = CDbl(qdAddValueList(m))
                                        calcResult.formula = ""
                                        calcResult.result = 0
                                        GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, calcResult)
                                        tmpCol.Add(calcResult.Copy, CStr(qdAddValueList(m + 1)))
                                    Next


                                End If
                                If itemaddvaluelist.Count > 0 Then
                                    For m = 1 To itemaddvaluelist.Count Step 2
                                        Dim addValue = CDbl(itemaddvaluelist(m))

                                        tqdcalcResult.formula = ""
                                        tqdcalcResult.result = 0
                                        GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, tqdcalcResult)
                                        tmpTQDCol.Add(tqdcalcResult.Copy, CStr(itemaddvaluelist(m + 1)))
                                    Next


                                End If
                            Case Else


                        End Select

                    End If

                    itemCalcResult.Add(tmpTQDCol, key)
                    qdCalcResult.Add(tmpCol, key)

                Case "底面积2D"
                    Dim tmpCol = New Collection
                    Dim tmpTQDCol = New Collection
                    If PubModule.IsUserDefineRule = True Then
                        Dim qdAddValueList = GetQDAddValue(MemoryProperDataClass.CurType, key, "脚板角度")
                        Dim itemaddvaluelist = GetItemAddValue(MemoryProperDataClass.CurType, key, "脚板角度")
                        If qdAddValueList.Count > 0 Then
                            For m = 1 To qdAddValueList.Count Step 2


                                ' Unlike the other pair-driven keys, the value entries here are
                                ' converted with CInt. CInt rounds fractional text to the nearest
                                ' integer, with halves going to the even number, and throws on
                                ' text that is not numeric or falls outside the Integer range.
                                Dim addValue = CInt(qdAddValueList(m))
                                calcResult.formula = ""
                                calcResult.result = 0
                                GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, calcResult)
                                tmpCol.Add(calcResult.Copy, CStr(qdAddValueList(m + 1)))


                            Next

                        End If
                        If itemaddvaluelist.Count > 0 Then
                            For m = 1 To itemaddvaluelist.Count Step 2

                                ' On the item side the reset comes before the conversion. Either
                                ' way, a failed conversion throws before the Add, so no entry is
                                ' stored for that pair.
                                tqdcalcResult.formula = ""
                                tqdcalcResult.result = 0
                                Dim addValue = CInt(itemaddvaluelist(m))
                                GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, tqdcalcResult)
                                tmpTQDCol.Add(tqdcalcResult.Copy, CStr(itemaddvaluelist(m + 1)))
                            Next

                        End If

                    Else
                        Select Case xzType
                            Case "3D"
                                Dim qdAddValueList = GetQDAddValue(MemoryProperDataClass.CurType, key, "脚板角度")
                                Dim itemaddvaluelist = GetItemAddValue(MemoryProperDataClass.CurType, key, "脚板角度")
                                If qdAddValueList.Count > 0 Then
                                    For m = 1 To qdAddValueList.Count Step 2


                                        Dim addValue = CInt(qdAddValueList(m))
                                        calcResult.formula = ""
                                        calcResult.result = 0
                                        GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, calcResult)
                                        tmpCol.Add(calcResult.Copy, CStr(qdAddValueList(m + 1)))


                                    Next

                                End If
                                If itemaddvaluelist.Count > 0 Then
                                    For m = 1 To itemaddvaluelist.Count Step 2

                                        tqdcalcResult.formula = ""
                                        tqdcalcResult.result = 0
                                        Dim addValue = CInt(itemaddvaluelist(m))
                                        GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, tqdcalcResult)
                                        tmpTQDCol.Add(tqdcalcResult.Copy, CStr(itemaddvaluelist(m + 1)))
                                    Next

                                End If
                            Case Else


                        End Select

                    End If

                    itemCalcResult.Add(tmpTQDCol, key)
                    qdCalcResult.Add(tmpCol, key)

                ' The length is the hypotenuse of C and √(B-90·B-180), plus half of B-50 × (B-30 +
                ' B-80 + B-120·(X−2)), all in metres. For example, C=3000, B-90=B-180=1200,
                ' B-50=300, B-30=B-80=200, B-120=150 and X=10 give 3.2311 + (0.06 + 0.06 + 0.36)/2
                ' = 3.4711. X below 2 makes the last term negative.
                Case "水平投影长度"
                    If PubModule.IsUserDefineRule = True Then
                        ' The formula text spells out the same expression as the result line, so a
                        ' change to one must be made to the other.
                        calcResult.formula = "=SQRT(" & CTDbl(cLen / 1000) & "^2+" & CTDbl(b90Len / 1000) & "*" & CTDbl(b180Len / 1000) & ")+(" & CTDbl(b50Len / 1000) & "*" & CTDbl(b30Len / 1000) & "+" & CTDbl(b50Len / 1000) & "*" & CTDbl(b80Len / 1000) & "+" & CTDbl(b50Len / 1000) & "*" & CTDbl(b120Len / 1000) & "*" & CTDbl(xCount - 2) & ")/2"
                        calcResult.result = Math.Sqrt(cLen / 1000 * cLen / 1000 + b90Len / 1000 * b180Len / 1000) + (b50Len / 1000 * b30Len / 1000 + b50Len / 1000 * b80Len / 1000 + b50Len / 1000 * b120Len / 1000 * (xCount - 2)) / 2
                    Else
                        Select Case xzType
                            Case "3D"
                                calcResult.formula = "=SQRT(" & CTDbl(cLen / 1000) & "^2+" & CTDbl(b90Len / 1000) & "*" & CTDbl(b180Len / 1000) & ")+(" & CTDbl(b50Len / 1000) & "*" & CTDbl(b30Len / 1000) & "+" & CTDbl(b50Len / 1000) & "*" & CTDbl(b80Len / 1000) & "+" & CTDbl(b50Len / 1000) & "*" & CTDbl(b120Len / 1000) & "*" & CTDbl(xCount - 2) & ")/2"
                                calcResult.result = Math.Sqrt(cLen / 1000 * cLen / 1000 + b90Len / 1000 * b180Len / 1000) + (b50Len / 1000 * b30Len / 1000 + b50Len / 1000 * b80Len / 1000 + b50Len / 1000 * b120Len / 1000 * (xCount - 2)) / 2

                        End Select

                    End If

                    '检查扣除项
                    GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, calcResult)
                    itemCalcResult.Add(calcResult, key)
                    qdCalcResult.Add(calcResult, key)

                ' The tread length is B-90 in metres times X. For example, B-90 = 1200 and X = 10
                ' give 1.2 * 10 = 12.
                Case "踏步面长度"
                    If PubModule.IsUserDefineRule = True Then
                        calcResult.formula = CTDbl(b90Len / 1000) & "*" & CTDbl(xCount)
                        calcResult.result = b90Len / 1000 * xCount


                    Else
                        Select Case xzType
                            Case "3D"

                                calcResult.formula = CTDbl(b90Len / 1000) & "*" & CTDbl(xCount)
                                calcResult.result = b90Len / 1000 * xCount


                        End Select

                    End If

                    GetStairDedectionsCheckContent(curEle, calcResultList, MemoryProperDataClass.CurType, key, calcResult)
                    itemCalcResult.Add(calcResult, key)
                    qdCalcResult.Add(calcResult, key)
                ' Keys not listed above reset calcResult but add it to neither collection, so no
                ' entry exists under that key.
                Case Else
                    calcResult.formula = ""
                    calcResult.result = 0

            End Select

        Next

        ' Item results are handed over first, then QD results. Each collection keeps its keys in
        ' the order dicSDXH produced them.
        GetItemResult(itemCalcResult)
        GetQDResult(qdCalcResult)

    End Sub

End Class
