' Builds the inspection form for either the civil-works or the airport category set. The Load
' handler decrypts the category icons, shows the matching picture boxes and labels, picks a
' default Kind and selects its label. It then fills rowList from the model or from a JSON list
' file next to the document, writes airport issue counts into Label12, and binds the grid.
' AddCheckControl sets up the filter check boxes for each kind. It detaches the shared
' CheckedChanged handler while it does so. SetControlProperties and test assign the same check box
' properties in a more compact form.
Imports System.Reflection
Imports Autodesk.Revit.DB
Imports DevExpress.XtraEditors.Repository
Imports FuncIxreVik
Imports Newtonsoft.Json
Imports ProjectXmlAndImge


Partial Public Class InspectForm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace, IModelChangeUpdata

    ''' <summary>
    ''' Order matters here. Kind is defaulted before GetErrDic and before the label selection, so
    ''' both see a category. OverrideGraphicDic is rebuilt before LoadUI reads the model entries.
    ''' </summary>
    Private Sub InspectForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim Names As List(Of String) = Nothing

        ' The position of an entry in iconList is the ImageList index that a PictureBox Tag refers
        ' to. Names only decides which labels become visible. Both wall kinds share the "墙1" icon,
        ' so the wall entry appears twice to keep later indexes aligned.
        If InspectType = "土建" Then
            iconList = New List(Of String) From {"独立基础1", "桩基1", "基础梁1", "柱1", "梁1", "墙1", "墙1", "窗1", "房间1"}
            Names = New List(Of String) From {"独立基础", "桩基", "基础梁", "柱", "梁", "建筑墙", "结构墙", "门窗", "房间"}
        ElseIf InspectType = "机场" Then
            ' Airport mode retitles the form and renames Label2 and Label3 to the two airport
            ' categories. The label loop below then finds them in Names and shows them.
            Me.Text = "机场构件核查"
            iconList = New List(Of String) From {"道面1", "分隔缝1"}
            Names = New List(Of String) From {"道面", "分隔缝"}

            Label2.Text = "道面"
            Label3.Text = "分隔缝"

            ' In airport mode the Name and Ply grid columns become read-only.
            GridView1.Columns("Name").OptionsColumn.AllowEdit = False
            GridView1.Columns("Ply").OptionsColumn.AllowEdit = False

        End If



        ' Icons are read from a Resources folder beside the executing assembly. For example, the
        ' entry "柱1" resolves to Resources\柱1.png.
        Dim picRoot As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\Resources\"

        Dim imgList As New ImageList

        For Each str As String In iconList

            ' Each file passes through DecryptClass.Decrypt_Img before it is added, so image i
            ' always matches iconList entry i.
            imgList.Images.Add(DecryptClass.Decrypt_Img(picRoot & str.ToString & ".png"))

        Next

        ' Only GroupBoxes placed directly on the form are scanned, and only their direct children
        ' are touched.
        For Each item In Me.Controls


            Select Case True

                Case TypeOf item Is GroupBox
                    Dim ox As GroupBox = item

                    For Each x In ox.Controls
                        If TypeOf x Is PictureBox Then
                            Dim img As PictureBox = x

                            ' A picture box Tag must convert to an integer icon index. An index
                            ' past the end leaves the box unchanged. For example, with the two
                            ' airport icons the last index is 1, so a box tagged 3 is skipped.
                            If imgList.Images.Count - 1 < CInt(img.Tag) Then Continue For

                            img.Image = imgList.Images.Item(CInt(img.Tag))
                            img.Visible = True
                        ElseIf TypeOf x Is Label Then
                            Dim lb As Label = x

                            ' A label becomes visible only if its current text is one of Names.
                            ' Labels not in the list keep their designer visibility.
                            If Not Names.Exists(Function(c) c = lb.Text) Then Continue For
                            lb.Visible = True
                        End If


                    Next

            End Select
        Next

        ' When no Kind was given, civil works opens on 独立基础 and airport on 道面.
        If InspectType = "土建" AndAlso String.IsNullOrEmpty(Kind) Then '默认进入构件界面，目前默认进入独立基础
            Kind = "独立基础"
        ElseIf InspectType = "机场" AndAlso String.IsNullOrEmpty(Kind) Then
            Kind = "道面"
        End If


        ' The grid's combo editor gets the two wall type names as choices only when the current
        ' kind is one of the walls.
        If Kind = "建筑墙" OrElse Kind = "结构墙" Then
            RepositoryItemComboBox1.Items.Add("建筑墙")
            RepositoryItemComboBox1.Items.Add("结构墙")
        End If
        ' errDic is looked up for the resolved Kind, so it always matches the category chosen
        ' above.
        errDic = GetErrDic(Kind)

        '选中当前构建标签
        For Each item In Me.Controls


            Select Case True

                Case TypeOf item Is GroupBox
                    Dim ox As GroupBox = item

                    ' Only the GroupBox tagged "main" holds the category labels. The label whose
                    ' text equals Kind is passed to Label2_Click as the sender, with Nothing as
                    ' event args, just as if the user had clicked it.
                    If CStr(ox.Tag) <> "main" Then Continue For

                    For Each x In ox.Controls

                        If Not TypeOf x Is Label Then Continue For

                        Dim lb As Label = x
                        If lb.Text = Kind Then
                            Label2_Click(lb, Nothing)
                        End If

                    Next

            End Select
        Next

        ' A fresh dictionary each load, keyed by element integer id. It holds the active view's
        ' current graphic overrides for every element that still has problems.
        OverrideGraphicDic = New Dictionary(Of Integer, OverrideGraphicSettings)

        ' When Types is true, rows come from inspectList in the model. Otherwise they come from
        ' the list file written beside the document.
        If Types Then '从模型中加载数据
            For Each bs In inspectList
                ' Entries are skipped if they have no id, if the element is gone or invalid, if
                ' ErrList is empty, or if ErrList contains Succes. Only problem elements have
                ' their overrides captured.
                If bs.InsId Is Nothing Then Continue For
                Dim ele As Element = m_doc.GetElement(bs.InsId)
                If ele IsNot Nothing AndAlso ele.IsValidObject Then
                    If bs.ErrList.Count = 0 Then Continue For
                    If bs.ErrList.Contains(IssueEnum.Succes) Then Continue For
                    Dim override As OverrideGraphicSettings = m_doc.ActiveView.GetElementOverrides(ele.Id)
                    ' Each element id may reach this line only once, because Dictionary.Add throws
                    ' on a repeated key.
                    OverrideGraphicDic.Add(bs.InsId.IntegerValue, override)
                End If

            Next

            Me.LoadUI(inspectList)


        Else '从数据表中进行加载

            ' rowList is passed ByRef, so GetDataBySql can replace it with a new filtered list or
            ' leave it cleared.
            GetDataBySql(Kind, rowList)
        End If

        ' Counts are only computed for 道面 and 分隔缝. For every other kind, Label12 keeps its current
        ' text.
        SetErr(rowList, Kind)


        ' The form is given a fixed client-independent size of 699 by 615 after the data is
        ' loaded.
        Me.Size = New Size(699, 615)

        Dim result As New List(Of InspectRowClass) '包含原来的， 第二个是在表中的


        GetData(result, rowList)
        ' The data source is cleared first so the grid rebinds to the new list instance instead of
        ' keeping the old binding.
        gvInspect.DataSource = Nothing
        gvInspect.DataSource = result
        GridView1.RefreshData()

        ' List.Sort with no comparer relies on InspectRowClass providing its own comparison.
        result.Sort()
        SetUI(Kind)
    End Sub

    ''' <summary>
    ''' Tallies issue texts for the airport kinds into up to three counters. ElseIf means a row
    ''' counts once, under its first matching text. For example, a 道面 row matching both 端点无高程 and
    ''' 未使用边线 adds only to ec1.
    ''' </summary>
    Private Sub SetErr(rowList As List(Of InspectRowClass), kind As String)
        Dim ec1, ec2, ec3 As Integer

        For Each ob In rowList

            If kind = "道面" Then
                If ob.Issue.Contains("端点无高程") Then
                    ec1 += 1
                ElseIf ob.Issue.Contains("未使用边线") Then
                    ec2 += 1
                End If

            ElseIf kind = "分隔缝" Then
                If ob.Issue.Contains("端点无高程") Then
                    ec1 += 1
                ElseIf ob.Issue.Contains("线未转化成功") Then
                    ec2 += 1
                ElseIf ob.Issue.Contains("分隔缝未平板顶") Then
                    ec3 += 1
                End If
            End If

        Next

        If kind = "道面" Then
            ' The 道面 summary reports ec1 and ec2. With 3 rows lacking elevation and 2 with unused
            ' edges, it reads 端点无高程问题：3个；未使用边线问题：2个.
            Label12.Text = "端点无高程问题：" & ec1 & "个；" & "未使用边线问题：" & ec2 & "个"
        ElseIf kind = "分隔缝" Then
            ' The 分隔缝 text reports ec2 and ec3 only.
            Label12.Text = "线未转化问题：" & ec2 & "个；" & "分隔缝未平板顶问题：" & ec3 & "个"

        End If


    End Sub

    '从列表文件中读取数据txt
    Private Sub GetDataBySql(ByVal Kind As String, ByRef rowList As List(Of InspectRowClass))
        ' Clearing first means every early return leaves an empty list rather than the previous
        ' kind's rows.
        rowList.Clear()
        ' The floor level for the active view's GenLevel acts only as a gate here. With no level
        ' found, nothing is loaded.
        Dim lev = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If lev Is Nothing Then Return

        Dim jsonStr As String = ""

        ' The list file sits in the folder of the open document. A document never saved has no
        ' folder and so no list.
        If String.IsNullOrEmpty(FuncIxreVik.PubModule.doc.PathName) Then Return
        ' The list file is 核查列表.txt in the same folder as the document.
        Dim listPath As String = IO.Path.GetDirectoryName(FuncIxreVik.PubModule.doc.PathName) & "/核查列表.txt"

        ' A missing file leaves jsonStr empty, so rowList stays cleared.
        If IO.File.Exists(listPath) Then
            jsonStr = IO.File.ReadAllText(listPath)
        End If

        Dim listFilter As New List(Of InspectRowClass)

        If jsonStr <> "" Then


            listFilter = JsonConvert.DeserializeObject(Of List(Of InspectRowClass))(jsonStr)
            ' rowList is replaced with only the entries whose Type equals Kind. For example, Kind
            ' 柱 keeps only 柱 rows from the whole file.
            rowList = listFilter.Where(Function(c) c.Type = Kind).ToList

        End If

    End Sub

    ''' <summary>
    ''' Detaching the shared handler first keeps chbNonName_CheckedChanged from running for every
    ''' Checked assignment below. Because RemoveHandler on an unattached delegate does nothing, the
    ''' paired Add at the end leaves exactly one subscription per box, however often this runs.
    ''' </summary>
    Private Sub AddCheckControl(kind As String)
        RemoveHandler chbName.CheckedChanged, AddressOf chbNonName_CheckedChanged
        RemoveHandler chbNonLine.CheckedChanged, AddressOf chbNonName_CheckedChanged
        RemoveHandler chbNonName.CheckedChanged, AddressOf chbNonName_CheckedChanged
        RemoveHandler chbNonSize.CheckedChanged, AddressOf chbNonName_CheckedChanged
        RemoveHandler chbNoChange.CheckedChanged, AddressOf chbNonName_CheckedChanged
        RemoveHandler chbSucce.CheckedChanged, AddressOf chbNonName_CheckedChanged
        RemoveHandler chbHUnName.CheckedChanged, AddressOf chbNonName_CheckedChanged

        ' The room buttons are hidden and the chbName and chbSucce texts are reset first, because
        ' the 房间 case changes them and other kinds do not set them again.
        btnDivisionRoom.Visible = False
        btnMergeRoom.Visible = False
        chbName.Text = "未使用名称"
        chbSucce.Text = "无问题构件"
        Select Case kind

            ' First-row boxes sit at y 14 with x steps of 102 (150, 252, 354, 456, 558). chbSucce
            ' and chbHUnName form a second row at y 40. Each Tag carries the issue the box stands
            ' for.
            Case "独立基础", "柱", "桩基"

                chbName.Tag = IssueEnum.NameErr '名称错误
                chbName.Checked = True
                chbName.Visible = True
                chbName.Location = New System.Drawing.Point(150, 14)

                chbNonLine.Text = "未使用边线"
                chbNonLine.Tag = IssueEnum.NonLineErr '边线未使用
                chbNonLine.Checked = True
                chbNonLine.Visible = True
                chbNonLine.Location = New System.Drawing.Point(252, 14)

                chbNonName.Text = "无名称构件"
                chbNonName.Tag = IssueEnum.NonNameErr '无名称构件
                chbNonName.Checked = True
                chbNonName.Visible = True
                chbNonName.Location = New System.Drawing.Point(354, 14)

                chbNonSize.Text = "尺寸不符"
                chbNonSize.Tag = IssueEnum.SizeErr '尺寸不符
                chbNonSize.Checked = True
                chbNonSize.Visible = True
                chbNonSize.Location = New System.Drawing.Point(456, 14)

                chbNoChange.Text = "不符合生成条件"
                chbNoChange.Checked = True
                chbNoChange.Visible = True
                chbNoChange.Tag = True
                chbNoChange.Location = New System.Drawing.Point(558, 14)

                chbSucce.Checked = False
                chbSucce.Visible = True
                chbSucce.Tag = IssueEnum.Succes '已转化
                chbSucce.Location = New System.Drawing.Point(150, 40)

                chbHUnName.Checked = False
                chbHUnName.Visible = True
                chbHUnName.Tag = IssueEnum.NonNameErr
                chbHUnName.Location = New System.Drawing.Point(252, 40)

                btnBatch.Visible = True
                Label12.Visible = False

            ' For beams, chbNonLine stands for NotChangeErr instead of an unused edge line, and
            ' chbNoChange stands for HeightErr.
            Case "梁", "基础梁"
                chbName.Tag = IssueEnum.NameErr '名称错误
                chbName.Checked = True
                chbName.Visible = True
                chbName.Location = New System.Drawing.Point(150, 14)


                chbNonLine.Text = "图形未识别"
                chbNonLine.Tag = IssueEnum.NotChangeErr '图形未识别
                chbNonLine.Checked = True
                chbNonLine.Visible = True
                chbNonLine.Location = New System.Drawing.Point(252, 14)


                chbNonName.Text = "无名称构件"
                chbNonName.Tag = IssueEnum.NonNameErr '无名称构件
                chbNonName.Checked = True
                chbNonName.Visible = True
                chbNonName.Location = New System.Drawing.Point(354, 14)

                chbNoChange.Text = "梁高为10"
                chbNoChange.Tag = IssueEnum.HeightErr
                chbNoChange.Checked = True
                chbNoChange.Visible = True
                chbNoChange.Location = New System.Drawing.Point(456, 14)

                chbNonSize.Text = "梁宽与图形不符"
                chbNonSize.Tag = IssueEnum.SizeErr '尺寸不符
                chbNonSize.Checked = True
                chbNonSize.Visible = True
                chbNonSize.Location = New System.Drawing.Point(558, 14)


                chbSucce.Checked = False
                chbSucce.Visible = True
                chbSucce.Location = New System.Drawing.Point(150, 40)
                chbHUnName.Checked = False
                chbHUnName.Visible = True
                chbHUnName.Location = New System.Drawing.Point(252, 40)

                btnBatch.Visible = True
                Label12.Visible = False

            ' Walls hide and uncheck three boxes. chbSucce moves up into the first row at x 354.
            Case "建筑墙", "结构墙"

                chbNonName.Checked = False
                chbNonName.Visible = False

                chbNoChange.Checked = False
                chbNoChange.Visible = False
                chbNonSize.Checked = False
                chbNonSize.Visible = False

                chbName.Tag = IssueEnum.NameErr '名称错误
                chbName.Checked = True
                chbName.Visible = True
                chbName.Location = New System.Drawing.Point(150, 14)


                chbNonLine.Text = "未使用边线"
                chbNonLine.Tag = IssueEnum.NonLineErr '未使用边线
                chbNonLine.Checked = True
                chbNonLine.Visible = True
                chbNonLine.Location = New System.Drawing.Point(252, 14)

                chbSucce.Checked = False
                chbSucce.Visible = True
                chbSucce.Location = New System.Drawing.Point(354, 14)

                chbHUnName.Checked = False
                chbHUnName.Visible = False

                btnBatch.Visible = True
                Label12.Visible = False

            ' For doors and windows, chbNonName is reused for NotChangeErr and chbNoChange is
            ' relabelled as having no host wall. Size and second-row boxes are hidden.
            Case "门窗"
                chbName.Tag = IssueEnum.NameErr '名称错误
                chbName.Checked = True
                chbName.Location = New System.Drawing.Point(150, 14)


                chbNonLine.Text = "未使用边线"
                chbNonLine.Tag = IssueEnum.NonLineErr '未使用边线
                chbNonLine.Checked = True
                chbNonLine.Visible = True
                chbNonLine.Location = New System.Drawing.Point(252, 14)

                chbNonName.Text = "图形未识别"
                chbNonName.Tag = IssueEnum.NotChangeErr
                chbNonName.Checked = True
                chbNonName.Visible = True
                chbNonName.Location = New System.Drawing.Point(354, 14)

                chbNoChange.Text = "无依附的墙"
                chbNoChange.Checked = True
                chbNoChange.Visible = True
                chbNoChange.Location = New System.Drawing.Point(456, 14)

                chbSucce.Checked = False
                chbSucce.Visible = True
                chbSucce.Location = New System.Drawing.Point(558, 14)

                chbNonSize.Checked = False
                chbNonSize.Visible = False

                chbHUnName.Checked = False
                chbHUnName.Visible = False

                btnBatch.Visible = True
                Label12.Visible = False
            ' Rooms relabel the name boxes for rooms and show the split and merge buttons. They
            ' use a tighter row at x 150, 240, 340 and 450.
            Case "房间"


                chbNonName.Text = "无名称房间"
                chbNonName.Tag = IssueEnum.NonNameErr
                chbNonName.Checked = True
                chbNonName.Visible = True
                chbNonName.Location = New System.Drawing.Point(150, 14)

                chbNonLine.Text = "布置房间重合"
                chbNonLine.Tag = IssueEnum.NonLineErr '位于布置房间重合中
                chbNonLine.Checked = True
                chbNonLine.Visible = True
                chbNonLine.Location = New System.Drawing.Point(240, 14)

                chbName.Text = "未使用房间名称"
                chbName.Tag = IssueEnum.NameErr '名称错误
                chbName.Checked = True

                chbNonLine.Visible = True
                chbName.Location = New System.Drawing.Point(340, 14)

                chbSucce.Text = "正确布置房间"

                chbSucce.Checked = False
                chbSucce.Visible = True
                chbSucce.Location = New System.Drawing.Point(450, 14)

                chbNoChange.Checked = False
                chbNoChange.Visible = False

                chbNonSize.Checked = False
                chbNonSize.Visible = False
                chbHUnName.Checked = False
                chbHUnName.Visible = False
                btnDivisionRoom.Visible = True
                btnMergeRoom.Visible = True
                btnBatch.Visible = True
                Label12.Visible = False
            ' 道面 shows only two boxes and hides the batch button. Label12 takes the form
            ' background and becomes visible to show the counts that SetErr writes.
            Case "道面"

                chbNonLine.Text = "未使用边线"
                chbNonLine.Tag = IssueEnum.NonLineErr '未使用边线
                chbNonLine.Checked = True
                chbNonLine.Visible = True
                chbNonLine.Location = New System.Drawing.Point(150, 14)

                chbNoChange.Text = "端点无高程"
                chbNoChange.Tag = IssueEnum.HeightErr
                chbNoChange.Checked = True
                chbNoChange.Visible = True
                chbNoChange.Location = New System.Drawing.Point(240, 14)

                chbSucce.Visible = False
                chbSucce.Checked = False

                chbNonSize.Checked = False
                chbNonSize.Visible = False

                chbHUnName.Checked = False
                chbHUnName.Visible = False

                chbNonName.Checked = False
                chbNonName.Visible = False

                chbName.Visible = False
                chbName.Checked = False

                btnBatch.Visible = False
                Label12.BackColor = Me.BackColor

                Label12.Visible = True
            ' 分隔缝 uses chbNonLine for unconverted lines and chbNonSize for NonOnHostErr. Like 道面,
            ' it shows Label12 instead of the batch button.
            Case "分隔缝"
                chbNonLine.Text = "线未转化成功"
                chbNonLine.Tag = IssueEnum.NonLineErr
                chbNonLine.Checked = True
                chbNonLine.Visible = True
                chbNonLine.Location = New System.Drawing.Point(150, 14)

                chbNonSize.Text = "分隔缝未平板顶"
                chbNonSize.Tag = IssueEnum.NonOnHostErr
                chbNonSize.Checked = True
                chbNonSize.Visible = True
                chbNonSize.Location = New System.Drawing.Point(260, 14)


                chbNoChange.Checked = False
                chbNoChange.Visible = False
                chbSucce.Checked = False
                chbSucce.Visible = False
                chbHUnName.Checked = False
                chbHUnName.Visible = False
                chbNonName.Checked = False
                chbNonName.Visible = False
                chbName.Visible = False
                chbName.Checked = False
                btnBatch.Visible = False
                Label12.BackColor = Me.BackColor

                Label12.Visible = True


        End Select


        ' The handler is reattached only after every property is set, so the next user toggle is
        ' the first to trigger filtering.
        AddHandler chbName.CheckedChanged, AddressOf chbNonName_CheckedChanged
        AddHandler chbNonLine.CheckedChanged, AddressOf chbNonName_CheckedChanged
        AddHandler chbNonName.CheckedChanged, AddressOf chbNonName_CheckedChanged
        AddHandler chbNonSize.CheckedChanged, AddressOf chbNonName_CheckedChanged
        AddHandler chbNoChange.CheckedChanged, AddressOf chbNonName_CheckedChanged
        AddHandler chbSucce.CheckedChanged, AddressOf chbNonName_CheckedChanged
        AddHandler chbHUnName.CheckedChanged, AddressOf chbNonName_CheckedChanged
    End Sub
    ''' <summary>
    ''' Assigns text, tag, checked state, visibility and position of one check box in a single call.
    ''' </summary>
    Private Sub SetControlProperties(chb As CheckBox, text As String, tag As Object, checked As Boolean, visible As Boolean, Location As System.Drawing.Point)
        chb.Text = text
        chb.Tag = tag
        chb.Checked = checked
        chb.Visible = visible
        chb.Location = Location
    End Sub

    ''' <summary>
    ''' Sets up the check boxes for the first three kind groups as one SetControlProperties call per
    ''' box. It does not touch buttons or Label12, and it does not detach CheckedChanged, so any
    ''' attached handler runs on each Checked change.
    ''' </summary>
    Private Sub test()
        Select Case Kind
            Case "独立基础", "柱", "桩基"
                SetControlProperties(chbName, "未使用名称", IssueEnum.NameErr, True, True, New System.Drawing.Point(150, 14))
                SetControlProperties(chbNonLine, "未使用边线", IssueEnum.NonLineErr, True, True, New System.Drawing.Point(252, 14))
                SetControlProperties(chbNonName, "无名称构件", IssueEnum.NonNameErr, True, True, New System.Drawing.Point(354, 14))
                SetControlProperties(chbNonSize, "尺寸不符", IssueEnum.SizeErr, True, True, New System.Drawing.Point(456, 14))
                SetControlProperties(chbNoChange, "不符合生成条件", True, True, True, New System.Drawing.Point(558, 14))
                SetControlProperties(chbSucce, chbSucce.Text, IssueEnum.Succes, False, True, New System.Drawing.Point(150, 40))
                SetControlProperties(chbHUnName, chbHUnName.Text, IssueEnum.NonNameErr, False, True, New System.Drawing.Point(252, 40))
            Case "梁", "基础梁"
                SetControlProperties(chbName, "未使用边线", IssueEnum.NameErr, True, True, New System.Drawing.Point(150, 14))
                SetControlProperties(chbNonLine, "图形未识别", IssueEnum.NotChangeErr, True, True, New System.Drawing.Point(252, 14))
                SetControlProperties(chbNonName, "无名称构件", IssueEnum.NonNameErr, True, True, New System.Drawing.Point(354, 14))
                SetControlProperties(chbNoChange, "梁高为10", IssueEnum.HeightErr, True, True, New System.Drawing.Point(456, 14))
                SetControlProperties(chbNonSize, "梁宽与图形不符", IssueEnum.SizeErr, True, True, New System.Drawing.Point(558, 14))
                SetControlProperties(chbSucce, "", IssueEnum.Succes, False, True, New System.Drawing.Point(150, 40))
                SetControlProperties(chbHUnName, "", IssueEnum.NonNameErr, False, True, New System.Drawing.Point(252, 40))
            Case "建筑墙", "结构墙"
                SetControlProperties(chbNonName, "", IssueEnum.NonNameErr, False, False, New System.Drawing.Point(354, 14))
                SetControlProperties(chbNoChange, "", IssueEnum.NotChangeErr, False, False, New System.Drawing.Point(456, 14))
                SetControlProperties(chbNonSize, "", IssueEnum.SizeErr, False, False, New System.Drawing.Point(558, 14))
                SetControlProperties(chbName, "未使用边线", IssueEnum.NameErr, True, True, New System.Drawing.Point(150, 14))
                SetControlProperties(chbNonLine, "未使用边线", IssueEnum.NonLineErr, True, True, New System.Drawing.Point(252, 14))
        End Select
    End Sub
End Class
