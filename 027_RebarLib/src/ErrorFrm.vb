' Shows a list of rebar errors in a grouped grid, lets the user jump to an erroneous element in
' the Revit view, exports the list to an .xls workbook, and stores or reloads the list through the
' Table_Rebar_error database table. InitData must run before the form loads, because ErrorFrm_Load
' builds the grid's DataTable from ListError. ExpReport and the export handler share newdt, so the
' export writes whatever rows the last load produced. The shared IsOpen flag is true from load
' until the form closes.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RebarEngine
Imports RebarFunc
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports System.Drawing.Printing
Imports RebarLib.ReportBase
Public Class ErrorFrm
    ''' <summary>
    ''' Report wrapper whose Init fills the workbook already assigned to the inherited workbook
    ''' field from a DataTable; it returns False, and nothing is written, when SetStyle fails.
    ''' </summary>
    Private Class ErrReport
        Inherits ReportBase
        Sub New()
            MyBase.New()
        End Sub
        Public Function Init(newdt As DataTable) As Boolean
            SetFields()
            If SetStyle(workbook) = False Then Return False
            ExpLeveData(newdt, workbook)
            Return True
        End Function
    End Class
    ''' <summary>
    ''' One error entry, optionally tied to a model element. Name and Id fall back to "" and 0 when
    ''' there is no element, and Level and BelongingTo stay empty strings unless set elsewhere.
    ''' </summary>
    Private Class ErrorMark
        Public ReadOnly Property Elm As Element
        Public ReadOnly Property Describe As String
        Public ReadOnly Property ClassName As String
        Public ReadOnly Property BelongingTo As String = ""
        Public ReadOnly Property Level As String

        Public ReadOnly Property Name As String
            Get
                If Elm IsNot Nothing Then
                    Return Elm.Name
                End If
                Return ""
            End Get
        End Property
        Public ReadOnly Property Id As Integer
            Get
                If Elm IsNot Nothing Then
                    Return Elm.Id.IntegerValue
                End If
                Return 0
            End Get
        End Property

        Public Sub New(pDescribe As String, pClassName As String)
            ClassName = pClassName
            Describe = pDescribe
            Level = ""
        End Sub
    End Class
    ''' <summary>
    ''' Shared across instances: set in ErrorFrm_Load and cleared in the FormClosed handler.
    ''' </summary>
    Public Shared IsOpen As Boolean

    Private ListError As New List(Of ErrorMark)
    Private commandData1 As ExternalCommandData
    Private doc As Document = Nothing
    Private newdt As New DataTable
    ''' <summary>
    ''' Converts stored error records into ErrorMark entries and replaces ListError wholesale.
    ''' Records with Id 0 become element-less entries. Nonzero ids are looked up in PubModule.m_doc
    ''' rather than the doc field, and records whose element is not found are dropped silently.
    ''' </summary>
    Public Sub InitData(cmdData As ExternalCommandData, list As List(Of ErrorData))
        commandData1 = cmdData
        doc = commandData1.Application.ActiveUIDocument.Document
        Dim temp As New List(Of ErrorMark)
        For Each MK As ErrorData In list
            Dim errormk As ErrorMark
            If MK.Id = 0 Then
                errormk = New ErrorMark(MK.Describe, MK.ClassName)
            Else
                Dim E = PubModule.m_doc.GetElement(New ElementId(MK.Id))
                If E Is Nothing Then
                    Continue For
                End If
                errormk = New ErrorMark(E, MK.Describe, 0)
            End If
            temp.Add(errormk)
        Next
        ListError = temp
    End Sub
    Private Sub ErrorFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        IsOpen = True
        newdt = New DataTable
        newdt.Columns.Add(GridColumn0.FieldName, GetType(Integer))
        newdt.Columns.Add(GridColumn8.FieldName, GetType(String))
        newdt.Columns.Add(GridColumn1.FieldName, GetType(String))
        newdt.Columns.Add(GridColumn2.FieldName, GetType(String))
        newdt.Columns.Add(GridColumn3.FieldName, GetType(String))
        newdt.Columns.Add(GridColumn7.FieldName, GetType(String))
        newdt.Columns.Add(GridColumn4.FieldName, GetType(String))
        newdt.Columns.Add(GridColumn5.FieldName, GetType(String))
        newdt.Columns.Add(GridColumn6.FieldName, GetType(String))

        ' isEmpty is never changed below, so the condition at the end of this method is always
        ' true and the groups are always expanded.
        Dim isEmpty As Boolean = False
        Dim ae As New Collection

        Dim TempDic As New Dictionary(Of String, ErrorMark)
        Dim TempDic_linebar As New Dictionary(Of String, ErrorMark)
        Dim TempDic_Marco As New Dictionary(Of String, ErrorMark)
        Dim TempDic_Other As New Dictionary(Of String, ErrorMark)
        ' Splits errors into four buckets by the element's class-name property, tested in order,
        ' so a name containing both "RebarPoint" and "RebarLine" lands in the point bucket. Within
        ' a bucket only the first error per element id is kept. Element-less errors go to the
        ' other bucket keyed by their list index, so an index key such as "5" can collide with an
        ' element id "5", and whichever comes second is skipped.
        For i As Integer = 0 To ListError.Count - 1
            Dim error_mark = ListError(i)
            If error_mark.Elm Is Nothing Then
                TempDic_Other.Add(i.ToString(), error_mark)
                Continue For
            End If
            Dim keyid As String = error_mark.Elm.Id.ToString()
            Dim classname As String = RevitLib.RevitDBOClass.GetPropertyValue(error_mark.Elm, Tag_classname, PubModule.m_doc)
            If classname.Contains("RebarPoint") Then
                If TempDic.ContainsKey(keyid) Then
                    Continue For
                End If
                TempDic.Add(keyid, error_mark)
            ElseIf classname.Contains("RebarLine") Then
                If TempDic_linebar.ContainsKey(keyid) Then
                    Continue For
                End If
                TempDic_linebar.Add(keyid, error_mark)
            ElseIf classname.Contains("MacroBar") Then
                If TempDic_Marco.ContainsKey(keyid) Then
                    Continue For
                End If
                TempDic_Marco.Add(keyid, error_mark)
            Else
                If TempDic_Other.ContainsKey(keyid) Then
                    Continue For
                End If
                TempDic_Other.Add(keyid, error_mark)
            End If
        Next
        ' j is the running row serial shared by all buckets, and q counts non-empty buckets. With
        ' 3 point errors and 2 line errors, rows are numbered 1–5, j ends at 6 and q at 2.
        Dim j = 1
        Dim q = 0
        EachCol(j, TempDic, newdt, q)
        EachCol(j, TempDic_linebar, newdt, q)
        EachCol(j, TempDic_Marco, newdt, q)
        EachCol(j, TempDic_Other, newdt, q)
        GridErrorControl.DataSource = newdt
        If Not isEmpty OrElse (j <= 8 Or q = 0) Then
            ExpandButton_Click(New Object, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Appends one grid row per bucket entry, in dictionary order. j and q are passed ByRef so
    ''' numbering continues across successive calls. Element-less entries take their name and id
    ''' from the ErrorMark fallbacks ("" and 0).
    ''' </summary>
    Private Sub EachCol(ByRef j As Integer, tempDic As Dictionary(Of String, ErrorMark), ByRef newdt As DataTable, ByRef q As Integer)
        If tempDic IsNot Nothing AndAlso tempDic.Count > 0 Then
            q += 1
        End If

        For Each ks As KeyValuePair(Of String, ErrorMark) In tempDic
            Dim MK = ks.Value
            Dim rowDat As DataRow = Nothing
            rowDat = newdt.NewRow
            rowDat(GridColumn4.FieldName) = ""
            rowDat(GridColumn0.FieldName) = CStr(j)
            rowDat(GridColumn8.FieldName) = MK.Level
            rowDat(GridColumn1.FieldName) = MK.ClassName
            If MK.Elm Is Nothing Then
                rowDat(GridColumn2.FieldName) = MK.Name
                rowDat(GridColumn3.FieldName) = MK.Id
            Else
                rowDat(GridColumn2.FieldName) = MK.Elm.Name
                rowDat(GridColumn3.FieldName) = MK.Elm.Id.IntegerValue
            End If
            rowDat(GridColumn7.FieldName) = MK.Describe
            newdt.Rows.Add(rowDat)
            j += 1
        Next
    End Sub

    ''' <summary>
    ''' When no row is focused, id keeps the sentinel -1000000, and the method returns as soon as no
    ''' element is found for the id.
    ''' </summary>
    Private Sub GridErrorControl_DoubleClick(sender As Object, e As EventArgs) Handles GridErrorControl.DoubleClick

        Dim onRowSource = CType(GridView1.GetFocusedRow(), DataRowView)
        Dim id As Integer = -1000000
        If onRowSource IsNot Nothing Then
            id = CInt(onRowSource.Row(GridColumn3.FieldName))
        End If
        Dim elm = doc.GetElement(New ElementId(id))
        If elm Is Nothing Then
            Return
        End If
        ' Centres the view on the element, selects it in Revit, then refocuses the first grid row
        ' whose id column matches. A row is found only if the element was not filtered out of the
        ' grid.
        RevitLib.RevitClass.CenterInView(commandData1.Application.ActiveUIDocument, elm, 5.0)
        RevitLib.RevitVersionClass.SetSelectElemId(commandData1.Application.ActiveUIDocument, New ElementId(id))
        GridView1.ClearSelection()
        For j As Integer = 0 To GridView1.RowCount - 1
            Dim cnt As Integer = CInt(GridView1.GetRowCellValue(j, GridColumn3.FieldName))
            If cnt = id Then
                GridView1.FocusedRowHandle = j
                Exit For
            End If
        Next
    End Sub

    Private Sub ExpandButton_Click(sender As Object, e As EventArgs) Handles ExpandButton.Click
        If GridView1 Is Nothing Then
            Return
        End If
        GridView1.ExpandAllGroups()
    End Sub

    Private Sub CollapseButton_Click(sender As Object, e As EventArgs) Handles CollapseButton.Click
        If GridView1 Is Nothing Then
            Return
        End If
        GridView1.CollapseAllGroups()
    End Sub

    ''' <summary>
    ''' Export requires a saved project, because the dialog's initial folder is taken from
    ''' doc.PathName.
    ''' </summary>
    Private Sub ExprotButton_Click(sender As Object, e As EventArgs) Handles ExprotButton.Click
        If doc.PathName.Length = 0 Then
            MessageBox.Show("当前文件尚未保存，请保存后再导出列表", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim FileName As String = doc.Title
        If FileName.Contains(".rvt") Then
            FileName = FileName.Replace(".rvt", "")
        End If
        Dim save_dialog As New SaveFileDialog
        save_dialog.Filter = FileName + "错误报告 | *.xls"
        save_dialog.DefaultExt = "*.xls"
        save_dialog.Title = "请选择导出的文件位置与文件名"
        save_dialog.FileName = FileName + "错误报告表"
        ' Keeps the folder up to and including the last backslash, e.g. "D:\proj\a.rvt" gives
        ' "D:\proj\".
        save_dialog.InitialDirectory = doc.PathName.Substring(0, doc.PathName.LastIndexOf("\") + 1)
        If save_dialog.ShowDialog() = DialogResult.Cancel Then Return
        FileName = save_dialog.FileName

        ' The workbook must be attached to the report before Init, since Init styles and fills
        ' rp.workbook.
        Dim rp As New ErrReport
        Dim workbook As New HSSFWorkbook()
        rp.workbook = workbook

        Dim printerDoc As New PrintDocument

        rp.ProjectName = "错误报告表"
        Dim isok = rp.Init(newdt)
        If isok = False Then Return
        ' Only IOException is caught here, such as when the target file is open elsewhere or not
        ' writable. Other exceptions propagate to the caller.
        Try
            Dim fs As New IO.FileStream(FileName, System.IO.FileMode.Create)
            workbook.Write(fs)
            fs.Close()
            fs.Dispose()
            fs = Nothing
            MessageBox.Show("导出表格成功！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As IOException
            MessageBox.Show("导出表格失败, 原因可能是:" + vbCrLf + "1、打开重名文件" + vbCrLf + "2、没有写入权限" + vbCrLf + "3、其他异常", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Removes every row of Table_Rebar_error. The shared parameter list is cleared first so
    ''' parameters left from a previous call are not sent.
    ''' </summary>
    Public Sub DelGj_compute_errorlist()
        Dim strExec As String = "DELETE FROM Table_Rebar_error"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(strExec, True, "", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Writes each entry in ListError as its own INSERT. A failed insert shows a message and the
    ''' loop moves on, and only exceptions reach the catch. strExec stays empty, so that message
    ''' shows just "--" and the exception text.
    ''' </summary>
    Public Sub SaveGj_compute_errorlist()
        Dim strExec As String = ""
        Try
            For Each MK In ListError
                AddErrorToDB(MK)
            Next
        Catch ex As Exception
            MessageBox.Show(strExec & "--" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The nine positional parameters must stay in the same order as the column list. Level,
    ''' ClassName, Name, Id and Describe fill Level, Type, Element, id and Remark. pc2, qzbh and qzm
    ''' get empty strings, and the Describe column receives BelongingTo.
    ''' </summary>
    Private Shared Sub AddErrorToDB(MK As ErrorMark)
        Dim strExec As String = "INSERT INTO Table_Rebar_error (Level,Type,Element,id,Remark, pc2,qzbh, qzm,Describe)" & " values(?,?,?,?,?,?,?,?,?)"
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(MK.Level, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(MK.ClassName, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(MK.Name, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(MK.Id, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(MK.Describe, Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(MK.BelongingTo, Nothing, Nothing, Nothing)
        If SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(strExec, True, "", CommandType.Text) = False Then
            MsgBox("范围条件添加失败!")
            Return
        End If
    End Sub

    ''' <summary>
    ''' Reads rows back by column position rather than name: 0 is the id, 1 is the type and 9 is the
    ''' description. Rows with an empty id or a non-empty column 11 are skipped. Level and element
    ''' name are read but not passed on, and each record is rebuilt with the two trailing values set
    ''' to 0.
    ''' </summary>
    Public Function GetGj_compute_errorlist() As List(Of ErrorData)
        Dim rt As New List(Of ErrorData)
        Dim strExec As String = "SELECT * FROM Table_Rebar_error"
        Dim allCode As New DataSet
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(strExec, allCode, Nothing)
        If allCode Is Nothing Or allCode.Tables.Count = 0 Then
            Return rt
        End If

        For Each dr As DataRow In allCode.Tables(0).Rows
            Dim sqlid = dr(0).ToString()
            If sqlid = "" Then
                Continue For
            End If
            Dim id As Integer = CInt(sqlid)
            Dim levelName As String = dr(10).ToString()
            Dim typeName As String = dr(1).ToString()
            Dim elementName As String = dr(3).ToString()
            Dim describeName As String = dr(9).ToString()
            Dim BelongingTo = dr(11).ToString()
            If BelongingTo <> "" Then
                Continue For
            End If
            Dim da As New ErrorData(id, describeName, typeName, 0, 0)
            rt.Add(da)
        Next
        Return rt
    End Function

    Private Sub ErrorFrm_FormClosing(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        IsOpen = False
    End Sub

    ''' <summary>
    ''' Clears the database table and the in-memory list, then reruns the load handler directly so
    ''' the grid is rebuilt with no rows.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        DelGj_compute_errorlist()
        ListError = New List(Of ErrorMark)()
        ErrorFrm_Load(Nothing, Nothing)
    End Sub
End Class
