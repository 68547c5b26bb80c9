''' <summary>
''' Plain mutable record of an opening's settings: text fields start empty or with preset labels and
''' bar specs, and numeric bounds start at zero.
''' </summary>
Public Class OpeningType1
    Public type As String = ""
    Public xUp As String = ""
    Public xDown As String = ""
    Public yUp As String = ""
    Public yDown As String = ""
    Public JQ As String = ""
    Public DXWZ As String = "洞下外墙"
    Public CXWZ As String = "洞侧外墙"
    Public DSC As String = "4φ14"
    Public CSC As String = "4φ14"

    ''' <summary>
    ''' Unassigned min/max pairs read as zero, not as unknown.
    ''' </summary>
    Public xMin As Double = 0
    Public xMax As Double = 0
    Public yMin As Double = 0
    Public yMax As Double = 0
    Public dMin As Double = 0
    Public dMax As Double = 0
End Class
