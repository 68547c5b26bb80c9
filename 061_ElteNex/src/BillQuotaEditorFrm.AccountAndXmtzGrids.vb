Partial Public Class BillQuotaEditorFrm
    Inherits System.Windows.Forms.Form

End Class
