' Revit external command that draws level dimension tags in the active elevation or section view.
' It gathers the levels visible in that view and requires at least two. It builds a transform from
' the view's axes and passes the levels, the crop box corners, a dimension type and an unstarted
' transaction to CreateStairsFrm.DrawLevelTag, which creates the tags. Errors from that call
' appear in a message box rather than failing the command.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports PlaneDrawLib.CreateStairsFrm
Imports RevitDevHelper
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class LevelDimensionClass
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ExterEventHandler.Register()
        Dim doc As Document = commandData.Application.ActiveUIDocument.Document
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument
        If TypeOf uiDoc.ActiveView IsNot ViewSection Then
            MsgBox("请选择立面视图使用此功能！", vbInformation, "提示")
            Return Result.Succeeded
        End If
        ' DimensionTypeSet is reached through the Imports of CreateStairsFrm and supplies the
        ' dimension type for the tags.
        Dim dimType As DimensionType = DimensionTypeSet(doc)
        ' Crop box Max and Min give the upper and lower bounds of the view region for placing
        ' tags.
        Dim topBoxPoint As XYZ = uiDoc.ActiveView.CropBox.Max
        Dim buttomBoxpoint As XYZ = uiDoc.ActiveView.CropBox.Min
        Dim levelElements = (New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Levels).WhereElementIsNotElementType.ToElements).ToList
        ' A level with no bounding box in the active view is not shown there, so it is dropped.
        Dim listlevel = levelElements.Select(Function(x) CType(x, Level)).Where(Function(x) x.BoundingBox(uiDoc.ActiveView) IsNot Nothing).ToList
        ' A height dimension needs at least two levels, so one level or none stops the command.
        If listlevel Is Nothing OrElse listlevel.Count < 2 Then
            MsgBox("未找到层高！", vbInformation, "提示")
            Return Result.Succeeded
        End If
        Dim ts As New Transaction(doc)

        Dim ids As New List(Of ElementId)
        '设置视图方向
        Dim mt As Transform = Transform.Identity
        mt.Origin = uiDoc.ActiveView.Origin
        mt.BasisX = uiDoc.ActiveView.RightDirection
        mt.BasisY = uiDoc.ActiveView.ViewDirection.Negate
        mt.BasisZ = uiDoc.ActiveView.UpDirection

        ' The Using block disposes the transaction even when DrawLevelTag throws.
        Using ts
            Try
                ids = CreateStairsFrm.DrawLevelTag(doc, listlevel, topBoxPoint, buttomBoxpoint, uiDoc.ActiveView, dimType, mt, ts)
            Catch ex As Exception
                MsgBox(ex.Message & ex.StackTrace, vbInformation, "提示")
            End Try
        End Using
        Return Result.Succeeded
    End Function

End Class
