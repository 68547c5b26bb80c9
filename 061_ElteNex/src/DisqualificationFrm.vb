' Shows the elements handed to Init in a grid and their type names in a text box; double-clicking
' a row brings that element into view in Revit and selects it. The UIDocument passed to New is
' kept for those double-click actions.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class DisqualificationFrm
    Dim mUiDoc As Autodesk.Revit.UI.UIDocument
    Private Sub btnCloes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloes.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Column 0 receives ElemID, which the double-click handler reads back; each type name ends
    ''' with a line feed.
    ''' </summary>
    Friend Sub Init(ByVal list As List(Of DisqualificationCPT), ByVal listTypeName As List(Of String))
        For Each data As DisqualificationCPT In list
            dgvDisqualification.Rows.Add(data.ElemID, data.ElemName, data.ElemTypeName)
        Next

        Dim textTypeName As String = String.Empty
        For Each strTypeName As String In listTypeName
            textTypeName = textTypeName & strTypeName & vbLf
        Next
        Me.rtxtCptTypeName.Text = textTypeName

    End Sub

    Private Sub DisqualificationFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MinimizeBox = False
        Me.MaximizeBox = False
    End Sub

    Private Sub dgvDisqualification_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDisqualification.CellDoubleClick
        '选择构件定位到视图中
        If e.RowIndex < 0 Then Return

        ' A row added with ElemID 1234 becomes ElementId(1234).
        Dim lID As Integer = CInt(dgvDisqualification.Rows(e.RowIndex).Cells(0).Value)
        Dim eid As New ElementId(lID)
        Dim listId As New List(Of ElementId)
        listId.Add(eid)

        If listId.Count > 0 Then
            ' Brings the element into view first, then makes it the whole selection.
            mUiDoc.ShowElements(listId)
            Dim uiSel As Autodesk.Revit.UI.Selection.Selection = mUiDoc.Selection
            uiSel.SetElementIds(listId)
        End If
    End Sub

    Public Sub New(ByVal uiDocument As UIDocument)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mUiDoc = uiDocument

    End Sub
End Class

Class DisqualificationCPT
    Public Property ElemID As Integer
    Public Property ElemName As String
    Public Property ElemTypeName As String
End Class
