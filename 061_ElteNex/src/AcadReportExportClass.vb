' Two Revit external commands with manual transactions and regeneration. Each stores the active
' document in m_doc, runs a CommInit initialisation and returns Succeeded whether or not it
' passes. Only the first then opens ReportFrm modally with state taken from CommInit.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Windows.Forms

Imports Autodesk.Revit.Attributes


Imports PRoom = Autodesk.Revit.DB.SpatialElement
Imports PFamilyInstance = Autodesk.Revit.DB.FamilyInstance
Imports RaldaZa.Az3D.Base
Imports RaldaZa.NetExtension.Interface
Imports RaldaZa.NetExtension

Imports AZCommInit


<TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual),
 JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class ReportClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_doc = commandData.Application.ActiveUIDocument.Document
        ' A failed initialisation still returns Succeeded, so Revit shows no error and the form
        ' never opens.
        If CommInit.InitIncludeFuncAndProperty(commandData, New Init) = False Then
            Return Result.Succeeded
        End If

        Dim FrmReport As New ReportFrm()
        ' These are read after the init call, so the form receives whatever that call set up.
        FrmReport.ProjectDocumentManager = CommInit.ProjectDocment3DManager
        FrmReport.BaseProperty = CommInit.BaseProperty
        ' ShowDialog blocks, so Execute returns only after the form closes.
        FrmReport.ShowDialog()

        Return Result.Succeeded
    End Function

End Class


<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)>
Public Class ReportTestClass
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_doc = commandData.Application.ActiveUIDocument.Document

        ' Uses another overload, passing an empty string, m_SysPath, g_db and g_SysDb; nothing
        ' else follows.
        If CommInit.InitIncludeFuncAndProperty(commandData, "", m_SysPath, g_db, g_SysDb) = False Then
            Return Result.Succeeded
        End If

        Return Result.Succeeded
    End Function


End Class
