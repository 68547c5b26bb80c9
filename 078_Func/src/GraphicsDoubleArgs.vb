Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices

''' <summary>
''' The sketch routines (FuncGraphyClass, LibGraphyClass, CloseClass, ...) hand Double coordinates to
''' the GDI+ calls and rely on their narrowing to Single; GDI+ offers both Integer and Single forms, so the
''' compiler can't choose one. These take the Doubles and call the Single form (024 FuncIxreVik's drawing code
''' imports them too).
''' </summary>
Public Module GraphicsDoubleArgs
    <Extension()>
    Public Sub DrawLine(ByVal g As Graphics, ByVal pen As Pen, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        g.DrawLine(pen, CSng(x1), CSng(y1), CSng(x2), CSng(y2))
    End Sub
    <Extension()>
    Public Sub DrawRectangle(ByVal g As Graphics, ByVal pen As Pen, ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double)
        g.DrawRectangle(pen, CSng(x), CSng(y), CSng(width), CSng(height))
    End Sub
    <Extension()>
    Public Sub DrawEllipse(ByVal g As Graphics, ByVal pen As Pen, ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double)
        g.DrawEllipse(pen, CSng(x), CSng(y), CSng(width), CSng(height))
    End Sub
    <Extension()>
    Public Sub DrawArc(ByVal g As Graphics, ByVal pen As Pen, ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double, ByVal startAngle As Double, ByVal sweepAngle As Double)
        g.DrawArc(pen, CSng(x), CSng(y), CSng(width), CSng(height), CSng(startAngle), CSng(sweepAngle))
    End Sub
    <Extension()>
    Public Sub AddLine(ByVal path As GraphicsPath, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        path.AddLine(CSng(x1), CSng(y1), CSng(x2), CSng(y2))
    End Sub
    <Extension()>
    Public Sub AddArc(ByVal path As GraphicsPath, ByVal rect As Rectangle, ByVal startAngle As Double, ByVal sweepAngle As Double)
        path.AddArc(rect, CSng(startAngle), CSng(sweepAngle))
    End Sub
    <Extension()>
    Public Sub AddArc(ByVal path As GraphicsPath, ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double, ByVal startAngle As Double, ByVal sweepAngle As Double)
        path.AddArc(CSng(x), CSng(y), CSng(width), CSng(height), CSng(startAngle), CSng(sweepAngle))
    End Sub
    <Extension()>
    Public Function IsVisible(ByVal path As GraphicsPath, ByVal x As Double, ByVal y As Double) As Boolean
        Return path.IsVisible(CSng(x), CSng(y))
    End Function
End Module
