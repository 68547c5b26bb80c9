' Computes quantity results for a round column element, one result per item name registered for
' the current type. Each result goes into two keyed collections: UserValueDic for the user or 定额
' side and QDValueDic for the 清单 side. The method first gathers inputs that every branch reuses:
' the element's solids and their union, the face set, the radius, two flag settings, condition
' thresholds, finish-layer sizes and a characteristic string. Most branches of the per-name Select
' Case then call a CalcKJZCircle* helper once when both sides would compute the same thing, or
' twice with the 清单 height, rule list and method choices otherwise. Some branches store a
' collection of per-height results instead of a single result, and when isQDDERule is set the two
' collections are post-processed at the end in a fixed order.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports CadLib
Imports CptLib
Imports ElevationLib
Partial Public Class PoleClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Reads its inputs from class fields such as curEle, CurGraphy, floorParam, height, zcHeight
    ''' and zcHeightQD, so those must be set before it runs. It returns nothing; its two local
    ''' result collections are passed on to the result routines only when isQDDERule is true.
    ''' </summary>
    Private Sub CalcKJZCircle()
        ' curGirderObj is checked only by the 二维柱模厚度 branch, which skips the item when it is
        ' Nothing; the other uses pass it to the helpers as is.
        Dim curGirderObj As GraphicsBlock = GetXGAreaObj(curEle)
        ' The solids are taken at the Fine detail level. The array is kept because the 二维柱模展开网面积
        ' branch sums each solid separately by graphics style, while the union below serves the
        ' helpers.
        Dim curGirderSolid() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        ' Merging the solids means overlaps between them are counted once in every helper that
        ' receives totalSolid.
        Dim totalSolid As Solid = Intersect.GetUnionSolid(curGirderSolid)
        ' Faces are taken from the merged solid, so they describe the combined shape rather than
        ' each piece.
        Dim faceArr As FaceArray = GetPoleMoudle(totalSolid)
        ' The flag starts True and stays True when the setting is missing or equals "否"; any other
        ' stored value turns it off. It only decides whether the 定型模板_二维_模板 remarks get the
        ' "计算中不计算柘木;" note.
        Dim bWZM As Boolean = True
        If floorParam.colTQDMSXType.Contains("计算中不计算柘木") Then
            If floorParam.colTQDMSXType("计算中不计算柘木") = "否" Then
                bWZM = True
            Else
                bWZM = False
            End If
        End If
        ' Same pattern as bWZM, for the "计算中不计算禁溜" setting; it controls the note appended in the
        ' 支撑及固定 and 钢柱箍 branches.
        Dim bWJL As Boolean = True
        If floorParam.colTQDMSXType.Contains("计算中不计算禁溜") Then
            If floorParam.colTQDMSXType("计算中不计算禁溜") = "否" Then
                bWJL = True
            Else
                bWJL = False
            End If
        End If
        Dim r As Double = 0
        ' A slanted column uses the radius already stored on the class; otherwise the radius is
        ' looked up for the element within CurGraphy.CalcArea. The formula strings below divide r
        ' by 1000 and label it in m.
        If Slanted Then
            r = SlantedPoleRadius
        Else
            r = ElevationLib.MemoryProperDataClass.GetPoleRadius(curEle, CurGraphy.CalcArea)
        End If
        '计算保护层
        CalcCoverLB(curEle, False)
        '计算柱子加大后的面积
        Dim conditionSideValue As Double = 0
        Dim conditionUpandDownValue As Double = 0
        Dim conditonKey As String = "LJFY13"
        ' When LJFY13 is configured, GetConditionValue fills the side and top/bottom values by
        ' reference. Otherwise both become Integer.MaxValue, so they compare equal and the shared
        ' single-calculation paths below can still be taken.
        If floorParam.calcCondition.Contains("LJFY13") Then
            GetConditionValue(conditonKey, conditionSideValue, conditionUpandDownValue)
        Else
            conditionSideValue = Integer.MaxValue
            conditionUpandDownValue = Integer.MaxValue
        End If
        ' Both values are scaled by 1,000,000 in Double arithmetic, so the MaxValue fallback does
        ' not overflow; a configured 0.5 becomes 500,000 before it reaches the area helpers.
        conditionSideValue = conditionSideValue * 1000 * 1000
        conditionUpandDownValue = conditionUpandDownValue * 1000 * 1000
        ' averPly is only written by GetPoleBoardAverPly through a reference argument. boardPly is
        ' declared outside the loop, so it stays 0 unless the 脚手架 branch assigns it.
        Dim averPly As Double = 0
        Dim boardPly As Double = 0
        '获得主龙骨最宽
        Dim knGirderBreath As Double = GetPoleThickestGirderOrBoard(curEle, CurGraphy, Nothing, colFloor)
        ' Computed once against the merged solid and passed to the area helpers; the non-unified
        ' 斜撑 and 拆除龙骨 branches pass it on as box only when their rule lists 集水坑.
        Dim ljyParam As Collection = GetLJYParam(curEle, totalSolid, colLJY)
        '凹凸尺寸
        Dim BHValue As Integer = -1
        Dim DHValue As Integer = -1
        ' Read from the element itself with GetProperValue; centerMaterial further down reads the
        ' same property name from the element's type with GetPropertyValue.
        Dim curTqd As String = RevitLib.RevitDBOClass.GetProperValue(curEle, PubModule.m_doc, "结构材质")
        Dim centerMate As String = String.Empty
        Dim boardCharac As String = ""
        GetTQD(curEle, curTqd, BHValue, DHValue, centerMate, boardCharac)
        ' bMS is derived from the material that GetTQD returns, not from curTqd directly.
        Dim bMS As Boolean = IsMs(centerMate)
        '每个构件名称个数
        Dim classCount As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        ' Both collections are keyed by item name. Branches that share one calculation add the
        ' very same result object to both.
        Dim UserValueDic As Collection = New Collection
        Dim QDValueDic As Collection = New Collection
        Dim curTypeName As String = ElevationLib.MemoryProperDataClass.CurType
        Dim topHeight As String = String.Empty
        '找出当前选中的方法
        '界面 原方法
        Dim m_CalcMoidfy As CptLib.CalcMethod = GetMethodValue("体积")
        Dim m_CalcMoidfy1 As CptLib.CalcMethod = GetMethodValue("柱模周长")
        Dim m_CalcMoidfy2 As CptLib.CalcMethod = GetMethodValue("柱模展开网面积")
        Dim m_CalcMoidfy3 As CptLib.CalcMethod = GetMethodValue("柱模厚度")
        '清单 原方法
        Dim m_CalcMoidfyQD As CptLib.CalcMethod = GetMethodQDValue("体积")
        Dim m_CalcMoidfyQD1 As CptLib.CalcMethod = GetMethodQDValue("柱模周长")
        Dim m_CalcMoidfyQD2 As CptLib.CalcMethod = GetMethodQDValue("柱模展开网面积")
        Dim m_CalcMoidfyQD3 As CptLib.CalcMethod = GetMethodQDValue("柱模厚度")
        '添加计算特征
        Dim strChar As String = ""
        ' strChar is extended by reference through each call in turn. The finished string is
        ' stamped onto every result created in the loop, so all characteristic additions must
        ' happen before the loop starts.
        AddCharacteristic(curEle, strChar)
        '添加斜墙高厚
        AddTQDCharacteristic(BHValue, DHValue, bMS, boardCharac, strChar)
        '添加材质
        Dim centerMaterial As String = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), "结构材质", PubModule.m_doc)
        ' The material comes from the element's type, looked up through its type id.
        AddCharacteristic("结构材质", centerMaterial, strChar)
        AddCharacteristic("设计标高", "全部", strChar)

        ' The radius and design height appear in metres, e.g. r = 450 gives 0.45.
        AddCharacteristic("柱半径", CTDbl(r / 1000), strChar)
        AddCharacteristic("设计高度", CTDbl(zcHeight / 1000), strChar)
        '添加批注
        AddAnnotation(curEle, strChar)
        ' A branch that ends in Continue For adds nothing to the dictionaries unless it called
        ' AddResult first.
        For Each drawItemName As String In classCount  '遍历各个名称
            ' curUserDic is fresh for every name and is filled by the deduction-check or
            ' board-thickness helpers for that name alone.
            Dim curUserDic As Collection = New Collection
            ' Two separate result objects start with the same characteristic and remark. resValue
            ' serves the user/定额 side and resValueQD the 清单 side, so helpers can fill them
            ' independently when the sides differ.
            Dim resValue As CptLib.CalcResult = New CptLib.CalcResult() With {.characteristic = strChar, .remark = GetRemark(curEle, curValue.cptClass, drawItemName)}
            Dim resValueQD As CptLib.CalcResult = New CptLib.CalcResult() With {.characteristic = strChar, .remark = GetRemark(curEle, curValue.cptClass, drawItemName)}
            Select Case (drawItemName)
                Case "二维择暗取浅"
                    ' The result is the class field height divided by 1000, e.g. 200 gives 0.2;
                    ' the same object goes into both dictionaries.
                    resValue.formula = "整板厚:" & CTDbl(height / 1000)
                    resValue.result = (height) / 1000
                    UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                    QDValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                Case "二维柱模周长"
                    resValue.formula = "柱半径(" & CTDbl(r / 1000) & ")*3.14*2+柱半径(" & CTDbl(r / 1000) & ")*3.14*2"
                    ' A radius of 300 gives (300 × 3.14 × 2 + 300 × 3.14 × 2) / 1000 = 3.768.
                    resValue.result = (r * 3.14 * 2 + r * 3.14 * 2) / 1000
                    UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                    QDValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                Case "二维柱模展开网面积"
                    '循环获得所有构件模型实体
                    Dim qmVol As Double = 0
                    ' Only solids whose graphics style is named "柱面高度" are summed. Solids with no
                    ' style element or another style are ignored, so the total can be 0.
                    For Each sol As Solid In curGirderSolid
                        Dim solStyle As GraphicsStyle = CType(m_doc.GetElement(sol.GraphicsStyleId), GraphicsStyle)
                        If solStyle IsNot Nothing Then
                            If solStyle.Name = "柱面高度" Then
                                ' Revit reports volume in cubic feet; multiplying by 304.8 three
                                ' times gives cubic millimetres, and dividing by 1000 three times
                                ' below gives cubic metres, e.g. 1 ft³ becomes about 0.0283.
                                qmVol += sol.Volume * 304.8 * 304.8 * 304.8
                            End If
                        End If
                    Next
                    ' The formula shows only the converted total, with no breakdown by solid.
                    resValue.formula = CTDbl(qmVol / 1000 / 1000 / 1000)
                    resValue.result = qmVol / 1000 / 1000 / 1000
                    ' resValue is passed to the deduction check before it is stored, so whatever
                    ' the check writes into it is what both dictionaries receive.
                    GetDedectionsCheckContent(curEle, curUserDic, ElevationLib.MemoryProperDataClass.CurType, drawItemName, resValue)
                    UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                    QDValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                Case "二维柱模厚度"
                    ' Without a graphics block for the element this name is skipped entirely, and
                    ' neither dictionary gets a key for it.
                    If curGirderObj Is Nothing Then
                        Continue For
                    End If
                    resValue.formula = CTDbl(height / 1000)
                    ' Same value as 二维择暗取浅, but it is only written when a graphics block exists.
                    resValue.result = height / 1000
                    UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                    QDValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                Case "定型模板_二维_模板"
                    ' AddTQDRemark receives both results, and then both remarks are assigned
                    ' volRemark. The 柘木 note is appended after that assignment, so it is kept.
                    AddTQDRemark(BHValue, DHValue, bMS, boardCharac, resValue, resValueQD)
                    resValue.remark = volRemark
                    resValueQD.remark = volRemark
                    If bWZM Then
                        resValue.remark &= "计算中不计算柘木;"
                        resValueQD.remark &= "计算中不计算柘木;"
                    End If
                    ' When the rules are not unified the branch ends here, after the remarks were
                    ' prepared, and neither dictionary receives this name.
                    If Not isQDDERule Then Continue For '清单与定额规则统一
                    Dim curUserValue As ArrayList = Nothing
                    Dim curQDValue As ArrayList = Nothing
                    ' GetUserDefineRule fills both rule lists by reference. Its Boolean result,
                    ' together with equal user and 清单 heights, decides whether one volume
                    ' calculation serves both sides; in that case the same resValue is stored
                    ' twice.
                    If GetUserDefineRule(curTypeName, drawItemName, curUserValue, curQDValue) AndAlso zcHeight = zcHeightQD Then
                        CalcKJZCircleVol(curEle, totalSolid, r, zcHeight, curUserValue, curGirderObj, resValue, drawItemName)
                        UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                        QDValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                    Else
                        ' This path is taken when the rule lookup returns False or the heights
                        ' differ, and each side is calculated with its own height and rule list.
                        CalcKJZCircleVol(curEle, totalSolid, r, zcHeight, curUserValue, curGirderObj, resValue, drawItemName)
                        ' Uses zcHeightQD and curQDValue and fills resValueQD, which is why this
                        ' path stores two different objects.
                        CalcKJZCircleVol(curEle, totalSolid, r, zcHeightQD, curQDValue, curGirderObj, resValueQD, drawItemName)
                        UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                        QDValueDic.Add(resValueQD, drawItemName, Nothing, Nothing)
                    End If
                Case "定型模板_二维_支撑及固定"
                    ' A non-empty template remark replaces the remark from GetRemark on both
                    ' sides, with a trailing semicolon.
                    If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                        resValue.remark = templeteRemark & ";"
                        resValueQD.remark = templeteRemark & ";"
                    End If
                    Dim upHeightValue As Integer = upheight - zcDownHeight
                    ' Each side gets its own 设计标高 note only when heights are counted and its
                    ' height exceeds CGCondition. With CGCondition 3600, a zcHeight of 4200 adds
                    ' the note on the user side, while a 清单 height of 3000 adds nothing.
                    If isPoleAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                        resValue.remark &= "设计标高:" & CTDbl(zcHeight) & ";"
                    End If
                    If isPoleAmountByHeight AndAlso zcHeightQD > PubModule.CGCondition Then
                        resValueQD.remark &= "设计标高:" & CTDbl(zcHeightQD) & ";"
                    End If

                    If bWJL Then
                        resValue.remark &= "计算中不计算禁溜;"
                        resValueQD.remark &= "计算中不计算禁溜;"
                    End If

                    If Not isQDDERule Then Continue For '清单与定额规则统一
                    Dim curUserValue As ArrayList = Nothing
                    Dim curQDValue As ArrayList = Nothing
                    ' Same shared-versus-separate rule as the 模板 branch, again using the volume
                    ' helper.
                    If GetUserDefineRule(curTypeName, drawItemName, curUserValue, curQDValue) AndAlso zcHeight = zcHeightQD Then
                        CalcKJZCircleVol(curEle, totalSolid, r, zcHeight, curUserValue, curGirderObj, resValue, drawItemName)
                        UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                        QDValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                    Else
                        CalcKJZCircleVol(curEle, totalSolid, r, zcHeight, curUserValue, curGirderObj, resValue, drawItemName)
                        CalcKJZCircleVol(curEle, totalSolid, r, zcHeightQD, curQDValue, curGirderObj, resValueQD, drawItemName)
                        UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                        QDValueDic.Add(resValueQD, drawItemName, Nothing, Nothing)
                    End If
                Case "定型模板_二维_钢柱箍"
                    ' The remark handling repeats the 支撑及固定 branch; only the calculation below
                    ' differs.
                    If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                        resValue.remark = templeteRemark & ";"
                        resValueQD.remark = templeteRemark & ";"
                    End If
                    Dim upHeightValue As Integer = upheight - zcDownHeight
                    If isPoleAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                        resValue.remark &= "设计标高:" & CTDbl(zcHeight) & ";"
                    End If
                    If isPoleAmountByHeight AndAlso zcHeightQD > PubModule.CGCondition Then
                        resValueQD.remark &= "设计标高:" & CTDbl(zcHeightQD) & ";"
                    End If
                    If bWJL Then
                        resValue.remark &= "计算中不计算禁溜;"
                        resValueQD.remark &= "计算中不计算禁溜;"
                    End If

                    If Not isQDDERule Then Continue For '清单与定额规则统一
                    Dim curUserValue As ArrayList = Nothing
                    Dim curQDValue As ArrayList = Nothing
                    ' Sharing also needs equal side and top/bottom condition values, because
                    ' CalcKJZCircleArea takes a condition value. In the separate path the user
                    ' side gets the side value and the 清单 side the top/bottom value.
                    If GetUserDefineRule(curTypeName, drawItemName, curUserValue, curQDValue) AndAlso zcHeight = zcHeightQD AndAlso conditionSideValue = conditionUpandDownValue Then
                        CalcKJZCircleArea(curEle, totalSolid, faceArr, r, zcHeight, curUserValue, conditionSideValue, ljyParam, resValue, drawItemName)
                        UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                        QDValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                    Else
                        CalcKJZCircleArea(curEle, totalSolid, faceArr, r, zcHeight, curUserValue, conditionSideValue, ljyParam, resValue, drawItemName)
                        CalcKJZCircleArea(curEle, totalSolid, faceArr, r, zcHeightQD, curQDValue, conditionUpandDownValue, ljyParam, resValueQD, drawItemName)
                        UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                        QDValueDic.Add(resValueQD, drawItemName, Nothing, Nothing)
                    End If
                Case "定型模板_二维_脚手架"
                    ' Under unified rules the scaffold is computed by CalcKJZCircleJSJ for each
                    ' side; otherwise a formula is evaluated inline below.
                    If PubModule.isQDDERule Then '清单与定额规则统一
                        If RevitLib.RevitDBOClass.GetProperValue(curEle, curEle.Document, "主要材料") = "现浇钢筋混凝土柱" Then
                            '柱子是混凝土不单独计算
                            Continue For
                        End If
                        Dim curUserValue As ArrayList = Nothing
                        Dim curQDValue As ArrayList = Nothing
                        If GetUserDefineRule(curTypeName, drawItemName, curUserValue, curQDValue) AndAlso zcHeight = zcHeightQD Then
                            CalcKJZCircleJSJ(curEle, totalSolid, faceArr, r, zcHeight, curUserValue, resValue, drawItemName)
                            UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                            QDValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                        Else
                            CalcKJZCircleJSJ(curEle, totalSolid, faceArr, r, zcHeight, curUserValue, resValue, drawItemName)
                            CalcKJZCircleJSJ(curEle, totalSolid, faceArr, r, zcHeightQD, curQDValue, resValueQD, drawItemName)
                            UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                            QDValueDic.Add(resValueQD, drawItemName, Nothing, Nothing)
                        End If
                    Else
                        ' This overload returns the user rule list directly. boardPly is
                        ' recomputed only when the list has entries, and colFloor is passed as the
                        ' overlapping objects only if the list contains 楼板.
                        Dim curUserValue As ArrayList = GetUserDefineRule(curTypeName, drawItemName)
                        Dim overObjs As Collection = Nothing
                        If curUserValue IsNot Nothing AndAlso curUserValue.Count > 0 Then
                            If curUserValue.Contains("楼板") Then
                                overObjs = colFloor
                            End If
                            Dim FloorValue As Double = 0
                            Dim WallValue As Double = 0
                            Dim GirderValue As Double = 0
                            ' GetPoleBoardAverPly also writes averPly, the floor, wall and girder
                            ' values and curUserDic by reference; only its return value is used
                            ' here.
                            boardPly = GetPoleBoardAverPly(curEle, CurGraphy, overObjs, Nothing, Nothing, Nothing, False, PubModule.CGCondition, averPly, FloorValue, WallValue, GirderValue, curUserDic)
                        End If
                        resValue.formula = "脚手架长" & CTDbl(r / 1000) & "m*脚手架高" & CTDbl(height / 1000) & "m*龙骨宽" & CTDbl(boardPly / 1000) & "m"
                        ' The result adds 3600 to the circumference and multiplies by height less
                        ' boardPly, then divides by 1,000,000: r = 300, height = 3000 and boardPly
                        ' = 0 give (1884 + 3600) × 3000 / 1,000,000 = 16.452.
                        resValue.result = (((r * 3.14 * 2 + 3600) * (height - boardPly))) / 1000 / 1000
                        ' Here the deduction check gets the face array rather than the element,
                        ' unlike the other branches.
                        GetDedectionsCheckContent(faceArr, curUserDic, ElevationLib.MemoryProperDataClass.CurType, drawItemName, resValue)
                        UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                        QDValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                    End If
                Case "定型模板_二维_安全密目网"
                    If Not isQDDERule Then Continue For '清单与定额规则统一
                    Dim curUserValue As ArrayList = Nothing
                    Dim curQDValue As ArrayList = Nothing
                    ' A shared calculation needs the same height, the same modes for 柱模展开网面积, 柱模厚度
                    ' and 体积, and equal condition values, since CalcKJZCircleCGArea takes all of
                    ' them. The upper height passed, zcUpHeight or zcUpHeightQD, follows the side.
                    If GetUserDefineRule(curTypeName, drawItemName, curUserValue, curQDValue) AndAlso zcHeight = zcHeightQD _
                        AndAlso m_CalcMoidfy2.mode = m_CalcMoidfyQD2.mode _
                        AndAlso m_CalcMoidfy3.mode = m_CalcMoidfyQD3.mode _
                        AndAlso m_CalcMoidfy.mode = m_CalcMoidfyQD.mode _
                        AndAlso conditionSideValue = conditionUpandDownValue Then
                        CalcKJZCircleCGArea(curEle, totalSolid, faceArr, r, zcHeight, zcUpHeight, curUserValue, m_CalcMoidfy2, m_CalcMoidfy3, m_CalcMoidfy, conditionSideValue, ljyParam, resValue, drawItemName, strChar)
                        UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                        QDValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                    Else
                        CalcKJZCircleCGArea(curEle, totalSolid, faceArr, r, zcHeight, zcUpHeight, curUserValue, m_CalcMoidfy2, m_CalcMoidfy3, m_CalcMoidfy, conditionSideValue, ljyParam, resValue, drawItemName, strChar)
                        CalcKJZCircleCGArea(curEle, totalSolid, faceArr, r, zcHeightQD, zcUpHeightQD, curQDValue, m_CalcMoidfyQD2, m_CalcMoidfyQD3, m_CalcMoidfyQD, conditionUpandDownValue, ljyParam, resValueQD, drawItemName, strChar)
                        UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                        QDValueDic.Add(resValueQD, drawItemName, Nothing, Nothing)
                    End If
                Case "定型模板_二维_斜撑"
                    ' These per-height collections become the value stored under the name, so this
                    ' branch stores a collection of results rather than a single result.
                    Dim qdValueDic1 As Collection = New Collection
                    Dim userValueDic1 As Collection = New Collection
                    ' When the rule name lacks "定额规则" and CGCondition is 0, the still-empty
                    ' collections go to AddResult and nothing is calculated.
                    If Not PubModule.curCalcRuleName.Contains("定额规则") AndAlso PubModule.CGCondition = 0 Then '非当前计算规则
                        AddResult(UserValueDic, QDValueDic, userValueDic1, qdValueDic1, drawItemName) '去除此构件计算
                        Continue For
                    End If

                    If PubModule.isQDDERule Then '清单与定额规则统一
                        Dim curUserValue As ArrayList = Nothing
                        Dim curQDValue As ArrayList = Nothing
                        If GetUserDefineRule(curTypeName, drawItemName, curUserValue, curQDValue) AndAlso zcHeight = zcHeightQD _
                            AndAlso m_CalcMoidfy2.mode = m_CalcMoidfyQD2.mode _
                            AndAlso m_CalcMoidfy3.mode = m_CalcMoidfyQD3.mode _
                            AndAlso m_CalcMoidfy.mode = m_CalcMoidfyQD.mode _
                            AndAlso conditionSideValue = conditionUpandDownValue Then
                            Dim CGYSUserDic As Collection = Nothing
                            Dim CGYSQDDic As Collection = Nothing
                            ' GetItemAddValue fills two flat collections by reference, and each is
                            ' read in pairs: item i is a value multiplied by 1000, and item i + 1
                            ' is the key for its result. For example, [3.6, "A", 4.5, "B"] gives
                            ' cy = 3600 stored under "A", then cy = 4500 under "B".
                            GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, drawItemName, "设计高度", CGYSUserDic, CGYSQDDic)
                            ' CGYSDic caches one result per listed value, so a repeated value is
                            ' calculated once and then copied. In this shared path the 清单 loop
                            ' reuses the same cache, which the condition above allows because it
                            ' required the same height, modes and condition value on both sides.
                            Dim CGYSDic As Collection = New Collection
                            If CGYSUserDic.Count > 0 Then '有长高比构件
                                For i = 1 To CGYSUserDic.Count Step 2
                                    If CGYSDic.Contains(CGYSUserDic(i)) Then
                                        ' The user loop uses resValueQD as its working object and
                                        ' the 清单 loop uses resValue. Every stored entry and cache
                                        ' value is the object returned by Copy, not the working
                                        ' object that the next pass overwrites.
                                        resValueQD = CType(CGYSDic(CGYSUserDic(i)), CptLib.CalcResult).Copy
                                        userValueDic1.Add(resValueQD.Copy, CGYSUserDic(i + 1))
                                    Else
                                        Dim cy As Double = CGYSUserDic(i) * 1000
                                        ' cy goes in alongside zcHeight, which still serves as the
                                        ' column height.
                                        CalcKJZCircleCGYSArea(curEle, totalSolid, faceArr, r, zcHeight, curUserValue, cy, m_CalcMoidfy2, m_CalcMoidfy3, m_CalcMoidfy, conditionSideValue, ljyParam, resValueQD, drawItemName, strChar)
                                        userValueDic1.Add(resValueQD.Copy, CGYSUserDic(i + 1))
                                        CGYSDic.Add(resValueQD.Copy, CGYSUserDic(i))
                                    End If
                                Next
                            End If
                            If CGYSQDDic.Count > 0 Then '有长高比构件
                                For i = 1 To CGYSQDDic.Count Step 2
                                    If CGYSDic.Contains(CGYSQDDic(i)) Then
                                        resValue = CType(CGYSDic(CGYSQDDic(i)), CptLib.CalcResult).Copy
                                        qdValueDic1.Add(resValue.Copy, CGYSQDDic(i + 1))
                                    Else
                                        ' Uses zcHeightQD, the 清单 modes and the top/bottom
                                        ' condition value, which this path has already required to
                                        ' equal the user ones.
                                        Dim cy As Double = CGYSQDDic(i) * 1000
                                        CalcKJZCircleCGYSArea(curEle, totalSolid, faceArr, r, zcHeightQD, curQDValue, cy, m_CalcMoidfyQD2, m_CalcMoidfyQD3, m_CalcMoidfyQD, conditionUpandDownValue, ljyParam, resValue, drawItemName, strChar)
                                        qdValueDic1.Add(resValue.Copy, CGYSQDDic(i + 1))
                                        CGYSDic.Add(resValue.Copy, CGYSQDDic(i))
                                    End If
                                Next
                            End If
                            ' The whole per-height collection is stored under the item name, and
                            ' Continue For skips the rest of the Select.
                            UserValueDic.Add(userValueDic1, drawItemName, Nothing, Nothing)
                            QDValueDic.Add(qdValueDic1, drawItemName, Nothing, Nothing)
                            Continue For
                        Else
                            Dim CGYSUserDic As Collection = Nothing
                            Dim CGYSQDDic As Collection = Nothing
                            GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, drawItemName, "设计高度", CGYSUserDic, CGYSQDDic)
                            Dim CGYSDic As Collection = New Collection
                            If CGYSUserDic.Count > 0 Then '有长高比构件
                                For i = 1 To CGYSUserDic.Count Step 2
                                    If CGYSDic.Contains(CGYSUserDic(i)) Then
                                        resValueQD = CType(CGYSDic(CGYSUserDic(i)), CptLib.CalcResult).Copy
                                        userValueDic1.Add(resValueQD.Copy, CGYSUserDic(i + 1))
                                    Else
                                        Dim cy As Double = CGYSUserDic(i) * 1000
                                        CalcKJZCircleCGYSArea(curEle, totalSolid, faceArr, r, zcHeight, curUserValue, cy, m_CalcMoidfy2, m_CalcMoidfy3, m_CalcMoidfy, conditionSideValue, ljyParam, resValueQD, drawItemName, strChar)
                                        userValueDic1.Add(resValueQD.Copy, CGYSUserDic(i + 1))
                                        CGYSDic.Add(resValueQD.Copy, CGYSUserDic(i))
                                    End If
                                Next
                            End If
                            ' When the sides differ, the 清单 loop caches in its own CGYSDicQD, so
                            ' each 清单 result is calculated with the 清单 height, modes and
                            ' top/bottom condition value instead of reusing user results.
                            Dim CGYSDicQD As Collection = New Collection
                            If CGYSQDDic.Count > 0 Then '有长高比构件
                                For i = 1 To CGYSQDDic.Count Step 2
                                    If CGYSDicQD.Contains(CGYSQDDic(i)) Then
                                        resValue = CType(CGYSDicQD(CGYSQDDic(i)), CptLib.CalcResult).Copy
                                        qdValueDic1.Add(resValue.Copy, CGYSQDDic(i + 1))
                                    Else
                                        Dim cy As Double = CGYSQDDic(i) * 1000
                                        CalcKJZCircleCGYSArea(curEle, totalSolid, faceArr, r, zcHeightQD, curQDValue, cy, m_CalcMoidfyQD2, m_CalcMoidfyQD3, m_CalcMoidfyQD, conditionUpandDownValue, ljyParam, resValue, drawItemName, strChar)
                                        qdValueDic1.Add(resValue.Copy, CGYSQDDic(i + 1))
                                        CGYSDicQD.Add(resValue.Copy, CGYSQDDic(i))
                                    End If
                                Next
                            End If
                            UserValueDic.Add(userValueDic1, drawItemName, Nothing, Nothing)
                            QDValueDic.Add(qdValueDic1, drawItemName, Nothing, Nothing)
                            Continue For
                        End If
                    Else
                        ' Outside unified rules, a 柱模展开网面积 mode of "不计算" stores the still-empty
                        ' collections and skips this name.
                        If m_CalcMoidfy2.mode = "不计算" Then
                            AddResult(UserValueDic, QDValueDic, userValueDic1, qdValueDic1, drawItemName)
                            Continue For
                        End If
                        Dim high As Double = 0
                        ' These single-return overloads give the 清单 and user lists directly, in
                        ' the same value-then-key pairs.
                        Dim CGYSQDDic As Collection = GetQDAddValue(ElevationLib.MemoryProperDataClass.CurType, drawItemName, "设计高度")
                        Dim highQD As Double = 0
                        Dim CGYSUserDic As Collection = GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, drawItemName, "设计高度")
                        '如果有构件特征添加
                        Dim curUserValue As ArrayList = GetUserDefineRule(curTypeName, drawItemName)
                        ' overObjs collects the neighbouring element sets named by the user rule.
                        ' overExit becomes True only when the 凿毛 or 凿洞 filters return intersecting
                        ' elements; the other entries assign whole collections without touching
                        ' it.
                        Dim overObjs As New PoleAreaInterElem()
                        Dim overExit As Boolean = False '判断是否有用户选定的构件
                        Dim box As Collection = Nothing
                        If curUserValue IsNot Nothing AndAlso curUserValue.Count > 0 Then
                            If curUserValue.Contains("凿毛") Then
                                overObjs.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                If overObjs.colInterZM IsNot Nothing AndAlso overObjs.colInterZM.Count > 0 Then
                                    overExit = True
                                End If
                            End If
                            If curUserValue.Contains("凿洞") Then
                                overObjs.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                If overObjs.colInterZD IsNot Nothing AndAlso overObjs.colInterZD.Count > 0 Then
                                    overExit = True
                                End If
                            End If
                            If curUserValue.Contains("柱") Then
                                overObjs.colInterPole = colPole
                                overObjs.listInterRFQPole = colRFQPole
                            End If
                            If curUserValue.Contains("连梁") Then
                                overObjs.colInterTWall = colTwall
                            End If
                            If curUserValue.Contains("龙骨") Then
                                overObjs.colInterGirder = colGirder
                                overObjs.listInterRFQGirder = colRFQGirder
                            End If
                            If curUserValue.Contains("楼板") Then
                                overObjs.colInterBoard = colFloor
                            End If
                            If curUserValue.Contains("楼梯休息板") Then
                                overObjs.colInterStairsLanding = colStairsLanding
                            End If
                            If curUserValue.Contains("基础") Then
                                overObjs.colInterJCL = colJCL
                            End If
                            If curUserValue.Contains("集水坑") Then
                                ' box stays Nothing unless 集水坑 is listed, in which case the
                                ' precomputed ljyParam is passed on.
                                box = ljyParam
                                overObjs.colInterLJY = colLJY
                            End If
                        End If
                        Dim CGYSDic As Collection = New Collection
                        ' This 清单 loop uses zcHeight and the interface-side modes and side
                        ' condition value. A listed height at or above zcHeight adds nothing and
                        ' is not cached.
                        If CGYSQDDic.Count > 0 Then '清单有长高比构件
                            For i = 1 To CGYSQDDic.Count Step 2
                                If CGYSDic.Contains(CGYSQDDic(i)) Then
                                    resValue = CType(CGYSDic(CGYSQDDic(i)), CptLib.CalcResult).Copy
                                    qdValueDic1.Add(resValue.Copy, CGYSQDDic(i + 1))
                                Else
                                    high = CGYSQDDic(i) * 1000
                                    If zcHeight > high Then
                                        ' The result is seeded with the circumference before
                                        ' CalcPoleCGModule receives it, e.g. r = 300 gives 1884 /
                                        ' 1000 = 1.884.
                                        resValue.formula = "柱混凝土周长" & CTDbl(r / 1000) & "m*3.14*2"
                                        resValue.result = r * 3.14 * 2 / 1000
                                        CalcPoleCGModule(curEle, totalSolid, faceArr, True, overExit, high, conditionSideValue, m_CalcMoidfy3.mode, m_CalcMoidfy.mode, m_CalcMoidfy2.mode, overObjs, box, drawItemName, resValue, curUserDic, strChar)
                                        qdValueDic1.Add(resValue.Copy, CGYSQDDic(i + 1))
                                        CGYSDic.Add(resValue.Copy, CGYSQDDic(i))
                                    End If
                                End If
                            Next
                        End If
                        ' The user loop has no cache, so a repeated height is calculated again; it
                        ' writes into resValueQD.
                        If CGYSUserDic.Count > 0 Then '有长高比构件
                            For i = 1 To CGYSUserDic.Count Step 2
                                highQD = CGYSUserDic(i) * 1000
                                If zcHeight > highQD Then
                                    resValueQD.formula = "柱混凝土周长" & CTDbl(r / 1000) & "m*3.14*2"
                                    resValueQD.result = r * 3.14 * 2 / 1000
                                    CalcPoleCGModule(curEle, totalSolid, faceArr, True, overExit, highQD, conditionSideValue, m_CalcMoidfy3.mode, m_CalcMoidfy.mode, m_CalcMoidfy2.mode, overObjs, box, drawItemName, resValueQD, curUserDic, strChar)
                                    userValueDic1.Add(resValueQD.Copy, CGYSUserDic(i + 1))
                                End If
                            Next
                        End If
                        ' AddResult receives both per-height collections, which stay empty when no
                        ' listed height is below zcHeight.
                        AddResult(UserValueDic, QDValueDic, userValueDic1, qdValueDic1, drawItemName)
                        Continue For
                    End If
                ' Mirrors 斜撑 with CalcKJZCircleCGYXArea and CalcPoleCGModule1. Its early exit
                ' passes the single resValue to AddResult instead of empty collections.
                Case "定型模板_二维_拆除龙骨"
                    If Not PubModule.curCalcRuleName.Contains("定额规则") AndAlso PubModule.CGCondition = 0 Then '非当前计算规则
                        AddResult(UserValueDic, QDValueDic, resValue, drawItemName) '去除此构件计算
                        Continue For
                    End If
                    Dim qdValueDic1 As Collection = New Collection
                    Dim userValueDic1 As Collection = New Collection
                    If PubModule.isQDDERule Then '清单与定额规则统一
                        Dim curUserValue As ArrayList = Nothing
                        Dim curQDValue As ArrayList = Nothing
                        If GetUserDefineRule(curTypeName, drawItemName, curUserValue, curQDValue) AndAlso zcHeight = zcHeightQD _
                            AndAlso m_CalcMoidfy2.mode = m_CalcMoidfyQD2.mode _
                            AndAlso m_CalcMoidfy3.mode = m_CalcMoidfyQD3.mode _
                            AndAlso m_CalcMoidfy.mode = m_CalcMoidfyQD.mode _
                            AndAlso conditionSideValue = conditionUpandDownValue Then
                            Dim CGYSUserDic As Collection = Nothing
                            Dim CGYSQDDic As Collection = Nothing
                            GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, drawItemName, "设计高度", CGYSUserDic, CGYSQDDic)
                            Dim CGYSDic As Collection = New Collection
                            If CGYSUserDic.Count > 0 Then '有长高比构件
                                For i = 1 To CGYSUserDic.Count Step 2
                                    If CGYSDic.Contains(CGYSUserDic(i)) Then
                                        resValueQD = CType(CGYSDic(CGYSUserDic(i)), CptLib.CalcResult).Copy
                                        userValueDic1.Add(resValueQD.Copy, CGYSUserDic(i + 1))
                                    Else
                                        Dim cy As Double = CGYSUserDic(i) * 1000
                                        CalcKJZCircleCGYXArea(curEle, totalSolid, faceArr, r, zcHeight, curUserValue, cy, m_CalcMoidfy2, m_CalcMoidfy3, m_CalcMoidfy, conditionSideValue, ljyParam, resValueQD, drawItemName, strChar)
                                        userValueDic1.Add(resValueQD.Copy, CGYSUserDic(i + 1))
                                        CGYSDic.Add(resValueQD.Copy, CGYSUserDic(i))
                                    End If
                                Next
                            End If
                            If CGYSQDDic.Count > 0 Then '有长高比构件
                                For i = 1 To CGYSQDDic.Count Step 2
                                    If CGYSDic.Contains(CGYSQDDic(i)) Then
                                        resValue = CType(CGYSDic(CGYSQDDic(i)), CptLib.CalcResult).Copy
                                        qdValueDic1.Add(resValue.Copy, CGYSQDDic(i + 1))
                                    Else
                                        Dim cy As Double = CGYSQDDic(i) * 1000
                                        CalcKJZCircleCGYXArea(curEle, totalSolid, faceArr, r, zcHeightQD, curQDValue, cy, m_CalcMoidfyQD2, m_CalcMoidfyQD3, m_CalcMoidfyQD, conditionUpandDownValue, ljyParam, resValue, drawItemName, strChar)
                                        qdValueDic1.Add(resValue.Copy, CGYSQDDic(i + 1))
                                        CGYSDic.Add(resValue.Copy, CGYSQDDic(i))
                                    End If
                                Next
                            End If
                            UserValueDic.Add(userValueDic1, drawItemName, Nothing, Nothing)
                            QDValueDic.Add(qdValueDic1, drawItemName, Nothing, Nothing)
                            Continue For
                        Else
                            Dim CGYSUserDic As Collection = Nothing
                            Dim CGYSQDDic As Collection = Nothing
                            GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, drawItemName, "设计高度", CGYSUserDic, CGYSQDDic)
                            Dim CGYSDic As Collection = New Collection
                            If CGYSUserDic.Count > 0 Then '有长高比构件
                                For i = 1 To CGYSUserDic.Count Step 2
                                    If CGYSDic.Contains(CGYSUserDic(i)) Then
                                        resValueQD = CType(CGYSDic(CGYSUserDic(i)), CptLib.CalcResult).Copy
                                        userValueDic1.Add(resValueQD.Copy, CGYSUserDic(i + 1))
                                    Else
                                        Dim cy As Double = CGYSUserDic(i) * 1000
                                        CalcKJZCircleCGYXArea(curEle, totalSolid, faceArr, r, zcHeight, curUserValue, cy, m_CalcMoidfy2, m_CalcMoidfy3, m_CalcMoidfy, conditionSideValue, ljyParam, resValueQD, drawItemName, strChar)
                                        userValueDic1.Add(resValueQD.Copy, CGYSUserDic(i + 1))
                                        CGYSDic.Add(resValueQD.Copy, CGYSUserDic(i))
                                    End If
                                Next
                            End If
                            Dim CGYSDicQD As Collection = New Collection
                            If CGYSQDDic.Count > 0 Then '有长高比构件
                                For i = 1 To CGYSQDDic.Count Step 2
                                    If CGYSDicQD.Contains(CGYSQDDic(i)) Then
                                        resValue = CType(CGYSDicQD(CGYSQDDic(i)), CptLib.CalcResult).Copy
                                        qdValueDic1.Add(resValue.Copy, CGYSQDDic(i + 1))
                                    Else
                                        Dim cy As Double = CGYSQDDic(i) * 1000
                                        CalcKJZCircleCGYXArea(curEle, totalSolid, faceArr, r, zcHeightQD, curQDValue, cy, m_CalcMoidfyQD2, m_CalcMoidfyQD3, m_CalcMoidfyQD, conditionUpandDownValue, ljyParam, resValue, drawItemName, strChar)
                                        qdValueDic1.Add(resValue.Copy, CGYSQDDic(i + 1))
                                        CGYSDicQD.Add(resValue.Copy, CGYSQDDic(i))
                                    End If
                                Next
                            End If
                            UserValueDic.Add(userValueDic1, drawItemName, Nothing, Nothing)
                            QDValueDic.Add(qdValueDic1, drawItemName, Nothing, Nothing)
                            Continue For
                        End If
                    Else
                        ' The "不计算" exit here also passes the single resValue rather than
                        ' collections.
                        If m_CalcMoidfy2.mode = "不计算" Then
                            AddResult(UserValueDic, QDValueDic, resValue, drawItemName)
                            Continue For
                        End If
                        Dim high As Double = 0
                        Dim CGYSQDDic As Collection = GetQDAddValue(ElevationLib.MemoryProperDataClass.CurType, drawItemName, "设计高度")
                        Dim highQD As Double = 0
                        Dim CGYSUserDic As Collection = GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, drawItemName, "设计高度")
                        '如果有构件特征添加
                        Dim curUserValue As ArrayList = GetUserDefineRule(curTypeName, drawItemName)
                        Dim overObjs As New PoleAreaInterElem()
                        Dim overExit As Boolean = False '判断是否有用户选定的构件
                        Dim box As Collection = Nothing
                        If curUserValue IsNot Nothing AndAlso curUserValue.Count > 0 Then
                            If curUserValue.Contains("凿毛") Then
                                overObjs.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                If overObjs.colInterZM IsNot Nothing AndAlso overObjs.colInterZM.Count > 0 Then
                                    overExit = True
                                End If
                            End If
                            If curUserValue.Contains("凿洞") Then
                                overObjs.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                If overObjs.colInterZD IsNot Nothing AndAlso overObjs.colInterZD.Count > 0 Then
                                    overExit = True
                                End If
                            End If
                            If curUserValue.Contains("柱") Then
                                overObjs.colInterPole = colPole
                                overObjs.listInterRFQPole = colRFQPole
                            End If
                            If curUserValue.Contains("连梁") Then
                                overObjs.colInterTWall = colTwall
                            End If
                            If curUserValue.Contains("龙骨") Then
                                overObjs.colInterGirder = colGirder
                                overObjs.listInterRFQGirder = colRFQGirder
                            End If
                            If curUserValue.Contains("楼板") Then
                                overObjs.colInterBoard = colFloor
                            End If
                            If curUserValue.Contains("楼梯休息板") Then
                                overObjs.colInterStairsLanding = colStairsLanding
                            End If
                            If curUserValue.Contains("基础") Then
                                overObjs.colInterJCL = colJCL
                            End If
                            If curUserValue.Contains("集水坑") Then
                                box = ljyParam
                                overObjs.colInterLJY = colLJY
                            End If
                        End If
                        Dim CGYSDic As Collection = New Collection
                        ' Pairs and cache work as in the 斜撑 branch.
                        If CGYSQDDic.Count > 0 Then '清单有长高比构件
                            For i = 1 To CGYSQDDic.Count Step 2
                                If CGYSDic.Contains(CGYSQDDic(i)) Then
                                    resValue = CType(CGYSDic(CGYSQDDic(i)), CptLib.CalcResult).Copy
                                    qdValueDic1.Add(resValue.Copy, CGYSQDDic(i + 1))
                                Else
                                    high = CGYSQDDic(i) * 1000
                                    ' Unlike 斜撑, the test compares zcHeight with CGCondition, so
                                    ' either every listed height is used or none is; high is only
                                    ' passed on to CalcPoleCGModule1.
                                    If zcHeight > PubModule.CGCondition Then
                                        resValue.formula = "柱混凝土周长" & CTDbl(r / 1000) & "m*3.14*2"
                                        resValue.result = r * 3.14 * 2 / 1000
                                        CalcPoleCGModule1(curEle, totalSolid, faceArr, True, overExit, high, conditionSideValue, m_CalcMoidfy3.mode, m_CalcMoidfy.mode, m_CalcMoidfy2.mode, overObjs, box, drawItemName, resValue, strChar)
                                        qdValueDic1.Add(resValue.Copy, CGYSQDDic(i + 1))
                                        CGYSDic.Add(resValue.Copy, CGYSQDDic(i))
                                    End If
                                End If
                            Next
                        End If
                        If CGYSUserDic.Count > 0 Then '有长高比构件
                            For i = 1 To CGYSUserDic.Count Step 2
                                highQD = CGYSUserDic(i) * 1000
                                ' Same CGCondition test for the user list, with no cache, writing
                                ' into resValueQD.
                                If zcHeight > PubModule.CGCondition Then
                                    resValueQD.formula = "柱混凝土周长" & CTDbl(r / 1000) & "m*3.14*2"
                                    resValueQD.result = r * 3.14 * 2 / 1000
                                    CalcPoleCGModule1(curEle, totalSolid, faceArr, True, overExit, highQD, conditionSideValue, m_CalcMoidfy3.mode, m_CalcMoidfy.mode, m_CalcMoidfy2.mode, overObjs, box, drawItemName, resValueQD, strChar)
                                    userValueDic1.Add(resValueQD.Copy, CGYSUserDic(i + 1))
                                End If
                            Next
                        End If
                        AddResult(UserValueDic, QDValueDic, userValueDic1, qdValueDic1, drawItemName)
                        Continue For
                    End If
                ' The result is a fixed zero with an empty formula, which the deduction check
                ' receives before both dictionaries store it.
                Case "定型钢筋混凝土"
                    resValue.result = 0
                    resValue.formula = ""
                    GetDedectionsCheckContent(curEle, curUserDic, ElevationLib.MemoryProperDataClass.CurType, drawItemName, resValue)
                    UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                    QDValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                Case "定型模板_二维_凿毛"
                    ' The item needs user-defined rules and a 柱模周长 mode other than "不计算";
                    ' otherwise it is skipped without an entry.
                    If Not PubModule.IsUserDefineRule OrElse m_CalcMoidfy1.mode = "不计算" Then Continue For
                    Dim curUserValue As ArrayList = Nothing
                    Dim curQDValue As ArrayList = Nothing
                    ' Sharing requires equal heights and matching modes for 柱模周长, 柱模厚度 and 体积, the
                    ' three choices CalcKJZCircleCGVol receives. knGirderBreath goes to both sides
                    ' unchanged.
                    If GetUserDefineRule(curTypeName, drawItemName, curUserValue, curQDValue) AndAlso zcHeight = zcHeightQD _
                        AndAlso m_CalcMoidfy1.mode = m_CalcMoidfyQD1.mode AndAlso m_CalcMoidfy3.mode = m_CalcMoidfyQD3.mode AndAlso m_CalcMoidfy.mode = m_CalcMoidfyQD.mode Then
                        CalcKJZCircleCGVol(curEle, totalSolid, r, zcHeight, curUserValue, m_CalcMoidfy1, m_CalcMoidfy3, m_CalcMoidfy, curGirderObj, knGirderBreath, resValue, drawItemName, strChar)
                        UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                        QDValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                    Else
                        CalcKJZCircleCGVol(curEle, totalSolid, r, zcHeight, curUserValue, m_CalcMoidfy1, m_CalcMoidfy3, m_CalcMoidfy, curGirderObj, knGirderBreath, resValue, drawItemName, strChar)
                        CalcKJZCircleCGVol(curEle, totalSolid, r, zcHeightQD, curQDValue, m_CalcMoidfyQD1, m_CalcMoidfyQD3, m_CalcMoidfyQD, curGirderObj, knGirderBreath, resValueQD, drawItemName, strChar)
                        UserValueDic.Add(resValue, drawItemName, Nothing, Nothing)
                        QDValueDic.Add(resValueQD, drawItemName, Nothing, Nothing)
                    End If
                Case Else
                    ' Unmatched names only reset the formula and result of the class field
                    ' curValue; neither dictionary gets an entry.
                    curValue.formula = ""
                    curValue.result = 0
            End Select

        Next
        ' Each dictionary first goes to GetItemResult with its own mode, ZDYDE for the user side
        ' and ZDYQD for 清单. GetQDResult then works on both together, and GetEnterpriseResult runs
        ' last on the 清单 side only.
        If PubModule.isQDDERule Then '清单与定额规则统一
            GetItemResult(UserValueDic, BaseGraphy.Mode.ZDYDE)
            GetItemResult(QDValueDic, BaseGraphy.Mode.ZDYQD)
            Call GetQDResult(UserValueDic, QDValueDic)
            GetEnterpriseResult(QDValueDic)
        End If
    End Sub
End Class
