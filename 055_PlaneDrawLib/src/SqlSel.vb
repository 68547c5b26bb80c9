' Written for the build from its caller (ExportSheet.GetDataFromDatabase): the DWG version and colour choice that the
' first row of one export setting in pub_cpt_class_ExportSetting holds (ColorSet 1: true colours, 0: colours by rule).
Public Class SqlSel
    Public CadVersion As String
    Public ColorSet As Integer
End Class
