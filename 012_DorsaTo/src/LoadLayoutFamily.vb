''' <summary>
''' 载入放置族
''' </summary>
Public Class LoadLayoutFamily

    ''' <summary>
    ''' 获取能放置的族类型
    ''' </summary>
    Public Function GetFamilySymbol(ByVal document As Autodesk.Revit.DB.Document, ByVal familName As String) As Autodesk.Revit.DB.FamilySymbol
        ' Searches every Family element in the document for the first whose Name equals familName
        ' exactly and case-sensitively. For example, "X" matches a family named "X" but not "X1".
        ' It returns Nothing when no family matches.
        Dim collector = New Autodesk.Revit.DB.FilteredElementCollector(document)
        Dim families = collector.OfClass(GetType(Autodesk.Revit.DB.Family)).ToElements()
        Dim listfamily As New List(Of Autodesk.Revit.DB.Element)
        Dim FamilySymbol As Autodesk.Revit.DB.FamilySymbol = Nothing
        For Each family As Autodesk.Revit.DB.Family In families
            If family.Name.Equals(familName) Then
                ' Delegates to the overload below, so the symbol is picked and activated the same
                ' way as after a fresh load.
                FamilySymbol = GetFamilySymbol(document, family)
                Exit For
            End If
        Next
        Return FamilySymbol
    End Function

    ''' <summary>
    ''' 获取能放置的族类型
    ''' </summary>
    Public Function GetFamilySymbol(ByVal document As Autodesk.Revit.DB.Document, ByVal familyItem As Autodesk.Revit.DB.Family) As Autodesk.Revit.DB.FamilySymbol
        Dim listfamilySymbol As New List(Of Autodesk.Revit.DB.Element)
        Dim FamilySymbol As Autodesk.Revit.DB.FamilySymbol = Nothing
        Try
            ' If getting the symbols throws, the list stays empty and the method returns Nothing.
            listfamilySymbol = PeltaTia.RevitCommonClass.GetFamilySymbols(familyItem)
        Catch ex As Exception

        End Try
        ' An empty list yields Nothing, which the caller reports as a failed or missing family.
        If listfamilySymbol.Count = 0 Then Return FamilySymbol
        FamilySymbol = TryCast(listfamilySymbol(0), Autodesk.Revit.DB.FamilySymbol)
        ' Only the first symbol is used. It is activated because placing an inactive symbol fails,
        ' and this call needs the caller's open transaction.
        FamilySymbol.Activate()
        Return FamilySymbol
    End Function
End Class
