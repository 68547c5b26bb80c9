' Sets one property to one value on a batch of Revit elements when Revit runs this external event
' handler, all within a single transaction, with the shared fields carrying the request.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class ExecuteEventPropertyUpdate
    Implements IExternalEventHandler
    Public Shared CurrentElem As Autodesk.Revit.DB.Element
    ''' <summary>
    ''' Set this, ProName and ProValue before raising the external event; Execute reads them only
    ''' when Revit runs the handler.
    ''' </summary>
    Public Shared ElemList As New List(Of Element)
    Public Shared ProName As String = ""
    Public Shared ProValue As String = ""
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc As Document = app.ActiveUIDocument.Document
        Dim uidoc As UIDocument = app.ActiveUIDocument
        ' One transaction covers the whole list, so an exception on any element rolls back the
        ' changes already made to earlier ones and reports the message instead.
        Using trans As New Transaction(doc)
            trans.Start("属性批量修改")
            Try
                For Each elem As Element In ElemList
                    AZCommInit.CommInit.PropertyOperate.SetPropertyValue(elem, ProName, ProValue)
                Next
                trans.Commit()
            Catch ex As Exception
                trans.RollBack()
                TaskDialog.Show("属性批量修改", ex.Message)
            End Try
        End Using
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        ' Same label as the transaction name and the error dialog title.
        Return "属性批量修改"
    End Function


End Class
