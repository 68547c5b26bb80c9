' Places one pipe support instance in the active Revit document for pipes the caller has already
' selected. The constructor loads the family/parameter XML and the size XML, builds the symbol
' list, turns the caller's references into elements, reads the stored support config and loads the
' selection criteria. On OK, btnok_Click marks the first curve's ends with text notes, matches the
' pipe diameters to a criteria row, creates or retypes the support, builds property rows from the
' family node, and pushes each row into the instance through ParameterValueChange, which
' dispatches on the node's parameEnum and writes the value back into the XML. The rows are then
' stored as JSON on the instance, and closing the form deletes the markers and saves the family
' XML. GetPropertysSymbol must run before InitInstance or ParameterValueChange, because both read
' _currentXmlFamilyNode and address the property groups by index 0 and 1.
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports DevExpress.XtraVerticalGrid.Rows
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports RevitDevHelper
Imports RevitLibIxreVik
Imports System.Text.RegularExpressions

Public Class NewLayoutElemSupportForm

    Private pvControl As PreviewControl
    ''' <summary>
    ''' Taken once at construction and used for every transaction in this form. Revit allows only
    ''' one open Transaction per document at a time, so the methods below each start and commit
    ''' their own, one after another.
    ''' </summary>
    Private doc As Document = RevitData.Revit.Doc
    ''' <summary>
    ''' Category rows rebuilt by GetPropertysSymbol, one per "parameGroup" element in XML order.
    ''' Lookups search a fixed group by caption, such as "b1" in group 0 and "管卡类型" in group 1. The
    ''' chosen family node therefore needs at least two groups.
    ''' </summary>
    Private _listSymbolPropertys As New List(Of BaseRow)
    ''' <summary>
    ''' Family and parameter definitions. They are loaded into _xmlDoc and saved back to this same
    ''' path on close, including the defaultValue attributes that ParameterValueChange rewrites.
    ''' </summary>
    Private _xmlPath = IO.Path.Combine(App.RootPath, "PropertyConfig\HangersAndSupportsType.xml")
    ''' <summary>
    ''' Size specifications: "type" children of the root, each with "item" size entries, read by
    ''' GetSizeData.
    ''' </summary>
    Private _xmlSizePath = IO.Path.Combine(App.RootPath, "PropertyConfig\SpecificationsSetting.xml")

    ''' <summary>
    ''' Selection criteria file, parsed into _xmlList by the constructor.
    ''' </summary>
    Private _xmlCriterriaPath = App.RootPath & "\PropertyConfig\HangersTypeSelectModify.xml"
    Private _imgDirectory = IO.Path.Combine(App.RootPath, "Resources\HangersAndSupports")
    Private _xmlDoc As XElement = Nothing
    Private _xmlSize As XElement = Nothing
    Private _xmlCriterria As XElement = Nothing
    ''' <summary>
    ''' Candidate criteria rows. JudgePipeType returns the last one whose PipeDiameterModel fits the
    ''' selected pipes.
    ''' </summary>
    Private _xmlList As New List(Of SelectionCriteriaGrdClass)
    ''' <summary>
    ''' Elements for the caller's references, in the same order. JudgePipeType reads their diameters
    ''' and Save stores their ids.
    ''' </summary>
    Public _supportList As List(Of Element)
    Private _currentSymbolItem As SupportSymbolItem
    ''' <summary>
    ''' The XML family element whose descendant "parame" nodes are looked up by row caption in
    ''' ParameterValueChange, ReadOnlySizeParameterReset and CreateSupport.
    ''' </summary>
    Private _currentXmlFamilyNode As XElement
    Private _supportBll As MEPCurveSupportBLL
    ''' <summary>
    ''' Filled once by LoadSymbolList with one item per family node, each carrying its own bitmap
    ''' copy.
    ''' </summary>
    Private _listSymbolItems As New List(Of SupportSymbolItem)
    Public dimension As New DimensionTag
    ''' <summary>
    ''' Ids of the two start/end markers created by CreateText; the FormClosed handler deletes them.
    ''' </summary>
    Private listTextNoteIds As New List(Of ElementId)
    Private _isCompleted As Boolean = False
    ''' <summary>
    ''' False while InitInstance is pushing values. The "垫板方向" branch refreshes the height row only
    ''' when this is True, and case "17" re-applies "旋转" only when it is False.
    ''' </summary>
    Private _isChangeFinished As Boolean = False
    ''' <summary>
    ''' Set by the two check boxes. ParametersReset maps 1 to "侧面" and 0 to "顶面" for the "垫板方向" row.
    ''' </summary>
    Private _SupportType As Integer = 0 '标记是吸顶还是挂梁，默认吸顶为0

    ''' <summary>
    ''' Order matters here: _xmlDoc must be loaded before LoadSymbolList reads it. GetConfigFromDs
    ''' opens its own transaction on doc, so the caller must not hold one open. A missing XML file
    ''' or image throws here, and the form is not created.
    ''' </summary>
    Public Sub New(ByVal supportBll As MEPCurveSupportBLL)
        InitializeComponent()
        _supportBll = supportBll


        _xmlDoc = XElement.Load(_xmlPath)

        _xmlSize = XElement.Load(_xmlSizePath)
        LoadSymbolList(_xmlDoc)
        transRefToEle(supportBll._listref)
        GetConfigFromDs(supportBll)
        SelectionCriteriaClass.GetXMLData(_xmlList, _xmlCriterriaPath, New List(Of String))

    End Sub

    ''' <summary>
    ''' Each reference is resolved by its ElementId alone. Several references to the same element
    ''' therefore yield repeated entries, and each one counts again in JudgePipeType's diameter
    ''' tally.
    ''' </summary>
    Private Sub transRefToEle(ByVal listref As List(Of Reference))
        _supportList = New List(Of Element)

        For Each ref As Reference In listref
            Dim ele As Element = doc.GetElement(ref.ElementId)

            _supportList.Add(ele)
        Next
    End Sub

    ''' <summary>
    ''' Descendants() excludes the root, so .Elements("family") finds only family elements at least
    ''' two levels down, e.g. root &gt; category &gt; family. The category's "name" becomes
    ''' TypeName, the family's "name" the display name, and "rfaName" the symbol name.
    ''' </summary>
    Private Sub LoadSymbolList(ByVal xmlDoc As XElement)
        Dim familyNodes = xmlDoc.Descendants.Elements("family")
        If familyNodes IsNot Nothing AndAlso familyNodes.Count > 0 Then
            For Each node As XElement In familyNodes

                Dim categoryEl = node.Parent
                Dim symbolItem = New SupportSymbolItem

                ' Each family node needs name, rfaName and imgName, and its parent needs a name.
                symbolItem.DisplayName = node.Attribute("name").Value

                symbolItem.Name = node.Attribute("rfaName").Value
                symbolItem.TypeName = categoryEl.Attribute("name").Value

                ' The loaded image is copied into a new Bitmap and then disposed, so the form does
                ' not keep the image file locked. A missing file throws and stops construction.
                Using img As Image = Image.FromFile(IO.Path.Combine(_imgDirectory, node.Attribute("imgName").Value))
                    symbolItem.ImageData = New Bitmap(img)
                End Using
                _listSymbolItems.Add(symbolItem)
            Next
        End If

    End Sub

    Private Sub NewLayoutElemSupportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load


    End Sub

    ''' <summary>
    ''' The two boxes work as a pair. Setting the other box's Checked raises its handler, which
    ''' writes back the same value, so the exchange stops after one round. Only the box that ends up
    ''' checked updates _SupportType.
    ''' </summary>
    Private Sub CheckEdit1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckEdit1.CheckedChanged
        CheckEdit2.Checked = Not CheckEdit1.Checked
        If CheckEdit1.Checked Then
            _SupportType = 0
        End If

    End Sub

    Private Sub CheckEdit2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckEdit2.CheckedChanged
        CheckEdit1.Checked = Not CheckEdit2.Checked
        If CheckEdit2.Checked Then
            _SupportType = 1
        End If
    End Sub

    ''' <summary>
    ''' The order is required. The family node for "U型吊架" is set before CreateSupport reads it, and
    ''' the criteria row is computed before the support exists. GetPropertysSymbol rebuilds the rows
    ''' before ParaSetting applies them. The symbol name is fixed; the diameter match only chooses
    ''' the values written into the instance.
    ''' </summary>
    Private Sub btnok_Click(sender As Object, e As EventArgs) Handles btnok.Click
        Dim default_symbol_name = "CX-U型吊架_1层_p方形_v角钢_h角钢_r圆钢"
        Dim xmlRoot = _xmlDoc.Descendants().Elements("family")
        Dim xmlFamily = xmlRoot.FirstOrDefault(Function(el) el.Attribute("name")?.Value.Equals("U型吊架"))
        _currentXmlFamilyNode = xmlFamily
        '创建文字标记起点和终点
        CreateText()

        '根据选择的管道直径和数量匹配规格，对符合的规格进行吊架生成
        Dim cre = JudgePipeType()
        '生成吊架示例
        CreateSupport(default_symbol_name)
        ' When no instance exists after CreateSupport, the dialog stays open without a result, and
        ' the markers from CreateText remain until the form closes.
        If _supportBll.OriginFamilyInstance Is Nothing Then
            Return
        End If
        '根据规格读取属性
        GetPropertysSymbol("U型吊架")
        '赋参
        ParaSetting(cre)

        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Builds one "DN&lt;diameter&gt;(&lt;count&gt;)" string per distinct diameter. Revit returns
    ''' "直径" in feet, and the factor 304.8 turns it into millimetres while keeping any fraction: 0.5
    ''' ft becomes "DN152.4(1)", which ArePipeSpecsInRange reads as DN152. Each criteria row is
    ''' tested in turn and later matches overwrite earlier ones, so the last fitting row wins. The
    ''' result is Nothing when no row fits.
    ''' </summary>
    Private Function JudgePipeType() As SelectionCriteriaGrdClass
        Dim dic As New Dictionary(Of String, String)

        For Each pipe As Element In _supportList '管道直径
            Dim r As Double = pipe.LookupParameter("直径").AsDouble * 304.8

            If Not dic.ContainsKey(r) Then
                dic.Add(r, 0)
            End If

            dic(r) = dic(r) + 1
        Next

        Dim specList As New List(Of String)
        For Each pipeR In dic.Keys
            Dim infoStr As String = "DN" & pipeR.ToString & "(" & dic(pipeR).ToString & ")" 'DN40(1)~DN150(1)
            specList.Add(infoStr)
        Next

        Dim rowCre As SelectionCriteriaGrdClass = Nothing

        For Each listModel In _xmlList
            '将字符串转换为对象
            Dim pipeModelList As List(Of PipeGroup) = ExtractPipeGroups(listModel.PipeDiameterModel)

            Dim isConform As Boolean = ArePipeSpecsInRange(specList, pipeModelList) 'function:将列表中生成的规格字符串和型号列表符合性和数量，符合性/数量正确着最终为true
            If isConform Then
                '符合规格和数量时匹配CriteriaModify.xml的样本
                rowCre = listModel
            End If
        Next
        Return rowCre
    End Function

    ''' <summary>
    ''' Rebuilds _listSymbolPropertys from the named family node, with one CategoryRow per
    ''' "parameGroup" in XML order. A "parame" that has nested "parame" children contributes only
    ''' those children, so the parent never becomes a row. If no family has that name,
    ''' _currentXmlFamilyNode becomes Nothing and the list stays empty. The function returns no
    ''' value.
    ''' </summary>
    Private Function GetPropertysSymbol(ByVal symbolItem As String)
        _listSymbolPropertys.Clear()
        Dim xmlDoc = _xmlDoc
        Dim xmlRoot = xmlDoc.Descendants().Elements("family")
        Dim xmlFamily = xmlRoot.FirstOrDefault(Function(el) el.Attribute("name")?.Value.Equals(symbolItem))
        '根据相应的族类型设置 构造xmlFamiliy 当前族类型
        _currentXmlFamilyNode = xmlFamily

        If xmlFamily IsNot Nothing Then
            Dim groupNodes = xmlFamily.Elements("parameGroup")
            If groupNodes IsNot Nothing AndAlso groupNodes.Count > 0 Then

                For Each node As XElement In groupNodes
                    Dim groupRow = New CategoryRow(node.Attribute("name")?.Value)

                    Dim paramNodes = node.Elements("parame")

                    For Each paramNode In paramNodes
                        Dim subParamNodes = paramNode.Elements("parame")
                        If subParamNodes Is Nothing OrElse subParamNodes.Count = 0 Then
                            Dim paramRow = ConstructEditRowFromParamNode(paramNode)

                            groupRow.ChildRows.Add(paramRow)

                        Else
                            For Each subParamNode In subParamNodes
                                Dim paramRow = ConstructEditRowFromParamNode(subParamNode)

                                groupRow.ChildRows.Add(paramRow)
                            Next
                        End If
                    Next

                    _listSymbolPropertys.Add(groupRow)
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' The row's name and caption come from the "name" attribute and its value from "defaultValue".
    ''' The "readOnly" and "isPlay" attributes are read with .Value, so a parame node lacking either
    ''' one throws here.
    ''' </summary>
    Private Function ConstructEditRowFromParamNode(ByVal xnode As XElement) As EditorRow
        Dim isPlayAttri = xnode.Attribute("name")
        Dim isReadonlyEnum = xnode.Attribute("readOnly").Value
        Dim isPlaying = xnode.Attribute("isPlay").Value
        Dim paramRow = New EditorRow(isPlayAttri?.Value)

        paramRow.Properties.Caption = isPlayAttri?.Value
        paramRow.Properties.Value = xnode.Attribute("defaultValue")?.Value

        Return paramRow
    End Function

    ''' <summary>
    ''' Applies the criteria row to the support instance the BLL currently holds.
    ''' </summary>
    Private Sub ParaSetting(ByVal cre As SelectionCriteriaGrdClass)
        InitInstance(_supportBll.OriginFamilyInstance, cre)

    End Sub

    ''' <summary>
    ''' Applies rows in four stages. First the type and size rows go in one MultModifySymbol batch,
    ''' then the criteria overrides row by row. Next, the "竖杆"/"横担" type and size parameters plus
    ''' "支吊架类型" are written in one transaction, and ParametersReset handles the rest. Rows come from
    ''' group 1 first, then group 0. Case "18" of ParameterValueChange calls this again for the
    ''' swapped instance, without a criteria row.
    ''' </summary>
    Private Sub InitInstance(ByVal familyInstance As FamilyInstance, Optional cre As SelectionCriteriaGrdClass = Nothing)
        _isChangeFinished = False
        Dim listProps As New List(Of BaseRow)
        listProps.AddRange(_listSymbolPropertys(1).ChildRows)
        listProps.AddRange(_listSymbolPropertys(0).ChildRows)

        ' Type and size rows are those whose caption is a key of DicTypeToPre. Each visible one
        ' enters the batch as (caption, value, value).
        Dim listTypeAndSizePropRows = listProps.Where(Function(r) _supportBll.DicTypeToPre.ContainsKey(r.Properties.Caption))
        'add multable write
        Dim listModifyParams As New List(Of (String, String, String))
        For Each prop In listTypeAndSizePropRows
            ' For instances whose name ends in "_单" or "_双", the "横担类型" row is left out of the
            ' batch; the other rows still go in.
            If (familyInstance.Name.EndsWith("_单") OrElse familyInstance.Name.EndsWith("_双")) AndAlso prop.Properties.Caption = "横担类型" Then

            Else
                If prop.Visible = True Then
                    listModifyParams.Add((prop.Properties.Caption, prop.Properties.Value, prop.Properties.Value))
                End If
            End If
        Next
        If listModifyParams.Count > 0 Then
            _supportBll.MultModifySymbol(listModifyParams)
        End If


        ' Each override is applied at once through ParameterValueChange, which may start its own
        ' transaction, so this block runs before the "add type para" transaction opens.
        ' Contains("b") matches any caption holding a lowercase b, such as "b1", and each such row
        ' gets SupportPipeEdgeDistance. "垫板外扩" and "管卡类型" are only assigned here, not applied.
        If cre IsNot Nothing Then

            For Each prop In listProps
                Dim caption As String
                caption = prop.Properties.Caption
                If caption = "竖杆类型" OrElse caption = "横担类型" OrElse caption = "加固杆类型" Then
                    prop.Properties.Value = cre.SupportType
                    ParameterValueChange(prop)
                End If

                If caption = "竖杆规格" OrElse caption = "横担规格" OrElse caption = "加固杆规格" Then
                    prop.Properties.Value = cre.SupportSpecification
                    ParameterValueChange(prop)
                End If

                If caption.Contains("b") Then
                    prop.Properties.Value = cre.SupportPipeEdgeDistance
                    ParameterValueChange(prop)
                End If

                If caption.Contains("垫板外扩") AndAlso cre._padTypes IsNot Nothing Then
                    prop.Properties.Value = cre._padTypes
                End If

                If caption.Contains("管卡类型") AndAlso cre._pipeClampTypes IsNot Nothing AndAlso cre._pipeClampTypes = 1 Then '暂时只处理U型卡箍，先不考虑卡箍生成
                    prop.Properties.Value = "U型"
                End If

            Next
        End If


        '在ParameterValue修改之后更新修改后的参数值
        Using ts As New Transaction(doc, "add type para")
            ' Only ChangeRvtParameter runs inside this transaction; no ParameterValueChange call
            ' is made here.
            ts.Start()
            '竖杆和横担
            For Each prop In listProps
                Dim caption As String
                caption = prop.Properties.Caption
                If caption = "竖杆类型" OrElse caption = "横担类型" Then
                    _supportBll.ChangeRvtParameter(caption, prop.Properties.Value)

                End If
                If caption = "竖杆规格" OrElse caption = "横担规格" Then
                    _supportBll.ChangeRvtParameter(caption, prop.Properties.Value)
                End If

            Next
            _supportBll.ChangeRvtParameter("支吊架类型", "U型吊架")



            ts.Commit()
        End Using

        ' Runs after the commit, because ParametersReset calls ParameterValueChange, which may
        ' open transactions of its own.
        ParametersReset(familyInstance, listProps)

        ' Set only after everything, including the nested Save, has run. A nested InitInstance
        ' from case "18" also leaves this True when it returns.
        _isChangeFinished = True

    End Sub

    ''' <summary>
    ''' listProps is the caller's list and is shortened here, so ListAllParameter first keeps the
    ''' full set for Save. For each type row, the size row named by swapping "类型" for "规格" (e.g.
    ''' "竖杆类型" → "竖杆规格") is applied and dropped. Then all type rows are dropped, and the remaining
    ''' rows, except "管卡类型", are applied.
    ''' </summary>
    Private Sub ParametersReset(ByVal familyInstance As FamilyInstance, ByVal listProps As List(Of BaseRow))
        Dim ListAllParameter As New List(Of BaseRow)
        For Each r In listProps
            ListAllParameter.Add(r)
        Next

        Dim listTypeAndSizePropRows = listProps.Where(Function(r) _supportBll.DicTypeToPre.ContainsKey(r.Properties.Caption)).ToList
        For Each prop In listTypeAndSizePropRows
            Dim sizeRow = listProps.FirstOrDefault(Function(r) r.Properties.Caption.Equals(prop.Properties.Caption.Replace("类型", "规格")))
            ' The EndsWith check skips captions that contain no "类型", for which Replace returns
            ' the type row's own caption.
            If sizeRow IsNot Nothing AndAlso sizeRow.Properties.Caption.EndsWith("规格") Then
                ParameterValueChange(sizeRow)
                listProps.Remove(sizeRow)
            End If
        Next

        '移除类型参数
        listProps.RemoveAll(Function(r) _supportBll.DicTypeToPre.ContainsKey(r.Properties.Caption))
        '其余属性初始化
        For Each prop In listProps
            If Not prop.Properties.Caption.Equals("管卡类型") Then
                ' _SupportType forces the pad direction before the row is applied, overriding any
                ' criteria value or XML default.
                If prop.Properties.Caption = "垫板方向" AndAlso _SupportType = 1 Then
                    prop.Properties.Value = "侧面"
                ElseIf prop.Properties.Caption = "垫板方向" AndAlso _SupportType = 0 Then
                    prop.Properties.Value = "顶面"
                End If
                ParameterValueChange(prop)
            End If

        Next

        ' Called once all values are in; the read-only rows are then refreshed and everything is
        ' saved.
        _supportBll.InitHorizontalBarHeight()



        ReadOnlySizeParameterReset()

        Save(ListAllParameter)
    End Sub

    '只读的参数要可以修改，即从原先族模型获取数据
    Private Sub ReadOnlySizeParameterReset()
        ' Refreshes group-0 rows whose node has parameEnum "0" and readOnly "1" with the current
        ' Revit value. AsValueString makes the text follow the document's display units. Each
        ' group-0 caption must have a matching parame node with both attributes, or this throws.
        Dim listRosReadOnlySizeParameter As New List(Of BaseRow)
        For Each childRow In _listSymbolPropertys(0).ChildRows
            Dim paramNode = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("name").Value.Equals(childRow.Properties.Caption))
            Dim isReadOnlyValue = paramNode.Attribute("parameEnum").Value
            Dim isReadValue = paramNode.Attribute("readOnly").Value
            If isReadOnlyValue.Equals("0") AndAlso isReadValue.Equals("1") Then
                listRosReadOnlySizeParameter.Add(childRow)
            End If

        Next

        For Each nameRow In listRosReadOnlySizeParameter
            Dim paraXNode = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("name").Value.Equals(nameRow.Properties.Caption))

            Dim labelName = paraXNode.Attribute("revitName").Value

            ' If the named parameter is not found, the row keeps its current value.
            Dim labelParam = _supportBll.GetRvtParameter(labelName)
            If labelParam IsNot Nothing Then
                nameRow.Properties.Value = labelParam.AsValueString
            End If
        Next
    End Sub

    ''' <summary>
    ''' Central dispatcher: finds the parame node by the row's caption and acts on its parameEnum.
    ''' Cases may recurse for dependent rows; for example, a type change applies the matching size
    ''' row. Unless it returns early, the final labelValue is written into the node's defaultValue,
    ''' so the saved XML starts the next session from the last used values.
    ''' </summary>
    Private Sub ParameterValueChange(ByVal editorRow As EditorRow)

        Dim paraXNode = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("name").Value.Equals(editorRow.Properties.Caption))
        Dim parentName = _currentXmlFamilyNode.Attribute("name").Value
        Dim parentDir = _currentXmlFamilyNode.Attribute("direction")?.Value
        Dim paraName = paraXNode.Attribute("name").Value
        Dim labelName = paraXNode.Attribute("revitName").Value
        Dim labelDefaultValue = paraXNode.Attribute("defaultValue").Value
        Dim parameEnumValue = paraXNode.Attribute("parameEnum").Value
        Dim validType = paraXNode.Attribute("validType").Value
        ' The row value must not be Nothing. The node must carry name, revitName, defaultValue,
        ' parameEnum and validType, since each is read with .Value.
        Dim labelValue = editorRow.Properties.Value.ToString

        ' Empty or hidden rows return before anything is written, so their defaultValue stays
        ' unchanged.
        If labelValue = "" Then
            Return
        End If

        If editorRow.Visible = False Then
            Exit Sub
        End If

        ' Plain parameters. validType "0" treats the text as a millimetre number converted by
        ' ConvertMmToFeet, and captions starting with "木托" go to the pipe fitting instead of the
        ' support. An empty validType writes the text as is. Any other validType writes nothing
        ' but still commits the empty transaction.
        Select Case parameEnumValue
            Case "0"
                If editorRow.Properties.AllowEdit AndAlso editorRow.Visible Then
                    Using tsLabel As New Transaction(doc)
                        tsLabel.Start("change param")
                        If validType.Equals("0") Then

                            If paraName.StartsWith("木托") Then
                                _supportBll.ChangeFittingParameter(labelName, PublicBLL.ConvertMmToFeet(Double.Parse(labelValue)))
                            Else
                                '修改固件后增加值同时修改嵌套固件增加值
                                _supportBll.ChangeRvtParameter(labelName, PublicBLL.ConvertMmToFeet(Double.Parse(labelValue)))
                                ' "固件增加值" is copied to "加固固件增加值" in the same transaction, so the
                                ' two stay equal.
                                If labelName.Equals("固件增加值") Then
                                    _supportBll.ChangeRvtParameter("加固固件增加值", PublicBLL.ConvertMmToFeet(Double.Parse(labelValue)))
                                End If
                            End If

                        ElseIf String.IsNullOrEmpty(validType) Then
                            _supportBll.ChangeRvtParameter(labelName, labelValue)
                        End If

                        tsLabel.Commit()
                    End Using
                End If
            ' Choice parameters. The two bracing rows toggle "a1"/"a2" in group 0 and call
            ' ChangeDiagonal. Size rows resolve their entry through FindSize, and all other rows
            ' go through ChangeByRoute.
            Case "1"


                If paraName.Equals("横向斜撑") OrElse paraName.Equals("纵向斜撑") Then
                    Dim diagR1 = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("a1"))
                    Dim diagR2 = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("a2"))

                    If diagR1 IsNot Nothing AndAlso diagR2 IsNot Nothing Then
                        ' "无" hides both rows; any other value shows them.
                        If labelValue.Equals("无") Then
                            diagR1.Visible = False
                            diagR2.Visible = False

                        Else
                            diagR1.Visible = True
                            diagR2.Visible = True
                        End If
                    End If


                    _supportBll.ChangeDiagonal(labelValue)
                ElseIf paraName.EndsWith("规格") Then

                    ' FindSize returns Nothing for an unknown size name or type, and then nothing
                    ' is changed.
                    Dim sizePair = FindSize(labelValue, editorRow)

                    If sizePair IsNot Nothing Then

                        _supportBll.ChangeSize(paraName, sizePair)
                    End If

                Else

                    _supportBll.ChangeByRoute(paraName, labelName, labelDefaultValue, labelValue)

                    ' Changing a type resets its size. When "竖杆类型" is set, that type's
                    ' defaultSizeName from the size XML goes into the "竖杆规格" row of group 1, and
                    ' the recursive call applies it through the size branch above.
                    If paraName.EndsWith("类型") Then
                        '对应的规格也需要初始化设置
                        Dim defSizeName = FindDefaultSize(editorRow)
                        If defSizeName IsNot Nothing Then
                            Dim Row = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals(paraName.Replace("类型", "规格")))
                            If Row IsNot Nothing Then
                                Row.Properties.Value = defSizeName.sizeName
                                ParameterValueChange(Row)
                            End If

                        End If

                    ElseIf paraName.Equals("垫板方向") Then


                        '更新高度
                        Dim paraNode = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("parameEnum") IsNot Nothing AndAlso (f.Attribute("parameEnum").Value.Equals("2") OrElse f.Attribute("parameEnum").Value.Equals("12")))

                        ' The target is the first parame anywhere in the family whose parameEnum
                        ' is "2" or "12", and its group-0 row is re-applied. This is skipped while
                        ' _isChangeFinished is False.
                        If paraNode IsNot Nothing AndAlso _isChangeFinished Then
                            Dim paraNodeName = paraNode.Attribute("name").Value
                            Dim hParaRow = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals(paraNodeName))

                            If hParaRow IsNot Nothing Then
                                ParameterValueChange(hParaRow)
                            End If
                        End If


                    End If


                End If

            ' Height and offset rows. The "垫板方向" row sets the mounting flag, which is passed along
            ' with the direction from the family node, and the clamp row is then re-applied. For
            ' "2" the shown value becomes the returned offset. For "15"/"16" the crossbar width
            ' "横担宽b" is added first, doubled for "_双" instances, and the fitting is rebuilt.
            Case "2", "12", "15", "16" '偏移量 选择标高修改高度


                Dim cMmeiRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("垫板方向"))
                Dim offsetZ As Double = 0.0

                ' Only the exact value "侧面" selects the True flag; any other value, or a missing
                ' row, uses False.
                If cMmeiRow IsNot Nothing AndAlso cMmeiRow.Properties.Value.Equals("侧面") Then
                    offsetZ = _supportBll.ChangeHeightAndLocation(labelName, labelValue, parentDir, True)
                Else
                    offsetZ = _supportBll.ChangeHeightAndLocation(labelName, labelValue, parentDir, False)
                End If


                Dim cmRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("管卡类型"))

                If cmRow IsNot Nothing Then
                    ParameterValueChange(cmRow)
                End If

                If parameEnumValue = "2" Then
                    ' ToString("0") rounds to whole millimetres, so 365.76 is shown as "366".
                    labelValue = PublicBLL.ConvertFeetToMm(offsetZ).ToString("0")
                    editorRow.Properties.Value = labelValue
                ElseIf parameEnumValue = "15" OrElse parameEnumValue = "16" Then
                    Dim barWidth As Double = 0.0
                    Dim widthLabel = _supportBll.OriginFamilyInstance.LookupParameter("横担宽b")

                    If widthLabel IsNot Nothing Then
                        If _supportBll.OriginFamilyInstance.Name.EndsWith("_双") Then
                            barWidth = 2 * widthLabel.AsDouble
                        Else
                            barWidth = widthLabel.AsDouble
                        End If
                    End If

                    labelValue = PublicBLL.ConvertFeetToMm(offsetZ + barWidth).ToString("0")
                    editorRow.Properties.Value = labelValue

                    '通过该方法生成管箍
                    _supportBll.CreatePipeFitting()
                End If


            ' Side-count choice. ChangeWidthA returns a width in feet, shown in whole millimetres
            ' in rows a1 to a3 of group 1. "无", "1", "2" and "3" show zero to three of these rows,
            ' each filled with the same width. Other values leave visibility unchanged. All three
            ' rows must exist in group 1 for this branch.
            Case "3" '地面顶面侧面
                Dim diagR1 = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("a1"))
                Dim diagR2 = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("a2"))
                Dim diagR3 = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("a3"))
                Dim widthAStr = PublicBLL.ConvertFeetToMm(_supportBll.ChangeWidthA(labelValue)).ToString("0")

                If labelValue.Equals("无") Then
                    diagR1.Visible = False
                    diagR2.Visible = False
                    diagR3.Visible = False
                ElseIf labelValue.Equals("1") Then
                    diagR1.Visible = True
                    diagR2.Visible = False
                    diagR3.Visible = False
                    diagR1.Properties.Value = widthAStr
                ElseIf labelValue.Equals("2") Then
                    diagR1.Visible = True
                    diagR2.Visible = True

                    diagR3.Visible = False
                    diagR1.Properties.Value = widthAStr
                    diagR2.Properties.Value = widthAStr
                ElseIf labelValue.Equals("3") Then
                    diagR1.Visible = True
                    diagR2.Visible = True
                    diagR3.Visible = True

                    diagR1.Properties.Value = widthAStr
                    diagR2.Properties.Value = widthAStr
                    diagR3.Properties.Value = widthAStr
                End If


            ' The edited row is one of two sibling parame nodes under a parent parame, and the
            ' parent's name and revitName are used instead. Both siblings' group-0 values are
            ' parsed as whole numbers, so a value such as "12.5" throws. With any other number of
            ' siblings nothing is changed.
            Case "10", "11"

                Dim parentNode = paraXNode.Parent
                paraName = parentNode.Attribute("name").Value
                labelName = parentNode.Attribute("revitName").Value
                Dim childNodes = parentNode.Elements("parame")

                If childNodes.Count = 2 Then
                    Dim firstName = childNodes.ElementAtOrDefault(0).Attribute("name").Value
                    Dim secondName = childNodes.ElementAtOrDefault(1).Attribute("name").Value
                    Dim firstRow = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals(firstName))
                    Dim secondRow = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals(secondName))
                    Dim firstValue As Integer = Integer.Parse(firstRow.Properties.Value)
                    Dim secondValue As Integer = Integer.Parse(secondRow.Properties.Value)

                    ' "10" passes both widths to ChangeWidthB. "11" also passes the "侧锚位置" value,
                    ' then rewrites both rows from firstWidth and secondWidth in whole
                    ' millimetres.
                    If parameEnumValue = "10" Then
                        _supportBll.ChangeWidthB(paraName, labelName, PublicBLL.ConvertMmToFeet(firstValue), PublicBLL.ConvertMmToFeet(secondValue))
                    ElseIf parameEnumValue = "11" Then
                        Dim sideAnchorRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("侧锚位置"))
                        Dim firstWidth As Double = PublicBLL.ConvertMmToFeet(firstValue)
                        Dim secondWidth As Double = PublicBLL.ConvertMmToFeet(secondValue)

                        _supportBll.ChangeWidthB(labelName, firstWidth, secondWidth, sideAnchorRow.Properties.Value)

                        firstRow.Properties.Value = PublicBLL.ConvertFeetToMm(firstWidth).ToString("0")
                        secondRow.Properties.Value = PublicBLL.ConvertFeetToMm(secondWidth).ToString("0")
                    End If
                End If
            ' Clamp type. "无" hides the wood-block rows and deletes the fitting in its own
            ' transaction. "U型" creates the plain clamp. "U型(带木托)" shows the rows and passes their
            ' thickness and width converted to feet.
            Case "13"
                Dim offsetZRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("木托厚度"))
                Dim widthRow = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("木托宽度"))
                If labelValue.Equals("无") Then
                    offsetZRow.Visible = False
                    widthRow.Visible = False
                    Using t As New Transaction(doc)
                        t.Start("delete fitting")
                        _supportBll.DeletePipeFitting()
                        t.Commit()
                    End Using

                ElseIf labelValue.Equals("U型") Then
                    offsetZRow.Visible = False
                    widthRow.Visible = False
                    _supportBll.CreatePipeFitting("CX-U型卡箍", 0.0, 0.0)
                ElseIf labelValue.Equals("U型(带木托)") Then
                    offsetZRow.Visible = True
                    widthRow.Visible = True
                    _supportBll.CreatePipeFitting("CX-U型卡箍（带木托）", PublicBLL.ConvertMmToFeet(offsetZRow.Properties.Value), PublicBLL.ConvertMmToFeet(widthRow.Properties.Value))
                End If
            Case "14"
                _supportBll.ChangeHandDirection(labelValue)
            ' Single width "b". The typed millimetres are converted, passed together with the "旋转"
            ' value, and shown back in row "b1" rounded to whole millimetres. During InitInstance
            ' the "旋转" row is applied as well.
            Case "17"
                Dim bR = _listSymbolPropertys(0).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("b1"))
                Dim rotateR = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(r) r.Properties.Caption.Equals("旋转"))

                Dim widthB = PublicBLL.ConvertMmToFeet(labelValue)

                _supportBll.ChangeWidthB("b", widthB, rotateR.Properties.Value)

                labelValue = PublicBLL.ConvertFeetToMm(widthB).ToString("0")
                bR.Properties.Value = labelValue


                If Not _isChangeFinished Then
                    ParameterValueChange(rotateR)
                End If
            Case "18"

                Dim suppeortName = _currentXmlFamilyNode.Attribute("rfaName").Value

                ' A "单拼" value on a "_双" instance switches to the family's rfaName; "双拼" on a "_单"
                ' instance switches to rfaName with "_单" replaced by "_双". These switches use the
                ' BLL's shared Ts, which must not already be started. InitInstance then re-applies
                ' every row to the new instance. A value that already matches the instance changes
                ' nothing.
                If labelValue.StartsWith("单拼") AndAlso _supportBll.OriginFamilyInstance.Name.EndsWith("_双") Then
                    '单拼需将fi切换为单拼
                    _supportBll.Ts.Start("change type")
                    _supportBll.ChangeFamilySymbol(suppeortName, False)
                    _supportBll.Ts.Commit() '切换fi
                    InitInstance(_supportBll.OriginFamilyInstance)
                ElseIf labelValue.StartsWith("双拼") AndAlso _supportBll.OriginFamilyInstance.Name.EndsWith("_单") Then
                    '双拼需将fi切换为双拼
                    suppeortName = suppeortName.Replace("_单", "_双")
                    _supportBll.Ts.Start("change type")
                    _supportBll.ChangeFamilySymbol(suppeortName, False)
                    _supportBll.Ts.Commit() 'fi切换
                    InitInstance(_supportBll.OriginFamilyInstance)
                End If


        End Select

        ' Kept for the next session once the XML is saved on close. Branches that rewrote
        ' labelValue store the rounded value.
        paraXNode.Attribute("defaultValue").SetValue(labelValue)

    End Sub

    ''' <summary>
    ''' Finds the group-1 type row by swapping "规格" for "类型" in the caption (e.g. "横担规格" → "横担类型").
    ''' It then returns the size entry whose sizeName equals sizeName, or Nothing. For "等边角钢" the
    ''' entry's height is set to its width before it is returned. The return type is Object, and the
    ''' entry members are reached by late binding.
    ''' </summary>
    Private Function FindSize(ByVal sizeName As String, ByVal currentEditRow As BaseRow)
        Dim rowTypeFind = _listSymbolPropertys(1).ChildRows.FirstOrDefault(Function(p) p.Properties.Caption = currentEditRow.Properties.Caption.Replace("规格", "类型"))

        If rowTypeFind IsNot Nothing Then
            Dim sizeData = GetSizeData(_xmlSize, rowTypeFind.Properties.Value)
            ' GetSizeData's Return Nothing yields a default tuple whose Item2 is Nothing, and this
            ' check catches it.
            If sizeData.Item2 Is Nothing Then
                Return Nothing
            End If
            Dim itemFind = sizeData.Item2.FirstOrDefault(Function(s) s.sizeName.Equals(sizeName))
            If itemFind IsNot Nothing AndAlso rowTypeFind.Properties.Value.Equals("等边角钢") Then
                itemFind.height = itemFind.width
            End If
            Return itemFind
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The first "type" child whose name contains typeName is used, so a short typeName can match a
    ''' longer type name placed earlier. Every item must carry typeName, sizeName, height, width,
    ''' thick and middle, and their values stay strings. Returning Nothing gives the tuple's
    ''' default, with both items Nothing.
    ''' </summary>
    Private Function GetSizeData(ByVal xmlDoc As XElement, ByVal typeName As String) As (String, List(Of Object))
        Dim listSizeXModel As New List(Of Object)
        Dim typeNode = xmlDoc.Elements("type").FirstOrDefault(Function(t) t.Attribute("name").Value.Contains(typeName))
        If typeNode IsNot Nothing Then
            Dim defaultSizeName = typeNode.Attribute("defaultSizeName").Value
            Dim sizeItems = typeNode.Elements("item")
            For Each n In sizeItems
                Dim At = New With {.typeName = n.Attribute("typeName").Value, .sizeName = n.Attribute("sizeName").Value, .height = n.Attribute("height").Value, .width = n.Attribute("width").Value, .thick = n.Attribute("thick").Value, .middle = n.Attribute("middle").Value}
                listSizeXModel.Add(At)
            Next

            Return (defaultSizeName, listSizeXModel)
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the entry named by the type's defaultSizeName. It returns Nothing when the type is
    ''' unknown, has no items, or has no entry with that name.
    ''' </summary>
    Private Function FindDefaultSize(ByVal typeEditRow As BaseRow)
        Dim sizes = GetSizeData(_xmlSize, typeEditRow.Properties.Value)

        If sizes.Item2 IsNot Nothing AndAlso sizes.Item2.Count > 0 Then

            Dim sfind = sizes.Item2.FirstOrDefault(Function(s) s.sizeName.Equals(sizes.Item1))

            Return sfind
        Else
            Return Nothing
        End If
    End Function

    '创建吊架
    Private Sub CreateSupport(ByVal newSymbolName As String)

        ' If CheckIfCreate returns False, only a message is shown and nothing changes. Otherwise
        ' an existing instance is retyped with ChangeFamilySymbol(..., True), or a new one is
        ' created, each in its own transaction.
        If CheckIfCreate() = False Then
            MsgBox("无法生成支吊架")

        Else
            Try

                ' A "_单" name is switched to "_双" when the family's "横担类型" node with parameEnum
                ' "18" has a default starting with "双拼". The name passed from btnok_Click does not
                ' end in "_单", so this step is skipped there.
                If newSymbolName.EndsWith("_单") Then
                    Dim ele = _currentXmlFamilyNode.Descendants().Elements("parame").FirstOrDefault(Function(f) f.Attribute("name").Value.Equals("横担类型") AndAlso f.Attribute("parameEnum").Value.Equals("18"))
                    If ele IsNot Nothing AndAlso ele.Attribute("defaultValue").Value.StartsWith("双拼") Then
                        newSymbolName = newSymbolName.Replace("_单", "_双")

                    End If
                End If

                '已有支吊架时切换类型，否则生成新的支吊架
                If _supportBll.OriginFamilyInstance IsNot Nothing Then
                    Using t As New Transaction(doc)
                        t.Start("change type")
                        '切换新的 如果aline为工作平面 生成新的而不修改原有的不然原有支吊架位置会影响
                        _supportBll.ChangeFamilySymbol(newSymbolName, True)

                        t.Commit()

                    End Using
                Else
                    Using t As New Transaction(doc)
                        t.Start("create support")
                        _supportBll.CreateSupportInstance(newSymbolName)
                        t.Commit()
                    End Using
                End If
            Catch ex As Exception
                Throw ex

            End Try
        End If
    End Sub

    '创建文字标记起点和终点
    Private Sub CreateText()

        ' Uses the first curve in ListMEPCurve, which must have a LocationCurve. End 0 gets "起点"
        ' and end 1 gets "终点", both in the active view with the first TextNoteType the collector
        ' returns.
        Dim pipeCurve As Curve = (CType(_supportBll.ListMEPCurve(0).Location, LocationCurve)).Curve
        Dim pointA As XYZ = pipeCurve.GetEndPoint(0)
        Dim pointB As XYZ = pipeCurve.GetEndPoint(1)

        Dim textType As ElementId = New FilteredElementCollector(doc).OfClass(GetType(TextNoteType)).FirstOrDefault().Id
        Using ts As New Transaction(doc)
            ts.Start("mark position")
            Dim textA As TextNote = TextNote.Create(doc, doc.ActiveView.Id, pointA, "起点", textType)
            Dim textB As TextNote = TextNote.Create(doc, doc.ActiveView.Id, pointB, "终点", textType)

            ' The ids are kept so the FormClosed handler can delete both notes.
            listTextNoteIds.Add(textA.Id)
            listTextNoteIds.Add(textB.Id)
            ts.Commit()

        End Using
    End Sub

    '将规格字符串解析为PipeGroup列表
    Public Shared Function ExtractPipeGroups(ByVal inputString As String) As List(Of PipeGroup)

        ' Example: "DN40~DN150(1~3)DN200(2)" gives two groups: DN40–DN150 with 1 to 3 pipes, and
        ' DN200–DN200 with exactly 2. Diameters stay as "DN…" strings, and a missing upper
        ' quantity or diameter repeats the lower one. Text matching neither form is ignored, and a
        ' Nothing input returns Nothing.
        Dim resultList As New List(Of PipeGroup)

        ' 定义正则表达式模式
        Dim pattern As String = "DN\d+~DN\d+\(\d+~?\d*\)|DN\d+\(\d+~?\d*\)"

        If inputString Is Nothing Then
            Return Nothing
        End If

        ' 使用正则表达式进行匹配
        Dim matches As MatchCollection = Regex.Matches(inputString, pattern)

        ' 遍历匹配结果并创建 PipeGroup 对象
        For Each currentMatch As System.Text.RegularExpressions.Match In matches
            Dim matchValue As String = currentMatch.Value
            Dim patternDN As String = "DN\d+"
            Dim patternNumbers As String = "\((\d+)(~(\d+))?\)"

            ' 使用正则表达式匹配管道直径
            Dim matchesDN As MatchCollection = Regex.Matches(matchValue, patternDN)
            Dim matchNumbers As System.Text.RegularExpressions.Match = Regex.Match(matchValue, patternNumbers)

            ' 获取管道直径的最小和最大值
            Dim minDiameter As String = matchesDN(0).Value
            Dim maxDiameter As String = If(matchesDN.Count > 1, matchesDN(1).Value, minDiameter)

            ' 获取数量或数量范围的最小和最大值
            Dim minQuantity As Integer = Integer.Parse(matchNumbers.Groups(1).Value)
            Dim maxQuantity As Integer = If(matchNumbers.Groups(3).Success, Integer.Parse(matchNumbers.Groups(3).Value), minQuantity)

            Dim newGroup As New PipeGroup(minDiameter, maxDiameter, minQuantity, maxQuantity)
            resultList.Add(newGroup)
        Next
        Return resultList


    End Function


    ''' <summary>
    ''' Counts for the same DN are summed first. For each group, the counts of all diameters inside
    ''' its DN range are added. The result is False as soon as one group has fewer than its
    ''' MinQuantity or more than its MaxQuantity, or when a diameter falls outside every group.
    ''' Example: DN100(2) and DN150(1) against "DN40~DN150(1~3)" sum to 3 and pass.
    ''' </summary>
    Public Function ArePipeSpecsInRange(ByVal pipeSpecs As List(Of String), ByVal groups As List(Of PipeGroup)) As Boolean
        Dim specCounts As New Dictionary(Of String, Integer)

        ' 遍历管道规格列表，解析管道直径和数量并累加到字典中
        For Each pipeSpec As String In pipeSpecs
            Dim patternDiameter As String = "DN\d+"
            ' Only a single count "(n)" is read, and specs that fail either pattern are skipped.
            Dim patternNumber As String = "\((\d+)\)"

            ' 使用正则表达式匹配管道直径和数量
            Dim matchDiameter As System.Text.RegularExpressions.Match = Regex.Match(pipeSpec, patternDiameter)
            Dim matchNumber As System.Text.RegularExpressions.Match = Regex.Match(pipeSpec, patternNumber)

            If matchDiameter.Success AndAlso matchNumber.Success Then
                Dim diameter As String = matchDiameter.Value
                Dim number As Integer = Integer.Parse(matchNumber.Groups(1).Value)

                ' 如果字典中已存在相同直径的规格，则累加数量
                If specCounts.ContainsKey(diameter) Then
                    specCounts(diameter) += number
                Else
                    specCounts(diameter) = number
                End If
            End If
        Next

        ' 遍历管道规格组列表，检查每个规格的数量是否在指定范围内
        Dim covered As New HashSet(Of String)
        For Each grp As PipeGroup In groups
            ' Substring(2) drops the "DN" prefix, so "DN150" compares as 150. A diameter inside
            ' two overlapping groups counts toward both.
            Dim minDiameter As Integer = Integer.Parse(grp.MinDiameter.Substring(2))
            Dim maxDiameter As Integer = Integer.Parse(grp.MaxDiameter.Substring(2))

            Dim count As Integer = 0

            ' 遍历字典，并累加符合直径范围的管道规格数量
            For Each diameterCount As KeyValuePair(Of String, Integer) In specCounts
                Dim diameter As Integer = Integer.Parse(diameterCount.Key.Substring(2))

                If diameter >= minDiameter AndAlso diameter <= maxDiameter Then
                    count += diameterCount.Value
                    covered.Add(diameterCount.Key)
                End If
            Next

            ' 检查符合直径范围的管道规格数量是否在指定范围内
            If count < grp.MinQuantity OrElse count > grp.MaxQuantity Then
                Return False
            End If
        Next

        ' Example: specs DN100 and DN250 checked against only "DN40~DN150(1~3)" leave DN250
        ' uncovered, so the result is False. An empty group list therefore fails whenever any pipe
        ' was counted.
        If covered.Count < specCounts.Count Then
            Return False
        End If

        Return True
    End Function

    Private Sub NewLayoutElemSupportForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ' A transaction still open on Ts is committed first, because Ts is reused to delete
            ' the markers and save the XML. A failure is rolled back and shown; the form closes
            ' either way.
            Dim isActivate = _supportBll.Ts.GetStatus = TransactionStatus.Started

            If isActivate Then
                '尝试立即完成事务    
                _supportBll.Ts.Commit()
            End If

            ' Marker deletion and the XML save share one Ts transaction. A rollback undoes the
            ' deletion, but a file already written by _xmlDoc.Save stays written.
            _supportBll.Ts.Start("form close")
            doc.Delete(listTextNoteIds)

            _xmlDoc.Save(_xmlPath)
            _supportBll.Ts.Commit()
        Catch ex As Exception
            If _supportBll.Ts.GetStatus = TransactionStatus.Started Then
                _supportBll.Ts.RollBack()
            End If
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Reads the SupportConfig from the DataStorage looked up by the name of
    ''' DataStorageType.MEPCurveSupportConfig. When none is found, the BLL keeps its current config.
    ''' The lookup runs inside a transaction that is committed either way.
    ''' </summary>
    Private Sub GetConfigFromDs(ByRef supportBll As MEPCurveSupportBLL)
        Using t As New Transaction(doc)
            t.Start("get config")
            Dim dataStorageBll As DataStorageBLL = New DataStorageBLL(doc)

            Dim ds As DataStorage = dataStorageBll.GetDataStorage(System.Enum.GetName(GetType(DataStorageType), DataStorageType.MEPCurveSupportConfig))
            If ds IsNot Nothing Then
                Dim config = ds.Get(Of SupportConfig)()

                If config IsNot Nothing Then
                    supportBll.SupportConfig = config
                End If

            End If

            t.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Stores every row as a caption/value pair, plus three extra entries, serialized to JSON with
    ''' Newtonsoft and written to the "支吊架布置数据" value on the current instance. It is called from
    ''' ParametersReset, so it runs again each time InitInstance does. When there is no instance,
    ''' nothing is stored.
    ''' </summary>
    Public Sub Save(ByVal listProps As List(Of BaseRow))
        Dim listDatas As New List(Of EditPipeForm.SupportDataClass)
        For i = 0 To listProps.Count - 1
            Dim caption = listProps(i).Properties.Caption
            Dim value As String = listProps(i).Properties.Value
            listDatas.Add(New EditPipeForm.SupportDataClass(caption, value))
        Next
        'ListDatas字典多写入数据

        'add 管道id
        Dim str As String = ""
        For Each ele In _supportList
            ' Ids are joined with a trailing comma, so two pipes give e.g. "101,102,". "管卡" uses
            ' the same form.
            str += ele.Id.IntegerValue.ToString + ","
        Next
        listDatas.Add(New EditPipeForm.SupportDataClass("管道", str))

        'add 管道坐标
        Dim cuttingpoinstring As String = _supportBll.ViewCutPoint.X.ToString + "," + _supportBll.ViewCutPoint.Y.ToString + "," + _supportBll.ViewCutPoint.Z.ToString
        ' The cut point is written as X,Y,Z in Revit internal units, using each Double's default
        ' ToString.
        listDatas.Add(New EditPipeForm.SupportDataClass("管道坐标", cuttingpoinstring))

        '管卡
        Dim fittingIds As String = ""
        For Each f In _supportBll._listPipeFittings
            fittingIds += f.Id.ToString + ","
        Next
        listDatas.Add(New EditPipeForm.SupportDataClass("管卡", fittingIds))
        Dim listDatasJson = Newtonsoft.Json.JsonConvert.SerializeObject(listDatas)
        If _supportBll.OriginFamilyInstance IsNot Nothing Then
            Using t As New Transaction(doc)
                t.Start("add Entity")
                ' The entity is attached in its own transaction before the value is written in a
                ' second one.
                Dim dataEntity = RevitDBOClass.GetEntity("工匠数据集", doc, Nothing, "")
                RevitDBOClass.AddProperty(_supportBll.OriginFamilyInstance, dataEntity)
                t.Commit()
            End Using
            Using t As New Transaction(doc)
                t.Start("add properValue")
                RevitDBOClass.SetProperValue(_supportBll.OriginFamilyInstance, doc, "支吊架布置数据", listDatasJson)
                t.Commit()
            End Using

        End If


    End Sub

End Class
