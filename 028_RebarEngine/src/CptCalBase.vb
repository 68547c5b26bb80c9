' RebarEngine.CptCalBase: the base of the engine's rebar calculators (one per component class, made by
' CalculateDocumentBase.CreateCptCalBase); absent from the tree, written from its callers (027 CalculateDocument,
' RebarCalcClass) with only the members whose work they show. The calculation itself (Calc and the results it
' stores) is the engine's rebar rules, which the tree lacks, and is not written here.

Public MustInherit Class CptCalBase
    ''' <summary>The element the calculator works on.</summary>
    Public Property CBase As Calculate.CalBase
    ''' <summary>The component class it calculates as (类别).</summary>
    Public Property ClassName As String = ""
End Class
