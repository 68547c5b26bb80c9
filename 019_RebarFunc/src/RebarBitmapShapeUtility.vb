' Turns rebar geometry into an integer bitmap shape id. Each overload builds a 2D collection with
' DrawBitmapClass.TransformRebarTo2D, passes it to RebarProperUtility.GetBitmapId and returns that
' id. The overloads differ only in their input: a placed Rebar with curves and hook data, a Rebar
' alone, bare curves with hook data, or a RebarInSystem.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI

Public Class RebarBitmapShapeUtility
    Private Shared BitmapCol As Collection
    Private Shared RebarBitMapShapeCol As New Collection
    ''' <summary>
    ''' Hook orientations default to Left at both ends when the caller omits them.
    ''' </summary>
    Shared Function GetBitmapIdOfTheGraphy(ByVal doc As Document, ByVal rebar As Rebar, ByVal listCurve As List(Of Curve), ByVal sHookAng As Double, ByVal eHookAng As Double, Optional ByVal sHookOri As RebarHookOrientation = RebarHookOrientation.Left, Optional ByVal eHookOri As RebarHookOrientation = RebarHookOrientation.Left) As Integer
        Dim BitCol = Func.DrawBitmapClass.TransformRebarTo2D(doc, rebar, listCurve, sHookAng, eHookAng, sHookOri, eHookOri)
        Return RebarEngine.RebarProperUtility.GetBitmapId(BitCol)
    End Function
    ''' <summary>
    ''' No curves or hook values are passed, so the transform gets only the document and the bar.
    ''' </summary>
    Shared Function GetBitmapIdOfTheGraphy(ByVal doc As Document, ByVal rebar As Rebar) As Integer
        Dim BitCol = Func.DrawBitmapClass.TransformRebarTo2D(doc, rebar)
        Dim bitmapId = RebarEngine.RebarProperUtility.GetBitmapId(BitCol)
        Return bitmapId
    End Function
    ''' <summary>
    ''' No document or bar is involved, so the id depends only on the curves and hook values given.
    ''' </summary>
    Shared Function GetBitmapIdOfTheGraphy(ByVal listCurve As List(Of Curve), ByVal sHookAng As Double, ByVal eHookAng As Double, Optional ByVal sHookOri As RebarHookOrientation = RebarHookOrientation.Left, Optional ByVal eHookOri As RebarHookOrientation = RebarHookOrientation.Left) As Integer
        Dim BitCol = Func.DrawBitmapClass.TransformRebarTo2D(listCurve, sHookAng, eHookAng, sHookOri, eHookOri)
        Return RebarEngine.RebarProperUtility.GetBitmapId(BitCol)
    End Function
    Shared Function GetBitmapIdOfTheGraphy(ByVal doc As Document, ByVal rebar As RebarInSystem) As Integer
        Dim BitCol = Func.DrawBitmapClass.TransformRebarTo2D(doc, rebar)
        Return RebarEngine.RebarProperUtility.GetBitmapId(BitCol)
    End Function
End Class
