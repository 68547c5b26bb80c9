' Revit external command that, once the dongle check passes, works on a plan view, applies a
' stored view range to it and then calls DimensionPoleGzForm.SelectPoleGzNewDimension with the UI
' application. When the active view is not a plan, SelectFloorForm is first shown modally, and
' cancelling it ends the command. The view range comes from the view's 门窗范围 parameter. Because the
' command runs in manual transaction mode, it writes that range inside its own transaction.
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitDevHelper


<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class PoleGzDimensionCreate
    Implements IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim checkResult = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.BBZS)
        If checkResult.Item1 = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If

        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        '事件
        ExterEventHandler.Register()

        If Not (TypeOf m_activeDoc.ActiveView Is ViewPlan) Then

            Dim selectFloor As New SelectFloorForm
            selectFloor.init(commandData.Application)
            Dim formOwner As IntPtr
            formOwner = Process.GetCurrentProcess.MainWindowHandle
            Dim dig = selectFloor.ShowDialog(Control.FromHandle(formOwner))
            ' Any result other than OK, including closing the dialog, returns Succeeded, so Revit
            ' records no failure and nothing is changed.
            If dig <> DialogResult.OK Then
                Return Result.Succeeded
            End If

        End If

        Dim view As ViewPlan = m_activeDoc.ActiveView
        Dim vr As PlanViewRange = view.GetViewRange()
        Dim value As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(view, "门窗范围", m_activeDoc)
        ' An empty or missing parameter value leaves the view range untouched. Otherwise the value
        ' holds four semicolon-separated millimetre numbers, each converted to Integer.
        If Not String.IsNullOrEmpty(value) Then
            Dim arr As String() = value.Split(";")
            Using transCreate As Transaction = New Transaction(m_activeDoc)
                transCreate.Start("set viewRange")
                Dim top As Integer = arr(0)
                Dim bottom As Integer = arr(1)
                Dim ctop As Integer = arr(2)
                Dim cbottom As Integer = arr(3)
                ' Dividing by 304.8 turns millimetres into Revit's internal feet. For example,
                ' "1200;0;0;-300" sets the top clip to about 3.937 ft, the cut and bottom clip
                ' planes to 0 ft, and the view depth to about -0.984 ft.
                vr.SetOffset(PlanViewPlane.TopClipPlane, top / 304.8)
                vr.SetOffset(PlanViewPlane.CutPlane, bottom / 304.8)
                vr.SetOffset(PlanViewPlane.BottomClipPlane, ctop / 304.8)
                vr.SetOffset(PlanViewPlane.ViewDepthPlane, cbottom / 304.8)
                view.SetViewRange(vr)
                transCreate.Commit()
            End Using
        End If

        Dim m_Form As New DimensionPoleGzForm(m_activeDoc)
        m_Form.SelectPoleGzNewDimension(commandData.Application)

        Return Result.Succeeded
    End Function


End Class
