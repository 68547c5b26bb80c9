' A Revit external command that first passes a lock check, then stores the current application,
' document and command data in shared PubModule fields. It sets a flag telling later
' single-calculation code to offer a type-choice dialog, and shows a dockable side pane. Helper
' routines pick the first element of a list, unjoin an element's geometry inside its own
' transaction, and classify a point as left of, right of or on a directed line.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices.Application
Imports System.Windows.Forms
Imports Autodesk.Revit.UI.Selection
Imports BaseControlLib
Imports BaseControlLib.MessageHelper
Imports System.Collections.ObjectModel
Imports LockClass

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual), Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)>
Public Class SingleCalcComparison
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute
        ' The check runs before any PubModule field is written, so a failed check leaves shared
        ' state from an earlier run as it was.
        If LockClass.WELSAVIOLockClass.CheckDog() = False Then Return Autodesk.Revit.UI.Result.Failed
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uiApp As UIApplication = commandData.Application

        ' Shared state is filled before the pane is shown; the pane itself receives nothing but
        ' its id.
        PubModule.m_doc = doc
        PubModule.m_app = app
        PubModule.m_commandData = commandData
        PubModule.m_uiApp = commandData.Application

        '单个算量开关，用于选择识别出来的多个类型时（弹框选择单个算量类型），是否需要弹框
        PubModule.isClickSingleCalcCmd = True

        '侧边栏显示
        ShowSingleCalcDockPane(uiApp)

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

    Private Sub ShowSingleCalcDockPane(ByVal uiApp As UIApplication)
        ' The pane is found by the fixed GUID constant in ComponentRegistryConst, so this must be
        ' the same id the pane was registered with.
        Dim paneId = New Guid(BaseControlLib.ComponentRegistryConst.EXCEPTIONVIEW_GUID)
        Dim paneId1 As DockablePaneId = New DockablePaneId(paneId)
        Dim pane As DockablePane = uiApp.GetDockablePane(paneId1)
        pane.Show()
    End Sub

    ''' <summary>
    ''' Returns True when the list is Nothing, empty, or its first item is Nothing; otherwise it
    ''' returns False with the first element in retriveElem. The loop exits after one pass, so only
    ''' the first item is ever examined.
    ''' </summary>
    Private Function IsCalcElemNothing(ByVal listElem As List(Of Element), ByRef retriveElem As Element) As Boolean
        If listElem Is Nothing OrElse listElem.Count = 0 Then
            Return True
        End If
        For Each elem In listElem
            retriveElem = elem
            Exit For
        Next

        If retriveElem Is Nothing Then Return True

        Return False
    End Function

    ''' <summary>
    ''' 显示单个算量窗体
    ''' </summary>
    ''' <param name="result"></param>
    ''' <param name="ZDYResult"></param>
    ''' <remarks></remarks>
    Private Sub ShowSingleCalcForm(ByVal result As Microsoft.VisualBasic.Collection, ByVal ZDYResult As Microsoft.VisualBasic.Collection)
    End Sub

    Private Sub UnJoinGeometry(ByVal doc As Document, ByVal curElem As Element)
        ' The unjoin runs in its own transaction; any exception rolls it back and is not rethrown,
        ' so the caller cannot tell whether the geometry was unjoined.
        Dim trans As New Transaction(doc, "Join")
        trans.Start()
        Try
            RevitLib.RevitVersionClass.UnjoinGeometry(doc, curElem)
            trans.Commit()
        Catch ex As Exception
            trans.RollBack()
        End Try
    End Sub

    Function JudgePtOrientation(ByVal linePt0 As CadLib.PointDouble, ByVal linePt1 As CadLib.PointDouble, ByVal pt As CadLib.PointDouble) As String
        ' This is a cross-product sign. For a line from (0,0) to (1,0) and a point at (0,1), s
        ' = 1, giving "左边".
        Dim s As Double = (linePt0.Y - linePt1.Y) * pt.X + (linePt1.X - linePt0.X) * pt.Y + linePt0.X * linePt1.Y - linePt1.X * linePt0.Y
        ' If s is NaN, no branch below matches and the empty string is returned.
        Dim sPosition As String = String.Empty

        ' s is twice the signed triangle area, so the fixed tolerance depends on line length: for
        ' a line (0,0)-(10,0) and point (5,0.000005), s = 0.00005 gives "共线". The same offset on a
        ' line of length 100 gives s = 0.0005, which is "左边".
        If Math.Abs(s) < 0.0001 Then
            sPosition = "共线"
        ElseIf s < 0 Then
            sPosition = "右边"
        ElseIf s > 0 Then
            sPosition = "左边"
        End If

        Return sPosition
    End Function
End Class
