' Lets the user choose target floor ranges for one paper type. The caller sets PaperType and
' OriFloor before showing the dialog. On load, LoadFloor queries every floor range of that type,
' formats each one as "from~to" text, and lists all of them except the one equal to OriFloor. OK
' converts the checked items back into layer numbers in FloorNums and closes with DialogResult.OK.
Imports Func
Public Class Areacopy1dlg
    Public PaperType As String = ""
    Public OriFloor As String = ""
    ''' <summary>
    ''' OK_Button_Click fills this array. It starts as Nothing, and each checked item appends one
    ''' entry after any values it already holds.
    ''' </summary>
    Public FloorNums() As Integer = Nothing
    Private Sub Areacopy1dlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Me.TreeViewFloor.Items Is Nothing Then
            Return
        End If
        Dim Id As Integer = paperclass.GetPaperId(PaperType, Func.PaperClass.Getlayerfrom(OriFloor))
        Dim i As Integer
        Dim Index As Integer
        ' Items are visited in list order, so FloorNums keeps the same order as the list.
        For i = 0 To Me.TreeViewFloor.Items.Count - 1
            If Me.TreeViewFloor.GetItemChecked(i) Then
                Index = paperclass.Getlayerfrom(Me.TreeViewFloor.GetItemText(Me.TreeViewFloor.Items(i)))
                If FloorNums Is Nothing Then
                    ' The first entry turns Nothing into a one-element array. Each later ReDim
                    ' Preserve to the old Length adds one slot: length 2 becomes 3, and index 2
                    ' receives the new value.
                    ReDim FloorNums(0)
                Else
                    ReDim Preserve FloorNums(FloorNums.Length)
                End If
                FloorNums(FloorNums.Length - 1) = Index
            End If

        Next
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' This handler and the empty Areacopy1dlg_Load both handle the same Load event. The list is
    ''' filled here.
    ''' </summary>
    Private Sub CopyFloordlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadFloor()
    End Sub


    Private Sub LoadFloor()
        Dim ds As DataSet = Nothing
        Dim str As String = "select a.layerfrom ,a.layerto from prj_paper a ,prj_paper_type b  where b.name=? and b.id=a.pid"
        g_db.SqlParameters.Clear()
        ' The single ? placeholder is bound to PaperType, so drawings are matched by the paper
        ' type's name.
        g_db.SqlParameters.Add(Me.PaperType, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(str, ds, "查询源楼层出错！") = False Then Return
        TreeViewFloor.Items.Clear()

        '处理结构施工图的楼层标准层
        If Me.PaperType = "结构平面图" Then

            ' Structural plans show each end with its height from GetfloorJGBG, for example
            ' "3(12.5m)~5(18.5m)". Layer -100 gets the 基础层 label in place of its number.
            For i = 0 To ds.Tables(0).Rows.Count - 1
                Dim des1 As String = ""
                Dim des2 As String = ""
                If CInt(ds.Tables(0).Rows(i)("layerfrom")) = -100 Then
                    des1 = "基础层(" & PaperClass.GetfloorJGBG(g_db, -100) & "m)"
                Else
                    des1 = CStr(ds.Tables(0).Rows(i)("layerfrom")) & "(" & PaperClass.GetfloorJGBG(g_db, CInt(ds.Tables(0).Rows(i)("layerfrom"))) & "m)"
                End If
                If CInt(ds.Tables(0).Rows(i)("layerto")) = -100 Then
                    des2 = "基础层(" & PaperClass.GetfloorJGBG(g_db, -100) & "m)"
                Else
                    des2 = CStr(ds.Tables(0).Rows(i)("layerto")) & "(" & PaperClass.GetfloorJGBG(g_db, CInt(ds.Tables(0).Rows(i)("layerto"))) & "m)"
                End If


                ' OriFloor must equal this exact text, including the height suffixes, for the
                ' source range to be left out.
                If des1 & "~" & des2 = OriFloor Then Continue For
                TreeViewFloor.Items.Add(des1 & "~" & des2)
            Next
        Else
            ' Other paper types use bare layer numbers, such as "1~3", with the same 基础层
            ' substitution for -100.
            For i = 0 To ds.Tables(0).Rows.Count - 1
                Dim des1 As String = ""
                Dim des2 As String = ""
                If CInt(ds.Tables(0).Rows(i)("layerfrom")) = -100 Then
                    des1 = "基础层"
                Else
                    des1 = ds.Tables(0).Rows(i)("layerfrom")
                End If
                If CInt(ds.Tables(0).Rows(i)("layerto")) = -100 Then
                    des2 = "基础层"
                Else
                    des2 = ds.Tables(0).Rows(i)("layerto")
                End If


                If des1 & "~" & des2 = OriFloor Then Continue For
                TreeViewFloor.Items.Add(des1 & "~" & des2)
            Next

        End If

    End Sub

    Private Sub BtnAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAll.Click
        If TreeViewFloor.Items.Count = 0 Then Return
        Dim i As Integer
        For i = 0 To TreeViewFloor.Items.Count - 1
            TreeViewFloor.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub BtnNotAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNotAll.Click
        If TreeViewFloor.Items.Count = 0 Then Return
        Dim i As Integer
        For i = 0 To TreeViewFloor.Items.Count - 1
            TreeViewFloor.SetItemChecked(i, False)
        Next
    End Sub
End Class
