' Computes volume and area quantities for the current element (curEle) and writes each result and
' a readable formula string into a CalcResult. All three methods work the same way: names in
' arrRule choose which neighbouring-element collections are deducted, those collections are
' filtered to the elements that intersect the current element, and a helper returns the deducted
' volumes or areas per category. In the "stander" mode, quantities come from the plan graphic
' (CurGraphy) and the Height field in millimetres. Otherwise they come from the Revit Solid or its
' faces in feet. CalcDljcVol and CalcDLCJArea then pass the overlap records the helper collected
' to GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports CADLib
Imports CPTCalc.DLCTClass
Imports CptLib
Imports GraphicsMathLib
Imports ModData = ElevationLib.MemoryProperDataClass

Partial Public Class DLCTClass
    Inherits BasicClass

    ''' <summary>
    ''' Shared numeric code of 805, held once for every instance and writable from any code because
    ''' it is a public shared field.
    ''' </summary>
    Public Shared MFno As Integer = 805

    Public Shared NeedSubClassNames As String() = {"", "", "", "", "", "", "", "", "", "", "", "", _
                                                  "", "", "", "", "", "", "", "", "", "", "", ""}

    Private cenPt As PointDouble
    '垫梁垫层下方高度
    Private upHeight As Integer = 0
    '垫梁垫层上方高度
    Private downheight As Integer = 0
    '垫梁垫层高度
    Private Height As Integer = 0
    ''' <summary>
    ''' Starts as Nothing. CalcDljcVol and CalcDLCJArea read it only when a cushion rule is present,
    ''' so it needs to be filled before those methods run for that deduction to see any elements.
    ''' </summary>
    Private colDLCT1 As Collection = Nothing
    ''' <summary>
    ''' Read only by CalcDLCJArea as its second cushion source. CalcDljcVol uses the base collection
    ''' colDLJC in that role instead.
    ''' </summary>
    Private colDLCT2 As Collection = Nothing
    Private colDlctParam As Collection = Nothing
    Private IsGenericCT As Boolean
    Private tfBottomArea As Double = 0
    Private tfTopArea As Double = 0

    '兼容处理老版本填充封边
    Private temptfTopArea As Double = 0
    Private temptfHeight As Double = 0

#Region "实物实现"


