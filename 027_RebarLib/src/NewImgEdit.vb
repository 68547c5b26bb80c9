' A multi-record edit dialog: the caller fills datalist with records, and saving turns each
' nonblank input into SQL that updates every record by its Oid. The type, level and diameter combo
' boxes are cross-checked against gjbzCol and PrjMgr.GJBZCol, and the handlers that rewrite each
' other's text set IsUpdateZj so the selection handlers return early. Each control's Enter handler
' copies its text into UpdatingValue, which the validation handlers put back when input is
' rejected. GjZjCol and gjbzCol must be filled before Load, and datalist must not be empty before
' the diameter is changed.
Imports System.Text.RegularExpressions
Imports DataStructureLib
Imports RebarEngine.PubModule
Imports RebarEngine
Imports RebarEngine.ExpressValueUtility
Imports RebarEngine.RebarProperUtility
Imports RebarEngine.RebarDbUtility
Imports RebarEngine.PubModule.CalDoc.PrjMgr
Imports SqlDbOperating

Public Class NewImgEdit
    ''' <summary>
    ''' These fields hold the values or SET fragments built by BtnSave_Click; each fragment from
    ''' gjjb to djlx has the form Col="value", with a trailing comma.
    ''' </summary>
    Dim gjlx As String = ""
    Dim gjjb As String = ""
    Dim gjzj As String = ""
    Dim gjgs As String = ""
    Dim jtgs As String = ""
    Dim djcd As String = ""
    Dim djlx As String = ""
    Dim shl As String = ""
    ''' <summary>
    ''' Names that gjLxjb keeps in the type and level combo boxes; no other shown method reads it.
    ''' </summary>
    Dim plist As New List(Of String)
    ''' <summary>
    ''' All controls share this one field, so it always holds the text of whichever control was
    ''' entered last; a rejected entry reverts to it.
    ''' </summary>
    Dim UpdatingValue As String = ""
    ''' <summary>
    ''' True while code is writing to the combo boxes, so that cbxGjlevel_SelectedIndexChanged and
    ''' cbxGjlx_SelectedValueChanged return early instead of validating again.
    ''' </summary>
    Dim IsUpdateZj As Boolean = False
    ''' <summary>
    ''' Records to update: Id becomes the Oid in every WHERE clause, and Itemid is passed as the SQL
    ''' parameter.
    ''' </summary>
    Public datalist As New List(Of NewSteelModule)
    ''' <summary>
    ''' Keyed by level text; the value is written to DeviceType when that level is saved.
    ''' </summary>
    Public GjTypeCol As New Collection
    ''' <summary>
    ''' A 1-based collection of diameters, copied into cbxGjzj on Load.
    ''' </summary>
    Public GjZjCol As New Collection
    ''' <summary>
    ''' Keyed by a 1-based position string such as "2"; each value is a Collection of allowed
    ''' diameters, keyed by diameter text.
    ''' </summary>
    Public gjbzCol As New Collection

    Private Sub BtnExit_Click(sender As Object, e As EventArgs) Handles BtnExit.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BtnSave_Click(sender As System.Object, e As System.EventArgs) Handles BtnSave.Click
        Dim dblValue As Double = 0
        Dim strTypeLevel As String = ""
        ' When only the percentage box is filled, only the Shl statement runs, and the method ends
        ' here without building a SET list.
        If cbxGjlx.Text = "" AndAlso cbxGjlevel.Text = "" AndAlso cbxGjzj.Text = "" AndAlso tbDS.Text = "" AndAlso tbJTGS.Text = "" AndAlso tbDJCD.Text = "" AndAlso cbDJLX.Text = "" AndAlso tbshl.Text <> "" Then
            Dim str As String = tbshl.Text
            If str = "" Then str = "0"
            dblValue = 1 + CDbl(str) / 100
            Dim itemList As New List(Of String)
            ' The division is left in the SQL text, so "5" stores 5/100, which is 0.05.
            itemList.Add("update " & tbTZData & " set Shl=" & str & "/100")
            UpdateData("", dblValue, itemList)
            DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If

        gjlx = cbxGjlx.Text
        shl = tbshl.Text
        ' A blank percentage becomes 0, so the Shl statement is always in itemSql and a save with
        ' an empty box writes 0.
        If shl = "" Then shl = "0"
        dblValue = 1 + CDbl(shl) / 100
        Dim itemSql As New List(Of String)
        itemSql.Add("update " & tbTZData & " set Shl=" & shl & "/100")
        If gjlx <> "" Then
            itemSql.Add("update " & tbTZData & " set Lx=""" & gjlx & """")
        End If

        ' Accumulates col="value", pairs from each filled box; UpdateData trims the final comma.
        Dim tsqlcmd As String = ""
        If cbxGjlevel.Text.ToString <> "" Then
            gjjb = "Jb=""" & cbxGjlevel.Text & ""","
            ' DeviceType is added only when the level text is a key in GjTypeCol.
            If GjTypeCol.Contains(cbxGjlevel.Text) Then
                gjjb = gjjb & "DeviceType=""" & GjTypeCol.Item(cbxGjlevel.Text).ToString & ""","
            End If
            tsqlcmd = tsqlcmd + gjjb
        End If
        If cbxGjzj.Text <> "" Then
            gjzj = "Zj=""" & cbxGjzj.Text & ""","
            tsqlcmd = tsqlcmd + gjzj
        End If
        If tbDS.Text <> "" Then
            If IsNumeric(tbDS.Text) Then
                ' The count is rounded to a whole number: "12.6" becomes "13", and Math.Round's
                ' default banker's rounding makes "2.5" become "2". Non-numeric text is skipped.
                gjgs = "Gs=""" & CStr(CInt(Math.Round(CDbl(tbDS.Text), 0))) & ""","
                tsqlcmd = tsqlcmd + gjgs
            End If
        End If
        If tbJTGS.Text <> "" Then
            jtgs = "Gg=""" & tbJTGS.Text & ""","
            tsqlcmd = tsqlcmd + jtgs
        End If
        If tbDJCD.Text <> "" Then
            djcd = "Cd=""" & tbDJCD.Text & ""","
            tsqlcmd = tsqlcmd + djcd
        End If
        If cbDJLX.Text <> "" Then
            djlx = "LX=""" & cbDJLX.Text & ""","
            tsqlcmd = tsqlcmd + djlx
        End If
        ' Called even when tsqlcmd is empty; in that case only the itemSql statements run.
        UpdateData(tsqlcmd, dblValue, itemSql)
    End Sub

    ''' <summary>
    ''' Does nothing unless the user confirms. Then, for each record, it runs every itemSql
    ''' statement with " where Oid=" &amp; Id appended, through g_db with Itemid as a parameter, and
    ''' runs one combined SET statement through SqlRebarData. The form then closes with OK.
    ''' </summary>
    Public Sub UpdateData(ByVal tsqlcmd As String, ByVal shlVlaue As Double, ByVal itemSql As List(Of String))
        If MsgBox("你确定要修改数据吗？", MsgBoxStyle.OkCancel, "询问") = MsgBoxResult.Ok Then
            Dim strsql As String = ""
            Dim dsWt As DataSet = Nothing
            Dim itemid As Integer = 0
            For Each module1 As NewSteelModule In datalist
                Dim reid As Integer = module1.Id
                itemid = module1.Itemid
                Dim slen As Integer = itemSql.Count - 1
                For i As Integer = 0 To slen
                    strsql = itemSql.Item(i) & " where Oid=" & reid
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(itemid, Nothing, Nothing, Nothing)
                    g_db.ExecSQLPara(strsql, True, "", CommandType.Text)
                Next
                If tsqlcmd <> "" Then
                    ' Removes the trailing comma. Later records reuse the already trimmed string,
                    ' so the trim has no further effect.
                    tsqlcmd = tsqlcmd.TrimEnd(",")
                    strsql = "update " & tbTZData & " set " & tsqlcmd & " where Oid=" & reid & ""
                    SqlRebarData.ExecSQL(strsql)
                End If

            Next
            DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Removes every item from cbxGjlx and cbxGjlevel that is not in plist. A level item containing
    ''' 外脚手架 is kept when plist contains 柱箍.
    ''' </summary>
    Private Sub gjLxjb()
        For t As Integer = 0 To cbxGjlx.Items.Count - 1
            ' The loop bound is fixed at the start, so this guard stops reads past the end once
            ' items have been removed.
            If t < cbxGjlx.Items.Count Then
                Dim gjlx As String = cbxGjlx.Items.Item(t).ToString
                Dim isRemove As Boolean = True
                For Each str As String In plist
                    If str = gjlx Then
                        isRemove = False
                        Exit For
                    End If
                Next
                If isRemove = True Then
                    cbxGjlx.Items.Remove(gjlx)
                    ' Removing an item shifts the later items down, so the index is decremented to
                    ' revisit the same position on the next pass.
                    t = t - 1
                End If
            End If
        Next
        For i As Integer = 0 To cbxGjlevel.Items.Count - 1
            If i < cbxGjlevel.Items.Count Then
                Dim gjlx As String = cbxGjlevel.Items.Item(i).ToString
                Dim isRemove As Boolean = True
                For Each str As String In plist
                    If str = gjlx Then
                        isRemove = False
                        Exit For
                    ElseIf plist.Contains("柱箍") And gjlx.Contains("外脚手架") Then
                        isRemove = False
                        Exit For
                    End If
                Next
                If isRemove = True Then
                    cbxGjlevel.Items.Remove(gjlx)
                    i = i - 1
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' An empty box is allowed. IsNumeric also accepts decimals such as "3.7", which BtnSave_Click
    ''' rounds later.
    ''' </summary>
    Private Sub tbDS_TextChanged(sender As Object, e As EventArgs) Handles tbDS.TextChanged
        Dim str As String = tbDS.Text
        If str Is Nothing OrElse str = "" Then
            Exit Sub
        End If
        If IsNumeric(str) = False Then
            MsgBox("请填写数字", MsgBoxStyle.OkOnly, "询问")
            tbDS.Text = UpdatingValue
            Exit Sub
        End If

    End Sub
    Private Sub tbDJCD_TextChanged(sender As Object, e As EventArgs) Handles tbDJCD.TextChanged
        Dim str As String = tbDJCD.Text
        If str Is Nothing OrElse str = "" Then
            Exit Sub
        End If
        ' Accepts digits with an optional decimal point and optional fraction: "12", "12." and
        ' "12.5" pass, while ".5" and "-1" fail. The trailing point is allowed so that "1." can be
        ' typed on the way to "1.5".
        Dim pattern As String = "^\d+(\.\d*)?$"
        Dim reg As New Regex(pattern)
        If reg.IsMatch(str) = False Then
            MsgBox("请填写整数或小数", MsgBoxStyle.OkOnly, "询问")
            ' Setting Text raises this handler again; the restored value passes if it was valid or
            ' empty.
            tbDJCD.Text = UpdatingValue
        Else

        End If
    End Sub
    Private Sub tbJTGS_TextChanged(sender As Object, e As EventArgs) Handles tbJTGS.TextChanged
        Dim str As String = tbJTGS.Text
        If str Is Nothing OrElse str = "" Then
            Exit Sub
        End If
        Dim pattern As String = "^\d+(\.\d*)?$"
        Dim reg As New Regex(pattern)
        If reg.IsMatch(str) = False Then
            MsgBox("请填写整数或小数", MsgBoxStyle.OkOnly, "询问")
            tbJTGS.Text = UpdatingValue
        Else

        End If
    End Sub

    Private Sub ImgEdit_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' Fills the diameter list from GjZjCol, which is 1-based, and selects radioZjtz by default.
    ''' </summary>
    Private Sub ImgEdit_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        cbxGjzj.Items.Clear()
        Dim countZj As Integer = GjZjCol.Count
        For i As Integer = 1 To countZj
            cbxGjzj.Items.Add(GjZjCol(i))
        Next
        radioZjtz.Checked = True

    End Sub

    Private Sub tbshl_TextChanged(sender As Object, e As EventArgs) Handles tbshl.TextChanged
        If tbshl.Text Is Nothing OrElse tbshl.Text = "" Then
            Exit Sub
        End If
        ' Only non-negative whole numbers are allowed, so CDbl in BtnSave_Click always succeeds
        ' for a nonempty box.
        Dim pattern As String = "^\d+$"
        Dim reg As New Regex(pattern)
        If reg.IsMatch(tbshl.Text) = False Then
            MsgBox("请填写整数", MsgBoxStyle.OkOnly, "询问")
            tbshl.Text = UpdatingValue
        Else

        End If
    End Sub

    Private Sub tbDS_Enter(sender As Object, e As EventArgs) Handles tbDS.Enter
        UpdatingValue = tbDS.Text
    End Sub

    Private Sub cbxGjzj_Enter(sender As Object, e As EventArgs) Handles cbxGjzj.Enter
        UpdatingValue = cbxGjzj.Text
    End Sub

    Private Sub tbJTGS_Enter(sender As Object, e As EventArgs) Handles tbJTGS.Enter
        UpdatingValue = tbJTGS.Text
    End Sub

    Private Sub tbshl_Enter(sender As Object, e As EventArgs) Handles tbshl.Enter
        UpdatingValue = tbshl.Text
    End Sub

    Private Sub tbDJCD_Enter(sender As Object, e As EventArgs) Handles tbDJCD.Enter
        UpdatingValue = tbDJCD.Text
    End Sub

    ''' <summary>
    ''' Requires a diameter, then calls GetZJ_GH with the type list to check the chosen level. The
    ''' result is written into both the level and type boxes while IsUpdateZj is set.
    ''' </summary>
    Private Sub cbxGjlevel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxGjlevel.SelectedIndexChanged
        If IsUpdateZj Then Exit Sub
        Dim gh As String = cbxGjlevel.Text
        If cbxGjzj.Text Is Nothing OrElse cbxGjzj.Text = "" Then
            MsgBox("请输入钢管直径", MsgBoxStyle.OkOnly, "询问")
            ' With no diameter, the earlier level text is put back.
            cbxGjlevel.SelectedText = UpdatingValue
            Exit Sub
        End If
        Dim zj As String = cbxGjzj.Text
        Dim reGh As String = ""
        Dim tgjlx As New List(Of String)
        For i As Integer = 0 To cbxGjlx.Items.Count - 1
            tgjlx.Add(cbxGjlx.Items.Item(i).ToString)
        Next
        Dim n As Boolean = GetZJ_GH(tgjlx, UpdatingValue, gh, zj, reGh, gjbzCol)
        IsUpdateZj = True
        cbxGjlevel.Text = reGh
        UpdatingValue = reGh
        ' The type box follows the result only when the result is one of its items; otherwise it
        ' falls back to 柱箍.
        If cbxGjlx.Items.Contains(reGh) Then
            cbxGjlx.Text = reGh
        Else
            cbxGjlx.Text = "柱箍"
        End If
        IsUpdateZj = False
    End Sub
    ''' <summary>
    ''' x is the 1-based position of gh in listGJlx, or 1 when gh is absent. gjbzCol must have key x
    ''' and that entry must contain zj; otherwise reGh keeps updatingValue and the function returns
    ''' False. Example: with the list {A,B,C} and gh "B", x is 2, gjbzCol("2") must contain zj, and
    ''' reGh becomes "B". When x is 1, reGh is gh itself, even if gh is not in the list.
    ''' </summary>
    Public Shared Function GetZJ_GH(listGJlx As List(Of String), updatingValue As String, gh As String, zj As String, ByRef reGh As String, gjbzCol As Collection) As Boolean
        reGh = updatingValue
        Dim x As Integer = 0
        If listGJlx.Contains(gh) = False Then
            x = 1
        Else
            For i As Integer = 0 To listGJlx.Count - 1
                If listGJlx.Item(i).ToString = gh Then
                    x = i + 1
                    Exit For
                End If
            Next
        End If
        If gjbzCol.Contains(x.ToString) = False Then
            reGh = updatingValue
            Return False
        End If
        Dim colzj As Collection = gjbzCol.Item(x.ToString)
        If colzj.Contains(zj.ToString) = False Then
            ' A message appears only when the diameter is missing, not when the key is missing.
            MessageBox.Show("该工号的钢管不能加工该直径的等级", "询问")
            reGh = updatingValue
            Return False
        End If
        If x = 1 Then
            reGh = gh
            Return True
        Else
            reGh = listGJlx.Item(x - 1).ToString
            Return True
        End If
    End Function

    ''' <summary>
    ''' Text equal to UpdatingValue is ignored. Text ending in "mm" is accepted without checks. Any
    ''' other text must be a key in PrjMgr.GJBZCol(1). The Finally block clears IsUpdateZj on every
    ''' path, including early exits.
    ''' </summary>
    Private Sub cbxGjzj_TextChanged(sender As Object, e As EventArgs) Handles cbxGjzj.TextChanged
        Try
            Dim selectedZj As String = cbxGjzj.Text
            If selectedZj = UpdatingValue Then
                Exit Sub

            ElseIf selectedZj.Contains("mm") AndAlso selectedZj.EndsWith("mm") Then
            Else
                If Not CType(PrjMgr.GJBZCol(1), Collection).Contains(selectedZj) Then
                    MsgBox("标准库中不存在该直径与规格，请重新选择直径或手动调整数据", MsgBoxStyle.OkOnly, "询问")
                    ' Restoring the text raises this handler again, and the first check then exits
                    ' because the text equals UpdatingValue.
                    cbxGjzj.Text = UpdatingValue
                    Exit Sub
                Else
                    IsUpdateZj = True
                    Dim newGh As String = ""
                    Dim newGjlx As String = ""
                    Dim lname1 As String = cbxGjlx.Text.ToString
                    Dim gjlxValue As String = "柱箍"
                    If cbxGjlevel.Text Is Nothing OrElse cbxGjlevel.Text = "" Then
                    Else
                        gjlxValue = cbxGjlevel.Text
                    End If
                    ' By position, newGh receives lname, newGjlx receives tgjlx, and lname1 is the
                    ' ByRef gh. So lname1 changes only when gjlxValue differs from the level that
                    ' is returned.
                    GetGhAngGJlx_Zj(selectedZj, newGh, newGjlx, lname1, gjlxValue)
                    Dim selectedZj_num As Double = 0
                    GetStr_zj(selectedZj, selectedZj_num)
                    ' The first record's Name chooses the class used to look up the DJ type.
                    Dim newdjfs As String = GetRebarDJFS(selectedZj_num, datalist.Item(0).Name, gjlxValue)
                    cbDJLX.Text = newdjfs
                    cbxGjlx.Text = newGjlx
                    cbxGjlevel.Text = lname1
                    UpdatingValue = cbxGjzj.Text
                End If
            End If
        Finally
            IsUpdateZj = False
        End Try


    End Sub

    ''' <summary>
    ''' Loads the DJ property set, maps className to its parent type name through GetTypeNameDJ, and
    ''' looks up the DJ type for that type, gh and the diameter.
    ''' </summary>
    Public Function GetRebarDJFS(ByVal zj As Double, ByVal className As String, ByVal gh As String) As String
        Dim Djset As DJSetPropertyArray = RebarDbUtility.GetDJSetPro(0, 0, EPropertyType.DJproperty)
        Dim pareatName As String = GetTypeNameDJ(className)
        Return Djset.GetRebarDJFS(pareatName, gh, CDbl(zj))
    End Function

    '根据直径获取工号 钢筋模型
    Public Sub GetGhAngGJlx_Zj(ByVal zj As String, ByRef lname As String, ByRef tgjlx As String, ByRef gh As String, ByVal gjlxValue As String)
        ' On failure the ByRef outputs keep the values passed in.
        If CType(PrjMgr.GJBZCol(1), Collection).Contains(zj) = False Then
            MsgBox("标准库中不存在该直径与规格，请重新选择直径或手动调整数据", MsgBoxStyle.OkOnly, "询问")
            Exit Sub

        End If
        ' selectLevel is fixed at 1, so lname and tgjlx always become 柱箍. Example: with gjlxValue
        ' "钢管", gh becomes 柱箍 because ghlist contains 柱箍. When gjlxValue is already 柱箍, gh is
        ' unchanged.
        Dim selectLevel As Integer = 1
        lname = GetGjlevel(selectLevel)
        tgjlx = lname
        Dim ghlist As New List(Of String)
        GetGhList(ghlist)
        If gjlxValue <> tgjlx Then
            gh = "柱箍"
            If ghlist.Contains(tgjlx) Then
                gh = tgjlx
            End If
        End If

    End Sub

    ''' <summary>
    ''' Maps 1 to 5 onto the names in the same order as GetGhList; any other value returns "".
    ''' </summary>
    Public Function GetGjlevel(ByVal t As Integer) As String
        Select Case t
            Case 1
                Return "柱箍"
            Case 2
                Return "盘扣片"
            Case 3
                Return "钢管"

            Case 4
                Return "碗扣件"

            Case 5
                Return "顶托"

            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' ByRef is needed because reList is replaced with a new list rather than filled in place.
    ''' </summary>
    Public Sub GetGhList(ByRef reList As List(Of String))
        Dim ss = "柱箍,盘扣片,钢管,碗扣件,顶托"
        reList = ss.Split(",").ToList
    End Sub

    Private Sub cbxGjlevel_Enter(sender As Object, e As EventArgs) Handles cbxGjlevel.Enter
        UpdatingValue = cbxGjlevel.Text
    End Sub

    Private Sub cbxGjlx_Enter(sender As Object, e As EventArgs) Handles cbxGjlx.Enter
        UpdatingValue = cbxGjlx.Text
    End Sub

    ''' <summary>
    ''' Requires a diameter. The selected type's 1-based index is used as the gjbzCol key, and on
    ''' success the level box is rewritten while IsUpdateZj is set.
    ''' </summary>
    Private Sub cbxGjlx_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbxGjlx.SelectedValueChanged
        If IsUpdateZj Then Exit Sub
        If cbxGjzj.Text Is Nothing OrElse cbxGjzj.Text.ToString = "" Then
            MsgBox("请输入钢管直径", MsgBoxStyle.OkOnly, "询问")
            cbxGjlx.SelectedText = UpdatingValue
            Exit Sub
        End If
        Dim gh As String = cbxGjlx.Text
        Dim reGh As String = ""
        If cbxGjlevel.Text Is Nothing OrElse cbxGjlevel.Text = "" Then
        Else
            reGh = cbxGjlevel.Text
        End If
        Dim tgjlx As New List(Of String)
        For i As Integer = 0 To cbxGjlevel.Items.Count - 1
            tgjlx.Add(cbxGjlevel.Items.Item(i).ToString)
        Next
        ' With no selection, SelectedIndex is -1, which gives key "0".
        Dim n As Boolean = GetGJlx_GH(tgjlx, gh, cbxGjlx.SelectedIndex + 1, cbxGjzj.Text, UpdatingValue, reGh, gjbzCol, cbxGjlx.Text)
        If n = False Then
            Exit Sub
        End If
        IsUpdateZj = True
        cbxGjlevel.Text = reGh
        IsUpdateZj = False
        UpdatingValue = cbxGjlx.Text
    End Sub


    ''根据工级别，以及钢管类型，判断是否需要更改钢管直径与工号集
    Public Function GetGJlx_GH(ByVal ghList As List(Of String), ByVal gjClass As String, ByVal level As Integer, ByVal zj As String, ByVal UpdatingValue As String, ByRef updateGh As String, ByVal gjbzCol As Collection, thisValue As String) As Boolean
        '类型对应的直径信息集
        If gjbzCol.Contains(level.ToString) = False Then
            ' A missing key returns False and leaves updateGh unchanged.
            Return False
        End If
        Dim col As Collection = gjbzCol.Item(level.ToString)
        If col.Contains(zj.ToString) = False Then
            MessageBox.Show("该工级别的钢管不能加工当前直径！", "询问")
            Return False
        End If
        ' A result is produced only when the text changed since the control was entered. It is
        ' thisValue when ghList contains it, otherwise 柱箍; for example, "钢管" missing from ghList
        ' yields 柱箍.
        If UpdatingValue <> thisValue Then
            Dim reGh As String = "柱箍"
            If ghList.Contains(thisValue) Then
                reGh = thisValue
            End If
            updateGh = reGh
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub cbDJLX_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbDJLX.SelectedIndexChanged
        ' The length box is enabled only for 定长. Disabling it does not clear it, so text typed
        ' earlier is still saved as Cd.
        If cbDJLX.Text = "定长" Then
            tbDJCD.Enabled = True
        Else
            tbDJCD.Enabled = False
        End If
    End Sub
End Class
