' Gives outside code read access to the form's BillQuotaManager by returning the _billQuotaManager
' field.
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.NetExtension
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid

Partial Public Class MatchConditionEditForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Being ReadOnly, this property lets callers read the manager but not replace it.
    ''' </summary>
    Public ReadOnly Property BillQuotaManager As BillQuotaManager
        Get
            Return _billQuotaManager
        End Get
    End Property
End Class
