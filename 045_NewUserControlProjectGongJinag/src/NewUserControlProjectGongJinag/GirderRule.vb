' Decides whether a picked Revit element may take a beam-only operation, and supplies shared
' appearance settings for DevExpress grids, vertical grids and tree lists and for WinForms
' DataGridView. SelectGirderRule returns 0 to accept, 1 to skip, 2 to reject and 3 for an
' unclassified element. It shares state with its caller through the ByRef RfeleIdList and
' ClassNameNot, which hold the last rejected element id and, keyed by id string, the reason stored
' for it. The appearance helpers give every grid light-grey lines, system highlight selection and
' 22-pixel rows.
Imports Autodesk.Revit.DB
Namespace NewUserControlProjectGongJinag
Public Class GirderRule
    ''' <summary>
    ''' str names the operation for the rejection message. When ismsg is False, only the "not a
    ''' beam" message box is suppressed, and msgValue still receives its text. Each rejection
    ''' replaces the caller's RfeleIdList with a new list that holds only this element's id.
    ''' </summary>
    Public Shared Function SelectGirderRule(ByVal insEle As Element, ByVal doc As Document, ByVal str As String, ByVal key As String, ByRef RfeleIdList As List(Of ElementId), ByRef ClassNameNot As Collection, Optional ismsg As Boolean = True, Optional ByRef msgValue As String = "") As Integer
        ' The floor list is read before any early return because it is needed both by the retry
        ' check and by the floor-setup check.
        Dim FloorNumberList = RevitLibIxreVik.RevitDBOClass.Get_Revit_AllFloorNumber(doc)
        ' Views and elements with a missing or negative type id are skipped with 1 before anything
        ' is recorded.
        If (TypeOf insEle Is View) OrElse insEle.GetTypeId Is Nothing OrElse insEle.GetTypeId.IntegerValue < 0 Then
            Return 1
        End If
        ' The classification parameter is read as text. An empty result means the element has not
        ' been classified.
        Dim strType As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(insEle, "构件类型", doc)

        ' An element that was rejected last time is re-evaluated only when its stored reason may
        ' have gone away. An id in the list with no stored reason is skipped.
        If RfeleIdList IsNot Nothing AndAlso RfeleIdList.Contains(insEle.Id) Then
            If ClassNameNot.Contains(insEle.Id.ToString) Then
                ' The element was rejected for missing floor setup, and floors now exist, so both
                ' records are dropped and evaluation goes on.
                If ClassNameNot(insEle.Id.ToString) = "floor" AndAlso FloorNumberList.Count > 0 Then
                    RfeleIdList.Remove(insEle.Id)
                    ClassNameNot.Remove(insEle.Id.ToString)
                ElseIf ClassNameNot(insEle.Id.ToString).ToString() <> "" OrElse strType = "" Then
                    Return 1
                Else
                    RfeleIdList.Remove(insEle.Id)
                End If
            Else
                Return 1
            End If
        End If
        ' Clears any stale entry first, because Collection.Add throws on a duplicate key and both
        ' branches below add under this id.
        If ClassNameNot.Contains(insEle.Id.ToString()) Then
            ClassNameNot.Remove(insEle.Id.ToString())
        End If
        If FloorNumberList Is Nothing OrElse FloorNumberList.Count = 0 Then
            ' RfeleIdList is replaced only when FloorTips returns False. Either way "floor" is
            ' stored as the reason, so a later call can retry once floors exist.
            If Not PromptWindow.FloorTips(doc, "未进行楼层设置，请先进行楼层设置。") Then
                RfeleIdList = New List(Of ElementId)
                RfeleIdList.Add(insEle.Id)
            End If
            ClassNameNot.Add("floor", insEle.Id.ToString())
            Return 2
        Else
            ' The element's type is stored under its id even when the element is accepted.
            ClassNameNot.Add(strType, insEle.Id.ToString())
            If TypeOf insEle Is View Then
                Return 0
            End If
            ' An unclassified element gets only msgValue here, with no message box, and the caller
            ' receives 3.
            If strType = "" Then
                RfeleIdList = New List(Of ElementId)
                RfeleIdList.Add(insEle.Id)
                msgValue = "构件未分类，请先进行构件分类。"
                Return 3
            Else
                ' String.Contains does a substring test against the whole list. For example, "次梁"
                ' and "连梁" match, while "柱" goes to the rejection message below. A fragment such
                ' as "框架" also matches here and is then turned away by the 梁 test on the next
                ' line.
                If "框架梁、次梁、独立梁、楼梯梁、连梁、基础梁".Contains(strType) Then
                    If (strType.Contains("梁")) AndAlso strType <> "梁跨标注线" Then
                        ' A rebar element whose type reads as a beam is rejected without any
                        ' message.
                        If Not TypeOf insEle Is Autodesk.Revit.DB.Structure.Rebar Then
                            Return 0
                        Else
                            RfeleIdList = New List(Of ElementId)
                            RfeleIdList.Add(insEle.Id)
                            Return 2
                        End If
                    Else
                        msgValue = "当前选择的不是梁构件，请选择梁类构件。"
                        If ismsg = True Then
                            MsgBox(msgValue, , "提示")
                        End If
                        RfeleIdList = New List(Of ElementId)
                        RfeleIdList.Add(insEle.Id)
                        Return 2
                    End If
                Else
                    ' This message box is shown whatever ismsg is set to, with str inserted as the
                    ' operation name.
                    MsgBox("该构件类型不能使用" & str & "，请重新选择构件！" + vbLf + "可进行" & str & "设置的构件类型有：框架梁、非框架梁、独立梁、梯梁、连梁、基础主梁、基础次梁、基础联系梁。", , "提示")
                    RfeleIdList = New List(Of ElementId)
                    RfeleIdList.Add(insEle.Id)
                    Return 2
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Focused and selected cells use the system highlight colour, and grid lines are grey
    ''' 206,206,206. Column moving, filtering and sorting are turned off, so the row order stays as
    ''' bound.
    ''' </summary>
    Public Shared Sub SetGridViewAppearance(ByRef GridView1 As DevExpress.XtraGrid.Views.Grid.GridView)


        '选中行颜色修改
        GridView1.Appearance.FocusedCell.BackColor = System.Drawing.SystemColors.Highlight
        GridView1.Appearance.FocusedCell.Options.UseBackColor = True

        GridView1.Appearance.SelectedRow.BackColor = System.Drawing.SystemColors.Highlight
        GridView1.Appearance.SelectedRow.Options.UseBackColor = True '设置修改选定行的颜色属性生效

        GridView1.Appearance.HorzLine.BackColor = System.Drawing.Color.FromArgb(206, 206, 206)
        GridView1.Appearance.HorzLine.Options.UseBackColor = True

        GridView1.Appearance.SelectedRow.BackColor = System.Drawing.SystemColors.Highlight
        GridView1.Appearance.SelectedRow.Options.UseBackColor = True   '设置修改选定行的颜色属性生效
        GridView1.Appearance.VertLine.BackColor = System.Drawing.Color.FromArgb(206, 206, 206)
        GridView1.Appearance.VertLine.Options.UseBackColor = True

        GridView1.OptionsCustomization.AllowColumnMoving = False
        GridView1.OptionsCustomization.AllowFilter = False
        GridView1.OptionsCustomization.AllowSort = False
        GridView1.OptionsFilter.AllowColumnMRUFilterList = False
        GridView1.OptionsSelection.EnableAppearanceFocusedCell = False
        GridView1.OptionsSelection.MultiSelect = True
        ' CellSelect lets the user select ranges of cells. The banded version below selects whole
        ' rows instead.
        GridView1.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CellSelect
        GridView1.OptionsView.RowAutoHeight = True
        GridView1.OptionsView.ShowGroupPanel = False
        GridView1.OptionsView.ShowIndicator = False
        GridView1.RowHeight = 22
    End Sub
    ''' <summary>
    ''' Same settings as SetGridViewAppearance except that multi-selection works on whole rows.
    ''' </summary>
    Public Shared Sub SetBandedGridViewAppearance(ByRef GridView1 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView)
        GridView1.Appearance.FocusedCell.BackColor = System.Drawing.SystemColors.Highlight
        GridView1.Appearance.FocusedCell.Options.UseBackColor = True
        GridView1.Appearance.SelectedRow.BackColor = System.Drawing.SystemColors.Highlight
        GridView1.Appearance.SelectedRow.Options.UseBackColor = True '设置修改选定行的颜色属性生效
        GridView1.Appearance.HorzLine.BackColor = System.Drawing.Color.FromArgb(206, 206, 206)
        GridView1.Appearance.HorzLine.Options.UseBackColor = True
        GridView1.Appearance.SelectedRow.BackColor = System.Drawing.SystemColors.Highlight
        GridView1.Appearance.SelectedRow.Options.UseBackColor = True   '设置修改选定行的颜色属性生效
        GridView1.Appearance.VertLine.BackColor = System.Drawing.Color.FromArgb(206, 206, 206)
        GridView1.Appearance.VertLine.Options.UseBackColor = True
        GridView1.OptionsCustomization.AllowColumnMoving = False
        GridView1.OptionsCustomization.AllowFilter = False
        GridView1.OptionsCustomization.AllowSort = False
        GridView1.OptionsFilter.AllowColumnMRUFilterList = False
        GridView1.OptionsSelection.EnableAppearanceFocusedCell = False
        GridView1.OptionsSelection.MultiSelect = True
        GridView1.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.RowSelect
        GridView1.OptionsView.RowAutoHeight = True
        GridView1.OptionsView.ShowGroupPanel = False
        GridView1.OptionsView.ShowIndicator = False
        GridView1.RowHeight = 22
    End Sub
    ''' <summary>
    ''' Column headers are centred and wrap. All cells share one style: a white background, left
    ''' alignment and no wrapping.
    ''' </summary>
    Public Shared Sub SetDataGridView(ByRef GridView As DataGridView)
        Dim ColumnHeader As New DataGridViewCellStyle()
        Dim RowHeader As New DataGridViewCellStyle()
        Dim CellsDefault As New DataGridViewCellStyle()

        ColumnHeader.Alignment = DataGridViewContentAlignment.MiddleCenter
        ColumnHeader.Font = New Font("宋体", 12.0!, FontStyle.Regular, GraphicsUnit.Pixel, CType(134, Byte))
        ColumnHeader.ForeColor = SystemColors.WindowText
        ColumnHeader.SelectionBackColor = SystemColors.Highlight
        ColumnHeader.SelectionForeColor = SystemColors.HighlightText
        ColumnHeader.WrapMode = DataGridViewTriState.[True]

        RowHeader.Alignment = DataGridViewContentAlignment.MiddleLeft
        RowHeader.BackColor = System.Drawing.Color.White
        RowHeader.Font = New Font("宋体", 12.0!, FontStyle.Regular, GraphicsUnit.Pixel, CType(134, Byte))
        RowHeader.ForeColor = SystemColors.ControlText
        RowHeader.SelectionBackColor = SystemColors.Highlight
        RowHeader.SelectionForeColor = SystemColors.HighlightText
        RowHeader.WrapMode = DataGridViewTriState.[False]
        GridView.ColumnHeadersHeight = 22
        GridView.ColumnHeadersDefaultCellStyle = ColumnHeader
        ' With AutoSize, the header height grows to fit wrapped header text, so the 22 set above
        ' is only the starting height.
        GridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        GridView.DefaultCellStyle = RowHeader
        GridView.GridColor = System.Drawing.Color.FromArgb(206, 206, 206)
        GridView.RowHeadersVisible = False
        GridView.RowHeadersWidth = 22
        GridView.AllowUserToAddRows = False
        GridView.AllowUserToResizeRows = False
        GridView.BackgroundColor = System.Drawing.Color.White
        ' Each call attaches another Paint handler, so styling the same grid twice draws its
        ' border twice.
        AddHandler GridView.Paint, AddressOf GridView_Paint
    End Sub

    ''' <summary>
    ''' The grey border is drawn at width-1 and height-1 because DrawRectangle covers one pixel
    ''' beyond its size. For a 100-pixel-wide grid, the right edge lands on pixel 99, the last
    ''' visible one. The pen is disposed after each paint.
    ''' </summary>
    Private Shared Sub GridView_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs)
        Dim p As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.FromArgb(206, 206, 206))
        Dim d As DataGridView = DirectCast(sender, DataGridView)
        e.Graphics.DrawRectangle(p, New System.Drawing.Rectangle(0, 0, d.Width - 1, d.Height - 1))
        p.Dispose()
    End Sub
    ''' <summary>
    ''' Band borders and lines use the same grey as the other grids, and category rows use
    ''' Gainsboro. The focused row and the hidden-selection row both use the highlight colour, so
    ''' the selection looks the same after the control loses focus.
    ''' </summary>
    Public Shared Sub SetVGridControlAppearance(ByRef VGridControl1 As DevExpress.XtraVerticalGrid.VGridControl)
        VGridControl1.OptionsBehavior.ResizeRowHeaders = False
        VGridControl1.Appearance.BandBorder.BackColor = System.Drawing.Color.FromArgb(206, 206, 206)
        VGridControl1.Appearance.BandBorder.Options.UseBackColor = True
        VGridControl1.Appearance.Category.BackColor = System.Drawing.Color.Gainsboro
        VGridControl1.Appearance.Category.Options.UseBackColor = True
        VGridControl1.Appearance.FocusedRow.BackColor = System.Drawing.SystemColors.Highlight
        VGridControl1.Appearance.FocusedRow.Options.UseBackColor = True

        VGridControl1.Appearance.HorzLine.BackColor = System.Drawing.Color.FromArgb(206, 206, 206)
        VGridControl1.Appearance.HorzLine.Options.UseBackColor = True
        VGridControl1.Appearance.VertLine.BackColor = System.Drawing.Color.FromArgb(206, 206, 206)
        VGridControl1.Appearance.VertLine.Options.UseBackColor = True
        VGridControl1.Appearance.PressedRow.Options.UseBackColor = True
        VGridControl1.Appearance.PressedRow.Options.UseBorderColor = True
        VGridControl1.Appearance.PressedRow.Options.UseFont = True
        VGridControl1.Appearance.PressedRow.Options.UseForeColor = True
        VGridControl1.Appearance.PressedRow.Options.UseImage = True
        VGridControl1.Appearance.PressedRow.Options.UseTextOptions = True
        VGridControl1.Appearance.RowHeaderPanel.BackColor = System.Drawing.Color.FromArgb(240, 240, 240)
        VGridControl1.Appearance.RowHeaderPanel.Options.UseBackColor = True
        VGridControl1.Appearance.HideSelectionRow.BackColor = System.Drawing.SystemColors.Highlight
        VGridControl1.Appearance.HideSelectionRow.Options.UseBackColor = True
    End Sub
    ''' <summary>
    ''' Makes the tree read-only, with check boxes, and hides the column headers, grid lines and
    ''' indicator, so only the checkable node text is shown.
    ''' </summary>
    Public Shared Sub SetTreeListAppearance(ByRef TreeList1 As DevExpress.XtraTreeList.TreeList)
        TreeList1.OptionsBehavior.Editable = False
        TreeList1.OptionsView.ShowCheckBoxes = True
        TreeList1.OptionsView.ShowColumns = False
        TreeList1.OptionsView.ShowHorzLines = False
        TreeList1.OptionsView.ShowIndicator = False
        TreeList1.OptionsView.ShowVertLines = False
        TreeList1.OptionsView.ShowHorzLines = False
    End Sub
End Class
End Namespace
