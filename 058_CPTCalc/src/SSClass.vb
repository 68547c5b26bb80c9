' Computes quantity take-off results for the Revit element the base class holds in curEle. Calc
' recreates three collections, fills them with intersecting walls and two other component classes,
' and then runs CalcSS. The polygon path reduces the bottom faces to millimetre values: outline
' length, merged area, wall-contact length and per-face outlines. It then turns each count item
' into CalcResult entries, keyed by item name, in two collections that go to the base result
' routines. The private CalcSs methods each compute one quantity from given measures and the
' selected deduction rules, while other helpers supply deductions from crossing elements, padded
' areas and strip widths. Revit feet become millimetres through 304.8, and results are reported in
' metres, square metres or cubic metres by dividing by powers of 1000.
Imports Autodesk.Revit.DB
Imports CptLib

''' <summary>
''' Overrides Calc and InitIntersectComponent from OtherBase and reads curEle and curValue from the
''' base, so every result here concerns the one element the base currently holds.
''' </summary>
Public Class SSClass
    Inherits OtherBase
    Public Shared MFno As Integer = 829
    ''' <summary>
    ''' The seven class names that GetAllSSInterElems sorts intersecting elements by: the first five
    ''' go to colWall, the sixth to colRamp and the seventh to colFootstep. That method uses its own
    ''' literals, so editing this array alone does not change the sorting.
    ''' </summary>
    Public Shared NeedSubClassNames As String() = {"CPT Walls", "RSM Walls", "Str4468", "Str4478", "Str4520", "CPT Roofs", "CPT Curtain Walls"}
    ''' <summary>
    ''' colWall, colRamp and colFootstep are Nothing until InitIntersectComponent runs. colWall
    ''' feeds the wall-contact length and the wall branches of GetParamByBottomObj, while colRamp
    ''' and colFootstep reach SubWKArea through CalcSsDcVol when the matching deduction rule is
    ''' selected.
    ''' </summary>
    Private colWall As Collection
    Private colRamp As Collection
    Private colFootstep As Collection


    ''' <summary>
    ''' Adds no state of its own; the three intersect collections stay Nothing until
    ''' InitIntersectComponent creates them.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Writes a net area in square metres into calcResult: length times width in mm², less the
    ''' deductions that arrRule selects, divided by 1,000,000. "扣卷边上翻" subtracts RampArea and
    ''' "扣加厚找坡层" subtracts StepArea. With neither rule, or with a null or empty arrRule, nothing is
    ''' subtracted and no ids are collected. Example: length 6000, width 1200 and RampArea 500000
    ''' under the first rule only give (7,200,000 − 500,000) / 1,000,000 = 6.7.
    ''' </summary>
    Private Sub CalcSsLevelArea(ByVal length As Double,
                           ByVal ssWidth As Double,
                           ByVal arrRule As ArrayList,
                           ByVal rampLen As Double,
                           ByVal RampArea As Double,
                           ByVal colRampArea3DCheckId As Collection,
                           ByVal footStepLen As Double,
                           ByVal StepArea As Double,
                           ByVal colStepArea3DCheckId As Collection,
                           ByRef calcResult As CalcResult,
                           ByVal countItem As String)
        ' Both deductions start at 0, so a rule that is absent leaves the gross area untouched.
        Dim deductArea As Double = 0
        Dim deductItemArea As Double = 0
        ' Gathers, once each, the ids of the elements behind the chosen deductions, keyed by the
        ' id text; it is passed to GetDedectionsCheckContent with countItem after the result is
        ' set.
        Dim col3DCheckId As New Collection
        If Not (arrRule Is Nothing) AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("扣卷边上翻") Then       '扣卷材上翻
                deductArea = RampArea
                '处理双净尺
                For Each temp3DCheckId As Integer In colRampArea3DCheckId
                    ' Collection.Contains looks up by key, so the integer id is compared with the
                    ' string key given to Add. This stops an id that appears in both deduction
                    ' lists from being added twice, which would throw on the duplicate key.
                    If Not (col3DCheckId.Contains(temp3DCheckId)) Then
                        col3DCheckId.Add(temp3DCheckId, temp3DCheckId.ToString)
                    End If
                Next
            End If
            ' Each rule is tested on its own, so with both present both amounts are subtracted and
            ' both id lists are merged into one.
            If arrRule.Contains("扣加厚找坡层") Then       '扣加厚找坡层
                deductItemArea = StepArea
                '处理双净尺
                For Each temp3DCheckId As Integer In colStepArea3DCheckId
                    If Not (col3DCheckId.Contains(temp3DCheckId)) Then
                        col3DCheckId.Add(temp3DCheckId, temp3DCheckId.ToString)
                    End If
                Next
            End If

        End If
        '计算保存数据
        calcResult.formula = "(" & CTDbl(length / 1000.0) & "x" & CTDbl(ssWidth / 1000.0) & "-" & CTDbl(deductArea / 1000.0 / 1000.0) & "-" & CTDbl(deductItemArea / 1000.0 / 1000.0)
        ' The deductions are already in mm², so they are subtracted before the single division by
        ' 1,000,000. The formula string shows length and width in metres and the deductions in
        ' square metres.
        calcResult.result = (length * ssWidth - deductArea - deductItemArea) / 1000.0 / 1000.0
        '获取构件扣减描述
        GetDedectionsCheckContent(MyBase.curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, _
                                  countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Same rule handling as CalcSsLevelArea, but on lengths: tqLen less tqRampLen and tqStepLen,
    ''' all in mm, divided by 1000 to give metres. Example: tqLen 8000, tqRampLen 1500 and tqStepLen
    ''' 500 with both rules give (8000 − 1500 − 500) / 1000 = 6.0, and with neither rule 8.0. Unlike
    ''' the volume methods, a result of zero or below is stored as computed.
    ''' </summary>
    Private Sub CalcSsTqLen(ByVal tqLen As Double, _
                            ByVal arrRule As ArrayList, _
                            ByVal tqRampLen As Double, _
                            ByVal coltqRampLen3DCheckId As Collection, _
                            ByVal tqStepLen As Double, _
                            ByVal coltqStepLen3DCheckId As Collection, _
                            ByRef calcResult As CalcResult, _
                            ByVal countItem As String)
        ' Despite their names, deductArea and deductItemArea hold lengths in mm in this method.
        Dim deductArea As Double = 0
        Dim deductItemArea As Double = 0
        Dim col3DCheckId As New Collection
        If Not (arrRule Is Nothing) AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("扣卷边上翻") Then       '扣卷材上翻
                deductArea = tqRampLen
                '处理双净尺
                For Each temp3DCheckId As Integer In coltqRampLen3DCheckId
                    If Not (col3DCheckId.Contains(temp3DCheckId)) Then
                        col3DCheckId.Add(temp3DCheckId, temp3DCheckId.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("扣加厚找坡层") Then       '扣加厚找坡层
                deductItemArea = tqStepLen
                '处理双净尺
                For Each temp3DCheckId As Integer In coltqStepLen3DCheckId
                    If Not (col3DCheckId.Contains(temp3DCheckId)) Then
                        col3DCheckId.Add(temp3DCheckId, temp3DCheckId.ToString)
                    End If
                Next
            End If
        End If
        '计算保存数据
        calcResult.formula = "(" & CTDbl(tqLen / 1000.0) & "-" & CTDbl(deductArea / 1000.0) & "-" & CTDbl(deductItemArea / 1000.0)
        ' Subtracting before the one division by 1000 keeps every term in mm until the end.
        calcResult.result = (tqLen - deductArea - deductItemArea) / 1000.0
        '获取构件扣减描述
        GetDedectionsCheckContent(MyBase.curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, _
                                  countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Mirrors CalcSsTqLen for wbyLen: subtracts wbyRampLen under "扣卷边上翻" and wbyStepLen under
    ''' "扣加厚找坡层", then converts mm to metres. Example: wbyLen 4200 with only the second rule and
    ''' wbyStepLen 200 gives (4200 − 0 − 200) / 1000 = 4.0.
    ''' </summary>
    Private Sub CalcSsWbyLen(ByVal wbyLen As Double, _
                                ByVal arrRule As ArrayList, _
                                ByVal wbyRampLen As Double, _
                                ByVal colwbyRampLen3DCheckId As Collection, _
                                ByVal wbyStepLen As Double, _
                                ByVal colwbyStepLen3DCheckId As Collection, _
                                ByRef calcResult As CalcResult, _
                                ByVal countItem As String)
        Dim deductArea As Double = 0
        Dim deductItemArea As Double = 0
        ' Holds the ids of the deducting elements, keyed by id text, so that the description built
        ' afterwards names each element once.
        Dim col3DCheckId As New Collection
        If Not (arrRule Is Nothing) AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("扣卷边上翻") Then       '扣卷材上翻
                deductArea = wbyRampLen
                '处理双净尺
                For Each temp3DCheckId As Integer In colwbyRampLen3DCheckId
                    If Not (col3DCheckId.Contains(temp3DCheckId)) Then
                        col3DCheckId.Add(temp3DCheckId, temp3DCheckId.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("扣加厚找坡层") Then       '扣加厚找坡层
                deductItemArea = wbyStepLen
                '处理双净尺
                For Each temp3DCheckId As Integer In colwbyStepLen3DCheckId
                    If Not (col3DCheckId.Contains(temp3DCheckId)) Then
                        col3DCheckId.Add(temp3DCheckId, temp3DCheckId.ToString)
                    End If
                Next
            End If
        End If
        '计算保存数据
        calcResult.formula = "(" & CTDbl(wbyLen / 1000.0) & "-" & CTDbl(deductArea / 1000.0) & "-" & CTDbl(deductItemArea / 1000.0)
        ' A null or empty arrRule gives wbyLen / 1000 unchanged, e.g. 4200 becomes 4.2.
        calcResult.result = (wbyLen - deductArea - deductItemArea) / 1000.0
        '获取构件扣减描述
        GetDedectionsCheckContent(MyBase.curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, _
                                  countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算垫层体积
    ''' </summary>
    ''' <param name="dcwk">垫层超出的宽度</param>
    ''' <param name="dcPly">垫层厚度</param>
    ''' <param name="wbyObj">围边木条对象</param>
    ''' <param name="Length">构件长度</param>
    ''' <param name="ssWidth">构件宽度</param>
    ''' <param name="isNotHaveWall">是否有墙</param>
    ''' <param name="calcResult">计算内容结构体</param>
    ''' <param name="countItem">计算项</param>
    ''' <remarks></remarks>
    Private Sub CalcSsDcVol(ByVal dcwk As Double, _
                                ByVal dcPly As Double, _
                                ByVal wbyObj As Collection, _
                                ByVal Length As Double, _
                                ByVal ssWidth As Double, _
                                ByVal isNotHaveWall As Boolean, _
                                ByVal arrRule As ArrayList, _
                                ByVal rampLen As Double, _
                                ByVal RampArea As Double, _
                                ByVal colRampArea3DCheckId As Collection, _
                                ByVal footStepLen As Double, _
                                ByVal StepArea As Double, _
                                ByVal colStepArea3DCheckId As Collection, _
                                ByRef calcResult As CalcResult, _
                                ByVal countItem As String)
        ' colRampElems and colStepElems stay Nothing unless their rule is selected. As a result,
        ' SubWKArea only examines colRamp or colFootstep elements for rules the user picked, and
        ' with neither rule it exits at once with no extra deduction.
        Dim colRampElems As Collection = Nothing
        Dim colStepElems As Collection = Nothing
        Dim deductArea As Double = 0
        Dim deductItemArea As Double = 0
        Dim col3DCheckId As New Collection
        If Not (arrRule Is Nothing) AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("扣卷边上翻") Then       '扣卷材上翻
                ' Only with this rule on does SubWKArea get the colRamp elements to intersect with
                ' the padding band.
                colRampElems = Me.colRamp
                deductArea = RampArea
                '处理双净尺
                For Each temp3DCheckId As Integer In colRampArea3DCheckId
                    If Not (col3DCheckId.Contains(temp3DCheckId)) Then
                        col3DCheckId.Add(temp3DCheckId, temp3DCheckId.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("扣加厚找坡层") Then       '扣加厚找坡层
                ' Only with this rule on does SubWKArea get the colFootstep elements.
                colStepElems = Me.colFootstep
                deductItemArea = StepArea
                '处理双净尺
                For Each temp3DCheckId As Integer In colStepArea3DCheckId
                    If Not (col3DCheckId.Contains(temp3DCheckId)) Then
                        col3DCheckId.Add(temp3DCheckId, temp3DCheckId.ToString)
                    End If
                Next
            End If
        End If
        '墙上面积没有减已经扣减的面积
        SubWKArea(MyBase.curEle, colStepElems, colRampElems, wbyObj, CDbl(dcwk), deductItemArea, deductArea) '获取布置范围上的楼梯段，楼梯踏步的
        ' By this point SubWKArea has added, through its ByRef arguments, the padding-band area
        ' over crossing elements to deductItemArea and deductArea, on top of the rule amounts.
        ' With isNotHaveWall the padding dcwk widens both sides; otherwise it widens one. Example:
        ' Length 5000, ssWidth 1000, dcwk 100, dcPly 50 and no deductions give 5000 × 1200 × 50 /
        ' 10⁹ = 0.3 m³ without a wall and 5000 × 1100 × 50 / 10⁹ = 0.275 m³ with one.
        If isNotHaveWall Then            '宽加垫的宽度
            calcResult.formula = "(" + CTDbl(Length / 1000.0) + "x(" + CTDbl(ssWidth / 1000.0) + "+" + CTDbl(dcwk / 1000.0) + "x2)" + "-" + CTDbl(deductArea / 1000 / 1000) + "-" & CTDbl(deductItemArea / 1000.0 / 1000.0) + ")" + "x" + CTDbl(dcPly / 1000.0)
            ' Area in mm² times thickness in mm gives mm³, so three divisions by 1000 give cubic
            ' metres.
            calcResult.result = ((Length * (ssWidth + dcwk * 2) - deductArea - deductItemArea) * dcPly) / 1000.0 / 1000.0 / 1000.0
        Else                            '宽加垫的宽度
            calcResult.formula = "(" + CTDbl(Length / 1000.0) + "x(" + CTDbl(ssWidth / 1000.0) + "+" + CTDbl(dcwk / 1000.0) + ")" + "-" + CTDbl(deductArea / 1000 / 1000) + "-" & CTDbl(deductItemArea / 1000.0 / 1000.0) + ")" + "x" + CTDbl(dcPly / 1000.0)
            calcResult.result = ((Length * (ssWidth + dcwk) - deductArea - deductItemArea) * dcPly) / 1000.0 / 1000.0 / 1000.0
        End If
        ' A net volume of zero or less, as when the deductions exceed the padded area, is reported
        ' as 0 with an empty formula, so this method never passes on a negative quantity.
        If calcResult.result <= 0 Then
            calcResult.formula = ""
            calcResult.result = 0
        End If
        '获取构件扣减描述
        GetDedectionsCheckContent(MyBase.curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, _
                                  countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算面砖顶砖体积
    ''' </summary>
    ''' <param name="ttPly">面砖厚度</param>
    ''' <param name="wbyObj">围边木条对象</param>
    ''' <param name="Length">构件长度</param>
    ''' <param name="ssWidth">构件宽度</param>
    ''' <param name="calcResult">计算内容结构体</param>
    ''' <param name="countItem">计算项</param>
    ''' <remarks></remarks>
    Private Sub CalcSsTtVol(ByVal ttPly As Double, _
                            ByVal wbyObj As Collection, _
                            ByVal Length As Double, _
                            ByVal ssWidth As Double, _
                            ByVal isNotHaveWall As Boolean, _
                            ByVal arrRule As ArrayList, _
                            ByVal rampLen As Double, _
                            ByVal RampArea As Double, _
                            ByVal colRampArea3DCheckId As Collection, _
                            ByVal footStepLen As Double, _
                            ByVal StepArea As Double, _
                            ByVal colStepArea3DCheckId As Collection, _
                            ByRef calcResult As CalcResult, _
                            ByVal countItem As String)
        ' Uses the same deduction rules as CalcSsLevelArea, but multiplies the net area by ttPly
        ' and divides by 10⁹ to give cubic metres; neither padding nor a SubWKArea deduction
        ' applies here. Example: Length 6000, ssWidth 1200, ttPly 10 and RampArea 200000 under
        ' "扣卷边上翻" give (7,200,000 − 200,000) × 10 / 10⁹ = 0.07.
        Dim deductArea As Double = 0
        Dim deductItemArea As Double = 0
        Dim col3DCheckId As New Collection
        If Not (arrRule Is Nothing) AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("扣卷边上翻") Then       '扣卷材上翻
                deductArea = RampArea
                '处理双净尺
                For Each temp3DCheckId As Integer In colRampArea3DCheckId
                    If Not (col3DCheckId.Contains(temp3DCheckId)) Then
                        col3DCheckId.Add(temp3DCheckId, temp3DCheckId.ToString)
                    End If
                Next
            End If
            If arrRule.Contains("扣加厚找坡层") Then       '扣加厚找坡层
                deductItemArea = StepArea
                '处理双净尺
                For Each temp3DCheckId As Integer In colStepArea3DCheckId
                    If Not (col3DCheckId.Contains(temp3DCheckId)) Then
                        col3DCheckId.Add(temp3DCheckId, temp3DCheckId.ToString)
                    End If
                Next
            End If
        End If
        calcResult.formula = "(" + CTDbl(Length / 1000.0) + "x" + CTDbl(ssWidth / 1000.0) + "-" + CTDbl(deductArea / 1000.0 / 1000.0) + "-" & CTDbl(deductItemArea / 1000.0 / 1000.0) + ")" + "x" + CTDbl(ttPly / 1000.0)
        calcResult.result = ((Length * ssWidth - deductArea - deductItemArea) * ttPly) / 1000.0 / 1000.0 / 1000.0
        ' As in CalcSsDcVol, a non-positive volume becomes 0 with an empty formula.
        If calcResult.result <= 0 Then
            calcResult.formula = ""
            calcResult.result = 0
        End If
        '获取构件扣减描述
        GetDedectionsCheckContent(MyBase.curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, _
                                  countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Order matters. The collections must be recreated before GetAllSSInterElems adds to them;
    ''' otherwise the first element would hit a null collection and later elements would keep the
    ''' previous element's intersections. CalcSS runs last so that it sees the filled collections.
    ''' </summary>
    Public Overrides Sub Calc()
        Me.SetPosValue(True)
        Me.InitIntersectComponent()
        GetAllSSInterElems(MyBase.curEle.Document, MyBase.curEle)     '获取所有可能相交的构件
        CalcSS()
    End Sub

    ''' <summary>
    ''' Each call replaces the three collections with empty ones, dropping whatever the previous
    ''' Calc gathered.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent()
        colWall = New Collection
        colRamp = New Collection
        colFootstep = New Collection
    End Sub

    ''' <summary>
    ''' 计算多边形素砂浆找平层
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcPolygonSS()
        ' All geometry is reduced once at the start to mm quantities. Length comes from the bottom
        ' faces, bottomArea is the merged outline area, tqTotalLen is the length of outline edges
        ' lying along crossing walls, and colbottomGraphy holds the unmerged face outlines. Each
        ' count item below only rescales or recombines these values.
        Dim Length As Double = 0
        Dim colBottomFace As Collection = OtherBase.GetBottomFace(MyBase.curEle)
        Dim colTopFace As Collection = GetOtherComponentTopFace(MyBase.curEle)
        ' GetOtherComponentLength's value is scaled by 304.8, the feet-to-millimetre factor, so
        ' Length is in mm like every other quantity here.
        Length = MyBase.GetOtherComponentLength(colBottomFace) * 304.8
        Me.CalcPolygonSSTopArea(colTopFace)

        Dim bottomArea As Double = CalcPolygonSSBottomArea(colBottomFace)
        ' Depends on colWall having been filled by Calc; with no crossing walls the length is 0.
        Dim tqTotalLen As Double = Me.CalcPolygonSSTQLength(colBottomFace, Me.colWall)

        Dim colbottomGraphy As Collection
        ' Holds one outline per bottom face, or Nothing when there are no faces;
        ' GetPolygonSSDcArea pads these outlines in the "垫" item.
        colbottomGraphy = Me.CalcPolygonBottomGraphy(colBottomFace)

        ' tqd1 and tqd2 start at -1 and the two texts start empty before GetTQD sets them. The
        ' same four values feed the characteristic and, in the "面积" and "小票" items, the remark
        ' through AddTQDRemark.
        Dim tqd1 As Integer = -1
        Dim tqd2 As Integer = -1
        Dim tqdType As String = String.Empty
        Dim tqdBz As String = ""
        GetTQD(Me.curEle, "", tqd1, tqd2, tqdType, tqdBz)
        Dim isMsTqd As Boolean = IsMs(tqdType)

        ' itemCol lists the count items for the current type. Each item drives one branch below
        ' and is the key under which qdItemValue and ysItemValue store its result, so a repeated
        ' item would make Collection.Add throw on the duplicate key.
        Dim itemCol As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        Dim qdItemValue As New Collection                          ' 切断匹配名称
        Dim ysItemValue As New Collection                          ' 预算匹配名称
        Dim ProjectType As String = ElevationLib.MemoryProperDataClass.CurType
        ' The characteristic text is built once and shared by every count item, so all results for
        ' this element carry the same description.
        Dim citemCharacteristic As String = ""         '定额特征组合
        '定额特征
        AddCharacteristic(Me.curEle, citemCharacteristic)
        AddTQDCharacteristic(tqd1, tqd2, isMsTqd, tqdBz, citemCharacteristic)
        ' The product name comes from the element's type, not from the instance, and is added to
        ' the characteristic under "商品名称".
        Dim citemMatName As String = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(Me.curEle.GetTypeId()), "商品名称", PubModule.m_doc)
        AddCharacteristic("商品名称", citemMatName, citemCharacteristic)

        AddAnnotation(Me.curEle, citemCharacteristic)         ' 加注
        Dim calcitem As CalcResult
        Dim calcResult As CalcResult
        ' calcitem and calcResult are recreated for each item, but inside a branch they are reused
        ' across passes of the inner loops. Each saved result is therefore taken with Copy before
        ' the same object is changed again.
        For Each tempType As String In itemCol
            calcitem = New CalcResult
            calcResult = New CalcResult
            calcitem.characteristic = citemCharacteristic
            calcResult.characteristic = citemCharacteristic

            calcitem.remark = MyBase.GetRemark(MyBase.curEle, MyBase.curValue.cptClass, tempType)
            calcResult.remark = MyBase.GetRemark(MyBase.curEle, MyBase.curValue.cptClass, tempType)
            Dim col3DCheckId As New Collection             '存储计算构件，处理双净尺
            Select Case tempType                       '不同的计算项
                ' The value is set only when IsUserDefineRule is true; otherwise the fresh
                ' calcitem is stored as constructed. The same calcitem goes into both collections,
                ' and bottomArea in mm² over 1,000,000 gives m², so 7,200,000 becomes 7.2.
                Case "面积"        '侧面积计算只能先上翻，在上拼贴面积
                    AddTQDRemark(tqd1, tqd2, isMsTqd, tqdBz, calcitem, calcResult)           '提取定额特征
                    If IsUserDefineRule Then
                        calcitem.formula = CTDbl(bottomArea / 1000.0 / 1000)
                        calcitem.result = bottomArea / 1000.0 / 1000
                    End If
                    '获取构件扣减描述
                    GetDedectionsCheckContent(MyBase.curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, _
                                              tempType, calcitem)
                    qdItemValue.Add(calcitem, tempType)
                    ysItemValue.Add(calcitem, tempType)

                Case "小票"     '小票匹配可以自定义基层，这项面积减卷边上翻
                    Dim qdItemValue1 As New Collection '切断每个构件计算量
                    Dim qdItemValue2 As New Collection '切断每个构件小票
                    AddTQDRemark(tqd1, tqd2, isMsTqd, tqdBz, calcitem, calcResult)           '提取定额特征
                    ' Both outcomes of GetUserDefineRule set the bottom area in m² on calcitem and
                    ' copy it to calcResult. Outside isQDDERule both keep their fresh values
                    ' before GetXsPly.
                    If isQDDERule Then        '判断选中的子类是否有预定义规则
                        Dim arrRule As ArrayList = Nothing
                        Dim allRule As ArrayList = Nothing
                        If GetUserDefineRule(ProjectType, tempType, arrRule, allRule) Then
                            calcitem.formula = CTDbl(bottomArea / 1000.0 / 1000)
                            calcitem.result = bottomArea / 1000.0 / 1000
                            calcResult = calcitem.Copy
                        Else
                            calcitem.formula = CTDbl(bottomArea / 1000.0 / 1000)
                            calcitem.result = bottomArea / 1000.0 / 1000
                            calcResult = calcitem.Copy
                        End If
                    End If
                    ' GetXsPly receives calcitem as its calcResult, calcResult as its
                    ' calcItemResult, qdItemValue1 as colQDValue and qdItemValue2 as colItemValue.
                    ' Matches from project keys therefore end in qdItemValue2, which goes to
                    ' qdItemValue, and matches from budget keys end in qdItemValue1, which goes to
                    ' ysItemValue.
                    GetXsPly(tempType, calcitem, calcResult, qdItemValue1, qdItemValue2, citemCharacteristic)

                    qdItemValue.Add(qdItemValue2, tempType)
                    ysItemValue.Add(qdItemValue1, tempType)

                ' tqTotalLen in mm over 1000 gives metres. Like the area item, it is filled only
                ' under IsUserDefineRule, and the same object goes into both collections.
                Case "周长" '扣
                    If IsUserDefineRule Then
                        calcitem.formula = CTDbl(tqTotalLen / 1000.0)
                        calcitem.result = tqTotalLen / 1000.0
                    End If
                    '获取构件扣减描述
                    GetDedectionsCheckContent(MyBase.curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, _
                                              tempType, calcitem)
                    qdItemValue.Add(calcitem, tempType)
                    ysItemValue.Add(calcitem, tempType)
                ' The outline length from the bottom faces, in metres; for example, 6000 mm gives
                ' 6.0.
                Case "木条长度"
                    If IsUserDefineRule Then
                        calcitem.formula = CTDbl(Length / 1000.0)
                        calcitem.result = Length / 1000.0
                    End If
                    '获取构件扣减描述
                    GetDedectionsCheckContent(MyBase.curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, _
                                              tempType, calcitem)

                    qdItemValue.Add(calcitem, tempType)
                    ysItemValue.Add(calcitem, tempType)
                ' The strip count is Math.Floor(length in metres / spacing − 1), multiplied by
                ' stripWidth in metres. Example: Length 6000 and spacing 0.5 give floor(12 − 1) =
                ' 11, and with stripWidth 1200 the result is 11 × 1.2 = 13.2. A count of 0 or less
                ' stores nothing for that spacing, so its key is absent.
                Case "木条面积"            '计算木条面积
                    Dim qdItemValue1 As New Collection '切断每个构件计算量
                    Dim qdItemValue2 As New Collection '切断每个构件小票
                    ' The length in mm of the longest nearly level edge of the cutting face, used
                    ' here as the strip width.
                    Dim stripWidth As Double = GetPolygonSSWidth(MyBase.curEle)
                    If isQDDERule Then
                        Dim colSpaceQD As Collection = Nothing
                        Dim colSpaceItem As Collection = Nothing
                        ' The add-value lists come in pairs: each odd position holds a spacing and
                        ' the next position holds the key the result is stored under, hence Step 2
                        ' and the i + 1 lookups. Both collections must come back non-null, because
                        ' Count is read without a check.
                        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, tempType, "Str26400", colSpaceQD, colSpaceItem)
                        ' Caches each computed result under its spacing value, so the second list
                        ' reuses a result already worked out for the same spacing. Keys are
                        ' converted to text, which is why the lookups use CStr.
                        Dim colCalculated As New Collection
                        If colSpaceQD.Count > 0 Then
                            For i As Integer = 1 To colSpaceQD.Count Step 2
                                If colCalculated.Contains(colSpaceQD(i)) Then
                                    calcResult = CType(colCalculated(CStr(colSpaceQD(i))), CalcResult).Copy
                                    qdItemValue2.Add(calcResult.Copy, colSpaceQD(i + 1))
                                Else
                                    Dim space As Double = colSpaceQD(i)
                                    If Not (Math.Floor(Length / 1000.0 / space - 1) <= 0) Then
                                        calcResult.formula = CTDbl(Math.Floor(Length / 1000.0 / space - 1)) + "x" + CTDbl(stripWidth / 1000.0)
                                        calcResult.result = Math.Floor(Length / 1000.0 / space - 1) * stripWidth / 1000.0
                                        If calcResult.result <= 0 Then
                                            calcResult.formula = ""
                                            calcResult.result = 0
                                        End If
                                        qdItemValue2.Add(calcResult.Copy, colSpaceQD(i + 1))
                                        colCalculated.Add(calcResult.Copy, colSpaceQD(i))
                                    End If
                                End If
                            Next
                        End If
                        ' Results from this list reach qdItemValue1 and so ysItemValue. Those from
                        ' the list above reach qdItemValue2 and so qdItemValue.
                        If colSpaceItem.Count > 0 Then
                            For i As Integer = 1 To colSpaceItem.Count Step 2
                                If colCalculated.Contains(colSpaceItem(i)) Then
                                    calcitem = CType(colCalculated(CStr(colSpaceItem(i))), CalcResult).Copy
                                    qdItemValue1.Add(calcitem.Copy, colSpaceItem(i + 1))
                                Else
                                    Dim space As Double = colSpaceItem(i)
                                    If Not (Math.Floor(Length / 1000.0 / space - 1) <= 0) Then
                                        calcitem.formula = CTDbl(Math.Floor(Length / 1000.0 / space - 1)) + "x" + CTDbl(stripWidth / 1000.0)
                                        calcitem.result = Math.Floor(Length / 1000.0 / space - 1) * stripWidth / 1000.0
                                        If calcitem.result <= 0 Then
                                            calcitem.formula = ""
                                            calcitem.result = 0
                                        End If
                                        qdItemValue1.Add(calcitem.Copy, colSpaceItem(i + 1))
                                        colCalculated.Add(calcitem.Copy, colSpaceItem(i))
                                    End If
                                End If
                            Next
                        End If
                        qdItemValue.Add(qdItemValue2, tempType)
                        ysItemValue.Add(qdItemValue1, tempType)
                        ' Continue For skips the non-rule path below, so results in the rule mode
                        ' are stored without GetDedectionsCheckContent being called.
                        Continue For
                    End If
                    Dim stripSpace As Double = 0
                    ' Outside the rule mode the lists come from GetQDAddValue and the
                    ' three-argument GetItemAddValue, and nothing is cached. Results from the
                    ' first list go into qdItemValue1 and end in ysItemValue, while results from
                    ' the second go into qdItemValue2 and end in qdItemValue.
                    Dim colSpaceQDValue As Collection = GetQDAddValue(ElevationLib.MemoryProperDataClass.CurType, tempType, "Str26400")
                    Dim stripItemSpace As Double = 0
                    Dim colSpaceItemValue As Collection = GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, tempType, "Str26400")
                    If colSpaceQDValue.Count > 0 Then  '从清单
                        For i As Integer = 1 To colSpaceQDValue.Count Step 2
                            stripSpace = colSpaceQDValue(i)
                            ' Cleared on each pass so that a spacing yielding no strips cannot
                            ' carry the previous spacing's value, although such a spacing is not
                            ' stored anyway.
                            calcitem.formula = ""
                            calcitem.result = 0
                            If Not (Math.Floor(Length / 1000.0 / stripSpace - 1) <= 0) Then
                                calcitem.formula = CTDbl(Math.Floor(Length / 1000.0 / stripSpace - 1)) + "x" + CTDbl(stripWidth / 1000.0)
                                calcitem.result = Math.Floor(Length / 1000.0 / stripSpace - 1) * stripWidth / 1000.0
                                If calcitem.result <= 0 Then
                                    calcitem.formula = ""
                                    calcitem.result = 0
                                End If
                                GetDedectionsCheckContent(MyBase.curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, _
                                           tempType, calcitem)
                                qdItemValue1.Add(calcitem.Copy, colSpaceQDValue(i + 1))
                            End If
                        Next
                    End If
                    ' Same formula for the second list, written to calcResult; a spacing of 0.5
                    ' with Length 6000 again gives 11 strips.
                    If colSpaceItemValue.Count > 0 Then  '从预算
                        For i As Integer = 1 To colSpaceItemValue.Count Step 2
                            stripItemSpace = colSpaceItemValue(i)
                            calcResult.formula = ""
                            calcResult.result = 0
                            If Not (Math.Floor(Length / 1000.0 / stripItemSpace - 1) <= 0) Then
                                calcResult.formula = CTDbl(Math.Floor(Length / 1000.0 / stripItemSpace - 1)) + "x" + CTDbl(stripWidth / 1000.0)
                                calcResult.result = Math.Floor(Length / 1000.0 / stripItemSpace - 1) * stripWidth / 1000.0
                                If calcResult.result <= 0 Then
                                    calcResult.formula = ""
                                    calcResult.result = 0
                                End If
                                GetDedectionsCheckContent(MyBase.curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, _
                                           tempType, calcResult)
                                qdItemValue2.Add(calcResult.Copy, colSpaceItemValue(i + 1))
                            End If
                        Next
                    End If
                    qdItemValue.Add(qdItemValue2, tempType)
                    ysItemValue.Add(qdItemValue1, tempType)
                ' In the rule mode, the multiplier comes from the "面层面积" list and the padding
                ' width from the "小票" list, read at the same index i, so both lists must line up
                ' pair by pair. GetPolygonSSDcArea grows every face outline by the width and sums
                ' the areas in mm². Example: a padded area of 7,200,000 mm² and a value of 100
                ' give 7.2 × 0.1 = 0.72.
                Case "垫"     '可加垫层宽，要通过公式
                    Dim qdItemValue1 As New Collection '切断每个构件计算量
                    Dim qdItemValue2 As New Collection '切断每个构件小票
                    If isQDDERule Then
                        Dim colFormulaQD As Collection = Nothing
                        Dim colFormulaItem As Collection = Nothing
                        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, tempType, "面层面积", colFormulaQD, colFormulaItem)
                        Dim colWidthQD As Collection = Nothing
                        Dim colWidthItem As Collection = Nothing
                        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, tempType, "小票", colWidthQD, colWidthItem)
                        ' The cache is keyed by the "面层面积" value alone, so two entries with the
                        ' same value but different widths share the first computed result.
                        Dim colCalculated As New Collection
                        If colFormulaQD.Count > 0 Then
                            For i As Integer = 1 To colFormulaQD.Count Step 2
                                If colCalculated.Contains(colFormulaQD(i)) Then
                                    calcResult = CType(colCalculated(CStr(colFormulaQD(i))), CalcResult).Copy
                                    qdItemValue2.Add(calcResult.Copy, colFormulaQD(i + 1))
                                Else
                                    Dim formual As Double = colFormulaQD(i)
                                    Dim dcWidth As Double = colWidthQD(i)
                                    Dim dcArea As Double = GetPolygonSSDcArea(colbottomGraphy, dcWidth)
                                    calcResult.formula = ""
                                    calcResult.result = 0
                                    calcResult.formula = "(" + CTDbl(dcArea / 1000.0 / 1000.0) + "x" + CTDbl(formual / 1000.0)
                                    calcResult.result = dcArea / 1000.0 / 1000.0 * formual / 1000.0
                                    If calcResult.result <= 0 Then
                                        calcResult.formula = ""
                                        calcResult.result = 0
                                    End If
                                    qdItemValue2.Add(calcResult.Copy, colFormulaQD(i + 1))
                                    colCalculated.Add(calcResult.Copy, colFormulaQD(i))
                                End If
                            Next
                        End If
                        If colFormulaItem.Count > 0 Then
                            For i As Integer = 1 To colFormulaItem.Count Step 2
                                If colCalculated.Contains(colFormulaItem(i)) Then
                                    calcitem = CType(colCalculated(CStr(colFormulaItem(i))), CalcResult).Copy
                                    qdItemValue1.Add(calcitem.Copy, colFormulaItem(i + 1))
                                Else
                                    Dim formual As Double = colFormulaItem(i)
                                    Dim dcWidth As Double = colWidthItem(i)
                                    Dim dcArea As Double = GetPolygonSSDcArea(colbottomGraphy, dcWidth)
                                    calcitem.formula = ""
                                    calcitem.result = 0
                                    calcitem.formula = "(" + CTDbl(dcArea / 1000.0 / 1000.0) + "x" + CTDbl(formual / 1000.0)
                                    calcitem.result = dcArea / 1000.0 / 1000.0 * formual / 1000.0
                                    If calcitem.result <= 0 Then
                                        calcitem.formula = ""
                                        calcitem.result = 0
                                    End If
                                    qdItemValue1.Add(calcitem.Copy, colFormulaItem(i + 1))
                                    colCalculated.Add(calcitem.Copy, colFormulaItem(i))
                                End If
                            Next
                        End If
                        qdItemValue.Add(qdItemValue2, tempType)
                        ysItemValue.Add(qdItemValue1, tempType)
                        Continue For
                    End If

                    ' Outside the rule mode, LJFJValue1 pairs with LJFJValue2 and LJFJValue3 pairs
                    ' with LJFJValue4, each read at the same index. The "小票" value is the padding
                    ' width passed to GetPolygonSSDcArea, and the "面层面积" value is the multiplier.
                    Dim JZZKVol As Double = 0
                    Dim LJFJValue2 As Collection = GetQDAddValue(ElevationLib.MemoryProperDataClass.CurType, tempType, "小票")
                    Dim LJFJFormual1 As Double = 0
                    Dim LJFJValue1 As Collection = GetQDAddValue(ElevationLib.MemoryProperDataClass.CurType, tempType, "面层面积")
                    Dim JZZKItemVol As Double = 0
                    Dim LJFJValue4 As Collection = GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, tempType, "小票")
                    Dim LJFJItemFormual1 As Double = 0
                    Dim LJFJValue3 As Collection = GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, tempType, "面层面积")

                    Dim LJFJArea As Double = 0
                    ' Results from the GetQDAddValue lists go into qdItemValue1 and so end in
                    ' ysItemValue, each checked through GetDedectionsCheckContent before storage.
                    If LJFJValue1.Count > 0 Then '从清单
                        For i As Integer = 1 To LJFJValue1.Count Step 2
                            LJFJFormual1 = LJFJValue1(i)  '公式
                            JZZKVol = LJFJValue2(i)  '体积
                            LJFJArea = GetPolygonSSDcArea(colbottomGraphy, JZZKVol)
                            calcitem.formula = ""
                            calcitem.result = 0
                            calcitem.formula = "(" + CTDbl(LJFJArea / 1000.0 / 1000.0) + "x" + CTDbl(LJFJFormual1 / 1000.0)
                            calcitem.result = LJFJArea / 1000.0 / 1000.0 * LJFJFormual1 / 1000.0
                            If calcitem.result <= 0 Then
                                calcitem.formula = ""
                                calcitem.result = 0
                            End If
                            GetDedectionsCheckContent(MyBase.curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, _
                                       tempType, calcitem)
                            qdItemValue1.Add(calcitem.Copy, LJFJValue1(i + 1))  '小票
                        Next
                    End If
                    ' Results from the GetItemAddValue lists go into qdItemValue2 and so end in
                    ' qdItemValue.
                    If LJFJValue3.Count > 0 Then  '从预算
                        For i As Integer = 1 To LJFJValue3.Count Step 2
                            LJFJItemFormual1 = LJFJValue3(i)  '公式
                            JZZKItemVol = LJFJValue4(i)  '体积
                            LJFJArea = GetPolygonSSDcArea(colbottomGraphy, JZZKItemVol)
                            calcResult.formula = ""
                            calcResult.result = 0
                            calcResult.formula = "(" + CTDbl(LJFJArea / 1000.0 / 1000.0) + "x" + CTDbl(LJFJItemFormual1 / 1000.0)
                            calcResult.result = LJFJArea / 1000.0 / 1000.0 * LJFJItemFormual1 / 1000.0
                            If calcResult.result <= 0 Then
                                calcResult.formula = ""
                                calcResult.result = 0
                            End If
                            GetDedectionsCheckContent(MyBase.curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, _
                                       tempType, calcResult)
                            qdItemValue2.Add(calcResult.Copy, LJFJValue3(i + 1))  '小票
                        Next
                    End If
                    qdItemValue.Add(qdItemValue2, tempType)
                    ysItemValue.Add(qdItemValue1, tempType)
                ' bottomArea in m² times the value in metres; unlike "垫", there is no padding and
                ' a single list supplies the multiplier. Example: bottomArea 7,200,000 mm² and 20
                ' give 7.2 × 0.02 = 0.144.
                Case "面层面积"         '可加面层面积，要通过公式
                    Dim qdItemValue1 As New Collection '切断每个构件计算量
                    Dim qdItemValue2 As New Collection '切断每个构件小票
                    If isQDDERule Then
                        Dim colPlyQD As Collection = Nothing
                        Dim colPlyItem As Collection = Nothing
                        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, tempType, "小票", colPlyQD, colPlyItem)
                        ' Keyed by thickness, so the budget list reuses a result already computed
                        ' for the same thickness in the list above.
                        Dim colCalculated As New Collection
                        If colPlyQD.Count > 0 Then
                            For i As Integer = 1 To colPlyQD.Count Step 2
                                If colCalculated.Contains(colPlyQD(i)) Then
                                    calcResult = CType(colCalculated(CStr(colPlyQD(i))), CalcResult).Copy
                                    qdItemValue2.Add(calcResult.Copy, colPlyQD(i + 1))
                                Else
                                    Dim ply As Double = colPlyQD(i)
                                    calcResult.formula = "(" + CTDbl(bottomArea / 1000.0 / 1000.0) + "x" + CTDbl(ply / 1000.0)
                                    calcResult.result = bottomArea / 1000.0 / 1000.0 * ply / 1000.0
                                    If calcResult.result <= 0 Then
                                        calcResult.formula = ""
                                        calcResult.result = 0
                                    End If
                                    qdItemValue2.Add(calcResult.Copy, colPlyQD(i + 1))
                                    colCalculated.Add(calcResult.Copy, colPlyQD(i))
                                End If
                            Next
                        End If
                        If colPlyItem.Count > 0 Then
                            For i As Integer = 1 To colPlyItem.Count Step 2
                                If colCalculated.Contains(colPlyItem(i)) Then
                                    calcitem = CType(colCalculated(CStr(colPlyItem(i))), CalcResult).Copy
                                    qdItemValue1.Add(calcitem.Copy, colPlyItem(i + 1))
                                Else
                                    Dim ply As Double = colPlyItem(i)
                                    calcitem.formula = "(" + CTDbl(bottomArea / 1000.0 / 1000.0) + "x" + CTDbl(ply / 1000.0)
                                    calcitem.result = bottomArea / 1000.0 / 1000.0 * ply / 1000.0
                                    If calcitem.result <= 0 Then
                                        calcitem.formula = ""
                                        calcitem.result = 0
                                    End If
                                    qdItemValue1.Add(calcitem.Copy, colPlyItem(i + 1))
                                    colCalculated.Add(calcitem.Copy, colPlyItem(i))
                                End If
                            Next
                        End If
                        qdItemValue.Add(qdItemValue2, tempType)
                        ysItemValue.Add(qdItemValue1, tempType)
                        Continue For
                    End If

                    Dim LJFJFormual1 As Double = 0
                    Dim LJFJValue1 As Collection = GetQDAddValue(ElevationLib.MemoryProperDataClass.CurType, tempType, "小票")
                    Dim LJFJItemFormual1 As Double = 0
                    Dim LJFJValue3 As Collection = GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, tempType, "小票")

                    ' Each thickness in the GetQDAddValue list yields one result in qdItemValue1,
                    ' and so in ysItemValue; a non-positive product is stored as 0 with an empty
                    ' formula.
                    If LJFJValue1.Count > 0 Then  '从清单
                        For i As Integer = 1 To LJFJValue1.Count Step 2
                            LJFJFormual1 = LJFJValue1(i)  '公式
                            calcitem.formula = ""
                            calcitem.result = 0
                            calcitem.formula = "(" + CTDbl(bottomArea / 1000.0 / 1000.0) + "x" + CTDbl(LJFJFormual1 / 1000.0)
                            calcitem.result = bottomArea / 1000.0 / 1000.0 * LJFJFormual1 / 1000.0
                            If calcitem.result <= 0 Then
                                calcitem.formula = ""
                                calcitem.result = 0
                            End If
                            GetDedectionsCheckContent(MyBase.curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, _
                                       tempType, calcitem)
                            qdItemValue1.Add(calcitem.Copy, LJFJValue1(i + 1))  '小票
                        Next
                    End If

                    ' Each thickness in the GetItemAddValue list yields one result in
                    ' qdItemValue2, and so in qdItemValue.
                    If LJFJValue3.Count > 0 Then  '从预算
                        For i As Integer = 1 To LJFJValue3.Count Step 2
                            LJFJItemFormual1 = LJFJValue3(i)  '公式
                            calcResult.formula = ""
                            calcResult.result = 0
                            calcResult.formula = "(" + CTDbl(bottomArea / 1000.0 / 1000.0) + "x" + CTDbl(LJFJItemFormual1 / 1000.0)
                            calcResult.result = bottomArea / 1000.0 / 1000.0 * LJFJItemFormual1 / 1000.0
                            If calcResult.result <= 0 Then
                                calcResult.formula = ""
                                calcResult.result = 0
                            End If
                            GetDedectionsCheckContent(MyBase.curEle, col3DCheckId, ElevationLib.MemoryProperDataClass.CurType, _
                                       tempType, calcResult)
                            qdItemValue2.Add(calcResult.Copy, LJFJValue3(i + 1))  '小票
                        Next
                    End If
                    qdItemValue.Add(qdItemValue2, tempType)
                    ysItemValue.Add(qdItemValue1, tempType)
                ' Items not handled above are zeroed and never stored, so they are absent from
                ' both collections passed on.
                Case Else
                    calcitem.formula = ""
                    calcitem.result = 0
            End Select
        Next
        ' The collected results reach the base routines only under isQDDERule: qdItemValue is
        ' processed with Mode.ZDYDE and ysItemValue with Mode.ZDYQD, then both go to GetQDResult
        ' and ysItemValue to GetEnterpriseResult. Otherwise both collections are discarded when
        ' the method returns.
        If isQDDERule Then
            GetItemResult(qdItemValue, BaseGraphy.Mode.ZDYDE)
            GetItemResult(ysItemValue, BaseGraphy.Mode.ZDYQD)
            GetQDResult(qdItemValue, ysItemValue)
            GetEnterpriseResult(ysItemValue)
        End If
    End Sub

    ''' <summary>
    ''' 计算设备基础的找平层、抹灰层底面积
    ''' </summary>
    ''' <param name="colBottomFace">所有底面</param>
    ''' <returns>底面积(mm2)</returns>
    ''' <remarks></remarks>
    Public Shared Function CalcPolygonSSBottomArea(ByVal colBottomFace As Collection) As Double
        ' Merges all bottom faces into one drawing and measures the first closed region found. A
        ' null or empty input returns 0, as does a drawing in which no closed region or union is
        ' produced. Being Shared, it uses no instance state.
        If colBottomFace Is Nothing OrElse colBottomFace.Count = 0 Then
            Return 0
        End If
        Dim bottomArea As Double = 0

        If Not (colBottomFace Is Nothing) AndAlso colBottomFace.Count > 0 Then
            ' Every face's edges are drawn into the same graphicsBlockData. DelSameObj is called
            ' on the combined drawing before CloseClassNew receives it, so neighbouring faces are
            ' evaluated together rather than one by one.
            Dim graphicsBlockData As New GraphicsMathLib.GraphicsBlockDataClass
            Dim colTempFeces As Collection
            Dim faceEdge As CadLib.GraphicsBlock
            For Each colTempFeces In colBottomFace             '所有的底面
                For Each tempFace As Autodesk.Revit.DB.Face In colTempFeces
                    Dim tempEdges As Collection = CalcGeometry3D.GetFaceEdgesToLineArc(tempFace)
                    If Not (tempEdges Is Nothing) Then
                        faceEdge = Nothing
                        Graphics2DLib.Graphics2D.GetGraphyByObjCol(tempEdges, faceEdge)
                        graphicsBlockData.DrawObj(faceEdge, 1)
                    End If
                Next
            Next
            Dim colArea() As Collection = Nothing
            Dim colOpne() As Collection = Nothing
            Dim openClass As New GraphicsMathLib.CloseClassNew
            graphicsBlockData.DelSameObj()
            openClass.SetData(graphicsBlockData.Tkeylist, graphicsBlockData.BlockInfoDic)
            ' GetMaxCloseArea fills colArea; only colArea(0) is turned into a union, and that
            ' union's CalcArea is the returned value.
            openClass.GetMaxCloseArea(colArea, colOpne)
            Dim max As CadLib.UnionBlock = Nothing
            If Not (colArea Is Nothing) Then openClass.UnionPsToUnion(colArea(0), max)
            If Not (max Is Nothing) Then       '获取面积大的区域
                bottomArea = max.CalcArea
            End If
        End If
        Return bottomArea
    End Function
    ''' <summary>
    ''' 计算设备基础找平层、抹灰层顶面积
    ''' </summary>
    ''' <param name="colTopFace">所有顶面</param>
    ''' <returns>顶面积(mm2)</returns>
    ''' <remarks></remarks>
    Private Function CalcPolygonSSTopArea(ByVal colTopFace As Collection) As Double
        ' Sums each top face's Revit area, which is in square feet, times 304.8² to get mm².
        ' Example: a 10 ft² face gives 10 × 92,903.04 = 929,030.4 mm². Faces are added as they
        ' are, without merging. Null or empty input returns 0.
        If colTopFace Is Nothing OrElse colTopFace.Count = 0 Then
            Return 0
        End If
        Dim topArea As Double = 0

        If Not (colTopFace Is Nothing) AndAlso colTopFace.Count > 0 Then
            Dim colTempFeces As Collection
            For Each colTempFeces In colTopFace             '所有的顶面
                For Each tempFace As Autodesk.Revit.DB.Face In colTempFeces
                    topArea = topArea + tempFace.Area * 304.8 * 304.8
                Next
            Next
        End If
        Return topArea
    End Function

    ''' <summary>
    ''' 计算设备基础找平层、抹灰层的的卷面上翻长度
    ''' </summary>
    ''' <param name="colBottomFace">所有底面</param>
    ''' <param name="colCrossWall">所有相交墙体</param>
    ''' <returns>上翻长度(mm)</returns>
    ''' <remarks></remarks>
    Private Function CalcPolygonSSTQLength(ByVal colBottomFace As Collection, _
                                           ByVal colCrossWall As Collection) As Double
        ' Returns 0 when either the bottom faces or the crossing walls are null or empty.
        ' Otherwise each face outline is split into single edges, and every edge is checked
        ' against every wall whose midline is parallel to it. The pieces of the edge returned
        ' against the wall footprint are summed in mm, and an edge running along two walls is
        ' measured against each.
        If colBottomFace Is Nothing OrElse colBottomFace.Count = 0 Then
            Return 0
        End If
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            Return 0
        End If
        Dim ftLen As Double = 0

        Dim faceEdge As CadLib.GraphicsBlock = Nothing
        Dim faceCol As Collection = Nothing
        Dim wallArea As CadLib.GraphicsBlock = Nothing
        Dim wallLine As CadLib.GraphicsBlock = Nothing
        Dim LineOver() As CadLib.GraphicsBlock = Nothing
        For Each colTempFeces As Collection In colBottomFace             '所有的底面
            For Each tempFace As Autodesk.Revit.DB.Face In colTempFeces
                Dim tempEdges As Collection = CalcGeometry3D.GetFaceEdgesToLineArc(tempFace)
                If Not (tempEdges Is Nothing) Then
                    faceEdge = Nothing
                    Graphics2DLib.Graphics2D.GetGraphyByObjCol(tempEdges, faceEdge)

                    If Not (faceEdge Is Nothing) Then
                        faceCol = BaseGraphy.TransAreaobjToLineObj(faceEdge)
                        If Not (faceCol Is Nothing) Then
                            For Each t As CadLib.GraphicsBlock In faceCol
                                For Each tempE As Autodesk.Revit.DB.Element In colCrossWall
                                    ' Only Revit Wall instances count; other elements in the
                                    ' collection are skipped.
                                    If TypeOf tempE Is Autodesk.Revit.DB.Wall Then
                                        wallLine = BaseGraphy.GetWallMidlineObj(tempE)
                                        If (Not (wallLine Is Nothing)) AndAlso GraphicsMathLib.LayerObjectClass.IsParallelObj(wallLine, t) Then
                                            wallArea = BaseGraphy.GetWallGraphy(tempE)
                                            If Not (wallArea Is Nothing) Then
                                                ' LineOver receives the pieces of edge t reported
                                                ' against the wall outline; their lengths add to the
                                                ' total.
                                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, _
                                                                                              t, wallArea, LineOver)
                                                If Not (LineOver Is Nothing) Then
                                                    For Each tempLine As CadLib.GraphicsBlock In LineOver
                                                        ftLen = ftLen + tempLine.CalcLen
                                                    Next
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    End If
                End If
            Next
        Next

        Return ftLen
    End Function

    ''' <summary>
    ''' 计算设备基础的找平层、抹灰层底面区域轮廓
    ''' </summary>
    ''' <returns>底面区域轮廓</returns>
    ''' <remarks></remarks>
    Private Function CalcPolygonBottomGraphy(ByVal colBottomFace As Collection) As Collection
        ' Unlike CalcPolygonSSBottomArea, the outlines are not merged: there is one graphic per
        ' face, in face order, so GetPolygonSSDcArea pads each face on its own. Null or empty
        ' input returns Nothing, and faces whose edges yield no graphic are left out.
        If colBottomFace Is Nothing OrElse colBottomFace.Count = 0 Then
            Return Nothing
        End If

        Dim colGraphy As New Collection
        Dim faceEdge As CadLib.GraphicsBlock = Nothing
        Dim tempFaces As Collection = Nothing
        For Each tempFaces In colBottomFace             '所有的底面
            For Each tempFace As Autodesk.Revit.DB.Face In tempFaces
                Dim tempEdges As Collection = CalcGeometry3D.GetFaceEdgesToLineArc(tempFace)
                If Not (tempEdges Is Nothing) Then
                    faceEdge = Nothing
                    Graphics2DLib.Graphics2D.GetGraphyByObjCol(tempEdges, faceEdge)
                    If Not (faceEdge Is Nothing) Then
                        colGraphy.Add(faceEdge)
                    End If
                End If
            Next
        Next

        Return colGraphy
    End Function

    ''' <summary>
    ''' 获取设备基础清理表面(抹灰层、找平层)的垫层面积
    ''' </summary>
    ''' <param name="colBottomGraphy">设备基础工程的模拟图形数据组</param>
    ''' <param name="wkWidth">垫层宽度</param>
    ''' <returns>垫层面积</returns>
    ''' <remarks></remarks>
    Private Function GetPolygonSSDcArea(ByVal colBottomGraphy As Collection, _
                                        ByVal wkWidth As Double) As Double
        ' Grows each outline by wkWidth through GetExtenGraphy and adds the resulting areas in
        ' mm², without merging them, so padding around neighbouring faces is counted once per
        ' face. Null or empty input returns 0.
        If colBottomGraphy Is Nothing OrElse colBottomGraphy.Count = 0 Then
            Return 0
        End If
        Dim dcArea As Double = 0
        Dim extenGraphy As CadLib.GraphicsBlock = Nothing
        For Each tempbtm As CadLib.GraphicsBlock In colBottomGraphy
            GetExtenGraphy(tempbtm, wkWidth, extenGraphy)
            If Not (extenGraphy Is Nothing) Then
                dcArea += extenGraphy.CalcArea
            End If
        Next
        Return dcArea
    End Function

    ''' <summary>
    ''' Takes the cutting face and returns, in mm, the length of its longest edge whose two end
    ''' points differ in height by less than 50 mm; minStep is 50 mm expressed in feet. Example:
    ''' level edges of 3.0 ft and 1.2 ft give 914.4. With no face, no edges or no qualifying edge,
    ''' the result is 0.
    ''' </summary>
    Private Function GetPolygonSSWidth(ByVal elem As Autodesk.Revit.DB.Element) As Double
        Dim bottomFace As Autodesk.Revit.DB.Face = GetOtherComponentCuttingFace(elem)
        Dim width As Double = 0.0
        Dim minStep As Double = 50 / 304.8
        If Not (bottomFace Is Nothing) Then
            Dim curveArr As Autodesk.Revit.DB.CurveArray = CalcGeometry3D.GetFaceEdgesToCurveArray(bottomFace)         ' 获取底面所有边
            If curveArr Is Nothing OrElse curveArr.Size = 0 Then
                Return 0
            End If
            Dim endPt As Autodesk.Revit.DB.XYZ = Nothing
            For Each tempCurve As Autodesk.Revit.DB.Curve In curveArr                          '只要一个面的情况
                Dim startPt As Autodesk.Revit.DB.XYZ = tempCurve.GetEndPoint(0)                         '线起点
                endPt = tempCurve.GetEndPoint(1)                           '线终点
                ' Edges that rise more than 50 mm from end to end are ignored, so only edges lying
                ' roughly flat compete for the maximum.
                If Math.Abs(startPt.Z - endPt.Z) < minStep Then           '取长边，暂定下面底面最长边带
                    If width = 0 Then
                        width = tempCurve.Length * 304.8
                    ElseIf width < tempCurve.Length * 304.8 Then
                        width = tempCurve.Length * 304.8
                    End If
                End If
            Next
            Return width
        End If
    End Function

    ''' <summary>
    ''' 获取构件底面的所有面,将所有面进行合并
    ''' </summary>
    ''' <param name="doc">文件数据库</param>
    ''' <param name="app">应用程序数据库</param>
    ''' <param name="elem">找平层、抹灰层等构件</param>
    ''' <returns>所有面的外轮廓</returns>
    ''' <remarks></remarks>
    Private Function GetAllDownFaceObj(ByVal doc As Autodesk.Revit.DB.Document, _
                                       ByVal app As Autodesk.Revit.ApplicationServices.Application, _
                                       ByVal elem As Autodesk.Revit.DB.Element) As Collection
        ' Uses the same merge as CalcPolygonSSBottomArea, but returns the resulting UnionBlock
        ' itself, in a collection holding at most one item, instead of its area. The faces always
        ' come from MyBase.curEle, and no bottom faces gives Nothing.
        Dim colFace As Collection = OtherBase.GetBottomFace(MyBase.curEle)
        Dim colBottomFaces As New Collection         '最底层面所对应的平行边、弧线
        If colFace Is Nothing OrElse colFace.Count = 0 Then
            Return Nothing
        End If
        Dim openClass As New GraphicsMathLib.CloseClassNew
        Dim faceEdge As CadLib.GraphicsBlock = Nothing
        Dim tempColl As Collection = Nothing
        If Not (colFace Is Nothing) AndAlso colFace.Count > 0 Then
            Dim graphicsBlockData As New GraphicsMathLib.GraphicsBlockDataClass
            For Each tempColl In colFace             '所有的底面
                For Each tempFace As Autodesk.Revit.DB.Face In tempColl
                    Dim tempEdges As Collection = CalcGeometry3D.GetFaceEdgesToLineArc(tempFace)
                    If Not (tempEdges Is Nothing) Then
                        faceEdge = Nothing
                        Graphics2DLib.Graphics2D.GetGraphyByObjCol(tempEdges, faceEdge)
                        graphicsBlockData.DrawObj(faceEdge, 1)
                    End If
                Next
            Next
            Dim colArea() As Collection = Nothing
            Dim colOpne() As Collection = Nothing
            graphicsBlockData.DelSameObj()
            openClass.SetData(graphicsBlockData.Tkeylist, graphicsBlockData.BlockInfoDic)
            openClass.GetMaxCloseArea(colArea, colOpne)
            Dim max As CadLib.UnionBlock = Nothing
            If Not (colArea Is Nothing) Then openClass.UnionPsToUnion(colArea(0), max)
            If Not (max Is Nothing) Then       '获取面积大的区域
                colBottomFaces.Add(max)
            End If
        End If
        Return colBottomFaces
    End Function

    ''' <summary>
    ''' 找平、抹灰层底面弧线
    ''' </summary>
    ''' <param name="doc">文件数据库</param>
    ''' <param name="app">应用程序数据库</param>
    ''' <param name="elem">构件</param>
    ''' <param name="IsNotHaveWall">是否有墙</param>
    ''' <returns>底面弧线(ssobj(弧线)+width+埋管面积)</returns>
    ''' <remarks></remarks>
    Private Function GetParamByBottomObj(ByVal doc As Autodesk.Revit.DB.Document, _
                                                  ByVal app As Autodesk.Revit.ApplicationServices.Application, _
                                                  ByVal elem As Autodesk.Revit.DB.Element, _
                                                  ByRef IsNotHaveWall As Boolean) As Collection
        ' Builds a flat collection in groups of four per usable outline: the centre graphic, the
        ' width, then the two parallel edges. Callers must read it four items at a time. Nothing
        ' is returned when no merged bottom outline exists.
        Dim topAreaObj As Collection = GetAllDownFaceObj(doc, app, elem)
        If topAreaObj Is Nothing OrElse topAreaObj.Count = 0 Then
            Return Nothing
        End If
        Dim topArea As New Collection
        ' IsNotHaveWall is only ever set to True here, so the caller must start it at False for
        ' the wall case to be reported.
        If colWall Is Nothing OrElse colWall.Count = 0 Then          '没有墙
            IsNotHaveWall = True
            ' Without walls, the reference direction is the element's own line graphic from
            ' GetComponentLineGraphy.
            Dim revitLineGraphy As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(doc, app, elem)
            For Each TopObj As CadLib.GraphicsBlock In topAreaObj              '所有的平行线取最大
                Dim TopLineObj As Collection = BaseGraphy.TransAreaobjToLineObj(TopObj)
                If (TopLineObj Is Nothing) OrElse (TopLineObj.Count = 0) Then
                    Continue For
                End If
                Dim paraLine As New Collection
                For Each tempTopLine As CadLib.GraphicsBlock In TopLineObj
                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(revitLineGraphy, tempTopLine) Then
                        paraLine.Add(tempTopLine)
                    End If
                Next
                Dim obj1 As CadLib.GraphicsBlock = Nothing
                Dim obj2 As CadLib.GraphicsBlock = Nothing
                Dim width As Double = 0
                Dim topLineObj1 As CadLib.GraphicsBlock = Nothing
                ' Only outlines with exactly two edges parallel to the reference yield a group;
                ' one, three or more parallel edges produce no output.
                If Not (paraLine Is Nothing) AndAlso paraLine.Count = 2 Then       '两条平行线
                    obj1 = paraLine(1)
                    obj2 = paraLine(2)               '两条平行线
                    width = Me.GetTowObjDist(obj1, obj2)              '距离
                    topLineObj1 = Nothing
                    ' For straight edges, the centre line joins the midpoints of matching end
                    ' points, with ps1(0) paired with whichever end of obj2 is nearer. Example:
                    ' ps1 = (0,0)-(1000,0) and ps2 = (1000,200)-(0,200) give test1 ≈ 1019.8 and
                    ' test2 = 200, so the pairing is swapped and the centre runs from (0,100) to
                    ' (1000,100).
                    If TypeOf (obj1) Is CadLib.PolyLineBlock Then     '两条折线
                        Dim ps1() As CadLib.PointDouble = CType(obj1, CadLib.PolyLineBlock).ps
                        Dim ps2() As CadLib.PointDouble = CType(obj2, CadLib.PolyLineBlock).ps
                        Dim ssPs1 As New CadLib.PointDouble
                        Dim ssPs2 As New CadLib.PointDouble

                        Dim test1 As Double = GraphicsMathLib.ComponentMath.CalcDistance(ps1(0), ps2(0))
                        Dim test2 As Double = GraphicsMathLib.ComponentMath.CalcDistance(ps1(0), ps2(1))
                        If test1 < test2 Then
                            ssPs1 = New CadLib.PointDouble((ps1(0).X + ps2(0).X) / 2, (ps1(0).Y + ps2(0).Y) / 2)
                            ssPs2 = New CadLib.PointDouble((ps1(1).X + ps2(1).X) / 2, (ps1(1).Y + ps2(1).Y) / 2)
                        Else
                            ssPs1 = New CadLib.PointDouble((ps1(0).X + ps2(1).X) / 2, (ps1(0).Y + ps2(1).Y) / 2)
                            ssPs2 = New CadLib.PointDouble((ps1(1).X + ps2(0).X) / 2, (ps1(1).Y + ps2(0).Y) / 2)
                        End If
                        topLineObj1 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(ssPs1, ssPs2)
                    ElseIf TypeOf (obj1) Is CadLib.ArcBlock Then
                        Dim ptOrig As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                        Dim r As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                        ' For arcs, the centre arc keeps obj1's centre, has radius r + width / 2,
                        ' and uses 360 minus obj1's end and start angles. Example: r 1000, width
                        ' 200 and angles 30 to 90 give radius 1100 from 270 to 330.
                        Dim startAng As Double = 360 - CType(obj1, CadLib.ArcBlock).EndAng       '计算装饰层(优化角度计算)
                        Dim endAng As Double = 360 - CType(obj1, CadLib.ArcBlock).StartAng
                        topLineObj1 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(ptOrig, (r + width / 2), startAng, endAng)
                    End If
                    topArea.Add(topLineObj1)         '生成中心装饰层
                    topArea.Add(width)            '宽度
                    topArea.Add(obj1)             '上面中心线
                    topArea.Add(obj2)             '下面中心线
                End If
            Next
            Return topArea
        Else                      '有墙
            ' A wall accepted by IsTWall or IsQWall is matched with an outline only if its
            ' footprint overlaps the outline and one outline edge is parallel to the wall line and
            ' closer than 50 + wallplyT / 2. For a 200 mm wall, that limit is 150.
            If Not (colWall Is Nothing) AndAlso colWall.Count > 0 Then               '有墙
                For Each tempE As Autodesk.Revit.DB.Element In colWall
                    If IsTWall(tempE) OrElse IsQWall(tempE) Then
                        Dim wallArea As CadLib.GraphicsBlock = BaseGraphy.GetWallGraphy(tempE)
                        Dim revitLineGraphy As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(doc, app, tempE)
                        ' A wall with no line graphic gives no direction to compare with, so it is
                        ' skipped.
                        If revitLineGraphy Is Nothing Then                     ' 和墙平行的边
                            Continue For
                        End If
                        Dim wallplyT As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, tempE)
                        For Each TopObj As CadLib.GraphicsBlock In topAreaObj
                            If GraphicsMathLib.OverlayClass.IsOverGraphy(wallArea, TopObj) Then       '相交
                                Dim TopLineObj As Collection = BaseGraphy.TransAreaobjToLineObj(TopObj)
                                If (TopLineObj Is Nothing) OrElse (TopLineObj.Count = 0) Then
                                    Continue For
                                End If
                                Dim obj2Wall As Boolean = False           '判断是否有平行的中心线，且若为十字墙体最靠近的一根墙
                                For Each tempTopLine As CadLib.GraphicsBlock In TopLineObj            '所有轮廓边
                                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(revitLineGraphy, tempTopLine) AndAlso _
                                        Me.GetTowObjDist(revitLineGraphy, tempTopLine) < 50 + wallplyT / 2 Then
                                        obj2Wall = True
                                        Exit For
                                    End If
                                Next
                                ' Outlines that merely touch the wall without an edge near its
                                ' line are skipped, so a crossing wall further away does not claim
                                ' the outline.
                                If obj2Wall = False Then Continue For
                                Dim paraLine As Collection = New Collection
                                For Each tempTopLine As CadLib.GraphicsBlock In TopLineObj            '所有轮廓边
                                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(revitLineGraphy, tempTopLine) Then
                                        paraLine.Add(tempTopLine)
                                    End If
                                Next
                                Dim obj1 As CadLib.GraphicsBlock = Nothing
                                Dim obj2 As CadLib.GraphicsBlock = Nothing
                                Dim width As Double = 0
                                Dim topLineObj1 As CadLib.GraphicsBlock = Nothing
                                If Not (paraLine Is Nothing) AndAlso paraLine.Count = 2 Then       '两条平行线
                                    obj1 = paraLine(1)
                                    obj2 = paraLine(2)               '两条平行线
                                    width = Me.GetTowObjDist(obj1, obj2)
                                    topLineObj1 = Nothing
                                    If TypeOf (obj1) Is CadLib.PolyLineBlock Then     '两条折线
                                        Dim ps1() As CadLib.PointDouble = CType(obj1, CadLib.PolyLineBlock).ps
                                        Dim ps2() As CadLib.PointDouble = CType(obj2, CadLib.PolyLineBlock).ps
                                        Dim ssPs1 As New CadLib.PointDouble
                                        Dim ssPs2 As New CadLib.PointDouble

                                        Dim test1 As Double = GraphicsMathLib.ComponentMath.CalcDistance(ps1(0), ps2(0))
                                        Dim test2 As Double = GraphicsMathLib.ComponentMath.CalcDistance(ps1(0), ps2(1))
                                        If test1 < test2 Then
                                            ssPs1 = New CadLib.PointDouble((ps1(0).X + ps2(0).X) / 2, (ps1(0).Y + ps2(0).Y) / 2)
                                            ssPs2 = New CadLib.PointDouble((ps1(1).X + ps2(1).X) / 2, (ps1(1).Y + ps2(1).Y) / 2)
                                        Else
                                            ssPs1 = New CadLib.PointDouble((ps1(0).X + ps2(1).X) / 2, (ps1(0).Y + ps2(1).Y) / 2)
                                            ssPs2 = New CadLib.PointDouble((ps1(1).X + ps2(0).X) / 2, (ps1(1).Y + ps2(0).Y) / 2)
                                        End If
                                        topLineObj1 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(ssPs1, ssPs2)
                                    ElseIf TypeOf (obj1) Is CadLib.ArcBlock Then
                                        Dim ptOrig As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                                        Dim r As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                                        Dim startAng As Double = 360 - CType(obj1, CadLib.ArcBlock).EndAng       '计算装饰层(优化角度计算)
                                        Dim endAng As Double = 360 - CType(obj1, CadLib.ArcBlock).StartAng
                                        topLineObj1 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(ptOrig, (r + width / 2), startAng, endAng)
                                    End If
                                    topArea.Add(topLineObj1)         '生成中心装饰层
                                    topArea.Add(width)            '宽度
                                    ' When obj1 lies on the wall footprint, the two edges are
                                    ' swapped so that obj1 is stored fourth; otherwise obj1 stays
                                    ' third.
                                    If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(obj1, wallArea) Then
                                        topArea.Add(obj2)             '下面中心线
                                        topArea.Add(obj1)             '上面中心线
                                    Else
                                        topArea.Add(obj1)             '上面中心线
                                        topArea.Add(obj2)             '下面中心线
                                    End If

                                End If

                            End If
                        Next
                    End If
                Next
            End If
            ' May be empty when no wall produced a group; each outline can contribute once per
            ' matching wall.
            Return topArea
        End If
    End Function

    ''' <summary>
    ''' 找平、抹灰层底面弧线
    ''' </summary>
    ''' <param name="doc">文件数据库</param>
    ''' <param name="app">应用程序数据库</param>
    ''' <param name="elem">构件</param>
    ''' <param name="hostIds">相交墙的Id</param>
    ''' <returns>底面弧线(ssobj(弧线)+width+埋管面积)</returns>
    ''' <remarks></remarks>
    Private Function GetParamByBottomObj(ByVal doc As Autodesk.Revit.DB.Document, _
                                                  ByVal app As Autodesk.Revit.ApplicationServices.Application, _
                                                  ByVal elem As Autodesk.Revit.DB.Element, _
                                                  ByVal hostIds As System.Collections.Generic.List(Of Autodesk.Revit.DB.ElementId)) As Collection
        ' Uses the same grouping as the other overload, with these differences: walls come from
        ' hostIds resolved through doc, IsTWall and IsQWall are not applied, there is no
        ' footprint-overlap test, and the closeness limit is wallplyT + 50 rather than 50 + half
        ' the thickness. Null or empty hostIds, or no merged bottom outline, returns Nothing.
        If hostIds Is Nothing OrElse hostIds.Count = 0 Then
            Return Nothing
        End If
        Dim topAreaObj As Collection = GetAllDownFaceObj(doc, app, elem)

        If topAreaObj Is Nothing OrElse topAreaObj.Count = 0 Then
            Return Nothing
        End If
        Dim topArea As New Collection
        For Each tempId As Autodesk.Revit.DB.ElementId In hostIds            '所有相交墙
            Dim tempE As Autodesk.Revit.DB.Element = doc.GetElement(tempId)

            Dim wallArea As CadLib.GraphicsBlock = BaseGraphy.GetWallGraphy(tempE)
            Dim revitLineGraphy As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(doc, app, tempE)
            If revitLineGraphy Is Nothing Then                     ' 和墙平行的边
                Continue For
            End If
            Dim wallplyT As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, tempE)
            For Each TopObj As CadLib.GraphicsBlock In topAreaObj
                Dim TopLineObj As Collection = BaseGraphy.TransAreaobjToLineObj(TopObj)
                If (TopLineObj Is Nothing) OrElse (TopLineObj.Count = 0) Then
                    Continue For
                End If
                Dim obj2Wall As Boolean = False           '判断是否有平行的中心线，且若为十字墙体最靠近的一根墙
                For Each tempTopLine As CadLib.GraphicsBlock In TopLineObj            '所有轮廓边
                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(revitLineGraphy, tempTopLine) AndAlso _
                        Me.GetTowObjDist(revitLineGraphy, tempTopLine) < wallplyT + 50 Then
                        obj2Wall = True
                        Exit For
                    End If
                Next
                If obj2Wall = False Then Continue For
                Dim paraLine As New Collection
                For Each tempTopLine As CadLib.GraphicsBlock In TopLineObj            '所有轮廓边
                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(revitLineGraphy, tempTopLine) Then
                        paraLine.Add(tempTopLine)
                    End If
                Next
                Dim obj1 As CadLib.GraphicsBlock = Nothing
                Dim obj2 As CadLib.GraphicsBlock = Nothing
                Dim width As Double = 0
                Dim topLineObj1 As CadLib.GraphicsBlock = Nothing
                If Not (paraLine Is Nothing) AndAlso paraLine.Count = 2 Then       '两条平行线
                    obj1 = paraLine(1)
                    obj2 = paraLine(2)               '两条平行线
                    width = Me.GetTowObjDist(obj1, obj2)
                    topLineObj1 = Nothing
                    If TypeOf (obj1) Is CadLib.PolyLineBlock Then     '两条折线
                        Dim ps1() As CadLib.PointDouble = CType(obj1, CadLib.PolyLineBlock).ps
                        Dim ps2() As CadLib.PointDouble = CType(obj2, CadLib.PolyLineBlock).ps
                        Dim ssPs1 As New CadLib.PointDouble
                        Dim ssPs2 As New CadLib.PointDouble

                        Dim test1 As Double = GraphicsMathLib.ComponentMath.CalcDistance(ps1(0), ps2(0))
                        Dim test2 As Double = GraphicsMathLib.ComponentMath.CalcDistance(ps1(0), ps2(1))
                        If test1 < test2 Then
                            ssPs1 = New CadLib.PointDouble((ps1(0).X + ps2(0).X) / 2, (ps1(0).Y + ps2(0).Y) / 2)
                            ssPs2 = New CadLib.PointDouble((ps1(1).X + ps2(1).X) / 2, (ps1(1).Y + ps2(1).Y) / 2)
                        Else
                            ssPs1 = New CadLib.PointDouble((ps1(0).X + ps2(1).X) / 2, (ps1(0).Y + ps2(1).Y) / 2)
                            ssPs2 = New CadLib.PointDouble((ps1(1).X + ps2(0).X) / 2, (ps1(1).Y + ps2(0).Y) / 2)
                        End If
                        topLineObj1 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(ssPs1, ssPs2)
                    ElseIf TypeOf (obj1) Is CadLib.ArcBlock Then
                        Dim ptOrig As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                        Dim r As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                        Dim startAng As Double = 360 - CType(obj1, CadLib.ArcBlock).EndAng       '计算装饰层(优化角度计算)
                        Dim endAng As Double = 360 - CType(obj1, CadLib.ArcBlock).StartAng
                        topLineObj1 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(ptOrig, (r + width / 2), startAng, endAng)
                    End If
                    topArea.Add(topLineObj1)         '生成中心装饰层
                    topArea.Add(width)            '宽度

                    ' Same ordering rule as the other overload: an obj1 lying on the wall
                    ' footprint goes fourth.
                    If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(obj1, wallArea) Then
                        topArea.Add(obj2)             '下面中心线
                        topArea.Add(obj1)             '上面中心线
                    Else
                        topArea.Add(obj1)             '上面中心线
                        topArea.Add(obj2)             '下面中心线
                    End If
                End If
            Next

        Next
        Return topArea
    End Function

    ''' <summary>
    ''' For two polylines, returns the distance from obj2's first point to the line through obj1's
    ''' first two points. For two arcs, returns the difference of their radii, so radii 1500 and
    ''' 1300 give 200. Mixed types return -1, and an obj1 of any other type returns the default 0.
    ''' </summary>
    Private Function GetTowObjDist(ByVal obj1 As CadLib.GraphicsBlock, ByVal obj2 As CadLib.GraphicsBlock) As Double
        If TypeOf (obj1) Is CadLib.PolyLineBlock Then
            If TypeOf (obj2) Is CadLib.PolyLineBlock Then
                Dim Ptlinestart As CadLib.PointDouble = CType(obj1, CadLib.PolyLineBlock).ps(0)
                Dim Ptlineend As CadLib.PointDouble = CType(obj1, CadLib.PolyLineBlock).ps(1)
                Dim ptOtherstart As CadLib.PointDouble = CType(obj2, CadLib.PolyLineBlock).ps(0)
                Dim ptOtherend As CadLib.PointDouble = CType(obj2, CadLib.PolyLineBlock).ps(1)
                Return GraphicsMathLib.ComponentMath.GetPtToLine(Ptlinestart, Ptlineend, ptOtherstart)
            Else
                Return -1
            End If
        ElseIf TypeOf (obj1) Is CadLib.ArcBlock Then
            If TypeOf (obj2) Is CadLib.ArcBlock Then
                Dim r1 As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                Dim r2 As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(obj2.DblMbr)
                Return Math.Abs(r1 - r2)
            Else : Return -1
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds up the lengths of the locationObj pieces returned against the footprint of each
    ''' crossing element that IsCross accepts. Each contributing element's id is recorded once in
    ''' col3DCheckId, which must not be null. A null locationObj or an empty colCrossStep gives 0.
    ''' </summary>
    Private Function SubFootstepLength(ByVal colCrossStep As Collection, _
                                       ByVal ssElem As Autodesk.Revit.DB.Element, _
                                       ByVal locationObj As Collection, _
                                       ByRef col3DCheckId As Collection) As Double
        If locationObj Is Nothing Then
            Return 0
        End If
        Dim x1 As Double = 0
        Dim y1 As Double = 0
        ' These values and the crossing element's values are rounded with CInt before IsCross
        ' compares them, so 2999.6 becomes 3000.
        ElevationLib.MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, ssElem, x1, y1)
        If colCrossStep Is Nothing OrElse colCrossStep.Count = 0 Then
            Return 0
        End If
        Dim subLength As Double = 0
        For Each elemStep As Autodesk.Revit.DB.Element In colCrossStep
            Dim ptstepx As Double = 0   '踏步中心点
            Dim ptstepy As Double = 0
            ElevationLib.MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, elemStep, ptstepx, ptstepy)

            Dim crossType As Integer = 0
            If BaseGraphy.IsCross(CInt(x1), CInt(y1), CInt(ptstepx), CInt(ptstepy), crossType) Then
                ' Elements for which GetMaxAreaGraphy returns no graphic are skipped without
                ' contributing.
                Dim tempAreaGraphy As CadLib.GraphicsBlock = CalcGeometry2D.GetMaxAreaGraphy(PubModule.m_doc, PubModule.m_app, elemStep)
                If tempAreaGraphy Is Nothing Then
                    Continue For
                End If
                Dim tempNotOutGraphy() As CadLib.GraphicsBlock = Nothing
                For Each t As CadLib.GraphicsBlock In locationObj
                    tempNotOutGraphy = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, t, tempAreaGraphy, tempNotOutGraphy)
                    If tempNotOutGraphy Is Nothing Then
                        Continue For
                    End If
                    For Each t1 As CadLib.GraphicsBlock In tempNotOutGraphy
                        subLength += t1.CalcLen
                    Next
                    ' The id is keyed by its text, as in the other deduction methods, so several
                    ' lines touching one element still record it once.
                    If col3DCheckId.Contains(elemStep.Id.IntegerValue.ToString) = False Then
                        col3DCheckId.Add(elemStep.Id.IntegerValue, elemStep.Id.IntegerValue.ToString)
                    End If

                Next
            End If
        Next
        Return subLength
    End Function

    ''' <summary>
    ''' Sums the pieces GetOverGraphy returns for each crossing element's largest area graphic
    ''' against the element's own area graphic, using the same rounded IsCross gate. An element's id
    ''' is recorded only when pieces were returned. No crossings, or no area graphic for the element
    ''' itself, gives 0.
    ''' </summary>
    Private Function SubFootStepArea(ByVal colCrossStep As Collection, _
                                        ByVal ssElem As Autodesk.Revit.DB.Element, _
                                        ByRef col3DCheckId As Collection) As Double
        If colCrossStep Is Nothing OrElse colCrossStep.Count = 0 Then
            Return 0
        End If
        Dim fotStepArea As Double = 0   '相交面积
        Dim x1, y1 As Double
        x1 = 0
        y1 = 0
        ElevationLib.MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, ssElem, x1, y1)

        Dim ssGrapy As CadLib.GraphicsBlock = Nothing
        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, ssElem, ssGrapy)
        If ssGrapy Is Nothing Then
            Return 0
        End If
        For Each temp As Autodesk.Revit.DB.Element In colCrossStep
            Dim x2, y2 As Double
            x2 = 0
            y2 = 0
            ElevationLib.MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, temp, x2, y2)
            Dim crossType As Integer = 0
            ' CInt rounds both elevation pairs before the comparison, as in SubFootstepLength.
            If BaseGraphy.IsCross(CInt(x1), CInt(y1), CInt(x2), CInt(y2), crossType) Then
                Dim tempAreaGraphy As CadLib.GraphicsBlock = CalcGeometry2D.GetMaxAreaGraphy(PubModule.m_doc, PubModule.m_app, temp)
                If tempAreaGraphy Is Nothing Then
                    Continue For
                End If
                Dim tempNotOutGraphy() As CadLib.UnionBlock = Nothing
                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, tempAreaGraphy, ssGrapy, tempNotOutGraphy)
                If Not (tempNotOutGraphy Is Nothing) Then
                    For i As Integer = 0 To tempNotOutGraphy.Length - 1
                        fotStepArea += tempNotOutGraphy(i).CalcArea
                    Next
                    If col3DCheckId.Contains(temp.Id.IntegerValue.ToString) = False Then
                        col3DCheckId.Add(temp.Id.IntegerValue, temp.Id.IntegerValue.ToString)
                    End If
                End If
            End If
        Next
        Return fotStepArea
    End Function

    ''' <summary>
    '''  计算相交相关面积
    ''' </summary>
    ''' <param name="ssElem">装饰层构件</param>
    ''' <param name="colCrossStep">相交的楼梯段集合</param>
    ''' <param name="colCrossRamp">相交的房间对象集合</param>
    ''' <param name="colWbx">围边木条图形集合</param>
    ''' <param name="wkLen">宽加垫长度</param>
    ''' <param name="subStepArea">楼梯段面积</param>
    ''' <param name="subRampArea">房间面积</param>
    ''' <remarks></remarks>
    Private Sub SubWKArea(ByVal ssElem As Autodesk.Revit.DB.Element, _
                                ByVal colCrossStep As Collection, _
                                ByVal colCrossRamp As Collection, _
                                ByVal colWbx As Collection, _
                                ByVal wkLen As Double, _
                                ByRef subStepArea As Double, _
                                ByRef subRampArea As Double)
        ' Leaves both totals untouched when there are no outlines, wkLen is 0, or neither crossing
        ' collection has items. Otherwise it adds to the incoming subStepArea and subRampArea
        ' rather than replacing them, so callers pass their rule deductions in and receive the
        ' sums back.
        If colWbx Is Nothing OrElse colWbx.Count = 0 Then
            Exit Sub
        End If
        If wkLen = 0 Then
            Exit Sub
        End If
        If (colCrossStep Is Nothing OrElse colCrossStep.Count = 0) AndAlso _
           (colCrossRamp Is Nothing OrElse colCrossRamp.Count = 0) Then
            Exit Sub
        End If

        Dim x1, y1 As Double      '装饰层中心点
        x1 = 0
        y1 = 0
        ElevationLib.MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, ssElem, x1, y1)

        '---------------------------楼梯段------------------'--------------
        Dim ssGraphy As CadLib.GraphicsBlock = Nothing       '获取装饰层面积，便于求交
        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, ssElem, ssGraphy)
        ' Without the element's own area graphic, the outside parts cannot be derived, so nothing
        ' is added.
        If ssGraphy Is Nothing Then Exit Sub
        ' Holds the parts of each accepted step footprint that GetNotOverGraphy1 returns against
        ' this element's area graphic; only these parts are later intersected with the padding
        ' band.
        Dim colStepNotOver As New Collection      '不相交的楼梯段
        If colCrossStep IsNot Nothing AndAlso colCrossStep.Count > 0 Then
            For Each temp As Autodesk.Revit.DB.Element In colCrossStep            '所在的楼梯段
                Dim x2, y2 As Double
                x2 = 0
                y2 = 0
                ElevationLib.MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, temp, x2, y2)
                Dim crossType As Integer = 0
                If BaseGraphy.IsCross(CInt(x1), CInt(y1), CInt(x2), CInt(y2), crossType) Then       '包含的情况
                    Dim tempAreaGraphy As CadLib.GraphicsBlock = CalcGeometry2D.GetMaxAreaGraphy(PubModule.m_doc, PubModule.m_app, temp)
                    If tempAreaGraphy Is Nothing Then
                        Continue For
                    End If
                    Dim tempNotOutGraphy() As CadLib.UnionBlock = Nothing
                    GraphicsMathLib.OverlayClass.GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, tempAreaGraphy, ssGraphy, tempNotOutGraphy)
                    If Not (tempNotOutGraphy Is Nothing) Then
                        For i As Integer = 0 To tempNotOutGraphy.Length - 1
                            colStepNotOver.Add(tempNotOutGraphy(i))
                        Next
                    End If
                End If
            Next
        End If
        '--------------------------------------------------
        Dim colRampNotOver As New Collection
        ' The ramp side repeats the step logic exactly, collecting its outside parts into
        ' colRampNotOver.
        If colCrossRamp IsNot Nothing AndAlso colCrossRamp.Count > 0 Then               '房间
            For Each temp As Autodesk.Revit.DB.Element In colCrossRamp            '所在的房间
                Dim x2, y2 As Double
                x2 = 0
                y2 = 0
                ElevationLib.MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, temp, x2, y2)
                Dim crossType As Integer = 0
                If BaseGraphy.IsCross(CInt(x1), CInt(y1), CInt(x2), CInt(y2), crossType) Then       '包含的情况
                    Dim tempAreaGraphy As CadLib.GraphicsBlock = CalcGeometry2D.GetMaxAreaGraphy(PubModule.m_doc, PubModule.m_app, temp)
                    If tempAreaGraphy Is Nothing Then
                        Continue For
                    End If
                    Dim tempNotOutGraphy() As CadLib.UnionBlock = Nothing
                    GraphicsMathLib.OverlayClass.GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, tempAreaGraphy, ssGraphy, tempNotOutGraphy)
                    If Not (tempNotOutGraphy Is Nothing) Then
                        For i As Integer = 0 To tempNotOutGraphy.Length - 1
                            colRampNotOver.Add(tempNotOutGraphy(i))
                        Next
                    End If
                End If
            Next
        End If
        For Each temp As CadLib.GraphicsBlock In colWbx
            ' Each outline becomes a band wkLen wide through GetAreaObj, with wkLen rounded by
            ' CInt, so 100.4 becomes 100. The band's overlap with every outside step part adds to
            ' subStepArea, and its overlap with every outside ramp part adds to subRampArea, all
            ' in mm². A part reached by the bands of two outlines is counted for each.
            Dim tempAreaGraphy As CadLib.GraphicsBlock = BaseGraphy.GetAreaObj(temp, CInt(wkLen))
            If tempAreaGraphy Is Nothing Then
                Continue For
            End If
            Dim OverGraphy() As CadLib.UnionBlock = Nothing
            Dim outGraphy() As CadLib.UnionBlock = Nothing       '求交集
            For Each stepArea As Object In colStepNotOver             '楼梯段
                OverGraphy = Nothing
                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CType(stepArea, CadLib.GraphicsBlock), tempAreaGraphy, OverGraphy)
                If Not (OverGraphy Is Nothing) Then       '相交
                    For i As Integer = 0 To OverGraphy.Length - 1
                        subStepArea += OverGraphy(i).CalcArea
                    Next
                End If
            Next
            For Each rampArea As Object In colRampNotOver                    '计算房间的差集
                outGraphy = Nothing
                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CType(rampArea, CadLib.GraphicsBlock), tempAreaGraphy, outGraphy)
                If Not (outGraphy Is Nothing) Then       '相交
                    For i As Integer = 0 To outGraphy.Length - 1
                        subRampArea += outGraphy(i).CalcArea
                    Next
                End If
            Next

        Next
    End Sub

    ''' <summary>
    ''' 计算小票
    ''' </summary>
    ''' <param name="countItem">清单项</param>
    ''' <param name="calcResult">清单信息</param>
    ''' <param name="calcItemResult">预算信息</param>
    ''' <param name="colQDValue">切换清单的时候需要计算的量</param>
    ''' <param name="colItemValue">切换预算的时候需要计算的量</param>
    ''' <param name="characteristic">项目特征信息</param>
    ''' <remarks>计算小票的时候要单独处理</remarks>
    Protected Sub GetXsPly(ByVal countItem As String, _
                           ByRef calcResult As CalcResult, ByRef calcItemResult As CalcResult, _
                           ByVal colQDValue As Collection, ByVal colItemValue As Collection, _
                           ByVal characteristic As String)
        ' The three GetItemAddValue calls return paired lists for product name, section thickness
        ' and material thickness. In each pair, the odd position holds the key looked up in the
        ' remark and the next position holds the storage key. The thickness lists are read at the
        ' same index as the name list, so all three must line up.
        Dim colItemKey As Collection = Nothing             '清单的键
        Dim colItemformula As Collection = Nothing               '预算的键
        Dim colItemMat As Collection = Nothing            ' 清单截面厚度
        Dim colItemResultFormula As Collection = Nothing            '预算截面厚度
        Dim colItemAreaFormual As Collection = Nothing             '清单材料厚度
        Dim colItemAreaFormulaResult As Collection = Nothing                '预算材料厚度
        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, countItem, "商品名称", _
                                                          colItemKey, colItemformula)
        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, countItem, "截面厚度", _
                                colItemMat, colItemResultFormula)
        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, countItem, "材料厚度", _
                                colItemAreaFormual, colItemAreaFormulaResult)

        ' Without a "预算备注信息" parameter, the method returns and leaves calcResult, calcItemResult
        ' and both collections as they came.
        Dim listProperty As System.Collections.Generic.List(Of Autodesk.Revit.DB.Parameter) = curEle.GetParameters("预算备注信息")
        If listProperty Is Nothing OrElse listProperty.Count = 0 Then
            Exit Sub
        End If
        Dim remarkValue As String = Nothing
        ' Takes the first parameter with a non-empty value. Integer values become their text,
        ' Double values their display string, StorageType.None keeps the previous value, and an
        ' exception while reading is ignored. In VB string comparison, Nothing <> "" is False, so
        ' a parameter with no value does not end the loop.
        For Each tempsetP As Autodesk.Revit.DB.Parameter In listProperty     '获取预算备注
            Try
                Select Case tempsetP.StorageType
                    Case StorageType.Integer
                        remarkValue = tempsetP.AsInteger
                    Case StorageType.String
                        remarkValue = tempsetP.AsString
                    Case StorageType.Double
                        remarkValue = tempsetP.AsValueString
                    Case StorageType.None
                    Case Else
                        remarkValue = 0
                End Select
            Catch ex As Exception
            End Try
            If remarkValue <> "" Then Exit For
        Next
        If remarkValue Is Nothing OrElse remarkValue = "" Then Exit Sub
        Dim contenDic As New Dictionary(Of String, Double)
        ' The remark is split on carriage returns, and each line containing "-" gives one entry.
        ' The key is the text before the first "-" with "mm" and "厚" removed, and the value is
        ' what GetValue returns for the second segment after the same removal. Example: "A-60mm"
        ' gives key "A". A repeated key makes Dictionary.Add throw.
        Dim sArry() As String = remarkValue.Split(New Char() {ChrW(13)})      '截取第一个代码对应的最后一项
        For Each s As String In sArry
            Dim ssArr() As String = s.Split(New Char() {"-"c})
            If Not (ssArr(0) = s) Then
                Dim tempNum As Double = GetValue(ssArr(1).Replace("mm", "").Replace("厚", ""))
                Dim key As String = ssArr(0).Replace("mm", "").Replace("厚", "")
                contenDic.Add(key, tempNum)
            End If
        Next

        ' For each project key found in the remark, the thickness is (remark value − section
        ' thickness) / material thickness. Example: 60, 20 and 20 give 2, so the remark reads
        ' "扣2mm小票" and "截面厚度：2mm" is appended to the characteristic. A zero result stores nothing,
        ' and the text is parsed back with CDbl for that test.
        If Not (colItemKey.Count = 0) Then                        '从项目取
            For i As Integer = 1 To colItemKey.Count Step 2
                If contenDic.ContainsKey(colItemKey(i)) Then
                    Dim temp As String = ((contenDic(colItemKey(i)) - CDbl(colItemMat(i))) / CDbl(colItemAreaFormual(i))).ToString()
                    If Not (CDbl(temp) = 0) Then
                        calcResult.remark = "扣" & temp & "mm小票"
                        calcResult.characteristic = characteristic + "截面厚度：" & temp & "mm"
                        '保存工程量小票
                        colItemValue.Add(calcResult.Copy, colItemKey(i + 1))     '切换到预算时的结果
                    End If
                End If
            Next
        End If

        ' Budget keys use the parallel lists and write to calcItemResult and colQDValue, the
        ' reverse pairing of the project keys, which write to calcResult and colItemValue. Each
        ' stored copy is keyed by the entry after its name.
        If Not (colItemformula.Count = 0) Then         '从预算取
            For i As Integer = 1 To colItemformula.Count Step 2
                If contenDic.ContainsKey(colItemformula(i)) Then
                    Dim temp As String = ((contenDic(colItemformula(i)) - CDbl(colItemResultFormula(i))) / CDbl(colItemAreaFormulaResult(i))).ToString()
                    If Not (CDbl(temp) = 0) Then
                        calcItemResult.remark = "扣" & temp & "mm小票"
                        calcItemResult.characteristic = characteristic & "截面厚度：" & temp & "mm"
                        '保存工程量小票
                        colQDValue.Add(calcItemResult.Copy, colItemformula(i + 1))     '切换到清单时的结果
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Takes the list Intersect.GetAllIntersectElemInBox returns for ss, with its three flags
    ''' passed as False, skips ss itself by id, and files each element by class name into colWall,
    ''' colRamp or colFootstep. Other names are ignored. The collections must already exist, so
    ''' InitIntersectComponent has to run first, and a null list leaves them empty.
    ''' </summary>
    Private Sub GetAllSSInterElems(ByVal doc As Document, ByVal ss As Element)
        Dim listEle As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, ss, False, False, False)
        Dim componentClassName As String = String.Empty
        If listEle Is Nothing Then Exit Sub
        For Each elem As Element In listEle
            If elem.Id.IntegerValue = ss.Id.IntegerValue Then Continue For         '排除自己

            ' The class name is looked up with "Str4326" as given, and the result is matched
            ' against the same seven names as NeedSubClassNames.
            componentClassName = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, elem.Document, "Str4326")
            Select Case componentClassName
                Case "CPT Walls", "RSM Walls", "Str4468", "Str4478", "Str4520"
                    colWall.Add(elem)
                Case "CPT Roofs"
                    colRamp.Add(elem)
                Case "CPT Curtain Walls"
                    colFootstep.Add(elem)
            End Select
        Next
    End Sub
End Class
