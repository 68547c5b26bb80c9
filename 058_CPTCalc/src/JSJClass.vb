' Computes net quantities for one component by deducting its overlaps with neighbouring elements:
' a net volume, a net area taken either from perimeter times height or from a projected area, and
' a net volume for a related set of elements. Each calculation follows the same path. The rule
' list picks which neighbour kinds count, and each picked kind is narrowed to members that
' intersect the current element, using curEle and the col* collections held by the class. A helper
' then measures each overlap, and the result is the gross figure minus every overlap. A matching
' formula string and deduction check content are written into the ByRef CalcResult.
Imports System
Imports ElevationLib
Imports GraphicsMathLib
Imports CptLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BaseControlLib.SeparatorDealControl
Imports CommonLib
Imports ReportCommonLib
Imports TJReportData
Imports DevExpress.Data

Partial Public Class JSJClass
    Inherits BasicClass
    Public Shared MFno As Integer = 827
    Dim holeUp As Double = 0
    Dim holeDown As Double = 0
    ''' <summary>
    ''' Shared by every instance, so the list is built once per class and any change is seen by all
    ''' callers.
    ''' </summary>
    Public Shared NeedSubClassNames() As String =
     {ComponentClassType.DLJC,
      ComponentClassType.DragCast,
      ComponentClassType.DragFloor,
      ComponentClassType.DragBasic,
      ComponentClassType.DragTrestle,
      ComponentClassType.JiaQiang,
      ComponentClassType.Mtj,
      ComponentClassType.MWQ,
      ComponentClassType.MWQZJ,
      ComponentClassType.MWQ_FJ,
      ComponentClassType.Slab,
      ComponentClassType.BasementSlab,
      ComponentClassType.SlabBottomZM,
      ComponentClassType.QZ,
      ComponentClassType.QZ_FJQZ,
      ComponentClassType.JSJ,
      ComponentClassType.JSJ_JY,
      ComponentClassType.JSJ_FJ,
      ComponentClassType.ZJ,
      ComponentClassType.ZJ_FJ,
      ComponentClassType.TXJC,
      ComponentClassType.TXJCZJ,
      ComponentClassType.KJZ,
      ComponentClassType.JCL,
      ComponentClassType.JCL_ZJ}
    Sub New()

    End Sub
    ''' <summary>
    ''' Returns its result only through calcResult: the gross volume vol, less the overlap volumes
    ''' that GetJSJSubVol measures for each neighbour kind enabled in arrRule.
    ''' </summary>
    Public Sub CalcJsjVol(jsjSolid As Solid, vol As Double, arrRule As ArrayList, colFilteredJSJ As Collection, ByRef calcResult As CalcResult, countItem As String)
        Dim curInterElem As New JSJInterElem
        Dim colNull As New Collection
        ' With a Nothing or empty rule list, curInterElem still exists but none of its collections
        ' are set, and it goes to GetJSJSubVol in that state.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(InterElemName.ZJ) Then
                curInterElem.ColInterZJ = FilterIntersectElement(curEle, colZJ, True)
            End If
            If arrRule.Contains(InterElemName.Mtj) Then
                curInterElem.ColInterMtj = FilterIntersectElement(curEle, colMtj, True)
                ' Slab-edge intersections are merged into the Mtj collection here, so they are
                ' deducted under the Mtj figure rather than separately. CalcJsjWCFS keeps them in
                ' their own collection.
                AddTwoCollection(Nothing, FilterIntersectElement(curEle, colSlabEdge, True), curInterElem.ColInterMtj)
            End If
            If arrRule.Contains(InterElemName.DLJC1) OrElse arrRule.Contains(InterElemName.DLJC2) Then
                curInterElem.ColInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            If arrRule.Contains(InterElemName.ZD1) Then
                '有垛截一面的整个截掉
                curInterElem.ColInterZD = FilterIntersectElement(curEle, colZD, True)
            End If
            If arrRule.Contains(InterElemName.JSJ) Then
                ' Uses the caller's already filtered collection instead of filtering a class
                ' collection against curEle, so the caller decides which overlapping elements of
                ' the same kind count.
                curInterElem.ColInterJSJ = colFilteredJSJ
            End If
            If arrRule.Contains(InterElemName.KJZ) Then
                curInterElem.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            End If

            If arrRule.Contains(InterElemName.QZ1) Then
                curInterElem.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            If arrRule.Contains(InterElemName.Girder) Then
                '有梁做截面
                curInterElem.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If
            If arrRule.Contains(InterElemName.LL) Then
                curInterElem.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If
            If arrRule.Contains(InterElemName.TQ) Then
                curInterElem.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If
            If arrRule.Contains(InterElemName.XJB) Then
                curInterElem.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If
            If arrRule.Contains(InterElemName.TXJC1) OrElse arrRule.Contains(InterElemName.TXJC2) Then
                curInterElem.ColInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
        End If

        ' The same colNull instance goes to GetJSJSubVol and later to GetDedectionsCheckContent,
        ' so anything the first call adds to it is visible to the second.
        Dim colSolid As VolumeModuleInfo = GetJSJSubVol(jsjSolid, curInterElem, colNull, countItem)

        ' The formula text lists the same twelve deductions that the next statement subtracts.
        ' When a deduction is added or removed, change both so the displayed formula keeps
        ' matching the number.
        calcResult.formula = "集水井体积" & CTDbl(vol) &
                             "-集水井与砖墙或构造柱CAD计算截面面积" & CTDbl(colSolid.interZJVol) &
                             "-集水井与满堂基础或独立基础CAD计算截面面积" & CTDbl(colSolid.interMtjVol) &
                             "-集水井与垫层或素混凝土CAD计算截面面积" & CTDbl(colSolid.interDlctVol) &
                             "-集水井与垛CAD计算截面面积" & CTDbl(colSolid.interZDVol) &
                             "-集水井与集水井重叠部分CAD计算截面面积" & CTDbl(colSolid.interJsjVol) &
                             "-与砼柱墩CAD计算截面面积" & CTDbl(colSolid.interKJZVol) &
                             "-与砼墙体CAD计算截面面积" & CTDbl(colSolid.interQZVol) &
                             "-与砼梁CAD计算截面面积" & CTDbl(colSolid.interGirderVol) &
                             "-与梁垫CAD计算截面面积" & CTDbl(colSolid.interLLVol) &
                             "-与铁塔基础CAD计算截面面积" & CTDbl(colSolid.interTQVol) &
                             "-与线夹板CAD计算截面面积" & CTDbl(colSolid.interXJBVol) &
                             "-集水井与填芯井盖CAD计算截面面积" & CTDbl(colSolid.interTXJCVol)
        ' No lower bound is applied. For example, vol 5.0 with interZJVol 0.2, interMtjVol 0.3 and
        ' the rest 0 gives 4.5, but overlaps larger than vol would give a negative result.
        calcResult.result = vol - colSolid.interZJVol - colSolid.interMtjVol - colSolid.interDlctVol - colSolid.interZDVol - colSolid.interJsjVol - colSolid.interKJZVol - colSolid.interQZVol - colSolid.interGirderVol - colSolid.interLLVol - colSolid.interTQVol - colSolid.interXJBVol - colSolid.interTXJCVol
        ' Receives curEle, the element itself, whereas the other two methods pass the face array
        ' or the solid they measured.
        GetDedectionsCheckContent(curEle, colNull, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


    ''' <summary>
    ''' Builds an area result in calcResult. With isStandard it uses perimeter times height,
    ''' otherwise the supplied projected area. It then subtracts the overlap areas that
    ''' GetIndependentFoundationCoverArea returns for the kinds enabled in arrRule.
    ''' </summary>
    Public Sub CalcJsjWCFS(jsjSolid As Solid, jsjModuleFaceArr As FaceArray, jsjModuleArea As Double, isStandard As Boolean, perimeter As Double,
                              jsjHeight As Double, arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim curInterElem As New JSJInterElem
        Dim colNull As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(InterElemName.ZJ) Then
                curInterElem.ColInterZJ = FilterIntersectElement(curEle, colZJ, True)
            End If
            If arrRule.Contains(InterElemName.Mtj) Then
                curInterElem.ColInterMtj = FilterIntersectElement(curEle, colMtj, True)
                ' Slab edges are kept apart from the Mtj collection here, so the area helper
                ' receives them as their own set.
                curInterElem.ColInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            If arrRule.Contains(InterElemName.DLJC1) OrElse arrRule.Contains(InterElemName.DLJC2) Then
                curInterElem.ColInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            If arrRule.Contains(InterElemName.ZD1) Then
                '有垛截一面的整个截掉
                curInterElem.ColInterZD = FilterIntersectElement(curEle, colZD, True)
            End If
            If arrRule.Contains(InterElemName.JSJ) Then
                ' Both related collections are filtered against curEle and stored separately, so
                ' the helper receives overlaps from each.
                curInterElem.ColInterJSJ1 = FilterIntersectElement(curEle, colJSJ1, True)
                curInterElem.ColInterJSJ2 = FilterIntersectElement(curEle, colJSJ2, True)
            End If

            If arrRule.Contains(InterElemName.KJZ) Then
                '有砼柱墩做截面
                curInterElem.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            End If
            If arrRule.Contains(InterElemName.TXJC1) OrElse arrRule.Contains(InterElemName.TXJC2) Then
                curInterElem.ColInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            If arrRule.Contains(InterElemName.JCL) Then
                curInterElem.ColInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If

            If arrRule.Contains(InterElemName.QZ1) Then
                curInterElem.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            If arrRule.Contains(InterElemName.Girder) Then
                curInterElem.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If
            If arrRule.Contains(InterElemName.LL) Then
                curInterElem.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If
            If arrRule.Contains(InterElemName.TQ) Then
                curInterElem.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If
            If arrRule.Contains(InterElemName.XJB) Then
                curInterElem.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If

            If arrRule.Contains(InterElemName.DC) Then
                curInterElem.ColInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
            If arrRule.Contains(InterElemName.ZM) Then
                curInterElem.ColInterZM = FilterIntersectElement(curEle, colZM1, True)
            End If


            If arrRule.Contains(InterElemName.ZD1) Then
                '有垛截一面的整个截掉
                curInterElem.ColInterZD = colZD
            End If
        End If

        ' Measures overlaps against jsjModuleFaceArr as well as the solid, giving area figures
        ' (the *Module fields) rather than volumes.
        Dim colSolid As VolumeModuleInfo = GetIndependentFoundationCoverArea(jsjSolid, jsjModuleFaceArr, curInterElem, colNull, countItem)
        ' Inputs are divided by 1000 before multiplying. For example, perimeter 4000 and jsjHeight
        ' 1500 give 4 × 1.5 = 6, and the formula text shows the same divided values.
        If isStandard = True Then
            calcResult.formula = CTDbl(perimeter / 1000) & "×" & CTDbl(jsjHeight / 1000)
            calcResult.result = perimeter / 1000 * jsjHeight / 1000
        Else
            calcResult.formula = "集水井水平投影面面积" & CTDbl(jsjModuleArea)
            calcResult.result = jsjModuleArea
        End If

        ' Lists fifteen deductions. The subtraction below uses the same fifteen fields in a
        ' different order, which leaves the sum unchanged, so keep the two sets identical.
        calcResult.formula &= "-集水井与砖墙或构造柱CAD计算截面面积" & CTDbl(colSolid.interZJModule) &
                             "-集水井与满堂基础或独立基础CAD计算截面面积" & CTDbl(colSolid.interMtjModule) &
                             "-集水井与垫层或素混凝土CAD计算截面面积" & CTDbl(colSolid.interDlctModule) &
                             "-集水井与垛CAD计算截面面积" & CTDbl(colSolid.interZDModule) &
                             "-集水井与集水井重叠部分CAD计算截面面积" & CTDbl(colSolid.interJsjModule) &
                             "-集水井与检查井CAD计算截面面积" & CTDbl(colSolid.interJCLModule) &
                             "-集水井与填芯井盖CAD计算截面面积" & CTDbl(colSolid.interTXJCModule) &
                             "-与砼柱墩CAD计算截面面积" & CTDbl(colSolid.interKJZModule) &
                             "-与砼墙体CAD计算截面面积" & CTDbl(colSolid.interQZModule) &
                             "-与砼梁CAD计算截面面积" & CTDbl(colSolid.interGirderModule) &
                             "-与梁垫CAD计算截面面积" & CTDbl(colSolid.interLLModule) &
                             "-与铁塔基础CAD计算截面面积" & CTDbl(colSolid.interTQModule) &
                             "-与线夹板CAD计算截面面积" & CTDbl(colSolid.interXJBModule) &
                             "-与地槽CAD计算截面面积" & CTDbl(colSolid.interDcModule) &
                             "-与轴墩CAD计算截面面积" & CTDbl(colSolid.interZMModule)
        ' All deductions are summed first and then subtracted once from whichever gross figure the
        ' branch above chose.
        calcResult.result -= (colSolid.interZJModule + colSolid.interMtjModule + colSolid.interDlctModule + colSolid.interZDModule + colSolid.interKJZModule + colSolid.interQZModule + colSolid.interGirderModule + colSolid.interLLModule + colSolid.interTQModule + colSolid.interXJBModule + colSolid.interJsjModule + colSolid.interJCLModule + colSolid.interTXJCModule + colSolid.interDcModule + colSolid.interZMModule)
        ' Passes the face array, so the check content relates to the faces the areas were taken
        ' from.
        GetDedectionsCheckContent(jsjModuleFaceArr, colNull, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Computes a net volume for the elements in colCurZmElem. Intersections are found per element
    ''' collection instead of against curEle, and the gross figure comes from GetZMFormula in
    ''' standard mode or from the solid otherwise.
    ''' </summary>
    Public Sub CalcJsjZmVol(colCurZmElem As Collection, zmSolid As Solid, isStandard As Boolean, zmHeight As Double, arrRule As ArrayList, colIntersectZm As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Stays Nothing when no rules apply, so GetDCAndZMSubVol then receives Nothing rather than
        ' an empty holder, unlike the other two methods.
        Dim curInterElem As FoundationInterElem = Nothing
        Dim colNull As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            curInterElem = New FoundationInterElem
            If arrRule.Contains(InterElemName.Mtj) Then
                ' FilterZMIntersectElement tests the whole colCurZmElem collection against each
                ' class collection, rather than testing only curEle.
                curInterElem.colInterMtj = FilterZMIntersectElement(colCurZmElem, colMtj)
                curInterElem.colInterSlabEdge = FilterZMIntersectElement(colCurZmElem, colSlabEdge)
            End If
            If arrRule.Contains(InterElemName.DLJC1) OrElse arrRule.Contains(InterElemName.DLJC2) Then
                curInterElem.colInterDLJC = FilterZMIntersectElement(colCurZmElem, colDLJC)
            End If
            If arrRule.Contains(InterElemName.ZD1) Then
                '有垛截一面的整个截掉
                curInterElem.colInterZD = FilterZMIntersectElement(colCurZmElem, colZD)
            End If
            If arrRule.Contains(InterElemName.JSJ) Then
                curInterElem.colInterJSJ = FilterZMIntersectElement(colCurZmElem, colJSJ)
            End If
            If arrRule.Contains(InterElemName.JCL) Then
                curInterElem.colInterJCL = FilterZMIntersectElement(colCurZmElem, colJCL)
            End If
            If arrRule.Contains(InterElemName.TXJC1) OrElse arrRule.Contains(InterElemName.TXJC2) Then
                curInterElem.colInterTXJC = FilterZMIntersectElement(colCurZmElem, colTXJC)
            End If
            If arrRule.Contains(InterElemName.KJZ) Then
                '有砼柱墩做截面
                curInterElem.colInterKJZ = FilterZMIntersectElement(colCurZmElem, colKJZ)
            End If
            If arrRule.Contains(InterElemName.QZ1) Then
                curInterElem.colInterQZ = FilterZMIntersectElement(colCurZmElem, colQZ)
            End If
            If arrRule.Contains(InterElemName.Girder) Then
                curInterElem.colInterGirder = FilterZMIntersectElement(colCurZmElem, colGirder)
            End If
            If arrRule.Contains(InterElemName.LL) Then
                curInterElem.colInterLL = FilterZMIntersectElement(colCurZmElem, colLL)
            End If
            If arrRule.Contains(InterElemName.TQ) Then
                curInterElem.colInterTQ = FilterZMIntersectElement(colCurZmElem, colTQ)
            End If
            If arrRule.Contains(InterElemName.XJB) Then
                curInterElem.colInterXJB = FilterZMIntersectElement(colCurZmElem, colXJB)
            End If
            If arrRule.Contains(InterElemName.DC) Then
                curInterElem.colInterDC1 = FilterZMIntersectElement(colCurZmElem, colDc1)
            End If
            If arrRule.Contains(InterElemName.ZM) Then
                ' Uses the caller's prepared intersection set instead of filtering a class
                ' collection.
                curInterElem.colInterZM1 = colIntersectZm
            End If

        End If

        ' Returns overlap volumes, the *Vol fields, which are subtracted from the gross volume
        ' below.
        Dim colSolid As VolumeModuleInfo = GetDCAndZMSubVol(zmSolid, curInterElem, colNull, countItem)
        ' GetZMFormula fills zmArea by reference and returns the matching formula text. The
        ' product is divided by 1000 three times, so 2,000,000 × 1500 gives 2,000,000 × 1500 / 1e9
        ' = 3.
        If isStandard = True Then
            Dim zmArea As Double = 0
            Dim zmFormula As String = GetZMFormula(colCurZmElem, zmArea)
            calcResult.formula = zmFormula & "×" & CTDbl(zmHeight / 1000)
            calcResult.result = zmArea * zmHeight / 1000 / 1000 / 1000
        Else
            Dim zmArea As Double = 0
            If zmSolid IsNot Nothing Then
                ' Solid.Volume is in Revit internal units, cubic feet. Multiplying by 0.3048 three
                ' times converts it to cubic metres, and a Nothing solid leaves the gross volume
                ' at 0.
                zmArea = zmSolid.Volume * 0.3048 * 0.3048 * 0.3048
            End If
            calcResult.formula = "集水井体积" & CTDbl(zmArea)
            calcResult.result = zmArea
        End If

        ' Lists fourteen deductions, with no brick-wall term here. The subtraction below uses the
        ' same fourteen fields, so change both together.
        calcResult.formula &= "-集水井与满堂基础或独立基础CAD计算截面面积" & CTDbl(colSolid.interMtjVol) &
                             "-集水井与垫层或素混凝土CAD计算截面面积" & CTDbl(colSolid.interDlctVol) &
                             "-集水井与垛CAD计算截面面积" & CTDbl(colSolid.interZDVol) &
                             "-集水井与集水井重叠部分CAD计算截面面积" & CTDbl(colSolid.interJsjVol) &
                             "-集水井与检查井CAD计算截面面积" & CTDbl(colSolid.interJCLVol) &
                             "-集水井与填芯井盖CAD计算截面面积" & CTDbl(colSolid.interTXJCVol) &
                             "-与砼柱墩CAD计算截面面积" & CTDbl(colSolid.interKJZVol) &
                             "-与砼墙体CAD计算截面面积" & CTDbl(colSolid.interQZVol) &
                             "-与砼梁CAD计算截面面积" & CTDbl(colSolid.interGirderVol) &
                             "-与梁垫CAD计算截面面积" & CTDbl(colSolid.interLLVol) &
                             "-与铁塔基础CAD计算截面面积" & CTDbl(colSolid.interTQVol) &
                             "-与线夹板CAD计算截面面积" & CTDbl(colSolid.interXJBVol) &
                             "-与地槽CAD计算截面面积" & CTDbl(colSolid.interDcVol) &
                             "-与轴墩CAD计算截面面积" & CTDbl(colSolid.interZMVol)
        ' All overlap volumes are subtracted at once. No lower bound is applied, so a result can
        ' fall below zero if the overlaps exceed the gross volume.
        calcResult.result -= (colSolid.interMtjVol + colSolid.interDlctVol + colSolid.interZDVol + colSolid.interJsjVol + colSolid.interKJZVol + colSolid.interQZVol + colSolid.interGirderVol + colSolid.interLLVol + colSolid.interTQVol + colSolid.interXJBVol + colSolid.interJCLVol + colSolid.interTXJCVol + colSolid.interDcVol + colSolid.interZMVol)
        ' Passes zmSolid for the check content. The solid may be Nothing, since only the
        ' non-standard branch above tested it.
        GetDedectionsCheckContent(zmSolid, colNull, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
