' A dialog that copies one system/component pair's added-property rule to other pairs the user
' picks in a tree. On load, it reads a decrypted XML settings file, builds a map from speciality
' ids to element names, and fills a two-level tree with specialities as roots and their system
' types as children. SaveData finds the AddedProperty value of the constructor's pair in
' CustomlRuleData. It then rewrites one row carrying that value for each checked child node. The
' check handler cascades check state from roots to their children and across the current
' multi-selection.
Imports SqlDB
Imports ProjectXmlAndImge
Imports System.Xml
Imports System.IO
Imports System.Reflection
Imports DevExpress.XtraGrid.Columns
Imports RaldaZa.Az3D.Base

Public Class RulePropertyCopyForm
    Public g_db As New DbClass
    Public IsAz As Boolean = False  '安装构件
    Public IsJz As Boolean = False  '建造构件

    Private componentType As String
    Private systemType As String
    ''' <summary>
    ''' Maps each speciality id to the set of Name attributes that list that id; the HashSet drops
    ''' duplicate names for the same id.
    ''' </summary>
    Private dicKeySpectial As New Dictionary(Of String, HashSet(Of String))
    Private isMuselect As Object = False
    ''' <summary>
    ''' The caller's connection replaces the default DbClass created by the field initializer, and
    ''' the two strings identify the source rule that SaveData looks up.
    ''' </summary>
    Public Sub New(g_db As DbClass, componentType As String, systemType As String)

        Me.g_db = g_db
        Me.systemType = systemType
        Me.componentType = componentType

        ' 此调用是设计器所必需的。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns the Name attribute of every child of the root element in ComponentType.xml; any
    ''' exception is swallowed, so the list may be partial or empty.
    ''' </summary>
    Private Function GetXmlTypeData() As ArrayList
        Dim list As New ArrayList
        Dim doc As New XmlDocument
        Dim filePath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) + "\PropertyConfig\ComponentType.xml"
        Try
            Dim docLib As New docConfigLib
            doc = docLib.loadXml(filePath)

            '定位到根节点
            Dim nodeList As XmlNode
            nodeList = doc.SelectSingleNode("//root")
            For Each xe As XmlElement In nodeList.ChildNodes
                list.Add(xe.GetAttribute("Name"))
            Next
        Catch ex As Exception

        End Try
        Return list
    End Function

    Private Sub RulePropertyCopyForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim filePath_Sample As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) + "\PropertyConfig\晨曦安装属性设置new.xml"
        Dim doc As XmlDocument = PeltaTia.XmlHelp.GetDecryptContent(filePath_Sample)

        Dim tempAzXmlConfig3D As New AzXmlConfig3D(doc)
        Dim nodeList As XmlNode
        '定位到根节点
        nodeList = doc.SelectSingleNode("//Root")
        '    专业设置
        '通过循环遍历Nodes
        For Each xe As XmlElement In nodeList.ChildNodes

            Dim specilaties As String = xe.GetAttribute("Speciality")

            If String.IsNullOrEmpty(specilaties) Then
                Continue For
            End If

            Dim key As String = xe.GetAttribute("Name")
            '通过分隔符，分割用id
            If Not String.IsNullOrEmpty(specilaties) Then
                ' A Speciality value such as "1,3," yields ids "1" and "3"; the empty segment
                ' after the trailing comma is skipped below.
                Dim idList() As String = specilaties.Split(New Char() {","})
                For Each id As String In idList
                    If String.IsNullOrEmpty(id) Then
                        Continue For
                    End If
                    If Me.dicKeySpectial.ContainsKey(id) Then
                        Me.dicKeySpectial(id).Add(key)
                    Else
                        Dim list As New HashSet(Of String)
                        list.Add(key)
                        Me.dicKeySpectial.Add(id, list)
                    End If

                Next
            End If

        Next

        '进行值填充
        Dim xnn_Speciality As XmlNode = doc.SelectSingleNode("//Specialtys")
        '循环遍历专业数据
        For Each xeType As XmlElement In xnn_Speciality.ChildNodes
            Dim xeKey2_Name As String = xeType.GetAttribute("Name")

            ' Each speciality becomes a root node (-1 means no parent), and its system types
            ' become child nodes under it.
            Dim tn As DevExpress.XtraTreeList.Nodes.TreeListNode = treeCxTypes.AppendNode(New Object() {xeKey2_Name}, -1)
            '循环遍历系统类型
            For Each xeType_item As XmlElement In xeType.ChildNodes
                Dim xeKey2_Name_item As String = xeType_item.GetAttribute("Name")

                ' The name fills all three columns, but SaveData reads only column 0.
                treeCxTypes.AppendNode(New Object() {xeKey2_Name_item, xeKey2_Name_item, xeKey2_Name_item}, tn)

            Next
        Next

        treeCxTypes.ExpandAll()

        ' The labels show the source pair, while SaveData matches rows using the fields rather
        ' than these labels.
        Label4.Text = systemType
        Label5.Text = componentType

    End Sub

    Public Sub SaveData()
        Dim tmp_systemType As String = Label4.Text
        Dim tmp_componentType As String = Label5.Text

        '查询已有的调用数据
        Dim data As New DataSet
        ' Every row is read and filtered in code, and the last matching row's AddedProperty wins;
        ' with no match, an empty string is copied.
        Dim strSql As String = "select * from CustomlRuleData "
        g_db.QueryInterfacePara(strSql, data, "")

        Dim oldRuleData As String = ""
        If Not data Is Nothing AndAlso data.Tables.Count <> 0 Then

            For Each dr As DataRow In data.Tables(0).Rows

                Dim systemName As String = dr.Item("SystemName").ToString()
                Dim componentName As String = dr.Item("ComponentName").ToString()

                If (componentName.Equals(componentType) AndAlso systemName.Equals(systemType)) Then
                    oldRuleData = dr.Item("AddedProperty").ToString()
                End If
            Next

        End If

        For Each n As DevExpress.XtraTreeList.Nodes.TreeListNode In treeCxTypes.Nodes
            For Each n_n As DevExpress.XtraTreeList.Nodes.TreeListNode In n.Nodes
                ' Only checked child nodes are written, so a checked root contributes only through
                ' the children it has checked.
                If n_n.Checked Then
                    '删除

                    strSql = "DELETE FROM CustomlRuleData WHERE ComponentName = ? AND SystemName = ?;"
                    ' Deleting first removes any existing rows for the target pair, so the insert
                    ' below replaces rather than adds; parameters bind by position, so their order
                    ' must match the placeholders.
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(n_n.GetValue(0))               'ComponentName
                    g_db.SqlParameters.Add(n.GetValue(0))               'SystemName
                    g_db.ExecSQLPara(strSql, True, "", CommandType.Text)

                    ' The insert has no column list, so the parameter order must follow the
                    ' table's column order: system, component, added property, then an empty
                    ' fourth value.
                    Dim strSql_insert = "insert into CustomlRuleData values(?,?,?,?)"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(n.GetValue(0))               'SystemName 
                    g_db.SqlParameters.Add(n_n.GetValue(0))               'ComponentName
                    g_db.SqlParameters.Add(oldRuleData)                 'AddedProperty
                    g_db.SqlParameters.Add("")
                    g_db.ExecSQLPara(strSql_insert, True, "", CommandType.Text)
                End If
            Next n_n
        Next n

    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' Setting DialogResult closes a modal dialog; SaveData is not invoked from this handler.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCannel_Click(sender As Object, e As EventArgs) Handles btnCannel.Click
        Me.Close()
    End Sub

    Private Sub treeCxTypes_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles treeCxTypes.AfterCheckNode
        '选中一级类型时，梯级勾选二级所有的类型
        If e.Node.Level = 0 Then
            ' Checking or unchecking a root gives every child the same state.
            For Each n2 As DevExpress.XtraTreeList.Nodes.TreeListNode In e.Node.Nodes
                n2.Checked = e.Node.Checked

            Next n2

        End If

        '鼠标选中多个时，取消其中一个，则多选的都取消
        Dim selectNodes As DevExpress.XtraTreeList.TreeListMultiSelection = treeCxTypes.Selection
        ' Every selected node on the same level as the changed node takes its state, and selected
        ' roots also pass that state to their children, so one click applies to the whole
        ' selection.
        For Each selectNode As DevExpress.XtraTreeList.Nodes.TreeListNode In selectNodes
            If selectNode.Level = e.Node.Level Then
                selectNode.Checked = e.Node.Checked
                '一级选中取消，二级联动取消
                If selectNode.Level = 0 Then
                    For Each selectNode2 As DevExpress.XtraTreeList.Nodes.TreeListNode In selectNode.Nodes
                        selectNode2.Checked = e.Node.Checked
                    Next


                End If
            End If
        Next

    End Sub
End Class
