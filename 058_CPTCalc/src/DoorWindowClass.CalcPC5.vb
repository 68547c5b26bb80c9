' Computes quantity results for one door/window element (curEle) and hands them to the rule
' pipeline. CalcPC5 reads millimetre dimensions and flags from the element's parameters. From
' these it derives a base outline (szRegion), two enlarged outlines (region1/region2) and a set of
' back-rectangle lengths. It then loops over the sub-item names returned for
' MemoryProperDataClass.CurType and fills a CalcResult with formula text and result for each. Each
' result goes into two keyed collections, one with-all and one without-all. Four sub-items
' delegate to CalcPcVol5, CalcYdVol5, CalcPcArea5 and CalcYdArea5, and the two collections are
' post-processed only when PubModule.isQDDERule is set.
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports CptLib
Imports Func.basClass
Imports Func.FileClass
Imports AxEWDRAWLib

Partial Public Class DoorWindowClass
    Inherits BaseGraphy


    Private Sub CalcPC5()
        ' The names returned here drive the Select Case in the loop below; a name that matches no
        ' case adds nothing to either collection.
        Dim classNames = GetClassnameCount(MemoryProperDataClass.CurType) '获取计算规则
        ' Both collections are keyed by sub-item name, so a name that appears twice in classNames
        ' makes the second Collection.Add raise a duplicate-key error.
        Dim resultsWithAll As New Collection
        Dim resultsWithoutAll As New Collection

        ' Every length below is held in millimetres once converted, and stays 0 (or False) when
        ' its parameter is absent from the element.
        Dim inActurl As Double = 0
        Dim outActurl As Double = 0
        Dim iNorBottomHigh As Double = 0
        Dim iNorTopHigh As Double = 0
        Dim nGl5 As Double = 0
        Dim region1Width As Double = 0
        Dim region1Bottom As Double = 0
        Dim region1High As Double = 0
        Dim region1Top As Double = 0
        Dim region1Thick As Double = 0
        Dim region2Width As Double = 0
        Dim region2Bottom As Double = 0
        Dim region2High As Double = 0
        Dim region2Top As Double = 0
        Dim region2Thick As Double = 0
        Dim nGl4 As Double = 0
        Dim nExtHigh As Double = 0
        Dim nExtWidth As Double = 0
        Dim nGl23 As Double = 0
        Dim nGl24 As Double = 0
        Dim iBackRectWidth As Double = 0
        Dim iDoorHigh As Double = 0
        Dim iDoorWidth1 As Double = 0
        Dim iDoorWidth2 As Double = 0
        Dim bLz4 As Boolean = False
        Dim bBuildInType As Boolean = False
        Dim bBzxzjjzl As Boolean = False
        Dim nOffset2 As Double = 0
        Dim nOffset1 As Double = 0
        Dim nExtWidth2 As Double = 0
        Dim nExtWidth1 As Double = 0
        Dim nExtHigh2 As Double = 0
        Dim nExtHigh1 As Double = 0

        ' GetElemParameter returns Nothing for a parameter the element does not carry; each read
        ' below is guarded so that case leaves the default value in place.
        Dim paramC1k1 As Parameter = GetElemParameter(curEle, "C1k1")
        Dim paramC1k2 As Parameter = GetElemParameter(curEle, "C1k2")
        Dim paramC1k3 As Parameter = GetElemParameter(curEle, "C1k3")
        Dim paramC1k4 As Parameter = GetElemParameter(curEle, "C1k4")
        Dim paramGl5 As Parameter = GetElemParameter(curEle, StringTable.GetString(7080))
        Dim paramThick1 As Parameter = GetElemParameter(curEle, StringTable.GetString(7096))
        Dim paramThick2 As Parameter = GetElemParameter(curEle, StringTable.GetString(7106))
        Dim paramExtHigh As Parameter = GetElemParameter(curEle, StringTable.GetString(7116))
        Dim paramExtWidth As Parameter = GetElemParameter(curEle, StringTable.GetString(7128))
        Dim paramGl24 As Parameter = GetElemParameter(curEle, StringTable.GetString(7186))
        Dim paramGl23 As Parameter = GetElemParameter(curEle, StringTable.GetString(7196))
        Dim paramDoorHigh As Parameter = GetElemParameter(curEle, StringTable.GetString(20626))
        Dim paramDoorWidth1 As Parameter = GetElemParameter(curEle, StringTable.GetString(7350))
        Dim paramDoorWidth2 As Parameter = GetElemParameter(curEle, StringTable.GetString(21416))
        Dim paramBzxzjjzl As Parameter = GetElemParameter(curEle, StringTable.GetString(7156))
        Dim paramLz4 As Parameter = GetElemParameter(curEle, StringTable.GetString(7166))
        Dim paramBuildInType As Parameter = GetElemParameter(curEle, StringTable.GetString(7176))
        Dim paramOffset2 As Parameter = GetElemParameter(curEle, StringTable.GetString(7374))
        Dim paramOffset1 As Parameter = GetElemParameter(curEle, StringTable.GetString(7206))

        ' Revit stores lengths in feet, so multiplying by 304.8 gives millimetres; CInt then
        ' rounds to a whole millimetre (for example 3.2808 ft becomes 999.99 mm, which rounds to
        ' 1000).
        If Not paramC1k1 Is Nothing Then inActurl = CInt(paramC1k1.AsDouble * 304.8)
        If Not paramC1k2 Is Nothing Then outActurl = CInt(paramC1k2.AsDouble * 304.8)
        If Not paramC1k3 Is Nothing Then iNorBottomHigh = CInt(paramC1k3.AsDouble * 304.8)
        If Not paramC1k4 Is Nothing Then iNorTopHigh = CInt(paramC1k4.AsDouble * 304.8)
        If Not paramGl5 Is Nothing Then nGl5 = CInt(paramGl5.AsDouble * 304.8)
        If Not paramThick1 Is Nothing Then region1Thick = CInt(paramThick1.AsDouble * 304.8)
        If Not paramThick2 Is Nothing Then region2Thick = CInt(paramThick2.AsDouble * 304.8)
        If Not paramExtHigh Is Nothing Then nExtHigh = CInt(paramExtHigh.AsDouble * 304.8)
        If Not paramExtWidth Is Nothing Then nExtWidth = CInt(paramExtWidth.AsDouble * 304.8)
        If Not paramGl24 Is Nothing Then nGl24 = CInt(paramGl24.AsDouble * 304.8)
        If Not paramGl23 Is Nothing Then nGl23 = CInt(paramGl23.AsDouble * 304.8)
        If Not paramDoorHigh Is Nothing Then iDoorHigh = CInt(paramDoorHigh.AsDouble * 304.8)
        If Not paramDoorWidth1 Is Nothing Then iDoorWidth1 = CInt(paramDoorWidth1.AsDouble * 304.8)
        If Not paramDoorWidth2 Is Nothing Then iDoorWidth2 = CInt(paramDoorWidth2.AsDouble * 304.8)
        ' The integer parameter value is converted to Boolean on assignment, so any non-zero value
        ' gives True and 0 gives False.
        If Not paramLz4 Is Nothing Then bLz4 = CInt(paramLz4.AsInteger)
        If Not paramBuildInType Is Nothing Then bBuildInType = CInt(paramBuildInType.AsInteger)
        If Not paramBzxzjjzl Is Nothing Then bBzxzjjzl = CInt(paramBzxzjjzl.AsInteger)
        ' Unlike the dimensions above, the two offsets are not rounded with CInt and keep their
        ' fractional millimetres.
        If Not paramOffset2 Is Nothing Then nOffset2 = paramOffset2.AsDouble * 304.8
        If Not paramOffset1 Is Nothing Then nOffset1 = paramOffset1.AsDouble * 304.8

        ' When the extension width or height is not positive, each region falls back to its own
        ' offset. IIf evaluates both branches, which is harmless here because both are plain
        ' values. Example: nExtWidth 0 and nOffset1 50 give nExtWidth1 = 50.
        nExtWidth2 = IIf(nExtWidth > 0, nExtWidth, nOffset2)
        nExtWidth1 = IIf(nExtWidth > 0, nExtWidth, nOffset1)
        nExtHigh2 = IIf(nExtHigh > 0, nExtHigh, nOffset2)
        nExtHigh1 = IIf(nExtHigh > 0, nExtHigh, nOffset1)

        ' Each region enlarges the base outline by its extension plus its offset. Example:
        ' inActurl 1000, nExtWidth1 50 and nOffset1 50 give region1Width 1100. Bottom and top only
        ' add the offset.
        region1Width = inActurl + nExtWidth1 + nOffset1
        region1High = iNorBottomHigh + nExtHigh1 + nOffset1
        region1Bottom = outActurl + nOffset1
        region1Top = iNorTopHigh + nOffset1
        region2Width = inActurl + nExtWidth2 + nOffset2
        region2High = iNorBottomHigh + nExtHigh2 + nOffset2
        region2Bottom = outActurl + nOffset2
        region2Top = iNorTopHigh + nOffset2

        ' lengLz7 and lengLz9 are the outActurl and iNorTopHigh legs, each dropped to 0 when
        ' bBuildInType or bLz4 is set. Several sub-items sum them, so a set flag removes that leg
        ' from the sum.
        Dim lengLz7 As Double = outActurl
        Dim lengLz9 As Double = iNorTopHigh
        If bLz4 = True Then
            lengLz9 = 0
        End If
        If bBuildInType = True Then
            lengLz7 = 0
        End If

        ' The outline area is the full inActurl by iNorBottomHigh rectangle minus the inner
        ' cut-out. Example: 1000, 800, top 200 and bottom 150 give 800000 - 800*650 = 280000 mm²,
        ' which matches the strips 1000*150 + 200*650.
        Dim szRegion As Double = inActurl * iNorBottomHigh - (inActurl - iNorTopHigh) * (iNorBottomHigh - outActurl)
        ' The same cut-out formula applies to each enlarged region, so region1 and region2 areas
        ' are always computed from their own four lengths.
        Dim szRegionLength1 As Double = region1Width * region1High - (region1Width - region1Top) * (region1High - region1Bottom)
        Dim szRegionLength2 As Double = region2Width * region2High - (region2Width - region2Top) * (region2High - region2Bottom)

        ' szHdw takes the smaller top of the two regions and szLz7 the smaller bottom; both feed
        ' the flag-dependent cases further down.
        Dim szHdw As Double = IIf(region1Top < region2Top, region1Top, region2Top)
        Dim szLz7 As Double = IIf(region1Bottom < region2Bottom, region1Bottom, region2Bottom)

        ' iBackRectWidth sums the legs that stay in use, each shortened by nGl23. Example:
        ' 1000+800-100 = 1700, then +200-100 when bLz4 is off and +150-100 when bBuildInType is
        ' off, giving 1850.
        iBackRectWidth = inActurl + iNorBottomHigh - nGl23
        If bLz4 <> True Then
            iBackRectWidth = iBackRectWidth + iNorTopHigh - nGl23
        End If
        If bBuildInType <> True Then
            iBackRectWidth = iBackRectWidth + outActurl - nGl23
        End If

        ' Each back-rectangle leg loses nGl23 at one end, or at both ends when the neighbouring
        ' leg is present. A leg whose flag is set becomes 0.
        Dim iBackRectHigh1 As Double = IIf(bBuildInType, inActurl - nGl23, inActurl - nGl23 * 2)
        Dim iBackRectHigh2 As Double = IIf(bLz4, iNorBottomHigh - nGl23, iNorBottomHigh - nGl23 * 2)
        Dim iBackRectHigh3 As Double = IIf(bBuildInType, 0, outActurl - nGl23)
        Dim iBackRectHigh4 As Double = IIf(bLz4, 0, iNorTopHigh - nGl23)

        Dim nBeamInsulation As Double = 0

        '获取梁保温板厚
        Dim paramTwb6 As Parameter = GetElemParameter(curEle, "Twb6")
        ' Beam insulation thickness is kept only for the GetYD call and CalcYdArea5; it stays 0
        ' when the element lacks Twb6.
        If Not paramTwb6 Is Nothing Then
            nBeamInsulation = CTDbl(paramTwb6.AsDouble * 304.8)
        End If

        '获取保温板厚
        Dim nBoardThick As Double
        ' nBoardThick and iThickNess are read here but nothing later in this method reads them.
        Dim paramSc24 As Parameter = GetElemParameter(curEle, "Sc24")
        If Not paramSc24 Is Nothing Then
            nBoardThick = CTDbl(paramSc24.AsDouble * 304.8)
        End If

        '获取墙宽
        Dim iThickNess As Double
        Dim paramTWB5 As Parameter = GetElemParameter(curEle, "TWB5")
        If Not paramTWB5 Is Nothing Then
            iThickNess = CTDbl(paramTWB5.AsDouble * 304.8)
        End If

        Dim solidlist As New List(Of Face)
        Dim solidlist2 As New List(Of Face)


