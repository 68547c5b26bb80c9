' Revit external command that finds companion files next to the saved project and passes their
' paths to OutPutSLMX for export. It searches for the project's file name with the extension
' changed to cxt and to cxa.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class OutPutBAMCommand
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, _
   ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Init.InitAreaNum()
        ' The command fails before anything is read when CheckDog returns False.
        If LockClass.WELSAVIOLockClass.CheckDog = False Then Return Result.Failed


        m_uidoc = commandData.Application.ActiveUIDocument


       

        Dim outputBam As New OutPutSLMX()

        '项目的目录

        Dim projectPath As String = commandData.Application.ActiveUIDocument.Document.PathName
        ' An unsaved document has no path, so there is no folder to search and the command fails.
        If String.IsNullOrEmpty(projectPath) Then Return Result.Failed
        '匹配文件名称

        Dim projectnameGJ As String = My.Computer.FileSystem.GetName(projectPath)
        Dim projectnameaz As String = My.Computer.FileSystem.GetName(projectPath)
        If projectnameGJ IsNot Nothing AndAlso projectnameGJ.Length > 0 Then
            ' Only the extension is changed, so "myrvt.rvt" becomes "myrvt.cxt".
            projectnameGJ = IO.Path.ChangeExtension(projectnameGJ, "cxt")
        End If
        If projectnameaz IsNot Nothing AndAlso projectnameaz.Length > 0 Then
            projectnameaz = IO.Path.ChangeExtension(projectnameaz, "cxa")
        End If
        ' The substring keeps everything up to and including the last backslash, which is the
        ' project's folder.
        Dim files As String() = IO.Directory.GetFiles(projectPath.Substring(0, projectPath.LastIndexOf("\") + 1))
        For Each file In files
            ' Matching is by substring on the full path, and the first hit in GetFiles order wins;
            ' for C:\p\myrvt.rvt, the file C:\p\myrvt.cxt matches. If nothing matches, the
            ' property is left unset and ExportSLMX still runs.
            If file.Contains(projectnameGJ) Then
                outputBam.proTJGJPath = file
                Exit For
            End If
        Next
        For Each file In files
            If file.Contains(projectnameaz) Then
                outputBam.proAZPath = file
                Exit For
            End If
        Next

        outputBam.ExportSLMX()

        Return Result.Succeeded
    End Function
End Class
