' Creates decoration data in the active Revit document in two ways. For rooms the user picks, it
' draws detail curves along each room's merged boundary, then groups them through NewGroup1 or
' NewGroup2 according to m_classId. For levels, it gathers wall and separation-line ids, gets
' outer wall curves from GetOutWallCurves, and creates one decoration wall per curve through
' NewDecorateWall. Each level's work runs in its own Start/Commit pairs: creation first, then
' InspectDWallLocation, and InspectRepeat once after all levels. Shared state comes from the rest
' of the partial Decorate class (m_activeDoc, m_uidoc, m_classId, m_TypeId, m_LineIds). Levels
' with no usable curves are reported as CheckResult entries in the caller's list.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports ComponentFunctionLib.GeometryClass
Imports ComponentFunctionLib.GeometryMath
Imports RevitLibIxreVik
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.GetRevitElementClass

Partial Public Class Decorate


#Region "新建区间的边线"
    ''' <summary>
    ''' 重新将选择房间的空间区间进行绘制
    ''' </summary>
    Public Shared Sub NewLinesForRoom()
        ' Per room, this clears the room's earlier data for the current decoration name, merges
        ' its boundary segments, and draws detail curves whose ids collect in m_LineIds. It then
        ' commits and restarts the room's transaction so the grouping step works on curves that
        ' already exist.
        Dim selectRef As IList(Of Reference)
        Dim roomlist = New List(Of Element)
        Try
            ' PickObjects throws when the user cancels the pick, so the catch ends the command
            ' before any transaction is opened.
            selectRef = m_uidoc.Selection.PickObjects(ObjectType.Element, New RoomSelectFilter(), "选择房间")
        Catch ex As Exception
            Return
        End Try

        For Each element As Reference In selectRef
            Dim elem_ As Element = m_activeDoc.GetElement(element.ElementId)
            ' Only elements whose category integer id equals this fixed value are kept. The typed
            ' For Each over roomlist below casts each entry to Room and depends on this check.
            If elem_.Category.Id.IntegerValue = -2000160 Then
                roomlist.Add(elem_)
            End If
        Next

        Dim lines As List(Of ElementId)

        If roomlist.Count = 0 Then
            Return

        Else
            For Each room As Room In roomlist


                lines = New List(Of ElementId)
                ' Each room gets its own transaction object, so a failure on one room rolls back
                ' only that room's work.
                Dim transactionForModify As Transaction = New Transaction(m_activeDoc, "NewDetailCurve")
                transactionForModify.Start()

                ' Maps the current class id to the decoration name that ClearRoomDecorateData
                ' uses. For any class id not listed here, decorateName stays Nothing.
                Dim decorateName As String = Nothing
                    Select Case m_classId
                    Case Is = tpClassid
                        decorateName = "天棚"
                    Case Is = ldmClassid
                        decorateName = "楼地面"
                    Case Is = tjxClassid
                        decorateName = "踢脚线"
                    Case Is = nqmClassid
                        decorateName = "内墙面"
                    Case Is = qqClassid
                        decorateName = "墙裙"

                End Select

                ' Runs inside the room's transaction, before any new curve is drawn, so a rollback
                ' below also restores the cleared data.
                DecorateData.ClearRoomDecorateData(m_activeDoc, room, decorateName)
                Dim avset As AreaVolumeSettings = _
                    AreaVolumeSettings.GetAreaVolumeSettings(m_activeDoc)

                ' The boundary location comes from the document's area and volume settings for
                ' rooms, so the curves follow the same boundary the project uses for room
                ' measurement.
                Dim opt As New SpatialElementBoundaryOptions
                opt.StoreFreeBoundaryFaces = True
                opt.SpatialElementBoundaryLocation = avset.GetSpatialElementBoundaryLocation(SpatialElementType.Room)
                ' Each inner list is one boundary loop of the room. A room with no boundary
                ' returns Nothing or an empty list, and the drawing step is then skipped.
                Dim segs As IList(Of IList(Of BoundarySegment)) = room.GetBoundarySegments(opt)

                If Not segs Is Nothing Then
                    If segs.Count <> 0 Then
                        Dim CurveInfo As List(Of BoundarySegmentEx) = Nothing
                        ' A Nothing result is treated as an open boundary and reported to the user
                        ' with the message box below.
                        CurveInfo = MergeBoundarySegments(segs)

                        If CurveInfo Is Nothing Then
                            MsgBox("房间 墙体未闭合！", MsgBoxStyle.OkOnly, "提示")
                            transactionForModify.RollBack()
                            ' Exit Sub ends the whole command, not just this room. Rooms committed
                            ' earlier keep their curves, and later rooms are not processed.
                            Exit Sub
                        End If


                        Select Case m_classId
                            ' For tpClassid, ldmClassid and tjxClassid, every merged segment
                            ' becomes a detail curve in the active view, whatever element bounds
                            ' it.
                            Case Is = tpClassid, ldmClassid, tjxClassid
                                For Each ele As BoundarySegmentEx In CurveInfo
                                    Dim line As DetailCurve = m_activeDoc.Create.NewDetailCurve(m_activeDoc.ActiveView, ele.Curve)
                                    m_LineIds.Add(line.Id)
                                Next
                            ' For nqmClassid and qqClassid, only Wall segments are drawn. The
                            ' wall's "墙体材质" value must equal the type's "依附墙体材质", or that value
                            ' must be "所有墙体通用". Segments with no element, no "构件类型" value, or the
                            ' value "幕墙" are skipped.
                            Case Is = nqmClassid, qqClassid
                                Dim decorateNewtype As Element = m_activeDoc.GetElement(m_TypeId)
                                If decorateNewtype Is Nothing Then
                                    transactionForModify.RollBack()
                                    ' A missing decoration type rolls back this room and ends the
                                    ' whole command, like the open-boundary case.
                                    Exit Sub
                                End If
                                Dim q As String = GetPropertyValue(decorateNewtype, "依附墙体材质", m_activeDoc)
                                '内墙面和墙裙不覆盖房间的边界线
                                For Each ele As BoundarySegmentEx In CurveInfo
                                    If ele.Element Is Nothing Then Continue For
                                    Dim PZSS As String = RevitDBOClass.GetProperValue(ele.Element, m_activeDoc, "构件类型")
                                    If PZSS Is Nothing OrElse PZSS = "幕墙" Then Continue For

                                    Dim WallType As String = ""
                                    ' This is an exact runtime type comparison. Any element whose
                                    ' type is not Wall, such as a separation line, is skipped.
                                    If ele.Element.GetType Is GetType(Wall) Then
                                        WallType = GetPropertyValue(ele.Element, "墙体材质", m_activeDoc)
                                    Else
                                        Continue For
                                    End If

                                    ' Example: a type set to "所有墙体通用" draws every qualifying wall
                                    ' segment. A type set to one material draws only walls whose
                                    ' "墙体材质" matches it exactly.
                                    If q = "所有墙体通用" OrElse q = WallType Then
                                        Dim line As DetailCurve = m_activeDoc.Create.NewDetailCurve(m_activeDoc.ActiveView, ele.Curve)
                                        m_LineIds.Add(line.Id)
                                    End If
                                Next


                        End Select

                    End If

                End If
                ' Committing here makes the new detail curves part of the document before the same
                ' transaction object is started again for grouping.
                transactionForModify.Commit()
                transactionForModify.Start()


                ' tpClassid, ldmClassid and wmClassid use NewGroup2, and the longer list uses
                ' NewGroup1. Any other class id creates no group, but the transaction is still
                ' committed.
                Select Case m_classId
                    Case Is = tpClassid, ldmClassid, wmClassid
                        NewGroup2(m_LineIds, m_TypeId, m_activeDoc.ActiveView, room)
                    Case Is = tjxClassid, nqmClassid, qqClassid, wqmClassid, lczsClassid,
                    dlzmClassid, dtjbClassid, zbwClassid, lbwClassid, wqfsClassid
                        NewGroup1(m_LineIds, m_TypeId, m_activeDoc.ActiveView, room)

                End Select
                transactionForModify.Commit()
            Next
        End If


    End Sub
#End Region

#Region "计算曲线"

    ''' <summary>
    ''' Builds a four-curve outline of a wall strip from inCurve and height. The top curve is
    ''' inCurve lifted by height and passed through ReverseCurve. line2 joins the bottom end to the
    ''' top curve's start, and line1 joins the top curve's end back to the bottom start.
    ''' </summary>
    Private Shared Function GetDecorateWallCurves(doc As Document, inCurve As Curve, height As Double, HostElem As Element) As List(Of Curve)
        Dim curves As New List(Of Curve)
        ' For a Nothing host, TypeOf gives False, so both conditions hold and an empty list is
        ' returned.
        If HostElem Is Nothing AndAlso Not TypeOf HostElem Is Wall Then
            Return curves
        End If
        Dim keCurves As New List(Of Curve)
        Dim bottomCurve As Curve = inCurve
        ' Example: inCurve from (0,0,0) to (10,0,0) with height 3 gives a top curve from (0,0,3)
        ' to (10,0,3) before ReverseCurve is applied.
        Dim topCurve As Curve = inCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, height)))
        topCurve = ReverseCurve(topCurve)
        Dim line1 As Line = CreateLine(topCurve.GetEndPoint(1), bottomCurve.GetEndPoint(0))
        Dim line2 As Line = CreateLine(bottomCurve.GetEndPoint(1), topCurve.GetEndPoint(0))

        If bottomCurve IsNot Nothing Then
            keCurves.Add(bottomCurve)
        End If
        If topCurve IsNot Nothing Then
            keCurves.Add(topCurve)
        End If
        If line1 IsNot Nothing Then
            keCurves.Add(line1)
        End If
        If line2 IsNot Nothing Then
            keCurves.Add(line2)
        End If

        ' A host that is not a Wall gets the four curves in loop order: bottom, line2, top, line1.
        If Not TypeOf HostElem Is Wall Then
            curves.Add(bottomCurve)
            curves.Add(line2)
            curves.Add(topCurve)
            curves.Add(line1)
            Return curves
        End If

        Dim face As Face = Nothing
        ' The two calls with 0 and 1 fetch the wall's two side faces. The first one that
        ' bottomCurve touches is used for the edge-loop sorting.
        Dim face1 As Face = GetWallSideFace(doc, HostElem, 0)
        Dim face2 As Face = GetWallSideFace(doc, HostElem, 1)
        Dim RI As IntersectionResultArray = Nothing
        If face1.Intersect(bottomCurve, RI) <> SetComparisonResult.RightEmpty Then
            face = face1
        ElseIf face2.Intersect(bottomCurve, RI) <> SetComparisonResult.RightEmpty Then
            face = face2
        Else
            ' When bottomCurve meets neither side face, the outline comes back in build order
            ' (bottom, top, line1, line2), which differs from the order used for non-wall hosts.
            Return keCurves
        End If

        ' The box spans the X and Y range of the two start points, with Z running from the bottom
        ' start to the top start. Example: if the start points are (0,0,0) and (10,0,3), then pmin
        ' is (0,0,0) and pmax is (10,0,3).
        Dim pmin As New XYZ(Math.Min(bottomCurve.GetEndPoint(0).X, topCurve.GetEndPoint(0).X),
                            Math.Min(bottomCurve.GetEndPoint(0).Y, topCurve.GetEndPoint(0).Y),
                            bottomCurve.GetEndPoint(0).Z)
        Dim pmax As New XYZ(Math.Max(bottomCurve.GetEndPoint(0).X, topCurve.GetEndPoint(0).X),
                            Math.Max(bottomCurve.GetEndPoint(0).Y, topCurve.GetEndPoint(0).Y),
                            topCurve.GetEndPoint(0).Z)

        Dim curveArrArray As New CurveArrArray
        Dim weikeCurveArrArray As New CurveArrArray

        ' Each edge loop of the chosen face goes into one of two arrays, depending on whether
        ' EdgeArrInBox places it inside the strip's box.
        For Each ea As EdgeArray In face.EdgeLoops
            If EdgeArrInBox(ea, pmin, pmax) Then
                curveArrArray.Append(EdgeArrToCurveArr(ea))
            Else
                weikeCurveArrArray.Append(EdgeArrToCurveArr(ea))
            End If
        Next

        For Each keCurve As Curve In keCurves
        Next

        Return curves
    End Function
