' Computes the quantity results for one column-like element with an xVal by yVal rectangular
' section, for every calculation item that the current type defines and also applies. Two result
' sets are built side by side: one uses the ordinary method settings and zcHeight, the other uses
' the QD method settings and zcHeightQD. Geometry, area thresholds, TQD test-block data and one
' characteristic string are gathered once, before the items. A Select Case on each item name then
' fills CalcResult objects and stores them in collCalc and collCalc_QZ under that name. When
' IsQDDERule is set, both sets are summarized and combined at the end.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CADLib
Imports ComponentLib
Imports CptLib
Imports ElevationLib
Imports ExcelLib
Imports Func.ComponentLib
Imports Func.JmClass
Imports Func.TkClass
Imports GraphicsMathLib
Imports JmCptLib
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports RevitLib
Imports SqlDB
Imports SqlDBOperationg

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 区域，计算柱子、墙垛、剪力墙扣减钢筋
    ''' </summary>
    Private Sub CalcQZRect(ByVal xVal As Integer, ByVal yVal As Integer, ByVal boardPly As Double, boardVol As Double, boardArea As Double)
        ' ccbGraphic is only tested for Nothing here, to skip #PlaceBeam. Otherwise it is passed
        ' on to the volume calculations of #FormWork, #FormWorkArea and #FormWork2.
        Dim ccbGraphic = GetXGAreaObj(curEle)
        ' Solids are read at fine detail. The raw list is kept because #Install checks each
        ' solid's graphics style on its own, while the other items work on the merged solid built
        ' next.
        Dim arrSolids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        ' The merged solid, and faceArr taken from it, is the geometry that most Calc* helpers
        ' below receive. It is built once, so every item works on the same body.
        Dim curSolid = Intersect.GetUnionSolid(arrSolids)
        Dim faceArr = GetPoleMoudle(curSolid)

        CalcCoverLB(curEle, False)
        ' Two thresholds are kept. PolyConcreteArea goes with the ordinary results and
        ' PolyConcreteArea5 with the QD results in #ConcreteArea, #SpecialCon and the
        ' height-graded items.
        Dim PolyConcreteArea As Double = 0.0    '计算面积大于100
        Dim PolyConcreteArea5 As Double = 0.0    '计算面积大于100
        Dim conditonstr As String = "SLJSMJGT" '柱计算面大于
        ' The thresholds are read only when the calc condition contains this key. Otherwise both
        ' fall back to Integer.MaxValue, far above any normal section area, and both are equal, so
        ' that case never blocks sharing one result between the two sets.
        If floorParam.calcCondition.Contains("SLJSMJGT") Then
            GetConditionValue(conditonstr, PolyConcreteArea, PolyConcreteArea5)
        Else
            PolyConcreteArea = Integer.MaxValue
            PolyConcreteArea5 = Integer.MaxValue
        End If
        ' Scales both thresholds by 1000*1000 to match the millimetre geometry; for example, a
        ' condition value of 0.1 becomes 100000. The product is a Double, so the Integer.MaxValue
        ' fallback does not overflow here.
        PolyConcreteArea = PolyConcreteArea * 1000 * 1000
        PolyConcreteArea5 = PolyConcreteArea5 * 1000 * 1000

        '获取力筋孔信息
        Dim collLJY As Collection = GetLJYParam(curEle, curSolid, colLJY)
        '试块取得一次强度强度
        Dim i_tkNo As Integer = -1
        ' GetTQD fills these four variables by reference. Any it leaves unassigned keep these
        ' defaults of -1 and empty text.
        Dim i_qdNo As Integer = -1
        Dim split_tkNo As String = String.Empty
        Dim QDStr As String = ""

        ' The TQD values are turned into characteristic text below, and into remark text for
        ' #FormWork.
        GetTQD(curEle, "TQD", i_tkNo, i_qdNo, split_tkNo, QDStr)
        ' sqState is derived from the split test-block number and travels with the other TQD
        ' values into AddTQDCharacteristic and AddTQDRemark.
        Dim sqState As Boolean = IsMs(split_tkNo)

        ' collClass lists the item names for the current type, and each name becomes the key of
        ' its stored result. If an applied name repeats, Collection.Add throws on the second
        ' insert.
        Dim collClass As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        ' collCalc receives the ordinary results and collCalc_QZ receives the QD results. At the
        ' end they are summarized in ZDYDE mode and ZDYQD mode respectively.
        Dim collCalc = New Collection
        Dim collCalc_QZ = New Collection
        Dim curtype As String = MemoryProperDataClass.CurType
        Dim elemType As String = String.Empty

        ' Only names found in this list are computed. The others get no entry in either
        ' collection.
        Dim collAppliedCount As Collection = GetAppliedCountItem()
        '截面内计算方式
        Dim curcalcMethod_cubage = GetMethodValue("MethodSUM") '体积
        ' The up-area method is used only by #FormWork2. The down-area method is used by
        ' #SpecialCon and the two height-graded items. Side-area and volume are used by all of
        ' these.
        Dim curcalcMethod_area1D As CalcMethod = GetMethodValue("MethodUpArea")
        Dim curcalcMethod_area2D As CalcMethod = GetMethodValue("MethodDownArea")
        Dim curcalcMethod_area3D As CalcMethod = GetMethodValue("MethodSideArea")

        Dim MethodSUM_qd = GetMethodQDValue("MethodSUM") '体积
        Dim MethodUpArea_qd As CalcMethod = GetMethodQDValue("MethodUpArea")
        Dim curcalcMethod_area2D_qd As CalcMethod = GetMethodQDValue("MethodDownArea")
        Dim curcalcMethod_area3D_qd As CalcMethod = GetMethodQDValue("MethodSideArea")

        '杯口得到特性
        Dim characteristic As String = ""
        ' characteristic is built up by appending in this order. It is then shared unchanged by
        ' both results of every item, and CalcQZRectCGArea and the height-graded helpers also
        ' receive it as an argument.
        AddCharacteristic(curEle, characteristic)
        AddTQDCharacteristic(i_tkNo, i_qdNo, sqState, QDStr, characteristic)
        '特殊截面混凝土材质
        Dim specialConcrete = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), EquipValueName.ConcrePrimaryVal, PubModule.m_doc)
        AddCharacteristic(EquipValueName.ConcrePrimaryVal, specialConcrete, characteristic)
        AddCharacteristic("PourPos", PourConcretePosition.AreaConcrete, characteristic)
        '设置模板面积项
        Dim roundPerimeter As Double = ((xVal + yVal) * 2) / 1000
        AddCharacteristic("#模板面积", CTDbl(roundPerimeter), characteristic)
        ' zcHeight is recorded in metres as the top-elevation characteristic; for example, 3600
        ' becomes 3.6.
        AddCharacteristic(EquipValueName.topElev, CTDbl(zcHeight / 1000), characteristic)
        AddAnnotation(curEle, characteristic)
        For Each tmpstring As String In collClass
            If collAppliedCount.Contains(tmpstring) Then
                Dim collDescrption As Collection = New Collection
                ' Both results start with the same characteristic and remark. They are separate
                ' objects so that the ordinary and QD calculations can diverge.
                Dim curCalcResult As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, tmpstring)}
                Dim curCalcResult_qd As New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, tmpstring)}
                Select Case tmpstring
                    ' The simple items #Amount, #Prepare, #Install and #PlaceBeam put the very
                    ' same CalcResult instance into both collections, so both sets hold one shared
                    ' result.
                    Case "#Amount"
                        '柱子根数
                        curCalcResult.formula = "H=" & CTDbl(height / 1000)
                        curCalcResult.result = height / 1000
                        collCalc.Add(curCalcResult, tmpstring)
                        collCalc_QZ.Add(curCalcResult, tmpstring)
                        Continue For
                    Case "#Prepare"
                        '制作
                        curCalcResult.formula = "W=" & CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000)
                        ' Section area in square metres; for example, 400*600/1000/1000 = 0.24.
                        curCalcResult.result = (xVal * yVal) / 1000 / 1000
                        collCalc.Add(curCalcResult, tmpstring)
                        collCalc_QZ.Add(curCalcResult, tmpstring)
                        Continue For
                    Case "#Install"
                        ' Only solids whose graphics style is named 牛腿 contribute. Solids without
                        ' a style element, or with another style, are ignored, so the result is 0
                        ' when none match.
                        Dim curvol = 0.0
                        For Each tmpSolid In arrSolids
                            Dim elemStyle = CType(m_doc.GetElement(tmpSolid.GraphicsStyleId), GraphicsStyle)
                            If elemStyle Is Nothing Then Continue For
                            If elemStyle.Name = "牛腿" Then
                                ' Revit volumes are in cubic feet, and 304.8 mm per foot cubed
                                ' converts them to cubic millimetres; the /1000/1000/1000 below
                                ' gives cubic metres. For example, 1 cubic foot becomes about
                                ' 28316847 mm³, stored as about 0.0283.
                                curvol += tmpSolid.Volume * 304.8 * 304.8 * 304.8
                            End If
                        Next
                        curCalcResult.formula = CTDbl(curvol / 1000 / 1000 / 1000)
                        curCalcResult.result = curvol / 1000 / 1000 / 1000

                        '扣除项，不参与加损计算
                        GetDedectionsCheckContent(curEle, collDescrption, MemoryProperDataClass.CurType, tmpstring, curCalcResult)

                        collCalc.Add(curCalcResult, tmpstring)
                        collCalc_QZ.Add(curCalcResult, tmpstring)
                        Continue For
                    Case "#PlaceBeam" '柱子顶锚固钢筋
                        '顶部增加面积的地方
                        If ccbGraphic Is Nothing Then Continue For
                        curCalcResult.formula = CTDbl(height / 1000)
                        curCalcResult.result = height / 1000
                        collCalc.Add(curCalcResult, tmpstring)
                        collCalc_QZ.Add(curCalcResult, tmpstring)
                        Continue For
                    Case "#FormWork"
                        ' Both remark fields are overwritten with volRemark right after
                        ' AddTQDRemark.
                        AddTQDRemark(i_tkNo, i_qdNo, sqState, QDStr, curCalcResult, curCalcResult_qd)
                        '区域只算外模
                        curCalcResult.remark = volRemark
                        curCalcResult_qd.remark = volRemark
                        ' This item, like #FormWorkArea, #ConcreteArea, #SpecialCon and
                        ' #FormWork2, is produced only under IsQDDERule. Otherwise no entry is
                        ' added for it.
                        If IsQDDERule Then
                            Dim NullZM As ArrayList = Nothing
                            Dim NullZD As ArrayList = Nothing
                            ' If the user-rule lookup succeeds and both heights are equal, one
                            ' result computed with the ZM list is stored in both collections.
                            ' Otherwise each side is computed with its own height and list: ZM for
                            ' ordinary, ZD for QD. For example, zcHeight 3600 with zcHeightQD 3000
                            ' always takes the two-calculation path. The lookup runs first in
                            ' every case.
                            If GetUserDefineRule(curtype, tmpstring, NullZM, NullZD) AndAlso zcHeight = zcHeightQD Then
                                CalcQZrectVol(curEle, curSolid, xVal, yVal, zcHeight, NullZM, ccbGraphic, curCalcResult, tmpstring)
                                collCalc.Add(curCalcResult, tmpstring)
                                collCalc_QZ.Add(curCalcResult, tmpstring)
                            Else
                                CalcQZrectVol(curEle, curSolid, xVal, yVal, zcHeight, NullZM, ccbGraphic, curCalcResult, tmpstring)
                                CalcQZrectVol(curEle, curSolid, xVal, yVal, zcHeightQD, NullZD, ccbGraphic, curCalcResult_qd, tmpstring)
                                collCalc.Add(curCalcResult, tmpstring)
                                collCalc_QZ.Add(curCalcResult_qd, tmpstring)
                            End If
                        End If
                    Case "#FormWorkArea"
                        ' The template remark replaces the GetRemark text only when it is
                        ' non-empty.
                        If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                            curCalcResult.remark = templeteRemark & "模板面积"
                            curCalcResult_qd.remark = templeteRemark & "模板面积"
                        End If
                        '区域只算外模
                        Dim addMarkHeight = upheight - zcDownHeight
                        ' With height-based counting on, each side whose own height exceeds
                        ' CGCondition gets a note appended to its remark. The note says the
                        ' dividing height is not used.
                        If isPoleAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                            curCalcResult.remark &= "(柱长大于" & CTDbl(zcHeight) & ",不考虑使用分界高度)"
                        End If
                        If isPoleAmountByHeight AndAlso zcHeightQD > PubModule.CGCondition Then
                            curCalcResult_qd.remark &= "(柱长大于" & CTDbl(zcHeightQD) & ",不考虑使用分界高度)"
                        End If
                        If IsQDDERule Then
                            Dim NullZM As ArrayList = Nothing
                            Dim NullZD As ArrayList = Nothing
                            If GetUserDefineRule(curtype, tmpstring, NullZM, NullZD) AndAlso zcHeight = zcHeightQD Then
                                ' In the shared case the single result is the same object in both
                                ' collections, so any later change to it shows on both sides.
                                CalcQZrectVol(curEle, curSolid, xVal, yVal, zcHeight, NullZM, ccbGraphic, curCalcResult, tmpstring)
                                collCalc.Add(curCalcResult, tmpstring)
                                collCalc_QZ.Add(curCalcResult, tmpstring)
                            Else
                                CalcQZrectVol(curEle, curSolid, xVal, yVal, zcHeight, NullZM, ccbGraphic, curCalcResult, tmpstring)
                                CalcQZrectVol(curEle, curSolid, xVal, yVal, zcHeightQD, NullZD, ccbGraphic, curCalcResult_qd, tmpstring)
                                collCalc.Add(curCalcResult, tmpstring)
                                collCalc_QZ.Add(curCalcResult_qd, tmpstring)
                            End If
                        End If
                    Case "#ConcreteArea"
                        If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                            curCalcResult.remark = templeteRemark & "模板面积"
                            curCalcResult_qd.remark = templeteRemark & "模板面积"
                        End If
                        Dim addMarkHeight = upheight - zcDownHeight
                        If isPoleAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                            curCalcResult.remark &= "(柱长大于" & CTDbl(zcHeight) & ",不考虑使用分界高度)"
                        End If
                        If isPoleAmountByHeight AndAlso zcHeightQD > PubModule.CGCondition Then
                            curCalcResult_qd.remark &= "(柱长大于" & CTDbl(zcHeightQD) & ",不考虑使用分界高度)"
                        End If
                        If IsQDDERule Then
                            Dim NullZM As ArrayList = Nothing
                            Dim NullZD As ArrayList = Nothing
                            ' Sharing one result also needs equal thresholds, because
                            ' CalcQZrectArea is given PolyConcreteArea for the ordinary side and
                            ' PolyConcreteArea5 for the QD side.
                            If GetUserDefineRule(curtype, tmpstring, NullZM, NullZD) AndAlso zcHeight = zcHeightQD AndAlso PolyConcreteArea = PolyConcreteArea5 Then
                                CalcQZrectArea(curEle, curSolid, faceArr, xVal, yVal, zcHeight, NullZM, PolyConcreteArea, collLJY, curCalcResult, tmpstring)
                                collCalc.Add(curCalcResult, tmpstring)
                                collCalc_QZ.Add(curCalcResult, tmpstring)
                            Else
                                ' The two calls differ only in height, rule list, threshold and
                                ' target result. Faces, ducts and section sizes are the same.
                                CalcQZrectArea(curEle, curSolid, faceArr, xVal, yVal, zcHeight, NullZM, PolyConcreteArea, collLJY, curCalcResult, tmpstring)
                                CalcQZrectArea(curEle, curSolid, faceArr, xVal, yVal, zcHeightQD, NullZD, PolyConcreteArea5, collLJY, curCalcResult_qd, tmpstring)
                                collCalc.Add(curCalcResult, tmpstring)
                                collCalc_QZ.Add(curCalcResult_qd, tmpstring)
                            End If
                        End If
                    Case "#SpecialCon"
                        If IsQDDERule Then
                            Dim NullZM As ArrayList = Nothing
                            Dim NullZD As ArrayList = Nothing
                            ' Sharing needs equal heights, equal thresholds and matching
                            ' down-area, side-area and volume modes, since those inputs differ
                            ' between the two calls. The top heights zcUpHeight and zcUpHeightQD
                            ' are not compared, so the shared result uses zcUpHeight.
                            If GetUserDefineRule(curtype, tmpstring, NullZM, NullZD) AndAlso zcHeight = zcHeightQD AndAlso curcalcMethod_area2D.mode = curcalcMethod_area2D_qd.mode AndAlso
                               curcalcMethod_area3D.mode = curcalcMethod_area3D_qd.mode AndAlso curcalcMethod_cubage.mode = MethodSUM_qd.mode AndAlso PolyConcreteArea = PolyConcreteArea5 Then
                                CalcQZRectCGArea(curEle, curSolid, faceArr, xVal, yVal, zcHeight, zcUpHeight, NullZM, curcalcMethod_area2D, curcalcMethod_area3D, curcalcMethod_cubage, PolyConcreteArea, collLJY, curCalcResult, tmpstring, characteristic)
                                collCalc.Add(curCalcResult, tmpstring)
                                collCalc_QZ.Add(curCalcResult, tmpstring)
                            Else
                                CalcQZRectCGArea(curEle, curSolid, faceArr, xVal, yVal, zcHeight, zcUpHeight, NullZM, curcalcMethod_area2D, curcalcMethod_area3D, curcalcMethod_cubage, PolyConcreteArea, collLJY, curCalcResult, tmpstring, characteristic)
                                CalcQZRectCGArea(curEle, curSolid, faceArr, xVal, yVal, zcHeightQD, zcUpHeightQD, NullZD, curcalcMethod_area2D_qd, curcalcMethod_area3D_qd, MethodSUM_qd, PolyConcreteArea5, collLJY, curCalcResult_qd, tmpstring, characteristic)
                                collCalc.Add(curCalcResult, tmpstring)
                                collCalc_QZ.Add(curCalcResult_qd, tmpstring)
                            End If
                        End If
                    Case "#FormWorkByGreaterThanH"
                        ' These collections hold per-height results, each stored under the second
                        ' value of a pair. It is these collections, not single results, that are
                        ' stored under the item name.
                        Dim collShowResult_qd_3d As Collection = New Collection
                        Dim collShowResult_3d As Collection = New Collection
                        ' When the rule name lacks the specified-height text and CGCondition is 0,
                        ' the empty per-height collections go to AddResult and nothing is
                        ' computed.
                        If Not PubModule.curCalcRuleName.Contains("规定高度计算") AndAlso PubModule.CGCondition = 0 Then
                            '不计算
                            AddResult(collCalc, collCalc_QZ, collShowResult_3d, collShowResult_qd_3d, tmpstring)
                            Continue For
                        End If
                        If IsQDDERule Then
                            Dim NullZM As ArrayList = Nothing
                            Dim NullZD As ArrayList = Nothing
                            If GetUserDefineRule(curtype, tmpstring, NullZM, NullZD) AndAlso zcHeight = zcHeightQD AndAlso curcalcMethod_area2D.mode = curcalcMethod_area2D_qd.mode AndAlso
                               curcalcMethod_area3D.mode = curcalcMethod_area3D_qd.mode AndAlso curcalcMethod_cubage.mode = MethodSUM_qd.mode AndAlso PolyConcreteArea = PolyConcreteArea5 Then
                                '支数 旋转高度不记录
                                Dim collGetZS As Collection = Nothing
                                Dim collGetZS_new As Collection = Nothing
                                ' GetItemAddValue fills two flat lists of pairs: item n is a
                                ' height in metres and item n+1 is the key for that height's
                                ' result. collGetZS feeds the ordinary side and collGetZS_new
                                ' feeds the QD side, and the loops step by 2 to read each pair.
                                GetItemAddValue(MemoryProperDataClass.CurType, tmpstring, EquipValueName.topElev, collGetZS, collGetZS_new)

                                ' The cache is keyed by height value, so a height seen again in
                                ' either list reuses the stored copy. In this branch the two sides
                                ' have equal inputs, so one shared cache lets each height be
                                ' computed only once.
                                Dim collShowResultTemp As New Collection
                                If collGetZS.Count > 0 Then
                                    For n = 1 To collGetZS.Count Step 2
                                        If collShowResultTemp.Contains(collGetZS.Item(n)) Then
                                            curCalcResult_qd = collShowResultTemp.Item(collGetZS.Item(n))
                                            ' Entries are stored as Copy because the same scratch
                                            ' object is reused for every height. Without copying,
                                            ' every key would point to the last computed values.
                                            ' Keys must also be distinct, or Collection.Add
                                            ' throws.
                                            collShowResult_3d.Add(curCalcResult_qd.Copy, collGetZS.Item(n + 1))
                                        Else
                                            ' The pair height is turned into millimetres to match
                                            ' zcHeight; for example, 3.6 becomes 3600.
                                            Dim curheight As Double = collGetZS.Item(n) * 1000
                                            CalcQZRectCGYSArea(curEle, curSolid, faceArr, xVal, yVal, zcHeight, NullZM, curheight,
                                                               curcalcMethod_area2D, curcalcMethod_area3D, curcalcMethod_cubage, PolyConcreteArea,
                                                               collLJY, curCalcResult_qd, tmpstring, characteristic)
                                            collShowResult_3d.Add(curCalcResult_qd.Copy, collGetZS.Item(n + 1))
                                            collShowResultTemp.Add(curCalcResult_qd.Copy, collGetZS.Item(n))
                                        End If
                                    Next
                                End If

                                If collGetZS_new.Count > 0 Then
                                    For n = 1 To collGetZS_new.Count Step 2
                                        If collShowResultTemp.Contains(collGetZS_new.Item(n)) Then
                                            ' On the QD side, curCalcResult serves as the scratch
                                            ' object, and a cached result found here may have come
                                            ' from the ordinary list.
                                            curCalcResult = collShowResultTemp.Item(collGetZS_new.Item(n))
                                            collShowResult_qd_3d.Add(curCalcResult.Copy, collGetZS_new.Item(n + 1))
                                        Else
                                            Dim curheight As Double = collGetZS_new.Item(n) * 1000
                                            CalcQZRectCGYSArea(curEle, curSolid, faceArr, xVal, yVal, zcHeightQD, NullZD, curheight,
                                                               curcalcMethod_area2D_qd, curcalcMethod_area3D_qd, MethodSUM_qd, PolyConcreteArea5,
                                                               collLJY, curCalcResult, tmpstring, characteristic)
                                            collShowResult_qd_3d.Add(curCalcResult.Copy, collGetZS_new.Item(n + 1))
                                            collShowResultTemp.Add(curCalcResult.Copy, collGetZS_new.Item(n))
                                        End If
                                    Next
                                End If


                                ' The per-height collections are stored under the item name, even
                                ' when empty.
                                collCalc.Add(collShowResult_3d, tmpstring)
                                collCalc_QZ.Add(collShowResult_qd_3d, tmpstring)
                            Else
                                '支数 旋转高度不记录
                                Dim collGetZS As Collection = Nothing
                                Dim collGetZS_new As Collection = Nothing
                                GetItemAddValue(MemoryProperDataClass.CurType, tmpstring, EquipValueName.topElev, collGetZS, collGetZS_new)

                                Dim collShowResultTemp As New Collection
                                If collGetZS.Count > 0 Then
                                    For n = 1 To collGetZS.Count Step 2
                                        If collShowResultTemp.Contains(collGetZS.Item(n)) Then
                                            curCalcResult_qd = collShowResultTemp.Item(collGetZS.Item(n))
                                            collShowResult_3d.Add(curCalcResult_qd.Copy, collGetZS.Item(n + 1))
                                        Else
                                            Dim curheight As Double = collGetZS.Item(n) * 1000
                                            CalcQZRectCGYSArea(curEle, curSolid, faceArr, xVal, yVal, zcHeight, NullZM, curheight,
                                                    curcalcMethod_area2D, curcalcMethod_area3D, curcalcMethod_cubage, PolyConcreteArea,
                                                    collLJY, curCalcResult_qd, tmpstring, characteristic)
                                            collShowResult_3d.Add(curCalcResult_qd.Copy, collGetZS.Item(n + 1))
                                            collShowResultTemp.Add(curCalcResult_qd.Copy, collGetZS.Item(n))
                                        End If
                                    Next
                                End If

                                ' Here the QD side gets its own cache, because its height, rule
                                ' list, methods and threshold can differ. A result for the same
                                ' height value therefore must not be reused across the sides.
                                Dim collShowResultTemp_qd As New Collection
                                If collGetZS_new.Count > 0 Then
                                    For n = 1 To collGetZS_new.Count Step 2
                                        If collShowResultTemp_qd.Contains(collGetZS_new.Item(n)) Then
                                            curCalcResult = collShowResultTemp_qd.Item(collGetZS_new.Item(n))
                                            collShowResult_qd_3d.Add(curCalcResult.Copy, collGetZS_new.Item(n + 1))
                                        Else
                                            Dim curheight As Double = collGetZS_new.Item(n) * 1000
                                            CalcQZRectCGYSArea(curEle, curSolid, faceArr, xVal, yVal, zcHeightQD, NullZD, curheight,
                                                   curcalcMethod_area2D_qd, curcalcMethod_area3D_qd, MethodSUM_qd, PolyConcreteArea5,
                                                   collLJY, curCalcResult, tmpstring, characteristic)
                                            collShowResult_qd_3d.Add(curCalcResult.Copy, collGetZS_new.Item(n + 1))
                                            collShowResultTemp_qd.Add(curCalcResult.Copy, collGetZS_new.Item(n))
                                        End If
                                    Next
                                End If

                                collCalc.Add(collShowResult_3d, tmpstring)
                                collCalc_QZ.Add(collShowResult_qd_3d, tmpstring)
                            End If
                        Else
                            ' Without IsQDDERule, a down-area mode of 不计算 hands empty collections
                            ' to AddResult and skips the item.
                            If curcalcMethod_area2D.mode = "不计算" Then
                                AddResult(collCalc, collCalc_QZ, collShowResult_3d, collShowResult_qd_3d, tmpstring)
                                Continue For
                            End If
                            Dim curcubage_new_showResult As Double = 0
                            ' The pairs come from two calls. GetQDAddValue supplies the pairs
                            ' whose results go to the QD collection, and GetItemAddValue supplies
                            ' the pairs for the ordinary collection.
                            Dim collGetZS_new_showResult = GetQDAddValue(MemoryProperDataClass.CurType, tmpstring, EquipValueName.topElev)
                            Dim curcubage_new As Double = 0
                            Dim collGetZS_new = GetItemAddValue(MemoryProperDataClass.CurType, tmpstring, EquipValueName.topElev)

                            '用户不选择量
                            Dim ruleList As ArrayList = GetUserDefineRule(curtype, tmpstring)
                            ' ruleList names the element kinds to deduct, and each recognised name
                            ' copies the matching set into collIntersect. Unknown names are
                            ' ignored, and a missing or empty list leaves collIntersect empty and
                            ' IsIntersect False.
                            Dim collIntersect As New PoleAreaInterElem
                            Dim IsIntersect As Boolean = False '是否整体扣
                            Dim collIntersectLJY As Collection = Nothing
                            If ruleList IsNot Nothing AndAlso ruleList.Count > 0 Then
                                If ruleList.Contains("ZM") Then
                                    ' The ZM and ZD sets are filtered to the elements that
                                    ' intersect this one, and only a non-empty filtered set turns
                                    ' IsIntersect on. The later kinds are handed over whole and
                                    ' never affect IsIntersect.
                                    collIntersect.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                    If collIntersect.colInterZM IsNot Nothing AndAlso collIntersect.colInterZM.Count > 0 Then
                                        IsIntersect = True
                                    End If
                                End If
                                If ruleList.Contains("ZD") Then
                                    collIntersect.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                    If collIntersect.colInterZD IsNot Nothing AndAlso collIntersect.colInterZD.Count > 0 Then
                                        IsIntersect = True
                                    End If
                                End If
                                If ruleList.Contains("Pole") Then
                                    collIntersect.colInterPole = colPole
                                    collIntersect.listInterRFQPole = colRFQPole
                                End If
                                If ruleList.Contains("TWall") Then
                                    collIntersect.colInterTWall = colTwall
                                End If
                                If ruleList.Contains("Girder") Then
                                    collIntersect.colInterGirder = colGirder
                                    collIntersect.listInterRFQGirder = colRFQGirder
                                End If
                                If ruleList.Contains("Board") Then
                                    collIntersect.colInterBoard = colFloor
                                End If
                                If ruleList.Contains("StairsLanding") Then
                                    collIntersect.colInterStairsLanding = colStairsLanding
                                End If
                                If ruleList.Contains("JCL") Then
                                    collIntersect.colInterJCL = colJCL
                                End If
                                If ruleList.Contains("LJY") Then
                                    ' For LJY, this element's own duct data from GetLJYParam go
                                    ' into collIntersectLJY, while the shared colLJY set goes into
                                    ' collIntersect.
                                    collIntersectLJY = collLJY
                                    collIntersect.colInterLJY = colLJY
                                End If
                            End If

                            Dim collShowResultTemp_qd As New Collection
                            ' This first loop fills the QD collection and caches by height, so a
                            ' repeated height reuses its copy.
                            If collGetZS_new_showResult.Count > 0 Then
                                For n = 1 To collGetZS_new_showResult.Count Step 2
                                    If collShowResultTemp_qd.Contains(collGetZS_new_showResult.Item(n)) Then
                                        curCalcResult = collShowResultTemp_qd.Item(collGetZS_new_showResult.Item(n))
                                        collShowResult_qd_3d.Add(curCalcResult.Copy, collGetZS_new_showResult.Item(n + 1))
                                    Else
                                        curcubage_new_showResult = collGetZS_new_showResult.Item(n) * 1000
                                        ' A height is computed only when the element's zcHeight is
                                        ' greater than it; otherwise that key gets no entry. For
                                        ' example, with zcHeight 4500, a pair height of 3.6 (3600)
                                        ' is computed and 5.0 (5000) is left out.
                                        If zcHeight > curcubage_new_showResult Then
                                            ' The result is preset to the full section perimeter
                                            ' before CalcPoleCGModule works on it; for example,
                                            ' (400+600)*2/1000 = 2.0.
                                            curCalcResult.formula = "W=" & CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000) & "*" & "共3边"
                                            curCalcResult.result = ((xVal + yVal) * 2) / 1000
                                            ' Both loops in this branch pass the ordinary
                                            ' side-area, volume and down-area modes and
                                            ' PolyConcreteArea, together with the height in
                                            ' millimetres.
                                            CalcPoleCGModule(curEle, curSolid, faceArr, True, IsIntersect, curcubage_new_showResult, PolyConcreteArea, curcalcMethod_area3D.mode, curcalcMethod_cubage.mode, curcalcMethod_area2D.mode, collIntersect, collIntersectLJY, tmpstring, curCalcResult, collDescrption, characteristic)
                                            collShowResult_qd_3d.Add(curCalcResult.Copy, collGetZS_new_showResult.Item(n + 1))
                                            collShowResultTemp_qd.Add(curCalcResult.Copy, collGetZS_new_showResult.Item(n))
                                        End If
                                    End If
                                Next
                            End If

                            ' This second loop has no cache. Every pair whose height is below
                            ' zcHeight is computed, and its copy goes to the ordinary collection.
                            If collGetZS_new.Count > 0 Then
                                For n = 1 To collGetZS_new.Count Step 2
                                    curcubage_new = collGetZS_new.Item(n) * 1000
                                    If zcHeight > curcubage_new Then
                                        curCalcResult_qd.formula = "W=" & CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000) & "*" & "共3边"
                                        curCalcResult_qd.result = ((xVal + yVal) * 2) / 1000
                                        CalcPoleCGModule(curEle, curSolid, faceArr, True, IsIntersect, curcubage_new, PolyConcreteArea, curcalcMethod_area3D.mode, curcalcMethod_cubage.mode, curcalcMethod_area2D.mode, collIntersect, collIntersectLJY, tmpstring, curCalcResult_qd, collDescrption, characteristic)
                                        collShowResult_3d.Add(curCalcResult_qd.Copy, collGetZS_new.Item(n + 1))
                                    End If
                                Next
                            End If

                            ' Both per-height collections go to AddResult, whether or not the
                            ' loops added anything.
                            AddResult(collCalc, collCalc_QZ, collShowResult_3d, collShowResult_qd_3d, tmpstring)
                        End If
                    Case "#FormWorkByGreaterThanH2"
                        ' Same gate as in #FormWorkByGreaterThanH, but the single curCalcResult
                        ' goes to AddResult instead of empty per-height collections.
                        If Not PubModule.curCalcRuleName.Contains("规定高度计算") AndAlso PubModule.CGCondition = 0 Then
                            '不计算
                            AddResult(collCalc, collCalc_QZ, curCalcResult, tmpstring)
                            Continue For
                        End If
                        Dim collShowResult_qd_3d As Collection = New Collection
                        Dim collShowResult_3d As Collection = New Collection
                        If IsQDDERule Then
                            Dim NullZM As ArrayList = Nothing
                            Dim NullZD As ArrayList = Nothing
                            ' The sharing test and the cache handling mirror
                            ' #FormWorkByGreaterThanH. Only the helper differs: CalcQZrectCGYXArea
                            ' computes each height's value.
                            If GetUserDefineRule(curtype, tmpstring, NullZM, NullZD) AndAlso zcHeight = zcHeightQD AndAlso curcalcMethod_area2D.mode = curcalcMethod_area2D_qd.mode AndAlso
                               curcalcMethod_area3D.mode = curcalcMethod_area3D_qd.mode AndAlso curcalcMethod_cubage.mode = MethodSUM_qd.mode AndAlso PolyConcreteArea = PolyConcreteArea5 Then
                                '支数 旋转高度不记录
                                Dim collGetZS As Collection = Nothing
                                Dim collGetZS_new As Collection = Nothing
                                GetItemAddValue(MemoryProperDataClass.CurType, tmpstring, EquipValueName.topElev, collGetZS, collGetZS_new)

                                Dim collShowResultTemp As New Collection
                                If collGetZS.Count > 0 Then
                                    For n = 1 To collGetZS.Count Step 2
                                        If collShowResultTemp.Contains(collGetZS.Item(n)) Then
                                            curCalcResult_qd = collShowResultTemp.Item(collGetZS.Item(n))
                                            collShowResult_3d.Add(curCalcResult_qd.Copy, collGetZS.Item(n + 1))
                                        Else
                                            Dim curheight As Double = collGetZS.Item(n) * 1000
                                            CalcQZrectCGYXArea(curEle, curSolid, faceArr, xVal, yVal, zcHeight, NullZM, curheight,
                                                               curcalcMethod_area2D, curcalcMethod_area3D, curcalcMethod_cubage, PolyConcreteArea,
                                                               collLJY, curCalcResult_qd, tmpstring, characteristic)
                                            collShowResult_3d.Add(curCalcResult_qd.Copy, collGetZS.Item(n + 1))
                                            collShowResultTemp.Add(curCalcResult_qd.Copy, collGetZS.Item(n))
                                        End If
                                    Next
                                End If

                                If collGetZS_new.Count > 0 Then
                                    For n = 1 To collGetZS_new.Count Step 2
                                        If collShowResultTemp.Contains(collGetZS_new.Item(n)) Then
                                            curCalcResult = collShowResultTemp.Item(collGetZS_new.Item(n))
                                            collShowResult_qd_3d.Add(curCalcResult.Copy, collGetZS_new.Item(n + 1))
                                        Else
                                            Dim curheight As Double = collGetZS_new.Item(n) * 1000
                                            CalcQZrectCGYXArea(curEle, curSolid, faceArr, xVal, yVal, zcHeightQD, NullZD, curheight,
                                                               curcalcMethod_area2D_qd, curcalcMethod_area3D_qd, MethodSUM_qd, PolyConcreteArea5,
                                                               collLJY, curCalcResult, tmpstring, characteristic)
                                            collShowResult_qd_3d.Add(curCalcResult.Copy, collGetZS_new.Item(n + 1))
                                            collShowResultTemp.Add(curCalcResult.Copy, collGetZS_new.Item(n))
                                        End If
                                    Next
                                End If

                                collCalc.Add(collShowResult_3d, tmpstring)
                                collCalc_QZ.Add(collShowResult_qd_3d, tmpstring)
                            Else
                                '支数 旋转高度不记录
                                Dim collGetZS As Collection = Nothing
                                Dim collGetZS_new As Collection = Nothing
                                GetItemAddValue(MemoryProperDataClass.CurType, tmpstring, EquipValueName.topElev, collGetZS, collGetZS_new)

                                Dim collShowResultTemp As New Collection
                                If collGetZS.Count > 0 Then
                                    For n = 1 To collGetZS.Count Step 2
                                        If collShowResultTemp.Contains(collGetZS.Item(n)) Then
                                            curCalcResult_qd = collShowResultTemp.Item(collGetZS.Item(n))
                                            collShowResult_3d.Add(curCalcResult_qd.Copy, collGetZS.Item(n + 1))
                                        Else
                                            Dim curheight As Double = collGetZS.Item(n) * 1000
                                            CalcQZrectCGYXArea(curEle, curSolid, faceArr, xVal, yVal, zcHeight, NullZM, curheight,
                                                    curcalcMethod_area2D, curcalcMethod_area3D, curcalcMethod_cubage, PolyConcreteArea,
                                                    collLJY, curCalcResult_qd, tmpstring, characteristic)
                                            collShowResult_3d.Add(curCalcResult_qd.Copy, collGetZS.Item(n + 1))
                                            collShowResultTemp.Add(curCalcResult_qd.Copy, collGetZS.Item(n))
                                        End If
                                    Next
                                End If

                                ' As before, the QD side gets a separate cache when the two sides
                                ' are computed apart.
                                Dim collShowResultTemp_qd As New Collection
                                If collGetZS_new.Count > 0 Then
                                    For n = 1 To collGetZS_new.Count Step 2
                                        If collShowResultTemp_qd.Contains(collGetZS_new.Item(n)) Then
                                            curCalcResult = collShowResultTemp_qd.Item(collGetZS_new.Item(n))
                                            collShowResult_qd_3d.Add(curCalcResult.Copy, collGetZS_new.Item(n + 1))
                                        Else
                                            Dim curheight As Double = collGetZS_new.Item(n) * 1000
                                            CalcQZrectCGYXArea(curEle, curSolid, faceArr, xVal, yVal, zcHeightQD, NullZD, curheight,
                                                   curcalcMethod_area2D_qd, curcalcMethod_area3D_qd, MethodSUM_qd, PolyConcreteArea5,
                                                   collLJY, curCalcResult, tmpstring, characteristic)
                                            collShowResult_qd_3d.Add(curCalcResult.Copy, collGetZS_new.Item(n + 1))
                                            collShowResultTemp_qd.Add(curCalcResult.Copy, collGetZS_new.Item(n))
                                        End If
                                    Next
                                End If

                                collCalc.Add(collShowResult_3d, tmpstring)
                                collCalc_QZ.Add(collShowResult_qd_3d, tmpstring)
                            End If
                        Else
                            ' Under a non-QD rule, a down-area mode of 不计算 passes only the single
                            ' result to AddResult and skips the item.
                            If curcalcMethod_area2D.mode = "不计算" Then
                                AddResult(collCalc, collCalc_QZ, curCalcResult, tmpstring)
                                Continue For
                            End If
                            Dim curcubage_new_showResult As Double = 0
                            Dim collGetZS_new_showResult = GetQDAddValue(MemoryProperDataClass.CurType, tmpstring, EquipValueName.topElev)
                            Dim curcubage_new As Double = 0
                            Dim collGetZS_new = GetItemAddValue(MemoryProperDataClass.CurType, tmpstring, EquipValueName.topElev)

                            '用户不选择量
                            Dim ruleList As ArrayList = GetUserDefineRule(curtype, tmpstring)
                            Dim collIntersect As New PoleAreaInterElem
                            Dim IsIntersect As Boolean = False '是否整体扣
                            Dim collIntersectLJY As Collection = Nothing
                            If ruleList IsNot Nothing AndAlso ruleList.Count > 0 Then
                                If ruleList.Contains("ZM") Then
                                    collIntersect.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                    If collIntersect.colInterZM IsNot Nothing AndAlso collIntersect.colInterZM.Count > 0 Then
                                        IsIntersect = True
                                    End If
                                End If
                                If ruleList.Contains("ZD") Then
                                    collIntersect.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                    If collIntersect.colInterZD IsNot Nothing AndAlso collIntersect.colInterZD.Count > 0 Then
                                        IsIntersect = True
                                    End If
                                End If
                                If ruleList.Contains("Pole") Then
                                    collIntersect.colInterPole = colPole
                                    collIntersect.listInterRFQPole = colRFQPole
                                End If
                                If ruleList.Contains("TWall") Then
                                    collIntersect.colInterTWall = colTwall
                                End If
                                If ruleList.Contains("Girder") Then
                                    collIntersect.colInterGirder = colGirder
                                    collIntersect.listInterRFQGirder = colRFQGirder
                                End If
                                If ruleList.Contains("Board") Then
                                    collIntersect.colInterBoard = colFloor
                                End If
                                If ruleList.Contains("StairsLanding") Then
                                    collIntersect.colInterStairsLanding = colStairsLanding
                                End If
                                If ruleList.Contains("JCL") Then
                                    collIntersect.colInterJCL = colJCL
                                End If
                                If ruleList.Contains("LJY") Then
                                    collIntersectLJY = collLJY
                                    collIntersect.colInterLJY = colLJY
                                End If
                            End If

                            Dim collShowResultTemp_qd As New Collection
                            If collGetZS_new_showResult.Count > 0 Then
                                For n = 1 To collGetZS_new_showResult.Count Step 2
                                    If collShowResultTemp_qd.Contains(collGetZS_new_showResult.Item(n)) Then
                                        curCalcResult = collShowResultTemp_qd.Item(collGetZS_new_showResult.Item(n))
                                        collShowResult_qd_3d.Add(curCalcResult.Copy, collGetZS_new_showResult.Item(n + 1))
                                    Else
                                        curcubage_new_showResult = collGetZS_new_showResult.Item(n) * 1000
                                        ' Unlike #FormWorkByGreaterThanH, this test compares
                                        ' zcHeight with CGCondition, not with the pair height. So
                                        ' for one element, either every uncached height is
                                        ' computed or none is. CalcPoleCGModule1 takes no
                                        ' description collection.
                                        If zcHeight > PubModule.CGCondition Then
                                            curCalcResult.formula = "W=" & CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000) & "*" & "共3边"
                                            curCalcResult.result = ((xVal + yVal) * 2) / 1000
                                            CalcPoleCGModule1(curEle, curSolid, faceArr, True, IsIntersect, curcubage_new_showResult, PolyConcreteArea, curcalcMethod_area3D.mode, curcalcMethod_cubage.mode, curcalcMethod_area2D.mode, collIntersect, collIntersectLJY, tmpstring, curCalcResult, characteristic)
                                            collShowResult_qd_3d.Add(curCalcResult.Copy, collGetZS_new_showResult.Item(n + 1))
                                            collShowResultTemp_qd.Add(curCalcResult.Copy, collGetZS_new_showResult.Item(n))
                                        End If
                                    End If
                                Next
                            End If

                            If collGetZS_new.Count > 0 Then
                                For n = 1 To collGetZS_new.Count Step 2
                                    curcubage_new = collGetZS_new.Item(n) * 1000
                                    ' The same height-independent test applies to the ordinary
                                    ' loop, which has no cache.
                                    If zcHeight > PubModule.CGCondition Then
                                        curCalcResult_qd.formula = "W=" & CTDbl(xVal / 1000) & "*" & CTDbl(yVal / 1000) & "*" & "共3边"
                                        curCalcResult_qd.result = ((xVal + yVal) * 2) / 1000
                                        CalcPoleCGModule1(curEle, curSolid, faceArr, True, IsIntersect, curcubage_new, PolyConcreteArea, curcalcMethod_area3D.mode, curcalcMethod_cubage.mode, curcalcMethod_area2D.mode, collIntersect, collIntersectLJY, tmpstring, curCalcResult_qd, characteristic)
                                        collShowResult_3d.Add(curCalcResult_qd.Copy, collGetZS_new.Item(n + 1))
                                    End If
                                Next
                            End If

                            AddResult(collCalc, collCalc_QZ, collShowResult_3d, collShowResult_qd_3d, tmpstring)
                        End If
                    Case "#FormWork2"
                        If IsQDDERule Then
                            Dim NullZM As ArrayList = Nothing
                            Dim NullZD As ArrayList = Nothing
                            ' Sharing here compares the up-area mode, not the down-area mode, and
                            ' does not compare thresholds. This matches what CalcQZRectCGVol
                            ' takes: the up-area, side-area and volume methods, ccbGraphic and
                            ' boardPly.
                            If GetUserDefineRule(curtype, tmpstring, NullZM, NullZD) AndAlso zcHeight = zcHeightQD AndAlso
                                curcalcMethod_area1D.mode = MethodUpArea_qd.mode AndAlso curcalcMethod_area3D.mode = curcalcMethod_area3D_qd.mode AndAlso curcalcMethod_cubage.mode = MethodSUM_qd.mode Then
                                CalcQZRectCGVol(curEle, curSolid, xVal, yVal, zcHeight, NullZM, curcalcMethod_area1D, curcalcMethod_area3D, curcalcMethod_cubage, ccbGraphic, boardPly, curCalcResult, tmpstring, characteristic)
                                collCalc.Add(curCalcResult, tmpstring)
                                collCalc_QZ.Add(curCalcResult, tmpstring)
                            Else
                                CalcQZRectCGVol(curEle, curSolid, xVal, yVal, zcHeight, NullZM, curcalcMethod_area1D, curcalcMethod_area3D, curcalcMethod_cubage, ccbGraphic, boardPly, curCalcResult, tmpstring, characteristic)
                                CalcQZRectCGVol(curEle, curSolid, xVal, yVal, zcHeightQD, NullZD, MethodUpArea_qd, curcalcMethod_area3D_qd, MethodSUM_qd, ccbGraphic, boardPly, curCalcResult_qd, tmpstring, characteristic)
                                collCalc.Add(curCalcResult, tmpstring)
                                collCalc_QZ.Add(curCalcResult_qd, tmpstring)
                            End If
                        End If
                    ' An item name without a case clears curValue's formula and result and adds
                    ' nothing to either collection.
                    Case Else
                        curValue.formula = ""
                        curValue.result = 0
                End Select
            End If
        Next
        ' Summaries run only under IsQDDERule. Each collection is first reduced in its own mode,
        ' then GetQDResult takes both, and GetEnterpriseResult runs last on the QD collection.
        If IsQDDERule Then
            GetItemResult(collCalc, BaseGraphy.Mode.ZDYDE) '汇总ITEM节点
            GetItemResult(collCalc_QZ, BaseGraphy.Mode.ZDYQD) '汇总ITEM节点
            GetQDResult(collCalc, collCalc_QZ)
            GetEnterpriseResult(collCalc_QZ)
        End If

    End Sub


End Class
