''' <summary>
''' Single-method contract through which callers pass any object to the implementer's ChangeModel.
''' </summary>
Public Interface IModelChangeUpdata
    Sub ChangeModel(ByVal obj As Object)
End Interface
