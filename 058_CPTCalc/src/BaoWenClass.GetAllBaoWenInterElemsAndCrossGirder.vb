' Sorts the elements found around an enclosure element into per-kind collections held on the
' class. It also measures how far a girder's line runs across intersecting poles, and checks
' whether a taller main girder meets a given girder at an end. GetAllBaoWenInterElems fills the
' shared collections, colGirder among them, and IsHaveBiggerGirder reads colGirder, so it only
' finds candidates after those collections have been filled. GetCrossGirderLength works from its
' arguments and the shared PubModule document and application, and hands its results back through
' its ByRef parameters and the collections it is given.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI

Imports ElevationLib.MemoryProperDataClass
Imports System.Runtime.InteropServices.Marshal
Imports CadLib
Imports CptLib.ReportCpt
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass
Imports System.Activator
Imports Autodesk.Revit.ApplicationServices
Imports ComponentLib
Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase
#Region "成员参数"

#End Region
#Region "获取内部构件"

    ''' <summary>
    ''' 获取所有与包围盒相交的构件，这些构件必须在一个层中
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="baoWen"></param>
    ''' <remarks></remarks>
    Private Sub GetAllBaoWenInterElems(doc As Autodesk.Revit.DB.Document, baoWen As Element)
        ' The enclosure's own class name sets the vertical flag: Ktj, KtjC, KtjZ or Tiexi set it,
        ' and every other name leaves it False.
        Dim curclassname As String = GetComponentClassName(baoWen, doc, "Class")
        Dim isVertical As Boolean = False
        If curclassname = "Ktj" Then
            isVertical = True
        ElseIf curclassname = "KtjC" Then
            isVertical = True
        ElseIf curclassname = "KtjZ" Then
            isVertical = True
        ElseIf curclassname = "Tiexi" Then
            isVertical = True
        End If
        ' Found elements are only appended to the class collections here and never cleared, and
        ' when the search returns Nothing no collection is touched.
        Dim sQlist = Intersect.GetAllIntersectElemInBox(doc, baoWen, isVertical, False, False)
        If sQlist IsNot Nothing Then
            For Each curelem As Autodesk.Revit.DB.Element In sQlist
                ' Comparing integer ids skips the enclosure itself, so it never lands in its own
                ' collections.
                If Not curelem.Id.IntegerValue = baoWen.Id.IntegerValue Then
                    ' Openings and rooms are sorted by type before any class-name lookup; every
                    ' other element is routed by the class name read from its own document.
                    If TypeOf curelem Is Opening Then
                        colMCD.Add(curelem)
                    ElseIf TypeOf curelem Is Room Then
                        colRoom.Add(curelem)
                    Else
                        Dim curelemclassname As String = GetComponentClassName(curelem, curelem.Document, "Class")
                        Select Case curelemclassname
                            Case "PUKU_KTZ", "PUKU_ZUOLIAN"
                                colPole.Add(curelem)
                            ' Some kinds go into several collections at once: Tiexi or TiexiC goes
                            ' into colTwall, colWall and colWallLB, and Qiang, ZiDingYi or QiangC
                            ' goes into colWall, colWallLB and colQwall, while Ktj and KtjC join
                            ' only colWallLB.
                            Case "Tiexi", "TiexiC"
                                colTwall.Add(curelem)
                                colWall.Add(curelem)
                                colWallLB.Add(curelem)
                            Case "Qiang", "ZiDingYi", "QiangC"
                                colWall.Add(curelem)
                                colWallLB.Add(curelem)
                                colQwall.Add(curelem)
                            Case "KtjC"
                                colWallLB.Add(curelem)
                            Case "Ktj"
                                colWallLB.Add(curelem)
                            ' KtjZ and m_windowsill elements share colMCD with the Opening
                            ' instances added above.
                            Case "KtjZ", "m_windowsill"
                                colMCD.Add(curelem)
                            Case "BayWindow"
                                colBayWindow.Add(curelem)
                            Case "LineBaowen"
                                colLineBaowen.Add(curelem)
                            Case "CT"
                                colCT.Add(curelem)
                            Case "Floor"
                                colFloor.Add(curelem)
                            Case Else
                                ' Any other element counts as a girder unless its category id is
                                ' one of the two listed values. AndAlso binds tighter than OrElse,
                                ' so this reads as (has category and first id) or (has category
                                ' and second id), and an element with no category also ends up in
                                ' colGirder.
                                If Not curelem.Category Is Nothing AndAlso curelem.Category.Id.IntegerValue = -2000151 OrElse Not curelem.Category Is Nothing AndAlso curelem.Category.Id.IntegerValue = -2000123 Then
                                Else
                                    colGirder.Add(curelem)
                                End If
                        End Select
                    End If

                End If
            Next
        End If
    End Sub


#End Region
#Region "获取梁穿柱构件"
    ''' <summary>
    ''' 取得一根梁对应的每个柱所需扣减的梁体积
    ''' </summary>
    ''' <param name="girderElem"></param>
    ''' <param name="colCrossGirder"></param>
    ''' <param name="Poleobjs"></param>
    ''' <param name="bigger"></param>
    ''' <param name="relater"></param>
    ''' <param name="girderParam"></param>
    ''' <param name="crossGirderArea"></param>
    ''' <param name="colGirderSolidElem"></param>
    ''' <param name="col3DCheckId"></param>
    ''' <remarks></remarks>
    Private Sub GetCrossGirderLength(girderElem As Element, colCrossGirder As Collection,
                                     Poleobjs As GraphicsBlock(), ByRef bigger As Integer,
                                     ByRef relater As Integer, ByRef girderParam As Collection, ByRef crossGirderArea As Double,
                                     ByRef colGirderSolidElem As Collection, ByRef col3DCheckId As Collection)
        ' bigger and relater are reset on every call, but crossGirderArea is only added to, so the
        ' caller's starting value carries into the total.
        bigger = 0 '大于自己的梁的长度
        relater = 0 ''与父梁同底的梁的长度
        If girderParam Is Nothing Then
            girderParam = New Collection
        End If
        If colGirderSolidElem Is Nothing Then
            colGirderSolidElem = New Collection
        End If
        ' With no poles to cross, the call ends after resetting the outputs and creating any
        ' missing collections.
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then
            Dim maxHeight As Integer = 0
            Dim maxUDHeight As Integer = 0
            ' The girder's elevation range is read once and compared with each pole's range inside
            ' the loop.
            GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, girderElem, maxUDHeight, maxHeight)
            Dim curGirderGraphy As GraphicsBlock = GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, girderElem)
            Dim girderWidth As Double = 0
            GetGriderHeight(PubModule.m_doc, girderElem, , girderWidth, PubModule.m_app) '获取当前构件宽度
            Dim curGirderArea As GraphicsBlock = ConstructGirderAreaObj(girderElem)
            Dim girderBeg As PointDouble = New PointDouble
            Dim girderEnd As PointDouble = New PointDouble
            curGirderGraphy.GetBegEndPoint(girderBeg, girderEnd)  '梁起点，终点
            Dim girderHeight As Double = 0
            GetGriderHeight(PubModule.m_doc, girderElem, girderHeight, , PubModule.m_app) '获取当前梁高度
            Dim girderl_Cut As Integer = 0 ''跨柱长
            Dim Pole As Element
            ' Before its overlap is measured, each pole must overlap the girder in elevation and
            ' have a location graphic. It must also be neither parallel to the girder nor lie
            ' under it, or have the girder lie under it, within the girder width.
            For Each Pole In colCrossGirder '第一个循环
                Dim UDPole As Integer = 0
                Dim maxHeightPole As Integer = 0
                GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, Pole, maxHeightPole, UDPole) 'QF顶面绝对标高
                Dim poleheight As Double = 0 '柱高度
                ' poleheight starts at 0 and is handed to IsCross; the value it holds afterwards
                ' is compared with girderHeight and multiplied into crossGirderArea.
                If IsCross(maxHeight, maxUDHeight, UDPole, maxHeightPole, poleheight) Then '判断两个构件立面绝对标高是否有相交部分

                    Dim polegraphy As GraphicsBlock = GirderBase.ConstructGirderLocationGraphy(PubModule.m_doc, PubModule.m_app, Pole)  '柱体
                    If Not polegraphy Is Nothing Then
                        Dim polecen As PointDouble = New PointDouble
                        Dim pole180 As PointDouble = New PointDouble
                        polegraphy.GetBegEndPoint(polecen, pole180)

                        Dim level As Integer = Math.Abs(maxHeight - UDPole)  '同一道墙
                        Dim girderarea As GraphicsBlock = Nothing
                        girderarea = BaseGraphy.ConstructGirderAreaObj(Pole)
                        If Not LayerObjectClass.HaveGirderUnderWall(curGirderGraphy, girderWidth, polegraphy) _
                        AndAlso Not LayerObjectClass.HaveGirderUnderWall(polegraphy, girderWidth, curGirderGraphy) AndAlso Not LayerObjectClass.IsParallelObj(curGirderGraphy, polegraphy) Then
                            Dim overgraphies() As GraphicsBlock = Nothing
                            ' GetOverObj1Graphy yields the pieces of the girder line that overlap
                            ' the pole's area. Each piece is measured separately, so one pole can
                            ' add several lengths and be added to colGirderSolidElem more than
                            ' once.
                            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, curGirderGraphy, girderarea, overgraphies)
                            If Not overgraphies Is Nothing Then
                                For Each gr As GraphicsBlock In overgraphies '第二个循环  
                                    Dim n As Integer = 0
                                    Dim insidepolearea As Double = 0  '梁在柱内长 
                                    If Not Poleobjs Is Nothing Then
                                        ' If a piece lies fully inside some pole outline, Exit For
                                        ' leaves n below the array length and the piece is
                                        ' skipped. Otherwise the loop finishes with n equal to the
                                        ' length: with 3 outlines and no containment, n = 3 and
                                        ' the check passes.
                                        For n = 0 To Poleobjs.Length - 1
                                            If LayerObjectClass.IsFullContain(Poleobjs(n), gr) Then
                                                Exit For
                                            End If
                                            Dim intersectpoint As New Collection
                                            ' For each pole outline the piece crosses, LineArea
                                            ' collects four values that CalcDistance turns into
                                            ' the length inside that outline, and these lengths
                                            ' are summed.
                                            If ComponentMath.LineArea(gr, Poleobjs(n), intersectpoint) Then
                                                insidepolearea += MathClass.CalcDistance(intersectpoint.Item(1), intersectpoint.Item(2), intersectpoint.Item(3), intersectpoint.Item(4))
                                            End If
                                        Next
                                        If n < Poleobjs.Length Then '全在内部
                                            Continue For
                                        End If
                                    End If
                                    girderl_Cut = gr.CalcLen()  '跨柱的长度                  
                                    ' Only a positive remainder counts: a piece 1000 long with 300
                                    ' inside other poles gives 700, while 300 inside out of 300
                                    ' adds nothing. Because girderl_Cut is Integer, the Double
                                    ' difference is rounded on assignment.
                                    If girderl_Cut - insidepolearea > 0 Then
                                        girderl_Cut = girderl_Cut - insidepolearea '扣除被其他柱剪切掉的部分
                                        Dim sbeg As PointDouble = New PointDouble
                                        Dim send As PointDouble
                                        gr.GetBegEndPoint(sbeg, send)
                                        Dim secwidth As Integer = 0
                                        GetGriderHeight(PubModule.m_doc, Pole, secwidth, , PubModule.m_app)
                                        Dim listPoleGeo As New Collection '被剪构件信息
                                        listPoleGeo.Add(Pole)
                                        listPoleGeo.Add(polecen)
                                        listPoleGeo.Add(pole180)
                                        listPoleGeo.Add(UDPole)
                                        listPoleGeo.Add(maxHeightPole)
                                        listPoleGeo.Add(secwidth)
                                        listPoleGeo.Add(girderarea)

                                        '对面积的处理，如果不是同一高度，扣除体积，如果是同一高度，扣除面积
                                        If Not Math.Abs(girderHeight - poleheight) = 0 Then '与父梁同底的梁
                                            ' When the girder height differs from poleheight, the
                                            ' remaining length is summed into relater. Only when
                                            ' they are equal is length times poleheight added to
                                            ' crossGirderArea, and both branches record the pole
                                            ' id.
                                            relater += girderl_Cut '柱的长度
                                            ' col3DCheckId is keyed by the id string, and
                                            ' Collection.Add throws on a duplicate key. Checking
                                            ' Contains first keeps a pole crossed by several
                                            ' pieces recorded just once.
                                            If Not col3DCheckId.Contains(Pole.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(Pole.Id.IntegerValue, Pole.Id.IntegerValue.ToString())
                                            End If
                                        Else
                                            crossGirderArea = crossGirderArea + girderl_Cut * poleheight
                                            If Not col3DCheckId.Contains(Pole.Id.IntegerValue.ToString) Then
                                                col3DCheckId.Add(Pole.Id.IntegerValue, Pole.Id.IntegerValue.ToString())
                                            End If
                                        End If
                                        colGirderSolidElem.Add(Pole)
                                    End If


                                Next
                            End If
                        End If
                    End If

                End If
            Next

        End If

    End Sub
#End Region
#Region "获取大于自己的梁的长度"
    ''' <summary>
    ''' 获取大于自己的梁的长度
    ''' </summary>
    ''' <param name="crossGirderParam"></param>
    ''' <param name="curAreaGraphy"></param>
    ''' <param name="curGirder"></param>
    ''' <param name="bigger"></param>
    ''' <param name="IsEqual"></param>
    ''' <param name="count"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsHaveBiggerGirder(crossGirderParam As Collection, curAreaGraphy As GraphicsBlock, curGirder As Autodesk.Revit.DB.Element, ByRef bigger As Autodesk.Revit.DB.Element, ByRef IsEqual As Boolean, ByRef count As Double) As Boolean
        ' crossGirderParam is read by position, so callers must build it in exactly this order.
        ' Item 1 is the cutting element, items 2 and 3 the start and end points, items 4 and 5 the
        ' two elevation values, item 6 the current height and item 7 the area graphic.
        If crossGirderParam Is Nothing OrElse crossGirderParam.Count = 0 Then Return False
        Dim SecGirderObj As Autodesk.Revit.DB.Element = crossGirderParam.Item(1) '剪梁 第一个是剪跨梁的构件本身，第二个部分，是所有被剪掉的部分
        Dim girderbeg As PointDouble = CType(crossGirderParam.Item(2), PointDouble) '起点
        Dim girderend As PointDouble = CType(crossGirderParam.Item(3), PointDouble) '
        Dim curAreaMaxHeigh As Integer = crossGirderParam.Item(4)
        Dim curAreaMaxudHeight As Integer = crossGirderParam.Item(5)
        Dim curGirderHeight As Integer = crossGirderParam.Item(6)
        Dim curAreaObj As GraphicsBlock = crossGirderParam.Item(7)
        ' With fewer than two entries in colGirder there is no other girder to compare, so the
        ' result is False and count, bigger and IsEqual are left untouched.
        If colGirder Is Nothing OrElse colGirder.Count = 0 OrElse colGirder.Count = 1 Then
            Return False
        End If
        ' count starts at 1 for the current girder and rises by one for each equal-height main
        ' girder meeting it at the checked end; two such girders give 3. IsEqual is only ever set
        ' to True here, so the caller supplies its starting value.
        count = 1
        '获取集合中标高与当前梁同高且比当前梁高的多段梁，判断多段梁是否有相交点
        Dim nowJ As New Judgement
        For Each curNowGirder As Autodesk.Revit.DB.Element In colGirder
            ' A candidate must not be the current or cutting girder, and must be a main girder. It
            ' must also overlap the area's elevation range, be at least as high as the current
            ' girder and overlap the area graphic.
            If curNowGirder.Id = curGirder.Id OrElse curNowGirder.Id = SecGirderObj.Id Then Continue For
            If Not nowJ.IsMainGirder(PubModule.m_doc, curNowGirder) Then Continue For

            Dim maxHeight As Integer = 0
            Dim maxudHeight As Integer = 0
            GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, curNowGirder, maxudHeight, maxHeight)

            If Not IsCross(curAreaMaxHeigh, curAreaMaxudHeight, maxHeight, maxudHeight, Nothing) Then Continue For

            Dim curGirderHig As Integer = 0
            Dim WidthwithLeft As Integer = 0
            GetGriderHeight(PubModule.m_doc, curNowGirder, curGirderHig, WidthwithLeft, PubModule.m_app) '获取当前梁高度

            If curGirderHig < curGirderHeight Then Continue For
            If Not OverlayClass.IsOverGraphy(ConstructGirderAreaObj(curNowGirder), curAreaObj) Then Continue For '判断范围区域是否与梁相交
            Dim curNowGirderGraphy As GraphicsBlock = GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, curNowGirder)
            If curNowGirderGraphy Is Nothing Then Continue For
            Dim sbeg As PointDouble = New PointDouble
            Dim send As PointDouble = New PointDouble
            curNowGirderGraphy.GetBegEndPoint(sbeg, send) '获取同层更大的梁的起点终点
            ' Only one end is examined per candidate: the start point if it is visible in
            ' curAreaGraphy, otherwise the end point. When the start is visible, a candidate
            ' meeting only the end is not matched.
            If LayerObjectClass.IsVisible(curAreaGraphy, girderbeg) Then
                If ComponentMath.IsSamePoint(sbeg, girderbeg) OrElse ComponentMath.IsSamePoint(send, girderbeg) Then
                    ' The first strictly taller girder found ends the search with True and is
                    ' returned through bigger, so any later equal-height girders are not counted.
                    If curGirderHig > curGirderHeight Then
                        bigger = curNowGirder
                        Return True
                    Else
                        count += 1
                        IsEqual = True
                    End If
                End If
            ElseIf LayerObjectClass.IsVisible(curAreaGraphy, girderend) Then
                If ComponentMath.IsSamePoint(sbeg, girderend) OrElse ComponentMath.IsSamePoint(send, girderend) Then
                    If curGirderHig > curGirderHeight Then
                        bigger = curNowGirder
                        Return True
                    Else
                        count += 1
                        IsEqual = True
                    End If
                End If
            End If
        Next
        ' Reaching here means no taller girder shares the checked endpoint, while count and
        ' IsEqual still report any equal-height ones found.
        Return False

    End Function
#End Region
End Class
