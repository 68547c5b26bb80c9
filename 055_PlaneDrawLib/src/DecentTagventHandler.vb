Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' The handler of 偏心标注 (missing from the tree, written from its one caller, DecentrationTag.SimpleButton1_Click, and
''' from DrawNameLogoClass.ColWallTag, which picks the same grids for each column and stops short of the dimensions):
''' each column of listPole (框架柱 and 墙柱 of the active plan) is dimensioned to the grid nearest it and to the
''' nearest grid across that one, from the grid to the column's two faces along the grid's normal, in the type
''' DimensionTypeEle (柱偏心距). The 柱偏心距 dimensions that listDimen (those of the view) holds are drawn anew, as
''' CreateBuildFrm deletes them before it draws a plan again.
''' </summary>
Public Class DecentTagventHandler
    Implements IExternalEventHandler

    Public doc As Document
    Public listPole As List(Of Element)
    Public listGrids As List(Of ElementId)
    Public listDimen As List(Of ElementId)
    Public DimensionTypeEle As DimensionType

    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
        Dim view As View = doc.ActiveView
        Dim grids As List(Of Grid) = listGrids.Select(Function(id) TryCast(doc.GetElement(id), Grid)).Where(Function(g) g IsNot Nothing AndAlso TypeOf g.Curve Is Line).ToList()
        If grids.Count = 0 Then Return
        Dim tran As New Transaction(doc, "偏心标注")
        tran.Start()
        Try
            For Each id In listDimen
                Dim dimen = TryCast(doc.GetElement(id), Dimension)
                If dimen IsNot Nothing AndAlso DimensionTypeEle IsNot Nothing AndAlso dimen.GetTypeId() = DimensionTypeEle.Id Then doc.Delete(id)
            Next
            For Each pole In listPole
                Dim locCol As LocationPoint = TryCast(pole.Location, LocationPoint)
                If locCol Is Nothing OrElse Not TypeOf pole Is FamilyInstance Then Continue For
                Dim pc As XYZ = locCol.Point
                Dim grid1 As Grid = grids.OrderBy(Function(g) g.Curve.Distance(pc)).First()
                Dim grid2 As Grid = grids.Where(Function(g) Not RevitGeometryLib.GeometryCalculation.IsParallelLine(g.Curve, grid1.Curve)).OrderBy(Function(g) g.Curve.Distance(pc)).FirstOrDefault()
                For Each gr In {grid1, grid2}
                    If gr IsNot Nothing Then DimensionToGrid(CType(pole, FamilyInstance), pc, gr, view)
                Next
            Next
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            MsgBox(ex.Message, MsgBoxStyle.Information, "提示")
        End Try
    End Sub

    ''' <summary>
    ''' One dimension through the column's point along the grid's normal: the grid, then the column's two faces that
    ''' face along that normal (Left/Right or Front/Back, by the column's turn).
    ''' </summary>
    Private Sub DimensionToGrid(col As FamilyInstance, pc As XYZ, gr As Grid, view As View)
        Dim d As XYZ = CType(gr.Curve, Line).Direction
        Dim n As New XYZ(-d.Y, d.X, 0)
        Dim tr As Transform = col.GetTransform()
        Dim refArr As New ReferenceArray
        refArr.Append(New Reference(gr))
        Dim sides = If(Math.Abs(tr.BasisX.DotProduct(n)) >= Math.Abs(tr.BasisY.DotProduct(n)),
                       {FamilyInstanceReferenceType.Left, FamilyInstanceReferenceType.Right},
                       {FamilyInstanceReferenceType.Front, FamilyInstanceReferenceType.Back})
        For Each side In sides
            For Each r In col.GetReferences(side)
                refArr.Append(r)
            Next
        Next
        If refArr.Size < 3 Then Return
        Dim dimLine As Line = Line.CreateBound(pc - n, pc + n)
        doc.Create.NewDimension(view, dimLine, refArr, DimensionTypeEle)
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "DecentTagventHandler"
    End Function
End Class
