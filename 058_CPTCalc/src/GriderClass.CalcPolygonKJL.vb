' Computes the quantity results of one girder element for each component name that is both listed
' for its class and applied, producing one collection per rule side, zdyResultList and
' qdyResultList. It first measures the element once: solid volume, incline angle from the girder
' factor, and section areas and mould lengths along one of two geometry paths. It also reads the
' scaled threshold bounds and calculation modes that both sides need. A characteristic string is
' assembled before the loop because each CalcResult copies it when created. Inside the loop a
' Select Case on the component name picks the calculation, and when both sides' inputs agree one
' computation serves both; under isQDDERule the two collections are then resolved by the item, QD
' and enterprise result calls.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Structure
Imports System.Math
Imports Autodesk.Revit.UI.Selection
Imports ElevationLib
Imports CadLib
Imports GraphicsMathLib
Imports CptLib
Imports Autodesk.Revit
Imports ComponentLib
Imports ComponentProper
Imports BaseControlLib
Imports CommonLib
Imports LockClass
Imports RevitGeometryLib
Imports RevitTranCxSolid
Imports RevitCXConversionLib
Imports RevitEWDrawConversionLib
Imports RevitLib
Imports System.Runtime.InteropServices
Imports UIFrameworkServices

Partial Public Class GriderClass
    Inherits BaseGraphy

    '加腋面积
    Private Sub CalcPolygonKJL()
        ' LGirderXS is the girder factor from GetGirderXS. It drives the angle below and is passed
        ' on to GetGirderThickestBoard and CalcPolygonGirderCGModule, so a change here moves every
        ' slope-dependent result.
        Dim LGirderXS As Double
        LGirderXS = GetGirderXS(Me.CurGraphy, curEle) '获取梁的加腋系数
        Call Me.IsGirderBaseOnFace(Me.CurGraphy)

        Dim GirderStartArea As Double = 0, GirderEndArea As Double = 0, GirderArea2 As Double = 0, gdArea As Double = 0

        Dim LGirderAngleValue As Double
        ' The factor is treated as the reciprocal of the cosine of the incline: Acos(1 /
        ' LGirderXS) in radians, times 180 / PI for degrees. A factor of 1 gives 0°, and a factor
        ' of 2 gives Acos(0.5) = 60°. .NET's Acos returns NaN for arguments outside -1..1. The
        ' degree value is written into the characteristic and handed to every
        ' GetBigBiasInstanceRemark call.
        LGirderAngleValue = Acos(1 / LGirderXS) * 180 / PI        '计算梁的倾角

        Dim girderVol As Double
        ' The Medium detail-level solid is fetched once and reused, for the volume here and for
        ' GetPolygonGirderMBLength2 or GetPolygonGirderMBLength3 on the mid-line path.
        Dim girderSolid As DB.Solid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
        ' Revit solids report volume in cubic feet, and multiplying by 304.8 three times
        ' (millimetres per foot) gives cubic millimetres; 1 ft³ becomes about 28,316,847.
        ' girderVol keeps that unit and is passed to each CalcPolygonKjlVol and
        ' CalcPolygonKjlcgVol call.
        girderVol = girderSolid.Volume * 304.8 * 304.8 * 304.8 '转换成立方毫米的体积

        '求取梁的底部面积以及高度
        Dim girderbottomHeight As Double = 0

        ' board may be Nothing; the Ds(24070) case checks for that before calling
        ' CalcPolygonTopArea.
        Dim board As CadLib.GraphicsBlock = GetBoardBottomAreaObj(curEle)

        Dim maxHeight As Double
        ' GetGirderThickestBoard combines the factor, the board and colFloor into the height used
        ' as maxHeight, and also fills girderbottomHeight.
        maxHeight = GetGirderThickestBoard(curEle, LGirderXS, board, colFloor, girderbottomHeight)
        ' Rounding to four decimals, with midpoints away from zero, keeps the later maxHeight <=
        ' bhWidth1 and maxHeight <= bhWidth2 tests from turning on floating-point noise.
        maxHeight = System.Math.Round(maxHeight, 4, MidpointRounding.AwayFromZero)

        ' Each threshold pair starts at Integer.MaxValue, so if GetConditionValue leaves a bound
        ' unset, '<=' tests against it pass and '>' tests fail. Throughout the loop the first
        ' value of each pair serves the result side and the second serves the resultQD side.
        Dim gbWidth1 As Double = Integer.MaxValue
        Dim gbWidth2 As Double = Integer.MaxValue
        Dim condition As String = Ds(23766)
        Call GetConditionValue(condition, gbWidth1, gbWidth2)

        Dim gbHeight1 As Double = Integer.MaxValue
        Dim gbHeight2 As Double = Integer.MaxValue
        Call GetConditionValue(condition, gbHeight1, gbHeight2)

        Dim bhWidth1 As Double = Integer.MaxValue
        Dim bhWidth2 As Double = Integer.MaxValue
        condition = Ds(23788)
        ' bhWidth bounds later limit maxHeight in the Ds(23980) and Ds(24010) cases and are
        ' forwarded to the area calculations.
        Call GetConditionValue(condition, bhWidth1, bhWidth2)

        Dim bhHeight1 As Double = Integer.MaxValue
        Dim bhHeight2 As Double = Integer.MaxValue
        condition = Ds(23806)
        ' bhHeight bounds are compared with the section area width * height in the cases below.
        Call GetConditionValue(condition, bhHeight1, bhHeight2)

        Dim IsBhWidthContain1 As Boolean = False
        Dim IsBhWidthContain2 As Boolean = False
        condition = ""
        ' GetSizeConditionValue sets the two contain flags from the girder's height and width. The
        ' flags are only forwarded to the area calculations and compared for equality when
        ' deciding whether one computation can serve both sides.
        Call GetSizeConditionValue(condition, height, width, IsBhWidthContain1, IsBhWidthContain2)


        ' Width and height bounds are scaled by 1000 and rounded to four decimals, so a bound of
        ' 0.3 becomes 300 before it is compared with zcHeight or zcHeightQD. Integer.MaxValue
        ' bounds stay far above any real height after scaling.
        gbWidth1 = Round(gbWidth1 * 1000, 4, MidpointRounding.AwayFromZero)
        gbWidth2 = Round(gbWidth2 * 1000, 4, MidpointRounding.AwayFromZero)
        gbHeight1 = Round(gbHeight1 * 1000, 4, MidpointRounding.AwayFromZero)
        gbHeight2 = Round(gbHeight2 * 1000, 4, MidpointRounding.AwayFromZero)

        bhWidth1 = Round(bhWidth1 * 1000, 4, MidpointRounding.AwayFromZero)
        bhWidth2 = Round(bhWidth2 * 1000, 4, MidpointRounding.AwayFromZero)
        ' bhHeight bounds are scaled by 1000 twice, the scale of an area, because the loop
        ' compares them with width * height. For example, 0.18 becomes 180000, which a 300 × 600
        ' section meets exactly under '<='.
        bhHeight1 = Round(bhHeight1 * 1000 * 1000, 4, MidpointRounding.AwayFromZero)
        bhHeight2 = Round(bhHeight2 * 1000 * 1000, 4, MidpointRounding.AwayFromZero)

        ' These outputs are filled by whichever mould-length method runs below. shortSide and
        ' mbBottomWidth are only passed to GetPolygonGirderMBLength, so on the mid-line path they
        ' reach the area calculations as 0.
        Dim shortSide As Double = 0, mbHeight As Double = 0, mbHeightArea As Collection = Nothing, mbHeightPf As DB.Face = Nothing, mbBottomWidth As Double = 0, mbHeightWidth As Double = 0

        ' plList and the face lists are filled by the geometry calls below and shared by every
        ' area calculation in the loop.
        Dim plList As New Collection
        Dim HuahList As New List(Of DB.Face)
        Dim bottomHuahList As New List(Of DB.Face)
        Dim HuahCurveList As New List(Of DB.Curve)
        Dim bottomHuahCurveList As New List(Of DB.Curve)

        ' The measured-section path runs only for a family instance whose location is a curve, and
        ' only when IsNotMidLineCpt is False. Any other element goes through the mid-line path,
        ' which derives curves from the element instead of reading section areas.
        If TypeOf curEle Is FamilyInstance AndAlso Not curEle.Location Is Nothing AndAlso
            TypeOf curEle.Location Is LocationCurve AndAlso (Not IsNotMidLineCpt) Then

            ' GetPolygonGirderLengthArea reads GirderStartArea, GirderEndArea and GirderArea2
            ' using leftPf and rightPf, and fills plList. These areas and gdArea stay 0 on the
            ' other path, so CalcPolygonKjlVol and the Ds(9284) formula then receive zeros.
            Call GetPolygonGirderLengthArea(PubModule.m_app, curEle, leftPf, rightPf, GirderStartArea, GirderEndArea, GirderArea2, plList)
            If IsRect Then
                gdArea = width * height
            Else
                ' A non-rectangular section uses the mean of the end area and GirderArea2, so
                ' 180000 and 200000 give 190000. A rectangle uses width * height directly, so 300
                ' × 600 gives 180000.
                gdArea = (GirderEndArea + GirderArea2) / 2
            End If
            ' IsMouldOfArea is set before the mould-length call on each path: False here and True
            ' on the mid-line path.
            Me.IsMouldOfArea = False
            Dim shortSideArea As Double = 0
            ' GetPolygonGirderMBLength fills shortSide, shortSideArea, the mould height with its
            ' area collection, face and widths, and both face lists.
            Call Me.GetPolygonGirderMBLength(PubModule.m_app, Me.curEle, shortSide, shortSideArea, mbHeight, mbHeightArea, mbHeightPf, mbBottomWidth, mbHeightWidth, HuahList, bottomHuahList)
        Else

            ' GetMidLine1 returns the curves that the length calculation of the Ds(9296)/Ds(8086)
            ' case uses, and fills bottomHuahCurveList as a second output.
            HuahCurveList = GetMidLine1(curEle, bottomHuahCurveList)
            Me.IsMouldOfArea = True
            ' When bottom curves exist, GetPolygonGirderMBLength2 works from them and the solid,
            ' and also receives plList. When there are none, GetPolygonGirderMBLength3 works from
            ' the solid alone and plList stays empty.
            If bottomHuahCurveList.Count > 0 Then
                Me.GetPolygonGirderMBLength2(curEle, girderSolid, bottomHuahCurveList,
                                            mbHeight, mbHeightArea, mbHeightPf,
                                            mbHeightWidth, HuahList, bottomHuahList, plList)

            Else
                Call Me.GetPolygonGirderMBLength3(Me.curEle, girderSolid,
                                            mbHeight, mbHeightArea, mbHeightPf,
                                            mbHeightWidth, HuahList, bottomHuahList)
            End If
        End If
        Dim yxList As New Collection, CGDCList As New Collection
        ' GetYXMouldIntersect fills yxList and CGDCList from this girder and colGirder. yxList
        ' goes to CalcGirderLen, the volume methods and the area methods other than
        ' CalcPolygonGirderCGModule and CalcPolygonTopArea, while CGDCList goes to those area
        ' methods only.
        Call GetYXMouldIntersect(curEle, colGirder, yxList, CGDCList)
        Dim girdersModuleinfo1 As New GirderModuleInfo
        Dim girderVolinfo1 As New GirderVolInfo

        Dim LGirderMaxVol As Double = 0

        Dim markValue As String
        ' markValue is the element's component class name read through Ds(4326), and it is the key
        ' that GetTQD works from.
        markValue = MemoryProperDataClass.GetComponentClassName(curEle, PubModule.m_doc, Ds(4326))
        Dim cptGrider As String = String.Empty

        Dim Kssize As Integer = -1, Jssize As Integer = -1

        Dim ljmj As String = ""
        ' GetTQD fills Kssize, Jssize, cptGrider and ljmj. Kssize and Jssize start at -1, so an
        ' unset size stays recognisable when they feed the characteristic and AddTQDRemark.
        Call GetTQD(curEle, markValue, Kssize, Jssize, cptGrider, ljmj)

        Dim isMsGirder As Boolean = IsMs(cptGrider)

        Dim IsBzc As Boolean = False

        ' ygz_heightList holds the component names for the current type that the loop walks.
        ' appliedCountList filters it, so a name missing from the applied list produces no result
        ' in either collection.
        Dim ygz_heightList As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        ' Both result collections are keyed by component name. A VB Collection raises an error on
        ' a duplicate key, so each name can be filed at most once per list.
        Dim zdyResultList As New Collection
        Dim qdyResultList As New Collection
        Dim appliedCountList As Collection = GetAppliedCountItem()

        ' curc3Name is the type key that every GetUserDefineRule call below uses.
        Dim curc3Name = MemoryProperDataClass.CurType

        ' Each rule is read twice: through GetMethodValue for the result side and through
        ' GetMethodQDValue for the resultQD side. The cases compare the .mode of each pair to
        ' decide whether one computation can serve both sides.
        Dim ljmjCgsFlo As CalcMethod = GetMethodValue(Ds(23828))
        Dim ljmjMbsHeightbottom As CalcMethod = GetMethodValue(Ds(23846))
        Dim ljmjMbsArea As CalcMethod = GetMethodValue(Ds(23864))
        Dim ljmjSdbbSLope As CalcMethod = GetMethodValue(Ds(23882))

        Dim ljmjCgsFloQD As CalcMethod = GetMethodQDValue(Ds(23828))
        Dim ljmjMbsHeightbottomQD As CalcMethod = GetMethodQDValue(Ds(23846))
        Dim ljmjMbsAreaQD As CalcMethod = GetMethodQDValue(Ds(23864))
        Dim ljmjSdbbSLopeQD As CalcMethod = GetMethodQDValue(Ds(23882))

        Dim characteristic = ""
        ' The characteristic string is built up by successive Add calls and must be complete
        ' before the loop, because each CalcResult copies it when created; text added later would
        ' not reach results already made.
        Call AddCharacteristic(curEle, characteristic)

        Call AddTQDCharacteristic(Kssize, Jssize, isMsGirder, ljmj, characteristic)

        '添加梁的类型
        Dim GirderType As String = RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), Ds(4556), PubModule.m_doc)
        ' The type value read through Ds(4556) is recorded under that same label.
        Call AddCharacteristic(Ds(4556), GirderType, characteristic)
        '添加梁与底板的夹角
        Call AddCharacteristic(Ds(10010), CStr(LGirderAngleValue), characteristic)
        '添加数据的形状
        If IsRect Then
            ' The shape entry records whether the section is rectangular, by choosing one of two
            ' labels.
            Call AddCharacteristic(Ds(20518), Ds(13368), characteristic)
        Else
            Call AddCharacteristic(Ds(20518), Ds(13384), characteristic)
        End If
        ' zcHeight is recorded divided by 1000, so 3600 becomes 3.6.
        Call AddCharacteristic(Ds(10018), CTDbl(Me.zcHeight / 1000), characteristic)

        Call AddAnnotation(curEle, characteristic)

        ' Under the Ds(15552) mode every threshold is reset to Integer.MaxValue after the scaling
        ' above, and both contain flags are cleared. In the cases below, each '<= bound' test then
        ' passes and each '> bound' test fails.
        If ljmjCgsFlo.mode = Ds(15552) Then  '不区分条件的算法，条件置最大值
            gbWidth1 = Integer.MaxValue
            gbWidth2 = Integer.MaxValue
            gbHeight1 = Integer.MaxValue
            gbHeight2 = Integer.MaxValue
            bhWidth1 = Integer.MaxValue
            bhWidth2 = Integer.MaxValue
            bhHeight1 = Integer.MaxValue
            bhHeight2 = Integer.MaxValue

            IsBhWidthContain1 = False
            IsBhWidthContain2 = False
        End If

        ' Each name is handled once. A name not in appliedCountList is skipped entirely and is not
        ' even given an empty result.
        For Each compName As String In ygz_heightList
            If appliedCountList.Contains(compName) Then

                ' HowZJList is created fresh for each component and is only read and filled by
                ' GetDedectionsCheckContent.
                Dim HowZJList As Collection = New Collection()

                ' result serves the default-rule list and resultQD the QD-rule list, and both
                ' start with the same characteristic and remark. The cases below decide whether
                ' one object serves both lists, whether result is copied onto resultQD, or whether
                ' each is computed on its own.
                Dim result = New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, compName)}
                Dim resultQD = New CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, compName)}

                Select Case compName
                    Case Ds(9296), Ds(8086) '清底
                        ' Without isQDDERule this case files nothing in either list.
                        If PubModule.isQDDERule Then
                            Dim iniMode As ArrayList = Nothing, qdMode As ArrayList = Nothing
                            ' When GetUserDefineRule returns True, one length calculation with
                            ' iniMode is made and the same object is filed in both lists, so a
                            ' later change to it through one list shows in the other. Otherwise
                            ' iniMode and qdMode are each computed into their own result.
                            If GetUserDefineRule(curc3Name, compName, iniMode, qdMode) Then
                                Call CalcGirderLen(HuahCurveList, iniMode, yxList, result, compName)
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(result, compName)
                            Else
                                Call CalcGirderLen(HuahCurveList, iniMode, yxList, result, compName)
                                Call CalcGirderLen(HuahCurveList, qdMode, yxList, resultQD, compName)
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)
                            End If
                        End If
                    Case Ds(9284) '降板模
                        ' GirderEndArea divided by 1000 twice forms both the formula text and the
                        ' numeric result, so 250000 becomes 0.25. This case runs whether or not
                        ' isQDDERule is set, and the same object is filed in both lists.
                        result.formula = Ds(10822) & CTDbl(GirderEndArea / 1000 / 1000)
                        result.result = GirderEndArea / 1000 / 1000
                        Call GetDedectionsCheckContent(curEle, HowZJList, MemoryProperDataClass.CurType, compName, result)

                        zdyResultList.Add(result, compName)

                        qdyResultList.Add(result, compName)
                    Case Ds(12002) '扣预埋件
                        Dim curVol As Double = 0
                        ' Fine-detail solids are walked one by one, and only those whose graphics
                        ' style is named Ds(12266) are summed. A style id that resolves to no
                        ' element gives Nothing and is skipped.
                        Dim typeSolids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
                        For Each typeSolid In typeSolids
                            Dim style = CType(PubModule.m_doc.GetElement(typeSolid.GraphicsStyleId), GraphicsStyle)
                            If style Is Nothing = False Then
                                If style.Name = Ds(12266) Then
                                    ' Each matching solid's cubic feet are converted to cubic
                                    ' millimetres with the same 304.8³ factor used for girderVol.
                                    curVol = curVol + typeSolid.Volume * 304.8 * 304.8 * 304.8
                                End If
                            End If
                        Next
                        ' The summed cubic millimetres are divided by 1000 three times, so
                        ' 2,000,000 gives 0.002. With no matching solid the formula and result are
                        ' 0.
                        result.formula = CTDbl(curVol / 1000 / 1000 / 1000)
                        result.result = curVol / 1000 / 1000 / 1000
                        Call GetDedectionsCheckContent(curEle, HowZJList, MemoryProperDataClass.CurType, compName, result)
                        zdyResultList.Add(result, compName)

                        qdyResultList.Add(result, compName)
                    Case Ds(13238) '梁底面积
                        ' AddTQDRemark writes into both results first, so its text ends up after
                        ' remark1 and remark2, which are prepended later.
                        Call AddTQDRemark(Kssize, Jssize, isMsGirder, ljmj, result, resultQD)

                        Dim bzmc As String = Ds(24096)
                        Dim remark As String = ""
                        If PubModule.isQDDERule Then
                            Dim iniMode As ArrayList = Nothing, qdMode As ArrayList = Nothing
                            Dim remark1 As String = "", remark2 As String = ""
                            ' GetBigBiasInstanceRemark uses the floor parameters' two
                            ' calcCondition values and the angle to produce remark1 for the result
                            ' side and remark2 for the resultQD side.
                            Me.GetBigBiasInstanceRemark(bzmc, remark, Me.floorParam.calcCondition, Me.floorParam.calcConditionQD, LGirderAngleValue, remark1, remark2)
                            ' One computation serves both sides only when the user rule call
                            ' returns True and the two heights are equal. zcHeight is then passed,
                            ' and result's check content, formula and result are copied onto
                            ' resultQD.
                            If GetUserDefineRule(curc3Name, compName, iniMode, qdMode) AndAlso Me.zcHeight = Me.zcHeightQD Then
                                Call Me.CalcPolygonKjlVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeight, iniMode, yxList, result, compName)
                                resultQD.col3DCheckAddContent = result.col3DCheckAddContent
                                resultQD.col3DCheckDedContent = result.col3DCheckDedContent
                                ' resultQD.remark is taken from result.remark before remark1 is
                                ' prepended. Reversing these two lines would put remark1 into the
                                ' QD remark as well.
                                resultQD.remark = remark2 + result.remark
                                result.remark = remark1 + result.remark
                                resultQD.formula = result.formula
                                resultQD.result = result.result

                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)

                            Else
                                ' Here each side is computed with its own height and mode list,
                                ' and each remark gets its own prefix afterwards.
                                Call Me.CalcPolygonKjlVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeight, iniMode, yxList, result, compName)
                                Call Me.CalcPolygonKjlVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeightQD, qdMode, yxList, resultQD, compName)
                                resultQD.remark = remark2 + resultQD.remark
                                result.remark = remark1 + result.remark
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)
                            End If
                        Else
                            ' Without isQDDERule only the default list gets this component, after
                            ' the deduction check.
                            Call GetDedectionsCheckContent(curEle, HowZJList, MemoryProperDataClass.CurType, compName, result)
                            zdyResultList.Add(result, compName)
                        End If
                    Case Ds(13262) '梁体积

                        Dim bzmc As String = Ds(24114)
                        Dim remark As String = ""
                        ' With isGirderAmountByHeight set, a height above PubModule.CGCondition
                        ' adds a note with that height to the remark. The two sides are tested
                        ' separately: with zcHeight 4000, zcHeightQD 3000 and CGCondition 3600,
                        ' only result gets the note.
                        If Me.isGirderAmountByHeight Then
                            If Me.zcHeight > PubModule.CGCondition Then result.remark = result.remark & Ds(11614) & CTDbl(Me.zcHeight) & Ds(11628)
                        End If
                        If Me.isGirderAmountByHeight Then
                            If Me.zcHeightQD > PubModule.CGCondition Then resultQD.remark = resultQD.remark & Ds(11614) & CTDbl(Me.zcHeightQD) & Ds(11628)
                        End If

                        If PubModule.isQDDERule Then
                            Dim iniMode As ArrayList = Nothing, qdMode As ArrayList = Nothing
                            Dim remark1 As String = "", remark2 As String = ""
                            Me.GetBigBiasInstanceRemark(bzmc, remark, Me.floorParam.calcCondition, Me.floorParam.calcConditionQD, LGirderAngleValue, remark1, remark2)
                            ' The shared path also needs equal bhHeight bounds, because the volume
                            ' is only computed when the height is at most PubModule.GDCGCondition
                            ' and width * height is at most bhHeight1. If either test fails,
                            ' result is still filed and copied with the formula and result it
                            ' started with.
                            If GetUserDefineRule(curc3Name, compName, iniMode, qdMode) AndAlso Me.zcHeight = Me.zcHeightQD AndAlso bhHeight1 = bhHeight2 Then
                                If Me.zcHeight <= PubModule.GDCGCondition AndAlso width * height <= bhHeight1 Then
                                    Call Me.CalcPolygonKjlVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeight, iniMode, yxList, result, compName)
                                End If

                                resultQD.col3DCheckAddContent = result.col3DCheckAddContent
                                resultQD.col3DCheckDedContent = result.col3DCheckDedContent
                                resultQD.remark = remark2 + result.remark
                                result.remark = remark1 + result.remark
                                resultQD.formula = result.formula
                                resultQD.result = result.result

                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)
                            Else
                                If Me.zcHeight <= PubModule.GDCGCondition AndAlso width * height <= bhHeight1 Then
                                    Call Me.CalcPolygonKjlVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeight, iniMode, yxList, result, compName)
                                End If

                                ' Each side checks its own height and area bound. A 300 × 600
                                ' section (180000) with bhHeight2 = 150000 leaves resultQD
                                ' uncomputed, while result may still be computed.
                                If Me.zcHeightQD <= PubModule.GDCGCondition AndAlso width * height <= bhHeight2 Then
                                    Call Me.CalcPolygonKjlVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeightQD, qdMode, yxList, resultQD, compName)
                                End If

                                resultQD.remark = remark2 + resultQD.remark
                                result.remark = remark1 + result.remark
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)
                            End If
                        Else
                            Call GetDedectionsCheckContent(curEle, HowZJList, MemoryProperDataClass.CurType, compName, result)
                            zdyResultList.Add(result, compName)
                        End If
                    Case Ds(23920)

                        Dim isQDObb As Boolean = False
                        ' This case only calculates for an arc mid-line. For any other mid-line
                        ' the deduction check runs and AddResult files the result.
                        If TypeOf Me.GriderMidLine Is CadLib.ArcBlock AndAlso Me.GriderMidLine IsNot Nothing Then
                            isQDObb = True
                        End If
                        If Not isQDObb Then
                            Call GetDedectionsCheckContent(curEle, HowZJList, MemoryProperDataClass.CurType, compName, result)
                            AddResult(zdyResultList, qdyResultList, result, compName)
                            Continue For
                        End If

                        Dim bzmc As String = Ds(24114)
                        Dim remark As String = ""
                        If Me.isGirderAmountByHeight Then
                            If Me.zcHeight > PubModule.CGCondition Then result.remark = result.remark & Ds(11614) & CTDbl(Me.zcHeight) & Ds(11628)
                        End If
                        If Me.isGirderAmountByHeight Then
                            If Me.zcHeightQD > PubModule.CGCondition Then resultQD.remark = resultQD.remark & Ds(11614) & CTDbl(Me.zcHeightQD) & Ds(11628)
                        End If
                        Dim iniMode As ArrayList = Nothing, qdMode As ArrayList = Nothing
                        Dim remark1 As String = "", remark2 As String = ""
                        Me.GetBigBiasInstanceRemark(bzmc, remark, Me.floorParam.calcCondition, Me.floorParam.calcConditionQD, LGirderAngleValue, remark1, remark2)
                        ' The sharing test matches the Ds(13238) case: a True user rule and equal
                        ' heights.
                        If GetUserDefineRule(curc3Name, compName, iniMode, qdMode) AndAlso Me.zcHeight = Me.zcHeightQD Then
                            Call Me.CalcPolygonKjlVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeight, iniMode, yxList, result, compName)
                            resultQD.col3DCheckAddContent = result.col3DCheckAddContent
                            resultQD.col3DCheckDedContent = result.col3DCheckDedContent
                            resultQD.remark = remark2 + result.remark
                            result.remark = remark1 + result.remark
                            resultQD.formula = result.formula
                            resultQD.result = result.result
                            zdyResultList.Add(result, compName)
                            qdyResultList.Add(resultQD, compName)
                        Else
                            Call Me.CalcPolygonKjlVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeight, iniMode, yxList, result, compName)
                            Call Me.CalcPolygonKjlVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeightQD, qdMode, yxList, resultQD, compName)
                            resultQD.remark = remark2 + resultQD.remark
                            result.remark = remark1 + result.remark
                            zdyResultList.Add(result, compName)
                            qdyResultList.Add(resultQD, compName)
                        End If
                    Case Ds(23904)
                        Dim bzmc As String = Ds(24114)
                        Dim remark As String = ""
                        If Me.isGirderAmountByHeight Then
                            If Me.zcHeight > PubModule.CGCondition Then result.remark = result.remark & Ds(11614) & CTDbl(Me.zcHeight) & Ds(11628)
                        End If
                        If Me.isGirderAmountByHeight Then
                            If Me.zcHeightQD > PubModule.CGCondition Then resultQD.remark = resultQD.remark & Ds(11614) & CTDbl(Me.zcHeightQD) & Ds(11628)
                        End If
                        Dim iniMode As ArrayList = Nothing, qdMode As ArrayList = Nothing
                        Dim remark1 As String = "", remark2 As String = ""
                        Me.GetBigBiasInstanceRemark(bzmc, remark, Me.floorParam.calcCondition, Me.floorParam.calcConditionQD, LGirderAngleValue, remark1, remark2)
                        ' This case reverses the volume test of Ds(13262): the volume is computed
                        ' when the height exceeds gbWidth1 or the section exceeds bhHeight1.
                        ' Sharing therefore needs equal gbWidth and bhHeight bounds as well as
                        ' equal heights.
                        If GetUserDefineRule(curc3Name, compName, iniMode, qdMode) AndAlso gbWidth1 = gbWidth2 AndAlso Me.zcHeight = Me.zcHeightQD AndAlso bhHeight1 = bhHeight2 Then
                            If Me.zcHeight > gbWidth1 OrElse width * height > bhHeight1 Then
                                Call Me.CalcPolygonKjlVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeight, iniMode, yxList, result, compName)
                            End If
                            resultQD.col3DCheckAddContent = result.col3DCheckAddContent
                            resultQD.col3DCheckDedContent = result.col3DCheckDedContent
                            resultQD.remark = remark2 + result.remark
                            result.remark = remark1 + result.remark
                            resultQD.formula = result.formula
                            resultQD.result = result.result
                            zdyResultList.Add(result, compName)
                            qdyResultList.Add(resultQD, compName)
                        Else
                            ' With zcHeight 1200 and gbWidth1 1000 the volume is computed even if
                            ' the section stays under bhHeight1.
                            If Me.zcHeight > gbWidth1 OrElse width * height > bhHeight1 Then
                                Call Me.CalcPolygonKjlVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeight, iniMode, yxList, result, compName)
                            End If
                            If Me.zcHeightQD > gbWidth2 OrElse width * height > bhHeight2 Then
                                Call Me.CalcPolygonKjlVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeightQD, qdMode, yxList, resultQD, compName)
                            End If
                            resultQD.remark = remark2 + resultQD.remark
                            result.remark = remark1 + result.remark
                            zdyResultList.Add(result, compName)
                            qdyResultList.Add(resultQD, compName)
                        End If
                    Case Ds(23128)
                        Dim bzmc As String = Ds(24114)
                        Dim remark As String = ""
                        If Me.isGirderAmountByHeight Then
                            If Me.zcHeight > PubModule.CGCondition Then result.remark = result.remark & Ds(11614) & CTDbl(Me.zcHeight) & Ds(11628)
                        End If
                        If Me.isGirderAmountByHeight Then
                            If Me.zcHeightQD > PubModule.CGCondition Then resultQD.remark = resultQD.remark & Ds(11614) & CTDbl(Me.zcHeightQD) & Ds(11628)
                        End If
                        Dim iniMode As ArrayList = Nothing, qdMode As ArrayList = Nothing
                        Dim remark1 As String = "", remark2 As String = ""
                        Me.GetBigBiasInstanceRemark(bzmc, remark, Me.floorParam.calcCondition, Me.floorParam.calcConditionQD, LGirderAngleValue, remark1, remark2)
                        ' Sharing needs every input of the tests below to match between the sides:
                        ' the heights, the gbWidth, gbHeight and bhHeight bounds, and the
                        ' ljmjMbsHeightbottom modes.
                        If GetUserDefineRule(curc3Name, compName, iniMode, qdMode) AndAlso Me.zcHeight = Me.zcHeightQD AndAlso gbWidth1 = gbWidth2 AndAlso gbHeight1 = gbHeight2 AndAlso bhHeight1 = bhHeight2 AndAlso ljmjMbsHeightbottom.mode = ljmjMbsHeightbottomQD.mode Then
                            ' The volume is computed only if the height-bottom mode is not
                            ' Ds(11608) and the height exceeds gbHeight1, and then only if the
                            ' height also exceeds gbWidth1 or the section exceeds bhHeight1.
                            If ljmjMbsHeightbottom.mode <> Ds(11608) AndAlso Me.zcHeight > gbHeight1 Then
                                If Me.zcHeight > gbWidth1 OrElse width * height > bhHeight1 Then
                                    Call Me.CalcPolygonKjlVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeight, iniMode, yxList, result, compName)
                                End If
                            End If

                            Dim Zcount As Integer = 0
                            ' When PubModule.ZJCCondition is above 0, GetAddfloor derives Zcount
                            ' from zcHeight, CGCondition, ZJCCondition and the slope mode. Its
                            ' text goes into the remark and the count into the characteristic, and
                            ' resultQD receives the remark, formula and result through the copy
                            ' below.
                            If PubModule.ZJCCondition > 0 Then
                                result.remark = result.remark & GetAddfloor(Me.zcHeight, CInt(PubModule.CGCondition), PubModule.ZJCCondition, ljmjSdbbSLope.mode, Zcount) & Ds(4626)
                                result.characteristic = characteristic & Ds(11392) & Zcount & Ds(4646)
                            End If

                            ' Under the Ds(7274) mode the formula is wrapped and the result
                            ' multiplied by Zcount. When ZJCCondition is not above 0, Zcount stays
                            ' 0, so the result becomes 0.
                            If ljmjCgsFlo.mode = Ds(7274) Then
                                result.formula = Ds(8052) & result.formula & Ds(11406) & Zcount

                                result.result *= Zcount
                            End If

                            resultQD.col3DCheckAddContent = result.col3DCheckAddContent
                            resultQD.col3DCheckDedContent = result.col3DCheckDedContent
                            resultQD.remark = remark2 + result.remark
                            result.remark = remark1 + result.remark
                            resultQD.formula = result.formula
                            resultQD.result = result.result
                            zdyResultList.Add(result, compName)
                            qdyResultList.Add(resultQD, compName)
                        Else
                            If ljmjMbsHeightbottom.mode <> Ds(11608) AndAlso Me.zcHeight > gbHeight1 Then
                                If Me.zcHeight > gbWidth1 OrElse width * height > bhHeight1 Then
                                    Call Me.CalcPolygonKjlVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeight, iniMode, yxList, result, compName)
                                End If
                            End If

                            If ljmjMbsHeightbottomQD.mode <> Ds(11608) AndAlso Me.zcHeightQD > gbHeight2 Then
                                If Me.zcHeightQD > gbWidth2 OrElse width * height > bhHeight2 Then
                                    Call Me.CalcPolygonKjlVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeightQD, qdMode, yxList, resultQD, compName)
                                End If
                            End If


                            ' On this separate path, Zcount and the Ds(7274) multiplication are
                            ' applied to result only.
                            Dim Zcount As Integer = 0
                            If PubModule.ZJCCondition > 0 Then
                                result.remark = result.remark & GetAddfloor(Me.zcHeight, CInt(PubModule.CGCondition), PubModule.ZJCCondition, ljmjSdbbSLope.mode, Zcount) & Ds(4626)
                                result.characteristic = characteristic & Ds(11392) & Zcount & Ds(4646)
                            End If

                            If ljmjCgsFlo.mode = Ds(7274) Then
                                result.formula = Ds(8052) & result.formula & Ds(11406) & Zcount

                                result.result *= Zcount
                            End If

                            ' When the two sides are computed separately, resultQD keeps the 3D
                            ' check content from its own calculation.
                            resultQD.remark = remark2 + resultQD.remark
                            result.remark = remark1 + result.remark
                            zdyResultList.Add(result, compName)
                            qdyResultList.Add(resultQD, compName)
                        End If
                    Case Ds(23938)

                        If PubModule.isQDDERule Then
                            Dim iniMode As ArrayList = Nothing, qdMode As ArrayList = Nothing
                            ' The shared path also needs equal ljmjMbsArea, ljmjSdbbSLope and
                            ' ljmjCgsFlo modes, because CalcPolygonKjlcgVol receives the slope and
                            ' floor modes. The same object then goes into both lists.
                            If GetUserDefineRule(curc3Name, compName, iniMode, qdMode) AndAlso Me.zcHeight = Me.zcHeightQD AndAlso ljmjMbsArea.mode = ljmjMbsAreaQD.mode AndAlso ljmjSdbbSLope.mode = ljmjSdbbSLopeQD.mode AndAlso ljmjCgsFlo.mode = ljmjCgsFloQD.mode Then
                                ' Calculation runs only for a height above PubModule.CGCondition,
                                ' with IsBzc False and a ljmjMbsArea mode other than Ds(11608).
                                ' Otherwise the uncomputed result is still filed.
                                If Me.zcHeight > PubModule.CGCondition AndAlso Not IsBzc AndAlso ljmjMbsArea.mode <> Ds(11608) Then
                                    Call CalcPolygonKjlcgVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeight, iniMode, yxList, ljmjSdbbSLope, ljmjCgsFlo, result, compName, characteristic)
                                End If

                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(result, compName)
                            Else
                                If Me.zcHeight > PubModule.CGCondition AndAlso Not IsBzc AndAlso ljmjMbsArea.mode <> Ds(11608) Then
                                    Call CalcPolygonKjlcgVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeight, iniMode, yxList, ljmjSdbbSLope, ljmjCgsFlo, result, compName, characteristic)
                                End If
                                If Me.zcHeightQD > PubModule.CGCondition AndAlso Not IsBzc AndAlso ljmjMbsAreaQD.mode <> Ds(11608) Then
                                    Call CalcPolygonKjlcgVol(girderVol, GirderEndArea, GirderArea2, GirderStartArea, IsBzc, Me.zcHeightQD, qdMode, yxList, ljmjSdbbSLopeQD, ljmjCgsFloQD, resultQD, compName, characteristic)
                                End If

                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)
                            End If
                        End If
                    Case Ds(12238)
                        If PubModule.isQDDERule Then
                            Dim iniMode As ArrayList = Nothing, qdMode As ArrayList = Nothing
                            ' Sharing needs equal heights, equal gbWidth, bhWidth and bhHeight
                            ' bounds, and equal contain flags, because each of them is an argument
                            ' of CalcPolygonKjlGDMBZC.
                            If GetUserDefineRule(curc3Name, compName, iniMode, qdMode) AndAlso Me.zcHeight = Me.zcHeightQD AndAlso gbWidth1 = gbWidth2 AndAlso bhWidth1 = bhWidth2 AndAlso bhHeight1 = bhHeight2 AndAlso IsBhWidthContain1 = IsBhWidthContain2 Then
                                Call CalcPolygonKjlGDMBZC(plList, HuahList, mbHeightPf,
                                                               GirderStartArea, gdArea,
                                                               mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol,
                                                               IsBzc, Me.zcHeight,
                                                               gbWidth1, bhWidth1, bhHeight1,
                                                                iniMode, yxList, CGDCList, result, compName, IsBhWidthContain1)

                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(result, compName)
                            Else
                                Call CalcPolygonKjlGDMBZC(plList, HuahList, mbHeightPf,
                                                               GirderStartArea, gdArea,
                                                               mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol,
                                                               IsBzc, Me.zcHeight,
                                                               gbWidth1, bhWidth1, bhHeight1,
                                                                iniMode, yxList, CGDCList, result, compName, IsBhWidthContain1)

                                ' The QD side passes its own height, second-side bounds, qdMode
                                ' and IsBhWidthContain2 into resultQD.
                                Call CalcPolygonKjlGDMBZC(plList, HuahList, mbHeightPf,
                                                               GirderStartArea, gdArea,
                                                               mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol,
                                                               IsBzc, Me.zcHeightQD,
                                                               gbWidth2, bhWidth2, bhHeight2,
                                                               qdMode, yxList, CGDCList, resultQD, compName, IsBhWidthContain2)
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)
                            End If
                        End If
                    Case Ds(23952), Ds(13286)    '扣截面
                        Dim bzmc As String = Ds(24114)
                        Dim remark As String = ""
                        If PubModule.isQDDERule Then
                            Dim iniMode As ArrayList = Nothing, qdMode As ArrayList = Nothing
                            Dim remark1 As String = "", remark2 As String = ""
                            Me.GetBigBiasInstanceRemark(bzmc, remark, Me.floorParam.calcCondition, Me.floorParam.calcConditionQD, LGirderAngleValue, remark1, remark2)
                            ' The sharing test matches the GDMBZC case. CalcPolygonKjlArea also
                            ' takes the mould-height area collection, and its last argument is
                            ' False on both sides.
                            If GetUserDefineRule(curc3Name, compName, iniMode, qdMode) AndAlso Me.zcHeight = Me.zcHeightQD AndAlso gbWidth1 = gbWidth2 AndAlso bhWidth1 = bhWidth2 AndAlso bhHeight1 = bhHeight2 AndAlso IsBhWidthContain1 = IsBhWidthContain2 Then
                                Call CalcPolygonKjlArea(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol, IsBzc, Me.zcHeight, iniMode, yxList, CGDCList, result, compName, bhHeight1, bhWidth1, gbWidth1, IsBhWidthContain1, False)
                                resultQD.col3DCheckAddContent = result.col3DCheckAddContent
                                resultQD.col3DCheckDedContent = result.col3DCheckDedContent
                                resultQD.remark = remark2 + result.remark
                                result.remark = remark1 + result.remark
                                resultQD.formula = result.formula
                                resultQD.result = result.result
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)
                            Else
                                Call CalcPolygonKjlArea(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol, IsBzc, Me.zcHeight, iniMode, yxList, CGDCList, result, compName, bhHeight1, bhWidth1, gbWidth1, IsBhWidthContain1, False)
                                Call CalcPolygonKjlArea(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol, IsBzc, Me.zcHeightQD, qdMode, yxList, CGDCList, resultQD, compName, bhHeight2, bhWidth2, gbWidth2, IsBhWidthContain2, False)
                                resultQD.remark = remark2 + resultQD.remark
                                result.remark = remark1 + result.remark
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)
                            End If
                        Else
                            ' Without isQDDERule only the default list gets the unfilled result.
                            zdyResultList.Add(result, compName)
                        End If
                    Case Ds(23962)
                        ' Unless the current rule name contains Ds(12318), a PubModule.CGCondition
                        ' of 0 skips the calculation. The deduction check runs and the same result
                        ' is filed in both lists.
                        If Not PubModule.curCalcRuleName.Contains(Ds(12318)) AndAlso PubModule.CGCondition = 0 Then
                            Call GetDedectionsCheckContent(curEle, HowZJList, MemoryProperDataClass.CurType, compName, result)
                            zdyResultList.Add(result, compName)
                            qdyResultList.Add(result, compName)
                            Continue For
                        End If
                        Dim bzmc As String = Ds(24114)
                        Dim remark As String = ""
                        If PubModule.isQDDERule Then
                            Dim iniMode As ArrayList = Nothing, qdMode As ArrayList = Nothing
                            Dim remark1 As String = "", remark2 As String = ""
                            Me.GetBigBiasInstanceRemark(bzmc, remark, Me.floorParam.calcCondition, Me.floorParam.calcConditionQD, LGirderAngleValue, remark1, remark2)
                            ' CalcPolygonKjlCGArea takes the height-bottom, slope and floor modes
                            ' plus the characteristic. All three mode pairs must therefore match,
                            ' along with the bounds and flags, before one call serves both sides.
                            If GetUserDefineRule(curc3Name, compName, iniMode, qdMode) AndAlso Me.zcHeight = Me.zcHeightQD AndAlso ljmjMbsHeightbottom.mode = ljmjMbsHeightbottomQD.mode AndAlso ljmjSdbbSLope.mode = ljmjSdbbSLopeQD.mode AndAlso ljmjCgsFlo.mode = ljmjCgsFloQD.mode AndAlso gbWidth1 = gbWidth2 AndAlso bhWidth1 = bhWidth2 AndAlso bhHeight1 = bhHeight2 AndAlso IsBhWidthContain1 = IsBhWidthContain2 Then
                                Call CalcPolygonKjlCGArea(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol, Me.zcHeight, iniMode, yxList, CGDCList, ljmjMbsHeightbottom, ljmjSdbbSLope, ljmjCgsFlo, result, compName, gbWidth1, bhWidth1, bhHeight1, IsBhWidthContain1, characteristic, False)
                                resultQD.col3DCheckAddContent = result.col3DCheckAddContent
                                resultQD.col3DCheckDedContent = result.col3DCheckDedContent
                                resultQD.remark = remark2 + result.remark
                                result.remark = remark1 + result.remark
                                resultQD.formula = result.formula
                                resultQD.result = result.result
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)
                            Else
                                Call CalcPolygonKjlCGArea(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol, Me.zcHeight, iniMode, yxList, CGDCList, ljmjMbsHeightbottom, ljmjSdbbSLope, ljmjCgsFlo, result, compName, gbWidth1, bhWidth1, bhHeight1, IsBhWidthContain1, characteristic, False)
                                Call CalcPolygonKjlCGArea(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol, Me.zcHeightQD, qdMode, yxList, CGDCList, ljmjMbsHeightbottomQD, ljmjSdbbSLopeQD, ljmjCgsFloQD, resultQD, compName, gbWidth2, bhWidth2, bhHeight2, IsBhWidthContain2, characteristic, False)
                                resultQD.remark = remark2 + resultQD.remark
                                result.remark = remark1 + result.remark
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)
                            End If
                        Else
                            zdyResultList.Add(result, compName)
                        End If
                    Case Ds(23980)
                        ' gzWidthResult and gbWidthResult collect one CalcResult per item key.
                        ' Each whole collection, not a single result, is filed under the component
                        ' name.
                        Dim gbWidthResult As Collection = New Collection, gzWidthResult As Collection = New Collection
                        If Not PubModule.curCalcRuleName.Contains(Ds(12318)) AndAlso PubModule.CGCondition = 0 Then
                            Call GetDedectionsCheckContent(curEle, HowZJList, MemoryProperDataClass.CurType, compName, result)
                            AddResult(zdyResultList, qdyResultList, result, compName)
                            Continue For
                        End If
                        Dim bzmc As String = Ds(24114)
                        Dim remark As String = ""
                        If PubModule.isQDDERule Then
                            Dim iniModeItemValue As Collection = Nothing, qdModeItemValue As Collection = Nothing
                            ' For the Ds(10018) item, GetItemAddValue returns a flat Collection
                            ' per side. In each, odd positions hold a height value and the
                            ' following even position holds the key for the result at that height.
                            Call GetItemAddValue(MemoryProperDataClass.CurType, compName, Ds(10018), iniModeItemValue, qdModeItemValue)
                            Dim pf1 As ArrayList = Nothing, pf2 As ArrayList = Nothing
                            ' Here result.remark and resultQD.remark are passed directly as the
                            ' last two arguments, instead of separate remark strings that are
                            ' prepended later.
                            Me.GetBigBiasInstanceRemark(bzmc, remark, Me.floorParam.calcCondition, Me.floorParam.calcConditionQD, LGirderAngleValue, result.remark, resultQD.remark)
                            If GetUserDefineRule(curc3Name, compName, pf1, pf2) _
                                                                        AndAlso Me.zcHeight = Me.zcHeightQD AndAlso ljmjMbsHeightbottom.mode = ljmjMbsHeightbottomQD.mode AndAlso _
                                                                        ljmjCgsFlo.mode = ljmjCgsFloQD.mode AndAlso ljmjSdbbSLope.mode = ljmjSdbbSLopeQD.mode AndAlso gbWidth1 = gbWidth2 AndAlso _
                                                                        bhWidth1 = bhWidth2 AndAlso bhHeight1 = bhHeight2 Then
                                ' ColResultList caches computed results by height value. On this
                                ' shared path the QD pass reads the same cache, so a height
                                ' already computed for the first side is copied instead of
                                ' recomputed.
                                Dim ColResultList As New Collection
                                If iniModeItemValue.Count > 0 Then
                                    ' ij runs 1, 3, 5 and so on over the one-based Collection, and
                                    ' ij + 1 is read on every step, so the list must hold complete
                                    ' pairs.
                                    For ij As Integer = 1 To iniModeItemValue.Count Step 2
                                        If ColResultList.Contains(CType(iniModeItemValue(ij), String)) Then
                                            ' On a cache hit the stored result is copied and that
                                            ' copy is filed under the pair's key. The extra Copy
                                            ' keeps later changes from reaching the cached entry.
                                            resultQD = ColResultList(iniModeItemValue(ij)).Copy
                                            gzWidthResult.Add(resultQD.Copy, CType(iniModeItemValue(ij + 1), String))
                                        Else

                                            ' The item value is scaled by 1000 to the scale of
                                            ' zcHeight, so 3.6 becomes 3600.
                                            Dim highValue As Double = iniModeItemValue(ij) * 1000
                                            ' The module is calculated only when the height-bottom
                                            ' mode is not Ds(11608), the height is above highValue
                                            ' and at most gbWidth1, the section is at most
                                            ' bhHeight1, maxHeight is at most bhWidth1, and IsBzc
                                            ' is False. For example, zcHeight 4500 with highValue
                                            ' 3600 and gbWidth1 6000 passes the height tests.
                                            If ljmjMbsHeightbottom.mode <> Ds(11608) AndAlso Me.zcHeight > highValue AndAlso Me.zcHeight <= gbWidth1 AndAlso width * height <= bhHeight1 And maxHeight <= bhWidth1 AndAlso (Not IsBzc) Then

                                                ' CalcPolygonGirderCGModule receives highValue as
                                                ' the lower height and gbWidth1 as the upper one,
                                                ' and writes into resultQD, which this pass uses as
                                                ' its working object.
                                                Call Me.CalcPolygonGirderCGModule(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, _
                                                                             LGirderXS, highValue, gbWidth1, _
                                                                             pf1, ljmjSdbbSLope.mode, ljmjCgsFlo.mode, compName, resultQD, characteristic, Me.zcHeight, False)

                                            End If
                                            ' The working result is filed under its key and cached
                                            ' under its height. A second pair whose key is already
                                            ' in gzWidthResult would raise a duplicate-key error.
                                            gzWidthResult.Add(resultQD.Copy, CType(iniModeItemValue(ij + 1), String))
                                            ColResultList.Add(resultQD.Copy, CType(iniModeItemValue(ij), String))
                                        End If
                                    Next
                                End If

                                ' The QD pass mirrors the first, working in result with the
                                ' second-side bounds, modes and pf2.
                                If qdModeItemValue.Count > 0 Then
                                    For ij As Integer = 1 To qdModeItemValue.Count Step 2
                                        If ColResultList.Contains(CType(qdModeItemValue(ij), String)) Then
                                            result = ColResultList(qdModeItemValue(ij)).Copy
                                            gbWidthResult.Add(result.Copy, CType(qdModeItemValue(ij + 1), String))
                                        Else

                                            Dim highValue As Double = qdModeItemValue(ij) * 1000

                                            If ljmjMbsHeightbottomQD.mode <> Ds(11608) AndAlso Me.zcHeightQD > highValue AndAlso Me.zcHeightQD <= gbWidth2 AndAlso width * height <= bhHeight2 And maxHeight <= bhWidth2 AndAlso (Not IsBzc) Then
                                                Call Me.CalcPolygonGirderCGModule(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, _
                                                                             LGirderXS, highValue, gbWidth2, _
                                                                             pf2, ljmjSdbbSLopeQD.mode, ljmjCgsFloQD.mode, compName, result, characteristic, Me.zcHeightQD, False)
                                            End If
                                            gbWidthResult.Add(result.Copy, CType(qdModeItemValue(ij + 1), String))
                                            ColResultList.Add(result.Copy, CType(qdModeItemValue(ij), String))
                                        End If

                                    Next
                                End If

                                ' gzWidthResult, built by the first pass, goes to zdyResultList,
                                ' and gbWidthResult goes to qdyResultList.
                                zdyResultList.Add(gzWidthResult, compName)
                                qdyResultList.Add(gbWidthResult, compName)
                            Else
                                ' On the separate path, the first pass runs exactly as on the
                                ' shared path, with its own cache.
                                Dim ColResultList As New Collection
                                If iniModeItemValue.Count > 0 Then
                                    For ij As Integer = 1 To iniModeItemValue.Count Step 2
                                        If ColResultList.Contains(CType(iniModeItemValue(ij), String)) Then
                                            resultQD = ColResultList(iniModeItemValue(ij)).Copy
                                            gzWidthResult.Add(resultQD.Copy, CType(iniModeItemValue(ij + 1), String))
                                        Else

                                            Dim highValue As Double = iniModeItemValue(ij) * 1000

                                            If ljmjMbsHeightbottom.mode <> Ds(11608) AndAlso Me.zcHeight > highValue AndAlso Me.zcHeight <= gbWidth1 AndAlso width * height <= bhHeight1 And maxHeight <= bhWidth1 AndAlso (Not IsBzc) Then

                                                Call Me.CalcPolygonGirderCGModule(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, _
                                                                             LGirderXS, highValue, gbWidth1, _
                                                                             pf1, ljmjSdbbSLope.mode, ljmjCgsFlo.mode, compName, resultQD, characteristic, Me.zcHeight, False)

                                            End If
                                            gzWidthResult.Add(resultQD.Copy, CType(iniModeItemValue(ij + 1), String))
                                            ColResultList.Add(resultQD.Copy, CType(iniModeItemValue(ij), String))
                                        End If

                                    Next
                                End If

                                ' The QD pass has its own cache here, so a height shared by both
                                ' sides is computed again with its own bounds and modes.
                                Dim ColResultList2 As New Collection
                                If qdModeItemValue.Count > 0 Then
                                    For ij As Integer = 1 To qdModeItemValue.Count Step 2
                                        If ColResultList2.Contains(CType(qdModeItemValue(ij), String)) Then
                                            result = ColResultList2(qdModeItemValue(ij)).Copy
                                            gbWidthResult.Add(result.Copy, CType(qdModeItemValue(ij + 1), String))
                                        Else
                                            Dim highValue As Double = qdModeItemValue(ij) * 1000

                                            If ljmjMbsHeightbottomQD.mode <> Ds(11608) AndAlso Me.zcHeightQD > highValue AndAlso Me.zcHeightQD <= gbWidth2 AndAlso width * height <= bhHeight2 And maxHeight <= bhWidth2 AndAlso (Not IsBzc) Then
                                                Call Me.CalcPolygonGirderCGModule(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, _
                                                                             LGirderXS, highValue, gbWidth2, _
                                                                             pf2, ljmjSdbbSLopeQD.mode, ljmjCgsFloQD.mode, compName, result, characteristic, Me.zcHeightQD, False)
                                            End If
                                            gbWidthResult.Add(result.Copy, CType(qdModeItemValue(ij + 1), String))
                                            ColResultList2.Add(result.Copy, CType(qdModeItemValue(ij), String))
                                        End If

                                    Next
                                End If


                                zdyResultList.Add(gzWidthResult, compName)
                                qdyResultList.Add(gbWidthResult, compName)
                            End If
                        End If
                    Case Ds(24010)
                        Dim gbWidthResult As Collection = New Collection, gzWidthResult As Collection = New Collection
                        If Not PubModule.curCalcRuleName.Contains(Ds(12318)) AndAlso PubModule.CGCondition = 0 Then
                            Call GetDedectionsCheckContent(curEle, HowZJList, MemoryProperDataClass.CurType, compName, result)
                            AddResult(zdyResultList, qdyResultList, result, compName)
                            Continue For
                        End If
                        Dim bzmc As String = Ds(24114)
                        Dim remark As String = ""
                        If PubModule.isQDDERule Then
                            Dim iniModeItemValue As Collection = Nothing, qdModeItemValue As Collection = Nothing
                            Call GetItemAddValue(MemoryProperDataClass.CurType, compName, Ds(10018), iniModeItemValue, qdModeItemValue)
                            Dim pf1 As ArrayList = Nothing, pf2 As ArrayList = Nothing
                            Me.GetBigBiasInstanceRemark(bzmc, remark, Me.floorParam.calcCondition, Me.floorParam.calcConditionQD, LGirderAngleValue, result.remark, resultQD.remark)
                            If GetUserDefineRule(curc3Name, compName, pf1, pf2) _
                                                                        AndAlso Me.zcHeight = Me.zcHeightQD AndAlso ljmjMbsHeightbottom.mode = ljmjMbsHeightbottomQD.mode AndAlso _
                                                                        ljmjCgsFlo.mode = ljmjCgsFloQD.mode AndAlso ljmjSdbbSLope.mode = ljmjSdbbSLopeQD.mode AndAlso gbWidth1 = gbWidth2 AndAlso _
                                                                        bhWidth1 = bhWidth2 AndAlso bhHeight1 = bhHeight2 Then
                                Dim ColResultList As New Collection
                                If iniModeItemValue.Count > 0 Then
                                    For ij As Integer = 1 To iniModeItemValue.Count Step 2
                                        If ColResultList.Contains(CType(iniModeItemValue(ij), String)) Then
                                            resultQD = ColResultList(iniModeItemValue(ij)).Copy
                                            gzWidthResult.Add(resultQD.Copy, CType(iniModeItemValue(ij + 1), String))
                                        Else

                                            Dim highValue As Double = iniModeItemValue(ij) * 1000
                                            ' Unlike the Ds(23980) case, the lower height test
                                            ' uses PubModule.CGCondition instead of the item
                                            ' value. The scaled item value is passed where that
                                            ' case passed gbWidth1 and the current height.
                                            If ljmjMbsHeightbottom.mode <> Ds(11608) AndAlso Me.zcHeight > PubModule.CGCondition AndAlso Me.zcHeight <= gbWidth1 AndAlso width * height <= bhHeight1 And maxHeight <= bhWidth1 AndAlso (Not IsBzc) Then

                                                Call Me.CalcPolygonGirderCGModule(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, _
                                                                             LGirderXS, PubModule.CGCondition, highValue, _
                                                                             pf1, ljmjSdbbSLope.mode, ljmjCgsFlo.mode, compName, resultQD, characteristic, highValue, False)
                                            End If
                                            gzWidthResult.Add(resultQD.Copy, CType(iniModeItemValue(ij + 1), String))
                                            ColResultList.Add(resultQD.Copy, CType(iniModeItemValue(ij), String))
                                        End If
                                    Next
                                End If

                                ' The QD pass reuses ColResultList, so equal item heights on both
                                ' sides share one computation.
                                If qdModeItemValue.Count > 0 Then
                                    For ij As Integer = 1 To qdModeItemValue.Count Step 2
                                        If ColResultList.Contains(CType(qdModeItemValue(ij), String)) Then
                                            result = ColResultList(qdModeItemValue(ij)).Copy
                                            gbWidthResult.Add(result.Copy, CType(qdModeItemValue(ij + 1), String))
                                        Else
                                            Dim highValue As Double = qdModeItemValue(ij) * 1000

                                            If ljmjMbsHeightbottomQD.mode <> Ds(11608) AndAlso Me.zcHeightQD > PubModule.CGCondition AndAlso Me.zcHeightQD <= gbWidth2 AndAlso width * height <= bhHeight2 And maxHeight <= bhWidth2 AndAlso (Not IsBzc) Then
                                                Call Me.CalcPolygonGirderCGModule(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, _
                                                                             LGirderXS, PubModule.CGCondition, highValue, _
                                                                             pf2, ljmjSdbbSLopeQD.mode, ljmjCgsFloQD.mode, compName, result, characteristic, highValue, False)
                                            End If
                                            gbWidthResult.Add(result.Copy, CType(qdModeItemValue(ij + 1), String))
                                            ColResultList.Add(result.Copy, CType(qdModeItemValue(ij), String))
                                        End If
                                    Next
                                End If


                                zdyResultList.Add(gzWidthResult, compName)
                                qdyResultList.Add(gbWidthResult, compName)
                            Else
                                ' The separate path keeps one cache per side, as in the Ds(23980)
                                ' case.
                                Dim ColResultList As New Collection
                                If iniModeItemValue.Count > 0 Then
                                    For ij As Integer = 1 To iniModeItemValue.Count Step 2
                                        If ColResultList.Contains(CType(iniModeItemValue(ij), String)) Then
                                            resultQD = ColResultList(iniModeItemValue(ij)).Copy
                                            gzWidthResult.Add(resultQD.Copy, CType(iniModeItemValue(ij + 1), String))
                                        Else

                                            Dim highValue As Double = iniModeItemValue(ij) * 1000
                                            If ljmjMbsHeightbottom.mode <> Ds(11608) AndAlso Me.zcHeight > PubModule.CGCondition AndAlso Me.zcHeight <= gbWidth1 AndAlso width * height <= bhHeight1 And maxHeight <= bhWidth1 AndAlso (Not IsBzc) Then

                                                Call Me.CalcPolygonGirderCGModule(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, _
                                                                             LGirderXS, PubModule.CGCondition, highValue, _
                                                                             pf1, ljmjSdbbSLope.mode, ljmjCgsFlo.mode, compName, resultQD, characteristic, highValue, False)
                                            End If
                                            gzWidthResult.Add(resultQD.Copy, CType(iniModeItemValue(ij + 1), String))
                                            ColResultList.Add(resultQD.Copy, CType(iniModeItemValue(ij), String))
                                        End If
                                    Next
                                End If

                                Dim ColResultList2 As New Collection
                                If qdModeItemValue.Count > 0 Then
                                    For ij As Integer = 1 To qdModeItemValue.Count Step 2
                                        If ColResultList2.Contains(CType(qdModeItemValue(ij), String)) Then
                                            result = ColResultList2(qdModeItemValue(ij)).Copy
                                            gbWidthResult.Add(result.Copy, CType(qdModeItemValue(ij + 1), String))
                                        Else
                                            Dim highValue As Double = qdModeItemValue(ij) * 1000

                                            If ljmjMbsHeightbottomQD.mode <> Ds(11608) AndAlso Me.zcHeightQD > PubModule.CGCondition AndAlso Me.zcHeightQD <= gbWidth2 AndAlso width * height <= bhHeight2 And maxHeight <= bhWidth2 AndAlso (Not IsBzc) Then
                                                Call Me.CalcPolygonGirderCGModule(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, _
                                                                             LGirderXS, PubModule.CGCondition, highValue, _
                                                                             pf2, ljmjSdbbSLopeQD.mode, ljmjCgsFloQD.mode, compName, result, characteristic, highValue, False)
                                            End If
                                            gbWidthResult.Add(result.Copy, CType(qdModeItemValue(ij + 1), String))
                                            ColResultList2.Add(result.Copy, CType(qdModeItemValue(ij), String))
                                        End If
                                    Next
                                End If


                                zdyResultList.Add(gzWidthResult, compName)
                                qdyResultList.Add(gbWidthResult, compName)
                            End If
                        End If
                    Case Ds(12152)
                        If PubModule.isQDDERule Then
                            Dim iniMode As ArrayList = Nothing, qdMode As ArrayList = Nothing
                            ' The sharing test and arguments follow the GDMBZC case, with the
                            ' mould-height area collection added.
                            If GetUserDefineRule(curc3Name, compName, iniMode, qdMode) AndAlso Me.zcHeight = Me.zcHeightQD AndAlso gbWidth1 = gbWidth2 AndAlso bhWidth1 = bhWidth2 AndAlso bhHeight1 = bhHeight2 AndAlso IsBhWidthContain1 = IsBhWidthContain2 Then
                                Call CalcPolygonKjlGDArea(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol, IsBzc, Me.zcHeight, gbWidth1, bhWidth1, bhHeight1, iniMode, yxList, CGDCList, result, compName, IsBhWidthContain1)
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(result, compName)
                            Else
                                ' Each side passes its own height, bounds, contain flag and mode
                                ' list.
                                Call CalcPolygonKjlGDArea(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol, IsBzc, Me.zcHeight, gbWidth1, bhWidth1, bhHeight1, iniMode, yxList, CGDCList, result, compName, IsBhWidthContain1)
                                Call CalcPolygonKjlGDArea(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol, IsBzc, Me.zcHeightQD, gbWidth2, bhWidth2, bhHeight2, qdMode, yxList, CGDCList, resultQD, compName, IsBhWidthContain2)
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)
                            End If
                        Else
                            zdyResultList.Add(result, compName)
                        End If
                    Case Ds(12164)
                        Dim bzmc As String = Ds(24114)
                        Dim remark As String = ""
                        If PubModule.isQDDERule Then
                            Dim iniMode As ArrayList = Nothing, qdMode As ArrayList = Nothing
                            Dim remark1 As String = "", remark2 As String = ""
                            Me.GetBigBiasInstanceRemark(bzmc, remark, Me.floorParam.calcCondition, Me.floorParam.calcConditionQD, LGirderAngleValue, remark1, remark2)
                            ' CalcPolygonGDCGArea takes the three mode pairs and the bhHeight and
                            ' gbHeight bounds, so those must agree, along with the heights, for
                            ' one call to serve both sides.
                            If GetUserDefineRule(curc3Name, compName, iniMode, qdMode) AndAlso Me.zcHeight = Me.zcHeightQD AndAlso ljmjMbsHeightbottom.mode = ljmjMbsHeightbottomQD.mode AndAlso ljmjSdbbSLope.mode = ljmjSdbbSLopeQD.mode AndAlso ljmjCgsFlo.mode = ljmjCgsFloQD.mode AndAlso bhHeight1 = bhHeight2 AndAlso gbHeight1 = gbHeight2 Then
                                Call CalcPolygonGDCGArea(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol, IsBzc, Me.zcHeight, bhHeight1, iniMode, yxList, CGDCList, ljmjMbsHeightbottom, ljmjSdbbSLope, ljmjCgsFlo, result, compName, gbHeight1, characteristic)
                                resultQD.col3DCheckAddContent = result.col3DCheckAddContent
                                resultQD.col3DCheckDedContent = result.col3DCheckDedContent
                                resultQD.remark = remark2 + result.remark
                                result.remark = remark1 + result.remark
                                resultQD.formula = result.formula
                                resultQD.result = result.result
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)
                            Else
                                Call CalcPolygonGDCGArea(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol, IsBzc, Me.zcHeight, bhHeight1, iniMode, yxList, CGDCList, ljmjMbsHeightbottom, ljmjSdbbSLope, ljmjCgsFlo, result, compName, gbHeight1, characteristic)
                                Call CalcPolygonGDCGArea(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol, IsBzc, Me.zcHeightQD, bhHeight2, qdMode, yxList, CGDCList, ljmjMbsHeightbottomQD, ljmjSdbbSLopeQD, ljmjCgsFloQD, resultQD, compName, gbHeight2, characteristic)
                                resultQD.remark = remark2 + resultQD.remark
                                result.remark = remark1 + result.remark
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)
                            End If
                        Else
                            zdyResultList.Add(result, compName)
                        End If
                    Case Ds(24052)
                        If PubModule.isQDDERule Then
                            Dim iniMode As ArrayList = Nothing, qdMode As ArrayList = Nothing
                            ' The sharing test matches the area cases, and CalcPolygonArcArea
                            ' receives the same bounds and flags.
                            If GetUserDefineRule(curc3Name, compName, iniMode, qdMode) AndAlso Me.zcHeight = Me.zcHeightQD AndAlso gbWidth1 = gbWidth2 AndAlso bhWidth1 = bhWidth2 AndAlso bhHeight1 = bhHeight2 AndAlso IsBhWidthContain1 = IsBhWidthContain2 Then
                                Call CalcPolygonArcArea(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol, IsBzc, Me.zcHeight, iniMode, yxList, CGDCList, result, compName, gbWidth1, bhWidth1, bhHeight1, IsBhWidthContain1)
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(result, compName)
                            Else
                                Call CalcPolygonArcArea(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol, IsBzc, Me.zcHeight, iniMode, yxList, CGDCList, result, compName, gbWidth1, bhWidth1, bhHeight1, IsBhWidthContain1)
                                Call CalcPolygonArcArea(mbHeightArea, plList, HuahList, mbHeightPf, GirderStartArea, gdArea, mbHeight, shortSide, mbBottomWidth, mbHeightWidth, LGirderMaxVol, IsBzc, Me.zcHeightQD, qdMode, yxList, CGDCList, resultQD, compName, gbWidth2, bhWidth2, bhHeight2, IsBhWidthContain2)
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)
                            End If
                        Else
                            zdyResultList.Add(result, compName)
                        End If
                    Case Ds(24070)
                        ' Without a bottom board there is nothing for CalcPolygonTopArea to
                        ' measure. Only the deduction check runs, and only the default list gets
                        ' this component.
                        If board Is Nothing Then
                            Call GetDedectionsCheckContent(curEle, HowZJList, MemoryProperDataClass.CurType, compName, result)
                            zdyResultList.Add(result, compName)
                            Continue For
                        End If
                        If PubModule.isQDDERule Then
                            Dim iniMode As ArrayList = Nothing, qdMode As ArrayList = Nothing
                            ' A True user rule makes one top-area result serve both lists as the
                            ' same object.
                            If GetUserDefineRule(curc3Name, compName, iniMode, qdMode) Then
                                Call CalcPolygonTopArea(board, IsBzc, iniMode, result, compName)
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(result, compName)
                            Else
                                Call CalcPolygonTopArea(board, IsBzc, iniMode, result, compName)
                                Call CalcPolygonTopArea(board, IsBzc, qdMode, resultQD, compName)
                                zdyResultList.Add(result, compName)
                                qdyResultList.Add(resultQD, compName)
                            End If
                        Else
                            ' Without isQDDERule the deduction check receives the bottom face list
                            ' instead of the element.
                            Call GetDedectionsCheckContent(bottomHuahList, HowZJList, MemoryProperDataClass.CurType, compName, result)
                            zdyResultList.Add(result, compName)
                        End If
                    ' Names with no matching case get an empty formula and 0, but are not filed in
                    ' either list.
                    Case Else
                        result.formula = ""
                        result.result = 0

                End Select
            End If
        Next

        ' Post-processing runs only under isQDDERule. Each list is first resolved under its own
        ' mode, then GetQDResult works on both and GetEnterpriseResult on the QD list, so the item
        ' results must exist before those last two calls.
        If PubModule.isQDDERule Then
            Call GetItemResult(zdyResultList, BaseGraphy.Mode.ZDYDE)
            Call GetItemResult(qdyResultList, BaseGraphy.Mode.ZDYQD)
            Call GetQDResult(zdyResultList, qdyResultList)
            Call GetEnterpriseResult(qdyResultList)
        End If
    End Sub
End Class
