' ReportFunc: the report's helper for the storeys' building areas; absent from the tree, written from its caller
' (ReportBaseClass.FirstPrint, the 建筑面积 lines of the 工程概况 page) with only the member that it calls.
Imports RebarEngine

Public Class ReportFunc
    ''' <summary>
    ''' 建筑面积 of each storey, keyed by the storey's Index. The areas are the building-area regions that the host hands
    ''' the open report window (NewReport.Getinfo, command ReadJZMJ: region id to area in m², 构件, 来源 and the
    ''' elevation of its level in mm); each region counts to the storey nearest its elevation. Every storey has an
    ''' entry, 0 where no region lies, or when no report window is open.
    ''' </summary>
    Public Shared Function GetJZArea() As Dictionary(Of Integer, Double)
        Dim result As New Dictionary(Of Integer, Double)
        Dim levels As List(Of CalLevel) = PubModule.CalDoc.LevelMgr.GetLevels
        For Each pLevel As CalLevel In levels
            result(pLevel.Index) = 0
        Next
        If levels.Count = 0 Then Return result

        Dim reportForm As Object = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "NewReport")
        If reportForm Is Nothing Then Return result
        Dim regions As Object = Nothing
        reportForm.Getinfo(regions)
        Dim dic = TryCast(regions, Dictionary(Of String, List(Of String)))
        If dic Is Nothing Then Return result

        For Each region In dic.Values
            If region.Count < 4 OrElse Not IsNumeric(region(0)) OrElse Not IsNumeric(region(3)) Then Continue For
            ' CalLevel.Elevation is in metres, the region's level elevation in millimetres.
            Dim elevation As Double = CDbl(region(3)) / 1000
            Dim pLevel As CalLevel = levels.OrderBy(Function(l) Math.Abs(l.Elevation - elevation)).First()
            result(pLevel.Index) += CDbl(region(0))
        Next
        Return result
    End Function
End Class
