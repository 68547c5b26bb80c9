' A Windows form lets the user choose either a floor level or a picked face, then hands that
' choice to an external event handler, which sets the active view's sketch plane and posts Revit's
' Line command. On load the form fills its level list from RevitFloorClass.GetProjectFloorLevel
' and preselects the active plan's level. On click it copies the document, application, level and
' mode into the handler's public fields before raising the event, so Execute reads whatever was
' last set there.
#Region "Namespaces"
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms

Imports RevitLibIxreVik
#End Region
Public Class DrawSideLine


    Public doc As Document
    Public uiapp As UIApplication
    Public listFloorLv As List(Of Level)
    Private Sub DrawSideLine_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim listLev = New FilteredElementCollector(doc).OfClass(GetType(Level)).OfCategory(BuiltInCategory.OST_Levels).ToElements.ToList
        Dim listname As Collection = Nothing
        listFloorLv = RevitFloorClass.GetProjectFloorLevel(doc, listLev, listname)
        For Each lev In listFloorLv
            Me.ComBox_Level.Properties.Items.Add(lev.Name)
        Next
        Dim activeV = doc.ActiveView
        ' In floor and structural plans the combo box is preselected by the name of the view's own
        ' level; other views fall back to the first listed floor.
        If activeV.ViewType = ViewType.FloorPlan Or activeV.ViewType = ViewType.EngineeringPlan Then
            Dim levName = activeV.GenLevel.Name
            Me.ComBox_Level.SelectedItem = levName
        Else
            Me.ComBox_Level.SelectedIndex = 0
        End If

        ' Sections and elevations disable drawing; any other non-plan view keeps the button
        ' enabled.
        If doc.ActiveView.ViewType = ViewType.Section Or doc.ActiveView.ViewType = ViewType.Elevation Then
            Me.Drawbtn.Enabled = False
        End If
    End Sub

    Public m_Handler As New TestDrawLine
    ''' <summary>
    ''' One handler and event exist per form instance, so repeated clicks reuse the same handler
    ''' object.
    ''' </summary>
    Public m_ExEvent As ExternalEvent = ExternalEvent.Create(m_Handler)
    Private Sub Drawbtn_Click(sender As Object, e As EventArgs) Handles Drawbtn.Click
        Dim isAccordingTolev = Me.BtnLev.Checked
        Dim levName As String = Me.ComBox_Level.SelectedItem
        Dim lev As Level = Nothing
        ' The level is matched by name; if nothing matches, lev stays Nothing.
        For Each lvl In Me.listFloorLv
            If lvl.Name = levName Then
                lev = lvl
                Exit For
            End If
        Next
        If isAccordingTolev Then
            m_Handler.isAccordingTolev = True
        Else
            m_Handler.isAccordingTolev = False
        End If
        m_Handler.doc = doc
        m_Handler.DrawSideLine = Me

        m_Handler.uiapp = uiapp
        m_Handler.lev = lev
        ' Raise only queues the request, and Revit calls Execute later in a valid API context.
        m_ExEvent.Raise()
    End Sub


End Class

Public Class TestDrawLine
    Implements Autodesk.Revit.UI.IExternalEventHandler

    Public doc As Document
    Public lev As Level
    Public uiapp As UIApplication
    Public sketchP As SketchPlane
    Public before As New List(Of ElementId)
    Public isAccordingTolev As Boolean '是否按照标高绘制
    Public faceRefer As Reference


    Public DrawSideLine As DrawSideLine
    ''' <summary>
    ''' 开启事务处理
    ''' </summary>
    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
        Dim trans As New Transaction(doc, "test")
        ' Registers this handler in AnnotationUpdater's shared field.
        AnnotationUpdater.TestDrawLine = Me
        If isAccordingTolev Then
            Try
                trans.Start()
                ' The plane change is committed before PostCommand, because the posted Line
                ' command starts only after Execute returns.
                sketchP = SketchPlane.Create(doc, lev.Id)
                doc.ActiveView.SketchPlane = sketchP

                trans.Commit()

                Dim commandId = RevitCommandId.LookupPostableCommandId(PostableCommand.Line)
                uiapp.PostCommand(commandId)
            Catch ex As Exception
                If trans.GetStatus() = TransactionStatus.Started Then trans.RollBack()
                MsgBox(ex.Message)
            End Try
        Else
            Try
            ' The face is picked before the transaction starts. Pressing Esc raises
            ' OperationCanceledException, which is caught and ignored without a message.
            faceRefer = uiapp.ActiveUIDocument.Selection.PickObject(ObjectType.Face)
            trans.Start()
            sketchP = SketchPlane.Create(doc, faceRefer)
            ' Rolling back here also discards the sketch plane that was just created.
            If JudgeIsVertFace(sketchP) Then
                MsgBox("请选择非竖直平面")
                trans.RollBack()
            Else
                doc.ActiveView.SketchPlane = sketchP
                trans.Commit()

                Dim commandId = RevitCommandId.LookupPostableCommandId(PostableCommand.Line)
                uiapp.PostCommand(commandId)
            End If
            Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
            Catch ex As Exception
                If trans.GetStatus() = TransactionStatus.Started Then trans.RollBack()
                MsgBox(ex.Message)
            End Try


        End If


    End Sub

    Friend Sub CreateLine(ByVal doc As Document, ByVal list As List(Of Element))
        Dim color As New Color(255, 55, 55)
        ' Called before the subcategory is looked up below by the same name.
        MethodPublicClass.CreateLineCategory(doc, "CX-边界线", color)
        Dim fs As GraphicsStyle = doc.Settings.Categories.Item(BuiltInCategory.OST_Lines).SubCategories.Item("CX-边界线").GetGraphicsStyle(GraphicsStyleType.Projection)
        Try
            For Each el As Element In list
                ' CType throws on any element that is not a ModelCurve. The empty Catch then ends
                ' the loop, leaving later elements unstyled.
                Dim modcur = CType(el, ModelCurve)

                modcur.LineStyle = fs

            Next

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The normal's Z is zeroed and compared with the original. A normal of (1,0,0) is unchanged,
    ''' so it returns True (vertical). A normal of (0,0,1) becomes (0,0,0), and a sloped (0.6,0,0.8)
    ''' becomes (0.6,0,0); both differ from the original, so they return False and are allowed.
    ''' </summary>
    Private Function JudgeIsVertFace(ByVal sketchP As SketchPlane) As Boolean
        Dim transF = sketchP.GetPlane
        Dim xyz = New Autodesk.Revit.DB.XYZ(0, 0, 1)
        ' A plane whose normal is horizontal is treated as vertical and rejected.
        If New Autodesk.Revit.DB.XYZ(transF.Normal.X, transF.Normal.Y, 0).IsAlmostEqualTo(transF.Normal) Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Revit uses this fixed string to identify the handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "name"
    End Function
End Class
