' Loads Revit element types from several category groups into lists of NameClass rows and shows
' them in one shared grid (PlotTable/GvwColAndWall), whose data source switches with the selected
' tab, so the user can edit each type's annotation name. A name can be edited directly in the
' grid, taken from a chosen parameter through the ParaSelect dialog, or changed in bulk through
' the BeforeModify/AfterModify fields. Each edit path builds a dictionary of element to new name,
' stores it with doc on m_Handler and calls m_ExEvent.Raise, so the model change runs in Revit's
' external-event context rather than inside the form's event code. The table pub_cpt_class_select
' holds a chosen parameter per type name and a simplify-beam flag; the flag sets the checkbox on
' load and is written back on OK. The caller must set doc before the form loads, and uidoc before
' any double-click.
Option Explicit On
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraTreeList.Nodes
Imports Autodesk.Revit.UI

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports RevitLibIxreVik
Imports SqlDbOperating
Imports NewUserControlProjectLorleRel

Public Class PlotSettingFrm
    ''' <summary>
    ''' Every query in the form reads this, so it must be assigned before Load runs.
    ''' </summary>
    Public doc As Document
    Public uidoc As UIDocument
    ''' <summary>
    ''' Set when the parameter button is pressed; the single-row branch of ModifyNotes writes its
    ''' grid cell through this index.
    ''' </summary>
    Public selectRow As Integer
    Public m_Handler As New ModifyZsName
    ''' <summary>
    ''' The event is created once per form instance and wraps m_Handler. Raise only asks Revit to
    ''' run the handler later, so the handler fields set just before each Raise are what it
    ''' receives.
    ''' </summary>
    Public m_ExEvent As ExternalEvent = ExternalEvent.Create(m_Handler)
    ''' <summary>
    ''' The grid data source for the column tab. The grid edits these NameClass objects in place, so
    ''' the lists always hold the current names.
    ''' </summary>
    Public listofNameClass As New List(Of NameClass)
    Public listofNameClass1 As New List(Of NameClass)
    Public listOfBanNameClass As New List(Of BanNameClass)
    Public listofArctiNameClass As New List(Of NameClass)
    Public listofFounClass As New List(Of NameClass)
    ''' <summary>
    ''' The StyleNames of the selected rows, joined with commas by the MouseUp handler. MutiModify
    ''' reads it, and ApplyOk clears it.
    ''' </summary>
    Public multipleModify As String
    Private Sub PlotSettingFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The category strings passed to GetElementType select which element types fill each
        ' group: columns, walls and slabs here, then the architectural and foundation groups
        ' further down.
        DevOperatingClass.SetGridViewAppearance(GvwColAndWall)
        Dim columnList As List(Of Element) = New List(Of Element)
        columnList.AddRange(GetRevitElementClass.GetElementType(doc, "框架柱"))
        columnList.AddRange(GetRevitElementClass.GetElementType(doc, "墙柱"))
        Dim wallList As List(Of Element) = New List(Of Element)
        wallList.AddRange(GetRevitElementClass.GetElementType(doc, "砼内墙"))
        wallList.AddRange(GetRevitElementClass.GetElementType(doc, "砼外墙"))
        Dim banList As List(Of Element) = GetRevitElementClass.GetElementType(doc, "现浇板")
        Dim filledList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FillPatternElement)).ToElements()
        Dim banFillList As New List(Of String)
        ' Only fill patterns whose target is Drafting are kept. The fixed entry is appended after
        ' Sort so it stays at the end of the list.
        For Each myFill As FillPatternElement In filledList
            If myFill.GetFillPattern.Target <> FillPatternTarget.Drafting Then
            Else
                Dim ss As String = myFill.Name
                banFillList.Add(ss)
            End If
        Next
        banFillList.Sort()
        banFillList.Add("无")

        Dim archiTecList As New List(Of Element)
        Dim listArchitect As New List(Of String) From {"门", "窗", "洞"}
        GetElement(listArchitect, archiTecList, doc)
        Dim foundationList As New List(Of Element)
        Dim listFoundation As New List(Of String) From {"柱墩", "独立基础(桩承台)", "预制桩", "冲(钻)孔灌注桩", "沉管灌注桩", "人工挖孔灌注桩"}
        GetElement(listFoundation, foundationList, doc)
        Restore.Visible = False

        ' The flag only decides what a type with an empty type mark shows. Columns and foundations
        ' (True) fall back to the type name, while walls and architectural types (False) show an
        ' empty string.
        Dim isCol = True
        GetDataByClassName(columnList, listofNameClass, isCol)
        GetDataByClassName(foundationList, listofFounClass, isCol)
        isCol = False
        GetDataByClassName(wallList, listofNameClass1, isCol)
        GetDataByClassName(archiTecList, listofArctiNameClass, isCol)
        SetBeamChecked()
        ' The form opens on the column list. TabControl1_SelectedIndexChanged swaps this source
        ' when the tab changes.
        PlotTable.DataSource = listofNameClass
    End Sub

    ''' <summary>
    ''' Appends the types of each category name, in list order, to the list the caller passed in.
    ''' </summary>
    Public Shared Sub GetElement(listName As List(Of String), ByRef listEle As List(Of Element), doc As Document)
        For Each nm As String In listName
            listEle.AddRange(GetRevitElementClass.GetElementType(doc, nm))
        Next
    End Sub

    ''' <summary>
    ''' Reads every row of the table and keeps isSimplifyBeam from the last row read. Integer
    ''' Nothing is 0, so with no rows the checkbox keeps its designer state, and only a value of 1
    ''' checks it.
    ''' </summary>
    Private Sub SetBeamChecked()
        Dim sqlstr As String = "select * from pub_cpt_class_select"
        Dim ds As DataSet = Nothing

        SqlPublicModule.g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlstr, ds, Nothing)
        Dim isChecked As Integer = Nothing
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    For Each row As DataRow In ds.Tables(0).Rows
                        isChecked = row("isSimplifyBeam")
                    Next
                End If
            End If
        End If
        If isChecked = 1 Then isSimplifyBeam.Checked = True
    End Sub

    ''' <summary>
    ''' One grid row per element type. DisplayName sets the column caption, and ReadOnly stops the
    ''' type name from being edited. Id and familyName are fields rather than properties, so the
    ''' grid binding does not show them, yet the code uses them to find the element and the family
    ''' group.
    ''' </summary>
    Public Class NameClass
        <DisplayName("类型名称")>
        <[ReadOnly](True)>
        Public Property StyleName As String = ""

        <DisplayName("注释名称")>
        Public Property NotesName As String = ""

        Public Id As ElementId

        Public familyName As String

    End Class

    ''' <summary>
    ''' A row shape with line and fill styling properties for a grid. IsColWall is exposed as a
    ''' String but stored in an Integer field.
    ''' </summary>
    Public Class PicNameClass
        <DisplayName("类型名称")>
        <[ReadOnly](True)>
        Public Property IsColWall As String
            Get
                Return _IsColWall
            End Get
            Set(value As String)
                _IsColWall = value
            End Set
        End Property

        <DisplayName("类型名称")>
        <[ReadOnly](True)>
        Public Property StyleName As String = ""

        <DisplayName("线颜色")>
        Public Property LineColor As System.Drawing.Color = Nothing

        <DisplayName("线型")>
        Public Property LineStyle As String = ""

        <DisplayName("填充颜色")>
        Public Property FillColor As System.Drawing.Color = Nothing

        <DisplayName("填充图案")>
        Public Property FillPic As String = ""

        <DisplayName("类型名称")>
        Public Property StylePic As String = ""

        Private _IsColWall As Integer = 0
    End Class

    ''' <summary>
    ''' Slab row with fill colour, fill pattern and its own notes property. The element id and
    ''' family are kept as fields outside the grid columns.
    ''' </summary>
    Public Class BanNameClass
        <DisplayName("类型名称")>
        <[ReadOnly](True)>
        Public Property StyleName As String = ""

        <DisplayName("填充颜色")>
        Public Property FillColor As System.Drawing.Color = Nothing

        <DisplayName("填充图案")>
        Public Property FillPic As String = ""

        <DisplayName("注释名称")>
        Public Property BNotesName As String = ""

        Public Id As ElementId

        Public familyName As String

        Public isChange As Boolean

    End Class

    ''' <summary>
    ''' Builds one NameClass per type and buckets the rows by family name before appending them to
    ''' the caller's list, so types of one family sit next to each other. For example, types A(f1),
    ''' B(f2), C(f1) give A and C together, with B in its own group.
    ''' </summary>
    Private Sub GetDataByClassName(listClass As List(Of Element), ByRef listofNameClass As List(Of NameClass), isNull As Boolean)
        Dim dict_Family As New Dictionary(Of String, List(Of NameClass))
        For Each elem As Element In listClass
            ' Takes the first parameter with this name, so every type in the list must carry it,
            ' or the (0) index throws.
            Dim familyName As String = elem.GetParameters("族名称")(0).AsString()
            Dim namClass As New NameClass
            Dim notesStr As String = elem.GetParameters("类型标记")(0).AsString()
            ' VB treats Nothing and "" as equal in this comparison, so an empty type mark also
            ' goes to the fallback branch.
            If notesStr <> Nothing Then
                namClass.NotesName = notesStr
            Else
                If isNull = False Then
                    namClass.NotesName = ""
                Else
                    namClass.NotesName = elem.Name

                End If
            End If

            namClass.StyleName = elem.Name
            namClass.Id = elem.Id
            namClass.familyName = familyName
            If dict_Family.ContainsKey(familyName) = False Then

                dict_Family.Add(familyName, New List(Of NameClass))
            End If
            ' Rows keep the order in which the types were collected within their family bucket.
            dict_Family(familyName).Add(namClass)
        Next

        For Each famiKey As String In dict_Family.Keys
            For Each nameClass As NameClass In dict_Family(famiKey)
                listofNameClass.Add(nameClass)
            Next

        Next
    End Sub

    ''' <summary>
    ''' Opens ParaSelect for the first selected row, with its element, row object, current tab name
    ''' and previously stored parameter choice. After the modal dialog closes, it applies the chosen
    ''' parameter only if the result is OK. ModifyNotes updates the names in the grid, then
    ''' ModifySelect saves the choice to the database.
    ''' </summary>
    Private Sub ParameterSelect(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemButtonEdit1.ButtonClick
        ' Needs at least one selected row, or the (0) index throws.
        selectRow = GvwColAndWall.GetSelectedRows()(0)
        Dim tran As New ParaSelect
        Dim nameClass As NameClass = CType(GvwColAndWall.GetRow(selectRow), NameClass)
        Dim ele As Element = doc.GetElement(nameClass.Id)
        Dim selectedStyle As String = ""
        GetSeleted(ele, selectedStyle)
        tran.ElePara = ele
        tran.nameClass = nameClass
        tran.TabName = PlotSetting.SelectedTab.Name
        tran.selectedStyle = selectedStyle
        tran.ShowDialog()
        Dim getName As String = tran.GetName
        Dim familyName As String = tran.familyName
        Dim whetherAll As Boolean = tran.whetherAll
        If tran.DialogResult = Windows.Forms.DialogResult.OK Then
            ModifyNotes(getName, familyName, whetherAll)
            ModifySelect(getName, familyName, whetherAll)
            GvwColAndWall.RefreshData()
        End If


    End Sub

    ''' <summary>
    ''' Parameterised lookup by type name. If several rows match, the last one's paraSelect wins,
    ''' and selectedStyle keeps its incoming value when nothing matches.
    ''' </summary>
    Private Sub GetSeleted(selectEle As Element, ByRef selectedStyle As String)
        Dim sqlstr As String = "select * from pub_cpt_class_select where typeName= ?"
        Dim ds As DataSet = Nothing

        SqlPublicModule.g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(selectEle.Name, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(sqlstr, ds, Nothing)

        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    For Each row As DataRow In ds.Tables(0).Rows
                        selectedStyle = row("paraSelect")
                    Next
                End If
            End If
        End If

    End Sub

    Private Sub ModifyNo_Click(sender As Object, e As EventArgs) Handles ModifyNo.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Hands all four row lists to the handler, saves the simplify-beam flag, then raises the event
    ''' with isModify = 1 and empty element/name dictionaries. The form closes right after Raise,
    ''' because the handler already holds everything it needs.
    ''' </summary>
    Private Sub ModifyOk_Click(sender As Object, e As EventArgs) Handles ModifyOk.Click

        m_Handler.colZsInfo = listofNameClass
        m_Handler.wallZsInfo = listofNameClass1
        m_Handler.ArcZsInfo = listofArctiNameClass
        m_Handler.FounInfo = listofFounClass
        Dim pic_Name As New Dictionary(Of String, String)
        Dim isChecked As Integer
        If isSimplifyBeam.Checked = True Then isChecked = 1 Else isChecked = 0

        Dim sqlstr As String = "select * from pub_cpt_class_select"
        Dim ds As DataSet = Nothing
        SqlPublicModule.g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlstr, ds, Nothing)

        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
            ' The update has no WHERE clause, so every stored type row gets the flag. That matches
            ' SetBeamChecked, which only reads the last row.
            Dim strUpdate As String = "update  pub_cpt_class_select set  isSimplifyBeam =" & isChecked.ToString()
            g_db.SqlParameters.Clear()
            SqlPublicModule.g_db.ExecSQLPara(strUpdate, True, "", CommandType.Text)
        Else
            ' Used only when the table is empty. It creates a row holding just the flag.
            Dim strInsert As String = "insert into  pub_cpt_class_select (isSimplifyBeam)  Values(" & isChecked.ToString() & ")"
            g_db.SqlParameters.Clear()
            SqlPublicModule.g_db.ExecSQLPara(strInsert, True, "", CommandType.Text)

        End If
        Dim listInfo As New Dictionary(Of Element, String)

        m_Handler.doc = doc
        m_Handler.ele_NewInfo = listInfo
        m_Handler.ele_GjNewInfo = pic_Name
        m_Handler.isModify = 1
        m_ExEvent.Raise()
        Me.Close()
    End Sub

    ''' <summary>
    ''' With whetherAll, every grid row of the same family reads the chosen parameter from its own
    ''' element, and that value becomes its name in the row object, the grid cell and the dictionary
    ''' sent to Revit. Otherwise only the grid cell at selectRow changes, and no event is raised
    ''' here.
    ''' </summary>
    Public Sub ModifyNotes(getName As String, familyName As String, whetherAll As Boolean)
        If whetherAll = True Then
            Dim listInfor As New Dictionary(Of Element, String)
            For i As Integer = 0 To GvwColAndWall.RowCount - 1
                Dim nameClass As NameClass = CType(GvwColAndWall.GetRow(i), NameClass)

                If nameClass.familyName = familyName Then
                    Dim ele As Element = doc.GetElement(nameClass.Id)
                    Dim paraValue As String = ele.GetParameters(getName)(0).AsString()
                    nameClass.NotesName = paraValue
                    GvwColAndWall.SetRowCellValue(i, "NotesName", paraValue)
                    ' Each grid row is a distinct type, so each element is added once. A repeated
                    ' key would make Add throw.
                    listInfor.Add(ele, paraValue)
                End If
            Next
            m_Handler.listName = listInfor
            m_Handler.doc = doc
            m_ExEvent.Raise()
        Else
            Dim selectedRow As Integer = GvwColAndWall.GetSelectedRows()(0)
            Dim nameClass As NameClass = CType(GvwColAndWall.GetRow(selectedRow), NameClass)
            Dim ele As Element = doc.GetElement(nameClass.Id)
            Dim paraValue As String = ele.GetParameters(getName)(0).AsString()
            GvwColAndWall.SetRowCellValue(selectRow, "NotesName", paraValue)

        End If
    End Sub

    ''' <summary>
    ''' Collects the element types whose parameter choice should be stored: the whole family with
    ''' whetherAll, otherwise the first selected row. The stored value is the parameter name from
    ''' the dialog, not its value.
    ''' </summary>
    Private Sub ModifySelect(getName As String, familyName As String, whetherAll As Boolean)
        Dim listInfor As New Dictionary(Of Element, String)
        Dim isChecked As Integer
        If whetherAll = True Then
            For i As Integer = 0 To GvwColAndWall.RowCount - 1
                Dim nameClass As NameClass = CType(GvwColAndWall.GetRow(i), NameClass)
                If nameClass.familyName = familyName Then
                    Dim ele As Element = doc.GetElement(nameClass.Id)
                    listInfor.Add(ele, getName)
                End If
            Next
        Else
            Dim selectedRow As Integer = GvwColAndWall.GetSelectedRows()(0)
            Dim nameClass As NameClass = CType(GvwColAndWall.GetRow(selectedRow), NameClass)
            Dim ele As Element = doc.GetElement(nameClass.Id)
            If listInfor.Count = 0 Then
                listInfor.Add(ele, getName)
            End If
        End If
        If isSimplifyBeam.Checked = True Then isChecked = 1 Else isChecked = 0
        ' Only the rows for the types in this call are deleted and inserted again. Each row
        ' inserted below carries the current checkbox state.
        Dim sqlstr_clear As String = "delete from pub_cpt_class_select where typeName= ?"

        For Each elem As Element In listInfor.Keys
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(elem.Name, Nothing, Nothing, Nothing)
            SqlPublicModule.g_db.ExecSQLPara(sqlstr_clear, True, "", CommandType.Text)
            ' Values are positional, so they fill the table's columns in declared order: type
            ' name, parameter choice, then the flag.
            Dim sqlstr As String = "insert into pub_cpt_class_select values(?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(elem.Name, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(listInfor(elem), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(isChecked, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(sqlstr, True, "", CommandType.Text)
        Next

    End Sub

    ''' <summary>
    ''' Only one grid control exists. Each grid tab resizes the page, points PlotTable at that tab's
    ''' list and re-parents it into the selected page with Controls.Add. The slab tab changes
    ''' neither the source nor the parent, and the beam tab hides GroupBox1 and moves the checkbox
    ''' onto its page instead.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PlotSetting.SelectedIndexChanged
        If PlotSetting.SelectedTab.Name = "tabColumn" Then

            PlotSetting.ClientSize = New System.Drawing.Size(392, 270)
            GroupBox1.Visible = True
            Restore.Visible = False
            PlotTable.DataSource = listofNameClass
            PlotSetting.SelectedTab.Controls.Add(PlotTable)

        ElseIf PlotSetting.SelectedTab.Name = "tabWall" Then
            PlotSetting.ClientSize = New System.Drawing.Size(392, 270)
            GroupBox1.Visible = True
            Restore.Visible = False
            PlotTable.DataSource = listofNameClass1
            PlotSetting.SelectedTab.Controls.Add(PlotTable)

        ElseIf PlotSetting.SelectedTab.Name = "tabBan" Then
            PlotSetting.ClientSize = New System.Drawing.Size(392, 270)
            GroupBox1.Visible = True
            Restore.Visible = False

        ElseIf PlotSetting.SelectedTab.Name = "tabConnectBeam" Then
            PlotSetting.ClientSize = New System.Drawing.Size(PlotSetting.Size.Width, 340)
            GroupBox1.Visible = False
            Restore.Visible = False
            PlotSetting.SelectedTab.Controls.Add(isSimplifyBeam)

        ElseIf PlotSetting.SelectedTab.Name = "tabArchi" Then
            PlotSetting.ClientSize = New System.Drawing.Size(392, 270)
            GroupBox1.Visible = True
            Restore.Visible = False
            PlotTable.DataSource = listofArctiNameClass
            PlotSetting.SelectedTab.Controls.Add(PlotTable)
        ElseIf PlotSetting.SelectedTab.Name = "tabFoundation" Then
            PlotSetting.ClientSize = New System.Drawing.Size(392, 270)
            GroupBox1.Visible = True
            Restore.Visible = False
            PlotTable.DataSource = listofFounClass
            PlotSetting.SelectedTab.Controls.Add(PlotTable)
        End If
    End Sub

    ''' <summary>
    ''' MultiSelect is on, but the edited row, e.Row, is the one sent.
    ''' </summary>
    Private Sub GridView1And2_RowUpdated(sender As Object, e As RowObjectEventArgs) Handles GvwColAndWall.RowUpdated
        ' Runs after a row edit is committed and sends that one element with its edited NotesName.
        ' For any other view name, an empty dictionary is sent.
        Dim gv As GridView = CType(sender, GridView)
        Dim listStyle As Dictionary(Of Element, String) = New Dictionary(Of Element, String)

        If gv.Name = "GvwColAndWall" Then
            Dim nameClass As NameClass = CType(e.Row, NameClass)
            Dim listElement As List(Of Element) = New List(Of Element)
            Dim ele As Element = doc.GetElement(nameClass.Id)
            listStyle.Add(ele, nameClass.NotesName)

        Else

        End If
        m_Handler.listName = listStyle
        m_Handler.doc = doc
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Fills BeforeModify with the selected rows' names and multipleModify with their type names,
    ''' each joined by commas. Substring drops the trailing comma, so rows named KZ1 and KZ2 give
    ''' "KZ1,KZ2". With no selection, BeforeModify is cleared and multipleModify keeps its old
    ''' value.
    ''' </summary>
    Private Sub GridView1_MouseUp(sender As Object, e As MouseEventArgs) Handles GvwColAndWall.MouseUp
        Dim gv As GridView = CType(sender, GridView)
        Dim indexes As Integer() = GvwColAndWall.GetSelectedRows()
        BeforeModify.Text = ""
        Dim strModify As String = ""
        If indexes.Length = 0 Then Exit Sub
        multipleModify = ""
        If gv.Name = "GvwColAndWall" Then
            For Each i As Integer In indexes
                Dim nameClass As NameClass = CType(GvwColAndWall.GetRow(i), NameClass)
                strModify = strModify & nameClass.NotesName & ","
                multipleModify &= nameClass.StyleName & ","
            Next

        Else
        End If
        multipleModify = multipleModify.Substring(0, multipleModify.Length - 1)
        BeforeModify.Text = strModify.Substring(0, strModify.Length - 1)
    End Sub

    ''' <summary>
    ''' Picks the bulk-edit mode from the converted BeforeModify text. Exactly "(*)" rewrites
    ''' bracket groups and "-*" rewrites dash suffixes, both on every row. Text without a comma
    ''' renames the focused row, and any other text renames every selected type. The collected names
    ''' go to Revit in one Raise, and then the inputs are cleared.
    ''' </summary>
    Private Sub ApplyOk_Click(sender As Object, e As EventArgs) Handles ApplyOk.Click

        Dim getNeedName As String = BeforeModify.Text
        Dim afterName As String = AfterModify.Text
        Dim transName As String = ""
        Dim ele_Styles As List(Of Element) = New List(Of Element)
        Dim listInfor As New Dictionary(Of Element, String)
        getNeedName = MethodPublicClass.TransFormToEnglish(getNeedName)

        If getNeedName = "(*)" Then

            ' transName goes in empty. Each helper replaces its own copy, and the names come back
            ' only through the dictionary and the row objects.
            Bracketset(transName, afterName, listInfor, True)
        ElseIf getNeedName = "-*" Then
            Bracketset(transName, afterName, listInfor, False)

        ElseIf getNeedName.Contains(",") = False Then
            SingleModify(transName, afterName, listInfor)

        Else
            MutiModify(transName, afterName, listInfor)
        End If


        GvwColAndWall.RefreshData()
        m_Handler.listName = listInfor
        m_Handler.doc = doc
        m_ExEvent.Raise()
        AfterModify.Text = ""
        BeforeModify.Text = ""
        multipleModify = ""
    End Sub

    ''' <summary>
    ''' Splits multipleModify and removes duplicate type names. Every grid row whose StyleName
    ''' matches gets the AfterModify text, so two families that share a type name are both renamed.
    ''' For example, "KZ1,KZ2" renames both rows to the new text.
    ''' </summary>
    Private Sub MutiModify(getNeedName As String, aftername As String, listName As Dictionary(Of Element, String))

        getNeedName = AfterModify.Text
        Dim rowSelected As String = multipleModify
        Dim list As List(Of String) = rowSelected.Split(",").Distinct().ToList()
        For Each name As String In list

            If PlotSetting.SelectedTab.Name = "tabBan" Then


            Else
                For i As Integer = 0 To GvwColAndWall.RowCount - 1
                    Dim nameClass As NameClass = CType(GvwColAndWall.GetRow(i), NameClass)
                    If nameClass.StyleName = name Then
                        nameClass.NotesName = getNeedName
                        Dim ele As Element = doc.GetElement(nameClass.Id)
                        listName.Add(ele, getNeedName)
                    End If
                Next
            End If

        Next


    End Sub

    ''' <summary>
    ''' Renames the focused row rather than the selection list, using the text typed in AfterModify.
    ''' </summary>
    Private Sub SingleModify(getNeedName As String, aftername As String, ByRef listName As Dictionary(Of Element, String))
        If PlotSetting.SelectedTab.Name = "tabBan" Then


        Else
            Dim nameClass As NameClass = CType(GvwColAndWall.GetFocusedRow, NameClass)
            Dim beforename As String = MethodPublicClass.TransFormToEnglish(nameClass.NotesName)
            getNeedName = AfterModify.Text
            nameClass.NotesName = getNeedName
            Dim ele As Element = doc.GetElement(nameClass.Id)
            listName.Add(ele, getNeedName)
        End If


    End Sub

    ''' <summary>
    ''' Rewrites the converted name of every grid row, not only the selected ones. Rows where the
    ''' pattern does not match still receive the converted text.
    ''' </summary>
    Private Sub Bracketset(getNeedName As String, aftername As String, ByRef listName As Dictionary(Of Element, String), isBracket As Boolean)

        If PlotSetting.SelectedTab.Name = "tabBan" Then

            Dim ele As Element = Nothing

        Else
            For i As Integer = 0 To GvwColAndWall.RowCount - 1
                Dim ele As Element = Nothing
                Dim nameClass As NameClass = CType(GvwColAndWall.GetRow(i), NameClass)
                Dim beforename As String = MethodPublicClass.TransFormToEnglish(nameClass.NotesName)
                If aftername = "" Then
                    If isBracket = True Then
                        ' Removes each parenthesised group that has no inner opening bracket, so
                        ' KZ1(a) becomes KZ1.
                        getNeedName = Regex.Replace(beforename, "\([^\(]*\)", "")
                    Else
                        ' Removes each dash and the text up to the next dash, so KZ1-a-b becomes
                        ' KZ1.
                        getNeedName = Regex.Replace(beforename, "\-[^\-]*", "")
                    End If
                Else

                    If isBracket = True Then
                        ' Replaces the text inside each pair of brackets, matching lazily, so
                        ' KZ1(a) with b becomes KZ1(b). An empty pair such as KZ1() does not match
                        ' and stays as it is.
                        getNeedName = Regex.Replace(beforename, "(?<=\().+?(?=\))", aftername)
                    Else
                        ' The greedy match starts after the first dash and runs to the end, so
                        ' KZ1-a-b with c becomes KZ1-c.
                        getNeedName = Regex.Replace(beforename, "(?<=\-).+", aftername)
                    End If
                End If

                nameClass.NotesName = getNeedName
                ele = doc.GetElement(nameClass.Id)
                listName.Add(ele, getNeedName)
            Next

        End If


    End Sub

    ''' <summary>
    ''' Collects the ids of all elements of the focused row's type and raises the event with
    ''' isModify = 2, together with uidoc, so the handler receives both the document view and the
    ''' ids.
    ''' </summary>
    Private Sub GvwColAndWall_DoubleClick(sender As Object, e As EventArgs) Handles GvwColAndWall.DoubleClick

        Dim indexes As Integer() = GvwColAndWall.GetSelectedRows()
        If indexes Is Nothing OrElse indexes.Length = 0 Then
            Exit Sub
        End If
        Dim nameClass As NameClass = CType(GvwColAndWall.GetFocusedRow(), NameClass)
        Dim ele As Element = doc.GetElement(nameClass.Id)
        Dim eleList = GetRevitElementClass.GetElementByType(doc, ele).Select(Function(x) x.Id).ToList
        m_Handler.isModify = 2
        m_Handler.doc = doc
        m_Handler.uidoc = uidoc
        m_Handler.listid = eleList
        m_ExEvent.Raise()
    End Sub

End Class
