''' <summary>
''' Answers Revit's prompts when a loaded family already exists in the document, always allowing the
''' reload while keeping existing parameter values.
''' </summary>
Public Class MyFamilyLoadOptions
    Implements Autodesk.Revit.DB.IFamilyLoadOptions

    Private Function OnFamilyFound(ByVal familyInUse As Boolean, ByRef overwriteParameterValues As Boolean) As Boolean Implements Autodesk.Revit.DB.IFamilyLoadOptions.OnFamilyFound
        overwriteParameterValues = False
        ' True lets the load proceed, even when the family is in use.
        Return True
    End Function

    Private Function OnSharedFamilyFound(ByVal sharedFamily As Autodesk.Revit.DB.Family, ByVal familyInUse As Boolean, ByRef source As Autodesk.Revit.DB.FamilySource, ByRef overwriteParameterValues As Boolean) As Boolean Implements Autodesk.Revit.DB.IFamilyLoadOptions.OnSharedFamilyFound
        overwriteParameterValues = False
        ' Shared nested families come from the family being loaded, not the project's copy.
        source = Autodesk.Revit.DB.FamilySource.Family
        Return True
    End Function
End Class
