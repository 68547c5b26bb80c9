' Computes the quantity results for the current element curEle. It derives a slope angle from the
' coefficient xs, measures the element's solid and formwork faces along one of two geometry paths,
' and reads the condition limits and the calculation methods. It then builds the characteristic
' text tz and routes each applied item name through a Select Case to a length, volume, area or
' count routine. Each routine fills rl1 for rList and rlQD for rListQD. When the two rule sets
' match, one result is computed and copied to the other, and both lists are finished together at
' the end.
Imports Autodesk.Revit.DB
Imports CptLib

Partial Public Class GriderClass
    Inherits BaseGraphy


    '按图纸计算侧模和底模的长宽，然后按布置面积计算数量
    Private Sub CalcPolygonLL()
        ' xs multiplies the plan length (see 梁长度 = length * xs below) and is the secant of the
        ' slope, so the angle comes back as acos(1 / xs).
        Dim xs As Double
        xs = GetGirderXS(CurGraphy, curEle)
        Dim 梁长度 As Double = 0, leftArea As Double = 0, rightArea As Double = 0, 截面面积 As Double = 0
        '柱脚坡度计算
        Dim pdAngle As Double
        ' Converts radians to degrees. For example, xs = 2 gives acos(0.5) = 60, xs = 1 gives 0,
        ' and any xs below 1 (including 0, where 1 / 0 is Infinity) makes Math.Acos return NaN.
        pdAngle = Math.Acos(1 / xs) * 180 / Math.PI

        ' The single solid at Medium detail serves both the volume below and the non-family
        ' geometry routines further down.
        Dim girderSolid As Solid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)

        ' Revit solids are measured in cubic feet, so multiplying by 304.8 three times gives cubic
        ' millimetres. For example, 1 ft³ becomes 28,316,846.592.
        Dim volume As Double = girderSolid.Volume * 304.8 * 304.8 * 304.8

        ' Each limit pair starts at Int32.MaxValue and keeps that value unless GetConditionValue
        ' writes over it. The second value of each pair goes to the QD calculations and the first
        ' to the other calculations.
        Dim 长度1qd As Double = 2147483647, 长度2qd As Double = 2147483647
        Dim 长度条件 As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23766)
        GetConditionValue(长度条件, 长度1qd, 长度2qd)
        Dim 面积1qd As Double = 2147483647, 面积2qd As Double = 2147483647
        ' The area pair is read with the same condition string as the length pair.
        GetConditionValue(长度条件, 面积1qd, 面积2qd)
        Dim 宽度1qd As Double = 2147483647, 宽度2qd As Double = 2147483647
        Dim 宽度条件 As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23788)
        GetConditionValue(宽度条件, 宽度1qd, 宽度2qd)
        Dim 图形高度 As Double = 2147483647, 图形高度QD As Double = 2147483647
        Dim 高度条件 As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23806)
        GetConditionValue(高度条件, 图形高度, 图形高度QD)

        ' Both existence flags start False and are passed to GetSizeConditionValue along with
        ' height and width. The flags are compared with each other before a shared area result is
        ' allowed.
        Dim 长度1Exist As Boolean = False, 宽度1Exist As Boolean = False
        Dim 尺寸条件 As String = ""
        ' 尺寸条件 is passed as an empty string.
        GetSizeConditionValue(尺寸条件, height, width, 长度1Exist, 宽度1Exist)
        '为了在计算结果中mm后的数据一致，将比较得到的数据的单位换算成mm
        长度1qd = Math.Round(长度1qd * 1000, 4, MidpointRounding.AwayFromZero) : 长度2qd = Math.Round(长度2qd * 1000, 4, MidpointRounding.AwayFromZero)
        面积1qd = Math.Round(面积1qd * 1000, 4, MidpointRounding.AwayFromZero) : 面积2qd = Math.Round(面积2qd * 1000, 4, MidpointRounding.AwayFromZero)
        宽度1qd = Math.Round(宽度1qd * 1000, 4, MidpointRounding.AwayFromZero) : 宽度2qd = Math.Round(宽度2qd * 1000, 4, MidpointRounding.AwayFromZero)
        图形高度 = Math.Round(图形高度 * 1000 * 1000, 4, MidpointRounding.AwayFromZero) : 图形高度QD = Math.Round(图形高度QD * 1000 * 1000, 4, MidpointRounding.AwayFromZero)

        ' These holders are filled by whichever geometry routine runs below and are later passed
        ' unchanged to the area and count routines.
        Dim 全部模板面 As Double = 0
        Dim leftArea2 As Double = 0
        Dim 外张网长度 As Collection = Nothing
        Dim gmd As Autodesk.Revit.DB.Face = Nothing
        Dim 全部模板面2 As Double = 0, rightArea2 As Double = 0
        Dim 全部模板 As New List(Of Autodesk.Revit.DB.Face)
        Dim 全部模板正面 As New List(Of Autodesk.Revit.DB.Face)
        Dim 全部模板向量 As New Collection
        Dim Lines As New List(Of Autodesk.Revit.DB.Curve)
        Dim 边线 As New List(Of Autodesk.Revit.DB.Curve)

        ' Family instances placed on a curve take the family geometry path, unless IsNotMidLineCpt
        ' is set. Every other element is measured from mid lines built out of its geometry.
        If TypeOf (curEle) Is Autodesk.Revit.DB.FamilyInstance AndAlso curEle.Location IsNot Nothing AndAlso
                TypeOf curEle.Location Is Autodesk.Revit.DB.LocationCurve AndAlso Not IsNotMidLineCpt Then
            '造型梁柱
            GetPolygonGirderLengthArea(PubModule.m_app, curEle, leftPf, rightPf,
                                        梁长度, leftArea, rightArea, 全部模板向量)
            ' For a rectangular section, the routine's own length is replaced by the plan length
            ' times xs. For example, length 6000 with xs 1.25 gives 7500. Otherwise the section
            ' area is the mean of the two side areas: 0.30 and 0.32 give 0.31.
            If IsRect Then
                截面面积 = width * height
                梁长度 = length * xs
            Else
                截面面积 = (leftArea + rightArea) / 2
            End If
            ' IsMouldOfArea is False on the family path and True on the mid-line path.
            IsMouldOfArea = False

            ' The 0 is passed as a literal. The other arguments receive the formwork faces, their
            ' areas, the outward-facing lengths and the face gmd.
            GetPolygonGirderMBLength(PubModule.m_app, curEle, 全部模板面, 0, leftArea2, 外张网长度, _
                                     gmd, 全部模板面2, rightArea2, 全部模板, 全部模板正面)
        Else
            '按直线生成的,非造型梁柱
            Lines = GetMidLine1(curEle, 边线)
            ' On this path 梁长度, leftArea, rightArea and 截面面积 are never passed to any routine in
            ' this method, so they keep their starting value of 0.
            IsMouldOfArea = True
            ' GetMidLine1 fills 边线 as well as returning Lines. When it finds edge lines, they
            ' drive the formwork measurement; otherwise the face measurement works from the solid
            ' alone.
            If 边线.Count > 0 Then
                GetPolygonGirderMBLength2(curEle, girderSolid, 边线, leftArea2, 外张网长度, gmd, rightArea2, 全部模板, 全部模板正面, 全部模板向量)
            Else
                GetPolygonGirderMBLength3(curEle, girderSolid, leftArea2, 外张网长度, gmd, rightArea2, 全部模板, 全部模板正面)
            End If
        End If


        '扣减相关计算
        Dim 板 As New Collection '所有板子
        Dim 柱 As New Collection '所有柱子
        ' The slabs and columns gathered here are the deduction inputs later handed to every
        ' length, volume, area and count routine.
        GetYXMouldIntersect(curEle, colGirder, 板, 柱)
        Dim mdi As New GirderModuleInfo
        Dim BGV As New GirderVolInfo

        Dim wkm As Double = 0
        ' componentClass is only used as input to GetTQD.
        Dim componentClass As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(curEle, PubModule.m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
        Dim leibie As String = String.Empty
        Dim typeIndex As Integer = -1
        Dim catIndex As Integer = -1
        Dim pzy As String = ""
        ' typeIndex and catIndex start at -1, and leibie and pzy start empty. GetTQD receives them
        ' for filling, and they then feed the characteristic text and the TQD remark.
        GetTQD(curEle, componentClass, typeIndex, catIndex, leibie, pzy)
        Dim isMsType As Boolean = IsMs(leibie)
        Dim isYxLs As Boolean = False

        ' Only names that appear both in crCnt, which comes from the current type, and in the
        ' applied-item collection ac are calculated in the loop below.
        Dim crCnt As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        Dim rList As New Collection, rListQD As New Collection
        Dim type1 As String = ElevationLib.MemoryProperDataClass.CurType, classname1 As String = String.Empty
        '计算
        Dim ac As Collection = GetAppliedCountItem()

        ' Each of the four method keys is read twice, once through GetMethodValue and once through
        ' GetMethodQDValue. Where a pair has equal mode values, one shared computation can serve
        ' both result lists.
        Dim 长度方法1 As CalcMethod = GetMethodValue(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23828))
        Dim 长面积方法1 As CalcMethod = GetMethodValue(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23846))
        Dim 长度方法2 As CalcMethod = GetMethodValue(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23864))
        Dim 长面积方法2 As CalcMethod = GetMethodValue(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23882))
        Dim 长度方法1qd As CalcMethod = GetMethodQDValue(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23828))
        Dim 长面积方法1qd As CalcMethod = GetMethodQDValue(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23846))
        Dim 长度方法2qd As CalcMethod = GetMethodQDValue(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23864))
        Dim 长面积方法2qd As CalcMethod = GetMethodQDValue(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23882))


        '特征
        Dim tz As String = ""
        ' Characteristics are appended to tz in order: element data, then TQD data, material,
        ' slope angle, shape, zcHeight in metres, and finally annotations. Every result created in
        ' the loop carries this finished text.
        AddCharacteristic(curEle, tz)
        AddTQDCharacteristic(typeIndex, catIndex, isMsType, pzy, tz)

        ' The material value is read from the element's type, not from the instance.
        Dim materialTz As String = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), PubModule.m_doc)

        AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), materialTz, tz)
        AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10010), CStr(pdAngle), tz)
        ' The shape characteristic takes one of two fixed texts depending on IsRect.
        If IsRect Then
            AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20518), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13368), tz)
        Else
            AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20518), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13384), tz)
        End If


        ' zcHeight is divided by 1000, so 4500 is recorded as 4.5.
        AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10018), CTDbl(zcHeight / 1000), tz)
        AddAnnotation(curEle, tz)

        ' When the first length method has this particular mode, every limit is reset to its
        ' Int32.MaxValue start and both existence flags are cleared. The limits read and scaled
        ' above are then ignored.
        If 长度方法1.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15552) Then
            长度1qd = 2147483647 : 长度2qd = 2147483647 : 面积1qd = 2147483647 : 面积2qd = 2147483647
            宽度1qd = 2147483647 : 宽度2qd = 2147483647 : 图形高度 = 2147483647 : 图形高度QD = 2147483647
            长度1Exist = False : 宽度1Exist = False
        End If

        ' Collection.Add with a key throws on a duplicate key, so each name may reach rList and
        ' rListQD at most once per run.
        For Each classname1 In crCnt
            If ac.Contains(classname1) Then
                ' RemarkColl is created afresh for each item, so deduction check text does not
                ' carry over between items.
                Dim RemarkColl As New Collection
                ' Both results start with the same characteristic and remark, but GetRemark is
                ' called separately for each.
                Dim rl1 As CalcResult = New CalcResult With {.characteristic = tz, .remark = GetRemark(curEle, curValue.cptClass, classname1)}
                Dim rlQD As CalcResult = New CalcResult With {.characteristic = tz, .remark = GetRemark(curEle, curValue.cptClass, classname1)}

                Select Case classname1
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9284)
                        ' leftArea is divided by 1000 twice, so 2,500,000 becomes 2.5 in both the
                        ' formula text and the result.
                        rl1.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10822) + CTDbl(leftArea / 1000 / 1000)
                        rl1.result = leftArea / 1000 / 1000
                        GetDedectionsCheckContent(curEle, RemarkColl, ElevationLib.MemoryProperDataClass.CurType, classname1, rl1)
                        rList.Add(rl1, classname1)
                        ' The same rl1 is added to both lists, because this item has no separate
                        ' QD calculation.
                        rListQD.Add(rl1, classname1)
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8086), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9296)
                        ' Without the QDDE rule, these items are skipped and nothing is added to
                        ' either list.
                        If Not PubModule.isQDDERule Then
                            Continue For
                        End If
                        Dim desi As ArrayList = Nothing, desiQD As ArrayList = Nothing
                        ' When GetUserDefineRule returns True, only desi is used, and one length
                        ' result is shared by both lists.
                        If GetUserDefineRule(type1, classname1, desi, desiQD) Then
                            CalcGirderLen(Lines, desi, 板, rl1, classname1)
                            rList.Add(rl1, classname1)
                            rListQD.Add(rl1, classname1)
                            Continue For
                        Else
                            CalcGirderLen(Lines, desi, 板, rl1, classname1)
                            CalcGirderLen(Lines, desiQD, 板, rlQD, classname1)
                            rList.Add(rl1, classname1)
                            rListQD.Add(rlQD, classname1)
                            Continue For
                        End If
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12002)
                        ' Only solids whose graphics style name matches the given text are summed.
                        ' Their cubic-millimetre total is divided by 1000 three times to give
                        ' cubic metres.
                        Dim cgVol As Double = 0.0, structSolids() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
                        For Each slid As Solid In structSolids
                            Dim gSty As GraphicsStyle = PubModule.m_doc.GetElement(slid.GraphicsStyleId)
                            If gSty IsNot Nothing AndAlso gSty.Name = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12266) Then
                                cgVol += slid.Volume * 304.8 * 304.8 * 304.8
                            End If
                        Next
                        rl1.formula = CTDbl(cgVol / 1000 / 1000 / 1000)
                        rl1.result = cgVol / 1000 / 1000 / 1000
                        GetDedectionsCheckContent(curEle, RemarkColl, ElevationLib.MemoryProperDataClass.CurType, classname1, rl1)
                        rList.Add(rl1, classname1)
                        rListQD.Add(rl1, classname1)
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(24144)
                        Dim scYxbh As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(24114)
                        Dim scyqtj As String = ""
                        ' The height remark is added separately for each height when the
                        ' height-based setting is on and that height exceeds CGCondition.
                        If isGirderAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                            rl1.remark &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11614) & CTDbl(zcHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11628)
                        End If
                        If isGirderAmountByHeight AndAlso zcHeightQD > PubModule.CGCondition Then
                            rlQD.remark &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11614) & CTDbl(zcHeightQD) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11628)
                        End If
                        ' bdytj and cgyytj start empty and are passed to GetBigBiasInstanceRemark
                        ' together with the slope angle. Whatever they then hold is prefixed to
                        ' rl1 and rlQD respectively.
                        If PubModule.isQDDERule Then
                            Dim desi As ArrayList = Nothing, desiQD As ArrayList = Nothing
                            Dim bdytj As String = "", cgyytj As String = ""
                            GetBigBiasInstanceRemark(scYxbh, scyqtj, floorParam.calcCondition, floorParam.calcConditionQD, pdAngle, bdytj, cgyytj)
                            ' AndAlso evaluates GetUserDefineRule first, so desi and desiQD are
                            ' requested even when the heights differ and the Else branch runs.
                            If GetUserDefineRule(type1, classname1, desi, desiQD) AndAlso zcHeight = zcHeightQD Then
                                CalcPolygonKjlVol(volume, leftArea, rightArea, 梁长度, isYxLs, zcHeight, desi, 板, rl1, classname1)
                                ' In this shared branch the two heights are equal, so the height
                                ' remark already on rl1 stands for both. rlQD takes the check
                                ' contents, formula and result from rl1.
                                rlQD.col3DCheckAddContent = rl1.col3DCheckAddContent : rlQD.col3DCheckDedContent = rl1.col3DCheckDedContent
                                ' rlQD copies rl1's remark before bdytj is prefixed. Reversing
                                ' these two steps would give rlQD both prefixes.
                                rlQD.remark = cgyytj & rl1.remark : rl1.remark = bdytj & rl1.remark
                                rlQD.formula = rl1.formula : rlQD.result = rl1.result
                                rList.Add(rl1, classname1)
                                rListQD.Add(rlQD, classname1)
                                Continue For
                            Else
                                ' Separate runs use each list's own height and rule list, and each
                                ' result keeps its own height remark.
                                CalcPolygonKjlVol(volume, leftArea, rightArea, 梁长度, isYxLs, zcHeight, desi, 板, rl1, classname1)
                                CalcPolygonKjlVol(volume, leftArea, rightArea, 梁长度, isYxLs, zcHeightQD, desiQD, 板, rlQD, classname1)
                                rlQD.remark = cgyytj & rlQD.remark : rl1.remark = bdytj & rl1.remark
                                rList.Add(rl1, classname1)
                                rListQD.Add(rlQD, classname1)
                                Continue For
                            End If
                        End If

                        ' Without the QDDE rule, only rList receives this item, after the
                        ' deduction check content is attached.
                        GetDedectionsCheckContent(curEle, RemarkColl, ElevationLib.MemoryProperDataClass.CurType, classname1, rl1)
                        rList.Add(rl1, classname1)
                        Continue For
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(24132)
                        ' The TQD remark is written to both results before either is calculated,
                        ' so it survives in the shared and the separate branches alike.
                        AddTQDRemark(typeIndex, catIndex, isMsType, pzy, rl1, rlQD)
                        Dim scYxbh As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(24096)
                        Dim scyqtj As String = ""
                        If PubModule.isQDDERule Then
                            Dim desi As ArrayList = Nothing, desiQD As ArrayList = Nothing
                            Dim bdytj As String = "", cgyytj As String = ""
                            GetBigBiasInstanceRemark(scYxbh, scyqtj, floorParam.calcCondition, floorParam.calcConditionQD, pdAngle, bdytj, cgyytj)
                            If GetUserDefineRule(type1, classname1, desi, desiQD) AndAlso zcHeight = zcHeightQD Then
                                CalcPolygonKjlVol(volume, leftArea, rightArea, 梁长度, isYxLs, zcHeight, desi, 板, rl1, classname1)
                                rlQD.col3DCheckAddContent = rl1.col3DCheckAddContent : rlQD.col3DCheckDedContent = rl1.col3DCheckDedContent
                                rlQD.remark = cgyytj & rl1.remark : rl1.remark = bdytj & rl1.remark
                                rlQD.formula = rl1.formula : rlQD.result = rl1.result
                                rList.Add(rl1, classname1)
                                rListQD.Add(rlQD, classname1)
                                Continue For
                            Else
                                CalcPolygonKjlVol(volume, leftArea, rightArea, 梁长度, isYxLs, zcHeight, desi, 板, rl1, classname1)
                                CalcPolygonKjlVol(volume, leftArea, rightArea, 梁长度, isYxLs, zcHeightQD, desiQD, 板, rlQD, classname1)
                                rlQD.remark = cgyytj & rlQD.remark : rl1.remark = bdytj & rl1.remark
                                rList.Add(rl1, classname1)
                                rListQD.Add(rlQD, classname1)
                                Continue For
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, RemarkColl, ElevationLib.MemoryProperDataClass.CurType, classname1, rl1)
                            rList.Add(rl1, classname1)
                            Continue For
                        End If
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(24160)
                        If Not PubModule.isQDDERule Then
                            Continue For
                        End If
                        Dim desi As ArrayList = Nothing, desiQD As ArrayList = Nothing
                        ' Sharing here needs a user rule, equal heights, and equal modes for three
                        ' of the method pairs.
                        If GetUserDefineRule(type1, classname1, desi, desiQD) AndAlso zcHeight = zcHeightQD AndAlso 长度方法2.mode = 长度方法2qd.mode AndAlso
                            长面积方法2.mode = 长面积方法2qd.mode AndAlso 长度方法1.mode = 长度方法1qd.mode Then
                            ' isYxLs is set False above and never changed in this method. The
                            ' volume routine therefore runs only when the height exceeds
                            ' CGCondition and the second length method does not have this mode.
                            ' Otherwise the result is added with no formula.
                            If zcHeight > PubModule.CGCondition AndAlso Not isYxLs AndAlso 长度方法2.mode <> btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11608) Then
                                CalcPolygonKjlcgVol(volume, leftArea, rightArea, 梁长度, isYxLs, zcHeight, desi, 板, 长面积方法2, 长度方法1, rl1, classname1, tz)
                            End If
                            rList.Add(rl1, classname1)
                            rListQD.Add(rl1, classname1)
                            Continue For
                        End If
                        ' Each list's volume is gated by its own height and method mode, so one
                        ' list can receive a calculated result while the other stays empty.
                        If zcHeight > PubModule.CGCondition AndAlso Not isYxLs AndAlso 长度方法2.mode <> btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11608) Then
                            CalcPolygonKjlcgVol(volume, leftArea, rightArea, 梁长度, isYxLs, zcHeight, desi, 板, 长面积方法2, 长度方法1, rl1, classname1, tz)
                        End If
                        If zcHeightQD > PubModule.CGCondition AndAlso Not isYxLs AndAlso 长度方法2qd.mode <> btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11608) Then
                            CalcPolygonKjlcgVol(volume, leftArea, rightArea, 梁长度, isYxLs, zcHeightQD, desiQD, 板, 长面积方法2qd, 长度方法1qd, rlQD, classname1, tz)
                        End If
                        rList.Add(rl1, classname1)
                        rListQD.Add(rlQD, classname1)
                        Continue For
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(24176)
                        Dim scYxbh As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(24114)
                        Dim scyqtj As String = ""
                        If PubModule.isQDDERule Then
                            Dim desi As ArrayList = Nothing, desiQD As ArrayList = Nothing
                            Dim bdytj As String = "", cgyytj As String = ""
                            GetBigBiasInstanceRemark(scYxbh, scyqtj, floorParam.calcCondition, floorParam.calcConditionQD, pdAngle, bdytj, cgyytj)
                            ' Sharing needs every QD limit to match its counterpart: equal
                            ' heights, equal length, width and figure-height pairs, and equal
                            ' existence flags.
                            If GetUserDefineRule(type1, classname1, desi, desiQD) AndAlso zcHeight = zcHeightQD AndAlso
                                长度1qd = 长度2qd AndAlso 宽度1qd = 宽度2qd AndAlso 图形高度 = 图形高度QD AndAlso 长度1Exist = 宽度1Exist Then
                                CalcPolygonKjlArea(外张网长度, 全部模板向量, 全部模板, gmd, 梁长度, 截面面积, leftArea2, 全部模板面, 全部模板面2, rightArea2, wkm, isYxLs, zcHeight, desi,
                                                   板, 柱, rl1, classname1, 图形高度, 宽度1qd, 长度1qd, 长度1Exist, True)
                                rlQD.col3DCheckAddContent = rl1.col3DCheckAddContent : rlQD.col3DCheckDedContent = rl1.col3DCheckDedContent
                                rlQD.remark = cgyytj & rl1.remark : rl1.remark = bdytj & rl1.remark
                                rlQD.formula = rl1.formula : rlQD.result = rl1.result
                                rList.Add(rl1, classname1)
                                rListQD.Add(rlQD, classname1)
                                Continue For
                            Else
                                CalcPolygonKjlArea(外张网长度, 全部模板向量, 全部模板, gmd, 梁长度, 截面面积, leftArea2, 全部模板面, 全部模板面2, rightArea2, wkm, isYxLs, zcHeight, desi,
                                                   板, 柱, rl1, classname1, 图形高度, 宽度1qd, 长度1qd, 长度1Exist, True)
                                ' The QD run passes the second value of each limit pair and
                                ' zcHeightQD, and writes into rlQD.
                                CalcPolygonKjlArea(外张网长度, 全部模板向量, 全部模板, gmd, 梁长度, 截面面积, leftArea2, 全部模板面, 全部模板面2, rightArea2, wkm, isYxLs, zcHeightQD, desiQD,
                                                   板, 柱, rlQD, classname1, 图形高度QD, 宽度2qd, 长度2qd, 长度1Exist, True)
                                rlQD.remark = cgyytj & rlQD.remark : rl1.remark = bdytj & rl1.remark
                                rList.Add(rl1, classname1)
                                rListQD.Add(rlQD, classname1)
                                Continue For
                            End If
                        Else
                            ' Without the QDDE rule, rl1 is added to rList only, with no formula
                            ' or result set.
                            rList.Add(rl1, classname1)
                            Continue For
                        End If
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(24188)
                        ' Unless the rule name contains this text, a zero CGCondition reduces this
                        ' item to the deduction check content in rList only.
                        If Not PubModule.curCalcRuleName.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12318)) AndAlso PubModule.CGCondition = 0 Then
                            GetDedectionsCheckContent(curEle, RemarkColl, ElevationLib.MemoryProperDataClass.CurType, classname1, rl1)
                            rList.Add(rl1, classname1)
                            Continue For
                        End If
                        Dim scYxbh As String = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(24114)
                        Dim scyqtj As String = ""
                        If PubModule.isQDDERule Then
                            Dim desi As ArrayList = Nothing, desiQD As ArrayList = Nothing
                            Dim bdytj As String = "", cgyytj As String = ""
                            GetBigBiasInstanceRemark(scYxbh, scyqtj, floorParam.calcCondition, floorParam.calcConditionQD, pdAngle, bdytj, cgyytj)
                            ' This shared path also requires both area method pairs and the first
                            ' length method pair to have equal modes, in addition to the limit
                            ' checks used for the area item above.
                            If GetUserDefineRule(type1, classname1, desi, desiQD) AndAlso zcHeight = zcHeightQD AndAlso
                                长面积方法1.mode = 长面积方法1qd.mode AndAlso 长面积方法2.mode = 长面积方法2qd.mode AndAlso 长度方法1.mode = 长度方法1qd.mode AndAlso
                                长度1qd = 长度2qd AndAlso 宽度1qd = 宽度2qd AndAlso 图形高度 = 图形高度QD AndAlso 长度1Exist = 宽度1Exist Then
                                CalcPolygonKjlCGArea(外张网长度, 全部模板向量, 全部模板, gmd, 梁长度, 截面面积, leftArea2, 全部模板面, 全部模板面2, rightArea2, wkm, zcHeight, desi,
                                                     板, 柱, 长面积方法1, 长面积方法2, 长度方法1, rl1, classname1, 长度1qd, 宽度1qd, 图形高度, 长度1Exist, tz, True)
                                rlQD.col3DCheckAddContent = rl1.col3DCheckAddContent : rlQD.col3DCheckDedContent = rl1.col3DCheckDedContent
                                rlQD.remark = cgyytj & rl1.remark : rl1.remark = bdytj & rl1.remark
                                rlQD.formula = rl1.formula : rlQD.result = rl1.result
                                rList.Add(rl1, classname1)
                                rListQD.Add(rlQD, classname1)
                                Continue For
                            Else
                                CalcPolygonKjlCGArea(外张网长度, 全部模板向量, 全部模板, gmd, 梁长度, 截面面积, leftArea2, 全部模板面, 全部模板面2, rightArea2, wkm, zcHeight, desi,
                                                     板, 柱, 长面积方法1, 长面积方法2, 长度方法1, rl1, classname1, 长度1qd, 宽度1qd, 图形高度, 长度1Exist, tz, True)
                                ' The QD run receives the QD method values and the second value of
                                ' each limit pair.
                                CalcPolygonKjlCGArea(外张网长度, 全部模板向量, 全部模板, gmd, 梁长度, 截面面积, leftArea2, 全部模板面, 全部模板面2, rightArea2, wkm, zcHeightQD, desiQD,
                                                     板, 柱, 长面积方法1qd, 长面积方法2qd, 长度方法1qd, rlQD, classname1, 长度2qd, 宽度2qd, 图形高度QD, 长度1Exist, tz, True)
                                rlQD.remark = cgyytj & rlQD.remark : rl1.remark = bdytj & rl1.remark
                                rList.Add(rl1, classname1)
                                rListQD.Add(rlQD, classname1)
                                Continue For
                            End If
                        Else
                            rList.Add(rl1, classname1)
                            Continue For
                        End If
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(24208)
                        If PubModule.isQDDERule Then
                            Dim desi As ArrayList = Nothing, desiQD As ArrayList = Nothing
                            ' Count items have no height or limit pairs, so a user rule alone
                            ' decides whether one result serves both lists.
                            If GetUserDefineRule(type1, classname1, desi, desiQD) Then
                                CalcPolygonDllZS(外张网长度, 全部模板向量, 全部模板, gmd, 梁长度, leftArea2, 全部模板面, 全部模板面2, rightArea2,
                                                 wkm, desi, 板, 柱, rl1, classname1)
                                rList.Add(rl1, classname1)
                                rListQD.Add(rl1, classname1)
                                Continue For
                            Else
                                CalcPolygonDllZS(外张网长度, 全部模板向量, 全部模板, gmd, 梁长度, leftArea2, 全部模板面, 全部模板面2, rightArea2,
                                                 wkm, desi, 板, 柱, rl1, classname1)
                                CalcPolygonDllZS(外张网长度, 全部模板向量, 全部模板, gmd, 梁长度, leftArea2, 全部模板面, 全部模板面2, rightArea2,
                                                 wkm, desiQD, 板, 柱, rlQD, classname1)
                                rList.Add(rl1, classname1)
                                rListQD.Add(rlQD, classname1)
                                Continue For
                            End If
                        Else
                            rList.Add(rl1, classname1)
                            Continue For
                        End If
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(24220)
                        If PubModule.isQDDERule Then
                            Dim desi As ArrayList = Nothing, desiQD As ArrayList = Nothing
                            ' Follows the same shared-or-separate choice as the count item above,
                            ' with isYxLs also passed to the routine.
                            If GetUserDefineRule(type1, classname1, desi, desiQD) Then
                                CalcPolygonDllZSSM(外张网长度, 全部模板向量, 全部模板, gmd, 梁长度, leftArea2, 全部模板面, 全部模板面2, rightArea2, wkm,
                                                   isYxLs, desi, 板, 柱, rl1, classname1)
                                rList.Add(rl1, classname1)
                                rListQD.Add(rl1, classname1)
                                Continue For
                            Else
                                CalcPolygonDllZSSM(外张网长度, 全部模板向量, 全部模板, gmd, 梁长度, leftArea2, 全部模板面, 全部模板面2, rightArea2, wkm,
                                                   isYxLs, desi, 板, 柱, rl1, classname1)
                                CalcPolygonDllZSSM(外张网长度, 全部模板向量, 全部模板, gmd, 梁长度, leftArea2, 全部模板面, 全部模板面2, rightArea2, wkm,
                                                   isYxLs, desiQD, 板, 柱, rlQD, classname1)
                                rList.Add(rl1, classname1)
                                rListQD.Add(rlQD, classname1)
                                Continue For
                            End If
                        Else
                            rList.Add(rl1, classname1)
                            Continue For
                        End If
                    ' Names not matched by any case get an empty formula and a zero result, but
                    ' they are not added to either list.
                    Case Else
                        rl1.formula = ""
                        rl1.result = 0
                End Select
            End If
        Next
        ' The lists are finished only under the QDDE rule. rList and rListQD are each finished in
        ' their own mode, then combined through GetQDResult, and rListQD is passed last to
        ' GetEnterpriseResult.
        If PubModule.isQDDERule Then
            GetItemResult(rList, BaseGraphy.Mode.ZDYDE)
            GetItemResult(rListQD, BaseGraphy.Mode.ZDYQD)
            GetQDResult(rList, rListQD)
            GetEnterpriseResult(rListQD)
        End If

    End Sub

End Class
