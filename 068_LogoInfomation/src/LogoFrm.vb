' Builds a selection dialog from the caller-set doc, ComponentType and TypeIdList. On load it
' reads the tag settings for ComponentType from Prj_TagInformation, seeding default rows when none
' exist. It then proposes a view name that no existing 3D view uses, and groups the chosen
' categories' elements by level and then by element name into LevelNameDic. That grouping is shown
' as a tree under a "全部" root, and the title blocks are listed in CmbTk. On OK the name is
' validated and GeList maps each checked leaf back to its elements in ResultLevelNameDic before
' the dialog closes with OK.
Imports DevExpress.XtraBars.Docking2010.Customization
Imports DevExpress.XtraTreeList.Nodes
Imports RevitLib
Imports SqlDbOperating
Imports SqlDbOperating.SqlPublicModule

Public Class LogoFrm
    ''' <summary>
    ''' Must be set before the form loads, because every collector and GetElement call in
    ''' LogoFrm_Load reads from it.
    ''' </summary>
    Public doc As Autodesk.Revit.DB.Document = Nothing
    ''' <summary>
    ''' Used as the prjname key when reading Prj_TagInformation, and the first matching row's
    ''' prjvalue seeds the proposed view name.
    ''' </summary>
    Public ComponentType As String
    ''' <summary>
    ''' Output of BtnOK_Click: level id to the elements of every checked leaf under that level,
    ''' rebuilt on each OK click.
    ''' </summary>
    Public ResultLevelNameDic As New Dictionary(Of Autodesk.Revit.DB.ElementId, List(Of Autodesk.Revit.DB.Element))
    ''' <summary>
    ''' Level id, then element name, then every element with that name on that level; the tree
    ''' leaves are looked up in it by their tag and their text.
    ''' </summary>
    Public LevelNameDic As New Dictionary(Of Autodesk.Revit.DB.ElementId, Dictionary(Of String, List(Of Autodesk.Revit.DB.Element)))
    ''' <summary>
    ''' Category ids whose elements are gathered; an empty list leaves the tree with only its root.
    ''' </summary>
    Public TypeIdList As New List(Of Integer)
    Private Sub LogoFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The default scale is the eighth entry of CmbScale.
        CmbScale.SelectedIndex = 7
        BaseControlLib.ControlHelper.AppearanceSetting.SetTreeListAppearance(Me.TreeList1)
        LevelNameDic = New Dictionary(Of Autodesk.Revit.DB.ElementId, Dictionary(Of String, List(Of Autodesk.Revit.DB.Element)))
        '视图检验
        Dim ViewNameList As New List(Of String)
        ' Existing 3D view names are collected only so the proposed name below avoids clashing
        ' with them.
        Dim sourceViewList As List(Of Autodesk.Revit.DB.Element) = New Autodesk.Revit.DB.FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.View3D)).ToElements
        For Each SourceView In sourceViewList
            Dim view = CType(SourceView, Autodesk.Revit.DB.View)
            ViewNameList.Add(view.Name)
        Next
        Dim flist = RevitLib.RevitDBOClass.GetRevitFloor(doc)
        Dim list As New List(Of TagStteingClass)
        Dim sql As String
        If ComponentType = "" Then
        Else
            ' Single quotes are doubled so the value stays inside the literal, and the N prefix
            ' keeps the Chinese text Unicode.
            sql = "select *from Prj_TagInformation where prjname=N'" & Replace(ComponentType, "'", "''") & "'"
        End If
        Dim LabelGarphDs As DataSet = Nothing
        ' Parameters are cleared because the query text is self-contained and must not pick up
        ' parameters left from earlier calls.
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, LabelGarphDs, Nothing)
        ' If no settings row is found, the default rows are seeded and this type's row is read
        ' back.
        If LabelGarphDs.Tables(0).Rows.Count < 1 Then
            sql = "insert into Prj_TagInformation values('柱','结构柱标注图')"
            g_db.ExecSQLPara(sql, True, "", System.Data.CommandType.Text)
            sql = "insert into Prj_TagInformation values('墙','结构墙标注图')"
            g_db.ExecSQLPara(sql, True, "", System.Data.CommandType.Text)
            sql = "insert into Prj_TagInformation values('梁','结构梁标注图')"
            g_db.ExecSQLPara(sql, True, "", System.Data.CommandType.Text)
            sql = "insert into Prj_TagInformation values('板','结构板标注图')"
            g_db.ExecSQLPara(sql, True, "", System.Data.CommandType.Text)
            sql = "insert into Prj_TagInformation values('标记格式','0')"
            g_db.ExecSQLPara(sql, True, "", System.Data.CommandType.Text)
            sql = "insert into Prj_TagInformation values('数字型','1')"
            g_db.ExecSQLPara(sql, True, "", System.Data.CommandType.Text)
            sql = "insert into Prj_TagInformation values('文本型','构件类型+数字')"
            g_db.ExecSQLPara(sql, True, "", System.Data.CommandType.Text)
            sql = "insert into Prj_TagInformation values('标记顺序','0')"
            g_db.ExecSQLPara(sql, True, "", System.Data.CommandType.Text)
            sql = "insert into Prj_TagInformation values('标注图中构件名称设置','0')"
            g_db.ExecSQLPara(sql, True, "", System.Data.CommandType.Text)
            sql = "insert into Prj_TagInformation values('其它','结构标注图')"
            g_db.ExecSQLPara(sql, True, "", System.Data.CommandType.Text)
            sql = "insert into Prj_TagInformation values('钢筋标注样式','1')"
            g_db.ExecSQLPara(sql, True, "", System.Data.CommandType.Text)
            sql = "select *from Prj_TagInformation where prjname=N'" & Replace(ComponentType, "'", "''") & "'"
            LabelGarphDs = Nothing
            g_db.SqlParameters.Clear()
            g_db.QueryInterfacePara(sql, LabelGarphDs, Nothing)
        End If

        Dim ii As Integer = 1
        ' Appends a counter to the stored prjvalue; for example, if prjvalue is "X" and views "X1"
        ' and "X2" exist, the loop ends at "X3".
        TxtViewName.Text = LabelGarphDs.Tables(0).Rows(0)("prjvalue") + ii.ToString
        While ViewNameList.Contains(TxtViewName.Text)
            ii += 1
            TxtViewName.Text = LabelGarphDs.Tables(0).Rows(0)("prjvalue") + ii.ToString
        End While

        Dim LevelIdNameDic As New Dictionary(Of Autodesk.Revit.DB.ElementId, List(Of Autodesk.Revit.DB.Element))
        Dim collist As New List(Of Autodesk.Revit.DB.Element)
        For Each id In TypeIdList
            collist.AddRange(New Autodesk.Revit.DB.FilteredElementCollector(doc).OfCategoryId(New Autodesk.Revit.DB.ElementId(id)).ToElements)
        Next


        ' Elements for which GetElemLevel returns Nothing are skipped, so they never reach the
        ' tree or the result.
        For i = 0 To collist.Count - 1
            Dim ele = collist(i)
            Dim bLevel = RevitLib.RevitFloorClass.GetElemLevel(doc, ele)
            If bLevel Is Nothing Then
                Continue For
            End If
            If Not LevelIdNameDic.ContainsKey(bLevel.Id) Then
                LevelIdNameDic.Add(bLevel.Id, New List(Of Autodesk.Revit.DB.Element))
            End If
            LevelIdNameDic(bLevel.Id).Add(ele)
        Next
        ' Parent id -1 makes this the single top-level node; BtnOK_Click later reaches the levels
        ' through Nodes(0).
        Dim ALLTreeListNode = Me.TreeList1.AppendNode(New Object() {"全部"}, -1)

        ' Levels appear in the order of flist, and levels with no collected elements get no node.
        For Each obj In flist
            If Not LevelIdNameDic.ContainsKey(obj.mElementId) Then
                Continue For
            End If
            '层Id
            Dim LevelTreeListNode = Me.TreeList1.AppendNode(New Object() {doc.GetElement(obj.mElementId).Name}, ALLTreeListNode, -1)
            ALLTreeListNode.Tag = obj.mElementId

            For Each ele In LevelIdNameDic(obj.mElementId)
                If Not LevelNameDic.ContainsKey(obj.mElementId) Then
                    LevelNameDic.Add(obj.mElementId, New Dictionary(Of String, List(Of Autodesk.Revit.DB.Element)))
                End If
                ' Elements sharing a name on one level collapse into one leaf; three elements
                ' named "C1" on a level give one "C1" leaf whose list holds all three.
                If Not LevelNameDic(obj.mElementId).ContainsKey(ele.Name) Then
                    ' The leaf's tag is the level's integer id, which GeList turns back into an
                    ' ElementId to find this leaf's list.
                    Me.TreeList1.AppendNode(New Object() {ele.Name}, LevelTreeListNode, obj.mElementId.IntegerValue)
                    LevelNameDic(obj.mElementId).Add(ele.Name, New List(Of Autodesk.Revit.DB.Element))
                End If
                LevelNameDic(obj.mElementId)(ele.Name).Add(ele)
            Next
        Next
        Me.TreeList1.ExpandAll()
        CmbTk.Items.Clear()
        collist = New Autodesk.Revit.DB.FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.FamilySymbol)).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_TitleBlocks).ToElements

        For Each ele In collist
            CmbTk.Items.Add(ele.Name)
        Next
        ' With no title block types loaded, CmbTk is left without a selection.
        If CmbTk.Items.Count = 0 Then
            Exit Sub
        End If
        CmbTk.SelectedIndex = 0
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        If Me.TxtViewName.Text.ToString = "" Then
            MsgBox("请输入视图名称！", , "提示")
            Exit Sub
        End If
        ' Characters rejected in the view name, including the full-width semicolon and, through
        ' Chr(34), the double quote.
        Dim myCharList As New List(Of String)
        myCharList.Add("\")
        myCharList.Add(":")
        myCharList.Add("；")
        myCharList.Add(";")
        myCharList.Add("{")
        myCharList.Add("}")
        myCharList.Add("[")
        myCharList.Add("]")
        myCharList.Add("<")
        myCharList.Add(">")
        myCharList.Add("?")
        myCharList.Add("`")
        myCharList.Add("~")
        myCharList.Add("|")
        myCharList.Add("*")
        myCharList.Add("/")
        myCharList.Add(Chr(34))
        For Each myChar As String In myCharList
            If InStr(Me.TxtViewName.Text.ToString, myChar) > 0 Then
                MsgBox("名称不能包含下列任一字符：  " & vbLf + "\ : {} [] ; < > ? ` ~ | * / " & Chr(34) & vbLf + "也不能包含任何不可打印的字符", , "Revit")
                Exit Sub
            End If
        Next
        ' Recreated on each click so that repeated OK attempts don't add the same elements twice.
        ResultLevelNameDic = New Dictionary(Of Autodesk.Revit.DB.ElementId, List(Of Autodesk.Revit.DB.Element))

        For i = 0 To Me.TreeList1.Nodes(0).Nodes.Count - 1
            GeList(Me.TreeList1.Nodes(0).Nodes(i), ResultLevelNameDic)
        Next
        ' A tree holding only the root means there were no elements to offer, so OK is accepted
        ' with an empty result.
        If TreeList1.AllNodesCount > 1 Then
            If ResultLevelNameDic.Count = 0 Then
                MsgBox("请选择构件！", , "提示")
                Exit Sub
            End If
        End If


        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Recurses down from a level node: unchecked branches are skipped whole, and partly checked
    ''' ones are searched further. Only fully checked leaves with a numeric tag add their element
    ''' list to keyList.
    ''' </summary>
    Private Sub GeList(ByVal e As TreeListNode, ByRef keyList As Dictionary(Of Autodesk.Revit.DB.ElementId, List(Of Autodesk.Revit.DB.Element)))
        Dim a As Integer = Nothing
        If e.CheckState = CheckState.Unchecked Then
            Exit Sub
        End If
        If e.Nodes.Count > 0 Then
            For a = 0 To e.Nodes.Count - 1
                GeList(e.Nodes.Item(a), keyList)
            Next
        ElseIf e.Nodes.Count = 0 AndAlso e.CheckState = CheckState.Checked Then
            If e.Tag Is Nothing Then
                Exit Sub
            End If
            If e.Tag.ToString = "" Then
                Exit Sub
            End If
            ' Only tags holding an integer are accepted, because the tag is converted to an
            ' ElementId below.
            If Not IsNumeric(e.Tag.ToString) Then
                Exit Sub
            End If
            Dim Id As New Autodesk.Revit.DB.ElementId(CInt(e.Tag))
            ' The leaf's text in column 0 is the element name used as the inner key when the leaf
            ' was built.
            If LevelNameDic.ContainsKey(Id) AndAlso LevelNameDic(Id).ContainsKey(CStr(e.GetValue(0))) Then
                If Not keyList.ContainsKey(Id) Then
                    keyList.Add(Id, New List(Of Autodesk.Revit.DB.Element))
                End If
                keyList(Id).AddRange(LevelNameDic(Id)(CStr(e.GetValue(0))))
            End If
        End If
    End Sub

    Private Sub TreeList1_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList1.AfterCheckNode
        ' The node's new check state is handed to the helper for both its children and its
        ' parents, which gives GeList the partial states it relies on.
        BaseControlLib.ControlHelper.TreeTool.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        BaseControlLib.ControlHelper.TreeTool.SetCheckedParentNodes(e.Node, e.Node.CheckState)
    End Sub
    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
