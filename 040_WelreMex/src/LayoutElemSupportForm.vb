' Places and tunes a support family instance on the MEP curves held by an MEPCurveSupportBLL, with
' a Revit preview view inside the dialog. Support kinds are read from HangersAndSupportsType.xml.
' Picking one in the symbol grid builds property rows from that family's XML node, then creates or
' swaps the Revit instance. Every row value is then replayed into Revit through
' ParameterValueChange, which dispatches on each parameter node's parameEnum attribute. Each
' applied value is written back into the XML defaultValue, and the file is saved only on an OK
' close; any other close deletes what was placed.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraVerticalGrid.Events
Imports System.Drawing.Bitmap
Imports System.Drawing
Imports System.IO
Imports System.Windows.Interop
Imports DevExpress.XtraEditors.Controls
Imports System.Xml

Partial Public Class LayoutElemSupportForm
    ''' <summary>
    ''' Taken once at construction; every transaction opened by this form and every element it
    ''' creates or deletes use this document.
    ''' </summary>
    Private doc As Document = RevitDevHelper.RevitData.Revit.Doc
    ''' <summary>
    ''' One CategoryRow per parameGroup of the selected family, in XML order. Much of the form
    ''' addresses them by position, index 0 for the first group and index 1 for the second, so those
    ''' paths assume the family defines at least two groups.
    ''' </summary>
    Private _listSymbolPropertys As New List(Of BaseRow)
    Private pvControl As Autodesk.Revit.UI.PreviewControl
    ''' <summary>
    ''' Loaded in the constructor and written back on an OK close, carrying the defaultValue
    ''' attributes that ParameterValueChange overwrote with the user's last values.
    ''' </summary>
    Private _xmlPath = Path.Combine(App.RootPath, "PropertyConfig\HangersAndSupportsType.xml")
    ''' <summary>
    ''' Size catalogue: type nodes with a defaultSizeName attribute and item children, read through
    ''' GetSizeData.
    ''' </summary>
    Private _xmlSizePath = Path.Combine(App.RootPath, "PropertyConfig\SpecificationsSetting.xml")
    Private _imgDirectory = Path.Combine(App.RootPath, "Resources\HangersAndSupports")
    Private _xmlDoc As Xml.Linq.XElement = Nothing
    Private _xmlSize As Xml.Linq.XElement = Nothing
    Private _currentSymbolItem As SupportSymbolItem
    ''' <summary>
    ''' The XML family node of the current selection. All later parame lookups search under it by
    ''' row caption, so captions must be unique within one family for the first match to be the
    ''' right node.
    ''' </summary>
    Private _currentXmlFamilyNode As Xml.Linq.XElement
    Private _supportBll As MEPCurveSupportBLL
    Private _listSymbolItems As New List(Of SupportSymbolItem)
    Public dimension As New DimensionTag
    ''' <summary>
    ''' Ids of the two start and end text notes made in the constructor, removed again in
    ''' FormClosed.
    ''' </summary>
    Private listTextNoteIds As New List(Of ElementId)
    ''' <summary>
    ''' Stays False until the first FocusedRowChanged, which is swallowed and only sets it. Only
    ''' later focus changes build the property grid and touch the model.
    ''' </summary>
    Private _isCompleted As Boolean = False
    ''' <summary>
    ''' False while InitInstance replays parameters and True after it. It gates dimension updates at
    ''' the end of ParameterValueChange and the cascading branches for 垫板方向 and parameEnum 17.
    ''' </summary>
    Private _isChangeFinished As Boolean = False
    ''' <summary>
    ''' Loads both XML files and the symbol list before Load binds the grid. It then labels the
    ''' first curve's ends with text notes so the user can see the orientation in the preview.
    ''' </summary>
    Public Sub New(supportBll As MEPCurveSupportBLL)

        ' 此调用是设计器所必需的。
        InitializeComponent()
        _supportBll = supportBll
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        _xmlDoc = Xml.Linq.XElement.Load(_xmlPath)
        _xmlSize = Xml.Linq.XElement.Load(_xmlSizePath)
        ' Must run after the field initializers, which it relies on for _imgDirectory; the
        ' resulting list is bound to the grid in Load.
        LoadSymbolList(_xmlDoc)

        '标记中心线起点和终点
        Dim curve = DirectCast(_supportBll.ListMEPCurve(0).Location, LocationCurve).Curve
        ' Only the first MEP curve is labelled. The DirectCast on the line above throws if that
        ' curve's Location is not a LocationCurve, and ListMEPCurve must hold at least one
        ' element.
        Dim startPt = curve.GetEndPoint(0)   '第一个元素的起点
        Dim endPt = curve.GetEndPoint(1)
        ' The first TextNoteType the collector returns is used, whatever its style.
        Dim textNoteType As Element = New FilteredElementCollector(doc).OfClass(GetType(TextNoteType)).FirstOrDefault
        ' The notes are committed in their own transaction here and deleted later inside the
        ' shared transaction that FormClosed opens.
        Using Ts As New Transaction(doc)
            Ts.Start("mark position")
            Dim textNote1 = TextNote.Create(doc, doc.ActiveView.Id, startPt, "起点", textNoteType.Id)
            Dim textNote2 = TextNote.Create(doc, doc.ActiveView.Id, endPt, "终点", textNoteType.Id)
            listTextNoteIds.Add(textNote1.Id)
            listTextNoteIds.Add(textNote2.Id)
            Ts.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The preview must be created first, because the orientation test below reads the section view
    ''' it stores in _supportBll.PreView.
    ''' </summary>
    Private Sub LayoutElemSupportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '创建预览图
        CreatePreView()

        '加载支吊架类型列表
        dgcSymbolList.DataSource = _listSymbolItems

        Dim isVertical As Boolean = True
        Dim viewDir = _supportBll.PreView.ViewDirection
        ' The section view counts as not vertical when its direction is parallel to Z within 0.001
        ' rad either way. A direction of (0,0,1) gives angle 0 and selects 侧壁立管支架, while (1,0,0)
        ' gives π/2 and keeps U型吊架.
        If viewDir.AngleTo(XYZ.BasisZ) < 0.001 OrElse Math.PI - viewDir.AngleTo(XYZ.BasisZ) < 0.001 Then
            isVertical = False
        End If

        ' FindIndex returns -1 when no item has that display name.
        Dim index = _listSymbolItems.FindIndex(Function(r) r.DisplayName.Equals("U型吊架"))
        If Not isVertical Then
            index = _listSymbolItems.FindIndex(Function(r) r.DisplayName.Equals("侧壁立管支架"))
        End If

        ' The list index is converted to a grid row handle because the view is grouped, so row
        ' handles need not match list positions.
        Dim focusedRowHandle = gvSymbolList.GetRowHandle(index)
        gvSymbolList.FocusedRowHandle = focusedRowHandle
        gvSymbolList.ExpandAllGroups()
    End Sub

    ''' <summary>
    ''' Builds a section view around _supportBll.ViewBox, showing the MEP curves at scale 100, Fine
    ''' detail and shaded with edges, with the crop box inactive and hidden. The view is then shown
    ''' in an embedded PreviewControl.
    ''' </summary>
    Private Sub CreatePreView()
        Dim view As Element = New FilteredElementCollector(doc).OfClass(GetType(ViewFamilyType)).FirstOrDefault(Function(v) DirectCast(v, ViewFamilyType).ViewFamily = ViewFamily.Section)
        Dim viewBox = _supportBll.ViewBox
        Dim listElem As List(Of Element) = _supportBll.ListMEPCurve.Select(Function(m) DirectCast(m, Element)).ToList
        Dim createBll As New CreateViewBLL(doc, New DetailViewSetting(100, ViewDetailLevel.Fine, DisplayStyle.ShadingWithEdges) With {.CropBoxVisible = False, .CropBoxActive = False}, listElem)
        Using Ts As New Transaction(doc)
            Ts.Start("create preview")
            Dim sectionView = createBll.CreateSectionView(viewBox) '根据中心线创建剖面图
            ' Stored on the BLL because the dimension objects use it, Load reads its direction,
            ' and FormClosed deletes it.
            _supportBll.PreView = sectionView
            Ts.Commit()

            ' Created after Commit, so the control is given a view that already exists in the
            ' document; it is disposed in FormClosed before that view is deleted.
            pvControl = New Autodesk.Revit.UI.PreviewControl(doc, sectionView.Id)
            ElementHostRvtView.Child = pvControl
        End Using

    End Sub

    ''' <summary>
    ''' Makes one SupportSymbolItem per family element, keeping its display name, rfa name,
    ''' enclosing element name and preview image.
    ''' </summary>
    Private Sub LoadSymbolList(xmlDoc As Xml.Linq.XElement)
        ' Descendants().Elements selects family elements whose parent lies below the root, so
        ' family elements placed directly under the root are not listed.
        Dim elements = xmlDoc.Descendants.Elements("family")
        If Not elements Is Nothing AndAlso elements.Count > 0 Then
            For Each subEle In elements
                Dim parentEle = subEle.Parent
                Dim symbolItem As New SupportSymbolItem()
                symbolItem.DisplayName = subEle.Attribute("name").Value
                symbolItem.Name = subEle.Attribute("rfaName").Value
                ' TypeName is the name attribute of the element that encloses the family node.
                symbolItem.TypeName = parentEle.Attribute("name").Value
                ' The image is copied to a bitmap and the loaded file is released at once. A
                ' missing file or a missing name, rfaName or imgName attribute throws.
                Using symbolImage As Image = Image.FromFile(Path.Combine(_imgDirectory, subEle.Attribute("imgName").Value))
                    symbolItem.ImageData = New Bitmap(symbolImage)
                End Using
                _listSymbolItems.Add(symbolItem)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds _listSymbolPropertys for a symbol and records its XML family node as
    ''' _currentXmlFamilyNode. When no family matches, the list stays empty and the current node
    ''' becomes Nothing.
    ''' </summary>
    Private Function GetPropertysSymbol(symbolItem As SupportSymbolItem)
        _currentSymbolItem = symbolItem
        _listSymbolPropertys.Clear()
        ' Matched by display name; the first family node with that name wins.
        Dim symbolNode As Xml.Linq.XElement = _xmlDoc.Descendants().Elements("family").FirstOrDefault(Function(el) el.Attribute("name")?.Value.Equals(symbolItem.DisplayName))
        '记录当前xml节点
        _currentXmlFamilyNode = symbolNode
        If Not symbolNode Is Nothing Then
            Dim groupNodes = symbolNode.Elements("parameGroup")
            If Not groupNodes Is Nothing AndAlso groupNodes.Count > 0 Then
                For Each group In groupNodes
                    Dim categoryRow As New CategoryRow(group.Attribute("name")?.Value)
                    Dim parameNodes = group.Elements("parame")
                    For Each parameNode In parameNodes
                        ' A parame with nested parame children contributes only its children as
                        ' rows. The parent stays visible only through the XML, where the
                        ' parameEnum 10 and 11 cases read it.
                        Dim subParamNodes = parameNode.Elements("parame")
                        If subParamNodes Is Nothing OrElse subParamNodes.Count = 0 Then
                            '无子参数
                            Dim parameEditorRow = ConstructEditRowFromParamNode(parameNode)
                            categoryRow.ChildRows.Add(parameEditorRow)
                        Else
                            For Each subParamNode In subParamNodes
                                Dim parameEditorRow = ConstructEditRowFromParamNode(subParamNode)
                                categoryRow.ChildRows.Add(parameEditorRow)
                            Next
                        End If
                    Next
                    _listSymbolPropertys.Add(categoryRow)
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Turns one parame node into a grid row. Its caption and default come from name and
    ''' defaultValue, readOnly and isPlay control editing and visibility, and editorType picks the
    ''' in-place editor.
    ''' </summary>
    Private Function ConstructEditRowFromParamNode(xnode As Xml.Linq.XElement) As EditorRow
        '一、解析参数节点属性 创建RowEdit
        Dim pNameAttr = xnode.Attribute("name")
        ' readOnly and isPlay are read with .Value directly, so a node missing either one throws
        ' here.
        Dim readonlyAttr = xnode.Attribute("readOnly").Value   '0可编辑 1只读
        Dim isPlayAttr = xnode.Attribute("isPlay").Value  '1显示（默认值） 0隐藏
        Dim editorRow As New EditorRow(pNameAttr?.Value)
        '二、设置row属性
        editorRow.Properties.Caption = pNameAttr?.Value
        editorRow.Properties.Value = xnode.Attribute("defaultValue")?.Value    '设置默认值
        ' Only "1" makes the row read-only; any other value leaves it editable.
        If readonlyAttr = "1" Then
            '只读
            editorRow.Properties.AllowEdit = False
            editorRow.Properties.ReadOnly = True
        End If
        ' Only "0" hides the row. Hidden rows are later skipped by ParameterValueChange and
        ' excluded from dimension updates.
        If isPlayAttr = "0" Then
            '隐藏
            editorRow.Visible = False
        End If

        '三、设置编辑属性；并处理编辑器类型
        Dim editorTypeAttr = xnode.Attribute("editorType")?.Value
        ' "list" builds a combo box from dataList split on ";"; for example "无;1;2" gives three
        ' items. A missing dataList leaves the default text editor.
        If editorTypeAttr = "list" Then
            '构造下拉列表
            Dim dpArr = xnode.Attribute("dataList")?.Value.Split(";")
            If Not dpArr Is Nothing AndAlso dpArr.Count > 0 Then
                Dim repCombobox As New RepositoryItemComboBox
                For Each subItem In dpArr
                    repCombobox.Items.Add(subItem)
                Next
                editorRow.Properties.RowEdit = repCombobox
                ' HideTextEditor lets the user only pick from the items and not type free text.
                repCombobox.TextEditStyle = TextEditStyles.HideTextEditor
            End If
        ElseIf editorTypeAttr = "btn" Then
            '按钮
            Dim btnEdit As New RepositoryItemButtonEdit
            ' "btn" rows are read-only button editors whose click opens the size picker. Any other
            ' editorType, including "text", keeps the default editor.
            editorRow.Properties.RowEdit = btnEdit
            btnEdit.ReadOnly = True
            AddHandler btnEdit.Click, AddressOf btnEditor_Click
        End If
        Return editorRow
    End Function

    ''' <summary>
    ''' Opens the size picker for the focused size row and writes the chosen sizeName into it.
    ''' </summary>
    Private Sub btnEditor_Click(sender As Object, e As EventArgs)
        Dim typeEditRow = vgcParamSetting.FocusedRow
        ' The matching type row is found in the second group by replacing 规格 with 类型 in the
        ' caption, for example 横担规格 becomes 横担类型.
        Dim sizeEditRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(p) p.Properties.Caption = typeEditRow.Properties.Caption.Replace("规格", "类型"))
        If Not sizeEditRow Is Nothing Then
            Dim sizeData = GetSizeData(_xmlSize, sizeEditRow.Properties.Value)
            ' If no catalogue type matches, GetSizeData returns a tuple whose items are both
            ' Nothing, so the picker receives Nothing.
            Dim sizeSettingForm As New SupportSizeSettingForm(sizeData.Item2)
            If sizeSettingForm.ShowDialog = DialogResult.OK Then
                typeEditRow.Properties.Value = sizeSettingForm.FocusRowObj.sizeName
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves a size name to its catalogue entry, using the type row paired with the current row
    ''' by the same 规格 to 类型 caption mapping. It returns Nothing when either the pairing or the
    ''' catalogue type is missing.
    ''' </summary>
    Private Function FindSize(sizeName As String, currentEditRow As BaseRow)
        Dim sizeEditRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(p) p.Properties.Caption = currentEditRow.Properties.Caption.Replace("规格", "类型"))
        If Not sizeEditRow Is Nothing Then
            Dim sizeData = GetSizeData(_xmlSize, sizeEditRow.Properties.Value)
            If sizeData.Item2 Is Nothing Then
                Return Nothing
            End If
            Dim newSize = sizeData.Item2.FirstOrDefault(Function(s) s.sizeName.Equals(sizeName))
            ' For 等边角钢 the entry's height is set to its width. This only affects the returned
            ' object, because GetSizeData builds a fresh list on every call.
            If newSize IsNot Nothing AndAlso sizeEditRow.Properties.Value.Equals("等边角钢") Then
                newSize.height = newSize.width
            End If
            Return newSize
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Uses the type row's own value as the catalogue type and returns the entry named by that
    ''' type's defaultSizeName, or Nothing.
    ''' </summary>
    Private Function FindDefaultSize(typeEditRow As BaseRow)
        Dim sizeData = GetSizeData(_xmlSize, typeEditRow.Properties.Value)
        If Not sizeData.Item2 Is Nothing AndAlso sizeData.Item2.Count > 0 Then
            Dim newSize = sizeData.Item2.FirstOrDefault(Function(s) s.sizeName.Equals(sizeData.Item1))
            Return newSize
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the default size name and the item list for the first type node whose name contains
    ''' typeName. Matching is by substring, so a node named 等边角钢 would also match a search for 角钢.
    ''' When nothing matches, the returned tuple has both items set to Nothing.
    ''' </summary>
    Private Function GetSizeData(xmlDoc As Xml.Linq.XElement, typeName As String) As (String, List(Of Object))
        Dim sizeList As New List(Of Object)
        Dim typeNode = xmlDoc.Elements("type").FirstOrDefault(Function(t) t.Attribute("name").Value.Contains(typeName))
        If Not typeNode Is Nothing Then
            Dim defaultSizeName = typeNode.Attribute("defaultSizeName").Value
            Dim itemNodes As IEnumerable(Of Xml.Linq.XElement) = typeNode.Elements("item")
            For Each subEle In itemNodes
                ' Every item must carry all six attributes or .Value throws. All values stay
                ' strings, so callers convert them as they need.
                Dim sizeItem = New With {.typeName = subEle.Attribute("typeName").Value, .sizeName = subEle.Attribute("sizeName").Value, .height = subEle.Attribute("height").Value, .width = subEle.Attribute("width").Value, .thick = subEle.Attribute("thick").Value, .middle = subEle.Attribute("middle").Value}
                sizeList.Add(sizeItem)
            Next
            Return (defaultSizeName, sizeList)
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Splits a ";" list into an array, or returns Nothing for a null or empty string.
    ''' </summary>
    Private Function GetComboboxListFromStr(datalist As String) As String()
        If Not String.IsNullOrEmpty(datalist) Then
            Dim dpArr = datalist.Split(";")
            Return dpArr
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Encodes the bitmap as JPEG in memory and returns the encoded bytes.
    ''' </summary>
    Private Function GetBytesFromBitmap(image As Bitmap) As Byte()
        Using ms As New MemoryStream
            image.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
            ' The upper bound is Length - 1, so the array holds exactly Length bytes.
            Dim arr(ms.Length - 1) As Byte
            ms.Position = 0
            ms.Read(arr, 0, ms.Length)
            Return arr
        End Using
    End Function

    ''' <summary>
    ''' Each focus change after the first swaps the property grid to the new symbol and then creates
    ''' or swaps the Revit instance to match.
    ''' </summary>
    Private Sub gvSymbolList_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gvSymbolList.FocusedRowChanged
        If _isCompleted Then
            Dim symbolItem = DirectCast(gvSymbolList.GetFocusedRow, SupportSymbolItem)
            GetPropertysSymbol(symbolItem)

            ' The grid rows are replaced before ChangeFamilySymbol runs, because the parameter
            ' replay it triggers reads the new rows.
            vgcParamSetting.Rows.Clear()
            vgcParamSetting.Rows.AddRange(_listSymbolPropertys.ToArray)

            '修改族
            Dim isSuccess = ChangeFamilySymbol(symbolItem.Name)
            ' When the support cannot be generated, the rows of the first two groups are made
            ' read-only so their edits are not pushed to a missing instance.
            If Not isSuccess Then
                For Each baseRow In _listSymbolPropertys(0).ChildRows
                    baseRow.Properties.ReadOnly = True
                Next
                For Each baseRow In _listSymbolPropertys(1).ChildRows
                    baseRow.Properties.ReadOnly = True
                Next
            End If
        Else
            _isCompleted = True
        End If
    End Sub

    ''' <summary>
    ''' Only rows whose node has editorType "text" and validType "0" are checked, and they must hold
    ''' a whole number above zero. "12.5" fails parsing and "0" fails the range, while every other
    ''' row accepts any value.
    ''' </summary>
    Private Sub vgcParamSetting_ValidatingEditor(sender As Object, e As BaseContainerValidateEditorEventArgs) Handles vgcParamSetting.ValidatingEditor
        Dim focusedRow = vgcParamSetting.FocusedRow
        ' Descendants covers nested parame nodes too. Both editorType and name are read with
        ' .Value, so the matched node needs those attributes.
        Dim parameNode = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("name").Value.Equals(focusedRow.Properties.Caption))
        Dim editorTypeAttr = parameNode.Attribute("editorType").Value
        Dim validTypeAttr = parameNode.Attribute("validType")?.Value
        If editorTypeAttr.Equals("text") Then
            Select Case validTypeAttr
                Case "0"
                    Dim num As Integer = -1
                    If Not Integer.TryParse(e.Value, num) Then
                        e.ErrorText = "输入格式不正确"
                        e.Valid = False
                    ElseIf Not num > 0 Then
                        e.ErrorText = "值必须大于0"
                        e.Valid = False
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Applies the edited row. A type change listed in DicTypeToPre then replays all parameters of
    ''' the second group, followed by the first group. Any other edit in the first group only
    ''' refreshes the read-only size rows from Revit.
    ''' </summary>
    Private Sub vgcParamSetting_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles vgcParamSetting.CellValueChanged
        Dim editorRow = e.Row
        ParameterValueChange(editorRow)
        If _supportBll.DicTypeToPre.ContainsKey(editorRow.Properties.Caption) Then
            Dim propList As New List(Of BaseRow)
            propList.AddRange(_listSymbolPropertys(1).ChildRows)
            propList.AddRange(_listSymbolPropertys(0).ChildRows)
            ' A new list is built here because ParametersReset removes entries from the list it
            ' receives.
            ParametersReset(_supportBll.OriginFamilyInstance, propList)
        ElseIf editorRow.ParentRow.Index = 0 Then
            '修改依附信息后，重置尺寸参数
            ReadOnlySizeParameterReset()
        End If
    End Sub

    ''' <summary>
    ''' Pushes one row's value into the model, chosen by the parameEnum of the row's XML node. It
    ''' may recurse into related rows, for example type to size and size to bracket type. It then
    ''' stores the value as the node's defaultValue and, after InitInstance has finished, updates
    ''' the dimensions. Hidden rows return before any of this.
    ''' </summary>
    Private Sub ParameterValueChange(editorRow As EditorRow)
        Dim parameNode As Xml.Linq.XElement = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("name").Value.Equals(editorRow.Properties.Caption))
        Dim groupName = _currentXmlFamilyNode.Attribute("name").Value
        Dim direction = _currentXmlFamilyNode.Attribute("direction")?.Value
        Dim name = parameNode.Attribute("name").Value
        Dim revitName = parameNode.Attribute("revitName").Value
        Dim defaultValue = parameNode.Attribute("defaultValue").Value
        Dim parameEnum = parameNode.Attribute("parameEnum").Value
        Dim validType = parameNode.Attribute("validType").Value
        Dim curValue = editorRow.Properties.Value.ToString
        If Not editorRow.Visible Then
            Return
        End If
        Select Case parameEnum
            Case "0"
                ' parameEnum "0" changes a plain Revit parameter in its own transaction. It acts
                ' only when the row is editable, so read-only size rows are never written here.
                If editorRow.Properties.AllowEdit AndAlso editorRow.Visible Then
                    Using Ts As New Transaction(doc)
                        Ts.Start("change param")
                        ' validType "0" marks a length in millimetres that is converted to feet
                        ' before it is set. A 木托 parameter goes to the fitting instead of the
                        ' support.
                        If validType.Equals("0") Then
                            '参数为尺寸参数
                            If name.StartsWith("木托") Then
                                _supportBll.ChangeFittingParameter(revitName, ConvertMmToFeet(Double.Parse(curValue)))
                            Else
                                _supportBll.ChangeRvtParameter(revitName, ConvertMmToFeet(Double.Parse(curValue)))
                                ' 固件增加值 is mirrored into 加固固件增加值 so both parameters keep the same
                                ' length.
                                If revitName.Equals("固件增加值") Then
                                    _supportBll.ChangeRvtParameter("加固固件增加值", ConvertMmToFeet(Double.Parse(curValue)))
                                End If
                            End If
                        ElseIf String.IsNullOrEmpty(validType) Then
                            '参数不为尺寸参数
                            _supportBll.ChangeRvtParameter(revitName, curValue)
                        End If
                        Ts.Commit()
                    End Using
                End If
            Case "1"
                'xy方向上的斜撑长度
                If name.Equals("横向斜撑") OrElse name.Equals("纵向斜撑") Then
                    Dim a1Row = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("a1"))
                    Dim a2Row = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("a2"))
                    If Not a1Row Is Nothing AndAlso Not a2Row Is Nothing Then
                        If curValue.Equals("无") Then
                            a1Row.Visible = False
                            a2Row.Visible = False
                        Else
                            a1Row.Visible = True
                            a2Row.Visible = True
                        End If
                    End If
                    _supportBll.ChangeDiagonal(curValue)
                Else
                    '支撑面规格
                    If name.EndsWith("规格") Then
                        '找到规格对应的尺寸参数
                        Dim newSize = FindSize(curValue, editorRow)
                        If Not newSize Is Nothing Then
                            '更新族类型尺寸参数
                            _supportBll.ChangeSize(name, newSize)
                        End If
                    Else
                        _supportBll.ChangeByRoute(name, revitName, defaultValue, curValue)
                        ' After a 类型 change the paired 规格 row is reset to that type's default size
                        ' and applied at once. For example, changing 横担类型 rewrites and reapplies
                        ' 横担规格.
                        If name.EndsWith("类型") Then
                            '修改类型后，重置规格
                            Dim newSize = FindDefaultSize(editorRow)
                            If Not newSize Is Nothing Then
                                Dim sizeRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals(name.Replace("类型", "规格")))
                                If Not sizeRow Is Nothing Then
                                    sizeRow.Properties.Value = newSize.sizeName
                                    ParameterValueChange(sizeRow)
                                End If
                            End If
                        ElseIf name.Equals("垫板方向") Then
                            ' 垫板方向 reapplies the first parame with parameEnum 2 or 12 so the
                            ' stiffener height follows the new plate direction. This happens only
                            ' after InitInstance has finished, since that replay already covers
                            ' it.
                            Dim parameNode1 = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("parameEnum") IsNot Nothing AndAlso (f.Attribute("parameEnum").Value.Equals("2") OrElse f.Attribute("parameEnum").Value.Equals("12")))
                            If Not parameNode1 Is Nothing AndAlso _isChangeFinished Then
                                Dim dgRowCount As String = parameNode1.Attribute("name").Value
                                Dim addWidthRow = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals(dgRowCount))
                                If Not addWidthRow Is Nothing Then
                                    ParameterValueChange(addWidthRow)
                                End If
                            End If
                        End If
                    End If
                End If
            ' These codes recompute a height and location from the value. 侧面 in 垫板方向 selects the
            ' side variant, and 管卡类型 is then reapplied so the clamp follows the new geometry.
            Case "2", "12", "15", "16"
                '防晃加劲板高度自适应
                Dim b1Row = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("垫板方向"))
                Dim addWidth As Double = 0
                If Not b1Row Is Nothing AndAlso b1Row.Properties.Value.Equals("侧面") Then
                    addWidth = _supportBll.ChangeHeightAndLocation(revitName, curValue, direction, True)
                Else
                    addWidth = _supportBll.ChangeHeightAndLocation(revitName, curValue, direction, False)
                End If
                Dim row = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("管卡类型"))
                If Not row Is Nothing Then
                    ParameterValueChange(row)
                End If
                ' For code 2 the row shows the width returned by the BLL, converted to millimetres
                ' and rounded to a whole number.
                If parameEnum = "2" Then
                    curValue = ConvertFeetToMm(addWidth).ToString("0")
                    editorRow.Properties.Value = curValue
                ElseIf parameEnum = "15" OrElse parameEnum = "16" Then
                    Dim barWidth As Double = 0
                    Dim barWidthParam As Autodesk.Revit.DB.Parameter = _supportBll.OriginFamilyInstance.LookupParameter("横担宽b")
                    If Not barWidthParam Is Nothing Then
                        ' A _双 instance counts 横担宽b twice. If that parameter reads 0.2 ft,
                        ' barWidth is 0.4 ft, which is added to addWidth before conversion and
                        ' rounding.
                        If _supportBll.OriginFamilyInstance.Name.EndsWith("_双") Then
                            barWidth = 2 * barWidthParam.AsDouble()
                        Else
                            barWidth = barWidthParam.AsDouble()
                        End If
                    End If
                    curValue = ConvertFeetToMm(addWidth + barWidth).ToString("0")
                    editorRow.Properties.Value = curValue
                    _supportBll.CreatePipeFitting()
                End If
            ' Diagonal bracing count: 无 hides a1 to a3, "1" shows a1, "2" shows a1 and a2, and "3"
            ' shows all three. Each shown row gets the width returned by ChangeWidthA in
            ' millimetres. These rows are looked up in the second group, unlike case 1.
            Case "3"
                '防晃参数修改
                Dim aRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("a1"))
                Dim bRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("a2"))
                Dim cRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("a3"))
                Dim widthA = ConvertFeetToMm(_supportBll.ChangeWidthA(curValue)).ToString("0")
                If curValue.Equals("无") Then
                    aRow.Visible = False
                    bRow.Visible = False
                    cRow.Visible = False
                ElseIf curValue.Equals("1") Then
                    aRow.Visible = True
                    bRow.Visible = False
                    cRow.Visible = False
                    aRow.Properties.Value = widthA
                ElseIf curValue.Equals("2") Then
                    aRow.Visible = True
                    bRow.Visible = True
                    cRow.Visible = False
                    aRow.Properties.Value = widthA
                    bRow.Properties.Value = widthA
                ElseIf curValue.Equals("3") Then
                    aRow.Visible = True
                    bRow.Visible = True
                    cRow.Visible = True
                    aRow.Properties.Value = widthA
                    bRow.Properties.Value = widthA
                    cRow.Properties.Value = widthA
                End If
            ' The edited row is a child of a composite parame, so the parent node's name and
            ' revitName replace the row's own, and the parent's two child rows are read as integer
            ' millimetres.
            Case "10", "11"
                '固件之间的距离b改变    10=固件b有a1，a2   11=固件b有a1,a2,a3
                '找到固件a1,a2所在行,a1，a2都为尺寸参数
                Dim parentNode = parameNode.Parent
                name = parentNode.Attribute("name").Value
                revitName = parentNode.Attribute("revitName").Value
                Dim subParamNodes = parentNode.Elements("parame")
                ' Only composites with exactly two children are handled; otherwise this case
                ' changes nothing.
                If subParamNodes.Count = 2 Then
                    Dim a1Name As String = subParamNodes.ElementAtOrDefault(0).Attribute("name").Value
                    Dim a2Name As String = subParamNodes.ElementAtOrDefault(1).Attribute("name").Value
                    Dim widthARow = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals(a1Name))
                    Dim heightBRow = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals(a2Name))
                    Dim widthA As Integer = Integer.Parse(widthARow.Properties.Value)
                    Dim heightB As Integer = Integer.Parse(heightBRow.Properties.Value)
                    If parameEnum = "10" Then
                        '改变固件之间的距离b，直接改变，不调整位置
                        _supportBll.ChangeWidthB(name, revitName, ConvertMmToFeet(widthA), ConvertMmToFeet(heightB))
                    ElseIf parameEnum = "11" Then
                        ' Code 11 also passes the 侧锚位置 choice and writes a1 and a2 back to their
                        ' rows in whole millimetres after the call.
                        Dim locationRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("侧锚位置"))  '此处固定不是侧面时a1应换为a2
                        Dim a1, a2 As Double
                        a1 = ConvertMmToFeet(widthA)
                        a2 = ConvertMmToFeet(heightB)
                        '改变固件之间的距离b，调整中心位置
                        _supportBll.ChangeWidthB(revitName, a1, a2, locationRow.Properties.Value)
                        widthARow.Properties.Value = ConvertFeetToMm(a1).ToString("0")
                        heightBRow.Properties.Value = ConvertFeetToMm(a2).ToString("0")
                    End If
                End If
            ' Clamp style: 无 deletes the fitting and hides the 木托 rows. U型 places the plain clamp
            ' with zero 木托 sizes, and U型(带木托) shows both rows and uses their millimetre values
            ' converted to feet.
            Case "13"
                Dim row = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("木托厚度"))
                Dim row1 = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("木托宽度"))
                If curValue.Equals("无") Then
                    row.Visible = False
                    row1.Visible = False
                    Using Ts As New Transaction(doc)
                        Ts.Start("delete fitting")
                        _supportBll.DeletePipeFitting()
                        Ts.Commit()
                    End Using
                ElseIf curValue.Equals("U型") Then
                    row.Visible = False
                    row1.Visible = False
                    _supportBll.CreatePipeFitting("CX-U型卡箍", 0, 0)
                ElseIf curValue.Equals("U型(带木托)") Then
                    row.Visible = True
                    row1.Visible = True
                    _supportBll.CreatePipeFitting("CX-U型卡箍（带木托）", ConvertMmToFeet(row.Properties.Value), ConvertMmToFeet(row1.Properties.Value))   '默认值用mm
                End If
            Case "14"
                _supportBll.ChangeHandDirection(curValue)
            ' Sets width b from the value, then mirrors the rounded millimetre result into the b1
            ' row of the first group. During InitInstance it also reapplies the 旋转 row.
            Case "17"
                Dim protectWidthRow = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("b1"))
                Dim pipeRadiusRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("旋转"))
                Dim newWidth As Double = ConvertMmToFeet(CDbl(curValue))
                _supportBll.ChangeWidthB("b", newWidth, pipeRadiusRow.Properties.Value)
                curValue = ConvertFeetToMm(newWidth).ToString("0")
                protectWidthRow.Properties.Value = curValue
                '自动更新加固角钢宽度值
                If Not _isChangeFinished Then
                    ParameterValueChange(pipeRadiusRow)
                End If
            ' Swaps between the _单 and _双 variants of the symbol only when the choice disagrees
            ' with the current instance name's suffix. The swap then reruns InitInstance to
            ' rebuild the instance state.
            Case "18"
                Dim symbolName = _currentXmlFamilyNode.Attribute("rfaName").Value
                If curValue.StartsWith("单拼") AndAlso _supportBll.OriginFamilyInstance.Name.EndsWith("_双") Then
                    _supportBll.Ts.Start("change type")
                    _supportBll.ChangeFamilySymbol(symbolName, False)
                    _supportBll.Ts.Commit()
                    InitInstance(_supportBll.OriginFamilyInstance)
                ElseIf curValue.StartsWith("双拼") AndAlso _supportBll.OriginFamilyInstance.Name.EndsWith("_单") Then
                    symbolName = symbolName.Replace("_单", "_双")
                    _supportBll.Ts.Start("change type")
                    _supportBll.ChangeFamilySymbol(symbolName, False)
                    _supportBll.Ts.Commit()
                    InitInstance(_supportBll.OriginFamilyInstance)
                End If
            Case Else
        End Select
        ' The applied value becomes the XML default, so it is preselected next time the family is
        ' chosen, once the file is saved on an OK close.
        parameNode.Attribute("defaultValue").SetValue(curValue)
        If _isChangeFinished Then
            '------修改标注—b,c----   (由于树木下的标注必须自己添加，因此不用列表中类别进行判断树木)
            If dimension.DimenZdjClass IsNot Nothing Then
                dimension.DimenZdjClass._direcChange = dimension.GetDirection(_listSymbolPropertys, groupName)
                dimension.DimenZdjClass._dimemsionValue = dimension.transRowToDic(_listSymbolPropertys, groupName)
                dimension.ViewCutPoint = _supportBll.ViewCutPoint
            End If

            ' Rows listed for this family's tags change their dimension directly, with the value
            ' converted by CDbl. Other rows update dimensions only when JudgeModify accepts their
            ' caption, using a freshly built value dictionary.
            If dimension.GetTagByName(groupName).Contains(editorRow.Properties.Caption) AndAlso editorRow.Visible Then
                If dimension.DimenZdjClass IsNot Nothing Then
                    '------标注的样式是否改变------
                    '若标注真正不存在则先建立，之后翻转不再进入该语句段
                    _supportBll.Ts.Start("tag dimension")
                    dimension.ModifyDimension((editorRow.Properties.Caption, CDbl(curValue)), doc)
                    _supportBll.Ts.Commit()
                End If
            Else
                If dimension.JudgeModify(editorRow.Properties.Caption) Then
                    If dimension.DimenZdjClass IsNot Nothing Then
                        _supportBll.Ts.Start("tag dimension")
                        Dim dimesionValue = dimension.transRowToDic(_listSymbolPropertys, groupName)
                        dimension.ModifyDimension(editorRow, dimesionValue, doc)
                        _supportBll.Ts.Commit()
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Brings a newly created or swapped instance in line with the grid. It first applies all type
    ''' rows in one MultModifySymbol call, then creates the dimension object. Next it replays the
    ''' remaining rows through ParametersReset, and finally tags the dimensions once
    ''' _isChangeFinished is True.
    ''' </summary>
    Private Sub InitInstance(familyInstance As FamilyInstance)
        _isChangeFinished = False
        Dim list As New List(Of BaseRow)
        list.AddRange(_listSymbolPropertys(1).ChildRows)
        list.AddRange(_listSymbolPropertys(0).ChildRows)
        ' Type rows are those whose caption is a key of DicTypeToPre; second-group rows come
        ' before first-group rows.
        Dim supportSizeRows = list.Where(Function(r) _supportBll.DicTypeToPre.ContainsKey(r.Properties.Caption))
        Dim multModifyParas As New List(Of (String, String, String))
        For Each pRow As BaseRow In supportSizeRows
            '单拼和双拼的连接方式都修改
            If (familyInstance.Name.EndsWith("_单") OrElse familyInstance.Name.EndsWith("_双")) AndAlso pRow.Properties.Caption = "横担类型" Then
                Continue For
            End If
            If pRow.Visible Then
                ' Each hidden type row is skipped; each visible one is passed with its value as
                ' both the second and third tuple items.
                multModifyParas.Add((pRow.Properties.Caption, CStr(pRow.Properties.Value), CStr(pRow.Properties.Value)))
            End If
        Next
        If multModifyParas.Count > 0 Then
            _supportBll.MultModifySymbol(multModifyParas)
        End If

        '------取标注主体-----
        Dim groupName = _currentXmlFamilyNode.Attribute("name").Value
        Using Ts As New Transaction(doc)
            Ts.Start("create dimen")
            Dim dimen As DimenZdjClass = New DimenZdjClass(_supportBll.OriginFamilyInstance.Id, _supportBll.LimitPoints, groupName, _supportBll.PreView)   '新建标注对象
            dimension.DimenZdjClass = dimen
            Ts.Commit()
        End Using

        '修改重置主要是为了修改末端参数，特别是选择“侧立管件双拼支架”修改横担类型后，重置计算连接点后，还要重新进行其他末端参数修改。
        ParametersReset(familyInstance, list)

        _isChangeFinished = True

        '------修改标注—b,c----   (由于树木下的标注必须自己添加，因此不用列表中类别进行判断树木)
        If dimension.DimenZdjClass IsNot Nothing Then
            dimension.DimenZdjClass._direcChange = dimension.GetDirection(_listSymbolPropertys, groupName)
            dimension.DimenZdjClass._dimemsionValue = dimension.transRowToDic(_listSymbolPropertys, groupName)
            dimension.ViewCutPoint = _supportBll.ViewCutPoint
        End If

        '标注
        Using Ts As New Transaction(doc)
            Ts.Start("create dimen")
            dimension.TagZdj(dimension.DimenZdjClass, doc)
            Ts.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Returns False without touching the model when CheckIfCreate fails; otherwise it returns True
    ''' after creating or swapping the instance and running InitInstance.
    ''' </summary>
    Private Function ChangeFamilySymbol(newSymbolName As String) As Boolean
        If Not CheckIfCreate() Then
            MsgBox("无法生成支吊架")
            Return False
        End If
        Try
            If newSymbolName.EndsWith("_单") Then
                '现在是单拼，点双拼时
                Dim typeParaNode = _currentXmlFamilyNode.Descendants.Elements("parame").FirstOrDefault(Function(f) f.Attribute("name").Value.Equals("横担类型") AndAlso f.Attribute("parameEnum").Value.Equals("18"))
                If Not typeParaNode Is Nothing Then
                    If typeParaNode.Attribute("defaultValue").Value.StartsWith("双拼") Then
                        newSymbolName = newSymbolName.Replace("_单", "_双")
                    End If
                End If
            End If
            If Not _supportBll.OriginFamilyInstance Is Nothing Then
                '修改族
                Using Ts As New Transaction(doc)
                    Ts.Start("change type")
                    _supportBll.ChangeFamilySymbol(newSymbolName, True)
                    Ts.Commit()
                End Using
                InitInstance(_supportBll.OriginFamilyInstance)
            Else
                '创建族
                Using Ts As New Transaction(doc)
                    Ts.Start("create support")
                    _supportBll.CreateSupportInstance(newSymbolName)
                    Ts.Commit()
                End Using
                InitInstance(_supportBll.OriginFamilyInstance)
            End If
            Return True
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Reapplies parameters in dependency order. First each 规格 row paired with a type row goes
    ''' through ParameterValueChange and is removed from the list. Then the type rows themselves are
    ''' removed, since the caller handles them. The rest are then applied, except 管卡类型, before the
    ''' bar height and read-only sizes are refreshed.
    ''' </summary>
    Private Sub ParametersReset(familyInstance As FamilyInstance, listProps As List(Of BaseRow))
        Dim supportSizeRows = listProps.Where(Function(r) _supportBll.DicTypeToPre.ContainsKey(r.Properties.Caption)).ToList
        For Each baseRow In supportSizeRows
            ' For example, 横担类型 pairs with 横担规格.
            Dim sizeTitle = baseRow.Properties.Caption.Replace("类型", "规格")
            Dim sizeRow = listProps.FirstOrDefault(Function(r) r.Properties.Caption.Equals(sizeTitle))
            If Not sizeRow Is Nothing AndAlso sizeRow.Properties.Caption.EndsWith("规格") Then
                '类型改变，规格需要恢复默认
                ParameterValueChange(sizeRow)

                listProps.Remove(sizeRow)
            End If
        Next
        listProps.RemoveAll(Function(r) _supportBll.DicTypeToPre.ContainsKey(r.Properties.Caption))

        For Each row In listProps
            ' 管卡类型 is skipped because the parameEnum 2, 12, 15 and 16 branch reapplies it after
            ' recomputing heights.
            If Not row.Properties.Caption.Equals("管卡类型") Then
                ParameterValueChange(row)
            End If
        Next
        _supportBll.InitHorizontalBarHeight()

        '尺寸参数重新设置为默认值
        ReadOnlySizeParameterReset()
    End Sub

    ''' <summary>
    ''' Refreshes the first-group rows whose node has parameEnum "0" and readOnly "1" with the
    ''' current Revit value. Since ParameterValueChange does not write read-only rows, these rows
    ''' only display values Revit computes.
    ''' </summary>
    Private Sub ReadOnlySizeParameterReset()
        Dim list As New List(Of BaseRow)
        For Each row In _listSymbolPropertys(0).ChildRows
            Dim parameNode As Xml.Linq.XElement = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("name").Value.Equals(row.Properties.Caption))
            Dim parameEnum = parameNode.Attribute("parameEnum").Value
            Dim [readOnly] = parameNode.Attribute("readOnly").Value
            If parameEnum.Equals("0") AndAlso [readOnly].Equals("1") Then
                list.Add(row)
            End If
        Next
        For Each row In list
            Dim parameNode As Xml.Linq.XElement = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("name").Value.Equals(row.Properties.Caption))
            Dim revitName = parameNode.Attribute("revitName").Value

            Dim param As Autodesk.Revit.DB.Parameter = _supportBll.GetRvtParameter(revitName)
            If Not revitName Is Nothing Then
                ' AsValueString returns the value as display text in the project's units.
                row.Properties.Value = param.AsValueString()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finishes the session in the shared transaction. Any transaction still open is committed
    ''' first, then a new one deletes the orientation notes. OK saves the XML and the BLL config,
    ''' while any other result deletes everything placed. The preview view is removed last, and on
    ''' failure the transaction is rolled back and the error shown.
    ''' </summary>
    Private Sub LayoutElemSupportForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If _supportBll.Ts.GetStatus = TransactionStatus.Started Then
                _supportBll.Ts.Commit()
            End If
            _supportBll.Ts.Start("form close")
            doc.Delete(listTextNoteIds)
            If Me.DialogResult = DialogResult.OK Then
                _xmlDoc.Save(_xmlPath)
                _supportBll.SaveConfig()
            Else
                _supportBll.DeleteAll()
            End If
            ' The control is disposed before its view is deleted, because it is still displaying
            ' that view.
            pvControl.Dispose()
            doc.Delete(_supportBll.PreView.Id)
            _supportBll.Ts.Commit()
        Catch ex As Exception
            If _supportBll.Ts.GetStatus = TransactionStatus.Started Then
                _supportBll.Ts.RollBack()
            End If
            MsgBox(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' After the config dialog returns OK, an existing instance is rebuilt from the current symbol
    ''' so the new settings take effect at once.
    ''' </summary>
    Private Sub btnConfig_Click(sender As Object, e As EventArgs) Handles btnConfig.Click
        Dim mepCurveConfigFrom = New MEPCurveSupportConfigFrom(_supportBll.SupportConfig)
        If mepCurveConfigFrom.ShowDialog() = DialogResult.OK Then
            '当族不为null时，实时改变配置参数
            If Not _supportBll.OriginFamilyInstance Is Nothing Then
                _supportBll.SetViewCutPoint(_supportBll.ViewCutPoint)
                ChangeFamilySymbol(_currentSymbolItem.Name)
            End If
        End If
    End Sub

    Private Sub btnMutiLayout_Click(sender As Object, e As EventArgs) Handles btnMutiLayout.Click
        Dim mulltilayoutFrom = New MultiLayoutForm(_supportBll)
        Dim result = mulltilayoutFrom.ShowDialog()
        '布置类型
        Dim strArr = New String() {"2", "12", "15", "16"}
        ' The layout row is the first-group row named by the first parame with parameEnum 2, 12,
        ' 15 or 16. It is Nothing if the family has none.
        Dim parame = _currentXmlFamilyNode.Descendants.Elements("parame").FirstOrDefault(Function(f) f.Attribute("parameEnum") IsNot Nothing AndAlso strArr.Contains(f.Attribute("parameEnum").Value))
        Dim layoutTypeRow = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals(parame?.Attribute("name").Value))

        If result = DialogResult.OK Then
            ' ParameterValueChange is passed to MultiLayout as a callback. Setting DialogResult to
            ' OK closes the modal form, and FormClosed then saves the XML and config.
            _supportBll.MultiLayout(layoutTypeRow, AddressOf ParameterValueChange, mulltilayoutFrom.IsByDistance)
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' Only this result makes FormClosed save; every other result deletes the placed supports.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim tipsForm As New LayoutSupportTipsForm
        tipsForm.ShowDialog()
    End Sub
End Class
