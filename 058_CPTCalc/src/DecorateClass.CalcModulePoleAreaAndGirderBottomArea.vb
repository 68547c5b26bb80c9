' Adds up formwork area where columns and other girders meet a girder, using plan area objects and
' integer elevation ranges. CalcModulePoleArea takes columns whose height range crosses the
' girder's. It intersects their area objects with each girder side line to add side strips (length
' times shared height) to poleArea. It also adds top or bottom pieces from the girder's overlap
' with CurGraphy to poleArea or BottompoleArea. GetGirderBottomArea overlays a moved and widened
' copy of the girder calculation line with the slab outline and returns the total overlap area. It
' splits the parts covered by columns or other girders into poleArea and girderArea; in both
' methods only one fixed list of six column type names counts toward poleArea.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI.Selection
Imports System.Math
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.ApplicationServices
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib.ExtendBlockClass
Imports CadLib.CadCore
Imports CptLib.DealRoomKQZ
Imports Autodesk.Revit
Imports CadLib
Imports CptLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 计算墙模梁柱模板面积
    ''' </summary>
    ''' <param name="curEle"></param>
    ''' <param name="elem"></param>
    ''' <param name="girderSideLine1"></param>
    ''' <param name="girderSideLine2"></param>
    ''' <param name="isAddBottom"></param>
    ''' <param name="isAddTop"></param>
    ''' <param name="colCrossKQZ"></param>
    ''' <param name="poleArea"></param>
    ''' <param name="BottompoleArea"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub CalcModulePoleArea(ByVal curEle As Autodesk.Revit.DB.Element, ByVal elem As Autodesk.Revit.DB.Element,
                                   ByVal girderSideLine1 As GraphicsBlock, ByVal girderSideLine2 As GraphicsBlock,
                                   ByVal isAddBottom As Boolean, ByVal isAddTop As Boolean,
                                   ByVal colCrossKQZ As Collection,
                                   ByRef poleArea As Double, ByRef BottompoleArea As Double)
        ' With no crossing columns nothing is added. poleArea and BottompoleArea are only ever
        ' increased with +=, so the caller must set their starting values.
        If colCrossKQZ IsNot Nothing AndAlso colCrossKQZ.Count <> 0 Then
            ' As both methods here use GetQFAbsoluteUDHeight, its fourth argument receives the
            ' lower height and its fifth the upper, so girBotZDHig gets the girder's lower value
            ' and girTopZDHig its upper one.
            Dim girTopZDHig As Integer = 0
            Dim girBotZDHig As Integer = 0
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, elem, girBotZDHig, girTopZDHig)

            Dim girderAbsoluteTopHeight As Double = 0
            Dim girderAbsoluteBottomHeight As Double = 0
            ' girderAbsoluteTopHeight is the ceiling that comStopHig is clamped to further down.
            ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, elem, girderAbsoluteTopHeight, girderAbsoluteBottomHeight, PubModule.m_app)
            Dim borAbsoluteTopHeight As Double = 0
            Dim borAbsoluteBottomHeight As Double = 0
            ' The upper girder height read above is replaced right after this call by the midpoint
            ' of curEle's top and bottom, stored as Integer with round-half-to-even. For example,
            ' top 3000 and bottom 2881 give 2940.5, stored as 2940. Every later test in this
            ' method that uses girTopZDHig works with that midpoint.
            ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, curEle, borAbsoluteTopHeight, borAbsoluteBottomHeight)
            '板顶标高
            girTopZDHig = (borAbsoluteTopHeight + borAbsoluteBottomHeight) / 2
            ' girderObj1 is the girder's area object. It is overlaid with CurGraphy, not with the
            ' side lines.
            Dim girderObj1 As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elem)
            '周长图元集合
            Dim colOverLayGraphy1() As GraphicsBlock = Nothing
            ' colOverLayGraphy1 holds the pieces common to CurGraphy and the girder area. It is
            ' read only in the top/bottom pass at the end, and only when at least one column spans
            ' the girder's lower height.
            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, girderObj1, colOverLayGraphy1)
            '只考虑立模高度的部分的周长集合
            Dim colCurOver1 As New Collection
            '立模高度侧面、项面图元集合
            Dim colOverlayPole() As GraphicsBlock = Nothing
            '构件顶面、底面集合
            Dim colConPoleTopBot As New Collection
            '构件与梁第一侧面相交的集合
            Dim colConPoleSide As New Collection
            '构件与梁第二侧面相交的集合
            Dim colConPoleSide2 As New Collection
            Dim elePole As Autodesk.Revit.DB.Element
            If colCrossKQZ IsNot Nothing AndAlso colCrossKQZ.Count > 0 Then
                ' Each item is converted to Element as it is read, so an item of another type
                ' throws InvalidCastException.
                For Each elePole In colCrossKQZ
                    Dim poleTopZDHig As Integer = 0
                    Dim poleBotZDHig As Integer = 0
                    ' Column heights come back as Integer and are compared with the girder's
                    ' Integer heights in IsCross and in the tolerance test below.
                    ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, elePole, poleTopZDHig, poleBotZDHig)
                    Dim comStopHig As Double = 0
                    '返回的两个图元在高度上有交集，并且穿入dBeamTopELev、dBeamheight的厚度。
                    If BaseGraphy.IsCross(poleTopZDHig, poleBotZDHig, girTopZDHig, girBotZDHig, comStopHig) Then
                        '如果构件的顶标高大于立模的顶标高，那么取模板的顶标高
                        If comStopHig > girderAbsoluteTopHeight Then
                            ' Example: comStopHig 3200 with girderAbsoluteTopHeight 3000 becomes
                            ' 3000; values at or below the top are left as they are.
                            comStopHig = girderAbsoluteTopHeight
                        End If

                        '返回图元的面图元
                        Dim objCom As GraphicsBlock = Nothing
                        ' A column without an area object adds no side pieces and no top/bottom
                        ' piece.
                        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, elePole, objCom)
                        '如果柱子包括在墙上，则在GetComponentAreaGraphy取到的图元是空，对于这种情况不考虑。
                        If objCom IsNot Nothing Then
                            '求得梁面图元和柱子面图元的交集，添加数组colOverlayPole中
                            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderSideLine1, objCom, colOverlayPole)
                            ' Each overlap piece keeps the column's full height range and the
                            ' column element, so the ordering and IsCross steps later can work out
                            ' the shared height per piece.
                            If colOverlayPole IsNot Nothing Then
                                For Each line As GraphicsBlock In colOverlayPole
                                    Dim body As New LevelLineGraphy
                                    body.lineGraphy = line
                                    body.upheight = poleTopZDHig
                                    body.downheight = poleBotZDHig
                                    body.elem = elePole
                                    colConPoleSide.Add(body)
                                Next
                            End If

                            ' The same column area object is now intersected with the second side
                            ' line, and its pieces are kept in colConPoleSide2.
                            GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderSideLine2, objCom, colOverlayPole)
                            If colOverlayPole IsNot Nothing Then
                                For Each line As GraphicsBlock In colOverlayPole
                                    Dim body As New LevelLineGraphy
                                    body.lineGraphy = line
                                    body.upheight = poleTopZDHig
                                    body.downheight = poleBotZDHig
                                    body.elem = elePole
                                    colConPoleSide2.Add(body)
                                Next
                            End If

                            '如果柱子的底标高小于等于梁底标高，并且柱子的顶标高大于等于梁底标高
                            If poleBotZDHig - girBotZDHig <= 0.00001 AndAlso girBotZDHig - poleTopZDHig <= 0.00001 Then
                                ' Reached when the column spans the girder's lower height within
                                ' 0.00001. Example: column 0 to 3000 and girder lower height 2400
                                ' give 0 - 2400 and 2400 - 3000, both at most 0.00001. The
                                ' column's whole area object is then queued for the top/bottom
                                ' pass.
                                Dim pObj As New OverObjClass
                                pObj.obj = objCom
                                pObj.id = elePole.Id.IntegerValue
                                pObj.upHeight = poleTopZDHig
                                pObj.downHeight = poleBotZDHig
                                pObj.priority = 5
                                colConPoleTopBot.Add(pObj)
                            End If
                        End If
                    End If
                Next
            End If
            ' OrderLineGraphysByElevation groups the side-1 pieces; each group is a Collection of
            ' LevelLineGraphy, and empty groups are skipped.
            Dim dic As Collection = OrderLineGraphysByElevation(colConPoleSide)
            If dic IsNot Nothing Then
                For Each obj As Collection In dic
                    If obj.Count = 0 Then Continue For
                    ' col is a flat list with four entries per piece, in the order line, upper
                    ' height, lower height, element id. Col2 is read back in the same four-entry
                    ' layout, which is why the loop steps by 4 and reads i to i + 3.
                    Dim col As New Collection
                    For Each de As LevelLineGraphy In obj
                        col.Add(de.lineGraphy)
                        col.Add(de.upheight)
                        col.Add(de.downheight)
                        col.Add(de.elem.Id.IntegerValue)
                    Next
                    Dim Col2 As Collection = Nothing
                    ' GetOrderObjParamByPole works the group against girderSideLine1 and returns
                    ' Col2; Nothing or an empty Col2 means the group adds nothing.
                    GetOrderObjParamByPole(girderSideLine1, col, Col2)
                    If Col2 IsNot Nothing AndAlso Col2.Count > 0 Then
                        '取到参数值
                        For i As Integer = 1 To Col2.Count Step 4
                            ' A DBNull or zero id has no element to look up, so that entry is
                            ' skipped.
                            If Not IsDBNull(Col2(i + 3)) AndAlso Col2(i + 3) <> 0 Then
                                ' The type name from the element's 类型 parameter decides below
                                ' whether this strip counts.
                                Dim poleClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(Col2(i + 3)))), PubModule.m_doc, "类型")
                                Dim dHight As Integer = 0
                                ' dHight is the integer height shared by the girder range and the
                                ' column range. Example: a 400 long side line with a 600 overlap
                                ' adds 240000.
                                If BaseGraphy.IsCross(girTopZDHig, girBotZDHig, CInt(Col2(i + 1)), CInt(Col2(i + 2)), dHight) Then
                                    ' The shared height is taken against girTopZDHig, which here
                                    ' is the slab midpoint, not the girder's upper height read at
                                    ' the start.
                                    Dim areaTemp As Double = CType(Col2(i), GraphicsBlock).CalcLen() * dHight
                                    '如果是圆柱，则不考虑。
                                    If poleClassName = "圆柱" OrElse poleClassName = "QUADRUPLE单肢柱" OrElse poleClassName = "T型柱" OrElse poleClassName = "TRIPLEy单肢柱" OrElse poleClassName = "L型柱" OrElse poleClassName = "TRIPLE单肢柱" Then
                                        ' Only the six type names in this list add their strip to
                                        ' poleArea; any other name adds nothing.
                                        poleArea += areaTemp
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If

            ' Same pass for the second girder side. Each side is kept in its own collection so it
            ' is ordered against its own side line.
            dic = OrderLineGraphysByElevation(colConPoleSide2)
            If dic IsNot Nothing Then
                For Each obj As Collection In dic
                    If obj.Count = 0 Then Continue For
                    Dim col As New Collection
                    For Each de As LevelLineGraphy In obj
                        col.Add(de.lineGraphy)
                        col.Add(de.upheight)
                        col.Add(de.downheight)
                        col.Add(de.elem.Id.IntegerValue)
                    Next
                    Dim Col2 As Collection = Nothing
                    ' Pieces are measured against girderSideLine2 here, but the strips still go to
                    ' poleArea, so both sides add to one sum.
                    GetOrderObjParamByPole(girderSideLine2, col, Col2)
                    If Col2 IsNot Nothing AndAlso Col2.Count > 0 Then
                        '取到参数值
                        For i As Integer = 1 To Col2.Count Step 4
                            If Not IsDBNull(Col2(i + 3)) AndAlso Col2(i + 3) <> 0 Then
                                Dim poleClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(Col2(i + 3)))), PubModule.m_doc, "类型")
                                Dim dHight As Integer = 0
                                If BaseGraphy.IsCross(girTopZDHig, girBotZDHig, CInt(Col2(i + 1)), CInt(Col2(i + 2)), dHight) Then
                                    Dim areaTemp As Double = CType(Col2(i), GraphicsBlock).CalcLen() * dHight
                                    '如果是圆柱，则不考虑。
                                    If poleClassName = "圆柱" OrElse poleClassName = "QUADRUPLE单肢柱" OrElse poleClassName = "T型柱" OrElse poleClassName = "TRIPLEy单肢柱" OrElse poleClassName = "L型柱" OrElse poleClassName = "TRIPLE单肢柱" Then
                                        poleArea += areaTemp
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If

            '计算立模高度
            If colConPoleTopBot.Count > 0 Then
                '求梁面图元和构件交集区域
                If colOverLayGraphy1 IsNot Nothing AndAlso colOverLayGraphy1.Count > 0 Then
                    ' Runs once per overlap piece; each piece is compared with all collected
                    ' columns that span the girder's lower height.
                    For Each objTemp As GraphicsBlock In colOverLayGraphy1
                        Dim o As New OverObjClass
                        o.obj = objTemp
                        ' The piece is tagged with curEle's id and the girder's height range, so
                        ' it can be compared with the collected column pieces.
                        o.id = curEle.Id.IntegerValue
                        ' upHeight is the slab midpoint computed at the start, so the top test
                        ' below compares against that midpoint.
                        o.upHeight = girTopZDHig
                        o.downHeight = girBotZDHig
                        ' col receives OverObjClass items; each item's id names the element whose
                        ' type decides whether its area counts.
                        Dim col As Collection = Nothing
                        '这里得到的顺序是从大到小，即从上到下
                        GetOverObjWithoutRepeat(o, colConPoleTopBot, col)
                        '--7、求构件集合和梁的所有交集，各个交集区域按标高从大到小排序。
                        '对于相同标高范围的，按照与限界从大到小的顺序，依次减去两个构件的面积。
                        '--8、如果交集按标高从大到小排序后，剩下的东西长度为0，那么放弃剩下的部分。
                        '--9、如果梁的截面宽度小于等于0，那么不考虑梁侧面模板面积，只考虑底面模板面积。
                        If col IsNot Nothing AndAlso col.Count > 0 Then
                            ' Each item's id is looked up again to get its type name, since only
                            ' the six listed column types count.
                            For iIndex As Integer = 1 To col.Count
                                Dim dBeamTopELev As OverObjClass = col.Item(iIndex)
                                Dim poleClassName1 As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(dBeamTopELev.id)), PubModule.m_doc, "类型")
                                ' isAddBottom and isAddTop are tested separately. One piece can
                                ' add to BottompoleArea and poleArea both when both flags are set.
                                If isAddBottom Then
                                    '如果不添加侧面，构件与梁底相交，考虑构件是圆柱的情况，
                                    If girBotZDHig > dBeamTopELev.downHeight AndAlso girBotZDHig < dBeamTopELev.upHeight OrElse Abs(girBotZDHig - dBeamTopELev.downHeight) < 0.00001 OrElse Abs(girBotZDHig - dBeamTopELev.upHeight) < 0.00001 Then
                                        '构件是圆柱
                                        If poleClassName1 = "圆柱" OrElse poleClassName1 = "QUADRUPLE单肢柱" OrElse poleClassName1 = "T型柱" OrElse poleClassName1 = "TRIPLEy单肢柱" OrElse poleClassName1 = "L型柱" OrElse poleClassName1 = "TRIPLE单肢柱" Then
                                            ' Example of the bottom test with a piece range of 0
                                            ' to 3000: a girder lower height of 2400 lies strictly
                                            ' inside and adds the piece's area. A lower height of
                                            ' 3000 matches the upper end within 0.00001 and also
                                            ' adds. 3100 adds nothing.
                                            BottompoleArea += dBeamTopELev.obj.CalcArea()
                                        End If
                                    End If
                                End If
                                If isAddTop Then
                                    ' Same grouping as the bottom test, against girTopZDHig:
                                    ' strictly inside the piece's height range, or equal to either
                                    ' end within 0.00001.
                                    If girTopZDHig > dBeamTopELev.downHeight AndAlso girTopZDHig < dBeamTopELev.upHeight OrElse Abs(girTopZDHig - dBeamTopELev.downHeight) < 0.00001 OrElse Abs(girTopZDHig - dBeamTopELev.upHeight) < 0.00001 Then
                                        If poleClassName1 = "圆柱" OrElse poleClassName1 = "QUADRUPLE单肢柱" OrElse poleClassName1 = "T型柱" OrElse poleClassName1 = "TRIPLEy单肢柱" OrElse poleClassName1 = "L型柱" OrElse poleClassName1 = "TRIPLE单肢柱" Then
                                            ' The top test adds to poleArea, the same total that
                                            ' holds the side strips, not to BottompoleArea.
                                            poleArea += dBeamTopELev.obj.CalcArea()
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        End If
    End Sub


    '5.采用投影的方法计算梁底面积
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Function GetGirderBottomArea(ByVal curGirder As Autodesk.Revit.DB.Element,
                                         ByVal girderCalcLine As GraphicsBlock, ByVal TPGraphy As GraphicsBlock,
                                         ByVal colCrossPole As Collection, ByVal colCrossGirder As Collection, ByRef poleArea As Double, ByRef girderArea As Double) As Double
        ' When TPGraphy or girderCalcLine is Nothing, 0 is returned before any height is read, and
        ' the ByRef totals stay unchanged.
        Dim girderArea1 As New GriderClass
        '如果梁附近没有楼板，则不计算底模面积
        If TPGraphy Is Nothing OrElse girderCalcLine Is Nothing Then Return 0

        '－－－－－－－－－－－5.1、先求梁顶相交区域曲线－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        '梁顶标高
        Dim girTopZDHig As Double = 0
        Dim girderTopELev1 As Double = 0
        ' Going by how the heights are used below in IsCross and in the upHeight and downHeight
        ' fields, girTopZDHig receives the girder's lower value and girderTopELev1 its upper
        ' value.
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, curGirder, girTopZDHig, girderTopELev1)

        '获得梁的厚度中，中标高所在的图元
        '===========================================================
        Dim girderAbsoluteTopHeight As Double = 0
        Dim girderAbsoluteBottomHeight As Double = 0
        ' Half of girderAbsoluteBottomHeight becomes both the move distance and the width of the
        ' calculation shape. Example: 300 gives a move of 150 and a width of CInt(150) = 150. 301
        ' gives 150.5, which CInt rounds to the even value 150.
        ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, curGirder, girderAbsoluteTopHeight, girderAbsoluteBottomHeight, PubModule.m_app)
        '======================================================================
        '梁的中心线图元
        Dim beamLineGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, curGirder)
        Dim starPoint As New PointDouble
        Dim endPoint As New PointDouble
        ' With no centre line there is no start point for the move, so 0 is returned and the ByRef
        ' totals stay as they were.
        If beamLineGraphy Is Nothing Then Return 0
        'height1不再从楼板对话框中读取，而是从图元上面读取
        beamLineGraphy.GetBegEndPoint(starPoint, endPoint)
        '将梁的计算线移动后，得到求交用的面图元
        Dim qiujiaoGraphy As GraphicsBlock = BaseGraphy.GetAreaObj(GraphicsMathLib.LayerObjectClass.GetMoveObj(girderCalcLine, girderAbsoluteBottomHeight / 2, starPoint), CInt(girderAbsoluteBottomHeight / 2))
        '－－－－－－－－－－－5.1、再求底面面积－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        '获得梁顶与板底相交区域线图元
        Dim colOverLayGraphy() As GraphicsBlock = Nothing
        ' The slab outline is overlaid with the moved and widened calculation shape. The resulting
        ' pieces make up the returned total and are also the pieces split among crossing elements
        ' below.
        GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, TPGraphy, qiujiaoGraphy, colOverLayGraphy)
        ' No overlap with the slab outline returns 0 before any column or girder is examined, so
        ' poleArea and girderArea stay unchanged.
        If colOverLayGraphy Is Nothing Then Return 0 '如果板底与梁顶没有相交区域，则返回0，表示不存在梁底面积
        Dim girderBottomArea As Double = 0
        For Each objTemp As GraphicsBlock In colOverLayGraphy
            ' The return value is the full overlap area. The split into poleArea and girderArea is
            ' added to the ByRef values and is never taken off this total.
            girderBottomArea += objTemp.CalcArea()
        Next

        '==================================================================
        '构件集合
        Dim colCom As New Collection
        ' colCom collects OverObjClass entries for columns and other girders that meet the
        ' girder's height range and overlap the calculation shape. If it stays empty, only the
        ' total is returned.
        Dim elePole As Autodesk.Revit.DB.Element
        ' colCrossPole and colCrossGirder must not be Nothing, because For Each over Nothing
        ' throws.
        For Each elePole In colCrossPole
            Dim poleTopZDHig As Integer = 0
            Dim poleBotZDHig As Integer = 0
            ' IsCross compares the column's Integer range with the girder's Double range, upper
            ' girderTopELev1 and lower girTopZDHig.
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, elePole, poleTopZDHig, poleBotZDHig)
            Dim comStopHig As Double = 0
            '返回的两个图元在高度上有交集，并且穿入dBeamTopELev、dBeamheight的厚度。
            If BaseGraphy.IsCross(poleTopZDHig, poleBotZDHig, girderTopELev1, girTopZDHig, comStopHig) Then
                Dim objCom As GraphicsBlock = Nothing
                ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, elePole, objCom)
                ' A column is kept only if it has an area object and that object overlaps the
                ' widened calculation shape.
                If objCom IsNot Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(objCom, qiujiaoGraphy) Then
                    Dim objcomTemp As New OverObjClass
                    objcomTemp.obj = objCom
                    objcomTemp.id = elePole.Id.IntegerValue
                    objcomTemp.upHeight = poleTopZDHig
                    objcomTemp.downHeight = poleBotZDHig
                    ' Columns carry their own height range into the overlap step, so GetOverObjs
                    ' can order pieces by elevation.
                    colCom.Add(objcomTemp)
                End If
            End If
        Next

        '将其他梁图元集合求出来
        '将其他梁图元集合加到图元集合colCom中
        '=================================================================
        Dim ElementCur As Autodesk.Revit.DB.Element
        For Each ElementCur In colCrossGirder
            ' The girder being calculated is skipped by id, so it is never matched against itself.
            If ElementCur.Id.IntegerValue = curGirder.Id.IntegerValue Then Continue For
            '墙不包括在梁里面
            If ElementCur.Location Is Nothing OrElse Not TypeOf (ElementCur.Location) Is Autodesk.Revit.DB.LocationCurve Then Continue For
            Dim girderTopELev As Integer = 0
            Dim girderHeight1 As Integer = 0
            ' For other girders the same argument order gives girderHeight1 as the lower value and
            ' girderTopELev as the upper value, matching how they are stored in downHeight and
            ' upHeight below.
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, ElementCur, girderHeight1, girderTopELev)
            ' The OrElse in the next test admits a girder even without a height overlap when the
            ' current girder's lower height is at or below the other girder's upper height.
            ' Example: current lower 2700 and other upper 3000 pass.
            Dim comStopHig As Double = 0
            '返回的两个图元在高度上有交集，并且穿入dBeamTopELev、dBeamheight的厚度。
            If BaseGraphy.IsCross(girderTopELev1, girTopZDHig, girderTopELev, girderHeight1, comStopHig) OrElse girTopZDHig <= girderTopELev Then
                '小的梁顶>大的梁顶，则足大板面的梁，不是梁底面的梁，不需要添加到面积集合中，这里就不再判断了
                Dim isOver As Boolean = False
                ' isOver = True leaves the girder out. It is kept only when girTopZDHig is at or
                ' above its bottom height and IsBigger returns False. Otherwise it is always left
                ' out.
                If girTopZDHig >= girderHeight1 Then
                    ' IsBigger is called with the other girder first and False as its last
                    ' argument; a True result leaves the other girder out.
                    If IsBigger(ElementCur, curGirder, False) Then
                        isOver = True
                    End If
                Else
                    ' Example: current lower 2700 and other lower 2900 land here, so the other
                    ' girder is left out.
                    isOver = True
                End If
                If Not isOver Then
                    '返回图元的面图元
                    Dim objCom As GraphicsBlock = Nothing

                    ' Other girders take their area object from ConstructGirderAreaObj, not from
                    ' GetComponentAreaGraphy as columns do.
                    objCom = BaseGraphy.ConstructGirderAreaObj(ElementCur)
                    ' Only a girder whose area object overlaps the calculation shape is added.
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(objCom, qiujiaoGraphy) Then
                        Dim objcomTemp As New OverObjClass
                        objcomTemp.obj = objCom
                        objcomTemp.id = ElementCur.Id.IntegerValue
                        objcomTemp.upHeight = girderTopELev
                        objcomTemp.downHeight = girderHeight1
                        ' Other girders are tagged with their own id, so their type name decides
                        ' the split later just as a column's does.
                        colCom.Add(objcomTemp)
                    End If
                End If

            End If

        Next
        '求梁顶面也是梁底面的区域
        '如果构件集合中存在构件图元，
        '－－5.1、求梁顶面、构件(板、柱、墙，不包括梁)面、梁面三者之间的交集，得到一堆多边形。
        '５．2、根据交集求长度，求出来的长度的一半作为梁的宽度(厚度)。长度乘以梁宽度(厚度)的一半就得到梁的面积。
        If colCom.Count > 0 Then
            ' Each overlap piece from the slab overlay is compared with every collected element.
            ' When colCom is empty, this pass is skipped and poleArea and girderArea are not
            ' touched.
            For Each objTemp As GraphicsBlock In colOverLayGraphy
                Dim o As New OverObjClass
                o.obj = objTemp
                ' The piece is tagged with curEle's id and the current girder's range: upper
                ' girderTopELev1 and lower girTopZDHig.
                o.id = curEle.Id.IntegerValue
                o.upHeight = girderTopELev1
                o.downHeight = girTopZDHig
                ' GetOverObjs fills col with OverObjClass parts, each carrying the id of the
                ' element it was matched with.
                Dim col As Collection = Nothing
                '这里得到的顺序是从大到小，即从上到下
                GetOverObjs(o, colCom, col)
                '--7、求构件集合和梁的所有交集，各个交集区域按标高从大到小排序。
                '对于相同标高范围的，按照与限界从大到小的顺序，依次减去两个构件的面积。
                '--8、如果交集按标高从大到小排序后，剩下的东西长度为0，那么放弃剩下的部分。
                '--9、如果梁的截面宽度小于等于0，那么不考虑梁侧面模板面积，只考虑底面模板面积。
                If col IsNot Nothing AndAlso col.Count > 0 Then
                    For iIndex As Integer = 1 To col.Count
                        Dim dBeamTopELev As OverObjClass = col.Item(iIndex)
                        ' The id may name a column or another girder; only the type name read from
                        ' its 类型 parameter decides which ByRef total grows.
                        Dim poleClassName1 As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(dBeamTopELev.id)), PubModule.m_doc, "类型")
                        ' Pieces from the six listed column types go to poleArea. Every other
                        ' piece, including pieces from other girders, goes to girderArea.
                        If poleClassName1 = "圆柱" OrElse poleClassName1 = "QUADRUPLE单肢柱" OrElse poleClassName1 = "T型柱" OrElse poleClassName1 = "TRIPLEy单肢柱" OrElse poleClassName1 = "L型柱" OrElse poleClassName1 = "TRIPLE单肢柱" Then
                            poleArea += dBeamTopELev.obj.CalcArea()
                        Else
                            girderArea += dBeamTopELev.obj.CalcArea()
                        End If
                    Next
                End If
            Next
        End If

        ' Example: overlap pieces of 0.6 and 0.4 return 1.0 even when a column covers 0.3 of them
        ' and poleArea grows by 0.3.
        Return girderBottomArea
    End Function

End Class