#End Region

#Region "新建外墙防水"
    ''' <summary>
    ''' Outer-wall waterproofing: for each level, collects ids of the m_WallClassNames classes plus
    ''' room separation lines, then asks GetOutWallCurves for outer curves at the level's elevation.
    ''' It creates one decoration wall of type m_TypeId per curve.
    ''' </summary>
    Public Shared Function NewOutWallFS(levels As List(Of Level), ByRef crs As List(Of CheckResult)) As List(Of Element)
        ' The same Transaction object is started and committed several times per level, and once
        ' more after the loop.
        Dim tran As New Transaction(m_activeDoc, "New Decorate")
        Dim decorates As New List(Of Element)

        For Each level As Level In levels
            Dim wallids As New List(Of ElementId)

            For Each classname As String In m_WallClassNames
                wallids.AddRange(GetLevelBoxElementIdByClassName(m_activeDoc, classname, level))
            Next
            ' The level filter limits room separation lines to those assigned to this level.
            Dim filter1 As ElementLevelFilter = New ElementLevelFilter(level.Id)
            Dim curve_ids2 As List(Of ElementId) = (New FilteredElementCollector(m_activeDoc)) _
                .OfClass(GetType(CurveElement)).OfCategory(BuiltInCategory.OST_RoomSeparationLines).
                WherePasses(filter1).ToElementIds()
            wallids.AddRange(curve_ids2)
            ' A level with no ids is skipped without a CheckResult. Only an empty curve result is
            ' reported.
            If wallids.Count() = 0 Then
                Continue For
            End If

            Dim wallCurves As New List(Of CustomCurveData)
            ' False is passed as the bIn argument. The curves are written into wallCurves, which
            ' an empty result leaves with zero items.
            GetOutWallCurves(m_activeDoc, wallids, False, wallCurves, level.Elevation)

            If wallCurves.Count = 0 Then


                Dim cr As New CheckResult
                cr.FunctionName = "布置外墙防水"
                cr.FailReason = "未找到闭合区间"
                cr.ProcessingMode =
                    "楼层中存在墙体外边线为非闭合区间，请检查墙体闭合状态或选择其他布置方式。"
                cr.ElemID = level.Id.ToString()
                crs.Add(cr)
                Continue For
            End If

            GetElemIds(level)

            tran.Start()
            For Each curvenew As CustomCurveData In wallCurves
                Dim HostElem As Element = Nothing
                ' A curve without a host id still gets a decoration wall, and NewDecorateWall then
                ' receives Nothing as the host.
                If curvenew.HostElemId IsNot Nothing Then
                    HostElem = m_activeDoc.GetElement(curvenew.HostElemId)
                End If
                Dim decorate As Element = NewDecorateWall(curvenew.Curve, m_TypeId, Nothing, HostElem, Nothing)
                ' Nothing results from NewDecorateWall are dropped, so the returned list holds
                ' only created elements.
                If decorate IsNot Nothing Then
                    decorates.Add(decorate)
                End If
            Next
            tran.Commit()

            ' The location inspection runs in its own transaction, after the creation transaction
            ' has committed.
            tran.Start()
            InspectDWallLocation(wallCurves)
            tran.Commit()

        Next
        tran.Start()
        ' InspectRepeat runs once, after every level, over the combined list of decorations from
        ' all levels.
        InspectRepeat(decorates, True)
        tran.Commit()

        Return decorates
    End Function

#End Region

#Region "新建墙保温"
    ''' <summary>
    ''' Wall insulation: like NewOutWallFS, but it uses m_WallClassNames2, adds no separation lines,
    ''' and passes bIn to GetOutWallCurves. It also splits curves by the host's "构件类型" so that
    ''' m_TypeId_tqbw and m_TypeId_zqbw can be applied separately.
    ''' </summary>
    Public Shared Function NewOutWallBW(levels As List(Of Level), bIn As Boolean, ByRef crs As List(Of CheckResult)) As List(Of Element)
        Dim tran As New Transaction(m_activeDoc, "New Decorate")
        Dim decorates As New List(Of Element)

        For Each level As Level In levels
            Dim wallids As New List(Of ElementId)

            For Each classname As String In m_WallClassNames2
                wallids.AddRange(GetLevelBoxElementIdByClassName(m_activeDoc, classname, level))
            Next

            If wallids.Count() = 0 Then
                Continue For
            End If

            Dim wallCurves As New List(Of CustomCurveData)
            GetOutWallCurves(m_activeDoc, wallids, bIn, wallCurves, level.Elevation)

            If wallCurves.Count = 0 Then

                Dim cr As New CheckResult
                cr.FunctionName = "布置墙保温"
                cr.FailReason = "未找到闭合区间"
                cr.ProcessingMode =
                    "楼层中存在墙体外边线为非闭合区间，请检查墙体闭合状态或选择其他布置方式。"
                cr.ElemID = level.Id.ToString()
                crs.Add(cr)
                Continue For
            End If

            Dim wallCurvesTQ As New List(Of CustomCurveData)
            Dim wallCurvesZQ As New List(Of CustomCurveData)



            For Each customCurve As CustomCurveData In wallCurves
                Dim host As Element = m_activeDoc.GetElement(customCurve.HostElemId)
                Dim htype As String = GetProperValue(host, m_activeDoc, "构件类型")
                ' Hosts with no or empty "构件类型" value get no insulation.
                If htype Is Nothing OrElse htype = "" Then
                    Continue For
                End If

                ' "砼外墙" and "砼内墙" go to the TQ list, and "砌体外墙" and "砌体内墙" go to the ZQ list. Any
                ' other value is dropped, and no curve lands in both lists.
                If htype = "砼外墙" OrElse htype = "砼内墙" Then
                    wallCurvesTQ.Add(customCurve)
                End If
                If htype = "砌体外墙" OrElse htype = "砌体内墙" Then
                    wallCurvesZQ.Add(customCurve)
                End If
            Next

            GetElemIds(level)
            tran.Start()
            ' A list is used only when its type id is set. A set type with an empty list adds a
            ' CheckResult, so one level can report both kinds.
            If m_TypeId_tqbw IsNot Nothing Then
                If wallCurvesTQ.Count = 0 Then

                    Dim cr As New CheckResult
                    cr.FunctionName = "布置墙保温"
                    cr.FailReason = "闭合区间无砼墙"
                    cr.ProcessingMode = "图形在没有找到砼墙类型，请重新设定保温类型或者检查墙体类型。"
                    cr.ElemID = level.Id.ToString()
                    crs.Add(cr)
                End If

                For Each curvenew As CustomCurveData In wallCurvesTQ
                    Dim HostElem As Element = Nothing
                    If curvenew.HostElemId IsNot Nothing Then
                        HostElem = m_activeDoc.GetElement(curvenew.HostElemId)
                    End If
                    Dim decorate As Element = NewDecorateWall(curvenew.Curve, m_TypeId_tqbw, Nothing, HostElem, Nothing)
                    If decorate IsNot Nothing Then
                        decorates.Add(decorate)
                    End If
                Next
            End If

            If m_TypeId_zqbw IsNot Nothing Then
                If wallCurvesZQ.Count = 0 Then

                    Dim cr As New CheckResult
                    cr.FunctionName = "布置墙保温"
                    cr.FailReason = "闭合区间无砖墙"
                    cr.ProcessingMode = "图形在没有找到砖墙类型，请重新设定保温类型或者检查墙体类型。"
                    cr.ElemID = level.Id.ToString()
                    crs.Add(cr)

                End If

                For Each curvenew As CustomCurveData In wallCurvesZQ
                    Dim HostElem As Element = Nothing
                    If curvenew.HostElemId IsNot Nothing Then
                        HostElem = m_activeDoc.GetElement(curvenew.HostElemId)
                    End If
                    Dim decorate As Element = NewDecorateWall(curvenew.Curve, m_TypeId_zqbw, Nothing, HostElem, Nothing)
                    If decorate IsNot Nothing Then
                        decorates.Add(decorate)
                    End If
                Next
            End If
            ' Decorations of both kinds created for this level are committed together.
            tran.Commit()

            tran.Start()
            InspectDWallLocation(wallCurves)
            tran.Commit()

        Next
        tran.Start()
        InspectRepeat(decorates, True)
        tran.Commit()

        Return decorates
    End Function

