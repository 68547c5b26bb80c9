' Shows a checklist of levels and returns the ones the user ticks. Init must run before the form
' is shown: it sorts the levels by elevation, adds every name already checked, and maps each name
' to its level. BtnOk_Click turns the ticked names back into levels through that map and appends
' them to m_CheckLevels, which the caller reads after an OK result.
Imports Autodesk.Revit.DB

Public Class SelectLevelForm
    ''' <summary>
    ''' 要选择的条目
    ''' </summary>
    ''' <remarks></remarks>
    Public m_CheckLevels As New List(Of Level)
    ''' <summary>
    ''' 名称和楼层
    ''' </summary>
    ''' <remarks></remarks>
    Dim levelDic As New Dictionary(Of String, Level)

    ''' <summary>
    ''' 初始化
    ''' </summary>
    ''' <param name="levels">要选择的楼层</param>
    ''' <param name="doc"></param>
    ''' <remarks></remarks>
    Public Sub Init(ByVal levels As IList(Of Level), ByVal doc As Document)
        Dim LevelList As New List(Of LevelInfo)
        For Each level As Level In levels
            '读平面和标高
            Dim lv As New LevelInfo
            lv.Name = level.Name
            lv.Hight = level.Elevation
            lv.Level = level
            If LevelList.Count = 0 Then
                LevelList.Add(lv)
            Else
                ' This is an insertion sort by elevation, and the loop runs one past the end so
                ' that i = Count means append. A level goes before the first entry whose elevation
                ' is equal or higher, so if A and then B are both at 3.0, B ends up ahead of A.
                For i = 0 To LevelList.Count
                    If i = LevelList.Count Then
                        LevelList.Add(lv)
                        Exit For
                    Else
                        If LevelList.Item(i).Hight >= lv.Hight Then
                            LevelList.Insert(i, lv)
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        If LevelList.Count <> 0 Then
            For i = 0 To LevelList.Count - 1
                Dim tmpLevel As String = LevelList.Item(i).Name
                FloorList.Items.Add(tmpLevel, True)
                ' Duplicate names appear twice in the list but map only to the first level with
                ' that name in elevation order.
                If levelDic.ContainsKey(tmpLevel) = False Then
                    levelDic.Add(tmpLevel, LevelList.Item(i).Level)
                End If
            Next
        End If
    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        ' With nothing ticked, no dialog result is set and m_CheckLevels stays unchanged.
        If FloorList.CheckedItems.Count = 0 Then
            MsgBox("请选择楼层！", , "提示：")
        Else
            For i = 0 To FloorList.CheckedItems.Count - 1
                Dim tmp As String = FloorList.CheckedItems(i).ToString
                If levelDic.ContainsKey(tmp) Then
                    m_CheckLevels.Add(levelDic.Item(tmp))
                End If
            Next
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub BtnAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAll.Click
        For i = 0 To FloorList.Items.Count - 1
            FloorList.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub BtnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClear.Click
        For i = 0 To FloorList.Items.Count - 1
            FloorList.SetItemChecked(i, False)
        Next
    End Sub

End Class
