' RebarEngine.ICustomElementBase and CustomElementManager: the model's elements as the engine knows them (the host part
' wraps each element, 019's RebarFunc.CustomElement) and the list of them that a calculation run works on; absent from
' the tree, written from their callers (027 CalculateDocument, 031 RebarCalCopy/RebarInfoCopy), with only the members
' that they use.

''' <summary>自定义构件: an element of the model (Elem, the host's object), its id and its component class.</summary>
Public Interface ICustomElementBase
    ReadOnly Property Elem As Object
    ReadOnly Property Id As Integer
    ReadOnly Property ClassName As String
End Interface

''' <summary>
''' 构件管理: the elements of a calculation run, found by id or by component class in the order they were added.
''' </summary>
Public Class CustomElementManager
    Private ReadOnly mList As New List(Of ICustomElementBase)
    Private ReadOnly mById As New Dictionary(Of Integer, ICustomElementBase)

    ''' <summary>Adds an element; one added again under the same id takes the place of the earlier one.</summary>
    Public Sub AddCustomElement(pElem As ICustomElementBase)
        Dim old As ICustomElementBase = Nothing
        If mById.TryGetValue(pElem.Id, old) Then mList.Remove(old)
        mById(pElem.Id) = pElem
        mList.Add(pElem)
    End Sub

    ''' <summary>The element with this id; Nothing when it was not added.</summary>
    Public Function GetCustomBoxById(id As Integer) As ICustomElementBase
        Dim pElem As ICustomElementBase = Nothing
        mById.TryGetValue(id, pElem)
        Return pElem
    End Function

    ''' <summary>The elements of this component class (类别, such as 纵筋).</summary>
    Public Function FilterElemByClassName(className As String) As List(Of ICustomElementBase)
        Return mList.Where(Function(e) e.ClassName = className).ToList()
    End Function
End Class