#End Region

#Region "新建外墙面"
    ''' <summary>
    ''' Outer wall face: for each host wall, picks a type from types by the wall's "墙体材质". Example:
    ''' with types [A general, B brick, C general], a brick wall gets B. A concrete wall gets A,
    ''' because the first "所有墙体通用" type is kept and later general types are ignored.
    ''' </summary>
    Public Shared Function NewWQM(levels As List(Of Level), types As List(Of Element), ByRef crs As List(Of CheckResult)) As List(Of Element)
        Dim tran As New Transaction(m_activeDoc, "New Decorate")
        Dim decorates As New List(Of Element)

        For Each level As Level In levels
            Dim wallids As New List(Of ElementId)

            For Each classname As String In m_WallClassNames4
                wallids.AddRange(GetLevelBoxElementIdByClassName(m_activeDoc, classname, level))
            Next
            ' Ids of the "虚墙" class are added on top of m_WallClassNames4.
            wallids.AddRange(GetLevelBoxElementIdByClassName(m_activeDoc, "虚墙", level))
            Dim filter1 As ElementLevelFilter = New ElementLevelFilter(level.Id)
            Dim curve_ids2 As List(Of ElementId) = (New FilteredElementCollector(m_activeDoc)) _
                .OfClass(GetType(CurveElement)).OfCategory(BuiltInCategory.OST_RoomSeparationLines).
                WherePasses(filter1).ToElementIds()

            wallids.AddRange(curve_ids2)
            ' Unlike the other level routines, an empty id list is reported here as a CheckResult.
            If wallids.Count() = 0 Then
                Dim cr As New CheckResult
                cr.ProcessingMode = "楼层中存在墙体外边线为非闭合区间，请检查墙体闭合状态或选择其他布置方式。"
                cr.FailReason = "未找到闭合区间"
                cr.ElemID = level.Id.ToString
                cr.FunctionName = "布置外墙面"
                crs.Add(cr)
                Continue For
            End If

            Dim wallCurves As New List(Of CustomCurveData)
            GetOutWallCurves(m_activeDoc, wallids, False, wallCurves, level.Elevation)

            If wallCurves.Count = 0 Then
                Dim cr As New CheckResult
                cr.ProcessingMode = "楼层中存在墙体外边线为非闭合区间，请检查墙体闭合状态或选择其他布置方式。"
                cr.FailReason = "未找到闭合区间"
                cr.ElemID = level.Id.ToString
                cr.FunctionName = "布置外墙面"
                crs.Add(cr)
                Continue For

            End If

            tran.Start()

            '获取墙体Id
            Dim wallIds2 As New List(Of Integer)

            For Each cc As CustomCurveData In wallCurves
                Dim host2 As Element = m_activeDoc.GetElement(cc.HostElemId)
                If host2 IsNot Nothing AndAlso TypeOf host2 Is Wall Then
                    If wallIds2.Contains(host2.Id.IntegerValue) = False Then
                        wallIds2.Add(host2.Id.IntegerValue)
                    End If

                End If
            Next

            tran.Commit()

            GetElemIds(level)

            tran.Start()
            For Each customCurve As CustomCurveData In wallCurves
                Dim host As Element = m_activeDoc.GetElement(customCurve.HostElemId)



                Dim htype As String = GetPropertyValue(host, "构件类型", m_activeDoc)
                ' Hosts whose "构件类型" is "虚墙" or "幕墙" are closed into the outline but receive no
                ' decoration.
                If htype = "虚墙" OrElse htype = "幕墙" Then
                    'No need to new decorate 
                    Continue For
                End If

                Dim m As String = ""
                ' The exact Wall type test skips non-wall hosts, such as separation-line curve
                ' elements.
                If host.GetType = GetType(Wall) Then
                    m = GetPropertyValue(host, "墙体材质", m_activeDoc)

                Else
                    Continue For
                End If
                Dim newtype As Element = Nothing
                For Each type As Element In types
                    Dim t1 As String = GetPropertyValue(type, "依附墙体材质", m_activeDoc)
                    ' A general type is kept only as a fallback. An exact material match replaces
                    ' it and stops the search.
                    If t1 = "所有墙体通用" AndAlso newtype Is Nothing Then
                        newtype = type
                    ElseIf t1 = m Then
                        newtype = type
                        Exit For
                    End If
                Next
                ' A wall whose material matches no type, when no general type exists, gets no
                ' decoration.
                If newtype Is Nothing Then
                    Continue For
                End If


                Dim decorate As Element = NewDecorateWall(customCurve.Curve, newtype.Id, Nothing, host, Nothing)
                If decorate IsNot Nothing Then
                    ' The new id is stored on the curve record, so the InspectDWallLocation call
                    ' below receives curves that carry their decoration ids.
                    customCurve.DecorateWallId = decorate.Id
                    decorates.Add(decorate)
                End If

            Next

            tran.Commit()


            tran.Start()
            InspectDWallLocation(wallCurves)
            tran.Commit()

        Next
        tran.Start()
        ' The repeat check covers every level's decorations in one transaction, after the level
        ' loop ends.
        InspectRepeat(decorates, True)
        tran.Commit()

        Return decorates
    End Function
#End Region

#Region "新建地砖基板"
    ''' <summary>
    ''' Returns a new empty list whatever levels holds.
    ''' </summary>
    Public Shared Function NewDTJBForLevel(levels As List(Of Level)) As List(Of Element)
        Dim dtjbs As New List(Of Element)

        Return dtjbs
    End Function
#End Region

End Class
