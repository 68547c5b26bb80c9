' Shows clash-check results as a grid of CheckRebarClass rows and, on user actions, hands work to
' Revit through shared fields on AvoidanceCheckReportClass plus an external event. The "操作" button
' unions and pads the two clashing elements' bounding boxes in V3D and requests colouring. A
' double-click on one of four id columns requests showing that single element. Init, V3D and
' m_Event must all be set before the user clicks anything.
Imports Autodesk.Revit.DB
Imports RebarFunc

Public Class AvoidanceCheckReportForm
    ''' <summary>
    ''' View whose bounding boxes are measured and which is passed on for the colour request.
    ''' </summary>
    Public V3D As Autodesk.Revit.DB.View3D
    ''' <summary>
    ''' Raised only after every shared field for the request is written, since the handler reads
    ''' them then.
    ''' </summary>
    Public m_Event As Autodesk.Revit.UI.ExternalEvent

    ''' <summary>
    ''' Shared open flag, set on Load and cleared on FormClosed.
    ''' </summary>
    Public Shared IsOpen As Boolean = False
    ''' <summary>
    ''' Binds the list directly, so each grid row is a CheckRebarClass, as the click handlers'
    ''' GetFocusedRow casts assume.
    ''' </summary>
    Sub Init(ByVal ListCheckRebarClass As List(Of CheckRebarClass))

        GridControl1.DataSource = ListCheckRebarClass

    End Sub
    Private Sub GridView1_CustomRowCellEdit(sender As Object, e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles GridView1.CustomRowCellEdit

        If e.Column.Caption = "操作" Then
            e.RepositoryItem = RepositoryItemButtonEdit1
        End If
    End Sub

    Private Sub RepositoryItemButtonEdit1_Click(sender As Object, e As EventArgs) Handles RepositoryItemButtonEdit1.Click
        Dim Cls As CheckRebarClass = GridView1.GetFocusedRow
        Dim ElementIdstring = Cls.id1
        Dim Element1 = PubModule.m_doc.GetElement(New ElementId(CInt(ElementIdstring)))

        Dim ElementIdstring2 = Cls.id2
        Dim Element2 = PubModule.m_doc.GetElement(New ElementId(CInt(ElementIdstring2)))

        ' A missing element ends the click without raising the event.
        If Element1 Is Nothing OrElse Element2 Is Nothing Then Exit Sub
        Dim bBox1 As BoundingBoxXYZ
        bBox1 = Element1.get_BoundingBox(V3D) 'Get the bounding box for specific view
        Dim bBox2 As BoundingBoxXYZ
        bBox2 = Element2.get_BoundingBox(V3D) 'Get the bounding box for specific view
        ' If either element has no box in V3D, nothing is requested.
        If bBox1 Is Nothing OrElse bBox2 Is Nothing Then Exit Sub

        Dim bBoxCommon As BoundingBoxXYZ
        bBoxCommon = GetNewBoundingBox(bBox1, bBox2) 'Compute for the smallest bounding box containing both boxes
        ' Example: boxes (0,0,0)-(2,2,2) and (1,-1,0)-(4,1,3) unite to (0,-1,0)-(4,2,3), then
        ' padding gives (-3,-4,-3)-(7,5,6).
        Dim extend As XYZ = New XYZ(3, 3, 3)
        bBoxCommon.Min -= extend
        bBoxCommon.Max += extend
        AvoidanceCheckReportClass.NewBox = bBoxCommon
        AvoidanceCheckReportClass.V3D = V3D
        ' gjid1 and gjid2 give the rebar ids, while id1 and id2 give the host element ids.
        AvoidanceCheckReportClass.RebarId1 = New ElementId(CInt(Cls.gjid1))
        AvoidanceCheckReportClass.RebarId2 = New ElementId(CInt(Cls.gjid2))
        AvoidanceCheckReportClass.ElementId1 = New ElementId(CInt(Cls.id1))
        AvoidanceCheckReportClass.ElementId2 = New ElementId(CInt(Cls.id2))
        AvoidanceCheckReportClass.NewAvoidanceCheckReportEnum = AvoidanceCheckReportEnum.color
        m_Event.Raise()
    End Sub
    ''' <summary>
    ''' Takes the per-axis minimum of the two Min corners and the per-axis maximum of the two Max
    ''' corners.
    ''' </summary>
    Private Function GetNewBoundingBox(ByVal bBox1 As BoundingBoxXYZ, ByVal bBox2 As BoundingBoxXYZ) As BoundingBoxXYZ
        Dim newBBox As New BoundingBoxXYZ
        Dim xMin As Double = Math.Min(bBox1.Min.X, bBox2.Min.X)
        Dim yMin As Double = Math.Min(bBox1.Min.Y, bBox2.Min.Y)
        Dim zMin As Double = Math.Min(bBox1.Min.Z, bBox2.Min.Z)
        newBBox.Min = New XYZ(xMin, yMin, zMin)
        Dim xMax As Double = Math.Max(bBox1.Max.X, bBox2.Max.X)
        Dim yMax As Double = Math.Max(bBox1.Max.Y, bBox2.Max.Y)
        Dim zMax As Double = Math.Max(bBox1.Max.Z, bBox2.Max.Z)
        newBBox.Max = New XYZ(xMax, yMax, zMax)
        Return newBBox
    End Function

    Private Sub GridView1_DoubleClick(sender As Object, e As DevExpress.Utils.DXMouseEventArgs) Handles GridView1.DoubleClick
        Dim hit As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo =
            Me.GridView1.CalcHitInfo(New System.Drawing.Point(e.X, e.Y))
        ' Acts only on a left double-click that lands on a row cell.
        If hit.InRowCell AndAlso e.Button = Windows.Forms.MouseButtons.Left AndAlso e.Clicks = 2 Then
            Dim Cls As CheckRebarClass = GridView1.GetFocusedRow
            Dim ColumnName = GridView1.FocusedColumn.Name
            ' Each of these four columns maps to one of the row's four ids.
            Select Case ColumnName
                Case "GridColumn3"
                    AvoidanceCheckReportClass.ShowElement = PubModule.m_doc.GetElement(New ElementId(CInt(Cls.id1)))
                Case "GridColumn5"
                    AvoidanceCheckReportClass.ShowElement = PubModule.m_doc.GetElement(New ElementId(CInt(Cls.gjid1)))
                Case "GridColumn6"
                    AvoidanceCheckReportClass.ShowElement = PubModule.m_doc.GetElement(New ElementId(CInt(Cls.id2)))
                Case "GridColumn8"
                    AvoidanceCheckReportClass.ShowElement = PubModule.m_doc.GetElement(New ElementId(CInt(Cls.gjid2)))
                ' Any other column raises nothing.
                Case Else
                    Exit Sub
            End Select
            AvoidanceCheckReportClass.NewAvoidanceCheckReportEnum = AvoidanceCheckReportEnum.show
            m_Event.Raise()
        End If

    End Sub

    Private Sub AvoidanceCheckReportForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        IsOpen = True
    End Sub

    Private Sub AvoidanceCheckReportForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        IsOpen = False
    End Sub
End Class
