' Shows the rebar schedule for one Revit host element in a grid and links the grid back to the
' model. The caller sets host, m_doc, m_app and UIdoc before the form loads. Loading reads the
' element's saved rebar ids, asks RebarEngine for the extracted rows, merges rows that describe
' the same bar, and binds them with a total weight. Focusing a row selects that row's rebar
' elements in Revit, and FocusedRebarId does the reverse lookup from a rebar id to a row. Comment
' edits are saved to the result store and then sent to the model through an ExternalEvent, because
' Revit accepts model changes only inside its own API context.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RebarEngine
Imports RevitLib
Imports GraphicsMathLib

Public Class Revit_Rebar_ResultForm
    ''' <summary>
    ''' Shared across instances so other code can tell that a schedule window is open; it is set on
    ''' load and cleared on close.
    ''' </summary>
    Public Shared IsOpenDialog As Boolean = False
    ''' <summary>
    ''' True only while LoadData runs; callers reset it afterwards, including when LoadData exits
    ''' early.
    ''' </summary>
    Public IsLoad As Boolean = False
    ''' <summary>
    ''' 钢筋图元窗体获取的Autodesk.Revit.DB.Element byval传入到钢筋明细表窗体
    ''' </summary>
    ''' <remarks></remarks>
    Public host As Autodesk.Revit.DB.Element = Nothing
    Public UIdoc As UIDocument = Nothing
    Public m_doc As Document = Nothing
    Public m_app As Autodesk.Revit.ApplicationServices.Application = Nothing
    Public Const GraphyW As Integer = 385
    Public Const GraphyH As Integer = 50

    ''' <summary>
    ''' Load creates this handler and its ExternalEvent; CellValueChanged fills the handler's list
    ''' and gjMode before raising the event.
    ''' </summary>
    Public GjModify As New ModifyComment
    Public Gj_Eeve As Autodesk.Revit.UI.ExternalEvent
    ''' <summary>
    ''' Rows bound to the grid; IndexRow on each item is its 1-based position in this list.
    ''' </summary>
    Private listStell As New List(Of SteelModuleDb)

#Region "窗体加载"
    Public Sub Revit_Rebar_ResultForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Load does nothing without a host, so host and m_doc must be set before the form is
        ' shown.
        If host Is Nothing Then Exit Sub
        GjModify = New ModifyComment
        Gj_Eeve = ExternalEvent.Create(GjModify)
        GjModify.doc = Func.PubModule.doc
        CurEleLabel.Text = host.Name.ToString
        IsOpenDialog = True
        ''调整窗体出现位置
        Dim startx = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width - CInt((System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2)
        Dim starty = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Height - 10
        ' startx works out to (area width - form width) / 2, which centres the form: a 1920-wide
        ' area and an 800-wide form give 1920 - 800 - 560 = 560. starty leaves 10 pixels below the
        ' form.
        Me.Location = New System.Drawing.Point(startx, starty)
        LoadData()
        If IsLoad Then IsLoad = False
    End Sub
    ''' <summary>
    ''' 加载窗体数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadData()
        IsLoad = True
        Dim ExdId As String = host.Id.IntegerValue.ToString
        Dim TpId As Integer = host.GetTypeId.IntegerValue
        ' Elements without a type (a negative id) get no rows, and the grid keeps whatever it
        ' showed before.
        If TpId < 0 Then Exit Sub
        '获取构件的配置文件
        Dim strPel As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(host.GetTypeId), "bb", m_doc)
        ' When the type has no bb configuration and the host is a group, host itself is replaced
        ' (ByRef) by the first member tagged as main bar, stirrup or tie. Later refreshes then use
        ' that member.
        If strPel Is Nothing OrElse strPel = "" Then
            If TypeOf host Is Autodesk.Revit.DB.Group Then
                GetfjGroup(m_doc, host)
                If Not host Is Nothing Then ExdId = host.Id.ToString
            End If
        End If
        Dim gjmodellist As Collection = Nothing
        Dim TestStrs() As Char = New Char() {","c, ";"c}
        '读取保存的构件钢筋信息
        Dim fjIDs As String = ""
        ' Gj_Elem_Ids holds the rebar element ids saved on the element, separated by commas or
        ' semicolons.
        Dim txt As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(New ElementId(CInt(ExdId))), "Gj_Elem_Ids", m_doc)

        ' Builds a quoted, comma-separated id list for the engine. Saved text "12;abc,15" becomes
        ' "12","15", and with nothing saved the element's own id is used alone.
        If String.IsNullOrWhiteSpace(txt) Then
            fjIDs = Chr(34) & ExdId & Chr(34)
        Else
            Dim strs = ""
            Dim values = txt.Split(TestStrs).ToList
            For i = 0 To values.Count - 1
                If Not values(i) Is Nothing AndAlso values(i) <> "" AndAlso IsNumeric(values(i)) Then
                    strs = strs & Chr(34) & values(i) & Chr(34) & ","
                End If
            Next
            fjIDs = strs.TrimEnd(","c)
        End If

        ''读取保存的钢筋信息
        RebarEngine.gjResultClass.Load_RevitExtraction_result(fjIDs, strPel, gjmodellist)
        Dim GJListCol As New Collection
        ''处理重复数据条件
        GjDataHb(gjmodellist, GJListCol)
        If GJListCol Is Nothing Then Exit Sub
        Dim TH9List As New Collection
        Dim TH11List As New Collection
        Dim ij As Integer = 1
        Dim sumZl As Double = 0
        listStell = New List(Of SteelModuleDb)
        ' Rows whose Th contains 加醋 or 加腰筋 are held back and appended after all other rows, with
        ' the 加腰筋 rows first, so IndexRow follows that order.
        For Each item As Collection In GJListCol
            For Each itm As SteelModuleDb In item
                If itm.Th.Contains("加醋") Then
                    TH9List.Add(itm)
                    Continue For
                ElseIf itm.Th.Contains("加腰筋") Then
                    TH11List.Add(itm)
                    Continue For
                End If
                ' loadgrdgjResult adds each row's Hjzl to sumZl for the total weight label.
                loadgrdgjResult(itm, ij, sumZl)
                itm.IndexRow = listStell.Count + 1
                listStell.Add(itm)
            Next
        Next
        If TH11List IsNot Nothing Then
            For Each itm As SteelModuleDb In TH11List
                loadgrdgjResult(itm, ij, sumZl)
                itm.IndexRow = listStell.Count + 1
                listStell.Add(itm)
            Next
        End If
        If TH9List IsNot Nothing Then
            For Each itm As SteelModuleDb In TH9List
                loadgrdgjResult(itm, ij, sumZl)
                itm.IndexRow = listStell.Count + 1
                listStell.Add(itm)
            Next
        End If
        ToTalWeightLabel.Text = ComponentMath.CTDbl(sumZl, 3)
        Me.GridGj_Result.DataSource = listStell
        ' PromoteText is shown only when there are no rows.
        If listStell Is Nothing OrElse listStell.Count = 0 Then PromoteText.Visible = True

        ' A handle of -1 leaves no row focused, so no selection is pushed to the model and
        ' CustomDrawCell paints no highlight.
        GridView2.FocusedRowHandle = -1
    End Sub

    ''' <summary>
    ''' 判断是否焦点到相关的构件id
    ''' </summary>
    ''' <param name="rebarID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function FocusedRebarId(rebarID As Integer) As Boolean
        If Me.GridGj_Result.DataSource Is Nothing Then Return False
        Dim fjId = rebarID.ToString
        Dim index = -1
        ' RebarIdStr may hold several merged ids. Matching on split entries means id 12 does not
        ' match inside 123.
        For i = 0 To DirectCast(Me.GridGj_Result.DataSource, List(Of SteelModuleDb)).Count - 1
            With DirectCast(Me.GridGj_Result.DataSource, List(Of SteelModuleDb))(i)
                If .RebarIdStr.Split(","c).Contains(fjId) Then index = i
            End With
        Next
        ' If several rows list the id, the last one wins. Focusing it raises
        ' FocusedRowChanged, which also selects those bars in the model.
        If index = -1 Then Return False Else GridView2.FocusedRowHandle = index
        Return True
    End Function

#Region "获取文件读取的钢筋数据"
    ''' <summary>
    ''' 获取组内第一个构件配置文件所在的构件
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <remarks></remarks>
    Public Sub GetfjGroup(ByVal doc As Document, ByRef elem As Autodesk.Revit.DB.Element)
        ' Only groups without their own bb value are searched. If no member matches, elem is left
        ' as the group.
        If TypeOf elem Is Autodesk.Revit.DB.Group Then
            Dim HbStr = RevitLib.RevitDBOClass.GetPropertyValue(elem, "bb", m_doc)
            If HbStr = "" Or HbStr = Nothing Then
                Dim grp As Autodesk.Revit.DB.Group = elem
                Dim ElemIds As List(Of ElementId) = grp.GetMemberIds.ToList
                For Each eid As ElementId In ElemIds
                    Dim tem = m_doc.GetElement(eid)
                    HbStr = RevitLib.RevitDBOClass.GetPropertyValue(tem, "bb", m_doc)
                    If HbStr = "主筋" Or HbStr = "箍筋" Or HbStr = "拉钩" Then
                        elem = tem
                        Exit For
                    End If
                Next
            End If
        End If
        Exit Sub
    End Sub

    Public Sub GjDataHb(GJCol As Collection, ByRef col As Collection)
        If GJCol Is Nothing Then Exit Sub
        If GJCol.Count = 0 Then Exit Sub
        Dim RemoveIndexs As New List(Of Integer)
        ''合并的集合
        Dim zhujinCol As New Collection
        ' Only the first remaining row is handled per call (Exit For). The recursion handles the
        ' rest, one call per group, until GJCol is empty.
        For MProw As Integer = 1 To GJCol.Count
            Dim MP As SteelModuleDb = GJCol.Item(MProw)
            For MProwTo As Integer = MProw To GJCol.Count
                Dim MPM As SteelModuleDb = GJCol.Item(MProwTo)
                ' Rows match when Gh, Zj, Jsj, Dgcd, Th and ThId are all equal. The first row
                ' matches itself and opens the group.
                If MP.Gh = MPM.Gh And MP.Zj = MPM.Zj And MP.Jsj = MPM.Jsj And MP.Dgcd = MPM.Dgcd And MP.Th = MPM.Th AndAlso MP.ThId = MPM.ThId Then
                    ' A matching row with IsAdd = 1 becomes its own entry. Other matches are
                    ' folded into the latest entry by summing Gs and joining RebarIdStr, so ids
                    ' "10" and "11" become "10,11".
                    If zhujinCol.Count = 0 OrElse MPM.IsAdd = 1 Then
                        zhujinCol.Add(GJCol.Item(MProwTo))
                    Else
                        Dim GM As SteelModuleDb = zhujinCol.Item(zhujinCol.Count)
                        GM.Gs += MPM.Gs
                        GM.RebarIdStr = GM.RebarIdStr & "," & MPM.RebarIdStr
                    End If
                    RemoveIndexs.Add(MProwTo)
                End If
            Next
            col.Add(zhujinCol)
            ' Removal runs from the highest index down so that the lower indexes stay valid in the
            ' 1-based Collection.
            For index As Integer = RemoveIndexs.Count - 1 To 0 Step -1
                If GJCol.Count = 0 Then Exit For
                GJCol.Remove(RemoveIndexs(index))
            Next
            Exit For
        Next
        GjDataHb(GJCol, col)
    End Sub

    ''' <summary>
    ''' Passes the total weight and the row counter back through ByRef.
    ''' </summary>
    Private Sub loadgrdgjResult(gj As SteelModuleDb, ByRef i As Integer, ByRef sunZL As Double)
        sunZL = sunZL + gj.Hjzl
        i = i + 1
    End Sub
