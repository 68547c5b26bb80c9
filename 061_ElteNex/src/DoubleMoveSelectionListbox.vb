Imports System.ComponentModel

''' <summary>
''' Written from its one user, the rules tab of TabControlRulesParameters (its designer and InitDMSListBox): two lists
''' side by side, the selectable items on the left and the selected ones on the right. A double click on an item, or
''' the arrow button between the lists, moves the chosen items to the other side; each move raises
''' ListBoxSizeChangeEvent, after which ListSelectedToJoinString gives the selected items joined by SpitJoinString.
''' </summary>
Public Class DoubleMoveSelectionListbox
    Inherits UserControl

    Private WithEvents lstSelectable As New ListBox
    Private WithEvents lstSelected As New ListBox
    Private WithEvents btnAdd As New Button
    Private WithEvents btnRemove As New Button

    ''' <summary>
    ''' 已选列表项个数改变事件
    ''' </summary>
    <Description("已选列表项个数改变事件")>
    Public Event ListBoxSizeChangeEvent(sender As Object, e As EventArgs)

    Public Sub New()
        lstSelectable.SelectionMode = SelectionMode.MultiExtended
        lstSelected.SelectionMode = SelectionMode.MultiExtended
        btnAdd.Text = ">"
        btnRemove.Text = "<"
        Controls.AddRange({lstSelectable, btnAdd, btnRemove, lstSelected})
        LayoutLists()
    End Sub

    ''' <summary>
    ''' 可选项
    ''' </summary>
    <Browsable(False)>
    Public Property ListSelectable As List(Of String)
        Get
            Return lstSelectable.Items.Cast(Of String).ToList()
        End Get
        Set(value As List(Of String))
            Fill(lstSelectable, value)
        End Set
    End Property

    ''' <summary>
    ''' 已选项
    ''' </summary>
    <Browsable(False)>
    Public Property ListSelected As List(Of String)
        Get
            Return lstSelected.Items.Cast(Of String).ToList()
        End Get
        Set(value As List(Of String))
            Fill(lstSelected, value)
        End Set
    End Property

    ''' <summary>
    ''' 已选项连接字符
    ''' </summary>
    Public Property SpitJoinString As String = ","

    ''' <summary>
    ''' 已选项以连接字符连接的字符串
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property ListSelectedToJoinString As String
        Get
            Return String.Join(SpitJoinString, ListSelected)
        End Get
    End Property

    Public Property ListBoxSelectableColor As Color
        Get
            Return lstSelectable.ForeColor
        End Get
        Set(value As Color)
            lstSelectable.ForeColor = value
        End Set
    End Property

    Public Property ListBoxSelectedColor As Color
        Get
            Return lstSelected.ForeColor
        End Get
        Set(value As Color)
            lstSelected.ForeColor = value
        End Set
    End Property

    Private Shared Sub Fill(box As ListBox, items As List(Of String))
        box.Items.Clear()
        If items IsNot Nothing Then box.Items.AddRange(items.Cast(Of Object).ToArray())
    End Sub

    Private Sub MoveItems(fromBox As ListBox, toBox As ListBox)
        Dim items = fromBox.SelectedItems.Cast(Of String).ToList()
        If items.Count = 0 Then Exit Sub
        For Each item In items
            fromBox.Items.Remove(item)
            toBox.Items.Add(item)
        Next
        RaiseEvent ListBoxSizeChangeEvent(Me, EventArgs.Empty)
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click, lstSelectable.DoubleClick
        MoveItems(lstSelectable, lstSelected)
    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click, lstSelected.DoubleClick
        MoveItems(lstSelected, lstSelectable)
    End Sub

    Private Sub LayoutLists()
        Dim buttonWidth As Integer = 40
        Dim listWidth As Integer = Math.Max(0, (ClientSize.Width - buttonWidth - 8) \ 2)
        lstSelectable.SetBounds(0, 0, listWidth, ClientSize.Height)
        btnAdd.SetBounds(listWidth + 4, ClientSize.Height \ 2 - 30, buttonWidth, 25)
        btnRemove.SetBounds(listWidth + 4, ClientSize.Height \ 2 + 5, buttonWidth, 25)
        lstSelected.SetBounds(listWidth + buttonWidth + 8, 0, listWidth, ClientSize.Height)
    End Sub

    Private Sub DoubleMoveSelectionListbox_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        LayoutLists()
    End Sub
End Class
