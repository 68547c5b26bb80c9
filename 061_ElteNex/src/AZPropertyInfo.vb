' Runs a Revit command that shows property information for everything currently selected. It
' initializes the shared environment and returns Failed if that fails. It then reads the selection
' through the PeltaTia helper and opens PropertyFrm modelessly with the UI application, the full
' selection and the shared base property set. When nothing is selected it returns Failed without
' showing any message.
Imports System.Runtime.Serialization.Formatters
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Newtonsoft.Json
Imports System.Windows.Forms
Imports NPOI.XWPF.UserModel
Imports NPOI.OpenXmlFormats.Wordprocessing
Imports NPOI.Util
Imports System.Linq


<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData), TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual)>
Public Class AZPropertyInfo
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim uidoc As UIApplication = commandData.Application
        Dim doc As Autodesk.Revit.DB.Document = commandData.Application.ActiveUIDocument.Document
        '初始化环境 
        Dim showStr As String = ""
        If AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, showStr, m_SysPath, g_db, g_SysDb) = False Then
            Return Result.Failed
        End If
        Dim selElem As Element = Nothing
        Dim selElems As New List(Of Element)
        Try
            ' A selection error is swallowed and leaves the list empty, so it is handled the same
            ' way as an empty selection.
            selElems = PeltaTia.RevitCommonClass.GetSelectElems(commandData.Application.ActiveUIDocument)

        Catch ex As Exception
        End Try
        If (selElems.Count = 0) Then
            Return Result.Failed
        End If


        ' The whole selection list is passed, not just the first element.
        Dim pFrm As New PropertyFrm(uidoc, selElems, AZCommInit.CommInit.BaseProperty)
        pFrm.Show()

        Return Result.Succeeded
    End Function


End Class
