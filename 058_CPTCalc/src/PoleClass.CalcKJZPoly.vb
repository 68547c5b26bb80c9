' Works out the quantity items of one pole element, curEle, for each item name listed under the
' current type. Geometry, section area, perimeter, thresholds, switches, formwork data,
' calculation methods and a shared characteristic text are all gathered once before the loop, so
' every item reads the same inputs. Each item is stored under its name in two keyed collections.
' result takes values computed with zcHeight, zdyde and the methods from GetMethodValue; result2
' takes those computed with zcHeightQD, zdyqd and the methods from GetMethodQDValue. When both
' sides' inputs match, one value is computed and the same object is stored in both, and under
' isQDDERule the two collections are then passed on in a fixed order.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib

Partial Public Class PoleClass
    Inherits BaseGraphy

    Private Sub CalcKJZPoly()
        ' geo may be Nothing. Only ItemGeoHeight checks for that, and it then leaves the item out,
        ' while the volume items pass geo on as it is.
        Dim geo As GraphicsBlock = GetXGAreaObj(curEle)
        ' curSolids keeps the separate solids, read at fine detail level, because ItemVolume
        ' filters them one by one by graphics style. The merged solid below is what the face, area
        ' and volume helpers receive.
        Dim curSolids() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        Dim unionSolids As Solid = Intersect.GetUnionSolid(curSolids)

        ' faceArray comes from the merged solid and is used by the area, side and mould items.
        ' CalcKJZPolyVol and CalcKJZPolyCGVol never receive it.
        Dim faceArray As FaceArray = GetPoleMoudle(unionSolids)
        Dim area As Double
        ' Slanted poles take the precomputed slanted area and perimeter instead of the plan
        ' figure's values. Both stay in the units the items later divide by 1000 per dimension for
        ' output.
        If Slanted Then
            area = SlantedPoleArea
        Else
            area = CurGraphy.CalcArea
        End If

        Dim curLen As Double = 0.0
        If Slanted Then
            curLen = SlantedPolePerimeter
        Else
            curLen = CurGraphy.CalcLen
        End If

        CalcCoverLB(curEle, False)

        Dim zdyde As Double = 0.0
        Dim zdyqd As Double = 0.0

        Dim conditionStr As String = "KJZY"
        ' Without a KJZY entry in the condition table, both thresholds fall back to
        ' Integer.MaxValue, the largest Integer.
        If floorParam.calcCondition.Contains("KJZY") Then
            GetConditionValue(conditionStr, zdyde, zdyqd)
        Else
            zdyde = Integer.MaxValue
            zdyqd = Integer.MaxValue
        End If
        ' Both thresholds are scaled by 1000*1000, the same factor the area items divide by for
        ' output, so they match the unit of the area values. The arithmetic is in Double, so the
        ' fallback becomes 2147483647 * 1000000, about 2.147e15, without overflow.
        zdyde = zdyde * 1000 * 1000
        zdyqd = zdyqd * 1000 * 1000

        ' Each switch defaults to True and turns False only when its key exists in colTQDMSXType
        ' and holds something other than YesText; a missing key leaves it True. isDDShowInputMS
        ' governs the ItemTQDVolume remark, and isQDShowInputMS governs the ItemRemarkVolume and
        ' ItemPolyArea remarks.
        Dim isDDShowInputMS As Boolean = True
        If floorParam.colTQDMSXType.Contains("柱芯大于底取高") Then
            If floorParam.colTQDMSXType("柱芯大于底取高") = YesText Then
                isDDShowInputMS = True
            Else
                isDDShowInputMS = False
            End If
        End If
        Dim isQDShowInputMS As Boolean = True
        If floorParam.colTQDMSXType.Contains("柱芯大于顶取高") Then
            If floorParam.colTQDMSXType("柱芯大于顶取高") = YesText Then
                isQDShowInputMS = True
            Else
                isQDShowInputMS = False
            End If
        End If

        ' Only the ItemJSJ branch without isQDDERule touches these. It passes girderHeightDe to
        ' GetPoleBoardAverPly and stores the return value in girderHeightQD. Otherwise both stay
        ' 0, and the side formula then uses the full height.
        Dim girderHeightDe As Double = 0
        Dim girderHeightQD As Double = 0

        ' boardHeight is measured once here and read only by ItemCGVol. colAreaInter, built from
        ' the merged solid and colLJY, goes to the area items and, under the LJY rule, becomes the
        ' cut collection of the mould items.
        Dim boardHeight As Double = GetPoleThickestGirderOrBoard(curEle, CurGraphy, Nothing, colFloor)
        Dim colAreaInter As Collection = GetLJYParam(curEle, unionSolids, colLJY)

        ' -1 and the empty strings are what the formwork data keeps if GetTQD sets nothing. They
        ' flow unchanged into the characteristic text and the ItemTQDVolume remark.
        Dim listDD As Integer = -1
        Dim listHD As Integer = -1
        Dim listMaterial As String = String.Empty
        Dim listFormwork As String = ""
        ' GetTQD reads the formwork data from the element's TQDParamName value, and isMsMaterial
        ' is derived from the material string it returns.
        GetTQD(curEle, RevitLib.RevitDBOClass.GetProperValue(curEle, m_doc, TQDParamName), listDD, listHD, listMaterial, listFormwork)
        Dim isMsMaterial As Boolean = IsMs(listMaterial)

        ' classnameX decides which items are produced and in what order. A name that no Case
        ' matches, or a case whose conditions fail, adds nothing under that name. Both collections
        ' use the name as key, so a repeated name would make Collection.Add throw.
        Dim classnameX As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim result As New Collection
        Dim result2 As New Collection


        Dim curType As String = MemoryProperDataClass.CurType
        Dim className As String = String.Empty

        ' Methods from GetMethodValue serve the result side and those from GetMethodQDValue serve
        ' the result2 side. Several items compare their mode fields pairwise to decide whether one
        ' computation can serve both sides.
        Dim curMethodGJ As CalcMethod = GetMethodValue(MethodGJName)
        Dim curMethodGB As CalcMethod = GetMethodValue(MethodGBName)
        Dim curMethodKJ As CalcMethod = GetMethodValue(MethodKJName)
        Dim curMethodZG As CalcMethod = GetMethodValue(MethodZGName)
        '清单
        Dim curMethodQDGJ As CalcMethod = GetMethodQDValue(MethodGJName)
        Dim curMethodQDGB As CalcMethod = GetMethodQDValue(MethodGBName)
        Dim curMethodQDKJ As CalcMethod = GetMethodQDValue(MethodKJName)
        Dim curMethodQDZG As CalcMethod = GetMethodQDValue(MethodZGName)

        ' characteristic starts empty and is handed to each Add call in turn: element data,
        ' formwork data, the type's material, a fixed name/value pair, perimeter and zcHeight
        ' divided by 1000 (a 2400 perimeter reads 2.4), and the annotation. Its final text is
        ' attached to every CalcResult the loop creates, so it must be complete before the loop
        ' starts.
        Dim characteristic As String = ""
        AddCharacteristic(curEle, characteristic)
        AddTQDCharacteristic(listDD, listHD, isMsMaterial, listFormwork, characteristic)
        Dim JJMaterial As String = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), MaterialParamName, m_doc)
        AddCharacteristic(MaterialParamName, JJMaterial, characteristic)

        AddCharacteristic(CharacteristicName, CharacteristicValue, characteristic)
        AddCharacteristic(PerimeterName, CTDbl(curLen / 1000), characteristic)
        AddCharacteristic(HeightName, CTDbl(zcHeight / 1000), characteristic)
        AddAnnotation(curEle, characteristic)

        For Each className In classnameX
            ' Each pass builds a fresh colInfo, curDEValue and curQDValue, so nothing written for
            ' one item carries into the next. Both values start with the same characteristic and
            ' the remark GetRemark gives for this name.
            Dim colInfo As New Collection
            Dim curDEValue As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, className)}
            Dim curQDValue As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, className)}
            Select Case className
                ' Height and area do not depend on the side, so one object goes into both
                ' collections. For example, height 3000 gives 3.
                Case ItemHeight
                    curDEValue.formula = HeightFormula & CTDbl(height / 1000)
                    curDEValue.result = height / 1000
                    result.Add(curDEValue, className)
                    result2.Add(curDEValue, className)
                ' An area of 250000 gives 250000 / 1000 / 1000 = 0.25.
                Case ItemArea
                    curDEValue.formula = AreaFormula & CTDbl(area / 1000 / 1000)
                    curDEValue.result = area / 1000 / 1000
                    result.Add(curDEValue, className)
                    result2.Add(curDEValue, className)
                ' Only solids whose graphics style carries the name tested below are counted, and
                ' solids without a style are skipped. The volume comes from curSolids, not from
                ' the merged solid.
                Case ItemVolume
                    Dim totalVolume As Double = 0.0
                    For Each sd As Solid In curSolids
                        Dim eleStyle As GraphicsStyle = m_doc.GetElement(sd.GraphicsStyleId)
                        If eleStyle IsNot Nothing Then
                            If eleStyle.Name = "墩台标准断面积" Then
                                ' Revit reports volume in cubic feet, so multiplying by 304.8
                                ' three times gives cubic millimetres, and the division below by
                                ' 1000 three times gives cubic metres. One cubic foot traces to
                                ' about 28316846.6 and then about 0.0283.
                                totalVolume += sd.Volume * 304.8 * 304.8 * 304.8
                            End If
                        End If
                    Next
                    curDEValue.formula = CTDbl(totalVolume / 1000 / 1000 / 1000)
                    curDEValue.result = totalVolume / 1000 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, colInfo, MemoryProperDataClass.CurType, className, curDEValue)
                    result.Add(curDEValue, className)
                    result2.Add(curDEValue, className)
                Case ItemGeoHeight
                    ' Without a graphics block the item is skipped, so neither collection gets an
                    ' entry under this name.
                    If geo Is Nothing Then Continue For
                    curDEValue.formula = CTDbl(height / 1000)
                    curDEValue.result = height / 1000
                    result.Add(curDEValue, className)
                    result2.Add(curDEValue, className)
                ' The final remark is volRemark plus, when isDDShowInputMS is True, InputMSRemark.
                Case ItemTQDVolume
                    AddTQDRemark(listDD, listHD, isMsMaterial, listFormwork, curDEValue, curQDValue)
                    curDEValue.remark = volRemark
                    curQDValue.remark = volRemark
                    If isDDShowInputMS Then
                        curDEValue.remark += InputMSRemark
                        curQDValue.remark += InputMSRemark
                    End If
                    ' Under isQDDERule the sides share one computation only when GetUserDefineRule
                    ' returns True and both heights match; the same object is then stored twice.
                    ' Otherwise CalcKJZPolyVol runs once per side with that side's height and rule
                    ' list. For example, zcHeight 3000 and zcHeightQD 2800 force two calls.
                    If isQDDERule Then
                        Dim userAdd As ArrayList = Nothing
                        Dim userAddQD As ArrayList = Nothing
                        If GetUserDefineRule(curType, className, userAdd, userAddQD) AndAlso zcHeight = zcHeightQD Then
                            CalcKJZPolyVol(curEle, unionSolids, area, zcHeight, userAdd, geo, curDEValue, className)
                            result.Add(curDEValue, className)
                            result2.Add(curDEValue, className)
                        Else
                            ' This path also runs when GetUserDefineRule returns False, with the
                            ' lists as that call left them.
                            CalcKJZPolyVol(curEle, unionSolids, area, zcHeight, userAdd, geo, curDEValue, className)
                            CalcKJZPolyVol(curEle, unionSolids, area, zcHeightQD, userAddQD, geo, curQDValue, className)
                            result.Add(curDEValue, className)
                            result2.Add(curQDValue, className)
                        End If
                    Else
                        ' Without isQDDERule the value gets no formula or result here. Only
                        ' GetDedectionsCheckContent works on it before it is stored in both
                        ' collections.
                        GetDedectionsCheckContent(curEle, colInfo, MemoryProperDataClass.CurType, className, curDEValue)
                        result.Add(curDEValue, className)
                        result2.Add(curDEValue, className)
                    End If
                Case ItemRemarkVolume
                    ' A non-empty templeteRemark replaces the GetRemark text with itself plus
                    ' TempleteRemarkSuffix. Otherwise the GetRemark text stays, and the appends
                    ' below extend it.
                    If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                        curDEValue.remark = templeteRemark & TempleteRemarkSuffix
                        curQDValue.remark = templeteRemark & TempleteRemarkSuffix
                    End If
                    Dim downHeight As Integer = (upheight - zcDownHeight)
                    ' The height note is added per side, each side against its own height. With
                    ' isPoleAmountByHeight set, CGCondition 3600, zcHeight 4000 and zcHeightQD
                    ' 3500, only curDEValue gets the note.
                    If isPoleAmountByHeight AndAlso zcHeight > CGCondition Then
                        curDEValue.remark += HeightRemarkPrefix & CTDbl(zcHeight) & HeightRemarkSuffix
                    End If
                    If isPoleAmountByHeight AndAlso zcHeightQD > CGCondition Then
                        curQDValue.remark += HeightRemarkPrefix & CTDbl(zcHeightQD) & HeightRemarkSuffix
                    End If
                    If isQDShowInputMS Then
                        curDEValue.remark += InputMSRemark
                        curQDValue.remark += InputMSRemark
                    End If
                    ' This uses the same split as ItemTQDVolume, through CalcKJZPolyVol.
                    If isQDDERule Then
                        Dim userAdd As ArrayList = Nothing
                        Dim userAddQD As ArrayList = Nothing
                        If GetUserDefineRule(curType, className, userAdd, userAddQD) AndAlso zcHeight = zcHeightQD Then
                            CalcKJZPolyVol(curEle, unionSolids, area, zcHeight, userAdd, geo, curDEValue, className)
                            result.Add(curDEValue, className)
                            result2.Add(curDEValue, className)
                        Else
                            CalcKJZPolyVol(curEle, unionSolids, area, zcHeight, userAdd, geo, curDEValue, className)
                            CalcKJZPolyVol(curEle, unionSolids, area, zcHeightQD, userAddQD, geo, curQDValue, className)
                            result.Add(curDEValue, className)
                            result2.Add(curQDValue, className)
                        End If
                    Else
                        GetDedectionsCheckContent(curEle, colInfo, MemoryProperDataClass.CurType, className, curDEValue)
                        result.Add(curDEValue, className)
                        result2.Add(curDEValue, className)
                    End If
                ' ItemPolyArea repeats the ItemRemarkVolume remark steps, then computes through
                ' CalcKJZPolyArea with the faces, perimeter, height, rule list and threshold of
                ' each side.
                Case ItemPolyArea
                    If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                        curDEValue.remark = templeteRemark & TempleteRemarkSuffix
                        curQDValue.remark = templeteRemark & TempleteRemarkSuffix
                    End If
                    Dim downHeight As Integer = (upheight - zcDownHeight)
                    If isPoleAmountByHeight AndAlso zcHeight > CGCondition Then
                        curDEValue.remark += HeightRemarkPrefix & CTDbl(zcHeight) & HeightRemarkSuffix
                    End If
                    If isPoleAmountByHeight AndAlso zcHeightQD > CGCondition Then
                        curQDValue.remark += HeightRemarkPrefix & CTDbl(zcHeightQD) & HeightRemarkSuffix
                    End If
                    If isQDShowInputMS Then
                        curDEValue.remark += InputMSRemark
                        curQDValue.remark += InputMSRemark
                    End If
                    ' Without isQDDERule this item adds nothing under its name.
                    If isQDDERule Then
                        Dim userAdd As ArrayList = Nothing
                        Dim userAddQD As ArrayList = Nothing
                        ' Sharing also requires zdyde = zdyqd, because the threshold is an
                        ' argument of CalcKJZPolyArea and would otherwise differ between the
                        ' sides.
                        If GetUserDefineRule(curType, className, userAdd, userAddQD) AndAlso zcHeight = zcHeightQD AndAlso zdyde = zdyqd Then
                            CalcKJZPolyArea(curEle, unionSolids, faceArray, curLen, zcHeight, userAdd, zdyde, colAreaInter, curDEValue, className)
                            result.Add(curDEValue, className)
                            result2.Add(curDEValue, className)
                        Else
                            CalcKJZPolyArea(curEle, unionSolids, faceArray, curLen, zcHeight, userAdd, zdyde, colAreaInter, curDEValue, className)
                            CalcKJZPolyArea(curEle, unionSolids, faceArray, curLen, zcHeightQD, userAddQD, zdyqd, colAreaInter, curQDValue, className)
                            result.Add(curDEValue, className)
                            result2.Add(curQDValue, className)
                        End If
                    End If
                Case ItemJSJ
                    If isQDDERule Then
                        ' A pole whose JSJParamName value equals JSJNoneValue gets no entry for
                        ' this item.
                        If RevitLib.RevitDBOClass.GetProperValue(curEle, curEle.Document, JSJParamName) = JSJNoneValue Then Continue For
                        Dim userAdd As ArrayList = Nothing
                        Dim userAddQD As ArrayList = Nothing
                        ' Sharing needs only a successful rule lookup and equal heights, since
                        ' CalcKJZPolyJSJ takes no threshold or methods.
                        If GetUserDefineRule(curType, className, userAdd, userAddQD) AndAlso zcHeight = zcHeightQD Then
                            CalcKJZPolyJSJ(curEle, unionSolids, faceArray, curLen, zcHeight, userAdd, curDEValue, className)
                            result.Add(curDEValue, className)
                            result2.Add(curDEValue, className)
                        Else
                            CalcKJZPolyJSJ(curEle, unionSolids, faceArray, curLen, zcHeight, userAdd, curDEValue, className)
                            CalcKJZPolyJSJ(curEle, unionSolids, faceArray, curLen, zcHeightQD, userAddQD, curQDValue, className)
                            result.Add(curDEValue, className)
                            result2.Add(curQDValue, className)
                        End If
                    Else
                        ' Without isQDDERule one rule list serves both sides. GetPoleBoardAverPly
                        ' receives the floor collection only when that list names BoardRuleName,
                        ' and Nothing otherwise. When the list is Nothing or empty, the call is
                        ' skipped and girderHeightQD stays 0.
                        Dim userAdd As ArrayList = GetUserDefineRule(curType, className)
                        Dim userColFloor As Collection = Nothing
                        If userAdd IsNot Nothing AndAlso userAdd.Count > 0 Then
                            If userAdd.Contains(BoardRuleName) Then
                                userColFloor = colFloor
                            End If
                            Dim boardPly1 As Double = 0.0
                            Dim boardPly2 As Double = 0.0
                            Dim boardPly3 As Double = 0.0
                            girderHeightQD = GetPoleBoardAverPly(curEle, CurGraphy, userColFloor, Nothing, Nothing, Nothing, False, CGCondition, girderHeightDe, boardPly1, boardPly2, boardPly3, colInfo)
                        End If
                        curDEValue.formula = SideFormulaPrefix & CTDbl(curLen / 1000) & SideFormulaHeight & CTDbl(height / 1000) & "-" & CTDbl(girderHeightQD / 1000) & FormulaSuffix
                        ' The result adds 3600 to curLen and multiplies by the height left after
                        ' the deduction. For example, curLen 2000, height 3000 and girderHeightQD
                        ' 500 give (2000 + 3600) * 2500 / 1000 / 1000 = 14.
                        curDEValue.result = ((curLen + 3600) * (height - girderHeightQD) / 1000 / 1000)
                        ' This overload takes faceArray rather than the element.
                        GetDedectionsCheckContent(faceArray, colInfo, MemoryProperDataClass.CurType, className, curDEValue)
                        result.Add(curDEValue, className)
                        result2.Add(curDEValue, className)
                    End If
                ' ItemCGArea shares one CalcKJZPolyCGArea result only when the heights, the
                ' thresholds and the KJ, ZG and GJ modes all match. Otherwise each side passes its
                ' own height, upper height, rule list, methods and threshold. Without isQDDERule
                ' nothing is added.
                Case ItemCGArea
                    If isQDDERule Then
                        Dim userAdd As ArrayList = Nothing
                        Dim userAddQD As ArrayList = Nothing
                        If GetUserDefineRule(curType, className, userAdd, userAddQD) AndAlso zcHeight = zcHeightQD AndAlso curMethodKJ.mode = curMethodQDKJ.mode AndAlso curMethodZG.mode = curMethodQDZG.mode AndAlso curMethodGJ.mode = curMethodQDGJ.mode AndAlso zdyde = zdyqd Then
                            CalcKJZPolyCGArea(curEle, unionSolids, faceArray, curLen, zcHeight, zcUpHeight, userAdd,
                                              curMethodKJ, curMethodZG, curMethodGJ, zdyde, colAreaInter, curDEValue, className, characteristic)
                            result.Add(curDEValue, className)
                            result2.Add(curDEValue, className)
                        Else
                            CalcKJZPolyCGArea(curEle, unionSolids, faceArray, curLen, zcHeight, zcUpHeight, userAdd,
                                             curMethodKJ, curMethodZG, curMethodGJ, zdyde, colAreaInter, curDEValue, className, characteristic)
                            CalcKJZPolyCGArea(curEle, unionSolids, faceArray, curLen, zcHeightQD, zcUpHeightQD, userAddQD,
                                              curMethodQDKJ, curMethodQDZG, curMethodQDGJ, zdyqd, colAreaInter, curQDValue, className, characteristic)
                            result.Add(curDEValue, className)
                            result2.Add(curQDValue, className)
                        End If
                    End If

                Case ItemCGYSArea
                    ' When curCalcRuleName lacks CalcNoneName and CGCondition is 0, the bare value
                    ' goes to AddResult and no height loop runs.
                    If Not curCalcRuleName.Contains(CalcNoneName) AndAlso CGCondition = 0 Then
                        AddResult(result, result2, curDEValue, className)
                        Continue For
                    End If
                    ' Unlike the items above, this one stores a whole Collection under the item
                    ' name. It holds one CalcResult per height entry, keyed by that entry's own
                    ' key.
                    Dim colCGResult As New Collection
                    Dim colCGQDResult As New Collection
                    If isQDDERule Then
                        Dim userAdd As ArrayList = Nothing
                        Dim userAddQD As ArrayList = Nothing
                        ' The guard is the same as in ItemCGArea.
                        If GetUserDefineRule(curType, className, userAdd, userAddQD) AndAlso zcHeight = zcHeightQD AndAlso curMethodKJ.mode = curMethodQDKJ.mode AndAlso curMethodZG.mode = curMethodQDZG.mode AndAlso curMethodGJ.mode = curMethodQDGJ.mode AndAlso zdyde = zdyqd Then
                            Dim classDic As Collection = Nothing
                            Dim classDicQD As Collection = Nothing
                            ' GetItemAddValue returns flat lists of pairs. Odd positions hold a
                            ' height in metres, multiplied by 1000 below, and even positions hold
                            ' the key for that height's result. Keys must be unique within a list,
                            ' or Collection.Add throws.
                            GetItemAddValue(MemoryProperDataClass.CurType, className, HeightName, classDic, classDicQD)
                            Dim itemColAdd As New Collection
                            If classDic.Count > 0 Then
                                ' itemColAdd caches one copy per height, so a height listed twice
                                ' is computed once. For pairs (3.6, A), (3.6, B), (4.5, C), A is
                                ' computed at 3600, B reuses A's copy and C is computed at 4500.
                                For i As Integer = 1 To classDic.Count Step 2
                                    If itemColAdd.Contains(classDic(i)) Then
                                        curQDValue = CType(itemColAdd.Item(classDic(i)), CalcResult).Copy
                                        colCGQDResult.Add(curQDValue.Copy, classDic(i + 1))
                                    Else
                                        Dim curForValue As Double = classDic(i) * 1000
                                        CalcKJZPolyCGYSArea(curEle, unionSolids, faceArray, curLen, zcHeight, userAdd, curForValue, curMethodKJ, curMethodZG, curMethodGJ, zdyde, colAreaInter, curQDValue, className, characteristic)
                                        colCGQDResult.Add(curQDValue.Copy, classDic(i + 1))
                                        ' Copies keep each stored entry apart from the working
                                        ' value that the next computation reuses.
                                        itemColAdd.Add(curQDValue.Copy, classDic(i))
                                    End If
                                Next
                            End If

                            ' This loop reuses the same cache because the guard has made height,
                            ' modes and threshold equal on both sides, so a height already
                            ' computed for classDic is taken as is for classDicQD.
                            If classDicQD.Count > 0 Then
                                For i As Integer = 1 To classDicQD.Count Step 2
                                    If itemColAdd.Contains(classDicQD(i)) Then
                                        curDEValue = CType(itemColAdd.Item(classDicQD(i)), CalcResult).Copy
                                        colCGResult.Add(curDEValue.Copy, classDicQD(i + 1))
                                    Else
                                        Dim curForValue As Double = classDicQD(i) * 1000
                                        CalcKJZPolyCGYSArea(curEle, unionSolids, faceArray, curLen, zcHeightQD, userAddQD, curForValue, curMethodQDKJ, curMethodQDZG, curMethodQDGJ, zdyqd, colAreaInter, curDEValue, className, characteristic)
                                        colCGResult.Add(curDEValue.Copy, classDicQD(i + 1))
                                        itemColAdd.Add(curDEValue.Copy, classDicQD(i))
                                    End If
                                Next
                            End If
                            ' Results built with the result-side inputs go to result, even though
                            ' they were collected in colCGQDResult.
                            result.Add(colCGQDResult, className)
                            result2.Add(colCGResult, className)
                            Continue For
                        End If
                        ' When the guard fails, the same pair of lists is read again and each side
                        ' gets its own cache, because the inputs differ between the sides.
                        Dim classDicQD2 As Collection = Nothing
                        Dim classDicQD3 As Collection = Nothing
                        GetItemAddValue(MemoryProperDataClass.CurType, className, HeightName, classDicQD2, classDicQD3)
                        Dim itemColAddQD As New Collection
                        If classDicQD2.Count > 0 Then
                            For i As Integer = 1 To classDicQD2.Count Step 2
                                If itemColAddQD.Contains(classDicQD2(i)) Then
                                    curQDValue = CType(itemColAddQD.Item(classDicQD2(i)), CalcResult).Copy
                                    colCGQDResult.Add(curQDValue.Copy, classDicQD2(i + 1))
                                Else
                                    Dim curForValue As Double = classDicQD2(i) * 1000
                                    CalcKJZPolyCGYSArea(curEle, unionSolids, faceArray, curLen, zcHeight, userAdd, curForValue, curMethodKJ, curMethodZG, curMethodGJ, zdyde, colAreaInter, curQDValue, className, characteristic)
                                    colCGQDResult.Add(curQDValue.Copy, classDicQD2(i + 1))
                                    itemColAddQD.Add(curQDValue.Copy, classDicQD2(i))
                                End If
                            Next
                        End If

                        Dim itemColAddQD2 As New Collection
                        If classDicQD3.Count > 0 Then
                            For i As Integer = 1 To classDicQD3.Count Step 2
                                If itemColAddQD2.Contains(classDicQD3(i)) Then
                                    curDEValue = CType(itemColAddQD2.Item(classDicQD3(i)), CalcResult).Copy
                                    colCGResult.Add(curDEValue.Copy, classDicQD3(i + 1))
                                Else
                                    Dim curForValue As Double = classDicQD3(i) * 1000
                                    CalcKJZPolyCGYSArea(curEle, unionSolids, faceArray, curLen, zcHeightQD, userAddQD, curForValue, curMethodQDKJ, curMethodQDZG, curMethodQDGJ, zdyqd, colAreaInter, curDEValue, className, characteristic)
                                    colCGResult.Add(curDEValue.Copy, classDicQD3(i + 1))
                                    itemColAddQD2.Add(curDEValue.Copy, classDicQD3(i))
                                End If
                            Next
                        End If
                        result.Add(colCGQDResult, className)
                        result2.Add(colCGResult, className)
                        Continue For
                    End If
                    ' Without isQDDERule, a KJ method whose mode is ModeNoneName gets the bare
                    ' value and no height loop.
                    If curMethodKJ.mode = ModeNoneName Then
                        AddResult(result, result2, curDEValue, className)
                        Continue For
                    End If
                    Dim curForValues As Double = 0.0
                    ' colForValue and classDic1 are flat pair lists of the same kind. colForValue
                    ' fills colCGResult through curDEValue, classDic1 fills colCGQDResult through
                    ' curQDValue, and both go to AddResult.
                    Dim colForValue As Collection = GetQDAddValue(MemoryProperDataClass.CurType, className, HeightName)
                    Dim curDdHeight As Double = 0.0
                    Dim classDic1 As Collection = GetItemAddValue(MemoryProperDataClass.CurType, className, HeightName)
                    Dim userAddString As ArrayList = GetUserDefineRule(curType, className)
                    ' areaInterElem collects the neighbouring element sets named in the rule list;
                    ' a set is assigned only when its rule name is listed.
                    Dim areaInterElem As New PoleAreaInterElem
                    ' isExitInterZM becomes True when either the ZM filter or the ZD filter finds
                    ' at least one intersecting element.
                    Dim isExitInterZM As Boolean = False
                    Dim colCutInter As Collection = Nothing
                    If userAddString IsNot Nothing AndAlso userAddString.Count > 0 Then
                        If userAddString.Contains(ZMRuleName) Then
                            areaInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                            If areaInterElem.colInterZM IsNot Nothing AndAlso areaInterElem.colInterZM.Count > 0 Then
                                isExitInterZM = True
                            End If
                        End If
                        If userAddString.Contains(ZDRuleName) Then
                            areaInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                            If areaInterElem.colInterZD IsNot Nothing AndAlso areaInterElem.colInterZD.Count > 0 Then
                                isExitInterZM = True
                            End If
                        End If
                        If userAddString.Contains(PoleRuleName) Then
                            areaInterElem.colInterPole = colPole
                            areaInterElem.listInterRFQPole = colRFQPole
                        End If
                        If userAddString.Contains(TWallRuleName) Then
                            areaInterElem.colInterTWall = colTwall
                        End If
                        If userAddString.Contains(GirderRuleName) Then
                            areaInterElem.colInterGirder = colGirder
                            areaInterElem.listInterRFQGirder = colRFQGirder
                        End If
                        If userAddString.Contains(BoardRuleName) Then
                            areaInterElem.colInterBoard = colFloor
                        End If
                        If userAddString.Contains(StairsLandingRuleName) Then
                            areaInterElem.colInterStairsLanding = colStairsLanding
                        End If
                        If userAddString.Contains(JCLRuleName) Then
                            areaInterElem.colInterJCL = colJCL
                        End If
                        ' The LJY rule also sets colCutInter, which otherwise stays Nothing.
                        If userAddString.Contains(LJYRuleName) Then
                            colCutInter = colAreaInter
                            areaInterElem.colInterLJY = colLJY
                        End If
                    End If
                    Dim itemColAddDD As New Collection
                    If colForValue.Count > 0 Then
                        For i As Integer = 1 To colForValue.Count Step 2
                            ' itemColAddDD caches by height exactly as itemColAdd does above.
                            If itemColAddDD.Contains(colForValue(i)) Then
                                curDEValue = CType(itemColAddDD.Item(colForValue(i)), CalcResult).Copy
                                colCGResult.Add(curDEValue.Copy, colForValue(i + 1))
                            Else
                                curForValues = colForValue(i) * 1000
                                ' Only heights below zcHeight produce an entry. With zcHeight
                                ' 4200, a 3.6 entry (3600) is computed, while a 4.5 entry (4500)
                                ' leaves no key in colCGResult and is not cached.
                                If zcHeight > curForValues Then
                                    ' formula and result are seeded with the perimeter before
                                    ' CalcPoleCGModule receives the value.
                                    curDEValue.formula = VolFormulaPrefix & CTDbl(curLen / 1000)
                                    curDEValue.result = curLen / 1000
                                    CalcPoleCGModule(curEle, unionSolids, faceArray, True, isExitInterZM, curForValues, zdyde, curMethodZG.mode, curMethodGJ.mode, curMethodKJ.mode, areaInterElem, colCutInter, className, curDEValue, colInfo, characteristic)
                                    colCGResult.Add(curDEValue.Copy, colForValue(i + 1))
                                    itemColAddDD.Add(curDEValue.Copy, colForValue(i))
                                End If
                            End If

                        Next
                    End If

                    ' This loop has no cache, so a repeated height is computed again, and
                    ' curQDValue is copied into colCGQDResult after each call.
                    If classDic1.Count > 0 Then
                        For i As Integer = 1 To classDic1.Count Step 2
                            curDdHeight = classDic1(i) * 1000
                            If zcHeight > curDdHeight Then
                                curQDValue.formula = VolFormulaPrefix & CTDbl(curLen / 1000)
                                curQDValue.result = curLen / 1000
                                CalcPoleCGModule(curEle, unionSolids, faceArray, True, isExitInterZM, curDdHeight, zdyde, curMethodZG.mode, curMethodGJ.mode, curMethodKJ.mode, areaInterElem, colCutInter, className, curQDValue, colInfo, characteristic)
                                colCGQDResult.Add(curQDValue.Copy, classDic1(i + 1))
                            End If
                        Next
                    End If
                    AddResult(result, result2, colCGQDResult, colCGResult, className)
                ' ItemCGYXArea mirrors ItemCGYSArea: CalcKJZPolyCGYXArea replaces
                ' CalcKJZPolyCGYSArea under isQDDERule, and CalcPoleCGModule1, which gets no
                ' colInfo, replaces CalcPoleCGModule otherwise.
                Case ItemCGYXArea
                    If Not curCalcRuleName.Contains(CalcNoneName) AndAlso CGCondition = 0 Then
                        AddResult(result, result2, curDEValue, className)
                        Continue For
                    End If
                    Dim colCGResult As New Collection
                    Dim colCGQDResult As New Collection
                    If isQDDERule Then
                        Dim userAdd As ArrayList = Nothing
                        Dim userAddQD As ArrayList = Nothing
                        If GetUserDefineRule(curType, className, userAdd, userAddQD) AndAlso zcHeight = zcHeightQD AndAlso curMethodKJ.mode = curMethodQDKJ.mode AndAlso curMethodZG.mode = curMethodQDZG.mode AndAlso curMethodGJ.mode = curMethodQDGJ.mode AndAlso zdyde = zdyqd Then
                            Dim classDic As Collection = Nothing
                            Dim classDicQD As Collection = Nothing
                            GetItemAddValue(MemoryProperDataClass.CurType, className, HeightName, classDic, classDicQD)
                            Dim itemColAdd As New Collection
                            If classDic.Count > 0 Then
                                For i As Integer = 1 To classDic.Count Step 2
                                    If itemColAdd.Contains(classDic(i)) Then
                                        curQDValue = CType(itemColAdd.Item(classDic(i)), CalcResult).Copy
                                        colCGQDResult.Add(curQDValue.Copy, classDic(i + 1))
                                    Else
                                        Dim curForValue As Double = classDic(i) * 1000
                                        CalcKJZPolyCGYXArea(curEle, unionSolids, faceArray, curLen, zcHeight, userAdd, curForValue, curMethodKJ, curMethodZG, curMethodGJ, zdyde, colAreaInter, curQDValue, className, characteristic)
                                        colCGQDResult.Add(curQDValue.Copy, classDic(i + 1))
                                        itemColAdd.Add(curQDValue.Copy, classDic(i))
                                    End If
                                Next
                            End If

                            If classDicQD.Count > 0 Then
                                For i As Integer = 1 To classDicQD.Count Step 2
                                    If itemColAdd.Contains(classDicQD(i)) Then
                                        curDEValue = CType(itemColAdd.Item(classDicQD(i)), CalcResult).Copy
                                        colCGResult.Add(curDEValue.Copy, classDicQD(i + 1))
                                    Else
                                        Dim curForValue As Double = classDicQD(i) * 1000
                                        CalcKJZPolyCGYXArea(curEle, unionSolids, faceArray, curLen, zcHeightQD, userAddQD, curForValue, curMethodQDKJ, curMethodQDZG, curMethodQDGJ, zdyqd, colAreaInter, curDEValue, className, characteristic)
                                        colCGResult.Add(curDEValue.Copy, classDicQD(i + 1))
                                        itemColAdd.Add(curDEValue.Copy, classDicQD(i))
                                    End If
                                Next
                            End If
                            result.Add(colCGQDResult, className)
                            result2.Add(colCGResult, className)
                            Continue For
                        End If
                        Dim classDicQD2 As Collection = Nothing
                        Dim classDicQD3 As Collection = Nothing
                        GetItemAddValue(MemoryProperDataClass.CurType, className, HeightName, classDicQD2, classDicQD3)
                        Dim itemColAddQD As New Collection
                        If classDicQD2.Count > 0 Then
                            For i As Integer = 1 To classDicQD2.Count Step 2
                                If itemColAddQD.Contains(classDicQD2(i)) Then
                                    curQDValue = CType(itemColAddQD.Item(classDicQD2(i)), CalcResult).Copy
                                    colCGQDResult.Add(curQDValue.Copy, classDicQD2(i + 1))
                                Else
                                    Dim curForValue As Double = classDicQD2(i) * 1000
                                    CalcKJZPolyCGYXArea(curEle, unionSolids, faceArray, curLen, zcHeight, userAdd, curForValue, curMethodKJ, curMethodZG, curMethodGJ, zdyde, colAreaInter, curQDValue, className, characteristic)
                                    colCGQDResult.Add(curQDValue.Copy, classDicQD2(i + 1))
                                    itemColAddQD.Add(curQDValue.Copy, classDicQD2(i))
                                End If
                            Next
                        End If

                        Dim itemColAddQD2 As New Collection
                        If classDicQD3.Count > 0 Then
                            For i As Integer = 1 To classDicQD3.Count Step 2
                                If itemColAddQD2.Contains(classDicQD3(i)) Then
                                    curDEValue = CType(itemColAddQD2.Item(classDicQD3(i)), CalcResult).Copy
                                    colCGResult.Add(curDEValue.Copy, classDicQD3(i + 1))
                                Else
                                    Dim curForValue As Double = classDicQD3(i) * 1000
                                    CalcKJZPolyCGYXArea(curEle, unionSolids, faceArray, curLen, zcHeightQD, userAddQD, curForValue, curMethodQDKJ, curMethodQDZG, curMethodQDGJ, zdyqd, colAreaInter, curDEValue, className, characteristic)
                                    colCGResult.Add(curDEValue.Copy, classDicQD3(i + 1))
                                    itemColAddQD2.Add(curDEValue.Copy, classDicQD3(i))
                                End If
                            Next
                        End If
                        result.Add(colCGQDResult, className)
                        result2.Add(colCGResult, className)
                        Continue For
                    End If
                    If curMethodKJ.mode = ModeNoneName Then
                        AddResult(result, result2, curDEValue, className)
                        Continue For
                    End If
                    Dim curForValues As Double = 0.0
                    Dim colForValue As Collection = GetQDAddValue(MemoryProperDataClass.CurType, className, HeightName)
                    Dim curDdHeight As Double = 0.0
                    Dim classDic1 As Collection = GetItemAddValue(MemoryProperDataClass.CurType, className, HeightName)
                    Dim userAddString As ArrayList = GetUserDefineRule(curType, className)
                    Dim areaInterElem As New PoleAreaInterElem
                    Dim isExitInterZM As Boolean = False
                    Dim colCutInter As Collection = Nothing
                    If userAddString IsNot Nothing AndAlso userAddString.Count > 0 Then
                        If userAddString.Contains(ZMRuleName) Then
                            areaInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                            If areaInterElem.colInterZM IsNot Nothing AndAlso areaInterElem.colInterZM.Count > 0 Then
                                isExitInterZM = True
                            End If
                        End If
                        If userAddString.Contains(ZDRuleName) Then
                            areaInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                            If areaInterElem.colInterZD IsNot Nothing AndAlso areaInterElem.colInterZD.Count > 0 Then
                                isExitInterZM = True
                            End If
                        End If
                        If userAddString.Contains(PoleRuleName) Then
                            areaInterElem.colInterPole = colPole
                            areaInterElem.listInterRFQPole = colRFQPole
                        End If
                        If userAddString.Contains(TWallRuleName) Then
                            areaInterElem.colInterTWall = colTwall
                        End If
                        If userAddString.Contains(GirderRuleName) Then
                            areaInterElem.colInterGirder = colGirder
                            areaInterElem.listInterRFQGirder = colRFQGirder
                        End If
                        If userAddString.Contains(BoardRuleName) Then
                            areaInterElem.colInterBoard = colFloor
                        End If
                        If userAddString.Contains(StairsLandingRuleName) Then
                            areaInterElem.colInterStairsLanding = colStairsLanding
                        End If
                        If userAddString.Contains(JCLRuleName) Then
                            areaInterElem.colInterJCL = colJCL
                        End If
                        If userAddString.Contains(LJYRuleName) Then
                            colCutInter = colAreaInter
                            areaInterElem.colInterLJY = colLJY
                        End If
                    End If
                    Dim itemColAddDD As New Collection
                    If colForValue.Count > 0 Then
                        For i As Integer = 1 To colForValue.Count Step 2
                            If itemColAddDD.Contains(colForValue(i)) Then
                                curDEValue = CType(itemColAddDD.Item(colForValue(i)), CalcResult).Copy
                                colCGResult.Add(curDEValue.Copy, colForValue(i + 1))
                            Else
                                curForValues = colForValue(i) * 1000
                                ' Here zcHeight is tested against CGCondition instead of the
                                ' listed height, so either every entry of the list is computed or
                                ' none is; curForValues is still passed on.
                                If zcHeight > CGCondition Then
                                    curDEValue.formula = VolFormulaPrefix & CTDbl(curLen / 1000)
                                    curDEValue.result = curLen / 1000
                                    CalcPoleCGModule1(curEle, unionSolids, faceArray, True, isExitInterZM, curForValues, zdyde, curMethodZG.mode, curMethodGJ.mode, curMethodKJ.mode, areaInterElem, colCutInter, className, curDEValue, characteristic)
                                    colCGResult.Add(curDEValue.Copy, colForValue(i + 1))
                                    itemColAddDD.Add(curDEValue.Copy, colForValue(i))
                                End If
                            End If

                        Next
                    End If

                    If classDic1.Count > 0 Then
                        For i As Integer = 1 To classDic1.Count Step 2
                            curDdHeight = classDic1(i) * 1000
                            ' The classDic1 loop uses the same CGCondition test, so with zcHeight
                            ' 3000 and CGCondition 3600 both loops leave their collections empty.
                            If zcHeight > CGCondition Then
                                curQDValue.formula = VolFormulaPrefix & CTDbl(curLen / 1000)
                                curQDValue.result = curLen / 1000
                                CalcPoleCGModule1(curEle, unionSolids, faceArray, True, isExitInterZM, curDdHeight, zdyde, curMethodZG.mode, curMethodGJ.mode, curMethodKJ.mode, areaInterElem, colCutInter, className, curQDValue, characteristic)
                                colCGQDResult.Add(curQDValue.Copy, classDic1(i + 1))
                            End If
                        Next
                    End If
                    AddResult(result, result2, colCGQDResult, colCGResult, className)
                ' The template item stays at zero with an empty formula; only
                ' GetDedectionsCheckContent adds to it.
                Case ItemTemplateArea
                    curDEValue.result = 0
                    curDEValue.formula = ""
                    GetDedectionsCheckContent(curEle, colInfo, MemoryProperDataClass.CurType, className, curDEValue)
                    result.Add(curDEValue, className)
                    result2.Add(curDEValue, className)
                ' ItemCGVol shares one result when the heights and the GB, ZG and GJ modes match.
                ' No threshold is involved, and boardHeight and geo are the same on both sides.
                ' Without isQDDERule nothing is added.
                Case ItemCGVol
                    If isQDDERule Then
                        Dim userAdd As ArrayList = Nothing
                        Dim userAddQD As ArrayList = Nothing
                        If GetUserDefineRule(curType, className, userAdd, userAddQD) AndAlso zcHeight = zcHeightQD AndAlso
                            curMethodGB.mode = curMethodQDGB.mode AndAlso curMethodZG.mode = curMethodQDZG.mode AndAlso curMethodGJ.mode = curMethodQDGJ.mode Then
                            CalcKJZPolyCGVol(curEle, unionSolids, area, zcHeight, userAdd, curMethodGB, curMethodZG, curMethodGJ, geo, boardHeight, curDEValue, className, characteristic)
                            result.Add(curDEValue, className)
                            result2.Add(curDEValue, className)
                        Else
                            CalcKJZPolyCGVol(curEle, unionSolids, area, zcHeight, userAdd, curMethodGB, curMethodZG, curMethodGJ, geo, boardHeight, curDEValue, className, characteristic)
                            CalcKJZPolyCGVol(curEle, unionSolids, area, zcHeightQD, userAddQD, curMethodQDGB, curMethodQDZG, curMethodQDGJ, geo, boardHeight, curQDValue, className, characteristic)
                            result.Add(curDEValue, className)
                            result2.Add(curQDValue, className)
                        End If
                    End If
                ' Unmatched names only reset the curValue field and add no entry.
                Case Else
                    curValue.formula = ""
                    curValue.result = 0
            End Select
        Next
        ' Only under isQDDERule are the collections passed on: result with Mode.ZDYDE, result2
        ' with Mode.ZDYQD, then both to GetQDResult, and last result2 to GetEnterpriseResult.
        If isQDDERule Then
            GetItemResult(result, Mode.ZDYDE)
            GetItemResult(result2, Mode.ZDYQD)
            GetQDResult(result, result2)
            GetEnterpriseResult(result2)
        End If
    End Sub
End Class
