' Converts a drawing file to DXF by loading it into a CADImport CADImage and saving it through the
' library's CADtoDXF exporter. It returns True on success and False for a Nothing file name, or
' after showing any exception's message in a message box.
Imports CADImport
Imports CADImport.Export
Imports CADImport.Export.DirectCADtoDXF
Public Class DwgToDXFClass
    Private Sub SaveAsDXF(ByVal cadImageFld As CADImport.CADImage, ByVal fName As String)
        Dim cadExport As CADImport.Export.CADExport
        Dim dxfExport As CADImport.Export.DirectCADtoDXF.CADtoDXF

        ' A Nothing image writes no file and raises no error.
        If Not cadImageFld Is Nothing Then
            dxfExport = New CADtoDXF(cadImageFld)
            cadExport = dxfExport
            cadExport.SaveToFile(fName)
        End If
    End Sub

    Public Function DWGFileTODXFFile(ByVal dwgName As String, ByVal dxfName As String) As Boolean
        Dim cadImage As CADImage
        If dwgName IsNot Nothing Then
            Try
                ' The loader type is chosen from the extension of the file name.
                cadImage = CADImage.CreateImageByExtension(dwgName)
                cadImage.LoadFromFile(dwgName)
                SaveAsDXF(cadImage, dxfName)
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
