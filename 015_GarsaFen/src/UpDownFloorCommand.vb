' Runs the slab-connection Revit command, which opens a modeless form for joining raised and
' lowered slabs. Execute passes a lock check and refuses to start if a form is already held by the
' shared handler. It also refuses while a certain dockable pane is shown. It then loads three
' families, initializes the form, stores it in the shared handler and shows it.
Imports ComponentFunctionLib
Imports FuncIxreVik
Imports LockClass
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI


<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class UpDownFloorCommand
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData,
                            ByRef message As String,
                            ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        Dim checkState = WELSAVIOLockClass.IsCheckMajor(SpecialtyProductEnum.StructureColumn)
        ' Item1 of the lock check is the pass flag; when it is False the command stops after the
        ' message.
        If checkState.Item1 = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        ' A form still held by the shared handler means one is already open, so a second launch is
        ' refused.
        If FuncIxreVik.PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If
        LogTextClass.WriteLogText("升降板布置")
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uiApp As UIApplication = commandData.Application
        If HideDockablePane(uiApp) = True Then
            ShowFloorConnectionMessage()
            Return Result.Failed
        End If
        Try
            LoadFamily(doc)
        Catch ex As Exception
            message = ex.Message
            Return Result.Failed
        End Try
        '处理量模型
        Dim IsQuanliang As Boolean
        Dim form As New SlabEdgeForm
        form.txtTopEqualAng.Text = "90"
        form.txtUnEqualAng.Text = "90"
        form.Text = "升降板连接"
        form.m_funName = "升降板连接"
        form.m_fdoc = doc
        form.m_fapp = app
        form.m_fuiApp = uiApp
        ' IsQuanliang is passed without being assigned here. If InitData leaves m_mode at None,
        ' the command ends as succeeded without showing anything.
        form.InitData(IsQuanliang)
        If form.m_mode = ConnectionMode.None Then
            Return Result.Succeeded
        End If
        ' The form is stored before Show so that the check at the top blocks further launches
        ' while it is open.
        FuncIxreVik.PubModule.m_Handler.m_Form = form
        Dim hParent = Process.GetCurrentProcess().MainWindowHandle
        ' Show is modeless, so Execute returns while the form stays open. Passing Revit's main
        ' window as owner keeps the form tied to that window.
        form.Show(Control.FromHandle(hParent))
        Return Result.Succeeded
    End Function


    '导入升降板族
    Private Sub LoadFamily(ByVal doc As Document)

        ' All three families load in one transaction; one failure rolls back every load, and the
        ' form is not opened.
        Using ts As New Transaction(doc, "LoadFamily")
            ts.Start()
            Try
                GeometryClass.GetFamily(doc, "顶平筏板高低差")
                GeometryClass.GetFamily(doc, "底平筏板高低差")
                GeometryClass.GetFamily(doc, "筏板三角形连接体")
            Catch ex As Exception
                ts.RollBack()
                Throw
            End Try
            ts.Commit()
        End Using
    End Sub

    Public Function HideDockablePane(uiApp As UIApplication) As Boolean
        Dim allUsedGuids As New List(Of String)
        allUsedGuids.Add("{46F1C28E-89CF-4BB4-81E2-45257CCE6CBF}") '新加的属性面板
        For Each tempguidTex As String In allUsedGuids
            Dim tempGuid As New Guid(tempguidTex)
            ' The pane is checked only for version numbers 2016 to 2020. Any other version skips
            ' the check and the function returns False. Because of the Return, only the first GUID
            ' in the list decides the result.
            Select Case uiApp.Application.VersionNumber
                Case "2016", "2017", "2018", "2019", "2020"
                    Return IsShowTip(tempGuid, uiApp)
                Case Else
            End Select
        Next
        Return False
    End Function

    Function IsShowTip(inputGuid As Guid, uiApp As UIApplication) As Boolean
        Dim myDockPaneId As New DockablePaneId(inputGuid)
        Dim tipPane As DockablePane
        ' An exception from GetDockablePane, such as an unknown pane id, is swallowed and counts
        ' as not shown.
        Try
            tipPane = uiApp.GetDockablePane(myDockPaneId)
            If tipPane Is Nothing Then
                Return False
            End If
            If tipPane.IsShown() = True Then
                Return True
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function

    '没有退出单构件编辑，不能参与筏板的连接
    Sub ShowFloorConnectionMessage()
        Dim dialog As New TaskDialog("提示")
        dialog.MainInstruction = "请退出单构件查量状态，再进行筏板连接..."

        dialog.CommonButtons = TaskDialogCommonButtons.Yes
        dialog.TitleAutoPrefix = False
        ' The button result is ignored; the single Yes button only dismisses the dialog.
        Dim result = dialog.Show
        Return
    End Sub

End Class
