' Revit external command that places a drawing title at a user-picked point on a plan view, using
' the active view's name as the text. It looks up the title annotation type by name, then
' activates it and delegates placement to DrawNameLogoClass.CreateDrawingTitle in one manual
' transaction.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class CreateDrawingTitleExecute
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result _
   Implements IExternalCommand.Execute


        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim doc As Document = uiDoc.Document

        ' Titles are placed only on plan views. Any other view ends the command as Failed.
        If TypeOf doc.ActiveView IsNot ViewPlan Then
            MessageBox.Show("当前视图无法添加图纸名称，请先切换到相应图纸视图", "提示")
            Return Result.Failed
        End If
        '设置图名标记
        Dim lev = (New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_GenericAnnotation).OfClass(GetType(FamilySymbol)).FirstOrDefault(Function(f As Element) f.Name.Equals("图名标记")))
        If lev Is Nothing Then Return Result.Failed
        Dim symttele_zuo As FamilySymbol = lev

        Try
            ' Cancelling the pick raises an exception, which the Catch turns into Failed.
            Dim pickedPoint As XYZ = uiDoc.Selection.PickPoint("选取点位，放置图纸名称")
            If pickedPoint IsNot Nothing Then
                Using ts As New Transaction(doc)
                    ts.Start("放置图纸名称")
                    ' Activation modifies the document, so it must run inside the open transaction
                    ' and before the symbol is placed.
                    If symttele_zuo.IsActive = False Then symttele_zuo.Activate()
                    DrawNameLogoClass.CreateDrawingTitle(doc, doc.ActiveView, symttele_zuo, pickedPoint, doc.ActiveView.Name, False)
                    ts.Commit()
                End Using
            End If

        Catch ex As Exception
            Return Result.Failed
        End Try

        Return Result.Succeeded
    End Function


End Class
