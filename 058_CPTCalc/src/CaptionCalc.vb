' Runs a Revit command that first calls WELSAVIOLockClass.CheckDog and stops with Failed if it
' returns False. It then copies the document, application and command objects into the fields
' m_doc, m_app, m_commandData and m_uiApp, and runs Init.InitData on the document. If
' Elevation.IsExistFloor finds no floors, a prompt lets the user go on or cancel. It then sets
' isClickSingleCalcCmd and isCaptionCalc, and shows the calculation dockable pane when elements
' are selected; otherwise it asks the user to select levels.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik.LogTextClass
Imports LockClass

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual),
 Journaling(JournalingMode.NoCommandData)>
Public Class CaptionCalc : Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        If Not WELSAVIOLockClass.CheckDog Then
            Return Result.Failed
        End If

        WriteLogText("""CPTCalc>>CaptionCalc-开始回调""")


        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uiApp = commandData.Application
        m_doc = doc
        m_app = app
        m_commandData = commandData
        m_uiApp = commandData.Application

        Dim dataInit As New Init
        dataInit.InitData(doc)

        ' When IsExistFloor returns False, ShowUnDiviseFloorMessage asks whether to calculate
        ' anyway, and a False answer ends the command with Failed.
        If Elevation.IsExistFloor(doc, listProjectLevel) = False Then
            Dim prompts As New Prompt
            Dim isModelCalc = prompts.ShowUnDiviseFloorMessage
            If isModelCalc = False Then
                Return Result.Failed
            End If
        End If

        ' Both flags are set before the pane is shown, and they stay set even when nothing is
        ' selected.
        isClickSingleCalcCmd = True
        isCaptionCalc = True

        '选择了图元，就报节点批量计算
        If uiApp.ActiveUIDocument.Selection.GetElementIds.Count > 0 Then
            ShowSingleCalcDockPane(uiApp)
        Else
            MsgBox("请先选择需要计算的标高！", MsgBoxStyle.OkOnly, "请选择标高")
        End If

        ' Zero is Result.Succeeded, so the message-box path also reports success to Revit.
        Return 0

    End Function


    ''' <summary>
    ''' 显示单个计算窗体
    ''' </summary>
    ''' <param name="uiApp"></param>
    Private Sub ShowSingleCalcDockPane(uiApp As UIApplication)
        ' GetDockablePane looks up the pane registered under this fixed GUID.
        Dim paneId As New DockablePaneId(New Guid("1A5898E3-BFE2-4169-9ECB-ECFE9E80F43F"))
        Dim pane = uiApp.GetDockablePane(paneId)
        pane.Show()
    End Sub
End Class
