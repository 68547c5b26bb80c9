' Puts the user in a repeated pick mode that paints each picked element solid red in the active
' view. Execute first checks the active view: a view that is not a plan goes through
' SelectFloorForm, which must close with OK, while a plan view must belong to the FloorPlan view
' family. It then switches the active view to shaded-with-edges display and hands over to
' ReSelectTag. ReSelectTag loops over picked elements and passes each one to RedElem for the
' graphic override until the pick is cancelled.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class ColorChangeClass
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document
    Private oldElem As Element = Nothing
    Private oldOsg As OverrideGraphicSettings = New OverrideGraphicSettings()
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Dim floorplan As ViewPlan = TryCast(m_activeDoc.ActiveView, ViewPlan)

        If floorplan Is Nothing Then

            Dim mSelectFloorFrm As New SelectFloorForm()
            mSelectFloorFrm.init(m_revit.Application)
            mSelectFloorFrm.ShowDialog()
            If mSelectFloorFrm.DialogResult <> Windows.Forms.DialogResult.OK Then
                Return Result.Succeeded
            End If
        Else
            Dim plantype As ViewFamilyType = TryCast(m_activeDoc.GetElement(floorplan.GetTypeId()), ViewFamilyType)
            ' A ViewPlan can also be a ceiling or structural plan; comparing the type's ViewFamily
            ' text to "FloorPlan" keeps only floor plans, and any other plan shows a message and
            ' exits.
            If plantype.ViewFamily.ToString() <> "FloorPlan" Then
                MsgBox("请在对应的楼层平面中进行绘制。", MsgBoxStyle.OkOnly, "提示：")
                Return Result.Succeeded
            End If
        End If
        Dim acceptViews As String() = New String() {ViewType.AreaPlan.ToString(), ViewType.CeilingPlan.ToString(), ViewType.EngineeringPlan.ToString(), ViewType.ThreeD.ToString(), ViewType.Section.ToString(), ViewType.Elevation.ToString()}
        ' The display style change needs its own transaction because the command runs in manual
        ' transaction mode; it is committed before picking starts, so it stays when the pick loop
        ' is later cancelled.
        Dim trans As Transaction = New Transaction(m_activeDoc, "ZS")
        trans.Start()
        m_activeDoc.ActiveView.DisplayStyle = DisplayStyle.ShadingWithEdges
        trans.Commit()
        ReSelectTag()
        Return Result.Succeeded
    End Function
    Private Sub ReSelectTag()
        Do
        Dim elem As Element = Nothing

        ' Pressing Esc makes PickObject throw, and the catch ends the pick loop. Each
        ' successful pick starts the loop again, so picking repeats until it is cancelled.
        Try
            Dim refer As Reference = m_revit.Application.ActiveUIDocument.Selection.PickObject(ObjectType.Element, New ComponentFunctionLib.TJSelectFilter(), "选择构件")
            elem = m_activeDoc.GetElement(refer.ElementId)
        Catch ex As Exception
            Return

        End Try
        If elem Is Nothing Then
            Continue Do
        End If
        ' The element is fetched again by id, then coloured and made the current selection, so the
        ' user sees which element was last changed.
        Dim mElem As Element = m_activeDoc.GetElement(elem.Id)
        RedElem(mElem)
        RevitLibIxreVik.RevitVersionClass.SetSelectElemId(m_revit.Application.ActiveUIDocument, mElem.Id)
        Loop
    End Sub
    Private Sub RedElem(ByVal elem As Element)
        oldElem = elem
        Dim osg As OverrideGraphicSettings = New OverrideGraphicSettings()
        osg.SetProjectionLineColor(New Color(255, 0, 0))
        osg.SetCutLineColor(New Color(255, 0, 0))
        RevitLibIxreVik.RevitVersionClass.SetCutFillColor(osg, New Color(255, 0, 0))
        RevitLibIxreVik.RevitVersionClass.SetProjectionFillColor(osg, New Color(255, 0, 0))
        osg.SetCutLineWeight(3)
        ' Solid red fills need a fill pattern id; the first FillPatternElement whose pattern is a
        ' solid fill supplies it for both projection and cut.
        Dim allFill As IList(Of Element) = New FilteredElementCollector(m_activeDoc).OfClass(GetType(FillPatternElement)).ToElements()

        Dim fillElem As Element = Nothing
        For i As Integer = 0 To allFill.Count - 1
            ' The solid fill pattern is found by its solid fill flag.
            If CType(allFill(i), FillPatternElement).GetFillPattern().IsSolidFill Then
                fillElem = allFill(i)
                Exit For
            End If
        Next
        RevitLibIxreVik.RevitVersionClass.SetProjectionFillPatternId(osg, fillElem.Id)
        RevitLibIxreVik.RevitVersionClass.SetCutFillPatternId(osg, fillElem.Id)
        Dim vi As View = m_activeDoc.ActiveView
        ' Each override gets its own committed transaction, so every picked element is a separate
        ' undo step.
        Dim trans As Transaction = New Transaction(m_activeDoc, "修改图元颜色")
        trans.Start()
        vi.SetElementOverrides(elem.Id, osg)
        trans.Commit()
    End Sub
End Class
