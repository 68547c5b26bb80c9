' Starts a room tool. Once Decorate.Init accepts the current application and document, the command
' opens a non-blocking AutoRoomForm and returns at once. The nested UnZs record and the two public
' lists give a shape for rooms with missing data and for elements of the wrong type.
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.ApplicationServices


Imports RevitLibIxreVik

''' <summary>
''' With manual transactions Revit opens none for this command, so any model change must run inside
''' a Transaction of its own, made by the form.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class RoomAuto
    Implements Autodesk.Revit.UI.IExternalCommand
    Dim m_revit As Autodesk.Revit.UI.ExternalCommandData = Nothing
    Dim m_uiapp As Autodesk.Revit.UI.UIApplication
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Autodesk.Revit.DB.Document
    Dim m_textNoteTypes As New System.Collections.Generic.List(Of Autodesk.Revit.DB.TextNoteType)
    ''' <summary>
    ''' 房间不完整的
    ''' </summary>
    ''' <remarks></remarks>
    Public imperfectRooms As New List(Of UnZs)
    ''' <summary>
    ''' 类型不正确
    ''' </summary>
    ''' <remarks></remarks>
    Public unType As New List(Of Autodesk.Revit.DB.Element)
    ''' <summary>
    ''' 房间内装修
    ''' </summary>
    ''' <remarks></remarks>
    Public Class UnZs
        ''' <summary>
        ''' 房间名称
        ''' </summary>
        ''' <remarks></remarks>
        Public RoomName As String = ""
        ''' <summary>
        ''' 房间id
        ''' </summary>
        ''' <remarks></remarks>
        Public Id As Autodesk.Revit.DB.ElementId = Nothing
        ''' <summary>
        ''' 标高
        ''' </summary>
        ''' <remarks></remarks>
        Public level As Autodesk.Revit.DB.Level = Nothing
        ''' <summary>
        ''' 五面装修
        ''' </summary>
        ''' <remarks></remarks>
        Public ZsName As New List(Of String)
        ''' <summary>
        ''' 缺少属性
        ''' </summary>
        ''' <remarks></remarks>
        Public Reason As New List(Of String)
    End Class
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, _
    ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) _
    As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' When Init rejects the context, the form is not opened and Succeeded is still returned,
        ' so Revit shows no error.
        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.roomClassid) Then
            Return Result.Succeeded
        End If
        Dim form As New AutoRoomForm
        ' The form gets the document that Decorate stored during Init rather than the one in
        ' commandData, so Init must run first.
        form.Init(Decorate.m_activeDoc)
        ' Show is modeless. Passing Revit's main window as the owner keeps the form above Revit
        ' while Execute returns immediately.
        form.Show(Control.FromHandle(Process.GetCurrentProcess().MainWindowHandle))
        Return Result.Succeeded
    End Function

End Class
