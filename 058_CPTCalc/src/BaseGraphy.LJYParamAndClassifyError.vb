' Turns Revit element geometry into 2D plan graphics with elevation ranges for quantity
' calculation, and screens elements by category. GetLJYParam walks the solids of the crossing
' elements, clipped to curSolid where they intersect. It records the horizontal edge of each
' vertical face, or the horizontal arc of each cylindrical face, together with its height span.
' GetOtherParam slices each solid at its horizontal faces, grouped by AddOtherInfoList, and turns
' each pair of neighbouring levels into footprint slabs, carrying uncovered area on to the next
' level. GetExtendWallLocation1 lengthens a wall's location line at either end where a lower
' crossing wall meets it.
Imports Autodesk.Revit.DB
Imports CPTCalc.PubModule

Partial Public Class BaseGraphy

#Region " 获取零标高处构件水平投影数据 "
    ''' <summary>
    ''' 获取零标高处构件水平投影数据
    ''' </summary>
    Public Function GetLJYParam(ByVal curEle As Autodesk.Revit.DB.Element, ByVal curSolid As Autodesk.Revit.DB.Solid, ByVal colCrossLJY As Microsoft.VisualBasic.Collection) As Microsoft.VisualBasic.Collection
        ' Returns Nothing, not an empty collection, when there are no crossing elements; an empty
        ' collection comes back when none of their faces qualify.
        If colCrossLJY Is Nothing OrElse colCrossLJY.Count = 0 Then Return Nothing
        Dim colParam As New Microsoft.VisualBasic.Collection
        For Each elem As Element In colCrossLJY
            ' Each crossing element's fine-detail solids are taken one by one; elements without
            ' solids add nothing.
            Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
            If solids Is Nothing OrElse solids.Length = 0 Then Continue For
            For Each tmpSolid As Solid In solids
                Dim interSolid As Solid = Intersect.GetIntersectSolid(curSolid, tmpSolid)
                ' When the solid does not meaningfully intersect curSolid (no result, or volume
                ' below PRECISION), the element's whole solid is used instead, so its faces are
                ' still recorded.
                If interSolid Is Nothing OrElse interSolid.Volume < PRECISION Then
                    interSolid = tmpSolid
                End If
                For Each curFace As Face In interSolid.Faces
                    ' A planar face counts as vertical when the Z of its normal, sampled at UV
                    ' (0.5, 0.5), is under 0.1 in magnitude; horizontal and sloped planar faces
                    ' are ignored.
                    If TypeOf curFace Is PlanarFace Then
                        '竖直面
                        If Math.Abs(CType(curFace, PlanarFace).ComputeNormal(New UV(0.5, 0.5)).Z) < 0.1 Then
                            ' Despite the names, highHeight starts at Int32.MaxValue and keeps the
                            ' smallest horizontal-edge elevation, while lowHeight starts at 0 and
                            ' keeps the largest, so a face lying wholly below zero leaves
                            ' lowHeight at 0.
                            Dim highHeight As Double = Int32.MaxValue
                            '最高标高
                            Dim lowHeight As Double = 0
                            '保存边
                            Dim lineGraphy As CadLib.GraphicsBlock = Nothing
                            ' lineCount counts every straight edge of the face across all its
                            ' loops, horizontal or not; with the test after the loops it keeps
                            ' only faces bounded by exactly four lines, such as a rectangular side
                            ' face.
                            Dim lineCount As Integer = 0
                            '循环边
                            For Each edgeLoop As EdgeArray In curFace.EdgeLoops
                                '循环边
                                For Each curEdge As Edge In edgeLoop
                                    If TypeOf curEdge.AsCurve Is Line Then
                                        Dim curLine As Line = CType(curEdge.AsCurve, Line)
                                        lineCount += 1
                                        ' Only near-horizontal lines (direction Z under 0.1 in
                                        ' magnitude) feed the elevation range; the elevation is
                                        ' the start point's Z scaled by 304.8, the millimetres in
                                        ' one foot.
                                        If Math.Abs(curLine.Direction.Z) < 0.1 Then
                                            '起点标高
                                            Dim startHight As Double = curLine.GetEndPoint(0).Z * 304.8
                                            '纪录最大最小标高
                                            If highHeight > startHight Then
                                                highHeight = startHight
                                            End If
                                            If lowHeight < startHight Then
                                                lowHeight = startHight
                                            End If
                                            '投影范围
                                            If lineGraphy Is Nothing Then
                                                ' The first horizontal edge found becomes the face's
                                                ' plan footprint: its two end points are dropped to
                                                ' XY in millimetres and joined as a line graphic;
                                                ' later horizontal edges only widen the elevation
                                                ' range.
                                                Dim stPt(1) As CadLib.PointDouble
                                                stPt(0).X = GraphicsMathLib.Unit.CovertToMilliMeters(curLine.GetEndPoint(0).X) : stPt(0).Y = GraphicsMathLib.Unit.CovertToMilliMeters(curLine.GetEndPoint(0).Y)
                                                stPt(1).X = GraphicsMathLib.Unit.CovertToMilliMeters(curLine.GetEndPoint(1).X) : stPt(1).Y = GraphicsMathLib.Unit.CovertToMilliMeters(curLine.GetEndPoint(1).Y)
                                                lineGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(stPt(0), stPt(1))
                                            End If
                                        End If
                                    End If
                                Next
                            Next
                            ' Example: a rectangular side face with its bottom edge at Z 0 ft and
                            ' its top edge at 10 ft gives lineCount 4, highHeight 0 and lowHeight
                            ' 3048, stored as downHeight 0 and upHeight 3048 with the first
                            ' horizontal edge's plan line.
                            If lineCount = 4 AndAlso lineGraphy IsNot Nothing Then
                                Dim curParam As New LevelLineGraphy
                                curParam.downHeight = highHeight
                                curParam.upHeight = lowHeight
                                curParam.elem = elem
                                curParam.lineGraphy = lineGraphy
                                colParam.Add(curParam)
                            End If
                        End If
                    ElseIf TypeOf curFace Is CylindricalFace Then
                        ' Cylindrical faces mirror the planar branch but produce an arc footprint;
                        ' here edgeCount counts every edge, arcs or not, so the face is kept only
                        ' when it has four edges in total and at least one horizontal arc.
                        Dim highHeight As Double = Int32.MaxValue
                        '最高标高
                        Dim lowHeight As Double = 0
                        '保存边
                        Dim arcGraphy As CadLib.ArcBlock = Nothing
                        Dim edgeCount As Integer = 0
                        '循环边
                        For Each edgeLoop As EdgeArray In curFace.EdgeLoops
                            '循环边
                            For Each curEdge As Edge In edgeLoop
                                edgeCount += 1
                                If TypeOf curEdge.AsCurve Is Arc Then
                                    Dim curArc As Arc = CType(curEdge.AsCurve, Arc)
                                    ' Arcs whose normal Z is below 1 in magnitude are skipped, so
                                    ' only arcs whose normal lies fully along ±Z contribute.
                                    If Math.Abs(curArc.Normal.Z) < 1 Then Continue For
                                    '起点标高
                                    Dim startHight As Double = curArc.GetEndPoint(0).Z * 304.8
                                    '纪录最大最小标高
                                    If highHeight > startHight Then
                                        highHeight = startHight
                                    End If
                                    If lowHeight < startHight Then
                                        lowHeight = startHight
                                    End If
                                    '投影范围
                                    If arcGraphy Is Nothing Then
                                        ' The first horizontal arc is flattened to a plan arc:
                                        ' centre and radius are converted to millimetres, start
                                        ' and end angles are taken from TransAngle, and the arc is
                                        ' built with ConstructGraphy1.
                                        Dim newArc As New CadLib.ArcBlock
                                        Dim oPoint As CadLib.PointDouble
                                        oPoint.X = GraphicsMathLib.Unit.CovertToMilliMeters(curArc.Center.X)
                                        oPoint.Y = GraphicsMathLib.Unit.CovertToMilliMeters(curArc.Center.Y)
                                        Dim radius As Double = GraphicsMathLib.Unit.CovertToMilliMeters(curArc.Radius)
                                        Dim stAngle As Double = 0
                                        Dim edAngle As Double = 0
                                        RevitCXConversionLib.TransformGraphy.TransAngle(curArc, stAngle, edAngle)
                                        arcGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(oPoint, radius, stAngle, edAngle)
                                    End If
                                End If
                            Next
                        Next
                        ' The arc block is stored in the same lineGraphy field as straight
                        ' footprints, so users of LevelLineGraphy receive either kind.
                        If edgeCount = 4 AndAlso arcGraphy IsNot Nothing Then
                            Dim curParam As New LevelLineGraphy
                            curParam.downHeight = highHeight
                            curParam.upHeight = lowHeight
                            curParam.elem = elem
                            curParam.lineGraphy = arcGraphy
                            colParam.Add(curParam)
                        End If
                    End If
                Next
            Next
        Next
        ' The collection holds one LevelLineGraphy per qualifying face of every solid, with no
        ' merging between elements.
        Return colParam
    End Function
#End Region

    ''' <summary>
    ''' Returns True for any element whose category Id equals the one checked here, whatever the
    ''' mode; the warning dialog is shown only when PubModule.IsSingleComponentCalc is set.
    ''' elem.Category is read without a Nothing check, so the element must have a category.
    ''' </summary>
    Public Function ClassifyError(ByVal elem As Element, ByVal typeName As String) As Boolean
        If elem.Category.Id.IntegerValue = -2000123 Then
            If PubModule.IsSingleComponentCalc Then
                ' The message, listing the component kinds the calculation accepts, follows the
                ' category name and typeName; the dialog offers a single Yes button and no title
                ' prefix.
                Dim errStr As String = "只允许对““组合构件””，““墙体””,““窗构件””,““门构件””,““楼板””,““梁构件””,““栏杆扶手””,安放于墙中的““门窗构件””进行工程量计算"
                Dim dlg As New Autodesk.Revit.UI.TaskDialog("提示")
                dlg.MainInstruction = elem.Category.Name & ":" & typeName & errStr
                dlg.CommonButtons = Autodesk.Revit.UI.TaskDialogCommonButtons.Yes
                dlg.TitleAutoPrefix = False
                dlg.Show()
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same test, result and dialog as ClassifyError, for a different category Id.
    ''' </summary>
    Public Function ClassifyError2(ByVal elem As Element, ByVal typeName As String) As Boolean
        If elem.Category.Id.IntegerValue = -2000151 Then
            If PubModule.IsSingleComponentCalc Then
                Dim errStr As String = "只允许对““组合构件””，““墙体””,““窗构件””,““门构件””,““楼板””,““梁构件””,““栏杆扶手””,安放于墙中的““门窗构件””进行工程量计算"
                Dim dlg As New Autodesk.Revit.UI.TaskDialog("提示")
                dlg.MainInstruction = elem.Category.Name & ":" & typeName & errStr
                dlg.CommonButtons = Autodesk.Revit.UI.TaskDialogCommonButtons.Yes
                dlg.TitleAutoPrefix = False
                dlg.Show()
            End If
            Return True
        End If
        Return False
    End Function

#Region " 获取其他差集数据 "
    ''' <summary>
    ''' 获取其他差集数据
    ''' </summary>
    Public Function GetOtherParam(ByVal colCrossOther As Microsoft.VisualBasic.Collection) As Microsoft.VisualBasic.Collection
        ' Returns Nothing for an empty or missing input; otherwise every element's solids are
        ' processed independently and their slabs gathered in one result.
        If colCrossOther Is Nothing OrElse colCrossOther.Count = 0 Then Return Nothing
        Dim retColl As New Microsoft.VisualBasic.Collection
        For Each elem As Element In colCrossOther
            '获取构件的最低标高
            Dim downHeight As Double = elem.BoundingBox(m_doc.GetElement(elem.OwnerViewId)).Min.Z
            Dim solids() As Solid = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
            ' Elements that yield no solid are skipped.
            If solids Is Nothing OrElse solids.Length = 0 Then Continue For
            '遍历solid体获取所有高度的水平投影面信息
            For Each tmpSolid As Solid In solids
                ' listOtherInfo is rebuilt per solid, so levels from different solids of the same
                ' element are never merged.
                Dim listOtherInfo As New List(Of OtherInfo)
                For Each curFace As Face In tmpSolid.Faces
                    If TypeOf curFace Is PlanarFace Then
                        ' Only horizontal planar faces, whose normal Z is within 0.1 of +1 or -1,
                        ' are sliced; upward and downward faces both count, so a slab's top and
                        ' bottom give two levels.
                        If Math.Abs(CType(curFace, PlanarFace).ComputeNormal(New UV(0.5, 0.5)).Z - 1) < 0.1 OrElse Math.Abs(CType(curFace, PlanarFace).ComputeNormal(New UV(0.5, 0.5)).Z + 1) < 0.1 Then
                            Dim graphy1 As CadLib.GraphicsBlock = CalcTransform.TransformFaceToAreaGraphy1(curFace)
                            If graphy1 IsNot Nothing Then
                                Dim gOverObj As New CptLib.OverObjClass
                                gOverObj.id = elem.Id.IntegerValue
                                gOverObj.obj = graphy1
                                gOverObj.upHeight = 0
                                ' The level height is the face origin's Z in millimetres, rounded
                                ' to an integer by CInt; faces whose heights round alike share one
                                ' OtherInfo.
                                gOverObj.downHeight = CInt(CType(curFace, PlanarFace).Origin.Z * 304.8)
                                '添加到列表中，水平面的底面高度肯定相同
                                '考虑有洞的情况，将按照修改后的范围进行添加
                                AddOtherInfoList(listOtherInfo, gOverObj)
                            End If
                        End If
                    End If
                Next
                '对高度列表进行排序
                listOtherInfo.Sort(New OtherInfoCmp)
                ' Pairs each level with the next one in sorted order; the last level only serves
                ' as an upper bound, and a solid with a single level emits nothing. Example:
                ' levels sorted as 0, 3000, 6000 give slabs 0 to 3000 and 3000 to 6000.
                For i As Integer = 0 To listOtherInfo.Count - 2
                    Dim curOther As OtherInfo = listOtherInfo(i)
                    Dim upOther As OtherInfo = listOtherInfo(i + 1)
                    'curObj为当前的（按照标高）上面一个面  upObj为当前高程的下底面  
                    For Each curObj As CptLib.OverObjClass In curOther.listObj
                        '将自己加入到数据中，否则求构件重叠时空问距离
                        Dim oneColl As New CptLib.OverObjClass
                        ' Every area at the current level is emitted as a slab from this level's
                        ' height to the next level's height, keeping the element id of its face.
                        oneColl.downHeight = CInt(curOther.height)
                        oneColl.upHeight = CInt(upOther.height)
                        oneColl.id = curObj.id
                        oneColl.obj = curObj.obj
                        retColl.Add(oneColl)
                    Next
                    '从curObj中去除upObj中的构件位置，需要考虑前后的包含度，所以一定要注意计算顺序
                    Dim upObjList As New List(Of CptLib.OverObjClass)
                    For Each upObj As CptLib.OverObjClass In upOther.listObj
                        Dim isCmp As Boolean = False
                        For Each curObj As CptLib.OverObjClass In curOther.listObj
                            If GraphicsMathLib.LayerObjectClass.IsFullContain(curObj.obj, upObj.obj) Then
                                isCmp = True : Exit For
                            End If
                        Next
                        If isCmp Then
                            Continue For
                        End If
                        upObjList.Add(upObj)
                    Next
                    ' For each current area, tmpObj holds its remaining pieces; each overlapping
                    ' next-level area splits every piece, so the pieces are cut by all overlapping
                    ' areas in turn.
                    For Each curObj As CptLib.OverObjClass In curOther.listObj
                        Dim tmpObj() As CadLib.GraphicsBlock = New CadLib.GraphicsBlock() {curObj.obj}
                        For Each upObj As CptLib.OverObjClass In upOther.listObj
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(curObj.obj, upObj.obj) Then
                                '获取不重叠的部分
                                Dim retGraphy() As CadLib.GraphicsBlock = Nothing
                                Dim curGraphy As CadLib.GraphicsBlock = Nothing
                                Dim retList() As CadLib.GraphicsBlock = Nothing
                                For Each curGraphy In tmpObj
                                    retGraphy = Nothing
                                    GraphicsMathLib.OverlayClass.GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, curGraphy, upObj.obj, retGraphy)
                                    ' When the difference comes back empty, the piece is kept
                                    ' whole rather than dropped.
                                    If retGraphy Is Nothing OrElse retGraphy.Length = 0 Then
                                        If retList Is Nothing Then
                                            ReDim retList(0)
                                        Else
                                            ReDim Preserve retList(retList.Length)
                                        End If
                                        retList(retList.Length - 1) = curGraphy
                                    Else
                                        For Each tmpGraphy As CadLib.GraphicsBlock In retGraphy
                                            If retList Is Nothing Then
                                                ReDim retList(0)
                                            Else
                                                ReDim Preserve retList(retList.Length)
                                            End If
                                            retList(retList.Length - 1) = tmpGraphy
                                        Next
                                    End If
                                Next
                                If retList IsNot Nothing OrElse retList.Length > 0 Then
                                    tmpObj = retList
                                End If
                            End If
                        Next
                        ' The remaining pieces are re-labelled with the next level's height and
                        ' carried into upObjList, so an area with nothing over it at the next
                        ' level goes on to form a slab up to the level after that.
                        For Each tmpGraphy As CadLib.GraphicsBlock In tmpObj
                            Dim gOverObj As New CptLib.OverObjClass
                            gOverObj.downHeight = CInt(upOther.height)
                            gOverObj.upHeight = 0
                            gOverObj.id = curObj.id
                            gOverObj.obj = tmpGraphy
                            upObjList.Add(gOverObj)
                        Next
                    Next
                    ' Replacing the next level's list makes the pairs order-dependent: the next
                    ' pass works on the areas produced here, not on the raw faces.
                    upOther.listObj = upObjList
                Next
            Next
        Next
        ' Each slab in retColl is an OverObjClass whose downHeight and upHeight are consecutive
        ' level heights.
        Return retColl
    End Function
