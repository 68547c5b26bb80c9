''' <summary>
''' The type names that the modelling module gives the element types it creates: the name the drawing gives the
''' element, followed by its section in millimetres, so that one name with two sections makes two types.
''' For example a column "KZ1" of 400 x 500 is the type "KZ1(400x500)".
''' </summary>
Public Class TextUtil
    ''' <summary>
    ''' A rectangular section (doors, windows, openings, rectangular columns): name(width x height).
    ''' </summary>
    Public Shared Function CreateMCDName(ByVal name As String, ByVal width As Double, ByVal height As Double) As String
        Return name & "(" & Mm(width) & "x" & Mm(height) & ")"
    End Function

    ''' <summary>
    ''' A round column: name(D diameter), from the radius.
    ''' </summary>
    Public Shared Function CreateCirlePoleName(ByVal name As String, ByVal radius As Double) As String
        Return name & "(D" & Mm(radius * 2) & ")"
    End Function

    ''' <summary>
    ''' A column of any other outline: the shape has no sizes to name, so the name stands alone.
    ''' </summary>
    Public Shared Function CreateSpecialPoleName(ByVal name As String) As String
        Return name
    End Function

    ''' <summary>
    ''' A beam: name and its spans as the drawing writes them, then b x h. "KL1", "(3)", 300, 600 give
    ''' "KL1(3)(300x600)".
    ''' </summary>
    Public Shared Function CreateBeamName(ByVal name As String, ByVal b As Double, ByVal h As Double, ByVal spanStr As String) As String
        Return name & spanStr & "(" & Mm(b) & "x" & Mm(h) & ")"
    End Function

    ''' <summary>
    ''' A pad footing: name and its bottom step, a1 x b1.
    ''' </summary>
    Public Shared Function CreateRectBaseName(ByVal name As String, ByVal a1 As Double, ByVal b1 As Double) As String
        Return name & "(" & Mm(a1) & "x" & Mm(b1) & ")"
    End Function

    ''' <summary>
    ''' A slab: name(h thickness).
    ''' </summary>
    Public Shared Function CreateBoardName(ByVal name As String, ByVal thick As Double) As String
        Return name & "(h" & Mm(thick) & ")"
    End Function

    ''' <summary>
    ''' A wall: name(width).
    ''' </summary>
    Public Shared Function CreateWallName(ByVal name As String, ByVal width As Double) As String
        Return name & "(" & Mm(width) & ")"
    End Function

    ''' <summary>
    ''' Millimetres as the names write them: whole millimetres, without a decimal point.
    ''' </summary>
    Private Shared Function Mm(ByVal value As Double) As String
        Return Math.Round(value, MidpointRounding.AwayFromZero).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
