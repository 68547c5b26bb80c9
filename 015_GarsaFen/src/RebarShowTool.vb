' RebarShowTool, which the rebar-display commands (GJBQYXSClass, RebarShowInCurrentView, HileElemsInCurrentView and
' HileRebarsInCurrentView) call from the namespace they import (GarsaFen.ShowUnitily) and the tree lacks: written from
' its callers and from GJBQYXSClass's own GJXS, the same display in one 3D view.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI

Namespace ShowUnitily
    Public Class RebarShowTool
        ''' <summary>
        ''' Shows the selected members with their own bars. In3D: in the 3D view of the name (made anew), which is cut to
        ''' the members' box (padded by 3 ft where bars are) and made active; else in the active view. What else lies in
        ''' the box is hidden, save groups and reference lines, and the members' bars are drawn solid and unobscured.
        ''' Selected bars neither size the box nor count as members.
        ''' </summary>
        Public Shared Sub ShowRebar(ByVal doc As Document, ByVal commandData As ExternalCommandData, ByVal viewName As String, ByVal objects As List(Of ElementId), ByVal in3D As Boolean)
            Dim view As View = If(in3D, Part3DViewClass.Create3DView(doc, viewName, True), doc.ActiveView)
            If view Is Nothing OrElse objects.Count = 0 Then Return

            Dim boundBox As BoundingBoxXYZ = Nothing
            Dim selElemIds As New List(Of ElementId)
            For Each elemId In objects
                Dim elem As Element = doc.GetElement(elemId)
                If elem Is Nothing OrElse TypeOf elem Is Rebar Then Continue For
                selElemIds.Add(elemId)
                Dim bbox As BoundingBoxXYZ = elem.BoundingBox(view)
                If bbox Is Nothing Then Continue For
                If boundBox Is Nothing Then
                    boundBox = New BoundingBoxXYZ With {.Min = bbox.Min, .Max = bbox.Max}
                Else
                    boundBox.Min = New XYZ(Math.Min(boundBox.Min.X, bbox.Min.X), Math.Min(boundBox.Min.Y, bbox.Min.Y), Math.Min(boundBox.Min.Z, bbox.Min.Z))
                    boundBox.Max = New XYZ(Math.Max(boundBox.Max.X, bbox.Max.X), Math.Max(boundBox.Max.Y, bbox.Max.Y), Math.Max(boundBox.Max.Z, bbox.Max.Z))
                End If
            Next
            If selElemIds.Count = 0 OrElse boundBox Is Nothing Then Return

            Dim pad As New XYZ(3, 3, 3)
            Dim outline As New Outline(boundBox.Min - pad, boundBox.Max + pad)
            Dim inBox As New LogicalOrFilter(New BoundingBoxIntersectsFilter(outline), New BoundingBoxIsInsideFilter(outline))
            Dim rebars As ICollection(Of ElementId) = New FilteredElementCollector(doc, view.Id).WherePasses(inBox).OfClass(GetType(Rebar)).ToElementIds()
            Dim ownBars As New List(Of ElementId)
            For Each id As ElementId In rebars
                Dim bar As Rebar = TryCast(doc.GetElement(id), Rebar)
                If bar IsNot Nothing AndAlso selElemIds.Contains(bar.GetHostId()) Then ownBars.Add(id)
            Next
            Dim kept As New List(Of ElementId)(selElemIds)
            kept.AddRange(ownBars)
            kept.AddRange(New FilteredElementCollector(doc, view.Id).WherePasses(New LogicalOrFilter(New ElementClassFilter(GetType(Group)), New ElementCategoryFilter(BuiltInCategory.OST_CLines))).ToElementIds())
            Dim hide As New List(Of ElementId)
            For Each id As ElementId In New FilteredElementCollector(doc, view.Id).WherePasses(inBox).Excluding(kept).ToElementIds()
                If doc.GetElement(id).CanBeHidden(view) Then hide.Add(id)
            Next

            Using t As New Transaction(doc, "构件显示钢筋")
                t.Start()
                If hide.Count <> 0 Then RevitLibIxreVik.RevitClass.HideElements(doc, view, hide)
                If in3D Then
                    Dim v3D As View3D = CType(view, View3D)
                    If rebars.Count > 0 Then
                        boundBox.Min = boundBox.Min - pad
                        boundBox.Max = boundBox.Max + pad
                    End If
                    v3D.SetSectionBox(boundBox)
                    v3D.DisplayStyle = DisplayStyle.Shading
                    v3D.DetailLevel = ViewDetailLevel.Fine
                End If
                For Each id As ElementId In ownBars
                    Dim bar As Rebar = CType(doc.GetElement(id), Rebar)
                    If in3D Then bar.SetSolidInView(CType(view, View3D), True)
                    bar.SetUnobscuredInView(view, True)
                Next
                t.Commit()
            End Using
            If in3D Then commandData.Application.ActiveUIDocument.ActiveView = view
        End Sub

        ''' <summary>
        ''' 隐藏附加到所选主体的所有图元: hides in the active view the bars hosted by the selected members and, with
        ''' withHosts, the members themselves.
        ''' </summary>
        Public Shared Sub HileElementAndRear(ByVal doc As Document, ByVal commandData As ExternalCommandData, ByVal objects As List(Of ElementId), ByVal withHosts As Boolean)
            Dim view As View = doc.ActiveView
            If view Is Nothing OrElse objects.Count = 0 Then Return
            Dim hide As New List(Of ElementId)
            For Each bar As Rebar In New FilteredElementCollector(doc, view.Id).OfClass(GetType(Rebar)).ToElements().OfType(Of Rebar)()
                If objects.Contains(bar.GetHostId()) AndAlso bar.CanBeHidden(view) Then hide.Add(bar.Id)
            Next
            If withHosts Then
                For Each id As ElementId In objects
                    Dim elem As Element = doc.GetElement(id)
                    If elem IsNot Nothing AndAlso Not hide.Contains(id) AndAlso elem.CanBeHidden(view) Then hide.Add(id)
                Next
            End If
            If hide.Count = 0 Then Return
            Using t As New Transaction(doc, "隐藏图元")
                t.Start()
                RevitLibIxreVik.RevitClass.HideElements(doc, view, hide)
                t.Commit()
            End Using
        End Sub
    End Class
End Namespace
