' Revit external command for laying out floor rebar. It first sets up shared command data, then
' requires WELSAVIOLockClass.GJCheckDog to pass, the model to have floor numbers and the active
' view to be a plan view. It then fills shared fields on NewCustomRebarClass and shows a
' NewFloorRebarDraw window modelessly when none is open.
Imports System.Linq
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Collections.ObjectModel
Imports RebarFunc
Imports System.Windows.Forms
Imports Func
Imports RevitLib
Imports LockClass
Imports BaseControlLib
Imports NewUserControlProject

''' <summary>
''' 外部命令执行入口，自定义窗体布置楼板钢筋
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class NewRebarFBMJClass
    Implements IExternalCommand
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        RebarFunc.PubModule.InitRebarFuncCommandData(commandData)
        ' This check runs after InitRebarFuncCommandData, so the shared command data is set even
        ' when the command returns Failed.
        If (WELSAVIOLockClass.GJCheckDog() = False) Then

            Return Result.Failed
        End If
        LogTextClass.WriteLogText("开始《板钢筋布置》")
        Dim m_app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim m_doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim m_Revit As UIApplication = commandData.Application

        Dim collection As Microsoft.VisualBasic.Collection = RevitDBOClass.Get_Revit_AllFloorNumber(m_doc)
        ' With no floor numbers found, a tip is shown and the command ends as Succeeded, not
        ' Failed.
        If collection.Count = 0 Then
            Call PromptWindow.FloorTips(m_doc, "未提取到图纸信息，请选择合适的标准层才能使用该命令！")
            Return Result.Succeeded
        End If

        ' The runtime type name is tested as text, so any view whose type name contains "ViewPlan"
        ' passes. Other views get a floor-selection prompt instead.
        If Not m_Revit.ActiveUIDocument.ActiveView.[GetType]().ToString().Contains("ViewPlan") Then
            Call PromptWindow.SelectFloor(m_Revit, "")
            Return Result.Succeeded
        End If
        ' These shared fields are filled before the window is built, and the host class name is
        ' fixed to "Floor" for this command.
        NewCustomRebarClass.m_revit = commandData
        NewCustomRebarClass.m_app = commandData.Application.Application
        NewCustomRebarClass.m_activeDoc = commandData.Application.ActiveUIDocument.Document
        NewCustomRebarClass.m_HostClassName = "Floor"


        Dim rebarCollection As New NewFloorRebarDraw
        ' The new form object is always constructed. Because of AndAlso, Init is skipped when a
        ' form is already open, and an unshown instance is simply dropped.
        If Not NewFloorRebarDraw.IsFormOpen AndAlso rebarCollection.Init() Then
            rebarCollection.Panel1.Dock = DockStyle.Fill
            ControlHelper.FormTool.SetFormCurrentScreen(rebarCollection)
            rebarCollection.Show(System.Windows.Forms.Control.FromHandle(FuncIxreVik.PubModule.pub_handle))
            rebarCollection.BringToFront()
        End If
        Return Result.Succeeded
    End Function
End Class
