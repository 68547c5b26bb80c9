' Answers Revit's family-load callbacks so that a family already present is always reloaded.
' Existing parameter values are overwritten only when the flag, True by default, says so. For
' shared nested families, the version from the family being loaded is used.
Imports Autodesk.Revit.DB

Public Class ProjectFamLoadOption
    Implements IFamilyLoadOptions
    Dim IsOverwrite As Boolean = True
    Sub New()

    End Sub
    Sub New(ByVal IsOverwrite As Boolean)
        Me.IsOverwrite = IsOverwrite
    End Sub

    Private Function OnFamilyFound(familyInUse As Boolean, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnFamilyFound
        overwriteParameterValues = IsOverwrite
        Return True
    End Function

    Private Function OnSharedFamilyFound(sharedFamily As Family, familyInUse As Boolean, ByRef source As FamilySource, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnSharedFamilyFound
        source = FamilySource.Family
        overwriteParameterValues = IsOverwrite
        Return True
    End Function
End Class
