' Manages a WinForms dialog for construction-section floor types. It lists the FloorType elements
' whose 构件类型 property is 施工段, in 顺序号 order, and shows the selected type's properties in a property
' grid. The form's event handlers do not edit the model themselves: they store a command name and
' any event arguments on the SectionPro handler, then raise the ExternalEvent so the handler runs
' in Revit's API context. init must run before the form loads, because Load uses the handler and
' event that init creates. m_bCellValueChangedMsg stops grid refills made by code from being
' forwarded as user edits.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Windows.Forms
Imports System.Collections.ObjectModel
Imports System.IO
Imports Autodesk.Revit.DB.Structure
Imports System.Drawing
Imports DevExpress.XtraGrid.Menu
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraVerticalGrid.Events
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors
Imports SqlDbOperating

Public Class SectionProJectFrm
    Dim doc As Autodesk.Revit.DB.Document
    ''' <summary>
    ''' Maps each listed type's Name (the key) to its ElementId. UpdateTypeGrid uses it to skip a
    ''' second type with the same name, because Collection.Add throws on a duplicate key.
    ''' </summary>
    Dim m_TypeIdColl As Collection
    Public m_Handler As SectionPro
    Public m_ExEvent As ExternalEvent
    ''' <summary>The stage types (土建/安装) that the opening command offers; the handler hands them to AscriptionProjectFrm.</summary>
    Public types As New List(Of String)
    ''' <summary>
    ''' Must be called before the form is shown. It creates the handler and its ExternalEvent, and
    ''' gives the handler a back-reference to this form.
    ''' </summary>
    Public Sub init(ByVal doc As Document)
        m_Handler = New SectionPro
        m_ExEvent = ExternalEvent.Create(m_Handler)
        m_Handler.spf = Me
        Me.doc = doc
    End Sub
    ''' <summary>
    ''' 控件加载事件
    ''' </summary>
    Private Sub SectionProJectFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Both collections are recreated on each load, so nothing from a previous showing of the
        ' form carries over.
        m_Handler.m_TypeIdColl = New Collection
        m_TypeIdColl = New Collection
        m_Handler.specialtyTypes = types
        m_bCellValueChangedMsg = True
        m_Handler.m_bCellValueChangedMsg = True
        ' The grid is not filled directly here. Filling it writes 顺序号 inside a Transaction, which
        ' needs Revit's API context, so the work is queued through the external event.
        m_Handler.m_Command = "UpdateTypeGrid"
        m_ExEvent.Raise()
    End Sub
    ''' <summary>
    ''' These fields are declared after the handlers that use them. m_SelectTypeId, when Nothing or
    ''' holding -1, means no type is selected yet.
    ''' </summary>
    Private m_oldValue As String = ""
    Public m_SelectTypeId As ElementId
    Private m_bShowProperty As Boolean = True
    Private m_bCellValueChangedMsg As Boolean = False
    Private SPDlist As New List(Of SectionProjectData)
    ''' <summary>
    ''' Builds one SectionProjectData per ordered section type, reading four shared parameters and
    ''' the display colour of the type's section material. Each record is appended to SPDlist, and
    ''' the handler gets the same list object.
    ''' </summary>
    Public Sub GetSectionProList()
        Dim SectionProList As List(Of Element) = Nothing
        SectionProList = GetZsType()
        For Each sectionElem As Element In SectionProList
            Dim spd As New SectionProjectData
            spd.elem = sectionElem
            spd.elemid = sectionElem.Id
            spd.bz = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(sectionElem, "备注", doc)
            spd.lc = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(sectionElem, "楼层ID", doc)
            spd.sx = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(sectionElem, "顺序号", doc)
            spd.lx = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(sectionElem, "施工段类型", doc)
            ' The implicit cast relies on GetZsType returning only FloorType elements.
            Dim ftype As FloorType = sectionElem
            Dim m1 As Material = ComponentFunctionLib.GeometryClass.GetSectionProMaterial(doc, ftype, ftype.Name)
            Dim matColor As Autodesk.Revit.DB.Color = m1.Color
            ' The Revit colour has no alpha channel, so FromArgb with three arguments yields a
            ' fully opaque System.Drawing colour.
            spd.color = System.Drawing.Color.FromArgb(m1.Color.Red, m1.Color.Green, m1.Color.Blue)
            Me.SPDlist.Add(spd)
        Next
        m_Handler.SPDlist = SPDlist
    End Sub
    ''' <summary>
    ''' Rebuilds the type grid in 顺序号 order and rewrites each 顺序号 as its position plus one, which
    ''' closes gaps. Example: stored numbers 2, 5, 9 come back in that order and are saved as 1, 2,
    ''' 3. It then reselects the previous selection, or the first row if there was none.
    ''' </summary>
    Public Sub UpdateTypeGrid()
        ' Turned off while rows are written by code, so TypeGrid_CellEndEdit does not pass these
        ' writes to the handler as edits.
        m_bCellValueChangedMsg = False
        TypeGrid.Rows.Clear()
        m_TypeIdColl.Clear()
        Dim typelist As List(Of Element) = GetZsType()
        Dim Tran As Transaction = New Transaction(doc, "sort")
        Tran.Start()
        Dim row_i As Integer = 0
        For ty_i As Integer = 0 To typelist.Count - 1
            ' A type whose name is already listed is skipped. Because the number comes from ty_i
            ' and not row_i, the skipped position still uses up a number.
            If Me.m_TypeIdColl.Contains(typelist.Item(ty_i).Name) Then Continue For
            RevitLibIxreVik.RevitDBOClass.SetPropertyValue(typelist.Item(ty_i), "顺序号", (ty_i + 1).ToString, doc)
            ' Column 0 holds the ElementId as text; the selection code below and
            ' TypeGrid_SelectionChanged parse it back with CInt.
            TypeGrid.Rows.Insert(row_i, New Object() {})
            TypeGrid.Rows(row_i).Cells(0).Value = CStr(typelist.Item(ty_i).Id.ToString)
            TypeGrid.Rows(row_i).Cells(1).Value = typelist.Item(ty_i).Name
            m_TypeIdColl.Add(typelist.Item(ty_i).Id, typelist.Item(ty_i).Name)
            row_i += 1
        Next
        m_bCellValueChangedMsg = True
        If Not m_SelectTypeId Is Nothing Then
            If TypeGrid.Rows.Count <> 0 Then
                For index As Integer = 0 To TypeGrid.Rows.Count - 1
                    If (m_SelectTypeId.IntegerValue = CInt(TypeGrid.Rows.Item(index).Cells(0).Value)) Then
                        TypeGrid.Rows(index).Selected = True
                    End If
                Next
            End If
        End If
        ' A missing selection, or one holding -1, falls back to the first row, so a non-empty grid
        ' always leaves this method with a row selected.
        If (m_SelectTypeId Is Nothing OrElse m_SelectTypeId.IntegerValue = -1) AndAlso (TypeGrid.Rows.Count <> 0) Then
            m_SelectTypeId = New ElementId(CType(TypeGrid.Rows(0).Cells(0).Value, Integer))
            TypeGrid.Rows(0).Selected = True
        End If
        Tran.Commit()
    End Sub

    ''' <summary>
    ''' Returns the section floor types sorted by the text of their 顺序号 parameter. It returns
    ''' Nothing when the document has no FloorType at all, and an empty list when no type is a 施工段.
    ''' </summary>
    Private Function GetZsType() As List(Of Element)
        Dim Expurg As String = "施工段"
        Dim cla As Type = GetType(FloorType)
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(cla)
        Dim fs As IList(Of Element) = collector.ToElements
        If fs.Count = 0 Then Return Nothing
        Dim fs1 As IEnumerable(Of Element) = fs.Where(Function(elem As Element) Expurg.Equals(RevitLibIxreVik.RevitDBOClass.GetPropertyValue(elem, "构件类型", doc))).Select(Function(elem As Element) elem)
        Dim fs2 As New List(Of Element)
        Dim index As Integer = 1
        ' Tries the numbers 1 to 100 in turn and adds every type whose 顺序号 text matches exactly.
        ' Types with the same number keep collector order, and the loop stops as soon as every
        ' filtered type has been placed. Example: numbers "3", "1", "1" give both "1" types first,
        ' then the "3". A type numbered "0", "101", "01" or left blank is never matched, so it is
        ' left out of the result.
        Do
            If fs2.Count = fs1.Count Then Exit Do
            For Each f As Element In fs1
                Dim xh As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(f, "顺序号", doc)
                If xh = index.ToString Then
                    fs2.Add(f)
                End If
            Next
            index += 1
        Loop While index <= 100
        Return fs2
    End Function
   
    ''' <summary>
    ''' Each button only names a command for the handler and raises the external event. The actual
    ''' Revit work happens later, when Revit runs the handler.
    ''' </summary>
    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        m_Handler.m_Command = "BtnAdd"
        m_ExEvent.Raise()
    End Sub
    Private Sub BtnDel_Click(sender As Object, e As EventArgs) Handles BtnDel.Click
        m_Handler.m_Command = "BtnDel"
        m_ExEvent.Raise()
    End Sub
    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopy.Click
        m_Handler.m_Command = "BtnCopy"
        m_ExEvent.Raise()
    End Sub
   
    ''' <summary>
    ''' Loads the selected type's 备注, 楼层ID, 顺序号 and 施工段类型 values and its material colour into a
    ''' CeilingDataClass, then shows that object in the property grid. The checked-combo items are
    ''' refreshed from the database first.
    ''' </summary>
    Private Sub ReadOtherProperty()
        '导入属性
        If m_SelectTypeId Is Nothing Then Return
        GetAllPro()
        ' Cleared while the grid is loaded and restyled. In this form the flag gates only
        ' TypeGrid_CellEndEdit.
        m_bCellValueChangedMsg = False
        Dim ceildata As New CeilingDataClass
        ceildata.BeiZhu = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(doc.GetElement(m_SelectTypeId), "备注", doc)
        ceildata.LouCeng = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(doc.GetElement(m_SelectTypeId), "楼层ID", doc)
        ceildata.Number = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(doc.GetElement(m_SelectTypeId), "顺序号", doc)
        ceildata.SGDLX = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(doc.GetElement(m_SelectTypeId), "施工段类型", doc)
        Dim f = doc.GetElement(m_SelectTypeId)
        Dim ftype As FloorType = f
        Dim m1 As Material = ComponentFunctionLib.GeometryClass.GetSectionProMaterial(doc, ftype, ftype.Name)
        Dim matColor As Autodesk.Revit.DB.Color = m1.Color
        ceildata.YangShi = System.Drawing.Color.FromArgb(m1.Color.Red, m1.Color.Green, m1.Color.Blue)
        PropertyGridControl1.SelectedObject = ceildata
        PropertyGridControl1.RefreshAllProperties()
        ' Restyles only top-level rows and their direct child rows; deeper rows keep their default
        ' height.
        For Each row As DevExpress.XtraVerticalGrid.Rows.BaseRow In PropertyGridControl1.Rows
            row.Appearance.BackColor = System.Drawing.Color.FromArgb(220, 220, 220)
            row.Height = 22
            For Each R1 As DevExpress.XtraVerticalGrid.Rows.BaseRow In row.ChildRows
                R1.Height = 22
            Next
        Next
        m_bCellValueChangedMsg = True
    End Sub
    ''' <summary>
    ''' Fills the checked combo editor with each distinct SectionName from section_project_info.
    ''' Clearing first and checking Contains keeps repeated calls from adding duplicate entries.
    ''' </summary>
    Private Sub GetAllPro()
        RepositoryItemCheckedComboBoxEdit1.Items.Clear()
        Dim strSql As String
        Dim ds As DataSet
        strSql = "select * from section_project_info"
        ds = New DataSet
        SqlPublicModule.g_db.QueryInterfacePara(strSql, ds, Nothing)
        For Each drow As DataRow In ds.Tables(0).Rows
            Dim pro As String = drow.Item("SectionName").ToString()
            If Not RepositoryItemCheckedComboBoxEdit1.Items.Contains(pro) Then RepositoryItemCheckedComboBoxEdit1.Items.Add(pro)
        Next
    End Sub

    ''' <summary>
    ''' The guards drop selection events with no row, or with a row whose id cell is empty, for
    ''' example while rows are still being inserted. Otherwise the selected id is stored on both the
    ''' form and the handler, so later commands act on the same type.
    ''' </summary>
    Private Sub TypeGrid_SelectionChanged(sender As Object, e As EventArgs) Handles TypeGrid.SelectionChanged
        If TypeGrid.SelectedRows.Count = 0 Then Return
        If TypeGrid.SelectedRows.Item(0).Index = -1 Then Return
        If TypeGrid.SelectedRows.Item(0).Cells(0).Value Is Nothing Then Return
        m_Handler.m_SelectTypeId = New ElementId(CInt(TypeGrid.SelectedRows.Item(0).Cells(0).Value))
        m_SelectTypeId = New ElementId(CInt(TypeGrid.SelectedRows.Item(0).Cells(0).Value))
        If m_bShowProperty Then
            ReadOtherProperty()
        End If
    End Sub

    Private Sub BtnDraw_Click(sender As Object, e As EventArgs) Handles BtnDraw.Click
        m_Handler.m_Command = "BtnDraw"
        m_ExEvent.Raise()
    End Sub

    Private Sub TypeGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellValueChanged
    End Sub

    ''' <summary>
    ''' Saves the cell's value before the user edits it, so the value from before the edit is still
    ''' on the handler when Dgv_CellValueChanged runs.
    ''' </summary>
    Private Sub TypeGrid_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles TypeGrid.CellBeginEdit
        m_Handler.m_oldValue = TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
    End Sub

   
    Private Sub BtnSet_Click(sender As Object, e As EventArgs) Handles BtnSet.Click
        m_Handler.m_Command = "BtnSet"
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' This event is not gated by m_bCellValueChangedMsg, so it is forwarded even while
    ''' ReadOtherProperty is loading the grid.
    ''' </summary>
    Private Sub PropertyGridControl1_CellValueChanged(sender As Object, e As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs) Handles PropertyGridControl1.CellValueChanged
        m_Handler.m_Command = "Pgc_CellValueChanged"
        m_Handler.Pgc_CellValueChangedValue = e
        m_ExEvent.Raise()
    End Sub
   
    Private Sub RepositoryItemButtonEdit2_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles RepositoryItemButtonEdit2.ButtonClick
        m_Handler.m_Command = "RepositoryItemButtonEdit2_ButtonClick"
        m_Handler.RepositoryItemButtonEdit2_ButtonClickValue = e
        m_ExEvent.Raise()
    End Sub

    Private Sub TypeGrid_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles TypeGrid.CellMouseUp
       
    End Sub

    Private Sub 上移ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 上移ToolStripMenuItem.Click
    End Sub

    Private Sub 下移ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 下移ToolStripMenuItem.Click
    End Sub

    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        m_Handler.m_Command = "BtnUp"
        m_ExEvent.Raise()
    End Sub

    Private Sub BtnDown_Click(sender As Object, e As EventArgs) Handles BtnDown.Click
        m_Handler.m_Command = "BtnDown"
        m_ExEvent.Raise()
    End Sub
    ''' <summary>
    ''' Uses CellEndEdit, not CellValueChanged, so that only a finished user edit is forwarded, and
    ''' only while the flag allows it.
    ''' </summary>
    Private Sub TypeGrid_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellEndEdit
        If m_bCellValueChangedMsg = False Then
            Return
        End If
        m_Handler.m_Command = "Dgv_CellValueChanged"
        m_Handler.Dgv_CellValueChangedValue = e
        m_ExEvent.Raise()
    End Sub

    Private Sub PropertyGridControl1_CellValueChanging(sender As Object, e As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs) Handles PropertyGridControl1.CellValueChanging

    End Sub

    Private Sub PropertyGridControl1_Enter(sender As Object, e As EventArgs) Handles PropertyGridControl1.Enter

    End Sub

    ''' <summary>
    ''' Each time the pointer enters the property grid, copies the handler's current selection into
    ''' m_ChangeType. This happens before any edit made there is forwarded.
    ''' </summary>
    Private Sub PropertyGridControl1_MouseEnter(sender As Object, e As EventArgs) Handles PropertyGridControl1.MouseEnter
        m_Handler.m_ChangeType = m_Handler.m_SelectTypeId
    End Sub

    Private Sub PropertyGridControl1_Click(sender As Object, e As EventArgs) Handles PropertyGridControl1.Click

    End Sub

    Private Sub PropertyGridControl1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PropertyGridControl1.MouseMove

    End Sub
    ''' <summary>
    ''' Button2 and Button1 queue two different commands, BtnPickAxe and BtnSelectAxe; the button
    ''' names do not show which is which.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        m_Handler.m_Command = "BtnPickAxe"
        m_ExEvent.Raise()
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        m_Handler.m_Command = "BtnSelectAxe"
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Both links open their message form modally, which blocks this form until that dialog closes.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim msgform As New MsgFrm1
        msgform.ShowDialog()
    End Sub
    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Dim msgform As New MsgFrm2
        msgform.ShowDialog()
    End Sub
End Class
