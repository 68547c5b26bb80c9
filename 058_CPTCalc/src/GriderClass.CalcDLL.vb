' Works out the quantity items for one girder element (CurEle) and fills two parallel result
' lists, colT01 for the first rule set and colT02 for the second (the QD side). Elements that are
' not rectangular, or that are flagged as sloped polygons, sloped arcs or not-line or not-midline
' cases, go to CalcPolygonDLL instead. For the rest, the method first gathers the shared inputs
' once: condition limits scaled by 1000, pole values, board thickness, neighbouring walls, girders
' and floors, face lists, TQD data, method modes and one characteristic string. It then walks the
' ordered item codes, computing only those the applied-item list contains. Where GetUserDefineRule
' reports a shared rule and both sides' inputs match, one calculation feeds both lists; otherwise
' each side is computed with its own rule list and limits.
#Region "Imports"

Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentLib
Imports CADLib
Imports CptLib
Imports ElevationLib
Imports Graphics2DLib

Imports GraphicsMathLib.MathGeoClass
Imports BaseControlLib.GraphicControlClass


#End Region
Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Reads class state that must be set before the call: CurEle, CurGraphy, GriderMidLine, Width,
    ''' Height, zcHeight, zcHeightQD, CGCondition, isQDDERule, isGirderAmountByHeight and the
    ''' element collections (colGirder, colTwall, colFloor, colKQZ, colTYTG, colLJY, colHBLfids).
    ''' Nothing is returned; results move on through the GetItemResult, GetQDResult and
    ''' GetEnterpriseResult calls at the end.
    ''' </summary>
    Private Sub CalcDLL()
        Dim dAngle#, vluePdMj#
        ' vluePdMj is used three ways below: as input to the polygon slope test, to derive the
        ' slope angle dAngle, and as a pass-through argument to every volume and area routine.
        vluePdMj = GetGirderXS(CurGraphy, CurEle)
        ' isCalcSlope is a class-level field, so it is stored before the early exit and stays
        ' visible to CalcPolygonDLL and to any later code.
        isCalcSlope = isCalcPolygon(CurEle, vluePdMj, colGirder)
        ' Any one of these five conditions sends the element down the polygon path. Only
        ' rectangular girders with a straight, non-sloped line and midline reach the item loop
        ' below.
        If Not IsRect OrElse isCalcSlope OrElse IsSlopeArc OrElse IsNotLineCpt OrElse IsNotMidLineCpt Then
            CalcPolygonDLL()
            Exit Sub
        End If
        ' Converts the factor to degrees as acos(1/vluePdMj). For example, a factor of 1 gives
        ' acos(1) = 0 degrees, a factor of 2 gives acos(0.5) = 60 degrees, and 1.0353 gives about
        ' 15 degrees. The angle is recorded in the g_qxjd characteristic and passed to
        ' GetBigBiasInstanceRemark for the side remarks.
        dAngle = Math.Acos(1 / vluePdMj) * 180 / Math.PI

        Dim colParam1 As New Collection
        Dim colParam2 As New Collection
        Dim colParam3 As New Collection
        ' The end cross walls are found once here from colTwall and handed to almost every volume
        ' and area routine in the loop.
        Dim colEndCrossWall As Collection = GetGirderEndCrossWall(CurEle, colTwall)

        ' Integer.MaxValue acts as a no-limit default. If GetConditionValue leaves a value
        ' untouched, it stays far above any real dimension, so the later "value <= limit" tests
        ' pass. Each plain value belongs to the first side and each QD value to the second side.
        Dim zhValue As Double = Integer.MaxValue
        Dim zhValueQD As Double = Integer.MaxValue
        Dim strCondition1 As String = "ConditionName1"
        ' GetConditionValue receives the condition name and fills the two side values. zhValue is
        ' later compared with the storey height zcHeight.
        GetConditionValue(strCondition1, zhValue, zhValueQD)

        Dim lxValue1 As Double = Integer.MaxValue
        Dim lxValue2 As Double = Integer.MaxValue
        ' lxValue1 belongs to the first side and lxValue2 to the second side. They are only used
        ' by the KJLGD-family items, where the two must be equal for a shared calculation.
        GetConditionValue(strCondition1, lxValue1, lxValue2)

        Dim WValue As Double = Integer.MaxValue
        Dim WValueQD As Double = Integer.MaxValue
        Dim strCondition2 As String = "ConditionName2"
        ' WValue and WValueQD are the per-side limits that boardThick is checked against in the
        ' threshold loops.
        GetConditionValue(strCondition2, WValue, WValueQD)

        Dim zDValue As Double = Integer.MaxValue
        Dim zDValueQD As Double = Integer.MaxValue
        Dim strCondition3 As String = "ConditionName3"
        ' zDValue and zDValueQD are area limits compared with Width * Height, which is why they
        ' are scaled by 1000 twice below rather than once.
        GetConditionValue(strCondition3, zDValue, zDValueQD)

        Dim IsArc As Boolean = False
        Dim IsArcQD As Boolean = False
        Dim strSizeCondition As String = ""
        ' Fills the per-side arc flags from the size condition, using the current Height and
        ' Width. Matching flags are one of the requirements for sharing a calculation between the
        ' two sides.
        GetSizeConditionValue(strSizeCondition, Height, Width, IsArc, IsArcQD)

        ' Scales each length limit by 1000 and rounds to 4 decimals away from zero, for example
        ' 3.6 becomes 3600. The rounding removes floating-point noise, so the equality tests
        ' between sides (zhValue = zhValueQD and so on) are not upset by tiny differences. An
        ' untouched sentinel becomes 2147483647000, which still reads as no limit.
        zhValue = Math.Round(zhValue * 1000, 4, MidpointRounding.AwayFromZero)
        zhValueQD = Math.Round(zhValueQD * 1000, 4, MidpointRounding.AwayFromZero)
        lxValue1 = Math.Round(lxValue1 * 1000, 4, MidpointRounding.AwayFromZero)
        lxValue2 = Math.Round(lxValue2 * 1000, 4, MidpointRounding.AwayFromZero)
        WValue = Math.Round(WValue * 1000, 4, MidpointRounding.AwayFromZero)
        WValueQD = Math.Round(WValueQD * 1000, 4, MidpointRounding.AwayFromZero)
        ' Area limits are scaled by 1000 * 1000. For example, 0.3 becomes 300000, which a 300 by
        ' 600 section (Width * Height = 180000) stays under.
        zDValue = Math.Round(zDValue * 1000 * 1000, 4, MidpointRounding.AwayFromZero)
        zDValueQD = Math.Round(zDValueQD * 1000 * 1000, 4, MidpointRounding.AwayFromZero)

        ' Outputs of CalcModulePoleArea. dPoleArea, dPoleValue1, dPoleValue3 and dPoleValue4,
        ' together with both collections, go to the Jsj, SMZS and top-area routines. dPoleValue2
        ' and dPoleValue5 go to the ZS routine, and dPoleValue5 also goes to the top-area routine.
        Dim dPoleArea As Double = 0
        Dim dPoleValue1 As Double = 0
        Dim dPoleValue2 As Double = 0
        Dim dPoleValue3 As Double = 0
        Dim dPoleValue4 As Double = 0
        Dim dPoleValue5 As Double = 0
        Dim colPoleValue1 As New Collection
        Dim colPoleValue2 As New Collection
        ' Computed once before the loop, with the False flag, CGCondition and zcDownHeight. It
        ' fills the five pole values and both pole collections, which several items then share
        ' instead of recomputing.
        dPoleArea = CalcModulePoleArea(CurEle, colKQZ, colTwall, False, CGCondition, zcDownHeight, dPoleValue1, dPoleValue2, dPoleValue3, dPoleValue4, dPoleValue5, colPoleValue1, colPoleValue2)

        AddParam(colParam2, colParam1)
        AddParam(colParam3, colParam1)
        Dim colParam4 As Collection = Nothing
        Dim colParam5 As Collection = Nothing
        AddParam(colParam1, colParam4)
        AddParam(colParam2, colParam5)

        ' Builds the girder's area block from its midline. The board-thickness lookup and the
        ' volume routines (CalcDllVol, CalcGirderCGVol, CalcKjlLtVol) all use this block.
        Dim GirderAreaObj As CADLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(CurEle, GriderMidLine, True)

        Dim tkVluePdMj As Double = 0
        ' Finds the thickest floor board meeting this girder within colFloor, using the area block
        ' and the factor. The result is rounded to 4 decimals because it is compared with WValue
        ' and WValueQD in the threshold loops.
        Dim boardThick As Double = GetGirderThickestBoard(CurEle, vluePdMj, GirderAreaObj, colFloor, tkVluePdMj)
        boardThick = Math.Round(boardThick, 4, MidpointRounding.AwayFromZero)

        ' Wall sides running parallel to the girder's midline. Passed to every area, ZS, SMZS and
        ' top-area routine.
        Dim colWallSideParallel() As CADLib.GraphicsBlock = GetWallSideParallelMidLine(CurEle, False)

        ' Parameters from colTYTG, read once and shared by all item routines that take
        ' ColtytgValue.
        Dim ColtytgValue As Collection = GetTYTGParam(colTYTG)

        ' Uses the Medium detail-level solid only to get the LJY parameters. The KJLSJL item
        ' fetches its own Fine-level solids separately.
        Dim girderSolid As Solid = CalcGeometry3D.GetSolid(CurEle, ViewDetailLevel.Medium)
        Dim colLjyValue As Collection = GetLJYParam(CurEle, girderSolid, colLJY)

        Dim colParallel2 As New Collection
        ' Returns the parallel girders and fills colParallel2 as a second output. The area
        ' routines take both.
        Dim ColParallelGirder As Collection = GetParallelGirderParam(CurEle, colGirder, colParallel2)

        Dim NeedCalculateGirderLines As Collection = Nothing
        Dim NeedCalcDTLines() As CADLib.GraphicsBlock = Nothing
        ' Returns the DT lines to be calculated and fills NeedCalculateGirderLines by reference.
        ' Both are passed on together to the area-type routines.
        NeedCalcDTLines = GetNeedCalcDTLines(CurEle, colGirder, NeedCalculateGirderLines)

        Dim colIntersectFloor As New Collection
        Dim ColInstersectColL As New Collection
        ' Splits colFloor into the boards that intersect the girder and their matching collection.
        ' Both are passed to the volume routines.
        GetIntersectBoard(colFloor, colIntersectFloor, ColInstersectColL)

        Dim ColMjGirder As New Collection
        Dim ColMjrInstL As New Collection
        ' Collects the girders meeting CurEle and their instance data. The length and area
        ' routines use these for deductions.
        GetMouldIntersect(CurEle, colGirder, ColMjGirder, ColMjrInstL)

        Dim colAreaface2 As New List(Of Face)
        Dim objColGirder2 As Face = Nothing
        Dim colGirder2 As New List(Of Face)
        Dim hvacLength As Double = 0
        Dim hvacMaxHeight As Double = 0
        Dim hvacMinHeight As Double = 0
        Dim mjrInst As Collection = Nothing
        Dim vluePdMj3 As Double = 0
        Dim vluePdMj1 As Double = 0

        ' Fills the face lists. objColGirder2 receives a single face, colAreaface2 and colGirder2
        ' receive collections, and the numeric outputs receive lengths and heights.
        GetPolygonGirderMBLength(m_app, CurEle, hvacLength, hvacMaxHeight, hvacMinHeight, mjrInst, objColGirder2,
                                 vluePdMj3, vluePdMj1, colAreaface2, colGirder2)
        ' Appends the single face to colAreaface2, so the area routines see it inside the list as
        ' well as through their separate objColGirder2 argument.
        colAreaface2.Add(objColGirder2)

        Dim TJValue = 0.0
        Dim TJ1Value As String = ""

        ' Reads the component class name under the "Acube" key for this element. GetTQD uses it
        ' next to fill AcubeValue.
        Dim Acube As String = MemoryProperDataClass.GetComponentClassName(CurEle, m_doc, "Acube")
        Dim AcubeValue As String = String.Empty

        ' A value of -1 means not found. GetTQD overwrites these when it locates TQD data, and
        ' GetgirderTJ1 then derives TJ1Value and TJValue from TJNValue for the KJLKJLLTTJ volume
        ' item.
        Dim TJNValue As Integer = -1
        Dim TJZValue As Integer = -1
        Dim TQDValue As String = ""
        GetTQD(CurEle, Acube, TJNValue, TJZValue, AcubeValue, TQDValue)
        GetgirderTJ1(TJNValue, TJ1Value, TJValue)
        ' The IsMs flag from AcubeValue is used for both the TQD characteristic and the TQD
        ' remark.
        Dim bIsMs As Boolean = IsMs(AcubeValue)

        ' pfid stays 0 for a single-component calculation and is otherwise looked up in
        ' colHBLfids. Only the first-label/GZLTJTUPH item copies it into its result.
        Dim pfid As Integer = 0
        If IsSingleComponentCalc = False Then
            pfid = GetGriderPfid1(CurEle, colHBLfids)
        End If
        ' json is never set to True in this method, so every "Not json" test below passes. It is
        ' still passed through to the helpers.
        Dim json = False
        ' The item codes for the current type. OrderCountItem reorders them in place before the
        ' loop, which fixes the order in which results are added to colT01 and colT02.
        Dim ColJSON As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        ' Both lists are keyed by item code. VB Collection.Add raises an error on a duplicate key,
        ' so each code can be added only once per list and per call.
        Dim colT01 As Collection = New Collection
        Dim colT02 As Collection = New Collection

        OrderCountItem(ColJSON)
        ' Starts at 0 and is passed to the volume routines for every volume item in the loop.
        Dim dblPerimeter = 0.0
        Dim curType As String = MemoryProperDataClass.CurType

        ' The codes that apply. The loop uses it as a key filter over ColJSON.
        Dim colItemRule As Collection = GetAppliedCountItem()

        ' The modes come in pairs: method1 to method4 for the first side and method5 to method8
        ' for the second, covering the same four codes. Pairs (1,5), (2,6), (3,7) and (4,8) must
        ' match before several items share one calculation.
        Dim method1 As CalcMethod
        Dim method2 As CalcMethod
        Dim method3 As CalcMethod
        Dim method4 As CalcMethod
        Dim method5 As CalcMethod
        Dim method6 As CalcMethod
        Dim method7 As CalcMethod
        Dim method8 As CalcMethod

        Dim Characte As String = ""

        method1 = GetMethodValue("KJLZC")
        method2 = GetMethodValue("KJLLT")
        method3 = GetMethodValue("KJLBJ")
        method4 = GetMethodValue("KJLWJGJ")

        ' Same four codes as above, read from the QD side.
        method5 = GetMethodQDValue("KJLZC")
        method6 = GetMethodQDValue("KJLLT")
        method7 = GetMethodQDValue("KJLBJ")
        method8 = GetMethodQDValue("KJLWJGJ")

        ' Characte is built up in this order: element characteristics, TQD data, category, slope
        ' angle, xzmb, storey height in metres and annotations. It is complete before the loop, so
        ' every result created in the loop starts with the same text.
        AddCharacteristic(CurEle, Characte)

        AddTQDCharacteristic(TJNValue, TJZValue, bIsMs, TQDValue, Characte)

        ' The category is read from the element's type (GetTypeId), not from the instance.
        Dim category As String = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(CurEle.GetTypeId()), "category", m_doc)

        AddCharacteristic("category", category, Characte)

        ' Stores the angle as text, for example "60" for a factor of 2.
        AddCharacteristic("g_qxjd", CStr(dAngle), Characte)

        AddCharacteristic("xzmb", "白模", Characte)

        ' The storey height is stored in metres, for example zcHeight 4500 becomes 4.5.
        AddCharacteristic("zcHeight", CTDbl(zcHeight / 1000), Characte)

        AddAnnotation(CurEle, Characte)

        ' In KJLGD mode every limit goes back to the no-limit sentinel and both arc flags are
        ' cleared. This happens after the scaling, so the values are plain Integer.MaxValue, which
        ' still exceeds any dimension. All later limit tests therefore pass, and the arc flags
        ' always match between sides.
        If method1.mode = "KJLGD" Then
            zhValue = Integer.MaxValue
            zhValueQD = Integer.MaxValue
            lxValue1 = Integer.MaxValue
            lxValue2 = Integer.MaxValue
            WValue = Integer.MaxValue
            WValueQD = Integer.MaxValue
            zDValue = Integer.MaxValue
            zDValueQD = Integer.MaxValue

            IsArc = False
            IsArcQD = False
        End If

        ' Each code is handled at most once. Codes outside colItemRule are skipped, and codes that
        ' reach Case Else are reset but never added to either list.
        For Each colJsonData As String In ColJSON

            ' Collection.Contains tests keys, so colItemRule must be keyed by item code for this
            ' filter to match.
            If colItemRule.Contains(colJsonData) Then
                ' A fresh collection for each code, so check content gathered by
                ' GetDedectionsCheckContent does not carry over between items.
                Dim JsonCollect = New Collection

                ' Two fresh results for each code: CalcResult goes to the first list and CalcQD to
                ' the second. Both start with the same characteristic and the same remark from
                ' GetRemark.
                Dim CalcResult As New CalcResult
                CalcResult.characteristic = Characte
                CalcResult.remark = GetRemark(CurEle, CurValue.cptClass, colJsonData)
                Dim CalcQD As New CalcResult
                CalcQD.characteristic = Characte
                CalcQD.remark = GetRemark(CurEle, CurValue.cptClass, colJsonData)

                Select Case colJsonData

                    ' Cross-section area in metres squared. For Width 300 and Height 600 the
                    ' formula reads "1×0.3×0.6" and the result is 0.18. The same object goes into
                    ' both lists.
                    Case "KJLZCKD"

                        CalcResult.formula = "1" + "×" & CTDbl(Width / 1000) & "×" & CTDbl(Height / 1000)
                        CalcResult.result = Width / 1000 * Height / 1000

                        GetDedectionsCheckContent(CurEle, JsonCollect, MemoryProperDataClass.CurType, colJsonData, CalcResult)

                        colT01.Add(CalcResult, colJsonData)
                        colT02.Add(CalcResult, colJsonData)

                    ' Shows the pattern most cases follow. If isQDDERule is off, nothing is added
                    ' for the code. If the user rule is shared (Res True), one calculation goes
                    ' into both lists. Otherwise colCalcHc1 drives CalcResult and colCalcHc2
                    ' drives CalcQD.
                    Case "KJLZCZD", "KJLZCZH"

                        If isQDDERule = False Then Continue For
                        Dim colCalcHc1 As ArrayList = Nothing
                        Dim colCalcHc2 As ArrayList = Nothing

                        ' Fills the two per-side rule lists by reference. The Boolean result
                        ' decides whether one calculation can stand for both sides.
                        Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)

                        ' The same CalcResult object is added to both lists, so anything that
                        ' later changes one entry also changes the other.
                        If Res Then
                            CalcGirderLen(colCalcHc1, ColMjGirder, CalcResult, colJsonData)
                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcResult, colJsonData)
                        Else

                            CalcGirderLen(colCalcHc1, ColMjGirder, CalcResult, colJsonData)

                            CalcGirderLen(colCalcHc2, ColMjGirder, CalcQD, colJsonData)

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcQD, colJsonData)

                        End If

                    ' Volume of the element, summed over its Fine-level solids whose graphics
                    ' style has the name shown. Solids with no graphics style or any other style
                    ' are ignored.
                    Case "KJLSJL"
                        Dim girderLen As Double = 0
                        Dim ModelSolid() As Solid

                        ModelSolid = CalcGeometry3D.GetSolids(CurEle, False, ViewDetailLevel.Fine)
                        For Each objSolid As Solid In ModelSolid
                            Dim girderGs As GraphicsStyle = PubModule.m_doc.GetElement(objSolid.GraphicsStyleId)
                            If Not girderGs Is Nothing Then
                                If girderGs.Name = "横截面2D" Then
                                    ' Revit reports volume in cubic feet. Multiplying by 304.8
                                    ' three times gives cubic millimetres, so 1 cubic foot becomes
                                    ' 28316846.592.
                                    girderLen = girderLen + objSolid.Volume * 304.8 * 304.8 * 304.8
                                End If
                            End If
                        Next

                        ' Dividing by 1000 three times turns cubic millimetres into cubic metres,
                        ' so 1 cubic foot gives about 0.0283. The formula is just that single
                        ' number.
                        CalcResult.formula = CTDbl(girderLen / 1000 / 1000 / 1000)
                        CalcResult.result = girderLen / 1000 / 1000 / 1000

                        GetDedectionsCheckContent(CurEle, JsonCollect, MemoryProperDataClass.CurType, colJsonData, CalcResult)

                        ' AddResult records a single result for both lists in one call.
                        AddResult(colT01, colT02, CalcResult, colJsonData)

                    ' Adds the TQD remark and pfid before checking isQDDERule. When the rule is
                    ' off, that work is dropped because Continue For skips adding anything.
                    Case "°Ë", "GZLTJTUPH"

                        AddTQDRemark(TJNValue, TJZValue, bIsMs, TQDValue, CalcResult, CalcQD)

                        CalcResult.pfid = pfid

                        Dim ConIf As String = "熾綴崝眴維蕗煿"
                        Dim Characte1 As String = ""
                        If isQDDERule = False Then Continue For
                        Dim colCalcHc1 As ArrayList = Nothing
                        Dim colCalcHc2 As ArrayList = Nothing

                        Dim Characte2 As String = ""
                        Dim Characte3 As String = ""
                        ' Builds the per-side remark prefixes Characte2 and Characte3 from the
                        ' floor parameters' two calc conditions and the slope angle dAngle.
                        GetBigBiasInstanceRemark(ConIf, Characte1, floorParam.calcCondition, floorParam.calcConditionQD, dAngle, Characte2, Characte3)

                        Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)

                        If Res Then

                            ' One volume calculation serves both sides. CalcQD then takes its
                            ' check content, formula and result from CalcResult instead of
                            ' recomputing them.
                            CalcDllVol(GirderAreaObj, vluePdMj, json, colCalcHc1, dblPerimeter, ColMjGirder, colIntersectFloor, colIntersectFloor, colEndCrossWall, ColParallelGirder, ColtytgValue, CalcResult, colJsonData)

                            CalcQD.col3DCheckAddContent = CalcResult.col3DCheckAddContent
                            CalcQD.col3DCheckDedContent = CalcResult.col3DCheckDedContent

                            ' The order matters here. CalcQD's remark is built from CalcResult's
                            ' remark before Characte2 is prepended, so each side carries only its
                            ' own prefix. Swapping the two lines would give the second side both
                            ' prefixes.
                            CalcQD.remark = Characte3 & CalcResult.remark
                            CalcResult.remark = Characte2 & CalcResult.remark

                            CalcQD.formula = CalcResult.formula
                            CalcQD.result = CalcResult.result

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcQD, colJsonData)

                        Else

                            ' Separate calculations: the first side with colCalcHc1 into
                            ' CalcResult, the second with colCalcHc2 into CalcQD. Each then gets
                            ' its own prefix.
                            CalcDllVol(GirderAreaObj, vluePdMj, json, colCalcHc1, dblPerimeter, ColMjGirder, colIntersectFloor, colIntersectFloor, colEndCrossWall, ColParallelGirder, ColtytgValue, CalcResult, colJsonData)

                            CalcDllVol(GirderAreaObj, vluePdMj, json, colCalcHc2, dblPerimeter, ColMjGirder, colIntersectFloor, colIntersectFloor, colEndCrossWall, ColParallelGirder, ColtytgValue, CalcQD, colJsonData)

                            CalcQD.remark = Characte3 & CalcQD.remark
                            CalcResult.remark = Characte2 & CalcResult.remark

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcQD, colJsonData)

                        End If

                    ' When amounts are split by height and a side's storey height exceeds
                    ' CGCondition, that height is appended to the remark between two "≦" marks.
                    ' For example, zcHeight 4500 against 3600 marks the first side only.
                    Case "KJLXZCD"

                        Dim ConIf As String = "熾綴崝眴維蕗煿"
                        Dim Characte1 As String = ""

                        If isGirderAmountByHeight AndAlso zcHeight > CGCondition Then
                            CalcResult.remark += "≦" & CTDbl(zcHeight) & "≦"
                        End If
                        If isGirderAmountByHeight AndAlso zcHeightQD > CGCondition Then
                            CalcQD.remark += "≦" & CTDbl(zcHeightQD) & "≦"
                        End If

                        If isQDDERule Then
                            Dim colCalcHc1 As ArrayList = Nothing
                            Dim colCalcHc2 As ArrayList = Nothing

                            Dim Characte2 As String = ""
                            Dim Characte3 As String = ""
                            GetBigBiasInstanceRemark(ConIf, Characte1, floorParam.calcCondition, floorParam.calcConditionQD, dAngle, Characte2, Characte3)

                            Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)

                            ' Sharing needs a shared rule and equal storey heights on both sides.
                            ' Otherwise each side is calculated with its own rule list.
                            If Res AndAlso zcHeight = zcHeightQD Then

                                CalcDllVol(GirderAreaObj, vluePdMj, json, colCalcHc1, dblPerimeter, ColMjGirder, colIntersectFloor, colIntersectFloor, colEndCrossWall, ColParallelGirder, ColtytgValue, CalcResult, colJsonData)

                                CalcQD.remark = Characte3 & CalcResult.remark
                                CalcResult.remark = Characte2 & CalcResult.remark

                                CalcQD.formula = CalcResult.formula
                                CalcQD.result = CalcResult.result

                                colT01.Add(CalcResult, colJsonData)
                                colT02.Add(CalcQD, colJsonData)

                            Else

                                CalcDllVol(GirderAreaObj, vluePdMj, json, colCalcHc1, dblPerimeter, ColMjGirder, colIntersectFloor, colIntersectFloor, colEndCrossWall, ColParallelGirder, ColtytgValue, CalcResult, colJsonData)

                                CalcDllVol(GirderAreaObj, vluePdMj, json, colCalcHc2, dblPerimeter, ColMjGirder, colIntersectFloor, colIntersectFloor, colEndCrossWall, ColParallelGirder, ColtytgValue, CalcQD, colJsonData)

                                CalcQD.remark = Characte3 & CalcQD.remark
                                CalcResult.remark = Characte2 & CalcResult.remark

                                colT01.Add(CalcResult, colJsonData)
                                colT02.Add(CalcQD, colJsonData)

                            End If
                        Else
                            ' With the rule off, only the check content is gathered and the result
                            ' is recorded empty for both lists.
                            GetDedectionsCheckContent(CurEle, JsonCollect, MemoryProperDataClass.CurType, colJsonData, CalcResult)

                            AddResult(colT01, colT02, CalcResult, colJsonData)
                        End If

                    ' Sharing needs a shared rule, equal storey heights and matching mode pairs
                    ' (3,7), (4,8) and (1,5). In either branch the volume is computed only when
                    ' the height exceeds CGCondition and the side's mode is not "GJ3899".
                    ' Otherwise the empty result is still added.
                    Case "KJLFLZZC"

                        If isQDDERule = False Then Continue For
                        Dim colCalcHc1 As ArrayList = Nothing
                        Dim colCalcHc2 As ArrayList = Nothing

                        Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)

                        If Res AndAlso zcHeight = zcHeightQD AndAlso method7.mode = method3.mode AndAlso
                            method4.mode = method8.mode AndAlso method1.mode = method5.mode AndAlso zcHeight = zcHeightQD Then
                            If zcHeight > CGCondition Then
                                If Not json AndAlso method3.mode <> "GJ3899" Then

                                    ' The first side uses zcHeight, colCalcHc1 and the modes of
                                    ' method4 and method1. Characte is passed in as well.
                                    CalcGirderCGVol(CurEle, vluePdMj, zcHeight, GirderAreaObj, dblPerimeter, CGCondition, colCalcHc1, method4.mode, method1.mode, ColMjGirder, colIntersectFloor, ColInstersectColL, colEndCrossWall, ColParallelGirder, ColtytgValue, colJsonData, CalcResult, Characte)

                                End If
                            End If

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcResult, colJsonData)
                        Else
                            If zcHeight > CGCondition Then
                                If Not json AndAlso method3.mode <> "GJ3899" Then

                                    CalcGirderCGVol(CurEle, vluePdMj, zcHeight, GirderAreaObj, dblPerimeter, CGCondition, colCalcHc1, method4.mode, method1.mode, ColMjGirder, colIntersectFloor, ColInstersectColL, colEndCrossWall, ColParallelGirder, ColtytgValue, colJsonData, CalcResult, Characte)

                                End If
                            End If

                            ' The second side mirrors the first with zcHeightQD, colCalcHc2, the
                            ' method7 test and the modes of method8 and method5.
                            If zcHeightQD > CGCondition Then
                                If Not json AndAlso method7.mode <> "GJ3899" Then

                                    CalcGirderCGVol(CurEle, vluePdMj, zcHeightQD, GirderAreaObj, dblPerimeter, CGCondition, colCalcHc2, method8.mode, method5.mode, ColMjGirder, colIntersectFloor, ColInstersectColL, colEndCrossWall, ColParallelGirder, ColtytgValue, colJsonData, CalcQD, Characte)

                                End If
                            End If

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcQD, colJsonData)

                        End If

                    ' Sharing needs a shared rule plus equal storey height, zh, W and zD limits
                    ' and arc flags on both sides. The remark prefixes come from the slope angle,
                    ' as in the volume items.
                    Case "KJLHDZD", "KJLHDZH"
                        Dim ConIf As String = "熾綴崝眴維蕗煿"
                        Dim Characte1 As String = ""
                        If isQDDERule = False Then Continue For

                        Dim colCalcHc1 As ArrayList = Nothing
                        Dim colCalcHc2 As ArrayList = Nothing
                        Dim Characte2 As String = ""
                        Dim Characte3 As String = ""
                        GetBigBiasInstanceRemark(ConIf, Characte1, floorParam.calcCondition, floorParam.calcConditionQD, dAngle, Characte2, Characte3)
                        Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)
                        If Res AndAlso zcHeight = zcHeightQD AndAlso zhValue = zhValueQD AndAlso
                            WValue = WValueQD AndAlso zDValue = zDValueQD AndAlso IsArc = IsArcQD Then

                            ' Each side's W, zD and zh limits and arc flag go in as the last four
                            ' arguments. The Nothing argument sits where the other routines take
                            ' nothing either.
                            CalcDllArea(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, zcHeight, colCalcHc1,
                                 boardThick, colParallel2, ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue, Nothing, colLjyValue, CalcResult, colJsonData, WValue, zDValue, zhValue, IsArc)
                            CalcQD.col3DCheckAddContent = CalcResult.col3DCheckAddContent
                            CalcQD.col3DCheckDedContent = CalcResult.col3DCheckDedContent

                            CalcQD.remark = Characte3 & CalcResult.remark
                            CalcResult.remark = Characte2 & CalcResult.remark

                            CalcQD.formula = CalcResult.formula
                            CalcQD.result = CalcResult.result

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcQD, colJsonData)
                        Else

                            ' The first side uses zcHeight, colCalcHc1 and the plain limits. The
                            ' second side, below, uses zcHeightQD, colCalcHc2 and the QD limits.
                            CalcDllArea(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, zcHeight, colCalcHc1,
                                boardThick, colParallel2, ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue, Nothing, colLjyValue, CalcResult, colJsonData, WValue, zDValue, zhValue, IsArc)
                            CalcDllArea(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, zcHeightQD, colCalcHc2,
                                boardThick, colParallel2, ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue, Nothing, colLjyValue, CalcQD, colJsonData, WValueQD, zDValueQD, zhValueQD, IsArcQD)

                            CalcQD.remark = Characte3 & CalcQD.remark
                            CalcResult.remark = Characte2 & CalcResult.remark

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcQD, colJsonData)

                        End If

                    ' The Jsj calculation uses the pole values computed before the loop, so the
                    ' pole work is not repeated for this item.
                    Case "KJLJSJ"
                        If isQDDERule = False Then Continue For
                        Dim colCalcHc1 As ArrayList = Nothing
                        Dim colCalcHc2 As ArrayList = Nothing

                        Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)
                        If Res Then

                            ' Shared rule: one calculation, with the same object placed in both
                            ' lists.
                            CalcDllJsj(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, colCalcHc1,
                                boardThick, colParallel2, ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue, Nothing, colLjyValue,
                                dPoleValue3, dPoleValue4, colPoleValue2, dPoleArea, dPoleValue1, colPoleValue1, CalcResult, colJsonData)
                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcResult, colJsonData)

                        Else

                            CalcDllJsj(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, colCalcHc1,
                               boardThick, colParallel2, ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue, Nothing, colLjyValue,
                               dPoleValue3, dPoleValue4, colPoleValue2, dPoleArea, dPoleValue1, colPoleValue1, CalcResult, colJsonData)

                            CalcDllJsj(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, colCalcHc2,
                               boardThick, colParallel2, ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue, Nothing, colLjyValue,
                               dPoleValue3, dPoleValue4, colPoleValue2, dPoleArea, dPoleValue1, colPoleValue1, CalcQD, colJsonData)

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcQD, colJsonData)
                        End If

                    ' The ZS calculation takes dPoleValue5 and dPoleValue2 with both pole
                    ' collections. It takes no storey height or limits.
                    Case "KJLZSJGTZS"

                        If isQDDERule = False Then Continue For
                        Dim colCalcHc1 As ArrayList = Nothing
                        Dim colCalcHc2 As ArrayList = Nothing

                        Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)

                        If Res Then

                            CalcDllZS(colAreaface2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, colCalcHc1,
                                NeedCalculateGirderLines, colParallel2, ColParallelGirder, colEndCrossWall, colLjyValue, dPoleValue5, colPoleValue2, dPoleValue2, colPoleValue1, CalcResult, colJsonData)
                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcResult, colJsonData)
                        Else

                            CalcDllZS(colAreaface2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, colCalcHc1,
                              NeedCalculateGirderLines, colParallel2, ColParallelGirder, colEndCrossWall, colLjyValue, dPoleValue5, colPoleValue2, dPoleValue2, colPoleValue1, CalcResult, colJsonData)

                            CalcDllZS(colAreaface2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, colCalcHc2,
                             NeedCalculateGirderLines, colParallel2, ColParallelGirder, colEndCrossWall, colLjyValue, dPoleValue5, colPoleValue2, dPoleValue2, colPoleValue1, CalcQD, colJsonData)
                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcQD, colJsonData)

                        End If

                    ' The SMZS calculation uses the same pole values as Jsj plus the single face
                    ' objColGirder2.
                    Case "KJLSMZS"
                        If isQDDERule = False Then Continue For
                        Dim colCalcHc1 As ArrayList = Nothing
                        Dim colCalcHc2 As ArrayList = Nothing

                        Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)

                        If Res Then

                            CalcDllSMZS(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, colCalcHc1, NeedCalculateGirderLines, colEndCrossWall, colLjyValue, colParallel2, ColParallelGirder, dPoleValue3, dPoleValue4, colPoleValue2, dPoleArea, dPoleValue1, colPoleValue1, CalcResult, colJsonData)
                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcResult, colJsonData)

                        Else

                            CalcDllSMZS(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, colCalcHc1, NeedCalculateGirderLines, colEndCrossWall, colLjyValue, colParallel2, ColParallelGirder, dPoleValue3, dPoleValue4, colPoleValue2, dPoleArea, dPoleValue1, colPoleValue1, CalcResult, colJsonData)
                            CalcDllSMZS(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, colCalcHc2, NeedCalculateGirderLines, colEndCrossWall, colLjyValue, colParallel2, ColParallelGirder, dPoleValue3, dPoleValue4, colPoleValue2, dPoleArea, dPoleValue1, colPoleValue1, CalcQD, colJsonData)

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcQD, colJsonData)

                        End If

                    ' If the current rule name lacks the marker text and CGCondition is 0, the
                    ' item is recorded empty for both lists and Exit Select skips the calculation.
                    Case "KJLDTJMJ", "KJLDTJMJZH"

                        If Not CurCalcRuleName.Contains("热抖崝") AndAlso CGCondition = 0 Then

                            GetDedectionsCheckContent(CurEle, JsonCollect, MemoryProperDataClass.CurType, colJsonData, CalcResult)

                            AddResult(colT01, colT02, CalcResult, colJsonData)
                            Exit Select

                        End If

                        Dim ConIf As String = "熾綴崝眴維蕗煿"
                        Dim Characte1 As String = ""

                        If isQDDERule = False Then Continue For
                        Dim colCalcHc1 As ArrayList = Nothing
                        Dim colCalcHc2 As ArrayList = Nothing

                        Dim Characte2 As String = ""
                        Dim Characte3 As String = ""
                        GetBigBiasInstanceRemark(ConIf, Characte1, floorParam.calcCondition, floorParam.calcConditionQD, dAngle, Characte2, Characte3)

                        Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)

                        ' Sharing needs a shared rule, equal heights, matching mode pairs (2,6),
                        ' (1,5) and (4,8), equal zh, W and zD limits and equal arc flags.
                        If Res AndAlso zcHeight = zcHeightQD AndAlso method2.mode = method6.mode AndAlso method1.mode = method5.mode AndAlso
                             method4.mode = method8.mode AndAlso zhValue = zhValueQD AndAlso
                             WValue = WValueQD AndAlso zDValue = zDValueQD AndAlso IsArc = IsArcQD Then

                            ' Mode "GJ3899" on method2 skips the calculation. CalcResult then
                            ' stays empty, and its empty formula and result are still copied to
                            ' CalcQD.
                            If method2.mode <> "GJ3899" Then
                                CalcDllCGArea(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, zcHeight, colCalcHc1,
                                  boardThick, colParallel2, ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue, Nothing, colLjyValue, method1, method4, CalcResult, colJsonData, zhValue, WValue, zDValue, IsArc, Characte)
                            End If

                            CalcQD.col3DCheckAddContent = CalcResult.col3DCheckAddContent
                            CalcQD.col3DCheckDedContent = CalcResult.col3DCheckDedContent

                            CalcQD.remark = Characte3 & CalcResult.remark
                            CalcResult.remark = Characte2 & CalcResult.remark

                            CalcQD.formula = CalcResult.formula
                            CalcQD.result = CalcResult.result

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcQD, colJsonData)

                        Else
                            ' The first side is gated by method2 and uses method1 and method4. The
                            ' second side below is gated by method6 and uses method5 and method8.
                            If method2.mode <> "GJ3899" Then
                                CalcDllCGArea(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, zcHeight, colCalcHc1, boardThick,
                                              colParallel2, ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue, Nothing, colLjyValue, method1,
                                              method4, CalcResult, colJsonData, zhValue, WValue, zDValue, IsArc, Characte)
                            End If

                            If method6.mode <> "GJ3899" Then
                                CalcDllCGArea(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, zcHeightQD, colCalcHc2, boardThick,
                            colParallel2, ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue, Nothing, colLjyValue, method5,
                            method8, CalcQD, colJsonData, zhValueQD, WValueQD, zDValueQD, IsArcQD, Characte)
                            End If

                            CalcQD.remark = Characte3 & CalcQD.remark
                            CalcResult.remark = Characte2 & CalcResult.remark

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcQD, colJsonData)
                        End If

                    ' These codes produce a collection of results per list instead of a single
                    ' result, one entry per height threshold that GetItemAddValue returns.
                    Case "KJLXZQDZD", "KJLXZQDZH"

                        Dim colOutCalcResult As New Collection
                        Dim colOutCalcQD As New Collection

                        If Not CurCalcRuleName.Contains("热抖崝") AndAlso CGCondition = 0 Then
                            GetDedectionsCheckContent(CurEle, JsonCollect, MemoryProperDataClass.CurType, colJsonData, CalcResult)

                            AddResult(colT01, colT02, CalcResult, colJsonData)
                            Exit Select

                        End If

                        Dim ConIf As String = "熾綴崝眴維蕗煿"
                        Dim Characte1 As String = ""

                        ' With the rule off, both empty collections are recorded through the
                        ' collection overload of AddResult.
                        If isQDDERule Then

                            Dim outColIn As Collection = Nothing
                            Dim OutColQD As Collection = Nothing

                            ' Fills outColIn and OutColQD with pairs: an odd position holds a
                            ' height threshold and the next position holds the key its result is
                            ' stored under.
                            GetItemAddValue(MemoryProperDataClass.CurType, colJsonData, "zcHeight", outColIn, OutColQD)

                            Dim colin As ArrayList = Nothing
                            Dim colQd As ArrayList = Nothing

                            ' Receives the two result remark fields directly instead of separate
                            ' strings, so the prefix sits in CalcResult and CalcQD before any
                            ' copies are made.
                            GetBigBiasInstanceRemark(ConIf, Characte1, floorParam.calcCondition, floorParam.calcConditionQD, dAngle, CalcResult.remark, CalcQD.remark)

                            Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colin, colQd)

                            ' Unlike the area items, this sharing test does not compare the arc
                            ' flags.
                            If Res AndAlso zcHeight = zcHeightQD AndAlso method2.mode = method6.mode AndAlso method1.mode = method5.mode AndAlso
                                 method4.mode = method8.mode AndAlso zhValue = zhValueQD AndAlso
                                 WValue = WValueQD AndAlso zDValue = zDValueQD Then
                                ' Caches computed results by threshold, so repeated thresholds
                                ' reuse a copy instead of recalculating.
                                Dim colCalcResultZD As New Collection

                                If outColIn.Count > 0 Then
                                    ' Walks pairs with Step 2. For outColIn = {3.6, "A", 3.6,
                                    ' "B"}, i = 1 computes for 3.6 and stores under "A", then i =
                                    ' 3 finds 3.6 cached and stores a copy under "B".
                                    For i As Integer = 1 To outColIn.Count Step 2
                                        If colCalcResultZD.Contains(outColIn(i)) Then
                                            CalcQD = colCalcResultZD(CStr(outColIn(i))).Copy()
                                            colOutCalcQD.Add(CalcQD.Copy(), outColIn(i + 1))
                                        Else
                                            Dim nameValue As Double
                                            ' Converts the threshold to the storey-height scale,
                                            ' for example 3.6 becomes 3600.
                                            nameValue = outColIn(i) * 1000

                                            ' Calculates only when the mode is not "GJ3899", the
                                            ' storey height is above the threshold and within
                                            ' zhValue, the section area is within zDValue and the
                                            ' board is within WValue. For example, zcHeight 4500
                                            ' with threshold 3600 and zhValue 8000 qualifies if
                                            ' the other limits hold.
                                            If method2.mode <> "GJ3899" AndAlso zcHeight > nameValue AndAlso zcHeight <= zhValue AndAlso Width * Height <= zDValue And boardThick <= WValue AndAlso Not json Then
                                                CalcGirderCGModule(CurEle, vluePdMj, colWallSideParallel, NeedCalcDTLines, nameValue, zhValue, colQd, method4.mode, method1.mode, NeedCalculateGirderLines, colEndCrossWall, ColParallelGirder, ColtytgValue, Nothing, colLjyValue, colJsonData, CalcQD, colAreaface2, objColGirder2, Characte, zcHeight, False)
                                            End If
                                            ' Copies are stored in both places, so later changes
                                            ' to CalcQD in the loop do not alter entries already
                                            ' added.
                                            colOutCalcQD.Add(CalcQD.Copy(), outColIn(i + 1))
                                            colCalcResultZD.Add(CalcQD.Copy(), outColIn(i))
                                        End If
                                    Next
                                End If

                                ' In this shared branch the second loop uses the same cache, so a
                                ' threshold already computed in the first loop is reused for the
                                ' second side.
                                If OutColQD.Count > 0 Then

                                    For i As Integer = 1 To OutColQD.Count Step 2
                                        If colCalcResultZD.Contains(OutColQD(i)) Then
                                            CalcResult = colCalcResultZD(CStr(OutColQD(i))).Copy()
                                            colOutCalcResult.Add(CalcResult.Copy(), OutColQD(i + 1))
                                        Else
                                            Dim nameValue As Double
                                            nameValue = OutColQD(i) * 1000

                                            If method6.mode <> "GJ3899" AndAlso zcHeightQD > nameValue AndAlso zcHeightQD <= zhValueQD AndAlso Width * Height <= zDValueQD And boardThick <= WValueQD AndAlso Not json Then
                                                CalcGirderCGModule(CurEle, vluePdMj, colWallSideParallel, NeedCalcDTLines, nameValue, zhValueQD, colQd, method8.mode, method5.mode, NeedCalculateGirderLines, colEndCrossWall, ColParallelGirder, ColtytgValue, Nothing, colLjyValue, colJsonData, CalcResult, colAreaface2, objColGirder2, Characte, zcHeightQD, False)
                                            End If
                                            colOutCalcResult.Add(CalcResult.Copy(), OutColQD(i + 1))
                                            colCalcResultZD.Add(CalcResult.Copy(), OutColQD(i))
                                        End If
                                    Next

                                End If
                                ' The first list receives the collection filled from outColIn, and
                                ' the second list receives the one filled from OutColQD.
                                colT01.Add(colOutCalcQD, colJsonData)
                                colT02.Add(colOutCalcResult, colJsonData)

                                Continue For

                            Else

                                ' The separate branch: the first loop uses colin, the plain limits
                                ' and methods 2, 4 and 1. The second loop uses its own cache with
                                ' colQd, the QD limits and methods 6, 8 and 5.
                                Dim colCalcResultZD As New Collection
                                If outColIn.Count > 0 Then
                                    For i As Integer = 1 To outColIn.Count Step 2
                                        If colCalcResultZD.Contains(outColIn(i)) Then
                                            CalcQD = colCalcResultZD(CStr(outColIn(i))).Copy()
                                            colOutCalcQD.Add(CalcQD.Copy(), outColIn(i + 1))
                                        Else
                                            Dim nameValue As Double
                                            nameValue = outColIn(i) * 1000
                                            If method2.mode <> "GJ3899" AndAlso zcHeight > nameValue AndAlso zcHeight <= zhValue AndAlso Width * Height <= zDValue And boardThick <= WValue AndAlso Not json Then
                                                CalcGirderCGModule(CurEle, vluePdMj, colWallSideParallel, NeedCalcDTLines, nameValue, zhValue, colin, method4.mode, method1.mode, NeedCalculateGirderLines, colEndCrossWall, ColParallelGirder, ColtytgValue, Nothing, colLjyValue, colJsonData, CalcQD, colAreaface2, objColGirder2, Characte, zcHeight, False)
                                            End If
                                            colOutCalcQD.Add(CalcQD.Copy(), outColIn(i + 1))
                                            colCalcResultZD.Add(CalcQD.Copy(), outColIn(i))
                                        End If
                                    Next
                                End If
                                Dim colCalcResultZH As New Collection
                                If OutColQD.Count > 0 Then
                                    For i As Integer = 1 To OutColQD.Count Step 2
                                        If colCalcResultZH.Contains(OutColQD(i)) Then
                                            CalcResult = colCalcResultZH(CStr(OutColQD(i))).Copy()
                                            colOutCalcResult.Add(CalcResult.Copy(), OutColQD(i + 1))
                                        Else
                                            Dim nameValue As Double
                                            nameValue = OutColQD(i) * 1000
                                            If method6.mode <> "GJ3899" AndAlso zcHeightQD > nameValue AndAlso zcHeightQD <= zhValueQD AndAlso Width * Height <= zDValueQD And boardThick <= WValueQD AndAlso Not json Then
                                                CalcGirderCGModule(CurEle, vluePdMj, colWallSideParallel, NeedCalcDTLines, nameValue, zhValueQD, colQd, method8.mode, method5.mode, NeedCalculateGirderLines, colEndCrossWall, ColParallelGirder, ColtytgValue, Nothing, colLjyValue, colJsonData, CalcResult, colAreaface2, objColGirder2, Characte, zcHeightQD, False)
                                            End If
                                            colOutCalcResult.Add(CalcResult.Copy(), OutColQD(i + 1))
                                            colCalcResultZH.Add(CalcResult.Copy(), OutColQD(i))
                                        End If
                                    Next
                                End If

                                colT01.Add(colOutCalcQD, colJsonData)
                                colT02.Add(colOutCalcResult, colJsonData)

                                Continue For
                            End If

                        Else

                            AddResult(colT01, colT02, colOutCalcQD, colOutCalcResult, colJsonData)
                        End If

                    ' Same threshold-pair layout as the previous group. Here the height test
                    ' compares against CGCondition, and CalcGirderCGModule receives CGCondition
                    ' followed by the scaled threshold.
                    Case "KJLXZZD", "KJLXZZH"
                        Dim colIn As New Collection
                        Dim colQD As New Collection

                        If Not CurCalcRuleName.Contains("热抖崝") AndAlso CGCondition = 0 Then

                            GetDedectionsCheckContent(CurEle, JsonCollect, MemoryProperDataClass.CurType, colJsonData, CalcResult)

                            AddResult(colT01, colT02, CalcResult, colJsonData)
                            Exit Select

                        End If

                        Dim ConIf As String = "熾綴崝眴維蕗煿"
                        Dim Characte1 As String = ""

                        If isQDDERule Then

                            Dim outColIn As Collection = Nothing
                            Dim OutColQD As Collection = Nothing

                            ' Fills outColIn and OutColQD in the same pair layout: a threshold,
                            ' then the key for its result.
                            GetItemAddValue(MemoryProperDataClass.CurType, colJsonData, "zcHeight", outColIn, OutColQD)

                            Dim colCalcHc1 As ArrayList = Nothing
                            Dim colCalcHc2 As ArrayList = Nothing

                            GetBigBiasInstanceRemark(ConIf, Characte1, floorParam.calcCondition, floorParam.calcConditionQD, dAngle, CalcResult.remark, CalcQD.remark)

                            Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)

                            If Res AndAlso zcHeight = zcHeightQD AndAlso method2.mode = method6.mode AndAlso method1.mode = method5.mode AndAlso
                                 method4.mode = method8.mode AndAlso zhValue = zhValueQD AndAlso
                                 WValue = WValueQD AndAlso zDValue = zDValueQD Then

                                ' One cache shared by both loops in this branch, as in the
                                ' previous group.
                                Dim colCalcResultZD As New Collection

                                If outColIn.Count > 0 Then
                                    For i As Integer = 1 To outColIn.Count Step 2
                                        If colCalcResultZD.Contains(outColIn(i)) Then
                                            CalcQD = colCalcResultZD(CStr(outColIn(i))).Copy()
                                            colQD.Add(CalcQD.Copy(), outColIn(i + 1))
                                        Else
                                            Dim nameValue As Double
                                            nameValue = outColIn(i) * 1000
                                            ' The height must exceed CGCondition and stay within
                                            ' zhValue. The area must be within zDValue and the
                                            ' board within WValue.
                                            If method2.mode <> "GJ3899" AndAlso zcHeight > CGCondition AndAlso zcHeight <= zhValue AndAlso Width * Height <= zDValue And boardThick <= WValue AndAlso Not json Then
                                                CalcGirderCGModule(CurEle, vluePdMj, colWallSideParallel, NeedCalcDTLines, CGCondition, nameValue, colCalcHc1, method4.mode, method1.mode, NeedCalculateGirderLines, colEndCrossWall, ColParallelGirder, ColtytgValue, Nothing, colLjyValue, colJsonData, CalcQD, colAreaface2, objColGirder2, Characte, zcHeight, False)
                                            End If
                                            colQD.Add(CalcQD.Copy(), outColIn(i + 1))
                                            colCalcResultZD.Add(CalcQD.Copy(), outColIn(i))
                                        End If
                                    Next
                                End If

                                If OutColQD.Count > 0 Then

                                    For i As Integer = 1 To OutColQD.Count Step 2
                                        If colCalcResultZD.Contains(OutColQD(i)) Then
                                            CalcResult = colCalcResultZD(CStr(OutColQD(i))).Copy()
                                            colIn.Add(CalcResult.Copy(), OutColQD(i + 1))
                                        Else
                                            Dim nameValue As Double
                                            nameValue = OutColQD(i) * 1000

                                            If method6.mode <> "GJ3899" AndAlso zcHeightQD > CGCondition AndAlso zcHeightQD <= zhValueQD AndAlso Width * Height <= zDValueQD And boardThick <= WValueQD AndAlso Not json Then
                                                CalcGirderCGModule(CurEle, vluePdMj, colWallSideParallel, NeedCalcDTLines, CGCondition, nameValue, colCalcHc2, method8.mode, method5.mode, NeedCalculateGirderLines, colEndCrossWall, ColParallelGirder, ColtytgValue, Nothing, colLjyValue, colJsonData, CalcResult, colAreaface2, objColGirder2, Characte, zcHeightQD, False)
                                            End If
                                            colIn.Add(CalcResult.Copy(), OutColQD(i + 1))
                                            colCalcResultZD.Add(CalcResult.Copy(), OutColQD(i))
                                        End If
                                    Next
                                End If

                                ' The first list receives colQD, filled from outColIn, and the
                                ' second list receives colIn, filled from OutColQD.
                                colT01.Add(colQD, colJsonData)
                                colT02.Add(colIn, colJsonData)
                                Continue For

                            Else
                                ' The separate branch keeps one cache for each side, so equal
                                ' thresholds on different sides are computed independently.
                                Dim colCalcResultZD As New Collection
                                If outColIn.Count > 0 Then
                                    For i As Integer = 1 To outColIn.Count Step 2
                                        If colCalcResultZD.Contains(outColIn(i)) Then
                                            CalcQD = colCalcResultZD(CStr(outColIn(i))).Copy()
                                            colQD.Add(CalcQD.Copy(), outColIn(i + 1))
                                        Else
                                            Dim nameValue As Double
                                            nameValue = outColIn(i) * 1000
                                            If method2.mode <> "GJ3899" AndAlso zcHeight > CGCondition AndAlso zcHeight <= zhValue AndAlso Width * Height <= zDValue And boardThick <= WValue AndAlso Not json Then
                                                CalcGirderCGModule(CurEle, vluePdMj, colWallSideParallel, NeedCalcDTLines, CGCondition, nameValue, colCalcHc1, method4.mode, method1.mode, NeedCalculateGirderLines, colEndCrossWall, ColParallelGirder, ColtytgValue, Nothing, colLjyValue, colJsonData, CalcQD, colAreaface2, objColGirder2, Characte, zcHeight, False)
                                            End If
                                            colQD.Add(CalcQD.Copy(), outColIn(i + 1))
                                            colCalcResultZD.Add(CalcQD.Copy(), outColIn(i))
                                        End If
                                    Next
                                End If
                                Dim colCalcResultZH As New Collection
                                If OutColQD.Count > 0 Then
                                    For i As Integer = 1 To OutColQD.Count Step 2
                                        If colCalcResultZH.Contains(OutColQD(i)) Then
                                            CalcResult = colCalcResultZH(CStr(OutColQD(i))).Copy()
                                            colIn.Add(CalcResult.Copy(), OutColQD(i + 1))
                                        Else
                                            Dim nameValue As Double
                                            nameValue = OutColQD(i) * 1000
                                            If method6.mode <> "GJ3899" AndAlso zcHeightQD > CGCondition AndAlso zcHeightQD <= zhValueQD AndAlso Width * Height <= zDValueQD And boardThick <= WValueQD AndAlso Not json Then
                                                CalcGirderCGModule(CurEle, vluePdMj, colWallSideParallel, NeedCalcDTLines, CGCondition, nameValue, colCalcHc2, method8.mode, method5.mode, NeedCalculateGirderLines, colEndCrossWall, ColParallelGirder, ColtytgValue, Nothing, colLjyValue, colJsonData, CalcResult, colAreaface2, objColGirder2, Characte, zcHeightQD, False)
                                            End If
                                            colIn.Add(CalcResult.Copy(), OutColQD(i + 1))
                                            colCalcResultZH.Add(CalcResult.Copy(), OutColQD(i))
                                        End If
                                    Next
                                End If
                                colT01.Add(colQD, colJsonData)
                                colT02.Add(colIn, colJsonData)
                                Continue For
                            End If
                        Else
                            ' With the rule off, both empty collections are recorded.
                            AddResult(colT01, colT02, colQD, colIn, colJsonData)

                        End If

                    ' Sharing needs a shared rule plus equal storey height, zh, W, zD and lx
                    ' limits and arc flags. No method modes are compared for this item.
                    Case "KJLGDZD"

                        If isQDDERule Then
                            Dim colCalcHc1 As ArrayList = Nothing
                            Dim colCalcHc2 As ArrayList = Nothing

                            Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)
                            If Res AndAlso zcHeight = zcHeightQD AndAlso zhValue = zhValueQD AndAlso
                                 WValue = WValueQD AndAlso zDValue = zDValueQD AndAlso
                                  lxValue1 = lxValue2 AndAlso IsArc = IsArcQD Then

                                ' The lx limit for each side comes last but one, followed by that
                                ' side's arc flag.
                                CalcDllGDArea(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, zcHeight, zhValue, WValue,
                                              zDValue, colCalcHc1, boardThick, colParallel2,
                                              ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall,
                                              ColtytgValue, Nothing, colLjyValue, CalcResult, colJsonData, lxValue1, IsArc)

                                colT01.Add(CalcResult, colJsonData)
                                colT02.Add(CalcResult, colJsonData)
                            Else

                                ' The first side uses the plain values with lxValue1. The second
                                ' side below uses the QD values with lxValue2.
                                CalcDllGDArea(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, zcHeight, zhValue, WValue,
                                              zDValue, colCalcHc1, boardThick, colParallel2,
                                              ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall,
                                              ColtytgValue, Nothing, colLjyValue, CalcResult, colJsonData, lxValue1, IsArc)

                                CalcDllGDArea(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, zcHeightQD, zhValueQD, WValueQD,
                                              zDValueQD, colCalcHc2, boardThick, colParallel2,
                                              ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall,
                                              ColtytgValue, Nothing, colLjyValue, CalcQD, colJsonData, lxValue2, IsArcQD)

                                colT01.Add(CalcResult, colJsonData)
                                colT02.Add(CalcQD, colJsonData)
                            End If
                        Else

                            AddResult(colT01, colT02, CalcResult, colJsonData)

                        End If

                    ' Combines the KJLGD limits with the mode checks. Sharing needs all of those
                    ' equal, and method2 or method6 set to "GJ3899" skips that side's calculation.
                    Case "KJLGDQDDWZD"
                        Dim ConIf As String = "熾綴崝眴維蕗煿"
                        Dim Characte1 As String = ""
                        If isQDDERule Then

                            Dim colCalcHc1 As ArrayList = Nothing
                            Dim colCalcHc2 As ArrayList = Nothing

                            Dim Characte2 As String = ""
                            Dim Characte3 As String = ""

                            GetBigBiasInstanceRemark(ConIf, Characte1, floorParam.calcCondition, floorParam.calcConditionQD, dAngle, Characte2, Characte3)
                            Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)
                            If Res AndAlso zcHeight = zcHeightQD AndAlso method2.mode = method6.mode AndAlso method1.mode = method5.mode AndAlso
                                             method4.mode = method8.mode AndAlso zhValue = zhValueQD AndAlso WValue = WValueQD AndAlso
                                              zDValue = zDValueQD AndAlso lxValue1 = lxValue2 AndAlso IsArc = IsArcQD Then

                                If method2.mode <> "GJ3899" Then
                                    ' Computes only the first side. The results are then copied to
                                    ' CalcQD, as in the other shared area items.
                                    CalcDllGDCGArea(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json, zcHeight, zhValue, WValue,
                                                    zDValue, colCalcHc1, boardThick, colParallel2, ColParallelGirder,
                                                    ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue,
                                                    Nothing, colLjyValue, method1, method4, CalcResult, colJsonData, lxValue1, IsArc, Characte)

                                End If

                                CalcQD.col3DCheckAddContent = CalcResult.col3DCheckAddContent
                                CalcQD.col3DCheckDedContent = CalcResult.col3DCheckDedContent

                                CalcQD.remark = Characte3 & CalcResult.remark
                                CalcResult.remark = Characte2 & CalcResult.remark

                                CalcQD.formula = CalcResult.formula
                                CalcQD.result = CalcResult.result

                                colT01.Add(CalcResult, colJsonData)
                                colT02.Add(CalcQD, colJsonData)
                            Else

                                If method2.mode <> "GJ3899" Then
                                    CalcDllGDCGArea(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, json,
                                                    zcHeight, zhValue, WValue, zDValue, colCalcHc1,
                                                    boardThick, colParallel2, ColParallelGirder, ColMjGirder,
                                                    ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue,
                                                    Nothing, colLjyValue, method1, method4, CalcResult, colJsonData,
                                                    lxValue1, IsArc, Characte)
                                End If

                                If method6.mode <> "GJ3899" Then
                                    CalcDllGDCGArea(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj,
                                                    json, zcHeightQD, zhValueQD, WValueQD, zDValueQD, colCalcHc2,
                                                    boardThick, colParallel2, ColParallelGirder, ColMjGirder,
                                                    ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue,
                                                    Nothing, colLjyValue, method5, method8, CalcQD, colJsonData, lxValue2, IsArcQD, Characte)
                                End If

                                CalcQD.remark = Characte3 & CalcQD.remark
                                CalcResult.remark = Characte2 & CalcResult.remark

                                colT01.Add(CalcResult, colJsonData)
                                colT02.Add(CalcQD, colJsonData)

                            End If
                        Else
                            AddResult(colT01, colT02, CalcResult, colJsonData)

                        End If

                    ' The volume uses the TJ values derived from the TQD data before the loop.
                    Case "KJLKJLLTTJ"

                        If isQDDERule = False Then Continue For
                        Dim colCalcHc1 As ArrayList = Nothing
                        Dim colCalcHc2 As ArrayList = Nothing

                        Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)
                        If Res Then
                            CalcKjlLtVol(GirderAreaObj, TJValue, TJ1Value, vluePdMj, json, colCalcHc1, ColMjGirder, colIntersectFloor, ColInstersectColL, colEndCrossWall, ColParallelGirder, ColtytgValue, CalcResult, dblPerimeter, colJsonData)

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcResult, colJsonData)
                        Else

                            CalcKjlLtVol(GirderAreaObj, TJValue, TJ1Value, vluePdMj, json, colCalcHc1, ColMjGirder, colIntersectFloor, ColInstersectColL, colEndCrossWall, ColParallelGirder, ColtytgValue, CalcResult, dblPerimeter, colJsonData)
                            CalcKjlLtVol(GirderAreaObj, TJValue, TJ1Value, vluePdMj, json, colCalcHc2, ColMjGirder, colIntersectFloor, ColInstersectColL, colEndCrossWall, ColParallelGirder, ColtytgValue, CalcQD, dblPerimeter, colJsonData)

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcQD, colJsonData)

                        End If

                    ' Calculated only for an arc midline. For any other midline, the item is
                    ' recorded empty for both lists and the Select is left.
                    Case "KJLHDMBZD"

                        Dim ECanArc As Boolean = False
                        If TypeOf GriderMidLine Is ArcBlock Then
                            ECanArc = True
                        End If

                        If ECanArc = False Then
                            GetDedectionsCheckContent(CurEle, JsonCollect, MemoryProperDataClass.CurType, colJsonData, CalcResult)

                            AddResult(colT01, colT02, CalcResult, colJsonData)
                            Exit Select
                        End If

                        ' Appends the storey-height marker to each side whose height exceeds
                        ' CGCondition, as in KJLXZCD.
                        If isGirderAmountByHeight AndAlso zcHeight > CGCondition Then

                            CalcResult.remark += "≦" & CTDbl(zcHeight) & "≦"
                        End If
                        If isGirderAmountByHeight AndAlso zcHeightQD > CGCondition Then

                            CalcQD.remark += "≦" & CTDbl(zcHeightQD) & "≦"
                        End If

                        If isQDDERule Then

                            Dim colCalcHc1 As ArrayList = Nothing
                            Dim colCalcHc2 As ArrayList = Nothing

                            Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)

                            ' Sharing needs only a shared rule and equal storey heights.
                            If Res AndAlso zcHeight = zcHeightQD Then
                                CalcDllArcArea(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, ECanArc, json, zcHeight, colCalcHc1, boardThick, colParallel2, ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue, Nothing, colLjyValue, CalcResult, colJsonData)

                                colT01.Add(CalcResult, colJsonData)
                                colT02.Add(CalcResult, colJsonData)
                            Else

                                CalcDllArcArea(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, ECanArc, json, zcHeight, colCalcHc1, boardThick, colParallel2, ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue, Nothing, colLjyValue, CalcResult, colJsonData)

                                CalcDllArcArea(colAreaface2, objColGirder2, colWallSideParallel, NeedCalcDTLines, vluePdMj, ECanArc, json, zcHeightQD, colCalcHc2, boardThick, colParallel2, ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue, Nothing, colLjyValue, CalcQD, colJsonData)

                                colT01.Add(CalcResult, colJsonData)
                                colT02.Add(CalcQD, colJsonData)
                            End If
                        Else
                            AddResult(colT01, colT02, CalcResult, colJsonData)

                        End If

                    ' Sharing needs a shared rule plus equal storey height, zh, W, zD and lx
                    ' limits and arc flags. This routine takes only the single face.
                    Case "KJLGDMBZCZD"
                        If isQDDERule = False Then Continue For

                        Dim colCalcHc1 As ArrayList = Nothing
                        Dim colCalcHc2 As ArrayList = Nothing

                        Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)

                        If Res AndAlso zcHeight = zcHeightQD AndAlso zhValue = zhValueQD AndAlso
                     WValue = WValueQD AndAlso zDValue = zDValueQD AndAlso
                     lxValue1 = lxValue2 AndAlso IsArc = IsArcQD Then

                            CalcDllGDMBZC(objColGirder2, vluePdMj, json, zcHeight, zhValue, WValue, zDValue, colCalcHc1, boardThick, colParallel2, ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue, Nothing, colLjyValue, CalcResult, colJsonData, lxValue1, IsArc)

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcResult, colJsonData)
                        Else

                            CalcDllGDMBZC(objColGirder2, vluePdMj, json, zcHeight, zhValue, WValue, zDValue, colCalcHc1, boardThick, colParallel2, ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue, Nothing, colLjyValue, CalcResult, colJsonData, lxValue1, IsArc)

                            CalcDllGDMBZC(objColGirder2, vluePdMj, json, zcHeightQD, zhValueQD, WValueQD, zDValueQD, colCalcHc2, boardThick, colParallel2, ColParallelGirder, ColMjGirder, ColMjrInstL, NeedCalculateGirderLines, colEndCrossWall, ColtytgValue, Nothing, colLjyValue, CalcQD, colJsonData, lxValue2, IsArcQD)

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcQD, colJsonData)
                        End If

                    Case "KJLSTYMJ"
                        ' Reads the girder's length from CurGraphy before the isQDDERule check.
                        ' The top-area calculation needs it on both paths.
                        Dim curLen As Double = CurGraphy.CalcLen()
                        If isQDDERule = False Then Continue For

                        Dim colCalcHc1 As ArrayList = Nothing
                        Dim colCalcHc2 As ArrayList = Nothing

                        Dim Res As Boolean = GetUserDefineRule(curType, colJsonData, colCalcHc1, colCalcHc2)
                        If Res Then
                            ' The top area takes the colGirder2 face list, the length and the pole
                            ' values from before the loop.
                            CalcDllTopArea(colGirder2, colWallSideParallel, NeedCalcDTLines, curLen, vluePdMj, colCalcHc1, NeedCalculateGirderLines, ColParallelGirder, dPoleValue5, dPoleValue4, colPoleValue2, dPoleArea, dPoleValue1, colPoleValue1, colEndCrossWall, CalcResult, colJsonData)
                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcResult, colJsonData)
                        Else

                            CalcDllTopArea(colGirder2, colWallSideParallel, NeedCalcDTLines, curLen, vluePdMj, colCalcHc1, NeedCalculateGirderLines, ColParallelGirder, dPoleValue5, dPoleValue4, colPoleValue2, dPoleArea, dPoleValue1, colPoleValue1, colEndCrossWall, CalcResult, colJsonData)

                            CalcDllTopArea(colGirder2, colWallSideParallel, NeedCalcDTLines, curLen, vluePdMj, colCalcHc2, NeedCalculateGirderLines, ColParallelGirder, dPoleValue5, dPoleValue4, colPoleValue2, dPoleArea, dPoleValue1, colPoleValue1, colEndCrossWall, CalcQD, colJsonData)

                            colT01.Add(CalcResult, colJsonData)
                            colT02.Add(CalcQD, colJsonData)

                        End If

                    ' The code is reset to an empty formula and zero result, but it is not added
                    ' to either list.
                    Case Else
                        CalcResult.formula = ""
                        CalcResult.result = 0

                End Select

            End If

        Next

        ' Runs only when the user-defined rule is on. Otherwise the lists built above are not
        ' passed on here.
        If isQDDERule Then

            ' Each list goes through GetItemResult with its own mode: ZDYDE for the first list and
            ' ZDYQD for the second.
            GetItemResult(colT01, Mode.ZDYDE)
            GetItemResult(colT02, Mode.ZDYQD)

            ' Both lists go to GetQDResult together, and then the second list alone goes to
            ' GetEnterpriseResult.
            GetQDResult(colT01, colT02)
            GetEnterpriseResult(colT02)

        End If

    End Sub

End Class
