''' <summary>
''' No explicit values: 企业报表 is 0, and inserting members renumbers the rest.
''' </summary>
Public Enum ExcelOutType
	企业报表
	报表预览
	pellaro
	dalletix
	' the quantities and materials only, which 034's export command (ReportingPreviewExcelOuptData) asks for; ExcelOut
	' writes it as the preview report
	OnlyNumAndMaterial
End Enum
