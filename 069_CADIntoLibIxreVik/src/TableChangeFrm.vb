' Reads a table from imported DWG content in a Revit view and turns it into column or beam rebar
' data, shown in a source grid and a destination grid. PickBoxChange takes a picked box, rebuilds
' the shared RevitDwgClass layer collections from each import instance in the active view, turns
' the picked cells into grid rows and fills both grids through DataLoad. SetDataBySQL saves both
' grids to fm_tablehistory, one "Pline"-joined string per row, under the table name and the tags
' 'grdsrc' or 'grddest'. GetDataBySQL reads those strings back by the same field positions,
' refills Xtable and TableRebarDataList, and writes stored GJZS values to the matching elements.
' Every statement clears the shared SqlPublicModule.g_db parameter list first, because the '?'
' placeholders bind in the order parameters are added.
Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports FuncIxreVik
Imports RebarChange
Imports RevitLibIxreVik
Imports SqlDbOperating

Partial Public Class TableChangeFrm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace, IModelChangeUpdata

    Friend WithEvents ComboBoxLX As System.Windows.Forms.ComboBox
    Friend WithEvents btnAreaAdd As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnSlip As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents grdSrcData As System.Windows.Forms.DataGridView
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtLevelOffset As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents grddestData As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents btnInspect As System.Windows.Forms.Button
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents RepositoryItemCheckedComboBoxEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemButtonEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents RepositoryItemComboBox2 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemButtonEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents ChangeFloor As System.Windows.Forms.Button

    ''' <summary>
    ''' Returns the same text that PickBoxChange passes to Init as the form name.
    ''' </summary>
    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "表转化"
        End Get
    End Property

    ''' <summary>
    ''' Shadows the base Init and only stores its arguments. PickBoxChange calls it again after each
    ''' pick so the form holds the freshly extracted layer collection.
    ''' </summary>
    Public Shadows Sub Init(ByVal AllLayerCol As Collection, ByVal FormName As String)
        Me.AllLayerCol = AllLayerCol
        Me.FormName = FormName
    End Sub

    '加载现有构件列表  
    Private Sub TableChangeFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Caches the document's floors first, then sets the table type from SelectIndex, which
        ' decides the field layout that the save and load code expect.
        floorlist = RevitDBOClass.GetRevitFloor(m_doc)
        ComboBoxLX.SelectedIndex = SelectIndex
        rbVTableCheck.Checked = True
    End Sub
    ''' <summary> 
    ''' 保存表数据到数据库（先清空，后插入）
    ''' </summary>
    ''' <param name="ComboBoxText">表的名称：柱钢筋表 / 梁钢筋表/ 开窗顶面标高表</param>
    Private Sub SetDataBySQL(ComboBoxText As String)
        Dim sql As String

        ' Each save replaces the stored rows for this table name instead of adding to them,
        ' because UpdataSQL_fm_tablehistory only inserts and never checks for duplicates.
        sql = "delete from fm_tablehistory" &
               " where TableName=? and TableTypeChang='grdsrc'"
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.SqlParameters.Add(ComboBoxText, Nothing, Nothing, Nothing)
        SqlPublicModule.g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        '1、保存识别表
        For tableR = 0 To grdSrcData.Rows.Count - 2
            Dim strSrc As String = ""
            For tableC = 0 To grdSrcData.Columns.Count - 1
                Dim tablelValue As Object = grdSrcData(tableC, tableR).Value
                Dim tableVstr As String = ""
                If tablelValue IsNot Nothing Then
                    '当第二列的值
                    If tableC = 1 Then
                        ' Column 1 goes through CBool, so its cell must hold a value that converts
                        ' to Boolean, or the save throws here.
                        tableVstr = CBool(tablelValue).ToString
                    Else
                        tableVstr = tablelValue.ToString
                    End If
                End If
                If tableC = grdSrcData.Columns.Count - 1 Then
                    strSrc = strSrc & tableVstr
                Else
                    strSrc = strSrc & tableVstr & "Pline"
                End If
            Next
            ' With two or more columns the separators make strSrc non-empty, so this skip drops a
            ' row only when the grid has a single column and that cell is empty.
            If String.IsNullOrEmpty(strSrc) Then
                Continue For
            End If
            UpdataSQL_fm_tablehistory("grdsrc", strSrc, ComboBoxText)
        Next
        ' The destination rows are deleted before the DataSource check, so a grid with no
        ' DataSource leaves no stored destination rows for this table.
        sql = "delete from fm_tablehistory" &
               " where TableName=? and TableTypeChang='grddest'"
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.SqlParameters.Add(ComboBoxText, Nothing, Nothing, Nothing)
        SqlPublicModule.g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        If grddestData.DataSource Is Nothing Then
            Exit Sub
        End If
        '2、保存目标表
        Dim gridDestdataE As List(Of Object).Enumerator = CType(grddestData.DataSource, List(Of Object)).GetEnumerator
        Do While gridDestdataE.MoveNext
            Dim obj As Object = gridDestdataE.Current

            Dim strDest As String = ""
            ' The field order sets the indices GetDataBySQL reads back. For columns, TagId is 0,
            ' Number is 1, _kind is 12 and GjzsId is 13. For beams, _kind is 11 and GjzsId is 12.
            ' Any other table name leaves strDest empty, and the row is skipped.
            Select Case ComboBoxText
                Case "柱钢筋表"
                    Dim dest As PoleRebarTableDataClass = CType(obj, PoleRebarTableDataClass)
                    strDest = dest.TagId & "Pline"
                    strDest = strDest & dest.Number & "Pline"
                    strDest = strDest & dest.RSize & "Pline"
                    strDest = strDest & dest.LevelStr & "Pline"
                    strDest = strDest & dest.Floor & "Pline"
                    strDest = strDest & dest.ZXSteel & "Pline"
                    strDest = strDest & dest.BCentralTendon & "Pline"
                    strDest = strDest & dest.HCentralTendon & "Pline"
                    strDest = strDest & dest.TypeSteel & "Pline"
                    strDest = strDest & dest.AngleSteel & "Pline"
                    strDest = strDest & dest.Hooping & "Pline"
                    strDest = strDest & dest.KernelStrrl & "Pline"
                    strDest = strDest & dest._kind & "Pline"
                    strDest = strDest & dest.GjzsId
                Case "梁钢筋表"
                    Dim dest As BeamRebarTableDataClass = CType(obj, BeamRebarTableDataClass)
                    strDest = dest.TagId & "Pline"
                    strDest = strDest & dest.Number & "Pline"
                    strDest = strDest & dest.RSize & "Pline"
                    strDest = strDest & dest.LevelStr & "Pline"
                    strDest = strDest & dest.Floor & "Pline"
                    strDest = strDest & dest.UpperSteel & "Pline"
                    strDest = strDest & dest.LowerSteel & "Pline"
                    strDest = strDest & dest.LateralSteel & "Pline"
                    strDest = strDest & dest.TypeSteel & "Pline"
                    strDest = strDest & dest.StretchingSteel & "Pline"
                    strDest = strDest & dest.Hooping & "Pline"
                    strDest = strDest & dest._kind & "Pline"
                    strDest = strDest & dest.GjzsId
            End Select
            If String.IsNullOrEmpty(strDest) Then
                Continue Do
            End If
            UpdataSQL_fm_tablehistory("grddest", strDest, ComboBoxText)
        Loop
    End Sub
    ''' <summary>
    ''' 保存表数据到数据库
    ''' </summary>
    ''' <param name="changeType">tablhistory表中，字段tablechangeType字段的值</param>
    ''' <param name="strs">保存的数据字段拼接的字符串</param>
    ''' <param name="ComboBoxText">表的名称：柱钢筋表 / 梁钢筋表/ 开窗顶面标高表</param>
    Public Sub UpdataSQL_fm_tablehistory(changeType As String, strs As String, ComboBoxText As String)
        ' Inserts by position into the table's three columns: table name, the grdsrc or grddest
        ' tag, and the joined row string. The order of the Add calls must match that column order.
        Dim sql As String

        sql = "insert into fm_tablehistory" + " " +
                       "values(?,?,?)"
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.SqlParameters.Add(ComboBoxText, Nothing, Nothing, Nothing)
        SqlPublicModule.g_db.SqlParameters.Add(changeType, Nothing, Nothing, Nothing)
        SqlPublicModule.g_db.SqlParameters.Add(strs, Nothing, Nothing, Nothing)
        SqlPublicModule.g_db.ExecSQLPara(sql, True, "", CommandType.Text)
    End Sub
    ''' <summary>
    ''' dwg导入到接revit中，保存表数据到revit数据库
    ''' </summary>
    Private Sub GetDataBySQL()
        ' Uses the combo's current text as the table name, so it must match the name the data was
        ' saved under.
        Dim sql As String = "select * from fm_tablehistory" + " " +
                       "where TableName=? and TableTypeChang='grdsrc'"
        Dim dt As DataSet = Nothing
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.SqlParameters.Add(ComboBoxLX.Text, Nothing, Nothing, Nothing)
        ' Both collections are reset before the query, so a failed or empty query leaves them
        ' empty rather than stale.
        Xtable = New Collection
        TableRebarDataList.Clear()
        '查询已存构件信息    
        If Not SqlPublicModule.g_db.QueryInterfacePara(sql, dt, "查询构件实例出错！") Then
            Exit Sub
        End If
        ' When no source rows are stored, the method returns before reading destination rows, so
        ' nothing reaches TableRebarDataList.
        If dt.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        '1、获取识别表数据接待比对集合
        For Each dgTaB As DataTable In dt.Tables
            For RowCount = 0 To dgTaB.Rows.Count - 1
                Dim dr As DataRow = dgTaB.Rows(RowCount)
                Dim strCells As New Collection
                ' Split on "Pline" reverses the join in SetDataBySQL. Each row becomes a
                ' Collection of strings in Xtable, keyed by its 1-based row number as text.
                Dim canshushuj() As String = Split(dr("TableData").ToString, "Pline")
                For i As Integer = 0 To canshushuj.Count - 1
                    Dim canshu As String = canshushuj(i)
                    strCells.Add(canshu)
                Next
                Xtable.Add(strCells, (RowCount + 1).ToString)
            Next
        Next
        sql = "select * from fm_tablehistory" + " " +
               "where TableName=? and TableTypeChang='grddest'"
        '查询已存构件信息    
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.SqlParameters.Add(ComboBoxLX.Text, Nothing, Nothing, Nothing)
        If Not SqlPublicModule.g_db.QueryInterfacePara(sql, dt, "查询构件实例出错！") Then
            Exit Sub
        End If
        If dt.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        '2、获取目标表数据并填入表中
        For Each dgTaB As DataTable In dt.Tables
            For RowCount = 0 To dgTaB.Rows.Count - 1
                Dim dr As DataRow = dgTaB.Rows(RowCount)
                Dim strCells As New Collection
                ' The fixed indices below assume the full field count written by SetDataBySQL: 14
                ' fields for columns and 13 for beams. A shorter stored string fails with an index
                ' error.
                Dim canshushuj() As String = Split(dr("TableData").ToString, "Pline")
                Dim num As Boolean = False
                '3、获取目标表单个Rebar数据并填入类
                Select Case ComboBoxLX.Text
                    Case "柱钢筋表"
                        Dim rebar As New RebarTableDataClass
                        rebar.Name = canshushuj(1)
                        rebar.Size = canshushuj(2)
                        rebar.Level = canshushuj(3)
                        rebar.Floors = canshushuj(4)
                        rebar.ZXSteel = canshushuj(5)
                        rebar.BCentralTendon = canshushuj(6)
                        rebar.HCentralTendon = canshushuj(7)
                        rebar.TypeSteel = canshushuj(8)
                        rebar.AngleSteel = canshushuj(9)
                        rebar.Hooping = canshushuj(10)
                        rebar.kernelStrrl = canshushuj(11)
                        '4、类矫正，最终值的选取（优先取名称）
                        If rebar.Name = "" OrElse rebar.Name <> canshushuj(12) Then
                            rebar.Name = canshushuj(12)
                            num = True
                        End If

                        '5、创建rebar类
                        Dim tablerebar As New PoleRebarTableDataClass(m_doc, rebar)
                        tablerebar.TagId = canshushuj(0)

                        '6、矫正后的值，传递到数据库，多图元情况下，赋值多个
                        If rebar.TypeSteel <> "0" Then
                            Dim j As Integer = 0
                            For Each uid In tablerebar.Puids
                                If tablerebar.JM = "矩形" Then
                                    ReSaveIns(m_doc, uid, canshushuj(13), tablerebar.Elem, tablerebar.ProperInfoList(j), True, False)
                                End If
                                tablerebar.TypeSteel = rebar.TypeSteel
                                tablerebar.GjzsId = canshushuj(13)
                                tablerebar.UpdateGjzsValue(uid, "GJZS", canshushuj(13), tablerebar.ProperInfoList(j))
                                j = j + 1
                            Next
                        End If
                        If num = True Then
                            tablerebar._number = canshushuj(1)
                        End If
                        TableRebarDataList.Add(tablerebar)
                    Case "梁钢筋表"
                        Dim rebar As New RebarTableDataClass
                        rebar.Name = canshushuj(1)
                        rebar.Size = canshushuj(2)
                        rebar.Level = canshushuj(3)
                        rebar.Floors = canshushuj(4)
                        rebar.UpperSteel = canshushuj(5)
                        rebar.LowerSteel = canshushuj(6)
                        rebar.LateralSteel = canshushuj(7)
                        rebar.TypeSteel = canshushuj(8)
                        rebar.StretchingSteel = canshushuj(9)
                        rebar.Hooping = canshushuj(10)
                        '4、类矫正，命名的最终值
                        If rebar.Name = "" OrElse rebar.Name <> canshushuj(11) Then
                            rebar.Name = canshushuj(11)
                            num = True
                        End If
                        '5、创建rebar类
                        Dim tablerebar As New BeamRebarTableDataClass(m_doc, rebar)
                        tablerebar.TagId = canshushuj(0)
                        '6、矫正后的值，传递到数据库，多图元情况下，赋值多个
                        If rebar.TypeSteel <> "0" Then
                            Dim j As Integer = 0
                            For Each uid In tablerebar.Puids
                                tablerebar.TypeSteel = rebar.TypeSteel
                                tablerebar.GjzsId = canshushuj(12)
                                tablerebar.UpdateGjzsValue(uid, "GJZS", canshushuj(12), tablerebar.ProperInfoList(j))
                                j = j + 1
                            Next
                        End If
                        If num = True Then
                            tablerebar._number = canshushuj(1)
                        End If
                        TableRebarDataList.Add(tablerebar)
                End Select

            Next
        Next
    End Sub

    Public Sub PickBoxChange(pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' A missing box, or one whose corners are less than 1 unit apart, is treated as a
        ' cancelled pick: the form is only brought back and restored.
        If pickBox Is Nothing OrElse BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then
            Me.Activate()
            Me.WindowState = FormWindowState.Normal
            Exit Sub
        End If
        If Me.WindowState <> FormWindowState.Normal Then
            Me.Activate()
            Me.WindowState = FormWindowState.Normal
        End If


        ' Both shared RevitDwgClass collections are cleared before TiquAllByBoundbox refills them
        ' from each import instance in the active view. Without the clear, layers from an earlier
        ' pick would mix into this one.
        Dim DWGImportInstanceList = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(ImportInstance)).ToElements()
        RevitDwgClass.AllLayerCol.Clear()
        RevitDwgClass.m_AllLayerName.Clear()


        For i As Integer = 0 To DWGImportInstanceList.Count - 1
            RevitDwgClass.TiquAllByBoundbox(DWGImportInstanceList(i), pickBox.Max, pickBox.Min, True, True)
        Next
        Init(RevitDwgClass.AllLayerCol, "表转化")
        Dim cells As List(Of RebarChange.Cell) = PickBoxData(pickBox)

        ' If the box holds no table cells, the form is shown again and the grids keep their
        ' earlier contents.
        If cells Is Nothing OrElse cells.Count = 0 Then
            Me.Activate()
            If Me.WindowState <> FormWindowState.Normal Then
                Me.WindowState = FormWindowState.Normal
            End If
            Exit Sub
        End If
        ' The destination grid's combo editor is refilled with the names of the family symbols for
        ' the current table type, so its choices follow the combo's selection.
        CPTProTypeCol = GetComponentTypeData(ComboBoxLX.Text)
        RepositoryItemComboBox2.Items.Clear()
        For Each item As Autodesk.Revit.DB.FamilySymbol In CPTProTypeCol
            RepositoryItemComboBox2.Items.Add(item.Name)
        Next

        ' Int loads the picked cells before DataLoad builds both grids from them, so these two
        ' calls must stay in this order.
        Int(cells)
        DataLoad()

        Me.Refresh()
    End Sub


    Private Sub DataLoad()
        ' The destination grid is set up after the source grid and before either destination
        ' loader runs. isSpecialTable chooses which loader fills it.
        Loadgrdsrc(XMaxColumnCount + 2, False)
        Initgrddest()
        If isSpecialTable = False Then
            Loadgrddest()
        Else
            LoadGrddestBySpecialTable()
        End If
    End Sub

End Class
