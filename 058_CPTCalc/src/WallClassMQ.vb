' Works out quantities for the current wall, footprint roof or handrail element. CalcMQ is the
' entry point: roofs go to CalcRoofMQ, and walls collect beam and slab data, characteristic text
' and the user-defined quota (定额) and bill (清单) rules. It then runs one Calc helper per applied
' item and hands both result sets to GetItemResult, GetQDResult and GetEnterpriseResult.
' CalcLGPoleLen and CalcLGWallLen measure the handrail length that lies over crossing columns and
' walls. CalcLGPoleLen fills PoleObjs, which CalcLGWallLen reads so that wall length already
' covered by a column is not counted again. Both record every element that contributed in
' col3DCheckId.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Collections
Imports Autodesk.Revit.DB.Architecture
Imports CptLib
Imports CPTCalc.To130
Imports Autodesk.Revit.UI.Selection
Imports GraphicsMathLib
Imports RevitGeometryLib.UnitConversion
Imports RevitGeometryLib.PubClass
Imports System.Math
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Mechanical
Imports LockClass.LockClasses
Imports ElevationLib

Imports DbOperation
Imports CADTools
Imports Autodesk.Revit
Imports RevitGeometryLib
Imports RevitGeometryLib.UnitComBustible
Imports ComponentProper
Imports System.Windows.Forms
Imports ComponentLib
Imports CadLib

Imports RevitFunc
Imports Autodesk.Revit.DB.Electrical
Imports CPTCalc.Wdsys

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

