' Carries a bill item together with a Windows Forms tree node as two independently settable
' properties.
Imports RaldaZa.AzBase3D.Document
Imports System.Windows.Forms

Namespace AzControl

    Public Class SelectBillData
        Public Sub New()

        End Sub
        Public Property BillItemData As BillItemData
        Public Property SelectParnetNode As TreeNode
    End Class
End Namespace
