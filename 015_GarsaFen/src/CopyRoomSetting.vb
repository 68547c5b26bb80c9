Imports Autodesk.Revit.DB

''' <summary>
''' 做法复制 (RoomAutoEx.CopyRoomSet): copies the finishes of one room type (ceiling, floor, skirting, inner walls, dado)
''' to the room types checked, in the settings that the caller hands over (Decorate.m_roomDataCol, keyed by room name);
''' the caller redraws the finish tree after OK. Written from that caller; the tree lacks it.
''' Its title, texts, messages and layout are chosen here.
''' </summary>
Public Class CopyRoomSetting
    Private m_roomDataCol As Collection

    ''' <summary>Lists the room types; nodeName (the room selected in the window, if any) is the preselected source.</summary>
    Public Sub Init(doc As Document, roomTypes As List(Of String), roomDataCol As Collection, nodeName As String)
        m_roomDataCol = roomDataCol
        ComboBox1.Items.Clear()
        CheckedListBox1.Items.Clear()
        For Each name As String In roomTypes
            ComboBox1.Items.Add(name)
            CheckedListBox1.Items.Add(name)
        Next
        If nodeName IsNot Nothing AndAlso ComboBox1.Items.Contains(nodeName) Then
            ComboBox1.SelectedItem = nodeName
        ElseIf ComboBox1.Items.Count > 0 Then
            ComboBox1.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>The finishes of the source go to every checked room type other than the source itself; a room type
    ''' without settings gets a new entry.</summary>
    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        If ComboBox1.SelectedItem Is Nothing OrElse CheckedListBox1.CheckedItems.Count = 0 Then
            MsgBox("请选择源房间和需要复制到的房间", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        Dim srcName As String = ComboBox1.SelectedItem.ToString()
        If Not m_roomDataCol.Contains(srcName) Then
            MsgBox("源房间没有装饰做法", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        Dim src As RoomSettingData = m_roomDataCol(srcName)
        For Each item As Object In CheckedListBox1.CheckedItems
            Dim name As String = item.ToString()
            If name = srcName Then Continue For
            Dim dest As RoomSettingData
            If m_roomDataCol.Contains(name) Then
                dest = m_roomDataCol(name)
            Else
                dest = New RoomSettingData
                dest.Name = name
                m_roomDataCol.Add(dest, name)
            End If
            dest.TpId = src.TpId
            dest.LdmId = src.LdmId
            dest.TjxId = src.TjxId
            dest.NqmIds = New List(Of ElementId)(src.NqmIds)
            dest.QqIds = New List(Of ElementId)(src.QqIds)
        Next
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
