' On load, one new WiringPipe object is shown in both property grids, and PropertyGrid1 lists its
' properties unsorted.
Imports RaldaZa.AzBase3D
Imports DevExpress.XtraVerticalGrid

Public Class PropertyShow
    Private Sub PropertyShow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim w As New Component.WiringPipe
        PropertyGrid1.SelectedObject = w
        PropGrid.SelectedObject = w
        PropertyGrid1.PropertySort = PropertySort.NoSort
    End Sub
End Class
