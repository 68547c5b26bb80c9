' Revit external command that opens the settings form as a modeless window. Once the plan-view
' check passes, it hands the form the application, document and current selection before calling
' Init, so Init can use them. When the form's selected type is 房间 and the active view is not a
' plan, a floor must first be chosen in a modal dialog. Cancelling that dialog ends the command
' without showing the form.
Imports System.Diagnostics
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class NQMSettingCommand
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uiApp As Autodesk.Revit.UI.UIApplication = commandData.Application

        ' A failed check still returns Succeeded, so Revit reports no error and nothing further
        ' runs.
        If Decorate.CheckViewPlan(uiApp, doc) = False Then Return Result.Succeeded
        Dim listSelectIds As List(Of ElementId) = uiApp.ActiveUIDocument.Selection.GetElementIds()
        Dim frmSetting As NQMSettingFrm = NQMSettingFrm.InitForm
        frmSetting.m_app = app
        frmSetting.doc = doc
        frmSetting.m_uiApp = uiApp
        frmSetting.m_listSelectIds = listSelectIds
        frmSetting.Init()

        If frmSetting.m_selectedType = "房间" Then '房间区域
            If TypeOf (doc.ActiveView) Is ViewPlan = False Then
                Dim frmGetFloor As New SelectFloorForm
                frmGetFloor.init(uiApp)
                frmGetFloor.ShowDialog()
                If frmGetFloor.DialogResult <> DialogResult.OK Then Return Result.Succeeded
            End If
        End If

        Dim hWin As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        ' Show rather than ShowDialog lets Execute return while the form stays open, owned by the
        ' control found from the process main window handle.
        frmSetting.Show(Control.FromHandle(hWin))

        Return Result.Succeeded
    End Function
End Class
