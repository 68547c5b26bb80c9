' Computes quantity takeoffs for a foundation member in three ways: the base area under it
' (CalcJclDcArea), its form volume (CalcJclZmVol), and its side form area (CalcJclZmArea). Each
' method reads the keywords in arrRule to decide which neighbouring element sets to intersect, and
' stores those sets in a JCLInterElem. A geometry helper turns that JCLInterElem into per-category
' deductions in a VolumeModuleInfo and records the deducted items in hashDedections. The method
' then writes both a readable formula string and the numeric result into calcResult, and finishes
' with GetDedectionsCheckContent. The candidate sets such as colMtj and colJSJ, and curEle, are
' class-level state shared by all three methods.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Imports LockClass
Imports GraphicsMathLib
Imports CadLib
Imports ComponentLib
Imports CptLib
Imports ElevationLib
Imports ProjectXmlAndImge
Imports Func

Partial Public Class JCLClass
    Inherits BasicClass

    '砼基础 砼模 梁模
    Public Sub CalcJclDcArea(colCurDcElem As Collection, dcModuleSolid As Solid, jclDcModuleFaceArr As FaceArray, dcModuleLen#,
                             dcPly#, arrRule As ArrayList, ByRef calcResult As CalcResult, countItem$)
        ' Each collection field stays Nothing unless its rule keyword is present, so the deduction
        ' helper only sees categories the rule asked for.
        Dim jclInterElem As New JCLInterElem
        Dim hashDedections As New Collection
        ' ArrayList.Contains compares whole items with Equals, so "扣" matches only an item that is
        ' exactly "扣", not any keyword that begins with it.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then     '有扣板标志 
            If arrRule.Contains("扣") Then
                jclInterElem.colInterMtj = FilterZMIntersectElement(colCurDcElem, colMtj)
                ' Slab edges are filtered against curEle alone with the True flag, while the other
                ' lookups here test every element in colCurDcElem.
                jclInterElem.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            ' Either keyword fills the same colInterDLJC set.
            If arrRule.Contains("扣梁间砼模") OrElse arrRule.Contains("扣梁间砼模截面积") Then      '软件局下需扣除截面积的情况
                jclInterElem.colInterDLJC = FilterZMIntersectElement(colCurDcElem, colDLJC)
            End If
            If arrRule.Contains("扣砖带") Then
                jclInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If

            If arrRule.Contains("扣间隙柱") Then
                jclInterElem.colInterJSJ = FilterZMIntersectElement(colCurDcElem, colJSJ)
            End If
            If arrRule.Contains("扣柱墩") Then
                jclInterElem.colInterPole = FilterZMIntersectElement(colCurDcElem, colPole)
            End If

            If arrRule.Contains("扣构") Then
                jclInterElem.colInterJCL = FilterZMIntersectElement(colCurDcElem, colJCL)
            End If
            If arrRule.Contains("扣通相") OrElse arrRule.Contains("扣通用相邻砼构件") Then
                jclInterElem.colInterTXJC = FilterZMIntersectElement(colCurDcElem, colTXJC)
            End If
            If arrRule.Contains("扣垫层") Then
                jclInterElem.colInterDC = FilterZMIntersectElement(colCurDcElem, colDc1)
            End If
        End If

        AddTwoCollection(Nothing, jclInterElem.colInterSlabEdge, jclInterElem.colInterMtj)
        ' Returns the deduction value for each category and adds the deducted items to
        ' hashDedections, which is later passed to GetDedectionsCheckContent.
        Dim jclDcIntersectModuleNotTangent As VolumeModuleInfo = GetJCLDcIntersectModuleNotTangent(dcModuleSolid, jclDcModuleFaceArr, jclInterElem, hashDedections, countItem)
        ' With a single element, the base is taken as a rectangle of length times thickness;
        ' otherwise the base is the summed area of the module faces.
        If colCurDcElem.Count = 1 Then
            calcResult.formula = "码头底板 = " & CTDbl(dcModuleLen / 1000) & "*" & CTDbl(dcPly / 1000) _
           & " - " & CTDbl(jclDcIntersectModuleNotTangent.interMtjModule) & " - " & CTDbl(jclDcIntersectModuleNotTangent.interDlctModule) _
           & " - " & CTDbl(jclDcIntersectModuleNotTangent.interZDModule) & " - " & CTDbl(jclDcIntersectModuleNotTangent.interJsjModule) _
           & " - " & CTDbl(jclDcIntersectModuleNotTangent.interPoleModule) & " - " & CTDbl(jclDcIntersectModuleNotTangent.interJCLModule) _
           & " - " & CTDbl(jclDcIntersectModuleNotTangent.interTXJCModule) & " - " & CTDbl(jclDcIntersectModuleNotTangent.interDcModule)
            ' Both inputs are divided by 1000 before multiplying, e.g. 6000 and 300 give 6*0.3 =
            ' 1.8, less each deduction.
            calcResult.result = dcModuleLen / 1000 * dcPly / 1000 - jclDcIntersectModuleNotTangent.interMtjModule - jclDcIntersectModuleNotTangent.interDlctModule _
                 - jclDcIntersectModuleNotTangent.interZDModule - jclDcIntersectModuleNotTangent.interJsjModule - jclDcIntersectModuleNotTangent.interJCLModule - jclDcIntersectModuleNotTangent.interDcModule _
                 - jclDcIntersectModuleNotTangent.interTXJCModule - jclDcIntersectModuleNotTangent.interPoleModule
        Else
            ' Stays 0 when the face array is Nothing or empty, so the result is then just the
            ' negated deductions.
            Dim ss# = 0
            If jclDcModuleFaceArr IsNot Nothing AndAlso jclDcModuleFaceArr.Size > 0 Then
                For Each face As Face In jclDcModuleFaceArr
                    ' Revit reports face areas in square feet; multiplying by 0.3048 twice gives
                    ' square metres, e.g. 10.7639 ft² becomes about 1.0.
                    ss = ss + face.Area * 0.3048 * 0.3048
                Next
            End If
            ' This branch has a TXJC term in both the formula and the result. Keep the two in
            ' step.
            calcResult.formula = "底面积 = " & CTDbl(ss) & _
             " - " & CTDbl(jclDcIntersectModuleNotTangent.interMtjModule) & " - " & CTDbl(jclDcIntersectModuleNotTangent.interDlctModule) _
             & " - " & CTDbl(jclDcIntersectModuleNotTangent.interZDModule) & " - " & CTDbl(jclDcIntersectModuleNotTangent.interJsjModule) _
              & " - " & CTDbl(jclDcIntersectModuleNotTangent.interPoleModule) & " - " & CTDbl(jclDcIntersectModuleNotTangent.interJCLModule) & " - " & CTDbl(jclDcIntersectModuleNotTangent.interDcModule) _
              & " - " & CTDbl(jclDcIntersectModuleNotTangent.interTXJCModule)

            calcResult.result = ss - jclDcIntersectModuleNotTangent.interMtjModule - jclDcIntersectModuleNotTangent.interDlctModule _
                    - jclDcIntersectModuleNotTangent.interZDModule - jclDcIntersectModuleNotTangent.interJsjModule - jclDcIntersectModuleNotTangent.interJCLModule - jclDcIntersectModuleNotTangent.interDcModule - jclDcIntersectModuleNotTangent.interPoleModule _
                    - jclDcIntersectModuleNotTangent.interTXJCModule
        End If

        ' Builds the check content from the base faces plus the deductions collected above.
        GetDedectionsCheckContent(jclDcModuleFaceArr, hashDedections, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    '码头砼模、砖模 扣板
    Public Sub CalcJclZmVol(colCurZmElem As Collection, zmSolid As Solid, zmHeight#, zPly#, arrRule As ArrayList, colIntersectZM As Collection, ByRef calcResult As CalcResult, countItem$)
        Dim jclInterElem As New JCLInterElem
        Dim hashDedections As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then     '有扣板标志 
            If arrRule.Contains("扣") Then
                ' Unlike the base-area method, slab edges here are filtered against all current
                ' form elements.
                jclInterElem.colInterMtj = FilterZMIntersectElement(colCurZmElem, colMtj)
                jclInterElem.colInterSlabEdge = FilterZMIntersectElement(colCurZmElem, colSlabEdge)
            End If
            If arrRule.Contains("扣梁间砼模") OrElse arrRule.Contains("扣梁间砼模截面积") Then      '软件局下需扣除截面积的情况
                jclInterElem.colInterDLJC = FilterZMIntersectElement(colCurZmElem, colDLJC)
            End If
            If arrRule.Contains("扣砖带") Then
                jclInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If

            If arrRule.Contains("扣间隙柱") Then
                jclInterElem.colInterJSJ = FilterZMIntersectElement(colCurZmElem, colJSJ)
            End If
            If arrRule.Contains("扣柱墩") Then
                jclInterElem.colInterPole = FilterZMIntersectElement(colCurZmElem, colPole)
            End If

            If arrRule.Contains("扣构") Then
                jclInterElem.colInterJCL = FilterZMIntersectElement(colCurZmElem, colJCL)
            End If
            If arrRule.Contains("扣通相") OrElse arrRule.Contains("扣通用相邻砼构件") Then
                jclInterElem.colInterTXJC = FilterZMIntersectElement(colCurZmElem, colTXJC)
            End If
            If arrRule.Contains("扣垫层") Then
                jclInterElem.colInterDC = FilterZMIntersectElement(colCurZmElem, colDc1)
            End If
            ' Candidates for this category come from the caller's colIntersectZM rather than from
            ' class-level state.
            If arrRule.Contains("扣砖模") Then
                jclInterElem.colInterZM = FilterZMIntersectElement(colCurZmElem, colIntersectZM)
            End If
        End If

        ' zPly is handed to the volume helper along with the form solid.
        Dim module1 As VolumeModuleInfo = GetJCLZMIntersectVolume(zmSolid, jclInterElem, zPly, hashDedections, countItem)
        ' perimeter starts at zero and is only read after the call to GetZMFormula below.
        Dim perimeter# = 0
        '获取码头砼模周长
        Dim zmFormula$ = GetZMFormula(colCurZmElem, perimeter)

        calcResult.formula = zmFormula & "*" & CTDbl(zmHeight / 1000) _
            & " - " & CTDbl(module1.interMtjVol) & " - " & CTDbl(module1.interDlctVol) _
           & " - " & CTDbl(module1.interZDVol) & " - " & CTDbl(module1.interJsjVol) _
           & " - " & CTDbl(module1.interJCLVol) & " - " & CTDbl(module1.interTXJCVol) & " - " & CTDbl(module1.interPoleVol) & " - " & CTDbl(module1.interDcVol) & " - " & CTDbl(module1.interZMVol)
        ' The product is divided by 1000 three times, e.g. perimeter 20000 and height 1500 give
        ' 20000*1500/1e9 = 0.03. The formula text shows height/1000 next to zmFormula.
        calcResult.result = perimeter * zmHeight / 1000 / 1000 / 1000 - module1.interMtjVol - module1.interDlctVol _
             - module1.interZDVol - module1.interJsjVol - module1.interJCLVol - module1.interTXJCVol - module1.interDcVol - module1.interZMVol - module1.interPoleVol

        ' Here the check content is built from the form solid instead of a face array.
        GetDedectionsCheckContent(zmSolid, hashDedections, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ' 砼模 砖模  
    Public Sub CalcJclZmArea(jclSolid As Solid, jclModuleFaceArr As FaceArray, jclLen#, arrRule As ArrayList, colCrossJcl1 As Collection, colCrossJcl2 As Collection, colBottomCrossJcl As Collection, ByRef calcResult As CalcResult, countItem$)
        Dim jclInterElem As New JCLInterElem
        Dim hashDedections As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then     '有扣板标志 
            If arrRule.Contains("扣") Then
                ' In this method every filter tests curEle with the True flag, not a collection of
                ' current elements.
                jclInterElem.colInterMtj = FilterIntersectElement(curEle, colMtj, True)
                jclInterElem.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            If arrRule.Contains("扣梁间砼模") OrElse arrRule.Contains("扣梁间砼模截面积") Then      '软件局下需扣除截面积的情况
                jclInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            If arrRule.Contains("扣砖带") Then
                jclInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If

            ' This category is deducted only in the side-form-area method.
            If arrRule.Contains("扣倍边壶角槽") Then
                jclInterElem.colInterDBHJD = FilterIntersectElement(curEle, colDBHJD, True)
            End If

            If arrRule.Contains("扣间隙柱") Then
                jclInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If arrRule.Contains("扣柱墩") Then
                jclInterElem.colInterPole = FilterIntersectElement(curEle, colPole, True)
            End If

            If arrRule.Contains("扣构") Then
                ' The three cross-member sets come from the caller and are kept separate so the
                ' helper can treat bottom crossings apart from the other two.
                jclInterElem.colInterJCL1 = FilterIntersectElement(curEle, colCrossJcl1, True)
                jclInterElem.colInterJCL2 = FilterIntersectElement(curEle, colCrossJcl2, True)
                jclInterElem.colBottomCrossJcl = FilterIntersectElement(curEle, colBottomCrossJcl, True)
            End If
            If arrRule.Contains("扣通相") OrElse arrRule.Contains("扣通用相邻砼构件") Then
                jclInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            If arrRule.Contains("扣垫层") Then
                jclInterElem.colInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
            If arrRule.Contains("扣砖模") Then
                jclInterElem.colInterZM = FilterIntersectElement(curEle, colZM1, True)
            End If
        End If

        ' Filled by the helper with face index values; only the front indices are added to the
        ' deductions below.
        Dim FrontFaceArr As New Collection
        Dim backFaceArr As New Collection

        ' module1 and module2 start as Nothing and are set by the helper; only module2 feeds the
        ' result.
        Dim module1 As VolumeModuleInfo = Nothing
        Dim module2 As VolumeModuleInfo = Nothing
        Dim bIncludeGirder As Boolean = False
        GetIndependentFoundationCoverArea(curEle, jclSolid, jclModuleFaceArr, jclInterElem, module1, module2, FrontFaceArr, backFaceArr, countItem, bIncludeGirder)
        ' When the helper reports a girder, a second pass runs on a girder solid built from
        ' curEle. It receives the same module1, module2 and face collections, so it works on the
        ' first pass's output.
        If bIncludeGirder Then
            Dim girderSolid As Solid = CreationClass.CreateGirderSolid(curEle)
            GetIndependentFoundationCoverArea2(curEle, girderSolid, jclModuleFaceArr, jclInterElem, module1, module2, FrontFaceArr, backFaceArr, countItem)
        End If

        ' Both faces are counted by multiplying by 2, and height is converted with /1000 while
        ' jclLen is used as passed.
        calcResult.formula = "码头底层墩模、砖模 = " & CTDbl(height / 1000) & "*" & CTDbl(jclLen) & "*2 - " _
            & CTDbl(module2.interHJDModule) & " - " & CTDbl(module2.interMtjModule) & " - " & CTDbl(module2.interDlctModule) _
           & " - " & CTDbl(module2.interZDModule) & " - " & CTDbl(module2.interJsjModule) _
           & " - " & CTDbl(module2.interPoleModule) & " - " & CTDbl(module2.interJCLModule) & " - " & CTDbl(module2.interTXJCModule) _
           & " - " & CTDbl(module2.interDcModule) & " - " & CTDbl(module2.interZMModule)
        ' e.g. height 800 and jclLen 5 give 0.8*2*5 = 8, less each deduction.
        calcResult.result = height / 1000 * 2 * jclLen - module2.interHJDModule - module2.interMtjModule - module2.interDlctModule _
             - module2.interZDModule - module2.interJsjModule - module2.interJCLModule - module2.interTXJCModule - module2.interDcModule _
             - module2.interPoleModule - module2.interZMModule


        '得到正面的层索引
        For Each featureIndx As Integer In FrontFaceArr
            ' The index is turned into its string form so it can serve as the Collection key.
            Dim indexStr = featureIndx.ToString
            ' Collection.Add throws on a duplicate key, so indices that are already present are
            ' skipped.
            If hashDedections.Contains(CStr(featureIndx)) = False Then
                hashDedections.Add(featureIndx, indexStr)
            End If
        Next
        ' The check content combines the module faces with the deductions plus the front face
        ' indices.
        GetDedectionsCheckContent(jclModuleFaceArr, hashDedections, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
