' Revit selection filter that admits an element only when its exact runtime type has been
' registered and, if a category list was given for that type, its category Id is in that list.
' Types are registered through the constructors or AddType, each of which writes to both _typeList
' and _dicAllow. Only _dicAllow decides AllowElement, and every reference is allowed.
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Public Class SelectFilter
    Implements ISelectionFilter
    Private _typeList As List(Of Type)
    ''' <summary>
    ''' Maps each registered type to its allowed categories; a Nothing list lets every category of
    ''' that type pass.
    ''' </summary>
    Private _dicAllow As New Dictionary(Of Type, List(Of Category))

    Public Sub New(elementType As Type, category As List(Of Category))
        _typeList = New List(Of Type)
        _typeList.Add(elementType)
        _dicAllow.Add(elementType, category)
    End Sub
    ''' <param name="elementTypeList">不同类型</param>
    Public Sub New(elementTypeList As List(Of Type))
        _typeList = elementTypeList
        For Each item In elementTypeList
            _dicAllow.Add(item, Nothing)
        Next
    End Sub
    Public Sub New()
        _typeList = New List(Of Type)
    End Sub


    Public Sub AddType(elementType As Type, Optional category As List(Of Category) = Nothing)
        If _typeList Is Nothing Then _typeList = New List(Of Type)
        _typeList.Add(elementType)
        ' Dictionary.Add throws if the same type is registered twice, so each type can be added
        ' only once per filter.
        _dicAllow.Add(elementType, category)
    End Sub

    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' The lookup uses the element's exact runtime type, so a subclass of a registered type is
        ' rejected.
        If _dicAllow.ContainsKey(elem.GetType) Then
            If _dicAllow(elem.GetType) IsNot Nothing Then
                If _dicAllow(elem.GetType).Exists(Function(c) c.Id = elem.Category.Id) Then
                    Return True
                End If
            Else
                Return True
            End If

        End If
        Return False

    End Function

    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
