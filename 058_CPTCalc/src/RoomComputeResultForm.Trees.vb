' Builds the tree controls of a room-computation result form and fills them with result data and
' component categories read from the database. On load it hides two tab pages, binds room names
' into two trees, fetches result collections through GetDataClass in cool/heat mode, then loads
' and highlights the first node of Treezdy. The two LoadTreelist overloads recurse together to
' copy a TreeListViewItem hierarchy into a DevExpress TreeList. GjTree_load and SWLGjTree_load
' differ only in their category query: each groups component names by category, hangs them under
' matching definitions, and may add one extra category node.
Imports Autodesk.Revit.DB


Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel


Imports System.Runtime.InteropServices
Imports ReportCommonLib
Imports SqlDbOperating

Partial Public Class RoomComputeResultForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses can bind to its events.
    ''' </summary>
    Private WithEvents TreegclswlResult As DevExpress.XtraTreeList.TreeList
    Private WithEvents TreeListColumn118 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn119 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn120 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn121 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn122 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn123 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn124 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Private WithEvents TreeListColumn125 As DevExpress.XtraTreeList.Columns.TreeListColumn

    Private Sub RoomComputeResultForm_Load(sender As Object, e As EventArgs)
        ' Setting Parent to Nothing detaches the pages from their tab control, so only the
        ' remaining pages are shown and indexed.
        Me.TabPage3.Parent = Nothing
        Me.TabPage4.Parent = Nothing
        ' Index 1 counts only the pages still attached after the two removals above.
        Me.TabQDItem.SelectedIndex = 1
        ' Both trees are bound from the same listRoom.
        BindRoomName(Treezdy, listRoom)
        BindRoomName(TreeGouJian, listRoom)

        ' mode goes to GetMode before it is handed to every data call below, so those calls see
        ' whatever GetMode leaves in it.
        GetMode(mode)
        Dim pjd As New GetDataClass() With {.mode = GetDataClass.CalculationMode.CoolHeat}
        ' Eight result collections are passed in one call; the second argument is Nothing.
        pjd.GetDataResluts(mode, Nothing, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol)

        ' The Boolean third argument is the only difference between these two calls: False targets
        ' swlResultCol and True targets swlQDResultCol.
        pjd.GetZDYDataResluts(mode, Nothing, False, swlResultCol)
        pjd.GetZDYDataResluts(mode, Nothing, True, swlQDResultCol)
        ' Guards Nodes(0): with an empty tree no data is loaded and nothing is highlighted.
        If Treezdy.Nodes.Count > 0 Then
            LoadZSData(Treezdy.Nodes(0), Treezdy, True, m_isQDRule)
            Treezdy.Nodes(0).BackColor = System.Drawing.Color.SkyBlue
        End If
    End Sub
    ''' <summary>
    ''' Adds one top-level node for each root item that has sub-items, using the sub-item texts as
    ''' column values in order; an item with zero sub-items is skipped together with all its
    ''' children. For example, sub-items "A","B","C" give a node with three cells.
    ''' </summary>
    Public Shared Sub LoadTreelist(ByVal rootItems As Collection, ByRef treelist As DevExpress.XtraTreeList.TreeList)
        For Each RootItem As TreeListViewItem In rootItems
            If RootItem.SubItems.Count > 0 Then
                ' The VB upper bound is Count - 1, so the array holds exactly Count values.
                Dim objs(RootItem.SubItems.Count - 1) As Object
                For i As Integer = 0 To RootItem.SubItems.Count - 1
                    objs(i) = RootItem.SubItems(i).Text
                Next
                Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = treelist.Nodes.Add(objs)
                If RootItem.Items.Count > 0 Then
                    For m As Integer = 0 To RootItem.Items.Count - 1
                        ' Children go to the node overload, which nests them under the node just
                        ' added.
                        LoadTreelist(RootItem.Items(m), node)
                    Next
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirrors the root overload one level down, recursing until items have no children; it has the
    ''' same skip rule for items without sub-items.
    ''' </summary>
    Public Shared Sub LoadTreelist(ByVal item As TreeListViewItem, ByRef node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        If item.SubItems.Count > 0 Then
            Dim objs(item.SubItems.Count - 1) As Object
            For i As Integer = 0 To item.SubItems.Count - 1
                objs(i) = item.SubItems(i).Text
            Next
            Dim Subnode As DevExpress.XtraTreeList.Nodes.TreeListNode = node.Nodes.Add(objs)
            If item.Items.Count > 0 Then
                For m As Integer = 0 To item.Items.Count - 1
                    LoadTreelist(item.Items(m), Subnode)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the tree and adds a root titled g_单位名 first, so a failed or empty query leaves only
    ''' that root.
    ''' </summary>
    Private Sub GjTree_load(ByRef treelist As TreeView)
        treelist.Nodes.Clear()
        Dim rootNode As TreeNode = treelist.Nodes.Add(g_单位名)
        Dim cptCol As DataSet = Nothing
        Dim strSql As String = g_strEntCptDefine
        ' Parameters are cleared before every query so that none carry over from an earlier call
        ' on the shared g_db.
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, cptCol, g_单位名) = True Then
            ' With no component definitions the method exits, leaving only the root node.
            If cptCol.Tables(0).Rows.Count = 0 Then
                cptCol.Dispose()
                cptCol = Nothing
                Exit Sub
            End If

            Dim cptScgyCol As DataSet = Nothing
            strSql = g_strEntCptScgy
            g_db.SqlParameters.Clear()
            If g_db.QueryInterfacePara(strSql, cptScgyCol, g_单位名) = True Then
                If cptScgyCol.Tables(0).Rows.Count <> 0 Then
                    Dim cptCls As New Collection
                    Dim items As New Collection
                    ' Column 1 is the category key and column 0 the component name.
                    Dim oldclsname As String = cptScgyCol.Tables(0).Rows(0).Item(1)
                    Dim newCptName As String = cptScgyCol.Tables(0).Rows(0).Item(0)

                    items.Add(newCptName)
                    cptCls.Add(items, oldclsname)
                    ' A name whose category already exists is appended to the most recently
                    ' created group, so rows must arrive ordered by category. For example, rows
                    ' (n1,c1),(n2,c1),(n3,c2) give c1:[n1,n2] and c2:[n3].
                    For i As Integer = 1 To cptScgyCol.Tables(0).Rows.Count - 1
                        If cptCls.Contains(cptScgyCol.Tables(0).Rows(i).Item(1)) = True Then
                            items.Add(CStr(cptScgyCol.Tables(0).Rows(i).Item(0)))
                        Else
                            items = New Collection
                            ' Keys the new group by category so that Contains and the lookup below
                            ' can find it.
                            cptCls.Add(items, cptScgyCol.Tables(0).Rows(i).Item(1))
                            items.Add(CStr(cptScgyCol.Tables(0).Rows(i).Item(0)))
                        End If
                    Next

                    ' Column 0 of a definition row is matched against the category keys and column
                    ' 1 is the displayed text; definitions without a group get no node.
                    For j As Integer = 0 To cptCol.Tables(0).Rows.Count - 1
                        If cptCls.Contains(cptCol.Tables(0).Rows(j).Item(0)) = True Then
                            Dim mychildNode As TreeNode = rootNode.Nodes.Add(CStr(cptCol.Tables(0).Rows(j).Item(1)))
                            ' Adds each grouped component name as a leaf under its definition
                            ' node.
                            For Each str As String In CType(cptCls(CStr(cptCol.Tables(0).Rows(j).Item(0))), Collection)
                                mychildNode.Nodes.Add(str)
                            Next
                        End If
                    Next
                    rootNode.Expand()

                    cptCol.Dispose()
                    cptCol = Nothing
                    cptScgyCol.Dispose()
                    cptScgyCol = Nothing
                End If
                ' Runs whether or not any category rows came back, provided the category query
                ' itself succeeded.
                Dim scgyCol As DataSet = Nothing
                strSql = g_strEntsc
                g_db.SqlParameters.Clear()
                If g_db.QueryInterfacePara(strSql, scgyCol, g_单位名) = True Then
                    If scgyCol.Tables(0).Rows.Count = 0 Then
                        scgyCol.Dispose()
                        scgyCol = Nothing
                        Exit Sub
                    End If
                    ' When the query returns rows, one node for PubJssClass.sgCptClass is appended
                    ' as the last child of the root.
                    rootNode.Nodes.Add(PubJssClass.sgCptClass)
                    scgyCol.Dispose()
                    scgyCol = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as GjTree_load, including the early exits and the final extra node; only the
    ''' category query differs.
    ''' </summary>
    Private Sub SWLGjTree_load(ByRef treelist As TreeView)
        treelist.Nodes.Clear()
        Dim rootNode As TreeNode = treelist.Nodes.Add(g_单位名)
        Dim cptCol As DataSet = Nothing
        Dim strSql As String = g_strEntCptDefine
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, cptCol, g_单位名) = True Then
            If cptCol.Tables(0).Rows.Count = 0 Then
                cptCol.Dispose()
                cptCol = Nothing
                Exit Sub
            End If

            Dim cptScgyCol As DataSet = Nothing
            ' This category query is the one point where this method departs from GjTree_load.
            strSql = g_strjswl_cptClass
            g_db.SqlParameters.Clear()
            If g_db.QueryInterfacePara(strSql, cptScgyCol, g_单位名) = True Then
                If cptScgyCol.Tables(0).Rows.Count <> 0 Then
                    Dim cptCls As New Collection
                    Dim items As New Collection
                    Dim oldclsname As String = cptScgyCol.Tables(0).Rows(0).Item(1)
                    Dim newCptName As String = cptScgyCol.Tables(0).Rows(0).Item(0)

                    items.Add(newCptName)
                    cptCls.Add(items, oldclsname)
                    For i As Integer = 1 To cptScgyCol.Tables(0).Rows.Count - 1
                        ' The same ordering precondition holds here: matched names join the group
                        ' created last.
                        If cptCls.Contains(cptScgyCol.Tables(0).Rows(i).Item(1)) = True Then
                            items.Add(CStr(cptScgyCol.Tables(0).Rows(i).Item(0)))
                        Else
                            items = New Collection
                            cptCls.Add(items, cptScgyCol.Tables(0).Rows(i).Item(1))
                            items.Add(CStr(cptScgyCol.Tables(0).Rows(i).Item(0)))
                        End If
                    Next

                    For j As Integer = 0 To cptCol.Tables(0).Rows.Count - 1
                        ' Only definitions whose key appears among the categories get a child
                        ' node.
                        If cptCls.Contains(cptCol.Tables(0).Rows(j).Item(0)) = True Then
                            Dim mychildNode As TreeNode = rootNode.Nodes.Add(CStr(cptCol.Tables(0).Rows(j).Item(1)))
                            For Each str As String In CType(cptCls(CStr(cptCol.Tables(0).Rows(j).Item(0))), Collection)
                                mychildNode.Nodes.Add(str)
                            Next
                        End If
                    Next
                    rootNode.Expand()

                    cptCol.Dispose()
                    cptCol = Nothing
                    cptScgyCol.Dispose()
                    cptScgyCol = Nothing
                End If
                Dim scgyCol As DataSet = Nothing
                strSql = g_strEntsc
                g_db.SqlParameters.Clear()
                ' Only reached when the category query succeeded; a non-empty result appends the
                ' sgCptClass node to the root.
                If g_db.QueryInterfacePara(strSql, scgyCol, g_单位名) = True Then
                    If scgyCol.Tables(0).Rows.Count = 0 Then
                        scgyCol.Dispose()
                        scgyCol = Nothing
                        Exit Sub
                    End If
                    rootNode.Nodes.Add(PubJssClass.sgCptClass)
                    scgyCol.Dispose()
                    scgyCol = Nothing
                End If
            End If
        End If
    End Sub

End Class
