' Measures, for one girder element, the areas where other components meet its bottom and top faces
' and the lengths where they meet its side lines, sorts them into nine component categories, and
' reports the totals. The single method first builds a solid outline of the element and reads its
' absolute upper and lower elevations. It then runs up to three passes: a bottom pass and a top
' pass over horizontal area graphics, and a side pass over the element's parallel mid lines. Each
' pass filters overlaps through type collections built once at the start, keeps only parts whose
' elevation range crosses the element's, maps each part's position-code class name to a category,
' and records its id in the caller's check collection. The side pass measures one chosen side, the
' largest side, or the sum of all sides, and only after it are the output totals and formula
' strings written.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI.Selection
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture

Imports CADLib
Imports GrapDisplayLib
Imports MathLib
Imports GraphicsMathLib
Imports CptLib
Imports ComponentLib
Imports CPTCalc.PubInfoClass
Imports CPTCalc.BaseInfoClass
Imports SqlDB
Imports ElevationLib
Imports System.Math
Partial Public Class QFGGirderClass
    Inherits BaseGraphy

#Region "桩承台"
    ''' <summary>
    ''' Fills sideArea, bottomArea, formula and sideformula for elem and adds the ids of the
    ''' elements it measured to col3DCheckId. isBottom and isTop switch the two horizontal passes on
    ''' or off. oneSideArea switches the side pass from summing every mid line to measuring a single
    ''' side. The many component collections are passed unchanged to the graphics builders and
    ''' filters. col3DCheckId must already be a Collection, because it is read with Contains without
    ''' a null test.
    ''' </summary>
    Public Sub GetCrossGirderModule(elem As Element, xs As Double, isBottom As Boolean, isTop As Boolean, oneSideArea As Boolean, colCrossGirder As Collection, colCrossCT As Collection, colCrossBoard As Collection, colCrossQWall As Collection, colCrossMCD As Collection,
                                    colEndGirder0 As Collection, colEndGirder1 As Collection, colSideGirder As Collection, ByRef poleWallAreaGraphyParam As Collection, ByRef colFormula As Collection,
                                    ByRef sideArea As Double, ByRef bottomArea As Double, ByRef formula As String, ByRef col3DCheckId As Collection, Optional ByRef sideformula As String = "")
        ' Zeroed first so that the early exits below still leave defined numeric outputs; formula
        ' and sideformula are not reset and keep the caller's text on those exits.
        sideArea = 0
        bottomArea = 0

        ' Nine categories, each with a side (Ce), bottom (Di) and top (Ding) accumulator. Bottom
        ' and top hold summed CalcArea values, while side holds CalcLen times the multiplier from
        ' IsCross. A new category needs a variable in each group, a branch in all five name chains
        ' below and a term in the final sums and strings.
        Dim CeZhuLiang As Double = 0 '侧面管廊主梁
        Dim DiZhuLiang As Double = 0 '底部管廊主梁
        Dim DingZhuLiang As Double = 0 '顶部管廊主梁
        Dim CeFuQiang As Double = 0 '侧面管廊附墙
        Dim DiFuQiang As Double = 0 '底部管廊附墙
        Dim DingFuQiang As Double = 0 '顶部管廊附墙
        Dim CeBiaoPai As Double = 0 '侧面标牌包
        Dim DiBiaoPai As Double = 0 '底部标牌包
        Dim DingBiaoPai As Double = 0 '顶部标牌包
        Dim CeBiLian As Double = 0 '侧面壁连带
        Dim DiBiLian As Double = 0 '底部壁连带
        Dim DingBiLian As Double = 0 '顶部壁连带
        Dim CeGeLiBan As Double = 0 '侧面隔离板
        Dim DiGeLiBan As Double = 0 '底部隔离板
        Dim DingGeLiBan As Double = 0 '顶部隔离板
        Dim CeDuanSuo As Double = 0 '侧面短缩壁
        Dim DiDuanSuo As Double = 0 '底部短缩壁
        Dim DingDuanSuo As Double = 0 '顶部短缩壁
        Dim CeSanTong As Double = 0 '侧面三通插内
        Dim DiSanTong As Double = 0 '底部三通插内
        Dim DingSanTong As Double = 0 '顶部三通插内
        Dim CeXiaoBan As Double = 0 '侧面小板
        Dim DiXiaoBan As Double = 0 '底部小板
        Dim DingXiaoBan As Double = 0 '顶部小板
        Dim CeLianJieBan As Double = 0 '侧面壁连接板
        Dim DiLianJieBan As Double = 0 '底部壁连接板
        Dim DingLianJieBan As Double = 0 '顶部壁连接板

        '生成桩承台主梁的实体，以实体为基础计算面积
        Dim gbkObj As CADLib.GraphicsBlock = ConstructGirderAreaObj(elem)
        ' Without a solid outline nothing can be measured, so the method returns with sideArea and
        ' bottomArea at zero.
        If gbkObj Is Nothing Then
            Exit Sub
        End If
        ' Filled by GetQFAbsoluteUDHeight and then used as the host range in every IsCross test
        ' below, so they must be read before any pass runs.
        Dim upheight As Double = 0
        Dim downheight As Double = 0
        '得到桩承台主梁的上下标高
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, downheight, upheight)
        '主梁
        Dim coltype1 As New Collection
        ' The five type collections are keyed by the type name itself and handed unchanged to both
        ' overlap filters. They decide which neighbouring kinds take part, while the If chains
        ' further down decide the category. A repeated key would make Collection.Add throw.
        coltype1.Add(DirectCast(ComponentTypeNames.MainPoleYouBian, Object), ComponentTypeNames.MainPoleYouBian, Nothing, Nothing)
        coltype1.Add(DirectCast(ComponentTypeNames.MainPoleZuoBian, Object), ComponentTypeNames.MainPoleZuoBian, Nothing, Nothing)
        coltype1.Add(DirectCast(ComponentTypeNames.QFNei, Object), ComponentTypeNames.QFNei, Nothing, Nothing)
        coltype1.Add(DirectCast(ComponentTypeNames.QFWai, Object), ComponentTypeNames.QFWai, Nothing, Nothing)
        coltype1.Add(DirectCast(ComponentTypeNames.QFChaoWaiXiaoBan, Object), ComponentTypeNames.QFChaoWaiXiaoBan, Nothing, Nothing)
        coltype1.Add(DirectCast(ComponentTypeNames.QFZhuoBanXiaoBan, Object), ComponentTypeNames.QFZhuoBanXiaoBan, Nothing, Nothing)
        coltype1.Add(DirectCast(ComponentTypeNames.QFLiangDa, Object), ComponentTypeNames.QFLiangDa, Nothing, Nothing)
        '附墙部件
        Dim coltype2 As New Collection
        coltype2.Add(DirectCast(ComponentTypeNames.CrossQWall, Object), ComponentTypeNames.CrossQWall, Nothing, Nothing)
        coltype2.Add(DirectCast(ComponentTypeNames.QWallCT, Object), ComponentTypeNames.QWallCT, Nothing, Nothing)
        coltype2.Add(DirectCast(ComponentTypeNames.CrossMCD, Object), ComponentTypeNames.CrossMCD, Nothing, Nothing)
        coltype2.Add(DirectCast(ComponentTypeNames.CrossBoard, Object), ComponentTypeNames.CrossBoard, Nothing, Nothing)
        Dim coltype3 As New Collection
        coltype3.Add(DirectCast(ComponentTypeNames.QWall, Object), ComponentTypeNames.QWall, Nothing, Nothing)
        Dim coltype4 As New Collection
        coltype4.Add(DirectCast(ComponentTypeNames.CrossGirder, Object), ComponentTypeNames.CrossGirder, Nothing, Nothing)
        coltype4.Add(DirectCast(ComponentTypeNames.CrossCT, Object), ComponentTypeNames.CrossCT, Nothing, Nothing)
        Dim coltype5 As New Collection
        coltype5.Add(DirectCast(ComponentTypeNames.CrossBiLianDai, Object), ComponentTypeNames.CrossBiLianDai, Nothing, Nothing)
        coltype5.Add(DirectCast(ComponentTypeNames.QFBiLianDai, Object), ComponentTypeNames.QFBiLianDai, Nothing, Nothing)
        ' One Judgement instance serves the IsMainGirder and IsQFGirder tests in every pass.
        Dim judge As New Judgement
        ' Bottom pass: GetLevelAreaGraphy2 is asked for the lower level only (True, False) and
        ' returns LevelAreaGraphy items, each carrying its own outline, elevation range and
        ' element.
        If isBottom Then
            'download
            Dim alaList As Collection = GetLevelAreaGraphy2(elem, True, False, gbkObj, poleWallAreaGraphyParam, colCrossGirder, colCrossCT, colCrossBoard, colCrossQWall, colEndGirder0, colEndGirder1, colSideGirder, colCrossMCD)
            ' An empty or missing list just skips the pass, and the Di totals stay zero.
            If alaList Is Nothing OrElse alaList.Count <= 0 Then
            Else
                ' The host and each candidate are wrapped in the same OverObjClass shape (outline,
                ' upper and lower height, integer id), because GetOverObjWithoutRepeat compares
                ' them in that form and returns the overlaps it keeps in colov.
                Dim ov As New OverObjClass
                ov.obj = gbkObj
                ov.upHeight = upheight
                ov.downHeight = downheight
                ov.id = elem.Id.IntegerValue
                Dim colList As New Collection
                For Each la As LevelAreaGraphy In alaList
                    Dim ov1 As New OverObjClass
                    ov1.obj = la.areaGraphy
                    ov1.upHeight = la.upheight
                    ov1.downHeight = la.downheight
                    ov1.id = la.elem.Id.IntegerValue
                    colList.Add(ov1)
                Next
                ' colov starts as Nothing and is read only if the filter filled it.
                Dim colov As Collection = Nothing
                GetOverObjWithoutRepeat(ov, coltype1, coltype2, coltype3, coltype4, coltype5, colList, colov)
                If colov IsNot Nothing AndAlso colov.Count > 0 Then
                    For i As Integer = 1 To colov.Count
                        Dim ov1 As OverObjClass = colov.Item(i)
                        ' Entries with id 0 are skipped, so they are neither measured nor recorded
                        ' in col3DCheckId.
                        If Not IsDBNull(ov1.id) AndAlso ov1.id <> 0 Then
                            ' The category comes from the component class name stored under the
                            ' position-code parameter, so an element whose code is empty is
                            ' dropped by the test below.
                            Dim name As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(ov1.id)), m_doc, ComponentTypeNames.ComponentPositionCode)
                            Dim runtime As Integer = 0
                            ' IsCross checks the part's elevation range against the host's, and
                            ' only crossing parts with a non-empty class name are counted. The
                            ' chain is ordered and the first matching branch wins, so a name that
                            ' passes IsMainGirder or IsQFGirder is never tested against the names
                            ' after it. A name matching no branch adds nothing but is still
                            ' recorded.
                            If IsCross(upheight, downheight, ov1.upHeight, ov1.downHeight, runtime) AndAlso Not name = "" Then
                                If name = ComponentTypeNames.MainPoleYouBian OrElse name = ComponentTypeNames.MainPoleZuoBian Then
                                    DiZhuLiang += ov1.obj.CalcArea()
                                ElseIf name = ComponentTypeNames.QFNei OrElse name = ComponentTypeNames.QFWai Then
                                    DiFuQiang += ov1.obj.CalcArea()
                                ElseIf judge.IsMainGirder(name) OrElse judge.IsQFGirder(name) Then
                                    DiBiaoPai += ov1.obj.CalcArea()
                                ElseIf name = ComponentTypeNames.QWall Then
                                    DiGeLiBan += ov1.obj.CalcArea()
                                ElseIf name = ComponentTypeNames.QFDuanSuoBi Then
                                    DiDuanSuo += ov1.obj.CalcArea()
                                ElseIf name = ComponentTypeNames.QFBiLianDai Then
                                    DiBiLian += ov1.obj.CalcArea()
                                ElseIf name = ComponentTypeNames.QFZhiLiangBLJ Then
                                    DiLianJieBan += ov1.obj.CalcArea()
                                ElseIf name = ComponentTypeNames.QFZhiLiangGui OrElse name = ComponentTypeNames.QFZhuoLiangGuiZhongJian OrElse name = ComponentTypeNames.QFZhiLiangDan Then
                                    DiSanTong += ov1.obj.CalcArea()
                                ElseIf name = ComponentTypeNames.QFZhuoBanXiaoBan OrElse name = ComponentTypeNames.QFChaoWaiXiaoBan OrElse name = ComponentTypeNames.QFZhiLiangWai OrElse name = ComponentTypeNames.QFZhiLiangNei OrElse name = ComponentTypeNames.QFJianTiXingCaoBan OrElse name = ComponentTypeNames.QFLiangDa Then
                                    DiXiaoBan += ov1.obj.CalcArea()
                                End If
                                ' col3DCheckId is keyed by the id text. The Contains test avoids
                                ' the duplicate-key error Collection.Add would raise when the same
                                ' element overlaps in more than one pass or group.
                                If Not col3DCheckId.Contains(ov1.id.ToString) Then
                                    col3DCheckId.Add(ov1.id, ov1.id.ToString)
                                End If
                            End If
                        End If
                    Next

                End If

            End If
        End If
        ' Top pass: works like the bottom pass, except that the upper level is requested (False,
        ' True) and results go to the Ding totals. Those totals appear only in formula, not in
        ' sideArea or bottomArea.
        If isTop Then
            'up
            Dim alaList As Collection = GetLevelAreaGraphy2(elem, False, True, gbkObj, poleWallAreaGraphyParam, colCrossGirder, colCrossCT, colCrossBoard, colCrossQWall, colEndGirder0, colEndGirder1, colSideGirder, colCrossMCD)
            If alaList Is Nothing OrElse alaList.Count <= 0 Then
            Else
                Dim ov As New OverObjClass
                ov.obj = gbkObj
                ov.upHeight = upheight
                ov.downHeight = downheight
                ov.id = elem.Id.IntegerValue
                Dim colList As New Collection
                For Each la As LevelAreaGraphy In alaList
                    Dim ov1 As New OverObjClass
                    ov1.obj = la.areaGraphy
                    ov1.upHeight = la.upheight
                    ov1.downHeight = la.downheight
                    ov1.id = la.elem.Id.IntegerValue
                    colList.Add(ov1)
                Next
                Dim colov As Collection = Nothing
                GetOverObjWithoutRepeat(ov, coltype1, coltype2, coltype3, coltype4, coltype5, colList, colov)
                If colov IsNot Nothing AndAlso colov.Count > 0 Then
                    For i As Integer = 1 To colov.Count
                        Dim ov1 As OverObjClass = colov.Item(i)
                        ' Same id and class-name filters as the bottom pass; keep the two chains
                        ' in step when editing categories.
                        If Not IsDBNull(ov1.id) AndAlso ov1.id <> 0 Then
                            '构件位置代码
                            Dim name As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(ov1.id)), m_doc, ComponentTypeNames.ComponentPositionCode)
                            Dim runtime As Integer = 0
                            ' Same crossing and non-empty-name condition as the bottom pass, with
                            ' results added to the Ding totals.
                            If IsCross(upheight, downheight, ov1.upHeight, ov1.downHeight, runtime) AndAlso Not name = "" Then
                                If name = ComponentTypeNames.MainPoleYouBian OrElse name = ComponentTypeNames.MainPoleZuoBian Then
                                    DingZhuLiang += ov1.obj.CalcArea()
                                ElseIf name = ComponentTypeNames.QFNei OrElse name = ComponentTypeNames.QFWai Then
                                    DingFuQiang += ov1.obj.CalcArea()
                                ElseIf judge.IsMainGirder(name) OrElse judge.IsQFGirder(name) Then
                                    DingBiaoPai += ov1.obj.CalcArea()
                                ElseIf name = ComponentTypeNames.QWall Then
                                    DingGeLiBan += ov1.obj.CalcArea()
                                ElseIf name = ComponentTypeNames.QFDuanSuoBi Then
                                    DingDuanSuo += ov1.obj.CalcArea()
                                ElseIf name = ComponentTypeNames.QFBiLianDai Then
                                    DingBiLian += ov1.obj.CalcArea()
                                ElseIf name = ComponentTypeNames.QFZhiLiangBLJ Then
                                    DingLianJieBan += ov1.obj.CalcArea()
                                ElseIf name = ComponentTypeNames.QFZhiLiangGui OrElse name = ComponentTypeNames.QFZhuoLiangGuiZhongJian OrElse name = ComponentTypeNames.QFZhiLiangDan Then
                                    DingSanTong += ov1.obj.CalcArea()
                                ElseIf name = ComponentTypeNames.QFZhuoBanXiaoBan OrElse name = ComponentTypeNames.QFChaoWaiXiaoBan OrElse name = ComponentTypeNames.QFZhiLiangWai OrElse name = ComponentTypeNames.QFZhiLiangNei OrElse name = ComponentTypeNames.QFJianTiXingCaoBan OrElse name = ComponentTypeNames.QFLiangDa Then
                                    DingXiaoBan += ov1.obj.CalcArea()
                                End If

                                ' Same keyed de-duplication as in the bottom pass, so an element
                                ' seen there is not added again.
                                If Not col3DCheckId.Contains(ov1.id.ToString) Then
                                    col3DCheckId.Add(ov1.id, ov1.id.ToString)
                                End If
                            End If
                        End If
                    Next

                End If

            End If
        End If
        '改为仅获取当前轮廓线平行实体中线
        Dim gbks() As CADLib.GraphicsBlock = GetWallSideParallelMidLine(elem, False)
        ' If GetWallSideParallelMidLine returns Nothing, the whole side step and the output
        ' assignment are skipped. sideArea and bottomArea then stay zero even when the bottom pass
        ' measured something, and formula keeps its incoming value.
        If gbks IsNot Nothing Then
            ' canCalc is set only in the room branch. In the room-less one-side branch it stays
            ' False, so the single-side measure further down is skipped there.
            Dim canCalc As Boolean = False
            ' One-side mode indexes gbks(0) and gbks(1), so the array must hold at least two lines
            ' here.
            If oneSideArea Then
                Dim gbk0 As CADLib.GraphicsBlock = gbks(0)
                Dim gbk1 As CADLib.GraphicsBlock = gbks(1)
                ' The level id comes from the class field curEle rather than from elem, and rooms
                ' are matched against that level.
                Dim pieid As ElementId = Elevation.GetElementElevationID(m_doc, curEle)
                Dim bselectGB As Boolean = False
                ' With rooms available, bselectGB turns True if any room on that level overlaps
                ' the first mid line; a later room cannot turn it back to False.
                If colRoom IsNot Nothing AndAlso colRoom.Count > 0 Then
                    Dim roomClass As New RoomClass
                    For Each room As Room In colRoom
                        Dim cuveArray As CurveArray = roomClass.GetRoomBoundaryCurves(room)
                        ' The boundary is fetched for every room, but only rooms whose LevelId
                        ' equals the element's level are converted and tested.
                        If (CType(room, Element)).LevelId.IntegerValue = pieid.IntegerValue Then
                            Dim graphy As UnionBlock = CalcTransform.TransformFaceToAreaGraphy(cuveArray)
                            ' A Nothing outline from the conversion is skipped, so a room with an
                            ' unusable boundary does not select gbk0.
                            If (Not graphy Is Nothing) AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy(graphy, gbk0) Then
                                bselectGB = True
                            End If
                        End If
                    Next
                    ' Set even when no room matched; in that case the single-side measure below
                    ' uses gbk1.
                    canCalc = True
                Else
                    ' Without rooms, each mid line is measured on its own and every side total
                    ' keeps the largest line for its category rather than the sum. Example: if
                    ' main-girder lengths come to 3000 on one line and 5000 on the other,
                    ' CeZhuLiang ends at 5000.
                    For Each gbk As CADLib.GraphicsBlock In gbks
                        Dim lavllist As Collection = GetLevelLineGraphy(elem, xs, gbk, poleWallAreaGraphyParam, colCrossGirder, colCrossCT, colCrossBoard, colCrossQWall, colCrossMCD, colEndGirder0, colEndGirder1, colSideGirder)
                        Dim orderList As Collection = OrderLineGraphysByElevation(lavllist)
                        '可叠加的算量
                        Dim sumlen_ER As Double = 0
                        Dim sumlen_SER As Double = 0
                        Dim sumlen_Main As Double = 0
                        Dim sumlen_E001 As Double = 0
                        Dim dHengGuigu As Double = 0
                        Dim dHengJj1 As Double = 0
                        Dim dZongGui As Double = 0
                        Dim dDxyj1 As Double = 0
                        Dim dZhiGui As Double = 0
                        ' runcount receives the multiplier from IsCross and scales each length.
                        ' Unlike runtime in the other branches, it is declared once per mid line,
                        ' not once per part.
                        Dim runcount As Integer = 0
                        If Not orderList Is Nothing Then
                            ' OrderLineGraphysByElevation returns groups of LevelLineGraphy. Each
                            ' non-empty group is filtered on its own by
                            ' GetOrderObjParamWithoutRepeat.
                            For Each col As Collection In orderList
                                If col.Count = 0 Then
                                    Continue For
                                End If

                                ' The filter takes a flat collection of four items per line:
                                ' outline, upper height, lower height and element id. Its output
                                ' paramcoll uses the same layout, which is why the loop below
                                ' steps by 4 and reads i+1 to i+3.
                                Dim tmpColl As New Collection
                                For Each llg As LevelLineGraphy In col
                                    tmpColl.Add(llg.lineGraphy)
                                    tmpColl.Add(llg.upheight)
                                    tmpColl.Add(llg.downheight)
                                    tmpColl.Add(llg.elem.Id.IntegerValue)
                                Next
                                Dim paramcoll As Collection = Nothing
                                ' The current mid line is the host outline against which the
                                ' group's lines are filtered.
                                GetOrderObjParamWithoutRepeat(gbk, coltype1, coltype2, coltype3, coltype4, coltype5, tmpColl, paramcoll)
                                If Not paramcoll Is Nothing AndAlso paramcoll.Count > 0 Then
                                    For i As Integer = 1 To paramcoll.Count Step 4
                                        ' Entries with id 0 or no outline are skipped. The id is
                                        ' held as an Object, so it goes through CInt before the
                                        ' element lookup.
                                        If Not (paramcoll.Item(i + 3) = 0) AndAlso paramcoll.Item(i) IsNot Nothing Then
                                            Dim name As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(paramcoll.Item(i + 3)))), m_doc, ComponentTypeNames.ComponentPositionCode)
                                            ' Side totals add CalcLen times the multiplier, not an
                                            ' area taken from an outline. Example: a length of
                                            ' 2000 with a multiplier of 3 adds 6000 to its
                                            ' category.
                                            If IsCross(upheight, downheight, paramcoll.Item(i + 1), paramcoll.Item(i + 2), runcount) Then
                                                ' Same ordered name chain as the bottom and top
                                                ' passes, where the first match wins. An empty class
                                                ' name is not filtered in the side passes, so its id
                                                ' can be recorded without any total growing.
                                                If name = ComponentTypeNames.MainPoleYouBian OrElse name = ComponentTypeNames.MainPoleZuoBian Then
                                                    sumlen_ER += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runcount
                                                ElseIf name = ComponentTypeNames.QFNei OrElse name = ComponentTypeNames.QFWai Then
                                                    sumlen_SER += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runcount
                                                ElseIf judge.IsMainGirder(name) OrElse judge.IsQFGirder(name) Then
                                                    sumlen_Main += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runcount
                                                ElseIf name = ComponentTypeNames.QWall Then
                                                    sumlen_E001 += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runcount
                                                ElseIf name = ComponentTypeNames.QFDuanSuoBi Then
                                                    dHengGuigu += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runcount
                                                ElseIf name = ComponentTypeNames.QFBiLianDai Then
                                                    dHengJj1 += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runcount
                                                ElseIf name = ComponentTypeNames.QFZhiLiangBLJ Then
                                                    dZongGui += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runcount
                                                ElseIf name = ComponentTypeNames.QFZhiLiangGui OrElse name = ComponentTypeNames.QFZhuoLiangGuiZhongJian OrElse name = ComponentTypeNames.QFZhiLiangDan Then
                                                    dDxyj1 += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runcount
                                                ElseIf name = ComponentTypeNames.QFZhuoBanXiaoBan OrElse name = ComponentTypeNames.QFChaoWaiXiaoBan OrElse name = ComponentTypeNames.QFZhiLiangWai OrElse name = ComponentTypeNames.QFZhiLiangNei OrElse name = ComponentTypeNames.QFJianTiXingCaoBan OrElse name = ComponentTypeNames.QFLiangDa Then
                                                    dZhiGui += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runcount
                                                End If

                                                ' The id is still recorded even though this line's
                                                ' sums may lose the maximum comparison below.
                                                If Not col3DCheckId.Contains(paramcoll.Item(i + 3).ToString) Then
                                                    col3DCheckId.Add(paramcoll.Item(i + 3), paramcoll.Item(i + 3).ToString)
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                        ' Running maximum per category. Each category keeps its own largest line,
                        ' so different categories can come from different lines: ZhuLiang may take
                        ' line one and FuQiang line two.
                        If sumlen_ER > CeZhuLiang Then
                            CeZhuLiang = sumlen_ER
                        End If
                        If sumlen_SER > CeFuQiang Then
                            CeFuQiang = sumlen_SER
                        End If
                        If sumlen_Main > CeBiaoPai Then
                            CeBiaoPai = sumlen_Main
                        End If
                        If sumlen_E001 > CeGeLiBan Then
                            CeGeLiBan = sumlen_E001
                        End If
                        If dHengGuigu > CeDuanSuo Then
                            CeDuanSuo = dHengGuigu
                        End If
                        If dHengJj1 > CeBiLian Then
                            CeBiLian = dHengJj1
                        End If
                        If dZongGui > CeLianJieBan Then
                            CeLianJieBan = dZongGui
                        End If
                        If dDxyj1 > CeSanTong Then
                            CeSanTong = dDxyj1
                        End If
                        If dZhiGui > CeXiaoBan Then
                            CeXiaoBan = dZhiGui
                        End If
                    Next
                End If
                ' Measures a single side line and adds straight into the side totals, which are
                ' still zero in this branch. It uses gbk0 when a room on the element's level
                ' overlaps it, otherwise gbk1.
                If canCalc Then
                    '找到房间后-外单
                    Dim gb As CADLib.GraphicsBlock = Nothing
                    If bselectGB = True Then
                        gb = gbk0
                    Else
                        gb = gbk1
                    End If
                    Dim oglist As Collection = GetLevelLineGraphy(elem, xs, gb, poleWallAreaGraphyParam, colCrossGirder, colCrossCT, colCrossBoard, colCrossQWall, colCrossMCD,
                                                                    colEndGirder0, colEndGirder1, colSideGirder)
                    ' Same grouping, flattening and filtering as the room-less branch, with gb as
                    ' the host outline.
                    Dim lavllist2 As Collection = OrderLineGraphysByElevation(oglist)
                    If lavllist2 IsNot Nothing Then
                        For Each col As Collection In lavllist2
                            If col.Count = 0 Then
                                Continue For
                            End If
                            Dim tmpcoll As New Collection
                            For Each llg As LevelLineGraphy In col
                                tmpcoll.Add(llg.lineGraphy)
                                tmpcoll.Add(llg.upheight)
                                tmpcoll.Add(llg.downheight)
                                tmpcoll.Add(llg.elem.Id.IntegerValue)
                            Next
                            Dim paramcoll As Collection = Nothing
                            GetOrderObjParamWithoutRepeat(gb, coltype1, coltype2, coltype3, coltype4, coltype5, tmpcoll, paramcoll)
                            If Not paramcoll Is Nothing AndAlso paramcoll.Count > 0 Then
                                For i As Integer = 1 To paramcoll.Count Step 4
                                    ' Same skip rule for id 0 and a missing outline as above.
                                    If Not (paramcoll.Item(i + 3) = 0) AndAlso paramcoll.Item(i) IsNot Nothing Then
                                        Dim name As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(paramcoll.Item(i + 3)))), m_doc, ComponentTypeNames.ComponentPositionCode)
                                        ' Declared fresh for each part, unlike runcount in the
                                        ' maximum branch.
                                        Dim runtime As Integer = 0
                                        If IsCross(upheight, downheight, paramcoll.Item(i + 1), paramcoll.Item(i + 2), runtime) Then
                                            If name = ComponentTypeNames.MainPoleYouBian OrElse name = ComponentTypeNames.MainPoleZuoBian Then
                                                CeZhuLiang += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf name = ComponentTypeNames.QFNei OrElse name = ComponentTypeNames.QFWai Then
                                                CeFuQiang += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf judge.IsMainGirder(name) OrElse judge.IsQFGirder(name) Then
                                                CeBiaoPai += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf name = ComponentTypeNames.QWall Then
                                                CeGeLiBan += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf name = ComponentTypeNames.QFDuanSuoBi Then
                                                CeDuanSuo += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf name = ComponentTypeNames.QFBiLianDai Then
                                                CeBiLian += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf name = ComponentTypeNames.QFZhiLiangBLJ Then
                                                CeLianJieBan += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf name = ComponentTypeNames.QFZhiLiangGui OrElse name = ComponentTypeNames.QFZhuoLiangGuiZhongJian OrElse name = ComponentTypeNames.QFZhiLiangDan Then
                                                CeSanTong += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf name = ComponentTypeNames.QFZhuoBanXiaoBan OrElse name = ComponentTypeNames.QFChaoWaiXiaoBan OrElse name = ComponentTypeNames.QFZhiLiangWai OrElse name = ComponentTypeNames.QFZhiLiangNei OrElse name = ComponentTypeNames.QFJianTiXingCaoBan OrElse name = ComponentTypeNames.QFLiangDa Then
                                                CeXiaoBan += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            End If

                                            If Not col3DCheckId.Contains(paramcoll.Item(i + 3).ToString) Then
                                                col3DCheckId.Add(paramcoll.Item(i + 3), paramcoll.Item(i + 3).ToString)
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If

                End If
            Else
                ' Both-sides mode: every returned mid line is measured and all lines add into the
                ' same side totals, so the result is their sum. Example: main-girder lengths of
                ' 3000 and 5000 on two lines give CeZhuLiang 8000.
                For Each gbk1 As CADLib.GraphicsBlock In gbks
                    Dim oglist As Collection = GetLevelLineGraphy(elem, xs, gbk1, poleWallAreaGraphyParam, colCrossGirder, colCrossCT, colCrossBoard, colCrossQWall, colCrossMCD, colEndGirder0, colEndGirder1, colSideGirder)
                    Dim lavllist2 As Collection = OrderLineGraphysByElevation(oglist)
                    If lavllist2 IsNot Nothing Then
                        For Each col As Collection In lavllist2
                            If col.Count = 0 Then
                                Continue For
                            End If
                            Dim tmpcoll As New Collection
                            For Each llg As LevelLineGraphy In col
                                tmpcoll.Add(llg.lineGraphy)
                                tmpcoll.Add(llg.upheight)
                                tmpcoll.Add(llg.downheight)
                                tmpcoll.Add(llg.elem.Id.IntegerValue)
                            Next
                            Dim paramcoll As Collection = Nothing
                            ' Each mid line is its own host outline in the filter.
                            GetOrderObjParamWithoutRepeat(gbk1, coltype1, coltype2, coltype3, coltype4, coltype5, tmpcoll, paramcoll)
                            If Not paramcoll Is Nothing AndAlso paramcoll.Count > 0 Then
                                For i As Integer = 1 To paramcoll.Count Step 4
                                    If Not (paramcoll.Item(i + 3) = 0) AndAlso paramcoll.Item(i) IsNot Nothing Then
                                        Dim name As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(paramcoll.Item(i + 3)))), m_doc, ComponentTypeNames.ComponentPositionCode)
                                        Dim runtime As Integer = 0
                                        ' Crossing test against the element's range, with runtime
                                        ' scaling each accepted length as in the other side
                                        ' branches.
                                        If IsCross(upheight, downheight, paramcoll.Item(i + 1), paramcoll.Item(i + 2), runtime) Then
                                            If name = ComponentTypeNames.MainPoleYouBian OrElse name = ComponentTypeNames.MainPoleZuoBian Then
                                                CeZhuLiang += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf name = ComponentTypeNames.QFNei OrElse name = ComponentTypeNames.QFWai Then
                                                CeFuQiang += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf judge.IsMainGirder(name) OrElse judge.IsQFGirder(name) Then
                                                CeBiaoPai += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf name = ComponentTypeNames.QWall Then
                                                CeGeLiBan += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf name = ComponentTypeNames.QFDuanSuoBi Then
                                                CeDuanSuo += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf name = ComponentTypeNames.QFBiLianDai Then
                                                CeBiLian += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf name = ComponentTypeNames.QFZhiLiangBLJ Then
                                                CeLianJieBan += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf name = ComponentTypeNames.QFZhiLiangGui OrElse name = ComponentTypeNames.QFZhuoLiangGuiZhongJian OrElse name = ComponentTypeNames.QFZhiLiangDan Then
                                                CeSanTong += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            ElseIf name = ComponentTypeNames.QFZhuoBanXiaoBan OrElse name = ComponentTypeNames.QFChaoWaiXiaoBan OrElse name = ComponentTypeNames.QFZhiLiangWai OrElse name = ComponentTypeNames.QFZhiLiangNei OrElse name = ComponentTypeNames.QFJianTiXingCaoBan OrElse name = ComponentTypeNames.QFLiangDa Then
                                                CeXiaoBan += CType(paramcoll.Item(i), CADLib.GraphicsBlock).CalcLen * runtime
                                            End If

                                            ' De-duplicates ids across both mid lines, so an
                                            ' element touching both sides is recorded once.
                                            If Not col3DCheckId.Contains(paramcoll.Item(i + 3).ToString) Then
                                                col3DCheckId.Add(paramcoll.Item(i + 3), paramcoll.Item(i + 3).ToString)
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                    '这里2个面计算算量
                Next
            End If
            ' sideArea and bottomArea each add eight categories. The connection-plate totals
            ' (LianJieBan) and all top totals reach only the formula text.
            sideArea = CeZhuLiang + CeFuQiang + CeGeLiBan + CeBiaoPai + CeDuanSuo + CeBiLian + CeXiaoBan + CeSanTong
            bottomArea = DiZhuLiang + DiFuQiang + DiGeLiBan + DiBiaoPai + DiDuanSuo + DiBiLian + DiXiaoBan + DiSanTong
            ' Each category in formula adds its side, bottom and top totals and divides by 1000
            ' twice before CTDbl formats it. Example: a raw total of 2,500,000 becomes 2.5,
            ' labelled ㎡, so the accumulated values are read as square millimetres.
            formula = "管廊主梁（" & CTDbl((CeZhuLiang + DiZhuLiang + DingZhuLiang) / 1000 / 1000) & "㎡），管廊附墙（" & CTDbl((CeFuQiang + DiFuQiang + DingFuQiang) / 1000 / 1000) & "㎡），" &
              "标牌包（" & CTDbl((CeBiaoPai + DiBiaoPai + DingBiaoPai) / 1000 / 1000) & "㎡），壁连带（" & CTDbl((CeBiLian + DiBiLian + DingBiLian) / 1000 / 1000) & "㎡），" &
              "短缩壁（" & CTDbl((CeDuanSuo + DiDuanSuo + DingDuanSuo) / 1000 / 1000) & "㎡），隔离板（" & CTDbl((CeGeLiBan + DiGeLiBan + DingGeLiBan) / 1000 / 1000) & "㎡），" &
              "三通插内（" & CTDbl((CeSanTong + DiSanTong + DingSanTong) / 1000 / 1000) & "㎡），小板（" & CTDbl((CeXiaoBan + DiXiaoBan + DingXiaoBan) / 1000 / 1000) & "㎡），" &
              "壁连接板（" & CTDbl((CeLianJieBan + DiLianJieBan + DingLianJieBan) / 1000 / 1000)
            ' sideformula uses only the side totals. The SanTong side total is part of sideArea
            ' but is not listed in this text.
            sideformula = "管廊主梁（" & CTDbl(CeZhuLiang / 1000 / 1000) & "㎡），管廊附墙（" & CTDbl(CeFuQiang / 1000 / 1000) & "㎡），" &
               "标牌包（" & CTDbl(CeBiaoPai / 1000 / 1000) & "㎡），壁连带（" & CTDbl(CeBiLian / 1000 / 1000) & "㎡），" &
               "短缩壁（" & CTDbl(CeDuanSuo / 1000 / 1000) & "㎡），隔离板（" & CTDbl(CeGeLiBan / 1000 / 1000) & "㎡），" &
               "小板（" & CTDbl(CeXiaoBan / 1000 / 1000) & "㎡），壁连接板（" & CTDbl(CeLianJieBan / 1000 / 1000)
        End If

    End Sub
#End Region

#Region "桩承台附墙"

#End Region
End Class
