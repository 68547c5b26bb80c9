''' <summary>
''' 未知 is implicitly 0, the default for an unset field.
''' </summary>
Public Enum DuctAccessoriesComputeMode
	未知
	按中心线计算 = 1

	按直段交线计算 = 2

	按大头计算 = 3

	按斜线中心计算 = 4
End Enum