#Region "职责区:暂时没用"


    ''' <summary>
    ''' Sums, over every crossing column whose height range meets the handrail's, the length of the
    ''' handrail geometry that falls inside the column's plan area. It returns 0 when there are no
    ''' columns or no handrail geometry. It also appends each contributing column's area block to
    ''' PoleObjs for CalcLGWallLen and adds the column Id once to col3DCheckId.
    ''' </summary>
    Private Function CalcLGPoleLen(ByVal colCrossPole As Collection, _
                                    ByVal isT As Boolean, _
                                                    ByRef PoleObjs() As GraphicsBlock, _
                                                    ByRef col3DCheckId As Collection)
        '计算立柱长度
        'col3DCheckId-参与了计算支持板的柱子ID号
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            '不存在柱子 
            Return 0
        End If
        '获取栏杆绘图区域
        Dim colLanGanGraphy As Collection = GetHandRailsGraphy(curEle)
        ' With no handrail drawing regions there is nothing to overlay, so the length is 0 and
        ' PoleObjs and col3DCheckId are left unchanged.
        If colLanGanGraphy Is Nothing OrElse colLanGanGraphy.Count = 0 Then
            Return 0
        End If
        '获取其高度范围
        Dim bx As BoundingBoxXYZ = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId))
        ' The bounding box is taken in the element's owner view, and Z is multiplied by 304.8 to
        ' turn Revit's internal feet into millimetres. This gives the same unit as the column
        ' heights. For example, a Max.Z of 3.5 gives 1066.8.
        Dim LgMaxVal As Double = bx.Max.Z * 304.8
        Dim LgMinVal As Double = bx.Min.Z * 304.8

        ' Running total over all columns; each column's own length is added once, after all
        ' handrails have been overlaid on it.
        Dim num As Double = 0
        For Each elepole As Element In colCrossPole
            '开始计算每个柱子剪力墙上部分的栏杆长度
            Dim h1 As Double = 0 '柱子的顶厚度
            Dim h2 As Double = 0 '柱子的顶厚度

            ' Fills h1 and h2 with the column's absolute top and bottom heights. They are passed
            ' by reference, so they stay 0 if nothing is set.
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, elepole, h1, h2)

            ' All four heights are truncated to Integer before the test. Columns whose range
            ' IsCross does not report as meeting the handrail's range are skipped.
            If BaseGraphy.IsCross(CInt(LgMaxVal), CInt(LgMinVal), CInt(h1), CInt(h2)) = False Then
                Continue For
            End If

            '柱子的绘图对象
            Dim Len As Double = 0
            Dim outObjs() As GraphicsBlock = Nothing
            Dim poleCptObj As GraphicsBlock = Nothing

            ' Columns without area geometry, or whose block has zero or negative area, cannot
            ' overlap the handrail and are skipped before any overlay work.
            If MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, elepole, poleCptObj) = False OrElse poleCptObj Is Nothing OrElse CDbl(poleCptObj.CalcArea()) <= 0 Then '获取柱子的绘图信息
                Continue For
            End If

            '开始计算长度
            '开始循环每个栏杆
            For Each pGraphyCpt As GraphicsBlock In colLanGanGraphy
                '获取栏杆和柱子顶端面积的覆盖面
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, pGraphyCpt, poleCptObj, outObjs)
                ' An empty or missing overlay means this handrail region does not pass over the
                ' column.
                If outObjs Is Nothing OrElse outObjs.Length = 0 Then
                    Continue For
                End If

                '绘图片段
                For Each pLine As GraphicsBlock In outObjs
                    ' Len is declared once per column, so it gathers the overlay segments from
                    ' every handrail region over that column. For example, segments of 1200 and
                    ' 300 give 1500.
                    Len += pLine.CalcLen
                Next

                ' Only a column that really contributed length is registered. Once Len is
                ' non-zero, every later handrail with an overlay also registers again.
                If Len = 0 Then
                    Continue For
                End If
                ' The collection is keyed by the Id string, so the Contains check keeps each
                ' column in it at most once.
                If col3DCheckId.Contains(elepole.Id.IntegerValue.ToString()) = False Then
                    col3DCheckId.Add(elepole.Id.IntegerValue, elepole.Id.IntegerValue.ToString)
                End If

                ' PoleObjs grows by one slot for each handrail region that reaches this point, so
                ' the same column block can appear in it more than once.
                If PoleObjs Is Nothing Then
                    ReDim PoleObjs(0)
                Else
                    ReDim Preserve PoleObjs(PoleObjs.Length)
                End If
                ' The new last slot holds the column's area block, which CalcLGWallLen later tests
                ' wall segments against.
                PoleObjs(PoleObjs.Length - 1) = poleCptObj
            Next

            ' After all handrail regions have been processed, the column's accumulated length is
            ' added to the running total.
            num += Len
        Next

        Return num
    End Function

    ''' <summary>
    ''' Sums the handrail length over crossing walls, leaving out the parts already lying over the
    ''' columns in PoleObjs. It returns an Integer-accumulated total as Double. Each contributing
    ''' wall Id is added once to col3DCheckId. PoleObjs should come from CalcLGPoleLen, so that
    ''' column and wall lengths do not overlap.
    ''' </summary>
    Private Function CalcLGWallLen(ByVal colCrossWall As Collection, _
                                    ByVal PoleObjs() As GraphicsBlock, _
                                                    ByRef col3DCheckId As Collection) As Double
        ' With no crossing walls the result is 0 and col3DCheckId is left unchanged.
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
            Return 0
        End If

        Dim nums As Integer = 0

        '剪力墙的情况
        '获取栏杆绘图区域-应该只有一个栏杆
        Dim colLanGanGraphy As Collection = GetHandRailsGraphy(curEle)
        If colLanGanGraphy Is Nothing OrElse colLanGanGraphy.Count = 0 Then
            Return 0
        End If
        '获取其高度范围
        Dim bx As BoundingBoxXYZ = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId))
        ' Same feet-to-millimetre conversion as in CalcLGPoleLen, so heights compare in one unit.
        Dim LgMaxVal As Double = bx.Max.Z * 304.8
        Dim LgMinVal As Double = bx.Min.Z * 304.8

        For Each elewallPole As Element In colCrossWall
            '开始计算每个翼墙的长度
            Dim h1 As Integer = 0 '墙的上厚度
            Dim h2 As Integer = 0 '墙的下厚度

            ' The wall heights are received into Integer variables, unlike the Double heights used
            ' for columns.
            MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elewallPole, h1, h2)

            If BaseGraphy.IsCross(CInt(LgMaxVal), CInt(LgMinVal), CInt(h1), CInt(h2)) = False Then
                Continue For
            End If

            ' A wall with no line geometry is skipped; the boundary collection is only used as
            ' this presence check.
            Dim colWallBound As Collection = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elewallPole)
            If colWallBound Is Nothing OrElse colWallBound.Count = 0 Then
                '获取绘图信息
                Continue For
            End If

            ' The overlay below uses this wall block from BaseGraphy.GetWallGraphy, not
            ' colWallBound.
            Dim wallobj As GraphicsBlock = Nothing
            wallobj = BaseGraphy.GetWallGraphy(elewallPole)
            If wallobj Is Nothing Then
                Continue For
            End If

            '开始计算长度
            '开始循环每个栏杆
            For Each pGraphyCpt As GraphicsBlock In colLanGanGraphy
                '获取栏杆和柱子顶端面积的覆盖面
                Dim outobj() As GraphicsBlock = Nothing
                ' Here only a Nothing result is skipped; an empty array simply makes the inner
                ' loop do nothing.
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, pGraphyCpt, wallobj, outobj)
                If outobj Is Nothing Then
                    Continue For
                End If

                '绘图片段
                For Each pLine As GraphicsBlock In outobj
                    Dim nLine As Integer = 0
                    Dim curFullVal As Double = 0
                    ' With no column blocks the whole segment length counts. Otherwise each
                    ' column's collinear overlap with the segment is subtracted.
                    If Not PoleObjs Is Nothing Then
                        '分析计算每个柱子的区域
                        For nLine = 0 To PoleObjs.Length - 1
                            Dim curOverLayVal As Double = 0
                            ' If any column fully contains the segment, the loop leaves early with
                            ' nLine below PoleObjs.Length. The check after the loop then drops the
                            ' whole segment.
                            If LayerObjectClass.IsFullContain(PoleObjs(nLine), pLine) Then
                                Exit For
                            End If

                            Dim collinearobj As New Collection
                            ' LineArea fills collinearobj with two end points as x1, y1, x2, y2.
                            ' The distance between them is the part of the segment that runs
                            ' inside this column.
                            If GraphicsMathLib.ComponentMath.LineArea(pLine, PoleObjs(nLine), collinearobj) Then
                                curOverLayVal += CadLib.MathClass.CalcDistance(collinearobj(1), collinearobj(2), collinearobj(3), collinearobj(4))
                            End If
                            curFullVal += curOverLayVal
                        Next
                        ' nLine equals PoleObjs.Length only when the loop ran through all columns
                        ' without meeting a full containment, so only then is the segment
                        ' measured.
                        If nLine >= PoleObjs.Length Then

                        Else
                            Continue For
                        End If
                    End If

                    ' Worked example: a 3000 segment with overlaps of 400 and 200 adds 2400. If
                    ' the overlaps reach or pass the segment length, nothing is added.
                    Dim sumLen As Double = pLine.CalcLen
                    If sumLen - curFullVal <= 0 Then
                        Continue For
                    End If
                    ' CInt rounds each remaining segment length to a whole number before adding it
                    ' to the total.
                    nums += CInt(sumLen - curFullVal)

                    ' Keyed by the Id string so that each wall enters col3DCheckId at most once,
                    ' even across many segments.
                    If col3DCheckId.Contains(elewallPole.Id.IntegerValue.ToString) = False Then
                        col3DCheckId.Add(elewallPole.Id.IntegerValue, elewallPole.Id.IntegerValue.ToString())
                    End If
                Next
            Next
        Next
        ' Total wall-side handrail length, built up from the rounded segment values.
        Return nums
    End Function