#End Region

#Region "  不同高度的投影面列表  "
    ''' <summary>
    ''' 按照标高，逆序添加到List
    ''' </summary>
    Public Sub AddOtherInfoList(ByRef list As List(Of OtherInfo), ByVal overObj As CptLib.OverObjClass)
        ' An empty list gets the first level directly; the loop below would reach the same result,
        ' since findIndex would stay 0, equal to the count.
        If list.Count = 0 Then
            Dim tmpOtherInfo As New OtherInfo
            Dim tmpList As New List(Of CptLib.OverObjClass)
            tmpList.Add(overObj)
            tmpOtherInfo.listObj = tmpList
            tmpOtherInfo.height = overObj.downHeight
            list.Add(tmpOtherInfo)
            Return
        End If
        ' After a VB For loop runs to completion, findIndex equals list.Count; Exit For on a match
        ' leaves it smaller, which is how the check below tells whether a level was found.
        Dim findIndex As Integer = 0
        '已有底面标高相同的，则加入，否则直接在最后添加
        For findIndex = 0 To list.Count - 1
            ' Example: with levels 0 and 3000, an area at 3000 joins index 1 and stops the loop
            ' there; an area at 1500 runs the loop to 2, equal to the count, and becomes a new
            ' level. New levels are appended in arrival order, and ordering is left to the
            ' caller's sort.
            If Math.Abs(list(findIndex).height - overObj.downHeight) < 0.0001 Then
                list(findIndex).listObj.Add(overObj) : Exit For
            End If
        Next
        If findIndex = list.Count Then
            Dim tmpOtherInfo As New OtherInfo
            Dim tmpList As New List(Of CptLib.OverObjClass)
            tmpList.Add(overObj)
            tmpOtherInfo.listObj = tmpList
            tmpOtherInfo.height = overObj.downHeight
            list.Add(tmpOtherInfo)
        End If
    End Sub

#End Region

#Region "  从边扣DBWALL获取需要延伸的位置  "
    ''' <summary>
    ''' 从边扣DBWALL获取需要延伸的位置
    ''' </summary>
    Public Function GetExtendWallLocation1(ByVal curLocation As CadLib.GraphicsBlock, ByVal wall As Element, ByVal colCrossWall As Microsoft.VisualBasic.Collection) As CadLib.GraphicsBlock
        ' The location comes back unchanged when the element is not a Wall, there are no crossing
        ' walls, or the wall's plan area cannot be built.
        If Not TypeOf (wall) Is Wall Then Return curLocation
        If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then Return curLocation
        Dim retGraphy As CadLib.GraphicsBlock = Nothing
        '1. 记录DBWall的绝对高程          
        Dim oldZhigh As Double = 0, oldZlow As Double = 0
        ' The wall's absolute top and bottom give oldHeight, the height each crossing wall is
        ' compared against, and the range used in the vertical overlap test.
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, oldZhigh, oldZlow)
        Dim oldHeight As Double = oldZhigh - oldZlow
        '3. 获取DBWall路径的起始点和终止点
        Dim oPoint As New CadLib.PointDouble, ePoint As New CadLib.PointDouble
        curLocation.GetBegEndPoint(oPoint, ePoint)
        '4. 构建DBWall的面域   
        Dim curWallAreaGraphy As CadLib.GraphicsBlock = ConstructWallAreaObj(wall)
        If curWallAreaGraphy Is Nothing Then Return curLocation

        '5. 求面域与边扣DBWall的相扣的边扣DBWALL相交的部分,
        '   如果相交并且相交的边扣DBWALL的高度大于原DBWALL，且DBWALL的面域包含边扣路径，  三个条件都成立才扣除,
        Dim bExtendByOneWall As Boolean = True
        Dim bExtendByTwoWall As Boolean = True
        Dim dblExtendLen1, dblExtendLen2 As Double
        dblExtendLen1 = 0 : dblExtendLen2 = 0
        Dim colFilter As Microsoft.VisualBasic.Collection = FilterIntersectElement1(wall, colCrossWall)
        For Each elem As Element In colFilter
            If TypeOf elem Is Wall AndAlso wall.Id.IntegerValue <> elem.Id.IntegerValue Then
                Dim Zhigh As Double = 0, Zlow As Double = 0
                ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, Zhigh, Zlow)
                Dim height As Double = Zhigh - Zlow
                ' Heights are rounded to integers with CInt before IsCross, and walls whose
                ' vertical ranges do not cross are skipped.
                Dim intOldZHigh As Integer = CInt(oldZhigh), intOldZlow As Integer = CInt(oldZlow)
                Dim intNewZHigh As Integer = CInt(Zhigh), intNewZlow As Integer = CInt(Zlow)
                Dim intCrossValue As Integer = 0
                If Not IsCross(intOldZHigh, intOldZlow, intNewZHigh, intNewZlow, intCrossValue) Then
                    Continue For
                End If
                Dim crossWallAreaGraphy As CadLib.GraphicsBlock = ConstructWallAreaObj(elem)
                Dim crossWallGraphy As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
                If crossWallAreaGraphy IsNot Nothing Then
                    '边扣DBWALL的范围包含了原DBWALL的部分信息。
                    If GraphicsMathLib.OverlayClass.IsOverGraphy(curWallAreaGraphy, crossWallAreaGraphy) Then
                        Dim crossPoint As New CadLib.PointDouble, crossEnd As New CadLib.PointDouble
                        crossWallGraphy.GetBegEndPoint(crossPoint, crossEnd)
                        If Not GraphicsMathLib.ComponentMath.IsParallel(oPoint, ePoint, crossPoint, crossEnd) Then
                            'DBWALL的路径与边扣DBWALL横向r或竖向相交时
                            If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(curLocation, crossWallAreaGraphy) Then
                                '3.1 边扣DBWALL与DBWALL路径的起始点相交时                                   
                                If GraphicsMathLib.LayerObjectClass.IsVisible(crossWallAreaGraphy, oPoint) AndAlso Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossWallAreaGraphy, oPoint) Then
                                    '起点
                                    If height >= oldHeight Then
                                        bExtendByOneWall = False
                                    Else
                                        '计算延伸长度
                                        If bExtendByOneWall Then
                                            ' GetWallExtendLen1 takes the end to extend first and
                                            ' the far end second; the largest length over all
                                            ' qualifying crossing walls is kept.
                                            Dim extendLen1 As Double = GetWallExtendLen1(oPoint, ePoint, elem)
                                            If dblExtendLen1 < extendLen1 Then dblExtendLen1 = extendLen1
                                        End If
                                    End If
                                ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(oPoint, crossPoint) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(oPoint, crossEnd) Then
                                    '端点
                                    If height > oldHeight Then
                                        bExtendByOneWall = False
                                    Else
                                        If bExtendByOneWall Then
                                            '计算延伸长度
                                            Dim extendLen1 As Double = GetWallExtendLen1(oPoint, ePoint, elem)
                                            If dblExtendLen1 < extendLen1 Then dblExtendLen1 = extendLen1
                                        End If
                                    End If
                                End If


                                '3.2 边扣DBWALL与DBWALL路径的终止点相交时
                                If GraphicsMathLib.LayerObjectClass.IsVisible(crossWallAreaGraphy, ePoint) AndAlso Not GraphicsMathLib.OverlayClass.IsOnObjPath(crossWallAreaGraphy, ePoint) Then
                                    If height >= oldHeight Then
                                        bExtendByTwoWall = False
                                    Else
                                        '计算延伸长度
                                        If bExtendByTwoWall Then
                                            Dim extendLen2 As Double = GetWallExtendLen1(ePoint, oPoint, elem)
                                            If dblExtendLen2 < extendLen2 Then dblExtendLen2 = extendLen2
                                        End If
                                    End If
                                ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(ePoint, crossPoint) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(ePoint, crossEnd) Then
                                    '端点
                                    If height > oldHeight Then
                                        bExtendByTwoWall = False
                                    Else
                                        '计算延伸长度
                                        If bExtendByTwoWall Then
                                            Dim extendLen2 As Double = GetWallExtendLen1(ePoint, oPoint, elem)
                                            If dblExtendLen2 < extendLen2 Then dblExtendLen2 = extendLen2
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' Ends whose flag was cleared keep their original point.
        Dim extendStPoint As CadLib.PointDouble = oPoint
        Dim extendEdPoint As CadLib.PointDouble = ePoint

        '6. 执行数据的延伸      
        If bExtendByOneWall Then
            ' Each end is moved by its length along the line's angle, measured from that end
            ' towards the other end.
            Dim angle As Double = GraphicsMathLib.ComponentMath.GetLineAngle(oPoint, ePoint)
            extendStPoint = GraphicsMathLib.ComponentMath.GetExtendPt(oPoint, angle, dblExtendLen1)
        End If
        If bExtendByTwoWall Then
            Dim angle As Double = GraphicsMathLib.ComponentMath.GetLineAngle(ePoint, oPoint)
            extendEdPoint = GraphicsMathLib.ComponentMath.GetExtendPt(ePoint, angle, dblExtendLen2)
        End If
        ' Straight locations are rebuilt as a line between the two end points, either of which may
        ' have moved.
        If TypeOf (curLocation) Is CadLib.PolyLineBlock Then
            retGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(extendStPoint, extendEdPoint)
        ElseIf TypeOf (curLocation) Is CadLib.ArcBlock Then
            ' Arc locations are rebuilt from their own bounding-rectangle radius and centre, so
            ' the extension lengths do not change them; the angles are mirrored, e.g. StartAng 30
            ' and EndAng 120 become 330 and 240 and are passed as (240, 330).
            Dim r As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(curLocation.DblMbr)
            Dim oPt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(curLocation.DblMbr)
            Dim edAngle As Double = 360.0 - CType(curLocation, CadLib.ArcBlock).EndAng
            Dim stAngle As Double = 360.0 - CType(curLocation, CadLib.ArcBlock).StartAng
            retGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(oPt, r, edAngle, stAngle)
        End If

        ' For a location of any other block type, retGraphy is still Nothing and that is what is
        ' returned.
        Return retGraphy
    End Function
#End Region

End Class
