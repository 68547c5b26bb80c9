' Computes quantity-takeoff areas and volumes for a ground-beam foundation and its cushion layers,
' writing both a readable formula string and a numeric result into a CalcResult. Each method first
' turns the keywords found in arrRule into intersection searches against class-level element
' collections, searching either from curEle or from the given cushion elements. A geometry helper
' then takes those intersections and returns a VolumeModuleInfo of per-category contact amounts,
' while also filling a deduction collection. The method subtracts those amounts from a gross
' figure built from millimetre inputs scaled to metres. Last, it passes the same deduction
' collection to GetDedectionsCheckContent, so the check content reflects exactly the deductions
' used in the result.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports ElevationLib
Imports CPTCalc.CommonClass
Imports EleCommonClass
Imports GraphicsMathLib
Imports CptLib
Imports System.Data.SqlClient
Imports System.Security.Cryptography.X509Certificates
Imports ComponentProper
Imports System.Math
Imports Autodesk.Revit.UI.Events
Imports SqlDbOperating

Partial Public Class DLCTClass
    Inherits BasicClass

    ''' <summary>
    ''' 计算地梁垂直面面积
    ''' </summary>
    Private Sub CalcDljcZmArea(dljcSolid As Solid, dljcModuleFaceArr As FaceArray, perimeter As Double, zmHeight As Double,
                               arrRule As ArrayList, calcResult As CalcResult, countItem As String)
        ' dljcInterElem is always created, even with no rules, so the cover-area helper never
        ' receives Nothing here; colSolidDedections starts empty and is filled by that helper.
        Dim dljcInterElem As New DLJCInterElem, colSolidDedections As New Collection

        ' Each keyword present in arrRule switches on one intersection search; with a null or
        ' empty arrRule every collection in dljcInterElem stays unset and no category is searched.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("板边") Then
                dljcInterElem.colInterMtj = FilterIntersectElement(curEle, colMtj, True)
                dljcInterElem.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            ' Either keyword enables the same search, and both DLCT collections are tested so
            ' contacts with either set are deducted.
            If arrRule.Contains("抵承台梁") OrElse arrRule.Contains("抵桩承台梁") Then
                dljcInterElem.colInterDLJC1 = FilterIntersectElement(curEle, colDLCT1, True)
                dljcInterElem.colInterDLJC2 = FilterIntersectElement(curEle, colDLCT2, True)
            End If
            If arrRule.Contains("柱帽") Then
                dljcInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If
            If arrRule.Contains("集水井") Then
                dljcInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If arrRule.Contains("集水坑") Then
                dljcInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If
            If arrRule.Contains("土钉放坡") OrElse arrRule.Contains("土钉墙") Then
                dljcInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            If arrRule.Contains("垫层") Then
                dljcInterElem.colInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
            If arrRule.Contains("素砼") Then
                dljcInterElem.colInterZM = FilterIntersectElement(curEle, colZM1, True)
            End If
        End If
        ' The same dljcModuleFaceArr goes to this helper and later to GetDedectionsCheckContent,
        ' so the contact areas and the check content are measured on one face set.
        Dim module1 As VolumeModuleInfo = GetIndependentFoundationCoverArea(dljcSolid, dljcModuleFaceArr, dljcInterElem, colSolidDedections, countItem)
        ' The formula text mirrors the arithmetic below term by term: millimetre inputs are
        ' divided by 1000, while the contact areas are printed as returned.
        calcResult.formula = "周长" & "(" & CTDbl(perimeter / 1000) & ")" & "×" & "展开高度" & "(" & CTDbl(zmHeight / 1000) &
            "]-扣墙面接触面积[" & CTDbl(module1.interMtjModule) &
            "]-扣地梁基础接触面积[" & CTDbl(module1.interDlctModule) & "]-扣柱帽接触面积[" & CTDbl(module1.interZDModule) &
            "]-扣集水井接触面积[" & CTDbl(module1.interJsjModule) & "]-扣集水坑接触面积[" & CTDbl(module1.interJCLModule) &
            "]-扣土钉放坡接触面积[" & CTDbl(module1.interTXJCModule) & "]-扣垫层接触面积[" & CTDbl(module1.interDcModule) &
            "]-扣素砼接触面积[" & CTDbl(module1.interZMModule)

        ' Gross area is perimeter times unfolded height in metres, e.g. 6000 mm and 800 mm give 6
        ' × 0.8 = 4.8 m², from which the eight contact areas are subtracted without further
        ' scaling.
        calcResult.result = perimeter / 1000 * zmHeight / 1000 - (module1.interMtjModule + module1.interDlctModule + module1.interZDModule +
                                                                  module1.interJsjModule + module1.interJCLModule + module1.interTXJCModule +
                                                                  module1.interDcModule + module1.interZMModule)

        ' Runs after result and formula are set and receives calcResult, using the deductions
        ' gathered by the helper above.
        GetDedectionsCheckContent(dljcModuleFaceArr, colSolidDedections, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' 计算垫层或者素混凝土垫层体积
    ''' </summary>
    Public Sub CalcDljcDCVol(colCurDcElem As Collection, dcSolid As Solid, dcArea As Double, dcPly As Double,
                             arrRule As ArrayList, ColDcInterDc As Collection, ByRef calcResult As CalcResult, countItem As String)
        ' Unlike the ground-beam methods, foundationInterElem stays Nothing when arrRule is null
        ' or empty, and GetDCAndZMSubVol then receives Nothing instead of an empty object.
        Dim foundationInterElem As FoundationInterElem = Nothing, colSolidDedections As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            foundationInterElem = New FoundationInterElem
            If arrRule.Contains("板边") Then
                ' Searches here test the cushion elements in colCurDcElem rather than curEle, so
                ' the contacts found belong to the cushion and not to the beam itself.
                foundationInterElem.colInterMtj = FilterZMIntersectElement(colCurDcElem, colMtj)
                ' No colInterSlabEdge is set in this method; the slab-edge matches are handed to
                ' AddTwoCollection together with colInterMtj.
                AddTwoCollection(Nothing, FilterZMIntersectElement(colCurDcElem, colSlabEdge), foundationInterElem.colInterMtj)
            End If
            If arrRule.Contains("抵承台梁") OrElse arrRule.Contains("抵桩承台梁") Then
                foundationInterElem.colInterDLJC = FilterZMIntersectElement(colCurDcElem, colDLJC)
            End If
            If arrRule.Contains("柱帽") Then
                foundationInterElem.colInterZD = FilterZMIntersectElement(colCurDcElem, colZD)
            End If
            If arrRule.Contains("集水井") Then
                foundationInterElem.colInterJSJ = FilterZMIntersectElement(colCurDcElem, colJSJ)
            End If
            If arrRule.Contains("集水坑") Then
                foundationInterElem.colInterJCL = FilterZMIntersectElement(colCurDcElem, colJCL)
            End If
            If arrRule.Contains("土钉放坡") OrElse arrRule.Contains("土钉墙") Then
                foundationInterElem.colInterTXJC = FilterZMIntersectElement(colCurDcElem, colTXJC)
            End If
            If arrRule.Contains("垫层") Then
                ' The cushion-to-cushion search uses the caller-supplied ColDcInterDc instead of a
                ' class-level collection.
                foundationInterElem.colInterDC1 = FilterZMIntersectElement(colCurDcElem, ColDcInterDc)
            End If
            If arrRule.Contains("素砼") Then
                foundationInterElem.colInterZM1 = FilterZMIntersectElement(colCurDcElem, colZM1)
            End If
        End If
        ' Returns volumes rather than areas, which is why the inter…Vol members are read below.
        Dim module1 As VolumeModuleInfo = GetDCAndZMSubVol(dcSolid, foundationInterElem, colSolidDedections, countItem)

        ' The volume formula multiplies the bottom area converted from mm² to m² by the thickness
        ' converted from mm to m.
        calcResult.formula = "底面积扣减区域[" & CTDbl(dcArea / 1000 / 1000) & "]×[" & CTDbl(dcPly / 1000) &
            "]-扣桩基接触面积[" & CTDbl(module1.interZJVol) & "]-扣墙面接触面积[" & CTDbl(module1.interMtjVol) &
            "]-扣地梁基础接触面积[" & CTDbl(module1.interDlctVol) & "]-扣柱帽接触面积[" & CTDbl(module1.interZDVol) &
            "]-扣集水井接触面积[" & CTDbl(module1.interJsjVol) & "]-扣集水坑接触面积[" & CTDbl(module1.interJCLVol) &
            "]-扣土钉放坡接触面积[" & CTDbl(module1.interTXJCVol) & "]-扣垫层接触面积[" & CTDbl(module1.interDcVol) &
            "]-扣素砼接触面积[" & CTDbl(module1.interZMVol)
        ' Example: dcArea 2,000,000 mm² and dcPly 100 mm give 2 × 0.1 = 0.2 m³ before the nine
        ' contact volumes are subtracted; interZJVol is included even though no pile search is set
        ' up here.
        calcResult.result = dcArea / 1000 / 1000 * dcPly / 1000 - (module1.interZJVol + module1.interMtjVol + module1.interDlctVol + module1.interZDVol +
                                                module1.interJsjVol + module1.interJCLVol + module1.interTXJCVol + module1.interDcVol + module1.interZMVol)
        ' This call passes the cushion solid, where the area methods pass a face array.
        GetDedectionsCheckContent(dcSolid, colSolidDedections, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' 附加垫层面积
    ''' </summary>
    Public Sub CalcDljcDCArea(colCurDcElem As Collection, dcModuleSolid As Solid, dcModuleFaceArr As FaceArray, dcModuleLen As Double, dcPly As Double,
                    arrRule As ArrayList, ColDcInterDc As Collection, ByRef calcResult As CalcResult, countItem As String)
        Dim foundationInterElem As FoundationInterElem = Nothing, colSolidDedections As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            foundationInterElem = New FoundationInterElem
            If arrRule.Contains("板边") Then
                foundationInterElem.colInterMtj = FilterZMIntersectElement(colCurDcElem, colMtj)
                foundationInterElem.colInterSlabEdge = FilterZMIntersectElement(colCurDcElem, colSlabEdge)
            End If
            If arrRule.Contains("抵承台梁") OrElse arrRule.Contains("抵桩承台梁") Then
                foundationInterElem.colInterDLJC = FilterZMIntersectElement(colCurDcElem, colDLJC)
            End If
            If arrRule.Contains("柱帽") Then
                foundationInterElem.colInterZD = FilterZMIntersectElement(colCurDcElem, colZD)
            End If
            If arrRule.Contains("集水井") Then
                foundationInterElem.colInterJSJ = FilterZMIntersectElement(colCurDcElem, colJSJ)
            End If
            If arrRule.Contains("集水坑") Then
                foundationInterElem.colInterJCL = FilterZMIntersectElement(colCurDcElem, colJCL)
            End If
            If arrRule.Contains("土钉放坡") OrElse arrRule.Contains("土钉墙") Then
                foundationInterElem.colInterTXJC = FilterZMIntersectElement(colCurDcElem, colTXJC)
            End If
            If arrRule.Contains("垫层") Then
                ' For area the cushion-to-cushion search uses the class collection colDc2, while
                ' the volume method uses the caller's ColDcInterDc.
                foundationInterElem.colInterDC1 = FilterZMIntersectElement(colCurDcElem, colDc2)
            End If
            If arrRule.Contains("素砼") Then
                foundationInterElem.colInterZM1 = FilterZMIntersectElement(colCurDcElem, colZM1)
            End If
        End If
        ' Contact areas are measured against dcModuleFaceArr, the same faces summed below when
        ' there are several cushion elements.
        Dim module1 As VolumeModuleInfo = GetDCIntersectModule(dcModuleSolid, dcModuleFaceArr, foundationInterElem, colSolidDedections, countItem)
        ' colCurDcElem must not be Nothing, since its Count is read regardless of the rules; a
        ' single cushion is measured as perimeter times thickness, several as the total of their
        ' faces.
        If colCurDcElem.Count = 1 Then
            calcResult.formula = "周长" & "(" & CTDbl(dcModuleLen / 1000) & ")" & "×" & CTDbl(dcPly / 1000)
            ' Example: dcModuleLen 8000 mm and dcPly 100 mm give 8 × 0.1 = 0.8 m².
            calcResult.result = dcModuleLen / 1000 * dcPly / 1000
        Else
            Dim area As Double = 0
            ' A null or empty face array leaves area at zero, so the result becomes only the
            ' negated deductions.
            If dcModuleFaceArr IsNot Nothing AndAlso dcModuleFaceArr.Size > 0 Then
                For Each face As Autodesk.Revit.DB.Face In dcModuleFaceArr
                    ' Revit face areas are in square feet; multiplying by 0.3048² converts to m²,
                    ' e.g. 10 ft² becomes about 0.929 m².
                    area = area + face.Area * 0.3048 * 0.3048
                Next
            End If
            calcResult.formula = "底面积扣减区域[" & CTDbl(area)
            calcResult.result = area
        End If
        ' This shared suffix is appended to the text of whichever branch ran, so both branches
        ' list the same deduction categories.
        calcResult.formula = calcResult.formula & "]-扣桩基接触面积[" & CTDbl(module1.interZJModule) & "]-扣墙面接触面积[" & CTDbl(module1.interMtjModule) &
            "]-扣地梁基础接触面积[" & CTDbl(module1.interDlctModule) & "]-扣柱帽接触面积[" & CTDbl(module1.interZDModule) &
            "]-扣集水井接触面积[" & CTDbl(module1.interJsjModule) & "]-扣集水坑接触面积[" & CTDbl(module1.interJCLModule) &
            "]-扣土钉放坡接触面积[" & CTDbl(module1.interTXJCModule) & "]-扣垫层接触面积[" & CTDbl(module1.interDcModule) &
            "]-扣素砼接触面积[" & CTDbl(module1.interZMModule)

        ' Deductions are subtracted from the branch result already held in calcResult.result, so
        ' this must run after the branch.
        calcResult.result = calcResult.result - (module1.interZJModule + module1.interMtjModule + module1.interDlctModule + module1.interZDModule +
                                                module1.interJsjModule + module1.interJCLModule + module1.interTXJCModule + module1.interDcModule + module1.interZMModule)

        GetDedectionsCheckContent(dcModuleFaceArr, colSolidDedections, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
    ''' <summary>
    ''' 地梁基础侧面及底部侧面
    ''' </summary>
    Public Sub CalcdljcSideAndBottomArea(dljcSolid As Solid, sideAndBottomFaceArr As FaceArray, stander As Boolean,
                                         arrRule As ArrayList, calcResult As CalcResult, countItem As String)
        ' This method honours more rule keywords than the other area methods, including 桩基, 坑急状,
        ' 桥桩, 连梁, 梁梁, 坑砌 and 小基础.
        Dim dljcInterElem As New DLJCInterElem, colSolidDedections As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' Pile contacts are searched only in this method among the area calculations;
            ' elsewhere interZJModule is subtracted without a pile search.
            If arrRule.Contains("桩基") Then
                dljcInterElem.colInterZj = FilterIntersectElement(curEle, colZJ, True)
            End If
            If arrRule.Contains("板边") Then
                dljcInterElem.colInterMtj = FilterIntersectElement(curEle, colMtj, True)
                dljcInterElem.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            If arrRule.Contains("抵承台梁") OrElse arrRule.Contains("抵桩承台梁") Then
                dljcInterElem.colInterDLJC1 = FilterIntersectElement(curEle, colDLCT1, True)
                dljcInterElem.colInterDLJC2 = FilterIntersectElement(curEle, colDLCT2, True)
            End If
            If arrRule.Contains("柱帽") Then
                dljcInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If
            If arrRule.Contains("集水井") Then
                dljcInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If arrRule.Contains("集水坑") Then
                dljcInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If
            If arrRule.Contains("土钉放坡") OrElse arrRule.Contains("土钉墙") Then
                dljcInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            If arrRule.Contains("坑急状") Then
                dljcInterElem.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            End If
            If arrRule.Contains("桥桩") Then
                dljcInterElem.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            If arrRule.Contains("连梁") Then
                dljcInterElem.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If
            If arrRule.Contains("梁梁") Then
                dljcInterElem.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If
            If arrRule.Contains("坑砌") Then
                dljcInterElem.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If
            If arrRule.Contains("小基础") Then
                dljcInterElem.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If
            If arrRule.Contains("垫层") Then
                dljcInterElem.colInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
            If arrRule.Contains("素砼") Then
                dljcInterElem.colInterZM = FilterIntersectElement(curEle, colZM1, True)
            End If
        End If
        ' The helper fills every contact field read below; fields for categories with no search
        ' are whatever it yields when the matching collection is unset.
        Dim module1 As VolumeModuleInfo = GetIndependentFoundationCoverArea(dljcSolid, sideAndBottomFaceArr, dljcInterElem, colSolidDedections, countItem)
        Dim sideArea As Double = 0, dljcPerimeter As Double = 0

        ' With no CurGraphy both sideArea and dljcPerimeter stay zero, so the gross area is zero
        ' and only deductions remain.
        If CurGraphy IsNot Nothing Then
            dljcPerimeter = CurGraphy.CalcLen()
            sideArea = CurGraphy.CalcArea()
        End If
        calcResult.formula = "侧面积面积扣减[" & CTDbl(sideArea / 1000 / 1000) & "]+周长[" & CTDbl(dljcPerimeter / 1000) & ")×展开高度(" & CTDbl(Height / 1000) &
            "]-扣桩基接触面积[" & CTDbl(module1.interZJModule) & "]-扣墙面接触面积[" & CTDbl(module1.interMtjModule) &
            "]-扣地梁基础接触面积[" & CTDbl(module1.interDlctModule) & "]-扣柱帽接触面积[" & CTDbl(module1.interZDModule) &
            "]-扣集水井接触面积[" & CTDbl(module1.interJsjModule) & "]-扣集水坑接触面积[" & CTDbl(module1.interJCLModule) &
            "]-扣土钉放坡接触面积[" & CTDbl(module1.interTXJCModule) & "]-扣坑急状接触面积[" & CTDbl(module1.interKJZModule) &
            "]-扣桥桩接触面积[" & CTDbl(module1.interQZModule) &
            "]-扣连梁接触面积[" & CTDbl(module1.interGirderModule) &
            "]-扣梁梁接触面积[" & CTDbl(module1.interLLModule) &
            "]-扣坑砌接触面积[" & CTDbl(module1.interTQModule) &
            "]-扣小基础接触面积[" & CTDbl(module1.interXJBModule) & "]-扣垫层接触面积[" & CTDbl(module1.interDcModule) &
            "]-扣素砼接触面积[" & CTDbl(module1.interZMModule)
        ' Example: sideArea 3,000,000 mm² and a 10,000 mm perimeter with Height 500 mm give 3 + 10
        ' × 0.5 = 8 m² before the fifteen contact areas are subtracted.
        calcResult.result = sideArea / 1000 / 1000 + dljcPerimeter / 1000 * Height / 1000 - (module1.interZJModule + module1.interMtjModule + module1.interDlctModule + module1.interZDModule +
                                                module1.interJsjModule + module1.interJCLModule + module1.interTXJCModule + module1.interKJZModule +
                                                module1.interQZModule + module1.interGirderModule + module1.interLLModule + module1.interTQModule + module1.interXJBModule + module1.interDcModule + module1.interZMModule)

        ' The deduction faces and solids gathered above feed the check content, which matches the
        ' fifteen terms in the result.
        GetDedectionsCheckContent(sideAndBottomFaceArr, colSolidDedections, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Computes a side area as a net perimeter times XSHeight, where pile and sump contacts are
    ''' removed as lengths before multiplying.
    ''' </summary>
    Public Sub CalcDljcFSXS(XSHeight As Double, arrRule As ArrayList, ByRef calcResult As CalcResult)
        ' Each stays Nothing unless its keyword is in arrRule, which keeps
        ' GetFSXSPerimeterByEntity from considering that category; colMtj is always passed.
        Dim colMatchJCL As Collection = Nothing, colMatchZJ As Collection = Nothing
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("集水坑") Then
                colMatchJCL = colJCL
            End If
            If arrRule.Contains("桩基") Then
                colMatchZJ = colZJ
            End If
        End If
        ' Both start at zero and are passed to GetFSXSPerimeterByEntity; whatever values they hold
        ' afterwards are subtracted from the perimeter below.
        Dim jcpClacLen As Double = 0, jcpCalcArea As Double = 0
        Dim dljcFSXSPerimeter As Double = GetFSXSPerimeterByEntity(curEle, CurGraphy, colMtj, colMatchZJ, colMatchJCL, jcpCalcArea, jcpClacLen)
        ' When the perimeter is zero or negative, calcResult is left exactly as the caller passed
        ' it, with no formula or result written.
        If dljcFSXSPerimeter > 0 Then
            calcResult.formula = "侧面积面积扣减[" & CTDbl(dljcFSXSPerimeter / 1000) & "]-扣桩基接触面积[" & CTDbl(jcpCalcArea / 1000) & "]-扣集水坑接触面积[" & CTDbl(jcpClacLen / 1000) &
                "]×展开高度[" & CTDbl(XSHeight / 1000)
            ' The two deductions are subtracted in millimetres before scaling, e.g. (12000 − 1000
            ' − 500) / 1000 × 600 / 1000 = 10.5 × 0.6 = 6.3 m².
            calcResult.result = (dljcFSXSPerimeter - jcpCalcArea - jcpClacLen) / 1000 * XSHeight / 1000
        End If
    End Sub
End Class
