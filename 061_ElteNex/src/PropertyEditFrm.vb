' Shows the custom properties of the element selected in Revit in a DevExpress vertical grid,
' records each edit, and hands the edits plus a chosen set of target elements to an ExternalEvent
' handler that applies them. InitLoad subscribes to the Revit Idling event and creates the
' external event, so later selection changes reload the form through IdlingYun. ShowCpt fills the
' system tree through InitCmbTreeList, then LoadProperty builds one grid row per parameter, and
' each editable row registers a ChangeValue in mChangeValeuList. ValidatingEditor and the output
' combo update those entries. Button1_Click collects the targets for the checked radio button,
' keeps only changed entries and raises the event. Closing removes the Idling handler.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports RaldaZa.Az3D.Base
Imports RaldaZa.AzBase3D
Imports DevExpress.XtraVerticalGrid.Rows
Imports AZCommInit
Imports PeltaTia
Imports AZPropertyOperation
Imports RaldaZa.AzRevitBase
''' <summary>
''' Non-modal editor form whose state is rebuilt each time the displayed element changes.
''' </summary>
Public Class PropertyEditFrm
    ''' <summary>
    ''' The same handler instance is passed to ExternalEvent.Create, so the properties set on it in
    ''' Button1_Click are what the handler sees when Revit runs it.
    ''' </summary>
    Private propertEvent As ExecuteEventPropertyEdit
    Private exEvent As ExternalEvent
    ''' <summary>
    ''' Refreshed from CommInit.BaseProperty on every reload, so it reflects the latest CommInit
    ''' initialisation.
    ''' </summary>
    Private PropertyModel As BaseProperty
    ''' <summary>
    ''' Element currently shown, set by LoadProperty; Button1_Click uses it as the reference for
    ''' system id, category and type.
    ''' </summary>
    Private mElem As Element
    Private mDoc As Document
    Private mUiDoc As UIDocument
    ''' <summary>
    ''' Set by InitCmbTreeList to one of the three specialty keys; it keeps its previous value when
    ''' the specialty matches none of them. It prefixes system ids and selects the system manager.
    ''' </summary>
    Private specId As String = ""
    ''' <summary>
    ''' One entry per registered row, keyed "Column_" plus the parameter name, plus unprefixed
    ''' SpecialtyType, SystemType and OutputType entries. Only ShowCpt clears it.
    ''' </summary>
    Private mChangeValeuList As New List(Of ChangeValue)
    Private mFieldValidationDic As Dictionary(Of String, String)
    ''' <summary>
    ''' Selection seen at the last reload; IdlingYun compares only its first id.
    ''' </summary>
    Private mElemIdList As New List(Of ElementId)
    ''' <summary>
    ''' Assigned by the caller before InitLoad, because InitCmbTreeList and the save path read the
    ''' manager that matches the specialty.
    ''' </summary>
    Public Property ElecSystemManager As BaseData.AzSystemManager
    Public Property PlumbingSystemManager As BaseData.AzSystemManager
    Public Property HvacSystemManager As BaseData.AzSystemManager
    ''' <summary>
    ''' Written by ValidatingEditor when it rejects a value, then read and cleared by the
    ''' InvalidValueException handler.
    ''' </summary>
    Private mErrorTxt As String = ""
    Private Sub PropertyEditFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Starts with the system picker's popup closed.
        ctlSysId.PopupContainerEdit1.ClosePopup()
    End Sub

    ''' <summary>
    ''' Entry point called by the owner; it must run before Button1_Click, because that handler uses
    ''' propertEvent and exEvent.
    ''' </summary>
    Public Sub InitLoad(ByVal uiDoc As UIDocument, ByVal elem As Element)
        mDoc = uiDoc.Document
        mUiDoc = uiDoc
        ' Removing before adding keeps a repeated InitLoad from subscribing IdlingYun twice;
        ' removing a delegate that was never added does nothing.
        RemoveHandler uiDoc.Application.Idling, AddressOf IdlingYun
        AddHandler uiDoc.Application.Idling, AddressOf IdlingYun
        propertEvent = New ExecuteEventPropertyEdit()
        exEvent = ExternalEvent.Create(propertEvent)
        ShowCpt(elem)
    End Sub

    ''' <summary>
    ''' Order matters: the list is cleared first because LoadProperty only appends to it, and the
    ''' tree is filled before LoadProperty selects a node in it.
    ''' </summary>
    Private Sub ShowCpt(ByVal elem As Element)
        mChangeValeuList.Clear()
        PropertyModel = CommInit.BaseProperty
        Dim sysId As String = CommInit.PropertyOperate.GetPropertyValue(elem, EnumPropertyInfoName.SysId)
        InitCmbTreeList(sysId, CommInit.PropertyOperate.GetPropertyValue(elem, EnumPropertyInfoName.SpecialtyType))
        LoadProperty(elem)
    End Sub

    ''' <summary>
    ''' Runs on every Revit idle cycle, so it exits early when there is no active document, nothing
    ''' is selected, or the first selected id matches the last one shown.
    ''' </summary>
    Private Sub IdlingYun(sender As Object, e As Autodesk.Revit.UI.Events.IdlingEventArgs)
        Dim app As UIApplication = sender
        If app.ActiveUIDocument Is Nothing Then Return
        mDoc = app.ActiveUIDocument.Document
        Dim elems As New List(Of ElementId)
        Try
            ' If reading the selection throws, elems stays empty and the method returns at the
            ' next check.
            elems = app.ActiveUIDocument.Selection.GetElementIds.ToList
        Catch ex As Exception

        End Try

        If elems.Count = 0 Then
            Return
        End If
        ' Only the first id is compared. For example, going from selection {101, 205} to {101,
        ' 300} does not reload, but going to {300, 101} does.
        If mElemIdList.Count > 0 AndAlso elems(0).IntegerValue = mElemIdList(0).IntegerValue Then
            Return
        End If
        ' If initialisation fails, the method returns before mElemIdList is updated, so the next
        ' idle cycle tries again.
        Dim res = CommInit.InitIncludeFuncAndProperty(app)
        If Not res Then
            Return
        End If
        PropertyModel = CommInit.BaseProperty
        mElemIdList = elems
        ' Only the first selected element is displayed and edited as the reference element.
        ShowCpt(mDoc.GetElement(elems(0)))
    End Sub

    ''' <summary>
    ''' Applies the recorded edits. The handler runs later, when Revit processes the raised event,
    ''' not inside this click.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        propertEvent.CurrentFrm = Me
        Dim elemList As New List(Of Element)
        ' Default when no radio button is checked: elemList stays empty and the current-element
        ' mode is sent.
        Dim changeType As SelectChangeType = SelectChangeType.当前构件
        If (rbtnDQGJ.Checked) Then
            changeType = SelectChangeType.当前构件
        ElseIf rbtnDQXT.Checked Then
            changeType = SelectChangeType.当前系统
            ' System mode needs the current element to have a system id; otherwise the click does
            ' nothing.
            Dim elemSysId = CommInit.PropertyOperate.GetPropertyValue(mElem, EnumPropertyInfoName.SysId)
            If String.IsNullOrEmpty(elemSysId) Then
                Return
            End If
            If Not String.IsNullOrEmpty(ctlSysId.EditValue) Then
                ' A picker choice overrides the stored id. For example, specId "管道" with picker
                ' value "12" gives "管道_12", which is then compared with each element's stored
                ' SysId.
                elemSysId = $"{specId}_{ctlSysId.EditValue}" '更改系统id的值
            End If
            Dim mate As New MateClassification(mDoc)
            Dim dics = mate.GetAllElement
            For Each values In dics.Values
                For Each elem In values
                    ' Only elements that carry at least one extensible-storage schema are checked
                    ' for a system id.
                    If elem.GetEntitySchemaGuids.Count > 0 Then
                        Dim value = CommInit.PropertyOperate.GetPropertyValue(elem, EnumPropertyInfoName.SysId)
                        If Not String.IsNullOrEmpty(value) AndAlso elemSysId = value Then
                            elemList.Add(elem)
                        End If
                    End If
                Next
            Next
        ElseIf rbtnKXFW.Checked Then
            changeType = SelectChangeType.框选范围
            ' The form is hidden so the user can pick in the view. PickObjects throws when the
            ' pick is cancelled; the catch leaves elemList empty, which leads to the message and
            ' the form shown again.
            Me.Hide()
            Dim filter As New BuiltInCategorySelectionFilter()
            ' Allowed categories come from the current element's category, widened by
            ' CategoryIdList to related fittings and accessories.
            filter.CategoryList = CategoryIdList(mElem.Category.Id.IntegerValue)
            Try
                Dim refes = mUiDoc.Selection.PickObjects(ObjectType.Element, filter, "选择有效的建筑构件进行批量修改")
                For Each refe In refes
                    elemList.Add(mDoc.GetElement(refe.ElementId))
                Next
            Catch ex As Exception

            End Try
            If elemList.Count = 0 Then
                MsgBox("区域内没有构件被选择", MsgBoxStyle.OkOnly, "提示")
                Me.Show()
                Return
            End If
        ElseIf rbtnZLX.Checked Then
            changeType = SelectChangeType.族类型
            Me.Hide()
            Dim filter As New FamilyTypeIdSelectionFilter()
            ' Only elements sharing the current element's type id can be picked.
            filter.ElemTypeId = mElem.GetTypeId()
            Try
                Dim refes = mUiDoc.Selection.PickObjects(ObjectType.Element, filter, "选择有效的建筑构件进行批量修改")
                For Each refe In refes
                    elemList.Add(mDoc.GetElement(refe.ElementId))
                Next
            Catch ex As Exception

            End Try
            If elemList.Count = 0 Then
                MsgBox("区域内没有构件被选择", MsgBoxStyle.OkOnly, "提示")
                Me.Show()
                Return
            End If
        ElseIf rbtnSYGJ.Checked Then
            changeType = SelectChangeType.所有构件
            Dim mate As New MateClassification(mDoc)
            Dim dics = mate.GetAllElement
            For Each values In dics.Values
                For Each elem In values
                    ' All mode takes every classified element that has extensible storage,
                    ' whatever its system.
                    If elem.GetEntitySchemaGuids.Count > 0 Then
                        elemList.Add(elem)
                    End If
                Next
            Next
        End If
        ' A system picked in the tree overrides the SysId entry and also rewrites the unprefixed
        ' SpecialtyType and SystemType entries from the chosen system's data.
        Dim item = mChangeValeuList.FirstOrDefault(Function(x) x.Name = "Column_" & EnumPropertyInfoName.SysId.ToString)
        If item IsNot Nothing AndAlso Not String.IsNullOrEmpty(ctlSysId.EditValue) Then
            item.Value = ctlSysId.EditValue
            item.IsChange = True
            Dim sysManage As BaseData.AzSystemBase
            ' The manager is chosen by specId, which InitCmbTreeList set for the displayed
            ' element.
            Select Case specId
                Case "电气"
                    sysManage = ElecSystemManager.GetDataByID(ctlSysId.EditValue)
                Case "管道"
                    sysManage = PlumbingSystemManager.GetDataByID(ctlSysId.EditValue)
                Case "通风"
                    sysManage = HvacSystemManager.GetDataByID(ctlSysId.EditValue)
                Case Else

            End Select
            Dim item1 = mChangeValeuList.FirstOrDefault(Function(x) x.Name = EnumPropertyInfoName.SpecialtyType.ToString)
            If item1 IsNot Nothing Then
                item1.Value = sysManage.SpecialityType.ToString
                item1.IsChange = True
            End If
            Dim item2 = mChangeValeuList.FirstOrDefault(Function(x) x.Name = EnumPropertyInfoName.SystemType.ToString)
            If item2 IsNot Nothing Then
                item2.Value = sysManage.SystemType.ToString
                item2.IsChange = True
            End If
        End If
        ' Only entries flagged by an edit whose value differs from the value they were created
        ' with are sent. Flagging alone is not enough: editing "10" back to "10" sends nothing.
        Dim temlist = New List(Of ChangeValue)
        For Each itmChangeValue As ChangeValue In mChangeValeuList
            If Not itmChangeValue.OlValue.Equals(itmChangeValue.Value) AndAlso itmChangeValue.IsChange Then
                temlist.Add(itmChangeValue)
            End If
        Next
        If temlist.Count = 0 Then
            MsgBox("没有修改任何值", MsgBoxStyle.OkOnly, "提示")
            ' Show is needed because the pick modes hid the form before reaching this point.
            Me.Show()
            Return
        End If
        ' All inputs are stored on the shared handler before Raise, since the handler reads them
        ' when Revit calls it.
        propertEvent.ElemList = elemList
        propertEvent.seleChType = changeType
        propertEvent.ChangeValeuList = temlist
        propertEvent.CurrElem = mElem
        ' The checkbox state is passed through as IsAfterUsing.
        propertEvent.IsAfterUsing = chkYYZH.Checked
        exEvent.Raise()
    End Sub
    '构件分类
    Private Function CategoryIdList(ByVal categId As Integer) As List(Of BuiltInCategory)
        ' Maps the reference element's category to the categories a box selection may include. For
        ' example, OST_DuctCurves gives duct curves, duct fittings and duct accessories. Any
        ' unlisted category allows only itself.
        Dim list = New List(Of BuiltInCategory)()
        Select Case categId

            Case BuiltInCategory.OST_Conduit
                list.Add(BuiltInCategory.OST_Conduit)
                list.Add(BuiltInCategory.OST_ConduitFitting)
                list.Add(BuiltInCategory.OST_PipeAccessory)

                Return list

            Case BuiltInCategory.OST_PipeCurves
                list.Add(BuiltInCategory.OST_PipeCurves)
                list.Add(BuiltInCategory.OST_PipeFitting)
                list.Add(BuiltInCategory.OST_PipeAccessory)

                Return list

            Case BuiltInCategory.OST_DuctCurves
                list.Add(BuiltInCategory.OST_DuctCurves)
                list.Add(BuiltInCategory.OST_DuctFitting)
                list.Add(BuiltInCategory.OST_DuctAccessory)

                Return list

            Case BuiltInCategory.OST_CableTray
                list.Add(BuiltInCategory.OST_CableTray)
                list.Add(BuiltInCategory.OST_CableTrayFitting)

                Return list

            Case Else
                list.Add(CType(categId, BuiltInCategory))
        End Select
        Return list

    End Function

    ''' <summary>
    ''' Rebuilds the grid for one element. Rows whose entry is already in mChangeValeuList are
    ''' skipped, so the list must be cleared beforehand, as ShowCpt does.
    ''' </summary>
    Private Sub LoadProperty(elem As Element)

        vGridControl1.Rows.Clear()
        mElem = elem
        mFieldValidationDic = New Dictionary(Of String, String)()
        ' A null element gets a single placeholder row, and mElem becomes Nothing.
        If elem Is Nothing Then
            Dim row As New EditorRow()
            row.Properties.Caption = "构件属性"
            row.Properties.Value = "构件为空"
            vGridControl1.Rows.Add(row)
            Return
        End If

        '判断是否存在构件类型

        Dim cateProperty As String = CommInit.PropertyOperate.GetPropertyValue(elem, EnumPropertyInfoName.MarkParameter)
        Dim paramType As New ParamType()

        ' The dictionary maps parameter names to display strings, and paramType supplies the
        ' parameter definitions that drive the row loop.
        Dim propValueDic = PropertyModel.GetPropertyValueDictionary(elem, paramType)
        Dim row1 As EditorRow
        ' A placeholder row is shown if paramType is Nothing after the call.
        If paramType Is Nothing Then
            Dim row As New EditorRow()
            row.Properties.Caption = "构件属性"
            row.Properties.Value = "构件为空"
            vGridControl1.Rows.Add(row)
            Return
        End If

        Dim propName = CommInit.PropertyOperate.GetPropertyValue(elem, EnumPropertyInfoName.SysId)
        ' An empty id or the value "无" selects node 0 in the tree instead of a named node.
        If Not String.IsNullOrEmpty(propName) AndAlso propName <> "无" Then
            ctlSysId.SetTreeSelectNode(propName)
        Else
            ctlSysId.SetTreeSelectNode(0)
        End If

        '参数内容
        Dim categoryName As String = ""
        ' The category name decides below which dimension rows are hidden.
        If propValueDic.ContainsKey(EnumPropertyInfoName.ParameterDataTypeName.ToString()) Then
            categoryName = propValueDic(EnumPropertyInfoName.ParameterDataTypeName.ToString())
        End If


        Dim pipeFlag As Boolean = True
        Dim ductFlag As Boolean = True
        Dim catagoryCahngeVal As String = ""
        For Each param As ParamProperty In paramType.ParamPropertyList

            catagoryCahngeVal = "Column_" & param.Name
            ' Skips parameters that already have an entry, so a name appearing twice produces only
            ' one row and one entry.
            Dim item1 = mChangeValeuList.Any(Function(x) x.Name.Trim().Equals(catagoryCahngeVal))
            If item1 Then
                Continue For
            End If
            ' SpecialtyType and OutputType get custom rows or controls from SpecialHandlingFun and
            ' no ordinary row.
            If SpecialHandlingFun(param, propValueDic, paramType.ParamPropertyList) Then
                Continue For
            End If
            ' A non-empty ListStr means a comma-separated choice list and a combo row; otherwise a
            ' text row is built. Each param name is read directly as a key of propValueDic.
            Dim selList = param.ListStr
            If Not String.IsNullOrEmpty(selList) Then
                row1 = NewEditorRowCmbBox(param, propValueDic(param.Name).ToString())
            Else
                row1 = NewEditorRowText(param, propValueDic(param.Name).ToString())
                If Not String.IsNullOrEmpty(categoryName) Then
                    ' Pipe categories hide the DN row; any other non-empty category hides the duct
                    ' width and height rows. The rows still exist and keep their entries.
                    If (categoryName = ConstantUtil._PIPE_CURVES OrElse categoryName = ConstantUtil._PIPE_PIPEFITTINGS) Then
                        If param.Name = EnumPropertyInfoName.DN.ToString() Then
                            row1.Visible = False

                        End If
                    Else
                        If param.Name = ConstantUtil._DUCT_WIDTH OrElse param.Name = ConstantUtil._DUCT_HEIGHT Then
                            row1.Visible = False
                        End If
                    End If
                End If

            End If
        Next


        ' A read-only level row that is not registered in mChangeValeuList, so it never becomes an
        ' edit. The value is the level number followed by "_", for example "3_".
        NewEditorRowText(EnumPropertyInfoName.PlaneLevelNumber.ToString(), EnumPropertyInfoName.PlaneLevelNumber.ToString(), PropertyModel.GetElementLevelNumber(elem) & "_", False)

        ' Curve-based elements show Offset and StartOffeset, point-based elements show
        ' LocationPointOffset, and other elements show no installation row. All of these rows are
        ' read-only and unregistered.
        If TypeOf elem.Location Is LocationCurve Then

            Dim scale = PropertyModel.GetInstallationParameter(elem, InstallationParameterType.Offset)
            NewEditorRowText("Offset", "Offset", scale, False)
            scale = 0.0
            scale = PropertyModel.GetInstallationParameter(elem, InstallationParameterType.StartOffeset)
            NewEditorRowText("StartOffeset", "StartOffeset", scale, False)
        ElseIf TypeOf elem.Location Is LocationPoint Then
            Dim scale = PropertyModel.GetInstallationParameter(elem, InstallationParameterType.LocationPointOffeset)
            NewEditorRowText("LocationPointOffset", "LocationPointOffset", scale, False)
        End If

        vGridControl1.OptionsView.FixRowHeaderPanelWidth = True

    End Sub

    ''' <summary>
    ''' Maps the specialty name, given either as a Chinese key or as one of the ModelingTypeEnum
    ''' names, to a specialty key and loads that manager's systems into the tree. An unmatched name
    ''' leaves both the tree and specId unchanged.
    ''' </summary>
    Private Sub InitCmbTreeList(sysId As String, specaName As String)
        Dim preSysId As String = ""
        Dim specState As String = ""
        Select Case specaName
            Case "电气", ModelingTypeEnum.Electrical1.ToString, ModelingTypeEnum.ElectricalHLD.ToString
                specId = "电气"
                ctlSysId.TreeListRefreshDataSource(ElecSystemManager.GetAllDatas())
            Case "管道", ModelingTypeEnum.PlumbingAndFire.ToString, ModelingTypeEnum.PlumbingAndFireHLD.ToString
                specId = "管道"
                ctlSysId.TreeListRefreshDataSource(PlumbingSystemManager.GetAllDatas())
            Case "通风", ModelingTypeEnum.VentilationAndAir.ToString, ModelingTypeEnum.VentilationAndAirHLD.ToString
                specId = "通风"
                ctlSysId.TreeListRefreshDataSource(HvacSystemManager.GetAllDatas())
            Case Else

        End Select
        ctlSysId.TreeNodeExpandAll()
    End Sub
    ''' <summary>
    ''' Returns True when the parameter was handled here, which tells LoadProperty to skip its
    ''' ordinary row.
    ''' </summary>
    Private Function SpecialHandlingFun(param As ParamProperty, propValueDic As Dictionary(Of String, String), paramList As List(Of ParamProperty)) As Boolean

        Dim flag = True
        '特殊处理所属系统参数和系统类型

        Select Case param.Name
            Case EnumPropertyInfoName.SpecialtyType.ToString()

                ' Both keys are indexed directly, so propValueDic must contain SysId and
                ' SpecialtyType whenever a SpecialtyType parameter is present.
                Dim sysIdValue As String = propValueDic(EnumPropertyInfoName.SysId.ToString())
                Dim spa As String = propValueDic(EnumPropertyInfoName.SpecialtyType.ToString())
                Dim specE As String = ""
                Dim sysTypeName As String = ""
                Dim sysName As String = ""
                If Not String.IsNullOrEmpty(sysIdValue) Then
                    Dim sysmanage As BaseData.AzSystemBase
                    ' The manager is chosen by the stored specialty value of the element, not by
                    ' specId.
                    Select Case spa
                        Case "电气"
                            sysmanage = ElecSystemManager.GetDataByID(sysIdValue)
                        Case "管道"
                            sysmanage = PlumbingSystemManager.GetDataByID(sysIdValue)
                        Case "通风"
                            sysmanage = HvacSystemManager.GetDataByID(sysIdValue)
                        Case Else

                    End Select
                    If sysmanage IsNot Nothing Then
                        ' Enum.GetName turns the system's specialty and system type into enum
                        ' member names for display.
                        specE = System.Enum.GetName(GetType(AzSpecialityType), sysmanage.SpecialityType)
                        sysTypeName = System.Enum.GetName(GetType(AzSystemType), sysmanage.SystemType)
                        sysName = sysmanage.Name
                    End If
                End If

                ' If no system was resolved, the stored specialty value is shown as it is.
                If String.IsNullOrEmpty(specE) Then
                    specE = propValueDic(param.Name)
                End If

                ' Both rows are read-only; these values change only through the system picker in
                ' Button1_Click.
                NewEditorRowText(param.OldName, param.OldName, specE, False)
                NewEditorRowText("系统类型", "系统类型", sysTypeName, False)
                ' The entries are keyed without the "Column_" prefix, which is how Button1_Click
                ' finds them when a system is picked. The SystemType entry also reads the "系统类型"
                ' key directly from propValueDic.
                Dim seltext As New ChangeValue(EnumPropertyInfoName.SpecialtyType.ToString(), specE, specE)
                mChangeValeuList.Add(seltext)
                Dim systext As New ChangeValue(EnumPropertyInfoName.SystemType.ToString(), propValueDic("系统类型"), sysTypeName)
                mChangeValeuList.Add(systext)
                Dim nametext As New ChangeValue("Column_系统类型", sysName, "")
                mChangeValeuList.Add(nametext)
                Dim row = NewEditorRowText("系统名称", "系统名称", sysName, False)
                ' The system-name row is given the same name as its entry, so a row lookup by name
                ' finds that entry.
                row.Name = "Column_系统类型"
            Case EnumPropertyInfoName.OutputType.ToString()
                ' OutputType is edited in the separate cmbOutput combo rather than in the grid.
                ' Its entry is created once and later kept in sync by
                ' cmbOutput_SelectedIndexChanged.
                cmbOutput.Text = propValueDic(param.Name)
                Dim sys = mChangeValeuList.FirstOrDefault(Function(x) x.Name = EnumPropertyInfoName.OutputType.ToString())
                If sys Is Nothing Then
                    sys = New ChangeValue(EnumPropertyInfoName.OutputType.ToString(), cmbOutput.Text, "")
                    mChangeValeuList.Add(sys)
                End If
            Case Else
                flag = False
        End Select
        Return flag
    End Function

    ''' <summary>
    ''' Builds display rows that are not registered in mChangeValeuList, so edits to them never
    ''' reach the handler.
    ''' </summary>
    Private Function NewEditorRowText(tag As String, caption As String, val As String, Optional isEnabled As Boolean = True, Optional isVisible As Boolean = True) As EditorRow
        Dim row As New EditorRow()
        row.Tag = tag
        row.Properties.Caption = caption
        row.Properties.Value = val
        row.Enabled = isEnabled
        row.Visible = isVisible
        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False
        Dim item As New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        row.Properties.RowEdit = item
        vGridControl1.Rows.Add(row)
        Return row
    End Function

    ''' <summary>
    ''' Builds and registers an editable text row. It is enabled when SysIsEnabled returns "True",
    ''' visible only when IsUnVisible equals "是", and its NumTag decides numeric validation.
    ''' </summary>
    Private Function NewEditorRowText(ByVal param As ParamProperty, ByVal val As String) As EditorRow
        Dim row As New EditorRow()
        row.Tag = param.Name
        row.Properties.Caption = param.Name
        row.Properties.Value = val
        row.Enabled = (PropertySystemDefault.SysIsEnabled(param.Name, param.IsEdit) = True.ToString)
        row.Visible = param.IsUnVisible = "是"
        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False
        Dim item As New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        row.Properties.RowEdit = item
        row.Name = "Column_" & param.Name
        Dim cha As New ChangeValue(row.Name, val, "", param.NumTag)
        mChangeValeuList.Add(cha)
        vGridControl1.Rows.Add(row)
        Return row
    End Function

    ''' <summary>
    ''' Builds a choice row from the comma-separated ListStr; the row's enabled state is not changed
    ''' here.
    ''' </summary>
    Private Function NewEditorRowCmbBox(param As ParamProperty, val As String) As EditorRow
        Dim row As New EditorRow()
        row.Tag = param.Name
        row.Properties.Caption = param.Name
        row.Properties.Value = val
        row.Visible = (param.IsUnVisible = "是")
        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False
        Dim item As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        item.Items.AddRange(param.ListStr.Split(","c))
        row.Properties.RowEdit = item
        ' When EditType is "True", typing is hidden so only list items can be chosen, and a
        ' current value that is not in the list is displayed as the first item. For example, list
        ' "A,B" with value "C" shows "A".
        If param.EditType = (True).ToString Then
            ' RepositoryItemComboBox derives from RepositoryItemButtonEdit, so the cast only
            ' exposes TextEditStyle on the same item.
            Dim cmbVal = CType(item, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit)
            cmbVal.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            If Not String.IsNullOrEmpty(param.ListStr) Then
                Dim lisArray = param.ListStr.Split(","c)
                If lisArray.Count > 0 AndAlso Not lisArray.Contains(val) Then
                    row.Properties.Value = lisArray(0)
                End If
            End If
        End If

        row.Name = "Column_" & param.Name
        Dim cha As New ChangeValue(row.Name, val, "", param.NumTag)
        mChangeValeuList.Add(cha)
        vGridControl1.Rows.Add(row)
        Return row
    End Function

    ''' <summary>
    ''' Like the other overload, but the options come from listStr, and typing is hidden whenever
    ''' the row is enabled.
    ''' </summary>
    Private Function NewEditorRowCmbBox(param As ParamProperty, val As String, listStr As List(Of String)) As EditorRow
        Dim row As New EditorRow()
        row.Tag = param.Name
        row.Properties.Caption = param.Name
        row.Properties.Value = val
        row.Enabled = (PropertySystemDefault.SysIsEnabled(param.Name, param.IsEdit) = True.ToString)
        row.Visible = (param.IsUnVisible = "是")
        row.OptionsRow.AllowSize = False
        row.OptionsRow.AllowMove = False
        Dim item As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        item.Items.AddRange(listStr)
        row.Properties.RowEdit = item
        If row.Enabled Then
            Dim cmbVal = CType(item, DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit)
            cmbVal.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        End If
        row.Name = "Column_" & param.Name
        Dim cha As New ChangeValue(row.Name, val, "", param.NumTag)
        mChangeValeuList.Add(cha)
        vGridControl1.Rows.Add(row)
        Return row
    End Function

    ''' <summary>
    ''' Records a grid edit in the entry whose name matches the focused row; an edit with no
    ''' matching entry is accepted but not recorded.
    ''' </summary>
    Private Sub vGridControl1_ValidatingEditor(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs) Handles vGridControl1.ValidatingEditor

        Dim rowName As String = vGridControl1.FocusedRow.Name
        Dim obj = mChangeValeuList.FirstOrDefault(Function(x) x.Name.Equals(rowName))
        If obj IsNot Nothing Then
            ' Rows named with "Column" reject empty values and, when NumTag is "True", non-numeric
            ' values. Rejection sets e.Valid False, which raises InvalidValueException with
            ' mErrorTxt as its text.
            If rowName.Contains("Column") Then
                ' The message prefix comes from CommonClass.ToExtractIntStr applied to the row
                ' name.
                Dim itmname As String = $"{CommonClass.ToExtractIntStr(rowName)}"
                ' The emptiness check reads the incoming e.Value.
                Dim colValue As String = Convert.ToString(e.Value)
                If String.IsNullOrEmpty(colValue) Then
                    mErrorTxt = itmname & "属性值不能为空"
                    e.Valid = False
                ElseIf obj.NumTag = True.ToString AndAlso Not IsNumeric(e.Value) Then
                    mErrorTxt = "数据类型不是数字类型"
                    e.Valid = False
                Else
                    ' Only accepted values mark the entry changed; rejected input never reaches
                    ' mChangeValeuList.
                    obj.IsChange = True
                    obj.Value = e.Value
                End If
            Else
                ' Numeric checking applies to entries whose NumTag is "True".
                If obj.NumTag = True.ToString Then
                    If Not IsNumeric(e.Value) Then
                        mErrorTxt = "数据类型不是数字类型"
                        e.Valid = False
                    Else
                        obj.IsChange = True
                        obj.Value = e.Value
                    End If
                Else
                    obj.IsChange = True
                    obj.Value = e.Value
                End If
            End If
        End If


    End Sub

    Private Sub vGridControl1_InvalidValueException(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.InvalidValueExceptionEventArgs) Handles vGridControl1.InvalidValueException
        ' Shows the text saved by ValidatingEditor, closes the editor so the rejected input is
        ' dropped, and clears the text for the next failure.
        e.ExceptionMode = DevExpress.XtraEditors.Controls.ExceptionMode.DisplayError
        e.WindowCaption = "提示"
        e.ErrorText = mErrorTxt
        vGridControl1.HideEditor()
        mErrorTxt = ""
    End Sub

    ''' <summary>
    ''' The update does nothing unless SpecialHandlingFun created the OutputType entry for the
    ''' element shown.
    ''' </summary>
    Private Sub cmbOutput_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbOutput.SelectedIndexChanged
        Dim cmb As System.Windows.Forms.ComboBox = CType(sender, System.Windows.Forms.ComboBox)
        If cmb IsNot Nothing Then
            Dim item = mChangeValeuList.FirstOrDefault(Function(x) x.Name = EnumPropertyInfoName.OutputType.ToString())
            If item IsNot Nothing Then
                item.Value = cmb.Text
                item.IsChange = True
            End If
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Closing raises the Closing event, which detaches the Idling handler.
        Close()
    End Sub

    Private Sub PropertyEditFrm_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Without this, IdlingYun would keep running on every idle cycle after the form closes.
        If mUiDoc IsNot Nothing Then RemoveHandler mUiDoc.Application.Idling, AddressOf IdlingYun
    End Sub


End Class
