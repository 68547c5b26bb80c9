' Computes the volume and formwork area of one element of the current type, each reduced by the
' parts it shares with neighbouring elements. Calc runs the steps in a fixed order. It resets the
' instance collections, then sorts every element that meets this one into them by class name. Next
' it reads this element's top and bottom heights and the support-point elevation, and finally
' calls CalcLJY. CalcLJY builds the element's union solid once and gives each of five handled
' quantity items a rule list. CalcLjyVol and CalcLjyArea turn that list into a choice of
' collections to deduct, then GetSubVol or GetMouldAarea measure what is shared. The two shared
' helpers at the end cache an element's heights and a horizontal outline in collections keyed by
' the element id as a string.
Imports Func.CommonClass
Imports Autodesk.Revit.DB
Imports CptLib
Imports CptLib.CalcClass
Imports CptLib.CommonClass
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports RevitLib

Public Class LJYClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 939
    ''' <summary>
    ''' Set in Calc as upheight minus downHeight, in millimetres.
    ''' </summary>
    Dim height As Integer
    ''' <summary>
    ''' Top and bottom of the element in whole millimetres. GetLJYAbsoluteUDHeight fills them
    ''' through ByRef Double parameters, so the values are converted back to Integer when that call
    ''' returns.
    ''' </summary>
    Dim upheight As Integer = 0
    Dim downHeight As Integer = 0
    ''' <summary>
    ''' Support-point elevation in millimetres. CalcLJY uses upheight minus this value both as the
    ''' height written into the characteristic and as the value compared with PubModule.CGCondition.
    ''' </summary>
    Dim zcDownHeight As Integer = 0
    ''' <summary>
    ''' One collection per neighbour category, filled in GetAllLJYInterElems. Elements are added
    ''' without keys, and one element can sit in two of them: colPole receives every element that
    ''' goes into colKJZ or colQZ.
    ''' </summary>
    Dim colPole As Collection = Nothing
    Dim colKJZ As Collection = Nothing
    Dim colQZ As Collection = Nothing
    Dim colFloor As Collection = Nothing
    Dim colTwall As Collection = Nothing
    Dim colGirder As Collection = Nothing
    Dim colLJY As Collection = Nothing
    Dim colJCL As Collection = Nothing
    Dim colJSJ As Collection = Nothing
    Dim colMTJ As Collection = Nothing
    Dim colSBJC As Collection = Nothing
    Dim colTXJC As Collection = Nothing
    Dim colDLJC As Collection = Nothing
    ''' <summary>
    ''' Volumes in cubic metres shared with each neighbour category. A field stays 0 when its
    ''' category is not deducted under the current rule list.
    ''' </summary>
    Private Class LjyVolInfo
        Public interPoleVol As Double = 0 '相交柱的体积
        Public interKJZVol As Double = 0 '相交框架柱的体积
        Public interQZVol As Double = 0
        Public interFloorVol As Double = 0
        Public interTwallVol As Double = 0 '相交砼墙的体积
        Public interGirderVol As Double = 0 '相交梁的体积
        Public interJCLVol As Double = 0
        Public interLJYVol As Double = 0

        Public interJSJVol As Double = 0 '相交集水井
        Public interMTJVol As Double = 0
        Public interSBJCVol As Double = 0
        Public interTXJCVol As Double = 0
        Public interDLJCVol As Double = 0
    End Class
    ''' <summary>
    ''' Formwork areas in square metres shared with each neighbour category. There are no KJZ, QZ or
    ''' LJY fields, so area deductions never include those three collections.
    ''' </summary>
    Private Class LjyMoudleInfo
        Public interPoleMoudle As Double = 0 '相交柱的模板面积
        Public interFloorMoudle As Double = 0
        Public interTwallMoudle As Double = 0 '相交砼墙的模板面积
        Public interGirderMoudle As Double = 0 '相交梁的模板面积
        Public interJCLMoudle As Double = 0
        Public interMTJMoudle As Double = 0
        Public interJSJMoudle As Double = 0 '相交集水井
        Public interSBJCMoudle As Double = 0
        Public interTXJCMoudle As Double = 0
        Public interDLJCMoudle As Double = 0
    End Class
    ''' <summary>
    ''' Sets calcResult.formula and calcResult.result for one volume item. For example, vol 2.0 with
    ''' 0.1 shared with poles and 0.05 with girders gives a result of 1.85. The shared volumes come
    ''' from GetSubVol over only the collections that arrRule enables.
    ''' </summary>
    Private Sub CalcLjyVol(solid As Solid, vol As Double, strVol As String, isCX As Boolean, arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String)
        ' These locals shadow the instance fields of the same names and start as Nothing. A
        ' category is passed on only when arrRule holds its constant, which is why the instance
        ' collections are read through Me.
        Dim colPole As Collection = Nothing
        Dim colKJZ As Collection = Nothing
        Dim colQZ As Collection = Nothing
        Dim colTwall As Collection = Nothing
        Dim colJCL As Collection = Nothing
        Dim colJSJ As Collection = Nothing
        Dim colMTJ As Collection = Nothing
        Dim colSBJC As Collection = Nothing
        Dim colTXJC As Collection = Nothing
        Dim colDLJC As Collection = Nothing
        Dim colGirder As Collection = Nothing
        Dim colFloor As Collection = Nothing
        Dim colLJY As Collection = Nothing
        Dim col3DCheckId As New Collection()
        ' With a Nothing or empty rule list, every local stays Nothing. GetSubVol then returns all
        ' zeros and the result equals vol.
        If (Not arrRule Is Nothing) AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ZHUSAN) Then
                colKJZ = Me.colKJZ
            End If
            If arrRule.Contains(QIANGSAN) Then
                colQZ = Me.colQZ
            End If
            If arrRule.Contains(ZHUDUN) Then
                colPole = Me.colPole
            End If
            If arrRule.Contains(TWALL) Then
                colTwall = Me.colTwall
            End If
            If arrRule.Contains(JINGSAN) Then
                colJCL = Me.colJCL
            End If
            If arrRule.Contains(JSJ) Then
                colJSJ = Me.colJSJ
            End If
            If arrRule.Contains(MUTAIJI) Then
                colMTJ = Me.colMTJ
            End If
            If arrRule.Contains(SBJC) Then
                colSBJC = Me.colSBJC
            End If
            ' Either of two rule constants switches on the same collection; the same pattern holds
            ' for colDLJC below.
            If arrRule.Contains(TXJC_TI) OrElse arrRule.Contains(TXJC_TI1) Then
                colTXJC = Me.colTXJC
            End If
            If arrRule.Contains(TXJC_GG1) OrElse arrRule.Contains(TXJC_GG2) Then
                colDLJC = Me.colDLJC
            End If
            If arrRule.Contains(LILIANGSU) Then
                colGirder = Me.colGirder
            End If
            If arrRule.Contains(DILOUCENG) Then
                colFloor = Me.colFloor
            End If
            If arrRule.Contains(LJSGJ) Then
                colLJY = Me.colLJY
            End If
        End If

        Dim volInfo As LjyVolInfo = GetSubVol(solid, colPole, colKJZ,
                                            colQZ, colTwall, colJCL, colJSJ, colMTJ, colSBJC, colTXJC, colDLJC, colGirder, colFloor, colLJY, col3DCheckId, countItem)
        ' When the length, height and thickness parameters could all be read, the formula starts
        ' from the parametric expression in strVol. Otherwise it starts from the measured volume.
        ' The two branches list the deductions in a different order, but the result below
        ' subtracts the same thirteen values either way.
        If isCX AndAlso strVol.Length > 0 Then
            calcResult.formula = strVol &
        ZB &
        CTDbl(volInfo.interPoleVol) & SUBPOINT & CTDbl(volInfo.interKJZVol) & SUBPOINT & CTDbl(volInfo.interQZVol) & SUBPOINT & CTDbl(volInfo.interLJYVol) & SUBPOINT &
        CTDbl(volInfo.interTwallVol) & SUBPOINT & CTDbl(volInfo.interGirderVol) & SUBPOINT &
        CTDbl(volInfo.interJSJVol) & SUBPOINT & CTDbl(volInfo.interJCLVol) & SUBPOINT & CTDbl(volInfo.interMTJVol) & SUBPOINT & CTDbl(volInfo.interSBJCVol) & SUBPOINT & CTDbl(volInfo.interTXJCVol) & SUBPOINT & CTDbl(volInfo.interDLJCVol) & SUBPOINT & CTDbl(volInfo.interFloorVol)
        Else
            calcResult.formula = OPERATORS & CTDbl(vol) &
        ZB &
        CTDbl(volInfo.interPoleVol) & SUBPOINT & CTDbl(volInfo.interKJZVol) & SUBPOINT & CTDbl(volInfo.interQZVol) & SUBPOINT & CTDbl(volInfo.interJSJVol) & SUBPOINT & CTDbl(volInfo.interLJYVol) & SUBPOINT & CTDbl(volInfo.interJCLVol) & SUBPOINT & CTDbl(volInfo.interMTJVol) & SUBPOINT & CTDbl(volInfo.interSBJCVol) & SUBPOINT & CTDbl(volInfo.interTXJCVol) & SUBPOINT & CTDbl(volInfo.interDLJCVol) & SUBPOINT & CTDbl(volInfo.interTwallVol) & SUBPOINT & CTDbl(volInfo.interGirderVol) & SUBPOINT & CTDbl(volInfo.interFloorVol)
        End If
        ' All thirteen shared volumes are subtracted here, including any that are zero.
        calcResult.result = vol -
        volInfo.interPoleVol - volInfo.interKJZVol - volInfo.interQZVol - volInfo.interLJYVol - volInfo.interTwallVol - volInfo.interGirderVol - volInfo.interFloorVol - volInfo.interJSJVol - volInfo.interJCLVol - volInfo.interMTJVol - volInfo.interSBJCVol - volInfo.interTXJCVol - volInfo.interDLJCVol
        ' Records the ids gathered in col3DCheckId against the element for this item.
        GetDedectionsCheckContent(curEle, col3DCheckId, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Area counterpart of CalcLjyVol. Only ten categories can be deducted, since colKJZ, colQZ and
    ''' colLJY are never passed to GetMouldAarea.
    ''' </summary>
    Private Sub CalcLjyArea(solid As Solid, area As Double, arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String)
        Dim colPole As Collection = Nothing
        Dim colTwall As Collection = Nothing
        Dim colJCL As Collection = Nothing
        Dim colJSJ As Collection = Nothing
        Dim colMTJ As Collection = Nothing
        Dim colGirder As Collection = Nothing
        Dim colFloor As Collection = Nothing
        Dim colSBJC As Collection = Nothing
        Dim colTXJC As Collection = Nothing
        Dim colDLJC As Collection = Nothing
        Dim col3DCheckId As New Collection()
        If (Not arrRule Is Nothing) AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ZHUDUN) Then
                colPole = Me.colPole
            End If
            If arrRule.Contains(TWALL) Then
                colTwall = Me.colTwall
            End If
            If arrRule.Contains(JINGSAN) Then
                colJCL = Me.colJCL
            End If
            If arrRule.Contains(JSJ) Then
                colJSJ = Me.colJSJ
            End If
            If arrRule.Contains(MUTAIJI) Then
                colMTJ = Me.colMTJ
            End If
            If arrRule.Contains(SBJC) Then
                colSBJC = Me.colSBJC
            End If
            If arrRule.Contains(TXJC_TI) OrElse arrRule.Contains(TXJC_TI1) Then
                colTXJC = Me.colTXJC
            End If
            If arrRule.Contains(TXJC_GG1) OrElse arrRule.Contains(TXJC_GG2) Then
                colDLJC = Me.colDLJC
            End If
            If arrRule.Contains(LILIANGSU) Then
                colGirder = Me.colGirder
            End If
            If arrRule.Contains(DILOUCENG) Then
                colFloor = Me.colFloor
            End If
        End If
        ' The labelled formula shows the gross area first, then the shared areas in groups under
        ' their own label constants, so a result can be checked by hand.
        Dim moudleInfo As LjyMoudleInfo = GetMouldAarea(solid, colPole, colTwall, colJCL, colJSJ, colMTJ, colSBJC, colTXJC, colDLJC, colGirder, colFloor, col3DCheckId, countItem)
        '设置计算公式方便校核
        calcResult.formula = JSMJ &
        CTDbl(area) &
        QJMJ &
        CTDbl(moudleInfo.interPoleMoudle) & SUBPOINT & CTDbl(moudleInfo.interJSJMoudle) & SUBPOINT & CTDbl(moudleInfo.interJCLMoudle) & SUBPOINT & CTDbl(moudleInfo.interMTJMoudle) & SUBPOINT & CTDbl(moudleInfo.interSBJCMoudle) & SUBPOINT & CTDbl(moudleInfo.interTXJCMoudle) & SUBPOINT & CTDbl(moudleInfo.interDLJCMoudle) &
        ZMBMJ & CTDbl(moudleInfo.interTwallMoudle) &
        TLJMJ &
        CTDbl(moudleInfo.interGirderMoudle) &
        DLCMJ &
        CTDbl(moudleInfo.interFloorMoudle)
        ' For example, a gross area of 12.0 with 1.5 under walls and 0.6 under floors gives 9.9.
        calcResult.result = area -
            moudleInfo.interPoleMoudle - moudleInfo.interTwallMoudle - moudleInfo.interGirderMoudle - moudleInfo.interFloorMoudle - moudleInfo.interJSJMoudle - moudleInfo.interJCLMoudle - moudleInfo.interMTJMoudle - moudleInfo.interSBJCMoudle - moudleInfo.interTXJCMoudle - moudleInfo.interDLJCMoudle
        ' Unlike the volume path, the check content here is built from the solid's faces rather
        ' than from the element.
        GetDedectionsCheckContent(solid.Faces, col3DCheckId, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' InitIntersectComponent must run before GetAllLJYInterElems, because Collection.Add on a
    ''' field that is still Nothing would throw.
    ''' </summary>
    Public Overrides Sub Calc()
        SetPosValue(True)

        '初始化相交构件
        InitIntersectComponent()
        GetAllLJYInterElems(curEle.Document, curEle)
        ' Takes cached heights when this element id has already been measured.
        GetLJYAbsoluteUDHeight(PubModule.m_doc, curEle, upheight, downHeight)
        height = upheight - downHeight
        '获取支承桩底部标高
        zcDownHeight = Elevation.GetColumnSupportingPointElevation(PubModule.m_doc, PubModule.m_app, curEle, PubModule.listProjectLevel, colFloor, Nothing)
        CalcLJY()
    End Sub
    ''' <summary>
    ''' Builds one CalcResult per handled item for the standard rule and, when separate, one for the
    ''' list rule. Results are keyed by item name, so a repeated name in arrClass would make
    ''' Collection.Add throw.
    ''' </summary>
    Private Sub CalcLJY()
        Dim isCX As Boolean = True
        Dim strVol As String = ""
        ' The parameters are read as internal feet and multiplied by 304.8 into millimetres, then
        ' rounded into Integer. For example, 9.84252 ft gives 3000 mm, which reaches CTDbl as 3
        ' after division by 1000.
        Try
            Dim length As Integer = RevitVersionClass.GetElemParameter(curEle, FigureMathUnicode_L).AsDouble * 304.8
            Dim highth As Integer = RevitVersionClass.GetElemParameter(curEle, FigureMathUnicode_H).AsDouble * 304.8
            Dim thickness As Integer = RevitVersionClass.GetElemParameter(curEle, FigureMathUnicode_T).AsDouble * 304.8

            ' With L=3000, H=1500 and T=300, the values 3, 1.5 and 0.3 are passed to CTDbl between
            ' the label and unit constants.
            strVol = VLJSTI & CTDbl(length / 1000) & OPERATORS & CTDbl(highth / 1000) & VUNITPARENTHESES & CTDbl(thickness / 1000) & ",3}"
        Catch ex As Exception
            ' If any of the three parameters is missing or unreadable, CalcLjyVol falls back to
            ' the measured volume in its formula.
            isCX = False
        End Try
        ' The union solid is built once and shared by every item. Its volume and surface area,
        ' held in feet, are converted to cubic and square metres; 1 cubic foot becomes about
        ' 0.0283 cubic metres.
        Dim solid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        Dim vol As Double = solid.Volume * 0.3048 * 0.3048 * 0.3048
        Dim area As Double = solid.SurfaceArea * 0.3048 * 0.3048
        '添加强度等级
        Dim iStrength As Integer = -1
        Dim jStrength As Integer = -1
        Dim curStrengthClass As String = String.Empty
        Dim curStrength As String = ""
        ' Fills the strength indices and strength text. IsMs then classifies the returned strength
        ' class.
        GetTQD(curEle, CurStrength_TQD, iStrength, jStrength, curStrengthClass, curStrength)
        Dim isMsStrength As Boolean = IsMs(curStrengthClass)
        '获取所有名称
        Dim arrClass As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim colResults As New Collection
        Dim calcResultsQD As New Collection
        Dim curTypeClass As String = MemoryProperDataClass.CurType
        Dim curValueItem As String = String.Empty
        Dim curCharacteristic As String = ""
        ' The characteristic string grows by appending in order: element data, strength, the
        ' height from support point in metres (for example (1500 - (-3000)) / 1000 = 4.5), then
        ' annotation.
        AddCharacteristic(curEle, curCharacteristic)
        AddTQDCharacteristic(iStrength, jStrength, isMsStrength, curStrength, curCharacteristic)
        AddCharacteristic(_HD_, CTDbl((upheight - zcDownHeight) / 1000), curCharacteristic)
        AddAnnotation(curEle, curCharacteristic)
        For Each strItem As String In arrClass
            Dim col3DCheckId As New Collection()
            ' Both results start with the same characteristic and remark. The second one is only
            ' used when the list rule differs from the standard rule.
            Dim calcResultDE As New CalcResult With {.characteristic = curCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, strItem)}
            Dim calcResultQDDQD As New CalcResult With {.characteristic = curCharacteristic, .remark = GetRemark(curEle, curValue.cptClass, strItem)}
            Select Case strItem
                Case TIJI
                    AddTQDRemark(iStrength, jStrength, isMsStrength, curStrength, calcResultDE, calcResultQDDQD)
                    If PubModule.isQDDERule Then
                        Dim arrRuleDE As ArrayList = Nothing
                        Dim arrRuleQD As ArrayList = Nothing
                        ' When GetUserDefineRule returns True, only the standard rule list is
                        ' evaluated, and the same CalcResult object is stored in both collections.
                        If GetUserDefineRule(curTypeClass, strItem, arrRuleDE, arrRuleQD) Then
                            CalcLjyVol(solid, vol, strVol, isCX, arrRuleDE, calcResultDE, strItem)
                            colResults.Add(calcResultDE, strItem)
                            calcResultsQD.Add(calcResultDE, strItem)
                            Continue For
                        Else
                            ' Otherwise the two rule lists are evaluated into separate results.
                            CalcLjyVol(solid, vol, strVol, isCX, arrRuleDE, calcResultDE, strItem)
                            CalcLjyVol(solid, vol, strVol, isCX, arrRuleQD, calcResultQDDQD, strItem)
                            colResults.Add(calcResultDE, strItem)
                            calcResultsQD.Add(calcResultQDDQD, strItem)
                            Continue For
                        End If
                    End If
                    ' Reached only when rule mode is off. Here calcResultDE is added without a
                    ' call to CalcLjyVol, carrying only its characteristic, remark and check
                    ' content.
                    GetDedectionsCheckContent(curEle, col3DCheckId, MemoryProperDataClass.CurType, strItem, calcResultDE)
                    colResults.Add(calcResultDE, strItem)
                Case JYTJTHK
                    If PubModule.isQDDERule Then
                        Dim arrRuleDE As ArrayList = Nothing
                        Dim arrRuleQD As ArrayList = Nothing
                        If GetUserDefineRule(curTypeClass, strItem, arrRuleDE, arrRuleQD) Then
                            CalcLjyVol(solid, vol, strVol, isCX, arrRuleDE, calcResultDE, strItem)
                            colResults.Add(calcResultDE, strItem)
                            calcResultsQD.Add(calcResultDE, strItem)
                            Continue For
                        Else
                            CalcLjyVol(solid, vol, strVol, isCX, arrRuleDE, calcResultDE, strItem)
                            CalcLjyVol(solid, vol, strVol, isCX, arrRuleQD, calcResultQDDQD, strItem)
                            colResults.Add(calcResultDE, strItem)
                            calcResultsQD.Add(calcResultQDDQD, strItem)
                            Continue For
                        End If
                    End If
                    GetDedectionsCheckContent(curEle, col3DCheckId, MemoryProperDataClass.CurType, strItem, calcResultDE)
                    colResults.Add(calcResultDE, strItem)
                Case JYTDBSHD
                    If PubModule.isQDDERule Then
                        Dim arrRuleDE As ArrayList = Nothing
                        Dim arrRuleQD As ArrayList = Nothing
                        ' The volume is computed under the rules only when the height above the
                        ' support point exceeds PubModule.CGCondition. When it does not, control
                        ' falls through to the plain check content below.
                        If (upheight - zcDownHeight) > PubModule.CGCondition Then
                            If GetUserDefineRule(curTypeClass, strItem, arrRuleDE, arrRuleQD) Then
                                CalcLjyVol(solid, vol, strVol, isCX, arrRuleDE, calcResultDE, strItem)
                                colResults.Add(calcResultDE, strItem)
                                calcResultsQD.Add(calcResultDE, strItem)
                                Continue For
                            Else
                                CalcLjyVol(solid, vol, strVol, isCX, arrRuleDE, calcResultDE, strItem)
                                CalcLjyVol(solid, vol, strVol, isCX, arrRuleQD, calcResultQDDQD, strItem)
                                colResults.Add(calcResultDE, strItem)
                                calcResultsQD.Add(calcResultQDDQD, strItem)
                                Continue For
                            End If
                        End If
                    End If
                    GetDedectionsCheckContent(curEle, col3DCheckId, MemoryProperDataClass.CurType, strItem, calcResultDE)
                    colResults.Add(calcResultDE, strItem)
                Case JYTMBMJ
                    If PubModule.isQDDERule Then
                        Dim arrRuleDE As ArrayList = Nothing
                        Dim arrRuleQD As ArrayList = Nothing
                        If GetUserDefineRule(curTypeClass, strItem, arrRuleDE, arrRuleQD) Then
                            ' Area items go through CalcLjyArea with the area converted from the
                            ' union solid.
                            CalcLjyArea(solid, area, arrRuleDE, calcResultDE, strItem)
                            colResults.Add(calcResultDE, strItem)
                            calcResultsQD.Add(calcResultDE, strItem)
                            Continue For
                        Else
                            CalcLjyArea(solid, area, arrRuleDE, calcResultDE, strItem)
                            CalcLjyArea(solid, area, arrRuleQD, calcResultQDDQD, strItem)
                            colResults.Add(calcResultDE, strItem)
                            calcResultsQD.Add(calcResultQDDQD, strItem)
                            Continue For
                        End If
                    End If
                    GetDedectionsCheckContent(solid.Faces, col3DCheckId, MemoryProperDataClass.CurType, strItem, calcResultDE)
                    colResults.Add(calcResultDE, strItem)
                Case JYTDBSHDMBMJ
                    If PubModule.isQDDERule Then
                        ' Unlike the JYTDBSHD case, when rule mode is on and the height does not
                        ' exceed CGCondition, nothing is added for this item.
                        If (upheight - zcDownHeight) > PubModule.CGCondition Then
                            Dim arrRuleDE As ArrayList = Nothing
                            Dim arrRuleQD As ArrayList = Nothing
                            If GetUserDefineRule(curTypeClass, strItem, arrRuleDE, arrRuleQD) Then
                                CalcLjyArea(solid, area, arrRuleDE, calcResultDE, strItem)
                                colResults.Add(calcResultDE, strItem)
                                calcResultsQD.Add(calcResultDE, strItem)
                            Else
                                CalcLjyArea(solid, area, arrRuleDE, calcResultDE, strItem)
                                CalcLjyArea(solid, area, arrRuleQD, calcResultQDDQD, strItem)
                                colResults.Add(calcResultDE, strItem)
                                calcResultsQD.Add(calcResultQDDQD, strItem)
                            End If
                        End If
                    Else
                        ' This branch runs only when rule mode is off.
                        GetDedectionsCheckContent(solid.Faces, col3DCheckId, MemoryProperDataClass.CurType, strItem, calcResultDE)
                        colResults.Add(calcResultDE, strItem)
                    End If
            End Select
        Next
        ' Combined results are produced only in rule mode, first per mode, then the list result
        ' from both collections, then the enterprise result.
        If PubModule.isQDDERule Then
            GetItemResult(colResults, BaseGraphy.Mode.ZDYDE)
            GetItemResult(calcResultsQD, BaseGraphy.Mode.ZDYQD)
            GetQDResult(colResults, calcResultsQD)
            GetEnterpriseResult(calcResultsQD)
        End If
    End Sub
#Region "获取每一部分相交几何实体的体积"
    ''' <summary>
    ''' Returns the volume this solid shares with each passed collection, converted from cubic
    ''' millimetres by dividing three times by 1000. The same interSolid and col3DCheckId
    ''' collections are handed to every GetIntersectVolume call in turn, so they gather results
    ''' across all categories before AddErrorInfo reads interSolid.
    ''' </summary>
    Private Function GetSubVol(curSolid As Solid,
                               colCrossPole As Collection,
                               colCrossKJZ As Collection,
                               colCrossQZ As Collection,
                               colCrossTwall As Collection,
                               colCrossJCL As Collection,
                               colCrossJSJ As Collection,
                               colCrossMTJ As Collection,
                               colCrossSBJC As Collection,
                               colCrossTXJC As Collection,
                               colCrossDLJC As Collection,
                               colCrossGirder As Collection,
                               colCrossFloor As Collection,
                               colCrossLJY As Collection,
                               ByRef col3DCheckId As Collection, calcItem As String) As LjyVolInfo
        Dim volInfo As New LjyVolInfo
        ' When every collection is Nothing or empty, a zeroed LjyVolInfo is returned and
        ' AddErrorInfo is not called.
        If (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso
        (colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0) AndAlso
        (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso
        (colCrossJCL Is Nothing OrElse colCrossJCL.Count = 0) AndAlso
        (colCrossJSJ Is Nothing OrElse colCrossJSJ.Count = 0) AndAlso
        (colCrossMTJ Is Nothing OrElse colCrossMTJ.Count = 0) AndAlso
        (colCrossSBJC Is Nothing OrElse colCrossSBJC.Count = 0) AndAlso
        (colCrossTXJC Is Nothing OrElse colCrossTXJC.Count = 0) AndAlso
        (colCrossKJZ Is Nothing OrElse colCrossKJZ.Count = 0) AndAlso
        (colCrossQZ Is Nothing OrElse colCrossQZ.Count = 0) AndAlso
        (colCrossDLJC Is Nothing OrElse colCrossDLJC.Count = 0) AndAlso
        (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso
        (colCrossLJY Is Nothing OrElse colCrossLJY.Count = 0) Then
            Return volInfo
        End If
        Dim solid As Solid = curSolid
        Dim interSolid As New Collection
        volInfo.interPoleVol = GetIntersectVolume(colCrossPole, solid, interSolid, col3DCheckId, False) / 1000 / 1000 / 1000
        volInfo.interKJZVol = GetIntersectVolume(colCrossKJZ, solid, interSolid, col3DCheckId, False) / 1000 / 1000 / 1000
        volInfo.interQZVol = GetIntersectVolume(colCrossQZ, solid, interSolid, col3DCheckId, False) / 1000 / 1000 / 1000
        volInfo.interJCLVol = GetIntersectVolume(colCrossJCL, solid, interSolid, col3DCheckId, False) / 1000 / 1000 / 1000
        volInfo.interJSJVol = GetIntersectVolume(colCrossJSJ, solid, interSolid, col3DCheckId, False) / 1000 / 1000 / 1000
        volInfo.interMTJVol = GetIntersectVolume(colCrossMTJ, solid, interSolid, col3DCheckId, False) / 1000 / 1000 / 1000
        volInfo.interSBJCVol = GetIntersectVolume(colCrossSBJC, solid, interSolid, col3DCheckId, False) / 1000 / 1000 / 1000
        volInfo.interTXJCVol = GetIntersectVolume(colCrossTXJC, solid, interSolid, col3DCheckId, False) / 1000 / 1000 / 1000
        volInfo.interDLJCVol = GetIntersectVolume(colCrossDLJC, solid, interSolid, col3DCheckId, False) / 1000 / 1000 / 1000
        volInfo.interTwallVol = GetIntersectVolume(colCrossTwall, solid, interSolid, col3DCheckId, False) / 1000 / 1000 / 1000
        volInfo.interGirderVol = GetIntersectVolume(colCrossGirder, solid, interSolid, col3DCheckId, False) / 1000 / 1000 / 1000
        volInfo.interFloorVol = GetIntersectVolume(colCrossFloor, solid, interSolid, col3DCheckId, False) / 1000 / 1000 / 1000
        volInfo.interLJYVol = GetIntersectVolume(colCrossLJY, solid, interSolid, col3DCheckId, False) / 1000 / 1000 / 1000
        AddErrorInfo(curEle, interSolid, calcItem)
        Return volInfo
    End Function
#End Region
    ''' <summary>
    ''' Returns the formwork area on each face of curSolid that is covered by each neighbour
    ''' category, in square metres. GetInterAndDiffSolid first splits each category into two solid
    ''' lists. Then every face is converted to planar outlines, the covered parts found through
    ''' GetModuleOverObj are measured, and each area is added to a field chosen by a priority number
    ''' from 1 to 10.
    ''' </summary>
    Private Function GetMouldAarea(curSolid As Solid,
                                   colCrossPole As Collection,
                                   colCrossTwall As Collection,
                                   colCrossJCL As Collection,
                                   colCrossJSJ As Collection,
                                   colCrossMTJ As Collection,
                                   colCrossSBJC As Collection,
                                   colCrossTXJC As Collection,
                                   colCrossDLJC As Collection,
                                   colCrossGirder As Collection,
                                   colCrossFloor As Collection, ByRef col3DCheckId As Collection, calcItem As String) As LjyMoudleInfo
        Dim moudleInfo As New LjyMoudleInfo

        ' When all ten collections are Nothing or empty, a zeroed LjyMoudleInfo is returned and
        ' AddErrorInfo is not called.
        If (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso
            (colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0) AndAlso
            (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso
            (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso
            (colCrossJCL Is Nothing OrElse colCrossJCL.Count = 0) AndAlso
            (colCrossJSJ Is Nothing OrElse colCrossJSJ.Count = 0) AndAlso
            (colCrossMTJ Is Nothing OrElse colCrossMTJ.Count = 0) AndAlso
            (colCrossSBJC Is Nothing OrElse colCrossSBJC.Count = 0) AndAlso
            (colCrossTXJC Is Nothing OrElse colCrossTXJC.Count = 0) AndAlso
            (colCrossDLJC Is Nothing OrElse colCrossDLJC.Count = 0) Then
            Return moudleInfo
        End If

        Dim solid As Solid = curSolid
        Dim interSolid As New Collection '储存相交的实体
        Dim listInterPole, listInterPole1 As New List(Of SolidInfo)
        Dim listInterTWall, listInterTWall1 As New List(Of SolidInfo)
        Dim listInterFloor, listInterFloor1 As New List(Of SolidInfo)
        Dim listInterGirder, listInterGirder1 As New List(Of SolidInfo)
        Dim listInterJCL, listInterJCL1 As New List(Of SolidInfo)
        Dim listInterJSJ, listInterJSJ1 As New List(Of SolidInfo)
        Dim listInterSBJC, listInterSBJC1 As New List(Of SolidInfo)
        Dim listInterTXJC, listInterTXJC1 As New List(Of SolidInfo)
        Dim listInterDLJC, listInterDLJC1 As New List(Of SolidInfo)
        Dim listInterMTJ, listInterMTJ1 As New List(Of SolidInfo)


        ' Each call fills the two lists for one category, and interSolid is shared across all ten
        ' calls.
        GetInterAndDiffSolid(solid, colCrossPole, listInterPole, listInterPole1, interSolid, False)
        GetInterAndDiffSolid(solid, colCrossJCL, listInterJCL, listInterJCL1, interSolid, False)
        GetInterAndDiffSolid(solid, colCrossJSJ, listInterJSJ, listInterJSJ1, interSolid, False)
        GetInterAndDiffSolid(solid, colCrossMTJ, listInterMTJ, listInterMTJ1, interSolid, False)
        GetInterAndDiffSolid(solid, colCrossSBJC, listInterSBJC, listInterSBJC1, interSolid, False)
        GetInterAndDiffSolid(solid, colCrossTXJC, listInterTXJC, listInterTXJC1, interSolid, False)
        GetInterAndDiffSolid(solid, colCrossDLJC, listInterDLJC, listInterDLJC1, interSolid, False)
        GetInterAndDiffSolid(solid, colCrossTwall, listInterTWall, listInterTWall1, interSolid, False)
        GetInterAndDiffSolid(solid, colCrossGirder, listInterGirder, listInterGirder1, interSolid, False)
        GetInterAndDiffSolid(solid, colCrossFloor, listInterFloor, listInterFloor1, interSolid, False)


        Dim xAxis As Line = Nothing
        Dim yAxis As Line = Nothing
        Dim originPt As XYZ = Nothing
        Dim vectorX As XYZ = Nothing
        Dim vectorY As XYZ = Nothing
        ' yRef and xRef are never changed, so every face gets 0 for both in moudleBaseInfo.
        Dim yRef As Double = 0
        Dim xRef As Double = 0
        Dim xyzRef As String = LRUP
        Dim moudleBaseInfo As New MTJClass.AxisInformation
        ' The faces are taken from curSolid, the same object as solid above.
        For Each face As Face In curSolid.Faces
            Dim isHorFace As Boolean = False
            ' A face counts as horizontal when the Z part of its normal at parameter (0.5, 0.5) is
            ' within PRECISION of 1 or -1.
            If Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                isHorFace = True
            End If
            ' Faces for which no local axes can be found are skipped and contribute no area.
            If CalcGeometry3D.GetRelativeCoordinate(face, xAxis, yAxis, originPt, vectorX, vectorY, xyzRef) Then
                moudleBaseInfo.axisX = xAxis
                moudleBaseInfo.axisY = yAxis
                moudleBaseInfo.originPt = originPt
                moudleBaseInfo.vectorX = vectorX
                moudleBaseInfo.vectorY = vectorY
                moudleBaseInfo.yRef = yRef
                moudleBaseInfo.xRef = xRef
                moudleBaseInfo.xyzRef = xyzRef
                Dim arrGraphyWithHole As GraphicsWithHole() = Nothing
                If isHorFace Then
                    ' Horizontal faces are converted without the local axis data; other faces are
                    ' mapped through moudleBaseInfo.
                    CalcTransform.TransformFaceToAreaGraphy(face, arrGraphyWithHole)
                Else
                    CalcTransform.TransformFaceToAreaGraphy(face, moudleBaseInfo, arrGraphyWithHole)
                End If
                If arrGraphyWithHole IsNot Nothing Then
                    For Each graphyWithHole As GraphicsWithHole In arrGraphyWithHole
                        Dim listInnerObj As List(Of BasicOverObjClass1) = Nothing
                        ' Each call tags its category with a fixed priority: 1 MTJ, 2 DLJC, 3 JSJ,
                        ' 4 JCL, 5 TXJC, 6 SBJC, 7 Pole, 8 Twall, 9 Girder, 10 Floor. All ten
                        ' calls append to the one listInnerObj for this outline.
                        GetAreaGraphyParam(graphyWithHole, face, isHorFace, listInterMTJ1, listInterMTJ, moudleBaseInfo, 1, listInnerObj)
                        GetAreaGraphyParam(graphyWithHole, face, isHorFace, listInterDLJC1, listInterDLJC, moudleBaseInfo, 2, listInnerObj)
                        GetAreaGraphyParam(graphyWithHole, face, isHorFace, listInterJSJ1, listInterJSJ, moudleBaseInfo, 3, listInnerObj)
                        GetAreaGraphyParam(graphyWithHole, face, isHorFace, listInterJCL1, listInterJCL, moudleBaseInfo, 4, listInnerObj)
                        GetAreaGraphyParam(graphyWithHole, face, isHorFace, listInterTXJC1, listInterTXJC, moudleBaseInfo, 5, listInnerObj)
                        GetAreaGraphyParam(graphyWithHole, face, isHorFace, listInterSBJC1, listInterSBJC, moudleBaseInfo, 6, listInnerObj)
                        GetAreaGraphyParam(graphyWithHole, face, isHorFace, listInterPole1, listInterPole, moudleBaseInfo, 7, listInnerObj)
                        GetAreaGraphyParam(graphyWithHole, face, isHorFace, listInterTWall1, listInterTWall, moudleBaseInfo, 8, listInnerObj)
                        GetAreaGraphyParam(graphyWithHole, face, isHorFace, listInterGirder1, listInterGirder, moudleBaseInfo, 9, listInnerObj)
                        GetAreaGraphyParam(graphyWithHole, face, isHorFace, listInterFloor1, listInterFloor, moudleBaseInfo, 10, listInnerObj)
                        ' An outline with no neighbour pieces adds nothing.
                        If listInnerObj Is Nothing OrElse listInnerObj.Count = 0 Then
                            Continue For
                        End If
                        ' The face outline itself takes priority 0. Only priorities 1 to 10 are
                        ' matched below, so area returned with priority 0 is not added to any
                        ' field.
                        Dim outerObj As New BasicOverObjClass1
                        outerObj.priority = 0
                        outerObj.obj = graphyWithHole
                        Dim listOverObj As List(Of BasicOverObjClass) = Nothing
                        GetModuleOverObj(outerObj, listInnerObj, listOverObj)
                        If listOverObj Is Nothing OrElse listOverObj.Count = 0 Then
                            Continue For
                        End If
                        For Each basicInfo As BasicOverObjClass In listOverObj
                            '获取面积并累加
                            Dim interArea As Double = basicInfo.obj.CalcArea / 1000 / 1000
                            Select Case basicInfo.priority
                                Case 1
                                    moudleInfo.interMTJMoudle += interArea
                                Case 2
                                    moudleInfo.interDLJCMoudle += interArea
                                Case 3
                                    moudleInfo.interJSJMoudle += interArea
                                Case 4
                                    moudleInfo.interJCLMoudle += interArea
                                Case 5
                                    moudleInfo.interTXJCMoudle += interArea
                                Case 6
                                    moudleInfo.interSBJCMoudle += interArea
                                Case 7
                                    moudleInfo.interPoleMoudle += interArea
                                Case 8
                                    moudleInfo.interTwallMoudle += interArea
                                Case 9
                                    moudleInfo.interGirderMoudle += interArea
                                Case 10
                                    moudleInfo.interFloorMoudle += interArea
                            End Select
                            ' Each id is stored once, keyed by its string form, so a neighbour
                            ' covering several faces is listed only once.
                            If Not col3DCheckId.Contains(basicInfo.id.ToString) Then
                                col3DCheckId.Add(basicInfo.id, basicInfo.id.ToString)
                            End If
                        Next
                    Next
                End If
            End If
        Next
        ' AddErrorInfo runs after all faces are processed, using the solids gathered by
        ' GetInterAndDiffSolid.
        AddErrorInfo(curEle, interSolid, calcItem)
        Return moudleInfo
    End Function
    ''' <summary>
    ''' Replaces every instance collection with a new empty one, dropping elements kept from an
    ''' earlier run.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colPole = New Collection   '相交的柱
        colKJZ = New Collection    '相交的框架柱
        colQZ = New Collection
        colLJY = New Collection
        colFloor = New Collection  '相交的楼板
        colTwall = New Collection  '相交的砼墙
        colGirder = New Collection '相交的梁
        colJCL = New Collection
        colMTJ = New Collection
        colJSJ = New Collection
        colSBJC = New Collection
        colTXJC = New Collection
        colDLJC = New Collection
    End Sub
    ''' <summary>
    ''' Sorts each element that meets ljy into the instance collections by its component class name.
    ''' Names not listed in the Select are ignored.
    ''' </summary>
    Private Sub GetAllLJYInterElems(doc As Document, ljy As Element)
        ' The candidates come from a box-based search, so elements listed here may touch the
        ' element only by their bounds. Actual overlap is measured later by the volume and area
        ' helpers.
        Dim intersectElems As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, ljy, False, False, False)
        If intersectElems IsNot Nothing Then
            For Each e As Element In intersectElems
                ' Ids are compared so the element is never deducted from itself.
                If e.Id.IntegerValue <> ljy.Id.IntegerValue Then
                    Dim className As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(e, e.Document, DictionaryOper.GetDictionaryValue(10))
                    Select Case className
                        Case GOULIANG
                            Me.colPole.Add(e, Nothing)
                        ' This class name goes into both colPole and colKJZ, so CalcLjyVol deducts
                        ' it twice when its rule list enables both ZHUDUN and ZHUSAN. The
                        ' CHANGGUI_QIANG case does the same with colQZ.
                        Case XINQUANG
                            Me.colPole.Add(e, Nothing)
                            Me.colKJZ.Add(e, Nothing)
                        Case CHANGGUI_QIANG
                            Me.colPole.Add(e, Nothing)
                            Me.colQZ.Add(e, Nothing)
                        Case LOU_DIBAN
                            Me.colFloor.Add(e, Nothing)
                        Case HUOXINJIANLEI, ZHUANJIBEIZHONG
                            Me.colTwall.Add(e, Nothing)
                        Case ZHANGQING_J
                            Me.colDLJC.Add(e, Nothing)
                        Case CHETAICHULI_Q
                            Me.colJCL.Add(e, Nothing)
                        Case LUJISHE
                            Me.colJSJ.Add(e, Nothing)
                        Case JLYBCHL
                            Me.colTXJC.Add(e, Nothing)
                        Case JLYBC
                            Me.colSBJC.Add(e, Nothing)
                        Case GUOFENGJI
                            Me.colMTJ.Add(e, Nothing)
                        Case BIANLIANG, ZHONGJIANBANCENG, BAOHUWEIQIANG, WUJINGDUAN_J
                            ' Elements of these four class names join colGirder unless their
                            ' category id is -2000123. An element with no category is always
                            ' added.
                            If e.Category Is Nothing OrElse e.Category.Id.IntegerValue <> -2000123 Then
                                Me.colGirder.Add(e, Nothing)
                            End If
                    End Select
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns top and bottom heights in millimetres for elem, measured once and then read from
    ''' colComponentProper under the element id. Later calls for the same id reuse the first values
    ''' even if the geometry has changed.
    ''' </summary>
    Public Shared Sub GetLJYAbsoluteUDHeight(doc As Document, elem As Element, ByRef upheight As Double, ByRef downheight As Double)
        If colComponentProper Is Nothing Then
            colComponentProper = New Collection
        End If
        If colComponentProper.Contains(CStr(elem.Id.IntegerValue)) Then
            Dim componetAttribute As ComponentAttribute = colComponentProper.Item(CStr(elem.Id.IntegerValue))
            upheight = componetAttribute.upHeight
            downheight = componetAttribute.downHeight
        Else
            ' The bounding box comes from the solid at Medium detail, not the Fine detail used for
            ' the union solid in CalcLJY.
            Dim boundingXYZ As BoundingBoxXYZ = CalcGeometry3D.GetSolid(elem, ViewDetailLevel.Medium).GetBoundingBox
            ' The transform origin's Z is added to the box's Z, and the sum is taken from feet to
            ' millimetres and rounded. For example, Max.Z 3.0 with origin Z 0.5 gives 3.5 × 304.8
            ' = 1066.8, which becomes 1067.
            upheight = CInt((boundingXYZ.Max.Z + boundingXYZ.Transform.Origin.Z) * 304.8)
            downheight = CInt((boundingXYZ.Min.Z + boundingXYZ.Transform.Origin.Z) * 304.8)
            Dim enityCW As New ComponentAttribute
            ' The cached entry holds the same millimetre values, so the next call for this id
            ' returns them without reading geometry.
            enityCW.upHeight = Math.Round(upheight, 5, MidpointRounding.AwayFromZero)
            enityCW.downHeight = Math.Round(downheight, 5, MidpointRounding.AwayFromZero)
            colComponentProper.Add(enityCW, CStr(elem.Id.IntegerValue))
        End If
    End Sub
    ''' <summary>
    ''' Returns a horizontal outline of elem and caches it in colComponentAreaGraphy by element id.
    ''' If no horizontal planar face exists, graphy is left as passed in and nothing is cached, so
    ''' the search repeats on the next call.
    ''' </summary>
    Public Shared Sub GetLJYAreaGraphy(doc As Document, elem As Element, ByRef graphy As CadLib.GraphicsBlock)
        If colComponentAreaGraphy.Contains(CStr(elem.Id.IntegerValue)) Then
            Dim areaGraphy As ComponentAreaGraphy = colComponentAreaGraphy.Item(CStr(elem.Id.IntegerValue))
            graphy = areaGraphy.areaGraphy
        Else
            Dim solid As Solid = CalcGeometry3D.ExtraSolid(elem)
            Dim curFace As Face = Nothing
            ' Every face is checked, and a later match replaces an earlier one, so the last
            ' horizontal planar face found is the one used.
            For Each face As Face In solid.Faces
                If (TypeOf face Is PlanarFace) Then
                    ' A face is horizontal when the angle between its normal at parameter (0.5,
                    ' 0.5) and the Z axis is within PRECISION of 0 or of π, which takes in both
                    ' upward and downward faces.
                    If (System.Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)) < PRECISION) OrElse (System.Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) - Math.PI) < PRECISION) Then
                        curFace = face
                    End If
                End If
            Next
            If curFace IsNot Nothing Then
                graphy = CalcTransform.TransformFaceToAreaGraphy1(curFace)
                Dim enityCW As New ComponentAreaGraphy
                enityCW.IsExist = True
                enityCW.areaGraphy = graphy
                colComponentAreaGraphy.Add(enityCW, CStr(elem.Id.IntegerValue))
            End If
        End If
    End Sub
End Class
