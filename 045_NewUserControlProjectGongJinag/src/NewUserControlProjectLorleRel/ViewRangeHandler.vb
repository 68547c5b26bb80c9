' Applies and records plan view ranges for a Revit view through an external event, so the changes
' run in Revit's API context. Execute reads the target view, the requested action and twelve
' millimetre offsets from public fields, so these must be filled before the event is raised. The
' offsets form three presets of top clip, cut, bottom clip and view depth. SetViewRange writes one
' preset onto the view, while AddP and ReSetting also store all three presets on the view as
' semicolon-joined property text. Each action runs in one transaction that is rolled back, with a
' dialog, if any step throws.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik

Namespace NewUserControlProjectLorleRel
Public Class ViewRangeHandler
    Implements IExternalEventHandler
    Public m_Event As EnumViewRangeEvent
    Public m_Form As ViewRangeForm
    Public m_ViewPlan As ViewPlan
    ''' <summary>
    ''' Offsets in millimetres above the view's own level for preset 1, in the order top clip, cut,
    ''' bottom clip, view depth. The 2 and 3 groups follow the same layout.
    ''' </summary>
    Public top1 As Integer
    Public cut1 As Integer
    Public btm1 As Integer
    Public det1 As Integer
    Public top2 As Integer
    Public cut2 As Integer
    Public btm2 As Integer
    Public det2 As Integer
    Public top3 As Integer
    Public cut3 As Integer
    Public btm3 As Integer
    Public det3 As Integer

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        ' Without a target view, nothing is done and no transaction is opened.
        If m_ViewPlan Is Nothing Then Exit Sub
        Dim doc As Document = app.ActiveUIDocument.Document
        Dim t As New Transaction(doc, "Everything")
        t.Start()
        Try
            Select Case m_Event
                Case EnumViewRangeEvent.AddP
                    ' Attaches the entity looked up by the enum's name, then stores each preset as
                    ' "top;cut;bottom;depth", for example 2300;1200;0;0.
                    RevitDBOClass.AddProperty(m_ViewPlan, RevitDBOClass.GetEntity(EntityClassNameEnum.门窗视图范围.ToString, doc, Nothing, ""))
                    RevitDBOClass.SetPropertyValue(m_ViewPlan, "门窗范围", top1 & ";" & cut1 & ";" & btm1 & ";" & det1, doc)
                    RevitDBOClass.SetPropertyValue(m_ViewPlan, "梁板范围", top2 & ";" & cut2 & ";" & btm2 & ";" & det2, doc)
                    RevitDBOClass.SetPropertyValue(m_ViewPlan, "基础范围", top3 & ";" & cut3 & ";" & btm3 & ";" & det3, doc)
                Case EnumViewRangeEvent.Opening
                    SetViewRange(1)
                Case EnumViewRangeEvent.BeamFloor
                    SetViewRange(2)
                Case EnumViewRangeEvent.Room
                    SetViewRange(3)
                Case EnumViewRangeEvent.ReSetting
                    ' Applies the preset selected in the form; values other than 1 to 3 change
                    ' nothing. It then rewrites all three stored strings so they match the current
                    ' fields.
                    SetViewRange(m_Form.m_SelectType)
                    RevitDBOClass.SetPropertyValue(m_ViewPlan, "门窗范围", top1 & ";" & cut1 & ";" & btm1 & ";" & det1, doc)
                    RevitDBOClass.SetPropertyValue(m_ViewPlan, "梁板范围", top2 & ";" & cut2 & ";" & btm2 & ";" & det2, doc)
                    RevitDBOClass.SetPropertyValue(m_ViewPlan, "基础范围", top3 & ";" & cut3 & ";" & btm3 & ";" & det3, doc)
            End Select
        Catch ex As Exception
            ' Rolling back discards every change made so far in this action, including property
            ' writes that had already succeeded.
            t.RollBack()
            TaskDialog.Show("提示", ex.Message)
        Finally
            ' Commit runs only when no step failed; after a caught exception the transaction has
            ' already been rolled back.
            If t.GetStatus() = TransactionStatus.Started Then t.Commit()
        End Try
    End Sub
    ''' <summary>
    ''' Ties all four planes to the view's associated level. Each offset is converted from
    ''' millimetres to feet, Revit's internal length unit, by dividing by 304.8; for example, cut1 =
    ''' 1200 gives about 3.937 ft. It must run inside an open transaction, which Execute provides.
    ''' </summary>
    Private Sub SetViewRange(type As Integer)
        Select Case type
            Case 1
                Dim vpr As PlanViewRange = m_ViewPlan.GetViewRange()
                vpr.SetLevelId(PlanViewPlane.TopClipPlane, m_ViewPlan.GenLevel.Id)
                vpr.SetOffset(PlanViewPlane.TopClipPlane, top1 / 304.8)
                vpr.SetLevelId(PlanViewPlane.CutPlane, m_ViewPlan.GenLevel.Id)
                vpr.SetOffset(PlanViewPlane.CutPlane, cut1 / 304.8)
                vpr.SetLevelId(PlanViewPlane.BottomClipPlane, m_ViewPlan.GenLevel.Id)
                vpr.SetOffset(PlanViewPlane.BottomClipPlane, btm1 / 304.8)
                vpr.SetLevelId(PlanViewPlane.ViewDepthPlane, m_ViewPlan.GenLevel.Id)
                vpr.SetOffset(PlanViewPlane.ViewDepthPlane, det1 / 304.8)
                ' Edits to the range object take effect on the view only when it is written back
                ' here.
                m_ViewPlan.SetViewRange(vpr)
            Case 2
                Dim vpr As PlanViewRange = m_ViewPlan.GetViewRange()
                vpr.SetLevelId(PlanViewPlane.TopClipPlane, m_ViewPlan.GenLevel.Id)
                vpr.SetOffset(PlanViewPlane.TopClipPlane, top2 / 304.8)
                vpr.SetLevelId(PlanViewPlane.CutPlane, m_ViewPlan.GenLevel.Id)
                vpr.SetOffset(PlanViewPlane.CutPlane, cut2 / 304.8)
                vpr.SetLevelId(PlanViewPlane.BottomClipPlane, m_ViewPlan.GenLevel.Id)
                vpr.SetOffset(PlanViewPlane.BottomClipPlane, btm2 / 304.8)
                vpr.SetLevelId(PlanViewPlane.ViewDepthPlane, m_ViewPlan.GenLevel.Id)
                vpr.SetOffset(PlanViewPlane.ViewDepthPlane, det2 / 304.8)
                m_ViewPlan.SetViewRange(vpr)
            Case 3
                Dim vpr As PlanViewRange = m_ViewPlan.GetViewRange()
                vpr.SetLevelId(PlanViewPlane.TopClipPlane, m_ViewPlan.GenLevel.Id)
                vpr.SetOffset(PlanViewPlane.TopClipPlane, top3 / 304.8)
                vpr.SetLevelId(PlanViewPlane.CutPlane, m_ViewPlan.GenLevel.Id)
                vpr.SetOffset(PlanViewPlane.CutPlane, cut3 / 304.8)
                vpr.SetLevelId(PlanViewPlane.BottomClipPlane, m_ViewPlan.GenLevel.Id)
                vpr.SetOffset(PlanViewPlane.BottomClipPlane, btm3 / 304.8)
                vpr.SetLevelId(PlanViewPlane.ViewDepthPlane, m_ViewPlan.GenLevel.Id)
                vpr.SetOffset(PlanViewPlane.ViewDepthPlane, det3 / 304.8)
                m_ViewPlan.SetViewRange(vpr)
        End Select

    End Sub
    ''' <summary>
    ''' Name that Revit reports for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function

End Class
End Namespace
