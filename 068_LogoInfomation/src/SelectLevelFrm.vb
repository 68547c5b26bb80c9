Imports Autodesk.Revit.DB

''' <summary>
''' Level picker of the plan drawings by level (BeamPlaneDrawClass 梁平面图, PoleAndWallPlaneDrawClass 柱墙平面图).
''' It is TagSelectLevelFrm's window (the levels, 是否生成标记); written from those commands, which only show it: on OK it
''' makes one plan drawing of DrawingType per picked level, named "level name + space + DrawingName", through
''' DrawingViewBLL, with tags when the box is checked.
''' </summary>
Public Class SelectLevelFrm
    Inherits TagSelectLevelFrm

    Private Sub SelectLevelFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = DrawingName
    End Sub

    Private Sub SelectLevelFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If Me.DialogResult <> DialogResult.OK Then Return
        For Each levelId As ElementId In SelectLevelList
            Dim level As Level = doc.GetElement(levelId)
            Dim drawingView As ViewPlan = Nothing
            DrawingViewBLL.CreateDrawingView(doc, level.Name & " " & DrawingName, DrawingType, level, drawingView, iscreatetag)
        Next
    End Sub
End Class
