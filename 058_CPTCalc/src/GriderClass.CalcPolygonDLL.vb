' Computes formula and result entries for the element held in curEle, building two parallel result
' sets: a DE set from the plain rule lists and a QD set from the QD rule lists. First it reads
' paired thresholds and flags from the rule conditions and scales them to millimetres. It then
' extracts the element's geometry (solid volume, mid lines, top and bottom faces, areas, length)
' through one of three geometry routines, and builds one characteristic string that every entry
' shares. Next it walks each class name applicable to the current type and dispatches each key to
' its own calculator. Keys whose DE and QD inputs match are computed once and recorded in both
' sets; otherwise each set is computed with its own rule list and thresholds, and when the QD/DE
' rule mode is on the two sets are resolved, combined and passed on at the end.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports BaseControlLib.FormFactory_All
Imports CadLib
Imports CommonLib
Imports CommonLib.DelegateList
Imports CommonLib.LogClass
Imports CommonLib.Geometry
Imports CptCalc.formCptSelect2
Imports CptLib
Imports CptLib.GlobleConst
Imports CptLibDll
Imports DevExpress.Spreadsheet
Imports ElevationLib
Imports Func
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports RevitLib
Imports System.Windows
Imports System.Windows.Forms
Imports CPTCalc.BaseGraphy
Imports Base.ExcelOpertator
Imports System.Math
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Management
Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Works from class members prepared by the caller (curEle, CurGraphy, m_app, m_doc, zcHeight,
    ''' zcHeightQD, length, floorParam and others). The only member this method assigns directly is
    ''' IsMouldOfArea; every computed entry lands in two local collections that are handed to the
    ''' aggregation calls at the end.
    ''' </summary>
    Private Sub CalcPolygonDLL()
        ' xs has two uses later: it scales the member length for rectangular sections, and its
        ' reciprocal is the cosine from which the angle dj is derived. It therefore has to be
        ' non-zero and at least 1 for dj to be a number.
        Dim xs = GetGirderXS(CurGraphy, curEle)

        '电梯距离 '公用参数 
        Dim maxDTC As Double = Integer.MaxValue
        ' Each condition read fills a pair of outputs preset to Integer.MaxValue, so an output the
        ' lookup leaves alone keeps that large default. In the dispatch below, the first variable
        ' of each pair goes to the DE calculation and the second to the QD one (maxDTC for DE,
        ' minDTC for QD), whatever the names suggest.
        Dim minDTC As Double = Integer.MaxValue
        ' The key string names the condition and its two parts; GetConditionValue matches on this
        ' exact text, so the slashes and trailing commas are part of the key.
        Dim caclDTC As String = "/电梯距离/,/以上部分/,/以下部分/,"
        GetConditionValue(caclDTC, maxDTC, minDTC)

        '边距离 '公用参数 
        Dim minSLC As Double = Integer.MaxValue
        ' Same pattern as above: minSLC goes to DE and minPLC to QD. Only the "/除以规定长度以下部分/," case
        ' reads this pair.
        Dim minPLC As Double = Integer.MaxValue
        Dim caclSLC As String = "/边距离/,/以上部分/,/以下部分/,"
        GetConditionValue(caclSLC, minSLC, minPLC)

        '弯弯的构件长度 '公用参数 
        Dim minXLC As Double = Integer.MaxValue
        ' minXLC goes to DE and minHLC to QD; this pair is among the values whose equality decides
        ' whether one computation can serve both result sets.
        Dim minHLC As Double = Integer.MaxValue
        Dim caclXLC As String = "/长/,/宽/,/弯弯的构件长度/,"
        GetConditionValue(caclXLC, minXLC, minHLC)

        '构件面积 '公用参数 
        Dim minMLX As Double = Integer.MaxValue
        ' These are area thresholds, which is why they are scaled by 1000 twice below rather than
        ' once.
        Dim minMLY As Double = Integer.MaxValue
        Dim caclMLC As String = "/构件面积/,/以上部分/,/以下部分/,"
        GetConditionValue(caclMLC, minMLX, minMLY)

        ' IsMin belongs to the DE side and IsMinY to the QD side; they travel with the threshold
        ' pairs into the area calculators.
        Dim IsMin As Boolean = False
        Dim IsMinY As Boolean = False
        Dim caclSize As String = ""
        ' caclSize is passed empty, so the lookup gets no condition key here; height and width are
        ' class members handed over as they stand.
        GetSizeConditionValue(caclSize, height, width, IsMin, IsMinY)

        ' Converts each length threshold from metres to millimetres and rounds to 4 decimals with
        ' halves away from zero, e.g. 1.23456789 becomes 1234.5679. A threshold left at the
        ' Integer.MaxValue default becomes 2147483647000, which is still far above any real
        ' dimension.
        maxDTC = Math.Round(maxDTC * 1000, 4, MidpointRounding.AwayFromZero)
        minDTC = Math.Round(minDTC * 1000, 4, MidpointRounding.AwayFromZero)
        minSLC = Math.Round(minSLC * 1000, 4, MidpointRounding.AwayFromZero)
        minPLC = Math.Round(minPLC * 1000, 4, MidpointRounding.AwayFromZero)
        minXLC = Math.Round(minXLC * 1000, 4, MidpointRounding.AwayFromZero)
        minHLC = Math.Round(minHLC * 1000, 4, MidpointRounding.AwayFromZero)
        ' Area thresholds are converted from square metres to square millimetres, e.g. 0.25
        ' becomes 250000, matching the mm² areas produced by the geometry routines.
        minMLX = Math.Round(minMLX * 1000 * 1000, 4, MidpointRounding.AwayFromZero)
        minMLY = Math.Round(minMLY * 1000 * 1000, 4, MidpointRounding.AwayFromZero)

        ' These are filled only by the geometry branch below. In the fallback branch none of the
        ' shown calls receives them, so length, area1, area2 and dbArea stay 0 there.
        Dim length As Double = 0
        Dim area1 As Double = 0
        Dim area2 As Double = 0
        Dim dbArea As Double = 0

        ' dj is the angle in degrees whose cosine is 1/xs; for example xs = 2 gives acos(0.5) =
        ' 60, and xs = 1 gives 0. Under Math.Acos, an xs below 1 (including 0, which yields an
        ' infinite reciprocal) produces NaN, and that NaN then flows into the characteristic text
        ' and the remark helpers.
        Dim dj = Math.Acos(1 / xs) * 180 / Math.PI

        ' The element solid at Medium detail is used both for the volume below and by the fallback
        ' mould-length routines.
        Dim solid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
        ' Revit reports volume in cubic feet; multiplying by 304.8 three times converts it to
        ' cubic millimetres (1 ft³ = 28,316,846.592 mm³), the unit that the volume calculators
        ' receive.
        Dim volFamily = solid.Volume * (304.8) * (304.8) * (304.8)

        ' area, facecHeight1, col, topFace, topF, lowF, TopFaces and TopFaces1 are outputs of
        ' whichever geometry routine runs below, and are then shared read-only by most of the area
        ' calculators.
        Dim area = 0.0
        Dim facecHeight1 = 0.0
        Dim col As Collection = Nothing

        Dim topFace As Face = Nothing
        Dim topF As Double = 0
        Dim lowF As Double = 0
        Dim TopFaces As New List(Of Face)

        Dim TopFaces1 As New List(Of Face)
        ' midLines is the mid-line collection passed to the area calculators; midLineList is used
        ' only by the length case, and midLineList1 decides which fallback routine runs.
        Dim midLines As New Collection
        Dim midLineList As New List(Of Curve)
        Dim midLineList1 As New List(Of Curve)

        ' The length-and-area path needs a family instance placed along a curve; the
        ' IsNotMidLineCpt flag can force the fallback even then. Everything else, such as elements
        ' placed by a point or with no location, takes the mould-only branch.
        If TypeOf curEle Is FamilyInstance AndAlso
            Not curEle.Location Is Nothing AndAlso
            TypeOf curEle.Location Is LocationCurve AndAlso
            Not IsNotMidLineCpt Then
            ' Fills length, the two section areas area1 and area2, and midLines from the element's
            ' left and right profiles leftPf and rightPf.
            GetPolygonGirderLengthArea(m_app, curEle, leftPf, rightPf, length, area1, area2, midLines)
            ' A rectangular section ignores the measured areas and the computed local length. It
            ' uses width × height for the area and the member length stretched by xs, so a 6000
            ' length with xs = 1.1547 gives about 6928.2.
            If IsRect Then
                dbArea = width * height
                ' Me.length is the class member, not the local declared above, so the value
                ' returned by GetPolygonGirderLengthArea is replaced here.
                length = Me.length * xs
            Else
                ' A non-rectangular section uses the mean of the two end areas, e.g. 200000 and
                ' 300000 mm² give 250000.
                dbArea = (area1 + area2) / 2.0
            End If
            ' IsMouldOfArea records which geometry branch ran: False for the curve-based path,
            ' True for the fallback.
            IsMouldOfArea = False
            ' Fills the mould-related outputs (area, facecHeight1, col, the top face and its
            ' heights, and both top-face lists) for the curve-based element.
            GetPolygonGirderMBLength(m_app, curEle, area, 0, facecHeight1, col, topFace, topF, lowF, TopFaces, TopFaces1)

        Else
            ' GetMidLine1 returns one list and also fills midLineList1; the returned list feeds
            ' only the length case, while the filled one selects the routine below.
            midLineList = GetMidLine1(curEle, midLineList1)
            IsMouldOfArea = True
            ' When mid lines could be found the routine that uses them is called, and it also
            ' fills midLines. Otherwise GetPolygonGirderMBLength3 works from the solid alone and
            ' leaves midLines empty.
            If (midLineList1.Count > 0) Then
                GetPolygonGirderMBLength2(curEle, solid, midLineList1, facecHeight1, col, topFace, lowF, TopFaces, TopFaces1, midLines)
            Else
                GetPolygonGirderMBLength3(curEle, solid, facecHeight1, col, topFace, lowF, TopFaces, TopFaces1)
            End If
        End If

        ' topFace is appended after whatever faces the geometry routine put in TopFaces, whatever
        ' its value, so calculators that read TopFaces see it as the last entry.
        TopFaces.Add(topFace)

        Dim colYMould As New Collection

        Dim colMould As New Collection
        ' Fills colYMould and colMould from the intersections between curEle and the colGirder
        ' member. colYMould is passed to every calculator below and colMould to the area
        ' calculators.
        GetYXMouldIntersect(curEle, colGirder, colYMould, colMould)


        Dim moduleInfo As New GirderModuleInfo

        Dim volInfo As New GirderVolInfo

        ' GCHPo starts at 0 and is passed in the same position to every area calculator below.
        Dim GCHPo As Double = 0.0

        ' The class name under the "构件形式" parameter selects which top/bottom settings GetTQD
        ' reads.
        Dim coolName = MemoryProperDataClass.GetComponentClassName(curEle, m_doc, "构件形式")
        Dim formName As String = String.Empty
        Dim topD As Integer = -1
        Dim bottomD As Integer = -1
        Dim lineD As String = ""
        ' GetTQD fills topD, bottomD, the form name and lineD; the -1 and empty defaults remain if
        ' it sets nothing.
        GetTQD(curEle, coolName, topD, bottomD, formName, lineD)

        ' isMsForm depends only on the form name returned by GetTQD, and it is used both in the
        ' characteristic and in the "/梯长度（m）/," remark.
        Dim isMsForm As Boolean = IsMs(formName)

        ' IsBanMo starts False and is not reassigned anywhere in this method, though it is passed
        ' into many calculators.
        Dim IsBanMo As Boolean = False

        ' The class names to evaluate come from the current type. Only those that also appear in
        ' the applied-count items are processed in the loop.
        Dim autoClassNames = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim CalcResults As New Collection
        Dim QDCalcResults As New Collection
        Dim curType As String = MemoryProperDataClass.CurType
        Dim objKey As String = String.Empty
        Dim appliedCountItem = GetAppliedCountItem()

        ' Each calculation mode is looked up by its key; the DE modes come from GetMethodValue and
        ' the QD modes from GetMethodQDValue. Comparing a DE mode with its QD partner later
        ' decides whether one result can serve both sets.
        Dim chuDTCCalcMode As CalcMethod = GetMethodValue("/除以电梯距离/,")
        Dim qzDTCCalcMode As CalcMethod = GetMethodValue("/乘以电梯距离/,")

        Dim chuSLCCalcMode As CalcMethod = GetMethodValue("/除以边距离/,")
        Dim qzSLCCalcMode As CalcMethod = GetMethodValue("/乘以边距离/,")

        Dim qd_chuDTCCalcMode As CalcMethod = GetMethodQDValue("/除以电梯距离/,")
        Dim qd_qzDTCCalcMode As CalcMethod = GetMethodQDValue("/乘以电梯距离/,")

        Dim qd_chuSLCCalcMode As CalcMethod = GetMethodQDValue("/除以边距离/,")
        Dim qd_qzSLCCalcMode As CalcMethod = GetMethodQDValue("/乘以边距离/,")

        Dim strCharacter As String = ""
        ' The characteristic string is built once, in a fixed order: element characteristics, then
        ' the top/bottom settings, material, section angle, shape and elevation. Every result in
        ' the loop shares it.
        AddCharacteristic(curEle, strCharacter)
        AddTQDCharacteristic(topD, bottomD, isMsForm, lineD, strCharacter)
        ' The material is read from the element's type, not from the instance.
        Dim material = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), "材质", m_doc)
        AddCharacteristic("材质", material, strCharacter)

        ' dj is written in degrees through CStr, so the text follows the current culture's number
        ' format.
        AddCharacteristic("/截面类型/", CStr(dj), strCharacter)

        ' The shape entry is chosen solely from IsRect, the same flag that chose the area formula
        ' earlier.
        If IsRect Then
            AddCharacteristic("/圆弧/,/矩形/,", "/矩形/", strCharacter)
        Else
            AddCharacteristic("/圆弧/,/矩形/,", "/圆弧/", strCharacter)
        End If
        ' zcHeight is divided by 1000 for display, e.g. 3500 becomes 3.5.
        AddCharacteristic("/标高Z/", CTDbl((zcHeight) / 1000.0), strCharacter)

        AddAnnotation(curEle, strCharacter)

        ' When the DE "divide by distance" mode is "/不布置/,", every threshold is reset to the
        ' Integer.MaxValue default, now unscaled, and both flags to False. This also makes each
        ' DE/QD pair equal, so those terms of the share-one-result tests below succeed.
        If chuDTCCalcMode.mode = "/不布置/," Then
            maxDTC = Integer.MaxValue
            minDTC = Integer.MaxValue
            minSLC = Integer.MaxValue
            minPLC = Integer.MaxValue
            minXLC = Integer.MaxValue
            minHLC = Integer.MaxValue
            minMLX = Integer.MaxValue
            minMLY = Integer.MaxValue
            IsMin = False
            IsMinY = False
        End If

        ' Each key is handled independently. A Continue For inside a case skips only the rest of
        ' that key.
        For Each objKey In autoClassNames

            ' Keys not in the applied-count items produce no entry in either collection.
            If appliedCountItem.Contains(objKey) Then
                Dim col3DCheckAddContent As New Collection

                ' Both results start with the same characteristic and remark. calcResult is always
                ' filled; calcResultQD is used only when the QD side needs its own computation.
                Dim calcResult As New CalcResult With {
                                    .characteristic = strCharacter,
                                .remark = GetRemark(curEle, curValue.cptClass, objKey)
                                }
                Dim calcResultQD As New CalcResult With {.characteristic = strCharacter,
                                .remark = GetRemark(curEle, curValue.cptClass, objKey)
                                }

                Select Case objKey
                    ' Only under the QD/DE rule mode. When GetUserDefineRule returns True, one
                    ' length computation with the DE rule list is recorded in both collections;
                    ' otherwise DE and QD are computed separately with their own lists. Outside
                    ' that mode this key adds nothing.
                    Case "/节点零件长度/,", "/节点零件长度_1/,"
                        If PubModule.isQDDERule Then
                            Dim dynamicListLine As ArrayList = Nothing
                            Dim dynamicListLineQd As ArrayList = Nothing
                            If GetUserDefineRule(curType, objKey, dynamicListLine, dynamicListLineQd) Then
                                CalcGirderLen(midLineList, dynamicListLine, colYMould, calcResult, objKey)
                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResult, objKey)
                            Else
                                CalcGirderLen(midLineList, dynamicListLine, colYMould, calcResult, objKey)
                                CalcGirderLen(midLineList, dynamicListLineQd, colYMould, calcResultQD, objKey)
                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            End If
                        End If

                    ' The formula text is a fixed label followed by area1 converted from mm² to
                    ' m², e.g. area1 = 2,500,000 gives 2.5. area1 is still 0 when the fallback
                    ' geometry branch ran.
                    Case "/长/,"
                        calcResult.formula = "/模板长度（m2）/," & CTDbl(area1 / 1000.0 / 1000.0)
                        calcResult.result = (area1 / 1000.0 / 1000.0)
                        ' The 3D check content is attached before the result is stored, and the
                        ' same result is added to both collections.
                        GetDedectionsCheckContent(curEle, col3DCheckAddContent, MemoryProperDataClass.CurType, objKey, calcResult)

                        CalcResults.Add(calcResult, objKey)
                        QDCalcResults.Add(calcResult, objKey)

                    Case "/面积/,"

                        ' dbH adds up the volumes only of the Fine-detail solids whose graphics
                        ' style is named "/JD_模板/,"; solids with no style or another style are
                        ' skipped.
                        Dim dbH As Double = 0.0
                        Dim solids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
                        For Each solid1 In solids
                            Dim gs As GraphicsStyle = CType(m_doc.GetElement(solid1.GraphicsStyleId), GraphicsStyle)

                            If Not gs Is Nothing AndAlso gs.Name = "/JD_模板/," Then
                                ' Each matching volume is converted from ft³ to mm³ as for
                                ' volFamily, then divided by 1e9 below to give m³; a 0.5 ft³ solid
                                ' gives about 0.01416.
                                dbH += solid1.Volume * (304.8) * (304.8) * (304.8)
                            End If
                        Next


                        calcResult.formula = CTDbl(dbH / 1000.0 / 1000.0 / 1000.0)
                        calcResult.result = (dbH / 1000.0 / 1000.0 / 1000.0)

                        GetDedectionsCheckContent(curEle, col3DCheckAddContent, MemoryProperDataClass.CurType, objKey, calcResult)

                        CalcResults.Add(calcResult, objKey)
                        QDCalcResults.Add(calcResult, objKey)

                    Case "/梯长度（m）/,", "/梯长度_1/,"


                        ' The top/bottom remark is added to both results before any calculation,
                        ' so it sits at the front of each remark.
                        AddTQDRemark(topD, bottomD, isMsForm, lineD, calcResult, calcResultQD)

                        Dim str = "/大小头梯形柱子长度/,"
                        Dim strF3 = ""

                        If PubModule.isQDDERule Then
                            Dim dynamicListLine As ArrayList = Nothing
                            Dim dynamicListLineQd As ArrayList = Nothing
                            Dim remark As String = ""
                            Dim remarkQD As String = ""


                            ' Builds the two remark prefixes, one from each calc condition, using
                            ' the section angle dj.
                            GetBigBiasInstanceRemark(str, strF3, floorParam.calcCondition, floorParam.calcConditionQD, dj, remark, remarkQD)


                            ' With a shared rule the volume is computed once on the DE list, and
                            ' the QD result copies its check content, formula and result.
                            If GetUserDefineRule(curType, objKey, dynamicListLine, dynamicListLineQd) Then
                                CalcPolygonDllVol(volFamily, area1, area2, length, IsBanMo, dynamicListLine, colYMould, calcResult, objKey)
                                calcResultQD.col3DCheckAddContent = calcResult.col3DCheckAddContent
                                calcResultQD.col3DCheckDedContent = calcResult.col3DCheckDedContent

                                ' The QD remark must be built from calcResult.remark before the
                                ' next line prefixes that remark. Swapping the two lines would put
                                ' the DE prefix into the QD remark as well.
                                calcResultQD.remark = remarkQD & calcResult.remark
                                calcResult.remark = remark & calcResult.remark

                                calcResultQD.formula = calcResult.formula
                                calcResultQD.result = calcResult.result

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            Else
                                ' Without a shared rule each side computes its own volume from its
                                ' own list, and each gets its own prefix.
                                CalcPolygonDllVol(volFamily, area1, area2, length, IsBanMo, dynamicListLine, colYMould, calcResult, objKey)
                                CalcPolygonDllVol(volFamily, area1, area2, length, IsBanMo, dynamicListLineQd, colYMould, calcResultQD, objKey)

                                calcResultQD.remark = remarkQD & calcResultQD.remark

                                calcResult.remark = remark & calcResult.remark

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            End If
                        Else
                            ' Outside the QD/DE rule mode no volume is calculated; only the check
                            ' content is attached, and only the DE collection receives the entry.
                            GetDedectionsCheckContent(curEle, col3DCheckAddContent, MemoryProperDataClass.CurType, objKey, calcResult)

                            CalcResults.Add(calcResult, objKey)
                        End If

                    Case "/折数量（m）/,"
                        Dim str = "/机房斜坡1（带挂件）/,"
                        Dim strF3 = ""

                        ' The bottom-elevation note is appended separately for each side, because
                        ' the DE and QD elevations can lie on different sides of CGCondition.
                        If isGirderAmountByHeight AndAlso
                                zcHeight > PubModule.CGCondition Then
                            calcResult.remark &= "/,底标高,/" & CTDbl(zcHeight) & "/方形柱不变,/"
                        End If

                        If isGirderAmountByHeight AndAlso
                                zcHeightQD > PubModule.CGCondition Then
                            calcResultQD.remark &= "/,底标高,/" & CTDbl(zcHeightQD) & "/方形柱不变,/"
                        End If

                        If PubModule.isQDDERule Then
                            Dim dynamicListLine As ArrayList = Nothing
                            Dim dynamicListLineQd As ArrayList = Nothing
                            Dim remark As String = ""
                            Dim remarkQD As String = ""

                            GetBigBiasInstanceRemark(str, strF3, floorParam.calcCondition, floorParam.calcConditionQD, dj, remark, remarkQD)
                            If GetUserDefineRule(curType, objKey, dynamicListLine, dynamicListLineQd) Then
                                ' Even with a shared rule, the volume is shared only when both
                                ' elevations are equal; otherwise both sides are computed with
                                ' their own lists.
                                If zcHeight = zcHeightQD Then
                                    CalcPolygonDllVol(volFamily, area1, area2, length, IsBanMo, dynamicListLine, colYMould, calcResult, objKey)
                                    calcResultQD.col3DCheckAddContent = calcResult.col3DCheckAddContent
                                    calcResultQD.col3DCheckDedContent = calcResult.col3DCheckDedContent

                                    calcResultQD.remark = remarkQD & calcResult.remark
                                    calcResult.remark = remark & calcResult.remark

                                    calcResultQD.formula = calcResult.formula
                                    calcResultQD.result = calcResult.result

                                    CalcResults.Add(calcResult, objKey)
                                    QDCalcResults.Add(calcResultQD, objKey)
                                Else
                                    CalcPolygonDllVol(volFamily, area1, area2, length, IsBanMo, dynamicListLine, colYMould, calcResult, objKey)
                                    CalcPolygonDllVol(volFamily, area1, area2, length, IsBanMo, dynamicListLineQd, colYMould, calcResultQD, objKey)

                                    calcResultQD.remark = remarkQD & calcResultQD.remark

                                    calcResult.remark = remark & calcResult.remark

                                    CalcResults.Add(calcResult, objKey)
                                    QDCalcResults.Add(calcResultQD, objKey)
                                End If
                            Else
                                CalcPolygonDllVol(volFamily, area1, area2, length, IsBanMo, dynamicListLine, colYMould, calcResult, objKey)
                                CalcPolygonDllVol(volFamily, area1, area2, length, IsBanMo, dynamicListLineQd, colYMould, calcResultQD, objKey)

                                calcResultQD.remark = remarkQD & calcResultQD.remark

                                calcResult.remark = remark & calcResult.remark

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            End If
                        Else
                            GetDedectionsCheckContent(curEle, col3DCheckAddContent, MemoryProperDataClass.CurType, objKey, calcResult)
                            CalcResults.Add(calcResult, objKey)
                        End If

                    Case "/空间,空间/,/除以电梯距离/,/乘以电梯距离/,"

                        If PubModule.isQDDERule Then
                            Dim dynamicListLine As ArrayList = Nothing
                            Dim dynamicListLineQd As ArrayList = Nothing
                            ' Sharing here needs the shared rule, equal elevations, and matching
                            ' DE/QD modes for the edge-distance pair and the divide-by-distance
                            ' mode.
                            If GetUserDefineRule(curType, objKey, dynamicListLine, dynamicListLineQd) AndAlso
                                    zcHeight = zcHeightQD AndAlso
                                    chuSLCCalcMode.mode = qd_chuSLCCalcMode.mode AndAlso
                                    qzSLCCalcMode.mode = qd_qzSLCCalcMode.mode AndAlso
                                    chuDTCCalcMode.mode = qd_chuDTCCalcMode.mode Then
                                ' The volume is computed only above the CGCondition elevation and
                                ' when the edge-distance mode is not "/不布置/,". Otherwise the entry
                                ' is still recorded, carrying only its initial characteristic and
                                ' remark.
                                If zcHeight > PubModule.CGCondition AndAlso Not IsBanMo AndAlso chuSLCCalcMode.mode <> "/不布置/," Then
                                    CalcPolygonKjlcgVol(volFamily, area1, area2, length, IsBanMo, zcHeight, dynamicListLine, colYMould, qzSLCCalcMode, chuDTCCalcMode, calcResult, objKey, strCharacter)
                                End If

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResult, objKey)
                            Else
                                If zcHeight > PubModule.CGCondition AndAlso Not IsBanMo AndAlso chuSLCCalcMode.mode <> "/不布置/," Then
                                    CalcPolygonKjlcgVol(volFamily, area1, area2, length, IsBanMo, zcHeight, dynamicListLine, colYMould, qzSLCCalcMode, chuDTCCalcMode, calcResult, objKey, strCharacter)
                                End If
                                ' The QD check uses the QD elevation and QD mode on its own, so
                                ' one side can get a volume while the other stays empty.
                                If zcHeightQD > PubModule.CGCondition AndAlso Not IsBanMo AndAlso qd_chuSLCCalcMode.mode <> "/不布置/," Then
                                    CalcPolygonKjlcgVol(volFamily, area1, area2, length, IsBanMo, zcHeightQD, dynamicListLineQd, colYMould, qd_qzSLCCalcMode, qd_chuDTCCalcMode, calcResultQD, objKey, strCharacter)
                                End If
                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            End If
                        End If

                    Case "/除以边距离/,", "/除以边距离_1/,"
                        Dim str = "/机房斜坡1（带挂件）/,"
                        Dim strF3 = ""

                        If PubModule.isQDDERule Then
                            Dim dynamicListLine As ArrayList = Nothing
                            Dim dynamicListLineQd As ArrayList = Nothing
                            Dim remark As String = ""
                            Dim remarkQD As String = ""

                            GetBigBiasInstanceRemark(str, strF3, floorParam.calcCondition, floorParam.calcConditionQD, dj, remark, remarkQD)

                            ' Sharing also requires each DE/QD threshold pair and the two flags to
                            ' be equal, because the area calculator consumes those values
                            ' directly.
                            If GetUserDefineRule(curType, objKey, dynamicListLine, dynamicListLineQd) AndAlso
                                    zcHeight = zcHeightQD AndAlso
                                    maxDTC = minDTC AndAlso
                                    minXLC = minHLC AndAlso
                                    minMLX = minMLY AndAlso
                                    IsMin = IsMinY Then
                                ' The DE side passes minMLX, minXLC, maxDTC and IsMin. The
                                ' separate QD call below passes minMLY, minHLC, minDTC and IsMinY
                                ' in the same positions.
                                CalcPolygonKjlArea(col, midLines, TopFaces,
                                                   topFace, length, dbArea, facecHeight1, area, topF, lowF, GCHPo, IsBanMo, zcHeight,
                                                   dynamicListLine, colYMould, colMould,
                                                   calcResult, objKey, minMLX, minXLC, maxDTC, IsMin, False)

                                calcResultQD.col3DCheckAddContent = calcResult.col3DCheckAddContent
                                calcResultQD.col3DCheckDedContent = calcResult.col3DCheckDedContent

                                ' Same ordering as in the "/梯长度（m）/," case: the QD remark is taken
                                ' before the DE remark is prefixed.
                                calcResultQD.remark = remarkQD & calcResult.remark
                                calcResult.remark = remark & calcResult.remark

                                calcResultQD.formula = calcResult.formula
                                calcResultQD.result = calcResult.result

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            Else
                                CalcPolygonKjlArea(col, midLines, TopFaces,
                                                 topFace, length, dbArea, facecHeight1, area, topF, lowF, GCHPo, IsBanMo,
                                                 zcHeight,
                                                 dynamicListLine, colYMould, colMould,
                                              calcResult, objKey, minMLX, minXLC, maxDTC, IsMin, False)

                                CalcPolygonKjlArea(col, midLines, TopFaces, topFace, length, dbArea,
                                                   facecHeight1, area, topF, lowF, GCHPo, IsBanMo,
                                                   zcHeightQD, dynamicListLineQd, colYMould, colMould,
                                                   calcResultQD, objKey, minMLY, minHLC, minDTC, IsMinY, False)

                                calcResultQD.remark = remarkQD & calcResultQD.remark
                                calcResult.remark = remark & calcResult.remark

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            End If
                        Else
                            ' Outside the QD/DE rule mode the entry is recorded in the DE
                            ' collection with no formula calculated.
                            CalcResults.Add(calcResult, objKey)
                        End If

                    Case "/除以圆弧/,"
                        If PubModule.isQDDERule Then
                            Dim dynamicListLine As ArrayList = Nothing
                            Dim dynamicListLineQd As ArrayList = Nothing
                            If GetUserDefineRule(curType, objKey, dynamicListLine, dynamicListLineQd) Then
                                ' The shared-rule branch uses one DE computation for both
                                ' collections; the other branch runs the same calculator twice,
                                ' once with each rule list.
                                CalcPolygonDllJSJ(col, midLines, TopFaces, topFace, length, facecHeight1, area, topF, lowF, GCHPo, dynamicListLine, colYMould, colMould, calcResult, objKey)
                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResult, objKey)
                            Else
                                CalcPolygonDllJSJ(col, midLines, TopFaces, topFace, length, facecHeight1, area, topF, lowF, GCHPo, dynamicListLine, colYMould, colMould, calcResult, objKey)
                                CalcPolygonDllJSJ(col, midLines, TopFaces, topFace, length, facecHeight1, area, topF, lowF, GCHPo, dynamicListLineQd, colYMould, colMould, calcResultQD, objKey)

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            End If
                        Else
                            ' Outside the QD/DE rule mode the check content is taken from the top
                            ' faces rather than from the element.
                            GetDedectionsCheckContent(TopFaces, col3DCheckAddContent, MemoryProperDataClass.CurType, objKey, calcResult)

                            CalcResults.Add(calcResult, objKey)
                        End If

                    Case "/除以周数/,"
                        If PubModule.isQDDERule Then
                            Dim dynamicListLine As ArrayList = Nothing
                            Dim dynamicListLineQd As ArrayList = Nothing
                            If GetUserDefineRule(curType, objKey, dynamicListLine, dynamicListLineQd) Then
                                ' Same sharing pattern as the case above, using the
                                ' CalcPolygonDllZS calculator.
                                CalcPolygonDllZS(col, midLines, TopFaces, topFace, length, facecHeight1, area, topF, lowF, GCHPo, dynamicListLine, colYMould, colMould, calcResult, objKey)
                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResult, objKey)
                            Else
                                CalcPolygonDllZS(col, midLines, TopFaces, topFace, length, facecHeight1, area, topF, lowF, GCHPo, dynamicListLine, colYMould, colMould, calcResult, objKey)
                                CalcPolygonDllZS(col, midLines, TopFaces, topFace, length, facecHeight1, area, topF, lowF, GCHPo, dynamicListLineQd, colYMould, colMould, calcResultQD, objKey)

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            End If
                        Else
                            CalcResults.Add(calcResult, objKey)
                        End If

                    Case "/除以剪力墙侧面/,"
                        If PubModule.isQDDERule Then
                            Dim dynamicListLine As ArrayList = Nothing
                            Dim dynamicListLineQd As ArrayList = Nothing
                            If GetUserDefineRule(curType, objKey, dynamicListLine, dynamicListLineQd) Then
                                ' Unlike the two cases above, this calculator also receives
                                ' IsBanMo.
                                CalcPolygonDllZSSM(col, midLines, TopFaces, topFace, length, facecHeight1, area, topF, lowF, GCHPo, IsBanMo, dynamicListLine, colYMould, colMould, calcResult, objKey)
                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResult, objKey)
                            Else
                                CalcPolygonDllZSSM(col, midLines, TopFaces, topFace, length, facecHeight1, area, topF, lowF, GCHPo, IsBanMo, dynamicListLine, colYMould, colMould, calcResult, objKey)
                                CalcPolygonDllZSSM(col, midLines, TopFaces, topFace, length, facecHeight1, area, topF, lowF, GCHPo, IsBanMo, dynamicListLineQd, colYMould, colMould, calcResultQD, objKey)

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            End If
                        Else
                            CalcResults.Add(calcResult, objKey)
                        End If

                    Case "/斜坡柱高（模板面积）m2/,", "/斜坡柱高_1/,"

                        ' Unless the rule name contains "/显示斜坡/," or CGCondition is non-zero, the
                        ' entry is recorded with check content only and the rest of this key is
                        ' skipped.
                        If Not PubModule.curCalcRuleName.Contains("/显示斜坡/,") AndAlso
                                PubModule.CGCondition = 0 Then
                            GetDedectionsCheckContent(curEle, col3DCheckAddContent, MemoryProperDataClass.CurType, objKey, calcResult)

                            CalcResults.Add(calcResult, objKey)

                            Continue For
                        End If

                        Dim str = "/机房斜坡1（带挂件）/,"
                        Dim strF3 = ""
                        If PubModule.isQDDERule Then
                            Dim dynamicListLine As ArrayList = Nothing
                            Dim dynamicListLineQd As ArrayList = Nothing
                            Dim remark As String = ""
                            Dim remarkQD As String = ""

                            GetBigBiasInstanceRemark(str, strF3, floorParam.calcCondition, floorParam.calcConditionQD, dj, remark, remarkQD)

                            ' Sharing here needs equal elevations, all three DE/QD mode pairs to
                            ' match, and equal threshold pairs and flags.
                            If GetUserDefineRule(curType, objKey, dynamicListLine, dynamicListLineQd) AndAlso
                                    zcHeight = zcHeightQD AndAlso
                                    qzDTCCalcMode.mode = qd_qzDTCCalcMode.mode AndAlso
                                    qzSLCCalcMode.mode = qd_qzSLCCalcMode.mode AndAlso
                                    chuDTCCalcMode.mode = qd_chuDTCCalcMode.mode AndAlso
                                    maxDTC = minDTC AndAlso
                                    minXLC = minHLC AndAlso
                                    minMLX = minMLY AndAlso
                                    IsMin = IsMinY Then

                                ' Thresholds go in the order maxDTC, minXLC, minMLX, IsMin for DE;
                                ' the QD call uses minDTC, minHLC, minMLY, IsMinY.
                                CalcPolygonKjlCGArea(col, midLines, TopFaces,
                                                        topFace, length, dbArea, facecHeight1, area, topF, lowF, GCHPo, zcHeight,
                                                        dynamicListLine, colYMould, colMould, qzDTCCalcMode, qzSLCCalcMode, chuDTCCalcMode,
                                                        calcResult, objKey, maxDTC, minXLC, minMLX, IsMin, strCharacter, False)

                                calcResultQD.col3DCheckAddContent = calcResult.col3DCheckAddContent
                                calcResultQD.col3DCheckDedContent = calcResult.col3DCheckDedContent

                                calcResultQD.remark = remarkQD & calcResult.remark
                                calcResult.remark = remark & calcResult.remark

                                calcResultQD.formula = calcResult.formula
                                calcResultQD.result = calcResult.result

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            Else
                                CalcPolygonKjlCGArea(col, midLines, TopFaces,
                                                     topFace, length, dbArea, facecHeight1, area, topF, lowF, GCHPo,
                                                     zcHeight,
                                                    dynamicListLine, colYMould, colMould, qzDTCCalcMode, qzSLCCalcMode, chuDTCCalcMode,
                                                  calcResult, objKey, maxDTC, minXLC, minMLX, IsMin, strCharacter, False)

                                CalcPolygonKjlCGArea(col, midLines, TopFaces, topFace, length, dbArea,
                                                     facecHeight1, area, topF, lowF, GCHPo,
                                                     zcHeightQD, dynamicListLineQd, colYMould, colMould, qd_qzDTCCalcMode, qd_qzSLCCalcMode, qd_chuDTCCalcMode,
                                                   calcResultQD, objKey, minDTC, minHLC, minMLY, IsMinY, strCharacter, False)

                                calcResultQD.remark = remarkQD & calcResultQD.remark
                                calcResult.remark = remark & calcResult.remark

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            End If
                        Else
                            CalcResults.Add(calcResult, objKey)
                        End If

                    Case "/除以规定宽度以下部分/,"
                        If PubModule.isQDDERule Then
                            Dim dynamicListLine As ArrayList = Nothing
                            Dim dynamicListLineQd As ArrayList = Nothing
                            ' Same equality test as "/除以边距离/,", but here the calculator takes the
                            ' distance, length and area thresholds before the rule list.
                            If GetUserDefineRule(curType, objKey, dynamicListLine, dynamicListLineQd) AndAlso
                            zcHeight = zcHeightQD AndAlso
                            maxDTC = minDTC AndAlso
                            minXLC = minHLC AndAlso
                            minMLX = minMLY AndAlso
                            IsMin = IsMinY Then
                                CalcPolygonKjlGDArea(col, midLines, TopFaces, topFace, length, dbArea, facecHeight1, area, topF, lowF,
                                                    GCHPo, IsBanMo, zcHeight, maxDTC, minXLC, minMLX, dynamicListLine,
                                                     colYMould, colMould, calcResult, objKey, IsMin)
                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResult, objKey)
                            Else
                                ' Note the argument order: the DE call passes maxDTC, minXLC,
                                ' minMLX and IsMin, and the QD call passes minDTC, minHLC, minMLY
                                ' and IsMinY.
                                CalcPolygonKjlGDArea(col, midLines, TopFaces, topFace, length, dbArea, facecHeight1, area, topF, lowF,
                                                    GCHPo, IsBanMo, zcHeight, maxDTC, minXLC, minMLX, dynamicListLine,
                                                     colYMould, colMould, calcResult, objKey, IsMin)
                                CalcPolygonKjlGDArea(col, midLines, TopFaces, topFace, length, dbArea, facecHeight1, area, topF, lowF,
                                                    GCHPo, IsBanMo, zcHeightQD, minDTC, minHLC, minMLY, dynamicListLineQd,
                                                     colYMould, colMould, calcResultQD, objKey, IsMinY)
                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            End If
                        Else
                            CalcResults.Add(calcResult, objKey)
                        End If

                    Case "/除以规定长度以下部分/,"

                        Dim str = "/机房斜坡1（带挂件）/,"
                        Dim strF3 = ""
                        If PubModule.isQDDERule Then
                            Dim dynamicListLine As ArrayList = Nothing
                            Dim dynamicListLineQd As ArrayList = Nothing
                            Dim remark As String = ""
                            Dim remarkQD As String = ""

                            GetBigBiasInstanceRemark(str, strF3, floorParam.calcCondition, floorParam.calcConditionQD, dj, remark, remarkQD)

                            ' This case checks the area and edge-distance pairs (minMLX/minMLY,
                            ' minSLC/minPLC) instead of the distance and length pairs, because
                            ' those are the thresholds its calculator takes.
                            If GetUserDefineRule(curType, objKey, dynamicListLine, dynamicListLineQd) AndAlso
                                    zcHeight = zcHeightQD AndAlso
                                    qzDTCCalcMode.mode = qd_qzDTCCalcMode.mode AndAlso
                                    qzSLCCalcMode.mode = qd_qzSLCCalcMode.mode AndAlso
                                    chuDTCCalcMode.mode = qd_chuDTCCalcMode.mode AndAlso
                                    minMLX = minMLY AndAlso
                                    minSLC = minPLC Then

                                CalcPolygonGDCGArea(col, midLines, TopFaces,
                                                        topFace, length, dbArea, facecHeight1, area, topF, lowF, GCHPo, IsBanMo, zcHeight,
                                                        minMLX, dynamicListLine, colYMould, colMould, qzDTCCalcMode, qzSLCCalcMode, chuDTCCalcMode,
                                                        calcResult, objKey, minSLC, strCharacter)

                                calcResultQD.col3DCheckAddContent = calcResult.col3DCheckAddContent
                                calcResultQD.col3DCheckDedContent = calcResult.col3DCheckDedContent

                                calcResultQD.remark = remarkQD & calcResult.remark
                                calcResult.remark = remark & calcResult.remark

                                calcResultQD.formula = calcResult.formula
                                calcResultQD.result = calcResult.result

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            Else
                                CalcPolygonGDCGArea(col, midLines, TopFaces,
                                                     topFace, length, dbArea, facecHeight1, area, topF, lowF, GCHPo, IsBanMo,
                                                     zcHeight, minMLX,
                                                    dynamicListLine, colYMould, colMould, qzDTCCalcMode, qzSLCCalcMode, chuDTCCalcMode,
                                                  calcResult, objKey, minSLC, strCharacter)

                                ' The QD side gets minMLY and minPLC, the QD elevation, the QD
                                ' rule list and all three QD modes.
                                CalcPolygonGDCGArea(col, midLines, TopFaces, topFace, length, dbArea,
                                                     facecHeight1, area, topF, lowF, GCHPo, IsBanMo,
                                                     zcHeightQD, minMLY, dynamicListLineQd, colYMould, colMould, qd_qzDTCCalcMode, qd_qzSLCCalcMode, qd_chuDTCCalcMode,
                                                   calcResultQD, objKey, minPLC, strCharacter)

                                calcResultQD.remark = remarkQD & calcResultQD.remark
                                calcResult.remark = remark & calcResult.remark

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            End If
                        Else
                            CalcResults.Add(calcResult, objKey)
                        End If

                    Case "/斜坡2/,"
                        ' Under a user-defined rule, and with IsBanMo False, the entry is cleared
                        ' to an empty formula and zero result before the check content is
                        ' attached.
                        If PubModule.IsUserDefineRule AndAlso Not IsBanMo Then
                            calcResult.formula = ""
                            calcResult.result = 0
                            calcResult.formula = ""
                            calcResult.result = 0
                        End If
                        GetDedectionsCheckContent(curEle, col3DCheckAddContent, MemoryProperDataClass.CurType, objKey, calcResult)

                        CalcResults.Add(calcResult, objKey)

                    Case "/小于1斜坡长度，大于1就等于1/,"

                        If PubModule.isQDDERule Then
                            Dim dynamicListLine As ArrayList = Nothing
                            Dim dynamicListLineQd As ArrayList = Nothing

                            ' Same equality test as the other threshold-based cases, so one
                            ' arc-area computation can serve both collections.
                            If GetUserDefineRule(curType, objKey, dynamicListLine, dynamicListLineQd) AndAlso
                                   zcHeight = zcHeightQD AndAlso
                                    maxDTC = minDTC AndAlso minXLC = minHLC AndAlso minMLX = minMLY AndAlso
                                    IsMin = IsMinY Then

                                CalcPolygonArcArea(col, midLines, TopFaces,
                                                   topFace, length, dbArea, facecHeight1, area, topF,
                                                   lowF, GCHPo, IsBanMo,
                                                   zcHeight, dynamicListLine, colYMould, colMould,
                                                   calcResult, objKey, maxDTC, minXLC, minMLX, IsMin)

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResult, objKey)
                            Else
                                CalcPolygonArcArea(col, midLines, TopFaces,
                                                 topFace, length, dbArea, facecHeight1, area, topF,
                                                 lowF, GCHPo, IsBanMo, zcHeight,
                                                 dynamicListLine, colYMould, colMould,
                                                 calcResult, objKey, maxDTC, minXLC, minMLX, IsMin)


                                CalcPolygonArcArea(col, midLines, TopFaces, topFace, length,
                                                   dbArea, facecHeight1, area, topF, lowF,
                                                   GCHPo, IsBanMo, zcHeightQD, dynamicListLineQd, colYMould, colMould,
                                                   calcResultQD, objKey, minDTC, minHLC, minMLY, IsMinY)

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            End If
                        Else
                            CalcResults.Add(calcResult, objKey)
                        End If

                    Case "/斜坡1/,"
                        ' Outside the QD/DE rule mode this key is skipped entirely and adds
                        ' nothing to either collection.
                        If Not PubModule.isQDDERule Then
                            Continue For
                        End If

                        Dim dynamicListLine As ArrayList = Nothing
                        Dim dynamicListLineQd As ArrayList = Nothing
                        If GetUserDefineRule(curType, objKey, dynamicListLine, dynamicListLineQd) AndAlso
                                   zcHeight = zcHeightQD AndAlso
                                   maxDTC = minDTC AndAlso minXLC = minHLC AndAlso minMLX = minMLY AndAlso
                                   IsMin = IsMinY Then
                            ' This is the only area calculator here that is not given col; it uses
                            ' the mid lines and top faces directly.
                            CalcPolygonKjlGDMBZC(midLines, TopFaces,
                                                   topFace, length, dbArea, facecHeight1, area, topF, lowF, GCHPo, IsBanMo,
                                                   zcHeight, maxDTC, minXLC, minMLX,
                                                   dynamicListLine, colYMould, colMould,
                                                   calcResult, objKey, IsMin)
                            CalcResults.Add(calcResult, objKey)
                            QDCalcResults.Add(calcResult, objKey)
                        Else
                            CalcPolygonKjlGDMBZC(midLines, TopFaces,
                                               topFace, length, dbArea, facecHeight1, area, topF, lowF, GCHPo, IsBanMo,
                                               zcHeight, maxDTC, minXLC, minMLX,
                                               dynamicListLine, colYMould, colMould,
                                               calcResult, objKey, IsMin)
                            CalcPolygonKjlGDMBZC(midLines, TopFaces, topFace, length,
                                               dbArea, facecHeight1, area, topF, lowF, GCHPo, IsBanMo, zcHeightQD,
                                               minDTC, minHLC, minMLY,
                                                 dynamicListLineQd, colYMould, colMould, calcResultQD, objKey, IsMinY)

                            CalcResults.Add(calcResult, objKey)
                            QDCalcResults.Add(calcResultQD, objKey)
                        End If
                    Case "/顶面积/,"
                        ' The calculation needs the bottom-area polygon. If there is none, the
                        ' entry gets check content only and is recorded in the DE collection
                        ' alone.
                        Dim polygon = BaseGraphy.GetBoardBottomAreaObj(curEle)
                        If polygon Is Nothing Then
                            GetDedectionsCheckContent(curEle, col3DCheckAddContent, MemoryProperDataClass.CurType, objKey, calcResult)

                            CalcResults.Add(calcResult, objKey)
                            Continue For
                        End If

                        If PubModule.isQDDERule Then
                            Dim dynamicListLine As ArrayList = Nothing
                            Dim dynamicListLineQd As ArrayList = Nothing

                            If GetUserDefineRule(curType, objKey, dynamicListLine, dynamicListLineQd) Then
                                ' The shared-rule branch computes once with the DE list; otherwise
                                ' each side computes its own top area from the same polygon.
                                CalcPolygonTopArea(polygon, IsBanMo, dynamicListLine, calcResult, objKey)

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResult, objKey)
                            Else
                                CalcPolygonTopArea(polygon, IsBanMo, dynamicListLine, calcResult, objKey)
                                CalcPolygonTopArea(polygon, IsBanMo, dynamicListLineQd, calcResultQD, objKey)

                                CalcResults.Add(calcResult, objKey)
                                QDCalcResults.Add(calcResultQD, objKey)
                            End If
                        Else
                            ' Outside the QD/DE rule mode the check content comes from TopFaces1,
                            ' the second face list filled by the geometry routines.
                            GetDedectionsCheckContent(TopFaces1, col3DCheckAddContent, MemoryProperDataClass.CurType, objKey, calcResult)

                            CalcResults.Add(calcResult, objKey)
                        End If

                    ' Any other applied key is cleared and not added to either collection.
                    Case Else
                        calcResult.formula = ""
                        calcResult.result = 0
                End Select
            End If

        Next

        ' The collections are aggregated only under the QD/DE rule mode. Each is resolved in its
        ' own mode first, because GetQDResult then reads both, and the enterprise step runs last
        ' on the QD set.
        If PubModule.isQDDERule Then

            GetItemResult(CalcResults, BaseGraphy.Mode.ZDYDE)
            GetItemResult(QDCalcResults, BaseGraphy.Mode.ZDYQD)
            GetQDResult(CalcResults, QDCalcResults)
            GetEnterpriseResult(QDCalcResults)
        End If
    End Sub


End Class
