' Computes the decorated area of a wall face and the side-strip area around its doors, windows and
' openings, writing a readable formula and a numeric result into calcResult. In
' CalcNqmToGirderArea, the rule texts in arrRule choose which deductions apply, set flags and
' gather element ids. Those flags then drive a beam and board lookup, a pass over the tile and
' skirting crossings held in IntOutParam, and the deduction sum from GetDECSubArea. Rectangular
' faces get a length-times-height result that replaces the general one. CalcNqmMcdSideArea sums
' side strips from flat parameter collections, and for non-rectangular faces it replaces that sum
' with a total wall area less tile crossings. Both methods end by passing their id collection and
' the shared curEle to GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


    '墙立面 墙面柱面 圈梁 构造柱 面砖 防火板 铝塑扣 木扣板

    ''房间构件


#Region "墙面块料对象"
    ''其中腰角度平近似,W腰前后中分,M门,D洞口四侧中开空小于b扣门高变

#End Region

    ''' <summary>
    ''' 计算墙面：内墙面、柱面、
    ''' </summary>
    ''' <param name="colCrossQQ">墙内外</param>
    ''' <param name="colCrossTJX">踢脚高变</param>
    ''' <remarks>下层-搁梁板 + ((外墙周长之和 + 间墙宽 - 窗总宽 - 门洞总宽) × 楼层高度 (外墙高+ 梁高) - (地表总面积 + 屋顶之和) + （门总面积（除外墙门洞） + 间墙洞口 - 门洞扣踢脚面积 - 楼梯踢脚面积 + 窗台板面积 + 窗套展开面积 + 0.12 × (间墙宽 + 2 ×(外墙高 - 搁梁板高度))） - 墙面踢脚线面积 - 	RHA结构面积扣内墙面积</remarks>
    Private Sub CalcNqmToGirderArea(decSolid As Solid, face As Face,
                                    IntOutParam As Collection,
                                    wlist As List(Of Autodesk.Revit.DB.Wall),
                                    len As Double, WallHeight As Double, polygonNQMArea As Double, isRect As Boolean,
                                    arrRule As ArrayList,
                                    colCrossQQ As Collection,
                                    colCrossTJX As Collection,
                                    polePartLen As Double,
                                    boardPly As Double,
                                    stairArea As Double,
                                    DoorArea As Double,
                                    DoorAreaFormula As String,
                                    baywindowsArea As Double, baywindowsFormula As String,
                                    QM3DCheckIdClass As QM3DCheckIdClass,
                                    ByRef calcResult As CalcResult, countItem As String)
        ' Each flag and value below starts in its no-deduction state and changes only when its
        ' rule text is in arrRule, so an empty or Nothing list leaves every deduction off.
        Dim deducLen As Double = 0
        Dim isMinusPole As Boolean = False
        Dim boardotherPly As Double = 0
        Dim isMinusBoard As Boolean = False
        Dim DoorBaywindowArea As Double = 0
        Dim DoorBaywindowFormula As String = String.Empty
        Dim isMinusDoor As Boolean = False
        Dim isMinusOpen As Boolean = False
        Dim isQQ As Boolean = False
        Dim isTJX As Boolean = False
        Dim colDicQQ As Collection = Nothing
        Dim colDicTJX As Collection = Nothing

        Dim colDicGirder As Collection = Nothing
        Dim colDicFloor As Collection = Nothing
        Dim colDicMDC As Collection = Nothing
        Dim colDicStair As Collection = Nothing

        ' Ids are keyed by their own string form, and each Contains check below looks up that key,
        ' so an id named by several rules is stored once.
        Dim deducRulerList As New Collection

        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' The pole rule sets deducLen. It is added to the wall length in the rectangular
            ' result, added back as deducLen × WallHeight in the general one, and added to each
            ' tile and skirting height in the crossing pass.
            If arrRule.Contains("建筑柱面") Then
                deducLen = polePartLen
                isMinusPole = True
                '扣除构件序号集合
                Dim intPole As Integer
                For Each intPole In QM3DCheckIdClass.colPoleSide
                    If Not deducRulerList.Contains(intPole) Then
                        deducRulerList.Add(intPole, intPole.ToString)
                    End If
                Next
            End If
            '地面----墙裙也要减去板厚
            If arrRule.Contains("建筑地板") OrElse arrRule.Contains("建筑踢脚板") Then
                colDicFloor = colFloor
                boardotherPly = boardPly
                Dim intBoard As Integer
                For Each intBoard In QM3DCheckIdClass.colBoard
                    If Not deducRulerList.Contains(intBoard) Then
                        deducRulerList.Add(intBoard, intBoard.ToString)
                    End If
                Next
            End If


            '扣除门窗洞
            If arrRule.Contains("门窗洞口") Then
                colDicMDC = colMCD
                ' The summed door and bay-window area and its formula are used only by the
                ' rectangular result; isMinusDoor also makes each tile and skirting crossing
                ' subtract its item 3 length.
                DoorBaywindowArea = DoorArea + baywindowsArea
                DoorBaywindowFormula = DoorAreaFormula + baywindowsFormula
                isMinusDoor = True
                Dim intMCD As Integer
                For Each intMCD In QM3DCheckIdClass.colMCD
                    If Not deducRulerList.Contains(intMCD) Then
                        deducRulerList.Add(intMCD, intMCD.ToString)
                    End If
                Next
            End If

            '圈梁扣除
            If arrRule.Contains("圈梁") OrElse arrRule.Contains("建筑梁") Then
                colDicGirder = colGirder
                isMinusBoard = True
                For Each intGirder As Integer In QM3DCheckIdClass.colgirder
                    If Not deducRulerList.Contains(intGirder) Then
                        deducRulerList.Add(intGirder, intGirder.ToString)
                    End If
                Next
            End If

            ' Turns on the tile part of the crossing pass, which reads the collection at offset 14
            ' of each IntOutParam group.
            If arrRule.Contains("内墙面块料") Then
                colDicQQ = colCrossQQ
                isQQ = True
                For Each intQQ As Integer In QM3DCheckIdClass.colQQ
                    If Not deducRulerList.Contains(intQQ) Then
                        deducRulerList.Add(intQQ, intQQ.ToString)
                    End If
                Next
            End If

            If arrRule.Contains("建筑楼梯") Then
                colDicStair = colStair
                '扣除构件序号集合
                For Each intStair As Integer In QM3DCheckIdClass.colLT
                    If Not deducRulerList.Contains(intStair) Then
                        deducRulerList.Add(intStair, intStair.ToString)
                    End If
                Next
            End If

            ' Turns on the skirting part of the crossing pass, which reads the collection at
            ' offset 15 of each IntOutParam group.
            If arrRule.Contains("踢脚高变") Then
                colDicTJX = colCrossTJX
                isTJX = True
                For Each intTJX As Integer In QM3DCheckIdClass.colTJX
                    If Not deducRulerList.Contains(intTJX) Then
                        deducRulerList.Add(intTJX, intTJX.ToString)
                    End If
                Next
            End If

            If arrRule.Contains("建筑梁") Then
                isMinusOpen = True
                Dim intOpen As Integer
                For Each intOpen In QM3DCheckIdClass.colgirder
                    If Not deducRulerList.Contains(intOpen) Then
                        deducRulerList.Add(intOpen, intOpen.ToString)
                    End If
                Next

                colDicGirder = colGirder
            End If


        End If

        Dim girderDecoArea As Double = 0
        Dim girderDecoBoardArea As Double = 0

        '获取外墙梁板面积
        If isMinusBoard OrElse isMinusOpen Then
            Dim wall As Element = Nothing
            If wlist IsNot Nothing AndAlso wlist.Count > 0 Then
                wall = wlist(0)
            End If
            Dim decorateBoardThickness As Boolean = False
            girderDecoArea = GetDecorateAverGirderBoardPly(wall, CurGraphy, colGirder, isMinusOpen, isMinusBoard, colFloor, Nothing, Nothing, lineDecoUpHeight, lineDecoDownHeight, deducRulerList, decorateBoardThickness, girderDecoBoardArea)

        End If

        Dim totalCrossQQArea As Double = 0
        Dim totalCrossTJXArea As Double = 0
        '计算构件与构件相交的面积
        If isQQ OrElse isTJX Then
            Dim QQDic, TJXDic As Collection
            QQDic = Nothing
            TJXDic = Nothing

            ' IntOutParam is read as flat groups of 17 items, starting at 1 because Collection is
            ' 1-based; index + 14 and index + 15 hold the tile and skirting collections of a
            ' group.
            For index As Integer = 1 To IntOutParam.Count Step 17
                ' These are Integer, so each Double product stored in them is rounded to a whole
                ' number.
                Dim deducQQArea As Integer = 0
                Dim deducTJXArea As Integer = 0

                Dim height As Double = 0
                Dim lagArea As Double = 0


                If isQQ Then
                    QQDic = IntOutParam.Item(index + 14)
                    If QQDic IsNot Nothing AndAlso QQDic.Count <> 0 Then
                        Dim iniHeight As Double = QQDic(1)
                        Dim mlchenght As Double = 0
                        Dim length As Double = 0
                        lagArea = QQDic(4)
                        If isMinusPole Then
                            mlchenght = deducLen
                        End If
                        If isMinusDoor Then
                            length = QQDic(3)
                        End If

                        ' Example: item 1 = 3000, item 4 = 1200, no pole length and no door length
                        ' gives 3000 × 1200 = 3,600,000, before the stair share is taken off
                        ' below.
                        deducQQArea += (iniHeight + mlchenght) * lagArea - length

                    End If
                End If


                If isTJX Then
                    TJXDic = IntOutParam.Item(index + 15)
                    If TJXDic IsNot Nothing AndAlso TJXDic.Count <> 0 Then
                        Dim iniHeight As Double = TJXDic(1)
                        Dim mlchenght As Double = 0
                        Dim length As Double = 0
                        height = TJXDic(4)
                        If isMinusPole Then
                            mlchenght = deducLen
                        End If
                        If isMinusDoor Then
                            length = TJXDic(3)
                        End If

                        deducTJXArea += (iniHeight + mlchenght) * height - length

                    End If
                End If

                ' Both stair shares are worked out per group from the same face and solid; when a
                ' part of the pass is off, its height stays 0 and is passed as it is.
                Dim QQDedStairArea As Double = GetTJQOrQQDedStairArea(face, decSolid, lagArea, colDicStair)
                Dim TJXDedStairArea As Double = GetTJQOrQQDedStairArea(face, decSolid, height, colDicStair)
                ' The skirting amount keeps its stair share removed and is added to the total even
                ' when it is zero or negative, unlike the tile amount.
                deducTJXArea -= TJXDedStairArea

                ' Tile area counts only when, less its stair share, it exceeds the skirting area. The
                ' stair share of the tiles is removed only here.
                If deducQQArea - QQDedStairArea - deducTJXArea > 0 Then
                    totalCrossQQArea += (deducQQArea - QQDedStairArea - deducTJXArea)
                End If

                totalCrossTJXArea += deducTJXArea

            Next

        End If

        Dim deducBoardArea As Double = 0
        Dim deducDoorArea As Double = 0
        Dim deducOpenArea As Double = 0
        Dim deducPoleArea As Double = 0
        Dim stairDedPlasterBoardArea As Double = 0
        Dim QQDedStairArea2 As Double = 0
        Dim TJXDedStairArea2 As Double = 0
        ' A fresh collection replaces the ids gathered above, so those ids reach only
        ' GetDecorateAverGirderBoardPly; this new one, as used by GetDECSubArea, is what
        ' GetDedectionsCheckContent receives.
        deducRulerList = New Collection


        ' The collections left as Nothing or set above choose which element kinds are deducted;
        ' the deduction values are read from the variables passed after the 0.
        Call GetDECSubArea(curEle, decSolid, CurGraphy, isMinusBoard, isMinusOpen, face, Nothing,
                             colDicGirder, colDicFloor, colDicMDC, colDicQQ, colDicTJX, colDicStair, 0,
                             QQDedStairArea2, deducDoorArea, deducOpenArea, deducPoleArea, stairDedPlasterBoardArea,
                             TJXDedStairArea2, deducRulerList)

        ' The general result is the polygon area less each returned deduction, plus the pole strip
        ' deducLen × WallHeight divided by 1000 twice; the deductions are subtracted with no unit
        ' change.
        calcResult.formula = "(" & CTDbl(polygonNQMArea) & PunctuationMark.CHA_SIGN_REDUCING & CTDbl(deducBoardArea) & PunctuationMark.CHA_SIGN_REDUCING & CTDbl(deducDoorArea) & PunctuationMark.CHA_SIGN_REDUCING & CTDbl(deducOpenArea) & PunctuationMark.CHA_SIGN_REDUCING & CTDbl(deducPoleArea) & PunctuationMark.CHA_SIGN_REDUCING & CTDbl(stairDedPlasterBoardArea) & PunctuationMark.CHA_SIGN_REDUCING & CTDbl(QQDedStairArea2) & PunctuationMark.CHA_SIGN_REDUCING & CTDbl(TJXDedStairArea2) & PunctuationMark.PLUS_SIGN & CTDbl(deducLen * WallHeight / 1000 / 1000)
        calcResult.result = (polygonNQMArea - deducBoardArea - deducDoorArea - deducOpenArea - deducPoleArea - stairDedPlasterBoardArea -
                        QQDedStairArea2 - TJXDedStairArea2 + deducLen * WallHeight / 1000 / 1000)
        ' Rectangular faces overwrite the general result with (length + pole length) × (height −
        ' beam or board value), less doors, windows and crossings, all divided by 1000 twice; the
        ' skirting stair share is subtracted afterwards, already in final units.
        If isRect Then
            ' A beam or board value that differs from 0 by more than PRECISION is taken off the
            ' height, and the formula shows it split into girderDecoBoardArea and the rest.
            If Math.Abs(girderDecoArea - 0) > PRECISION Then
                calcResult.formula = "(" & CTDbl((len) / 1000) & PunctuationMark.PLUS_SIGN & CTDbl(deducLen / 1000) & PunctuationMark.RIGHT_BRACKETS & PunctuationMark.MUTI_SIGN & PunctuationMark.LEFT_BRACKETS & CTDbl(WallHeight / 1000) & PunctuationMark.SUB_SIGN & CTDbl((girderDecoBoardArea) / 1000) & PunctuationMark.SUB_SIGN & CTDbl((girderDecoArea - girderDecoBoardArea) / 1000) & PunctuationMark.RIGHT_BRACKETS & PunctuationMark.SUB_SIGN & DoorBaywindowFormula & PunctuationMark.SUB_SIGN & CTDbl(totalCrossQQArea / 1000 / 1000) & PunctuationMark.SUB_SIGN & CTDbl(totalCrossTJXArea / 1000 / 1000) & PunctuationMark.SUB_SIGN & CTDbl(TJXDedStairArea2)
                ' CLng rounds both factors to whole numbers before they are multiplied as Long
                ' values.
                calcResult.result = (CLng(len + deducLen) * CLng(WallHeight - girderDecoArea) - DoorBaywindowArea - totalCrossQQArea - totalCrossTJXArea) / 1000 / 1000 - TJXDedStairArea2
            Else
                calcResult.formula = "(" & CTDbl((len) / 1000) & PunctuationMark.PLUS_SIGN & CTDbl(deducLen / 1000) & PunctuationMark.RIGHT_BRACKETS & PunctuationMark.MUTI_SIGN & PunctuationMark.LEFT_BRACKETS & CTDbl(WallHeight / 1000) & PunctuationMark.SUB_SIGN & CTDbl(boardotherPly / 1000) & PunctuationMark.RIGHT_BRACKETS & PunctuationMark.SUB_SIGN & DoorBaywindowFormula & PunctuationMark.SUB_SIGN & CTDbl(totalCrossQQArea / 1000 / 1000) & PunctuationMark.SUB_SIGN & CTDbl(totalCrossTJXArea / 1000 / 1000) & PunctuationMark.SUB_SIGN & CTDbl(TJXDedStairArea2)
                ' Example: len 4000, no pole, WallHeight 3000, board 100 and no openings or
                ' crossings gives 4000 × 2900 / 1000 / 1000 = 11.6.
                calcResult.result = (CLng(len + deducLen) * CLng(WallHeight - boardotherPly) - DoorBaywindowArea - totalCrossQQArea - totalCrossTJXArea) / 1000 / 1000 - TJXDedStairArea2
            End If

        End If

        ' Runs for both the general and the rectangular result, using the collection that was
        ' passed to GetDECSubArea.
        GetDedectionsCheckContent(curEle, deducRulerList, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


    ''' <summary>
    ''' 计算墙立面：门头+左立面+右立面
    ''' </summary>
    Private Sub CalcNqmMcdSideArea(decSolid As Solid, face As Face,
                                    doorParam As Collection, windowsPapram As Collection, mlcParam As Collection, isRect As Boolean,
                                    arrRule As ArrayList,
                                    dicMCDSideSubLen As Dictionary(Of Integer, Double),
                                    QM3DCheckIdClass As QM3DCheckIdClass,
                                    ByRef calcResult As CalcResult, countItem As String)
        Dim doorParamF, windowsPapramF, mlcParamF As String
        doorParamF = String.Empty
        windowsPapramF = String.Empty
        mlcParamF = String.Empty
        Dim formula As String = String.Empty
        ' Tile ids collected here are passed on only for rectangular faces, because the
        ' non-rectangular branch replaces this collection.
        Dim colDeductionsCheckId As New Collection
        Dim bolHandleQQ As Boolean = False

        ' decInterElem always carries colMCD and carries colQQ only under the tile rule; only
        ' GetWQMSubArea uses it, for non-rectangular faces.
        Dim decInterElem = New decInterElem
        decInterElem.ColInterMcd = colMCD
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("内墙面块料") Then
                bolHandleQQ = True
                For Each intQQ As Integer In QM3DCheckIdClass.colQQ
                    If Not colDeductionsCheckId.Contains(intQQ) Then
                        colDeductionsCheckId.Add(intQQ, intQQ.ToString)
                    End If
                Next
                decInterElem.ColInterQQ = colQQ
            End If
        End If

        Dim sideFLen As Double = 0
        calcResult.formula = ""
        calcResult.result = 0

        If doorParam IsNot Nothing Then
            ' Doors are read as groups of 7. Item 1 less item 3, halved, is the side width; item 2
            ' is the length it multiplies; item 5 goes to GetMcdLineFormula; item 7 is the key
            ' into dicMCDSideSubLen.
            For DoorIdex As Integer = 1 To doorParam.Count Step 7
                sideFLen = (doorParam.Item(DoorIdex) - doorParam.Item(DoorIdex + 2)) / 2
                ' When item 3 exceeds item 1 the side width counts as 0, so no negative strip is
                ' added.
                If sideFLen < 0 Then
                    sideFLen = 0
                End If
                Dim intIndex As Integer = doorParam.Item(DoorIdex + 6)
                Dim subSideQQLen As Double = 0
                ' A tile length is taken off only under the tile rule and only for keys present in
                ' dicMCDSideSubLen; otherwise nothing is taken off.
                If bolHandleQQ AndAlso dicMCDSideSubLen.ContainsKey(intIndex) Then
                    subSideQQLen = dicMCDSideSubLen(intIndex)
                End If

                doorParamF += GetMcdLineFormula(doorParam.Item(DoorIdex + 4) / 1000) & PunctuationMark.LEFT_BRACKETS &
                    CTDbl(CInt(doorParam.Item(DoorIdex + 1)) / 1000) & PunctuationMark.SUB_SIGN & CTDbl(subSideQQLen / 1000) & PunctuationMark.RIGHT_BRACKETS &
                                PunctuationMark.MUTI_SIGN & CTDbl(CInt(sideFLen) / 1000) & PunctuationMark.PLUS_SIGN
                ' Example: items 240 and 100 give a side width of 70; with item 2 = 2100 and a
                ' tile length of 300 this adds 0.07 × 1800 / 1000 = 0.126.
                calcResult.result += (CInt(sideFLen) / 1000) * (CInt(doorParam.Item(DoorIdex + 1)) - subSideQQLen) / 1000
            Next
        End If

        If windowsPapram IsNot Nothing Then
            ' Windows are read as groups of 6, with the key at item 6 and item 5 taken off item 2.
            For windowsIdex As Integer = 1 To windowsPapram.Count Step 6
                sideFLen = (windowsPapram.Item(windowsIdex) - windowsPapram.Item(windowsIdex + 2)) / 2
                If sideFLen < 0 Then
                    sideFLen = 0
                End If
                Dim intIndex As Integer = windowsPapram.Item(windowsIdex + 5)
                Dim subSideQQLen As Double = 0
                If bolHandleQQ AndAlso dicMCDSideSubLen.ContainsKey(intIndex) Then
                    subSideQQLen = dicMCDSideSubLen(intIndex)
                End If
                windowsPapramF += PunctuationMark.PLUS_SIGN & PunctuationMark.LEFT_BRACKETS & CTDbl(CInt(windowsPapram.Item(windowsIdex + 1)) / 1000) & PunctuationMark.SUB_SIGN &
                    CTDbl(CInt(windowsPapram.Item(windowsIdex + 4)) / 1000) & PunctuationMark.SUB_SIGN & CTDbl(subSideQQLen / 1000) & PunctuationMark.RIGHT_BRACKETS & PunctuationMark.MUTI_SIGN &
                                CTDbl(CInt(sideFLen) / 1000) & PunctuationMark.PLUS_SIGN
                ' The side is multiplied by item 1 less item 4 and less the tile length. For
                ' example, 0.07 × (1500 − 900) / 1000 = 0.042 m².
                calcResult.result += (CInt(sideFLen) / 1000) * (CInt(windowsPapram.Item(windowsIdex + 1)) / 1000 - CInt(windowsPapram.Item(windowsIdex + 4)) / 1000 - subSideQQLen / 1000)
            Next
        End If

        If mlcParam IsNot Nothing Then
            ' Openings are read as groups of 4: item 1 less item 2, halved, is the side width,
            ' item 3 is the length and item 4 is the key.
            For mlcIdex As Integer = 1 To mlcParam.Count Step 4
                sideFLen = (mlcParam.Item(mlcIdex) - mlcParam.Item(mlcIdex + 1)) / 2
                If sideFLen < 0 Then
                    sideFLen = 0
                End If
                Dim intIndex As Integer = mlcParam.Item(mlcIdex + 3)
                Dim subSideQQLen As Double = 0
                If bolHandleQQ AndAlso dicMCDSideSubLen.ContainsKey(intIndex) Then
                    subSideQQLen = dicMCDSideSubLen(intIndex)
                End If
                mlcParamF += PunctuationMark.PLUS_SIGN & GetMcdLineFormula(mlcParam.Item(mlcIdex + 2) / 1000) & PunctuationMark.SUB_SIGN & CTDbl(subSideQQLen / 1000) &
                            PunctuationMark.RIGHT_BRACKETS & PunctuationMark.MUTI_SIGN & CTDbl(CInt(sideFLen) / 1000) & PunctuationMark.PLUS_SIGN
                ' The result uses sideFLen as it is, while the formula shows it rounded with CInt.
                calcResult.result += ((mlcParam.Item(mlcIdex + 2) / 1000 - subSideQQLen / 1000) * sideFLen / 1000)
            Next
        End If

        If windowsPapramF.Length > 0 Then
            ' Every term ends with a plus sign, and window and opening terms also start with one.
            ' Those are cut off and the group is put in brackets, preceded by a plus sign.
            windowsPapramF = PunctuationMark.PLUS_SIGN & PunctuationMark.LEFT_BRACKETS & windowsPapramF.Substring(1, windowsPapramF.Length - 2) & PunctuationMark.RIGHT_BRACKETS
        End If

        If doorParamF.Length > 0 Then
            ' Door terms have no leading plus sign, so only the trailing one is cut before
            ' bracketing.
            doorParamF = PunctuationMark.PLUS_SIGN & PunctuationMark.LEFT_BRACKETS & doorParamF.Substring(0, doorParamF.Length - 1) & PunctuationMark.RIGHT_BRACKETS
        End If

        If mlcParamF.Length > 0 Then
            mlcParamF = PunctuationMark.PLUS_SIGN & PunctuationMark.LEFT_BRACKETS & mlcParamF.Substring(1, mlcParamF.Length - 2) & PunctuationMark.RIGHT_BRACKETS
        End If

        ' Groups are joined in the order windows, doors, openings; each begins with a plus sign,
        ' and the first one is removed below.
        formula = windowsPapramF & doorParamF & mlcParamF

        calcResult.formula = formula
        If calcResult.formula.Length > 0 AndAlso calcResult.formula.Substring(0, 1) = PunctuationMark.PLUS_SIGN Then
            calcResult.formula = calcResult.formula.Substring(1, calcResult.formula.Length - 1)
        End If

        ' Non-rectangular faces discard the strip sum and formula built above.
        If Not isRect Then
            '不可去除
            calcResult.formula = ""
            calcResult.result = 0
        End If

        If Not isRect Then
            ' The tile ids are dropped, so only what GetWQMSubArea places in this new collection
            ' is checked.
            colDeductionsCheckId = New Collection
            Dim curtotalWallArea As Double = 0
            Dim curmaxPly As Double = 0
            ''墙面扣除前往找一个最大的板厚
            For Each elem As Object In colWallLB
                Dim ply As Double = 0
                ply = MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, elem)
                If ply > curmaxPly Then
                    curmaxPly = ply
                End If
            Next

            ' Both flags are False here. curtotalWallArea is read back after the call and divided
            ' by 1000 twice, while InterQQArea is subtracted as returned.
            Dim decArea = GetWQMSubArea(curEle, decSolid, face, CurGraphy, False, False, decInterElem, colDeductionsCheckId, countItem, curtotalWallArea, curmaxPly)
            calcResult.formula = PunctuationMark.LEFT_BRACKETS & CTDbl(curtotalWallArea / 1000 / 1000) & PunctuationMark.SUB_SIGN & CTDbl(decArea.InterQQArea)
            calcResult.result = (curtotalWallArea / 1000 / 1000 - decArea.InterQQArea)
        End If

        ' Receives the tile ids for rectangular faces, or the fresh collection for the others.
        GetDedectionsCheckContent(curEle, colDeductionsCheckId, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
End Class
