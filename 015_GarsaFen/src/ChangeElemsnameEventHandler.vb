' Implements a Revit external event handler whose Execute body performs no action, so raising its
' event changes nothing. It keeps a list of type and element groups in AllElems. Its private
' helper returns an existing type of the same class, category, family and name, or else duplicates
' the given type under the new name.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Public Class ChangeElemsnameEventHandler
    Implements IExternalEventHandler
    Public AllElems As New List(Of ChangeElemsName.TypeAndElems)

    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
    End Sub
    Private Function ElementTypeDuplicate(ByVal doc As Document, ByVal type As ElementType, ByVal newName As String) As ElementType
        Dim types As IList(Of Element) = New FilteredElementCollector(doc) _
                .OfClass(type.GetType).OfCategoryId(type.Category.Id).ToElements
        'check whether the type name of current family is in types collection or not.
        For Each e As Element In types
            If newName = e.Name Then
                Dim et As ElementType = e
                If type.FamilyName = et.FamilyName Then
                    Return e
                End If
            End If
        Next
        '如果没有找到newName字符串，则复制new一个新的名字
        Dim newType As ElementType = type.Duplicate(newName)
        Return newType
    End Function
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function
End Class
