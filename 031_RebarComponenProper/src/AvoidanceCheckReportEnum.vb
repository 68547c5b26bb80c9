''' <summary>
''' Three options, numbered 0, 1 and 2 by default: color, show and check.
''' </summary>
Public Enum AvoidanceCheckReportEnum
    color
    show
    check
End Enum
