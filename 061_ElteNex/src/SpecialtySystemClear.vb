' Revit command that, after shared setup succeeds, creates an ExecuteEventClearSystemLoop, calls
' its Execute with the UIApplication, and opens SpecialtySystemClearFrm with that object. The form
' also gets the electrical, plumbing and HVAC system managers from
' CommInit.ProjectDocment3DManager. A shared handler is attached to the application's
' DocumentChanged event, removed first so that repeated runs keep a single subscription. Execute
' returns as soon as the form is shown, and the form stays open above other windows.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports PeltaTia

''' <summary>
''' Manual transaction mode means Revit opens no transaction around Execute, so any model edit must
''' start its own.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class SpecialtySystemClear
    Implements IExternalCommand
    Private application As Autodesk.Revit.ApplicationServices.Application
    Private document As Document
    Private eveClearElec As ExecuteEventClearSystemLoop
    '声明外部事件
    Private exEvent As ExternalEvent
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' Despite its name, uidoc holds the UIApplication; the UIDocument comes from its
        ' ActiveUIDocument.
        Dim uidoc = commandData.Application
        application = uidoc.Application
        Dim activeDoc As UIDocument = uidoc.ActiveUIDocument
        document = activeDoc.Document

        m_app = commandData.Application.Application
        m_doc = commandData.Application.ActiveUIDocument.Document

        RemoveHandler m_app.DocumentChanged, AddressOf DocumentChangedFun
        AddHandler m_app.DocumentChanged, AddressOf DocumentChangedFun

        ' When setup returns False, the command still ends as Succeeded but creates no event
        ' object and shows no form.
        If CommInit.InitIncludeFuncAndProperty(commandData, , m_SysPath, g_db, g_SysDb) = False Then
            Return Result.Succeeded
        End If

        eveClearElec = New ExecuteEventClearSystemLoop
        eveClearElec.Execute(uidoc)

        Dim frmEditNavSystem As New SpecialtySystemClearFrm(eveClearElec)

        frmEditNavSystem.ElecSystemManager = CommInit.ProjectDocment3DManager.ElecSystemManager
        frmEditNavSystem.PlumbingSystemManager = CommInit.ProjectDocment3DManager.PlumSystemManager
        frmEditNavSystem.HvacSystemManager = CommInit.ProjectDocment3DManager.HvacSystemManager

        frmEditNavSystem.Show()
        frmEditNavSystem.TopMost = True
        Return Result.Succeeded
    End Function

    Private Shared Sub DocumentChangedFun(ByVal sender As Object, ByVal e As Autodesk.Revit.DB.Events.DocumentChangedEventArgs)
        Dim doc As Document = e.GetDocument()
        If e.GetAddedElementIds().Count <> 0 Then
        End If
    End Sub

End Class
