Imports Autodesk.Revit.DB

' The members of the 2016+ version layer that 030's RevitVersionClass hands a dimension type's unit format to (for 068
' LogoInfomation's 构件尺寸, which restyles the type of the dimensions it draws), written from their callers.
Partial Public Class Version2016
    ''' <summary>The format of the type's measured values.</summary>
    Public Function GetUnitsFormatOptions(ByVal DimensionType As DimensionType) As FormatOptions
        Return DimensionType.GetUnitsFormatOptions()
    End Function

    ''' <summary>Gives the type the format of its measured values.</summary>
    Public Sub SetUnitsFormatOptions(ByVal DimensionType As DimensionType, ByVal f As FormatOptions)
        DimensionType.SetUnitsFormatOptions(f)
    End Sub

    ''' <summary>Makes the format the type's own instead of the project's, so that its callers' accuracy holds.</summary>
    Public Sub SetFormatOptions(ByRef f As FormatOptions)
        f.UseDefault = False
    End Sub
End Class
