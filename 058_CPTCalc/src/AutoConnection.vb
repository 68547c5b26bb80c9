' Runs a Revit external command that copies the active document, application and command data into
' shared PubModule fields, runs a model-check routine on that document, and then shows the
' connection dialog modally. Before showing it, IsFromOpen scans the application's open forms by
' Name, so a second invocation brings the existing window forward instead of opening a duplicate.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports BaseControlLib.FileOperate
Imports ElevationLib


''' <summary>
''' 智能连接自定义菜单按钮
''' </summary>
''' <remarks></remarks>
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual), Journaling(JournalingMode.NoCommandData), Regeneration(RegenerationOption.Manual)> _
Public Class AutoConnection
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, _
                            ByRef message As String, _
                            ByVal elements As Autodesk.Revit.DB.ElementSet) _
                                              As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute


        ' The Using block disposes the new form when Execute leaves, including when an open copy
        ' already exists and this one is never shown.
        Using ofrm As New AutoConnectionForm
        PubModule.m_doc = commandData.Application.ActiveUIDocument.Document
        PubModule.m_app = commandData.Application.Application
        PubModule.m_commandData = commandData


        UnJoinElems.GetModelCheckProgress(PubModule.m_doc)

        If (Not IsFromOpen(ofrm)) Then
            ofrm.ShowDialog()
        End If
        End Using

    End Function

    ''' <summary>
    ''' Returns True at the first open form whose Name equals the candidate's Name and makes that
    ''' form TopMost; returns False when none matches, leaving every open form untouched.
    ''' </summary>
    Public Shared Function IsFromOpen(ByVal ofrm As Form) As Boolean
        '首先判断是否已经打开，如果已经打开，则将其至于最上层
        Dim isFrom As Boolean = False
        For Each fm As Form In System.Windows.Forms.Application.OpenForms
            If fm.Name = ofrm.Name Then
                fm.TopMost = True
                isFrom = True
                Exit For
            End If
        Next
        Return isFrom
    End Function

End Class