#Region "计算土建体积"

        ' nCurThickNess (read from Sc26) and nCurWallWidth feed both CalcYdArea5 and the formula
        ' of sub-item 20830.
        Dim nCurWallWidth As Double = 0
        Dim nCurThickNess As Double = 0
        '获取立柱宽
        Dim paramSC5 As Parameter = GetElemParameter(curEle, "Sc26")
        If Not paramSC5 Is Nothing Then
            nCurThickNess = paramSC5.AsDouble * 304.8
        End If
        '获取墙宽
        Dim hostEle = CType(curEle, FamilyInstance).Host
        If Not hostEle Is Nothing AndAlso TypeOf hostEle Is Wall Then
            nCurWallWidth = CType(hostEle, Wall).Width * 304.8
        End If


        ' The returned solid and the two face lists are passed on unchanged to CalcYdVol5 and
        ' CalcYdArea5. When the host is not a wall, both size arguments are 0.
        Dim TrdSolid As Solid = Me.GetYD(curEle, nCurWallWidth * nBeamInsulation, nCurWallWidth * nBeamInsulation, solidlist, solidlist2)
        ' These remark/value pairs are passed to the delegated calculators, and their values are
        ' compared before the shared-rule shortcut below is taken. Both start at 0.
        Dim remarkVolWithAll As String = ""
        Dim valueVolWithAll As Double = 0
        Dim remarkAreaWithAll As String = ""
        Dim valueAreaWithAll As Double = 0
        Dim remarkVolWithoutAll As String = ""
        Dim valueVolWithoutAll As Double = 0
        Dim remarkAreaWithoutAll As String = ""
        Dim valueAreaWithoutAll As Double = 0

