Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

''' <summary>
''' 绘制立管 (AZDrawStandPipe) for ducts: the user chooses the bottom and top levels with their offsets (mm) and presses
''' 绘制; the window raises ExecuteEventDrawDuct, which runs OperationElement: the user picks a duct and then a point,
''' and a riser of that duct's type, system and size is drawn at the point from the bottom to the top.
''' </summary>
Public Class DrawForm
    Private doc As Document
    Private uiDoc As UIDocument
    Private eveDrawDuct As ExecuteEventDrawDuct
    Private _exEvent As ExternalEvent
    Private levels As New List(Of Level)

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal revit As UIApplication)
        ' This call is required by the designer.
        InitializeComponent()
        uiDoc = revit.ActiveUIDocument
        doc = uiDoc.Document
        eveDrawDuct = New ExecuteEventDrawDuct
        ' ExternalEvent.Create must run inside a Revit API context, so this constructor has to be called from a command.
        _exEvent = ExternalEvent.Create(eveDrawDuct)
        eveDrawDuct.CurrentFrm = Me
    End Sub

    Private Sub DrawForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        levels = New FilteredElementCollector(doc).OfClass(GetType(Level)).Cast(Of Level)().OrderBy(Function(l) l.Elevation).ToList()
        For Each l In levels
            cmbBoxBottom.Items.Add(l.Name)
            cmbBoxTop.Items.Add(l.Name)
        Next
        If levels.Count > 0 Then
            cmbBoxBottom.SelectedIndex = 0
            cmbBoxTop.SelectedIndex = Math.Min(1, levels.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' The elevation (feet) of the level chosen in the box, raised by the offset (mm) typed beside it.
    ''' </summary>
    Private Function Elevation(box As ComboBox, offset As TextBox) As Double
        Return levels(box.SelectedIndex).Elevation + Integer.Parse(offset.Text) / 304.8
    End Function

    Private Sub btnDraw_Click(sender As Object, e As EventArgs) Handles btnDraw.Click
        If cmbBoxBottom.SelectedIndex < 0 OrElse cmbBoxTop.SelectedIndex < 0 Then Return
        If Elevation(cmbBoxTop, txtTop) <= Elevation(cmbBoxBottom, txtBottom) Then
            MessageBox.Show("顶部高度不能小于底部高度")
            Return
        End If
        ' The model is changed from the host's API context: the hidden window keeps its choices for the event.
        Me.Hide()
        _exEvent.Raise()
    End Sub

    Public Sub OperationElement()
        Dim duct As Duct = Nothing
        Dim pt As XYZ = Nothing
        Try
            duct = TryCast(doc.GetElement(uiDoc.Selection.PickObject(ObjectType.Element, New DuctSelectionFilter(), "请选择风管")), Duct)
            pt = uiDoc.Selection.PickPoint("选择布置位置")
        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
            Return
        End Try
        If duct Is Nothing Then Return
        Dim zBottom = Elevation(cmbBoxBottom, txtBottom)
        Dim zTop = Elevation(cmbBoxTop, txtTop)
        Using ts As New Transaction(doc, "绘制立管")
            ts.Start()
            Dim riser = CType(doc.GetElement(ElementTransformUtils.CopyElement(doc, duct.Id, XYZ.Zero).First()), MEPCurve)
            CType(riser.Location, LocationCurve).Curve = Line.CreateBound(New XYZ(pt.X, pt.Y, zBottom), New XYZ(pt.X, pt.Y, zTop))
            ts.Commit()
        End Using
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub txtOffset_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTop.KeyPress, txtBottom.KeyPress
        ' Only digits, a minus sign and backspace (ChrW(8)) get through.
        If Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> "-"c AndAlso e.KeyChar <> ChrW(8) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtOffset_Leave(sender As Object, e As EventArgs) Handles txtTop.Leave, txtBottom.Leave
        Dim txt As TextBox = TryCast(sender, TextBox)
        Dim value As Integer
        If Not Integer.TryParse(txt.Text.Trim(), value) Then
            ' Restores the default so Integer.Parse is not given bad text.
            txt.Text = "0"
        End If
    End Sub
End Class
