' Computes a room's wall-surface area figures for decoration items. Each method checks for rule
' keys in an ArrayList to pick which precomputed deductions apply, then writes a readable formula
' string and a numeric value. Deduction amounts, expression fragments and 3D check-id collections
' all arrive from the caller. These methods only choose among them, subtract them from the gross
' area, and divide by 1000 per length dimension for display. The ids of every deducted component
' go into one deduplicated Collection, which is passed to GetDedectionsCheckContent with curEle
' and CurType, so the check content matches the deductions used. CalcLdmArea1 and CalcFsQjArea add
' a wall-skirt term per LDMQJParam, while CalcLdmHttVol returns its figures through ByRef result
' and formula.
Imports CptLib
Imports CommonLib.OPM_Module
Imports ComponentLib
Imports ElevationLib
Imports BaseControlLib
Imports CommonLib
Imports CommonLib.Model.SE_Model
Imports CadLib
Imports GraphicsMathLib
Imports ElevationLib.MemoryProperDataClass

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 计算立面面积
    ''' </summary>
    ''' <param name="qjParam">墙裙参数</param>
    ''' <param name="FSHeightCondition">防水高度条件</param>
    ''' <param name="area">面积</param>
    ''' <param name="arrRule">规则列表</param>
    ''' <param name="ldmHole">墙面洞口</param>
    ''' <param name="subArea">洞口所占面积</param>
    ''' <param name="holeFormula">洞面积表达式</param>
    ''' <param name="roomArea">房间所占面积</param>
    ''' <param name="roomFormula">房间面积表达式</param>
    ''' <param name="poleArea">柱体所占面积</param>
    ''' <param name="poleFormula">柱体面积表达式</param>
    Private Sub CalcLdmArea1(qjParam As Collection, FSHeightCondition As Double, area As Double, length As Double, width As Double, xs As Double, arrRule As ArrayList, arrRule1 As ArrayList, ldmHole As Collection, subArea As Double, holeFormula As String,
                             roomArea As Double, roomFormula As String, poleArea As Double, poleFormula As String, colPole3DCheckId As Collection,
                             doorArea As Double, colMCDBC3DCheckId As Collection, jsjArea As Double, colJSJ3DCheckId As Collection, sbjcArea As Double, colsbjc3DCheckId As Collection,
                             trenchArea As Double, colTrench3DCheckId As Collection, jbqArea As Double, tqArea As Double, colJBQ3DCheckId As Collection, mcCondition As Double, ByRef calcResult As CptLib.CalcResult, countItem As String)
        ' Every local deduction starts at zero, so when a rule key is absent that deduction drops
        ' out of both the formula and the result instead of taking the caller's value.
        Dim calcPoleArea As Double = 0
        Dim calcHoleArea As Double = 0
        Dim holeExp As String = String.Empty
        Dim calcRoomArea As Double = 0
        Dim roomExp As String = String.Empty
        Dim calcHoleData As Collection = Nothing
        Dim poleExp As String = String.Empty
        Dim bDimensPole As Boolean = False
        Dim bDimensMCDBC As Boolean = False
        Dim dimensTiyie As Boolean = False
        Dim doorAreaCalc As Double = 0
        Dim jsjAreaCalc As Double = 0
        Dim sbjcAreaCalc As Double = 0
        Dim trechAreaCalc As Double = 0
        Dim jbqAreaCalc As Double = 0
        Dim tqAreaCalc As Double = 0

        ' Ids of deducted components are keyed by their string form. Every Add below first checks
        ' Contains on that same key, so an id found in several component groups is stored once
        ' instead of raising a duplicate-key error.
        Dim Dedections3DCheckId As New Collection
        ''计算删除构件
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            Dim dataTwall As Collection = Nothing
            Dim dataQwall As Collection = Nothing
            Dim dataTQW As Collection = Nothing


            ' Hole data reaches GetLDMAreaFormula only when this key is present; otherwise Nothing
            ' is passed.
            If arrRule.Contains(s3) Then
                calcHoleData = ldmHole
                calcHoleArea = subArea
                holeExp = holeFormula
            End If

            If arrRule.Contains(s4) Then
                calcPoleArea = poleArea
                poleExp = poleFormula

                ' Each id collection is enumerated only when its rule key is present. A For Each
                ' over Nothing throws, so the caller must supply a collection for every enabled
                ' key.
                For Each checkId As Integer In colPole3DCheckId
                    If Not Dedections3DCheckId.Contains(checkId) Then
                        Dedections3DCheckId.Add(checkId, checkId.ToString())
                    End If
                Next
            End If

            ' arrRule1 deducts nothing here. It only switches on the per-skirt column side,
            ' door/window and side-area terms used in the skirt loop.
            If Not arrRule1 Is Nothing AndAlso arrRule1.Count > 0 Then

                If arrRule1.Contains(s25) Then
                    bDimensMCDBC = True
                End If

                If arrRule1.Contains(s16) Then
                    bDimensPole = True
                End If

                If arrRule1.Contains(s36) Then
                    dimensTiyie = True
                End If
            End If

            If arrRule.Contains(s5) Then
                dataTwall = colTwall
                tqAreaCalc = tqArea                      ' 挑墙
            End If

            If arrRule.Contains(s6) Then
                dataQwall = colQwall
            End If

            If arrRule.Contains(s19) Then
                calcRoomArea = roomArea
                roomExp = roomFormula
            End If


            AddTwoCollection(dataTwall, dataQwall, dataTQW)


            ' Either key enables the door amount. It is later added back to the area, unlike every
            ' other deduction here.
            If arrRule.Contains(s28) OrElse arrRule.Contains(s34) Then
                doorAreaCalc = doorArea
                For Each checkId As Integer In colMCDBC3DCheckId
                    If Not Dedections3DCheckId.Contains(checkId) Then
                        Dedections3DCheckId.Add(checkId, checkId.ToString())
                    End If
                Next
            End If


            If arrRule.Contains(s22) Then
                jsjAreaCalc = jsjArea
                For Each checkId As Integer In colJSJ3DCheckId
                    If Not Dedections3DCheckId.Contains(checkId) Then
                        Dedections3DCheckId.Add(checkId, checkId.ToString())
                    End If
                Next
            End If

            If arrRule.Contains(s39) Then '设备基础
                sbjcAreaCalc = sbjcArea
                For Each checkId As Integer In colsbjc3DCheckId
                    If Not Dedections3DCheckId.Contains(checkId) Then
                        Dedections3DCheckId.Add(checkId, checkId.ToString())
                    End If
                Next
            End If

            If arrRule.Contains(s23) Then '地沟
                trechAreaCalc = trenchArea
                For Each checkId As Integer In colTrench3DCheckId
                    If Not Dedections3DCheckId.Contains(checkId) Then
                        Dedections3DCheckId.Add(checkId, checkId.ToString())
                    End If
                Next
            End If

            If arrRule.Contains(s35) Then
                jbqAreaCalc = jbqArea
                For Each checkId As Integer In colJBQ3DCheckId
                    If Not Dedections3DCheckId.Contains(checkId) Then
                        Dedections3DCheckId.Add(checkId, checkId.ToString())
                    End If
                Next
            End If

        End If



        '洞面积表达式
        Dim strLDM As String = ""

        ' mcCondition is multiplied by 1000*1000 to match the unscaled units of area, length and
        ' width. strLDM then leads the formula text.
        GetLDMAreaFormula(calcHoleData, length, width, area, strLDM, mcCondition * 1000 * 1000)

        ' A coefficient within 0.00001 of 1 counts as exactly 1: the s40 prefix is used and no
        ' multiplier is shown. Otherwise s47 is used and "*" plus CTDbl(xs) is appended. Either
        ' way the formula is overwritten, discarding earlier text in calcResult.
        If Math.Abs(xs - 1) < 0.00001 Then
            calcResult.formula = s40 & strLDM & holeExp & roomExp & poleExp &
                s41 & CTDbl(jsjAreaCalc / 1000 / 1000) &
                s42 & CTDbl(doorAreaCalc / 1000 / 1000) &
                 s43 & CTDbl(sbjcAreaCalc / 1000 / 1000) &
                 s44 & CTDbl(trechAreaCalc / 1000 / 1000) &
                s45 & CTDbl(jbqAreaCalc / 1000 / 1000) &
                s46 & CTDbl(tqAreaCalc / 1000 / 1000)
        Else
            calcResult.formula = s47 & strLDM & holeExp & roomExp & poleExp &
                 s41 & CTDbl(jsjAreaCalc / 1000 / 1000) &
                s42 & CTDbl(doorAreaCalc / 1000 / 1000) &
                 s43 & CTDbl(sbjcAreaCalc / 1000 / 1000) &
                 s44 & CTDbl(trechAreaCalc / 1000 / 1000) &
                s45 & CTDbl(jbqAreaCalc / 1000 / 1000) &
                s46 & CTDbl(tqAreaCalc / 1000 / 1000) & "*" & CTDbl(xs)
        End If
        ''墙裙面积
        If Not qjParam Is Nothing AndAlso qjParam.Count > 0 Then
            ' Each skirt adds (len + column side - opening length) * height, less the opening
            ' area, plus the side area. E.g. len 3000, side 200, opening length 900, height 1200
            ' and opening area 180000 give 2300*1200/1e6 - 0.18 = 2.58, before mcdSideArea.
            For Each qj As LDMQJParam In qjParam
                Dim calcColumnSideLen As Double = 0
                ' Column side lengths and their check ids count only when arrRule1 held s16;
                ' door/window lengths and areas likewise need s25.
                If bDimensPole Then
                    calcColumnSideLen = qj.columnSideLen

                    For Each checkId As Integer In qj.colPole3DCheckId
                        If Not Dedections3DCheckId.Contains(checkId) Then
                            Dedections3DCheckId.Add(checkId, checkId.ToString())
                        End If
                    Next
                End If
                Dim calcMCDLen As Double = 0
                Dim calcMCDArea As Double = 0
                If bDimensMCDBC Then
                    calcMCDLen = qj.mcdLen
                    calcMCDArea = qj.mcdArea

                    For Each checkId As Integer In qj.colMCD3DCheckId
                        If Not Dedections3DCheckId.Contains(checkId) Then
                            Dedections3DCheckId.Add(checkId, checkId.ToString())
                        End If
                    Next
                End If

                ' Without s36 the side text stays s37 and mcdSideArea keeps its default of 0, so
                ' the side term adds nothing.
                Dim mcdSideFormula = s37
                Dim mcdSideArea As Double
                If dimensTiyie Then
                    mcdSideFormula = qj.mcdSideFormula
                    mcdSideArea = qj.mcdSideArea
                End If
                ' fsHeight is a member value, not a skirt property, so this test admits either
                ' every skirt with positive height or none of them. It compares fsHeight divided
                ' by 1000 with FSHeightCondition.
                If qj.height > 0 _
                    AndAlso (fsHeight / 1000 <= FSHeightCondition) Then

                    calcResult.formula += s50 & CTDbl(qj.len / 1000) & s2 &
                        CTDbl(calcColumnSideLen / 1000) & s48 & CTDbl(calcMCDLen / 1000) & s49 & CTDbl(qj.height / 1000) & s51 & mcdSideFormula &
                        s52 & CTDbl(calcMCDArea / 1000 / 1000)
                    ' mcdSideArea is added without scaling, and skirt terms are not multiplied by
                    ' xs, unlike the wall area below. The value accumulates onto whatever
                    ' calcResult.result already holds.
                    calcResult.result += ((qj.len + calcColumnSideLen - calcMCDLen) * qj.height / 1000 / 1000 - calcMCDArea / 1000 / 1000 + mcdSideArea)
                End If
            Next
        End If


        ' This is the net wall area. Every selected deduction is subtracted except doorAreaCalc,
        ' which is added. The sum is scaled by xs and divided by 1000*1000: e.g. area 12,000,000
        ' less a 2,000,000 hole with xs 1 adds 10.
        calcResult.result += (area - calcHoleArea - calcRoomArea - calcPoleArea - tqAreaCalc - jsjAreaCalc + doorAreaCalc - sbjcAreaCalc - trechAreaCalc - jbqAreaCalc) * xs / 1000 / 1000
        ' This runs after all deductions and skirts have registered their ids, so the check
        ' content covers every component removed.
        GetDedectionsCheckContent(Me.curEle, Dedections3DCheckId, CurType, countItem, calcResult)

    End Sub


    ''' <summary>
    ''' Computes only the wall-skirt area, with no gross wall area or hole deduction. Unlike
    ''' CalcLdmArea1, the s25, s16 and s36 switches are read from arrRule itself, and each skirt
    ''' counts whenever its height is positive, with no height-condition test.
    ''' </summary>
    Private Sub CalcFsQjArea(ldmHole As Collection, qjParam As Collection, colMaxQJ As Collection, arrRule As ArrayList, FSHeightCondition As Double, ByRef calcResult As CptLib.CalcResult, countItem As String)
        Dim bDimensPole As Boolean = False
        Dim bDimensMCDBC As Boolean = False
        Dim dataKPole As Collection = Nothing
        Dim dataQPole As Collection = Nothing
        Dim dataPole As Collection = Nothing
        Dim dataGPole As Collection = Nothing
        Dim dataPoleG As Collection = Nothing
        Dim dataTwall As Collection = Nothing
        Dim dataQwall As Collection = Nothing
        Dim dataTQW As Collection = Nothing

        Dim dimensTiyie As Boolean = False

        ' Deduplicated by string key, as in CalcLdmArea1, and filled only from the skirts' column
        ' and door/window ids.
        Dim Dedections3DCheckId As New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(s29) Then
                dataKPole = colKPole
            End If

            If arrRule.Contains(s30) Then
                dataQPole = colQPole
            End If

            If arrRule.Contains(s31) Then
                dataGPole = colGPole
            End If

            AddTwoCollection(dataKPole, dataQPole, dataPole)
            AddTwoCollection(dataPole, dataGPole, dataPoleG)

            If arrRule.Contains(s5) Then
                dataTwall = colTwall
            End If

            If arrRule.Contains(s6) Then
                dataQwall = colQwall
            End If


            AddTwoCollection(dataTwall, dataQwall, dataTQW)

            If arrRule.Contains(s25) Then
                bDimensMCDBC = True
            End If

            If arrRule.Contains(s16) Then
                bDimensPole = True
            End If

            If arrRule.Contains(s36) Then
                dimensTiyie = True
            End If

        End If

        '墙裙面积
        If Not qjParam Is Nothing AndAlso qjParam.Count > 0 Then
            ' Same per-skirt term as in CalcLdmArea1, but under the s54 prefix. Nothing here
            ' resets calcResult, so both formula and result append to what the caller left there.
            For Each qj As LDMQJParam In qjParam
                Dim calcColumnSideLen As Double = 0
                If bDimensPole Then
                    calcColumnSideLen = qj.columnSideLen

                    For Each checkId As Integer In qj.colPole3DCheckId
                        If Not Dedections3DCheckId.Contains(checkId) Then
                            Dedections3DCheckId.Add(checkId, checkId.ToString())
                        End If
                    Next
                End If
                Dim calcMCDLen As Double = 0
                Dim calcMCDArea As Double = 0
                If bDimensMCDBC Then
                    calcMCDLen = qj.mcdLen
                    calcMCDArea = qj.mcdArea

                    For Each checkId As Integer In qj.colMCD3DCheckId
                        If Not Dedections3DCheckId.Contains(checkId) Then
                            Dedections3DCheckId.Add(checkId, checkId.ToString())
                        End If
                    Next
                End If

                Dim mcdSideFormula = s37
                Dim mcdSideArea As Double
                If dimensTiyie Then
                    mcdSideFormula = qj.mcdSideFormula
                    mcdSideArea = qj.mcdSideArea
                End If
                If qj.height > 0 Then

                    calcResult.formula += s54 & CTDbl(qj.len / 1000) & s2 &
                        CTDbl(calcColumnSideLen / 1000) & s48 & CTDbl(calcMCDLen / 1000) & s49 & CTDbl(qj.height / 1000) & s51 & mcdSideFormula &
                        s52 & CTDbl(calcMCDArea / 1000 / 1000)
                    calcResult.result += ((qj.len + calcColumnSideLen - calcMCDLen) * qj.height / 1000 / 1000 - calcMCDArea / 1000 / 1000 + mcdSideArea)
                End If

            Next
            '删除末尾+
            If Not calcResult.formula Is Nothing AndAlso
                calcResult.formula.Length > 0 AndAlso
                calcResult.formula.EndsWith(s53) Then
                ' Removes exactly one character, the formula's last, and only after every skirt
                ' has been appended.
                calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
            End If
            ' Check content and side-face content are produced only when at least one skirt was
            ' supplied; with an empty qjParam, calcResult is left untouched.
            GetDedectionsCheckContent(Me.curEle, Dedections3DCheckId, CurType, countItem, calcResult)
            GetSideFaceCheckContent(colMaxQJ, calcResult)
        End If

    End Sub


    ''' <summary>
    ''' Selects deductions the same way as CalcLdmArea1, but has no skirts, no arrRule1 switches and
    ''' no coefficient. Formula and value go into the ByRef formula and result parameters, which are
    ''' overwritten; calcResult only receives the check content.
    ''' </summary>
    Private Sub CalcLdmHttVol(area As Double, length As Double, width As Double, xs As Double, arrRule As ArrayList, ldmHole As Collection, subArea As Double, holeFormula As String,
                              roomArea As Double, roomFormula As String, poleArea As Double, poleFormula As String, colPole3DCheckId As Collection,
                              doorArea As Double, colMCDBC3DCheckId As Collection, jsjArea As Double, colJSJ3DCheckId As Collection, SBJCArea As Double, colsbjc3DCheckId As Collection,
                              trenchArea As Double, colTrench3DCheckId As Collection, jbqArea As Double, tqArea As Double, colJBQ3DCheckId As Collection,
                              MCCondition As Double, ByRef calcResult As CptLib.CalcResult, ByRef result As Double, ByRef formula As String, countItem As String)
        Dim calcPoleArea As Double = 0
        Dim calcHoleArea As Double = 0
        Dim holeExp As String = String.Empty
        Dim poleExp As String = String.Empty
        Dim calcRoomArea As Double = 0
        Dim roomExp As String = String.Empty
        Dim calcJsjArea As Double = 0
        Dim calcSBJCArea As Double = 0
        Dim calcTrencharea As Double = 0
        Dim calcjbqArea As Double = 0
        Dim calcTqArea As Double = 0

        ' Deduplicated by string key, as in the other methods, so an id shared between component
        ' groups is recorded once.
        Dim Dedections3DCheckId As New Collection
        Dim calcHoleData As Collection = Nothing
        ''计算删除构件
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            Dim dataTwall As Collection = Nothing
            Dim dataQwall As Collection = Nothing
            Dim dataTQW As Collection = Nothing

            If arrRule.Contains(s3) Then
                calcHoleData = ldmHole
                calcHoleArea = subArea
                holeExp = holeFormula
            End If

            If arrRule.Contains(s4) Then
                calcPoleArea = poleArea
                poleExp = poleFormula

                For Each checkId As Integer In colPole3DCheckId
                    If Not Dedections3DCheckId.Contains(checkId) Then
                        Dedections3DCheckId.Add(checkId, checkId.ToString())
                    End If
                Next
            End If

            If arrRule.Contains(s5) Then
                dataTwall = colTwall
                calcTqArea = tqArea
            End If

            If arrRule.Contains(s19) Then
                calcRoomArea = roomArea
                roomExp = roomFormula
            End If


            If arrRule.Contains(s6) Then
                dataQwall = colQwall
            End If

            AddTwoCollection(dataTwall, dataQwall, dataTQW)


            ' Here the door/window key only records check ids: doorArea is neither added nor
            ' subtracted, and s34 is not consulted.
            If arrRule.Contains(s28) Then
                For Each checkId As Integer In colMCDBC3DCheckId
                    If Not Dedections3DCheckId.Contains(checkId) Then
                        Dedections3DCheckId.Add(checkId, checkId.ToString())
                    End If
                Next
            End If


            If arrRule.Contains(s22) Then
                calcJsjArea = jsjArea

                For Each checkId As Integer In colJSJ3DCheckId
                    If Not Dedections3DCheckId.Contains(checkId) Then
                        Dedections3DCheckId.Add(checkId, checkId.ToString())
                    End If
                Next
            End If

            If arrRule.Contains(s39) Then '设备基础
                calcSBJCArea = SBJCArea
                For Each checkId As Integer In colsbjc3DCheckId
                    If Not Dedections3DCheckId.Contains(checkId) Then
                        Dedections3DCheckId.Add(checkId, checkId.ToString())
                    End If
                Next
            End If

            If arrRule.Contains(s23) Then '地沟
                calcTrencharea = trenchArea
                For Each checkId As Integer In colTrench3DCheckId
                    If Not Dedections3DCheckId.Contains(checkId) Then
                        Dedections3DCheckId.Add(checkId, checkId.ToString())
                    End If
                Next
            End If

            If arrRule.Contains(s35) Then
                calcjbqArea = jbqArea
                For Each checkId As Integer In colJBQ3DCheckId
                    If Not Dedections3DCheckId.Contains(checkId) Then
                        Dedections3DCheckId.Add(checkId, checkId.ToString())
                    End If
                Next
            End If

        End If

        '洞面积表达式
        Dim strLDM As String = ""

        ' MCCondition is scaled by 1000*1000 exactly as in CalcLdmArea1 before building the
        ' gross-area text.
        GetLDMAreaFormula(calcHoleData, length, width, area, strLDM, MCCondition * 1000 * 1000)

        ' The term order differs from CalcLdmArea1: trench comes before the equipment-base amount,
        ' which uses the s55 label instead of s43.
        formula = s40 & strLDM & holeExp & roomExp & poleExp &
            s41 & CTDbl(calcJsjArea / 1000 / 1000) &
            s44 & CTDbl(calcTrencharea / 1000 / 1000) &
            s55 & CTDbl(calcSBJCArea / 1000 / 1000) &
            s45 & CTDbl(calcjbqArea / 1000 / 1000) &
            s46 & CTDbl(calcTqArea / 1000 / 1000)

        ' Every selected deduction is subtracted and the total is divided by 1000*1000. E.g. area
        ' 9,000,000 with a 1,500,000 column deduction gives 7.5.
        result = (area - calcHoleArea - calcRoomArea - calcPoleArea - calcJsjArea - calcTrencharea - calcSBJCArea - calcTqArea - calcjbqArea) / 1000 / 1000
        ' The check content uses the ids gathered above, so it matches the deductions in result.
        GetDedectionsCheckContent(Me.curEle, Dedections3DCheckId, CurType, countItem, calcResult)
    End Sub

End Class
