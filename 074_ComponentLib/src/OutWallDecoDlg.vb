''' <summary>
''' A dialog that lists the public component items of the class returned by GetCptClassID in three
''' combo boxes, each headed by a blank entry. On load it clears the shared ids, queries the items,
''' and preselects the first real item in each box. Each selection change writes the matching item
''' id into TQId, ZQId or LBId, with 0 for the blank entry. The ids come from pubIdCol by the combo
''' index.
''' </summary>
Public Class OutWallDecoDlg

    ''' <summary>
    ''' Shared, so callers can read the chosen ids after the dialog closes; 0 means nothing is
    ''' chosen.
    ''' </summary>
    Public Shared TQId As Integer = 0
    Public Shared ZQId As Integer = 0
    Public Shared LBId As Integer = 0


    Public paperid As Integer
    ''' <summary>
    ''' Holds the item ids in the same order as the names added to each combo box.
    ''' </summary>
    Dim pubIdCol As New Collection

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OutWallDecoDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadWQZS()
    End Sub

    Private Sub LoadWQZS()
        ComboTQM.Items.Clear()
        ComboZQM.Items.Clear()
        ComboLB.Items.Clear()
        ComboTQM.Items.Add("")
        ComboZQM.Items.Add("")
        ComboLB.Items.Add("")
        ' Reset before the query, so a failed or empty query leaves only the blank entries and all
        ' three ids at 0.
        pubIdCol.Clear()
        TQId = 0
        ZQId = 0
        LBId = 0

        '查出外墙装饰的所有公共构件实例
        Dim datasetIDName As DataSet = Nothing
        Dim fenlei As Integer = Func.DBOperationClass.GetCptClassID("装饰", "外墙面")
        Dim strSQLSelectPara As String
        strSQLSelectPara = "select id ,name from pub_cpt_item where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fenlei)
        If Not g_db.QueryInterfacePara(strSQLSelectPara, datasetIDName, "查询公共构件实例出错！") Then
            Exit Sub
        End If
        '结果为空
        If datasetIDName.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        For i = 0 To datasetIDName.Tables(0).Rows.Count - 1
            ' Collection is 1-based and each combo has the blank at index 0, so combo index i
            ' matches pubIdCol item i; the second row sits at combo index 2 and is
            ' pubIdCol.Item(2).
            pubIdCol.Add(datasetIDName.Tables(0).Rows(i).Item("id"))
            ComboTQM.Items.Add(datasetIDName.Tables(0).Rows(i).Item("name"))
            ComboZQM.Items.Add(datasetIDName.Tables(0).Rows(i).Item("name"))
            ComboLB.Items.Add(datasetIDName.Tables(0).Rows(i).Item("name"))
        Next

        ' Setting SelectedIndex raises SelectedIndexChanged, which stores the first row's id.
        If ComboTQM.Items.Count > 1 Then
            ComboTQM.SelectedIndex = 1
        End If
        If ComboZQM.Items.Count > 1 Then
            ComboZQM.SelectedIndex = 1
        End If
        If ComboLB.Items.Count > 1 Then
            ComboLB.SelectedIndex = 1
        End If
    End Sub

    Private Sub ComboTQM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboTQM.SelectedIndexChanged
        ' Index 0 is the blank entry and -1 means no selection; both give 0.
        If ComboTQM.SelectedIndex < 1 Then
            TQId = 0
        Else
            TQId = pubIdCol.Item(ComboTQM.SelectedIndex)
        End If
    End Sub

    Private Sub ComboZQM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboZQM.SelectedIndexChanged
        If ComboZQM.SelectedIndex < 1 Then
            ZQId = 0
        Else
            ZQId = pubIdCol.Item(ComboZQM.SelectedIndex)
        End If
    End Sub

    Private Sub ComboLB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboLB.SelectedIndexChanged
        If ComboLB.SelectedIndex < 1 Then
            LBId = 0
        Else
            LBId = pubIdCol.Item(ComboLB.SelectedIndex)
        End If
    End Sub

End Class
