''' <summary>
''' The tips window that the classification window's tips button opens (AZClassificationSortShow3DFrm and its other
''' version). Absent from the first commit, and so is its text: a plain window with nothing of its own to show,
''' shown modeless on top by its callers.
''' </summary>
Public Class SkillsFrm
    Inherits Form

    Public Sub New()
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Size = New Size(420, 300)
    End Sub
End Class
