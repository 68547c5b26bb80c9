' Opens the foundation-beam conversion form. The flow is the same as the foundation command:
' checks, data loading, a cache key, Init with the three collections, and a data-save object
' created inside a transaction. The form is then shown against a PeltaTia.WindowsHandler owner.
' Its transaction is wrapped in Using, and it is rolled back only while still started, so a
' failure in Start or Commit does not lead to an extra RollBack call.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports FuncIxreVik
Imports AxisChangeLib
Imports Autodesk.Revit.DB.Architecture
Imports LibGraphGJ
Imports System.Windows
Imports System.Windows.Media.Media3D
Imports Autodesk.Revit.Exceptions
Imports System.Windows.Markup
Imports ComFunLib
Imports RevitLibIxreVik
Imports System.Windows.Forms
<Transaction(TransactionMode.Manual)> <Regeneration(RegenerationOption.Manual)> <Journaling(JournalingMode.NoCommandData)>
Public Class JCLChangeCmd
    Implements IExternalCommand
    ''' <summary>
    ''' Shared by every instance of the command; it starts at -1.
    ''' </summary>
    Public Shared EventType As Integer = -1
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Init.RevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As UIApplication = commandData.Application
        If RevitCPUClass.CheckViewPlan(uiapp, m_doc) = False Then Return Autodesk.Revit.UI.Result.Failed
        LogTextClass.WriteLogText("基础梁转化")
        FuncIxreVik.RevitDwgClass.InitData(commandData)
        Dim JCLForm As New CADIntoLibIxreVik.JCLForm

        Cache.SetCacheData("基础梁")
        JCLForm.Init(FuncIxreVik.RevitDwgClass.ZFCol, FuncIxreVik.RevitDwgClass.ZLCol, FuncIxreVik.RevitDwgClass.AllLayerCol)
        ' This runs before the form is shown. If it fails, the form still opens, but DataSaveClass
        ' may be unassigned.
        CreatDataSaveClass(JCLForm)

        ' Modeless, so Execute returns while the form stays open, owned by the main window.
        JCLForm.Show(New PeltaTia.WindowsHandler)

        ' Recorded as JCLCForm so the handler can tell this form apart from the other conversion
        ' forms.
        m_Handler.m_FormType = FormType.JCLCForm
        m_Handler.m_Form = JCLForm
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

    ''' <summary>
    ''' 生成数据集
    ''' </summary>
    Sub CreatDataSaveClass(Form As JCLForm)
        ' Using disposes the transaction on every path, including after a commit, a rollback or an
        ' exception.
        Using t As New Transaction(m_doc, "生成数据集")
        Try
            t.Start()
            Form.DataSaveClass = New DataSaveInDataStorage(m_doc)
            t.Commit()
        Catch ex As Exception
            ' GetStatus is checked first, because RollBack is only valid on a transaction that is
            ' still Started. A Start that failed, or a Commit that already ended the transaction,
            ' leaves nothing to roll back.
            If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
        End Using

    End Sub

End Class
