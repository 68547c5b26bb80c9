' Keeps two lists of level definitions in step for a floor-setup panel. existinglevels holds every
' level, and existingFloorlevels holds the ones chosen as floors, matched by equal name and
' elevation. A tree shows every level with a tick per floor, and a grid shows one row per floor,
' highest first. Most actions change the lists first, then renumber the floors (mostly through
' LevelOrderBy, counting out from the ticked first floor), then rebuild the views, which focus
' each other's matching entry. Grid edits use values captured when editing starts, and a one-shot
' timer delays the grid rebuild until isUpdateHeight is cleared.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports System.Xml.Serialization


Imports DevExpress.XtraTreeList

Imports ProjectXmlAndImge
Imports SqlDB.AccessHelper
Imports SqlDB.SqlDbHepler
Imports RevitLibIxreVik
Imports BaseControlLib


Namespace NewUserControlProjectLorleRel
Public Class NewFloorSetUserCtrl
    ''' <summary>
    ''' Levels chosen as floors. LevelOrderBy sorts and numbers them, and they are matched to
    ''' existinglevels entries by equal mName and mElevation, not by reference.
    ''' </summary>
    Public existingFloorlevels As New List(Of LevelDefinition)
    ''' <summary>
    ''' Every level known to the panel, including levels added here that have no mElementId yet; the
    ''' tree is built from this list.
    ''' </summary>
    Public existinglevels As New List(Of LevelDefinition)

    ''' <summary>
    ''' Text of the box or grid cell before the current edit, captured by the Enter handlers and
    ''' CellBeginEdit; all of them share it, so a rejected entry returns to whatever the most recent
    ''' Enter or CellBeginEdit stored.
    ''' </summary>
    Dim PreValue As String = Nothing '上一个值
    ''' <summary>
    ''' While True and no floors exist, LevelGridBind builds the floors from all levels through
    ''' BiaoGaoLevelBind; LevelGridBind sets it False after its first run.
    ''' </summary>
    Public FirstBool As Boolean = True '第一次是否加载
    ''' <summary>
    ''' Level name (grid column 8) of the row being edited, used together with PreHeight to find the
    ''' matching floor when its number or first-floor box changes.
    ''' </summary>
    Dim UpdateFloorName As String = Nothing
    ''' <summary>
    ''' Bottom elevation (grid column 3) of the row when editing started.
    ''' </summary>
    Dim PreHeight As Double = 0 '上一个高度

    Public Prj_PropertyList As New List(Of PropertyData)
    Public Pro_DeleteList As New List(Of ElementId)
    Public ListP As List(Of PropertyData) = Nothing

    Public TQDRowIndex As Integer = 0 '土墙顺序号
    Public JGIndex As Integer = 0 '结构顺序号

    Public LevelCol As New Collection '记录第一次所选择的平面图的标高ID
    Public AllFloorCol As New Collection

    Public doc As Document = Nothing  '本模型文件revit文档
    ''' <summary>
    ''' Shown in TxtSwdp on load and validated by TxtSwdp_Leave.
    ''' </summary>
    Public wsdpValue As String = "-0.5" '基准标高，默认-0.5
    ''' <summary>
    ''' Only the text "1" ticks CheckBox1 on load; any other value leaves it clear.
    ''' </summary>
    Public isQXLJ As String = "-0.5" '保持取消连接状态 ，默认-0.5
    ''' <summary>
    ''' The parameters are ByRef and shadow the fields, so these assignments replace the caller's
    ''' variables with references to this control's own lists, and later changes made here are
    ''' visible through them.
    ''' </summary>
    Public Sub init(ByRef existingFloorlevels As IList(Of LevelDefinition), ByRef existingLevels As List(Of LevelDefinition))
        existingFloorlevels = Me.existingFloorlevels
        existingLevels = Me.existinglevels
    End Sub

    ''' <summary>
    ''' Grid rows are not built here: the timer's first tick runs LevelLoadBind once isUpdateHeight
    ''' is False, while the tree is built at once.
    ''' </summary>
    Private Sub FloorSetUserCtrl_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        isUpdateHeight = False
        Timer1.Start()
        NewListBoxAddCheckBox()
        TxtSwdp.Text = wsdpValue
        If isQXLJ = "1" Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Position among the root's children (highest level first) to focus after the next
    ''' NewListBoxAddCheckBox.
    ''' </summary>
    Public SelectNodeIndexValue As Integer = 0  '记录上一个选中节点的index
    ''' <summary>
    ''' Grid row to make current after the next LevelGridBind.
    ''' </summary>
    Public SelectGivwIndexValue As Integer = 0  '记录所选择的Grid的index
    Public isUpdateName As Boolean = False '是否更名
    ''' <summary>
    ''' While True, Timer1_Tick postpones its LevelLoadBind, so a pending grid rebuild waits until
    ''' CellEndEdit has finished changing the lists.
    ''' </summary>
    Public isUpdateHeight As Boolean = False '是否更高
    ''' <summary>
    ''' Grid columns: 0 number, 1 floor name, 2 storey height (elevation difference ×1000), 3 bottom
    ''' elevation, 4 top elevation, 5 floor type, 6 first-floor box, 7 element id, 8 level name.
    ''' </summary>
    Public Sub LevelGridBind(Optional ByVal name As String = Nothing)

        ' The all-levels build runs only while the floor list is empty and FirstBool is still
        ' True; every later call shows the floor list as it stands, even when it is empty.
        If (existingFloorlevels.Count = 0 And FirstBool = True) Then
            BiaoGaoLevelBind()
        Else
            LevelLoadBind()
        End If
        ' The previously current row is restored only when its index still exists after the
        ' rebuild, e.g. row 5 is skipped when only 4 rows remain.
        If LevelGrid.RowCount - 1 >= SelectGivwIndexValue And LevelGrid.RowCount > 0 Then
            LevelGrid.CurrentCell = LevelGrid.Rows(SelectGivwIndexValue).Cells(1)
            LevelGrid.FirstDisplayedScrollingRowIndex = SelectGivwIndexValue
        End If
        FirstBool = False

    End Sub
    ''' <summary>
    ''' 绑定标高
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BiaoGaoLevelBind()
        ' Builds floors from every level: sorts them, numbers them around elevation 0, fills the
        ' grid, and appends a numbered copy of each level to existingFloorlevels.
        LevelGrid.Rows.Clear()
        Dim i As Integer = 0
        Dim ld As New RevitLibIxreVik.LevelDefinition

        '排序
        If existinglevels.Count > 0 Then
            ' Bubble sort by ascending elevation, done in place, so every holder of this list sees
            ' the new order.
            For p As Integer = 0 To existinglevels.Count - 1
                For s As Integer = 0 To existinglevels.Count - p - 2
                    If existinglevels(s + 1).mElevation < existinglevels(s).mElevation Then
                        ld = existinglevels(s)
                        existinglevels(s) = existinglevels(s + 1)
                        existinglevels(s + 1) = ld
                        If p = existinglevels.Count - 1 Then
                            ld = existinglevels(s + 1)
                        End If
                    End If
                Next
            Next
        End If

        ' i becomes minus the count of levels below 0, which is the number given to the lowest
        ' level.
        For v As Integer = 0 To existinglevels.Count - 1  '计算负楼层的个数
            If existinglevels(v).mElevation < 0.0 Then
                i = i - 1
            End If
        Next
        If existinglevels.Count > 0 Then
            Dim q As Integer = 1

            LevelGrid.Rows.Clear()
            LevelGrid.ClearSelection()
            For l As Integer = 0 To existinglevels.Count - 1

                ' Rows are inserted at the top while the levels go upward, so the grid ends with
                ' the highest floor first.
                LevelGrid.Rows.Insert(0)

                ' Numbering skips 0: for elevations -3, -0.5, 0, 3.6, 7.2 the count gives i = -2,
                ' so they get -2, -1, 1, 2, 3.
                If existinglevels(l).mElevation >= 0.0 Then
                    LevelGrid.Rows(0).Cells(0).Value = q
                    q = q + 1
                Else
                    LevelGrid.Rows(0).Cells(0).Value = i
                    i = i + 1
                End If
                LevelGrid.Rows(0).Cells(1).Value = "第" + LevelGrid.Rows(0).Cells(0).Value.ToString + "层"
                Dim xw As Double = 0.0
                ' Storey height is the gap to the next level up ×1000, rounded to 3 decimals, so
                ' 3.6 and 7.2 give 3600; the highest level has nothing above it and gets 0.
                If l < existinglevels.Count - 1 Then
                    xw = System.Math.Round(System.Math.Abs(existinglevels(l).mElevation - existinglevels(l + 1).mElevation) * 1000, 3)
                    LevelGrid.Rows(0).Cells(2).Value = xw
                Else
                    LevelGrid.Rows(0).Cells(2).Value = 0
                End If
                LevelGrid.Rows(0).Cells(3).Value = System.Math.Round(existinglevels(l).mElevation, 3) '底标高
                ' Top elevation is bottom plus storey height / 1000, e.g. 3.6 + 3600 / 1000 = 7.2;
                ' a zero height leaves the cell empty.
                If xw > 0.0 Then
                    LevelGrid.Rows(0).Cells(4).Value = CDbl(LevelGrid.Rows(0).Cells(3).Value) + xw / 1000 '顶标高
                Else
                    LevelGrid.Rows(0).Cells(4).Value = Nothing
                End If

                LevelGrid.Rows(0).Cells(7).Value = existinglevels(l).mElementId
                LevelGrid.Rows(0).Cells(8).Value = existinglevels(l).mName
                ' The level numbered 1, the lowest one at or above 0, is ticked as first floor.
                If LevelGrid.Rows(0).Cells(0).Value.ToString = "1" Then
                    LevelGrid.Rows(0).Cells(6).Value = True '勾选0层为首层
                End If

                ' Every level is copied into existingFloorlevels with its number and floor name,
                ' including a level whose row is removed just below.
                Dim ld1 As New RevitLibIxreVik.LevelDefinition

                ld1.mElementId = existinglevels(l).mElementId
                ld1.mElevation = existinglevels(l).mElevation
                ld1.mExisting = existinglevels(l).mExisting
                ld1.FloorName = CStr(LevelGrid.Rows(0).Cells(1).Value)
                ld1.mName = existinglevels(l).mName
                ld1.Number = LevelGrid.Rows(0).Cells(0).Value.ToString
                ' A row with zero storey height is removed from the grid; that is the highest
                ' level, or a level at the same elevation as the next one.
                If LevelGrid.Rows(0).Cells(2).Value = 0 Then
                    LevelGrid.Rows.RemoveAt(0)
                End If
                existingFloorlevels.Add(ld1)

            Next
        End If

    End Sub

    ''' <summary>
    ''' 加载的时候绑定Grid信息
    ''' </summary>
    ''' <param name="name"></param>
    ''' <remarks></remarks>
    Private Sub LevelLoadBind(Optional ByVal name As String = Nothing)
        ' Renumbers the floors first, then rebuilds the grid from existingFloorlevels, keeping the
        ' numbers, names and floor types stored there rather than recomputing them as
        ' BiaoGaoLevelBind does.
        Dim ld As New RevitLibIxreVik.LevelDefinition

        LevelOrderBy()
        Dim i As Integer = 0
        For v As Integer = 0 To existingFloorlevels.Count - 1  '计算负楼层的个数
            If existingFloorlevels(v).mElevation < 0.0 Then
                i = i - 1
            End If
        Next
        If existingFloorlevels.Count > 0 Then
            LevelGrid.Rows.Clear()
            LevelGrid.ClearSelection()
            Dim p As Integer = 1
            For l As Integer = 0 To existingFloorlevels.Count - 1
                ' The highest floor only marks the top of the floor below it, so it gets no row.
                If existingFloorlevels.Count - 1 = l Then
                    Continue For
                End If
                LevelGrid.Rows.Insert(0)
                LevelGrid.Rows(0).Cells(0).Value = existingFloorlevels(l).Number
                ' The Tag holds the list entry itself, not a copy.
                LevelGrid.Rows(0).Tag = existingFloorlevels(l)
                LevelGrid.Rows(0).Cells(1).Value = existingFloorlevels(l).FloorName
                LevelGrid.Rows(0).Cells(8).Value = existingFloorlevels(l).mName
                Dim xw As Double = 0.0
                If l < existingFloorlevels.Count - 1 Then
                    xw = System.Math.Round(System.Math.Abs(existingFloorlevels(l).mElevation - existingFloorlevels(l + 1).mElevation) * 1000, 3)

                    LevelGrid.Rows(0).Cells(2).Value = xw
                Else
                    LevelGrid.Rows(0).Cells(2).Value = 0
                End If
                LevelGrid.Rows(0).Cells(3).Value = System.Math.Round(existingFloorlevels(l).mElevation, 3) '底标高

                If xw > 0.0 Then
                    LevelGrid.Rows(0).Cells(4).Value = CDbl(LevelGrid.Rows(0).Cells(3).Value) + xw / 1000 '顶标高
                Else
                    LevelGrid.Rows(0).Cells(4).Value = Nothing
                End If
                LevelGrid.Rows(0).Cells(5).Value = existingFloorlevels(l).FloorType

                LevelGrid.Rows(0).Cells(7).Value = existingFloorlevels(l).mElementId

                ' Only the row numbered 1 may have its bottom elevation edited; CellEndEdit then
                ' shifts every level by the change.
                If LevelGrid.Rows(0).Cells(0).Value = 1 Then '1确定首层标高、楼层
                    LevelGrid.Rows(0).Cells(3).ReadOnly = False
                Else
                    LevelGrid.Rows(0).Cells(3).ReadOnly = True
                End If
                If existingFloorlevels(l).Number = 1 Then
                    LevelGrid.Rows(0).Cells(6).Value = True '勾选0层为首层
                End If
                LevelGrid.Rows(0).Selected = False
            Next
        Else
            LevelGrid.Rows.Clear()
        End If
    End Sub

    ''' <summary>
    ''' 打开此页面重新读取项目中的标高信息
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NewListBoxAddCheckBox(Optional ByVal ld1 As RevitLibIxreVik.LevelDefinition = Nothing)

        ' Sorts the levels and rebuilds the tree as one root with a child per level, ticking the
        ' children that match a floor and setting the root's three-state box. It then focuses
        ' ld1's level when ld1 is given, and otherwise the stored SelectNodeIndexValue.
        Dim ld As New RevitLibIxreVik.LevelDefinition

        If existinglevels.Count > 0 Then
            For p As Integer = 0 To existinglevels.Count - 1
                For s As Integer = 0 To existinglevels.Count - p - 2
                    If existinglevels(s + 1).mElevation < existinglevels(s).mElevation Then
                        ld = existinglevels(s)
                        existinglevels(s) = existinglevels(s + 1)
                        existinglevels(s + 1) = ld
                        If p = existinglevels.Count - 1 Then
                            ld = existinglevels(s + 1)
                        End If

                    End If
                Next
            Next
        End If
        ' BeginUnboundLoad and EndUnboundLoad bracket the rebuild, so the tree applies all node
        ' changes together at the end.
        TreeList1.BeginUnboundLoad()
        TreeList1.Nodes.Clear()
        TreeList1.AppendNode(New Object() {"Revit标高"}, -1)  '数组对应一行中的各个单元
        Dim ishave As Boolean = False
        Dim isnothave As Boolean = False
        ' Children are appended from the highest level down, so child j holds existinglevels(Count
        ' - 1 - j). The node text "(elevation) name" is the key that the grid-sync handlers
        ' compare, and the Tag holds the level itself.
        For i As Integer = existinglevels.Count - 1 To 0 Step -1

            Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = TreeList1.AppendNode(New Object() {"(" + CStr(existinglevels(i).mElevation) + ") " + existinglevels(i).mName}, 0, existinglevels(i))

            Dim iscontain As Boolean = False
            If existingFloorlevels.Count > 0 Then
                Dim isexist As Boolean = False
                For R As Integer = 0 To existingFloorlevels.Count - 1

                    ' A level counts as a floor only when both name and elevation are equal.
                    If existinglevels(i).mName = existingFloorlevels(R).mName And existinglevels(i).mElevation = existingFloorlevels(R).mElevation Then

                        node.Checked = True
                        ishave = True
                        isexist = True
                        Exit For

                    End If
                Next
                If isexist = False Then
                    isnothave = True
                End If
            End If
        Next
        ' Some ticked and some not gives Indeterminate, and all ticked gives Checked; with no
        ' floors at all neither flag is set, so the root is Unchecked.
        If ishave = True And isnothave = True Then
            TreeList1.Nodes(0).CheckState = CheckState.Indeterminate
        ElseIf ishave = True And isnothave = False Then
            TreeList1.Nodes(0).CheckState = CheckState.Checked
        Else
            TreeList1.Nodes(0).CheckState = CheckState.Unchecked
        End If

        If ld1 Is Nothing Then
            SelectNodeIndexValue = SelectNodeIndexValue
        Else
            ' Maps the ascending list index to tree order: with 5 levels, ld1 at index 1 becomes
            ' child 3.
            For h As Integer = 0 To existinglevels.Count - 1
                If existinglevels(h).mName = ld1.mName And existinglevels(h).mElevation = ld1.mElevation Then
                    SelectNodeIndexValue = existinglevels.Count - 1 - h
                    Exit For
                End If
            Next
        End If
        ' Negative values, such as DelFloor_Click's Id - 2, are clamped to the first child.
        If SelectNodeIndexValue < 0 Then
            SelectNodeIndexValue = 0
        End If
        ' With no levels the root has no children and nothing is focused.
        If TreeList1.Nodes(0).Nodes.Count > 0 Then
            TreeList1.SetFocusedNode(TreeList1.Nodes(0).Nodes(SelectNodeIndexValue))
            TreeList1.Appearance.FocusedCell.BackColor = System.Drawing.Color.SteelBlue

            Dim n As Integer = TreeList1.FocusedNode.Id
        End If


        TreeList1.EndUnboundLoad()
        TreeList1.ExpandAll()

    End Sub
    ''' <summary>
    ''' 判断层高和标高是否为空，为空提示
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsBoolen() As Boolean
        ' AddLevel stops when this returns False; the prompt asks for a storey height and focus
        ' returns to TxtCG.
        If TxtCG.Text Is Nothing Or TxtCG.Text Is "" Then

            MessageBox.Show("请输入层高", "添加楼层")
            TxtCG.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub LevelOrderBy()
        ' Sorts the floors by elevation, then renumbers them. If a grid row is ticked as first
        ' floor and a floor matches its bottom elevation and level name, numbering counts out from
        ' that floor; otherwise only floors with no number are filled in from their neighbours.
        ' Floor names are rebuilt from the numbers at the end.
        Dim ld As New RevitLibIxreVik.LevelDefinition
        '排序
        If existingFloorlevels.Count > 0 Then
            ' Same in-place bubble sort as the one used for existinglevels.
            For p As Integer = 0 To existingFloorlevels.Count - 1
                For s As Integer = 0 To existingFloorlevels.Count - p - 2
                    If existingFloorlevels(s + 1).mElevation < existingFloorlevels(s).mElevation Then
                        ld = existingFloorlevels(s)
                        existingFloorlevels(s) = existingFloorlevels(s + 1)
                        existingFloorlevels(s + 1) = ld
                        If p = existingFloorlevels.Count - 1 Then
                            ld = existingFloorlevels(s + 1)
                        End If
                    End If
                Next
            Next
        End If

        ' Only the first ticked row is used; if no floor matches it, istrip stays -1 and the
        ' neighbour-based branch runs.
        Dim istrip As Integer = -1
        For l As Integer = 0 To LevelGrid.RowCount - 1
            If CBool(LevelGrid.Rows(l).Cells(6).Value) = True Then
                For s As Integer = 0 To existingFloorlevels.Count - 1
                    If existingFloorlevels(s).mElevation = LevelGrid.Rows(l).Cells(3).Value And existingFloorlevels(s).mName = LevelGrid.Rows(l).Cells(8).Value Then
                        istrip = s
                        Exit For
                    End If
                Next

                Exit For
            End If
        Next
        '编号
        If istrip < 0 Then
            ' Number is held as text, and comparing it with Nothing is True for both Nothing and
            ' empty text, so only floors lacking a number are changed here.
            For k As Integer = 0 To existingFloorlevels.Count - 1
                If existingFloorlevels(k).Number = Nothing Then
                    ' A lone floor is simply numbered 1.
                    If existingFloorlevels.Count = 1 Then
                        existingFloorlevels(k).Number = 1
                    Else
                        ' A new lowest floor takes its upper neighbour's number, and everything
                        ' above moves up: ?, 1, 2, 3 gives 1 for the first, FloorListOrderby makes
                        ' 1, 1, 3, 4, then the neighbour becomes 2, giving 1, 2, 3, 4.
                        If k = 0 And existingFloorlevels.Count > 1 Then
                            '第一个Number小于第二个
                            existingFloorlevels(k).Number = existingFloorlevels(1).Number
                            If existingFloorlevels(k).Number = 0 Then
                                existingFloorlevels(k).Number = existingFloorlevels(k).Number + 1
                            End If

                            FloorListOrderby(existingFloorlevels(k).Number, True)
                            existingFloorlevels(1).Number = existingFloorlevels(1).Number + 1
                            If existingFloorlevels(1).Number = 0 Then
                                existingFloorlevels(1).Number = existingFloorlevels(1).Number + 1
                            End If

                        Else
                            '已有的Number大于正确值
                            If k = existingFloorlevels.Count - 1 Then
                                ' A new highest floor takes one more than the floor below,
                                ' skipping 0, so after -2, -1 it gets 1.
                                existingFloorlevels(k).Number = existingFloorlevels(k - 1).Number + 1
                                If existingFloorlevels(k).Number = 0 Then
                                    existingFloorlevels(k).Number = existingFloorlevels(k).Number + 1
                                End If
                            ElseIf k > 0 And k < existingFloorlevels.Count - 1 Then
                                ' A floor inserted between two others takes the upper neighbour's
                                ' number, and FloorListOrderby raises every number above it before
                                ' the neighbour is raised by one: 1, ?, 2, 3 becomes 1, 2, 2, 4,
                                ' then 1, 2, 3, 4.
                                existingFloorlevels(k).Number = existingFloorlevels(k + 1).Number
                                If existingFloorlevels(k).Number = 0 Then
                                    existingFloorlevels(k).Number = existingFloorlevels(k).Number + 1
                                End If
                                FloorListOrderby(existingFloorlevels(k).Number, True)
                                existingFloorlevels(k + 1).Number = existingFloorlevels(k + 1).Number + 1
                                If existingFloorlevels(k + 1).Number = 0 Then
                                    existingFloorlevels(k + 1).Number = existingFloorlevels(k + 1).Number + 1
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Else
            ' Counts outward from the first floor: with 5 floors and istrip = 2 the numbers become
            ' -2, -1, 1, 2, 3, so 0 never occurs.
            Dim s As Integer = -1
            For n As Integer = istrip - 1 To 0 Step -1
                existingFloorlevels(n).Number = s
                s = s - 1
            Next
            s = 1
            For n As Integer = istrip To existingFloorlevels.Count - 1
                existingFloorlevels(n).Number = s
                s = s + 1
            Next
        End If

        ' Names follow the numbers, e.g. number -1 gives "第-1层".
        For n = 0 To existingFloorlevels.Count - 1
            existingFloorlevels(n).FloorName = "第" + existingFloorlevels(n).Number + "层"
        Next

    End Sub


    ''' <summary>
    ''' bol True makes room for an inserted floor by raising every Number above the given one by 1.
    ''' False closes the gap after a removal by lowering them by 1, or, when the given one is below
    ''' 0, by raising every Number below it by 1. Either way, a value that lands
    ''' on 0 moves one step further. Example: removing 1 from -1, 1, 2, 3 leaves -1, 1, 2.
    ''' </summary>
    Public Sub FloorListOrderby(ByVal Number As Integer, ByVal bol As Boolean)
        ' Numbers are stored as text and are converted implicitly for these comparisons and sums.
        If bol = True Then
            For n As Integer = 0 To existingFloorlevels.Count - 1
                If existingFloorlevels(n).Number > Number Then
                    existingFloorlevels(n).Number = existingFloorlevels(n).Number + 1
                    If existingFloorlevels(n).Number = 0 Then
                        existingFloorlevels(n).Number = existingFloorlevels(n).Number + 1
                    End If
                End If
            Next
        Else
            Dim s As Integer = 1
            For n As Integer = 0 To existingFloorlevels.Count - 1
                ' For a negative removed number, only more negative numbers move up, so removing
                ' -1 from -3, -2, -1, 1 leaves -2, -1, 1. The removed entry itself is neither
                ' above nor below Number and stays unchanged, and the callers remove it after this
                ' call.
                If Number < 0 Then
                    If existingFloorlevels(n).Number < Number Then
                        existingFloorlevels(n).Number = existingFloorlevels(n).Number + s
                    End If
                ElseIf existingFloorlevels(n).Number > Number Then
                    existingFloorlevels(n).Number = existingFloorlevels(n).Number - s
                    If existingFloorlevels(n).Number = 0 Then
                        existingFloorlevels(n).Number = existingFloorlevels(n).Number - 1
                    End If
                End If
            Next
        End If

    End Sub

    Public Function SavePrj_Floor(ByRef levelsList As List(Of LevelDefinition)) As Boolean

        ' Fails with a message when any two levels share a name. Otherwise copies each floor's
        ' number and floor type onto its matching level, clears the number of every level that is
        ' not a floor, and hands back existinglevels itself.
        LevelGrid.ClearSelection()
        Dim str1 As String = Nothing
        Dim str2 As String = Nothing
        Dim k As Integer = 0
        For i As Integer = 0 To existinglevels.Count - 1
            str1 = existinglevels(i).mName
            For j As Integer = i + 1 To existinglevels.Count - 1

                str2 = existinglevels(j).mName
                ' Each duplicated pair adds 2; only whether k ends above 0 matters.
                If str1.Equals(str2) Then
                    k = k + 2
                End If
            Next
        Next
        If k > 0 Then
            MessageBox.Show("有些级别名称是重复")
            Return False
        End If

        For i As Integer = 0 To existinglevels.Count - 1
            Dim k2 As Integer = 0

            For k1 As Integer = 0 To existingFloorlevels.Count - 1

                If existinglevels(i).mName = existingFloorlevels(k1).mName And existinglevels(i).mElevation = existingFloorlevels(k1).mElevation Then
                    existinglevels(i).Number = existingFloorlevels(k1).Number
                    existinglevels(i).FloorType = existingFloorlevels(k1).FloorType
                    k2 = k2 + 1
                    Exit For
                End If
            Next
            If k2 = 0 Then
                ' Levels that are not floors end with Number Nothing, which marks them apart from
                ' floors.
                existinglevels(i).Number = Nothing
            End If
        Next

        ' The caller receives this control's list object, not a copy, so later changes made here
        ' show up in it.
        levelsList = existinglevels
        Return True

    End Function

    Private Sub BtnAddLevel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddLevel.Click

        AddLevel(True)

    End Sub

    Private Sub BtnDownAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDownAdd.Click

        AddLevel(False)

    End Sub

    Public Sub AddLevel(ByVal isUp As Boolean)

        ' Adds TxtCS copies of the focused tree level, above it when isUp is True and below it
        ' otherwise, spaced by the TxtCG storey height. Each copy goes into both lists as separate
        ' objects, gets a name no level holds yet, and is numbered through LevelOrderBy.
        Dim ld As New RevitLibIxreVik.LevelDefinition
        Dim updateName As String = Nothing
        If Not IsBoolen() Then

            Exit Sub
        End If
        Dim tn As DevExpress.XtraTreeList.Nodes.TreeListNode = TreeList1.FocusedNode
        If tn Is Nothing Then
            Exit Sub
        End If
        ' The root node was appended without a LevelDefinition tag, so focusing the root stops
        ' here.
        Dim ld1 As RevitLibIxreVik.LevelDefinition = TryCast(tn.Tag, RevitLibIxreVik.LevelDefinition)
        If ld1 Is Nothing Then
            Exit Sub
        End If

        ' CInt throws on non-numeric text; TxtCS_Leave reverts entries that are empty, not numeric
        ' or not positive.
        Dim value As Integer = CInt(TxtCS.Text.ToString)

        If ld1 IsNot Nothing Then
            '取完相同的个数之后，加载datagrid
            Dim d As Integer = 0
            Dim istrip As Integer = 0
            Dim h As Double

            ' Scans from the top for the focused level; if it is not found, d stays 0 and the
            ' lowest level becomes the base.
            For s As Integer = existinglevels.Count - 1 To 0 Step -1
                If existinglevels(s).mElevation = ld1.mElevation And existinglevels(s).mName = ld1.mName Then

                    d = s '位于负数楼层的个数
                    Exit For
                End If
                istrip = istrip + 1
            Next

            h = existinglevels(d).mElevation
            Dim k As Integer = 0
            Dim m As Integer = 1
            For i As Integer = 0 To value - 1
                updateName = ld1.mName
                Dim kk As New RevitLibIxreVik.LevelDefinition
                ' Offsets grow with m: from a base of 3.6 with storey height 3000 and two copies,
                ' going up gives 3.6 + 3.0 = 6.6 and 3.6 + 6.0 = 9.6, and going down gives 0.6 and
                ' -2.4.
                Dim dd As Double = System.Math.Abs(CDbl(TxtCG.Text) * m / 1000)

                If isUp = True Then
                    kk.mElevation = System.Math.Round((h + dd), 3)
                Else
                    kk.mElevation = System.Math.Round((h - dd), 3)
                End If

                ' Each pass starts from the focused level's name, and this ByRef overload steps
                ' the name with GetLevelName until no level holds it. Each copy is added to
                ' existinglevels below, so the next pass moves past it: "标高 2" may give "标高 3" and
                ' then "标高 4".
                LevelHeightAdd(updateName, k, isUp)
                kk.mName = updateName
                existingFloorlevels.Add(kk)
                ' Renumbers after every added floor, so the next pass already sees numbered
                ' neighbours.
                LevelOrderBy()
                ' A separate object from kk, so each list entry has its own elevation when
                ' LevelHeightAdd later shifts both.
                ld = New RevitLibIxreVik.LevelDefinition
                If isUp = True Then
                    ld.mElevation = System.Math.Round((h + dd), 3)
                Else
                    ld.mElevation = System.Math.Round((h - dd), 3)
                End If

                ld.mName = updateName
                existinglevels.Add(ld)

                m = m + 1
            Next
        Else
            MessageBox.Show("请先选择行！", "楼层添加")
            Exit Sub
        End If
        ' These values are only a fallback: NewListBoxAddCheckBox(ld) below refocuses the tree on
        ' ld, the last copy added, when it finds that copy in the list.
        If TreeList1.FocusedNode.Level = 0 Then
            SelectNodeIndexValue = 0
        Else
            If isUp = True Then
                SelectNodeIndexValue = TreeList1.FocusedNode.Id + CInt(TxtCS.Text.ToString())
            Else
                SelectNodeIndexValue = TreeList1.FocusedNode.Id - CInt(TxtCS.Text.ToString())
            End If
        End If

        ' The grid is rebuilt from the updated floor list, then the tree is rebuilt and focuses on
        ' ld.
        LevelGridBind(updateName)
        NewListBoxAddCheckBox(ld)
    End Sub
    Private Sub DelFloor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelFloor.Click

        Dim k As Integer = 0
        If TreeList1.FocusedNode Is Nothing Then
            Exit Sub
        End If
        Dim tn As DevExpress.XtraTreeList.Nodes.TreeListNode = TreeList1.FocusedNode()
        Dim ld As RevitLibIxreVik.LevelDefinition = TryCast(tn.Tag, RevitLibIxreVik.LevelDefinition)
        If ld Is Nothing Then
            Exit Sub
        End If
        ' Levels that carry an mElementId are refused with a message; only levels added in this
        ' panel can be deleted here.
        If ld.mElementId IsNot Nothing Then
            MsgBox("该标高只能到立面视图上删除", vbOKOnly + MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        ' Removes the first level with the same name and elevation. In the floor list, the numbers
        ' above it (or below it, if its number is negative) are closed up before the entry is
        ' removed.
        For n As Integer = 0 To existinglevels.Count - 1
            If existinglevels(n).mElevation = ld.mElevation And existinglevels(n).mName = ld.mName Then
                existinglevels.RemoveAt(n)
                Exit For
            End If
        Next
        For v As Integer = 0 To existingFloorlevels.Count - 1
            If existingFloorlevels(v).mElevation = ld.mElevation And existingFloorlevels(v).mName = ld.mName Then
                FloorListOrderby(existingFloorlevels(v).Number, False)
                existingFloorlevels.RemoveAt(v)
                Exit For
            End If
        Next

        ' The result may be negative; NewListBoxAddCheckBox clamps it to 0.
        SelectNodeIndexValue = TreeList1.FocusedNode.Id - 2

        ' An empty level list is refilled with one level at 0.0 named "第1层", so the tree keeps a
        ' child after the last deletion.
        If existinglevels.Count = 0 Then
            Dim ld1 As New RevitLibIxreVik.LevelDefinition
            ld1.mElevation = 0.0
            ld1.mName = "第1层"
            existinglevels.Add(ld1)
        End If
        LevelGridBind()
        NewListBoxAddCheckBox()
    End Sub


    Private Sub LevelGrid_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles LevelGrid.CellBeginEdit
        ' Captures the values from before the edit; CellEndEdit uses them to restore a rejected
        ' entry, to compute height changes and to locate the edited floor.
        PreValue = CStr(LevelGrid.CurrentCell.Value)
        If LevelGrid.Rows(e.RowIndex).Cells(1).Value IsNot Nothing Then
            UpdateFloorName = LevelGrid.Rows(e.RowIndex).Cells(8).Value.ToString
        End If

        PreHeight = CDbl(LevelGrid.Rows(e.RowIndex).Cells(3).Value.ToString)
    End Sub

    Private Sub LevelGrid_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LevelGrid.CellEndEdit

        ' Applies an edit to the storey height (column 2), bottom elevation (column 3) or number
        ' (column 0) to the lists, schedules a grid rebuild through the timer and rebuilds the
        ' tree at once; a rejected entry restores PreValue.
        SelectGivwIndexValue = LevelGrid.CurrentRow.Index

        ' The first-floor box is handled in LevelGrid_CellContentClick.
        If LevelGrid.CurrentCell.ColumnIndex = 6 Then Exit Sub
        isUpdateHeight = True
        If LevelGrid.CurrentCell.ColumnIndex = 2 Then

            If ValueCheckout(CStr(LevelGrid.CurrentCell.Value)) <> 1 Then
                MsgBox("输入不合法", vbOKOnly + MsgBoxStyle.Information, "提示")
                LevelGrid.CurrentCell.Value = PreValue
                isUpdateHeight = False
                Exit Sub
            End If

            ' Unchanged text makes no change: typing 3600 over 3600 does nothing.
            If LevelGrid.Rows(e.RowIndex).Cells(2).Value.ToString = PreValue Then
                isUpdateHeight = False
                Exit Sub
            End If
            Dim s As Integer = -1
            For i As Integer = 0 To LevelGrid.RowCount - 1
                If CBool(LevelGrid.Rows(i).Cells(6).Value) = True Then
                    s = i
                    Exit For
                End If
            Next
            ' A height edit needs the first-floor row to decide which way the levels shift.
            If s < 0 Then
                LevelGrid.CurrentCell.Value = PreValue
                MsgBox("请先选择首层！", vbOKOnly + MsgBoxStyle.Information, "提示")
                isUpdateHeight = False
                Exit Sub
            End If

            If ValueCheckout(CStr(LevelGrid.CurrentCell.Value)) <> 1 Then
                MsgBox("输入不合法", vbOKOnly + MsgBoxStyle.Information, "提示")
                LevelGrid.CurrentCell.Value = PreValue
                isUpdateHeight = False
                Exit Sub
            End If
            ' The change is in grid units (×1000), and LevelHeightAdd divides it by 1000: 3600 to
            ' 3900 gives 300, a shift of 0.3.
            Dim height As Double = CDbl(LevelGrid.Rows(e.RowIndex).Cells(2).Value.ToString) - CDbl(PreValue)
            Dim b As Boolean = True
            ' Rows run highest first, so a row at or above the first-floor row (index ≤ s) grows
            ' upward and moves the levels above its bottom, while a lower row grows downward and
            ' moves its own bottom and the levels below it.
            If e.RowIndex > s Then
                b = False 'e.RowIndex <= s的时候为True
            End If
            LevelHeightAdd(height, CDbl(LevelGrid.Rows(e.RowIndex).Cells(3).Value.ToString), b)
        End If

        If LevelGrid.CurrentCell.ColumnIndex = 3 Then

            If ValueCheckout(CStr(LevelGrid.CurrentCell.Value)) <> 1 Then
                MsgBox("输入不合法", vbOKOnly + MsgBoxStyle.Information, "提示")
                LevelGrid.CurrentCell.Value = PreValue
                isUpdateHeight = False
                Exit Sub
            End If

            ' The bottom elevation is editable only on row 1, and the change moves every level and
            ' floor together: changing 0 to 0.15 lifts 3.6 to 3.75.
            Dim c As Double = CDbl(LevelGrid.Rows(e.RowIndex).Cells(3).Value.ToString) - CDbl(PreValue)
            LevelHeightAdd(c)

        End If
        If LevelGrid.CurrentCell.ColumnIndex = 0 Then

            ' Zero is rejected because numbering skips 0.
            If Not IsNumeric(LevelGrid.CurrentCell.Value) OrElse CInt(LevelGrid.CurrentCell.Value) = 0 Then
                MsgBox("输入不合法", vbOKOnly + MsgBoxStyle.Information, "提示")
                LevelGrid.CurrentCell.Value = PreValue
                isUpdateHeight = False
                Exit Sub
            End If
            Dim p As Integer = 0
            Dim l As Integer = 0
            ' Finds the floor by PreHeight and UpdateFloorName from CellBeginEdit; if none
            ' matches, index 0 is used.
            For i As Integer = 0 To existingFloorlevels.Count - 1
                If existingFloorlevels(i).mElevation = PreHeight And existingFloorlevels(i).mName = UpdateFloorName Then
                    p = i
                    l = i
                    Exit For
                End If
            Next
            ' Renumbers outward from the edited floor, skipping 0: typing -1 on the third of four
            ' floors gives -3, -2, -1, 1.
            Dim s As Integer = CInt(LevelGrid.CurrentCell.Value)
            For i As Integer = p To 0 Step -1
                existingFloorlevels(i).Number = CStr(s)
                s = s - 1
                If s = 0 Then
                    s = s - 1
                End If
            Next
            s = CInt(LevelGrid.CurrentCell.Value)
            For i As Integer = l To existingFloorlevels.Count - 1
                existingFloorlevels(i).Number = CStr(s)
                s = s + 1
                If s = 0 Then
                    s = s + 1
                End If
            Next
        End If

        ' The grid is rebuilt on the timer's next tick, after this handler has returned.
        isUpdateHeight = False
        Timer1.Start()
        NewListBoxAddCheckBox()
    End Sub

    Public Sub LevelHeightAdd(ByVal value As Double, ByVal height As Double, ByVal b As Boolean)
        ' value is in grid units and is divided by 1000. Only levels that are also floors (same
        ' name, elevation equal to 3 decimals) move, and the floor entry moves by the same amount,
        ' so both lists stay matched. The test against height rounds the level's elevation to 2
        ' decimals.
        If b = True Then
            For i As Integer = 0 To existinglevels.Count - 1
                ' The current row's own level (column 8) is excluded, so its bottom stays put and
                ' only the levels above move: changing the height of the row at 3.6 by 300 moves
                ' 7.2 to 7.5.
                If (System.Math.Round(existinglevels(i).mElevation, 2) >= height) And existinglevels(i).mName <> LevelGrid.CurrentRow.Cells(8).Value Then
                    For k As Integer = 0 To existingFloorlevels.Count - 1

                        If System.Math.Round(existinglevels(i).mElevation, 3) = System.Math.Round(existingFloorlevels(k).mElevation, 3) And existinglevels(i).mName = existingFloorlevels(k).mName Then
                            existinglevels(i).mElevation = System.Math.Round(existinglevels(i).mElevation + (System.Math.Round(value / 1000, 3)), 3)

                            existingFloorlevels(k).mElevation = System.Math.Round(existingFloorlevels(k).mElevation + (System.Math.Round(value / 1000, 3)), 3)
                            Exit For
                        End If
                    Next
                End If
            Next
        Else
            For i As Integer = 0 To existinglevels.Count - 1
                ' Below the first floor the row's own level is included, so its bottom drops:
                ' raising the height of the row at -3.0 by 300 moves -3.0 to -3.3, and every lower
                ' floor level moves with it.
                If System.Math.Round(existinglevels(i).mElevation, 2) <= height Then
                    For k As Integer = 0 To existingFloorlevels.Count - 1
                        If System.Math.Round(existinglevels(i).mElevation, 3) = System.Math.Round(existingFloorlevels(k).mElevation, 3) And existinglevels(i).mName = existingFloorlevels(k).mName Then
                            existinglevels(i).mElevation = System.Math.Round(existinglevels(i).mElevation - (System.Math.Round(value / 1000, 3)), 3)

                            existingFloorlevels(k).mElevation = System.Math.Round(existingFloorlevels(k).mElevation - (System.Math.Round(value / 1000, 3)), 3)
                            Exit For
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    Public Sub LevelHeightAdd(ByVal value As Double)

        ' Shifts every level and every floor by value, which is already in elevation units,
        ' rounding to 3 decimals; unlike the other overload it does not check whether a level is a
        ' floor.
        For i As Integer = 0 To existinglevels.Count - 1

            existinglevels(i).mElevation = System.Math.Round(existinglevels(i).mElevation + value, 3)

        Next
        For k As Integer = 0 To existingFloorlevels.Count - 1

            existingFloorlevels(k).mElevation = System.Math.Round(existingFloorlevels(k).mElevation + value, 3)
        Next
    End Sub

    Public Sub LevelHeightAdd(ByRef name As String, ByRef Number As Integer, ByVal isUp As Boolean)

        ' Replaces name in place with the first name, stepping through GetLevelName, that no level
        ' holds: if "标高 1" and "标高 2" exist, "标高 1" becomes "标高 3". The recursion ends once
        ' GetLevelName yields a name that no level holds.
        For k As Integer = 0 To existinglevels.Count - 1
            If existinglevels(k).mName = name Then
                name = GetLevelName(name, isUp)
                LevelHeightAdd(name, Number, isUp)
            End If
        Next
    End Sub
    Public Function GetLevelName(ByVal name As String, ByVal isUp As Boolean) As String
        ' Steps the first run of digits in name by +1 when isUp is True and by -1 otherwise, keeps
        ' the text before and after it, and never produces 0. A "-" just before the digits makes
        ' the number negative, and a name without digits gets " 1" or " -1" appended.
        Dim leveleleName As String = ""
        Dim k As Integer = 1
        If isUp = False Then
            k = -1
        End If
        Dim num As Integer = 0
        Dim havenum As Boolean = False
        ' Characters before the first digit are copied, digits are accumulated into num, and the
        ' first non-digit after them, or the end of the name, emits the new number.
        For i As Integer = 1 To Len(name)
            Dim s As String = Mid(name, i, 1)
            If IsNumeric(s) Then
                If Not havenum Then
                    havenum = True
                    num = CInt(s)
                Else
                    num = num * 10 + CInt(s)
                End If
                If i = Len(name) Then

                    If leveleleName.Length > 0 Then
                        ' "B-1" stepped up: the "-" is removed from the prefix and num becomes -1;
                        ' -1 + 1 = 0 is skipped, giving "B1".
                        If Mid(leveleleName, Len(leveleleName), 1) = "-" Then
                            num = CInt("-" + CStr(num))
                            leveleleName = Mid(leveleleName, 1, Len(leveleleName) - 1)
                        End If
                    End If
                    ' "标高 2" stepped up gives "标高 3"; "标高 1" stepped down gives "标高 -1", since 0
                    ' is skipped.
                    leveleleName = leveleleName & IIf((num + k = 0), num + k + k, num + k)
                End If
            Else
                If havenum = True Then
                    If leveleleName.Length > 0 Then
                        If Mid(leveleleName, Len(leveleleName), 1) = "-" Then
                            num = CInt("-" + CStr(num))
                            leveleleName = Mid(leveleleName, 1, Len(leveleleName) - 1)
                        End If
                    End If
                    ' The rest of the name from this character on is kept unchanged: "F2a" stepped
                    ' down gives "F1a", and "A1B2" stepped up gives "A2B2".
                    leveleleName = leveleleName & IIf((num + k = 0), num + k + k, num + k) & Mid(name, i, (Len(name) - i + 1))
                    Exit For
                Else

                    leveleleName = leveleleName & s
                End If

            End If
        Next

        If havenum = False Then
            ' Without digits, "Level" stepped up gives "Level 1" and stepped down gives "Level
            ' -1".
            leveleleName = leveleleName & " " & k
        End If
        Return leveleleName

    End Function
    Private Function ValueCheckout(ByVal str As String) As Integer

        ' Returns 1 for any text IsNumeric accepts and -1 otherwise; used for grid columns 2 and
        ' 3.
        Dim t As String = Nothing '判断是否为非负数
        If IsNumeric(str) Then
            Return 1
        End If
        Return -1 '输入不合法
    End Function
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' One-shot: each tick while isUpdateHeight is True waits for the next tick, and the first
        ' tick after it is cleared rebuilds the grid and stops the timer.
        If isUpdateHeight Then
            Exit Sub
        End If

        LevelLoadBind()
        Timer1.Stop()
    End Sub
    Private Sub BtnUpdataName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdataName.Click
        ' Renames every level that is a floor to its floor name, e.g. "第2层", and copies its
        ' number; the floor entry takes the same name, so the two stay matched. Levels that are
        ' not floors get an empty number and a fresh "标高 n" name that no level holds.
        Dim b As Boolean = False
        For i As Integer = 0 To existinglevels.Count - 1

            b = False
            For m As Integer = 0 To existingFloorlevels.Count - 1
                Dim v As Integer = 1
                Dim h As LevelDefinition = existingFloorlevels(m)

                ' The match survives the rename because both entries take h.FloorName and keep
                ' their elevation.
                If existinglevels(i).mElevation = h.mElevation And existinglevels(i).mName = h.mName Then

                    existinglevels(i).mName = h.FloorName
                    existinglevels(i).Number = h.Number
                    existingFloorlevels(m).mName = h.FloorName

                    b = True
                End If

            Next
            ' An empty number marks a level that is not a floor for the two loops below.
            If b = False Then
                existinglevels(i).Number = ""
            End If

        Next
        Dim l As New Collection
        For n As Integer = 0 To existinglevels.Count - 1
            Dim v As Integer = 1
            Dim h As LevelDefinition = existinglevels(n)
            For m As Integer = 0 To existinglevels.Count - 1
                ' A non-floor level whose name another level shares is first renamed to "aaa" plus
                ' its index, so no duplicate names remain before new names are chosen.
                If existinglevels(m).mName = h.mName And existinglevels(m).Number = "" And n <> m Then
                    existinglevels(m).mName = "aaa" + CStr(m)
                    l.Add(m.ToString)
                End If

            Next
        Next
        For n As Integer = 0 To existinglevels.Count - 1
            ' Each non-floor level gets the first "标高 n" name that no level holds, its own current
            ' name included: with "标高 1" and "标高 2" in use it becomes "标高 3".
            If existinglevels(n).Number Is Nothing OrElse existinglevels(n).Number.Length = 0 Then
                Dim s As String = "标高 1"
                LevelHeightAdd(s, 0, True)
                existinglevels(n).mName = s
            End If
        Next
        isUpdateName = True
        LevelGridBind()
        NewListBoxAddCheckBox()
    End Sub
    Private Sub BtnClearFloor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClearFloor.Click
        ' Once FirstBool is False, the empty floor list yields an empty grid rather than a rebuild
        ' from all levels, and the tree is redrawn with no floor ticks.
        existingFloorlevels.Clear()
        LevelGridBind()
        NewListBoxAddCheckBox()
    End Sub

    Private Sub LevelGrid_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LevelGrid.CellContentClick
        ' Handles the first-floor box. Ticking it renumbers all floors around the row's floor, and
        ' every click in that column clears the box on all other rows, so at most one row stays
        ' ticked.
        If LevelGrid.CurrentCell Is Nothing Then Exit Sub
        SelectGivwIndexValue = LevelGrid.CurrentRow.Index

        UpdateFloorName = CStr(LevelGrid.CurrentRow.Cells(8).Value)

        If LevelGrid.CurrentCell.ColumnIndex = 6 Then

            If LevelGrid.CurrentCell.EditedFormattedValue = True Then
                Dim p As Integer = 0
                Dim l As Integer = 0
                ' The floor is found with PreHeight from the last CellBeginEdit and this row's
                ' level name; with no match, index 0 (the lowest floor) is used.
                For i As Integer = 0 To existingFloorlevels.Count - 1
                    If existingFloorlevels(i).mElevation = PreHeight And existingFloorlevels(i).mName = UpdateFloorName Then
                        p = i
                        l = i
                        Exit For
                    End If
                Next
                ' Counts outward from this floor, skipping 0: ticking the third of five floors
                ' gives -2, -1, 1, 2, 3.
                Dim s As Integer = 1
                For i As Integer = p To 0 Step -1
                    existingFloorlevels(i).Number = CStr(s)
                    s = s - 1
                    If s = 0 Then
                        s = s - 1
                    End If
                Next
                s = 1
                For i As Integer = l To existingFloorlevels.Count - 1
                    existingFloorlevels(i).Number = CStr(s)
                    s = s + 1
                    If s = 0 Then
                        s = s + 1
                    End If
                Next
                Timer1.Start()
                NewListBoxAddCheckBox()
            End If
            For i As Integer = 0 To LevelGrid.Rows.Count - 1
                If i <> LevelGrid.CurrentRow.Index Then
                    LevelGrid.Rows(i).Cells(6).Value = False
                End If
            Next
        End If
        ' Keeps the clicked row selected after the other boxes change.
        LevelGrid.Rows(SelectGivwIndexValue).Cells(0).Selected = True
    End Sub
    Private Sub TxtSwdp_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtSwdp.Leave

        ' An empty or invalid entry returns to PreValue, captured in TxtSwdp_Enter; a valid entry
        ' is rewritten through CDbl, so "-0.50" becomes "-0.5".
        Select Case Value_Checkout(TxtSwdp.Text)

            Case -1
                MsgBox("室外地坪输入不合法,须为数字！", vbOKOnly + MsgBoxStyle.Information, "提示")
                TxtSwdp.Text = PreValue
            Case 0
                MsgBox("室外地坪输入不能为空", vbOKOnly + MsgBoxStyle.Information, "提示")
                TxtSwdp.Text = PreValue
            Case 1
                ' Value_Checkout passes text such as "1.2.3" whose characters are all allowed;
                ' IsNumeric rejects it here.
                If Not IsNumeric(TxtSwdp.Text) Then
                    MsgBox("室外地坪数据类型不对,须为正值！", vbOKOnly + MsgBoxStyle.Information, "提示")
                    TxtSwdp.Text = PreValue
                Else
                    TxtSwdp.Text = CDbl(TxtSwdp.Text)


                End If
        End Select
    End Sub
    ''' <summary>
    '''输入值合法性检查0空，1合法，-1非法
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Value_Checkout(ByVal str As String) As Integer
        ' A "-" after the first character hits the empty branch and falls through to -1, so a
        ' minus is allowed only at the start: "-0.5" returns 1, while "0.5-" and "1a" return -1.
        Dim t As String = Nothing
        Dim i As Integer = 0 '判断是否为非负数
        t = Trim(str)
        If t = "" Then
            Return 0
        ElseIf t.LastIndexOf("-") > 0 Then
        ElseIf True Then
            For i = 0 To t.Length - 1
                If Not (Char.IsDigit(t(i)) Or t(i) = "-"c Or t(i) = "."c) Then
                    Return -1
                End If
            Next
            Return 1
        End If
        Return -1 '输入不合法
    End Function


    Private Function Value_Checkout1(ByVal str As String) As Integer
        ' Same checks without "-" in the allowed set, so any minus sign gives -1: "3.5" returns 1
        ' and "-3" returns -1.
        Dim t As String = Nothing
        Dim i As Integer = 0 '判断是否为非负数
        t = Trim(str)
        If t = "" Then
            Return 0
        ElseIf t.LastIndexOf("-") > 0 Then
        ElseIf True Then
            For i = 0 To t.Length - 1
                If Not (Char.IsDigit(t(i)) Or t(i) = "."c) Then
                    Return -1
                End If
            Next
            Return 1
        End If
        Return -1 '输入不合法
    End Function

    Private Sub TxtSwdp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtSwdp.Enter
        ' PreValue is shared with the other boxes and with grid edits, so it holds the value
        ' captured by the most recent Enter or CellBeginEdit.
        PreValue = TxtSwdp.Text
    End Sub

    Private Sub TxtCG_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtCG.Leave
        ' The storey height must be a non-negative number; a rejected entry returns to the value
        ' held when the box was entered.
        Select Case Value_Checkout1(TxtCG.Text)
            Case -1
                MsgBox("层高输入不合法,须为正值！", vbOKOnly + MsgBoxStyle.Information, "提示")
                TxtCG.Text = PreValue
            Case 0
                MsgBox("层高输入不能为空", vbOKOnly + MsgBoxStyle.Information, "提示")
                TxtCG.Text = PreValue
            Case 1
                If Not IsNumeric(TxtCG.Text) Then
                    MsgBox("层高数据类型不对,须为正值！", vbOKOnly + MsgBoxStyle.Information, "提示")
                    TxtCG.Text = PreValue
                Else
                    TxtCG.Text = CDbl(TxtCG.Text)

                End If
        End Select

    End Sub

    Private Sub TxtCG_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtCG.Enter
        PreValue = TxtCG.Text
    End Sub

    Private Sub TxtCS_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtCS.Leave
        Select Case Value_Checkout1(TxtCS.Text)
            Case -1
                MsgBox("相同数输入不合法,须为正值！", vbOKOnly + MsgBoxStyle.Information, "提示")
                TxtCS.Text = PreValue
            Case 0
                MsgBox("相同数输入不能为空!", vbOKOnly + MsgBoxStyle.Information, "提示")
                TxtCS.Text = PreValue
            Case 1
                If Not IsNumeric(TxtCS.Text) Then
                    MsgBox("相同数数据类型不对,须为正值！", vbOKOnly + MsgBoxStyle.Information, "提示")
                    TxtCS.Text = PreValue
                ElseIf IsNumeric(TxtCS.Text) Then
                    ' Zero is rejected here as well. CInt rounds, so "0.4" is rejected, while
                    ' "2.5" passes and AddLevel later reads it as 2.
                    If CInt(TxtCS.Text) <= 0 Then
                        MsgBox("相同数数据类型不对,须为正值！", vbOKOnly + MsgBoxStyle.Information, "提示")
                        TxtCS.Text = PreValue
                    End If
                End If
        End Select

    End Sub

    Private Sub TxtCS_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtCS.Enter
        PreValue = TxtCS.Text
    End Sub

    Private Sub CheckNode(ByVal Node As TreeNode, ByVal state As Boolean)
        ' Sets every descendant of a Windows Forms TreeNode to state, depth first; each child
        ' passes its own new state on to its children.
        If Node.Nodes.Count = 0 Then Exit Sub
        For i As Integer = 0 To Node.Nodes.Count - 1
            Node.Nodes(i).Checked = state
            Dim Node1 As TreeNode = Node.Nodes(i)
            If Node1.Nodes.Count > 0 Then CheckNode(Node1, Node1.Checked)
        Next
    End Sub

    Private Sub TreeList1_AfterCheckNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList1.AfterCheckNode
        ' Passes the changed node's state to ControlHelper.TreeTool for its children and its
        ' parents, then walks every level node and brings existingFloorlevels in line with the
        ' ticks.
        ControlHelper.TreeTool.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        ControlHelper.TreeTool.SetCheckedParentNodes(e.Node, e.Node.CheckState)
        For Each tn As DevExpress.XtraTreeList.Nodes.TreeListNode In TreeList1.Nodes
            For Each node1 As DevExpress.XtraTreeList.Nodes.TreeListNode In tn.Nodes
                ' Only the root's children are walked, and their tags are the levels set in
                ' NewListBoxAddCheckBox.
                Dim ld As RevitLibIxreVik.LevelDefinition = DirectCast(node1.Tag, RevitLibIxreVik.LevelDefinition)
                If node1.Checked = True Then
                    ' A new copy is added rather than the tree's level object, so the floor and
                    ' level entries stay separate objects.
                    Dim ld1 As New RevitLibIxreVik.LevelDefinition

                    ld1.FloorType = ld.FloorType

                    ld1.mName = ld.mName
                    ld1.mElevation = ld.mElevation
                    Dim r As Integer = 0
                    For t As Integer = 0 To existingFloorlevels.Count - 1
                        If existingFloorlevels(t).mName = ld1.mName And existingFloorlevels(t).mElevation = ld1.mElevation Then
                            r = r + 1
                            Exit For
                        End If
                    Next
                    ' Only ticked levels missing from the floors are added; LevelOrderBy then
                    ' sorts them and numbers the new floor from its neighbours.
                    If r = 0 Then
                        existingFloorlevels.Add(ld1)
                        LevelOrderBy()
                    End If

                Else
                    ' An unticked level that is a floor has the numbers around it closed up and is
                    ' then removed.
                    For k As Integer = 0 To existingFloorlevels.Count - 1
                        If existingFloorlevels(k).mName = ld.mName And existingFloorlevels(k).mElevation = ld.mElevation Then
                            FloorListOrderby(existingFloorlevels(k).Number, False)
                            existingFloorlevels.RemoveAt(k)
                            Exit For
                        End If
                    Next
                End If
            Next
        Next
        ' Only the grid is rebuilt; the tree already shows the new ticks.
        LevelGridBind()
    End Sub
    Private Sub LevelGrid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LevelGrid.CurrentCellChanged
        ' Focuses the tree node whose text equals "(bottom) level name" built from the current
        ' row, the same form that NewListBoxAddCheckBox uses; rows missing either value are
        ' ignored.
        If LevelGrid.CurrentRow Is Nothing Then Exit Sub
        If LevelGrid.CurrentRow.Cells(8).Value Is Nothing OrElse LevelGrid.CurrentRow.Cells(3).Value Is Nothing Then
            Exit Sub
        End If
        Dim s As String = "(" + LevelGrid.CurrentRow.Cells(3).Value.ToString + ") " + LevelGrid.CurrentRow.Cells(8).Value.ToString
        For Each tn As DevExpress.XtraTreeList.Nodes.TreeListNode In Me.TreeList1.Nodes(0).Nodes
            Dim v As String = tn.GetValue(0).ToString
            If v = s Then
                Me.TreeList1.FocusedNode = tn
                Exit For
            End If
        Next

    End Sub
    Private Sub TreeList1_FocusedNodeChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles TreeList1.FocusedNodeChanged
        ' The reverse link: selects and scrolls to the grid row whose "(bottom) level name" text
        ' equals the focused node's text; the root or a node with no match changes nothing.
        If TreeList1.FocusedNode Is Nothing Then
            Exit Sub
        End If
        Dim s As String = TreeList1.FocusedNode.GetValue(0).ToString
        For r As Integer = 0 To LevelGrid.RowCount - 1

            If LevelGrid.Rows(r).Cells(3).Value Is Nothing OrElse LevelGrid.Rows(r).Cells(8).Value Is Nothing Then
                Continue For
            End If
            Dim v As String = "(" + LevelGrid.Rows(r).Cells(3).Value.ToString + ") " + LevelGrid.Rows(r).Cells(8).Value.ToString

            If s = v Then
                ' Only the selection and scroll position change here, not the grid's current cell.
                LevelGrid.ClearSelection()
                LevelGrid.Rows(r).Selected = True
                LevelGrid.FirstDisplayedScrollingRowIndex = r
                Exit For
            End If
        Next


    End Sub
End Class
End Namespace
