' Works out the quantity results for a fire-protection box built along a girder for the current
' element. It first gathers geometry: whether the element is rectangular, its related girders and
' their side face and solid, pole length, wall height, and how far girders and walls cross it. It
' then builds one characteristic string and walks every applied class name, choosing an area,
' count, opening or volume branch that fills a detail-formula collection and a bill formula
' collection. Instance fields (curEle, CurGraphy, colGirder, colPole, colTwall, colWall) and
' PubModule.m_doc are read throughout, and m_3DCheckId gathers the ids of touched elements for the
' deduction lists. The two collections are resolved by GetItemResult, then passed to GetQDResult
' and GetEnterpriseResult, in that order.
Option Explicit On
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports GeometryPara
Imports Microsoft.VisualBasic.Devices
Imports System.Runtime.InteropServices
Imports RevitLib.RevitDBOClass
Imports CptLib.CptLibClass

Imports System.Math
Imports ProjectXmlAndImge.ProjectXmlAndImgeClass
Imports ComponentLib

Imports SqlDB.SqlDBClass
Imports CadLib
Imports GraphicsMathLib

Imports _short = System.Int16
Imports _int = System.Int32
Imports _long = System.Int64

Imports System.Collections.Generic
Imports ComponentProper
Imports System.Linq
Imports System.Data.SqlClient
Imports CptBase

Imports Autodesk.Revit.ApplicationServices
Imports TJReportData.ReportDataClass
Imports RevitLib

