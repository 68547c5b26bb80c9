' Compares quantity-calculation results held in SQL Server Compact (.sdf) databases, shows them in
' a grid beside a "gold" standard set, and lets the user edit, export and import that standard
' while locating the matching Revit elements. Init must receive the Revit documents before the
' form loads, because Load calls BindData, which builds a tree from the g_db result table and
' fills colData with origin text mapped to semicolon-separated element ids. btnSeek_Click reads
' the res.sdf beside the model into m_colResult1 and m_colStanderResult, both keyed by component
' id joined with count item id, and binds a ten-column table whose column indices the filter, edit
' and copy handlers all depend on. btn_Check_Click instead compares two databases chosen by
' btnSelectFirst and btnSelectSecond and binds a nine-column table. Edits to column 8, single or
' bulk through btnCopyAll, update m_colStanderResult and write the same change through g_db.
Imports CPTCalc.RevitLibrary
Imports System.Data.SqlServerCe
Imports SqlDbOperating
Imports RevitLib
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.POIFS.FileSystem
Imports System.IO


Public Class ResultComparisonFrm_V1

	''' <summary>
	''' Holds the single open instance: InitForm creates it on first use, and FormClosed sets it
	''' back to Nothing so the next InitForm call builds a new form.
	''' </summary>
	Public Shared s_from As ResultComparisonFrm_V1
	Public Shared typeName As String = ""                     'Action名称

	''' <summary>
	''' Keyed by origin text (fOrigin), with the semicolon-separated element id string (fName) as
	''' the value; BindData fills it, and the tree click and the filter combo read it.
	''' </summary>
	Private colData As New Collection
	Private uiDoc As UIDocument
	Private doc As Document
	''' <summary>
	''' Last node selected in the tree, set in AfterSelect; the filter combo and the tree's mouse
	''' enter and leave handlers use it.
	''' </summary>
	Private selctedNode As TreeNode

	''' <summary>
	''' While False, dgvData_CellValueChanged ignores edits; btnCopyAll sets it False for its bulk
	''' pass so that its own cell assignments do not each start a second database write.
	''' </summary>
	Private isSingleLineChange As Boolean = True
	Private pathDbBefore As String                                '第一个数据库路径
	Private pathDBAfter As String                                 '第二个数据库路径
	Private num As Integer = 1000

	Public Delegate Sub TimerTick(ByVal sender As Object, ByVal e As EventArgs)
	Private IsChecking As Boolean                                 '是否在检测
	''' <summary>
	''' True makes btn_Check and btnSeek read t_result_8022, False makes them read t_result_8021;
	''' the two checkboxes below set it.
	''' </summary>
	Private isSWL As Boolean = False                              '是否考虑上方无筋

	''' <summary>
	''' Distinct component ids from the last btnSeek load, keyed by the id text.
	''' </summary>
	Private m_colID As New Collection                             '存放每个构件的id集合
	''' <summary>
	''' Key is fid text followed directly by count item id text, e.g. fid "123" and item "45" give
	''' "12345"; when a key repeats, only the first row is kept.
	''' </summary>
	Private m_colResult1 As New Collection                        '存放老版本计算结果集合
	''' <summary>
	''' Same key form as m_colResult1; loaded from t_result_8032 and kept in step with the database
	''' by the cell-edit and copy-all handlers.
	''' </summary>
	Private m_colStanderResult As New Collection                  '存放酒现场最终依据结果集合


	''' <summary>
	''' 初始化
	''' </summary>
	''' <returns></returns>
	Public Shared Function InitForm() As ResultComparisonFrm_V1
		' Creates the form only when no instance is open, so repeated calls return the same
		' window.
		If (s_from Is Nothing) Then
			s_from = New ResultComparisonFrm_V1()
		End If

		Return s_from
	End Function

	''' <summary>
	''' 初始化
	''' </summary>
	''' <param name="iUIdoc"></param>
	''' <param name="iDoc"></param>
	''' <remarks></remarks>
	Public Sub Init(ByVal iUIdoc As UIDocument, ByVal iDoc As Document)
		' Both references must be set before the form loads, because BindData and the tree
		' handlers look up elements through doc.
		uiDoc = iUIdoc
		doc = iDoc

	End Sub


	Private Sub ResultComparisonFrm_V1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
		' Releasing the shared reference lets InitForm create a fresh form after this one closes.
		s_from = Nothing
	End Sub

	''' <summary>
	''' 绑定数据
	''' </summary>
	Private Sub BindData()
		Dim ds As DataSet = Nothing
		Dim sql As String = ""

		'查询所有的设计 
		sql = "select `fId`,`fName`,`fOrigin`  from  t_result_calcResult"

		' Every g_db call in this form clears the shared parameter list first, because the SQL
		' text is passed in complete.
		g_db.SqlParameters.Clear()
		' The tree is filled only when the query reports success and returns rows.
		If g_db.QueryInterfacePara(sql, ds, "") Then
			If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
				ds.Dispose()
				ds = Nothing
				Return
			End If

			' The tree has three levels: the root at level 0, origins at level 1 and elements at
			' level 2. The click handler and the filter combo read node levels on that basis.
			Dim root As TreeNode = tvData.Nodes.Add("当前视图貌似选中")

			For Each row As DataRow In ds.Tables(0).Rows
				' Rows with a null name or origin, or with an origin already added, are skipped.
				' This keeps colData keys unique, since Collection.Add throws on a duplicate key,
				' and the first id list for an origin is the one kept.
				If IsDBNull(row("fName")) = False AndAlso IsDBNull(row("forigin")) = False AndAlso colData.Contains(CStr(row("forigin"))) = False Then
					colData.Add(row("fName"), CStr(row("forigin")))

					Dim pNode As New TreeNode
					pNode.Text = CStr(row("forigin"))
					pNode.Tag = row("forigin") + "|" + row("fName")
					root.Nodes.Add(pNode)

					' fName is a semicolon list of element ids; "101;205;" splits into "101",
					' "205" and a trailing "" that the next check skips.
					Dim lstID() As String = row("fName").ToString().Split(";"c)

					Dim element As Element = Nothing
					For Each curID In lstID
						If curID Is Nothing OrElse curID.Length = 0 Then Continue For

						' CInt throws on text that is not a number, which ends BindData with the
						' tree only partly built.
						element = doc.GetElement(New ElementId(CInt(curID)))
						' Ids with no element in this document, or id -1, get no child node, so an
						' origin can show fewer children than it has ids.
						If element IsNot Nothing AndAlso element.Id.IntegerValue <> -1 Then
							Dim cNode As New TreeNode
							cNode.Text = element.Name
							cNode.Tag = element.Name + "|" + element.Id.IntegerValue.ToString()
							pNode.Nodes.Add(cNode)
						End If

					Next
				End If

			Next

			root.ExpandAll()

			ds.Dispose()
			ds = Nothing
		End If


	End Sub

	''' <summary>
	''' 窗体加载
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub ResultComparisonFrm_V1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		' Builds the tree first; the grid stays empty until btnSeek or btn_Check runs.
		BindData()
		dgvData.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
		' Adds Ctrl+C and Ctrl+V handling for grid cells.
		AddHandler dgvData.KeyDown, AddressOf KeyDownEvent

	End Sub

	''' <summary>
	''' 选择第一个数据库文件
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub btnSelectFirst_Click(sender As Object, e As EventArgs) Handles btnSelectFirst.Click

		' Clears the grid so results from an earlier comparison are not shown after a new source
		' is picked.
		Me.dgvData.Rows.Clear()

		Try
			Dim pathFD As OpenFileDialog = New OpenFileDialog()
			pathFD.FilterIndex = 1
			pathFD.InitialDirectory = "C:\"
			pathFD.Filter = "(*.sdf)|*.sdf|所有文件(*.*)|*.*"

			If pathFD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
				' Only btn_Check_Click reads this path. If the dialog is cancelled or throws, the
				' previous value is kept.
				pathDbBefore = pathFD.FileName

				If pathDbBefore.Length > 0 Then
					MsgBox("第一个数据库文件路径设置完成", vbInformation, "提示")
				End If
			End If

		Catch ex As Exception
			MsgBox("第一个数据库文件路径设置失败", vbInformation, "提示")
		End Try

	End Sub

	''' <summary>
	''' 选择第二个数据库文件
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub btnSelectSecond_Click(sender As Object, e As EventArgs) Handles btnSelectSecond.Click

		Try
			' The second database is the res.sdf next to the open model. For "D:\proj\a.rvt",
			' LastIndexOf finds the last backslash, the substring keeps "D:\proj\" and the result
			' is "D:\proj\res.sdf". The file is not checked for existence. An unsaved model has an
			' empty PathName and gets the manual-setting message instead.
			Dim path = doc.PathName

			If path IsNot Nothing AndAlso path.Length > 0 Then
				pathDBAfter = path.Substring(0, path.LastIndexOf("\") + 1) + "res.sdf"

				If pathDBAfter.Length > 0 Then
					MsgBox("第一个数据库文件路径设置完成", vbInformation, "提示")
				End If
			Else
				MsgBox("无法自动获取第二个数据库文件路径，请尝试手动设置", vbInformation, "提示")
			End If

		Catch ex As Exception
			MsgBox("无法自动获取第二个数据库文件路径，请尝试手动设置", vbInformation, "提示")

		End Try

	End Sub

	''' <summary>
	''' 导出excel
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub btnExportExcel_Click(sender As Object, e As EventArgs) Handles btnExportExcel.Click
		Dim FileName As String = String.Empty
		Dim path As String = String.Empty

		Dim savefiledialog As SaveFileDialog = New SaveFileDialog()
		With savefiledialog
			.DefaultExt = "xls"
			.FileName = FileName
			.Filter = "Office(*.xls)|*.xls"
		End With

		' A cancelled dialog leaves FileName empty, so the method returns before building a
		' workbook.
		savefiledialog.ShowDialog()
		path = savefiledialog.FileName

		If String.IsNullOrEmpty(path) Then
			Return
		End If


		' The grid check comes after the file dialog, so the user picks a path before learning
		' that there is nothing to export.
		If Me.dgvData.Rows.Count = 0 Then
			MsgBox("请先进行比对计算", vbInformation, "提示")
			Return
		End If

		Dim book As HSSFWorkbook = New HSSFWorkbook()
		Dim sheet As HSSFSheet = book.CreateSheet("比对结果")

		sheet.PrintSetup.Landscape = False
		sheet.PrintSetup.PaperSize = 8

		' &P and &N are Excel footer codes for the current page and the page count.
		sheet.Footer.Right = "第&P页/共&N页"
		' NPOI column widths are in 1/256 of a character, so 8 * 256 is about eight characters.
		sheet.SetColumnWidth(0, 8 * 256)
		sheet.SetColumnWidth(1, 15 * 256)
		sheet.SetColumnWidth(2, 15 * 256)
		sheet.SetColumnWidth(3, 30 * 256)
		sheet.SetColumnWidth(4, 50 * 256)
		sheet.SetColumnWidth(5, 8 * 256)
		sheet.SetColumnWidth(6, 50 * 256)
		sheet.SetColumnWidth(7, 8 * 256)


		Dim row As HSSFRow = sheet.CreateRow(0)
		Dim cell As HSSFCell = Nothing

		' Row 0 holds the grid headers; data rows start at sheet row 1.
		For i = 0 To dgvData.ColumnCount - 1
			cell = row.CreateCell(i)
			cell.SetCellValue(dgvData.Columns(i).HeaderText)
		Next

		ProgressBar1.Maximum = 100
		ProgressBar1.Value = 0
		ProgressBar1.Visible = True

		' Progress step per cell. With 11 rows and 10 columns this is 100 / (10 * 9), about 1.11.
		' ProgressBar.Value is an Integer, so each step adds the rounded value 1, and the clamp
		' below keeps the value at or below Maximum.
		Dim num As Double = 100 / ((dgvData.Rows.Count - 1) * (dgvData.ColumnCount - 1))

		Dim newrow As HSSFRow = Nothing
		For i = 0 To dgvData.Rows.Count - 1
			newrow = sheet.CreateRow(i + 1)

			For j = 0 To dgvData.ColumnCount - 1
				cell = newrow.CreateCell(j)

				' Empty cells are written as the number 0; all others are written as text, so
				' numeric values reach Excel as strings.
				If dgvData.Rows(i).Cells(j).Value Is Nothing Then
					cell.SetCellValue(0)
				Else
					cell.SetCellValue(dgvData.Rows(i).Cells(j).Value.ToString())
				End If

				If ProgressBar1.Value + num <= ProgressBar1.Maximum Then
					ProgressBar1.Value += num
				Else
					ProgressBar1.Value = ProgressBar1.Maximum
				End If
				' Lets the form repaint the bar while the loop runs on the UI thread.
				Application.DoEvents()

			Next
		Next

		ProgressBar1.Value = ProgressBar1.Maximum

		'写入到客户端  
		If path.Length <> 0 Then
			Try
				' FileMode.Create overwrites an existing file. Any exception, for example a file
				' held open in Excel, gives the failure message.
				Dim file As FileStream = New FileStream(path, FileMode.Create)
				book.Write(file)
				file.Close()
				book.Close()
				file = Nothing
				MsgBox("导出成功", vbInformation, "提示")

			Catch ex As Exception
				MsgBox("导出失败:未关闭目标文件,或文件正被使用", vbInformation, "提示")

			End Try
		End If

		ProgressBar1.Visible = False
	End Sub


	''' <summary>
	''' 上方无筋模式改变
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub chkSWL_CheckedChanged(sender As Object, e As EventArgs) Handles chkSWL.CheckedChanged
		' The two checkboxes behave as a pair: checking one unchecks the other. Unchecking a box
		' directly leaves isSWL at its last value.
		If chkSWL.Checked Then
			isSWL = True
			chkQDDE.Checked = False
		End If

	End Sub

	''' <summary>
	''' 全筋模式改变
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub chkQDDE_CheckedChanged(sender As Object, e As EventArgs) Handles chkQDDE.CheckedChanged
		' Mirror of chkSWL_CheckedChanged. When it unchecks chkSWL, that handler runs but does
		' nothing, because its box is then unchecked.
		If chkQDDE.Checked Then
			isSWL = False
			chkSWL.Checked = False
		End If

	End Sub

	''' <summary>
	''' 过滤模式改变
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub cboxSelect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboxSelect.SelectedIndexChanged
		' There is nothing to filter until a load or comparison has filled the grid.
		If Me.dgvData.Rows.Count = 0 Then Return

		Dim selctNode As TreeNode = Nothing

		' A level-2 element node is replaced by its origin parent. The root or no selection leaves
		' selctNode as Nothing, and every row is then considered.
		If selctedNode IsNot Nothing Then
			If selctedNode.Level = 1 Then
				selctNode = selctedNode
			ElseIf selctedNode.Level = 2 Then
				selctNode = selctedNode.Parent
			End If
		End If


		' Suspending the binding lets rows be hidden, including the row at the currency manager's
		' current position, which a bound grid otherwise refuses to hide.
		Dim currencyManager1 As CurrencyManager = CType(Me.BindingContext(Me.dgvData.DataSource), CurrencyManager)
		currencyManager1.SuspendBinding()

		' The combo text chooses the rule. "过滤显示" keeps changed rows, "全部显示" and every other text
		' show rows by id membership alone.
		Select Case cboxSelect.Text
			Case "过滤显示"
				If selctNode IsNot Nothing Then
					' An origin missing from colData leaves the visibility of every row unchanged.
					If colData.Contains(selctNode.Text) = False Then
						Exit Select
					End If

					Dim ids As String = CStr(colData(selctNode.Text))
					Dim colId() As String = Nothing
					If ids IsNot Nothing AndAlso ids.Length > 0 Then
						' Dropping the trailing semicolon avoids an empty id: "101;205;" becomes
						' "101;205" and splits into "101" and "205".
						If ids.EndsWith(";") Then
							ids = ids.Substring(0, ids.Length - 1)
						End If

						colId = ids.Split(";"c)
					End If

					' With no ids for the origin, every row is shown.
					If colId Is Nothing OrElse colId.Length = 0 Then
						For i As Integer = 0 To Me.dgvData.Rows.Count - 1
							Me.dgvData.Rows(i).Visible = True
						Next
						Exit Select

					Else
						For i As Integer = 0 To Me.dgvData.Rows.Count - 1
							Dim flag As Boolean = False

							For Each id In colId
								' Column 0 holds the component id and is compared as text with
								' each id of the origin.
								If Me.dgvData.Rows(i).Cells(0).Value = id Then
									flag = True
									Exit For
								End If
							Next

							If flag Then
								' For a row of the origin: it is shown if either quantity (column
								' 6 or 8) is empty, and hidden if either is zero. Otherwise it is
								' shown only when they differ. For example, "12.5" against "12.5"
								' is hidden, while "12.5" against "13" is shown.
								If Me.dgvData.Rows(i).Cells(8).Value = "" OrElse Me.dgvData.Rows(i).Cells(6).Value = "" Then
									Me.dgvData.Rows(i).Visible = True

								Else
									If CDbl(Me.dgvData.Rows(i).Cells(8).Value) = 0 OrElse CDbl(Me.dgvData.Rows(i).Cells(6).Value) = 0 Then
										Me.dgvData.Rows(i).Visible = False
									Else
										If CDbl(Me.dgvData.Rows(i).Cells(8).Value) - CDbl(Me.dgvData.Rows(i).Cells(6).Value) = 0 Then
                                            Me.dgvData.Rows(i).Visible = False
                                        Else
                                            Me.dgvData.Rows(i).Visible = True
                                        End If

									End If

								End If

							Else
								' Rows whose id is not in the origin's list are hidden.
								Me.dgvData.Rows(i).Visible = False

							End If

						Next
					End If

				Else
					' With no origin selected, every row gets the same test, except that a zero
					' quantity keeps the row visible instead of hiding it.
					For i As Integer = 0 To Me.dgvData.Rows.Count - 1
						If Me.dgvData.Rows(i).Cells(8).Value = "" OrElse Me.dgvData.Rows(i).Cells(6).Value = "" Then
							Me.dgvData.Rows(i).Visible = True

						Else
							If CDbl(Me.dgvData.Rows(i).Cells(8).Value) = 0 OrElse CDbl(Me.dgvData.Rows(i).Cells(6).Value) = 0 Then
								Me.dgvData.Rows(i).Visible = True
							Else
								If CDbl(Me.dgvData.Rows(i).Cells(8).Value) - CDbl(Me.dgvData.Rows(i).Cells(6).Value) = 0 Then
									Me.dgvData.Rows(i).Visible = False
								Else
									Me.dgvData.Rows(i).Visible = True
                                End If

                            End If

                        End If

                    Next
                End If

            ' Rows are shown or hidden by membership in the origin's id list, with no quantity
            ' test.
            Case "全部显示" '这里统一用全筋的数据结果，只用全筋的过滤
                If selctNode IsNot Nothing Then
                    If colData.Contains(selctNode.Text) = False Then
                        Exit Select
                    End If

                    Dim ids As String = CStr(colData(selctNode.Text))
                    Dim colId() As String = Nothing
                    If ids IsNot Nothing AndAlso ids.Length > 0 Then
                        If ids.EndsWith(";") Then
                            ids = ids.Substring(0, ids.Length - 1)
                        End If

                        colId = ids.Split(";"c)
                    End If

                    If colId Is Nothing OrElse colId.Length = 0 Then
                        For i As Integer = 0 To Me.dgvData.Rows.Count - 1
                            Me.dgvData.Rows(i).Visible = True
                        Next
                        Exit Select

                    Else
                        For i As Integer = 0 To Me.dgvData.Rows.Count - 1
                            Dim flag As Boolean = False

                            For Each id In colId
                                If Me.dgvData.Rows(i).Cells(0).Value = id Then
                                    flag = True
                                    Exit For
                                End If
                            Next

                            If flag Then
                                Me.dgvData.Rows(i).Visible = True
                            Else
                                Me.dgvData.Rows(i).Visible = False

                            End If

                        Next
                    End If

                Else
                    For i As Integer = 0 To Me.dgvData.Rows.Count - 1
                        Me.dgvData.Rows(i).Visible = True
                    Next
                End If


            ' Same membership rule as the "全部显示" case.
            Case Else
                If selctNode IsNot Nothing Then
                    If colData.Contains(selctNode.Text) = False Then
                        Exit Select
                    End If

                    Dim ids As String = CStr(colData(selctNode.Text))
                    Dim colId() As String = Nothing
                    If ids IsNot Nothing AndAlso ids.Length > 0 Then
                        If ids.EndsWith(";") Then
                            ids = ids.Substring(0, ids.Length - 1)
                        End If

                        colId = ids.Split(";"c)
                    End If

                    If colId Is Nothing OrElse colId.Length = 0 Then
                        For i As Integer = 0 To Me.dgvData.Rows.Count - 1
                            Me.dgvData.Rows(i).Visible = True
                        Next
                        Exit Select

                    Else
                        For i As Integer = 0 To Me.dgvData.Rows.Count - 1
                            Dim flag As Boolean = False

                            For Each id In colId
                                If Me.dgvData.Rows(i).Cells(0).Value = id Then
                                    flag = True
                                    Exit For
                                End If
                            Next

                            If flag Then
                                Me.dgvData.Rows(i).Visible = True
                            Else
                                Me.dgvData.Rows(i).Visible = False

                            End If

                        Next
                    End If

                Else
                    For i As Integer = 0 To Me.dgvData.Rows.Count - 1
                        Me.dgvData.Rows(i).Visible = True
                    Next
                End If

        End Select

        ' Must pair with SuspendBinding above, or the grid stays detached from its data source.
        currencyManager1.ResumeBinding()
    End Sub

	''' <summary>
	''' 开始执行比对
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub btn_Check_Click(sender As Object, e As EventArgs) Handles btn_Check.Click

		' Starts each comparison from an empty grid.
		Me.dgvData.Rows.Clear()  '清空Dgv数据
		' Resets the filter combo to the item at index 7; the combo must hold at least eight
		' items.
		cboxSelect.Text = cboxSelect.Items(7)

		' Both databases must be chosen before comparing, the first by btnSelectFirst and the
		' second by btnSelectSecond.
		If pathDbBefore Is Nothing OrElse pathDbBefore.Length = 0 OrElse pathDBAfter Is Nothing OrElse pathDBAfter.Length = 0 Then
			MsgBox("请先设置数据库文件路径", vbInformation, "提示")
			Return
		End If

		ProgressBar1.Visible = True
		ProgressBar1.Enabled = True
		ProgressBar1.Value = 0

		' Holds the first database's rows, each a 1-based Collection of its first seven column
		' values as text, keyed by column 0 text joined with column 6 text.
		Dim colResult2 As New Collection      '支持覆盖
		If pathDbBefore IsNot Nothing AndAlso pathDbBefore.Length > 0 Then
			' The Finally block closes this connection even when a query throws.
			Dim sqlConnectionOld = New SqlCeConnection("Data Source=" + pathDbBefore + ";")
			sqlConnectionOld.Open()
			Try

			Dim sql As String = ""
			Dim sqlDataAdapterOld As SqlCeDataAdapter
			Dim dataTableOld As DataTable

			' This UPDATE changes the chosen database file itself: rows whose origin ends in
			' either new-quantity marker get an empty fOrigin. It runs through Fill, which returns
			' no rows for an update.
			sql = "update t_result_calcResult set forigin='' where forigin like '%新建工程量' or fOrigin like '%新工程量' "
			sqlDataAdapterOld = New SqlCeDataAdapter(sql, sqlConnectionOld)
			dataTableOld = New DataTable()
			sqlDataAdapterOld.Fill(dataTableOld)

			If isSWL Then '无筋
				sql = "select * from t_result_8022 order by forder"
			Else '全筋
				sql = "select * from t_result_8021 order by forder"
			End If

			sqlDataAdapterOld = New SqlCeDataAdapter(sql, sqlConnectionOld)
			dataTableOld = New DataTable()
			sqlDataAdapterOld.Fill(dataTableOld)


			Dim colResult As Collection
			Dim barvalue2 As Double = 1

			If dataTableOld.Rows.Count > 0 Then
				ProgressBar1.Maximum = dataTableOld.Rows.Count

				' Later code reads these values as item(1) to item(7), so item(1) is column 0,
				' item(6) is column 5 and item(7) is column 6.
				For Each newRow As DataRow In dataTableOld.Rows
					colResult = New Collection
					colResult.Add(newRow(0).ToString())
					colResult.Add(newRow(1).ToString())
					colResult.Add(newRow(2).ToString())
					colResult.Add(newRow(3).ToString())
					colResult.Add(newRow(4).ToString())
					colResult.Add(newRow(5).ToString())
					colResult.Add(newRow(6).ToString())
					' The key is column 0 text plus column 6 text. A duplicate key makes
					' Collection.Add throw, which stops the comparison.
					colResult2.Add(colResult, CStr(newRow(0)) + CStr(newRow(6)), Nothing, Nothing)

					If ProgressBar1.Value + barvalue2 <= ProgressBar1.Maximum Then
						ProgressBar1.Value += barvalue2
					Else
						ProgressBar1.Value = ProgressBar1.Maximum
					End If
					Application.DoEvents()
				Next
			End If

			sqlDataAdapterOld.Dispose()
			dataTableOld.Dispose()
			Finally
				sqlConnectionOld.Close()
			End Try
		End If

		Dim colResult3 As New Collection     '不支持覆盖
		If pathDBAfter IsNot Nothing AndAlso pathDBAfter.Length > 0 Then
			' Fill opens and closes a closed connection on its own, so this second database works
			' without an explicit Open.
			Dim sqlConnectionOld = New SqlCeConnection("Data Source=" + pathDBAfter + ";")
			Dim sql As String = ""
			Dim sqlDataAdapterOld As SqlCeDataAdapter
			Dim dataTableOld As DataTable

			sql = "update t_result_calcResult set forigin='' where forigin like '%新建工程量' or fOrigin like '%新工程量' "
			sqlDataAdapterOld = New SqlCeDataAdapter(sql, sqlConnectionOld)
			dataTableOld = New DataTable()
			sqlDataAdapterOld.Fill(dataTableOld)

			If isSWL Then '无筋
				sql = "select * from t_result_8022 order by forder"
			Else '全筋
				sql = "select * from t_result_8021 order by forder"
			End If

			sqlDataAdapterOld = New SqlCeDataAdapter(sql, sqlConnectionOld)
			dataTableOld = New DataTable()
			sqlDataAdapterOld.Fill(dataTableOld)

			Dim colResult As Collection
			Dim barvalue2 As Double = 1

			If dataTableOld.Rows.Count > 0 Then
				ProgressBar1.Maximum = dataTableOld.Rows.Count

				For Each newRow As DataRow In dataTableOld.Rows
					colResult = New Collection
					colResult.Add(newRow(0).ToString())
					colResult.Add(newRow(1).ToString())
					colResult.Add(newRow(2).ToString())
					colResult.Add(newRow(3).ToString())
					colResult.Add(newRow(4).ToString())
					colResult.Add(newRow(5).ToString())
					colResult.Add(newRow(6).ToString())
					' Same row shape and key as colResult2, so both lookups below use fID +
					' cformulatext.
					colResult3.Add(colResult, CStr(newRow(0)) + CStr(newRow(6)), Nothing, Nothing)

					If ProgressBar1.Value + barvalue2 <= ProgressBar1.Maximum Then
						ProgressBar1.Value += barvalue2
					Else
						ProgressBar1.Value = ProgressBar1.Maximum
					End If
					Application.DoEvents()
				Next
			End If

			sqlConnectionOld.Close()
			sqlDataAdapterOld.Dispose()
			dataTableOld.Dispose()
		End If

		' Nine unnamed columns. DataTable columns default to String, which makes the final sort a
		' text sort.
		Dim table As New DataTable
		For c As Integer = 1 To 9
			table.Columns.Add()
		Next

		' Without rows in the second database there is nothing to compare, and the grid stays
		' empty.
		If colResult3.Count = 0 Then
			ProgressBar1.Value = ProgressBar1.Maximum
			ProgressBar1.Visible = False
			MsgBox("未找到可比对的结果文件:res.sdf", vbInformation, "提示")
			Return
		End If

		' With no first-database rows, every nonzero second-database row is listed as new, and the
		' marker text fills the three old-value columns.
		If colResult2.Count = 0 AndAlso colResult3.Count > 0 Then
			ProgressBar1.Maximum = colResult3.Count
			Dim barvlaue As Double = 1

			For Each vlaue As Collection In colResult3
				Dim fID As String = vlaue(1)

				Dim cname As String = vlaue(2)
				Dim cNum As String = vlaue(3)
				Dim qddeNum As String = vlaue(4)
				Dim qddeName As String = vlaue(5)

				Dim cvalue As String = vlaue(6)
				Dim cformulatext As String = vlaue(7)

				' CDbl throws when the value is not numeric, which ends the comparison.
				If CDbl(cvalue) <> 0 Then
					table.Rows.Add(fID, cname, cNum, qddeNum, qddeName, cvalue, "新建工程量", "新建工程量", "新建工程量")

					If ProgressBar1.Value + barvlaue <= ProgressBar1.Maximum Then
						ProgressBar1.Value += barvlaue
					Else
						ProgressBar1.Value = ProgressBar1.Maximum
					End If
					Application.DoEvents()
				End If

			Next
		Else
			ProgressBar1.Maximum = colResult3.Count
			Dim barvlaue As Double = 1

			For Each value As Collection In colResult3
				Dim fID As String = value(1)
				Dim cname As String = value(2)
				Dim cNum As String = value(3)
				Dim qddeNum As String = value(4)
				Dim qddeName As String = value(5)

				Dim cvalue As String = value(6)
				Dim cformulatext As String = value(7)

				' A row found only in the second database is reported as new when its value is
				' nonzero; zero rows are dropped.
				If colResult2.Contains(fID + cformulatext) = False Then
					If CDbl(cvalue) <> 0 Then
						table.Rows.Add(fID, cname, cNum, qddeNum, qddeName, cvalue, "新建工程量", "新建工程量", "新建工程量")

						If ProgressBar1.Value + barvlaue <= ProgressBar1.Maximum Then
							ProgressBar1.Value += barvlaue
						Else
							ProgressBar1.Value = ProgressBar1.Maximum
						End If
						Application.DoEvents()
					End If

				Else
					Dim qvalue As Collection = colResult2(fID + cformulatext)

					Dim id1 As String = qvalue(1)
					Dim name1 As String = qvalue(2)
					Dim num1 As String = qvalue(3)
					Dim qddeNum1 As String = qvalue(4)
					Dim qddeName1 As String = qvalue(5)
					Dim value1 As String = qvalue(6)
					Dim formula1 As String = qvalue(7)

					' Matched rows with different values become "修改工程量" rows carrying both the old
					' name and the old value.
					If CDbl(cvalue) <> CDbl(value1) Then
						If CDbl(cvalue) <> 0 OrElse CDbl(value1) <> 0 Then
							table.Rows.Add(fID, cname, cNum, qddeNum, qddeName, cvalue, qddeName1, value1, "修改工程量")
							If ProgressBar1.Value + barvlaue <= ProgressBar1.Maximum Then
								ProgressBar1.Value += barvlaue
							Else
								ProgressBar1.Value = ProgressBar1.Maximum
							End If
							Application.DoEvents()
						End If
					Else
						' Matched rows with equal values are still listed. Negative ones are
						' flagged "小于0验证"; the others get an empty label.
						If CDbl(cvalue) < 0 Then
							table.Rows.Add(fID, cname, cNum, qddeNum, qddeName, cvalue, qddeName1, value1, "小于0验证")
							If ProgressBar1.Value + barvlaue <= ProgressBar1.Maximum Then
								ProgressBar1.Value += barvlaue
							Else
								ProgressBar1.Value = ProgressBar1.Maximum
							End If
							Application.DoEvents()
						Else
							table.Rows.Add(fID, cname, cNum, qddeNum, qddeName, cvalue, qddeName1, value1, "")
							If ProgressBar1.Value + barvlaue <= ProgressBar1.Maximum Then
								ProgressBar1.Value += barvlaue
							Else
								ProgressBar1.Value = ProgressBar1.Maximum
							End If
							Application.DoEvents()
						End If

					End If

				End If

			Next

			'======
			ProgressBar1.Value = 0
			Dim bar2 As Double = 1
			ProgressBar1.Maximum = colResult2.Count
			ProgressBar1.Show()

			' Second pass: first-database rows with no match in the second database are reported
			' as deleted, with marker text in the new-value columns.
			For Each v2 As Collection In colResult2
				Dim fID As String = v2(1)
				Dim name1 As String = v2(2)
				Dim num1 As String = v2(3)
				Dim qddeNum1 As String = v2(4)
				Dim qddeName1 As String = v2(5)
				Dim value1 As String = v2(6)
				Dim formula1 As String = v2(7)

				If colResult3.Contains(fID + formula1) = False Then
					table.Rows.Add(fID, name1, num1, qddeNum1, "新建工程量", "新建工程量", qddeName1, value1, "删除工程量")

					If ProgressBar1.Value + bar2 <= ProgressBar1.Maximum Then
						ProgressBar1.Value += bar2
					Else
						ProgressBar1.Value = ProgressBar1.Maximum
					End If
					Application.DoEvents()
				End If

			Next

		End If

		ProgressBar1.Value = ProgressBar1.Maximum
		ProgressBar1.Visible = False
		Me.dgvData.DataSource = table
		' Sorting column 0 as text puts "10" before "9".
		Me.dgvData.Sort(Me.dgvData.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

		MsgBox("比对完成", vbInformation, "提示")
	End Sub


	''' <summary>
	''' Tree节点点击
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub tvData_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvData.NodeMouseClick
		' A level-2 click acts on its parent origin. A root click (level 0) sets select0, which
		' clears the id filter and does not select anything in Revit.
		Dim node As TreeNode = e.Node
		If node IsNot Nothing Then
			Dim select0 As Boolean = False

			If node.Level = 2 Then
				node = node.Parent
			ElseIf node.Level = 0 Then
				select0 = True
			End If

			Dim txt = node.Text

			If select0 = False Then
				If colData.Count > 0 AndAlso colData.Contains(txt) Then
					Dim value As String = colData(txt)

					' A nonzero Length converts to True, so an empty id string skips the
					' navigation.
					If value.Length Then
						' RemoveEmptyEntries drops the empty entry after a trailing semicolon.
						Dim strIds() As String = value.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)

						Dim colElemID As New List(Of ElementId)
						Dim element As Element = Nothing
						For Each curID In strIds
							' Only ids that resolve to an element go into the selection, but every
							' id, including unresolved ones, is passed on to the zoom and the grid
							' filter.
							element = doc.GetElement(New ElementId(CInt(curID)))
							If element IsNot Nothing AndAlso element.Id.IntegerValue <> -1 Then
								colElemID.Add(element.Id)
							End If

						Next

						'定位
						ShowElementsCenterAndHighlight(uiDoc, strIds)
						'选择
						uiDoc.Selection.SetElementIds(colElemID)

						FilterResult(strIds)
					End If
				End If
			Else
				FilterResult()
			End If
		End If
	End Sub

	''' <summary>
	''' 定位构件中心及选中
	''' </summary>
	''' <param name="uiDoc">当前uiDoc</param>
	''' <param name="strIds">构件的Id字符串数组</param>
	Public Sub ShowElementsCenterAndHighlight(ByVal uiDoc As UIDocument, ByVal strIds() As String)

		' Nothing to zoom to without ids.
		If strIds Is Nothing OrElse strIds.Length = 0 Then
			Return
		End If

		' A schedule view cannot show model geometry. The dialog has only an OK button, so the
		' method returns once it closes.
		If TypeOf (uiDoc.ActiveView) Is ViewSchedule Then
			Dim dialogResult As TaskDialogResult = New TaskDialog("提示") With {
                .MainInstruction = "当前明细表视图无法定位图元，请切换视图再试。",
                .CommonButtons = TaskDialogCommonButtons.Ok,
                .TitleAutoPrefix = False
                }.Show()

			Select Case dialogResult
				Case TaskDialogResult.Ok
					Return
			End Select

		End If

		Try
			Dim doc As Document = uiDoc.Document
			Dim lstViewView As IList(Of UIView) = uiDoc.GetOpenUIViews()
			If lstViewView Is Nothing OrElse lstViewView.Count = 0 Then
				Return
			End If

			Dim ofs As XYZ = New XYZ(5, 5, 5)

			' Starts from the first open view and switches to the one whose id matches the active
			' view, since only a UIView can zoom.
			Dim currView As UIView = lstViewView(0)
			For Each openView As UIView In lstViewView
				If openView.ViewId.Equals(doc.ActiveView.Id) Then
					currView = openView
					Exit For
				End If
			Next
			Dim bbload As BoundingBoxXYZ = New BoundingBoxXYZ()

			' Starting at the opposite extremes lets the first bounding box set every bound. Later
			' boxes can only widen the union.
			Dim maxX As Double = Double.MinValue
			Dim maxY As Double = Double.MinValue
			Dim maxZ As Double = Double.MinValue
			Dim minX As Double = Double.MaxValue
			Dim minY As Double = Double.MaxValue
			Dim minZ As Double = Double.MaxValue

			Dim element As Element = Nothing
			Dim bb As BoundingBoxXYZ = Nothing

			For Each strId In strIds
				element = doc.GetElement(New ElementId(Convert.ToInt32(strId)))

				If element IsNot Nothing AndAlso element.Id.IntegerValue <> -1 Then
					'获取构件外包络的的最大秒点与最小端点
					bb = element.BoundingBox(doc.ActiveView)

					If bb IsNot Nothing Then
						maxX = Math.Max(maxX, bb.Max.X)
						maxY = Math.Max(maxY, bb.Max.Y)
						maxZ = Math.Max(maxZ, bb.Max.Z)

						minX = Math.Min(minX, bb.Min.X)
						minY = Math.Min(minY, bb.Min.Y)
						minZ = Math.Min(minZ, bb.Min.Z)
					End If
				End If

			Next

			bbload.Max = New XYZ(maxX, maxY, maxZ)
			bbload.Min = New XYZ(minX, minY, minZ)

			If bbload Is Nothing Then
				Return
			End If

			'执行定位
			bbload.Min -= ofs
			bbload.Max += ofs
			currView.ZoomAndCenterRectangle(bbload.Min, bbload.Max)

		Catch ex As Exception
			' Any failure, such as an id that is not a number or an element that is gone, shows
			' the component-deleted prompt instead of an error.
			Dim prompt As Prompt = New Prompt()
			prompt.ShowComponentDeletedMessage()
		End Try

		Return

	End Sub

	''' <summary>
	''' dgv过滤显示
	''' </summary>
	''' <param name="strIds"></param>
	Public Sub FilterResult(ByVal strIds() As String)
		' Needs ids and a filled grid; otherwise the grid is left unchanged.
		If strIds Is Nothing OrElse strIds.Length = 0 OrElse Me.dgvData.RowCount <= 0 Then Return

		For i As Integer = 0 To Me.dgvData.Rows.Count - 1
			Dim flag As Boolean = False

			For Each id In strIds
				' Column 0 text is matched against each id, so a row is in scope only when its
				' component id is in the list.
				If Me.dgvData.Rows(i).Cells(0).Value = id Then
					flag = True
					Exit For
				End If
			Next

			If flag Then
				' Combo index 0 shows every matching row. Any other index shows a matching row
				' only when column 9 (comparison result) is empty or "无变化".
				If cboxSelect.SelectedIndex = 0 Then
					Me.dgvData.Rows(i).Visible = True

				Else
					If Me.dgvData.Rows(i).Cells(9).Value Is Nothing OrElse Me.dgvData.Rows(i).Cells(9).Value = "" OrElse Me.dgvData.Rows(i).Cells(9).Value = "无变化" Then
						Me.dgvData.Rows(i).Visible = True

					Else
						Me.dgvData.Rows(i).Visible = False
					End If
				End If

			Else
				Me.dgvData.Rows(i).Visible = False
			End If

			' Rows whose expression (column 5) is empty or the new marker, or whose quantity
			' (column 6) differs from the gold quantity (column 8), are tinted light blue. Other
			' rows keep the colour they already had.
			If Me.dgvData.Rows(i).Cells(5).Value = "" OrElse Me.dgvData.Rows(i).Cells(5).Value = "新建工程量" OrElse Me.dgvData.Rows(i).Cells(6).Value <> Me.dgvData.Rows(i).Cells(8).Value Then
				Me.dgvData.Rows(i).DefaultCellStyle.BackColor = Drawing.Color.LightBlue
			End If

		Next

	End Sub

	''' <summary>
	''' dgv过滤显示
	''' </summary>
	Public Sub FilterResult()
		' Same visibility and tint rules as the overload above, applied to every row with no id
		' restriction.
		If Me.dgvData.RowCount <= 0 Then Return

		For i As Integer = 0 To Me.dgvData.Rows.Count - 1
			If cboxSelect.SelectedIndex = 0 Then
				Me.dgvData.Rows(i).Visible = True

			Else
				If Me.dgvData.Rows(i).Cells(9).Value Is Nothing OrElse Me.dgvData.Rows(i).Cells(9).Value = "" OrElse Me.dgvData.Rows(i).Cells(9).Value = "无变化" Then
					Me.dgvData.Rows(i).Visible = True

				Else
					Me.dgvData.Rows(i).Visible = False
				End If
			End If

			If Me.dgvData.Rows(i).Cells(5).Value = "" OrElse Me.dgvData.Rows(i).Cells(5).Value = "新建工程量" OrElse Me.dgvData.Rows(i).Cells(6).Value <> Me.dgvData.Rows(i).Cells(8).Value Then
				Me.dgvData.Rows(i).DefaultCellStyle.BackColor = Drawing.Color.LightBlue
			End If


		Next
	End Sub

	''' <summary>
	''' Tree节点选中时
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub tvData_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tvData.AfterSelect
		' Remembered so that the filter combo and the mouse handlers can act on the node after
		' focus moves to the grid.
		selctedNode = e.Node
	End Sub

	''' <summary>
	''' 加载数据
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub btnSeek_Click(sender As Object, e As EventArgs) Handles btnSeek.Click
		' Unbinds the old table and resets the filter combo before reloading.
		Me.dgvData.DataSource = Nothing
		cboxSelect.Text = cboxSelect.Items(0)

		Dim pathDB As String = String.Empty

		Try
			' Uses the res.sdf next to the open model, built the same way as in
			' btnSelectSecond_Click.
			Dim path = doc.PathName

			If path IsNot Nothing AndAlso path.Length > 0 Then
				pathDB = path.Substring(0, path.LastIndexOf("\") + 1) + "res.sdf"
			Else
				' An information box has only OK, so an unsaved model ends the load here.
				If (MsgBox("无法自动获取第二个数据库文件路径，请尝试手动设置", vbInformation, "提示") = vbOK) Then
					Return
				End If
			End If

		Catch ex As Exception
			If (MsgBox("无法自动获取第二个数据库文件路径，请尝试手动设置", vbInformation, "提示") = vbOK) Then
				Return
			End If

		End Try

		ProgressBar1.Visible = False
		ProgressBar1.Enabled = True
		ProgressBar1.Value = 0

		' Emptied first so a reload does not keep keys from the previous load, which would also
		' make the Contains checks skip new rows.
		m_colResult1.Clear()
		m_colID.Clear()
		m_colStanderResult.Clear()

		If pathDB IsNot Nothing AndAlso pathDB.Length > 0 Then
			Dim sqlConnection2 = New SqlCeConnection("Data Source=" + pathDB + ";")
			sqlConnection2.Open()

			Dim sql As String = ""
			Dim sqlDataAdapter As SqlCeDataAdapter
			Dim dataTable As DataTable
			Dim calcResult As CalcResultData

			' Same origin-clearing UPDATE as in btn_Check, applied to this model's res.sdf.
			sql = "update t_result_calcResult set forigin='' where forigin like '%新建工程量' or fOrigin like '%新工程量' "
			sqlDataAdapter = New SqlCeDataAdapter(sql, sqlConnection2)
			dataTable = New DataTable()
			sqlDataAdapter.Fill(dataTable)

			If dataTable.Rows.Count > 0 Then
				txtFormula.Text = dataTable.Rows(0)("fFormulaTextOrder")
			End If

			If isSWL Then '无筋
				sql = "select * from t_result_8022 order by forder"
			Else '全筋
				sql = "select * from t_result_8021 order by forder"
			End If

			sqlDataAdapter = New SqlCeDataAdapter(sql, sqlConnection2)
			dataTable = New DataTable()
			sqlDataAdapter.Fill(dataTable)

			If dataTable.Rows.Count > 0 Then

				ProgressBar1.Maximum = dataTable.Rows.Count

				For Each newRow As DataRow In dataTable.Rows
					calcResult = New CalcResultData

					' Each field is copied only when not null, so a null column leaves that
					' CalcResultData field at its default.
					If IsDBNull(newRow(Result2Const.POS_FID)) = False Then
						calcResult.fid = CStr(newRow(Result2Const.POS_FID))
					End If

					If IsDBNull(newRow(Result2Const.POS_FNAME)) = False Then
						calcResult.name = CStr(newRow(Result2Const.POS_FNAME))
					End If

					If IsDBNull(newRow(Result2Const.POS_FCONTITEMID)) = False Then
						calcResult.countItem = CStr(newRow(Result2Const.POS_FCONTITEMID))
					End If

					If IsDBNull(newRow(Result2Const.POS_XMBH)) = False Then
						calcResult.qddeNo = CStr(newRow(Result2Const.POS_XMBH))
					End If

					If IsDBNull(newRow(Result2Const.POS_XMMC)) = False Then
						calcResult.qddeName = CStr(newRow(Result2Const.POS_XMMC))
					End If

					If IsDBNull(newRow(Result2Const.POS_FFORMULATEXTORDER)) = False Then
						calcResult.formula = CStr(newRow(Result2Const.POS_FFORMULATEXTORDER))
					End If

					If IsDBNull(newRow(Result2Const.POS_FRESULT)) = False Then
						calcResult.result = CStr(newRow(Result2Const.POS_FRESULT))
					End If

					' Key is fid text plus count item text. The first row for a key wins, so later
					' duplicates in forder order are dropped.
					If m_colResult1.Contains(CStr(newRow(Result2Const.POS_FID)) + CStr(newRow(Result2Const.POS_FCONTITEMID))) = False Then
						m_colResult1.Add(calcResult, (CStr(newRow(Result2Const.POS_FID)) + CStr(newRow(Result2Const.POS_FCONTITEMID))), Nothing, Nothing)
					End If

					If m_colID.Contains(CStr(newRow(Result2Const.POS_FID))) = False Then
						m_colID.Add(newRow(Result2Const.POS_FID), CStr(newRow(Result2Const.POS_FID)), Nothing, Nothing)
					End If

				Next

			End If

			' t_result_8032 holds the gold standard. Only the id, count item, formula and result
			' are copied, under the same key used for m_colResult1.
			sql = "select * from t_result_8032 order by forder"
			sqlDataAdapter = New SqlCeDataAdapter(sql, sqlConnection2)
			dataTable = New DataTable()
			sqlDataAdapter.Fill(dataTable)

			If dataTable.Rows.Count > 0 Then
				ProgressBar1.Maximum = dataTable.Rows.Count
				ProgressBar1.Value = 0

				For Each newRow As DataRow In dataTable.Rows
					calcResult = New CalcResultData

					If IsDBNull(newRow(Result2Const.POS_FID)) = False Then
						calcResult.fid = CStr(newRow(Result2Const.POS_FID))
					End If

					If IsDBNull(newRow(Result2Const.POS_FCONTITEMID)) = False Then
						calcResult.countItem = CStr(newRow(Result2Const.POS_FCONTITEMID))
					End If

					If IsDBNull(newRow(Result2Const.POS_FFORMULATEXTORDER)) = False Then
						calcResult.formula = CStr(newRow(Result2Const.POS_FFORMULATEXTORDER))
					End If

					If IsDBNull(newRow(Result2Const.POS_FRESULT)) = False Then
						calcResult.result = CStr(newRow(Result2Const.POS_FRESULT))
					End If

					If m_colStanderResult.Contains(CStr(newRow(Result2Const.POS_FID)) + CStr(newRow(Result2Const.POS_FCONTITEMID))) = False Then
						m_colStanderResult.Add(calcResult, (CStr(newRow(Result2Const.POS_FID)) + CStr(newRow(Result2Const.POS_FCONTITEMID))), Nothing, Nothing)
					End If


				Next

			End If

			sqlConnection2.Close()
			sqlDataAdapter.Dispose()
			dataTable.Dispose()
		End If

		Dim index As Integer = 0

		' Without computed results there is nothing to show or compare.
		If m_colResult1.Count = 0 Then
			ProgressBar1.Value = ProgressBar1.Maximum
			ProgressBar1.Visible = False

			MsgBox("历史项目没有计算结果(找不到老项目的res.sdf文件)", vbInformation, "提示")
			Return
		End If

		ProgressBar1.Maximum = m_colResult1.Count
		ProgressBar1.Value = 0

		' The bar stays hidden during the build. The label, painted by DoEvents, stands in as the
		' busy indicator.
		ProgressBar1.Visible = False
		lblNote.Visible = True
		lblNote.Text = "正在加载数据,请稍等..."
		Application.DoEvents()

		' Ten string columns. Other handlers rely on these positions: 0 id, 2 count item, 5 and 6
		' computed expression and quantity, 7 and 8 gold expression and quantity, 9 comparison
		' result.
		Dim newTable As New DataTable
		newTable.Columns.Add("构件")
		newTable.Columns(0).DataType = GetType(String)
		newTable.Columns.Add("构件名称")
		newTable.Columns(1).DataType = GetType(String)
		newTable.Columns.Add("清单编号")
		newTable.Columns(2).DataType = GetType(String)
		newTable.Columns.Add("项目编号")
		newTable.Columns(3).DataType = GetType(String)
		newTable.Columns.Add("项目名称")
		newTable.Columns(4).DataType = GetType(String)
		newTable.Columns.Add("工程量表达式")
		newTable.Columns(5).DataType = GetType(String)
		newTable.Columns.Add("工程量")
		newTable.Columns(6).DataType = GetType(String)
		newTable.Columns.Add("金标工程量表达式")
		newTable.Columns(7).DataType = GetType(String)
		newTable.Columns.Add("金标工程量")
		newTable.Columns(8).DataType = GetType(String)
		newTable.Columns.Add("对比结果")
		newTable.Columns(9).DataType = GetType(String)

		For Each item As CalcResultData In m_colResult1
			index += 1


			Dim fid = item.fid
			Dim countName = item.name
			Dim contItemId = item.countItem
			Dim qddeNo = item.qddeNo
			Dim qddeName = item.qddeName
			Dim resultFormula = item.formula
			Dim resultValue = item.result

			Dim jinFormula As String = ""
			Dim jinResult As String = ""

			' Gold values are filled only when t_result_8032 has the same id and count item;
			' otherwise columns 7 and 8 stay empty.
			If m_colStanderResult.Contains(fid + contItemId) Then
				jinFormula = CType(m_colStanderResult(fid + contItemId), CalcResultData).formula
				jinResult = CType(m_colStanderResult(fid + contItemId), CalcResultData).result

			End If

			Dim note As String = ""

			' An empty or marker result counts as unchanged. Otherwise the two results are
			' compared as text, so "12.5" against "12.50" counts as modified.
			If resultValue = "" OrElse resultValue = "新建工程量" Then
				note = "无变化"

			Else

				If resultValue <> jinResult Then
					note = "修改工程量"
				Else
					note = "无变化"
				End If

			End If

			newTable.Rows.Add(fid, countName, contItemId, qddeNo, qddeName, resultFormula, resultValue, jinFormula, jinResult, note)
		Next

		Me.dgvData.DataSource = newTable
		Me.dgvData.Columns(0).ReadOnly = True
		Me.dgvData.Columns(0).Width = 60
		Me.dgvData.Columns(1).ReadOnly = True
		Me.dgvData.Columns(1).Width = 100
		Me.dgvData.Columns(2).ReadOnly = True
		Me.dgvData.Columns(2).Width = 100
		Me.dgvData.Columns(3).ReadOnly = True
		Me.dgvData.Columns(3).Width = 120
		Me.dgvData.Columns(4).ReadOnly = True
		Me.dgvData.Columns(4).Width = 120
		Me.dgvData.Columns(5).ReadOnly = True
		Me.dgvData.Columns(5).Width = 203
		Me.dgvData.Columns(6).ReadOnly = True
		Me.dgvData.Columns(6).Width = 85
		' Only columns 7 to 9 are editable; a change in column 8 is written back by
		' dgvData_CellValueChanged.
		Me.dgvData.Columns(7).ReadOnly = False
		Me.dgvData.Columns(7).Width = 203
		Me.dgvData.Columns(8).ReadOnly = False
		Me.dgvData.Columns(8).Width = 85
		Me.dgvData.Columns(9).ReadOnly = False
		Me.dgvData.Columns(9).Width = 60

		If Me.dgvData.Rows.Count > 0 Then
			For Each row As DataGridViewRow In Me.dgvData.Rows
				' Unchanged rows are tinted light blue after binding, while FilterResult tints by
				' its own rules.
				If IsDBNull(row.Cells(9).Value) = False AndAlso row.Cells(9).Value = "无变化" Then
					row.DefaultCellStyle.BackColor = Drawing.Color.LightBlue
				End If

			Next

		End If

		Me.dgvData.Dock = DockStyle.Fill

		ProgressBar1.Value = ProgressBar1.Maximum
		ProgressBar1.Visible = False
		lblNote.Text = ""
		Application.DoEvents()

		' index counts one per entry in m_colResult1, which matches the number of rows bound.
		MsgBox("数据加载成功,共" & index.ToString() & "条数据", vbInformation, "提示")


	End Sub

	''' <summary>
	''' toolStripMenuItem1 Click
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
		If Me.dgvData.CurrentCell Is Nothing Then Return
		isSingleLineChange = True

		' Copies the current cell's value as text.
		My.Computer.Clipboard.SetText(dgvData.CurrentCell.Value)

	End Sub

	''' <summary>
	''' toolStripMenuItem2 Click
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
		If My.Computer.Clipboard.ContainsText() Then
			If Me.dgvData.CurrentCell Is Nothing Then Return
			Dim txt As String = My.Computer.Clipboard.GetText()

			' Writing the value raises CellValueChanged, so a paste into column 8 is saved to the
			' standard.
			dgvData.CurrentCell.Value = txt
		End If

	End Sub

	''' <summary>
	''' 更新计算结果
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub dgvData_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvData.CellValueChanged

		' Reacts only to column 8 (gold quantity) of the current cell, and not during btnCopyAll's
		' bulk pass.
		If isSingleLineChange = False OrElse Me.dgvData.CurrentCell Is Nothing OrElse Me.dgvData.CurrentCell.ColumnIndex <> 8 Then Return

		' The row comes from CurrentCell rather than from e.RowIndex, which is why a current cell
		' is required above.
		Dim rowData As DataGridViewRow = dgvData.Rows(Me.dgvData.CurrentCell.RowIndex)
		Dim fid As String = rowData.Cells(0).Value
		Dim countItem As String = rowData.Cells(2).Value
		Dim formula As String = rowData.Cells(7).Value
		Dim result As String = Me.dgvData.CurrentCell.Value

		Dim calcResult As New CalcResultData
		calcResult.fid = fid
		calcResult.countItem = countItem
		calcResult.formula = formula
		calcResult.result = result

		Dim type As String = String.Empty

		' An existing key with a different result is replaced in the collection and updated in the
		' database, and an equal result writes nothing. A missing key is added and inserted. For
		' example, fid "7" and item "3" with stored "10" and new "12" lead to an update.
		If m_colStanderResult.Contains(fid + countItem) Then
			If CType(m_colStanderResult(fid + countItem), CalcResultData).result <> result Then
				type = "update"
				m_colStanderResult.Remove(fid + countItem)
				m_colStanderResult.Add(calcResult, fid + countItem, Nothing, Nothing)

			End If
		Else
			type = "insert"
			m_colStanderResult.Add(calcResult, fid + countItem, Nothing, Nothing)

		End If

		Dim sql As String = ""

		Select Case type
			Case "update"
				' The statement text comes from Result2Const. Only the formula and the result pass
				' through SqlText; the ids are placed in the statement as they are.
				sql = String.Format(Result2Const.SQL_UPDATE_STANDERED_RESULT, SqlText(formula), SqlText(result), fid, countItem)

			Case "insert"
				sql = String.Format(Result2Const.SQL_INSERT_STANDERED_RESULT, fid, countItem, SqlText(formula), SqlText(result))

		End Select

		If sql.Length > 0 Then
			g_db.SqlParameters.Clear()
			g_db.ExecSQLPara(sql, True, "", CommandType.Text)
		End If

	End Sub

	Private Function SqlText(ByVal s As String) As String
		' Doubles single quotes for a SQL string literal: "it's" becomes "it''s". Nothing is
		' returned unchanged.
		If s Is Nothing Then Return s
		Return s.Replace("'", "''")
	End Function

	Private Sub KeyDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
		If e.Control AndAlso e.KeyCode = Keys.C Then
			If Me.dgvData.CurrentCell IsNot Nothing Then
				' Same copy as the context menu's copy item.
				My.Computer.Clipboard.SetText(dgvData.CurrentCell.Value)
			End If

		ElseIf e.Control AndAlso e.KeyCode = Keys.V Then
			If Me.dgvData.CurrentCell IsNot Nothing AndAlso My.Computer.Clipboard.ContainsText() Then
				' Setting the value raises CellValueChanged, so a paste into column 8 is saved.
				dgvData.CurrentCell.Value = My.Computer.Clipboard.GetText()
			End If

		End If
	End Sub

	''' <summary>
	''' 节点鼠标进入时
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub tvData_MouseEnter(sender As Object, e As EventArgs) Handles tvData.MouseEnter
		' Returning the pointer restores the remembered node's white background, reselects it and
		' focuses the tree.
		If selctedNode IsNot Nothing Then
			selctedNode.BackColor = Drawing.Color.White
			tvData.SelectedNode = selctedNode
			tvData.Focus()
		End If

	End Sub

	''' <summary>
	''' 节点鼠标离开
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub tvData_MouseLeave(sender As Object, e As EventArgs) Handles tvData.MouseLeave
		If selctedNode IsNot Nothing Then
			' Tints the remembered node so it stays visible while the pointer works in the grid.
			selctedNode.BackColor = Drawing.Color.LightBlue
		End If
	End Sub

	''' <summary>
	''' 一键复制
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub btnCopyAll_Click(sender As Object, e As EventArgs) Handles btnCopyAll.Click

		' Turns off the per-cell save, since this loop writes to the database itself.
		isSingleLineChange = False

		If Me.dgvData.RowCount <= 0 Then
			isSingleLineChange = True
			Return
		End If

		For Each row As DataGridViewRow In Me.dgvData.Rows
			Dim fid As String = row.Cells(0).Value
			Dim countItem As String = row.Cells(2).Value

			Dim formula As String = row.Cells(5).Value
			Dim result As String = row.Cells(6).Value

			Dim formula2 As String = row.Cells(7).Value
			Dim result2 As String = row.Cells(8).Value

			' Copies the computed expression and quantity into the gold columns of every row.
			row.Cells(7).Value = formula
			row.Cells(8).Value = result

			formula2 = formula
			result2 = result

			Dim calcResult As New CalcResultData
			calcResult.fid = fid
			calcResult.countItem = countItem
			calcResult.formula = formula2
			calcResult.result = result2

			Dim type As String = String.Empty

			' Same compare-then-update-or-insert rule as dgvData_CellValueChanged, applied to each
			' row.
			If m_colStanderResult.Contains(fid + countItem) Then
				If CType(m_colStanderResult(fid + countItem), CalcResultData).result <> result2 Then
					type = "update"
					m_colStanderResult.Remove(fid + countItem)
					m_colStanderResult.Add(calcResult, fid + countItem, Nothing, Nothing)

				End If
			Else
				type = "insert"
				m_colStanderResult.Add(calcResult, fid + countItem, Nothing, Nothing)

			End If

			' After the copy the gold values equal the computed ones, so the row is marked
			' unchanged.
			row.Cells(9).Value = "无变化"

			Dim sql As String = ""

			Select Case type
				Case "update"
					sql = String.Format(Result2Const.SQL_UPDATE_STANDERED_RESULT, SqlText(formula2), SqlText(result2), fid, countItem)

				Case "insert"
					sql = String.Format(Result2Const.SQL_INSERT_STANDERED_RESULT, fid, countItem, SqlText(formula2), SqlText(result2))

			End Select

			If sql.Length > 0 Then
				g_db.SqlParameters.Clear()
				g_db.ExecSQLPara(sql, True, "", CommandType.Text)
			End If

		Next

		' Turns per-cell saving back on after the bulk pass.
		isSingleLineChange = True
	End Sub

	''' <summary>
	''' 导入数据
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
		Dim sFilePath As String = String.Empty

		Try
			Dim ofd As OpenFileDialog = New OpenFileDialog()
			ofd.Filter = "Excel 工作簿(*.xls)|*.xls"
			ofd.Title = "导入Excel"
			ofd.Multiselect = False

			' A DialogResult converts to True for both OK and Cancel. A cancelled dialog leaves
			' FileName empty, and the check below then returns.
			If ofd.ShowDialog() Then
				sFilePath = ofd.FileName
			End If

		Catch ex As Exception
			MsgBox("选择文件失败,请重启CAD或Revit软件再试！", vbOKOnly, Nothing)
			Return

		End Try

		If sFilePath = String.Empty Then Return

		Try
			Dim workbook As HSSFWorkbook
			' The whole workbook is read into memory, and Using closes the file stream right
			' after.
			Using fs = New FileStream(sFilePath, FileMode.Open)
				workbook = New HSSFWorkbook(fs)
			End Using
			Dim hssheet = CType(workbook.GetSheetAt(0), HSSFSheet)
			Dim hsrow As HSSFRow = Nothing

			' Empties t_result_excelResult first, so each import replaces the rows of the previous
			' one.
			Dim sql = "delete from t_result_excelResult"
			g_db.SqlParameters.Clear()
			g_db.ExecSQLPara(sql, True, "", CommandType.Text)

			Dim ind As Integer = 1

			' Row 0 is the header. LastRowNum is the zero-based index of the last row, so i from 0
			' to LastRowNum - 1 reads rows 1 to LastRowNum; for LastRowNum 3 that is rows 1, 2 and
			' 3.
			For i As Integer = 0 To hssheet.LastRowNum - 1
				hsrow = hssheet.GetRow(i + 1)

				' Rows missing cell 0 or cell 2, or with empty text in cells 0 or 1, are skipped.
				If hsrow Is Nothing OrElse hsrow.GetCell(0) Is Nothing Then
					Continue For
				End If

				If hssheet.GetRow(i + 1).GetCell(2) Is Nothing Then
					Continue For
				End If

				If hsrow.GetCell(0).ToString() = "" OrElse hsrow.GetCell(1).ToString() = "" Then
					Continue For
				End If

				Dim fId = hsrow.GetCell(0).ToString()
				Dim cname = hsrow.GetCell(1).ToString()

				Dim cNum = ""
				If hsrow.GetCell(2) IsNot Nothing Then
					cNum = hsrow.GetCell(2).ToString()
				End If

				Dim qddeNum = ""
				If hsrow.GetCell(3) IsNot Nothing Then
					qddeNum = hsrow.GetCell(3).ToString()
				End If

				Dim qddeName = ""
				If hsrow.GetCell(4) IsNot Nothing Then
					qddeName = hsrow.GetCell(4).ToString()
				End If

				Dim value = ""
				If hsrow.GetCell(5) IsNot Nothing Then
					value = hsrow.GetCell(5).ToString()
				End If

				Dim formulaName = ""
				If hsrow.GetCell(6) IsNot Nothing Then
					formulaName = hsrow.GetCell(6).ToString()
				End If

				Dim resultValue = ""
				If hsrow.GetCell(7) IsNot Nothing Then
					resultValue = hsrow.GetCell(7).ToString()
				End If

				Dim formulaText = ""
				If hsrow.GetCell(8) IsNot Nothing Then
					formulaText = hsrow.GetCell(8).ToString()
				End If

				' A row is inserted only when cell 8 has text, using cells 0, 2, 7 and 8 as id,
				' count item, result value and formula text.
				If formulaText.Length Then
					Dim note = ""
					If hsrow.GetCell(9) IsNot Nothing Then
						note = hsrow.GetCell(9).ToString()
					End If

					'插入
					sql = String.Format(Result2Const.SQL_INSERT_TEMP_RESULT, fId, cNum, resultValue, formulaText)
					g_db.SqlParameters.Clear()
					g_db.ExecSQLPara(sql, True, "", CommandType.Text)

					ind += 1
				End If

			Next

		Catch ex As Exception
			' The error text is shown, but the grid is still reloaded below.
			MsgBox("导入出错：" + ex.ToString(), vbOKOnly, Nothing)

		End Try

		' Reloads the grid from res.sdf so the view reflects the import.
		btnSeek_Click(sender, e)
		MsgBox("导入完成!", vbInformation, "提示")
	End Sub

	Private Sub dgvData_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvData.CellContentClick

		' Converts the column 0 component id to an Integer and hands it to
		' RevitVersionClass.SetSelectElemId with the current UIDocument.
		Dim fid As Integer = dgvData.Rows(e.RowIndex).Cells(0).Value
		RevitVersionClass.SetSelectElemId(uiDoc, New ElementId(fid))

	End Sub

End Class
