' Collects the plan outlines of walls and pole-like components that share a height range with a
' host element, and turns the overlaps around a pole into volume totals grouped by component type.
' GetLevelAreaGraphyWithWall scans each crossing collection, keeps the elements whose height range
' IsCross accepts against the host's range, and returns their footprints as LevelAreaGraphy
' entries. It also fills the twallParam list for the caller. GetPoleWallVolume asks
' GetLevelAreaGraphyWithWallAndpole for the same kind of footprint list and groups it with
' OrderAreaGraphysByElevation. It removes overlaps with GetOverObjWithoutRepeat and adds each
' remaining area times its shared height to the total for its class. Both methods read the
' document through the shared m_doc field.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports CADLib
Imports ComponentLib
Imports System.Math
Imports Autodesk.Revit.UI.Selection
Imports CptLib
Imports ElevationLib

''' <summary>
''' 接杆类
''' </summary>
''' <remarks></remarks>
Partial Public Class PoleClass
    Inherits BaseGraphy
#Region "成员变量"
#End Region


#Region "计算体积的方法"


#Region "计算柱子与墙体的体量"
    ''' <summary>
    ''' 计算所有的柱子非重叠的平面几何图，返回一个墙体几何图形的集合 (成员函数，必须加)
    ''' </summary>
    ''' <param name="host"></param>
    ''' <param name="xs"></param>
    ''' <param name="areaGraphy"></param>
    ''' <param name="hostUpheight"></param>
    ''' <param name="hostDownheight"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLevelAreaGraphyWithWall(ByVal host As Element, ByVal xs As Double, ByVal areaGraphy As GraphicsBlock, ByVal hostUpheight As Double, ByVal hostDownheight As Double, ByVal poleWallGirderAreaParam As List(Of OverObjClass), ByVal colCrossYZZ As Collection, ByVal colCrossYZL As Collection, ByVal colCrossYZQ As Collection, ByVal colCrossTwall As Collection, ByRef twallParam As List(Of OverObjClass), ByVal colCrossYZB As Collection) As List(Of LevelAreaGraphy)

        ' Entries are added in a fixed order: walls, then YZZ, YZB, YZQ (two passes), YZL, and
        ' last the entries passed in through poleWallGirderAreaParam.
        Dim result As New List(Of LevelAreaGraphy)

        ' twallParam is replaced before the early-return check, so the caller always gets a new
        ' list, even when that list stays empty.
        twallParam = New List(Of OverObjClass)
        If colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0 Then
            If colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0 Then
                If colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0 Then
                    If colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0 Then
                        If (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) AndAlso (poleWallGirderAreaParam Is Nothing OrElse poleWallGirderAreaParam.Count = 0) Then
                            ' Returning here happens only when there are no passed-in entries.
                            ' When all five crossing collections are empty, twallParam is left
                            ' as an empty list.
                            Return result
                        End If
                    End If
                End If
            End If
        End If


        MemoryProperDataClass.GetComponentClassName(host, m_doc, XmlNodeClass.YZZModelName)

        ''(2) 存储墙体所有的几何图信息
        If colCrossTwall IsNot Nothing AndAlso colCrossTwall.Count > 0 Then
            For Each wall As Element In colCrossTwall
                Dim xs1 As Double = 1.0
                ' xs1 is fixed at 1.0, so this skips every wall when xs differs from 1 by more
                ' than 0.0001. For example, xs = 0.5 yields no wall entries, while xs = 1.0 lets
                ' every wall go on to the height test.
                If Abs(xs - 1.0) > 0.0001 AndAlso Abs(xs1 - 1.0) < 0.0001 Then Continue For

                Dim UpHeight As Integer = 0
                Dim Downheight As Integer = 0
                If Math.Abs(xs1 - 1.0) < 0.0001 Then
                    ' With xs1 at 1.0 this branch is the one taken, and the wall's absolute top
                    ' and bottom heights are requested into the two Integer locals.
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, UpHeight, Downheight)
                Else
                    Dim bb As BoundingBoxXYZ = wall.BoundingBox(m_doc.GetElement(wall.OwnerViewId))
                    UpHeight = bb.Max.Z * 304.8
                    Downheight = bb.Min.Z * 304.8
                End If
                ''墙体在 方向与柱子所在的层的高度完全相同的时候才进行计算
                If IsCross(hostUpheight, hostDownheight, UpHeight, Downheight) Then
                    ' A wall with no plan outline is skipped before any overlap test.
                    Dim areaGraphy1 As GraphicsBlock = BaseGraphy.GetWallGraphy(wall)
                    If areaGraphy1 Is Nothing Then Continue For

                    ''(3) 截取平地面和每一个室内的墙体平面图是否有重叠的，如果有返回一个差集
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, areaGraphy1) Then
                        ' Walls are recorded in twallParam only after their outline overlaps
                        ' areaGraphy, so twallParam and result hold the same walls.
                        Dim param As New OverObjClass
                        param.obj = areaGraphy1
                        param.upHeight = UpHeight
                        param.downHeight = Downheight
                        ' The element is kept as an integer id so that later code can get it back
                        ' with m_doc.GetElement(New ElementId(id)), as the girder loop below does.
                        param.id = wall.Id.IntegerValue
                        twallParam.Add(param)
                        Dim temp As New LevelAreaGraphy
                        temp.areaGraphy = areaGraphy1
                        temp.upheight = UpHeight
                        temp.downheight = Downheight
                        temp.elem = wall
                        result.Add(temp)
                    End If
                End If
            Next
        End If


        '0－2．根据给定的圆台－圆柱－圆台的pole，根据pole的上中下3个面的平面信息得到pole的3种截面，然后拉伸成圆台－圆柱－圆台的pole的3段式。
        If colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count <> 0 Then
            ''(2) 存储圆台-圆柱-圆台所有的几何图信息
            For Each yzz As Element In colCrossYZZ
                ' Elements whose YZZ solid cannot be built are dropped silently.
                Dim yzzSolid As Solid = GetYZZSolid(yzz)
                If yzzSolid Is Nothing Then Continue For
                Dim box = yzzSolid.GetBoundingBox()
                ' Solid.GetBoundingBox returns a box in local coordinates together with a
                ' Transform, so the origin Z is added to get model Z in feet. Multiplying by 304.8
                ' gives millimetres, and assigning to Integer rounds. For example, Max.Z 2 plus
                ' origin Z 8 gives 10 ft, which becomes 3048.
                Dim upHeight As Integer = (box.Max.Z + box.Transform.Origin.Z) * 304.8
                Dim downheight As Integer = (box.Min.Z + box.Transform.Origin.Z) * 304.8
                ''柱子在墙体所在的层的高度完全相同的时候才进行计算
                If IsCross(hostUpheight, hostDownheight, upHeight, downheight) Then
                    ' The lowest bottom face of the solid serves as the element's plan footprint.
                    Dim areaGraphy1 As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzzSolid)
                    ' Unlike walls and YZL, each height-crossing YZZ goes into twallParam before
                    ' the overlap test. twallParam can therefore hold elements that do not appear
                    ' in result.
                    Dim param As New OverObjClass
                    param.obj = areaGraphy1
                    param.upHeight = upHeight
                    param.downHeight = downheight
                    param.id = yzz.Id.IntegerValue
                    twallParam.Add(param)
                    ''(3) 截取平地面和每一个室内的墙体平面图是否有重叠的，如果有返回一个差集
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, areaGraphy1) Then
                        Dim temp As New LevelAreaGraphy
                        temp.areaGraphy = areaGraphy1
                        temp.upheight = upHeight
                        temp.downheight = downheight
                        temp.elem = yzz
                        result.Add(temp)
                    End If
                End If
            Next
        End If

        '0－2．根据给定的yzb，根据yzb的上中下3个面的平面信息得到yzb的3种截面，然后拉伸成圆台－圆柱－圆台的yzb的3段式。
        If colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count <> 0 Then
            ''(2) 存储圆台-圆柱-圆台所有的几何图信息
            For Each yzb As Element In colCrossYZB
                ' YZB elements follow the YZZ pattern: solid, world-Z heights in millimetres,
                ' height test, then twallParam before the overlap test.
                Dim yzbSolid As Solid = GetYZBSolid(yzb)
                If yzbSolid Is Nothing Then Continue For
                Dim box = yzbSolid.GetBoundingBox()
                Dim upHeight As Integer = (box.Max.Z + +box.Transform.Origin.Z) * 304.8
                Dim downheight As Integer = (box.Min.Z + +box.Transform.Origin.Z) * 304.8
                ''柱子在墙体所在的层的高度完全相同的时候才进行计算
                If IsCross(hostUpheight, hostDownheight, upHeight, downheight) Then
                    Dim areaGraphy1 As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzbSolid)
                    Dim param As New OverObjClass
                    param.obj = areaGraphy1
                    param.upHeight = upHeight
                    param.downHeight = downheight
                    param.id = yzb.Id.IntegerValue
                    twallParam.Add(param)
                    ''(3) 截取平地面和每一个室内的墙体平面图是否有重叠的，如果有返回一个差集
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, areaGraphy1) Then
                        Dim temp As New LevelAreaGraphy
                        temp.areaGraphy = areaGraphy1
                        temp.upheight = upHeight
                        temp.downheight = downheight
                        temp.elem = yzb
                        result.Add(temp)
                    End If
                End If
            Next
        End If


        '0－3．根据给定的临界面的pole，根据临界面的pole的上中下3个截面的平面信息得到pole的3种截面，然后拉伸成矩形截面带2个临界面的pole的3段式。
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count <> 0 Then
            ''(2) 存储圆台-圆柱-圆台所有的几何图信息
            For Each ydq As Element In colCrossYZQ
                ' First YZQ pass, using the solid from GetYZQSolid. Every height-crossing element
                ' is recorded in twallParam.
                Dim yzqSolid As Solid = GetYZQSolid(ydq)
                If yzqSolid Is Nothing Then Continue For
                Dim box = yzqSolid.GetBoundingBox()
                Dim upHeight As Integer = (box.Max.Z + +box.Transform.Origin.Z) * 304.8
                Dim downheight As Integer = (box.Min.Z + +box.Transform.Origin.Z) * 304.8
                ''柱子在墙体所在的层的高度完全相同的时候才进行计算
                If IsCross(hostUpheight, hostDownheight, upHeight, downheight) Then
                    Dim areaGraphy1 As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzqSolid)
                    Dim param As New OverObjClass
                    param.obj = areaGraphy1
                    param.upHeight = upHeight
                    param.downHeight = downheight
                    param.id = ydq.Id.IntegerValue
                    twallParam.Add(param)
                    ''(3) 截取平地面和每一个室内的墙体平面图是否有重叠的，如果有返回一个差集
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, areaGraphy1) Then
                        Dim temp As New LevelAreaGraphy
                        temp.areaGraphy = areaGraphy1
                        temp.upheight = upHeight
                        temp.downheight = downheight
                        temp.elem = ydq
                        result.Add(temp)
                    End If
                End If
            Next

            '''把圆头的pole的3种截面，然后拉伸成矩形截面的pole的3段式加入进去
            ''(2) 存储圆台-圆柱-圆台所有的几何图信息
            For Each ydq As Element In colCrossYZQ
                ' Second pass over the same YZQ collection, using GetYZQBWSolid. One element can
                ' add two entries to twallParam and result, both with the same id.
                Dim yzqbwSolid As Solid = GetYZQBWSolid(ydq)
                If yzqbwSolid Is Nothing Then Continue For
                Dim box = yzqbwSolid.GetBoundingBox()
                Dim upHeight As Integer = (box.Max.Z + +box.Transform.Origin.Z) * 304.8
                Dim downheight As Integer = (box.Min.Z + +box.Transform.Origin.Z) * 304.8
                ''柱子在墙体所在的层的高度完全相同的时候才进行计算
                If IsCross(hostUpheight, hostDownheight, upHeight, downheight) Then
                    Dim areaGraphy1 As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzqbwSolid)
                    Dim param As New OverObjClass
                    param.obj = areaGraphy1
                    param.upHeight = upHeight
                    param.downHeight = downheight
                    param.id = ydq.Id.IntegerValue
                    twallParam.Add(param)
                    ''(3) 截取平地面和每一个室内的墙体平面图是否有重叠的，如果有返回一个差集
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, areaGraphy1) Then
                        Dim temp As New LevelAreaGraphy
                        temp.areaGraphy = areaGraphy1
                        temp.upheight = upHeight
                        temp.downheight = downheight
                        temp.elem = ydq
                        result.Add(temp)
                    End If
                End If
            Next
        End If

        '0－3．根据给定的临界面的pole，根据临界面的pole的上中下3个截面的平面信息得到pole的3种截面，然后拉伸成矩形截面带2个临界面的pole的3段式。
        If colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count > 0 Then
            For Each ydq As Element In colCrossYZL
                Dim yzlSolid As Solid = GetYZLSolid(ydq)
                If yzlSolid Is Nothing Then Continue For
                Dim box = yzlSolid.GetBoundingBox()
                Dim upHeight As Integer = (box.Max.Z + +box.Transform.Origin.Z) * 304.8
                Dim downheight As Integer = (box.Min.Z + +box.Transform.Origin.Z) * 304.8
                ''柱子在墙体所在的层的高度完全相同的时候才进行计算
                If IsCross(hostUpheight, hostDownheight, upHeight, downheight) Then
                    Dim areaGraphy1 As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(yzlSolid)
                    ' YZL footprints are null-checked, and, as with walls, they are recorded in
                    ' twallParam only when they overlap areaGraphy.
                    If areaGraphy1 Is Nothing Then Continue For

                    ''(3) 截取平地面和每一个室内的墙体平面图是否有重叠的，如果有返回一个差集
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, areaGraphy1) Then
                        Dim param As New OverObjClass
                        param.obj = areaGraphy1
                        param.upHeight = upHeight
                        param.downHeight = downheight
                        param.id = ydq.Id.IntegerValue
                        twallParam.Add(param)
                        Dim temp As New LevelAreaGraphy
                        temp.areaGraphy = areaGraphy1
                        temp.upheight = upHeight
                        temp.downheight = downheight
                        temp.elem = ydq
                        result.Add(temp)
                    End If
                End If
            Next
        End If

        ' Passed-in entries are appended without any height or overlap test. They keep their
        ' stored outline and heights.
        If poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            For Each param As OverObjClass In poleWallGirderAreaParam


                Dim temp As New LevelAreaGraphy
                temp.areaGraphy = param.obj
                temp.upheight = param.upHeight
                temp.downheight = param.downHeight
                ' The element is looked up again by its stored id. If that id is not in m_doc,
                ' GetElement returns Nothing and elem is left empty.
                temp.elem = m_doc.GetElement(New ElementId(param.id))
                result.Add(temp)

            Next

        End If

        ' Returns the combined footprint list. Callers also read the twallParam list filled above.
        Return result
    End Function

#End Region

#Region "窗台板"
    ''' <summary>
    ''' 2 获取所有与柱子有关系的墙体的体量并存储柱子的平面为平地面
    ''' 计算柱子墙体的体量
    ''' </summary>
    ''' <param name="pole"></param>
    ''' <param name="poleAreaGraphy"></param>
    ''' <param name="colCrossTwall"></param>
    ''' <param name="poleVol"></param>
    ''' <param name="twallVol"></param>
    ''' <remarks></remarks>
    Private Sub GetPoleWallVolume(ByVal pole As Element, ByVal poleAreaGraphy As GraphicsBlock, ByVal colCrossYZZ As Collection, ByVal colCrossYZL As Collection, ByVal colCrossYZQ As Collection, ByVal colCrossPole As Collection, ByVal colCrossTwall As Collection, ByVal isUltra As Boolean, ByVal ultraCondition As Double, ByRef poleAndtwallParam As List(Of OverObjClass), ByRef yzzVol As Double, ByRef yzlVol As Double, ByRef yzqVol As Double, ByRef poleVol As Double, ByRef twallVol As Double, ByRef col3DCheckId As Collection, ByRef yzbVol As Double, ByVal colCrossYZB As Collection, ByRef yzneqVol As Double)
        ' Only poleVol and twallVol are reset here. yzzVol, yzlVol, yzqVol, yzbVol and yzneqVol
        ' are added onto whatever values the caller passes in.
        poleVol = 0
        twallVol = 0
        ' When all six crossing collections are null or empty, no volume is added and the ByRef
        ' totals keep their values.
        If (colCrossTwall IsNot Nothing AndAlso colCrossTwall.Count <> 0) _
                OrElse
            (colCrossPole IsNot Nothing AndAlso colCrossPole.Count <> 0) _
                OrElse (colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count <> 0) _
                OrElse (colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count <> 0) _
                OrElse (colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count <> 0) _
                OrElse (colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count <> 0) Then
            Dim upHeight As Double = 0
            Dim downheight As Double = 0
            ' The pole's own top and bottom heights become the reference range that each overlap
            ' is measured against.
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, pole, upHeight, downheight)
            If isUltra Then
                ' In ultra mode the bottom is raised by ultraCondition. For example, with heights
                ' 3000 and 0, an ultraCondition of 3600 exits at once, while 1000 leaves the range
                ' 1000 to 3000.
                If upHeight <= downheight + ultraCondition Then Exit Sub
                downheight += ultraCondition
            End If
            ' Three class-name groups, each keyed by the name itself. Collection.Add throws on a
            ' duplicate key, so the names within a group must differ.
            Dim yzzClassName As Collection = New Collection()
            yzzClassName.Add(XmlNodeClass.YZZModelName, XmlNodeClass.YZZModelName)
            yzzClassName.Add(XmlNodeClass.YZLModelName, XmlNodeClass.YZLModelName)
            yzzClassName.Add(XmlNodeClass.YZQModelName, XmlNodeClass.YZQModelName)
            yzzClassName.Add(XmlNodeClass.YZQBWModelName, XmlNodeClass.YZQBWModelName)
            yzzClassName.Add(XmlNodeClass.YZBModelName, XmlNodeClass.YZBModelName)
            yzzClassName.Add(XmlNodeClass.YZNEQModelName, XmlNodeClass.YZNEQModelName)
            Dim className As Collection = New Collection
            className.Add(XmlNodeClass.PoleDModelName, XmlNodeClass.PoleDModelName)
            className.Add(XmlNodeClass.PoleWBModelName, XmlNodeClass.PoleWBModelName)
            className.Add(XmlNodeClass.PoleModelName, XmlNodeClass.PoleModelName)
            Dim twallClass As Collection = New Collection
            twallClass.Add(XmlNodeClass.YDQModelName, XmlNodeClass.YDQModelName)
            twallClass.Add(XmlNodeClass.YDQBWModelName, XmlNodeClass.YDQBWModelName)

            ' Builds the footprint list with xs fixed at 1, passing poleAndtwallParam on to be
            ' filled.
            Dim result = GetLevelAreaGraphyWithWallAndpole(pole, 1, poleAreaGraphy, colCrossYZZ, colCrossYZL, colCrossYZQ, colCrossPole, colCrossTwall, poleAndtwallParam, colCrossYZB)
            ' Groups the footprints by elevation. Each group is handled on its own below.
            Dim orderResult = OrderAreaGraphysByElevation(result)
            If orderResult IsNot Nothing AndAlso orderResult.Count > 0 Then
                ' The pole's outline and adjusted height range serve as the reference object
                ' against which each group's overlaps are resolved.
                Dim param As OverObjClass = New OverObjClass
                param.obj = poleAreaGraphy
                param.upHeight = upHeight
                param.downHeight = downheight
                param.id = pole.Id.IntegerValue
                For Each item As List(Of LevelAreaGraphy) In orderResult
                    If item.Count = 0 Then Continue For
                    ''根据solid底面的平面获取与其相交的柱子的平面布置图信息（体量截取）
                    '13 根据所有的柱子与柱子所在区域的平面，求交集
                    '13 根据所有的柱子与柱子所在区域的平面，求交集
                    Dim colResult As List(Of OverObjClass) = New List(Of OverObjClass)
                    ' Each footprint becomes an OverObjClass carrying its outline, heights and
                    ' element id, which is the form GetOverObjWithoutRepeat works on.
                    For Each temp As LevelAreaGraphy In item
                        Dim overobj As OverObjClass = New OverObjClass
                        overobj.obj = temp.areaGraphy
                        overobj.upHeight = temp.upheight
                        overobj.downHeight = temp.downheight
                        overobj.id = temp.elem.Id.IntegerValue
                        colResult.Add(overobj)
                    Next
                    ' ErrorId starts as Nothing and is read only after GetOverObjWithoutRepeat. If
                    ' that call leaves it Nothing or empty, the group adds no volume.
                    Dim ErrorId As List(Of OverObjClass) = Nothing
                    GetOverObjWithoutRepeat(param, yzzClassName, className, twallClass, Nothing, Nothing, colResult, ErrorId)
                    ''根据twallParam获取墙体面积
                    If ErrorId IsNot Nothing AndAlso ErrorId.Count > 0 Then
                        For Each param1 As OverObjClass In ErrorId
                            ' Entries with id 0 carry no element and are skipped.
                            If IsDBNull(param1.id) OrElse param1.id = 0 Then Continue For
                            Dim jcUp As Integer = 0
                            ' jcUp receives the height shared by the pole's range and the entry's
                            ' range. The entry's volume is its outline area times that height; for
                            ' example, an area of 0.5 with jcUp 1200 adds 600.
                            If IsCross(upHeight, downheight, param1.upHeight, param1.downHeight, jcUp) Then
                                ' The component class of the element selects which total the
                                ' volume joins. A class matching none of the branches adds
                                ' nothing, but its id is still recorded below.
                                Dim yzzType As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(param1.id)), m_doc, XmlNodeClass.YZZModelName)
                                If yzzType = XmlNodeClass.YDQModelName OrElse yzzType = XmlNodeClass.YDQBWModelName Then
                                    twallVol += param1.obj.CalcArea() * jcUp
                                ElseIf yzzType = XmlNodeClass.PoleDModelName OrElse yzzType = XmlNodeClass.PoleWBModelName OrElse yzzType = XmlNodeClass.PoleWBLDModelName OrElse yzzType = XmlNodeClass.PoleModelName Then
                                    poleVol += param1.obj.CalcArea() * jcUp
                                ElseIf yzzType = XmlNodeClass.YZZModelName Then
                                    yzzVol += param1.obj.CalcArea() * jcUp
                                ElseIf yzzType = XmlNodeClass.YZLModelName Then
                                    yzlVol += param1.obj.CalcArea() * jcUp
                                ElseIf yzzType = XmlNodeClass.YZQModelName OrElse yzzType = XmlNodeClass.YZQBWModelName Then
                                    yzqVol += param1.obj.CalcArea() * jcUp
                                ElseIf yzzType = XmlNodeClass.YZBModelName Then
                                    yzbVol += param1.obj.CalcArea() * jcUp
                                ElseIf yzzType = XmlNodeClass.YZNEQModelName Then
                                    yzneqVol += param1.obj.CalcArea() * jcUp
                                End If
                                ' The Contains check keeps Collection.Add from throwing on an id
                                ' already recorded from an earlier group. col3DCheckId must be
                                ' non-null when overlaps are found.
                                If Not col3DCheckId.Contains(CStr(param1.id)) Then
                                    col3DCheckId.Add(param1.id, param1.id.ToString())
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End If
    End Sub
#End Region

#End Region
End Class
