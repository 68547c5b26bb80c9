Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms

''' <summary>
''' The window of 布置土方 (BaseTF) and 布置基坑开挖 (BaseJKKW), which the tree lacked; written from its callers
''' (AutoTF, BaseDraw) with what they read. Its buttons raise an ExternalEvent, so AutoTF does the work in Revit's
''' API context. Heights are kept as the callers read them: m_DPBG in mm, m_DBG in m (or "基础下表面"/"垫层下表面"),
''' m_QDSD as "自垫层下表面", "自基础下表面" or m, m_QPGD, m_GZMK and m_JKKW_H in mm, m_FPXS as "a:b".
''' </summary>
Public Class BaseTFForm
    Private m_doc As Document
    Public m_selectNodeNames As New List(Of String)
    Public m_bPickObject As Boolean = False
    Public m_bDraw As Boolean = False
    Public m_DPBG As Integer = 0
    Public m_DBG As String = ""
    Public m_QDSD As String = ""
    Public m_QPGD As Integer = 0
    ' Shared as BaseDraw reads them without a window, so the last accepted values fill the next window. The starting
    ' values (300 mm working width, slope 1:0.5, 三类土) are chosen here.
    Public Shared m_bJKKW As Boolean = False
    Public Shared m_GZMK As Integer = 300
    Public Shared m_GZMK_1 As Integer = 300
    Public Shared m_GZMK_2 As Integer = 300
    Public Shared m_FPXS As String = "1:0.5"
    Public Shared m_TRLB As String = "三类土"
    Public Shared m_JKKW_H As Integer = 0
    Public m_Handler As AutoTF
    Public m_ExEvent As ExternalEvent
    Private bStart As Boolean = False

    ''' <summary>
    ''' Creates the handler and event the buttons raise, lists the classified elements by name and fills the boxes.
    ''' bJKKW selects the pit-excavation setup (manual drawing and the bottom elevation box).
    ''' </summary>
    Public Function Init(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal bJKKW As Boolean) As Boolean
        m_doc = doc
        m_bJKKW = bJKKW
        m_Handler = New AutoTF()
        m_Handler.TfForm = Me
        m_Handler.m_funName = If(bJKKW, "JKKW", "TF")
        m_ExEvent = ExternalEvent.Create(m_Handler)

        Dim elems As New List(Of Element)
        For Each kv In ComponentFunctionLib.GetElementClass.GetAllElementDic()
            elems.AddRange(kv.Value)
        Next
        elems.AddRange(New FilteredElementCollector(doc).OfClass(GetType(DirectShape)).ToElements())
        Dim node As TreeNode = TreeView1.Nodes("DJCT")
        For Each e As Element In elems
            If node.Nodes.ContainsKey(e.Name) Then Continue For
            node.Nodes.Add(e.Name, e.Name).Checked = True
        Next

        ' the soil classes of the project's calculation settings (014 CalcSetUserCtrl)
        ComboBox1.Items.AddRange(New Object() {"中型土", "三类土", "88定额三类土", "四类估", "一、二类土", "三类土（接触能）", "普通硬", "坚硬土", "中密卵石砾石"})
        ComboBox1.Text = m_TRLB
        ' the slope, depth, working-width and level lists below, and their defaults, are chosen here (the boxes are editable)
        ComboBox2.Items.AddRange(New Object() {"1:0.33", "1:0.5", "1:0.67", "1:0.75", "1:1"})
        ComboBox2.Text = m_FPXS
        ComboBox3.Items.AddRange(New Object() {"1200", "1500", "2000"})
        ComboBox3.Text = "1500"
        ComboBox4.Items.AddRange(New Object() {"200", "300", "400", "800"})
        m_GZMK = If(bJKKW, m_GZMK_2, m_GZMK_1)
        ComboBox4.Text = m_GZMK
        ComboBox5.Items.AddRange(New Object() {"0", "-0.3", "-0.45"})
        ComboBox5.Text = "0"
        ComboBox6.Items.AddRange(New Object() {"自垫层下表面", "自基础下表面"})
        ComboBox6.Text = "自垫层下表面"
        ComboBox7.Items.AddRange(New Object() {"垫层下表面", "基础下表面"})
        ComboBox7.Text = "垫层下表面"
        ComboBox8.Items.Add("随楼层底标高")
        ComboBox8.Text = "随楼层底标高"
        ' Drawing an outline and its bottom elevation belong to the pit excavation only.
        BtnDraw.Visible = bJKKW
        Label8.Visible = bJKKW
        ComboBox8.Visible = bJKKW
        bStart = True
        Return True
    End Function

    ''' <summary>
    ''' Takes the boxes into the fields the handler reads (the drawn path reads its own in AutoTF.GetJkkwData).
    ''' False after a message when a number box holds no number.
    ''' </summary>
    Private Function GetFormData() As Boolean
        For Each cb As ComboBox In {ComboBox3, ComboBox4, ComboBox5}
            If Not IsNumeric(cb.Text) Then
                MsgBox("请输入数字！", , "提示")
                Return False
            End If
        Next
        m_TRLB = ComboBox1.Text
        m_FPXS = ComboBox2.Text
        m_QPGD = CInt(ComboBox3.Text)
        m_GZMK = CInt(ComboBox4.Text)
        If m_bJKKW Then
            m_GZMK_2 = m_GZMK
        Else
            m_GZMK_1 = m_GZMK
        End If
        m_DPBG = CInt(CDbl(ComboBox5.Text) * 1000)
        m_QDSD = ComboBox6.Text
        m_DBG = ComboBox7.Text
        GetSelectNode()
        Return True
    End Function

    Private Sub BtnAuto_Click(sender As Object, e As EventArgs) Handles BtnAuto.Click
        If Not GetFormData() Then Return
        m_bDraw = False
        m_bPickObject = False
        m_ExEvent.Raise()
    End Sub

    Private Sub BtnPick_Click(sender As Object, e As EventArgs) Handles BtnPick.Click
        If Not GetFormData() Then Return
        m_bDraw = False
        m_bPickObject = True
        m_ExEvent.Raise()
    End Sub

    Private Sub BtnDraw_Click(sender As Object, e As EventArgs) Handles BtnDraw.Click
        m_bDraw = True
        m_bPickObject = False
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Collects the text of each checked child under DJCT.
    ''' </summary>
    Public Sub GetSelectNode()
        m_selectNodeNames.Clear()
        For Each n As TreeNode In TreeView1.Nodes("DJCT").Nodes
            If n.Checked Then m_selectNodeNames.Add(n.Text)
        Next
    End Sub

    Private Sub TreeView1_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterCheck
        If bStart = False Then Return
        bStart = False
        If e.Node.Level = 0 Then
            For Each n As TreeNode In e.Node.Nodes
                n.Checked = e.Node.Checked
            Next
        Else
            Dim pnode As TreeNode = e.Node.Parent
            pnode.Checked = pnode.Nodes.Cast(Of TreeNode)().All(Function(n) n.Checked)
        End If
        bStart = True
    End Sub

    Private Sub BaseTFForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        FuncIxreVik.PubModule.m_Handler.RestoreData()
    End Sub
End Class
