' Tracks the curves a user sketches in Revit through a dynamic-model updater, then checks that
' sketch against the building elements it should sit on. Execute runs on each change the updater
' is triggered by. It adds new curve ids to the list passed to the constructor, which is kept by
' reference so the caller sees every change. It deletes additions once the sketch is locked, and
' in continuity mode it rejects segments that do not start where the last one ended. The public
' fields m_bCloseLines and m_OneOrTwo steer that flow. PDDecorateWall later reads the collected
' list, together with state held by Decorate, and warns when the curves do not meet a suitable
' host.
Imports Autodesk.Revit.DB
Imports ComponentFunctionLib
Imports RevitLibIxreVik

Public Class LineUpdater
    Implements IUpdater

    Private m_appId As AddInId
    ''' <summary>
    ''' Built in the constructor from the add-in id and a fixed GUID. GetUpdaterId returns it so
    ''' registration and triggers refer to this updater.
    ''' </summary>
    Private m_updaterId As UpdaterId
    ''' <summary>
    ''' The value 0 accepts any addition. The value 1 requires each new single curve to continue
    ''' from the last tracked one. The value -1 locks the sketch, so every later addition is
    ''' deleted. Execute switches to -1 itself when a loop closes, when a cap is reached, or after a
    ''' batch addition in mode 1.
    ''' </summary>
    Public m_bCloseLines As Integer
    ''' <summary>
    ''' The value -1 means no cap. The value 1 locks the sketch once two curves are tracked, and 2
    ''' locks it once three are. The cap is checked at the start of each Execute.
    ''' </summary>
    Public m_OneOrTwo As Integer
    ''' <summary>
    ''' Shared with the caller and read in this order by PDDecorateWall, so it must hold only curve
    ''' element ids.
    ''' </summary>
    Private m_LineIds As List(Of ElementId)

    Public Sub New(id As AddInId, lineIds As List(Of ElementId))
        m_bCloseLines = 0
        m_OneOrTwo = -1
        m_LineIds = lineIds
        m_appId = id
        m_updaterId = New UpdaterId(m_appId, New Guid("FBFBF6B2-4C06-42d4-68C1-D1B4EB593EFF"))
    End Sub

    Public Sub Execute(data As UpdaterData) Implements IUpdater.Execute
        Dim doc As Document = data.GetDocument()
        ' The cap is checked before the additions are handled. For example, with m_OneOrTwo = 1
        ' and two ids tracked, a third single curve is deleted in this same call.
        If m_OneOrTwo = 1 AndAlso Not (m_LineIds.Count < 2) Then
            m_bCloseLines = -1
        ElseIf m_OneOrTwo = 2 AndAlso Not (m_LineIds.Count < 3) Then
            m_bCloseLines = -1
        End If

        If data.GetAddedElementIds().Count = 1 Then
            If m_bCloseLines = -1 Then
                ' The new curve is removed from the document and is not tracked.
                doc.Delete(data.GetAddedElementIds().ElementAtOrDefault(0))
                Return
            End If
            ' Continuity applies only once at least one curve is tracked. The first curve of a
            ' sketch falls to the Else branch and is simply added.
            If m_bCloseLines = 1 AndAlso m_LineIds.Count <> 0 Then
                Dim firstCurve As Curve = Nothing
                Dim lastCurve As Curve = Nothing
                Dim newCurve As Curve = Nothing
                ' The kind of the first tracked curve decides how the first, last and new elements
                ' are cast. Detail and model curves both expose GeometryCurve.
                If TypeOf doc.GetElement(m_LineIds(0)) Is DetailCurve Then
                    firstCurve = CType(doc.GetElement(m_LineIds(0)), DetailCurve).GeometryCurve
                    lastCurve = CType(doc.GetElement(m_LineIds(m_LineIds.Count - 1)), DetailCurve).GeometryCurve
                    newCurve = CType(doc.GetElement(data.GetAddedElementIds().ElementAtOrDefault(0)), DetailCurve).GeometryCurve
                ElseIf TypeOf doc.GetElement(m_LineIds(0)) Is ModelCurve Then
                    firstCurve = CType(doc.GetElement(m_LineIds(0)), ModelCurve).GeometryCurve
                    lastCurve = CType(doc.GetElement(m_LineIds(m_LineIds.Count - 1)), ModelCurve).GeometryCurve
                    newCurve = CType(doc.GetElement(data.GetAddedElementIds().ElementAtOrDefault(0)), ModelCurve).GeometryCurve
                End If
                Dim firstStart As XYZ = firstCurve.GetEndPoint(0)
                Dim lastEnd As XYZ = lastCurve.GetEndPoint(1)
                Dim newStart As XYZ = newCurve.GetEndPoint(0)
                Dim newEnd As XYZ = newCurve.GetEndPoint(1)
                ' Endpoints are compared with a 0.0001 tolerance in Revit internal units. Example:
                ' the last curve ends at (10,0,0) and the new one starts at (10,0,0.00005), so the
                ' new one is appended. If it also ends where the first curve began, the loop is
                ' closed and the sketch locks.
                If lastEnd.DistanceTo(newStart) < 0.0001 Then
                    m_LineIds.Add(data.GetAddedElementIds().ElementAtOrDefault(0))
                    If firstStart.DistanceTo(newEnd) < 0.0001 Then m_bCloseLines = -1
                    Return
                End If
                ' A gap rejects the segment. The user is told to draw continuous segments and the
                ' curve is deleted, so the tracked list is unchanged.
                MsgBox("请绘制连续的线段", MsgBoxStyle.OkOnly, "错误")
                doc.Delete(data.GetAddedElementIds().ElementAtOrDefault(0))
            Else
                m_LineIds.Add(data.GetAddedElementIds().ElementAtOrDefault(0))
            End If
        ElseIf data.GetAddedElementIds().Count > 1 Then
            If m_bCloseLines = -1 Then
                For Each addedId As ElementId In data.GetAddedElementIds()
                    doc.Delete(addedId)
                Next
            Else
                For Each addedId As ElementId In data.GetAddedElementIds()
                    m_LineIds.Add(addedId)
                Next
            End If
            ' In continuity mode a batch addition ends the sketch, so any later additions are
            ' deleted.
            If m_bCloseLines = 1 Then m_bCloseLines = -1
        End If
        ' Each deleted id is removed from the tracked ids.
        For Each deletedId As ElementId In data.GetDeletedElementIds()
            ' List.Remove leaves the list unchanged for ids that are not tracked.
            m_LineIds.Remove(deletedId)
        Next
    End Sub

    Public Function GetAdditionalInformation() As String Implements IUpdater.GetAdditionalInformation
        Return "线"
    End Function

    Public Function GetChangePriority() As ChangePriority Implements IUpdater.GetChangePriority
        Return ChangePriority.Annotations
    End Function

    Public Function GetUpdaterId() As UpdaterId Implements IUpdater.GetUpdaterId
        Return m_updaterId
    End Function

    Public Function GetUpdaterName() As String Implements IUpdater.GetUpdaterName
        Return "Line Updater ."
    End Function

    ''' <summary>
    ''' Checks the tracked sketch against the hosts its decoration type needs. It only shows message
    ''' boxes and creates or returns nothing. It relies on Decorate.m_activeDoc, m_TypeId and
    ''' m_WallClassNames being set, and on every tracked id being a curve element.
    ''' </summary>
    Public Sub PDDecorateWall()
        Dim wallType As WallType = TryCast(Decorate.m_activeDoc.GetElement(Decorate.m_TypeId), WallType)
        ' The 构件类型 parameter of the chosen wall type selects which check below runs. A name not
        ' listed in any Case skips all checks.
        Dim className As String = RevitDBOClass.GetProperValue(wallType, Decorate.m_activeDoc, "构件类型")
        Dim curves As New List(Of Curve)
        For Each lineId As ElementId In m_LineIds
            Dim curveElem As CurveElement = CType(Decorate.m_activeDoc.GetElement(lineId), CurveElement)
            curves.Add(curveElem.GeometryCurve)
        Next
        ' Candidate hosts are limited to walls, columns and beams found by class name on the
        ' active view's level. Elements on other levels never count as hosts.
        Dim level As Level = RevitFloorClass.GetFloorLevel(Decorate.m_activeDoc, Decorate.m_activeDoc.ActiveView.GenLevel)
        Dim wallIds As New List(Of ElementId)
        For Each wallClassName As String In Decorate.m_WallClassNames
            wallIds.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(Decorate.m_activeDoc, wallClassName, level))
        Next
        Dim columnIds As New List(Of ElementId)
        For Each columnClassName As String In GeometryClass.m_ColumnClassNames
            columnIds.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(Decorate.m_activeDoc, columnClassName, level))
        Next
        Dim beamIds As New List(Of ElementId)
        For Each beamClassName As String In GeometryClass.m_BeamClassNames
            beamIds.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(Decorate.m_activeDoc, beamClassName, level))
        Next

        Select Case className
            Case "踢脚线", "内墙面", "外墙面", "墙裙", "外墙防水", "砼墙保温", "砖墙保温", "电梯井壁", "楼地面起卷"
                Dim walls As IList(Of Element) = Nothing
                Dim columns As IList(Of Element) = Nothing
                Dim hostElems As New List(Of Element)
                For Each curve As Curve In curves
                    ' Each curve becomes a thin solid extruded upward with the fixed sizes passed.
                    ' Walls and structural columns from the level lists that intersect it are
                    ' collected as possible hosts across all curves.
                    Dim solid As Solid = GeometryClass.CreateSolidFormCurve(Decorate.m_activeDoc, curve, 0.016, 32.8, New XYZ(0, 0, 1))
                    columns = Nothing
                    walls = Nothing
                    RevitIntersectClass.GetElementByInteserct(Decorate.m_activeDoc, GetType(Wall), solid, walls, wallIds)
                    RevitIntersectClass.GetElementByInteserct(Decorate.m_activeDoc, GetType(FamilyInstance), BuiltInCategory.OST_StructuralColumns, solid, columns, columnIds)
                    If walls IsNot Nothing Then hostElems.AddRange(walls)
                    If columns IsNot Nothing Then hostElems.AddRange(columns)
                Next
                Dim matchElem As Element = Nothing
                ' Each curve must match a wall edge or, failing that, a column edge. The loop
                ' stops at the first curve with neither match. So matchElem is Nothing if any
                ' curve is unmatched, and otherwise holds the last curve's host.
                For Each curve As Curve In curves
                    matchElem = Decorate.GetMatchingElemForEdge(hostElems, curve, "墙", Nothing, Nothing)
                    If matchElem Is Nothing Then
                        matchElem = Decorate.GetMatchingElemForEdge(hostElems, curve, "柱", Nothing, Nothing)
                    End If
                    If matchElem Is Nothing Then Exit For
                Next
                ' 楼地面起卷 is exempt only from the no-host branch. Both branches show the same redraw
                ' warning.
                If hostElems.Count = 0 AndAlso className <> "楼地面起卷" Then
                    MsgBox("绘制位置偏离，请重新绘制等", MsgBoxStyle.OkOnly, "提示")
                ElseIf matchElem Is Nothing Then
                    MsgBox("绘制位置偏离，请重新绘制等", MsgBoxStyle.OkOnly, "提示")
                End If
                ' 电梯井壁 must sit on a wall whose class is 砼内墙 or 砼外墙. An empty host class name also
                ' passes.
                If className = "电梯井壁" Then
                    Dim hostClassName As String = RevitDBOClass.GetProperValue(matchElem, Decorate.m_activeDoc, "构件类型")
                    If hostClassName <> "砼内墙" AndAlso hostClassName <> "砼外墙" AndAlso hostClassName <> "" Then
                        MsgBox("绘制位置偏离，请重新绘制等", MsgBoxStyle.OkOnly, "提示")
                    End If
                End If
                ' Wall face finishes compare the type's 保温基层 setting with the insulation walls on
                ' the level. 无保温 fails if a curve meets insulation, and 有保温 fails if a curve has
                ' none. Example: with 有保温 and three curves, where the second has no insulation,
                ' the loop stops at the second curve and warns.
                If className = "内墙面" OrElse className = "外墙面" Then
                    Dim insulations As IList(Of Element) = Nothing
                    Dim insulationIds As New List(Of ElementId)
                    Dim insulationBase As String = RevitDBOClass.GetProperValue(wallType, Decorate.m_activeDoc, "保温基层")
                    If insulationBase <> "" Then
                        Dim insulationElem As Element = Nothing
                        insulationIds.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(Decorate.m_activeDoc, "砼墙保温", level))
                        insulationIds.AddRange(GetRevitElementClass.GetLevelBoxElementIdByClassName(Decorate.m_activeDoc, "砖墙保温", level))
                        For Each curve As Curve In curves
                            Dim solid As Solid = GeometryClass.CreateSolidFormCurve(Decorate.m_activeDoc, curve, 0.016, 32.8, New XYZ(0, 0, 1))
                            RevitIntersectClass.GetElementByInteserct(Decorate.m_activeDoc, GetType(Wall), solid, insulations, insulationIds)
                            insulationElem = Decorate.GetMatchingElemForLocation(CType(insulations, List(Of Element)), curve, "")
                            If (insulationBase = "无保温" AndAlso insulationElem IsNot Nothing) OrElse (insulationBase = "有保温" AndAlso insulationElem Is Nothing) Then Exit For
                        Next
                        If insulationBase = "无保温" AndAlso insulationElem IsNot Nothing Then
                            MsgBox("绘制位置偏离，请重新绘制等", MsgBoxStyle.OkOnly, "提示")
                        ElseIf insulationBase = "有保温" AndAlso insulationElem Is Nothing Then
                            MsgBox("绘制位置偏离，请重新绘制等", MsgBoxStyle.OkOnly, "提示")
                        End If
                    End If
                End If
                ' Insulation types need a host of the matching wall class, concrete for 砼墙保温 and
                ' masonry for 砖墙保温. No warning is raised here when no host matched.
                If className = "砼墙保温" Then
                    Dim hostClassName As String = RevitDBOClass.GetProperValue(matchElem, Decorate.m_activeDoc, "构件类型")
                    If hostClassName <> "砼内墙" AndAlso hostClassName <> "砼外墙" AndAlso matchElem IsNot Nothing Then
                        MsgBox("绘制位置偏离，请重新绘制等", MsgBoxStyle.OkOnly, "提示")
                    End If
                ElseIf className = "砖墙保温" Then
                    Dim hostClassName As String = RevitDBOClass.GetProperValue(matchElem, Decorate.m_activeDoc, "构件类型")
                    If hostClassName <> "砌体内墙" AndAlso hostClassName <> "砌体外墙" AndAlso matchElem IsNot Nothing Then
                        MsgBox("绘制位置偏离，请重新绘制等", MsgBoxStyle.OkOnly, "提示")
                    End If
                End If

            ' Each curve must match a structural column edge, and the loop stops at the first
            ' miss. The checks after the loop only look at the columns found for the last curve
            ' examined.
            Case "独立柱面", "柱保温"
                Dim columns As IList(Of Element) = Nothing
                Dim matchColumn As Element = Nothing
                For Each curve As Curve In curves
                    Dim solid As Solid = GeometryClass.CreateSolidFormCurve(Decorate.m_activeDoc, curve, 0.016, 32.8, New XYZ(0, 0, 1))
                    columns = Nothing
                    RevitIntersectClass.GetElementByInteserct(Decorate.m_activeDoc, GetType(FamilyInstance), BuiltInCategory.OST_StructuralColumns, solid, columns, columnIds)
                    matchColumn = Decorate.GetMatchingElemForEdge(CType(columns, List(Of Element)), curve, "柱", Nothing, Nothing)
                    If matchColumn Is Nothing Then Exit For
                Next
                If columns Is Nothing OrElse columns.Count = 0 Then
                    MsgBox("绘制位置偏离，请重新绘制等", MsgBoxStyle.OkOnly, "提示")
                ElseIf matchColumn Is Nothing Then
                    MsgBox("绘制位置偏离，请重新绘制等", MsgBoxStyle.OkOnly, "提示")
                End If

            ' Follows the same per-curve pattern as the column case, but with structural framing
            ' and the 梁 edge match.
            Case "梁保温", "梁侧装饰"
                Dim beams As IList(Of Element) = Nothing
                Dim matchBeam As Element = Nothing
                For Each curve As Curve In curves
                    Dim solid As Solid = GeometryClass.CreateSolidFormCurve(Decorate.m_activeDoc, curve, 0.016, 32.8, New XYZ(0, 0, 1))
                    beams = Nothing
                    RevitIntersectClass.GetElementByInteserct(Decorate.m_activeDoc, GetType(FamilyInstance), BuiltInCategory.OST_StructuralFraming, solid, beams, beamIds)
                    matchBeam = Decorate.GetMatchingElemForEdge(CType(beams, List(Of Element)), curve, "梁", Nothing, Nothing)
                    If matchBeam Is Nothing Then Exit For
                Next
                If beams Is Nothing OrElse beams.Count = 0 Then
                    MsgBox("绘制位置偏离，请重新绘制等", MsgBoxStyle.OkOnly, "提示")
                ElseIf matchBeam Is Nothing Then
                    MsgBox("绘制位置偏离，请重新绘制等", MsgBoxStyle.OkOnly, "提示")
                End If
                ' A matched beam also needs a level from GetLastFloorLevel relative to its
                ' reference level. When none is found, the same warning is shown.
                If matchBeam IsNot Nothing Then
                    Dim levelId As ElementId = matchBeam.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM).AsElementId()
                    Dim beamLevel As Level = CType(Decorate.m_activeDoc.GetElement(levelId), Level)
                    Dim lastLevel As Level = RevitFloorClass.GetLastFloorLevel(Decorate.m_activeDoc, beamLevel)
                    If lastLevel Is Nothing Then
                        MsgBox("绘制位置偏离，请重新绘制等", MsgBoxStyle.OkOnly, "提示")
                    End If
                End If
        End Select
    End Sub
End Class
