' Computes three takeoff quantities for the current element `curEle` of the partial `JCLClass`: a
' side-and-bottom area, a volume for the layer handled by `CalcJclFSXS`, and a side area over a
' `jsjLen` span. Each method follows the same path. The rule strings in `arrRule` decide which
' class-level element collections are intersected with `curEle` into a fresh `JCLInterElem`. That
' object is then turned into per-category deduction values, and a readable formula string plus a
' numeric total are written into the `ByRef` `calcResult`. The methods rely on shared class state
' (`curEle`, `width`, `height` and the `col*` element collections), which must be filled before
' any of them is called.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports CPTCalc.BasicOpreFunClass
Imports CptLib
Imports ElevationLib
Partial Public Class JCLClass
    Inherits BasicClass

    ''' <summary>
    ''' Writes the side-and-bottom area into `calcResult` by one of two routes chosen by `stander`:
    ''' a section formula built from `width`, `height` and `jclLen`, or the measured area of the
    ''' faces in `jclModuleFaceArr`. Either gross value then loses the deductions returned by
    ''' `GetIndependentFoundationCoverArea`. The ids of intersecting elements are gathered and
    ''' passed to `GetDedectionsCheckContent` last, so `calcResult` must already hold formula and
    ''' result when that check runs.
    ''' </summary>
    Public Sub CalcJclSideAndBottomArea(ByVal jclSolid As Solid,
                                        ByVal jclModuleFaceArr As FaceArray,
                                        ByVal jclLen As Double,
                                        ByVal stander As Boolean,
                                        ByVal arrRule As ArrayList,
                                        ByVal colCrossJcl1 As Collection,
                                        ByVal colCrossJcl2 As Collection,
                                        ByVal colBottomCrossJcl As Collection,
                                        ByRef calcResult As CalcResult,
                                        ByVal countItem As String)
        '-------------------------------------------------
        '--1. 获取模数内的侧面面积和地面的体积
        '-------------------------------------------------

        '***********************************
        '1. 模块和构件的关联信息
        '***********************************
        '(1). 获取模块的截面相交信息
        Dim jclModuleInterElem As New JCLInterElem
        ' Holds the ids handed to the final check. Each entry is keyed by its id as a string, so
        ' the later `Contains` test (which looks up keys) can skip ids that are already present.
        Dim colInterID As New Collection
        '(2). 判断该构件是否在该模数内
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' Each rule test compares `arrRule` against a localized string from
            ' `GetStringByKeyNode`, so a rule is only honoured when the stored text matches
            ' exactly. A category whose rule is absent leaves its `JCLInterElem` field at its
            ' default, so that category contributes nothing to the deductions.
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Zjgl)) Then
                jclModuleInterElem.colInterZJ = FilterIntersectElement(curEle, colZJ, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Mtj)) Then
                ' The `Mtj` rule fills two fields from two sources, `colMtj` and `colSlabEdge`, so
                ' both kinds of element are available to the cover-area step.
                jclModuleInterElem.colInterMtj = FilterIntersectElement(curEle, colMtj, True)
                jclModuleInterElem.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            ' Besides the keyed text, this rule also accepts the literal string "底梁及侧边". `arrRule`
            ' may carry either wording and still select the `colDLJC` elements.
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.DLJC)) OrElse arrRule.Contains("底梁及侧边") Then
                jclModuleInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Zd)) Then
                jclModuleInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.DBHJD)) Then
                jclModuleInterElem.colInterDBHJD = FilterIntersectElement(curEle, colDBHJD, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Jsj)) Then
                jclModuleInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Jzyjc)) Then
                ' The cross-element rule filters three caller-supplied collections into three
                ' separate fields, so the first, second and bottom crossing sets stay apart for
                ' the cover-area step.
                jclModuleInterElem.colInterJCL1 = FilterIntersectElement(curEle, colCrossJcl1, True)
                jclModuleInterElem.colInterJCL2 = FilterIntersectElement(curEle, colCrossJcl2, True)
                jclModuleInterElem.colBottomCrossJcl = FilterIntersectElement(curEle, colBottomCrossJcl, True)
            End If
            ' Either of two keyed strings enables this category; both fill the same `colInterTXJC`
            ' field.
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Txjc)) OrElse arrRule.Contains(GetStringByKeyNode(ConstantSet.TXJC1)) Then
                jclModuleInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Kjz)) Then
                jclModuleInterElem.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Qz)) Then
                jclModuleInterElem.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            ' The combined rule refills the same `colInterKJZ` and `colInterQZ` fields as the
            ' separate `Kjz` and `Qz` rules. When several of these rules are present, the later
            ' assignment replaces the earlier one.
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Kjz_Qz)) Then
                jclModuleInterElem.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
                jclModuleInterElem.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Girder)) Then
                jclModuleInterElem.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.LL)) Then
                jclModuleInterElem.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.TQ)) Then
                jclModuleInterElem.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.XJB)) Then
                jclModuleInterElem.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Dc)) Then
                ' The `Dc` and `ZM` rules filter `colDc1` and `colZM1`, not collections passed in
                ' by the caller.
                jclModuleInterElem.colInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.ZM)) Then
                jclModuleInterElem.colInterZM = FilterIntersectElement(curEle, colZM1, True)
            End If

        End If

        '(2). 获取独立构件的覆盖面积
        Dim isOneEle As Boolean = False
        ' These two collections are handed to the cover-area routine and read afterwards as
        ' sources of integer ids: element ids and the ids converted from the element to its body
        ' part.
        Dim colInterEleIdInt As New Collection
        Dim colInterXSIDInt As New Collection
        ' These start as `Nothing` and are passed to both cover-area calls, so any value the first
        ' call leaves in them is seen by the second.
        Dim oneJCLCoverlInfo As VolumeModuleInfo = Nothing
        Dim oneXSCoverlInfo As VolumeModuleInfo = Nothing
        ' Returns the per-category deduction values used below. `isOneEle` is read straight after
        ' this call, and its value decides whether this first result is kept.
        Dim indtJCLSideAndBottomArea = GetIndependentFoundationCoverArea(curEle, jclSolid, jclModuleFaceArr, jclModuleInterElem, oneJCLCoverlInfo, oneXSCoverlInfo, colInterEleIdInt, colInterXSIDInt, countItem, isOneEle)
        If isOneEle Then
            ' When `isOneEle` is set, the solid from `CreationClass.CreateGirderSolid(curEle)`
            ' replaces `jclSolid`, and the second routine's result overwrites the first. The same
            ' id collections are passed again, so ids may be added twice; the keyed loops further
            ' down absorb that.
            Dim girderSolidJCL = CreationClass.CreateGirderSolid(curEle)
            indtJCLSideAndBottomArea = GetIndependentFoundationCoverArea2(curEle, girderSolidJCL, jclModuleFaceArr, jclModuleInterElem, oneJCLCoverlInfo, oneXSCoverlInfo, colInterEleIdInt, colInterXSIDInt, countItem)
        End If
        '***********************************
        '2. 内部构件的计算规则
        '***********************************
        Dim sum = 0.0
        ' `stander` chooses the gross value: `True` uses the cross-section formula, `False` sums
        ' the actual face areas of the module.
        If stander Then
            '-------------------------------------------------
            '--1. 按规定，模数内除伸缩缝及加劲构件以外的与基床相接的所有构件(含基坑，设备池坑，检查井支护桩等)，
            '按构件截面最大外轮廓线长度计算即基层与杯口按外轮廓共同计算“平米”该平米面积从回填土内扣除。
            '计算公式：基层边线m*h（直墙墙高）按平米计量（含杯口）从地床内扣除m²
            '-------------------------------------------------
            calcResult.formula = GetStringByKeyNode(ConstantSet.JcOfJcl) & CTDbl(width / 1000) & "*" & CTDbl(height / 1000) & "*" & CTDbl(jclLen) & GetStringByKeyNode(ConstantSet.Clzj) & CTDbl(indtJCLSideAndBottomArea.interZJModule) & GetStringByKeyNode(ConstantSet.Clct) & CTDbl(indtJCLSideAndBottomArea.interHJDModule) & GetStringByKeyNode(ConstantSet.Clmtj) & CTDbl(indtJCLSideAndBottomArea.interMtjModule) & GetStringByKeyNode(ConstantSet.Clhj) & CTDbl(indtJCLSideAndBottomArea.interDlctModule) & GetStringByKeyNode(ConstantSet.Clzd) & CTDbl(indtJCLSideAndBottomArea.interZDModule) & GetStringByKeyNode(ConstantSet.Cljsj) & CTDbl(indtJCLSideAndBottomArea.interJsjModule) & GetStringByKeyNode(ConstantSet.CLDB) & CTDbl(indtJCLSideAndBottomArea.interPoleModule) & GetStringByKeyNode(ConstantSet.Cljcl) & CTDbl(indtJCLSideAndBottomArea.interJCLModule) & GetStringByKeyNode(ConstantSet.CLTxjc) & CTDbl(indtJCLSideAndBottomArea.interTXJCModule) & GetStringByKeyNode(ConstantSet.CLKjz) & CTDbl(indtJCLSideAndBottomArea.interKJZModule) & GetStringByKeyNode(ConstantSet.CLQZ) & CTDbl(indtJCLSideAndBottomArea.interQZModule) & GetStringByKeyNode(ConstantSet.CLGirder) & CTDbl(indtJCLSideAndBottomArea.interGirderModule) & GetStringByKeyNode(ConstantSet.CllL) & CTDbl(indtJCLSideAndBottomArea.interLLModule) & GetStringByKeyNode(ConstantSet.CLtq) & CTDbl(indtJCLSideAndBottomArea.interTQModule) & GetStringByKeyNode(ConstantSet.CLxjb) & CTDbl(indtJCLSideAndBottomArea.interXJBModule) & GetStringByKeyNode(ConstantSet.CLDc) & CTDbl(indtJCLSideAndBottomArea.interDcModule) & GetStringByKeyNode(ConstantSet.ClZM) & CTDbl(indtJCLSideAndBottomArea.interZMModule)
            ' The gross area is the bottom width plus two side heights, converted from millimetres
            ' to metres and multiplied by `jclLen`; then 17 deduction fields are subtracted. For
            ' example, width 600, height 400 and `jclLen` 10 give (0.6 + 0.4*2)*10 = 14. Nothing
            ' clamps the result at zero. The formula text prints `width*height*jclLen`, not this
            ' perimeter sum.
            calcResult.result = (width / 1000 + height / 1000 * 2) * jclLen - indtJCLSideAndBottomArea.interZJModule - indtJCLSideAndBottomArea.interHJDModule - _
                 indtJCLSideAndBottomArea.interMtjModule - indtJCLSideAndBottomArea.interDlctModule - indtJCLSideAndBottomArea.interZDModule - _
                 indtJCLSideAndBottomArea.interJsjModule - indtJCLSideAndBottomArea.interJCLModule - indtJCLSideAndBottomArea.interTXJCModule - indtJCLSideAndBottomArea.interKJZModule - _
                 indtJCLSideAndBottomArea.interQZModule - indtJCLSideAndBottomArea.interGirderModule - indtJCLSideAndBottomArea.interLLModule - indtJCLSideAndBottomArea.interTQModule - _
                 indtJCLSideAndBottomArea.interXJBModule - indtJCLSideAndBottomArea.interDcModule - indtJCLSideAndBottomArea.interPoleModule - indtJCLSideAndBottomArea.interZMModule
        Else
            '-------------------------------------------------
            '--2. 检查井的外轮廓面积（该面积从回填土内扣除）
            '-------------------------------------------------
            '计算模块内各个面的面积
            If jclModuleFaceArr IsNot Nothing AndAlso jclModuleFaceArr.Size > 0 Then
                ' `Face.Area` is in Revit's internal square feet, and multiplying by 0.3048 twice
                ' gives square metres. A face of 10 ft² adds about 0.929 m². A null or empty face
                ' array leaves `sum` at 0, so the result is just the negated deductions.
                For Each itemFace As Face In jclModuleFaceArr
                    sum += (itemFace.Area * 0.3048 * 0.3048)
                Next
            End If

            ' The formula string lists the face-area total and then each deduction with its label,
            ' in the same order as the standard branch. It should be kept in step with the
            ' subtraction below if a category is added.
            calcResult.formula = GetStringByKeyNode(ConstantSet.JCLCEMJ) & CTDbl(sum) & GetStringByKeyNode(ConstantSet.Clzj) & CTDbl(indtJCLSideAndBottomArea.interZJModule) & GetStringByKeyNode(ConstantSet.Clct) & CTDbl(indtJCLSideAndBottomArea.interHJDModule) & GetStringByKeyNode(ConstantSet.Clmtj) & CTDbl(indtJCLSideAndBottomArea.interMtjModule) & GetStringByKeyNode(ConstantSet.Clhj) & CTDbl(indtJCLSideAndBottomArea.interDlctModule) & GetStringByKeyNode(ConstantSet.Clzd) & CTDbl(indtJCLSideAndBottomArea.interZDModule) & GetStringByKeyNode(ConstantSet.Cljsj) & CTDbl(indtJCLSideAndBottomArea.interJsjModule) & GetStringByKeyNode(ConstantSet.CLDB) & CTDbl(indtJCLSideAndBottomArea.interPoleModule) & GetStringByKeyNode(ConstantSet.Cljcl) & CTDbl(indtJCLSideAndBottomArea.interJCLModule) & GetStringByKeyNode(ConstantSet.CLTxjc) & CTDbl(indtJCLSideAndBottomArea.interTXJCModule) & GetStringByKeyNode(ConstantSet.CLKjz) & CTDbl(indtJCLSideAndBottomArea.interKJZModule) & GetStringByKeyNode(ConstantSet.CLQZ) & CTDbl(indtJCLSideAndBottomArea.interQZModule) & GetStringByKeyNode(ConstantSet.CLGirder) & CTDbl(indtJCLSideAndBottomArea.interGirderModule) & GetStringByKeyNode(ConstantSet.CllL) & CTDbl(indtJCLSideAndBottomArea.interLLModule) & GetStringByKeyNode(ConstantSet.CLtq) & CTDbl(indtJCLSideAndBottomArea.interTQModule) & GetStringByKeyNode(ConstantSet.CLxjb) & CTDbl(indtJCLSideAndBottomArea.interXJBModule) & GetStringByKeyNode(ConstantSet.CLDc) & CTDbl(indtJCLSideAndBottomArea.interDcModule) & GetStringByKeyNode(ConstantSet.ClZM) & CTDbl(indtJCLSideAndBottomArea.interZMModule)
            ' Subtracts the same 17 deduction fields as the standard branch, so the two routes
            ' differ only in their gross value.
            calcResult.result = sum - indtJCLSideAndBottomArea.interZJModule - indtJCLSideAndBottomArea.interHJDModule - _
                 indtJCLSideAndBottomArea.interMtjModule - indtJCLSideAndBottomArea.interDlctModule - indtJCLSideAndBottomArea.interZDModule - _
                 indtJCLSideAndBottomArea.interJsjModule - indtJCLSideAndBottomArea.interJCLModule - indtJCLSideAndBottomArea.interTXJCModule - indtJCLSideAndBottomArea.interKJZModule - _
                 indtJCLSideAndBottomArea.interQZModule - indtJCLSideAndBottomArea.interGirderModule - indtJCLSideAndBottomArea.interLLModule - indtJCLSideAndBottomArea.interTQModule - _
                 indtJCLSideAndBottomArea.interXJBModule - indtJCLSideAndBottomArea.interDcModule - indtJCLSideAndBottomArea.interPoleModule - indtJCLSideAndBottomArea.interZMModule
        End If


        '***********************************
        '3. 检查是否存在基础覆盖区域
        '***********************************

        '(3). 将独立构件的数据转换成需要排查的操作
        For Each itemInt As Integer In colInterEleIdInt
            ' Calling `Collection.Add` with a key that already exists raises an error. This
            ' `Contains` guard is what lets the same id arrive from both cover-area calls, or from
            ' both source collections, without failing.
            If Not colInterID.Contains(itemInt) Then
                colInterID.Add(itemInt, itemInt.ToString)
            End If
        Next
        '(3). 将独立的构件进行转换：检查井->井身
        For Each itemInt As Integer In colInterXSIDInt
            ' Body-part ids go into the same keyed collection as element ids. An id present in
            ' both lists is recorded once.
            If Not colInterID.Contains(itemInt) Then
                colInterID.Add(itemInt, itemInt.ToString)
            End If
        Next

        '***********************************
        '5. 可能存在的问题检查
        '***********************************
        GetDedectionsCheckContent(jclModuleFaceArr, colInterID, MemoryProperDataClass.CurType, countItem, calcResult)
        Return

    End Sub

