' Gathers floor data from a linked CAD drawing and shows it in a grid, so that floors can be
' created in Revit. Every Revit action goes through one HideFloorCADs handler and its
' ExternalEvent. Each caller first sets the handler's funName, and often gfd and Categorys, and
' then calls Raise, so the handler runs later inside the Revit API context. The grid is bound to
' floordataList. rowData remembers the last grid row that was acted on. BoundingBoxClassList holds
' the boxes that the DrawHatch and DrawCloud requests work from.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports GraphicsMathLib
Imports FuncIxreVik
Imports RebarChange

Public Class FloorDataForm
    Public doc As Document
    Public m_app As UIApplication
    Public dataCol As Collection
    Public sCad As Element
    Public Categorys As New List(Of Category)
    Public CategoryIDs As New List(Of ElementId)
    Public TcCategorys As New List(Of Category)
    Dim m_Handler As HideFloorCADs
    Dim m_ExEvent As ExternalEvent
    Public m_Type As ElementType
    Public m_ClassNames() As String
    Dim m_ClickRow As Integer = -1
    Dim m_Cell As DataGridViewCellEventArgs = Nothing
    Public ruleInt As Integer
    Public aff As AutoFloorForm
    Public CadCol As New Collection
    Public rowData As Integer = -1
    Public floordataList As New List(Of HideFloorCADs.GetCadFloorData)
    Public BoundingBoxClassList As New List(Of BoundingBoxClass)

    ''' <summary>
    ''' Must run before any button is used, because it creates the handler and event that every
    ''' click relies on. It seeds the grid with one placeholder row that has settlement 0, so the
    ''' list never starts empty.
    ''' </summary>
    Public Sub init(doc As Document, m_app As UIApplication, dataCol As Collection, sCad As Element, m_ClassNames() As String, m_Type As ElementType, ruleInt As Integer, aff As AutoFloorForm)
        Me.doc = doc
        Me.m_app = m_app
        Me.dataCol = dataCol
        Me.sCad = sCad
        Me.m_ClassNames = m_ClassNames
        Me.m_Type = m_Type
        Me.ruleInt = ruleInt
        Me.aff = aff
        m_Handler = New HideFloorCADs
        ' One ExternalEvent per form, tied to this handler; every later Raise reuses it.
        m_ExEvent = ExternalEvent.Create(m_Handler)
        floordataList = New List(Of HideFloorCADs.GetCadFloorData)
        Dim cadfloor As New HideFloorCADs.GetCadFloorData
        cadfloor.pname = "(无标注、无填充板)"
        cadfloor.settlement = 0
        floordataList.Add(cadfloor)
        gcColorSetting.DataSource = floordataList
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        m_Handler.gfd = Me
        m_Handler.funName = "GetTc"
        m_ExEvent.Raise()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Restores the same state that init sets up: only the placeholder row, no collected
        ' categories, and no remembered row (-1).
        floordataList.Clear()
        Dim cadfloor As New HideFloorCADs.GetCadFloorData
        cadfloor.pname = "(无标注、无填充板)"
        cadfloor.settlement = 0
        floordataList.Add(cadfloor)
        gcColorSetting.DataSource = floordataList
        gcColorSetting.RefreshDataSource()
        Categorys.Clear()
        CategoryIDs.Clear()
        rowData = -1
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        m_Handler.gfd = Me
        m_Handler.funName = "GetBd"
        m_ExEvent.Raise()
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        m_Handler.gfd = Me
        m_Handler.Categorys = Categorys
        m_Handler.funName = "show"
        m_ExEvent.Raise()
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        m_Handler.gfd = Me
        m_Handler.Categorys = Categorys
        m_Handler.funName = "create"
        m_ExEvent.Raise()
    End Sub


    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If e.RowIndex = -1 Then Return
        ' Goes on only for column indexes other than -1, 0, 1 and 2.
        If Not (e.ColumnIndex <> -1 AndAlso e.ColumnIndex <> 0 AndAlso e.ColumnIndex <> 1) OrElse e.ColumnIndex = 2 Then Return
        m_ClickRow = e.RowIndex
        m_Cell = e
    End Sub

    Private Sub GetFloorDataForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' On close, a pending "show" request is sent only if some categories were collected.
        If Categorys.Count > 0 OrElse TcCategorys.Count > 0 Then
            m_Handler.gfd = Me
            ' Categorys is passed by reference, so adding TcCategorys through the handler also
            ' grows this form's own Categorys list.
            m_Handler.Categorys = Categorys
            For i As Integer = 0 To TcCategorys.Count - 1
                m_Handler.Categorys.Add(TcCategorys(i))
            Next
            ' Restores the owning AutoFloorForm window before the event runs.
            aff.WindowState = FormWindowState.Normal
            m_Handler.funName = "show"
            m_ExEvent.Raise()
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim autoFloor As New AutoFloorMsgForm
        autoFloor.ShowDialog()
    End Sub

    Private Sub RepositoryItemCheckEdit2_CheckedChanged(sender As Object, e As EventArgs) Handles RepositoryItemCheckEdit2.CheckedChanged
        Dim selrows() As Integer = gvwColorSetting.GetSelectedRows()
        ' Does nothing when the selected row is already the remembered row.
        If rowData = selrows.First Then Return
        Dim n As Integer = 0
        ' Walks the bound rows by position, so n matches the grid row index.
        For Each floorcad As HideFloorCADs.GetCadFloorData In gcColorSetting.DataSource
            ' The previously handled row has its IsPosition flag cleared before the new selection
            ' is processed.
            If n = rowData AndAlso floorcad.IsPosition Then
                floorcad.IsPosition = False
            Else
                If n = rowData AndAlso n = selrows.First Then
                    If floorcad.IsHatch Then
                        BoundingBoxClassList.Clear()
                        m_Handler.funName = "DrawHatch"
                        m_ExEvent.Raise()
                    Else
                        BoundingBoxClassList.Clear()
                        m_Handler.funName = "DrawCloud"
                        m_ExEvent.Raise()
                    End If
                    rowData = selrows.First
                    gcColorSetting.RefreshDataSource()
                    Return
                ElseIf n = selrows.First AndAlso (n <> rowData OrElse rowData = -1) Then
                    If floorcad.IsHatch Then
                        BoundingBoxClassList.Clear()
                        Dim hatchcad As CADHatchData = floorcad.Hatchs.First
                        Dim center As PointDouble = ComponentMath.GetOriginPtByMbr(hatchcad.CADGra.DblMbr)
                        Dim boundbox As New BoundingBoxClass
                        ' The centre of the bounding rectangle is divided by 304.8, the
                        ' millimetre-to-foot factor, so the origin is in Revit's internal feet. Z
                        ' is fixed at 0.
                        boundbox.Origt = New XYZ(center.X / 304.8, center.Y / 304.8, 0)
                        boundbox.Mbr = hatchcad.CADGra.DblMbr
                        boundbox.Union = hatchcad.CADGra
                        boundbox.LayerName = ""
                        BoundingBoxClassList.Add(boundbox)
                        m_Handler.funName = "DrawHatch"
                        m_ExEvent.Raise()
                    Else
                        BoundingBoxClassList.Clear()
                        For Each keyvalue As KeyValuePair(Of TextObjectBlock, List(Of LineBlock)) In floorcad.Texts
                            Dim center As PointDouble = ComponentMath.GetOriginPtByMbr(keyvalue.Key.DblMbr)
                            Dim boundbox As New BoundingBoxClass
                            boundbox.Origt = New XYZ(center.X / 304.8, center.Y / 304.8, 0)
                            boundbox.Mbr = keyvalue.Key.DblMbr
                            boundbox.Union = keyvalue.Key
                            boundbox.LayerName = ""
                            BoundingBoxClassList.Add(boundbox)
                        Next
                        m_Handler.funName = "DrawCloud"
                        m_ExEvent.Raise()
                    End If
                End If
            End If
            n += 1
        Next
        ' Remembers the handled row and refreshes the grid so that the changed IsPosition flags
        ' show.
        rowData = selrows.First
        gcColorSetting.RefreshDataSource()
    End Sub
End Class
