Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure

' The members of the 2016+ version layer that 030's RevitVersionClass hands on to for 031 RebarComponenProper's
' vertical joints (竖向连接): whether a bar is free form, and a coupler on the end of a bar. Written from those callers.
Partial Public Class Version2016
    Public Function IsRebarFreeForm(ByVal r As Rebar) As Boolean
        Return r.IsRebarFreeForm()
    End Function

    ''' <summary>The end iEnd (0 start, 1 end) of the bar, as a coupler takes it.</summary>
    Public Function CreateRebarReinforcementData(ByVal rebarId As ElementId, ByVal iEnd As Integer) As ReinforcementData
        Return RebarReinforcementData.Create(rebarId, iEnd)
    End Function

    Public Function CreateRebarCoupler(ByVal doc As Document, ByVal typeId As ElementId, ByVal pFirstData As ReinforcementData, ByVal pSecondData As ReinforcementData, ByRef [error] As RebarCouplerError) As RebarCoupler
        Return RebarCoupler.Create(doc, typeId, pFirstData, pSecondData, [error])
    End Function
End Class
