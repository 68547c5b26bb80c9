' Creates a named isometric 3D view, then crops it to a height band and hides elements in it.
' Create3DView picks the first 3D view family type and looks for an existing view of that name
' through GetView3D. Inside one transaction it replaces that view, names the new view, and makes
' every category it can visible. SetBox takes such a view and, in one transaction, sets the
' section box. In a second transaction it hides the given ids and, optionally, the section box
' element.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Public Class Part3DViewClass
    Public Shared Function Create3DView(doc As Autodesk.Revit.DB.Document, Name As String, Optional bOver As Boolean = True) As Autodesk.Revit.DB.View3D

        Dim ID As Autodesk.Revit.DB.ElementId = Nothing
        ' ID stays Nothing when the document has no 3D view family type.
        For Each elem As Element In (New FilteredElementCollector(doc)).OfClass(GetType(ViewFamilyType)).ToElements
            Dim vft As ViewFamilyType = TryCast(elem, ViewFamilyType)
            If (vft IsNot Nothing AndAlso vft.ViewFamily = ViewFamily.ThreeDimensional) Then
                ID = vft.Id
                Exit For
            End If
        Next

        Dim v3D As Autodesk.Revit.DB.View3D = GetView3D(doc, Name)
        ' When the view with that name is already active, it is returned as it stands and no
        ' transaction is opened.
        If v3D IsNot Nothing AndAlso doc.ActiveView.Id = v3D.Id Then Return doc.ActiveView

        Dim V3 As Autodesk.Revit.DB.View3D = Nothing

        Dim trans As New Transaction(doc, "New View3D")
        trans.Start()
        Try
            If v3D IsNot Nothing Then
                ' When bOver is true, the old view is deleted without asking. When it is false,
                ' the user is asked, and declining returns Nothing and keeps the old view.
                If bOver Then
                    doc.Delete(v3D.Id)
                Else
                    If TaskDialog.Show("提示：", Name & " 已存在！是否覆盖该视图？", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No) = TaskDialogResult.Yes Then
                        doc.Delete(v3D.Id)
                    Else
                        Return Nothing
                    End If
                End If
            End If

            Dim dats As IList(Of Autodesk.Revit.DB.Element) = (New Autodesk.Revit.DB.FilteredElementCollector(doc, doc.ActiveView.Id)).ToElements
            V3 = View3D.CreateIsometric(doc, ID)
            Dim dats1 As IList(Of Autodesk.Revit.DB.Element) = (New Autodesk.Revit.DB.FilteredElementCollector(doc, V3.Id)).ToElements

            V3.Name = Name


            Dim para As Parameter = V3.Parameter(BuiltInParameter.VIEW_DISCIPLINE)
            If para IsNot Nothing Then para.Set(New ElementId(-1))

            Dim para1 As Parameter = V3.Parameter(BuiltInParameter.VIEW_DETAIL_LEVEL)
            If para1 IsNot Nothing Then
                ' Detail level is written only when the parameter is editable. A missing or
                ' read-only parameter is skipped rather than failing the transaction.
                If Not para1.IsReadOnly Then para1.Set(4095)
            End If


            ' A category that can't be shown is skipped, so the loop still reaches the rest.
            For Each Category As Category In doc.Settings.Categories
                Try
                    RevitLibIxreVik.RevitVersionClass.SetVisibility(V3, Category, True)
                Catch ex As Exception

                End Try
            Next

        Catch
            trans.RollBack()
            Throw
        Finally
            ' This commit also runs on an early Return, before any change has been made; after an
            ' exception the transaction has already been rolled back.
            If trans.GetStatus() = TransactionStatus.Started Then trans.Commit()
        End Try
        Return V3
    End Function


    Private Shared Function GetView3D(doc As Autodesk.Revit.DB.Document, name As String) As View3D
        Dim collector1 As New FilteredElementCollector(doc)
        Dim collection1 = collector1.OfClass(GetType(View3D))
        For Each dat1 As View3D In collection1.ToElements
            If dat1.Name = name Then

                Return dat1

            End If
        Next
        Return Nothing
    End Function


    Public Shared Sub SetBox(doc As Autodesk.Revit.DB.Document, V3D As Autodesk.Revit.DB.View3D, elemIds As List(Of Autodesk.Revit.DB.ElementId), downZ As Double, upZ As Double, bShowBox As Boolean)
        Dim trans As New Transaction(doc, "Part3DView")
        trans.Start()

        ' Turns on the crop region, then builds the new box from the view's current section box.
        V3D.Parameter(BuiltInParameter.VIEWER_CROP_REGION).Set(1)
        Dim BoxO = V3D.GetSectionBox
        Dim box As New BoundingBoxXYZ
        Dim vec1 As XYZ = New XYZ(2, 2, 0)
        ' X and Y of the current box are shifted by its transform origin, and Z is replaced by
        ' downZ and upZ. Then 2 is subtracted from Min and added to Max in X and Y. For example,
        ' Min.X 10 with origin X 5 gives 15 − 2 = 13, while Min.Z is exactly downZ because vec1
        ' has Z 0.
        box.Min = New XYZ(BoxO.Min.X + BoxO.Transform.Origin.X, BoxO.Min.Y + BoxO.Transform.Origin.Y, downZ) - vec1
        box.Max = New XYZ(BoxO.Max.X + BoxO.Transform.Origin.X, BoxO.Max.Y + BoxO.Transform.Origin.Y, upZ) + vec1
        V3D.SetSectionBox(box)

        trans.Commit()


        ' The same Transaction object is started again, so the new section box is committed before
        ' its element's bounding box is read below.
        trans.Start()
        If Not bShowBox Then
            Dim elems As ICollection(Of Element) = New FilteredElementCollector(doc, V3D.Id).OfCategory(BuiltInCategory.OST_SectionBox).ToElements
            For Each elem As Element In elems
                Dim Box1 As BoundingBoxXYZ = elem.BoundingBox(V3D)
                ' The section box element is found by its bounding box in this view matching the
                ' box just set. The first match is appended to the caller's elemIds list.
                If ComponentFunctionLib.GeometryMath.IsSameXYZ(Box1.Min, box.Min) AndAlso ComponentFunctionLib.GeometryMath.IsSameXYZ(Box1.Max, box.Max) Then
                    elemIds.Add(elem.Id)
                    Exit For
                End If
            Next
        End If

        ' Count is used as a Boolean, so HideElements runs only when at least one id is present.
        If elemIds.Count Then
            RevitLibIxreVik.RevitClass.HideElements(doc, V3D, elemIds)
        End If

        trans.Commit()
    End Sub

End Class
