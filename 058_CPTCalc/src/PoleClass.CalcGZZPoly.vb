' Works out quantity items for one column element in a Revit model. It builds the element's
' combined solid and form faces, measures perimeter, side area and heights, and records
' descriptive characteristics. It then runs each applied item id through a Select Case that fills
' CalcResult entries. Each entry goes into two keyed collections: bz is aggregated as ZDYDE and
' bzz as ZDYQD. When the DE-side and QD-side heights, rule lists and method modes agree, one
' calculation serves both; otherwise each side is computed with its own parameters. The closing
' GetItemResult, GetQDResult and GetEnterpriseResult calls consume both collections together, so
' every item must be present in bz and bzz before they run.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB.Visual
Imports Autodesk.Revit.DB
Imports CptLib.GC
Imports SqlDB.DictClass
Imports ZC
Imports ElevationLib.ElevationDataSource
Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Imports BaseControlLib.DgFunc
Imports CptLib.Info
Imports BaseControlLib.BaseControlClass
Imports BaseControlLib
Imports System.Math
Imports RevitLib
Imports Func.ArrayClass
Imports Func.TextClass
Imports CPTCalc.PoleInterface
Imports CptLib.ObjectClass
Imports CptLib.Tools
Imports SqlDB.SqlClass
Imports GraphicsMathLib
Imports RevitGeometryLib.RevitGeometryClass
Imports ElevationLib.ClassRevitShowView
Imports Func.Tools.TypeTransform
Imports Func.DataClass
Imports Func.Tools
Imports RevitLib.RevitDBOClass
Imports RevitLib.PublicModule
Imports GraphicsMathLib.GeometryMathClass
Imports LockClass.LockCalc
Imports Func.ConstantClass

Partial Public Class PoleClass
    Inherits BaseGraphy
