' Binds ten shared instance parameters in group "3D_Modeling" to the rebar, fabric area and fabric
' reinforcement categories. It then runs the marking form in a loop. The category binding is built
' in one transaction, and each parameter is bound in its own transaction. Any failure rolls back
' the open transaction and skips the remaining parameters, but the form still opens. The loop
' keeps calling OperationElement until the form sets isClose.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit
Imports PeltaTia
Imports RevitLibIxreVik

''' <summary>
''' redar的设置
''' </summary>
<Transaction(TransactionMode.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
<Regeneration(RegenerationOption.Manual)>
Public Class RabarPropertySetting
    Implements IExternalCommand

    Private m_application As Application
    Private m_document As Document

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim ts As New Transaction(doc, "设置标记")
        Dim us As UIApplication = commandData.Application
        Try
            ' Creating the category set and binding needs no document change, but the transaction
            ' is committed before the definition group is fetched.
            ts.Start()
            Dim app As Application = commandData.Application.Application
            ' OpenSharedParameterFile returns Nothing when no shared parameter file is set; the
            ' access to Groups below then throws, and the outer Catch handles it.
            Dim defFile As DefinitionFile = app.OpenSharedParameterFile()
            Dim catSet As CategorySet = app.Create.NewCategorySet()
            catSet.Insert(commandData.Application.ActiveUIDocument.Document.Settings.Categories(Autodesk.Revit.DB.BuiltInCategory.OST_Rebar))
            catSet.Insert(commandData.Application.ActiveUIDocument.Document.Settings.Categories(Autodesk.Revit.DB.BuiltInCategory.OST_FabricAreas))
            catSet.Insert(commandData.Application.ActiveUIDocument.Document.Settings.Categories(Autodesk.Revit.DB.BuiltInCategory.OST_FabricReinforcement))
            Dim instBinding As InstanceBinding = app.Create.NewInstanceBinding(catSet)
            ts.Commit()
            Dim group_SD As DefinitionGroup = Nothing
            ' The group is reused if it already exists and created otherwise, so running the
            ' command again does not duplicate it.
            If Not defFile.Groups("3D_Modeling") Is Nothing Then
                group_SD = defFile.Groups.Item("3D_Modeling")
            Else
                group_SD = defFile.Groups.Create("3D_Modeling")
            End If
            Dim groupDefinitionsStr() As String = {"绘制方式", "楼层开放", "地下标记", "基点标记", "楼板标记", "基坑", "残疾坡道", "初绘状态", "外部分栋", "设置分栋"}
            For Each groupDefinitionStr As String In groupDefinitionsStr
                ' Each definition starts its own transaction, so earlier bindings stay committed
                ' if a later one fails.
                ts.Start()
                Dim defOpts As ExternalDefinitionCreationOptions = RevitVersionClass.ExternalDefinitionCreationOptions(groupDefinitionStr)
                Dim paraDefinition As Definition = Nothing
                Try
                    paraDefinition = group_SD.Definitions.Create(defOpts)
                Catch ex As Exception
                    ' If Create throws, for example when the name already exists in the group, the
                    ' existing definition with that name is fetched instead.
                    paraDefinition = group_SD.Definitions.Item(defOpts.Name)
                End Try
                Dim bindMap As BindingMap = commandData.Application.ActiveUIDocument.Document.ParameterBindings
                ' Binds the definition as an instance parameter under the construction group.
                bindMap.Insert(paraDefinition, instBinding, BuiltInParameterGroup.PG_CONSTRUCTION)
                ts.Commit()
            Next
        Catch ex As Exception
            ' The rollback runs only when a transaction is still open; a failure after Commit
            ' leaves nothing to undo.
            If ts.GetStatus() = TransactionStatus.Started Then
                ts.RollBack()
            End If
        End Try

        '设置标记
        Dim frm As New AZCommTools.RaberPropertySettingForm(us)
        If CommonClass.IsFromOpen(frm) = False Then
            frm.Show(New WindowsHandler())
        End If
        frm.BringToFront()
        ' isClose is reset before the loop so the loop runs until the form sets it True again.
        frm.isClose = False
        While True
            If frm.isClose = True Then
                Exit While
            End If
            Try

                ' Runs on Revit's thread in a tight loop, so Execute does not return until the
                ' form closes. Exceptions from each pass are discarded so that the loop continues.
                frm.OperationElement()
            Catch ex As Exception

            End Try
        End While

        Return Result.Succeeded
    End Function


End Class
