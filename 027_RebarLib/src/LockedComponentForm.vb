' Lists a caller-supplied set of locked Revit elements in a grid and lets the user jump to one.
' Init must run before the form loads, because the Load handler reads its element list to fill a
' DataTable bound to the grid. Double-clicking a row parses its ID column back and centers and
' selects that element in the active view.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports DevExpress.XtraGrid
Imports RebarFunc
Imports RevitLib
Public Class LockedComponentForm
    Dim m_doc As Document = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application = Nothing
    Dim commandData As ExternalCommandData = Nothing
    Dim lockedList As List(Of Element) = Nothing

    ''' <summary>
    ''' Stores the document, command data and element list used by the Load and double-click
    ''' handlers.
    ''' </summary>
    Public Sub Init(ByVal m_doc As Document, ByVal commandData As ExternalCommandData, ByVal lockedList As List(Of Element))
        Me.m_doc = m_doc
        Me.m_app = m_doc.Application
        Me.commandData = commandData
        Me.lockedList = lockedList
    End Sub

    Private Sub LockedComponentForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dt As New DataTable
        dt.Columns.Add("index")
        dt.Columns.Add("Name")
        dt.Columns.Add("ID")
        dt.Columns.Add("LockedMsg")
        For i = 0 To lockedList.Count - 1
            Dim ele = lockedList(i)
            Dim name = ele.Name
            Dim locked = RevitDBOClass.GetPropertyValue(ele, "锁定信息", m_doc)
            Dim dataRow = dt.NewRow()
            ' Display index is 1-based, so the first element shows 1.
            dataRow("index") = i + 1
            dataRow("Name") = name
            dataRow("ID") = ele.Id.ToString()
            dataRow("LockedMsg") = locked
            dt.Rows.Add(dataRow)
        Next
        LockedComponentControl.DataSource = dt
    End Sub

    Private Sub AllView_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles AllView.DoubleClick
        Dim row As DataRowView = CType(AllView.GetFocusedRow(), DataRowView)
        ' Sentinel for no focused row; the lookup below then finds nothing and the handler exits.
        Dim id As Integer = -1000000
        If row IsNot Nothing Then
            ' ID holds ElementId text, so "12345" parses back to 12345.
            id = CInt(row.Row("ID"))
        End If
        Dim e_Rebar = m_doc.GetElement(New ElementId(id))
        If e_Rebar Is Nothing Then
            Return
        End If
        PeltaTia.RevitCommonClass.CenterInView(PubModule.CommandData1.Application.ActiveUIDocument, e_Rebar, 5.0)
        RevitVersionClass.SetSelectElemId(PubModule.CommandData1.Application.ActiveUIDocument, New ElementId(id))
    End Sub

End Class
