Imports Autodesk.Revit.DB

' The member of the 2016+ version layer that 030's RevitVersionClass.SetRules hands on to (for 055 PlaneDrawLib's
' slab fill view filters), written from its callers.
Partial Public Class Version2016
    ''' <summary>Sets the rules of a view filter (all must hold).</summary>
    Public Sub SetRules(ByVal p As ParameterFilterElement, ByVal rules As IList(Of FilterRule))
        p.SetRules(rules)
    End Sub
End Class
