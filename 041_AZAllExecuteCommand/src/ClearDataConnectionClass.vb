' Revit command that runs project initialisation and then disposes the project database
' connections held for the active document. A confirmation dialog follows. If initialisation
' returns False, nothing is disposed and the command still reports Succeeded.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports AZCommInit

''' <summary>
''' 系统参数
''' </summary>
''' <remarks></remarks>
<Transaction(TransactionMode.Manual),
 Journaling(JournalingMode.UsingCommandData),
 Regeneration(RegenerationOption.Manual)>
Public Class ClearDataConnectionClass
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_doc = commandData.Application.ActiveUIDocument.Document
        If Not CommInit.InitIncludeFuncAndProperty(commandData, New ElteNex.Init()) Then
            Return Result.Succeeded
        End If

        ' The active document is passed in, so the disposal targets the connections tied to that
        ' document.
        CommInit.ProjecDBDispose(m_doc)
        TaskDialog.Show("提示", "清理数据连接成功")

        Return Result.Succeeded
    End Function
End Class
