' Drawing generation command: after the lock check, it calls
' RevitLib.CreateDetailElement.GetFamily for the four names "A0 公制" to "A3 公制" inside one
' transaction. It then opens GrawingBathFrm modeless over the Revit main window for the document.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports LockClass
<Transaction(TransactionMode.Manual)> _
  <Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class GenerateDrawingClass
    Implements IExternalCommand
    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        '程序加密锁
#Region "程序加密锁"
        If WELSAVIOLockClass.GJCheckDog = False Then
            Return Result.Failed
        End If
#End Region
      Dim parentHwnd As System.IntPtr = Process.GetCurrentProcess.MainWindowHandle
      Dim GrawingBathFrm As New GrawingBathFrm
      Dim doc As Document = commandData.Application.ActiveUIDocument.Document
      Dim tran As Transaction = New Transaction(doc, "EvenThing")
      '创建构件
      Try
        ' A failure on any of the four names rolls back all of them and shows the exception
        ' message, but the form is still opened afterwards.
        tran.Start()
        RevitLib.CreateDetailElement.GetFamily(doc, "A0 公制")
        RevitLib.CreateDetailElement.GetFamily(doc, "A1 公制")
        RevitLib.CreateDetailElement.GetFamily(doc, "A2 公制")
        RevitLib.CreateDetailElement.GetFamily(doc, "A3 公制")
        tran.Commit()
      Catch ex As Exception
        tran.RollBack()
        Autodesk.Revit.UI.TaskDialog.Show("GenerateDrawing", ex.Message)
      End Try

      GrawingBathFrm.doc = doc
      ' Show returns at once, so Execute reports Succeeded while the form is still open.
      GrawingBathFrm.Show(Control.FromHandle(parentHwnd))

      Return Result.Succeeded
    End Function
  End Class
