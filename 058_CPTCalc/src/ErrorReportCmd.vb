' Runs as a Revit external command that opens ErrorReport. It first requires
' LockClass.WELSAVIOLockClass.CheckDog to pass, then logs the action. It stores the document,
' command data and UI application in shared fields, and only after that shows the form without
' blocking. Execute returns as soon as the form is shown.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)>
Public Class ErrorReportCmd
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        If LockClass.WELSAVIOLockClass.CheckDog() = False Then
            Return Autodesk.Revit.UI.Result.Failed
        End If

        FuncIxreVik.LogTextClass.WriteLogText("图纸构件错误率报告生成")


        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        ' These fields must be set before Show, because ErrorReport_Load reads m_doc.
        m_doc = commandData.Application.ActiveUIDocument.Document
        m_commandData = commandData
        m_uiApp = commandData.Application


        Dim p As ErrorReport = New ErrorReport
        p.Show()

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function
End Class
