' Shows a modeless form for picking rebar to run an avoidance check on, and passes the chosen
' elements to an external event handler. `init` builds a fresh 3D view in which every rebar is
' drawn solid and unobscured, and only then shows the form. Elements come from one of two paths.
' `Button1` picks them directly in the model. `Button2` uses the checked floors in `TreeList1` and
' the checked rebar categories in `TreeList2`. Both paths copy the combo-box value, the element
' list, the view and the `check` mode into shared fields of `AvoidanceCheckReportClass`, then
' raise the event, because a modeless form cannot change the model itself.
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraTreeList.Nodes
Imports RebarFunc.PubModule
Imports RevitGeometryLib
Imports RevitLib
Imports RevitLib.GetRevitElementClass
Imports RevitLib.RevitDBOClass
Imports SqlDbOperating.SqlPublicModule
Public Class AvoidanceCheckForm
    ''' <summary>
    ''' Shared across instances: set when any form loads and cleared when it closes.
    ''' </summary>
    Public Shared IsOpen As Boolean = False
    ''' <summary>
    ''' Combo-box text captured on click, so an invalid entry can be rolled back when focus leaves.
    ''' </summary>
    Dim OldValue As String
    Public m_UIdoc As UIDocument
    Public V3D As View3D
    Public m_Event As ExternalEvent
    ''' <summary>
    ''' The external event must be created here, in a valid API context; the form's own button
    ''' handlers could not create it later.
    ''' </summary>
    Public Shared Sub init(UIdoc As UIDocument)
        Dim frm As New AvoidanceCheckForm()

        frm.m_Event = ExternalEvent.Create(New AvoidanceCheckReportClass)


        Dim tsc As New Transaction(m_doc, "创建三维视图")
        Dim strName As String = AvoidanceAdjustmentClass.GetNewViewName("避让3D")

        frm.V3D = Part3DViewClass.Create3DView(m_doc, strName, True)
        tsc.Start()
        frm.V3D.DisplayStyle = DisplayStyle.HLR
        frm.V3D.DetailLevel = ViewDetailLevel.Fine
        ' Every rebar in the document is affected, not only the rebar that will be checked.
        Dim elems As List(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(Rebar)).ToElements()
        For Each elem In elems
            CType(elem, Rebar).SetSolidInView(frm.V3D, True)
            CType(elem, Rebar).SetUnobscuredInView(frm.V3D, True)
        Next
        tsc.Commit()
        frm.m_UIdoc = UIdoc
        frm.Show(System.Windows.Forms.Control.FromHandle(FuncIxreVik.PubModule.pub_handle))

    End Sub
    Private Sub AvoidanceCheckForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        IsOpen = True
        TreeList1Load()
        TreeList2Load()


    End Sub

    Private Sub TreeList1Load()
        TreeList1.Nodes.Clear()
        Dim pp As TreeListNode = TreeList1.AppendNode(New Object() {"楼层"}, -1)
        Dim l = GetRevitFloor(m_doc)

        If l.Count = 0 Then
            MsgBox("未找到楼层", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If

        ' The last entry returned by `GetRevitFloor` is left out of the tree. Each node's `Tag`
        ' holds the floor element's integer id, which `Button2` later matches against
        ' `ElementId.ToString`.
        For j = 0 To l.Count - 2
            Dim t = l(j)
            Dim node As TreeListNode = pp.Nodes.Add(New Object() {"第" & t.Number & "层"})
            node.Tag = t.mElementId.IntegerValue
        Next
        TreeList1.ExpandAll()

    End Sub
    Private Sub TreeList2Load()
        TreeList2.Nodes.Clear()
        Dim pp As TreeListNode = TreeList2.AppendNode(New Object() {"钢筋"}, -1)
        Dim SQLText1 As String = "SELECT B.ID,A.名称  FROM  定义_钢筋_混凝土结构配筋 A JOIN 图形_钢筋_主体结构钢筋 B ON A.ID=B.钢筋ID "

        Dim md = New DataSet
        g_db.QueryInterfacePara(SQLText1, md, "")
        If md IsNot Nothing AndAlso md.Tables.Count <> Nothing AndAlso md.Tables(0).Rows.Count <> Nothing Then

            For Each drr As DataRow In md.Tables(0).Rows
                Dim s As String = drr.Item("名称").ToString()
                ' The column rebar names listed here get no node at all, so they can never be
                ' chosen.
                Select Case s
                    Case "柱筋插筋", "柱主筋"

                    Case "暗柱主筋"

                    Case Else
                        Dim nde As TreeListNode = pp.Nodes.Add(New Object() {s})
                        ' This one category gets two fixed child nodes. Every other category gets
                        ' one child per classification row found for its graphic ID.
                        If s = "墙柱箍筋" Then
                            Dim cnode As TreeListNode = nde.Nodes.Add(New Object() {"墙柱内箍筋"})
                            cnode.Tag = "墙柱内箍筋"
                            cnode = nde.Nodes.Add(New Object() {"墙柱外箍筋"})
                            cnode.Tag = "墙柱外箍筋"

                        Else
                            Dim ID As String = drr.Item("ID").ToString()
                            Dim sqlText As String = "SELECT * FROM 图形_钢筋_主体结构钢筋 B JOIN 定义_钢筋_构件归类 A ON B.构件归类ID = A.ID AND B.ID = ?"
                            ' `g_db` holds one shared parameter list, so it is cleared before each
                            ' query; otherwise earlier IDs would stay bound to the `?`
                            ' placeholder.
                            g_db.SqlParameters.Clear()
                            g_db.SqlParameters.Add(ID, Nothing, Nothing, Nothing)
                            Dim mdc = New DataSet
                            g_db.QueryInterfacePara(sqlText, mdc, "")
                            If mdc IsNot Nothing AndAlso mdc.Tables.Count <> Nothing AndAlso mdc.Tables(0).Rows.Count <> Nothing Then
                                For Each rrr As DataRow In mdc.Tables(0).Rows
                                    Dim nd As String = rrr.Item("构件中文描述").ToString()
                                    Dim node As TreeListNode = nde.Nodes.Add(New Object() {nd})
                                    node.Tag = nd
                                Next
                            End If
                        End If
                End Select
            Next
        End If
        TreeList2.ExpandAll()

    End Sub

    Private Sub TreeList1_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList1.AfterCheckNode
        ' Checking a node cascades the state down to its children and up to its parents, so
        ' checking a category selects all of its leaf nodes.
        NewUserControlProjectLorleRel.DevOperatingClass.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        NewUserControlProjectLorleRel.DevOperatingClass.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub

    Private Sub TreeList2_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList2.AfterCheckNode
        NewUserControlProjectLorleRel.DevOperatingClass.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        NewUserControlProjectLorleRel.DevOperatingClass.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub
    Private Sub ComboBoxEdit1_Click(sender As Object, e As EventArgs) Handles ComboBoxEdit1.Click
        OldValue = ComboBoxEdit1.Text
    End Sub

    Private Sub ComboBoxEdit1_Leave(sender As Object, e As EventArgs) Handles ComboBoxEdit1.Leave
        ' The value must contain a decimal point or be exactly `0`. For example, `1.5`, `-0.3`,
        ' `12.` and `0` pass, while `12` fails and restores `OldValue`.
        If Not Regex.Match(ComboBoxEdit1.Text, "(^-?[1-9]\d*\.\d*|^-?0\.\d*|^-?[0])$").Success Then
            MsgBox("请重新输入。", MsgBoxStyle.OkOnly, "提示")
            ComboBoxEdit1.Text = OldValue
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            ' PickObjects throws when the user cancels with Esc; the first Catch turns a cancel
            ' into no action.
            Dim refs = m_UIdoc.Selection.PickObjects(ObjectType.Element)
            Dim selection = New List(Of Element)()

            For Each reference In refs
                selection.Add(m_doc.GetElement(reference.ElementId))
            Next
            ' A non-numeric value makes `CDbl` throw, which the general `Catch` reports in a
            ' message box.
            AvoidanceCheckReportClass.bl = CDbl(ComboBoxEdit1.Text)
            AvoidanceCheckReportClass.m_Event = m_Event
            AvoidanceCheckReportClass.ListElement = selection
            AvoidanceCheckReportClass.V3D = V3D
            AvoidanceCheckReportClass.NewAvoidanceCheckReportEnum = AvoidanceCheckReportEnum.check
            ' `Raise` only queues the request; the handler runs later, when Revit is idle, and
            ' reads the shared fields set above.
            m_Event.Raise()

        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示")
        End Try

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Dim ListLevel = New List(Of String)
        Dim nde As TreeListNode = TreeList1.Nodes(0)
        ' Only first-level floor nodes are read, and their tags are the id strings stored by
        ' `TreeList1Load`.
        For Each node As TreeListNode In nde.Nodes
            If node.Checked Then
                ListLevel.Add(node.Tag.ToString)
            End If
        Next
        Dim NewListE = New List(Of Element)
        nde = TreeList2.Nodes(0)
        For Each node As TreeListNode In nde.Nodes
            ' Only leaf nodes are read. A checked category with no children therefore adds
            ' nothing, because its state matters only through the cascade to its children.
            For Each nd As TreeListNode In node.Nodes
                If nd.Checked Then
                    NewListE.AddRange(GetElementByClassName(m_doc, nd.Tag.ToString))
                End If
            Next
        Next
        Dim ListLevelF = RevitFloorClass.GetFloorLevels(m_doc)
        Dim RLE = New List(Of Element)
        For Each elem As Element In NewListE
            ' Elements whose floor cannot be resolved are skipped, not reported.
            Dim Flevel As Element = RevitFloorClass.GetElemFloorLevel(m_doc, elem, ListLevelF)
            If Flevel Is Nothing Then
                Continue For
            End If
            ' For example, a floor with id 311 was tagged `311`, and `Flevel.Id.ToString` also
            ' gives `311`, so the element is kept.
            If ListLevel.Contains(Flevel.Id.ToString) Then
                RLE.Add(elem)
            End If
        Next
        ' There is no `Try` here, so a non-numeric combo value throws out of the click handler.
        AvoidanceCheckReportClass.bl = CDbl(ComboBoxEdit1.Text)
        AvoidanceCheckReportClass.m_Event = m_Event
        AvoidanceCheckReportClass.ListElement = RLE
        AvoidanceCheckReportClass.V3D = V3D
        AvoidanceCheckReportClass.NewAvoidanceCheckReportEnum = AvoidanceCheckReportEnum.check

        m_Event.Raise()
    End Sub

    Private Sub AvoidanceCheckForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Lets other code see, through the shared flag, that no form is open now.
        IsOpen = False
    End Sub
End Class
