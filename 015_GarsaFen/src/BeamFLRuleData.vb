' Plain data holder for one beam rule: a check flag, name, three integer settings and a Revit
' Family.
Imports Autodesk.Revit.DB

Public Class BeamFLRuleData
    Public bCheck As Boolean = False
    Public Name As String = "FL"
    Public H As Integer = 200
    Public B As Integer = -5555
    Public Bottom As Integer = 0
    Public BeamFamily As Family = Nothing
End Class
