' The designer's header of BillQuotaEditorFrm, which none of its files holds: the container of its components
' (InitializeComponent in BillQuotaEditorFrm.Designer.vb fills it), its disposal, and the two lists that the rule
' grids are bound to (BillQuotaEditorFrm.vb fills them from ProjDBOperation). DesignerGenerated gives the form its
' constructor calling InitializeComponent, as the form designer does.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class BillQuotaEditorFrm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Private _listTemplate_Detail As List(Of RaldaZa.Az3D.Base.Proj_Template_Detail)
    Private _listCalc_QD_XMT As List(Of RaldaZa.Az3D.Base.Proj_Calc_QD_XMT)
End Class
