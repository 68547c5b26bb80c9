' Works out the quantity results for one stair element, for every class name listed under the
' current type, and hands them to the result routines. Geometry and settings come first: stair
' runs, landings, stairwell gaps, edge widths, the 13-field run parameter list and the run-bottom
' conditions. The loop then builds two CalcResult objects per class name and stores them in
' areaResult1 and areaResult2 under that name. The geometry values are read once before the loop
' and shared by all branches; k1 and k2 also carry values from one class name to the next. When
' isQDDERule is set, areaResult1 goes out in ZDYDE mode and areaResult2 in ZDYQD mode, and both
' feed the combined and enterprise results.
Imports Autodesk.Revit.DB
Imports CadLib
Imports ElevationLib

Partial Public Class StairClass
    Inherits BaseGraphy
#Region "楼梯计算"

#Region "通用楼梯计算函数"
    ''' <summary>
    ''' Nothing is returned. The method reads the instance state curEle, colWall, floorParam and
    ''' curValue, and the results leave only through the GetItemResult, GetQDResult and
    ''' GetEnterpriseResult calls at the end. It must therefore run after that state has been set
    ''' for the element.
    ''' </summary>
    Private Sub CalcStair1()
        ' User-defined stairs go entirely through CalcUserDefineStair. None of the geometry
        ' gathering or result storing below runs for them.
        If IsUserDefineStair(PubModule.m_doc, curEle) Then
            CalcUserDefineStair()
            Return
        End If

        ' These two collections are scratch space shared by every class name. They are passed only
        ' to CalcCountItemValue and GetFormulaResult, so whatever one branch leaves in them is
        ' still present when a later branch uses them.
        Dim areaResult As New Collection()
        Dim lenResult As New Collection()
        ' k1 and k2 are declared at method level, not per class name. The railing and landing
        ' branches overwrite them with configured values, and CalcStairArea3 and CalcStairSideArea
        ' receive whatever k1 holds at that point of the loop. Their results can therefore depend
        ' on the order of class names.
        Dim k1 As Integer = 0
        Dim k2 As Integer = 0

        ' These defaults are what AddTQDCharacteristic and AddTQDRemark receive if GetTQD leaves
        ' the four outputs unchanged.
        Dim gjxRule As Integer = -1
        Dim qtfljRule As Integer = -1
        Dim fsgj As String = String.Empty
        Dim qtfslx As String = ""
        GetTQD(curEle, "草图", gjxRule, qtfljRule, fsgj, qtfslx) 'edit 2015.1.17

        ' The flag is computed once from the string GetTQD returned. It is reused in the
        ' description and in every AddTQDRemark call below.
        Dim isMsStair As Boolean = IsMs(fsgj)

        Dim isLanding As Boolean = IsLandingStairs(curEle) '是否是带休息平台的楼梯

        Dim areaRunEqual As Boolean = False
        Dim isShowLinedWall As Boolean = False
        ' Besides its return value, IsStairsRunEqual sets areaRunEqual and isShowLinedWall.
        ' areaRunEqual zeroes TJ below and halves the stairwell width in the over-deduction
        ' branch. isShowLinedWall suppresses the stairwell-width and face-length additions
        ' whenever the first run's type field is 1.
        Dim isRunEqual As Boolean = IsStairsRunEqual(curEle, isLanding, areaRunEqual, isShowLinedWall) '楼梯梯段是否平行

        Dim dH As Double() = Nothing '标高数组
        Dim dZS As Double() = Nothing
        Dim fax As Double() = Nothing
        Dim pYS As Double() = Nothing

        Dim dGd As Double = 0
        Dim dGd2 As Double = 0
        ' One condition yields two values. dGd feeds the side that ends in itemRemark1 and dGd2
        ' the side that ends in itemRemark2. Where they differ, every formula branch below has to
        ' compute twice.
        Dim s_Gd As String = Lang(2413) '"梯井间距"
        GetConditionValue(s_Gd, dGd, dGd2)

        ' The arrays dH and dZS are passed in empty. Every later sum over them checks IsNot
        ' Nothing first, so an array left unset simply adds nothing. bHave_dH and bHave_dZS carry
        ' IsCalcStairwell's own answer for each gap value.
        Dim bHave_dH As Boolean = IsCalcStairwell(curEle, isLanding, dH, dGd)
        Dim bHave_dZS As Boolean = IsCalcStairwell(curEle, isLanding, dZS, dGd2)

        Dim tjzmj As Double = 0
        Dim polysm As Collection = Nothing
        Dim landingBlks As CadLib.GraphicsBlock = Nothing
        ' GetStairsRun also fills polysm and landingBlks. Those two values are passed straight on
        ' to IsRectangularLanding, so this call has to come first.
        Dim stairRuns As Collection = GetStairsRun(curEle, polysm, landingBlks)
        Dim runCount As Integer = 0
        If stairRuns IsNot Nothing Then
            ' Four entries per run. For example, 8 entries gives 2 runs. CInt rounds a half to the
            ' even integer, so 10 entries would give 2, and a Nothing result leaves runCount at 0.
            runCount = CInt(stairRuns.Count / 4) '梯段数量
        End If

        Dim rectHeight As Double() = Nothing
        Dim rectWidth As Double = 0
        Dim landjbs As Collection = Nothing
        ' This one call supplies most of the landing geometry used later: landjbs, rectHeight,
        ' fax, pYS, the value tjzmj subtracted from face lengths, and rectWidth, which serves as
        ' the stairwell width in the over-deduction and decoration branches.
        Dim bRectangular As Boolean = IsRectangularLanding(curEle, colWall, landingBlks, isLanding, landjbs, polysm, rectHeight, fax, pYS, tjzmj, rectWidth)
        Dim TJ As Double = 0
        Dim TJ2 As Double = 0
        Dim area As Double = 0
        Dim area2 As Double = 0

        Dim s_flfl As String = ""
        Dim s_flfl2 As String = ""

        ' Only one pair of outputs gets filled. Sketched stairs get area and s_flfl values per gap
        ' setting while TJ and TJ2 stay 0. Other stairs get the widths TJ and TJ2 while area,
        ' area2 and the s_flfl strings stay at their initial values.
        If IsSketchedStair(curEle) = True Then
            GetTJArea(curEle, area, s_flfl, dGd, bHave_dH) '边梁 + 扶手所占面积
            GetTJArea(curEle, area2, s_flfl2, dGd2, bHave_dZS) '边梁 + 扶手所占面积
        Else
            GetTJWidth(curEle, bRectangular, TJ, TJ2) ' 边梁 + 扶手宽度
        End If

        ' TJ is zeroed after GetTJWidth has run, so for equal-area runs every later "TJ ×
        ' runCount" term adds nothing. TJ2 is left as computed.
        If areaRunEqual Then
            TJ = 0
        End If

        Dim bGetDS As Boolean = False
        Dim dtbh As Double = 0
        Dim slwlength As Double = 0
        Dim runBtmMeasurement As Double = 0
        Dim qdRunBtmMeasurement As Double = 0
        Dim stairRunParam As New Collection
        ' runParams is a flat list with 13 entries per run; the loops below step through it by 13
        ' starting at 1. The same call sets bGetDS, dtbh and slwlength, and fills stairRunParam
        ' with integer ids that several branches copy into QDADDCol.
        Dim runParams As Collection = GetStairsRunParam(curEle, colWall, bGetDS, dtbh, slwlength, stairRunParam)
        Dim condi As String = Lang(2415) '"楼梯梯段底部与下层地面标高的高度"
        ' The condition text chooses the run-bottom value. The "底板厚度" text uses slwlength only
        ' when bGetDS is set, and otherwise leaves 0. A numeric text is used as written. The "无"
        ' text uses slwlength when bGetDS is set, else the fixed 300. Any other text gives 0, and
        ' a missing condition also leaves 0.
        If floorParam.calcCondition.Contains(condi) Then
            Dim value As String = DirectCast(floorParam.calcCondition(condi), CptLib.CalcCondition).value
            If value = Lang(2416) Then '"底板厚度"
                If bGetDS Then
                    runBtmMeasurement = slwlength
                End If
            ElseIf IsNumeric(value) Then
                runBtmMeasurement = CDbl(value)
            ElseIf value = Lang(2417) Then '"无"
                If bGetDS Then
                    runBtmMeasurement = slwlength
                Else
                    runBtmMeasurement = 300
                End If
            Else
                runBtmMeasurement = 0
            End If
        End If
        ' The same mapping is applied to the QD condition set. The two measurements can therefore
        ' differ, and the first three formula branches compare them before sharing one result.
        If floorParam.calcConditionQD.Contains(condi) Then
            Dim value As String = DirectCast(floorParam.calcConditionQD(condi), CptLib.CalcCondition).value
            If value = Lang(2416) Then '"底板厚度"
                If bGetDS Then
                    qdRunBtmMeasurement = slwlength
                End If
            ElseIf IsNumeric(value) Then
                qdRunBtmMeasurement = CDbl(value)
            ElseIf value = Lang(2417) Then '"无"
                If bGetDS Then
                    qdRunBtmMeasurement = slwlength
                Else
                    qdRunBtmMeasurement = 300
                End If
            Else
                qdRunBtmMeasurement = 0
            End If
        End If

        Dim stairRunParam1 As Collection = Nothing
        ' Only non-Stairs elements get this list. Its items 5 and 7 are read as alternating pairs
        ' of a GraphicsBlock and a number, and items 6 and 8 as sequences of GraphicsBlocks. For
        ' Revit Stairs elements it stays Nothing, and every branch takes its runParams path
        ' instead.
        If Not TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
            stairRunParam1 = GetStairsParam(PubModule.m_doc, curEle, colWall)
        End If

        ' The class names are the Select Case keys below and also the Collection keys in both
        ' result collections. A duplicate name would make the second Add with that key raise an
        ' ArgumentException.
        Dim stairDedectionNames As Collection _
                = GetClassnameCount(MemoryProperDataClass.CurType) '获取构件中所含有的扣减类别列表

        Dim areaResult1 As New Collection
        Dim areaResult2 As New Collection
        Dim qdType As String = MemoryProperDataClass.CurType
        Dim slab_Listing As String = String.Empty
        Dim strVolDescript As String = ""

        ' The description is fully built before the loop, through AddCharacteristic,
        ' AddTQDCharacteristic, the shape line and AddAnnotation. Every result created in the loop
        ' copies this finished string, so additions made after the loop would not reach the
        ' results.
        AddCharacteristic(curEle, strVolDescript) '获取特征描述
        AddTQDCharacteristic(gjxRule, qtfljRule, isMsStair, qtfslx, strVolDescript)
        If TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
            Dim s_str_flag As Boolean = True
            Dim stairElem As Autodesk.Revit.DB.Architecture.Stairs = curEle
            ' The shape counts as straight only if every path curve of every run is a Line. The
            ' first curve of another type ends both loops. A stair with no runs and no landings
            ' keeps the initial True.
            For Each runID As Autodesk.Revit.DB.ElementId In stairElem.GetStairsRuns()
                Dim stairRun As Autodesk.Revit.DB.Architecture.StairsRun = PubModule.m_doc.GetElement(runID)
                For Each pathCurve As Curve In stairRun.GetStairsPath()
                    If Not TypeOf pathCurve Is Autodesk.Revit.DB.Line Then
                        s_str_flag = False
                        Exit For
                    End If
                Next

                If Not s_str_flag Then
                    Exit For
                End If
            Next
            If s_str_flag Then
                ' Landings are checked only when all run paths were straight, because one curved
                ' run already settles the answer.
                For Each landingid As Autodesk.Revit.DB.ElementId In stairElem.GetStairsLandings()
                    Dim landing As Autodesk.Revit.DB.Architecture.StairsLanding = PubModule.m_doc.GetElement(landingid)

                    For Each pathCurve As Curve In landing.GetStairsPath()
                        If Not TypeOf pathCurve Is Autodesk.Revit.DB.Line Then
                            s_str_flag = False
                            Exit For
                        End If
                    Next

                    If Not s_str_flag Then
                        Exit For
                    End If
                Next
            End If

            ' The shape characteristic is added only for Revit Stairs elements. Other stair
            ' elements get no shape line in their description.
            If s_str_flag Then
                AddCharacteristic("楼梯段的投影线实体形状", "直线形", strVolDescript)
            Else
                AddCharacteristic("楼梯段的投影线实体形状", "弧线形", strVolDescript)
            End If

        End If

        '添加注释
        AddAnnotation(curEle, strVolDescript)

        ' Each class name produces its own pair of results. The Case text decides how they are
        ' computed and in what form they are stored: as one CalcResult, or as a Collection of
        ' results keyed by configured entries.
        For Each it As String In stairDedectionNames '每种构件类型
            ' Both results start from the same description and remark. Later steps decide whether
            ' they stay the same object, become a copy of each other, or are computed separately
            ' with different formulas and gaps.
            Dim itemRemark1 As New CptLib.CalcResult() With {.characteristic = strVolDescript, .remark = GetRemark(curEle, curValue.cptClass, it)}
            Dim itemRemark2 As New CptLib.CalcResult() With {.characteristic = strVolDescript, .remark = GetRemark(curEle, curValue.cptClass, it)}
            ' A fresh deduction-id collection for each class name. Ids added for one name
            ' therefore never reach GetStairDedectionsCheckContent calls made for another.
            Dim QDADDCol As Collection = New Collection

            Select Case it
                Case Lang(2352), Lang(2353)
                    AddTQDRemark(gjxRule, qtfljRule, isMsStair, qtfslx, itemRemark1, itemRemark2)
                    Dim zFormulas As ArrayList = Nothing
                    Dim fFormulas As ArrayList = Nothing
                    ' A single computation serves both sides only when a user rule is found, the
                    ' two gap values agree within PRECISION, and the two run-bottom measurements
                    ' also agree within PRECISION. Otherwise the second side uses the fFormulas,
                    ' dGd2, dZS, area2, s_flfl2 and the QD measurement.
                    If GetUserDefineRule(qdType, it, zFormulas, fFormulas) AndAlso Math.Abs(dGd - dGd2) < PRECISION AndAlso Math.Abs(runBtmMeasurement - qdRunBtmMeasurement) < PRECISION Then
                        CalcStairArea1(stairRunParam1, stairRuns, polysm, landjbs, zFormulas,
                                       dGd, itemRemark1, it, isLanding, isRunEqual,
                                       bRectangular, bHave_dH, areaRunEqual, rectHeight, dH, fax, pYS,
                                       runCount, TJ, TJ2, area, s_flfl, dtbh, runBtmMeasurement)
                        ' The same itemRemark1 object goes into both collections. A later change
                        ' to it through one collection is visible through the other.
                        areaResult1.Add(itemRemark1, it) '相同添加方量
                        areaResult2.Add(itemRemark1, it)
                    Else
                        ' The second call differs from the first only in its formulas, gap value,
                        ' stairwell flag and array, edge area and string, and run-bottom
                        ' measurement. rectHeight, fax, pYS, TJ and TJ2 are shared.
                        CalcStairArea1(stairRunParam1, stairRuns, polysm, landjbs, zFormulas,
                                       dGd, itemRemark1, it, isLanding, isRunEqual,
                                       bRectangular, bHave_dH, areaRunEqual, rectHeight, dH, fax, pYS,
                                       runCount, TJ, TJ2, area, s_flfl, dtbh, runBtmMeasurement)
                        CalcStairArea1(stairRunParam1, stairRuns, polysm, landjbs, fFormulas,
                                       dGd2, itemRemark2, it, isLanding, isRunEqual,
                                       bRectangular, bHave_dZS, areaRunEqual, rectHeight, dZS, fax, pYS,
                                       runCount, TJ, TJ2, area2, s_flfl2, dtbh, qdRunBtmMeasurement)
                        areaResult1.Add(itemRemark1, it)
                        areaResult2.Add(itemRemark2, it)
                    End If
                Case Lang(2354)
                    Dim areaResultTemp As New Collection
                    Dim areaResultTemp2 As New Collection
                    AddTQDRemark(gjxRule, qtfljRule, isMsStair, qtfslx, itemRemark1, itemRemark2)
                    Dim zFormulas As ArrayList = Nothing
                    Dim fFormulas As ArrayList = Nothing
                    If GetUserDefineRule(qdType, it, zFormulas, fFormulas) AndAlso Math.Abs(dGd - dGd2) < PRECISION AndAlso Math.Abs(runBtmMeasurement - qdRunBtmMeasurement) < PRECISION Then
                        CalcStairArea1(stairRunParam1, stairRuns, polysm, landjbs, zFormulas,
                                       dGd, itemRemark1, it, isLanding, isRunEqual,
                                       bRectangular, bHave_dH, areaRunEqual, rectHeight, dH, fax, pYS,
                                       runCount, TJ, TJ2, area, s_flfl, dtbh, runBtmMeasurement)
                        ' Copy gives itemRemark2 its own object, so GetXsPly can treat the two
                        ' sides separately even when they started equal.
                        itemRemark2 = itemRemark1.Copy()
                    Else
                        CalcStairArea1(stairRunParam1, stairRuns, polysm, landjbs, zFormulas,
                                       dGd, itemRemark1, it, isLanding, isRunEqual,
                                       bRectangular, bHave_dH, areaRunEqual, rectHeight, dH, fax, pYS,
                                       runCount, TJ, TJ2, area, s_flfl, dtbh, runBtmMeasurement)
                        CalcStairArea1(stairRunParam1, stairRuns, polysm, landjbs, fFormulas,
                                       dGd2, itemRemark2, it, isLanding, isRunEqual,
                                       bRectangular, bHave_dZS, areaRunEqual, rectHeight, dZS, fax, pYS,
                                       runCount, TJ, TJ2, area2, s_flfl2, dtbh, qdRunBtmMeasurement)
                    End If

                    ' GetXsPly is handed runParams and fills the two temporary collections. Note
                    ' the crossed storage: areaResultTemp2 goes to areaResult1 and areaResultTemp
                    ' to areaResult2.
                    GetXsPly(it, runParams, itemRemark1, itemRemark2, areaResultTemp, areaResultTemp2, strVolDescript)
                    areaResult1.Add(areaResultTemp2, it)
                    areaResult2.Add(areaResultTemp, it)
                Case Lang(32452)
                    AddTQDRemark(gjxRule, qtfljRule, isMsStair, qtfslx, itemRemark1, itemRemark2)
                    Dim zFormulas As ArrayList = Nothing
                    Dim fFormulas As ArrayList = Nothing
                    ' Unlike the cases above, this share test ignores the gap and run-bottom
                    ' comparisons. A user rule alone makes both sides use the zFormulas result.
                    If GetUserDefineRule(qdType, it, zFormulas, fFormulas) Then
                        CalcStairArea2(stairRunParam1, stairRuns, zFormulas, dGd, itemRemark1, it, isLanding, isRunEqual,
                                       bRectangular, bHave_dH, areaRunEqual, dH, fax, runCount, TJ, TJ2, area, s_flfl,
                                       dtbh, runBtmMeasurement)
                        areaResult1.Add(itemRemark1, it)
                        areaResult2.Add(itemRemark1, it)
                    Else
                        CalcStairArea2(stairRunParam1, stairRuns, zFormulas, dGd, itemRemark1, it, isLanding, isRunEqual,
                                       bRectangular, bHave_dH, areaRunEqual, dH, fax, runCount, TJ, TJ2, area, s_flfl,
                                       dtbh, runBtmMeasurement)
                        CalcStairArea2(stairRunParam1, stairRuns, fFormulas, dGd2, itemRemark2, it, isLanding, isRunEqual,
                                       bRectangular, bHave_dZS, areaRunEqual, dZS, fax, runCount, TJ, TJ2, area2, s_flfl2,
                                       dtbh, qdRunBtmMeasurement)
                        areaResult1.Add(itemRemark1, it)
                        areaResult2.Add(itemRemark2, it)
                    End If
                Case Lang(32464)
                    AddTQDRemark(gjxRule, qtfljRule, isMsStair, qtfslx, itemRemark1, itemRemark2)
                    Dim stairVolume As Double = 0
                    If TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
                        ' Revit Stairs elements report their volume through GetStairsVolume. For
                        ' any other element the geometric volume is multiplied by 0.3048 three
                        ' times, converting cubic feet to cubic metres. For example, 10 cubic feet
                        ' becomes about 0.283.
                        stairVolume = CDbl(GetStairsVolume(PubModule.m_doc, curEle))
                    Else
                        stairVolume = CalcGeometry3D.GetVolume(curEle) * 0.3048 * 0.3048 * 0.3048
                    End If
                    ' Without a user-defined rule this branch keeps the remark's initial formula
                    ' and result, and computes the volume without storing it.
                    If PubModule.IsUserDefineRule Then
                        itemRemark1.formula = Lang(32654) + CTDbl(stairVolume)
                        itemRemark1.result = stairVolume
                    End If
                    '获取扣减后的备注内容
                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                    areaResult1.Add(itemRemark1, it)
                    areaResult2.Add(itemRemark1, it)
                Case Lang(2355)
                    ' Inside this Case the name equals the Lang(2355) text, so the TQD remark is
                    ' added only when that text also equals the Lang(32670) text.
                    If it = Lang(32670) Then
                        AddTQDRemark(gjxRule, qtfljRule, isMsStair, qtfslx, itemRemark1, itemRemark2)
                    End If
                    Dim zFormulas As ArrayList = Nothing
                    Dim fFormulas As ArrayList = Nothing
                    ' This share test compares the gap values exactly, not within PRECISION, and
                    ' ignores the run-bottom measurements. Both calls receive k1 as it stands at
                    ' this point, which is 0 unless an earlier class name in the loop assigned it.
                    If GetUserDefineRule(qdType, it, zFormulas, fFormulas) AndAlso dGd = dGd2 Then
                        CalcStairArea3(stairRunParam1, stairRuns, zFormulas, dGd,
                                       itemRemark1, it, isLanding, isRunEqual, bRectangular,
                                       bHave_dH, areaRunEqual, rectHeight, dH, fax, pYS, runCount, TJ,
                                       TJ2, area, s_flfl, stairRunParam, runParams, k1)
                        areaResult1.Add(itemRemark1, it) '相同添加方量
                        areaResult2.Add(itemRemark1, it)
                    Else
                        CalcStairArea3(stairRunParam1, stairRuns, zFormulas, dGd,
                                       itemRemark1, it, isLanding, isRunEqual, bRectangular,
                                       bHave_dH, areaRunEqual, rectHeight, dH, fax, pYS, runCount, TJ,
                                       TJ2, area, s_flfl, stairRunParam, runParams, k1)
                        CalcStairArea3(stairRunParam1, stairRuns, fFormulas, dGd2,
                                       itemRemark2, it, isLanding, isRunEqual, bRectangular,
                                       bHave_dZS, areaRunEqual, rectHeight, dZS, fax, pYS, runCount, TJ,
                                       TJ2, area2, s_flfl2, stairRunParam, runParams, k1)
                        areaResult1.Add(itemRemark1, it)
                        areaResult2.Add(itemRemark2, it)
                    End If
                Case Lang(2356)
                    Dim zFormulas As ArrayList = Nothing
                    Dim fFormulas As ArrayList = Nothing
                    If GetUserDefineRule(qdType, it, zFormulas, fFormulas) AndAlso dGd = dGd2 Then
                        ' CalcStairArea4 takes fewer inputs than the other area routines: no
                        ' run-equality, rectangle or run-bottom flags. It takes the same share
                        ' test as the previous case.
                        CalcStairArea4(stairRunParam1, stairRuns, zFormulas, dGd, itemRemark1, it, isLanding, rectHeight, dH, fax, pYS,
                                       runCount, TJ, TJ2, area, s_flfl)
                        areaResult1.Add(itemRemark1, it)
                        areaResult2.Add(itemRemark1, it)
                    Else
                        CalcStairArea4(stairRunParam1, stairRuns, zFormulas, dGd, itemRemark1, it, isLanding, rectHeight, dH, fax, pYS,
                                       runCount, TJ, TJ2, area, s_flfl)
                        CalcStairArea4(stairRunParam1, stairRuns, fFormulas, dGd2, itemRemark2, it, isLanding, rectHeight, dZS, fax, pYS,
                                       runCount, TJ, TJ2, area2, s_flfl2)
                        areaResult1.Add(itemRemark1, it)
                        areaResult2.Add(itemRemark2, it)
                    End If
                Case Lang(2357) '直形楼梯定额
                    Dim qdksType As Collection = Nothing
                    Dim qdksValues As Collection = Nothing
                    Dim qdksAreaResult As Collection = Nothing
                    Dim qdksRemark As New Collection
                    Dim cqdksRemark As New Collection
                    ' Each id from stairRunParam is added once, keyed by its text. The Contains
                    ' check keeps a repeated id from raising an error on the keyed Add.
                    For Each dedectId As Integer In stairRunParam
                        If Not QDADDCol.Contains(CStr(dedectId)) Then
                            QDADDCol.Add(dedectId, dedectId.ToString())
                        End If
                    Next
                    ' Without a user-defined rule nothing is computed here, and two empty
                    ' collections are stored under the name.
                    If PubModule.IsUserDefineRule Then
                        k1 = 0
                        Dim qdksType1 As Collection = Nothing
                        Dim qdksValues1 As Collection = Nothing
                        ' The two output collections hold alternating entries: a numeric value at
                        ' each odd position and a key at the following even position. qdksValues1
                        ' drives itemRemark1 and ends in qdksRemark. qdksType1 drives itemRemark2
                        ' and ends in cqdksRemark.
                        GetItemAddValue(MemoryProperDataClass.CurType, it, Lang(32684), qdksType1, qdksValues1) '"计算栏杆扶手按照"
                        If qdksValues1.Count > 0 Then
                            Dim qdksLen As Integer = qdksValues1.Count
                            ' Each pair produces one stored result. k1 takes the pair's value, and
                            ' the formula and result are cleared so that nothing carries over from
                            ' the previous pair.
                            For kl As Integer = 1 To qdksLen Step 2
                                k1 = qdksValues1(kl)
                                itemRemark1.formula = ""
                                itemRemark1.result = 0
                                ' Non-Stairs elements use the GraphicsBlock pairs in
                                ' stairRunParam1 and three element parameters. Revit Stairs
                                ' elements use runParams. If a non-Stairs element has no
                                ' stairRunParam1, the pair is still stored, with an empty formula
                                ' and a zero result.
                                If Not TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
                                    If stairRunParam1 IsNot Nothing AndAlso stairRunParam1.Count > 0 Then
                                        Dim qdksLength1 As Double = 0
                                        Dim qdksWidth As Double = 0
                                        Dim qdksHight As Double = 0
                                        If curEle.Category IsNot Nothing AndAlso
                                           curEle.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_Stairs) Then
                                            ' The parameters are read only when the element's
                                            ' category is OST_Stairs; otherwise all three stay 0.
                                            ' The two doubles are multiplied by 304.8, converting
                                            ' feet to millimetres. The third is read as an integer
                                            ' count.
                                            qdksLength1 = curEle.Parameter(CType(-1007250, BuiltInParameter)).AsDouble() * 304.8
                                            qdksWidth = curEle.Parameter(CType(-1007206, BuiltInParameter)).AsDouble() * 304.8
                                            qdksHight = curEle.Parameter(CType(-1007246, BuiltInParameter)).AsInteger()
                                        End If
                                        ' The count is used one lower, for example 10 becomes 9. A
                                        ' zero count stays 0, so the triangle term below vanishes.
                                        If qdksHight > 0 Then qdksHight = qdksHight - 1

                                        ' Each pair gives a sloped length from the block length
                                        ' and the paired height: sqrt(L² + h²), in metres, times
                                        ' k1/1000. For example, L = 3000, h = 1800 and k1 = 100
                                        ' give sqrt(9 + 3.24) = 3.4986, times 0.1 = 0.34986.
                                        Dim f_kb_collect As Collection = stairRunParam1(5)
                                        If f_kb_collect IsNot Nothing AndAlso f_kb_collect.Count > 0 Then
                                            For k As Integer = 1 To f_kb_collect.Count Step 2
                                                itemRemark1.formula +=
                                                    Lang(2240) + CTDbl(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000) + Lang(2730) +
                                                    CTDbl(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000) + Lang(2731) +
                                                    CTDbl(f_kb_collect(k + 1) / 1000) + Lang(2730) +
                                                    CTDbl(f_kb_collect(k + 1) / 1000) + Lang(2750) +
                                                    CTDbl(k1 / 1000) + Lang(2731)
                                                itemRemark1.result +=
                                                    Math.Sqrt(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000 *
                                                              DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000 +
                                                              f_kb_collect(k + 1) / 1000 * f_kb_collect(k + 1) / 1000) * k1 / 1000
                                            Next
                                        End If
                                        ' Trimming one character removes the trailing separator
                                        ' only if the Lang(2731) text is a single character. The
                                        ' same rule holds for every trim of this kind below.
                                        If itemRemark1.formula IsNot Nothing AndAlso itemRemark1.formula.EndsWith(Lang(2731)) Then
                                            itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                                        End If
                                        ' The triangle term length/1000 × width/1000 / 2 × count
                                        ' is appended after the separator. For example, 300 mm,
                                        ' 150 mm and a count of 10 (used as 9) give 0.3 × 0.15 / 2
                                        ' × 9 = 0.2025.
                                        itemRemark1.formula = itemRemark1.formula + Lang(2731) + CTDbl(qdksLength1 / 1000) + Lang(2730) + CTDbl(qdksWidth / 1000) + Lang(2791) + CTDbl(qdksHight)
                                        itemRemark1.result = itemRemark1.result + qdksLength1 / 1000 * qdksWidth / 1000 / 2 * qdksHight
                                    End If
                                    '获取扣减后的备注内容
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                                    ' The stored object is a copy. The next pair resets
                                    ' itemRemark1, and storing the object itself would let that
                                    ' reset change what was already stored. The pair's even entry
                                    ' becomes the key, so a duplicate key would raise an error.
                                    qdksRemark.Add(itemRemark1.Copy(), qdksValues1(kl + 1))
                                Else
                                    ' For a Revit Stairs element with no run data, Exit For ends
                                    ' the value loop, so none of the remaining pairs gets a stored
                                    ' result.
                                    If runParams Is Nothing OrElse runParams.Count = 0 Then Exit For
                                    If qdksType Is Nothing AndAlso qdksValues Is Nothing AndAlso qdksAreaResult Is Nothing Then
                                        ' Each 13-entry run block adds a term only when its field
                                        ' at offset 11 is non-zero; that field multiplies the
                                        ' whole term. The offset 12 and offset 1 fields form the
                                        ' sloped length. Offsets 2 and 3 give a triangle, and
                                        ' offset 4, less one, multiplies it.
                                        For l As Integer = 1 To runParams.Count Step 13
                                            If Not runParams(l + 11) = 0 Then
                                                itemRemark1.formula += Lang(32696) & CTDbl(runParams(l + 12) / 1000) & Lang(2730) &
                                                    CTDbl(runParams(l + 12) / 1000) & Lang(2731) &
                                                    CTDbl(runParams(l + 1) / 1000) & Lang(2730) &
                                                    CTDbl(runParams(l + 1) / 1000) & Lang(2750) & CTDbl(k1 / 1000) & Lang(2731) &
                                                    CTDbl(runParams(l + 2) / 1000) & Lang(2730) & CTDbl(runParams(l + 3) / 1000) & Lang(2791) &
                                                    CTDbl(runParams(l + 4) - 1) & Lang(2750) &
                                                    CTDbl(runParams(l + 11)) & Lang(2731)
                                                ' Worked example: offsets 12 and 1 of 3000 and 1800
                                                ' with k1 = 100 give 3498.6 × 100 / 1,000,000 =
                                                ' 0.34986. Offsets 2, 3 and 4 of 300, 150 and 10
                                                ' give 300 × 150 / 2 × 9 / 1,000,000 = 0.2025. The
                                                ' sum 0.55236 times an offset-11 value of 2 gives
                                                ' 1.10472.
                                                itemRemark1.result += (Math.Sqrt(runParams(l + 12) * runParams(l + 12) + runParams(l + 1) * runParams(l + 1)) * k1 / 1000 / 1000 +
                                                                       runParams(l + 2) * runParams(l + 3) / 2 * (runParams(l + 4) - 1) / 1000 / 1000) *
                                                                       runParams(l + 11)
                                            End If
                                        Next
                                    Else
                                        CalcCountItemValue(qdksType, areaResult, lenResult)
                                        GetFormulaResult(qdksType, areaResult, lenResult, itemRemark1.formula, itemRemark1.result)
                                    End If
                                    ' This trim compares only the final character with the
                                    ' separator text, so it relies on the same single-character
                                    ' rule.
                                    If itemRemark1.formula IsNot Nothing AndAlso itemRemark1.formula.Length > 0 AndAlso itemRemark1.formula.Substring(itemRemark1.formula.Length - 1, 1) = Lang(2731) Then
                                        itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                                    End If
                                    ' Deduction content is added only after the formula is
                                    ' complete, so the remark reflects the final formula for this
                                    ' pair.
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                                    qdksRemark.Add(itemRemark1.Copy(), qdksValues1(kl + 1))
                                End If
                            Next
                        End If

                        ' The second list repeats the same computation with k2 and itemRemark2.
                        ' Its results go to cqdksRemark, keyed by the list's even entries.
                        If qdksType1.Count > 0 Then
                            Dim qdksLen1 As Integer = qdksType1.Count
                            For kl As Integer = 1 To qdksLen1 Step 2
                                k2 = qdksType1(kl)
                                itemRemark2.formula = ""
                                itemRemark2.result = 0
                                If Not TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
                                    If stairRunParam1 IsNot Nothing AndAlso stairRunParam1.Count > 0 Then
                                        Dim qdksLength2 As Double = 0
                                        Dim qdksWidth2 As Double = 0
                                        Dim qdksHight2 As Double = 0
                                        If curEle.Category IsNot Nothing AndAlso
                                           curEle.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_Stairs) Then
                                            qdksLength2 = curEle.Parameter(CType(-1007250, BuiltInParameter)).AsDouble() * 304.8
                                            qdksWidth2 = curEle.Parameter(CType(-1007206, BuiltInParameter)).AsDouble() * 304.8
                                            qdksHight2 = curEle.Parameter(CType(-1007246, BuiltInParameter)).AsInteger()
                                        End If
                                        If qdksHight2 > 0 Then qdksHight2 = qdksHight2 - 1

                                        Dim f_kb_collect1 As Collection = stairRunParam1(5)
                                        If f_kb_collect1 IsNot Nothing AndAlso f_kb_collect1.Count > 0 Then
                                            For k As Integer = 1 To f_kb_collect1.Count Step 2
                                                itemRemark2.formula +=
                                                    Lang(2240) + CTDbl(DirectCast(f_kb_collect1(k), CadLib.GraphicsBlock).CalcLen() / 1000) + Lang(2730) +
                                                    CTDbl(DirectCast(f_kb_collect1(k), CadLib.GraphicsBlock).CalcLen() / 1000) + Lang(2731) +
                                                    CTDbl(f_kb_collect1(k + 1) / 1000) + Lang(2730) +
                                                    CTDbl(f_kb_collect1(k + 1) / 1000) + Lang(2750) +
                                                    CTDbl(k2 / 1000) + Lang(2731)
                                                itemRemark2.result +=
                                                    Math.Sqrt(DirectCast(f_kb_collect1(k), CadLib.GraphicsBlock).CalcLen() / 1000 *
                                                              DirectCast(f_kb_collect1(k), CadLib.GraphicsBlock).CalcLen() / 1000 +
                                                              f_kb_collect1(k + 1) / 1000 * f_kb_collect1(k + 1) / 1000) * k2 / 1000
                                            Next
                                        End If
                                        If itemRemark2.formula IsNot Nothing AndAlso itemRemark2.formula.EndsWith(Lang(2731)) Then
                                            itemRemark2.formula = itemRemark2.formula.Substring(0, itemRemark2.formula.Length - 1)
                                        End If
                                        itemRemark2.formula = itemRemark2.formula + Lang(2731) + CTDbl(qdksLength2 / 1000) + Lang(2730) + CTDbl(qdksWidth2 / 1000) + Lang(2791) + CTDbl(qdksHight2)
                                        itemRemark2.result = itemRemark2.result + qdksLength2 / 1000 * qdksWidth2 / 1000 / 2 * qdksHight2
                                    End If
                                    '获取扣减后的备注内容
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark2)
                                    cqdksRemark.Add(itemRemark2.Copy(), qdksType1(kl + 1))
                                Else
                                    ' As in the first list, missing run data for a Revit Stairs
                                    ' element ends this loop without storing the current or any
                                    ' later pair.
                                    If runParams Is Nothing OrElse runParams.Count = 0 Then Exit For
                                    If qdksType Is Nothing AndAlso qdksValues Is Nothing AndAlso qdksAreaResult Is Nothing Then
                                        For l As Integer = 1 To runParams.Count Step 13
                                            If Not runParams(l + 11) = 0 Then
                                                itemRemark2.formula += Lang(32696) & CTDbl(runParams(l + 12) / 1000) & Lang(2730) &
                                                    CTDbl(runParams(l + 12) / 1000) & Lang(2731) &
                                                    CTDbl(runParams(l + 1) / 1000) & Lang(2730) &
                                                    CTDbl(runParams(l + 1) / 1000) & Lang(2750) & CTDbl(k2 / 1000) & Lang(2731) &
                                                    CTDbl(runParams(l + 2) / 1000) & Lang(2730) & CTDbl(runParams(l + 3) / 1000) & Lang(2791) &
                                                    CTDbl(runParams(l + 4) - 1) & Lang(2750) &
                                                    CTDbl(runParams(l + 11)) & Lang(2731)
                                                itemRemark2.result += (Math.Sqrt(runParams(l + 12) * runParams(l + 12) + runParams(l + 1) * runParams(l + 1)) * k2 / 1000 / 1000 +
                                                                       runParams(l + 2) * runParams(l + 3) / 2 * (runParams(l + 4) - 1) / 1000 / 1000) *
                                                                       runParams(l + 11)
                                            End If
                                        Next
                                    Else
                                        CalcCountItemValue(qdksType, areaResult, lenResult)
                                        GetFormulaResult(qdksType, areaResult, lenResult, itemRemark1.formula, itemRemark1.result)
                                    End If
                                    If itemRemark2.formula IsNot Nothing AndAlso itemRemark2.formula.Length > 0 AndAlso itemRemark2.formula.Substring(itemRemark2.formula.Length - 1, 1) = Lang(2731) Then
                                        itemRemark2.formula = itemRemark2.formula.Substring(0, itemRemark2.formula.Length - 1)
                                    End If
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark2)
                                    cqdksRemark.Add(itemRemark2.Copy(), qdksType1(kl + 1))
                                End If
                            Next
                        End If
                    End If
                    ' The assignment is crossed: the qdksType1 results go to areaResult1 and the
                    ' qdksValues1 results go to areaResult2.
                    areaResult1.Add(cqdksRemark, it)
                    areaResult2.Add(qdksRemark, it)
                Case Lang(2468), Lang(2678)
                    Dim qdksType As Collection = Nothing
                    Dim qdksValues As Collection = Nothing
                    Dim qdksAreaResult As Collection = Nothing
                    Dim areaResultTemp As New Collection
                    Dim areaResultTemp2 As New Collection
                    For Each dedectId As Integer In stairRunParam
                        If Not QDADDCol.Contains(CStr(dedectId)) Then
                            QDADDCol.Add(dedectId, dedectId.ToString())
                        End If
                    Next
                    ' For these two names only the sloped lengths are summed, with no k1 factor,
                    ' and one remark serves both sides. Without a user-defined rule nothing at all
                    ' is stored under the name.
                    If PubModule.IsUserDefineRule Then
                        If Not TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
                            If stairRunParam1 IsNot Nothing AndAlso stairRunParam1.Count > 0 Then
                                Dim qdksLength1 As Double = 0
                                Dim qdksWidth As Double = 0
                                Dim qdksHight As Double = 0
                                If curEle.Category IsNot Nothing AndAlso
                                   curEle.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_Stairs) Then
                                    qdksLength1 = curEle.Parameter(CType(-1007250, BuiltInParameter)).AsDouble() * 304.8
                                    qdksWidth = curEle.Parameter(CType(-1007206, BuiltInParameter)).AsDouble() * 304.8
                                    qdksHight = curEle.Parameter(CType(-1007246, BuiltInParameter)).AsInteger()
                                End If
                                If qdksHight > 0 Then qdksHight = qdksHight - 1

                                Dim f_kb_collect As Collection = stairRunParam1(5)
                                If f_kb_collect IsNot Nothing AndAlso f_kb_collect.Count > 0 Then
                                    ' Each GraphicsBlock pair adds sqrt(L² + h²) in metres. For
                                    ' example, 3000 and 1800 give 3.4986. The Lang(5344) text
                                    ' marks the term in the formula in place of a multiplier.
                                    For k As Integer = 1 To f_kb_collect.Count Step 2
                                        itemRemark1.formula +=
                                            Lang(2240) + CTDbl(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000) + Lang(2730) +
                                            CTDbl(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000) + Lang(2731) +
                                            CTDbl(f_kb_collect(k + 1) / 1000) + Lang(2730) +
                                            CTDbl(f_kb_collect(k + 1) / 1000) + Lang(5344) + Lang(2731)
                                        itemRemark1.result +=
                                            Math.Sqrt(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000 *
                                                      DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000 +
                                                      f_kb_collect(k + 1) / 1000 * f_kb_collect(k + 1) / 1000)
                                    Next
                                End If
                                If itemRemark1.formula IsNot Nothing AndAlso itemRemark1.formula.EndsWith(Lang(2731)) Then
                                    itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                                End If
                                itemRemark1.formula = itemRemark1.formula + Lang(2731) + CTDbl(qdksLength1 / 1000) + Lang(2730) + CTDbl(qdksWidth / 1000) + Lang(2791) + CTDbl(qdksHight)
                                ' The triangle term is added just as in the railing case, using
                                ' the same three element parameters and the count reduced by one.
                                itemRemark1.result = itemRemark1.result + qdksLength1 / 1000 * qdksWidth / 1000 / 2 * qdksHight
                            End If
                            '获取扣减后的备注内容
                            GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                            ' One object is stored on both sides, so the two results are the same
                            ' instance.
                            areaResult1.Add(itemRemark1, it)
                            areaResult2.Add(itemRemark1, it)
                        Else
                            ' This Continue For moves to the next class name. This class stores
                            ' nothing, later classes are still calculated, and the result step after
                            ' the loop still runs.
                            If runParams Is Nothing OrElse runParams.Count = 0 Then Continue For
                            If qdksType Is Nothing AndAlso qdksValues Is Nothing AndAlso qdksAreaResult Is Nothing Then
                                ' For each run with a non-zero offset-11 field, the sloped length
                                ' from offsets 12 and 1, in metres, is multiplied by that field.
                                ' For example, 3000 and 1800 with a field of 2 give 3.4986 × 2 =
                                ' 6.9972.
                                For l As Integer = 1 To runParams.Count Step 13
                                    If Not runParams(l + 11) = 0 Then
                                        itemRemark1.formula += Lang(2240) & CTDbl(runParams(l + 12) / 1000) & Lang(2730) &
                                            CTDbl(runParams(l + 12) / 1000) & Lang(2731) &
                                            CTDbl(runParams(l + 1) / 1000) & Lang(2730) &
                                            CTDbl(runParams(l + 1) / 1000) & Lang(2750) &
                                            CTDbl(runParams(l + 11)) & Lang(2731)
                                        itemRemark1.result += Math.Sqrt(runParams(l + 12) * runParams(l + 12) + runParams(l + 1) * runParams(l + 1)) / 1000 * runParams(l + 11)
                                    End If
                                Next
                            Else
                                CalcCountItemValue(qdksType, areaResult, lenResult)
                                GetFormulaResult(qdksType, areaResult, lenResult, itemRemark1.formula, itemRemark1.result)
                            End If
                            If itemRemark1.formula IsNot Nothing AndAlso itemRemark1.formula.Length > 0 AndAlso itemRemark1.formula.Substring(itemRemark1.formula.Length - 1, 1) = Lang(2731) Then
                                itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                            End If
                            GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                            areaResult1.Add(itemRemark1, it)
                            areaResult2.Add(itemRemark1, it)
                        End If
                    End If
                ' Landing-related lengths, one result per configured value. pjcbslValues drives
                ' itemRemark1 into pjcbsl, and pjcbslType drives itemRemark2 into pjcbsl1. Both k1
                ' and k2 are reset to 0 before these loops assign them.
                Case Lang(2657)
                    Dim pjcbsl As New Collection
                    Dim pjcbsl1 As New Collection
                    If PubModule.IsUserDefineRule Then
                        k1 = 0
                        k2 = 0
                        Dim pjcbslType As Collection = Nothing
                        Dim pjcbslValues As Collection = Nothing
                        GetItemAddValue(MemoryProperDataClass.CurType, it, Lang(32684), pjcbslType, pjcbslValues)
                        If pjcbslValues.Count > 0 Then
                            Dim qdksLen As Integer = pjcbslValues.Count
                            For kl As Integer = 1 To qdksLen Step 2
                                k1 = pjcbslValues(kl)
                                itemRemark1.formula = ""
                                itemRemark1.result = 0
                                If Not TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
                                    If stairRunParam1 IsNot Nothing AndAlso stairRunParam1.Count > 0 Then
                                        ' Item 6 of stairRunParam1 is a plain sequence of
                                        ' GraphicsBlocks. Each block's length in metres is
                                        ' multiplied by k1/1000. For example, a 2400 block with k1
                                        ' = 150 gives 2.4 × 0.15 = 0.36.
                                        Dim f_kb_collect As Collection = stairRunParam1(6)
                                        If f_kb_collect IsNot Nothing AndAlso f_kb_collect.Count > 0 Then
                                            For Each kb As CadLib.GraphicsBlock In f_kb_collect
                                                itemRemark1.formula += CTDbl(kb.CalcLen() / 1000) + Lang(2730) + CTDbl(k1 / 1000) + Lang(2731)
                                                itemRemark1.result += kb.CalcLen() / 1000 * k1 / 1000
                                            Next
                                        End If
                                        If itemRemark1.formula IsNot Nothing AndAlso itemRemark1.formula.EndsWith(Lang(2731)) Then
                                            itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                                        End If
                                    End If
                                    '获取扣减后的备注内容
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                                    pjcbsl.Add(itemRemark1.Copy(), pjcbslValues(kl + 1))
                                Else
                                    ' For Revit Stairs elements, no landing or a failed
                                    ' IsHavePTTJX check ends the value loop. Neither this pair nor
                                    ' any later one gets a stored result.
                                    If Not isLanding Then Exit For
                                    Dim ptType As Collection = Nothing
                                    Dim ptValues As Collection = Nothing
                                    Dim ptAreaResult As Collection = Nothing
                                    Dim k_pt_tjx As Double = 0
                                    ' IsHavePTTJX supplies the landing length k_pt_tjx and
                                    ' receives QDADDCol for this class name.
                                    If Not IsHavePTTJX(curEle, colWall, k_pt_tjx, QDADDCol) Then Exit For
                                    If ptType Is Nothing AndAlso ptValues Is Nothing AndAlso ptAreaResult Is Nothing Then
                                        ' The formula is assigned rather than appended, and it is
                                        ' a single product. For example, k_pt_tjx = 2400 and k1 =
                                        ' 150 give 2.4 × 0.15 = 0.36.
                                        itemRemark1.formula = CTDbl(k_pt_tjx / 1000) + Lang(2730) + CTDbl(k1 / 1000)
                                        itemRemark1.result += k_pt_tjx * k1 / 1000 / 1000
                                    Else
                                        CalcCountItemValue(ptType, areaResult, lenResult)
                                        GetFormulaResult(ptType, areaResult, lenResult, itemRemark1.formula, itemRemark1.result)
                                    End If
                                    If itemRemark1.formula IsNot Nothing AndAlso itemRemark1.formula.Length > 0 AndAlso itemRemark1.formula.Substring(itemRemark1.formula.Length - 1, 1) = Lang(2731) Then
                                        itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                                    End If
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                                    pjcbsl.Add(itemRemark1.Copy(), pjcbslValues(kl + 1))
                                End If
                            Next
                        End If
                        ' The second list mirrors the first with k2, itemRemark2 and pjcbsl1,
                        ' including the early Exit For for a Revit Stairs element without a
                        ' landing.
                        If pjcbslType.Count > 0 Then
                            Dim qdksLen1 As Integer = pjcbslType.Count
                            For kl As Integer = 1 To qdksLen1 Step 2
                                k2 = pjcbslType(kl)
                                itemRemark2.formula = ""
                                itemRemark2.result = 0
                                If Not TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
                                    If stairRunParam1 IsNot Nothing AndAlso stairRunParam1.Count > 0 Then
                                        Dim f_kb_collect1 As Collection = stairRunParam1(6)
                                        If f_kb_collect1 IsNot Nothing AndAlso f_kb_collect1.Count > 0 Then
                                            For Each kb As CadLib.GraphicsBlock In f_kb_collect1
                                                itemRemark2.formula += CTDbl(kb.CalcLen() / 1000) + Lang(2730) + CTDbl(k2 / 1000) + Lang(2731)
                                                itemRemark2.result += kb.CalcLen() / 1000 * k2 / 1000
                                            Next
                                        End If
                                        If itemRemark2.formula IsNot Nothing AndAlso itemRemark2.formula.EndsWith(Lang(2731)) Then
                                            itemRemark2.formula = itemRemark2.formula.Substring(0, itemRemark2.formula.Length - 1)
                                        End If
                                    End If
                                    '获取扣减后的备注内容
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark2)
                                    pjcbsl1.Add(itemRemark2.Copy(), pjcbslType(kl + 1))
                                Else
                                    If Not isLanding Then Exit For
                                    Dim ptType2 As Collection = Nothing
                                    Dim ptValues2 As Collection = Nothing
                                    Dim ptAreaResult2 As Collection = Nothing
                                    Dim k_pt_tjx2 As Double = 0
                                    If Not IsHavePTTJX(curEle, colWall, k_pt_tjx2, QDADDCol) Then Exit For
                                    If ptType2 Is Nothing AndAlso ptValues2 Is Nothing AndAlso ptAreaResult2 Is Nothing Then
                                        itemRemark2.formula = CTDbl(k_pt_tjx2 / 1000) + Lang(2730) + CTDbl(k2 / 1000)
                                        itemRemark2.result += k_pt_tjx2 * k2 / 1000 / 1000
                                    Else
                                        CalcCountItemValue(ptType2, areaResult, lenResult)
                                        GetFormulaResult(ptType2, areaResult, lenResult, itemRemark1.formula, itemRemark1.result)
                                    End If
                                    If itemRemark2.formula IsNot Nothing AndAlso itemRemark2.formula.Length > 0 AndAlso itemRemark2.formula.Substring(itemRemark2.formula.Length - 1, 1) = Lang(2731) Then
                                        itemRemark2.formula = itemRemark2.formula.Substring(0, itemRemark2.formula.Length - 1)
                                    End If
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark2)
                                    pjcbsl1.Add(itemRemark2.Copy(), pjcbslType(kl + 1))
                                End If
                            Next
                        End If
                    End If
                    ' The results are stored crossed here too: the pjcbslType results (pjcbsl1) go
                    ' to areaResult1 and the pjcbslValues results (pjcbsl) go to areaResult2.
                    areaResult1.Add(pjcbsl1, it)
                    areaResult2.Add(pjcbsl, it)
                Case Lang(2613), "带装饰线的楼梯计算规则 米" '"直形 底板+矮墙"
                    Dim areaResultTemp As New Collection
                    Dim areaResultTemp2 As New Collection
                    ' Plain lengths with no multiplier and one shared remark. Non-Stairs elements
                    ' sum the item-6 block lengths, and Revit Stairs elements use the landing
                    ' length. Without a user-defined rule nothing is stored.
                    If PubModule.IsUserDefineRule Then
                        If Not TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
                            If stairRunParam1 IsNot Nothing AndAlso stairRunParam1.Count > 0 Then
                                Dim f_kb_collect As Collection = stairRunParam1(6)
                                If f_kb_collect IsNot Nothing AndAlso f_kb_collect.Count > 0 Then
                                    For Each kb As CadLib.GraphicsBlock In f_kb_collect
                                        itemRemark1.formula += CTDbl(kb.CalcLen() / 1000) + Lang(2731)
                                        itemRemark1.result += kb.CalcLen() / 1000
                                    Next
                                End If
                                If itemRemark1.formula IsNot Nothing AndAlso itemRemark1.formula.EndsWith(Lang(2731)) Then
                                    itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                                End If
                            End If

                            '获取扣减后的备注内容
                            GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                            areaResult1.Add(itemRemark1, it)
                            areaResult2.Add(itemRemark1, it)
                        Else
                            ' Continue For skips the storing for this name only when there is no
                            ' landing or IsHavePTTJX fails; later class names are still processed.
                            If Not isLanding Then Continue For
                            Dim qdksType As Collection = Nothing
                            Dim qdksValues As Collection = Nothing
                            Dim qdksAreaResult As Collection = Nothing
                            Dim k_pt_tjx As Double = 0
                            If Not IsHavePTTJX(curEle, colWall, k_pt_tjx, QDADDCol) Then Continue For
                            If qdksType Is Nothing AndAlso qdksValues Is Nothing AndAlso qdksAreaResult Is Nothing Then
                                ' The formula is just the landing length in metres. For example,
                                ' 2400 gives 2.4, added to the result.
                                itemRemark1.formula = CTDbl(k_pt_tjx / 1000)
                                itemRemark1.result += k_pt_tjx / 1000
                            Else
                                CalcCountItemValue(qdksType, areaResult, lenResult)
                                GetFormulaResult(qdksType, areaResult, lenResult, itemRemark1.formula, itemRemark1.result)
                            End If
                            If itemRemark1.formula IsNot Nothing AndAlso itemRemark1.formula.Length > 0 AndAlso itemRemark1.formula.Substring(itemRemark1.formula.Length - 1, 1) = Lang(2731) Then
                                itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                            End If
                            '获取扣减后的备注内容
                            GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                            areaResult1.Add(itemRemark1, it)
                            areaResult2.Add(itemRemark1, it)
                        End If
                    End If
                Case Lang(2622) ' 超扣类
                    Dim qdksType2 As Collection = Nothing
                    Dim qdksValues2 As Collection = Nothing
                    Dim qdksAreaResult2 As Collection = Nothing
                    Dim cbVolResult As New Collection
                    Dim cbVolResult2 As New Collection
                    ' With isQDDERule set, results come from CalcStairFs for each configured
                    ' value. Otherwise they are built here from block lengths, or from run data
                    ' plus the stairwell width.
                    If PubModule.isQDDERule Then
                        Dim allCBLXVolItemsCollection As Collection = Nothing
                        Dim allCBLXVolItemsCollection2 As Collection = Nothing
                        ' The first collection drives itemRemark2 and the zFormulas, dH side,
                        ' ending in cbVolResult2. The second drives itemRemark1 and the fFormulas,
                        ' dZS side, ending in cbVolResult.
                        GetItemAddValue(MemoryProperDataClass.CurType, it, Lang(2586), allCBLXVolItemsCollection, allCBLXVolItemsCollection2)
                        Dim zFormulas As ArrayList = Nothing
                        Dim fFormulas As ArrayList = Nothing
                        ' When a user rule exists, one cache, keyed by the configured value,
                        ' serves both lists. A value already computed for the first list is copied
                        ' into the second without running CalcStairFs with fFormulas.
                        If GetUserDefineRule(qdType, it, zFormulas, fFormulas) Then
                            Dim calcedResults As New Collection
                            If allCBLXVolItemsCollection.Count > 0 Then
                                For i As Integer = 1 To allCBLXVolItemsCollection.Count Step 2
                                    ' A repeated value reuses the cached copy, so CalcStairFs runs
                                    ' once per distinct value. The cache stores its own copy,
                                    ' which later calls cannot alter.
                                    If calcedResults.Contains(allCBLXVolItemsCollection(i)) Then
                                        itemRemark2 = calcedResults(allCBLXVolItemsCollection(i)).Copy()
                                        cbVolResult2.Add(itemRemark2.Copy(), allCBLXVolItemsCollection(i + 1))
                                    Else
                                        Dim fsValue As Double = allCBLXVolItemsCollection(i)
                                        CalcStairFs(fsValue, zFormulas, rectWidth, itemRemark2, it, stairRunParam1, QDADDCol, runParams, dH, areaRunEqual, isShowLinedWall)
                                        cbVolResult2.Add(itemRemark2.Copy(), allCBLXVolItemsCollection(i + 1))
                                        calcedResults.Add(itemRemark2.Copy(), allCBLXVolItemsCollection(i))
                                    End If
                                Next
                            End If
                            If allCBLXVolItemsCollection2.Count > 0 Then
                                For i As Integer = 1 To allCBLXVolItemsCollection2.Count Step 2
                                    If calcedResults.Contains(allCBLXVolItemsCollection2(i)) Then
                                        itemRemark1 = calcedResults(allCBLXVolItemsCollection2(i)).Copy()
                                        cbVolResult.Add(itemRemark1.Copy(), allCBLXVolItemsCollection2(i + 1))
                                    Else
                                        Dim fsValue As Double = allCBLXVolItemsCollection2(i)
                                        CalcStairFs(fsValue, fFormulas, rectWidth, itemRemark1, it, stairRunParam1, QDADDCol, runParams, dZS, areaRunEqual, isShowLinedWall)
                                        cbVolResult.Add(itemRemark1.Copy(), allCBLXVolItemsCollection2(i + 1))
                                        calcedResults.Add(itemRemark1.Copy(), allCBLXVolItemsCollection2(i))
                                    End If
                                Next
                            End If
                        Else
                            ' Without a user rule each list keeps its own cache. A value common to
                            ' both lists is therefore computed once with zFormulas and once with
                            ' fFormulas.
                            Dim calcedResults As New Collection
                            If allCBLXVolItemsCollection.Count > 0 Then
                                For i As Integer = 1 To allCBLXVolItemsCollection.Count Step 2
                                    If calcedResults.Contains(allCBLXVolItemsCollection(i)) Then
                                        itemRemark2 = calcedResults(allCBLXVolItemsCollection(i)).Copy()
                                        cbVolResult2.Add(itemRemark2.Copy(), allCBLXVolItemsCollection(i + 1))
                                    Else
                                        Dim fsValue As Double = allCBLXVolItemsCollection(i)
                                        CalcStairFs(fsValue, zFormulas, rectWidth, itemRemark2, it, stairRunParam1, QDADDCol, runParams, dH, areaRunEqual, isShowLinedWall)
                                        cbVolResult2.Add(itemRemark2.Copy(), allCBLXVolItemsCollection(i + 1))
                                        calcedResults.Add(itemRemark2.Copy(), allCBLXVolItemsCollection(i))
                                    End If
                                Next
                            End If
                            Dim calcedResults2 As New Collection
                            If allCBLXVolItemsCollection2.Count > 0 Then
                                For i As Integer = 1 To allCBLXVolItemsCollection2.Count Step 2
                                    If calcedResults2.Contains(allCBLXVolItemsCollection2(i)) Then
                                        itemRemark1 = calcedResults2(allCBLXVolItemsCollection2(i)).Copy()
                                        cbVolResult.Add(itemRemark1.Copy(), allCBLXVolItemsCollection2(i + 1))
                                    Else
                                        Dim fsValue As Double = allCBLXVolItemsCollection2(i)
                                        CalcStairFs(fsValue, fFormulas, rectWidth, itemRemark1, it, stairRunParam1, QDADDCol, runParams, dZS, areaRunEqual, isShowLinedWall)
                                        cbVolResult.Add(itemRemark1.Copy(), allCBLXVolItemsCollection2(i + 1))
                                        calcedResults2.Add(itemRemark1.Copy(), allCBLXVolItemsCollection2(i))
                                    End If
                                Next
                            End If
                        End If
                    Else
                        ' Without isQDDERule, the stairwell width contributes only when the rule
                        ' list contains the Lang(32254) text; otherwise it stays 0 and the width
                        ' terms below add nothing.
                        For Each dedectId As Integer In stairRunParam
                            If Not QDADDCol.Contains(CStr(dedectId)) Then
                                QDADDCol.Add(dedectId, dedectId.ToString())
                            End If
                        Next
                        Dim kValue As Double = 0
                        Dim qdAddValues As Collection = GetQDAddValue(MemoryProperDataClass.CurType, it, Lang(2586))
                        Dim kValue2 As Double = 0
                        Dim itemAddValues As Collection = GetItemAddValue(MemoryProperDataClass.CurType, it, Lang(2586))
                        Dim stairwellWidth As Double = 0
                        Dim ruleList As ArrayList = GetUserDefineRule(qdType, it)
                        If ruleList IsNot Nothing AndAlso ruleList.Count > 0 AndAlso ruleList.Contains(Lang(32254)) Then
                            stairwellWidth = rectWidth
                        End If
                        If qdAddValues.Count > 0 Then
                            For idx As Integer = 1 To qdAddValues.Count Step 2
                                ' kValue decides the per-run multiplier below. The formula and
                                ' result are reset for each configured pair.
                                kValue = qdAddValues(idx)
                                itemRemark1.formula = ""
                                itemRemark1.result = 0
                                If Not TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
                                    If stairRunParam1 IsNot Nothing AndAlso stairRunParam1.Count > 0 Then
                                        ' Non-Stairs elements combine the item-5 sloped lengths
                                        ' with the item-6 plain lengths. For example, a 3000/1800
                                        ' pair plus a 1200 block gives 3.4986 + 1.2 = 4.6986.
                                        Dim f_kb_collect As Collection = stairRunParam1(5)
                                        If f_kb_collect IsNot Nothing AndAlso f_kb_collect.Count > 0 Then
                                            For k As Integer = 1 To f_kb_collect.Count Step 2
                                                itemRemark1.formula +=
                                                    Lang(2240) + CTDbl(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000) + Lang(2730) +
                                                    CTDbl(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000) + Lang(2731) +
                                                    CTDbl(f_kb_collect(k + 1) / 1000) + Lang(2730) +
                                                    CTDbl(f_kb_collect(k + 1) / 1000) + Lang(5344) + Lang(2731)
                                                itemRemark1.result +=
                                                    Math.Sqrt(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000 *
                                                              DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000 +
                                                              f_kb_collect(k + 1) / 1000 * f_kb_collect(k + 1) / 1000)
                                            Next
                                        End If
                                        Dim f_kb_collect1 As Collection = stairRunParam1(6)
                                        If f_kb_collect1 IsNot Nothing AndAlso f_kb_collect1.Count > 0 Then
                                            For Each kb As CadLib.GraphicsBlock In f_kb_collect1
                                                itemRemark1.formula += CTDbl(kb.CalcLen() / 1000) + Lang(2731)
                                                itemRemark1.result += kb.CalcLen() / 1000
                                            Next
                                            If itemRemark1.formula.EndsWith(Lang(2731)) Then
                                                itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                                            End If
                                        ElseIf itemRemark1.formula IsNot Nothing AndAlso itemRemark1.formula.EndsWith(Lang(2731)) Then
                                            itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                                        End If
                                    End If
                                    '获取扣减后的备注内容
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                                    cbVolResult.Add(itemRemark1.Copy(), qdAddValues(idx + 1))
                                Else
                                    ' For a Revit Stairs element without run data, only the
                                    ' stairwell width is recorded. Exit For then stops the loop,
                                    ' so only the first configured pair is stored.
                                    If runParams Is Nothing OrElse runParams.Count = 0 Then
                                        itemRemark1.formula += Lang(6434) + CTDbl(stairwellWidth / 1000)
                                        itemRemark1.result += stairwellWidth / 1000
                                        GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                                        cbVolResult.Add(itemRemark1.Copy(), qdAddValues(idx + 1))
                                        Exit For
                                    End If
                                    If qdksType2 Is Nothing AndAlso qdksValues2 Is Nothing AndAlso qdksAreaResult2 Is Nothing Then
                                        ' Run terms are added only for a positive kValue. With
                                        ' kValue at 0 or below, the stored result keeps just its
                                        ' deduction content.
                                        If kValue > 0 Then
                                            For l As Integer = 1 To runParams.Count Step 13
                                                If Not runParams(l + 5) = 0 Then
                                                    ' Runs whose offset-5 field is 0 are skipped. A
                                                    ' field of 1 always uses multiplier 1. Any other
                                                    ' non-zero field uses 2 when kValue is 2, and 1
                                                    ' otherwise.
                                                    If runParams(l + 5) = 1 Then
                                                        itemRemark1.formula += Lang(2240) & CTDbl(runParams(l + 2) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 2) / 1000) & Lang(2731) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2750) &
                                                            CTDbl(runParams(l + 4)) & Lang(32284) & CStr(1) & Lang(2731)
                                                        ' The step diagonal sqrt(offset2² + offset3²) times
                                                        ' the offset-4 count gives a sloped length. For
                                                        ' example, 300 and 150 give 335.41, times 10 =
                                                        ' 3354.1, which is 3.354 in metres. With multiplier
                                                        ' 2 that becomes 6.708.
                                                        itemRemark1.result += Math.Sqrt(runParams(l + 2) * runParams(l + 2) + runParams(l + 3) * runParams(l + 3)) * runParams(l + 4) / 1000 * 1
                                                    ElseIf kValue = 2 Then
                                                        itemRemark1.formula += Lang(2240) & CTDbl(runParams(l + 2) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 2) / 1000) & Lang(2731) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2750) &
                                                            CTDbl(runParams(l + 4)) & Lang(32284) & kValue & Lang(2731)
                                                        itemRemark1.result += Math.Sqrt(runParams(l + 2) * runParams(l + 2) + runParams(l + 3) * runParams(l + 3)) * runParams(l + 4) / 1000 * kValue
                                                    Else
                                                        itemRemark1.formula += Lang(2240) & CTDbl(runParams(l + 2) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 2) / 1000) & Lang(2731) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2750) &
                                                            CTDbl(runParams(l + 4)) & Lang(32284) & CStr(1) & Lang(2731)
                                                        itemRemark1.result += Math.Sqrt(runParams(l + 2) * runParams(l + 2) + runParams(l + 3) * runParams(l + 3)) * runParams(l + 4) / 1000 * 1
                                                    End If
                                                End If
                                            Next
                                            ' Index 6 is the offset-5 field of the first run only.
                                            ' When it is 2, the stairwell width is added. When it
                                            ' is 1 and isShowLinedWall is False, the full width is
                                            ' added. For any other value no width is added.
                                            If runParams(6) = 2 Then
                                                Dim sum_dks_tl_mj As Double = 0
                                                If dH IsNot Nothing Then
                                                    For Each width As Double In dH
                                                        sum_dks_tl_mj += width
                                                    Next
                                                End If
                                                ' The width is halved only when kValue is 1 and
                                                ' areaRunEqual is set. For example, a rectWidth of
                                                ' 200 adds 0.1 instead of 0.2.
                                                If kValue = 1 Then
                                                    If areaRunEqual Then
                                                        Dim halfWidth As Double = stairwellWidth / 2
                                                        itemRemark1.formula = itemRemark1.formula + Lang(6434) + CTDbl(halfWidth / 1000) + Lang(2731)
                                                        itemRemark1.result = itemRemark1.result + halfWidth / 1000
                                                    Else
                                                        itemRemark1.formula = itemRemark1.formula + Lang(6434) + CTDbl(stairwellWidth / 1000) + Lang(2731)
                                                        itemRemark1.result = itemRemark1.result + stairwellWidth / 1000
                                                    End If
                                                Else
                                                    itemRemark1.formula = itemRemark1.formula + Lang(6434) + CTDbl(stairwellWidth / 1000) + Lang(2731)
                                                    itemRemark1.result = itemRemark1.result + stairwellWidth / 1000
                                                End If
                                            ElseIf runParams(6) = 1 AndAlso Not isShowLinedWall Then
                                                Dim bkdH As Double = 0
                                                If dH IsNot Nothing Then
                                                    For Each bkH As Double In dH
                                                        bkdH += bkH
                                                    Next
                                                End If
                                                itemRemark1.formula = itemRemark1.formula + Lang(6434) + CTDbl(stairwellWidth / 1000) + Lang(2731)
                                                itemRemark1.result = itemRemark1.result + stairwellWidth / 1000
                                            End If
                                        End If
                                    Else
                                        CalcCountItemValue(qdksType2, areaResult, lenResult)
                                        GetFormulaResult(qdksType2, areaResult, lenResult, itemRemark1.formula, itemRemark1.result)
                                    End If
                                    If itemRemark1.formula IsNot Nothing AndAlso itemRemark1.formula.Length > 0 AndAlso itemRemark1.formula.Substring(itemRemark1.formula.Length - 1, 1) = Lang(2731) Then
                                        itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                                    End If
                                    '获取扣减后的备注内容
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                                    cbVolResult.Add(itemRemark1.Copy(), qdAddValues(idx + 1))
                                End If
                            Next
                        End If
                        ' The second list repeats the same rules with kValue2 and itemRemark2,
                        ' ending in cbVolResult2.
                        If itemAddValues.Count > 0 Then
                            For idx As Integer = 1 To itemAddValues.Count Step 2
                                kValue2 = itemAddValues(idx)
                                itemRemark2.formula = ""
                                itemRemark2.result = 0
                                If Not TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
                                    If stairRunParam1 IsNot Nothing AndAlso stairRunParam1.Count > 0 Then
                                        Dim f_kb_collect As Collection = stairRunParam1(5)
                                        If f_kb_collect IsNot Nothing AndAlso f_kb_collect.Count > 0 Then
                                            For k As Integer = 1 To f_kb_collect.Count Step 2
                                                itemRemark2.formula +=
                                                    Lang(2240) + CTDbl(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000) + Lang(2730) +
                                                    CTDbl(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000) + Lang(2731) +
                                                    CTDbl(f_kb_collect(k + 1) / 1000) + Lang(2730) +
                                                    CTDbl(f_kb_collect(k + 1) / 1000) + Lang(5344) + Lang(2731)
                                                itemRemark2.result +=
                                                    Math.Sqrt(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000 *
                                                              DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000 +
                                                              f_kb_collect(k + 1) / 1000 * f_kb_collect(k + 1) / 1000)
                                            Next
                                        End If
                                        Dim f_kb_collect1 As Collection = stairRunParam1(6)
                                        If f_kb_collect1 IsNot Nothing AndAlso f_kb_collect1.Count > 0 Then
                                            For Each kb As CadLib.GraphicsBlock In f_kb_collect1
                                                itemRemark2.formula += CTDbl(kb.CalcLen() / 1000) + Lang(2731)
                                                itemRemark2.result += kb.CalcLen() / 1000
                                            Next
                                            If itemRemark2.formula.EndsWith(Lang(2731)) Then
                                                itemRemark2.formula = itemRemark2.formula.Substring(0, itemRemark2.formula.Length - 1)
                                            End If
                                        ElseIf itemRemark2.formula IsNot Nothing AndAlso itemRemark2.formula.EndsWith(Lang(2731)) Then
                                            itemRemark2.formula = itemRemark2.formula.Substring(0, itemRemark2.formula.Length - 1)
                                        End If
                                    End If
                                    '获取扣减后的备注内容
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark2)
                                    cbVolResult2.Add(itemRemark2.Copy(), itemAddValues(idx + 1))
                                ElseIf runParams Is Nothing OrElse runParams.Count = 0 Then
                                    itemRemark2.formula += Lang(6434) + CTDbl(stairwellWidth / 1000)
                                    itemRemark2.result += stairwellWidth / 1000
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark2)
                                    cbVolResult2.Add(itemRemark2.Copy(), itemAddValues(idx + 1))
                                Else
                                    If qdksType2 Is Nothing AndAlso qdksValues2 Is Nothing AndAlso qdksAreaResult2 Is Nothing Then
                                        If kValue2 > 0 Then
                                            For l As Integer = 1 To runParams.Count Step 13
                                                If Not runParams(l + 5) = 0 Then
                                                    If runParams(l + 5) = 1 Then
                                                        itemRemark2.formula += Lang(2240) & CTDbl(runParams(l + 2) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 2) / 1000) & Lang(2731) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2750) &
                                                            CTDbl(runParams(l + 4)) & Lang(32284) & CStr(1) & Lang(2731)
                                                        itemRemark2.result += Math.Sqrt(runParams(l + 2) * runParams(l + 2) + runParams(l + 3) * runParams(l + 3)) * runParams(l + 4) / 1000 * 1
                                                    ElseIf kValue2 = 2 Then
                                                        itemRemark2.formula += Lang(2240) & CTDbl(runParams(l + 2) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 2) / 1000) & Lang(2731) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2750) &
                                                            CTDbl(runParams(l + 4)) & Lang(32284) & kValue2 & Lang(2731)
                                                        itemRemark2.result += Math.Sqrt(runParams(l + 2) * runParams(l + 2) + runParams(l + 3) * runParams(l + 3)) * runParams(l + 4) / 1000 * kValue2
                                                    Else
                                                        itemRemark2.formula += Lang(2240) & CTDbl(runParams(l + 2) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 2) / 1000) & Lang(2731) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2750) &
                                                            CTDbl(runParams(l + 4)) & Lang(32284) & CStr(1) & Lang(2731)
                                                        itemRemark2.result += Math.Sqrt(runParams(l + 2) * runParams(l + 2) + runParams(l + 3) * runParams(l + 3)) * runParams(l + 4) / 1000 * 1
                                                    End If
                                                End If
                                            Next
                                            If runParams(6) = 2 Then
                                                Dim sum_dks_tl_mj As Double = 0
                                                If dH IsNot Nothing Then
                                                    For Each width As Double In dH
                                                        sum_dks_tl_mj += width
                                                    Next
                                                End If
                                                If kValue2 = 1 Then
                                                    If areaRunEqual Then
                                                        Dim halfWidth As Double = stairwellWidth / 2
                                                        itemRemark2.formula = itemRemark2.formula + Lang(6434) + CTDbl(halfWidth / 1000) + Lang(2731)
                                                        itemRemark2.result = itemRemark2.result + halfWidth / 1000
                                                    Else
                                                        itemRemark2.formula = itemRemark2.formula + Lang(6434) + CTDbl(stairwellWidth / 1000) + Lang(2731)
                                                        itemRemark2.result = itemRemark2.result + stairwellWidth / 1000
                                                    End If
                                                Else
                                                    itemRemark2.formula = itemRemark2.formula + Lang(6434) + CTDbl(stairwellWidth / 1000) + Lang(2731)
                                                    itemRemark2.result = itemRemark2.result + stairwellWidth / 1000
                                                End If
                                            ElseIf runParams(6) = 1 AndAlso Not isShowLinedWall Then
                                                Dim bkdH As Double = 0
                                                If dH IsNot Nothing Then
                                                    For Each bkH As Double In dH
                                                        bkdH += bkH
                                                    Next
                                                End If
                                                itemRemark2.formula = itemRemark2.formula + Lang(6434) + CTDbl(stairwellWidth / 1000) + Lang(2731)
                                                itemRemark2.result = itemRemark2.result + stairwellWidth / 1000
                                            End If
                                        End If
                                    Else
                                        CalcCountItemValue(qdksType2, areaResult, lenResult)
                                        GetFormulaResult(qdksType2, areaResult, lenResult, itemRemark1.formula, itemRemark1.result)
                                    End If
                                    If itemRemark2.formula IsNot Nothing AndAlso itemRemark2.formula.Length > 0 AndAlso itemRemark2.formula.Substring(itemRemark2.formula.Length - 1, 1) = Lang(2731) Then
                                        itemRemark2.formula = itemRemark2.formula.Substring(0, itemRemark2.formula.Length - 1)
                                    End If
                                    '获取扣减后的备注内容
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark2)
                                    cbVolResult2.Add(itemRemark2.Copy(), itemAddValues(idx + 1))
                                End If
                            Next
                        End If
                    End If
                    ' Crossed again: cbVolResult2 (first list, z side) goes to areaResult1 and
                    ' cbVolResult (second list) goes to areaResult2.
                    areaResult1.Add(cbVolResult2, it)
                    areaResult2.Add(cbVolResult, it)
                Case "带装饰线的楼梯计算规则 面"
                    Dim zyxareaCollection As New Collection '楼梯正面（不含踢脚线）展开面积
                    Dim cyxareaCollection As New Collection '楼梯侧面（不含踢脚线）展开面积
                    For Each dedectId As Integer In stairRunParam
                        If Not QDADDCol.Contains(CStr(dedectId)) Then
                            QDADDCol.Add(dedectId, dedectId.ToString())
                        End If
                    Next
                    ' Decoration lengths: decoValues drives itemRemark1 into zyxareaCollection,
                    ' and decoTypes drives itemRemark2 into cyxareaCollection. Non-Stairs elements
                    ' read items 7 and 8 of stairRunParam1 in the same way as items 5 and 6 are
                    ' read above.
                    If PubModule.IsUserDefineRule Then
                        Dim railCount As Integer = 0
                        Dim railCount2 As Integer = 0
                        Dim decoTypes As Collection = Nothing
                        Dim decoValues As Collection = Nothing
                        GetItemAddValue(MemoryProperDataClass.CurType, it, Lang(2586), decoTypes, decoValues)
                        If decoValues.Count > 0 Then
                            For idx As Integer = 1 To decoValues.Count Step 2
                                railCount = decoValues(idx)
                                itemRemark1.formula = ""
                                itemRemark1.result = 0
                                If Not TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
                                    If stairRunParam1 IsNot Nothing AndAlso stairRunParam1.Count > 0 Then
                                        Dim f_kb_collect As Collection = stairRunParam1(7)
                                        If f_kb_collect IsNot Nothing AndAlso f_kb_collect.Count > 0 Then
                                            For k As Integer = 1 To f_kb_collect.Count Step 2
                                                itemRemark1.formula +=
                                                    Lang(2240) + CTDbl(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000) + Lang(2730) +
                                                    CTDbl(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000) + Lang(2731) +
                                                    CTDbl(f_kb_collect(k + 1) / 1000) + Lang(2730) +
                                                    CTDbl(f_kb_collect(k + 1) / 1000) + Lang(5344) + Lang(2731)
                                                itemRemark1.result +=
                                                    Math.Sqrt(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000 *
                                                              DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000 +
                                                              f_kb_collect(k + 1) / 1000 * f_kb_collect(k + 1) / 1000)
                                            Next
                                        End If

                                        Dim f_kb_collect1 As Collection = stairRunParam1(8)
                                        If f_kb_collect1 IsNot Nothing AndAlso f_kb_collect1.Count > 0 Then
                                            For Each kb As CadLib.GraphicsBlock In f_kb_collect1
                                                itemRemark1.formula += CTDbl(kb.CalcLen() / 1000) + Lang(2731)
                                                itemRemark1.result += kb.CalcLen() / 1000
                                            Next
                                            If itemRemark1.formula.EndsWith(Lang(2731)) Then
                                                itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                                            End If
                                        ElseIf itemRemark1.formula IsNot Nothing AndAlso itemRemark1.formula.EndsWith(Lang(2731)) Then
                                            itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                                        End If
                                    End If
                                    '获取扣减后的备注内容
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                                    zyxareaCollection.Add(itemRemark1.Copy(), decoValues(idx + 1))
                                Else
                                    ' Without run data, a single face length is used: the sum of
                                    ' dH, minus tjzmj (only when dH exists), minus TJ and
                                    ' rectWidth, floored at 0. For example, dH of 1200 and 1200,
                                    ' tjzmj 0, TJ 100 and rectWidth 200 give 2100, which is 2.1.
                                    If runParams Is Nothing OrElse runParams.Count = 0 Then
                                        Dim sumLen As Double = 0
                                        If dH IsNot Nothing Then
                                            For Each h As Double In dH
                                                sumLen += h
                                            Next
                                            sumLen -= tjzmj
                                        End If
                                        sumLen -= TJ
                                        sumLen -= rectWidth
                                        If sumLen < 0 Then
                                            sumLen = 0
                                        End If
                                        itemRemark1.formula += Lang(32720) + CTDbl(sumLen / 1000)
                                        itemRemark1.result += sumLen / 1000
                                        GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                                        zyxareaCollection.Add(itemRemark1.Copy(), decoValues(idx + 1))
                                        ' As in the over-deduction branch, Exit For means only the
                                        ' first pair gets the face-length result.
                                        Exit For
                                    End If
                                    ' Runs whose offset-5 field is 2 are skipped. Every other run
                                    ' adds its sloped length, the diagonal times the offset-4
                                    ' count, multiplied by railCount. With railCount at 0 nothing
                                    ' is added here.
                                    If railCount > 0 Then
                                        For l As Integer = 1 To runParams.Count Step 13
                                            If Not runParams(l + 5) = 2 Then
                                                If runParams(l + 5) = 1 Then
                                                    itemRemark1.formula += Lang(2240) & CTDbl(runParams(l + 2) / 1000) & Lang(2730) &
                                                        CTDbl(runParams(l + 2) / 1000) & Lang(2731) &
                                                        CTDbl(runParams(l + 3) / 1000) & Lang(2730) &
                                                        CTDbl(runParams(l + 3) / 1000) & Lang(2750) &
                                                        CTDbl(runParams(l + 4)) & Lang(32284) & railCount & Lang(2731)
                                                    itemRemark1.result += Math.Sqrt(runParams(l + 2) * runParams(l + 2) + runParams(l + 3) * runParams(l + 3)) * runParams(l + 4) / 1000 * railCount
                                                Else
                                                    itemRemark1.formula += Lang(2240) & CTDbl(runParams(l + 2) / 1000) & Lang(2730) &
                                                        CTDbl(runParams(l + 2) / 1000) & Lang(2731) &
                                                        CTDbl(runParams(l + 3) / 1000) & Lang(2730) &
                                                        CTDbl(runParams(l + 3) / 1000) & Lang(2750) &
                                                        CTDbl(runParams(l + 4)) & Lang(32284) & railCount & Lang(2731)
                                                    itemRemark1.result += Math.Sqrt(runParams(l + 2) * runParams(l + 2) + runParams(l + 3) * runParams(l + 3)) * runParams(l + 4) / 1000 * railCount
                                                End If
                                            End If
                                        Next
                                        ' The face length is added when the first run's field is
                                        ' 0, or when it is 1 and isShowLinedWall is False. The
                                        ' computation is the same floored subtraction as in the
                                        ' empty-run case.
                                        If runParams(6) = 0 Then
                                            Dim sumLen As Double = 0
                                            If dH IsNot Nothing Then
                                                For Each h As Double In dH
                                                    sumLen += h
                                                Next
                                                sumLen -= tjzmj
                                            End If
                                            sumLen -= TJ
                                            sumLen -= rectWidth
                                            If sumLen < 0 Then
                                                sumLen = 0
                                            End If
                                            itemRemark1.formula += Lang(32720) + CTDbl(sumLen / 1000) + Lang(2731)
                                            itemRemark1.result += sumLen / 1000
                                        ElseIf runParams(6) = 1 AndAlso Not isShowLinedWall Then
                                            Dim sumLen As Double = 0
                                            If dH IsNot Nothing Then
                                                For Each h As Double In dH
                                                    sumLen += h
                                                Next
                                                sumLen -= tjzmj
                                            End If
                                            sumLen -= TJ
                                            sumLen -= rectWidth
                                            If sumLen < 0 Then
                                                sumLen = 0
                                            End If
                                            itemRemark1.formula += Lang(32720) + CTDbl(sumLen / 1000) + Lang(2731)
                                            itemRemark1.result += sumLen / 1000
                                        End If
                                        ' TJ terms are added only after something has been written
                                        ' and only when bHave_dH is set. For example, TJ = 100
                                        ' with 2 runs adds 0.2. With runCount at 0, the multiplier
                                        ' 2 is used instead.
                                        If itemRemark1.formula IsNot Nothing AndAlso itemRemark1.formula.Length > 0 Then
                                            If bHave_dH Then
                                                If runCount > 0 Then
                                                    itemRemark1.formula += Lang(32736) + CTDbl(TJ / 1000) + Lang(32748) + CTDbl(runCount)
                                                    itemRemark1.result += TJ / 1000 * runCount
                                                Else
                                                    itemRemark1.formula += Lang(32736) + CTDbl(TJ / 1000) + Lang(8236)
                                                    itemRemark1.result += TJ / 1000 * 2
                                                End If
                                            End If
                                        End If
                                    End If
                                    If itemRemark1.formula IsNot Nothing AndAlso itemRemark1.formula.Length > 0 AndAlso itemRemark1.formula.Substring(itemRemark1.formula.Length - 1, 1) = Lang(2731) Then
                                        itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                                    End If
                                    '获取扣减后的备注内容
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                                    zyxareaCollection.Add(itemRemark1.Copy(), decoValues(idx + 1))
                                End If
                            Next
                        End If
                        ' The second decoration list uses railCount2 from decoTypes as the
                        ' multiplier. Unlike the first list, its empty-run case does not exit the
                        ' loop, so every pair is stored.
                        If decoTypes.Count > 0 Then
                            For idx As Integer = 1 To decoTypes.Count Step 2
                                itemRemark2.formula = ""
                                itemRemark2.result = 0
                                railCount2 = decoTypes(idx)
                                If Not TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
                                    If stairRunParam1 IsNot Nothing AndAlso stairRunParam1.Count > 0 Then
                                        Dim f_kb_collect As Collection = stairRunParam1(7)
                                        If f_kb_collect IsNot Nothing AndAlso f_kb_collect.Count > 0 Then
                                            For k As Integer = 1 To f_kb_collect.Count Step 2
                                                itemRemark2.formula +=
                                                    Lang(2240) + CTDbl(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000) + Lang(2730) +
                                                    CTDbl(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000) + Lang(2731) +
                                                    CTDbl(f_kb_collect(k + 1) / 1000) + Lang(2730) +
                                                    CTDbl(f_kb_collect(k + 1) / 1000) + Lang(5344) + Lang(2731)
                                                itemRemark2.result +=
                                                    Math.Sqrt(DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000 *
                                                              DirectCast(f_kb_collect(k), CadLib.GraphicsBlock).CalcLen() / 1000 +
                                                              f_kb_collect(k + 1) / 1000 * f_kb_collect(k + 1) / 1000)
                                            Next
                                        End If

                                        Dim f_kb_collect1 As Collection = stairRunParam1(8)
                                        If f_kb_collect1 IsNot Nothing AndAlso f_kb_collect1.Count > 0 Then
                                            For Each kb As CadLib.GraphicsBlock In f_kb_collect1
                                                itemRemark2.formula += CTDbl(kb.CalcLen() / 1000) + Lang(2731)
                                                itemRemark2.result += kb.CalcLen() / 1000
                                            Next
                                            If itemRemark2.formula.EndsWith(Lang(2731)) Then
                                                itemRemark2.formula = itemRemark2.formula.Substring(0, itemRemark2.formula.Length - 1)
                                            End If
                                        ElseIf itemRemark2.formula IsNot Nothing AndAlso itemRemark2.formula.EndsWith(Lang(2731)) Then
                                            itemRemark2.formula = itemRemark2.formula.Substring(0, itemRemark2.formula.Length - 1)
                                        End If
                                    End If
                                    '获取扣减后的备注内容
                                    GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark2)
                                    cyxareaCollection.Add(itemRemark2.Copy(), decoTypes(idx + 1))
                                Else
                                    If TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
                                        railCount = DirectCast(curEle, Autodesk.Revit.DB.Architecture.Stairs).GetAssociatedRailings().Count
                                    Else
                                        railCount = 0
                                    End If
                                    If runParams Is Nothing OrElse runParams.Count = 0 Then
                                        Dim sumLen As Double = 0
                                        If dH IsNot Nothing Then
                                            For Each h As Double In dH
                                                sumLen += h
                                            Next
                                            sumLen -= tjzmj
                                        End If
                                        sumLen -= TJ
                                        sumLen -= rectWidth
                                        If sumLen < 0 Then
                                            sumLen = 0
                                        End If
                                        itemRemark2.formula += Lang(32720) + CTDbl(sumLen / 1000)
                                        itemRemark2.result += sumLen / 1000
                                        GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark2)
                                        cyxareaCollection.Add(itemRemark2.Copy(), decoTypes(idx + 1))
                                    Else
                                        ' The run terms use railCount2, skip runs whose field is
                                        ' 2, and follow the same face-length rules as the first
                                        ' list.
                                        If railCount2 > 0 Then
                                            For l As Integer = 1 To runParams.Count Step 13
                                                If Not runParams(l + 5) = 2 Then
                                                    If runParams(l + 5) = 1 Then
                                                        itemRemark2.formula += Lang(2240) & CTDbl(runParams(l + 2) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 2) / 1000) & Lang(2731) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2750) &
                                                            CTDbl(runParams(l + 4)) & Lang(32284) & railCount2 & Lang(2731)
                                                        itemRemark2.result += Math.Sqrt(runParams(l + 2) * runParams(l + 2) + runParams(l + 3) * runParams(l + 3)) * runParams(l + 4) / 1000 * railCount2
                                                    Else
                                                        itemRemark2.formula += Lang(2240) & CTDbl(runParams(l + 2) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 2) / 1000) & Lang(2731) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2730) &
                                                            CTDbl(runParams(l + 3) / 1000) & Lang(2750) &
                                                            CTDbl(runParams(l + 4)) & Lang(32284) & railCount2 & Lang(2731)
                                                        itemRemark2.result += Math.Sqrt(runParams(l + 2) * runParams(l + 2) + runParams(l + 3) * runParams(l + 3)) * runParams(l + 4) / 1000 * railCount2
                                                    End If
                                                End If
                                            Next
                                            If runParams(6) = 0 Then
                                                Dim sumLen As Double = 0
                                                If dH IsNot Nothing Then
                                                    For Each h As Double In dH
                                                        sumLen += h
                                                    Next
                                                    sumLen -= tjzmj
                                                End If
                                                sumLen -= TJ
                                                sumLen -= rectWidth
                                                If sumLen < 0 Then
                                                    sumLen = 0
                                                End If
                                                itemRemark2.formula += Lang(32720) + CTDbl(sumLen / 1000) + Lang(2731)
                                                itemRemark2.result += sumLen / 1000
                                            ElseIf runParams(6) = 1 AndAlso Not isShowLinedWall Then
                                                Dim sumLen As Double = 0
                                                If dH IsNot Nothing Then
                                                    For Each h As Double In dH
                                                        sumLen += h
                                                    Next
                                                    sumLen -= tjzmj
                                                End If
                                                sumLen -= TJ
                                                sumLen -= rectWidth
                                                If sumLen < 0 Then
                                                    sumLen = 0
                                                End If
                                                itemRemark2.formula += Lang(32720) + CTDbl(sumLen / 1000) + Lang(2731)
                                                itemRemark2.result += sumLen / 1000
                                            End If
                                            If itemRemark2.formula IsNot Nothing AndAlso itemRemark2.formula.Length > 0 Then
                                                ' Here the TJ multiplier is runCount only when there
                                                ' are at least 2 runs. With 0 or 1 runs the
                                                ' multiplier 2 is used. For example, TJ = 100 with 1
                                                ' run adds 0.2.
                                                If runCount - 1 > 0 Then
                                                    itemRemark2.formula += Lang(32736) + CTDbl(TJ / 1000) + Lang(32748) + CTDbl(runCount)
                                                    itemRemark2.result += TJ / 1000 * runCount
                                                Else
                                                    itemRemark2.formula += Lang(32736) + CTDbl(TJ / 1000) + Lang(8236)
                                                    itemRemark2.result += TJ / 1000 * 2
                                                End If
                                            End If
                                        End If
                                        If itemRemark2.formula IsNot Nothing AndAlso itemRemark2.formula.Length > 0 AndAlso itemRemark2.formula.Substring(itemRemark2.formula.Length - 1, 1) = Lang(2731) Then
                                            itemRemark2.formula = itemRemark2.formula.Substring(0, itemRemark2.formula.Length - 1)
                                        End If
                                        '获取扣减后的备注内容
                                        GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark2)
                                        cyxareaCollection.Add(itemRemark2.Copy(), decoTypes(idx + 1))
                                    End If
                                End If
                            Next
                        End If
                    End If
                    ' Side-face results (cyxareaCollection) go to areaResult1 and front-face
                    ' results (zyxareaCollection) go to areaResult2.
                    areaResult1.Add(cyxareaCollection, it)
                    areaResult2.Add(zyxareaCollection, it)
                Case Lang(2843) '超扣类定额楼梯侧面超扣量
                    Dim zFormulas As ArrayList = Nothing
                    Dim fFormulas As ArrayList = Nothing
                    ' CalcStairSideArea receives the shared k1, so its result depends on any
                    ' earlier class name in this loop that set k1.
                    If GetUserDefineRule(qdType, it, zFormulas, fFormulas) Then
                        CalcStairSideArea(zFormulas, itemRemark1, it, stairRunParam1, runParams, stairRunParam, k1)
                        areaResult1.Add(itemRemark1, it)
                        areaResult2.Add(itemRemark1, it)
                    Else
                        CalcStairSideArea(zFormulas, itemRemark1, it, stairRunParam1, runParams, stairRunParam, k1)
                        CalcStairSideArea(fFormulas, itemRemark2, it, stairRunParam1, runParams, stairRunParam, k1)
                        areaResult1.Add(itemRemark1, it)
                        areaResult2.Add(itemRemark2, it)
                    End If
                Case "直形楼梯定额 面"
                    Dim qdksType As Collection = Nothing
                    Dim qdksValues As Collection = Nothing
                    Dim qdksAreaResult As Collection = Nothing
                    Dim deductValue As Integer = 0
                    Dim deductValue2 As Integer = 0
                    Dim deductTypes As Collection = Nothing
                    Dim deductValues As Collection = Nothing
                    ' The deduction values come as alternating pairs. deductValues drives
                    ' itemRemark1 into areaResultTemp, and deductTypes drives itemRemark2 into
                    ' areaResultTemp2.
                    GetItemAddValue(MemoryProperDataClass.CurType, it, Lang(32762), deductTypes, deductValues)
                    Dim areaResultTemp As New Collection
                    Dim areaResultTemp2 As New Collection
                    If PubModule.IsUserDefineRule Then
                        If Not TypeOf curEle Is Autodesk.Revit.DB.Architecture.Stairs Then
                            If stairRunParam1 IsNot Nothing AndAlso stairRunParam1.Count > 0 Then
                                Dim riserCount As Double = 0
                                Dim riserHeight As Double = 0
                                If curEle.Category IsNot Nothing AndAlso
                                   curEle.Category.Id.IntegerValue = CInt(BuiltInCategory.OST_Stairs) Then
                                    ' For OST_Stairs elements the first parameter id is read as an
                                    ' integer count and the second as a length in millimetres
                                    ' (feet × 304.8). For other categories both stay 0.
                                    riserCount = curEle.Parameter(CType(-1007246, BuiltInParameter)).AsInteger()
                                    riserHeight = curEle.Parameter(CType(-1007204, BuiltInParameter)).AsDouble() * 304.8
                                End If
                                ' The base term is height/1000 × count. For example, 150 and 20
                                ' give 3.0.
                                itemRemark1.formula = CTDbl(riserHeight / 1000) + Lang(2730) + CTDbl(riserCount)
                                itemRemark1.result = riserHeight / 1000 * riserCount
                                ' The deductions accumulate: itemRemark1 is not reset between
                                ' pairs, so each stored copy includes all earlier deductions. For
                                ' example, values 10 and 20 with count 20 store 3.0 − 0.2 = 2.8,
                                ' then 2.8 − 0.4 = 2.4.
                                If deductValues.Count > 0 Then
                                    For idx As Integer = 1 To deductValues.Count Step 2
                                        deductValue = deductValues(idx)
                                        itemRemark1.formula += Lang(32772) + CTDbl(deductValue / 1000) + Lang(2730) + CTDbl(riserCount)
                                        itemRemark1.result += -deductValue / 1000 * riserCount
                                        GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                                        areaResultTemp.Add(itemRemark1.Copy(), deductValues(idx + 1))
                                    Next
                                End If
                                ' The second side restarts from the same base term before its own
                                ' deductions accumulate in the same way.
                                itemRemark2.formula = CTDbl(riserHeight / 1000) + Lang(2730) + CTDbl(riserCount)
                                itemRemark2.result = riserHeight / 1000 * riserCount
                                If deductTypes.Count > 0 Then
                                    For idx As Integer = 1 To deductTypes.Count Step 2
                                        deductValue2 = deductTypes(idx)
                                        itemRemark2.formula += Lang(32772) + CTDbl(deductValue2 / 1000) + Lang(2730) + CTDbl(riserCount)
                                        itemRemark2.result += -deductValue2 / 1000 * riserCount
                                        GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark2)
                                        areaResultTemp2.Add(itemRemark2.Copy(), deductTypes(idx + 1))
                                    Next
                                End If
                            End If
                        ElseIf runParams Is Nothing OrElse runParams.Count = 0 Then
                            GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                            areaResult1.Add(itemRemark1, it)
                            areaResult2.Add(itemRemark2, it)
                            Continue For
                        Else
                            If qdksType Is Nothing AndAlso qdksValues Is Nothing AndAlso qdksAreaResult Is Nothing Then
                                Dim stepCount As Integer = 0
                                ' Each run adds offset-4 × offset-6/1000 to both sides, and
                                ' stepCount sums the offset-4 fields. For example, two runs of 10
                                ' with offset-6 = 1200 give 12 + 12 = 24 and stepCount 20.
                                For l As Integer = 1 To runParams.Count Step 13
                                    stepCount = stepCount + runParams(l + 4)
                                    itemRemark1.formula += CTDbl(runParams(l + 4)) & Lang(2730) & CTDbl(runParams(l + 6) / 1000) & Lang(2731)
                                    itemRemark1.result += runParams(l + 4) * runParams(l + 6) / 1000
                                    itemRemark2.formula += CTDbl(runParams(l + 4)) & Lang(2730) & CTDbl(runParams(l + 6) / 1000) & Lang(2731)
                                    itemRemark2.result += runParams(l + 4) * runParams(l + 6) / 1000
                                Next
                                ' This trim removes the final character unconditionally, which is
                                ' the separator left by the run loop, before the deduction terms
                                ' are appended.
                                If itemRemark1.formula.Length > 0 Then
                                    itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                                End If
                                If itemRemark2.formula.Length > 0 Then
                                    itemRemark2.formula = itemRemark2.formula.Substring(0, itemRemark2.formula.Length - 1)
                                End If
                                ' The deductions scale with the total stepCount, not with any
                                ' single run, and accumulate across pairs as in the non-Stairs
                                ' branch. For example, 10 with stepCount 20 subtracts 0.2.
                                If deductValues.Count > 0 Then
                                    For idx As Integer = 1 To deductValues.Count Step 2
                                        deductValue = deductValues(idx)
                                        itemRemark1.formula += Lang(32772) + CTDbl(deductValue / 1000) + Lang(2730) + CTDbl(stepCount)
                                        itemRemark1.result += -deductValue / 1000 * stepCount
                                        GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark1)
                                        areaResultTemp.Add(itemRemark1.Copy(), deductValues(idx + 1))
                                    Next
                                End If
                                If deductTypes.Count > 0 Then
                                    For idx As Integer = 1 To deductTypes.Count Step 2
                                        deductValue2 = deductTypes(idx)
                                        itemRemark2.formula += Lang(32772) + CTDbl(deductValue2 / 1000) + Lang(2730) + CTDbl(stepCount)
                                        itemRemark2.result += -deductValue2 / 1000 * stepCount
                                        GetStairDedectionsCheckContent(curEle, QDADDCol, MemoryProperDataClass.CurType, it, itemRemark2)
                                        areaResultTemp2.Add(itemRemark2.Copy(), deductTypes(idx + 1))
                                    Next
                                End If
                            Else
                                CalcCountItemValue(qdksType, areaResult, lenResult)
                                GetFormulaResult(qdksType, areaResult, lenResult, itemRemark1.formula, itemRemark1.result)
                            End If
                            ' After the deductions the formula ends with a count, so this final
                            ' trim changes it only when the last character happens to be the
                            ' separator.
                            If itemRemark1.formula IsNot Nothing AndAlso itemRemark1.formula.Length > 0 AndAlso itemRemark1.formula.Substring(itemRemark1.formula.Length - 1, 1) = Lang(2731) Then
                                itemRemark1.formula = itemRemark1.formula.Substring(0, itemRemark1.formula.Length - 1)
                            End If
                            If itemRemark2.formula IsNot Nothing AndAlso itemRemark2.formula.Length > 0 AndAlso itemRemark2.formula.Substring(itemRemark2.formula.Length - 1, 1) = Lang(2731) Then
                                itemRemark2.formula = itemRemark2.formula.Substring(0, itemRemark2.formula.Length - 1)
                            End If
                        End If
                    End If
                    ' Crossed storage again: the deductTypes results go to areaResult1 and the
                    ' deductValues results go to areaResult2.
                    areaResult1.Add(areaResultTemp2, it)
                    areaResult2.Add(areaResultTemp, it)
                ' An unrecognised class name stores nothing, so neither result collection gets an
                ' entry under that name.
                Case Else
                    itemRemark1.formula = ""
                    itemRemark1.result = 0

            End Select
        Next

        ' Only with isQDDERule do the collected results leave this method. areaResult1 is
        ' processed in ZDYDE mode and areaResult2 in ZDYQD mode, GetQDResult then combines both,
        ' and the enterprise result is built from areaResult2.
        If PubModule.isQDDERule Then
            GetItemResult(areaResult1, BaseGraphy.Mode.ZDYDE)
            GetItemResult(areaResult2, BaseGraphy.Mode.ZDYQD)
            GetQDResult(areaResult1, areaResult2)
            GetEnterpriseResult(areaResult2)
        End If

    End Sub

#End Region
#End Region
End Class
