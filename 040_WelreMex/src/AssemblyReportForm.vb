' Shows the document's assembly instances as a two-level tree. Each top-level row is an assembly
' instance, and the rows under it are its member elements, labelled by their type names.
' RefreshData rebuilds the shared _listData from the document and binds it to treeReport. The
' search button filters that same list without querying the document again. The reorder button
' runs bll.ReorderAssemblyType through ExterEventHandler and then rebuilds the list, and
' double-clicking a row shows the element whose id it carries.
Imports Autodesk.Revit.DB
Imports ComponentFunctionLib
Imports RevitDevHelper

Public Class AssemblyReportForm

    Dim doc As Document
    Dim uiDoc As Autodesk.Revit.UI.UIDocument
    Dim bll As AssemblyInstanceBLL
    Public Sub New(ByVal bll As AssemblyInstanceBLL)
        InitializeComponent()
        Me.bll = bll
        doc = bll.doc
        uiDoc = bll.uiDoc
    End Sub

    Private Sub AssemblyReportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RefreshData()
    End Sub
    Dim _listData As New List(Of TreeNodeItem)
    Private Sub RefreshData()
        _listData.Clear()
        Dim listType = New FilteredElementCollector(doc).OfClass(GetType(AssemblyType)).ToElements
        Dim listInstance = New FilteredElementCollector(doc).OfClass(GetType(AssemblyInstance)).ToElements
        If listType IsNot Nothing AndAlso listType.Count > 0 Then
            ' Assembly types are grouped by the text before the first space. Within a group they
            ' are ordered by the number after it, so "Wall 10" follows "Wall 2" because 10 > 2 as
            ' integers. A name whose split does not give exactly two parts, or whose suffix is not
            ' numeric, sorts as 0.
            Dim lt = listType.GroupBy(Function(e) e.Name.Split(" ")(0))
            For Each item In lt
                Dim lts = item.OrderBy(Function(e)
                                           Dim nums = e.Name.Split(" ")
                                           Dim num As Integer = 0
                                           If nums.Length = 2 Then Integer.TryParse(nums(1), num)
                                           Return num
                                       End Function)

                For Each itn In lts
                    ' Only the first instance whose AssemblyTypeName equals the type name gets a
                    ' row. A type with no placed instance is skipped entirely.
                    Dim assInstace = listInstance.FirstOrDefault(Function(i) CType(i, AssemblyInstance).AssemblyTypeName = itn.Name) '装配实例和族类型同名
                    If assInstace IsNot Nothing Then
                        ' A parent ID of -1 marks a root row, and member rows below use the
                        ' instance id as their parent so the tree nests them.
                        Dim itemp = New TreeNodeItem(assInstace.Id.IntegerValue, -1, itn.Name, 0)
                        _listData.Add(itemp)
                        itemp.Tag = assInstace.Category.Name
                        Dim ass As AssemblyInstance = CType(assInstace, AssemblyInstance)
                        Dim ids = ass.GetMemberIds
                        If ids IsNot Nothing AndAlso ids.Count > 0 Then
                            For Each id In ids
                                Dim e = doc.GetElement(id)
                                ' The member row's label and Tag come from the member's type
                                ' element rather than the member itself.
                                Dim t = doc.GetElement(e.GetTypeId)
                                Dim n = New TreeNodeItem(id.IntegerValue, assInstace.Id.IntegerValue, t.Name, 0)
                                n.Tag = t.Category.Name
                                _listData.Add(n)
                            Next
                        End If
                    End If
                Next
            Next
        End If
        treeReport.DataSource = _listData
        treeReport.RefreshDataSource()
    End Sub

    Private Sub btnReorder_Click(sender As Object, e As EventArgs) Handles btnReorder.Click
        ' The reorder runs inside the external-event callback, and RefreshData follows it there,
        ' so the tree is rebuilt only after the reorder has run.
        ExterEventHandler.Raise(Function(uiapp)
                                    bll.ReorderAssemblyType()
                                    RefreshData()
                                    Return Nothing
                                End Function)

    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        RefreshData()
    End Sub

    Private Sub treeReport_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles treeReport.MouseDoubleClick
        Dim item As TreeNodeItem = treeReport.GetFocusedRow
        If item IsNot Nothing Then
            ' The element must still exist and be valid before it is shown, since the tree may be
            ' stale.
            Dim e1 = doc.GetElement(New ElementId(item.ID))
            If e1 IsNot Nothing AndAlso e1.IsValidObject Then
                PublicBLL.ShowElements(RevitData.Revit.UIApp, New ElementId() {New ElementId(item.ID)}.ToList)
            End If
        End If
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        If Not String.IsNullOrEmpty(txtSearch.Text) Then
            Dim listTemp As New List(Of TreeNodeItem)
            ' Matching is case-insensitive and checks both instance rows and member rows.
            Dim list = _listData.Where(Function(n) n.Text.ToUpper.Contains(txtSearch.Text.ToUpper))
            If list IsNot Nothing Then
                For Each item In list
                    ' A matching instance brings in itself and all its members. A matching member
                    ' brings in its parent and every sibling, and the Contains check stops a
                    ' second match in the same assembly from adding the group again.
                    If item.ParentID = -1 Then
                        listTemp.Add(item)
                        Dim cList = _listData.Where(Function(n) n.ParentID = item.ID).ToList
                        If cList IsNot Nothing Then
                            listTemp.AddRange(cList)
                        End If
                    Else
                        Dim p = _listData.FirstOrDefault(Function(n) n.ID = item.ParentID)
                        If Not listTemp.Contains(p) Then
                            listTemp.Add(p)
                            Dim cList = _listData.Where(Function(n) n.ParentID = item.ParentID).ToList
                            If cList IsNot Nothing Then
                                listTemp.AddRange(cList)
                            End If
                        End If
                    End If
                Next
            End If
            ' Empty search text leaves the current view unchanged, so Refresh is what restores the
            ' full list.
            treeReport.DataSource = listTemp
            treeReport.RefreshDataSource()
        End If
    End Sub
End Class
