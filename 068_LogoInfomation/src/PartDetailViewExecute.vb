' External command that makes part detail views from picked elements. When the active view isn't a
' plan, it asks for a floor first and stops quietly if the view still isn't a plan. Each round
' opens one transaction, lets the user pick, builds one part detail through CreateViewBLL and
' commits. It then starts another round until the pick is cancelled.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Func
Imports RevitDevHelper
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class PartDetailViewExecute
    Implements IExternalCommand

    Private doc As Document
    Private uiDoc As UIDocument

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ExterEventHandler.Register()
        RevitData.Revit.InitData(commandData)
        doc = commandData.Application.ActiveUIDocument.Document
        uiDoc = commandData.Application.ActiveUIDocument
        If TryCast(doc.ActiveView, ViewPlan) Is Nothing Then
            Dim form = New SelectFloorForm()
            form.init(commandData.Application)
            form.ShowDialog()
            If TryCast(doc.ActiveView, ViewPlan) Is Nothing Then
                Return Result.Succeeded
            End If

            CreatePartDetailViewByPick()
        Else
            CreatePartDetailViewByPick()
        End If

        Return Result.Succeeded
    End Function

    Private Sub CreatePartDetailViewByPick()
        Try
            Using tran = New Transaction(doc)
                tran.Start("create part detail view")
                ' No DetailViewSetting is passed, since CreatePartDetailView sets its own scale,
                ' detail level and display style.
                Dim createVewHelper = New CreateViewBLL(doc, Nothing)
                Dim pickRefList = uiDoc.Selection.PickObjects(ObjectType.Element, "选择需要生成大样图的构件")
                If pickRefList IsNot Nothing AndAlso pickRefList.Count > 0 Then
                    Dim eleList = New List(Of Element)()
                    For Each r In pickRefList
                        Dim ele = doc.GetElement(r)
                        ' Null or invalid elements are dropped before the part detail is built.
                        If ele IsNot Nothing AndAlso ele.IsValidObject Then
                            eleList.Add(ele)
                        End If
                    Next

                    If eleList.Count > 0 Then
                        createVewHelper.CreatePartDetailView(eleList)
                    End If
                End If

                tran.Commit()
            End Using
        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
            Return
        Catch ex As Exception
            TaskDialog.Show("PartDetailView", ex.Message)
            Return
        End Try

        CreatePartDetailViewByPick()
    End Sub
End Class
