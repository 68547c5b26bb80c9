' Shows a single Revit element in its own isometric 3D view and wraps that view in a
' PreviewControl for display. PreviewElemShow creates the view on first use, hides everything that
' can be hidden in it, and then unhides the requested element. The view and control are kept in
' fields, so later calls only change what is visible. DeleteView removes the view from the
' document. Each public method opens its own transaction on the document passed to the
' constructor.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class PreviewFamilyClass
    Sub New(doc As Document)
        mDoc = doc
    End Sub
    Private mDoc As Document
    Private new3DView As View3D
    Private mPreviewControl As PreviewControl
    Public Function PreviewElemShow(elem As Element) As PreviewControl
        ' The previous control is disposed here and rebuilt after the transaction, so each call
        ' returns a fresh control bound to the current view.
        If (mPreviewControl IsNot Nothing) Then mPreviewControl.Dispose() : mPreviewControl = Nothing

        Dim t As New Transaction(mDoc, "ElteNex")

        Try

            t.Start()


            If (new3DView Is Nothing) Then
                new3DView = Create3DView("零件预览")
            End If
            Dim elems As New List(Of ElementId)
            ' The view-scoped collector yields only elements visible in this view; of those, only
            ' ones that can be hidden there are collected.
            For Each item As Element In New FilteredElementCollector(mDoc, new3DView.Id).ToElements
                If (item.CanBeHidden(new3DView)) Then elems.Add(item.Id)
            Next
            If (elems.Count > 0) Then
                new3DView.HideElements(elems)
                ' Cleared so that the same list can carry just the target element's id to
                ' UnhideElements.
                elems.Clear()
            End If


            If (elem IsNot Nothing) Then
                elems.Add(elem.Id)
                new3DView.UnhideElements(elems)
            End If

        Catch ex As Exception
            ' A rollback can undo the view's creation, so an invalidated reference is dropped and
            ' the next call creates the view again.
            If (t.GetStatus() = TransactionStatus.Started) Then t.RollBack()
            If (new3DView IsNot Nothing AndAlso Not new3DView.IsValidObject) Then new3DView = Nothing
            TaskDialog.Show("错误提示", ex.Message)
        Finally
            ' The transaction is committed only if it is still open, which means no exception
            ' rolled it back.
            If (t.GetStatus() = TransactionStatus.Started) Then t.Commit()



        End Try
        ' If no view could be made, no control is built and Nothing is returned.
        If (mPreviewControl Is Nothing AndAlso new3DView IsNot Nothing) Then mPreviewControl = New PreviewControl(mDoc, new3DView.Id)

        Return mPreviewControl
    End Function
    Public Sub DeleteView()
        Dim t As New Transaction(mDoc, "删除预览视图")

        Try

            t.Start()


            ' Only a view that still exists in the document is deleted.
            If (new3DView IsNot Nothing AndAlso new3DView.IsValidObject) Then
                mDoc.Delete(new3DView.Id)
            End If


        Catch ex As Exception


        Finally
            If (t.GetStatus() = TransactionStatus.Started) Then t.Commit()


        End Try
    End Sub

    ''' <summary>
    ''' Must run inside an open transaction. It uses the first 3D ViewFamilyType found and replaces
    ''' any 3D view that has the same name. Without a prompt when bOver is True, or after a Yes/No
    ''' prompt otherwise. It returns Nothing if the user declines or the view cannot be created.
    ''' </summary>
    Private Function Create3DView(Name As String, Optional bOver As Boolean = True) As View3D

        '确定3维视图类型
        Dim ViewTypeId As ElementId = Nothing
        Dim cltViewType As IList(Of Element) = (New FilteredElementCollector(mDoc)).OfClass(GetType(ViewFamilyType)).ToElements()
        For Each viewTp As Element In cltViewType
            Dim type As ViewFamilyType = TryCast(viewTp, ViewFamilyType)
            If (type IsNot Nothing) Then
                If (type.ViewFamily = ViewFamily.ThreeDimensional) Then
                    ViewTypeId = type.Id
                    Exit For
                End If
            End If
        Next

        Dim view3D1 As View3D = GetView3D(Name)
        ' If the same-named view is the active one, it is reused instead of being deleted.
        If (view3D1 IsNot Nothing AndAlso mDoc.ActiveView.Id = view3D1.Id) Then
            Return TryCast(mDoc.ActiveView, View3D)
        End If

        Dim view3D As View3D = Nothing

        Try
            '删除已存在的
            If (view3D1 IsNot Nothing) Then
                If (bOver = True) Then
                    mDoc.Delete(view3D1.Id)
                Else
                    If (TaskDialog.Show("确定删除", Name & "已存在确定是否要覆盖", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No) = TaskDialogResult.Yes) Then
                        mDoc.Delete(view3D1.Id)
                    Else
                        Return Nothing
                    End If
                End If
            End If

            '创建新的3D视图并重命名
            view3D = View3D.CreateIsometric(mDoc, ViewTypeId)
            view3D.Name = Name

            Dim para As Parameter = view3D.get_Parameter(CType(-1005176, BuiltInParameter))
            If (para IsNot Nothing) Then
                para.Set(New ElementId(-1))
            End If

            Dim tmp As Parameter = view3D.get_Parameter(BuiltInParameter.VIEW_DISCIPLINE)
            '设置可见性
            If (tmp IsNot Nothing AndAlso tmp.IsReadOnly = False) Then
                tmp.Set(4095)
            End If
            view3D.DetailLevel = ViewDetailLevel.Fine
            view3D.PartsVisibility = PartsVisibility.Unset
            view3D.DisplayStyle = DisplayStyle.ShadingWithEdges

        Catch ex As Exception
            TaskDialog.Show("尝试删除已存在的失败", ex.Message)

        Finally

        End Try
        Return view3D
    End Function


    ''' <summary>
    ''' Scans all 3D views and returns the first one whose name equals the argument, or Nothing if
    ''' none does.
    ''' </summary>
    Private Function GetView3D(name As String) As View3D
        Dim flt As FilteredElementCollector = (New FilteredElementCollector(mDoc)).OfClass(GetType(View3D))
        For Each view As View3D In flt.ToElements
            If (view.Name = name) Then Return view
        Next
        Return Nothing
    End Function
End Class
