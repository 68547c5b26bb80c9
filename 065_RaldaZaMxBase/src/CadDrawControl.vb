Imports AxMxDrawXLib
Imports RaldaZa.MxBase.Hook

' CadDrawControl, InputControl and DynInput (absent from the tree): the drawing window's control — the drawing control
' (AxMxDrawX) filling it, and a line of dynamic input below it that shows the running command's prompt — written from
' MxCadDraw's calls. The keys and mouse buttons pressed on the drawing are handed to MxCadDraw's hook events.
Public Class CadDrawControl
    Inherits UserControl

    Friend ReadOnly CadObj As New AxMxDrawX With {.Dock = DockStyle.Fill}
    Friend ReadOnly InputControl1 As New InputControl With {.Dock = DockStyle.Bottom}
    Private mMxDraw As MxCadDraw

    Public Sub New()
        Controls.Add(CadObj)
        Controls.Add(InputControl1)
        AddHandler CadObj.KeyDown, Sub(s, e) If mMxDraw IsNot Nothing Then mMxDraw.HookKeyDelegate(New HookKeyEventArgs(e.KeyCode))
        AddHandler CadObj.MouseDown, Sub(s, e) If mMxDraw IsNot Nothing Then mMxDraw.HookMouseDelegate(New HookMouseEventArgs(HookMouseEventArgs.MessageOf(e.Button)))
    End Sub

    ''' <summary>The drawing window this control belongs to.</summary>
    Public ReadOnly Property MxDraw As MxCadDraw
        Get
            Return mMxDraw
        End Get
    End Property

    Friend Sub SetMxDraw(pMxDraw As MxCadDraw)
        mMxDraw = pMxDraw
    End Sub
End Class

''' <summary>The dynamic input line: the prompt of the running command and a box for typed values.</summary>
Public Class InputControl
    Inherits UserControl

    Friend ReadOnly TipLabel As New Label With {.Dock = DockStyle.Left, .AutoSize = True, .TextAlign = ContentAlignment.MiddleLeft}
    Friend ReadOnly ValueBox As New TextBox With {.Dock = DockStyle.Fill}

    Public Sub New()
        Height = 24
        Controls.Add(ValueBox)
        Controls.Add(TipLabel)
    End Sub
End Class

Public Class DynInput
    Private ReadOnly mInput As InputControl

    Public Sub New(input As InputControl)
        mInput = input
    End Sub

    ''' <summary>The prompt shown for the running command.</summary>
    Public ReadOnly Property TipValue As String
        Get
            Return mInput.TipLabel.Text
        End Get
    End Property

    Public Sub SetTipValue(value As String)
        mInput.TipLabel.Text = value
    End Sub
End Class
