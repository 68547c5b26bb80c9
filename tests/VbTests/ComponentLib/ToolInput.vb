Imports System.Reflection
Imports CadLib
Imports ComponentLib

Namespace ComponentLibTests

    ''' <summary>The drawing's input as the program's tools and windows receive it.</summary>
    Friend Module ToolInput
        ''' <summary>
        ''' A left click of the user on drawing cad at the real point p: the view is moved so that p lies under a pixel
        ''' of the drawing panel (as the user scrolls the drawing), then the panel gets the pointer's move, press,
        ''' release and click there. The engine traces the point (or picks what lies there) under the current tool, and
        ''' every listener of the drawing's click gets it: the library's current tool (through ReckonFormClass) and the
        ''' windows that listen to the drawing (the CAD import window).
        ''' </summary>
        Public Sub Click(cad As CadCore, p As PointDouble)
            Dim x, y, scale As Double
            cad.GetCurView(x, y, scale)
            Dim size As Size = cad.PanelDraw.ClientSize
            Dim at As New Point(size.Width \ 2, size.Height \ 2)
            cad.SetCurView(p.X, p.Y, scale)
            Dim there As PointDouble = cad.SrcToReal(at)
            cad.SetCurView(2 * p.X - there.X, 2 * p.Y - there.Y, scale)
            Press(cad, MouseButtons.Left, at)
        End Sub

        Public Sub Click(reckon As ReckonFormClass, p As PointDouble)
            Click(reckon.CadObj, p)
        End Sub

        ''' <summary>A right click of the user in the middle of drawing cad.</summary>
        Public Sub RightClick(cad As CadCore)
            Dim size As Size = cad.PanelDraw.ClientSize
            Press(cad, MouseButtons.Right, New Point(size.Width \ 2, size.Height \ 2))
        End Sub

        ''' <summary>
        ''' Text typed by the user into drawing cad, then Enter: the first key reaches the drawing panel (its tool's tip
        ''' opens the input box beside the cursor and gives it the focus), the others and Enter the box.
        ''' </summary>
        Public Sub Type(cad As CadCore, text As String)
            Key(cad.PanelDraw, text(0))
            Dim box As TextBox = cad.PanelDraw.Controls.OfType(Of TextBox)().Single()
            For Each c As Char In text.Substring(1)
                If Not Key(box, c) Then box.SelectedText = c
            Next
            Key(box, ChrW(13))
        End Sub

        ''' <summary>A key typed on control; True when its handlers took it.</summary>
        Private Function Key(control As Control, c As Char) As Boolean
            Dim e As New KeyPressEventArgs(c)
            GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {e})
            Return e.Handled OrElse e.KeyChar <> c
        End Function

        Private Sub Press(cad As CadCore, button As MouseButtons, at As Point)
            Dim panel As Control = cad.PanelDraw
            If Not panel.Focused Then panel.Focus()
            Mouse(panel, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, at.X, at.Y, 0))
            Mouse(panel, "OnMouseDown", New MouseEventArgs(button, 1, at.X, at.Y, 0))
            Mouse(panel, "OnMouseUp", New MouseEventArgs(button, 1, at.X, at.Y, 0))
            Mouse(panel, "OnMouseClick", New MouseEventArgs(button, 1, at.X, at.Y, 0))
        End Sub

        Private Sub Mouse(panel As Control, handler As String, e As MouseEventArgs)
            GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(panel, {e})
        End Sub

    End Module
End Namespace
