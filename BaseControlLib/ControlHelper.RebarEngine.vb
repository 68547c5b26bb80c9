' BaseControlLib.ControlHelper.AppearanceSetting, the form 026 RebarUseControl's BeamSupportSettingForm calls it in:
' SetGridViewAppearance with the view's type named, for a grid view or one derived from it.
Imports DevExpress.XtraGrid.Views.Grid

Namespace ControlHelper

    Partial Public NotInheritable Class AppearanceSetting
        ''' <summary>The common look of a list (SetGridViewAppearance), for a view of the type named.</summary>
        Public Shared Sub SetGridViewAppearance(Of T As GridView)(ByRef gridView As T)
            Dim view As GridView = gridView
            SetGridViewAppearance(view)
        End Sub
    End Class

End Namespace
