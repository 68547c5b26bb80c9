' Computes quantity results for one wall-hosted family instance whose plan outline is a circular
' arc. It reads size parameters from curEle and converts them from Revit's internal feet to
' millimetres. It then derives arc lengths, circular segment areas and the band between an outer
' and an inner arc, and gets the hole solid and faces in the host wall from GetYD. One pass over
' the item names for CurType fills a de collection and a qd collection, each keyed by item name.
' Hole volume and area values are held in locals that the later volume and area cases read and
' compare, so the order of the items matters. When PubModule.isQDDERule is set, both collections
' go on to GetItemResult, GetQDResult and GetEnterpriseResult.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib.MemoryProperDataClass

Partial Public Class DoorWindowClass
    Inherits BaseGraphy

    '飘窗工程量计算
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub CalcPC6()
        ' Only names that match a Case below produce a result; others fall through the Select
        ' untouched. Each name becomes a key in both collections, so a repeated name would make
        ' Collection.Add raise an ArgumentException.
        Dim countItems As Collection = GetClassnameCount(CurType)
        ' Both collections are keyed by item name. deResults takes every item, and qdResults takes
        ' either the same CalcResult or a separately computed qd one.
        Dim deResults As New Collection
        Dim qdResults As New Collection
        ' Every dimension starts at zero, so a parameter the element lacks drops its term from the
        ' formulas instead of stopping the calculation.
        Dim width As Double = 0
        Dim radius As Double = 0
        Dim topRadius As Double = 0
        Dim bottomRadius As Double = 0
        Dim arcLength As Double = 0
        Dim height As Double = 0
        Dim depth As Double = 0
        Dim topArcLength As Double = 0
        Dim topThickness As Double = 0
        Dim bottomArcLength As Double = 0
        Dim bottomThickness As Double = 0
        Dim totalHeight As Double = 0
        Dim sideThickness As Double = 0
        Dim sideHeight As Double = 0
        Dim innerArcLength As Double = 0
        Dim openingWidth As Double = 0
        Dim openingHeight As Double = 0
        Dim hasTopBoard As Boolean = False
        Dim arcAngle As Double = 0
        Dim bottomOffset As Double = 0
        Dim topOffset As Double = 0
        Dim bottomExtend As Double = 0
        Dim topExtend As Double = 0
        Dim otherLength As Double = 0

        ' Parameter names come from StringTable by number. Each lookup is checked for Nothing
        ' below before it is read.
        Dim pWidth As Parameter = GetElemParameter(curEle, StringTable.GetText(7238))
        Dim pHeight As Parameter = GetElemParameter(curEle, StringTable.GetText(7080))
        Dim pDepth As Parameter = GetElemParameter(curEle, StringTable.GetText(7088))
        Dim pTopThickness As Parameter = GetElemParameter(curEle, StringTable.GetText(7096))
        Dim pBottomThickness As Parameter = GetElemParameter(curEle, StringTable.GetText(7106))
        Dim pSideHeight As Parameter = GetElemParameter(curEle, StringTable.GetText(7186))
        Dim pSideThickness As Parameter = GetElemParameter(curEle, StringTable.GetText(7196))
        Dim pOpeningWidth As Parameter = GetElemParameter(curEle, StringTable.GetText(20626))
        Dim pOpeningHeight As Parameter = GetElemParameter(curEle, StringTable.GetText(20636))
        Dim pHasTop As Parameter = GetElemParameter(curEle, StringTable.GetText(7156))
        Dim pArcAngle As Parameter = GetElemParameter(curEle, StringTable.GetText(21872))
        Dim pBottomOffset As Parameter = GetElemParameter(curEle, StringTable.GetText(7374))
        Dim pTopOffset As Parameter = GetElemParameter(curEle, StringTable.GetText(7206))
        Dim pBottomExtend As Parameter = GetElemParameter(curEle, StringTable.GetText(7304))
        Dim pTopExtend As Parameter = GetElemParameter(curEle, StringTable.GetText(7274))
        Dim pOther As Parameter = GetElemParameter(curEle, StringTable.GetText(11608))
        Dim pRadius As Parameter = GetElemParameter(curEle, StringTable.GetText(21882))
        Dim pTopRadius As Parameter = GetElemParameter(curEle, StringTable.GetText(21892))
        Dim pBottomRadius As Parameter = GetElemParameter(curEle, StringTable.GetText(21906))

        ' Multiplying by 304.8 turns Revit's feet into millimetres. CInt rounds these nine sizes
        ' to whole millimetres, half-values to even; for example, 1 ft gives 304.8 and then 305.
        ' The radii, offsets and extensions further down keep their fractions.
        If pWidth IsNot Nothing Then
            width = CInt(pWidth.AsDouble() * 304.8)
        End If
        If pHeight IsNot Nothing Then
            height = CInt(pHeight.AsDouble() * 304.8)
        End If
        If pDepth IsNot Nothing Then
            depth = CInt(pDepth.AsDouble() * 304.8)
        End If
        If pTopThickness IsNot Nothing Then
            topThickness = CInt(pTopThickness.AsDouble() * 304.8)
        End If
        If pBottomThickness IsNot Nothing Then
            bottomThickness = CInt(pBottomThickness.AsDouble() * 304.8)
        End If
        If pSideHeight IsNot Nothing Then
            sideHeight = CInt(pSideHeight.AsDouble() * 304.8)
        End If
        If pSideThickness IsNot Nothing Then
            sideThickness = CInt(pSideThickness.AsDouble() * 304.8)
        End If
        If pOpeningWidth IsNot Nothing Then
            openingWidth = CInt(pOpeningWidth.AsDouble() * 304.8)
        End If
        If pOpeningHeight IsNot Nothing Then
            openingHeight = CInt(pOpeningHeight.AsDouble() * 304.8)
        End If
        If pHasTop IsNot Nothing Then
            ' The flag is read as an integer, and any non-zero value turns on the cases below that
            ' test hasTopBoard.
            hasTopBoard = pHasTop.AsInteger() <> 0
        End If
        If pRadius IsNot Nothing Then
            radius = pRadius.AsDouble() * 304.8
        End If
        If pTopRadius IsNot Nothing Then
            topRadius = pTopRadius.AsDouble() * 304.8
        End If
        If pBottomRadius IsNot Nothing Then
            bottomRadius = pBottomRadius.AsDouble() * 304.8
        End If
        If pBottomOffset IsNot Nothing Then
            bottomOffset = pBottomOffset.AsDouble() * 304.8
        End If
        If pTopOffset IsNot Nothing Then
            topOffset = pTopOffset.AsDouble() * 304.8
        End If
        If pBottomExtend IsNot Nothing Then
            bottomExtend = pBottomExtend.AsDouble() * 304.8
        End If
        If pTopExtend IsNot Nothing Then
            topExtend = pTopExtend.AsDouble() * 304.8
        End If
        If pOther IsNot Nothing Then
            otherLength = pOther.AsDouble() * 304.8
        End If
        If pArcAngle IsNot Nothing Then
            arcAngle = pArcAngle.AsDouble()
        End If

        arcLength = radius * arcAngle
        ' The central angle of an arc is four times atan(sagitta / half chord), because the angle
        ' between the chord and the line to the arc's midpoint is a quarter of the central angle.
        ' Here the half chord is topExtend + width/2 and the sagitta is depth + topOffset. For
        ' example, 1000 and 1000 give 4·π/4 = π, a semicircle.
        Dim topAngle As Double = Math.Atan((depth + topOffset) / (topExtend + width / 2)) * 4
        Dim bottomAngle As Double = Math.Atan((depth + bottomOffset) / (bottomExtend + width / 2)) * 4
        topArcLength = topRadius * topAngle
        bottomArcLength = bottomRadius * bottomAngle
        ' With depth taken as the sagitta, radius − depth is the distance from the arc centre to
        ' the chord. The top and bottom areas below reuse this same distance.
        Dim centerOffset As Double = radius - depth
        ' Sector area (arc × radius / 2) minus the triangle from the centre to the chord ends
        ' (distance × half chord) gives the circular segment area in mm². For example, radius
        ' 1000, depth 1000, width 2000 and angle π give centerOffset 0 and 1,570,796 mm², which is
        ' 1.5708 m².
        Dim segmentArea As Double = arcLength * radius / 2 - centerOffset * width / 2
        ' The top and bottom areas use their own radius and arc length, but the main centerOffset
        ' and a half chord widened by their extension.
        Dim topArea As Double = topArcLength * topRadius / 2 - centerOffset * (topExtend + width / 2)
        Dim bottomArea As Double = bottomArcLength * bottomRadius / 2 - centerOffset * (bottomExtend + width / 2)
        ' The inner arc is concentric and smaller by sideThickness. Pythagoras on the same chord
        ' line gives its half chord, which needs innerRadius ≥ |centerOffset|, since Math.Sqrt of
        ' a negative number returns NaN.
        Dim innerRadius As Double = radius - sideThickness
        Dim innerHalfChord As Double = Math.Sqrt(innerRadius ^ 2 - centerOffset ^ 2)
        Dim innerAngle As Double = Math.Atan((depth - sideThickness) / innerHalfChord) * 4
        innerArcLength = innerRadius * innerAngle
        ' The outer segment minus the inner segment is the plan area of the curved band between
        ' the two arcs. For example, radius 1000, depth 1000 and sideThickness 100 give inner
        ' radius 900 and an inner segment of 1,272,345 mm², so the band is 298,451 mm², about
        ' 0.298 m².
        Dim ringArea As Double = segmentArea - (innerArcLength * innerRadius / 2 - centerOffset * innerHalfChord)
        ' A zero thickness or zero height removes the band from every item that uses ringArea.
        If sideThickness = 0 OrElse sideHeight = 0 Then
            ringArea = 0
        End If

        ' These three values use the same feet-to-millimetre step but go through CTDbl and CDbl
        ' instead of CInt.
        Dim holeDepthRatio As Double = 0
        Dim pHoleDepthRatio As Parameter = GetElemParameter(curEle, StringTable.GetText(20646))
        If pHoleDepthRatio IsNot Nothing Then
            holeDepthRatio = CDbl(CTDbl(pHoleDepthRatio.AsDouble() * 304.8))
        End If
        Dim holeOffset As Double = 0
        Dim pHoleOffset As Parameter = GetElemParameter(curEle, StringTable.GetText(20656))
        If pHoleOffset IsNot Nothing Then
            holeOffset = CDbl(CTDbl(pHoleOffset.AsDouble() * 304.8))
        End If
        Dim holeExtend As Double = 0
        Dim pHoleExtend As Parameter = GetElemParameter(curEle, StringTable.GetText(20672))
        If pHoleExtend IsNot Nothing Then
            holeExtend = CDbl(CTDbl(pHoleExtend.AsDouble() * 304.8))
        End If

        ' The same two list objects handed to GetYD here are later passed to CalcYdArea6 for the
        ' hole-area item.
        Dim holeFaces As New List(Of Face)
        Dim sideFaces As New List(Of Face)
        Dim wallWidth As Double = 0
        Dim host As Element = CType(curEle, FamilyInstance).Host
        If host IsNot Nothing AndAlso TypeOf host Is Wall Then
            wallWidth = CType(host, Wall).Width * 304.8
        End If
        Dim holeSolid As Solid = GetYD(curEle, wallWidth * holeDepthRatio, holeFaces, sideFaces)

        ' The hole cases fill these de and qd pairs. The volume and area cases pass them into
        ' CalcPcVol6 and CalcPcArea6 and compare them within PRECISION.
        Dim ydVolFormula As String = ""
        Dim ydVolValue As Double = 0
        Dim ydAreaFormula As String = ""
        Dim ydAreaValue As Double = 0
        Dim qdYdVolFormula As String = ""
        Dim qdYdVolValue As Double = 0
        Dim qdYdAreaFormula As String = ""
        Dim qdYdAreaValue As Double = 0

        ' The loop runs over countItems as it stands after this call. If a volume or area case
        ' comes before its hole case, both hole values are still 0, so the PRECISION comparison
        ' passes.
        OrderCountItem(countItems)
        totalHeight = sideHeight + height
        Dim curTypeName As String = CurType
        Dim characteristic As String = ""
        ' The order of these calls sets the order of the text in characteristic; the opening sizes
        ' appear in metres.
        AddCharacteristic(curEle, characteristic)
        AddCharacteristic(StringTable.GetText(20320), CTDbl(openingHeight / 1000), characteristic)
        AddCharacteristic(StringTable.GetText(20330), CTDbl(openingWidth / 1000), characteristic)
        AddAnnotation(curEle, characteristic)

        For Each itemName As String In countItems
            ' Both results carry the same characteristic and remark. qdRuleResult is added only
            ' where de and qd are computed separately.
            Dim ruleResult As New CalcResult With {.characteristic = characteristic, .remark = CStr(GetRemark(curEle, curValue.cptClass, itemName))}
            Dim qdRuleResult As New CalcResult With {.characteristic = characteristic, .remark = CStr(GetRemark(curEle, curValue.cptClass, itemName))}
            ' A fresh deductions collection is made for each item and handed to
            ' GetDedectionsCheckContent together with ruleResult.
            Dim deductions As New Collection

            Select Case itemName
                Case StringTable.GetText(20422)
                    ' Millimetres times millimetres divided by 10⁶ gives m²; for example, arc
                    ' 3141.6 by height 1500 gives 4.712 m².
                    ruleResult.formula = StringTable.GetText(20928) & CTDbl(arcLength / 1000) & StringTable.GetText(20268) & CTDbl(height / 1000)
                    ruleResult.result = arcLength * height / 1000 / 1000
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(13216)
                    ruleResult.formula = StringTable.GetText(20886) & CTDbl(openingHeight / 1000) & StringTable.GetText(20898) & CTDbl(openingWidth / 1000)
                    ruleResult.result = openingHeight * openingWidth / 1000 / 1000
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(20688)
                    ruleResult.formula = StringTable.GetText(10916)
                    ' A fixed quantity of 1 per element.
                    ruleResult.result = 1
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(20696)
                    Dim deRule As ArrayList = Nothing
                    Dim qdRule As ArrayList = Nothing
                    ' With a user rule and matching de/qd hole volumes, deRule alone yields one
                    ' result shared by both collections. Otherwise each rule is run with its own
                    ' hole formula and value, and two results are stored.
                    If GetUserDefineRule(curTypeName, itemName, deRule, qdRule) AndAlso Math.Abs(qdYdVolValue - ydVolValue) < PRECISION Then
                        CalcPcVol6(deRule, ruleResult, itemName, hasTopBoard, topArea, topThickness, bottomArea, bottomThickness, ringArea, sideHeight, ydVolFormula, ydVolValue)
                        deResults.Add(ruleResult, itemName)
                        qdResults.Add(ruleResult, itemName)
                    Else
                        CalcPcVol6(deRule, ruleResult, itemName, hasTopBoard, topArea, topThickness, bottomArea, bottomThickness, ringArea, sideHeight, ydVolFormula, ydVolValue)
                        CalcPcVol6(qdRule, qdRuleResult, itemName, hasTopBoard, topArea, topThickness, bottomArea, bottomThickness, ringArea, sideHeight, qdYdVolFormula, qdYdVolValue)
                        deResults.Add(ruleResult, itemName)
                        qdResults.Add(qdRuleResult, itemName)
                    End If

                Case StringTable.GetText(19346)
                    ' When the flag is off, the formula and result keep their initial values, yet
                    ' deductions still run and the item is still added to both collections.
                    If hasTopBoard Then
                        ruleResult.formula = StringTable.GetText(8356) & CTDbl(topArea / 1000 / 1000) & StringTable.GetText(8370) & CTDbl(topThickness / 1000)
                        ' mm² × mm ÷ 10⁹ gives m³.
                        ruleResult.result = topArea * topThickness / 1000 / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(19360)
                    ruleResult.formula = StringTable.GetText(8356) & CTDbl(bottomArea / 1000 / 1000) & StringTable.GetText(8370) & CTDbl(bottomThickness / 1000)
                    ruleResult.result = bottomArea * bottomThickness / 1000 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(19374)
                    ' No formula is built here, so the result is whatever
                    ' GetDedectionsCheckContent sets on the fresh CalcResult.
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(19386)
                    Dim deRule As ArrayList = Nothing
                    Dim qdRule As ArrayList = Nothing
                    ' With a user rule, the hole volume is computed once and copied into the qd
                    ' variables, so the later volume case finds the two values equal and shares
                    ' one result.
                    If GetUserDefineRule(curTypeName, itemName, deRule, qdRule) Then
                        CalcYdVol6(deRule, ruleResult, itemName, holeSolid, bottomExtend, width, holeOffset, holeExtend, wallWidth, holeDepthRatio, ydVolFormula, ydVolValue)
                        qdYdVolFormula = ydVolFormula
                        qdYdVolValue = ydVolValue
                        deResults.Add(ruleResult, itemName)
                        qdResults.Add(ruleResult, itemName)
                    Else
                        CalcYdVol6(deRule, ruleResult, itemName, holeSolid, bottomExtend, width, holeOffset, holeExtend, wallWidth, holeDepthRatio, ydVolFormula, ydVolValue)
                        CalcYdVol6(qdRule, qdRuleResult, itemName, holeSolid, bottomExtend, width, holeOffset, holeExtend, wallWidth, holeDepthRatio, qdYdVolFormula, qdYdVolValue)
                        deResults.Add(ruleResult, itemName)
                        qdResults.Add(qdRuleResult, itemName)
                    End If

                Case StringTable.GetText(19398)
                    ' &= and += build on the fresh result's initial formula and value; band area
                    ' times side height gives m³.
                    ruleResult.formula &= StringTable.GetText(8356) & CTDbl(ringArea / 1000 / 1000) & StringTable.GetText(8370) & CTDbl(sideHeight / 1000)
                    ruleResult.result += ringArea * sideHeight / 1000 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(20710)
                    Dim deRule As ArrayList = Nothing
                    Dim qdRule As ArrayList = Nothing
                    If GetUserDefineRule(curTypeName, itemName, deRule, qdRule) AndAlso Math.Abs(qdYdAreaValue - ydAreaValue) < PRECISION Then
                        CalcPcArea6(deRule, ruleResult, itemName, hasTopBoard, topArea, topArcLength, topThickness, bottomArea, bottomArcLength, bottomThickness, arcLength, innerArcLength, sideHeight, ydAreaFormula, ydAreaValue)
                        deResults.Add(ruleResult, itemName)
                        qdResults.Add(ruleResult, itemName)
                    Else
                        CalcPcArea6(deRule, ruleResult, itemName, hasTopBoard, topArea, topArcLength, topThickness, bottomArea, bottomArcLength, bottomThickness, arcLength, innerArcLength, sideHeight, ydAreaFormula, ydAreaValue)
                        CalcPcArea6(qdRule, qdRuleResult, itemName, hasTopBoard, topArea, topArcLength, topThickness, bottomArea, bottomArcLength, bottomThickness, arcLength, innerArcLength, sideHeight, qdYdAreaFormula, qdYdAreaValue)
                        deResults.Add(ruleResult, itemName)
                        qdResults.Add(qdRuleResult, itemName)
                    End If

                Case StringTable.GetText(19532)
                    If hasTopBoard Then
                        ruleResult.formula = StringTable.GetText(8356) & CTDbl(topArea / 1000 / 1000) & StringTable.GetText(20256) & CTDbl(topArcLength / 1000) & StringTable.GetText(20268) & CTDbl(topThickness / 1000)
                        ' The top plan area plus its arc edge times thickness, all in mm², divided
                        ' by 10⁶ gives m².
                        ruleResult.result = (topArea + topArcLength * topThickness) / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(19546)
                    ruleResult.formula = StringTable.GetText(8356) & CTDbl(bottomArea / 1000 / 1000) & StringTable.GetText(20256) & CTDbl(bottomArcLength / 1000) & StringTable.GetText(20268) & CTDbl(bottomThickness / 1000)
                    ruleResult.result = (bottomArea + bottomArcLength * bottomThickness) / 1000 / 1000
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(19560)
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(19572)
                    Dim deRule As ArrayList = Nothing
                    Dim qdRule As ArrayList = Nothing
                    If GetUserDefineRule(curTypeName, itemName, deRule, qdRule) Then
                        CalcYdArea6(deRule, ruleResult, itemName, holeFaces, sideFaces, wallWidth, holeDepthRatio, holeSolid, bottomExtend, width, holeOffset, holeExtend, bottomThickness, ydAreaFormula, ydAreaValue)
                        qdYdAreaFormula = ydAreaFormula
                        qdYdAreaValue = ydAreaValue
                        deResults.Add(ruleResult, itemName)
                        qdResults.Add(ruleResult, itemName)
                    Else
                        CalcYdArea6(deRule, ruleResult, itemName, holeFaces, sideFaces, wallWidth, holeDepthRatio, holeSolid, bottomExtend, width, holeOffset, holeExtend, bottomThickness, ydAreaFormula, ydAreaValue)
                        CalcYdArea6(qdRule, qdRuleResult, itemName, holeFaces, sideFaces, wallWidth, holeDepthRatio, holeSolid, bottomExtend, width, holeOffset, holeExtend, bottomThickness, qdYdAreaFormula, qdYdAreaValue)
                        deResults.Add(ruleResult, itemName)
                        qdResults.Add(qdRuleResult, itemName)
                    End If

                Case StringTable.GetText(19584)
                    ' Outer plus inner arc length times side height covers both curved faces of
                    ' the band, in m².
                    ruleResult.formula &= StringTable.GetText(20912) & CTDbl(arcLength / 1000) & StringTable.GetText(19706) & CTDbl(innerArcLength / 1000) & StringTable.GetText(20282) & CTDbl(sideHeight / 1000)
                    ruleResult.result += (arcLength + innerArcLength) * sideHeight / 1000 / 1000
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(20722)
                    If hasTopBoard Then
                        ' The formula here is only the number itself, in m².
                        ruleResult.formula = CTDbl(segmentArea / 1000 / 1000)
                        ruleResult.result = segmentArea / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(20740)
                    ruleResult.formula = CTDbl(segmentArea / 1000 / 1000) & StringTable.GetText(21920) & CTDbl(ringArea / 1000 / 1000) & StringTable.GetText(5344)
                    ' The segment minus the band equals the inner segment area; for example,
                    ' 1.5708 − 0.2985 = 1.2723 m².
                    ruleResult.result = (segmentArea - ringArea) / 1000 / 1000
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(20758)
                    If hasTopBoard Then
                        ruleResult.formula = StringTable.GetText(8356) & CTDbl(topArea / 1000 / 1000) & StringTable.GetText(21554) & CTDbl(segmentArea / 1000 / 1000)
                        ' The top area minus the main segment leaves only the part of the top
                        ' beyond the segment.
                        ruleResult.result = (topArea - segmentArea) / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(20776)
                    ruleResult.formula = StringTable.GetText(8356) & CTDbl(bottomArea / 1000 / 1000) & StringTable.GetText(21554) & CTDbl(segmentArea / 1000 / 1000)
                    ruleResult.result = (bottomArea - segmentArea) / 1000 / 1000
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(20830)
                    ruleResult.formula = StringTable.GetText(4750) & CTDbl(width / 1000) & StringTable.GetText(8370) & CTDbl(totalHeight / 1000) & StringTable.GetText(20990) & CTDbl(openingHeight / 1000) & StringTable.GetText(20898) & CTDbl(openingWidth / 1000) & StringTable.GetText(21008) & CTDbl(openingHeight / 1000) & StringTable.GetText(21036) & CTDbl(openingWidth / 1000) & StringTable.GetText(21050) & CTDbl(wallWidth / 1000) & StringTable.GetText(5344)
                    ' The wall face minus the opening plus the opening perimeter times wall
                    ' thickness. For example, 2000 × 2500 − 1500 × 1800 + 3300 × 2 × 200 =
                    ' 3,620,000 mm², which is 3.62 m².
                    ruleResult.result = (width * totalHeight - openingHeight * openingWidth + (openingHeight + openingWidth) * 2 * wallWidth) / 1000 / 1000
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(20846)
                    ruleResult.formula &= StringTable.GetText(21946) & CTDbl(topArcLength / 1000) & StringTable.GetText(8328) & CTDbl(topThickness / 1000) & StringTable.GetText(21970) & CTDbl(bottomArcLength / 1000) & StringTable.GetText(8328) & CTDbl(bottomThickness / 1000) & StringTable.GetText(5344)
                    ' The top and bottom arc edges times their thicknesses give the two edge
                    ' strips in m².
                    ruleResult.result += (topArcLength * topThickness + bottomArcLength * bottomThickness) / 1000 / 1000
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)

                Case StringTable.GetText(20442)
                    ruleResult.formula = StringTable.GetText(20872) & CTDbl(arcLength / 1000)
                    ' The outer arc length alone, in metres.
                    ruleResult.result = arcLength / 1000
                    GetDedectionsCheckContent(curEle, deductions, CurType, itemName, ruleResult)
                    deResults.Add(ruleResult, itemName)
                    qdResults.Add(ruleResult, itemName)
            End Select
        Next

        ' Post-processing runs only under this flag, in a fixed order: de, then qd, then
        ' GetQDResult with both, then GetEnterpriseResult on qdResults.
        If PubModule.isQDDERule Then
            GetItemResult(deResults, BaseGraphy.Mode.ZDYDE)
            GetItemResult(qdResults, BaseGraphy.Mode.ZDYQD)
            GetQDResult(deResults, qdResults)
            GetEnterpriseResult(qdResults)
        End If
    End Sub
End Class
