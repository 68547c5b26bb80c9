''' <summary>
''' Groups three parameter records, each created with the instance so none starts as Nothing, and
''' each carrying its own pid.
''' </summary>
Public Class LayerDataClass
    Public LayPro As New LayProClass
    Public PoleParam As New PoleParamClass
    Public AreaParam As New AreaParamClass
End Class
Public Class LayProClass
    Public pid As Integer
    Public pt1x As Single
    Public pt1y As Single
    ''' <summary>
    ''' Heights are held as text while coordinates are Single, so callers must convert them before
    ''' calculating.
    ''' </summary>
    Public upHeight1 As String
    Public pt2x As Single
    Public pt2y As Single
    Public upHeight2 As String
    Public downHeight As String
    Public isProper As Integer
End Class
Public Class PoleParamClass
    Public pid As Integer
    Public ptx As Single
    Public pty As Single
    Public rotate As Single
End Class
Public Class AreaParamClass
    Public pid As Integer
    Public x1 As Single
    Public y1 As Single
    Public x2 As Single
    Public y2 As Single
    Public ang As Single
    ''' <summary>
    ''' Height here is an Integer, unlike the text heights in LayProClass.
    ''' </summary>
    Public Height As Integer
End Class
