' Applies a queued hide/unhide request, and optionally a new view range, to the active view when
' Revit raises the external event. Callers fill the public fields and then raise the event.
' Execute opens one transaction, calls SetViewRange when any offset is nonzero, hides or unhides
' the two element lists according to type, and commits. The fields keep their values between
' raises, so an earlier request's lists and offsets stay in effect until they are overwritten.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik

Public Class DecorateHideViewRangeHandler
    Implements IExternalEventHandler

    Public lvId As ElementId
    ''' <summary>
    ''' Passed unchanged to PlanViewRange.SetOffset, so these are Revit internal units (feet),
    ''' measured from the view's generating level.
    ''' </summary>
    Public topOffset, cutOffset, bottomOffset, depthOffset As Double
    ''' <summary>
    ''' "1" hides listHideElemId and unhides listUnhideElemId, "2" swaps those roles, and any other
    ''' value only unhides listUnhideElemId.
    ''' </summary>
    Public type As String
    Public listHideElemId As List(Of ElementId)
    Public listUnhideElemId As List(Of ElementId)
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc As Document = app.ActiveUIDocument.Document
        Dim tran As New Transaction(doc, "Hide")
        tran.Start()
        ' A single nonzero offset rewrites all four planes. For example, topOffset = 10 with the
        ' others at 0 puts the cut, bottom and depth planes on the level itself.
        If topOffset <> 0 OrElse bottomOffset <> 0 OrElse depthOffset <> 0 OrElse cutOffset <> 0 Then
            SetViewRange(doc)
        End If
        ' Any exception from the hide or unhide calls is caught and ignored, so the commit below
        ' still runs with whatever changes succeeded.
        Try
            Select Case type
                Case "1"
                    If Not listHideElemId Is Nothing AndAlso listHideElemId.Count > 0 Then
                        RevitClass.HideElements(doc, doc.ActiveView, listHideElemId)
                    End If
                    If Not listUnhideElemId Is Nothing AndAlso listUnhideElemId.Count > 0 Then
                        RevitClass.UnhideElements(doc, doc.ActiveView, listUnhideElemId)
                    End If
                Case "2"
                    If Not listHideElemId Is Nothing AndAlso listHideElemId.Count > 0 Then
                        RevitClass.UnhideElements(doc, doc.ActiveView, listHideElemId)
                    End If
                    If Not listUnhideElemId Is Nothing AndAlso listUnhideElemId.Count > 0 Then
                        RevitClass.HideElements(doc, doc.ActiveView, listUnhideElemId)
                    End If
                Case Else
                    If Not listUnhideElemId Is Nothing AndAlso listUnhideElemId.Count > 0 Then
                        RevitClass.UnhideElements(doc, doc.ActiveView, listUnhideElemId)
                    End If
            End Select
        Catch ex As Exception
        End Try
        tran.Commit()

    End Sub

    Public Sub SetViewRange(doc As Document)
        Dim view As View = doc.ActiveView
        ' Views that are not plans keep their view range unchanged.
        If TypeOf view Is ViewPlan Then
            Try
                Dim vPlan As ViewPlan = view
                Dim vpr As PlanViewRange = vPlan.GetViewRange()
                ' Each plane is bound to GenLevel before its offset is set, so every offset is
                ' measured from the view's own level whatever level the plane used before.
                vpr.SetLevelId(PlanViewPlane.TopClipPlane, vPlan.GenLevel.Id())
                vpr.SetOffset(PlanViewPlane.TopClipPlane, topOffset)
                vpr.SetLevelId(PlanViewPlane.CutPlane, vPlan.GenLevel.Id())
                vpr.SetOffset(PlanViewPlane.CutPlane, cutOffset)
                vpr.SetLevelId(PlanViewPlane.BottomClipPlane, vPlan.GenLevel.Id())
                vpr.SetOffset(PlanViewPlane.BottomClipPlane, bottomOffset)
                vpr.SetLevelId(PlanViewPlane.ViewDepthPlane, vPlan.GenLevel.Id())
                vpr.SetOffset(PlanViewPlane.ViewDepthPlane, depthOffset)
                ' The edited PlanViewRange must be written back to take effect. If Revit rejects
                ' the plane order, the exception is swallowed and the previous range stays.
                vPlan.SetViewRange(vpr)
            Catch ex As Exception
            End Try

        End If

    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "LDM HideViewRange Event"
    End Function

End Class
