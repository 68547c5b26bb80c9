' Turns the detail lines a user sketches in the active view into decoration elements, choosing the
' kind from m_classId. DrawDetailLine runs before the bound drawing command: it raises
' m_externalEvent and registers a LineUpdater that fires when new detail lines are added.
' NewLinesEnded ends the session: it undoes that wiring, then builds floors, walls, roofs or other
' objects from the curves in m_LineIds. For one class it instead calls NewGroup3, which rebuilds
' the lines in a 2D CAD model to find closed areas and fills them; NewGroup2 groups lines with a
' centred type-name text note. All of them share the shared fields m_activeDoc, m_LineIds,
' m_TypeId, m_classId, m_OpeningFloorDatas and crs.
Imports System.IO
Imports System.Reflection
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports RevitLibIxreVik
Imports RevitCXConversionLib
Imports GraphicsMathLib
Imports ComponentFunctionLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.DB.Structure
Imports RevitGeometryLib
Partial Public Class Decorate
    ''' <summary>
    ''' Groups the given curve elements, plus a text note showing the type name, into one Revit
    ''' group inside the caller's open transaction, then tags the group with the host and records it
    ''' in room decoration data.
    ''' </summary>
    Private Shared Sub NewGroup2(ByVal LineIds As List(Of ElementId), ByVal typeId As ElementId, ByVal view As View, Optional ByVal hostElem As Element = Nothing)
        ' With no lines or no type, nothing is created and room data is not touched.
        If LineIds.Count = 0 OrElse typeId Is Nothing Then Return
        Dim typeName As String = m_activeDoc.GetElement(typeId).Name
        ' Captured before any new element is made, so the repeat check further down compares only
        ' against decorations that already existed.
        Dim decorates As IList(Of Element) = GeometryClass.GetDecorateFromView(m_activeDoc, view.Id)
        Dim decorateGroupIdList As New List(Of ElementId)
        Dim elemIds As New List(Of ElementId)
        Dim minX As Double = 0, minY As Double = 0, minZ As Double = 0
        Dim maxX As Double = 0, maxY As Double = 0, maxZ As Double = 0
        ' The first curve seeds the bounding box from its two endpoints and later curves only
        ' widen it; e.g. lines (0,0)-(4,0) and (4,0)-(4,2) give x 0..4 and y 0..2. Ids that are
        ' not curve elements are skipped.
        For i As Integer = 0 To LineIds.Count - 1
            Dim elem As Element = m_activeDoc.GetElement(LineIds(i))
            Dim curveElem As CurveElement = TryCast(elem, CurveElement)
            If curveElem Is Nothing Then Continue For
            If i = 0 Then
                minX = Math.Min(curveElem.GeometryCurve.GetEndPoint(0).X, curveElem.GeometryCurve.GetEndPoint(1).X)
                minY = Math.Min(curveElem.GeometryCurve.GetEndPoint(0).Y, curveElem.GeometryCurve.GetEndPoint(1).Y)
                minZ = Math.Min(curveElem.GeometryCurve.GetEndPoint(0).Z, curveElem.GeometryCurve.GetEndPoint(1).Z)
                maxX = Math.Max(curveElem.GeometryCurve.GetEndPoint(0).X, curveElem.GeometryCurve.GetEndPoint(1).X)
                maxY = Math.Max(curveElem.GeometryCurve.GetEndPoint(0).Y, curveElem.GeometryCurve.GetEndPoint(1).Y)
                maxZ = Math.Max(curveElem.GeometryCurve.GetEndPoint(0).Z, curveElem.GeometryCurve.GetEndPoint(1).Z)
            Else
                minX = Math.Min(curveElem.GeometryCurve.GetEndPoint(0).X, minX)
                minY = Math.Min(curveElem.GeometryCurve.GetEndPoint(0).Y, minY)
                minZ = Math.Min(curveElem.GeometryCurve.GetEndPoint(0).Z, minZ)
                minX = Math.Min(curveElem.GeometryCurve.GetEndPoint(1).X, minX)
                minY = Math.Min(curveElem.GeometryCurve.GetEndPoint(1).Y, minY)
                minZ = Math.Min(curveElem.GeometryCurve.GetEndPoint(1).Z, minZ)

                maxX = Math.Max(curveElem.GeometryCurve.GetEndPoint(0).X, maxX)
                maxY = Math.Max(curveElem.GeometryCurve.GetEndPoint(0).Y, maxY)
                maxZ = Math.Max(curveElem.GeometryCurve.GetEndPoint(0).Z, maxZ)
                maxX = Math.Max(curveElem.GeometryCurve.GetEndPoint(1).X, maxX)
                maxY = Math.Max(curveElem.GeometryCurve.GetEndPoint(1).Y, maxY)
                maxZ = Math.Max(curveElem.GeometryCurve.GetEndPoint(1).Z, maxZ)
            End If
            elemIds.Add(curveElem.Id)
            ' In loop mode, on the last line, a closing detail line from the last end to the first
            ' start is added unless the two lines already touch end to start within 0.0001 feet,
            ' in either direction.
            If m_drawType = DrawType.Loop AndAlso i = LineIds.Count - 1 Then
                Dim firstElem As Element = m_activeDoc.GetElement(LineIds(0))
                Dim firstCurve As CurveElement = TryCast(firstElem, CurveElement)
                Dim firstP0 As XYZ = firstCurve.GeometryCurve.GetEndPoint(0)
                Dim firstP1 As XYZ = firstCurve.GeometryCurve.GetEndPoint(1)
                Dim lineP0 As XYZ = curveElem.GeometryCurve.GetEndPoint(0)
                Dim lineP1 As XYZ = curveElem.GeometryCurve.GetEndPoint(1)
                If firstP0.DistanceTo(lineP1) > 0.0001 AndAlso firstP1.DistanceTo(lineP0) > 0.0001 Then
                    Dim line2 As Line = Line.CreateBound(lineP1, firstP0)
                    Dim dline2 As DetailCurve = m_activeDoc.Create.NewDetailCurve(view, line2)
                    elemIds.Add(dline2.Id)
                End If
            End If
        Next
        '文字部分
        Dim txtXvec As XYZ = XYZ.BasisX
        Dim txtYvec As XYZ = XYZ.BasisY
        ' The text goes at the box centre, then 2 feet (Revit internal units) along +X; with the
        ' box above, (2,1,0) becomes (4,1,0).
        Dim txtPos As XYZ = New XYZ((minX + maxX) / 2, (minY + maxY) / 2, (minZ + maxZ) / 2)
        txtPos += New XYZ(2, 0, 0)
        ' The text width scales with the name length: 10 characters give 0.05.
        Dim text As TextNote = RevitVersionClass.NewTextNote(m_activeDoc, view, m_activeDoc.GetElement(typeId), txtPos, txtXvec, txtYvec,
                                       typeName.Length * 0.005, TextAlignFlags.TEF_ALIGN_CENTER, typeName)
        elemIds.Add(text.Id)
        GeometryClass.InspectRepeatDecorate(m_activeDoc, decorates, LineIds, txtPos, text)
        ' The text note and any added closing line go into the group together with the sketched
        ' lines.
        Dim decorateGroup As Group = m_activeDoc.Create.NewGroup(elemIds)
        If decorateGroup IsNot Nothing Then
            Dim tnPropertyEntity As Entity = Nothing
            ' Copies the text note type's property entity onto the group, so the group carries the
            ' decoration type's data.
            tnPropertyEntity = RevitDBOClass.GetPropertyEntity(text.TextNoteType)
            RevitDBOClass.AddProperty(decorateGroup, tnPropertyEntity)

            If hostElem IsNot Nothing Then
                ' Room hosts get the room property name and any other host gets the component one;
                ' the value is the host's element id as text.
                Dim propertyName As String = "所属构件"
                If TypeOf (hostElem) Is Room Then propertyName = "所属房间"
                RevitDBOClass.SetPropertyValue(decorateGroup, propertyName, hostElem.Id.ToString, m_activeDoc)
            End If

            decorateGroupIdList.Add(decorateGroup.Id)
        End If
        ' Runs even when no group was made; a non-Room host passes Nothing here through TryCast.
        DecorateData.UpdateRoomDecorateData(m_activeDoc, TryCast(hostElem, Room), decorateGroupIdList)
    End Sub
    ''' <summary>
    ''' 创建闭合区域的填充区域
    ''' </summary>
    Private Shared Sub NewGroup3(ByVal LineIds As List(Of ElementId), ByVal typeId As ElementId, ByVal view As View,
                                 Optional hostElem As Element = Nothing, Optional ByRef cr As CheckResult = Nothing)
        ' Empty input reports its reason through cr when one is supplied. Unlike NewGroup2, this
        ' deletes the sketched lines itself.
        If LineIds.Count = 0 OrElse typeId Is Nothing Then
            If cr IsNot Nothing Then cr.FailReason = "未找到闭合区间"
            Return
        End If
        Dim typeName As String = m_activeDoc.GetElement(typeId).Name
        Dim decorates As IList(Of Element) = GeometryClass.GetDecorateFromView(m_activeDoc, view.Id)
        Dim decorateGroupIdList As New List(Of ElementId)
        Dim FilledRegionList As New List(Of CurveLoop)
        Dim Clines As New List(Of Curve)
        Dim minX As Double = 0, minY As Double = 0, minZ As Double = 0
        Dim maxX As Double = 0, maxY As Double = 0, maxZ As Double = 0
        '绘制闭合区域
        '1.图元类转为几何类
        '1.1获取命令数据路径
        '1.2创建CAD
        '1.3创建图面块坐标
        '1.4封闭判断坐标类
        Dim strPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\Data\Default\"
        Dim CadApp As New CadLib.CadCore
        Dim cadfno1 As Integer = CadApp.GetRealFno(1, 99)
        '1.5创建坐标类
        Dim CadArray As New GraphicsMathLib.GraphicsBlockDataClass
        '1.3创建图面块坐标
        Dim curvez As Double = TryCast(m_activeDoc.GetElement(LineIds(0)), CurveElement).GeometryCurve.GetEndPoint(0).Z
        For i As Integer = 0 To LineIds.Count - 1
            Dim elem As Element = m_activeDoc.GetElement(LineIds(i))
            Dim curveElem As CurveElement = TryCast(elem, CurveElement)
            If curveElem Is Nothing Then Continue For
            Clines.Add(curveElem.GeometryCurve)
        Next
        If Clines IsNot Nothing AndAlso Clines.Count <> 0 Then
            ' Only Arc and Line curves are carried into the CAD model; curves of any other type
            ' are dropped.
            For Each _Line As Curve In Clines
                If TypeOf _Line Is Arc Then
                    Dim ArcLine As Arc = _Line
                    ' 304.8 converts Revit feet to millimetres for the CAD library; a 1 ft radius
                    ' becomes 304.8.
                    Dim rAx As CadLib.PointDouble = New CadLib.PointDouble(ArcLine.Center.X * 304.8, ArcLine.Center.Y * 304.8)
                    Dim ArcRad As Double = ArcLine.Radius * 304.8
                    Dim tbgAng As Double = 0.0
                    Dim tedAng As Double = 0.0
                    Dim tAngle As Double = (Math.Abs(ArcLine.GetEndParameter(0) - ArcLine.GetEndParameter(1))) * 180 / Math.PI
                    ' TransAngle fills the start and end angles by reference before the arc block
                    ' is built.
                    TransformGraphy.TransAngle(ArcLine, tbgAng, tedAng)
                    Dim arcGraphy As CadLib.GraphicsBlock = LayerObjectClass.ConstructGraphy1(rAx, ArcRad, tbgAng, tedAng)
                    CadArray.DrawObj(arcGraphy, 0)
                ElseIf TypeOf _Line Is Line Then
                    Dim linex As Line = _Line
                    Dim StPt As CadLib.PointDouble = New CadLib.PointDouble(linex.GetEndPoint(0).X * 304.8, linex.GetEndPoint(0).Y * 304.8)
                    Dim EdPt As CadLib.PointDouble = New CadLib.PointDouble(linex.GetEndPoint(1).X * 304.8, linex.GetEndPoint(1).Y * 304.8)
                    Dim line1 As CadLib.GraphicsBlock = LayerObjectClass.ConstructGraphy(StPt, EdPt)
                    CadArray.DrawObj(line1, 0)
                End If
            Next
        End If
        Dim CloseArea As New CloseClassNew
        '1.5创建坐标类
        '1.6调用赋值函数
        Dim xpcol As Collection() = Nothing
        Dim xpcolKey As Collection() = Nothing
        ' Data must be loaded with SetData before GetMaxCloseArea; the call returns one key
        ' collection per closed area found.
        CloseArea.SetData(CadArray.Tkeylist, CadArray.BlockInfoDic)
        CloseArea.GetMaxCloseArea(xpcol, xpcolKey)
        For ibn As Integer = 0 To xpcol.Count - 1
            Dim Segs, Cross As New CadLib.UnionBlock
            Dim TmpCrvs As CurveArray
            CloseArea.UnionPsToUnion(xpcol(ibn), Segs) '生成的是多段线
            Dim TmpCurves As New List(Of Curve)
            TmpCrvs = New CurveArray
            ' Segs.data is a 1-based Visual Basic Collection, so the loop runs from 1 to Count.
            For i As Integer = 1 To Segs.data.Count
                Dim blk As CadLib.GraphicsBlock = Segs.data.Item(i)
                Dim b0 As CadLib.PointDouble = New CadLib.PointDouble
                Dim b1 As CadLib.PointDouble = New CadLib.PointDouble
                Dim p0, p1 As XYZ
                If TypeOf blk Is CadLib.PolyLineBlock Then
                    blk.GetBegEndPoint(b0, b1)
                    ' Dividing by 304.8 returns millimetres to feet, at the shared elevation
                    ' curvez.
                    p0 = New XYZ(b0.X / 304.8, b0.Y / 304.8, curvez)
                    p1 = New XYZ(b1.X / 304.8, b1.Y / 304.8, curvez)
                    TmpCrvs.Append(GeometryClass.CreateLine(p0, p1))
                ElseIf TypeOf blk Is CadLib.ArcBlock Then
                    Dim arcBlk As CadLib.ArcBlock = blk
                    Dim arcr As Double = ComponentMath.GetRadiusByMbr(blk.DblMbr) / 304.8
                    Dim arco As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(blk.DblMbr)
                    Dim reverse As Integer = 1
                    ' A block sweeping more than 180 degrees, e.g. StartAng 0 and EndAng 270, gets
                    ' reverse = -1 for CreateArc.
                    If arcBlk.EndAng - arcBlk.StartAng > 180 Then reverse = -1
                    blk.GetBegEndPoint(b0, b1)
                    p0 = New XYZ(b0.X / 304.8, b0.Y / 304.8, curvez)
                    p1 = New XYZ(b1.X / 304.8, b1.Y / 304.8, curvez)
                    TmpCrvs.Append(GeometryClass.CreateArc(New XYZ(arco.X / 304.8, arco.Y / 304.8, curvez), arcr, p0, p1, reverse))
                End If
            Next
            ' CurveLoop.Create needs its curves end to end, so the segments are ordered first.
            For Each curve1 As Curve In GeometryClass.OrderLines(TmpCrvs)
                TmpCurves.Add(curve1)
            Next
            Dim curveloop1 As CurveLoop = CurveLoop.Create(TmpCurves)
            FilledRegionList.Add(curveloop1)
        Next
        ' The sketched lines are removed here; for this reason NewLinesEnded does not call
        ' DeleteDetailCurves for this class.
        m_activeDoc.Delete(LineIds)
        '删除闭合区域时多余的边缘线,保证闭合
        '1.使用创建封闭CurveArrArray类
        '2.输入CurveArray类
        '3.转换为删除多余线后的CurveLoop
        Dim CloserCurvelopList As New List(Of CurveLoop)
        For Each FilledRegion As CurveLoop In FilledRegionList
            Dim CurveArray As New CurveArray
            For Each CurvelArr As Curve In FilledRegion
                CurveArray.Append(CurvelArr)
            Next
            ' Only the first closed curve array found in each loop is kept, and loops that yield
            ' none are dropped from the region.
            Dim clx As CurveArrArray = GeometryMath.GetCloseCurveArr(CurveArray, True)
            If clx.Size > 0 Then
                Dim ClosedCurveLoop As New List(Of Curve)
                For Each CrvLn As Curve In clx.Item(0)
                    ClosedCurveLoop.Add(CrvLn)
                Next
                Dim nCurveLoop As CurveLoop = CurveLoop.Create(ClosedCurveLoop)
                CloserCurvelopList.Add(nCurveLoop)
            End If
        Next
        ' All surviving loops go into one filled region of the given type in the given view.
        Dim region As FilledRegion = FilledRegion.Create(m_activeDoc, typeId, view.Id, CloserCurvelopList)
        If region IsNot Nothing Then
            Dim tnPropertyEntity As Entity = Nothing
            tnPropertyEntity = RevitDBOClass.GetPropertyEntity(m_activeDoc.GetElement(typeId))
            RevitDBOClass.AddProperty(region, tnPropertyEntity)

            If hostElem IsNot Nothing Then
                Dim propertyName As String = "所属构件"
                If TypeOf (hostElem) Is Room Then propertyName = "所属房间"
                RevitDBOClass.SetPropertyValue(region, propertyName, hostElem.Id.ToString, m_activeDoc)
            End If

            decorateGroupIdList.Add(region.Id)
        End If
        ' Unlike NewGroup2, the host is passed as is rather than cast to Room.
        DecorateData.UpdateRoomDecorateData(m_activeDoc, hostElem, decorateGroupIdList)
    End Sub
    ''' <summary>
    ''' Ends a sketch session: restores decorations, removes the command handler and the line
    ''' updater, builds elements for m_classId, fixes wall curves, cuts floor openings, checks
    ''' repeats, then offers a preview and shows the misplacement list.
    ''' </summary>
    Public Shared Sub NewLinesEnded()
        Dim traHide As Transaction = New Transaction(m_activeDoc, "Hide")
        traHide.Start()
        ' Runs in its own transaction before the session wiring is removed.
        ShowDecorate(m_activeDoc)
        traHide.Commit()
        If m_commandBinding IsNot Nothing Then
            RemoveHandler m_commandBinding.BeforeExecuted, AddressOf DrawDetailLine
        End If
        If m_commandId.HasBinding Then
            m_uiapp.RemoveAddInCommandBinding(m_commandId)
        End If
        ' A new LineUpdater is made only to get its updater id, so its triggers can be removed
        ' before it is unregistered.
        Dim updater As LineUpdater = New LineUpdater(m_activeDoc.Application.ActiveAddInId, m_LineIds)
        UpdaterRegistry.RemoveAllTriggers(updater.GetUpdaterId())
        UpdaterRegistry.UnregisterUpdater(updater.GetUpdaterId())

        ' Clearing these means later tear-downs skip RemoveHandler and no stale event object is
        ' kept.
        m_commandBinding = Nothing
        m_externalEvent = Nothing

        Dim tra As Transaction = New Transaction(m_activeDoc, "New Decorate")
        tra.Start()
        Dim isFlag As Boolean = False
        Dim part3dViewType As Integer = 0 '1:平面图;2:三维.以便判断布局之后是显示平面图还是轴测图

        Dim elems As New List(Of Element)

        Dim floorLevel As Level = RevitFloorClass.GetFloorLevel(m_activeDoc, m_activeDoc.ActiveView.GenLevel)
        GetElemIds(floorLevel)

        Dim CurveLineList As New List(Of Curve)
        ' CurveLineList keeps the order of m_LineIds; the wall fix-up below pairs curves and
        ' elements by index.
        For Each LineId As ElementId In m_LineIds
            Dim elem As CurveElement = CType(m_activeDoc.GetElement(LineId), CurveElement)
            CurveLineList.Add(elem.GeometryCurve)
        Next
        Dim dicDecorate As New Dictionary(Of Integer, Curve)
        Try
            ' Each class id picks a builder; part3dViewType records which view the preview should
            ' open.
            Select Case m_classId
                Case jzmjClassid  '建筑面积
                    ' No host is passed, so the filled region gets no host property.
                    NewGroup3(m_LineIds, m_TypeId, m_activeDoc.ActiveView)
                Case tpClassid, ldmClassid '踏步，坡道
                    part3dViewType = 2
                    Dim obj As Element = NewDecorateFloor(CurveLineList, floorLevel, m_TypeId, Nothing, Nothing)
                    If obj IsNot Nothing Then elems.Add(obj)
                Case tjxClassid, nqmClassid, qqClassid, wqmClassid, bwClassid, dtjbClassid, wqfsClassid, dlzmClassid, zbwClassid, lczsClassid, lbwClassid
                    part3dViewType = 1
                    ' isFlag makes the second pass check these walls' location curves against the
                    ' sketched curves.
                    elems = NewDecorateWall(CurveLineList, m_TypeId, Nothing, Nothing)
                    isFlag = True
                Case jsjClassid '建设甲
                    part3dViewType = 1
                    elems = NewJSJ()
                    isFlag = True
                Case wmClassid '屋面
                    part3dViewType = 2
                    Dim obj As Element = NewRoofForLines(CurveLineList, floorLevel, m_TypeId)
                    If obj IsNot Nothing Then elems.Add(obj)
                Case wmqjClassid '屋面清扫
                    part3dViewType = 2
                    elems = NewWMQJForCurves(CurveLineList, m_TypeId, 0, "", Nothing)
                Case ldmqjClassid '楼地面清扫
                    part3dViewType = 2
                    elems = NewLDMQJForCurves(CurveLineList, m_TypeId, 0, Nothing)
            End Select

            ' Keyed by integer id; a duplicate id would throw here and be reported like any
            ' builder error.
            For Each elem As Element In elems
                dicDecorate.Add(elem.Id.IntegerValue, GeometryGraphy.GetLocationCurve(elem))
            Next
        Catch ex As Exception
            TaskDialog.Show("提示：", ex.Message)
        Finally
            ' Runs even after an error, so the sketch lines are deleted and whatever was built is
            ' committed.
            If m_classId <> jzmjClassid Then
                '删除临时生成的辅助线
                DeleteDetailCurves(m_LineIds, True)
            End If
            tra.Commit()
        End Try
        ' Element i is assumed to come from sketched curve i. When the lengths differ, e.g. a 10
        ' ft line and a 9.8 ft wall curve, the wall's location curve is reset to the sketched
        ' curve.
        If isFlag = True Then
            Try
                tra.Start()
                For i As Integer = 0 To elems.Count - 1
                    If elems.Item(i) Is Nothing Then Continue For
                    Dim lineLoop As Curve = CurveLineList.Item(i)
                    Dim orgLoop As Curve = dicDecorate.Item(elems.Item(i).Id.IntegerValue)
                    ' Elements that have no location curve are left as built.
                    If orgLoop Is Nothing Then Continue For
                    If GeometryMath.double_equals(orgLoop.Length, lineLoop.Length) = False Then
                        CType(elems.Item(i).Location, LocationCurve).Curve = lineLoop
                    End If
                Next
            Catch ex As Exception


            Finally
                tra.Commit()
            End Try

        End If

        Try
            tra.Start()
            '处理开洞情况
            If m_OpeningFloorDatas IsNot Nothing AndAlso m_OpeningFloorDatas.Count > 0 Then
                For Each oData As OpeningFloorData In m_OpeningFloorDatas
                    For Each curvearr As CurveArray In oData.OCurveArrArr
                        m_activeDoc.Create.NewOpening(oData.Floor, curvearr, True)
                    Next
                Next
                m_OpeningFloorDatas.Clear()
            End If
        Catch ex As Exception

        Finally
            tra.Commit()
        End Try

        tra.Start()
        ' The repeat check runs in its own transaction, after all building and opening steps.
        InspectRepeat(elems, False)
        tra.Commit()

        ' The prompt only appears when elements were created; the building-area class adds none to
        ' elems, so it never shows the prompt.
        If elems.Count <> 0 Then
            Dim result As TaskDialogResult = TaskDialog.Show("提示：", "布置完成是否查看布置效果。", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
            If result = TaskDialogResult.Yes Then
                Part3DView(m_uidoc, m_activeDoc, elems, part3dViewType)
            End If
        End If

        ' The form is shown modeless, so Revit stays usable while the list is open.
        If crs.Count <> 0 Then
            Dim form As New MisplacementForm
            form.InitTreeView(m_uiapp.ActiveUIDocument, crs)
            form.Show()
            form.BringToFront()
        End If
    End Sub
    ''' <summary>
    ''' Runs before the bound command each time it executes: it raises the external event, then
    ''' registers a LineUpdater triggered when elements are added in the detail-line category.
    ''' </summary>
    Private Shared Sub DrawDetailLine(ByVal sender As Object, ByVal args As BeforeExecutedEventArgs)
        If m_externalEvent IsNot Nothing Then
            m_externalEvent.Raise()
        End If
        Dim updater As LineUpdater = New LineUpdater(m_activeDoc.Application.ActiveAddInId, m_LineIds)
        UpdaterRegistry.RegisterUpdater(updater)
        Dim crfCur As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Lines)  '详图线
        UpdaterRegistry.AddTrigger(updater.GetUpdaterId, crfCur, Element.GetChangeTypeElementAddition())
        ' The closed-lines flag is 1 for the tp, ldm and wm classes and 0 for the wall-like
        ' classes and ldmqj; any other class leaves the updater's own value unchanged.
        Select Case m_classId
            Case tpClassid, ldmClassid, wmClassid
                updater.m_bCloseLines = 1
            Case tjxClassid, nqmClassid, qqClassid, wqmClassid, lczsClassid, dlzmClassid, dtjbClassid, zbwClassid, lbwClassid, wqfsClassid
                updater.m_bCloseLines = 0
            Case ldmqjClassid
                updater.m_bCloseLines = 0
        End Select

    End Sub

End Class
