' A dialog that aligns picked piles with the pile caps above them, using an embedment length typed
' in millimetres. PickElements lets the user select foundations through
' StructuralFoundationSelectFilter. ExecuteAlign passes each selection to PoleAlignCmd.Align in
' its own transaction and then reports the IDs where no cap was found. The length box accepts only
' digits and is checked when it loses focus. Its last value is kept in a shared field, so the next
' instance of the form starts with it.
Imports System.ComponentModel
Imports System.Windows
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports RevitDevHelper
Imports WelreMex
Imports Form = System.Windows.Forms.Form

Public Class PoleAlignBaseBottomForm
    Dim uiDoc As UIDocument = RevitData.Revit.UIDoc
    Dim doc As Document = RevitData.Revit.Doc
    ''' <summary>
    ''' Shared, so the length survives between instances: Load copies it into the text box and
    ''' FormClosed writes the box back, in millimetres, starting at 100.
    ''' </summary>
    Private Shared intoLength As Integer = 100
    ''' <summary>
    ''' Holds the text of the box from when it gained focus, so a rejected entry can be restored.
    ''' </summary>
    Public OldValue As String = ""
    Private Sub PoleAlignBaseBottomForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.txtIntoLength.Text = intoLength.ToString()
    End Sub
    Public Function PickElements() As List(Of Reference)
        ' The document is set on ZhuangSelectFilter before picking, while
        ' StructuralFoundationSelectFilter is the filter actually passed to PickObjects.
        ZhuangSelectFilter.FilDoc = uiDoc.Document
        Dim fil As StructuralFoundationSelectFilter = New StructuralFoundationSelectFilter()
        Dim lst As IList(Of Reference) = Nothing '选取的结果存在到此集合中
        Try
            lst = uiDoc.Selection.PickObjects(ObjectType.Element, fil)
            If (lst IsNot Nothing AndAlso lst.Count > 0) Then
                Return lst
            Else
                '控制台无任何操作，未选择构件
                MessageBox.Show("未选择构件")
                ' An empty selection shows a message and asks again recursively, returning
                ' whatever the new pick yields.
                lst = PickElements()
            End If
        Catch ex As Exception
            '用户按Esc取消
            Me.Close()
            Return Nothing
        End Try
        Return lst
    End Function

    Public Function ExecuteAlign(ByVal list As List(Of Reference)) As Boolean
        ' The millimetre text is converted to feet before aligning; a parse failure falls to the
        ' outer Catch, which closes the form and returns False.
        Try
            '对齐
            Dim intoLength As Double = PublicBLL.ConvertMmToFeet(Integer.Parse(txtIntoLength.Text))
            Dim errList As New List(Of Element)
            For Each r As Reference In list
                Dim ele As Autodesk.Revit.DB.Element = doc.GetElement(r)
                ' One transaction per element, so an exception rolls back only that element and
                ' the loop goes on with the next.
                Using tran As Transaction = New Transaction(doc)
                    Try
                        tran.Start("align")

                        ' A False result, unlike an exception, still commits the transaction and
                        ' only adds the element to the report list.
                        If Not PoleAlignCmd.Align(doc, ele, intoLength) Then
                            errList.Add(ele)
                        End If
                        tran.Commit()
                    Catch ex As Exception
                        MsgBox(ex.Message)
                        tran.RollBack()
                    End Try
                End Using
            Next
            If (errList.Count > 0) Then
                Dim sb As New Text.StringBuilder()
                For Each item As Element In errList
                    sb.Append(item.Id.IntegerValue.ToString())
                    sb.Append(",")
                Next
                ' IDs are joined with commas and the trailing comma is trimmed, e.g. "12,34,"
                ' becomes "12,34".
                MessageBox.Show("ID:" & sb.ToString().TrimEnd(","c) & " 桩上方未找到承台，承台构件支持以下类型：条形基础(桩承台), 独立基础(桩承台), 筏板基础", "提示")
            End If
            Return True
        Catch ex As Exception
            Me.Close()
            Return False
        End Try
    End Function

    Private Sub PoleAlignBaseBottomForm_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        RevitData.SendEscToRevit()
        ' Saves the box back to the shared length so the next form opens with it.
        intoLength = Integer.Parse(Me.txtIntoLength.Text)
    End Sub

#Region "输入限制"
    Private Sub txtIntoLength_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtIntoLength.KeyPress
        ' Only digits and Backspace reach the box, so minus signs and decimal points cannot be
        ' typed.
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtIntoLength_Validating(sender As Object, e As CancelEventArgs) Handles txtIntoLength.Validating

        Dim val As Integer = -1
        ' Empty text cancels validation, which keeps focus in the box, and restores the value held
        ' when the box was entered.
        If (txtIntoLength.Text = "") Then
            MsgBox("桩基伸入长度不能为空值。", 0, "提示")
            e.Cancel = True
            txtIntoLength.Text = OldValue
        Else
            ' Non-integer or negative text also cancels, but shows no message and does not restore
            ' the old value.
            If Integer.TryParse(txtIntoLength.Text, val) Then
                If (val < 0) Then
                    e.Cancel = True
                Else
                    e.Cancel = False
                End If
            Else
                e.Cancel = True
            End If
        End If

    End Sub
    Private Sub txtIntoLength_Enter(sender As Object, e As EventArgs) Handles txtIntoLength.Enter
        OldValue = txtIntoLength.Text
    End Sub
    Private Sub txtIntoLength_Leave(sender As Object, e As EventArgs) Handles txtIntoLength.LostFocus
        ' On losing focus, empty or non-numeric text is replaced by the value held when the box
        ' was entered.
        If Not IsNumeric(txtIntoLength.Text) OrElse txtIntoLength.Text = "" Then
            MsgBox("桩基伸入长度不能为空值。", 0, "提示")
            txtIntoLength.Text = OldValue
        End If
    End Sub
#End Region

End Class
