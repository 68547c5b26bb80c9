' Lists the elements recorded in the temp.dat file beside the add-in assembly and centres one in
' the active view when it is double-clicked. On load the file is read and split on tab characters.
' A path entry is checked against the active document's path. Each numeric entry whose element has
' a non-empty value for the parameter read by GetProperValue is shown as a line ending in "ID:"
' and its id. The double-click handler relies on that format and takes the text after the last
' ASCII colon as the id. Closing the form clears the shared FrmSomeCalcError reference.
Imports System.IO
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes

Imports RevitLib
Imports LockClass
Imports System.Reflection

Public Class SomeCalcErrorReport

    Private Sub ListBox1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lbErrorElem.MouseDoubleClick
        If lbErrorElem.SelectedItem Is Nothing OrElse lbErrorElem.SelectedItem.ToString.Length = 0 Then Exit Sub
        Dim sel_str As String = lbErrorElem.SelectedItem.ToString
        If sel_str.Length = 0 Then Exit Sub
        ' For "元素名：Wall，ID:1234" the full-width colon is not matched, so the text after "ID:"
        ' gives "1234". The header line has no ASCII colon, so LastIndexOf returns -1, the whole
        ' line is taken, and it then fails IsNumeric.
        Dim sel_id As String = sel_str.Substring(sel_str.LastIndexOf(":") + 1)
        If Not sel_id.Length = 0 Then
            ' A stale id whose element lookup or centring throws is swallowed, so the double-click
            ' simply does nothing.
            Try
                If IsNumeric(sel_id) Then
                    RevitClass.CenterInView(m_commandData.Application.ActiveUIDocument, m_doc.GetElement(New ElementId(CType(sel_id, Integer))))
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub SomeCalcErrorReport_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim error_entrance As Double = 0
        Try
            Dim str_path As String = Assembly.GetExecutingAssembly().Location()
            str_path = str_path.Substring(0, str_path.LastIndexOf("\")) & "\temp.dat"
            Dim fs As FileStream = New FileStream(str_path, FileMode.Open, FileAccess.Read)
            Dim sr As StreamReader = New StreamReader(fs, System.Text.Encoding.Default)
            lbErrorElem.Items.Clear()
            lbErrorElem.Items.Add("请选择视口，P偏大！")
            Dim eleids() As String = sr.ReadToEnd().Split(vbTab)
            If eleids.Length > 0 Then
                For Each itm As String In eleids
                    If Not IsNumeric(itm) Then
                        If itm.Contains("\") Then
                            ' A path entry that differs from the active document's path ends the
                            ' scan, so ids stored for another model are not listed.
                            If Not m_commandData.Application.ActiveUIDocument.Document.PathName.ToString = itm Then Exit For
                        End If
                    End If
                    ' Non-numeric entries make CType throw here and are skipped by the empty
                    ' Catch, as are ids of elements no longer in the document.
                    Try
                        Dim slt As String = m_doc.GetElement(New ElementId(CType(itm, Integer))).GetProperValue(m_doc, "操作类型")
                        If Not slt = String.Empty Then '只有同为某某功能建立的实体，才读取
                            lbErrorElem.Items.Add("元素名：" & m_doc.GetElement(New ElementId(CType(itm, Integer))).Name.ToString & "，ID:" & itm.ToString)
                            error_entrance += 1
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
            fs.Flush()
            sr.Close()
            fs.Close()
        Catch ex As Exception
            ' Any failure, such as a missing file, ends up here and leaves an empty temp.dat so
            ' that the next read finds a file.
            Dim str_path As String = Assembly.GetExecutingAssembly().Location()
            str_path = str_path.Substring(0, str_path.LastIndexOf("\")) & "\temp.dat"
            If Not File.Exists(str_path) Then File.Create(str_path).Close()
        End Try
        If error_entrance > 0 Then
            Me.Text = "场地错误--存在元素" & CStr(error_entrance) & "个，请单击选择，双击可定位！"
        Else
            ' With no matching elements even the header line is removed, leaving an empty list and
            ' the default title.
            lbErrorElem.Items.Clear()
        End If
    End Sub

    Private Sub SomeCalcErrorReport_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        FrmSomeCalcError = Nothing
    End Sub
End Class