#End Region

        ' OrderCountItem receives classNames before the loop iterates it.
        OrderCountItem(classNames)

        ' If either of nGl23 or nGl24 is zero, both are treated as zero, so the products using
        ' them below (for example sub-item 19398) give 0.
        If nGl23 = 0 OrElse nGl24 = 0 Then
            nGl23 = 0
            nGl24 = 0
        End If
        ' nGl4 is computed after that reset, so it equals nGl5 whenever either of the nGl23/nGl24
        ' pair was zero.
        nGl4 = nGl24 + nGl5

        Dim strClassname As String = MemoryProperDataClass.CurType
        Dim strClassSubname As String = String.Empty


        ' charact accumulates the element's own characteristics plus door width and height in
        ' metres (the two widths summed, divided by 1000). The same text is attached to every
        ' result.
        Dim charact As String = ""
        AddCharacteristic(curEle, charact)
        AddCharacteristic("入户门宽度", CTDbl((iDoorWidth1 + iDoorWidth2) / 1000), charact)
        AddCharacteristic("入户门高度", CTDbl(iDoorHigh / 1000), charact)
        AddAnnotation(curEle, charact)

        ' Each pass builds a with-all and a without-all result with the same characteristic and
        ' remark. Most cases fill only the with-all one and add that single object to both
        ' collections, so the two collections share it.
        For Each strSubName As String In classNames
            Dim curResultWithAll As New CalcResult With {.characteristic = charact,
                                               .remark = GetRemark(curEle, curValue.cptClass, strSubName)}

            Dim curResultWithoutAll As New CalcResult With {.characteristic = charact,
                                               .remark = GetRemark(curEle, curValue.cptClass, strSubName)}
            ' existRuleTexts starts empty for each sub-item and is passed to
            ' GetDedectionsCheckContent together with that sub-item's result.
            Dim existRuleTexts As Collection = New Collection

            Select Case strSubName
                Case StringTable.GetString(20422)
                    ' The length sum uses lengLz7/lengLz9, so legs removed by the flags drop out.
                    ' Example: (1000+150+800+200)*100 = 215000 mm², which gives 0.215 after the
                    ' two /1000 divisions.
                    curResultWithAll.formula = StringTable.GetString(21432) & CTDbl(inActurl / 1000) & StringTable.GetString(21448) & CTDbl(lengLz7 / 1000) & StringTable.GetString(21464) & CTDbl(iNorBottomHigh / 1000) & StringTable.GetString(21480) & CTDbl(lengLz9 / 1000) & StringTable.GetString(20132) & CTDbl(nGl5 / 1000)
                    curResultWithAll.result = (inActurl + lengLz7 + iNorBottomHigh + lengLz9) * nGl5 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(13216)
                    curResultWithAll.formula = StringTable.GetString(21496) & CTDbl(iDoorWidth1 / 1000) & StringTable.GetString(21512) & CTDbl(iDoorWidth2 / 1000) & StringTable.GetString(20132) & CTDbl(iDoorHigh / 1000)
                    ' Door area is the two widths summed times the height, converted from mm² to
                    ' m².
                    curResultWithAll.result = (iDoorWidth1 + iDoorWidth2) * iDoorHigh / 1000 / 1000
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(20688)
                    curResultWithAll.formula = StringTable.GetString(10916)
                    ' This sub-item always counts as exactly 1, whatever the dimensions.
                    curResultWithAll.result = 1
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(20696)
                    Dim ruleComponents As ArrayList = Nothing
                    Dim ruleComponents2 As ArrayList = Nothing
                    ' When a user rule exists and the stored with/without volumes still agree
                    ' within PRECISION, a single CalcPcVol5 result is used for both collections.
                    ' Both values start at 0, so this shortcut applies unless an earlier sub-item
                    ' moved them apart.
                    If GetUserDefineRule(strClassname, strSubName, ruleComponents, ruleComponents2) AndAlso Math.Abs(valueVolWithoutAll - valueVolWithAll) < PRECISION Then
                        CalcPcVol5(ruleComponents, curResultWithAll, strSubName, bBzxzjjzl, szRegionLength1, region1Thick, szRegionLength2, region2Thick,
                                   bLz4, szHdw, nExtHigh, bBuildInType, szLz7, nExtWidth, nGl4, iBackRectWidth, nGl23, nGl24,
                                   remarkVolWithAll, valueVolWithAll)
                        resultsWithAll.Add(curResultWithAll, strSubName)
                        resultsWithoutAll.Add(curResultWithAll, strSubName)
                        Continue For
                    End If

                    ' Otherwise the with-all result uses ruleComponents and the without-all result
                    ' uses ruleComponents2, each with its own remark/value pair. This runs even
                    ' when GetUserDefineRule returned False.
                    CalcPcVol5(ruleComponents, curResultWithAll, strSubName, bBzxzjjzl, szRegionLength1, region1Thick, szRegionLength2, region2Thick,
                               bLz4, szHdw, nExtHigh, bBuildInType, szLz7, nExtWidth, nGl4, iBackRectWidth, nGl23, nGl24,
                               remarkVolWithAll, valueVolWithAll)
                    CalcPcVol5(ruleComponents2, curResultWithoutAll, strSubName, bBzxzjjzl, szRegionLength1, region1Thick, szRegionLength2, region2Thick,
                               bLz4, szHdw, nExtHigh, bBuildInType, szLz7, nExtWidth, nGl4, iBackRectWidth, nGl23, nGl24,
                               remarkVolWithoutAll, valueVolWithoutAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithoutAll, strSubName)

                Case StringTable.GetString(19346)
                    ' When bBzxzjjzl is False the result keeps its default formula and value, yet
                    ' it is still checked and added to both collections.
                    If bBzxzjjzl = True Then
                        curResultWithAll.formula = StringTable.GetString(8356) & CTDbl(szRegionLength1 / 1000 / 1000) & StringTable.GetString(8370) & CTDbl(region1Thick / 1000)
                        ' Region area in mm² times thickness in mm, divided by 1000 three times,
                        ' gives m³.
                        curResultWithAll.result = szRegionLength1 * region1Thick / 1000 / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(19360)
                    ' Region 2 volume has no flag guard, unlike the region 1 case above.
                    curResultWithAll.formula = StringTable.GetString(8356) & CTDbl(szRegionLength2 / 1000 / 1000) & StringTable.GetString(8370) & CTDbl(region2Thick / 1000)
                    curResultWithAll.result = szRegionLength2 * region2Thick / 1000 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(19374)
                    If bLz4 = True Then
                        ' formula starts as Nothing, and &= treats that as empty text; result is
                        ' accumulated with +=, so the two flag parts add together. Each part is
                        ' the minimum top or bottom times the extension times nGl4, in m³.
                        curResultWithAll.formula &= StringTable.GetString(19454) & CTDbl(szHdw / 1000) & StringTable.GetString(8968) & CTDbl(nExtHigh / 1000) & StringTable.GetString(8370) & CTDbl(nGl4 / 1000) & StringTable.GetString(5244)
                        curResultWithAll.result += szHdw * nExtHigh * nGl4 / 1000 / 1000 / 1000
                    End If
                    If bBuildInType = True Then
                        curResultWithAll.formula &= StringTable.GetString(19476) & CTDbl(szLz7 / 1000) & StringTable.GetString(8968) & CTDbl(nExtWidth / 1000) & StringTable.GetString(8370) & CTDbl(nGl4 / 1000) & StringTable.GetString(5344)
                        curResultWithAll.result += szLz7 * nExtWidth * nGl4 / 1000 / 1000 / 1000
                    End If
                    ' When the joined formula ends with the separator text, the final character is
                    ' removed. If neither flag was set, formula stays Nothing and the IsNot
                    ' Nothing test skips the trim.
                    If curResultWithAll.formula IsNot Nothing AndAlso curResultWithAll.formula.EndsWith(StringTable.GetString(4908)) Then
                        curResultWithAll.formula = curResultWithAll.formula.Substring(0, curResultWithAll.formula.Length - 1)
                    End If
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(19386)
                    Dim ruleComponents As ArrayList = Nothing
                    Dim ruleComponents2 As ArrayList = Nothing
                    ' With a user rule, one CalcYdVol5 run is used, and its remark and value are
                    ' copied to the without-all variables so the two stay equal for the later
                    ' shortcut test in sub-item 20696.
                    If GetUserDefineRule(strClassname, strSubName, ruleComponents, ruleComponents2) Then
                        CalcYdVol5(ruleComponents, curResultWithAll, strSubName, TrdSolid, remarkVolWithAll, valueVolWithAll)
                        remarkVolWithoutAll = remarkVolWithAll
                        valueVolWithoutAll = valueVolWithAll
                        resultsWithAll.Add(curResultWithAll, strSubName)
                        resultsWithoutAll.Add(curResultWithAll, strSubName)
                        Continue For
                    End If

                    ' Without a user rule, both rule lists are evaluated separately against the
                    ' same solid.
                    CalcYdVol5(ruleComponents, curResultWithAll, strSubName, TrdSolid, remarkVolWithAll, valueVolWithAll)
                    CalcYdVol5(ruleComponents2, curResultWithoutAll, strSubName, TrdSolid, remarkVolWithoutAll, valueVolWithoutAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithoutAll, strSubName)

                Case StringTable.GetString(19398)
                    ' The volume is iBackRectWidth times nGl23 times nGl24 in m³; it is 0 whenever
                    ' the nGl23/nGl24 reset above applied.
                    curResultWithAll.formula = StringTable.GetString(5798) & CTDbl(iBackRectWidth / 1000) & StringTable.GetString(8968) & CTDbl(nGl23 / 1000) & StringTable.GetString(8370) & CTDbl(nGl24 / 1000)
                    curResultWithAll.result = iBackRectWidth * nGl23 * nGl24 / 1000 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(20710)
                    Dim ruleComponents As ArrayList = Nothing
                    Dim ruleComponents2 As ArrayList = Nothing
                    ' This follows the same shortcut pattern as the volume case, here keyed on the
                    ' stored with/without area values.
                    If GetUserDefineRule(strClassname, strSubName, ruleComponents, ruleComponents2) AndAlso Math.Abs(valueAreaWithoutAll - valueAreaWithAll) < PRECISION Then
                        CalcPcArea5(ruleComponents, curResultWithAll, strSubName, bBzxzjjzl, szRegionLength1, region1Width, region1Bottom, region1High, region1Top, region1Thick,
                                    szRegionLength2, region2Width, region2Bottom, region2High, region2Top, region2Thick, szHdw, nExtHigh, szLz7, nExtWidth,
                                    bLz4, bBuildInType, nGl4, inActurl, lengLz7, iNorBottomHigh, lengLz9,
                                    iBackRectHigh1, iBackRectHigh3, iBackRectHigh2, iBackRectHigh4, nGl24, remarkAreaWithAll, valueAreaWithAll)
                        resultsWithAll.Add(curResultWithAll, strSubName)
                        resultsWithoutAll.Add(curResultWithAll, strSubName)
                        Continue For
                    End If

                    ' The two CalcPcArea5 calls differ only in the rule list, the result object
                    ' and the remark/value pair they receive.
                    CalcPcArea5(ruleComponents, curResultWithAll, strSubName, bBzxzjjzl, szRegionLength1, region1Width, region1Bottom, region1High, region1Top, region1Thick,
                                szRegionLength2, region2Width, region2Bottom, region2High, region2Top, region2Thick, szHdw, nExtHigh, szLz7, nExtWidth,
                                bLz4, bBuildInType, nGl4, inActurl, lengLz7, iNorBottomHigh, lengLz9,
                                iBackRectHigh1, iBackRectHigh3, iBackRectHigh2, iBackRectHigh4, nGl24, remarkAreaWithAll, valueAreaWithAll)
                    CalcPcArea5(ruleComponents2, curResultWithoutAll, strSubName, bBzxzjjzl, szRegionLength1, region1Width, region1Bottom, region1High, region1Top, region1Thick,
                                szRegionLength2, region2Width, region2Bottom, region2High, region2Top, region2Thick, szHdw, nExtHigh, szLz7, nExtWidth,
                                bLz4, bBuildInType, nGl4, inActurl, lengLz7, iNorBottomHigh, lengLz9,
                                iBackRectHigh1, iBackRectHigh3, iBackRectHigh2, iBackRectHigh4, nGl24, remarkAreaWithoutAll, valueAreaWithoutAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithoutAll, strSubName)

                Case StringTable.GetString(19532)
                    If bBzxzjjzl = True Then
                        ' The result is the region face area plus the four edge lengths times
                        ' thickness. Example: 540000 + (1100+250+900+300)*20 = 591000 mm², which
                        ' gives 0.591 m².
                        curResultWithAll.formula = StringTable.GetString(8356) & CTDbl(szRegionLength1 / 1000 / 1000) & StringTable.GetString(20074) & CTDbl(region1Width / 1000) & StringTable.GetString(20090) & CTDbl(region1Bottom / 1000) & StringTable.GetString(20104) & CTDbl(region1High / 1000) & StringTable.GetString(20118) & CTDbl(region1Top / 1000) & StringTable.GetString(20132) & CTDbl(region1Thick / 1000)
                        curResultWithAll.result = (szRegionLength1 + (region1Width + region1Bottom + region1High + region1Top) * region1Thick) / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(19546)
                    ' Region 2 area uses the same formula as region 1 but without the bBzxzjjzl
                    ' guard.
                    curResultWithAll.formula = StringTable.GetString(8356) & CTDbl(szRegionLength2 / 1000 / 1000) & StringTable.GetString(20074) & CTDbl(region2Width / 1000) & StringTable.GetString(20090) & CTDbl(region2Bottom / 1000) & StringTable.GetString(20104) & CTDbl(region2High / 1000) & StringTable.GetString(20118) & CTDbl(region2Top / 1000) & StringTable.GetString(20132) & CTDbl(region2Thick / 1000)
                    curResultWithAll.result = (szRegionLength2 + (region2Width + region2Bottom + region2High + region2Top) * region2Thick) / 1000 / 1000
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(19560)
                    If bLz4 = True Then
                        ' Each enabled flag adds (twice the minimum length plus the extension)
                        ' times nGl4 as m²; when both flags are off, the result stays at its
                        ' default.
                        curResultWithAll.formula &= StringTable.GetString(19614) & CTDbl(szHdw / 1000) & StringTable.GetString(16278) & CTDbl(nExtHigh / 1000) & StringTable.GetString(5840) & CTDbl(nGl4 / 1000) & StringTable.GetString(5244)
                        curResultWithAll.result += (szHdw * 2 + nExtHigh) * nGl4 / 1000 / 1000
                    End If
                    If bBuildInType = True Then
                        curResultWithAll.formula &= StringTable.GetString(19638) & CTDbl(szLz7 / 1000) & StringTable.GetString(16278) & CTDbl(nExtWidth / 1000) & StringTable.GetString(5840) & CTDbl(nGl4 / 1000) & StringTable.GetString(5244)
                        curResultWithAll.result += (szLz7 * 2 + nExtWidth) * nGl4 / 1000 / 1000
                    End If
                    If curResultWithAll.formula IsNot Nothing AndAlso curResultWithAll.formula.EndsWith(StringTable.GetString(4908)) Then
                        curResultWithAll.formula = curResultWithAll.formula.Substring(0, curResultWithAll.formula.Length - 1)
                    End If
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(19572)
                    Dim ruleComponents As ArrayList = Nothing
                    Dim ruleComponents2 As ArrayList = Nothing
                    If GetUserDefineRule(strClassname, strSubName, ruleComponents, ruleComponents2) Then
                        ' The area calculation gets only region 2 dimensions plus wall width,
                        ' column thickness and beam insulation. With a user rule, its remark and
                        ' value are mirrored into the without-all variables.
                        CalcYdArea5(ruleComponents, curResultWithAll, strSubName, solidlist, solidlist2, TrdSolid, region2Width, region2Top, region2High, region2Bottom, region2Thick,
                                    nCurWallWidth, nCurThickNess, nBeamInsulation, remarkAreaWithAll, valueAreaWithAll)
                        remarkAreaWithoutAll = remarkAreaWithAll
                        valueAreaWithoutAll = valueAreaWithAll
                        resultsWithAll.Add(curResultWithAll, strSubName)
                        resultsWithoutAll.Add(curResultWithAll, strSubName)
                        Continue For
                    End If

                    CalcYdArea5(ruleComponents, curResultWithAll, strSubName, solidlist, solidlist2, TrdSolid, region2Width, region2Top, region2High, region2Bottom, region2Thick,
                                nCurWallWidth, nCurThickNess, nBeamInsulation, remarkAreaWithAll, valueAreaWithAll)
                    CalcYdArea5(ruleComponents2, curResultWithoutAll, strSubName, solidlist, solidlist2, TrdSolid, region2Width, region2Top, region2High, region2Bottom, region2Thick,
                                nCurWallWidth, nCurThickNess, nBeamInsulation, remarkAreaWithoutAll, valueAreaWithoutAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithoutAll, strSubName)

                Case StringTable.GetString(19584)
                    ' The formula prints the four outer legs, then the four back-rectangle legs,
                    ' then nGl24.
                    curResultWithAll.formula = StringTable.GetString(21528) & CTDbl(inActurl / 1000) & StringTable.GetString(20090) & CTDbl(lengLz7 / 1000) & StringTable.GetString(20104) & CTDbl(iNorBottomHigh / 1000) & StringTable.GetString(20118) & CTDbl(lengLz9 / 1000) &
                        StringTable.GetString(20184) & CTDbl(iBackRectHigh1 / 1000) & StringTable.GetString(20090) & CTDbl(iBackRectHigh3 / 1000) & StringTable.GetString(20104) & CTDbl(iBackRectHigh2 / 1000) & StringTable.GetString(20118) & CTDbl(iBackRectHigh4 / 1000) & StringTable.GetString(20212) & CTDbl(nGl24 / 1000)
                    ' All eight leg lengths are summed and multiplied by nGl24. Legs zeroed by the
                    ' flags (and their 0 back-rectangle counterparts) add nothing.
                    curResultWithAll.result = (inActurl + lengLz7 + iNorBottomHigh + lengLz9 + iBackRectHigh1 + iBackRectHigh3 + iBackRectHigh2 + iBackRectHigh4) * nGl24 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                ' This case matches a literal name rather than a StringTable entry. Its formula is
                ' just the base outline area in m², and the value is set only when bBzxzjjzl is
                ' True.
                Case "坑槽土方量（m³）"
                    If bBzxzjjzl = True Then
                        curResultWithAll.formula = CTDbl(szRegion / 1000 / 1000)
                        curResultWithAll.result = szRegion / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(20740)
                    curResultWithAll.formula = CTDbl(szRegion / 1000 / 1000) & StringTable.GetString(20954) & CTDbl(iBackRectWidth / 1000) & StringTable.GetString(8968) & CTDbl(nGl23 / 1000) & StringTable.GetString(5344)
                    ' The result is the base outline area minus the iBackRectWidth by nGl23 strip,
                    ' in m².
                    curResultWithAll.result = (szRegion - iBackRectWidth * nGl23) / 1000 / 1000
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(20758)
                    If bBzxzjjzl = True Then
                        curResultWithAll.formula = StringTable.GetString(8356) & CTDbl(szRegionLength1 / 1000 / 1000) & StringTable.GetString(21554) & CTDbl(szRegion / 1000 / 1000)
                        ' The result is the ring between enlarged region 1 and the base outline.
                        ' Example: 540000 - 280000 = 260000 mm², which gives 0.26 m².
                        curResultWithAll.result = (szRegionLength1 - szRegion) / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(20776)
                    curResultWithAll.formula = StringTable.GetString(8356) & CTDbl(szRegionLength2 / 1000 / 1000) & StringTable.GetString(21554) & CTDbl(szRegion / 1000 / 1000)
                    ' The same ring is computed for region 2, with no flag guard.
                    curResultWithAll.result = (szRegionLength2 - szRegion) / 1000 / 1000
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(20794)
                    If bLz4 = True Then
                        ' The bLz4 part assigns formula and result with = rather than appending.
                        ' Both start empty or zero on a fresh result, so the outcome matches
                        ' appending. Each part subtracts the original leg (iNorTopHigh or
                        ' outActurl) from the doubled minimum plus the extension.
                        curResultWithAll.formula = StringTable.GetString(19614) & CTDbl(szHdw / 1000) & StringTable.GetString(16278) & CTDbl(nExtHigh / 1000) & StringTable.GetString(15136) & CTDbl(iNorTopHigh / 1000) & StringTable.GetString(5840) & CTDbl(nGl4 / 1000) & StringTable.GetString(5244)
                        curResultWithAll.result = (szHdw * 2 + nExtHigh - iNorTopHigh) * nGl4 / 1000 / 1000
                    End If
                    If bBuildInType = True Then
                        curResultWithAll.formula &= StringTable.GetString(19638) & CTDbl(szLz7 / 1000) & StringTable.GetString(16278) & CTDbl(nExtWidth / 1000) & StringTable.GetString(15136) & CTDbl(outActurl / 1000) & StringTable.GetString(5840) & CTDbl(nGl4 / 1000) & StringTable.GetString(5244)
                        curResultWithAll.result += (szLz7 * 2 + nExtWidth - outActurl) * nGl4 / 1000 / 1000
                    End If
                    If curResultWithAll.formula IsNot Nothing AndAlso curResultWithAll.formula.EndsWith(StringTable.GetString(4908)) Then
                        curResultWithAll.formula = curResultWithAll.formula.Substring(0, curResultWithAll.formula.Length - 1)
                    End If
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(20812)
                    ' The difference leg minus lengLz is the full leg when its flag is set and 0
                    ' otherwise. So only the legs removed by bLz4/bBuildInType are counted here.
                    ' Example: bLz4 on, top 200, gives 200*nGl4.
                    curResultWithAll.formula = StringTable.GetString(21572) & CTDbl((iNorTopHigh - lengLz9) / 1000) & StringTable.GetString(21588) & CTDbl((outActurl - lengLz7) / 1000) & StringTable.GetString(5840) & CTDbl(nGl4 / 1000)
                    curResultWithAll.result = (iNorTopHigh - lengLz9 + outActurl - lengLz7) * nGl4 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(20830)
                    curResultWithAll.formula = StringTable.GetString(21604) & CTDbl((inActurl - iNorTopHigh) / 1000) & StringTable.GetString(20104) & CTDbl((iNorBottomHigh - outActurl) / 1000) & StringTable.GetString(5840) & CTDbl(nGl4 / 1000) &
                        StringTable.GetString(21620) & CTDbl(iDoorWidth1 / 1000) & StringTable.GetString(21512) & CTDbl(iDoorWidth2 / 1000) & StringTable.GetString(21642) & CTDbl(iDoorHigh / 1000) &
                        StringTable.GetString(21658) & CTDbl(nCurWallWidth / 1000) & StringTable.GetString(21688) & CTDbl(nCurThickNess / 1000) & StringTable.GetString(21642) & CTDbl(iDoorHigh / 1000) &
                        StringTable.GetString(21704) & CTDbl(iDoorWidth1 / 1000) & StringTable.GetString(21722) & CTDbl(nCurWallWidth / 1000) & StringTable.GetString(21738) & CTDbl(iDoorWidth2 / 1000) &
                        StringTable.GetString(21756) & CTDbl(nCurWallWidth / 1000) & StringTable.GetString(21772) & CTDbl(nCurThickNess / 1000) & StringTable.GetString(21790)
                    ' The base outline perimeter part times nGl4 is reduced by the door opening
                    ' area. It then gains the wall width plus column thickness times door height,
                    ' plus twice the side strips (width1 by wall width and width2 less wall width
                    ' by column thickness), all in m².
                    curResultWithAll.result = ((inActurl + iNorBottomHigh - outActurl - iNorTopHigh) * nGl4 - (iDoorWidth1 + iDoorWidth2) * iDoorHigh + (nCurWallWidth + nCurThickNess) * iDoorHigh +
                        (iDoorWidth1 * nCurWallWidth + (iDoorWidth2 - nCurWallWidth) * nCurThickNess) * 2) / 1000 / 1000
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(20846)
                    ' Both regions' edge lengths times their thicknesses are summed with +=.
                    ' formula is appended with &=, which starts from empty text.
                    curResultWithAll.formula &= StringTable.GetString(21802) & CTDbl(region1Width / 1000) & StringTable.GetString(20090) & CTDbl(region1Bottom / 1000) & StringTable.GetString(20104) & CTDbl(region1High / 1000) & StringTable.GetString(20118) & CTDbl(region1Top / 1000) & StringTable.GetString(15834) & CTDbl(region1Thick / 1000) &
                        StringTable.GetString(21828) & CTDbl(region2Width / 1000) & StringTable.GetString(20090) & CTDbl(region2Bottom / 1000) & StringTable.GetString(20104) & CTDbl(region2High / 1000) & StringTable.GetString(20118) & CTDbl(region2Top / 1000) & StringTable.GetString(15834) & CTDbl(region2Thick / 1000) & StringTable.GetString(5344)
                    curResultWithAll.result += ((region1Width + region1Bottom + region1High + region1Top) * region1Thick + (region2Width + region2Bottom + region2High + region2Top) * region2Thick) / 1000 / 1000
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

                Case StringTable.GetString(20442)
                    curResultWithAll.formula = StringTable.GetString(21858) & CTDbl(inActurl / 1000) & StringTable.GetString(21448) & CTDbl(lengLz7 / 1000) & StringTable.GetString(21464) & CTDbl(iNorBottomHigh / 1000) & StringTable.GetString(21480) & CTDbl(lengLz9 / 1000)
                    ' This result is the plain sum of the four legs (flag-adjusted) converted from
                    ' mm to m, with no area factor.
                    curResultWithAll.result = (inActurl + lengLz7 + iNorBottomHigh + lengLz9) / 1000
                    GetDedectionsCheckContent(curEle, existRuleTexts, MemoryProperDataClass.CurType, strSubName, curResultWithAll)
                    resultsWithAll.Add(curResultWithAll, strSubName)
                    resultsWithoutAll.Add(curResultWithAll, strSubName)

            End Select
        Next

        ' The collections are passed to GetItemResult in the two modes, then to GetQDResult and
        ' GetEnterpriseResult, only when isQDDERule is set. Otherwise the results built above are
        ' not passed on from this method.
        If PubModule.isQDDERule Then
            GetItemResult(resultsWithAll, Mode.ZDYDE)
            GetItemResult(resultsWithoutAll, Mode.ZDYQD)
            GetQDResult(resultsWithAll, resultsWithoutAll)
            GetEnterpriseResult(resultsWithoutAll)
        End If
    End Sub
End Class
