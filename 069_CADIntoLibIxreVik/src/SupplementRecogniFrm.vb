' Hosts a form that adds expansion-joint elements to a Revit model from three sources: a line
' picked in an imported CAD drawing, a picked floor edge, or detail lines the user draws. It also
' lets the user switch the type and colour of existing joints. Each button hands a numeric code
' and this form to m_RevitHandler, and ChangeModel maps the same codes to the work methods; the
' interactive ones open their own transactions. Every creation path ends in ComChange, which
' depends on the shared keyNames that Init must set first. Drawing is split across calls:
' DrawLineSupplement binds and posts the detail line command, DrawDetailLine registers
' DrawLineIUpdater when that command starts, and the updater turns new lines into joints using the
' shared typeName and color. RemoveAllTrigger undoes the binding and the updater registration.
Imports System.Windows.Forms
Imports Autodesk.Revit.UI.Events
Imports FuncIxreVik
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports AnalogButton
Imports CadLib
Imports RevitLibIxreVik
Imports RevitCenlineFunc
Imports Autodesk.Revit.UI.Selection
Imports FuncIxreVik.PubModule
Imports RebarChange
Imports RevitCXConversionLib
Imports RevitGeometryLib
Public Class SupplementRecogniFrm
    Implements IModelChangeUpdata
    ''' <summary>
    ''' Shared so DrawLineIUpdater, which holds no form reference, can read the joint type chosen in
    ''' ComboBoxEdit1; it is rewritten on every combo selection change.
    ''' </summary>
    Public Shared typeName As String = ""
    Dim typeNames As List(Of String)
    ''' <summary>
    ''' Set from the message box's NoDialog choice; once true, the success dialogs in
    ''' PickBoxChangeType and PointChangeType stay silent for the rest of this form's life.
    ''' </summary>
    Dim NoDiag As Boolean = False
    ''' <summary>
    ''' Shared type-name keywords set by Init and used to list joint types on load, to find the
    ''' target type in PickBoxChangeType and by ComChange; until Init runs the field is Nothing.
    ''' </summary>
    Shared keyNames As List(Of String)
    Private Shared m_commandId As RevitCommandId
    Dim typeColorDic As New Dictionary(Of String, System.Drawing.Color)
    ''' <summary>
    ''' Writes the shared field, so the last call applies to every instance of the form and to the
    ''' updater.
    ''' </summary>
    Public Sub Init(ByVal keyNames As List(Of String))
        SupplementRecogniFrm.keyNames = keyNames
    End Sub
    Public Shared color As System.Drawing.Color
    ''' <summary>
    ''' Receives codes 1 to 5 from the button handlers, and 6 for teardown; nothing runs unless the
    ''' active view passes RevitCPUClass.CheckViewPlan, and any other code does nothing.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        If Not RevitCPUClass.CheckViewPlan(commandData.Application, m_doc) Then
            Return
        End If

        If CInt(obj) = 1 Then
            SelectLineSupplement()
        ElseIf CInt(obj) = 2 Then
            selectFloorSlabSupplement()
        ElseIf CInt(obj) = 3 Then
            DrawLineSupplement()
        ElseIf CInt(obj) = 4 Then
            PickBoxChangeType()
        ElseIf CInt(obj) = 5 Then
            PointChangeType()
        ElseIf CInt(obj) = 6 Then
            RemoveAllTrigger()
        End If
    End Sub
    ''' <summary>
    ''' Undoes what DrawLineSupplement and DrawDetailLine set up: detaches the BeforeExecuted
    ''' handler, removes the command binding, then drops the updater's triggers and registration.
    ''' Clearing m_commandBinding lets the next DrawLineSupplement bind and attach the handler
    ''' afresh.
    ''' </summary>
    Public Shared Sub RemoveAllTrigger()
        ' 画线更新器
        If m_commandBinding IsNot Nothing Then
            RemoveHandler m_commandBinding.BeforeExecuted, AddressOf DrawDetailLine
            commandData.Application.RemoveAddInCommandBinding(m_commandId)
        End If
        ' A fresh instance finds the registered updater because its UpdaterId comes from the
        ' add-in id and a fixed GUID, so every instance yields the same id.
        Dim updater As New DrawLineIUpdater(m_app.ActiveAddInId)
        UpdaterRegistry.RemoveAllTriggers(updater.GetUpdaterId())
        UpdaterRegistry.UnregisterUpdater(updater.GetUpdaterId())
        m_commandBinding = Nothing
        m_externalEvent = Nothing
    End Sub

    ''' <summary>
    ''' Public and shared, so it repeats the plan-view check itself. Returns True once the detail
    ''' line command is posted, and False if the check fails, the command cannot be posted or
    ''' anything throws. The joints are made later, by DrawLineIUpdater, after the user draws.
    ''' </summary>
    Public Shared Function DrawLineSupplement() As Boolean
        If Not RevitCPUClass.CheckViewPlan(commandData.Application, m_doc) Then
            Return False
        End If
        Try
            ' Create an ExternalEvent object
            m_externalEvent = ExternalEvent.Create(New NewCommandEventSupplementRecogn())
            ' Get valid postable command ID
            m_commandId = RevitCommandId.LookupPostableCommandId(PostableCommand.DetailLine)
            If Not commandData.Application.CanPostCommand(m_commandId) Then
                Return False
            End If


            ' The binding and its handler are created only once, so repeated clicks do not stack
            ' handlers. While the binding lives, every run of the detail line command, posted here
            ' or started by the user, passes through DrawDetailLine.
            If m_commandBinding Is Nothing Then
                m_commandBinding = commandData.Application.CreateAddInCommandBinding(m_commandId)
                AddHandler m_commandBinding.BeforeExecuted, AddressOf DrawDetailLine
            End If


            ' Post the id to run the command
            commandData.Application.PostCommand(m_commandId)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs just before the detail line command executes. Registering here ties the trigger to
    ''' m_doc as it is when drawing starts; the IsUpdaterRegistered check keeps repeated runs from
    ''' registering twice.
    ''' </summary>
    Private Shared Sub DrawDetailLine(ByVal sender As Object, ByVal args As BeforeExecutedEventArgs)
        If m_externalEvent IsNot Nothing Then
            m_externalEvent.Raise()
        End If
        ' 画线的执行更新
        Dim updater As New DrawLineIUpdater(m_app.ActiveAddInId)
        If Not UpdaterRegistry.IsUpdaterRegistered(updater.GetUpdaterId()) Then
            UpdaterRegistry.RegisterUpdater(updater)
            Dim detailTrigger = New ElementCategoryFilter(BuiltInCategory.OST_Lines)
            ' Fires on any added element in the Lines category of the working document.
            UpdaterRegistry.AddTrigger(updater.GetUpdaterId(), m_doc, detailTrigger, Element.GetChangeTypeElementAddition())
        End If
    End Sub


    ''' <summary>
    ''' Code 2. Uses the picked floor edge as the joint line directly, without the recognition step
    ''' applied to CAD lines, and stamps it with the type and colour currently on the form.
    ''' </summary>
    Private Sub selectFloorSlabSupplement()

        Dim uidoc = commandData.Application.ActiveUIDocument
        Dim sel = uidoc.Selection
        Dim selectObj As Reference = Nothing

        Try
            selectObj = sel.PickObject(ObjectType.Edge, New SelectFilterFloor(), "拾取板边线")
        Catch ex As Exception
            Return
        End Try
        If selectObj Is Nothing Then
            Return
        End If

        ' SelectFilterFloor admits only Floor elements, so the cast matches; a reference that is
        ' not an Edge ends the method quietly.
        Dim floorElem = TryCast(m_doc.GetElement(selectObj), Floor)
        Dim geoObj = floorElem.GetGeometryObjectFromReference(selectObj)
        Dim geoEdge = TryCast(geoObj, Edge)
        If geoEdge Is Nothing Then
            Return
        End If
        Dim edgeCurve = geoEdge.AsCurve

        Dim graphyBlock As GraphicsBlock = RevitTransCadGraphy.GetLineOrArc_Curev(edgeCurve)

        Dim layerRecognitions As New List(Of RebarChange.ExpansionJointDataClass)
        Dim layerRecognition As New RebarChange.ExpansionJointDataClass
        layerRecognition.typeName = ComboBoxEdit1.Text
        layerRecognition.color = ColorEdit1.Color
        Dim slabShapeData As New RebarChange.SlabShapeDataClass
        slabShapeData.obj = graphyBlock
        ' Each endpoint's plan XY maps to its height in millimetres, Z in feet times 304.8, so an
        ' endpoint at Z = 10 ft is stored as 3048.
        Dim point1 = edgeCurve.GetEndPoint(0)
        Dim point2 = edgeCurve.GetEndPoint(1)
        Dim xy1 = TransformGraphy.XYToPointDouble(point1)
        Dim xy2 = TransformGraphy.XYToPointDouble(point2)
        slabShapeData.ptDataDic.Add(xy1, point1.Z * 304.8)
        slabShapeData.ptDataDic.Add(xy2, point2.Z * 304.8)
        layerRecognition.slabShapeDatas.Add(slabShapeData)
        layerRecognitions.Add(layerRecognition)
        Dim res As List(Of Element) = Nothing
        ' One Transaction object serves both steps; a committed Revit transaction can be started
        ' again, which is why t.Start appears twice.
        Dim t As New Transaction(m_doc, "Recognition")
        Try
            t.Start()
            res = ComChange(layerRecognitions)
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)
        Finally
            t.Commit()
        End Try
        ' A temporary 3D view is made, and RevitCPUClass.DeleteLineElemtByIntersects gets the new
        ' elements and 0.164042, which is 50 mm in feet at the 304.8 factor used here; any failure
        ' in this step is swallowed.
        Dim view3d = RevitClass.Create3DView(PubModule.m_doc, "临时三维视图")
        Try
            t.Start()
            RevitCPUClass.DeleteLineElemtByIntersects(PubModule.m_doc, res, view3d, 0.164042)
        Catch ex As Exception

        Finally
            t.Commit()
        End Try
        ' res is Nothing if ComChange threw before returning, and then no count is shown.
        If res IsNot Nothing Then
            TaskDialog.Show("提示", "成功识别" + res.Count.ToString() + "个伸缩缝")
        End If
    End Sub

    ''' <summary>
    ''' Code 1. Takes the whole curve or polyline under a point picked on an imported CAD drawing
    ''' and feeds it to ExpansionJointRecognition, which pairs the lines with slab shapes before
    ''' ComChange builds the joints.
    ''' </summary>
    Public Sub SelectLineSupplement()

        Dim uidoc = commandData.Application.ActiveUIDocument
        Dim sel = uidoc.Selection
        Dim selectObj As Reference = Nothing

        Try
            selectObj = sel.PickObject(ObjectType.PointOnElement, New FuncIxreVik.RevitDwgClass.ImportCadSelectFilter(), "拾取CAD")
        Catch ex As Exception

        End Try
        If selectObj Is Nothing Then
            Return
        End If

        Dim dwgimport = TryCast(m_doc.GetElement(selectObj), ImportInstance)
        Dim geoObj = dwgimport.GetGeometryObjectFromReference(selectObj)
        Dim tran = dwgimport.GetTransform
        ' Only curves and polylines can become GraphicsBlock lines; a pick on any other geometry
        ' ends the method.
        If TypeOf geoObj IsNot Curve AndAlso TypeOf geoObj IsNot PolyLine Then
            Return
        End If
        Dim globalPoint = selectObj.GlobalPoint
        Dim pointD = TransformGraphy.XYToPointDouble(globalPoint)
        Dim graphyStyle = DirectCast(m_doc.GetElement(geoObj.GraphicsStyleId), GraphicsStyle)
        ' The layer key joins the import's element id and the CAD layer's category name, e.g.
        ' 12345-A, so equally named layers in different imports stay distinct.
        Dim lineLayerName As String = dwgimport.Id.IntegerValue & "-" & graphyStyle.GraphicsStyleCategory.Name
        Dim lineLayerColor As Color = graphyStyle.GraphicsStyleCategory.LineColor
        Dim layerRecognitions As New List(Of RebarChange.LayerDataClass)
        Dim layerRecognition As New RebarChange.LayerDataClass(lineLayerName, ComboBoxEdit1.Text)
        layerRecognition.LayerColor = ColorEdit1.Color
        Dim pointArray As New List(Of GraphicsBlock)
        If TypeOf geoObj Is Curve Then
            Dim geoCurve = TryCast(geoObj, Curve)
            ' Applying the import's transform places the curve where the drawing sits in the model
            ' before it is converted.
            Dim tranCurve As Curve = geoCurve.CreateTransformed(tran)
            Dim graphyBlock As GraphicsBlock = RevitTransCadGraphy.GetLineOrArc_Curev(tranCurve)
            layerRecognition.objs.Add(graphyBlock)
            pointArray.Add(graphyBlock)
        Else
            Dim polyLineObj = TryCast(geoObj, PolyLine)
            ' GetPoLineData splits a polyline into straight segments, and each one becomes its own
            ' GraphicsBlock in the same layer record.
            Dim curves = GetPoLineData(polyLineObj)
            For Each polyCurve As Curve In curves
                Dim tranCurve As Curve = polyCurve.CreateTransformed(tran)
                Dim graphyBlock As GraphicsBlock = RevitTransCadGraphy.GetLineOrArc_Curev(tranCurve)
                layerRecognition.objs.Add(graphyBlock)
                pointArray.Add(graphyBlock)
            Next
        End If
        layerRecognitions.Add(layerRecognition)
        Dim expansionRecognition As New ExpansionJointRecognition
        ' pointArray holds the same blocks as the layer record; slab shapes are derived from it,
        ' and InitData must receive both before ExpansionJointChangeMain runs.
        Dim slabDatas = expansionRecognition.GetFloorSlabShapeData(pointArray)
        expansionRecognition.InitData(layerRecognitions, slabDatas)
        Dim result As List(Of ExpansionJointDataClass) = Nothing
        Try

            result = expansionRecognition.ExpansionJointChangeMain()


        Catch ex As Exception

            TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)
        End Try
        ' A recognition exception is reported and leaves result Nothing, which ends the method
        ' before any transaction opens.
        If result Is Nothing Then
            Return
        End If
        Dim res As List(Of Element) = Nothing
        Dim t As New Transaction(m_doc, "Recognition")
        Try
            t.Start()
            res = ComChange(result)
        Catch ex As Exception
            Me.Focus()
            TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)
        Finally
            t.Commit()
        End Try
        Dim view3d = RevitClass.Create3DView(PubModule.m_doc, "临时三维视图")
        Try
            t.Start()
            RevitCPUClass.DeleteLineElemtByIntersects(PubModule.m_doc, res, view3d, 0.164042)
        Catch ex As Exception

        Finally
            t.Commit()
        End Try
        If res IsNot Nothing Then
            TaskDialog.Show("提示", "成功识别" + res.Count.ToString() + "个伸缩缝")
        End If
    End Sub
    ''' <summary>
    ''' Turns a polyline's vertex list into consecutive line segments: vertices A, B, C give A–B and
    ''' B–C. A segment shorter than Module1.Precision2 is skipped, and an empty or one-point
    ''' polyline yields an empty list.
    ''' </summary>
    Private Function GetPoLineData(polyLineData As Autodesk.Revit.DB.PolyLine) As List(Of Autodesk.Revit.DB.Curve)
        Dim pointArray As New List(Of Curve)
        Dim first As Boolean = True
        Dim pointS As XYZ = XYZ.Zero
        Dim ptCenter As XYZ = XYZ.Zero
        For Each pt As XYZ In polyLineData.GetCoordinates
            If first Then
                pointS = pt
                ptCenter = pointS
                first = False
            Else
                ' ptCenter moves to the current vertex before the length test, so after a skipped
                ' near-duplicate the next segment starts from that duplicate, not from the earlier
                ' vertex.
                pointS = ptCenter
                ptCenter = pt
                If pointS.DistanceTo(ptCenter) < Module1.Precision2 Then
                    Continue For
                End If

                Dim newLine As Line = CreateDetailElement.CreateLine(pointS, ptCenter)

                ' A Nothing result from CreateLine is dropped rather than added.
                If newLine IsNot Nothing Then

                    pointArray.Add(newLine)

                End If
            End If
        Next
        Return pointArray
    End Function

    ''' <summary>
    ''' Shared so DrawLineIUpdater.Execute can call it too. Passes an empty inspection list, the
    ''' joint data and the shared keyNames to ExpansionJointChange and returns the elements it made.
    ''' It opens no transaction: the form methods start one, while the updater runs inside Revit's
    ''' own.
    ''' </summary>
    Private Shared Function ComChange(ByVal recognitionDatas As List(Of ExpansionJointDataClass)) As List(Of Element)

        Dim expansionChange As New ExpansionJointChange
        Dim inits As New List(Of InspectClass)
        expansionChange.Init(inits, recognitionDatas, keyNames)
        Dim res = expansionChange.ChangeExpansionJoint()
        Return res
    End Function
    ''' <summary>
    ''' Code 4. Retypes joints chosen by window selection to the family symbol named in
    ''' ComboBoxEdit1, repeating until the user cancels a selection.
    ''' </summary>
    Private Sub PickBoxChangeType()
        Dim sysTypeName = Me.ComboBoxEdit1.Text
        ' The first symbol whose name equals the combo text wins; with no match nothing happens.
        Dim flexJointTypes = FilteredClass(Of Element).GetGirderTypes(keyNames)
        Dim gdtype As FamilySymbol = Nothing
        For Each tp As Element In flexJointTypes
            If tp.Name <> sysTypeName Then
                Continue For
            End If
            gdtype = DirectCast(tp, FamilySymbol)
            Exit For
        Next
        If gdtype Is Nothing Then
            Return
        End If
        ' The symbol is activated in its own short transaction before any instance is switched to
        ' it.
        Dim t As New Transaction(m_doc, "change type")
        t.Start()
        If Not gdtype.IsActive Then
            gdtype.Activate()

        End If
        t.Commit()
        ' The loop ends only when the rectangle pick is cancelled or throws; a window that catches
        ' no family instance just asks again.
        While True
            Dim elems As List(Of Element) = Nothing

            Try
                elems = (commandData.Application.ActiveUIDocument.Selection _
                       .PickElementsByRectangle(New SelectFilterBeam, "请窗选一个或多个伸缩缝")).ToList
            Catch ex As Exception
                Return
            End Try
            If elems Is Nothing Then
                Return
            End If

            Dim fobjs As New List(Of Element)
            ' SelectFilterBeam already limits picks to structural framing family instances; this
            ' re-check keeps the DirectCast below from failing.
            For Each elemId As Element In elems
                Dim ele = m_doc.GetElement(elemId.Id)
                Dim fobj = TryCast(ele, FamilyInstance)
                If fobj Is Nothing Then
                    Continue For
                End If
                fobjs.Add(ele)
            Next
            If fobjs.Count = 0 Then
                Continue While
            End If
            Try
                t.Start()
                For Each obj As Element In fobjs
                    Dim fobj = DirectCast(obj, FamilyInstance)
                    fobj.ChangeTypeId(gdtype.Id)
                    ' New System.Drawing.Color is the empty colour, so a colour is applied only
                    ' once one has been chosen or loaded; a loaded colour is opaque and never
                    ' empty.
                    If Not ColorEdit1.Color.Equals(New System.Drawing.Color) Then
                        RevitCPUClass.SetElemColorNoneTransaction(fobj, New Color(ColorEdit1.Color.R, ColorEdit1.Color.G, ColorEdit1.Color.B))
                        RevitCPUClass.SetThreeViewColorNonTransaction(fobj, New Color(ColorEdit1.Color.R, ColorEdit1.Color.G, ColorEdit1.Color.B))
                    End If
                Next

                If Not NoDiag Then
                    Dim msgForm = New MsgBoxForm
                    msgForm.Init("类型更改成功")
                    msgForm.TopMost = True
                    If msgForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        NoDiag = msgForm.NoDialog
                    End If
                End If


            Catch ex As Exception
                TaskDialog.Show("提示", ex.Message.ToString + ex.StackTrace)
            Finally
                ' Commit sits in Finally, so changes made before an exception are kept and the
                ' loop carries on.
                t.Commit()
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Admits any Floor and every reference on it, which lets PickObject with ObjectType.Edge
    ''' return floor edges.
    ''' </summary>
    Public Class SelectFilterFloor
        Implements ISelectionFilter
        Public Sub New()


        End Sub
        Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
            If TypeOf elem Is Floor Then
                Return True
            End If


            Return False
        End Function
        Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
            Return True
        End Function
    End Class
    ''' <summary>
    ''' Admits only family instances in the structural framing category, the same category
    ''' PointChangeType checks by hand.
    ''' </summary>
    Public Class SelectFilterBeam

        Implements ISelectionFilter
        Public Sub New()


        End Sub
        Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
            If TypeOf elem Is FamilyInstance Then
                Dim fobj = DirectCast(elem, FamilyInstance)
                If fobj.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
                    Return True
                Else
                    Return False
                End If

            End If


            Return False
        End Function
        Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
            Return True
        End Function
    End Class
    ''' <summary>
    ''' Code 5. Retypes one picked joint at a time until the pick is cancelled. Unlike
    ''' PickBoxChangeType it looks types up with a fixed one-entry keyword list instead of keyNames,
    ''' so the same combo text can resolve against a different set of symbols.
    ''' </summary>
    Private Sub PointChangeType()
        Dim sysTypeName = Me.ComboBoxEdit1.Text
        Dim flexJointTypes = FilteredClass(Of String).GetGirderTypes(New List(Of String)({"缝"}))
        Dim gdtype As FamilySymbol = Nothing
        For Each tp As Element In flexJointTypes
            If tp.Name <> sysTypeName Then

                Continue For
            End If
            gdtype = DirectCast(tp, FamilySymbol)
            Exit For
        Next
        If gdtype Is Nothing Then
            Return
        End If
        Dim t As New Transaction(m_doc, "change type")
        t.Start()
        If Not gdtype.IsActive Then
            gdtype.Activate()

        End If
        t.Commit()
        While True
            Try
                ' The transaction opens before the pick; Return inside Try still runs Finally, so
                ' a cancelled pick commits the empty transaction before leaving.
                t.Start()
                Dim beamref As Reference = Nothing
                Try
                    beamref = commandData.Application.ActiveUIDocument.Selection _
                                    .PickObject(ObjectType.Element, "请选择一个伸缩缝")
                Catch ex As Exception
                    Return
                End Try
                If beamref Is Nothing Then
                    Return
                End If
                Dim elem = m_doc.GetElement(beamref.ElementId)
                ' A pick outside the structural framing category changes nothing and the loop asks
                ' again; any exception in a round is swallowed the same way.
                If TypeOf elem Is FamilyInstance AndAlso TryCast(elem, FamilyInstance).Category.Id.IntegerValue = CInt(BuiltInCategory.OST_StructuralFraming) Then
                    Dim fobj = TryCast(elem, FamilyInstance)
                    fobj.ChangeTypeId(gdtype.Id)

                    If Not ColorEdit1.Color.Equals(New System.Drawing.Color) Then
                        RevitCPUClass.SetElemColorNoneTransaction(fobj, New Color(ColorEdit1.Color.R, ColorEdit1.Color.G, ColorEdit1.Color.B))
                        RevitCPUClass.SetThreeViewColorNonTransaction(fobj, New Color(ColorEdit1.Color.R, ColorEdit1.Color.G, ColorEdit1.Color.B))
                    End If

                    If Not NoDiag Then
                        Dim msgForm = New MsgBoxForm
                        msgForm.Init("类型更改成功")
                        msgForm.TopMost = True
                        If msgForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                            NoDiag = msgForm.NoDialog
                        End If
                    End If
                End If

            Catch ex As Exception

            Finally
                t.Commit()
            End Try
        End While
    End Sub


    ''' <summary>
    ''' Needs m_data and keyNames set beforehand. Selecting index 0 raises SelectedIndexChanged,
    ''' which sets the shared typeName and any stored colour for the first type.
    ''' </summary>
    Private Sub SupplementRecogniFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        InitializeData()
        typeNames = FilteredClass(Of Element).GetGirderTypeNames(keyNames)
        ComboBoxEdit1.Properties.Items.AddRange(typeNames)
        ComboBoxEdit1.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Builds the type-to-colour map from stored properties whose key contains the marker text. A
    ''' value such as "TypeA, 255.128.0" splits on the comma into TypeA and on dots into R 255, G
    ''' 128, B 0; FromArgb with three parts gives an opaque colour. Empty values are skipped and the
    ''' first entry for a type wins.
    ''' </summary>
    Private Sub InitializeData()
        typeColorDic = New Dictionary(Of String, System.Drawing.Color)
        Dim propertyDic = m_data.GetPropertyDic
        For Each kvp In propertyDic
            If Not kvp.Key.Contains("分隔缝颜色") Then
                Continue For
            End If
            Dim key = kvp.Key
            Dim value = m_data.GetProperValue(key)
            If value = "" Then
                Continue For
            End If
            Dim nameColor() = value.Split(CChar(","))
            Dim typeStr = nameColor(0).Trim
            Dim colorStr = nameColor(1).Trim
            Dim colorCodeStr = colorStr.Split(CChar(".")).ToList
            Dim typeColor = System.Drawing.Color.FromArgb(CByte(colorCodeStr(0)), CByte(colorCodeStr(1)), CByte(colorCodeStr(2)))
            If Not typeColorDic.ContainsKey(typeStr) Then
                typeColorDic.Add(typeStr, typeColor)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Each button calls SetOk, hands this form to m_RevitHandler as mIObj and raises the code that
    ''' ChangeModel dispatches: 1 maps to SelectLineSupplement.
    ''' </summary>
    Private Sub btn_pointSupplement_Click(sender As Object, e As EventArgs) Handles btn_pointSupplement.Click
        SetOk()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(1)

    End Sub

    ''' <summary>
    ''' Code 2 maps to selectFloorSlabSupplement.
    ''' </summary>
    Private Sub btn_floorSlabSupplement_Click(sender As Object, e As EventArgs) Handles btn_floorSlabSupplement.Click
        SetOk()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)

    End Sub

    ''' <summary>
    ''' Code 3 maps to DrawLineSupplement.
    ''' </summary>
    Private Sub btn_drawSupplement_Click(sender As Object, e As EventArgs) Handles btn_drawSupplement.Click
        SetOk()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(3)
    End Sub

    ''' <summary>
    ''' Code 4 maps to PickBoxChangeType.
    ''' </summary>
    Private Sub btn_pickBoxModifi_Click(sender As Object, e As EventArgs) Handles btn_pickBoxModifi.Click
        SetOk()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(4)
    End Sub

    ''' <summary>
    ''' Code 5 maps to PointChangeType.
    ''' </summary>
    Private Sub btn_pointModifi_Click(sender As Object, e As EventArgs) Handles btn_pointModifi.Click
        SetOk()
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(5)
    End Sub
    Private Sub SupplementRecogniFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub
    ''' <summary>
    ''' Keeps the shared typeName in step with the combo and loads the stored colour for that type
    ''' when one exists; an unlisted type keeps the current colour.
    ''' </summary>
    Private Sub ComboBoxEdit1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxEdit1.SelectedIndexChanged
        typeName = ComboBoxEdit1.Text
        If typeColorDic.ContainsKey(typeName) Then
            ColorEdit1.Color = typeColorDic(typeName)
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the editor's colour into the shared field that DrawLineIUpdater reads.
    ''' </summary>
    Private Sub ColorEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles ColorEdit1.EditValueChanged
        color = ColorEdit1.Color
    End Sub
    ''' <summary>
    ''' Property store read by InitializeData; it must be assigned before the form loads.
    ''' </summary>
    Public m_data As DataSaveInDataStorage
    ''' <summary>
    ''' Shared because the shared command methods use them; only RemoveAllTrigger clears both.
    ''' </summary>
    Private Shared m_externalEvent As ExternalEvent = Nothing
    Private Shared m_commandBinding As AddInCommandBinding = Nothing
    ''' <summary>
    ''' Turns detail lines added while the trigger is active into joints on the slab they were drawn
    ''' on, then deletes the drawn lines.
    ''' </summary>
    Public Class DrawLineIUpdater
        Implements IUpdater

        Private m_appId As AddInId
        Private m_updaterId As UpdaterId
        Public Sub New(ByVal id As AddInId)
            m_appId = id
            ' The fixed GUID gives every instance the same id, which RemoveAllTrigger and
            ' DrawDetailLine rely on to find the registered updater.
            m_updaterId = New UpdaterId(m_appId, New Guid("FBFBF6B2-4C06-42d4-68C1-D1B4EB593EFE"))
        End Sub

        ''' <summary>
        ''' Runs inside Revit's transaction for the addition, so ComChange needs no transaction of
        ''' its own.
        ''' </summary>
        Public Sub Execute(ByVal data As UpdaterData) Implements IUpdater.Execute
            Dim eleids = data.GetAddedElementIds.ToList
            Dim doc = data.GetDocument()
            Dim layerRecognitions As New List(Of RebarChange.ExpansionJointDataClass)

            ' Each added line is matched to a slab top face it lies on; lines with no such slab
            ' are skipped, yet all added lines are deleted afterwards.
            For i = eleids.Count - 1 To 0 Step -1

                Dim eleid = eleids(i)
                Dim linec = TryCast(doc.GetElement(eleid), CurveElement)
                Dim lineCurve As Curve = linec.GeometryCurve
                ' AndAlso binds tighter than OrElse, so any ellipse and any unbound arc (a full
                ' circle) is rejected while bound arcs pass; one rejected line deletes every line
                ' added in this change and stops.
                If TypeOf lineCurve Is Ellipse OrElse TypeOf lineCurve Is Arc AndAlso Not lineCurve.IsBound Then
                    For j = eleids.Count - 1 To 0 Step -1
                        doc.Delete(eleids(j))
                    Next
                    MsgBox("暂不支持此类型画线补充，请重新绘制", MsgBoxStyle.Information, "提示")
                    Return
                End If
                Dim graphyBlock As GraphicsBlock = RevitTransCadGraphy.GetLineOrArc_Curev(lineCurve)

                ' The search uses the drawn line's extent and the active view's level, and yields
                ' Nothing when either level bound is missing.
                Dim slabEleids = GetFloorSlabShapeData(New List(Of GraphicsBlock)({graphyBlock}))
                If slabEleids Is Nothing OrElse slabEleids.Count = 0 Then
                    Continue For
                End If
                Dim curveFace As Face = Nothing
                For Each slabId In slabEleids
                    Dim slab = doc.GetElement(slabId)

                    Dim topFaces = GeometryGraphy.GetHostObjectAllTopFace(slab)
                    If topFaces Is Nothing OrElse topFaces.Count = 0 Then
                        Continue For

                    End If
                    ' The first top face, of the first slab that has one, on which
                    ' RevitGeometryClass.CurveIsOnPlan accepts the line is used.
                    For Each topFace In topFaces
                        If Not RevitGeometryClass.CurveIsOnPlan(lineCurve, topFace) Then
                            Continue For
                        End If
                        curveFace = topFace
                        Exit For
                    Next
                    If curveFace IsNot Nothing Then
                        Exit For
                    End If

                Next
                If curveFace Is Nothing Then
                    Continue For
                End If
                ' Projecting onto the matched face gives the line the slab's height, which the
                ' endpoint heights below record.
                lineCurve = RevitGeometryClass.CurveProjectFace(lineCurve, curveFace)
                graphyBlock = RevitTransCadGraphy.GetLineOrArc_Curev(lineCurve)
                Dim layerRecognition As New RebarChange.ExpansionJointDataClass
                layerRecognition.typeName = SupplementRecogniFrm.typeName
                layerRecognition.color = SupplementRecogniFrm.color
                Dim slabShapeData As New RebarChange.SlabShapeDataClass
                slabShapeData.obj = graphyBlock
                Dim point1 = lineCurve.GetEndPoint(0)
                Dim point2 = lineCurve.GetEndPoint(1)
                Dim xy1 = TransformGraphy.XYToPointDouble(point1)
                Dim xy2 = TransformGraphy.XYToPointDouble(point2)
                ' Heights go in as millimetres, Z feet times 304.8, as in the floor-edge path of
                ' the form.
                slabShapeData.ptDataDic.Add(xy1, point1.Z * 304.8)
                slabShapeData.ptDataDic.Add(xy2, point2.Z * 304.8)
                layerRecognition.slabShapeDatas.Add(slabShapeData)
                layerRecognitions.Add(layerRecognition)
            Next
            ' The drawn detail lines are only input and are removed whether or not a joint came
            ' from them.
            For i = eleids.Count - 1 To 0 Step -1
                doc.Delete(eleids(i))
            Next
            If layerRecognitions.Count = 0 Then
                MsgBox("未找到所属的板，请重新绘制", MsgBoxStyle.Information, "提示")
                Return
            End If
            Dim result As List(Of Element) = Nothing
            result = ComChange(layerRecognitions)
            TaskDialog.Show("提示", "成功识别" + result.Count.ToString() + "个伸缩缝")
        End Sub
        ''' <summary>
        ''' Finds floors whose bounding boxes meet the drawn geometry's extent and that belong to
        ''' the active view's level.
        ''' </summary>
        Private Function GetFloorSlabShapeData(ByVal graphys As List(Of GraphicsBlock)) As List(Of ElementId)

            Dim floorLevel = RevitCPUClass.GetFloorLevel(PubModule.m_doc, PubModule.m_doc.ActiveView.GenLevel)
            Dim nextFloorLevel = RevitCPUClass.GetNextFloorLevel(PubModule.m_doc, floorLevel)
            If floorLevel Is Nothing OrElse nextFloorLevel Is Nothing Then
                Return Nothing
            End If

            ' The search box spans Z from the current level up to 15000 mm above the next level
            ' and widens each side by 10 mm: an extent of X 1000..4000 mm becomes 990/304.8 ≈
            ' 3.248 ft to 4010/304.8 ≈ 13.156 ft.
            Dim toGoundHeight = 15000 / 304.8
            Dim slabEleids As New List(Of ElementId)
            For Each pblock In graphys
                Dim graphyRange = CADCommGraphyClass.GetGraphyMBR(pblock)
                Dim bbXyz = New BoundingBoxXYZ
                bbXyz.Max = New XYZ((graphyRange.XMax + 10) / 304.8, (graphyRange.YMax + 10) / 304.8, nextFloorLevel.Elevation + toGoundHeight)
                bbXyz.Min = New XYZ((graphyRange.XMin - 10) / 304.8, (graphyRange.YMin - 10) / 304.8, floorLevel.Elevation)
                Dim bbOutline = New Outline(bbXyz.Min, bbXyz.Max)
                Dim filter As New BoundingBoxIntersectsFilter(bbOutline)

                Dim ids = (New FilteredElementCollector(PubModule.m_doc)).OfClass(GetType(Floor)).OfCategory(BuiltInCategory.OST_Floors).WherePasses(filter).ToElementIds
                If ids IsNot Nothing AndAlso ids.Count > 0 Then

                    ' Ids already found for an earlier block are not added again.
                    slabEleids.AddRange(ids.Where(Function(x) Not slabEleids.Contains(x)))
                End If
            Next
            Dim collector As New FilteredElementCollector(PubModule.m_doc)
            Dim lvls = collector.OfClass(GetType(Level)).ToElements.ToList
            ' Only slabs whose level, per RevitFloorClass.GetElemFloorLevel, is the active view's
            ' level are kept, so floors from neighbouring levels that reach into the box are
            ' dropped.
            Dim floorSlabs = slabEleids.Where(Function(x) RevitFloorClass.GetElemFloorLevel(PubModule.m_doc, PubModule.m_doc.GetElement(x), lvls).Id.IntegerValue = PubModule.m_doc.ActiveView.GenLevel.Id.IntegerValue)
            Return floorSlabs.ToList

        End Function

        Public Function GetUpdaterId() As UpdaterId Implements IUpdater.GetUpdaterId

            Return m_updaterId
        End Function

        ''' <summary>
        ''' Places this updater in Revit's updater order with the floors, roofs and structural walls
        ''' group.
        ''' </summary>
        Public Function GetChangePriority() As ChangePriority Implements IUpdater.GetChangePriority
            Return ChangePriority.FloorsRoofsStructuralWalls
        End Function

        Public Function GetUpdaterName() As String Implements IUpdater.GetUpdaterName
            Return "New Line Updater For ExpansionJoint"
        End Function

        Public Function GetAdditionalInformation() As String Implements IUpdater.GetAdditionalInformation
            Return "create ExpansionJoint"
        End Function
    End Class
End Class