#End Region

    ''' <summary>
    ''' 墙面迷蒙
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcMQ()
        ' Roof elements have their own calculation and never go through the wall path below.
        If TypeOf curEle Is FootPrintRoof Then
            CalcRoofMQ()
            Exit Sub
        End If

        ' Elements that are neither a footprint roof nor a wall produce no results here.
        If TypeOf curEle Is Wall Then

            '第一步获取墙体的锚固长度
            Dim Width As Double = (CType(curEle, Wall)).Width
            ' liangdian stays 0 in this method and is passed like that to CalcMqSkeleton.
            Dim liangdian As Integer = 0 '长度方向有梁根数
            Dim gjArr As Collection = Nothing
            ' isUserDefineRule is captured but not read later here; the rule mode is read again
            ' from PubModule.IsUserDefineRule below.
            Dim isUserDefineRule As Boolean = PubModule.IsUserDefineRule

            '本身的长度
            Dim intLen As Integer = curGraphy.CalcLen
            '开始遍历所有的规则
            '先组装锚固信息

            Dim isGird As Boolean = False
            Dim FLDimVal As Double = 0

            '增加板和梁的绘图单元
            Dim WallGraphy = BaseGraphy.GetWallGraphy(curEle)

            '获取梁信息
            Dim colFLArr As New Collection

            Dim colFloorArr As New Collection
            Dim gm As New Collection
            ' The first call passes no girders and collects into a throwaway collection gm, so
            ' Aver is the slab-only average. The second call adds colGirder and fills colFLArr,
            ' averGird and colFloorArr, which are passed with FLDimVal to every Calc helper.
            Dim Aver As Double = GetWallAverGirderBoardPlyByEntity(curEle, False, 1, False, Nothing, Nothing, 0, colFloor, gjArr, gm, 0, Nothing)
            Dim averGird As Double = 0
            FLDimVal = GetWallAverGirderBoardPlyByEntity(curEle, False, 1, isGird, colGirder, Nothing, 0, colFloor, gjArr, colFLArr, averGird, colFloorArr)
            '添加过滤规则

            Dim dyarr As Collection = Nothing
            Dim bHight As Double = 0
            Dim mQHight As Double = 0

            ' colQL and colFL are merged into dyarr, which CalcSubLHeight reads only under the
            ' non-user-defined rule.
            AddTwoCollection(colQL, colFL, dyarr)
            ' bHight and mQHight are output arguments of CalcSubLHeight.
            If PubModule.IsUserDefineRule = False Then
                '非自定义规则
                CalcSubLHeight(dyarr, curGraphy, bHight, mQHight)
            End If

            '开始获取分类信息
            Dim NameColl As New Collection
            Dim NameCollValue As New Collection

            ' The item names to evaluate come from the current component type. Each name becomes
            ' the key sKey under which results are stored.
            Dim calcNameDicPro As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
            '根据名称获取计算规则
            Dim curItemCalcRuleColl As New Collection
            Dim curItemCalcRuleQDCollRes As New Collection
            Dim curType As String = MemoryProperDataClass.CurType
            Dim CurCalcName As String = String.Empty

            '获取快速工程量台
            Dim colAppliedAllItem As Collection = GetAppliedCountItem()

            '获取图元的特性
            Dim sCha As String = ""
            '一般图元的特性是设计要求，规格和材质信息，设计要求一般为
            AddCharacteristic(curEle, sCha)

            ' The type parameter value is read from the element's type, not from the instance. It
            ' is added to the characteristic string under the same parameter name.
            Dim stuff As String = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), m_doc)
            AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), stuff, sCha)

            ' An extra characteristic is added for polyline and arc graphics; any other shape adds
            ' nothing here.
            If TypeOf curGraphy Is PolyLineBlock Then
                AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17274), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17286), sCha)
            ElseIf TypeOf curGraphy Is ArcBlock Then
                AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17274), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(17294), sCha)
            End If

            '注释
            AddAnnotation(curEle, sCha)

            '循环所有的项
            For Each sKey As String In calcNameDicPro
                ' Only items enabled in the applied quick quantity list are computed. This keeps
                ' both result collections limited to those keys.
                If colAppliedAllItem.Contains(sKey) = False Then
                    '不是快速工程量里指定的项-不计算
                    Continue For
                End If
                Dim cNameColl As New Collection

                ' Two separate result objects let the quota and bill rules give different values
                ' under the same key. Both start with the same characteristic and remark.
                Dim itemCalcresult As New CalcResult With {.characteristic = sCha, .remark = CStr(GetRemark(curEle, curValue.cptClass, sKey))}
                Dim itemCalcresultQD As New CalcResult With {.characteristic = sCha, .remark = CStr(GetRemark(curEle, curValue.cptClass, sKey))}

                ' Each case picks the helper for its item. A True return from GetUserDefineRule
                ' means the quota and bill rules match, so one computed result is stored in both
                ' collections. Otherwise the helper runs twice, once per rule list.
                Select Case sKey
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35914)
                        ' When isQDDERule is False, both collections receive itemCalcresultQD,
                        ' which carries only the characteristic and remark.
                        If isQDDERule Then
                            Dim arrDingE As ArrayList = Nothing
                            Dim arrQDRules As ArrayList = Nothing
                            ' arrDingE and arrQDRules are filled by GetUserDefineRule and then
                            ' passed to the helper as its rule list.
                            If GetUserDefineRule(curType, sKey, arrDingE, arrQDRules) Then
                                '定额规则和清单规则是一样的
                                CalcMqArea(intLen, arrDingE, FLDimVal, colFLArr, averGird, colFloorArr, Aver, isGird, itemCalcresult, sKey)
                                curItemCalcRuleColl.Add(itemCalcresult, sKey)
                                curItemCalcRuleQDCollRes.Add(itemCalcresult, sKey)
                            Else
                                '定额规则和清单规则是不一样的
                                CalcMqArea(intLen, arrDingE, FLDimVal, colFLArr, averGird, colFloorArr, Aver, isGird, itemCalcresult, sKey)
                                CalcMqArea(intLen, arrQDRules, FLDimVal, colFLArr, averGird, colFloorArr, Aver, isGird, itemCalcresultQD, sKey)
                                curItemCalcRuleColl.Add(itemCalcresult, sKey)
                                curItemCalcRuleQDCollRes.Add(itemCalcresultQD, sKey)
                            End If
                        Else

                            ' Adding under sKey relies on each name from GetClassnameCount being
                            ' unique. A duplicate key makes Collection.Add throw.
                            curItemCalcRuleColl.Add(itemCalcresultQD, sKey)
                            curItemCalcRuleQDCollRes.Add(itemCalcresultQD, sKey)
                        End If

                    ' Two item names share CalcMqJsj1 and the same branching as the area case.
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8816), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35926)
                        If isQDDERule Then
                            Dim arrDingE As ArrayList = Nothing
                            Dim arrQDRules As ArrayList = Nothing
                            If GetUserDefineRule(curType, sKey, arrDingE, arrQDRules) Then
                                '定额规则和清单规则是一样的
                                CalcMqJsj1(intLen, arrDingE, FLDimVal, colFLArr, averGird, colFloorArr, Aver, isGird, itemCalcresult, sKey)
                                curItemCalcRuleColl.Add(itemCalcresult, sKey)
                                curItemCalcRuleQDCollRes.Add(itemCalcresult, sKey)
                            Else
                                '定额规则和清单规则是不一样的
                                CalcMqJsj1(intLen, arrDingE, FLDimVal, colFLArr, averGird, colFloorArr, Aver, isGird, itemCalcresult, sKey)
                                CalcMqJsj1(intLen, arrQDRules, FLDimVal, colFLArr, averGird, colFloorArr, Aver, isGird, itemCalcresultQD, sKey)
                                curItemCalcRuleColl.Add(itemCalcresult, sKey)
                                curItemCalcRuleQDCollRes.Add(itemCalcresultQD, sKey)
                            End If
                        Else

                            curItemCalcRuleColl.Add(itemCalcresultQD, sKey)
                            curItemCalcRuleQDCollRes.Add(itemCalcresultQD, sKey)
                        End If
                    ' These two items reset the quota result to an empty formula and zero before
                    ' CalcMqJsj2 writes into it.
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35938), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35952)
                        '定额规则和清单规则是不一样的
                        itemCalcresult.formula = ""
                        ' Without isQDDERule this zeroed object is not stored; the bill object is
                        ' stored for both.
                        itemCalcresult.result = 0
                        If isQDDERule Then
                            Dim arrDingE As ArrayList = Nothing
                            Dim arrQDRules As ArrayList = Nothing
                            If GetUserDefineRule(curType, sKey, arrDingE, arrQDRules) Then
                                '定额规则和清单规则是一样的
                                CalcMqJsj2(intLen, arrDingE, FLDimVal, colFLArr, averGird, colFloorArr, Aver, isGird, itemCalcresult, sKey)
                                curItemCalcRuleColl.Add(itemCalcresult, sKey)
                                curItemCalcRuleQDCollRes.Add(itemCalcresult, sKey)
                            Else
                                '定额规则和清单规则是不一样的
                                CalcMqJsj2(intLen, arrDingE, FLDimVal, colFLArr, averGird, colFloorArr, Aver, isGird, itemCalcresult, sKey)
                                CalcMqJsj2(intLen, arrQDRules, FLDimVal, colFLArr, averGird, colFloorArr, Aver, isGird, itemCalcresultQD, sKey)
                                curItemCalcRuleColl.Add(itemCalcresult, sKey)
                                curItemCalcRuleQDCollRes.Add(itemCalcresultQD, sKey)
                            End If
                        Else

                            curItemCalcRuleColl.Add(itemCalcresultQD, sKey)
                            curItemCalcRuleQDCollRes.Add(itemCalcresultQD, sKey)
                        End If
                    ' This item stores a collection of results per key instead of a single
                    ' CalcResult. There is one entry per extra length from GetItemAddValue.
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20442)
                        Dim arrDingE As New Collection
                        Dim arrQDRules As New Collection
                        If isQDDERule Then
                            '添加单个的长度
                            Dim alcz As Collection = Nothing
                            Dim jsjcz As Collection = Nothing
                            ' alcz and jsjcz hold flat pairs: a length at each odd index and its
                            ' storage key at the following even index. Both are read without a
                            ' Nothing check, so GetItemAddValue is expected to fill both.
                            GetItemAddValue(MemoryProperDataClass.CurType, sKey, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20498), alcz, jsjcz)
                            '遍历所有的额外的添加值
                            Dim arrDingE1 As ArrayList = Nothing
                            Dim arrQD1 As ArrayList = Nothing
                            ' In this branch the alcz lengths use arrDingE1 and the jsjcz lengths
                            ' use arrQD1. One cache CalcResColl, keyed by the length text, serves
                            ' both lists, so a length seen in alcz is reused for the same length
                            ' in jsjcz.
                            If GetUserDefineRule(curType, sKey, arrDingE1, arrQD1) Then
                                '定额规则和清单规则是一样的
                                Dim CalcResColl As New Collection()
                                ' Example: alcz of 1200, k1, 1200, k2 computes 1200 once for k1.
                                ' It then copies the cached result for k2, so arrDingE gets two
                                ' entries.
                                If alcz.Count > 0 Then
                                    ' Step 2 walks the pairs; the loop relies on alcz having an
                                    ' even count, since ic + 1 is read each pass.
                                    For ic As Integer = 1 To alcz.Count Step 2
                                        If CalcResColl.Contains(CStr(alcz(ic))) Then
                                            '已经计算过了 
                                            itemCalcresultQD = CType(CalcResColl.Item(CStr(alcz(ic))), CalcResult).Copy
                                            arrDingE.Add(itemCalcresultQD.Copy, CStr(alcz(ic + 1)))
                                            Continue For
                                        End If
                                        ' The length text is converted with CDbl, so each odd
                                        ' entry must be numeric.
                                        Dim clen As Double = CDbl(alcz(ic))
                                        CalcMqLgLen(clen, intLen, arrDingE1, itemCalcresultQD, sKey)
                                        arrDingE.Add(itemCalcresultQD.Copy, CStr(alcz(ic + 1)))
                                        '添加已经计算的结果
                                        CalcResColl.Add(itemCalcresultQD.Copy, CStr(alcz(ic)))
                                    Next
                                End If
                                ' The bill-side pairs are stored into arrQDRules, using the same
                                ' pair layout and cache.
                                If jsjcz.Count > 0 Then
                                    For ic As Integer = 1 To jsjcz.Count Step 2
                                        If CalcResColl.Contains(CStr(jsjcz(ic))) Then
                                            '已经计算过了 
                                            itemCalcresult = CType(CalcResColl.Item(CStr(jsjcz(ic))), CalcResult).Copy
                                            arrQDRules.Add(itemCalcresult.Copy, CStr(jsjcz(ic + 1)))
                                            Continue For
                                        End If
                                        Dim clen As Double = CDbl(jsjcz(ic))
                                        CalcMqLgLen(clen, intLen, arrQD1, itemCalcresult, sKey)
                                        arrQDRules.Add(itemCalcresult.Copy, CStr(jsjcz(ic + 1)))
                                        '添加已经计算的结果
                                        CalcResColl.Add(itemCalcresult.Copy, CStr(jsjcz(ic)))
                                    Next
                                End If
                                ' The whole per-key collections are stored, not single results, so
                                ' later steps must handle a collection under this key.
                                curItemCalcRuleColl.Add(arrDingE, sKey)
                                curItemCalcRuleQDCollRes.Add(arrQDRules, sKey)
                            Else
                                ' Here the quota and bill lengths use separate caches, CalcResColl
                                ' and CalcResColl1, because their rule lists differ and the same
                                ' length may give different results.
                                Dim CalcResColl As New Collection()
                                If alcz.Count > 0 Then
                                    For ic As Integer = 1 To alcz.Count Step 2
                                        If CalcResColl.Contains(CStr(alcz(ic))) Then
                                            '已经计算过了 
                                            itemCalcresultQD = CType(CalcResColl.Item(CStr(alcz(ic))), CalcResult).Copy
                                            arrDingE.Add(itemCalcresultQD.Copy, CStr(alcz(ic + 1)))
                                            Continue For
                                        End If
                                        Dim clen As Double = CDbl(alcz(ic))
                                        CalcMqLgLen(clen, intLen, arrDingE1, itemCalcresultQD, sKey)
                                        arrDingE.Add(itemCalcresultQD.Copy, CStr(alcz(ic + 1)))
                                        '添加已经计算的结果
                                        CalcResColl.Add(itemCalcresultQD.Copy, CStr(alcz(ic)))
                                    Next
                                End If
                                ' The separate bill cache keeps quota results computed with
                                ' arrDingE1 from being reused for bill lengths.
                                Dim CalcResColl1 As New Collection()
                                If jsjcz.Count > 0 Then
                                    For ic As Integer = 1 To jsjcz.Count Step 2
                                        If CalcResColl1.Contains(CStr(jsjcz(ic))) Then
                                            '已经计算过了 
                                            itemCalcresult = CType(CalcResColl1.Item(CStr(jsjcz(ic))), CalcResult).Copy
                                            arrQDRules.Add(itemCalcresult.Copy, CStr(jsjcz(ic + 1)))
                                            Continue For
                                        End If
                                        Dim clen As Double = CDbl(jsjcz(ic))
                                        CalcMqLgLen(clen, intLen, arrQD1, itemCalcresult, sKey)
                                        arrQDRules.Add(itemCalcresult.Copy, CStr(jsjcz(ic + 1)))
                                        '添加已经计算的结果
                                        CalcResColl1.Add(itemCalcresult.Copy, CStr(jsjcz(ic)))
                                    Next
                                End If
                                curItemCalcRuleColl.Add(arrDingE, sKey)
                                curItemCalcRuleQDCollRes.Add(arrQDRules, sKey)
                            End If
                        Else
                            ' Without isQDDERule both collections get the empty new Collections
                            ' created above, so the key still exists.
                            curItemCalcRuleColl.Add(arrDingE, sKey)
                            curItemCalcRuleQDCollRes.Add(arrQDRules, sKey)
                        End If
                    ' Like the CalcMqJsj2 items, the quota result is zeroed first, and the
                    ' skeleton helper then receives liangdian, which is 0 here.
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35972)
                        '定额规则和清单规则是不一样的
                        itemCalcresult.formula = ""
                        itemCalcresult.result = 0
                        If isQDDERule Then
                            Dim arrDingE As ArrayList = Nothing
                            Dim arrQDRules As ArrayList = Nothing
                            If GetUserDefineRule(curType, sKey, arrDingE, arrQDRules) Then
                                '定额规则和清单规则是一样的
                                CalcMqSkeleton(intLen, liangdian, arrDingE, FLDimVal, colFLArr, averGird, colFloorArr, Aver, isGird, itemCalcresult, sKey)
                                ' Same result stored twice because the quota and bill rules match.
                                curItemCalcRuleColl.Add(itemCalcresult, sKey)
                                curItemCalcRuleQDCollRes.Add(itemCalcresult, sKey)
                            Else
                                '定额规则和清单规则是不一样的
                                CalcMqSkeleton(intLen, liangdian, arrDingE, FLDimVal, colFLArr, averGird, colFloorArr, Aver, isGird, itemCalcresult, sKey)
                                CalcMqSkeleton(intLen, liangdian, arrQDRules, FLDimVal, colFLArr, averGird, colFloorArr, Aver, isGird, itemCalcresultQD, sKey)
                                curItemCalcRuleColl.Add(itemCalcresult, sKey)
                                curItemCalcRuleQDCollRes.Add(itemCalcresultQD, sKey)
                            End If
                        Else

                            curItemCalcRuleColl.Add(itemCalcresultQD, sKey)
                            curItemCalcRuleQDCollRes.Add(itemCalcresultQD, sKey)
                        End If
                    ' Second item handled by CalcMqSkeleton; unlike the previous case its quota
                    ' result is not zeroed first.
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(35984)
                        If isQDDERule Then
                            Dim arrDingE As ArrayList = Nothing
                            Dim arrQDRules As ArrayList = Nothing
                            If GetUserDefineRule(curType, sKey, arrDingE, arrQDRules) Then
                                '定额规则和清单规则是一样的
                                CalcMqSkeleton(intLen, liangdian, arrDingE, FLDimVal, colFLArr, averGird, colFloorArr, Aver, isGird, itemCalcresult, sKey)
                                curItemCalcRuleColl.Add(itemCalcresult, sKey)
                                curItemCalcRuleQDCollRes.Add(itemCalcresult, sKey)
                            Else
                                '定额规则和清单规则是不一样的
                                CalcMqSkeleton(intLen, liangdian, arrDingE, FLDimVal, colFLArr, averGird, colFloorArr, Aver, isGird, itemCalcresult, sKey)
                                CalcMqSkeleton(intLen, liangdian, arrQDRules, FLDimVal, colFLArr, averGird, colFloorArr, Aver, isGird, itemCalcresultQD, sKey)
                                curItemCalcRuleColl.Add(itemCalcresult, sKey)
                                curItemCalcRuleQDCollRes.Add(itemCalcresultQD, sKey)
                            End If
                        Else

                            curItemCalcRuleColl.Add(itemCalcresultQD, sKey)
                            curItemCalcRuleQDCollRes.Add(itemCalcresultQD, sKey)
                        End If
                    ' Unhandled item names get a blank quota result that is not added to either
                    ' collection, so they have no key in the results.
                    Case Else
                        itemCalcresult.formula = ""
                        itemCalcresult.result = 0
                End Select
            Next

            '将所有的项转化为工程量结果
            If isQDDERule Then
                ' Conversion only happens under isQDDERule. Otherwise the collected items are left
                ' unconverted.
                GetItemResult(curItemCalcRuleColl, BaseGraphy.Mode.ZDYDE)
                GetItemResult(curItemCalcRuleQDCollRes, BaseGraphy.Mode.ZDYQD)

                ' GetQDResult receives both collections after each one has gone through
                ' GetItemResult in its own mode, and GetEnterpriseResult then works from the bill
                ' set.
                GetQDResult(curItemCalcRuleColl, curItemCalcRuleQDCollRes)
                GetEnterpriseResult(curItemCalcRuleQDCollRes)
            End If
        End If
    End Sub
End Class
