' Computes quantities for a single foundation element. Calc returns early if ClassifyError rejects
' the element. Otherwise it sets the position and takes Height from the upper and lower limits. It
' then resets every candidate collection, gathers intersecting elements into those collections and
' calls CalcDLJC. The two calculation subs filter the candidate collections by the rule list into
' a DLJCInterElem and get the per-category deduction amounts from
' GetIndependentFoundationCoverArea. They then write a formula string and a matching number into
' the CalcResult. The override helpers pick intersecting template elements, layers and modules,
' order count items and set deduction flags.
Imports System.Math
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Creation.Document
Imports Autodesk.Revit.Creation.Application
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CptLib
Imports Autodesk.Revit.UI
Imports CADLib
Imports RevitGeometryLib
Imports RevitLib
Imports ElevationLib
Imports Autodesk.Revit.DB.Events

Partial Public Class DLCTClass
    Inherits BasicClass

    ''' <summary>
    ''' 计算基础高度
    ''' </summary>
    ''' <param name="dljcSolid"></param>
    ''' <param name="dljcModuleFaceArr"></param>
    ''' <param name="stander"></param>
    ''' <remarks></remarks>
    Public Sub CalcDljcQZJSJ(dljcSolid As Solid, dljcModuleFaceArr As FaceArray, stander As Boolean, arrRule As ArrayList, calcResult As CalcResult,
             countItem As String)
        ' Only the collections whose rule appears in arrRule are filled below; every other member
        ' keeps whatever a new DLJCInterElem starts with.
        Dim interElem As DLJCInterElem = New DLJCInterElem
        ' The same instance is handed to GetIndependentFoundationCoverArea and later to
        ' GetDedectionsCheckContent, so whatever the first call puts in it reaches the second.
        Dim interTfElem As Collection = New Collection

        ' When arrRule is Nothing or empty, no filtering runs and interElem goes to the deduction
        ' step exactly as constructed.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(GTO.CommonStr.GTOStr.ZJ) Then
                interElem.colInterZj = FilterIntersectElement(curEle, colZJ, True)
            End If
            ' The MTJ rule drives two filters, so slab-edge elements are only considered when MTJ
            ' deductions are requested.
            If arrRule.Contains(GTO.CommonStr.GTOStr.MTJ) Then
                interElem.colInterMtj = FilterIntersectElement(curEle, colMtj, True)
                interElem.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            ' Either of the two DLJC rules filters both colDLCT1 and colDLCT2, so both candidate
            ' sets are always filtered together.
            If arrRule.Contains(GTO.CommonStr.GTOStr.DLJC1) _
             OrElse arrRule.Contains(GTO.CommonStr.GTOStr.DLJC2) Then
                interElem.colInterDLJC1 = FilterIntersectElement(curEle, colDLCT1, True)
                interElem.colInterDLJC2 = FilterIntersectElement(curEle, colDLCT2, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.ZD) Then
                interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.JSJ) Then
                interElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.JCL) Then
                interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If
            ' Either TXJC rule selects the single colTXJC candidate set.
            If arrRule.Contains(GTO.CommonStr.GTOStr.TXJC_JCBT) _
             OrElse arrRule.Contains(GTO.CommonStr.GTOStr.TXJC_JCLX) Then
                interElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.DC) Then
                interElem.colInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.ZM) Then
                interElem.colInterZM = FilterIntersectElement(curEle, colZM1, True)
            End If
        End If

        ''计算体积扣减信息
        Dim volumeInfo As VolumeModuleInfo = GetIndependentFoundationCoverArea(dljcSolid, dljcModuleFaceArr, interElem, interTfElem, countItem)

        '计算体积
        Dim sArea As Double = 0
        ' With no CurGraphy, sArea stays 0, so the gross term is 0 and the result equals the
        ' negated sum of deductions.
        If Not CurGraphy Is Nothing Then
            sArea = CurGraphy.CalcLen()
        End If

        ' The labels and CTDbl values follow the same nine categories, in the same order, as the
        ' subtraction below, so the shown formula matches the stored number; a category with no
        ' intersection still appears with its value.
        calcResult.formula = GTO.CommonStr.GTOStr.CALC_SUMMARY & CTDbl(sArea / 1000) & GTO.CommonStr.GTOStr.MULTIPLY & CTDbl(Height / 1000) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_ZJLJ_VOLUME & CTDbl(volumeInfo.interZJModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_MTJLJ_VOLUME & CTDbl(volumeInfo.interMtjModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_DLJC_VOL & CTDbl(volumeInfo.interDlctModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_ZD_VOLUME & CTDbl(volumeInfo.interZDModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_JSJ_VOLUME & CTDbl(volumeInfo.interJsjModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.SUBTRACT_SOLID_JCL & CTDbl(volumeInfo.interJCLModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_TXJC_VOL & CTDbl(volumeInfo.interTXJCModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_DC_VOLUME & CTDbl(volumeInfo.interDcModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_ZM_VOLUME & CTDbl(volumeInfo.interZMModule)

        ' Gross term is sArea/1000 times Height/1000. For example, sArea 2000 and Height 500 give
        ' 2 × 0.5 = 1.0, and a single ZJ deduction of 0.1 makes the result 0.9.
        calcResult.result = sArea / 1000 * Height / 1000 _
                          - (volumeInfo.interZJModule + volumeInfo.interMtjModule + volumeInfo.interDlctModule _
                          + volumeInfo.interZDModule + volumeInfo.interJsjModule + volumeInfo.interJCLModule _
                          + volumeInfo.interTXJCModule + volumeInfo.interDcModule + volumeInfo.interZMModule)

        ' Runs after formula and result are set, with the same face array and interTfElem that fed
        ' the deduction step.
        GetDedectionsCheckContent(dljcModuleFaceArr, interTfElem, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' 计算底面面积
    ''' </summary>
    ''' <param name="dljcSolid">独立基础solid</param>
    ''' <param name="bottomFaceArr">底面面集合</param>
    ''' <param name="areaFormula">计算面积的公式</param>
    ''' <param name="area">面积大小</param>
    ''' <param name="arrRule">扣减规则列表</param>
    ''' <remarks></remarks>
    Public Sub CalcDljcBottomArea(dljcSolid As Solid, bottomFaceArr As FaceArray, areaFormula As String, area As Double, arrRule As ArrayList, ByRef calcResult As CalcResult,
             countItem As String)
        '计算体积扣减信息
        Dim interTFInfo As Collection = New Collection
        ' Same filtering as the volume calculation, plus KJZ, QZ, girder, LL, TQ and XJB
        ' categories, giving fifteen possible deduction terms.
        Dim interElem As DLJCInterElem = New DLJCInterElem
        ' An empty or Nothing rule list skips all filters, leaving only the caller's area in the
        ' result.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(GTO.CommonStr.GTOStr.ZJ) Then
                interElem.colInterZj = FilterIntersectElement(curEle, colZJ, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.MTJ) Then
                interElem.colInterMtj = FilterIntersectElement(curEle, colMtj, True)
                interElem.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.DLJC1) _
             OrElse arrRule.Contains(GTO.CommonStr.GTOStr.DLJC2) Then
                interElem.colInterDLJC1 = FilterIntersectElement(curEle, colDLCT1, True)
                interElem.colInterDLJC2 = FilterIntersectElement(curEle, colDLCT2, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.ZD) Then
                interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.JSJ) Then
                interElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.JCL) Then
                interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.TXJC_JCBT) _
             OrElse arrRule.Contains(GTO.CommonStr.GTOStr.TXJC_JCLX) Then
                interElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If

            If arrRule.Contains(GTO.CommonStr.GTOStr.KJZ) Then
                interElem.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.QZ) Then
                interElem.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.INTER_GIRDER) Then
                interElem.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.LL) Then
                interElem.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.YZKJTQ) Then
                interElem.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.INTER_XJB) Then
                interElem.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.DC) Then
                interElem.colInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
            If arrRule.Contains(GTO.CommonStr.GTOStr.ZM) Then
                interElem.colInterZM = FilterIntersectElement(curEle, colZM1, True)
            End If
        End If

        ' The bottom faces, not the whole module faces, are passed here, so the deductions are
        ' measured against the bottom of the foundation.
        Dim volumeInfo As VolumeModuleInfo = GetIndependentFoundationCoverArea(dljcSolid, bottomFaceArr, interElem, interTFInfo, countItem)

        '计算并布置面积
        calcResult.formula = areaFormula & GTO.CommonStr.GTOStr.SUBTRACT_SOLID &
                             GTO.CommonStr.GTOStr.INTER_ZJLJ_VOLUME & CTDbl(volumeInfo.interZJModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_MTJLJ_VOLUME & CTDbl(volumeInfo.interMtjModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_DLJC_VOL & CTDbl(volumeInfo.interDlctModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_ZD_VOLUME & CTDbl(volumeInfo.interZDModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_JSJ_VOLUME & CTDbl(volumeInfo.interJsjModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.SUBTRACT_SOLID_JCL & CTDbl(volumeInfo.interJCLModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_TXJC_VOL & CTDbl(volumeInfo.interTXJCModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_KJZ_VOLUME & CTDbl(volumeInfo.interKJZModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_QZ_VOLUME & CTDbl(volumeInfo.interQZModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.JCLB_TYPE_GIRDER & CTDbl(volumeInfo.interGirderModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.JCLB_TYPE_LINTEL & CTDbl(volumeInfo.interLLModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_YZKJTQ_VOLUME & CTDbl(volumeInfo.interTQModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_XJB_VOLUME & CTDbl(volumeInfo.interXJBModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_DC_VOLUME & CTDbl(volumeInfo.interDcModule) &
                             GTO.CommonStr.GTOStr.SUBTRACT_SOLID & GTO.CommonStr.GTOStr.INTER_ZM_VOLUME & CTDbl(volumeInfo.interZMModule)
        '添加结果
        calcResult.result = area / 1000 / 1000 _
                          - (volumeInfo.interZJModule + volumeInfo.interMtjModule + volumeInfo.interDlctModule _
                          + volumeInfo.interZDModule + volumeInfo.interJsjModule + volumeInfo.interJCLModule _
                          + volumeInfo.interTXJCModule + volumeInfo.interKJZModule + volumeInfo.interQZModule _
                          + volumeInfo.interGirderModule + volumeInfo.interLLModule + volumeInfo.interTQModule _
                          + volumeInfo.interXJBModule + volumeInfo.interDcModule + volumeInfo.interZMModule)
        ' calcResult is ByRef, so the caller sees the formula, result and whatever this check
        ' adds.
        GetDedectionsCheckContent(bottomFaceArr, interTFInfo, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Order matters: Height must be set before CalcDLJC, and the candidate collections must be
    ''' reset before GetAllDLCTInterElems fills them.
    ''' </summary>
    Public Overrides Sub Calc()
        ' A rejected element leaves every field from the previous element untouched, because
        ' nothing below runs.
        If ClassifyError(curEle, curValue.cptClass) Then
            Exit Sub
        End If

        ' SetPosValue runs before the elevation query and before the intersection search.
        SetPosValue(True)

        ''获取条形基础上下极限
        MemoryProperDataClass.GetDLCTUpDownHeight(m_Doc, m_app, curEle, upHeight, downheight)
        ' Height is the span between the two limits; for example, an upper value of 500 and a
        ' lower value of -300 give 800. CalcDljcQZJSJ reads this field.
        Height = upHeight - downheight
        ' ''初始化变量
        InitIntersectComponent()

        ''获取所有相交构件
        GetAllDLCTInterElems(curEle.Document, curEle)
        ''计算条形基础
        CalcDLJC()
    End Sub

    ''' <summary>
    ''' Each candidate collection is replaced with a new empty one, so candidates from a previously
    ''' calculated element cannot leak into this one.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colPole = New Collection
        colMtj = New Collection
        colSlabEdge = New Collection
        colJKKW = New Collection
        colJCL = New Collection
        colDLJC = New Collection
        colDLCT1 = New Collection
        colDLCT2 = New Collection
        colZD = New Collection
        colJSJ = New Collection
        colQZ = New Collection
        colKJZ = New Collection
        colGirder = New Collection
        colLL = New Collection
        colTQ = New Collection
        colXJB = New Collection
        colJCLDc = New Collection
        colDc1 = New Collection
        colDc2 = New Collection
        colZM1 = New Collection
        colZM2 = New Collection
        colTf = New Collection
        colTXJC = New Collection
        ' GetIntersectDc reads colDc2.Count without a Nothing check, so this initialisation has to
        ' happen first.
        colZJ = New Collection
    End Sub

    ''' <summary>
    ''' 获取相交JKKW，MTJ，内嵌基础，
    ''' </summary>
    ''' <param name="tfElem"></param>
    ''' <param name="tfInterCat"></param>
    ''' <remarks></remarks>
    Public Overrides Sub GetIntersectTF(tfElem As Element, ByRef tfInterCat As TFIntersectCategory)
        ' A missing template element leaves tfInterCat untouched.
        If tfElem Is Nothing Then Exit Sub
        Dim totalColTf As Collection = New Collection

        ' In single or selected-component runs, candidates come from a fresh query for
        ' generic-model FamilyInstances intersecting tfElem; otherwise the previously gathered
        ' colTf is used.
        If IsSingleComponentCalc OrElse IsSomeComponentCalc Then
            Dim preFilterElem As List(Of Element) = Intersect.GetIntersectElementWithoutExpend(m_Doc, tfElem, GetType(FamilyInstance), BuiltInCategory.OST_GenericModel)
            ' With no query hits, the sub returns before tfInterCat is created, so the caller may
            ' still hold Nothing.
            If preFilterElem Is Nothing OrElse preFilterElem.Count = 0 Then Exit Sub
            For Each preElem As Element In preFilterElem
                totalColTf.Add(preElem)
            Next
        ElseIf Not colTf Is Nothing AndAlso colTf.Count > 0 Then
            For Each tf As Element In colTf
                totalColTf.Add(tf)
            Next
        End If

        ' tfInterCat is only created when Nothing, so results are appended to any instance the
        ' caller passes in.
        If totalColTf.Count = 0 Then Exit Sub
        If tfInterCat Is Nothing Then tfInterCat = New TFIntersectCategory
        Dim curComType As String = String.Empty
        Dim hostComp As Element = Nothing
        Dim hostCompType As String = String.Empty
        If Not totalColTf Is Nothing AndAlso totalColTf.Count > 0 Then
            For Each tf As Element In totalColTf
                ' Elements are sorted by their component-type property. JKKW types go straight
                ' into their list. NQJC types are sorted by their host's type, and any other type
                ' is ignored.
                curComType = RevitDBOClass.GetProperValue(tf, m_Doc, CptLib.CptPropertyString.DataInfoPropertyStr.COMPONENT_TYPE)
                If curComType = GTO.GetGTOBaseInfo.ConfigBaseInfo.GTO_JKKW.CodeType Then
                    tfInterCat.colIntersectJKKWTF.Add(tf)
                ElseIf curComType = GTO.GetGTOBaseInfo.ConfigBaseInfo.GTO_TF_NQJC.CodeType Then
                    hostComp = GetComponentHost(tf)
                    ' An NQJC element without a host is skipped.
                    If hostComp Is Nothing Then Continue For
                    hostCompType = RevitDBOClass.GetProperValue(hostComp, m_Doc, CptLib.CptPropertyString.DataInfoPropertyStr.COMPONENT_TYPE)
                    If hostCompType = GTO.GetGTOBaseInfo.ConfigBaseInfo.GTO_SLABFOUNDATION.CodeType _
                        OrElse hostCompType = GTO.GetGTOBaseInfo.ConfigBaseInfo.GTO_MTJ.CodeType Then
                        '内嵌基础体积去除内嵌筏板的柱墩和下面筏板
                        If hostCompType = GTO.GetGTOBaseInfo.ConfigBaseInfo.GTO_MTJ.CodeType Then
                            tfInterCat.colIntersectMTJTF.Add(tf)
                        ElseIf hostCompType = GTO.GetGTOBaseInfo.ConfigBaseInfo.GTO_SLABFOUNDATION.CodeType Then
                            ' For a slab-foundation host, only elements whose Id is at least
                            ' tfElem's Id are kept. For example, with tfElem Id 100, Id 120 is
                            ' kept and Id 90 is skipped.
                            If tf.Id.IntegerValue >= tfElem.Id.IntegerValue Then
                                tfInterCat.colIntersectDLJCTF.Add(tf)
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取与承台相交的垫层 
    ''' </summary>
    ''' <param name="colCurDcElem"></param>
    ''' <param name="colInterDc"></param>
    ''' <remarks></remarks>
    Public Overrides Sub GetIntersectDc(colCurDcElem As Collection, ByRef colInterDc As Collection)
        ' colCurDcElem only supplies the reference box; the candidates examined are those in
        ' colDc2.
        If colCurDcElem Is Nothing Then Exit Sub

        Dim dljcBoundingBox As BoundingBoxXYZ = Nothing
        ' One bounding box is taken for the whole colCurDcElem set; it may stay Nothing.
        GetZMArrayBoundingBox(m_Doc, colCurDcElem, V3D, dljcBoundingBox)

        If colDc2.Count = 0 Then Exit Sub
        ' colInterDc is created only when Nothing, so existing contents are kept and added to.
        If colInterDc Is Nothing Then colInterDc = New Collection
        Dim curDcType As String = String.Empty
        Dim dljcHost As Element = Nothing
        Dim hostComponentType As String = String.Empty
        Dim bBoungdingBox As BoundingBoxXYZ = Nothing
        If Not colDc2 Is Nothing AndAlso colDc2.Count > 0 Then
            For Each elem As Element In colDc2
                curDcType = RevitDBOClass.GetProperValue(elem, m_Doc, CptLib.CptPropertyString.DataInfoPropertyStr.COMPONENT_TYPE)
                ' Only JCLDC-type layers qualify, and only when their host is a slab foundation or
                ' MTJ.
                If curDcType = GTO.GetGTOBaseInfo.ConfigBaseInfo.GTO_JCLDC.CodeType Then

                    dljcHost = GetComponentHost(elem)
                    If dljcHost Is Nothing Then Continue For
                    hostComponentType = RevitDBOClass.GetProperValue(dljcHost, m_Doc, CptLib.CptPropertyString.DataInfoPropertyStr.COMPONENT_TYPE)
                    If hostComponentType = GTO.GetGTOBaseInfo.ConfigBaseInfo.GTO_SLABFOUNDATION.CodeType _
                        OrElse hostComponentType = GTO.GetGTOBaseInfo.ConfigBaseInfo.GTO_MTJ.CodeType Then
                        If hostComponentType = GTO.GetGTOBaseInfo.ConfigBaseInfo.GTO_SLABFOUNDATION.CodeType Then
                            ' Here the host's Id is compared with curEle's Id. A slab-foundation
                            ' host with a smaller Id is skipped; an MTJ host has no Id test.
                            If dljcHost.Id.IntegerValue < curEle.Id.IntegerValue Then Continue For
                        End If
                        bBoungdingBox = Nothing
                        GetElementBoundingBox(m_Doc, elem, V3D, bBoungdingBox)

                        ' If either box is unavailable the layer is kept anyway; otherwise it is
                        ' kept only when the two boxes overlap in plan.
                        If dljcBoundingBox Is Nothing OrElse bBoungdingBox Is Nothing _
                                OrElse IsBoundingBoxCrossXY(dljcBoundingBox, bBoungdingBox) Then
                            colInterDc.Add(elem)
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取与构件相交的模块
    ''' </summary>
    ''' <param name="curHost"></param>
    ''' <param name="colCrossZM"></param>
    ''' <param name="colInterZm"></param>
    Public Overrides Sub GetIntersectZm(curHost As Element, colCrossZM As Collection, ByRef colInterZm As Collection)
        ' colInterZm is created only when Nothing, so results are appended to any collection
        ' passed in.
        If colCrossZM Is Nothing Then Exit Sub
        If colInterZm Is Nothing Then colInterZm = New Collection

        Dim hostLowZ As Double = 0
        Dim hostHighZ As Double = 0
        ' The host's low and high elevations form the vertical range each module is tested
        ' against.
        MemoryProperDataClass.GetComponentElevation(m_Doc, curHost, hostLowZ, hostHighZ)

        Dim bigBoundingBox As BoundingBoxXYZ = Nothing
        ' One reference box is taken over all of colCrossZM, and each module's own box is checked
        ' against it.
        GetZMArrayBoundingBox(m_Doc, colCrossZM, V3D, bigBoundingBox)
        Dim cptType As String = String.Empty
        Dim dljcHost As Element = Nothing
        Dim hostCptType As String = String.Empty
        For Each elem As Element In colCrossZM
            cptType = RevitDBOClass.GetProperValue(elem, m_Doc, CptLib.CptPropertyString.DataInfoPropertyStr.COMPONENT_TYPE)
            ' Only DCZM-type modules are considered, and only when hosted on a slab foundation or
            ' MTJ.
            If cptType = GTO.GetGTOBaseInfo.ConfigBaseInfo.GTO_DCZM.CodeType Then
                dljcHost = GetComponentHost(elem)
                If dljcHost Is Nothing Then Continue For
                hostCptType = RevitDBOClass.GetProperValue(dljcHost, m_Doc, CptLib.CptPropertyString.DataInfoPropertyStr.COMPONENT_TYPE)
                If hostCptType = GTO.GetGTOBaseInfo.ConfigBaseInfo.GTO_SLABFOUNDATION.CodeType _
                            OrElse hostCptType = GTO.GetGTOBaseInfo.ConfigBaseInfo.GTO_MTJ.CodeType Then
                    If hostCptType = GTO.GetGTOBaseInfo.ConfigBaseInfo.GTO_SLABFOUNDATION.CodeType Then
                        ' A slab-foundation host whose Id is smaller than curHost's is skipped; an
                        ' MTJ host has no Id test.
                        If dljcHost.Id.IntegerValue < curHost.Id.IntegerValue Then Continue For
                    End If
                    Dim zmLowZ As Double = 0
                    Dim zmHighZ As Double = 0
                    MemoryProperDataClass.GetComponentElevation(m_Doc, elem, zmLowZ, zmHighZ)

                    ' Elevations are converted with CTInt before the overlap test, so the
                    ' comparison is on whole values.
                    If IsCross(CTInt(hostLowZ), CTInt(hostHighZ), CTInt(zmLowZ), CTInt(zmHighZ)) Then
                        Dim secBoundingBox As BoundingBoxXYZ = Nothing
                        GetElementBoundingBox(m_Doc, elem, V3D, secBoundingBox)
                        ' A module passing the vertical test is kept when either box is missing,
                        ' or when the boxes overlap in plan.
                        If bigBoundingBox Is Nothing OrElse secBoundingBox Is Nothing _
                               OrElse IsBoundingBoxCrossXY(bigBoundingBox, secBoundingBox) Then
                            colInterZm.Add(elem)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 对统计项进行排序
    ''' </summary>
    ''' <param name="countItem">统计项集合</param>
    ''' <remarks></remarks>
    Public Overrides Sub OrderCountItem(ByRef countItem As Collection)
        ' With an empty or Nothing input, the caller's collection is left unchanged.
        If countItem Is Nothing OrElse countItem.Count = 0 Then Exit Sub
        ' Items are keyed by their own text, so Contains can test membership and duplicates are
        ' avoided.
        Dim cptOrderedCountItem As Collection = New Collection
        ' The nine fixed items always come first, in this order, even if they were not in the
        ' input. For example, an input of {X, INTER_DC_VOLUME} becomes the nine fixed items
        ' followed by X.
        cptOrderedCountItem.Add(GTO.CommonStr.GTOStr.INTER_ZJLJ_VOLUME, GTO.CommonStr.GTOStr.INTER_ZJLJ_VOLUME)
        cptOrderedCountItem.Add(GTO.CommonStr.GTOStr.INTER_MTJLJ_VOLUME, GTO.CommonStr.GTOStr.INTER_MTJLJ_VOLUME)
        cptOrderedCountItem.Add(GTO.CommonStr.GTOStr.INTER_DLJC_VOL, GTO.CommonStr.GTOStr.INTER_DLJC_VOL)
        cptOrderedCountItem.Add(GTO.CommonStr.GTOStr.INTER_DC_VOLUME, GTO.CommonStr.GTOStr.INTER_DC_VOLUME)
        cptOrderedCountItem.Add(GTO.CommonStr.GTOStr.INTER_ZM_VOLUME, GTO.CommonStr.GTOStr.INTER_ZM_VOLUME)
        cptOrderedCountItem.Add(GTO.CommonStr.GTOStr.INTER_JSJ_VOLUME, GTO.CommonStr.GTOStr.INTER_JSJ_VOLUME)
        cptOrderedCountItem.Add(GTO.CommonStr.GTOStr.SUBTRACT_SOLID_JCL, GTO.CommonStr.GTOStr.SUBTRACT_SOLID_JCL)
        cptOrderedCountItem.Add(GTO.CommonStr.GTOStr.INTER_TXJC_VOL, GTO.CommonStr.GTOStr.INTER_TXJC_VOL)
        cptOrderedCountItem.Add(GTO.CommonStr.GTOStr.INTER_ZD_VOLUME, GTO.CommonStr.GTOStr.INTER_ZD_VOLUME)

        For Each strCountItem As String In countItem
            ' Skipping existing keys avoids the error Add raises on a duplicate key and keeps each
            ' item's first position.
            If cptOrderedCountItem.Contains(strCountItem) Then Continue For
            cptOrderedCountItem.Add(strCountItem, strCountItem)
        Next

        ' The caller's reference is replaced, so the original collection object is not modified.
        countItem = cptOrderedCountItem
    End Sub

    Public Overrides Sub SetTFDeduction(ByRef tfDed As TFDeductionSetting)
        ' Any instance passed in is discarded; only these three flags are set, and all others keep
        ' their defaults.
        tfDed = New TFDeductionSetting
        tfDed.isJKKW = True
        tfDed.isMTJ = True
        tfDed.isDLJC = True
    End Sub

    Public Overrides Sub SetHTTDeduction(ByRef httDed As HTTDeductionSetting)
        ' A fresh setting is always returned with these nine flags enabled; any flag not set here
        ' keeps its default.
        httDed = New HTTDeductionSetting
        httDed.isTF = True
        httDed.isMTJ = True
        httDed.isDLJC = True
        httDed.isJSJ = True
        httDed.isJCL = True
        httDed.isTXJC = True
        httDed.isPole = True
        httDed.isDC = True
        httDed.isZM = True
    End Sub
End Class
