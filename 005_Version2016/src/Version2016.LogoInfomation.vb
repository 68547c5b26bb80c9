Imports Autodesk.Revit.DB

' The member of the 2016+ version layer that 030's RevitVersionClass.GetCADVersion hands on to (for 068
' LogoInfomation's DWG export), written from its callers.
Partial Public Class Version2016
    ''' <summary>
    ''' The DWG file version that a CAD version name ("AutoCAD 2010", "AutoCAD 2013 DWG" …) names: the newest
    ''' format not newer than its year; the host's default for a name without a year.
    ''' </summary>
    Public Function GetCADVersion(ByVal CadVersion As String) As ACADVersion
        Dim m = System.Text.RegularExpressions.Regex.Match(If(CadVersion, ""), "(19|20)\d\d")
        If Not m.Success Then Return ACADVersion.Default
        Dim year = CInt(m.Value)
        If year >= 2018 Then Return ACADVersion.R2018
        If year >= 2013 Then Return ACADVersion.R2013
        If year >= 2010 Then Return ACADVersion.R2010
        If year >= 2007 Then Return ACADVersion.R2007
        If year >= 2004 Then Return ACADVersion.R2004
        Return ACADVersion.R2000
    End Function
End Class
