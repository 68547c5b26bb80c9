' A Revit family-library browser window that reads group and family names from an XML settings
' file beside the assembly and lists the groups in a tree. It shows the selected group's families
' ten per page as FamilyShow tiles, optionally filtered by a keyword. Selecting a node or
' searching calls FreshPage, which rebuilds the page combo box; setting its index draws the page
' through ComboBox1_SelectedIndexChanged and FreshFamilyShow. Tile buttons never touch the model
' directly; they set fields on the shared LoadFamilyEx handler and raise an ExternalEvent so Revit
' runs the work in its API context. Init must run before pages are shown, since it creates the
' handler and stores the document.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports System.IO
Imports System.Xml
Public Class LoadFamilyFrm
    Dim m_Handler As LoadFamilyEx
    Dim m_ExEvent As ExternalEvent
    Dim doc As Document
    ''' <summary>
    ''' kw is the active keyword filter; shownKw keeps the last keyword that matched something, so a
    ''' failed search can fall back to it.
    ''' </summary>
    Dim kw As String = ""
    Dim shownKw As String = ""
    Public Gdcs As List(Of GroupDataClass) = New List(Of GroupDataClass)

    Public Sub Init(ByVal doc As Document)
        m_Handler = New LoadFamilyEx()

        '创建一个外部事件对象
        m_ExEvent = ExternalEvent.Create(m_Handler)
        Me.doc = doc
    End Sub

    Private Sub LoadFamilyFrm_Load(sender As Object, e As EventArgs) Handles Me.Load

        LoadXmlData()
        DataSetTreeView()

    End Sub
    ''' <summary>
    ''' 读取构件库xml
    ''' </summary>
    Sub LoadXmlData()
        ' Clearing first makes a reload start fresh instead of appending to earlier groups.
        Gdcs.Clear()
        Dim xdoc As XmlDocument = New XmlDocument()
        xdoc.Load(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) + "\PropertyConfig\LibrarySetting.xml")
        Dim xns As XmlElement = xdoc.DocumentElement
        ' Each child element is one family, and elements sharing a groupname are merged in
        ' document order; for example, groupnames A, B, A give two groups, with A holding two
        ' class names.
        For Each xn As XmlNode In xns.ChildNodes
            Dim xe As XmlElement = xn
            Dim groupName As String = xe.GetAttribute("groupname")
            Dim className As String = xe.GetAttribute("className")
            Dim contain As Boolean = False
            For Each gdc As GroupDataClass In Gdcs
                If gdc.groupName = groupName Then
                    gdc.classNames.Add(className)
                    contain = True
                    Exit For
                End If
            Next
            If Not contain Then
                Dim gd As GroupDataClass = New GroupDataClass
                gd.groupName = groupName
                gd.classNames = New List(Of String)
                gd.classNames.Add(className)
                Gdcs.Add(gd)
            End If
        Next
    End Sub
    ''' <summary>
    ''' 为treeview赋值
    ''' </summary>
    Sub DataSetTreeView()
        For Each gdc As GroupDataClass In Gdcs
            ' The node text carries the count, such as "A(2)", while Name keeps the bare group
            ' name that the page code matches against.
            Dim t As TreeNode = TreeView1.Nodes.Add(gdc.groupName + "(" + gdc.classNames.Count.ToString() + ")")
            t.Name = gdc.groupName
        Next
    End Sub

    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        kw = ""
        FreshPage()
    End Sub
    Private Sub FreshPage()
        Dim classNs As List(Of String) = New List(Of String)
        For Each gbc As GroupDataClass In Gdcs
            If gbc.groupName = TreeView1.SelectedNode.Name Then
                '选中某个分类，展示第一页数据
                If kw = "" Then
                    ' With no keyword this refers to the group's own list rather than a copy.
                    classNs = gbc.classNames
                Else

                    For Each c As String In gbc.classNames
                        If c.Contains(kw) Then
                            classNs.Add(c)
                        End If
                    Next
                End If

                Exit For
            End If
        Next
        ' When nothing matches, kw reverts to shownKw and the combo box is left untouched, so the
        ' pages shown still match the previous filter.
        If classNs.Count = 0 Then
            kw = shownKw
            MsgBox("未找到含有该关键字族！", MsgBoxStyle.OkOnly, "")
        Else
            shownKw = kw
            ComboBox1.Items.Clear()

            Label5.Text = "共有" + classNs.Count.ToString() + "条记录，每页10条记录"
            ' Page count is a ceiling division: 23 names give 23 \ 10 = 2, plus 1 for the
            ' remainder of 3, so three pages.
            Dim maxpage As Integer = classNs.Count \ 10
            If classNs.Count Mod 10 > 0 Then
                maxpage += 1
            End If
            Label4.Text = "/" + maxpage.ToString() + "页"
            For i = 1 To maxpage
                ComboBox1.Items.Add(i)
            Next
            ' Selecting the first entry runs ComboBox1_SelectedIndexChanged, which draws page one.
            ComboBox1.SelectedIndex = 0
        End If
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Disposing a control removes it from the collection, so repeatedly disposing index 0
        ' empties the box.
        Do While GroupBox2.Controls.Count > 0
            GroupBox2.Controls(0).Dispose()
        Loop
        Dim classNs As List(Of String) = New List(Of String)
        ' Under a keyword a fresh instance collects the matches so the group's own list is not
        ' altered; without one, gdc is replaced by the group itself.
        Dim gdc As GroupDataClass = New GroupDataClass
        For Each gbc As GroupDataClass In Gdcs
            If gbc.groupName = TreeView1.SelectedNode.Name Then
                If kw = "" Then
                    gdc = gbc
                Else
                    For Each c As String In gbc.classNames
                        If c.Contains(kw) Then
                            gdc.classNames.Add(c)
                        End If
                    Next
                End If
                m_Handler.GroupName = gbc.groupName
                Exit For
            End If
        Next
        Dim index As Integer = ComboBox1.SelectedIndex
        ' Page index n covers positions n*10 to n*10+9, and the count check drops positions past
        ' the end; page index 2 of 23 names yields items 20 to 22.
        For i = index * 10 To (index + 1) * 10 - 1
            If gdc.classNames.Count >= i + 1 Then
                classNs.Add(gdc.classNames.Item(i))
            End If
        Next
        FreshFamilyShow(classNs)
    End Sub
    Private Sub FreshFamilyShow(classNames As List(Of String))
        ' Families already in the document get the create button instead of the load button on
        ' their tiles.
        Dim FamilyCollector As FilteredElementCollector = New FilteredElementCollector(doc)
        FamilyCollector.OfClass(GetType(Family))
        Dim FamilyList As IList(Of Element) = FamilyCollector.ToElements()

        Dim newPo As System.Drawing.Point = New System.Drawing.Point(1, 20)
        For i = 0 To classNames.Count - 1
            ' Tiles form two rows of five: the first sits at (1,20), each next one 163 pixels to
            ' the right, and the sixth restarts at x=1, y=205.
            If i = 5 Then
                newPo = New System.Drawing.Point(1, 205)
            ElseIf i <> 0 Then
                newPo = New System.Drawing.Point(newPo.X + 163, newPo.Y)
            End If
            Dim filename As String = GetFileName(classNames(i))
            Dim fs As New FamilyShow
            fs.Init(True, filename, classNames(i))
            AddHandler fs.DownLoadEvent, AddressOf DownLoadEvent
            AddHandler fs.CreateElemEvent, AddressOf CreateElemEvent
            If HaveFamily(FamilyList, classNames(i)) Then
                fs.BtnLoad.Visible = False
                fs.Btn_Create.Visible = True
            End If
            fs.Location = newPo
            fs.Show()
            GroupBox2.Controls.Add(fs)
        Next
    End Sub

    ''' <summary>
    ''' Builds the tile picture path from a fixed subfolder beside the assembly, the first group
    ''' containing the name, and the name plus ".png"; with no such group the group segment is
    ''' empty.
    ''' </summary>
    Private Function GetFileName(cn As String) As String

        Dim gn As String = ""
        For Each gbc As GroupDataClass In Gdcs
            If gbc.classNames.Contains(cn) Then
                gn = gbc.groupName
                Exit For
            End If
        Next
        Dim picfilename As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) + "\场布族\" + gn + "\" + cn + ".png"
        GetFileName = picfilename
    End Function
    Private Function HaveFamily(FamilyList As IList(Of Element), familyName As String) As Boolean
        Dim b As Boolean = False
        For Each e As Family In FamilyList
            If e.Name = familyName Then
                b = True
                Exit For
            End If
        Next
        HaveFamily = b
    End Function


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Previous page; does nothing on the first page or when no page is selected.
        If ComboBox1.SelectedIndex <= 0 Then
            Exit Sub
        End If
        ComboBox1.SelectedIndex = ComboBox1.SelectedIndex - 1
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Next page; does nothing on the last page.
        If ComboBox1.SelectedIndex = ComboBox1.Items.Count - 1 Then
            Exit Sub
        End If
        ComboBox1.SelectedIndex = ComboBox1.SelectedIndex + 1
    End Sub
    Private Sub DownLoadEvent(filename As String)
        ' funName picks the handler's action; Raise only queues the request, so the handler reads
        ' these fields later, when Revit runs it.
        m_Handler.funName = "LoadFamily"
        m_Handler.familyName = filename
        m_ExEvent.Raise()
    End Sub
    Private Sub CreateElemEvent(filename As String)
        m_Handler.funName = "CreateElem"
        m_Handler.familyName = filename
        m_ExEvent.Raise()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' The keyword is matched with String.Contains, which is case-sensitive.
        kw = TextBox1.Text
        FreshPage()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        kw = ""
        FreshPage()
    End Sub
End Class
''' <summary>
''' Holds one group name and its family names in the order read from the XML.
''' </summary>
Public Class GroupDataClass
    Public groupName As String = ""
    Public classNames As List(Of String) = New List(Of String)
End Class
