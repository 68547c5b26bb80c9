''' <summary>
''' Shows the floor range of the paper given by Paperid and lists, in TreeViewFloor, the floor
''' ranges of every paper whose type is named 建筑平面图, except any whose text equals that range. Load
''' builds the range text and hands it to LoadFloor, which runs the query and fills the list. The OK
''' and Cancel buttons only set DialogResult and close the dialog.
''' </summary>
Public Class CopyDTJBdlg

    ''' <summary>
    ''' Load reads this to look up the source range, so it must be set before the dialog is shown;
    ''' it defaults to 0.
    ''' </summary>
    Public Paperid As Integer = 0

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub CopyDTJBdlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sprintFntice As String
        Dim layerfrom As Integer
        Dim layerto As Integer

        layerfrom = Func.PaperClass.Getlayerfrom(Paperid)
        Dim strLayerFrom As String = ""
        ' A layer value of -100 is displayed as 基础层 here and in LoadFloor, so both sides of the
        ' later text comparison use the same wording.
        If layerfrom = -100 Then
            strLayerFrom = "基础层"
        Else
            strLayerFrom = CStr(layerfrom)
        End If

        layerto = Func.PaperClass.Getlayerto(Paperid)
        Dim strLayerTo As String = ""
        If layerto = -100 Then
            strLayerTo = "基础层"
        Else
            strLayerTo = CStr(layerto)
        End If

        ' For example, a layerfrom of -100 and a layerto of 3 give "基础层~3".
        sprintFntice = strLayerFrom & "~" & strLayerTo
        LoadFloor(sprintFntice)

    End Sub
    '加载楼层
    Private Sub LoadFloor(ByVal OrigFloor As String)

        Dim strSQL As String = "select a.layerfrom ,a.layerto from prj_paper a ,prj_paper_type b  " & _
        "where b.name=? and b.id=a.pid"
        Dim dtFloor As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add("建筑平面图", Nothing, Nothing, Nothing)
        ' On a failed query the method returns before the clear, so the list keeps its previous
        ' items.
        If Not g_db.QueryInterfacePara(strSQL, dtFloor, "查询源楼层出错！") Then Return
        TreeViewFloor.Items.Clear()
        For i As Integer = 0 To dtFloor.Tables(0).Rows.Count - 1
            Dim striif As String = ""
            Dim straitol As String = ""

            If CInt(dtFloor.Tables(0).Rows(i).Item("layerfrom")) = -100 Then
                striif = "基础层"
            Else
                striif = CStr(dtFloor.Tables(0).Rows(i).Item("layerfrom"))
            End If

            If CInt(dtFloor.Tables(0).Rows(i).Item("layerto")) = -100 Then
                straitol = "基础层"
            Else
                straitol = CStr(dtFloor.Tables(0).Rows(i).Item("layerto"))
            End If

            Dim sprintFntice As String = ""
            ' Rows whose text matches the source range are skipped. Other repeated ranges are each
            ' added again.
            If striif & "~" & straitol = OrigFloor Then Continue For
            sprintFntice = striif & "~" & straitol

            TreeViewFloor.Items.Add(sprintFntice)

        Next i

    End Sub
End Class
