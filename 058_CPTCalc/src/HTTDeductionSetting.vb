''' <summary>
''' Holds one Boolean switch per element kind, each False until set, so a new instance has every
''' option off. Most names match a FoundationInterElem collection suffix.
''' </summary>
Public Class HTTDeductionSetting
	'混凝土墙..
	Public isTF As Boolean = False
	Public isMTJ As Boolean = False
	Public isDLJC As Boolean = False
	Public isZD As Boolean = False
	Public isJSJ As Boolean = False
	Public isJCL As Boolean = False
	Public isKJZ As Boolean = False
	Public isQZ As Boolean = False
	Public isGirder As Boolean = False
	Public isLL As Boolean = False
	Public isTQ As Boolean = False
	Public isXJB As Boolean = False
	Public isTXJC As Boolean = False
	Public isPole As Boolean = False
	'墙项目
	Public isDC As Boolean = False
	Public isZM As Boolean = False
	Public isZJ As Boolean = False
End Class
