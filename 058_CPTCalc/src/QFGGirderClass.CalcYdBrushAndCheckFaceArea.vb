' These routines compute quantities for a brick or board element: an area from lengths and
' heights, an area taken from faces, or a volume taken from a solid, each reduced by the members
' that intersect it. Each routine first reads the rule codes in arrRule. Each code it finds brings
' in one class-level collection of member geometry, and AddTwoCollection merges the chosen
' collections two at a time before geometry helpers measure the deductions. Lengths work in
' millimetres and are divided by 1000 per dimension for the output. calcResult.formula receives a
' text trace and calcResult.result the number, and GetDedectionsCheckContent always runs last with
' the finished calcResult.
Imports ElevationLib.MemoryProperDataClass
Imports Autodesk.Revit.DB
Imports CptLib
Imports CPTCalc.MiniPileClass

Partial Public Class QFGGirderClass
    Inherits BaseGraphy
    '高
    '宽
    '长
    '是否为矩形
#Region "---------------相交构件---------------"
    '柱仔
    '空心柱仔
    '砖柱仔
    '梁板
    '砖墙
    '钢筋混凝土大梁
    '砌体
    '勾缝沿子线
    '沿子线
    '封沿板
    '墙裙、踢脚
    '错台
    '封檐板
    '砖挑檐
    '混凝土挑檐

