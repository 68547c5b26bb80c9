' Log window for a calculation run. It lists when the results were saved, how many components were
' updated and which ones failed, and writes the same failures to CPTCalcLog.txt in the add-in
' assembly's folder. Loading reads shared state (times, calcComponentCount,
' projCalcErrorComponent, projCalcErrorString, m_commandData), sets IsCompleteCalc and resets
' calcComponentCount after the file is written. Double-clicking a failure line takes the numeric
' ID from its text and centres that element in the active view.
Imports System.IO

Public Class ConnectLog
    Public LogCol As Collection

    Private Sub LogDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 保存日志
        IsCompleteCalc = True
        ' The summary and the file write happen only when LogCol is unset or empty; a filled
        ' LogCol leaves the list box untouched.
        If LogCol Is Nothing OrElse LogCol.Count = 0 Then
            Me.ListBoxLog.Items.Clear()
            Me.ListBoxLog.Items.Add("")
            Me.ListBoxLog.Items.Add("计算结果保存时间：")

            Me.ListBoxLog.Items.Add("")
            Me.ListBoxLog.Items.Add(times)
            Me.ListBoxLog.Items.Add("")
            Me.ListBoxLog.Items.Add("已更新组件数量：" + calcComponentCount.ToString)
            Me.ListBoxLog.Items.Add("")

            Dim compIds As String = String.Empty
            ' The file text is the project path, then each failed component's element id followed
            ' by a semicolon, then a line break and one error string per line, e.g.
            ' "proj.rvt;1029;1030;" followed by the messages.
            compIds = m_commandData.Application.ActiveUIDocument.Document.PathName.ToString + ";"
            If (projCalcErrorComponent IsNot Nothing AndAlso projCalcErrorComponent.Count > 0) OrElse (projCalcErrorString IsNot Nothing AndAlso projCalcErrorString.Count > 0) Then
                Me.ListBoxLog.Items.Add("计算失败（详细信息可在日志文件中查看）：")
                If projCalcErrorComponent IsNot Nothing AndAlso projCalcErrorComponent.Count > 0 Then
                    Dim comCount As Integer = projCalcErrorComponent.Count
                    ' projCalcErrorComponent is a VB Collection, so its indices run from 1 to
                    ' Count.
                    For i As Integer = 1 To comCount
                        ' Each entry is written as "组件：name ID:  number", with two spaces after
                        ' "ID:", which the double-click handler's pattern depends on.
                        Me.ListBoxLog.Items.Add("组件：" + CType(projCalcErrorComponent(i), Autodesk.Revit.DB.Element).Name.ToString + " ID:  " + CType(projCalcErrorComponent(i), Autodesk.Revit.DB.Element).Id.IntegerValue.ToString)
                        compIds = compIds + CType(projCalcErrorComponent(i), Autodesk.Revit.DB.Element).Id.ToString + ";"
                    Next
                End If
                ' The line break is added even when only error strings failed, so the messages
                ' always start on the second line.
                compIds += vbCrLf
                If projCalcErrorString IsNot Nothing AndAlso projCalcErrorString.Count > 0 Then
                    For Each projerr As String In projCalcErrorString
                        Me.ListBoxLog.Items.Add(projerr)
                        compIds = compIds + projerr + vbCrLf
                    Next
                End If
            End If

            Dim myassly As Reflection.Assembly
            myassly = System.Reflection.Assembly.GetExecutingAssembly
            Dim m_CodeBase As String = myassly.Location
            '得到上层目录
            m_CodeBase = m_CodeBase.Substring(0, m_CodeBase.LastIndexOf("\")) + "\CPTCalcLog.txt"
            If Not IO.File.Exists(m_CodeBase) Then
                IO.File.Create(m_CodeBase).Close()
            End If
            ' FileMode.Create truncates an existing file, so each load replaces the previous log
            ' instead of adding to it.
            Dim fsnew As New FileStream(m_CodeBase, FileMode.Create, FileAccess.Write)
            ' The text is written in the system's default encoding.
            Dim swFromFile As New StreamWriter(fsnew, System.Text.Encoding.Default)
            swFromFile.WriteLine(compIds)
            swFromFile.Flush()
            fsnew.Flush()
            swFromFile.Close()
            fsnew.Close()
            '复位计算数
            calcComponentCount = 0
        End If

    End Sub

    Private Sub ListBoxLog_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBoxLog.MouseDoubleClick
        If ListBoxLog.SelectedItem Is Nothing OrElse ListBoxLog.SelectedItem.ToString.Length = 0 Then Return
        Dim strItemText As String = ListBoxLog.SelectedItem.ToString
        If strItemText.Length = 0 Then Return

        '            组件：受力钢筋:201	    ID:  1029
        '            组件：受力钢筋:201	    ID:  1029
        Dim id As String = ""
        ' The pattern needs "ID:" plus exactly two spaces and an optionally negative integer;
        ' headers and error strings do not match, leave id empty and end the handler.
        Dim _match1 As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(strItemText, "ID:  (-?\d+)")
        If _match1.Success Then
            ' The group name "1" refers to the first numbered capture group, the digits.
            id = _match1.Groups("1").Value
        End If
        If id.Length = 0 Then Return

        ' Contains looks for an item stored under the id string as its key; if none exists, the
        ' element is looked up in m_doc by the parsed integer id.
        If projCalcErrorComponent.Contains(id) Then
            RevitLib.RevitClass.CenterInView(m_commandData.Application.ActiveUIDocument, projCalcErrorComponent(id))
        Else
            RevitLib.RevitClass.CenterInView(m_commandData.Application.ActiveUIDocument, m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(id))))
        End If

    End Sub
End Class
