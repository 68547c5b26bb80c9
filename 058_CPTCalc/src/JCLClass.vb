' Works out the net length and net volume of the current element (curEle) by subtracting its
' overlaps with other elements that the caller's rule list names. Both calculation methods follow
' the same path. Each rule string that is present picks a member collection.
' FilterIntersectElement narrows that collection to the elements touching curEle, and the results
' are gathered in a JCLInterElem. A deduction helper then turns that set into per-category overlap
' amounts, and the method writes a readable formula and a numeric result into calcResult. Last,
' the same deduction-count collection goes to GetDedectionsCheckContent so the removed pieces can
' be shown.
Imports Autodesk.Revit.DB
Imports CadLib
Imports Func
Imports LockClass
Partial Public Class JCLClass
    Inherits BasicClass

    '-----------计算方法（附加参数）---------------------
    Public Shared MFno As Integer = 810
    Public Shared MidFno As Integer = 809


    ''' <summary>
    ''' Used only by the standard branch of CalcJclVol, which divides it and width by 1000 to get
    ''' the cross-section. Nothing here assigns either field, so both must be set before that branch
    ''' runs.
    ''' </summary>
    Dim height As Integer
    Dim width As Integer
    Dim UpHeight As Integer = 0
    Dim DownHeight As Integer = 0
    Dim CenPt As PointDouble = New PointDouble

    Dim colWall As Microsoft.VisualBasic.Collection = Nothing
    ''' <summary>
    ''' Read through Me.colDBHJD when the "带砌体的地漏" rule is present, in both the length and the
    ''' volume calculation.
    ''' </summary>
    Dim colDBHJD As Microsoft.VisualBasic.Collection = Nothing
    Dim colDBFS As Microsoft.VisualBasic.Collection = Nothing

    ''' <summary>
    ''' 需要子类化的长度获取函数
    ''' </summary>
    Public Shared NeedSubClassNames() As String = {"CalcJclLen",
                                                   "CalcJclVol",
                                                   "CalcRoofOpeningLen",
                                                   "CalcRoofOpeningVol",
                                                   "CalcRoofHuatiVol",
                                                   "CalcRoofHuatiLen",
                                                   "CalcAttachedInsulation652Vol",
                                                   "CalcLvChuangTaiBanVol",
                                                   "CalcLvChuangTiaoShenJiaoBanVol",
                                                   "CalcLvChuangTiaoPenJinXian"
                                                   }

    '----隐藏函数，计算方法实体-------------------------
    '计算基础主筋长（设置）
    Public Sub CalcJclLen(ByVal jclLen As Double,
                               ByVal arrRule As ArrayList,
                               ByVal colVolCrossJcl As Microsoft.VisualBasic.Collection,
                               ByRef calcResult As CptLib.CalcResult,
                               ByVal countItem As String
                               )
        ' One slot per deduction category. Only the slots whose rule appears below are filled; the
        ' rest keep whatever JCLInterElem starts with.
        Dim JclInterElemData As New JCLInterElem
        ' The same instance goes to GetInterLen and then to GetDedectionsCheckContent. Whatever
        ' the deduction step records here is what the check display shows.
        Dim colDedectionCounts As New Microsoft.VisualBasic.Collection

        ' With a Nothing or empty rule list no slot is filled, but GetInterLen is still called, so
        ' the formula is built from whatever the helper returns for an empty set.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            ' ArrayList.Contains compares whole entries with Equals, so each test matches only a
            ' rule string that is exactly equal, never a substring.
            If arrRule.Contains("楼板") Then
                JclInterElemData.colInterMtj = Me.FilterIntersectElement(Me.curEle, Me.colMtj, True)
                JclInterElemData.colInterSlabEdge = Me.FilterIntersectElement(Me.curEle, Me.colSlabEdge, True)
                ' Runs only after both the slab and the slab-edge intersections have been
                ' filtered, so it sees both collections filled for this element.
                AddTwoCollection(Nothing, JclInterElemData.colInterSlabEdge, JclInterElemData.colInterMtj)
            End If
            If arrRule.Contains("桩承台") Then
                JclInterElemData.colInterZJ = Me.FilterIntersectElement(Me.curEle, Me.colZJ, True)
            End If
            ' Either pad rule name selects the same collection, so listing both rules filters it
            ' once, not twice.
            If arrRule.Contains("垫层") OrElse arrRule.Contains("垫层素混凝土") Then
                JclInterElemData.colInterDLJC = Me.FilterIntersectElement(Me.curEle, Me.colDLJC, True)
            End If
            If arrRule.Contains("带砌体的地漏") Then
                JclInterElemData.colInterDBHJD = Me.FilterIntersectElement(Me.curEle, Me.colDBHJD, True)
            End If
            If arrRule.Contains("集水井") Then
                JclInterElemData.colInterJSJ = Me.FilterIntersectElement(Me.curEle, Me.colJSJ, True)
            End If
            If arrRule.Contains("基础柱子") Then
                JclInterElemData.colInterPole = Me.FilterIntersectElement(Me.curEle, Me.colPole, True)
            End If
            If arrRule.Contains("基础连梁") Then
                ' This rule uses the caller's colVolCrossJcl collection rather than a member
                ' collection, so the caller decides which other beams can be deducted.
                JclInterElemData.colInterJCL = Me.FilterIntersectElement(Me.curEle, colVolCrossJcl, True)
            End If
            ' Because matching is exact, this fires only for a rule entry equal to "坡". An entry
            ' such as "天沟斜坡" does not trigger it.
            If arrRule.Contains("坡") Then
                JclInterElemData.colInterZD = Me.FilterIntersectElement(Me.curEle, Me.colZD, True)
            End If

            '如果扣减条件有天沟、天沟斜坡，则过滤
            If arrRule.Contains("天沟") OrElse arrRule.Contains("天沟斜坡") Then
                JclInterElemData.colInterTXJC = Me.FilterIntersectElement(Me.curEle, Me.colTXJC, True)
            End If

        End If

        '执行扣减
        Dim interLenInfo As JCLLenInfo = Me.GetInterLen(Me.curEle, JclInterElemData, colDedectionCounts)
        ' The formula lists the same nine deductions as the result below, only in a different
        ' order, so the text and the number agree. For example, length 10 with overlaps 0.5 and
        ' 0.3 reads 10-0.5-0.3-0-… and gives 9.2.
        calcResult.formula = "基础主筋长" & CTDbl(jclLen) & "-" & CTDbl(interLenInfo.interZjLen) & "-" _
            & CTDbl(interLenInfo.interMtjLen) & "-" _
            & CTDbl(interLenInfo.interDLJCLen) & "-" _
            & CTDbl(interLenInfo.interZDLen) & "-" _
            & CTDbl(interLenInfo.interDBHJDLen) & "-" _
            & CTDbl(interLenInfo.interJSJLen) & "-" _
            & CTDbl(interLenInfo.interPoleLen) & "-" _
            & CTDbl(interLenInfo.interJCLLen) & "-" _
            & CTDbl(interLenInfo.interTXJCLen)

        ' Net length is the input length minus every category's overlap length. A category with no
        ' matching rule contributes whatever GetInterLen reports for it.
        calcResult.result = jclLen - interLenInfo.interZjLen - interLenInfo.interMtjLen - interLenInfo.interDLJCLen - interLenInfo.interZDLen - interLenInfo.interJSJLen - interLenInfo.interJCLLen - interLenInfo.interTXJCLen - interLenInfo.interDBHJDLen - interLenInfo.interPoleLen

        '显示计算时，所有扣减块的内容
        Me.GetDedectionsCheckContent(Me.curEle, colDedectionCounts, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


#Region "计算实体体积"
    '计算基础主筋体积（设置）
    Public Sub CalcJclVol(ByVal jclSolid As Solid,
                               ByVal diffOtherSolid As Solid,
                               ByVal jclLen As Double,
                               ByVal stander As Boolean,
                               ByVal arrRule As ArrayList,
                               ByVal colVolCrossJcl As Microsoft.VisualBasic.Collection,
                               ByRef calcResult As CptLib.CalcResult,
                               ByVal countItem As String)
        ' Holds the filtered intersecting elements for the volume deduction. It is filled the same
        ' way as in CalcJclLen, but with more categories.
        Dim JclInterElemData As New JCLInterElem
        Dim colDedectionCounts As New Microsoft.VisualBasic.Collection

        ' As in the length method, an empty or Nothing rule list skips all filtering, but the
        ' volume helper is still called.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("桩承台") Then
                JclInterElemData.colInterZJ = Me.FilterIntersectElement(Me.curEle, Me.colZJ, True)
            End If
            ' Unlike CalcJclLen, the slab and slab-edge collections are filtered here but not
            ' combined with AddTwoCollection.
            If arrRule.Contains("楼板") Then
                JclInterElemData.colInterMtj = Me.FilterIntersectElement(Me.curEle, Me.colMtj, True)
                JclInterElemData.colInterSlabEdge = Me.FilterIntersectElement(Me.curEle, Me.colSlabEdge, True)
            End If
            If arrRule.Contains("垫层") OrElse arrRule.Contains("垫层素混凝土") Then
                JclInterElemData.colInterDLJC = Me.FilterIntersectElement(Me.curEle, Me.colDLJC, True)
            End If
            If arrRule.Contains("带砌体的地漏") Then
                JclInterElemData.colInterDBHJD = Me.FilterIntersectElement(Me.curEle, Me.colDBHJD, True)
            End If
            If arrRule.Contains("集水井") Then
                JclInterElemData.colInterJSJ = Me.FilterIntersectElement(Me.curEle, Me.colJSJ, True)
            End If

            ' The base-beam deduction again uses the caller's colVolCrossJcl instead of a member
            ' collection.
            If arrRule.Contains("基础连梁") Then
                JclInterElemData.colInterJCL = Me.FilterIntersectElement(Me.curEle, colVolCrossJcl, True)
            End If
            If arrRule.Contains("坡") Then
                JclInterElemData.colInterZD = Me.FilterIntersectElement(Me.curEle, Me.colZD, True)
            End If

            '如果扣减条件有天沟、天沟斜坡，则过滤
            If arrRule.Contains("天沟") OrElse arrRule.Contains("天沟斜坡") Then
                JclInterElemData.colInterTXJC = Me.FilterIntersectElement(Me.curEle, Me.colTXJC, True)
            End If
            ' Sets the same slot that the "基础柱子" rule below also sets, with an identical filter
            ' call.
            If arrRule.Contains("砌体结构用的柔性复合材料支座") Then
                JclInterElemData.colInterKJZ = Me.FilterIntersectElement(Me.curEle, Me.colKJZ, True)
            End If
            If arrRule.Contains("圈梁") Then
                JclInterElemData.colInterQZ = Me.FilterIntersectElement(Me.curEle, Me.colQZ, True)
            End If
            ' Besides the pole collection, this fills the same two collections as the rules above
            ' with identical filter calls, so matching several of these rules gives the same sets,
            ' not larger ones.
            If arrRule.Contains("基础柱子") Then
                JclInterElemData.colInterPole = Me.FilterIntersectElement(Me.curEle, Me.colPole, True)
                JclInterElemData.colInterKJZ = Me.FilterIntersectElement(Me.curEle, Me.colKJZ, True)
                JclInterElemData.colInterQZ = Me.FilterIntersectElement(Me.curEle, Me.colQZ, True)
            End If
            ' The beam, lintel, skirting and component-set rules each fill one slot that appears
            ' only in the volume calculation.
            If arrRule.Contains("混凝土梁") Then
                JclInterElemData.colInterGirder = Me.FilterIntersectElement(Me.curEle, Me.colGirder, True)
            End If
            If arrRule.Contains("过梁") Then
                JclInterElemData.colInterLL = Me.FilterIntersectElement(Me.curEle, Me.colLL, True)
            End If
            If arrRule.Contains("踢脚") Then
                JclInterElemData.colInterTQ = Me.FilterIntersectElement(Me.curEle, Me.colTQ, True)
            End If
            If arrRule.Contains("构件集") Then
                JclInterElemData.colInterXJB = Me.FilterIntersectElement(Me.curEle, Me.colXJB, True)
            End If

        End If
        '执行扣减
        Dim interVolInfo As VolumeModuleInfo = Me.GetJCLIntersectVolume(Me.curEle, jclSolid, JclInterElemData, diffOtherSolid, colDedectionCounts, countItem)

        ' When stander is True, the gross volume comes from length times section, not from the
        ' solid. jclSolid then only feeds the deduction helper.
        If stander Then
            ' The formula text lists the same fifteen deductions as the result below, in a
            ' different order.
            calcResult.formula = "基础主筋长" & CTDbl(jclLen) & "*" & CTDbl(Me.width / 1000) & "*" & CTDbl(Me.height / 1000) & "-" & CTDbl(interVolInfo.interZJVol) _
                    & "-" & CTDbl(interVolInfo.interMtjVol) _
                    & "-" & CTDbl(interVolInfo.interDlctVol) _
                    & "-" & CTDbl(interVolInfo.interZDVol) _
                    & "-" & CTDbl(interVolInfo.interHJDVol) _
                    & "-" & CTDbl(interVolInfo.interJsjVol) _
                    & "-" & CTDbl(interVolInfo.interPoleVol) _
                    & "-" & CTDbl(interVolInfo.interJCLVol) _
                    & "-" & CTDbl(interVolInfo.interKJZVol) _
                    & "-" & CTDbl(interVolInfo.interQZVol) _
                    & "-" & CTDbl(interVolInfo.interGirderVol) _
                    & "-" & CTDbl(interVolInfo.interLLVol) _
                    & "-" & CTDbl(interVolInfo.interTQVol) _
                    & "-" & CTDbl(interVolInfo.interXJBVol) _
                    & "-" & CTDbl(interVolInfo.interTXJCVol)
            ' Gross volume is jclLen × width/1000 × height/1000. VB's / gives a Double, so integer
            ' fields are not truncated. For example, length 5, width 400 and height 600 give
            ' 5×0.4×0.6 = 1.2, from which every category's overlap is subtracted.
            calcResult.result = jclLen * Me.width / 1000 * Me.height / 1000 - interVolInfo.interZJVol _
                                    - interVolInfo.interMtjVol _
                                    - interVolInfo.interDlctVol _
                                    - interVolInfo.interXJBVol _
                                    - interVolInfo.interZDVol _
                                    - interVolInfo.interJsjVol _
                                    - interVolInfo.interJCLVol _
                                    - interVolInfo.interKJZVol _
                                    - interVolInfo.interQZVol _
                                    - interVolInfo.interTQVol _
                                    - interVolInfo.interTXJCVol _
                                    - interVolInfo.interHJDVol _
                                    - interVolInfo.interPoleVol _
                                    - interVolInfo.interGirderVol _
                                    - interVolInfo.interLLVol
        ElseIf jclSolid IsNot Nothing Then
            ' Revit solids report volume in cubic feet. Multiplying by 0.3048 three times converts
            ' to cubic metres, so 10 cubic feet becomes about 0.2832.
            Dim jclVol As Double = jclSolid.Volume * 0.3048 * 0.3048 * 0.3048
            ' Same term order as the standard formula, but it starts from the solid's converted
            ' volume.
            calcResult.formula = "三维实体体积" & CTDbl(jclVol) _
                    & "-" & CTDbl(interVolInfo.interZJVol) _
                    & "-" & CTDbl(interVolInfo.interMtjVol) _
                    & "-" & CTDbl(interVolInfo.interDlctVol) _
                    & "-" & CTDbl(interVolInfo.interZDVol) _
                    & "-" & CTDbl(interVolInfo.interHJDVol) _
                    & "-" & CTDbl(interVolInfo.interJsjVol) _
                    & "-" & CTDbl(interVolInfo.interPoleVol) _
                    & "-" & CTDbl(interVolInfo.interJCLVol) _
                    & "-" & CTDbl(interVolInfo.interKJZVol) _
                    & "-" & CTDbl(interVolInfo.interQZVol) _
                    & "-" & CTDbl(interVolInfo.interGirderVol) _
                    & "-" & CTDbl(interVolInfo.interLLVol) _
                    & "-" & CTDbl(interVolInfo.interTQVol) _
                    & "-" & CTDbl(interVolInfo.interXJBVol) _
                    & "-" & CTDbl(interVolInfo.interTXJCVol)
            ' Net volume is the converted solid volume minus all fifteen overlaps. If stander is
            ' False and jclSolid is Nothing, neither branch runs, so calcResult's formula and
            ' result stay as passed in, and only the check content is added afterwards.
            calcResult.result = jclVol - interVolInfo.interZJVol _
                                    - interVolInfo.interMtjVol _
                                    - interVolInfo.interDlctVol _
                                    - interVolInfo.interXJBVol _
                                    - interVolInfo.interZDVol _
                                    - interVolInfo.interJsjVol _
                                    - interVolInfo.interJCLVol _
                                    - interVolInfo.interKJZVol _
                                    - interVolInfo.interQZVol _
                                    - interVolInfo.interTQVol _
                                    - interVolInfo.interTXJCVol _
                                    - interVolInfo.interHJDVol _
                                    - interVolInfo.interPoleVol _
                                    - interVolInfo.interGirderVol _
                                    - interVolInfo.interLLVol

        End If

        '显示计算时，所有扣减块的内容
        Me.GetDedectionsCheckContent(Me.curEle, colDedectionCounts, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
#End Region

End Class
