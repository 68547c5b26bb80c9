' Computes the quantity items of one rectangular column from its x and y side lengths in
' millimetres. It fills two parallel collections keyed by item name, curResult and curResultQD. It
' first gathers inputs shared by every item: the Revit solids and their union, the faces, two
' height limits, the deduction flags and one characteristic string. A loop over the item names
' from GetClassnameCount then picks a calculation for each name. Most cases compute once and share
' the result when the main and QD settings match, and compute twice when they differ. When
' PubModule.isQDDERule is set, both collections are post-processed in a fixed order at the end.
Imports Autodesk.Revit.DB
Imports CADLib.CADApplication
Imports System.Windows.Forms
Imports Autodesk.Revit.UI
Imports Autodesk.Revit
Imports CADLib
Imports Autodesk.Revit.DB.Architecture
Imports System.Math
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib
Imports RevitLib
Imports RevitLib.RevitExtensionClass
Imports RevitLib.RevitDBOClass
Imports CptLib.SqliteHelper
Imports CptLib
Imports CptLib.PublicClass

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 矩形柱计算
    ''' </summary>
    ''' <param name="xVal">x边长</param>
    ''' <param name="yVal">y边长</param>
    Private Sub CalcKJZRect(xVal As Integer, yVal As Integer)
        '爆点截面扣减操作
        Dim boomObj As GraphicsBlock = GetXGAreaObj(curEle)
        ' Reads every solid of curEle at the Fine detail level. proSod keeps the solids separate
        ' so the reCalcLength case can pick them by graphics style, while the merged unionSod is
        ' what the area and volume helpers receive.
        Dim proSod() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        Dim unionSod As Solid = Intersect.GetUnionSolid(proSod)
        ' The faces come from the merged solid rather than from proSod. They are reused by
        ' CalcKJZrectArea, CalcKJZRectJSJ, CalcKJZRectCGArea, the CG area helpers and the
        ' check-content call of the kJqdmSam case.
        Dim faces As Autodesk.Revit.DB.FaceArray = GetPoleMoudle(unionSod)
        '模板面积
        CalcCoverLB(curEle, False)

        '构件高度默认值
        Dim definesheight As Double = 0
        ' Both height limits start at 0 and are filled by GetConditionValue only when the
        ' calculation conditions contain heightString. The main limit feeds the curResult
        ' calculations and the QD limit feeds the curResultQD ones.
        Dim definesheightQD As Double = 0
        '获取构件高度默认条件
        Dim condi As String = heightString
        If floorParam.calcCondition.Contains(heightString) Then
            GetConditionValue(condi, definesheight, definesheightQD)
        Else
            ' Without the condition, both limits fall back to Integer.MaxValue (2,147,483,647)
            ' before the scaling below.
            definesheight = Integer.MaxValue
            definesheightQD = Integer.MaxValue
        End If
        '构件默认值mm单位转换
        definesheight = definesheight * 1000 * 1000
        ' Both limits are multiplied by 1,000,000; in the fallback branch this gives about
        ' 2.147e15, which a Double holds without overflow. The scaled values are later compared
        ' for equality to decide whether the main and QD area calculations can share one result.
        definesheightQD = definesheightQD * 1000 * 1000

        '梁板降减取值
        Dim isTQD As Boolean = True
        ' isTQD stays True when the tqdMSX option is absent. When the option is present, isTQD is
        ' True only if its stored value equals redExtMember. It decides whether ConSingleRemark is
        ' appended in the zcYString case.
        If (floorParam.colTQDMSXType.Contains(tqdMSX)) Then
            If (floorParam.colTQDMSXType.Item(tqdMSX) = redExtMember) Then
                isTQD = True
            Else
                isTQD = False
            End If
        End If
        '过圈梁不计算降减
        Dim isquan As Boolean = True
        ' isquan follows the same rule for the quanMSX option: True when the option is absent or
        ' equals redExtMember. It governs the ConSingleRemark suffix in the zcYoneString and
        ' CSString cases.
        If (floorParam.colTQDMSXType.Contains(quanMSX)) Then
            If (floorParam.colTQDMSXType.Item(quanMSX) = redExtMember) Then
                isquan = True
            Else
                isquan = False
            End If
        End If

        ' boardPly and preZDYDJValue are used only in the non-QDDE branch of the kJqdmSam case,
        ' where preZDYDJValue is subtracted from the height. preZDYDJValue is declared at method
        ' level and stays 0 unless GetPoleBoardAverPly sets it.
        Dim boardPly As Double = 0
        Dim preZDYDJValue As Double = 0
        ' Computed once before the loop and consumed only by CalcKJZRectCGVol in the kJygString
        ' case, on both the main and the QD pass.
        Dim preZDYAxisQD As Double = GetPoleThickestGirderOrBoard(curEle, CurGraphy, Nothing, colFloor)
        '根据相交图层获取套用计算规则
        Dim colInterBoard As Collection = GetLJYParam(curEle, unionSod, colLJY)

        '地梁位置
        Dim indexDL As Integer = -1
        '图层类型到底梁
        Dim indexLayer As Integer = -1
        '选中构件属于的图层类型
        Dim pLayerType As String = String.Empty
        '选中构件属于图层类型所在的构件选项
        Dim tqdLayerType As String = ""
        '获取提取底梁信息
        Dim sectionName As String = RevitDBOClass.GetProperValue(curEle, PubModule.m_doc, PubModule.MScodeName)
        ' GetTQD receives indexDL, indexLayer, pLayerType and tqdLayerType after they are set to
        ' -1 and empty strings. The same four values later drive IsMs, AddTQDCharacteristic and
        ' AddTQDRemark, so GetTQD has to run before any of them.
        GetTQD(curEle, sectionName, indexDL, indexLayer, pLayerType, tqdLayerType)
        '是否是墙柱面
        Dim iszhumsx As Boolean = IsMs(pLayerType)

        '不同类型构件对应多个具体构件
        Dim curResultCount As Collection = GetClassnameCount(curType)
        ' curResult and curResultQD are VB Collections keyed by item name. Collection.Add throws
        ' ArgumentException on a duplicate key, so each name from curResultCount can be stored at
        ' most once in each.
        Dim curResult As New Collection
        Dim curResultQD As New Collection
        ' curTypeName is the type key passed to every GetUserDefineRule call in the loop.
        Dim curTypeName As String = curType
        '其他直接类型name
        Dim otherType As String = String.Empty

        ' All four main methods and all four QD methods are looked up with an empty key. Their
        ' modes are compared pairwise in the beamString, roomUnit, roomTimesUnit and kJygString
        ' cases to decide whether one calculation can serve both collections.
        Dim curMethodArea As CalcMethod = GetMethodValue("")
        Dim curMethodVol As CalcMethod = GetMethodValue("")
        Dim curMethodLen As CalcMethod = GetMethodValue("")
        Dim curMethodCG As CalcMethod = GetMethodValue("")
        Dim curMethodAreaQD As CalcMethod = GetMethodQDValue("")
        Dim curMethodVolQD As CalcMethod = GetMethodQDValue("")
        Dim curMethodLenQD As CalcMethod = GetMethodQDValue("")
        Dim curMethodCGQD As CalcMethod = GetMethodQDValue("")

        '获取构件信息
        Dim JZType As String = RevitDBOClass.GetProperValue(curEle, curEle.Document, kjzXX)

        '构件特征描述
        Dim characteristic As String = ""
        ' characteristic is built up once, before the loop, by a series of AddCharacteristic
        ' calls. Every CalcResult created in the loop starts with this same string, so all items
        ' of the element carry one description.
        AddCharacteristic(curEle, characteristic)

        '添加降减特征
        AddTQDCharacteristic(indexDL, indexLayer, iszhumsx, tqdLayerType, characteristic)

        '名称类型
        Dim nameType As String = RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), "类型名称", PubModule.m_doc)
        ' The type name is read from the element's type through its 类型名称 parameter and added as a
        ' characteristic under that same label.
        AddCharacteristic("类型名称", nameType, characteristic)

        AddCharacteristic("成员类型", "柱", characteristic)
        '构件周长
        Dim perimeter As Double = (xVal + yVal) * 2 / 1000
        ' Example: xVal = 400 and yVal = 600 give (400 + 600) * 2 / 1000 = 2.0, the perimeter in
        ' metres. The same perimeter is later passed to GetLenInstanceRemark.
        AddCharacteristic("构件周长(m)", CTDbl(perimeter), characteristic)

        AddCharacteristic(kjzXX, JZType, characteristic)
        ' height and zcHeight are divided by 1000 for display, so they are held in millimetres; a
        ' height of 3000 is shown as 3.0.
        AddCharacteristic("构件高度(m)", CTDbl(height / 1000), characteristic)
        AddCharacteristic("构件周长高度(m)", CTDbl(zcHeight / 1000), characteristic)

        ' AddAnnotation is the last step that edits characteristic, so every result built in the
        ' loop receives the finished string.
        AddAnnotation(curEle, characteristic)

        ' Each pass creates a fresh colRuleResult and fresh CalcResult objects. A case that ends
        ' with Continue For after an Add has stored its result. A name that reaches an early
        ' Continue For, or Case Else, stores nothing, so its key is absent from both collections.
        For Each name As String In curResultCount
            '构件明细集合
            Dim colRuleResult As New Collection
            ' calcResult and calcResultQD start identical. Where one calculation serves both
            ' sides, the same calcResult instance is added to both collections, so a later change
            ' to that object shows in both.
            Dim calcResult As New CptLib.CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, name)}
            Dim calcResultQD As New CptLib.CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, name)}

            Select Case name
                Case "构件高度(m)"
                    ' Example: height = 3000 gives a result of 3.0 and a formula of heightString
                    ' followed by 3.
                    calcResult.formula = heightString & CTDbl(height / 1000)
                    calcResult.result = height / 1000
                    curResult.Add(calcResult, name)
                    curResultQD.Add(calcResult, name)
                    Continue For
                Case preArea
                    ' Example: xVal = 400 and yVal = 600 give 400 * 600 / 1000 / 1000 = 0.24. Both
                    ' sides appear in metres in the formula.
                    calcResult.formula = xString & CTDbl(xVal / 1000) & timesString & CTDbl(yVal / 1000)
                    calcResult.result = xVal * yVal / 1000 / 1000

                    curResult.Add(calcResult, name)
                    curResultQD.Add(calcResult, name)
                    Continue For
                Case reCalcLength
                    '计算长度
                    Dim totalLen As Double = 0
                    ' Only solids in proSod whose graphics style name equals reCalcxg are counted.
                    ' A solid whose style element is Nothing is skipped.
                    For Each sod As Solid In proSod
                        Dim geostyle As GraphicsStyle = PubModule.m_doc.GetElement(sod.GraphicsStyleId)
                        If geostyle IsNot Nothing Then
                            If geostyle.Name = reCalcxg Then
                                ' Revit reports volume in cubic feet, and multiplying by 304.8
                                ' three times converts it to cubic millimetres. Example: 0.5 ft³
                                ' becomes about 14,158,423 mm³, which the division by 10^9 below
                                ' turns into about 0.0142 m³.
                                totalLen += sod.Volume * 304.8 * 304.8 * 304.8
                            End If
                        End If
                    Next
                    ' The summed volume is divided by 1000 three times to give cubic metres. With
                    ' no matching solid, both the formula and the result are 0.
                    calcResult.formula = CTDbl(totalLen / 1000 / 1000 / 1000)
                    calcResult.result = totalLen / 1000 / 1000 / 1000

                    '获取检测类型的项目内容
                    GetDedectionsCheckContent(curEle, colRuleResult, curType, name, calcResult)

                    ' The same object goes to both collections, so the main and QD sides report
                    ' identical figures for this item.
                    curResult.Add(calcResult, name)
                    curResultQD.Add(calcResult, name)
                    Continue For
                Case zcXString
                    ' When GetXGAreaObj returned Nothing, this item is skipped and neither
                    ' collection receives a zcXString entry.
                    If boomObj Is Nothing Then
                        Continue For
                    End If
                    calcResult.formula = CTDbl(height / 1000)
                    calcResult.result = height / 1000
                    ' The zcXString item reports the height in metres and is shared by both
                    ' collections.
                    curResult.Add(calcResult, name)
                    curResultQD.Add(calcResult, name)
                    Continue For
                Case zcYString
                    ' AddTQDRemark receives both results. The two remark fields are then set to
                    ' volRemark, and only the ConSingleRemark suffix and GetLenInstanceRemark
                    ' extend them afterwards.
                    AddTQDRemark(indexDL, indexLayer, iszhumsx, tqdLayerType, calcResult, calcResultQD)
                    calcResult.remark = volRemark
                    calcResultQD.remark = volRemark
                    '计算规则
                    If isTQD Then
                        ' ConSingleRemark is appended to both remarks only when isTQD is True.
                        calcResult.remark &= PubModule.ConSingleRemark
                        calcResultQD.remark &= PubModule.ConSingleRemark
                    End If
                    Dim verCalcRule As String = zcString
                    ' verCalcRule is a local copy of zcString, handed to GetLenInstanceRemark
                    ' together with the perimeter in metres and both remarks.
                    GetLenInstanceRemark(verCalcRule, floorParam.calcCondition, perimeter, calcResult.remark, calcResultQD.remark)

                    ' With isQDDERule off, this item ends here with its remarks set but nothing
                    ' stored, so zcYString is absent from both collections.
                    If Not PubModule.isQDDERule Then Continue For
                    Dim uName As ArrayList = Nothing
                    Dim uNameQD As ArrayList = Nothing
                    ' One volume calculation serves both collections only when GetUserDefineRule
                    ' returns True and the main and QD heights match. Otherwise the main pass uses
                    ' uName and the QD pass uses uNameQD, each writing into its own CalcResult.
                    If GetUserDefineRule(curTypeName, name, uName, uNameQD) AndAlso zcHeight = zcHeightQD Then
                        '计算主结构体积
                        CalcKJZrectVol(curEle, unionSod, xVal, yVal, uName, boomObj, calcResult, name)
                        curResult.Add(calcResult, name)
                        curResultQD.Add(calcResult, name)
                        Continue For
                    Else
                        '计算主结构体积
                        CalcKJZrectVol(curEle, unionSod, xVal, yVal, uName, boomObj, calcResult, name)
                        '计算结构体积
                        CalcKJZrectVol(curEle, unionSod, xVal, yVal, uNameQD, boomObj, calcResultQD, name)
                        curResult.Add(calcResult, name)
                        curResultQD.Add(calcResultQD, name)
                        Continue For
                    End If

                Case zcYoneString
                    ' Here templeteRemark feeds both remarks. The CSString case differs: it uses
                    ' templeteRemarkQD for the QD side.
                    If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                        calcResult.remark = templeteRemark & PubModule.ConSingleRemark
                        calcResultQD.remark = templeteRemark & PubModule.ConSingleRemark
                    End If
                    Dim numOfExtend As Integer = upheight - zcDownHeight
                    If isPoleAmountByHeight Then
                        ' The length note is appended only when isPoleAmountByHeight is set and
                        ' the height exceeds PubModule.CGCondition. The main and QD heights are
                        ' tested separately, so one remark can receive the note while the other
                        ' does not.
                        If zcHeight > PubModule.CGCondition Then
                            calcResult.remark &= lenString & CTDbl(zcHeight) & mString
                        End If
                    End If
                    If isPoleAmountByHeight Then
                        If zcHeightQD > PubModule.CGCondition Then
                            calcResultQD.remark &= lenString & CTDbl(zcHeightQD) & mString
                        End If
                    End If

                    ' isquan, derived from the quanMSX option, decides whether ConSingleRemark is
                    ' appended to both remarks.
                    If isquan Then
                        calcResult.remark &= PubModule.ConSingleRemark
                        calcResultQD.remark &= PubModule.ConSingleRemark
                    End If
                    Dim verCalcRule As String = zcString2
                    GetLenInstanceRemark(verCalcRule, floorParam.calcCondition, perimeter, calcResult.remark, calcResultQD.remark)

                    ' As in zcYString, nothing is stored for this name when isQDDERule is off,
                    ' even though the remarks were already built.
                    If Not PubModule.isQDDERule Then Continue For
                    Dim uName As ArrayList = Nothing
                    Dim uNameQD As ArrayList = Nothing
                    ' Same sharing rule as zcYString: one CalcKJZrectVol call and one shared
                    ' result when the rule lookup succeeds and the heights match, otherwise two
                    ' calls.
                    If GetUserDefineRule(curTypeName, name, uName, uNameQD) AndAlso zcHeight = zcHeightQD Then
                        '计算主结构体积
                        CalcKJZrectVol(curEle, unionSod, xVal, yVal, uName, boomObj, calcResult, name)
                        curResult.Add(calcResult, name)
                        curResultQD.Add(calcResult, name)
                        Continue For
                    Else
                        '计算主结构体积
                        CalcKJZrectVol(curEle, unionSod, xVal, yVal, uName, boomObj, calcResult, name)
                        '计算结构体积
                        CalcKJZrectVol(curEle, unionSod, xVal, yVal, uNameQD, boomObj, calcResultQD, name)
                        curResult.Add(calcResult, name)
                        curResultQD.Add(calcResultQD, name)
                        Continue For
                    End If

                Case CSString
                    ' Each side takes its own template remark. If that remark is Nothing or empty,
                    ' the side keeps the value it got from GetRemark.
                    If templeteRemark IsNot Nothing AndAlso templeteRemark.Length > 0 Then
                        calcResult.remark = templeteRemark & PubModule.ConSingleRemark
                    End If
                    If templeteRemarkQD IsNot Nothing AndAlso templeteRemarkQD.Length > 0 Then
                        calcResultQD.remark = templeteRemarkQD & PubModule.ConSingleRemark
                    End If
                    Dim numOfExtend As Integer = upheight - zcDownHeight
                    If isPoleAmountByHeight Then
                        If zcHeight > PubModule.CGCondition Then
                            calcResult.remark &= lenString & CTDbl(zcHeight) & mString
                        End If
                    End If
                    If isPoleAmountByHeight Then
                        If zcHeightQD > PubModule.CGCondition Then
                            calcResultQD.remark &= lenString & CTDbl(zcHeightQD) & mString
                        End If
                    End If

                    If isquan Then
                        calcResult.remark &= PubModule.ConSingleRemark
                        calcResultQD.remark &= PubModule.ConSingleRemark
                    End If
                    Dim verCalcRule As String = zcString2
                    GetLenInstanceRemark(verCalcRule, floorParam.calcCondition, perimeter, calcResult.remark, calcResultQD.remark)

                    If Not PubModule.isQDDERule Then Continue For
                    Dim uName As ArrayList = Nothing
                    Dim uNameQD As ArrayList = Nothing
                    '如果构件主副结构周长高度一样，只需要计算一个结构
                    If GetUserDefineRule(curTypeName, name, uName, uNameQD) AndAlso zcHeight = zcHeightQD AndAlso definesheight = definesheightQD Then
                        '计算主结构面积  
                        CalcKJZrectArea(curEle, unionSod, faces, xVal, yVal, zcHeight, uName, definesheight, colInterBoard, calcResult, name)
                        curResult.Add(calcResult, name)
                        curResultQD.Add(calcResult, name)
                        Continue For
                    Else
                        '计算主结构面积  
                        CalcKJZrectArea(curEle, unionSod, faces, xVal, yVal, zcHeight, uName, definesheight, colInterBoard, calcResult, name)
                        '计算副结构面积  
                        CalcKJZrectArea(curEle, unionSod, faces, xVal, yVal, zcHeightQD, uNameQD, definesheightQD, colInterBoard, calcResultQD, name)
                        curResult.Add(calcResult, name)
                        curResultQD.Add(calcResultQD, name)
                        Continue For
                    End If

                Case kJqdmSam
                    ' When the element's kjzXX property equals cylinderString, the item is skipped
                    ' and nothing is stored.
                    If JZType = cylinderString Then
                        '圆形柱面积不算
                        Continue For
                    Else
                    End If

                    If PubModule.isQDDERule Then
                        Dim uName As ArrayList = Nothing
                        Dim uNameQD As ArrayList = Nothing
                        ' The two CalcKJZRectJSJ passes differ only in height (zcHeight or
                        ' zcHeightQD), rule list (uName or uNameQD) and target result.
                        If GetUserDefineRule(curTypeName, name, uName, uNameQD) AndAlso zcHeight = zcHeightQD Then
                            CalcKJZRectJSJ(curEle, unionSod, faces, xVal, yVal, zcHeight, uName, calcResult, name)
                            curResult.Add(calcResult, name)
                            curResultQD.Add(calcResult, name)
                            Continue For
                        Else
                            CalcKJZRectJSJ(curEle, unionSod, faces, xVal, yVal, zcHeight, uName, calcResult, name)
                            CalcKJZRectJSJ(curEle, unionSod, faces, xVal, yVal, zcHeightQD, uNameQD, calcResultQD, name)
                            curResult.Add(calcResult, name)
                            curResultQD.Add(calcResultQD, name)
                            Continue For
                        End If
                    Else
                        '扣减板
                        Dim userDefineRule As ArrayList = GetUserDefineRule(curTypeName, name)
                        Dim colPlyBoard As Collection = Nothing
                        ' GetPoleBoardAverPly is called only when the user rule list exists and is
                        ' non-empty. colPlyBoard is colFloor only if that list contains
                        ' colFloorName; otherwise Nothing is passed.
                        If userDefineRule IsNot Nothing AndAlso userDefineRule.Count > 0 Then
                            If userDefineRule.Contains(colFloorName) Then
                                colPlyBoard = colFloor
                            End If
                            '累积楼板和梁板墙调整层表面积 
                            preZDYDJValue = GetPoleBoardAverPly(curEle, CurGraphy, colPlyBoard, Nothing, Nothing, Nothing, False, PubModule.CGCondition, boardPly, 0, 0, 0, colRuleResult)
                        End If
                        ' The formula shows both sides and the height in metres, followed by the
                        ' deduction preZDYDJValue / 1000 and mString.
                        calcResult.formula = tjxString & CTDbl(xVal / 1000) & timesString & CTDbl(yVal / 1000) & lenString & CTDbl(height / 1000) & kgqString & CTDbl(preZDYDJValue / 1000) & mString
                        ' Example: xVal = 400, yVal = 500, height = 3000 and preZDYDJValue = 120
                        ' give ((400 + 500) * 2 + 3600) * (3000 - 120) / 10^6 = 5400 * 2880 / 10^6
                        ' = 15.552. Without a user rule, preZDYDJValue stays 0 and the full height
                        ' is used.
                        calcResult.result = ((xVal + yVal) * 2 + 3600) * (height - preZDYDJValue) / 1000 / 1000
                        '获取检测类型的项目内容
                        GetDedectionsCheckContent(faces, colRuleResult, curType, name, calcResult)

                        ' On this non-QDDE path the same calcResult is stored for both
                        ' collections.
                        curResult.Add(calcResult, name)
                        curResultQD.Add(calcResult, name)
                        Continue For
                    End If

                Case beamString
                    If Not PubModule.isQDDERule Then Continue For
                    Dim uName As ArrayList = Nothing
                    Dim uNameQD As ArrayList = Nothing
                    ' Beyond a successful rule lookup and equal heights, sharing here requires
                    ' equal length, CG and area modes and equal height limits. Any mismatch runs
                    ' CalcKJZRectCGArea twice; the second pass uses the QD height, upper height,
                    ' rules, methods and limit.
                    If GetUserDefineRule(curTypeName, name, uName, uNameQD) _
                        AndAlso zcHeight = zcHeightQD AndAlso curMethodLen.mode = curMethodLenQD.mode AndAlso curMethodCG.mode = curMethodCGQD.mode _
                        AndAlso curMethodArea.mode = curMethodAreaQD.mode AndAlso definesheight = definesheightQD _
                        Then
                        CalcKJZRectCGArea(curEle, unionSod, faces, xVal, yVal,
                                          zcHeight, zcUpHeight, uName, curMethodLen,
                                          curMethodCG, curMethodArea, definesheight, colInterBoard,
                                          calcResult, name, characteristic)
                        curResult.Add(calcResult, name)
                        curResultQD.Add(calcResult, name)
                        Continue For
                    Else
                        CalcKJZRectCGArea(curEle, unionSod, faces, xVal, yVal,
                                          zcHeight, zcUpHeight, uName, curMethodLen,
                                          curMethodCG, curMethodArea, definesheight, colInterBoard,
                                          calcResult, name, characteristic)
                        CalcKJZRectCGArea(curEle, unionSod, faces, xVal, yVal,
                                          zcHeightQD, zcUpHeightQD, uNameQD, curMethodLenQD,
                                          curMethodCGQD, curMethodAreaQD, definesheightQD, colInterBoard,
                                          calcResultQD, name, characteristic)
                        curResult.Add(calcResult, name)
                        curResultQD.Add(calcResultQD, name)
                        Continue For
                    End If
                Case roomUnit
                    Dim colResult As New Collection
                    Dim colResultQD As New Collection
                    '判断当前构件的构造柱和圈梁的设置值如果为不计算且没有布尔运算，则不计算
                    If Not PubModule.curCalcRuleName.Contains(quanMSX) AndAlso PubModule.CGCondition = 0 Then
                        AddResult(curResult, curResultQD, colResultQD, colResult, name)
                        Continue For
                    Else
                        If PubModule.isQDDERule Then
                            Dim uName As ArrayList = Nothing
                            Dim uNameQD As ArrayList = Nothing
                            If GetUserDefineRule(curTypeName, name, uName, uNameQD) AndAlso zcHeight = zcHeightQD _
                                AndAlso curMethodLen.mode = curMethodLenQD.mode AndAlso curMethodCG.mode = curMethodCGQD.mode _
                                AndAlso curMethodArea.mode = curMethodAreaQD.mode AndAlso definesheight = definesheightQD _
                                Then
                                '得到添加的实际工程量
                                Dim colSsgcl As Collection = Nothing
                                Dim colSsgcIt As Collection = Nothing
                                ' GetItemAddValue supplies colSsgcl and colSsgcIt, whose Count is
                                ' read without a Nothing check, so the code relies on both being
                                ' set. Each holds pairs: the odd entry is multiplied by 1000 into
                                ' cgValue and also serves as a cache key, and the even entry is
                                ' the key under which the result is stored.
                                GetItemAddValue(curType, name, sbgdString, colSsgcl, colSsgcIt)
                                Dim colSsgclResult As New Collection
                                If colSsgcl.Count > 0 Then
                                    ' Step 2 walks the pairs. Example: entries (3.6, k1, 3.6, k2)
                                    ' run CalcKJZRectCGYSArea once with cgValue 3600, and the k2
                                    ' entry is a copy taken from colSsgclResult.
                                    For i As Integer = 1 To colSsgcl.Count Step 2
                                        If colSsgclResult.Contains(colSsgcl(i)) Then
                                            ' The cached result is copied both when it is read and
                                            ' when it is stored, so no stored entry shares an
                                            ' instance with the cache or with another entry.
                                            calcResultQD = CType(colSsgclResult(colSsgcl(i)), CptLib.CalcResult).Copy
                                            colResultQD.Add(calcResultQD.Copy, colSsgcl(i + 1))
                                        Else
                                            Dim cgValue As Double = colSsgcl(i) * 1000
                                            ' CalcKJZRectCGYSArea writes into the reused
                                            ' calcResultQD object. Each stored entry is therefore
                                            ' a Copy; storing the object itself would let the next
                                            ' iteration change earlier entries.
                                            CalcKJZRectCGYSArea(curEle, unionSod, faces, xVal, yVal, zcHeight, uName, cgValue, curMethodLen, curMethodCG,
                                                                curMethodArea, definesheight, colInterBoard, calcResultQD, name, characteristic)
                                            colResultQD.Add(calcResultQD.Copy, colSsgcl(i + 1))
                                            colSsgclResult.Add(calcResultQD.Copy, colSsgcl(i))
                                        End If
                                    Next
                                End If
                                ' In this branch the colSsgcIt loop reuses the colSsgclResult
                                ' cache of the first loop. A value already computed with the main
                                ' height, rules and methods is therefore copied rather than
                                ' recomputed with the QD ones.
                                If colSsgcIt.Count > 0 Then
                                    For i As Integer = 1 To colSsgcIt.Count Step 2
                                        If colSsgclResult.Contains(colSsgcIt(i)) Then
                                            calcResult = CType(colSsgclResult(colSsgcIt(i)), CptLib.CalcResult).Copy
                                            colResult.Add(calcResult.Copy, colSsgcIt(i + 1))
                                        Else
                                            Dim cgValue As Double = colSsgcIt(i) * 1000
                                            CalcKJZRectCGYSArea(curEle, unionSod, faces, xVal, yVal, zcHeightQD, uNameQD, cgValue, curMethodLenQD, curMethodCGQD,
                                                                curMethodAreaQD, definesheightQD, colInterBoard, calcResult, name, characteristic)
                                            colResult.Add(calcResult.Copy, colSsgcIt(i + 1))
                                            colSsgclResult.Add(calcResult.Copy, colSsgcIt(i))
                                        End If
                                    Next
                                End If
                                ' The collection built from colSsgcl goes into curResult and the
                                ' one built from colSsgcIt goes into curResultQD. Each is stored
                                ' under name as a nested collection rather than a single
                                ' CalcResult.
                                curResult.Add(colResultQD, name)
                                curResultQD.Add(colResult, name)
                                Continue For
                            Else
                                Dim colSsgcl As Collection = Nothing
                                Dim colSsgcIt As Collection = Nothing
                                GetItemAddValue(curType, name, sbgdString, colSsgcl, colSsgcIt)
                                Dim colSsgclResult As New Collection
                                If colSsgcl.Count > 0 Then
                                    For i As Integer = 1 To colSsgcl.Count Step 2
                                        If colSsgclResult.Contains(colSsgcl(i)) Then
                                            calcResultQD = CType(colSsgclResult(colSsgcl(i)), CptLib.CalcResult).Copy
                                            colResultQD.Add(calcResultQD.Copy, colSsgcl(i + 1))
                                        Else
                                            Dim cgValue As Double = colSsgcl(i) * 1000
                                            CalcKJZRectCGYSArea(curEle, unionSod, faces, xVal, yVal, zcHeight, uName, cgValue, curMethodLen, curMethodCG,
                                                                curMethodArea, definesheight, colInterBoard, calcResultQD, name, characteristic)
                                            colResultQD.Add(calcResultQD.Copy, colSsgcl(i + 1))
                                            colSsgclResult.Add(calcResultQD.Copy, colSsgcl(i))
                                        End If
                                    Next
                                End If
                                ' This branch uses a separate cache, colSsgclResult2. Results for
                                ' colSsgcIt are therefore always computed with the QD height,
                                ' rules, methods and limit, never copied from the main-settings
                                ' cache.
                                Dim colSsgclResult2 As New Collection
                                If colSsgcIt.Count > 0 Then
                                    For i As Integer = 1 To colSsgcIt.Count Step 2
                                        If colSsgclResult2.Contains(colSsgcIt(i)) Then
                                            calcResult = CType(colSsgclResult2(colSsgcIt(i)), CptLib.CalcResult).Copy
                                            colResult.Add(calcResult.Copy, colSsgcIt(i + 1))
                                        Else
                                            Dim cgValue As Double = colSsgcIt(i) * 1000
                                            CalcKJZRectCGYSArea(curEle, unionSod, faces, xVal, yVal, zcHeightQD, uNameQD, cgValue, curMethodLenQD, curMethodCGQD,
                                                                curMethodAreaQD, definesheightQD, colInterBoard, calcResult, name, characteristic)
                                            colResult.Add(calcResult.Copy, colSsgcIt(i + 1))
                                            colSsgclResult2.Add(calcResult.Copy, colSsgcIt(i))
                                        End If
                                    Next
                                End If

                                curResult.Add(colResultQD, name)
                                curResultQD.Add(colResult, name)
                                Continue For
                            End If
                        Else
                            ' With the default length mode, the plain calcResult, holding only
                            ' characteristic and remark, is stored for both collections through
                            ' AddResult.
                            If curMethodLen.mode = gcByDefault Then
                                AddResult(curResult, curResultQD, calcResult, name)
                                Continue For
                            End If
                            '事先分类所有的实体,然后使用
                            Dim preLJYAddValue As Double = 0
                            ' preLJYAddValueQD and preLJYAddVolueColQD use the same pair layout as
                            ' colSsgcl: odd entries are values multiplied by 1000, and even
                            ' entries are storage keys. Their Count is read without a Nothing
                            ' check.
                            Dim preLJYAddValueQD As Collection = GetQDAddValue(curType, name, sbgdString)
                            Dim preLJYAddVolue As Double = 0
                            Dim preLJYAddVolueColQD As Collection = GetItemAddValue(curType, name, sbgdString)
                            Dim userDefineRule As ArrayList = GetUserDefineRule(curTypeName, name)
                            '实例化具体计算构件
                            Dim calcObj As New PoleAreaInterElem
                            '计算是否有布尔运算构件
                            Dim hasOPer As Boolean = False
                            Dim colPlyValue As Collection = Nothing
                            ' Each rule name present in the user rule list attaches one set of
                            ' neighbouring elements to calcObj. hasOPer becomes True only when the
                            ' colZZName or colZDName filter returns at least one intersecting
                            ' element.
                            If userDefineRule IsNot Nothing _
                                        AndAlso userDefineRule.Count > 0 Then
                                '获取支座
                                If userDefineRule.Contains(colZZName) Then
                                    calcObj.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                    If calcObj.colInterZM IsNot Nothing AndAlso calcObj.colInterZM.Count > 0 Then
                                        hasOPer = True
                                    Else
                                    End If
                                Else
                                End If
                                If userDefineRule.Contains(colZDName) Then
                                    calcObj.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                    If calcObj.colInterZD IsNot Nothing AndAlso calcObj.colInterZD.Count > 0 Then
                                        hasOPer = True
                                    Else
                                    End If
                                Else
                                End If
                                If userDefineRule.Contains(colZZQName) Then
                                    calcObj.colInterPole = colPole
                                    calcObj.listInterRFQPole = colRFQPole
                                End If
                                If userDefineRule.Contains(colLZName) Then
                                    calcObj.colInterTWall = colTwall
                                End If
                                If userDefineRule.Contains(colLLName) Then
                                    calcObj.colInterGirder = colGirder
                                    calcObj.listInterRFQGirder = colRFQGirder
                                End If
                                If userDefineRule.Contains(colFloorName) Then
                                    calcObj.colInterBoard = colFloor
                                End If
                                If userDefineRule.Contains(LTxName) Then
                                    calcObj.colInterStairsLanding = colStairsLanding
                                End If
                                If userDefineRule.Contains(colJCLName) Then
                                    calcObj.colInterJCL = colJCL
                                End If
                                ' With colSlabHoleName present, colPlyValue takes the
                                ' intersecting-board collection computed before the loop and
                                ' calcObj receives colLJY. Otherwise colPlyValue stays Nothing.
                                If userDefineRule.Contains(colSlabHoleName) Then
                                    colPlyValue = colInterBoard
                                    calcObj.colInterLJY = colLJY
                                Else
                                End If

                            End If
                            ' tempqdResult caches results by value, as colSsgclResult does, so
                            ' repeated values are computed only once.
                            Dim tempqdResult As New Collection
                            If preLJYAddValueQD.Count > 0 Then
                                For i As Integer = 1 To preLJYAddValueQD.Count Step 2
                                    If tempqdResult.Contains(preLJYAddValueQD(i)) Then
                                        calcResult = CType(tempqdResult(preLJYAddValueQD(i)), CptLib.CalcResult).Copy
                                        colResult.Add(calcResult.Copy, preLJYAddValueQD(i + 1))
                                    Else
                                        preLJYAddValue = preLJYAddValueQD(i) * 1000
                                        ' A pair is computed only when zcHeight exceeds its scaled
                                        ' value; otherwise its key is skipped and colResult gets
                                        ' no entry for it. Example: a value of 3.6 becomes 3600,
                                        ' so a zcHeight of 4200 is computed and 3000 is not.
                                        If zcHeight > preLJYAddValue Then
                                            calcResult.formula = xString & CTDbl(xVal / 1000) & timesString & CTDbl(yVal / 1000) & ujmString
                                            ' result starts as the perimeter in metres before
                                            ' CalcPoleCGModule runs; for example, sides of 400 and
                                            ' 600 give 2.0.
                                            calcResult.result = (xVal + yVal) * 2 / 1000

                                            CalcPoleCGModule(curEle, unionSod, faces, True, hasOPer, preLJYAddValue, definesheight, curMethodCG.mode, curMethodArea.mode, curMethodLen.mode, calcObj, colPlyValue, name, calcResult, colRuleResult, characteristic)

                                            '添加计算结果到主结构中,统计实例数量
                                            colResult.Add(calcResult.Copy, preLJYAddValueQD(i + 1))
                                            tempqdResult.Add(calcResult.Copy, preLJYAddValueQD(i))
                                        Else
                                        End If
                                    End If
                                Next
                            End If
                            ' This loop has no cache: every pair whose scaled value is below
                            ' zcHeight runs CalcPoleCGModule again, writing into calcResultQD. It
                            ' passes the main limit and main modes, as the first loop does.
                            If preLJYAddVolueColQD.Count > 0 Then
                                For i As Integer = 1 To preLJYAddVolueColQD.Count Step 2
                                    preLJYAddVolue = preLJYAddVolueColQD(i) * 1000
                                    If zcHeight > preLJYAddVolue Then
                                        calcResultQD.formula = xString & CTDbl(xVal / 1000) & timesString & CTDbl(yVal / 1000) & ujmString
                                        calcResultQD.result = (xVal + yVal) * 2 / 1000

                                        CalcPoleCGModule(curEle, unionSod, faces, True, hasOPer, preLJYAddVolue, definesheight, curMethodCG.mode, curMethodArea.mode, curMethodLen.mode, calcObj, colPlyValue, name, calcResultQD, colRuleResult, characteristic)

                                        '添加计算结果到主结构中,统计实例数量
                                        colResultQD.Add(calcResultQD.Copy, preLJYAddVolueColQD(i + 1))
                                    Else
                                    End If
                                Next
                            End If
                            ' AddResult receives colResultQD and colResult in that order and
                            ' stores them under name.
                            AddResult(curResult, curResultQD, colResultQD, colResult, name)
                            Continue For
                        End If
                    End If
                Case roomTimesUnit
                    Dim colResult As New Collection
                    Dim colResultQD As New Collection
                    '判断当前构件的构造柱和圈梁的设置值如果为不计算且没有布尔运算，则不计算
                    If Not PubModule.curCalcRuleName.Contains(quanMSX) AndAlso PubModule.CGCondition = 0 Then
                        ' Unlike roomUnit, this case stores the bare calcResult, rather than two
                        ' empty collections, when the condition holds.
                        AddResult(curResult, curResultQD, calcResult, name)
                        Continue For
                    Else
                        If PubModule.isQDDERule Then
                            Dim uName As ArrayList = Nothing
                            Dim uNameQD As ArrayList = Nothing
                            If GetUserDefineRule(curTypeName, name, uName, uNameQD) AndAlso zcHeight = zcHeightQD _
                                AndAlso curMethodLen.mode = curMethodLenQD.mode AndAlso curMethodCG.mode = curMethodCGQD.mode _
                                AndAlso curMethodArea.mode = curMethodAreaQD.mode AndAlso definesheight = definesheightQD _
                                Then
                                '得到添加的实际工程量
                                Dim colSsgcl As Collection = Nothing
                                Dim colSsgcIt As Collection = Nothing
                                GetItemAddValue(curType, name, sbgdString, colSsgcl, colSsgcIt)
                                Dim colSsgclResult As New Collection
                                If colSsgcl.Count > 0 Then
                                    For i As Integer = 1 To colSsgcl.Count Step 2
                                        If colSsgclResult.Contains(colSsgcl(i)) Then
                                            calcResultQD = CType(colSsgclResult(colSsgcl(i)), CptLib.CalcResult).Copy
                                            colResultQD.Add(calcResultQD.Copy, colSsgcl(i + 1))
                                        Else
                                            Dim cgValue As Double = colSsgcl(i) * 1000
                                            ' Pairs are handled exactly as in roomUnit, but each
                                            ' value is computed by CalcKJZrectCGYXArea.
                                            CalcKJZrectCGYXArea(curEle, unionSod, faces, xVal, yVal, zcHeight, uName, cgValue, curMethodLen, curMethodCG,
                                                                curMethodArea, definesheight, colInterBoard, calcResultQD, name, characteristic)
                                            colResultQD.Add(calcResultQD.Copy, colSsgcl(i + 1))
                                            colSsgclResult.Add(calcResultQD.Copy, colSsgcl(i))
                                        End If
                                    Next
                                End If
                                If colSsgcIt.Count > 0 Then
                                    For i As Integer = 1 To colSsgcIt.Count Step 2
                                        If colSsgclResult.Contains(colSsgcIt(i)) Then
                                            calcResult = CType(colSsgclResult(colSsgcIt(i)), CptLib.CalcResult).Copy
                                            colResult.Add(calcResult.Copy, colSsgcIt(i + 1))
                                        Else
                                            Dim cgValue As Double = colSsgcIt(i) * 1000
                                            CalcKJZrectCGYXArea(curEle, unionSod, faces, xVal, yVal, zcHeightQD, uNameQD, cgValue, curMethodLenQD, curMethodCGQD,
                                                                curMethodAreaQD, definesheightQD, colInterBoard, calcResult, name, characteristic)
                                            colResult.Add(calcResult.Copy, colSsgcIt(i + 1))
                                            colSsgclResult.Add(calcResult.Copy, colSsgcIt(i))
                                        End If
                                    Next
                                End If
                                curResult.Add(colResultQD, name)
                                curResultQD.Add(colResult, name)
                                Continue For
                            Else
                                Dim colSsgcl As Collection = Nothing
                                Dim colSsgcIt As Collection = Nothing
                                GetItemAddValue(curType, name, sbgdString, colSsgcl, colSsgcIt)
                                Dim colSsgclResult As New Collection
                                If colSsgcl.Count > 0 Then
                                    For i As Integer = 1 To colSsgcl.Count Step 2
                                        If colSsgclResult.Contains(colSsgcl(i)) Then
                                            calcResultQD = CType(colSsgclResult(colSsgcl(i)), CptLib.CalcResult).Copy
                                            colResultQD.Add(calcResultQD.Copy, colSsgcl(i + 1))
                                        Else
                                            Dim cgValue As Double = colSsgcl(i) * 1000
                                            CalcKJZrectCGYXArea(curEle, unionSod, faces, xVal, yVal, zcHeight, uName, cgValue, curMethodLen, curMethodCG,
                                                                curMethodArea, definesheight, colInterBoard, calcResultQD, name, characteristic)
                                            colResultQD.Add(calcResultQD.Copy, colSsgcl(i + 1))
                                            colSsgclResult.Add(calcResultQD.Copy, colSsgcl(i))
                                        End If
                                    Next
                                End If
                                Dim colSsgclResult2 As New Collection
                                If colSsgcIt.Count > 0 Then
                                    For i As Integer = 1 To colSsgcIt.Count Step 2
                                        If colSsgclResult2.Contains(colSsgcIt(i)) Then
                                            calcResult = CType(colSsgclResult2(colSsgcIt(i)), CptLib.CalcResult).Copy
                                            colResult.Add(calcResult.Copy, colSsgcIt(i + 1))
                                        Else
                                            Dim cgValue As Double = colSsgcIt(i) * 1000
                                            CalcKJZrectCGYXArea(curEle, unionSod, faces, xVal, yVal, zcHeightQD, uNameQD, cgValue, curMethodLenQD, curMethodCGQD,
                                                                curMethodAreaQD, definesheightQD, colInterBoard, calcResult, name, characteristic)

                                            colResult.Add(calcResult.Copy, colSsgcIt(i + 1))
                                            colSsgclResult2.Add(calcResult.Copy, colSsgcIt(i))
                                        End If
                                    Next
                                End If
                                curResult.Add(colResultQD, name)
                                curResultQD.Add(colResult, name)
                                Continue For
                            End If
                        Else
                            If curMethodLen.mode = gcByDefault Then
                                AddResult(curResult, curResultQD, calcResult, name)
                                Continue For
                            End If
                            '事先分类所有的实体,然后使用
                            Dim preLJYAddValue As Double = 0
                            Dim preLJYAddValueQD As Collection = GetQDAddValue(curType, name, sbgdString)
                            Dim preLJYAddVolue As Double = 0
                            Dim preLJYAddVolueColQD As Collection = GetItemAddValue(curType, name, sbgdString)
                            Dim userDefineRule As ArrayList = GetUserDefineRule(curTypeName, name)
                            '实例化具体计算构件
                            Dim calcObj As New PoleAreaInterElem
                            '计算是否有布尔运算构件
                            Dim hasOPer As Boolean = False
                            Dim colPlyValue As Collection = Nothing

                            If userDefineRule IsNot Nothing _
                                        AndAlso userDefineRule.Count > 0 Then
                                '获取支座
                                If userDefineRule.Contains(colZZName) Then
                                    calcObj.colInterZM = FilterIntersectElement(curEle, colZM, True)
                                    If calcObj.colInterZM IsNot Nothing AndAlso calcObj.colInterZM.Count > 0 Then
                                        hasOPer = True
                                    Else
                                    End If
                                Else
                                End If
                                If userDefineRule.Contains(colZDName) Then
                                    calcObj.colInterZD = FilterIntersectElement(curEle, colZD, True)
                                    If calcObj.colInterZD IsNot Nothing AndAlso calcObj.colInterZD.Count > 0 Then
                                        hasOPer = True
                                    Else
                                    End If
                                Else
                                End If
                                If userDefineRule.Contains(colZZQName) Then
                                    calcObj.colInterPole = colPole
                                    calcObj.listInterRFQPole = colRFQPole
                                End If
                                If userDefineRule.Contains(colLZName) Then
                                    calcObj.colInterTWall = colTwall
                                End If
                                If userDefineRule.Contains(colLLName) Then
                                    calcObj.colInterGirder = colGirder
                                    calcObj.listInterRFQGirder = colRFQGirder
                                End If
                                If userDefineRule.Contains(colFloorName) Then
                                    calcObj.colInterBoard = colFloor
                                End If
                                If userDefineRule.Contains(LTxName) Then
                                    calcObj.colInterStairsLanding = colStairsLanding
                                End If
                                If userDefineRule.Contains(colJCLName) Then
                                    calcObj.colInterJCL = colJCL
                                End If
                                If userDefineRule.Contains(colSlabHoleName) Then
                                    colPlyValue = colInterBoard
                                    calcObj.colInterLJY = colLJY
                                Else
                                End If

                            End If
                            Dim tempqdResult As New Collection
                            If preLJYAddValueQD.Count > 0 Then
                                For i As Integer = 1 To preLJYAddValueQD.Count Step 2
                                    If tempqdResult.Contains(preLJYAddValueQD(i)) Then
                                        calcResult = CType(tempqdResult(preLJYAddValueQD(i)), CptLib.CalcResult).Copy
                                        colResult.Add(calcResult.Copy, preLJYAddValueQD(i + 1))
                                    Else
                                        preLJYAddValue = preLJYAddValueQD(i) * 1000
                                        ' The test here compares zcHeight with
                                        ' PubModule.CGCondition rather than with the scaled pair
                                        ' value. When zcHeight is above CGCondition every pair is
                                        ' computed, and preLJYAddValue only goes into
                                        ' CalcPoleCGModule1.
                                        If zcHeight > PubModule.CGCondition Then
                                            calcResult.formula = xString & CTDbl(xVal / 1000) & timesString & CTDbl(yVal / 1000) & ujmString
                                            calcResult.result = (xVal + yVal) * 2 / 1000

                                            CalcPoleCGModule1(curEle, unionSod, faces, True, hasOPer, preLJYAddValue, definesheight, curMethodCG.mode, curMethodArea.mode, curMethodLen.mode, calcObj, colPlyValue, name, calcResult, characteristic)

                                            '添加计算结果到主结构中,统计实例数量
                                            colResult.Add(calcResult.Copy, preLJYAddValueQD(i + 1))
                                            tempqdResult.Add(calcResult.Copy, preLJYAddValueQD(i))
                                        Else
                                        End If
                                    End If
                                Next
                            End If
                            If preLJYAddVolueColQD.Count > 0 Then
                                For i As Integer = 1 To preLJYAddVolueColQD.Count Step 2
                                    preLJYAddVolue = preLJYAddVolueColQD(i) * 1000
                                    ' The same CGCondition test applies to every pair of this
                                    ' uncached loop, so all of them are computed or none are.
                                    If zcHeight > PubModule.CGCondition Then
                                        calcResultQD.formula = xString & CTDbl(xVal / 1000) & timesString & CTDbl(yVal / 1000) & ujmString
                                        calcResultQD.result = (xVal + yVal) * 2 / 1000

                                        CalcPoleCGModule1(curEle, unionSod, faces, True, hasOPer, preLJYAddVolue, definesheight, curMethodCG.mode, curMethodArea.mode, curMethodLen.mode, calcObj, colPlyValue, name, calcResultQD, characteristic)

                                        '添加计算结果到主结构中,统计实例数量
                                        colResultQD.Add(calcResultQD.Copy, preLJYAddVolueColQD(i + 1))
                                    Else
                                    End If
                                Next
                            End If
                            ' Both collections are stored through AddResult in the same order as
                            ' in roomUnit.
                            AddResult(curResult, curResultQD, colResultQD, colResult, name)
                            Continue For
                        End If
                    End If

                Case hole
                    ' A hole item always records result 0 with an empty formula before
                    ' GetDedectionsCheckContent is called, and the same object goes to both
                    ' collections.
                    calcResult.result = 0
                    calcResult.formula = ""
                    '获取检测类型的项目内容
                    GetDedectionsCheckContent(curEle, colRuleResult, curType, name, calcResult)
                    curResult.Add(calcResult, name)
                    curResultQD.Add(calcResult, name)
                    Continue For
                Case kJygString
                    If Not PubModule.isQDDERule Then Continue For
                    Dim uName As ArrayList = Nothing
                    Dim uNameQD As ArrayList = Nothing
                    ' Sharing here compares the volume, CG and area modes, together with the rule
                    ' lookup and equal heights. Height limits play no part in this case.
                    If GetUserDefineRule(curTypeName, name, uName, uNameQD) AndAlso zcHeight = zcHeightQD AndAlso curMethodVol.mode = curMethodVolQD.mode AndAlso curMethodCG.mode = curMethodCGQD.mode AndAlso curMethodArea.mode = curMethodAreaQD.mode Then
                        CalcKJZRectCGVol(curEle, unionSod, xVal, yVal, zcHeight, uName,
                                         curMethodVol, curMethodCG, curMethodArea, boomObj, preZDYAxisQD,
                                         calcResult, name, characteristic)
                        curResult.Add(calcResult, name)
                        curResultQD.Add(calcResult, name)
                        Continue For
                    Else
                        CalcKJZRectCGVol(curEle, unionSod, xVal, yVal, zcHeight, uName,
                                         curMethodVol, curMethodCG, curMethodArea, boomObj, preZDYAxisQD,
                                         calcResult, name, characteristic)
                        ' Both passes take the same boomObj and preZDYAxisQD. Only the height,
                        ' rule list, methods and target result differ.
                        CalcKJZRectCGVol(curEle, unionSod, xVal, yVal, zcHeightQD, uNameQD,
                                         curMethodVolQD, curMethodCGQD, curMethodAreaQD, boomObj, preZDYAxisQD,
                                         calcResultQD, name, characteristic)
                        curResult.Add(calcResult, name)
                        curResultQD.Add(calcResultQD, name)
                        Continue For
                    End If
                ' Any other name gets a zero result with an empty formula but is never added, so
                ' it is absent from both collections.
                Case Else
                    calcResult.formula = ""
                    calcResult.result = 0
            End Select
        Next
        '业务逻辑重新处理
        If PubModule.isQDDERule Then

            '构建扩展属性
            GetItemResult(curResult, BaseGraphy.Mode.ZDYDE)
            ' GetItemResult runs on each collection with its own mode, ZDYDE for curResult and
            ' ZDYQD for curResultQD, before the combined step.
            GetItemResult(curResultQD, BaseGraphy.Mode.ZDYQD)

            ' GetQDResult receives both collections only after both GetItemResult calls, so it
            ' works on the processed items of each side.
            GetQDResult(curResult, curResultQD)

            ' GetEnterpriseResult runs last and only on curResultQD.
            GetEnterpriseResult(curResultQD)
        End If

    End Sub
End Class
