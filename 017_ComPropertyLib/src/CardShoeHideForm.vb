' Lets the user reorder and show or hide the application's ribbon tabs from a checked list box.
' Init reads every tab from the ribbon and records each named tab twice: CardDic holds name and
' visibility in display order, and TabIndexDic holds the tab's original ribbon position. The move
' buttons first pull the check states back into CardDic, then rebuild it in the new order and
' rebind the list. OK applies the result by removing the named tabs from the ribbon and inserting
' them again in CardDic order.
Imports Autodesk.Windows

Public Class CardShoeHideForm
    Public rtList As New List(Of RibbonTab)
    ''' <summary>
    ''' Tab name to visible flag, enumerated in list order; the move handlers rely on a freshly
    ''' built dictionary enumerating in insertion order.
    ''' </summary>
    Public CardDic As New Dictionary(Of String, Boolean)
    ''' <summary>
    ''' Keys are positions in rtList, counted over unnamed tabs as well, so with an unnamed tab at 0
    ''' the named ones get keys 1, 2 and so on.
    ''' </summary>
    Public TabIndexDic As New Dictionary(Of Integer, RibbonTab)
    Public Sub Init()
        ReadCard()
        Dim index As Integer = 0
        For Each mRT As RibbonTab In rtList
            If mRT.Name IsNot Nothing Then
                ' Add throws if two tabs share a name, so names must be unique.
                CardDic.Add(mRT.Name, mRT.IsVisible)
                TabIndexDic.Add(index, mRT)
            End If

            index += 1
        Next
        SetListBox(CardDic)
        clbCardList.Update()
    End Sub
    ''' <summary>
    ''' Binding Keys.ToList and then checking by running index assumes the item at row n is the nth
    ''' dictionary entry.
    ''' </summary>
    Public Sub SetListBox(ByVal pCardDic As Dictionary(Of String, Boolean))
        clbCardList.DataSource = pCardDic.Keys.ToList
        Dim index2 As Integer = 0
        For Each mKV As KeyValuePair(Of String, Boolean) In pCardDic
            clbCardList.SetItemChecked(index2, mKV.Value)
            index2 += 1
        Next
    End Sub
    Private Sub btnCancle_Click(sender As Object, e As EventArgs) Handles btnCancle.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        RefreshCardDic()
        AddCard()
        Me.Close()
    End Sub

    Private Sub btnTop_Click(sender As Object, e As EventArgs) Handles btnTop.Click
        Dim tmpIndex As Integer = 0
        Dim tmpCardDic As New Dictionary(Of String, Boolean)
        RefreshCardDic()
        tmpIndex = 0
        ' Builds the new order with the selected entry first, then every other entry; with no
        ' selection (-1) the first pass adds nothing and the order is unchanged.
        For Each mKV As KeyValuePair(Of String, Boolean) In CardDic
            If tmpIndex = clbCardList.SelectedIndex Then
                tmpCardDic.Add(mKV.Key, mKV.Value)
                Exit For
            End If
            tmpIndex += 1
        Next
        tmpIndex = 0
        For Each mKV As KeyValuePair(Of String, Boolean) In CardDic
            If tmpIndex = clbCardList.SelectedIndex Then

            Else
                tmpCardDic.Add(mKV.Key, mKV.Value)
            End If
            tmpIndex += 1
        Next
        SetListBox(tmpCardDic)
        CardDic = tmpCardDic
        clbCardList.Update()
    End Sub
    ''' <summary>
    ''' Copies each row's check state into a new CardDic by position, so user edits survive the
    ''' reorder or the apply that follows.
    ''' </summary>
    Public Sub RefreshCardDic()
        Dim tmp As New Dictionary(Of String, Boolean)
        Dim tmpIndex As Integer = 0

        For Each mKey As String In CardDic.Keys
            Dim mkv As Boolean = clbCardList.GetItemChecked(tmpIndex)
            tmp.Add(mKey, mkv)
            tmpIndex += 1
        Next
        CardDic = tmp
    End Sub
    Private Sub btnBot_Click(sender As Object, e As EventArgs) Handles btnBot.Click
        Dim tmpIndex As Integer = 0
        Dim tmpCardDic As New Dictionary(Of String, Boolean)
        RefreshCardDic()
        tmpIndex = 0
        ' Mirror of btnTop: every entry except the selected one first, then the selected one
        ' appended last.
        For Each mKV As KeyValuePair(Of String, Boolean) In CardDic
            If tmpIndex = clbCardList.SelectedIndex Then

            Else
                tmpCardDic.Add(mKV.Key, mKV.Value)
            End If
            tmpIndex += 1
        Next
        tmpIndex = 0
        For Each mKV As KeyValuePair(Of String, Boolean) In CardDic
            If tmpIndex = clbCardList.SelectedIndex Then
                tmpCardDic.Add(mKV.Key, mKV.Value)
                Exit For
            End If
            tmpIndex += 1
        Next
        SetListBox(tmpCardDic)
        CardDic = tmpCardDic
        clbCardList.Update()
    End Sub

    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        Dim tmp As New Dictionary(Of String, Boolean)
        RefreshCardDic()
        Dim index As Integer = clbCardList.SelectedIndex
        Dim tmpIndex As Integer = 0
        ' Row 0 cannot move up, and -1 means no selection.
        If index <= 0 Then Return

        tmpIndex = 0
        ' For [A,B,C,D] with C selected (2): this pass adds A, the next adds C, the last adds B
        ' and D, giving A,C,B,D.
        For Each mKV As KeyValuePair(Of String, Boolean) In CardDic
            If tmpIndex < index - 1 Then
                tmp.Add(mKV.Key, mKV.Value)
            End If

            tmpIndex += 1
        Next

        tmpIndex = 0
        For Each mKV As KeyValuePair(Of String, Boolean) In CardDic
            If tmpIndex = index Then
                tmp.Add(mKV.Key, mKV.Value)
                Exit For
            End If

            tmpIndex += 1
        Next

        tmpIndex = 0
        For Each mKV As KeyValuePair(Of String, Boolean) In CardDic
            If tmpIndex >= index - 1 Then
                If Not tmpIndex = index Then
                    tmp.Add(mKV.Key, mKV.Value)
                End If
            End If

            tmpIndex += 1
        Next

        SetListBox(tmp)
        CardDic = tmp
        ' Rebinding the list clears the selection, so it is restored on the moved item.
        clbCardList.SelectedIndex = index - 1
        clbCardList.Update()
    End Sub

    Private Sub btnDown_Click(sender As Object, e As EventArgs) Handles btnDown.Click
        Dim tmp As New Dictionary(Of String, Boolean)
        RefreshCardDic()
        Dim index As Integer = clbCardList.SelectedIndex
        Dim tmpIndex As Integer = 0
        If index >= CardDic.Count - 1 Then Return

        tmpIndex = 0
        ' For [A,B,C,D] with B selected (1): this pass adds A and C, the next adds B, the last
        ' adds D, giving A,C,B,D.
        For Each mKV As KeyValuePair(Of String, Boolean) In CardDic
            If tmpIndex <= index + 1 Then
                If Not tmpIndex = index Then
                    tmp.Add(mKV.Key, mKV.Value)
                End If
            End If
            tmpIndex += 1
        Next

        tmpIndex = 0
        For Each mKV As KeyValuePair(Of String, Boolean) In CardDic
            If tmpIndex = index Then
                tmp.Add(mKV.Key, mKV.Value)
                Exit For
            End If
            tmpIndex += 1
        Next

        tmpIndex = 0
        For Each mKV As KeyValuePair(Of String, Boolean) In CardDic
            If tmpIndex > index + 1 Then
                If Not tmpIndex = index Then
                    tmp.Add(mKV.Key, mKV.Value)
                End If
            End If
            tmpIndex += 1
        Next

        SetListBox(tmp)
        CardDic = tmp
        clbCardList.SelectedIndex = index + 1
        clbCardList.Update()
    End Sub

    Private Sub ReadCard()
        Dim rc As RibbonControl = ComponentManager.Ribbon
        For Each rt As RibbonTab In rc.Tabs
            rtList.Add(rt)
        Next
    End Sub

    Private Sub AddCard()
        Dim rc As RibbonControl = ComponentManager.Ribbon
        '先全删掉，再添加
        For Each mKV As KeyValuePair(Of Integer, RibbonTab) In TabIndexDic
            For Each mRT As RibbonTab In rc.Tabs
                If mRT.Name IsNot Nothing Then
                    If mKV.Value.Name = mRT.Name Then
                        rc.Tabs.Remove(mRT)
                        Exit For
                    End If
                End If

            Next
        Next

        ' Reinsertion starts at the lowest original position of a named tab. For tabs [unnamed, X,
        ' Y] it starts at 1, and each insert moves the next one place further.
        Dim index As Integer = TabIndexDic.Min(Function(x) x.Key)
        For Each mKV As KeyValuePair(Of String, Boolean) In CardDic
            For Each mKV2 As KeyValuePair(Of Integer, RibbonTab) In TabIndexDic
                If mKV2.Value.Name = mKV.Key Then
                    rc.Tabs.Insert(index, mKV2.Value)
                    ' The check state from the list becomes the tab's visibility.
                    rc.Tabs(index).IsVisible = mKV.Value
                    index = index + 1
                    Exit For
                End If
            Next

        Next

    End Sub
End Class
