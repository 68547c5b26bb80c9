' Revit external command that opens the raft slab connection form. Execute refuses to run while a
' particular dockable pane is shown, then loads three slab connection families in one transaction.
' It then hands the document and applications to a SlabEdgeForm and, unless InitData cancels or
' leaves no mode, shows it under a PeltaTia.WindowsHandler owner. Manual transaction mode is what
' lets LoadFamily open its own transaction.
Imports System.Windows.Forms
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class FloorConnectionCommand
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' Records the command name in the log before anything else runs.
        FuncIxreVik.LogTextClass.WriteLogText("筏板连接")

        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uiApp As UIApplication = commandData.Application

        ' A shown pane stops the command with Failed after the prompt, before any family is loaded
        ' or any form is created.
        If HideDockablePane(uiApp) = True Then

            ShowFloorConnectionMessage()

            Return Result.Failed
        End If

        Try
            LoadFamily(doc)
        Catch ex As Exception
            ' The exception text goes back to Revit through the ByRef message, together with a
            ' Failed result.
            message = ex.Message
            Return Result.Failed
        End Try

        Dim ConnectionForm As New SlabEdgeForm()
        ConnectionForm.m_fdoc = doc
        ConnectionForm.m_fapp = app
        ConnectionForm.m_fuiApp = uiApp

        Dim blnCancel As Boolean = False
        ConnectionForm.InitData(blnCancel)
        ' Cancellation and a None mode both end with Succeeded without showing the form.
        If blnCancel = True Then
            Return Result.Succeeded
        End If

        If ConnectionForm.m_mode = ConnectionMode.None Then
            Return Result.Succeeded
        End If
        Dim ownerWindow As IWin32Window = New PeltaTia.WindowsHandler()
        ' Show is modeless, so Execute returns Succeeded while the form stays open.
        ConnectionForm.Show(ownerWindow)
        Return Result.Succeeded
    End Function

    ''预加载与筏板连接有关的族文件，解决内存问题
    Private Sub LoadFamily(ByVal doc As Document)
        ' Any exception rolls back all three loads together, and the form is not opened.
        Using trans As New Transaction(doc, "LoadFamily")
            trans.Start()
            Try

                ComponentFunctionLib.GeometryClass.GetFamily(doc, "顶平筏板高低差")
                ComponentFunctionLib.GeometryClass.GetFamily(doc, "底平筏板高低差")
                ComponentFunctionLib.GeometryClass.GetFamily(doc, "筏板三角形连接体")

            Catch ex As Exception
                trans.RollBack()
                Throw
            End Try

            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns True only when the pane with the listed GUID exists and is shown, and only in Revit
    ''' 2016 to 2020; any other version string returns False without a check.
    ''' </summary>
    Public Function HideDockablePane(ByVal uiApp As UIApplication) As Boolean
        Dim listGUID As New List(Of String)
        listGUID.Add("{46F1C28E-89CF-4BB4-81E2-45257CCE6CBF}")

        For Each guidText As String In listGUID
            Dim paneGUID As Guid = New Guid(guidText)
            Select Case uiApp.Application.VersionNumber
                Case "2016", "2017", "2018", "2019", "2020"
                    Return IsShowTip(paneGUID, uiApp)

            End Select

        Next
        Return False

    End Function
    ''' <summary>
    ''' A missing pane or any exception from GetDockablePane counts as not shown, so that case never
    ''' blocks the command.
    ''' </summary>
    Public Function IsShowTip(ByVal inputGuid As Guid, ByVal uiApp As UIApplication) As Boolean

        ' 使用Guid构造DockablePaneId
        Dim id As DockablePaneId = New DockablePaneId(inputGuid)

        Try
            ' 得到DockablePane
            Dim pane As DockablePane = uiApp.GetDockablePane(id)

            ' 如果未实现则返回null
            If pane Is Nothing Then
                Return False
            End If

            ' 检查您插件中的DockablePane是否显示。
            If pane.IsShown Then
                Return True
            End If

        Catch ex As Exception
        End Try
        Return False

    End Function
    ''' <summary>
    ''' Modal prompt asking the user to leave single-component quantity checking before connecting
    ''' slabs; its only button is Yes, and the result is not acted on.
    ''' </summary>
    Public Sub ShowFloorConnectionMessage()

        Dim td As New TaskDialog("提示")
        td.MainInstruction = "请退出单构件查量状态，再进行筏板连接..."
        td.CommonButtons = TaskDialogCommonButtons.Yes
        td.TitleAutoPrefix = False
        Dim td_result As TaskDialogResult = td.Show()
    End Sub
End Class
