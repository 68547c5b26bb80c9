Imports System.IO
Imports CadLib
Imports NUnit.Framework

Namespace CadLibTests

    ''' <summary>A drawing panel whose mouse and key input a test can give.</summary>
    Friend Class InputPanel
        Inherits Panel

        Public Sub MoveTo(x As Integer, y As Integer)
            OnMouseMove(New MouseEventArgs(MouseButtons.None, 0, x, y, 0))
        End Sub

        Public Sub Click(x As Integer, y As Integer, Optional button As MouseButtons = MouseButtons.Left)
            OnMouseClick(New MouseEventArgs(button, 1, x, y, 0))
        End Sub

        Public Sub Type(text As String)
            For Each c As Char In text
                OnKeyPress(New KeyPressEventArgs(c))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' What a project start does for the drawing: a project folder holding the blank layer templates (or the folder
    ''' of a drawing already made, opened again), a form with a
    ''' 200 x 200 drawing panel bound to a CadCore, and layer <see cref="Fno"/> created from the template and opened.
    ''' The view puts real (1000, 2000) at the panel centre, one pixel to a unit (real Y grows upward).
    ''' </summary>
    Friend NotInheritable Class Drawing
        Implements IDisposable

        Public Const Fno As Integer = 12
        Public ReadOnly Folder As String
        Public ReadOnly Form As New Form With {.ClientSize = New Size(200, 200)}
        Public ReadOnly Panel As New InputPanel With {.Dock = DockStyle.Fill}
        Public ReadOnly Cad As New CadCore
        Private ReadOnly ownsFolder As Boolean

        Public Sub New(Optional folder As String = Nothing)
            ownsFolder = folder Is Nothing
            If ownsFolder Then
                Me.Folder = Path.Combine(Path.GetTempPath(), "cadlib-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
                Directory.CreateDirectory(Me.Folder)
                For Each ext As String In {".DAM", ".DAD", ".DAI", ".DAX"}
                    File.WriteAllBytes(Me.Folder & "CadEmpty" & ext, New Byte() {})
                Next
                Cad.CreateLayerFile(Me.Folder, CStr(Fno))
            Else
                Me.Folder = folder
            End If
            Form.Controls.Add(Panel)
            Form.Show()
            Assert.That(Cad.SetGraphyObj(Form, Panel), [Is].True)
            ' the tests run behind the licence check: hold its periodic repeat (every 3 minutes), as CadCore.Lock
            ' does for long work, so it cannot come up while later tests run
            Cad.Lock()
            Assert.That(Cad.AddLayer(LayerFile, CStr(Fno), Fno), [Is].True)
            Cad.SetCurView(1000, 2000, 1)
        End Sub

        Public ReadOnly Property LayerFile As String
            Get
                Return Folder & Fno & ".DAM"
            End Get
        End Property

        ''' <summary>Adds a two-point line (a PolyLineBlock, as the axis and wall commands store them).</summary>
        Public Sub AddLine(fid As Integer, x1 As Double, y1 As Double, x2 As Double, y2 As Double)
            Dim line As New PolyLineBlock With {.ps = {New PointDouble(x1, y1), New PointDouble(x2, y2)}}
            Cad.AppendObject(Fno, line, New GraphyRec With {.fid = fid})
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Cad.ClosePanel()
            Form.Dispose()
            If ownsFolder Then Directory.Delete(Folder, True)
        End Sub
    End Class

End Namespace
