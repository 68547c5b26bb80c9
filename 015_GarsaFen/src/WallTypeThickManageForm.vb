Imports Autodesk.Revit.DB
Imports RevitDevHelper

''' <summary>
''' The wall-thickness window of WallTypeThickManage, written from that caller (a modeless window on the document,
''' its changes run through RevitDevHelper's external event, which the command registers): the model's wall types
''' with their thickness in mm; a thickness typed in makes the type one structural layer of that width.
''' </summary>
Public Class WallTypeThickManageForm
    Inherits System.Windows.Forms.Form

    Private m_doc As Document
    Private m_Filling As Boolean = False
    Public WithEvents TypeGrid As New DataGridView

    Public Sub New(ByVal doc As Document)
        m_doc = doc
        Me.Name = "WallTypeThickManageForm"
        Me.Text = "墙类型厚度管理"
        Me.Size = New Size(380, 420)
        TypeGrid.Dock = DockStyle.Fill
        TypeGrid.AllowUserToAddRows = False
        TypeGrid.AllowUserToDeleteRows = False
        TypeGrid.RowHeadersVisible = False
        TypeGrid.Columns.Add("Id", "Id")
        TypeGrid.Columns.Add("TypeName", "类型名称")
        TypeGrid.Columns.Add("Thick", "厚度(mm)")
        TypeGrid.Columns(0).Visible = False
        TypeGrid.Columns(1).ReadOnly = True
        TypeGrid.Columns(1).Width = 220
        Me.Controls.Add(TypeGrid)
        FillGrid()
    End Sub

    ''' <summary>The wall types by name, with their width in mm (rounded to 0.1).</summary>
    Public Sub FillGrid()
        m_Filling = True
        TypeGrid.Rows.Clear()
        For Each wt As WallType In New FilteredElementCollector(m_doc).OfClass(GetType(WallType)).Cast(Of WallType)().OrderBy(Function(t) t.Name)
            TypeGrid.Rows.Add(wt.Id.IntegerValue.ToString, wt.Name, Math.Round(wt.Width * 304.8, 1).ToString)
        Next
        m_Filling = False
    End Sub

    Private Sub TypeGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellValueChanged
        If m_Filling OrElse e.RowIndex < 0 OrElse e.ColumnIndex <> 2 Then Return
        Dim row = TypeGrid.Rows(e.RowIndex)
        Dim mm As Double
        If Not Double.TryParse(CStr(row.Cells(2).Value), mm) OrElse mm <= 0 Then
            MsgBox("请输入正确的厚度！", MsgBoxStyle.OkOnly, "提示")
            FillGrid()
            Return
        End If
        Dim typeId As New ElementId(CInt(row.Cells(0).Value))
        ExterEventHandler.Raise(Sub(app)
                                    Dim wt As WallType = TryCast(m_doc.GetElement(typeId), WallType)
                                    If wt Is Nothing Then Return
                                    Using t As New Transaction(m_doc, "WallTypeThick")
                                        t.Start()
                                        ComponentFunctionLib.GeometryClass.ChangeWallTypeWidth(wt, mm / 304.8)
                                        t.Commit()
                                    End Using
                                    FillGrid()
                                End Sub)
    End Sub
End Class
