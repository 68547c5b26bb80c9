' Measures how a windowsill girder element is covered by neighbouring components, and turns that
' coverage into side, bottom and top figures plus a four-line text summary. The girder's plan area
' is built first. When a host wall graphy exists, the area is cut down to the parts that do not
' overlap that wall. Each remaining piece is matched against bottom and top level area graphies,
' and the element's wall-side mid lines are matched against level line graphies. Each path drops
' repeated overlaps, keeps only components whose height range crosses the element's, and sorts
' what is left into accumulators by component class; the accumulators are combined into the ByRef
' outputs at the end.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib

Partial Public Class QFGGirderClass

    Inherits BaseGraphy
    ''' <summary>
    ''' The three area outputs are zeroed on entry, but they and formula are assigned again only
    ''' when both the girder area object and the wall-side mid lines exist; otherwise formula keeps
    ''' whatever value the caller passed in. The girder collections and poleWallAreaGraphyParam are
    ''' handed unchanged to the level graphy collectors, and xs goes only to the line collector.
    ''' </summary>
    Public Sub GetWindowsillCrossGirderModule(ByVal elem As Element, ByVal hostWall As Element, ByVal xs As Double, ByVal isBottom As Boolean, ByVal isTop As Boolean, ByVal colCrossGirder As Collection, ByVal colEndGirder0 As Collection, ByVal colEndGirder1 As Collection, ByVal colSideGirder As Collection, ByVal poleWallAreaGraphyParam As Collection, ByRef colFormula As Collection, ByRef sideArea As Double, ByRef bottomArea As Double, ByRef topArea As Double, ByRef formula As String)
        sideArea = 0
        bottomArea = 0
        topArea = 0
        ' Every accumulator is an Integer, so each += of a Double area or length stores the new
        ' sum converted back to Integer, rounded to a whole number at that step; for example, 10 +
        ' 0.6 stores 11. The bottom pass fills GangJin, BangTing, HangJin and SiJiaoQiang, the top
        ' pass fills the _ZC names, and the line pass fills QiaoLiang, Qty_QiaoLiang,
        ' HangJin_QiaoLiang and LiangHu.
        Dim rebarLen_QiaoLiang As Integer = 0
        Dim rebarLen_GangJin As Integer = 0
        Dim rebarLen_GangJin_ZC As Integer = 0
        Dim rebarLen_HangJin_QiaoLiang As Integer = 0
        Dim rebarLen_HangJin As Integer = 0
        Dim rebarLen_HangJin_ZC As Integer = 0
        Dim rebarLen_LiangHu As Integer = 0
        Dim rebarLen_SiJiaoQiang As Integer = 0
        Dim rebarLen_LiangHu_ZC As Integer = 0
        Dim rebarQty_QiaoLiang As Integer = 0
        Dim rebarQty_BangTing As Integer = 0
        Dim rebarQty_ZC_BangTing As Integer = 0

        ' When no area object can be built, nothing below runs and all three areas stay 0.
        Dim girderAreaObj As GraphicsBlock = ConstructGirderAreaObj(elem)
        If Not girderAreaObj Is Nothing Then
            Dim elemUpHeight As Double = 0
            Dim elemDownHeight As Double = 0
            ' Both heights come back ByRef; they are rounded with CInt each time they reach
            ' IsCross, so a height of 2999.6 is compared as 3000.
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, elem, elemDownHeight, elemUpHeight)
            Dim wallGraphy As GraphicsBlock = Nothing
            If Not hostWall Is Nothing Then
                wallGraphy = GetWallGraphy(hostWall)
            End If

            Dim colClipGraphies() As GraphicsBlock = Nothing
            If Not wallGraphy Is Nothing Then
                ' The array receives the parts of the girder area that the wall graphy does not
                ' cover; the Nothing check before the loop allows for the array coming back empty.
                GraphicsMathLib.OverlayClass.GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, girderAreaObj, wallGraphy, colClipGraphies)
            Else
                ' Without a host wall, or when its graphy cannot be built, the uncut girder area
                ' is the single piece, so each pass below runs once.
                ReDim colClipGraphies(0)
                colClipGraphies(0) = girderAreaObj
            End If
            ' Each of the four name sets uses a name as its own key, and the sets are only handed
            ' to the two de-duplication routines; adding the same key twice to one Collection
            ' raises an error, so each set must hold distinct names.
            Dim colSolePrivateRebarName As New Collection
            colSolePrivateRebarName.Add(ZhuBaoHuName, ZhuBaoHuName)
            colSolePrivateRebarName.Add(HuTongQiangName, HuTongQiangName)
            colSolePrivateRebarName.Add(QiaoLiangName, QiaoLiangName)
            colSolePrivateRebarName.Add(QiaoLiang2Name, QiaoLiang2Name)

            Dim colAddPrivateRebarName As New Collection
            colAddPrivateRebarName.Add(ShuiPingHuName, ShuiPingHuName)
            colAddPrivateRebarName.Add(GouZaoBianJinName, GouZaoBianJinName)
            colAddPrivateRebarName.Add(GouZaoBianJinQiName, GouZaoBianJinQiName)
            colAddPrivateRebarName.Add(GouZaoBianJinMoName, GouZaoBianJinMoName)

            Dim colSameName As New Collection
            colSameName.Add(KouShaHuName, KouShaHuName)
            colSameName.Add(ZhuBaoHuName, ZhuBaoHuName)
            colSameName.Add(HuTongQiangName, HuTongQiangName)

            Dim colOverNotSameName As New Collection
            colOverNotSameName.Add(SiJiaoQiangJinName, SiJiaoQiangJinName)
            colOverNotSameName.Add(SiJiaoQiangJin2Name, SiJiaoQiangJin2Name)

            ' One Judgement instance serves the class tests of all three passes.
            Dim judgeclass As New Judgement

            If Not colClipGraphies Is Nothing Then
                For Each clipObj As GraphicsBlock In colClipGraphies
                    ' Clip pieces are processed independently, so every accumulator ends up as a
                    ' sum over all pieces.
                    If isBottom = True Then
                        ' The two Boolean flags select bottom graphies here, (True, False), and
                        ' top graphies in the later pass, (False, True).
                        Dim areaGraphies As Collection = GetLevelAreaGraphy(elem, True, False, clipObj, poleWallAreaGraphyParam, colCrossGirder, colEndGirder0, colEndGirder1, colSideGirder)
                        ' The ordered result is a collection of groups, each group a Collection of
                        ' LevelAreaGraphy; empty groups are skipped below.
                        Dim orderAreaGraphies As Collection = OrderAreaGraphysByElevation(areaGraphies)
                        If Not orderAreaGraphies Is Nothing AndAlso orderAreaGraphies.Count > 0 Then
                            ' The host wraps the current clip piece, not the whole girder, with
                            ' the element's own heights and id, so overlaps are judged against
                            ' this piece alone.
                            Dim hostObj As New OverObjClass
                            hostObj.obj = clipObj
                            hostObj.upHeight = elemUpHeight
                            hostObj.downHeight = elemDownHeight
                            hostObj.id = elem.Id.IntegerValue

                            For Each items As Collection In orderAreaGraphies
                                If items.Count = 0 Then Continue For
                                ' Each LevelAreaGraphy is repacked as an OverObjClass holding its
                                ' area graphy, height range and source element id, the form
                                ' GetOverObjWithoutRepeat takes.
                                Dim colOverObjAreaGraphy As New Collection
                                For Each twoItems In items
                                    Dim levelGraphy As LevelAreaGraphy = CType(twoItems, LevelAreaGraphy)
                                    Dim overClass As New OverObjClass
                                    overClass.obj = levelGraphy.areaGraphy
                                    overClass.upHeight = levelGraphy.upheight
                                    overClass.downHeight = levelGraphy.downheight
                                    overClass.id = levelGraphy.elem.Id.IntegerValue
                                    colOverObjAreaGraphy.Add(overClass)
                                Next
                                Dim colOverAreaGraphyWithoutRepeat As Collection = Nothing
                                ' The group and the four name sets go in, with Nothing for the
                                ' sixth argument, and the overlaps that remain after repeats are
                                ' removed come back in colOverAreaGraphyWithoutRepeat.
                                GetOverObjWithoutRepeat(hostObj, colSolePrivateRebarName, colAddPrivateRebarName, colSameName, colOverNotSameName, Nothing, colOverObjAreaGraphy, colOverAreaGraphyWithoutRepeat)
                                If Not colOverAreaGraphyWithoutRepeat Is Nothing AndAlso colOverAreaGraphyWithoutRepeat.Count > 0 Then
                                    For i As Integer = 1 To colOverAreaGraphyWithoutRepeat.Count
                                        Dim overAreaGraphy As OverObjClass = colOverAreaGraphyWithoutRepeat.Item(i)
                                        ' Only entries with a non-zero id go on, because the id is
                                        ' what fetches the Revit element whose component class
                                        ' decides the bucket.
                                        If Not IsDBNull(overAreaGraphy.id) AndAlso overAreaGraphy.id <> 0 Then
                                            Dim componentClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(overAreaGraphy.id)), PubModule.m_doc, CptLib.PropertyData.ComponentClassParam)
                                            Dim zs As Integer = 0
                                            ' Only the true or false result of IsCross is used in
                                            ' the area passes; zs is discarded here, unlike in the
                                            ' line pass. Entries with an empty class name are also
                                            ' skipped.
                                            If IsCross(CInt(elemUpHeight), CInt(elemDownHeight), overAreaGraphy.upHeight, overAreaGraphy.downHeight, zs) = True AndAlso componentClassName <> "" Then
                                                ' The branches are tested in order and the first
                                                ' match wins: main or QF girder, then CT, then the
                                                ' KouShaHu, ZhuBaoHu and HuTongQiang names, then the
                                                ' two QiaoLiang names. Any other class adds nothing.
                                                If judgeclass.IsMainGirder(componentClassName) = True OrElse judgeclass.IsQFGirder(componentClassName) = True Then
                                                    rebarLen_GangJin += overAreaGraphy.obj.CalcArea
                                                ElseIf judgeclass.IsCT(componentClassName) = True Then
                                                    rebarQty_BangTing += overAreaGraphy.obj.CalcArea
                                                ElseIf componentClassName = KouShaHuName OrElse componentClassName = ZhuBaoHuName OrElse componentClassName = HuTongQiangName Then
                                                    rebarLen_HangJin += overAreaGraphy.obj.CalcArea
                                                ElseIf componentClassName = QiaoLiangName OrElse componentClassName = QiaoLiang2Name Then
                                                    rebarLen_SiJiaoQiang += overAreaGraphy.obj.CalcArea
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    End If

                    ' This pass mirrors the bottom pass step for step but writes into the _ZC
                    ' accumulators, so bottom and top coverage stay separate. When isBottom and
                    ' isTop are both True, each piece is measured twice.
                    If isTop = True Then
                        Dim areaGraphies As Collection = GetLevelAreaGraphy(elem, False, True, clipObj, poleWallAreaGraphyParam, colCrossGirder, colEndGirder0, colEndGirder1, colSideGirder)
                        Dim orderAreaGraphies As Collection = OrderAreaGraphysByElevation(areaGraphies)
                        If Not orderAreaGraphies Is Nothing AndAlso orderAreaGraphies.Count > 0 Then
                            Dim hostObj As New OverObjClass
                            hostObj.obj = clipObj
                            hostObj.upHeight = elemUpHeight
                            hostObj.downHeight = elemDownHeight
                            hostObj.id = elem.Id.IntegerValue

                            For Each items As Collection In orderAreaGraphies
                                If items.Count = 0 Then Continue For
                                Dim colOverObjAreaGraphy As New Collection
                                For Each twoItems In items
                                    Dim levelGraphy As LevelAreaGraphy = CType(twoItems, LevelAreaGraphy)
                                    Dim overClass As New OverObjClass
                                    overClass.obj = levelGraphy.areaGraphy
                                    overClass.upHeight = levelGraphy.upheight
                                    overClass.downHeight = levelGraphy.downheight
                                    overClass.id = levelGraphy.elem.Id.IntegerValue
                                    colOverObjAreaGraphy.Add(overClass)
                                Next
                                Dim colOverAreaGraphyWithoutRepeat As Collection = Nothing
                                GetOverObjWithoutRepeat(hostObj, colSolePrivateRebarName, colAddPrivateRebarName, colSameName, colOverNotSameName, Nothing, colOverObjAreaGraphy, colOverAreaGraphyWithoutRepeat)
                                If Not colOverAreaGraphyWithoutRepeat Is Nothing AndAlso colOverAreaGraphyWithoutRepeat.Count > 0 Then
                                    For i As Integer = 1 To colOverAreaGraphyWithoutRepeat.Count
                                        Dim overAreaGraphy As OverObjClass = colOverAreaGraphyWithoutRepeat.Item(i)
                                        If Not IsDBNull(overAreaGraphy.id) AndAlso overAreaGraphy.id <> 0 Then
                                            Dim componentClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(overAreaGraphy.id)), PubModule.m_doc, CptLib.PropertyData.ComponentClassParam)
                                            Dim zs As Integer = 0
                                            If IsCross(CInt(elemUpHeight), CInt(elemDownHeight), overAreaGraphy.upHeight, overAreaGraphy.downHeight, zs) = True AndAlso componentClassName <> "" Then
                                                If judgeclass.IsMainGirder(componentClassName) = True OrElse judgeclass.IsQFGirder(componentClassName) = True Then
                                                    rebarLen_GangJin_ZC += overAreaGraphy.obj.CalcArea
                                                ElseIf judgeclass.IsCT(componentClassName) = True Then
                                                    rebarQty_ZC_BangTing += overAreaGraphy.obj.CalcArea
                                                ElseIf componentClassName = KouShaHuName OrElse componentClassName = ZhuBaoHuName OrElse componentClassName = HuTongQiangName Then
                                                    rebarLen_HangJin_ZC += overAreaGraphy.obj.CalcArea
                                                ElseIf componentClassName = QiaoLiangName OrElse componentClassName = QiaoLiang2Name Then
                                                    rebarLen_LiangHu_ZC += overAreaGraphy.obj.CalcArea
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    End If
                Next
            End If

            ' The line pass runs once per girder, not per clip piece, on the element's mid lines.
            ' If no lines come back, the final assignments inside this block are skipped as well,
            ' so the areas stay 0 even when the area passes found overlaps.
            Dim colLine As GraphicsBlock() = GetWallSideParallelMidLine(elem, False)
            If Not colLine Is Nothing Then
                For Each lineObj As GraphicsBlock In colLine
                    Dim levelLineGraphies As Collection = GetLevelLineGraphy(elem, xs, lineObj, poleWallAreaGraphyParam, colCrossGirder, Nothing, colEndGirder0, colEndGirder1, colSideGirder)
                    Dim orderLineGraphy As Collection = OrderLineGraphysByElevation(levelLineGraphies)
                    If Not orderLineGraphy Is Nothing Then
                        For Each items As Collection In orderLineGraphy
                            If items.Count = 0 Then Continue For
                            Dim levelGraphy As LevelLineGraphy
                            ' Each line graphy is flattened into four consecutive entries: line,
                            ' up height, down height and element id. GetOrderObjParamWithoutRepeat
                            ' returns the same layout, and the Step 4 loop below depends on it.
                            Dim colObjAttrib As New Collection
                            For Each twoItems In items
                                levelGraphy = CType(twoItems, LevelLineGraphy)
                                colObjAttrib.Add(levelGraphy.lineGraphy)
                                colObjAttrib.Add(levelGraphy.upheight)
                                colObjAttrib.Add(levelGraphy.downheight)
                                colObjAttrib.Add(levelGraphy.elem.Id.IntegerValue)
                            Next
                            Dim colOverObjAttribWithoutRepeat As Collection = Nothing
                            GetOrderObjParamWithoutRepeat(lineObj, colSolePrivateRebarName, colAddPrivateRebarName, colSameName, colOverNotSameName, colObjAttrib, colOverObjAttribWithoutRepeat)
                            If Not colOverObjAttribWithoutRepeat Is Nothing AndAlso colOverObjAttribWithoutRepeat.Count > 0 Then
                                ' With two kept lines, i takes the values 1 and 5; i+1 and i+2
                                ' hold the up and down heights, and i+3 holds the element id.
                                For i As Integer = 1 To colOverObjAttribWithoutRepeat.Count Step 4
                                    ' Entries with id 0 or no line are skipped; unlike the area
                                    ' passes, there is no check for an empty class name before the
                                    ' class tests.
                                    If Not colOverObjAttribWithoutRepeat.Item(i + 3) = 0 AndAlso Not colOverObjAttribWithoutRepeat.Item(i) Is Nothing Then
                                        Dim componentClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(colOverObjAttribWithoutRepeat.Item(i + 3)))), PubModule.m_doc, CptLib.PropertyData.ComponentClassParam)
                                        Dim zs As Integer = 0
                                        ' The candidate heights are read from the flattened
                                        ' collection and converted with CInt before IsCross; here
                                        ' the zs it returns is used as a multiplier.
                                        If IsCross(CInt(elemUpHeight), CInt(elemDownHeight), CInt(colOverObjAttribWithoutRepeat.Item(i + 1)), CInt(colOverObjAttribWithoutRepeat.Item(i + 2)), zs) = True Then
                                            If judgeclass.IsMainGirder(componentClassName) = True OrElse judgeclass.IsQFGirder(componentClassName) = True Then
                                                ' Each line adds its length times zs; for example, a
                                                ' length of 1200 with zs = 2 adds 2400. Classes go
                                                ' to the line-pass accumulators in the same order as
                                                ' in the area passes.
                                                rebarLen_QiaoLiang += CType(colOverObjAttribWithoutRepeat.Item(i), GraphicsBlock).CalcLen * zs
                                            ElseIf judgeclass.IsCT(componentClassName) = True Then
                                                rebarQty_QiaoLiang += CType(colOverObjAttribWithoutRepeat.Item(i), GraphicsBlock).CalcLen * zs
                                            ElseIf componentClassName = KouShaHuName OrElse componentClassName = ZhuBaoHuName OrElse componentClassName = HuTongQiangName Then
                                                rebarLen_HangJin_QiaoLiang += CType(colOverObjAttribWithoutRepeat.Item(i), GraphicsBlock).CalcLen * zs
                                            ElseIf componentClassName = QiaoLiangName OrElse componentClassName = QiaoLiang2Name Then
                                                rebarLen_LiangHu += CType(colOverObjAttribWithoutRepeat.Item(i), GraphicsBlock).CalcLen * zs
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
                ' The side area is the line-pass total for the three wall-protection names plus
                ' the total for main or QF girders. CT and QiaoLiang totals from every pass stay
                ' out of the three areas and appear only in the formula.
                sideArea = rebarLen_HangJin_QiaoLiang + rebarLen_QiaoLiang
                ' The bottom area takes the bottom-pass totals of the same two class groups that
                ' make up the side area.
                bottomArea = rebarLen_HangJin + rebarLen_GangJin
                ' The top area takes the _ZC totals from the top pass, grouped the same way.
                topArea = rebarLen_HangJin_ZC + rebarLen_GangJin_ZC
                ' The four summary lines are joined with vbCrLf. Each class group is summed across
                ' the line, bottom and top passes and divided by 1000 twice before CTDbl: main or
                ' QF girders under ShuiPingHuName, the three wall-protection names under
                ' ZhongBuShuiPingName, the QiaoLiang names under QiaoLiangName, and CT under
                ' SiJiaoQiangJinName. For example, totals of 1,500,000 and 1,000,000 show as 2.5.
                formula = ShuiPingHuName + ":" + CTDbl((rebarLen_QiaoLiang + rebarLen_GangJin + rebarLen_GangJin_ZC) / 1000 / 1000) + vbCrLf + ZhongBuShuiPingName + "：" + CTDbl((rebarLen_HangJin_QiaoLiang + rebarLen_HangJin + rebarLen_HangJin_ZC) / 1000 / 1000) + vbCrLf + QiaoLiangName + "：" + CTDbl((rebarLen_LiangHu + rebarLen_SiJiaoQiang + rebarLen_LiangHu_ZC) / 1000 / 1000) + vbCrLf + SiJiaoQiangJinName + "：" + CTDbl((rebarQty_QiaoLiang + rebarQty_BangTing + rebarQty_ZC_BangTing) / 1000 / 1000)
            End If
        End If
    End Sub
End Class
