' Revit command that opens the calculation rules form modally after project initialisation. It
' hands the form the rule parameter data held by the initialised project document manager. The
' class also has a database login helper and a helper that finds an open form by name and raises
' it.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports PeltaTia
Imports System.Windows.Forms
Imports SqlDB

''' <summary>
''' 设置计算规则
''' </summary>
''' <remarks></remarks>
<Transaction(TransactionMode.Manual),
 Journaling(JournalingMode.UsingCommandData),
 Regeneration(RegenerationOption.Manual)>
Public Class SetCalcRule
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        m_doc = commandData.Application.ActiveUIDocument.Document

        If Not CommInit.InitIncludeFuncAndProperty(commandData, New ElteNex.Init()) Then
            Return Result.Succeeded
        End If

        Dim frmOpne As New ElteNex.CompuationRulesFrm
        ' The form gets the manager's CalcuRulesParametersData object directly rather than a copy
        ' made here.
        frmOpne.CompRulseModelSet = CommInit.ProjectDocment3DManager.CalcuRulesParametersData
        ' ShowDialog blocks until the form closes, so Execute returns only after the user finishes
        ' with the rules.
        frmOpne.ShowDialog()
        Return Result.Succeeded
    End Function
    ''' <summary>
    ''' Logs a new DbClass into the SDF file at the given database's DataSourcePath.
    ''' </summary>
    Private Function GetDB(ByVal projerDb As RaldaZa.Az3D.Base.SdfDB) As DbClass
        Dim dbAddress As String = projerDb.DataSourcePath
        Dim m_db As New DbClass
        m_db.DbLogin(dbAddress, "sdf")
        Return m_db
    End Function

    ''' <summary>
    ''' Matches open forms by Name, not by instance. The first match is made TopMost and the method
    ''' returns True. It returns False when no open form has that name.
    ''' </summary>
    Private Function IsFromOpen(ByVal ofrm As Form) As Boolean
        For Each f As Form In System.Windows.Forms.Application.OpenForms
            If f.Name = ofrm.Name Then
                f.TopMost = True
                Return True

            End If
        Next
        Return False
    End Function

End Class
