' Creates decoration elements along Revit room boundaries. NewDecorateElemForRoom maps m_classId
' to a label, walks each room's merged boundary segments, and builds either one floor-style
' element from all segment curves or one decoration wall per segment, adding failures to crs.
' Per-wall records collected in CustomCurveDatas are passed to InspectDWallLocation in a second
' transaction, which also cuts the openings listed in m_OpeningFloorDatas.
' AccordingFaceGetNewCurve, GetallAssemblyFace and GetAllPlanarFaceGroup shift a curve off a host
' face by half a wall type's width, and NewJSJ builds walls along the detail lines in m_LineIds.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI

Imports ComponentFunctionLib
Imports ComponentFunctionLib.GeometryMath
Imports RevitLibIxreVik.RevitFloorClass
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.GeometryElementIOClass
Imports ComponentFunctionLib.GeometryClass
Imports FuncIxreVik.PubModule
Imports System.Windows.Forms
Imports System.Windows
Imports System.IO
Imports ProjectXmlAndImge
Imports ComponentFunctionLib.JudgJIAO
Partial Public Class Decorate

    '按房间边界布置装饰构件
    Public Shared Function NewDecorateElemForRoom(ByVal rooms As List(Of Element), ByRef crs As List(Of CheckResult)) As List(Of Element)
        ' The transaction is started only after the empty-room check. Its first commit covers
        ' element creation and the room data update, and it is started again later for location
        ' inspection and openings.
        Dim tran As New Transaction(m_activeDoc, "New Decorate")

        ' The updater flag stays set while elements are created and is cleared before the function
        ' returns.
        RoomUpdater.m_bNewDreateForRoom = True

        ' The function name serves as the result list, so every early exit returns whatever has
        ' been added so far, in creation order across rooms.
        NewDecorateElemForRoom = New List(Of Element)
        ' Keyed by the room Id string, each value is the list of element ids created for that
        ' room. Collection keys must be unique, so each room is expected only once in rooms.
        Dim roomDecoElemInfo As New Collection
        ' The label is passed to ClearRoomDecorateData and also used to skip clearing for the
        ' elevator-shaft class. It stays Nothing if m_classId matches none of the cases.
        Dim decoStr As String = Nothing
        Select Case m_classId
            Case tpClassid
                decoStr = "天棚"
            Case ldmClassid
                decoStr = "楼地面"
            Case tjxClassid
                decoStr = "踢脚线"
            Case nqmClassid
                decoStr = "内墙面"
            Case qqClassid
                decoStr = "墙裙"
            Case dtjbClassid
                decoStr = "电梯井壁"
        End Select

        ' With no rooms, the empty list from the line above is returned and no transaction is
        ' started.
        If rooms.Count = 0 Then
            Dim tcd As New CheckResult
            tcd.FunctionName = funcName
            tcd.FailReason = "未找到房间名称"
            tcd.ProcessingMode = "图形中没有房间名称，请先定义房间名称或用其他布置方式。"
            tcd.ElemID = ""
            RoomUpdater.m_bNewDreateForRoom = False
            Exit Function
        End If
        Dim CustomCurveDatas = New List(Of CustomCurveData)
        tran.Start()
        For Each room As Architecture.Room In rooms
            ' A room without a level parameter is skipped before any entry is added for it, so the
            ' second loop over rooms also leaves its stored data alone.
            Dim p As Parameter = room.Parameter(BuiltInParameter.ROOM_LEVEL_ID)
            If p Is Nothing Then Continue For
            '获取房间所在楼层
            Dim floor_level As Level = Nothing
            floor_level = GetFloorLevel(m_activeDoc, m_activeDoc.GetElement(p.AsElementId))

            '清除房间所存储的构件
            If decoStr <> "电梯井壁" Then
                ' Previously stored decoration data for this label is cleared before new elements
                ' are created, except for the elevator-shaft class.
                DecorateData.ClearRoomDecorateData(m_activeDoc, room, decoStr)
            End If
            '获取边界线集合
            Dim aRoomBoundaryOption As AreaVolumeSettings = AreaVolumeSettings.GetAreaVolumeSettings(m_activeDoc)
            Dim opt = New SpatialElementBoundaryOptions
            opt.StoreFreeBoundaryFaces = True
            opt.SpatialElementBoundaryLocation = aRoomBoundaryOption.GetSpatialElementBoundaryLocation(SpatialElementType.Room)
            Dim loops As IList(Of IList(Of BoundarySegment)) = room.GetBoundarySegments(opt)
            ' bSegs stays Nothing when GetBoundarySegments returns no loops, and the room is then
            ' skipped without an entry in roomDecoElemInfo.
            Dim bSegs As List(Of BoundarySegmentEx) = Nothing
            If (Not loops Is Nothing) AndAlso (loops.Count > 0) Then
                '合并相同构建分割段
                bSegs = MergeBoundarySegments(loops)
                If bSegs Is Nothing Then Continue For
            End If
            If bSegs Is Nothing Then Continue For
            ' Collects the ids created for this room. It is stored under the room's key even when
            ' nothing was created.
            Dim eleids As New List(Of ElementId)
            Select Case m_classId
                Case tpClassid, ldmClassid
                    ' For ceiling and floor classes, all merged segment curves go, in order, into
                    ' a single NewDecorateFloor call.
                    Dim bCurves As New List(Of Curve)
                    For Each bSeg As BoundarySegmentEx In bSegs
                        bCurves.Add(bSeg.Curve)
                    Next
                    Dim crd As New CheckResult
                    Dim dfloor As Element = NewDecorateFloor(bCurves, floor_level, m_TypeId, room, crd)
                    If Not dfloor Is Nothing Then
                        eleids.Add(dfloor.Id)
                        NewDecorateElemForRoom.Add(dfloor)
                    End If
                    ' crd is added to crs only when FailReason is non-empty. In VB a Nothing
                    ' string compares equal to "", so an unset reason is not reported.
                    If crd.FailReason <> "" Then
                        crs.Add(crd)
                    End If
                Case tjxClassid, dtjbClassid
                    ' nIndex follows the For Each position so the neighbours can be found
                    ' cyclically. With 4 segments, index 0 gets neighbours 3 and 1, and index 3
                    ' gets 2 and 0. With a single segment, both neighbours are that segment
                    ' itself.
                    Dim nIndex As Integer = 0
                    For Each bSeg As BoundarySegmentEx In bSegs
                        Dim LeftTcondition As Boolean = False
                        '不分裂课弄得线的起始索引作为第一个构件的获取条件???????????????
                        Dim InspectCurve As Curve = Nothing
                        Dim LSegXiangMao As BoundarySegmentEx
                        Dim RSegXiangMao As BoundarySegmentEx
                        If nIndex = 0 Then
                            LSegXiangMao = bSegs(bSegs.Count - 1)
                            RSegXiangMao = bSegs((nIndex + 1) Mod bSegs.Count)
                        ElseIf nIndex = bSegs.Count - 1 Then
                            LSegXiangMao = bSegs(nIndex - 1)
                            RSegXiangMao = bSegs(0)
                        Else
                            LSegXiangMao = bSegs(nIndex - 1)
                            RSegXiangMao = bSegs(nIndex + 1)
                        End If

                        '如果左边未取到继续找其上的线
                        If TypeOf LSegXiangMao.Element Is ModelCurve Then
                            Dim LVector = bSeg.Curve.GetEndPoint(1) - bSeg.Curve.GetEndPoint(0)
                            Dim LCVector = LSegXiangMao.Curve.GetEndPoint(1) - LSegXiangMao.Curve.GetEndPoint(0)
                            If double_equals(LVector.AngleTo(LCVector), 0) OrElse double_equals(LVector.AngleTo(LCVector), Math.PI) Then
                                InspectCurve = LSegXiangMao.Curve
                                LeftTcondition = True
                            End If
                        End If
                        '如果右边未取到继续找其上的线
                        If TypeOf RSegXiangMao.Element Is ModelCurve Then
                            Dim LVector = bSeg.Curve.GetEndPoint(1) - bSeg.Curve.GetEndPoint(0)
                            Dim RCVector = RSegXiangMao.Curve.GetEndPoint(1) - RSegXiangMao.Curve.GetEndPoint(0)
                            If double_equals(LVector.AngleTo(RCVector), 0) OrElse double_equals(LVector.AngleTo(RCVector), Math.PI) Then
                                InspectCurve = RSegXiangMao.Curve
                                LeftTcondition = True
                            End If
                        End If

                        ' Segments with no element get no wall. nIndex is incremented before every
                        ' Continue For so it stays equal to the loop position used for neighbour
                        ' lookup.
                        If bSeg.Element Is Nothing Then
                            nIndex = nIndex + 1 : Continue For
                        End If
                        ' For the elevator-shaft class, segments on room separation lines and
                        ' hosts whose type property is neither of the two concrete wall types are
                        ' rejected. Each rejection is recorded in crs with the host element id.
                        If m_classId = dtjbClassid AndAlso bSeg.Element.Category.Id.IntegerValue = BuiltInCategory.OST_RoomSeparationLines Then
                            Dim tcd As New CheckResult
                            tcd.FunctionName = funcName
                            tcd.FailReason = "房间分隔线不布置电梯井壁"
                            tcd.ProcessingMode = "房间边界为房间分隔线，无法布置电梯井壁；请核查模型进行调整后重新布置。"
                            tcd.ElemID = bSeg.Element.Id.ToString
                            crs.Add(tcd)
                            nIndex = nIndex + 1 : Continue For
                        Else
                            Dim bhostTypeName = GetProperValue(bSeg.Element, m_activeDoc, "构件类型")
                            If m_classId = dtjbClassid AndAlso bhostTypeName <> "砼内墙" AndAlso bhostTypeName <> "砼外墙" Then
                                Dim tcd As New CheckResult
                                tcd.FunctionName = funcName
                                tcd.FailReason = "构件非砼墙"
                                tcd.ProcessingMode = "房间边界的该构件类型不属于砼墙，请进行分类后再进行布置。"
                                tcd.ElemID = bSeg.Element.Id.ToString
                                crs.Add(tcd)
                                nIndex = nIndex + 1 : Continue For
                            End If
                        End If
                        Dim crd As CheckResult = Nothing
                        ' crd is passed in for NewDecorateWall to fill. Only a returned wall leads
                        ' to a CustomCurveData record, which ties the segment curve, the new wall,
                        ' its host and the neighbour curve together for InspectDWallLocation.
                        Dim dwall = NewDecorateWall(bSeg.Curve, m_TypeId, room, bSeg.Element, crd)
                        If Not dwall Is Nothing Then
                            Dim doorids As CustomCurveData = New CustomCurveData()
                            doorids.Curve = bSeg.Curve
                            doorids.DecorateWallId = dwall.Id
                            doorids.bInspectEx = LeftTcondition
                            doorids.InspectCurve = InspectCurve
                            doorids.HostElemId = bSeg.Element.Id
                            CustomCurveDatas.Add(doorids)
                            eleids.Add(dwall.Id)
                            NewDecorateElemForRoom.Add(dwall)
                        End If

                        nIndex = nIndex + 1
                    Next
                ' For interior-wall and dado classes, m_TypeId must resolve to an element. If it
                ' does not, the transaction is committed and the list built so far is returned.
                ' That return skips the second loop's room data update and the inspection/opening
                ' transaction.
                Case nqmClassid, qqClassid
                    Dim sysType As Element
                    sysType = m_activeDoc.GetElement(m_TypeId)
                    If sysType Is Nothing Then
                        tran.Commit()
                        RoomUpdater.m_bNewDreateForRoom = False
                        Return NewDecorateElemForRoom
                    End If

                    ' Uses the same cyclic neighbour search as the branch above, without the
                    ' concrete-wall or separation-line filters.
                    Dim nIndex As Integer = 0
                    For Each bSeg As BoundarySegmentEx In bSegs
                        Dim LtCondition As Boolean = False
                        '不分裂课弄得线的起始索引作为第一个构件的获取条件???????????????
                        Dim InspectCurve As Curve = Nothing
                        Dim LSegXiangMao As BoundarySegmentEx
                        Dim RSegXiangMao As BoundarySegmentEx
                        If nIndex = 0 Then
                            LSegXiangMao = bSegs(bSegs.Count - 1)
                            RSegXiangMao = bSegs((nIndex + 1) Mod bSegs.Count)
                        ElseIf nIndex = bSegs.Count - 1 Then
                            LSegXiangMao = bSegs(nIndex - 1)
                            RSegXiangMao = bSegs(0)
                        Else
                            LSegXiangMao = bSegs(nIndex - 1)
                            RSegXiangMao = bSegs(nIndex + 1)
                        End If

                        '如果左边未取到继续找其上的线
                        If TypeOf LSegXiangMao.Element Is ModelCurve Then
                            Dim LVector = bSeg.Curve.GetEndPoint(1) - bSeg.Curve.GetEndPoint(0)
                            Dim LCVector = LSegXiangMao.Curve.GetEndPoint(1) - LSegXiangMao.Curve.GetEndPoint(0)
                            If double_equals(LVector.AngleTo(LCVector), 0) OrElse double_equals(LVector.AngleTo(LCVector), Math.PI) Then
                                InspectCurve = LSegXiangMao.Curve
                                LtCondition = True
                            End If
                        End If
                        '如果右边未取到继续找其上的线
                        If TypeOf RSegXiangMao.Element Is ModelCurve Then
                            Dim LVector = bSeg.Curve.GetEndPoint(1) - bSeg.Curve.GetEndPoint(0)
                            Dim RCVector = RSegXiangMao.Curve.GetEndPoint(1) - RSegXiangMao.Curve.GetEndPoint(0)
                            If double_equals(LVector.AngleTo(RCVector), 0) OrElse double_equals(LVector.AngleTo(RCVector), Math.PI) Then
                                InspectCurve = RSegXiangMao.Curve
                                LtCondition = True
                            End If
                        End If

                        If bSeg.Element Is Nothing Then
                            nIndex = nIndex + 1 : Continue For
                        End If
                        Dim crd As CheckResult = Nothing
                        Dim dwall = NewDecorateWall(bSeg.Curve, m_TypeId, room, bSeg.Element, crd)
                        If Not dwall Is Nothing Then
                            Dim doorids As CustomCurveData = New CustomCurveData()
                            doorids.Curve = bSeg.Curve
                            doorids.DecorateWallId = dwall.Id
                            doorids.bInspectEx = LtCondition
                            doorids.HostElemId = bSeg.Element.Id
                            doorids.InspectCurve = InspectCurve
                            CustomCurveDatas.Add(doorids)
                            eleids.Add(dwall.Id)
                            NewDecorateElemForRoom.Add(dwall)
                        End If


                        nIndex = nIndex + 1 : Continue For
                    Next

            End Select
            ' Every room that reached this point gets an entry, possibly an empty list, keyed by
            ' its Id string.
            roomDecoElemInfo.Add(eleids, room.Id.ToString())
        Next
        ' Stored room data is updated only after all rooms are processed, still inside the first
        ' transaction, so it is committed together with the created elements.
        For Each room As Architecture.Room In rooms
            Dim eleids As List(Of ElementId) = Nothing
            If roomDecoElemInfo.Contains(room.Id.ToString) Then
                eleids = roomDecoElemInfo.Item(room.Id.ToString)
            End If
            If eleids Is Nothing Then Continue For
            DecorateData.UpdateRoomDecorateData(m_activeDoc, room, eleids)
        Next
        tran.Commit()
        ' Errors raised by InspectDWallLocation or NewOpening are caught and ignored. Finally
        ' still commits and clears the updater flag.
        Try

            tran.Start()
            InspectDWallLocation(CustomCurveDatas)
            '开洞
            If (Not m_OpeningFloorDatas Is Nothing) AndAlso m_OpeningFloorDatas.Count > 0 Then
                For Each onefloordata In m_OpeningFloorDatas
                    For Each onelist As CurveArray In onefloordata.OCurveArrArr
                        m_activeDoc.Create.NewOpening(onefloordata.Floor, onelist, True)
                    Next
                Next
                m_OpeningFloorDatas.Clear()
            End If

        Catch ex As Exception

        Finally
            tran.Commit()
            RoomUpdater.m_bNewDreateForRoom = False
        End Try
    End Function

    ''' <summary>
    ''' Collects the element's non-horizontal planar faces and picks the normal of a face whose
    ''' first edge loop has an edge that Intersect reports Equal to cur. If several match, the last
    ''' one wins. Both endpoints are moved along that normal by half the wall type width. Example:
    ''' width 0.5 with normal (1,0,0) gives wD 0.25, so both endpoints move +0.25 in X. With no
    ''' matching face the endpoints are unchanged. The result is always a bound Line, even for an
    ''' arc input.
    ''' </summary>
    Private Shared Function AccordingFaceGetNewCurve(ByRef cur As Curve, element As Element, m_TypeId As ElementId) As Curve
        Dim lsffa As List(Of PlanarFace) = GetallAssemblyFace(element, doc, doc.ActiveView)
        Dim lsfaceNormal As XYZ = Nothing

        Dim ptst As XYZ = cur.GetEndPoint(0)
        Dim ptend As XYZ = cur.GetEndPoint(1)

        For Each ffa As PlanarFace In lsffa
            Dim eeaa As EdgeArrayArray = ffa.EdgeLoops
            ' Only index 0 of the converted loops is examined for each face.
            Dim cacc As CurveArray = EdgeArrArrToCurveArrArr(eeaa)(0)
            For Each cc As Curve In cacc
                Dim flag As Autodesk.Revit.DB.SetComparisonResult = cc.Intersect(cur)
                If flag = SetComparisonResult.Equal Then
                    lsfaceNormal = ffa.FaceNormal
                End If
            Next
        Next
        ' If m_TypeId resolves to an element that is not a WallType, that element's own type is
        ' fetched instead. The DirectCast below then requires that type to be a WallType.
        Dim dtsys As Element = doc.GetElement(m_TypeId)
        If TypeOf (dtsys) IsNot WallType Then
            dtsys = doc.GetElement(doc.GetElement(m_TypeId).GetTypeId)
        End If
        Dim wD As Double = (DirectCast(dtsys, WallType).Width) / 2.0
        If lsfaceNormal IsNot Nothing Then
            ptst = ptst + lsfaceNormal * wD
            ptend = ptend + lsfaceNormal * wD
        End If
        Return Line.CreateBound(ptst, ptend)
    End Function
    ' 获取构件所有装配化构件的平面集合
    Private Shared Function GetallAssemblyFace(ByVal elem As Element, ByVal doc As Document, ByVal activeView As Autodesk.Revit.DB.View) As List(Of PlanarFace)
        ' References are computed because GetAllPlanarFaceGroup keeps only faces that have one,
        ' and geometry is taken as seen in the given view, without non-visible objects.
        Dim options As Options = doc.Application.Create.NewGeometryOptions()
        options.ComputeReferences = True
        options.View = activeView
        options.IncludeNonVisibleObjects = False
        Dim lstFaces As List(Of Autodesk.Revit.DB.PlanarFace) = New List(Of Autodesk.Revit.DB.PlanarFace)
        Dim geomElem As GeometryElement = elem.Geometry(options)
        If geomElem IsNot Nothing AndAlso geomElem.Count > 0 Then
            Dim bgeom As Boolean = False
            ' Falls back to family symbol geometry only when no referenced planar face was found
            ' at the top level. That geometry is moved into model coordinates by the instance
            ' transform, and only one level of instances is visited.
            bgeom = GetAllPlanarFaceGroup(geomElem, lstFaces, doc, activeView)
            If Not bgeom Then
                For Each geomObj As GeometryObject In geomElem
                    If TypeOf geomObj Is GeometryInstance Then
                        Dim geomInst As GeometryInstance = geomObj
                        Dim geom As GeometryElement = geomInst.Symbol.Geometry(options)
                        If geom IsNot Nothing Then
                            geom = geom.GetTransformed(geomInst.Transform)
                            GetAllPlanarFaceGroup(geom, lstFaces, doc, activeView)
                        End If
                    End If
                Next
            End If
        End If
        Return lstFaces
    End Function
    '获取几何体的平面
    '输入参数：几何体集合
    '输入参数：平面集合
    '返回值：是否有装配式构件
    Public Shared Function GetAllPlanarFaceGroup(ByVal Geometry As GeometryElement, ByVal DFaces As List(Of PlanarFace), ByVal doc As Document, ByVal activeView As Autodesk.Revit.DB.View) As Boolean
        ' Returns True as soon as any referenced planar face is seen, even a horizontal one that
        ' is not added. Faces are appended to the caller's list, not to a new one.
        Dim bgemo As Boolean = False
        For Each geomObj As GeometryObject In Geometry
            If TypeOf geomObj Is Solid Then
                Dim solid As Solid = TryCast(geomObj, Solid)
                Dim ffaceArrayIter As FaceArrayIterator = solid.Faces.ForwardIterator()
                While ffaceArrayIter.MoveNext()
                    Dim tface As PlanarFace = TryCast(ffaceArrayIter.Current, PlanarFace)
                    If tface Is Nothing Then Continue While
                    If tface.Reference Is Nothing Then
                        Continue While
                    Else
                        bgemo = True
                    End If

                    ' Faces whose normal is +Z or −Z are left out, so only side faces are
                    ' collected.
                    If Not IsSameOrOppXYZPt(tface.FaceNormal, XYZ.BasisZ) Then
                        DFaces.Add(tface)
                    End If


                End While
            End If
        Next
        Return bgemo
    End Function

    ' 判断两个xyz是否相等或相反
    Public Shared Function IsSameOrOppXYZPt(ByVal xyz1 As XYZ, ByVal xyz2 As XYZ) As Boolean
        ' X and Z use a tolerance of 0.001 and Y uses 0.0001. Example: (0,0,−1) against BasisZ
        ' fails the first test on Z (|−1−1| = 2) but passes the second (|−1+1| = 0), so it returns
        ' True.
        If Math.Abs(xyz1.X - xyz2.X) < 0.001 AndAlso Math.Abs(xyz1.Y - xyz2.Y) < 0.0001 AndAlso Math.Abs(xyz1.Z - xyz2.Z) < 0.001 Then
            Return True
        ElseIf Math.Abs(xyz1.X + xyz2.X) < 0.001 AndAlso Math.Abs(xyz1.Y + xyz2.Y) < 0.0001 AndAlso Math.Abs(xyz1.Z + xyz2.Z) < 0.001 Then
            Return True
        Else
            Return False
        End If
    End Function


    '沿绘制的详图线布置脚手架
    Public Shared Function NewJSJ() As List(Of Element)
        ' Returns an empty list, with no walls created, when m_TypeId is not a WallType or the
        ' active view's level cannot be resolved.
        Dim JSJlist As New List(Of Element)
        Dim jsjType As WallType = TryCast(m_activeDoc.GetElement(m_TypeId), WallType)
        If jsjType Is Nothing Then
            Return JSJlist
        End If
        Dim level As Level = GetFloorLevel(m_activeDoc, m_activeDoc.ActiveView.GenLevel)
        If level Is Nothing Then
            MsgBox("无法布置，请确认楼层设置是否正确", , "提示：")
            Return JSJlist
        End If
        ' Default height in Revit internal feet, used unless the type's top-height property gives
        ' another value.
        Dim endlength As Double = 9.842519685
        Dim WidthHeightLeng As String = GetPropertyValue(jsjType, "顶高度", m_activeDoc)

        ' For the two "follow storey height" values, the height is the next level's elevation
        ' minus this level's. When there is no next level, the default stays.
        If WidthHeightLeng = "同层高" OrElse WidthHeightLeng = "随层高" Then
            Dim nextlevel As Level = GetNextFloorLevel(m_activeDoc, level)
            If level Is Nothing Then
                MsgBox("无法布置，请确认楼层设置是否正确", , "提示：")
                Return JSJlist
            End If
            If Not nextlevel Is Nothing Then
                endlength = nextlevel.Elevation - level.Elevation
            End If
        Else
            Try
                ' Any other value is read by Val as millimetres and divided by 304.8 into feet, so
                ' "1500" gives about 4.921. Non-numeric text gives 0 from Val, which falls back to
                ' the default.
                endlength = Val(WidthHeightLeng) / 304.8
                If endlength = 0 Then endlength = 9.842519685
            Catch ex As Exception
            End Try
        End If
        For Each lineId As ElementId In m_LineIds
            Dim detailcurve As DetailCurve = TryCast(m_activeDoc.GetElement(lineId), DetailCurve)
            Dim Cur = detailcurve.GeometryCurve
            ' Only straight lines and arcs are accepted. Other curve types are added to
            ' m_NoDelLines and reported in crs, and no wall is built for them.
            If Not Cur.GetType() Is GetType(Line) AndAlso Not Cur.GetType() Is GetType(Arc) Then
                '不支持曲线墙体绘制
                m_NoDelLines.Add(lineId.ToString)
                Dim tcd As New CheckResult
                tcd.FunctionName = "布置脚手架"
                tcd.FailReason = "不支持线形"
                tcd.ElemID = lineId.ToString
                tcd.ProcessingMode = "脚手架使用墙族绘制，revit2016-2019版本不支持绘制椭圆和样条曲线墙体，请结合手算进行处理这部分的工程量。"
                crs.Add(tcd)
                Continue For
            End If
            Dim struType As Global.Autodesk.Revit.DB.Structure.StructuralType = Global.Autodesk.Revit.DB.Structure.StructuralType.Beam
            ' The wall follows the detail curve on the resolved level, with the computed height,
            ' zero offset, and both flip and structural arguments True. Its
            ' structural-significance parameter is then set to 0.
            Dim jsjWall As Wall = Wall.Create(m_activeDoc, detailcurve.GeometryCurve, jsjType.Id, level.Id, endlength, 0, True, True)
            If jsjWall IsNot Nothing Then
                jsjWall.Parameter(BuiltInParameter.WALL_STRUCTURAL_SIGNIFICANT).Set(0)
                Dim scEntity As Autodesk.Revit.DB.ExtensibleStorage.Entity
                ' The extensible-storage entity read from the wall type is attached to the new
                ' wall, so each created wall carries its type's stored properties.
                scEntity = GetPropertyEntity(jsjType)
                AddProperty(jsjWall, scEntity)
                JSJlist.Add(jsjWall)
            End If
        Next

        Return JSJlist
    End Function

End Class
