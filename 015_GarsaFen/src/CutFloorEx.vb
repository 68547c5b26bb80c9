' Splits a Revit floor or foundation slab into separate pieces, either along detail lines the user
' draws or along the walls and beams that cross it. Execute runs through an external event. It
' resolves a floor from the selection or a pick, then branches on m_CutModel. In the drawing mode,
' NewLines binds and posts a command, and DrawDetailLine registers a LineUpdater built over
' m_LineIds. NewLinesEnded later removes those hooks, cuts the slab outline with the lines whose
' ids are in m_LineIds, creates one slab per piece, restores openings, and deletes the original
' slab and the lines. Execute or init must fill the shared fields before the shared callbacks run,
' because those callbacks have no other route to the application, the document or the floor.
Imports System.IO
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports ComponentFunctionLib.Product
Imports ComponentFunctionLib.GeometryMath
Imports ComponentFunctionLib.GeometryClass
Imports RevitCXConversionLib
Imports RevitLibIxreVik

Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Forms
Imports ComponentFunctionLib.ExcelOperator
Imports RevitTranCxSolid


Public Class CutFloorEx
    Implements IExternalEventHandler
    ''' <summary>
    ''' Shared so that the shared callbacks NewLines, DrawDetailLine and NewLinesEnded reach the
    ''' same application and document that Execute or init last stored.
    ''' </summary>
    Private Shared m_uiapp As UIApplication = Nothing
    Private Shared m_app As Autodesk.Revit.ApplicationServices.Application
    Private Shared m_activeDoc As Document
    Private Shared m_uidoc As UIDocument
    ''' <summary>
    ''' Created again on each NewLines call, raised from DrawDetailLine, and set back to Nothing in
    ''' NewLinesEnded.
    ''' </summary>
    Private Shared m_externalEvent As ExternalEvent = Nothing
    ''' <summary>
    ''' Created only while Nothing, so a binding kept from an earlier run is reused. NewLinesEnded
    ''' clears it after removing it from the application.
    ''' </summary>
    Private Shared m_commandBinding As AddInCommandBinding = Nothing
    Private Shared m_commandId As RevitCommandId
    ''' <summary>
    ''' Ids of the detail lines drawn in the current session. NewLines empties the list,
    ''' NewLinesEnded reads the lines as cutters, and every path that finishes or rolls back a cut
    ''' deletes them.
    ''' </summary>
    Public Shared m_LineIds As List(Of ElementId) = New List(Of ElementId)()
    ''' <summary>
    ''' Must be assigned before Execute runs in the "选板" mode, because the ComboBox1 index picks
    ''' which element classes cut the slab.
    ''' </summary>
    Public cff As CutFloorForm
    Public Shared m_Floor As Floor
    ''' <summary>
    ''' Kept shared so that ReCutFloorByWall can cut the next slab with the classes chosen last
    ''' time.
    ''' </summary>
    Public Shared m_ClassNames As String()
    ''' <summary>
    ''' Selects the branch in Execute: "绘线" for drawn lines, "选板" for cutting by elements. Any other
    ''' value only resolves a floor and stops.
    ''' </summary>
    Public m_CutModel As String = ""
    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
        m_uiapp = app
        m_app = app.Application
        m_uidoc = app.ActiveUIDocument
        m_activeDoc = app.ActiveUIDocument.Document

        ' Drawing lines needs a plan view. From any other view a floor-selection dialog is shown,
        ' and the command goes on only if m_CutModel still equals "绘线" after the dialog closes.
        If m_CutModel = "绘线" Then
            Dim view_plan As ViewPlan = TryCast(m_activeDoc.ActiveView, ViewPlan)
            If view_plan Is Nothing Then
                Dim sff = New SelectFloorForm
                sff.init(m_uiapp)
                sff.ShowDialog()
                If Not m_CutModel = "绘线" Then
                    Return
                End If
            Else
                Dim view_type As ViewFamilyType = TryCast(m_activeDoc.GetElement(view_plan.GetTypeId), ViewFamilyType)
                ' The view family name must contain "Plan". Any other family shows a message and
                ' stops.
                If Not view_type.ViewFamily.ToString.Contains("Plan") Then
                    MsgBox("请在平面视图下进行分割。", , "提示：")
                    Return
                End If
            End If
        End If
        Dim eles As List(Of Element)
        eles = RevitVersionClass.GetSelectElems(m_uiapp.ActiveUIDocument)
        ' Uses the selection only when it is exactly one element whose runtime type is exactly
        ' Floor. Any other selection falls back to an interactive pick limited by
        ' FloorSelectFilter.
        If (eles.Count = 1 AndAlso eles(0).GetType() = GetType(Floor)) Then
            m_Floor = TryCast(eles(0), Floor)
        Else
            Dim pickRef As Reference = Nothing

            ' PickObject throws when the user cancels the pick, so the command ends without a
            ' message.
            Try
                pickRef = m_uiapp.ActiveUIDocument.Selection.PickObject(ObjectType.Element, New FloorSelectFilter(), "选板")
            Catch ex As Exception
                Return
            End Try

            m_Floor = TryCast(m_activeDoc.GetElement(pickRef), Floor)

        End If

        If m_Floor Is Nothing Then
            MsgBox("请选择板构件！", , "提示：")
            Return
        End If

        If m_CutModel = "绘线" Then
            NewLines()
        ElseIf m_CutModel = "选板" Then

            ' Index 0 cuts by both "墙族" and "梁族", and index 1 by "梁族" only. Any other index leaves
            ' m_ClassNames as it was.
            If cff.ComboBox1.SelectedIndex = 0 Then
                m_ClassNames = New String() {"墙族", "梁族"}
            ElseIf cff.ComboBox1.SelectedIndex = 1 Then
                m_ClassNames = New String() {"梁族"}
            End If
            CutFloorByWall(m_Floor, m_ClassNames)
        End If

    End Sub
    '处理板
    Public Sub CutFloorByWall(ByVal floor As Element, ByVal ClassNames As String())

        ' Candidate cutters are the elements the library finds inside the floor's bounding box in
        ' the floor's owner view. A Nothing result ends the method.
        Dim eles As IList(Of Element) = Nothing
        eles = RevitLibIxreVik.RevitIntersectClass.GetElementByBox(m_activeDoc, floor.BoundingBox(FuncIxreVik.PubModule.doc.GetElement(floor.OwnerViewId)))
        If eles Is Nothing Then
            Return
        End If
        Dim floorclass As CurveArray = New CurveArray()
        Dim floorholeclass As CurveArrArray = New CurveArrArray()

        Dim oFaces As List(Of Face) = GeometryClass.GetUFaceFromInstance1(m_activeDoc, m_app, m_Floor)

        If oFaces Is Nothing OrElse oFaces.Count = 0 Then
            Return
        End If
        ' The angle between the first face's normal at UV (0.5, 0.5) and the Z axis is 0 for an
        ' upward face or π for a downward one. Any other angle marks a sloped slab, which this
        ' path rejects.
        Dim fangxiang As Double = oFaces(0).ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
        If Not GeometryMath.double_equals(fangxiang, 0) AndAlso Not GeometryMath.double_equals(fangxiang, Math.PI) Then
            MsgBox("斜板暂不支持梁墙分割处理", , "提示")
            Return
        End If

        ' The face's edge loops are grouped into boards, each holding an outer boundary (floor)
        ' and its hole loops (hole).
        Dim openingArr As IList(Of CurveLoop) = oFaces(0).GetEdgesAsCurveLoops
        Dim rotated As Boolean = False
        Dim oRevitBoardInfos = GeometryClass.GetBoardFloorHoleCurveArray(openingArr, rotated)
        If oRevitBoardInfos.Count > 0 Then

            ' The first solid of the original slab is kept to measure how much each new piece
            ' overlaps it. When the slab has no solid, that check is skipped.
            Dim oSlabSolids As List(Of Solid) = GetSolidFromInstance(m_activeDoc, floor)
            Dim slabSolid As Solid
            If oSlabSolids.Count Then
                slabSolid = oSlabSolids.Item(0)
            Else
                slabSolid = Nothing
            End If
            Dim alleles As New List(Of Element)
            For j = 0 To oRevitBoardInfos.Count - 1
                ' The board's height is the Z of the start point of its first boundary curve. It
                ' is passed as fixedH so the new pieces are built at that height.
                Dim fixedH As Double = oRevitBoardInfos.Item(j).floor(0).GetEndPoint(0).Z
                Dim floorLevel As Level = CType(m_activeDoc.GetElement(floor.LevelId), Level)
                Dim curves As List(Of CustomCurveData) = GetAllCurvesByElems(m_activeDoc, floorLevel, eles.ToList(), ClassNames)
                ' The board outline is added to the cutter curves, tagged with the floor as host,
                ' so the automatic cutter sees the slab edge as well as the wall and beam lines.
                For Each oLine As Curve In oRevitBoardInfos.Item(j).floor
                    Dim lineInfo As New CustomCurveData()
                    lineInfo.Curve = oLine
                    lineInfo.HostElemId = floor.Id
                    curves.Add(lineInfo)
                Next
                floorholeclass = oRevitBoardInfos.Item(j).hole
                Dim elements As List(Of Element) = AutoCutFloorByElems(m_uiapp, m_activeDoc, CType(m_activeDoc.GetElement(floor.LevelId), Level), CType(m_activeDoc.GetElement(floor.GetTypeId()), ElementType), curves, 0, fixedH, floorholeclass)
                alleles.AddRange(elements)

            Next
            Dim pgb As New FuncIxreVik.ProgressFormClass
            pgb.StartProgress("板处理中！")
            If alleles.Count > 0 Then
                Dim deleteeles As New List(Of ElementId)
                deleteeles.Add(floor.Id)
                Try
                    ' Each created piece whose intersection with the original slab is Nothing, or
                    ' under 10% of its own volume, is queued for deletion. For example, a piece of
                    ' 2.0 cubic feet with a 0.15 overlap falls below 0.2 and is removed.
                    If Not slabSolid Is Nothing AndAlso slabSolid.Volume <> 0 Then
                        For Each oHoleElem As Element In alleles
                            Dim oSolids As List(Of Solid) = GeometryClass.GetSolidFromInstance(m_activeDoc, oHoleElem)
                            Dim oHoleSolid As Solid
                            If oSolids.Count Then
                                oHoleSolid = oSolids.Item(0)
                            Else
                                Continue For
                            End If
                            Dim intersectSolid As Solid = Nothing
                            Try
                                intersectSolid = BooleanOperationsUtils.ExecuteBooleanOperation(oHoleSolid, slabSolid, BooleanOperationsType.Intersect)
                            Catch ex As Exception
                                Continue For
                            End Try
                            If intersectSolid Is Nothing OrElse intersectSolid.Volume < oHoleSolid.Volume * 0.1 Then

                                    deleteeles.Add(oHoleElem.Id)

                            End If
                        Next
                    End If
                Catch ex As Exception

                End Try

                ' The original floor is always first in the list, so it is deleted in the same
                ' transaction as the pieces rejected above.
                Dim flrtrans = New Transaction(m_activeDoc, "DeleteFloor")
                flrtrans.Start()
                For Each EId In deleteeles
                    m_activeDoc.Delete(EId)
                Next
                flrtrans.Commit()
                pgb.EndProgress()

                ' Answering Yes prompts for another slab and cuts it with the same m_ClassNames.
                If MsgBox("分割成功,是否继续分割板？", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then

                    ReCutFloorByWall()
                End If
            Else
                pgb.EndProgress()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Draws the hole curves in 2D into a CAD block, with coordinates multiplied by 304.8 to turn
    ''' Revit feet into millimetres. It then asks CloseClassNew for the closed regions and turns
    ''' each region back into a CurveArray at height Z.
    ''' </summary>
    Public Function GetAllHole(ByVal oCurveArrArr As CurveArrArray, ByVal Z As Double) As CurveArrArray
        Dim BasePath As String
        BasePath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\Data\Default\" '  Define the base path 
        Dim oCad As New CadLib.CadCore
        Dim realFno As Integer = oCad.GetRealFno(1, 99)
        Dim oBlockData As GraphicsMathLib.GraphicsBlockDataClass = New GraphicsMathLib.GraphicsBlockDataClass()
        For Each oCurveArr As CurveArray In oCurveArrArr

            For Each oCurve As Curve In oCurveArr
                If TypeOf oCurve Is Line Then
                    ' Each line is extended through ExtendCurve before drawing, using the fixed
                    ' arguments shown. Curves that are neither lines nor arcs are not drawn.
                    Dim extCurve As Curve = ExtendCurve(oCurve, 0.82, 2, -9999.0)        '获取延长线
                    Dim startPt As New CadLib.PointDouble(extCurve.GetEndPoint(0).X * 304.8, extCurve.GetEndPoint(0).Y * 304.8)
                    Dim endPt As New CadLib.PointDouble(extCurve.GetEndPoint(1).X * 304.8, extCurve.GetEndPoint(1).Y * 304.8)

                    oBlockData.DrawLine(startPt, endPt, 0, 0.0)
                ElseIf TypeOf oCurve Is Arc Then
                    Dim extCurve As Curve = ExtendCurve(oCurve, 0.82, 2, -9999.0)        '获取延长线
                    Dim orialArc As Arc = extCurve
                    Dim conterPt As New CadLib.PointDouble(orialArc.Center.X * 304.8, orialArc.Center.Y * 304.8)
                    Dim StartAng As Double = 0, EndAng As Double = 90
                    ' StartAng and EndAng start at 0 and 90 and are handed to TransAngle together
                    ' with the arc before DrawArc uses them.
                    TransformGraphy.TransAngle(orialArc, StartAng, EndAng)
                    oBlockData.DrawArc(conterPt, orialArc.Radius * 304.8, StartAng, EndAng, 0, 0.0)
                End If

            Next
        Next
        Dim bedwgattacheSvg = New GraphicsMathLib.CloseClassNew
        Dim edgelist As Collection() = Nothing
        Dim vlitList As Collection() = Nothing

        bedwgattacheSvg.SetData(oBlockData.Tkeylist, oBlockData.BlockInfoDic)
        ' GetMaxCloseArea fills edgelist and vlitList with the edges and vertex lists of the
        ' closed areas it finds. edgelist is indexed in step with vlitList below.
        bedwgattacheSvg.GetMaxCloseArea(edgelist, vlitList)
        Dim outfid As Integer() = Nothing
        GeometryClass.GetOutfid(vlitList, outfid)
        Dim floorholeCA = New CurveArrArray
        ' Regions for which CreateOutMidCurve returns Nothing are left out of the result.
        For index = 0 To vlitList.Length - 1
            Dim midArr As CurveArray = GeometryClass.CreateOutMidCurve(oCad, bedwgattacheSvg, edgelist(index), outfid, Z)
            If Not midArr Is Nothing Then
                floorholeCA.Append(midArr)
            End If
        Next
        ' The CAD session is cancelled only after every region has been converted.
        oCad.Cancel()
        Return floorholeCA
    End Function
    '重新处理板随墙分割
    Public Sub ReCutFloorByWall()

        ' Unlike Execute, this path skips the view checks and the preselection and always asks for
        ' a pick. It reuses m_ClassNames from the previous cut.
        Dim pickRef As Reference = Nothing
        Try
            pickRef = m_uiapp.ActiveUIDocument.Selection.PickObject(ObjectType.Element, New FloorSelectFilter(), "选板")
        Catch ex As Exception
            Return
        End Try
        m_Floor = TryCast(m_activeDoc.GetElement(pickRef), Floor)
        CutFloorByWall(m_Floor, m_ClassNames)
    End Sub
    Public Shared Sub init(ByVal uiapp As UIApplication, ByVal uidoc As UIDocument)

        '--------------------检测首参加密-----------------------'
        Dim IsCheckMajor As Boolean = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.ZHuYeByBuilding).Item1
        ' When the license check fails, init returns before any shared state is stored.
        If Not IsCheckMajor Then
            Autodesk.Revit.UI.TaskDialog.Show("提示", "没有检测到加密狗")

            Return
        End If
        ' These shared fields are what NewLines, DrawDetailLine and NewLinesEnded read later, so
        ' they must be set before NewLines runs.
        m_uiapp = uiapp
        m_app = uiapp.Application
        m_uidoc = uidoc
        m_activeDoc = uidoc.Document
        Dim view_plan As ViewPlan = TryCast(m_activeDoc.ActiveView, ViewPlan)
        If view_plan Is Nothing Then
            Dim sff = New SelectFloorForm
            sff.init(m_uiapp)
            sff.ShowDialog()
            ' Outside a plan view, the flow continues only when the floor-selection dialog closes
            ' with OK.
            If sff.DialogResult = System.Windows.Forms.DialogResult.OK Then


            Else
                Return
            End If
        Else
            Dim view_type As ViewFamilyType = TryCast(m_activeDoc.GetElement(view_plan.GetTypeId), ViewFamilyType)
            If Not view_type.ViewFamily.ToString.Contains("Plan") Then
                MsgBox("请在平面视图下进行分割。", , "提示：")
                Return
            End If
        End If
        Dim eles As List(Of Element)
        eles = RevitVersionClass.GetSelectElems(uiapp.ActiveUIDocument)
        Dim pickRef As Reference = Nothing
        Try
            ' A pick is always requested here. Cancelling it ends init without starting the line
            ' drawing.
            pickRef = m_uiapp.ActiveUIDocument.Selection.PickObject(ObjectType.Element, New FloorSelectFilter(), "选板")
        Catch ex As Exception
            Return
        End Try

        m_Floor = TryCast(m_activeDoc.GetElement(pickRef), Floor)
        If m_Floor Is Nothing Then
            MsgBox("请选择板构件！", , "提示：")
            Return
        End If

        NewLines()

    End Sub
    Private Shared Function NewLines() As Boolean
        ' Clearing the list first keeps lines from an earlier session out of this cut.
        m_LineIds.Clear()
        m_externalEvent = ExternalEvent.Create(New CommandEventCutFloor)
        m_commandId = RevitCommandId.LookupPostableCommandId(CType(33425, PostableCommand))

        ' Returns False with nothing bound when the command cannot be posted in the current state.
        If Not m_uiapp.CanPostCommand(m_commandId) Then Return False

        If m_commandBinding Is Nothing Then
            m_commandBinding = m_uiapp.CreateAddInCommandBinding(m_commandId)
        End If

        ' DrawDetailLine runs just before the posted command executes. NewLinesEnded removes this
        ' handler again.
        AddHandler m_commandBinding.BeforeExecuted, New EventHandler(Of BeforeExecutedEventArgs)(AddressOf DrawDetailLine)

        ' PostCommand only queues the command. It runs after the current API call returns, which
        ' is why the cut itself happens later, in NewLinesEnded.
        m_uiapp.PostCommand(m_commandId)

        Return True
    End Function
    ''' <summary>
    ''' Raises the external event, then registers a LineUpdater over the shared m_LineIds. Its
    ''' trigger fires on each element added in the lines category, and m_bCloseLines is reset to 0.
    ''' </summary>
    Private Shared Sub DrawDetailLine(sender As Object, args As BeforeExecutedEventArgs)
        If m_externalEvent IsNot Nothing Then m_externalEvent.Raise()

        Dim updater = New LineUpdater(m_activeDoc.Application.ActiveAddInId, m_LineIds)
        UpdaterRegistry.RegisterUpdater(updater)

        Dim filter = New ElementCategoryFilter(BuiltInCategory.OST_Lines) '-2000051
        UpdaterRegistry.AddTrigger(updater.GetUpdaterId(), filter, Element.GetChangeTypeElementAddition())
        updater.m_bCloseLines = 0
    End Sub
    ''' <summary>
    ''' Tears down the drawing session: the handler, the command binding, and the updater's triggers
    ''' and registration. The updater id comes from a fresh LineUpdater built with the same
    ''' arguments as the registered one. The rest of the method cuts m_Floor with the drawn lines.
    ''' </summary>
    Public Shared Sub NewLinesEnded()
        If m_commandBinding IsNot Nothing Then RemoveHandler m_commandBinding.BeforeExecuted, New EventHandler(Of BeforeExecutedEventArgs)(AddressOf DrawDetailLine)
        If m_commandId.HasBinding Then m_uiapp.RemoveAddInCommandBinding(m_commandId)

        Dim updater = New LineUpdater(m_activeDoc.Application.ActiveAddInId, m_LineIds)
        UpdaterRegistry.RemoveAllTriggers(updater.GetUpdaterId())
        UpdaterRegistry.UnregisterUpdater(updater.GetUpdaterId())

        m_commandBinding = Nothing
        m_externalEvent = Nothing
        Dim floorclass As CurveArray = New CurveArray()
        Dim floorholeclass As CurveArrArray = New CurveArrArray()

        Dim oFaces As List(Of Face) = GeometryClass.GetUFaceFromInstance1(m_activeDoc, m_app, m_Floor)

        If oFaces Is Nothing OrElse oFaces.Count = 0 Then
            Return
        End If

        ' Unlike CutFloorByWall, sloped slabs are accepted here. The slope angle decides below
        ' whether the outline is flattened and whether heights are restored afterwards.
        Dim fangxiang As Double = oFaces(0).ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)
        Dim openingArr As IList(Of CurveLoop) = oFaces(0).GetEdgesAsCurveLoops

        Dim rotated As Boolean = False
        Dim oRevitBoardInfos = GeometryClass.GetBoardFloorHoleCurveArray(openingArr, rotated)
        Dim AllFloor As List(Of Floor) = New List(Of Floor)
        Dim trans As Transaction = New Transaction(m_activeDoc, "Cut Floor")
        For Each oRevitBoardInfo In oRevitBoardInfos
            floorclass = oRevitBoardInfo.floor
            floorholeclass = oRevitBoardInfo.hole
            Dim Z As Double = floorclass(0).GetEndPoint(0).Z
            '参数化洞口与板不在同一水平线时转换在同一水平线
            Dim floorclassXY As CurveArray = Nothing
            ' For a sloped board, the original 3D outline is kept in floorclassXY and a copy
            ' flattened to height Z is used for cutting.
            If Not GeometryMath.double_equals(fangxiang, 0) AndAlso Not GeometryMath.double_equals(fangxiang, Math.PI) Then
                floorclassXY = floorclass
                floorclass = ComponentFunctionLib.GeometryMath.CurveArrVerticalToZ(floorclass, Z)
            End If
            Dim objFloorLines As CurveArray = New CurveArray()
            For Each objId In m_LineIds
                Dim objDL As DetailLine = CType(m_activeDoc.GetElement(objId), DetailLine)
                If objDL IsNot Nothing Then
                    ' Each drawn line is moved vertically so its start lies at the board height.
                    ' For example, a line at Z 0 on a board at Z 3.5 is shifted by +3.5.
                    Dim newCurve As Curve = objDL.GeometryCurve.CreateTransformed(Transform.CreateTranslation(New XYZ(0.0, 0.0, (Z - objDL.GeometryCurve.GetEndPoint(0).Z))))
                    objFloorLines.Append(newCurve)
                End If
            Next

            Dim splitFloor As CurveArrArray = GeometryClass.CutCurveArr(floorclass, objFloorLines)
            ' Level and height offset are read from the original slab, and each new piece receives
            ' the same values.
            Dim floorLevel As Level = CType(m_activeDoc.GetElement(m_Floor.get_Parameter(BuiltInParameter.LEVEL_PARAM).AsElementId()), Level)
            Dim OffSet As Double = m_Floor.get_Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble()
            ' Nothing means the lines did not split the boundary. The drawn lines and any pieces
            ' already created are deleted and
            ' the whole pick-and-draw flow is started again through init. This call then returns
            ' without cutting any further boards.
            If splitFloor Is Nothing Then

                MsgBox("板未分割成功，分割线与板(" & m_Floor.Id.IntegerValue & ")边界线必须相交成2个交点数。", , "提示：")
                trans.Start()
                For Each EId In m_LineIds
                    m_activeDoc.Delete(EId)
                Next
                For Each f In AllFloor
                    m_activeDoc.Delete(f.Id)
                Next
                trans.Commit()

                Threading.Thread.Sleep(10)
                init(m_uiapp, m_uidoc)
                Return
            End If
            Dim AllNewFloor As List(Of Floor) = New List(Of Floor)
            Dim AllNewLoops As List(Of CurveArray) = New List(Of CurveArray)
            Dim createError As String = Nothing
            ' Each board gets its own transaction for creating its pieces, and a second one below
            ' for adding their openings.
            trans.Start()
            For Each cua In splitFloor
                Dim newfloor As Floor = Nothing
                Try
                    ' The category id decides which creation call is used. For any other category,
                    ' newfloor stays Nothing and that piece is skipped. When creation throws, the
                    ' error is kept and the cut is undone.
                    If m_Floor.Category.Id.IntegerValue = -2000032 Then
                        newfloor = RevitLibIxreVik.RevitVersionClass.NewFloor(m_activeDoc, cua, CType(m_activeDoc.GetElement(m_Floor.GetTypeId()), FloorType), floorLevel, True)
                    ElseIf m_Floor.Category.Id.IntegerValue = -2001300 Then
                        newfloor = RevitLibIxreVik.RevitVersionClass.NewFoundationSlab(m_activeDoc, cua, CType(m_activeDoc.GetElement(m_Floor.GetTypeId()), FloorType), floorLevel, True, New XYZ(0, 0, -1))
                    End If
                Catch ex As Exception
                    createError = ex.Message
                End Try

                If Not newfloor Is Nothing Then
                    AllNewFloor.Add(newfloor)
                    AllNewLoops.Add(CType(cua, CurveArray))
                    AllFloor.Add(newfloor)
                    newfloor.get_Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).[Set](OffSet)
                    ' On a sloped slab, each piece corner is matched to the original boundary edge
                    ' lying within 0.01 feet of it. An endpoint match reuses that endpoint's
                    ' original Z. Otherwise the corner's fraction along the edge, its distance
                    ' from the edge start divided by the edge length (4 / 10 gives 0.4), is
                    ' evaluated on the sloped edge to get Z.
                    If Not GeometryMath.double_equals(fangxiang, 0) AndAlso Not GeometryMath.double_equals(fangxiang, Math.PI) Then
                        Dim oListPt As List(Of XYZ) = New List(Of XYZ)
                        For Each cuaCurve As Curve In cua
                            Dim startPt As XYZ = cuaCurve.GetEndPoint(0)
                            Dim intersetPt As XYZ = Nothing
                            Dim Z1Line As Line = Line.CreateBound(New XYZ(startPt.X, startPt.Y, startPt.Z + 10), New XYZ(startPt.X, startPt.Y, startPt.Z - 10))
                            For j = 0 To floorclass.Size - 1
                                Dim edgeCurve As Curve = floorclass(j)
                                If edgeCurve.Distance(startPt) < 0.01 Then
                                    If edgeCurve.GetEndPoint(0).DistanceTo(startPt) < 0.01 Then
                                        oListPt.Add(New XYZ(startPt.X, startPt.Y, floorclassXY(j).GetEndPoint(0).Z))
                                        Exit For
                                    ElseIf edgeCurve.GetEndPoint(1).DistanceTo(startPt) < 0.01 Then
                                        oListPt.Add(New XYZ(startPt.X, startPt.Y, floorclassXY(j).GetEndPoint(1).Z))
                                        Exit For
                                    End If
                                    Dim Scale As Double = edgeCurve.GetEndPoint(0).DistanceTo(startPt) / edgeCurve.Length
                                    oListPt.Add(New XYZ(startPt.X, startPt.Y, floorclassXY(j).Evaluate(Scale, True).Z))
                                    Exit For
                                End If
                            Next
                        Next
                        If oListPt.Count > 0 Then
                            ' The new slab is reshaped so its corners reach the heights collected
                            ' above.
                            ComponentFunctionLib.GeometryClass.FloorMatchingToListPt(newfloor, oListPt)
                        End If
                    End If
                End If

            Next
            ' A single creation error deletes the drawn lines and every piece made so far,
            ' including pieces from earlier boards. The original slab is left in place and the
            ' method returns.
            If createError IsNot Nothing Then
                For Each EId In m_LineIds
                    m_activeDoc.Delete(EId)
                Next
                For Each f In AllFloor
                    m_activeDoc.Delete(f.Id)
                Next
                trans.Commit()
                MsgBox("板(" & m_Floor.Id.IntegerValue & ")未分割成功：" & createError, , "提示：")
                Return
            End If
            trans.Commit()
            Dim allHole As CurveArrArray = New CurveArrArray()
            ' Holes are cut by the same lines. A hole the lines do not split is kept whole, and
            ' all resulting loops go to AddOpening for every new piece of this board.
            For Each cua In floorholeclass
                Dim rsp As CurveArrArray = GeometryClass.CutCurveArr(cua, objFloorLines)
                If Not rsp Is Nothing Then
                    For Each cap In rsp
                        allHole.Append(cap)
                    Next
                Else
                    allHole.Append(cua)
                End If

            Next
            trans.Start()

            If allHole.Size > 0 Then
                For k = 0 To AllNewFloor.Count - 1
                    GeometryClass.AddOpening(AllNewFloor(k), AllNewLoops(k), allHole, m_activeDoc)

                Next
            End If

            trans.Commit()

        Next
        ' The original slab and the drawn lines are deleted only after every board has produced
        ' its pieces. The id is copied first so the final message can still show it.
        If AllFloor.Count > 0 Then
            Dim ids2 As ElementId = m_Floor.Id
            trans.Start()
            m_activeDoc.Delete(m_Floor.Id)
            For Each EId In m_LineIds
                m_activeDoc.Delete(EId)
            Next
            trans.Commit()
            If MsgBox("分割成功,是否继续分割板(" & ids2.IntegerValue & ")？", MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then

                ' Answering Yes restarts the whole flow through init, including the license check
                ' and a new pick.
                init(m_uiapp, m_uidoc)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The name Revit uses to identify this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "zzz"
    End Function
End Class
