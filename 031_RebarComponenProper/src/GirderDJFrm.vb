' Collects a main-bar label and an additional-component label for beams, checks each against a
' pattern, and saves new labels to a database table. It then hands the work to Revit through
' external events. Load creates two ExternalEvent handlers. The floor and selection buttons fill
' the shared NewDjtEventHandler with the labels, a generation key, a bar count and either level
' data or element ids, then call Raise so the handler runs later in Revit's API context. Delete
' edits the owner elements' data and passes group ids to the delete handler, while Custom and
' Update pass the same handler and event to other forms and close this one.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.ApplicationServices
Imports DBOperationClass = SqlDbOperating.DBOperationClass
Public Class GirderDJFrm

    ''' <summary>
    ''' The code that opens the form fills these public fields. Load copies commandData and doc into
    ''' the handler, so they must be assigned before the form is shown.
    ''' </summary>
    Public doc As Autodesk.Revit.DB.Document = Nothing
    Public commandData As Autodesk.Revit.UI.ExternalCommandData = Nothing
    Public app As Autodesk.Revit.ApplicationServices.Application = Nothing
    Public family As Autodesk.Revit.DB.Family = Nothing

    Private m_Handler As NewDjtEventHandler
    Private m_ExEvent As ExternalEvent
    Private d_Handler As DeleteEventHandler
    Private d_ExEvent As ExternalEvent
    ''' <summary>
    ''' BtnSelect sets this from the checkboxes on every run. BtnFloor assigns True only when box 2
    ''' or 3 is checked and otherwise keeps the earlier value.
    ''' </summary>
    Public iSKl As Boolean = False
    Public uiDoc As Autodesk.Revit.UI.UIDocument = Nothing

    ''' <summary>
    ''' Shared by all instances and readable without one: it is True from Load until FormClosed.
    ''' </summary>
    Public Shared IsOpenDialog As Boolean = False
    Private Sub GirderDJFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        IsOpenDialog = True
        ' Both handlers and their events are created once per form here; the buttons below only
        ' set handler fields and call Raise.
        Me.m_Handler = New NewDjtEventHandler
        Me.m_ExEvent = ExternalEvent.Create(m_Handler)
        Me.d_Handler = New DeleteEventHandler
        Me.d_ExEvent = ExternalEvent.Create(d_Handler)
        m_Handler.m_CommandData = Me.commandData
        m_Handler.doc = Me.doc

        Dim values As String = DBOperationClass.GetValuecol("TName_VerifyGkDj_input")
        ' Prefixing "0;" makes "0" the first item of each list, ahead of the stored values.
        values = "0;" & values
        ComboxAddItem(Me.cmbdj, values) '大筋
        values = DBOperationClass.GetValuecol("TName_VerifyGjKj_input")
        values = "0;" & values
        ComboxAddItem(Me.cmbGJKJ, values)   '附加构件修正字段

    End Sub

    ''' <summary>
    ''' 分割字符串，添加到下拉框绑定项
    ''' </summary>
    ''' <param name="cmb"></param>
    ''' <param name="sqlTemName"></param>
    ''' <remarks></remarks>
    Private Sub ComboxAddItem(ByVal cmb As System.Windows.Forms.ComboBox, ByVal sqlTemName As String)
        ' Example: "0;A;B;;A" splits into 0, A, B, "", A. Distinct keeps first occurrences in
        ' order (0, A, B, ""), and the empty piece is skipped, so the box gets 0, A, B. Items
        ' already in the box are not checked, so a second call adds them again.
        Dim arr() As String = sqlTemName.Split(";")
        arr = arr.Distinct.ToArray
        For i As Integer = 0 To arr.Length - 1
            If arr(i) Is Nothing OrElse arr(i) = "" Then
                Continue For
            End If
            cmb.Items.Add(arr(i))
        Next
    End Sub

    Private Sub BtnFloor_Click(sender As Object, e As EventArgs) Handles BtnFloor.Click
        ' IsFloor is set before the level dialog opens, so it stays True even if that dialog is
        ' cancelled.
        Me.m_Handler.IsFloor = True
        Dim diag As New GirderDjFloorFrm
        diag.ShowDialog()
        If diag.DialogResult = DialogResult.Cancel Then
            Return
        End If
        Dim arr As New Collection
        ' The collection from the level dialog replaces the empty one just created and becomes the
        ' handler's levelCol.
        arr = diag.reCol
        Dim stdValue As String = cmbdj.Text
        Dim FjkjValue As String = cmbGJKJ.Text  '附加构件名称
        If (stdValue Is Nothing OrElse stdValue = "") And (FjkjValue Is Nothing OrElse FjkjValue = "") Then
            MsgBox("标识不能全为空！", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        ' After the all-empty check at least one label is real, and the other becomes the "<空>"
        ' placeholder. For example, main "A" with an empty component gives FONvalue "A/<空>".
        If stdValue Is Nothing OrElse stdValue = "" Then
            stdValue = "<空>"
        End If
        If FjkjValue Is Nothing OrElse FjkjValue = "" Then
            FjkjValue = "<空>"
        End If
        Dim FONvalue As String = stdValue & "/" & FjkjValue
        ' Kjtype keeps the raw component text, not the placeholder, so an empty box leads to a bar
        ' count of 0 below.
        Dim Kjtype As String = cmbGJKJ.Text
        '判断是否勾选附加筋节点
        If CheckBox2.Checked Or CheckBox3.Checked Then
            iSKl = True
        End If
        Dim s_key As String = Nothing
        ' s_key lists the ticked generation modes, each ending in a comma; boxes 1 and 3 give
        ' "大小筋,节点筋,". With none ticked it stays Nothing and the run stops.
        If CheckBox1.Checked Then
            s_key &= "大小筋,"
        End If
        If CheckBox2.Checked Then
            s_key &= "附加筋, "
        End If
        If CheckBox3.Checked Then
            s_key &= "节点筋,"
        End If
        If s_key Is Nothing OrElse s_key = "" Then
            MsgBox("模型生成状态不能全为空！", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        ' The form closes before the handler is filled, yet the handler still receives this form
        ' through its dialog field.
        Me.Close()
        m_Handler.m_Event = EnumGirderEvent.AddDJImg
        m_Handler.levelCol = arr

        '新增附加构件类型
        m_Handler.AddKJ = IIf(FjkjValue Is Nothing, "", FjkjValue).ToString
        m_Handler.djValue = IIf(stdValue Is Nothing, "", stdValue).ToString
        m_Handler.iSKl = iSKl

        m_Handler.dialog = Me
        m_Handler.FonValue = FONvalue
        m_Handler.key = s_key
        '获取构件钢筋根数，若为0则按图元钢筋自动计算
        Dim gjnum As Integer = 0
        If Kjtype Is Nothing OrElse Kjtype.Length = 0 Then
            gjnum = 0
        Else
            ' GetGirderDjParam parses the component label. Only a "根数" entry sets the count, and
            ' CInt raises an exception if that entry is not numeric.
            Dim dic As Dictionary(Of String, String) = RegexLib.RegexClass.GetGirderDjParam(Kjtype)
            If dic.ContainsKey("根数") Then
                gjnum = CInt(dic("根数"))
            End If
        End If
        m_Handler.GJGs = gjnum
        Me.uiDoc.RefreshActiveView()
        ' Raise only queues the request and Revit calls the handler later, so every handler field
        ' must be assigned before this line.
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Runs CustomDj on two fixed element ids, with component name "附加筋", label "横向附加钢筋" and length
    ''' 0, inside one transaction on the active document. The args parameter is not read.
    ''' </summary>
    Public Sub DoFunc(ByVal app As UIApplication, ByVal args As Object())

        Dim result As Integer = 1
        If result = 1 Then
            Dim KJmc As String = "附加筋"
            Dim bzmc As String = "横向附加钢筋"
            Dim len As Integer = 0
            Dim eleIdList As New List(Of ElementId)
            eleIdList.Add(New ElementId(476508))
            eleIdList.Add(New ElementId(476539))
            Dim djgjLayout As New DjGjLayout
            Dim trans As New Transaction(app.ActiveUIDocument.Document, "创建服务梁附加筋")
            ' Changes are committed only when CustomDj completes; on an exception they are
            ' rolled back.
            Try
                trans.Start()

                djgjLayout.CustomDj(app, KJmc, bzmc, len, eleIdList)
                trans.Commit()
            Catch ex As Exception
                ' The status check skips rollback for a transaction that never started, for
                ' example when Start itself threw. In every case the exception is then swallowed.
                If trans.GetStatus() = TransactionStatus.Started Then
                    trans.RollBack()
                End If
            End Try
        End If

    End Sub

    Private Sub BtnCustom_Click(sender As Object, e As EventArgs) Handles BtnCustom.Click
        ' SelectDj receives the current label texts and the same handler and event, so its Raise
        ' calls reuse the objects created in Load.
        Dim diag As New SelectDj()
        diag.fjgjValue = Me.cmbGJKJ.Text
        diag.djValue = Me.cmbdj.Text
        diag.doc = Me.doc
        diag.family = Me.family
        diag.commandData = Me.commandData
        diag.app = Me.app
        diag.m_Handler = Me.m_Handler
        diag.m_ExEvent = Me.m_ExEvent
        diag.uiDoc = Me.uiDoc
        ' The main window handle is read before Close and passed to Show, so the selection form
        ' opens modeless with that window as owner.
        Dim intptr As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        Me.Close()
        diag.Show(System.Windows.Forms.Control.FromHandle(intptr))
    End Sub
    ''' <summary>
    ''' Flips on each "-" keypress in the component box.
    ''' </summary>
    Private count As Integer = 0
    Private Sub cmbGJKJ_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbGJKJ.KeyPress
        ' On alternate "-" presses an extra "-" is appended to the text. The key is not marked
        ' handled, so the box still processes the typed character itself.
        If e.KeyChar = "-" Then
            If count = 0 Then
                DirectCast(sender, System.Windows.Forms.ComboBox).Text = DirectCast(sender, System.Windows.Forms.ComboBox).Text & "-"
                count += 1
            Else
                count = 0
            End If
        End If
    End Sub

    Private Sub DescriptionBtn_Click(sender As Object, e As EventArgs) Handles DescriptionBtn.Click
        ' The form grows by 100 when the second panel opens and shrinks by 100 when it collapses,
        ' keeping height and panel state in step.
        If SplitContainer1.Panel2Collapsed Then
            SplitContainer1.Panel2Collapsed = Not SplitContainer1.Panel2Collapsed
            Me.Height = Me.Height + 100
        Else
            SplitContainer1.Panel2Collapsed = Not SplitContainer1.Panel2Collapsed
            Me.Height = Me.Height - 100
        End If
    End Sub
    Private Sub cmbGJKJ_Leave(sender As Object, e As EventArgs) Handles cmbGJKJ.Leave
        If Me.cmbGJKJ.Text Is Nothing Or Me.cmbGJKJ.Text = "" Then
            Exit Sub
        End If
        ' Converts to upper case and turns the full-width minus into "-" before validation, so
        ' "a－b" becomes "A-B".
        Dim strReplace As String = cmbGJKJ.Text.ToUpper
        strReplace = strReplace.Replace("－", "-")
        Dim result As String = ""
        ' On failure, Verify fills result with the message to show, and the box reverts to the
        ' text captured in cmbGJKJ_Enter. strReplace cannot be empty here because of the earlier
        ' exit.
        If Not RegexLib.RegexClass.Verify("附加构件修正字段", strReplace, result) And strReplace <> "" Then
            MsgBox(result, MsgBoxStyle.OkOnly, "提示")
            cmbGJKJ.Text = UpdatingFjkj
        Else
            cmbGJKJ.Text = strReplace
            ' A row is written on every successful check, even when the value is already listed;
            ' only the combo box entry is deduplicated.
            InsertGj_Input(strReplace, "附加构件修正字段")

            If Not cmbGJKJ.Items.Contains(strReplace) Then
                cmbGJKJ.Items.Insert(cmbGJKJ.Items.Count, strReplace)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as cmbGJKJ_Leave, but checked against the "梁大筋修正字段" rule and reverting to
    ''' UpdatingDj.
    ''' </summary>
    Private Sub cmbdj_Leave(sender As Object, e As EventArgs) Handles cmbdj.Leave
        If Me.cmbdj.Text Is Nothing OrElse Me.cmbdj.Text = "" Then
            Exit Sub
        End If
        Dim strReplace As String = cmbdj.Text.ToUpper
        strReplace = strReplace.Replace("－", "-")
        Dim result As String = ""
        If Not RegexLib.RegexClass.Verify("梁大筋修正字段", strReplace, result) And strReplace <> "" Then
            MsgBox(result, MsgBoxStyle.OkOnly, "提示")
            cmbdj.Text = UpdatingDj
        Else
            cmbdj.Text = strReplace
            InsertGj_Input(strReplace, "梁大筋修正字段")

            If Not cmbdj.Items.Contains(strReplace) Then
                cmbdj.Items.Insert(cmbdj.Items.Count, strReplace)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 构件信息录入
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="VerifyKey"></param>
    ''' <remarks></remarks>
    Private Sub InsertGj_Input(value As String, VerifyKey As String)
        Dim id As Integer = DBOperationClass.GetTableNextID("TName_gj_input") '获取ID自增值
        ' The values are placed inside double quotes in the SQL text, so each embedded double
        ' quote is doubled. A Nothing value or key becomes an empty string.
        Dim safeValue As String = If(value, "").Replace("""", """""")
        Dim safeKey As String = If(VerifyKey, "").Replace("""", """""")
        ' Five columns in table order: the next id from GetTableNextID, the value, the rule key,
        ' an empty string and NULL.
        Dim sql As String = "INSERT INTO TName_gj_input VALUES (""" & id & """, """ & safeValue & """, """ & safeKey & """, """",NULL )" '拼写sql语句
        SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sql, True, "TName_gj_input", CommandType.Text) '向数据库中插入值
    End Sub

    Private Sub GirderDJFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        IsOpenDialog = False
    End Sub

    ''' <summary>
    ''' Captured when the box gains focus or is clicked; Leave restores it when validation fails.
    ''' </summary>
    Public UpdatingDj As String = ""
    Private Sub cmbdj_Enter(sender As Object, e As EventArgs) Handles cmbdj.Enter, cmbdj.Click
        UpdatingDj = Me.cmbdj.Text
    End Sub

    ''' <summary>
    ''' Same role as UpdatingDj, for the component box.
    ''' </summary>
    Public UpdatingFjkj As String = ""
    Private Sub cmbGJKJ_Enter(sender As Object, e As EventArgs) Handles cmbGJKJ.Enter, cmbGJKJ.Click
        UpdatingFjkj = Me.cmbGJKJ.Text
    End Sub
    Private Sub cmbGJKJ_KeyDown(sender As Object, e As KeyEventArgs) Handles cmbGJKJ.KeyDown
        ' Key code 13 runs the same validation as leaving the box without moving focus; the Leave
        ' handler never reads its sender or args.
        If e.KeyValue = 13 Then
            cmbGJKJ_Leave(Nothing, Nothing)
        End If
    End Sub

    Private Sub cmbdj_KeyDown(sender As Object, e As KeyEventArgs) Handles cmbdj.KeyDown
        If e.KeyValue = 13 Then
            cmbdj_Leave(Nothing, Nothing)
        End If
    End Sub
    Private Sub BtnSelect_Click(sender As Object, e As EventArgs) Handles BtnSelect.Click
        ' PickObjects throws when the user cancels the pick, so the Catch simply ends the click.
        Dim filter As ISelectionFilter = New BeamSelectFilter()

        Dim refList As New List(Of Reference)
        Try
            refList = commandData.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, filter)
        Catch ex As Exception
            Return
        End Try
        Dim eidList As List(Of ElementId) = New List(Of ElementId)
        ' selState ends at 2 only when nothing accepted was picked, because any accepted element
        ' sets 1 and 2 is written only while it is still 0. For example, beam then door gives 1,
        ' door then beam gives 1, and door alone gives 2. Picks that are all rebar or groups leave
        ' 0 and continue with an empty list.
        Dim selState As Integer = 0
        For Each i In refList
            Dim ele As Element = doc.GetElement(i.ElementId)
            Dim type As String = RevitLib.RevitDBOClass.GetPropertyValue(ele, "类型名称", RebarFunc.PubModule.m_doc)
            ' Rebar types and "组" are skipped without touching selState. The list test is a
            ' substring check on one comma-separated string, so a type such as "板" or "柱" also
            ' passes.
            If type.Contains("钢筋") OrElse type = "组" Then
            ElseIf "结构板,楼板,基础板,结构柱,结构框架,梁".Contains(type) Then   '楼板、基础，柱，梁
                eidList.Add(i.ElementId)
                selState = 1
            Else
                If selState = 0 Then
                    selState = 2
                End If
            End If
        Next

        If selState = 2 Then
            MsgBox("所选图元中包含了板、柱、梁以外构件", MsgBoxStyle.OkOnly, "提示")
            Return
        End If

        ' Unlike the floor path, this one keeps the form open and passes element ids instead of
        ' levels; the remaining handler setup mirrors BtnFloor_Click.
        m_Handler.IsFloor = False

        Dim stdValue As String = cmbdj.Text
        Dim FjkjValue As String = cmbGJKJ.Text  '附加构件名称
        If (stdValue Is Nothing OrElse stdValue = "") And (FjkjValue Is Nothing OrElse FjkjValue = "") Then
            MsgBox("标识不能全为空！", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        If stdValue Is Nothing OrElse stdValue = "" Then
            stdValue = "<空>"
        End If
        If FjkjValue Is Nothing OrElse FjkjValue = "" Then
            FjkjValue = "<空>"
        End If
        Dim FONvalue As String = stdValue & "/" & FjkjValue
        Dim Kjtype As String = cmbGJKJ.Text
        '判断是否勾选附加筋节点
        If CheckBox2.Checked Or CheckBox3.Checked Then
            iSKl = True
        Else
            iSKl = False
        End If
        Dim s_key As String = Nothing
        If CheckBox1.Checked Then
            s_key &= "大小筋,"
        End If
        If CheckBox2.Checked Then
            s_key &= "附加筋, "
        End If
        If CheckBox3.Checked Then
            s_key &= "节点筋,"
        End If
        If s_key Is Nothing OrElse s_key = "" Then
            MsgBox("模型生成状态不能全为空！", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        m_Handler.m_Event = EnumGirderEvent.AddDJImg

        m_Handler.AddKJ = IIf(FjkjValue Is Nothing, "", FjkjValue).ToString
        m_Handler.djValue = IIf(stdValue Is Nothing, "", stdValue).ToString
        m_Handler.iSKl = iSKl

        m_Handler.dialog = Me
        m_Handler.eleIdList = eidList
        m_Handler.FonValue = FONvalue
        m_Handler.key = s_key

        '获取构件钢筋根数，若为0则按图元钢筋自动计算
        Dim gjnum As Integer = 0
        If Kjtype Is Nothing OrElse Kjtype.Length = 0 Then
            gjnum = 0
        Else
            Dim dic As Dictionary(Of String, String) = RegexLib.RegexClass.GetGirderDjParam(Kjtype)
            If dic.ContainsKey("根数") Then
                gjnum = CInt(dic("根数"))
            End If
        End If
        m_Handler.GJGs = gjnum
        Me.uiDoc.RefreshActiveView()
        m_ExEvent.Raise()
    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click

    End Sub

    Private Sub GroupBox3_Enter(sender As Object, e As EventArgs) Handles GroupBox3.Enter

    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged

    End Sub

    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged

    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles GroupBox1.Enter

    End Sub

    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click
        ' Called before any property read below, and those reads pass RebarFunc.PubModule.m_doc.
        Call RebarFunc.PubModule.InitRebarFuncCommandData(commandData)
        Dim m_document As Autodesk.Revit.DB.Document = commandData.Application.ActiveUIDocument.Document

        Dim filter As ISelectionFilter = New GroupSelectFilter()
        Dim pickList As System.Collections.Generic.IList(Of Reference) = Nothing
        Try
            ' A cancelled pick throws and leaves pickList as Nothing, which ends the click.
            pickList = commandData.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, filter)
        Catch ex As Exception
            '当pickList=Nothing是...
        End Try
        If pickList Is Nothing Then
            Exit Sub
        End If
        Dim eleIdList As New List(Of ElementId)
        Dim AddGjList As New List(Of String)
        For index = 0 To pickList.Count - 1
            Dim ele As Element = Me.doc.GetElement(pickList(index).ElementId) 'Group
            If ele Is Nothing Then
                Continue For
            End If
            Dim grMbelong As Autodesk.Revit.DB.Group = TryCast(ele, Autodesk.Revit.DB.Group)
            If grMbelong Is Nothing Then
                Continue For
            End If
            Dim str As String = RevitLib.RevitDBOClass.GetPropertyValue(ele, "类型名称", RebarFunc.PubModule.m_doc)

            ' A group whose type is not "梁钢筋" is resolved through its attached parent name. Every
            ' model group with that name and type "梁钢筋" is queued, so groups sharing a name are
            ' all passed to the delete handler.
            If str <> "梁钢筋" Then
                If ele.Parameter(Autodesk.Revit.DB.BuiltInParameter.GROUP_ATTACHED_PARENT_NAME) Is Nothing Then
                    Continue For
                End If
                Dim grpName As String = ele.Parameter(Autodesk.Revit.DB.BuiltInParameter.GROUP_ATTACHED_PARENT_NAME).AsString
                Dim eleCol As List(Of Autodesk.Revit.DB.Element) = New Autodesk.Revit.DB.FilteredElementCollector(Me.doc).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_IOSModelGroups).ToList
                For i = 0 To eleCol.Count - 1
                    If eleCol(i).Name = grpName Then
                        If RevitLib.RevitDBOClass.GetPropertyValue(eleCol(i), "类型名称", RebarFunc.PubModule.m_doc) = "梁钢筋" Then
                            eleIdList.Add(eleCol(i).Id)
                        End If
                    End If
                Next
            Else
                ' For a "梁钢筋" group, "所属ID" gives the owning element and "FON数据" gives the group's
                ' entry in that element's "钢筋图元数据" list.
                Dim eleId As Integer = RevitLib.RevitDBOClass.GetPropertyValue(ele, "所属ID", RebarFunc.PubModule.m_doc)
                Dim strData As String = RevitLib.RevitDBOClass.GetPropertyValue(ele, "FON数据", RebarFunc.PubModule.m_doc)
                Dim FON As Autodesk.Revit.DB.Element = RebarFunc.PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(eleId))
                Try
                    Dim fonValue As String = RevitLib.RevitDBOClass.GetPropertyValue(FON, "钢筋图元数据", RebarFunc.PubModule.m_doc)
                    Dim objFON As String = fonValue
                    Dim objgj = ele.Id.ToString & "," & strData
                    ' The pattern removes "<group id>,<FON数据>", one following ";", and any text
                    ' ending in "/" just before it; Escape keeps the data's characters literal.
                    ' Example: "12,A;34,B;" with group 34 and data "B" becomes "12,A;".
                    Dim data As String = "([\w\W]*\/)*" & System.Text.RegularExpressions.Regex.Escape(objgj) & "(\;{1})?"
                    objFON = System.Text.RegularExpressions.Regex.Replace(objFON, data, "")
                    RevitLib.RevitDBOClass.SetPropertyValue(FON, "钢筋图元数据", objFON, Me.doc)
                    Dim arr() As String = objFON.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                    '删完钢筋自身后  然后删掉关联ID丢失的钢筋

                    For n As Integer = 0 To arr.Length - 1
                        ' Each remaining entry starts with an element id. Entries whose element no
                        ' longer exists are blanked and dropped by the Join, so "12,A;56,C" with
                        ' 56 gone becomes "12,A".
                        Dim a() As String = arr(n).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                        If a.Length > 0 Then
                            ' Int32.Parse throws on a non-numeric first field. The empty Catch
                            ' then skips the rest of this cleanup, leaving the first
                            ' SetPropertyValue in place.
                            Dim id As New Autodesk.Revit.DB.ElementId(Int32.Parse(a(0)))
                            Dim d = Me.doc.GetElement(id)
                            '多线段钢筋
                            If d Is Nothing Then
                                arr(n) = String.Empty
                            End If
                        End If
                    Next
                    objFON = String.Join(";", arr.Where(Function(k) Not String.IsNullOrEmpty(k)))
                    RevitLib.RevitDBOClass.SetPropertyValue(FON, "钢筋图元数据", objFON, Me.doc)
                Catch ex As Exception
                Finally
                End Try
                ' This sits after the Try, so the group is queued even when the owner data could
                ' not be updated.
                eleIdList.Add(ele.Id)
            End If
        Next
        ' All ids go to the delete handler at once; Raise is called even when no pick qualified
        ' and the list is empty.
        d_Handler.idlist = eleIdList
        d_ExEvent.Raise()
    End Sub

    Private Sub BtnUpdate_Click(sender As Object, e As EventArgs) Handles BtnUpdate.Click
        ' UpdateGirderDj shares this form's handler and event, and the handler's command data and
        ' doc are reset here before the pick.
        Dim updatedia As New UpdateGirderDj
        updatedia.m_Handler = Me.m_Handler
        updatedia.m_ExEvent = Me.m_ExEvent
        updatedia.m_Handler.m_CommandData = Me.commandData
        updatedia.m_Handler.doc = Me.doc

        Dim filter As ISelectionFilter = New GroupSelectFilter()
        Dim pickList As System.Collections.Generic.IList(Of Reference) = Nothing
        Try
            pickList = commandData.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, filter)
        Catch ex As Exception
        End Try
        ' With no pick the form stays open. Otherwise it closes, and the picked group references
        ' go to the update form, which is shown modeless with the main window handle as owner.
        If pickList Is Nothing Then
            Exit Sub
        End If
        Dim intptr As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        Me.Close()
        updatedia.commandData = Me.commandData
        updatedia.list = pickList
        updatedia.Show(System.Windows.Forms.Control.FromHandle(intptr))
    End Sub


    Private Sub SplitContainer3_Panel2_Paint(sender As Object, e As PaintEventArgs) Handles SplitContainer3.Panel2.Paint

    End Sub

    Private Sub cmbdj_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbdj.SelectedIndexChanged

    End Sub

    Private Sub cmbGJKJ_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbGJKJ.SelectedIndexChanged

    End Sub
End Class
