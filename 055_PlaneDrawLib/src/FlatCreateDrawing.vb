' Revit command that opens the CreateSheet form after making sure title block types exist. It
' collects FamilySymbol elements in the title block category. When none are found, it loads four
' families through CreateDetailElement.GetFamily. Then it shows the form modelessly over the
' process main window unless IsFromOpen returns True.
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports FuncIxreVik
Imports RevitLibIxreVik
Imports System.Collections.Generic

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class FlatCreateDrawing
    Implements IExternalCommand


    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim frm As New CreateSheet


        Dim mwHanle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        frm.uidoc = commandData.Application.ActiveUIDocument
        frm.doc = doc
        ' OfClass(FamilySymbol) with OST_TitleBlocks keeps only title block types, not placed
        ' title block instances.
        Dim pbList As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_TitleBlocks).ToElements().ToList()


        ' Families are loaded only when the project has no title block type at all. If even one
        ' type is present, none of the four is loaded.
        If pbList.Count = 0 Then

            ' All four loads share one transaction. A failure in any load rolls back those already
            ' done, and the exception is shown; the sheet window still opens.
            Dim ts As New Transaction(doc, "EvenThing")
            Try
                ts.Start()
                CreateDetailElement.GetFamily(doc, "A0 公制")
                CreateDetailElement.GetFamily(doc, "A1 公制")
                CreateDetailElement.GetFamily(doc, "A2 公制")
                CreateDetailElement.GetFamily(doc, "A3 公制")

                ts.Commit()
            Catch ex As Exception
                ts.RollBack()
                MsgBox(ex.Message)
            End Try

        End If


        ' The form opens even after a failed load; the message box only reports the error.
        If (IsFromOpen(frm)) = False Then


            frm.Show(control.FromHandle(mwHanle))
        End If


        Return Result.Succeeded
    End Function

End Class
