' Turns a line the user sketches in the active view into a grouped slab-rebar annotation. Revit
' calls Execute for each triggering change. When exactly one element was added, the rebar class
' name given to the constructor picks one NewGroup_ routine. That routine finds the slab or slabs
' under the line by intersecting a solid built from it, then draws the detail curve, the symbol
' curves from RebarComponent.LineG and a text label, and appends a GroupData to the caller's
' collection. Afterwards the sketched line is deleted, except in the band routine, which keeps it
' inside the group. The NewGroup_ routines read the document that Execute stores and the shared
' type id, so they only work when reached through Execute.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB.Events
Imports RevitGeometryLib.MeMatrix
Imports ComponentFunctionLib.GeometryMath
Imports RevitLibIxreVik
Imports RevitLibIxreVik.RevitDBOClass
Imports ComponentFunctionLib.GeometryClass
Imports RevitLibIxreVik.RevitVersionClass
Imports RevitLibIxreVik.RevitIntersectClass
Imports RevitGeometryLib.GeometryGraphy
Imports RevitLibIxreVik.RevitFloorClass
Imports Autodesk.Revit.DB.Structure

''' <summary>
''' One instance carries the settings of one drawing command: rebar class, host class, optional
''' preset hosts, cut type and the collection that receives the finished groups.
''' </summary>
Public Class LineUpdaterForRebar
    Implements IUpdater
    Dim m_appId As AddInId
    ''' <summary>
    ''' Both constructors build this from the same fixed GUID, so every instance reports the same
    ''' UpdaterId to Revit.
    ''' </summary>
    Dim m_updaterId As UpdaterId
    ''' <summary>
    ''' Overwritten at the start of every Execute; the NewGroup_ routines use it instead of taking a
    ''' document parameter.
    ''' </summary>
    Dim doc As Document

    ''' <summary>
    ''' Leaves the class name and the other settings unset, so Execute then matches none of its
    ''' Cases and adds nothing.
    ''' </summary>
    Public Sub New(ByVal id As AddInId)
        m_appId = id
        '添加一个唯一的GUID
        m_updaterId = New UpdaterId(m_appId, New Guid("FBFBF6B2-4C06-42d4-68C1-D1B4EB593EFF"))
    End Sub

    ''' <summary>
    ''' Shared, so one value serves all instances: each full constructor call and each ChangeType
    ''' call replaces it for every updater. It is used both as the element whose properties supply
    ''' the rebar text and, after a cast, as the TextNoteType of the labels.
    ''' </summary>
    Private Shared m_TypeId As ElementId    '钢筋类
    Dim m_GJClassName As String
    Dim m_HostClassName As String
    Dim m_HostElems As List(Of Element)
    ''' <summary>
    ''' Owned by the caller; each successful NewGroup_ routine appends one GroupData to it, and
    ''' nothing here reads it back.
    ''' </summary>
    Dim m_GroupCol As Collection
    ''' <summary>
    ''' Read only by GetCurveOutBeam: the value 1 ends the bar at the beam centreline, and any other
    ''' value ends it at the beam's far side face.
    ''' </summary>
    Dim m_c_type As Integer
    Dim m_LineNum As Integer = 1    '线的动态数目，用于判定是哪个线被绘制

    ''' <summary>
    ''' Spacing between stacked labels; every label here uses a stack index of 0, so this term
    ''' currently adds nothing to the text position.
    ''' </summary>
    Dim m_TextSpace As Double = 0.6

    ''' <summary>
    ''' Stores the references passed in without copying them, so later changes the caller makes to
    ''' HostElems or GroupCol are seen by this updater.
    ''' </summary>
    Public Sub New(ByVal id As AddInId, GJClassName As String, typeId As ElementId, HostClassName As String, HostElems As List(Of Element), c_type As Integer, GroupCol As Collection)
        m_appId = id
        m_updaterId = New UpdaterId(m_appId, New Guid("FBFBF6B2-4C06-42d4-68C1-D1B4EB593EFF"))
        m_GJClassName = GJClassName
        m_TypeId = typeId
        m_HostClassName = HostClassName
        m_HostElems = HostElems
        m_c_type = c_type
        m_GroupCol = GroupCol
    End Sub

    ''' <summary>
    ''' Because m_TypeId is shared, this switches the rebar type for every existing instance,
    ''' including one that Revit may trigger later.
    ''' </summary>
    Public Shared Sub ChangeType(typeId As ElementId)
        m_TypeId = typeId
    End Sub

    ''' <summary>
    ''' Runs inside the transaction that added the element, so the elements it creates and the
    ''' deletion of the sketched line become part of that same change.
    ''' </summary>
    Public Sub Execute(ByVal data As Autodesk.Revit.DB.UpdaterData) Implements Autodesk.Revit.DB.IUpdater.Execute
        ' The document is taken fresh from the updater data on each call, so an instance can serve
        ' whichever document triggered it.
        Dim doc = data.GetDocument
        Me.doc = doc

        ' 先检查是新增还是删除的图元
        If data.GetAddedElementIds.Count = 1 Then
            '具体处理方式
            '线成组
            Select Case m_GJClassName
                ' Each branch takes the single added id; additions of more than one element fall
                ' to the empty ElseIf branch and are ignored.
                Case "板面筋", "板底筋", "板温度筋"
                    NewGroup_MJ(data.GetAddedElementIds.First)
                ' A separate routine is needed because this class looks for beam supports and
                ' spans one slab rather than following the slabs under the line.
                Case "跨板面筋"
                    NewGroup_KBMJ(data.GetAddedElementIds.First)
                Case "放射筋"
                    NewGroup_FSJ(data.GetAddedElementIds.First)
                ' All three band classes share one routine, which differs from the others by
                ' keeping the sketched line.
                Case "柱上板带", "柱下板带", "跨中板带"
                    NewGroup_BD(data.GetAddedElementIds.First)
            End Select
        ElseIf data.GetAddedElementIds.Count > 1 Then

        End If
    End Sub

#Region "新建组"
    ''' <summary>
    ''' 新建组 板面筋、板底筋、板温度筋
    ''' </summary>
    ''' <param name="lineId"></param>
    Private Sub NewGroup_MJ(lineId As ElementId)
        ' The line style is optional: when the Lines category has no sub-category with the class
        ' name, cate stays Nothing and the new curves keep the default style.
        Dim cate As Category = Nothing
        If doc.Settings.Categories(BuiltInCategory.OST_Lines).SubCategories.Contains(m_GJClassName) Then
            cate = doc.Settings.Categories(BuiltInCategory.OST_Lines).SubCategories(m_GJClassName)
        End If
        ' n is passed to RebarComponent.LineG to pick the symbol drawn on the bar, and side is the
        ' third argument of GetFloorElevation; only 板底筋 uses side -1.
        Dim n As Integer = 1
        Dim side As Integer = 1
        Select Case m_GJClassName
            Case "板面筋"
                n = 1
                side = 1
            Case "板底筋"
                n = 2
                side = -1
            Case "板温度筋"
                n = 3
                side = 1
        End Select
        ' The type element must carry a 钢筋型号 value; the label text becomes the type name, a colon
        ' and that value.
        Dim elemType = doc.GetElement(m_TypeId)
        Dim reType = GetPropertyValue(elemType, "钢筋型号", doc)
        ' This check runs before the Try, so returning here skips the Finally and leaves the
        ' sketched line in the model.
        If reType = "" Then
            MsgBox("钢筋信息不完整！", , "提示：")
            Return
        Else
            reType = elemType.Name & ":" & reType
        End If

        ' Each Return inside this Try still runs the Finally, so from here on the sketched line is
        ' always deleted, whether grouping succeeds, stops early or throws.
        Try
            Dim curveElem = TryCast(doc.GetElement(lineId), CurveElement)
            If curveElem Is Nothing Then
                Return
            End If
            Dim hostFloors As New List(Of Element)
            ' A level is required because the candidate host slabs are collected per level from
            ' the active view's level.
            Dim hostLevel As Level = GetFloorLevel(doc, doc.ActiveView.GenLevel)
            If hostLevel Is Nothing Then
                MsgBox("请先设置楼层。", , "提示：")
                Return
            End If
            ' Only elements of the host class on that level that are not hidden are candidates;
            ' the intersection below is limited to this id list.
            Dim hostFloorIds = RevitClass.GetEelementIdByClassName_UnHide(doc, m_HostClassName, hostLevel)
            Dim maxFloors As New List(Of Element)
            Dim theCurve As Curve = curveElem.GeometryCurve
            '-----------移动筏板上表面到于拾取点同高
            If m_HostClassName = "筏板基础" Then
                ' For raft foundations the search curve is moved 35 down before the solid is
                ' built, so the solid starts below the sketched height; the sketched curve itself
                ' is not moved.
                theCurve = theCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, -35)))
            End If
            '-----------
            Dim theCurve2 = ExtendCurve(theCurve, -0.125, 2)
            ' The curve, given a negative extension amount, is swept upward into a solid, and
            ' every candidate Floor it intersects is collected into maxFloors.
            Dim creatSolid = CreateSolidFormCurve(doc, theCurve2, 0.25, 65, New XYZ(0, 0, 1))
            GetElementByInteserct(doc, GetType(Floor), creatSolid, maxFloors, hostFloorIds)
            ' With no slab under the line the user is told and the Finally still removes the
            ' sketched line.
            If maxFloors.Count = 0 Then
                MsgBox("请确认该位置有" & m_HostClassName & "！", , "提示：")
                Return
            End If

            ' Keeps all slabs that tie for the highest elevation. For heights 2.5, 3.0 and 3.0:
            ' 2.5 is taken first; 3.0 beats 2.5 plus the 0.0001 margin, so the list is cleared and
            ' holds the second slab; the third compares equal and is added, giving two hosts.
            Dim maxZ As Double = -9999
            For Each maxf As Floor In maxFloors
                Dim height As Double = GetFloorElevation(doc, maxf, side)
                ' A height must exceed the current maximum by more than 0.0001 to restart the
                ' list, so values differing only by rounding are treated as ties.
                If height > maxZ + 0.0001 Then
                    maxZ = height
                    hostFloors.Clear()
                    hostFloors.Add(maxf)
                ElseIf double_equals(height, maxZ) Then
                    hostFloors.Add(maxf)
                End If
            Next
            ' The pieces of the line clipped to each host slab are joined by endpoints: an
            ' endpoint lying close to one already in the list cancels it, and any other endpoint
            ' is added, so shared seams vanish and the outer ends remain.
            Dim curveInFLoor As New List(Of XYZ)
            For Each f In hostFloors
                '得到目标板上的线
                Dim c = GetCurveInFloor(doc, curveElem.GeometryCurve, f)
                '加入到目标板上线的列表中
                If curveInFLoor.Count = 0 Then
                    '第一次的时候加入到列表
                    curveInFLoor.Add(c.GetEndPoint(0))
                    ' Example: slab A gives P0 and P1, slab B gives P1' and P2 with P1' close to
                    ' P1. P1' removes P1, P2 is added, and the list ends as P0, P2.
                    curveInFLoor.Add(c.GetEndPoint(1))
                Else
                    '第二次的时候判断后加入到入列表中  坐标相等则去掉，不相等则加入到列表
                    Dim flag_0 As Boolean = True
                    ' Each flag records whether its endpoint matched an existing point; only
                    ' unmatched endpoints are added.
                    Dim flag_1 As Boolean = True
                    For Each p As XYZ In curveInFLoor  '判断线的端点0
                        ' A match is any point closer than 0.328083; the loop exits after the
                        ' first removal, which also keeps it from iterating a list it has just
                        ' changed.
                        If p.DistanceTo(c.GetEndPoint(0)) < 0.328083 Then
                            curveInFLoor.Remove(p)
                            flag_0 = False
                            Exit For
                        End If
                    Next
                    If flag_0 Then
                        curveInFLoor.Add(c.GetEndPoint(0))
                    End If
                    For Each p As XYZ In curveInFLoor  '判断线的端点1
                        If p.DistanceTo(c.GetEndPoint(1)) < 0.328083 Then
                            curveInFLoor.Remove(p)
                            flag_1 = False
                            Exit For
                        End If
                    Next
                    If flag_1 Then
                        curveInFLoor.Add(c.GetEndPoint(1))
                    End If
                End If
            Next
            Dim DLine As Curve
            ' The bar runs from the first two points that remain. When three or more slabs are
            ' involved, the order of the list decides which two ends are used.
            If curveInFLoor.Count >= 2 Then
                DLine = Line.CreateBound(curveInFLoor(0), curveInFLoor(1))
            End If

            ' The bar is drawn as a detail curve in the active view rather than as model rebar;
            ' its symbols and label are placed relative to it.
            Dim bimLine As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, DLine)
            '画箭头  上方文字  下方钢筋型号
            Dim n_flag As Integer = 0, v As Double = 0.0
            ' Defaults for the label axes, replaced below by the bar direction and its
            ' perpendicular.
            Dim v_X As XYZ = XYZ.BasisX
            Dim v_Y As XYZ = XYZ.BasisY
            Dim v_Z As XYZ = XYZ.Zero
            ' Only straight bars are labelled; any other curve returns here, leaving the new
            ' detail curve outside any group.
            If DLine.GetType = GetType(Line) Then
                v_X = CType(DLine, Line).Direction
                ' The label's up axis is the bar direction turned a quarter turn about Z.
                v_Y = MatrixRotationOnZ(v_X, -0.5 * Math.PI) '默认向右
            Else
                Return
            End If
            Dim txTypeD As TextNoteType = CType(doc.GetElement(m_TypeId), TextNoteType)
            ' With n_flag and v both 0 and v_Z zero, the label sits at the bar midpoint: ends
            ' (0,0,0) and (10,0,0) give (5,0,0).
            Dim pontD As XYZ = (DLine.GetEndPoint(0) + DLine.GetEndPoint(1)) / 2 - v_Z - v_Y * m_TextSpace * n_flag + v * v_Y
            ' The width argument grows with the text length; a 12-character label gives 12 × 0.005
            ' = 0.06.
            Dim txD As TextNote = NewTextNote(doc, doc.ActiveView, txTypeD, pontD, v_X, v_Y, reType.Length * 0.005, TextAlignFlags.TEF_ALIGN_CENTER, reType)
            txD.TextNoteType = txTypeD
            ' LineG adds the symbol curves for this bar; they join the group and take the same
            ' line style.
            Dim rebarCurve As List(Of CurveElement) = RebarComponent.LineG(doc, bimLine, n, 2)
            '结构钢筋
            If cate IsNot Nothing Then
                CType(bimLine, CurveElement).LineStyle = cate.GetGraphicsStyle(GraphicsStyleType.Projection)
                For Each cu As CurveElement In rebarCurve
                    cu.LineStyle = cate.GetGraphicsStyle(GraphicsStyleType.Projection)
                Next
            End If
            '组
            Dim group As New GroupData
            ' The group lists the bar, then every symbol curve, then the label, in that order.
            group.GroupIds = New List(Of ElementId)
            group.GroupIds.Add(bimLine.Id)
            For Each cu As Element In rebarCurve
                group.GroupIds.Add(cu.Id)
            Next
            group.GroupIds.Add(txD.Id)
            ' The hosts are the slabs tied for the highest elevation, so one bar can record
            ' several slabs.
            group.HostElems = hostFloors
            group.GJClassName = m_GJClassName
            group.HostElemPDatas = New List(Of HostElemPData)
            ' The host property entry uses the class name as its name and 钢筋详图组ID as its value.
            Dim hePD As New HostElemPData
            hePD.PName = m_GJClassName
            hePD.PValue = "钢筋详图组ID"
            group.HostElemPDatas.Add(hePD)
            ' The group is only appended after every element exists; an exception before this
            ' point leaves the created elements ungrouped in the model.
            m_GroupCol.Add(group)
        Catch ex As Exception
            ' Any failure is reduced to one message box; the exception details are not shown.
            MsgBox("成组异常", , "异常")
        Finally
            ' Runs after success, after an early Return and after an error alike, so the sketched
            ' line never survives this routine once the Try is entered.
            doc.Delete(lineId)
        End Try
    End Sub

    ''' <summary>
    ''' Variant of NewGroup_MJ for multi-slab drawing: it can take preset host slabs, accepts only
    ''' straight lines and merges the clipped pieces with MergerLines instead of matching endpoints.
    ''' </summary>
    Private Sub NewGroup_MJ_MUL(lineId As ElementId)
        ' Becomes True when the constructor supplied host elements; it then decides both the
        ' candidate ids and the final host list.
        Dim re As Boolean = False
        Dim cate As Category = Nothing
        If doc.Settings.Categories(BuiltInCategory.OST_Lines).SubCategories.Contains(m_GJClassName) Then
            cate = doc.Settings.Categories(BuiltInCategory.OST_Lines).SubCategories(m_GJClassName)
        End If
        Dim n As Integer = 1
        Dim side As Integer = 1
        Select Case m_GJClassName
            Case "板面筋"
                n = 1
                side = 1
            Case "板底筋"
                n = 2
                side = -1
            Case "板温度筋"
                n = 3
                side = 1
        End Select
        Dim elemType = doc.GetElement(m_TypeId)
        Dim reType = GetPropertyValue(elemType, "钢筋型号", doc)
        If reType = "" Then
            MsgBox("钢筋信息不完整！", , "提示：")
            Return
        Else
            reType = elemType.Name & ":" & reType
        End If

        Try
            Dim curveElem = TryCast(doc.GetElement(lineId), CurveElement)
            If curveElem Is Nothing Then
                Return
            End If
            ' Arcs and other curve types are refused with a message before any host search.
            If TryCast(curveElem.GeometryCurve, Line) Is Nothing Then
                MsgBox("请使用直线绘制！", , "提示：")
                Return
            End If
            Dim hostFloors As New List(Of Element)
            Dim hostLevel As Level = GetFloorLevel(doc, doc.ActiveView.GenLevel)
            If hostLevel Is Nothing Then
                MsgBox("请先设置楼层。", , "提示：")
                Return
            End If

            Dim hostFloorIds As List(Of ElementId) = Nothing

            ' Preset hosts, when present, replace the per-level search, so only those slabs can be
            ' intersected.
            If m_HostElems IsNot Nothing AndAlso m_HostElems.Count > 0 Then
                re = True
                hostFloorIds = New List(Of ElementId)

                For Each e As Element In m_HostElems
                    hostFloorIds.Add(e.Id)
                Next
            Else
                hostFloorIds = RevitClass.GetEelementIdByClassName_UnHide(doc, m_HostClassName, hostLevel)
            End If


            Dim floorElems As New List(Of Element)
            Dim theCurve As Curve = curveElem.GeometryCurve
            '-----------移动筏板上表面到于拾取点同高
            If m_HostClassName = "筏板基础" Then
                theCurve = theCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, -35)))
            End If
            '-----------
            Dim theCurve2 = ExtendCurve(theCurve, -0.125, 2)
            Dim creatSolid = CreateSolidFormCurve(doc, theCurve2, 0.25, 65, New XYZ(0, 0, 1))
            GetElementByInteserct(doc, GetType(Floor), creatSolid, floorElems, hostFloorIds)
            ' Unlike NewGroup_MJ, an empty result ends quietly, which suits repeated drawing where
            ' some lines miss every slab; the sketched line is still deleted by the Finally.
            If floorElems.Count = 0 Then
                '不再提示
                Return
            End If

            ' Without preset hosts, the tie list of highest slabs is built as in NewGroup_MJ and
            ' then cut down to its first entry, so exactly one slab hosts the bar.
            If re = False Then
                Dim maxZ As Double = -9999
                For Each maxf As Floor In floorElems
                    Dim height As Double = GetFloorElevation(doc, maxf, side)
                    If height > maxZ + 0.0001 Then
                        maxZ = height
                        hostFloors.Clear()
                        hostFloors.Add(maxf)
                    ElseIf double_equals(height, maxZ) Then
                        hostFloors.Add(maxf)
                    End If
                Next

                Dim k As Element = hostFloors.Item(0)
                hostFloors.Clear()
                hostFloors.Add(k)
            Else
                ' With preset hosts, every preset slab becomes a host, whether or not the search
                ' solid touched it.
                hostFloors = m_HostElems
            End If


            Dim curveInFLoor As New List(Of Line)
            ' Slabs for which the line has no clipped piece are skipped; the remaining straight
            ' pieces are merged into one curve.
            For Each f In hostFloors
                '得到目标板上的线
                Dim c = GetCurveInFloor(doc, curveElem.GeometryCurve, f)
                '加入到目标板上线的列表中

                If c Is Nothing Then
                Else
                    curveInFLoor.Add(c)
                End If

            Next

            ' The merged curve, not the sketched one, is what gets drawn, labelled and grouped.
            Dim Ds As Curve = MergerLines(curveInFLoor)

            Dim bimLine As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, Ds)
            '画箭头  上方文字  下方钢筋型号
            Dim n_flag As Integer = 0, v As Double = 0.0
            Dim v_X As XYZ = XYZ.BasisX
            Dim v_Y As XYZ = XYZ.BasisY
            Dim v_Z As XYZ = XYZ.Zero
            If Ds.GetType = GetType(Line) Then
                v_X = CType(Ds, Line).Direction
                v_Y = MatrixRotationOnZ(v_X, -0.5 * Math.PI) '默认向右
            Else
                Return
            End If
            Dim txTypeD As TextNoteType = CType(doc.GetElement(m_TypeId), TextNoteType)
            Dim pontD As XYZ = (Ds.GetEndPoint(0) + Ds.GetEndPoint(1)) / 2 - v_Z - v_Y * m_TextSpace * n_flag + v * v_Y
            Dim txD As TextNote = NewTextNote(doc, doc.ActiveView, txTypeD, pontD, v_X, v_Y, reType.Length * 0.005, TextAlignFlags.TEF_ALIGN_CENTER, reType)
            txD.TextNoteType = txTypeD
            Dim rebarCurve As List(Of CurveElement) = RebarComponent.LineG(doc, bimLine, n, 2)
            '结构钢筋
            If cate IsNot Nothing Then
                CType(bimLine, CurveElement).LineStyle = cate.GetGraphicsStyle(GraphicsStyleType.Projection)
                For Each cu As CurveElement In rebarCurve
                    cu.LineStyle = cate.GetGraphicsStyle(GraphicsStyleType.Projection)
                Next
            End If
            '组
            Dim group As New GroupData
            group.GroupIds = New List(Of ElementId)
            group.GroupIds.Add(bimLine.Id)
            For Each cu As Element In rebarCurve
                group.GroupIds.Add(cu.Id)
            Next
            group.GroupIds.Add(txD.Id)
            group.HostElems = hostFloors
            group.GJClassName = m_GJClassName

            group.HostElemPDatas = New List(Of HostElemPData)
            Dim hePD As New HostElemPData
            hePD.PName = m_GJClassName
            hePD.PValue = "钢筋详图组ID"
            group.HostElemPDatas.Add(hePD)
            m_GroupCol.Add(group)
        Catch ex As Exception
            MsgBox("成组异常", , "异常")
        Finally
            doc.Delete(lineId)
        End Try

    End Sub
    ''' <summary>
    ''' 新建组  跨板面筋
    ''' </summary>
    ''' <param name="lineId"></param>
    Private Sub NewGroup_KBMJ(lineId As ElementId)
        ' The span bar needs the same 钢筋型号 value as the other classes, and its label is built the
        ' same way.
        Dim cate As Category = Nothing
        If doc.Settings.Categories(BuiltInCategory.OST_Lines).SubCategories.Contains(m_GJClassName) Then
            cate = doc.Settings.Categories(BuiltInCategory.OST_Lines).SubCategories(m_GJClassName)
        End If
        Dim elemType = doc.GetElement(m_TypeId)
        Dim reType = GetPropertyValue(elemType, "钢筋型号", doc)
        If reType = "" Then
            MsgBox("钢筋信息不完整！", , "提示：")
            Return
        Else
            reType = elemType.Name & ":" & reType
        End If

        Dim newIds As New List(Of ElementId)
        Try
            Dim curveElem = TryCast(doc.GetElement(lineId), CurveElement)
            If curveElem Is Nothing Then
                Return
            End If
            Dim hostLevel As Level = GetFloorLevel(doc, doc.ActiveView.GenLevel)
            If hostLevel Is Nothing Then
                MsgBox("请先设置楼层。", , "提示：")
                Return
            End If
            Dim hostFloorIds = RevitClass.GetEelementIdByClassName_UnHide(doc, m_HostClassName, hostLevel)
            Dim maxFloors As New List(Of Element)
            Dim theCurve As Curve = curveElem.GeometryCurve
            '-----------移动筏板上表面到于拾取点同高
            If m_HostClassName = "筏板基础" Then
                theCurve = theCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, -35)))
            End If
            '-----------
            Dim creatSolid As Solid = CreateSolidFormCurve(doc, theCurve, 0.1, 65, New XYZ(0, 0, 1))
            GetElementByInteserct(doc, GetType(Floor), creatSolid, maxFloors, hostFloorIds)
            If maxFloors.Count = 0 Then
                MsgBox("请确认该位置有" & m_HostClassName & "！", , "提示：")
                Return
            End If


            ' Ids of every slab the line crosses, used below both to test the endpoints and to
            ' choose the spanned slab.
            Dim hostFloorIds2 As New List(Of ElementId)
            For Each e As Element In maxFloors
                hostFloorIds2.Add(e.Id)
            Next

            Dim ff As New List(Of Element)
            Dim ff2 As New List(Of Element)
            ' Small solids at each end of the line find the slabs in which the bar starts and
            ' ends.
            Dim box1 = CreateSolidFormPt(doc, theCurve.GetEndPoint(0), 0.1, 65, New XYZ(0, 0, 1))
            Dim box2 = CreateSolidFormPt(doc, theCurve.GetEndPoint(1), 0.1, 65, New XYZ(0, 0, 1))

            GetElementByInteserct(doc, box1, ff, hostFloorIds2)
            GetElementByInteserct(doc, box2, ff2, hostFloorIds2)

            Dim ss As New List(Of ElementId)
            ' The slab that is spanned is a crossed slab containing neither endpoint. Example: the
            ' line crosses A, B and C, starts in A and ends in C, so ss holds only B. If neither
            ' end lies in any slab, ss stays empty and the check on top faces below stops the
            ' routine.
            If ff.Count > 0 OrElse ff2.Count > 0 Then
                For Each fidd In hostFloorIds2
                    Dim iscp As Boolean = False
                    For Each p In ff
                        If p.Id = fidd Then
                            iscp = True
                            Exit For
                        End If
                    Next
                    For Each p In ff2
                        If p.Id = fidd Then
                            iscp = True
                            Exit For
                        End If
                    Next
                    If iscp Then

                    Else
                        ss.Add(fidd)
                    End If
                Next

            End If

            '-------------------------拾取板的最高的一块
            Dim elems As New List(Of Element)
            ' Among the spanned slabs, the ones tied for the highest top elevation (side 1) are
            ' kept, using the same tie rule as NewGroup_MJ.
            Dim maxZ As Double = -9999
            For Each fid In ss
                Dim f3 As Element = doc.GetElement(fid)
                Dim height As Double = GetFloorElevation(doc, f3, 1)
                If height > maxZ + 0.0001 Then
                    maxZ = height
                    elems.Clear()
                    elems.Add(f3)
                ElseIf double_equals(height, maxZ) Then
                    elems.Add(f3)
                End If
            Next


            '-------------------------------支座确认
            Dim beamIds As New List(Of ElementId)
            ' Support candidates: for raft foundations, 基础梁 elements on every level; otherwise
            ' each beam class in m_BeamClassNames on the host level.
            If m_HostClassName = "筏板基础" Then
                beamIds.AddRange(RevitClass.GetEelementIdByClassName_UnHide(doc, "基础梁", Nothing))
            Else
                For Each beamStr In m_BeamClassNames
                    beamIds.AddRange(RevitClass.GetEelementIdByClassName_UnHide(doc, beamStr, hostLevel))
                Next

            End If

            '-------------------------------获取板的上表面
            Dim Ploptfaces As New List(Of PlanarFace)
            ' Upper planar faces of the chosen slabs; only the first is used, to define the plane
            ' on which the line is projected.
            For Each ed In elems
                Ploptfaces.AddRange(GetUFaceFromInstance(doc, doc.Application, ed))
            Next
            If Ploptfaces.Count = 0 Then
                MsgBox("请确认该位置有" & m_HostClassName & "！", , "提示：")
                Return
            End If
            Dim soildface As PlanarFace = Ploptfaces(0)
            ' The plane normal is taken at the middle of the face's UV range, and the plane passes
            ' through the face origin.
            Dim upPlane As Plane = NewPlane((CType(soildface, Face)).ComputeNormal(New UV(0.5, 0.5)), soildface.Origin)
            Dim orgCurve As Curve = CurveToPlane(curveElem.GeometryCurve, upPlane)

            '创建实体进行相交
            creatSolid = CreateSolidFormCurve(doc, orgCurve, 1, 0.65616798, New XYZ(0, 0, -1))
            Dim beamIds_newGroup As New List(Of Element)
            GetElementByInteserct(doc, GetType(FamilyInstance), BuiltInCategory.OST_StructuralFraming, creatSolid, beamIds_newGroup, beamIds)

            ' A span bar needs a support at each end, so fewer than two framing instances stops
            ' the routine with a message.
            If beamIds_newGroup.Count < 2 Then
                MsgBox("绘制不合理或缺少梁支座", , "提示：")
                Return
            End If
            Dim origin_curve As Curve = curveElem.GeometryCurve

            '处理成延伸到支座外的线
            Dim re_curve As Curve = Nothing
            ' Builds the drawn bar by carrying the sketched line past the supports plus the
            ' overhang lengths from the type; see GetCurveOutBeam.
            GetCurveOutBeam(doc, origin_curve, beamIds_newGroup, m_TypeId, re_curve)

            Dim bimLine As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, re_curve)
            '画箭头  上方文字  下方钢筋型号
            Dim n_flag As Integer = 0, v As Double = 0.0
            Dim v_X As XYZ = XYZ.BasisX
            Dim v_Y As XYZ = XYZ.BasisY
            If origin_curve.GetType = GetType(Line) Then
                v_X = CType(origin_curve, Line).Direction
                v_Y = MatrixRotationOnZ(v_X, -0.5 * Math.PI) '默认向右
            Else
                Return
            End If
            Dim txTypeD As TextNoteType = CType(doc.GetElement(m_TypeId), TextNoteType)
            ' The label is placed at the midpoint of the sketched line, not of the extended bar,
            ' and oriented along the sketched direction.
            Dim pontD As XYZ = (origin_curve.GetEndPoint(0) + origin_curve.GetEndPoint(1)) / 2 - v_Y * m_TextSpace * n_flag + v * v_Y
            Dim txD As TextNote = NewTextNote(doc, doc.ActiveView, txTypeD, pontD, v_X, v_Y, reType.Length * 0.005, TextAlignFlags.TEF_ALIGN_CENTER, reType)
            txD.TextNoteType = txTypeD
            ' Span bars always use symbol style 1 with LineG, whatever the class.
            Dim rebarCurve As List(Of CurveElement) = RebarComponent.LineG(doc, bimLine, 1, 2)
            '结构钢筋
            If cate IsNot Nothing Then
                CType(bimLine, CurveElement).LineStyle = cate.GetGraphicsStyle(GraphicsStyleType.Projection)
                For Each cu As CurveElement In rebarCurve
                    cu.LineStyle = cate.GetGraphicsStyle(GraphicsStyleType.Projection)
                Next
            End If


            ' The first support found gives the reference beam line for the two distribution-bar
            ' helper curves; it is dropped to the view level so it can meet the sketched line in
            ' plan.
            Dim thelinebeam As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(beamIds_newGroup(0))

            thelinebeam = thelinebeam.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, doc.ActiveView.GenLevel.Elevation - thelinebeam.GetEndPoint(0).Z)))
            Dim intSecps As IntersectionResultArray = Nothing

            thelinebeam.Intersect(curveElem.GeometryCurve, intSecps)
            ' p1 is where the sketched line crosses that beam line; the helper curves are placed
            ' between p1 and each end of the sketch.
            Dim p1 As XYZ = intSecps(0).XYZPoint

            ' Example: start (0,0), p1 (8,0), end (20,0) give p2 (4,0), p3 (2,0), p4 (14,0) and p5
            ' (17,0), so v_3 is (-6,0) and v_5 is (9,0): the helpers lie three quarters of the way
            ' from p1 toward each end.
            Dim p2 As XYZ = (curveElem.GeometryCurve.GetEndPoint(0) + p1) / 2

            Dim p3 As XYZ = (curveElem.GeometryCurve.GetEndPoint(0) + p2) / 2
            Dim p4 As XYZ = (p1 + curveElem.GeometryCurve.GetEndPoint(1)) / 2
            Dim p5 As XYZ = (p4 + curveElem.GeometryCurve.GetEndPoint(1)) / 2

            Dim v_3 As XYZ = p3 - p1
            Dim v_5 As XYZ = p5 - p1

            Dim c1 As Curve = Nothing
            Dim c2 As Curve = Nothing
            ' For a straight beam the helpers are copies of the beam line shifted by v_3 and v_5.
            If TypeOf thelinebeam Is Line Then
                c1 = thelinebeam.CreateTransformed(Transform.CreateTranslation(v_3))
                c2 = thelinebeam.CreateTransformed(Transform.CreateTranslation(v_5))
            ElseIf TypeOf thelinebeam Is Arc Then
                Dim theArc As Arc = CType(thelinebeam, Arc)
                Dim v_1 As XYZ = p1 - theArc.Center
                Dim d1 As Double = theArc.Radius
                If v_1.AngleTo(v_3) < 0.5 * Math.PI Then
                    d1 = theArc.Radius + v_3.GetLength
                Else
                    d1 = theArc.Radius - v_5.GetLength
                End If
                c1 = Arc.Create(theArc.Center, d1, theArc.GetEndParameter(0), theArc.GetEndParameter(1), theArc.XDirection, theArc.YDirection)

                If v_1.AngleTo(v_5) < 0.5 * Math.PI Then
                    d1 = theArc.Radius + v_5.GetLength
                Else
                    d1 = theArc.Radius - v_3.GetLength
                End If
                c2 = Arc.Create(theArc.Center, d1, theArc.GetEndParameter(0), theArc.GetEndParameter(1), theArc.XDirection, theArc.YDirection)
            End If
            Dim bmliner1 As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, c1)
            Dim bmliner2 As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, c2)
            Dim ids As New List(Of ElementId)
            ids.Add(bmliner1.Id)
            ids.Add(bmliner2.Id)
            ' The helper curves are handed over with the span bar's geometry and the id of its
            ' first symbol curve; lengthCurve is Nothing here, so the helpers are clipped to
            ' slabs.
            NewGroup_FBJ(doc, ids, m_TypeId, doc.ActiveView, curveElem.GeometryCurve, rebarCurve(0).Id, Nothing)

            '组
            Dim group As New GroupData
            group.GroupIds = New List(Of ElementId)
            group.GroupIds.Add(bimLine.Id)
            For Each cu As Element In rebarCurve
                group.GroupIds.Add(cu.Id)
            Next
            group.GroupIds.Add(txD.Id)
            ' Unlike NewGroup_MJ, no host property entry is added to this group; only the bar, its
            ' symbols and its label are listed.
            group.HostElems = elems
            group.GJClassName = m_GJClassName
            m_GroupCol.Add(group)
        Catch ex As Exception
            MsgBox("成组异常", , "异常")
        Finally
            doc.Delete(lineId)
        End Try
    End Sub
    ''' <summary>
    ''' 新建组 分布筋
    ''' </summary>
    Private Sub NewGroup_FBJ(m_activeDoc As Document, LineIds As List(Of ElementId), typeId As ElementId, targetView As View, FJcurve As Curve, FJId As ElementId, Optional lengthCurve As Curve = Nothing)
        ' Builds the distribution bars shown across a span bar from the temporary helper lines in
        ' LineIds, and deletes those helpers afterwards.
        If LineIds.Count = 0 OrElse typeId Is Nothing Then
            Return
        End If
        ' The line style always comes from the 跨板面筋 sub-category, whatever class the updater was
        ' created for.
        Dim className As String = "跨板面筋"
        Dim cate As Category = Nothing
        If m_activeDoc.Settings.Categories(BuiltInCategory.OST_Lines).SubCategories.Contains(className) Then
            cate = m_activeDoc.Settings.Categories(BuiltInCategory.OST_Lines).SubCategories(className)
        End If
        ' The label text for every distribution bar is the 板分布筋 property of the type element.
        Dim fbType As String = GetProperValue(m_activeDoc.GetElement(typeId), m_activeDoc, "板分布筋")
        Dim hostLevel As Level = GetFloorLevel(m_activeDoc, m_activeDoc.ActiveView.GenLevel)
        If hostLevel Is Nothing Then
            MsgBox("请先设置楼层。", , "提示：")
            Return
        End If
        Dim hostFloorIds = RevitClass.GetEelementIdByClassName_UnHide(m_activeDoc, m_HostClassName, hostLevel)
        Dim fjFloors As New List(Of Element)
        Dim fjCurve2 As Curve = FJcurve
        '-----------移动筏板上表面到于拾取点同高
        If m_HostClassName = "筏板基础" Then
            ' The raft offset here is 50, larger than the 35 used for the sketched line in the
            ' other routines.
            fjCurve2 = fjCurve2.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, -50)))
        End If
        Dim fjSolid As Solid = CreateSolidFormCurve(m_activeDoc, fjCurve2, 0.25, 65, New XYZ(0, 0, 1))
        GetElementByInteserct(m_activeDoc, GetType(Floor), fjSolid, fjFloors, hostFloorIds)
        ' When the span bar has no slab under it and no length curve is given, every helper line
        ' is deleted and nothing is drawn.
        If lengthCurve Is Nothing AndAlso fjFloors.Count = 0 Then
            Dim tran As New Transaction(m_activeDoc, "New Group")
            tran.Start()
            For Each lid As ElementId In LineIds
                m_activeDoc.Delete(lid)
            Next
            tran.Commit()
        Else
            Try
                Dim fbIds As String = ""
                ' Each helper line is handled alone; a failure inside the loop jumps to the Catch,
                ' and the remaining helpers are removed by the Finally.
                For Each lid As ElementId In LineIds
                    Dim elem As Element = m_activeDoc.GetElement(lid)
                    Dim lineElem As CurveElement = TryCast(elem, CurveElement)
                    If lineElem Is Nothing Then
                    Else
                        Dim floors As New List(Of Element)
                        Dim lineCurve As Curve = lineElem.GeometryCurve
                        If m_HostClassName = "筏板基础" Then
                            lineCurve = lineCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, -50)))
                        End If
                        Dim lineSolid As Solid = CreateSolidFormCurve(m_activeDoc, lineCurve, 0.25, 65, New XYZ(0, 0, 1))
                        GetElementByInteserct(m_activeDoc, GetType(Floor), lineSolid, floors, hostFloorIds)
                        ' A helper with no slab beneath it is deleted on the spot, which is why
                        ' the Finally checks that each id still exists before deleting.
                        If lengthCurve Is Nothing AndAlso floors.Count = 0 Then
                            m_activeDoc.Delete(lineElem.Id)
                        Else
                            '查找与跨板面筋所在板相同的板
                            Dim hostFloor As Floor = Nothing
                            ' The host is the first slab under the helper that is also under the
                            ' span bar, so the distribution bar stays in the same slab as the bar
                            ' it crosses.
                            For Each fl As Element In floors
                                For Each fjf As Element In fjFloors
                                    If fjf.Id = fl.Id Then
                                        hostFloor = CType(fl, Floor)
                                        Exit For
                                    End If
                                Next
                                If hostFloor IsNot Nothing Then
                                    Exit For
                                End If
                            Next
                            If lengthCurve Is Nothing AndAlso hostFloor Is Nothing Then
                                Continue For
                            End If
                            Dim fbCurve As Curve = Nothing
                            Dim fbLine As DetailCurve = Nothing
                            ' Without a length curve the bar is the helper clipped to that slab; a
                            ' helper with no clipped piece is skipped.
                            If lengthCurve Is Nothing Then
                                fbCurve = GetCurveInFloor(m_activeDoc, lineElem.GeometryCurve, hostFloor)
                                If fbCurve Is Nothing Then
                                    Continue For
                                End If
                                fbLine = m_activeDoc.Create.NewDetailCurve(m_activeDoc.ActiveView, fbCurve)
                            Else
                                Dim vLine As XYZ = lineElem.GeometryCurve.GetEndPoint(1) - lineElem.GeometryCurve.GetEndPoint(0)
                                Dim vLength As XYZ = lengthCurve.GetEndPoint(1) - lengthCurve.GetEndPoint(0)
                                fbCurve = lineElem.GeometryCurve
                                Dim angle As Double = vLine.AngleTo(vLength)
                                ' With a length curve the helper is first flipped if needed so
                                ' that the angle between them is at most a quarter turn; a right
                                ' angle is refused with a message.
                                If angle > 0.5 * Math.PI Then
                                    angle = Math.PI - angle
                                    fbCurve = ReverseCurve(lineElem.GeometryCurve)
                                End If
                                If double_equals(angle, 0.5 * Math.PI) Then
                                    MsgBox("绘制错误！", , "提示：")
                                    Continue For
                                End If
                                ' The target length is the length curve projected onto the helper
                                ' direction: length 10 at an angle of 60° gives 10 × cos 60° = 5.
                                Dim extLength As Double = lengthCurve.Length * Math.Cos(angle)
                                ' The bar is moved to start at the length curve's start and then
                                ' extended by the difference, so that its length becomes the
                                ' projected length.
                                Dim offset As XYZ = lengthCurve.GetEndPoint(0) - fbCurve.GetEndPoint(0)
                                fbCurve = fbCurve.CreateTransformed(Transform.CreateTranslation(offset))
                                fbCurve = ExtendCurve(fbCurve, extLength - fbCurve.Length, 1)
                                vLine = lineElem.GeometryCurve.GetEndPoint(1) - lineElem.GeometryCurve.GetEndPoint(0)
                                vLength = fbCurve.GetEndPoint(0) - lineElem.GeometryCurve.GetEndPoint(0)
                                angle = vLine.AngleTo(vLength)
                                If angle > 0.5 * Math.PI Then
                                    angle = Math.PI - angle
                                    vLine = -vLine
                                End If
                                ' The new start is projected back onto the helper's own line, and
                                ' the bar is shifted onto that foot point so it lies on the drawn
                                ' helper.
                                Dim projLength As Double = vLength.GetLength * Math.Cos(angle)
                                Dim footPoint As XYZ = lineElem.GeometryCurve.GetEndPoint(0) + vLine.Normalize * projLength
                                offset = footPoint - fbCurve.GetEndPoint(0)
                                fbCurve = fbCurve.CreateTransformed(Transform.CreateTranslation(offset))
                                fbLine = m_activeDoc.Create.NewDetailCurve(m_activeDoc.ActiveView, fbCurve)
                            End If
                            Dim n_flag As Integer = 0, v As Double = 0.0
                            Dim v_X As XYZ = XYZ.BasisX
                            Dim v_Y As XYZ = XYZ.BasisY
                            ' Only straight bars are labelled and given symbols; other curve types
                            ' are skipped.
                            If fbCurve.GetType = GetType(Line) Then
                                v_X = CType(fbCurve, Line).Direction
                                v_Y = MatrixRotationOnZ(v_X, -0.5 * Math.PI)
                            Else
                                Continue For
                            End If
                            Dim txType As TextNoteType = CType(m_activeDoc.GetElement(typeId), TextNoteType)
                            Dim pont As XYZ = (fbCurve.GetEndPoint(0) + fbCurve.GetEndPoint(1)) / 2 - v_Y * 0.6 * n_flag + v * v_Y
                            Dim tx As TextNote = Nothing
                            tx = NewTextNote(m_activeDoc, targetView, txType, pont, v_X, v_Y, fbType.Length * 0.005, TextAlignFlags.TEF_ALIGN_CENTER, fbType)
                            tx.TextNoteType = txType
                            ' Symbol style 3 is used for every distribution bar. The ids below
                            ' take the first four curves LineG returns, so LineG must return at
                            ' least four or the indexing throws into the Catch.
                            Dim rebarCurve As List(Of CurveElement) = RebarComponent.LineG(m_activeDoc, fbLine, 3, 2)
                            '结构钢筋
                            If cate IsNot Nothing Then
                                CType(fbLine, CurveElement).LineStyle = cate.GetGraphicsStyle(GraphicsStyleType.Projection)
                                For Each cu As CurveElement In rebarCurve
                                    cu.LineStyle = cate.GetGraphicsStyle(GraphicsStyleType.Projection)
                                Next
                            End If
                            Dim ids As New List(Of ElementId)
                            ids.Add(fbLine.Id)
                            ids.Add(rebarCurve(0).Id)
                            ids.Add(rebarCurve(1).Id)
                            ids.Add(rebarCurve(2).Id)
                            ids.Add(rebarCurve(3).Id)
                            If tx IsNot Nothing Then
                                ids.Add(tx.Id)
                            End If
                        End If
                    End If
                Next
                Dim fjElem As Element = doc.GetElement(FJId)
                If fjElem IsNot Nothing Then
                    SetProperValue(fjElem, m_activeDoc, "对应分布筋", fbIds)
                End If
            Catch ex As Exception
                MsgBox("成组异常", , "异常")
            Finally
                ' Runs whatever happened above, so no helper line outlives this routine.
                For Each lid As ElementId In LineIds
                    Dim lineEl As Element = m_activeDoc.GetElement(lid)
                    If lineEl IsNot Nothing Then
                        m_activeDoc.Delete(lid)
                    End If
                Next
            End Try
        End If
    End Sub
    ''' <summary>
    ''' 新建组 放射筋
    ''' </summary>
    ''' <param name="lineId"></param>
    Private Sub NewGroup_FSJ(lineId As ElementId)
        ' Radial bars use symbol style 1 and are not clipped: the drawn curve is a copy of the
        ' sketched one.
        Dim n As Integer = 1
        Dim cate As Category = Nothing
        If doc.Settings.Categories(BuiltInCategory.OST_Lines).SubCategories.Contains(m_GJClassName) Then
            cate = doc.Settings.Categories(BuiltInCategory.OST_Lines).SubCategories(m_GJClassName)
        End If
        Dim elemType = doc.GetElement(m_TypeId)
        Dim reType = GetPropertyValue(elemType, "钢筋型号", doc)
        If reType = "" Then
            MsgBox("钢筋信息不完整！", , "提示：")
            Return
        Else
            reType = elemType.Name & ":" & reType
        End If

        Try
            Dim curveElem = TryCast(doc.GetElement(lineId), CurveElement)
            If curveElem Is Nothing Then
                Return
            End If
            Dim hostLevel As Level = GetFloorLevel(doc, doc.ActiveView.GenLevel)
            If hostLevel Is Nothing Then
                MsgBox("请先设置楼层。", , "提示：")
                Return
            End If
            Dim hostFloorIds = RevitClass.GetEelementIdByClassName_UnHide(doc, m_HostClassName, hostLevel)
            Dim maxFloors As New List(Of Element)
            Dim theCurve As Curve = curveElem.GeometryCurve
            '-----------移动筏板上表面到于拾取点同高
            If m_HostClassName = "筏板基础" Then
                theCurve = theCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, -35)))
            End If
            '-----------
            Dim creatSolid As Solid = CreateSolidFormCurve(doc, theCurve, 1, 65, New XYZ(0, 0, 1))
            GetElementByInteserct(doc, GetType(Floor), creatSolid, maxFloors, hostFloorIds)
            If maxFloors.Count = 0 Then
                MsgBox("请确认该位置有" & m_HostClassName & "！", , "提示：")
                Return
            End If
            Dim maxFloor As Floor = Nothing
            Dim maxZ As Double = -9999
            ' Only one host is kept; because a height must beat the maximum by more than 0.0001,
            ' the first of several tied slabs wins, measured with side -1.
            For Each maxf As Floor In maxFloors
                Dim height As Double = GetFloorElevation(doc, maxf, -1)
                If height > maxZ + 0.0001 Then
                    maxZ = height
                    maxFloor = maxf
                End If
            Next
            Dim num As Integer = 0, v As Double = 0.0
            Dim v_X As XYZ = XYZ.BasisX
            Dim v_Y As XYZ = XYZ.BasisY
            ' A curved sketch returns here, before any element is created; the Finally still
            ' deletes it.
            If curveElem.GeometryCurve.GetType = GetType(Line) Then
                v_X = CType(curveElem.GeometryCurve, Line).Direction
                v_Y = MatrixRotationOnZ(v_X, -0.5 * Math.PI)
            Else
                Return
            End If
            Dim txType As TextNoteType = CType(doc.GetElement(m_TypeId), TextNoteType)
            Dim pont As XYZ = (curveElem.GeometryCurve.GetEndPoint(0) + curveElem.GeometryCurve.GetEndPoint(1)) / 2 - v_Y * m_TextSpace * num + v * v_Y
            ' The label is created before the detail curve; both use the sketched geometry, so the
            ' label sits at the sketch midpoint.
            Dim tx As TextNote = NewTextNote(doc, doc.ActiveView, txType, pont, v_X, v_Y, reType.Length * 0.005, TextAlignFlags.TEF_ALIGN_CENTER, reType)
            tx.TextNoteType = txType
            Dim bimLine As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, curveElem.GeometryCurve)
            Dim rebarCurve As List(Of CurveElement) = RebarComponent.LineG(doc, bimLine, n, 2)
            '结构钢筋
            If cate IsNot Nothing Then
                CType(bimLine, CurveElement).LineStyle = cate.GetGraphicsStyle(GraphicsStyleType.Projection)
                For Each cu As CurveElement In rebarCurve
                    cu.LineStyle = cate.GetGraphicsStyle(GraphicsStyleType.Projection)
                Next
            End If
            '组
            Dim group As New GroupData
            group.GroupIds = New List(Of ElementId)
            group.GroupIds.Add(bimLine.Id)
            For Each cu As Element In rebarCurve
                group.GroupIds.Add(cu.Id)
            Next
            group.GroupIds.Add(tx.Id)
            group.HostElems = New List(Of Element)
            ' The group has exactly one host, the single highest slab.
            group.HostElems.Add(maxFloor)
            group.GJClassName = m_GJClassName
            m_GroupCol.Add(group)
        Catch ex As Exception
            MsgBox("成组异常", , "异常")
        Finally
            doc.Delete(lineId)
        End Try
    End Sub
    ''' <summary>
    ''' 新建组 板带
    ''' </summary>
    ''' <param name="lineId"></param>
    Private Sub NewGroup_BD(lineId As ElementId)
        '柱上板带  板面筋  引出2根
        Dim cate As Category = Nothing
        ' Every band class takes its line style from the 柱上板带 sub-category, not from its own class
        ' name.
        If doc.Settings.Categories(BuiltInCategory.OST_Lines).SubCategories.Contains("柱上板带") Then
            cate = doc.Settings.Categories(BuiltInCategory.OST_Lines).SubCategories("柱上板带")
        End If
        ' The label shows only the type name, with no 钢筋型号 part, so no completeness check is made
        ' for this class.
        Dim rebarType As String = doc.GetElement(m_TypeId).Name
        ' The band width property is read as a number and divided by 304.8, so a stored value of
        ' 1524 becomes a width of 5.0; a value that is not numeric throws here, outside the Try.
        Dim bandWidth = CDbl(GetProperValue(doc.GetElement(m_TypeId), doc, "板带宽度")) / 304.8

        Try
            Dim curveE = doc.GetElement(lineId)
            Dim curveElem = TryCast(curveE, CurveElement)
            If curveElem Is Nothing Then
                Return
            End If
            Dim hostLevel As Level = GetFloorLevel(doc, doc.ActiveView.GenLevel)
            If hostLevel Is Nothing Then
                MsgBox("请先设置楼层。", , "提示：")
                Return
            End If
            Dim hostFloorIds = RevitClass.GetEelementIdByClassName_UnHide(doc, m_HostClassName, hostLevel)
            ' Filled by GetElementByInteserct; an empty result returns silently.
            Dim maxFloors As IList(Of Element) = Nothing
            Dim theCurve As Curve = curveElem.GeometryCurve
            '-----------移动筏板上表面到于拾取点同高
            If m_HostClassName = "筏板基础" Then
                theCurve = theCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, -35)))
            End If
            '-----------
            Dim creatSolid = CreateSolidFormCurve(doc, theCurve, 1, 65, New XYZ(0, 0, 1))

            GetElementByInteserct(doc, GetType(Floor), creatSolid, maxFloors, hostFloorIds)
            If maxFloors.Count = 0 Then
                Return
            End If
            Dim elems As New List(Of Element)
            Dim maxZ As Double = -9999
            For Each maxf As Floor In maxFloors
                ' Ties for the highest slab (side -1) are all kept as hosts, using the same margin
                ' rule as the other routines.
                Dim height As Double = GetFloorElevation(doc, maxf, -1)
                If height > maxZ + 0.0001 Then
                    maxZ = height
                    elems.Clear()
                    elems.Add(maxf)
                ElseIf double_equals(height, maxZ) Then
                    elems.Add(maxf)
                End If
            Next
            Dim num As Integer = 0, v As Double = 0.0
            Dim v_X As XYZ = XYZ.BasisX
            Dim v_Y As XYZ = XYZ.BasisY
            ' Only straight band lines are handled; others return and keep the sketched line as it
            ' is, since this routine has no Finally that deletes it.
            If curveElem.GeometryCurve.GetType = GetType(Line) Then
                v_X = CType(curveElem.GeometryCurve, Line).Direction
                v_Y = MatrixRotationOnZ(v_X, -0.5 * Math.PI)
            Else
                Return
            End If
            Dim txType As TextNoteType = CType(doc.GetElement(m_TypeId), TextNoteType)
            Dim pont As XYZ = (curveElem.GeometryCurve.GetEndPoint(0) + curveElem.GeometryCurve.GetEndPoint(1)) / 2 - v_Y * m_TextSpace * num + v * v_Y
            Dim tx As TextNote = NewTextNote(doc, doc.ActiveView, txType, pont, v_X, v_Y, rebarType.Length * 0.005, TextAlignFlags.TEF_ALIGN_CENTER, rebarType)
            tx.TextNoteType = txType

            '画板带线
            Dim bmlines As List(Of CurveElement) = LineBD(doc, CType(curveElem, DetailCurve), bandWidth)
            '结构钢筋
            If cate IsNot Nothing Then
                ' The sketched line itself is restyled and becomes the band's centreline inside
                ' the group.
                curveElem.LineStyle = cate.GetGraphicsStyle(GraphicsStyleType.Projection)
                bmlines(0).LineStyle = cate.GetGraphicsStyle(GraphicsStyleType.Projection)
                bmlines(1).LineStyle = cate.GetGraphicsStyle(GraphicsStyleType.Projection)
                bmlines(2).LineStyle = cate.GetGraphicsStyle(GraphicsStyleType.Projection)
                bmlines(3).LineStyle = cate.GetGraphicsStyle(GraphicsStyleType.Projection)
            End If
            Dim group As New GroupData
            group.GroupIds = New List(Of ElementId)
            ' The group lists the sketched line, the four outline curves and the label, in that
            ' order.
            group.GroupIds.Add(curveElem.Id)
            group.GroupIds.Add(bmlines(0).Id)
            group.GroupIds.Add(bmlines(1).Id)
            group.GroupIds.Add(bmlines(2).Id)
            group.GroupIds.Add(bmlines(3).Id)
            group.GroupIds.Add(tx.Id)
            group.HostElems = elems
            group.GJClassName = m_GJClassName
            m_GroupCol.Add(group)
        Catch ex As Exception
            MsgBox("成组异常", , "异常")
        End Try
    End Sub
    ''' <summary>
    ''' Draws a rectangle of width kd centred on the line: two copies offset kd/2 to each side, and
    ''' two end lines joining their starts and their ends.
    ''' </summary>
    Private Function LineBD(doc As Document, dLine As DetailCurve, kd As Double) As List(Of CurveElement)
        Dim rec As New List(Of CurveElement)
        Dim oLine As Line = CType(dLine.GeometryCurve, Line)
        '旋转90度并平移
        Dim org As Curve = oLine.CreateTransformed(Transform.CreateRotation(New XYZ(0, 0, 1), 0.5 * Math.PI))
        ' Example: the line (0,0)-(10,0) rotates to (0,0)-(0,10), so v is (0,-1) and v2 is (0,1);
        ' with kd 4 the sides lie at y = -2 and y = 2, and the ends run from (0,-2) to (0,2) and
        ' from (10,-2) to (10,2).
        Dim v As XYZ = (org.GetEndPoint(0) - org.GetEndPoint(1)).Normalize
        Dim v2 As XYZ = (org.GetEndPoint(1) - org.GetEndPoint(0)).Normalize
        ' curve1 and curve2 keep the original direction, so their start points pair up for c1 and
        ' their end points for c2.
        Dim curve1 As Curve = oLine.CreateTransformed(Transform.CreateTranslation(v * kd / 2))
        Dim curve2 As Curve = oLine.CreateTransformed(Transform.CreateTranslation(v2 * kd / 2))
        Dim c1 As Curve = Line.CreateBound(curve1.GetEndPoint(0), curve2.GetEndPoint(0))
        Dim c2 As Curve = Line.CreateBound(curve1.GetEndPoint(1), curve2.GetEndPoint(1))
        Dim bimLine1 As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, curve1)
        Dim bimLine2 As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, curve2)
        Dim bimLine3 As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, c1)
        Dim bimLine4 As DetailCurve = doc.Create.NewDetailCurve(doc.ActiveView, c2)
        ' The returned order is side, side, start end, finish end, matching the indexes
        ' NewGroup_BD uses.
        rec.Add(bimLine1)
        rec.Add(bimLine2)
        rec.Add(bimLine3)
        rec.Add(bimLine4)
        Return rec
    End Function

