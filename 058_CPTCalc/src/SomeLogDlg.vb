' Shows a summary of the last calculation run and saves the ids of the elements in
' someCalcErrorComponent to temp.dat beside the add-in assembly. The summary and the file write
' happen only when logcol is empty or unset. The component count comes from
' stageCalcComponentCount or someCalcComponentCount, depending on m_IsStage. Each error element is
' listed as a line ending in "ID:" and its integer id. The double-click handler cuts that id out
' and uses it as a key into someCalcErrorComponent, so that collection must be keyed by the id
' string.
Imports System.IO
Imports System.Text
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RevitLib
Imports Autodesk.Revit.Attributes
Imports System.Reflection
Public Class SomeLogDlg

    ''' <summary>
    ''' When this holds entries, the load handler leaves the list box untouched and writes no file.
    ''' </summary>
    Public logcol As Collection
    Public m_IsStage As Boolean = False
    Private Sub SomeLogDlg_Load(sender As Object, e As EventArgs) Handles Me.Load
        If logcol Is Nothing OrElse logcol.Count = 0 Then
            lbSomeLog.Items.Clear()
            lbSomeLog.Items.Add("====================")
            lbSomeLog.Items.Add("处理的构件数：")
            lbSomeLog.Items.Add("====================")
            If m_IsStage Then
                lbSomeLog.Items.Add("场地构件共" & stageCalcComponentCount.ToString)
            Else
                lbSomeLog.Items.Add("场地构件共" & someCalcComponentCount.ToString)
            End If
            lbSomeLog.Items.Add("====================")
            Dim someCalcErrStr As String = String.Empty
            ' The saved text starts with the active document's path and a semicolon, then adds
            ' each error element's id followed by a semicolon.
            someCalcErrStr = m_commandData.Application.ActiveUIDocument.Document.PathName.ToString & ";"

            If Not someCalcErrorComponent Is Nothing AndAlso someCalcErrorComponent.Count > 0 Then
                lbSomeLog.Items.Add("构件范围错误：")
                ' Visual Basic Collection indices start at 1, so the loop runs from 1 to Count.
                For i As Integer = 1 To someCalcErrorComponent.Count
                    lbSomeLog.Items.Add("元素名：" & CType(someCalcErrorComponent(i), Element).Name.ToString & "，ID:" & CType(someCalcErrorComponent(i), Element).Id.IntegerValue.ToString)
                    someCalcErrStr = someCalcErrStr & CType(someCalcErrorComponent(i), Element).Id.ToString & ";"
                Next
            End If

            '完成。保存下构件范围错误
            ' 打开文件 
            Dim str_path As String = Assembly.GetExecutingAssembly().Location()
            str_path = str_path.Substring(0, str_path.LastIndexOf("\")) & "\temp.dat"
            If Not System.IO.File.Exists(str_path) Then
                System.IO.File.Create(str_path).Close()
            End If
            ' FileMode.Create truncates the file, so each run replaces the previous contents
            ' rather than appending to them.
            Dim fs As FileStream = New FileStream(str_path, FileMode.Create, FileAccess.Write)
            ' 创建StreamWriter对象 
            Dim sw As StreamWriter = New StreamWriter(fs, System.Text.Encoding.Default)
            sw.WriteLine(someCalcErrStr)
            sw.Flush()
            fs.Flush()
            ' 关闭流 
            sw.Close()
            fs.Close()
        End If
    End Sub

    Private Sub lbSomeLog_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lbSomeLog.MouseDoubleClick
        If lbSomeLog.SelectedItem Is Nothing OrElse lbSomeLog.SelectedItem.ToString.Length = 0 Then Exit Sub
        Dim sel_str As String = lbSomeLog.SelectedItem.ToString
        If sel_str.Length = 0 Then Exit Sub
        Dim sel_id As String = sel_str.Substring(sel_str.LastIndexOf(":") + 1)
        ' Collection.Contains checks keys, not items, so an id that is not a key of
        ' someCalcErrorComponent is ignored.
        If Not sel_id.Length = 0 AndAlso someCalcErrorComponent.Contains(sel_id) Then
            RevitClass.CenterInView(m_commandData.Application.ActiveUIDocument, CType(someCalcErrorComponent(sel_id), Element))
        End If
    End Sub

    Private Sub SomeLogDlg_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Forcing OK makes ShowDialog report OK however the dialog is closed.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
