' Command that lets the user pick columns or structural framing and draws, in the active view,
' detail arcs tracing the rebar hosted by the first picked element. Execute gathers the picked
' ids, and DrawViewRebarCurve filters rebar by host, projects each bar's centerline curves onto
' the view's right and up directions and keeps only the arcs, all in one transaction.
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RevitLibIxreVik
Imports RevitDevHelper

<Transaction(TransactionMode.Manual)>
Public Class ViewRebarCurveExecute
    Implements IExternalCommand
    Dim doc As Document
    Dim uiDoc As UIDocument
    Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        doc = commandData.Application.ActiveUIDocument.Document
        uiDoc = commandData.Application.ActiveUIDocument

        Dim listCategory As New List(Of Category)
        listCategory.Add(Category.GetCategory(doc, BuiltInCategory.OST_Columns))
        listCategory.Add(Category.GetCategory(doc, BuiltInCategory.OST_StructuralColumns))
        listCategory.Add(Category.GetCategory(doc, BuiltInCategory.OST_StructuralFraming))
        ' Only family instances in these three categories can be picked; the same categories are
        ' checked again in DrawViewRebarCurve.
        Dim PickF1 = New SelectFilter(GetType(FamilyInstance), listCategory)
        Dim Pickref As IList(Of Reference) = uiDoc.Selection.PickObjects(ObjectType.Element, PickF1, "选择构件")

        Dim ids As List(Of ElementId) = New List(Of ElementId)
        For Each reference As Reference In Pickref
            ids.Add(reference.ElementId)
        Next

        If ids.Count > 0 Then
            ' Only the first picked element is processed; any others are ignored.
            DrawViewRebarCurve(ids(0))
        Else
            MessageBox.Show("所选构件为空", "提示")
        End If

        Return Result.Succeeded

    End Function
    Private Sub DrawViewRebarCurve(hostId As ElementId)
        Dim hostf = doc.GetElement(hostId)
        If TypeOf hostf Is Autodesk.Revit.DB.FamilyInstance = True Then
            If hostf.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming OrElse hostf.Category.Id.IntegerValue = BuiltInCategory.OST_Columns OrElse hostf.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralColumns Then
                ' Keeps only rebar whose host is the picked element.
                Dim rebars = (New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.Structure.Rebar))).Where(Function(r As Autodesk.Revit.DB.Structure.Rebar) r.GetHostId = hostId)
                Using trans = New Transaction(doc)
                    trans.Start("new curve")
                    For Each rebar As Autodesk.Revit.DB.Structure.Rebar In rebars
                        Dim li As IList(Of Curve) = RevitLibIxreVik.RevitVersionClass.GetCenterlineCurves(rebar, False, False, False, Autodesk.Revit.DB.Structure.MultiplanarOption.IncludeAllMultiplanarCurves, 0)
                        ' Bars with no centerline curves are skipped.
                        If li.Count > 0 Then
                            Dim converlist = PublicBLL.ConvertCurvesToTargetView(li, doc.ActiveView.RightDirection, doc.ActiveView.UpDirection)
                            For Each cur As Curve In converlist
                                ' Only arcs become detail curves; straight segments are not drawn.
                                If TypeOf cur Is Arc Then
                                    doc.Create.NewDetailCurve(doc.ActiveView, cur)
                                End If
                            Next
                        End If
                    Next
                    ' One commit covers every bar, so an exception part way leaves no curves
                    ' behind.
                    trans.Commit()
                End Using

            End If
        End If
    End Sub
End Class
