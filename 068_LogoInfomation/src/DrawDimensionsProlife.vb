' Lets the user repeatedly pick elements in the active view and passes them, with the form's
' checkbox options, to a plan or section dimensioning routine. Execute keeps looping until the
' view is 3D or a pick returns nothing, so uidoc, doc and dataClass must be set before the event
' is raised.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Partial Public Class DrawDimensionsProlife
    Implements IExternalEventHandler

    Public dataClass As DrawDimensions = Nothing '窗体
    Public uidoc As UIDocument = Nothing
    Public doc As Document = Nothing

    Public closing As Boolean = False
    Public Sub New()

    End Sub

#Region "IExternalEventHandler Members"
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        ' This loop ends only through a Return, so the user can dimension several groups in one
        ' run.
        While (True)
            Dim selectedReferences As New List(Of Reference)
            Dim myPointer As IntPtr = Process.GetCurrentProcess.MainWindowHandle

            Dim activeView As View = uidoc.ActiveView
            If activeView.ViewType = ViewType.ThreeD Then
                MsgBox("三维视图无法绘制尺寸标注！", MsgBoxStyle.Information, "提示")
                Return
            End If

            ''选择构建
            Try
                ' Pressing Esc makes PickObjects throw; the empty Catch leaves the list empty,
                ' which ends the loop below.
                selectedReferences = uidoc.Selection.PickObjects(ObjectType.Element, "请选择需要绘制尺寸标注的构件")
            Catch ex As Exception
            End Try

            If selectedReferences.Count = 0 Then
                Return
            End If
            ' The transaction is handed over unstarted and disposed after each round.
            Using transaction As New Transaction(doc)
                ' Any view that is neither 3D nor a plan goes to the section routine.
                If TypeOf uidoc.ActiveView Is ViewPlan Then
                    ViewPlaneDimension(doc, uidoc, transaction, selectedReferences, dataClass.TopCB.Checked, dataClass.ButtonCB.Checked, dataClass.LeftCB.Checked, dataClass.RightCB.Checked, dataClass.DimensionCB.Checked, dataClass.MaskantCB.Checked)
                Else
                    ViewSectionDimension(doc, uidoc, transaction, selectedReferences, dataClass.TopCB.Checked, dataClass.ButtonCB.Checked, dataClass.LeftCB.Checked, dataClass.RightCB.Checked, dataClass.DimensionCB.Checked, dataClass.MaskantCB.Checked)
                End If
            End Using
        End While
    End Sub


#End Region


End Class
