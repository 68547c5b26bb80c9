''' <summary>
''' Holds one Boolean switch per element kind, each starting False. Every name matches a
''' TFIntersectCategory collection, for example isMTJ with colIntersectMTJTF.
''' </summary>
Public Class TFDeductionSetting
	'坑中坑/集水坑是否扣减土方..
	Public isJKKW As Boolean = False
	Public isZJ As Boolean = False
	Public isMTJ As Boolean = False
	Public isDLJC As Boolean = False
	Public isZD As Boolean = False
	Public isJSJ As Boolean = False
	Public isJCL As Boolean = False
	Public isTXJC As Boolean = False
	Public isKJZ As Boolean = False
	Public isQZ As Boolean = False
	Public isGirder As Boolean = False
	Public isLL As Boolean = False
	Public isTQ As Boolean = False
	Public isXJB As Boolean = False
End Class
