' Load options that let Revit reload a family already in the project, keeping the project's
' parameter values.
Imports Autodesk.Revit.DB

Public Class OverwriteFamilyLoadOptions
    Implements IFamilyLoadOptions

    Private Function IFamilyLoadOptions_OnFamilyFound(familyInUse As Boolean, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnFamilyFound
        overwriteParameterValues = False
        Return True
    End Function
    Private Function IFamilyLoadOptions_OnSharedFamilyFound(sharedFamily As Family, familyInUse As Boolean, ByRef source As FamilySource, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnSharedFamilyFound
        overwriteParameterValues = False
        ' For a shared nested family, the version inside the family being loaded is used.
        source = FamilySource.Family
        Return True
    End Function
End Class
