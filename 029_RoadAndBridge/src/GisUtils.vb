Imports System.Globalization
Imports System.IO
Imports Autodesk.Revit.DB

''' <summary>
''' The reading of surveyed route points for SetDrawingClass (布线). The class is not in the tree; it is written from
''' that one caller. changpt asks for a point file and gives its points in Revit's internal feet, in the file's order:
''' a text file with one point a line, its coordinates in metres separated by commas, spaces or tabs. Of the numbers
''' on a line the last three are x, y and elevation (a point number or code before them is passed over), or the
''' only two are x and y; a line with fewer than two numbers (a header) is passed over. Without elevations
''' (isGetHeight False) every point lies at 0. Nothing when the dialog is cancelled.
''' </summary>
Public NotInheritable Class GisUtils
    Private Const FT_PER_M As Double = 1000 / 304.8

    Private Sub New()
    End Sub

    Public Shared Function changpt(ByVal isGetHeight As Boolean) As List(Of XYZ)
        Using ofd As New OpenFileDialog()
            ofd.Filter = "坐标文件(*.txt;*.csv;*.dat)|*.txt;*.csv;*.dat|所有文件(*.*)|*.*"
            If ofd.ShowDialog() <> DialogResult.OK Then Return Nothing
            Dim points As New List(Of XYZ)
            For Each line As String In File.ReadAllLines(ofd.FileName)
                Dim numbers As New List(Of Double)
                For Each field As String In line.Split({","c, " "c, ControlChars.Tab, "，"c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim value As Double
                    If Double.TryParse(field, NumberStyles.Float, CultureInfo.InvariantCulture, value) Then numbers.Add(value)
                Next
                If numbers.Count < 2 Then Continue For
                If numbers.Count > 3 Then numbers.RemoveRange(0, numbers.Count - 3)
                Dim z As Double = If(isGetHeight AndAlso numbers.Count = 3, numbers(2), 0)
                points.Add(New XYZ(numbers(0) * FT_PER_M, numbers(1) * FT_PER_M, z * FT_PER_M))
            Next
            Return points
        End Using
    End Function
End Class
