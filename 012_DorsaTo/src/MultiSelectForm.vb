Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

''' <summary>
''' 多选方量 (written from its caller, MultiSelectExecute): the user box-selects elements in the model, and the window
''' lists them by category, with how many there are and the volume of their bodies in cubic metres, and the total.
''' The pick runs in the Revit API context through RevitDevHelper.ExterEventHandler, which the command registers.
''' </summary>
Public Class MultiSelectForm
    Private doc As Document
    ''' <summary>Cubic feet (the model's unit) in a cubic metre.</summary>
    Private Const CubicFeetPerCubicMetre As Double = 35.314666721488592

    Public Sub New(ByVal doc As Document)
        InitializeComponent()
        Me.doc = doc
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        RevitDevHelper.ExterEventHandler.Raise(AddressOf PickElements)
    End Sub

    ''' <summary>
    ''' Lets the user pick the elements and fills the list; a cancelled pick leaves the list as it was.
    ''' </summary>
    Private Sub PickElements(ByVal app As UIApplication)
        Dim refs As IList(Of Reference)
        Try
            refs = app.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, Nothing, "请框选要统计方量的构件")
        Catch ex As Exception
            Exit Sub
        End Try
        Dim elems = refs.Select(Function(r) doc.GetElement(r)).Where(Function(el) el IsNot Nothing AndAlso el.Category IsNot Nothing).ToList()
        dgvResult.Rows.Clear()
        Dim totalCount As Integer = 0
        Dim totalVolume As Double = 0
        For Each group In elems.GroupBy(Function(el) el.Category.Name).OrderBy(Function(g) g.Key)
            Dim volume As Double = group.Sum(Function(el) BodyVolume(el)) / CubicFeetPerCubicMetre
            dgvResult.Rows.Add(group.Key, group.Count(), Math.Round(volume, 3))
            totalCount += group.Count()
            totalVolume += volume
        Next
        dgvResult.Rows.Add("合计", totalCount, Math.Round(totalVolume, 3))
    End Sub

    ''' <summary>The volume of the element's solids, in cubic feet.</summary>
    Private Shared Function BodyVolume(ByVal elem As Element) As Double
        Dim geo = elem.Geometry(New Options())
        If geo Is Nothing Then Return 0
        Dim volume As Double = 0
        For Each g As GeometryObject In geo
            Dim solid = TryCast(g, Solid)
            If solid IsNot Nothing Then volume += solid.Volume
        Next
        Return volume
    End Function

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
