' RebarEngine.SteelModuleDb: one bar line of a member's rebar results (a row of the result store). Absent from the tree;
' written from its callers, with only the members that the files in the build use: 027's ModifyComment writes the
' line's Th text into the comments of the model bars it stands for. Partial, so the store's other fields can stand
' beside it as their users join.

Partial Public Class SteelModuleDb
    ''' <summary>The line's Th text, as the result lists show and edit it (empty until set).</summary>
    Public Property Th As String = ""
End Class
