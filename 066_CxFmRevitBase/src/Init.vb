Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik

''' <summary>
''' Readies the modelling module when the add-in starts (038 RibbonAddClass.OnStartup): the external event that
''' its windows hand model changes to (RevitCommandManager, which can only be made while the host runs add-in code),
''' and m_doc, which follows the project that the user opens or creates.
''' </summary>
Public Class Init
    Public Shared Sub Init(ByVal application As UIControlledApplication)
        RevitCommandManager.Init()
        AddHandler application.ControlledApplication.DocumentOpened, AddressOf DocumentOpened
        AddHandler application.ControlledApplication.DocumentCreated, AddressOf DocumentCreated
    End Sub

    Private Shared Sub DocumentOpened(ByVal sender As Object, ByVal e As DocumentOpenedEventArgs)
        If e.Document.FamilyManager IsNot Nothing Then Return ' a family document
        m_doc = e.Document
    End Sub

    Private Shared Sub DocumentCreated(ByVal sender As Object, ByVal e As DocumentCreatedEventArgs)
        If e.Document.FamilyManager IsNot Nothing Then Return ' a family document
        m_doc = e.Document
    End Sub
End Class
