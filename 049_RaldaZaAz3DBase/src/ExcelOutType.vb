''' <summary>
''' No explicit values: 企业报表 is 0, and inserting members renumbers the rest.
''' </summary>
Public Enum ExcelOutType
	企业报表
	报表预览
	pellaro
	dalletix
End Enum
