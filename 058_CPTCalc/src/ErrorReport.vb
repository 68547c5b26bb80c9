' Fills listErrElem from 发生错误的构件.txt, which sits next to the executing assembly, and counts the
' distinct element ids it names. The first line holds tab-separated ids, which may be preceded by
' a document path. Later lines are listed as they are, and any 构件Id number in them is counted.
' Double-clicking a listed line with such an id centres that element in the active view. It relies
' on m_doc and m_commandData, which ErrorReportCmd sets before showing the form.
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB
Imports RevitLib.RevitDBOClass
Imports RevitLib.RevitClass

Public Class ErrorReport


    Private Sub ErrorReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Dim errorCount As Double = 0
        Dim fs As System.IO.FileStream = Nothing
        Try
            Dim errorElems As New Collection

            Dim sFilePath As String = System.Reflection.Assembly.GetExecutingAssembly().Location

            sFilePath = sFilePath.Substring(0, sFilePath.LastIndexOfAny({"\"c, "/"c})) & "\发生错误的构件.txt"

            fs = New System.IO.FileStream(sFilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim sr As New System.IO.StreamReader(fs, System.Text.Encoding.Default)

            listErrElem.Items.Clear()
            listErrElem.Items.Add("构件错误如下：")
            ' A null first line becomes "", which gives one empty token that fails in the inner
            ' Try.
            For Each s As String In If(sr.ReadLine, "").Split(vbTab)
                ' A non-numeric token containing a backslash is treated as a document path. If it
                ' differs from the active document's path, the remaining tokens on the first line
                ' are ignored, but the later lines are still read.
                If Not IsNumeric(s) AndAlso s.Contains("\") Then
                    If Not (m_doc.PathName.ToString = s) Then
                        Exit For
                    End If
                End If

                Try
                    ' A token is counted only if its element has a non-empty 类名. Non-integer
                    ' tokens or missing elements throw, and the error is swallowed.
                    If (GetProperValue(m_doc.GetElement(New ElementId(CType(s, Integer))), m_doc, "类名") <> String.Empty) Then
                        listErrElem.Items.Add("类名：" & m_doc.GetElement(New ElementId(CType(s, Integer))).Name.ToString & " 构件ID：" & s.ToString)
                        ' errorElems is keyed by the id string. A duplicate id throws at Add after
                        ' it has been listed, so it is shown again but not counted again.
                        errorElems.Add(s, s)
                        errorCount += 1
                    End If
                Catch ex As Exception
                End Try
            Next

            While sr.Peek() > -1
                Dim lineStr As String = sr.ReadLine()
                If lineStr <> "" Then

                    ' The pattern accepts either an ASCII or a full-width colon after 构件Id.
                    Dim id As String = Regex.Match(lineStr, "构件Id[:：](?<value>\d+)").Groups("value").Value
                    If id <> "" AndAlso errorElems.Contains(id) = False Then
                        errorElems.Add(id, id)
                        errorCount += 1

                    End If
                    listErrElem.Items.Add(lineStr)
                End If
            End While

            fs.Flush()

            sr.Close()
            fs.Close()

        Catch exp As Exception
            ' Any exception while reading ends up here, and the list keeps whatever was added
            ' before the failure.
            Dim sFilePath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            sFilePath = sFilePath.Substring(0, sFilePath.LastIndexOfAny({"\"c, "/"c})) & "\发生错误的构件.txt"
            ' A missing file is created here; an existing one is kept.
            If Not System.IO.File.Exists(sFilePath) Then System.IO.File.Create(sFilePath).Close()
        Finally
            If fs IsNot Nothing Then fs.Close()
        End Try

        ' A zero count also clears the heading and any listed lines that had no id.
        If errorCount > 0 Then
            Me.Text = "图纸构件错误率: " & CStr(errorCount) & "个异常构件"
        Else
            listErrElem.Items.Clear()
        End If
    End Sub


    Private Sub listErrElem_MouseDoubleClick_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles listErrElem.MouseDoubleClick
        If listErrElem.SelectedItem Is Nothing OrElse listErrElem.SelectedItem.ToString.Length = 0 Then
            Return
        End If

        Dim strElemID As String = listErrElem.SelectedItem.ToString()

        If strElemID.Length <> 0 Then
            Dim elemName As String = ""
            ' The id is taken only from 构件Id text, so lines from the first-line section (which use
            ' 构件ID) do not respond.
            Dim idMatch As Match = Regex.Match(strElemID, "构件Id[:：](?<value>\d+)")
            If idMatch.Success Then
                elemName = idMatch.Groups("value").Value
            End If
            If elemName.Length <> 0 Then
                Try

                    If IsNumeric(elemName) Then
                        ' Failures to find or centre the element are ignored silently.
                        CenterInView(m_commandData.Application.ActiveUIDocument, m_doc.GetElement(New ElementId(CType(elemName, Integer))), 5.0)
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

End Class
