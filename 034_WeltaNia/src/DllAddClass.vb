' Opens ChaKanForm, or runs it unseen, for a project document and XML configuration; inheriting
' MarshalByRefObject lets callers in another application domain use it through a proxy.
' LoadReportHide runs AutoQDDE and closes the form without showing it. The LoadReport overloads
' show the form only when ChaKanForm.isShow is True and its title is not yet in showFrmNameList,
' then record the title to block duplicates.
Imports RaldaZa.Az3D.Base.AzData
Imports RaldaZa.Az3D.Base

Public Class DllAddClass : Inherits MarshalByRefObject
    Public Sub LoadReportHide(ByVal doc As ProjectDocument3D, ByVal XmlConfig As AzXmlConfig3D)
        Dim chakanFrm = New ChaKanForm()
        chakanFrm.ProjectDocumentManager = doc
        chakanFrm.AzXmlConfig3DObj = XmlConfig
        chakanFrm.BillQuotaRulseDic = doc.BillQuotaRulseDic
        chakanFrm.AutoQDDE()
        chakanFrm.Close()
    End Sub

    Public Sub LoadReport(ByVal doc As ProjectDocument3D, ByVal XmlConfig As AzXmlConfig3D)
        Dim ChaKanFrm = New ChaKanForm()

        ' When this check fails, the new form is never shown and is simply dropped.
        If ChaKanForm.isShow = True AndAlso ChaKanForm.showFrmNameList.Contains(ChaKanFrm.Text()) = False Then

            Dim s_hWnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
            ChaKanForm.showFrmNameList.Add(ChaKanFrm.Text())

            ChaKanFrm.ProjectDocumentManager = doc

            ChaKanFrm.AzXmlConfig3DObj = XmlConfig
            ChaKanFrm.BillQuotaRulseDic = doc.BillQuotaRulseDic
            ChaKanFrm.Show(System.Windows.Forms.Control.FromHandle(s_hWnd))
            ChaKanFrm.Activate() '折叠后 再打开时，激活窗口
        Else
        End If
    End Sub

    Public Sub LoadReport(ByVal doc As ProjectDocument3D, ByVal XmlConfig As AzXmlConfig3D, ByVal dic As Dictionary(Of String, BillQuotaRules))

        Dim ChaKanFrm = New ChaKanForm()
        ' The title is set before the duplicate check, so this window is tracked separately from
        ' the one opened by the other overload.
        ChaKanFrm.Text = "区域算量"
        If ChaKanForm.isShow = True AndAlso ChaKanForm.showFrmNameList.Contains(ChaKanFrm.Text()) = False Then
            Dim s_hWnd As IntPtr = Autodesk.Windows.ComponentManager.ApplicationWindow
            ChaKanForm.showFrmNameList.Add(ChaKanFrm.Text())
            ChaKanFrm.IsShowZdy = True
            ChaKanFrm.ProjectDocumentManager = doc
            ChaKanFrm.AzXmlConfig3DObj = XmlConfig
            ' Uses the caller's rule dictionary instead of the one on the document.
            ChaKanFrm.BillQuotaRulseDic = dic
            ChaKanFrm.Show(System.Windows.Forms.Control.FromHandle(s_hWnd))

            ChaKanFrm.Activate() '折叠后 再打开时，激活窗口

        Else
        End If

    End Sub
End Class
