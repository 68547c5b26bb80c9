Imports Func

' The members of the report window that its callers and its other halves use and the first commit lacks, written
' from them: the open flag and start that DllAddClass.LoadReport uses, the report selection that SetGuiZeForm and
' ViewClass read, the component tree and its click, the tab handlers, and the bill-item (分部) tab's loader.
Partial Public Class ChaKanForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True while no report window is open; LoadReport opens one only then and clears it, closing sets it back.
    ''' </summary>
    Public Shared isShow As Boolean = True
    ''' <summary>
    ''' The floors (floorFromTo) and component classes (keyed by name) chosen in SetGuiZeForm; the views keep only
    ''' these when 按控制显示 is checked.
    ''' </summary>
    Public Shared floorCol As New Collection
    Public Shared gjNameCol As New Collection

    ''' <summary>
    ''' The calculation-book mode of the project (prj_project.mode): 0 normal, other values the quota book.
    ''' </summary>
    Private mode As Integer

    ''' <summary>
    ''' Keeps the main window's paper and floor boxes, which a located row switches to its own paper.
    ''' </summary>
    Public Sub init(ByRef combopaper As ToolStripComboBox, ByRef combofloor As ToolStripComboBox)
        Me.ComboPaperType = combopaper
        Me.combofloor = combofloor
    End Sub

    Private Sub ChaKanForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        GetMode(mode)
        TreeGouJian_load()
        Load_ComboBoxType()
        Load_TextBoxJZMJ()
    End Sub

    Private Sub ChaKanForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        isShow = True
    End Sub

    ''' <summary>
    ''' The component tree: 所有构件, then each component type of pub_cpt_type with its classes of pub_cpt_class.
    ''' </summary>
    Private Sub TreeGouJian_load()
        TreeGouJian.Nodes.Clear()
        Dim rootNode As TreeNode = TreeGouJian.Nodes.Add("所有构件")
        Dim mds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara("select id,cpttype from pub_cpt_type order by id", mds, "查询构件类型出错") Then Exit Sub
        For Each rw As DataRow In mds.Tables(0).Rows
            Dim nd As TreeNode = rootNode.Nodes.Add(rw("cpttype"))
            Dim cds As DataSet = Nothing
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(rw("id"))
            If Not g_db.QueryInterfacePara("select typename from pub_cpt_class where pid=?", cds, "查询构件类别出错") Then Continue For
            For Each crw As DataRow In cds.Tables(0).Rows
                nd.Nodes.Add(crw("typename"))
            Next
        Next
        rootNode.Expand()
    End Sub

    Private Sub TreeGouJian_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeGouJian.NodeMouseClick
        TreeGouJian.SelectedNode = e.Node
        SelectGj(e.Node)
    End Sub

    ''' <summary>
    ''' Shows the formulas of the clicked component class, or of every class below the clicked node.
    ''' </summary>
    Private Sub SelectGj(ByVal node As TreeNode)
        For i As Integer = 0 To TreeGouJian.Nodes.Count - 1
            TreeGouJian.Nodes(i).BackColor = Color.White
            If TreeGouJian.Nodes(i).Nodes.Count <> 0 Then SetColor(TreeGouJian.Nodes(i))
        Next
        node.BackColor = Color.SkyBlue

        Dim classname() As String = Nothing
        If node.Nodes.Count = 0 Then
            ReDim classname(0)
            classname(0) = node.Text
        Else
            AddClassName(node, classname)
        End If

        Dim show As New Func.MarqueeProgressClass
        Try
            show.StartProgress("正在取数据")
            GetResultsOnce()
            Dim gjview As New GjView
            gjview.allCol = gjqddeCol
            gjview.init(TreeGJFormula, gjQdDeList, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, addfloorcol)
            If isGjFirst Then
                gjview.DataInsert(CheckFs.Checked, CheckZero.Checked, CheckFloor.Checked, CheckGridCom.Checked)
                isGjFirst = False
            End If
            gjview.GetGoujianResult(classname, CheckTz.Checked)
        Finally
            show.EndProgress()
        End Try
    End Sub

    ''' <summary>
    ''' Appends the texts of all leaves under pnode, depth first.
    ''' </summary>
    Private Sub AddClassName(ByVal pnode As TreeNode, ByRef classname() As String)
        For i As Integer = 0 To pnode.Nodes.Count - 1
            If pnode.Nodes(i).Nodes.Count = 0 Then
                If classname Is Nothing Then
                    ReDim classname(0)
                Else
                    ReDim Preserve classname(classname.Length)
                End If
                classname(classname.Length - 1) = pnode.Nodes(i).Text
            Else
                AddClassName(pnode.Nodes(i), classname)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resets the highlight of every node below node.
    ''' </summary>
    Private Sub SetColor(ByVal node As TreeNode)
        For i As Integer = 0 To node.Nodes.Count - 1
            node.Nodes(i).BackColor = Color.White
            If node.Nodes(i).Nodes.Count <> 0 Then SetColor(node.Nodes(i))
        Next
    End Sub

    Private Sub TabZong_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabZong.SelectedIndexChanged
        Select Case TabZong.SelectedIndex
            Case 1
                TabControl2()
            Case 2
                TabConTroCuos_select()
            Case 3
                TabControDORLETOR_select()
            Case 4
                TabControlZS_select()
            Case 5
                TabControlMCD_select()
        End Select
    End Sub

    Private Sub TabFbFormula_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabFbFormula.SelectedIndexChanged
        TabControl2()
    End Sub

    Private Sub TabControCuos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControCuos.SelectedIndexChanged
        TabConTroCuos_select()
    End Sub

    ''' <summary>
    ''' Builds the tree of the selected bill-item (分部) tab the first time it is shown, as TabConTroCuos_select does
    ''' for the measure tabs.
    ''' </summary>
    Private Sub TabControl2()
        If TabFbFormula.SelectedIndex = 0 Then
            GRBFbqd.Text = "分部清单计算式子"
            If FbQdIsLoad = True Then Exit Sub
            FbQdIsLoad = True
            Dim show As New Func.MarqueeProgressClass
            Try
                show.StartProgress("正在取数据")
                GetResultsOnce()
                Dim fbqdview As New FbQdView
                fbqdview.init(TreeFbQdFormula, fbQdList, qdkResultCol, sgqdkResultCol, addfloorcol)
                If isFbQdFirst Then
                    fbqdview.DataInsert(CheckFs.Checked, CheckZero.Checked, CheckFloor.Checked, CheckGridCom.Checked)
                    isFbQdFirst = False
                End If
                fbqdview.AddFbQdTree(fbqdview.list, CheckTz.Checked)
            Finally
                show.EndProgress()
            End Try
        ElseIf TabFbFormula.SelectedIndex = 1 Then
            GRBFbqd.Text = "分部定额计算式子"
            If FbQdDeIsload = True Then Exit Sub
            FbQdDeIsload = True
            Dim show As New Func.MarqueeProgressClass
            Try
                show.StartProgress("正在取数据")
                GetResultsOnce()
                Dim fbqdDeview As New FbQdDeView
                fbqdDeview.init(TreeFbDeFormual, fbQdDeList, qdkResultCol, DekResultCol, sgqdkResultCol, sgDekResultCol, addfloorcol)
                If isFbQdDEFirst Then
                    fbqdDeview.DataInsert(CheckFs.Checked, CheckZero.Checked, CheckFloor.Checked, CheckGridCom.Checked)
                    isFbQdDEFirst = False
                End If
                fbqdDeview.AddFbQdDeTree(fbqdDeview.list, CheckTz.Checked)
            Finally
                show.EndProgress()
            End Try
        ElseIf TabFbFormula.SelectedIndex = 2 Then
            GRBFbqd.Text = "分部定额计价计算式子"
            If fbDeJJIsload = True Then Exit Sub
            fbDeJJIsload = True
            Dim show As New Func.MarqueeProgressClass
            Try
                show.StartProgress("正在取数据")
                GetResultsOnce()
                Dim fbdejjview As New FbDeJJView
                fbdejjview.init(TreeDEJJ, fbDeList, DekResultCol, sgDekResultCol)
                If isFbDeFirst Then
                    fbdejjview.DataInsert(CheckFs.Checked, CheckZero.Checked, CheckFloor.Checked, CheckGridCom.Checked)
                    isFbDeFirst = False
                End If
                fbdejjview.AddTree(fbdejjview.list)
            Finally
                show.EndProgress()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The result sets are read from the project once per window, for whichever tab asks first.
    ''' </summary>
    Private Sub GetResultsOnce()
        If isFirst Then
            Dim getdata As New GetDataClass
            getdata.GetDataResluts(mode, qdkResultCol, DekResultCol, CsqdResultcol, CsdeResultCol, sgqdkResultCol, sgDekResultCol, sgCsqdResultcol, sgCsdeResultCol, addfloorcol)
            isFirst = False
        End If
    End Sub
End Class
