' Places vertical pipes (risers) in the active Revit document and joins each one to the pipe it
' meets. Loading the form fills the pipe type, piping system type and level lists, the level list
' coming from plan views that share the active view's family type. The Draw button turns the
' chosen levels and offsets into a riser length in millimetres, raises an external event and hides
' the form. OperationElement, a public method that opens transactions and so must run in a Revit
' API context, asks for a pipe or a point and creates the riser in one transaction. In a second
' transaction ConnectPipe splits the crossed pipe and adds an elbow, tee or cross;
' OperationElement then calls itself, so placement repeats until a pick throws.
Imports Az3D.Base
Imports RaldaZa.AzRevitBase.Common
Imports WelreMex
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical
Imports RaldaZa.AzRevitBase
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports PeltaTia
Public Class DrawGDForm
    ''' <summary>
    ''' Only builds the controls; doc, uiDoc and _exEvent stay Nothing here, so loading and drawing
    ''' depend on the overload that takes a UIApplication.
    ''' </summary>
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Private doc As Document
    Private uiDoc As UIDocument
    Private uiApp As UIApplication
    ''' <summary>
    ''' Handler object behind _exEvent; the constructor gives it a reference back to this form
    ''' through CurrentFrm.
    ''' </summary>
    Private eveLoadFamily As ExecuteEventDrawPipe
    ''' <summary>
    ''' Raised by btnDraw_Click; FormClosing disposes it only while the window is visible.
    ''' </summary>
    Private _exEvent As ExternalEvent
    Private pipeTypeList As IList(Of CmbBoxModel) = New List(Of CmbBoxModel)
    Private pipeSysTypeList As IList(Of CmbBoxModel) = New List(Of CmbBoxModel)
    ''' <summary>
    ''' Filled in DrawForm_Load with one entry per matching plan view, then re-sorted by elevation,
    ''' highest first.
    ''' </summary>
    Private levelInfoList As List(Of LevelInfo) = New List(Of LevelInfo)
    ''' <summary>
    ''' Maps a plan view name to its rank by elevation, with 0 for the highest; btnDraw_Click
    ''' indexes it with the combo texts and TopName searches it by rank.
    ''' </summary>
    Private levelDic As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Riser length in millimetres: the level gap in feet times 304.8, plus the top offset, minus
    ''' the bottom offset; OperationElement divides it by 304.8 again to get feet.
    ''' </summary>
    Private tempDis As Double = 0 '立管长
    ''' <summary>
    ''' Set from the bottom combo by btnDraw_Click and RefreshParameters, but replaced by the picked
    ''' pipe's reference level when a pipe is picked; its Elevation is the base height of every
    ''' riser.
    ''' </summary>
    Private levBottom As Level = Nothing
    Private levTop As Level = Nothing
    ''' <summary>
    ''' Resolved from the type combo; OperationElement creates a riser only when this is not
    ''' Nothing.
    ''' </summary>
    Private tempPipeType As PipeType = Nothing
    ''' <summary>
    ''' Resolved from the system combo and passed to Pipe.Create as the system type.
    ''' </summary>
    Private tempPipeSysType As PipingSystemType = Nothing
    ''' <summary>
    ''' 当前是否处于命令执行中
    ''' </summary>
    ''' <remarks></remarks>
    Private _isCommandRunning As Boolean = False
    ''' <summary>
    ''' Text of txtTop when it got focus, written back by txtTop_Leave when the new text fails
    ''' CheckOffset.
    ''' </summary>
    Private topValu As String = ""
    ''' <summary>
    ''' Same role as topValu for txtBottom.
    ''' </summary>
    Private bottomValu As String = ""
    ''' <summary>
    ''' Last accepted width text: WidthCheck writes it back when the box is empty or 0, and
    ''' cmbBoxWidth_TextChanged compares against it to detect a move onto or off the first list
    ''' entry.
    ''' </summary>
    Private sWidth As String = ""

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <param name="revit"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal revit As UIApplication)
        ' This call is required by the designer.
        'Ở đây gọi hàm khởi tạo form tại designer.vb
        InitializeComponent()
        ' The application, UI document and document are captured once, so every later call works
        ' on the document that was active when the form was built.
        uiApp = revit
        uiDoc = revit.ActiveUIDocument
        doc = uiDoc.Document
        ' The handler and its ExternalEvent are created together before the form is shown; the
        ' form is then handed to the handler through CurrentFrm.
        eveLoadFamily = New ExecuteEventDrawPipe
        _exEvent = ExternalEvent.Create(eveLoadFamily)
        'Ở đây gán biến cục bộ của form cho thuộc tính của eveLoadFamily
        eveLoadFamily.CurrentFrm = Me
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Checks the level choice, works out the riser length and the types, then raises the external
    ''' event and hides the form; nothing in the model changes here.
    ''' </summary>
    Private Sub btnDraw_Click(sender As System.Object, e As System.EventArgs) Handles btnDraw.Click

        ' Indexing levelDic throws KeyNotFoundException for any combo text that is not one of the
        ' listed view names.
        Dim topOffset As Integer = levelDic(cmbBoxTop.Text)
        Dim bottomOffset As Integer = levelDic(cmbBoxBottom.Text)
        Dim dbTopEle As Double = 0
        Dim dbBottomEle As Double = 0
        ' Each entry whose name equals a combo's text sets that side's elevation and Level; a side
        ' with no match keeps elevation 0 and its previous Level.
        For Each a As LevelInfo In levelInfoList
            If a.Name.Equals(cmbBoxBottom.Text) Then
                dbBottomEle = a.Elevation
                levBottom = TryCast(a.Element, Level)
            End If
            If a.Name.Equals(cmbBoxTop.Text) Then
                dbTopEle = a.Elevation
                levTop = TryCast(a.Element, Level)
            End If
        Next
        ' Example: bottom level at 0 ft, top level at 10 ft, top offset 0 and bottom offset 100
        ' give (10 − 0) × 304.8 + 0 − 100 = 2948 mm. Integer.Parse throws on text that is not a
        ' whole number, which the offset boxes' Leave checks try to prevent.
        tempDis = (dbTopEle - dbBottomEle) * 304.8 + Integer.Parse(txtTop.Text) - Integer.Parse(txtBottom.Text)
        ' A zero or negative length stops here with a message, before the event is raised or the
        ' form hidden.
        If tempDis <= 0 Then
            System.Windows.Forms.MessageBox.Show("顶部高度不能小于底部高度")
            Return
        End If

        ' Items are CmbBoxModel objects bound in DrawForm_Load, and ID holds the element's integer
        ' id, which is turned back into an ElementId here.
        Dim item1 As CmbBoxModel = cmbBoxType.SelectedItem
        Dim id1 As ElementId = New ElementId(item1.ID)
        If id1 Is Nothing Then
            Return
        End If
        tempPipeType = doc.GetElement(id1)

        Dim item2 As CmbBoxModel = cmbBoxSys.SelectedItem
        Dim id2 As ElementId = New ElementId(item2.ID)
        If id2 Is Nothing Then
            Return
        End If
        tempPipeSysType = doc.GetElement(id2)
        ' Raise only queues the request, and Revit runs the handler later when it is idle; the
        ' form hides at once so the user can pick in the model.
        _exEvent.Raise()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' 刷新参数
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshParameters()
        ' Repeats the level, length and type lookup of btnDraw_Click but skips the length check
        ' and the Raise; OperationElement calls it after each pick, so edits made in the form
        ' between picks apply to the next riser.
        Dim dbTopEle As Double = 0
        Dim dbBottomEle As Double = 0
        For Each a As LevelInfo In levelInfoList
            If a.Name.Equals(cmbBoxBottom.Text) Then
                dbBottomEle = a.Elevation
                levBottom = TryCast(a.Element, Level)
            End If
            If a.Name.Equals(cmbBoxTop.Text) Then
                dbTopEle = a.Elevation
                levTop = TryCast(a.Element, Level)
            End If
        Next
        tempDis = (dbTopEle - dbBottomEle) * 304.8 + Integer.Parse(txtTop.Text) - Integer.Parse(txtBottom.Text)

        Dim item1 As CmbBoxModel = cmbBoxType.SelectedItem
        Dim id1 As ElementId = New ElementId(item1.ID)
        If id1 Is Nothing Then
            Return
        End If
        tempPipeType = doc.GetElement(id1)

        Dim item2 As CmbBoxModel = cmbBoxSys.SelectedItem
        Dim id2 As ElementId = New ElementId(item2.ID)
        If id2 Is Nothing Then
            Return
        End If
        tempPipeSysType = doc.GetElement(id2)
    End Sub
    Public Sub OperationElement()

        ' Runs first so that an empty or zero width box is set back to the last accepted text
        ' before the width is read in free-point mode.
        WidthCheck()
        Dim sel As Selection = uiDoc.Selection '选择工具
        Dim ptEnd As XYZ
        Dim elem As Element
        Dim pipe As Pipe = Nothing
        Dim selpconnector As Connector = Nothing
        Dim isClick As Boolean = False
        Dim sWidth As String
        Dim en As Reference = Nothing

        ' This transaction only wraps the interactive picks and makes no model change; success and
        ' failure both commit it.
        Using tra As New Transaction(doc)
            tra.Start("pick")
            Try
                ' Stays True only while the picks run (Finally resets it), which lets
                ' cmbBoxWidth_TextChanged cancel a pending pick and restart placement when the
                ' mode changes.
                _isCommandRunning = True
                ' Width list index 0 selects pipe-pick mode: the riser takes the picked pipe's
                ' diameter and reference level and the clicked point's X and Y. Any other entry
                ' places the riser at a free point using the typed width.
                If cmbBoxWidth.SelectedIndex = 0 Then
                    Dim osf As New GDPipeSelectionFilter
                    en = sel.PickObject(ObjectType.Element, osf, "请选择管道")
                    elem = uiDoc.Document.GetElement(en.ElementId)
                    ' The point snaps to end points or nearest points, so the riser's plan
                    ' position is wherever the user clicks on or near the pipe.
                    ptEnd = sel.PickPoint(ObjectSnapTypes.Endpoints Or ObjectSnapTypes.Nearest, "选择端点")
                    levBottom = TryCast(elem, Pipe).ReferenceLevel
                    pipe = TryCast(elem, Pipe)

                    Dim DiameterParam As Parameter = pipe.Parameter(BuiltInParameter.RBS_PIPE_DIAMETER_PARAM)
                    ' Revit keeps the diameter in feet; times 304.8 gives millimetres, e.g.
                    ' 0.328084 ft becomes about 100. It is kept as text so both modes share the
                    ' parsing below.
                    sWidth = (DiameterParam.AsDouble * 304.8).ToString()
                    selpconnector = Comm.ConnectorByXYZByXY(pipe, ptEnd, isClick)
                Else
                    Dim tt = ObjectSnapTypes.Endpoints Or ObjectSnapTypes.Nearest
                    ptEnd = sel.PickPoint(tt, "选择布置位置")
                    sWidth = cmbBoxWidth.Text
                End If

                tra.Commit()
            Catch ex As Exception
                tra.Commit()
                Return
            Finally
                _isCommandRunning = False
            End Try
        End Using

        ' Re-reads levels, offsets and types from the form, and so overwrites the levBottom taken
        ' from a picked pipe with the bottom combo's level.
        RefreshParameters()
        ' Example: tempDis 2948 mm gives a rise of 2948 / 304.8 ≈ 9.672 ft.
        Dim ptRelative = New XYZ(0, 0, tempDis / 304.8)
        ' Z is the bottom level elevation plus the bottom offset in feet; with the level at 0 ft
        ' and an offset of 100 mm, Z ≈ 0.328 ft, so the end point lands at 0.328 + 9.672 = 10 ft.
        Dim ptBegin = New XYZ(ptEnd.X, ptEnd.Y, (levBottom.Elevation) + Integer.Parse(txtBottom.Text) / 304.8)
        Dim ptEndTemp = ptBegin + ptRelative
        Using ts As New Transaction(doc)
            ts.Start("绘制管道")
            Dim pipeV As Pipe = Nothing
            '创建管道
            If (Not tempPipeType Is Nothing) Then
                ' The PipeSegment named by the first rule of the pipe type's segment routing
                ' group; the chosen width is added to it as a size so the type can carry that
                ' diameter.
                Dim oPipeSeg As PipeSegment = doc.GetElement(tempPipeType.RoutingPreferenceManager.GetRule(RoutingPreferenceRuleGroupType.Segments, 0).MEPPartId)
                Dim lstSize As New List(Of MEPSize)
                Dim d = Double.Parse(sWidth)
                ' MEPSize takes the nominal, inner and outer diameters and the size-list and
                ' sizing flags; a width of 100 gives nominal 100, inner 97 and outer 103 mm, each
                ' converted to feet.
                lstSize.Add(New MEPSize(PublicBLL.ConvertMmToFeet(d), PublicBLL.ConvertMmToFeet(d - 3), PublicBLL.ConvertMmToFeet(d + 3), True, True))
                PutMEPSizeIntoSegment(oPipeSeg, lstSize)
                Dim oRPR As RoutingPreferenceRule = tempPipeType.RoutingPreferenceManager.GetRule(RoutingPreferenceRuleGroupType.Segments, 0)
                ' Every primary size criterion of that rule is widened to the smallest and largest
                ' nominal diameters in the segment, which now include the added size; the rule is
                ' then removed and added back at index 0 to store the change.
                For iCriterion As Integer = 0 To oRPR.NumberOfCriteria - 1
                    Dim oCriterion As RoutingCriterionBase = oRPR.GetCriterion(iCriterion)
                    If TypeOf oCriterion Is PrimarySizeCriterion Then
                        Dim oPrimarySizeCriterion As PrimarySizeCriterion = oCriterion
                        Dim maxValue As Double = oPipeSeg.GetSizes().Max(Function(s) s.NominalDiameter)
                        Dim minValue As Double = oPipeSeg.GetSizes().Min(Function(s) s.NominalDiameter)
                        oPrimarySizeCriterion.MaximumSize = maxValue
                        oPrimarySizeCriterion.MinimumSize = minValue

                        oRPR.RemoveCriteron(iCriterion)
                        oRPR.AddCriterion(oCriterion)
                        tempPipeType.RoutingPreferenceManager.RemoveRule(RoutingPreferenceRuleGroupType.Segments, 0)
                        tempPipeType.RoutingPreferenceManager.AddRule(RoutingPreferenceRuleGroupType.Segments, oRPR, 0)
                    End If
                Next

                ' Creates the riser on the bottom level from ptBegin up to ptEndTemp, using the
                ' chosen system and pipe types.
                pipeV = Pipe.Create(doc, tempPipeSysType.Id, tempPipeType.Id, levBottom.Id, ptBegin, ptEndTemp)

                Dim pipeDPara As Parameter = pipeV.Parameter(BuiltInParameter.RBS_PIPE_DIAMETER_PARAM)
                If Not pipeDPara.IsReadOnly Then
                    ' SetValueString reads the text in the document's display units for diameter,
                    ' so the millimetre text gives the intended size only when those units are
                    ' millimetres.
                    pipeDPara.SetValueString(sWidth)
                End If
                ' Committed on its own so the riser stays even if joining it fails; the same
                ' Transaction object is then started again for the joining step.
                ts.Commit()
                Try
                    ts.Start()

                    Dim connectElem As Element = Nothing
                    ' en is Nothing only in free-point mode; there the pipe to join is found by
                    ' geometry rather than by the pick.
                    If IsNothing(en) Then
                        '判断是否有重合的管道是则创建三通
                        Dim UnactiveElems As New List(Of Pipe)
                        ' Every pipe in the document is tested against the new riser's curve, and
                        ' each one reported as Overlap, other than the riser itself, is collected.
                        Dim elemList As IList(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(Autodesk.Revit.DB.Plumbing.Pipe)).ToElements()
                        Dim pipes As New List(Of Pipe)
                        For Each elev As Element In elemList
                            Dim curve1 As Curve = DirectCast(elev.Location, LocationCurve).Curve
                            Dim curve2 As Curve = DirectCast(pipeV.Location, LocationCurve).Curve
                            Dim setcompare As SetComparisonResult = curve1.Intersect(curve2)
                            If setcompare = SetComparisonResult.Overlap AndAlso elev.Id <> pipeV.Id Then
                                UnactiveElems.Add(elev)
                            End If
                        Next
                        ' A join is tried only when exactly one pipe overlaps; with none or
                        ' several, connectElem stays Nothing.
                        If UnactiveElems.Count = 1 Then
                            connectElem = UnactiveElems(0)
                        End If
                    Else
                        connectElem = uiDoc.Document.GetElement(en.ElementId)
                    End If
                    ' With connectElem Nothing, ConnectPipe throws on reading its location, and
                    ' the Catch below rolls back only this second transaction, leaving the riser
                    ' in place without a fitting.
                    Dim isConnect = ConnectPipe(connectElem, pipeV)
                    ts.Commit()
                Catch ex As Exception
                    ' Undoes only the splitting and fittings; the riser was committed earlier.
                    ts.RollBack()
                End Try
            End If
        End Using
        ' Starts the next placement straight away; the loop ends only when a pick throws and the
        ' Catch above returns.
        OperationElement()
    End Sub


    ''' <summary>
    ''' Splits both pipes at their intersection point and joins the pieces: an elbow when both pipes
    ''' end at that point, a tee when only one does, a cross when both pass through it. Returns
    ''' False, with no change, when the curves do not overlap.
    ''' </summary>
    Private Function ConnectPipe(elem1 As Pipe, elem2 As Pipe) As Boolean
        Dim instance As New RaldaZa.AzRevitBase.Common.PipeConnectionCommon(doc)
        Dim pipe1 As Pipe = elem1
        Dim pipe2 As Pipe = elem2
        Dim curve1 As Curve = DirectCast(pipe1.Location, LocationCurve).Curve
        Dim curve2 As Curve = DirectCast(pipe2.Location, LocationCurve).Curve
        '判断是否相交
        Dim setcompare As SetComparisonResult = curve1.Intersect(curve2)

        ' Only the Overlap result goes on; any other result means there is no shared point to
        ' split at.
        If setcompare <> SetComparisonResult.Overlap Then
            Return False
        End If
        '获取交点
        Dim array As IntersectionResultArray = New IntersectionResultArray
        ' Only the first intersection point is used as the joint, dp.
        curve1.Intersect(curve2, array)
        Dim dp As XYZ = array(0).XYZPoint
        ' For each pipe, the piece "1" runs from its start to dp and the piece "11" or "21" from
        ' dp to its end; a piece stays Nothing when the end lies within 0.0032808398950131233 ft
        ' (1 mm) of dp.
        Dim ept1 As XYZ = curve1.GetEndPoint(0)
        Dim ept11 As XYZ = curve1.GetEndPoint(1)
        Dim ept2 As XYZ = curve2.GetEndPoint(0)
        Dim ept21 As XYZ = curve2.GetEndPoint(1)
        Dim pcurve1 As Line = Nothing
        Dim pcurve11 As Line = Nothing
        Dim pcurve2 As Line = Nothing
        Dim pcurve21 As Line = Nothing
        If ept1.DistanceTo(dp) > 0.0032808398950131233 Then
            pcurve1 = Line.CreateBound(ept1, dp)
        End If
        If ept11.DistanceTo(dp) > 0.0032808398950131233 Then
            pcurve11 = Line.CreateBound(dp, ept11)
        End If
        If ept2.DistanceTo(dp) > 0.0032808398950131233 Then
            pcurve2 = Line.CreateBound(ept2, dp)
        End If
        If ept21.DistanceTo(dp) > 0.0032808398950131233 Then
            pcurve21 = Line.CreateBound(dp, ept21)
        End If
        '从相交点将线段断开
        '判断线段是否相交，删除不相交的线段
        If pcurve1 Is Nothing Then
            If pcurve2 Is Nothing Then
                DirectCast(pipe1.Location, LocationCurve).Curve = pcurve11
                DirectCast(pipe2.Location, LocationCurve).Curve = pcurve21
                Dim connector1 As Connector = Comm.ConnectorByXYZ(pipe1, dp, False)
                Dim connector2 As Connector = Comm.ConnectorByXYZ(pipe2, dp, False)

                ' Both pipes end at dp, so two connectors there are joined by an elbow.
                doc.Create.NewElbowFitting(connector1, connector2)
                Return True
            Else
                If pcurve21 Is Nothing Then
                    DirectCast(pipe1.Location, LocationCurve).Curve = pcurve11
                    DirectCast(pipe2.Location, LocationCurve).Curve = pcurve2
                    Dim connector1 As Connector = Comm.ConnectorByXYZ(pipe1, dp, False)
                    Dim connector2 As Connector = Comm.ConnectorByXYZ(pipe2, dp, False)

                    doc.Create.NewElbowFitting(connector1, connector2)
                    Return True
                Else
                    DirectCast(pipe1.Location, LocationCurve).Curve = pcurve11
                    DirectCast(pipe2.Location, LocationCurve).Curve = pcurve2
                    ' pipe2 passes through dp: a zero-offset copy of pipe2 takes the dp-to-end
                    ' piece, and the tee uses the two pipe2 halves as its run (the first two
                    ' connectors) and pipe1 as the branch.
                    Dim cpId As Element = doc.GetElement((ElementTransformUtils.CopyElement(doc, pipe2.Id, New XYZ(0, 0, 0))).ElementAt(0))
                    DirectCast(cpId.Location, LocationCurve).Curve = pcurve21
                    Dim connector1 As Connector = Comm.ConnectorByXYZ(pipe1, dp, False)
                    Dim connector2 As Connector = Comm.ConnectorByXYZ(pipe2, dp, False)
                    Dim connector21 As Connector = Comm.ConnectorByXYZ(cpId, dp, False)

                    doc.Create.NewTeeFitting(connector2, connector21, connector1)
                    Return True
                End If
            End If
        Else

            ' Here pipe1 starts away from dp; when it also ends at dp it keeps only its
            ' start-to-dp piece.
            If pcurve11 Is Nothing Then
                If pcurve2 Is Nothing Then
                    DirectCast(pipe1.Location, LocationCurve).Curve = pcurve1
                    DirectCast(pipe2.Location, LocationCurve).Curve = pcurve21
                    Dim connector1 As Connector = Comm.ConnectorByXYZ(pipe1, dp, False)
                    Dim connector2 As Connector = Comm.ConnectorByXYZ(pipe2, dp, False)

                    doc.Create.NewElbowFitting(connector1, connector2)
                    Return True
                Else
                    If pcurve21 Is Nothing Then
                        DirectCast(pipe1.Location, LocationCurve).Curve = pcurve1
                        DirectCast(pipe2.Location, LocationCurve).Curve = pcurve2
                        Dim connector1 As Connector = Comm.ConnectorByXYZ(pipe1, dp, False)
                        Dim connector2 As Connector = Comm.ConnectorByXYZ(pipe2, dp, False)

                        doc.Create.NewElbowFitting(connector1, connector2)
                        Return True
                    Else
                        ' As at the first tee case, the copy of pipe2 takes its second half so
                        ' that pipe2's halves form the tee run.
                        Dim cpId As Element = doc.GetElement((ElementTransformUtils.CopyElement(doc, pipe2.Id, New XYZ(0, 0, 0))).ElementAt(0))
                        DirectCast(pipe1.Location, LocationCurve).Curve = pcurve1
                        DirectCast(cpId.Location, LocationCurve).Curve = pcurve21
                        DirectCast(pipe2.Location, LocationCurve).Curve = pcurve2
                        Dim connector1 As Connector = Comm.ConnectorByXYZ(pipe1, dp, False)
                        Dim connector2 As Connector = Comm.ConnectorByXYZ(pipe2, dp, False)
                        Dim connector21 As Connector = Comm.ConnectorByXYZ(cpId, dp, False)

                        doc.Create.NewTeeFitting(connector2, connector21, connector1)
                        Return True
                    End If
                End If
            Else
                ' pipe1 passes through dp. Example: pipe1 from x = 0 to x = 10 ft and the riser
                ' starting at x = 5 ft; pipe1 becomes 0–5, its copy 5–10, and the tee runs along
                ' pipe1 with the riser as the branch.
                If pcurve2 Is Nothing Then
                    Dim cpId As Element = doc.GetElement((ElementTransformUtils.CopyElement(doc, pipe1.Id, New XYZ(0, 0, 0))).ElementAt(0))
                    DirectCast(pipe1.Location, LocationCurve).Curve = pcurve1
                    DirectCast(cpId.Location, LocationCurve).Curve = pcurve11
                    DirectCast(pipe2.Location, LocationCurve).Curve = pcurve21
                    Dim connector1 As Connector = Comm.ConnectorByXYZ(pipe1, dp, False)
                    Dim connector2 As Connector = Comm.ConnectorByXYZ(pipe2, dp, False)
                    Dim connector11 As Connector = Comm.ConnectorByXYZ(cpId, dp, False)

                    doc.Create.NewTeeFitting(connector1, connector11, connector2)
                    Return True
                ElseIf pcurve21 Is Nothing Then
                    Dim cpId As Element = doc.GetElement((ElementTransformUtils.CopyElement(doc, pipe1.Id, New XYZ(0, 0, 0))).ElementAt(0))
                    DirectCast(pipe1.Location, LocationCurve).Curve = pcurve1
                    DirectCast(cpId.Location, LocationCurve).Curve = pcurve11
                    DirectCast(pipe2.Location, LocationCurve).Curve = pcurve2
                    Dim connector1 As Connector = Comm.ConnectorByXYZ(pipe1, dp, False)
                    Dim connector2 As Connector = Comm.ConnectorByXYZ(pipe2, dp, False)
                    Dim connector11 As Connector = Comm.ConnectorByXYZ(cpId, dp, False)

                    doc.Create.NewTeeFitting(connector1, connector11, connector2)
                    Return True
                Else
                    ' Both pipes pass through dp, so each is copied, split in two, and the four
                    ' halves meet in a cross.
                    Dim cp1Id As Element = doc.GetElement((ElementTransformUtils.CopyElement(doc, pipe1.Id, New XYZ(0, 0, 0))).ElementAt(0))
                    Dim cp2Id As Element = doc.GetElement((ElementTransformUtils.CopyElement(doc, pipe2.Id, New XYZ(0, 0, 0))).ElementAt(0))
                    DirectCast(pipe1.Location, LocationCurve).Curve = pcurve1
                    DirectCast(cp1Id.Location, LocationCurve).Curve = pcurve11
                    DirectCast(pipe2.Location, LocationCurve).Curve = pcurve2
                    DirectCast(cp2Id.Location, LocationCurve).Curve = pcurve21
                    Dim connector1 As Connector = Comm.ConnectorByXYZ(pipe1, dp, False)
                    Dim connector2 As Connector = Comm.ConnectorByXYZ(pipe2, dp, False)
                    Dim connector11 As Connector = Comm.ConnectorByXYZ(cp1Id, dp, False)
                    Dim connector21 As Connector = Comm.ConnectorByXYZ(cp2Id, dp, False)

                    doc.Create.NewCrossFitting(connector1, connector2, connector11, connector21)
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' 判断和连接管道是否共线、且有一段共线的情况
    ''' </summary>
    ''' <param name="pipe1">第一段管段</param>
    ''' <param name="pipe2">第二段管段</param>
    ''' <param name="incertPt">放置的位置点（一定是上面的点）</param>
    ''' <param name="isDeleltePipe2"></param>
    ''' <returns></returns>
    Private Function ConnectCollinearPipe(pipe1 As MEPCurve, pipe2 As MEPCurve, incertPt As XYZ, ByRef isDeleltePipe2 As Boolean) As Object
        ' Trims two collinear pipes to the midpoint of their nearest ends and asks for a
        ' transition fitting there. When none comes back and the diameters match, pipe1 is
        ' stretched over both far ends and pipe2 is deleted, which is reported through
        ' isDeleltePipe2; the Boolean result comes back boxed as Object.
        Dim pipe1Ps As XYZ = DirectCast(pipe1.Location, LocationCurve).Curve.GetEndPoint(0)
        ' Copies of pipe1's original ends, kept for comparing against after pipe1's curve is
        ' replaced below.
        Dim pipe1P0 As New XYZ(pipe1Ps.X, pipe1Ps.Y, pipe1Ps.Z)
        Dim pipe1Pe As XYZ = DirectCast(pipe1.Location, LocationCurve).Curve.GetEndPoint(1)
        Dim pipe1P1 As New XYZ(pipe1Pe.X, pipe1Pe.Y, pipe1Pe.Z)
        Dim pipe2Ps As XYZ = DirectCast(pipe2.Location, LocationCurve).Curve.GetEndPoint(0)
        Dim pipe2Pe As XYZ = DirectCast(pipe2.Location, LocationCurve).Curve.GetEndPoint(1)
        Dim pipe1NearPt As XYZ '较近的一段管段的较近一个点
        Dim pipe1FarPt As XYZ
        Dim isPipe1nesrStart As Boolean
        ' pipe1's end nearer to pipe2's start is its near end; the strict comparison sends a tie
        ' to pipe1's end point.
        If pipe1Ps.DistanceTo(pipe2Ps) < pipe1Pe.DistanceTo(pipe2Ps) Then
            isPipe1nesrStart = True
            pipe1NearPt = pipe1Ps
            pipe1FarPt = pipe1Pe
        Else
            pipe1NearPt = pipe1Pe
            pipe1FarPt = pipe1Ps
        End If
        Dim pipe2NearPt As XYZ
        Dim pipe2FarPt As XYZ
        Dim isPipe2nesrStart As Boolean
        ' pipe2's near end is chosen against pipe1's start point, not against pipe1's chosen near
        ' end.
        If pipe2Ps.DistanceTo(pipe1Ps) < pipe2Pe.DistanceTo(pipe1Ps) Then
            isPipe2nesrStart = True
            pipe2NearPt = pipe2Ps
            pipe2FarPt = pipe2Pe
        Else
            pipe2NearPt = pipe2Pe
            pipe2FarPt = pipe2Ps
        End If

        ' Example: near ends at (0,0,0) and (0,0,2) give a joint at (0,0,1), and both pipes are
        ' trimmed or stretched to it.
        Dim middlePt As New XYZ(0.5 * (pipe1NearPt.X + pipe2NearPt.X), 0.5 * (pipe1NearPt.Y + pipe2NearPt.Y), 0.5 * (pipe1NearPt.Z + pipe2NearPt.Z))

        If isPipe1nesrStart Then
            DirectCast(pipe1.Location, LocationCurve).Curve = Line.CreateBound(middlePt, pipe1Pe)
        Else
            DirectCast(pipe1.Location, LocationCurve).Curve = Line.CreateBound(pipe1Ps, middlePt)
        End If

        If isPipe2nesrStart Then
            DirectCast(pipe2.Location, LocationCurve).Curve = Line.CreateBound(middlePt, pipe2Pe)
        Else
            DirectCast(pipe2.Location, LocationCurve).Curve = Line.CreateBound(pipe2Ps, middlePt)
        End If

        Dim extraConnector1 As Connector = PointLineClass.GetMEPCurveConnectorByCloseXYZ(pipe1, middlePt, False)
        Dim extraConnector2 As Connector = PointLineClass.GetMEPCurveConnectorByCloseXYZ(pipe2, middlePt, False)
        ' The connectors nearest the midpoint on each pipe are joined by a transition fitting.
        Dim newFittingElbow As FamilyInstance = doc.Create.NewTransitionFitting(extraConnector1, extraConnector2)
        Dim isCreatedFitting As Boolean = False
        If newFittingElbow Is Nothing Then
            If pipe1.Diameter = pipe2.Diameter Then

                ' The merged line keeps pipe1's direction: when pipe1's far point was its start,
                ' the line runs from it to pipe2's far point, otherwise the reverse. The exact
                ' zero test holds because pipe1FarPt is one of the two points these copies were
                ' taken from.
                If pipe1P0.DistanceTo(pipe1FarPt) = 0 Then
                    DirectCast(pipe1.Location, LocationCurve).Curve = Line.CreateBound(pipe1FarPt, pipe2FarPt)
                ElseIf pipe1P1.DistanceTo(pipe1FarPt) = 0 Then
                    DirectCast(pipe1.Location, LocationCurve).Curve = Line.CreateBound(pipe2FarPt, pipe1FarPt)
                Else
                    If pipe1P0.DistanceTo(pipe1FarPt) < pipe1P0.DistanceTo(pipe2FarPt) Then
                        DirectCast(pipe1.Location, LocationCurve).Curve = Line.CreateBound(pipe1FarPt, pipe2FarPt)
                    Else
                        DirectCast(pipe1.Location, LocationCurve).Curve = Line.CreateBound(pipe2FarPt, pipe1FarPt)
                    End If
                End If
                ' pipe2 is deleted, so the caller must not use it after this returns with
                ' isDeleltePipe2 True.
                doc.Delete(pipe2.Id)
                isCreatedFitting = True
                isDeleltePipe2 = True
            End If
        Else
            isCreatedFitting = True
            isDeleltePipe2 = False
        End If

        Return isCreatedFitting
    End Function

    ''' <summary>
    ''' 创建三通
    ''' </summary>
    ''' <param name="pipe1">管段1</param>
    ''' <param name="pipe2">管段2</param>
    ''' <param name="incertPt">放置的位置点</param>
    ''' <returns></returns>
    Private Function CreateTeeFitting(pipe1 As Pipe, pipe2 As Pipe, incertPt As XYZ) As Boolean
        ' Cuts pipe2 at incertPt and then joins it to pipe1: an elbow when incertPt lies within
        ' 0.2 ft of one of pipe1's ends, a tee through MEPCurveTee when it lies inside pipe1, and
        ' False when pipe1 is too short for either.
        Dim oCurve1 As Curve = DirectCast(pipe1.Location, LocationCurve).Curve
        Dim oCurve2 As Curve = DirectCast(pipe2.Location, LocationCurve).Curve

        Dim newLine2 As Line
        ' The end of pipe2 nearer incertPt is replaced by incertPt and the farther end kept.
        If oCurve2.GetEndPoint(0).DistanceTo(incertPt) < oCurve2.GetEndPoint(1).DistanceTo(incertPt) Then
            '构造出新线段 近的点到放置点的线段
            newLine2 = Line.CreateBound(incertPt, oCurve2.GetEndPoint(1))
        Else
            newLine2 = Line.CreateBound(oCurve2.GetEndPoint(0), incertPt)
        End If

        '改变管段2为新线段
        DirectCast(pipe2.Location, LocationCurve).Curve = newLine2

        Dim dis11 As Double = (oCurve1.GetEndPoint(0)).DistanceTo(incertPt)
        Dim dis12 As Double = incertPt.DistanceTo(oCurve1.GetEndPoint(1))

        Dim newLine11, newLine12 As Line
        Dim pipeConnectionClass As New RaldaZa.AzRevitBase.Common.PipeConnectionCommon(doc)
        ' 0.2 is in feet, about 61 mm; a shorter start piece is treated as no piece.
        If dis11 < 0.2 Then
            newLine11 = Nothing
        Else '生成新的线段
            newLine11 = Line.CreateBound(oCurve1.GetEndPoint(0), incertPt)
        End If
        ' Both pieces short means pipe1 is under about 0.4 ft, and nothing more is done, although
        ' pipe2 has already been trimmed.
        If dis12 < 0.2 Then
            If newLine11 Is Nothing Then
                Return False
            Else
                ' incertPt is near pipe1's end, so pipe1 is left as it is and joined with an
                ' elbow.
                Return pipeConnectionClass.MEPCurveElbow(pipe1, pipe2)

            End If
        Else
            If newLine11 Is Nothing Then
                ' incertPt is near pipe1's start, so pipe1 is shortened to run from incertPt and
                ' is joined with an elbow.
                newLine12 = Line.CreateBound(incertPt, oCurve1.GetEndPoint(1))
                DirectCast(pipe1.Location, LocationCurve).Curve = newLine12 '设置管道pipe1 为新长度
                Return pipeConnectionClass.MEPCurveElbow(pipe1, pipe2)

            Else
                ' Example: pipe1 from (0,0,0) to (10,0,0) with incertPt at (4,0,0) gives dis11 = 4
                ' and dis12 = 6; pipe1 becomes 0–4, a zero-offset copy becomes 4–10, and the two
                ' meet pipe2 in a tee.
                newLine12 = Line.CreateBound(incertPt, oCurve1.GetEndPoint(1))
                Dim newPipeId As Pipe = doc.GetElement((ElementTransformUtils.CopyElement(doc, pipe1.Id, New XYZ(0, 0, 0))).ElementAt(0))
                DirectCast(newPipeId.Location, LocationCurve).Curve = newLine12 '设置新生成管道pipeNew 为新长度

                DirectCast(pipe1.Location, LocationCurve).Curve = newLine11 '设置管道pipe1 为新长度
                Return MEPCurveTee(pipe1, newPipeId, pipe2)
            End If
        End If
    End Function

    ''' <summary>
    ''' 连接三条共面的MEPCurve
    ''' </summary>
    ''' <param name="mepCur1">MEPCurve1</param>
    ''' <param name="mepCur2">MEPCurve2</param>
    ''' <param name="mepCur3">MEPCurve3</param>
    ''' <returns>连接成功返回True，失败返回False</returns>
    ''' <remarks>添加时间：2017年8月9日；最后修改时间：2017年8月10日</remarks>
    Public Function MEPCurveTee(ByVal mepCur1 As Autodesk.Revit.DB.MEPCurve, ByVal mepCur2 As Autodesk.Revit.DB.MEPCurve, ByVal mepCur3 As Autodesk.Revit.DB.MEPCurve) As Boolean

        'resultMsg--调用结果
        Dim resultMsg As RaldaZa.AzRevitBase.Info.ResultMessage = RaldaZa.AzRevitBase.Info.ResultMessage.未知错误

        '标记创建管件时是否未发生异常
        Dim isAngleParameter As Boolean = True

        '标记qTopIsConnected--对应从开始遍历的时候该管线是否已经连接
        Dim qTopIsConnected As Boolean = False
        Dim hTopIsConnected As Boolean = False
        Dim tTopIsConnected As Boolean = False

        Dim qMinPt As XYZ = Nothing '主线Q端离中间线最近的点
        Dim hMinPt As XYZ = Nothing '主线H端离中间线最近的点
        Dim tMinPt As XYZ = Nothing '主线T端离中间线最近的点
        Dim tConPt As XYZ = Nothing
        Dim hConPt As XYZ = Nothing
        Dim tNearPt As XYZ = Nothing

        Dim qConnector As Connector = Nothing '元素的连接件--主线Q端
        Dim hConnector As Connector = Nothing '元素的连接件--主线H端
        Dim tConnector As Connector = Nothing '元素的连接件--主支管

        Dim qLine As Line = Nothing '主线从Q-H的线
        Dim hLine As Line = Nothing '主线从H-Q的线
        Dim tLine As Line = Nothing '主线从T

        Dim qMEPCur As MEPCurve = Nothing '主线qMEPCurve
        Dim hMEPCur As MEPCurve = Nothing '主线hMEPCurve
        Dim tMEPCur As MEPCurve = Nothing '主支管tMEPCurve
        Dim vTemMEPCur As MEPCurve = Nothing '构造的虚拟线MEPCurve

        Dim paramDic As New List(Of MEPCurveParameter) '参数值列表
        'tMEPCurList --按照主线qMEPCurve、hMEPCurve,其他管段的顺序存入的数组
        Dim tMEPCurList As New List(Of MEPCurve)
        Dim angleValue As Double = 0
        ' The first collinear pair, tested in the order 1–2, 1–3, 2–3, becomes the run (q and h)
        ' and the remaining curve the branch t. If no pair is collinear, False is returned before
        ' any change.
        Dim qLine1 As Line = RaldaZa.AzRevitBase.Common.PointLineClass.ToLineByMEPCurve(mepCur1)
        Dim qLine2 As Line = RaldaZa.AzRevitBase.Common.PointLineClass.ToLineByMEPCurve(mepCur2)
        Dim qLine3 As Line = RaldaZa.AzRevitBase.Common.PointLineClass.ToLineByMEPCurve(mepCur3)

        If PointLineClass.IsLineCollinear(CType(qLine1, Curve), CType(qLine2, Curve), 1.745329, 0.01) Then
            ' Of the pair, the curve with the larger GetLineRecentlyPtAngle result against the
            ' branch becomes q.
            If PointLineClass.GetLineRecentlyPtAngle(CType(qLine2, Curve), CType(qLine3, Curve)) > PointLineClass.GetLineRecentlyPtAngle(CType(qLine1, Curve), CType(qLine3, Curve)) Then
                qMEPCur = mepCur2
                hMEPCur = mepCur1
            Else : qMEPCur = mepCur1
                hMEPCur = mepCur2
            End If
            tMEPCur = mepCur3
        ElseIf PointLineClass.IsLineCollinear(CType(qLine1, Curve), CType(qLine3, Curve), 1.745329, 0.01) Then
            If PointLineClass.GetLineRecentlyPtAngle(CType(qLine3, Curve), CType(qLine2, Curve)) > PointLineClass.GetLineRecentlyPtAngle(CType(qLine1, Curve), CType(qLine2, Curve)) Then
                qMEPCur = mepCur3
                hMEPCur = mepCur1
            Else : qMEPCur = mepCur1
                hMEPCur = mepCur3
            End If
            tMEPCur = mepCur2
        ElseIf PointLineClass.IsLineCollinear(CType(qLine2, Curve), CType(qLine3, Curve), 1.745329, 0.01) Then
            If PointLineClass.GetLineRecentlyPtAngle(CType(qLine3, Curve), CType(qLine1, Curve)) > PointLineClass.GetLineRecentlyPtAngle(CType(qLine2, Curve), CType(qLine1, Curve)) Then
                qMEPCur = mepCur3
                hMEPCur = mepCur2
            Else : qMEPCur = mepCur2
                hMEPCur = mepCur3
            End If
            tMEPCur = mepCur1
        Else
            resultMsg = RaldaZa.AzRevitBase.Info.ResultMessage.不共线管线
            MEPCurveTee = False
            GoTo lb_GetReturnVal
        End If
        '对qLine 、hLine、 tLine在Revit中赋值
        qLine = RaldaZa.AzRevitBase.Common.PointLineClass.ToLineByMEPCurve(qMEPCur)
        hLine = RaldaZa.AzRevitBase.Common.PointLineClass.ToLineByMEPCurve(hMEPCur)
        tLine = RaldaZa.AzRevitBase.Common.PointLineClass.ToLineByMEPCurve(tMEPCur)
        ' The list order q, h, t is also the order of paramDic, which MEPCurveRollBackInfo uses to
        ' put the sizes back.
        tMEPCurList.Add(qMEPCur)
        tMEPCurList.Add(hMEPCur)
        tMEPCurList.Add(tMEPCur)

        '构造List<MEPCurveParameter>对象
        Dim lstNameO As New List(Of String)
        '主管道：理论上只有水管管径一个参数。
        If TypeOf (qMEPCur) Is Pipe Then
            lstNameO.Add("直径")
        ElseIf TypeOf (qMEPCur) Is Duct Then
            '判断是否为圆形风管
            If RaldaZa.AzRevitBase.Common.ElementCommon.GetElementSectionShape(doc, qMEPCur) = "圆形" Then
                lstNameO.Add("直径")
            Else : lstNameO.Add("宽度")
                lstNameO.Add("高度")
            End If
        ElseIf TypeOf (qMEPCur) Is CableTray Then
            lstNameO.Add("宽度")
            lstNameO.Add("高度")
        ElseIf TypeOf (qMEPCur) Is Conduit Then
            lstNameO.Add("直径(公称尺寸)")
        End If
        'Q 端MEPCurveParameter
        Dim qMepCurvePara As MEPCurveParameter = Nothing '管线参数对象
        Dim para As Parameter = Nothing

        Dim lineV As XYZ '连接件对应的点

        Dim teeEle As Element

        '遍历MEPCurveParameter参数
        For Each tMEP As MEPCurve In tMEPCurList
            qMepCurvePara = New MEPCurveParameter
            qMepCurvePara.ElemId = tMEP.Id
            For Each sName As String In lstNameO
                para = tMEP.LookupParameter(sName)
                If para Is Nothing Then Continue For
                qMepCurvePara.ParamDic.Add(sName, para.AsDouble)
            Next
            paramDic.Add(qMepCurvePara)
        Next
        Dim maxParamValue As Double = 0
        ' Except for ducts, each size parameter on all three curves is set to the largest value
        ' among them; e.g. diameters of 100, 80 and 50 mm all become 100 mm until
        ' MEPCurveRollBackInfo puts them back.
        If qMEPCur.Category.Id.IntegerValue <> BuiltInCategory.OST_DuctCurves Then
            '再一次遍历MEPCurveParameter参数，统一为最大值
            For Each tMEP As MEPCurve In tMEPCurList
                For Each sName As String In lstNameO
                    paramDic.Where(Function(p) p.ParamDic.Keys.Contains(sName)).ToList.ForEach(Sub(p)
                                                                                                   If p.ParamDic(sName) > maxParamValue Then
                                                                                                       maxParamValue = p.ParamDic(sName)
                                                                                                   End If
                                                                                               End Sub)
                    para = tMEP.LookupParameter(sName)
                    If para Is Nothing Then
                        Continue For
                    End If
                    para.Set(maxParamValue)
                    ' Reset so that the next name's maximum is worked out from its own values
                    ' only.
                    maxParamValue = 0
                Next
            Next
        End If
        '在MEPCURVE 中连接元素
        Try
            '找最近点
            PointLineClass.LineNearbyPt(tLine, qLine, False, qMinPt, tConPt)

            '创建 qConnector 
            qConnector = PointLineClass.GetMEPCurveConnectorByXYZ(qMEPCur, qMinPt, qTopIsConnected)

            '创建 hConnector 
            PointLineClass.LineNearbyPt(tLine, hLine, False, hMinPt)
            hConnector = PointLineClass.GetMEPCurveConnectorByXYZ(hMEPCur, hMinPt, hTopIsConnected)

        Catch ex As Exception
            MEPCurveTee = False
            GoTo lb_GetReturnVal
        End Try

        '构造虚拟线或者构造直线
        lineV = Nothing
        ' A branch that is not perpendicular to the run is stood in for by a temporary copy from
        ' CreateVirtualMEPCurve, which also returns the angle used to set the tee below; a
        ' perpendicular branch connects directly and leaves angleValue at 0.
        If PointLineClass.IsLineVertical(CType(qLine, Curve), CType(tLine, Curve), 0.01) = False Then

            '不垂直时，构造虚拟线vTemMEPCur
            vTemMEPCur = CreateVirtualMEPCurve(qMEPCur, tMEPCur, angleValue, lineV)
            '找连接件--创建tConnector 
            tConnector = PointLineClass.GetMEPCurveConnectorByXYZ(vTemMEPCur, lineV, tTopIsConnected)

        Else
            '垂直时，则构造直线
            Dim tMEPLine As Line = PointLineClass.ToLineByMEPCurve(tMEPCur)
            PointLineClass.LineNearbyPt(qLine, tMEPLine, False, tMinPt, tNearPt)
            tConnector = PointLineClass.GetMEPCurveConnectorByXYZ(tMEPCur, tMinPt, tTopIsConnected)

        End If

        '创建teeEle 并且将isAngleParameter赋值
        teeEle = Nothing
        Try
            ' Only the three Revit exception types below are caught and turned into a failure
            ' result; any other exception leaves the method.
            teeEle = doc.Create.NewTeeFitting(qConnector, hConnector, tConnector)
        Catch ex As Autodesk.Revit.Exceptions.ArgumentNullException
            resultMsg = RaldaZa.AzRevitBase.Info.ResultMessage.创建部件失败
            isAngleParameter = False
        Catch ex As Autodesk.Revit.Exceptions.ArgumentException
            resultMsg = RaldaZa.AzRevitBase.Info.ResultMessage.指定了无效参数
            isAngleParameter = False
        Catch ex As Autodesk.Revit.Exceptions.InvalidOperationException
            resultMsg = RaldaZa.AzRevitBase.Info.ResultMessage.连接失败
            isAngleParameter = False
        End Try

        ' Both failure paths delete the temporary curve, restore the recorded sizes and return
        ' False; they differ only in the result message.
        If teeEle Is Nothing AndAlso isAngleParameter = False Then
            MEPCurveRollBackInfo(tMEPCurList, paramDic, lstNameO, vTemMEPCur)
            MEPCurveTee = False
            GoTo lb_GetReturnVal
        ElseIf teeEle Is Nothing AndAlso isAngleParameter = True Then
            MEPCurveRollBackInfo(tMEPCurList, paramDic, lstNameO, vTemMEPCur)
            resultMsg = RaldaZa.AzRevitBase.Info.ResultMessage.连接失败
            MEPCurveTee = False
            GoTo lb_GetReturnVal
        End If

        ' A non-zero angle means the tee was placed against the temporary curve and must be bent
        ' to meet the real branch.
        If angleValue <> 0 Then

            '————————————此处修改的角度参数
            '1.修改合适的值 获取修改的值
            '2 修改角度参数
            '删除当前的虚拟管道
            '将连接件断开后重新连接

            Dim teeConList As List(Of Connector) = RaldaZa.AzRevitBase.Common.ElementCommon.GetElementsConnectorBunsenList(teeEle)
            ' Each tee connector joined to the run's q or h connector is recorded so that the
            ' pairs can be disconnected and joined again around the angle change.
            Dim tmplist As New List(Of Connector) From {qConnector, hConnector}

            Dim conList As New List(Of ContrastConnectorInfo)
            For Each con1 As Connector In teeConList
                For Each con2 As Connector In tmplist
                    If con1.IsConnectedTo(con2) Then
                        Dim info As New ContrastConnectorInfo
                        info.OriginalConnector = con1
                        info.ContrastConnector = con2
                        conList.Add(info)
                    End If
                Next

            Next
            ' The temporary curve is removed before the tee's connector list is read and before
            ' the angle is set.
            If vTemMEPCur IsNot Nothing AndAlso vTemMEPCur.IsValidObject Then
                doc.Delete(vTemMEPCur.Id)
            End If
            Dim connector As Connector = RaldaZa.AzRevitBase.Common.ElementCommon.GetElementsNoConnector(teeEle)(0)
            For Each c As ContrastConnectorInfo In conList
                ' The run connectors are disconnected before the angle parameter is written and
                ' reconnected right after.
                c.OriginalConnector.DisconnectFrom(c.ContrastConnector)
            Next

            Try
                Dim angPara As Parameter = teeEle.LookupParameter("角度")
                If angPara Is Nothing Then
                    doc.Delete(teeEle.Id)
                    MEPCurveRollBackInfo(tMEPCurList, paramDic, lstNameO, vTemMEPCur)
                    resultMsg = RaldaZa.AzRevitBase.Info.ResultMessage.构件没有角度参数
                    MEPCurveTee = False
                    GoTo lb_GetReturnVal
                End If
                ' The angle from CreateVirtualMEPCurve is tried first; if the tee's free connector
                ' then does not lie on the branch line, the supplement π minus that angle is used
                ' instead.
                angPara.Set(angleValue)

                Dim oPOrigin As XYZ = RaldaZa.AzRevitBase.Common.PointLineClass.GetCurveExtendIntersectionPoint(CType(qLine, Curve), CType(tLine, Curve))
                Dim tempLine As Line = Line.CreateBound(oPOrigin, connector.Origin)


                '判断连接件理论上是否落在线上
                '若不共线，则角度参数取其补角
                If Not PointLineClass.IsLineCollinearNoIntersection(CType(tempLine, Curve), CType(tLine, Curve), False) Then
                    angPara.Set(Math.PI - angleValue)
                End If

                ' The recorded pairs are joined again, then the branch's connector nearest the run
                ' is joined to the tee's free connector.
                For Each c As ContrastConnectorInfo In conList
                    c.OriginalConnector.ConnectTo(c.ContrastConnector)
                Next

                Dim tMEPLine As Line = PointLineClass.ToLineByMEPCurve(tMEPCur)
                PointLineClass.LineNearbyPt(qLine, tMEPLine, False, tMinPt, tNearPt)
                Dim tConnector1 As Connector = PointLineClass.GetMEPCurveConnectorByXYZ(tMEPCur, tMinPt, tTopIsConnected)
                tConnector1.ConnectTo(connector)
            Catch ex As Exception
                '错误记录
                If teeEle IsNot Nothing AndAlso teeEle.IsValidObject Then
                    doc.Delete(teeEle.Id)
                End If
                MEPCurveRollBackInfo(tMEPCurList, paramDic, lstNameO, vTemMEPCur)
                resultMsg = RaldaZa.AzRevitBase.Info.ResultMessage.创建部件失败
                MEPCurveTee = False
                GoTo lb_GetReturnVal
            End Try
        End If
        ' Sizes are restored on success as well, so the tee is placed at the largest size while
        ' every curve returns to its recorded values.
        MEPCurveRollBackInfo(tMEPCurList, paramDic, lstNameO, vTemMEPCur)
        resultMsg = RaldaZa.AzRevitBase.Info.ResultMessage.操作成功
        Return True
lb_GetReturnVal:
    End Function


    Private Sub MEPCurveRollBackInfo(ByVal mepCurList As List(Of MEPCurve), ByVal empCurParaList As List(Of MEPCurveParameter), ByVal paraNameList As List(Of String), ByVal delElem As Element)
        ' The temporary curve goes first, and only if it is still valid, since the angle branch
        ' may already have deleted it.
        If (Not delElem Is Nothing) AndAlso delElem.IsValidObject Then
            doc.Delete(delElem.Id)
        End If
        Dim mepCurPara As MEPCurveParameter = Nothing '管线参数对象
        Dim para As Parameter = Nothing '单个参数与参数值
        Dim angleValue As Double = 0 '参数值
        ' For each curve and name, the value recorded in MEPCurveTee is written back; a curve with
        ' no record or no such parameter is skipped, and angleValue here holds a size, not an
        ' angle.
        For Each tMEP As MEPCurve In mepCurList
            '遍历MEPCURVE 的参数
            For Each sName As String In paraNameList
                '从MEPCurvePara 列表中拿到元素的MEPCurveParameter 对象
                mepCurPara = empCurParaList.Where(Function(p) p.ElemId = tMEP.Id).FirstOrDefault
                If mepCurPara Is Nothing Then
                    Continue For
                End If

                para = tMEP.LookupParameter(sName)
                If para Is Nothing Then
                    Continue For
                End If

                angleValue = mepCurPara.ParamDic(sName)
                para.Set(angleValue)
            Next
        Next
    End Sub

    ''' <summary>
    ''' 创建一根虚拟线
    ''' </summary>
    ''' <param name="mepCur1"> 连接件所在的线元素</param>
    ''' <param name="mepCur2">对面管段的元素</param>
    ''' <param name="angValue">返回最大角度参数</param>
    ''' <param name="zjPt">连接件对应的点</param>
    ''' <returns>创建的虚拟管段</returns>
    ''' <remarks>添加时间：2017年8月9日；最后修改时间：2017年8月11日</remarks>
    Private Function CreateVirtualMEPCurve(ByVal mepCur1 As MEPCurve, ByVal mepCur2 As MEPCurve, ByRef angValue As Double, ByRef zjPt As XYZ) As MEPCurve

        Dim nearMinPt As XYZ = Nothing '主线Q端离中间线最近的点
        Dim nearMaxPt As XYZ = Nothing '主线H端离中间线最近的点
        Dim minPt As XYZ = Nothing '中间线离主线Q最近的点
        Dim maxPt As XYZ = Nothing '中间线离主线H端最近的点

        Dim qLine As Line = RaldaZa.AzRevitBase.Common.PointLineClass.ToLineByMEPCurve(mepCur1) '主线从Q-H的线
        Dim hLine As Line = RaldaZa.AzRevitBase.Common.PointLineClass.ToLineByMEPCurve(mepCur2) '主线从H-Q的线

        ' Nearest points between the two lines in both directions; only minPt and maxPt, the
        ' points lying on mepCur1's and mepCur2's lines, are used below.
        RaldaZa.AzRevitBase.Common.PointLineClass.LineNearbyPt(hLine, qLine, False, nearMinPt, minPt)
        RaldaZa.AzRevitBase.Common.PointLineClass.LineNearbyPt(qLine, hLine, False, nearMaxPt, maxPt)
        '判断两直线在维度层面是否有相交的点，有则返回。
        Dim oPOrigin As XYZ = RaldaZa.AzRevitBase.Common.PointLineClass.GetCurveExtendIntersectionPoint(CType(qLine, Curve), CType(hLine, Curve))

        ' The angle between the vectors from these two points to oPOrigin becomes angValue, in the
        ' range 0 to π as AngleTo gives it.
        Dim vMinPt As XYZ = oPOrigin - minPt
        Dim vMaxPt As XYZ = oPOrigin - maxPt

        Dim nearMinPtVerticalPt As XYZ = RaldaZa.AzRevitBase.Common.PointLineClass.GetLineVerticalPt(qLine, maxPt)
        Dim vNearMinPt As XYZ = oPOrigin - nearMinPtVerticalPt
        Dim vNearMaxPt As XYZ = maxPt - nearMinPtVerticalPt
        ' Works out to oPOrigin + maxPt − nearMinPtVerticalPt: maxPt moved by the vector from the
        ' GetLineVerticalPt result to oPOrigin.
        Dim vNewNearMaxPt As XYZ = vNearMinPt.Add(vNearMaxPt) + nearMinPtVerticalPt
        angValue = vMinPt.AngleTo(vMaxPt)


        ' A zero-offset copy of mepCur2 keeps its type and sizes; only its curve is replaced, and
        ' the caller must delete it afterwards.
        Dim newMepCur As MEPCurve = TryCast(Me.doc.GetElement((ElementTransformUtils.CopyElement(Me.doc, mepCur2.Id, New XYZ(0, 0, 0))).ElementAt(0)), MEPCurve)

        Dim newMepCurLocationCurve As LocationCurve = TryCast(newMepCur.Location, LocationCurve)
        newMepCurLocationCurve.Curve = Line.CreateBound(oPOrigin, vNewNearMaxPt)

        ' zjPt is the corner point, which MEPCurveTee uses to find the copy's connector.
        zjPt = oPOrigin
        Return newMepCur

    End Function

    ''' <summary>
    ''' Adds each given size to the segment unless the segment already has one with the same nominal
    ''' diameter; it changes the document, so it needs an open transaction.
    ''' </summary>
    Public Shared Sub PutMEPSizeIntoSegment(ByVal pipeSegment As PipeSegment, ByVal mepSizeList As List(Of MEPSize))
        Try
            For Each s As MEPSize In mepSizeList
                Dim mepSizeS As ICollection(Of MEPSize) = pipeSegment.GetSizes()
                ' The existing sizes are compared within 0.0001 ft, so a width already present is
                ' not added a second time.
                If pipeSegment.GetSizes().FirstOrDefault(Function(p) Math.Abs(p.NominalDiameter - s.NominalDiameter) < 0.0001) Is Nothing Then
                    pipeSegment.AddSize(s)
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub DrawForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Every pipe type fills the type combo; SelectedIndex = 0 throws when the document has
        ' none.
        Dim itemCollector As FilteredElementCollector = New FilteredElementCollector(doc)
        itemCollector.OfClass(GetType(PipeType))

        Dim model As CmbBoxModel = Nothing
        For Each item As Element In itemCollector.ToElements
            model = New CmbBoxModel
            model.ID = item.Id.IntegerValue
            model.Name = item.Name
            pipeTypeList.Add(model)
        Next
        cmbBoxType.DataSource = pipeTypeList
        cmbBoxType.ValueMember = "Id"
        cmbBoxType.DisplayMember = "Name"
        cmbBoxType.SelectedIndex = 0

        ' Every piping system type fills the system combo in the same way.
        Dim itemSysCollector As FilteredElementCollector = New FilteredElementCollector(doc)
        itemSysCollector.OfClass(GetType(PipingSystemType))
        For Each item As Element In itemSysCollector.ToElements
            model = New CmbBoxModel
            model.ID = item.Id.IntegerValue
            model.Name = item.Name
            pipeSysTypeList.Add(model)
        Next
        cmbBoxSys.DataSource = pipeSysTypeList
        cmbBoxSys.ValueMember = "Id"
        cmbBoxSys.DisplayMember = "Name"
        cmbBoxSys.SelectedIndex = 0

        Dim itemLevelCollector As FilteredElementCollector = New FilteredElementCollector(doc)
        itemLevelCollector.OfClass(GetType(ViewPlan))

        '判断传入是几层平面
        Dim vp As ViewPlan = TryCast(doc.ActiveView, ViewPlan)
        Dim fv As ViewFamilyType = TryCast(doc.GetElement(vp.GetTypeId()), ViewFamilyType) '视图通过typeid名称找到视图家族名字，便于下面的判断
        Dim fvname As String = fv.Name

        Dim levInfo As LevelInfo
        ' Only plan views of the same view family type as the active view, and with an associated
        ' level, are listed; each entry pairs the view's name with its level's elevation.
        For Each item As ViewPlan In itemLevelCollector.ToElements

            '当前视图类型不是视图家族类型的话，跳过
            Dim levelPlan As ViewFamilyType = TryCast(doc.GetElement(item.GetTypeId), ViewFamilyType)
            If levelPlan Is Nothing Then
                Continue For
            End If
            Dim strLevelFamilyName As String = levelPlan.Name
            If (strLevelFamilyName.Equals(fvname)) AndAlso Not item.GenLevel Is Nothing Then
                levInfo = New LevelInfo()
                levInfo.Element = item.GenLevel
                levInfo.Elevation = item.GenLevel.Elevation
                levInfo.Name = item.Name
                levelInfoList.Add(levInfo)
            End If
        Next

        Dim index As Integer = 0
        '获取Elevation排序，越高的,sort越小
        levelInfoList = (From d In levelInfoList Order By d.Elevation Descending).ToList
        ' Ranks follow that order: e.g. views F3 at 20 ft, F2 at 10 ft and F1 at 0 ft get 0, 1 and
        ' 2.
        For Each lvl As LevelInfo In (From d In levelInfoList Order By d.Elevation Descending)
            lvl.Sort = index
            ' Dictionary.Add throws if two listed views share a name.
            levelDic.Add(lvl.Name, lvl.Sort)
            index += 1
        Next
        For Each s As LevelInfo In levelInfoList

            cmbBoxTop.Items.Add(s.Name)
            cmbBoxBottom.Items.Add(s.Name)
        Next
        ' The bottom defaults to the active view's own entry.
        cmbBoxBottom.Text = vp.Name
        Dim sort As Integer = levelDic(vp.Name)
        ' The top defaults to the rank just above: active F1 (rank 2) gives F2 (rank 1); when the
        ' active view is already the highest (rank 0), top and bottom are the same entry, and Draw
        ' then depends on the offsets for a positive length.
        If sort > 0 Then
            sort -= 1
        End If
        cmbBoxTop.Text = TopName(sort)
        ' Index 0 of the width list selects pipe-pick mode in OperationElement, so the default
        ' here is a fixed width entry.
        cmbBoxWidth.SelectedIndex = 6

    End Sub
    Private Function TopName(ByVal key As Integer) As String
        Dim lev = ""
        ' Returns the name whose rank equals key, searched linearly; an empty string when no rank
        ' matches.
        For Each kvp In levelDic
            If kvp.Value = key Then
                lev = kvp.Key
            End If
        Next
        Return lev
    End Function
    ''' <summary>
    ''' Snapshot of one curve's size parameters, keyed by parameter name, taken before MEPCurveTee
    ''' changes them and read by MEPCurveRollBackInfo to restore them.
    ''' </summary>
    Private Class MEPCurveParameter


        Public ElemId As ElementId = Nothing
        Public ParamDic As New Dictionary(Of String, Double)


    End Class
    ''' <summary>
    ''' A pair of connectors found joined (a tee connector and a run connector), kept so they can be
    ''' disconnected and joined again around the tee's angle change.
    ''' </summary>
    Public Class ContrastConnectorInfo
        Public Property OriginalConnector As Connector

        Public Property ContrastConnector As Connector
    End Class
    ''' <summary>
    ''' One plan view in the level lists: the view's name, its level's elevation and Level element,
    ''' and its rank, 0 for the highest.
    ''' </summary>
    Private Class LevelInfo

        ''' <summary>
        ''' 名称
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Name As String
        ''' <summary>
        ''' 标高高度
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Elevation As Double
        ''' <summary>
        ''' 对象
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Element As Element
        ''' <summary>
        ''' 排序
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Sort As Integer
    End Class

    Private Sub cmbBoxWidth_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cmbBoxWidth.KeyPress
        ' Only digit characters and backspace pass, so a typed width has no decimal point or sign
        ' and is a whole number of millimetres.
        If Char.IsNumber(e.KeyChar) = False AndAlso Not e.KeyChar = vbBack Then
            e.Handled = True
        End If
    End Sub

    Private Sub cmbBoxWidth_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmbBoxWidth.Validating
        WidthCheck()
    End Sub
    Private Sub WidthCheck()
        Dim iWidth As Integer
        ' An empty box or one parsing to 0 is set back to the last accepted text; anything else,
        ' including text that TryParse rejects, is accepted and stored in sWidth.
        If String.IsNullOrEmpty(cmbBoxWidth.Text) OrElse
            (Integer.TryParse(cmbBoxWidth.Text, iWidth) AndAlso Integer.Parse(cmbBoxWidth.Text) = 0) Then
            System.Windows.Forms.MessageBox.Show("直径不能为空或0")
            cmbBoxWidth.Text = sWidth
        Else
            sWidth = cmbBoxWidth.Text
        End If
    End Sub

    Private Sub txtTop_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtTop.KeyPress, txtBottom.KeyPress
        ' Shared by both offset boxes: digits, backspace and the minus sign pass, but the minus
        ' may land anywhere, so each box's Leave handler checks the whole text.
        If Char.IsNumber(e.KeyChar) = False AndAlso Not e.KeyChar = vbBack AndAlso Not e.KeyChar = "-"c Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtTop_Leave(sender As Object, e As System.EventArgs) Handles txtTop.Leave
        ' Text that is not a whole number, e.g. "5-0" or an empty box, is replaced with the value
        ' the box had on Enter.
        If Not CheckOffset(txtTop.Text) Then
            txtTop.Text = topValu
        End If
    End Sub

    Private Sub txtTop_Enter(sender As Object, e As System.EventArgs) Handles txtTop.Enter
        topValu = txtTop.Text
    End Sub

    Private Sub txtBottom_Enter(sender As Object, e As System.EventArgs) Handles txtBottom.Enter
        bottomValu = txtBottom.Text
    End Sub

    Private Sub txtBottom_Leave(sender As Object, e As System.EventArgs) Handles txtBottom.Leave
        If Not CheckOffset(txtBottom.Text) Then
            txtBottom.Text = bottomValu
        End If
    End Sub
    ''' <summary>
    ''' 检查偏移量文本是否满足格式
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckOffset(ByVal text As String) As Boolean
        ' Accepts an optional leading minus followed by one or more digits, e.g. "-50" or "300",
        ' and rejects an empty string.
        Dim oRegEx As Regex = New Regex("^\-?\d+$")
        If oRegEx.IsMatch(text) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub DrawGDForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Hiding the modal window for a placement (btnDraw_Click) ends the dialog and can raise
        ' FormClosing with the window already hidden; the raised event shows it again, so the
        ' event is released only when a shown window closes.
        If Visible AndAlso _exEvent IsNot Nothing Then _exEvent.Dispose()
    End Sub

    Private Sub cmbBoxWidth_Enter(sender As Object, e As System.EventArgs) Handles cmbBoxWidth.Enter
        ' Stores the width on entry so WidthCheck and cmbBoxWidth_TextChanged have a previous
        ' value to go back to or compare with.
        sWidth = cmbBoxWidth.Text
    End Sub

    Private Sub cmbBoxWidth_TextChanged(sender As Object, e As System.EventArgs) Handles cmbBoxWidth.TextChanged
        ' Fires only when the text moves onto the first list entry from another value, or off it
        ' onto another value: a switch between pipe-pick mode and free-point mode, with sWidth as
        ' the previous value.
        Dim r0 = cmbBoxWidth.Items(0).ToString()
        If cmbBoxWidth.Text.Equals(r0) AndAlso Not sWidth.Equals(r0) OrElse
            Not cmbBoxWidth.Text.Equals(r0) AndAlso sWidth.Equals(r0) Then
            ' During a running pick, SimulateKeyboard.SendESC is called and Draw is clicked again,
            ' so OperationElement restarts in the newly chosen mode.
            If _isCommandRunning Then
                SimulateKeyboard.SendESC()
                btnDraw.PerformClick()
            End If
        End If
    End Sub
End Class
