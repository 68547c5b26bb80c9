' WallChangleCmd, moved here unchanged from Command.vb (whose commands now stand each in a Command.*.vb).
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms

Imports DevExpress.XtraEditors
Imports FuncIxreVik

''' <summary>
''' 墙转化
''' </summary>
''' <remarks></remarks>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class WallChangleCmd
    Implements Autodesk.Revit.UI.IExternalCommand
    Public Shared EventType As Integer = -1  '1 选择桩基  0--取消
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        If RevitInit(commandData, True) = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim uiapp As Autodesk.Revit.UI.UIApplication = commandData.Application
        If CheckViewPlan(uiapp, m_Doc) = False Then Return Autodesk.Revit.UI.Result.Failed
        Call LogTextClass.WriteLogText("墙转化")
        RevitDwgClass.InitData(commandData)
        Dim Form As New WallSetForm
        Cache.SetCacheData("墙")
        Form.Init(RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.GJCol, RevitDwgClass.AllLayerCol)
        '生成数据存储处理方法
        Call CreatDataSaveClass(Form)
        Dim H As IntPtr
        H = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        Form.Show(System.Windows.Forms.Control.FromHandle(H))
        m_Handler.m_FormType = FormType.WallChange
        m_Handler.m_Form = Form
        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
    Sub CreatDataSaveClass(ByVal Form As WallSetForm)
        Dim t1 As New Transaction(m_Doc, "生成数据集")
        Try
            t1.Start()
            Form.DataSaveClass = New RevitLibIxreVik.DataSaveInDataStorage(m_Doc)
            t1.Commit()
        Catch ex As Exception
            t1.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try
    End Sub
End Class
