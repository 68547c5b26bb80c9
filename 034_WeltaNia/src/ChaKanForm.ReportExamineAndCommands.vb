' Holds the Revit entry points and form helpers for the bill-of-quantities reports. The ChaKanForm
' part locates elements in the active view and, after applying custom results, opens a check
' window for unmatched items. The three external commands all work on shared state. Two of them
' first initialise through AZCommInit.CommInit and pass a dongle check: one loads the report, the
' other loads it hidden and then exports Excel. The third passes its own dongle check and, after
' the user confirms, empties the result tables in PubModule.g_db. PositionHelper finds a window by
' its title and raises it in the Z order through user32.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Collections.Generic
Imports ReportCommonLib
Imports UserControlProject

Imports PeltaTia
Imports NetExtension
Imports System.Data.SQLite
Imports DevExpress.XtraEditors
Imports RaldaZa.Az3D.Base


Partial Public Class ChaKanForm
    Inherits System.Windows.Forms.Form

#Region "定位到构件"
    '定位构件
    Private Sub FocusElements(ByVal uiDoc As UIDocument, ByVal colId As List(Of ElementId))
        ' An empty list stops here with a notice, so ShowElements and the selection are never
        ' called with nothing to show.
        If colId.Count <= 0 Then
            MessageBox.Show(Me, "当前没有选中构件！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return
        End If
        Try
            ' The elements are first shown in the view and then selected so they are highlighted.
            ' If either call throws, the user only gets a warning and the method returns.
            uiDoc.ShowElements(colId)
            uiDoc.Selection.SetElementIds(colId)
        Catch ex As Exception
            MessageBox.Show(Me, "当前构件无法定位!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' 自定义清单校验
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnReportExamine_Click(sender As Object, e As EventArgs) Handles btnReportExamine.Click
        ' Reads the shared project manager and 3D config held by CommInit, the same objects the
        ' commands below pass to DllAddClass.
        Dim m_objProjectManager As AzData.ProjectDocument3D = AZCommInit.CommInit.ProjectDocment3DManager '3D项目管理者
        Dim m_xmlConfig3D As AzXmlConfig3D = AZCommInit.CommInit.AzXmlConfig3D '3D配置信息
        Dim qddeapp = New AZAutoQDDEApplication(m_objProjectManager, m_xmlConfig3D)
        ' Runs before the check form is built, so the form is handed the unmatched-item fields as
        ' they stand after this call.
        qddeapp.ApplyQDDEByZdyResult(m_dicUnMatchedQD, m_dicUnMatchedDE)
        Dim reportfrm = New ReportCheckFrm()
        reportfrm.m_dicUnMatchedQD = m_dicUnMatchedQD
        reportfrm.m_dicNotShowResultType = m_dicNotShowReusltType
        ' Show(Me) opens the form modeless but owned by this form, so it stays above its owner and
        ' closes with it.
        reportfrm.Show(Me)
    End Sub

End Class


Public Class PositionHelper

    ''' <summary>
    ''' 根据窗体名称查找窗体
    ''' </summary>
    ''' <param name="lpClassName"></param>
    ''' <param name="lpWindowName"></param>
    ''' <returns></returns>
    Declare Function FindWindow Lib "user32.dll" _
     Alias "FindWindow" (ByVal lpClassName As String, _
     ByVal lpWindowName As String) As IntPtr
    ''' <summary>
    ''' 设置窗体的位置和状态
    ''' </summary>
    ''' <param name="hwnd"></param>
    ''' <param name="hwndInsertAfter"></param>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <param name="width"></param>
    ''' <param name="height"></param>
    ''' <param name="flags"></param>
    ''' <returns></returns>
    Declare Function SetWindowPos Lib "user32.dll" Alias "SetWindowPos" (ByVal hwnd As IntPtr, _
    ByVal hwndInsertAfter As IntPtr, _
    ByVal x As Integer, _
    ByVal y As Integer, _
     ByVal width As Integer, _
     ByVal height As Integer, _
     ByVal flags As Integer) As Boolean

    ''' <summary>
    ''' These flags are OR-ed together in SetPosition. NOSIZE and NOMOVE make SetWindowPos ignore
    ''' the zero position and size passed there, so only the Z order and visibility change.
    ''' </summary>
    Private Const SWP_NOSIZE As Integer = &H1
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const SWP_SHOWWINDOW As Integer = &H40
    Private Const HWND_TOP As Integer = 0
    Private Const HWND_TOPMOST As Integer = -1
    Private Const HWND_NOTOPMOST As Integer = -2

    ''' <summary>
    ''' 设置窗体顶置显示
    ''' </summary>
    ''' <param name="formName"></param>
    Public Shared Sub SetPosition(ByVal formName As String)
        ' With Nothing as the class name, FindWindow matches a top-level window by its exact title
        ' alone.
        Dim ptr As IntPtr = FindWindow(Nothing, formName)
        ' Inserting after HWND_TOP puts the window at the top of the Z order without making it
        ' topmost.
        SetWindowPos(ptr, New IntPtr(HWND_TOP), 0, 0, 0, 0, SWP_NOSIZE Or SWP_NOMOVE Or SWP_SHOWWINDOW)
    End Sub


End Class

''' <summary>
''' With a Manual transaction mode, any change this command makes to the model must open its own
''' transaction.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class Command
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' If initialisation fails, the command still returns Succeeded, so Revit reports no error.
        ' Only the dongle check below returns Failed.
        If AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, New Init) = False Then
            Return Result.Succeeded
        End If
        If LockClass.WELSAVIOLockClass.AZCheckDog = False Then
            Return Result.Failed
        End If

        ' The active document and UI document are kept in PubModule statics for the rest of the
        ' add-in to read.
        PubModule.m_doc = commandData.Application.ActiveUIDocument.Document '族文档
        PubModule.m_uidoc = commandData.Application.ActiveUIDocument

        Dim reporting = New DllAddClass()
        reporting.LoadReport(AZCommInit.CommInit.ProjectDocment3DManager, AZCommInit.CommInit.AzXmlConfig3D)


        Return Result.Succeeded

    End Function

End Class

'按照模板导出excel数据
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class ReportingPreviewExcelOuptData
    Implements IExternalCommand

    ''' <summary>
    ''' Unlike Command, this stores the document before the init and dongle checks, so m_doc is set
    ''' even when those checks stop the command.
    ''' </summary>
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        PubModule.m_doc = commandData.Application.ActiveUIDocument.Document '族文档
        If AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, New ElteNex.Init) = False Then
            Return Result.Succeeded
        End If

        If LockClass.WELSAVIOLockClass.AZCheckDog = False Then
            Return Result.Failed
        End If

        '先加载全部的
        Dim reporting = New DllAddClass()
        ' ExcelOut below works on the same ProjectDocment3DManager that LoadReportHide receives
        ' here.
        reporting.LoadReportHide(AZCommInit.CommInit.ProjectDocment3DManager, AZCommInit.CommInit.AzXmlConfig3D)

        Dim save As New Windows.Forms.SaveFileDialog
        save.Title = "保存文件的路径"
        save.Filter = "导出安装清单数据(*.xlsx)|*.xlsx|导出安装清单数据(*.xls)|*.xls"
        ' The default name matches the first filter entry, so the dialog opens on the .xlsx
        ' choice.
        save.FileName = "安装清单数据.xlsx"

        If save.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim path As String = save.FileName
            ' If the dialog is cancelled, nothing is exported and the command still returns
            ' Succeeded. The result of ExcelOut only chooses which message to show.
            Dim result = AZCommInit.CommInit.ProjectDocment3DManager.ExcelOut(path, RaldaZa.Az3D.Base.ExcelOutType.OnlyNumAndMaterial)

            If result Then
                TaskDialog.Show("提示", "导出成功")
            Else
                TaskDialog.Show("提示", "导出失败")
            End If
        End If

        Return Result.Succeeded

    End Function

End Class

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class DeleteDataCommand
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' This command uses CheckDog instead of AZCheckDog and skips CommInit initialisation,
        ' going straight to PubModule.g_db.
        If LockClass.WELSAVIOLockClass.CheckDog = False Then
            Return Result.Failed
        End If
        Return DeleteReportData()
    End Function

    ''' <summary>What the command runs once its licence check has passed.</summary>
    Private Function DeleteReportData() As Result
        ' Only a Yes answer deletes anything. No skips straight to the return with Succeeded.
        If MsgBox("是否确定删除报表数据！", vbYesNo, "清除报表") = vbYes Then

            ' Each table is emptied the same way: the shared parameter list is cleared, then the
            ' statement runs. The thirteen tables cover the base, "some", room and stage results,
            ' each with its zdy and zdy_qd variants, plus the naviswork table.
            Dim sqlAdd = $"delete from ins_compute_result"
            ' Clearing first stops parameters left over from an earlier g_db call from being
            ' attached to these parameterless deletes.
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.ExecSQLPara(sqlAdd, True, "", CommandType.Text)

            sqlAdd = $"delete from ins_compute_zdy_result"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.ExecSQLPara(sqlAdd, True, "", CommandType.Text)


            sqlAdd = $"delete from ins_compute_zdy_qd_result"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.ExecSQLPara(sqlAdd, True, "", CommandType.Text)

            sqlAdd = $"delete from ins_compute_result_naviswork"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.ExecSQLPara(sqlAdd, True, "", CommandType.Text)

            sqlAdd = $"delete from ins_compute_some_result"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.ExecSQLPara(sqlAdd, True, "", CommandType.Text)

            sqlAdd = $"delete from ins_compute_some_zdy_result"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.ExecSQLPara(sqlAdd, True, "", CommandType.Text)


            sqlAdd = $"delete from ins_compute_some_zdy_qd_result"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.ExecSQLPara(sqlAdd, True, "", CommandType.Text)


            sqlAdd = $"delete from ins_compute_room_result"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.ExecSQLPara(sqlAdd, True, "", CommandType.Text)

            sqlAdd = $"delete from ins_compute_room_zdy_result"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.ExecSQLPara(sqlAdd, True, "", CommandType.Text)


            sqlAdd = $"delete from ins_compute_room_zdy_qd_result"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.ExecSQLPara(sqlAdd, True, "", CommandType.Text)


            sqlAdd = $"delete from ins_compute_stage_result"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.ExecSQLPara(sqlAdd, True, "", CommandType.Text)

            sqlAdd = $"delete from ins_compute_stage_zdy_result"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.ExecSQLPara(sqlAdd, True, "", CommandType.Text)

            sqlAdd = $"delete from ins_compute_stage_zdy_qd_result"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.ExecSQLPara(sqlAdd, True, "", CommandType.Text)

            ' The message is shown once all thirteen ExecSQLPara calls have returned.
            MsgBox("清除成功！", MsgBoxStyle.Information, "提示")
        End If

        ' Both the confirmed and the declined paths end here with Succeeded.
        Return Result.Succeeded

    End Function
End Class
