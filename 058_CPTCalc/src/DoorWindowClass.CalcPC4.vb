' Builds the quantity results for the current door or window family instance. It reads the
' instance's size parameters, converts them from Revit's internal feet to millimetres, and derives
' combined dimensions. It gets a solid from GetYD, sized from the host wall's width. It then loops
' over the item names listed for the current type and writes each item's formula text and value,
' in metres, square metres or cubic metres. Each result goes into two keyed collections, a
' standard one and a QD one. When the QD rule flag is set, both collections are handed to the
' result-gathering methods at the end.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentLib
Imports ElevationLib


Partial Public Class DoorWindowClass
    Inherits BaseGraphy
#Region "计算剖面积4"
    ''' <summary>
    ''' Reads every input once before the loop, so each item case only mixes values that are already
    ''' in scope. ZDArea/YDArea and ZDArea2/YDArea2 are shared across loop passes: a YD case can
    ''' write them, and a later PC case compares them. The order of the items in PCResultCount
    ''' therefore changes which branch a PC case takes.
    ''' </summary>
    Private Sub CalcPC4()
        ' PCResultCount holds the item names for the current type; each name is also used as the
        ' key when a result is added to ItemResult and ItemQDResult.
        Dim PCResultCount As Collection = GetClassnameCount(MemoryProperDataClass.CurType), ItemResult As New Collection, ItemQDResult As New Collection
        Dim door_w As Double = 0, hight As Double = 0, HoleWidth As Double = 0, HoleDepth As Double = 0, HoleOffSet As Double = 0
        Dim lvcm As Double = 0, lhcm As Double = 0, dz_jqhd As Double = 0
        Dim dz_mdcm As Double = 0, dz_rscm As Double = 0, dz_lvcm1 As Double = 0, zhcm As Double = 0
        Dim bo As Double = 0, bv As Double = 0
        Dim bc As Boolean = False, bf As Boolean = False, B0 As Boolean = False
        Dim ZDKDPC As Double = 0, KLDCM As Double = 0, dpccm As Double = 0, dpcgd As Double = 0
        ' Each lookup may return Nothing. The matching dimension then stays at its zero default
        ' instead of failing, so a missing parameter quietly zeroes every formula that uses it.
        Dim WBWidth As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(7072))
        Dim WBDepth As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(7080))
        Dim WBPenetrationDist As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(7088))
        Dim WBOffset As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(7096))
        Dim WBHoleWidth As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(7106))
        Dim WBHoleDepth As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(7186))
        Dim WBHoleOffset As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(7196))
        Dim WBSdwl As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(20626))
        Dim WBSdwr As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(20636))
        Dim WBSdjl As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(7156))
        Dim WBSdjr As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(7374))
        Dim WBSdhdl As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(7206))
        Dim WBSdhdr As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(7214))
        Dim WBflag As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(7382))

        ' Revit stores lengths in feet, and 304.8 converts them to millimetres. CInt rounds to the
        ' nearest whole millimetre, with ties going to the even number, so 0.5 ft gives exactly
        ' 152.4 and becomes 152.
        If Not WBWidth Is Nothing Then
            door_w = CInt(WBWidth.AsDouble * 304.8)
        End If
        If Not WBDepth Is Nothing Then
            hight = CInt(WBDepth.AsDouble * 304.8)
        End If
        If Not WBPenetrationDist Is Nothing Then
            HoleDepth = CInt(WBPenetrationDist.AsDouble * 304.8)
        End If
        If Not WBOffset Is Nothing Then
            HoleOffSet = CInt(WBOffset.AsDouble * 304.8)
        End If
        If Not WBHoleWidth Is Nothing Then
            HoleWidth = CInt(WBHoleWidth.AsDouble * 304.8)
        End If
        If Not WBHoleDepth Is Nothing Then
            zhcm = CInt(WBHoleDepth.AsDouble * 304.8)
        End If
        If Not WBHoleOffset Is Nothing Then
            bv = CInt(WBHoleOffset.AsDouble * 304.8)
        End If
        ' Computed from the rounded values; for example door_w 1000, HoleDepth 500 and bv 200 give
        ' bo 1300. It is fixed here, so the zeroing of bv further down does not change bo.
        bo = door_w + HoleDepth - bv
        If Not WBSdwl Is Nothing Then
            lvcm = CInt(WBSdwl.AsDouble() * 304.8)
        End If
        If Not WBSdwr Is Nothing Then
            lhcm = CInt(WBSdwr.AsDouble() * 304.8)
        End If
        ' bc is True for any non-zero integer value and stays False when the parameter is absent;
        ' several volume and area cases below leave their formula and result unset when bc is
        ' False.
        If Not WBSdjl Is Nothing Then
            bc = WBSdjl.AsInteger() <> 0
        End If
        If Not WBSdjr Is Nothing Then
            ' Unlike the values above, these four are not passed through CInt, so they keep
            ' fractional millimetres when added into the derived sums below.
            ZDKDPC = WBSdjr.AsDouble * 304.8
        End If
        If Not WBSdhdl Is Nothing Then
            KLDCM = WBSdhdl.AsDouble * 304.8
        End If
        If Not WBSdhdr Is Nothing Then
            dpccm = WBSdhdr.AsDouble * 304.8
        End If
        If Not WBflag Is Nothing Then
            dpcgd = WBflag.AsDouble * 304.8
        End If
        ' Each derived dimension adds an extra amount to door_w or HoleDepth; for example door_w
        ' 1000 and dpcgd 100 give dz_lvcm1 1100. These sums feed the item formulas and the
        ' CalcPcVol4/CalcPcArea4 calls.
        dz_lvcm1 = door_w + dpcgd
        dz_mdcm = HoleDepth + dpccm
        dz_rscm = door_w + KLDCM
        dz_jqhd = HoleDepth + ZDKDPC
        Dim tpebwidth As Double = 0.0
        Dim TPEBElev As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(20646))
        If Not TPEBElev Is Nothing Then
            tpebwidth = CTDbl(TPEBElev.AsDouble * 304.8)
        End If
        Dim SDHeight As Double = 0.0
        Dim SDElev As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(20656))
        If Not SDElev Is Nothing Then
            SDHeight = CTDbl(SDElev.AsDouble * 304.8)
        End If
        Dim Sd30Height As Double = 0.0
        Dim SDElev30 As Parameter = GetElemParameter(Me.curEle, ReadXmlGiveItem.exxxybTd60RZp92(20672))
        If Not SDElev30 Is Nothing Then
            Sd30Height = CTDbl(SDElev30.AsDouble * 304.8)
        End If
        Dim dbLstYDFace As New List(Of Face)
        Dim dbLstYDBottomFace As New List(Of Face)
        Dim YDShape As Double = 0.0
        ' DirectCast throws if curEle is not a FamilyInstance. YDShape holds the host wall's
        ' thickness in millimetres, and stays 0 when there is no host or the host is not a Wall.
        Dim dbCurEleHost As Element = DirectCast(Me.curEle, FamilyInstance).Host
        If dbCurEleHost IsNot Nothing AndAlso TypeOf (dbCurEleHost) Is Wall Then
            YDShape = TryCast(dbCurEleHost, Wall).Width * 304.8
        End If
        ' The size given to GetYD is the product of the wall thickness and tpebwidth, so it is 0
        ' when either one is 0. dbLstYDFace and dbLstYDBottomFace are passed in here and then
        ' reused by the CalcYdArea4 calls.
        Dim YDSolid As Solid = GetYD(Me.curEle, YDShape * tpebwidth, dbLstYDFace, dbLstYDBottomFace)
        ' These four area/text pairs start empty and zero and keep their values across all loop
        ' passes; the PC and YD cases of the same kind share them.
        Dim ZDAreaStr As String = "", ZDArea As Double = 0
        Dim ZDAreaStr2 As String = "", ZDArea2 As Double = 0
        Dim YDAreaStr As String = "", YDArea As Double = 0
        Dim YDAreaStr2 As String = "", YDArea2 As Double = 0
        ' Runs before the loop, so the resulting order of PCResultCount decides whether a YD case
        ' has filled the area pairs before a PC case compares them.
        OrderCountItem(PCResultCount)
        ' bv and zhcm only make sense together. If either one is missing, both are cleared, so
        ' bo*bv*zhcm and the bv terms further down drop out together. bo was already computed, so
        ' it keeps the old bv.
        If bv = 0 OrElse zhcm = 0 Then
            bv = 0 : zhcm = 0
        End If
        ' ZddwtjCount adds the zhcm depth to hight; with zhcm cleared above it is just hight.
        Dim ZddwtjCount As Double = zhcm + hight, CurType As String = MemoryProperDataClass.CurType, ggpath As String = String.Empty
        Dim Characteristic As String = String.Empty
        AddCharacteristic(Me.curEle, Characteristic)
        ' lhcm and lvcm are added in metres, lhcm first, after the element's own characteristic
        ' text and before its annotation.
        AddCharacteristic(ReadXmlGiveItem.exxxybTd60RZp92(20320), CTDbl(lhcm / 1000), Characteristic)
        AddCharacteristic(ReadXmlGiveItem.exxxybTd60RZp92(20330), CTDbl(lvcm / 1000), Characteristic)
        AddAnnotation(Me.curEle, Characteristic)
        ' Each pass creates a new PCResult and PCQDResult. In most cases the same PCResult object
        ' is added to both collections, so both entries refer to one object. Adding a name that is
        ' already a key raises an error, so duplicate names in PCResultCount fail here.
        For Each pcre As String In PCResultCount
            ' Only characteristic and remark are set in the initializer, so formula and result
            ' keep their type defaults until a case assigns them.
            Dim PCResult As New CptLib.CalcResult With
                {
                    .characteristic = Characteristic,
                    .remark = GetRemark(Me.curEle, Me.curValue.cptClass, pcre)
                }
            Dim PCQDResult As New CptLib.CalcResult With
                {
                    .characteristic = Characteristic,
                    .remark = GetRemark(Me.curEle, Me.curValue.cptClass, pcre)
                }
            ' A new lstCheck is made for every item, so no item sees checks gathered for another
            ' one.
            Dim lstCheck As New Collection
            Select Case pcre
                Case ReadXmlGiveItem.exxxybTd60RZp92(20422)
                    PCResult.formula = ReadXmlGiveItem.exxxybTd60RZp92(20858) _
                    & CTDbl(door_w / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(20872) _
                    & CTDbl(HoleDepth / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(20132) _
                    & CTDbl(hight / 1000)

                    ' Millimetres times millimetres, divided by 1000 twice, gives square metres.
                    ' For example (1000 + 500) × 800 / 10^6 = 1.2.
                    PCResult.result = (door_w + HoleDepth) * hight / 1000 / 1000 '计算结果
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(13216)
                    PCResult.formula = ReadXmlGiveItem.exxxybTd60RZp92(20886) _
                    & CTDbl(lhcm / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(20898) _
                    & CTDbl(lvcm / 1000)

                    ' For example lhcm 1500 and lvcm 1200 give 1500 × 1200 / 10^6 = 1.8.
                    PCResult.result = lhcm * lvcm / 1000 / 1000 '计算结果
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(20688)
                    PCResult.formula = ReadXmlGiveItem.exxxybTd60RZp92(10916)
                    ' A fixed count of 1 for each instance, independent of every dimension read
                    ' above.
                    PCResult.result = 1 '计算结果
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(20696)
                    Dim chklst As ArrayList = Nothing
                    Dim chklst2 As ArrayList = Nothing
                    ' Takes the single-result path only when a user-defined rule exists and the
                    ' two shared areas agree within PRECISION. If no YD case has run yet, both
                    ' areas are still zero, so they agree.
                    If Me.GetUserDefineRule(CurType, pcre, chklst, chklst2) AndAlso Math.Abs(YDArea - ZDArea) < PRECISION Then
                        CalcPcVol4(chklst, PCResult, pcre, bc, dz_lvcm1, dz_mdcm, HoleOffSet, dz_rscm, dz_jqhd, HoleWidth, bo, bv, zhcm, ZDAreaStr, ZDArea)
                        ItemResult.Add(PCResult, pcre)
                        ItemQDResult.Add(PCResult, pcre)
                        Continue For
                    End If
                    ' Without a rule, or when the areas differ, the calculation runs twice: chklst
                    ' writes into the ZD pair for ItemResult, and chklst2 writes into the YD pair
                    ' for ItemQDResult.
                    CalcPcVol4(chklst, PCResult, pcre, bc, dz_lvcm1, dz_mdcm, HoleOffSet, dz_rscm, dz_jqhd, HoleWidth, bo, bv, zhcm, ZDAreaStr, ZDArea)
                    CalcPcVol4(chklst2, PCQDResult, pcre, bc, dz_lvcm1, dz_mdcm, HoleOffSet, dz_rscm, dz_jqhd, HoleWidth, bo, bv, zhcm, YDAreaStr, YDArea)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCQDResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(19346)
                    ' When bc is False, formula and result keep their defaults, yet the item is
                    ' still added to both collections.
                    If bc Then
                        PCResult.formula = ReadXmlGiveItem.exxxybTd60RZp92(5798) _
                        & CTDbl(dz_lvcm1 / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(8968) _
                        & CTDbl(dz_mdcm / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(8370) _
                        & CTDbl(HoleOffSet / 1000)

                        ' For example 1100 × 600 × 300 / 10^9 = 0.198 cubic metres.
                        PCResult.result = dz_lvcm1 * dz_mdcm * HoleOffSet / 1000 / 1000 / 1000 '计算结果
                    End If
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(19360)
                    ' The += operators start from the defaults of this pass's fresh PCResult, not
                    ' from any earlier item's result.
                    PCResult.formula += ReadXmlGiveItem.exxxybTd60RZp92(5798) _
                        & CTDbl(dz_rscm / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(8968) _
                        & CTDbl(dz_jqhd / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(8370) _
                        & CTDbl(HoleWidth / 1000)

                    PCResult.result += dz_rscm * dz_jqhd * HoleWidth / 1000 / 1000 / 1000 '计算结果
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(19374)
                    ' This item goes only into ItemResult, so ItemQDResult has no entry under this
                    ' key.
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(19386)
                    Dim chklst As ArrayList = Nothing
                    Dim chklst2 As ArrayList = Nothing
                    ' Unlike the PC case, this path does not compare areas. After the single
                    ' calculation, the ZD pair is copied into the YD pair, so a later PC rule case
                    ' sees a difference of zero.
                    If Me.GetUserDefineRule(CurType, pcre, chklst, chklst2) Then
                        CalcYdVol4(chklst, PCResult, pcre, YDSolid, dz_rscm, SDHeight, Sd30Height, YDShape, tpebwidth, ZDAreaStr, ZDArea)
                        YDAreaStr = ZDAreaStr : YDArea = ZDArea
                        ItemResult.Add(PCResult, pcre)
                        ItemQDResult.Add(PCResult, pcre)
                        Continue For
                    End If
                    ' Without a rule, chklst and chklst2 each fill their own area pair. That can
                    ' leave ZDArea and YDArea unequal for a PC case that runs later.
                    CalcYdVol4(chklst, PCResult, pcre, YDSolid, dz_rscm, SDHeight, Sd30Height, YDShape, tpebwidth, ZDAreaStr, ZDArea)
                    CalcYdVol4(chklst2, PCQDResult, pcre, YDSolid, dz_rscm, SDHeight, Sd30Height, YDShape, tpebwidth, YDAreaStr, YDArea)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCQDResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(19398)
                    PCResult.formula = ReadXmlGiveItem.exxxybTd60RZp92(5798) _
                       & CTDbl(bo / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(8968) _
                       & CTDbl(bv / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(8370) _
                       & CTDbl(zhcm / 1000)

                    ' When the bv/zhcm pair was cleared earlier this is zero. Otherwise, for
                    ' example, 1300 × 200 × 300 / 10^9 = 0.078.
                    PCResult.result = bo * bv * zhcm / 1000 / 1000 / 1000 '计算结果
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(20710)
                    Dim chklst As ArrayList = Nothing
                    Dim chklst2 As ArrayList = Nothing
                    ' Same choice as the volume case above, but using the second area pair, which
                    ' only the area-type cases read and write.
                    If Me.GetUserDefineRule(CurType, pcre, chklst, chklst2) AndAlso Math.Abs(YDArea2 - ZDArea2) < PRECISION Then
                        ' door_w is passed here where the volume calls pass bo.
                        CalcPcArea4(chklst, PCResult, pcre, bc, dz_lvcm1, dz_mdcm, HoleOffSet, dz_rscm, dz_jqhd, HoleWidth, door_w, bv, zhcm, ZDAreaStr2, ZDArea2)
                        ItemResult.Add(PCResult, pcre)
                        ItemQDResult.Add(PCResult, pcre)
                        Continue For
                    End If
                    CalcPcArea4(chklst, PCResult, pcre, bc, dz_lvcm1, dz_mdcm, HoleOffSet, dz_rscm, dz_jqhd, HoleWidth, door_w, bv, zhcm, ZDAreaStr2, ZDArea2)
                    CalcPcArea4(chklst2, PCQDResult, pcre, bc, dz_lvcm1, dz_mdcm, HoleOffSet, dz_rscm, dz_jqhd, HoleWidth, door_w, bv, zhcm, YDAreaStr2, YDArea2)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCQDResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(19532)
                    If bc Then
                        PCResult.formula = ReadXmlGiveItem.exxxybTd60RZp92(5798) _
                           & CTDbl(dz_lvcm1 / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(8968) _
                           & CTDbl(dz_mdcm / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(5600) _
                           & CTDbl(dz_lvcm1 / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(16246) _
                           & CTDbl(dz_mdcm / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(19596) _
                           & CTDbl(HoleOffSet / 1000)

                        ' Top area plus three side strips of height HoleOffSet. With dz_lvcm1
                        ' 1100, dz_mdcm 600 and HoleOffSet 300: 660000 + (1100 + 1200) × 300 =
                        ' 1350000, giving 1.35 square metres.
                        PCResult.result = (dz_lvcm1 * dz_mdcm + (dz_lvcm1 + 2 * dz_mdcm) * HoleOffSet) / 1000 / 1000 '计算结果
                    End If
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(19546)
                    PCResult.formula += ReadXmlGiveItem.exxxybTd60RZp92(5798) _
                        & CTDbl(dz_rscm / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(8968) _
                        & CTDbl(dz_jqhd / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(5600) _
                        & CTDbl(dz_rscm / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(16246) _
                        & CTDbl(dz_jqhd / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(19596) _
                        & CTDbl(HoleWidth / 1000)

                    ' Same shape as the bc case above, built from dz_rscm, dz_jqhd and HoleWidth,
                    ' and added onto the fresh defaults of this pass.
                    PCResult.result += (dz_rscm * dz_jqhd + (dz_rscm + 2 * dz_jqhd) * HoleWidth) / 1000 / 1000 '计算结果
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(19560)
                    ' Only the check content is attached; formula and result keep their defaults
                    ' but still go into both collections.
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(19572)
                    Dim chklst As ArrayList = Nothing
                    Dim chklst2 As ArrayList = Nothing
                    If Me.GetUserDefineRule(CurType, pcre, chklst, chklst2) Then
                        CalcYdArea4(chklst, PCResult, pcre, dbLstYDFace, dbLstYDBottomFace, YDSolid, dz_rscm, SDHeight, Sd30Height, tpebwidth, HoleWidth, YDShape, ZDAreaStr2, ZDArea2)
                        ' Copies the ZD area pair into the YD pair so that a later PC area case
                        ' with a rule finds them equal.
                        YDAreaStr2 = ZDAreaStr2 : YDArea2 = ZDArea2
                        ItemResult.Add(PCResult, pcre)
                        ItemQDResult.Add(PCResult, pcre)
                        Continue For
                    End If
                    CalcYdArea4(chklst, PCResult, pcre, dbLstYDFace, dbLstYDBottomFace, YDSolid, dz_rscm, SDHeight, Sd30Height, tpebwidth, HoleWidth, YDShape, ZDAreaStr2, ZDArea2)
                    CalcYdArea4(chklst2, PCQDResult, pcre, dbLstYDFace, dbLstYDBottomFace, YDSolid, dz_rscm, SDHeight, Sd30Height, tpebwidth, HoleWidth, YDShape, YDAreaStr2, YDArea2)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCQDResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(19584)
                    PCResult.formula = ReadXmlGiveItem.exxxybTd60RZp92(20912) _
                        & CTDbl(door_w / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(19688) _
                        & CTDbl(HoleDepth / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(19706) _
                        & CTDbl((door_w - bv) / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(19722) _
                        & CTDbl((HoleDepth - bv) / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(19740) _
                        & CTDbl(zhcm / 1000)
                    ' Perimeter times zhcm, less 2·bv. For example (2000 + 1000 − 400) × 300 /
                    ' 10^6 = 0.78.
                    PCResult.result = (door_w * 2 + HoleDepth * 2 - bv * 2) * zhcm / 1000 / 1000 '计算结果
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(20722)
                    If bc Then
                        PCResult.formula = ReadXmlGiveItem.exxxybTd60RZp92(20928) _
                      & CTDbl(door_w / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(20940) _
                      & CTDbl(HoleDepth / 1000)

                        ' Added only to ItemResult; when bc is False it carries default formula
                        ' and result.
                        PCResult.result = door_w * HoleDepth / 1000 / 1000 '计算结果
                    End If
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(20740)
                    PCResult.formula = ReadXmlGiveItem.exxxybTd60RZp92(20928) _
                        & CTDbl(door_w / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(20940) _
                        & CTDbl(HoleDepth / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(20954) _
                        & CTDbl(bo / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(8968) _
                        & CTDbl(bv / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(5344)

                    ' For example 1000 × 500 − 1300 × 200 = 240000, giving 0.24. The value goes
                    ' negative when bo × bv is larger than door_w × HoleDepth.
                    PCResult.result = (door_w * HoleDepth - bo * bv) / 1000 / 1000 '计算结果
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(20758)
                    If bc Then
                        PCResult.formula = ReadXmlGiveItem.exxxybTd60RZp92(5798) _
                        & CTDbl(dz_lvcm1 / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(8968) _
                        & CTDbl(dz_mdcm / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(20976) _
                        & CTDbl(door_w / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(20940) _
                        & CTDbl(HoleDepth / 1000)

                        ' The enlarged rectangle minus the door_w by HoleDepth rectangle. For
                        ' example 1100 × 600 − 1000 × 500 = 160000, giving 0.16.
                        PCResult.result = (dz_lvcm1 * dz_mdcm - door_w * HoleDepth) / 1000 / 1000 '计算结果
                    End If
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(20776)
                    PCResult.formula = ReadXmlGiveItem.exxxybTd60RZp92(5798) _
                       & CTDbl(dz_rscm / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(8968) _
                       & CTDbl(dz_jqhd / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(20976) _
                       & CTDbl(door_w / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(20940) _
                       & CTDbl(HoleDepth / 1000)

                    PCResult.result = (dz_rscm * dz_jqhd - door_w * HoleDepth) / 1000 / 1000 '计算结果
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(20830)
                    PCResult.formula = ReadXmlGiveItem.exxxybTd60RZp92(4750) _
                    & CTDbl(door_w / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(8370) _
                    & CTDbl(ZddwtjCount / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(20990) _
                    & CTDbl(lhcm / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(20898) _
                    & CTDbl(lvcm / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(21008) _
                    & CTDbl(lhcm / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(21036) _
                    & CTDbl(lvcm / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(21050) _
                    & CTDbl(YDShape / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(5344)

                    ' For example door_w 1000, ZddwtjCount 800, lhcm 500, lvcm 400 and YDShape
                    ' 200: 800000 − 200000 + 900 × 2 × 200 = 960000, giving 0.96.
                    PCResult.result = (door_w * ZddwtjCount - lhcm * lvcm + (lhcm + lvcm) * 2 * YDShape) / 1000 / 1000 '计算结果
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(20846)
                    PCResult.formula += ReadXmlGiveItem.exxxybTd60RZp92(19848) _
                       & CTDbl(dz_lvcm1 / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(16246) _
                       & CTDbl(dz_mdcm / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(21070) _
                       & CTDbl(HoleOffSet / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(21088) _
                       & CTDbl(dz_rscm / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(16246) _
                       & CTDbl(dz_jqhd / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(21070) _
                       & CTDbl(HoleWidth / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(5344)

                    ' Adds only the side strips of both enlarged shapes, without their top areas.
                    ' For example (1100 + 1200) × 300 + (1200 + 1200) × 100 = 930000, giving 0.93.
                    PCResult.result += ((dz_lvcm1 + 2 * dz_mdcm) * HoleOffSet + (dz_rscm + 2 * dz_jqhd) * HoleWidth) / 1000 / 1000 '计算结果
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
                Case ReadXmlGiveItem.exxxybTd60RZp92(20442)
                    Dim iCount As Integer = 2
                    If bf Then iCount = iCount - 1
                    If B0 Then iCount = iCount - 1
                    PCResult.formula = ReadXmlGiveItem.exxxybTd60RZp92(20928) _
                        & CTDbl(door_w / 1000) & ReadXmlGiveItem.exxxybTd60RZp92(20872) _
                        & CTDbl(HoleDepth / 1000)
                    ' Divided by 1000 only once, so the result is a length in metres. For example
                    ' 1000 + 500 gives 1.5.
                    PCResult.result = (door_w + HoleDepth) / 1000 '计算结果
                    GetDedectionsCheckContent(Me.curEle, lstCheck, MemoryProperDataClass.CurType, pcre, PCResult)
                    ItemResult.Add(PCResult, pcre)
                    ItemQDResult.Add(PCResult, pcre)
            End Select

        Next
        ' Both collections are handed on only when the QD rule flag is set; otherwise this method
        ' does nothing more with them.
        If PubModule.isQDDERule Then
            Me.GetItemResult(ItemResult, Mode.ZDYDE)
            Me.GetItemResult(ItemQDResult, Mode.ZDYQD)
            Me.GetQDResult(ItemResult, ItemQDResult)
            Me.GetEnterpriseResult(ItemQDResult)
        End If
    End Sub
#End Region
End Class
