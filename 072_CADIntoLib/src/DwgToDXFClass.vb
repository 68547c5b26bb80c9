' Converts a drawing file to DXF. CADImport picks a loader from the file name's extension and
' reads the file, then the loaded image goes to the CADtoDXF exporter. Any failure while creating,
' loading or saving shows the message in a message box and returns False.
Imports CADImport
Imports CadLib
Imports CADImport.Export.DirectCADtoDXF
Imports CADImport.Export
Public Class DwgToDXFClass

    Private Sub SaveAsDXF(ByVal cadImageFld As CADImage, ByVal fName As String)
        ' Writes nothing when no image was created, so no output file appears.
        If cadImageFld Is Nothing = False Then

            Dim E As Export.DirectCADtoDXF.CADtoDXF = New Export.DirectCADtoDXF.CADtoDXF(cadImageFld)
            E.SaveToFile(fName)
        End If
    End Sub
    Public Function DWGFileTODXFFile(ByVal dwgName As String, ByVal dxfName As String) As Boolean
        Dim cadImage1 As CADImage

        If dwgName Is Nothing = False Then

            Try
                cadImage1 = CADImport.CADImage.CreateImageByExtension(dwgName)

                cadImage1.LoadFromFile(dwgName)

                SaveAsDXF(cadImage1, dxfName)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information)
                Return False
            End Try

            Return True
        Else

            Return False
        End If
    End Function
End Class
