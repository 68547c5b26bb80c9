' What BranchPipeSupportForm calls and the tree lacks: fitting the support placed at the middle of a branch pipe.
Imports Autodesk.Revit.DB
Partial Class BranchPipeSupportForm
    ''' <summary>
    ''' The middle support takes its height from the floor or level above its point, as the end supports do.
    ''' </summary>
    Private Sub ChangeCenterInstance(ins As FamilyInstance, doc As Document, instancePos As XYZ)
        ChangeEndInstance(ins, doc, instancePos)
    End Sub
End Class
