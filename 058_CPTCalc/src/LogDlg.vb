' Shows a summary of a calculation run in a list box and writes the failures to log.ini next to
' the executing assembly. On load, when LogCol is empty, it lists the run time, the number of
' processed components, and any failed components or error strings from shared state.
' Double-clicking a line that carries a component Id centres that element in the active Revit
' view. Closing with OK marks the calculation as complete.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Management
Imports System.IO
Public Class LogDlg
    ''' <summary>
    ''' Only its emptiness is checked. When it has any entries, the load handler leaves both the
    ''' list and the log file untouched.
    ''' </summary>
    Public LogCol As Collection


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        ' This runs after Close, so the shared completion flag is set to True on OK. Load also
        ' sets it.
        IsCompleteCalc = True
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ListBoxLog_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListBoxLog.MouseDoubleClick
        If Not ListBoxLog.SelectedItem Is Nothing AndAlso ListBoxLog.SelectedItem.ToString.Length <> 0 Then
            Dim cur As String = ListBoxLog.SelectedItem.ToString
            If cur.Length = 0 Then
                Exit Sub
            End If
            Dim id As String = ""
            ' The pattern accepts a full-width or ASCII colon and captures the digits, so
            ' "构件Id：12345" yields "12345". Separator lines do not match and exit below.
            Dim match As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(cur, "构件Id[：：]\s*(?<text>(\d)+)\s*")
            If match.Success Then
                id = match.Groups("text").Value
            End If
            If id.Length = 0 Then
                Exit Sub
            End If
            ' The error collection is keyed by the id string, so a failed component resolves to
            ' its stored element. Any other id is parsed with CInt and looked up in the document.
            If projCalcErrorComponent.Contains(id) Then
                RevitLib.RevitClass.CenterInView(m_commandData.Application.ActiveUIDocument, projCalcErrorComponent(id), 5)
            Else
                RevitLib.RevitClass.CenterInView(m_commandData.Application.ActiveUIDocument, m_doc.GetElement(New ElementId(CInt(id))), 5)
            End If

        End If
    End Sub

    Private Sub LogDlg_Load(sender As Object, e As EventArgs) Handles Me.Load
        IsCompleteCalc = True
        If LogCol Is Nothing OrElse LogCol.Count = 0 Then

            Me.ListBoxLog.Items.Clear()
            Me.ListBoxLog.Items.Add("-----------------------------------------------------")
            Me.ListBoxLog.Items.Add(" 运行情况 ")
            Me.ListBoxLog.Items.Add("-----------------------------------------------------")
            Me.ListBoxLog.Items.Add(times)
            Me.ListBoxLog.Items.Add("-----------------------------------------------------")
            Me.ListBoxLog.Items.Add("运行构件数量： " + calcComponentCount.ToString())
            Me.ListBoxLog.Items.Add("-----------------------------------------------------")
            Dim path As String = String.Empty
            ' The log record starts with the document path plus a backslash. For path C:\p.rvt and
            ' failed ids 101 and 202, the first line becomes C:\p.rvt\101\202\.
            path = m_commandData.Application.ActiveUIDocument.Document.PathName.ToString + "\"
            If (Not projCalcErrorComponent Is Nothing AndAlso projCalcErrorComponent.Count > 0) OrElse (Not projCalcErrorString Is Nothing AndAlso projCalcErrorString.Count > 0) Then
                Me.ListBoxLog.Items.Add("不能生成计算书构件清单")
                If (Not projCalcErrorComponent Is Nothing AndAlso projCalcErrorComponent.Count > 0) Then
                    ' Items are read by position from 1 to Count, as VB Collection indexing starts
                    ' at 1.
                    For indexError As Integer = 1 To projCalcErrorComponent.Count
                        Me.ListBoxLog.Items.Add("构件名称：" + CType(projCalcErrorComponent(indexError), Element).Name.ToString() + "；构件Id：" + CType(projCalcErrorComponent(indexError), Element).Id.IntegerValue.ToString)
                        path += CType(projCalcErrorComponent(indexError), Element).Id.ToString + "\"
                    Next
                End If
                path += vbCrLf
                If (Not projCalcErrorString Is Nothing AndAlso projCalcErrorString.Count > 0) Then

                    For Each errString As String In projCalcErrorString
                        Me.ListBoxLog.Items.Add(errString)
                        path += errString + vbCrLf
                    Next
                End If
            End If
            Dim appPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            ' Keeps the assembly's folder and replaces its file name with log.ini.
            appPath = appPath.Substring(0, appPath.LastIndexOf("\")) + "\log.ini"
            If Not System.IO.File.Exists(appPath) Then
                IO.File.Create(appPath).Close()
            End If
            ' FileMode.Create truncates the file, so each load overwrites the previous record. The
            ' text is written in the system's default code page.
            Dim fs As FileStream = New FileStream(appPath, FileMode.Create, FileAccess.Write)
            Dim sw As StreamWriter = New StreamWriter(fs, System.Text.Encoding.Default)
            sw.WriteLine(path)
            sw.Flush()
            fs.Flush()
            sw.Close()
            fs.Close()
        End If

    End Sub
    ''' <summary>
    ''' Starts a hidden cmd shell with redirected streams and sends a shutdown command that powers
    ''' off the machine after the given number of seconds.
    ''' </summary>
    Private Sub SetAutoShutDown(time As Integer)

        ' Set the ProcessStartInfo object.
        Dim startInfo As New ProcessStartInfo("cmd")

        startInfo.UseShellExecute = False
        startInfo.RedirectStandardInput = True
        startInfo.RedirectStandardOutput = True
        startInfo.RedirectStandardError = True
        startInfo.CreateNoWindow = True

        Dim process As New Process() With {.StartInfo = startInfo}
        process.Start()
        process.StandardInput.WriteLine("shutdown -s -t " & time & "")

    End Sub
    Private Sub SetShutDownCountDown(time As Integer)

    End Sub

    Public Event RePortEvent()
    ''' <summary>
    ''' The owner reacts to a report request by handling RePortEvent.
    ''' </summary>
    Private Sub BtnRePort_Click(sender As Object, e As EventArgs)
        RaiseEvent RePortEvent()

    End Sub

    Private Sub LogDlg_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

    End Sub

End Class
