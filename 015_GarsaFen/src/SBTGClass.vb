' Moves the tops of selected columns, walls and beams to the top of the highest floor above them
' that is thicker than 60 mm, and reports each element for which no such floor is found. Execute
' sorts the selection into three lists and passes each element to its own handler, which fills a
' CheckResult only on failure; failures are then shown in a MisplacementForm. Columns only have
' their top offset parameter changed. Walls and beams are split along floor outlines by recursive
' helpers that fill paired lists of base curves and top curves; these are ordered by distance from
' the element's start, merged where adjacent, and used to delete and recreate the element. Wall
' handling also records door and window inserts beforehand and places them again in whichever new
' wall contains their point.
Imports System.IO
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Architecture

Imports System.Windows.Forms

Imports System.Collections.Generic

Imports ComponentFunctionLib

Imports FuncIxreVik

Imports RevitGeometryLib
Imports RevitLibIxreVik

Imports LockClassGJ

''' <summary>
''' Manual transaction mode means the command opens its own transactions; each handler commits its
''' own, so one element's changes are committed before the next element is processed.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class SBTGClass
    Implements IExternalCommand

    ''' <summary>
    ''' These three fields are set at the start of Execute and read by every helper, so the helpers
    ''' can only run after Execute has assigned them.
    ''' </summary>
    Dim m_revit As ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Document

    ''' <summary>
    ''' Checks the licence, refuses to run while PubModule's handler holds a form, and classifies
    ''' the selected elements. If none qualify, it asks the user to pick. It then runs the matching
    ''' handler on each element and shows the collected failures. It returns Succeeded even when
    ''' some elements fail, because failures are reported through the form and not through the
    ''' result.
    ''' </summary>
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Autodesk.Revit.UI.Result Implements IExternalCommand.Execute

        '专业授权控制
        If Not LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.PipeTrench).Item1 Then
            ' Reached when the first item of the tuple from IsCheckMajor is False; the command
            ' stops before reading or changing the document.
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If

        ' While PubModule.m_Handler still holds a form, the command returns Failed without doing
        ' anything.
        If Not PubModule.m_Handler.m_Form Is Nothing Then
            Return Result.Failed
        End If

        ' Assigned here, before any handler runs, because every helper reads m_activeDoc and m_app
        ' instead of taking the document as an argument.
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        '自动判断类型
        Dim CheckColumns As New List(Of Element)
        Dim CheckWalls As New List(Of Element)
        Dim CheckBeams As New List(Of Element)

        Dim AllSelectElems As New List(Of element)

        ' Starts from whatever is already selected in the active view, so a preselection skips the
        ' pick prompt.
        AllSelectElems = RevitVersionClass.GetSelectElems(m_revit.Application.ActiveUIDocument)

        ' Columns are recognised by two category IDs and beams by one, as the inline notes say.
        ' Walls are recognised by an exact runtime type name, and elements of any other kind are
        ' dropped without a report.
        For Each elem0 As Autodesk.Revit.DB.Element In AllSelectElems
            If elem0.Category.Id.IntegerValue = -2000100 OrElse elem0.Category.Id.IntegerValue = -2001330 Then '结构柱
                CheckColumns.Add(elem0)
            ElseIf elem0.Category.Id.IntegerValue = -2001320 Then '梁
                CheckBeams.Add(elem0)
            ElseIf elem0.GetType().ToString() = "Autodesk.Revit.DB.Wall" Then '墙
                CheckWalls.Add(elem0)
            End If
        Next

        ' The pick prompt appears only when the preselection holds no column, wall or beam; a
        ' preselection with at least one of them is used as is, and its other elements are
        ' ignored.
        If CheckColumns.Count = 0 AndAlso CheckWalls.Count = 0 AndAlso CheckBeams.Count = 0 Then
            AllSelectElems.Clear()
            Dim references As IList(Of Reference) = Nothing

            ' PickObjects throws when the user cancels the pick. Catching that and returning
            ' Succeeded ends the command with no change and no report.
            Try
                references = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, "选择基础")
            Catch ex As Exception
                Return Result.Succeeded
            End Try

            For Each reference0 As Autodesk.Revit.DB.Reference In references
                Dim elem0 As Autodesk.Revit.DB.Element = m_activeDoc.GetElement(reference0.ElementId)
                AllSelectElems.Add(elem0)
            Next

            ' Picked elements go through the same classification as the preselection, so picked
            ' elements of other kinds are silently ignored too.
            For Each elem0 As Autodesk.Revit.DB.Element In AllSelectElems
                If elem0.Category.Id.IntegerValue = -2000100 OrElse elem0.Category.Id.IntegerValue = -2001330 Then '结构柱
                    CheckColumns.Add(elem0)
                ElseIf elem0.Category.Id.IntegerValue = -2001320 Then '梁
                    CheckBeams.Add(elem0)
                ElseIf elem0.GetType().ToString() = "Autodesk.Revit.DB.Wall" Then '墙
                    CheckWalls.Add(elem0)
                End If
            Next
        End If

        ' Holds only the results whose FailReason was filled in; an empty FailReason means the
        ' handler raised no report for that element.
        Dim CheckResultList As New List(Of CheckResult)

        '处理柱
        For Each elem0 As Element In CheckColumns
            ' A fresh CheckResult for each element keeps one element's failure text from carrying
            ' into the next. The handler's Boolean result is not used here, so handlers that
            ' return False without setting FailReason produce no report.
            Dim cr As New CheckResult
            Me.ResetTopOffsetParam_Column(elem0, Nothing, cr)
            If cr.FailReason <> "" Then
                CheckResultList.Add(cr)
            End If
        Next

        '处理墙
        For Each elem0 As Element In CheckWalls
            ' As for columns, one result object per wall; only a filled FailReason makes it into
            ' the report list.
            Dim cr As New CheckResult
            Me.ResetTopOffsetParam_Wall(elem0, cr)
            If cr.FailReason <> "" Then
                CheckResultList.Add(cr)
            End If
        Next

        '处理梁
        For Each elem0 As Element In CheckBeams
            ' Beams follow the same pattern. A beam whose helper finds no solid or no level
            ' returns False without a report.
            Dim cr As New CheckResult
            Me.ResetTopOffsetParam_Beam(elem0, cr)
            If cr.FailReason <> "" Then
                CheckResultList.Add(cr)
            End If
        Next

        ' The form is opened only when at least one element failed. If everything succeeded, or
        ' nothing was selected, the command finishes silently.
        If CheckResultList.Count <> 0 Then '显示结果
            Dim misform As New ComponentFunctionLib.MisplacementForm '实例化主窗体 
            misform.InitTreeView(m_revit.Application.ActiveUIDocument, CheckResultList)
            ' Uses the main window of the current process, which is Revit, as the owner. Show
            ' rather than ShowDialog lets Execute return while the form stays open.
            Dim HWND As IntPtr = Process.GetCurrentProcess().MainWindowHandle
            misform.Show(System.Windows.Forms.Control.FromHandle(HWND))
        End If
        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' Builds a vertical probe line at the column's insertion point, running from 40.5 above its
    ''' present top down to its base level. Floors around the column are collected with a solid
    ''' extruded from the column, and the line is intersected with each floor's solids. The highest
    ''' hit becomes the new top, stored as an offset from the top level. The method fills cr and
    ''' returns False when no qualifying floor surrounds the column. It returns False without a
    ''' report when floors exist but the line misses them.
    ''' </summary>
    Private Function ResetTopOffsetParam_Column(ByVal elem As Element, ByVal level0 As Level, ByRef cr As ComponentFunctionLib.CheckResult) As Boolean
        Dim fa_insert As FamilyInstance = elem

        Dim pt0 As XYZ = GeometryGraphy.GetLocationPoint(fa_insert) '插入点
        Dim level1_id As ElementId = elem.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM).AsElementId
        Dim level2_id As ElementId = elem.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM).AsElementId

        Dim level1 As Level
        Dim level2 As Level

        Dim oriTopOffset As Double
        Dim OribaseOffset As Double

        level1 = m_activeDoc.GetElement(level1_id)
        level2 = m_activeDoc.GetElement(level2_id)

        ' The present top offset, in internal units, places the upper end of the probe line so
        ' that floors above the current top are also reached.
        oriTopOffset = elem.Parameter(BuiltInParameter.SCHEDULE_TOP_LEVEL_OFFSET_PARAM).AsDouble  '获取插入构件顶标高相对偏移
        OribaseOffset = elem.Parameter(BuiltInParameter.SCHEDULE_BASE_LEVEL_OFFSET_PARAM).AsDouble

        '判断上部是否有板，如果都没有则报告
        Dim pt_base As New XYZ(pt0.X, pt0.Y, level2.Elevation)
        ' Example: top level elevation 10 and top offset 0 give a probe line from Z 50.5 down to
        ' the base level elevation, so any floor between those heights can be found.
        Dim pt_top As New XYZ(pt0.X, pt0.Y, level1.Elevation + oriTopOffset + 40.5)
        Dim curLine As Line = Line.CreateBound(pt_top, pt_base)

        '拉伸实体 
        Dim columnSolid As Solid = ComponentFunctionLib.GeometryClass.CreateSolidFormElem(m_activeDoc, elem, pt_top.Z - pt_base.Z, -1, New XYZ(0, 0, 1))
        Dim floorlist As IList(Of Element)
        floorlist = Nothing
        ' floorlist starts as Nothing and is filled through this call; the loop below assumes it
        ' is no longer Nothing afterwards.
        RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(m_activeDoc, columnSolid, floorlist, Nothing)

        Dim templist As New List(Of Element)
        For Each elemtmp As Element In floorlist
            ' Keeps only elements that IsFloor accepts, which requires one of two categories and a
            ' thickness parameter above 60 mm.
            If Me.IsFloor(m_activeDoc, elemtmp, level2) = False Then
                Continue For
            End If
            templist.Add(elemtmp)
        Next

        ' No qualifying floor overlaps the column, so cr is filled with the column's ID and advice
        ' text, and Execute lists it in the form.
        If templist.Count = 0 Then
            cr.FunctionName = "柱墙梁平板顶"
            cr.FailReason = "柱上方无板"
            cr.ElemID = elem.Id.ToString
            cr.ProcessingMode = "在柱边界范围上方未找到厚度大于等于60mm的板族；请核实模型进行调整后重新布置。"
            Return False
        End If

        ' -9999 is a sentinel. zpos ends as the highest intersection endpoint over every floor's
        ' solids, and stays below -9000 only if the probe line meets none of them.
        Dim zpos As Double = -9999
        For Each elemtmp As Element In templist
            Dim solids As List(Of Solid) = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(m_activeDoc, elemtmp)

            Dim Tempzpos As Double = -9999
            For Each solid0 As Solid In solids
                ' IntersectWithCurve returns the parts of the probe line that lie inside the
                ' solid. The highest endpoint of those parts is the floor's top face along the
                ' line, and the maximum over all floors picks the topmost floor.
                Dim curves As SolidCurveIntersection = solid0.IntersectWithCurve(curLine, Nothing)
                If curves.SegmentCount = 0 Then
                    Continue For
                End If

                For Each segCurve In curves
                    Dim pt1 As XYZ = segCurve.GetEndPoint(0)
                    Dim pt2 As XYZ = segCurve.GetEndPoint(1)
                    Tempzpos = Math.Max(Tempzpos, Math.Max(pt1.Z, pt2.Z))
                Next
            Next
            zpos = Math.Max(zpos, Tempzpos)
        Next

        ' Floors surround the column but the line through its insertion point misses them all, for
        ' example when a floor only overlaps the column's edge. The column is left unchanged and
        ' no report is made.
        If zpos < -9000 Then
            Return False
        End If

        ' Each column gets its own short transaction, so columns already processed stay changed
        ' whatever happens to later elements.
        Dim t As New Transaction(m_activeDoc, "SBTG")
        t.Start()
        ' The offset is measured from the top level. Example: the highest hit at Z 11.5 with the
        ' top level at 10 gives a new top offset of 1.5.
        Dim val As Double = zpos - level1.Elevation
        elem.Parameter(BuiltInParameter.SCHEDULE_TOP_LEVEL_OFFSET_PARAM).Set(val)
        t.Commit()
        Return True
    End Function

    ''' <summary>
    ''' Records the wall's door and window inserts, then splits its location curve under the floors
    ''' above and orders and merges the pieces. It leaves the wall alone when the result equals its
    ''' present top. Otherwise it deletes the wall and creates one new wall per piece, rectangular
    ''' when the top is flat and profile-based otherwise. In a second transaction it places each
    ''' recorded insert again in the new wall that contains its point. It returns False whenever
    ''' nothing was changed.
    ''' </summary>
    Private Function ResetTopOffsetParam_Wall(ByVal elem As Element, ByRef cr As ComponentFunctionLib.CheckResult) As Boolean
        Dim wallElem As Wall = elem
        Dim wallTypeObj As WallType = wallElem.WallType

        '原标高0
        Dim level1_id As ElementId = elem.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).AsElementId
        Dim level2_id As ElementId = elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId

        Dim level1 As Level
        Dim level2 As Level

        Dim oriTopOffset As Double
        Dim OribaseOffset As Double

        ' level1 is Nothing when the wall's top is not attached to a level. oldTopZ then uses the
        ' unconnected height added to the base instead.
        level1 = m_activeDoc.GetElement(level1_id)
        level2 = m_activeDoc.GetElement(level2_id)

        ' Despite the names, oriTopOffset holds the wall's base offset and OribaseOffset its top
        ' offset, and every later expression uses them that way.
        oriTopOffset = elem.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble
        OribaseOffset = elem.Parameter(BuiltInParameter.WALL_TOP_OFFSET).AsDouble

        Dim oriOpeningData As New List(Of OpeningData)
        ' Finds inserts, including rectangular openings but not shadows or embedded walls. Only
        ' two insert categories are kept; the inline note calls the rest non-door/window openings.
        Dim wdids As List(Of ElementId) = wallElem.FindInserts(True, False, False, False)
        '通用洞口
        For Each wdid As ElementId In wdids
            Dim elem0 As Element = m_activeDoc.GetElement(wdid)
            If elem0.Category.Id.IntegerValue <> -2000014 AndAlso elem0.Category.Id.IntegerValue <> -2000023 Then
                '非门窗洞口
                Continue For
            End If
            ' The location point, type and the 构件类型 property value are captured now, because
            ' deleting the wall takes its inserts with it, and the captured values are all that is
            ' needed to place and tag each insert again.
            Dim opening0 As New OpeningData
            opening0.Point = GeometryGraphy.GetLocationPoint(elem0)
            opening0.TypeId = elem0.GetTypeId
            opening0.ClassName = RevitDBOClass.GetProperValue(elem0, m_activeDoc, "构件类型")
            oriOpeningData.Add(opening0)
        Next

        ' The transaction is created here but started only after every geometry check, so the
        ' early returns below leave the document untouched.
        Dim trans As New Transaction(m_activeDoc, "SBTG")

        '获取墙的直线段和圆弧段
        Dim inlination As Curve = GeometryGraphy.GetLocationCurve(elem)
        Dim resetDCurves As New List(Of Curve) '保存底边被降低后的曲线
        Dim resetUCurves As New List(Of Curve) '保存直接生成的曲线
        GetTopOffsetWallCurves(elem, True, cr, inlination, resetDCurves, resetUCurves)
        ' No top pieces means the helper stopped early, either because the search solid could not
        ' be built or because it reported that no floor is above the wall. In both cases the wall
        ' is kept.
        If resetUCurves.Count = 0 Then
            Return False
        End If

        '针对直线段抹头的情况，将所有直线段组合后抹头
        Dim OutCurves As New List(Of Curve)
        Dim OutUpCurves As New List(Of Curve)
        ' A single piece needs no ordering or merging and is used directly.
        If resetDCurves.Count = 1 Then
            OutUpCurves.Add(resetUCurves(0))
            OutCurves.Add(resetDCurves(0))
        ElseIf resetDCurves.Count > 1 Then
            ' Insertion sort of piece indices by the distance from the wall's start point to each
            ' piece's midpoint. Ties keep their first-seen order because the comparison is strict.
            ' Example: midpoints 8, 2 and 5 from the start give sortlist 1, 2, 0.
            Dim wallline As Curve = GeometryGraphy.GetLocationCurve(elem)
            Dim wallPt As XYZ = wallline.GetEndPoint(0)
            Dim sortlist As New List(Of Integer)
            Dim index As Integer = 0
            For Each tcurve As Curve In resetDCurves
                If sortlist.Count = 0 Then
                    sortlist.Add(index)
                    index = index + 1
                    Continue For
                End If
                Dim pt As XYZ = GeometryGraphy.GetCenterPtForCurve(tcurve)
                Dim dis As Double = wallPt.DistanceTo(pt)
                Dim ischanged As Boolean = False
                Dim tindex As Integer = 0
                For Each sIndex As Integer In sortlist
                    Dim ptforsort As XYZ = GeometryGraphy.GetCenterPtForCurve(resetDCurves(sIndex))
                    Dim sortdis As Double = wallPt.DistanceTo(ptforsort)
                    If dis < sortdis Then
                        ischanged = True
                        sortlist.Insert(tindex, index)
                        Exit For
                    End If
                    tindex = tindex + 1
                Next
                If ischanged = False Then
                    sortlist.Add(index)
                End If
                index = index + 1
            Next

            ' Walks the pieces in order and tries to merge each top curve with the previous kept
            ' one. On success both the last top and last base entries are replaced by merged
            ' curves; otherwise the pair is appended. OutUpCurves and OutCurves therefore stay
            ' index-aligned.
            For indexO As Integer = 0 To sortlist.Count - 1
                If indexO = 0 Then
                    OutUpCurves.Add(resetUCurves(sortlist(0)))
                    OutCurves.Add(resetDCurves(sortlist(0)))
                Else
                    Dim curveO11 As Curve = OutUpCurves(OutUpCurves.Count - 1)
                    Dim curveO12 As Curve = OutCurves(OutCurves.Count - 1)

                    Dim curveO21 As Curve = resetUCurves(sortlist(indexO))
                    Dim curveO22 As Curve = resetDCurves(sortlist(indexO))

                    Dim mergeCU As Curve = ComponentFunctionLib.GeometryMath.MergeTwoCurve(curveO11, curveO21)

                    If mergeCU IsNot Nothing Then
                        OutUpCurves.RemoveAt(OutUpCurves.Count - 1)
                        OutCurves.RemoveAt(OutCurves.Count - 1)
                        OutUpCurves.Add(mergeCU)
                        Dim mergeCD As Curve = ComponentFunctionLib.GeometryMath.MergeTwoCurve(curveO12, curveO22)
                        OutCurves.Add(mergeCD)
                    Else
                        OutUpCurves.Add(curveO21)
                        OutCurves.Add(curveO22)
                    End If
                End If
            Next
        End If
        ' A single flat top at the wall's present top (its top level plus top offset, or its base
        ' plus its unconnected height) means nothing would change, so the wall is left as it is.
        If OutUpCurves.Count = 1 Then
            If ComponentFunctionLib.GeometryMath.double_equals(OutUpCurves(0).GetEndPoint(0).Z, OutUpCurves(0).GetEndPoint(1).Z) Then
                ' depth is the planned height above the piece's base start point, and it is
                ' compared with the present height measured from that same point. Example: a base
                ' at Z 0, a new flat top at 10 and oldTopZ 10 give equal heights, so no change is
                ' made.
                Dim depth As Double = OutUpCurves(0).GetEndPoint(0).Z - OutCurves(0).GetEndPoint(0).Z
                Dim oldTopZ As Double = If(level1 Is Nothing, level2.Elevation + oriTopOffset + elem.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble, level1.Elevation + OribaseOffset)
                If ComponentFunctionLib.GeometryMath.double_equals(depth, oldTopZ - OutCurves(0).GetEndPoint(0).Z) Then
                    Return False
                End If
            End If
        End If

        ' isFlat is True exactly when CalcNewResetDCurves finds the wall's lowest profile edge
        ' tilted, or at a different height from the location line. otDCurves then holds the base
        ' pieces moved onto that edge. For arc walls, isFlat is False.
        Dim otDCurves As New List(Of Curve) '计算底边差值（斜线段的话）
        Dim isFlat As Boolean = Me.CalcNewResetDCurves(elem, OutCurves, otDCurves)

        Dim newElemList As New List(Of Wall)

        ' Deletion and all new walls share one transaction, so they commit together.
        trans.Start()

        '获取显示类型
        Dim clname As String = RevitDBOClass.GetProperValue(elem, m_activeDoc, "构件类型")
        m_activeDoc.Delete(elem.Id)

        ' indNum indexes OutCurves and otDCurves in step with OutUpCurves, and it is advanced on
        ' every path, including the skip branch, so the lists never fall out of step.
        Dim indNum As Integer = 0
        '生成新墙
        For Each dCurve As Curve In OutUpCurves
            ' Builds a closed profile. The bottom edge comes from the shifted base piece, and the
            ' top corners sit above each base end at the Z of the matching end of the top curve.
            ' Edges for which CreateLine returns Nothing are left out, so the profile can have
            ' fewer than four edges.
            If isFlat Then
                Dim tercurve As Curve = otDCurves(indNum)

                Dim loopCurves As New List(Of Curve)
                Dim pt11 As XYZ = New XYZ(tercurve.GetEndPoint(0).X, tercurve.GetEndPoint(0).Y, tercurve.GetEndPoint(0).Z)
                Dim pt12 As XYZ = New XYZ(tercurve.GetEndPoint(1).X, tercurve.GetEndPoint(1).Y, tercurve.GetEndPoint(1).Z)

                Dim pt21 As XYZ = New XYZ(pt12.X, pt12.Y, dCurve.GetEndPoint(1).Z)
                Dim pt22 As XYZ = New XYZ(pt11.X, pt11.Y, dCurve.GetEndPoint(0).Z)


                Dim line1 As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt11, pt12)
                Dim line2 As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt12, pt21)
                Dim line3 As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt21, pt22)
                Dim line4 As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt22, pt11)

                If line1 IsNot Nothing Then
                    loopCurves.Add(line1)
                End If
                If line2 IsNot Nothing Then
                    loopCurves.Add(line2)
                End If
                If line3 IsNot Nothing Then
                    loopCurves.Add(line3)
                End If
                If line4 IsNot Nothing Then
                    loopCurves.Add(line4)
                End If

                ' The profile wall keeps the original wall type and base level. It then receives
                ' the extensible-storage entity for its display type, the display-type value, and
                ' a database item entry, in that order.
                Dim newWall9 As Wall = ComponentFunctionLib.GeometryClass.NewNonRectangularWall(m_activeDoc, loopCurves, wallTypeObj.Id, level2.Id, True)

                RevitDBOClass.AddProperty(newWall9, RevitDBOClass.GetEntity(clname, m_activeDoc, Nothing, ""))

                RevitDBOClass.SetPropertyValue(newWall9, "显示类型", clname, m_activeDoc)
                SqlDbOperating.DBOperationClass.GetPub_cpt_ItemId(newWall9.Id.IntegerValue, newWall9.Name, clname)

                newElemList.Add(newWall9)
            Else
                Dim depthC As Double

                Dim tercurve As Curve = OutCurves(indNum)

                ' The height of a rectangular wall is measured from the base level plus the base
                ' offset. Example: level elevation 0, base offset 0.5 and a top at Z 10.5 give
                ' depthC 10.
                depthC = dCurve.GetEndPoint(0).Z - (level2.Elevation + oriTopOffset)

                ' A flat top gives a normal curve-based wall with that height and base offset. A
                ' height of zero or less creates no wall for this piece. This branch adds no
                ' property tagging.
                If ComponentFunctionLib.GeometryMath.double_equals(dCurve.GetEndPoint(0).Z, dCurve.GetEndPoint(1).Z) Then
                    If depthC <= 0 Then
                        indNum = indNum + 1
                        Continue For
                    End If
                    Dim newWall As Wall = Wall.Create(m_activeDoc, tercurve, wallTypeObj.Id, level2.Id, depthC, oriTopOffset, True, True)
                    newElemList.Add(newWall)
                ElseIf TypeOf dCurve Is Line Then
                    Dim CurveLoop2 As New List(Of Curve)
                    Dim pt11 As XYZ = New XYZ(tercurve.GetEndPoint(0).X, tercurve.GetEndPoint(0).Y, tercurve.GetEndPoint(0).Z)
                    Dim pt12 As XYZ = New XYZ(tercurve.GetEndPoint(1).X, tercurve.GetEndPoint(1).Y, tercurve.GetEndPoint(1).Z)

                    Dim pt21 As XYZ = New XYZ(pt12.X, pt12.Y, dCurve.GetEndPoint(1).Z)
                    Dim pt22 As XYZ = New XYZ(pt11.X, pt11.Y, dCurve.GetEndPoint(0).Z)

                    Dim line1 As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt11, pt12)
                    Dim line2 As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt12, pt21)
                    Dim line3 As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt21, pt22)
                    Dim line4 As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt22, pt11)

                    If line1 IsNot Nothing Then
                        CurveLoop2.Add(line1)
                    End If
                    If line2 IsNot Nothing Then
                        CurveLoop2.Add(line2)
                    End If
                    If line3 IsNot Nothing Then
                        CurveLoop2.Add(line3)
                    End If
                    If line4 IsNot Nothing Then
                        CurveLoop2.Add(line4)
                    End If

                    Dim newWall9 As Wall = ComponentFunctionLib.GeometryClass.NewNonRectangularWall(m_activeDoc, CurveLoop2, wallTypeObj.Id, level2.Id, True)

                    RevitDBOClass.AddProperty(newWall9, RevitDBOClass.GetEntity(clname, m_activeDoc, Nothing, ""))
                    RevitDBOClass.SetPropertyValue(newWall9, "显示类型", clname, m_activeDoc)   '放置的类型
                    SqlDbOperating.DBOperationClass.GetPub_cpt_ItemId(newWall9.Id.IntegerValue, newWall9.Name, clname)

                    newElemList.Add(newWall9)
                End If
            End If
            indNum = indNum + 1
        Next

        ' Committing before the insert pass lets Revit regenerate, so the new walls have geometry
        ' that the probe lines below can intersect.
        trans.Commit()

        '判断原墙上预留洞是否被剪切,如果被剪,则找到剪的墙,在原位置添加
        '在新生成的墙中找
        trans.Start()
        ' Each recorded insert is tested with a vertical line running from 20 below to 20 above
        ' its point, against the first solid of each new wall. The last wall hit wins because the
        ' loop does not stop on a hit. An insert whose point lies in no new wall is not placed
        ' again.
        For Each opD As OpeningData In oriOpeningData
            Dim foundWall As Element = Nothing
            For Each newWall As Wall In newElemList
                Dim solids As List(Of Solid) = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(m_activeDoc, newWall)
                If solids.Count > 0 Then
                    Dim tmpline As Line = Line.CreateBound(New XYZ(opD.Point.X, opD.Point.Y, opD.Point.Z - 20), New XYZ(opD.Point.X, opD.Point.Y, opD.Point.Z + 20))
                    Dim CurveSol As SolidCurveIntersection = solids(0).IntersectWithCurve(tmpline, Nothing)
                    If CurveSol.SegmentCount <= 0 Then
                        Continue For
                    End If
                    foundWall = newWall
                End If
            Next
            If foundWall IsNot Nothing Then
                Dim famsym As FamilySymbol = m_activeDoc.GetElement(opD.TypeId)
                ' A family symbol has to be active before instances of it can be created, so an
                ' inactive type is activated first.
                If famsym.IsActive = False Then
                    famsym.Activate()
                End If
                Dim newpt As XYZ = New XYZ(opD.Point.X, opD.Point.Y, opD.Point.Z)
                Dim lvl As Level = m_activeDoc.GetElement(foundWall.LevelId)
                ' The copy is hosted on the found wall at the original point and on that wall's
                ' level, then tagged with the class name captured before the old wall was deleted.
                Dim fa As FamilyInstance = m_activeDoc.Create.NewFamilyInstance(newpt, famsym, foundWall, lvl, StructuralType.NonStructural)
                Dim ent As ExtensibleStorage.Entity = RevitDBOClass.GetEntity(opD.ClassName, m_activeDoc, Nothing, "")

                RevitDBOClass.AddProperty(fa, ent)
                RevitDBOClass.SetPropertyValue(fa, "显示类型", opD.ClassName, m_activeDoc)
                SqlDbOperating.DBOperationClass.GetPub_cpt_ItemId(fa.Id.IntegerValue, fa.Name, opD.ClassName)
            End If
        Next
        trans.Commit()

        Return True
    End Function

    ''' <summary>
    ''' Resolves one base curve. It extrudes a solid along InCurve, collects qualifying floors, and
    ''' orders them by the height of their upward face, highest first. It then cuts the curve with
    ''' the outline of the first floor that yields a piece. That piece gets a top taken from the
    ''' floor's solid at both ends, and the leftover parts recurse with isFirst False. Each call
    ''' appends exactly one base/top pair unless it returns before any list is touched. Only the
    ''' first call can fill cr.
    ''' </summary>
    Private Sub GetTopOffsetWallCurves(ByVal elem As Element, ByVal isFirst As Boolean, ByRef cr As ComponentFunctionLib.CheckResult, Optional ByRef InCurve As Curve = Nothing, Optional ByRef resetDCurves As List(Of Curve) = Nothing, Optional ByRef resetUCurves As List(Of Curve) = Nothing)
        Dim wallElem As Wall = elem
        Dim wallTypeObj As WallType = wallElem.WallType
        Dim level1_id As ElementId = elem.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).AsElementId
        Dim level2_id As ElementId = elem.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT).AsElementId

        Dim level1 As Level
        Dim level2 As Level
        level1 = m_activeDoc.GetElement(level1_id)
        level2 = m_activeDoc.GetElement(level2_id)

        Dim oriTopOffset As Double
        Dim OribaseOffset As Double

        oriTopOffset = elem.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble
        OribaseOffset = elem.Parameter(BuiltInParameter.WALL_TOP_OFFSET).AsDouble
        ' The wall's present top: its top level plus top offset, or its base plus its unconnected height.
        Dim oldTopZ As Double = If(level1 Is Nothing, level2.Elevation + oriTopOffset + elem.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble, level1.Elevation + OribaseOffset)

        ' The wall width and the top offset plus 40.5 are passed as the solid's size arguments,
        ' extruded upward along the piece. A failed extrusion returns before anything is added.
        Dim curveSolid As Solid = ComponentFunctionLib.GeometryClass.CreateSolidFormCurve(m_activeDoc, InCurve, wallElem.Width, OribaseOffset + 40.5, New XYZ(0, 0, 1))

        If curveSolid Is Nothing Then
            Return
        End If
        Dim fList As IList(Of Element) = Nothing
        ' This overload restricts the search to Floor elements and fills fList through the call.
        RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(m_activeDoc, GetType(Floor), curveSolid, fList)

        Dim templist As New List(Of Element)
        For Each elemtmp As Element In fList
            If Me.IsFloor(m_activeDoc, elemtmp, level2) = False Then
                Continue For
            End If
            templist.Add(elemtmp)
        Next

        ' Only the first call reports a missing floor. A recursive call with no floors continues
        ' and ends in the keep-present-top branch below.
        If templist.Count = 0 AndAlso isFirst = True Then
            cr.FunctionName = "柱墙梁平板顶"
            cr.FailReason = "墙上方无板"
            cr.ElemID = elem.Id.ToString
            cr.ProcessingMode = "在墙边线范围内上方未找到厚度大于等于60mm的板族，请核实模型再进行重新布置。"
            Return
        End If

        Dim lastUFloorZVal As Double = -9999
        Dim tempFloors As New List(Of Element)
        '找最上层的板
        For Each elemtmp As Element In templist
            Dim uFacelist As List(Of PlanarFace) = ComponentFunctionLib.GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, elemtmp)
            If uFacelist.Count = 0 Then
                Continue For
            End If

            Dim uFace As Face = uFacelist(0)
            Dim val As Double = uFace.Evaluate(New UV(0.5, 0.5)).Z

            If tempFloors.Count = 0 Then
                tempFloors.Add(elemtmp)

            Else
                Dim index As Integer = 0
                For Each tempelem As Element In tempFloors
                    Dim uFacelist0 As List(Of PlanarFace) = ComponentFunctionLib.GeometryClass.GetUFaceFromInstance(m_activeDoc, m_app, tempelem)
                    If uFacelist0.Count = 0 Then
                        Continue For
                    End If
                    Dim uFace0 As Face = uFacelist0(0)
                    Dim val0 As Double = uFace0.Evaluate(New UV(0.5, 0.5)).Z
                    If val >= val0 Then
                        tempFloors.Insert(index, elemtmp)
                        Exit For
                    End If
                    index = index + 1
                Next
                If index = tempFloors.Count Then
                    tempFloors.Add(elemtmp)
                End If
            End If
        Next

        ' When no floor has an upward face, the piece keeps its present height and its top is the
        ' base curve raised to the wall's present top.
        If tempFloors.Count = 0 Then
            Dim newResetUCurve As Curve = InCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, oldTopZ - InCurve.GetEndPoint(0).Z)))
            resetUCurves.Add(newResetUCurve)
            resetDCurves.Add(InCurve)
            Return
        End If

        '剪切最上层的板 
        Dim oFloor As Floor = Nothing
        Dim resetCurve As Curve = InCurve
        Dim depthCurves As List(Of Curve) = Nothing

        ' Each floor that is tried is unjoined inside this transaction before its outline is read.
        ' The unjoins are committed even when no floor ends up cutting the curve.
        Dim trans As New Transaction(m_activeDoc, "qxFloor")
        trans.Start()
        For Each elemtmp As Element In tempFloors
            RevitVersionClass.UnjoinGeometry(m_activeDoc, elemtmp, True)

            '修改后，全部获取
            Dim pmcurveArr As New CurveArray
            If TypeOf elemtmp Is Floor Then
                ComponentFunctionLib.GeometryClass.GetPmCurveArrFromFloor(m_activeDoc, m_app, elemtmp, pmcurveArr, Nothing, 0, True)
            End If

            If pmcurveArr.Size = 0 Then
                Continue For
            End If

            '修正二：以墙边线为准,获取板与墙相减后的边线，停止
            Dim pstTran As New XYZ(0, 0, InCurve.GetEndPoint(0).Z - pmcurveArr(0).GetEndPoint(0).Z)
            Dim OutcurveArr As New CurveArray
            For Each InfCurve As Curve In pmcurveArr
                Dim outfCurve As Curve = InfCurve.CreateTransformed(Transform.CreateTranslation(pstTran))
                OutcurveArr.Append(outfCurve)
            Next

            ' The result is judged by resetCurve after the call. If it is Nothing, this floor is
            ' skipped and the state is reset to the whole curve; otherwise this floor is taken and
            ' the search stops, with depthCurves holding the parts left over.
            depthCurves = ComponentFunctionLib.GeometryMath.CutCurve(resetCurve, OutcurveArr)
            If resetCurve Is Nothing Then
                resetCurve = InCurve
                depthCurves = Nothing
            Else
                oFloor = elemtmp
                Exit For
            End If
        Next
        trans.Commit()

        ' No floor produced a piece, so the whole curve keeps the wall's present top.
        If oFloor Is Nothing Then
            Dim newResetUCurve As Curve = InCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, oldTopZ - InCurve.GetEndPoint(0).Z)))
            resetUCurves.Add(newResetUCurve)
            resetDCurves.Add(InCurve)
            Return
        End If

        ' Probe lines at the two ends of the piece run from 40.5 below the base level to 40.5
        ' above the base level plus base offset plus top offset, downward. They are later
        ' intersected with the chosen floor's solids.
        Dim pt1 As XYZ = New XYZ(resetCurve.GetEndPoint(0).X, resetCurve.GetEndPoint(0).Y, level2.Elevation - 40.5)
        Dim pt2 As XYZ = New XYZ(resetCurve.GetEndPoint(0).X, resetCurve.GetEndPoint(0).Y, level2.Elevation + oriTopOffset + OribaseOffset + 40.5)
        Dim tmpl1 As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt2, pt1)

        Dim pt3 As XYZ = New XYZ(resetCurve.GetEndPoint(1).X, resetCurve.GetEndPoint(1).Y, level2.Elevation - 40.5)
        Dim pt4 As XYZ = New XYZ(resetCurve.GetEndPoint(1).X, resetCurve.GetEndPoint(1).Y, level2.Elevation + oriTopOffset + OribaseOffset + 40.5)
        Dim tmpl2 As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt4, pt3)

        ' Despite the names, minZ ends as the floor top at the piece's start and maxZ as the floor
        ' top at its end, each being the highest intersection on that end's probe line.
        Dim minZ As Double = -9999
        Dim maxZ As Double = -9999

        Dim solids As List(Of Solid) = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(m_activeDoc, oFloor)
        For Each solid0 As Solid In solids
            Dim curve1 As SolidCurveIntersection = solid0.IntersectWithCurve(tmpl1, Nothing)
            If curve1.SegmentCount <> 0 Then
                For Each segCurve In curve1
                    Dim pt11 As XYZ = segCurve.GetEndPoint(0)
                    Dim pt12 As XYZ = segCurve.GetEndPoint(1)
                    minZ = Math.Max(minZ, Math.Max(pt11.Z, pt12.Z))
                Next
            End If

            Dim curve2 As SolidCurveIntersection = solid0.IntersectWithCurve(tmpl2, Nothing)
            If curve2.SegmentCount <> 0 Then
                For Each segCurve In curve2
                    Dim pt11 As XYZ = segCurve.GetEndPoint(0)
                    Dim pt12 As XYZ = segCurve.GetEndPoint(1)
                    maxZ = Math.Max(maxZ, Math.Max(pt11.Z, pt12.Z))
                Next
            End If
        Next

        ' If either end misses the floor, both ends fall back to the wall's present top, so one
        ' miss keeps the whole piece flat at its old height.
        If minZ < -9000 OrElse maxZ < -9000 Then
            minZ = oldTopZ
            maxZ = oldTopZ
        End If

        ' A straight piece gets a top line from minZ at its start to maxZ at its end, so a sloped
        ' floor gives a sloped top. For an arc, the piece is translated up so that its lower end
        ' height becomes the top. Example: level 0, base offset 0, with ends at 10 and 10.5, gives
        ' a shift of 10. Other curve types add Nothing as the top.
        Dim curvesO As Curve = Nothing
        If TypeOf resetCurve Is Line Then
            curvesO = ComponentFunctionLib.GeometryClass.CreateLine(New XYZ(resetCurve.GetEndPoint(0).X, resetCurve.GetEndPoint(0).Y, minZ), New XYZ(resetCurve.GetEndPoint(1).X, resetCurve.GetEndPoint(1).Y, maxZ))
        ElseIf TypeOf resetCurve Is Arc Then
            Dim deltaZ As Double = Math.Min(minZ, maxZ)
            Dim pt As XYZ = New XYZ(0, 0, deltaZ - (level2.Elevation + oriTopOffset))
            curvesO = resetCurve.CreateTransformed(Transform.CreateTranslation(pt))
        End If

        resetUCurves.Add(curvesO)
        resetDCurves.Add(resetCurve)

        ' Without leftovers, the recursion stops. Otherwise each leftover part is resolved the
        ' same way against the floors below the chosen one, appending its own pairs.
        If depthCurves Is Nothing Then
            Return
        End If

        For Each curveF As Curve In depthCurves
            Me.GetTopOffsetWallCurves(elem, False, cr, curveF, resetDCurves, resetUCurves)
        Next
    End Sub

    ''' <summary>
    ''' 计算直线与斜线的高差
    ''' 直线墙：根据计算低边修改底部边
    ''' 斜线墙：高差不等于原偏移,根据高差整体平移，高差等于原偏移，移动墙组件
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="resetDCurves"></param>
    ''' <param name="resetDCurves_"></param>
    ''' <remarks></remarks>
    Private Function CalcNewResetDCurves(ByVal elem As Element, ByVal resetDCurves As List(Of Curve), ByRef resetDCurves_ As List(Of Curve)) As Boolean
        Dim bR As Boolean = False

        Dim wallCurve As Curve = GeometryGraphy.GetLocationCurve(elem)
        Dim val As Double = 0

        If TypeOf wallCurve Is Arc Then
            resetDCurves_.AddRange(resetDCurves)
            Return False
        End If

        Dim curveArr As New CurveArray
        ComponentFunctionLib.GeometryClass.GetCurveArrFromWall(m_activeDoc, m_app, elem, curveArr, Nothing)

        Dim oCurve As Curve = Nothing
        Dim minz As Double = 9999
        ' The 9999 start value is overwritten by the first curve, and each later curve replaces it
        ' only when its midpoint is strictly lower.
        For Each Lind As Autodesk.Revit.DB.Curve In curveArr
            Dim pt As XYZ = GeometryGraphy.GetCenterPtForCurve(Lind)
            If oCurve Is Nothing Then
                minz = pt.Z
                oCurve = Lind
            Else
                If pt.Z < minz Then
                    minz = pt.Z
                    oCurve = Lind
                End If
            End If
        Next

        Dim line0V As XYZ = oCurve.GetEndPoint(1) - oCurve.GetEndPoint(0)
        Dim line1V As XYZ = wallCurve.GetEndPoint(1) - wallCurve.GetEndPoint(0)

        val = line0V.AngleTo(line1V)
        If val > Math.PI / 2 Then     '大于90度
            val = Math.PI - val
            oCurve = ComponentFunctionLib.GeometryMath.ReverseCurve(oCurve)
            line0V = oCurve.GetEndPoint(1) - oCurve.GetEndPoint(0)
        End If

        Dim pt0 As XYZ = wallCurve.GetEndPoint(0)
        ' deltaDep is the straight distance between the two start points, made negative when the
        ' profile's bottom edge starts below the location line. Example: a start at Z 0 with the
        ' edge starting at Z -0.5 directly below gives -0.5.
        Dim deltaDep As Double = wallCurve.GetEndPoint(0).DistanceTo(oCurve.GetEndPoint(0))

        If oCurve.GetEndPoint(0).Z < wallCurve.GetEndPoint(0).Z Then
            deltaDep = -deltaDep
        End If

        '随便调整墙体
        If Not ComponentFunctionLib.GeometryMath.double_equals(val, 0.0) Then
            bR = True
        Else
            If Not ComponentFunctionLib.GeometryMath.double_equals(oCurve.GetEndPoint(0).Z, wallCurve.GetEndPoint(0).Z) Then
                bR = True
            End If
        End If

        Dim tempInt As Integer = 1

        ' A bottom edge rising along the wall direction adds the tan-based rise; a falling one
        ' subtracts it.
        If line0V.Z >= 0 Then
            tempInt = 1
        Else
            tempInt = -1
        End If

        ' When bR is False the output list stays empty for straight walls, and the caller then
        ' uses OutCurves instead.
        If bR Then
            For Each curveO As Curve In resetDCurves
                Dim pt1 As XYZ = curveO.GetEndPoint(0)
                Dim pt2 As XYZ = curveO.GetEndPoint(1)

                Dim dis1 As Double = pt0.DistanceTo(pt1)
                Dim dis2 As Double = pt0.DistanceTo(pt2)

                Dim hD1 As Double = dis1 * Math.Tan(val)
                Dim hD2 As Double = dis2 * Math.Tan(val)

                Dim curveO__ As Curve = ComponentFunctionLib.GeometryClass.CreateLine(New XYZ(pt1.X, pt1.Y, pt1.Z + deltaDep + tempInt * hD1), New XYZ(pt2.X, pt2.Y, pt2.Z + deltaDep + tempInt * hD2))

                resetDCurves_.Add(curveO__)

            Next
        End If

        Return bR
    End Function

    ''' <summary>
    ''' Resolves the beam's pieces under the floors above its reference level, then orders and
    ''' merges them as for walls. It deletes the beam and creates one beam of the same type per
    ''' piece on the same reference level, with its two end elevations set from the top curve. It
    ''' returns False without changes when no pieces were produced or GetLastFloorLevel returned
    ''' Nothing.
    ''' </summary>
    Private Function ResetTopOffsetParam_Beam(ByVal elem As Element, ByRef cr As ComponentFunctionLib.CheckResult) As Boolean
        Dim fa_insert As FamilyInstance = elem
        Dim fa_symbol As FamilySymbol = m_activeDoc.GetElement(fa_insert.GetTypeId)
        Dim level1_id As ElementId = elem.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM).AsElementId
        Dim level1 As Level = m_activeDoc.GetElement(level1_id)
        Dim level2 As Level = RevitLibIxreVik.RevitFloorClass.GetLastFloorLevel(m_activeDoc, level1)

        Dim oriTopOffset As Double = elem.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION).AsDouble
        Dim OribaseOffset As Double = elem.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION).AsDouble

        Dim t As New Transaction(m_activeDoc, "SBTG")

        Dim cur As Curve = GeometryGraphy.GetLocationCurve(elem)
        Dim resetDCurves As New List(Of Curve) '保存底边被降低后的曲线
        Dim resetUCurves As New List(Of Curve) '保存直接生成的曲线
        ' The returned solid is not needed here; the pieces arrive through the two ByRef lists.
        Dim curveSolid As Solid = Me.GetTopOffsetBeamCurves(elem, True, cr, cur, resetDCurves, resetUCurves)

        If resetDCurves.Count = 0 OrElse level2 Is Nothing Then
            Return False
        End If

        Dim OutCurves As New List(Of Curve)
        Dim OutUpCurves As New List(Of Curve)
        If resetDCurves.Count = 1 Then
            OutUpCurves.Add(resetUCurves(0))
            OutCurves.Add(resetDCurves(0))
        ElseIf resetDCurves.Count > 1 Then
            ' The pieces are ordered by midpoint distance from the beam's start point, using the
            ' same insertion sort as for walls.
            Dim wallline As Curve = GeometryGraphy.GetLocationCurve(elem)
            Dim wallPt As XYZ = wallline.GetEndPoint(0)
            Dim sortlist As New List(Of Integer)
            Dim index As Integer = 0
            For Each tcurve As Curve In resetDCurves
                If sortlist.Count = 0 Then
                    sortlist.Add(index)
                    index = index + 1
                    Continue For
                End If
                Dim pt As XYZ = GeometryGraphy.GetCenterPtForCurve(tcurve)
                Dim dis As Double = wallPt.DistanceTo(pt)
                Dim ischanged As Boolean = False
                Dim tindex As Integer = 0
                For Each sIndex As Integer In sortlist
                    Dim ptforsort As XYZ = GeometryGraphy.GetCenterPtForCurve(resetDCurves(sIndex))
                    Dim sortdis As Double = wallPt.DistanceTo(ptforsort)
                    If dis < sortdis Then
                        ischanged = True
                        sortlist.Insert(tindex, index)
                        Exit For
                    End If
                    tindex = tindex + 1
                Next
                If ischanged = False Then
                    sortlist.Add(index)
                End If
                index = index + 1
            Next

            For indexO As Integer = 0 To sortlist.Count - 1
                If indexO = 0 Then
                    OutUpCurves.Add(resetUCurves(sortlist(0)))
                    OutCurves.Add(resetDCurves(sortlist(0)))
                Else
                    Dim curveO11 As Curve = OutUpCurves(OutUpCurves.Count - 1)
                    Dim curveO12 As Curve = OutCurves(OutCurves.Count - 1)

                    Dim curveO21 As Curve = resetUCurves(sortlist(indexO))
                    Dim curveO22 As Curve = resetDCurves(sortlist(indexO))

                    Dim mergeCU As Curve = ComponentFunctionLib.GeometryMath.MergeTwoCurve(curveO11, curveO21)

                    If mergeCU IsNot Nothing Then
                        OutUpCurves.RemoveAt(OutUpCurves.Count - 1)
                        OutCurves.RemoveAt(OutCurves.Count - 1)
                        OutUpCurves.Add(mergeCU)
                        Dim mergeCD As Curve = ComponentFunctionLib.GeometryMath.MergeTwoCurve(curveO12, curveO22)
                        OutCurves.Add(mergeCD)
                    Else
                        OutUpCurves.Add(curveO21)
                        OutCurves.Add(curveO22)
                    End If
                End If
            Next
        End If

        ' Deleting the beam and creating every replacement happen in one transaction.
        t.Start()
        m_activeDoc.Delete(elem.Id)

        Dim indexO__ As Integer = 0
        For Each dcur As Curve In OutUpCurves
            Dim curO9 As Curve = OutCurves(indexO__)
            Dim beamid As ElementId = ComponentFunctionLib.GeometryClass.NewBeam(m_activeDoc, fa_symbol, curO9, level1)
            Dim beam As FamilyInstance = m_activeDoc.GetElement(beamid)

            ' End elevations are relative to the reference level. Example: level 10 with top ends
            ' at Z 12 and 12.5 gives end elevations of 2 and 2.5.
            Dim bottomV As Double = dcur.GetEndPoint(0).Z - level1.Elevation
            Dim topV As Double = dcur.GetEndPoint(1).Z - level1.Elevation

            beam.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION).Set(bottomV)    '保存位置
            beam.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION).Set(topV)

            indexO__ = indexO__ + 1

        Next

        t.Commit()
        Return True
    End Function

    ''' <summary>
    ''' Works like the wall helper but always searches with a solid built from the beam's full
    ''' location curve rather than InCurve, and it opens no transaction and unjoins nothing. When no
    ''' floor applies, the piece's top is the piece itself. A missing hit falls back per end to that
    ''' end's own height. The solid is returned, and it is Nothing when the solid or the reference
    ''' level is missing, in which case nothing is added.
    ''' </summary>
    Private Function GetTopOffsetBeamCurves(ByVal elem As Element, ByVal isFirst As Boolean, ByRef cr As ComponentFunctionLib.CheckResult, Optional ByRef InCurve As Curve = Nothing, Optional ByRef resetDCurves As List(Of Curve) = Nothing, Optional ByRef resetUCurves As List(Of Curve) = Nothing) As Solid
        Dim fa_insert As FamilyInstance = elem
        Dim fa_symbol As FamilySymbol = m_activeDoc.GetElement(fa_insert.GetTypeId)

        Dim cur As Curve = GeometryGraphy.GetLocationCurve(fa_insert)
        Dim level1_id As ElementId = elem.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM).AsElementId
        Dim level1 As Level = m_activeDoc.GetElement(level1_id)

        Dim oriTopOffset As Double = elem.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END0_ELEVATION).AsDouble
        Dim OribaseOffset As Double = elem.Parameter(BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION).AsDouble

        ' The fixed size arguments 0.5 and 55.5 are used here instead of the element's width and
        ' offsets, so every recursive call searches the same region.
        Dim curveSolid As Solid = ComponentFunctionLib.GeometryClass.CreateSolidFormCurve(m_activeDoc, cur, 0.5, 55.5, New XYZ(0, 0, 1))

        Dim fList As IList(Of Element) = Nothing
        If curveSolid Is Nothing OrElse level1 Is Nothing Then
            Return Nothing
        End If
        RevitLibIxreVik.RevitIntersectClass.GetElementByInteserct(m_activeDoc, curveSolid, fList, Nothing)

        '判断是否为板
        fList = fList.Where(Function(x) x.GetType() = GetType(Floor)).ToList()

        Dim templist As New List(Of Element)
        For Each elemtmp As Element In fList
            If Me.IsFloor(m_activeDoc, elemtmp, level1) = False Then
                Continue For
            End If
            templist.Add(elemtmp)
        Next

        If templist.Count = 0 AndAlso isFirst = True Then
            cr.FunctionName = "柱墙梁平板顶"
            cr.FailReason = "梁上方无板"
            cr.ElemID = elem.Id.ToString
            cr.ProcessingMode = "在梁边线范围上方未找到厚度大于等于60mm的板族，请核实模型再进行重新布置。"
            Return curveSolid
        End If

        Dim lastUFloorZVal As Double = -9999
        Dim tempFloors As New List(Of Element)
        '找最上层的板
        For Each elemtmp As Element In templist
            ' The same highest-first ordering as for walls, but using GetUFaceFromInstance1, which
            ' returns plain Face objects.
            Dim uFacelist As List(Of Face) = ComponentFunctionLib.GeometryClass.GetUFaceFromInstance1(m_activeDoc, m_app, elemtmp)
            If uFacelist.Count = 0 Then
                Continue For
            End If

            Dim uFace As Face = uFacelist(0)
            Dim val As Double = uFace.Evaluate(New UV(0.5, 0.5)).Z

            If tempFloors.Count = 0 Then
                tempFloors.Add(elemtmp)

            Else
                Dim index As Integer = 0
                For Each tempelem As Element In tempFloors
                    Dim uFacelist0 As List(Of Face) = ComponentFunctionLib.GeometryClass.GetUFaceFromInstance1(m_activeDoc, m_app, tempelem)
                    If uFacelist0.Count = 0 Then
                        Continue For
                    End If
                    Dim uFace0 As Face = uFacelist0(0)
                    Dim val0 As Double = uFace0.Evaluate(New UV(0.5, 0.5)).Z
                    If val >= val0 Then
                        tempFloors.Insert(index, elemtmp)
                        Exit For
                    End If
                    index = index + 1
                Next
                If index = tempFloors.Count Then
                    tempFloors.Add(elemtmp)
                End If
            End If
        Next

        ' No floor with an upward face: the piece becomes its own top, so the rebuilt beam keeps
        ' this piece at its present height.
        If tempFloors.Count = 0 Then
            resetUCurves.Add(InCurve)
            resetDCurves.Add(InCurve)
            Return curveSolid
        End If

        '剪切最上层的板 
        Dim oFloor As Floor = Nothing
        Dim resetCurve As Curve = InCurve
        Dim depthCurves As List(Of Curve) = Nothing

        For Each elemtmp As Element In tempFloors
            Dim pmcurveArr As New CurveArray
            If TypeOf elemtmp Is Floor Then
                ComponentFunctionLib.GeometryClass.GetPmCurveArrFromFloor(m_activeDoc, m_app, elemtmp, pmcurveArr, Nothing, 0, True)
            End If

            If pmcurveArr.Size = 0 Then
                Continue For
            End If

            '修正二：以梁边线为准,获取板与梁相减后的边线，停止
            Dim pstTran As New XYZ(0, 0, InCurve.GetEndPoint(0).Z - pmcurveArr(0).GetEndPoint(0).Z)

            Dim OutcurveArr As New CurveArray
            For Each InfCurve As Curve In pmcurveArr
                Dim outfCurve As Curve = InfCurve.CreateTransformed(Transform.CreateTranslation(pstTran))
                OutcurveArr.Append(outfCurve)
            Next

            depthCurves = ComponentFunctionLib.GeometryMath.CutCurve(resetCurve, OutcurveArr)
            If resetCurve Is Nothing Then
                resetCurve = InCurve
                depthCurves = Nothing
            Else
                oFloor = elemtmp
                Exit For
            End If
        Next

        If oFloor Is Nothing Then
            resetUCurves.Add(InCurve)
            resetDCurves.Add(InCurve)
            Return curveSolid
        End If

        ' Probe lines at each end of the piece span 40.5 below to 40.5 above the reference level
        ' elevation.
        Dim pt1 As XYZ = New XYZ(resetCurve.GetEndPoint(0).X, resetCurve.GetEndPoint(0).Y, level1.Elevation - 40.5)
        Dim pt2 As XYZ = New XYZ(resetCurve.GetEndPoint(0).X, resetCurve.GetEndPoint(0).Y, level1.Elevation + 40.5)
        Dim tmpl1 As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt2, pt1)

        Dim pt3 As XYZ = New XYZ(resetCurve.GetEndPoint(1).X, resetCurve.GetEndPoint(1).Y, level1.Elevation - 40.5)
        Dim pt4 As XYZ = New XYZ(resetCurve.GetEndPoint(1).X, resetCurve.GetEndPoint(1).Y, level1.Elevation + 40.5)
        Dim tmpl2 As Line = ComponentFunctionLib.GeometryClass.CreateLine(pt4, pt3)

        Dim minZ As Double = -9999
        Dim maxZ As Double = -9999

        Dim solids As List(Of Solid) = ComponentFunctionLib.GeometryClass.GetSolidFromInstance(m_activeDoc, oFloor)
        For Each solid0 As Solid In solids
            ' An exception while intersecting leaves that end's value at the sentinel, so the
            ' per-end fallback below applies.
            Try
                Dim curve1 As SolidCurveIntersection = solid0.IntersectWithCurve(tmpl1, Nothing)
                If curve1.SegmentCount <> 0 Then
                    For Each segCurve In curve1
                        Dim pt11 As XYZ = segCurve.GetEndPoint(0)
                        Dim pt12 As XYZ = segCurve.GetEndPoint(1)
                        minZ = Math.Max(minZ, Math.Max(pt11.Z, pt12.Z))
                    Next
                End If
            Catch ex As Exception

            End Try

            Try
                Dim curve2 As SolidCurveIntersection = solid0.IntersectWithCurve(tmpl2, Nothing)
                If curve2.SegmentCount <> 0 Then
                    For Each segCurve In curve2
                        Dim pt11 As XYZ = segCurve.GetEndPoint(0)
                        Dim pt12 As XYZ = segCurve.GetEndPoint(1)
                        maxZ = Math.Max(maxZ, Math.Max(pt11.Z, pt12.Z))
                    Next
                End If
            Catch ex As Exception

            End Try
        Next

        ' Each end falls back on its own. Example: a start hit at 12 with no end hit keeps the end
        ' at the piece's own end Z, giving a top that slopes between the two.
        If minZ < -9000 Then
            minZ = resetCurve.GetEndPoint(0).Z
        End If

        If maxZ < -9000 Then
            maxZ = resetCurve.GetEndPoint(1).Z
        End If

        Dim curvesO As Curve = Nothing
        ' Beam tops are always straight lines between the two end heights, whatever kind of curve
        ' the piece is.
        curvesO = ComponentFunctionLib.GeometryClass.CreateLine(New XYZ(resetCurve.GetEndPoint(0).X, resetCurve.GetEndPoint(0).Y, minZ), New XYZ(resetCurve.GetEndPoint(1).X, resetCurve.GetEndPoint(1).Y, maxZ))

        resetUCurves.Add(curvesO)
        resetDCurves.Add(resetCurve)

        If depthCurves Is Nothing Then
            Return curveSolid
        End If

        For Each curveF As Curve In depthCurves
            Me.GetTopOffsetBeamCurves(elem, False, cr, curveF, resetDCurves, resetUCurves)
        Next

        Return curveSolid
    End Function

    ''' <summary>
    ''' Accepts only elements in two specific categories whose thickness parameter exceeds 0.19685
    ''' internal units. A thickness of exactly 60 mm, or a missing thickness parameter, gives False.
    ''' The doc and refLevel arguments do not affect the result.
    ''' </summary>
    Private Function IsFloor(ByVal doc As Document, ByVal elem As Element, Optional ByVal refLevel As Level = Nothing) As Boolean
        If elem.Category.Id.IntegerValue = -2000032 OrElse elem.Category.Id.IntegerValue = -2001300 Then
            Dim para As Parameter = elem.Parameter(BuiltInParameter.FLOOR_ATTR_THICKNESS_PARAM)
            If Not para Is Nothing Then
                Dim val As Double = para.AsDouble
                If val > 0.19685039370078738 Then '60mm
                    Return True
                End If
            End If
        End If
        Return False
    End Function
End Class
