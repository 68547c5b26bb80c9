Imports Autodesk.Revit.DB

' The members of the 2016+ version layer that 030's RevitVersionClass hands 069 CADIntoLibIxreVik's conversions to,
' written from their callers: a railing along a path (栏杆转化, RailingCreate) and a duct between two points (the air
' terminal's connecting duct of 风口转化, CreateDuct); these releases make them with Railing.Create and Duct.Create.
Partial Public Class Version2016
    ''' <summary>A railing of the type along the path, on the level.</summary>
    Public Shared Function RailingCreate(doc As Document, CurveLoop As CurveLoop, RailingType As Architecture.RailingType, level As Level) As Architecture.Railing
        Return Architecture.Railing.Create(doc, CurveLoop, RailingType.Id, level.Id)
    End Function

    ''' <summary>A duct of the type (a duct type) and the system type between the points, on the level.</summary>
    Public Shared Function CreateDuct(m_doc As Document, systemTypeId As ElementId, type As Element, levelId As ElementId, startPoint As XYZ, endPoint As XYZ) As MEPCurve
        Return Mechanical.Duct.Create(m_doc, systemTypeId, type.Id, levelId, startPoint, endPoint)
    End Function
End Class