#Region "体积、面积计算"
    ''' <summary>
    ''' 垫梁垫层整体
    ''' </summary> 
    Public Function CalcDljcVol(ByVal dljcSolid As Solid, ByVal stander As Boolean, ByVal arrRule As ArrayList, _
                                ByVal calcResult As CalcResult, ByVal countItem As String) As Double
        ' Volume in cubic metres that is returned. It mirrors sumMPart but is clamped at zero
        ' further down.
        Dim resultVol As Double
        Dim colIntersectConcrete As Collection = Nothing
        Dim colIntersectSlabEdge As Collection = Nothing
        Dim colIntersectDLJC1 As Collection = Nothing
        Dim colIntersectDLJC2 As Collection = Nothing
        Dim colIntersectForm As Collection = Nothing '模板
        Dim colIntersectZj As Collection = Nothing
        Dim colIntersectKjz As Collection = Nothing
        Dim colIntersectQz As Collection = Nothing
        Dim colIntersectGirder As Collection = Nothing
        Dim colIntersectLL As Collection = Nothing
        Dim colIntersectTQ As Collection = Nothing
        Dim colIntersectXJB As Collection = Nothing
        Dim sumMPart As Double = 0
        ' One collection object that is handed first to GetDLJCSubVol and then to
        ' GetDedectionsCheckContent, so it carries the overlap records from the volume step to the
        ' deduction report.
        Dim overLapDlctList As New Collection
        ' With a Nothing or empty rule list, every intersect collection stays Nothing and is
        ' passed on as Nothing.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            '检查是否含有两个属性规则
            '与柱相交

            '与墙相交
            '墙相交
            If (arrRule.Contains(JcsRule.MtjDlctRule)) Then
                ' The wall rule turns on two sources at once: walls and slab edges.
                colIntersectConcrete = colMtj
                colIntersectSlabEdge = colSlabEdge
            End If
            '构造柱
            If (arrRule.Contains(JcsRule.ZjDlctRuleName)) Then
                colIntersectZj = colZJ
            End If
            '垫梁
            If (arrRule.Contains(JcsRule.ElemTypeCrab1Rule) OrElse arrRule.Contains(JcsRule.DlctAddRule)) Then
                ' Either of the two cushion rules enables both cushion sources. The second one is
                ' the base colDLJC, not the colDLCT2 field.
                colIntersectDLJC1 = colDLCT1
                colIntersectDLJC2 = colDLJC
            End If
            '框架柱
            If (arrRule.Contains(JcsRule.KjzRuleName)) Then
                colIntersectKjz = colKJZ
            End If
            '构造柱
            If (arrRule.Contains(JcsRule.QzRuleName)) Then
                colIntersectQz = colQZ
            End If
            '与其他构件相交
            '与梁相交
            If (arrRule.Contains(JcsRule.GirderRuleName)) Then
                colIntersectGirder = colGirder
            End If
            '垂梁80311
            If (arrRule.Contains(JcsRule.LLRuleName)) Then
                colIntersectLL = colLL
            End If
            '块料圈梁
            If (arrRule.Contains(JcsRule.TQRuleName)) Then
                colIntersectTQ = colTQ
            End If
            '小型构件
            If (arrRule.Contains(JcsRule.SmallCompRuleName)) Then
                colIntersectXJB = colXJB
            End If

            ' Only the JSJ collection is selected for the form/ditch deduction. Like
            ' colIntersectDLJC2, it is passed to GetDLJCSubVol without the intersection filter
            ' applied below.
            If arrRule.Contains(JcsRule.JsjRuleName1) Then colIntersectForm = colJSJ

        End If

        ' Filters each selected source down to the elements that intersect curEle. The same True
        ' flag is used throughout this method.
        Dim colMtjSlabEdge As Collection = FilterIntersectElement(curEle, colIntersectConcrete, True)
        Dim filterSlabEdge As Collection = FilterIntersectElement(curEle, colIntersectSlabEdge, True)
        ' AddTwoCollection combines the filtered slab edges with the filtered walls. Only
        ' colMtjSlabEdge goes on to GetDLJCSubVol, so slab edges are deducted through the wall
        ' slot and show up inside interMtjVol.
        AddTwoCollection(Nothing, filterSlabEdge, colMtjSlabEdge)

        Dim colFilterDlct1 As Collection = FilterIntersectElement(curEle, colIntersectDLJC1, True)
        Dim colFilterZj As Collection = FilterIntersectElement(curEle, colIntersectZj, True)
        Dim colFilterKjz As Collection = FilterIntersectElement(curEle, colIntersectKjz, True)
        Dim colFilterQz As Collection = FilterIntersectElement(curEle, colIntersectQz, True)
        Dim colFilterGirder As Collection = FilterIntersectElement(curEle, colIntersectGirder, True)
        Dim colFilterLL As Collection = FilterIntersectElement(curEle, colIntersectLL, True)
        Dim colFilterTQ As Collection = FilterIntersectElement(curEle, colIntersectTQ, True)
        Dim colFilterXJB As Collection = FilterIntersectElement(curEle, colIntersectXJB, True)

        Dim baseMDljc As VolumeModuleInfo

        ' Returns one volume per deduction category. Both formula strings and both subtractions
        ' below read these same fields in the same order, so adding a category means changing all
        ' four places.
        baseMDljc = GetDLJCSubVol(dljcSolid, colFilterZj, colMtjSlabEdge, colFilterDlct1, colIntersectDLJC2, colIntersectForm, _
                                   colFilterKjz, colFilterQz, colFilterGirder, colFilterLL, colFilterTQ, _
                                   colFilterXJB, False, True, Nothing, Nothing, Nothing, Nothing, overLapDlctList, countItem)

        '规范模式
        If stander Then
            ' Stays 0 when there is no plan graphic. In that case only the deductions remain, and
            ' the returned value is then clamped to 0.
            Dim tempArea As Double = 0
            If Me.CurGraphy IsNot Nothing Then
                ' CalcArea is in mm². Dividing twice by 1000 gives m². For example, a 2000×1000 mm
                ' outline gives 2 m², and with Height 300 the gross volume is 2 × 0.3 = 0.6 m³
                ' before deductions.
                tempArea = CurGraphy.CalcArea() / 1000 / 1000
            End If
            ' Assigning the formula here overwrites any earlier text. Several different categories
            ' share the same deduction label, so the order of terms is the only way to tell them
            ' apart.
            calcResult.formula = "截面积" & CTDbl(tempArea) & _
            "*高" & CTDbl(Me.Height / 1000) & _
            "-截面柱子工程量" & CTDbl(baseMDljc.interZJVol) & _
            "-(截面墙梁垫层)" & CTDbl(baseMDljc.interMtjVol) & _
            "-(截面垫梁垫层)" & CTDbl(baseMDljc.interDlctVol) & _
            "-(截面地沟)" & CTDbl(baseMDljc.interJsjHoleVol) & _
            "-(截面扣减块)" & CTDbl(baseMDljc.interKJZVol) & _
            "-(截面扣减块)" & CTDbl(baseMDljc.interQZVol) & _
            "-(截面扣减块)" & CTDbl(baseMDljc.interGirderVol) & _
            "-(截面扣减块)" & CTDbl(baseMDljc.interLLVol) & _
            "-(截面扣减块)" & CTDbl(baseMDljc.interTQVol) & _
            "-(截面扣减块)" & CTDbl(baseMDljc.interXJBVol)
            sumMPart = tempArea * Me.Height / 1000 - baseMDljc.interZJVol - baseMDljc.interMtjVol - baseMDljc.interDlctVol - _
                baseMDljc.interJsjHoleVol - baseMDljc.interKJZVol - baseMDljc.interQZVol - baseMDljc.interGirderVol - _
                baseMDljc.interLLVol - baseMDljc.interTQVol - baseMDljc.interXJBVol

            calcResult.result = sumMPart
        Else
            '查看底面积计算,依然减掉颈部取区域面积
            If (dljcSolid IsNot Nothing) Then
                ' Revit solids report volume in cubic feet. Applying FootToM once per axis
                ' converts the value to cubic metres. The result is still labelled as a section
                ' area in the formula.
                Dim solidVol As Double = dljcSolid.Volume * FootToM * FootToM * FootToM
                calcResult.formula = "截面积" & CTDbl(solidVol) & _
                "-截面柱子工程量" & CTDbl(baseMDljc.interZJVol) & _
                "-(截面墙梁垫层)" & CTDbl(baseMDljc.interMtjVol) & _
                "-(截面垫梁垫层)" & CTDbl(baseMDljc.interDlctVol) & _
                "-(截面地沟)" & CTDbl(baseMDljc.interJsjHoleVol) & _
                "-(截面扣减块)" & CTDbl(baseMDljc.interKJZVol) & _
                "-(截面扣减块)" & CTDbl(baseMDljc.interQZVol) & _
                "-(截面扣减块)" & CTDbl(baseMDljc.interGirderVol) & _
                "-(截面扣减块)" & CTDbl(baseMDljc.interLLVol) & _
                "-(截面扣减块)" & CTDbl(baseMDljc.interTQVol) & _
                "-(截面扣减块)" & CTDbl(baseMDljc.interXJBVol)
                sumMPart = solidVol - baseMDljc.interZJVol - baseMDljc.interMtjVol - baseMDljc.interDlctVol - baseMDljc.interJsjHoleVol - _
                    baseMDljc.interKJZVol - baseMDljc.interQZVol - baseMDljc.interGirderVol - baseMDljc.interLLVol - _
                    baseMDljc.interTQVol - baseMDljc.interXJBVol
                calcResult.result = sumMPart
            End If
        End If

        '如果垫梁的计算表达式最后一个字符是“+”，去掉字符串最后一位
        If calcResult.formula.Length > 0 Then
            ' A trailing SysAdd would leave a dangling operator in the displayed expression, so
            ' the last character is dropped.
            If calcResult.formula.Substring(calcResult.formula.Length - 1) = SysAdd Then
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
            End If
        End If
        resultVol = sumMPart
        ' Only the returned value is clamped. calcResult.result keeps the unclamped, possibly
        ' negative, sumMPart.
        If resultVol < 0 Then
            resultVol = 0
        End If

        '获取砌体扣减信息
        GetDedectionsCheckContent(curEle, overLapDlctList, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

        Return resultVol
    End Function

    ''' <summary>
    ''' 垫梁垫层底面积计算
    ''' </summary>
    ''' <param name="dljcSolid"></param>
    ''' <param name="dljcModuleFaceArr"></param>
    ''' <param name="stander"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="countItem">工程量项目名称</param>
    ''' <remarks></remarks>
    Private Sub CalcDLCJArea(ByVal dljcSolid As Solid, ByVal dljcModuleFaceArr As FaceArray, ByVal stander As Boolean, _
    ByVal arrRule As ArrayList, ByVal calcResult As CalcResult, ByVal countItem As String)
        ' Gathers the filtered intersecting elements per category. A category with no matching
        ' rule stays unset on this object.
        Dim subjcsitemway As New DLJCInterElem '室外地坪分部件

        ' Filled by GetIndependentFoundationCoverArea and then handed to
        ' GetDedectionsCheckContent, linking the area step to the deduction report.
        Dim geometryrelation As New Collection

        ' This method checks more rules than CalcDljcVol, including buttress columns, sumps, brick
        ' footings, cushion and levelling layers.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            '检查是否含有两个属性规则
            '构造柱
            If (arrRule.Contains(JcsRule.ZjDlctRuleName)) Then
                subjcsitemway.colInterZj = FilterIntersectElement(curEle, colZJ, True)
            End If
            '墙相交
            If (arrRule.Contains(JcsRule.MtjDlctRule)) Then
                subjcsitemway.colInterMtj = FilterIntersectElement(curEle, colMtj, True)
                subjcsitemway.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            '垫梁
            If (arrRule.Contains(JcsRule.ElemTypeCrab1Rule) OrElse arrRule.Contains(JcsRule.DlctAddRule)) Then
                ' The two cushion sources here are the colDLCT1 and colDLCT2 fields, and both are
                ' filtered against curEle.
                subjcsitemway.colInterDLJC1 = FilterIntersectElement(curEle, colDLCT1, True)
                subjcsitemway.colInterDLJC2 = FilterIntersectElement(curEle, colDLCT2, True)
            End If
            '扶壁柱
            If (arrRule.Contains(JcsRule.FbzRuleName)) Then
                subjcsitemway.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If
            '模板
            If (arrRule.Contains(JcsRule.JsjRuleName1)) Then
                subjcsitemway.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            ' 集水坑
            If (arrRule.Contains(JcsRule.JSKRuleName)) Then
                subjcsitemway.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If
            '砖基础 
            If (arrRule.Contains(JcsRule.ZJCRuleName) OrElse arrRule.Contains(JcsRule.FTXCRuleName)) Then
                subjcsitemway.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            '扣减的框架柱
            If arrRule.Contains(JcsRule.KjzRuleName) Then subjcsitemway.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            '扣减的柱子
            If (arrRule.Contains(JcsRule.QzRuleName)) Then subjcsitemway.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            '与其他构件相交
            '与梁相交
            If (arrRule.Contains(JcsRule.GirderRuleName)) Then
                subjcsitemway.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If
            '垂梁80311
            If (arrRule.Contains(JcsRule.LLRuleName)) Then
                subjcsitemway.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If
            '块料圈梁
            If (arrRule.Contains(JcsRule.TQRuleName)) Then
                subjcsitemway.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If
            '小型构件
            If (arrRule.Contains(JcsRule.SmallCompRuleName)) Then
                subjcsitemway.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If
            '垫层
            If (arrRule.Contains(JcsRule.DvedRuleName)) Then
                subjcsitemway.colInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
            '找平层
            If (arrRule.Contains(JcsRule.ZlcRuleName)) Then
                subjcsitemway.colInterZM = FilterIntersectElement(curEle, colZM1, True)
            End If

        End If
        ' Returns one area per deduction category, which the formula and the subtraction below
        ' read in matching order.
        Dim subDljcRes As VolumeModuleInfo = GetIndependentFoundationCoverArea(dljcSolid, dljcModuleFaceArr, subjcsitemway, geometryrelation, countItem)
        '规范模式
        If stander Then

            ' Stays 0 without a plan graphic, which makes the base area 0.
            Dim dljcFormArea As Double = 0
            If Me.CurGraphy IsNot Nothing Then
                dljcFormArea = CurGraphy.CalcLen()
            End If
            ' Standard mode uses outline length times height. For example, CalcLen 8000 mm with
            ' Height 300 gives 8 × 0.3 = 2.4 m². The formula is assigned here, while the other
            ' branch appends to it.
            calcResult.formula = "长" & CTDbl(dljcFormArea / 1000) & _
                   "*高" & CTDbl(Me.Height / 1000)
            calcResult.result = dljcFormArea / 1000 * Me.Height / 1000
        Else
            Dim dljcModuleArea As Double = 0
            '垫梁垫层
            If (dljcModuleFaceArr IsNot Nothing AndAlso dljcModuleFaceArr.Size > 0) Then
                For Each curFace As Autodesk.Revit.DB.Face In dljcModuleFaceArr
                    ' Face areas are in square feet, so FootToM is applied twice to get square
                    ' metres.
                    dljcModuleArea += curFace.Area * FootToM * FootToM
                Next
                ' The formula is appended with a leading plus, which can leave a leading "+" when
                ' the formula was empty.
                calcResult.formula += "+底面积" & CTDbl(dljcModuleArea)
                calcResult.result = dljcModuleArea
            End If

        End If
        calcResult.formula += "-截面柱子工程量" & CTDbl(subDljcRes.interZJModule) & _
        "-(截面墙梁垫层)" & CTDbl(subDljcRes.interMtjModule) & _
        "-(截面垫梁垫层)" & CTDbl(subDljcRes.interDlctModule) & _
        "-(截面扶壁柱)" & CTDbl(subDljcRes.interZDModule) & _
        "-(截面集水坑)" & CTDbl(subDljcRes.interJsjModule) & _
        "-(截面集水坑)" & CTDbl(subDljcRes.interJCLModule) & _
        "-(截面砖基础)" & CTDbl(subDljcRes.interTXJCModule) & _
        "-(截面扣减块)" & CTDbl(subDljcRes.interKJZModule) & _
        "-(截面扣减块)" & CTDbl(subDljcRes.interQZModule) & _
        "-(截面扣减块)" & CTDbl(subDljcRes.interGirderModule) & _
        "-(截面扣减块)" & CTDbl(subDljcRes.interLLModule) & _
        "-(截面扣减块)" & CTDbl(subDljcRes.interTQModule) & _
        "-(截面扣减块)" & CTDbl(subDljcRes.interXJBModule) & _
        "-(截面垫层)" & CTDbl(subDljcRes.interDcModule) & _
        "-(面找平层)" & CTDbl(subDljcRes.interZMModule)

        ' Unlike CalcDljcVol, the area is not clamped, so large deductions can leave a negative
        ' result.
        calcResult.result -= (subDljcRes.interZJModule + subDljcRes.interMtjModule + subDljcRes.interDlctModule + subDljcRes.interZDModule + _
                              subDljcRes.interJsjModule + subDljcRes.interJCLModule + subDljcRes.interTXJCModule + subDljcRes.interKJZModule + _
                              subDljcRes.interQZModule + subDljcRes.interGirderModule + subDljcRes.interLLModule + subDljcRes.interTQModule + _
                              subDljcRes.interXJBModule + subDljcRes.interDcModule + subDljcRes.interZMModule)

        '获取砌体扣减信息
        GetDedectionsCheckContent(dljcModuleFaceArr, geometryrelation, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' 垫梁垫层面积模式(单独一个,不考虑自己扣自己T型合并)
    ''' </summary>
    ''' <param name="colCurZmElem"></param>
    ''' <param name="zmSolid"></param>
    ''' <param name="zmHeight"></param>
    ''' <param name="zPly"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="colIntersectZM"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="countItem">工程量输出项目名称信息(土石方运输费)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcDljcZmVol(ByVal colCurZmElem As Collection, ByVal zmSolid As Solid, ByVal zmHeight As Double, _
                                   ByVal zPly As Double, ByVal arrRule As ArrayList, _
                                   ByVal colIntersectZM As Collection, ByRef calcResult As CalcResult, _
                                   ByVal countItem As String) As Double
        ' Passed to GetDCAndZMSubVol and not read again in this method.
        Dim interCheckFoundationModules As New Collection
        Dim fInterElem As FoundationInterElem = Nothing
        ' Without rules, fInterElem stays Nothing, and GetDCAndZMSubVol receives Nothing for every
        ' category.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            fInterElem = New FoundationInterElem '基础分部件entity
            '墙相交
            If (arrRule.Contains(JcsRule.MtjDlctRule)) Then
                ' Intersections are tested against the whole colCurZmElem group rather than
                ' curEle, so the group counts as a single shape.
                fInterElem.colInterMtj = FilterZMIntersectElement(colCurZmElem, colMtj)
                fInterElem.colInterSlabEdge = FilterZMIntersectElement(colCurZmElem, colSlabEdge)
            End If
            '垫梁
            If (arrRule.Contains(JcsRule.ElemTypeCrab1Rule) OrElse arrRule.Contains(JcsRule.DlctAddRule)) Then
                ' Only colDLJC is used for cushions here. The colDLCT1 and colDLCT2 fields are not
                ' consulted.
                fInterElem.colInterDLJC = FilterZMIntersectElement(colCurZmElem, colDLJC)
            End If
            '扶壁柱
            If (arrRule.Contains(JcsRule.FbzRuleName)) Then
                fInterElem.colInterZD = FilterZMIntersectElement(colCurZmElem, colZD)
            End If
            '模板
            If (arrRule.Contains(JcsRule.JsjRuleName1)) Then
                fInterElem.colInterJSJ = FilterZMIntersectElement(colCurZmElem, colJSJ)
            End If
            '集水坑
            If (arrRule.Contains(JcsRule.JSKRuleName)) Then
                fInterElem.colInterJCL = FilterZMIntersectElement(colCurZmElem, colJCL)
            End If
            '砖基础
            If arrRule.Contains(JcsRule.ZJCRuleName) OrElse arrRule.Contains(JcsRule.FTXCRuleName) Then
                fInterElem.colInterTXJC = FilterZMIntersectElement(colCurZmElem, colTXJC)
            End If
            '垫层
            If (arrRule.Contains(JcsRule.DvedRuleName)) Then
                fInterElem.colInterDC1 = FilterZMIntersectElement(colCurZmElem, colDc1)
            End If
            '找平层
            If (arrRule.Contains(JcsRule.ZlcRuleName)) Then
                ' The levelling-layer collection is taken exactly as the caller supplied it, with
                ' no further filtering.
                fInterElem.colInterZM1 = colIntersectZM
            End If
        End If

        Dim dcVolModule As VolumeModuleInfo
        dcVolModule = GetDCAndZMSubVol(zmSolid, fInterElem, interCheckFoundationModules, countItem)
        Dim zmVol As Double = 0
        ' zmVol starts at 0 and is read afterwards. The gross quantity therefore depends on
        ' GetZMFormula writing the combined area into it, alongside the formula text it returns.
        Dim zmFormula As String = GetZMFormula(colCurZmElem, zmVol)
        calcResult.formula = zmFormula & "*高" & CTDbl(zmHeight / 1000) & _
       "-(截面墙梁垫层)" & CTDbl(dcVolModule.interMtjVol) & _
       "-(截面垫梁垫层)" & CTDbl(dcVolModule.interDlctVol) & _
       "-(截面扶壁柱)" & CTDbl(dcVolModule.interZDVol) & _
       "-(截面集水坑)" & CTDbl(dcVolModule.interJsjVol) & _
       "-(截面集水坑)" & CTDbl(dcVolModule.interJCLVol) & _
       "-(截面砖基础)" & CTDbl(dcVolModule.interTXJCVol) & _
       "-(截面垫层)" & CTDbl(dcVolModule.interDcVol) & _
       "-(面找平层)" & CTDbl(dcVolModule.interZMVol)
        ' This treats zmVol as mm² and zmHeight as mm, so dividing by 1000 three times gives m³.
        ' For example, 4,000,000 mm² × 50 mm gives 0.2 m³ before deductions. There is no clamp at
        ' zero and no deduction report in this method.
        Dim zmResultVol As Double = (zmVol * zmHeight / 1000 / 1000 / 1000) - _
        (dcVolModule.interMtjVol + dcVolModule.interDlctVol + dcVolModule.interZDVol + dcVolModule.interJsjVol + dcVolModule.interJCLVol + dcVolModule.interTXJCVol + dcVolModule.interDcVol + dcVolModule.interZMVol)
        ' calcResult is passed ByRef, so the caller sees both the formula and this result.
        calcResult.result = zmResultVol
        Return zmResultVol
    End Function

#End Region

#End Region

#Region "构造属性"

#End Region

End Class
