' A Revit external-event handler that runs one of three actions, picked by the HandleStr value
' read when Execute runs. "Delete" removes each id in DeletElems inside one transaction. "SW" gets
' a 3D view from Part3DViewClass.Create3DView, hides the hideable elements around ElemID1 and/or
' ElemID2, keeps those targets visible, crops the view with a padded section box and then
' activates it. "DW" centers ElemID1 in the view via CenterInView. All inputs are public fields,
' so they must be set before Execute reads them.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib.GeometryClass
Imports RevitLibIxreVik.RevitClass

Public Class DeleteOverElem
    Implements IExternalEventHandler
    ''' <summary>
    ''' Read only by the "Delete" branch.
    ''' </summary>
    Public DeletElems As New List(Of ElementId)
    Public ElemID1 As ElementId = Nothing
    Public ElemID2 As ElementId = Nothing


    ''' <summary>
    ''' Any value other than "Delete", "SW" or "DW" makes Execute do nothing.
    ''' </summary>
    Public HandleStr As String = ""

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute

        If HandleStr = "Delete" Then
            Dim tran As New Transaction(app.ActiveUIDocument.Document, "DeleteElem")
            tran.Start()
            Try
                For i As Integer = 0 To DeletElems.Count - 1
                    Try
                        app.ActiveUIDocument.Document.Delete(DeletElems(i))
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            Finally
                ' Each delete fails on its own, so the rest are still deleted and committed.
                tran.Commit()
            End Try
        ElseIf HandleStr = "SW" Then
            Dim view3D As View3D = Part3DViewClass.Create3DView(app.ActiveUIDocument.Document, "区域三维", True)
            If view3D Is Nothing Then Exit Sub
            Dim boundingBox As New BoundingBoxXYZ
            Dim id = New List(Of ElementId)
            Dim fl = True
            ' The box comes from whichever targets still exist: both are merged with
            ' GetNewBoundingBox, a single one is used as is, and if neither exists a message is
            ' shown and the method exits before any transaction starts.
            If app.ActiveUIDocument.Document.GetElement(Me.ElemID1) IsNot Nothing Then
                Dim elem = app.ActiveUIDocument.Document.GetElement(Me.ElemID1)
                Dim elemBox = elem.BoundingBox(view3D)
                id.Add(Me.ElemID1)
                If app.ActiveUIDocument.Document.GetElement(Me.ElemID2) IsNot Nothing Then
                    Dim elem2 = app.ActiveUIDocument.Document.GetElement(Me.ElemID2)
                    Dim elemBox2 = elem2.BoundingBox(view3D)
                    boundingBox = GetNewBoundingBox(elemBox2, elemBox)
                    id.Add(Me.ElemID2)
                Else
                    boundingBox = elemBox
                End If
            ElseIf app.ActiveUIDocument.Document.GetElement(Me.ElemID2) IsNot Nothing Then
                Dim elem2 = app.ActiveUIDocument.Document.GetElement(Me.ElemID2)
                boundingBox = elem2.BoundingBox(view3D)
                id.Add(Me.ElemID2)
            Else
                MsgBox("构件已被删除", , "提示")
                Exit Sub
            End If

            ' Grows the box by 3 internal units (feet) on every axis, so a Min of (0,0,0) becomes
            ' (-3,-3,-3) and Max (10,10,10) becomes (13,13,13).
            Dim xyz = New XYZ(3, 3, 3)
            boundingBox.Min = boundingBox.Min - xyz
            boundingBox.Max = boundingBox.Max + xyz
            '获取区域框内的构件函数
            Dim elems As New List(Of ElementId)
            Try
                Dim box_filter = New BoundingBoxIntersectsFilter(New Outline(boundingBox.Min, boundingBox.Max))
                Dim inside_filter = New BoundingBoxIsInsideFilter(New Outline(boundingBox.Min, boundingBox.Max))
                ' Matches elements whose boxes either cross or lie inside the padded outline,
                ' within view3D only, leaving out the targets themselves.
                Dim bg_filter As New LogicalOrFilter(box_filter, inside_filter)
                Dim conllector = (New Autodesk.Revit.DB.FilteredElementCollector(app.ActiveUIDocument.Document, view3D.Id)).WherePasses(bg_filter).Excluding(id)
                Dim idst As ICollection(Of ElementId) = conllector.ToElementIds()
                For Each eid As ElementId In idst
                    Dim elem As Element = app.ActiveUIDocument.Document.GetElement(eid)
                    ' Only elements that can be hidden in view3D are collected; if the collection
                    ' throws, elems keeps whatever was added before the error.
                    If elem.CanBeHidden(view3D) Then
                        elems.Add(eid)
                    End If
                Next
            Catch ex As Exception

            End Try

            Dim tran As New Transaction(app.ActiveUIDocument.Document, "区域三维")
            tran.Start()


            ' HideElements is called only when at least one element was collected.
            If elems.Count <> 0 Then
                HideElements(app.ActiveUIDocument.Document, view3D, elems)
            End If
            ' The targets are passed to UnhideElements, so they are not left hidden in the view.
            UnhideElements(app.ActiveUIDocument.Document, view3D, id)
            view3D.Parameter(BuiltInParameter.MODEL_GRAPHICS_STYLE).Set(1)
            view3D.SetSectionBox(boundingBox)
            view3D.DisplayStyle = DisplayStyle.ShadingWithEdges

            tran.Commit()
            app.ActiveUIDocument.ActiveView = view3D

        ElseIf HandleStr = "DW" Then
            ' If ElemID1 no longer resolves, the transaction still starts and commits without
            ' changes.
            Dim elem1 = app.ActiveUIDocument.Document.GetElement(Me.ElemID1)
            Dim tran As New Transaction(app.ActiveUIDocument.Document, "SelectElem")
            tran.Start()
            If elem1 IsNot Nothing Then
                CenterInView(app.ActiveUIDocument, elem1, 5)
            End If
            tran.Commit()
        End If
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function

End Class
