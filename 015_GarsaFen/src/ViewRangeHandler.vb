' Applies stored plan view ranges to a Revit plan view from an external event, so the changes run
' in Revit's API context inside one transaction. The caller sets m_ViewPlan, m_Event and three
' sets of four integer offsets (top, cut, bottom, depth) before raising the event. Depending on
' the event, Execute writes all three sets to the view as semicolon-joined property strings,
' applies one set through SetViewRange, or does both. Each applied set places all four planes
' relative to the view's own level. Any exception rolls the transaction back and shows its
' message.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Structure

Public Class ViewRangeHandler
    Implements IExternalEventHandler

    ''' <summary>
    ''' Chooses the branch taken in Execute, so it must be set before the event is raised.
    ''' </summary>
    Public m_Event As EnumViewRangeEvent
    ''' <summary>
    ''' Read only in the ReSetting branch, where its m_SelectType picks the set to apply, so it must
    ''' not be Nothing then.
    ''' </summary>
    Public m_Form As ViewRangeForm
    Public m_ViewPlan As ViewPlan
    ''' <summary>
    ''' Set 1 offsets in millimetres, applied for Opening and stored under the first property; every
    ''' set keeps the order top, cut, bottom, depth.
    ''' </summary>
    Public top1, cut1, btm1, det1 As Integer
    Public top2, cut2, btm2, det2 As Integer
    Public top3, cut3, btm3, det3 As Integer

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        ' With no target view nothing happens and no transaction is opened.
        If m_ViewPlan Is Nothing Then Exit Sub
        Dim doc As Document = app.ActiveUIDocument.Document
        Dim trans As New Transaction(doc, "Everything")
        trans.Start()
        Try
            Select Case m_Event
                Case EnumViewRangeEvent.AddP
                    ' Each set is written as "top;cut;bottom;depth", so 2300, 1200, 0 and -300
                    ' become "2300;1200;0;-300".
                    Call RevitLibIxreVik.RevitDBOClass.AddProperty(m_ViewPlan, RevitLibIxreVik.RevitDBOClass.GetEntity("楼层平面", doc, Nothing, ""))
                    Call RevitLibIxreVik.RevitDBOClass.SetPropertyValue(m_ViewPlan, "门窗范围", top1 & ";" & cut1 & ";" & btm1 & ";" & det1, doc)
                    Call RevitLibIxreVik.RevitDBOClass.SetPropertyValue(m_ViewPlan, "梁板范围", top2 & ";" & cut2 & ";" & btm2 & ";" & det2, doc)
                    Call RevitLibIxreVik.RevitDBOClass.SetPropertyValue(m_ViewPlan, "基础范围", top3 & ";" & cut3 & ";" & btm3 & ";" & det3, doc)

                Case EnumViewRangeEvent.Opening
                    Call SetViewRange(1)
                Case EnumViewRangeEvent.BeamFloor
                    Call SetViewRange(2)
                Case EnumViewRangeEvent.Room
                    Call SetViewRange(3)

                Case EnumViewRangeEvent.ReSetting
                    ' Applies the set chosen on the form, then rewrites all three stored strings
                    ' so they match the current fields.
                    Call SetViewRange(m_Form.m_SelectType)
                    Call RevitLibIxreVik.RevitDBOClass.SetPropertyValue(m_ViewPlan, "门窗范围", top1 & ";" & cut1 & ";" & btm1 & ";" & det1, doc)
                    Call RevitLibIxreVik.RevitDBOClass.SetPropertyValue(m_ViewPlan, "梁板范围", top2 & ";" & cut2 & ";" & btm2 & ";" & det2, doc)
                    Call RevitLibIxreVik.RevitDBOClass.SetPropertyValue(m_ViewPlan, "基础范围", top3 & ";" & cut3 & ";" & btm3 & ";" & det3, doc)

            End Select
        Catch ex As Exception
            ' Discards every change made so far in this branch, including property writes that
            ' completed before the failure.
            trans.RollBack()
            TaskDialog.Show("提示", ex.Message)
        Finally
            ' Commit runs only when no step failed; after a caught exception the
            ' transaction has already been rolled back.
            If trans.GetStatus() = TransactionStatus.Started Then trans.Commit()
        End Try
    End Sub

    ''' <summary>
    ''' A type of 1, 2 or 3 picks the set, and any other value leaves the view unchanged. The
    ''' current range is read, all four planes are tied to the view's level with new offsets, and
    ''' the view changes only when the range is written back.
    ''' </summary>
    Private Sub SetViewRange(ByVal type As Integer)
        Select Case type
            Case 1
                Dim pvr As PlanViewRange = m_ViewPlan.GetViewRange
                pvr.SetLevelId(PlanViewPlane.TopClipPlane, m_ViewPlan.GenLevel.Id)
                ' Dividing by 304.8 turns millimetres into Revit's internal feet, so a cut of 1200
                ' becomes about 3.937 feet above the level.
                pvr.SetOffset(PlanViewPlane.TopClipPlane, top1 / 304.8)
                pvr.SetLevelId(PlanViewPlane.CutPlane, m_ViewPlan.GenLevel.Id)
                pvr.SetOffset(PlanViewPlane.CutPlane, cut1 / 304.8)
                pvr.SetLevelId(PlanViewPlane.BottomClipPlane, m_ViewPlan.GenLevel.Id)
                pvr.SetOffset(PlanViewPlane.BottomClipPlane, btm1 / 304.8)
                pvr.SetLevelId(PlanViewPlane.ViewDepthPlane, m_ViewPlan.GenLevel.Id)
                pvr.SetOffset(PlanViewPlane.ViewDepthPlane, det1 / 304.8)
                m_ViewPlan.SetViewRange(pvr)
            Case 2
                Dim pvr2 As PlanViewRange = m_ViewPlan.GetViewRange
                pvr2.SetLevelId(PlanViewPlane.TopClipPlane, m_ViewPlan.GenLevel.Id)
                pvr2.SetOffset(PlanViewPlane.TopClipPlane, top2 / 304.8)
                pvr2.SetLevelId(PlanViewPlane.CutPlane, m_ViewPlan.GenLevel.Id)
                pvr2.SetOffset(PlanViewPlane.CutPlane, cut2 / 304.8)
                pvr2.SetLevelId(PlanViewPlane.BottomClipPlane, m_ViewPlan.GenLevel.Id)
                pvr2.SetOffset(PlanViewPlane.BottomClipPlane, btm2 / 304.8)
                pvr2.SetLevelId(PlanViewPlane.ViewDepthPlane, m_ViewPlan.GenLevel.Id)
                pvr2.SetOffset(PlanViewPlane.ViewDepthPlane, det2 / 304.8)
                m_ViewPlan.SetViewRange(pvr2)
            Case 3
                Dim pvr3 As PlanViewRange = m_ViewPlan.GetViewRange
                pvr3.SetLevelId(PlanViewPlane.TopClipPlane, m_ViewPlan.GenLevel.Id)
                pvr3.SetOffset(PlanViewPlane.TopClipPlane, top3 / 304.8)
                pvr3.SetLevelId(PlanViewPlane.CutPlane, m_ViewPlan.GenLevel.Id)
                pvr3.SetOffset(PlanViewPlane.CutPlane, cut3 / 304.8)
                pvr3.SetLevelId(PlanViewPlane.BottomClipPlane, m_ViewPlan.GenLevel.Id)
                pvr3.SetOffset(PlanViewPlane.BottomClipPlane, btm3 / 304.8)
                pvr3.SetLevelId(PlanViewPlane.ViewDepthPlane, m_ViewPlan.GenLevel.Id)
                pvr3.SetOffset(PlanViewPlane.ViewDepthPlane, det3 / 304.8)
                m_ViewPlan.SetViewRange(pvr3)
        End Select
    End Sub

    ''' <summary>
    ''' Revit uses this name to identify the handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function
End Class

Public Class PubInitClass

End Class
