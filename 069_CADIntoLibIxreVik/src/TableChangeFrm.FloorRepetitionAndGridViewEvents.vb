' Handles the rebar-table review grid of TableChangeFrm for the two table types selected in
' ComboBoxLX: the column table ("柱钢筋表") and the beam table ("梁钢筋表"). A shared check reports
' whether a record's floors overlap another record of the same Kind in TableRebarDataList. Cell
' drawing highlights the cells behind each row's GroupCaption, and editing the level offset
' recomputes every row's Floor from its LevelStr. Moving the row focus selects the matching TagId
' in grdSrcData. Both row and column focus changes call SetSelection, which refills the shared
' combo-box editor for the focused column. Every handler branches on ComboBoxLX.Text and casts
' rows to that table's class, so the selected table type and the grid's row objects must agree.
Imports RevitLibIxreVik
Imports GraphicsMathLib
Imports CadLib
Imports System.Text.RegularExpressions
Imports CADIntoLibIxreVik.TableChangeFrm
Imports RebarChange
Imports DevExpress.XtraEditors.Repository
Imports SqlDbOperating

Partial Public Class TableChangeFrm
    Inherits System.Windows.Forms.Form
    Implements FuncIxreVik.IModelChangeUpdata, FuncIxreVik.BaseFormInterFace

    ''' <summary>
    ''' Returns True when rebarData shares at least one floor with another record in
    ''' TableRebarDataList that has the same Kind but a different TagId. str names the table type
    ''' and decides which class both sides are cast to. A missing or empty list gives False, and so
    ''' does any str other than the two table names, because Case Else does nothing.
    ''' </summary>
    Public Shared Function FloorRepetition(ByVal rebarData As Object, ByVal str As String) As Boolean

        If TableRebarDataList Is Nothing Then Return False
        If TableRebarDataList.Count = 0 Then Return False

        ' The scan stops at the first overlap it finds. List entries with no Kind or no Floor are
        ' skipped, and the TagId test keeps a record from matching itself.
        For i As Integer = 0 To TableRebarDataList.Count - 1
            Select Case str
                Case "柱钢筋表"
                    ' rebarData and each list entry are cast to the class of the named table, so
                    ' the list must hold that class whenever this str is passed.
                    Dim poleData As PoleRebarTableDataClass = CType(rebarData, PoleRebarTableDataClass)
                    Dim _TableRebarData As PoleRebarTableDataClass = CType(TableRebarDataList(i), PoleRebarTableDataClass)
                    If _TableRebarData Is Nothing Then Continue For
                    If String.IsNullOrEmpty(_TableRebarData.Kind) Then Continue For

                    If Not String.IsNullOrEmpty(_TableRebarData.Floor) Then

                        If poleData.TagId <> _TableRebarData.TagId Then
                            If poleData.Kind = _TableRebarData.Kind Then

                                ' Both floor strings go through newRegx, lose every space and are
                                ' split on commas, and the pieces are then compared by exact
                                ' string match. Example: if the cleaned strings are "1,2,3" and
                                ' "3,4", the pieces "1", "2" and "3" are checked against "3" and
                                ' "4", and "3" returns True.
                                Dim floorStr1 As String = newRegx.Replace(poleData.Floor.Trim, "")
                                Dim floorStr2 As String = newRegx.Replace(_TableRebarData.Floor.Trim, "")
                                floorStr1 = floorStr1.Replace(" ", "")
                                floorStr2 = floorStr2.Replace(" ", "")
                                Dim flrStr1 As String() = floorStr1.Trim.Split(","c)
                                Dim flrStr2 As String() = floorStr2.Trim.Split(","c)

                                For Each str1 As String In flrStr1

                                    If flrStr2.Contains(str1) Then

                                        Return True

                                    End If

                                Next

                            End If
                        End If

                    End If

                Case "梁钢筋表"
                    ' Same overlap test as the column branch, applied to the beam record class.
                    Dim beamData As BeamRebarTableDataClass = CType(rebarData, BeamRebarTableDataClass)
                    Dim _TableRebarData As BeamRebarTableDataClass = CType(TableRebarDataList(i), BeamRebarTableDataClass)
                    If _TableRebarData Is Nothing Then Continue For
                    If String.IsNullOrEmpty(_TableRebarData.Kind) Then Continue For

                    If Not String.IsNullOrEmpty(_TableRebarData.Floor) Then

                        If beamData.TagId <> _TableRebarData.TagId Then
                            If beamData.Kind = _TableRebarData.Kind Then

                                Dim floorStr1 As String = newRegx.Replace(beamData.Floor.Trim, "")
                                Dim floorStr2 As String = newRegx.Replace(_TableRebarData.Floor.Trim, "")
                                floorStr1 = floorStr1.Replace(" ", "")
                                floorStr2 = floorStr2.Replace(" ", "")
                                Dim flrStr1 As String() = floorStr1.Trim.Split(","c)
                                Dim flrStr2 As String() = floorStr2.Trim.Split(","c)

                                For Each str1 As String In flrStr1

                                    If flrStr2.Contains(str1) Then

                                        Return True

                                    End If

                                Next

                            End If
                        End If

                    End If


                Case Else
            End Select

        Next

        Return False

    End Function

