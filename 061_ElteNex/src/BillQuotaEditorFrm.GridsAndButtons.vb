' Handles the cell edits, toolbar buttons and Excel imports of a bill-quota editor form. Each
' handler writes through the shared `_projDB` object and then reloads the affected grid with a
' Refresh method. Grid cell edits are saved one row at a time as soon as they are committed. Two
' importers read .xls workbooks with NPOI and add calculation templates or calculation
' descriptions. Feature rows are kept in order by `orderId` values, which are swapped in pairs by
' the move buttons or renumbered per PID by the sort button.
Imports RaldaZa.Az3D.Base
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraTreeList.Nodes
Imports NPOI.HSSF.UserModel
Imports NPOI.POIFS.FileSystem
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml
Imports System.Xml.XPath
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.Grid
Imports RaldaZa.AzCommon3D
Imports AZCommInit


Partial Public Class BillQuotaEditorFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Data access object that every handler here writes through. It is used without a null check,
    ''' so it must be assigned before any grid or button event fires.
    ''' </summary>
    Private _projDB As ProjDBOperation
    ''' <summary>
    ''' `BtnCopy_Click` takes the largest `orderId` from this list so that a copied template is
    ''' placed after the existing ones.
    ''' </summary>
    Private _listCalc_Template As List(Of Proj_Calc_Template)
    ''' <summary>
    ''' Configuration that maps between component class names and PIDs: `GetCPTId` in the Excel
    ''' import, and `ParamTypeList` in the rule dialog.
    ''' </summary>
    Private _azXmlConfig3DObj As AzXmlConfig3D
    ''' <summary>
    ''' Supplies `BillProvince`, which `RecverData` uses to pick which system rules to copy back.
    ''' </summary>
    Private mProjectDocumentManager As RaldaZa.Az3D.Base.AzData.ProjectDocument3D

    ''' <summary>
    ''' Only the "公式列表" column is checked. Assigning the text to a Double uses VB string-to-number
    ''' conversion, which throws on non-numeric or missing values. The catch then marks the edit
    ''' invalid, so the grid keeps the editor open and shows the error text.
    ''' </summary>
    Private Sub gvXmtz_ValidatingEditor(ByVal sender As Object, ByVal e As BaseContainerValidateEditorEventArgs) Handles gvXmtz.ValidatingEditor
        Dim view As GridView = CType(sender, GridView)
        If view.FocusedColumn.FieldName = "公式列表" Then
            Try
                Dim s As Double = e.Value.ToString
            Catch ex As Exception
                e.Valid = False
                e.ErrorText = "值应为数字"
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Each committed cell edit saves the whole row object and reloads the grid. Nothing is saved
    ''' when the handle does not map to a row object.
    ''' </summary>
    Private Sub gvXmtz_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles gvXmtz.CellValueChanged
        Dim row As Proj_Calc_QD_XMT = gvXmtz.GetRow(e.RowHandle)
        If row IsNot Nothing Then
            _projDB.EditProj_Calc_QD_XMT(row)
            RefreshCalc_QD_XMTData()
        End If
    End Sub
    ''' <summary>
    ''' Same save-then-reload pattern as the feature grid, for template detail rows.
    ''' </summary>
    Private Sub gvAccount_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles gvAccount.CellValueChanged
        Dim row As Proj_Template_Detail = gvAccount.GetRow(e.RowHandle)
        If row IsNot Nothing Then
            _projDB.EditProj_Template_Detail(row)
            RefreshTemplate_DetailData()
        End If
    End Sub
    ''' <summary>
    ''' Only ID, Name, RuleValue and `orderId` are passed to the database. Changes to any other
    ''' column of a template row do not reach it through this handler.
    ''' </summary>
    Private Sub gvRule_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles gvRule.CellValueChanged
        Dim row As Proj_Calc_Template = gvRule.GetRow(e.RowHandle)
        If row IsNot Nothing Then
            _projDB.EditProj_Calc_Template(row.ID, row.Name, row.RuleValue, row.orderId)
            RefreshCalc_TemplateData()
        End If
    End Sub
    ''' <summary>
    ''' The handle is captured first because `RefreshCalc_TemplateData` reloads the grid; focus is
    ''' restored to it afterwards.
    ''' </summary>
    Private Sub ribeRule_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles ribeRule.ButtonClick
        Dim rowHandle As Integer = gvRule.FocusedRowHandle
        Dim row As Proj_Calc_Template = gvRule.GetRow(gvRule.FocusedRowHandle)
        If row IsNot Nothing Then
            Dim frm As New RuleSetFrm
            frm.RuleValue = row.RuleValue
            ' `BasisDwg.xml` is expected in the same folder as the running assembly.
            frm.XmlDocPath = Path.GetDirectoryName([Assembly].GetExecutingAssembly.Location) & "\BasisDwg.xml"
            ' The row's PID is matched against the parameter type IDs. When none matches,
            ' `ClassName` is left unset.
            Dim cpt As ParamType = _azXmlConfig3DObj.CptTypeModel.ParamTypeList.FirstOrDefault(Function(x) x.Id = row.PID)
            If cpt IsNot Nothing Then frm.ClassName = cpt.Name
            frm.SpecialtyName = row.SpecialtyName
            ' The edited rule is written only when the dialog returns OK; Cancel leaves the row
            ' unchanged.
            If frm.ShowDialog = DialogResult.OK Then
                _projDB.EditProj_Calc_Template(row.ID, row.Name, frm.ResultString, row.orderId)
                RefreshCalc_TemplateData()
                gvRule.FocusedRowHandle = rowHandle
            End If
        End If
    End Sub
    ''' <summary>
    ''' Imports calculation templates from an .xls file. Column 0 holds the FX, 1 the class name, 2
    ''' the order, 3 the specialty and 4 the rule name. FX, class and order carry down from earlier
    ''' rows when their cells are blank.
    ''' </summary>
    Private Sub btnImportExcel_Click(sender As Object, e As EventArgs) Handles btnImportExcel.Click
        Dim ofile As New OpenFileDialog()
        ofile.Filter = "Excel文件(.xls)|*.xls"
        ofile.Title = "选择要导入的Excel文件"
        ofile.RestoreDirectory = True
        If ofile.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If
        Dim listCalcTemplate As List(Of Proj_Calc_Template) = New List(Of Proj_Calc_Template)
        Dim curPid = 0
        Dim orderId = 1
        Dim row As Proj_Calc_Template
        Dim workBook As HSSFWorkbook
        ' The whole workbook is loaded into memory inside the Using block, so the file is released
        ' before the rows are processed.
        Using fs As New FileStream(ofile.FileName, FileMode.Open, FileAccess.Read)
            ' An empty file ends the import without a message.
            If fs.Length = 0 Then Exit Sub
            Dim ph As New POIFSFileSystem(fs)
            workBook = New HSSFWorkbook(ph)
        End Using
        If workBook.NumberOfSheets > 0 Then
            For sheetNum As Integer = 0 To workBook.NumberOfSheets - 1
                Dim sheet As HSSFSheet = workBook.GetSheetAt(sheetNum)
                Dim start As Integer = sheet.FirstRowNum
                Dim [end] As Integer = sheet.LastRowNum
                ' The FX is reset for each sheet, while `curPid` and `orderId` are declared
                ' outside the sheet loop and carry over into the next sheet.
                Dim curFX As String = ""
                ' Row 0 is always skipped as a header, whatever `FirstRowNum` is.
                For rowNum As Integer = 1 To [end]
                    If sheet.GetRow(rowNum) Is Nothing Then Continue For
                    Dim name As String = ""
                    If (sheet.GetRow(rowNum).GetCell(4) IsNot Nothing) Then
                        name = sheet.GetRow(rowNum).GetCell(4).ToString
                    End If
                    ' The name check comes first, so a row without a name also does not update the
                    ' carried FX, PID or order.
                    If name = "" Then
                        Continue For
                    End If
                    Dim classname As String = ""
                    ' A blank FX cell keeps the previous row's FX, which suits sheets where the FX
                    ' is only written on the first row of a group.
                    If (sheet.GetRow(rowNum).GetCell(0) IsNot Nothing) Then
                        If Not String.IsNullOrEmpty(sheet.GetRow(rowNum).GetCell(0).ToString) Then
                            curFX = sheet.GetRow(rowNum).GetCell(0).ToString
                        End If
                    End If
                    ' A non-blank class cell is trimmed and converted to a PID. A blank one keeps
                    ' the previous PID, which starts at 0.
                    If (sheet.GetRow(rowNum).GetCell(1) IsNot Nothing) Then
                        Dim c = sheet.GetRow(rowNum).GetCell(1).ToString
                        If Not String.IsNullOrEmpty(c) Then
                            classname = c
                            curPid = _azXmlConfig3DObj.GetCPTId(classname.Trim)
                        End If
                    End If
                    ' Column 2 text is converted to an integer. When the cell is absent or not
                    ' numeric, the previous row's order is reused.
                    If (sheet.GetRow(rowNum).GetCell(2) IsNot Nothing) Then
                        Dim orderVal As Double
                        If Double.TryParse(sheet.GetRow(rowNum).GetCell(2).ToString, orderVal) Then
                            orderId = CInt(orderVal)
                        End If
                    End If
                    Dim specialtyName = ""
                    If (sheet.GetRow(rowNum).GetCell(3) IsNot Nothing) Then
                        specialtyName = sheet.GetRow(rowNum).GetCell(3).ToString
                    End If
                    ' The order of replacements matters. "{圆括号}" is first turned into "{空格}",
                    ' which then becomes a space, so both end up as spaces. The braces are
                    ' stripped last, so an unknown token keeps its inner text: "A{空格}B{x}" becomes
                    ' "A Bx".
                    name = name.Replace("{图层}", "=")
                    name = name.Replace("{圆括号}", "{空格}")
                    name = name.Replace("{空格}", " ")
                    name = name.Replace("{回车}", vbLf)
                    name = name.Replace("{", "")
                    name = name.Replace("}", "")
                    ' ID 0 is passed for a new row.
                    row = New Proj_Calc_Template(0, curPid, curFX, specialtyName, name, orderId)
                    listCalcTemplate.Add(row)
                Next
            Next
        End If
        ' When no row qualifies, the method returns without adding anything or showing a message.
        If listCalcTemplate.Count = 0 Then Exit Sub
        For Each row In listCalcTemplate
            _projDB.AddProj_Calc_Template(row)
        Next
        RefreshCalc_TemplateData()
        MsgBox("导入完成", MsgBoxStyle.OkOnly, Nothing)
    End Sub

    ''' <summary>
    ''' Example: with 5 grid rows and a largest `orderId` of 7, the copy is named "新建配置6" and gets
    ''' `orderId` 8. Focus is then set to the handle just below the original row.
    ''' </summary>
    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopy.Click
        Dim rowHandle As Integer = gvRule.FocusedRowHandle
        Dim row As Proj_Calc_Template = gvRule.GetRow(gvRule.FocusedRowHandle)
        If row IsNot Nothing Then
            Dim maxval = _listCalc_Template.Max(Function(x) x.orderId)
            Dim rst = _projDB.AddProj_Calc_Template(row.PID, row.SpecialtyName, String.Format("新建配置{0}", gvRule.RowCount + 1), row.RuleValue, maxval + 1)
            RefreshCalc_TemplateData()
            gvRule.FocusedRowHandle = rowHandle + 1
        End If


    End Sub


    Private Sub btnExpand_Click(sender As Object, e As EventArgs) Handles btnExpand.Click
        tvwComponentList.ExpandAll()
    End Sub

    Private Sub btnCollapse_Click(sender As Object, e As EventArgs) Handles btnCollapse.Click
        tvwComponentList.CollapseAll()
    End Sub

    ''' <summary>
    ''' Imports calculation descriptions. Column 0 holds the FX, 1 the name and 2 the description. A
    ''' row is skipped only when its description is empty.
    ''' </summary>
    Private Sub btnCalcDescription_Click(sender As Object, e As EventArgs) Handles btnCalcDescription.Click
        Dim ofile As New OpenFileDialog()
        ofile.Filter = "Excel文件(.xls)|*.xls"
        ofile.Title = "选择要导入的Excel文件"
        ofile.RestoreDirectory = True
        If ofile.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If
        Dim listCalcTemplate As List(Of Proj_Calc_QD_CalcDescription) = New List(Of Proj_Calc_QD_CalcDescription)
        Dim curPid = 0
        Dim orderId = 1
        Dim row As Proj_Calc_QD_CalcDescription
        Dim workBook As HSSFWorkbook
        Using fs As New FileStream(ofile.FileName, FileMode.Open, FileAccess.Read)
            If fs.Length = 0 Then Exit Sub
            Dim ph As New POIFSFileSystem(fs)
            workBook = New HSSFWorkbook(ph)
        End Using
        If workBook.NumberOfSheets > 0 Then
            For sheetNum As Integer = 0 To workBook.NumberOfSheets - 1
                Dim sheet As HSSFSheet = workBook.GetSheetAt(sheetNum)
                Dim start As Integer = sheet.FirstRowNum
                Dim [end] As Integer = sheet.LastRowNum
                Dim curFX As String = ""
                For rowNum As Integer = 1 To [end]
                    If sheet.GetRow(rowNum) Is Nothing Then Continue For
                    Dim name As String = ""
                    ' Unlike the template import, the FX is overwritten whenever cell 0 exists,
                    ' even with empty text. It carries down only when the cell is absent.
                    If (sheet.GetRow(rowNum).GetCell(0) IsNot Nothing) Then
                        curFX = sheet.GetRow(rowNum).GetCell(0).ToString
                    End If
                    If (sheet.GetRow(rowNum).GetCell(1) IsNot Nothing) Then
                        name = sheet.GetRow(rowNum).GetCell(1).ToString
                    End If
                    Dim ItemDescription As String = ""
                    If (sheet.GetRow(rowNum).GetCell(2) IsNot Nothing) Then
                        ItemDescription = sheet.GetRow(rowNum).GetCell(2).ToString
                    End If
                    If String.IsNullOrEmpty(ItemDescription) Then
                        Continue For
                    Else
                        ' `orderId` stays 1 for every imported description, because nothing in the
                        ' loop changes it. No grid is refreshed afterwards.
                        row = New Proj_Calc_QD_CalcDescription(0, curFX, name, ItemDescription, orderId)
                        listCalcTemplate.Add(row)
                    End If
                Next
            Next
        End If
        If listCalcTemplate.Count = 0 Then Exit Sub
        For Each row In listCalcTemplate
            _projDB.AddProj_Calc_QD_CalcDescription(row)
        Next
        MsgBox("导入完成", MsgBoxStyle.OkOnly, Nothing)
    End Sub

    ''' <summary>
    ''' Fills feature rows for each PID from the local `Description.sdf` database in the startup
    ''' folder.
    ''' </summary>
    Private Sub btnMatcTZ_Click(sender As Object, e As EventArgs) Handles btnMatcTZ.Click
        Dim xdb As New SdfDB
        xdb.Open(String.Format("{0}", Application.StartupPath), "Description.sdf")
        Dim dict As New Dictionary(Of Integer, String)
        For Each xmt As Proj_Calc_QD_XMT In _projDB.GetAllProj_Calc_QD_XMTList
            ' Each PID is paired with the `fx_No` of the first feature row seen for it. That FX is
            ' the lookup key used below.
            If Not dict.ContainsKey(xmt.PID) Then
                dict.Add(xmt.PID, xmt.fx_No)
            End If
        Next
        For Each de As KeyValuePair(Of Integer, String) In dict
            ' Single quotes in the FX are doubled so that the value can sit inside the SQL string
            ' literal.
            Dim tb As DataTable = xdb.ExecuteQuerySQL($"Select tzname,tznr from com_quota_description where FX='{Replace(de.Value, "'", "''")}'")
            Dim newQD_XMTZ As List(Of Proj_Calc_QD_XMT) = _projDB.GetProj_Calc_QD_XMTList(de.Key)

            ' New rows are numbered after the existing ones: with 3 existing rows, additions get
            ' 4, 5 and so on.
            Dim orderId = newQD_XMTZ.Count
            For Each row In tb.Rows
                ' A feature whose name already exists has its content overwritten; any other
                ' feature is added as a new row.
                Dim currow = newQD_XMTZ.Where(Function(x) x.tz_Na = row("tzname")).FirstOrDefault
                If currow IsNot Nothing Then
                    currow.tz_Nr = row("tznr")
                    _projDB.EditProj_Calc_QD_XMT(currow)
                Else
                    orderId = orderId + 1
                    currow = New Proj_Calc_QD_XMT()
                    currow.PID = de.Key
                    currow.fx_No = de.Value
                    currow.tz_Na = row("tzname")
                    currow.tz_Nr = row("tznr")
                    currow.orderId = orderId
                    _projDB.AddProj_Calc_QD_XMT(currow)
                End If
            Next
        Next
        MsgBox("导入完成", MsgBoxStyle.OkOnly, Nothing)
    End Sub

    ''' <summary>
    ''' Renumbers feature rows within each PID as 1..n, in the order `GetProj_Calc_QD_XMTList`
    ''' returns them. Example: rows with IDs 10, 12 and 15 get orders 1, 2 and 3.
    ''' </summary>
    Private Sub Proj_Calc_QD_XMTAllSort()
        Dim dict As New Dictionary(Of Integer, String)
        For Each xmt As Proj_Calc_QD_XMT In _projDB.GetAllProj_Calc_QD_XMTList
            If Not dict.ContainsKey(xmt.PID) Then
                dict.Add(xmt.PID, xmt.fx_No)
            End If
        Next


        Dim orderId = 1
        Dim newQD_XMTZorder As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
        For Each de As KeyValuePair(Of Integer, String) In dict
            Dim newQD_XMTZ As List(Of Proj_Calc_QD_XMT) = _projDB.GetProj_Calc_QD_XMTList(de.Key)
            orderId = 1
            ' The map is cleared and reused for each PID, so each call to
            ' `EditProj_Calc_QD_XMTSort` carries one group only. `Add` requires the IDs within a
            ' group to be unique.
            newQD_XMTZorder.Clear()
            For Each row In newQD_XMTZ
                newQD_XMTZorder.Add(row.ID, orderId)
                orderId = orderId + 1
            Next
            _projDB.EditProj_Calc_QD_XMTSort(newQD_XMTZorder)
        Next
        MsgBox("导入完成", MsgBoxStyle.OkOnly, Nothing)
    End Sub
    Private Sub btnTZSort_Click(sender As Object, e As EventArgs) Handles btnTZSort.Click
        Proj_Calc_QD_XMTAllSort()
    End Sub

    ''' <summary>
    ''' Opens the rule checker without blocking this form, passing it this form's document manager
    ''' and configuration.
    ''' </summary>
    Private Sub btnCheckRule_Click(sender As Object, e As EventArgs) Handles btnCheckRule.Click
        Dim ruleCheckFrm As RuleCheckFrm = New RuleCheckFrm()
        ruleCheckFrm.Owner = Me
        ruleCheckFrm.ProjectDocumentManager = Me.ProjectDocumentManager
        ruleCheckFrm.AzXmlConfig3DObj = Me.AzXmlConfig3DObj
        ruleCheckFrm.Show(Me)
    End Sub


    ''' <summary>
    ''' Swaps the `orderId` values of the focused row and the row above it, then reloads and moves
    ''' focus so that it follows the row. Example: if the focused row has order 4 and the row above
    ''' has 3, they become 3 and 4. Rows that share an order value stay unchanged.
    ''' </summary>
    Private Sub btnXMTMoveUp_Click(sender As Object, e As EventArgs) Handles btnXMTMoveUp.Click
        If gvXmtz.RowCount < 2 OrElse gvXmtz.FocusedRowHandle = 0 Then
            Exit Sub
        Else
            Dim tranRowID = gvXmtz.FocusedRowHandle - 1
            Dim curRow As Proj_Calc_QD_XMT = gvXmtz.GetRow(gvXmtz.FocusedRowHandle)
            Dim downRow As Proj_Calc_QD_XMT = gvXmtz.GetRow(tranRowID)
            Dim dict As New Dictionary(Of Integer, Integer)
            dict.Add(curRow.ID, downRow.orderId)
            dict.Add(downRow.ID, curRow.orderId)
            _projDB.EditProj_Calc_QD_XMTSort(dict)
            RefreshCalc_QD_XMTData()
            gvXmtz.FocusedRowHandle = tranRowID
        End If
    End Sub

    ''' <summary>
    ''' Mirror of move-up: the focused row swaps its order with the row below. Nothing happens when
    ''' the last handle is focused.
    ''' </summary>
    Private Sub btnXMTMoveDown_Click(sender As Object, e As EventArgs) Handles btnXMTMoveDown.Click
        If gvXmtz.RowCount < 2 OrElse gvXmtz.RowCount - 1 = gvXmtz.FocusedRowHandle Then
            Exit Sub
        Else
            Dim tranRowID = gvXmtz.FocusedRowHandle + 1
            Dim curRow As Proj_Calc_QD_XMT = gvXmtz.GetRow(gvXmtz.FocusedRowHandle)
            Dim downRow As Proj_Calc_QD_XMT = gvXmtz.GetRow(tranRowID)
            Dim dict As New Dictionary(Of Integer, Integer)
            dict.Add(curRow.ID, downRow.orderId)
            dict.Add(downRow.ID, curRow.orderId)
            _projDB.EditProj_Calc_QD_XMTSort(dict)
            RefreshCalc_QD_XMTData()
            gvXmtz.FocusedRowHandle = tranRowID
        End If
    End Sub

    ''' <summary>
    ''' Opens the recover dialog modally with this form as its owner.
    ''' </summary>
    Private Sub btnRecover_Click(sender As Object, e As EventArgs) Handles btnRecover.Click

        Dim ruleRecoverFrm As RuleRecoverFrm = New RuleRecoverFrm()
        ruleRecoverFrm.Owner = Me
        ruleRecoverFrm.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Copies calculation rules back from the system database for the current `BillProvince`. When
    ''' `isAll` is True the whole province is copied. Otherwise only the rules identified by the
    ''' selected tree node's parent text and its Tag are copied.
    ''' </summary>
    Friend Sub RecverData(ByVal isAll As Boolean)
        If isAll Then
            _projDB.ImputCalcRuleSysDbByDb(CommInit.GetSystemDB(), mProjectDocumentManager.BillQuotaManager.BillProvince.ToString())
        Else
            Dim treeNode As TreeNode = Me.tvwComponentList.SelectedNode
            ' A missing selection or a root node ends the method before any copy or refresh.
            If treeNode Is Nothing OrElse treeNode.Level = 0 Then
                Exit Sub
            End If

            Dim parentName = treeNode.Parent.Text
            Dim tag As String = treeNode.Tag
            Call _projDB.ImputCalcRuleSysDbByDb(CommInit.GetSystemDB(), mProjectDocumentManager.BillQuotaManager.BillProvince.ToString(), parentName, tag)
        End If

        ' All three grids are reloaded after a restore.
        RefreshCalc_TemplateData()
        RefreshTemplate_DetailData()
        RefreshQDAndQD_XMTZ()
    End Sub
End Class
