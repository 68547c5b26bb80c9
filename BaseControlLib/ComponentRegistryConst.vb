' BaseControlLib.ComponentRegistryConst: written from its caller (the library is absent from the first commit).
''' <summary>Identifiers under which the program registers its panes with the host.</summary>
Public NotInheritable Class ComponentRegistryConst
    Private Sub New()
    End Sub

    ''' <summary>
    ''' The dockable pane of the calculation's exception (comparison) view, as 058's SingleCalcComparison looks it
    ''' up. The library's own value is not in the tree; this one is the library's, and a pane must be registered
    ''' under it before it can be shown.
    ''' </summary>
    Public Const EXCEPTIONVIEW_GUID As String = "5C0F2A7E-3B61-4D8E-9A47-1E6B8D2F4C93"
End Class
