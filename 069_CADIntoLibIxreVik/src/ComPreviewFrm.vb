' Shows converted CAD elements in a DevExpress grid so the user can check and edit them before
' they become Revit walls or doors and windows. The caller must call Init with the conversion kind
' and the row list before showing the form. Load then builds the grid columns from the Description
' attributes of PreviewTypeDataClass, loads the matching Revit types into typeDic and binds the
' rows. Family-type choices for door and window rows are rebuilt whenever the focused row or its
' category changes. The Back and Change buttons set DialogResult to Cancel or OK, and the caller
' reads the edited rows.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraGrid.Columns
Imports System.ComponentModel
Imports System.Reflection

Public Class ComPreviewFrm
    ''' <summary>
    ''' Set by Init; it decides the form title, which columns appear and which Revit types are
    ''' loaded.
    ''' </summary>
    Private type As PreviewChangeType

    Private PreviewTypeDatas As New List(Of PreviewTypeDataClass)
    ''' <summary>
    ''' Maps each type name to its Revit element; the names become the family-type combo items.
    ''' </summary>
    Private typeDic As New Dictionary(Of String, Element)
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    ''' <summary>
    ''' Keeps the caller's list object itself, so edits made in the grid land on the caller's rows;
    ''' the form needs this call before Load.
    ''' </summary>
    Public Sub Init(ByVal type As PreviewChangeType, ByVal PreviewTypeDatas As List(Of PreviewTypeDataClass))
        Me.type = type
        Me.PreviewTypeDatas = PreviewTypeDatas
    End Sub
    Private Sub ComPreviewFrm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If type = PreviewChangeType.DoorOrWinDow Then
            Me.Text = "门窗转化预览"
        ElseIf type = PreviewChangeType.wallChange Then
            Me.Text = "墙转化预览"
        End If
        ' Drops the designer-made columns so only the generated ones remain.
        GridView1.Columns.Clear()
        Dim columnsDic As Dictionary(Of DescriptionAttribute, PropertyInfo) = Nothing
        columnsDic = GetProperties(GetType(PreviewTypeDataClass))
        typeDic = New Dictionary(Of String, Element)
        Select Case type
            Case PreviewChangeType.wallChange
                typeDic = RevitCPUClass.GetWallType()
            Case PreviewChangeType.DoorOrWinDow
                ' Both calls fill the same dictionary, so door and window types share typeDic.
                RevitCPUClass.GetMCDTypeData(typeDic, BuiltInCategory.OST_Doors)
                RevitCPUClass.GetMCDTypeData(typeDic, BuiltInCategory.OST_Windows)
        End Select
        ' One row can hold several CAD elements, so the label counts CadElems rather than rows:
        ' rows holding 3 and 2 elements give 5.
        Dim allCount As Integer = 0
        For Each data As PreviewTypeDataClass In PreviewTypeDatas
            allCount = allCount + data.CadElems.Count
        Next
        Label1.Text = "成功识别构件" & allCount.ToString & "个"
        ' VisibleIndex comes from the loop position, so a column skipped with Continue For leaves
        ' a gap but keeps the order of the others.
        For to1 As Integer = 0 To columnsDic.Count - 1
            Dim att = columnsDic.ElementAt(to1)
            Dim gridC As New GridColumn
            gridC.Caption = att.Key.Description
            gridC.FieldName = att.Value.Name
            ' One property serves both modes: for walls it picks building or structural wall, and
            ' for doors and windows it is relabelled as the category. With the text editor
            ' disabled, only listed values can be picked.
            If att.Key.Description = "墙类型" Then
                RepositoryItemComboBox1.Items.Clear()
                RepositoryItemComboBox1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
                If type = PreviewChangeType.wallChange Then
                    RepositoryItemComboBox1.Items.Add("建筑墙")
                    RepositoryItemComboBox1.Items.Add("结构墙")
                Else
                    gridC.Caption = "类别"
                    RepositoryItemComboBox1.Items.Add("门")
                    RepositoryItemComboBox1.Items.Add("窗")
                End If
                gridC.ColumnEdit = RepositoryItemComboBox1
            ElseIf att.Key.Description = "族类型" Then
                RepositoryItemComboBox2.Items.Clear()
                RepositoryItemComboBox2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
                ' Only walls fill this list here; for doors and windows it stays empty until
                ' FocusedRowChanged filters typeDic by the row's category.
                If type = PreviewChangeType.wallChange Then
                    For Each itm As String In typeDic.Keys
                        RepositoryItemComboBox2.Items.Add(itm)
                    Next
                End If
                gridC.ColumnEdit = RepositoryItemComboBox2
            ElseIf att.Key.Description = "墙厚（mm）" Then
                ' Wall thickness is shown only in wall mode, and it is read-only.
                If type <> PreviewChangeType.wallChange Then Continue For
                gridC.OptionsColumn.AllowEdit = False
                gridC.ColumnEdit = RepositoryItemTextEdit1
            ElseIf att.Key.Description = "名称" Then
                ' The name column appears only in door and window mode, and it is read-only.
                If type <> PreviewChangeType.DoorOrWinDow Then Continue For
                gridC.OptionsColumn.AllowEdit = False
                gridC.ColumnEdit = RepositoryItemTextEdit1
            ElseIf att.Key.Description = "顶部偏移" AndAlso type = PreviewChangeType.DoorOrWinDow Then
                gridC.Caption = "门窗洞底高（mm）"
            Else
                gridC.ColumnEdit = RepositoryItemTextEdit1
            End If
            gridC.Visible = True
            gridC.VisibleIndex = to1
            GridView1.Columns.Add(gridC)
        Next
        GridControl1.DataSource = PreviewTypeDatas
        GridView1.RefreshData()
    End Sub
    ''' <summary>
    ''' Keys each public instance property by its Description attribute, so every public property
    ''' needs one. A property without it gives a Nothing key, and Add would throw.
    ''' </summary>
    Public Function GetProperties(ByVal type As Type) As Dictionary(Of DescriptionAttribute, PropertyInfo)
        Dim properties = New Dictionary(Of DescriptionAttribute, PropertyInfo)
        Dim props = type.GetProperties(BindingFlags.Instance Or BindingFlags.Public)

        For Each prop In props
            Dim propertyDescriptorCollection = TypeDescriptor.GetProperties(type)
            Dim propertyDescriptor = propertyDescriptorCollection(prop.Name)

            Dim description = If(propertyDescriptor Is Nothing, Nothing, TryCast(propertyDescriptor.Attributes(GetType(DescriptionAttribute)), DescriptionAttribute))
            properties.Add(description, prop)
        Next

        Return properties
    End Function

    Private Sub btn_AllSelect_Click(sender As System.Object, e As System.EventArgs) Handles btn_AllSelect.Click
        GridView1.SelectAll()
    End Sub

    Private Sub btn_NoAllSelect_Click(sender As System.Object, e As System.EventArgs) Handles btn_NoAllSelect.Click
        ' Unselects each visible row handle in turn.
        For to1 As Integer = 0 To GridView1.RowCount - 1
            GridView1.UnselectRow(to1)
        Next
    End Sub

    Private Sub btn_BatchModifide_Click(sender As System.Object, e As System.EventArgs) Handles btn_BatchModifide.Click
        Dim rowIndexs = GridView1.GetSelectedRows
        ' Batch editing applies only to selected rows.
        If rowIndexs Is Nothing OrElse rowIndexs.Length = 0 Then Exit Sub
        Dim BatchModifideFrm As New BatchModifideFrm
        If Not PublicMethod.IsFromOpen(BatchModifideFrm) Then
            ' The dialog's owner is the process's main window.
            Dim mainHwnd As IntPtr = Process.GetCurrentProcess.MainWindowHandle
            BatchModifideFrm.Init(type)
            If BatchModifideFrm.ShowDialog(Control.FromHandle(mainHwnd)) = DialogResult.OK Then
                For Each rowIndex As Integer In rowIndexs
                    Dim data As PreviewTypeDataClass = GridView1.GetRow(rowIndex)
                    ' "不修改" means leave this field as it is; any other choice overwrites every
                    ' selected row.
                    If BatchModifideFrm.ComboBoxEdit1.Text <> "不修改" Then data.ChangeType = BatchModifideFrm.ComboBoxEdit1.Text
                    If BatchModifideFrm.ComboBoxEdit2.Text <> "不修改" Then data.ElmenType = BatchModifideFrm.ComboBoxEdit2.Text
                Next
            End If
            BatchModifideFrm.Dispose()
        Else
            BatchModifideFrm.Activate()
            BatchModifideFrm.WindowState = FormWindowState.Normal
        End If
        ' Redraws the grid so the batch changes show.
        GridView1.RefreshData()
    End Sub

    Private Sub btn_Back_Click(sender As System.Object, e As System.EventArgs) Handles btn_Back.Click
        ' Setting DialogResult closes the modal form; the caller treats Cancel as going back.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btn_Change_Click(sender As System.Object, e As System.EventArgs) Handles btn_Change.Click
        ' OK tells the caller to convert using the edited rows.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub RepositoryItemTextEdit1_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles RepositoryItemTextEdit1.KeyPress
        ' Every column that uses this editor filters its keystrokes through InputTextlimited in
        ' TextInt mode.
        RebarChange.InputTextDecideClass.InputTextlimited(e, RebarChange.InputTextDecideClass.InputType.TextInt)
    End Sub

    ''' <summary>
    ''' RepositoryItemComboBox2 is shared by all rows, so its list is rebuilt for the focused row.
    ''' Door rows get only door types and window rows only window types; any other category, such as
    ''' a wall, keeps the current list.
    ''' </summary>
    Private Sub GridView1_FocusedRowChanged(sender As System.Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView1.FocusedRowChanged
        Dim data As PreviewTypeDataClass = GridView1.GetRow(GridView1.FocusedRowHandle)
        If data.ChangeType = "门" Then
            RepositoryItemComboBox2.Items.Clear()
            For Each typeName As String In typeDic.Keys
                Dim onetype As Element = typeDic(typeName)
                If onetype.Category.Id.IntegerValue = BuiltInCategory.OST_Doors Then
                    RepositoryItemComboBox2.Items.Add(typeName)
                End If
            Next
        ElseIf data.ChangeType = "窗" Then
            RepositoryItemComboBox2.Items.Clear()
            For Each typeName As String In typeDic.Keys
                Dim onetype As Element = typeDic(typeName)
                If onetype.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
                    RepositoryItemComboBox2.Items.Add(typeName)
                End If
            Next
        End If
    End Sub

    Private Sub GridView1_CellValueChanged(sender As System.Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView1.CellValueChanged
        ' If the category of the focused row changes, for example from 门 to 窗, the family-type
        ' list is refiltered right away. Nothing is passed because the handler does not read its
        ' event arguments.
        If e.RowHandle = GridView1.FocusedRowHandle Then GridView1_FocusedRowChanged(sender, Nothing)
    End Sub

End Class