#Region "计算防水保温层的面积、体积"
    ''' <summary>
    ''' 计算防水保温层的面积、体积
    ''' </summary>
    Public Sub CalcJclFSXS(ByVal jclSolid As Solid,
                           ByVal diffOtherSolid As Solid,
                           ByVal XSHeight As Double,
                           ByVal arrRule As ArrayList,
                           ByVal colVolCrossJcl As Collection,
                           ByRef calcResult As CalcResult,
                           ByVal countItem As String)
        '***********************************
        '1. 模块和构件的关联信息
        '***********************************
        '(1). 获取模块的截面相交信息
        Dim jclModuleInterElem As New JCLInterElem
        ''内部构件的明细
        Dim fillEleReason As New Collection

        '(2). 判断该构件是否在该模数内
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' Unlike the other methods, the `Mtj` rule here also calls `AddTwoCollection` on the
            ' slab-edge and `Mtj` results right after filling them. This step depends on both
            ' fields being set first, so the three lines must stay in this order.
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Mtj)) Then
                jclModuleInterElem.colInterMtj = FilterIntersectElement(curEle, colMtj, True)
                jclModuleInterElem.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
                AddTwoCollection(Nothing, jclModuleInterElem.colInterSlabEdge, jclModuleInterElem.colInterMtj)
            End If
            ' This method checks the `Zjgl` key for this category, as `CalcJclSideAndBottomArea`
            ' does; `CalcJclQZJSJ` checks `ZJ` instead.
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Zjgl)) Then
                jclModuleInterElem.colInterZJ = FilterIntersectElement(curEle, colZJ, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.DLJC)) OrElse arrRule.Contains("底梁及侧边") Then
                jclModuleInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.DBHJD)) Then
                jclModuleInterElem.colInterDBHJD = FilterIntersectElement(curEle, colDBHJD, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Jsj)) Then
                jclModuleInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Jzyjc)) Then
                ' Here a single caller collection, `colVolCrossJcl`, fills `colInterJCL`, rather
                ' than the three crossing sets used by the area methods.
                jclModuleInterElem.colInterJCL = FilterIntersectElement(curEle, colVolCrossJcl, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Kjz)) Then
                jclModuleInterElem.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Qz)) Then
                jclModuleInterElem.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Kjz_Qz)) Then
                jclModuleInterElem.colInterKJZ = FilterIntersectElement(curEle, colKJZ, True)
                jclModuleInterElem.colInterQZ = FilterIntersectElement(curEle, colQZ, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Girder)) Then
                jclModuleInterElem.colInterGirder = FilterIntersectElement(curEle, colGirder, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.LL)) Then
                jclModuleInterElem.colInterLL = FilterIntersectElement(curEle, colLL, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.TQ)) Then
                jclModuleInterElem.colInterTQ = FilterIntersectElement(curEle, colTQ, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.XJB)) Then
                jclModuleInterElem.colInterXJB = FilterIntersectElement(curEle, colXJB, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Zd)) Then
                jclModuleInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If
            ' No `Dc` or `ZM` rule is evaluated in this method. Those categories never reach
            ' `GetFsInterLen`, and no `Dc` or `ZM` deduction appears in the formula below.
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Txjc)) OrElse arrRule.Contains(GetStringByKeyNode(ConstantSet.TXJC1)) Then
                jclModuleInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
        End If

        '***********************************
        '2. 内部构件的计算规则，以及内部构件明细
        '***********************************
        '(1). 获取灰土与内部构件坐标系一致的面
        Dim originalFaceArray As FaceArray = GetJCLFSDownExtendFaceArr(jclSolid, colDBFS)
        ' `sum` accumulates edge lengths in millimetres, not areas. The gross quantity here is a
        ' perimeter that is later multiplied by a height.
        Dim sum = 0.0
        ' Collects the same curves that are summed, so `GetFsInterLen` measures its deductions
        ' against exactly the edges counted in `sum`.
        Dim resultCurveArr As New CurveArray
        ' If no faces come back, `sum` stays 0 and the curve array stays empty, so the result is
        ' the negated deduction total times the height.
        If originalFaceArray IsNot Nothing Then
            Dim curveArr As CurveArray = Nothing
            For Each subFace As Face In originalFaceArray
                ' Edges are taken face by face. An edge shared by two faces is therefore counted
                ' once for each face, both in `sum` and in `resultCurveArr`.
                curveArr = CalcGeometry3D.GetFaceEdgesToCurveArray(subFace)
                ' A face that yields no edges is skipped instead of stopping the loop.
                If curveArr Is Nothing OrElse curveArr.Size = 0 Then Continue For
                For Each subLine As Curve In curveArr
                    ' `Curve.Length` is in feet; multiplying by 304.8 gives millimetres. An edge
                    ' of 40 ft adds 12192 mm.
                    sum += (subLine.Length * 304.8)
                    resultCurveArr.Append(subLine)
                Next
            Next
        End If

        ' Returns deduction lengths per category. `fillEleReason` starts empty and is passed in,
        ' so the detail of interior elements is gathered inside this call.
        Dim fsJCLInterLenInfo = GetFsInterLen(curEle, resultCurveArr, jclModuleInterElem, fillEleReason)


        ' The gross length is printed in metres (`sum`/1000), and the deduction lengths are
        ' printed as returned. The height is printed in metres from `XSHeight` in millimetres.
        calcResult.formula = GetStringByKeyNode(ConstantSet.JclYDMJ) & CTDbl(sum / 1000) _
                             & GetStringByKeyNode(ConstantSet.Clzj) & CTDbl(fsJCLInterLenInfo.interZjLen) _
                             & GetStringByKeyNode(ConstantSet.Clmtj) & CTDbl(fsJCLInterLenInfo.interMtjLen) _
                             & GetStringByKeyNode(ConstantSet.Clhj) & CTDbl(fsJCLInterLenInfo.interDLJCLen) _
                             & GetStringByKeyNode(ConstantSet.Clzd) & CTDbl(fsJCLInterLenInfo.interZDLen) _
                             & GetStringByKeyNode(ConstantSet.Clct) & CTDbl(fsJCLInterLenInfo.interDBHJDLen) _
                             & GetStringByKeyNode(ConstantSet.Cljsj) & CTDbl(fsJCLInterLenInfo.interJSJLen) _
                             & GetStringByKeyNode(ConstantSet.CLDB) & CTDbl(fsJCLInterLenInfo.interPoleLen) _
                             & GetStringByKeyNode(ConstantSet.Cljcl) & CTDbl(fsJCLInterLenInfo.interJCLLen) _
                             & GetStringByKeyNode(ConstantSet.CLKjz) & CTDbl(fsJCLInterLenInfo.interKJZLen) _
                             & GetStringByKeyNode(ConstantSet.CLQZ) & CTDbl(fsJCLInterLenInfo.interQZLen) _
                             & GetStringByKeyNode(ConstantSet.CLGirder) & CTDbl(fsJCLInterLenInfo.interGirderLen) _
                             & GetStringByKeyNode(ConstantSet.CllL) & CTDbl(fsJCLInterLenInfo.interLLLen) _
                             & GetStringByKeyNode(ConstantSet.CLtq) & CTDbl(fsJCLInterLenInfo.interTQLen) _
                             & GetStringByKeyNode(ConstantSet.CLxjb) & CTDbl(fsJCLInterLenInfo.interXJBLen) _
                             & GetStringByKeyNode(ConstantSet.CLTxjc) & CTDbl(fsJCLInterLenInfo.interTXJCLen) _
                             & GetStringByKeyNode(ConstantSet.TXHuTuHeight) & CTDbl(XSHeight / 1000)
        ' Subtracts 15 deduction lengths from the perimeter in metres, then multiplies by
        ' `XSHeight`/1000. For example, a 12.192 m perimeter with 2 m of deductions and `XSHeight`
        ' 300 gives (12.192 − 2)*0.3 ≈ 3.058. A negative net length gives a negative volume, since
        ' nothing clamps it.
        calcResult.result = ((sum / 1000) - fsJCLInterLenInfo.interZjLen - fsJCLInterLenInfo.interMtjLen - fsJCLInterLenInfo.interDLJCLen - fsJCLInterLenInfo.interZDLen - fsJCLInterLenInfo.interDBHJDLen - fsJCLInterLenInfo.interJSJLen - _
                            fsJCLInterLenInfo.interPoleLen - fsJCLInterLenInfo.interJCLLen - fsJCLInterLenInfo.interKJZLen - fsJCLInterLenInfo.interQZLen - fsJCLInterLenInfo.interGirderLen - fsJCLInterLenInfo.interLLLen - fsJCLInterLenInfo.interTQLen - fsJCLInterLenInfo.interXJBLen - fsJCLInterLenInfo.interTXJCLen) * XSHeight / 1000
        Return
    End Sub
#End Region

    ''' <summary>
    ''' Builds a side-area quantity from `height` and `jsjLen`, minus deductions that
    ''' `GetSideModuleInfo` derives from the cover-area result together with `oneJCLCoverlInfo`. Its
    ''' rule handling differs from `CalcJclSideAndBottomArea` in a few places: the `ZJ` key replaces
    ''' `Zjgl`, and the combined column rule fills `colInterPole` from `colPole`.
    ''' </summary>
    Public Sub CalcJclQZJSJ(ByVal jclSolid As Solid,
                            ByVal jclModuleFaceArr As FaceArray,
                            ByVal jclLen As Double,
                            ByVal jsjLen As Double,
                            ByVal arrRule As ArrayList,
                            ByVal colCrossJcl1 As Collection,
                            ByVal colCrossJcl2 As Collection,
                            ByVal colBottomCrossJcl As Collection,
                            ByRef calcResult As CalcResult,
                            ByVal countItem As String)
        '***********************************
        '1. 模块和构件的关联信息
        '***********************************
        '(1). 获取模块的截面相交信息
        Dim jclModuleInterElem As New JCLInterElem
        ' Collects only the element ids from the cover-area step for the final check; body-part
        ' ids are not added here.
        Dim colInterID2 As New Collection
        '(2). 判断该构件是否在该模数内
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.ZJ)) Then
                jclModuleInterElem.colInterZJ = FilterIntersectElement(curEle, colZJ, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Mtj)) Then
                jclModuleInterElem.colInterMtj = FilterIntersectElement(curEle, colMtj, True)
                jclModuleInterElem.colInterSlabEdge = FilterIntersectElement(curEle, colSlabEdge, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.DLJC)) OrElse arrRule.Contains("底梁及侧边") Then
                jclModuleInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Zd)) Then
                jclModuleInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.DBHJD)) Then
                jclModuleInterElem.colInterDBHJD = FilterIntersectElement(curEle, colDBHJD, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Jsj)) Then
                jclModuleInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            ' The combined rule fills the pole field rather than the `KJZ` and `QZ` fields, so
            ' those two categories are not filtered in this method.
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Kjz_Qz)) Then
                jclModuleInterElem.colInterPole = FilterIntersectElement(curEle, colPole, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Jzyjc)) Then
                jclModuleInterElem.colInterJCL1 = FilterIntersectElement(curEle, colCrossJcl1, True)
                jclModuleInterElem.colInterJCL2 = FilterIntersectElement(curEle, colCrossJcl2, True)
                jclModuleInterElem.colBottomCrossJcl = FilterIntersectElement(curEle, colBottomCrossJcl, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Txjc)) OrElse arrRule.Contains(GetStringByKeyNode(ConstantSet.TXJC1)) Then
                jclModuleInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.Dc)) Then
                jclModuleInterElem.colInterDC = FilterIntersectElement(curEle, colDc1, True)
            End If
            If arrRule.Contains(GetStringByKeyNode(ConstantSet.ZM)) Then
                jclModuleInterElem.colInterZM = FilterIntersectElement(curEle, colZM1, True)
            End If
        End If

        '(2). 获取独立构件的覆盖面积
        Dim isOneEle As Boolean = False
        Dim colInterEleIdInt As New Collection
        Dim colInterXSIDInt As New Collection
        Dim oneJCLCoverlInfo As VolumeModuleInfo = Nothing
        Dim oneXSCoverlInfo As VolumeModuleInfo = Nothing
        ' Same two-stage cover-area lookup as in `CalcJclSideAndBottomArea`. `oneJCLCoverlInfo`
        ' must be left set by these calls, because `GetSideModuleInfo` reads it next.
        Dim indtJCLSideAndBottomArea = GetIndependentFoundationCoverArea(curEle, jclSolid, jclModuleFaceArr, jclModuleInterElem, oneJCLCoverlInfo, oneXSCoverlInfo, colInterEleIdInt, colInterXSIDInt, countItem, isOneEle)
        If isOneEle Then
            Dim girderSolidJCL = CreationClass.CreateGirderSolid(curEle)
            indtJCLSideAndBottomArea = GetIndependentFoundationCoverArea2(curEle, girderSolidJCL, jclModuleFaceArr, jclModuleInterElem, oneJCLCoverlInfo, oneXSCoverlInfo, colInterEleIdInt, colInterXSIDInt, countItem)
        End If
        '(3). 将侧面面积去除内部构件的体积
        Dim jclSideInterInfo As VolumeModuleInfo = GetSideModuleInfo(indtJCLSideAndBottomArea, oneJCLCoverlInfo)
        '***********************************
        '2. 内部构件的计算规则
        '***********************************
        calcResult.formula = GetStringByKeyNode(ConstantSet.TJCHeight) & CTDbl(height / 1000) _
                             & GetStringByKeyNode(ConstantSet.JCLLen) & CTDbl(jclLen) _
                             & GetStringByKeyNode(ConstantSet.Jzjsjl) & CTDbl(jclLen - jsjLen) _
                             & GetStringByKeyNode(ConstantSet.Clzj) & CTDbl(jclSideInterInfo.interZJModule) _
                             & GetStringByKeyNode(ConstantSet.Clct) & CTDbl(jclSideInterInfo.interHJDModule) _
                             & GetStringByKeyNode(ConstantSet.Clmtj) & CTDbl(jclSideInterInfo.interMtjModule) _
                             & GetStringByKeyNode(ConstantSet.Clhj) & CTDbl(jclSideInterInfo.interDlctModule) _
                             & GetStringByKeyNode(ConstantSet.Clzd) & CTDbl(jclSideInterInfo.interZDModule) _
                             & GetStringByKeyNode(ConstantSet.Cljsj) & CTDbl(jclSideInterInfo.interJsjModule) _
                             & GetStringByKeyNode(ConstantSet.CLDB) & CTDbl(jclSideInterInfo.interPoleModule) _
                             & GetStringByKeyNode(ConstantSet.Cljcl) & CTDbl(jclSideInterInfo.interJCLModule) _
                             & GetStringByKeyNode(ConstantSet.CLTxjc) & CTDbl(jclSideInterInfo.interTXJCModule) _
                             & GetStringByKeyNode(ConstantSet.CLDc) & CTDbl(jclSideInterInfo.interDcModule) _
                             & GetStringByKeyNode(ConstantSet.ClZM) & CTDbl(jclSideInterInfo.interZMModule)
        ' The gross value is two side heights in metres times `jsjLen`; `jclLen` does not enter
        ' the result, only the formula text, which prints `jclLen` and `jclLen − jsjLen`. For
        ' example, height 400 and `jsjLen` 5 give 0.4*2*5 = 4. Eleven deductions are then
        ' subtracted, with no clamp at zero.
        calcResult.result = (height / 1000 * 2 * jsjLen) - jclSideInterInfo.interZJModule - jclSideInterInfo.interHJDModule - jclSideInterInfo.interMtjModule - jclSideInterInfo.interDlctModule - jclSideInterInfo.interZDModule - _
                            jclSideInterInfo.interJsjModule - jclSideInterInfo.interJCLModule - jclSideInterInfo.interTXJCModule - _
                            jclSideInterInfo.interDcModule - jclSideInterInfo.interPoleModule - jclSideInterInfo.interZMModule
        '***********************************
        '5. 可能存在的问题检查
        '***********************************
        For Each itemInt As Integer In colInterEleIdInt
            ' The keyed `Add` would fail on a repeated id, and `colInterEleIdInt` may hold repeats
            ' after both cover-area calls. This guard keeps one entry per id.
            If Not colInterID2.Contains(itemInt) Then
                colInterID2.Add(itemInt, itemInt.ToString)
            End If
        Next

        ' Runs last, after `calcResult` is filled, using only the element ids gathered just above.
        GetDedectionsCheckContent(jclModuleFaceArr, colInterID2, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
