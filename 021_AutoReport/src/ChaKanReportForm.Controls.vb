' The expand/collapse buttons of the bill detail panels that ChaKanReportForm.LoadGCLQDDEDetailsAndPrice.vb handles and that this version of
' the designer half (ChaKanReportForm.Designer.vb) does not declare; it sets up btnCollapseCsqdmx only. Declared here
' so that the window builds; no designer half of this version creates them, so they are not shown.
Partial Class ChaKanReportForm
    Friend WithEvents btnExpandFbfxqdmx As System.Windows.Forms.Button
    Friend WithEvents btnCollapseFbfxqdmx As System.Windows.Forms.Button
    Friend WithEvents btnExpandCsqdmx As System.Windows.Forms.Button
End Class
