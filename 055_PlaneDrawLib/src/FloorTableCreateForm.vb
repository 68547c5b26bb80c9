' Places a floor-height table, built from detail lines and text notes, on plan views of the open
' Revit document. The pick button reads the radio buttons into _flag, hands either the single-view
' or the batch routine to ExterEventHandler, and hides the form until that routine's Finally shows
' it again. Each routine asks for a point, opens a transaction, sorts the floors by number from
' high to low, and builds one string row per floor plus a header row through GetRowList and
' GetRowData. It then passes these rows to DrawTable. DrawTable gets its text style from
' GetTextNoteOption, which may add a text type to the document, so it has to run inside the open
' transaction.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik
Imports ComponentFunctionLib
Imports FuncIxreVik
Imports RevitDevHelper
Public Class FloorTableCreateForm
    Private _uiapp As UIApplication
    Public ReadOnly _doc As Document

    ''' <summary>
    ''' Table dimensions in Revit internal units (feet). TiltleHeight sizes the header row,
    ''' RowHeight sizes every floor row, and ColumnWidth holds one width per cell, indexed the same
    ''' way as the cells of a row.
    ''' </summary>
    Public Structure TableConstruct
        Public TiltleHeight As Double
        Public RowHeight As Double
        Public ColumnWidth() As Double
    End Structure

    '墙柱 - 1 ; 梁板 - 2
    Private _flag As Short = 0
    ''' <summary>
    ''' 批量布置层高表
    ''' </summary>
    Public IsMulty As Boolean = False

    ''' <summary>
    ''' 批量布置时，选择的布置图标集合
    ''' </summary>
    Public ListDrawingItem As New List(Of TreeNodeItem)

    Public Sub New(ByVal uiapp As UIApplication)
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        _uiapp = uiapp
        ' The document is fixed when the form is built. The later routines pick points in
        ' whichever UI document is active at that time, but they write through _doc.
        _doc = uiapp.ActiveUIDocument.Document
    End Sub
    Private Sub btnPickSingle_Click(sender As Object, e As EventArgs) Handles btnPickSingle.Click
        ' Both routines draw on ViewPlan views, so other active views are refused before any work
        ' is queued.
        If TypeOf (_doc.ActiveView) IsNot ViewPlan Then
            MessageBox.Show("当前视图无法生成层高表，请先切换到图纸平面视图", "提示")
            Exit Sub
        End If
        If rdoPoleWall.Checked = True Then
            _flag = 1
        ElseIf rdoBeamFloor.Checked = True Then
            _flag = 2
        Else
            _flag = 0
        End If

        ' IsMulty is cleared before the batch routine is queued, so the next pick falls back to
        ' the single-view table unless it is set again.
        If IsMulty Then
            IsMulty = False
            ExterEventHandler.Raise(AddressOf MultyCreateLevelTable)
        Else
            ExterEventHandler.Raise(AddressOf CreateLevelTable)
        End If

        ' Hidden so the user can pick in the Revit window. The Finally of the queued routine makes
        ' the form visible again.
        If (Visible) Then
            Hide()
        End If

    End Sub

    Private Sub btnMultiple_Click(sender As Object, e As EventArgs) Handles btnMultiple.Click
        ' The dialog receives this form as its constructor argument and as its owner window.
        Dim form As New FloorTableMultiCreateForm(Me)
        form.Show(Me)
    End Sub

    ''' <summary>
    ''' 生成层高表
    ''' </summary>
    ''' <param name="uiapp">Revit界面显示类</param>
    Private Sub CreateLevelTable(uiapp As UIApplication)
        Try
            Dim uidoc As UIDocument = uiapp.ActiveUIDocument
            ' PickPoint throws when the user cancels; the Catch ends the command quietly.
            Dim pt As XYZ = uidoc.Selection.PickPoint("选取点位，放置层高表")
            ' If the user cancels, PickPoint throws instead of returning Nothing, and the Catch
            ' handles that case.
            If pt Is Nothing Then : Exit Sub : End If

            Using tr As New Transaction(_doc)
                tr.Start("create level table")
                '获取当前项目所有楼层信息，并按楼层编号降序排列
                Dim listFloors As List(Of FloorDefinition) = RevitDBOClass.GetRevitFloor(_doc)
                ' Integer.Parse throws on a non-numeric floor number. The Catch reports it
                ' and the uncommitted transaction is rolled back on dispose.
                listFloors = listFloors.OrderByDescending(Function(f) Integer.Parse(f.Number)).ToList

                '判断当前打开视图是否为柱墙图
                Dim isPoleWall As Boolean = GetIsPoleWall(_flag, _doc.ActiveView)

                Dim listRows As List(Of String()) = GetRowList(listFloors, isPoleWall)
                ' After the descending sort, row 0 is the highest floor, and its floor-height cell
                ' is blanked.
                listRows(0)(2) = ""
                '开始绘制表格
                DrawTable(pt, listRows, _doc.ActiveView)
                tr.Commit()
            End Using
        Catch ex As Exception
            ' A user cancel ends silently, and any other error is shown in a message box.
            If TypeOf ex IsNot Autodesk.Revit.Exceptions.OperationCanceledException Then
                MessageBox.Show(ex.Message, "提示")
            End If
        Finally
            ' Restores the form that btnPickSingle_Click hid, whether the routine succeeded,
            ' failed or was cancelled.
            If (Visible = False) Then : Visible = True : End If
        End Try
    End Sub

    ''' <summary>
    ''' 批量生成层高表
    ''' </summary>
    ''' <param name="uiapp">Revit界面显示类</param>
    Private Sub MultyCreateLevelTable(uiapp As UIApplication)

        Try
            Dim uidoc As UIDocument = uiapp.ActiveUIDocument
            ' One picked point is reused as the top-left corner on every selected view.
            Dim pt As XYZ = uidoc.Selection.PickPoint("选取点位，放置层高表")
            If pt Is Nothing Then : Exit Sub : End If

            Using tr As New Transaction(_doc)
                tr.Start("multiply create level table")
                '获取当前项目所有楼层信息，并按楼层编号降序排列
                Dim listFloors As List(Of FloorDefinition) = RevitDBOClass.GetRevitFloor(_doc)
                listFloors = listFloors.OrderByDescending(Function(f) Integer.Parse(f.Number)).ToList

                '遍历所有选择的布置图标
                For Each item As TreeNodeItem In ListDrawingItem
                    '设置布图名称
                    Dim drawName As String = item.Text

                    '根据布图名称，选择视图
                    Dim view As Element = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).FirstOrDefault(Function(v) v.Name.Equals(drawName))
                    ' A selected name that matches no ViewPlan is skipped without notice.
                    If view Is Nothing Then : Continue For : End If

                    '判断当前打开视图是否为柱墙图
                    Dim isPoleWall As Boolean = GetIsPoleWall(_flag, view)

                    Dim listRows As List(Of String()) = GetRowList(listFloors, isPoleWall)
                    ' Each view gets a fresh row list, so blanking the top floor's height cell
                    ' here affects only this view's table.
                    listRows(0)(2) = ""
                    '开始绘制表格
                    DrawTable(pt, listRows, view)
                Next

                ' One commit covers every view, so an exception in any view rolls back the tables
                ' already drawn in the others when the uncommitted transaction is disposed.
                tr.Commit()
            End Using
        Catch ex As Exception
            If TypeOf ex IsNot Autodesk.Revit.Exceptions.OperationCanceledException Then
                MessageBox.Show(ex.Message, "提示")
            End If
        Finally
            If (Visible = False) Then : Visible = True : End If
        End Try

    End Sub

    ''' <summary>
    ''' 绘制层高表
    ''' </summary>
    ''' <param name="topLeftPt">层高表的左上角顶点坐标</param>
    ''' <param name="listRows">所有层的数据之和</param>
    ''' <param name="view">楼层平面视图</param>
    Private Sub DrawTable(topLeftPt As XYZ, listRows As List(Of String()), view As ViewPlan)

        ' Called inside the caller's transaction, because it may duplicate a text type.
        Dim textNoteOpt As TextNoteOptions = GetTextNoteOption()
        'Create Lines 
        Const FEET_TO_MM As Double = 304.8  '英尺换算成毫米的系数值

        ' Millimetres are divided by 304.8 to get feet. The columns are 1500, 2000, 1500 and 1500
        ' mm, giving a total width of 6500 mm.
        Dim tableConstruct As New TableConstruct With {.ColumnWidth = {1500 / FEET_TO_MM, 2000 / FEET_TO_MM, 1500 / FEET_TO_MM, 1500 / FEET_TO_MM},
            .TiltleHeight = 1100 / FEET_TO_MM, .RowHeight = 800 / FEET_TO_MM}
        If (listRows.Count > 0) Then
            ' Example: three floors plus the header make four rows, so the height is 3 × 800 +
            ' 1100 = 3500 mm.
            Dim tableHeight = (((listRows.Count - 1) * tableConstruct.RowHeight) + tableConstruct.TiltleHeight)
            Dim tableWidth = tableConstruct.ColumnWidth.Sum
            ' Draws the left and top outer edges. The loop below draws the right edge of each
            ' column, and the last of these is the table's right border.
            _doc.Create.NewDetailCurve(view, Line.CreateBound(topLeftPt, topLeftPt.Add(New XYZ(0, -tableHeight, 0))))
            _doc.Create.NewDetailCurve(view, Line.CreateBound(topLeftPt, topLeftPt.Add(New XYZ(tableWidth, 0, 0))))

            Dim curentColumnStartPt As XYZ = topLeftPt
            For Each col As Double In tableConstruct.ColumnWidth
                curentColumnStartPt = curentColumnStartPt.Add(New XYZ(col, 0, 0))
                _doc.Create.NewDetailCurve(view, Line.CreateBound(curentColumnStartPt, curentColumnStartPt.Add(New XYZ(0, -tableHeight, 0))))
            Next

            curentColumnStartPt = topLeftPt
            ' The header is the last row of the list, so it sits at the bottom of the table and
            ' uses the taller title height.
            Dim lengTitle As Integer = listRows.Count - 1
            For i As Integer = 0 To listRows.Count - 1
                Dim items = listRows(i)
                If i = lengTitle Then
                    curentColumnStartPt = curentColumnStartPt.Add(New XYZ(0, -tableConstruct.TiltleHeight, 0))
                Else
                    curentColumnStartPt = curentColumnStartPt.Add(New XYZ(0, -tableConstruct.RowHeight, 0))
                End If
                _doc.Create.NewDetailCurve(view, Line.CreateBound(curentColumnStartPt, curentColumnStartPt.Add(New XYZ(tableWidth, 0, 0))))
                ' Each row's text baseline is RowHeight/8 (100 mm) above the row's lower line.
                Dim textPt As XYZ = curentColumnStartPt.Add(New XYZ(0, (tableConstruct.RowHeight / 8), 0))
                For j As Integer = 0 To items.Count() - 1
                    textPt = textPt.Add(New XYZ(tableConstruct.ColumnWidth(j) / 2, 0, 0))
                    ' A Nothing cell, such as a missing floor height, is drawn as empty text.
                    Dim strItem As String = IIf(String.IsNullOrEmpty(items(j)), "", items(j)).ToString()
                    Dim arrText As String() = strItem.Split("|")
                    ' A cell such as "墙柱砼|强度等级" is split into two notes: the first 400 mm above
                    ' the baseline, the second 100 mm below it.
                    If arrText.Count = 2 Then
                        TextNote.Create(_doc, view.Id, textPt.Add(New XYZ(0, (tableConstruct.RowHeight / 2), 0)), arrText(0), textNoteOpt)
                        TextNote.Create(_doc, view.Id, textPt.Add(New XYZ(0, (-tableConstruct.RowHeight / 8), 0)), arrText(1), textNoteOpt)
                    Else
                        TextNote.Create(_doc, view.Id, textPt, strItem, textNoteOpt)
                    End If
                    textPt = textPt.Add(New XYZ(tableConstruct.ColumnWidth(j) / 2, 0, 0))
                Next
            Next
        End If

    End Sub


    ''' <summary>
    ''' 获取标注的文字样式
    ''' </summary>
    Private Function GetTextNoteOption() As TextNoteOptions
        Dim textTypeName As String = "3.5_仿宋_cx_0.7"
        ' The text type is looked up by name, so a type left by an earlier run is reused instead
        ' of being created again.
        Dim textNoteType As Element = (From t As Element In New FilteredElementCollector(_doc).OfClass(GetType(TextNoteType)) Where t.Name.Equals(textTypeName)).FirstOrDefault
        If textNoteType Is Nothing Then
            Dim textNodeEle As Element = New FilteredElementCollector(_doc).OfClass(GetType(TextNoteType)).FirstOrDefault()
            ' When the named type is absent, the first text type in the document is duplicated
            ' under that name and then restyled.
            textNoteType = DirectCast(textNodeEle, TextNoteType).Duplicate(textTypeName)
            textNoteType.GetParameters("粗体")(0).Set(1)
            textNoteType.GetParameters("文字字体")(0).Set("仿宋_cx")
            textNoteType.GetParameters("背景")(0).Set(1)
            ' SetValueString reads "3.5" in the project's display units, not in feet.
            textNoteType.GetParameters("文字大小")(0).SetValueString("3.5")
            ' The width parameter is set under whichever of the two names the type exposes; if
            ' neither exists, it keeps the duplicated value.
            If (textNoteType.LookupParameter("宽度系数") IsNot Nothing) Then
                textNoteType.GetParameters("宽度系数")(0).SetValueString("0.7")
            ElseIf (textNoteType.LookupParameter("宽度因子") IsNot Nothing) Then
                textNoteType.GetParameters("宽度因子")(0).SetValueString("0.7")
            End If
        End If
        Dim txtNoteOpt As New TextNoteOptions()
        txtNoteOpt.HorizontalAlignment = HorizontalTextAlignment.Center
        txtNoteOpt.TypeId = textNoteType.Id
        ' The notes are centred on their point and rotated by π radians, which is 180 degrees.
        txtNoteOpt.Rotation = Math.PI
        Return txtNoteOpt
    End Function


    ''' <summary>
    ''' 获取是否生成柱墙层高表
    ''' </summary>
    ''' <param name="flag">标记</param>
    Private Function GetIsPoleWall(flag As Short, view As Autodesk.Revit.DB.ViewPlan) As Boolean

        ' Radio button choices (1 for wall/column, 2 for beam/floor) override the level lookup.
        ' Only flag 0 checks the view.
        If flag = 1 Then
            Return True
        ElseIf flag = 2 Then
            Return False
        Else
            ' With no radio choice, the view is a wall/column plan only when its name equals the
            ' "柱墙图" value stored on its generating level.
            Dim level As Level = view.GenLevel
            Dim drawingName = RevitDBOClass.GetPropertyValue(level, "柱墙图", doc)
            If (String.IsNullOrEmpty(drawingName) = False AndAlso view.Name.Equals(drawingName)) Then
                Return True
            Else : Return False : End If
        End If

    End Function


    Private Function GetRowList(listFloors As List(Of FloorDefinition), isPoleWall As Boolean) As List(Of String())

        Dim listRows As New List(Of String())

        For Each floor As FloorDefinition In listFloors
            listRows.Add(GetRowData(floor, isPoleWall))
        Next

        ' The header is appended after the floor rows, which keep the caller's high-to-low order.
        ' That is why DrawTable finds the header at the last index.
        If isPoleWall Then
            listRows.Add({"层号", "标高(M)", "层高(M)", "墙柱砼|强度等级"})
        Else
            listRows.Add({"层号", "标高(M)", "层高(M)", "梁板砼|强度等级"})
        End If
        Return listRows

    End Function
    ''' <summary>
    ''' 获取行数据，正序添加
    ''' </summary>
    Private Function GetRowData(currentFloor As FloorDefinition, isPoleWall As Boolean) As String()

        ' Four cells, indexes 0 to 3, one for each entry of ColumnWidth.
        Dim arrRow(3) As String

        Dim levelCurrent As Level = _doc.GetElement(currentFloor.mElementId)
        Dim levelNext As Level = RevitFloorClass.GetNextFloorLevel(_doc, levelCurrent)

        arrRow(0) = currentFloor.Number
        ' Elevation is in feet, and ×0.3048 converts it to metres. Example: 9.8425 ft becomes
        ' "3.000".
        arrRow(1) = Format(levelCurrent.Elevation * 0.3048, "0.000")
        ' The floor height is the gap to the next floor level in metres, with two decimals.
        ' Without a next level the cell stays Nothing.
        If levelNext IsNot Nothing Then
            Dim heigth As Double = (levelNext.Elevation - levelCurrent.Elevation) * 0.3048
            arrRow(2) = Format(heigth, "0.00").ToString()
        End If
        ' The grade column reads the column concrete grade for wall/column tables, and the beam
        ' concrete grade otherwise.
        If isPoleWall Then
            arrRow(3) = RevitDBOClass.GetPropertyValue(levelCurrent, "框架柱砼强度等级", _doc)
        Else
            arrRow(3) = RevitDBOClass.GetPropertyValue(levelCurrent, "梁砼强度等级", _doc)
        End If
        Return arrRow
    End Function


End Class
