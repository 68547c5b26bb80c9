' Deletes a batch of Revit elements, given as integer ids in deteElemList, when the host runs the
' external event bound to this handler. All deletions happen in one transaction. Callers fill the
' list before raising the event and can read IsExe to see whether the last run committed.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class DeletEelemtGraphic
	Implements IExternalEventHandler
       Public IsExe As Boolean = True
       Public deteElemList As New List(Of Integer)
       Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
		Dim doc As Document = app.ActiveUIDocument.Document
           If Me.deteElemList.Count = 0 Then Exit Sub
           ' IsExe is cleared before any work and set back only after a successful commit, so it
           ' stays False if Delete or Commit fails.
           Me.IsExe = False
           Dim Lid As New List(Of ElementId)
           Dim ids As ElementId = Nothing
           For Each nid As Integer In Me.deteElemList
               ids = New ElementId(nid)
               Lid.Add(ids)
           Next
           Dim tran As New Transaction(doc, "删除组合构件")
           tran.Start()
           doc.Delete(Lid)
           If tran.Commit = TransactionStatus.Committed Then
               Me.IsExe = True
               MsgBox("成功删除  ！", vbOKOnly, "温馨提示")
           End If
       End Sub

	Public Function GetName() As String Implements IExternalEventHandler.GetName
		Return "删除组合构件"
	End Function


End Class
