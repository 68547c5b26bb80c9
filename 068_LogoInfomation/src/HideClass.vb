' Revit external event handler: with flag 0 it hides or unhides eleIdList in the active view
' within one transaction; with flag 1 it calls Init on frm with the active document.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Public Class HideClass
    Implements IExternalEventHandler

    Public eleIdList As New List(Of ElementId)

    Public IsShow As Boolean = False
    Public flag As Integer = 0
    Public frm As ElemetHideFrm = Nothing

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc As Document = app.ActiveUIDocument.Document

        If flag = 0 Then
            Dim trans As New Transaction(doc, "eventhing")

            Try
                trans.Start()

                If IsShow Then
                    doc.ActiveView.UnhideElements(eleIdList)
                Else
                    doc.ActiveView.HideElements(eleIdList)
                End If

                trans.Commit()
            Catch ex As Exception
                ' Any exception rolls the change back, so the view keeps its previous visibility
                ' and the exception is not rethrown.
                trans.RollBack()
            End Try
        End If

        If flag = 1 Then
            frm.Init(doc)
        End If

    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "HideClass"
    End Function
End Class
