' Creates or replaces a named isometric 3D view and sets a view's section box. Create3DView picks
' the first 3D view family type and looks for an existing view with the same name. If that view is
' the active one, it returns it unchanged. Otherwise it deletes the old view, silently or after
' asking, and then creates, renames and configures a new view inside one transaction. SetBox works
' in two phases on one Transaction object. The first commit sets the section box, and the second
' collects the box element when it should be hidden and hides the given elements.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Public Class Part3DViewClass
    Public Shared Function Create3DView(ByVal doc As Document, ByVal Name As String, Optional ByVal bOver As Boolean = True) As View3D


        '获取最基本的3D视图族
        Dim viewTypeId As ElementId = Nothing
        Dim ViewFamilys As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewFamilyType)).ToElements()

        ' The loop stops at the first ThreeDimensional type. If there is none, viewTypeId stays
        ' Nothing.
        For Each Viewf As Element In ViewFamilys
            Dim v3dType As ViewFamilyType = TryCast(Viewf, ViewFamilyType)

            If (v3dType IsNot Nothing) Then
                If (v3dType.ViewFamily = ViewFamily.ThreeDimensional) Then
                    viewTypeId = v3dType.Id

                    Exit For
                End If

            End If

        Next


        '如果发现同名视图，则要删掉这个视图
        Dim oldView As View3D = GetView3D(doc, Name)
        ' When the same-named view is active, it is returned as is. bOver is not consulted and
        ' none of the settings below are applied again.
        If (oldView IsNot Nothing AndAlso doc.ActiveView.Id = oldView.Id) Then
            Return doc.ActiveView
        End If

        Dim newView As View3D = Nothing
        Dim t As Transaction = New Transaction(doc, "Create 3D View")

        t.Start()
        Try
            '发现同名的则先删除已有视图
            If (oldView IsNot Nothing) Then
                ' bOver True deletes the old view without asking. With bOver False the user is
                ' asked first, and answering No returns Nothing; the Finally block still commits
                ' the empty transaction.
                If (bOver) Then
                    doc.Delete(oldView.Id)
                Else
                    If TaskDialog.Show("注意", Name + "视图已经存在，确定要重新生成。", TaskDialogCommonButtons.No Or TaskDialogCommonButtons.Yes) = TaskDialogResult.Yes Then
                        doc.Delete(oldView.Id)
                    Else
                        Return Nothing
                    End If
                End If
            End If


            '创建视图时获取了构件的可见性和类别显示设置，如果没有被设置构件过滤器，则复制视图时比当前视图多复制了构件过滤器，则创建的3D视图的可见性和类别显示设置会导致混乱。
            Dim elemArry = New FilteredElementCollector(doc, doc.ActiveView.Id).ToElements()

            '创建同名视图
            newView = View3D.CreateIsometric(doc, viewTypeId)
            Dim elemArry2 = New FilteredElementCollector(doc, newView.Id).ToElements()

            '将视图名称改为Name
            newView.Name = Name

            ' 设置关联标高为无，否则图纸中的比例是1：275，标准比例是1：200
            Dim para As Parameter = newView.get_Parameter(CType(-1005176, BuiltInParameter))
            If para IsNot Nothing Then
                para.Set(New ElementId(-1))
            End If
            '打开远裁剪
            Dim farClip As Parameter = newView.get_Parameter(CType(-1005163, BuiltInParameter))
            ' The parameter is written only if it exists and is writable, so view types without it
            ' are left unchanged.
            If farClip IsNot Nothing AndAlso farClip.IsReadOnly = False Then
                farClip.Set(4095)
            End If


            newView.DisplayStyle = DisplayStyle.Realistic
            newView.DetailLevel = ViewDetailLevel.Fine

            ' Each category is set visible separately. A category that rejects the change throws,
            ' is skipped, and does not stop the loop.
            For Each c As Category In doc.Settings.Categories
                Try
                    RevitLib.RevitVersionClass.SetVisibility(newView, c, True)

                Catch ex As Exception
                End Try
            Next

        Finally
            ' The commit also runs when an exception escapes. Steps already done, such as deleting
            ' the old view, stay in the document while the exception continues upward.
            t.Commit()
        End Try

        Return newView

    End Function

    '不存在名为"name"的视图时返回空
    Private Shared Function GetView3D(ByVal doc As Document, ByVal name As String) As View3D
        ' Returns the first View3D whose name equals name exactly.
        Dim viewCollector = New FilteredElementCollector(doc).OfClass(GetType(View3D))
        For Each v3d As View3D In viewCollector.ToElements()
            If v3d.Name = name Then
                Return v3d
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' elemIds is changed in place: when bShowBox is False, the section-box element's id is added
    ''' to it before everything in the list is hidden.
    ''' </summary>
    Public Shared Sub SetBox(doc As Document, V3D As View3D, elemIds As List(Of ElementId), downZ As Double, upZ As Double, bShowBox As Boolean)
        Dim t3 As Transaction = New Transaction(doc, "Set SectionBox")

        t3.Start()
        ' The section box is turned on before it is read, so GetSectionBox returns the view's box
        ' in its own transform.
        V3D.get_Parameter(BuiltInParameter.VIEWER_BOUND_ACTIVE).[Set](1)


        Dim bbox0 As BoundingBoxXYZ = V3D.GetSectionBox()

        Dim bboxXYZ As BoundingBoxXYZ = New BoundingBoxXYZ()
        Dim offsetXY As XYZ = New XYZ(2, 2, 0)
        ' Only the transform origin is added, so rotation is ignored. X and Y are widened by 2
        ' feet on each side, and Z is replaced by downZ and upZ. Example: Min.X = -10 with
        ' Origin.X = 5 gives -5 - 2 = -7.
        bboxXYZ.Min = New XYZ(bbox0.Min.X + bbox0.Transform.Origin.X,
                                  bbox0.Min.Y + bbox0.Transform.Origin.Y, downZ) - offsetXY

        bboxXYZ.Max = New XYZ(bbox0.Max.X + bbox0.Transform.Origin.X,
                                      bbox0.Max.Y + bbox0.Transform.Origin.Y, upZ) + offsetXY
        V3D.SetSectionBox(bboxXYZ)

        t3.Commit()
        ' Committing before restarting lets the document regenerate, so the section-box element's
        ' bounding box matches the new extents when it is compared below.
        t3.Start()


        If (bShowBox = False) Then

            '收集边界框
            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc, V3D.Id)
            Dim AnnotationSymbol = collector.OfCategory(BuiltInCategory.OST_PRSectionBox)
            Dim setelemsSB As ICollection(Of Element) = AnnotationSymbol.ToElements()
            For Each elem As Element In setelemsSB

                Dim boxV3d As BoundingBoxXYZ = elem.get_BoundingBox(V3D)
                ' The box element is identified by matching both corners to bboxXYZ within 0.0001.
                ' Only the first match is added.
                If PeltaTia.PipeElemCommonClass.IsSameXYZ(boxV3d.Min, bboxXYZ.Min, 0.0001) AndAlso PeltaTia.PipeElemCommonClass.IsSameXYZ(boxV3d.Max, bboxXYZ.Max, 0.0001) Then
                    elemIds.Add(elem.Id)
                    Exit For

                End If
            Next

        End If

        ' The Integer count converts to True when it is nonzero. With an empty list nothing is
        ' hidden and an empty transaction is committed.
        If (elemIds.Count) Then

            RevitLib.RevitClass.HideElements(doc, V3D, elemIds)

        End If

        t3.Commit()

    End Sub

End Class