#End Region

#Region "计算延伸部分的曲线"

    ''' <summary>
    ''' 获得延伸到支座外的线
    ''' </summary>
    ''' <param name="doc">doc</param>
    ''' <param name="srcCurve">从doc中获取得曲线</param>
    Private Function GetCurveOutBeam(doc As Document, srcCurve As Curve,
                                     beams As List(Of Element), typeId As ElementId, ByRef newCurve As Curve) As Boolean

        '先把线画长
        Dim e_curve As Curve = ExtendCurve(srcCurve, 3, 2)
        ' The midpoint of the sketched line serves as the reference for which end each beam
        ' belongs to and for which intersection is farther out.
        Dim center As XYZ = (srcCurve.GetEndPoint(0) + srcCurve.GetEndPoint(1)) / 2
        Dim v0 As XYZ = srcCurve.GetEndPoint(0) - center
        Dim v1 As XYZ = srcCurve.GetEndPoint(1) - center
        Dim newPont0 As XYZ = Nothing
        Dim newPont1 As XYZ = Nothing
        ' Each support beam can move at most one end of the bar; a beam whose side curves miss the
        ' extended line is skipped.
        For Each beam As Element In beams
            '梁的中心线
            Dim theType = doc.GetElement(typeId)
            Dim Curve_beam As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(beam)
            ' The beam centreline and its two top side curves are dropped or raised to the Z of
            ' the sketch start, so the plan intersections with the bar can be found.
            Dim ts As Transform = Transform.CreateTranslation(New XYZ(0, 0, srcCurve.GetEndPoint(0).Z - Curve_beam.GetEndPoint(0).Z))
            Curve_beam = Curve_beam.CreateTransformed(ts)
            Dim soliF As CurveArray = GetUpFaceSideCurves(doc, beam)
            ts = Transform.CreateTranslation(New XYZ(0, 0, srcCurve.GetEndPoint(0).Z - soliF(0).GetEndPoint(0).Z))
            soliF(0) = soliF(0).CreateTransformed(ts)
            soliF(1) = soliF(1).CreateTransformed(ts)
            Dim p0_ As XYZ = XYZ.Zero
            Dim p1_ As XYZ = XYZ.Zero
            Dim face_solidF As XYZ = XYZ.Zero
            Dim re As IntersectionResultArray = Nothing
            soliF(0).Intersect(e_curve, re)
            If re Is Nothing Then
                Continue For
            Else
                p0_ = re(0).XYZPoint
            End If
            soliF(1).Intersect(e_curve, re)
            If re Is Nothing Then
                Continue For
            Else
                p1_ = re(0).XYZPoint
            End If
            Curve_beam.Intersect(e_curve, re)
            face_solidF = re(0).XYZPoint
            Dim newp As XYZ = XYZ.Zero
            ' The bar stops at the centreline point when m_c_type is 1; otherwise it stops at
            ' whichever side intersection lies farther from the midpoint, the beam's outer face.
            If m_c_type = 1 Then
                newp = face_solidF
            Else
                If center.DistanceTo(p0_) > center.DistanceTo(p1_) Then
                    newp = p0_
                Else
                    newp = p1_
                End If
            End If
            Dim f1 As Boolean = False
            Dim f2 As Boolean = False
            ' The beam belongs to end 0 or end 1 when the direction from the midpoint to its
            ' centreline point is within 0.1 radian of the direction to that end.
            Dim t As XYZ = face_solidF - center
            If t.AngleTo(v0) < 0.1 Then
                f1 = True
            End If
            If t.AngleTo(v1) < 0.1 Then
                f2 = True
            End If
            ' The overhang lengths come from the 左挑长 and 右挑长 type properties, converted with CInt
            ' and divided by 304.8.
            Dim leftLength As Double = CInt(GetProperValue(theType, doc, "左挑长")) / 304.8
            Dim rightLength As Double = CInt(GetProperValue(theType, doc, "右挑长")) / 304.8
            Dim l As Double = 0
            Dim t2 As XYZ = newp - center
            ' The overhang is picked by the side in X: an angle to BasisX under a quarter turn
            ' takes the right length, over it the left; a vertical direction takes the left length
            ' when Y is negative and the right length otherwise.
            Dim angle As Double = t2.AngleTo(XYZ.BasisX)
            If double_equals(angle, 0.5 * Math.PI) Then
                If t2.Y < 0 Then l = leftLength Else l = rightLength
            Else
                If angle < 0.5 * Math.PI Then
                    l = rightLength
                ElseIf angle > 0.5 * Math.PI Then
                    l = leftLength
                End If
            End If
            ' The bar from newp toward the far end is lengthened at its start by the overhang;
            ' when several beams lie on this side, the point farthest from the midpoint is kept.
            If f1 Then
                Dim c1 As Curve = Line.CreateBound(newp, e_curve.GetEndPoint(1))
                Dim g_c1 As Curve = ExtendCurve(c1, l, 0)
                If newPont0 Is Nothing Then
                    newPont0 = g_c1.GetEndPoint(0)
                Else
                    Dim j As XYZ = g_c1.GetEndPoint(0)
                    If j.DistanceTo(center) > newPont0.DistanceTo(center) Then
                        newPont0 = j
                    End If
                End If
            ElseIf f2 Then
                Dim c1 As Curve = Line.CreateBound(e_curve.GetEndPoint(0), newp)
                Dim g_c1 As Curve = ExtendCurve(c1, l, 1)
                If newPont1 Is Nothing Then
                    newPont1 = g_c1.GetEndPoint(1)
                Else
                    Dim j As XYZ = g_c1.GetEndPoint(1)
                    If j.DistanceTo(center) > newPont1.DistanceTo(center) Then
                        newPont1 = j
                    End If
                End If
            End If
        Next
        ' Both ends must have been set by some beam; if a side found no beam its point stays
        ' Nothing, creating the line fails, and NewGroup_KBMJ's Catch reports it.
        newCurve = Line.CreateBound(newPont0, newPont1)
        ' The result always comes back as True; the bar itself is returned through newCurve.
        Return True
    End Function
#End Region

    Public Function GetAdditionalInformation() As String Implements Autodesk.Revit.DB.IUpdater.GetAdditionalInformation
        Return "线"
    End Function

    Public Function GetChangePriority() As Autodesk.Revit.DB.ChangePriority Implements Autodesk.Revit.DB.IUpdater.GetChangePriority
        ' The integer 15 is converted to the ChangePriority enumeration that Revit uses to order
        ' updaters.
        Return 15
    End Function

    Public Function GetUpdaterId() As Autodesk.Revit.DB.UpdaterId Implements Autodesk.Revit.DB.IUpdater.GetUpdaterId
        ' Revit registers and finds this updater by this id, which both constructors create from
        ' the same GUID.
        Return Me.m_updaterId
    End Function

    Public Function GetUpdaterName() As String Implements Autodesk.Revit.DB.IUpdater.GetUpdaterName
        Return "Line Updater For Rebar ."
    End Function
End Class
