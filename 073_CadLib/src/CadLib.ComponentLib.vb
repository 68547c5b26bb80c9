' Written from the callers in the component library (074) and the program (081): members of this library that they
' use and the first commit does not hold.

Partial Public Class ExtGraphics
    ''' <summary>Screen coordinates given as Double (real-to-screen results) are drawn as Single.</summary>
    Sub DrawLine(ByVal pen As Pen, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        DrawLine(pen, CSng(x1), CSng(y1), CSng(x2), CSng(y2))
    End Sub

    Sub DrawArc(ByVal pen As System.Drawing.Pen, ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double, ByVal startAngle As Double, ByVal sweepAngle As Double)
        DrawArc(pen, CSng(x), CSng(y), CSng(width), CSng(height), CSng(startAngle), CSng(sweepAngle))
    End Sub
End Class

Partial Public Class CadCore
    ''' <summary>
    ''' Binds a second engine, the one that shows a CAD drawing being imported (the component library's InForm), to
    ''' its own form and panel, as SetGraphyObj binds the main drawing.
    ''' </summary>
    Public Function SetImpGraphyObj(ByVal drawForm As Form, ByVal drawPanel As Panel) As Boolean
        Return SetGraphyObj(drawForm, drawPanel)
    End Function
End Class

''' <summary>
''' The names callers give CadCore.Repaint's RepaintType: a full redraw of the drawing (1), as Repaint() itself
''' does; 2 redraws 2D only.
''' </summary>
Public Enum RepaintType
    MemBmp = 1
End Enum

Public Enum RefreshType
    CurScreen = 1
End Enum
