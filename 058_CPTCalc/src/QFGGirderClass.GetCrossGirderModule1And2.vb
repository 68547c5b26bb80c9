' Totals the plan area of neighbouring components that sit under a beam's outline, grouped by
' component class, and decides whether a bottom is added where walls run alongside the beam. Both
' GetCrossGirderModule methods follow the same path. They build the beam outline, read its
' absolute bottom and top elevations, and gather neighbour outlines from the crossing, end and
' side collections. They drop neighbours whose bottom is higher than the beam bottom, pass the
' rest with five class-name groups to GetOverObjWithoutRepeat, and sum the returned pieces into
' bottomArea while recording each counted element id in col3DCheckId. The two methods differ in
' the outline helper they call, in the height test applied to each piece, and in Module2 adding
' one class group onto the caller's mcdBottomArea. GetIsAddBottom reads curEle, colWall and
' CurGraphy rather than parameters, so these must be set before it is called.
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports System.Windows
Imports System.Windows.Forms
Imports System.Windows.Threading
Imports System.Drawing.Imaging
Imports Microsoft.Win32
Imports CptLib
Imports CADLib
Imports Autodesk.Revit.UI.Events
Imports System.Security.Cryptography
Imports System.Drawing


Partial Public Class QFGGirderClass
    Inherits BaseGraphy


    ''' <summary>
    ''' 获取跨 不到墙
    ''' </summary>
    Public Sub GetCrossGirderModule2(ByVal elem As Element, ByVal xs As Double, ByVal isBottom As Boolean, ByVal isTop As Boolean, ByVal colCrossGirder As Collection,
                                     ByVal colCrossCT As Collection,
                                    ByVal colCrossBoard As Collection,
                                    ByVal colCrossQWall As Collection,
                                     ByVal colCrossMCD As Collection,
                                     ByVal colEndGirder0 As Collection,
                                     ByVal colEndGirder1 As Collection,
                                     ByVal colSideGirder As Collection,
                                     ByVal poleWallAreaGraphyParam As Collection,
                                     ByRef colFormula As Collection,
                                     ByRef sideArea As Double,
                                     ByRef bottomArea As Double,
                                     ByRef formula As String,
                                     ByRef col3DCheckId As Collection,
                                     ByRef mcdBottomArea As Double,
                                     Optional ByRef sideformula As String = "")


        ' Both outputs are zeroed first, so a beam whose outline cannot be built (cptGraphy is
        ' Nothing) reports 0 for each; sideArea is not assigned anywhere else in this method.
        sideArea = 0
        bottomArea = 0


        ' Per-class running totals. Each piece adds to at most one of them, picked by the first
        ' matching branch of the If chain below, and their sum becomes bottomArea.
        Dim qlqArea As Double = 0
        Dim yhbArea As Double = 0
        Dim mbArea As Double = 0
        Dim noPlyArea As Double = 0 '无主筋体板
        Dim trungArea As Double = 0 '吊模
        Dim basicFloorArea As Double = 0 '基础底板
        Dim morgueArea As Double = 0 '太平间

        Dim cptGraphy As CadLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elem)
        If Not cptGraphy Is Nothing Then
            '记录绘制该楼板时的梁底标高。
            Dim up As Double = 0
            Dim down As Double = 0
            ' down is filled before up here; down is the beam bottom elevation that every height
            ' test below compares against.
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, down, up)

            ' Five class-name groups keyed by the names themselves, so adding a repeated key would
            ' raise an error; each group goes to GetOverObjWithoutRepeat as a separate argument.
            Dim col1 As Collection = New Collection
            col1.Add(BT("6850"), BT("6850"))
            col1.Add(BT("6860"), BT("6860"))
            col1.Add(BT("4468"), BT("4468"))
            col1.Add(BT("4478"), BT("4478"))


            Dim col2 As Collection = New Collection
            col2.Add(BT("3206"), BT("3206"))
            col2.Add(BT("6780"), BT("6780"))
            col2.Add(BT("6788"), BT("6788"))
            col2.Add(BT("6798"), BT("6798"))


            Dim col3 As Collection = New Collection
            col3.Add(BT("3334"), BT("3334"))

            Dim col4 As Collection = New Collection
            col4.Add(BT("13868"), BT("13868"))
            col4.Add(BT("3178"), BT("3178"))
            col4.Add(BT("13876"), BT("13876"))
            col4.Add(BT("6896"), BT("6896"))

            Dim col5 As Collection = New Collection
            col5.Add(BT("6718"), BT("6718"))
            col5.Add(BT("6828"), BT("6828"))
            col5.Add(BT("6724"), BT("6724"))



            ' judge supplies the IsMainGirder and IsQFGirder tests used to classify beam-type
            ' neighbours.
            Dim judge As New Judgement
            '此处筛选出了所用要素中，梁底标高大于当前bottomZ的构件外轮廓数据
            Dim colArea As Collection = GetLevelAreaGraphy3(elem, isBottom, isTop, cptGraphy, poleWallAreaGraphyParam, colCrossGirder, colCrossCT,
                                                         colCrossBoard, colCrossQWall, colEndGirder0, colEndGirder1, colSideGirder, colCrossMCD)


            '获取在梁底标高上方的外轮廓信息
            If Not colArea Is Nothing AndAlso colArea.Count > 0 Then


                ' The beam itself, with its outline, id and elevations, is the reference object
                ' that every neighbour is compared against.
                Dim cptArea As New OverObjClass
                cptArea.obj = cptGraphy
                cptArea.upHeight = up
                cptArea.downHeight = down
                cptArea.id = elem.Id.IntegerValue

                Dim collevel As Collection = New Collection
                '20171018如果计算外围构件与梁的相交部分,要考虑梁高
                For Each tmpArea As LevelAreaGraphy In colArea
                    ' Skips neighbours whose bottom lies 1 or more above the beam bottom. With the
                    ' beam bottom at 3000, a neighbour at 3000.5 is kept within tolerance and one
                    ' at 3001 is dropped.
                    If tmpArea.downheight > cptArea.downHeight AndAlso Math.Abs(tmpArea.downheight - cptArea.downHeight) >= 1 Then Continue For
                    Dim nxt As New OverObjClass
                    nxt.obj = tmpArea.areaGraphy
                    nxt.upHeight = tmpArea.upheight
                    nxt.downHeight = tmpArea.downheight
                    nxt.id = tmpArea.elem.Id.IntegerValue
                    collevel.Add(nxt)
                Next

                Dim coll As Collection = Nothing
                ' coll comes back ByRef and may stay Nothing or empty, in which case no area is
                ' added.
                GetOverObjWithoutRepeat(cptArea, col1, col2, col3, col4, col5, collevel, coll)

                If Not coll Is Nothing AndAlso coll.Count > 0 Then
                    ' Collection indexing is 1-based, hence 1 To Count.
                    For i As Integer = 1 To coll.Count


                        Dim curArea As OverObjClass = coll(i)

                        If IsDBNull(curArea.id) Then Continue For
                        ' An id of 0 has no element to look up, so the piece is skipped before
                        ' GetElement is called.
                        If curArea.id = 0 Then Continue For

                        Dim componentName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(curArea.id)), PubModule.m_doc, BT("4326"))
                        '外围构件壁柱部分的轮廓是规则矩形
                        If (down <= curArea.upHeight OrElse (Math.Abs(curArea.downHeight - down) < 1)) Then
                            ' Together with the condition above, a piece counts only when its
                            ' bottom is at or below the beam bottom and either its top reaches the
                            ' beam bottom or its bottom is within 1 of it. For a beam bottom of
                            ' 3000, a piece spanning 2800..3200 counts, one spanning 2500..2900
                            ' does not, and one with bottom 3000.4 passes the condition above but
                            ' is skipped here.
                            If down < curArea.downHeight Then Continue For

                            ' A component with no class name adds nothing and is not recorded in
                            ' col3DCheckId.
                            If componentName = "" Then Continue For
                            ' The first matching branch wins, so a name accepted by IsMainGirder
                            ' or IsQFGirder goes to mbArea even if it equals a later literal. A
                            ' name matching no branch adds no area but is still recorded in
                            ' col3DCheckId.
                            If componentName = BT("6850") OrElse componentName = BT("6860") Then
                                qlqArea += curArea.obj.CalcArea
                            ElseIf componentName = BT("4468") OrElse componentName = BT("4478") Then
                                yhbArea += curArea.obj.CalcArea
                            ElseIf judge.IsMainGirder(componentName) OrElse judge.IsQFGirder(componentName) Then
                                mbArea += curArea.obj.CalcArea
                            ElseIf componentName = BT("3334") Then
                                noPlyArea += curArea.obj.CalcArea
                            ElseIf componentName = BT("3796") Then
                                trungArea += curArea.obj.CalcArea
                            ElseIf componentName = BT("6896") Then
                                morgueArea += curArea.obj.CalcArea
                            ElseIf componentName = BT("4488") OrElse
                                 componentName = BT("4500") OrElse
                                 componentName = BT("4520") Then

                                basicFloorArea += curArea.obj.CalcArea
                            ElseIf componentName = BT("6828") OrElse componentName = BT("6718") _
                                    OrElse componentName = BT("6876") OrElse componentName = BT("6884") OrElse componentName = BT("6840") OrElse componentName = BT("6724") Then
                                ' mcdBottomArea is ByRef and is not reset by this method, so these
                                ' pieces add onto the caller's value, and bottomArea includes that
                                ' value too. For example, an incoming 2.0 plus pieces totalling
                                ' 0.5 contributes 2.5.
                                mcdBottomArea = mcdBottomArea + curArea.obj.CalcArea
                            End If
                            ' The Contains check keeps each key unique, since adding an existing
                            ' key to a Collection raises an error. An id already recorded by an
                            ' earlier call sharing this collection is not added again.
                            If Not col3DCheckId.Contains(curArea.id.ToString()) Then
                                col3DCheckId.Add(curArea.id, curArea.id.ToString)
                            End If
                        End If

                    Next
                End If

            End If

            ' Only reached when the outline exists; otherwise bottomArea keeps the 0 set at the
            ' start.
            bottomArea = qlqArea + yhbArea + noPlyArea + mbArea + trungArea +
                morgueArea + mcdBottomArea + basicFloorArea


        End If

    End Sub



    ''' <summary>
    ''' 获取跨 不到墙
    ''' </summary>
    Public Sub GetCrossGirderModule1(ByVal elem As Element, ByVal xs As Double, ByVal isBottom As Boolean, ByVal isTop As Boolean, ByVal colCrossGirder As Collection,
                                     ByVal colCrossCT As Collection,
                                     ByVal colCrossBoard As Collection,
                                      ByVal colCrossQWall As Collection,
                                     ByVal colCrossMCD As Collection,
                                    ByVal colEndGirder0 As Collection,
                                    ByVal colEndGirder1 As Collection,
                                    ByVal colSideGirder As Collection,
                                    ByVal poleWallAreaGraphyParam As Collection,
                                    ByRef colFormula As Collection,
                                    ByRef sideArea As Double,
                                    ByRef bottomArea As Double,
                                    ByRef formula As String,
                                    ByRef col3DCheckId As Collection,
                                    Optional ByRef sideformula As String = "")


        ' Zeroed first so a beam with no outline returns 0 for both; sideArea is not assigned
        ' again.
        sideArea = 0
        bottomArea = 0


        Dim qlqArea As Double = 0
        Dim yhbArea As Double = 0
        Dim mbArea As Double = 0
        Dim noPlyArea As Double = 0 '无主筋体板
        Dim trungArea As Double = 0 '吊模
        ' Unlike Module2, this total is local and starts at 0 on every call, so no value from the
        ' caller enters bottomArea.
        Dim mcdArea As Double = 0 '门垛
        Dim basicFloorArea As Double = 0 '基础底板
        Dim morgueArea As Double = 0 '太平间

        Dim cptGraphy As CadLib.GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elem)
        If Not cptGraphy Is Nothing Then
            '记录绘制该楼板时的梁底标高。
            Dim up As Double = 0
            Dim down As Double = 0
            ' As in Module2, down (the beam bottom) is filled before up.
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, down, up)

            ' Same five class-name groups as Module2, keyed by themselves, handed to
            ' GetOverObjWithoutRepeat.
            Dim col1 As Collection = New Collection
            col1.Add(BT("6850"), BT("6850"))
            col1.Add(BT("6860"), BT("6860"))
            col1.Add(BT("4468"), BT("4468"))
            col1.Add(BT("4478"), BT("4478"))


            Dim col2 As Collection = New Collection
            col2.Add(BT("3206"), BT("3206"))
            col2.Add(BT("6780"), BT("6780"))
            col2.Add(BT("6788"), BT("6788"))
            col2.Add(BT("6798"), BT("6798"))


            Dim col3 As Collection = New Collection
            col3.Add(BT("3334"), BT("3334"))

            Dim col4 As Collection = New Collection
            col4.Add(BT("13868"), BT("13868"))
            col4.Add(BT("3178"), BT("3178"))
            col4.Add(BT("13876"), BT("13876"))
            col4.Add(BT("6896"), BT("6896"))

            Dim col5 As Collection = New Collection
            col5.Add(BT("6718"), BT("6718"))
            col5.Add(BT("6828"), BT("6828"))
            col5.Add(BT("6724"), BT("6724"))


            ' Neighbour outlines here come from GetLevelAreaGraphy2, whereas Module2 uses
            ' GetLevelAreaGraphy3 with the same arguments.
            Dim judge As New Judgement
            '此处筛选出了所用要素中，梁底标高大于当前bottomZ的构件外轮廓数据
            Dim colArea As Collection = GetLevelAreaGraphy2(elem, isBottom, isTop, cptGraphy, poleWallAreaGraphyParam, colCrossGirder, colCrossCT,
                                                         colCrossBoard, colCrossQWall, colEndGirder0, colEndGirder1, colSideGirder, colCrossMCD)


            '获取在梁底标高上方的外轮廓信息
            If Not colArea Is Nothing AndAlso colArea.Count > 0 Then


                Dim cptArea As New OverObjClass
                cptArea.obj = cptGraphy
                cptArea.upHeight = up
                cptArea.downHeight = down
                cptArea.id = elem.Id.IntegerValue

                Dim collevel As Collection = New Collection
                '20171018如果计算外围构件与梁的相交部分,要考虑梁高
                For Each tmpArea1 As LevelAreaGraphy In colArea
                    ' Same tolerance as Module2: neighbours whose bottom is 1 or more above the
                    ' beam bottom are left out before overlap pieces are computed.
                    If tmpArea1.downheight > cptArea.downHeight AndAlso Math.Abs(tmpArea1.downheight - cptArea.downHeight) >= 1 Then Continue For
                    Dim nxt As New OverObjClass
                    nxt.obj = tmpArea1.areaGraphy
                    nxt.upHeight = tmpArea1.upheight
                    nxt.downHeight = tmpArea1.downheight
                    nxt.id = tmpArea1.elem.Id.IntegerValue
                    collevel.Add(nxt)
                Next

                Dim coll As Collection = Nothing
                ' coll may come back Nothing or empty, leaving every total at 0.
                GetOverObjWithoutRepeat(cptArea, col1, col2, col3, col4, col5, collevel, coll)

                If Not coll Is Nothing AndAlso coll.Count > 0 Then
                    For i As Integer = 1 To coll.Count


                        Dim curArea As OverObjClass = coll(i)

                        If IsDBNull(curArea.id) Then Continue For
                        ' Pieces with id 0 are skipped before any element lookup.
                        If curArea.id = 0 Then Continue For

                        Dim componentName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(curArea.id)), PubModule.m_doc, BT("4326"))
                        '外围构件壁柱部分的轮廓是规则矩形
                        Dim result As Integer = 0
                        ' isCross decides from the beam's up/down range and the piece's
                        ' upHeight/downHeight whether the piece is considered at all; this
                        ' replaces the explicit comparison used in Module2.
                        If isCross(
                            up, down, curArea.upHeight, curArea.downHeight, result) Then
                            ' Even when isCross passes, a piece whose bottom is above the beam
                            ' bottom is skipped, so only pieces at or below it count.
                            If down < curArea.downHeight Then Continue For

                            If componentName = "" Then Continue For
                            ' First matching branch wins, as in Module2; unmatched names add no
                            ' area but are still recorded below.
                            If componentName = BT("6850") OrElse componentName = BT("6860") Then
                                qlqArea += curArea.obj.CalcArea
                            ElseIf componentName = BT("4468") OrElse componentName = BT("4478") Then
                                yhbArea += curArea.obj.CalcArea
                            ElseIf judge.IsMainGirder(componentName) OrElse judge.IsQFGirder(componentName) Then
                                mbArea += curArea.obj.CalcArea
                            ElseIf componentName = BT("3334") Then
                                noPlyArea += curArea.obj.CalcArea
                            ElseIf componentName = BT("3796") Then
                                trungArea += curArea.obj.CalcArea
                            ElseIf componentName = BT("6896") Then
                                morgueArea += curArea.obj.CalcArea
                            ElseIf componentName = BT("4488") OrElse
                                 componentName = BT("4500") OrElse
                                 componentName = BT("4520") Then

                                basicFloorArea += curArea.obj.CalcArea

                            ElseIf componentName = BT("6828") OrElse componentName = BT("6718") _
                                OrElse componentName = BT("6876") OrElse componentName = BT("6884") OrElse componentName = BT("6840") OrElse componentName = BT("6724") Then
                                ' These classes go to the local mcdArea, so the caller sees them
                                ' only through bottomArea.
                                mcdArea = mcdArea + curArea.obj.CalcArea
                            End If
                            ' Guards against a duplicate key error when the same id appears again
                            ' in this or an earlier call.
                            If Not col3DCheckId.Contains(curArea.id.ToString()) Then
                                col3DCheckId.Add(curArea.id, curArea.id.ToString)
                            End If
                        End If

                    Next
                End If

            End If

            ' Sum of all class totals; stays 0 when the outline could not be built.
            bottomArea = qlqArea + yhbArea + noPlyArea + mbArea + trungArea +
                morgueArea + mcdArea + basicFloorArea


        End If

    End Sub


