' The extension form of SetGridViewAppearance that the finishes window (DecorateForm) calls on its grid, in the namespace
' it imports (GarsaFen.NewUserControlProjectLorleRel): the look is 045's DevOperatingClass.SetGridViewAppearance.
Imports System.Runtime.CompilerServices
Imports DevExpress.XtraGrid.Views.Grid

Namespace NewUserControlProjectLorleRel
    Public Module GridViewExtension
        <Extension()>
        Public Sub SetGridViewAppearance(ByVal gridView As GridView)
            Global.NewUserControlProjectLorleRel.DevOperatingClass.SetGridViewAppearance(gridView)
        End Sub
    End Module
End Namespace