#Region "vb文件"
    ''' <summary>
    ''' Colours cells according to the group each row was sorted into. Blue marks the single cell at
    ''' fault. Red, used when every rebar field is empty, is applied without a column test, so every
    ''' cell of that row turns red.
    ''' </summary>
    Private Sub GridView1_CustomDrawCell(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles GridView1.CustomDrawCell
        Select Case ComboBoxLX.Text
            Case "柱钢筋表"
                Dim rowHandle2 As PoleRebarTableDataClass = Me.GridView1.GetRow(e.RowHandle)
                ' The ElseIf order matters. An empty Floor takes this first branch whatever the
                ' GroupCaption is, so such a row gets no other highlight. An empty Kind likewise
                ' wins over every later group.
                If rowHandle2.GroupCaption = "未设置所属楼层" OrElse String.IsNullOrEmpty(rowHandle2.Floor) Then
                    If e.Column.Caption = "所属楼层" AndAlso String.IsNullOrEmpty(rowHandle2.Floor) Then e.Appearance.BackColor = Color.FromArgb(0, 128, 255)
                ElseIf rowHandle2.GroupCaption = "所属楼层重复选择" Then
                    If e.Column.Caption = "所属楼层" AndAlso rowHandle2.IsCF = True Then e.Appearance.BackColor = Color.FromArgb(0, 128, 255)
                ElseIf rowHandle2.GroupCaption = "未设置所属构件" OrElse String.IsNullOrEmpty(rowHandle2.Kind) Then
                    If e.Column.Caption = "所属构件" AndAlso String.IsNullOrEmpty(rowHandle2.Kind) Then e.Appearance.BackColor = Color.FromArgb(0, 128, 255)
                ElseIf rowHandle2.GroupCaption = "缺少配筋信息" Then
                    ' The red fill needs all seven column rebar fields to be empty; if one of them
                    ' is filled, the row stays uncoloured even in this group.
                    If String.IsNullOrEmpty(rowHandle2.ZXSteel) AndAlso String.IsNullOrEmpty(rowHandle2.AngleSteel) AndAlso String.IsNullOrEmpty(rowHandle2.BCentralTendon) _
                        AndAlso String.IsNullOrEmpty(rowHandle2.HCentralTendon) AndAlso String.IsNullOrEmpty(rowHandle2.Hooping) AndAlso String.IsNullOrEmpty(rowHandle2.TypeSteel) _
                        AndAlso String.IsNullOrEmpty(rowHandle2.KernelStrrl) Then
                        e.Appearance.BackColor = Color.FromArgb(255, 80, 80)
                    End If
                ElseIf rowHandle2.GroupCaption = "箍筋类型未匹配到箍筋图形" Then
                    ' The stirrup-type cell turns blue only when GjzsId is 0 and the cell actually
                    ' holds a value.
                    If rowHandle2.GjzsId = 0 Then
                        If e.Column.Caption = "箍筋类型" Then
                            If Not e.CellValue Is Nothing Then e.Appearance.BackColor = Color.FromArgb(0, 128, 255)
                        End If
                    End If
                ElseIf rowHandle2.GroupCaption = "配筋信息不满足格式要求" Then
                    ' RebarCorrectList holds column captions; each listed column that has a value
                    ' is painted blue.
                    If rowHandle2.RebarCorrectList.Contains(e.Column.Caption) Then
                        If Not e.CellValue Is Nothing Then

                            e.Appearance.BackColor = Color.FromArgb(0, 128, 255)

                        End If
                    End If
                End If
            Case "梁钢筋表"
                ' The beam branch mirrors the column branch, with the six beam rebar fields in the
                ' missing-rebar test.
                Dim rowHandle2 As BeamRebarTableDataClass = Me.GridView1.GetRow(e.RowHandle)
                If rowHandle2.GroupCaption = "未设置所属楼层" OrElse String.IsNullOrEmpty(rowHandle2.Floor) Then
                    If e.Column.Caption = "所属楼层" AndAlso String.IsNullOrEmpty(rowHandle2.Floor) Then e.Appearance.BackColor = Color.FromArgb(0, 128, 255)
                ElseIf rowHandle2.GroupCaption = "所属楼层重复选择" Then
                    If e.Column.Caption = "所属楼层" AndAlso rowHandle2.IsCF = True Then e.Appearance.BackColor = Color.FromArgb(0, 128, 255)
                ElseIf rowHandle2.GroupCaption = "未设置所属构件" OrElse String.IsNullOrEmpty(rowHandle2.Kind) Then
                    If e.Column.Caption = "所属构件" AndAlso String.IsNullOrEmpty(rowHandle2.Kind) Then e.Appearance.BackColor = Color.FromArgb(0, 128, 255)
                ElseIf rowHandle2.GroupCaption = "缺少配筋信息" Then
                    If String.IsNullOrEmpty(rowHandle2.UpperSteel) AndAlso String.IsNullOrEmpty(rowHandle2.LowerSteel) AndAlso String.IsNullOrEmpty(rowHandle2.LateralSteel) _
                        AndAlso String.IsNullOrEmpty(rowHandle2.Hooping) AndAlso String.IsNullOrEmpty(rowHandle2.TypeSteel) _
                        AndAlso String.IsNullOrEmpty(rowHandle2.StretchingSteel) Then
                        e.Appearance.BackColor = Color.FromArgb(255, 80, 80)
                    End If
                ElseIf rowHandle2.GroupCaption = "箍筋类型未匹配到箍筋图形" Then
                    If rowHandle2.GjzsId = 0 Then
                        If e.Column.Caption = "箍筋类型" Then
                            If Not e.CellValue Is Nothing Then e.Appearance.BackColor = Color.FromArgb(0, 128, 255)
                        End If
                    End If
                ElseIf rowHandle2.GroupCaption = "配筋信息不满足格式要求" Then
                    If rowHandle2.RebarCorrectList.Contains(e.Column.Caption) Then
                        If Not e.CellValue Is Nothing Then

                            e.Appearance.BackColor = Color.FromArgb(0, 128, 255)

                        End If
                    End If
                End If
            Case Else

        End Select

    End Sub

    Private Sub rbVTableCheck_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub txtLevelOffset_Leave(sender As Object, e As EventArgs) Handles txtLevelOffset.Leave
        ' The range check uses the rounded value, in line with how CInt rounds below. For example,
        ' "2147483647.4" passes while "2147483648" is rejected. Invalid text is reset to 50, and
        ' the method returns before any floors are recomputed.
        If Not IsNumeric(Me.txtLevelOffset.Text) OrElse Math.Round(CDbl(Me.txtLevelOffset.Text)) > Integer.MaxValue OrElse Math.Round(CDbl(Me.txtLevelOffset.Text)) < Integer.MinValue Then
            MsgBox("输入的数据不是数字，设置为默认值", MsgBoxStyle.Information, "错误信息")
            Me.txtLevelOffset.Text = 50
            Return
        End If

        ' The floor definitions converted from floorlist, together with the integer offset, build
        ' the converter that each row's level string goes through.
        Dim cadfloorDefList As New List(Of CADFloorDefinition)
        cadfloorDefList = RevitTransCadGraphy.FloorDefinitionChangeCad(floorlist)
        Dim floorChange As New CADFloorChangeClass(cadfloorDefList, CInt(Me.txtLevelOffset.Text))

        Select Case ComboBoxLX.Text
            Case "柱钢筋表"
                ' DataRowCount covers data rows only, and the new Floor is written directly into
                ' each row object.
                For j As Integer = 0 To GridView1.DataRowCount - 1
                    Dim poleData As PoleRebarTableDataClass = Me.GridView1.GetRow(j)
                    If poleData Is Nothing Then Continue For
                    Dim oldFloorStr As String = poleData.LevelStr
                    ' ChangeStrFloor maps the row's LevelStr to a floor string, and GetFloorName
                    ' turns that into the name stored in Floor. An empty mapping leaves the row's
                    ' existing Floor untouched.
                    Dim floorStr As String = floorChange.ChangeStrFloor(oldFloorStr, False)
                    If String.IsNullOrEmpty(floorStr) Then Continue For
                    Dim FloorName As String = GetFloorName(floorStr)
                    poleData.Floor = FloorName

                Next
            Case "梁钢筋表"
                For j As Integer = 0 To GridView1.DataRowCount - 1
                    Dim beamData As BeamRebarTableDataClass = Me.GridView1.GetRow(j)
                    If beamData Is Nothing Then Continue For
                    Dim oldFloorStr As String = beamData.LevelStr
                    Dim floorStr As String = floorChange.ChangeStrFloor(oldFloorStr, False)
                    If String.IsNullOrEmpty(floorStr) Then Continue For
                    Dim FloorName As String = GetFloorName(floorStr)
                    beamData.Floor = FloorName
                Next
            Case Else

        End Select
    End Sub

    Private Sub txtLevelOffset_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLevelOffset.KeyPress
        ' Only digits and backspace are accepted, so a minus sign or a decimal point cannot be
        ' typed. Pasted text is still checked by the Leave handler.
        If e.KeyChar <> vbBack AndAlso Not Char.IsDigit(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub GridView1_FocusedColumnChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedColumnChangedEventArgs) Handles GridView1.FocusedColumnChanged

        ' Keeps the combo editor's item list in step with the newly focused column.
        SetSelection()

    End Sub

    ''' <summary>
    ''' Links the grid to the source data view by looking up the focused row's TagId in the first
    ''' cell of the grdSrcData rows.
    ''' </summary>
    Private Sub GridView1_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView1.FocusedRowChanged
        Dim tagid As Object = Nothing
        Select Case ComboBoxLX.Text
            Case "柱钢筋表"
                Dim poleRebarData As PoleRebarTableDataClass = Me.GridView1.GetRow(e.FocusedRowHandle)
                If poleRebarData Is Nothing Then Return
                tagid = poleRebarData.TagId
            Case "梁钢筋表"
                Dim beamData As BeamRebarTableDataClass = Me.GridView1.GetRow(e.FocusedRowHandle)
                If beamData Is Nothing Then Return
                tagid = beamData.TagId
            Case Else

        End Select

        ' Without a known table type or a row object there is no TagId, and the source view keeps
        ' its current selection.
        If tagid Is Nothing Then Return
        Me.grdSrcData.ClearSelection()
        ' The first row whose first cell equals the TagId as an integer is selected and scrolled
        ' to the top. If nothing matches, the earlier ClearSelection leaves no row selected.
        For i As Integer = 0 To grdSrcData.Rows.Count - 1
            Dim cellValue As Object = Me.grdSrcData.Rows(i).Cells(0).Value
            If cellValue Is Nothing Then Continue For
            If CInt(tagid) = CInt(cellValue.ToString) Then

                grdSrcData.Rows(i).Selected = True
                grdSrcData.FirstDisplayedScrollingRowIndex = i
                Exit For
            End If
        Next

        ' Called after the lookup even when no source row matched, so the editor list always
        ' follows the newly focused row.
        SetSelection()

    End Sub

    ''' <summary>
    ''' Rebuilds RepositoryItemComboBox1 for the focused column from the grid's own values plus
    ''' fixed defaults. Each value is kept only if RegexClass.Verify accepts it for the named
    ''' pattern, duplicates are dropped, and defaults are appended only when absent. Example: values
    ''' "4C25", "4C25" and "4C22" in the corner-bar column yield "4C25", "4C22", "12C22".
    ''' </summary>
    Public Sub SetSelection()

        ' These two returns come before Items.Clear, so the previous list stays in place. The
        ' caption test below comes after the clear, so those four columns are left with an empty
        ' list.
        If Me.GridView1.Columns.Count <= 1 Then Return
        If Me.GridView1.FocusedColumn Is Nothing Then Return
        RepositoryItemComboBox1.Items.Clear()
        Dim str1 As String = Me.GridView1.FocusedColumn.Caption
        Dim tempList2 As New List(Of String)
        If str1 = "编号" Or str1 = "标高" Or str1 = "箍筋类型" Or str1 = "BxH(圆柱直径)" Then
            Return
        End If

        ' The caption decides which row class is read. Column-table captions cast rows to
        ' PoleRebarTableDataClass, and beam captions such as "箍筋" or "上部通长筋" cast them to
        ' BeamRebarTableDataClass.
        If str1 = "角筋" Then
            For i As Integer = 0 To GridView1.RowCount - 1
                Dim data As PoleRebarTableDataClass = Me.GridView1.GetRow(i)
                Dim checkstr As String = ""
                If data Is Nothing OrElse data.AngleSteel = "" OrElse RegexLib.RegexClass.Verify("角筋1", data.AngleSteel, checkstr) = False Then
                    Continue For
                End If
                If Not tempList2.Contains(data.AngleSteel) Then tempList2.Add(data.AngleSteel)
            Next
            If tempList2.Contains("4C22") = False Then
                tempList2.Add("4C22")
            End If
            If tempList2.Contains("12C22") = False Then
                tempList2.Add("12C22")
            End If
        ElseIf str1 = "B边一侧中部筋" Then
            For i As Integer = 0 To GridView1.RowCount - 1
                Dim data As PoleRebarTableDataClass = Me.GridView1.GetRow(i)
                Dim checkstr As String = ""
                ' The B-side, H-side and all-longitudinal columns are validated with the same
                ' "角筋1" pattern as the corner bars.
                If data Is Nothing OrElse data.BCentralTendon = "" OrElse RegexLib.RegexClass.Verify("角筋1", data.BCentralTendon, checkstr) = False Then
                    Continue For
                End If
                If Not tempList2.Contains(data.BCentralTendon) Then tempList2.Add(data.BCentralTendon)
            Next
            If tempList2.Contains("4C22") = False Then
                tempList2.Add("4C22")
            End If
            If tempList2.Contains("12C22") = False Then
                tempList2.Add("12C22")
            End If
        ElseIf str1 = "H边一侧中部筋" Then
            For i As Integer = 0 To GridView1.RowCount - 1
                Dim data As PoleRebarTableDataClass = Me.GridView1.GetRow(i)
                Dim checkstr As String = ""
                If data Is Nothing OrElse data.HCentralTendon = "" OrElse RegexLib.RegexClass.Verify("角筋1", data.HCentralTendon, checkstr) = False Then
                    Continue For
                End If
                If Not tempList2.Contains(data.HCentralTendon) Then tempList2.Add(data.HCentralTendon)
            Next
            If tempList2.Contains("4C22") = False Then
                tempList2.Add("4C22")
            End If
            If tempList2.Contains("12C22") = False Then
                tempList2.Add("12C22")
            End If

        ElseIf str1 = "全部纵向钢筋" Then
            For i As Integer = 0 To GridView1.RowCount - 1
                Dim data As PoleRebarTableDataClass = Me.GridView1.GetRow(i)
                Dim checkstr As String = ""
                If data Is Nothing OrElse data.ZXSteel = "" OrElse RegexLib.RegexClass.Verify("角筋1", data.ZXSteel, checkstr) = False Then
                    Continue For
                End If
                If Not tempList2.Contains(data.ZXSteel) Then tempList2.Add(data.ZXSteel)
            Next
            ' Only "12C22" is added as a default here, whereas the corner and side columns also
            ' get "4C22".
            If tempList2.Contains("12C22") = False Then
                tempList2.Add("12C22")
            End If
        ElseIf str1 = "箍筋配筋" Then
            For i As Integer = 0 To GridView1.RowCount - 1
                Dim data As PoleRebarTableDataClass = Me.GridView1.GetRow(i)
                Dim checkstr As String = ""
                If data Is Nothing OrElse data.Hooping = "" OrElse RegexLib.RegexClass.Verify("箍筋", data.Hooping, checkstr) = False Then
                    Continue For
                End If
                If Not tempList2.Contains(data.Hooping) Then tempList2.Add(data.Hooping)
            Next
            If tempList2.Contains("A8@200") = False Then
                tempList2.Add("A8@200")
            End If
            If tempList2.Contains("A8@100/200") = False Then
                tempList2.Add("A8@100/200")
            End If
        ElseIf str1 = "箍筋" Then
            For i As Integer = 0 To GridView1.RowCount - 1
                Dim data As BeamRebarTableDataClass = Me.GridView1.GetRow(i)
                Dim checkstr As String = ""
                If data Is Nothing OrElse data.Hooping = "" OrElse RegexLib.RegexClass.Verify("箍筋", data.Hooping, checkstr) = False Then
                    Continue For
                End If
                If Not tempList2.Contains(data.Hooping) Then tempList2.Add(data.Hooping)
            Next
            If tempList2.Contains("A8@200") = False Then
                tempList2.Add("A8@200")
            End If
            If tempList2.Contains("A8@100/200") = False Then
                tempList2.Add("A8@100/200")
            End If
        ElseIf str1 = "核心区配筋" Then
            For i As Integer = 0 To GridView1.RowCount - 1
                Dim data As PoleRebarTableDataClass = Me.GridView1.GetRow(i)
                Dim checkstr As String = ""
                If data Is Nothing OrElse data.KernelStrrl = "" OrElse RegexLib.RegexClass.Verify("核心区箍筋", data.KernelStrrl, checkstr) = False Then
                    Continue For
                End If
                If Not tempList2.Contains(data.KernelStrrl) Then tempList2.Add(data.KernelStrrl)
            Next
            If tempList2.Contains("A8@200") = False Then
                tempList2.Add("A8@200")
            End If
            If tempList2.Contains("A8@100/200") = False Then
                tempList2.Add("A8@100/200")
            End If
        ElseIf str1 = "上部通长筋" Then
            For i As Integer = 0 To GridView1.RowCount - 1
                Dim data As BeamRebarTableDataClass = Me.GridView1.GetRow(i)
                Dim checkstr As String = ""
                If data Is Nothing OrElse data.UpperSteel = "" OrElse RegexLib.RegexClass.Verify("上部通长筋", data.UpperSteel, checkstr) = False Then
                    Continue For
                End If
                If Not tempList2.Contains(data.UpperSteel) Then tempList2.Add(data.UpperSteel)
            Next
            ' The default entries are appended in list order after the values found in the grid,
            ' skipping any the grid already supplied.
            Dim tempList3 As New List(Of String) From {"2C12", "(2C14)", "(2C14)/2C14", "(2C14)/2C22+2C20", "2C22+2C20", "4C20 2/2",
                 "2C22/2C20", "2C22+2C20/2C22+2C20"}
            For Each item As String In tempList3
                If Not tempList2.Contains(item) Then tempList2.Add(item)
            Next

        ElseIf str1 = "下部通长筋" Then
            For i As Integer = 0 To GridView1.RowCount - 1
                Dim data As BeamRebarTableDataClass = Me.GridView1.GetRow(i)
                Dim checkstr As String = ""
                If data Is Nothing OrElse data.LowerSteel = "" OrElse RegexLib.RegexClass.Verify("下部通长筋", data.LowerSteel, checkstr) = False Then
                    Continue For
                End If
                If Not tempList2.Contains(data.LowerSteel) Then tempList2.Add(data.LowerSteel)
            Next
            Dim tempList3 As New List(Of String) From {"2C22", "2C22+2C20", "4C20 2/2",
                 "2C22/2C20", "2C22+2C20/2C22+2C20"}
            For Each item As String In tempList3
                If Not tempList2.Contains(item) Then tempList2.Add(item)
            Next

        ElseIf str1 = "侧面筋(总配筋值)" Then
            For i As Integer = 0 To GridView1.RowCount - 1
                Dim data As BeamRebarTableDataClass = Me.GridView1.GetRow(i)
                Dim checkstr As String = ""
                If data Is Nothing OrElse data.LateralSteel = "" OrElse RegexLib.RegexClass.Verify("腰筋", data.LateralSteel, checkstr) = False Then
                    Continue For
                End If
                If Not tempList2.Contains(data.LateralSteel) Then tempList2.Add(data.LateralSteel)
            Next
            ' The side-bar defaults carry the "N" and "G" prefixes that values accepted by the
            ' "腰筋" pattern are offered with.
            If tempList2.Contains("N 2C14") = False Then
                tempList2.Add("N 2C14")
            End If
            If tempList2.Contains("G 2C14") = False Then
                tempList2.Add("G 2C14")
            End If

        ElseIf str1 = "拉筋" Then
            For i As Integer = 0 To GridView1.RowCount - 1
                Dim data As BeamRebarTableDataClass = Me.GridView1.GetRow(i)
                Dim checkstr As String = ""
                ' Tie bars reuse the stirrup pattern "箍筋" for validation and get "A6@200" as their
                ' only default.
                If data Is Nothing OrElse data.StretchingSteel = "" OrElse RegexLib.RegexClass.Verify("箍筋", data.StretchingSteel, checkstr) = False Then
                    Continue For
                End If
                If Not tempList2.Contains(data.StretchingSteel) Then tempList2.Add(data.StretchingSteel)
            Next
            If tempList2.Contains("A6@200") = False Then
                tempList2.Add("A6@200")
            End If
        End If

        ' Items are added in first-seen order, so values taken from the grid always come before
        ' the defaults.
        For Each item As String In tempList2
            RepositoryItemComboBox1.Items.Add(item)
        Next
    End Sub
#End Region

End Class
