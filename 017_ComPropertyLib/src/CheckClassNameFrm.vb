' Checks whether the element types placed in a Revit model have names that contain the keywords of
' a classification rule set, and lists each type with a pass or fail image in a DevExpress grid.
' InitData must run first: it picks the category list and rule source from CheckType, loads the
' rules, groups placed instances by type into the shared m_AllElems collection, then builds
' TaesList and the grid table from them. Keyword rules live in m_dicXmlKeyRule, which the search
' and settings handlers reload and rewrite. Model changes are not made here directly; handlers set
' an order string on m_select and raise m_Ex1Event so Revit runs that handler in its API context.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ElteNex
Imports PeltaTia.XmlHelp
Imports ComponentFunctionLib
Imports DevExpress.Data.Filtering
Imports FuncIxreVik.PubModule
Imports ProjectXmlAndImge
Imports RevitLibIxreVik
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml
Imports SqlDbOperating
Imports NewUserControlProjectGongJinag


Public Class CheckClassNameFrm
    ''' <summary>
    ''' Type ids to check; filled by InitData from one of two sources depending on CheckType, and
    ''' read by LoadTaes.
    ''' </summary>
    Public m_DataListId As List(Of ElementId)
    Public m_doc As Document
    ''' <summary>
    ''' One entry per placed type: its type id and the Collection of its instances taken from
    ''' m_AllElems.
    ''' </summary>
    Public TaesList As New List(Of TypeAndElems)
    Private m_select As CheckClassNameDatas
    Private m_Ex1Event As ExternalEvent 'Revit事件
    Public AllClassNames As New List(Of String)
    ''' <summary>
    ''' Outer key is a rule group (the rule name from GJXY.xml for "土建", the Speciality attribute
    ''' otherwise); inner map goes from class name to its keyword string, which may hold "," and ";"
    ''' separators.
    ''' </summary>
    Public m_dicXmlKeyRule As New Dictionary(Of String, Dictionary(Of String, String))
    Private CategoryNames As New List(Of String)
    Public CheckType As String
    ''' <summary>
    ''' Index 0 holds the √ image bytes and index 1 the × image bytes; LoadDataTogridControl relies
    ''' on that order.
    ''' </summary>
    Public imgs As New List(Of Byte())
    Public dt As New Data.DataTable
    ''' <summary>
    ''' Shared by every instance of the form; key is the type id as a string and each item is a
    ''' Collection of elements of that type.
    ''' </summary>
    Public Shared m_AllElems As New Collection

    ''' <summary>
    ''' The order matters: CategoryNames, imgs and the rules must be set before the grid is built,
    ''' and m_AllElems must be filled before LoadTaes, because LoadTaes skips any type id with no
    ''' entry there.
    ''' </summary>
    Public Sub InitData(doc As Document)
        '初始化族的类别
        If CheckType = "土建" Then
            CategoryNames = New List(Of String) From {"专用设备", "坡道", "墙", "天花板", "屋顶", "常规模型", "柱", "栏杆扶手", "楼板", "窗", "结构加强版", "结构基础", "结构柱", "结构框架", "结构连接", "门"}
        Else
            CategoryNames = New List(Of String) From {"常规模型", "机械设备", "软风管", "风管", "风道末端", "风管内衬", "风管管件", "风管附件", "风管附件", "安全设备", "护理呼叫设备", "数据设备", "火警设备", "灯具", "照明设备", "电气装置", "电气设备", "电缆桥架", "电缆桥架配件", "电话设备", "线管", "线管配件", "通讯设备", "卫浴装置", "喷头", "管件", "管道", "管道附件", "软管"}
        End If
        Dim cpath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)
        Dim selectImgPath As String = cpath + "\Resources" + "\" + "√.png"
        Dim unSelectImgPath As String = cpath + "\Resources" + "\" + "×.png"

        imgs.Add(getImageByte(selectImgPath))
        imgs.Add(getImageByte(unSelectImgPath))
        If CheckType = "土建" Then
            ReadXmlSettingToDIC()
        Else
            GetCptTypeMatchKeyList()
        End If

        ReadTjOstXml()
        ReadJzOstXml()
        TextBox1.Text = "输入名称中关键字"
        TextBox1.ForeColor = System.Drawing.Color.Gray
        GridView1.CloseEditor()
        GridView1.UpdateCurrentRow()
        ' Groups the grid by its first two grouping columns as set up in the designer.
        GridView1.GroupCount = 2
        m_select = New CheckClassNameDatas
        m_select.ccn = Me
        ' The handler object keeps a back reference to this form so that queued orders can reach
        ' the form's data.
        m_Ex1Event = ExternalEvent.Create(m_select)
        m_doc = doc
        GetAllElemCol(doc)
        If CheckType = "土建" Then
            ' For "土建" the ids come from the shared library; any other CheckType uses
            ' GetAZElemTypes and the installation category list above.
            m_DataListId = NewUserControlProjectGongJinag.GetRevitData.GetRevitFamilyId(doc)
        Else
            m_DataListId = GetAZElemTypes()
        End If
        LoadTaes()
        LoadDatagrid()
    End Sub

    ''' <summary>
    ''' Collects the distinct type ids of non-type elements whose category name is in CategoryNames.
    ''' It reads FuncIxreVik.PubModule.doc rather than a document argument. Elements with no
    ''' category or an invalid type id (value -1) are skipped, and List.Contains keeps each type id
    ''' once.
    ''' </summary>
    Public Function GetAZElemTypes() As List(Of ElementId)
        Dim _elems As List(Of Element) = New Autodesk.Revit.DB.FilteredElementCollector(FuncIxreVik.PubModule.doc).WhereElementIsNotElementType().ToList()
        Dim types As List(Of ElementId) = New List(Of ElementId)()

        For Each _elem As Element In _elems
            If _elem.Category Is Nothing Then
                Continue For
            End If

            If Not CategoryNames.Contains(_elem.Category.Name) Then
                Continue For
            End If

            If _elem.GetTypeId() Is Nothing OrElse _elem.GetTypeId() = New ElementId(-1) Then
                Continue For
            End If

            If types.Contains(_elem.GetTypeId()) Then
                Continue For
            End If

            types.Add(_elem.GetTypeId())
        Next

        Return types
    End Function

    ''' <summary>
    ''' Reads the whole file into a byte array sized from the stream length; the array bounds are
    ''' Length - 1 because VB gives the upper index, not the count.
    ''' </summary>
    Public Function getImageByte(imagePath As String) As Byte()
        Dim files As New IO.FileStream(imagePath, IO.FileMode.Open)
        Dim byteImage(files.Length - 1) As Byte
        files.Read(byteImage, 0, byteImage.Length)
        files.Close()

        Return byteImage
    End Function

    ''' <summary>
    ''' Sets the search box to contains-matching with a dropdown opened by double click and twelve
    ''' visible rows.
    ''' </summary>
    Private Sub AddSearchData()
        txt_search.Client = Nothing
        txt_search.Properties.FilterCondition = FilterCondition.Contains
        txt_search.Properties.ShowClearButton = False
        txt_search.Properties.ShowDropDown = DevExpress.XtraEditors.Controls.ShowDropDown.DoubleClick
        txt_search.Properties.ShowMRUButton = False
        txt_search.Properties.AllowRemoveMRUItems = False
        txt_search.Properties.ShowSearchButton = True
        txt_search.Properties.DropDownRows = 12
        txt_search.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
    End Sub

    ''' <summary>
    ''' Expects a root whose children are rule elements with a "name" attribute, each holding items
    ''' with "name" and "tag"; the tag becomes the keyword string. If loading returns Nothing, the
    ''' file is passed through EncryptionXml once and loaded again. A repeated item name within one
    ''' rule, or a repeated rule name, makes Dictionary.Add throw.
    ''' </summary>
    Public Sub ReadXmlSettingToDIC()
        Dim m_docConfig As New docConfigLib
        Dim xmlpath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) + "\PropertyConfig\" + "GJXY.xml"
        Dim xd As XmlDocument = m_docConfig.loadXml(xmlpath)
        If xd Is Nothing Then
            m_docConfig.EncryptionXml(xmlpath)
            xd = m_docConfig.loadXml(xmlpath)
        End If
        Dim root As XmlElement = xd.DocumentElement
        m_dicXmlKeyRule.Clear()
        AllClassNames.Clear()
        For Each rule As XmlElement In root.ChildNodes
            Dim clsName As String = rule.GetAttribute("name")
            Dim keyRange As New Dictionary(Of String, String)

            For Each item As XmlElement In rule.ChildNodes

                Dim kw As String = item.GetAttribute("name")
                Dim tg As String = item.GetAttribute("tag")
                keyRange.Add(kw, tg)
                '将所有的分类名称收集起来，用于按名搜索
                If Not AllClassNames.Contains(kw) Then
                    AllClassNames.Add(kw)
                End If
            Next
            m_dicXmlKeyRule.Add(clsName, keyRange)
        Next
    End Sub

    '读取同时满足分类key的xml配置文件
    Private Sub GetCptTypeMatchKeyList()
        Dim m_cnfFilePath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) + "\PropertyConfig\" + "晨曦安装属性设置new.xml"

        Dim Xml As XmlDocument = GetDecryptContent(m_cnfFilePath)
        ' Every child of AZConfig/ClassificationKeyConvert becomes one keyword entry under its
        ' Speciality; a missing node leaves xnConv as Nothing.
        Dim xnConv = Xml.SelectSingleNode("AZConfig/ClassificationKeyConvert")
        m_dicXmlKeyRule.Clear()
        AllClassNames.Clear()
        For Each relm As XmlElement In xnConv.ChildNodes
            Dim specialityStr As String = relm.GetAttribute("Speciality")
            Dim familyStr As String = relm.GetAttribute("Name")
            Dim keyRange As String = relm.GetAttribute("KeyWord")
            Dim KeyWordDic As Dictionary(Of String, String) = Nothing

            If Not AllClassNames.Contains(familyStr) Then
                AllClassNames.Add(familyStr)
            End If

            If Not m_dicXmlKeyRule.TryGetValue(specialityStr, KeyWordDic) Then
                KeyWordDic = New Dictionary(Of String, String)
                m_dicXmlKeyRule.Add(specialityStr, KeyWordDic)
            End If

            If Not KeyWordDic.ContainsKey(familyStr) Then
                KeyWordDic.Add(familyStr, keyRange)
            Else
                KeyWordDic(familyStr) = keyRange
            End If

        Next

    End Sub

    ''' <summary>
    ''' Replaces the shared TJElem list with the integer values of the BuiltInCategory names listed
    ''' in TJOST.xml; a missing or unreadable file leaves the list empty.
    ''' </summary>
    Public Sub ReadTjOstXml()
        '读取配置文件到集合,土建OST类型
        NewUserControlProjectGongJinag.PubModule.TJElem = New List(Of Integer)
        Dim m_docConfig As New docConfigLib
        Dim xmlpath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) + "\PropertyConfig\" + "TJOST.xml"
        Dim xd As XmlDocument = m_docConfig.loadXml(xmlpath)
        If xd Is Nothing Then Return
        Dim root As XmlElement = xd.DocumentElement
        For Each item As XmlElement In root.ChildNodes

            Dim k As String = item.GetAttribute("value")
            ' A value that is not a BuiltInCategory name makes Enum.Parse throw, so the rest of
            ' the list is not read.
            Dim ost As BuiltInCategory = [Enum].Parse(GetType(BuiltInCategory), k)
            If [Enum].IsDefined(GetType(BuiltInCategory), ost) Then
                NewUserControlProjectGongJinag.PubModule.TJElem.Add(CInt(ost))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as ReadTjOstXml but for JZOST.xml, filling the shared JZElem list.
    ''' </summary>
    Public Sub ReadJzOstXml()
        '读取配置文件到集合,建筑OST类型
        NewUserControlProjectGongJinag.PubModule.JZElem = New List(Of Integer)
        Dim m_docConfig As New docConfigLib
        Dim xmlpath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) + "\PropertyConfig\" + "JZOST.xml"
        Dim xd As XmlDocument = m_docConfig.loadXml(xmlpath)
        If xd Is Nothing Then Return
        Dim root As XmlElement = xd.DocumentElement
        For Each item As XmlElement In root.ChildNodes

            Dim k As String = item.GetAttribute("value")
            Dim ost As BuiltInCategory = [Enum].Parse(GetType(BuiltInCategory), k)
            If [Enum].IsDefined(GetType(BuiltInCategory), ost) Then
                NewUserControlProjectGongJinag.PubModule.JZElem.Add(CInt(ost))
            End If
        Next
    End Sub


    '获取构件类型绑定的构件
    Public Sub LoadTaes()
        TaesList.Clear()
        For Each idValue As ElementId In m_DataListId
            If Not m_AllElems.Contains(idValue.ToString) Then
                '遇到没放置的构件类型，直接跳过处理下一个构件类型数据
                Continue For
            End If
            Dim elem As Element = m_doc.GetElement(idValue)
            Dim eType = elem.Category
            If eType Is Nothing Then
                Continue For
            End If
            '不是空值，以及放置在图纸上的构件的类型
            Dim isItemExist As Boolean = False
            For Each tae As TypeAndElems In TaesList
                If tae.TypeId.IntegerValue = idValue.IntegerValue Then
                    isItemExist = True
                    Exit For
                End If
            Next

            If isItemExist = False Then
                Dim tae As New TypeAndElems
                tae.TypeId = idValue
                tae.Elems = m_AllElems.Item(idValue.ToString)
                TaesList.Add(tae)
            End If
        Next
    End Sub

    '加载数据
    Public Sub LoadDatagrid(Optional kw As String = Nothing)
        dt = New Data.DataTable
        dt.Columns.Add("ID")
        dt.Columns.Add("Family")
        dt.Columns.Add("FamilyType")
        dt.Columns.Add("ElemType")
        dt.Columns.Add("CheckName")
        dt.Columns.Add("KeyWord")
        dt.Columns.Add("ClassName")
        ' Holds the image bytes so the grid can show √ or × in the row.
        dt.Columns.Add("ResultImg", GetType(Byte()))
        dt.Columns.Add("Result")
        Dim list As New List(Of String)
        LoadDataTogridControl(list, dt, kw)
        GridControl1.DataSource = dt
    End Sub

    ''' <summary>
    ''' For each type in TaesList, one row is added only if its name contains kw (when given) and
    ''' its category is in CategoryNames. Rule groups are searched in dictionary order, and the
    ''' first class whose keywords match decides KeyWord and ClassName.
    ''' </summary>
    Public Sub LoadDataTogridControl(list As List(Of String), ByRef dt As Data.DataTable, Optional kw As String = Nothing)
        For Each tae As TypeAndElems In TaesList

            Dim elemcnt As ElementId = tae.TypeId
            Dim elem As Element = m_doc.GetElement(elemcnt)
            Dim dr As DataRow = dt.NewRow
            '过滤关键字
            If kw IsNot Nothing Then
                If Not elem.Name.Contains(kw) Then
                    Continue For
                End If
            End If
            If elem.Category Is Nothing Then
                Continue For
            End If

            If Not CategoryNames.Contains(elem.Category.Name) Then
                Continue For
            End If

            Dim checkResult As String = ""
            Dim classKey As String = ""
            Dim keyValue As String = ""
            Dim checkName As String = ""
            Dim judgeName As String = ""

            If CheckType = "土建" Then
                judgeName = elem.Name

            ElseIf CheckType = "安装" Then
                ' For "安装" the family name is appended so keywords can match either part; for any
                ' other CheckType judgeName stays empty and no keyword can match.
                judgeName = elem.Name + elem.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString
            End If

            For Each value In m_dicXmlKeyRule.Values
                For Each kvp As KeyValuePair(Of String, String) In value
                    ' A value with ";" is a list of groups, and a group passes only when at least
                    ' two of its comma-separated keywords occur. Example: "A,B;C" with a name
                    ' containing A and B gives count 2 and keyValue "A,B"; a name containing only
                    ' C gives count 1, so the group fails.
                    If kvp.Value.Contains(";") Then
                        Dim list1 = kvp.Value.Split(";").ToList
                        Dim count As Integer = 0
                        For Each item As String In list1
                            count = 0
                            keyValue = ""
                            Dim rules() As String = item.Split(",")
                            For Each key As String In rules
                                If Not String.IsNullOrEmpty(key) Then
                                    If judgeName.Contains(key) Then
                                        '用一个字符串记录命中的关键字，多个匹配的情况，用逗号当分隔符.后面搜索分类名称时，跳过逗号分隔符额的处理．
                                        keyValue = keyValue + key + ","
                                        classKey = kvp.Key
                                        count += 1
                                    End If
                                End If
                            Next
                            If count >= 2 Then
                                Exit For
                            Else
                                ' A group with fewer than two hits discards its partial keywords
                                ' and class so they cannot leak into the next group or the row.
                                keyValue = ""
                                classKey = ""
                            End If

                        Next
                        If count >= 2 Then
                            '把最后一个逗号去掉。
                            keyValue = keyValue.TrimEnd(",")
                            ' Leaves the class loop; the check after it then ends the search over
                            ' the rule groups.
                            Exit For
                        End If

                    Else
                        ' Without ";" the value is a list of alternatives; the first non-empty
                        ' keyword found in judgeName decides the match, so "A,B" with a name
                        ' containing B gives keyValue "B".
                        Dim rules() As String = kvp.Value.Split(",")
                        For Each key As String In rules
                            If Not String.IsNullOrEmpty(key) Then
                                If judgeName.Contains(key) Then
                                    keyValue = key
                                    classKey = kvp.Key
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                    If Not String.IsNullOrEmpty(keyValue) Then
                        Exit For
                    End If

                Next
                If Not String.IsNullOrEmpty(keyValue) Then
                    Exit For
                End If
            Next

            ' An empty keyValue after the search is the only failure test; ClassName then stays
            ' empty as well.
            If String.IsNullOrEmpty(keyValue) Then
                checkResult = "构件名称不满足分类要求"
                dr("ResultImg") = imgs(1)
            Else
                checkResult = "构件名称满足分类要求"
                dr("ResultImg") = imgs(0)
            End If

            dr("ID") = elemcnt.IntegerValue.ToString
            dr("Family") = elem.Category.Name
            dr("FamilyType") = elem.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString
            dr("ElemType") = elem.Name
            dr("CheckName") = checkName
            dr("KeyWord") = keyValue
            dr("Result") = checkResult
            dr("ClassName") = classKey
            dt.Rows.Add(dr)
        Next
    End Sub


    ''' <summary>
    ''' Looks up KeyWord in pub_cpt_Rule_map for the given type name; with several rows the last row
    ''' read wins, and a failed query or no rows gives an empty string.
    ''' </summary>
    Public Function GetKeyWord(cn As String) As String
        GetKeyWord = ""
        Dim m_set As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cn)
        If Not g_db.QueryInterfacePara("select KeyWord from pub_cpt_Rule_map " & " where typeName =?", m_set, "查询图层信息出错！") Then Return GetKeyWord

        For i As Integer = 0 To m_set.Tables(0).Rows.Count - 1
            GetKeyWord = m_set.Tables(0).Rows(i).Item(0).ToString
        Next
    End Function

    ''' <summary>
    ''' Fills m_AllElems with every element that has a valid type id and is collected from a
    ''' temporary 3D view, grouped by type id. If the view cannot be created, a message is shown and
    ''' the earlier contents of m_AllElems are returned unchanged.
    ''' </summary>
    Public Function GetAllElemCol(doc As Document) As Collection
        '创建新的3D视图，确保能显示所有族类型的构件
        Dim m_new3View As View3D = RevitClass.Create3DView(doc, "临时三维视图")
        If m_new3View Is Nothing Then
            MsgBox("数据获取发生异常！", vbOKOnly, "提示：")
            Return m_AllElems
        End If

        Dim tran As New Transaction(doc, "ChangePhase")
        tran.Start()
        ' The view's phase parameter is set to ElementId -1 inside its own transaction before the
        ' elements are collected from that view.
        Dim paragModel As Parameter = m_new3View.Parameter(BuiltInParameter.VIEW_PHASE)
        paragModel.Set(New ElementId(-1))
        tran.Commit()

        ' Cleared only after the view exists, so a failed view creation keeps the old groups.
        m_AllElems.Clear()
        Dim elems As IList(Of Element) = New FilteredElementCollector(doc, m_new3View.Id).ToElements
        For Each elem As Element In elems
            Dim etype As ElementId = elem.GetTypeId
            If etype Is Nothing Then
                Continue For
            End If
            If etype = New ElementId(-1) Then
                Continue For
            End If
            ' The Collection key is the type id string, which is the same key LoadTaes and
            ' LoadDataTogridControl use for lookups.
            If m_AllElems.Contains(etype.ToString) Then
                Dim col As Collection = m_AllElems.Item(etype.ToString)
                col.Add(elem)
            Else
                Dim col As New Collection
                col.Add(elem)
                m_AllElems.Add(col, etype.ToString)
            End If
        Next
        Dim ts As New Transaction(doc, "Delete")
        ' The temporary view is deleted in its own transaction; a failed delete is swallowed, and
        ' the Finally block still commits.
        Try
            ts.Start()
            doc.Delete(m_new3View.Id)
        Catch ex As Exception

        Finally
            ts.Commit()
        End Try

        Return m_AllElems
    End Function

    ''' <summary>
    ''' Maps a caption to a class name through pub_cpt_class_map; no rows returns the input
    ''' unchanged, and a failed query returns Nothing.
    ''' </summary>
    Public Function getEntity(classname As String) As String
        '通过数据库表获取构件对象类别
        Dim m_set As DataSet = Nothing
        Dim strSql As String = "select  className from pub_cpt_class_map where caption = ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(classname)
        If Not g_db.QueryInterfacePara(strSql, m_set, "查询构件类型表不成功！") Then Return Nothing
        If m_set.Tables(0).Rows.Count = 0 Then
            Return classname
        Else
            Return m_set.Tables(0).Rows(0).Item(0).ToString
        End If
    End Function

    Private Sub GridView1_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanged
        ' Only edits to the ElemType column are passed on; the event args are stored so the
        ' external event handler can read the edited row and value.
        If e.Column.Name <> "ElemType" Then Exit Sub
        m_select.OrderStr = "ChangeName"
        m_select.e = e
        m_Ex1Event.Raise()
    End Sub


    ''' <summary>
    ''' Returns Nothing when a type of the same class and category already has newName within the
    ''' same family; otherwise returns the duplicate made by ElementType.Duplicate. It needs an open
    ''' transaction in the caller for the duplicate step.
    ''' </summary>
    Public Function ElementTypeDuplicate(doc As Document, type As ElementType, newName As String) As ElementType
        Dim oKmc_Type As IList(Of Element) = New FilteredElementCollector(doc).OfClass(type.[GetType]).OfCategoryId(type.Category.Id).ToElements()
        For Each eleType1 As Element In oKmc_Type
            If newName = eleType1.Name Then
                Dim lay As ElementType = eleType1
                If type.FamilyName = lay.FamilyName Then
                    Return Nothing
                End If
            End If
        Next
        Dim newType As ElementType = type.Duplicate(newName)
        Return newType
    End Function

    ''' <summary>
    ''' Collects the instance ids of every selected row's type and asks the external handler to
    ''' select them; elements that are no longer valid objects are left out.
    ''' </summary>
    Private Sub GridView1_DoubleClick(sender As Object, e As EventArgs) Handles GridView1.DoubleClick
        If GridView1.SelectedRowsCount = 0 Then
            Exit Sub
        End If

        Dim elemIds As New List(Of ElementId)
        For Each rowIndex As Integer In GridView1.GetSelectedRows.ToList
            If GridView1.GetDataRow(rowIndex) Is Nothing Then Continue For
            ' The ID column holds the type id as text, written by LoadDataTogridControl.
            Dim eid As New ElementId(CInt(GridView1.GetDataRow(rowIndex)("ID").ToString))
            For Each tae As TypeAndElems In TaesList
                If tae.TypeId.IntegerValue = eid.IntegerValue Then
                    Dim elems As Collection = tae.Elems
                    For Each elem As Element In elems
                        If elem.IsValidObject Then
                            elemIds.Add(elem.Id)
                        End If
                    Next
                End If
            Next
        Next
        m_select.OrderStr = "SelectElem"
        m_select.selectElems = elemIds
        m_Ex1Event.Raise()
    End Sub

    ''' <summary>
    ''' The gray prompt text doubles as an empty value, so it is cleared on focus and restored on
    ''' leave when nothing was typed.
    ''' </summary>
    Private Sub TextBox1_Enter(sender As Object, e As EventArgs) Handles TextBox1.Enter
        If Me.TextBox1.Text = "输入名称中关键字" Then
            Me.TextBox1.Text = ""
            TextBox1.ForeColor = System.Drawing.Color.Black
        End If

    End Sub

    Private Sub TextBox1_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave
        If Me.TextBox1.Text = "" Then
            Me.TextBox1.Text = "输入名称中关键字"
            Me.TextBox1.ForeColor = System.Drawing.Color.Gray
        End If

    End Sub

    Private Sub btnBatchName_Click(sender As Object, e As EventArgs) Handles btnBatchName.Click
        m_select.OrderStr = "BatchName"
        m_Ex1Event.Raise()
    End Sub

    Private Sub btnBatchFamily_Click(sender As Object, e As EventArgs) Handles btnBatchFamily.Click
        m_select.OrderStr = "BatchFamilyName"
        m_Ex1Event.Raise()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' For "土建", the rules form gets the same m_dicXmlKeyRule instance; on OK the dictionary is
    ''' written back to GJXY.xml in the layout ReadXmlSettingToDIC reads and the grid refresh is
    ''' queued, while on cancel the file is read again. Otherwise the rules are reloaded from the
    ''' installation file only on OK.
    ''' </summary>
    Private Sub btnClassName_Click(sender As Object, e As EventArgs) Handles btnClassName.Click
        If CheckType = "土建" Then
            Dim frm As New TypeRuleForm(m_dicXmlKeyRule)
            frm.TopLevel = True
            Dim rt = frm.ShowDialog()
            If rt = DialogResult.OK Then
                Dim m_docConfig As New docConfigLib
                Dim docXML As New XmlDocument
                ' Rule groups and their items both use "param" elements with a "name" attribute;
                ' only items carry "tag", which holds the keyword string.
                Dim docroot As XmlElement = docXML.CreateElement("root")
                Dim root As XmlNode = docXML.AppendChild(docroot)
                For Each keyValue As KeyValuePair(Of String, Dictionary(Of String, String)) In m_dicXmlKeyRule
                    Dim categoryElement As XmlElement
                    categoryElement = docXML.CreateElement("param")
                    categoryElement.SetAttribute("name", keyValue.Key)
                    For Each item As KeyValuePair(Of String, String) In keyValue.Value
                        Dim itemElement As XmlElement
                        itemElement = docXML.CreateElement("param")
                        itemElement.SetAttribute("name", item.Key)
                        itemElement.SetAttribute("tag", item.Value)
                        categoryElement.AppendChild(itemElement)
                    Next
                    root.AppendChild(categoryElement)
                Next

                Dim cpath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)
                Dim xmlpath As String = cpath + "\PropertyConfig\" + "GJXY.xml"
                docXML.Save(xmlpath)
                ' The file is saved as plain XML first and then passed to EncryptionXml, matching
                ' the way ReadXmlSettingToDIC handles a file it cannot load.
                m_docConfig.EncryptionXml(xmlpath)
                m_select.OrderStr = "ReFresh"
                m_Ex1Event.Raise()
            Else
                ReadXmlSettingToDIC()
            End If
        Else
            Dim frm As New ElteNex.ClassificationRulesFrm()
            Dim rt = frm.ShowDialog()
            If rt = DialogResult.OK Then
                GetCptTypeMatchKeyList()
                m_select.OrderStr = "ReFresh"
                m_Ex1Event.Raise()
            End If
        End If
    End Sub

    Private Sub txt_search_SelectedValueChanged(sender As Object, e As EventArgs) Handles txt_search.SelectedValueChanged

    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' The prompt text means no filter was entered, so nothing is reloaded.
        If Me.TextBox1.Text = "输入名称中关键字" Then
            Exit Sub
        End If

        ' Input made only of spaces counts as empty and reloads the grid unfiltered; any other
        ' input is used as is, without trimming.
        If Me.TextBox1.Text <> Nothing AndAlso Replace(Me.TextBox1.Text, " ", "") <> "" Then
            LoadDatagrid(Me.TextBox1.Text)
        Else
            Me.TextBox1.Text = ""
            LoadDatagrid()
        End If
    End Sub

    ''' <summary>
    ''' Restores the prompt and reloads every row without a filter.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.TextBox1.Text = "输入名称中关键字"
        TextBox1.ForeColor = System.Drawing.Color.Gray
        LoadDatagrid()
    End Sub
End Class
