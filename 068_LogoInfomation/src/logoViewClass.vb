' Builds rebar drawing views for picked structural hosts, and the key 柱, 墙, 梁 or 板 selects column,
' wall, beam or slab handling. GetrebarSelectIdList lets the user pick elements of allowed
' categories and name the view. PDisHaveRaber checks those hosts against a list of host ids that
' own rebar and warns about hosts without bars. CalcNewVt resolves text, dimension and line
' styles, groups every rebar by host, then creates and activates the new view and hides everything
' in it. It then loads a tag type and hands each host to a per-key class that tags it, shows it
' and draws its rebar lines.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Func
Imports SqlDbOperating

Imports System.Xml.Serialization
Imports Autodesk.Revit.DB.Architecture

''' <summary>
''' The class has no fields: every method works only on the document, the arguments passed in and
''' the g_db query in BatchLoadFamily.
''' </summary>
Public Class logoViewClass
    ''' <summary>
    ''' 创建新视图并添加钢筋标注
    ''' </summary>
    ''' <param name="key">构件种类</param>
    ''' <param name="scale">钢筋出图方向</param>
    ''' <param name="levelid">标高</param>
    Public Sub CalcNewVt(doc As Document, uiDoc As UIDocument, referList As List(Of Reference), viewName As String, key As String, Optional scale As Boolean = False, Optional levelid As ElementId = Nothing)
        '新建视图
        '修改新视图名称
        '找到文字样式‘标注出图文字1'、‘标注出图文字2'和尺寸标注样式’500mm‘，中粗出图线
        Dim textType As TextNoteType = Nothing
        Dim textType1 As TextNoteType = Nothing
        Dim dimensType As DimensionType = Nothing
        Dim LineStyleId As ElementId = Nothing
        ' These four are filled ByRef. If no matching dimension type exists, SetDimTextType
        ' returns before creating missing text types or looking up the line style, so any of them
        ' may still be Nothing here.
        SetDimTextType(doc, textType, textType1, dimensType, LineStyleId)
        '创建新视图
        Dim rebarList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Rebar)).ToElements()
        '获取所有受主体的钢筋
        Dim hostIdList = New Dictionary(Of ElementId, List(Of Rebar))()
        ' Every rebar in the document is grouped by host id, so each selected host can later fetch
        ' its bars with one lookup. A host that owns no bars gets no entry.
        For i As Integer = 0 To rebarList.Count - 1
            Dim rebar As Rebar = rebarList(i)
            ' The entry is added on the first bar of each host, so later bars of the same host
            ' append to the same list.
            If (hostIdList.ContainsKey(rebar.GetHostId()) = False) Then hostIdList.Add(rebar.GetHostId(), New List(Of Rebar)())
            hostIdList(rebar.GetHostId()).Add(rebar)
        Next

        '获取所有非钢筋元素id
        Dim checkView As View = Nothing
        ' CreateView hands the view back ByRef. Nothing means it failed and has already shown its
        ' message, so the command ends with no further changes.
        CreateView(doc, uiDoc, key, viewName, scale, levelid, checkView)
        If checkView Is Nothing Then Return
        ' Activating the new view is what makes doc.ActiveView in the final graphics-style step
        ' refer to this view rather than the one the user started in.
        uiDoc.ActiveView = checkView
        Dim elem = New FilteredElementCollector(doc, checkView.Id).WhereElementIsNotElementType()

        ' Only elements that can be hidden in the new view are kept, and they are hidden together
        ' in one transaction, so the view starts with nothing visible. The transaction is skipped
        ' when the list is empty.
        Dim eveList As List(Of ElementId) = elem.Where(Function(e As Element) e.CanBeHidden(checkView)).[Select](Function(el) el.Id).ToList()
        '视图下隐藏单前视图对象
        Dim m_Tran = New Transaction(doc, "Eventhing")
        If (eveList.Count > 0) Then
            m_Tran.Start()
            checkView.HideElements(eveList)
            m_Tran.Commit()
        End If
        Dim listOfhaverebar As List(Of ElementId) = New List(Of ElementId)()
        Dim rebarHost = New Dictionary(Of ElementId, List(Of ElementId))()
        Dim listHostList = New List(Of List(Of ElementId))()
        Dim pylinelist As List(Of ElementId) = New List(Of ElementId)()
        Dim pylinelist2 As List(Of ElementId) = New List(Of ElementId)()
        Dim angelList As List(Of Double) = New List(Of Double)()
        Dim angelList2 As List(Of Double) = New List(Of Double)()
        Dim angelList3 As List(Of Double) = New List(Of Double)()
        Dim fillId As ElementId = Nothing
        ' The solid fill pattern is found by name. If none has that name, fillId stays Nothing and
        ' is passed to HostTag unchanged.
        Dim fillList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.FillPatternElement)).ToElements()
        For Each el In fillList
            If el.Name = "实体填充" Then
                fillId = el.Id
                Exit For
            End If
        Next
        Dim listid As List(Of ElementId) = New List(Of ElementId)()
        '出图尺寸标注类型
        Dim logoStyle = New RebarTagStyleClass With {
            .LenghStyle = textType,
            .TextStyle = textType1,
            .DimensStyle = dimensType,
            .LineStyleId = LineStyleId
        }
        ' The same Transaction object is started and committed again here. BatchLoadFamily leaves
        ' tagid as Nothing when the key matches none of the four kinds.
        Dim tagid As ElementId = Nothing
        m_Tran.Start()
        BatchLoadFamily(doc, key, tagid)
        m_Tran.Commit()
        ' Each picked reference is handled in selection order. A host with no bars gets an empty
        ' rebar list rather than Nothing.
        For Each re In referList
            listid.Add(re.ElementId)
            Dim relist = New List(Of Rebar)()
            Dim wall = New HostRebarDataClass()
            If hostIdList.ContainsKey(re.ElementId) Then relist = hostIdList(re.ElementId)
            ' A key outside the four kinds leaves the plain HostRebarDataClass instance in place
            ' for the three calls below.
            If key = "柱" Then
                wall = New ColumnClass(doc, re.ElementId, relist, logoStyle, tagid)
            ElseIf key = "墙" Then
                wall = New WallClass(doc, re.ElementId, relist, logoStyle, tagid)
            ElseIf key = "梁" Then
                ' The beam handler receives the whole host-to-rebar dictionary instead of only
                ' this host's bars.
                wall = New BeamClass(doc, re.ElementId, hostIdList, logoStyle, tagid)
            ElseIf key = "板" Then
                wall = New BoardClass(doc, re.ElementId, relist, logoStyle, tagid)
            End If

            ' The first argument is -1 when scale is True and 0 otherwise.
            wall.HostTag(-If(scale = True, 1, 0), fillId)
            wall.ShowElement()

            wall.DrawRebarLine()

        Next
        ' The view's model graphics style parameter is set to 3 for slabs and to 1 for every other
        ' key.
        m_Tran.Start()
        If key = "板" Then
            doc.ActiveView.Parameter(BuiltInParameter.MODEL_GRAPHICS_STYLE).[Set](3)
        Else
            doc.ActiveView.Parameter(BuiltInParameter.MODEL_GRAPHICS_STYLE).[Set](1)

        End If

        m_Tran.Commit()
    End Sub
    ''' <summary>
    ''' 获取所选择的构件符合所选类型的id
    ''' </summary>
    Public Shared Function GetrebarSelectIdList(doc As Document, uidoc As UIDocument, key As String, typeIdList As List(Of Integer), ByRef viewName As String)
        Dim listb As List(Of ElementId) = New List(Of ElementId)()

        Dim listname = New List(Of String)()
        Dim listview As List(Of Element) = Nothing
        ' Names of all plan, section and 3D views are gathered and handed to the naming dialog
        ' through ListName.
        listview = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).ToElements()
        listview.AddRange(New FilteredElementCollector(doc).OfClass(GetType(ViewSection)).ToElements())
        listview.AddRange(New FilteredElementCollector(doc).OfClass(GetType(View3D)).ToElements())
        If Not listview Is Nothing Then
            For Each elem In listview
                Dim view As View = elem
                listname.Add(view.Name)
            Next
        Else
            Return Nothing

        End If
        Dim ColEleRefer As List(Of Reference) = New List(Of Reference)()

        ' In a 3D view, any key except 板 only shows the floor selection dialog. The method then
        ' returns an empty list without asking for a pick or a name.
        If uidoc.ActiveView.ViewType = ViewType.ThreeD AndAlso key <> "板" Then
            Dim sfrm = New SelectFloorForm()
            sfrm.init(uidoc.Application)
            sfrm.ShowDialog()
            Return ColEleRefer
        End If
        Dim hparent = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
        Dim fter = New SelectEleType()
        fter.CategoryIdList = typeIdList
        ' The filter limits picking to the category ids in typeIdList. Cancelling the pick throws,
        ' and the empty Catch leaves the list empty, so the method returns Nothing.
        Try
            ColEleRefer = uidoc.Selection.PickObjects(ObjectType.Element, fter, "请选择需要出图的构件")
        Catch ex As Exception

        End Try
        '选择构件后转弹出视图命名窗口,做所见即所得的效果，由确定和取消按钮来判断是否继续执行分支代码
        If (ColEleRefer.Count = 0) Then Return Nothing

        Dim rebarList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Rebar)).ToElements()
        Dim listOfhaverebar = New List(Of ElementId)()
        For i As Integer = 0 To rebarList.Count - 1
            Dim rebar As Rebar = rebarList(i)
            If Not listOfhaverebar.Contains(rebar.GetHostId()) Then listOfhaverebar.Add(rebar.GetHostId())
        Next

        ' viewName is written only when the dialog returns OK. On cancel the caller's value is
        ' kept, but the picked references are still returned.
        Dim nameFrm = New ViewNameFrm()
        nameFrm.ListName = listname
        nameFrm.ComponentType = key
        nameFrm.doc = doc
        If nameFrm.ShowDialog() = Windows.Forms.DialogResult.OK Then


            viewName = nameFrm.TextBox1.Text.ToString()

        End If
        Return ColEleRefer
    End Function

    ''' <summary>
    ''' With several hosts, returns False only if the user cancels the warning listing hosts without
    ''' bars. With one host, returns True only if it, or any of its spliced parts, has bars. An empty
    ''' list returns False, the function's default value.
    ''' </summary>
    Public Shared Function PDisHaveRaber(doc As Document, listOfHosthaverebar As List(Of ElementId), listOfHost As List(Of Reference), Optional count As Int32 = 0, Optional ByRef bool As Boolean = True) As Boolean
        Dim listofhost2 As List(Of Element) = New List(Of Element)()
        Dim listnohaverebar As List(Of Element) = New List(Of Element)()
        For Each re As Reference In listOfHost
            listofhost2.Add(doc.GetElement(re.ElementId))
        Next
        ' Several hosts are only checked against the list of hosts with rebar. Spliced parts are
        ' considered only when a single host is passed.
        If (listOfHost.Count > 1) Then
            For Each elem In listofhost2
                If (Not listOfHosthaverebar.Contains(elem.Id)) Then listnohaverebar.Add(elem)

            Next

            If (listnohaverebar.Count <> 0) Then
                Dim hostsText As String = Nothing
                Dim lf = New logoisHaveRebar()
                ' After every second name, the trailing 、 is cut and a line feed is added. Hosts
                ' A(1), B(2), C(3) give "A(1)、B(2)", a line feed, then "C(3)、".
                Dim ci As Int32 = 0
                For Each elem In listnohaverebar
                    hostsText = hostsText + elem.Name + "(" + elem.Id.ToString() + ")、"
                    ci += 1
                    If ci = 2 Then
                        ci = 0
                        hostsText = Left(hostsText, hostsText.Count() - 1)
                        hostsText = hostsText + vbLf
                    End If
                Next

                lf.hostsText = hostsText
                Dim result = lf.ShowDialog()
                ' Any result other than Cancel counts as accepting the warning and continuing.
                If result = DialogResult.Cancel Then
                    Return False
                Else
                    Return True

                End If
            Else
                Return True
            End If

        ElseIf (listOfHost.Count = 1) Then
            Dim elmH = doc.GetElement(listofhost2(0).Id)
            ' An empty 拼接梁 value means the host is not spliced, so only its own id is checked.
            Dim val = RevitLib.RevitDBOClass.GetPropertyValue(elmH, "拼接梁", doc)
            If val = "" Then
                If (listOfHosthaverebar.Contains(listofhost2(0).Id)) = True Then

                    Return True
                Else
                    ' When count is above zero and bool is False, a Tips dialog is shown. Its
                    ' checkbox offers to silence the next count-1 prompts, so count 3 reads
                    ' "之后2条提示不再显示". The checkbox state is returned through the ByRef bool. When
                    ' count is above zero and bool is True, nothing is shown.
                    If count > 0 And bool = False Then
                        Dim tip = New Tips()
                        tip.Label1.Text = "选择的构件不存在钢筋实体，请先进行钢筋实体布置!"
                        If count - 1 > 0 Then
                            tip.CheckBox1.Text = "之后" + (count - 1).ToString() + "条提示不再显示"
                        Else
                            tip.CheckBox1.Visible = False
                        End If

                        tip.ShowDialog()
                        bool = tip.CheckBox1.Checked
                    ElseIf count = 0 And bool = True Then
                        MsgBox("选择的构件不存在钢筋实体，请先进行钢筋实体布置!", , "提示")
                    End If
                    Return False
                End If
            Else
                ' The value is a comma-separated id list. For example, "101,102," becomes
                ' ["101","102"] after the trailing comma is trimmed. Each item goes through CInt,
                ' so a non-integer item throws.
                val = val.TrimEnd(",")
                Dim sp = val.Split(",").ToList()
                For i As Int32 = 0 To sp.Count - 1
                    ' Any listed id with bars returns True. The prompt and False come only after the last id.
                    If listOfHosthaverebar.Contains(New ElementId(CInt(sp(i)))) Then

                        Return True
                    ElseIf i = sp.Count - 1 Then
                        If count > 0 And bool = False Then
                            Dim tip = New Tips()
                            tip.Label1.Text = "选择的构件不存在钢筋实体，请先进行钢筋实体布置!"
                            If count - 1 > 0 Then
                                tip.CheckBox1.Text = "之后" + (count - 1).ToString() + "条提示不再显示"
                            Else
                                tip.CheckBox1.Visible = False
                            End If

                            tip.ShowDialog()
                            bool = tip.CheckBox1.Checked
                        ElseIf bool = True Then
                            MsgBox("选择的构件不存在钢筋实体，请先进行钢筋实体布置!", , "提示")

                        End If
                        Return False
                    End If
                Next


            End If
        End If
    End Function

    ''' <summary>
    ''' This returns a unit vector perpendicular to cur within the view. The curve is shifted by the
    ''' view's RightDirection, and cur's midpoint is projected onto the shifted line. The midpoint
    ''' minus that projection is normalized. For a line along UpDirection, the projection is
    ''' midpoint plus RightDirection, so the result is minus RightDirection. A line parallel to
    ''' RightDirection returns UpDirection instead.
    ''' </summary>
    Public Shared Function liverticalne(doc As Document, cur As Curve) As XYZ

        If Not IsParallelLine(cur, Line.CreateBound(doc.ActiveView.RightDirection, (doc.ActiveView.RightDirection * -1))) Then
            Dim shiftedLine = DirectCast(cur.CreateTransformed(Transform.CreateTranslation(doc.ActiveView.RightDirection)), Line)
            Return cur.[Evaluate](0.5, True).Subtract(shiftedLine.Project(cur.Evaluate(0.5, True)).XYZPoint).Normalize()
        Else
            Return doc.ActiveView.UpDirection
        End If



    End Function

    ''' <summary>
    ''' 按所选择的尺寸标注种类，加载对应的标记族的类型ID;  如果不存在尺寸标注种类名称族产生相应提示
    ''' </summary>
    ''' <param name="familyName">构件种类名称</param>
    ''' <param name="typeId">返回相应的类型ID</param>
    Private Shared Sub LoadFamily(doc As Document, familyName As String, ByRef typeId As ElementId)

        ' The first symbol of the family wins. If the family has no symbols, typeId keeps the
        ' value the caller passed in.
        Dim f As Family = RevitLib.CreateDetailElement.GetFamily(doc, familyName)
        Dim symbols As List(Of Element) = RevitLib.RevitVersionClass.GetFamilySymbols(f)

        For Each element As Element In symbols
            typeId = element.Id
            Exit For
        Next

    End Sub


    ''' <summary>
    ''' 设置文字类型对象属性
    ''' </summary>
    ''' <param name="textType">文字类型</param>
    ''' <param name="TEXT_SIZE">文字大小</param>
    ''' <param name="LEADER_OFFSET_SHEET">引线偏移</param>
    ''' <param name="TEXT_FONT">文字字体</param>
    ''' <param name="TEXT_TAB_SIZE">制表符宽度</param>
    ''' <param name="TEXT_STYLE_BOLD">粗体</param>
    ''' <param name="TEXT_WIDTH_SCALE">宽度系数</param>
    Private Shared Sub SetTextType(ByRef textType As TextNoteType, TEXT_SIZE As Double, LEADER_OFFSET_SHEET As Double, TEXT_FONT As String, TEXT_TAB_SIZE As Double, TEXT_STYLE_BOLD As Double, TEXT_WIDTH_SCALE As Double)
        ' ''TEXT_SIZE
        If textType.Parameter(BuiltInParameter.TEXT_SIZE) IsNot Nothing Then textType.Parameter(BuiltInParameter.TEXT_SIZE).Set(TEXT_SIZE)
        ' ''LEADER_OFFSET_SHEET
        If textType.Parameter(BuiltInParameter.TEXT_LEADER_OFFSET_SHEET) IsNot Nothing Then textType.Parameter(BuiltInParameter.TEXT_LEADER_OFFSET_SHEET).Set(LEADER_OFFSET_SHEET)
        ' ''TEXT_FONT
        If textType.Parameter(BuiltInParameter.TEXT_FONT) IsNot Nothing Then textType.Parameter(BuiltInParameter.TEXT_FONT).Set(TEXT_FONT)
        ' ''TEXT_TAB_SIZE
        If textType.Parameter(BuiltInParameter.TEXT_TAB_SIZE) IsNot Nothing Then textType.Parameter(BuiltInParameter.TEXT_TAB_SIZE).Set(TEXT_TAB_SIZE)
        ' ''TEXT_STYLE_BOLD
        If textType.Parameter(BuiltInParameter.TEXT_STYLE_BOLD) IsNot Nothing Then textType.Parameter(BuiltInParameter.TEXT_STYLE_BOLD).Set(TEXT_STYLE_BOLD)
        ' ''TEXT_WIDTH_SCALE
        If textType.Parameter(BuiltInParameter.TEXT_WIDTH_SCALE) IsNot Nothing Then textType.Parameter(BuiltInParameter.TEXT_WIDTH_SCALE).Set(TEXT_WIDTH_SCALE)


    End Sub

    ''' <summary>
    ''' 设置标注文字相关类型（线，尺寸标注，文字）
    ''' </summary>
    ''' <param name="textType">1号文字类型</param>
    ''' <param name="textType1">2号文字类型</param>
    ''' <param name="dimensType">尺寸标注类型</param>
    ''' <param name="LineStyleId">线类型id</param>
    Private Shared Sub SetDimTextType(doc As Document, ByRef textType As TextNoteType, ByRef textType1 As TextNoteType, ByRef dimensType As DimensionType, ByRef LineStyleId As ElementId)

        ' "====================根据Name获取出文字样式================================================="
        Dim textTypeList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(TextNoteType)).ToList()
        ' There is no Exit For, so if several types share a name, the last one found is used.
        For Each elment As Element In textTypeList
            If elment.Name = "标注出图文字1" Then
                textType = elment

            ElseIf elment.Name = "标注出图文字2" Then
                textType1 = elment

            End If
        Next

        ' "====================根据Name获取出尺寸标注样式======================================================="
        Dim dimensionTypeList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(DimensionType)).ToList()
        For Each elment As Element In dimensionTypeList
            Dim dimens As DimensionType = elment
            ' The first linear dimension type exposing a 尺寸界线延伸 parameter is taken. Without one,
            ' the method returns before any text type is created.
            If dimens.FamilyName = "线性尺寸标注样式" And dimens.GetParameters("尺寸界线延伸").Count <> 0 Then
                dimensType = dimens
                Exit For
            End If
        Next
        If dimensType Is Nothing Then Return

        Dim m_Tran = New Transaction(doc, "Eventhing")
        Try
            m_Tran.Start()

            If textType Is Nothing Then
                ' A missing text type is made by duplicating the first TextNoteType in the
                ' document. If the document has none, indexing throws, and the Catch shows a
                ' message and rolls back.
                textType = DirectCast(New FilteredElementCollector(doc).OfClass(GetType(TextNoteType)).ToList()(0), TextNoteType).Duplicate("标注出图文字1")
                SetTextType(textType, 0.0026246719160104987, 0.000984251968503937, "RomanS_cx", 0.0032808398950131233, 1, 0.7)
            End If


            If textType1 Is Nothing Then
                textType1 = DirectCast(New FilteredElementCollector(doc).OfClass(GetType(TextNoteType)).ToList()(0), TextNoteType).Duplicate("标注出图文字2")
                ' The second type is built like the first but uses a smaller size and the 仿宋 font.
                SetTextType(textType1, 0.0022965879265091863, 0.000984251968503937, "仿宋", 0.0032808398950131233, 1, 0.7)
            End If

            m_Tran.Commit()
        Catch ex As Exception
            MsgBox("创建文字失败！", , "提示")
            m_Tran.RollBack()
        End Try

        ' The first graphics style named 中粗线 supplies the line style. If none has that name,
        ' LineStyleId stays Nothing.
        Dim fillList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(GraphicsStyle)).ToElements()
        For Each el In fillList
            If el.Name = "中粗线" Then
                LineStyleId = el.Id
                Exit For
            End If
        Next
    End Sub


    Private Sub CreateView(doc As Document, uiDoc As UIDocument, key As String, viewName As String, scale As Boolean, levelid As ElementId, ByRef newview As View)

        Dim m_Tran = New Transaction(doc, "Eventhing")
        Try
            m_Tran.Start()
            '查找同名视图
            Dim vtDup2 As ViewDuplicateOption = Nothing
            Dim listv As List(Of Element) = Nothing
            ' For slabs only the plan views are listed, and no view is duplicated here. Other keys
            ' duplicate the active plan or section view with the ViewDuplicateOption zero value,
            ' because vtDup2 is never assigned.
            If TypeOf uiDoc.ActiveView Is ViewPlan OrElse key = "板" Then

                listv = New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).ToElements()
                If (key = "板") Then
                    newview = newview
                Else
                    newview = DirectCast(doc.GetElement(uiDoc.ActiveView.Duplicate(vtDup2)), ViewPlan)
                End If
            ElseIf TypeOf uiDoc.ActiveView Is ViewSection AndAlso key <> "板" Then
                newview = DirectCast(doc.GetElement(uiDoc.ActiveView.Duplicate(vtDup2)), ViewSection)
                listv = New FilteredElementCollector(doc).OfClass(GetType(ViewSection)).ToElements()
            End If

            Dim lj = 1
            Dim k = 1
            Dim tep As String = viewName
            If key <> "板" Then
                ' Renaming to a name already in use throws. The Catch then rolls back, clears
                ' newview and shows the error text.
                newview.Name = viewName
            End If
            m_Tran.Commit()
            If (key = "板") Then
                ' This loop looks for a free slab view name by appending a counter until a full
                ' pass over the plan views finds no match. If "A" and "A 1" both exist, tep goes
                ' "A", then "A 1", then "A 2".
                While (k = 1)

                    For Each v In listv
                        If v.Name = tep Then
                            tep = viewName & " " & lj
                            lj = lj + 1
                            k = 1
                            Exit For
                        Else
                            k = 0
                        End If
                    Next
                End While
                Dim level As Level = doc.GetElement(levelid)


                DrawingViewBLL.CreateDrawingView(doc, tep, DrawingViewType.板图, level, newview, scale, True)

            End If
        Catch ex As Exception
            ' The slab branch can fail after the commit, so a rollback is attempted only while the
            ' transaction is still open.
            If m_Tran.GetStatus() = TransactionStatus.Started Then m_Tran.RollBack()
            newview = Nothing
            MsgBox(ex.Message, , "提示")
        End Try

    End Sub


    ''' <summary>
    ''' 标记族批量加载
    ''' </summary>
    Private Shared Sub BatchLoadFamily(doc As Document, key As String, ByRef TypeId As ElementId)
        ' Every row of Prj_TagInformation is read, and the prjvalue of the row at index 8 chooses
        ' the tag family set.
        Dim strSql As String = "select *from Prj_TagInformation"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSql, ds, Nothing)
        ' OrElse skips the row lookup when the table is empty, and that case also falls back to
        ' the 标记_ families.
        If ds.Tables(0).Rows.Count = 0 OrElse ds.Tables(0).Rows(8)("prjvalue") = "0" Then
            If key = "板" Then
                LoadFamily(doc, "标记_楼板", TypeId)
            ElseIf key = "柱" Then
                LoadFamily(doc, "标记_结构柱", TypeId)
            ElseIf key = "墙" Then
                LoadFamily(doc, "标记_墙", TypeId)
            ElseIf key = "梁" Then
                LoadFamily(doc, "标记_结构梁", TypeId)
            End If
        Else
            If key = "板" Then
                LoadFamily(doc, "楼板编号标记", TypeId)
            ElseIf key = "柱" Then
                LoadFamily(doc, "柱编号标记", TypeId)
            ElseIf key = "墙" Then
                LoadFamily(doc, "墙编号标记", TypeId)
            ElseIf key = "梁" Then
                LoadFamily(doc, "梁编号标记", TypeId)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 根据给定规则执行文字位置递归布置，将最终加精线添加到生成的多层集合对象中
    ''' </summary>
    Private Shared Sub lbpos(doc As Document, ByRef fff As Int32, ByRef fnum As Int32, curveins As Curve, ys As String, ByRef flagzd As Int32, key As String, listLineId As List(Of ElementId), pypos As XYZ, pypos2 As XYZ, posline As List(Of List(Of Curve)))
        Dim geoline As List(Of Curve)
        ' A new layer is appended only when fff reaches the current count, so a layer index never
        ' skips past the end of posline.
        If (posline.Count < fff + 1) Then
            geoline = New List(Of Curve)()
            posline.Add(geoline)
        End If

        Dim curve = curveins
        ' For beams, a clash with any curve in the current layer shifts a copy of the curve 1200
        ' mm (converted to feet) along pypos2 and retries one layer up. 底筋, 侧面筋 and 箍筋 also raise
        ' fnum, and flagzd keeps the highest value fnum reaches. The Return after recursing means
        ' only the deepest call records the curve.
        For Each curve1 In posline(fff)
            If key = "梁" Then
                If curve1.Intersect(curve) = SetComparisonResult.Disjoint Then
                    Continue For
                Else
                    curve = curve.CreateTransformed(Transform.CreateTranslation(pypos2.Normalize() * 1200 / 304.8))
                    If ys = "底筋" Or ys = "侧面筋" Or ys = "箍筋" Then
                        fnum = fnum + 1
                        If fnum >= flagzd Then
                            flagzd = fnum
                        End If
                    End If
                    fff = fff + 1
                    lbpos(doc, fff, fnum, curve, ys, flagzd, key, listLineId, pypos, pypos2, posline)
                    Return

                End If
            ElseIf key = "板" Then
                ' For slabs, only overlapping parallel curves clash. The real elements in
                ' listLineId are moved 600 mm along pypos, but the curve used for comparison stays
                ' where it was as it moves up the layers.
                If curve1.Intersect(curve) = SetComparisonResult.Disjoint Or Not IsParallelLine(curve1, curve) Then
                    Continue For
                Else
                    ElementTransformUtils.MoveElements(doc, listLineId, pypos.Normalize() * 600 / 304.8)
                    fff = fff + 1
                    lbpos(doc, fff, fnum, curve, ys, flagzd, key, listLineId, pypos, pypos2, posline)
                    Return
                End If

            End If
        Next

        ' No curve in layer fff clashes with this one, so it is recorded there.
        If Not posline(fff).Contains(curve) Then posline(fff).Add(curve)


    End Sub
    ''' <summary>
    ''' 判断两条曲线是否平行
    ''' </summary>
    Private Shared Function IsParallelLine(curve1 As Curve, curve2 As Curve) As Boolean
        ' Curves of different runtime types, such as a line and an arc, are never treated as
        ' parallel.
        If (Not (curve1).[GetType]().ToString() = (curve2).[GetType]().ToString()) Then Return False


        If TypeOf curve1 Is Line Then
            Dim vecX1 As XYZ = curve1.GetEndPoint(1) - curve1.GetEndPoint(0)
            Dim vecX2 As XYZ = curve2.GetEndPoint(1) - curve2.GetEndPoint(0)
            ' Lines count as parallel when the angle between them is 0 or π within double_equals,
            ' whether or not they are collinear.
            If RevitGeometryLib.GeometryGraphy.double_equals(vecX1.AngleTo(vecX2), 0) OrElse RevitGeometryLib.GeometryGraphy.double_equals(vecX1.AngleTo(vecX2), Math.PI) Then Return True

        ElseIf TypeOf curve1 Is Arc Then
            Dim arc1 As Arc = curve1
            Dim arc2 As Arc = curve2
            ' Arcs count as parallel only when their centers coincide. Any other curve type
            ' returns False.
            If RevitLib.RevitClass.IsSameXYZ(arc1.Center, arc2.Center) Then Return True
        End If
        Return False
    End Function

End Class
