''' <summary>
''' Displays a PDF help file from a subfolder beside the running assembly when loaded, and closes on
''' button click.
''' </summary>
Public Class OpenHelpFrm
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Me.Close()
    End Sub

    Private Sub OpenHelpFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The path depends on the executing assembly's folder, so the PDF must ship in that
        ' subfolder.
        Dim filename As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & "\"
        filename &= "01mainFunc\06抽竖向线管.pdf"
        Me.PdfViewer1.LoadDocument(filename)
    End Sub
End Class
