' Computes quantities for a girder element: wall volume removed from a solid, how the girder's
' location curve splits among intersecting element groups, 3D-check display entries, outline
' curves from nearby levels, and a simplified 2D plan line. GetIntersectTWallVolume shrinks the
' caller's diffSolid after each accepted wall. A later wall therefore only gains the volume that
' earlier walls left. GetIntersectTWallVolume and both GetInterLen overloads add the ids of the
' elements they count to the caller's col3DCheckId. InitOutWallLineData replaces the
' listOutWallLineData field, and GetGirderLine reads the shared m_doc and m_app.
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ComponentLib
Imports RevitLib
Imports Func

Partial Public Class GriderClass
    Inherits BaseGraphy


    '所描述的桁架，两侧的表面

    Public Function GetIntersectTWallVolume(ByVal colInterElem As Microsoft.VisualBasic.Collection, ByVal isDedParallel1 As Boolean,
                                      ByVal isDedParallel2 As Boolean, ByVal isDedUnparallel As Boolean,
                                      ByRef diffSolid As Solid, ByRef colErrorCpt As Collection,
                                      ByRef col3DCheckId As Collection, Optional ByRef isError As Boolean = False) As Double
        ' Empty input or a missing solid returns 0 and leaves diffSolid and col3DCheckId
        ' unchanged.
        If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then Return 0
        Dim vol As Double = 0
        ' Walls are handled in collection order. Because diffSolid shrinks after each hit, a
        ' region shared by two walls is counted only for the first one.
        For Each interElem As Element In colInterElem
            ' The type thickness is rounded to an integer by CInt before it is compared with
            ' width.
            Dim interWallPly As Integer = CInt(ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, interElem))
            Dim interWallMidLine As CadLib.GraphicsBlock = Nothing
            interWallMidLine = BaseGraphy.GetWallMidlineObj(interElem)
            ' A wall without a midline adds no volume and its id is not recorded.
            If interWallMidLine Is Nothing Then Continue For
            ' For parallel walls, isDedParallel1 takes precedence over isDedParallel2. If neither
            ' flag is set, every parallel wall is skipped.
            If GraphicsMathLib.LayerObjectClass.IsParallelObj(GriderMidLine, interWallMidLine) Then
                '判断梁中线与墙中线平行时，是否满足下图所示的关系
                '其中梁和墙之间的关系只有不重叠的关系才满足，重叠的关系很难确定正负误差两部分
                '对于重叠的部分，只能不算
                If isDedParallel1 Then '与当前梁平行的相交的墙的扣减计算方式一
                    ' Example: with width 200 and thickness 240 the wall is skipped, while with
                    ' width 300 it goes on to the Boolean step.
                    If width <= interWallPly Then
                        '满足上述条件 不计算该墙的重叠部分
                        Continue For
                    End If
                ElseIf isDedParallel2 Then
                    ' In mode two, a parallel wall is counted only when IsAnGirder accepts the
                    ' midlines, thickness and width.
                    If Not BaseGraphy.IsAnGirder(interWallMidLine, interWallPly, GriderMidLine, width) Then Continue For
                Else
                    Continue For
                End If
            Else
                ' Walls that are not parallel are counted only when isDedUnparallel is set.
                If Not isDedUnparallel Then Continue For
            End If
            ' All fine-detail solids of the wall are merged, so the Boolean steps below work on a
            ' single operand.
            Dim interElemSolidList As DB.Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(interElem, False, ViewDetailLevel.Fine))
            Try
                ' Failures from these Boolean calls reach the Catch. The element is then logged
                ' and isError is set, the loop goes on, and vol and diffSolid keep their earlier
                ' values.
                Dim interSolid As DB.Solid = Intersect.GetIntersectSolidNotTry(diffSolid, interElemSolidList)
                If interSolid Is Nothing Then Continue For
                ' The difference is taken before diffSolid is replaced, so the next wall is
                ' intersected with the reduced solid, and the caller receives the final reduced
                ' solid.
                Dim diffSolid2 As DB.Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, interElemSolidList)
                ' Solid.Volume is in cubic feet; multiplying by 304.8³ = 28,316,846.592 gives
                ' cubic millimetres, so 0.01 ft³ adds about 283,168 mm³.
                vol += interSolid.Volume * 304.8 * 304.8 * 304.8
                diffSolid = diffSolid2
                ' An id that is already present is not added again, since adding an existing key
                ' to a Collection throws.
                If col3DCheckId.Contains(interElem.Id.IntegerValue) Then Continue For
                col3DCheckId.Add(interElem.Id.IntegerValue, interElem.Id.IntegerValue.ToString)
            Catch ex As Exception
                CalcLogClass.CptSubErrorlog(interElem, colErrorCpt)
                isError = True
            Finally
                ' Finally runs on a normal pass, on the Continue for an empty intersection, and
                ' after an exception, so the merged wall solid is always disposed.
                interElemSolidList?.Dispose()
            End Try
        Next
        Return vol
    End Function


    ''' <summary>
    ''' Builds up to two named check entries: the bottom face wrapped in a list, and the side faces
    ''' held in the leftPf and rightPf fields, filtered by GetEqualAppointSizeFace against curEle.
    ''' The target collection is created only when an entry is about to be added.
    ''' </summary>
    Private Sub GetSideFaceCheckContent(ByVal isAddBottom As Boolean, ByVal isAddDT As Boolean,
                                        ByRef bottomFace As DB.Face,
                                        ByRef calcResult As CptLib.CalcResult)
        ' When neither flag is set, calcResult is not touched and no collection is created.
        If Not isAddDT AndAlso Not isAddBottom Then Exit Sub
        If isAddBottom Then
            If calcResult.col3DCheckAddContent Is Nothing Then calcResult.col3DCheckAddContent = New Microsoft.VisualBasic.Collection
            Dim checkAddContent As New CptLib.CheckContent
            Dim temp As New List(Of Face)
            temp.Add(bottomFace)
            checkAddContent.name = "底面侧面"
            checkAddContent.obj = temp
            calcResult.col3DCheckAddContent.Add(checkAddContent)
        End If
        If isAddDT Then
            If calcResult.col3DCheckAddContent Is Nothing Then calcResult.col3DCheckAddContent = New Microsoft.VisualBasic.Collection
            Dim dtFaceList As New Microsoft.VisualBasic.Collection
            ' Only side faces that are present are passed on. If both are Nothing, an empty
            ' collection goes to GetEqualAppointSizeFace.
            If leftPf IsNot Nothing Then dtFaceList.Add(leftPf)
            If rightPf IsNot Nothing Then dtFaceList.Add(rightPf)

            Dim checkContent1 As CheckContent = New CheckContent()
            Dim equalLenFaceList1 As Collection
            equalLenFaceList1 = CalcGeometry3D.GetEqualAppointSizeFace(curEle, dtFaceList)

            checkContent1.name = "底梯梯板"
            checkContent1.obj = equalLenFaceList1
            calcResult.col3DCheckAddContent.Add(checkContent1)
        End If

    End Sub

    ''' <summary>
    ''' Variant where the caller supplies the second entry's faces directly. The collection is
    ''' created once, and the bottom entry is always added before the second one.
    ''' </summary>
    Private Sub GetSideFaceCheckContent(ByVal isAddBottom As Boolean, ByVal isAddDT As Boolean,
                                        ByVal bottomFace As DB.Face, ByVal dtFace As Microsoft.VisualBasic.Collection,
                                        ByRef calcResult As CptLib.CalcResult)
        If Not isAddDT AndAlso Not isAddBottom Then Exit Sub
        If calcResult.col3DCheckAddContent Is Nothing Then calcResult.col3DCheckAddContent = New Microsoft.VisualBasic.Collection
        If isAddBottom Then
            Dim checkAddContent As New CptLib.CheckContent
            Dim temp As New List(Of Face)
            temp.Add(bottomFace)
            checkAddContent.name = "底面侧面"
            checkAddContent.obj = temp
            calcResult.col3DCheckAddContent.Add(checkAddContent)
        End If
        If isAddDT Then
            Dim checkAddContent As New CptLib.CheckContent
            checkAddContent.name = "底梯梯板"
            checkAddContent.obj = dtFace
            calcResult.col3DCheckAddContent.Add(checkAddContent)
        End If

    End Sub

    ''' <summary>
    ''' Measures the part of the element's location curve covered by each of 13 intersecting groups.
    ''' Each group's pieces are tagged with a number, and GetOrderObjParamWithoutRepeat resolves
    ''' them into ordered segments. Each segment's length then goes to the field that matches its
    ''' tag.
    ''' </summary>
    Private Function GetInterLen(ByVal elem As DB.Element, ByVal girderInterElem As GirderVolInterELem,
                                 ByRef col3DCheckId As Collection) As GirderLenInfo

        Dim girInfo As New GirderLenInfo
        '处理桁架体积
        '按构件的长度获取连接长度
        If elem.Location Is Nothing OrElse TypeOf elem.Location IsNot DB.LocationCurve Then Return girInfo
        Dim lc As DB.Curve = CType(elem.Location, DB.LocationCurve).Curve
        '先处理梁中线上的
        '东梁的长度（计算出所有交点关系）
        Dim colLineParam As New List(Of BaseGraphy.LineOverLineInfo3D)
        ' The integer given here is read back below as lineParam.priority, so a number changed
        ' here must also be changed in the matching Case.
        GetLineParam(lc, 1, girderInterElem.colInterMTJ, colLineParam) '墙体
        GetLineParam(lc, 2, girderInterElem.colInterDLJC, colLineParam) '地梁 
        GetLineParam(lc, 3, girderInterElem.colInterJSJ, colLineParam)  '基坑
        GetLineParam(lc, 4, girderInterElem.colInterJCL, colLineParam)  '基础梁
        GetLineParam(lc, 5, girderInterElem.colInterTXJC, colLineParam) '填心基础
        GetLineParam(lc, 6, girderInterElem.colInterSBJC, colLineParam) '设备的基础
        GetLineParam(lc, 7, girderInterElem.colInterZM, colLineParam)  '找坡
        GetLineParam(lc, 8, girderInterElem.colInterPole, colLineParam) '构架柱
        ' Group 9 is collected by GetLineParamHJD instead of GetLineParam, but it carries the same
        ' tagging into colLineParam.
        GetLineParamHJD(lc, 9, girderInterElem.colInterHJD, colLineParam) '基础梁
        GetLineParam(lc, 10, girderInterElem.colInterTWall, colLineParam) '填充墙
        GetLineParam(lc, 11, girderInterElem.colInterGirder, colLineParam) '梁
        GetLineParam(lc, 12, girderInterElem.colInterBoard, colLineParam)  '板
        GetLineParam(lc, 13, girderInterElem.colInterTYTG, colLineParam) '填缝体
        Dim colLinePInfo As List(Of BaseGraphy.LineOverLineInfo3D) = Nothing
        ' colLinePInfo is filled by this call; if it stays Nothing or empty, no lengths are added.
        GetOrderObjParamWithoutRepeat(lc, colLineParam, colLinePInfo)
        If colLinePInfo IsNot Nothing AndAlso colLinePInfo.Count > 0 Then
            For Each lineParam In colLinePInfo
                Select Case lineParam.priority
                    Case 1 ' 桁架与中线相交部分
                        ' Curve length is in feet; multiplying by 0.3048 gives metres, so a 10 ft
                        ' segment adds 3.048.
                        girInfo.interMTJLen += lineParam.curve.Length * 0.3048
                    Case 2 ' 桁架与底梁相交部分
                        girInfo.interDLJCLen += lineParam.curve.Length * 0.3048
                    Case 3 ' 桁架与基坑相交部分
                        girInfo.interJSJLen += lineParam.curve.Length * 0.3048
                    Case 4 ' 桁架与基础相交部分
                        girInfo.interJCLLen += lineParam.curve.Length * 0.3048
                    Case 5 ' 桁架与填心基础相交部分
                        girInfo.interTXJCLen += lineParam.curve.Length * 0.3048
                    Case 6 ' 桁架与设备基础相交部分
                        girInfo.interSBJCLen += lineParam.curve.Length * 0.3048
                    Case 7 ' 桁架与找坡相交部分
                        girInfo.interZMLen += lineParam.curve.Length * 0.3048
                    Case 8 ' 桁架与构架柱相交部分
                        girInfo.interPoleLen += lineParam.curve.Length * 0.3048
                    Case 9 ' 桁架与花基底相交部分
                        girInfo.interHJDLen += lineParam.curve.Length * 0.3048
                    Case 10 ' 桁架与填充墙相交部分
                        girInfo.interTWallLen += lineParam.curve.Length * 0.3048
                    Case 11 ' 桁架与梁相交部分
                        girInfo.interGirderLen += lineParam.curve.Length * 0.3048
                    Case 12 ' 桁架与板相交部分 
                        girInfo.interBoardLen += lineParam.curve.Length * 0.3048
                    Case 13 ' 桁架与填缝体 相交部分 
                        girInfo.interTYTGLen += lineParam.curve.Length * 0.3048

                End Select
                ' Ids are keyed by their string form. A tag outside 1–13 adds no length but still
                ' records its element.
                If Not col3DCheckId.Contains(lineParam.elem.Id.IntegerValue.ToString) Then
                    col3DCheckId.Add(lineParam.elem.Id.IntegerValue, lineParam.elem.Id.IntegerValue.ToString)
                End If
            Next
        End If
        Return girInfo
    End Function

    ''' <summary>
    ''' Overload for several curves. Each curve gets its own fresh colLineParam list, and all
    ''' results add into one GirderLenInfo. For example, two curves that each cross the same wall
    ''' for 1 m give 2 m in that field.
    ''' </summary>
    Private Function GetInterLen(ByVal elem As DB.Element, ByVal listCurve As List(Of Curve),
                                 ByVal girderInterElem As GirderVolInterELem,
                                 ByRef col3DCheckId As Collection) As GirderLenInfo
        Dim girInfo As New GirderLenInfo
        '处理桁架体积
        '按构件的长度获取连接长度
        If listCurve Is Nothing OrElse listCurve.Count = 0 Then Return girInfo
        For Each lc As DB.Curve In listCurve
            '东梁的长度（计算出所有交点关系）
            Dim colLineParam As New List(Of BaseGraphy.LineOverLineInfo3D)
            GetLineParam(lc, 1, girderInterElem.colInterMTJ, colLineParam) '墙体
            GetLineParam(lc, 2, girderInterElem.colInterDLJC, colLineParam) '地梁 
            GetLineParam(lc, 3, girderInterElem.colInterJSJ, colLineParam)  '基坑
            GetLineParam(lc, 4, girderInterElem.colInterJCL, colLineParam)  '基础梁
            GetLineParam(lc, 5, girderInterElem.colInterTXJC, colLineParam) '填心基础
            GetLineParam(lc, 6, girderInterElem.colInterSBJC, colLineParam) '设备的基础
            GetLineParam(lc, 7, girderInterElem.colInterZM, colLineParam)  '找坡
            GetLineParam(lc, 8, girderInterElem.colInterPole, colLineParam) '构架柱
            GetLineParamHJD(lc, 9, girderInterElem.colInterHJD, colLineParam) '基础梁
            GetLineParam(lc, 10, girderInterElem.colInterTWall, colLineParam) '填充墙
            GetLineParam(lc, 11, girderInterElem.colInterGirder, colLineParam) '梁
            GetLineParam(lc, 12, girderInterElem.colInterBoard, colLineParam)  '板
            GetLineParam(lc, 13, girderInterElem.colInterTYTG, colLineParam) '填缝体
            Dim colLinePInfo As List(Of BaseGraphy.LineOverLineInfo3D) = Nothing
            GetOrderObjParamWithoutRepeat(lc, colLineParam, colLinePInfo)
            If colLinePInfo IsNot Nothing AndAlso colLinePInfo.Count > 0 Then
                For Each lineParam In colLinePInfo
                    Select Case lineParam.priority
                        Case 1 ' 桁架与中线相交部分
                            girInfo.interMTJLen += lineParam.curve.Length * 0.3048
                        Case 2 ' 桁架与底梁相交部分
                            girInfo.interDLJCLen += lineParam.curve.Length * 0.3048
                        Case 3 ' 桁架与基坑相交部分
                            girInfo.interJSJLen += lineParam.curve.Length * 0.3048
                        Case 4 ' 桁架与基础相交部分
                            girInfo.interJCLLen += lineParam.curve.Length * 0.3048
                        Case 5 ' 桁架与填心基础相交部分
                            girInfo.interTXJCLen += lineParam.curve.Length * 0.3048
                        Case 6 ' 桁架与设备基础相交部分
                            girInfo.interSBJCLen += lineParam.curve.Length * 0.3048
                        Case 7 ' 桁架与找坡相交部分
                            girInfo.interZMLen += lineParam.curve.Length * 0.3048
                        Case 8 ' 桁架与构架柱相交部分
                            girInfo.interPoleLen += lineParam.curve.Length * 0.3048
                        Case 9 ' 桁架与花基底相交部分
                            girInfo.interHJDLen += lineParam.curve.Length * 0.3048
                        Case 10 ' 桁架与填充墙相交部分
                            girInfo.interTWallLen += lineParam.curve.Length * 0.3048
                        Case 11 ' 桁架与梁相交部分
                            girInfo.interGirderLen += lineParam.curve.Length * 0.3048
                        Case 12 ' 桁架与板相交部分 
                            girInfo.interBoardLen += lineParam.curve.Length * 0.3048
                        Case 13 ' 桁架与填缝体 相交部分 
                            girInfo.interTYTGLen += lineParam.curve.Length * 0.3048
                    End Select
                    If Not col3DCheckId.Contains(lineParam.elem.Id.IntegerValue.ToString) Then
                        col3DCheckId.Add(lineParam.elem.Id.IntegerValue, lineParam.elem.Id.IntegerValue.ToString)
                    End If
                Next
            End If
        Next
        Return girInfo
    End Function


    '按标高，判断每个构件上下楼层的 轮廓信息 用于计算粗略重量时判断构件的投影关系
    Public Sub InitOutWallLineData(ByVal doc As Document, ByVal elem As Element)
        ' Runs only in single-component or some-component calculation mode; otherwise
        ' listOutWallLineData keeps its previous contents.
        If Not IsSingleComponentCalc AndAlso Not IsSomeComponentCalc Then Exit Sub
        Dim curLevel As DB.Level = Elevation.GetElemenetElevation(elem)
        ' If the element has no level, the existing outline data is also left unchanged.
        If curLevel Is Nothing Then Exit Sub
        Dim LOL As DB.Level = Nothing
        Dim UPL As DB.Level = Nothing
        ' LOL and UPL are filled by reference, and either may stay Nothing. The current level is
        ' scanned first, then whichever neighbouring levels were found.
        Elevation.GetLowerUpperLevel(doc, curLevel, listProjectLevel, LOL, UPL)
        Dim listLevel As New List(Of DB.Level)
        listLevel.Add(curLevel)
        If LOL IsNot Nothing Then listLevel.Add(LOL)
        If UPL IsNot Nothing Then listLevel.Add(UPL)
        ' The field is replaced rather than added to, so data from an earlier element is dropped.
        listOutWallLineData = New List(Of ComponentLib.CustomCurveData)
        For Each lev In listLevel
            Dim idList As List(Of ElementId) = New List(Of ElementId)
            Dim listClassName As String() =
                {"SACN_SHELL_通过墙", "SACN_SHELL_夹心墙", "SACN_SHELL_横剖墙",
                "SACN_SHELL_水平填充墙", "SACN_SHELL_透视墙", "SACN_SHELL_重叠墙", "SACN_SHELL_轮廓墙"}
            For Each name As String In listClassName
                ' Ids for each named class are gathered within the level, and the results of all
                ' seven names are added to one list.
                idList.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(doc, name, lev))
            Next
            Dim groupFilter = New ElementLevelFilter(lev.Id)
            ' Room separation lines assigned to the same level are added to the named-class
            ' elements.
            Dim idList2 As List(Of ElementId) =
                    CType((New FilteredElementCollector(doc)).OfClass(GetType(CurveElement)).OfCategory(BuiltInCategory.OST_RoomSeparationLines).WherePasses(groupFilter).ToElementIds(), List(Of ElementId))
            idList.AddRange(idList2)
            Dim listLineData As List(Of ComponentLib.CustomCurveData) = New List(Of ComponentLib.CustomCurveData)
            ' Outline curves for the level are produced with lev.Elevation passed unchanged and
            ' then added to the shared list.
            ComponentLib.GeometryClass.GetOutWallCurves(doc, idList, False, listLineData, lev.Elevation)
            listOutWallLineData.AddRange(listLineData)
        Next
    End Sub

    ''' <summary>
    ''' 获取简化的桁架2D图形
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Shared Function GetGirderLine(ByVal elem As DB.Element) As CadLib.GraphicsBlock
        ' The stored component graphic is used when one exists; the midline fallback below runs
        ' only when it is Nothing.
        GetGirderLine = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
        Dim curBaseGraphy As New BaseGraphy
        If GetGirderLine Is Nothing Then
            Dim lstcurve As New List(Of Curve) '获得桁架的中线
            ' Only the first midline curve is used. If it is neither a Line nor an Arc, or the
            ' list is empty, the result stays Nothing.
            Dim lstMidLine As List(Of Curve) = curBaseGraphy.GetMidLine1(elem, lstcurve)
            If lstMidLine.Count > 0 Then
                If TypeOf lstMidLine(0) Is Line Then
                    Dim lineM As Line = CType(lstMidLine(0), Line)
                    Dim ptList(1) As CadLib.PointDouble
                    ' Only X and Y are converted from feet to millimetres and Z is dropped, giving
                    ' a plan projection; for example, X = 10 ft becomes 3048.
                    ptList(0).X = GraphicsMathLib.Unit.CovertToMilliMeters(lineM.GetEndPoint(0).X)
                    ptList(0).Y = GraphicsMathLib.Unit.CovertToMilliMeters(lineM.GetEndPoint(0).Y)
                    ptList(1).X = GraphicsMathLib.Unit.CovertToMilliMeters(lineM.GetEndPoint(1).X)
                    ptList(1).Y = GraphicsMathLib.Unit.CovertToMilliMeters(lineM.GetEndPoint(1).Y)
                    GetGirderLine = CType(GraphicsMathLib.LayerObjectClass.ConstructGraphy(ptList(0), ptList(1)), CadLib.PolyLineBlock)
                ElseIf TypeOf lstMidLine(0) Is Arc Then
                    Dim curArc As Arc = CType(lstMidLine(0), Arc)
                    Dim curArcBlock As New CadLib.ArcBlock
                    Dim cent As CadLib.PointDouble
                    cent.X = GraphicsMathLib.Unit.CovertToMilliMeters(curArc.Center.X)
                    cent.Y = GraphicsMathLib.Unit.CovertToMilliMeters(curArc.Center.Y)
                    Dim radius As Double = GraphicsMathLib.Unit.CovertToMilliMeters(curArc.Radius)
                    '计算开始角度
                    Dim startangle As Double = 0
                    Dim EndAngle As Double = 0
                    ' The start and end angles are filled by reference from the arc; the centre
                    ' and radius are already in millimetres.
                    CalcTransform.TransAngle(curArc, startangle, EndAngle)
                    GetGirderLine = CType(GraphicsMathLib.LayerObjectClass.ConstructGraphy1(cent, radius, startangle, EndAngle), CadLib.ArcBlock)

                End If
            End If
        End If
    End Function

End Class
