' Revit external command that opens the installation PDF, found in a PDF folder beside this
' add-in's assembly, with whatever program Windows associates with the file.
Imports System.IO
Imports System.Reflection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class InstructionsClassAz
    Implements IExternalCommand


    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' A missing file or absent PDF viewer raises an exception that is shown in a message box,
        ' and the command still returns Succeeded.
        Try
            Dim strPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) & "\"
            strPath = strPath & "PDF\BIM工匠安装.pdf"
            Process.Start(strPath)
        Catch ex As Exception
            MsgBox(ex.Message, , "提示")
        End Try
        Return Result.Succeeded
    End Function

End Class
