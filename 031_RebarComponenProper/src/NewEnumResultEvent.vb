''' <summary>
''' Six actions numbered 0 to 5, with ShowRebar first and Draw last.
''' </summary>
Public Enum NewEnumResultEvent
    ShowRebar = 0
    Closeed
    NewType
    CopyType
    DeleteType
    Draw
End Enum
