' Revit external command that runs the shared project initialisation and then reports the login
' state as its result. When initialisation returns False the command still returns Succeeded. Past
' initialisation, Succeeded means AllLoginClass.IsLogin() reported True and Failed means it
' reported False.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB

Imports AZCommInit
Imports LockClass
Imports RaldaZa.NetExtension.Interface
''' <summary>
''' 授权管理
''' 2016-11-01
''' </summary>
<Transaction(TransactionMode.Manual),
 Journaling(JournalingMode.UsingCommandData),
 Regeneration(RegenerationOption.Manual)>
Public Class Accredit
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        '判断是否初始化,如果没有初始化,则执行一些初始化任务
        Dim ProjectPath As String = ""
        Dim ProjectProperty As String = ""
        Dim ProjecSDDB As ISqlDB = Nothing
        Dim ProjecProrertyDB As ISqlDB = Nothing
        If Not CommInit.InitIncludeFuncAndProperty(commandData, ProjectPath, ProjectProperty, ProjecSDDB, ProjecProrertyDB) Then
            Return Result.Succeeded
        End If
        If AllLoginClass.IsLogin() Then
            Return Result.Succeeded
        End If
        ' Reached only when initialisation passed and no login was found, so Revit records the
        ' command as failed.
        Return Result.Failed
    End Function

End Class