#Region "从colWall中判断是否加底板"
    ''' <summary>
    ''' 从colWall中判断是否加底板
    ''' </summary>
    ''' <returns></returns>
    Private Function GetIsAddBottom() As Boolean

        Dim curBottomHeight = 0
        Dim curTopHeight = 0
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curEle, curTopHeight, curBottomHeight)

        '20171027先按默认的截面信息
        Dim gUpHeight As Double = 0
        Dim gDownHeight As Double = 0
        ' Fills gUpHeight and gDownHeight for curEle; only gDownHeight feeds the wall test below.
        ElevationLib.MemoryProperDataClass.GetGriderHeight(
            PubModule.m_doc, curEle, gUpHeight, gDownHeight, Nothing)

        Dim FloorObj = BaseGraphy.ConstructGirderAreaObj(curEle)
        ' Each wall in colWall is tested in turn. An empty colWall goes straight to Return True.
        For Each item As Element In colWall
            ' Wall elevations are read into Integer locals, but only the wall midline and ply take
            ' part in the test.
            Dim wUp As Integer = 0
            Dim wDown As Integer = 0
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc,
                                                   item, wUp, wDown)
            Dim WallObj As CadLib.GraphicsBlock = Nothing
            WallObj = BaseGraphy.GetWallMidlineObj(item)
            ' Walls with no midline object are skipped, as are walls not parallel to CurGraphy.
            If Not WallObj Is Nothing Then
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(CurGraphy, WallObj) Then
                    ' CInt rounds the ply to the nearest integer, with halves going to the even
                    ' value: 200.6 becomes 201 and 200.5 becomes 200.
                    Dim ply As Integer = CInt(ElevationLib.MemoryProperDataClass.GetWallPlyByType(
                        m_doc, item))
                    If IsAnGirder(WallObj, ply, CurGraphy, gDownHeight) = True Then
                        ' The first wall that passes the midline, parallel and IsAnGirder tests
                        ' ends the search with False, and later walls are not examined.
                        Return False
                    End If
                End If
            End If
        Next
        ' True only when no wall in colWall passes all three tests.
        Return True
    End Function
#End Region

End Class
