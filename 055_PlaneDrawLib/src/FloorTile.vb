' Runs a floor-tile layout dialog inside Revit, where the user picks a material, a tile size,
' arrangement settings, a rotation angle and which intersecting element kinds to consider. The
' form never edits the model itself: each action copies `uiapp`, `doc`, mode flags and the form
' onto the shared `ExternalFloortile` handler, then raises the external event so the work runs
' when Revit next allows API access. Shared fields `cz`, `cc`, `sizeData` and `EleCheckedClass`
' outlive the form, so the load step restores the last material, size and checkbox choices. `doc`
' must be set before the form loads, because `Init` reads the document's materials.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class FloorTile
    Public doc As Document
    ''' <summary>
    ''' 用于记录材质类型下拉数据
    ''' </summary>
    Public Shared cz As String = ""
    ''' <summary>
    ''' 用于记录地砖尺寸数据
    ''' </summary>
    Public Shared cc As String = ""
    ''' <summary>
    ''' 用于记录相交构件的勾选状态
    ''' </summary>
    Public Shared EleCheckedClass As New EleCheckedClass
    Public uiapp As UIApplication
    ''' <summary>
    ''' 外部事件
    ''' </summary>
    Public m_Handler As New ExternalFloortile
    ''' <summary>
    ''' The event is created as soon as the form is constructed. Every button raises this same
    ''' event, so the handler fields set just before `Raise` decide what the raise means.
    ''' </summary>
    Public m_ExEvent As ExternalEvent = ExternalEvent.Create(m_Handler)
    ''' <summary>
    ''' 尺寸参数
    ''' </summary>
    Public length As Integer = 0
    ''' <summary>
    ''' Stays `Nothing` until the specification dialog returns a list, so `Init` falls back to the
    ''' built-in defaults.
    ''' </summary>
    Public Shared sizeData As List(Of CkgClass)
    Public ppSet As New ppSetProperty
    Public ref As Reference = Nothing
    ''' <summary>
    ''' Raised only while `Init` selects the first material, so `CbEdit_Validated` ignores that
    ''' programmatic change.
    ''' </summary>
    Private IsAdd As Boolean = False
    Private Sub FloorTile_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' `CreateUpdater` gets the same handler and event instance, so both places drive one
        ' shared handler state.
        CreateUpdater.m_Handler = m_Handler
        CreateUpdater.m_ExEvent = m_ExEvent
        Call Init()
        ' ppSet starts as a fresh ppSetProperty, so a stand of 0 means defaults were never
        ' applied. The cd is a quarter of the first dimension of the shown size, or 250 when
        ' none can be read.
        Dim firstDim As String = Regex.Match(ComBox_Size.Text, "^[0-9]+").Value
        If (ppSet.stand = 0) Then '默认值
            ppSet = New ppSetProperty
            ppSet.offset = 0
            ppSet.width = 0
            ppSet.stand = 5
            ppSet.vert = 5
            ppSet.cd = If(firstDim <> "", CInt(firstDim) * 0.25, 250)
        End If
    End Sub
    Private Sub Init()
        ' Material names are de-duplicated through `temp` before being added, so two materials
        ' with the same name give one list entry.
        Dim al As IList(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Material)).ToElements()
        Dim temp As List(Of String) = New List(Of String)
        For Each mat As Element In al
            If Not temp.Contains(mat.Name) Then
                temp.Add(mat.Name)
                CbEdit.Properties.Items.Add(mat.Name)
            End If
        Next
        IsAdd = True
        If CbEdit.Properties.Items.Count > 0 Then
            CbEdit.SelectedIndex = 0
        End If
        IsAdd = False
        Dim listdata As List(Of CkgClass) = New List(Of CkgClass)
        ' Reuses the size list kept from an earlier dialog session; otherwise the five default
        ' sizes fill the combo.
        If Not sizeData Is Nothing AndAlso sizeData.Count > 0 Then
            listdata = sizeData
        Else
            GetDefault(listdata, True)
        End If

        For Each ckg As CkgClass In listdata
            Dim str = CkgClass.transToStr(ckg)
            If Not ComBox_Size.Properties.Items.Contains(str) Then
                ComBox_Size.Properties.Items.Add(str)
            End If
        Next
        ' A remembered material or size is restored only if it still appears in the rebuilt lists.
        If cz <> "" AndAlso CbEdit.Properties.Items.Contains(cz) Then
            CbEdit.Text = cz
        End If
        If cc <> "" AndAlso ComBox_Size.Properties.Items.Contains(cc) Then
            ComBox_Size.Text = cc
        End If

        ' `state` becomes 1 only in the checkbox handler, so on a first open the shared state
        ' records all four kinds as checked.
        If EleCheckedClass.state = 1 Then '窗体已经打开过，则获取之前的选中状态
            BoxCol.Checked = EleCheckedClass.colcheck
            BoxBeam.Checked = EleCheckedClass.beamcheck
            BoxWall.Checked = EleCheckedClass.wallcheck
            BoxRoom.Checked = EleCheckedClass.roomcheck
        Else
            EleCheckedClass.colcheck = True
            EleCheckedClass.beamcheck = True
            EleCheckedClass.wallcheck = True
            EleCheckedClass.roomcheck = True
        End If
    End Sub
    ''' <summary>
    ''' 选择材质
    ''' </summary>
    Private Sub MaterialRevit_Click(sender As Object, e As EventArgs) Handles MaterialRevit.Click
        m_Handler.uiapp = uiapp
        m_Handler.doc = doc
        ' Both mode flags are cleared because the handler is shared, and flags from an earlier
        ' face or point raise would otherwise still be set.
        m_Handler.selectFace = False
        m_Handler.selectPoint = False
        m_Handler.floortile = Me
        m_ExEvent.Raise()
    End Sub
    ''' <summary>
    ''' 编辑尺寸
    ''' </summary>
    Private Sub ComBox_Size_Validating(sender As Object, e As CancelEventArgs) Handles ComBox_Size.Validating
        ' This accepts three whole numbers joined by the same one of *, x or X. Any other text
        ' reverts to the default size.
        If Not Regex.IsMatch(ComBox_Size.Text, "^[0-9]+([*xX])[0-9]+\1[0-9]+$") Then
            MsgBox("请输入正确的尺寸规格", vbInformation + vbOKOnly, "提示")
            ' The backreference rejects mixed separators: "800x600x10" passes, but "800x600*10" is
            ' reset.
            ComBox_Size.Text = "1000*1000*10"
        End If
    End Sub
    ''' <summary>
    ''' 地砖排列设置
    ''' </summary>
    Private Sub Btn_Pp_Click(sender As Object, e As EventArgs) Handles Btn_Pp.Click
        Dim form As New ArrangeSet
        Dim size As String = ComBox_Size.Text
        length = 0
        ' Only the first dimension is taken; "600X800X10" splits on X and gives 600.
        If size.Contains("*") Then
            length = size.Split("*")(0)
        ElseIf size.Contains("x") Then
            length = size.Split("x")(0)
        ElseIf size.Contains("X") Then
            length = size.Split("X")(0)
        End If
        form.length = length
        If Not ppSet Is Nothing Then
            form.FrMData = ppSet
        End If
        ' OK adopts the dialog's settings. Cancel keeps the current ones unless defaults were
        ' never applied, in which case `cd` is a quarter of the length, for example 1000 gives
        ' 250.
        If form.ShowDialog() = DialogResult.OK Then
            ppSet = form.FrMData
        Else
            If (ppSet.stand = 0) Then
                ppSet = New ppSetProperty
                ppSet.offset = 0
                ppSet.width = 0
                ppSet.stand = 5
                ppSet.vert = 5
                ppSet.cd = length * 0.25
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fires only on `SelectedValueChanged`, not on typing. Each new selection overwrites `cd` with
    ''' a quarter of the new length (800 gives 200) and remembers the size in `cc`.
    ''' </summary>
    Private Sub ComBox_Size_TextChanged(sender As Object, e As EventArgs) Handles ComBox_Size.SelectedValueChanged
        Dim size As String = ComBox_Size.Text
        length = 0
        If size.Contains("*") Then
            length = size.Split("*")(0)
        ElseIf size.Contains("x") Then
            length = size.Split("x")(0)
        ElseIf size.Contains("X") Then
            length = size.Split("X")(0)
        End If
        ppSet.cd = length * 0.25
        cc = size
    End Sub

    ''' <summary>
    ''' 调整尺寸
    ''' </summary>
    Private Sub Btn_Gg_Click(sender As Object, e As EventArgs) Handles Btn_Gg.Click
        Dim form As New SpecificationsSet
        ' The items are emptied before the dialog opens and rebuilt from the list it returns.
        ComBox_Size.Properties.Items.Clear()
        form.outSize = ComBox_Size.Text
        form.sizeData = FloorTile.sizeData
        form.ShowDialog()
        FloorTile.sizeData = form.GridView1.DataSource
        Dim ckg As CkgClass = form.focusrow '获取当前选中行
        ' When no row is focused, the first size in the returned list becomes the selection.
        If ckg Is Nothing Then
            ckg = FloorTile.sizeData(0)
        End If
        Dim str = CkgClass.transToStr(ckg)
        ' The chosen size is added first so it precedes the other sizes, which are added only if
        ' not already present.
        If Not ComBox_Size.Properties.Items.Contains(str) Then
            ComBox_Size.Properties.Items.Add(str)
        End If
        For Each ckg In FloorTile.sizeData
            Dim str0 = CkgClass.transToStr(ckg)
            If Not ComBox_Size.Properties.Items.Contains(str0) Then
                ComBox_Size.Properties.Items.Add(str0)
            End If
        Next
        ComBox_Size.SelectedText = str
        ComBox_Size.Text = str
        cc = str
    End Sub
    ''' <summary>
    ''' 编辑旋转角度
    ''' </summary>
    Private Sub TxtBox_Angle_Validated(sender As Object, e As EventArgs) Handles TxtBox_Angle.Validated
        Dim val As String = TxtBox_Angle.Text
        If Not IsNumeric(val) Then
            MsgBox("请输入正确的数值", vbInformation + vbOKOnly, "提示")
            TxtBox_Angle.Text = CStr(0)
        Else
            ' Only unsigned or "+"-prefixed whole numbers pass: "45" and "+45" stay, while "-30"
            ' or "12.5" pass `IsNumeric` but are reset to 0.
            If Not Regex.IsMatch(val, "^[+]{0,1}(\d+)$") Then
                MsgBox("请输入正确的数值", vbInformation + vbOKOnly, "提示")
                TxtBox_Angle.Text = CStr(0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' 选面铺排
    ''' </summary>
    Private Sub SelectFace_Click(sender As Object, e As EventArgs) Handles SelectFace.Click
        m_Handler.uiapp = uiapp
        m_Handler.doc = doc
        ' The face reference is whatever `SelectFace.Tag` holds at click time.
        m_Handler.ref = SelectFace.Tag
        m_Handler.selectFace = True
        m_Handler.selectPoint = False
        m_Handler.floortile = Me
        m_ExEvent.Raise()
    End Sub
    ''' <summary>
    ''' 点选铺排
    ''' </summary>
    Private Sub SelecetPoint_Click(sender As Object, e As EventArgs) Handles SelecetPoint.Click
        ' Only elevation and 3D views are refused; every other view type goes on to point
        ' selection.
        If doc.ActiveView.ViewType = ViewType.Elevation OrElse doc.ActiveView.ViewType = ViewType.ThreeD Then
            MsgBox("请选择平面视图", vbInformation + vbOKOnly, "提示")
            Return
        End If
        m_Handler.uiapp = uiapp
        m_Handler.doc = doc
        m_Handler.floortile = Me
        m_Handler.selectFace = False
        m_Handler.selectPoint = True
        m_ExEvent.Raise()
    End Sub
    ''' <summary>
    ''' 获取默认尺寸
    ''' </summary>
    Friend Shared Sub GetDefault(ByRef listdata As List(Of CkgClass), Optional v As Boolean = False)
        ' Appends to the caller's list without clearing it. With `v`, the order is 300, 400, 600
        ' and 800 by 800 by 10, then 1000*1000*10; without `v`, only the 1000 size is added.
        Dim ckg1 As CkgClass = New CkgClass(1000, 1000, 10)
        If v Then
            Dim ckg2 As CkgClass = New CkgClass(800, 800, 10)
            Dim ckg3 As CkgClass = New CkgClass(600, 800, 10)
            Dim ckg4 As CkgClass = New CkgClass(400, 800, 10)
            Dim ckg5 As CkgClass = New CkgClass(300, 800, 10)

            listdata.Add(ckg5)
            listdata.Add(ckg4)
            listdata.Add(ckg3)
            listdata.Add(ckg2)
        End If
        listdata.Add(ckg1)
    End Sub
    ''' <summary>
    ''' 编辑材质类型
    ''' </summary>
    Private Sub CbEdit_Validated(sender As Object, e As EventArgs) Handles CbEdit.Validated
        ' An empty or unknown material name reverts to the first list item, and only a name
        ' already in the list is saved to `cz`.
        If IsAdd Then Return
        If CbEdit.Text = "" Then
            MsgBox("材质类型不可为空", vbInformation + vbOKOnly, "提示")
            CbEdit.Text = CbEdit.Properties.Items(0)
            Return
        End If
        If Not CbEdit.Properties.Items.Contains(CbEdit.Text) Then
            MsgBox("请先在材质浏览器内添加材质类型", vbInformation + vbOKOnly, "提示")
            CbEdit.Text = CbEdit.Properties.Items(0)
        Else
            cz = CbEdit.Text
        End If
    End Sub
    ''' <summary>
    ''' 窗体关闭
    ''' </summary>
    Private Sub FloorTile_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        m_Handler.uiapp = uiapp
        m_Handler.doc = doc
        ' The closing itself is not cancelled; the handler is only flagged and raised once more.
        m_Handler.isClose = True
        m_ExEvent.Raise()
    End Sub
    ''' <summary>
    ''' 勾选相交构件
    ''' </summary>
    Private Sub BoxCol_CheckedChanged(sender As Object, e As EventArgs) Handles BoxCol.CheckedChanged, BoxBeam.CheckedChanged, BoxWall.CheckedChanged, BoxRoom.CheckedChanged
        Dim box As CheckBox = sender
        ' Checkboxes with empty text are ignored. Otherwise the Tag text picks which shared flag
        ' to set, and `state` = 1 makes the next `Init` restore these choices.
        If box.Text = "" Then
            Return
        End If
        Select Case box.Tag
            Case "柱"
                EleCheckedClass.colcheck = box.Checked
            Case "梁"
                EleCheckedClass.beamcheck = box.Checked
            Case "墙"
                EleCheckedClass.wallcheck = box.Checked
            Case "房间"
                EleCheckedClass.roomcheck = box.Checked
        End Select
        EleCheckedClass.state = 1
    End Sub
End Class
