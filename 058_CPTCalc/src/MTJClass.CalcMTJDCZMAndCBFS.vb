' Computes quantities for the MTJ class: the volume and area of its DC parts, the volume of its ZM
' parts and the CBFS area, each with a formula string. Every method follows the same path. Rule
' strings in arrRule decide which element collections held by the class count as deductions, and
' the chosen sets go into an MTJInterElem. A geometry helper then measures their overlap, and the
' gross quantity minus the summed overlaps is written into calcResult. Each method ends by passing
' colModuleInfo and calcResult to GetDedectionsCheckContent.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports ElevationLib
Imports CptLib
Imports CommonLib
Imports Func
Partial Public Class MTJClass
    Inherits BasicClass

    ''' <summary>
    ''' Returns the DC volume net of deductions and also stores it and its formula in calcResult.
    ''' calcResult is ByRef so the caller sees the new formula and result even if CalcResult is a
    ''' structure. colIntersectDc is supplied by the caller and supplies the DC-on-DC deduction
    ''' candidates, whereas the area method uses the class field colDc1 for the same rule.
    ''' </summary>
    Private Function CalcMTJDCVol(ByVal colCurDCElem2 As Collection, ByVal mtjDcSolid As Solid, ByVal mtjDcModuleFaceArr As FaceArray, ByVal dcArea As Double, ByVal dcPly As Double, ByVal arrRule As ArrayList, ByVal colIntersectDc As Collection, ByRef calcResult As CalcResult, ByVal countItem As String) As Double
        Dim interElem As New MTJInterElem
        Dim colModuleInfo As New Collection

        ' Each rule string fetched from the resource table enables one deduction category,
        ' filtered against colCurDCElem2. A rule that is absent leaves the matching MTJInterElem
        ' member as the class initialises it. A null or empty arrRule skips every filter, so no
        ' category is set.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(GetResString(8316)) Then
                interElem.colInterDBHJD = FilterZMIntersectElement(colCurDCElem2, colDBHJD)
            End If
            If arrRule.Contains(GetResString(7518)) Then
                interElem.colInterMtj = FilterZMIntersectElement(colCurDCElem2, colMtj)
            End If
            If arrRule.Contains(GetResString(100990)) Then
                interElem.ColInterSlabEdge = FilterZMIntersectElement(colCurDCElem2, colSlabEdge)
            End If
            ' Two different rule strings enable the same DLJC category, so either one is enough
            ' and both together still filter only once.
            If arrRule.Contains(GetResString(7532)) OrElse arrRule.Contains(GetResString(7556)) Then
                interElem.colInterDLJC = FilterZMIntersectElement(colCurDCElem2, colDLJC)
            End If
            If arrRule.Contains(GetResString(7636)) Then
                interElem.colInterZD = FilterZMIntersectElement(colCurDCElem2, colZD)
            End If
            If arrRule.Contains(GetResString(7602)) Then
                interElem.colInterJSJ = FilterZMIntersectElement(colCurDCElem2, colJSJ)
            End If
            If arrRule.Contains(GetResString(7614)) Then
                interElem.colInterJCL = FilterZMIntersectElement(colCurDCElem2, colJCL)
            End If
            If arrRule.Contains(GetResString(7480)) OrElse arrRule.Contains(GetResString(7504)) Then
                interElem.colInterTXJC = FilterZMIntersectElement(colCurDCElem2, colTXJC)
            End If
            If arrRule.Contains(GetResString(7646)) Then
                interElem.colInterDG = FilterZMIntersectElement(colCurDCElem2, colDG)
            End If
            If arrRule.Contains(GetResString(7626)) Then
                interElem.colInterDC = FilterZMIntersectElement(colCurDCElem2, colIntersectDc)
            End If
            If arrRule.Contains(GetResString(7656)) Then
                interElem.ColInterZM = FilterZMIntersectElement(colCurDCElem2, colZM1)
            End If
        End If
        ' colModuleInfo starts empty and is handed to this call and later to
        ' GetDedectionsCheckContent. The intersection must therefore run before the check content
        ' is built.
        Dim moduleInfo As VolumeModuleInfo = GetDCZMIntersectVolume(mtjDcSolid, mtjDcModuleFaceArr, False, interElem, colModuleInfo, countItem)

        Dim mtjDcModuleFaceArr_Area As Double = 0

        ' The formula shows the gross area and thickness scaled by 1000 per length dimension,
        ' followed by each category's overlap volume in a fixed order. That order matches the
        ' subtraction below.
        calcResult.formula = GetResString(14712) & CTDbl(dcArea / 1000 / 1000) & GetResString(15834) & CTDbl(dcPly / 1000) & GetResString(7918) & CTDbl(moduleInfo.interHJDVol) & GetResString(7692) & CTDbl(moduleInfo.interMtjVol) & GetResString(7710) & CTDbl(moduleInfo.interDlctVol) & GetResString(7728) & CTDbl(moduleInfo.interZDVol) & GetResString(7754) & CTDbl(moduleInfo.interJsjVol) & GetResString(7770) & CTDbl(moduleInfo.interJCLVol) & GetResString(7786) & CTDbl(moduleInfo.interTXJCVol) & GetResString(7876) & CTDbl(moduleInfo.interDGVol) & GetResString(7890) & CTDbl(moduleInfo.interDcVol) & GetResString(7904) & CTDbl(moduleInfo.interZMVol)

        ' Gross volume is area divided by 1000 twice, times thickness divided by 1000, minus the
        ' ten overlap volumes. For example, dcArea 2,000,000 and dcPly 200 give 2 × 0.2 = 0.4.
        ' With overlaps summing to 0.05, the result is 0.35. mtjDcModuleFaceArr_Area is subtracted
        ' from dcArea before scaling.
        Dim result As Double = (dcArea - mtjDcModuleFaceArr_Area) / 1000 / 1000 * dcPly / 1000 - (moduleInfo.interHJDVol + moduleInfo.interMtjVol + moduleInfo.interDlctVol + moduleInfo.interZDVol + moduleInfo.interJsjVol + moduleInfo.interJCLVol + moduleInfo.interTXJCVol + moduleInfo.interDGVol + moduleInfo.interDcVol + moduleInfo.interZMVol)

        calcResult.result = result
        GetDedectionsCheckContent(mtjDcSolid, colModuleInfo, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

        Return result
    End Function

    ''' <summary>
    ''' Computes the DC area net of deductions into calcResult and returns nothing. The DC category
    ''' here filters against the class field colDc1, not a caller-supplied collection.
    ''' </summary>
    Private Sub CalcMTJDCArea(ByVal colCurDcElem2 As Collection, ByVal dcModuleSolid As Solid, ByVal mtjDcModuleFaceArr As FaceArray, ByVal dcModuleLen As Double, ByVal dcPly As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim interElem As New MTJInterElem
        Dim colModuleInfo As New Collection

        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(GetResString(8316)) Then
                interElem.colInterDBHJD = FilterZMIntersectElement(colCurDcElem2, colDBHJD)
            End If
            If arrRule.Contains(GetResString(7518)) Then
                interElem.colInterMtj = FilterZMIntersectElement(colCurDcElem2, colMtj)
            End If
            If arrRule.Contains(GetResString(100990)) Then
                interElem.ColInterSlabEdge = FilterZMIntersectElement(colCurDcElem2, colSlabEdge)
            End If
            If arrRule.Contains(GetResString(7532)) OrElse arrRule.Contains(GetResString(7556)) Then
                interElem.colInterDLJC = FilterZMIntersectElement(colCurDcElem2, colDLJC)
            End If
            If arrRule.Contains(GetResString(7636)) Then
                interElem.colInterZD = FilterZMIntersectElement(colCurDcElem2, colZD)
            End If
            If arrRule.Contains(GetResString(7602)) Then
                interElem.colInterJSJ = FilterZMIntersectElement(colCurDcElem2, colJSJ)
            End If
            If arrRule.Contains(GetResString(7614)) Then
                interElem.colInterJCL = FilterZMIntersectElement(colCurDcElem2, colJCL)
            End If
            If arrRule.Contains(GetResString(7480)) OrElse arrRule.Contains(GetResString(7504)) Then
                interElem.colInterTXJC = FilterZMIntersectElement(colCurDcElem2, colTXJC)
            End If
            If arrRule.Contains(GetResString(7646)) Then
                interElem.colInterDG = FilterZMIntersectElement(colCurDcElem2, colDG)
            End If
            If arrRule.Contains(GetResString(7626)) Then
                interElem.colInterDC = FilterZMIntersectElement(colCurDcElem2, colDc1)
            End If
            If arrRule.Contains(GetResString(7656)) Then
                interElem.colInterZM = FilterZMIntersectElement(colCurDcElem2, colZM1)
            End If
        End If
        ' Uses the module (area) variant of the intersection helper, so the interXxxModule fields
        ' are read below instead of the volume fields.
        Dim moduleInfo As VolumeModuleInfo = GetDCZMIntersectModule(dcModuleSolid, mtjDcModuleFaceArr, interElem, colModuleInfo, countItem)

        Dim mtjDcModuleFaceArr_Area As Double
        ' With exactly one current DC element, the gross area is length times thickness, each
        ' divided by 1000. For example, 3000 and 200 give 0.6. Otherwise the gross area is the sum
        ' of the supplied faces.
        If colCurDcElem2.Count = 1 Then
            calcResult.formula = GetResString(8402) & CTDbl(dcModuleLen / 1000) & GetResString(8328) & CTDbl(dcPly / 1000)
            calcResult.result = dcModuleLen / 1000 * dcPly / 1000
        Else
            mtjDcModuleFaceArr_Area = 0
            If Not mtjDcModuleFaceArr Is Nothing AndAlso mtjDcModuleFaceArr.Size > 0 Then
                For Each face As Face In mtjDcModuleFaceArr
                    ' Revit reports face area in square feet, and multiplying by 0.3048 twice
                    ' converts it to square metres. For example, 10 sq ft becomes about 0.929.
                    mtjDcModuleFaceArr_Area += face.Area * 0.3048 * 0.3048
                Next
            End If

            calcResult.formula = GetResString(4952) & CTDbl(mtjDcModuleFaceArr_Area)
            calcResult.result = mtjDcModuleFaceArr_Area
        End If

        ' Appends the overlap terms to whichever gross formula was chosen above, in the same
        ' category order as the subtraction on the next statement.
        calcResult.formula += GetResString(7918) & CTDbl(moduleInfo.interHJDModule) & GetResString(7692) & CTDbl(moduleInfo.interMtjModule) & GetResString(7710) & CTDbl(moduleInfo.interDlctModule) & GetResString(7728) & CTDbl(moduleInfo.interZDModule) & GetResString(7754) & CTDbl(moduleInfo.interJsjModule) & GetResString(7770) & CTDbl(moduleInfo.interJCLModule) & GetResString(7786) & CTDbl(moduleInfo.interTXJCModule) & GetResString(7876) & CTDbl(moduleInfo.interDGModule) & GetResString(7890) & CTDbl(moduleInfo.interDcModule) & GetResString(7904) & CTDbl(moduleInfo.interZMModule)

        ' Subtracts the ten overlap areas from the gross area already stored in calcResult.result,
        ' so the gross value must be set first.
        calcResult.result -= (moduleInfo.interHJDModule + moduleInfo.interMtjModule + moduleInfo.interDlctModule + moduleInfo.interZDModule + moduleInfo.interJsjModule + moduleInfo.interJCLModule + moduleInfo.interTXJCModule + moduleInfo.interDGModule + moduleInfo.interDcModule + moduleInfo.interZMModule)

        GetDedectionsCheckContent(mtjDcModuleFaceArr, colModuleInfo, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Returns the ZM volume net of deductions and stores it in calcResult. For the ZM-on-ZM rule
    ''' it filters against the caller's colIntersectZm, while the DC rule uses colDc1.
    ''' </summary>
    Private Function CalcMTJZMVol(ByVal colCurZmElem As Collection, ByVal zmSolid As Solid, ByVal zmHeight As Double, ByVal arrRule As ArrayList, ByVal colIntersectZm As Collection, ByRef calcResult As CalcResult, ByVal countItem As String) As Double
        Dim interElem As New MTJInterElem
        Dim colModuleInfo As New Collection

        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(GetResString(8316)) Then
                interElem.colInterDBHJD = FilterZMIntersectElement(colCurZmElem, colDBHJD)
            End If
            If arrRule.Contains(GetResString(7518)) Then
                interElem.colInterMtj = FilterZMIntersectElement(colCurZmElem, colMtj)
            End If
            If arrRule.Contains(GetResString(100990)) Then
                interElem.ColInterSlabEdge = FilterZMIntersectElement(colCurZmElem, colSlabEdge)
            End If
            If arrRule.Contains(GetResString(7532)) OrElse arrRule.Contains(GetResString(7556)) Then
                interElem.colInterDLJC = FilterZMIntersectElement(colCurZmElem, colDLJC)
            End If
            If arrRule.Contains(GetResString(7636)) Then
                interElem.colInterZD = FilterZMIntersectElement(colCurZmElem, colZD)
            End If
            If arrRule.Contains(GetResString(7602)) Then
                interElem.colInterJSJ = FilterZMIntersectElement(colCurZmElem, colJSJ)
            End If
            If arrRule.Contains(GetResString(7614)) Then
                interElem.colInterJCL = FilterZMIntersectElement(colCurZmElem, colJCL)
            End If
            If arrRule.Contains(GetResString(7480)) OrElse arrRule.Contains(GetResString(7504)) Then
                interElem.colInterTXJC = FilterZMIntersectElement(colCurZmElem, colTXJC)
            End If
            If arrRule.Contains(GetResString(7646)) Then
                interElem.colInterDG = FilterZMIntersectElement(colCurZmElem, colDG)
            End If
            If arrRule.Contains(GetResString(7626)) Then
                interElem.colInterDC = FilterZMIntersectElement(colCurZmElem, colDc1)
            End If
            If arrRule.Contains(GetResString(7656)) Then
                interElem.colInterZM = FilterZMIntersectElement(colCurZmElem, colIntersectZm)
            End If
        End If
        ' No face array is passed here, only the ZM solid, so the overlap is measured from the
        ' solid alone.
        Dim moduleInfo As VolumeModuleInfo = GetDCZMIntersectVolume(zmSolid, Nothing, False, interElem, colModuleInfo, countItem)

        Dim zmFaceArea As Double = 0
        Dim zmFormula As String
        ' zmFaceArea starts at 0 and is passed to GetZMFormula together with the current ZM
        ' elements. The volume below uses whatever value it holds after the call, and the returned
        ' text begins the formula.
        zmFormula = GetZMFormula(colCurZmElem, zmFaceArea)

        calcResult.formula = zmFormula & GetResString(8370) & CTDbl(zmHeight / 1000) & GetResString(7918) & CTDbl(moduleInfo.interHJDVol) & GetResString(7692) & CTDbl(moduleInfo.interMtjVol) & GetResString(7710) & CTDbl(moduleInfo.interDlctVol) & GetResString(7728) & CTDbl(moduleInfo.interZDVol) & GetResString(7754) & CTDbl(moduleInfo.interJsjVol) & GetResString(7770) & CTDbl(moduleInfo.interJCLVol) & GetResString(7786) & CTDbl(moduleInfo.interTXJCVol) & GetResString(7876) & CTDbl(moduleInfo.interDGVol) & GetResString(7890) & CTDbl(moduleInfo.interDcVol) & GetResString(7904) & CTDbl(moduleInfo.interZMVol)

        ' Area times height is divided by 1000 three times. For example, 1,500,000 × 3000 gives
        ' 4.5. The ten overlap volumes are then subtracted.
        Dim result As Double = zmFaceArea * zmHeight / 1000 / 1000 / 1000 - (moduleInfo.interHJDVol + moduleInfo.interMtjVol + moduleInfo.interDlctVol + moduleInfo.interZDVol + moduleInfo.interJsjVol + moduleInfo.interJCLVol + moduleInfo.interTXJCVol + moduleInfo.interDGVol + moduleInfo.interDcVol + moduleInfo.interZMVol)

        calcResult.result = result
        GetDedectionsCheckContent(zmSolid, colModuleInfo, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

        Return result
    End Function

    ''' <summary>
    ''' Accumulates the CBFS area into calcResult. Unlike the other methods, each enabled category
    ''' receives the whole class-level collection rather than a set filtered against the current
    ''' elements. Its rule set also differs, adding ZJ, KJZ, QZ, girder, LL, TQ and XJB and omitting
    ''' DBHJD, slab edge, TXJC, DG, DC and ZM.
    ''' </summary>
    Private Sub CalcMTJCBFSArea(ByVal elem As Element, ByVal mtjDcModuleFaceArr As FaceArray, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim interElem As New MTJInterElem
        Dim colModuleInfo As New Collection

        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(GetResString(7470)) Then
                interElem.colInterZj = colZJ
            End If
            If arrRule.Contains(GetResString(7518)) Then
                interElem.colInterMtj = colMtj
            End If
            If arrRule.Contains(GetResString(7532)) OrElse arrRule.Contains(GetResString(7556)) Then
                interElem.colInterDLJC = colDLJC
            End If
            If arrRule.Contains(GetResString(7636)) Then
                interElem.colInterZD = colZD
            End If
            If arrRule.Contains(GetResString(7602)) Then
                interElem.colInterJSJ = colJSJ
            End If
            If arrRule.Contains(GetResString(7614)) Then
                interElem.colInterJCL = colJCL
            End If
            If arrRule.Contains(GetResString(7570)) Then
                interElem.colInterKJZ = colKJZ
            End If
            If arrRule.Contains(GetResString(7582)) Then
                interElem.colInterQZ = colQZ
            End If
            If arrRule.Contains(GetResString(4702)) Then
                interElem.colInterGirder = colGirder
            End If
            If arrRule.Contains(GetResString(7592)) Then
                interElem.colInterLL = colLL
            End If
            If arrRule.Contains(GetResString(4660)) Then
                interElem.colInterTQ = colTQ
            End If
            If arrRule.Contains(GetResString(4678)) Then
                interElem.colInterXJB = colXJB
            End If
        End If
        ' GetMtjCBFS returns one CBFSInfo per measured piece, each carrying its own length, height
        ' and per-category overlap areas.
        Dim colCBFS As Collection = GetMtjCBFS(elem, interElem, colModuleInfo)

        ' With nothing measured, the check content is still produced, here from curEle rather than
        ' the face array. calcResult.result is left untouched.
        If colCBFS Is Nothing OrElse colCBFS.Count = 0 Then
            GetDedectionsCheckContent(curEle, colModuleInfo, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
            Exit Sub
        End If
        ' Formula and result are appended with +=, so they build on whatever calcResult held on
        ' entry. Each piece adds its own text block and its own net area.
        For Each elemInfo As CBFSInfo In colCBFS
            calcResult.formula += GetResString(101058) & CTDbl(elemInfo.len / 1000) & GetResString(6730) & CTDbl(elemInfo.height / 1000) & GetResString(9076) & CTDbl(elemInfo.zjArea / 1000 / 1000) & GetResString(101072) & CTDbl(elemInfo.dljcArea / 1000 / 1000) & GetResString(13736) & CTDbl(elemInfo.jclArea / 1000 / 1000) & GetResString(7804) & CTDbl(elemInfo.kjzArea / 1000 / 1000) & GetResString(7820) & CTDbl(elemInfo.qzArea / 1000 / 1000) & GetResString(7834) & CTDbl(elemInfo.GirderArea / 1000 / 1000) & GetResString(7846) & CTDbl(elemInfo.llArea / 1000 / 1000) & GetResString(5534) & CTDbl(elemInfo.tqArea / 1000 / 1000) & GetResString(7860) & CTDbl(elemInfo.xjbArea / 1000 / 1000) & GetResString(4908)

            ' Net area per piece is length times height, each divided by 1000, minus each overlap
            ' area divided by 1000 twice. For example, 5000 × 3000 gives 15, and a zjArea of
            ' 500,000 leaves 14.5.
            calcResult.result += elemInfo.len / 1000 * elemInfo.height / 1000 - elemInfo.zjArea / 1000 / 1000 - elemInfo.dljcArea / 1000 / 1000 - elemInfo.jclArea / 1000 / 1000 - elemInfo.kjzArea / 1000 / 1000 - elemInfo.qzArea / 1000 / 1000 - elemInfo.GirderArea / 1000 / 1000 - elemInfo.llArea / 1000 / 1000 - elemInfo.tqArea / 1000 / 1000 - elemInfo.xjbArea / 1000 / 1000
        Next
        ' Drops the final character of the accumulated formula, which is the tail of the text
        ' appended after the last piece. The guard skips this when the formula is null or empty.
        If calcResult.formula IsNot Nothing AndAlso calcResult.formula.Length > 0 Then
            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
        End If

        ' Unlike the early exit above, the normal path builds the check content from the face
        ' array.
        GetDedectionsCheckContent(mtjDcModuleFaceArr, colModuleInfo, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
