' Both methods turn deduction rules into sets of intersecting elements, subtract their
' per-category amounts from a gross quantity, and write a readable formula and a numeric result
' into calcResult. Each rule string in arrRule switches on one filter call, and that call stores
' the matching elements of the current element on a JCLInterElem. Geometry helpers then turn those
' sets into per-category area or volume amounts. CalcJclArea picks one of four area formulas from
' the stander and "内防水层" flags, while CalcJclDcVol computes area times thickness minus volumes.
' Each method ends by passing its result and the collected element ids to
' GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports RevitCXConversionLib
Imports CptLib
Imports ElevationLib

Partial Public Class JCLClass
    Inherits BasicClass
#Region "计算结果处理部分"
    ''' <summary>
    ''' 计算筏板、防水板面积
    ''' </summary>
    ''' <param name="jclSolid">防水板实体</param>
    ''' <param name="jclModuleFaceArr"></param>
    ''' <param name="dtFaceArr">突泡外表面</param>
    ''' <param name="jclLen">长度</param>
    ''' <param name="stander"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="colCrossJcl1">交叉筏板1</param>
    ''' <param name="colCrossJcl2">交叉筏板2</param>
    ''' <param name="colBottomCrossJcl">积水坑的交叉底板</param>
    ''' <param name="calcResult"></param>
    ''' <remarks></remarks>
    Public Sub CalcJclArea(ByVal jclSolid As Solid, ByVal jclModuleFaceArr As FaceArray, ByVal jclModuleSideFaceArr As FaceArray, ByVal dtFaceArr As FaceArray, ByVal jclLen As Double, ByVal stander As Boolean, ByVal arrRule As ArrayList,
                            ByVal colCrossJcl1 As Collection, ByVal colCrossJcl2 As Collection, ByVal colBottomCrossJcl As Collection, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        '获取扣减的交叉部分
        Dim interElem As New JCLInterElem
        '是否加内防水层
        Dim isNsfsc As Boolean = False
        '是否加卷边
        Dim jbc As Boolean = False
        ' Keyed by each id's string form, so one id is stored at most once across the loops below
        ' that fill it.
        Dim colDetectionCode As New Collection
        ' With a Nothing or empty rule list, every intersection set on interElem is left unset and
        ' no deduction set is filtered before the cover-area call.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            '扣除柱子
            If arrRule.Contains(JCLDeductionRule) Then
                ' Each filter below compares Me.curEle with one category collection and stores the
                ' hits on its own field of interElem, so only rules present in arrRule produce a
                ' deduction set.
                interElem.colInterZJ = Me.FilterIntersectElement(Me.curEle, colZJ, True)
            End If
            '扣除门洞
            If arrRule.Contains(JCLDeductionRule2_1) Then
                interElem.colInterMtj = Me.FilterIntersectElement(Me.curEle, colMtj, True)
                '获取相交的楼板边缘
                interElem.colInterSlabEdge = Me.FilterIntersectElement(Me.curEle, colSlabEdge, True)
            End If
            ' Either of the two trench rules fills the same set, so both rules together filter
            ' only once.
            If arrRule.Contains("地沟") OrElse arrRule.Contains("地沟外一圈") Then
                '扣除地沟
                interElem.colInterDLJC = Me.FilterIntersectElement(Me.curEle, colDLJC, True)
            End If
            If arrRule.Contains(JCLDeductionRule8) Then
                interElem.colInterZD = Me.FilterIntersectElement(Me.curEle, colZD, True)
            End If
            If arrRule.Contains(JCLDeductionRule8_1) Then
                interElem.colInterDBHJD = Me.FilterIntersectElement(Me.curEle, colDBHJD, True)
            End If
            If arrRule.Contains("积水坑") Then
                '集水井
                interElem.colInterJSJ = Me.FilterIntersectElement(Me.curEle, colJSJ, True)
            End If
            ' All three cross-slab collections passed in by the caller are filtered together under
            ' this one rule.
            If arrRule.Contains("交叉筏板") Then
                '交叉筏板
                interElem.colInterJCL1 = Me.FilterIntersectElement(Me.curEle, colCrossJcl1, True)
                interElem.colInterJCL2 = Me.FilterIntersectElement(Me.curEle, colCrossJcl2, True)
                interElem.colBottomCrossJcl = Me.FilterIntersectElement(Me.curEle, colBottomCrossJcl, True)
            End If
            ' Either of the two skirting rules fills the same set.
            If arrRule.Contains(JCLDeductionRule11_1) OrElse arrRule.Contains(JCLDeductionRule11_5) Then
                '踢脚线
                interElem.colInterTXJC = Me.FilterIntersectElement(Me.curEle, colTXJC, True)
            End If
            If arrRule.Contains(JCLDeductionRule13) Then
                interElem.colInterDC = Me.FilterIntersectElement(Me.curEle, colDc1, True)
            End If
            If arrRule.Contains("垫片") Then
                '垫片
                interElem.colInterZM = Me.FilterIntersectElement(Me.curEle, colZM1, True)
            End If
            '加内防水层
            If arrRule.Contains("内防水层") Then
                ' This flag switches the result below between the full formula (width plus both
                ' sides) and the sides-only formula.
                isNsfsc = True
            End If
            If arrRule.Contains("加卷边") Then
                ' Passed on to the cover-area calculation and not read anywhere else in this
                ' method.
                jbc = True
            End If

            If arrRule.Contains(JCLDeductionRule5) Then
                interElem.colInterKJZ = Me.FilterIntersectElement(Me.curEle, colKJZ, True)
            End If
            If arrRule.Contains("墙叉") Then
                '墙叉
                interElem.colInterQZ = Me.FilterIntersectElement(Me.curEle, colQZ, True)
            End If
            ' This rule refills colInterKJZ and colInterQZ with the same filters used above, so
            ' both sets exist whenever it is present, even if JCLDeductionRule5 or "墙叉" is absent.
            If arrRule.Contains("内防水层") Then
                interElem.colInterKJZ = Me.FilterIntersectElement(Me.curEle, colKJZ, True)
                interElem.colInterQZ = Me.FilterIntersectElement(Me.curEle, colQZ, True)
            End If

            If arrRule.Contains(JCLDeductionRule14) Then
                interElem.colInterGirder = Me.FilterIntersectElement(Me.curEle, colGirder, True)
            End If
            If arrRule.Contains("电梯栏") Then
                '电梯栏
                interElem.colInterLL = Me.FilterIntersectElement(Me.curEle, colLL, True)
            End If
            If arrRule.Contains("停泵坑") Then
                interElem.colInterTQ = Me.FilterIntersectElement(Me.curEle, colTQ, True)
            End If
            If arrRule.Contains(JCLDeductionRuleXJB) Then
                interElem.colInterXJB = Me.FilterIntersectElement(Me.curEle, colXJB, True)
            End If
        End If

        ' These start as False, empty and zero and are read after the cover-area call, which
        ' receives them so it can report the girder-bottom case, the excluded ids and the extra
        ' girder area.
        Dim isGetGirderBottom As Boolean = False
        Dim colInterNoKj As New Collection
        Dim colInterNoGirder As New Collection

        Dim maxModuleInfo As VolumeModuleInfo = Nothing
        Dim jclModuleInfo2 As VolumeModuleInfo = Nothing
        Dim girderMinArea As Double = 0
        ' Produces the per-category deduction areas (the inter*Module fields) that every formula
        ' below subtracts.
        Dim jclModuleInfo As VolumeModuleInfo = GetIndependentFoundationCoverArea(Me.curEle, jclSolid, jclModuleFaceArr, dtFaceArr, jbc, interElem, maxModuleInfo, jclModuleInfo2, girderMinArea, colInterNoKj, colInterNoGirder, countItem, isGetGirderBottom)

        ' In the girder-bottom case, the first pass is replaced by a second pass on a solid
        ' rebuilt from curEle instead of jclSolid. The second pass reuses the same faces, rules
        ' and output collections.
        If isGetGirderBottom Then
            '重新创建地梁底部实体
            Dim jclModuleSolid As Solid = CreationClass.CreateGirderSolid(Me.curEle)
            ' Reset before the second pass so an area from the first pass is not added again if
            ' the second pass does not set it.
            girderMinArea = 0
            jclModuleInfo = GetIndependentFoundationCoverArea2(Me.curEle, jclModuleSolid, jclModuleFaceArr, dtFaceArr, jbc, interElem, maxModuleInfo, jclModuleInfo2, girderMinArea, colInterNoKj, colInterNoGirder, countItem)
        End If
        ' When stander is set, the gross area comes from the width, height and length. Otherwise
        ' it comes from summing actual face areas.
        If stander Then
            If isNsfsc Then
                ' The formula text lists the same seventeen deductions that the result line
                ' subtracts, though in a different order. Any deduction added to one must also be
                ' added to the other, or the shown formula and the value will disagree.
                calcResult.formula = Chr(AscW("(")) & GlobeResource.JCLWidthText & CTDbl(Me.width / 1000) &
                     GlobeResource.JCLHeightText & CTDbl(Me.height / 1000) &
                     GlobeResource.RevitMultiptyText & "2" & ")" & GlobeResource.RevitMultiptyText & CTDbl(jclLen) &
                     GlobeResource.mergerText & CTDbl(girderMinArea) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interZJModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interHJDModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interMtjModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interDlctModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interZDModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interJsjModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interPoleModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interJCLModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interTXJCModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interKJZModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interQZModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interGirderModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interLLModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interTQModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interXJBModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interDcModule) &
                     GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interZMModule)
                ' Full perimeter area in square metres: width 600 mm, height 500 mm and length 10
                ' give (0.6 + 0.5*2)*10 = 16, plus girderMinArea, minus all deductions.
                calcResult.result = (Me.width / 1000 + Me.height / 1000 * 2) * jclLen + girderMinArea -
                   jclModuleInfo.interZJModule - jclModuleInfo.interHJDModule - jclModuleInfo.interMtjModule - jclModuleInfo.interDlctModule - jclModuleInfo.interZDModule - jclModuleInfo.interJsjModule -
                   jclModuleInfo.interJCLModule - jclModuleInfo.interTXJCModule - jclModuleInfo.interKJZModule - jclModuleInfo.interQZModule -
                   jclModuleInfo.interGirderModule - jclModuleInfo.interLLModule - jclModuleInfo.interTQModule - jclModuleInfo.interXJBModule - jclModuleInfo.interDcModule - jclModuleInfo.interPoleModule - jclModuleInfo.interZMModule
                ' Ids from both exclusion collections are merged into colDetectionCode. The
                ' Contains check avoids the error that Collection.Add raises on a repeated key.
                For Each colInterJcl As Integer In colInterNoKj
                    If Not colDetectionCode.Contains(colInterJcl) Then colDetectionCode.Add(colInterJcl, colInterJcl.ToString)
                Next
                For Each colInterZj As Integer In colInterNoGirder
                    If Not colDetectionCode.Contains(colInterZj) Then colDetectionCode.Add(colInterZj, colInterZj.ToString)
                Next
            Else
                ' The sides-only case does not use jclModuleInfo directly but a deduction set
                ' derived from it and maxModuleInfo.
                Dim sideModuleInfo As VolumeModuleInfo = GetSideModuleInfo(jclModuleInfo, maxModuleInfo)
                calcResult.formula = Chr(AscW("(")) & GlobeResource.JCLHeightText & CTDbl(Me.height / 1000) &
                     GlobeResource.RevitMultiptyText & "2" & ")" & GlobeResource.RevitMultiptyText & CTDbl(jclLen) &
                     GlobeResource.mergerText & CTDbl(girderMinArea) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interZJModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interHJDModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interMtjModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interDlctModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interZDModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interJsjModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interPoleModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interJCLModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interTXJCModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interKJZModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interQZModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interGirderModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interLLModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interTQModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interXJBModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interDcModule) &
                     GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interZMModule)
                '侧向面的面积
                calcResult.result = Me.height / 1000 * 2 * jclLen + girderMinArea -
                 sideModuleInfo.interZJModule - sideModuleInfo.interHJDModule - sideModuleInfo.interMtjModule - sideModuleInfo.interDlctModule - sideModuleInfo.interZDModule - sideModuleInfo.interJsjModule -
                 sideModuleInfo.interJCLModule - sideModuleInfo.interTXJCModule - sideModuleInfo.interKJZModule - sideModuleInfo.interQZModule -
                 sideModuleInfo.interGirderModule - sideModuleInfo.interLLModule - sideModuleInfo.interTQModule - sideModuleInfo.interXJBModule - sideModuleInfo.interDcModule - sideModuleInfo.interPoleModule - sideModuleInfo.interZMModule
                ' Only colInterNoKj ids are recorded in the sides-only branches, and
                ' colInterNoGirder is ignored.
                For Each colInterJcl As Integer In colInterNoKj
                    If Not colDetectionCode.Contains(colInterJcl) Then colDetectionCode.Add(colInterJcl, colInterJcl.ToString)
                Next
            End If
        Else
            ' Measured branch: the gross area starts at zero, so a Nothing or empty face array
            ' gives a gross area of 0 and a result that can be negative after deductions.
            Dim jclModuleArea As Double = 0
            If isNsfsc Then
                '顶面
                If Not jclModuleFaceArr Is Nothing AndAlso jclModuleFaceArr.Size > 0 Then
                    For Each jclFace As Face In jclModuleFaceArr
                        ' Revit face areas are in square feet. Multiplying by 0.3048 squared gives
                        ' square metres, so 100 square feet becomes about 9.29.
                        jclModuleArea += jclFace.Area * 0.3048 * 0.3048
                    Next
                End If
                ' Same deduction list as the stander branch, here applied to the measured top-face
                ' area.
                calcResult.formula = GlobeResource.JCLText & CTDbl(jclModuleArea) &
                         GlobeResource.mergerText & CTDbl(girderMinArea) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interZJModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interHJDModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interMtjModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interDlctModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interZDModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interJsjModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interPoleModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interJCLModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interKJZModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interQZModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interGirderModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interLLModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interTQModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interXJBModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interTXJCModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interDcModule) &
                         GlobeResource.RevitMinusText & CTDbl(jclModuleInfo.interZMModule)
                ' Summed top-face area plus girderMinArea, minus the same seventeen first-pass
                ' deductions.
                calcResult.result = jclModuleArea + girderMinArea -
                                    jclModuleInfo.interZJModule - jclModuleInfo.interHJDModule - jclModuleInfo.interMtjModule - jclModuleInfo.interDlctModule - jclModuleInfo.interZDModule - jclModuleInfo.interJsjModule -
                                    jclModuleInfo.interJCLModule - jclModuleInfo.interTXJCModule - jclModuleInfo.interKJZModule - jclModuleInfo.interQZModule -
                                    jclModuleInfo.interGirderModule - jclModuleInfo.interLLModule - jclModuleInfo.interTQModule - jclModuleInfo.interXJBModule - jclModuleInfo.interDcModule - jclModuleInfo.interPoleModule - jclModuleInfo.interZMModule
                For Each colInterJcl As Integer In colInterNoKj
                    If Not colDetectionCode.Contains(colInterJcl) Then colDetectionCode.Add(colInterJcl, colInterJcl.ToString)
                Next
                For Each colInterZj As Integer In colInterNoGirder
                    If Not colDetectionCode.Contains(colInterZj) Then colDetectionCode.Add(colInterZj, colInterZj.ToString)
                Next
            Else
                ' Uses the side face array rather than the top faces. The conversion from square
                ' feet to square metres is the same.
                If Not jclModuleSideFaceArr Is Nothing AndAlso jclModuleSideFaceArr.Size > 0 Then
                    For Each jclFace2 As Face In jclModuleSideFaceArr
                        jclModuleArea += jclFace2.Area * 0.3048 * 0.3048
                    Next
                End If
                ' As in the stander sides-only case, deductions come from the combined side info
                ' and not from the raw first pass.
                Dim sideModuleInfo As VolumeModuleInfo = GetSideModuleInfo(jclModuleInfo, maxModuleInfo)
                calcResult.formula = GlobeResource.JCLText & CTDbl(jclModuleArea) &
                         GlobeResource.mergerText & CTDbl(girderMinArea) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interZJModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interHJDModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interMtjModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interDlctModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interZDModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interJsjModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interPoleModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interJCLModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interTXJCModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interKJZModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interQZModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interGirderModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interLLModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interTQModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interXJBModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interDcModule) &
                         GlobeResource.RevitMinusText & CTDbl(sideModuleInfo.interZMModule)
                ' Measured side area plus girderMinArea, minus the side deductions.
                calcResult.result = jclModuleArea + girderMinArea -
                                 sideModuleInfo.interZJModule - sideModuleInfo.interHJDModule - sideModuleInfo.interMtjModule - sideModuleInfo.interDlctModule - sideModuleInfo.interZDModule - sideModuleInfo.interJsjModule -
                                 sideModuleInfo.interJCLModule - sideModuleInfo.interTXJCModule - sideModuleInfo.interKJZModule - sideModuleInfo.interQZModule -
                                 sideModuleInfo.interGirderModule - sideModuleInfo.interLLModule - sideModuleInfo.interTQModule - sideModuleInfo.interXJBModule - sideModuleInfo.interDcModule - sideModuleInfo.interPoleModule - sideModuleInfo.interZMModule
                For Each colInterJcl As Integer In colInterNoKj
                    If Not colDetectionCode.Contains(colInterJcl) Then colDetectionCode.Add(colInterJcl, colInterJcl.ToString)
                Next
            End If
        End If

        ' Runs on every branch with the top-face array and whatever ids were collected, so the
        ' check content is attached to calcResult whichever formula was chosen.
        GetDedectionsCheckContent(jclModuleFaceArr, colDetectionCode, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' Computes the volume of a layer from its area in square millimetres and its thickness in
    ''' millimetres, minus the volumes of intersecting elements picked by arrRule. Most sets are
    ''' filtered against colCurDcElem, not Me.curEle.
    ''' </summary>
    Public Sub CalcJclDcVol(ByVal colCurDcElem As Collection, ByVal dcSolid As Solid, ByVal dcArea As Double, ByVal dcPly As Double, ByVal arrRule As ArrayList,
                               ByVal colInterDc As Collection, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        '获取扣减的交叉部分
        Dim interElem As New JCLInterElem
        ' With no rules, interElem stays empty and only the gross area-times-thickness volume
        ' remains apart from what GetJCLDcIntersectVolume returns.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            '扣除门洞
            If arrRule.Contains(JCLDeductionRule2_1) Then
                ' Door openings are matched against the layer elements, but slab edges on the next
                ' line are still matched against Me.curEle.
                interElem.colInterMtj = Me.FilterZMIntersectElement(colCurDcElem, colMtj)
                '获取相交的楼板边缘
                interElem.colInterSlabEdge = Me.FilterIntersectElement(Me.curEle, colSlabEdge, True)
                ' Runs only after both the door-opening and slab-edge sets are filled, because it
                ' is given both of them.
                Me.AddTwoCollection(Nothing, interElem.colInterSlabEdge, interElem.colInterMtj)
            End If
            If arrRule.Contains("地沟") OrElse arrRule.Contains("地沟外一圈") Then
                '扣除地沟
                interElem.colInterDLJC = Me.FilterZMIntersectElement(colCurDcElem, colDLJC)
            End If
            If arrRule.Contains(JCLDeductionRule8) Then
                ' Column-like deductions under this rule use Me.curEle, unlike the layer-based
                ' filters around it.
                interElem.colInterZD = Me.FilterIntersectElement(Me.curEle, colZD, True)
            End If
            If arrRule.Contains("积水坑") Then
                '集水井
                interElem.colInterJSJ = Me.FilterZMIntersectElement(colCurDcElem, colJSJ)
            End If
            ' In this method the "内防水层" rule fills colInterPole, whereas in CalcJclArea it fills
            ' the KJZ and QZ sets.
            If arrRule.Contains("内防水层") Then
                '柱
                interElem.colInterPole = Me.FilterZMIntersectElement(colCurDcElem, colPole)
            End If

            If arrRule.Contains("交叉筏板") Then
                '交叉筏板
                interElem.colInterJCL = Me.FilterZMIntersectElement(colCurDcElem, colJCL)
            End If
            If arrRule.Contains(JCLDeductionRule11_1) OrElse arrRule.Contains(JCLDeductionRule11_5) Then
                '踢脚线
                interElem.colInterTXJC = Me.FilterZMIntersectElement(colCurDcElem, colTXJC)
            End If


            If arrRule.Contains(JCLDeductionRule13) Then
                ' The caller supplies colInterDc as the candidate set, so this deduction depends
                ' on the layer elements it passes in.
                interElem.colInterDC = Me.FilterZMIntersectElement(colCurDcElem, colInterDc)
            End If

        End If

        ' Filled by GetJCLDcIntersectVolume and later handed to the check step as the ids for this
        ' volume.
        Dim filterElemID As New Collection
        Dim dcModuleInfo As VolumeModuleInfo = GetJCLDcIntersectVolume(dcSolid, interElem, filterElemID, countItem)

        ' The formula shows the area in square metres and the thickness in metres, followed by
        ' eight volume deductions.
        calcResult.formula = GlobeResource.JCLText & CTDbl(dcArea / 1000 / 1000) &
               GlobeResource.JCLThickText & CTDbl(dcPly / 1000) &
               GlobeResource.RevitMinusText & CTDbl(dcModuleInfo.interMtjVol) &
               GlobeResource.RevitMinusText & CTDbl(dcModuleInfo.interDlctVol) &
               GlobeResource.RevitMinusText & CTDbl(dcModuleInfo.interZDVol) &
               GlobeResource.RevitMinusText & CTDbl(dcModuleInfo.interJsjVol) &
               GlobeResource.RevitMinusText & CTDbl(dcModuleInfo.interPoleVol) &
               GlobeResource.RevitMinusText & CTDbl(dcModuleInfo.interJCLVol) &
               GlobeResource.RevitMinusText & CTDbl(dcModuleInfo.interTXJCVol) &
               GlobeResource.RevitMinusText & CTDbl(dcModuleInfo.interDcVol)
        ' dcArea 2,000,000 square mm becomes 2 square metres and dcPly 100 mm becomes 0.1 m, so
        ' the gross volume is 0.2 cubic metres before the eight deductions listed in the formula.
        calcResult.result = dcArea / 1000 / 1000 * dcPly / 1000 - dcModuleInfo.interMtjVol - dcModuleInfo.interDlctVol - dcModuleInfo.interZDVol - dcModuleInfo.interJsjVol - dcModuleInfo.interJCLVol - dcModuleInfo.interTXJCVol - dcModuleInfo.interDcVol - dcModuleInfo.interPoleVol
        ' Unlike CalcJclArea, this step receives the layer solid and the ids collected during the
        ' volume calculation.
        GetDedectionsCheckContent(dcSolid, filterElemID, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
#End Region

End Class
