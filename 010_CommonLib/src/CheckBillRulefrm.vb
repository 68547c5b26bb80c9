' Shows a list of rule-check findings in a grid and lets the owning bill form act on them:
' double-clicking a finding asks the owner to focus the bill row with that qd_id, and re-checking
' replaces the list with the owner's fresh GetErrorData result. A shared flag is set on load and
' cleared on close. Each finding is a plain data object whose ids default to -1 and strings to
' empty.
Imports System.Collections.Generic

Public Class CheckBillRulefrm

    ''' <summary>
    ''' Fill or assign this list before the form loads, because Load binds the grid to whatever list
    ''' the field holds then; a later reassignment is not shown until DataSource is set again.
    ''' </summary>
    Public lisCheckRuleData As New List(Of CheckRuleData)
    ''' <summary>
    ''' Being Shared, the flag is one value for every window of this type, so it tracks the latest
    ''' load or close, not how many are open.
    ''' </summary>
    Public Shared IsOpen As Boolean = False

    Private Sub CheckBillRulefrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        gcCheckRule.DataSource = lisCheckRuleData
        IsOpen = True
    End Sub
    '展示清单行
    Private Sub gvwRuleData_DoubleClick(sender As Object, e As EventArgs) Handles gvwRuleData.DoubleClick
        ' With no owner, or an owner of another type, the double-click does nothing.
        If TypeOf Owner Is ApplyBillRuleFrm Then
            Dim frmApplyBillRuleFrm As ApplyBillRuleFrm = Owner
            Dim CheckRuleData As CheckRuleData = gvwRuleData.GetFocusedRow
            ' GetFocusedRow gives Nothing when no row is focused.
            If CheckRuleData IsNot Nothing Then
                frmApplyBillRuleFrm.FocusedRow(CheckRuleData.qd_id)
            End If
        End If
    End Sub
    '重新检查
    Private Sub btnReCheck_Click(sender As Object, e As EventArgs) Handles btnReCheck.Click
        If TypeOf Owner Is ApplyBillRuleFrm Then
            Dim frmApplyBillRuleFrm As ApplyBillRuleFrm = Owner
            lisCheckRuleData = frmApplyBillRuleFrm.GetErrorData
            ' Rebinding is required because the field now points at a new list object.
            gcCheckRule.DataSource = lisCheckRuleData
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub CheckBillRulefrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        IsOpen = False
    End Sub

End Class

Public Class CheckRuleData
    Private _id As Integer = -1
    Private _qd_id As Integer = -1
    Private _qd_no As String = ""
    Private _qd_name As String = ""
    Private _message As String = ""

    Public Property id() As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

    Public Property qd_id() As Integer
        Get
            Return _qd_id
        End Get
        Set(ByVal value As Integer)
            _qd_id = value
        End Set
    End Property

    Public Property qd_no() As String
        Get
            Return _qd_no
        End Get
        Set(ByVal value As String)
            _qd_no = value
        End Set
    End Property

    Public Property qd_name() As String
        Get
            Return _qd_name
        End Get
        Set(ByVal value As String)
            _qd_name = value
        End Set
    End Property

    Public Property message() As String
        Get
            Return _message
        End Get
        Set(ByVal value As String)
            _message = value
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' billId fills qd_id, billNum fills qd_no and name fills qd_name.
    ''' </summary>
    Public Sub New(ByVal id As Integer,
                   ByVal billId As Integer,
                   ByVal billNum As String,
                   ByVal name As String,
                   ByVal message As String)
        Me._id = id
        Me._qd_id = billId
        Me._qd_no = billNum
        Me._qd_name = name
        Me._message = message
    End Sub
End Class
