' A property panel for Revit elements. It takes the selection either once from a given element
' list or on every Idling tick, groups the elements by their vertical-location-plus-level text and
' then by type id, and lists the groups and types in cmbElemList. Picking an entry fills
' vGridControl1 with parameter rows and with level and offset values shared across the group.
' Editing a cell loads the affected elements, the row tag and the new value into eveLoadFamily and
' raises an external event. mFieldValidationDic is filled while rows are built and decides how
' ValidatingEditor checks input; mErrorTxt carries the message on to InvalidValueException.
Imports Autodesk.Revit.UI
Imports Az3D.Base
Imports RaldaZa.Az3D.Base
Imports RaldaZa.NetExtension.Interface
Imports AZPropertyOperation
Imports PeltaTia
Imports Autodesk.Revit.DB
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraVerticalGrid.Events
Imports DevExpress.XtraVerticalGrid.Rows

Public Class PropertyFrm

    ''' <summary>
    ''' Supplies the property dictionaries, level numbers and installation parameters for the grid;
    ''' Idling replaces it with AZCommInit.CommInit.BaseProperty on each new selection.
    ''' </summary>
    Private PropertyModel As BaseProperty

    ''' <summary>
    ''' Document used to resolve every ElementId; Idling refreshes it on each tick, so it follows
    ''' the active document.
    ''' </summary>
    Private mDoc As Document
    Private mElemDic As Dictionary(Of Integer, Element)
    ''' <summary>
    ''' Element currently shown in the grid; it is handed to eveLoadFamily as CurrentElem when a
    ''' cell changes.
    ''' </summary>
    Private mElem As Element

    ''' <summary>
    ''' Ids last shown; Idling compares the live selection against this list to avoid rebuilding the
    ''' panel on every tick.
    ''' </summary>
    Private mElemIdList As New List(Of ElementId)
    Private mElemList As New List(Of Element)

    Private uiControlledApp As UIControlledApplication

    ''' <summary>
    ''' Handler object that carries the edit. The ExternalEvent is created with the field, and Raise
    ''' only queues the handler, so every eveLoadFamily property must be set before Raise is called.
    ''' </summary>
    Private eveLoadFamily As New ExecuteEventPropertyUpdate
    Private eventHandler As ExternalEvent = ExternalEvent.Create(eveLoadFamily)

    ''' <summary>
    ''' Two-level grouping built by PropertyShow: one SelectelemCn per location text, each holding
    ''' one Selectelem per type id with that type's elements. Combo entries are mapped back to
    ''' element lists through it.
    ''' </summary>
    Private mSeletElemsCn As New List(Of SelectelemCn)


    ''' <summary>
    ''' Maps a row name ("EleId_" plus parameter name) to its validation tag. It is recreated on
    ''' each LoadProperty, and Dictionary.Add throws on a repeated key, so each name can be
    ''' registered only once per load.
    ''' </summary>
    Private mFieldValidationDic As Dictionary(Of String, String)
    Private mDockPane As DockablePane
    ''' <summary>
    ''' Message set by ValidatingEditor when it rejects a value; InvalidValueException shows it and
    ''' then clears it.
    ''' </summary>
    Private mErrorTxt As String = ""

    ''' <summary>
    ''' Shows the given elements once; no Idling handler is attached, so this panel stays on this
    ''' list. An empty list leaves the combo and grid cleared.
    ''' </summary>
    Public Sub New(uiApp As UIApplication, elemList As IList(Of Element), proModel As BaseProperty)

        InitializeComponent()
        PropertyModel = proModel
        mElemDic = New Dictionary(Of Integer, Element)
        mDoc = uiApp.ActiveUIDocument.Document

        Dim idList As New List(Of ElementId)
        For Each ele In elemList
            idList.Add(ele.Id)
        Next
        If idList.Count > 0 Then
            mElemIdList = idList
            PropertyShow(idList)
        Else
            mElemIdList.Clear()
            cmbElemList.SelectedItem = Nothing
            vGridControl1.Rows.Clear()
            cmbElemList.Items.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Panel that follows the live selection. mDoc and PropertyModel are filled later, in
    ''' IdlingYun. Removing the handler before adding it keeps this instance from being subscribed
    ''' twice; removing a handler that was never added does nothing.
    ''' </summary>
    Public Sub New(uiApp As UIControlledApplication)

        InitializeComponent()
        uiControlledApp = uiApp
        RemoveHandler uiApp.Idling, AddressOf Me.IdlingYun
        AddHandler uiApp.Idling, AddressOf Me.IdlingYun
    End Sub

    ''' <summary>
    ''' Header captions of enabled rows are drawn black and those of disabled rows blue, which marks
    ''' read-only fields.
    ''' </summary>
    Private Sub VGridControl1_CustomDrawRowHeaderCell(sender As Object, e As DevExpress.XtraVerticalGrid.Events.CustomDrawRowHeaderCellEventArgs)
        Dim row1 = CType(e.Row, EditorRow)
        If row1 IsNot Nothing AndAlso row1.Enabled Then
            e.Appearance.ForeColor = System.Drawing.Color.Black
        Else
            e.Appearance.ForeColor = System.Drawing.Color.Blue
        End If
    End Sub

    ''' <summary>
    ''' Values in disabled rows are drawn black so read-only values keep the same color as editable
    ''' ones.
    ''' </summary>
    Private Sub VGridControl1_CustomDrawRowValueCell(sender As Object, e As DevExpress.XtraVerticalGrid.Events.CustomDrawRowValueCellEventArgs)
        Dim row1 = CType(e.Row, EditorRow)
        If row1 IsNot Nothing AndAlso Not row1.Enabled Then
            e.Appearance.ForeColor = System.Drawing.Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Runs whenever Revit is idle; the sender is the UIApplication. With no active document it
    ''' does nothing, so the last panel content stays.
    ''' </summary>
    Private Sub IdlingYun(sender As Object, e As Autodesk.Revit.UI.Events.IdlingEventArgs)
        Dim uiApp = CType(sender, Autodesk.Revit.UI.UIApplication)
        If uiApp.ActiveUIDocument Is Nothing Then Return
        mDoc = uiApp.ActiveUIDocument.Document
        ' The panel refreshes only while Revit's built-in Properties pane is shown; if that pane
        ' is hidden, the else branch clears the panel.
        Dim id As New DockablePaneId(RevitDockablePaneId.GetRevitDockablePaneId(RevitDockablePaneEnum.PropertiesPane))
        mDockPane = uiApp.GetDockablePane(id)

        Dim currentSelect As New List(Of ElementId)
        ' If reading the selection throws, the list stays empty and the panel is cleared as if
        ' nothing were selected.
        Try
            currentSelect = uiApp.ActiveUIDocument.Selection.GetElementIds().ToList()
        Catch ex As Exception
        End Try
        If currentSelect.Count > 0 AndAlso mDockPane.IsShown Then
            ' The check compares only the count and the first id. For example, a selection of {5,
            ' 9} followed by {5, 7} counts as unchanged and is not redrawn.
            If mElemIdList.Count = currentSelect.Count AndAlso currentSelect(0).IntegerValue = mElemIdList(0).IntegerValue Then
                Exit Sub
            End If
            Dim uiapp1 As UIApplication = uiApp
            Dim txtPath As String = ""
            Dim spcapath = ""
            Dim shareDB As ISqlDB = Nothing
            Dim projctDB As ISqlDB = Nothing
            ' Shared initialisation must succeed before CommInit.BaseProperty is read. On failure
            ' mElemIdList is left as it was, so the next idle tick tries again.
            If Not AZCommInit.CommInit.InitIncludeFuncAndProperty(uiapp1, txtPath, spcapath, shareDB, projctDB) Then
                Exit Sub
            End If
            PropertyModel = AZCommInit.CommInit.BaseProperty
            mElemIdList = currentSelect
            PropertyShow(currentSelect)


        Else
            ' Nothing is selected or the Properties pane is hidden: the ids, the combo and the
            ' grid are reset so no stale element can be edited.
            mElemIdList.Clear()
            cmbElemList.SelectedItem = Nothing
            vGridControl1.Rows.Clear()
            cmbElemList.DataSource = Nothing
            cmbElemList.Items.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Builds mSeletElemsCn and the combo entries. The group key is the VerticalLoc text followed
    ''' by the Level text, and an empty key falls back to the fixed string below. For example, A(loc
    ''' "Top", level "L1", type 10), B(same, type 10) and C(no values, type 11) give group "TopL1"
    ''' with type 10 [A, B] and the fallback group with type 11 [C].
    ''' </summary>
    Private Sub PropertyShow(idList As List(Of ElementId))
        mElemList.Clear()
        mSeletElemsCn.Clear()
        Dim ele As Element
        Dim comBox As New List(Of CombItem)
        Dim item As CombItem

        For Each elemId In idList
            Dim elemValue = mDoc.GetElement(elemId)

            Dim levelVal = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(elemValue, ParamName.Level)
            Dim VerticalLoc = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(elemValue, ParamName.VerticalLoc)
            Dim ifLevelAndVeriLoc = VerticalLoc + levelVal
            If ifLevelAndVeriLoc = "" Then
                ifLevelAndVeriLoc = "其他"
            End If
            Dim ISok As Boolean = False

            ' Linear search for the group with the same key; within it, the element joins the
            ' bucket with the same type id or starts a new one.
            For Each mSeletElemCn In mSeletElemsCn

                If mSeletElemCn.Cn = ifLevelAndVeriLoc Then

                    Dim ISHas As Boolean = False
                    For Each ite In mSeletElemCn.seletElems
                        If ite.typeId = elemValue.GetTypeId().IntegerValue Then
                            ite.elemList.Add(elemValue)
                            ISHas = True
                            Exit For
                        End If
                    Next
                    If Not ISHas Then
                        Dim SelectTypeCn As New Selectelem
                        Dim selectelemLis As New List(Of Element)
                        selectelemLis.Add(elemValue)
                        SelectTypeCn.typeId = elemValue.GetTypeId().IntegerValue
                        SelectTypeCn.elemList = selectelemLis
                        mSeletElemCn.seletElems.Add(SelectTypeCn)
                    End If
                    ISok = True
                    Exit For
                End If
            Next
            ' No group with this key exists yet, so a new group is created with one type bucket
            ' holding this element.
            If Not ISok Then
                Dim selectLevelCn As New SelectelemCn
                Dim SelectTypeCn As New List(Of Selectelem)
                Dim sleemelem As New Selectelem
                sleemelem.elemList.Add(elemValue)
                sleemelem.typeId = elemValue.GetTypeId().IntegerValue
                selectLevelCn.Cn = ifLevelAndVeriLoc


                selectLevelCn.seletElems.Add(sleemelem)
                mSeletElemsCn.Add(selectLevelCn)
            End If
        Next


        ' A single selection lists one entry per type, labeled "name-id". More than one element
        ' gives, for each group, a header entry named after the group text and then one entry per
        ' type labeled "name-count". The header's Id is the first element of its first type, so
        ' LoadProperty always has a real element to display.
        If idList.Count = 1 Then
            For Each cnt In mSeletElemsCn
                For Each types In cnt.seletElems
                    ele = types.elemList(0)
                    item = New CombItem()
                    item.Name = ele.Name + "-" + ele.Id.IntegerValue.ToString() + ""
                    item.Id = ele.Id.IntegerValue
                    comBox.Add(item)
                Next
            Next
        Else
            For Each Cnt In mSeletElemsCn
                ele = Cnt.seletElems(0).elemList(0)

                item = New CombItem()
                item.Name = Cnt.Cn
                item.Id = ele.Id.IntegerValue
                comBox.Add(item)
                For Each types In Cnt.seletElems
                    ele = types.elemList(0)
                    item = New CombItem()
                    item.Name = ele.Name + "-" + types.elemList.Count.ToString() + ""
                    item.Id = ele.Id.IntegerValue
                    comBox.Add(item)
                Next
            Next

        End If

        ' Setting the source and selecting the first entry lets cmbElemList_SelectedIndexChanged
        ' load the grid for that entry.
        cmbElemList.DataSource = comBox
        cmbElemList.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Rebuilds the grid for element id. The list holds the elements whose level and offsets are
    ''' compared, and a value shows only if all of them agree. mFieldValidationDic is recreated
    ''' before any row builder runs, because the builders add to it.
    ''' </summary>
    Private Sub LoadProperty(id As Integer, list As List(Of Element))
        NewUserControlProject.GirderRule.SetVGridControlAppearance(vGridControl1)
        vGridControl1.Rows.Clear()
        rtxtAmount.Text = String.Empty
        Dim elemId As New ElementId(id)
        Dim elemValue As Element = mDoc.GetElement(elemId)
        mElem = elemValue
        mFieldValidationDic = New Dictionary(Of String, String)

        ' Unknown id: a single placeholder row replaces the grid and the method stops.
        If elemValue Is Nothing Then
            Dim row As New DevExpress.XtraVerticalGrid.Rows.EditorRow()
            row.Properties.Caption = "元素查询失败"
            row.Properties.Value = "ID为"
            vGridControl1.Rows.Add(row)
            Exit Sub
        End If


        Dim familyAndTypeName As String = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(elemValue, ParamName.Level)
        Dim pType As New ParamType()
        Dim propertyValueDic = PropertyModel.GetPropertyValueDictionary(elemValue, pType)
        ' If the property model leaves pType as Nothing, the same placeholder row is shown and no
        ' parameter rows are built.
        If pType Is Nothing Then
            Dim row As New DevExpress.XtraVerticalGrid.Rows.EditorRow()
            row.Properties.Caption = "元素查询失败"
            row.Properties.Value = "ID为"
            vGridControl1.Rows.Add(row)
            Exit Sub
        End If

        Dim propertyKey As List(Of String) = propertyValueDic.Keys.ToList()


        If Not pType Is Nothing Then
            For Each listele In list
                Dim pType1 As New ParamType()
                Dim propertyValueDic1 = PropertyModel.GetPropertyValueDictionary(listele, pType1)
                For i = 0 To propertyKey.Count - 1
                Next
            Next


            ' IsEquBa controls which text rows are hidden: "系统" or "0" hides ForceRegion, and any
            ' other non-empty value hides IsMergerSupWid. Combo rows are not affected.
            Dim isequba = ""
            If propertyValueDic.ContainsKey("IsEquBa") Then
                isequba = propertyValueDic("IsEquBa")
            End If
            Dim isShow As Boolean = True
            Dim isEditEnabled = True
            Dim checkEleId As String = ""
            For Each param In pType.ParamPropertyList
                'param.IsEdit 是否可以编辑      
                'param.IsUnVisible 是否可见
                checkEleId = "EleId_" & param.Name
                ' Skips parameters whose row name is already registered, for example
                ' LeftCoverInnerWid after SpecialHandlingFun has handled VerticalLoc, so
                ' Dictionary.Add never sees the name twice.
                If mFieldValidationDic.ContainsKey(checkEleId) Then
                Else
                    ' True means SpecialHandlingFun built the rows for this parameter itself.
                    If SpecialHandlingFun(param, propertyValueDic, pType.ParamPropertyList) Then
                        Continue For
                    End If

                    ' A non-empty ListStr means the parameter has fixed comma-separated choices
                    ' and gets a combo row; otherwise it gets a text row.
                    If Not String.IsNullOrEmpty(param.ListStr) Then
                        Dim row As DevExpress.XtraVerticalGrid.Rows.EditorRow = NewEditorRowCmbBox(param, propertyValueDic.GetValueByStr(param.Name))
                    Else
                        Dim row As DevExpress.XtraVerticalGrid.Rows.EditorRow = NewEditorRowText(param, propertyValueDic.GetValueByStr(param.Name))
                        If Not String.IsNullOrEmpty(isequba) Then

                            If isequba = "系统" OrElse isequba = "0" Then
                                If param.Name = "ForceRegion" Then
                                    row.Visible = False
                                End If
                            Else
                                If param.Name = "IsMergerSupWid" Then
                                    row.Visible = False
                                ElseIf param.Name = "IsMergerSupWid" Then
                                    row.Visible = False
                                End If
                            End If
                        End If
                    End If
                End If


            Next

            ' Each shared value starts from the shown element and is blanked once any listed
            ' element differs; once blank, the guard stops further comparisons. For example,
            ' offsets 100, 100, 150 give an empty Offset cell.
            Dim sta As String = PropertyModel.GetElementLevelNumber(elemValue) & "EleId_"
            Dim offstStart As String = PropertyModel.GetInstallationParameter(elemValue, InstallationParameterType.OffsetStart).ToString()
            Dim offstEnd As String = PropertyModel.GetInstallationParameter(elemValue, InstallationParameterType.OffsetEnd).ToString()
            Dim offst As String = PropertyModel.GetInstallationParameter(elemValue, InstallationParameterType.Offset).ToString()

            For Each ele In list
                If sta <> "" Then
                    If sta = PropertyModel.GetElementLevelNumber(ele) & "EleId_" Then
                    Else
                        sta = ""
                    End If
                End If
                If offstStart <> "" Then
                    If offstStart <> PropertyModel.GetInstallationParameter(ele, InstallationParameterType.OffsetStart).ToString() Then
                        offstStart = ""
                    End If
                End If
                If offstEnd <> "" Then
                    If offstEnd <> PropertyModel.GetInstallationParameter(ele, InstallationParameterType.OffsetEnd).ToString() Then
                        offstEnd = ""
                    End If
                End If
                If offst <> "" Then
                    If offst <> PropertyModel.GetInstallationParameter(ele, InstallationParameterType.Offset).ToString() Then
                        offst = ""
                    End If
                End If

            Next
            ' These summary rows are read-only and use the overload that registers no validation
            ' entry, so ValidatingEditor ignores them.
            NewEditorRowText(ParamName.Sta, ParamName.Sta, sta, False, True)

            ' Curve-based elements get start and end offset rows, point-based ones a single offset
            ' row, and any other location type gets neither.
            If TypeOf elemValue.Location Is LocationCurve Then
                NewEditorRowText(ParamName.OffsetStart, ParamName.OffsetStart, offstStart, False, True)
                NewEditorRowText(ParamName.OffsetEnd, ParamName.OffsetEnd, offstEnd, False, True)
            ElseIf TypeOf elemValue.Location Is LocationPoint Then
                NewEditorRowText(ParamName.Offset, ParamName.Offset, offst, False, True)
            End If

        End If

        vGridControl1.OptionsView.FixRowHeaderPanelWidth = True

    End Sub
    ''' <summary>
    ''' Colors blue every occurrence of p in rtxtAmount, assuming txtContent is the control's text.
    ''' It keeps cutting txt after each match and tracks the absolute position in pL1. For example,
    ''' p "ab" in "xabyab" selects (1,2), leaves "yab" with pL1 = 3, then selects (4,2). The length
    ''' selected is that of p before trimming. An empty p stops the loop at once.
    ''' </summary>
    Public Sub SetBunch(ByVal p As String, ByVal txtContent As String)
        Dim txt As String = txtContent
        Dim txtL As Integer = txtContent.Length
        Dim pL As Integer = p.Length
        p = p.Trim
        Dim pL1 As Integer = 0
        Dim index As Integer = 0
        With rtxtAmount
            While p <> "" AndAlso txt.IndexOf(p.Trim) > -1
                index = txt.IndexOf(p.Trim)
                If pL1 + index + pL <= txtL Then
                    txt = txt.Substring(index + pL)
                    pL1 = pL1 + index
                    .Select(pL1, pL)
                    .SelectionColor = Color.Blue
                    pL1 = pL1 + pL
                Else
                    Exit While
                End If
            End While

        End With
    End Sub
    ''' <summary>
    ''' Returns True when it has built the rows for param itself, so LoadProperty skips its normal
    ''' row.
    ''' </summary>
    Private Function SpecialHandlingFun(param As ParamProperty, propValueDic As Dictionary(Of String, String), paramList As List(Of ParamProperty)) As Boolean

        Dim rev As Boolean = True


        Dim str As String = ""
        Select Case param.Name
            ' VerticalLoc becomes a read-only row captioned with OldName, followed by a
            ' LeftCoverInnerWid row. Both cover-width names are registered as Double, so later
            ' parameters with those names are skipped. The indexer requires LeftCoverInnerWid to
            ' be present in propValueDic.
            Case ParamName.VerticalLoc

                Dim recwid As String = ""

                If String.IsNullOrEmpty(recwid) Then
                    recwid = propValueDic.GetValueByStr(param.Name)

                End If
                NewEditorRowText(param.OldName, param.OldName, recwid, False, True)
                mFieldValidationDic.Add("EleId_" & ParamName.LeftCoverInnerWid, FieldValidationType.Double)
                NewEditorRowText(ParamName.LeftCoverInnerWid, ParamName.LeftCoverInnerWid, propValueDic(ParamName.LeftCoverInnerWid), False, True)
                mFieldValidationDic.Add("EleId_" & ParamName.RightCoverInnerWid, FieldValidationType.Double)

            Case Else
                rev = False
        End Select
        Return rev
    End Function

    ''' <summary>
    ''' Plain text row from explicit tag and caption. It sets no Name and registers nothing, so
    ''' neither validation nor GetGridProjectValue can find it.
    ''' </summary>
    Private Function NewEditorRowText(tag As String, caption As String, val As String, Optional isEnabled As Boolean = True, Optional isVisible As Boolean = True) As DevExpress.XtraVerticalGrid.Rows.EditorRow
        Dim row As New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        row.Tag = tag
        row.Properties.Caption = caption
        row.Properties.Value = val
        row.Enabled = isEnabled
        row.Visible = isVisible
        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False

        Dim comboBox As New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        row.Properties.RowEdit = comboBox
        row.Height = 22
        vGridControl1.Rows.Add(row)
        Return row
    End Function


    ''' <summary>
    ''' Text row for a parameter. Editability comes from PropertySystemDefault combining the name
    ''' with IsEdit, and visibility from IsUnVisible. It registers NumTag under "EleId_" plus the
    ''' name; a repeated name throws on Add.
    ''' </summary>
    Private Function NewEditorRowText(param As ParamProperty, val As String) As DevExpress.XtraVerticalGrid.Rows.EditorRow
        Dim row As New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        row.Tag = param.Name
        row.Properties.Caption = param.Name
        row.Properties.Value = val
        row.Enabled = PropertySystemDefault.SysIsEnabled(param.Name, param.IsEdit) = FieldWritableType.Writable
        row.Visible = param.IsUnVisible = FieldVisibleType.Visible

        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False
        Dim comboBox As New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        row.Properties.RowEdit = comboBox
        row.Name = "EleId_" & param.Name
        mFieldValidationDic.Add(row.Name, param.NumTag)
        row.Height = 22
        vGridControl1.Rows.Add(row)
        Return row
    End Function

    ''' <summary>
    ''' Combo row whose choices are param.ListStr split on commas. When writable, HideTextEditor
    ''' limits input to the listed choices. For a single selected element, a value not in the list
    ''' is replaced with the first choice; with several elements, a blank or mixed value is kept.
    ''' </summary>
    Private Function NewEditorRowCmbBox(param As ParamProperty, val As String) As DevExpress.XtraVerticalGrid.Rows.EditorRow
        Dim row As New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        row.Tag = param.Name
        row.Properties.Caption = param.Name
        row.Properties.Value = val

        row.Visible = PropertySystemDefault.SysIsVisible(param.Name, param.IsUnVisible) = FieldVisibleType.Visible
        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False
        Dim comboBox As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        comboBox.Items.AddRange(param.ListStr.Split(","))
        row.Properties.RowEdit = comboBox
        If param.EditType = FieldWritableType.Writable Then
            comboBox.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            If Not String.IsNullOrEmpty(param.ListStr) Then
                If mElemIdList.Count = 1 Then
                    Dim vs = param.ListStr.Split(",")
                    If (vs.Count > 0 AndAlso Not vs.Contains(val)) Then
                        row.Properties.Value = vs(0)
                    End If
                End If
            End If
        End If

        row.Name = "EleId_" & param.Name
        mFieldValidationDic.Add(row.Name, param.NumTag)
        row.Height = 22
        vGridControl1.Rows.Add(row)
        Return row
    End Function

    ''' <summary>
    ''' Variant with explicit choices. Enabled state comes from PropertySystemDefault, and when
    ''' enabled, a value missing from param.ListStr is replaced with its first item whatever the
    ''' selection count.
    ''' </summary>
    Private Function NewEditorRowCmbBox(param As ParamProperty, val As String, listStr As List(Of String)) As DevExpress.XtraVerticalGrid.Rows.EditorRow
        Dim row As New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        row.Tag = param.Name
        row.Properties.Caption = param.Name
        row.Properties.Value = val

        row.Enabled = PropertySystemDefault.SysIsEnabled(param.Name, param.IsEdit) = FieldWritableType.Writable

        row.Visible = PropertySystemDefault.SysIsVisible(param.Name, param.IsUnVisible) = FieldVisibleType.Visible
        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False
        Dim comboBox As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        comboBox.Items.AddRange(listStr)
        row.Properties.RowEdit = comboBox
        If row.Enabled Then
            comboBox.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            Dim vs = param.ListStr.Split(",")
            If (vs.Count > 0 AndAlso Not vs.Contains(val)) Then
                row.Properties.Value = vs(0)
            End If
        End If

        row.Name = "EleId_" & param.Name
        mFieldValidationDic.Add(row.Name, param.NumTag)
        row.Height = 22
        vGridControl1.Rows.Add(row)
        Return row
    End Function

    ''' <summary>
    ''' Combo row from explicit tag and caption, registered as Double under "EleId_" plus the
    ''' caption; only enabled rows hide the text editor.
    ''' </summary>
    Private Function NewEditorRowCmbBox(tag As String, caption As String, val As String, listStr As List(Of Object), Optional isEnabled As Boolean = True, Optional isVisible As Boolean = True) As DevExpress.XtraVerticalGrid.Rows.EditorRow
        Dim row As New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        row.Tag = tag
        row.Properties.Caption = caption
        row.Properties.Value = val
        row.Enabled = isEnabled
        row.Visible = isVisible
        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False

        Dim comboBox As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        comboBox.Items.AddRange(listStr)
        row.Properties.RowEdit = comboBox
        If isEnabled Then
            comboBox.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        End If
        row.Name = "EleId_" & caption
        mFieldValidationDic.Add(row.Name, FieldValidationType.Double)
        row.Height = 22
        vGridControl1.Rows.Add(row)
        Return row
    End Function

    ''' <summary>
    ''' Same as the list overload, but the choices come from a comma-separated string.
    ''' </summary>
    Private Function NewEditorRowCmbBox(tag As String, caption As String, val As String, listStr As String, Optional isEnabled As Boolean = True, Optional isVisible As Boolean = True) As DevExpress.XtraVerticalGrid.Rows.EditorRow
        Dim row As New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        row.Tag = tag
        row.Properties.Caption = caption
        row.Properties.Value = val
        row.Enabled = isEnabled
        row.Visible = isVisible
        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False
        Dim comboBox As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        comboBox.Items.AddRange(listStr.Split(","))
        row.Properties.RowEdit = comboBox
        If isEnabled Then
            comboBox.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        End If
        row.Name = "EleId_" & caption
        mFieldValidationDic.Add(row.Name, FieldValidationType.Double)
        row.Height = 22
        vGridControl1.Rows.Add(row)
        Return row
    End Function

    ''' <summary>
    ''' Resolves the chosen entry to its elements. A name equal to a group text means all elements
    ''' of that group. Otherwise it finds the type bucket matching the chosen element's type; the
    ''' inner Exit For leaves only the type loop, so a later group holding the same type wins.
    ''' </summary>
    Private Sub cmbElemList_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbElemList.SelectedIndexChanged
        Dim selecItem As CombItem = cmbElemList.SelectedItem
        If selecItem IsNot Nothing Then
            Dim elelist As New List(Of Element)
            Dim IShave As Boolean = False
            For Each selectelemCn1 In mSeletElemsCn

                If selecItem.Name = selectelemCn1.Cn Then

                    Dim elelist1 As New List(Of Element)
                    For Each elems In selectelemCn1.seletElems
                        elelist1.AddRange(elems.elemList)
                    Next
                    elelist = elelist1
                    IShave = True
                    Exit For
                End If
            Next
            If IShave = False Then
                For Each selectelemCn1 In mSeletElemsCn
                    For Each elems In selectelemCn1.seletElems
                        If elems.typeId = mDoc.GetElement(New ElementId(selecItem.Id)).GetTypeId().IntegerValue Then
                            elelist = elems.elemList
                            Exit For
                        End If
                    Next
                Next

            End If

            LoadProperty(selecItem.Id, elelist)
        End If
    End Sub

    ''' <summary>
    ''' Resolves the affected elements the same way as the selection handler, then passes them, the
    ''' shown element, the row's Tag (the property name) and the new value to the external event. A
    ''' selected combo entry is required.
    ''' </summary>
    Private Sub vGridControl1_CellValueChanged(sender As System.Object, e As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs) Handles vGridControl1.CellValueChanged
        Dim selecItem As CombItem = cmbElemList.SelectedItem
        Dim ISshave As Boolean = False
        For Each selectelemCn1 In mSeletElemsCn
            If selecItem.Name = selectelemCn1.Cn Then
                Dim elelist1 As New List(Of Element)
                For Each elems In selectelemCn1.seletElems
                    elelist1.AddRange(elems.elemList)
                Next
                eveLoadFamily.ElemList = elelist1
                ISshave = True
                Exit For
            End If
        Next
        If Not ISshave Then
            For Each selectelemCn1 In mSeletElemsCn
                For Each elems In selectelemCn1.seletElems
                    If elems.typeId = mDoc.GetElement(New ElementId(selecItem.Id)).GetTypeId().IntegerValue Then
                        eveLoadFamily.ElemList = elems.elemList
                        Exit For
                    End If
                Next
            Next
        End If
        eveLoadFamily.CurrentElem = mElem
        eveLoadFamily.ProName = e.Row.Tag
        eveLoadFamily.ProValue = e.Value
        ' The handler runs later in Revit's API context, after this method returns, and sees
        ' whatever values eveLoadFamily holds at that time.
        eventHandler.Raise()

    End Sub

    ''' <summary>
    ''' Rebuilds the grid for the current entry with the same element resolution, so the values are
    ''' read again from the document, for example after the external event has applied an edit.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdate.Click
        Dim selecItem As CombItem = cmbElemList.SelectedItem
        If selecItem IsNot Nothing Then
            Dim elelist As New List(Of Element)
            Dim IShave As Boolean = False
            For Each selectelemCn1 In mSeletElemsCn

                If selecItem.Name = selectelemCn1.Cn Then

                    Dim elelist1 As New List(Of Element)
                    For Each elems In selectelemCn1.seletElems
                        elelist1.AddRange(elems.elemList)
                    Next
                    elelist = elelist1
                    IShave = True
                    Exit For
                End If
            Next
            If IShave = False Then
                For Each selectelemCn1 In mSeletElemsCn
                    For Each elems In selectelemCn1.seletElems
                        If elems.typeId = mDoc.GetElement(New ElementId(selecItem.Id)).GetTypeId().IntegerValue Then
                            elelist = elems.elemList
                            Exit For
                        End If
                    Next
                Next

            End If

            LoadProperty(selecItem.Id, elelist)
        End If
    End Sub

    ''' <summary>
    ''' Returns the value of the last top-level row with this Name, or an empty string if none
    ''' matches.
    ''' </summary>
    Private Function GetGridProjectValue(rowName As String) As String
        Dim val As String = String.Empty
        For Each Item In vGridControl1.Rows
            If Item.Name = rowName Then
                val = Item.Properties.Value
            Else
                Continue For
            End If
        Next
        Return val
    End Function

    ''' <summary>
    ''' Only rows registered in mFieldValidationDic are checked, and the first matching rule
    ''' decides. Names containing the FH marker require a companion row to be filled; its name is
    ''' built from ShowTxt.Txt_Specify_HWS and the digits in the focused row's name. Other rules
    ''' check the registered tag.
    ''' </summary>
    Private Sub vGridControl1_ValidatingEditor(sender As System.Object, e As DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs) Handles vGridControl1.ValidatingEditor
        Dim Focus_RowName = vGridControl1.FocusedRow.Name

        If mFieldValidationDic.ContainsKey(Focus_RowName) Then
            If Focus_RowName.Contains(FieldValidationType.FH) Then
                Dim strTxt = String.Format(ShowTxt.Txt_Specify_HWS, PeltaTia.CommonClass.ToExtractIntStr(Focus_RowName))
                Dim ExHHValue As String = GetGridProjectValue("EleId_" & strTxt)
                If String.IsNullOrEmpty(ExHHValue) Then
                    mErrorTxt = strTxt & ShowTxt.Txt_Not_Null
                    e.Valid = False
                End If
            ElseIf mFieldValidationDic(Focus_RowName) = FieldWritableType.Writable Then
                If Not IsNumeric(e.Value) Then
                    mErrorTxt = ShowTxt.Txt_Not_Text_Format
                    e.Valid = False
                End If
            ElseIf mFieldValidationDic(Focus_RowName) = FieldValidationType.ReNum Then
                ' Digits only: "0" and "007" pass, while "-1", "1.5" and "" fail.
                If Not System.Text.RegularExpressions.Regex.Match(e.Value.ToString(), "^[0-9]\d*$").Success Then
                    mErrorTxt = ShowTxt.Txt_Not_Text_Format
                    e.Valid = False
                End If
            ElseIf mFieldValidationDic(Focus_RowName) = FieldValidationType.LengthNumber Then
                ' Same digit rule, with the single letter "B" also accepted.
                If Not System.Text.RegularExpressions.Regex.Match(e.Value.ToString(), "^[0-9]\d*$").Success AndAlso e.Value.ToString() <> "B" Then
                    mErrorTxt = ShowTxt.Txt_Not_Text_Format
                    e.Valid = False
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Shows the message stored by ValidatingEditor in an error box captioned Txt_Tip, closes the
    ''' editor and clears the message for the next check.
    ''' </summary>
    Private Sub vGridControl1_InvalidValueException(sender As System.Object, e As DevExpress.XtraEditors.Controls.InvalidValueExceptionEventArgs) Handles vGridControl1.InvalidValueException
        e.ExceptionMode = ExceptionMode.DisplayError
        e.WindowCaption = ShowTxt.Txt_Tip
        e.ErrorText = mErrorTxt
        vGridControl1.HideEditor()
        mErrorTxt = ""
    End Sub

    Private Sub PropertyFrm_Closing(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

    End Sub

    ''' <summary>
    ''' The custom-draw handlers are attached here instead of with Handles, so row colors apply once
    ''' the form has loaded.
    ''' </summary>
    Private Sub PropertyFrm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        AddHandler vGridControl1.CustomDrawRowHeaderCell, AddressOf VGridControl1_CustomDrawRowHeaderCell
        AddHandler vGridControl1.CustomDrawRowValueCell, AddressOf VGridControl1_CustomDrawRowValueCell
    End Sub

    ''' <summary>
    ''' Combo entry: the combo shows Name through ToString, and Id is the element id that
    ''' LoadProperty and the type lookups resolve.
    ''' </summary>
    Public Class CombItem
        Public Property Name As String = ""
        Public Property Id As Integer = 0

        Public Overrides Function ToString() As String
            Return String.Format("{0}", Name)
        End Function
    End Class

    ''' <summary>
    ''' Group of elements sharing one location-plus-level text (Cn), split into type buckets.
    ''' </summary>
    Public Class SelectelemCn
        Public Cn As String = ""
        Public seletElems As New List(Of Selectelem)
    End Class

    ''' <summary>
    ''' Elements of one type id within a group; typeId stays -1 until PropertyShow sets it.
    ''' </summary>
    Public Class Selectelem
        Public typeId As Integer = -1
        Public elemList As New List(Of Element)
    End Class

End Class
