' Answers Revit when a family being loaded already exists in the document, telling it to go ahead
' and overwrite the existing parameter values.
Imports Autodesk.Revit.DB

''' <summary>
''' 载入族时覆盖已有族及其参数值
''' </summary>
Public Class DefaultFamilyLoadOptions
    Implements IFamilyLoadOptions

    Public Function OnFamilyFound(familyInUse As Boolean, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnFamilyFound
        overwriteParameterValues = True
        Return overwriteParameterValues
    End Function

    Public Function OnSharedFamilyFound(sharedFamily As Family, familyInUse As Boolean, ByRef source As FamilySource, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnSharedFamilyFound
        ' Nested shared families take the version from the file being loaded, not the project's
        ' copy.
        source = FamilySource.Family
        overwriteParameterValues = True
        Return overwriteParameterValues
    End Function
End Class
