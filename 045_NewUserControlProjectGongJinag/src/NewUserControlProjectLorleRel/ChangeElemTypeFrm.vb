' Lets the user reclassify the Revit element type behind one selected element into a category, a
' class and, for walls, a material, then hands the work to Revit through external events. init
' fills the category list, stores the element, document and command data in fields (several
' shared), creates one external event for ChangeHandler and one for SelectHandler, and starts a
' polling timer. The timer and the pick button both follow the current selection and refill the
' three combo boxes from the element's stored properties. Selecting a category rebuilds the class
' list from m_LoadDataList, and selecting a class rebuilds the material list. Button1 copies the
' choices into shared fields, which RefreshAllData reads, so they must be set before it runs.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraEditors
Imports RevitLibIxreVik
Imports SqlDbOperating

Namespace NewUserControlProjectGongJinag
Public Class ChangeElemTypeFrm
    ''' <summary>
    ''' Written by Button1 from the first two combo boxes; m_ClassName is what RefreshAllData writes
    ''' onto the type and its instances.
    ''' </summary>
    Public Shared m_ClassName As String
    Public Shared m_TypeName As String
    ''' <summary>
    ''' 当前操作文档
    ''' </summary>
    Public Shared m_activeDoc As Document

    Private revit As ExternalCommandData
    Dim m_Handler As ChangeHandler
    Dim m_ExEvent As ExternalEvent
    Dim m_select As SelectHandler
    Dim m_Ex1Event As ExternalEvent
    ''' <summary>
    ''' Replaced wholesale by init with the collection passed in.
    ''' </summary>
    Public Shared m_AllElems As New Microsoft.VisualBasic.Collection
    Public uiapp As UIApplication
    Public funName As String = ""
    Public Shared WallT As String
    Public Shared elem As Element
    Public Shared elemtype As ElementType
    Public Shared obj As Reference
    ''' <summary>
    ''' Taken from ComboBox3 at Apply when it is enabled. Otherwise it is cleared, so the class
    ''' default is used.
    ''' </summary>
    Public Shared m_WallMaterial As String = Nothing
    ''' <summary>
    ''' First element of the "墙体材质类型" type list; its properties hold the comma-separated material
    ''' options read by the ComboBox2 handler.
    ''' </summary>
    Public Shared WallMaterial As TextNoteType = Nothing
    ''' <summary>
    ''' ID is the element the timer just saw and ID2 the last one it handled, so a tick does work
    ''' only when the selection changes.
    ''' </summary>
    Public ID As ElementId = Nothing
    Public ID2 As ElementId = Nothing
    ''' <summary>
    ''' Category ids accepted for classification; an element whose category id is not in this list
    ''' is rejected with a message.
    ''' </summary>
    Public ints As New List(Of Integer)

    Public Sub init(ByVal TreeNode As String, ByVal m_doc As Document, ByVal value As String, ByVal elemValue As Element, ByVal AllElems As Microsoft.VisualBasic.Collection, ByVal objValue As Reference, ByVal m_revit As ExternalCommandData, ByVal typevalue As ElementType, app As UIApplication)
        ComboBox1.Items.Clear()
        Dim items As String() = {}
        ' funName defaults to "", so unless the caller sets it before init, the construction
        ' category list with its leading blank entry is used.
        If funName = "家装" Then
            items = {"电器", "家具", "窗帘", "智能门锁", "标识", "智能水电表", "整体卫浴", "灭火器"}
        Else
            items = {"", "桩基", "基础", "柱", "梁", "板", "楼梯", "墙,栏板(杆)", "装配式", "门窗洞", "圈,反,过梁", "墙体保温", "零星", "装饰", "钢结构", "自定义构件"}
        End If

        For i = 0 To items.Length - 1
            ComboBox1.Items.Add(items(i))
        Next
        m_AllElems = AllElems
        elem = elemValue
        obj = objValue
        elemtype = typevalue
        revit = m_revit
        ' Setting the category fires ComboBox1_SelectedIndexChanged, which rebuilds ComboBox2;
        ' GetCombobox2 further down must run after this, or the class value would not yet be in
        ' the list.
        GetCombobox1(TreeNode)
        Timer1.Enabled = True
        m_Handler = New ChangeHandler
        m_ExEvent = ExternalEvent.Create(m_Handler)
        uiapp = app
        m_select = New SelectHandler
        m_Ex1Event = ExternalEvent.Create(m_select)
        m_activeDoc = m_doc
        Dim elems As List(Of Element) = GetRevitElementClass.GetElementType(m_activeDoc, "墙体材质类型")
        ' With no material type element found, the select event is raised and WallMaterial is left
        ' as it was.
        If elems Is Nothing OrElse elems.Count = 0 Then
            m_Ex1Event.Raise()
        Else
            WallMaterial = elems(0)
        End If
        ' Selecting the class fires the ComboBox2 handler, which fills and enables or disables
        ' ComboBox3 before the stored material is applied below.
        GetCombobox2(value)
        Dim Value1 As String = RevitDBOClass.GetPropertyValue(elem, "墙体材质", m_activeDoc)
        If Value1 IsNot Nothing AndAlso Value1 <> "" Then
            ' Stored materials have the form prefix-material as written by RefreshAllData, e.g.
            ' "砌体墙-普通砖" splits on "-" and its last part "普通砖" is the item selected.
            Dim values As String() = Value1.Split("-")
            ComboBox3.SelectedItem = values(values.Length - 1)
        Else
            ' No stored material: the box is emptied and disabled, so Apply will send Nothing as
            ' the material.
            ComboBox3.Items.Clear()
            ComboBox3.Enabled = False
        End If

    End Sub
    Public Sub GetCombobox1(ByVal GJZ As String)
        ' "全部" has no class list of its own, so the first real category is shown instead.
        If GJZ = "全部" Then
            ComboBox1.SelectedItem = "桩基"
        Else
            ComboBox1.SelectedItem = GJZ
        End If
    End Sub
    Public Sub GetCombobox2(ByVal value As String)
        ComboBox2.SelectedItem = value
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' SetComboboxItem only appends, so the old class list is cleared first.
        ComboBox2.Items.Clear()
        SetComboboxItem(ComboBox1.SelectedItem.ToString, ComboBox2)
    End Sub


    ''' <summary>
    ''' Only the five wall classes get a material list. Any other class disables ComboBox3, so Apply
    ''' then clears m_WallMaterial.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        ComboBox3.Items.Clear()
        ' SelectedItem is Nothing after the class list is cleared, which also leaves ComboBox3
        ' empty.
        If (ComboBox2.SelectedItem Is Nothing) Then Return
        If ComboBox2.SelectedItem.ToString = "砌体内墙" OrElse ComboBox2.SelectedItem.ToString = "砌体外墙" Then
            ' The property holds options separated by commas, e.g. "a,b" yields two items.
            Dim a1 = RevitDBOClass.GetPropertyValue(WallMaterial, "砌体墙材质", m_activeDoc)
            Dim list1 As String() = a1.Split(",")
            For j = 0 To list1.Count - 1
                ComboBox3.Items.Add(list1(j))
            Next
            ComboBox3.Enabled = True
            ComboBox3.SelectedItem = WallMaterial
        ElseIf ComboBox2.SelectedItem.ToString = "砼内墙" OrElse ComboBox2.SelectedItem.ToString = "砼外墙" Then
            Dim a2 = RevitDBOClass.GetPropertyValue(WallMaterial, "砼墙材质", m_activeDoc)
            Dim list2 As String() = a2.Split(",")
            For j = 0 To list2.Count - 1
                ComboBox3.Items.Add(list2(j))
            Next
            ComboBox3.Enabled = True
            ComboBox3.SelectedItem = WallMaterial
        ElseIf ComboBox2.SelectedItem.ToString = "栏板" Then
            Dim a3 = RevitDBOClass.GetPropertyValue(WallMaterial, "栏板材质", m_activeDoc)
            Dim list3 As String() = a3.Split(",")
            For j = 0 To list3.Count - 1
                ComboBox3.Items.Add(list3(j))
            Next
            ComboBox3.Enabled = True
            ComboBox3.SelectedItem = WallMaterial
        Else
            ComboBox3.Enabled = False
        End If


    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Label5.Text <> "" Then

            Label5.Text = ""
            Threading.Thread.Sleep(500)
        End If

        m_TypeName = ComboBox1.SelectedItem
        m_ClassName = ComboBox2.SelectedItem
        ' A disabled material box means the class is not a wall class, so the material is reset
        ' and RefreshAllData picks its default.
        If ComboBox3.Enabled = True Then m_WallMaterial = ComboBox3.SelectedItem Else m_WallMaterial = Nothing
        ' Raise only queues the request; Revit runs ChangeHandler later, so the status label below
        ' is set before that handler has run.
        m_ExEvent.Raise()
        Label5.ForeColor = System.Drawing.Color.Red

        Label5.Font = New Font("宋体", 12, System.Drawing.FontStyle.Bold)
        Label5.Text = "分类成功"
    End Sub

    ''' <summary>
    ''' Hides the form and loops on PickObject until a supported element is picked or picking is
    ''' cancelled. Cancelling makes PickObject throw; the empty Catch leaves obj Nothing, which ends
    ''' the loop and shows the form again. A rejected element shows a message and the loop asks for
    ''' another pick.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim form As Boolean = True
        ' Created once per click, so it holds only the element accepted on this click.
        Dim seleID As List(Of ElementId) = New List(Of ElementId)
        While form = True
            obj = Nothing
            Label5.Text = ""
            Me.Visible = False
            Try
                obj = revit.Application.ActiveUIDocument.Selection.PickObject(ObjectType.Element, New TJSelectFilter, "选择构件")

            Catch ex As Exception

            End Try
            If obj Is Nothing Then
                Me.Visible = True
                form = False
            Else
                elem = m_activeDoc.GetElement(obj.ElementId)
                ' strs holds the "构件类型" values that cannot be classified here.
                If strs.Contains(RevitDBOClass.GetProperValue(elem, m_activeDoc, "构件类型")) Then
                    MsgBox("垫层，土方，砖模，保温、防水，电梯井壁，脚手架，屋面起卷，楼地面起卷未开放构件分类和调整。" & vbCrLf & "请重新选择构件。", , "提示")
                ElseIf Not ints.Contains(elem.Category.Id.IntegerValue) Then
                    MsgBox("不支持该构件类别进行分类：" & elem.Category.Name & vbCr & "支持以下构件类别进行分类：墙，常规模型，幕墙系统，柱，栏杆扶手，楼板，天花板，屋顶，楼梯，窗，结构基础，结构柱，结构框架、结构梁系统、门、坡道，墙饰条，楼板边缘，分隔条和条形基础。" & vbCrLf & "请重新选择构件。", , "提示")
                Else
                    seleID.Add(elem.Id)
                    m_select.seleID = seleID
                    Dim funValue As String = RevitDBOClass.GetProperValue(elem, m_activeDoc, "构件类型")
                    elemtype = m_activeDoc.GetElement(elem.GetTypeId)
                    ' This local funName hides the field of the same name, so the field is not
                    ' changed by a pick.
                    Dim funName As String = GetTypeName(funValue)
                    Label6.Text = elemtype.Name
                    GetCombobox1(funName)
                    GetCombobox2(funValue)
                    Dim Value1 As String = RevitDBOClass.GetPropertyValue(elem, "墙体材质", m_activeDoc)
                    If Value1 IsNot Nothing AndAlso Value1 <> "" Then
                        Dim values As String() = Value1.Split("-")
                        ComboBox3.SelectedItem = values(values.Length - 1)
                    Else
                        ComboBox3.Items.Clear()
                        ComboBox3.Enabled = False
                    End If
                    ' Raised after m_select.seleID is set, so the handler gets the picked element.
                    m_Ex1Event.Raise()
                    Me.Visible = True
                    form = False
                End If
            End If
        End While


    End Sub
    ''' <summary>
    ''' Applies m_ClassName and m_WallMaterial to a type element and every element of that type.
    ''' FunctionValue is the type's current class, with Nothing treated as "".
    ''' </summary>
    Public Shared Sub RefreshAllData(ByVal TypeElem As Element)
        Dim FunctionValue As String = RevitDBOClass.GetProperValue(TypeElem, m_activeDoc, "构件类型")
        If FunctionValue Is Nothing Then FunctionValue = ""
        ''判断是否属于墙体：如果属于的话比较复杂
        If m_ClassName = "砌体内墙" OrElse m_ClassName = "砌体外墙" Then
            ' WallT is assigned only for wall classes; it is used only inside the wall-material
            ' block below, which tests the same classes.
            WallT = "砌体墙-"
        ElseIf m_ClassName = "栏板" Then
            WallT = "栏板-"
        ElseIf m_ClassName = "砼内墙" OrElse m_ClassName = "砼外墙" Then
            WallT = "砼墙-"
        End If
        '判断TypeElem是否是已经分类过的族类型，如果是，再判断之前是否已经存在构件属性与之前分类
        Dim FlagClassTypeExist As Boolean = True
        Dim ElemList = GetRevitElementClass.GetElementByType(m_activeDoc, TypeElem).ToList
        For Each elem1 In ElemList
            Dim ClassNameElem As String = RevitDBOClass.GetPropertyValue(elem1, "构件类型", m_activeDoc)
            If ClassNameElem <> FunctionValue Then
                FlagClassTypeExist = False
                Exit For
            End If
        Next
        '1、同一族类型分不同类；2、同一族类型不同构件间才有顺序，否则结果都一样
        If FunctionValue <> m_ClassName OrElse FlagClassTypeExist = False Then '如果开始的父类与新的分类不一致
            '删除属性
            RevitDBOClass.ClearProperty(TypeElem)
            '添加属性
            If m_ClassName = "" OrElse m_ClassName Is Nothing Then
                For Each Elem1 In ElemList
                    RevitDBOClass.ClearProperty(Elem1)
                Next
            Else
                ' The type and then each instance get a fresh entity for the new class, and the
                ' database table is updated with the type's id, name and class.
                RevitDBOClass.AddProperty(TypeElem, RevitDBOClass.GetEntity(m_ClassName, m_activeDoc, Nothing, ""))
                '同步t_pub_cpt_item表
                SqlDbOperating.DBOperationClass.GetPub_cpt_ItemId(TypeElem.Id.IntegerValue, TypeElem.Name, m_ClassName)

                For Each Elem1 In ElemList
                    RevitDBOClass.ClearProperty(Elem1)
                    RevitDBOClass.AddProperty(Elem1, RevitDBOClass.GetEntity(m_ClassName, m_activeDoc, Nothing, ""))
                Next
            End If
        End If
        '如果是墙体，添加默认墙体材质参数
        If m_ClassName = "砌体内墙" OrElse
            m_ClassName = "砌体外墙" OrElse
            m_ClassName = "砼内墙" OrElse
            m_ClassName = "砼外墙" OrElse
            m_ClassName = "栏板" Then
            '根据分类情况添加默认值
            If m_WallMaterial = "" OrElse m_WallMaterial = Nothing Then
                Select Case m_ClassName
                    Case "砌体内墙", "砌体外墙"
                        m_WallMaterial = "普通砖"
                    Case "砼内墙", "砼外墙"
                        m_WallMaterial = "混凝土"
                    Case "栏板"
                        m_WallMaterial = "栏板"
                End Select
            End If
            RevitDBOClass.SetPropertyValue(TypeElem, "墙体材质", WallT & m_WallMaterial, m_activeDoc)
            '将墙体类型所属构件设置墙体材质
            For Each Elem1 In ElemList
                RevitDBOClass.SetPropertyValue(Elem1, "墙体材质", WallT & m_WallMaterial, m_activeDoc)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds a blank entry first, then the classes for the category; it never clears, so callers
    ''' clear the box first.
    ''' </summary>
    Public Shared Sub SetComboboxItem(ByVal GJZ As String, ByVal combobox As System.Windows.Forms.ComboBox)
        Dim classList As List(Of String) = GetClassNameList(GJZ)
        combobox.Items.Add("")
        For i = 0 To classList.Count - 1
            combobox.Items.Add(classList(i))
        Next
    End Sub
    ''' <summary>
    ''' Takes the first m_LoadDataList entry whose typeName equals Text and splits its className on
    ''' "&lt;", e.g. "A&lt;B" gives A and B. No match gives an empty list, leaving only the blank
    ''' entry.
    ''' </summary>
    Public Shared Function GetClassNameList(Text As String) As List(Of String)
        Dim ClassName As String
        For i = 0 To m_LoadDataList.Count - 1
            If m_LoadDataList(i).typeName = Text Then
                ClassName = m_LoadDataList(i).className
                Return ClassName.Split("<").ToList
            End If
        Next
        Return New List(Of String)
    End Function
    ''' <summary>
    ''' Finds the category for a class: an exact className match is tried over all entries first,
    ''' then the first className that contains Text. Empty or Nothing input returns "", as does no
    ''' match.
    ''' </summary>
    Public Shared Function GetTypeName(Text As String) As String
        If Text Is Nothing OrElse Text = "" Then
            Return ""
        Else
            For i = 0 To m_LoadDataList.Count - 1
                If m_LoadDataList(i).className = Text Then
                    Return m_LoadDataList(i).typeName
                End If
            Next
            For i = 0 To m_LoadDataList.Count - 1
                If m_LoadDataList(i).className.Contains(Text) Then
                    Return m_LoadDataList(i).typeName
                End If
            Next
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Polls Revit's selection and refreshes the form when a different single element is selected,
    ''' repeating the checks of the pick button.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim seleID As List(Of ElementId) = New List(Of ElementId)
        Dim selectedElems = RevitVersionClass.GetSelectElems(uiapp.ActiveUIDocument)
        If selectedElems IsNot Nothing AndAlso selectedElems.Count > 0 Then
            elem = selectedElems(0)
            ' Elements without a category are ignored on this tick.
            If elem.Category Is Nothing Then Return
            ID = elem.Id '当前选择构件ID
            If ID = ID2 Then
                Return
            Else '构件ID不一样
                ' The first element seen is only recorded, since init has already filled the form
                ' for it.
                If ID2 Is Nothing Then
                    ID2 = ID
                Else
                    ' ID2 is updated before each check, so a rejected or multiple selection shows
                    ' its message once rather than on every tick.
                    If selectedElems.Count > 1 Then '选择多个构件 
                        ID2 = ID
                        MsgBox("一次仅选择一个构件，请重新选择构件。", , "提示")
                    Else
                        ID2 = ID
                        Label5.Text = ""
                        If strs.Contains(RevitDBOClass.GetProperValue(elem, m_activeDoc, "构件类型")) Then
                            MsgBox("垫层，土方，砖模，后浇带，保温、防水，电梯井壁，脚手架，屋面起卷，楼地面起卷未开放构件分类和调整。" & vbCrLf & "请重新选择构件。", , "提示")
                        ElseIf Not ints.Contains(elem.Category.Id.IntegerValue) Then
                            MsgBox("不支持该构件类别进行分类：" & elem.Category.Name & vbCr & "支持以下构件类别进行分类：墙，常规模型，幕墙系统，柱，栏杆扶手，楼板，天花板，屋顶，楼梯，窗，结构基础，结构柱，结构框架、结构梁系统、门、坡道，墙饰条，楼板边缘，分隔条和条形基础。" & vbCrLf & "请重新选择构件。", , "提示")
                        Else
                            seleID.Add(elem.Id)
                            m_select.seleID = seleID
                            Dim funValue As String = RevitDBOClass.GetProperValue(elem, m_activeDoc, "构件类型")
                            elemtype = m_activeDoc.GetElement(elem.GetTypeId)
                            Dim funName As String = GetTypeName(funValue)
                            Label6.Text = elemtype.Name
                            GetCombobox1(funName)
                            GetCombobox2(funValue)
                            Dim Value1 As String = RevitDBOClass.GetPropertyValue(elem, "墙体材质", m_activeDoc)
                            If Value1 IsNot Nothing AndAlso Value1 <> "" Then
                                Dim values As String() = Value1.Split("-")
                                ComboBox3.SelectedItem = values(values.Length - 1)
                            Else
                                ComboBox3.Items.Clear()
                                ComboBox3.Enabled = False
                            End If
                            m_Ex1Event.Raise()
                        End If
                    End If

                End If
            End If

        End If


    End Sub

    Private Sub ChangeElemTypeFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Stops the polling so Tick no longer runs for the closed form.
        Timer1.Enabled = False
    End Sub

End Class
End Namespace
