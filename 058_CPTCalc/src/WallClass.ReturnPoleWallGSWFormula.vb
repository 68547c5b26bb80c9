' Turns wall-related component data into quantity text and plan areas for a wall.
' ReturnPoleWallGSWFormula groups PoleWallGswInfo entries that have matching heights, adds their
' net heights to a ByRef total and builds a readable formula string. test2 chooses, from the
' overlay objects under a point, one object by class-name priority. GetLevelAreaGraphy collects
' plan areas with top and bottom heights for girders, floors and openings that cross the wall
' vertically and overlap a given area. These methods share the partial class's m_doc and m_app
' state, but none of them calls another here.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Func.FuncClass
Imports ComponentLib
Imports CptLib
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib
Imports Graphy
Imports RevitLib
Imports RevitGeometryLib
Imports CadLib
Imports Graphy2DLib
Imports Autodesk.Revit.ApplicationServices

Partial Public Class WallClass
    Inherits BaoWenDecorateBase


#Region "计算砼楼柱脚手架工程中墙柱脚手架费用"
    ''' <summary>
    ''' Builds a formula string and adds to result and listCurve for each kept entry. result is
    ''' never reset, so the caller's starting value is kept and added to. listCurve must already
    ''' exist.
    ''' </summary>
    Private Function ReturnPoleWallGSWFormula(ByVal colPoleInfo As Collection, ByRef result As Double, ByRef listCurve As List(Of Curve)) As String
        ' When the input is empty, the method returns "无" and leaves result and listCurve
        ' untouched.
        If colPoleInfo Is Nothing OrElse colPoleInfo.Count = 0 Then
            Return "无"
        Else
            Dim text As String = ""
            ' Holds the 1-based indexes, as string keys, of entries already merged into an earlier
            ' group. These entries are skipped when the outer loop reaches them.
            Dim colNotNum As New Collection
            For i As Integer = 1 To colPoleInfo.Count
                If colNotNum.Contains(CStr(i)) = False Then
                    '相同明细
                    Dim num As Integer = 1
                    '构件的各值
                    Dim pheight As Double = CType(colPoleInfo.Item(i), PoleWallGswInfo).height
                    Dim girderHeight As Double = CType(colPoleInfo.Item(i), PoleWallGswInfo).girderHeight
                    Dim boardHeight As Double = CType(colPoleInfo.Item(i), PoleWallGswInfo).boardHeight
                    Dim qWallHeight As Double = CType(colPoleInfo.Item(i), PoleWallGswInfo).qWallHeight
                    Dim tWallHeight As Double = CType(colPoleInfo.Item(i), PoleWallGswInfo).tWallHeight
                    Dim MCDHeight As Double = CType(colPoleInfo.Item(i), PoleWallGswInfo).MCDHeight
                    Dim icur As Curve = CType(colPoleInfo.Item(i), PoleWallGswInfo).curve
                    ' This filter subtracts every deduction except tWallHeight. Entries at or
                    ' below the 0.0001 net height are skipped here, are never added to colNotNum
                    ' and contribute no curve.
                    If pheight - girderHeight - boardHeight - MCDHeight - qWallHeight < 0.0001 Then Continue For
                    listCurve.Add(icur)
                    ' Only later entries are scanned. Any entry that matches an earlier one is
                    ' already keyed in colNotNum.
                    For j As Integer = i + 1 To colPoleInfo.Count
                        If colNotNum.Contains(CStr(j)) = False Then
                            '相同明细的各值
                            Dim pheight2 As Double = CType(colPoleInfo.Item(j), PoleWallGswInfo).height
                            Dim girderHeight2 As Double = CType(colPoleInfo.Item(j), PoleWallGswInfo).girderHeight
                            Dim boardHeight2 As Double = CType(colPoleInfo.Item(j), PoleWallGswInfo).boardHeight
                            Dim MCDHeight2 As Double = CType(colPoleInfo.Item(j), PoleWallGswInfo).MCDHeight
                            Dim qWallHeight2 As Double = CType(colPoleInfo.Item(j), PoleWallGswInfo).qWallHeight
                            Dim tWallHeight2 As Double = CType(colPoleInfo.Item(j), PoleWallGswInfo).tWallHeight
                            Dim icur2 As Curve = CType(colPoleInfo.Item(j), PoleWallGswInfo).curve
                            ' This Continue For is inside the j loop, so it moves on to the next
                            ' candidate and not the next i.
                            If pheight2 - girderHeight2 - boardHeight2 - MCDHeight2 - qWallHeight2 < 0.0001 Then Continue For
                            ' A duplicate needs all six heights within PRECISION of the current
                            ' entry. The curve is not compared, so walls at different locations
                            ' with equal heights merge into one line of the formula.
                            If Math.Abs(pheight2 - pheight) < PRECISION _
                                AndAlso Math.Abs(girderHeight2 - girderHeight) < PRECISION _
                                AndAlso Math.Abs(boardHeight2 - boardHeight) < PRECISION _
                                AndAlso Math.Abs(MCDHeight2 - MCDHeight) < PRECISION _
                                AndAlso Math.Abs(qWallHeight2 - qWallHeight) < PRECISION _
                                AndAlso Math.Abs(tWallHeight2 - tWallHeight) < PRECISION Then
                                num += 1
                                ' The key is the index string. Because j is added only when it is
                                ' absent, Collection.Add never sees a duplicate key.
                                colNotNum.Add(j, CStr(j), Nothing, Nothing)
                                listCurve.Add(icur2)
                            End If
                        End If
                    Next
                    ' A single entry gets no ",共n" suffix. A group gets the same text with its
                    ' count appended, and its net height is multiplied by num.
                    If num = 1 Then
                        ' A zero wall height adds neither text nor quantity, although its curves
                        ' are already in listCurve.
                        If pheight <> 0 Then
                            ' The sum is compared to zero exactly, so deductions that are tiny but
                            ' non-zero take the longer deduction branch.
                            If girderHeight + boardHeight + MCDHeight + qWallHeight + tWallHeight = 0 Then  '没有大梁 连梁 板 电梯井
                                text = text & "墙高" & CTDbl(pheight / 1000.0) & "m,"
                                result = result + pheight
                            Else
                                ' This net height subtracts tWallHeight as well. An entry that
                                ' passed the earlier filter can still add nothing here while its
                                ' curve stays in listCurve.
                                If pheight - (girderHeight + boardHeight + MCDHeight + qWallHeight + tWallHeight) > 0 Then
                                    ' Each height is divided by 1000, formatted by CTDbl and
                                    ' labelled "m". The raw, unconverted values go into result.
                                    text = text & "墙高" & CTDbl(pheight / 1000.0) & "m 扣大梁" & CTDbl(girderHeight / 1000.0) & "m 连梁" & CTDbl(boardHeight / 1000.0) & "m 团墙" & CTDbl(tWallHeight / 1000.0) & "m 气楼" & CTDbl(qWallHeight / 1000.0) & "m 楼板" & CTDbl(MCDHeight / 1000.0) & "m,"
                                    result = result + (pheight - girderHeight - boardHeight - qWallHeight - tWallHeight - MCDHeight)
                                End If
                            End If
                        End If
                    Else
                        If pheight <> 0 Then
                            If girderHeight + boardHeight + MCDHeight + qWallHeight + tWallHeight = 0 Then  '没有大梁 连梁 板
                                text = text & "墙高" & CTDbl(pheight / 1000.0) & "m,共" & num.ToString() & ","
                                result = result + pheight * num
                            Else
                                If pheight - (girderHeight + boardHeight + MCDHeight + qWallHeight + tWallHeight) > 0 Then
                                    text = text & "墙高" & CTDbl(pheight / 1000.0) & "m 扣大梁" & CTDbl(girderHeight / 1000.0) & "m 连梁" & CTDbl(boardHeight / 1000.0) & "m 团墙" & CTDbl(tWallHeight / 1000.0) & "m 气楼" & CTDbl(qWallHeight / 1000.0) & "m 楼板" & CTDbl(MCDHeight / 1000.0) & "m,共" & num.ToString() & ","
                                    ' Example: two entries with height 3000 and girder 600, all
                                    ' other deductions 0, give num = 2. The text gets "墙高3m
                                    ' 扣大梁0.6m … 共2," and result grows by (3000 − 600) × 2 = 4800,
                                    ' assuming CTDbl prints 3 and 0.6.
                                    result = result + (pheight - girderHeight - boardHeight - qWallHeight - tWallHeight - MCDHeight) * num
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' Every appended segment ends with ",", so only the last comma is removed before
            ' returning.
            If text IsNot Nothing AndAlso text.Length > 0 Then
                If text.Substring(text.Length - 1) = "," Then
                    text = text.Substring(0, text.Length - 1)
                End If
            Else
                ' When all entries were filtered out, the method returns "无", the same marker used
                ' for empty input.
                text = "无"
            End If
            Return text
        End If
    End Function

    ''' <summary>
    ''' Scans ObjParam for objects under pt and writes the chosen one to reOverObj. If nothing
    ''' matches, reOverObj keeps whatever the caller passed in.
    ''' </summary>
    Private Sub test2(ByVal pt As PointDouble, ByVal colClassname1 As Collection, ByVal colClassname2 As Collection, ByVal colClassname3 As Collection, ByVal ObjParam As Collection, ByRef reOverObj As OverObjClass)

        ' Empty or missing parameters leave reOverObj unchanged.
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then Exit Sub
        '优先级顺序为  第一优先 colClassname1((大梁)) 第二优先 colClasname2((楼板、连梁)) 第三优先 colClassname3(其他构件)
        For i As Integer = 1 To ObjParam.Count
            Dim overObj As OverObjClass
            '暂时不判断是否在扣除的附属物上
            overObj = ObjParam.Item(i)
            ' An object counts when pt is visible on it or lies on its path. Attached deductions
            ' are not checked.
            If LayerObjectClass.IsVisible(overObj.obj, pt) OrElse OverlayClass.IsOnObjPath(overObj.obj, pt) Then
                ' The class name is read from the Revit element whose id is stored on the overlay
                ' object. An empty name makes the object be ignored.
                Dim classname As String = RevitDBOClass.GetProperValue(m_doc.GetElement(New ElementId(overObj.id)), m_doc, "ClassName")
                If classname.Length > 0 Then
                    ' A first-priority match ends the scan at once, so the earliest such object in
                    ' ObjParam order wins.
                    If colClassname1 IsNot Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(classname) Then
                        reOverObj = overObj
                        Exit Sub
                    End If
                    ' All three branches make the same assignment. Among objects that are not
                    ' first priority, a later object in ObjParam order replaces an earlier one.
                    If colClassname2 IsNot Nothing AndAlso colClassname2.Count > 0 AndAlso colClassname2.Contains(classname) Then
                        reOverObj = overObj
                    ElseIf colClassname3 IsNot Nothing AndAlso colClassname3.Count > 0 AndAlso colClassname3.Contains(classname) Then
                        reOverObj = overObj
                    Else
                        reOverObj = overObj
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns a Collection of LevelAreaGraphy items, each with an area outline, up and down
    ''' heights and the source element. Every item both crosses the wall's absolute height range and
    ''' overlaps areaGraphy.
    ''' </summary>
    Private Overloads Function GetLevelAreaGraphy(ByVal wall As Element, ByVal isContainVerticalGirder As Boolean, ByVal xs As Double, ByVal areaGraphy As GraphicsBlock, ByVal colCrossGirder As Collection, ByVal colCrossFloor As Collection, ByVal colCrossMCD As Collection) As Collection
        Dim colreault As New Collection
        ' When there are no girders, floors or openings, the method returns an empty collection
        ' before any wall geometry is read.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0) Then Return colreault
        Dim uheight As Double = 0
        Dim dheight As Double = 0
        ' uheight and dheight become the wall's absolute top and bottom. Each later IsCross test
        ' compares against this range.
        GetWallAbsoluteUDHeight(wall.Document, wall, uheight, dheight)
        Dim midlineObj As GraphicsBlock = BaseGraphy.GetWallMidlineObj(wall)
        '取墙的多边形对象，用于判断组件是否在墙上
        Dim wallGraphy As GraphicsBlock = BaseGraphy.GetWallGraphy(wall)
        ' The wall thickness comes from the type. When that gives 0, the method falls back to
        ' Wall.Width converted from feet (× 304.8), for example 0.656 ft → about 200.
        Dim wallply As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wall)
        If wallply = 0 Then
            wallply = CType(wall, Wall).Width * 304.8
        End If

        ' Without a midline or outline, no parallel or overlap test is possible, so the method
        ' returns an empty result.
        If midlineObj Is Nothing OrElse wallGraphy Is Nothing Then Return colreault
        Dim isTypeTWall As Boolean = IsTWall(wall)

        '构造第一层判断过程
        '1 大梁不摸板 取大梁切割轮廓线
        Dim girderClass As New GriderClass
        ' Girders are kept only when their factor is 1, their height span fits the model height,
        ' they cross the wall, and they pass the parallel and area-overlap tests.
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each giderElement As Element In colCrossGirder
                Dim gupheight As Integer = 0
                Dim gdownheight As Integer = 0
                Dim gObj As GraphicsBlock = GriderClass.GetGirderLine(giderElement)
                ' The girder line is extended relative to the other crossing girders before any
                ' test. A girder that cannot be located is skipped.
                gObj = girderClass.GetExtendGirderLocation(gObj, giderElement, colCrossGirder)
                If gObj Is Nothing Then Continue For
                Dim girderXs As Double = GriderClass.GetGirderXS(gObj, giderElement)
                ' Only girders whose GetGirderXS factor equals 1, within 1e-7, are used.
                If Math.Abs(girderXs - 1) >= 0.0000001 Then Continue For
                GetQFAbsoluteUDHeight(m_doc, m_app, giderElement, gdownheight, gupheight)
                Dim gModelHeight As Double = 0
                GetGriderHeight(m_doc, giderElement, gModelHeight)
                ' The absolute span from GetQFAbsoluteUDHeight (down first, then up) must not
                ' exceed the height from GetGriderHeight. Otherwise the girder is skipped.
                If gupheight - gdownheight > gModelHeight Then
                    Continue For
                End If
                ' The girder's vertical range must overlap the wall's range.
                If Not BaseGraphy.IsCross(uheight, dheight, gupheight, gdownheight) Then Continue For
                '墙下端要低于大梁的绝对底标高
                If isTypeTWall Then
                    If TypeOf (gObj) Is PolyLineBlock Then      '取梁的中心线
                        If Not LayerObjectClass.IsParallelObj(midlineObj, gObj) Then Continue For
                        '取梁宽
                        Dim gwidth As Double = 0
                        GetGriderHeight(m_doc, giderElement, Nothing, gwidth)
                        ' For a wall of the IsTWall type, a parallel girder that IsAnGirder
                        ' accepts for this thickness and width is dropped when the wall bottom is
                        ' below the girder bottom.
                        If IsAnGirder(midlineObj, wallply, gObj, gwidth) AndAlso dheight < gdownheight Then Continue For
                    End If
                Else
                    '取墙的中心线 不和大梁平行 不是计算垂直连接梁的条件下不处理
                    If TypeOf (gObj) Is PolyLineBlock AndAlso Not isContainVerticalGirder AndAlso Not LayerObjectClass.IsParallelObj(midlineObj, gObj) Then Continue For
                End If
                Dim upheight As Integer = 0
                Dim downheight As Integer = 0
                ' The second value returned by this GetGriderHeight overload, halved, is the
                ' offset used to widen the girder line into an area. The stored heights still come
                ' from GetQFAbsoluteUDHeight.
                GetGriderHeight(m_doc, giderElement, downheight, upheight, PubModule.m_app)
                Dim areaObj As GraphicsBlock = BaseGraphy.GetAreaObj(gObj, upheight / 2.0)
                If areaObj Is Nothing Then Continue For
                ' Girder areas that do not overlap areaGraphy are skipped.
                If OverlayClass.IsOverGraphy1(areaGraphy, areaObj) = False Then Continue For
                Dim alparam As New LevelAreaGraphy
                alparam.areaGraphy = areaObj
                alparam.upheight = gupheight
                alparam.downheight = gdownheight
                alparam.elem = giderElement
                colreault.Add(alparam)
            Next
        End If

        '2最内层包含的部位东西有 孔洞 梁 墙 板
        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each fElement As Element In colCrossFloor
                ' Family-instance floors keep a factor of 1. Other floors get their factor from
                ' BoardClass.GetBoardXS.
                Dim boardxs As Double = 1
                If Not TypeOf (fElement) Is FamilyInstance Then
                    boardxs = BoardClass.GetBoardXS(fElement.Document, PubModule.m_app, fElement)
                End If
                ' Together with the next check, this keeps a floor only when both xs and its own
                ' factor equal 1, within the stated tolerances.
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(boardxs - 1) < 0.0000001 Then Continue For
                Dim fupheight As Integer = 0
                Dim fdownheight As Integer = 0
                '板
                '墙下端要低于大梁的绝对底标高
                If Math.Abs(boardxs - 1) < 0.0000001 Then
                    ' The floor's absolute top and bottom are stored as Integers.
                    GetBoardAbsoluteUDHeight(m_doc, fElement, fupheight, fdownheight)
                    Dim hcModelHeight As Double = fupheight - fdownheight
                    ' When the modelled span is thicker than the type's board thickness, the floor
                    ' is skipped.
                    If hcModelHeight > MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, fElement) Then
                        Continue For
                    End If
                    If Not BaseGraphy.IsCross(uheight, dheight, fupheight, fdownheight) Then Continue For
                    ' The floor contributes its bottom outline, with its absolute heights, when it
                    ' crosses the wall and overlaps areaGraphy.
                    Dim areaObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(fElement)
                    If areaObj Is Nothing Then Continue For
                    If OverlayClass.IsOverGraphy1(areaGraphy, areaObj) = False Then Continue For
                    Dim alparam As New LevelAreaGraphy
                    alparam.areaGraphy = areaObj
                    alparam.upheight = fupheight
                    alparam.downheight = fdownheight
                    alparam.elem = fElement
                    colreault.Add(alparam)
                    '去掉楼板上所有孔洞
                    Dim colSubObj As Collection = girderClass.GetHoleObj(PubModule.m_doc, PubModule.m_app, fElement)
                    If colSubObj IsNot Nothing AndAlso colSubObj.Count > 0 Then
                        For Each iObj As GraphicsBlock In colSubObj
                            If OverlayClass.IsOverGraphy1(areaGraphy, iObj) Then
                                Dim pl As New LevelAreaGraphy
                                pl.areaGraphy = iObj
                                pl.upheight = fupheight
                                pl.downheight = fdownheight
                                pl.elem = fElement
                            End If
                        Next
                    End If
                End If
            Next
        End If

        '3最内层包含的部位东西有 孔洞 梁 墙 板
        If Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count > 0 Then
            For Each mElement As Element In colCrossMCD
                '墙厚度
                Dim hostWallPly As Integer = 0
                Dim borElem As Element = Nothing
                ' Openings and hosted family instances are measured against their host. Any other
                ' element type, or one with no host, is skipped.
                If TypeOf (mElement) Is FamilyInstance Then
                    borElem = CType(mElement, FamilyInstance).Host
                ElseIf TypeOf (mElement) Is Opening Then
                    borElem = CType(mElement, Opening).Host
                End If
                If borElem Is Nothing Then Continue For
                ' The host's type thickness is later halved to widen each opening's location into
                ' an area.
                hostWallPly = MemoryProperDataClass.GetWallPlyByType(m_doc, borElem)
                Dim muheight As Double = 0
                Dim mdheight As Double = 0
                '点洞
                '墙下端要低于大梁的绝对底标高
                GetMCDRealUDHeight(m_doc, mElement, muheight, mdheight)

                ' Here the opening's range is passed first and the wall's range second, the
                ' reverse of the girder and floor calls.
                If Not BaseGraphy.IsCross(muheight, mdheight, uheight, dheight) Then Continue For

                ' Elements of class "穿墙线孔" can yield several line pieces. Each piece carries its
                ' own up and down heights rather than the element's.
                If MemoryProperDataClass.GetComponentClassName(mElement, mElement.Document, "ClassName") = "穿墙线孔" Then
                    Dim lineCol As Collection = BaseGraphy.ConstructMLCLocation(m_doc, mElement)
                    For Each ilineObj As Object In lineCol
                        Dim ilineG As LevelLineGraphy = CType(ilineObj, LevelLineGraphy)
                        ' Each line is widened by half the host thickness. Pieces that fail to
                        ' build or that miss areaGraphy are skipped one by one.
                        Dim areaObj As GraphicsBlock = BaseGraphy.GetAreaObj(ilineG.lineGraphy, hostWallPly / 2.0)
                        If areaObj Is Nothing Then Continue For
                        If OverlayClass.IsOverGraphy1(areaGraphy, areaObj) = False Then Continue For
                        Dim ilevelApram As New LevelAreaGraphy
                        ilevelApram.areaGraphy = areaObj
                        ilevelApram.upheight = ilineG.upheight
                        ilevelApram.downheight = ilineG.downheight
                        ilevelApram.elem = mElement
                        colreault.Add(ilevelApram)
                    Next
                Else
                    ' Opening elements use the hole outline. Other hosted elements use the door or
                    ' window outline.
                    Dim holeObj As GraphicsBlock = Nothing
                    If TypeOf (mElement) Is Opening Then
                        holeObj = BaseGraphy.ConstructHoleLocation(m_doc, mElement)
                    Else
                        holeObj = BaseGraphy.ConstructDoorWindowLocation(m_doc, mElement)
                    End If
                    If Not holeObj Is Nothing Then
                        Dim areaObj As GraphicsBlock = BaseGraphy.GetAreaObj(holeObj, hostWallPly / 2.0)
                        If areaObj Is Nothing Then Continue For
                        If OverlayClass.IsOverGraphy1(areaGraphy, areaObj) = False Then Continue For
                        Dim ilevelApram As New LevelAreaGraphy
                        ilevelApram.areaGraphy = areaObj
                        ' These entries use the heights from GetMCDRealUDHeight, the same range
                        ' tested by IsCross above.
                        ilevelApram.upheight = muheight
                        ilevelApram.downheight = mdheight
                        ilevelApram.elem = mElement
                        colreault.Add(ilevelApram)
                    End If
                End If

            Next
        End If

        ' Items are returned in order: girders first, then floors, then openings.
        Return colreault
    End Function

#End Region
End Class
