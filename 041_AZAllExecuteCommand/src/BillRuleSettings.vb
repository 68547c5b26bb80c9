' Opens the bill rule dialog, filled with the names of shared parameters on element types that
' pass the "为分栋专用" check. Worksharing is checked first, then initialisation. Then the document's
' element types are scanned, the matching names are joined into one capped string, and a modeless
' dialog receives that string and a database connection built by GetDB.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports PeltaTia
Imports RevitLibIxreVik
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.Az3D.Base

''' <summary>
''' 清单规则设置
''' </summary>
''' <remarks></remarks>
<Transaction(TransactionMode.Manual),
 Journaling(JournalingMode.UsingCommandData),
 Regeneration(RegenerationOption.Manual)>
Public Class BillRuleSettings
    Implements IExternalCommand
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_doc = commandData.Application.ActiveUIDocument.Document
        ' Workshared documents are refused with a message before initialisation, and Revit shows
        ' the message because the result is Failed.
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
        ' ElementIsElementTypeFilter(True) inverts the filter, so the collector returns elements
        ' that are not element types.
        Dim elems As IList(Of Element) = New FilteredElementCollector(activeDoc).WherePasses(ft).ToElements
        Dim NameList = New HashSet(Of String)

        For Each ele In elems
            Dim enumerator As ParameterSet = ele.Parameters
            Dim pr As Parameter
            For Each pr In ele.Parameters
                ' Names go into a HashSet, so a parameter that appears on many elements is listed
                ' once.
                If pr.IsShared AndAlso RevitVersionClass.IsParameterType(pr, "为分栋专用") Then
                    NameList.Add(pr.Definition.Name)
                End If
            Next
        Next
        For Each InputKeyName In NameList
            ' Each name gets a leading carriage return, so names A and B give vbCr & "A" & vbCr &
            ' "B", with a separator at the start.
            KeyName = KeyName & vbCr & InputKeyName
        Next

        Try
            If KeyName.Length > 2000 Then

                ' For a 2500-character string, Remove(1999, 500) drops indices 1999 to 2498, which
                ' keeps the first 1999 characters plus the final one, 2000 in all.
                KeyName = KeyName.Remove(1999, KeyName.Length - 2000)
            End If
        Catch ex As Exception

        End Try
        Dim Dlg As New CommonLib.ApplyBillRuleFrm
        Dlg.allTextProperty = KeyName
        Dlg.IsAz = True
        ' The connection is built even when the dialog is not shown below.
        Dlg.g_db = GetDB(CommInit.GetProjetDB())
        If CommonClass.IsFromOpen(Dlg) = False Then

            Call Dlg.Show(New WindowsHandler)
        End If
        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' Logs a new DbClass into the project database file, using its DataSourcePath and the "sdf"
    ''' type string.
    ''' </summary>
    Private Function GetDB(ByVal projerDb As SdfDB) As SqlDB.DbClass
        Dim dbAddress As String = projerDb.DataSourcePath
        Dim m_db As New SqlDB.DbClass
        m_db.DbLogin(dbAddress, "sdf")
        Return m_db
    End Function


End Class
