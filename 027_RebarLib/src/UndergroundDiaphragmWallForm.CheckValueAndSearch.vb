' Validates and normalizes edits made on the underground diaphragm wall form, and handles search,
' help, closing and the Revit view actions. Each CheckValue_ function normalizes the raw text and
' checks it with RegexLib. On failure it shows a message, sets IsReturn to True and returns the
' shared OldValue field, which the Enter and RowCellClick handlers capture before editing starts.
' The lap-length combo boxes save valid values to the database row keyed by the selected tree
' node's Tag. Execute runs the Revit-side action chosen by NewUndergroundDiaphragmWallEnum, and
' Excute is the engine entry point that opens a new form.
Imports Autodesk.Revit.DB
Imports RebarEngine.Calculate
Imports DevExpress.XtraGrid.Views.Grid
Imports SqlDbOperating.SqlPublicModule

Partial Public Class UndergroundDiaphragmWallForm
    Inherits System.Windows.Forms.Form
    Implements RebarEngine.IBExcutePro



    ''' <summary>
    ''' Checks a "min~max" range typed into the focused row of NewGridView. Both parts must be
    ''' positive numbers. The range must not overlap or equal the range in any other row, and it
    ''' must lie within the selected wall's elevation span. An empty value skips every check and is
    ''' returned as empty.
    ''' </summary>
    Private Function CheckValue_BZFW(NewGridView As GridView, NewValue As String, ByRef IsReturn As Boolean) As String
        NewValue = GetNewValue(NewValue.ToLower)

        ' SplStr is split once here and reused by the elevation check further down.
        Dim SplStr = NewValue.Split("~")
        If NewValue <> "" Then
            If Not (SplStr.Count = 2 AndAlso RegexLib.RegexClass.CheckValue("IsPositiveNum", SplStr(0)) AndAlso RegexLib.RegexClass.CheckValue("IsPositiveNum", SplStr(1))) Then
                MsgBox("请输入两个正数且数值用~号隔开")

                IsReturn = True
                Return OldValue
            End If

            ' The wall is found from the element id integer stored in TreeView1's selected node
            ' Tag, so a node must be selected.
            Dim FrmEle = doc.GetElement(New ElementId(CInt(TreeView1.SelectedNode.Tag)))
            Dim WallUpHeight As Double = 0
            Dim WallDownHeight As Double = 0
            ' The shared collection is reset before the height lookup, whose WallUpHeight and
            ' WallDownHeight values are used by the bounds check below.
            ElevationLib.MemoryProperDataClass.colComponentProper = New Collection
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, FrmEle, WallUpHeight, WallDownHeight)


            Dim NewMinValue As Double = 0
            Dim NewMaxValue As Double = 0

            If NewValue <> "" Then
                Dim SplStr1() = NewValue.Split("~")
                NewMinValue = CDbl(SplStr1(0))
                NewMaxValue = CDbl(SplStr1(1))

                Dim DT As DataTable = GridControl_SPFBJ.DataSource
                For i As Integer = 0 To NewGridView.RowCount - 1
                    Dim RowIndex = NewGridView.GetRowHandle(i)
                    ' The focused row is the one being edited, so it is skipped to avoid comparing
                    ' the new range with its own old value.
                    If RowIndex = NewGridView.FocusedRowHandle Then
                        Continue For
                    End If

                    ' Column 1 of each other row holds that row's "min~max" text, and rows that
                    ' are empty or not in two parts are ignored.
                    Dim oldValue = NewGridView.GetDataRow(RowIndex).Item(1).ToString
                    If oldValue IsNot Nothing AndAlso oldValue <> "" Then
                        Dim opSplStr = oldValue.Split("~")
                        If opSplStr IsNot Nothing AndAlso opSplStr.Count = 2 Then
                            Dim OldMinValue As Double = CDbl(opSplStr(0))
                            Dim OldMaxValue As Double = CDbl(opSplStr(1))

                            ' AndAlso binds tighter than OrElse, so each pair is one strict
                            ' containment test. Ranges that only touch are accepted. For example,
                            ' an existing "1~3" with a new "3~5" passes, while a new "2~4" fails
                            ' because 2 lies inside 1~3. Identical ranges are rejected by the
                            ' final clause.
                            If NewMinValue > OldMinValue AndAlso NewMinValue < OldMaxValue OrElse NewMaxValue > OldMinValue AndAlso NewMaxValue < OldMaxValue OrElse OldMinValue > NewMinValue AndAlso OldMinValue < NewMaxValue OrElse OldMaxValue > NewMinValue AndAlso OldMaxValue < NewMaxValue OrElse (NewMaxValue = OldMaxValue AndAlso NewMinValue = OldMinValue) Then

                                MsgBox("设置值范围不能交叉 或 存在相同！")
                                IsReturn = True
                                Return OldValue
                            End If
                        End If
                    End If
                Next
            End If
            If NewValue <> "" Then
                ' The heights are scaled by 1/1000 and widened by one unit on each side before
                ' scaling. Example: if WallDownHeight is 1000 and WallUpHeight is 5000, the
                ' allowed span is 0.999 to 5.001, so "1~5" passes and "0.5~5" fails.
                If CDbl(SplStr(0)) < ((WallDownHeight - 1) / 1000) OrElse CDbl(SplStr(1)) > ((WallUpHeight + 1) / 1000) Then
                    MsgBox("设置范围值请在墙洞位置范围内")

                    IsReturn = True
                    Return OldValue
                End If
            End If
        End If

        Return NewValue
    End Function
    ''' <summary>
    ''' Uses the same "a~b" format check as CheckValue_BZFW but accepts zero. It does no overlap
    ''' check and no elevation check.
    ''' </summary>
    Private Function CheckValue_CZFBJ_JSCD(NewValue As String, ByRef IsReturn As Boolean) As String
        NewValue = GetNewValue(NewValue.ToLower)
        If NewValue <> "" Then
            Dim SplStr = NewValue.Split("~")
            If Not (SplStr.Count = 2 AndAlso RegexLib.RegexClass.CheckValue("IsNotNegativeNum", SplStr(0)) AndAlso RegexLib.RegexClass.CheckValue("IsNotNegativeNum", SplStr(1))) Then
                MsgBox("请输入两个正数且数值用~号隔开")

                IsReturn = True
                Return OldValue
            End If
        End If
        Return NewValue
    End Function
    ''' <summary>
    ''' Accepts a lap length that RegexLib verifies against the "IsBD_Len" rule with the limits
    ''' "0-500". An empty entry is stored as the placeholder "无" rather than as an empty string.
    ''' </summary>
    Private Function CheckValue_QBJL(NewValue As String, ByRef IsReturn As Boolean) As String
        NewValue = NewValue.ToLower
        If NewValue <> "" Then
            If Not RegexLib.RegexClass.VerifyInput(NewValue, "IsBD_Len", "0-500") Then
                MsgBox("请输入范围为0-500的正整数")

                IsReturn = True
                Return OldValue
            End If
        Else
            Return "无"
        End If

        Return NewValue
    End Function
    ''' <summary>
    ''' Name selects the RegexLib rule, and OutStr receives the message to show when verification
    ''' fails.
    ''' </summary>
    Private Function CheckValue_PJXX(Name As String, NewValue As String, ByRef IsReturn As Boolean) As String
        NewValue = NewValue.ToUpper

        If NewValue <> "" Then
            Dim OutStr As String = ""

            ' Uppercasing runs first, so a typed lowercase x also becomes X and is then turned
            ' into ×, along with *. Full-width commas become "+".
            NewValue = NewValue.Replace("，", "+")

            NewValue = NewValue.Replace("*", "×")

            NewValue = NewValue.Replace("X", "×")


            If Not RegexLib.RegexClass.Verify(Name, NewValue, OutStr) Then
                MsgBox(OutStr)

                IsReturn = True
                Return OldValue
            End If
        End If

        Return NewValue
    End Function

    ''' <summary>
    ''' One body serves both lap-length boxes, and the column to update is chosen by sender.Name
    ''' rather than by which handler ran. Invalid text restores OldValue and exits before saving or
    ''' refreshing items. Empty text becomes "无" without a database write.
    ''' </summary>
    Private Sub ComboBoxEdit_XBQBJL_Leave(sender As DevExpress.XtraEditors.ComboBoxEdit, e As EventArgs)
        Dim NewValue = sender.Text.ToLower

        If NewValue <> "" Then
            If Not RegexLib.RegexClass.VerifyInput(NewValue, "IsBD_Len", "0-500") Then
                sender.Text = OldValue
                MsgBox("请输入范围为0-500的正整数")
                Exit Sub
            End If

            '保存数据库
            Dim WhereSql As String
            If sender.Name = "ComboBoxEdit_SBQBJL" Then
                WhereSql = " Update RebarLib.UndergroundDiaphragmWallClass Set RebarLen_SB=@RebarLen_SB Where UndergroundDiaphragmWallId=@UndergroundDiaphragmWallId "
            Else
                WhereSql = " Update RebarLib.UndergroundDiaphragmWallClass Set RebarLen_XB=@RebarLen_XB Where UndergroundDiaphragmWallId=@UndergroundDiaphragmWallId "
            End If

            ' g_db's parameter list is shared, so it is cleared first. Values are added in
            ' placeholder order: the new value first, then the wall id from the selected tree
            ' node.
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(NewValue)
            g_db.SqlParameters.Add(TreeView1.SelectedNode.Tag.ToString)
            g_db.ExecSQLPara(WhereSql)
        Else
            sender.Text = "无"
        End If
        AddItems(ComboBoxEdit_XBQBJL)
    End Sub
    ''' <summary>
    ''' Has the same body as the XBQBJL handler, so its saved column also depends only on
    ''' sender.Name.
    ''' </summary>
    Private Sub ComboBoxEdit_SBQBJL_Leave(sender As DevExpress.XtraEditors.ComboBoxEdit, e As EventArgs)
        Dim NewValue = sender.Text.ToLower

        If NewValue <> "" Then
            If Not RegexLib.RegexClass.VerifyInput(NewValue, "IsBD_Len", "0-500") Then
                sender.Text = OldValue
                MsgBox("请输入范围为0-500的正整数")
                Exit Sub
            End If

            '保存数据库
            Dim WhereSql As String
            If sender.Name = "ComboBoxEdit_SBQBJL" Then
                WhereSql = " Update RebarLib.UndergroundDiaphragmWallClass Set RebarLen_SB=@RebarLen_SB Where UndergroundDiaphragmWallId=@UndergroundDiaphragmWallId "
            Else
                WhereSql = " Update RebarLib.UndergroundDiaphragmWallClass Set RebarLen_XB=@RebarLen_XB Where UndergroundDiaphragmWallId=@UndergroundDiaphragmWallId "
            End If

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(NewValue)
            g_db.SqlParameters.Add(TreeView1.SelectedNode.Tag.ToString)
            g_db.ExecSQLPara(WhereSql)
        Else
            sender.Text = "无"
        End If
        AddItems(ComboBoxEdit_SBQBJL)
    End Sub
    ''' <summary>
    ''' Enter or Tab moves focus down the lap-length chain, SPJDS then XBQBJL then SBQBJL.
    ''' </summary>
    Private Sub ComboBoxEdit_SPJDS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxEdit_SPJDS.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
            ComboBoxEdit_XBQBJL.Focus()
        End If
    End Sub

    Private Sub ComboBoxEdit_XBQBJL_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxEdit_XBQBJL.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
            ComboBoxEdit_SBQBJL.Focus()
        End If
    End Sub

    Private Sub ComboBoxEdit_CZJLX_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxEdit_CZJLX.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
            ' The handler is called with Nothing arguments, so ComboBoxEdit_CZJLX_Leave must not
            ' depend on sender or e.
            ComboBoxEdit_CZJLX_Leave(Nothing, Nothing)
        End If
    End Sub

    Private Sub ComboBoxEdit_SBQBJL_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxEdit_SBQBJL.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
            ' At the end of the chain the SBQBJL value is saved first, and then the SPJDS Leave
            ' logic runs with its own combo box as sender.
            ComboBoxEdit_SBQBJL_Leave(sender, Nothing)

            ComboBoxEdit_SPJDS_Leave(ComboBoxEdit_SPJDS, Nothing)
        End If
    End Sub

    Private Sub ComboBoxEdit_LJDS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxEdit_LJDS.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
            ComboBoxEdit_LJDS_Leave(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Captures the text before editing into OldValue so that a rejected entry can be restored. It
    ''' then shows the help text for the focused box, chosen by comparing control names.
    ''' </summary>
    Private Sub ComboBoxEdit_SPJDS_Enter(sender As DevExpress.XtraEditors.ComboBoxEdit, e As System.EventArgs)
        OldValue = sender.Text

        Select Case sender.Name
            Case ComboBoxEdit_SPJDS.Name
                Label_Explain.Text = "设置剪力墙身水平筋与端头暗柱的搭接长度，可以输入数值(如3000)或计算式(如4*75d+1000)"
            Case ComboBoxEdit_XBQBJL.Name
                Label_Explain.Text = "设置墙身钢筋或墙身加强筋与下部插筋的搭接长度，可以输入数值(如3000)或计算式(如4*75d+1000)，下部插筋进入承台、筏板或连梁的水平长度取该项值"
            Case ComboBoxEdit_SBQBJL.Name
                Label_Explain.Text = "设置墙身钢筋与上部插筋的搭接长度，可以输入数值(如3000)或计算式(如4*75d+1000)"
            Case ComboBoxEdit_CZJLX.Name
                Label_Explain.Text = "设置水平筋可缩进端部暗柱的长度限值，可以输入数值(如150)或计算式(如4*75d+1000)，只有≤界限值时才能缩进"
            Case ComboBoxEdit_LJDS.Name
                Label_Explain.Text = "设置墙身水平钢筋的拉接用连梁的钢筋直径，可以输入数值或输入规格 参考格式““Φ*@*””或““**””，““ ””内为连梁水平钢筋，程序未定义数值的钢筋种类，输入了其他值时，程序只进行尺寸自检"
        End Select
    End Sub


    Private Sub GridView_RowCellClick(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowCellClickEventArgs) Handles GridView_SPFBJ.RowCellClick, GridView_CZFBJ.RowCellClick, GridView_LJ.RowCellClick
        ' Records the clicked cell's value as OldValue, which the grid validators return when
        ' input is rejected.
        OldValue = e.CellValue.ToString
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    Private Sub Button_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Help.Click
        ' Opens the user manual from the engine's system path through the shell's file
        ' association.
        Dim process1 As Process = Nothing
        Try
            process1 = New Process
            process1.StartInfo.FileName = RebarEngine.PubModule.CalDoc.SysPath + "\用户手册.doc"
            process1.StartInfo.CreateNoWindow = True
            process1.Start()
            process1.Close()
            process1.Dispose()
        Catch ex As Exception
            process1.Close()
            process1.Dispose()
        End Try
    End Sub


    Private Sub TextBox_Search_Enter(sender As Object, e As EventArgs) Handles TextBox_Search.Enter
        ' The grey hint text is a placeholder, so it is cleared on entry and put back on leave
        ' when the box is empty.
        If TextBox_Search.Text = "请输入自定义名或ID" Then
            TextBox_Search.Text = ""
            TextBox_Search.ForeColor = System.Drawing.Color.Black
        End If
    End Sub

    Private Sub TextBox_Search_Leave(sender As Object, e As EventArgs) Handles TextBox_Search.Leave
        If TextBox_Search.Text = "" Then
            TextBox_Search.Text = "请输入自定义名或ID"
            TextBox_Search.ForeColor = System.Drawing.Color.Gray
        End If
    End Sub

    Private Sub Button_Search_Click(sender As Object, e As EventArgs) Handles Button_Search.Click
        Dim SearchText = TextBox_Search.Text

        ' The placeholder counts as no search, so nothing is reloaded.
        If SearchText = "请输入自定义名或ID" Then
            Exit Sub
        End If

        ' The level id is kept in ComboBoxEdit1.Tag, and if no level resolves, the search does
        ' nothing.
        Dim NewLevel As Level = doc.GetElement(New ElementId(CInt(ComboBoxEdit1.Tag)))
        If NewLevel Is Nothing Then Exit Sub

        Dim WallList = RevitLib.GetRevitElementClass.GetElementByClassName(doc, "UndergroundDiaphragmWallClass", NewLevel).ToList()
        Dim ResultWallList As New List(Of Element)

        For Each Wall In WallList
            ' A wall matches when its name contains the text, which is case-sensitive, or when the
            ' text equals its id exactly.
            If (Wall.Name.Contains(SearchText) OrElse SearchText = Wall.Id.ToString) Then
                ResultWallList.Add(Wall)
            End If
        Next

        ' The tree is reloaded even when nothing matched, after the message is shown.
        If ResultWallList.Count = 0 Then
            MsgBox("请检查信息是否输入有误，请重新输入!")
        End If

        LoadTreeView(ResultWallList)
    End Sub
    Private Sub Button_Reduction_Click(sender As Object, e As EventArgs) Handles Button_Reduction.Click
        TextBox_Search.Text = "请输入自定义名或ID"
        TextBox_Search.ForeColor = System.Drawing.Color.Gray

        ' Resets the search box to its placeholder and reloads the tree with an empty list.
        LoadTreeView(New List(Of Element))
    End Sub

    ''' <summary>
    ''' Dispatches on NewUndergroundDiaphragmWallEnum. Each branch runs one Revit transaction in
    ''' which exceptions are swallowed, and the transaction is still committed.
    ''' </summary>
    Private Sub Execute(app As Autodesk.Revit.UI.UIApplication, ByVal args() As Object)
        Select Case Me.NewUndergroundDiaphragmWallEnum
            Case UndergroundDiaphragmWallEnum.ShowCenter
                Dim UnderFDWall As Element = Nothing
                If TreeView1.SelectedNode IsNot Nothing Then
                    UnderFDWall = doc.GetElement(New ElementId(CInt(TreeView1.SelectedNode.Tag)))
                End If
                If UnderFDWall Is Nothing Then Exit Sub

                Dim MaxPoint = UnderFDWall.get_BoundingBox(Nothing).Max
                Dim MinPoint = UnderFDWall.get_BoundingBox(Nothing).Min
                ' The centre is the midpoint of the bounding box offset by its transform origin.
                ' MaxLen is the largest extent. Example: a box from (0,0,0) to (10,4,2) gives a
                ' midpoint of (5,2,1) and a MaxLen of 10, so a half-size of 5 is passed to
                ' CenterInView.
                Dim CenterPoint = (MaxPoint + MinPoint) / 2 + UnderFDWall.get_BoundingBox(Nothing).Transform.Origin
                Dim MaxLen = Math.Max((MaxPoint - MinPoint).X, (MaxPoint - MinPoint).Y)
                MaxLen = Math.Max(MaxLen, (MaxPoint - MinPoint).Z)

                Dim TransactionShowCenter As New Transaction(doc, "居中显示")
                TransactionShowCenter.Start()
                Try
                    RevitLib.RevitClass.CenterInView(app.ActiveUIDocument, CenterPoint, (MaxLen / 2))

                    Dim NewList As New List(Of ElementId)
                    NewList.Add(UnderFDWall.Id)
                    app.ActiveUIDocument.Selection.SetElementIds(NewList)
                Catch ex As Exception

                End Try

                TransactionShowCenter.Commit()
            Case UndergroundDiaphragmWallEnum.HideWall
                Dim RealListHideWallId As New List(Of ElementId)
                '先过滤一下是否为视图中的族实例
                For Each id In ListHideWallId
                    Dim Wall = doc.GetElement(id)
                    If Wall IsNot Nothing AndAlso Wall.CanBeHidden(doc.ActiveView) Then
                        RealListHideWallId.Add(id)
                    End If
                Next


                Dim TransactionHideWall As New Transaction(doc, "隐藏地下连续墙")
                TransactionHideWall.Start()
                Try
                    If RealListHideWallId.Count > 0 Then
                        doc.ActiveView.HideElements(RealListHideWallId)
                    End If
                Catch ex As Exception

                End Try

                TransactionHideWall.Commit()
            Case UndergroundDiaphragmWallEnum.ShowWall
                Dim TransactionShowWall As New Transaction(doc, "显示墙体")
                TransactionShowWall.Start()
                Try
                    ' Unhiding uses the full ListHideWallId without the existence filter applied
                    ' when hiding.
                    If ListHideWallId.Count > 0 Then
                        doc.ActiveView.UnhideElements(ListHideWallId)
                    End If
                Catch ex As Exception

                End Try

                TransactionShowWall.Commit()
        End Select
    End Sub
    ''' <summary>
    ''' If IsOpen is True, no form is created. Otherwise a new form gets the element being
    ''' calculated, the shared document and the left-panel flag. It is shown modeless and owned by
    ''' the window from pub_handle. Both paths return True.
    ''' </summary>
    Public Function Excute(ExProInfo As RebarEngine.ExcuteProInfo) As Boolean Implements RebarEngine.IBExcutePro.Excute
        If IsOpen = True Then
            Return True
        End If

        Dim CBase As CalBase = ExProInfo.CBase
            Dim NewFrom As New UndergroundDiaphragmWallForm
            NewFrom.Instance = CBase.CusElement.Elem
            NewFrom.IsCloseLeftPanel = True
            NewFrom.doc = RebarFunc.PubModule.m_doc

            NewFrom.Show(System.Windows.Forms.Control.FromHandle(Func.PubModule.pub_handle))
            Return True
    End Function
    Private Sub Label_YSST_Click(sender As Object, e As EventArgs)

    End Sub

End Class
