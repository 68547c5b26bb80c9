' Computes quantity results for the current element curEle by two routes. CalcCT either hands the
' element to CalcPolygonCT or runs a rectangular route built from measured height and widths.
' CalcPolygonGL measures the element from its merged solid and side faces. Each route gathers
' geometry, builds one characteristic string sw1 from element properties, then walks the item
' names from GetClassnameCount(CurType) and fills a CalcResult per name through the matching Calc
' helper. Results go into two name-keyed collections, which PubModule.isQDDERule can send through
' a fixed chain of post-processing calls; both methods share class state such as curEle,
' CurGraphy, CurType, isRect and width.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports CADLib.CalcRegionInPolyline
Imports CADLib.ClassSort
Imports CADLib.Element
Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Imports ElevationLib.NoiseCheck
Imports ElevationLib.RepeatCheck
Imports GraphicsMathLib
Imports RevitLib.RevitModel
Imports uiFrame

Partial Public Class QFGGirderClass
    Inherits BaseGraphy

#Region "复杂图形"

#End Region

    ''' <summary>
    ''' 计算多边形构件
    ''' </summary>
    Private Sub CalcPolygonGL()
        ' The fine-detail solids of curEle are merged into one solid, which feeds every later
        ' volume and area calculation in this method.
        Dim unionSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
        ' When no union comes back, a single medium-detail solid is used instead, so the helpers
        ' still get a solid from whichever source succeeds.
        If unionSolid Is Nothing Then
            unionSolid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
        End If
        ' These outputs are filled by one of the GetTempleteBrushLengthAndFace variants below; if
        ' curEle matches none of the element-type branches, the lengths stay 0, the collections
        ' stay Nothing and CalcMidLine stays empty.
        Dim bottomFace As Face = Nothing
        Dim lenQsGL As Double = 0 '墙身长
        Dim colQsGL As Collection = Nothing '墙身侧面面
        Dim lenKtGL As Double = 0 '空透长
        Dim colKtGL As Collection = Nothing '空透侧面面
        Dim lenJyGL As Double = 0 '结引长
        Dim colJyGL As Collection = Nothing '结引侧面面
        Dim lenSzGL As Double = 0 '水砖长
        Dim colSzGL As Collection = Nothing '水砖侧面面面
        Dim colDFaceGL As Collection = Nothing
        Dim CalcMidLine As New List(Of Curve)
        Dim NotCalcMidLine As New List(Of Curve)
        ' Branch order matters: a FamilyInstance whose location is a LocationCurve is caught here,
        ' so the next branch only sees family instances whose location is Nothing or not a curve.
        ' A Wall is handled only through this branch.
        If (TypeOf curEle Is FamilyInstance OrElse TypeOf curEle Is Wall) AndAlso Not curEle.Location Is Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
            ' Here the element's own location curve is the single mid line, while the other
            ' branches derive their mid lines.
            CalcMidLine.Add(CType(curEle.Location, LocationCurve).Curve)
            GetTempleteBrushLengthAndFace(curEle, unionSolid, colQsGL, colKtGL, colJyGL, colSzGL, colDFaceGL,
                                          bottomFace, lenQsGL, lenKtGL,
                                          lenJyGL, lenSzGL, False)
        ElseIf TypeOf curEle Is FamilyInstance Then
            ' Without a location curve, the mid lines come from GetMidLine1 applied to the element
            ' itself.
            CalcMidLine = GetMidLine1(curEle, NotCalcMidLine)
            GetTempleteBrushLengthAndFace(curEle, unionSolid, colQsGL, colKtGL, colJyGL, colSzGL, colDFaceGL, bottomFace, lenQsGL, lenKtGL, lenJyGL, lenSzGL, False)
        ElseIf TypeOf curEle Is WallSweep Then
            ' A WallSweep takes its mid lines from the merged solid rather than the element, and
            ' uses the second face-collection variant.
            CalcMidLine = GetMidLine2(unionSolid, NotCalcMidLine)
            GetTempleteBrushLengthAndFace2(curEle, unionSolid, colQsGL, colKtGL, colJyGL, colSzGL, colDFaceGL, bottomFace, lenQsGL, lenKtGL, lenJyGL, lenSzGL, False)
        ElseIf TypeOf curEle Is Floor Then
            ' A Floor takes mid lines from GetMidLine1 and uses the first face-collection variant.
            CalcMidLine = GetMidLine1(curEle, NotCalcMidLine)
            GetTempleteBrushLengthAndFace1(curEle, unionSolid, colQsGL, colKtGL, colJyGL, colSzGL, colDFaceGL, bottomFace, lenQsGL, lenKtGL, lenJyGL, lenSzGL, False)
        End If

        ' curTm and curQd start at -1 and are passed to GetTQD with the template string and type
        ' name; all four are later read by AddTQDCharacteristic and AddTQDRemark.
        Dim curTm = -1
        Dim curQd = -1
        Dim strUnionTemplate As String = String.Empty
        Dim curTypeName = ""
        GetTQD(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13876), curTm, curQd, strUnionTemplate, curTypeName)
        ' isMsTemplate is derived once and reused for both the characteristic text and the
        ' per-item remarks.
        Dim isMsTemplate As Boolean = IsMs(strUnionTemplate)
        ' cls lists the item names to compute for CurType and is passed to OrderGLCountItem before
        ' the loop; CalcCT makes no such call.
        Dim cls = GetClassnameCount(CurType)
        OrderGLCountItem(cls)
        ' Both collections are keyed by item name, and adding the same key twice to a VB
        ' Collection raises an error, so each name in cls can be stored only once per collection.
        Dim glCharacteristic1 As New Collection
        Dim lineCharacteristic As New Collection
        Dim qWallWidth As Integer = 0
        Dim sillHostWell As Element = Nothing
        ' qWallWidth is the host wall width later given to CalcGlLen; sillHostWell is passed in
        ' with it.
        qWallWidth = GetWindowsillHostWallWidth(curEle, colQWall, sillHostWell)
        Dim curRule = CurType
        Dim curAreaRule = String.Empty
        ' sw1 starts empty and is passed through each Add call below in turn; the finished string
        ' becomes the characteristic shared by every CalcResult in the loop.
        Dim sw1 = ""
        AddCharacteristic(curEle, sw1)
        AddTQDCharacteristic(curTm, curQd, isMsTemplate, curTypeName, sw1)
        ' The grade is read from the element's type, fetched through GetTypeId, not from the
        ' instance.
        Dim GradeValue = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId()), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), PubModule.m_doc)
        AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), GradeValue, sw1)
        ' lenHW is turned into an angle: degree = Acos(1 / lenHW) in degrees. For lenHW = 2,
        ' Acos(0.5) ≈ 1.0472 rad gives 60; lenHW = 1 gives 0. Only magnitudes of at least 1 give a
        ' real angle; smaller ones, including 0, make Acos return NaN.
        Dim lenHW = GriderClass.GetGirderXS(CurGraphy, curEle)
        Dim radian As Double = Math.Acos(1 / lenHW)
        Dim degree As Double = radian * 180 / Math.PI
        AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10010), degree, sw1)
        ' isRect is the class field that CalcCT sets; it chooses which of two fixed values is
        ' recorded under the same characteristic key.
        If isRect Then
            AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20518), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13368), sw1)
        Else
            AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20518), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13384), sw1)
        End If
        AddAnnotation(curEle, sw1)
        ' Each name gets two fresh results with the same characteristic and remark; calcObjRe1 is
        ' only stored when the rule splits into user-defined and not-user-defined parts.
        For Each name As String In cls
            Dim dedeCols As New Collection
            Dim calcObjRe As New CptLib.CalcResult With {.characteristic = sw1, .remark = GetRemark(curEle, curValue.cptClass, name)}
            Dim calcObjRe1 As New CptLib.CalcResult With {.characteristic = sw1, .remark = GetRemark(curEle, curValue.cptClass, name)}
            Select Case name
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9284)
                    ' The result is lenQsGL divided by 1000 twice. For lenQsGL = 2,500,000 both
                    ' the result and the value shown in the formula text through CTDbl are 2.5.
                    calcObjRe.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9460) & CTDbl(lenQsGL / 1000 / 1000)
                    calcObjRe.result = lenQsGL / 1000 / 1000
                    ' The deduction check is given calcObjRe after its formula and result are set.
                    GetDedectionsCheckContent(curEle, dedeCols, CurType, name, calcObjRe)
                    ' This case stores one object under the same name in both collections.
                    glCharacteristic1.Add(calcObjRe, name)
                    lineCharacteristic.Add(calcObjRe, name)
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9296), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8086)
                    Dim userDefine As ArrayList = Nothing
                    Dim notUserDefine As ArrayList = Nothing
                    ' GetUserDefineRule fills userDefine and notUserDefine. When it returns True,
                    ' one result computed from userDefine goes to both collections; otherwise the
                    ' userDefine result goes to glCharacteristic1 and a second result computed
                    ' from notUserDefine goes to lineCharacteristic.
                    Dim bUser = GetUserDefineRule(curRule, name, userDefine, notUserDefine)
                    If bUser Then
                        ' CalcGlLen combines the host wall width, the class field width and the
                        ' mid lines chosen by the element-type branch above.
                        CalcGlLen(qWallWidth, width, CalcMidLine, userDefine, calcObjRe, name) '计算水砖、施砖长
                        glCharacteristic1.Add(calcObjRe, name)
                        lineCharacteristic.Add(calcObjRe, name)
                    Else
                        CalcGlLen(qWallWidth, width, CalcMidLine, userDefine, calcObjRe, name)
                        CalcGlLen(qWallWidth, width, CalcMidLine, notUserDefine, calcObjRe1, name)
                        glCharacteristic1.Add(calcObjRe, name)
                        lineCharacteristic.Add(calcObjRe1, name)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(31930)
                    ' Template remarks are added to both results before either volume is computed.
                    AddTQDRemark(curTm, curQd, isMsTemplate, curTypeName, calcObjRe, calcObjRe1)
                    Dim userDefine As ArrayList = Nothing
                    Dim notUserDefine As ArrayList = Nothing
                    Dim bUser = GetUserDefineRule(curRule, name, userDefine, notUserDefine)
                    If bUser Then
                        ' The volume comes from the merged solid, so it reflects the medium-detail
                        ' fallback when the union was Nothing.
                        CalcGlVol(unionSolid, userDefine, calcObjRe, name)
                        glCharacteristic1.Add(calcObjRe, name)
                        lineCharacteristic.Add(calcObjRe, name)
                    Else
                        CalcGlVol(unionSolid, userDefine, calcObjRe, name)
                        CalcGlVol(unionSolid, notUserDefine, calcObjRe1, name)
                        glCharacteristic1.Add(calcObjRe, name)
                        lineCharacteristic.Add(calcObjRe1, name)
                    End If
                ' This case follows the same split pattern as the previous one, without the
                ' template remark.
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(31942) '水泥砂浆立面
                    Dim userDefine As ArrayList = Nothing
                    Dim notUserDefine As ArrayList = Nothing
                    Dim bUser = GetUserDefineRule(curRule, name, userDefine, notUserDefine)
                    If bUser Then
                        CalcGlVol(unionSolid, userDefine, calcObjRe, name)
                        glCharacteristic1.Add(calcObjRe, name)
                        lineCharacteristic.Add(calcObjRe, name)
                    Else
                        CalcGlVol(unionSolid, userDefine, calcObjRe, name)
                        CalcGlVol(unionSolid, notUserDefine, calcObjRe1, name)
                        glCharacteristic1.Add(calcObjRe, name)
                        lineCharacteristic.Add(calcObjRe1, name)
                    End If
                Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(31958) '模板面积
                    Dim userDefine As ArrayList = Nothing
                    Dim notUserDefine As ArrayList = Nothing
                    Dim bUser = GetUserDefineRule(curRule, name, userDefine, notUserDefine)
                    If bUser Then
                        ' Area combines the colQsGL and colJyGL faces with lenKtGL and lenSzGL;
                        ' these hold whatever the chosen face variant left, which is zero or
                        ' Nothing when no branch matched.
                        CalcGlArea(unionSolid, colQsGL, colJyGL, lenKtGL, lenSzGL, userDefine, calcObjRe, name)
                        glCharacteristic1.Add(calcObjRe, name)
                        lineCharacteristic.Add(calcObjRe, name)
                    Else
                        CalcGlArea(unionSolid, colQsGL, colJyGL, lenKtGL, lenSzGL, userDefine, calcObjRe, name)
                        CalcGlArea(unionSolid, colQsGL, colJyGL, lenKtGL, lenSzGL, notUserDefine, calcObjRe1, name)
                        glCharacteristic1.Add(calcObjRe, name)
                        lineCharacteristic.Add(calcObjRe1, name)
                    End If
                ' A name with no case is zeroed but stored in neither collection, so it never
                ' reaches the post-processing below.
                Case Else
                    calcObjRe.formula = ""
                    calcObjRe.result = 0
            End Select

        Next
        ' Post-processing runs in a fixed order: per-item results for each collection in its own
        ' mode (ZDYDE for glCharacteristic1, ZDYQD for lineCharacteristic), then GetQDResult over
        ' both, then GetEnterpriseResult on lineCharacteristic. When isQDDERule is False this
        ' method does nothing further with either collection.
        If PubModule.isQDDERule Then
            GetItemResult(glCharacteristic1, Mode.ZDYDE)
            GetItemResult(lineCharacteristic, Mode.ZDYQD)
            GetQDResult(glCharacteristic1, lineCharacteristic)
            GetEnterpriseResult(lineCharacteristic)
        End If

    End Sub
    ''' <summary>
    ''' 计算柱子
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcCT()
        ' CurGraphy is rebuilt from curEle and colFL first, because lenght, the area object, lenHW
        ' and colLength all read it afterwards.
        CurGraphy = GirderBase.ConstructQFGGirderLocationGraphy(curEle, CurGraphy, colFL, Nothing)  '根据主梁标高 比较多段
        lenght = CurGraphy.CalcLen()
        ConstructGirderAreaObj(curEle, CurGraphy, True)
        Dim sw = False
        ' IsRectGirder sets the isRect field and receives sw; both are tested in the route choice
        ' below, and isRect is also read by CalcPolygonGL.
        isRect = UnregularGirder.IsRectGirder(PubModule.m_doc, curEle, False, sw, Nothing, Nothing)
        Dim bIsPoly As Boolean = isCalcPolygon(curEle, colGirder)

        ' The rectangular route is taken only for a FamilyInstance that is rectangular, with sw
        ' False, not flagged by isCalcPolygon and with IsNotLineCpt False; any one failing sends
        ' the element to CalcPolygonCT.
        If (Not TypeOf curEle Is FamilyInstance) OrElse Not isRect OrElse sw OrElse bIsPoly OrElse IsNotLineCpt Then
            CalcPolygonCT() '多边形布尔
        Else
            Dim bottomFace As Face = Nothing '底面
            Dim colLm As Collection = Nothing '梁面侧面
            Dim colQzKt As Collection = Nothing '墙侧空透
            Dim ColJyKt As Collection = Nothing '结引空透
            Dim colSzKt As Collection = Nothing '水砖空透
            Dim colDFace As Collection = Nothing
            Dim lenLm As Double = 0
            Dim lenQzKt As Double = 0
            Dim lenJyKt As Double = 0
            Dim lenSzKt As Double = 0
            ' The solid is built with the same union-then-fallback rule as in CalcPolygonGL.
            Dim unionSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
            If unionSolid Is Nothing Then
                unionSolid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
            End If
            ' Only the standard face variant is used, since only FamilyInstance elements reach
            ' this route.
            GetTempleteBrushLengthAndFace(curEle, unionSolid, colLm, colQzKt, ColJyKt, colSzKt, colDFace,
                                          bottomFace, lenLm, lenQzKt,
                                          lenJyKt, lenSzKt, False)
            Dim CalcMidLine As New List(Of Curve)()
            Dim NotCalcMidLine As New List(Of XYZ)()
            ' This route takes the location curve as its single mid line and requires
            ' curEle.Location to be a LocationCurve; CType throws for any other location type.
            CalcMidLine.Add(CType(curEle.Location, LocationCurve).Curve)
            Dim colQuoDefine As Collection = Nothing
            Dim colOtherDefine As Collection = Nothing
            ' ClassifyGirder takes colCT and fills colQuoDefine and colOtherDefine; colQuoDefine
            ' is later passed to CalcCtLen.
            ClassifyGirder(colCT, colQuoDefine, colOtherDefine)
            Dim colLength = CurGraphy.CalcLen()
            Dim lenWidth As Integer = 0
            Dim lenHigh As Integer = 0
            Dim lenSumWidth As Integer = 0
            ' GetGriderHeight supplies lenSumWidth and lenHigh as whole numbers; they drive the
            ' first case and the volume, area and brush-area cases.
            GetGriderHeight(PubModule.m_doc, curEle, lenSumWidth, lenHigh, PubModule.m_app)
            Dim sillHostWell As Element = Nothing
            ' lenWidth here is the host wall width, distinct from lenSumWidth, which comes from
            ' GetGriderHeight.
            lenWidth = GetWindowsillHostWallWidth(curEle, colQWall, sillHostWell)
            Dim colAddFirst As Collection = Nothing
            Dim colAddSecond As Collection = Nothing
            Dim colAddResult As Collection = Nothing
            Dim bUserDefineRule = PubModule.IsUserDefineRule
            AddTwoCollection(colAddFirst, colAddSecond, colAddResult)
            Dim curTm = -1
            Dim curQd = -1
            Dim strUnionTemplate As String = String.Empty
            Dim curTypeName = ""
            ' Same template lookup as in CalcPolygonGL, but with a different property key.
            GetTQD(curEle, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6896), curTm, curQd, strUnionTemplate, curTypeName)
            Dim isMsTemplate As Boolean = IsMs(strUnionTemplate)
            ' Unlike CalcPolygonGL, cls is used in the order GetClassnameCount returns it.
            Dim cls = GetClassnameCount(CurType)
            Dim glCharacteristic1 As New Collection
            Dim lineCharacteristic As New Collection
            Dim rule = CurType
            Dim sw1 = ""
            AddCharacteristic(curEle, sw1)
            AddTQDCharacteristic(curTm, curQd, isMsTemplate, curTypeName, sw1)
            Dim GradeValue = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), PubModule.m_doc)
            AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4556), GradeValue, sw1)
            Dim lenHW = GriderClass.GetGirderXS(CurGraphy, curEle)
            Dim radian As Double = Math.Acos(1 / lenHW)
            Dim degree As Double = radian * 180 / Math.PI
            AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10010), degree, sw1)
            ' This route runs only when isRect is True, so the rectangular value is written
            ' without a test.
            AddCharacteristic(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(20518), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13368), sw1)
            AddAnnotation(curEle, sw1)
            For Each name As String In cls
                Dim dedeCols As New Collection
                Dim calcObjRe As New CptLib.CalcResult With {.characteristic = sw1, .remark = GetRemark(curEle, curValue.cptClass, name)}
                Dim calcObjRe1 As New CptLib.CalcResult With {.characteristic = sw1, .remark = GetRemark(curEle, curValue.cptClass, name)}
                Select Case name
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9284)
                        ' The result is lenHigh times lenSumWidth over one million, and the
                        ' formula shows each factor divided by 1000. For lenHigh = 300 and
                        ' lenSumWidth = 240 the formula shows 0.3 and 0.24, and the result is
                        ' 72000 / 1,000,000 = 0.072.
                        calcObjRe.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(32010) & CTDbl(lenHigh / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(31618) & CTDbl(lenSumWidth / 1000)
                        calcObjRe.result = lenHigh * lenSumWidth / 1000 / 1000
                        GetDedectionsCheckContent(curEle, dedeCols, CurType, name, calcObjRe)
                        glCharacteristic1.Add(calcObjRe, name)
                        lineCharacteristic.Add(calcObjRe, name)
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(9296), btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8086) '施砖长 水砖长
                        Dim userDefine As ArrayList = Nothing
                        Dim notUserDefine As ArrayList = Nothing
                        Dim bUser = GetUserDefineRule(rule, name, userDefine, notUserDefine)
                        If bUser Then
                            ' CalcCtLen also takes colQuoDefine, which CalcGlLen in the polygon
                            ' route does not receive.
                            CalcCtLen(lenWidth, width, CalcMidLine, userDefine, colQuoDefine, calcObjRe, name) '计算水砖、施砖长
                            glCharacteristic1.Add(calcObjRe, name)
                            lineCharacteristic.Add(calcObjRe, name)
                        Else
                            CalcCtLen(lenWidth, width, CalcMidLine, userDefine, colQuoDefine, calcObjRe, name)
                            CalcCtLen(lenWidth, width, CalcMidLine, notUserDefine, colQuoDefine, calcObjRe1, name)
                            glCharacteristic1.Add(calcObjRe, name)
                            lineCharacteristic.Add(calcObjRe1, name)
                        End If
                    ' This case and the next call CalcCtVol with identical geometry arguments;
                    ' only the name passed in differs, along with the remark text GetRemark
                    ' produced for it.
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(31970)
                        AddTQDRemark(curTm, curQd, isMsTemplate, curTypeName, calcObjRe, calcObjRe1)
                        Dim userDefine As ArrayList = Nothing
                        Dim notUserDefine As ArrayList = Nothing
                        Dim bUser = GetUserDefineRule(rule, name, userDefine, notUserDefine)
                        If bUser Then
                            CalcCtVol(colLength, lenHigh, lenSumWidth, userDefine, calcObjRe, name)
                            glCharacteristic1.Add(calcObjRe, name)
                            lineCharacteristic.Add(calcObjRe, name)
                        Else
                            CalcCtVol(colLength, lenHigh, lenSumWidth, userDefine, calcObjRe, name)
                            CalcCtVol(colLength, lenHigh, lenSumWidth, notUserDefine, calcObjRe1, name)
                            glCharacteristic1.Add(calcObjRe, name)
                            lineCharacteristic.Add(calcObjRe1, name)
                        End If

                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(31982)
                        AddTQDRemark(curTm, curQd, isMsTemplate, curTypeName, calcObjRe, calcObjRe1)
                        Dim userDefine As ArrayList = Nothing
                        Dim notUserDefine As ArrayList = Nothing
                        Dim bUser = GetUserDefineRule(rule, name, userDefine, notUserDefine)
                        If bUser Then
                            CalcCtVol(colLength, lenHigh, lenSumWidth, userDefine, calcObjRe, name)
                            glCharacteristic1.Add(calcObjRe, name)
                            lineCharacteristic.Add(calcObjRe, name)
                        Else
                            CalcCtVol(colLength, lenHigh, lenSumWidth, userDefine, calcObjRe, name)
                            CalcCtVol(colLength, lenHigh, lenSumWidth, notUserDefine, calcObjRe1, name)
                            glCharacteristic1.Add(calcObjRe, name)
                            lineCharacteristic.Add(calcObjRe1, name)
                        End If
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(31998)
                        Dim userDefine As ArrayList = Nothing
                        Dim notUserDefine As ArrayList = Nothing
                        Dim bUser = GetUserDefineRule(rule, name, userDefine, notUserDefine)
                        If bUser Then
                            ' The area uses the side faces colLm and ColJyKt together with the
                            ' length, the height and both widths.
                            CalcCtArea(colLm, ColJyKt, colLength, lenHigh, lenSumWidth, lenWidth, userDefine, calcObjRe, name)
                            glCharacteristic1.Add(calcObjRe, name)
                            lineCharacteristic.Add(calcObjRe, name)
                        Else
                            CalcCtArea(colLm, ColJyKt, colLength, lenHigh, lenSumWidth, lenWidth, userDefine, calcObjRe, name)
                            CalcCtArea(colLm, ColJyKt, colLength, lenHigh, lenSumWidth, lenWidth, notUserDefine, calcObjRe1, name)
                            glCharacteristic1.Add(calcObjRe, name)
                            lineCharacteristic.Add(calcObjRe1, name)
                        End If
                    Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27214)
                        Dim userDefine As ArrayList = Nothing
                        Dim notUserDefine As ArrayList = Nothing
                        Dim bUser = GetUserDefineRule(rule, name, userDefine, notUserDefine)
                        If bUser Then
                            ' Brush area uses colQzKt and ColJyKt plus sillHostWell, the host wall
                            ' element handed to GetWindowsillHostWallWidth above.
                            CalcCtBrushArea(colQzKt, ColJyKt, colLength, lenHigh, lenSumWidth, lenWidth, sillHostWell, userDefine, calcObjRe, name)
                            glCharacteristic1.Add(calcObjRe, name)
                            lineCharacteristic.Add(calcObjRe, name)
                        Else
                            CalcCtBrushArea(colQzKt, ColJyKt, colLength, lenHigh, lenSumWidth, lenWidth, sillHostWell, userDefine, calcObjRe, name)
                            CalcCtBrushArea(colQzKt, ColJyKt, colLength, lenHigh, lenSumWidth, lenWidth, sillHostWell, notUserDefine, calcObjRe1, name)
                            glCharacteristic1.Add(calcObjRe, name)
                            lineCharacteristic.Add(calcObjRe1, name)
                        End If
                    ' As in CalcPolygonGL, an unmatched name is zeroed and left out of both
                    ' collections.
                    Case Else
                        calcObjRe.formula = ""
                        calcObjRe.result = 0
                End Select

            Next
            ' The same four-step post-processing order as in CalcPolygonGL applies to this route's
            ' collections.
            If PubModule.isQDDERule Then
                GetItemResult(glCharacteristic1, Mode.ZDYDE)
                GetItemResult(lineCharacteristic, Mode.ZDYQD)
                GetQDResult(glCharacteristic1, lineCharacteristic)
                GetEnterpriseResult(lineCharacteristic)
            End If

        End If
    End Sub
End Class