Imports Autodesk.Revit.UI
Imports elevationlib.ElevationLibClass

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase


    ''' 功能：计算梁平面防火宝箱
    Private Sub CalcGirderBW1()

        ' Area is passed to IsRectangularWall, and in the A56 branch it becomes the whole result
        ' when the element is not rectangular.
        Dim Area As Double = 0.0#

        Dim m_doc As Document = PubModule.m_doc
        Dim curEle As Element = Me.curEle
        Dim outValue As Double = 0.0#
        ' isRectWall is passed to every area and volume calculation, and it decides whether the
        ' A56 branch keeps its length-based formula or falls back to Area.
        Dim isRectWall As Boolean = IsRectangularWall(m_doc, curEle, Area, outValue)
        ' One check-id object is shared by all the geometry calls below; the A56 branch later
        ' reads its colPole, colBoard, colWall and colgirder lists to build the deduction id list.
        Dim m_3DCheckId As New QM3DCheckIdClass

        ' Only the first related girder (Item(0)) is ever used; an empty or Nothing list sends the
        ' code to the wall-crossing path instead.
        Dim relationGirder As List(Of Element) = GetRelationGirder(PubModule.m_doc, colGirder, Me.curEle, CurGraphy)

        Dim girderLen As Double = 0.0#
        Dim girderSideFace As Face = Nothing
        Dim girderSideSolid As Solid = Nothing
        ' The side face and solid found here are handed unchanged to every CalcGirderBaoWenArea
        ' and CalcGirderBaoWenVol call in the loop.
        girderSideFace = GetGirderSideFace(relationGirder, girderSideSolid)

        Dim PolygonArr() As GraphicsBlock = Nothing
        Dim PoleLen As Integer = 0

        Dim IsUserDefineRule As Boolean = PubModule.IsUserDefineRule
        ' The pole length is rounded to a whole number by CInt; the A56 branch uses it as the
        ' bearing-wall deduction.
        PoleLen = CInt(GetPolelength(colPole, Me.curEle, CurGraphy, PolygonArr, m_3DCheckId))
        '得到墙高
        Dim wallHeight As Double = GetWallHeight(PubModule.m_doc, Me.curEle)

        ' L_CWallLen is an Integer while W_CWallLen is a Double; the A56 branch picks one of them
        ' as the pole crossing deduction, depending on whether A16 is in the rule.
        Dim L_CWallLen As Integer = 0 '梁宽与墙体相交长度
        Dim W_CWallLen As Double = 0 '柱宽相交墙体的长度
        ' These crossing and stretch values are set to zero again in the A56 branch before they
        ' are recomputed there, so values from earlier steps never leak into that formula.
        Dim girderCrossLen1 As Double = 0#
        Dim girderCrossLen2 As Double = 0#
        Dim girderStretchLen As Double = 0#
        Dim girderStretch As Double = 0#

        ''得到梁宽、柱宽与各种墙体相交长度
        Dim areaList As Collection = Nothing
        ' B_LDLen and eleTopLevel are only passed to GetGriderHeight in the related-girder branch,
        ' so they stay 0 when no girder is related.
        Dim B_LDLen As Double = 0    '梁底离地高
        Dim eleTopLevel As Double = 0#
        '如果与多个梁相交或重合
        If Not relationGirder Is Nothing AndAlso relationGirder.Count > 0 Then

            ' With a related girder, heights and wall crossings are measured from that girder's
            ' outline, built by ConstructGirderAreaObj; areaList is only filled on this path.
            Dim gridElement As Element = relationGirder.Item(0)
            Dim girderGeo As GraphicsBlock = ConstructGirderAreaObj(gridElement)

            IsUserDefineRule = PubModule.IsUserDefineRule

            ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, gridElement, eleTopLevel, B_LDLen, Nothing)

            IsUserDefineRule = PubModule.IsUserDefineRule
            ' At this point both crossing parts are still at their initial zero; the A56 branch
            ' resets and recomputes girderStretchLen from GetCrossGirderLength or
            ' GetGirderBWCrossGirder.
            girderStretchLen = girderCrossLen1 + girderCrossLen2

            '计算梁与墙体相交长度 
            CalcLCWallLen(Me.colTwall, gridElement, L_CWallLen, W_CWallLen, PolygonArr, Nothing, m_3DCheckId)

            '获取梁和边墙相交
            GetGirderOutWallLenWidth(Me.colWall, Me.colPole, gridElement, girderGeo, CurGraphy, areaList, m_3DCheckId)

        Else

            ' Without a related girder, the crossing lengths with colTwall come from the current
            ' element's own graphic and wall height instead.
            IsUserDefineRule = PubModule.IsUserDefineRule

            Dim guodingheight As Double = 0#
            GetGirderBWCrossTwall(Me.curEle, CurGraphy, wallHeight, Me.colTwall, PolygonArr, L_CWallLen, W_CWallLen, guodingheight, m_3DCheckId)


        End If
        ' The path length is rounded by CInt and kept as a Double, so 3456.7 becomes 3457.0;
        ' formulas later divide it by 1000 for display.
        Dim length As Double = CInt(CurGraphy.CalcLen)

        ' Only class names that also appear in AppliedCountItem are calculated; the rest of
        ' classNameDic is skipped.
        Dim classNameDic As Collection = GetClassnameCount(ElevationLib.MemoryProperDataClass.CurType)
        Dim itemValue As String

        '工程量明细计算式集合
        Dim colDetialFormula As New Collection
        '工程量计算式集合
        Dim colQDJSS As New Collection

        Dim strCurType As String = ElevationLib.MemoryProperDataClass.CurType
        Dim AppliedCountItem As Collection = GetAppliedCountItem()



        ' One characteristic string is built once and shared by every result object created in the
        ' loop below.
        Dim characteristic As String = ""
        '求特征

        AddCharacteristic(Me.curEle, characteristic)
        '添加名称
        itemValue = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(Me.curEle.GetTypeId), BuiltInParameter.ALL_MODEL_TYPE_NAME, PubModule.m_doc)
        ' The element's type name is read from its type element and appended under the
        ' ALL_MODEL_TYPE_NAME parameter key.
        AddCharacteristic(BuiltInParameter.ALL_MODEL_TYPE_NAME, itemValue, characteristic)
        ' The box thickness BaoWenPly is appended as a formatted number under the label 板厚.
        AddCharacteristic("板厚", CTDbl(BaoWenPly), characteristic)
        '添加注释
        AddAnnotation(Me.curEle, characteristic)

        '计算

        For Each classname As String In classNameDic

            If AppliedCountItem.Contains(classname) Then
                ' Each class gets two result objects with the same characteristic and remark:
                ' ysCalcResult for the ysRule side and cptCalcResult for the cptRule side.
                Dim ysCalcResult = New CptLib.CalcResult() With {.characteristic = characteristic, .remark = GetRemark(Me.curEle, Me.curValue.cptClass, classname)}
                Dim cptCalcResult = New CptLib.CalcResult() With {.characteristic = characteristic, .remark = GetRemark(Me.curEle, Me.curValue.cptClass, classname)}

                ' girderList holds element ids keyed by their string form; the Contains checks
                ' below keep an id from being added twice. It is only filled in the A56 branch, so
                ' other cases pass it empty.
                Dim girderList As New Collection

                Select Case classname
                    ' For A54, A60 and A61 the remark gets A39 for a polyline path or A40 for an
                    ' arc path, and nothing for any other graphic type.
                    Case A54, A60, A61
                        '每延长米片材层数
                        If TypeOf Me.CurGraphy Is PolyLineBlock Then
                            ysCalcResult.remark &= A39
                            cptCalcResult.remark &= A39
                        ElseIf TypeOf Me.CurGraphy Is ArcBlock Then
                            ysCalcResult.remark &= A40
                            cptCalcResult.remark &= A40
                        End If
                        Dim ysRule As ArrayList = Nothing
                        Dim cptRule As ArrayList = Nothing
                        ' When GetUserDefineRule returns True, one calculation with ysRule is done
                        ' and the same result object goes into both collections; otherwise each
                        ' side is calculated with its own rule.
                        If GetUserDefineRule(strCurType, classname, ysRule, cptRule) Then
                            CalcGirderBaoWenArea(girderSideSolid, girderSideFace, Area, relationGirder, length,
                                                B_LDLen, wallHeight, isRectWall, ysRule, m_3DCheckId,
                                                 ysCalcResult, classname)

                            ' Collection.Add with an existing key raises an error, so each class
                            ' name can be added only once per collection in this loop.
                            colDetialFormula.Add(ysCalcResult, classname)
                            colQDJSS.Add(ysCalcResult, classname)
                        Else

                            CalcGirderBaoWenArea(girderSideSolid, girderSideFace, Area, relationGirder, length,
                                                B_LDLen, wallHeight, isRectWall, ysRule, m_3DCheckId,
                                                 ysCalcResult, classname)
                            CalcGirderBaoWenArea(girderSideSolid, girderSideFace, Area, relationGirder, length,
                                                B_LDLen, wallHeight, isRectWall, cptRule, m_3DCheckId,
                                                 cptCalcResult, classname)

                            ' The ysRule result goes to the detail collection and the cptRule
                            ' result to the bill collection.
                            colDetialFormula.Add(ysCalcResult, classname)
                            colQDJSS.Add(cptCalcResult, classname)
                        End If
                    ' For A62 the area results are expanded by GetXsPly into collections of
                    ' per-item results, and those collections are stored instead of single
                    ' results.
                    Case A62
                        '个数

                        Dim ysCalcResultCol As New Collection
                        Dim cptCalcResultCol As New Collection

                        Dim ysRule As ArrayList = Nothing
                        Dim cptRule As ArrayList = Nothing
                        If GetUserDefineRule(strCurType, classname, ysRule, cptRule) Then
                            CalcGirderBaoWenArea(girderSideSolid, girderSideFace, Area, relationGirder, length,
                                               B_LDLen, wallHeight, isRectWall, ysRule, m_3DCheckId,
                                               ysCalcResult, classname)

                            ' The bill side gets a copy of the ysRule result, so GetXsPly receives
                            ' two separate objects with the same values.
                            cptCalcResult = ysCalcResult.Copy
                        Else

                            CalcGirderBaoWenArea(girderSideSolid, girderSideFace, Area, relationGirder, length,
                                               B_LDLen, wallHeight, isRectWall, ysRule, m_3DCheckId,
                                               ysCalcResult, classname)
                            CalcGirderBaoWenArea(girderSideSolid, girderSideFace, Area, relationGirder, length,
                                               B_LDLen, wallHeight, isRectWall, cptRule, m_3DCheckId,
                                               cptCalcResult, classname)
                        End If
                        GetXsPly(classname, ysCalcResult, cptCalcResult, ysCalcResultCol, cptCalcResultCol, characteristic)

                        ' In this case the cpt collection goes to the detail collection and the ys
                        ' collection to the bill collection.
                        colDetialFormula.Add(cptCalcResultCol, classname)
                        colQDJSS.Add(ysCalcResultCol, classname)

                    ' For A56 only ysCalcResult is used; the same object is stored in both
                    ' collections.
                    Case A56
                        '洞口面积 dkmj
                        If TypeOf Me.CurGraphy Is PolyLineBlock Then
                            ysCalcResult.remark &= A39
                        ElseIf TypeOf Me.CurGraphy Is ArcBlock Then
                            ysCalcResult.remark &= A40
                        End If


                        ' The opening formula is only built under a user-defined rule; otherwise
                        ' ysCalcResult keeps its initial formula and result, and only the
                        ' deduction content is added to it.
                        If PubModule.IsUserDefineRule Then
                            ' curItem lists the rule's tokens; each Contains test below turns on
                            ' one deduction and adds the matching element ids to girderList.
                            Dim curItem As ArrayList = GetUserDefineRule(strCurType, classname)
                            Dim opening As Double = 0
                            Dim bearingWallLen As Double = 0 '承重墙个数
                            Dim poleCrossLen As Double = 0 '柱个数

                            Dim isBearingWall As Boolean = False
                            Dim isPole As Boolean = False
                            Dim isGirder As Boolean = False

                            If Not curItem Is Nothing AndAlso curItem.Count > 0 Then
                                '墙厚吗
                                If curItem.Contains(A16) Then
                                    isBearingWall = True
                                    ' The bearing-wall deduction uses the rounded pole length, and
                                    ' every pole id found by the 3D check is listed for deduction.
                                    bearingWallLen = PoleLen
                                    For Each eleId As Integer In m_3DCheckId.colPole
                                        If Not girderList.Contains(CStr(eleId)) Then
                                            girderList.Add(eleId, eleId.ToString)
                                        End If
                                    Next
                                End If
                                ' A55 or A47 turns on the girder crossing recalculation further
                                ' down.
                                If curItem.Contains(A55) OrElse curItem.Contains(A47) Then
                                    isPole = True
                                End If
                                If curItem.Contains(A49) Then
                                    ' opening is subtracted from wallHeight to give the height
                                    ' factor of the formula.
                                    opening = girderLen
                                    For Each eleId As Integer In m_3DCheckId.colBoard

                                        If Not girderList.Contains(CStr(eleId)) Then
                                            girderList.Add(eleId, eleId.ToString)
                                        End If
                                    Next
                                End If

                                ' The A16 test above must run first, because isBearingWall chooses
                                ' L_CWallLen over W_CWallLen here.
                                If curItem.Contains(A50) OrElse curItem.Contains(A70) Then
                                    If isBearingWall Then
                                        poleCrossLen = L_CWallLen
                                    Else
                                        poleCrossLen = W_CWallLen
                                    End If
                                    '边墙宽
                                    For Each eleId As Integer In m_3DCheckId.colWall

                                        If Not girderList.Contains(CStr(eleId)) Then
                                            girderList.Add(eleId, eleId.ToString)
                                        End If
                                    Next
                                End If

                                ' isGirder switches the formula to the per-segment form built from
                                ' areaList when that list has entries.
                                If curItem.Contains(A67) Then
                                    isGirder = True

                                    For Each eleId As Integer In m_3DCheckId.colgirder

                                        If Not girderList.Contains(CStr(eleId)) Then
                                            girderList.Add(eleId, eleId.ToString)
                                        End If
                                    Next

                                End If
                            End If

                            ' These values are cleared so this class's crossing length depends
                            ' only on the calls below.
                            girderCrossLen1 = 0
                            girderCrossLen2 = 0
                            girderStretchLen = 0
                            girderStretch = 0
                            '如果与多个梁相交或重合
                            If isPole Then
                                If Not relationGirder Is Nothing AndAlso relationGirder.Count > 0 Then

                                    Dim gridElement As Element = relationGirder.Item(0)
                                    Dim girderGeo As GraphicsBlock = ConstructGirderAreaObj(gridElement)

                                    ' PolygonArr is passed only when the bearing-wall deduction is
                                    ' on; otherwise Nothing is passed for it.
                                    If isBearingWall Then
                                        GetCrossGirderLength(gridElement, Me.colGirder, PolygonArr, girderCrossLen1, girderCrossLen2, Nothing, girderStretch, Nothing, girderList)
                                    Else
                                        GetCrossGirderLength(gridElement, Me.colGirder, Nothing, girderCrossLen1, girderCrossLen2, Nothing, girderStretch, Nothing, girderList)
                                    End If
                                    ' The total stretch length is the sum of both crossing parts
                                    ' and is subtracted from the path length below.
                                    girderStretchLen = girderCrossLen2 + girderCrossLen1

                                ElseIf isBearingWall Then

                                    ' Without a related girder, the crossing with colGirder is
                                    ' measured from the current element's graphic, and PolygonArr
                                    ' is again passed only for a bearing-wall rule.
                                    GetGirderBWCrossGirder(Me.curEle, CurGraphy, wallHeight, Me.colGirder, PolygonArr, girderStretchLen, girderStretch, girderList)

                                Else

                                    GetGirderBWCrossGirder(Me.curEle, CurGraphy, wallHeight, Me.colGirder, Nothing, girderStretchLen, girderStretch, girderList)

                                End If
                            End If


                            ' Net length equals path length minus all deductions: with length
                            ' 6000, bearingWallLen 400, girderStretchLen 300 and poleCrossLen 200
                            ' it is 5100. With wallHeight 3000, opening 0 and girderStretch 150000
                            ' the result is 3000*5100/1e6 - 0.15 = 15.15.
                            Dim xldkmj As Double = length - (bearingWallLen + girderStretchLen + poleCrossLen)
                            If isGirder Then
                                ' With girder deduction on and an empty areaList, the single
                                ' net-length formula is used, the same one as the non-girder case.
                                If areaList Is Nothing OrElse areaList.Count = 0 Then
                                    ysCalcResult.formula = A79 & CTDbl(wallHeight / 1000) & A76 & CTDbl(opening / 1000) & A42 & CTDbl(xldkmj / 1000) & A44 & CTDbl(girderStretch / 1000 / 1000)
                                    ysCalcResult.result = (wallHeight - opening) * xldkmj / 1000 / 1000 - girderStretch / 1000 / 1000
                                Else
                                    Dim index As _int = 0
                                    ' areaList is read in groups of three: item i is a segment
                                    ' length, and item i+2 is a stretch width that is used only
                                    ' for a bearing-wall rule. For one group (2500, ?, 200) with
                                    ' wallHeight 3000 and opening 0, this adds 3000*2300/1e6 =
                                    ' 6.9.
                                    For i As _int = 1 To areaList.Count Step 3

                                        Dim stretchwidth As Double = 0
                                        If isBearingWall Then
                                            stretchwidth = CDbl(areaList.Item(i + 2))
                                        End If

                                        ysCalcResult.formula &= A45 & CTDbl(wallHeight / 1000) & A76 & CTDbl(opening / 1000) & A41 & CTDbl(CDbl(areaList.Item(i)) / 1000) & A78 & CTDbl(stretchwidth / 1000) & A0


                                        index += 1
                                        ' The result is accumulated with += over all groups,
                                        ' starting from the value the result object was created
                                        ' with.
                                        ysCalcResult.result += (wallHeight - opening) * (CDbl(areaList.Item(i)) - stretchwidth) / 1000 / 1000
                                    Next

                                    ' The first character of the joined formula is dropped; it
                                    ' comes from the A45 that opens the first group.
                                    ysCalcResult.formula = ysCalcResult.formula.Substring(1, ysCalcResult.formula.Length - 1)
                                End If
                            Else
                                ysCalcResult.formula = A79 & CTDbl(wallHeight / 1000) & A76 & CTDbl(opening / 1000) & A42 & CTDbl(xldkmj / 1000) & A44 & CTDbl(girderStretch / 1000 / 1000)
                                ysCalcResult.result = (wallHeight - opening) * xldkmj / 1000 / 1000 - girderStretch / 1000 / 1000
                            End If

                            ' For a non-rectangular element, the formula and result are replaced
                            ' by Area, whatever was computed above.
                            If Not isRectWall Then
                                ysCalcResult.formula = A46 & CTDbl(Area)
                                ysCalcResult.result = Area
                            End If
                        End If

                        ' The deduction content is built from the ids collected in girderList for
                        ' this class.
                        GetDedectionsCheckContent(Me.curEle, girderList, ElevationLib.MemoryProperDataClass.CurType, classname, ysCalcResult)

                        colDetialFormula.Add(ysCalcResult, classname)
                        colQDJSS.Add(ysCalcResult, classname)

                    ' For A59 and A66 the base result is cleared, and then results are built per
                    ' added item from GetItemAddValue. Each item collection is read in pairs: item
                    ' index is a volume value that also serves as a cache key, and item index+1 is
                    ' the key under which the result is stored.
                    Case A59, A66
                        '防火包模体积
                        ysCalcResult.formula = ""
                        ysCalcResult.result = 0.0R
                        Dim ysCalcResultCol As New Collection
                        Dim cptCalcResultCol As New Collection

                        Dim itemAdd_ysCalcResultCol As Collection = Nothing
                        Dim itemAdd_cptCalcResultCol As Collection = Nothing
                        GetItemAddValue(ElevationLib.MemoryProperDataClass.CurType, classname, A48, itemAdd_ysCalcResultCol, itemAdd_cptCalcResultCol)


                        Dim ysRule As ArrayList = Nothing
                        Dim cptRule As ArrayList = Nothing

                        ' Under a user-defined rule, one ysRule volume calculation supplies
                        ' perAreaVol and formulaPrefix for every item on both sides.
                        ' SerialNumberITem caches one result per volume value, so a repeated value
                        ' reuses the earlier result.
                        If GetUserDefineRule(strCurType, classname, ysRule, cptRule) Then
                            Dim perAreaVol As Double = 0.0R
                            Dim formulaPrefix As String = ""
                            CalcGirderBaoWenVol(girderSideSolid, girderSideFace, Area, relationGirder, length,
                                                B_LDLen, wallHeight, isRectWall, ysRule, m_3DCheckId, ysCalcResult, perAreaVol, formulaPrefix, classname)

                            Dim SerialNumberITem As New Collection
                            '添加变量项

                            If itemAdd_ysCalcResultCol.Count > 0 Then
                                For index As _int = 1 To itemAdd_ysCalcResultCol.Count Step 2
                                    If SerialNumberITem.Contains(CStr(itemAdd_ysCalcResultCol.Item(index))) Then
                                        cptCalcResult = SerialNumberITem.Item(itemAdd_ysCalcResultCol.Item(index))
                                        cptCalcResultCol.Add(cptCalcResult.Copy, CStr(itemAdd_ysCalcResultCol.Item(index + 1)))
                                    Else
                                        Dim vol As Double = CDbl(itemAdd_ysCalcResultCol.Item(index))
                                        If formulaPrefix IsNot Nothing AndAlso formulaPrefix.Length > 0 Then
                                            ' The formula and result are rebuilt only when
                                            ' formulaPrefix is non-empty; otherwise the result
                                            ' from CalcGirderBaoWenVol is copied unchanged. With
                                            ' perAreaVol 0.5 and vol 200 the result is
                                            ' 0.5*200/1000 = 0.1.
                                            ysCalcResult.formula = A77 & formulaPrefix & A80 & CTDbl(vol / 1000)
                                            ysCalcResult.result = perAreaVol * vol / 1000
                                        End If
                                        cptCalcResultCol.Add(ysCalcResult.Copy, CStr(itemAdd_ysCalcResultCol.Item(index + 1)))

                                        SerialNumberITem.Add(ysCalcResult.Copy, CStr(itemAdd_ysCalcResultCol.Item(index)))
                                    End If
                                Next
                            End If

                            ' The cpt-side items share the same SerialNumberITem cache, so a
                            ' volume value already handled on the ys side gives the same result
                            ' here.
                            If itemAdd_cptCalcResultCol.Count > 0 Then
                                For index As _int = 1 To itemAdd_cptCalcResultCol.Count Step 2
                                    If SerialNumberITem.Contains(CStr(itemAdd_cptCalcResultCol.Item(index))) Then
                                        ysCalcResult = SerialNumberITem.Item(itemAdd_cptCalcResultCol.Item(index))
                                        ysCalcResultCol.Add(ysCalcResult.Copy, CStr(itemAdd_cptCalcResultCol.Item(index + 1)))
                                    Else
                                        Dim vol As Double = CDbl(itemAdd_cptCalcResultCol.Item(index))
                                        If formulaPrefix IsNot Nothing AndAlso formulaPrefix.Length > 0 Then
                                            ysCalcResult.formula = A77 & formulaPrefix & A80 & CTDbl(vol / 1000)
                                            ysCalcResult.result = perAreaVol * vol / 1000
                                        End If
                                        ysCalcResultCol.Add(ysCalcResult.Copy, CStr(itemAdd_cptCalcResultCol.Item(index + 1)))
                                        SerialNumberITem.Add(ysCalcResult.Copy, CStr(itemAdd_cptCalcResultCol.Item(index)))
                                    End If
                                Next
                            End If

                            ' The cpt collection is stored as the detail formulas and the ys
                            ' collection as the bill formulas.
                            colDetialFormula.Add(cptCalcResultCol, classname)
                            colQDJSS.Add(ysCalcResultCol, classname)
                        Else
                            ' Without a user-defined rule, each side has its own cache, and each
                            ' side's volume calculation runs only when that side has added items.
                            Dim tmpSerialNumber As New Collection
                            If itemAdd_ysCalcResultCol.Count > 0 Then

                                Dim perAreaVol As Double = 0.0R
                                Dim formulaPrefix As String = ""
                                ' The ysRule calculation writes into cptCalcResult, and its
                                ' per-item copies fill cptCalcResultCol.
                                CalcGirderBaoWenVol(girderSideSolid, girderSideFace, Area, relationGirder, length,
                                                    B_LDLen, wallHeight, isRectWall, ysRule, m_3DCheckId, cptCalcResult, perAreaVol, formulaPrefix, classname)
                                For index As _int = 1 To itemAdd_ysCalcResultCol.Count Step 2
                                    If tmpSerialNumber.Contains(CStr(itemAdd_ysCalcResultCol.Item(index))) Then
                                        cptCalcResult = tmpSerialNumber.Item(itemAdd_ysCalcResultCol.Item(index))
                                        cptCalcResultCol.Add(cptCalcResult.Copy, CStr(itemAdd_ysCalcResultCol.Item(index + 1)))
                                    Else
                                        Dim vol As Double = CDbl(itemAdd_ysCalcResultCol.Item(index))
                                        If formulaPrefix IsNot Nothing AndAlso formulaPrefix.Length > 0 Then
                                            cptCalcResult.formula = A77 & formulaPrefix & A80 & CTDbl(vol / 1000)
                                            cptCalcResult.result = perAreaVol * vol / 1000
                                        End If
                                        cptCalcResultCol.Add(cptCalcResult.Copy, CStr(itemAdd_ysCalcResultCol.Item(index + 1)))
                                        tmpSerialNumber.Add(cptCalcResult.Copy, CStr(itemAdd_ysCalcResultCol.Item(index)))
                                    End If
                                Next
                            End If

                            Dim tmpSerialNumber_cpt As New Collection
                            If itemAdd_cptCalcResultCol.Count > 0 Then
                                Dim perAreaVol As Double = 0.0R
                                Dim formulaPrefix As String = ""
                                ' The cptRule calculation writes into ysCalcResult, and its
                                ' per-item copies fill ysCalcResultCol.
                                CalcGirderBaoWenVol(girderSideSolid, girderSideFace, Area, relationGirder, length,
                                                    B_LDLen, wallHeight, isRectWall, cptRule, m_3DCheckId, ysCalcResult, perAreaVol, formulaPrefix, classname)
                                For index As _int = 1 To itemAdd_cptCalcResultCol.Count Step 2
                                    If tmpSerialNumber_cpt.Contains(CStr(itemAdd_cptCalcResultCol.Item(index))) Then
                                        ysCalcResult = tmpSerialNumber_cpt.Item(itemAdd_cptCalcResultCol.Item(index))
                                        ysCalcResultCol.Add(ysCalcResult.Copy, CStr(itemAdd_cptCalcResultCol.Item(index + 1)))
                                    Else
                                        Dim vol As Double = CDbl(itemAdd_cptCalcResultCol.Item(index))
                                        If formulaPrefix IsNot Nothing AndAlso formulaPrefix.Length > 0 Then
                                            ysCalcResult.formula = A77 & formulaPrefix & A80 & CTDbl(vol / 1000)
                                            ysCalcResult.result = perAreaVol * vol / 1000
                                        End If
                                        ysCalcResultCol.Add(ysCalcResult.Copy, CStr(itemAdd_cptCalcResultCol.Item(index + 1)))
                                        tmpSerialNumber_cpt.Add(ysCalcResult.Copy, CStr(itemAdd_cptCalcResultCol.Item(index)))
                                    End If
                                Next
                            End If

                            colDetialFormula.Add(cptCalcResultCol, classname)
                            colQDJSS.Add(ysCalcResultCol, classname)
                        End If

                    ' Any other applied class gets no formula here; only its deduction content is
                    ' added, with an empty girderList, before it is stored on both sides.
                    Case Else

                        GetDedectionsCheckContent(Me.curEle, girderList, ElevationLib.MemoryProperDataClass.CurType, classname, ysCalcResult)
                        colDetialFormula.Add(ysCalcResult, classname)
                        colQDJSS.Add(ysCalcResult, classname)
                End Select


            End If
        Next
        ' The detail collection is resolved in ZDYDE mode and the bill collection in ZDYQD mode,
        ' before both are passed to GetQDResult.
        GetItemResult(colDetialFormula, BaseGraphy.Mode.ZDYDE)
        '得到计算式内容
        GetItemResult(colQDJSS, BaseGraphy.Mode.ZDYQD)

        '高级应用
        GetQDResult(colDetialFormula, colQDJSS)
        ' Only the bill collection is passed to the enterprise step, after GetQDResult has handled
        ' both collections.
        GetEnterpriseResult(colQDJSS)


    End Sub


End Class
