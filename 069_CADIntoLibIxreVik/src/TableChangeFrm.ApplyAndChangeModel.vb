' Turns rows of the rebar table in GridView1 into Revit component types and keeps the source and
' destination grids in step, for the column table ("柱钢筋表") or the beam table ("梁钢筋表") chosen in
' ComboBoxLX. The apply button only registers the form with the shared Revit handler and raises
' its event. ChangeModel then flags rows whose floor choice repeats and asks, row by row, whether
' a missing type should be built from the row's number and size. It creates each accepted type
' inside a Revit transaction and recounts the rows into three labels. GetPoleTypes picks a
' category for each new type name from the collection handed to InitData. Ticking cells in
' grdSrcData adds or removes entries of TableRebarDataList by tag ID, and GetPoleSortInfo groups
' floor element IDs by Kind.
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik
Imports FuncIxreVik

Partial Public Class TableChangeFrm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace, IModelChangeUpdata

    ''' <summary>
    ''' 获取柱段号信息数组
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetPoleSortInfo() As Dictionary(Of String, String())
        ' Maps each Kind to floor element IDs, stored as strings. Example: two rows of Kind "KZ1"
        ' have floors "1,2" and "2,3", and floorlist gives numbers 1, 2 and 3 the IDs 101, 102 and
        ' 103. The result is KZ1 → {"101","102","103"}.
        Dim PoleSort As New Dictionary(Of String, String())
        For i As Integer = 0 To Me.GridView1.RowCount - 1
            ' The two cases do the same work and differ only in the row class the grid row is cast
            ' to; any other table type adds nothing.
            Select Case ComboBoxLX.Text
                Case "柱钢筋表"
                    Dim PoleInfo As PoleRebarTableDataClass = Me.GridView1.GetRow(i)
                    If PoleInfo Is Nothing Then Continue For
                    ' A row without a floor text or without a Kind cannot be grouped, so it is
                    ' skipped.
                    If String.IsNullOrEmpty(PoleInfo.Floor) OrElse String.IsNullOrEmpty(PoleInfo.Kind) Then Continue For
                    ' The floor text is cleaned by newRegx and split on commas into floor numbers.
                    Dim Floor As String = newRegx.Replace(PoleInfo.Floor, "")
                    Dim Numbers() As String = Floor.Split(New Char() {","c})
                    Dim FloorIDs() As String = Nothing
                    For Each number In Numbers
                        Dim FloorId As Integer = -1
                        ' Linear search of floorlist by Number. A number with no matching floor
                        ' leaves FloorId at -1 and is dropped.
                        For Each FloorDef As RevitLibIxreVik.FloorDefinition In floorlist
                            If FloorDef.Number = number Then
                                FloorId = FloorDef.mElementId.IntegerValue
                                Exit For
                            End If
                        Next
                        If FloorId = -1 Then
                            Continue For
                        End If
                        ' The array grows by one slot for each resolved floor, so FloorIDs stays
                        ' Nothing when no number resolved, and the check below then skips the row.
                        ' Repeats inside one row's floor text are kept.
                        If FloorIDs Is Nothing Then
                            ReDim FloorIDs(0)
                        Else
                            ReDim Preserve FloorIDs(FloorIDs.Length)
                        End If
                        FloorIDs(FloorIDs.Length - 1) = FloorId.ToString
                    Next
                    If FloorIDs Is Nothing Then Continue For
                    '接下来验证是否存在相同的构件+楼层，存在则叠加                    
                    If PoleSort.ContainsKey(PoleInfo.Kind) = False Then
                        PoleSort.Add(PoleInfo.Kind, FloorIDs)
                    Else
                        ' When the Kind already exists, only IDs not already stored are appended,
                        ' so the stored order follows first appearance.
                        Dim innerID() As String = PoleSort(PoleInfo.Kind)
                        For Each InfoID In FloorIDs
                            If innerID.Contains(InfoID) Then
                                Continue For
                            End If
                            If innerID Is Nothing Then
                                ReDim innerID(0)
                            Else
                                ReDim Preserve innerID(innerID.Length)
                            End If
                            innerID(innerID.Length - 1) = InfoID
                        Next
                        ' ReDim Preserve creates a new array, so the grown array must be written
                        ' back into the dictionary.
                        PoleSort(PoleInfo.Kind) = innerID
                    End If
                Case "梁钢筋表"
                    Dim PoleInfo As BeamRebarTableDataClass = Me.GridView1.GetRow(i)
                    If PoleInfo Is Nothing Then Continue For
                    If String.IsNullOrEmpty(PoleInfo.Floor) OrElse String.IsNullOrEmpty(PoleInfo.Kind) Then Continue For
                    Dim Floor As String = newRegx.Replace(PoleInfo.Floor, "")
                    Dim Numbers() As String = Floor.Split(New Char() {","c})
                    Dim FloorIDs() As String = Nothing
                    For Each number In Numbers
                        Dim FloorId As Integer = -1
                        For Each FloorDef As RevitLibIxreVik.FloorDefinition In floorlist
                            If FloorDef.Number = number Then
                                FloorId = FloorDef.mElementId.IntegerValue
                                Exit For
                            End If
                        Next
                        If FloorId = -1 Then
                            Continue For
                        End If
                        If FloorIDs Is Nothing Then
                            ReDim FloorIDs(0)
                        Else
                            ReDim Preserve FloorIDs(FloorIDs.Length)
                        End If
                        FloorIDs(FloorIDs.Length - 1) = FloorId.ToString
                    Next
                    If FloorIDs Is Nothing Then Continue For
                    '接下来验证是否存在相同的构件+楼层，存在则叠加                    
                    If PoleSort.ContainsKey(PoleInfo.Kind) = False Then
                        PoleSort.Add(PoleInfo.Kind, FloorIDs)
                    Else
                        Dim innerID() As String = PoleSort(PoleInfo.Kind)
                        For Each InfoID In FloorIDs
                            If innerID.Contains(InfoID) Then
                                Continue For
                            End If
                            If innerID Is Nothing Then
                                ReDim innerID(0)
                            Else
                                ReDim Preserve innerID(innerID.Length)
                            End If
                            innerID(innerID.Length - 1) = InfoID
                        Next
                        PoleSort(PoleInfo.Kind) = innerID
                    End If
            End Select

        Next
        Return PoleSort
    End Function

    ''' <summary>
    ''' The button does not change the document itself. It passes this form to the shared handler as
    ''' mIObj and raises event 1. In this form, model changes are made in ChangeModel, the
    ''' IModelChangeUpdata member it implements.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(1)
    End Sub

    ''' <summary>
    ''' Makes three passes over GridView1. The first flags duplicate floor choices and counts rows
    ''' that still need a type. The second creates types for those rows after asking about each. The
    ''' third counts captions into Label4 to Label6. Rows that already have a Kind, or that lack a
    ''' floor or number, are only saved.
    ''' </summary>
    Public Sub ChangeModel(ByVal obj As Object) Implements IModelChangeUpdata.ChangeModel
        '获取所有柱属性
        CPTProTypeCol = GetComponentTypeData(ComboBoxLX.Text)
        ' CPTCol is handed to InitData with the header's class type keys and types. GetPoleTypes
        ' later looks categories up in it by prefix key.
        Dim CPTCol As New Collection
        ' Both flags are reset on every run, and the loops below only read them.
        ' IsRepetitionExecute selects the batch branch, and IsRepetitionExecute_ skips the
        ' prompts.
        IsRepetitionExecute = False
        IsRepetitionExecute_ = False
        ' Set to True once the user accepts a type creation in a prompt. The batch branch creates
        ' types only when it is True.
        Dim IsCommitCType As Boolean = False
        ' Counts rows that still need a type. Each prompt shows the count and then decrements it,
        ' so with three such rows the prompts show 3, 2 and 1.
        Dim Number As Integer = 0
        Select Case ComboBoxLX.Text
            Case "柱钢筋表"
                InitData(PoleHeadColumn.ClassTypeKeys, PoleHeadColumn.ClassTypes, CPTCol)
                For i As Integer = 0 To Me.GridView1.RowCount - 1
                    Dim row As PoleRebarTableDataClass = Me.GridView1.GetRow(i)
                    If row Is Nothing Then Continue For
                    ' Only rows with both a floor and a Kind go to FloorRepetition. A flagged row
                    ' keeps the duplicate caption, and because it has a Kind, the second pass only
                    ' saves it.
                    If Not String.IsNullOrEmpty(row.Floor) AndAlso Not String.IsNullOrEmpty(row.Kind) AndAlso FloorRepetition(row, ComboBoxLX.Text) Then  '如果柱段号重复了
                        row.GroupCaption = "所属楼层重复选择"
                        row.IsCF = True
                        Continue For
                    Else
                        row.IsCF = False
                    End If
                    ' This is the exact caption that the closing tally counts as correctly
                    ' recognised.
                    row.GroupCaption = "正确识别到柱配筋"
                    ' A row needs a new type when it has a floor and a number but no Kind.
                    If Not String.IsNullOrEmpty(row.Floor) AndAlso Not String.IsNullOrEmpty(row.Number) AndAlso String.IsNullOrEmpty(row.Kind) Then
                        Number += 1
                    End If
                Next

                For index As Integer = 0 To Me.GridView1.RowCount - 1
                    '正确识别到柱配筋
                    Dim Row As PoleRebarTableDataClass = Me.GridView1.GetRow(index)
                    If Row Is Nothing Then Continue For
                    ' Uses the same test as the counting pass, so the prompts shown match Number.
                    If Not String.IsNullOrEmpty(Row.Floor) AndAlso Not String.IsNullOrEmpty(Row.Number) AndAlso String.IsNullOrEmpty(Row.Kind) Then
                        Dim type As String = ""
                        ' Matches a size written as two integers joined by x, X, × or *,
                        ' optionally inside ASCII or full-width brackets, such as "600x500" or
                        ' "（600×500）". Any other size, such as "D600", goes to the round-column
                        ' branch.
                        Dim rx = New Regex("^([\(|\（]?\d+(x|X|×|\*)\d+[\)|\）]?)$")
                        ' For a rectangular size, the name uses Width and Height converted from
                        ' feet to millimetres by ×304.8: KZ1 with Width 2 and Height 1.5 gives
                        ' "KZ1 (609.6x457.2)". Other sizes keep their raw text, and a row with no
                        ' size gets the bare number.
                        If String.IsNullOrEmpty(type) AndAlso Not String.IsNullOrEmpty(Row.RSize) Then
                            If rx.IsMatch(Row.RSize) Then
                                type = Row.Number & " " & "(" & Row.Width * 304.8 & "x" & Row.Height * 304.8 & ")"
                            Else
                                type = Row.Number & " " & "(" & Row.RSize & ")"
                            End If
                        Else
                            type = Row.Number
                        End If
                        ' Batch branch: no prompt is shown. A type is created only if an earlier
                        ' prompt in this run was accepted and this row has a size.
                        If IsRepetitionExecute Then
                            If IsCommitCType AndAlso Not String.IsNullOrEmpty(Row.RSize) Then
                                ' Creation, naming and category assignment run in one transaction.
                                ' On any exception the transaction is rolled back, Row.Elem is
                                ' cleared and the message is shown, so the row keeps an empty
                                ' Kind.
                                Dim t As New Transaction(PubModule.m_doc, "Create")
                                Try
                                    t.Start()
                                    If rx.IsMatch(Row.RSize) Then
                                        ' Rectangular types take Width and Height unchanged, in
                                        ' feet. The new element is named with the name built
                                        ' above, and GetPoleTypes picks its category from the
                                        ' name.
                                        Row.Elem = CreateDetailElement.NewColumnType_JX(PubModule.m_doc, "CX矩形柱", type, Row.Width, Row.Height, False)
                                        Row.Elem.Name = type
                                        Dim KindType As String = GetPoleTypes(type, CPTCol)
                                        RevitCPUClass.SetCptTypeProperty(Row.Elem, KindType)
                                    Else
                                        ' RSize like "D600" becomes 600 mm / 304.8 / 2 ≈ 0.984 ft,
                                        ' which is the value passed to NewColumnType_R. Text that
                                        ' is not a number after removing "D" makes Double.Parse
                                        ' throw, and the Catch below rolls back and reports it.
                                        Row.Elem = CreateDetailElement.NewColumnType_R(PubModule.m_doc, "CX圆柱", type, Double.Parse(Row.RSize.Replace("D", "")) / 304.8 / 2, False)
                                        Row.Elem.Name = type
                                        Dim KindType As String = GetPoleTypes(type, CPTCol)
                                        RevitCPUClass.SetCptTypeProperty(Row.Elem, KindType)
                                    End If
                                Catch ex As Exception
                                    If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
                                    Row.Elem = Nothing
                                    System.Windows.Forms.MessageBox.Show(ex.Message)
                                Finally
                                    ' Commit runs only while the transaction is still open, so
                                    ' nothing from a failed creation stays in the document and
                                    ' the exception is reported.
                                    If t.GetStatus() = TransactionStatus.Started Then t.Commit()
                                End Try
                                ' A created type is registered by name in CPTProTypeCol and in the
                                ' combo item list, skipping names already present. The row then
                                ' adopts it as its Kind and is saved.
                                If Not Row.Elem Is Nothing Then
                                    If Not CPTProTypeCol.Contains(Row.Elem.Name) Then
                                        CPTProTypeCol.Add(Row.Elem, Row.Elem.Name)
                                    End If
                                    If Not RepositoryItemComboBox2.Items.Contains(Row.Elem.Name) Then
                                        RepositoryItemComboBox2.Items.Add(Row.Elem.Name)
                                    End If
                                    Row.Kind = Row.Elem.Name
                                    Row.TypeSteel = Row._typeSteel
                                    Row.SaveData()
                                End If
                            End If
                        Else
                            ' Once IsRepetitionExecute_ is set, the remaining rows get no prompt
                            ' and no SetGroupCaption call.
                            If IsRepetitionExecute_ Then Continue For
                            '弹出窗体
                            Dim frm As New MsgBoxForms
                            Dim strInitMsg As String = "构件" & Row.Number & "未设置""所属构件""，是否根据""编号""和""BxH(圆柱直径)""创建构件类型"
                            If Not String.IsNullOrEmpty(Row.RSize) Then
                                frm.Init(True, strInitMsg, Number.ToString)
                            Else
                                frm.Init(False, strInitMsg, Number.ToString)
                            End If
                            ' Decremented whether or not the user accepts, so the next prompt
                            ' shows one fewer.
                            Number -= 1
                            ' Only OK with a size present creates a type. OK without a size, or
                            ' any other result, leaves the row unchanged.
                            If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                                If Not String.IsNullOrEmpty(Row.RSize) Then
                                    ' Set before the transaction starts, so it stays True even if
                                    ' this creation fails.
                                    IsCommitCType = True
                                    ' Same creation, rollback and registration steps as in the
                                    ' batch branch above.
                                    Dim t As New Transaction(PubModule.m_doc, "Create")
                                    Try
                                        t.Start()
                                        If rx.IsMatch(Row.RSize) Then
                                            Row.Elem = CreateDetailElement.NewColumnType_JX(PubModule.m_doc, "CX矩形柱", type, Row.Width, Row.Height, False)
                                            Row.Elem.Name = type
                                            Dim KindType As String = GetPoleTypes(type, CPTCol)
                                            RevitCPUClass.SetCptTypeProperty(Row.Elem, KindType)
                                        Else
                                            Row.Elem = CreateDetailElement.NewColumnType_R(PubModule.m_doc, "CX圆柱", type, Double.Parse(Row.RSize.Replace("D", "")) / 304.8 / 2, False)
                                            Row.Elem.Name = type
                                            Dim KindType As String = GetPoleTypes(type, CPTCol)
                                            RevitCPUClass.SetCptTypeProperty(Row.Elem, KindType)
                                        End If
                                    Catch ex As Exception
                                        If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
                                        Row.Elem = Nothing
                                        System.Windows.Forms.MessageBox.Show(ex.Message)
                                    Finally
                                        If t.GetStatus() = TransactionStatus.Started Then t.Commit()
                                    End Try
                                    If Not Row.Elem Is Nothing Then
                                        If Not CPTProTypeCol.Contains(Row.Elem.Name) Then
                                            CPTProTypeCol.Add(Row.Elem, Row.Elem.Name)
                                        End If
                                        If Not RepositoryItemComboBox2.Items.Contains(Row.Elem.Name) Then
                                            RepositoryItemComboBox2.Items.Add(Row.Elem.Name)
                                        End If
                                        Row.Kind = Row.Elem.Name
                                        Row.TypeSteel = Row._typeSteel
                                        Row.SaveData()
                                    End If
                                End If
                            End If
                            ' Runs for every prompted row, whether or not a type was created.
                            Row.SetGroupCaption()

                        End If
                    Else
                        ' Rows that already have a Kind, or that lack a floor or number, are only
                        ' saved.
                        Row.SaveData()
                    End If
                Next
                ' Rebinding the list and refreshing lets the grid show the new Kinds and captions
                ' before the tally reads them.
                grddestData.DataSource = TableRebarDataList
                Me.GridView1.RefreshData()
                '返回围绕柱子做的一些统计
                Dim TrueNumber As Integer = 0
                Dim FalseNumber As Integer = 0
                ' Any caption other than the recognised one, including the duplicate-floor
                ' caption, counts as needing adjustment. The total is the sum of both counts.
                For i As Integer = 0 To Me.GridView1.RowCount - 1
                    Dim col As PoleRebarTableDataClass = Me.GridView1.GetRow(i)
                    If col Is Nothing Then Continue For
                    If col.GroupCaption = "正确识别到柱配筋" Then
                        TrueNumber += 1
                    Else
                        FalseNumber += 1
                    End If
                Next
                Label4.Text = "共有柱配筋：" & (FalseNumber + TrueNumber).ToString & "个"
                Label5.Text = "已正确识别柱配筋：" & TrueNumber.ToString & "个"
                Label6.Text = "需要调整柱配筋：" & FalseNumber.ToString & "个"
            ' Beam table: same three passes, with these differences. Every size is treated as
            ' rectangular, the name is built only when a size exists, types use the "CX矩形梁" name,
            ' and the Kind is written through _kind.
            Case "梁钢筋表"
                InitData(GirderHeadColumn.ClassTypeKeys, GirderHeadColumn.ClassTypes, CPTCol)
                For i As Integer = 0 To Me.GridView1.RowCount - 1
                    Dim row As BeamRebarTableDataClass = Me.GridView1.GetRow(i)
                    If row Is Nothing Then Continue For
                    If Not String.IsNullOrEmpty(row.Floor) AndAlso Not String.IsNullOrEmpty(row.Kind) AndAlso FloorRepetition(row, ComboBoxLX.Text) Then  '如果柱段号重复了
                        row.GroupCaption = "所属楼层重复选择"
                        row.IsCF = True
                        Continue For
                    Else
                        row.IsCF = False
                    End If
                    row.GroupCaption = "正确识别到梁配筋"
                    If Not String.IsNullOrEmpty(row.Floor) AndAlso Not String.IsNullOrEmpty(row.Number) AndAlso String.IsNullOrEmpty(row.Kind) Then
                        Number += 1
                    End If
                Next


                For index As Integer = 0 To Me.GridView1.RowCount - 1
                    '正确识别到梁配筋
                    Dim Row As BeamRebarTableDataClass = Me.GridView1.GetRow(index)
                    If Row Is Nothing Then Continue For
                    If Not String.IsNullOrEmpty(Row.Floor) AndAlso Not String.IsNullOrEmpty(Row.Number) AndAlso String.IsNullOrEmpty(Row.Kind) Then
                        Dim type As String = ""
                        ' With no size the name stays empty, and such rows are never created,
                        ' because both creation branches also require a size.
                        If String.IsNullOrEmpty(type) AndAlso Not String.IsNullOrEmpty(Row.RSize) Then
                            ' Uses the same feet-to-millimetre naming as columns: KL1 with Width 1
                            ' and Height 2 gives "KL1 (304.8x609.6)".
                            type = Row.Number & " " & "(" & Row.Width * 304.8 & "x" & Row.Height * 304.8 & ")"
                        End If
                        If IsRepetitionExecute Then
                            If IsCommitCType AndAlso Not String.IsNullOrEmpty(Row.RSize) Then
                                Dim t As New Transaction(PubModule.m_doc, "Create")
                                Try
                                    t.Start()
                                    ' Beam types are built with NewColumnType_JX under "CX矩形梁",
                                    ' using Width and Height in feet.
                                    Row.Elem = CreateDetailElement.NewColumnType_JX(PubModule.m_doc, "CX矩形梁", type, Row.Width, Row.Height, False)
                                    Row.Elem.Name = type
                                    Dim KindType As String = GetPoleTypes(type, CPTCol)
                                    RevitCPUClass.SetCptTypeProperty(Row.Elem, KindType)
                                Catch ex As Exception
                                    If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
                                    Row.Elem = Nothing
                                    System.Windows.Forms.MessageBox.Show(ex.Message)
                                Finally
                                    If t.GetStatus() = TransactionStatus.Started Then t.Commit()
                                End Try
                                If Not Row.Elem Is Nothing Then
                                    If Not CPTProTypeCol.Contains(Row.Elem.Name) Then
                                        CPTProTypeCol.Add(Row.Elem, Row.Elem.Name)
                                    End If
                                    If Not RepositoryItemComboBox2.Items.Contains(Row.Elem.Name) Then
                                        RepositoryItemComboBox2.Items.Add(Row.Elem.Name)
                                    End If
                                    ' This branch writes _kind and saves. It does not call GetElem
                                    ' as the prompt branch does.
                                    Row._kind = Row.Elem.Name
                                    Row.SaveData()
                                End If
                            End If
                        Else
                            If IsRepetitionExecute_ Then Continue For
                            '弹出窗体
                            Dim frm As New MsgBoxForms
                            Dim strInitMsg As String = "构件" & Row.Number & "未设置""所属构件""，是否根据""编号""和""BxH""创建构件类型"
                            If Not String.IsNullOrEmpty(Row.RSize) Then
                                frm.Init(True, strInitMsg, Number.ToString)
                            Else
                                frm.Init(False, strInitMsg, Number.ToString)
                            End If
                            Number -= 1
                            If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                                If Not String.IsNullOrEmpty(Row.RSize) Then
                                    IsCommitCType = True
                                    Dim t As New Transaction(PubModule.m_doc, "Create")
                                    Try
                                        t.Start()
                                        Row.Elem = CreateDetailElement.NewColumnType_JX(PubModule.m_doc, "CX矩形梁", type, Row.Width, Row.Height, False)
                                        Row.Elem.Name = type
                                        Dim KindType As String = GetPoleTypes(type, CPTCol)
                                        RevitCPUClass.SetCptTypeProperty(Row.Elem, KindType)
                                    Catch ex As Exception
                                        If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
                                        Row.Elem = Nothing
                                        System.Windows.Forms.MessageBox.Show(ex.Message)
                                    Finally
                                        If t.GetStatus() = TransactionStatus.Started Then t.Commit()
                                    End Try
                                    If Not Row.Elem Is Nothing Then
                                        If Not CPTProTypeCol.Contains(Row.Elem.Name) Then
                                            CPTProTypeCol.Add(Row.Elem, Row.Elem.Name)
                                        End If
                                        If Not RepositoryItemComboBox2.Items.Contains(Row.Elem.Name) Then
                                            RepositoryItemComboBox2.Items.Add(Row.Elem.Name)
                                        End If
                                        Row._kind = Row.Elem.Name
                                        ' After a prompted creation, the floor text is cleaned by
                                        ' newRegx, stripped of spaces and split on commas. The
                                        ' list is then passed to GetElem before the row is saved.
                                        Dim strText As String = newRegx.Replace(Row.Floor.Trim, "")
                                        strText = strText.Replace(" ", "")
                                        Dim TextList As List(Of String) = strText.Split(New Char() {","c}).ToList
                                        Row.GetElem(TextList)
                                        Row.SaveData()
                                    End If
                                End If
                            End If
                            Row.SetGroupCaption()
                        End If
                    Else
                        Row.SaveData()
                    End If
                Next
                grddestData.DataSource = TableRebarDataList
                Me.GridView1.RefreshData()
                '返回围绕梁做的一些统计
                Dim TrueNumber As Integer = 0
                Dim FalseNumber As Integer = 0
                ' Same tally as for columns, using the beam caption as the correct one.
                For i As Integer = 0 To Me.GridView1.RowCount - 1
                    Dim col As BeamRebarTableDataClass = Me.GridView1.GetRow(i)
                    If col Is Nothing Then Continue For
                    If col.GroupCaption = "正确识别到梁配筋" Then
                        TrueNumber += 1
                    Else
                        FalseNumber += 1
                    End If
                Next
                Label4.Text = "共有梁配筋：" & (FalseNumber + TrueNumber).ToString & "个"
                Label5.Text = "已正确识别梁配筋：" & TrueNumber.ToString & "个"
                Label6.Text = "需要调整梁配筋：" & FalseNumber.ToString & "个"
        End Select
    End Sub


    ''' <summary>
    ''' Picks a category for a new type name by substring, checking the longer codes before codes
    ''' they contain. A null name gives an empty string, and a table type other than the two gives
    ''' Nothing.
    ''' </summary>
    Private Function GetPoleTypes(ByVal PoleName As String, ByVal PoleCol As Collection) As String
        Dim KindName As String = Nothing
        If PoleName Is Nothing Then
            KindName = ""
        Else
            Select Case ComboBoxLX.Text
                Case "柱钢筋表"
                    ' Column names containing KZ, GZ or GBZ read their category from PoleCol under
                    ' that key; any other name gets "框架柱". A key missing from PoleCol makes the
                    ' Collection lookup throw, which the caller's Catch turns into a rolled-back
                    ' creation.
                    If PoleName.Contains("KZ") Then
                        KindName = PoleCol("KZ").ToString
                    ElseIf PoleName.Contains("GZ") Then
                        KindName = PoleCol("GZ").ToString
                    ElseIf PoleName.Contains("GBZ") Then
                        KindName = PoleCol("GBZ").ToString
                    Else
                        KindName = "框架柱"
                    End If

                Case "梁钢筋表"
                    ' KL, LL and DL are tested before L because each of them contains L. For
                    ' example, "KL2 (300x600)" is matched by KL, and names with no L at all get
                    ' "连梁".
                    If PoleName.Contains("KL") Then
                        KindName = PoleCol("KL").ToString
                    ElseIf PoleName.Contains("LL") Then
                        KindName = PoleCol("LL").ToString
                    ElseIf PoleName.Contains("DL") Then
                        KindName = PoleCol("DL").ToString
                    ElseIf PoleName.Contains("L") Then
                        KindName = PoleCol("L").ToString
                    Else
                        KindName = "连梁"
                    End If
            End Select
        End If
        Return KindName
    End Function

    ''' <summary>
    ''' Column 1 of grdSrcData holds a check box and column 0 holds the tag ID. A click toggles
    ''' every selected check cell, not only the clicked one. Clicks outside column 1, or on the
    ''' header row (index -1), are ignored.
    ''' </summary>
    Private Sub grdSrcData_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdSrcData.CellMouseUp
        If e.ColumnIndex <> 1 OrElse e.RowIndex = -1 Then Exit Sub
        Dim rowList As New List(Of Integer)
        For j As Integer = 0 To grdSrcData.RowCount - 1
            If grdSrcData.Rows(j).Cells(1).Selected Then
                Dim cell As DataGridViewCheckBoxCell = grdSrcData.Rows(j).Cells(1)
                Dim TagID As Object = grdSrcData.Rows(j).Cells(0).Value
                rowList.Add(j)
                ' A checked cell becomes unchecked and its source row is added to the list. An
                ' unchecked cell becomes checked and its entry is removed.
                If cell.Value Then
                    cell.Value = False
                    If TagID Is Nothing Then
                        Continue For
                    Else
                        Dim newIndex As Integer = 0
                        Dim tagint As Integer = 0

                        Select Case ComboBoxLX.Text
                            Case "柱钢筋表"
                                ' Scanning from the bottom, the first row with a smaller TagId
                                ' sets newIndex just below it, and tagint then blocks further
                                ' updates. With grid tags 1, 3, 5 and TagID 4, row 1 (tag 3) gives
                                ' newIndex 2, so the entry lands between 3 and 5. With no smaller
                                ' tag, it goes to index 0.
                                For i As Integer = Me.GridView1.RowCount - 1 To 0 Step -1
                                    Dim data As PoleRebarTableDataClass = Me.GridView1.GetRow(i)
                                    If data Is Nothing Then Continue For
                                    ' A row that already carries this tag is skipped during the
                                    ' scan.
                                    If data.TagId = TagID.ToString Then Continue For
                                    If CInt(data.TagId) < CInt(TagID.ToString) AndAlso tagint < CInt(TagID.ToString) Then '只要序号小于当前查询，最后一个排在当前行前面的行（Index小值）就是匹配行
                                        newIndex = i + 1
                                        tagint = CInt(TagID.ToString)
                                    End If
                                Next

                                ' If GetPoleRebarData fails, the handler returns at once with the
                                ' cell already unchecked. Later selected cells, the grid refresh
                                ' and the deselection below are then skipped.
                                Dim rebar As New RebarTableDataClass
                                '获取钢筋数据
                                If Not GetPoleRebarData(j, TagID.ToString, rebar) Then Exit Sub
                                ' The new row is built from this source row's rebar data and
                                ' tagged, so it can be found again when the cell is checked.
                                Dim data2 = New PoleRebarTableDataClass(PubModule.m_doc, rebar)
                                data2.TagId = TagID.ToString
                                TableRebarDataList.Insert(newIndex, data2)
                            Case "梁钢筋表"
                                ' Same insertion rule as for column rows, applied to beam rows.
                                For i As Integer = Me.GridView1.RowCount - 1 To 0 Step -1
                                    Dim data As BeamRebarTableDataClass = Me.GridView1.GetRow(i)
                                    If data Is Nothing Then Continue For
                                    If data.TagId = TagID.ToString Then Continue For
                                    If CInt(data.TagId) < CInt(TagID.ToString) AndAlso tagint < CInt(TagID.ToString) Then '只要序号小于当前查询，最后一个排在当前行前面的行（Index小值）就是匹配行
                                        newIndex = i + 1
                                        tagint = CInt(TagID.ToString)
                                    End If
                                Next

                                Dim rebar As New RebarTableDataClass
                                '获取钢筋数据
                                If Not GetPoleRebarData(j, TagID.ToString, rebar) Then Exit Sub
                                Dim data2 = New BeamRebarTableDataClass(PubModule.m_doc, rebar)
                                data2.TagId = TagID.ToString
                                TableRebarDataList.Insert(newIndex, data2)
                        End Select
                    End If
                Else
                    cell.Value = True
                    If TagID Is Nothing Then
                        Continue For
                    Else
                        ' Removes the first list entry with this tag. TagId is read late-bound, so
                        ' both row classes match.
                        For i As Integer = 0 To TableRebarDataList.Count - 1
                            Dim data As Object = TableRebarDataList(i)
                            If data.TagId = TagID.ToString Then
                                TableRebarDataList.RemoveAt(i)
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        Next
        ' Rebinding shows the inserts and removals. The selections are cleared afterwards so a
        ' later click toggles only newly selected cells.
        grddestData.DataSource = TableRebarDataList
        Me.GridView1.RefreshData()
        For Each row In rowList
            Me.grdSrcData.Rows(row).Cells(1).Selected = False
        Next
        Me.grdSrcData.RefreshEdit()
        Me.grdSrcData.Update()
    End Sub

    ''' <summary>
    ''' Kind can be edited only when the focused row has a floor, which ChangeModel and
    ''' GetPoleSortInfo both require. LevelStr is never editable in the grid.
    ''' </summary>
    Private Sub GridView1_ShowingEditor(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles GridView1.ShowingEditor
        If Me.GridView1.FocusedColumn.FieldName = "Kind" Then
            Select Case ComboBoxLX.Text
                Case "柱钢筋表"
                    Dim strfloor As String = CType(Me.GridView1.GetRow(Me.GridView1.FocusedRowHandle), PoleRebarTableDataClass).Floor
                    If String.IsNullOrEmpty(strfloor) Then e.Cancel = True
                Case "梁钢筋表"
                    Dim strfloor As String = CType(Me.GridView1.GetRow(Me.GridView1.FocusedRowHandle), BeamRebarTableDataClass).Floor
                    If String.IsNullOrEmpty(strfloor) Then e.Cancel = True
            End Select
        ElseIf Me.GridView1.FocusedColumn.FieldName = "LevelStr" Then
            e.Cancel = True
        End If
    End Sub

End Class
