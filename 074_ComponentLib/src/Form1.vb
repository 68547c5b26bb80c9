' Runs the drawing checks ticked in CheckListBoxLG and shows the findings as a tree in a
' CheckResultForm dialog. The check button runs the whole-project check once. It then walks a
' range of floor numbers and runs five per-floor checks. Each check is gated by a fixed list-box
' index from 0 to 5, so the list needs at least six items. Each per-floor checker is a separate
' class that is given this form's CadObj, so CadObj must be set before the button is clicked.
' CheckALL and CheckOnly choose between the current paper's layer range and all floors, and their
' click handlers keep one of them selected.
Imports System.Windows.Forms
Imports Func
Imports CadLib
Public Class Form1
    Public CadObj As CadLib.CadCore
    Private Sub ButtonCK_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCK.Click
        Dim CheckForm As CheckResultForm = New CheckResultForm

        Dim x As New Func.MarqueeProgressClass
        Try
            ' The progress display is shown only while the checks run and the tree is filled; the
            ' Finally block closes it before the dialog opens.
            x.StartProgress("正在刷新...")
            ' 检测构件无量，房间无门
            NoComponetCk(CheckForm)

            ' lay1 and lay2 bound an inclusive loop over floor numbers, taken either from the
            ' current paper's layer span or from the minimum and maximum layers of all papers.
            Dim lay1, lay2 As Integer
            If (Me.CheckOnly.Checked = True) Then
                '检测当前纸
                lay1 = PaperClass.Getlayerfrom(CadObj.CurPaper)
                lay2 = PaperClass.Getlayerto(CadObj.CurPaper)
            Else
                lay1 = PaperClass.GetMinLay()
                lay2 = PaperClass.GetMaxLay()
            End If

            '再次循环，检测门窗尺寸与构件重叠和合法性
            For i = lay1 To lay2
                ' The floor label is built from the loop index, so floor 3 gives "第3层".
                Dim textFloor As String = "第" + CStr(i) + "层"

                ' Each check fills its own new Collection, and a check that is unticked leaves its
                ' collection empty.
                Dim NoDoorRoom As New Collection
                RoomNDoorCK(i, NoDoorRoom)
                Dim WinYError As New Collection
                DoorHightCk(i, WinYError)
                Dim DBC As New Collection
                DBComponetCK(i, DBC)
                Dim CG As New Collection
                CrossGirderCk(i, CG)
                Dim BC As New Collection
                BoardCk(i, BC)

                ' A floor with no findings in any of the five collections gets no node at all. For
                ' example, if only CG holds 2 entries, the floor node is created with the single
                ' child "过梁合法检查".
                If ((NoDoorRoom Is Nothing Or NoDoorRoom.Count = 0) And (WinYError Is Nothing Or WinYError.Count = 0) And (DBC Is Nothing Or DBC.Count = 0) And (CG Is Nothing Or CG.Count = 0) And (BC Is Nothing Or BC.Count = 0)) Then
                    Continue For
                End If
                Dim TextNode As TreeNode = Nothing
                CheckForm.TreeView1_AddNode(textFloor, TextNode)
                If Not (NoDoorRoom Is Nothing) And (NoDoorRoom.Count <> 0) Then
                    CheckForm.TreeAddNode("房间无门", TextNode, NoDoorRoom)
                End If
                If Not (WinYError Is Nothing) And (WinYError.Count <> 0) Then
                    CheckForm.TreeAddNode("门窗洞高度检查", TextNode, WinYError)
                End If
                If Not (DBC Is Nothing) And (DBC.Count <> 0) Then
                    CheckForm.TreeAddNode("构件重复检查", TextNode, DBC)
                End If
                If Not (CG Is Nothing) And (CG.Count <> 0) Then
                    CheckForm.TreeAddNode("过梁合法检查", TextNode, CG)
                End If
                If Not (BC Is Nothing) And (BC.Count <> 0) Then
                    CheckForm.TreeAddNode("板重复合法检查", TextNode, BC)
                End If

            Next
        Catch
            ' On failure the dialog is disposed before the exception is rethrown, because it will
            ' never be shown; the Finally block still ends the progress display.
            CheckForm.Dispose()
            Throw
        Finally
            x.EndProgress()
        End Try
        Try
            CheckForm.ShowDialog()
        Finally
            ' The dialog is disposed once ShowDialog returns, whether the user closed it or it
            ' threw.
            CheckForm.Dispose()
        End Try
    End Sub

    Private Sub ButtonALL_Click(sender As System.Object, e As System.EventArgs) Handles ButtonALL.Click

        For i = 0 To CheckListBoxLG.Items.Count - 1
            CheckListBoxLG.SetItemChecked(i, True)

        Next

    End Sub

    Private Sub ButtonNotALL_Click(sender As System.Object, e As System.EventArgs) Handles ButtonNotALL.Click

        For i = 0 To CheckListBoxLG.Items.Count - 1
            CheckListBoxLG.SetItemChecked(i, False)
        Next

    End Sub

    ''' <summary>
    ''' Item 0 is a project-wide check. Its node is added without a floor parent, and before any
    ''' floor node is created.
    ''' </summary>
    Private Sub NoComponetCk(ByVal CheckForm As CheckResultForm)
        If Me.CheckListBoxLG.GetItemChecked(0) = True Then  '检查构件没有量

            Dim NoComponetCk As New Collection
            If NoComponetCk Is Nothing Then
                Exit Sub
            End If
            Dim CheckC As New ComponetCheck
            ' GetComponetStr fills the collection with components lacking a bill item or quota,
            ' and a node is added only when at least one was found.
            CheckC.GetComponetStr(NoComponetCk)
            If (Not NoComponetCk Is Nothing) Then
                If NoComponetCk.Count > 0 Then '添加节点
                    CheckForm.TreeAddNode("构件无清单或定额", NoComponetCk)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' 检测房间无门
    ''' </summary>
    ''' <param name="floorNum"></param>
    ''' <param name="checkText"></param>
    ''' <remarks></remarks>
    Private Sub RoomNDoorCK(ByVal floorNum As Integer, ByRef checkText As Collection)
        ' List item 1 gates the check for rooms without doors.
        If Me.CheckListBoxLG.GetItemChecked(1) = True Then  '检查房间无门


            Dim ArrayRoom() As Integer = Nothing
            If checkText Is Nothing Then
                Exit Sub
            End If
            Dim NoDoorRoom As New CheckHaveDoor
            ' The checker reads the drawing through CadObj, so it is assigned before Check is
            ' called.
            NoDoorRoom.CadObj = CadObj

            NoDoorRoom.Check(floorNum, checkText)
            
        End If
    End Sub


    ''' <summary>
    ''' 检测门窗洞底部标高是否超过墙高
    ''' </summary>
    ''' <param name="floorNum"></param>
    ''' <param name="checkText"></param>
    ''' <remarks></remarks>
    Private Sub DoorHightCk(ByVal floorNum As Integer, ByRef checkText As Collection)
        ' List item 2 gates the check of door and window opening heights.
        If Me.CheckListBoxLG.GetItemChecked(2) = True Then
            If checkText Is Nothing Then
                Exit Sub
            End If
            Dim NoDoorRoom As New MCDCheck
            NoDoorRoom.CadObj = CadObj

            NoDoorRoom.Check(floorNum, checkText)
        End If

    End Sub

    ''' <summary>
    ''' 检测构件重叠
    ''' </summary>
    ''' <param name="floorNum"></param>
    ''' <param name="checkText"></param>
    ''' <remarks></remarks>
    Private Sub DBComponetCK(ByVal floorNum As Integer, ByRef checkText As Collection)
        ' List item 3 gates the duplicate-component check.
        If Me.CheckListBoxLG.GetItemChecked(3) = True Then
            Dim ComCk As New ComponetRepeatCheck
            ComCk.CadObj = CadObj

            ComCk.Check(floorNum, checkText)
        End If

    End Sub

    ''' <summary>
    ''' 检测过梁是否合法
    ''' </summary>
    ''' <param name="floorNum"></param>
    ''' <param name="checkText"></param>
    ''' <remarks></remarks>
    Private Sub CrossGirderCk(ByVal floorNum As Integer, ByRef checkText As Collection)
        ' List item 4 gates the lintel validity check.
        If Me.CheckListBoxLG.GetItemChecked(4) = True Then
            Dim CGCk As New CrossGirderCheckClass
            CGCk.CadObj = CadObj

            CGCk.Check(floorNum, checkText)
        End If

    End Sub

    ''' <summary>
    ''' 检测板是否重复
    ''' </summary>
    ''' <param name="floorNum"></param>
    ''' <param name="checkText"></param>
    ''' <remarks></remarks>
    Private Sub BoardCk(ByVal floorNum As Integer, ByRef checkText As Collection)
        ' List item 5 gates the duplicate-slab check.
        If Me.CheckListBoxLG.GetItemChecked(5) = True Then
            Dim CGCk As New BoardRepeatCk
            CGCk.CadObj = CadObj

            CGCk.Check(floorNum, checkText)
        End If

    End Sub

    Private Sub CheckALL_Click(sender As System.Object, e As System.EventArgs) Handles CheckALL.Click

        ' If the click leaves CheckALL unchecked, it is set back on. The two boxes therefore act
        ' as a pair where a box can only be cleared by selecting the other one.
        If CheckALL.Checked = True Then
            CheckOnly.Checked = False
        Else
            CheckALL.Checked = True
        End If


    End Sub

    Private Sub CheckOnly_Click(sender As System.Object, e As System.EventArgs) Handles CheckOnly.Click

        ' This tests CheckALL rather than CheckOnly. If CheckALL is on it is cleared; otherwise
        ' CheckOnly is forced on.
        If CheckALL.Checked = True Then
            CheckALL.Checked = False
        Else
            CheckOnly.Checked = True
        End If

    End Sub

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
