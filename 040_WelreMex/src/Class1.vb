' Lets the user pick elements one after another and hides each in the active view, with every hide
' in its own transaction inside one transaction group started by fun.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Public Class Class1
    Private list As List(Of Short) = New List(Of Short)()
    Protected doc As Document
    Protected uiDoc As UIDocument
    Private Function fun() As Object
        Using transaction As TransactionGroup = New TransactionGroup(doc)
            transaction.Start("ddd")
            PickSingleObject()
            transaction.Commit()
        End Using
    End Function
    Private Sub PickSingleObject()
        Try

            Using transaction As Transaction = New Transaction(doc)
                transaction.Start("ddd")

                Dim objRef = uiDoc.Selection.PickObject(ObjectType.Element)
                Dim ele = doc.GetElement(objRef)
                doc.ActiveView.HideElements(New List(Of ElementId) From {ele.Id})
                transaction.Commit()
            End Using
            ' Picking restarts by recursion after each hide, so each successful pick adds one call
            ' level; the loop ends only when an exception, such as cancelling PickObject, reaches
            ' the empty Catch.
            PickSingleObject()
        Catch ex As Exception

        End Try
    End Sub

End Class
