' A dialog that adds a bill item, picked by double-clicking in a navigation control, as a template
' detail row under the rule focused in the parent editor's grid. One feature row is also added for
' each of the item's work characters. The Load handler reconnects the project database and gives
' the navigation control its bill quota manager, so ProjectDocumentManager must be set before the
' form loads. After inserting, the parent editor is asked to refresh.
Imports System.Windows
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.Az3D.Base
Imports RaldaZa.AzCommon3D.AzControl

Public Class BillQuotaXMTZFrm

    Private mParentFrm As BillQuotaEditorFrm

    ''' <summary>
    ''' 当前关联文档
    ''' </summary>
    Private mProjectDocumentManager As AzData.ProjectDocument3D

    ''' <summary>
    ''' 当前关联文档 
    ''' </summary>
    Public Property ProjectDocumentManager() As RaldaZa.AzCommon3D.AzData.ProjectDocument

        Get
            Return mProjectDocumentManager
        End Get
        Set(ByVal value As RaldaZa.AzCommon3D.AzData.ProjectDocument)
            mProjectDocumentManager = value
        End Set
    End Property

    Public Property projDB As ProjDBOperation

    Friend Sub New(ByVal parentFrm As BillQuotaEditorFrm)
        InitializeComponent()
        mParentFrm = parentFrm
    End Sub

    Private Sub BillNavigateControl1_ItemDouble(sender As Object, e As EventArgs) Handles BillNavigateControl1.ItemDouble

        ' The result is OK even when no node is selected or no rule row is focused and nothing is
        ' inserted.
        Me.DialogResult = DialogResult.OK

        Dim dataSource As SelectBillData = BillNavigateControl1.SelectNodeData

        If Not dataSource Is Nothing Then
            Dim xmData As New Proj_Template_Detail
            ' The detail's ID comes from the next ID of Proj_Calc_XMT. The feature rows below
            ' store it as their PID.
            xmData.ID = projDB.GetTableNextID("Proj_Calc_XMT")
            Dim qdData = DirectCast(mParentFrm.gvRule.GetRow(mParentFrm.gvRule.FocusedRowHandle), Proj_Calc_Template)

            ' With no focused rule row, nothing is inserted and the parent is not refreshed.
            If (Not IsNothing(qdData)) Then
                xmData.calc_template_Id = qdData.ID
                xmData.qd_no = dataSource.BillItemData.ItemCode
                xmData.qd_name = dataSource.BillItemData.ItemName
                xmData.qd_dw = dataSource.BillItemData.Unit
                xmData.fbName = dataSource.SelectParnetNode.Text
                xmData.[property] = "自动匹配"
                projDB.AddProj_Template_Detail(xmData)

                '是否新增工作特征
                If dataSource.BillItemData.WorkCharacters Is Nothing = False Then

                    ' One instance is reused, and its fields are overwritten on each pass before
                    ' it is added.
                    Dim qdXmTz As New Proj_Calc_QD_XMT
                    Dim order As Integer = 1

                    For i = 0 To dataSource.BillItemData.WorkCharacters.Count - 1
                        qdXmTz.PID = xmData.ID
                        qdXmTz.fx_No = xmData.qd_no

                        qdXmTz.tz_Na = dataSource.BillItemData.WorkCharacters(i)
                        ' Features may outnumber traits. With 3 characters and 2 traits, the third
                        ' row gets empty content, and the rows get orderId 1, 2 and 3.
                        If dataSource.BillItemData.WrokTraits.Count > i Then
                            qdXmTz.tz_Nr = dataSource.BillItemData.WrokTraits(i)
                        Else
                            qdXmTz.tz_Nr = ""
                        End If
                        qdXmTz.orderId = order

                        projDB.AddProj_Calc_QD_XMT(qdXmTz)
                        order = order + 1
                    Next

                End If

                mParentFrm.RefreshQDAndQD_XMTZ()
            End If

        End If

    End Sub

    Private Sub BillQuotaXMTZFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' No is the default, so closing without a double-click reports No.
        Me.DialogResult = Windows.Forms.DialogResult.No

        AZCommInit.CommInit.AfreshConnectionProjectDB(ProjectDocumentManager.BillQuotaManager.SysDB)
        BillNavigateControl1.BillQuotaManager = ProjectDocumentManager.BillQuotaManager

    End Sub
End Class
