''' <summary>
''' The cached predicates of BaseProperty's property lookups (the compiler's closure cache, kept by name in the
''' decompiled files; the first commit lacks the class). Each one matched a ParamProperty by a name kept in the
''' program's hidden string table, which is not in the tree, so none of them matches a property here.
''' </summary>
Friend NotInheritable Class DelegateCache
    Public Shared ReadOnly Instance As New DelegateCache

    Private Sub New()
    End Sub

    Public Function MatchesPropertyNameEight(p As RaldaZa.Az3D.Base.ParamProperty) As Boolean
        Return False
    End Function

    Public Function MatchesPropertyNameEleven(p As RaldaZa.Az3D.Base.ParamProperty) As Boolean
        Return False
    End Function

    Public Function MatchesPropertyNameFive(p As RaldaZa.Az3D.Base.ParamProperty) As Boolean
        Return False
    End Function

    Public Function MatchesPropertyNameFour(p As RaldaZa.Az3D.Base.ParamProperty) As Boolean
        Return False
    End Function

    Public Function MatchesPropertyNameNine(p As RaldaZa.Az3D.Base.ParamProperty) As Boolean
        Return False
    End Function

    Public Function MatchesPropertyNameOne(p As RaldaZa.Az3D.Base.ParamProperty) As Boolean
        Return False
    End Function

    Public Function MatchesPropertyNameSeven(p As RaldaZa.Az3D.Base.ParamProperty) As Boolean
        Return False
    End Function

    Public Function MatchesPropertyNameSix(p As RaldaZa.Az3D.Base.ParamProperty) As Boolean
        Return False
    End Function

    Public Function MatchesPropertyNameTen(p As RaldaZa.Az3D.Base.ParamProperty) As Boolean
        Return False
    End Function

    Public Function MatchesPropertyNameThree(p As RaldaZa.Az3D.Base.ParamProperty) As Boolean
        Return False
    End Function

    Public Function MatchesPropertyNameTwo(p As RaldaZa.Az3D.Base.ParamProperty) As Boolean
        Return False
    End Function

    Public Function NameIsOptionEm(p As RaldaZa.Az3D.Base.ParamProperty) As Boolean
        Return False
    End Function

    Public Function NameIsOptionEn(p As RaldaZa.Az3D.Base.ParamProperty) As Boolean
        Return False
    End Function

End Class
