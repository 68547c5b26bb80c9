' Computes three quantities for the canopy element in Me.curEle: a net length, a net volume and a
' net area. Each quantity is written to calcResult as a formula string and a numeric result. Each
' method reads the tokens in arrRule and, for each token it finds, picks the matching member
' collection kept on the class, such as columns, walls, beams, ring beams, lintels, openings and
' other canopies. Pairs of these collections are combined with AddTwoCollection. The chosen
' collections go to helpers that return lengths, volumes or areas to subtract or add, and a
' colTotal collection passes through those helpers and then into GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib

Partial Public Class QFGGirderClass
    Inherits BaseGraphy

#Region "雨蓬来长"
    ''' <summary>
    ''' 计算雨篷来长工程量
    ''' </summary>
    ''' <param name="listCurve"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="countItem"></param>
    ''' <remarks></remarks>
    Private Sub CalcYdLen(ByVal listCurve As List(Of Curve), ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' colTotal starts empty and is handed to GetYDSubLen, and the same instance goes to the
        ' check at the end, so the check sees whatever the helper put into it.
        Dim colTotal As New Collection   '所有构件集合
        Dim _interInfo As New YDInterElem

        Dim colKpole1 As Collection = Nothing       '所有砼柱
        Dim colKpole2 As Collection = Nothing
        Dim colKpole3 As Collection = Nothing
        Dim colIronPole As Collection = Nothing     '铁件柱
        Dim colBrickWall As Collection = Nothing    '砖壁
        Dim colQWall As Collection = Nothing        '砼墙
        Dim colQFG1 As Collection = Nothing         '圈梁
        Dim colQFG2 As Collection = Nothing         '腰线
        Dim colGL As Collection = Nothing           '过梁
        Dim colQFG3 As Collection = Nothing         '圈梁、腰线
        Dim blGpl As Boolean = False                '是否栏杆柱

        ';处理相交构件，与当前判断构件连在一起的构件
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("5#混凝土柱") Then colKpole1 = Me.colKPole
            If arrRule.Contains("65#砼雨篷牛腿柱") Then colKpole2 = Me.colQPole
            ' Both railing rules share colIronPole, and line order decides blGpl: if "4#铁栏杆柱" and
            ' "4#铁栏杆" are both present, this line sets False and the next sets True, so True wins.
            If arrRule.Contains("4#铁栏杆柱") Then colIronPole = Me.colGPole : blGpl = False
            If arrRule.Contains("4#铁栏杆") OrElse arrRule.Contains("4#栏杆柱") Then colIronPole = Me.colGPole : blGpl = True
            ' Columns are folded in two steps: concrete and bracket columns into colKpole3, then
            ' that with railing posts into _interInfo.colInterPole. Either input may be Nothing
            ' when its token is absent.
            AddTwoCollection(colKpole1, colKpole2, colKpole3)
            AddTwoCollection(colKpole3, colIronPole, _interInfo.colInterPole)
            If arrRule.Contains("76#砖壁") Then colBrickWall = Me.colTwall
            If arrRule.Contains("72#墙") Then colQWall = Me.colQWall
            AddTwoCollection(colBrickWall, colQWall, _interInfo.colInterTWall)
            ' The beam token is the single character "東", matched exactly like the other tokens.
            If arrRule.Contains("東") Then _interInfo.colInterGirder = Me.colGirder
            If arrRule.Contains("95#平台") Then _interInfo.colInterBoard = Me.colBoard
            If arrRule.Contains("19#圈梁") Then colQFG1 = Me.colQL
            If arrRule.Contains("36#腰线") Then colQFG2 = Me.colFL
            AddTwoCollection(colQFG1, colQFG2, colQFG3)
            If arrRule.Contains("39#过梁") Then colGL = Me.colGL
            ' Ring beams and waistlines are merged first, and lintels are added to give
            ' colInterQFG1.
            AddTwoCollection(colQFG3, colGL, _interInfo.colInterQFG1)
            If arrRule.Contains("33#沉降缝") Then _interInfo.colInterCT = Me.colCT
            If arrRule.Contains("80#门窗洞") Then _interInfo.colInterMCD = Me.colMCD
            ' colInterYD1 is set only under "57#雨蓬". With no rules
            ' it stays unset.
            If arrRule.Contains("57#雨蓬") Then _interInfo.colInterYD1 = Me.colYD2
        End If

        ';获取雨篷来长工程量
        Dim ydInfo As YDLenInfo = GetYDSubLen(Me.curEle, listCurve, _interInfo, colTotal, blGpl)

        ' Gross length is the sum of all curve lengths, so an empty listCurve gives 0. A Nothing
        ' listCurve would make Sum throw.
        Dim curveLen As Double = listCurve.Sum(Function(ByVal p As Curve) p.Length)

        ';组织计算式
        calcResult.formula = CTDbl(curveLen) & "-" & CTDbl(ydInfo.interPoleLen) _
                & "-" & CTDbl(ydInfo.interGirderLen) & "-" & CTDbl(ydInfo.interWallLen) & "-" & CTDbl(ydInfo.interBoardLen) _
                & "-" & CTDbl(ydInfo.interQFGLen) & "-" & CTDbl(ydInfo.interCTLen) & "-" & CTDbl(ydInfo.interYDLen) & "-" & CTDbl(ydInfo.interMCDLen)
        ';获取长度
        calcResult.result = curveLen - ydInfo.interPoleLen - ydInfo.interGirderLen _
                        - ydInfo.interWallLen - ydInfo.interBoardLen - ydInfo.interQFGLen - ydInfo.interCTLen - ydInfo.interYDLen - ydInfo.interMCDLen

        ';检验计算结果
        GetDedectionsCheckContent(Me.curEle, colTotal, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

#End Region

#Region "雨蓬体积"
    ''' <summary>
    ''' 计算雨篷体积工程量
    ''' </summary>
    ''' <param name="length">雨篷长度</param>
    ''' <param name="width">雨篷宽度</param>
    ''' <param name="height">雨篷高度</param>
    ''' <param name="arrRule">判断数组</param>
    ''' <param name="calcResult">计算日志</param>
    ''' <param name="countItem">汇总项</param>
    ''' <remarks></remarks>
    Private Sub CalcYdVol(ByVal length As Double, ByVal width As Double, ByVal height As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ';定义所需变量
        Dim YCTmp As Double = 0
        Dim MCDTmp As Double = 0
        Dim YLTmp As Double = 0
        Dim YCFormula As String = ""
        Dim arrYCPros() As Double = Nothing
        Dim arrYCInterPros() As Double = Nothing
        Dim colKpole1 As Collection = Nothing       '所有砼柱
        Dim colKpole2 As Collection = Nothing
        Dim colKpole3 As Collection = Nothing
        Dim colIronPole As Collection = Nothing     '铁件柱
        Dim colGpole1 As Collection = Nothing       '柱
        Dim colBrickWall As Collection = Nothing    '所有砖壁
        Dim colQWall As Collection = Nothing        '砼墙
        Dim colQFG As Collection = Nothing          '砖壁、砼墙
        Dim colQFG1 As Collection = Nothing         '圈、腰、过
        Dim colQFG2 As Collection = Nothing         '圈梁、过梁
        Dim colGirder As Collection = Nothing       '梁
        Dim colQFG4 As Collection = Nothing         '圈梁
        Dim colQFG5 As Collection = Nothing         '腰线
        Dim colQFG6 As Collection = Nothing         '圈梁、腰线
        Dim colGL As Collection = Nothing           '过梁
        Dim colGirderType1 As Collection = Nothing
        Dim colGirderType2 As Collection = Nothing
        Dim colCantilever As Collection = Nothing
        Dim colMCD As Collection = Nothing          '门窗洞
        Dim colYD As Collection = Nothing           '雨蓬
        Dim colBoard As Collection = Nothing        '平台
        Dim blGpl As Boolean = False
        Dim colTotal As New Collection

        '//处理相交构件，与当前判断构件连在一起的构件
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("5#混凝土柱") Then colKpole1 = Me.colKPole
            If arrRule.Contains("65#砼雨篷牛腿柱") Then colKpole2 = Me.colQPole
            If arrRule.Contains("4#铁栏杆柱") Then colIronPole = Me.colGPole : blGpl = False
            If arrRule.Contains("4#铁栏杆") OrElse arrRule.Contains("4#栏杆柱") Then colIronPole = Me.colGPole : blGpl = True
            AddTwoCollection(colKpole1, colKpole2, colKpole3)
            AddTwoCollection(colKpole3, colIronPole, colGpole1)
            If arrRule.Contains("76#砖壁") Then colBrickWall = Me.colTwall
            If arrRule.Contains("72#墙") Then colQWall = Me.colQWall
            AddTwoCollection(colBrickWall, colQWall, colQFG)
            If arrRule.Contains("東") Then colGirder = Me.colGirder
            If arrRule.Contains("95#平台") Then colBoard = Me.colBoard
            If arrRule.Contains("19#圈梁") Then colQFG4 = Me.colQL
            If arrRule.Contains("36#腰线") Then colQFG5 = Me.colFL
            AddTwoCollection(colQFG4, colQFG5, colQFG6)
            If arrRule.Contains("39#过梁") Then colGL = Me.colGL
            If arrRule.Contains("57#雨蓬") Then colYD = Me.colYD2
            AddTwoCollection(colQFG6, colGL, colQFG1)
            ' colQFG2 joins the token-gated ring beams with Me.colGL directly, so lintels reach
            ' ClassifyGirder even without "39#过梁". colQFG1, by contrast, uses the token-gated
            ' colGL.
            AddTwoCollection(colQFG4, Me.colGL, colQFG2)
            If arrRule.Contains("80#门窗洞") Then
                colMCD = Me.colMCD
            End If
        End If
        ';返回计算后的铁件柱体积
        Dim colTmp As Collection = Nothing
        Dim colTmp2 As Collection = Nothing
        Dim colInter As Collection = Nothing
        ' colTmp and colTmp2 start as Nothing. Whatever they hold after GetPoleVol and GetTwallVol
        ' is merged into colInter, the intersecting members that the crossing-beam volume step
        ' receives.
        Dim pVol As Double = GetPoleVol(colGpole1, colTmp, colTotal, blGpl) '铁件柱体积
        ';获取砖壁体积tVol
        Dim tVol As Double = GetTwallVol(colBrickWall, colTmp, colTmp2, colTotal)
        AddTwoCollection(colTmp, colTmp2, colInter)                            '相交构件
        Dim extraSubLen As Double = 0

        ' ClassifyGirder must run before GetCrossGirderVolume, which takes colCantilever, and
        ' before SubEndGirder, which takes the two type collections.
        ClassifyGirder(colQFG2, colGirderType1, colGirderType2, colCantilever)

        Dim crossSubVol1 As Double = 0
        Dim crossSubVol2 As Double = 0
        ' Besides its return value YCTmp, this step is given the two property arrays, MCDTmp,
        ' YLTmp and both crossing volumes. FilterFormula then turns the arrays into the text that
        ' stands for YCTmp in the formula.
        YCTmp = GetCrossGirderVolume(Me.curEle, colGirder, colBoard, colMCD, Nothing, Nothing, colCantilever, colYD, colInter, arrYCPros, arrYCInterPros, MCDTmp, YLTmp, crossSubVol1, crossSubVol2, colTotal)
        YCFormula = FilterFormula(arrYCPros, arrYCInterPros)

        ' These deductions are Integer, so they are whole numbers in input units. Dividing them by
        ' 1000 with / still yields a Double.
        Dim sideSubLen As Integer = 0
        Dim endGirderSubLen As Integer = 0
        SubEndGirder(Me.curEle, colGirderType1, colGirderType2, colGpole1, colGirder, sideSubLen, endGirderSubLen, colTotal)

        ';组织计算式
        calcResult.formula = "(" & CTDbl(length / 1000) & "-" & CTDbl(sideSubLen / 1000) & "-" & CTDbl(endGirderSubLen / 1000) _
                & "-" & CTDbl(extraSubLen / 1000) & ")*" & CTDbl(height / 1000) & "*" & CTDbl(width / 1000) _
                & "-" & CTDbl(pVol / 1000 / 1000 / 1000) & "-" & CTDbl(tVol / 1000 / 1000 / 1000) _
                & YCFormula & "-" & CTDbl(YLTmp / 1000 / 1000 / 1000) & "-" & CTDbl(MCDTmp / 1000 / 1000 / 1000) _
                & "-" & CTDbl(crossSubVol1 / 1000 / 1000 / 1000) & "-" & CTDbl(crossSubVol2 / 1000 / 1000 / 1000)

        ';获取结果
        calcResult.result = (length - endGirderSubLen - sideSubLen - extraSubLen) * width * height / 1000 / 1000 / 1000 _
            - pVol / 1000 / 1000 / 1000 - tVol / 1000 / 1000 / 1000 - crossSubVol2 / 1000 / 1000 / 1000 _
            - YCTmp - MCDTmp / 1000 / 1000 / 1000 - YLTmp / 1000 / 1000 / 1000 - crossSubVol1 / 1000 / 1000 / 1000

        ';检验计算结果
        GetDedectionsCheckContent(Me.curEle, colTotal, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
#End Region

#Region "雨蓬面积"
    ''' <summary>
    ''' 计算雨篷面积工程量
    ''' </summary>
    ''' <param name="length">雨篷长度</param>
    ''' <param name="width">雨篷宽度</param>
    ''' <param name="height">雨篷高度</param>
    ''' <param name="arrRule">判断数组</param>
    ''' <param name="calcResult">计算结果</param>
    ''' <param name="countItem">汇总项</param>
    ''' <remarks></remarks>
    Private Sub CalcYdArea(ByVal colTemplateFace As Collection, ByVal lowestFaces As Collection, ByVal dtFaces As Collection, ByVal length As Double, ByVal width As Double, ByVal height As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        '定义所需变量
        Dim ycMjTmp As Double = 0
        Dim ycnMjTmp As Double = 0
        Dim colGirderType1 As Collection = Nothing
        Dim colGirderType2 As Collection = Nothing
        Dim colYD As Collection = Nothing           '圈梁、过梁与雨蓬
        Dim crossFormula As String = ""
        Dim colKpole1 As Collection = Nothing     '所有砼柱
        Dim colKpole2 As Collection = Nothing
        Dim colKpole3 As Collection = Nothing
        Dim colIronPole As Collection = Nothing     '铁件柱
        Dim colGpole1 As Collection = Nothing       '柱
        Dim colBrickWall As Collection = Nothing    '所有砖壁
        Dim colQWall As Collection = Nothing        '砼墙
        Dim colQFG As Collection = Nothing          '砖壁、砼墙
        Dim colBoard As Collection = Nothing        '平台
        Dim colQFG4 As Collection = Nothing         '圈梁
        Dim colFL As Collection = Nothing           '腰线
        Dim colGL As Collection = Nothing           '过梁
        Dim colYD2 As Collection = Nothing
        Dim colQFG2 As Collection = Nothing         '圈梁、腰线
        Dim colQFG1 As Collection = Nothing         '圈、腰、过
        Dim colQFG3 As Collection = Nothing         '圈梁、过梁
        Dim colGirder As Collection = Nothing       '梁
        Dim colMCD As Collection = Nothing          '门窗洞
        Dim blDoorSide As Boolean = False           '是否计算门窗洞侧面
        Dim blDT As Boolean = False
        Dim dtArea As Double = 0
        Dim blGpl As Boolean = False

        '//处理相交构件，与当前判断构件连在一起的构件
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("5#混凝土柱") Then colKpole1 = Me.colKPole
            If arrRule.Contains("65#砼雨篷牛腿柱") Then colKpole2 = Me.colQPole
            If arrRule.Contains("4#铁栏杆柱") Then colIronPole = Me.colGPole : blGpl = False
            If arrRule.Contains("4#铁栏杆") OrElse arrRule.Contains("4#栏杆柱") Then colIronPole = Me.colGPole : blGpl = True
            AddTwoCollection(colKpole1, colKpole2, colKpole3)
            AddTwoCollection(colKpole3, colIronPole, colGpole1)

            If arrRule.Contains("76#砖壁") Then colBrickWall = Me.colTwall
            If arrRule.Contains("72#墙") Then colQWall = Me.colQWall
            AddTwoCollection(colBrickWall, colQWall, colQFG)
            If arrRule.Contains("東") Then colGirder = Me.colGirder
            If arrRule.Contains("19#圈梁") Then colQFG4 = Me.colQL
            If arrRule.Contains("36#腰线") Then colFL = Me.colFL
            If arrRule.Contains("57#雨蓬") Then colYD2 = Me.colYD2
            AddTwoCollection(colQFG4, colFL, colQFG2)
            If arrRule.Contains("39#过梁") Then colGL = Me.colGL
            AddTwoCollection(colQFG2, colGL, colQFG1)
            AddTwoCollection(colQFG4, Me.colGL, colQFG3)
            If arrRule.Contains("80#门窗洞") Then colMCD = Me.colMCD
            If arrRule.Contains("70#雨蓬梁坡") Then blDoorSide = True : colMCD = Me.colMCD
            If arrRule.Contains("95#平台") Then colBoard = Me.colBoard
            If arrRule.Contains("85#雨蓬梁坡板") Then blDT = True
        End If

        Dim colTotal As New Collection

        ';获取铁件柱、砖壁
        Dim colTmp As Collection = Nothing
        Dim colTmp2 As Collection = Nothing
        Dim colInter As Collection = Nothing
        Dim pLen As Double = 0
        ' pLen is a column length that is subtracted from the canopy length before the
        ' multiplication by height.
        pLen = GetPoleLength(colGpole1, colTmp, colTotal, blGpl)
        Dim tVol As Double = 0
        ' The returned volume is not stored, so tVol stays 0 in both formula and result. The call
        ' still runs with colTmp and colTmp2 before they are merged into colInter.
        GetTwallVol(colBrickWall, colTmp, colTmp2, colTotal)
        AddTwoCollection(colTmp, colTmp2, colInter)            '相交构件
        Dim extraSubLen As Double = 0
        ' colYD joins ring beams plus every lintel in Me.colGL (colQFG3) with the other canopies,
        ' and is the set GetCrossGirderModule works against.
        AddTwoCollection(colQFG3, colYD2, colYD)

        Dim colCrossTmp As Collection = Nothing
        Dim strCrossTmp As String = ""
        ' ycMjTmp from this call is subtracted in the result, and crossFormula is appended to the
        ' formula text as it comes back.
        GetCrossGirderModule(Me.curEle, 1, False, False, False, colGirder, Nothing, colBoard, colQWall, colMCD, Nothing, Nothing, colYD, colInter, colCrossTmp, ycMjTmp, ycnMjTmp, crossFormula, colTotal, strCrossTmp)

        Dim colCantilever As Collection = Nothing
        ' Classification again uses colQFG3, so lintels count here whatever the tokens say, and it
        ' must come before SubEndGirder.
        ClassifyGirder(colQFG3, colGirderType1, colGirderType2, colCantilever)

        Dim sideSubLen As Integer = 0
        Dim endGirderSubLen As Integer = 0
        SubEndGirder(Me.curEle, colGirderType1, colGirderType2, colGpole1, colGirder, sideSubLen, endGirderSubLen, colTotal)

        ';门窗洞侧面积
        Dim mcdSideArea As Double = 0
        ' With the slope token, the side area from GetMCDSideArea gets twice mcdSideLen plus
        ' mcdTopLen added. For example, 500000 with sides 2000 and top 1000 gives 505000 before
        ' dividing by 1000 twice.
        If blDoorSide Then
            mcdSideArea = GetMCDSideArea(Me.curEle, colMCD, colInter)
            Dim mcdTopLen As Double = 0
            Dim mcdSideLen As Double = 0
            CalcDoorLen(colMCD, colTotal, mcdSideLen, mcdTopLen, colInter)
            mcdSideArea += mcdSideLen * 2 + mcdTopLen
        Else
            mcdSideArea = 0
        End If

        ' Wall blocks and the lines to use are gathered first and then passed to
        ' GetGirderDTAreaByEntity. GetNeedCalcDTLines reads Me.colGirder whatever the beam token,
        ' while the area call gets the token-gated colGirder.
        If blDT Then
            Dim colDTLines As New Collection
            Dim wallBlocks() As CadLib.GraphicsBlock = GetWallSideNotParallelMidLine(Me.curEle, False)
            GetNeedCalcDTLines(Me.curEle, Me.colGirder, colDTLines)
            dtArea = GetGirderDTAreaByEntity(Me.curEle, 1, wallBlocks, colGirder, colQFG1, Nothing, colMCD, colBoard, Me.colQWall, colInter, colDTLines, colTotal, colBrickWall)
        End If

        ' wallArea is added, not subtracted. It uses colTmp as left by the pole and wall helpers,
        ' together with Me.colLB directly.
        Dim wallArea As Double = CalcWallArea(colTmp, colGirder, colBoard, colQFG3, colQFG, Me.colLB)

        ';组织计算式
        calcResult.formula = "(" & CTDbl(length / 1000) & "-" & CTDbl(tVol / 1000) & "-" & CTDbl(sideSubLen / 1000) _
            & "-" & CTDbl(endGirderSubLen / 1000) & "-" & CTDbl(pLen / 1000) & "-" & CTDbl(extraSubLen / 1000) _
            & ")*" & CTDbl(height / 1000) & "*2" & crossFormula & "+" & CTDbl(wallArea / 1000 / 1000) _
            & "+" & CTDbl(mcdSideArea / 1000 / 1000) & "+" & CTDbl(dtArea / 1000 / 1000)

        ';获取结果
        calcResult.result = (length - endGirderSubLen - sideSubLen - tVol - pLen - extraSubLen) * height * 2 / 1000 / 1000 _
            - ycMjTmp / 1000 / 1000 + mcdSideArea / 1000 / 1000 + wallArea / 1000 / 1000 + dtArea / 1000 / 1000

        ';检验计算结果
        Dim checkFaces As New FaceArray
        For Each templateFace As Face In colTemplateFace
            Dim isExit As Boolean = False
            If Not dtFaces Is Nothing AndAlso dtFaces.Count <> 0 Then
                For Each dtTmpFace As Face In dtFaces
                    If dtTmpFace = templateFace Then
                        isExit = True
                        Exit For
                    End If
                Next
            End If
            If Not isExit Then
                Dim bl As Boolean = False
                If Not lowestFaces Is Nothing AndAlso lowestFaces.Count <> 0 Then
                    For Each item As Face In lowestFaces
                        If item = templateFace Then
                            bl = True
                            Exit For
                        End If
                    Next
                End If
                If Not bl Then
                    checkFaces.Append(templateFace)
                End If
            End If
        Next
        GetDedectionsCheckContent(checkFaces, colTotal, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

#End Region

End Class
