' Builds a 3D view from the choices made in a dialog: after the shared initialization succeeds,
' LCSWForm collects a view name, element types to hide, a lower and upper Z and a show-box flag.
' Part3DViewClass then creates the view and applies those settings, and the view is made active.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports RaldaZa.NetExtension.Interface
<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class LCSWClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_doc = commandData.Application.ActiveUIDocument.Document
        Dim strMessage As String = ""
        ' If the shared initialization returns False, the command ends and still reports
        ' Succeeded, with nothing changed.
        If AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, strMessage, m_SysPath, g_db, Nothing) = False Then
            Return Result.Succeeded
        End If

        Dim dlg = New LCSWForm()
        dlg.Init(m_doc)
        ' Cancelling the dialog also ends the command as Succeeded.
        If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Return Result.Succeeded
        End If

        Dim m_view = Part3DViewClass.Create3DView(m_doc, dlg.m_View3DName, False)
        If m_view Is Nothing Then
            Return Result.Succeeded
        End If

        Dim elemIdList = New List(Of ElementId)()
        ' Gathers the ids of elements matching each hide node's speciality and type name in the
        ' new view. SetBox receives these ids.
        For Each item In dlg.m_HideNodes
            elemIdList.AddRange(AZCommInit.CommInit.PropertyOperate.GetElementIdListWhereByTypeName(item.Speciality, item.TypeName, m_view))
        Next

        Part3DViewClass.SetBox(m_doc, m_view, elemIdList, dlg.m_DownZ, dlg.m_UpZ, dlg.m_bShowBox)
        commandData.Application.ActiveUIDocument.ActiveView = m_view
        Return Result.Succeeded
    End Function
End Class
