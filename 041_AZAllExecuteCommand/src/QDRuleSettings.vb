' Opens the template dialog for list rules, filled with the names of shared parameters on non-type
' elements that pass the "为分栋专用" check. The command refuses workshared documents and runs
' initialisation. It then gathers the names into a capped string and shows the dialog modelessly
' with a connection to the project database.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports SqlDB
Imports RaldaZa.Az3D.Base
Imports PeltaTia
Imports RevitLibIxreVik

<Transaction(TransactionMode.Manual),
 Regeneration(RegenerationOption.Manual),
 Journaling(JournalingMode.UsingCommandData)>
Public Class QDRuleSettings
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_doc = commandData.Application.ActiveUIDocument.Document
        ' Workshared documents end the command as Failed, with the message shown to the user.
        If m_doc.IsWorkshared Then
            message = "当前文档属于工作集文档，不能使用此功能"
            Return Result.Failed
        End If
        ''判断是否初始化,如果没有初始化,则执行一些初始化任务
        If Not CommInit.InitIncludeFuncAndProperty(commandData, New ElteNex.Init()) Then
            Return Result.Succeeded
        End If
        Dim KeyName As String = ""

        Dim activeDoc = commandData.Application.ActiveUIDocument.Document
        '筛选对象
        Dim ft As New Autodesk.Revit.DB.ElementIsElementTypeFilter(True)
        ' The inverted type filter yields only non-type elements.
        Dim elems As IList(Of Element) = New FilteredElementCollector(activeDoc).WherePasses(ft).ToElements
        Dim NameList = New HashSet(Of String)

        For Each ele In elems
            Dim enumerator As ParameterSet = ele.Parameters
            Dim pr As Parameter
            For Each pr In ele.Parameters
                ' Only shared parameters count, and the HashSet removes repeated names.
                If pr.IsShared AndAlso RevitVersionClass.IsParameterType(pr, "为分栋专用") Then
                    NameList.Add(pr.Definition.Name)
                End If
            Next
        Next
        For Each InputKeyName In NameList
            KeyName = KeyName & vbCr & InputKeyName
        Next

        Try
            If KeyName.Length > 2000 Then

                ' For lengths over 2000, this keeps the first 1999 characters and the final
                ' character, so the text is exactly 2000 long.
                KeyName = KeyName.Remove(1999, KeyName.Length - 2000)
            End If
        Catch ex As Exception

        End Try
        Dim Dlg As New CommonLib.ZdytemplateFrm
        Dlg.allTextProperty = KeyName
        Dlg.IsAz = True
        If CommonClass.IsFromOpen(Dlg) = False Then
            ' Here the database connection is opened only when the dialog will actually be shown.
            Dlg.g_db = GetDB(CommInit.GetProjetDB())
            Call Dlg.Show(New WindowsHandler)
        End If
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Creates a DbClass and logs it into the file at the project database's DataSourcePath with
    ''' type "sdf".
    ''' </summary>
    Private Function GetDB(ByVal projerDb As SdfDB) As DbClass
        Dim dbAddress As String = projerDb.DataSourcePath
        Dim m_db As New DbClass
        m_db.DbLogin(dbAddress, "sdf")
        Return m_db
    End Function


End Class