#Region "柱子_构柱圈梁"

    '计算构造柱砌体
    Public Sub CalcGZZPoly()
        ' All solids of curEle at Fine detail are merged into one solid here. That solid is reused
        ' by every per-id calculation below, so the geometry is read only once per element.
        Dim curSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        '获取模块Faces集合
        Dim faceArray As FaceArray
        ' The form faces come from the merged solid. They are passed to the area, formwork and
        ' deduction-check routines below, and are never taken from the raw element.
        faceArray = GetPoleMoudle(curSolid)

        ' The element's cover-related data is computed before any quantity. It is called with
        ' False as its second argument.
        Call CalcCoverLB(curEle, False)
        '计算柱子体积
        Dim volume As Double = 0
        ' len holds the perimeter and volume holds the side area, both in model millimetres.
        ' Characteristics and formulas divide by 1000 (mm to m) or by 1000 twice (mm² to m²).
        Dim len As Double = 0

        '计算柱子的周长
        If Slanted Then
            ' Slanted columns take their perimeter from SlantedPolePerimeter. For upright columns
            ' it comes from the graphic outline length.
            len = SlantedPolePerimeter
        Else
            len = CurGraphy.CalcLen
        End If
        '计算柱子的体积
        If Slanted Then
            ' Despite its name, volume holds an area: SlantedPoleArea for slanted columns,
            ' otherwise CurGraphy.CalcArea. Cases 47 and 71 report it as a side area in m².
            volume = SlantedPoleArea
        Else
            volume = CurGraphy.CalcArea
        End If

        '----------------取数区间-------------
        Dim usestart As Double = 0.0
        Dim ss As New Collection
        ' GetTQD receives these locals starting at -1 and empty strings. The values they hold
        ' afterwards drive IsMs, the TQD characteristic and, in case 19, the TQD remark.
        Dim xmlStart As Integer = -1
        Dim xmlEnd As Integer = -1
        Dim structType As String = String.Empty
        Dim strength As String = ""
        GetTQD(curEle, "20", xmlStart, xmlEnd, structType, strength)
        ' isMsType is worked out once from the structure type and shared by the characteristic and
        ' remark helpers.
        Dim isMsType As Boolean = IsMs(structType)
        '=========批量算量修改==region========
        '获取自身类型名、构件类型名
        Dim curClassName As Collection = GetClassnameCount(CurType)

        ' bz collects DE-side results and bzz collects QD-side results, each keyed by item id. VB
        ' Collection.Add raises an error on a duplicate key, so each id may be added only once per
        ' collection.
        Dim bz As New Collection
        Dim bzz As New Collection
        ' mname is the current type name. GetUserDefineRule uses it together with the item id to
        ' fetch the rule lists the user ticked.
        Dim mname As String = CurType
        Dim sjfl As String = String.Empty
        '计算依据匹配
        Dim curAppliedItem As Collection = GetAppliedCountItem()

        '=========批量算量修改==region========
        Dim volMode As CalcMethod = GetMethodValue("垂直分层")
        Dim areaMode As CalcMethod = GetMethodValue("楼板耗量")
        Dim comPerimeterMode As CalcMethod = GetMethodValue("全周长")
        Dim sidestonelenMode As CalcMethod = GetMethodValue("墙宽")
        Dim volModeQD As CalcMethod = GetMethodQDValue("垂直分层")
        Dim areaModeQD As CalcMethod = GetMethodQDValue("楼板耗量")
        Dim comPerimeterModeQD As CalcMethod = GetMethodQDValue("全周长")
        Dim sidestonelenModeQD As CalcMethod = GetMethodQDValue("墙宽")
        '==========================================

        '============【特征信息记录】==begin======

        Dim characteristic As String = ""
        '获取基础信息中的特性
        AddCharacteristic(curEle, characteristic)
        ' The characteristic string is built in a fixed order: base info, TQD data, cover
        ' thickness, aggregate type, perimeter, height, then annotation. Every CalcResult created
        ' in the loop copies this one finished string.
        AddTQDCharacteristic(xmlStart, xmlEnd, isMsType, strength, characteristic)
        Dim typeId As ElementId = curEle.GetTypeId
        ' The cover thickness is read from the element's type, not from the instance, so all
        ' instances of one type share this characteristic.
        Dim concritePro As String = GetPropertyValue(PubModule.m_doc.GetElement(typeId), "混凝土保护层厚度(mm)", PubModule.m_doc)
        AddCharacteristic("混凝土保护层厚度(mm)", concritePro, characteristic)
        ' The aggregate characteristic is always written with the fixed value "卵石", whatever the
        ' element says.
        AddCharacteristic(碎石品种, "卵石", characteristic)

        ' Perimeter and height are recorded in metres. For example, len = 1600 mm gives 1.6 and
        ' zcHeight = 2900 mm gives 2.9.
        AddCharacteristic(周长__m_, CTDbl(len / 1000), characteristic)
        AddCharacteristic(高度__m_, CTDbl(zcHeight / 1000), characteristic)

        AddAnnotation(curEle, characteristic)

        ' Each class item id linked to the current type is visited in turn. Ids not in the applied
        ' calculation basis are skipped, so they add nothing to bz or bzz.
        For Each id As String In curClassName

            '匹配计算依据
            If Not curAppliedItem.Contains(id) Then Continue For


            ' curColCheck gathers the deduction details that the geometry routines find for this
            ' id. The check-content helpers later attach it to the result.
            Dim curColCheck As New Collection
            ' Two separate results are created per id so the DE and QD sides can carry different
            ' formulas and values. Both start with the same characteristic and remark.
            Dim newValue As New CalcResult With {
                .characteristic = characteristic,
                .remark = GetRemark(curEle, curValue.cptClass, id)
            }
            Dim newValueQD As New CalcResult With {
                .characteristic = characteristic,
                .remark = GetRemark(curEle, curValue.cptClass, id)
            }
            Select Case id
                Case "14"
                    ' The height item uses height, not zcHeight, converted to metres. The same
                    ' newValue is stored on both sides.
                    newValue.formula = 构造柱高__m_ & CTDbl(height / 1000)
                    newValue.result = height / 1000
                    bz.Add(newValue, id)
                    bzz.Add(newValue, id)
                Case "47"
                    ' For example, volume = 1,200,000 mm² gives a result of 1.2 m².
                    newValue.formula = 构造柱侧面积__m2_ & CTDbl(volume / 1000 / 1000) '构造柱侧面积
                    newValue.result = volume / 1000 / 1000
                    bz.Add(newValue, id)
                    bzz.Add(newValue, id)
                Case "19"
                    ' The TQD remark is written first, then both remarks are overwritten with
                    ' volRemark. Whatever AddTQDRemark put into the remark fields does not survive
                    ' this step.
                    AddTQDRemark(xmlStart, xmlEnd, isMsType, strength, newValue, newValueQD)
                    newValue.remark = volRemark
                    newValueQD.remark = volRemark
                    ' Without isQDDERule this case adds nothing for the id. The same holds for
                    ' cases 52, 53, 65 and 25.
                    If isQDDERule Then
                        Dim ruleList As ArrayList = Nothing
                        Dim ruleListQD As ArrayList = Nothing
                        Dim ruleOnoff = GetUserDefineRule(mname, id, ruleList, ruleListQD)
                        ' GetUserDefineRule returns whether the rule switch is on and fills both
                        ' rule lists. When the switch is on and both heights match, one
                        ' calculation is stored on both sides. Otherwise each side is computed
                        ' with its own height and rule list.
                        If ruleOnoff = True AndAlso zcHeight = zcHeightQD Then
                            CalcGZZPolyVol(curEle, curSolid, volume, zcHeight, ruleList, Nothing, newValue, id)
                            bz.Add(newValue, id)
                            bzz.Add(newValue, id)
                        Else
                            CalcGZZPolyVol(curEle, curSolid, volume, zcHeight, ruleList, Nothing, newValue, id)
                            CalcGZZPolyVol(curEle, curSolid, volume, zcHeightQD, ruleListQD, Nothing, newValueQD, id)
                            bz.Add(newValue, id)
                            bzz.Add(newValueQD, id)
                        End If
                    End If
                Case "52"
                    ' A template remark, when present, replaces the default remark and is followed
                    ' by a line break. The height warning below is then appended after it.
                    If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                        newValue.remark = templeteRemark & vbCrLf
                        newValueQD.remark = templeteRemark & vbCrLf
                    End If
                    Dim len2 As Integer = upheight - zcDownHeight
                    ' When height-based amount is on and the column is taller than CGCondition,
                    ' the remark flags that a manual take-off must be split into segments. Each
                    ' side checks its own height, so only one side may carry the warning.
                    If isPoleAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                        newValue.remark &= "柱高大于" & CTDbl(zcHeight) & "mm，手工算量需分段计算(建议建块计算量)"
                    End If

                    If isPoleAmountByHeight AndAlso zcHeightQD > PubModule.CGCondition Then
                        newValueQD.remark &= "柱高大于" & CTDbl(zcHeightQD) & "mm，手工算量需分段计算(建议建块计算量)"
                    End If
                    If isQDDERule Then
                        Dim ruleList As ArrayList = Nothing
                        Dim ruleListQD As ArrayList = Nothing
                        Dim ruleOnoff = GetUserDefineRule(mname, id, ruleList, ruleListQD)
                        ' This case follows the same shared-or-split pattern as case 52, but calls
                        ' the area routine with the face array and perimeter instead of the volume
                        ' routine.
                        If ruleOnoff = True AndAlso zcHeight = zcHeightQD Then
                            CalcGZZPolyVol(curEle, curSolid, volume, zcHeight, ruleList, Nothing, newValue, id)
                            bz.Add(newValue, id)
                            bzz.Add(newValue, id)
                        Else
                            CalcGZZPolyVol(curEle, curSolid, volume, zcHeight, ruleList, Nothing, newValue, id)
                            CalcGZZPolyVol(curEle, curSolid, volume, zcHeightQD, ruleListQD, Nothing, newValueQD, id)
                            bz.Add(newValue, id)
                            bzz.Add(newValueQD, id)
                        End If
                    End If

                Case "53"
                    If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                        newValue.remark = templeteRemark & vbCrLf
                        newValueQD.remark = templeteRemark & vbCrLf
                    End If
                    Dim len2 As Integer = upheight - zcDownHeight
                    If isPoleAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                        newValue.remark &= "柱高大于" & CTDbl(zcHeight) & "mm，手工算量需分段计算(建议建块计算量)"
                    End If

                    If isPoleAmountByHeight AndAlso zcHeightQD > PubModule.CGCondition Then
                        newValueQD.remark &= "柱高大于" & CTDbl(zcHeightQD) & "mm，手工算量需分段计算(建议建块计算量)"
                    End If
                    If isQDDERule Then
                        Dim ruleList As ArrayList = Nothing
                        Dim ruleListQD As ArrayList = Nothing
                        Dim ruleOnoff = GetUserDefineRule(mname, id, ruleList, ruleListQD)
                        If ruleOnoff = True AndAlso zcHeight = zcHeightQD Then
                            CalcGZZPolyArea(curEle, curSolid, faceArray, len, zcHeight, ruleList, 0, Nothing, newValue, id)
                            bz.Add(newValue, id)
                            bzz.Add(newValue, id)
                        Else

                            CalcGZZPolyArea(curEle, curSolid, faceArray, len, zcHeight, ruleList, 0, Nothing, newValue, id)

                            CalcGZZPolyArea(curEle, curSolid, faceArray, len, zcHeightQD, ruleListQD, 0, Nothing, newValueQD, id)
                            bz.Add(newValue, id)
                            bzz.Add(newValueQD, id)
                        End If
                    End If
                Case "62"
                    If isQDDERule Then
                        Dim ruleList As ArrayList = Nothing
                        Dim ruleListQD As ArrayList = Nothing
                        Dim ruleOnoff = GetUserDefineRule(mname, id, ruleList, ruleListQD)
                        If ruleOnoff = True AndAlso zcHeight = zcHeightQD Then
                            ' The formwork routine gets the faces, perimeter, height and the
                            ' side's rule list. The shared-or-split choice depends only on the
                            ' rule switch and equal heights.
                            CalcGZZPolyJSJ(curEle, curSolid, faceArray, len, zcHeight, ruleList, newValue, id)
                            bz.Add(newValue, id)
                            bzz.Add(newValue, id)

                        Else
                            CalcGZZPolyJSJ(curEle, curSolid, faceArray, len, zcHeight, ruleList, newValue, id)

                            CalcGZZPolyJSJ(curEle, curSolid, faceArray, len, zcHeightQD, ruleListQD, newValueQD, id)
                            bz.Add(newValue, id)
                            bzz.Add(newValueQD, id)
                        End If
                    Else
                        ' Without isQDDERule, only the single-list overload of GetUserDefineRule
                        ' is used, and one result is computed and stored on both sides.
                        Dim ruleList As ArrayList = GetUserDefineRule(mname, id)
                        Dim userdefine As PoleAreaInterElem
                        userdefine = New PoleAreaInterElem
                        Dim userDefaultVolume As Double = 0
                        Dim moduleArea As Double = 0
                        Dim interGirder As Collection = Nothing
                        Dim interBoard As Collection = Nothing
                        ' Beams are deducted only when 梁 is ticked, and slabs only when 板 is
                        ' ticked. An unticked entry leaves the collection as Nothing, so the
                        ' routine below skips that kind of deduction.
                        If ruleList IsNot Nothing AndAlso ruleList.Count > 0 Then
                            If ruleList.Contains(梁) Then
                                interGirder = colGirder
                                userdefine.listInterRFQGirder = colRFQGirder '圈梁
                            End If
                            If ruleList.Contains(板) Then
                                interBoard = colFloor
                            End If

                        End If
                        Dim girderboardArea As Double = 0
                        ' This call fills moduleArea, userDefaultVolume, girderboardArea and
                        ' curColCheck through its trailing arguments, using CGCondition as the
                        ' height limit. The formula and result below rely on those values.
                        Call GetPoleModuleOverGirderAndBoardArea(curEle, 0, interBoard, interGirder, userdefine.listInterRFQGirder, True, False, PubModule.CGCondition, Nothing, Nothing, moduleArea, userDefaultVolume, girderboardArea, curColCheck)
                        ' The formula text lists perimeter, height and the three deductions in
                        ' metres or m². It is built separately from the numeric result, so
                        ' changing one does not change the other.
                        newValue.formula = "构造柱截面积__m2_*构造柱周长__m_" & CTDbl(len / 1000) & _
                            "*" & CTDbl(height / 1000) & _
                            "__m_-扣构造柱截面积__m2_*构造柱周长__m_*" & CTDbl(userDefaultVolume / 1000 / 1000) & _
                            "__m2_-扣与地板相交重复部分构造柱模板面积__m2_*" & CTDbl(girderboardArea / 1000 / 1000) & _
                            "__m2_-扣与梁相交重复部分构造柱模板面积__m2_" & CTDbl(moduleArea / 1000 / 1000)


                        ' For example, len = 1000, height = 3000 and all deductions 0 gives (1000
                        ' + 3600) × 3000 / 1,000,000 = 13.8. Each deduction is divided by
                        ' 1,000,000 before it is subtracted.
                        newValue.result = ((len + 3600) * height / 1000 / 1000 _
                                           - userDefaultVolume / 1000 / 1000 - moduleArea / 1000 / 1000 _
                                           - girderboardArea / 1000 / 1000)
                        ' This overload takes the face array. Case 71 uses the element instead.
                        GetDedectionsCheckContent(faceArray, curColCheck, CurType, id, newValue)
                        bz.Add(newValue, id)
                        bzz.Add(newValue, id)
                    End If
                Case "65"
                    If isQDDERule Then
                        Dim ruleList As ArrayList = Nothing
                        Dim ruleListQD As ArrayList = Nothing
                        Dim ruleOnoff = GetUserDefineRule(mname, id, ruleList, ruleListQD)
                        ' Besides the switch and equal heights, sharing one result also needs
                        ' equal side-stone, full-perimeter and vertical-layering modes, because
                        ' the routine takes all three.
                        If ruleOnoff = True AndAlso zcHeight = zcHeightQD AndAlso sidestonelenMode.mode = sidestonelenModeQD.mode _
                            AndAlso comPerimeterMode.mode = comPerimeterModeQD.mode AndAlso volMode.mode = volModeQD.mode Then
                            CalcGZZPolyCGArea(curEle, curSolid, faceArray, len, zcHeight, zcUpHeight, ruleList, comPerimeterMode, _
                                              sidestonelenMode, volMode, 0, Nothing, newValue, id, characteristic)
                            bz.Add(newValue, id)
                            bzz.Add(newValue, id)
                        Else
                            CalcGZZPolyCGArea(curEle, curSolid, faceArray, len, zcHeight, zcUpHeight, ruleList, comPerimeterMode, _
                                              sidestonelenMode, volMode, 0, Nothing, newValue, id, characteristic)

                            CalcGZZPolyCGArea(curEle, curSolid, faceArray, len, zcHeightQD, zcUpHeightQD, ruleListQD, comPerimeterModeQD, _
                                              sidestonelenModeQD, volModeQD, 0, Nothing, newValueQD, id, characteristic)
                            bz.Add(newValue, id)
                            bzz.Add(newValueQD, id)
                        End If
                    End If
                Case "68"
                    ' Unless the current rule name contains "剔除", a CGCondition of 0 makes this id
                    ' add an empty result (only characteristic and remark) to both sides and move
                    ' on to the next id.
                    If Not PubModule.curCalcRuleName.Contains("剔除") AndAlso _
                        PubModule.CGCondition = 0 Then
                        AddResult(bz, bzz, newValue, id)
                        Continue For
                    End If
                    ' bzmd and bzmdQD hold one result per height interval. They are nested as
                    ' collections inside bz and bzz instead of single CalcResult entries.
                    Dim bzmd As New Collection
                    Dim bzmdQD As New Collection
                    If isQDDERule Then
                        Dim ruleList As ArrayList = Nothing
                        Dim ruleListQD As ArrayList = Nothing
                        Dim ruleOnoff = GetUserDefineRule(mname, id, ruleList, ruleListQD)
                        If ruleOnoff = True AndAlso zcHeight = zcHeightQD AndAlso sidestonelenMode.mode = sidestonelenModeQD.mode _
                           AndAlso comPerimeterMode.mode = comPerimeterModeQD.mode AndAlso volMode.mode = volModeQD.mode Then
                            Dim ss1 As Collection = Nothing
                            Dim ss2 As Collection = Nothing
                            ' GetItemAddValue fills ss1 and ss2 as flat pairs: an odd position
                            ' holds an interval in metres, and the next even position holds the
                            ' key it is stored under.
                            GetItemAddValue(CurType, id, 高度__m_, ss1, ss2)
                            Dim t1ss As New Collection
                            ' VB Collections are 1-based, so stepping by 2 from 1 visits each
                            ' interval/key pair. For example, {"3.6","a","3.6","b"} computes once
                            ' for 3600 mm and stores a copy under "a", then reuses the cached
                            ' result for "b".
                            If ss1.Count > 0 Then
                                For i As Integer = 1 To ss1.Count Step 2
                                    If t1ss.Contains(ss1(i)) Then
                                        ' A cache hit is copied back into newValueQD so later
                                        ' reads see that interval's result. A second copy is
                                        ' stored so the entries stay separate.
                                        newValueQD = CType(t1ss.Item(ss1(i)), CalcResult).Copy
                                        bzmdQD.Add(newValueQD.Copy, ss1(i + 1))
                                    Else
                                        Dim values As Double = ss1(i) * 1000
                                        ' Results for ss1 are computed with the DE-side height,
                                        ' rule list and modes, and are stored in bzmdQD, which is
                                        ' added to bz below.
                                        CalcGZZPolyCGYSArea(curEle, curSolid, faceArray, len, zcHeight, ruleList, values, comPerimeterMode, _
                                                          sidestonelenMode, volMode, 0, Nothing, newValueQD, id, characteristic)
                                        bzmdQD.Add(newValueQD.Copy, ss1(i + 1))
                                        t1ss.Add(newValueQD.Copy, ss1(i))
                                    End If
                                Next i

                            End If
                            ' In this branch one cache t1ss serves both lists, because heights,
                            ' rule lists and modes are equal. An interval already computed for ss1
                            ' is reused for ss2 without calling the routine again.
                            If ss2.Count > 0 Then
                                For i As Integer = 1 To ss2.Count Step 2
                                    If t1ss.Contains(ss2(i)) Then
                                        newValue = CType(t1ss.Item(ss2(i)), CalcResult).Copy
                                        bzmd.Add(newValue.Copy, ss2(i + 1))
                                    Else
                                        Dim values As Double = ss2(i) * 1000
                                        CalcGZZPolyCGYSArea(curEle, curSolid, faceArray, len, zcHeightQD, ruleListQD, values, comPerimeterModeQD, _
                                                          sidestonelenModeQD, volModeQD, 0, Nothing, newValue, id, characteristic)
                                        bzmd.Add(newValue.Copy, ss2(i + 1))
                                        t1ss.Add(newValue.Copy, ss2(i))
                                    End If
                                Next i
                            End If

                            ' The per-interval collections go in whole under the id: bzmdQD into
                            ' bz and bzmd into bzz.
                            bz.Add(bzmdQD, id)
                            bzz.Add(bzmd, id)
                        Else

                            Dim ss1 As Collection = Nothing
                            Dim ss2 As Collection = Nothing
                            GetItemAddValue(CurType, id, 高度__m_, ss1, ss2)
                            ' When the sides differ, ss1 uses t1ss and ss2 gets its own cache t2ss
                            ' below, so a result computed with one side's parameters is never
                            ' reused for the other.
                            Dim t1ss As New Collection
                            If ss1.Count > 0 Then
                                For i As Integer = 1 To ss1.Count Step 2
                                    If t1ss.Contains(ss1(i)) Then
                                        newValueQD = CType(t1ss.Item(ss1(i)), CalcResult).Copy
                                        bzmdQD.Add(newValueQD.Copy, ss1(i + 1))
                                    Else
                                        Dim values As Double = ss1(i) * 1000
                                        CalcGZZPolyCGYSArea(curEle, curSolid, faceArray, len, zcHeight, ruleList, values, comPerimeterMode, _
                                                          sidestonelenMode, volMode, 0, Nothing, newValueQD, id, characteristic)
                                        bzmdQD.Add(newValueQD.Copy, ss1(i + 1))
                                        t1ss.Add(newValueQD.Copy, ss1(i))
                                    End If
                                Next i

                            End If
                            ' t2ss keeps QD-side results apart from the DE-side results cached in
                            ' t1ss.
                            Dim t2ss As New Collection
                            If ss2.Count > 0 Then
                                For i As Integer = 1 To ss2.Count Step 2
                                    If t2ss.Contains(ss2(i)) Then
                                        newValue = CType(t2ss.Item(ss2(i)), CalcResult).Copy
                                        bzmd.Add(newValue.Copy, ss2(i + 1))
                                    Else
                                        Dim values As Double = ss2(i) * 1000
                                        CalcGZZPolyCGYSArea(curEle, curSolid, faceArray, len, zcHeightQD, ruleListQD, values, comPerimeterModeQD, _
                                                          sidestonelenModeQD, volModeQD, 0, Nothing, newValue, id, characteristic)
                                        bzmd.Add(newValue.Copy, ss2(i + 1))
                                        t2ss.Add(newValue.Copy, ss2(i))
                                    End If
                                Next i

                            End If
                            bz.Add(bzmdQD, id)
                            bzz.Add(bzmd, id)

                        End If
                    Else

                        ' When the full-perimeter mode is the no-deduction option, an empty result
                        ' is stored on both sides and the rest of this case is skipped.
                        If comPerimeterMode.mode = curValue.不扣选项 Then
                            AddResult(bz, bzz, newValue, id)
                            Exit Select
                        End If
                        Dim interval As Double = 0
                        ' s (from GetQDAddValue) feeds bzmd, and s1 (from GetItemAddValue) feeds
                        ' bzmdQD. Both use the same interval/key pair layout.
                        Dim s As Collection = GetQDAddValue(CurType, id, 高度__m_)
                        Dim jg As Double = 0
                        Dim s1 As Collection = GetItemAddValue(CurType, id, 高度__m_)
                        Dim userdefineligature As ArrayList = GetUserDefineRule(mname, id)
                        Dim userdefine As New PoleAreaInterElem
                        Dim isDeduction As Boolean = False
                        Dim intershidongzhu As Collection = Nothing
                        ' The ticked rule entries choose which neighbouring elements take part in
                        ' the deduction. An empty or missing list leaves userdefine with no
                        ' collections set.
                        If userdefineligature IsNot Nothing AndAlso userdefineligature.Count > 0 Then

                            '如果勾选阳台栏板
                            If userdefineligature.Contains(阳台栏板) Then
                                ' Balcony panels are first filtered to those that actually
                                ' intersect curEle. isDeduction turns on only when at least one is
                                ' found; the other ticked categories pass whole collections and do
                                ' not change isDeduction.
                                userdefine.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                If userdefine.colInterZM IsNot Nothing AndAlso userdefine.colInterZM.Count > 0 Then isDeduction = True
                            End If
                            '如果勾选阳台栏杆 
                            If userdefineligature.Contains(阳台栏杆) Then
                                userdefine.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                If userdefine.colInterZD IsNot Nothing AndAlso userdefine.colInterZD.Count > 0 Then isDeduction = True
                            End If

                            '如果勾选柱
                            If userdefineligature.Contains(柱) Then
                                userdefine.colInterPole = colPole '相交柱
                                userdefine.listInterRFQPole = colRFQPole '构造柱圈梁构件
                            End If
                            If userdefineligature.Contains(剪力墙) Then
                                userdefine.colInterTWall = colTwall '剪力墙内混凝土
                            End If
                            If userdefineligature.Contains(梁) Then
                                userdefine.colInterGirder = colGirder '相交梁
                                userdefine.listInterRFQGirder = colRFQGirder '圈梁
                            End If
                            If userdefineligature.Contains(板) Then
                                userdefine.colInterBoard = colFloor '相交板
                            End If
                            If userdefineligature.Contains(楼梯平台板) Then
                                userdefine.colInterStairsLanding = colStairsLanding '相交楼梯平台板
                            End If
                            If userdefineligature.Contains(节点梁) Then
                                userdefine.colInterJCL = colJCL '相交节点梁
                            End If
                        End If

                        Dim newcolCalResult As New Collection
                        ' Results for s are cached by interval key in newcolCalResult, so a
                        ' repeated interval copies the earlier result instead of calling
                        ' CalcGZZCGModule again.
                        If s.Count > 0 Then
                            Dim j = s.Count
                            For i As Integer = 1 To j Step 2
                                If newcolCalResult.Contains(s(i)) Then
                                    newValue = CType(newcolCalResult.Item(s(i)), CalcResult).Copy
                                    bzmd.Add(newValue.Copy, s(i + 1))
                                Else
                                    interval = s(i) * 1000
                                    ' An interval gets an entry only when the column is taller
                                    ' than it. For example, zcHeight 2900 with a 3.6 m interval
                                    ' (3600 mm) adds nothing under that key.
                                    If zcHeight > interval Then
                                        ' The result is preset to the perimeter in metres before
                                        ' CalcGZZCGModule receives it with the interval, the three
                                        ' modes and the deduction set.
                                        newValue.formula = 构造柱扣构造柱周长__m_ & CTDbl(len / 1000)
                                        newValue.result = len / 1000
                                        CalcGZZCGModule(curEle, curSolid, faceArray, isDeduction, False, interval, 0,
                                                     sidestonelenMode.mode, volMode.mode, comPerimeterMode.mode, userdefine, intershidongzhu, id, newValue, curColCheck, characteristic)

                                        ' Copies are stored because newValue is rewritten on the
                                        ' next iteration. Storing the live object would let later
                                        ' intervals change entries already added.
                                        bzmd.Add(newValue.Copy, s(i + 1))
                                        newcolCalResult.Add(newValue.Copy, s(i))
                                    End If
                                End If
                            Next
                        End If
                        If s1.Count > 0 Then
                            Dim j = s1.Count
                            ' Unlike the s loop, s1 has no cache, so every pair is computed even
                            ' when its interval repeats.
                            For i As Integer = 1 To j Step 2
                                jg = s1(i) * 1000
                                If zcHeight > jg Then
                                    newValueQD.formula = 构造柱扣构造柱周长__m_ & CTDbl(len / 1000)
                                    newValueQD.result = len / 1000
                                    CalcGZZCGModule(curEle, curSolid, faceArray, isDeduction, False, jg, 0,
                                                     sidestonelenMode.mode, volMode.mode, comPerimeterMode.mode, userdefine, intershidongzhu, id, newValueQD, curColCheck, characteristic)


                                    bzmdQD.Add(newValueQD.Copy, s1(i + 1))
                                End If
                            Next
                        End If

                        ' The two per-interval collections are stored through AddResult: bzmdQD
                        ' goes with bz and bzmd with bzz.
                        AddResult(bz, bzz, bzmdQD, bzmd, id)
                    End If

                Case "69"
                    If Not PubModule.curCalcRuleName.Contains("剔除") AndAlso _
                        PubModule.CGCondition = 0 Then
                        AddResult(bz, bzz, newValue, id)
                        Continue For
                    End If
                    Dim bzmd As New Collection
                    Dim bzmdQD As New Collection
                    ' This case mirrors case 68, but uses the CalcGZZPolyCGYXArea routine in its
                    ' rule-switch branches.
                    If isQDDERule Then
                        Dim ruleList As ArrayList = Nothing
                        Dim ruleListQD As ArrayList = Nothing
                        Dim ruleOnoff = GetUserDefineRule(mname, id, ruleList, ruleListQD)
                        If ruleOnoff = True AndAlso zcHeight = zcHeightQD AndAlso sidestonelenMode.mode = sidestonelenModeQD.mode _
                           AndAlso comPerimeterMode.mode = comPerimeterModeQD.mode AndAlso volMode.mode = volModeQD.mode Then
                            Dim ss1 As Collection = Nothing
                            Dim ss2 As Collection = Nothing
                            GetItemAddValue(CurType, id, 高度__m_, ss1, ss2)
                            Dim t1ss As New Collection
                            If ss1.Count > 0 Then
                                For i As Integer = 1 To ss1.Count Step 2
                                    If t1ss.Contains(ss1(i)) Then
                                        newValueQD = CType(t1ss.Item(ss1(i)), CalcResult).Copy
                                        bzmdQD.Add(newValueQD.Copy, ss1(i + 1))
                                    Else
                                        Dim values As Double = ss1(i) * 1000
                                        CalcGZZPolyCGYXArea(curEle, curSolid, faceArray, len, zcHeight, ruleList, values, comPerimeterMode, _
                                                          sidestonelenMode, volMode, 0, Nothing, newValueQD, id, characteristic)
                                        bzmdQD.Add(newValueQD.Copy, ss1(i + 1))
                                        t1ss.Add(newValueQD.Copy, ss1(i))
                                    End If
                                Next i

                            End If
                            If ss2.Count > 0 Then
                                For i As Integer = 1 To ss2.Count Step 2
                                    If t1ss.Contains(ss2(i)) Then
                                        newValue = CType(t1ss.Item(ss2(i)), CalcResult).Copy
                                        bzmd.Add(newValue.Copy, ss2(i + 1))
                                    Else
                                        Dim values As Double = ss2(i) * 1000
                                        CalcGZZPolyCGYXArea(curEle, curSolid, faceArray, len, zcHeightQD, ruleListQD, values, comPerimeterModeQD, _
                                                          sidestonelenModeQD, volModeQD, 0, Nothing, newValue, id, characteristic)
                                        bzmd.Add(newValue.Copy, ss2(i + 1))
                                        t1ss.Add(newValue.Copy, ss2(i))
                                    End If
                                Next i
                            End If

                            bz.Add(bzmdQD, id)
                            bzz.Add(bzmd, id)
                        Else

                            Dim ss1 As Collection = Nothing
                            Dim ss2 As Collection = Nothing
                            GetItemAddValue(CurType, id, 高度__m_, ss1, ss2)
                            Dim t1ss As New Collection
                            If ss1.Count > 0 Then
                                For i As Integer = 1 To ss1.Count Step 2
                                    If t1ss.Contains(ss1(i)) Then
                                        newValueQD = CType(t1ss.Item(ss1(i)), CalcResult).Copy
                                        bzmdQD.Add(newValueQD.Copy, ss1(i + 1))
                                    Else
                                        Dim values As Double = ss1(i) * 1000
                                        CalcGZZPolyCGYXArea(curEle, curSolid, faceArray, len, zcHeight, ruleList, values, comPerimeterMode, _
                                                          sidestonelenMode, volMode, 0, Nothing, newValueQD, id, characteristic)
                                        bzmdQD.Add(newValueQD.Copy, ss1(i + 1))
                                        t1ss.Add(newValueQD.Copy, ss1(i))
                                    End If
                                Next i

                            End If
                            Dim t2ss As New Collection
                            If ss2.Count > 0 Then
                                For i As Integer = 1 To ss2.Count Step 2
                                    If t2ss.Contains(ss2(i)) Then
                                        newValue = CType(t2ss.Item(ss2(i)), CalcResult).Copy
                                        bzmd.Add(newValue.Copy, ss2(i + 1))
                                    Else
                                        Dim values As Double = ss2(i) * 1000
                                        CalcGZZPolyCGYXArea(curEle, curSolid, faceArray, len, zcHeightQD, ruleListQD, values, comPerimeterModeQD, _
                                                          sidestonelenModeQD, volModeQD, 0, Nothing, newValue, id, characteristic)
                                        bzmd.Add(newValue.Copy, ss2(i + 1))
                                        t2ss.Add(newValue.Copy, ss2(i))
                                    End If
                                Next i

                            End If
                            bz.Add(bzmdQD, id)
                            bzz.Add(bzmd, id)

                        End If
                    Else

                        ' As in case 68, the no-deduction full-perimeter option stores an empty
                        ' result and leaves the case.
                        If comPerimeterMode.mode = curValue.不扣选项 Then
                            AddResult(bz, bzz, newValue, id)
                            Exit Select
                        End If
                        '高度加
                        Dim interval As Double = 0
                        Dim s As Collection = GetQDAddValue(CurType, id, 高度__m_)
                        Dim jg As Double = 0
                        Dim s1 As Collection = GetItemAddValue(CurType, id, 高度__m_)
                        Dim userdefineligature As ArrayList = GetUserDefineRule(mname, id)
                        Dim userdefine As New PoleAreaInterElem
                        Dim isDeduction As Boolean = False
                        Dim intershidongzhu As Collection = Nothing
                        If userdefineligature IsNot Nothing AndAlso userdefineligature.Count > 0 Then

                            '如果勾选阳台栏板
                            If userdefineligature.Contains(阳台栏板) Then
                                userdefine.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                If userdefine.colInterZM IsNot Nothing AndAlso userdefine.colInterZM.Count > 0 Then isDeduction = True
                            End If
                            '如果勾选阳台栏杆 
                            If userdefineligature.Contains(阳台栏杆) Then
                                userdefine.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                If userdefine.colInterZD IsNot Nothing AndAlso userdefine.colInterZD.Count > 0 Then isDeduction = True
                            End If

                            '如果勾选柱
                            If userdefineligature.Contains(柱) Then
                                userdefine.colInterPole = colPole '相交柱
                                userdefine.listInterRFQPole = colRFQPole '构造柱圈梁构件
                            End If
                            If userdefineligature.Contains(剪力墙) Then
                                userdefine.colInterTWall = colTwall '剪力墙内混凝土
                            End If
                            If userdefineligature.Contains(梁) Then
                                userdefine.colInterGirder = colGirder '相交梁
                                userdefine.listInterRFQGirder = colRFQGirder '圈梁
                            End If
                            If userdefineligature.Contains(板) Then
                                userdefine.colInterBoard = colFloor '相交板
                            End If
                            If userdefineligature.Contains(楼梯平台板) Then
                                userdefine.colInterStairsLanding = colStairsLanding '相交楼梯平台板
                            End If
                            If userdefineligature.Contains(节点梁) Then
                                userdefine.colInterJCL = colJCL '相交节点梁
                            End If
                        End If

                        Dim newcolCalResult As New Collection

                        ' This loop and the s1 loop below compare zcHeight with CGCondition, not
                        ' with each interval. So either every interval is computed or none is, and
                        ' the interval is used only as an argument to CalcGZZCGModule1.
                        If s.Count > 0 Then
                            Dim j = s.Count
                            For i As Integer = 1 To j Step 2
                                If newcolCalResult.Contains(s(i)) Then
                                    newValue = CType(newcolCalResult.Item(s(i)), CalcResult).Copy
                                    bzmd.Add(newValue.Copy, s(i + 1))
                                Else
                                    interval = s(i) * 1000
                                    If zcHeight > PubModule.CGCondition Then
                                        newValue.formula = 构造柱扣构造柱周长__m_ & CTDbl(len / 1000)
                                        newValue.result = len / 1000
                                        ' CalcGZZCGModule1 does not take curColCheck, so deduction
                                        ' details from this case are not collected.
                                        CalcGZZCGModule1(curEle, curSolid, faceArray, isDeduction, False, interval, 0,
                                                     sidestonelenMode.mode, volMode.mode, comPerimeterMode.mode, userdefine, intershidongzhu, id, newValue, characteristic)

                                        bzmd.Add(newValue.Copy, s(i + 1))
                                        newcolCalResult.Add(newValue.Copy, s(i))
                                    End If
                                End If
                            Next
                        End If
                        If s1.Count > 0 Then
                            Dim j = s1.Count
                            For i As Integer = 1 To j Step 2
                                jg = s1(i) * 1000
                                If zcHeight > PubModule.CGCondition Then
                                    newValueQD.formula = 构造柱扣构造柱周长__m_ & CTDbl(len / 1000)
                                    newValueQD.result = len / 1000
                                    CalcGZZCGModule1(curEle, curSolid, faceArray, isDeduction, False, jg, 0,
                                                     sidestonelenMode.mode, volMode.mode, comPerimeterMode.mode, userdefine, intershidongzhu, id, newValueQD, characteristic)
                                    bzmdQD.Add(newValueQD.Copy, s1(i + 1))
                                End If
                            Next
                        End If

                        AddResult(bz, bzz, bzmdQD, bzmd, id)
                    End If

                Case "71"
                    ' A side area is reported only when the user-defined rule is active. Otherwise
                    ' the result keeps just its characteristic and remark but is still stored on
                    ' both sides.
                    If PubModule.IsUserDefineRule Then
                        newValue.formula = 构造柱腰线梯带模板面积__m2_ & CTDbl(volume / 1000 / 1000)
                        newValue.result = volume / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(curEle, curColCheck, CurType, id, newValue)
                    bz.Add(newValue, id)
                    bzz.Add(newValue, id)
                Case "25"
                    If isQDDERule Then
                        Dim ruleList As ArrayList = Nothing
                        Dim ruleListQD As ArrayList = Nothing
                        Dim ruleOnoff = GetUserDefineRule(mname, id, ruleList, ruleListQD)
                        ' Sharing one result here needs equal heights, floor-slab consumption
                        ' modes, side-stone modes and vertical-layering modes. The full-perimeter
                        ' mode is not compared because this routine does not take it.
                        If ruleOnoff = True AndAlso zcHeight = zcHeightQD AndAlso areaMode.mode = areaModeQD.mode _
                            AndAlso sidestonelenMode.mode = sidestonelenModeQD.mode _
                            AndAlso volMode.mode = volModeQD.mode Then
                            CalcGZZPolyCGVol(curEle, curSolid, volume, zcHeight, ruleList, areaMode, sidestonelenMode, volMode _
                                             , Nothing, 0, newValue, id, characteristic)
                            bz.Add(newValue, id)
                            bzz.Add(newValue, id)
                        Else
                            CalcGZZPolyCGVol(curEle, curSolid, volume, zcHeight, ruleList, areaMode, sidestonelenMode, volMode _
                                             , Nothing, 0, newValue, id, characteristic)
                            CalcGZZPolyCGVol(curEle, curSolid, volume, zcHeightQD, ruleListQD, areaModeQD, sidestonelenModeQD, volModeQD _
                                            , Nothing, 0, newValueQD, id, characteristic)
                            bz.Add(newValue, id)
                            bzz.Add(newValueQD, id)
                        End If
                    End If
                Case Else
                    ' An unknown id clears curValue's formula and result and adds nothing to bz or
                    ' bzz for that id.
                    curValue.formula = String.Empty
                    curValue.result = 0
            End Select
        Next

        ' Both sides are aggregated only when PubModule.isQDDERule is set. bz becomes the ZDYDE
        ' result and bzz the ZDYQD result, then both are combined by GetQDResult and bzz is passed
        ' on to GetEnterpriseResult.
        If PubModule.isQDDERule Then
            GetItemResult(bz, CPTCalc.BaseGraphy.Mode.ZDYDE)
            GetItemResult(bzz, CPTCalc.BaseGraphy.Mode.ZDYQD)
            GetQDResult(bz, bzz)
            GetEnterpriseResult(bzz)
        End If

    End Sub

#End Region

End Class
