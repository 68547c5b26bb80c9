Imports CadLib

''' <summary>
''' 转化墙, one wall kind: written from its caller (WallForm's 增加 and 修改), which the first commit does not hold in
''' this library (the add-in's WallSetForm in 069 is another version, for the host's drawings). It sets which CAD
''' layers (prj_layer_cad) hold the wall lines of a wall kind, the kind (a class of 墙,栏板(杆)), its thicknesses
''' and the layers of the openings in those walls; OK adds the setting to the owner's list (mode 0) or replaces
''' the current one (mode 1), as the owner shows its saved settings (WallForm.GetTable).
''' </summary>
Public Class WallSetForm
    Inherits Form

    Private CadObj As CadCore
    Private ReckonObj As ReckonFormClass
    Private OwnerForm As WallForm
    Private Mode As Integer
    Public ReadOnly ListWallLine As New CheckedListBox With {.Location = New Point(12, 28), .Size = New Size(200, 150), .CheckOnClick = True}
    Public ReadOnly ListMCD As New CheckedListBox With {.Location = New Point(224, 28), .Size = New Size(200, 150), .CheckOnClick = True}
    Public ReadOnly ComboType As New ComboBox With {.Location = New Point(80, 190), .Width = 132}
    Public ReadOnly TextWidth As New TextBox With {.Location = New Point(292, 190), .Width = 132}
    ''' <summary>The CAD layers: list text (the layer name) and its fno.</summary>
    Private ReadOnly layers As New List(Of KeyValuePair(Of String, Integer))

    Public Sub New()
        Text = "转化墙设置"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(436, 260)
        Controls.Add(New Label With {.Text = "墙线图层", .Location = New Point(12, 8), .AutoSize = True})
        Controls.Add(New Label With {.Text = "门窗洞图层", .Location = New Point(224, 8), .AutoSize = True})
        Controls.Add(New Label With {.Text = "墙类型：", .Location = New Point(12, 194), .AutoSize = True})
        Controls.Add(New Label With {.Text = "墙厚：", .Location = New Point(224, 194), .AutoSize = True})
        Controls.AddRange(New Control() {ListWallLine, ListMCD, ComboType, TextWidth})
        ComboType.Items.AddRange(New Object() {"砌体外墙", "砌体内墙", "砼外墙", "砼内墙", "电梯井墙", "间壁墙", "砖基础", "栏板", "栏杆", "幕墙"})
        ComboType.SelectedIndex = 0
        Dim ok As New Button With {.Text = "确定", .Location = New Point(268, 224)}
        Dim cancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel, .Location = New Point(350, 224)}
        AddHandler ok.Click, AddressOf OK_Click
        Controls.Add(ok)
        Controls.Add(cancel)
        AcceptButton = ok
        CancelButton = cancel
    End Sub

    ''' <summary>Mode 0 adds a setting to owner's list, 1 replaces its current one.</summary>
    Public Sub Init(ByVal cad As CadCore, ByVal reckon As ReckonFormClass, ByVal owner As WallForm, ByVal mode As Integer)
        CadObj = cad
        ReckonObj = reckon
        OwnerForm = owner
        Me.Mode = mode
        LoadLayers()
    End Sub

    Private Sub LoadLayers()
        layers.Clear()
        ListWallLine.Items.Clear()
        ListMCD.Items.Clear()
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara("select fno, layername from prj_layer_cad order by fno", ds, "查询实际图层信息不成功") Then Return
        For Each row As DataRow In ds.Tables(0).Rows
            Dim name As String = CStr(row("layername"))
            layers.Add(New KeyValuePair(Of String, Integer)(name, CInt(row("fno"))))
            ListWallLine.Items.Add(name)
            ListMCD.Items.Add(name)
        Next
    End Sub

    ''' <summary>Shows a setting being changed: its layers checked, its kind and thicknesses.</summary>
    Public Sub formLoad(ByVal layernamecol As Collection, ByVal layerfnocol As Collection, ByVal widecol As Collection, ByVal type As String,
                        ByVal mcdFnoCol As Collection, ByVal mcdNameCol As Collection)
        CheckLayers(ListWallLine, layerfnocol)
        CheckLayers(ListMCD, mcdFnoCol)
        ComboType.Text = type
        Dim widths As New List(Of String)
        If widecol IsNot Nothing Then
            For Each w As Object In widecol
                widths.Add(CStr(w))
            Next
        End If
        TextWidth.Text = String.Join(",", widths)
    End Sub

    Private Sub CheckLayers(ByVal list As CheckedListBox, ByVal fnos As Collection)
        If fnos Is Nothing Then Return
        For Each fno As Object In fnos
            For i As Integer = 0 To layers.Count - 1
                If layers(i).Value = CInt(fno) Then list.SetItemChecked(i, True)
            Next
        Next
    End Sub

    Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs)
        If ListWallLine.CheckedIndices.Count = 0 Then
            MsgBox("请选择墙线图层", MsgBoxStyle.Information, "提示")
            Return
        End If
        Dim record As New WallChangleNeed
        record.layerfnocol = New Collection
        record.layernamecol = New Collection
        record.mcdFnoCol = New Collection
        record.mcdNameCol = New Collection
        record.widecol = New Collection
        record.type = ComboType.Text
        Dim name As String = "", mcdname As String = ""
        For Each i As Integer In ListWallLine.CheckedIndices
            record.layerfnocol.Add(layers(i).Value, layers(i).Key)
            record.layernamecol.Add(layers(i).Key, CStr(layers(i).Value))
            name &= layers(i).Key & ","
        Next
        For Each i As Integer In ListMCD.CheckedIndices
            record.mcdFnoCol.Add(layers(i).Value, layers(i).Key)
            record.mcdNameCol.Add(layers(i).Key, CStr(layers(i).Value))
            mcdname &= layers(i).Key & ","
        Next
        For Each w As String In TextWidth.Text.Replace("，", ",").Split(","c)
            If IsNumeric(w) Then record.widecol.Add(w.Trim())
        Next
        If Mode = 1 AndAlso OwnerForm.GridSet.CurrentRow IsNot Nothing Then
            Dim index As Integer = OwnerForm.GridSet.CurrentRow.Index
            OwnerForm.wallList(index) = record
            OwnerForm.GridSet.Rows(index).SetValues(name, record.type, TextWidth.Text, mcdname)
        Else
            OwnerForm.GridSet.Rows.Add(name, record.type, TextWidth.Text, mcdname)
            OwnerForm.wallList.Add(record)
        End If
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