#End Region
    ''' <summary>
    ''' 计算牙子板/砖及周边面积或件数
    ''' </summary>
    ''' <param name="colBrushFace">牙子板/砖上面</param>
    ''' <param name="lowestFaces">牙子板/砖最低面</param>
    ''' <param name="dtFaces">牙子板/砖上倒圆角产生的面</param>
    ''' <param name="length">牙子板/砖所在构件长度</param>
    ''' <param name="width">牙子板/砖所在构件宽度</param>
    ''' <param name="height">所在构件高度</param>
    ''' <param name="arrRule">需要扣除的构件规则</param>
    ''' <param name="calcResult">计算结果返回</param>
    ''' <param name="countItem">计算规则</param>
    ''' <remarks></remarks>
    Private Sub CalcYdBrushArea(ByVal colBrushFace As Collection, ByVal lowestFaces As Collection, ByVal dtFaces As Collection, _
                                ByVal length As Double, ByVal width As Double, ByVal height As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)

        '单分步-规则定义-开始
        '勾缝沿子线的长度
        Dim GLLen As Double = 0
        ' GLLen and GLHeight start at zero and are passed to GetCrossGirderModule. Afterwards
        ' GLLen is subtracted from the result as a square-millimetre amount.
        Dim GLHeight As Double = 0
        Dim colEndGPole As Collection = Nothing
        Dim colEndQWall As Collection = Nothing
        Dim colCutGL As Collection = Nothing
        Dim lenQL As String = ""
        ' Each inter collection stays Nothing unless its rule code is found in arrRule. Helpers
        ' therefore receive Nothing for member types that this rule set does not deduct.
        Dim interKPole As Collection = Nothing
        Dim interQPole As Collection = Nothing
        Dim interKQPole As Collection = Nothing
        Dim interGPole As Collection = Nothing
        Dim colInterToCutGPole As Collection = Nothing
        Dim interTWwall As Collection = Nothing
        Dim interQWall As Collection = Nothing
        Dim colInterWall As Collection = Nothing
        Dim interBoard As Collection = Nothing
        Dim interQL As Collection = Nothing
        Dim interFL As Collection = Nothing
        Dim interGL As Collection = Nothing
        Dim colInterQFG As Collection = Nothing
        Dim colInterQFG1 As Collection = Nothing
        Dim colQLGL As Collection = Nothing
        Dim interGirder As Collection = Nothing
        Dim interMCD As Collection = Nothing
        ' Only the YDB1122D5 rule sets this flag, and it switches on the skirting-board deduction
        ' branch further down.
        Dim bIsOneBoard As Boolean = False
        Dim colGuidingLine As New Collection
        ' This flag records which column rule selected colGPole, and it is passed to
        ' GetPoleLength. If GB06_2322 and J11_1 (or GB06_2338) are all present, the later check
        ' runs last, so the flag ends True.
        Dim bIsOtherType As Boolean = False
        ' Only GB06_E5J3H4 sets this flag, and dtArea is computed only when it is True.
        Dim bIsCalcMountain As Boolean = False
        Dim dtArea As Double = 0

        ' When arrRule is Nothing or empty, every selection below is skipped. All collections stay
        ' Nothing and all flags stay False.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(YDB1104) Then
                '空心柱仔
                interKPole = colKPole
            End If
            If arrRule.Contains(YDB1111) Then
                '砖柱仔
                interQPole = colQPole
            End If
            If arrRule.Contains(GB06_2322) Then
                '柱仔
                interGPole = colGPole : bIsOtherType = False
            End If
            If arrRule.Contains(J11_1) OrElse arrRule.Contains(GB06_2338) Then
                '柱仔
                interGPole = colGPole : bIsOtherType = True
            End If
            ' The three column collections are merged in two steps, because AddTwoCollection takes
            ' only two inputs. The result, colInterToCutGPole, is used by GetPoleLength and
            ' SubEndGirder.
            AddTwoCollection(interKPole, interQPole, interKQPole)
            AddTwoCollection(interKQPole, interGPole, colInterToCutGPole)

            If arrRule.Contains(YDB1077) Then
                '内墙
                interTWwall = colTwall
            End If
            If arrRule.Contains(YDB1124) Then
                '内砖墙 
                interQWall = colQWall
            End If
            AddTwoCollection(interTWwall, interQWall, colInterWall)

            If arrRule.Contains(QYDB11R4) Then
                '钢筋混凝土大梁处理
                interGirder = colGirder
            End If
            If arrRule.Contains(GB06_1976) Then
                '沿子线处理
                interQL = colQL
            End If
            If arrRule.Contains(YDB1135) Then
                '封沿板处理
                interFL = colFL
            End If
            AddTwoCollection(interQL, interFL, colInterQFG)
            If arrRule.Contains(YDB1122) Then
                '勾缝沿子线处理
                interGL = colGL
            End If
            AddTwoCollection(colInterQFG, interGL, colInterQFG1)
            ' colQLGL merges interQL with the class-level colGL rather than interGL, so colGL is
            ' included here whether or not YDB1122 is present.
            AddTwoCollection(interQL, colGL, colQLGL)
            If arrRule.Contains(YDB1067) Then
                '墙裙、踢脚
                interMCD = colMCD
            End If
            ' Either YDB1067 or YDB1122D5 brings in colMCD, but only YDB1122D5 also sets
            ' bIsOneBoard.
            If arrRule.Contains(YDB1122D5) Then '牙砖按数量
                bIsOneBoard = True : interMCD = colMCD
            End If
            If arrRule.Contains(YDB1064) Then
                '封檐板处理
                interBoard = colBoard
            End If
            If arrRule.Contains(GB06_E5J3H4) Then
                '山墙
                bIsCalcMountain = True
            End If
        End If
#Region "---------------计算砌体中与它相交的构件模数---------------"
        '柱仔/柱子模数
        Dim colCutGPole As Collection = Nothing
        Dim colIntTwallToCutCT As Collection = Nothing
        Dim colInterTWallModule As Collection = Nothing
        Dim interPoleModule As Double = 0
        ' colCutGPole and colGuidingLine are passed to GetPoleLength before any other helper sees
        ' them. The later calls reuse both collections, so this call has to stay first.
        interPoleModule = GetPoleLength(colInterToCutGPole, colCutGPole, colGuidingLine, bIsOtherType)
        '内墙/砌体扣除模数
        Dim twallWidth As Double = 0
        ' GetTwallVol receives colCutGPole after GetPoleLength. Its output colIntTwallToCutCT is
        ' then merged with colCutGPole into colInterTWallModule, which the girder, skirting and
        ' gable helpers all use.
        Call GetTwallVol(interTWwall, colCutGPole, colIntTwallToCutCT, colGuidingLine)
        Call AddTwoCollection(colCutGPole, colIntTwallToCutCT, colInterTWallModule)
        '内墙/砌体模数
        Dim interTWallModule As Double = 0
        ' colCutGL takes the combined eave-line collection before it is handed to
        ' GetCrossGirderModule.
        colCutGL = colQLGL
        Dim colInterPole As Collection = Nothing
        Dim girderInfo As String = ""
        ' lenQL is passed here and is later placed as raw text into the formula. It does not enter
        ' the numeric result.
        Call GetCrossGirderModule(curEle, 1, False, False, False, interGirder, Nothing, interBoard, interQWall, interMCD, Nothing, Nothing, colCutGL, colInterTWallModule, colInterPole, GLLen, GLHeight, lenQL, colGuidingLine, girderInfo)
        Dim FinalQWallLen As Integer = 0
        Dim FinalQWallHight As Integer = 0
        ' FinalQWallLen and FinalQWallHight are Integers passed to SubEndGirder. Both are later
        ' subtracted from length, so they are read as millimetre lengths.
        Call SubEndGirder(curEle, colEndGPole, colEndQWall, colInterToCutGPole, interGirder, FinalQWallLen, FinalQWallHight, colGuidingLine)

        Dim mcdDelVol As Double = 0
        ' With the quantity-by-count rule, mcdDelVol collects the skirting side area plus door
        ' lengths. In every other case it stays zero.
        If bIsOneBoard Then
            '墙裙、踢脚板挑山墙侧面面积
            mcdDelVol = GetMCDSideArea(curEle, interMCD, colInterTWallModule)
            '墙裙，踢脚板的扣除长度
            Dim mcdSideLen As Double = 0
            Dim mcdInnerLen As Double = 0
            Call CalcDoorLen(interMCD, colGuidingLine, mcdSideLen, mcdInnerLen, colInterTWallModule)
            ' The side length counts twice, once for each side. For example, a side area of 10000
            ' with mcdSideLen 300 and mcdInnerLen 200 gives 10000 + 600 + 200 = 10800.
            mcdDelVol += (mcdSideLen * 2 + mcdInnerLen)
        Else
            mcdDelVol = 0
        End If
        ' The fillet lines are gathered into colDTLines before GetGirderDTAreaByEntity uses them.
        ' The wall side lines are computed here with False passed as the second argument.
        If bIsCalcMountain Then
            Dim colDTLines As New Collection
            Dim wallSideLines As CadLib.GraphicsBlock() = GetWallSideNotParallelMidLine(curEle, False)
            Call GetNeedCalcDTLines(curEle, colGirder, colDTLines)
            dtArea = GetGirderDTAreaByEntity(curEle, 1, wallSideLines, interGirder, colInterQFG1, Nothing, interMCD, interBoard, colQWall, colInterTWallModule, colDTLines, colGuidingLine, interTWwall)
        End If
        '砌体墙裙、踢脚板模数
        Dim mcdHeight As Double = CalcWallArea(colCutGPole, interGirder, interBoard, colQLGL, colInterWall, colLB)

#End Region

        '仅在计算规则中呈现
        calcResult.formula = "CT牙子板及周边：" & CTDbl(length / 1000.0) & "X" & CTDbl(twallWidth / 1000.0) & "X" & CTDbl(FinalQWallLen / 1000.0) & _
                              "-" & CTDbl(FinalQWallHight / 1000.0) & _
                              "-" & CTDbl(interPoleModule / 1000.0) & _
                              "-" & CTDbl(interTWallModule / 1000.0) & _
                              "-" & CTDbl(height / 1000.0) & _
                              "+" & lenQL & _
                              "-" & CTDbl(mcdHeight / 1000.0 / 1000.0) & _
                              "-" & CTDbl(mcdDelVol / 1000.0 / 1000.0) & _
                              "-" & CTDbl(dtArea / 1000.0 / 1000.0)
        '得到牙子板模数的最终计算结果
        calcResult.result = ((length - FinalQWallHight - FinalQWallLen - twallWidth - interPoleModule - interTWallModule) * _
                 (height * 2) / 1000.0 / 1000.0) - _
                 GLLen / 1000.0 / 1000.0 + _
                 mcdDelVol / 1000.0 / 1000.0 + mcdHeight / 1000.0 / 1000.0 + dtArea / 1000.0 / 1000.0

        ' This loop keeps only the faces of colBrushFace that are neither fillet faces nor lowest
        ' faces. The surviving faces go into a FaceArray for the check step.
        Dim entityFaces = New FaceArray
        For Each item As Face In colBrushFace
            Dim isDTFace As Boolean = False
            ' A Nothing or empty dtFaces collection means no face is excluded as a fillet face.
            If Not dtFaces Is Nothing AndAlso dtFaces.Count <> 0 Then
                For Each info As Face In dtFaces
                    ' Faces are matched by comparing them as GeometryObject with =.
                    If CType(info, GeometryObject) = CType(item, GeometryObject) Then
                        isDTFace = True
                        Exit For
                    End If
                Next
            End If
            If isDTFace = False Then
                Dim isIntersectFace As Boolean = False
                ' A Nothing or empty lowestFaces collection means no face is excluded as a lowest
                ' face.
                If Not lowestFaces Is Nothing AndAlso lowestFaces.Count <> 0 Then
                    For Each info As Face In lowestFaces
                        If CType(info, GeometryObject) = CType(item, GeometryObject) Then
                            isIntersectFace = True
                            Exit For
                        End If
                    Next
                End If
                If isIntersectFace = False Then
                    entityFaces.Append(item)
                End If
            End If
        Next
        ' This call receives the filtered faces together with colGuidingLine, which the earlier
        ' helpers have passed along, and the calcResult whose result is already set.
        Call GetDedectionsCheckContent(entityFaces, colGuidingLine, CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' 计算砖及周边扣除挑出面的面积或件数
    ''' </summary>
    ''' <param name="yxSolidRVT">砌体实体</param>
    ''' <param name="colFace">砖及周边面集合</param>
    ''' <param name="area">砖及周边面积</param>
    ''' <param name="arrRule">需要扣除的构件规则</param>
    ''' <param name="calcResult">计算结果返回</param>
    ''' <param name="countItem">计算规则</param>
    ''' <remarks></remarks>
    Private Sub CalcYdCheckFaceArea(ByVal yxSolidRVT As Solid, ByVal colFace As Collection, ByVal area As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)

        ' YDInterElemData groups the chosen collections into fields, so GetYDIntersectModule
        ' receives them as one object.
        Dim YDInterElemData As New YDInterElem
        Dim colInterKPole As Collection = Nothing
        Dim colInterQPole As Collection = Nothing
        Dim colInterKQPole As Collection = Nothing
        Dim colInterGPole As Collection = Nothing
        Dim colInterTWall As Collection = Nothing
        Dim colInterQWall As Collection = Nothing
        Dim colInterQL As Collection = Nothing
        Dim colInterFL As Collection = Nothing
        Dim colInterGL As Collection = Nothing
        Dim colInterQFG As Collection = Nothing
        '计算下标面积
        Dim areaPub As String = GetArea(colFace)

        '单分步-规则定义-开始
        Dim colDeductionsInfo As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(YDB1104) Then
                '空心柱仔
                colInterKPole = colKPole
            End If
            If arrRule.Contains(YDB1111) Then
                '砖柱仔
                colInterQPole = colQPole
            End If
            If arrRule.Contains(GB06_2322) Then
                '柱仔
                colInterGPole = colGPole
            End If
            ' Here both column rules assign the same collection and no type flag is kept, so these
            ' rules behave the same as GB06_2322.
            If arrRule.Contains(J11_1) OrElse arrRule.Contains(GB06_2338) Then
                '柱仔
                colInterGPole = colGPole
            End If
            AddTwoCollection(colInterKPole, colInterQPole, colInterKQPole)
            AddTwoCollection(colInterKQPole, colInterGPole, YDInterElemData.colInterPole)

            If arrRule.Contains(YDB1077) Then
                '内墙
                colInterTWall = colTwall
            End If
            If arrRule.Contains(YDB1124) Then
                '内砖墙 
                colInterQWall = colQWall
            End If

            AddTwoCollection(colInterTWall, colInterQWall, YDInterElemData.colInterTWall)
            If arrRule.Contains(QYDB11R4) Then
                '钢筋混凝土大梁处理
                YDInterElemData.colInterGirder = colGirder
            End If
            If arrRule.Contains(GB06_1976) Then
                '沿子线处理
                colInterQL = colQL
            End If
            If arrRule.Contains(YDB1135) Then
                '封沿板处理
                colInterFL = colFL
            End If

            AddTwoCollection(colInterQL, colInterFL, colInterQFG)
            If arrRule.Contains(YDB1122) Then
                '勾缝沿子线处理
                colInterGL = colGL
            End If
            AddTwoCollection(colInterQFG, colInterGL, YDInterElemData.colInterQFG1)
            ' This routine also deducts stepped members (YDB1112) and brick eaves (YDB1082), which
            ' CalcYdBrushArea does not read.
            If arrRule.Contains(YDB1112) Then
                '错台
                YDInterElemData.colInterCT = colCT
            End If
            If arrRule.Contains(YDB1067) Then
                '墙裙、踢脚
                YDInterElemData.colInterMCD = colMCD
            End If
            If arrRule.Contains(YDB1064) Then
                '封檐板处理
                YDInterElemData.colInterBoard = colBoard
            End If
            ' One rule brings in both brick-eave collections at once.
            If arrRule.Contains(YDB1082) Then
                '砖挑檐
                YDInterElemData.colInterYD1 = colYD1
                YDInterElemData.colInterYD2 = colYD2
            End If

        End If
        ' The module values are subtracted directly from area divided by 1000000, so they are read
        ' as square metres.
        Dim moduleInfo As YDModuleInfo = GetYDIntersectModule(yxSolidRVT, colFace, True, Nothing, False, Nothing, YDInterElemData, colDeductionsInfo, countItem)
        calcResult.formula = "砖及周边" & areaPub & "-" & CTDbl(moduleInfo.interPoleModule) & "-" & CTDbl(moduleInfo.interGirderModule) & "-" & CTDbl(moduleInfo.interTWallModule) & "-" & CTDbl(moduleInfo.interQWallModule) & "-" & CTDbl(moduleInfo.interBoardModule) & "-" & CTDbl(moduleInfo.interQFGModule) & "-" & CTDbl(moduleInfo.interCTModule) & "-" & CTDbl(moduleInfo.interYDModule) & "-" & CTDbl(moduleInfo.interMCDModule)

        '按原始面积减去相交的最终面积
        calcResult.result = area / 1000.0 / 1000.0 - moduleInfo.interPoleModule - moduleInfo.interGirderModule - moduleInfo.interTWallModule - moduleInfo.interQWallModule - moduleInfo.interBoardModule - moduleInfo.interQFGModule - moduleInfo.interCTModule - moduleInfo.interYDModule - moduleInfo.interMCDModule
        Call GetDedectionsCheckContent(colFace, colDeductionsInfo, CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算多边形牙子板/砖的体积
    ''' </summary>
    ''' <param name="yxSolidRVT">牙子板/砖实体</param>
    ''' <param name="arrRule">需要扣除的构件规则</param>
    ''' <param name="calcResult">计算结果返回</param>
    ''' <param name="countItem">计算规则</param>
    ''' <remarks></remarks>
    Private Sub CalcPolygonYdVol(ByVal yxSolidRVT As Solid, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' GetYDSubVol fills this collection with the intersection volumes, and the final check
        ' call reads them.
        Dim colDeductionsInfo As New Collection '记录相交体积
        Dim YDInterElemData As New YDInterElem

        ' 单分步-规则定义-开始
        Dim colInterKPole As Collection = Nothing
        Dim colInterQPole As Collection = Nothing
        Dim colInterKQPole As Collection = Nothing
        Dim colInterGPole As Collection = Nothing
        Dim colInterTWall As Collection = Nothing
        Dim colInterQWall As Collection = Nothing
        Dim colInterQL As Collection = Nothing
        Dim colInterFL As Collection = Nothing
        Dim colInterGL As Collection = Nothing
        Dim colInterQFG As Collection = Nothing

        ' The rule mapping matches CalcYdCheckFaceArea. Each found code sets a field of
        ' YDInterElemData, and a code that is absent leaves its field unset.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(YDB1104) Then
                '空心柱仔
                colInterKPole = colKPole
            End If
            If arrRule.Contains(YDB1111) Then
                '砖柱仔
                colInterQPole = colQPole
            End If
            If arrRule.Contains(GB06_2322) Then
                '柱仔
                colInterGPole = colGPole
            End If
            If arrRule.Contains(J11_1) OrElse arrRule.Contains(GB06_2338) Then
                '柱仔
                colInterGPole = colGPole
            End If
            AddTwoCollection(colInterKPole, colInterQPole, colInterKQPole)
            AddTwoCollection(colInterKQPole, colInterGPole, YDInterElemData.colInterPole)

            If arrRule.Contains(YDB1077) Then
                '内墙
                colInterTWall = colTwall
            End If
            If arrRule.Contains(YDB1124) Then
                '内砖墙 
                colInterQWall = colQWall
            End If
            AddTwoCollection(colInterTWall, colInterQWall, YDInterElemData.colInterTWall)

            If arrRule.Contains(QYDB11R4) Then
                '钢筋混凝土大梁处理
                YDInterElemData.colInterGirder = colGirder
            End If

            If arrRule.Contains(YDB1064) Then
                '封檐板处理
                YDInterElemData.colInterBoard = colBoard
            End If

            If arrRule.Contains(GB06_1976) Then
                '沿子线处理
                colInterQL = colQL
            End If
            If arrRule.Contains(YDB1135) Then
                '封沿板处理
                colInterFL = colFL
            End If
            AddTwoCollection(colInterQL, colInterFL, colInterQFG)
            If arrRule.Contains(YDB1122) Then
                '勾缝沿子线处理
                colInterGL = colGL
            End If
            AddTwoCollection(colInterQFG, colInterGL, YDInterElemData.colInterQFG1)
            If arrRule.Contains(YDB1112) Then
                '错台
                YDInterElemData.colInterCT = colCT
            End If
            If arrRule.Contains(YDB1067) Then
                '墙裙、踢脚
                YDInterElemData.colInterMCD = colMCD
            End If

            If arrRule.Contains(YDB1082) Then
                '砖挑檐
                YDInterElemData.colInterYD1 = colYD1
                YDInterElemData.colInterYD2 = colYD2
            End If
        End If
        ' The returned volumes are in mm³, because each one is divided by 1000 three times below.
        Dim moduleInfo As YDVolInfo = GetYDSubVol(yxSolidRVT, YDInterElemData, colDeductionsInfo, countItem)
        ' A rectangular, line-based family instance takes its gross volume from the class fields
        ' width, height and lenght. CDbl makes the product a Double. For example, 240 × 115 × 3000
        ' mm = 82800000 mm³, which gives 0.0828 m³.
        If isRect AndAlso TypeOf curEle Is FamilyInstance AndAlso Not curEle.Location Is Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
            calcResult.formula = "牙子板体积：" & CTDbl(width / 1000.0) & "X" & CTDbl(height / 1000.0) & "X" & CTDbl(lenght / 1000.0)
            calcResult.result = (CDbl(width) * height * lenght) / 1000.0 / 1000.0 / 1000.0
        Else
            ' In every other case the solid's volume is used. Revit reports it in cubic feet, and
            ' 304.8 cubed converts it to mm³, so 1 ft³ becomes about 28316847 mm³, or about 0.0283
            ' m³.
            Dim totalVol As Double = yxSolidRVT.Volume * 304.8 * 304.8 * 304.8
            calcResult.formula = CTDbl(totalVol / 1000.0 / 1000.0 / 1000.0)
            calcResult.result = totalVol / 1000.0 / 1000.0 / 1000.0
        End If
        ' The deduction volumes are appended to whichever gross formula was chosen above, each
        ' converted to m³.
        calcResult.formula += "-倒圆角体积" & CTDbl(moduleInfo.interPoleVol / 1000.0 / 1000.0 / 1000.0) & "-" & CTDbl(moduleInfo.interGirderVol / 1000.0 / 1000.0 / 1000.0) & "-" & CTDbl(moduleInfo.interWallVol / 1000.0 / 1000.0 / 1000.0) & "-" & CTDbl(moduleInfo.interBoardVol / 1000.0 / 1000.0 / 1000.0) & "-" & CTDbl(moduleInfo.interQFGVol / 1000.0 / 1000.0 / 1000.0) & "-" & CTDbl(moduleInfo.interCTVol / 1000.0 / 1000.0 / 1000.0) & "-" & CTDbl(moduleInfo.interYDVol / 1000.0 / 1000.0 / 1000.0) & "-" & CTDbl(moduleInfo.interMCDVol / 1000.0 / 1000.0 / 1000.0)
        ' The summed deductions are converted from mm³ to m³ once, then subtracted from the gross
        ' volume.
        calcResult.result -= (moduleInfo.interPoleVol + moduleInfo.interGirderVol + moduleInfo.interWallVol + moduleInfo.interBoardVol + moduleInfo.interQFGVol + moduleInfo.interCTVol + moduleInfo.interYDVol + moduleInfo.interMCDVol) / 1000.0 / 1000.0 / 1000.0
        ' Unlike the area routines, this call passes curEle itself rather than a face collection.
        Call GetDedectionsCheckContent(curEle, colDeductionsInfo, CurType, countItem, calcResult)
    End Sub
End Class
