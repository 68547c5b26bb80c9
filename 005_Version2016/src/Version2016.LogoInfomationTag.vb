Imports Autodesk.Revit.DB

' The members of the 2016+ version layer that 030's RevitVersionClass.SetLeaderEnd/SetLeaderElbow hand a tag's leader
' points on to (for 068 LogoInfomation's rebar tags), written from their callers.
Partial Public Class Version2016
    ''' <summary>Puts the end of the tag's (free) leader at the point.</summary>
    Public Sub SetLeaderEnd(doc As Document, resultTab As IndependentTag, LeaderEnd As XYZ)
        resultTab.LeaderEnd = LeaderEnd
    End Sub

    ''' <summary>Puts the elbow of the tag's leader at the point.</summary>
    Public Sub SetLeaderElbow(doc As Document, resultTab As IndependentTag, LeaderElbow As XYZ)
        resultTab.LeaderElbow = LeaderElbow
    End Sub
End Class
