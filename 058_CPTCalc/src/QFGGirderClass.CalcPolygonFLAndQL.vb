' Computes quantity results for a foundation girder element in two ways. CalcQL handles a plain
' rectangular, line-based family instance from its length, width and height, and hands every other
' element to CalcPolygonQL. CalcPolygonFL instead works from the element's solid, its face
' groupings and its midlines. Both build one characteristic string from element properties, then
' loop over each construction class name of the current type and store a bottom result and a top
' result under that name. CalcQL assigns isRect and refreshes CurGraphy, and CalcPolygonFL reads
' both, so calling CalcQL first keeps those values in step with the current element.
Imports Autodesk.Revit.DB
Imports BaseControlLib.DataTableClass
Imports ElevationLib.CalculateBiz
Imports ComponentLib
Imports CptLib
Imports CptLib.CptClass
Imports CptLib.DataTableClass
Imports ElevationLib
Imports RevitGeometryLib
Imports RevitLib
Imports System.Math
Imports CommonLib

Partial Public Class QFGGirderClass
    Inherits BaseGraphy

#Region "TWJ（区分计算面模式）"

#Region "8.底梁线(基础梁折面)"
    ''' <summary>
    ''' Polygon-mode calculation. Geometry and midlines are gathered first, the characteristic text
    ''' is built once, and then each class name gets its own bottom and top CalcResult.
    ''' </summary>
    Private Sub CalcPolygonFL()
        ' The union of the fine-detail solids is preferred. If the union is Nothing, a single
        ' medium-detail solid is used instead, and every volume and area routine below receives
        ' whichever solid results.
        Dim girderSolid As Solid = GetUnionSolid(GetSolids(curEle, False, ViewDetailLevel.Fine))
        If girderSolid Is Nothing Then
            girderSolid = GetSolid(curEle, ViewDetailLevel.Medium)
        End If

        ' These locals start as Nothing or 0. The shape-specific helper receives them, and
        ' whatever they hold afterwards becomes the input to the length, volume, area and face
        ' routines in the loop.
        Dim fls As Face = Nothing                  '最大面
        Dim maxH As Double = 0.0
        Dim maxHTemplete As Collection = Nothing
        Dim maxFsmfsm As Double = 0.0
        Dim maxFsmfsms As Collection = Nothing
        Dim maxFlmflm As Double = 0.0
        Dim maxFlmflms As Collection = Nothing
        Dim maxFsmflmb As Double = 0.0
        Dim maxFsmflmsb As Collection = Nothing
        Dim maxFsmflmsM As Collection = Nothing
        Dim midW As Double = 0.0
        Dim midLine As New List(Of Curve)          '中线(长度)
        Dim midLine1 As New List(Of Curve)         '中线(面积)

        ' The first matching branch wins. Any other element type, including a Wall whose location
        ' is not a curve, leaves midLine empty and the locals at their defaults.
        If (TypeOf curEle Is FamilyInstance OrElse TypeOf curEle Is Wall) AndAlso curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
            ' For a curve-located instance or wall, the location curve itself is the only length
            ' midline.
            midLine.Add(CType(curEle.Location, LocationCurve).Curve)
            GetFLTempleteBrushLengthAndFace(curEle, girderSolid, maxHTemplete, maxFsmfsms, maxFlmflms, maxFsmflmsb, maxFsmflmsM, fls, maxH, maxFsmfsm, maxFlmflm, maxFsmflmb, False)
        ElseIf TypeOf curEle Is FamilyInstance Then
            ' A family instance without a location curve gets its midline from GetMidLine1
            ' instead.
            midLine = GetMidLine1(curEle, midLine1)
            GetFLTempleteBrushLengthAndFace(curEle, girderSolid, maxHTemplete, maxFsmfsms, maxFlmflms, maxFsmflmsb, maxFsmflmsM, fls, maxH, maxFsmfsm, maxFlmflm, maxFsmflmb, False)
        ElseIf TypeOf curEle Is WallSweep Then
            ' A wall sweep's midline is derived from the solid rather than from the element, and
            ' it uses the "2" variant of the brush/face helper.
            midLine = GetMidLine2(girderSolid, midLine1)
            GetTempleteBrushLengthAndFace2(curEle, girderSolid, maxHTemplete, maxFsmfsms, maxFlmflms, maxFsmflmsb, maxFsmflmsM, fls, maxH, maxFsmfsm, maxFlmflm, maxFsmflmb, False)
        ElseIf TypeOf curEle Is Floor Then
            midLine = GetMidLine1(curEle, midLine1)
            GetTempleteBrushLengthAndFace1(curEle, girderSolid, maxHTemplete, maxFsmfsms, maxFlmflms, maxFsmflmsb, maxFsmflmsM, fls, maxH, maxFsmfsm, maxFlmflm, maxFsmflmb, False)
        End If

        ' ClassifyGirder groups colFL into maxFsmflms and maxHTempletes. Every length, volume and
        ' area routine in the loop receives these groupings.
        Dim maxFsmflms As Collection = Nothing
        Dim maxHTempletes As Collection = Nothing
        Call ClassifyGirder(colFL, maxFsmflms, maxHTempletes)

        Dim TQD As Integer = -1, TBG As Integer = -1
        Dim Ms As String = String.Empty, TZrg As String = ""
        ' The key passed here differs from the one CalcQL passes. TQD and TBG start at -1 and Ms
        ' and TZrg start empty, so they keep those values unless GetTQD assigns them.
        Call GetTQD(curEle, theDoor.ol99ukmDA(13868), TQD, TBG, Ms, TZrg)
        Dim isMsFlag As Boolean = IsMs(Ms)
        ' The loop runs once per class name in this collection. If it is empty, both result
        ' collections stay empty.
        Dim classNames As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)      '得到构件对应的所有构造做法集合
        Dim autoResults As New Collection                                      '自动规则(底部值)结果集合
        Dim autoResultsTop As New Collection                                   '自动规则(顶部值)结果集合
        ' The current type name is also the model name used to look up user-defined rules.
        Dim modelName As String = ElevationLib.MemoryProperDataClass.CurType
        Dim orgValue As String = ""

        '输出特征
        AddCharacteristic(curEle, orgValue)

        AddTQDCharacteristic(TQD, TBG, isMsFlag, TZrg, orgValue)

        '添加材质类型
        Dim materialStr As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()), theDoor.ol99ukmDA(4556), m_doc)
        AddCharacteristic(theDoor.ol99ukmDA(4556), materialStr, orgValue)

        Dim girderXs As Double = GriderClass.GetGirderXS(CurGraphy, curEle)
        ' Converts the girder factor to an angle in degrees as arccos(1 / factor) × 180 / π. For
        ' example, a factor of 2 gives arccos(0.5) = 60°, and a factor of 1 gives 0°.
        Dim girderXd As Double = Acos(1 / girderXs) * 180 / PI

        AddCharacteristic(theDoor.ol99ukmDA(10010), girderXd, orgValue)

        ' The same characteristic key gets one of two values depending on isRect, which CalcQL
        ' sets.
        If isRect Then
            AddCharacteristic(theDoor.ol99ukmDA(20518), theDoor.ol99ukmDA(13368), orgValue)
        Else
            AddCharacteristic(theDoor.ol99ukmDA(20518), theDoor.ol99ukmDA(13384), orgValue)
        End If
        AddAnnotation(curEle, orgValue)

        For Each obj In classNames
            Dim bottom As String = obj
            Dim tempCol As New Collection

            ' Both results start with identical characteristic and remark text. The remark is
            ' computed separately for each.
            Dim resultBottom As New CalcResult With {.characteristic = orgValue, .remark = GetRemark(curEle, curValue.cptClass, bottom)}             '计算结果(当前值)
            Dim resultTop As New CalcResult With {.characteristic = orgValue, .remark = GetRemark(curEle, curValue.cptClass, bottom)}               '计算结果(自动)

            Select Case bottom
                Case theDoor.ol99ukmDA(9284)
                    ' maxH is divided by a million both for the formula text and for the result.
                    ' For example, 2,500,000 gives 2.5.
                    resultBottom.formula = theDoor.ol99ukmDA(9460) & CTDbl(maxH / 1000 / 1000)
                    resultBottom.result = maxH / 1000 / 1000

                    Call GetDedectionsCheckContent(curEle, tempCol, ElevationLib.MemoryProperDataClass.CurType, bottom, resultBottom)

                    ' One result object serves as both the bottom and the top value for this
                    ' class. Because results are keyed by class name, a repeated class name would
                    ' make Collection.Add throw.
                    autoResults.Add(resultBottom, bottom)
                    autoResultsTop.Add(resultBottom, bottom)
                    Continue For
                Case theDoor.ol99ukmDA(9296), theDoor.ol99ukmDA(8086)
                    Dim bmbxBottom As ArrayList = Nothing
                    Dim bmbxTop As ArrayList = Nothing

                    ' When GetUserDefineRule returns True, only the first rule list (bmbxBottom)
                    ' is used, and that one result goes into both collections. Otherwise the
                    ' bottom and top lists each produce their own result.
                    If GetUserDefineRule(modelName, bottom, bmbxBottom, bmbxTop) Then
                        Call CalcFlLen(midLine, bmbxBottom, maxFsmflms, resultBottom, bottom)

                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultBottom, bottom)
                    Else
                        Call CalcFlLen(midLine, bmbxBottom, maxFsmflms, resultBottom, bottom)
                        Call CalcFlLen(midLine, bmbxTop, maxFsmflms, resultTop, bottom)

                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultTop, bottom)
                    End If

                    Continue For
                Case theDoor.ol99ukmDA(31810)
                    ' The TQD remark is added to both results for this class only, before either
                    ' volume is computed.
                    Call AddTQDRemark(TQD, TBG, isMsFlag, TZrg, resultBottom, resultTop)

                    Dim zj As ArrayList = Nothing
                    Dim xj As ArrayList = Nothing
                    If GetUserDefineRule(modelName, bottom, zj, xj) Then
                        ' The volume here comes from the solid together with the ClassifyGirder
                        ' grouping, not from length × width × height.
                        Call CalcPolygonFlVol(girderSolid, zj, maxFsmflms, resultBottom, bottom)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultBottom, bottom)
                    Else
                        Call CalcPolygonFlVol(girderSolid, zj, maxFsmflms, resultBottom, bottom)
                        Call CalcPolygonFlVol(girderSolid, xj, maxFsmflms, resultTop, bottom)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultTop, bottom)
                    End If

                    Continue For
                Case theDoor.ol99ukmDA(31822)
                    Dim zj As ArrayList = Nothing
                    Dim xj As ArrayList = Nothing
                    If GetUserDefineRule(modelName, bottom, zj, xj) Then
                        Call CalcPolygonFlVol(girderSolid, zj, maxFsmflms, resultBottom, bottom)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultBottom, bottom)
                    Else
                        Call CalcPolygonFlVol(girderSolid, zj, maxFsmflms, resultBottom, bottom)
                        Call CalcPolygonFlVol(girderSolid, xj, maxFsmflms, resultTop, bottom)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultTop, bottom)
                    End If
                    Continue For
                Case theDoor.ol99ukmDA(31838)
                    Dim zj As ArrayList = Nothing
                    Dim xj As ArrayList = Nothing
                    If GetUserDefineRule(modelName, bottom, zj, xj) Then
                        ' The area calculation combines the maximum template, the face collections
                        ' and the two maxima with the rule list and the groupings.
                        Call CalcPolygonFlArea(girderSolid, maxHTemplete, maxFlmflms, maxFsmfsm, maxFsmflmb, zj, maxFsmflms, maxHTempletes, resultBottom, bottom)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultBottom, bottom)
                    Else
                        Call CalcPolygonFlArea(girderSolid, maxHTemplete, maxFlmflms, maxFsmfsm, maxFsmflmb, zj, maxFsmflms, maxHTempletes, resultBottom, bottom)
                        Call CalcPolygonFlArea(girderSolid, maxHTemplete, maxFlmflms, maxFsmfsm, maxFsmflmb, xj, maxFsmflms, maxHTempletes, resultTop, bottom)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultTop, bottom)
                    End If
                    Continue For
                Case theDoor.ol99ukmDA(31850)
                    Dim zj As ArrayList = Nothing
                    Dim xj As ArrayList = Nothing
                    If GetUserDefineRule(modelName, bottom, zj, xj) Then
                        ' This face variant uses the maxFsmfsms collection and the maxFlmflm
                        ' maximum.
                        Call CalcPolygonFlMFSM(girderSolid, maxFsmfsms, maxFlmflms, maxFlmflm, maxFsmflmb, zj, maxFsmflms, maxHTempletes, resultBottom, bottom)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultBottom, bottom)
                    Else
                        Call CalcPolygonFlMFSM(girderSolid, maxFsmfsms, maxFlmflms, maxFlmflm, maxFsmflmb, zj, maxFsmflms, maxHTempletes, resultBottom, bottom)
                        Call CalcPolygonFlMFSM(girderSolid, maxFsmfsms, maxFlmflms, maxFlmflm, maxFsmflmb, xj, maxFsmflms, maxHTempletes, resultTop, bottom)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultTop, bottom)
                    End If
                    Continue For
                Case theDoor.ol99ukmDA(31870)
                    Dim zj As ArrayList = Nothing
                    Dim xj As ArrayList = Nothing
                    If GetUserDefineRule(modelName, bottom, zj, xj) Then
                        ' This face variant also takes maxFsmflmsM and midW in addition to the
                        ' shared inputs.
                        Call CalcPolygonFlMFLM(girderSolid, maxFsmfsms, maxFsmflmsM, maxFlmflms, maxFlmflm, midW, maxFsmflmb, zj, maxFsmflms, maxHTempletes, resultBottom, bottom)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultBottom, bottom)
                    Else
                        Call CalcPolygonFlMFLM(girderSolid, maxFsmfsms, maxFsmflmsM, maxFlmflms, maxFlmflm, midW, maxFsmflmb, zj, maxFsmflms, maxHTempletes, resultBottom, bottom)
                        Call CalcPolygonFlMFLM(girderSolid, maxFsmfsms, maxFsmflmsM, maxFlmflms, maxFlmflm, midW, maxFsmflmb, xj, maxFsmflms, maxHTempletes, resultTop, bottom)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultTop, bottom)
                    End If
                    Continue For
                ' An unrecognised class name gets an empty formula and a zero result. Neither
                ' result is added to a collection, so that class has no entry in either
                ' collection.
                Case Else
                    resultBottom.formula = ""
                    resultBottom.result = 0.0
            End Select
        Next

        ' Both collections are locals, so they are processed only when isQDDERule is true. Bottom
        ' results are itemised in ZDYDE mode and top results in ZDYQD mode, both sets are
        ' combined, and the top set then goes to the enterprise step.
        If isQDDERule Then
            Call GetItemResult(autoResults, Mode.ZDYDE)
            Call GetItemResult(autoResultsTop, Mode.ZDYQD)
            Call GetQDResult(autoResults, autoResultsTop)
            Call GetEnterpriseResult(autoResultsTop)
        End If
    End Sub
