' Edits one placed Revit support family instance through a DevExpress vertical property grid,
' showing the result in a live section-view preview and keeping its dimension tags in step. The
' constructor loads the type and size XML files and builds grid rows from the "U型吊架" family node.
' On load, VGridInit restores row values and the support logic object from JSON stored on the
' instance; CreatePreView and the dimension setup depend on that object, so VGridInit has to run
' first. Every cell edit goes through ParameterValueChange, which dispatches on the row's XML
' "parameEnum" attribute and can recurse into linked rows. Closing the form calls Save, which
' writes the editable row values, pipe ids, cut point and fitting ids back to the instance as
' JSON.
Imports System.Windows.Forms.Integration
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Container
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Rows
Imports Newtonsoft.Json
Imports RevitDevHelper
Imports RevitLibIxreVik
Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox

Public Class EditPipeForm
    ''' <summary>
    ''' Captured once when the form is created; every transaction in this form runs against this
    ''' document.
    ''' </summary>
    Dim doc As Document = RevitData.Revit.Doc

    ''' <summary>
    ''' Created only in VGridInit when saved data names pipes, and reused by Save for several
    ''' start/commit pairs; while it stays Nothing, Save writes nothing.
    ''' </summary>
    Public Ts As Transaction '事务

    Public OriginFamilyInstance As FamilyInstance

    ''' <summary>
    ''' One CategoryRow per "parameGroup" XML node, in document order; elsewhere index 0 is the
    ''' first group and index 1 the second, and specific captions are looked up in one or the other.
    ''' </summary>
    Private _listSymbolPropertys As New List(Of BaseRow)

    Private _xmlDoc As XElement = Nothing

    ''' <summary>
    ''' The family element matched in GetPropertysSymbol; each row's metadata is found by searching
    ''' its descendant "parame" elements for a "name" equal to the row caption, so captions and XML
    ''' names have to match.
    ''' </summary>
    Private _currentXmlFamilyNode As XElement

    Private _xmlPath = IO.Path.Combine(App.RootPath, "PropertyConfig\HangersAndSupportsType.xml")

    Private _xmlSizePath = IO.Path.Combine(App.RootPath, "PropertyConfig\SpecificationsSetting.xml")

    Private _xmlSize As XElement = Nothing

    ''' <summary>
    ''' Set in VGridInit only when the saved JSON contains a "管道" entry; almost every handler below
    ''' calls into it.
    ''' </summary>
    Private _supportBll As MEPCurveSupportBLL

    ''' <summary>
    ''' False while InitInstance re-applies every row as a batch, True otherwise;
    ''' ParameterValueChange uses it to decide whether to refresh dimension tags and which follow-up
    ''' rows to re-run.
    ''' </summary>
    Dim _isChangeFinished As Boolean = False



    ''' <summary>
    ''' One caption/value pair of the saved support data; a list of these is the JSON stored on the
    ''' instance. Json.NET writes the public fields Caption and Value and ignores the private
    ''' properties below by default.
    ''' </summary>
    Public Class SupportDataClass
        Public Caption As String = ""
        Public Value As String = ""
        ''' <summary>
        ''' Parameterless constructor lets JsonConvert create instances while deserializing.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(Caption As String, Value As String)
            Me.Caption = Caption
            Me.Value = Value
        End Sub

        Private Property _caption As String
            Get
                Return Caption
            End Get
            Set(newCaption As String)
                Caption = newCaption
            End Set
        End Property

        Private Property _value As String
            Get
                Return Value
            End Get
            Set(newValue As String)
                Value = newValue
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Needs at least one reference; only the first is used, and its element becomes the edited
    ''' instance through an implicit conversion to FamilyInstance.
    ''' </summary>
    Public Sub New(list As List(Of Reference))
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        _xmlDoc = XElement.Load(_xmlPath)
        ' Both XML files are loaded before the rows are built, because GetPropertysSymbol reads
        ' _xmlDoc and later size lookups read _xmlSize.
        _xmlSize = XElement.Load(_xmlSizePath)
        OriginFamilyInstance = doc.GetElement(list(0))
        ' The fixed family name selects which XML family node supplies the rows, so the grid
        ' exists before Load runs.
        GetPropertysSymbol("U型吊架")
    End Sub

    Private Sub EditPipeForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' VGridInit creates _supportBll, which CreatePreView and the dimension code below read, so
        ' this order is required.
        VGridInit()
        CreatePreView()
        Using trans As New Transaction(doc)
            trans.Start("create dimen")
            ' The tag object is built inside a transaction from the instance id, limit points and
            ' the preview view created just above.
            Dim dimenZdj As New DimenZdjClass(_supportBll.OriginFamilyInstance.Id, _supportBll.LimitPoints, "U型吊架", _supportBll.PreView)
            dimension.DimenZdjClass = dimenZdj
            trans.Commit()
        End Using

        If Not dimension.DimenZdjClass Is Nothing Then
            ' Direction and dimension values come from the restored grid rows, keyed by the same
            ' family name used to build them.
            dimension.DimenZdjClass._direcChange = dimension.GetDirection(_listSymbolPropertys, "U型吊架")
            dimension.DimenZdjClass._dimemsionValue = dimension.transRowToDic(_listSymbolPropertys, "U型吊架")
            dimension.ViewCutPoint = _supportBll.ViewCutPoint
        End If
        Using trans As New Transaction(doc)
            trans.Start("create dimen")
            ' Tagging runs in its own transaction after the maps are filled, so the tags use the
            ' restored values.
            dimension.TagZdj(dimension.DimenZdjClass, doc)
            trans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Builds a section view from the support's view box with scale 100, fine detail and
    ''' shaded-with-edges display, with the crop box hidden and inactive, then shows it in the WPF
    ''' host.
    ''' </summary>
    Private Sub CreatePreView()

        Dim vf = New FilteredElementCollector(doc).OfClass(GetType(ViewFamilyType))
        Dim elevationType = vf.FirstOrDefault(Function(v) DirectCast(v, ViewFamilyType).ViewFamily = ViewFamily.Elevation)
        '创建立面视图
        Dim viewBox As BoundingBoxXYZ = _supportBll.ViewBox
        ' CreateViewBLL takes a list of Element, so the MEP curves are cast before being passed.
        Dim mepCurveLists As List(Of Element) = _supportBll.ListMEPCurve.Select(Function(m) DirectCast(m, Element)).ToList()

        Dim viewBll As New CreateViewBLL(doc, New DetailViewSetting(100, ViewDetailLevel.Fine, DisplayStyle.ShadingWithEdges, Nothing) With {
                    .CropBoxVisible = False,
                    .CropBoxActive = False
                }, mepCurveLists)

        Using trans As New Transaction(doc)
            trans.Start("create preview")
            Dim secview = viewBll.CreateSectionView(viewBox)
            ' Stored on the support object so the dimension code in Load can tag inside this same
            ' view.
            _supportBll.PreView = secview
            ' The instance and any saved fittings are unhidden so they appear in the section.
            secview.UnhideElements(New List(Of ElementId) From {OriginFamilyInstance.Id})
            '显示管道附件
            If Not _supportBll._listPipeFittings Is Nothing AndAlso _supportBll._listPipeFittings.Count > 0 Then
                secview.UnhideElements(_supportBll._listPipeFittings.Select(Function(e) e.Id).ToList())
            End If
            trans.Commit()
            ' The preview control is created after Commit, so the view it shows is already part of
            ' the committed model.
            pvControl = New PreviewControl(doc, secview.Id)
            Me.ElementHostRvtView.Child = pvControl
        End Using

    End Sub

    ''' <summary>
    ''' 打开对话框，初始化参数
    ''' </summary>
    Private Sub VGridInit()
        If OriginFamilyInstance Is Nothing Then Return
        ' "支吊架布置数据" is the same property Save writes; an empty or missing value leaves the rows at
        ' their XML defaults and _supportBll unset.
        Dim propertyChange As String = RevitDBOClass.GetPropertyValue(OriginFamilyInstance, "支吊架布置数据", doc)
        If propertyChange Is Nothing OrElse propertyChange = "" Then Return
        ' Expected format is a JSON array of objects with Caption and Value fields.
        Dim listJson As List(Of SupportDataClass) = JsonConvert.DeserializeObject(Of List(Of SupportDataClass))(propertyChange)
        Dim diction As New Dictionary(Of String, String)
        If listJson.Count > 0 Then
            For i = 0 To listJson.Count - 1
                ' When a caption appears more than once, the first occurrence wins.
                If Not diction.ContainsKey(listJson(i).Caption) Then
                    diction.Add(listJson(i).Caption, listJson(i).Value)
                End If

            Next
            '先判断是否含有管道
            If diction.ContainsKey("管道") Then
                ' Save writes ids with a trailing comma, e.g. "101,205," splits into "101", "205"
                ' and "", so the empty item is skipped below.
                Dim listPipeId = diction("管道").Split(",")
                Dim listPipe As New List(Of Reference)
                For Each item In listPipeId
                    If item = "" Then
                        Continue For
                    End If
                    ' CType throws on any non-numeric id text.
                    Dim pipe As New Reference(doc.GetElement(New ElementId(CType(item, Integer))))
                    listPipe.Add(pipe)
                Next
                ' "管道坐标" holds X,Y,Z joined by commas, as written by Save.
                Dim point = diction("管道坐标").Split(",")
                Dim viewCutPoint As New XYZ(CType(point(0), Double), CType(point(1), Double), CType(point(2), Double))
                _supportBll = New MEPCurveSupportBLL(doc, listPipe, viewCutPoint)
                Ts = New Transaction(doc)
                ' The existing symbol and instance are handed over so later edits change this
                ' instance rather than placing a new one.
                _supportBll._currentFamilySymbol = OriginFamilyInstance.Symbol
                _supportBll.OriginFamilyInstance = OriginFamilyInstance

            End If
            '再判断是否含有管卡
            If diction.ContainsKey("管卡") Then
                Dim listPipeFitting = diction("管卡").Split(",")
                Dim listFamilyInstance As New List(Of FamilyInstance)
                For Each item In listPipeFitting
                    If item = "" Then
                        Continue For
                    End If
                    listFamilyInstance.Add(doc.GetElement(New ElementId(CType(item, Integer))))
                Next
                _supportBll._listPipeFittings = listFamilyInstance
            End If


            ' Each child row whose caption has a saved value is focused and given that value;
            ' focusing matters because the lookup below reads FocusedRow.
            For i = 0 To vgcParamSetting.Rows.Count - 1
                For j = 0 To vgcParamSetting.Rows(i).ChildRows.Count - 1
                    Dim key As String = vgcParamSetting.Rows(i).ChildRows(j).Properties.Caption
                    If diction.ContainsKey(key) Then
                        vgcParamSetting.FocusedRow = vgcParamSetting.Rows(i).ChildRows(j)
                        vgcParamSetting.Rows(i).ChildRows(j).Properties.Value = diction(key)

                        '特殊处理管卡类型
                        '先构建一个链接
                        Dim elementref = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("name").Value.Equals(vgcParamSetting.FocusedRow.Properties.Caption))
                        Dim familyName As String = _currentXmlFamilyNode.Attribute("name").Value
                        Dim direc As String = _currentXmlFamilyNode.Attribute("direction")?.Value
                        Dim paraName As String = elementref.Attribute("name").Value
                        Dim paraRevitName As String = elementref.Attribute("revitName").Value
                        Dim paraDefaultValue As String = elementref.Attribute("defaultValue").Value
                        Dim parameEnum As String = elementref.Attribute("parameEnum").Value
                        ' "无" hides the wood block rows and deletes the fitting, "U型" creates a
                        ' plain clamp with zero sizes, and "U型(带木托)" shows the rows and passes
                        ' their thickness and width converted from millimetres.
                        If parameEnum = 13 Then
                            Dim thickRow As BaseRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("木托厚度"))
                            Dim widthRow As BaseRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("木托宽度"))
                            Dim value As String = vgcParamSetting.FocusedRow.Properties.Value.ToString
                            If value.Equals("无") Then
                                thickRow.Visible = False
                                widthRow.Visible = False
                                Using trans As New Transaction(doc)
                                    trans.Start("delete fitting")
                                    _supportBll.DeletePipeFitting()
                                    trans.Commit()
                                End Using

                            ElseIf value.Equals("U型") Then
                                thickRow.Visible = False
                                widthRow.Visible = False
                                _supportBll.CreatePipeFitting("CX-U型卡箍", 0, 0)
                            ElseIf value.Equals("U型(带木托)") Then
                                thickRow.Visible = True
                                widthRow.Visible = True
                                _supportBll.CreatePipeFitting("CX-U型卡箍（带木托）", PublicBLL.ConvertMmToFeet(thickRow.Properties.Value), PublicBLL.ConvertMmToFeet(widthRow.Properties.Value))

                            End If

                        End If
                    End If
                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' Only runs when VGridInit created Ts. The first transaction gathers every editable row and
    ''' pushes the four captions in paras to Revit; then pipe ids, cut point and fitting ids are
    ''' appended, and the JSON is stored in two more transactions.
    ''' </summary>
    Sub Save(vGrid As VGridControl)
        Dim listJson As New List(Of SupportDataClass)
        If Not Ts Is Nothing Then
            Ts.Start("add para")
            For i = 0 To vGrid.Rows.Count - 1
                Dim editorRow = vGrid.Rows(i)
                For j = 0 To editorRow.ChildRows.Count - 1
                    ' Read-only rows are neither saved nor restored; ReadOnlySizeParameterReset
                    ' fills them from Revit parameters instead.
                    If editorRow.ChildRows(j).Properties.AllowEdit Then
                        Dim paraName As String = editorRow.ChildRows(j).Properties.Caption
                        Dim paraValue As String = editorRow.ChildRows(j).Properties.Value.ToString
                        listJson.Add(New SupportDataClass(paraName, paraValue))
                        ''关键参数进行处理
                        If (paras.Contains(paraName)) Then
                            _supportBll.ChangeRvtParameter(paraName, paraValue)
                        End If

                    End If

                Next
            Next
            Ts.Commit()

            ' Ids are joined with a trailing comma, e.g. 101 and 205 give "101,205,", matching the
            ' empty-item skip in VGridInit.
            Dim strId As String = ""
            For Each id As ElementId In _supportBll._listref.Select(Function(e) e.ElementId).ToList()
                strId += (id.IntegerValue.ToString + ",")
            Next
            listJson.Add(New SupportDataClass("管道", strId))
            ' The cut point's coordinates are written as X,Y,Z and parsed back in the same order.
            Dim point As String = _supportBll.ViewCutPoint.X.ToString + "," + _supportBll.ViewCutPoint.Y.ToString + "," + _supportBll.ViewCutPoint.Z.ToString
            listJson.Add(New SupportDataClass("管道坐标", point))

            Dim strIdFitting As String = ""
            For Each item As FamilyInstance In _supportBll._listPipeFittings
                ' ElementId.ToString gives the integer value, which VGridInit parses back into an
                ' ElementId.
                strIdFitting += (item.Id.ToString() + ",")
            Next
            listJson.Add(New SupportDataClass("管卡", strIdFitting))
            Dim jsonStr As String = JsonConvert.SerializeObject(listJson)
            '给FamilySymbol添加实体属性--其他的暂时无处放置
            If OriginFamilyInstance IsNot Nothing Then
                ' The entity is attached and committed first, then the JSON is stored under
                ' "支吊架布置数据", the name VGridInit reads.
                Ts.Start("add Entity")
                RevitDBOClass.AddProperty(OriginFamilyInstance, RevitDBOClass.GetEntity("工匠数据集", doc, Nothing, ""))
                Ts.Commit()
                Ts.Start("add properValue")
                RevitDBOClass.SetProperValue(OriginFamilyInstance, doc, "支吊架布置数据", jsonStr)
                Ts.Commit()
            End If
        End If

    End Sub




    ''' <summary>
    ''' Disposed in FormClosed before Save runs.
    ''' </summary>
    Dim pvControl As PreviewControl


    Public dimension As New DimensionTag

    ''' <summary>
    ''' The only captions whose values Save writes to Revit parameters on close.
    ''' </summary>
    Dim paras() As String = {"竖杆类型", "横担类型", "竖杆规格", "横担规格"}

    ''' <summary>
    ''' 依据选择的度变类型，创建对应的参数设置项
    ''' </summary>
    ''' <param name="symbolItem"></param>
    Private Function GetPropertysSymbol(symbolItem As String)
        _listSymbolPropertys.Clear()

        ' Takes the first "family" element with a matching "name" anywhere in the XML and records
        ' it for every later metadata lookup.
        Dim threadInfoNode = _xmlDoc.Descendants.Elements("family").FirstOrDefault(Function(el) el.Attribute("name")?.Value.Equals(symbolItem))
        _currentXmlFamilyNode = threadInfoNode  '记录下当前的节点指向，为后续走读Xml文件做铺垫
        If Not threadInfoNode Is Nothing Then
            Dim paramGroupNodes = threadInfoNode.Elements("parameGroup")
            If paramGroupNodes IsNot Nothing AndAlso paramGroupNodes.Count > 0 Then
                For Each paramGroupNode In paramGroupNodes
                    Dim categoryRow As New CategoryRow(paramGroupNode.Attribute("name")?.Value)
                    Dim paramNodes = paramGroupNode.Elements("parame")
                    ' A "parame" with nested "parame" children gets no row of its own; only its
                    ' children do. The "10"/"11" cases in ParameterValueChange rely on this by
                    ' reading the parent node through elementref.Parent.
                    For Each paramNode In paramNodes
                        Dim children = paramNode.Elements("parame")
                        ' Elements never returns Nothing, so this effectively checks only for zero
                        ' children.
                        If children Is Nothing OrElse children.Count = 0 Then
                            Dim editrow = ConstructEditRowFromParamNode(paramNode)
                            categoryRow.ChildRows.Add(editrow)
                        Else
                            For Each child In children
                                Dim editChildrow = ConstructEditRowFromParamNode(child)
                                categoryRow.ChildRows.Add(editChildrow)
                            Next

                        End If
                    Next
                    _listSymbolPropertys.Add(categoryRow)
                Next
            End If

        End If

        ' The grid always shows exactly this list; if no family node matched, the grid ends up
        ' empty.
        vgcParamSetting.Rows.Clear()
        vgcParamSetting.Rows.AddRange(_listSymbolPropertys.ToArray)
    End Function

    ''' <summary>
    ''' The "readOnly" and "isPlay" attributes are read without a null check, so every parame node
    ''' must have them. "readOnly"="1" locks the row and "isPlay"="0" hides it.
    ''' </summary>
    Private Function ConstructEditRowFromParamNode(xnode As XElement) As EditorRow
        Dim attrName As XAttribute = xnode.Attribute("name")
        Dim readOffValue As String = xnode.Attribute("readOnly").Value
        Dim isPlay As String = xnode.Attribute("isPlay").Value
        Dim editRow As New EditorRow(attrName?.Value)
        editRow.Properties.Caption = attrName?.Value
        editRow.Properties.Value = xnode.Attribute("defaultValue")?.Value
        If readOffValue = "1" Then
            editRow.Properties.AllowEdit = False
            editRow.Properties.ReadOnly = True
        End If
        If isPlay = "0" Then editRow.Visible = False

        '解析RowEdit
        Dim editType As String = xnode.Attribute("editorType")?.Value
        Select Case editType
            Case "list"

                ' The "dataList" attribute is split on semicolons, e.g. "无;U型;U型(带木托)" gives three
                ' combo items; a missing attribute gives Nothing, and the row keeps the default
                ' editor.
                Dim listData = xnode.Attribute("dataList")?.Value.Split(";")
                If listData IsNot Nothing AndAlso listData.Count > 0 Then
                    Dim repository As New RepositoryItemComboBox()
                    For Each item In listData
                        repository.Items.Add(item)
                    Next
                    editRow.Properties.RowEdit = repository
                    ' Disabling the text editor limits the cell to the listed items.
                    repository.TextEditStyle = TextEditStyles.DisableTextEditor
                End If

            Case "btn"
                '为空，则表示输入框，否则含有按钮
                Dim repository As New RepositoryItemButtonEdit()
                editRow.Properties.RowEdit = repository
                ' The button editor is read-only, so a size can only be set through the dialog
                ' opened by the click handler.
                repository.ReadOnly = True

                ' All button rows share one handler, which works out the row from the grid's
                ' focused row.
                AddHandler repository.Click, AddressOf btnEditor_Click
        End Select

        Return editRow
    End Function

    ''' <summary>
    ''' Finds the type row paired with the focused size row by replacing "规格" with "类型", e.g. "横担规格"
    ''' becomes "横担类型", then offers the sizes listed under that type in the size XML.
    ''' </summary>
    Private Sub btnEditor_Click(sender As Object, e As EventArgs)
        Dim currentEditRow As BaseRow = vgcParamSetting.FocusedRow
        Dim typeEditRow As BaseRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(p) p.Properties.Caption = currentEditRow.Properties.Caption.Replace("规格", "类型"))
        If Not typeEditRow Is Nothing Then
            Dim sizes As (defaultSizeName As String, sizeNameList As List(Of Object)) = GetSizeData(_xmlSize, typeEditRow.Properties.Value)
            Dim setSizeForm As New SupportSizeSettingForm(sizes.sizeNameList)
            If setSizeForm.ShowDialog() = DialogResult.OK Then
                ' Only the size name is written back to the cell.
                currentEditRow.Properties.Value = setSizeForm.FocusRowObj.sizeName
            End If
        End If


    End Sub

    ''' <summary>
    ''' 单元格内容发生改变时，修正XML节点内容
    ''' 这里是获取GridView的设置作为初始值，确实无法与XML双向绑定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub vgcParamSetting_CellValueChanged(sender As Object, e As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs) Handles vgcParamSetting.CellValueChanged
        ' Works on the focused row rather than the event's row and marks the form as out of batch
        ' mode before dispatching.
        Dim editorRow As BaseRow = vgcParamSetting.FocusedRow

        _isChangeFinished = True
        ParameterValueChange(editorRow)
        '特殊处理，若为类型，则重置下拉文本
        If _supportBll.DicTypeToPre.ContainsKey(editorRow.Properties.Caption) Then
            Dim listProps As New List(Of BaseRow)
            listProps.AddRange(_listSymbolPropertys(1).ChildRows)
            listProps.AddRange(_listSymbolPropertys(0).ChildRows)
            ParametersReset(OriginFamilyInstance, listProps)
        ElseIf editorRow.ParentRow.Index = 0 Then
            ReadOnlySizeParameterReset()
        End If
    End Sub

    ''' <summary>
    ''' Central dispatcher: finds the row's XML node, exits on an empty value or hidden row, applies
    ''' the change according to "parameEnum", stores the final value as the node's "defaultValue",
    ''' then refreshes dimension tags. Several cases call it recursively for linked rows.
    ''' </summary>
    Private Sub ParameterValueChange(editorRow As EditorRow)
        Dim elementref = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("name").Value.Equals(editorRow.Properties.Caption))
        Dim familyName As String = _currentXmlFamilyNode.Attribute("name").Value
        Dim direc As String = _currentXmlFamilyNode.Attribute("direction")?.Value
        Dim paraName As String = elementref.Attribute("name").Value
        Dim paraRevitName As String = elementref.Attribute("revitName").Value
        Dim paraDefaultValue As String = elementref.Attribute("defaultValue").Value
        Dim parameEnum As String = elementref.Attribute("parameEnum").Value
        ' Unlike ValidatingEditor, this reads "validType" without a null check, so the attribute
        ' must exist on every node that reaches here.
        Dim validType As String = elementref.Attribute("validType").Value
        Dim currentValue = editorRow.Properties.Value.ToString
        ' Empty or hidden rows make no model change and leave the XML default as it was.
        If currentValue = "" Then
            Exit Sub
        End If
        If Not editorRow.Visible Then
            Exit Sub
        End If

        Select Case parameEnum
            Case "0"
                If editorRow.Properties.AllowEdit AndAlso editorRow.Visible Then
                    Using trans As New Transaction(doc)
                        trans.Start("change param")
                        ' "0" marks a numeric millimetre value converted to feet; an empty
                        ' "validType" passes the text unchanged; any other value opens and commits
                        ' the transaction without a change.
                        If validType.Equals("0") Then
                            '关联到C#端的任务，需要单独先处理
                            If paraName.StartsWith("木托") Then
                                _supportBll.ChangeFittingParameter(paraRevitName, PublicBLL.ConvertMmToFeet(Double.Parse(currentValue)))
                            Else
                                '这里避免增加后，单独修改了数值，还得考虑修改隐藏的“加固固件增加值”
                                _supportBll.ChangeRvtParameter(paraRevitName, PublicBLL.ConvertMmToFeet(Double.Parse(currentValue)))


                                If paraRevitName.Equals("固件增加值") Then
                                    _supportBll.ChangeRvtParameter("加固固件增加值", PublicBLL.ConvertMmToFeet(Double.Parse(currentValue)))
                                End If

                            End If

                        ElseIf String.IsNullOrEmpty(validType) Then
                            _supportBll.ChangeRvtParameter(paraRevitName, currentValue)
                        End If
                        trans.Commit()
                    End Using

                End If

            Case "1"
                ' The diagonal brace rows show or hide a1 and a2 in the first group: "无" hides
                ' both, and any other value shows them.
                If paraName.Equals("横向斜撑") OrElse paraName.Equals("纵向斜撑") Then
                    Dim a1Row As BaseRow = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("a1"))
                    Dim a2Row As BaseRow = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("a2"))
                    If Not a1Row Is Nothing AndAlso Not a2Row Is Nothing Then
                        If currentValue.Equals("无") Then
                            a1Row.Visible = False
                            a2Row.Visible = False
                        Else
                            a1Row.Visible = True
                            a2Row.Visible = True
                        End If
                    End If
                    _supportBll.ChangeDiagonal(currentValue)
                ElseIf paraName.EndsWith("规格") Then
                    ' Size rows resolve the full size record from the XML; an unknown size name
                    ' changes nothing in the model.
                    Dim findSize = Me.FindSize(currentValue, editorRow)
                    If Not findSize Is Nothing Then
                        _supportBll.ChangeSize(paraName, findSize)
                    End If

                Else
                    _supportBll.ChangeByRoute(paraName, paraRevitName, paraDefaultValue, currentValue)
                    '关联到设置类型时，默认的规格也得随之发生改变
                    If paraName.EndsWith("类型") Then
                        Dim findDefault = FindDefaultSize(editorRow)
                        If Not findDefault Is Nothing Then
                            Dim widthRow As BaseRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals(paraName.Replace("类型", "规格")))
                            If Not widthRow Is Nothing Then
                                widthRow.Properties.Value = findDefault.sizeName
                                ParameterValueChange(widthRow)
                            End If
                        End If
                    ElseIf paraName.Equals("垫板方向") Then
                        ' The first node whose "parameEnum" is "2" or "12" is re-applied so height
                        ' and location follow the new pad direction; this is skipped during
                        ' InitInstance.
                        Dim elementrefA = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("parameEnum") IsNot Nothing AndAlso (f.Attribute("parameEnum").Value.Equals("2") OrElse f.Attribute("parameEnum").Value.Equals("12")))
                        If Not elementrefA Is Nothing Then
                            If _isChangeFinished Then
                                Dim aName As String = elementrefA.Attribute("name").Value
                                Dim rowA As BaseRow = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals(aName))
                                If Not rowA Is Nothing Then
                                    ParameterValueChange(rowA)
                                End If
                            End If
                        End If

                    End If
                End If

            ' Moves the support. The flag is True when the "垫板方向" row reads "侧面", and the call
            ' returns a distance in model units. The "管卡类型" row is then re-run so the clamp
            ' follows the new height.
            Case "2", "12", "15", "16"
                Dim directionRow As BaseRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("垫板方向"))
                '是否发生梁到三铇高度的变化
                Dim dis As Double = 0
                If Not directionRow Is Nothing AndAlso directionRow.Properties.Value.Equals("侧面") Then
                    dis = _supportBll.ChangeHeightAndLocation(paraRevitName, currentValue, direc, True)
                Else
                    dis = _supportBll.ChangeHeightAndLocation(paraRevitName, currentValue, direc, False)
                End If
                Dim btnRow As BaseRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("管卡类型"))
                If Not btnRow Is Nothing Then
                    ParameterValueChange(btnRow)
                End If
                If parameEnum = "2" Then
                    ' For "2" the row shows the returned distance rounded to whole millimetres.
                    currentValue = PublicBLL.ConvertFeetToMm(dis).ToString("0")
                    editorRow.Properties.Value = currentValue
                ElseIf parameEnum = "15" OrElse parameEnum = "16" Then
                    ' For "15"/"16" the shown value adds the "横担宽b" width, doubled on "_双" types,
                    ' e.g. dis 1.0 and width 0.1 give 1.2 before conversion. The fitting is then
                    ' rebuilt.
                    Dim sizeA As Double = 0
                    Dim paraA As Parameter = _supportBll.OriginFamilyInstance.LookupParameter("横担宽b")
                    If Not paraA Is Nothing Then
                        If _supportBll.OriginFamilyInstance.Name.EndsWith("_双") Then
                            sizeA = 2 * paraA.AsDouble
                        Else
                            sizeA = paraA.AsDouble
                        End If
                    End If

                    currentValue = PublicBLL.ConvertFeetToMm(dis + sizeA).ToString("0")
                    editorRow.Properties.Value = currentValue


                    '重新构建管卡
                    _supportBll.CreatePipeFitting()
                End If

            Case "3"
                Dim rowA1 As BaseRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("a1"))
                Dim rowA2 As BaseRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("a2"))
                Dim rowA3 As BaseRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("a3"))
                ' The count picks how many of a1–a3 (second group) are shown, and each shown row
                ' gets the same width: "无" shows none, "1" a1, "2" a1 and a2, "3" all three. Any
                ' other value leaves visibility as it was.
                Dim widthA As String = PublicBLL.ConvertFeetToMm(_supportBll.ChangeWidthA(currentValue)).ToString("0")
                If currentValue.Equals("无") Then
                    rowA1.Visible = False
                    rowA2.Visible = False
                    rowA3.Visible = False
                ElseIf currentValue.Equals("1") Then
                    rowA1.Visible = True
                    rowA2.Visible = False
                    rowA3.Visible = False
                    rowA1.Properties.Value = widthA
                ElseIf currentValue.Equals("2") Then
                    rowA1.Visible = True
                    rowA2.Visible = True
                    rowA3.Visible = False
                    rowA1.Properties.Value = widthA
                    rowA2.Properties.Value = widthA
                ElseIf currentValue.Equals("3") Then
                    rowA1.Visible = True
                    rowA2.Visible = True
                    rowA3.Visible = True
                    rowA1.Properties.Value = widthA
                    rowA2.Properties.Value = widthA
                    rowA3.Properties.Value = widthA
                End If


            ' These rows are the nested children built in GetPropertysSymbol, so the parent node
            ' supplies the name passed on. It must have exactly two children: the first gives
            ' width A and the second width C, both first-group rows holding whole numbers.
            Case "10", "11"
                Dim parentRow As XElement = elementref.Parent
                paraName = parentRow.Attribute("name").Value
                paraRevitName = parentRow.Attribute("revitName").Value
                Dim nodes = parentRow.Elements("parame")
                If nodes.Count = 2 Then
                    Dim widthAName As String = nodes.ElementAtOrDefault(0).Attribute("name").Value
                    Dim widthCName As String = nodes.ElementAtOrDefault(1).Attribute("name").Value
                    Dim rowA As BaseRow = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals(widthAName))
                    Dim rowC As BaseRow = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals(widthCName))
                    ' Integer.Parse throws on text such as "12.5", so these rows must hold whole
                    ' millimetre values.
                    Dim orginalWidthA As Integer = Integer.Parse(rowA.Properties.Value)
                    Dim orginalWidthC As Integer = Integer.Parse(rowC.Properties.Value)
                    If parameEnum = "10" Then
                        _supportBll.ChangeWidthB(paraName, paraRevitName,
                                               PublicBLL.ConvertMmToFeet(orginalWidthA), PublicBLL.ConvertMmToFeet(orginalWidthC))
                    ElseIf parameEnum = "11" Then
                        Dim rowPad As BaseRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("侧锚位置"))
                        Dim widthAFeet As Double = PublicBLL.ConvertMmToFeet(orginalWidthA)
                        Dim widthCFeet As Double = PublicBLL.ConvertMmToFeet(orginalWidthC)
                        ' "11" also passes the "侧锚位置" row value, then writes A and C back from the
                        ' feet variables, formatted with "0".
                        _supportBll.ChangeWidthB(paraRevitName, widthAFeet, widthCFeet, rowPad.Properties.Value)
                        rowA.Properties.Value = PublicBLL.ConvertFeetToMm(widthAFeet).ToString("0")
                        rowC.Properties.Value = PublicBLL.ConvertFeetToMm(widthCFeet).ToString("0")
                    End If

                End If

            Case "17"
                ' The entered millimetre value is converted and applied together with the "旋转" row
                ' value; the result is written to "b1" in the first group. During InitInstance,
                ' "旋转" is also re-applied.
                Dim rowLoc As BaseRow = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("b1"))
                Dim rowOff As BaseRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("旋转"))
                Dim value As Double = PublicBLL.ConvertMmToFeet(currentValue)
                _supportBll.ChangeWidthB("b", value, rowOff.Properties.Value)
                currentValue = PublicBLL.ConvertFeetToMm(value).ToString("0")
                rowLoc.Properties.Value = currentValue
                If Not _isChangeFinished Then
                    '布置工况下，赋值后还需要修改默认值
                    ParameterValueChange(rowOff)
                End If
            Case "18"
                ' "rfaName" holds the single variant's name; "_单" becomes "_双" for the double
                ' variant. A switch happens only when the prefix "单拼"/"双拼" disagrees with the
                ' current name suffix, and every row is then re-applied to the new type through
                ' InitInstance.
                Dim familyTypeName As String = _currentXmlFamilyNode.Attribute("rfaName").Value
                If currentValue.StartsWith("单拼") AndAlso _supportBll.OriginFamilyInstance.Name.EndsWith("_双") Then
                    _supportBll.Ts.Start("change type")

                    _supportBll.ChangeFamilySymbol(familyTypeName, False)

                    _supportBll.Ts.Commit()
                    InitInstance(_supportBll.OriginFamilyInstance, Nothing)
                ElseIf currentValue.StartsWith("双拼") AndAlso _supportBll.OriginFamilyInstance.Name.EndsWith("_单") Then
                    familyTypeName = familyTypeName.Replace("_单", "_双")
                    _supportBll.Ts.Start("change type")

                    _supportBll.ChangeFamilySymbol(familyTypeName, False)

                    _supportBll.Ts.Commit()
                    InitInstance(_supportBll.OriginFamilyInstance, Nothing)
                End If
                '例如，选择了U型(带木托)，则触发事件，创建一个管卡，管卡的高度则为木托的高度
            Case "13"
                Dim thickRow As BaseRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("木托厚度"))
                Dim widthRow As BaseRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("木托宽度"))
                If currentValue.Equals("无") Then
                    thickRow.Visible = False
                    widthRow.Visible = False
                    Using trans As New Transaction(doc)
                        trans.Start("delete fitting")
                        _supportBll.DeletePipeFitting()
                        trans.Commit()
                    End Using

                ElseIf currentValue.Equals("U型") Then
                    thickRow.Visible = False
                    widthRow.Visible = False
                    _supportBll.CreatePipeFitting("CX-U型卡箍", 0, 0)
                ElseIf currentValue.Equals("U型(带木托)") Then
                    thickRow.Visible = True
                    widthRow.Visible = True
                    _supportBll.CreatePipeFitting("CX-U型卡箍（带木托）", PublicBLL.ConvertMmToFeet(thickRow.Properties.Value), PublicBLL.ConvertMmToFeet(widthRow.Properties.Value))
                End If

            Case "14"
                _supportBll.ChangeHandDirection(currentValue)

        End Select

        ' Cases that computed a value ("2", "15", "16", "17") store the computed value, not the
        ' typed one. For "10"/"11" elementref is still the child node, so the child's default is
        ' updated.
        elementref.Attribute("defaultValue").SetValue(currentValue)

        ' Tags are refreshed only outside the InitInstance batch, so a batch does not retag on
        ' every row.
        If _isChangeFinished Then
            If Not dimension.DimenZdjClass Is Nothing Then
                dimension.DimenZdjClass._direcChange = dimension.GetDirection(_listSymbolPropertys, familyName)
                dimension.DimenZdjClass._dimemsionValue = dimension.transRowToDic(_listSymbolPropertys, familyName)
                dimension.ViewCutPoint = _supportBll.ViewCutPoint
            End If

            ' A caption tagged directly gets its own value applied, converted with CDbl, so the
            ' value must be numeric. Captions that only affect other dimensions rebuild the full
            ' value map instead.
            If dimension.GetTagByName(familyName).Contains(editorRow.Properties.Caption) AndAlso editorRow.Visible Then
                If Not dimension.DimenZdjClass Is Nothing Then
                    _supportBll.Ts.Start("tag dimension")
                    '非标
                    dimension.ModifyDimension((editorRow.Properties.Caption, CDbl(currentValue)), doc)
                    _supportBll.Ts.Commit()
                End If

            ElseIf dimension.JudgeModify(editorRow.Properties.Caption) Then
                If Not dimension.DimenZdjClass Is Nothing Then
                    _supportBll.Ts.Start("tag dimension")
                    '关联
                    Dim dic = dimension.transRowToDic(_listSymbolPropertys, familyName)

                    dimension.ModifyDimension(editorRow, dic, doc)
                    _supportBll.Ts.Commit()
                End If

            End If
        End If


    End Sub

    ''' <summary>
    ''' Returns the size record for a size name under the type chosen in the paired type row, or
    ''' Nothing if the type row, type node or size name is missing. The record's members are read
    ''' late-bound.
    ''' </summary>
    Private Function FindSize(sizeName As String, currentEditRow As BaseRow)
        Dim typeEditRow As BaseRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(p) p.Properties.Caption = currentEditRow.Properties.Caption.Replace("规格", "类型"))
        If Not typeEditRow Is Nothing Then
            Dim sizes = GetSizeData(_xmlSize, typeEditRow.Properties.Value)
            If sizes.sizeNameList Is Nothing Then
                Return Nothing
            End If
            Dim sizeObj = sizes.sizeNameList.FirstOrDefault(Function(s) s.sizeName.Equals(sizeName))
            '特殊处理等边角钢
            If sizeObj IsNot Nothing AndAlso typeEditRow.Properties.Value.Equals("等边角钢") Then
                ' VB anonymous types without Key fields are mutable, so equal-leg angles get their
                ' height set equal to the width in place.
                sizeObj.height = sizeObj.width
            End If
            Return sizeObj
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取规格数据集合
    ''' </summary>
    ''' <param name="xmlDoc"></param>
    ''' <param name="typeName"></param>
    ''' <returns></returns>
    Private Function GetSizeData(xmlDoc As XElement, typeName As String) As (defaultSizeName As String, sizeNameList As List(Of Object))
        Dim listSizes As New List(Of Object)
        ' Contains matches substrings, so a type name that appears inside a longer one matches
        ' that node; the first match in document order wins.
        Dim typeNode = xmlDoc.Elements("type").FirstOrDefault(Function(t) t.Attribute("name").Value.Contains(typeName))
        If Not typeNode Is Nothing Then
            Dim defaultSizeName As String = typeNode.Attribute("defaultSizeName").Value
            Dim sizeNodes = typeNode.Elements("item")
            For Each size As XElement In sizeNodes
                ' All six attributes are read without null checks, so every "item" node must have
                ' them.
                Dim sizeObj = New With {.typeName = size.Attribute("typeName").Value,
                               .sizeName = size.Attribute("sizeName").Value,
                               .height = size.Attribute("height").Value,
                               .width = size.Attribute("width").Value,
                               .thick = size.Attribute("thick").Value,
                               .middle = size.Attribute("middle").Value}
                listSizes.Add(sizeObj)
            Next
            Return (defaultSizeName, listSizes)
        End If
        ' Returning Nothing for the tuple gives both fields Nothing, which callers test through
        ' sizeNameList.
        Return Nothing
    End Function

    ''' <summary>
    ''' 根据类型，组装默认的数据
    ''' </summary>
    ''' <param name="typeEditRow"></param>
    ''' <returns></returns>
    Private Function FindDefaultSize(typeEditRow As BaseRow)
        ' Picks the item whose "sizeName" equals the type's "defaultSizeName", e.g. the size a
        ' newly chosen type starts with; returns Nothing when the type has no items.
        Dim listSizes = GetSizeData(_xmlSize, typeEditRow.Properties.Value)
        If Not listSizes.sizeNameList Is Nothing AndAlso listSizes.sizeNameList.Count > 0 Then
            Dim sizeObj = listSizes.sizeNameList.FirstOrDefault(Function(s) s.sizeName.Equals(listSizes.defaultSizeName))
            Return sizeObj
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' 打开编辑窗口时，第一时间实例化(清空所有的实例属性)
    ''' </summary>
    ''' <param name="familyInstance"></param>
    ''' <param name="cre">外部传入的默认值</param>
    Private Sub InitInstance(familyInstance As FamilyInstance, Optional cre As SelectionCriteriaGrdClass = Nothing)
        ' Batch mode: type-linked rows are applied together first, optional defaults override
        ' rows, type and size values are pushed in one transaction, then every other row is
        ' re-applied through ParametersReset before batch mode ends.
        _isChangeFinished = False
        Dim listProps As New List(Of BaseRow)
        ' Second-group rows come before first-group rows, and this order carries through to
        ' ParametersReset.
        listProps.AddRange(_listSymbolPropertys(1).ChildRows)
        listProps.AddRange(_listSymbolPropertys(0).ChildRows)
        '先处理关联到族类型的参数，类型参数优先设置以免陷入BUG
        Dim listPropsLink As IEnumerable(Of BaseRow) = listProps.Where(Function(r) _supportBll.DicTypeToPre.ContainsKey(r.Properties.Caption))
        Dim list As New List(Of (paraName As String, paraOldValue As String, paraNewValue As String))
        For Each pro In listPropsLink
            ''这里横担类型因为是双拼的，所以值在Form-Load时已经默认处理过了
            If (familyInstance.Name.EndsWith("_单") OrElse familyInstance.Name.EndsWith("_双")) AndAlso pro.Properties.Caption = "横担类型" Then Continue For

            If pro.Visible Then
                ' Old and new values are the same because the grid already holds the wanted value;
                ' MultModifySymbol applies them all in one call.
                list.Add((pro.Properties.Caption, pro.Properties.Value, pro.Properties.Value))
            End If

        Next
        If list.Count > 0 Then
            _supportBll.MultModifySymbol(list)
        End If

        If Not cre Is Nothing Then '外部设置了默认值
            For Each pro As BaseRow In listProps
                Dim k As String = pro.Properties.Caption
                If k = "竖杆类型" OrElse k = "横担类型" OrElse k = "加固杆类型" Then
                    pro.Properties.Value = cre.SupportType
                    ParameterValueChange(pro)
                End If
                If k = "竖杆规格" OrElse k = "横担规格" OrElse k = "加固杆规格" Then
                    pro.Properties.Value = cre.SupportSpecification
                    ParameterValueChange(pro)
                End If
                ' Matches any caption containing the letter b, such as "b1".
                If k.Contains("b") Then
                    pro.Properties.Value = cre.SupportPipeEdgeDistance
                    ParameterValueChange(pro)
                End If
                If k.Contains("垫板外扩") AndAlso Not cre._padTypes Is Nothing Then
                    pro.Properties.Value = cre._padTypes
                End If
                ' CDbl throws if the clamp setting is not numeric; only the value 1 selects "U型".
                ' This row and the pad row are set without dispatch and are handled later by
                ' ParametersReset.
                If k.Contains("管卡类型") AndAlso Not cre._pipeClampTypes Is Nothing AndAlso CDbl(cre._pipeClampTypes) = 1 Then
                    pro.Properties.Value = "U型"
                End If
            Next
        End If

        '常规参数，不触发联动变更
        '再处理关联到Revit实例参数的参数
        Using trans As New Transaction(doc, "add type para")
            trans.Start()
            For Each pro As BaseRow In listProps
                Dim k As String = pro.Properties.Caption
                If k = "竖杆类型" OrElse k = "横担类型" Then
                    _supportBll.ChangeRvtParameter(k, pro.Properties.Value)
                End If
                If k = "竖杆规格" OrElse k = "横担规格" Then
                    _supportBll.ChangeRvtParameter(k, pro.Properties.Value)
                End If
            Next
            ' The support type parameter is always set to "U型吊架", the same family name the rows
            ' were built from.
            _supportBll.ChangeRvtParameter("支吊架类型", "U型吊架")
            trans.Commit()
        End Using

        ParametersReset(familyInstance, listProps)
        _isChangeFinished = True
    End Sub

    ''' <summary>
    ''' 参数重置。该方法掺杂了“简单取值”及“按附加条件取值”，需要单独封装
    ''' </summary>
    Private Sub ParametersReset(familyInstance As FamilyInstance, listProps As List(Of BaseRow))
        ' Removes items from the list it receives, so callers pass a freshly built list. Size rows
        ' paired with type rows run first, then type rows are dropped, then every remaining row
        ' except "管卡类型" runs in list order.
        Dim listPropsLink As List(Of BaseRow) = listProps.Where(Function(r) _supportBll.DicTypeToPre.ContainsKey(r.Properties.Caption)).ToList
        For Each t As BaseRow In listPropsLink
            Dim specificationRow As BaseRow = listProps.FirstOrDefault(Function(p) p.Properties.Caption.Equals(t.Properties.Caption.Replace("类型", "规格")))
            ' The suffix check skips a type row whose caption lacks "类型", since Replace would
            ' return the type row itself.
            If Not specificationRow Is Nothing AndAlso specificationRow.Properties.Caption.EndsWith("规格") Then
                ParameterValueChange(specificationRow)
                listProps.Remove(specificationRow)
            End If

        Next
        listProps.RemoveAll(Function(r) _supportBll.DicTypeToPre.ContainsKey(r.Properties.Caption))
        '现在处理剩下的参数，特殊处理的参数,为木托
        For Each row As BaseRow In listProps
            '管卡类型为U型带木托时，寻值，其他参数，避免联动，手动设置为和Z值
            If row.Properties.Caption.Equals("管卡类型") Then
                Continue For
            End If
            ParameterValueChange(row)
        Next

        ' Runs after all rows are applied, then read-only sizes are pulled back from Revit.
        _supportBll.InitHorizontalBarHeight()

        '关联到类型的规格，且ReadOnly的，全部通过类型加载
        ReadOnlySizeParameterReset()

    End Sub

    ''' <summary>
    ''' Only first-group rows with "parameEnum" "0" and "readOnly" "1" are refreshed. Each takes the
    ''' display string of the Revit parameter named by "revitName"; a missing parameter leaves the
    ''' row unchanged.
    ''' </summary>
    Private Sub ReadOnlySizeParameterReset()
        Dim listReadOnlySizeRows As New List(Of BaseRow)
        '先找到所有关联类型且ReadOnly为True的项
        For Each t As BaseRow In _listSymbolPropertys(0).ChildRows
            ' Every first-group caption needs a matching XML node, or reading its attributes
            ' throws.
            Dim refNode As XElement = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("name").Value.Equals(t.Properties.Caption))
            Dim parameEnum As String = refNode.Attribute("parameEnum").Value
            Dim [readonly] As String = refNode.Attribute("readOnly").Value
            If parameEnum.Equals("0") AndAlso [readonly].Equals("1") Then
                listReadOnlySizeRows.Add(t)
            End If
        Next
        '再循环能关联项
        For Each goodRow As BaseRow In listReadOnlySizeRows
            Dim refNode As XElement = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("name").Value.Equals(goodRow.Properties.Caption))
            Dim revitName As String = refNode.Attribute("revitName").Value
            Dim para As Parameter = _supportBll.GetRvtParameter(revitName)
            If Not para Is Nothing Then
                goodRow.Properties.Value = para.AsValueString
            End If

        Next
    End Sub

    ''' <summary>
    ''' 编辑单元格中的内容发生改变时，在这里判断输入的是否符合要求
    ''' </summary>
    Private Sub vgcParamSetting_ValidatingEditor(sender As Object, e As BaseContainerValidateEditorEventArgs) Handles vgcParamSetting.ValidatingEditor
        ' Only "text" editors with "validType" "0" are checked: "150" passes, "0" fails with
        ' "值必须大于0", and "12.5" fails with "输入格式不正确". Other editors always pass.
        Dim editorRow As BaseRow = Me.vgcParamSetting.FocusedRow

        Dim refNode As XElement = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("name").Value.Equals(editorRow.Properties.Caption))
        Dim editorType As String = refNode.Attribute("editorType").Value
        Dim validType As String = refNode.Attribute("validType")?.Value
        If editorType.Equals("text") Then
            If validType = "0" Then

                Dim validValueInt As Integer = -1
                If Not Integer.TryParse(e.Value, validValueInt) Then
                    e.ErrorText = "输入格式不正确"
                    e.Valid = False
                Else
                    If Not validValueInt > 0 Then
                        e.ErrorText = "值必须大于0"
                        e.Valid = False
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Every close disposes the preview and then saves, whatever way the form was closed.
    ''' </summary>
    Private Sub EditPipeForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If pvControl IsNot Nothing Then
            pvControl.Dispose()
        End If
        Save(vgcParamSetting)
    End Sub
End Class
