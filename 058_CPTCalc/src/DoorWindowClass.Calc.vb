' Works out quantity results for one Revit door, window or related opening element. Calc first
' prepares shared state: a type-name flag, position values, intersecting components and the
' element's width and height. It then routes by the element's cptClass. PlankingGirdle goes to
' CalcMLC1, and Door family instances go to one of CalcPC1 to CalcPC6 according to their family
' name. Every other class reads the opening area, builds a characteristic text and makes one keyed
' CalcResult per matching class name. Those results are passed to the item, bill and enterprise
' result builders only when isQDDERule is set.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CPTCalc.CreateCalcSumVBA
Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Imports ElevationLib.PropertyCurve
Imports ElevationLib.PropertyCurveUnit
Imports RevitGeometryLib
Imports System.Collections.ObjectModel
Imports System.Windows.Markup

Partial Public Class DoorWindowClass
    Inherits BaseGraphy

    ''' <summary>
    ''' The order of steps matters: the flag, position values, intersecting elements and
    ''' width/height are all set before any branch reads them.
    ''' </summary>
    Public Overrides Sub Calc()
        ' The flag is worked out from the document and the element's type, and is kept in the
        ' isDecorateDoorWindowAmount field rather than a local.
        isDecorateDoorWindowAmount = IsDecorateDoorWindowAmountByTypeName(m_doc, curEle)

        ' Resets the position values, then prepares the intersect components, before intersecting
        ' elements are gathered from the element's own document.
        SetPosValue(False)
        InitIntersectComponent()

        GetAllMCDInterElems(curEle.Document, curEle)

        ' Every branch below reads width and height after this call. They are in millimetres:
        ' results divide them by 1000, and the IronBarrier branch replaces width with a
        ' bounding-box extent in feet times 304.8.
        Call GetMCDWH(m_doc, curEle, width, height)
        ' Each case compares cptClass with a localized name looked up in dic, and Select Case
        ' stops at the first match.
        Select Case curValue.cptClass
            Case dic("PlankingGirdle")
                CalcMLC1()
            Case dic("Door")
                ' A Door element that is not a FamilyInstance matches none of these cases and
                ' produces no result.
                If TypeOf curEle Is FamilyInstance Then
                    Dim pFamInst As FamilyInstance
                    pFamInst = curEle
                    ' Family names must match exactly. Any name not listed reaches the empty Case
                    ' Else, and the element gets no result.
                    Select Case pFamInst.Symbol.FamilyName
                        Case "铝合金窗", "矩形门"
                            CalcPC1()
                        Case "矩形洞口"
                            CalcPC2()
                        Case "木质及木质复合门"
                            CalcPC3()
                        Case "防盗(防火)单开门"
                            CalcPC4()
                        Case "双开门(按扇)", "双开门", "单开门(推拉或单面弹簧)"
                            CalcPC5()
                        Case "防火卷帘"
                            CalcPC6()
                        Case Else
                    End Select
                End If
            Case Else
                ' Door is already taken by the case above, so in practice only Awning elements
                ' leave here without any result.
                If curValue.cptClass = dic("Door") OrElse curValue.cptClass = dic("Awning") Then Exit Sub

                ' These five locals are outputs of GetDoorWindowArea. With the defaults (false,
                ' empty formula, zero area), every area branch falls back to width times height.
                Dim area As Double = 0
                Dim eqAreaFormula As String = String.Empty
                Dim isByGz As Boolean = False
                Dim isCreateHole As Boolean = False '是否建洞
                Dim holeHeight As Double = 0

                GetDoorWindowArea(curEle, isByGz, isCreateHole, eqAreaFormula, area, holeHeight)

                ' Each class name in this collection gets its own pair of results under the same
                ' key. Collection.Add throws on a duplicate key, so repeated names would fail.
                Dim pclscnlst As Collection = GetClassnameCount(CurType)    ' 获得构件匹配的部属分类名称
                Dim pResultRemark_ZDEcoll As New Collection     '暂定额集
                Dim pResultRemark_ZDYEcoll As New Collection   ' 自定义集
                Dim pDedectioncontent_Rule As String = String.Empty
                Dim characteristic = ""
                ' The characteristic string passes through AddCharacteristic, the optional
                ' width/height entries and AddAnnotation in that order. The final text is set on
                ' both results for every class name.
                AddCharacteristic(curEle, characteristic)
                Dim widthName As String = ""
                Dim heightName As String = ""
                ' Only these four classes get width and height labels. For any other class both
                ' labels stay empty.
                If curValue.cptClass = dic("Window") Then
                    widthName = TextNames.WinWidth
                    heightName = TextNames.WinHeight
                ElseIf curValue.cptClass = dic("Door") Then
                    widthName = TextNames.DoorWidth
                    heightName = TextNames.DoorHeight
                ElseIf curValue.cptClass = dic("Lintel") Then
                    widthName = TextNames.LinGirWidth
                    heightName = TextNames.LinGirHeight
                ElseIf curValue.cptClass = dic("PlasticDoor") Then
                    widthName = TextNames.PlasticDoorWidth
                    heightName = TextNames.PlasticDoorHeight
                End If

                ' Dimensions are added in metres, so a 1500 mm width is recorded as 1.5.
                If Not IsIndividualComponentCalc Then
                    AddCharacteristic(widthName, CTDbl(width / 1000), characteristic)
                    AddCharacteristic(heightName, CTDbl(height / 1000), characteristic)
                End If
                AddAnnotation(curEle, characteristic)
                For Each pclassName As String In pclscnlst
                    ' Most cases fill only pZDYCalcResult. pZDECalcResult gets values only in the
                    ' IronBarrier extend loop.
                    Dim pZDYCalcResult As New CalcResult
                    pZDYCalcResult.characteristic = characteristic
                    pZDYCalcResult.remark = GetRemark(curEle, curValue.cptClass, pclassName)

                    Dim pZDECalcResult As New CalcResult
                    pZDECalcResult.characteristic = characteristic
                    pZDECalcResult.remark = GetRemark(curEle, curValue.cptClass, pclassName)
                    '检查内容 
                    Dim pcollection As New Collection
                    ' The collections receive a plain CalcResult in every case except IronBarrier,
                    ' where each entry is itself a Collection of results.
                    Select Case pclassName
                        Case dic("Window"), dic("Door"), dic("PlasticDoor")
                            ' When IsUserDefineRule is false, the result is still added, carrying
                            ' only characteristic and remark.
                            If IsUserDefineRule Then
                                If isByGz Then
                                    If isCreateHole Then
                                        ' Gives a three-factor product. For example, 1500 × 2100
                                        ' with holeHeight 240 gives 1.5 × 2.1 × 0.24 = 0.756.
                                        pZDYCalcResult.formula = CTDbl(width / 1000) & dic("MutiEX") & CTDbl(height / 1000) & dic("MutiEX") & CTDbl(holeHeight / 1000)
                                        pZDYCalcResult.result = width / 1000 * height / 1000 * holeHeight / 1000
                                    ElseIf eqAreaFormula = "" OrElse area = 0 Then
                                        pZDYCalcResult.formula = CTDbl(width / 1000) & dic("MutiEX") & CTDbl(height / 1000) & dic("MutiEX") & CTDbl(holeHeight / 1000)
                                        pZDYCalcResult.result = width / 1000 * height / 1000 * holeHeight / 1000
                                    Else
                                        ' area and eqAreaFormula are used as returned, with no
                                        ' /1000 scaling; only holeHeight is converted.
                                        pZDYCalcResult.formula = eqAreaFormula & dic("MutiEX") & CTDbl(holeHeight / 1000)
                                        pZDYCalcResult.result = area * holeHeight / 1000
                                    End If
                                Else
                                    pZDYCalcResult.formula = CTDbl(width / 1000) & dic("MutiEX") & CTDbl(height / 1000) & dic("MutiEX") & CTDbl(holeHeight / 1000)
                                    pZDYCalcResult.result = width / 1000 * height / 1000 * holeHeight / 1000
                                End If
                            End If
                            ' The same pZDYCalcResult goes into the ZDY collection, then
                            ' GetDedectionsCheckContent runs, and then it goes into the ZDE
                            ' collection under the same class name.
                            pResultRemark_ZDYEcoll.Add(pZDYCalcResult, pclassName)

                            GetDedectionsCheckContent(curEle, pcollection, CurType, pclassName, pZDYCalcResult)
                            pResultRemark_ZDEcoll.Add(pZDYCalcResult, pclassName)
                        Case dic("Lintel")
                            If IsUserDefineRule Then 
                                If isByGz Then
                                    If isCreateHole Then
                                        ' Lintel uses the same choices as windows and doors but
                                        ' without the holeHeight factor. For example, 1500 × 240
                                        ' gives 1.5 × 0.24 = 0.36.
                                        pZDYCalcResult.formula = CTDbl(width / 1000) & dic("MutiEX") & CTDbl(height / 1000)
                                        pZDYCalcResult.result = width / 1000 * height / 1000
                                    ElseIf eqAreaFormula = "" OrElse area = 0 Then
                                        pZDYCalcResult.formula = CTDbl(width / 1000) & dic("MutiEX") & CTDbl(height / 1000)
                                        pZDYCalcResult.result = width / 1000 * height / 1000
                                    Else
                                        pZDYCalcResult.formula = eqAreaFormula
                                        pZDYCalcResult.result = area
                                    End If
                                Else
                                    pZDYCalcResult.formula = CTDbl(width / 1000) & dic("MutiEX") & CTDbl(height / 1000)
                                    pZDYCalcResult.result = width / 1000 * height / 1000
                                End If

                            End If
                            pResultRemark_ZDYEcoll.Add(pZDYCalcResult, pclassName)


                            GetDedectionsCheckContent(curEle, pcollection, CurType, pclassName, pZDYCalcResult)
                            pResultRemark_ZDEcoll.Add(pZDYCalcResult, pclassName)

                        Case dic("Row")
                            If IsUserDefineRule Then
                                ' Row is counted as a single piece, with a result of 1.
                                pZDYCalcResult.formula = dic("OneSingQ")
                                pZDYCalcResult.result = 1
                            End If
                            pResultRemark_ZDYEcoll.Add(pZDYCalcResult, pclassName)

                            GetDedectionsCheckContent(curEle, pcollection, CurType, pclassName, pZDYCalcResult)
                            pResultRemark_ZDEcoll.Add(pZDYCalcResult, pclassName)

                        ' IronPlateDoor uses the same two-factor area rules as Lintel.
                        Case dic("IronPlateDoor")
                            If IsUserDefineRule Then
                                If isByGz Then
                                    If isCreateHole Then
                                        pZDYCalcResult.formula = CTDbl(width / 1000) & dic("MutiEX") & CTDbl(height / 1000)
                                        pZDYCalcResult.result = width / 1000 * height / 1000
                                    ElseIf eqAreaFormula = "" OrElse area = 0 Then
                                        pZDYCalcResult.formula = CTDbl(width / 1000) & dic("MutiEX") & CTDbl(height / 1000)
                                        pZDYCalcResult.result = width / 1000 * height / 1000
                                    Else
                                        pZDYCalcResult.formula = eqAreaFormula
                                        pZDYCalcResult.result = area
                                    End If
                                Else
                                    pZDYCalcResult.formula = CTDbl(width / 1000) & dic("MutiEX") & CTDbl(height / 1000)
                                    pZDYCalcResult.result = width / 1000 * height / 1000
                                End If
                            End If
                            pResultRemark_ZDYEcoll.Add(pZDYCalcResult, pclassName)

                            GetDedectionsCheckContent(curEle, pcollection, CurType, pclassName, pZDYCalcResult)
                            pResultRemark_ZDEcoll.Add(pZDYCalcResult, pclassName)
                        ' IronPlateDoorPone is counted as one piece when IsUserDefineRule is set.
                        Case dic("IronPlateDoorPone")
                            If IsUserDefineRule Then
                                pZDYCalcResult.formula = dic("OneSingQ")
                                pZDYCalcResult.result = 1
                            End If
                            pResultRemark_ZDYEcoll.Add(pZDYCalcResult, pclassName)

                            GetDedectionsCheckContent(curEle, pcollection, CurType, pclassName, pZDYCalcResult)
                            pResultRemark_ZDEcoll.Add(pZDYCalcResult, pclassName)
                        Case dic("IronBarrier")
                            Dim pList0 As Collection = New Collection
                            Dim pList1 As Collection = New Collection
                            ' wwidth starts as the element width in millimetres and is changed
                            ' only by the bounding-box check below.
                            Dim wwidth As Double = width

                            ' The bounding-box measure is tried only when isByGz is set, the
                            ' element is hosted by a Wall of positive width, and both corners are
                            ' returned.
                            If isByGz Then
                                Dim WinHost As Element = Nothing
                                If TypeOf curEle Is FamilyInstance Then
                                    WinHost = CType(curEle, FamilyInstance).Host
                                End If
                                Dim wallWidth As Double = 0
                                If WinHost IsNot Nothing AndAlso TypeOf WinHost Is Wall Then
                                    wallWidth = CType(WinHost, Wall).Width
                                End If


                                Dim max As XYZ = Nothing, min As XYZ = Nothing
                                CalcGeometry3D.GetBoundingBoxMaxMin(m_doc, curEle, max, min)

                                If max IsNot Nothing AndAlso min IsNot Nothing AndAlso wallWidth > 0 Then
                                    ' If the X extent equals the wall thickness, the element runs
                                    ' along Y, so the Y extent is used. For example, an X extent
                                    ' equal to the wall width and a Y extent of 4.921 ft give
                                    ' about 1500 mm.
                                    If Math.Abs(Math.Abs(max.X - min.X) - wallWidth) < PRECISION Then
                                        wwidth = Math.Abs(max.Y - min.Y) * 304.8
                                    Else
                                        wwidth = Math.Abs(max.X - min.X) * 304.8
                                    End If
                                End If
                            Else
                                wwidth = width
                            End If

                            If IsUserDefineRule Then
                                Dim nDeduct As Integer = 0
                                Dim nExtend As Integer = 0
                                Dim extendlst As Collection = Nothing
                                Dim deductlst As Collection = Nothing
                                ' Fills extendlst and deductlst for this type and class name. Each
                                ' list is read as flat pairs: a value in millimetres followed by
                                ' the key under which its result is stored.
                                GetItemAddValue(CurType, pclassName, dic("ElemAddItem"), extendlst, deductlst)

                                ' Reads deductlst.Count directly, so this relies on
                                ' GetItemAddValue having assigned deductlst.
                                Dim cnt As Integer = deductlst.Count
                                Dim i As Integer
                                If cnt > 0 Then
                                    ' With Step 2, i points at each pair's value, and i + 1 gives
                                    ' its key.
                                    For i = 1 To cnt Step 2
                                        nDeduct = deductlst(i)

                                        pZDYCalcResult.formula = ""
                                        pZDYCalcResult.result = 0
                                        pZDYCalcResult.formula = CTDbl(wwidth / 1000) & dic("Mutil") & CTDbl(nDeduct / 1000) & dic("Mutil2")
                                        ' The result is the width plus the value on each side. For
                                        ' example, wwidth 1500 and nDeduct 100 give 1.5 + 0.1 × 2
                                        ' = 1.7.
                                        pZDYCalcResult.result = wwidth / 1000 + nDeduct / 1000 * 2

                                        ' Each pair adds a Copy of the reused result under that
                                        ' pair's key, so a repeated key throws.
                                        pList0.Add(pZDYCalcResult.Copy, deductlst(i + 1))
                                    Next
                                End If

                                ' Builds the same width-plus-both-sides figure from each extend
                                ' pair, using pZDECalcResult, into pList1.
                                If extendlst.Count > 0 Then
                                    cnt = extendlst.Count
                                    For i = 1 To cnt Step 2
                                        nExtend = extendlst(i)
                                        pZDECalcResult.formula = ""
                                        pZDECalcResult.result = 0

                                        pZDECalcResult.formula = CTDbl(wwidth / 1000) & dic("Mutil") & CTDbl(nExtend / 1000) & dic("Mutil2")
                                        pZDECalcResult.result = wwidth / 1000 + nExtend / 1000 * 2

                                        pList1.Add(pZDECalcResult.Copy, extendlst(i + 1))
                                    Next

                                End If
                            End If
                            ' Unlike the other cases, the deduct list goes to the ZDY collection
                            ' and the extend list to the ZDE collection. GetDedectionsCheckContent
                            ' is not called here.
                            pResultRemark_ZDYEcoll.Add(pList0, pclassName)
                            pResultRemark_ZDEcoll.Add(pList1, pclassName)
                        ' ScrollingDoor uses the same two-factor area rules as Lintel and
                        ' IronPlateDoor.
                        Case dic("ScrollingDoor")
                            If IsUserDefineRule Then
                                If isByGz Then
                                    If isCreateHole Then
                                        pZDYCalcResult.formula = CTDbl(width / 1000) & dic("MutiEX") & CTDbl(height / 1000)
                                        pZDYCalcResult.result = width / 1000 * height / 1000
                                    ElseIf eqAreaFormula = "" OrElse area = 0 Then
                                        pZDYCalcResult.formula = CTDbl(width / 1000) & dic("MutiEX") & CTDbl(height / 1000)
                                        pZDYCalcResult.result = width / 1000 * height / 1000
                                    Else
                                        pZDYCalcResult.formula = eqAreaFormula
                                        pZDYCalcResult.result = area
                                    End If
                                Else
                                    pZDYCalcResult.formula = CTDbl(width / 1000) & dic("MutiEX") & CTDbl(height / 1000)
                                    pZDYCalcResult.result = width / 1000 * height / 1000
                                End If

                            End If
                            pResultRemark_ZDYEcoll.Add(pZDYCalcResult, pclassName)

                            GetDedectionsCheckContent(curEle, pcollection, CurType, pclassName, pZDYCalcResult)
                            pResultRemark_ZDEcoll.Add(pZDYCalcResult, pclassName)

                        Case dic("Louver")
                            ' Louver is counted as one piece when IsUserDefineRule is set.
                            If IsUserDefineRule Then
                                pZDYCalcResult.formula = dic("OneSingQ")
                                pZDYCalcResult.result = 1
                            ElseIf pDedectioncontent_Rule = "散水坡设置外墙" Then
                                pZDYCalcResult.formula = dic("OneSingQ")
                                pZDYCalcResult.result = 1
                            End If
                            pResultRemark_ZDYEcoll.Add(pZDYCalcResult, pclassName)

                            GetDedectionsCheckContent(curEle, pcollection, CurType, pclassName, pZDYCalcResult)
                            pResultRemark_ZDEcoll.Add(pZDYCalcResult, pclassName)

                        ' WindowHole always counts as one piece, whatever IsUserDefineRule says.
                        Case dic("WindowHole")
                            pZDYCalcResult.formula = dic("OneSingQ")
                            pZDYCalcResult.result = 1
                            pResultRemark_ZDYEcoll.Add(pZDYCalcResult, pclassName)
                            GetDedectionsCheckContent(curEle, pcollection, CurType, pclassName, pZDYCalcResult)
                            pResultRemark_ZDEcoll.Add(pZDYCalcResult, pclassName)
                        ' TermRailing fills the area result whether or not IsUserDefineRule is
                        ' set, using the same two-factor choices as the other area cases.
                        Case dic("TermRailing")
                            If isByGz Then
                                If isCreateHole Then
                                    pZDYCalcResult.formula = CTDbl(width / 1000) & dic("MutiEX") & CTDbl(height / 1000)
                                    pZDYCalcResult.result = width / 1000 * height / 1000
                                ElseIf eqAreaFormula = "" OrElse area = 0 Then
                                    pZDYCalcResult.formula = CTDbl(width / 1000) & dic("MutiEX") & CTDbl(height / 1000)
                                    pZDYCalcResult.result = width / 1000 * height / 1000
                                Else
                                    pZDYCalcResult.formula = eqAreaFormula
                                    pZDYCalcResult.result = area
                                End If
                            Else
                                pZDYCalcResult.formula = CTDbl(width / 1000) & dic("MutiEX") & CTDbl(height / 1000)
                                pZDYCalcResult.result = width / 1000 * height / 1000
                            End If
                            pResultRemark_ZDYEcoll.Add(pZDYCalcResult, pclassName)
                            GetDedectionsCheckContent(curEle, pcollection, CurType, pclassName, pZDYCalcResult)
                            pResultRemark_ZDEcoll.Add(pZDYCalcResult, pclassName)

                    End Select
                Next

                ' When isQDDERule is false, the results built above stay only in these local
                ' collections and go no further. Otherwise the ZDE collection is processed in
                ' ZDYDE mode and the ZDY collection in ZDYQD mode. Both are then combined by
                ' GetQDResult, and the ZDY collection is finally passed to GetEnterpriseResult.
                If isQDDERule Then
                    GetItemResult(pResultRemark_ZDEcoll, Mode.ZDYDE)
                    GetItemResult(pResultRemark_ZDYEcoll, Mode.ZDYQD)
                    GetQDResult(pResultRemark_ZDEcoll, pResultRemark_ZDYEcoll)
                    GetEnterpriseResult(pResultRemark_ZDYEcoll)
                End If
        End Select
    End Sub

End Class
