' A dialog for defining one new sheet. On load it fills the title block list and proposes a sheet
' number for the first discipline. The user picks views through a nested AddView dialog, which
' stores its result in View_New. On OK, the number and name are validated and then copied into
' newSheetProperty. The caller must set doc and PicHost before showing the form, because Load and
' the view picker both read them.
Imports Autodesk.Revit.DB
Imports PlaneDrawLib.CreateSheet
Imports DevExpress.XtraGrid
Imports Autodesk.Revit.UI
Imports System.Collections.Generic
Imports DevExpress.XtraEditors
Imports System.Text.RegularExpressions
Public Class NewFrm
    Public PicHost As GridControl
    ''' <summary>
    ''' Replaced by AddView's dictionary each time the picker is confirmed.
    ''' </summary>
    Public listRemove As New Dictionary(Of String, List(Of ElementId))
    Public newSheetProperty As New SheetProperty
    Public doc As Document
    Public m_Handler As New ViewEventHandler
    Public m_ExEvent As ExternalEvent
    Private Sub NewFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AddTitleBlock(TItle_New, Nothing, doc)
        ' "无" is appended after the loaded titles, so Items is never empty. If AddTitleBlock added
        ' nothing, Items(0) is "无" and becomes the default.
        TItle_New.Properties.Items.Add("无")
        If TItle_New.Properties.Items.Contains("A0 公制") Then
            TItle_New.Text = "A0 公制"
        Else
            TItle_New.Text = TItle_New.Properties.Items(0)
        End If
        '默认为建筑和图纸编号
        Major_New.SelectedIndex = 0
        Dim majorstr As String = Major_New.SelectedItem
        ' The same call runs again in Major_New_SelectedIndexChanged, so the proposed number
        ' follows every discipline change.
        Sheetnum_New.Text = Getsheet(0, majorstr, PicHost)

    End Sub

    Private Sub Cancel_New_Click(sender As Object, e As EventArgs) Handles Cancel_New.Click
        Me.Close()
    End Sub

    Private Sub Major_New_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Major_New.SelectedIndexChanged
        Dim majorstr As String = Major_New.SelectedItem
        Sheetnum_New.Text = Getsheet(0, majorstr, PicHost)
    End Sub
    ''' <summary>
    ''' The checks run in order (empty, forbidden character, duplicate number), so only the first
    ''' failure is reported. For example, "A:101" fails on the colon before uniqueness is tested.
    ''' </summary>
    Shared Function JudgeStr(strin As String, datal As List(Of SheetProperty))
        Dim listNum As New List(Of String)
        For Each SheetProperty In datal
            listNum.Add(SheetProperty.sheetNumber)
        Next
        Dim checkresult As Boolean = True
        Dim resinputstr As String
        ' An alternation of thirteen escaped characters; a single occurrence anywhere in the text
        ' is enough to match.
        resinputstr = "(\\" & "|\:" & "|\{" & "|\}" & "|\[" & "|\]" & "|\|" & "|\;" & "|\<" & "|\>" & "|\?" & "|\`" & "|\~" & ")"
        Dim rg_InputStr As Regex = New Regex(resinputstr)
        If strin = "" Then
            MsgBox("图纸编号或名称为空", MsgBoxStyle.Information, "提示")
            checkresult = False
        ElseIf rg_InputStr.IsMatch(strin) Then
            MsgBox("名称不能包含下列任一字符：" & vbLf & " \ : { } [ ] | ; < > ? ` ~ " & vbLf & "也不能包含任何不能打印的字符。", MsgBoxStyle.Information, "提示")
            strin = ""
            checkresult = False
        ElseIf listNum.Contains(strin) Then
            MsgBox("图纸编号已被使用，请输入唯一编号", MsgBoxStyle.Information, "提示")
            checkresult = False
        End If
        Return checkresult
    End Function
    ''' <summary>
    ''' Same as the overload above, but with no duplicate check against existing sheets.
    ''' </summary>
    Shared Function JudgeStr(strin As String)
        Dim listNum As New List(Of String)
        Dim checkresult As Boolean = True
        Dim resinputstr As String
        resinputstr = "(\\" & "|\:" & "|\{" & "|\}" & "|\[" & "|\]" & "|\|" & "|\;" & "|\<" & "|\>" & "|\?" & "|\`" & "|\~" & ")"
        Dim rg_InputStr As Regex = New Regex(resinputstr)
        If strin = "" Then
            MsgBox("图纸编号或名称为空", MsgBoxStyle.Information, "提示")
            checkresult = False
        ElseIf rg_InputStr.IsMatch(strin) Then
            MsgBox("名称不能包含下列任一字符：" & vbLf & " \ : { } [ ] | ; < > ? ` ~ " & vbLf & "也不能包含任何不能打印的字符。", MsgBoxStyle.Information, "提示")
            strin = ""
            checkresult = False
        End If
        Return checkresult
    End Function
    Private Sub Ok_New_Click(sender As Object, e As EventArgs) Handles Ok_New.Click
        If View_New.Text = "" Then
            MsgBox("请选择要添加的视图", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        ' The grid's data source is used as the list of existing sheets for the uniqueness check.
        If JudgeStr(Sheetnum_New.Text, PicHost.DataSource) = False Then
            Exit Sub
        End If
        ' The name gets only the empty and character checks; it may equal an existing sheet
        ' number.
        If JudgeStr(Sheetname_New.Text) = False Then
            Exit Sub
        End If
        Dim viewnameNew As String = View_New.Text
        newSheetProperty.direction = Direc_New.Text
        ' Both major and majorStyle receive the same discipline text.
        newSheetProperty.major = Major_New.Text
        newSheetProperty.majorStyle = Major_New.Text
        newSheetProperty.sheetNumber = Sheetnum_New.Text
        newSheetProperty.sheetName = Sheetname_New.Text
        newSheetProperty.title = TItle_New.Text
        newSheetProperty.viewName = viewnameNew
        ' The Tag holds AddView.listviewID from the last confirmed pick.
        newSheetProperty.ViewId = View_New.Tag
        ' Setting DialogResult closes this modal form and returns OK to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub View_New_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles View_New.ButtonClick
        Dim s As DevExpress.XtraEditors.ButtonEdit = CType(sender, DevExpress.XtraEditors.ButtonEdit)
        Dim AddView As New AddView
        AddView.doc = doc
        AddView.listSheetP = PicHost.DataSource
        AddView.PicHost = PicHost
        ' Passes the current selection, which is Nothing before the first pick.
        AddView.beforeStr = View_New.Tag
        ' On cancel, the text, tag and listRemove keep their previous values.
        If AddView.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            View_New.Text = AddView.liststr
            View_New.Tag = AddView.listviewID
            listRemove = AddView.listRemove
        End If
    End Sub


End Class
