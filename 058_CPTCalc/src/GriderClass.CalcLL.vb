' Works out the concrete, length, formwork-area and related quantities for the current girder
' element. When a shape flag or the polygon check asks for it, the whole job goes to
' CalcPolygonLL. Otherwise it first collects geometry and neighbour data once: formwork faces,
' intersecting boards, end walls, parallel girders, wall side lines and attachment parameters. It
' also builds one shared characteristic string. It then loops over the applicable count items,
' sends each key to a calculation helper, and stores CalcResult objects under that key in a DE
' collection and a QD collection. Those two collections are post-processed together at the end.
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib
Imports RevitLib
Imports System.Math
Imports btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9

Partial Public Class GriderClass
    Inherits BaseGraphy

    '--------------------------------------------------
    '计算梁砼量
    '-------------------------------------------------
    Private Sub CalcLL()
        ' girderH is reused throughout: as the divisor in the angle below, as the height passed to
        ' the volume helpers, and cast with CInt for the area helpers.
        Dim girderH As Double = GetGirderXS(CurGraphy, curEle)

        ' isCalcSlope is assigned without a local declaration, so it is a member of the class, and
        ' the result of the polygon check stays set for later code that reads it.
        isCalcSlope = isCalcPolygon(curEle, girderH, colGirder)

        '计算梁砼量
        If IsRect = False OrElse isCalcSlope = True OrElse IsSlopeArc = True OrElse IsNotLineCpt = True OrElse IsNotMidLineCpt = True Then
            ' If any of these flags is set, CalcPolygonLL does all the work and none of the data
            ' gathering or item loop below runs for this element.
            Call CalcPolygonLL()
        Else
            ' The angle is Acos(1/girderH) in degrees. For example, girderH = 2 gives Acos(0.5) =
            ' 60 and girderH = 1 gives 0. For 0 < girderH < 1 the argument is above 1 and
            ' System.Math.Acos returns NaN. For girderH = 0 the Double division gives Infinity,
            ' which also yields NaN. The value is written into the characteristic string and
            ' passed to every GetBigBiasInstanceRemark call.
            Dim anturalCalcAngle As Double = Acos(1 / girderH) * 180 / PI
            Dim colDetectionsCheckAddContent = New Collection
            Dim colDetectionsCheckDedContent = New Collection
            Dim colKQVolCollection = New Collection
            ' The walls found at the girder ends are passed to every volume and area helper in the
            ' item loop, so they are computed once here.
            Dim colTwallHeadCollection As Collection = Me.GetGirderEndCrossWall(Me.curEle, Me.colTwall)
            Dim negativeMode As Boolean = PubModule.IsUserDefineRule
            Dim modulePoleArea As Double = 0
            Dim colCurmoduleVolValue As Double = 0, colCurmoduleAreaValue As Double = 0, colCurCgmoduleVolValue As Double = 0, colCurCgmoduleAreaValue As Double = 0, totalVol As Double = 0
            Dim colDetectionsAddContent As New Collection
            Dim colDetectionsDedContent As New Collection
            ' The accumulators declared just above are passed in here and later handed again,
            ' together with the returned modulePoleArea, to CalcDllZS and CalcDllSMZS. Those two
            ' item cases therefore work from whatever values this call leaves in them.
            modulePoleArea = CalcModulePoleArea(Me.curEle, Me.colKQZ, Me.colTwall, False, CGCondition, zcDownHeight, colCurmoduleVolValue, colCurmoduleAreaValue, colCurCgmoduleVolValue, colCurCgmoduleAreaValue, totalVol, colDetectionsAddContent, colDetectionsDedContent)

            Dim negativeCalcMode As Boolean = PubModule.IsUserDefineRule
            negativeCalcMode = PubModule.IsUserDefineRule
            AddParam(colDetectionsCheckDedContent, colDetectionsCheckAddContent)
            AddParam(colKQVolCollection, colDetectionsCheckAddContent)

            Dim entypeBorder As Collection = Nothing
            Dim RBArraySectioned As New ElementArray
            Dim tRBArraySectioned As New ElementArray

            Dim negativeCalcDedFloor As Boolean = PubModule.IsUserDefineRule
            Dim negativeCalcDedKQArea As Double = 0

            Dim negativeCalcRules As Boolean = PubModule.IsUserDefineRule

            AddParam(colDetectionsCheckAddContent, entypeBorder)

            Dim colthickestBoard As Collection = Nothing

            Dim girderSectionOblique As Double = 0

            negativeCalcRules = PubModule.IsUserDefineRule

            AddParam(colDetectionsCheckDedContent, colthickestBoard)

            ' girderShape is the girder's outline built from its mid line. It feeds the
            ' thickest-board lookup and every CalcLlVol and CalcGirderCGVol call, so it must exist
            ' before the loop.
            Dim girderShape As CadLib.GraphicsBlock = ConstructGirderAreaObj(Me.curEle, Me.GriderMidLine, True)

            '计算配板长度
            Dim schemeSubModel As Boolean
            If Not IsDLL(Me.curEle) Then
                schemeSubModel = PubModule.IsUserDefineRule
            End If

            Dim thickestBoard As Double = 0
            Dim colBoardTb As Double = 0

            ' colBoardTb is passed alongside the floors, but only the returned thickness is used
            ' later, and only by CalcLlCGArea.
            thickestBoard = GetGirderThickestBoard(Me.curEle, girderH, girderShape, colFloor, colBoardTb)

            ' The thickness is rounded to four decimals with midpoint values going away from zero;
            ' for example, 0.123456 becomes 0.1235.
            thickestBoard = Round(thickestBoard, 4, MidpointRounding.AwayFromZero)

            Dim colTYtgParam As Collection = Me.GetTYTGParam(colTYTG)
            ' This solid is read at Medium detail and only used to find the attachment parameters
            ' on the next lines. The solids for the volume item further down are read separately
            ' at Fine detail.
            Dim girderSolid As Solid = CalcGeometry3D.GetSolid(Me.curEle, ViewDetailLevel.Medium)

            Dim colYXAttach As Collection = Nothing
            Dim colYXParam As Collection = Me.GetYXParam(Me.curEle, girderSolid, Me.colYX, colYXAttach)
            Dim colLjyParam As Collection = Me.GetLJYParam(Me.curEle, girderSolid, Me.colLJY)

            '外侧平行边
            Dim tempModelWallSideLine As CadLib.GraphicsBlock() = Me.GetWallSideParallelMidLine(Me.curEle, False)

            Dim ColGSDParam As Collection = New Collection
            ' ColGSDParam is created before this call and the same instance is passed to
            ' GetParallelGirderParam and later to every area and DLL helper, so they all share one
            ' collection.
            Dim colgirderParallelParam As Collection = Me.GetParallelGirderParam(Me.curEle, Me.colGirder, ColGSDParam)

            Dim isThroughBoard As Boolean
            If Not tempModelWallSideLine Is Nothing Then
                isThroughBoard = PubModule.IsUserDefineRule
            End If

            Dim spliceMode As Boolean = PubModule.IsUserDefineRule

            Dim colgirderParallelParam2 As Collection = Nothing
            Dim tempParallelGirderLine() As CadLib.GraphicsBlock = Nothing
            ' These parallel girder lines are used only by CalcDllSMZS in the item loop.
            tempParallelGirderLine = Me.GetNeedCalcDTLines(Me.curEle, Me.colGirder, colgirderParallelParam2)

            '计算交接面于锚入
            Dim colIntersectBoard As New Collection
            Dim colIntersectMr As New Collection
            ' colIntersectBoard goes to the volume helpers and colIntersectMr only to
            ' CalcGirderCGVol, so both must be filled before the loop starts.
            Call Me.GetIntersectBoard(Me.colFloor, colIntersectBoard, colIntersectMr)

            Dim allMBFace As New List(Of Face)
            Dim zpMBface As Face = Nothing
            Dim fpMBface As New List(Of Face)

            ' The zero and Nothing arguments leave most outputs of this call unused here. The face
            ' list, zpMBface and fpMBface are the values taken from it.
            Call GetPolygonGirderMBLength(m_app, curEle, 0, 0, 0, Nothing, zpMBface, 0, 0, allMBFace, fpMBface)

            ' zpMBface is appended after the call so that allMBFace holds it with the other faces
            ' for the area helpers. CalcDllSMZS also receives it on its own.
            allMBFace.Add(zpMBface)

            Dim colGBDZXList As New Collection
            Dim colMBIntersect As New Collection

            Dim colMBIntersectSectionList = New Collection
            Dim colMrIntersectSectionList = New Collection
            ' The two section lists created just above are passed here and then to the length,
            ' volume and area helpers. Every item case that uses them reads the same instances.
            GetMouldIntersect(Me.curEle, Me.colGirder, colMBIntersectSectionList, colMrIntersectSectionList)
            ' Both values start at -1 so that GetTQD decides what they hold. They then flow
            ' unchanged into the characteristic string and the remark of one item.
            Dim clsLLDZXJ As Integer = -1, clsLLDZXG As Integer = -1

            ' The class name is read from the element's type, not the instance, with a key from
            ' ol99ukmDA as the property to look up.
            Dim componentClassName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(Me.curEle.GetTypeId), m_doc, ol99ukmDA(4326))
            Dim haveDZXClass As String = String.Empty, clsLLdzxbj As String = ""

            GetTQD(Me.curEle, componentClassName, clsLLDZXJ, clsLLDZXG, haveDZXClass, clsLLdzxbj)

            ' dzxTCD is derived from the class string GetTQD returns. Like the values above, it is
            ' used only for the characteristic and one item's remark.
            Dim dzxTCD As Boolean = IsMs(haveDZXClass)

            ' isFJInstance is set to False here and not changed again in this method. So every
            ' isFJInstance = False test in the loop passes, and the area and DLL helpers receive
            ' False.
            Dim isFJInstance As Boolean = False

            Dim columnMRPfId As Integer = 0
            ' The pfid lookup runs only outside single-component calculation. Otherwise
            ' columnMRPfId stays 0, and that is the value stored on the volume item's result.
            If PubModule.IsSingleComponentCalc <> True Then
                columnMRPfId = GetGriderPfid1(Me.curEle, colHBLfids)
            End If

            ' The item list comes from the current component type and is ordered in place before
            ' the loop. The loop therefore visits keys in that order, and results are added to
            ' both collections in the same order.
            Dim calcitemList As Collection = GetClassnameCount(MemoryProperDataClass.CurType)

            Dim colItemResultDE As Collection = New Collection
            Dim colItemResultQD As Collection = New Collection

            OrderCountItem(calcitemList)

            Dim itemTotalvol As Double = 0
            ' gstrRT captures the current type once. Every GetUserDefineRule call in the loop uses
            ' this value rather than reading CurType again.
            Dim gstrRT As String = MemoryProperDataClass.CurType

            Dim cgmodeItemList As String = String.Empty
            ' Only keys found in this list are calculated. Any other key from calcitemList is
            ' skipped before a CalcResult is even created.
            Dim appliedItemList As Collection = GetAppliedCountItem()
            Dim CLMethod, BLMethod, DLMethod, TMFMethod, QDCLmethod, QDBLmethod, QDDLmethod, QDTMFmethod As CalcMethod

            ' Each of the four methods is read twice with the same key: once as the DE setting
            ' here and once as the QD setting below. The loop compares their modes pairwise to
            ' decide whether one calculation can serve both.
            CLMethod = GetMethodValue(ol99ukmDA(23828))
            BLMethod = GetMethodValue(ol99ukmDA(23846))
            DLMethod = GetMethodValue(ol99ukmDA(23864))
            TMFMethod = GetMethodValue(ol99ukmDA(23882))

            QDCLmethod = GetMethodQDValue(ol99ukmDA(23828))
            QDBLmethod = GetMethodQDValue(ol99ukmDA(23846))
            QDDLmethod = GetMethodQDValue(ol99ukmDA(23864))
            QDTMFmethod = GetMethodQDValue(ol99ukmDA(23882))

            Dim calcCharacteristic As String = ""

            ' The characteristic string is built step by step through these calls and then shared,
            ' unchanged, as the characteristic of every CalcResult in the loop.
            AddCharacteristic(Me.curEle, calcCharacteristic)

            AddTQDCharacteristic(clsLLDZXJ, clsLLDZXG, dzxTCD, clsLLdzxbj, calcCharacteristic)

            Dim componmethod As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(Me.curEle.GetTypeId), ol99ukmDA(4556), m_doc)
            AddCharacteristic(ol99ukmDA(4556), componmethod, calcCharacteristic)

            ' The angle from girderH is written as text here. If girderH was below 1, the text
            ' carries NaN.
            AddCharacteristic(ol99ukmDA(10010), CStr(anturalCalcAngle), calcCharacteristic)

            AddCharacteristic(ol99ukmDA(20518), ol99ukmDA(13368), calcCharacteristic)

            ' zcHeight is divided by 1000 for this entry; for example, 4500 appears as 4.5.
            AddCharacteristic(ol99ukmDA(10018), CTDbl(zcHeight / 1000), calcCharacteristic)

            AddAnnotation(Me.curEle, calcCharacteristic)

            For Each calcKey As String In calcitemList
                If Not appliedItemList.Contains(calcKey) Then Continue For
                Dim collocDetectionsCheckContent As New Collection
                ' Two results are made per key: calcResultLL ends up in the DE collection and
                ' calcResultLLQD in the QD collection. Both start with the same characteristic and
                ' remark.
                Dim calcResultLL As New CalcResult With {.characteristic = calcCharacteristic, .remark = Me.GetRemark(Me.curEle, curValue.cptClass, calcKey)}
                Dim calcResultLLQD As New CalcResult With {.characteristic = calcCharacteristic, .remark = Me.GetRemark(Me.curEle, curValue.cptClass, calcKey)}
                Select Case calcKey
                    Case ol99ukmDA(9284)
                        ' The cross-section value is width/1000 times height/1000; for example,
                        ' width 300 and height 600 give 0.3 × 0.6 = 0.18. The formula text shows
                        ' the two divided values.
                        calcResultLL.formula = ol99ukmDA(13884) & CTDbl(width / 1000) & ol99ukmDA(13896) & CTDbl(height / 1000)
                        calcResultLL.result = width / 1000 * height / 1000

                        GetDedectionsCheckContent(Me.curEle, collocDetectionsCheckContent, MemoryProperDataClass.CurType, calcKey, calcResultLL)

                        ' The same result object goes into both collections, so DE and QD share it
                        ' for this item whatever the rule setting.
                        colItemResultDE.Add(calcResultLL, calcKey)
                        colItemResultQD.Add(calcResultLL, calcKey)

                    Case ol99ukmDA(9296), ol99ukmDA(8086)
                        ' Without isQDDERule, this case adds nothing to either collection, so
                        ' these two keys have no result in that mode.
                        If isQDDERule Then

                            Dim negativeMode1 As ArrayList = Nothing, negativeMode2 As ArrayList = Nothing

                            ' When GetUserDefineRule returns True, one calculation with the first
                            ' rule list serves both collections through the same object. Otherwise
                            ' the DE and QD results are calculated separately, with the first and
                            ' second rule lists. The same pattern recurs in the cases below.
                            If GetUserDefineRule(gstrRT, calcKey, negativeMode1, negativeMode2) Then

                                CalcGirderLen(negativeMode1, colMBIntersectSectionList, calcResultLL, calcKey)

                                colItemResultDE.Add(calcResultLL, calcKey)
                                colItemResultQD.Add(calcResultLL, calcKey)

                            Else
                                CalcGirderLen(negativeMode1, colMBIntersectSectionList, calcResultLL, calcKey)
                                CalcGirderLen(negativeMode2, colMBIntersectSectionList, calcResultLLQD, calcKey)
                                colItemResultDE.Add(calcResultLL, calcKey)
                                colItemResultQD.Add(calcResultLLQD, calcKey)

                            End If
                        End If

                    Case ol99ukmDA(12002)
                        Dim tMDZXVol As Double = 0

                        ' The solids are read at Fine detail, and only those whose graphics style
                        ' name matches a key from ol99ukmDA count toward this volume.
                        Dim solids As Solid() = CalcGeometry3D.GetSolids(Me.curEle, False, ViewDetailLevel.Fine)

                        For Each sd As Solid In solids
                            ' A solid may have no graphics style, so gs is checked for Nothing
                            ' before its name is read.
                            Dim gs As GraphicsStyle = m_doc.GetElement(sd.GraphicsStyleId)
                            If gs Is Nothing = False AndAlso gs.Name = ol99ukmDA(12266) Then
                                ' Revit reports volume in cubic feet. Multiplying by 304.8 cubed
                                ' converts it to cubic millimetres, and the division below turns
                                ' that into cubic metres; for example, 1 cubic foot gives
                                ' 28,316,846.592 mm³, which is about 0.0283 m³.
                                tMDZXVol += sd.Volume * 304.8 * 304.8 * 304.8
                            End If
                        Next

                        calcResultLL.formula = CTDbl(tMDZXVol / 1000 / 1000 / 1000)
                        calcResultLL.result = tMDZXVol / 1000 / 1000 / 1000

                        GetDedectionsCheckContent(Me.curEle, collocDetectionsCheckContent, MemoryProperDataClass.CurType, calcKey, calcResultLL)

                        colItemResultDE.Add(calcResultLL, calcKey)
                        colItemResultQD.Add(calcResultLL, calcKey)

                    Case ol99ukmDA(24132)
                        AddTQDRemark(clsLLDZXJ, clsLLDZXG, dzxTCD, clsLLdzxbj, calcResultLL, calcResultLLQD)
                        ' The pfid looked up before the loop is set only on the DE result. The QD
                        ' result keeps its default unless the shared path below replaces it.
                        calcResultLL.pfid = columnMRPfId
                        Dim gFillCgtj As String = ol99ukmDA(24096)
                        Dim modelValue As String = ""

                        If isQDDERule Then

                            Dim negativeMode1 As ArrayList = Nothing, negativeMode2 As ArrayList = Nothing

                            Dim remarkLL As String = ""
                            Dim remarkLLQD As String = ""

                            ' The remark prefixes for DE and QD come from the floor calculation
                            ' conditions and the girder angle. They are prepended after the volume
                            ' helper has written its own remark.
                            GetBigBiasInstanceRemark(gFillCgtj, modelValue, floorParam.calcCondition, floorParam.calcConditionQD, anturalCalcAngle, remarkLL, remarkLLQD)

                            If GetUserDefineRule(gstrRT, calcKey, negativeMode1, negativeMode2) Then

                                ' On the shared path only calcResultLL is calculated. Its check
                                ' content, formula and result are then copied onto the QD result.
                                CalcLlVol(girderShape, girderH, negativeMode1, itemTotalvol, colMBIntersectSectionList, colIntersectBoard, colIntersectBoard, colTwallHeadCollection, colgirderParallelParam, colTYtgParam, calcResultLL, calcKey)

                                calcResultLLQD.col3DCheckAddContent = calcResultLL.col3DCheckAddContent
                                calcResultLLQD.col3DCheckDedContent = calcResultLL.col3DCheckDedContent
                                ' The QD remark is built from the DE remark before the DE prefix
                                ' is added on the next step. Reversing these two lines would put
                                ' the DE prefix into the QD remark as well.
                                calcResultLLQD.remark = remarkLLQD & calcResultLL.remark

                                calcResultLL.remark = remarkLL & calcResultLL.remark

                                calcResultLLQD.formula = calcResultLL.formula
                                calcResultLLQD.result = calcResultLL.result

                                colItemResultDE.Add(calcResultLL, calcKey)
                                colItemResultQD.Add(calcResultLLQD, calcKey)

                            Else

                                ' On the separate path each result is calculated with its own rule
                                ' list. Each then receives its own prefix, in front of the remark
                                ' its own calculation wrote.
                                CalcLlVol(girderShape, girderH, negativeMode1, itemTotalvol, colMBIntersectSectionList, colIntersectBoard, colIntersectBoard, colTwallHeadCollection, colgirderParallelParam, colTYtgParam, calcResultLL, calcKey)
                                CalcLlVol(girderShape, girderH, negativeMode2, itemTotalvol, colMBIntersectSectionList, colIntersectBoard, colIntersectBoard, colTwallHeadCollection, colgirderParallelParam, colTYtgParam, calcResultLLQD, calcKey)

                                calcResultLLQD.remark = remarkLLQD & calcResultLLQD.remark
                                calcResultLL.remark = remarkLL & calcResultLL.remark

                                colItemResultDE.Add(calcResultLL, calcKey)
                                colItemResultQD.Add(calcResultLLQD, calcKey)

                            End If
                        End If

                    Case ol99ukmDA(24144)
                        Dim cgFillCgtj As String = ol99ukmDA(24114)
                        Dim cgreamrk As String = ""

                        ' The height note is appended only when amounts are split by height and
                        ' the storey height exceeds CGCondition. The DE and QD results are checked
                        ' separately against zcHeight and zcHeightQD.
                        If isGirderAmountByHeight AndAlso zcHeight > CGCondition Then
                            calcResultLL.remark &= ol99ukmDA(11614) & CTDbl(zcHeight) & ol99ukmDA(11628)
                        End If

                        If isGirderAmountByHeight AndAlso zcHeightQD > CGCondition Then
                            calcResultLLQD.remark &= ol99ukmDA(11614) & CTDbl(zcHeightQD) & ol99ukmDA(11628)
                        End If

                        If isQDDERule Then

                            Dim negativemodefloor As ArrayList = Nothing, negativemodefloorQD As ArrayList = Nothing
                            Dim cgVolRemark As String = "", cgQDVolRemark As String = ""

                            GetBigBiasInstanceRemark(cgFillCgtj, cgreamrk, floorParam.calcCondition, floorParam.calcConditionQD, anturalCalcAngle, cgVolRemark, cgQDVolRemark)

                            ' Sharing one calculation here also requires the DE and QD storey
                            ' heights to match. Otherwise each side is calculated with its own
                            ' rule list.
                            If GetUserDefineRule(gstrRT, calcKey, negativemodefloor, negativemodefloorQD) AndAlso zcHeight = zcHeightQD Then

                                CalcLlVol(girderShape, girderH, negativemodefloor, itemTotalvol, colMBIntersectSectionList, colIntersectBoard, colIntersectBoard, colTwallHeadCollection, colgirderParallelParam, colTYtgParam, calcResultLL, calcKey)

                                calcResultLLQD.col3DCheckAddContent = calcResultLL.col3DCheckAddContent
                                calcResultLLQD.col3DCheckDedContent = calcResultLL.col3DCheckDedContent
                                calcResultLLQD.remark = cgQDVolRemark & calcResultLL.remark

                                calcResultLL.remark = cgVolRemark & calcResultLL.remark

                                calcResultLLQD.formula = calcResultLL.formula
                                calcResultLLQD.result = calcResultLL.result

                                colItemResultDE.Add(calcResultLL, calcKey)
                                colItemResultQD.Add(calcResultLLQD, calcKey)

                            Else

                                CalcLlVol(girderShape, girderH, negativemodefloor, itemTotalvol, colMBIntersectSectionList, colIntersectBoard, colIntersectBoard, colTwallHeadCollection, colgirderParallelParam, colTYtgParam, calcResultLL, calcKey)
                                CalcLlVol(girderShape, girderH, negativemodefloorQD, itemTotalvol, colMBIntersectSectionList, colIntersectBoard, colIntersectBoard, colTwallHeadCollection, colgirderParallelParam, colTYtgParam, calcResultLLQD, calcKey)

                                calcResultLLQD.remark = cgQDVolRemark & calcResultLLQD.remark
                                calcResultLL.remark = cgVolRemark & calcResultLL.remark

                                colItemResultDE.Add(calcResultLL, calcKey)
                                colItemResultQD.Add(calcResultLLQD, calcKey)

                            End If
                        Else
                            ' Without isQDDERule this item is not calculated. Only the deduction
                            ' check content is attached, and the result goes into the DE
                            ' collection alone.
                            GetDedectionsCheckContent(Me.curEle, collocDetectionsCheckContent, MemoryProperDataClass.CurType, calcKey, calcResultLL)
                            colItemResultDE.Add(calcResultLL, calcKey)
                        End If

                    Case ol99ukmDA(24160)
                        If isQDDERule Then
                            Dim negativeMode1 As ArrayList = Nothing, negativeMode2 As ArrayList = Nothing

                            ' One calculation serves both sides only if the rule says so and the
                            ' DL, TMF and CL modes, as well as both storey heights, agree between
                            ' DE and QD.
                            If GetUserDefineRule(gstrRT, calcKey, negativeMode1, negativeMode2) AndAlso
                               QDDLmethod.mode = DLMethod.mode AndAlso
                               TMFMethod.mode = QDTMFmethod.mode AndAlso
                               CLMethod.mode = QDCLmethod.mode AndAlso
                               zcHeight = zcHeightQD Then

                                ' The over-height volume is calculated only when zcHeight exceeds
                                ' CGCondition and the DL mode is not the ol99ukmDA key tested
                                ' here. For example, with CGCondition 3600 a height of 4500 is
                                ' calculated, while 3000 leaves the result empty, though it is
                                ' still added.
                                If zcHeight > CGCondition AndAlso isFJInstance = False AndAlso DLMethod.mode <> ol99ukmDA(11608) Then
                                    CalcGirderCGVol(curEle, girderH, zcHeight, girderShape, itemTotalvol, CGCondition, negativeMode1, TMFMethod.mode, CLMethod.mode, colMBIntersectSectionList, colIntersectBoard, colIntersectMr, colTwallHeadCollection, colgirderParallelParam, colTYtgParam, calcKey, calcResultLL, calcCharacteristic)
                                End If

                                colItemResultDE.Add(calcResultLL, calcKey)
                                colItemResultQD.Add(calcResultLL, calcKey)

                            Else

                                If zcHeight > CGCondition AndAlso isFJInstance = False AndAlso DLMethod.mode <> ol99ukmDA(11608) Then
                                    CalcGirderCGVol(curEle, girderH, zcHeight, girderShape, itemTotalvol, CGCondition, negativeMode1, TMFMethod.mode, CLMethod.mode, colMBIntersectSectionList, colIntersectBoard, colIntersectMr, colTwallHeadCollection, colgirderParallelParam, colTYtgParam, calcKey, calcResultLL, calcCharacteristic)
                                End If

                                ' The QD side uses its own storey height and its own QD TMF and CL
                                ' modes, so it can be calculated when the DE side is not, and the
                                ' reverse.
                                If zcHeightQD > CGCondition AndAlso isFJInstance = False AndAlso QDDLmethod.mode <> ol99ukmDA(11608) Then
                                    CalcGirderCGVol(curEle, girderH, zcHeightQD, girderShape, itemTotalvol, CGCondition, negativeMode2, QDTMFmethod.mode, QDCLmethod.mode, colMBIntersectSectionList, colIntersectBoard, colIntersectMr, colTwallHeadCollection, colgirderParallelParam, colTYtgParam, calcKey, calcResultLLQD, calcCharacteristic)
                                End If

                                colItemResultDE.Add(calcResultLL, calcKey)
                                colItemResultQD.Add(calcResultLLQD, calcKey)
                            End If
                        End If

                    Case ol99ukmDA(24176)
                        Dim areaFillCgtj As String = ol99ukmDA(24114)
                        Dim areaModelValue As String = ""

                        If isGirderAmountByHeight AndAlso zcHeight > CGCondition Then
                            calcResultLL.remark &= ol99ukmDA(11614) & CTDbl(zcHeight) & ol99ukmDA(11628)
                        End If

                        If isGirderAmountByHeight AndAlso zcHeightQD > CGCondition Then
                            calcResultLLQD.remark &= ol99ukmDA(11614) & CTDbl(zcHeightQD) & ol99ukmDA(11628)
                        End If

                        If isQDDERule Then

                            Dim floorNegative1 As ArrayList = Nothing, floorNegative2 As ArrayList = Nothing
                            Dim areaRemark As String = "", areaRemarkQD As String = ""

                            GetBigBiasInstanceRemark(areaFillCgtj, areaModelValue, floorParam.calcCondition, floorParam.calcConditionQD, anturalCalcAngle, areaRemark, areaRemarkQD)

                            If GetUserDefineRule(gstrRT, calcKey, floorNegative1, floorNegative2) AndAlso zcHeight = zcHeightQD Then

                                ' CInt rounds half to even, so a girderH of 600.5 is passed as 600
                                ' and 601.5 as 602.
                                CalcLlArea(allMBFace, tempModelWallSideLine, CInt(girderH), isFJInstance, zcHeight, floorNegative1, ColGSDParam, colgirderParallelParam, colMBIntersectSectionList, colMrIntersectSectionList, colTwallHeadCollection, colTYtgParam, colYXParam, colLjyParam, calcResultLL, calcKey)

                                calcResultLLQD.col3DCheckAddContent = calcResultLL.col3DCheckAddContent
                                calcResultLLQD.col3DCheckDedContent = calcResultLL.col3DCheckDedContent
                                calcResultLLQD.remark = areaRemarkQD & calcResultLL.remark

                                calcResultLL.remark = areaRemark & calcResultLL.remark

                                calcResultLLQD.formula = calcResultLL.formula
                                calcResultLLQD.result = calcResultLL.result

                                colItemResultDE.Add(calcResultLL, calcKey)
                                colItemResultQD.Add(calcResultLLQD, calcKey)

                            Else

                                CalcLlArea(allMBFace, tempModelWallSideLine, CInt(girderH), isFJInstance, zcHeight, floorNegative1, ColGSDParam, colgirderParallelParam, colMBIntersectSectionList, colMrIntersectSectionList, colTwallHeadCollection, colTYtgParam, colYXParam, colLjyParam, calcResultLL, calcKey)
                                CalcLlArea(allMBFace, tempModelWallSideLine, CInt(girderH), isFJInstance, zcHeightQD, floorNegative2, ColGSDParam, colgirderParallelParam, colMBIntersectSectionList, colMrIntersectSectionList, colTwallHeadCollection, colTYtgParam, colYXParam, colLjyParam, calcResultLLQD, calcKey)

                                calcResultLLQD.remark = areaRemarkQD & calcResultLLQD.remark
                                calcResultLL.remark = areaRemark & calcResultLL.remark

                                colItemResultDE.Add(calcResultLL, calcKey)
                                colItemResultQD.Add(calcResultLLQD, calcKey)

                            End If
                        End If

                    Case ol99ukmDA(24188)
                        ' When the current rule name lacks the ol99ukmDA key and CGCondition is 0,
                        ' no over-height area is calculated. Only check content is attached, and
                        ' the DE result alone is stored.
                        If Not PubModule.curCalcRuleName.Contains(ol99ukmDA(12318)) AndAlso CGCondition = 0 Then
                            GetDedectionsCheckContent(Me.curEle, collocDetectionsCheckContent, MemoryProperDataClass.CurType, calcKey, calcResultLL)
                            colItemResultDE.Add(calcResultLL, calcKey)
                        Else
                            Dim cgAreaFillCgtj As String = ol99ukmDA(24114)
                            Dim cgAreaModelValue As String = ""

                            If isQDDERule Then

                                Dim cgNegative1 As ArrayList = Nothing, cgNegative2 As ArrayList = Nothing
                                Dim cgAreaRemark As String = "", cgAreaRemarkQD As String = ""

                                GetBigBiasInstanceRemark(cgAreaFillCgtj, cgAreaModelValue, floorParam.calcCondition, floorParam.calcConditionQD, anturalCalcAngle, cgAreaRemark, cgAreaRemarkQD)

                                ' Sharing here needs equal storey heights and matching BL, CL and
                                ' TMF modes between DE and QD.
                                If GetUserDefineRule(gstrRT, calcKey, cgNegative1, cgNegative2) AndAlso
                                   zcHeight = zcHeightQD AndAlso
                                   BLMethod.mode = QDBLmethod.mode AndAlso
                                   CLMethod.mode = QDCLmethod.mode AndAlso
                                   TMFMethod.mode = QDTMFmethod.mode Then

                                    ' The area is calculated only when the BL mode is not the
                                    ' tested key. Otherwise an empty result is still copied to QD
                                    ' and stored.
                                    If BLMethod.mode <> ol99ukmDA(11608) Then
                                        CalcLlCGArea(allMBFace, tempModelWallSideLine, CInt(girderH), isFJInstance, zcHeight, cgNegative1, thickestBoard, ColGSDParam, colgirderParallelParam, colMBIntersectSectionList, colMrIntersectSectionList, colTwallHeadCollection, colTYtgParam, colYXParam, colLjyParam, CLMethod, TMFMethod, calcResultLL, calcKey, calcCharacteristic)
                                    End If

                                    calcResultLLQD.col3DCheckAddContent = calcResultLL.col3DCheckAddContent
                                    calcResultLLQD.col3DCheckDedContent = calcResultLL.col3DCheckDedContent
                                    calcResultLLQD.remark = cgAreaRemarkQD & calcResultLL.remark

                                    calcResultLL.remark = cgAreaRemark & calcResultLL.remark

                                    calcResultLLQD.formula = calcResultLL.formula
                                    calcResultLLQD.result = calcResultLL.result

                                    colItemResultDE.Add(calcResultLL, calcKey)
                                    colItemResultQD.Add(calcResultLLQD, calcKey)

                                Else

                                    If BLMethod.mode <> ol99ukmDA(11608) Then
                                        CalcLlCGArea(allMBFace, tempModelWallSideLine, CInt(girderH), isFJInstance, zcHeight, cgNegative1, thickestBoard, ColGSDParam, colgirderParallelParam, colMBIntersectSectionList, colMrIntersectSectionList, colTwallHeadCollection, colTYtgParam, colYXParam, colLjyParam, CLMethod, TMFMethod, calcResultLL, calcKey, calcCharacteristic)
                                    End If

                                    ' The QD side is checked against its own BL mode, so either
                                    ' side can stay empty on its own.
                                    If QDBLmethod.mode <> ol99ukmDA(11608) Then
                                        CalcLlCGArea(allMBFace, tempModelWallSideLine, CInt(girderH), isFJInstance, zcHeightQD, cgNegative2, thickestBoard, ColGSDParam, colgirderParallelParam, colMBIntersectSectionList, colMrIntersectSectionList, colTwallHeadCollection, colTYtgParam, colYXParam, colLjyParam, QDCLmethod, QDTMFmethod, calcResultLLQD, calcKey, calcCharacteristic)
                                    End If

                                    calcResultLLQD.remark = cgAreaRemarkQD & calcResultLLQD.remark
                                    calcResultLL.remark = cgAreaRemark & calcResultLL.remark

                                    colItemResultDE.Add(calcResultLL, calcKey)
                                    colItemResultQD.Add(calcResultLLQD, calcKey)

                                End If
                            Else
                                ' Without isQDDERule the DE result is stored uncalculated and
                                ' nothing goes into the QD collection for this key.
                                colItemResultDE.Add(calcResultLL, calcKey)
                            End If
                        End If

                    Case ol99ukmDA(24208)
                        If isQDDERule Then

                            Dim dllNegative1 As ArrayList = Nothing, dllNegative2 As ArrayList = Nothing

                            If GetUserDefineRule(gstrRT, calcKey, dllNegative1, dllNegative2) Then

                                ' CalcDllZS receives totalVol, colCurmoduleAreaValue and both
                                ' detection collections from the CalcModulePoleArea call made
                                ' before the loop.
                                CalcDllZS(allMBFace, tempModelWallSideLine, Nothing, CInt(girderH), isFJInstance, dllNegative1, Nothing, ColGSDParam, colgirderParallelParam, colTwallHeadCollection, colLjyParam, totalVol, colDetectionsDedContent, colCurmoduleAreaValue, colDetectionsAddContent, calcResultLL, calcKey)

                                colItemResultDE.Add(calcResultLL, calcKey)
                                colItemResultQD.Add(calcResultLL, calcKey)

                            Else

                                ' Both separate calls receive the same totals and detection
                                ' collections, so anything the first call leaves in them is seen
                                ' by the second.
                                CalcDllZS(allMBFace, tempModelWallSideLine, Nothing, CInt(girderH), isFJInstance, dllNegative1, Nothing, ColGSDParam, colgirderParallelParam, colTwallHeadCollection, colLjyParam, totalVol, colDetectionsDedContent, colCurmoduleAreaValue, colDetectionsAddContent, calcResultLL, calcKey)
                                CalcDllZS(allMBFace, tempModelWallSideLine, Nothing, CInt(girderH), isFJInstance, dllNegative2, Nothing, ColGSDParam, colgirderParallelParam, colTwallHeadCollection, colLjyParam, totalVol, colDetectionsDedContent, colCurmoduleAreaValue, colDetectionsAddContent, calcResultLLQD, calcKey)

                                colItemResultDE.Add(calcResultLL, calcKey)
                                colItemResultQD.Add(calcResultLLQD, calcKey)

                            End If
                        End If

                    Case ol99ukmDA(24220)
                        If isQDDERule Then
                            Dim Negativecgmrule1 As ArrayList = Nothing, Negativecgmrule2 As ArrayList = Nothing

                            If GetUserDefineRule(gstrRT, calcKey, Negativecgmrule1, Negativecgmrule2) Then
                                ' CalcDllSMZS is the only helper that gets zpMBface on its own,
                                ' the parallel girder lines and modulePoleArea, in addition to the
                                ' module volume and area totals.
                                CalcDllSMZS(allMBFace, zpMBface, tempModelWallSideLine, tempParallelGirderLine, CInt(girderH), isFJInstance, Negativecgmrule1, Nothing,
                                            colTwallHeadCollection, colLjyParam, ColGSDParam, colgirderParallelParam, colCurCgmoduleVolValue, colCurCgmoduleAreaValue,
                                            colDetectionsDedContent, modulePoleArea, colCurmoduleVolValue, colDetectionsAddContent, calcResultLL, calcKey)

                                colItemResultDE.Add(calcResultLL, calcKey)
                                colItemResultQD.Add(calcResultLL, calcKey)

                            Else

                                CalcDllSMZS(allMBFace, zpMBface, tempModelWallSideLine, tempParallelGirderLine, CInt(girderH), isFJInstance, Negativecgmrule1, Nothing,
                                            colTwallHeadCollection, colLjyParam, ColGSDParam, colgirderParallelParam, colCurCgmoduleVolValue, colCurCgmoduleAreaValue,
                                            colDetectionsDedContent, modulePoleArea, colCurmoduleVolValue, colDetectionsAddContent, calcResultLL, calcKey)

                                ' As in the DLL case, the QD call reuses the same accumulators and
                                ' detection collections as the DE call made just before it.
                                CalcDllSMZS(allMBFace, zpMBface, tempModelWallSideLine, tempParallelGirderLine, CInt(girderH), isFJInstance, Negativecgmrule2, Nothing,
                                            colTwallHeadCollection, colLjyParam, ColGSDParam, colgirderParallelParam, colCurCgmoduleVolValue, colCurCgmoduleAreaValue,
                                            colDetectionsDedContent, modulePoleArea, colCurmoduleVolValue, colDetectionsAddContent, calcResultLLQD, calcKey)

                                colItemResultDE.Add(calcResultLL, calcKey)
                                colItemResultQD.Add(calcResultLLQD, calcKey)
                            End If
                        End If
                    Case Else
                        ' Unknown keys get an empty formula and zero, but they are not added to
                        ' either collection, so they do not appear in the results.
                        calcResultLL.formula = ""
                        calcResultLL.result = 0

                End Select
            Next

            ' Post-processing runs only under isQDDERule. The DE and QD collections are each
            ' processed in their own mode first, then compared by GetQDResult, and then the QD
            ' collection goes through GetEnterpriseResult, so this order of calls must be kept.
            If isQDDERule Then
                GetItemResult(colItemResultDE, BaseGraphy.Mode.ZDYDE)
                GetItemResult(colItemResultQD, BaseGraphy.Mode.ZDYQD)
                GetQDResult(colItemResultDE, colItemResultQD)

                GetEnterpriseResult(colItemResultQD)

            End If

        End If
    End Sub
End Class