#End Region

#Region "构件钢筋明细表 gridcontrol 响应方法"

    ''' <summary>
    ''' Both focus events select the focused row's bars in Revit again.
    ''' </summary>
    Private Sub GridView2_FocusedColumnChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedColumnChangedEventArgs) Handles GridView2.FocusedColumnChanged
        SetFocusItemColor()
    End Sub

    Private Sub GridView2_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView2.FocusedRowChanged
        SetFocusItemColor()
    End Sub

    ''' <summary>
    ''' 设置焦点到图形上
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetFocusItemColor()
        ' Despite the method name, this selects in the model the elements listed in the focused
        ' row. Rows flagged IsAdd = 1 are skipped, as are ids that are not numeric or not found in
        ' the document.
        Dim MP As SteelModuleDb = GridView2.GetFocusedRow
        If MP Is Nothing OrElse MP.RebarIdStr Is Nothing OrElse MP.RebarIdStr = "" Then Exit Sub
        If MP.IsAdd = 1 Then Exit Sub
        ''得到多个图元Id
        Dim ElemIds As List(Of String) = MP.RebarIdStr.Split(","c).ToList
        Dim ids As New List(Of Autodesk.Revit.DB.ElementId)
        For i As Integer = 0 To ElemIds.Count - 1
            If ElemIds(i) Is Nothing OrElse ElemIds(i) = "" Then Continue For
            If Not IsNumeric(ElemIds(i)) Then Continue For
            Dim elem = m_doc.GetElement(New ElementId(CInt(ElemIds(i))))
            If elem Is Nothing Then Continue For
            ids.Add(New ElementId(CInt(ElemIds(i))))
        Next
        ''选择图元
        RevitLib.RevitVersionClass.SetSelectElemIds(UIdoc, ids)
    End Sub

    ''' <summary>
    ''' 编辑注释
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridView2_CustomRowCellEditForEditing(sender As Object, e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles GridView2.CustomRowCellEditForEditing
        ' The comment column GridColumn2 is edited with a multi-line memo editor.
        If e.Column.Name = "GridColumn2" Then
            e.RepositoryItem = Me.RepositoryItemMemoEdit2
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' 编辑注释验证
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridView2_ValidatingEditor(sender As Object, e As DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs) Handles GridView2.ValidatingEditor
        Dim vies As DevExpress.XtraGrid.Views.Grid.GridView = sender
        If vies.FocusedColumn.Name = "GridColumn2" Then
            Dim errNuM As String = Nothing
            ' An empty comment is rejected. ErrorText is left Nothing, so the message box in
            ' InvalidValueException has no text.
            If CStr(e.Value) = "" Then
                e.Valid = False
                e.ErrorText = errNuM
            Else
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' 编辑注释验证弹出错误提示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridView2_InvalidValueException(sender As Object, e As DevExpress.XtraEditors.Controls.InvalidValueExceptionEventArgs) Handles GridView2.InvalidValueException
        ' Ignore stops the grid's own error display, and the message box below reports the error
        ' instead.
        e.ExceptionMode = DevExpress.XtraEditors.Controls.ExceptionMode.Ignore
        MessageBox.Show(e.ErrorText, "必须输入数字类型")
    End Sub

    ''' <summary>
    ''' 获取行数据件编辑注释
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridView2_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView2.CellValueChanged
        ' Every edited cell writes to the result store. Only comment edits are also sent to the
        ' model.
        Dim MP As SteelModuleDb = GridView2.GetRow(e.RowHandle)
        Dim Ids As List(Of String) = MP.RebarIdStr.Split(","c).ToList
        '保存数据库
        GjResultUtility.Update_gj_compute_result(MP.Id, "JsGs", MP.Th)
        GridView2.RefreshData()
        If e.Column.Name = "GridColumn2" Then
            GjModify.list = Ids
            GjModify.gjMode = MP
            ' Raise queues ModifyComment to run when Revit grants API access, so the model edit
            ' happens after this handler returns.
            Gj_Eeve.Raise()
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' 刷新构件钢筋数据
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripRefreshBtn_Click(sender As Object, e As EventArgs) Handles ToolStripRefreshBtn.Click
        ' Extracts the host's rebar again through MenberVerfy, then rebuilds the grid from the
        ' fresh results.
        If host Is Nothing Then Exit Sub
        Dim mem As New MenberVerfy(m_doc)
        mem.eles = {host}
        mem.doc = m_doc
        mem.app = m_app
        mem.RebarDetailsOfRevitExtraction()
        LoadData()
        If IsLoad Then IsLoad = False
    End Sub


#End Region

    ''' <summary>
    ''' 钢筋明细表窗体关闭
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Revit_Rebar_ResultForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Clears the grid and labels, and resets the shared IsOpenDialog flag and PubModule's
        ' InsElm reference.
        Me.GridGj_Result.DataSource = Nothing
        ToTalWeightLabel.Text = ""
        CurEleText.Text = ""
        PubModule.Pro_gjRevitResult.InsElm = Nothing
        GridView2.FocusedRowHandle = -1
        IsOpenDialog = False
    End Sub
#End Region

#Region "重写GridView2_CustomDrawCell，绘制背景色"
    ''' <summary>
    ''' 重写GridView2_CustomDrawCell，绘制背景色
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridView2_CustomDrawCell(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles GridView2.CustomDrawCell
        ' Only the focused row is painted, in light grey; no row is painted while the focus is -1.
        If GridView2.GetRow(e.RowHandle) Is Nothing Then Exit Sub
        If GridView2.FocusedRowHandle = -1 Then Exit Sub
        If e.RowHandle = GridView2.FocusedRowHandle Then
            e.Appearance.BackColor = System.Drawing.Color.FromArgb(245, 245, 246)
        End If
    End Sub
#End Region

End Class
