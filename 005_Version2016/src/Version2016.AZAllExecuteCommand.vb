Imports Autodesk.Revit.DB

' The member of the 2016+ version layer that 030's RevitVersionClass hands on to for the shared parameters that 041
' RabarPropertySetting (and 012, 013, 015, 069) create, written from their callers: the options of a new shared
' parameter of the given name. Before 2022 a parameter's kind is a ParameterType; the callers store marks and
' numbers written as text, so the parameter is a text one.
Partial Public Class Version2016
    Public Function ExternalDefinitionCreationOptions(name As String) As ExternalDefinitionCreationOptions
        Return New ExternalDefinitionCreationOptions(name, ParameterType.Text)
    End Function
End Class
