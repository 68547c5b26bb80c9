' Summarizes a calculation run in a form: Init lists each element whose "失败数量" property is
' non-empty and fills the count labels, and double-clicking a list entry centers the active view
' on that element. Each entry written by Init ends with "id:" plus the element id, which the
' double-click handler parses back, so both methods must keep that text format.
Imports Autodesk.Revit.DB
Imports AZCommInit
Imports PeltaTia

Public Class CalcResultShow

    Public Sub Init(time As String, elemList As List(Of Autodesk.Revit.DB.Element), Optional sucCount As Integer = 0)

        Dim ErrCount As Integer = 0
        For Each e In elemList

            ' Elements with an empty "失败数量" value are neither listed nor counted.
            Dim value = CommInit.PropertyOperate.GetPropertyValue(e, "失败数量")
            If value <> String.Empty Then
                listErrElem.Items.Add("管道ID:" & e.Name.ToString() & "id:" & e.Id.ToString())
                ErrCount += 1
            End If
        Next
        Label1.Text &= time
        ' The total is failed plus sucCount; for example, 3 failed and 10 succeeded shows 13.
        Label3.Text = String.Format("总数量：{0}条", ErrCount + sucCount)
        Label4.Text = String.Format("计算成功数量：{0}条", sucCount)
        Label2.Text = String.Format("计算失败数量：{0}条", ErrCount)


    End Sub
    '双击事件
    Private Sub listErrElem_MouseDoubleClick_1(sender As Object, e As MouseEventArgs) Handles listErrElem.MouseDoubleClick

        If listErrElem.SelectedItem Is Nothing Then Return
        If listErrElem.SelectedItem.ToString.Length = 0 Then Return

        Dim strContent = listErrElem.SelectedItem.ToString()
        If strContent.Length = 0 Then Return
        ' Takes the text after the last "id:", so "管道ID:Pipe1id:12345" yields "12345"; the
        ' uppercase "ID:" prefix does not match.
        Dim idstr As String = strContent.Substring(strContent.LastIndexOf("id:") + "id:".Length)
        If idstr.Length = 0 Then Return

        ' Any exception from the id conversion or from centering the view is caught and ignored.
        Try

            '将视图聚焦到选中的图元
            If IsNumeric(idstr) Then

                Dim iselemid As Integer = CInt(idstr)
                Dim elemid As New ElementId(iselemid)

                Call RevitCommonClass.CenterInView(m_commandData.Application.ActiveUIDocument, m_doc.GetElement(elemid), 5.0#)
            End If

        Catch ex As Exception

        End Try

    End Sub
End Class
