' Lists the rows of Proj_Calc_Template that belong to the components shown in the owning
' BillQuotaEditorFrm's tree, and lets a double-click jump back to the matching tree node and rule
' row in that editor. Load builds the database helper from ProjectDocumentManager, styles the
' grid, sets the shared IsOpen flag and runs Check. BtnAgain reruns Check, and closing the form
' clears the flag. ProjectDocumentManager and AzXmlConfig3DObj must both be set before the form
' loads, because Load and Check read them.
Imports RaldaZa.Az3D.Base

Public Class RuleCheckFrm
    '多开问题
    Public Shared IsOpen As Boolean = False

    Private _projDB As ProjDBOperation
    Private _azXmlConfig3DObj As AzXmlConfig3D

    Public Property AzXmlConfig3DObj As AzXmlConfig3D
        Get
            Return _azXmlConfig3DObj
        End Get
        Set(ByVal value As AzXmlConfig3D)
            _azXmlConfig3DObj = value
        End Set
    End Property

    Private mProjectDocumentManager As AzData.ProjectDocument3D

    Public Property ProjectDocumentManager() As RaldaZa.AzCommon3D.AzData.ProjectDocument
        Get
            Return mProjectDocumentManager
        End Get
        Set(ByVal value As RaldaZa.AzCommon3D.AzData.ProjectDocument)
            mProjectDocumentManager = value
        End Set
    End Property

    Private Sub RuleCheckFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _projDB = New ProjDBOperation(mProjectDocumentManager.ProjectDB)
        NewUserControlProject.DevOperatingClass.SetGridViewAppearance(GridView1)
        IsOpen = True
        Check()
    End Sub
    ''' <summary>
    ''' 执行检查
    ''' </summary>
    Private Sub Check()
        ' Maps each top-level tree node's text to the texts of its children; top-level nodes with
        ' the same text share one list, so two "A" nodes with children X and Y give A -> [X, Y].
        Dim parts As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))
        Dim clazs As List(Of String)
        If TypeOf (Me.Owner) Is BillQuotaEditorFrm Then
            Dim frm As BillQuotaEditorFrm = Me.Owner
            For i As Integer = 0 To frm.tvwComponentList.Nodes.Count - 1
                If parts.ContainsKey(frm.tvwComponentList.Nodes(i).Text) Then
                    clazs = parts(frm.tvwComponentList.Nodes(i).Text)
                Else
                    clazs = New List(Of String)
                    parts.Add(frm.tvwComponentList.Nodes(i).Text, clazs)
                End If
                For Each node As TreeNode In frm.tvwComponentList.Nodes(i).Nodes
                    clazs.Add(node.Text)
                Next
            Next
        End If

        Dim terr As List(Of CheckDataClass) = New List(Of CheckDataClass)
        Dim tall As List(Of CheckDataClass) = New List(Of CheckDataClass)

        Dim cmd As String = "SELECT Proj_Calc_Template.* FROM Proj_Calc_Template"
        Dim tmp As DataSet = New DataSet
        ' Clears the parameter collection first so that parameters left from an earlier query are
        ' not sent with this unparameterised one.
        Me._projDB.ProjDB.SQLParameters.Clear()
        Me._projDB.ProjDB.QueryInterfacePara(cmd, tmp, "")
        If Not tmp Is Nothing AndAlso tmp.Tables.Count > 0 Then
            ' Every table row becomes a CheckDataClass carrying the same fixed error text;
            ' narrowing to the tree's components happens afterwards, in memory.
            For Each dr As DataRow In tmp.Tables(0).Rows
                Dim id As String = dr("ID").ToString
                Dim no As String = dr("No").ToString
                Dim cls As String = dr("GCType").ToString
                Dim prop As String = AzXmlConfig3DObj.GetCPTName(cls)
                Dim identity As String = dr("ComponentSpec").ToString

                Dim test As CheckDataClass = New CheckDataClass(identity, prop, id, "", "规则语句未通过", no, cls)
                tall.Add(test)
            Next
        End If

        For Each kv As KeyValuePair(Of String, List(Of String)) In parts
            For Each cls As String In kv.Value
                ' A row is kept only when its ClassName equals a child's text and its SpecName
                ' equals that child's parent text, so a class listed under a different parent does
                ' not match.
                terr.AddRange((tall.Where(Function(x) (x.ClassName = cls AndAlso x.SpecName = kv.Key))))
            Next
        Next
        ' When the owner is not a BillQuotaEditorFrm, parts stays empty and the grid is bound to
        ' an empty list.
        GridControl1.DataSource = terr
    End Sub

    Private Sub RuleCheckFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        IsOpen = False
    End Sub

    Private Sub BtnAgain_Click(sender As Object, e As EventArgs) Handles BtnAgain.Click
        Check()
    End Sub

    Private Sub GridView1_DoubleClick(sender As Object, e As EventArgs) Handles GridView1.DoubleClick
        Dim test As CheckDataClass = GridView1.GetFocusedRow
        ' No row is focused, for example after a double-click on an empty grid.
        If test Is Nothing Then Exit Sub
        Dim frm As BillQuotaEditorFrm
        If TypeOf (Me.Owner) Is BillQuotaEditorFrm Then
            frm = Me.Owner
            For i As Integer = 0 To frm.tvwComponentList.Nodes.Count - 1
                Dim nodeP As TreeNode = frm.tvwComponentList.Nodes(i)
                For Each node As TreeNode In nodeP.Nodes
                    ' Uses the same pairing as Check: parent text against SpecName and child text
                    ' against ClassName.
                    If nodeP.Text = test.SpecName AndAlso node.Text = test.ClassName Then
                        frm.tvwComponentList.SelectedNode = node
                        Exit For
                    End If
                Next
            Next

            ' Moves the editor's rule grid to the row whose ID equals the result's id; with no
            ' match, its focus is left unchanged.
            For i As Integer = 0 To frm.gvRule.RowCount - 1
                Dim rule As Proj_Calc_Template = frm.gvRule.GetRow(i)
                If rule.ID = test.id Then
                    frm.gvRule.FocusedRowHandle = i
                    Exit For
                End If
            Next

            ' The account grid is refocused only for results with this ErrorValue, matching the
            ' account's No column against the result's No.
            If test.ErrorValue = "缺少参数" Then
                For i As Integer = 0 To frm.gvAccount.RowCount - 1
                    Dim account As DataRow = frm.gvAccount.GetDataRow(i)
                    If account("No") = test.No Then
                        frm.gvAccount.FocusedRowHandle = i
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
End Class
