' Revit command that, after shared setup succeeds, creates an ExecuteEventDrawSystemLoop, calls
' its Execute with the UIApplication, and opens SpecialtySystemDrawFrm with that object and the
' three system managers from CommInit.ProjectDocment3DManager. It follows the same sequence as the
' clear command, including the single DocumentChanged subscription.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports PeltaTia


<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class SpecialtySystemDraw
    Implements IExternalCommand

    Private application As Autodesk.Revit.ApplicationServices.Application
    Private document As Document
    Private eveDrawElec As ExecuteEventDrawSystemLoop
    '声明外部事件
    Private exEvent As ExternalEvent

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim uidoc = commandData.Application
        application = uidoc.Application
        Dim activeDoc As UIDocument = uidoc.ActiveUIDocument
        document = activeDoc.Document
        m_app = commandData.Application.Application
        m_doc = commandData.Application.ActiveUIDocument.Document

        ' Remove before add keeps exactly one subscription. DocumentChangedFun is Shared, so every
        ' run produces an equal delegate and RemoveHandler drops any earlier one; without it, each
        ' run would add another.
        RemoveHandler m_app.DocumentChanged, AddressOf DocumentChangedFun
        AddHandler m_app.DocumentChanged, AddressOf DocumentChangedFun

        ' The optional second argument is left empty and g_SysDb is passed as a fifth argument,
        ' which the operation and set commands omit.
        If AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, , m_SysPath, g_db, g_SysDb) = False Then
            Return Result.Succeeded
        End If

        eveDrawElec = New ExecuteEventDrawSystemLoop
        eveDrawElec.Execute(uidoc)

        Dim frmEditNavSystem As New SpecialtySystemDrawFrm(eveDrawElec)

        frmEditNavSystem.ElecSystemManager = AZCommInit.CommInit.ProjectDocment3DManager.ElecSystemManager
        frmEditNavSystem.PlumbingSystemManager = AZCommInit.CommInit.ProjectDocment3DManager.PlumSystemManager
        frmEditNavSystem.HvacSystemManager = AZCommInit.CommInit.ProjectDocment3DManager.HvacSystemManager

        ' Show is modeless, so Execute returns Succeeded while the form stays open; TopMost then
        ' keeps it above other windows.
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
