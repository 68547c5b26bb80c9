' Lets the user pick elements repeatedly and hides those that can be hidden in the active view,
' using one transaction per round. After each commit the routine calls itself again, so picking
' continues until the user cancels.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class HideElementsExecute
    Implements IExternalCommand

    Private doc As Document
    Private uiDoc As UIDocument

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        doc = commandData.Application.ActiveUIDocument.Document
        uiDoc = commandData.Application.ActiveUIDocument
        HidePickedObjects()
        Return Result.[Succeeded]
    End Function

    Private Sub HidePickedObjects()
        Try
            ' Cancelling the pick throws OperationCanceledException out of the Using block, which
            ' disposes the uncommitted transaction and ends the loop.
            Using tran = New Transaction(doc)
                tran.Start("hide elements")
                Dim pickRefList = uiDoc.Selection.PickObjects(ObjectType.Element, "选择需要隐藏的构件")
                If pickRefList IsNot Nothing AndAlso pickRefList.Count > 0 Then
                    Dim eleIds = New List(Of ElementId)()
                    For Each r In pickRefList
                        Dim ele = doc.GetElement(r)
                        ' Elements that cannot be hidden are dropped without notice; if none
                        ' remain, the round still commits with no change.
                        If ele.CanBeHidden(doc.ActiveView) Then
                            eleIds.Add(r.ElementId)
                        End If
                    Next

                    If eleIds.Count > 0 Then
                        uiDoc.ActiveView.HideElements(eleIds)
                    End If
                End If

                tran.Commit()
            End Using
        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
            Return
        End Try

        HidePickedObjects()
    End Sub
End Class
