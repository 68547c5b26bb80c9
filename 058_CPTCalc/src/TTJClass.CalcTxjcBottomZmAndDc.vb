' Computes quantities for a foundation cover element (独基盖板 in the code's own comments): bottom and
' side face areas, the volume of its stop-face parts, and the volume and area of its trench parts.
' Each Calc* routine follows the same path. Rules in arrRule pick which element categories are
' intersected with the current element or its sub-parts, and the filtered sets go into an
' intersect-element holder. A geometry helper then returns per-category deductions, and the result
' is the gross quantity minus their sum, with a readable formula string built alongside. The
' routines share class state such as curEle and the category collections colMtj, colZD and the
' rest. Calc checks the element, sets its center point and heights, gathers intersecting elements
' and then runs CalcTXJC.
Imports CadLib
Imports JSZP

Imports BaseControlLib
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Func
Imports ElevationLib
Imports RevitGeometryLib
Imports CptLib

Imports ProjectXmlAndImge
Imports JYZP
Imports ComponentProper

Imports TJReportData

Partial Public Class TTJClass
    Inherits BasicClass
    '计算独基盖板底面积
    Sub CalcTxjcBottomArea(txjcSolid As Solid, bottomBrushFace As Face, arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String)
        ' Each category set below is filled only when its rule is in arrRule. With Nothing or an
        ' empty arrRule no filtering runs, and the holder is passed on as freshly constructed.
        Dim txjcInterElem As New TXJCInterElem
        ' colAllDetection starts empty. The same instance goes to
        ' GetIndependentFoundationCoverArea and then to GetDedectionsCheckContent, so anything the
        ' first call records in it reaches the check content.
        Dim colAllDetection As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOZJ) Then
                txjcInterElem.colInterZJ = FilterIntersectElement(curEle, colZJ, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOMTEJIN) Then
                ' The MTEJIN rule pulls in two categories at once: both colMtj and colSlabEdge are
                ' intersected with curEle.
                txjcInterElem.colInterMtj = FilterIntersectElement(curEle, colMtj, True)
                txjcInterElem.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            ' Either of the two DLJC rules fills the same colInterDLJC set, so having both in
            ' arrRule still filters only once.
            If arrRule.Contains(IFC_Item.TXJCDTJ_TODLJC) OrElse arrRule.Contains(IFC_Item.TXJCDTJ_TODLJCRING) Then
                txjcInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOZD) Then
                txjcInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOJSJ) Then
                txjcInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOJCL) Then
                txjcInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOKJZ) Then
                txjcInterElem.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOQZ) Then
                txjcInterElem.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOLL) Then
                txjcInterElem.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOLL2) Then
                txjcInterElem.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOTQ) Then
                txjcInterElem.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOXJB) Then
                txjcInterElem.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If
            ' Either TXJC rule fills both colInterTXJC1 and colInterTXJC2, each from its own
            ' source collection.
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOTXJC1) OrElse arrRule.Contains(IFC_Item.TXJCDTJ_TOQTTXJC) Then
                txjcInterElem.colInterTXJC1 = FilterIntersectElement(curEle, colTXJC1, True)
                txjcInterElem.colInterTXJC2 = FilterIntersectElement(curEle, colTXJC2, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TODC) Then
                txjcInterElem.colInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
        End If
        Dim brushBottomArea As Double = 0
        If bottomBrushFace IsNot Nothing Then
            ' Face.Area is in square feet (Revit internal units), and multiplying by 0.3048 twice
            ' gives square metres, e.g. 10 ft² × 0.0929 ≈ 0.929 m². A Nothing face leaves the
            ' gross area at 0.
            brushBottomArea = bottomBrushFace.Area * 0.3048 * 0.3048
        End If
        Dim faceArr As New FaceArray
        ' The single bottom face is wrapped in a FaceArray because the deduction helper and the
        ' check routine both take a face list, the same shape CalcTxjcZmArea passes for side
        ' faces.
        faceArr.Append(bottomBrushFace)
        Dim moduleVol As VolumeModuleInfo = GetIndependentFoundationCoverArea(txjcSolid, faceArr, txjcInterElem, colAllDetection, countItem)
        ' The formula lists the gross area and then each category deduction under its Chinese
        ' label, in the same order as the subtraction below. Keep both in step when adding a
        ' category.
        calcResult.formula = "Area1≈" & CTDbl(brushBottomArea) & "锥角" & CTDbl(moduleVol.interZJModule) &
        "抹灰" & CTDbl(moduleVol.interMtjModule) & "挡水翻边" & CTDbl(moduleVol.interDlctModule) &
        "柱墩" & CTDbl(moduleVol.interZDModule) & "集水井" & CTDbl(moduleVol.interJsjModule) &
        "集测孔" & CTDbl(moduleVol.interJCLModule) & "筒芯胶筒" & CTDbl(moduleVol.interTXJCModule) &
        "块状物" & CTDbl(moduleVol.interKJZModule) & "嵌柱" & CTDbl(moduleVol.interQZModule) &
        "梁" & CTDbl(moduleVol.interGirderModule) & "楼梯" & CTDbl(moduleVol.interLLModule) &
        "透气帽" & CTDbl(moduleVol.interTQModule) & "下降板" & CTDbl(moduleVol.interXJBModule) &
        "地沟" & CTDbl(moduleVol.interDcModule) & "止面" & CTDbl(moduleVol.interZMModule)
        ' Net area is the gross bottom area minus all fifteen module deductions. For example, 4.0
        ' m² with a 0.5 m² column-pier (柱墩) deduction and the rest 0 gives 3.5 m².
        calcResult.result = brushBottomArea -
                            (moduleVol.interZJModule + moduleVol.interMtjModule + moduleVol.interDlctModule + moduleVol.interZDModule +
                             moduleVol.interJsjModule + moduleVol.interJCLModule + moduleVol.interTXJCModule + moduleVol.interKJZModule + moduleVol.interQZModule +
                             moduleVol.interGirderModule + moduleVol.interLLModule + moduleVol.interTQModule + moduleVol.interXJBModule + moduleVol.interDcModule + moduleVol.interZMModule)

        GetDedectionsCheckContent(faceArr, colAllDetection, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    '计算独基盖板立面面积
    '------------------
    'txjcModuleFaceArr：独基盖板立面面列表
    '------------------
    Sub CalcTxjcZmArea(txjcSolid As Solid, txjcModuleFaceArr As FaceArray, brushArea As Double, arrRule As ArrayList, colIntersectZM As Collection, ByRef calcResult As CalcResult, countItem As String)
        Dim txjcInterElem As New TXJCInterElem
        Dim colAllDetection As New Collection

        ' This routine covers fewer categories than the bottom area: ZJ, KJZ, QZ, girder, LL, TQ
        ' and XJB are neither filtered nor subtracted here.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOMTEJIN) Then
                txjcInterElem.colInterMtj = FilterIntersectElement(curEle, colMtj, True)
                txjcInterElem.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TODLJC) OrElse arrRule.Contains(IFC_Item.TXJCDTJ_TODLJCRING) Then
                txjcInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOZD) Then
                txjcInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOJSJ) Then '集水井
                txjcInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOJCL) Then
                txjcInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If

            If arrRule.Contains(IFC_Item.TXJCDTJ_TOTXJC1) OrElse arrRule.Contains(IFC_Item.TXJCDTJ_TOQTTXJC) Then
                txjcInterElem.colInterTXJC1 = FilterIntersectElement(curEle, colTXJC1, True)
                txjcInterElem.colInterTXJC2 = FilterIntersectElement(curEle, colTXJC2, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TODC) Then
                txjcInterElem.colInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOZM) Then
                ' ZM intersections are not filtered against curEle; the caller's colIntersectZM is
                ' stored as given.
                txjcInterElem.colInterZM = colIntersectZM
            End If
        End If
        ' The side faces in txjcModuleFaceArr are what the deductions are measured on. The gross
        ' brushArea comes in as a parameter and is used without unit conversion, unlike the bottom
        ' face area.
        Dim moduleVol As VolumeModuleInfo = GetIndependentFoundationCoverArea(txjcSolid, txjcModuleFaceArr, txjcInterElem, colAllDetection, countItem)
        calcResult.formula = "Area2≈" & CTDbl(brushArea) &
        "抹灰" & CTDbl(moduleVol.interMtjModule) & "挡水翻边" & CTDbl(moduleVol.interDlctModule) &
        "柱墩" & CTDbl(moduleVol.interZDModule) & "集水井" & CTDbl(moduleVol.interJsjModule) &
        "集测孔" & CTDbl(moduleVol.interJCLModule) & "筒芯胶筒" & CTDbl(moduleVol.interTXJCModule) &
        "地沟" & CTDbl(moduleVol.interDcModule) & "止面" & CTDbl(moduleVol.interZMModule)

        ' Eight deductions are subtracted, matching the eight labels in the formula above.
        calcResult.result = brushArea - (moduleVol.interMtjModule + moduleVol.interDlctModule + moduleVol.interZDModule +
                             moduleVol.interJsjModule + moduleVol.interJCLModule + moduleVol.interTXJCModule +
                             moduleVol.interDcModule + moduleVol.interZMModule)

        GetDedectionsCheckContent(txjcModuleFaceArr, colAllDetection, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    '计算独基盖板止面
    '------------------
    'colCurZmElem: 保存止面部件的集合
    'zmHeight：止面按模计算时的高度，直接计算时传入0
    '------------------
    Sub CalcTxjcZmVol(colCurZmElem As Collection, zmSolid As Solid, zmHeight As Double, arrRule As ArrayList, colIntersectZM As Collection, ByRef calcResult As CalcResult, countItem As String)
        ' Unlike the area routines, the holder stays Nothing when arrRule is Nothing or empty, and
        ' that Nothing is what GetDCAndZMSubVol receives.
        Dim oFoundationInterElem As FoundationInterElem = Nothing
        Dim colAllDetection As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            oFoundationInterElem = New FoundationInterElem
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOMTEJIN) Then
                ' Intersections here are taken against the stop-face parts in colCurZmElem rather
                ' than against curEle.
                oFoundationInterElem.colInterMtj = FilterZMIntersectElement(colCurZmElem, colMtj)
                oFoundationInterElem.colInterSlabEdge = FilterZMIntersectElement(colCurZmElem, colSlabEdge)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TODLJC) OrElse arrRule.Contains(IFC_Item.TXJCDTJ_TODLJCRING) Then
                oFoundationInterElem.colInterDLJC = FilterZMIntersectElement(colCurZmElem, colDLJC)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOZD) Then
                oFoundationInterElem.colInterZD = FilterZMIntersectElement(colCurZmElem, colZD)
            End If 'JSJ
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOJSJ) Then
                oFoundationInterElem.colInterJSJ = FilterZMIntersectElement(colCurZmElem, colJSJ)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOJCL) Then
                oFoundationInterElem.colInterJCL = FilterZMIntersectElement(colCurZmElem, colJCL)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOTXJC1) OrElse arrRule.Contains(IFC_Item.TXJCDTJ_TOQTTXJC) Then
                ' Both TXJC rules draw from the single colTXJC collection into colInterTXJC.
                oFoundationInterElem.colInterTXJC = FilterZMIntersectElement(colCurZmElem, colTXJC)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TODC) Then
                oFoundationInterElem.colInterDC1 = FilterZMIntersectElement(colCurZmElem, colDc1)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOZM) Then
                oFoundationInterElem.colInterZM1 = colIntersectZM
            End If
        End If
        Dim moduleVol As VolumeModuleInfo = GetDCAndZMSubVol(zmSolid, oFoundationInterElem, colAllDetection, countItem)
        Dim zmArea As Double = 0
        ' zmArea starts at 0 and is passed into GetZMFormula, and the volume below uses whatever
        ' value it holds after that call.
        Dim zmFormula As String = GetZMFormula(colCurZmElem, zmArea)
        ' zmHeight is in millimetres, so dividing by 1000 shows it in metres after the L label.
        calcResult.formula = zmFormula & ".L≈" & CTDbl(zmHeight / 1000) &
        "抹灰" & CTDbl(moduleVol.interMtjVol) & "挡水翻边" & CTDbl(moduleVol.interDlctVol) &
        "柱墩" & CTDbl(moduleVol.interZDVol) & "集水井" & CTDbl(moduleVol.interJsjVol) &
        "集测孔" & CTDbl(moduleVol.interJCLVol) & "筒芯胶筒" & CTDbl(moduleVol.interTXJCVol) & "地沟" & CTDbl(moduleVol.interDcVol) & "止面" & CTDbl(moduleVol.interZMVol)
        ' Gross volume turns mm² × mm into m³ by dividing by 1000 three times: 2,000,000 mm² × 300
        ' mm / 1e9 = 0.6 m³. With zmHeight 0 the gross term is 0 and only the negated deductions
        ' remain.
        calcResult.result = zmArea * zmHeight / 1000 / 1000 / 1000 -
                            (moduleVol.interMtjVol + moduleVol.interDlctVol + moduleVol.interZDVol + moduleVol.interJsjVol + moduleVol.interJCLVol + moduleVol.interTXJCVol + moduleVol.interDcVol + moduleVol.interZMVol)

        ' This call to the check routine takes the solid rather than a face list.
        GetDedectionsCheckContent(zmSolid, colAllDetection, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    '计算筒芯胶筒的地沟
    Sub CalcTxjcDcVol(colCurDcElem As Collection, txjcDcSolid As Solid, dcArea As Double, dcPly As Double, arrRule As ArrayList,
                      colInterDc As Collection, ByRef calcResult As CalcResult, countItem As String)
        Dim txjcInterElem As FoundationInterElem = Nothing
        Dim colAllDetection As New Collection

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            txjcInterElem = New FoundationInterElem
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOMTEJIN) Then
                txjcInterElem.colInterMtj = FilterZMIntersectElement(colCurDcElem, colMtj)
                ' Slab edges go to AddTwoCollection together with the filtered colInterMtj instead
                ' of being stored in colInterSlabEdge, and colSlabEdge is not filtered against
                ' colCurDcElem first.
                AddTwoCollection(Nothing, colSlabEdge, txjcInterElem.colInterMtj)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TODLJC) OrElse arrRule.Contains(IFC_Item.TXJCDTJ_TODLJCRING) Then
                txjcInterElem.colInterDLJC = FilterZMIntersectElement(colCurDcElem, colDLJC)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOZD) Then
                txjcInterElem.colInterZD = FilterZMIntersectElement(colCurDcElem, colZD)
            End If 'JSJ
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOJSJ) Then
                txjcInterElem.colInterJSJ = FilterZMIntersectElement(colCurDcElem, colJSJ)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOJCL) Then
                txjcInterElem.colInterJCL = FilterZMIntersectElement(colCurDcElem, colJCL)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOTXJC1) OrElse arrRule.Contains(IFC_Item.TXJCDTJ_TOQTTXJC) Then
                txjcInterElem.colInterTXJC = FilterZMIntersectElement(colCurDcElem, colTXJC)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TODC) Then
                ' The trench source here is the colInterDc parameter, not the class collection
                ' colDc1 used by the other routines.
                txjcInterElem.colInterDC1 = FilterZMIntersectElement(colCurDcElem, colInterDc)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOZM) Then
                ' ZM intersections are filtered from colZM1 against the trench parts, whereas the
                ' stop-face routines take them straight from a parameter.
                txjcInterElem.colInterZM1 = FilterZMIntersectElement(colCurDcElem, colZM1)
            End If
        End If
        Dim moduleVol As VolumeModuleInfo = GetDCAndZMSubVol(txjcDcSolid, txjcInterElem, colAllDetection, countItem)

        calcResult.formula = "Area3≈" & CTDbl(dcArea / 1000 / 1000) & ".H≈" & CTDbl(dcPly / 1000) & "锥角" & CTDbl(moduleVol.interZJVol) &
        "抹灰" & CTDbl(moduleVol.interMtjVol) & "挡水翻边" & CTDbl(moduleVol.interDlctVol) &
        "柱墩" & CTDbl(moduleVol.interZDVol) & "集水井" & CTDbl(moduleVol.interJsjVol) &
        "集测孔" & CTDbl(moduleVol.interJCLVol) & "筒芯胶筒" & CTDbl(moduleVol.interTXJCVol) & "地沟" & CTDbl(moduleVol.interDcVol) & "止面" & CTDbl(moduleVol.interZMVol)
        ' dcArea in mm² and dcPly in mm are converted to m² and m before multiplying: 500,000 mm²
        ' gives 0.5 m², 200 mm gives 0.2 m, for a gross 0.1 m³. Nine deductions, including the ZJ
        ' volume, are then subtracted.
        calcResult.result = dcArea / 1000 / 1000 * dcPly / 1000 -
                            (moduleVol.interZJVol + moduleVol.interMtjVol + moduleVol.interDlctVol + moduleVol.interZDVol + moduleVol.interJsjVol + moduleVol.interJCLVol + moduleVol.interTXJCVol + moduleVol.interDcVol + moduleVol.interZMVol)

        GetDedectionsCheckContent(txjcDcSolid, colAllDetection, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    '计算筒芯胶筒的地沟
    Sub CalcTxjcDcArea(colCurDcElem As Collection, dcModuleSolid As Solid, txjcDcModuleFaceArr As FaceArray, dcModuleLen As Double, dcPly As Double, arrRule As ArrayList,
                       ByRef calcResult As CalcResult, countItem As String)
        Dim txjcInterElem As FoundationInterElem = Nothing
        Dim colAllDetection As Collection = New Collection

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            txjcInterElem = New FoundationInterElem
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOMTEJIN) Then
                txjcInterElem.colInterMtj = FilterZMIntersectElement(colCurDcElem, colMtj)
                txjcInterElem.colInterSlabEdge = FilterZMIntersectElement(colCurDcElem, colSlabEdge)

            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TODLJC) OrElse arrRule.Contains(IFC_Item.TXJCDTJ_TODLJCRING) Then
                txjcInterElem.colInterDLJC = FilterZMIntersectElement(colCurDcElem, colDLJC)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOZD) Then
                txjcInterElem.colInterZD = FilterZMIntersectElement(colCurDcElem, colZD)
            End If
            '集水井
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOJSJ) Then
                txjcInterElem.colInterJSJ = FilterZMIntersectElement(colCurDcElem, colJSJ)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOJCL) Then
                txjcInterElem.colInterJCL = FilterZMIntersectElement(colCurDcElem, colJCL)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOTXJC1) OrElse arrRule.Contains(IFC_Item.TXJCDTJ_TOQTTXJC) Then
                txjcInterElem.colInterTXJC = FilterZMIntersectElement(colCurDcElem, colTXJC)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TODC) Then
                txjcInterElem.colInterDC1 = FilterZMIntersectElement(colCurDcElem, colDc1)
            End If
            If arrRule.Contains(IFC_Item.TXJCDTJ_TOZM) Then
                txjcInterElem.colInterZM1 = FilterZMIntersectElement(colCurDcElem, colZM1)
            End If
        End If
        ' Deductions are computed before the branch, so both ways of finding the gross area
        ' subtract the same values.
        Dim moduleVol As VolumeModuleInfo = GetDCIntersectModule(dcModuleSolid, txjcDcModuleFaceArr, txjcInterElem, colAllDetection, countItem)
        ' A single trench part is taken as length × thickness, e.g. 4000 mm × 250 mm → 4 × 0.25 =
        ' 1.0 m². With any other count, including 0, the module face areas are summed instead.
        If colCurDcElem.Count = 1 Then
            calcResult.formula = "L≈" & CTDbl(dcModuleLen / 1000) & ".H≈" & CTDbl(dcPly / 1000)
            calcResult.result = dcModuleLen / 1000 * dcPly / 1000
        Else
            Dim dcArea As Double = 0
            If txjcDcModuleFaceArr IsNot Nothing AndAlso txjcDcModuleFaceArr.Size > 0 Then
                For Each oFace As Face In txjcDcModuleFaceArr
                    ' Face areas are in square feet and are converted to m² as in
                    ' CalcTxjcBottomArea. A Nothing or empty face array leaves dcArea at 0.
                    dcArea += oFace.Area * 0.3048 * 0.3048
                Next
            End If
            calcResult.formula = "Area3≈" & CTDbl(dcArea)
            calcResult.result = dcArea
        End If
        ' Deduction labels are appended with &= so they follow whichever gross formula the branch
        ' above wrote.
        calcResult.formula &= "锥角" & CTDbl(moduleVol.interZJModule) &
        "抹灰" & CTDbl(moduleVol.interMtjModule) & "挡水翻边" & CTDbl(moduleVol.interDlctModule) &
        "柱墩" & CTDbl(moduleVol.interZDModule) & "集水井" & CTDbl(moduleVol.interJsjModule) &
        "集测孔" & CTDbl(moduleVol.interJCLModule) & "筒芯胶筒" & CTDbl(moduleVol.interTXJCModule) &
        "地沟" & CTDbl(moduleVol.interDcModule) & "止面" & CTDbl(moduleVol.interZMModule)
        ' Subtracts from whichever gross value the branch set, keeping the same nine terms as the
        ' labels.
        calcResult.result -=
                            (moduleVol.interZJModule + moduleVol.interMtjModule + moduleVol.interDlctModule + moduleVol.interZDModule + moduleVol.interJsjModule + moduleVol.interJCLModule + moduleVol.interTXJCModule + moduleVol.interDcModule + moduleVol.interZMModule)

        GetDedectionsCheckContent(txjcDcModuleFaceArr, colAllDetection, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    Public Overrides Sub Calc()
        '检查图元是否存在错误
        If ClassifyError(curEle, curValue.cptClass) Then

            ' When ClassifyError reports a problem, the element gets no position, heights or
            ' quantities from this call.
            Exit Sub
        End If
        SetPosValue(True)
        Dim oBeg As PointDouble, oEnd As PointDouble
        CurGraphy.GetBegEndPoint(oBeg, oEnd)
        ' CType from Double to Integer rounds halves to the nearest even integer. So begin X 3 and
        ' end X 6 give 4.5, and CenPt.X becomes 4.
        CenPt.X = CType(((oBeg.X + oEnd.X) / 2), Integer)
        CenPt.Y = CType(((oBeg.Y + oEnd.Y) / 2), Integer)
        ' The class fields upHeight and downheight are passed to GetDLCTUpDownHeight along with
        ' the document, application and element.
        ElevationLib.MemoryProperDataClass.GetDLCTUpDownHeight(PubModule.m_doc, PubModule.m_app, curEle, upHeight, downheight)
        ' Setup runs in a fixed order: intersecting components are initialised and the element's
        ' intersecting elements are gathered before CalcTXJC computes the quantities.
        InitIntersectComponent()
        GetAllTXJCInterElems(curEle.Document, curEle)
        CalcTXJC()
    End Sub
End Class