#End Region

#Region "13.长度(QL)、宽度(QW)、高度(QH)"
    ''' <summary>
    ''' Refreshes the girder graphic and length, and decides between the rectangular path and
    ''' CalcPolygonQL. It also sets isRect for later use by CalcPolygonFL.
    ''' </summary>
    Private Sub CalcQL()
        '更新基础梁图形信息
        CurGraphy = GirderBase.ConstructQFGGirderLocationGraphy(curEle, CurGraphy, colFL, Nothing)
        ' lenght is the L in every length × width × height volume computed further down.
        lenght = CurGraphy.CalcLen

        ConstructGirderAreaObj(curEle, CurGraphy, True)

        Dim isContainerType As Boolean = False          ' 是否是容器族类型，是符合构件
        Dim pVer, pHer As PlanarFace
        ' isRect is stored on the instance, and the same call also reports whether the element is
        ' a container family.
        isRect = UnregularGirder.IsRectGirder(m_doc, curEle, False, isContainerType, pVer, pHer)

        ' The local variable has the same name as the member function, which is why the call needs
        ' Me.
        Dim isCalcPolygon As Boolean = Me.isCalcPolygon(curEle, colGirder)

        ' The rectangular path requires all five conditions: a family instance, rectangular, not a
        ' container, not flagged for polygon calculation, and not marked as a non-line component.
        ' Failing any one of them sends the element to CalcPolygonQL.
        If TypeOf curEle Is FamilyInstance AndAlso isRect AndAlso Not isContainerType AndAlso isCalcPolygon = False AndAlso IsNotLineCpt = False Then
            Dim maxF As Face = Nothing
            Dim Hs As Collection = Nothing
            Dim FsmFsms As Collection = Nothing
            Dim FlmFlms As Collection = Nothing
            Dim FsmBs As Collection = Nothing
            Dim FsmMs As Collection = Nothing

            Dim girderSolid As Solid = GetUnionSolid(GetSolids(curEle, False, ViewDetailLevel.Fine))
            If girderSolid Is Nothing Then
                girderSolid = GetSolid(curEle, ViewDetailLevel.Medium)
            End If

            ' The numeric arguments are literal zeros, so any maxima this helper reports are not
            ' kept. Only the face collections are kept, and CalcQlArea uses them later.
            Call GetTempleteBrushLengthAndFace(curEle, girderSolid, Hs, FsmFsms, FlmFlms, FsmBs, FsmMs, maxF, 0, 0, 0, 0, False)

            Dim midLine As New List(Of Curve)           '中线（长度）
            ' This path relies on the instance being curve-located. Its location curve is the
            ' single midline used for length.
            midLine.Add(CType(curEle.Location, LocationCurve).Curve)

            Dim shortWlen As Collection = Nothing                         '短边长度集合
            Dim longWlen As Collection = Nothing                          '长边长度集合
            Dim superlongWlen As Collection = Nothing

            AddTwoCollection(shortWlen, longWlen, superlongWlen)

            Dim TQD As Integer = -1, TBG As Integer = -1
            Dim Ms As String = String.Empty, TZrg As String = ""
            ' The TQD lookup here uses a different key from the one in CalcPolygonFL.
            Call GetTQD(curEle, theDoor.ol99ukmDA(3178), TQD, TBG, Ms, TZrg)
            Dim isMsFlag As Boolean = IsMs(Ms)
            Dim classNames As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)      '得到构件对应的所有构造做法集合
            Dim autoResults As New Collection                                      '自动规则(底部值)结果集合
            Dim autoResultsTop As New Collection                                   '自动规则(顶部值)结果集合

            Dim modelName As String = ElevationLib.MemoryProperDataClass.CurType
            Dim bigForm As String = ""

            '输出特征
            AddCharacteristic(curEle, bigForm)

            AddTQDCharacteristic(TQD, TBG, isMsFlag, TZrg, bigForm)

            '添加材质类型
            Dim materialStr As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId()), theDoor.ol99ukmDA(4556), m_doc)
            AddCharacteristic(theDoor.ol99ukmDA(4556), materialStr, bigForm)

            '基础梁斜面系数
            Dim girderXs As Double = GriderClass.GetGirderXS(CurGraphy, curEle)
            Dim girderXd As Double = Acos(1 / girderXs) * 180 / PI

            AddCharacteristic(theDoor.ol99ukmDA(10010), girderXd, bigForm)
            ' The rectangular path always records the rectangular value for this characteristic,
            ' without consulting isRect again.
            AddCharacteristic(theDoor.ol99ukmDA(20518), theDoor.ol99ukmDA(13368), bigForm)
            AddAnnotation(curEle, bigForm)

            For Each obj In classNames
                Dim bottom As String = obj
                Dim tempCol As New Collection

                Dim resultBottom As New CalcResult With {.characteristic = bigForm, .remark = GetRemark(curEle, curValue.cptClass, bottom)}       '计算结果(当前值)
                Dim resultTop As New CalcResult With {.characteristic = bigForm, .remark = GetRemark(curEle, curValue.cptClass, bottom)}         '计算结果(自动)

                If bottom = theDoor.ol99ukmDA(9284) Then
                    ' The result is width × height divided by a million, and the formula text
                    ' shows each side divided by a thousand. For example, 300 and 600 give the
                    ' text values 0.3 and 0.6 and a result of 0.18.
                    resultBottom.formula = theDoor.ol99ukmDA(10782) & CTDbl(width / 1000) & theDoor.ol99ukmDA(10794) & CTDbl(height / 1000)
                    resultBottom.result = width * height / 1000 / 1000

                    Call GetDedectionsCheckContent(curEle, tempCol, ElevationLib.MemoryProperDataClass.CurType, bottom, resultBottom)

                    autoResults.Add(resultBottom, bottom)
                    autoResultsTop.Add(resultBottom, bottom)
                    Continue For
                ElseIf bottom = theDoor.ol99ukmDA(9296) OrElse bottom = theDoor.ol99ukmDA(8086) Then
                    Dim bmbxBottom As ArrayList = Nothing
                    Dim bmbxTop As ArrayList = Nothing

                    ' As in the polygon method, a True return means the bottom rule list alone
                    ' fills both collections with the same result.
                    If GetUserDefineRule(modelName, bottom, bmbxBottom, bmbxTop) Then
                        Call CalcQlLen(midLine, bmbxBottom, resultBottom, bottom)

                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultBottom, bottom)
                    Else
                        Call CalcQlLen(midLine, bmbxBottom, resultBottom, bottom)
                        Call CalcQlLen(midLine, bmbxTop, resultTop, bottom)

                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultTop, bottom)
                    End If

                    Continue For
                ElseIf bottom = theDoor.ol99ukmDA(31890) Then
                    ' The TQD remark is attached only for this class, before the volumes are
                    ' computed.
                    Call AddTQDRemark(TQD, TBG, isMsFlag, TZrg, resultBottom, resultTop)
                    Dim zj As ArrayList = Nothing
                    Dim xj As ArrayList = Nothing

                    If GetUserDefineRule(modelName, bottom, zj, xj) Then
                        Call CalcQlVol(lenght, width, height, zj, resultBottom, bottom)  '长度(QL)*宽度(QW)*高度(QH)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultBottom, bottom)
                    Else
                        Call CalcQlVol(lenght, width, height, zj, resultBottom, bottom)               '长度(QL)*宽度(QW)*高度(QH)
                        Call CalcQlVol(lenght, width, height, xj, resultTop, bottom)                  '长度(QL)*宽度(QW)*高度(QH)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultTop, bottom)
                    End If

                    Continue For
                ElseIf bottom = theDoor.ol99ukmDA(31902) Then
                    Dim zj As ArrayList = Nothing
                    Dim xj As ArrayList = Nothing

                    If GetUserDefineRule(modelName, bottom, zj, xj) Then
                        Call CalcQlVol(lenght, width, height, zj, resultBottom, bottom)  '长度(QL)*宽度(QW)*高度(QH)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultBottom, bottom)
                    Else
                        Call CalcQlVol(lenght, width, height, zj, resultBottom, bottom)               '长度(QL)*宽度(QW)*高度(QH)
                        Call CalcQlVol(lenght, width, height, xj, resultTop, bottom)                  '长度(QL)*宽度(QW)*高度(QH)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultTop, bottom)
                    End If

                    Continue For
                ElseIf bottom = theDoor.ol99ukmDA(31918) Then
                    Dim zj As ArrayList = Nothing
                    Dim xj As ArrayList = Nothing
                    If GetUserDefineRule(modelName, bottom, zj, xj) Then
                        ' Area is built from the brush helper's face collections together with the
                        ' three dimensions and the chosen rule list.
                        Call CalcQlArea(Hs, FsmMs, FlmFlms, lenght, width, height, zj, resultBottom, bottom)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultBottom, bottom)
                    Else
                        Call CalcQlArea(Hs, FsmMs, FlmFlms, lenght, width, height, zj, resultBottom, bottom)
                        Call CalcQlArea(Hs, FsmMs, FlmFlms, lenght, width, height, xj, resultTop, bottom)
                        autoResults.Add(resultBottom, bottom)
                        autoResultsTop.Add(resultTop, bottom)
                    End If

                    Continue For
                Else
                    ' An unmatched class name is zeroed and left out of both collections.
                    resultBottom.formula = ""
                    resultBottom.result = 0.0
                End If
            Next

            ' The post-processing order matches CalcPolygonFL: itemise bottom, itemise top,
            ' combine both, then process the top set as enterprise results.
            If isQDDERule Then
                Call GetItemResult(autoResults, Mode.ZDYDE)
                Call GetItemResult(autoResultsTop, Mode.ZDYQD)
                Call GetQDResult(autoResults, autoResultsTop)
                Call GetEnterpriseResult(autoResultsTop)
            End If
        Else
            ' Every element that fails the rectangular conditions is measured by CalcPolygonQL
            ' instead.
            CalcPolygonQL()
        End If
    End Sub
#End Region

#End Region


End Class
