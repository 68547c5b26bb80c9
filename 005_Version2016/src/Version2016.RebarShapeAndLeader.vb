Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure

' The members of the 2016+ version layer that 030's RevitVersionClass.IsRebarShapeDriven, ComputeDrivingCurves and
' GetLeaderEnd hand on to (for 068 LogoInfomation's 钢筋标记 and its rebar tags, and 024's BeamRebarClass), written from
' their callers.
Partial Public Class Version2016
    ''' <summary>Whether the bar's shape is driven by a rebar shape (not free form).</summary>
    Public Function GetIsRebarShapeDriven(ByVal rebar As Rebar) As Boolean
        Return rebar.IsRebarShapeDriven()
    End Function

    ''' <summary>The curves that drive the shape of a shape-driven bar.</summary>
    Public Function ComputeDrivingCurves(ByVal doc As Document, ByVal rebar As Rebar) As List(Of Curve)
        Return rebar.ComputeDrivingCurves().ToList()
    End Function

    ''' <summary>The end of the tag's (free) leader.</summary>
    Public Function GetLeaderEnd(ByVal doc As Document, ByVal resultTab As IndependentTag) As XYZ
        Return resultTab.LeaderEnd
    End Function
End Class
