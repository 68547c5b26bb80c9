''' <summary>
''' 未知 is implicitly 0, the default for an unset field.
''' </summary>
Public Enum DuctAccessoriesComputeMode
	未知
	按中心线计算 = 1

	按直段交线计算 = 2

	按大头计算 = 3

	按斜线中心计算 = 4
	' the end pieces that 061's calculation-rules editor (TabControlRulesParameters) offers for a branch's duct end
	' (their values are chosen here: no file gives them)
	与主风管同宽扩管 = 5
	软接头 = 6
	帆布接头 = 7
	侧风管扩管 = 8
End Enum
