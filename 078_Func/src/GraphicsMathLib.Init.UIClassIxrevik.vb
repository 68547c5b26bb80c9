' GraphicsMathLib.Init, which the add-in's start (038 RibbonAddClass.DbConnection) calls when a project is opened or
' made: the drawing (CadCore) that the overlay and closed-area calls of the Revit-side parts work on
' (GraphicsMathLib.PubModule.CadObj), with the system folder, and a drawing surface for it.
Imports CadLib

Namespace Global.GraphicsMathLib
    Public Class Init
        ''' <summary>Makes the drawing the one the library works on, with the program's system folder.</summary>
        Public Sub Init(ByVal cad As CadCore, ByVal sysPath As String)
            PubModule.CadObj = cad
            cad.SetSysPath(sysPath)
        End Sub

        ''' <summary>Binds the drawing to a hidden window and panel, which its graphics need.</summary>
        Public Sub LoadForm(ByVal cad As CadCore)
            Dim drawForm As New Form With {.ShowInTaskbar = False}
            Dim drawPanel As New Panel With {.Dock = DockStyle.Fill}
            drawForm.Controls.Add(drawPanel)
            cad.SetGraphyObj(drawForm, drawPanel)
        End Sub
    End Class
End Namespace
